' Drives the video switcher part of the main form and loads two lists at startup. Clicking an
' input preview panel or the BLK/CLR icon calls setSwitcherInput, which sends that input to every
' unlocked display control and then recolors the input group boxes and icons. The transition radio
' buttons write the chosen transition name into
' glob_BlackmagicSetings.Switcher_SelectedTransition, and every switcher click passes that value
' along, so the last checked transition applies to later switches. Scheduler events replay media
' buttons by GUID through PassButtonClick2Preview. Two request functions each wait three seconds,
' ask mvp for a comma-separated list and refill a global list only when the reply passes their
' checks.
Imports System
Imports System.IO
Imports System.ComponentModel
Imports System.Threading
Imports Newtonsoft.Json
Imports MySql.Data.MySqlClient

Partial Public Class frmUI
    Inherits System.Windows.Forms.Form

#Region "Variables"
    ''' <summary>
    ''' Starts at -1 before any button tag has been recorded.
    ''' </summary>
    Dim iSelectedButtonTagNumber As Integer = -1
    Private WithEvents tmrLicenseCheck As New System.Windows.Forms.Timer
    ''' <summary>
    ''' Created with the form, so it exists before any handler in this class runs.
    ''' </summary>
    Public myMonitors As New Display_Settings.Display_Settings

    ''' <summary>
    ''' Defaults to True; bRestartNeeded below defaults to False until other code sets it.
    ''' </summary>
    Public bConfirmFormClose As Boolean = True
    Public bRestartNeeded As Boolean = False

    Public fsplash As New splsh_Launchpad

    ''' <summary>
    ''' Three separate frmProgramWindow instances are built when frmUI is constructed, not when
    ''' first shown.
    ''' </summary>
    Private _PgmWindow As New frmProgramWindow
    Private _SDI1Form As New frmProgramWindow
    Private _SDI2Form As New frmProgramWindow

    Private WithEvents myClsUnlock As New clsUnlock
    ''' <summary>
    ''' Declared As Object, so any code that reads this value must convert it to a number before
    ''' doing arithmetic with it.
    ''' </summary>
    Private _PreloadTimeOutValMs As Object = 5000
    Private WithEvents bgNetSend As BackgroundWorker = New BackgroundWorker
    ''' <summary>
    ''' The negative members name failure outcomes and the members from zero up name non-error
    ''' states, so checking the sign of a value separates the two groups.
    ''' </summary>
    Enum _PreloadResult
        Preloading = 0
        Ok = 1
        NotRequired = 2
        Ignore = 3
        Err = -1
        NotSupported = -2
        NotImplemented = -3
        FileNotFound = -4
        TimedOut = -5
    End Enum

#End Region

    ''' <summary>
    ''' Channel number, clip path, file extension and three flags describe one clip request. The
    ''' delegate types below all take a clsRemoteClipOption, except StopAudio_Delegate and
    ''' PassButtonClick2Preview_delegate.
    ''' </summary>
    Public Delegate Sub DelegateUCEvent(ByVal ChannelNumber As Integer, ByVal ClipPath As String, ByVal FileExtention As String, ByVal bByPassPreview As Boolean, ByVal sLoop As Boolean, ByVal bTempHideBug As Boolean)
    Public Delegate Sub PassAudio_Delegate(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Delegate Sub PassButtonClick2Preview_delegate(ByVal iTag As Integer)
    Public Delegate Sub PassMedia_Delegate(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Delegate Sub PlayPreloaded_Delegate(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Delegate Sub Play_AudioPL_Delegate(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Delegate Sub Play_BugPL_Delegate(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Delegate Sub Play_VidPL_Delegate(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Delegate Sub SetLiveVideoCommand_Delegate(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Delegate Sub StopAudio_Delegate()
    Public Delegate Sub StopBug_Delegate(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Public Delegate Sub StopMedia_Delegate(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Switches every unlocked display to the given input, then repaints the input highlights.
    ''' Channels "1" to "4" come from the preview panels, "5" from the BLK icon and "6" from the CLR
    ''' icon.
    ''' </summary>
    Private Sub setSwitcherInput(ByVal sChannelNumber As String, ByVal sTransitionName As String)
        Dim lastchannel As Integer = -1

        ' With no Displays array, or an empty one, nothing is sent and the highlights are left as
        ' they are.
        If Displays Is Nothing Then Exit Sub
        If Displays.Length <= 0 Then Exit Sub

        ' The loops index ucPlayCntrl from 0 to Displays.Length - 1, so ucPlayCntrl must hold at
        ' least as many controls as Displays.
        Dim iCount = Displays.Length

        If Not sChannelNumber.Trim = "" Then


            ' IsNumeric accepts text such as " 1" or "01", but the Select below matches exact
            ' strings only. Such input, or a number above 6, sends nothing but still reaches the
            ' highlight code.
            If IsNumeric(sChannelNumber) Then

                Select Case sChannelNumber

                    Case "1"

                        If iCount > -1 Then
                            For i = 0 To iCount - 1
                                ' A locked display is skipped, so its input stays the same while
                                ' the other displays switch.
                                If ucPlayCntrl(i).Locked Then
                                    'Ignore command because this DISPLAY (uc_PlayCntrl) is locked.
                                Else
                                    ucPlayCntrl(i).SwitchLiveInput("1", sTransitionName)
                                End If
                            Next
                        End If

                    Case "2"

                        If iCount > -1 Then
                            For i = 0 To iCount - 1
                                If ucPlayCntrl(i).Locked Then
                                    'Ignore command because this DISPLAY (uc_PlayCntrl) is locked.
                                Else
                                    ucPlayCntrl(i).SwitchLiveInput("2", sTransitionName)
                                End If
                            Next
                        End If

                    Case "3"

                        If iCount > -1 Then
                            For i = 0 To iCount - 1
                                If ucPlayCntrl(i).Locked Then
                                    'Ignore command because this DISPLAY (uc_PlayCntrl) is locked.
                                Else
                                    ucPlayCntrl(i).SwitchLiveInput("3", sTransitionName)
                                End If
                            Next
                        End If

                    Case "4"

                        If iCount > -1 Then
                            For i = 0 To iCount - 1
                                If ucPlayCntrl(i).Locked Then
                                    'Ignore command because this DISPLAY (uc_PlayCntrl) is locked.
                                Else
                                    ucPlayCntrl(i).SwitchLiveInput("4", sTransitionName)
                                End If
                            Next
                        End If

                    Case "5"

                        If iCount > -1 Then
                            For i = 0 To iCount - 1
                                If ucPlayCntrl(i).Locked Then
                                    'Ignore command because this DISPLAY (uc_PlayCntrl) is locked.
                                Else
                                    ucPlayCntrl(i).SwitchLiveInput("5", sTransitionName)
                                End If
                            Next
                        End If


                    Case "6"

                        If iCount > -1 Then
                            For i = 0 To iCount - 1
                                If ucPlayCntrl(i).Locked Then
                                    'Ignore command because this DISPLAY (uc_PlayCntrl) is locked.
                                Else
                                    ucPlayCntrl(i).SwitchLiveInput("6", sTransitionName)
                                End If
                            Next
                        End If

                End Select

            End If
        End If

        ' Both colors use alpha 155, so they are partly transparent. Green marks the selected
        ' input and near-black marks the others.
        Dim oSelectedColor As Color = Color.FromArgb(155, 55, 220, 39)
        Dim oNotSelectedColor As Color = Color.FromArgb(155, 10, 10, 10)

        ' Highlighting follows the stored Switcher_SelectedInput, not the sChannelNumber argument.
        ' It therefore shows whatever value that setting holds after the switch calls above. A
        ' value that matches no case leaves every color and icon as it was.
        Select Case glob_BlackmagicSetings.Switcher_SelectedInput

            Case glob_BlackmagicSetings.Switcher_Input1
                Me.gbxInput1.GroupBorderColor = oSelectedColor
                Me.gbxInput1.TextBackColor = oSelectedColor

                Me.gbxInput2.GroupBorderColor = Color.Silver
                Me.gbxInput2.TextBackColor = oNotSelectedColor

                Me.gbxInput3.GroupBorderColor = Color.Silver
                Me.gbxInput3.TextBackColor = oNotSelectedColor

                Me.gbxInput4.GroupBorderColor = Color.Silver
                Me.gbxInput4.TextBackColor = oNotSelectedColor

                'switcher icons

                picInput_Misc_BLK.BackgroundImage = My.Resources.SW_BLK_WHITE
                picInput_Misc_CLR.BackgroundImage = My.Resources.SW_CLR_WHITE

            Case glob_BlackmagicSetings.Switcher_Input2
                Me.gbxInput1.GroupBorderColor = Color.Silver
                Me.gbxInput1.TextBackColor = oNotSelectedColor

                Me.gbxInput2.GroupBorderColor = oSelectedColor
                Me.gbxInput2.TextBackColor = oSelectedColor

                Me.gbxInput3.GroupBorderColor = Color.Silver
                Me.gbxInput3.TextBackColor = oNotSelectedColor

                Me.gbxInput4.GroupBorderColor = Color.Silver
                Me.gbxInput4.TextBackColor = oNotSelectedColor

                'switcher icons

                picInput_Misc_BLK.BackgroundImage = My.Resources.SW_BLK_WHITE
                picInput_Misc_CLR.BackgroundImage = My.Resources.SW_CLR_WHITE

            Case glob_BlackmagicSetings.Switcher_Input3
                Me.gbxInput1.GroupBorderColor = Color.Silver
                Me.gbxInput1.TextBackColor = oNotSelectedColor

                Me.gbxInput2.GroupBorderColor = Color.Silver
                Me.gbxInput2.TextBackColor = oNotSelectedColor

                Me.gbxInput3.GroupBorderColor = oSelectedColor
                Me.gbxInput3.TextBackColor = oSelectedColor

                Me.gbxInput4.GroupBorderColor = Color.Silver
                Me.gbxInput4.TextBackColor = oNotSelectedColor
                'switcher icons

                picInput_Misc_BLK.BackgroundImage = My.Resources.SW_BLK_WHITE
                picInput_Misc_CLR.BackgroundImage = My.Resources.SW_CLR_WHITE

            Case glob_BlackmagicSetings.Switcher_Input4
                Me.gbxInput1.GroupBorderColor = Color.Silver
                Me.gbxInput1.TextBackColor = oNotSelectedColor

                Me.gbxInput2.GroupBorderColor = Color.Silver
                Me.gbxInput2.TextBackColor = oNotSelectedColor

                Me.gbxInput3.GroupBorderColor = Color.Silver
                Me.gbxInput3.TextBackColor = oNotSelectedColor

                Me.gbxInput4.GroupBorderColor = oSelectedColor
                Me.gbxInput4.TextBackColor = oSelectedColor
                'switcher icons

                picInput_Misc_BLK.BackgroundImage = My.Resources.SW_BLK_WHITE
                picInput_Misc_CLR.BackgroundImage = My.Resources.SW_CLR_WHITE

            ' For the literal BLK or CLR states, all four group boxes are drawn as not selected
            ' and only the matching icon turns green.
            Case "BLK"
                Me.gbxInput1.GroupBorderColor = Color.Silver
                Me.gbxInput1.TextBackColor = oNotSelectedColor

                Me.gbxInput2.GroupBorderColor = Color.Silver
                Me.gbxInput2.TextBackColor = oNotSelectedColor

                Me.gbxInput3.GroupBorderColor = Color.Silver
                Me.gbxInput3.TextBackColor = oNotSelectedColor

                Me.gbxInput4.GroupBorderColor = Color.Silver
                Me.gbxInput4.TextBackColor = oNotSelectedColor

                'switcher icons

                picInput_Misc_BLK.BackgroundImage = My.Resources.SW_BLK_GREEN
                picInput_Misc_CLR.BackgroundImage = My.Resources.SW_CLR_WHITE

            Case "CLR"
                Me.gbxInput1.GroupBorderColor = Color.Silver
                Me.gbxInput1.TextBackColor = oNotSelectedColor

                Me.gbxInput2.GroupBorderColor = Color.Silver
                Me.gbxInput2.TextBackColor = oNotSelectedColor

                Me.gbxInput3.GroupBorderColor = Color.Silver
                Me.gbxInput3.TextBackColor = oNotSelectedColor

                Me.gbxInput4.GroupBorderColor = Color.Silver
                Me.gbxInput4.TextBackColor = oNotSelectedColor

                'switcher icons

                picInput_Misc_BLK.BackgroundImage = My.Resources.SW_BLK_WHITE
                picInput_Misc_CLR.BackgroundImage = My.Resources.SW_CLR_GREEN

        End Select
        ' The boxes and icons are invalidated whether or not a case matched, so they redraw with
        ' their current settings.
        gbxInput1.Invalidate()
        gbxInput2.Invalidate()
        gbxInput3.Invalidate()
        gbxInput4.Invalidate()

        picInput_Misc_BLK.Invalidate()
        picInput_Misc_CLR.Invalidate()

    End Sub
    Private Sub picInput_Misc_BLK_MouseUp(sender As Object, e As MouseEventArgs) Handles picInput_Misc_BLK.MouseUp
        ' The BLK icon maps to channel "5" and uses the transition currently stored in the
        ' settings.
        setSwitcherInput("5", glob_BlackmagicSetings.Switcher_SelectedTransition)
    End Sub

    Private Sub picInput_Misc_CLR_MouseUp(sender As Object, e As MouseEventArgs) Handles picInput_Misc_CLR.MouseUp
        ' The CLR icon maps to channel "6".
        setSwitcherInput("6", glob_BlackmagicSetings.Switcher_SelectedTransition)
    End Sub

    Private Sub pnlInput1_Preview_MouseHover(sender As Object, e As EventArgs) Handles pnlInput1_Preview.MouseHover
        ' The tooltip text is read again on every hover, so changes to the short description show
        ' up without rebuilding the form.
        ToolTip1.SetToolTip(pnlInput1_Preview, glob_BlackmagicSetings.Switcher_Input1_ShortDesc)
    End Sub

    Private Sub pnlInput2_Preview_MouseHover(sender As Object, e As EventArgs) Handles pnlInput2_Preview.MouseHover
        ToolTip1.SetToolTip(pnlInput2_Preview, glob_BlackmagicSetings.Switcher_Input2_ShortDesc)
    End Sub

    Private Sub pnlInput3_Preview_MouseHover(sender As Object, e As EventArgs) Handles pnlInput3_Preview.MouseHover
        ToolTip1.SetToolTip(pnlInput3_Preview, glob_BlackmagicSetings.Switcher_Input3_ShortDesc)
    End Sub

    Private Sub pnlInput4_Preview_MouseHover(sender As Object, e As EventArgs) Handles pnlInput4_Preview.MouseHover
        ToolTip1.SetToolTip(pnlInput4_Preview, glob_BlackmagicSetings.Switcher_Input4_ShortDesc)
    End Sub

    Private Sub pnlInput1_Preview_MouseUp(sender As Object, e As MouseEventArgs) Handles pnlInput1_Preview.MouseUp
        ' Each preview panel sends its own input number. The transition is read from the shared
        ' setting at click time.
        setSwitcherInput("1", glob_BlackmagicSetings.Switcher_SelectedTransition)
    End Sub

    Private Sub pnlInput2_Preview_MouseUp(sender As Object, e As MouseEventArgs) Handles pnlInput2_Preview.MouseUp
        setSwitcherInput("2", glob_BlackmagicSetings.Switcher_SelectedTransition)
    End Sub

    Private Sub pnlInput3_Preview_MouseUp(sender As Object, e As MouseEventArgs) Handles pnlInput3_Preview.MouseUp
        setSwitcherInput("3", glob_BlackmagicSetings.Switcher_SelectedTransition)
    End Sub

    Private Sub pnlInput4_Preview_MouseUp(sender As Object, e As MouseEventArgs) Handles pnlInput4_Preview.MouseUp
        setSwitcherInput("4", glob_BlackmagicSetings.Switcher_SelectedTransition)
    End Sub

    Private Sub rbShowSwitcher_CheckedChanged(sender As Object, e As EventArgs) Handles rbShowSwitcher.CheckedChanged
        ' CheckedChanged fires for both the button losing and the button gaining the check. Only
        ' the checked one acts, so the two panels are never both visible after a switch.
        If rbShowSwitcher.Checked Then
            pnlSwitcherPreviews.Visible = True
            pnlSwitcherTransitions.Visible = False

            rbShowSwitcher.BackColor = Color.Green
            rbShowTransitions.BackColor = Color.DarkGray
        End If
    End Sub

    Private Sub rbShowTransitions_CheckedChanged(sender As Object, e As EventArgs) Handles rbShowTransitions.CheckedChanged
        If rbShowTransitions.Checked Then
            pnlSwitcherPreviews.Visible = False
            pnlSwitcherTransitions.Visible = True

            rbShowSwitcher.BackColor = Color.DarkGray
            rbShowTransitions.BackColor = Color.Green
        End If
    End Sub

    ''' <summary>
    ''' One handler serves all six transition buttons. Every icon is reset to white, then only the
    ''' checked button turns green and stores its name.
    ''' </summary>
    Private Sub rbTrans_Cut_CheckedChanged(sender As Object, e As EventArgs) Handles rbTrans_Cut.CheckedChanged, rbTrans_Fade.CheckedChanged, rbTrans_WipeLeft.CheckedChanged, rbTrans_WipeDown.CheckedChanged, rbTrans_WipeRight.CheckedChanged, rbTrans_WipeUp.CheckedChanged
        rbTrans_Cut.BackgroundImage = My.Resources.cut_white
        rbTrans_Fade.BackgroundImage = My.Resources.fade_white
        rbTrans_WipeUp.BackgroundImage = My.Resources.wipe_up_white
        rbTrans_WipeRight.BackgroundImage = My.Resources.wipe_right_white
        rbTrans_WipeDown.BackgroundImage = My.Resources.wipe_down_white
        rbTrans_WipeLeft.BackgroundImage = My.Resources.wipe_left_white


        ' The stored names differ from the control names: Fade stores "Crossfade" and the wipes
        ' store underscore forms such as "Wipe_Up". These strings are what the click handlers pass
        ' to SwitchLiveInput. If no button is checked, every icon stays white and the stored
        ' transition is unchanged.
        If rbTrans_Cut.Checked Then
            rbTrans_Cut.BackgroundImage = My.Resources.cut_green
            glob_BlackmagicSetings.Switcher_SelectedTransition = "Cut"

        ElseIf rbTrans_Fade.Checked Then
            rbTrans_Fade.BackgroundImage = My.Resources.fade_green
            glob_BlackmagicSetings.Switcher_SelectedTransition = "Crossfade"

        ElseIf rbTrans_WipeUp.Checked Then
            rbTrans_WipeUp.BackgroundImage = My.Resources.wipe_up_green
            glob_BlackmagicSetings.Switcher_SelectedTransition = "Wipe_Up"

        ElseIf rbTrans_WipeRight.Checked Then
            rbTrans_WipeRight.BackgroundImage = My.Resources.wipe_right_green
            glob_BlackmagicSetings.Switcher_SelectedTransition = "Wipe_Right"

        ElseIf rbTrans_WipeDown.Checked Then
            rbTrans_WipeDown.BackgroundImage = My.Resources.wipe_down_green
            glob_BlackmagicSetings.Switcher_SelectedTransition = "Wipe_Down"

        ElseIf rbTrans_WipeLeft.Checked Then
            rbTrans_WipeLeft.BackgroundImage = My.Resources.wipe_left_green
            glob_BlackmagicSetings.Switcher_SelectedTransition = "Wipe_Left"

        End If
    End Sub
    Private Sub frmUI_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress


    End Sub

    Private Sub frmUI_QueryAccessibilityHelp(sender As Object, e As QueryAccessibilityHelpEventArgs) Handles Me.QueryAccessibilityHelp

    End Sub

    Private Sub EndUserLicenseAgreementToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EndUserLicenseAgreementToolStripMenuItem.Click
        ' The agreement checkbox is hidden, so the dialog only displays the text. Its result is
        ' not used.
        Dim dia As New diaEULA
        dia.bShowAgreementCheckbox = False
        Dim dlgResult As DialogResult = dia.ShowDialog(Me)
        ' Close and Dispose run right after the modal dialog returns, so each menu click builds a
        ' new dialog.
        dia.Close()
        dia.Dispose()

    End Sub

    ''' <summary>
    ''' Replays scheduled media buttons by GUID. Each GUID is compared, trimmed and without regard
    ''' to case, with every ButtonGUID on the current page, and the first match is sent to
    ''' PassButtonClick2Preview.
    ''' </summary>
    Private Sub UcButtonScheduler1_CallTheseButtonGUIDs(ByVal lstGUIDS As List(Of String)) Handles UcButtonScheduler1.CallTheseButtonGUIDs
        If lstGUIDS Is Nothing Then Exit Sub
        If lstGUIDS.Count <= 0 Then Exit Sub
        ' A missing page or a missing button array ends the call before any GUID is tried.
        If glob_ButtonPage Is Nothing OrElse glob_ButtonPage.MediaButtons Is Nothing Then Exit Sub

        Dim sGUID As String = ""
        Dim bFound As Boolean
        Dim iIndex As Integer

        ' Duplicate GUIDs each trigger the button again. For example, " abc" and "ABC" that both
        ' match index 2 call PassButtonClick2Preview(2) twice.
        For Each sGUID In lstGUIDS
            If sGUID <> "" Then
                ' bFound has to be reset for each GUID. When no match exists, the For loop leaves
                ' iIndex equal to MediaButtons.Length rather than -1, so bFound alone tells a hit
                ' from a miss.
                iIndex = -1
                bFound = False
                For iIndex = 0 To glob_ButtonPage.MediaButtons.Length - 1
                    If glob_ButtonPage.MediaButtons(iIndex).ButtonGUID.Trim.ToUpper = sGUID.Trim.ToUpper Then
                        bFound = True
                        Exit For
                    End If
                Next
                If bFound And iIndex >= 0 Then
                    PassButtonClick2Preview(iIndex)
                End If
            End If
            ' Pending window messages are processed after each GUID, including blank ones, so the
            ' form stays responsive while several buttons are replayed.
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' Fills glob_Transitions from mvp and returns True only when a usable list was stored. Every
    ''' failure path returns False and leaves the previous list untouched, because Clear runs only
    ''' after validation.
    ''' </summary>
    Public Function glob_RequestTransitions() As Boolean
        Me.Text = ">Requesting Transitions. Please wait..."

        ' TxEffect.cso must be in the application startup folder. Without it, the user sees a
        ' critical message box and the function returns False before mvp is called.
        If Not File.Exists(Application.StartupPath & "\TxEffect.cso") Then
            MsgBox("Missing Required File", MsgBoxStyle.Critical)
            LOG.AddMSG("Pixel shader file TxEffect.cso is missing", True)
            Return False
        End If

        ' This blocks the calling thread for three seconds before mvp is queried. The title text
        ' set above stays in place during that wait.
        Thread.Sleep(3000)

        ' Exit Function returns the Boolean default, False, so an abort is reported the same way
        ' as a failure.
        If aborting() Then Exit Function

        Dim sTransitions As String = mvp.getAvailableTransitions()
        ' A reply needs at least one comma to count. For example, "Cut" alone is rejected as no
        ' transitions, while "Cut,Fade" is split into two entries.
        If Not sTransitions.Trim = "" And sTransitions.Contains(",") Then
            Dim aTransitions() As String
            Dim sItem As String
            aTransitions = sTransitions.Split(","c)
            If aTransitions IsNot Nothing Then
                LOG.AddMSG("GetTransitions returned " & aTransitions.Length.ToString & " items.", False)
                ' Once a comma is present, Split always yields at least two elements, so this
                ' branch is taken whenever the comma test passed.
                If aTransitions.Length > 1 Then
                    glob_Transitions.Clear()
                    ' Items are added exactly as split, without trimming and without removing
                    ' empties. "Cut, Fade," therefore stores "Cut", " Fade" and "".
                    For Each sItem In aTransitions
                        glob_Transitions.Add(sItem)
                    Next
                    sItem = Nothing
                Else
                    LOG.AddMSG("No Transitions were returned", True)
                    Return False
                End If
            Else
                LOG.AddMSG("No Transitions were returned", True)
                Return False
            End If
            aTransitions = Nothing
        Else
            LOG.AddMSG("No Transitions were returned", True)
            Return False
        End If
        sTransitions = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Follows the same steps as glob_RequestTransitions for easing curves, but without the shader
    ''' file check. glob_EaseinCurves is cleared and refilled only when the reply contains a comma.
    ''' </summary>
    Public Function glob_RequestEasingCurves() As Boolean
        Me.Text = ">Requesting Curves. Please wait..."

        ' The same three-second blocking wait comes before the title changes to its second message
        ' and before the abort check.
        Thread.Sleep(3000)

        Me.Text = ">Requesting Easing Curves..."

        If aborting() Then Exit Function

        Dim sCurves As String = mvp.getAvailableEasingCurves()
        ' As with transitions, a single curve name with no comma counts as no curves, and the
        ' function returns False.
        If Not sCurves.Trim = "" And sCurves.Contains(",") Then
            Dim aCurves() As String
            Dim sItem As String
            aCurves = sCurves.Split(","c)
            If aCurves IsNot Nothing Then
                LOG.AddMSG("GetEasingCurves returned " & aCurves.Length.ToString & " items.", False)
                If aCurves.Length > 1 Then
                    glob_EaseinCurves.Clear()
                    ' Entries keep any surrounding spaces, and empty entries from doubled or
                    ' trailing commas are stored as well.
                    For Each sItem In aCurves
                        glob_EaseinCurves.Add(sItem)
                    Next
                    sItem = Nothing
                Else
                    LOG.AddMSG("No Easing Curves were returned", True)
                    Return False
                End If
            Else
                LOG.AddMSG("No Easing Curves were returned", True)
                Return False
            End If
            aCurves = Nothing
        Else
            LOG.AddMSG("No Easing Curves were returned", True)
            Return False
        End If
        sCurves = Nothing
        Return True
    End Function

    Private Sub frmUI_Shown(sender As Object, e As EventArgs) Handles Me.Shown

    End Sub
End Class
