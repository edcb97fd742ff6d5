' Acts as a one-shot launcher. Loading the form starts a timer, and the timer's tick looks for a
' matching executable in a fixed install folder, falling back to a second folder only when the
' first is absent. When a match is found it is started as a separate process and the form closes.
' When nothing is found, a status message is set and the form closes anyway.
Imports System.IO
Imports System.Diagnostics
Public Class frmMain


    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Enabling the timer moves the search out of Load and into the first tick.
        tmrRunLP.Enabled = True
    End Sub

    Private Sub tmrRunLP_Tick_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrRunLP.Tick

        Dim strLPFolder As String = "C:\Program Files\ObraVia\Launchpad2"
        Dim aryLPFiles2 As String()
        Dim strFile2 As String
        Dim aryLPFiles25 As String()
        Dim strFile25 As String

        ' Logic: First if check if LP 2 is installed and run it.
        ' if not then check if LP 2.5 is installed and run it
        ' if neight are installed then exit.

        If (Directory.Exists(strLPFolder)) Then
            lblRestartMsg.Text = "Searching Launchpad2.."
            ' GetFiles returns an empty array rather than Nothing when no file matches, so the
            ' Length check decides the not-found branch.
            aryLPFiles2 = Directory.GetFiles(strLPFolder, "Launchpad*.exe")
            If (aryLPFiles2 IsNot Nothing AndAlso aryLPFiles2.Length > 0) Then
                For Each strFile2 In aryLPFiles2
                    If (strFile2 IsNot Nothing) Then
                        lblRestartMsg.Text = "Starting LaunchPad 2"
                        System.Diagnostics.Process.Start(strFile2)
                        ' Closing right after the first start, together with Exit For, means only
                        ' one matched executable is launched.
                        Me.Close()
                        Me.Dispose()
                        Exit For
                    End If
                Next
            Else
                ' A folder with no matching executable does not fall through to the fallback
                ' folder; the form just closes.
                lblRestartMsg.Text = "Application not found."
                Me.Close()
                Me.Dispose()
            End If
        Else
            ' The fallback path is tried only when the first folder does not exist at all.
            strLPFolder = "C:\Program Files\ObraVia\Launchpad 2.5"
            If (Directory.Exists(strLPFolder)) Then
                aryLPFiles25 = Directory.GetFiles(strLPFolder, "Launchpad*.exe")
                If (aryLPFiles25 IsNot Nothing AndAlso aryLPFiles25.Length > 0) Then
                    For Each strFile25 In aryLPFiles25
                        If (strFile25 IsNot Nothing) Then
                            lblRestartMsg.Text = "Starting LaunchPad 2.5"
                            System.Diagnostics.Process.Start(strFile25)
                            Me.Close()
                            Me.Dispose()
                            Exit For
                        End If
                    Next
                Else
                    lblRestartMsg.Text = "Application not found."
                    Me.Close()
                    Me.Dispose()
                End If
            Else
                ' Neither folder exists, so nothing is started before closing.
                lblRestartMsg.Text = "Directory not found"
                Me.Close()
                Me.Dispose()
            End If
        End If

    End Sub
End Class
