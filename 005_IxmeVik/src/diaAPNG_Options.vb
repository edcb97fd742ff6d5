''' <summary>
''' Options dialog for animated PNG playback that carries four public flags in and out. A caller
''' fills them through LoadExisting, the Shown handler copies them onto the check boxes, and each
''' box's CheckedChanged handler writes its state straight back to its flag.
''' </summary>
Public Class diaAPNG_Options
    Public APNG_AutoStart As Boolean = False
    Public APNG_Loop As Boolean = False
    Public APNG_BlockChildren As Boolean = False
    Public APNG_KeepOpenAtEnd As Boolean = False
    Public Sub LoadExisting(_AutoStart As Boolean, _Loop As Boolean, _BlockChildren As Boolean, _KeepOpen As Boolean)
        APNG_AutoStart = True
        APNG_Loop = _Loop
        APNG_BlockChildren = _BlockChildren
        APNG_KeepOpenAtEnd = _KeepOpen
    End Sub

    Private Sub diaAPNG_Options_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Any box whose state changes here fires its CheckedChanged handler, which writes the same
        ' value back, so flags and boxes agree once shown.
        Me.chkAutoStart.Checked = APNG_AutoStart
        Me.chkLoop.Checked = APNG_Loop
        Me.chkBlockChildren.Checked = APNG_BlockChildren
        Me.chkKeepOpen.Checked = APNG_KeepOpenAtEnd
    End Sub

    Private Sub OK_Button_Click_1(sender As Object, e As EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click_1(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        ' Cancel does not undo box changes already written to the flags, so callers should read
        ' them only after an OK result.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub chkAutoStart_CheckedChanged(sender As Object, e As EventArgs) Handles chkAutoStart.CheckedChanged
        APNG_AutoStart = Me.chkAutoStart.Checked
    End Sub
    Private Sub chkLoop_CheckedChanged(sender As Object, e As EventArgs) Handles chkLoop.CheckedChanged
        APNG_Loop = Me.chkLoop.Checked
    End Sub

    Private Sub chkBlockChildren_CheckedChanged(sender As Object, e As EventArgs) Handles chkBlockChildren.CheckedChanged
        APNG_BlockChildren = Me.chkBlockChildren.Checked
    End Sub

    Private Sub chkKeepOpen_CheckedChanged(sender As Object, e As EventArgs) Handles chkKeepOpen.CheckedChanged
        APNG_KeepOpenAtEnd = Me.chkKeepOpen.Checked
    End Sub
End Class
