''' <summary>
''' Shows the license text and returns OK or Cancel as the dialog result; while the agreement
''' checkbox is visible, OK is refused until it is checked. Load copies bShowAgreementCheckbox into
''' that visibility, so callers set it before showing the form.
''' </summary>
Public Class diaEULA
    Public bShowAgreementCheckbox As Boolean = True
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If chkAgree.Visible = True Then
            ' An unchecked box keeps the dialog open: a message box is shown and DialogResult
            ' stays unset.
            If Not chkAgree.Checked = True Then
                Dim dia As New diaMsgBox("You must agree to the EULA before proceeding", "EULA Agreement", True, False, False, True, False, 1.0, diaMsgBox.FontSize.Font_16)
                dia.ShowDialog(Me)
                dia.Close()
                dia.Dispose()

                Exit Sub
            End If
        End If

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub diaEULA_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' The Resources subfolder of the startup folder is tried first, then the startup folder
        ' itself; if neither file exists the box stays empty.
        Dim path As String = Application.StartupPath & "\Resources\ObraVia LaunchPad EULA License Agreement.rtf"

        If IO.File.Exists(path) Then
            rchEULA.LoadFile(path)
        Else
            path = Application.StartupPath & "\ObraVia LaunchPad EULA License Agreement.rtf"

            If IO.File.Exists(path) Then
                rchEULA.LoadFile(path)
            End If
        End If

        chkAgree.Visible = bShowAgreementCheckbox

    End Sub
End Class
