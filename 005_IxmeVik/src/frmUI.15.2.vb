' Connects the form's controls to shared global settings and to an external component reached
' through mvp. Six transition radio buttons share one handler that updates their icons and records
' the chosen transition name in glob_ProgramSettings. A scheduler event matches button GUIDs
' against glob_ButtonPage.MediaButtons and sends each match to preview. Two request functions
' fetch comma-separated lists from mvp and refill glob_Transitions or glob_EaseinCurves, returning
' False on any failure. Right-clicking an input group box prompts for a new label, which is stored
' in settings and saved.
Imports System.ComponentModel
Imports System.IO
Imports System.Threading

Partial Public Class frmUI
    Inherits System.Windows.Forms.Form

    Private WithEvents lstTCPClients As New List(Of clsPersistantTCPClient)
    Private WithEvents myClsUnlock As New clsUnlock

    Private WithEvents bgNetSend As New BackgroundWorker

    ''' <summary>
    ''' Each render index starts at -1, which lies outside the range of zero-based indexes.
    ''' </summary>
    Private _SDI1_Form_RenderIndex As Integer = -1
    Private _SDI2_Form_RenderIndex As Integer = -1
    Private _SDI3_Form_RenderIndex As Integer = -1
    Private _SDI4_Form_RenderIndex As Integer = -1

    Private _NDI1_Form_RenderIndex As Integer = -1
    Private _NDI2_Form_RenderIndex As Integer = -1
    Private _NDI3_Form_RenderIndex As Integer = -1
    Private _NDI4_Form_RenderIndex As Integer = -1

    'Required by the Windows Form Designer

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' One handler serves all six buttons, so it reads the Checked state of each button rather than
    ''' the sender. Switching from Cut to Fade raises CheckedChanged twice, once for Cut and once
    ''' for Fade. Both runs end with the Fade icon green and "Crossfade" stored.
    ''' </summary>
    Private Sub rbTrans_Cut_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbTrans_Cut.CheckedChanged, rbTrans_Fade.CheckedChanged, rbTrans_WipeLeft.CheckedChanged, rbTrans_WipeDown.CheckedChanged, rbTrans_WipeRight.CheckedChanged, rbTrans_WipeUp.CheckedChanged

        ' Every icon is reset to white first, so after the checks below at most one button shows
        ' green.
        rbTrans_Cut.BackgroundImage = My.Resources.cut_white
        rbTrans_Fade.BackgroundImage = My.Resources.fade_white
        rbTrans_WipeUp.BackgroundImage = My.Resources.wipe_up_white
        rbTrans_WipeRight.BackgroundImage = My.Resources.wipe_right_white
        rbTrans_WipeDown.BackgroundImage = My.Resources.wipe_down_white
        rbTrans_WipeLeft.BackgroundImage = My.Resources.wipe_left_white


        ' The checks run in a fixed order and the first checked button wins. If none is checked,
        ' all icons stay white and the stored transition keeps its old value.
        If rbTrans_Cut.Checked Then
            rbTrans_Cut.BackgroundImage = My.Resources.cut_green
            glob_ProgramSettings.Switcher_SelectedTransition = "Cut"
            Exit Sub
        End If

        If rbTrans_Fade.Checked Then
            rbTrans_Fade.BackgroundImage = My.Resources.fade_green
            glob_ProgramSettings.Switcher_SelectedTransition = "Crossfade"
            Exit Sub
        End If


        If rbTrans_WipeUp.Checked Then
            rbTrans_WipeUp.BackgroundImage = My.Resources.wipe_up_green
            glob_ProgramSettings.Switcher_SelectedTransition = "Wipe_Up"
            Exit Sub
        End If

        If rbTrans_WipeRight.Checked Then
            rbTrans_WipeRight.BackgroundImage = My.Resources.wipe_right_green
            glob_ProgramSettings.Switcher_SelectedTransition = "Wipe_Right"
            Exit Sub
        End If

        If rbTrans_WipeDown.Checked Then
            rbTrans_WipeDown.BackgroundImage = My.Resources.wipe_down_green
            glob_ProgramSettings.Switcher_SelectedTransition = "Wipe_Down"
            Exit Sub
        End If

        If rbTrans_WipeLeft.Checked Then
            rbTrans_WipeLeft.BackgroundImage = My.Resources.wipe_left_green
            glob_ProgramSettings.Switcher_SelectedTransition = "Wipe_Left"
            Exit Sub
        End If


    End Sub

    Private Sub frmUI_QueryAccessibilityHelp(ByVal sender As Object, ByVal e As System.Windows.Forms.QueryAccessibilityHelpEventArgs) Handles Me.QueryAccessibilityHelp

    End Sub


    Private Sub EndUserLicenseAgreementToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EndUserLicenseAgreementToolStripMenuItem.Click
        ' The checkbox is hidden here because this dialog is opened from the menu only to view the
        ' agreement.
        Dim fEULA As New diaEULA
        fEULA.bShowAgreementCheckbox = False
        fEULA.ShowDialog(Me)
        ' A form shown with ShowDialog is not disposed when it closes, so it is closed and
        ' disposed explicitly once the modal call returns.
        fEULA.Close()
        fEULA.Dispose()
    End Sub

    ''' <summary>
    ''' Each non-empty GUID is found by a linear search. The comparison trims both sides and ignores
    ''' case, so " ab12 " matches "AB12".
    ''' </summary>
    Private Sub UcButtonScheduler1_CallTheseButtonGUIDs(ByVal lstGUIDS As System.Collections.Generic.List(Of String)) Handles UcButtonScheduler1.CallTheseButtonGUIDs
        If Not (lstGUIDS Is Nothing) Then
            If lstGUIDS.Count > 0 Then
                Dim sGUID As String = ""
                For Each sGUID In lstGUIDS

                    If sGUID <> "" Then
                        Dim iCount As Integer = -1
                        Dim bFound As Boolean = False
                        For iCount = 0 To (glob_ButtonPage.MediaButtons.Length) - 1
                            If Not (glob_ButtonPage.MediaButtons Is Nothing) Then
                                If glob_ButtonPage.MediaButtons.Length > 0 Then
                                    If Not (glob_ButtonPage.MediaButtons(iCount) Is Nothing) Then
                                        If glob_ButtonPage.MediaButtons(iCount).ButtonGUID.Trim.ToUpper = sGUID.Trim.ToUpper Then
                                            bFound = True
                                            Exit For
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        ' Exit For leaves iCount at the index of the match. When nothing matches,
                        ' iCount ends past the last index, and bFound keeps it from being used.
                        If bFound = True Then
                            If iCount >= 0 Then
                                '** process/preview this button's
                                PassButtonClick2Preview(iCount)
                            End If
                        End If
                    End If
                    ' Lets the form handle pending messages between buttons while a long GUID list
                    ' is processed.
                    Application.DoEvents()
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the shader file exists, no abort is signalled, and mvp returns a list
    ''' with at least one comma. On any False path glob_Transitions is left unchanged, because it is
    ''' cleared only just before it is refilled.
    ''' </summary>
    Public Function glob_RequestTransitions() As Boolean
        Me.Text = ">Requesting Transitions. Please wait..."
        If System.IO.File.Exists(Application.StartupPath & "\TxEffect.cso") = False Then
            MsgBox("Missing Required File", MsgBoxStyle.Critical)
            LOG.AddMSG("Pixel shader file TxEffect.cso is missing", True)
            Return False
        Else
            ' Blocks the calling thread for three seconds before the abort check and the request.
            Thread.Sleep(3000)

            If aborting() = True Then
                Return False
            End If


            Dim sReturn As String = mvp.getAvailableTransitions

            ' A reply without a comma is rejected, so a one-item list counts as a failure. Because
            ' And does not short-circuit, both tests run.
            If sReturn.Trim <> "" And sReturn.Contains(",") = True Then

                ' Split keeps empty entries. "Fade,Wipe" gives 2 items, while "Fade,Wipe," gives
                ' 3, and the last one is an empty string that is also added.
                Dim sItems() As String = sReturn.Split(",")
                If Not (sItems Is Nothing) Then
                    LOG.AddMSG("GetTransitions returned " & sItems.Length.ToString & " items.")
                    If sItems.Length > 1 Then
                        glob_Transitions.Clear()
                        Dim sItem As String
                        For Each sItem In sItems
                            glob_Transitions.Add(sItem)
                        Next
                        sItem = Nothing
                        sItems = Nothing
                        sReturn = Nothing
                    Else
                        LOG.AddMSG("No Transitions were returned", True)
                        Return False
                    End If
                Else
                    LOG.AddMSG("No Transitions were returned", True)
                    Return False
                End If
            Else
                LOG.AddMSG("No Transitions were returned", True)
                Return False

            End If

        End If
        Return True
    End Function

    ''' <summary>
    ''' Follows the same steps as glob_RequestTransitions but checks for no file. The window title
    ''' is changed again after the three-second wait.
    ''' </summary>
    Public Function glob_RequestEasingCurves() As Boolean
        Me.Text = ">Requesting Curves. Please wait..."
        Thread.Sleep(3000)
        Me.Text = ">Requesting Easing Curves..."

        If aborting() = True Then
            Return False
        End If
        Dim sReturn As String = mvp.getAvailableEasingCurves

        ' A reply such as "Linear" with no comma fails here. glob_EaseinCurves is kept as it was,
        ' because it is cleared only on success.
        If sReturn.Trim <> "" And sReturn.Contains(",") = True Then

            Dim sItems() As String = sReturn.Split(",")
            If Not (sItems Is Nothing) Then
                LOG.AddMSG("GetEasingCurves returned " & sItems.Length.ToString & " items.")
                ' Length is compared to 1 for the same one-item rejection used for transitions.
                If sItems.Length > 1 Then
                    glob_EaseinCurves.Clear()
                    Dim sItem As String
                    For Each sItem In sItems
                        glob_EaseinCurves.Add(sItem)
                    Next
                    sItem = Nothing
                    sItems = Nothing
                    sReturn = Nothing
                Else
                    LOG.AddMSG("No Easing Curves were returned", True)
                    Return False
                End If
            Else
                LOG.AddMSG("No Easing Curves were returned", True)
                Return False
            End If
        Else
            LOG.AddMSG("No Easing Curves were returned", True)
            Return False
        End If


        Return True
    End Function

    Private Sub frmUI_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        'this prevents any transparent windows from loading in the upper left hand corner of teh screen.
        Me.WindowState = FormWindowState.Normal
    End Sub


    ''' <summary>
    ''' A right-click on any of the four input group boxes opens the rename prompt for that input
    ''' number.
    ''' </summary>
    Private Sub gbxInput1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gbxInput1.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            SetSDIInputDescription(1)
        End If
    End Sub

    Private Sub gbxInput2_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gbxInput2.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            SetSDIInputDescription(2)
        End If
    End Sub

    Private Sub gbxInput3_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gbxInput3.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            SetSDIInputDescription(3)
        End If
    End Sub

    Private Sub gbxInput4_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gbxInput4.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            SetSDIInputDescription(4)
        End If
    End Sub

    ''' <summary>
    ''' Numbers outside 1 to 4 are ignored. The typed text is cleaned with CleanString4Paths and
    ''' trimmed. An empty result leaves everything unchanged, and this includes a cancelled
    ''' InputBox, which returns an empty string.
    ''' </summary>
    Private Sub SetSDIInputDescription(ByVal iInput As Integer)
        Dim MyText As String
        If iInput >= 1 And iInput <= 4 Then
            MyText = InputBox("Enter New Description", "Change Input Label")
            MyText = CleanString4Paths(MyText).Trim
            If MyText <> "" Then
                ' Nothing is stored or saved when glob_BlackmagicSetings is Nothing, even though
                ' the new label is written to glob_ProgramSettings.
                If Not (glob_BlackmagicSetings Is Nothing) Then
                    Select Case iInput
                        Case 1
                            glob_ProgramSettings.Switcher_Input1_SourceDesc = MyText
                            gbxInput1.Text = MyText
                        Case 2
                            glob_ProgramSettings.Switcher_Input2_SourceDesc = MyText
                            gbxInput2.Text = MyText
                        Case 3
                            glob_ProgramSettings.Switcher_Input3_SourceDesc = MyText
                            gbxInput3.Text = MyText
                        Case 4
                            glob_ProgramSettings.Switcher_Input4_SourceDesc = MyText
                            gbxInput4.Text = MyText
                    End Select
                    ' Saves the settings once, after whichever input was updated, so the new label
                    ' is persisted together with the group box caption.
                    SaveGlobProgramSettings()

                End If
            End If
        End If

    End Sub


    Private Sub flpUcPlayControls_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles flpUcPlayControls.Scroll

    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base Dispose run even if disposing the components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
