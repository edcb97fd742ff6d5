''' <summary>
''' Dialog holding four APNG playback flags in public fields. A caller seeds them with LoadExisting
''' before showing the form; the Shown handler copies them into the checkboxes, and each checkbox's
''' CheckedChanged handler writes its state straight back to its field. OK and Cancel only set
''' DialogResult and close, so the fields reflect edits either way and the caller must check
''' DialogResult before using them.
''' </summary>
Public Class diaAPNG_Options

    Public APNG_AutoStart As Boolean = False
    Public APNG_Loop As Boolean = False
    Public APNG_BlockChildren As Boolean = False
    Public APNG_KeepOpenAtEnd As Boolean = False

    ''' <summary>
    ''' Must run before the form is shown, since the Shown handler reads these fields to set the
    ''' checkboxes.
    ''' </summary>
    Public Sub LoadExisting(_AutoStart As Boolean, _Loop As Boolean, _BlockChildren As Boolean, _KeepOpen As Boolean)

        APNG_AutoStart = True
        APNG_Loop = _Loop
        APNG_BlockChildren = _BlockChildren
        APNG_KeepOpenAtEnd = _KeepOpen

    End Sub

    Private Sub diaAPNG_Options_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Assigning Checked raises CheckedChanged only when the value differs, and that handler
        ' writes the same value back, so the fields stay unchanged.
        chkAutoStart.Checked = APNG_AutoStart
        chkLoop.Checked = APNG_Loop
        chkBlockChildren.Checked = APNG_BlockChildren
        chkKeepOpen.Checked = APNG_KeepOpenAtEnd
    End Sub

    Private Sub OK_Button_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub chkAutoStart_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutoStart.CheckedChanged
        APNG_AutoStart = chkAutoStart.Checked
    End Sub

    Private Sub chkLoop_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLoop.CheckedChanged
        APNG_Loop = chkLoop.Checked
    End Sub

    Private Sub chkBlockChildren_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkBlockChildren.CheckedChanged
        APNG_BlockChildren = chkBlockChildren.Checked
    End Sub

    Private Sub chkKeepOpen_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkKeepOpen.CheckedChanged
        APNG_KeepOpenAtEnd = chkKeepOpen.Checked
    End Sub
End Class
