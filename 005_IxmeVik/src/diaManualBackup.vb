''' <summary>
''' Shows a notice recommending manual backups along with the directory in sBackupPath, and closes
''' itself with an OK result, either when Button1 is clicked or when a timer-driven countdown runs
''' out.
''' </summary>
Public Class diaManualBackup

    ''' <summary>
    ''' Callers must set this before the form loads, because Load copies it into lblPath only once.
    ''' </summary>
    Public sBackupPath As String = String.Empty
    Private iAutoCloseDelay As Int16 = 30

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub diaManualBackup_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        lblDesc.Text = "It appears you do not have a Backup Server.  Please consider performing Manual Backups to prevent data loss." & vbCrLf & _
                       "Please copy the following directory to an external storage device."
        lblPath.Text = sBackupPath

        ' Starts the countdown, so the dialog closes even if the user never responds.
        tmrAutoClose.Enabled = True

    End Sub

    Private Sub tmrAutoClose_Tick(sender As Object, e As EventArgs) Handles tmrAutoClose.Tick
        ' The title changes only near the end: ticks seeing 5, 4, 3, 2, 1 and 0 show those values.
        If iAutoCloseDelay <= 5 Then
            Me.Text = "AutoClose in [" & iAutoCloseDelay.ToString & "] Seconds."
        End If


        iAutoCloseDelay -= 1

        ' Starting from 30, this is reached on the 31st tick, when the tick that showed [0] drops
        ' the counter to -1.
        If iAutoCloseDelay < 0 Then
            tmrAutoClose.Enabled = False
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
