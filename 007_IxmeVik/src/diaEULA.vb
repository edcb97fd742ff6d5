''' <summary>
''' Shows a license agreement loaded from an RTF file, and returns OK only when the agree checkbox
''' is hidden or checked. The caller sets bShowAgreementCheckbox before showing the form, because
''' Load copies it to the checkbox's visibility.
''' </summary>
Public Class diaEULA
    ''' <summary>
    ''' Read only in Load, so it must be set before ShowDialog; False hides the checkbox, letting OK
    ''' close without agreement.
    ''' </summary>
    Public bShowAgreementCheckbox As Boolean = True

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        If chkAgree.Visible AndAlso Not chkAgree.Checked Then
            Dim oMsg As New diaMsgBox("You must agree to the EULA before proceeding", "EULA Agreement", True, False, False, True, False, 1.0)
            oMsg.ShowDialog(Me)
            oMsg.Close()
            oMsg.Dispose()

            Return
        End If

        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub diaEULA_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Tries the Resources subfolder first, then the startup folder itself; if neither file
        ' exists, the text box stays empty.
        Dim sEULA As String = System.Windows.Forms.Application.StartupPath & "\Resources\ObraVia LaunchPad EULA License Agreement.rtf"
        If System.IO.File.Exists(sEULA) Then
            Me.rchEULA.LoadFile(sEULA)
        Else
            sEULA = System.Windows.Forms.Application.StartupPath & "\ObraVia LaunchPad EULA License Agreement.rtf"
            If System.IO.File.Exists(sEULA) Then
                Me.rchEULA.LoadFile(sEULA)
            End If
        End If

        Me.chkAgree.Visible = bShowAgreementCheckbox
    End Sub

End Class
