''' <summary>
''' Lets the caller of ShowDialog tell accept from decline: the OK button and the upgrade picture
''' both close it with OK. Cancel closes it with Cancel, but first, when the snooze box is ticked,
''' it pushes reminders back in the shared program settings.
''' </summary>
Public Class diaUpdate
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click

        If Me.chkSnooze.Checked = True Then

            Dim varSnoozeDate As DateTime

            ' The snooze ends 30 days from the current local time, time of day included; nothing
            ' is stored when no settings object is loaded.
            varSnoozeDate = Now.AddDays(30)

            If glob_ProgramSettings IsNot Nothing Then
                glob_ProgramSettings.SnoozeRemindersUntil = Nothing
                glob_ProgramSettings.SnoozeRemindersUntil = varSnoozeDate
            End If

        End If

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub diaUpdate_Shown(sender As System.Object, e As System.EventArgs) Handles MyBase.Shown

    End Sub


    Private Sub pic_UpgradeImage_Click(sender As System.Object, e As System.EventArgs) Handles pic_UpgradeImage.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
