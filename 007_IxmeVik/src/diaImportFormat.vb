' Shows a fixed block of media-preparation guidance when the dialog loads. On OK it can turn off
' future showings by clearing the ShowImportFormatHelp user setting.
Imports System.Windows.Forms

Public Class diaImportFormat

    Private Sub OK_Button_Click_1(sender As Object, e As EventArgs) Handles OK_Button.Click

        ' Only a checked box writes the setting, and this handler never sets it back to True; Save
        ' stores the change so it persists beyond the current run.
        If chkDoNotShow.Checked = True Then
            My.Settings.ShowImportFormatHelp = False
            My.Settings.Save()
        End If

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub diaImportFormat_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The guidance is built up line by line with vbCrLf breaks and blank lines between
        ' sections, then assigned to the label in a single step.
        Dim sText As String = ""

        sText &= "Please follow these guidelines when creating media." & vbCrLf
        sText &= vbCrLf
        sText &= "Size:" & vbCrLf
        sText &= "  Always create content as close to the final output size. This will reduce scaling and image distortion and keep file sizes smaller." & vbCrLf
        sText &= vbCrLf
        sText &= "Videos:" & vbCrLf
        sText &= "  Use compressed video (MPG4, H.264, etc) with a bitrate of 3-8 Mb/Sec" & vbCrLf
        sText &= "  Use AAC Audio" & vbCrLf
        sText &= "  If Alpha Transparency is desired, use QuickTime Movie and Windows AVI with Millions+ Colors" & vbCrLf
        sText &= vbCrLf
        sText &= "Images:" & vbCrLf
        sText &= "  Use JPG, BMP and PNG for clips and also in Bug Templates."

        sLblText.Text = sText

    End Sub
End Class
