''' <summary>
''' Dialog that edits four animation playback flags, kept as public fields and mirrored onto
''' checkboxes. A caller sets the fields, directly or through LoadExisting, before showing the
''' dialog. When the form is shown, the fields are pushed into the checkboxes, and each checkbox
''' change writes its state straight back to its field. After the dialog closes, the caller checks
''' DialogResult and reads the fields.
''' </summary>
Public Class diaAPNG_Options

    Public APNG_AutoStart As Boolean = False
    Public APNG_Loop As Boolean = False
    Public APNG_BlockChildren As Boolean = False
    Public APNG_KeepOpenAtEnd As Boolean = False

    Public Sub LoadExisting(ByVal _AutoStart As Boolean, ByVal _Loop As Boolean, ByVal _BlockChildren As Boolean, ByVal _KeepOpen As Boolean)
        APNG_AutoStart = True
        APNG_Loop = _Loop
        APNG_BlockChildren = _BlockChildren
        APNG_KeepOpenAtEnd = _KeepOpen

    End Sub

    Private Sub diaAPNG_Options_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        ' Setting Checked here can raise the CheckedChanged handlers, but they only write the same
        ' value back, so the fields stay as loaded.
        chkAutoStart.Checked = APNG_AutoStart
        chkLoop.Checked = APNG_Loop
        chkBlockChildren.Checked = APNG_BlockChildren
        chkKeepOpen.Checked = APNG_KeepOpenAtEnd

    End Sub

    Private Sub OK_Button_Click_1(sender As Object, e As EventArgs) Handles OK_Button.Click
        ' Both buttons close the form the same way, so this result is the caller's only way to
        ' tell OK from Cancel.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click_1(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub chkAutoStart_CheckedChanged(sender As Object, e As EventArgs) Handles chkAutoStart.CheckedChanged
        ' Fields change on each toggle rather than on OK, so after Cancel they still hold the
        ' user's edits.
        APNG_AutoStart = chkAutoStart.Checked
    End Sub

    Private Sub chkLoop_CheckedChanged(sender As Object, e As EventArgs) Handles chkLoop.CheckedChanged
        APNG_Loop = chkLoop.Checked
    End Sub

    Private Sub chkBlockChildren_CheckedChanged(sender As Object, e As EventArgs) Handles chkBlockChildren.CheckedChanged
        APNG_BlockChildren = chkBlockChildren.Checked
    End Sub

    Private Sub chkKeepOpen_CheckedChanged(sender As Object, e As EventArgs) Handles chkKeepOpen.CheckedChanged
        APNG_KeepOpenAtEnd = chkKeepOpen.Checked
    End Sub
End Class
