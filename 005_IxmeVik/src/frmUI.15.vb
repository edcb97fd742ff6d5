' Handles several of the main form's interaction paths: mouse-wheel scrolling of the selected tab
' panel, creating a new content folder followed by a forced close, pinning the window to the
' screen origin, and a live-input switcher. The switcher starts with INIT_LoadLivePreviews, which
' builds one preview sign per matched capture device through the mvp object. A timer polls each
' input's signal format into the short descriptions that the hover tooltips show. Clicking a
' preview panel or the BLK or CLR picture passes a channel string and the last stored transition
' into setSwitcherInput. That method forwards them to every unlocked player control and repaints
' the input highlights, with shared settings objects carrying the selected transition, selected
' input and per-input descriptions between these handlers.
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Net.Mail
Imports MySql.Data.MySqlClient
Imports System.IO
Imports MVPAPI
Imports miniRack
Imports Un4seen.Bass

Partial Public Class frmUI
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Scrolls only the panel whose tab radio button in gboxTabSelect is checked, by a fixed
    ''' distance per wheel event; how many notches the event carries does not change the step size.
    ''' </summary>
    Private Sub frmUI_MouseWheel(sender As Object, e As MouseEventArgs) Handles Me.MouseWheel
        'Thumb wheel scrolling, ooiee ooiee

        'calculate the scroll direction from the wheel delta
        Dim scrollLines As Integer = CInt(e.Delta * SystemInformation.MouseWheelScrollLines / 120)

        'Default scroll value for mouse wheel
        Dim iScrollBy As Integer = Panel1.VerticalScroll.SmallChange + 20
        ' Only the sign of scrollLines is used. One notch up gives Delta 120, and with 3 lines per
        ' notch scrollLines is 3, so the step turns negative and the panel moves up. A notch down
        ' gives -3 and a positive step. With SmallChange 10 the step is 30 pixels either way.
        If scrollLines > 0 Then iScrollBy *= -1

        Dim tmpCntrl As Control
        Dim tmpRadio As RadioButton
        ' Every checked radio button in the group is acted on; with a normal single-choice group
        ' that means one panel per wheel event.
        For Each tmpCntrl In gboxTabSelect.Controls
            If TypeOf tmpCntrl Is RadioButton Then
                tmpRadio = CType(tmpCntrl, RadioButton)
                If tmpRadio.Checked = True Then
                    ' Tag is an Object compared late-bound against 1 to 10, so a numeric Tag or a
                    ' string such as "3" selects the matching PanelN; any other Tag scrolls
                    ' nothing.
                    Select Case tmpRadio.Tag
                        Case Is = 1
                            ' A step that would push the value below zero is replaced by setting
                            ' it to 0. At value 10 with a step of -30 the sum is -20, so the panel
                            ' snaps to the top. PerformLayout follows each assignment so the panel
                            ' lays out its children against the new scroll value.
                            If (Panel1.VerticalScroll.Value) + iScrollBy >= 0 Then
                                Panel1.VerticalScroll.Value = Panel1.VerticalScroll.Value + iScrollBy
                                Panel1.PerformLayout()
                            Else
                                Panel1.VerticalScroll.Value = 0
                                Panel1.PerformLayout()
                            End If
                        Case Is = 2
                            If (Panel2.VerticalScroll.Value) + iScrollBy >= 0 Then
                                Panel2.VerticalScroll.Value = Panel2.VerticalScroll.Value + iScrollBy
                                Panel2.PerformLayout()
                            Else
                                Panel2.VerticalScroll.Value = 0
                                Panel2.PerformLayout()
                            End If
                        Case Is = 3
                            If (Panel3.VerticalScroll.Value) + iScrollBy >= 0 Then
                                Panel3.VerticalScroll.Value = Panel3.VerticalScroll.Value + iScrollBy
                                Panel3.PerformLayout()
                            Else
                                Panel3.VerticalScroll.Value = 0
                                Panel3.PerformLayout()
                            End If
                        Case Is = 4
                            If (Panel4.VerticalScroll.Value) + iScrollBy >= 0 Then
                                Panel4.VerticalScroll.Value = Panel4.VerticalScroll.Value + iScrollBy
                                Panel4.PerformLayout()
                            Else
                                Panel4.VerticalScroll.Value = 0
                                Panel4.PerformLayout()
                            End If
                        Case Is = 5
                            If (Panel5.VerticalScroll.Value) + iScrollBy >= 0 Then
                                Panel5.VerticalScroll.Value = Panel5.VerticalScroll.Value + iScrollBy
                                Panel5.PerformLayout()
                            Else
                                Panel5.VerticalScroll.Value = 0
                                Panel5.PerformLayout()
                            End If
                        Case Is = 6
                            If (Panel6.VerticalScroll.Value) + iScrollBy >= 0 Then
                                Panel6.VerticalScroll.Value = Panel6.VerticalScroll.Value + iScrollBy
                                Panel6.PerformLayout()
                            Else
                                Panel6.VerticalScroll.Value = 0
                                Panel6.PerformLayout()
                            End If
                        Case Is = 7
                            If (Panel7.VerticalScroll.Value) + iScrollBy >= 0 Then
                                Panel7.VerticalScroll.Value = Panel7.VerticalScroll.Value + iScrollBy
                                Panel7.PerformLayout()
                            Else
                                Panel7.VerticalScroll.Value = 0
                                Panel7.PerformLayout()
                            End If
                        Case Is = 8
                            If (Panel8.VerticalScroll.Value) + iScrollBy >= 0 Then
                                Panel8.VerticalScroll.Value = Panel8.VerticalScroll.Value + iScrollBy
                                Panel8.PerformLayout()
                            Else
                                Panel8.VerticalScroll.Value = 0
                                Panel8.PerformLayout()
                            End If
                        Case Is = 9
                            If (Panel9.VerticalScroll.Value) + iScrollBy >= 0 Then
                                Panel9.VerticalScroll.Value = Panel9.VerticalScroll.Value + iScrollBy
                                Panel9.PerformLayout()
                            Else
                                Panel9.VerticalScroll.Value = 0
                                Panel9.PerformLayout()
                            End If
                        Case Is = 10
                            If (Panel10.VerticalScroll.Value) + iScrollBy >= 0 Then
                                Panel10.VerticalScroll.Value = Panel10.VerticalScroll.Value + iScrollBy
                                Panel10.PerformLayout()
                            Else
                                Panel10.VerticalScroll.Value = 0
                                Panel10.PerformLayout()
                            End If
                        Case Else
                    End Select
                End If
            End If
        Next

    End Sub

#Region "SUB MENU"
    ''' <summary>
    ''' Asks for a folder name, creates that folder under the system's content root with a marker
    ''' file and a copy of the display layouts, then asks for a restart and closes the form. A
    ''' folder that cannot be created, a missing layouts source or a failed copy ends the method
    ''' without the restart prompt.
    ''' </summary>
    Private Sub CreateNewContentFolderToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CreateNewContentFolderToolStripMenuItem.Click
        Dim bDoRestart As Boolean = False
        Dim mdResult As DialogResult = Windows.Forms.DialogResult.None
        Dim newFolderName As String = ""

        ' The dialog's text box is read after ShowDialog returns but before the Using block
        ' disposes the dialog. The name is trimmed, so an entry of only spaces counts as empty and
        ' nothing is created.
        Using md As New diaMsgBox("Building a new content folder will not remove your old content." & vbCrLf & "Enter the new folder name below", "Build New Content Folder", True, True, True, False, False, 1, diaMsgBox.FontSize.Font_16)
            mdResult = md.ShowDialog(Me)
            newFolderName = md.txtPassword.Text.Trim
            md.Close()
            md.Dispose()
        End Using

        ' Cancel, an empty name, or a missing or blank SystemName leaves bDoRestart False, so the
        ' method ends with the form still open.
        If mdResult = Windows.Forms.DialogResult.OK Then
            If String.IsNullOrEmpty(newFolderName) = False Then

                If glob_ProgramSettings Is Nothing = False Then
                    If glob_ProgramSettings.SystemName Is Nothing = False Then

                        ' The target path is GetPartition(), then LaunchpadContent\, the trimmed
                        ' SystemName and the new name; with SystemName " Main " and name "Show2"
                        ' it ends in LaunchpadContent\Main\Show2.
                        If String.IsNullOrEmpty(glob_ProgramSettings.SystemName.Trim) = False Then
                            'Does the Content folder Exists?
                            Dim cFolderPath As String = GetPartition() & "LaunchpadContent\" & glob_ProgramSettings.SystemName.ToString.Trim & "\" & newFolderName

                            ' A name that already exists under the content root is left untouched
                            ' and no restart is requested, so this method does not write into an
                            ' existing folder.
                            If Directory.Exists(cFolderPath) = False Then

                                'Create the Directory
                                Try
                                    ' A failed create is swallowed; the Exists check that follows
                                    ' decides whether to continue.
                                    Directory.CreateDirectory(cFolderPath)
                                Catch ex As Exception
                                End Try


                                If Directory.Exists(cFolderPath) = True Then
                                    'Create the _LaunchpadRoot.sys
                                    If glob_FileExists(cFolderPath & "\_LaunchpadRoot.sys") = False Then
                                        Try
                                            ' File.Create returns an open stream, which is
                                            ' disposed at once so the empty marker file is not
                                            ' left held open.
                                            File.Create(cFolderPath & "\_LaunchpadRoot.sys").Dispose()
                                        Catch ex As Exception
                                        End Try
                                    End If

                                    'Copy the DisplayLayouts
                                    If Directory.Exists(MediaDir & "DisplayLayouts") Then
                                        ' Layouts are copied only if the media directory has a
                                        ' DisplayLayouts folder. Without one, the new folder keeps
                                        ' just its marker file and no restart is requested.
                                        Try
                                            Directory.CreateDirectory(cFolderPath & "\DisplayLayouts")
                                        Catch ex As Exception
                                        End Try

                                        If Directory.Exists(MediaDir & "\DisplayLayouts") = True Then
                                            'Copy the onboard tv layouts.....
                                            Try
                                                ' CopyDirectory is called with overwrite True, so
                                                ' same-named files already in the target are
                                                ' replaced. An exception here leaves the method at
                                                ' once, skipping the restart prompt even though the
                                                ' folder now exists.
                                                My.Computer.FileSystem.CopyDirectory(MediaDir & "\DisplayLayouts", cFolderPath & "\DisplayLayouts", True)
                                            Catch ex As Exception
                                                Exit Sub
                                            End Try
                                        End If

                                        ' Reached after the copy succeeded, or after the copy was
                                        ' skipped by the inner Exists test.
                                        bDoRestart = True

                                    End If

                                End If

                            End If
                        End If
                    End If
                End If

            End If
        End If

        If bDoRestart = True Then
            ' Shown modally, so the message is acknowledged before the form closes.
            Using md = New diaMsgBox("Please restart LaunchPad to apply changes", "Restart Required", True, False, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                md.ShowDialog(Me)
                md.Close()
                If md Is Nothing = False Then md.Dispose()
            End Using

            ' bConfirmFormClose is cleared before Close is called, so anything in the closing path
            ' that reads it already sees False.
            bConfirmFormClose = False
            Me.Close()
        End If
    End Sub
#End Region

    Private Sub frmUI_LocationChanged(sender As Object, e As EventArgs) Handles Me.LocationChanged
        ' Any move that puts the left edge past 5 or the top past 5 snaps the form back to (0, 0).
        ' The reassignment raises LocationChanged again, but at (0, 0) the test fails, so it goes
        ' no deeper.
        If Me.Location.X > 5 Or Me.Location.Y > 5 Then Me.Location = New Point(0, 0)
    End Sub

#Region "SWITCHER INPUT"
    ''' <summary>
    ''' Binds live capture previews to the input panels. Each preview sign is sized from its panel's
    ''' width and height at the moment of the call, so the panels need their final size by then.
    ''' </summary>
    Private Sub INIT_LoadLivePreviews()
        'Set the Panels in the layout with the preview description names

        LoadPreviewDescriptions()

        'Load the Preview Panels
        Dim camCount As Int16 = mvp.GetNumCaptureDevices()
        ' The capture-device count is only logged; the matching below uses the names in
        ' lstAvailableInputDeviceNames instead.
        LOG.AddMSG("INIT_LoadLivePreviews: Cam Count " & camCount.ToString, False)

        'Preview Panels
        If glob_OutputSettings.lstAvailableInputDeviceNames Is Nothing = False Then
            ' All three conditions must hold and the name list must be non-empty; otherwise no
            ' preview is built and only the captions from LoadPreviewDescriptions change.
            If glob_OutputSettings.IsCardInstalled = True And glob_OutputSettings.AreAnyDevicesIn_InLineMode = True And glob_OutputSettings.lstAvailableInputDeviceNames.Count > 0 Then
                Dim panels() As Panel

                ' The model decides how many panels get previews. PRO_3G gets four, and PRO_4k
                ' gets two, with the input 3 and 4 boxes and panels also hidden. Any other model
                ' leaves the method before any preview is built.
                If glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.PRO_3G Then
                    panels = {pnlInput1_Preview, pnlInput2_Preview, pnlInput3_Preview, pnlInput4_Preview}
                ElseIf glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.PRO_4k Then
                    panels = {pnlInput1_Preview, pnlInput2_Preview}

                    'HIDE INPUT 3 AND 4 CONTROLS
                    gbxInput3.Visible = False
                    pnlInput3_Preview.Visible = False
                    gbxInput4.Visible = False
                    pnlInput4_Preview.Visible = False
                Else
                    Exit Sub
                End If

                For i = 0 To panels.Length - 1
                    ' Panel index i looks for input number i + 1, so index 0 looks for "1".
                    Dim CameraSourceInfo As String = (i + 1).ToString
                    Dim DeviceInfo As String = ""
                    Dim bFoundDevice As Boolean = False

                    ' The first non-empty device name, in list order, that contains the digit
                    ' wins; with names "Input 1" and "Input 2", panel index 1 picks "Input 2".
                    ' Matching is case-insensitive and by substring, so the digit may appear
                    ' anywhere in the name.
                    For Each dev As String In glob_OutputSettings.lstAvailableInputDeviceNames
                        DeviceInfo = dev
                        If String.IsNullOrEmpty(DeviceInfo) = False Then
                            If DeviceInfo.Trim.ToLower.Contains(CameraSourceInfo.Trim.ToLower) = True Then
                                bFoundDevice = True
                                Exit For
                            End If
                        End If
                    Next

                    ' A panel with no matching device gets no program window and stays blank.
                    If bFoundDevice = True Then
                        ' Held as an Object and multiplied by 1000 before CInt, so 120 becomes
                        ' 120000 milliseconds for the program window.
                        Dim previewSeconds As Object = 120

                        'Add a window for displaying our preview
                        mvp.AddProgramWindow3(panels(i).Handle.ToInt64, False, CInt(previewSeconds * 1000), 1000) 'Program window seems to use ms

                        ' The sign, its layer and its section are created in that order because
                        ' each call needs the ids returned by the one before, and openVideoDevice2
                        ' needs both the sign and layer ids.
                        Dim videoSignID As Int16 = mvp.AddPreviewSign(CUInt(panels(i).Width), CUInt(panels(i).Height))
                        ' Each sign gets a distinct name from the panel index, for example
                        ' __Preview0__ for the first panel.
                        mvp.setSignName(videoSignID, "__Preview" & i.ToString & "__")

                        Dim layerID As Int16 = mvp.AddLayer(videoSignID, "LIVE")

                        ' The section spans the full panel, passed as two identical rectangles
                        ' from (0, 0) to the panel's width and height.
                        Dim sectionID As Int16 = mvp.AddSection(videoSignID, layerID, 0, 0, panels(i).Width, panels(i).Height, 0, 0, panels(i).Width, panels(i).Height)
                        mvp.setSectionBkColor(videoSignID, layerID, sectionID, 0, 0, 0, 0)

                        mvp.setSignBkColor(videoSignID, 0, 0, 255, 255)
                        mvp.setSignProgramWindow(videoSignID, panels(i).Handle.ToInt64) 'Program window displays the animation sign (videoSignID)
                        mvp.setSignBrightness(videoSignID, 1.0F)

                        'Start up preview window
                        LOG.AddMSG("Opening Preview " & i.ToString & " Using " & DeviceInfo, False)
                        ' A failed open is logged as an error and the loop goes on to the next
                        ' panel, so one missing input does not stop the others.
                        If mvp.openVideoDevice2(videoSignID, layerID, DeviceInfo, False, 0, 0) = False Then LOG.AddMSG("Open Preview Windows : openVideoDevice2 Returned FALSE", True)

                    End If
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Each of the four input group boxes takes its caption from settings only when the stored
    ''' description is neither Nothing nor empty; otherwise the caption it already has stays.
    ''' </summary>
    Private Sub LoadPreviewDescriptions()
        'Load the Preview Panels
        If glob_ProgramSettings.Switcher_Input1_SourceDesc Is Nothing = False Then
            If glob_ProgramSettings.Switcher_Input1_SourceDesc <> "" Then gbxInput1.Text = glob_ProgramSettings.Switcher_Input1_SourceDesc
        End If

        If glob_ProgramSettings.Switcher_Input2_SourceDesc Is Nothing = False Then
            If glob_ProgramSettings.Switcher_Input2_SourceDesc <> "" Then gbxInput2.Text = glob_ProgramSettings.Switcher_Input2_SourceDesc
        End If

        If glob_ProgramSettings.Switcher_Input3_SourceDesc Is Nothing = False Then
            If glob_ProgramSettings.Switcher_Input3_SourceDesc <> "" Then gbxInput3.Text = glob_ProgramSettings.Switcher_Input3_SourceDesc
        End If

        If glob_ProgramSettings.Switcher_Input4_SourceDesc Is Nothing = False Then
            If glob_ProgramSettings.Switcher_Input4_SourceDesc <> "" Then gbxInput4.Text = glob_ProgramSettings.Switcher_Input4_SourceDesc
        End If
    End Sub

    ''' <summary>
    ''' Polls every listed input device on each tick and stores a readable format string per input,
    ''' which the preview panels' MouseHover handlers show as tooltips.
    ''' </summary>
    Private Sub tmrGetPreviewVideoFormat_Tick(sender As Object, e As EventArgs) Handles tmrGetPreviewVideoFormat.Tick
        'Cycle through the inputs and determine color format on input
        If glob_OutputSettings.lstAvailableInputDeviceNames Is Nothing = False Then
            If glob_OutputSettings.lstAvailableInputDeviceNames.Count > 0 Then
                For i = 0 To glob_OutputSettings.lstAvailableInputDeviceNames.Count - 1
                    Dim vidFormatString As String = ""
                    Dim subSignID As Int16 = 0
                    ' The sign id queried is the list index plus 10000, so the third device in the
                    ' list is queried as 10002. It comes from the list position, not from the
                    ' input number matched below.
                    Dim vidSignID As Int16 = CShort(i + 10000)

                    vidFormatString = mvp.getVideoSignalFormat(vidSignID, subSignID)
                    ' A blank answer becomes "No Source", and commas become spaces, so "a,b" is
                    ' stored as "a b".
                    If vidFormatString.Trim = "" Then vidFormatString = "No Source"
                    vidFormatString = vidFormatString.Replace(",", " ")

                    ' The digit tests run from 1 to 4 in order, so a device name containing two of
                    ' these digits fills only the lower-numbered input. A name with none of them
                    ' is polled, but its result is dropped.
                    If glob_OutputSettings.lstAvailableInputDeviceNames.Item(i).Contains("1") Then
                        'Make sure this is the correct input
                        glob_BlackmagicSetings.Switcher_Input1_ShortDesc = vidFormatString

                    ElseIf glob_OutputSettings.lstAvailableInputDeviceNames.Item(i).Contains("2") Then
                        'Make sure this is the correct input
                        glob_BlackmagicSetings.Switcher_Input2_ShortDesc = vidFormatString

                    ElseIf glob_OutputSettings.lstAvailableInputDeviceNames.Item(i).Contains("3") Then
                        'Make sure this is the correct input
                        glob_BlackmagicSetings.Switcher_Input3_ShortDesc = vidFormatString

                    ElseIf glob_OutputSettings.lstAvailableInputDeviceNames.Item(i).Contains("4") Then
                        'Make sure this is the correct input
                        glob_BlackmagicSetings.Switcher_Input4_ShortDesc = vidFormatString

                    End If
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sends a channel to every unlocked player control and then repaints the input highlights.
    ''' Channels "1" to "4" come from the preview panels, and "5" and "6" come from the BLK and CLR
    ''' pictures.
    ''' </summary>
    Private Sub setSwitcherInput(ByVal sChannelNumber As String, ByVal sTransitionName As String)
        Dim DisplayCount As Integer = -1
        ' When Displays is Nothing or empty, nothing happens, not even the repaint. ucPlayCntrl is
        ' indexed by the same positions, so it must hold at least Displays.Length entries.
        If Displays Is Nothing = False Then
            If Displays.Length > 0 Then
                DisplayCount = Displays.Length
                If DisplayCount <> -1 Then
                    ' A blank or non-numeric channel skips switching but still reaches the
                    ' highlight code below, as does a numeric channel outside 1 to 6.
                    If sChannelNumber.Trim <> "" AndAlso IsNumeric(sChannelNumber) Then
                        'A LIVE Button was pressed
                        Select Case sChannelNumber
                            ' The four input channels pass True as the third argument to
                            ' SwitchLiveInput, while 5 and 6 pass False.
                            Case Is = "1", "2", "3", "4"
                                For d = 0 To DisplayCount - 1
                                    ' A Locked player keeps its current source; only the other
                                    ' players switch.
                                    If ucPlayCntrl(d).Locked = False Then
                                        ucPlayCntrl(d).SwitchLiveInput(sChannelNumber, sTransitionName, True)
                                    End If
                                Next
                            Case Is = "5"
                                If DisplayCount > -1 Then
                                    For d = 0 To DisplayCount - 1
                                        If ucPlayCntrl(d).Locked = False Then
                                            ucPlayCntrl(d).SwitchLiveInput("5", sTransitionName, False)
                                        End If
                                    Next
                                End If
                            Case Is = "6"
                                If DisplayCount > -1 Then
                                    For d = 0 To DisplayCount - 1
                                        If ucPlayCntrl(d).Locked = False Then
                                            ucPlayCntrl(d).SwitchLiveInput("6", sTransitionName, False)
                                        End If
                                    Next
                                End If
                        End Select
                    End If

                    'Cut . Crossfade . Wipe_Up . Wipe_Down . Wipe_Left . Wipe_Right

                    Dim cG As Color = Color.FromArgb(155, 55, 220, 39)
                    ' Both colours carry alpha 155: cG is the green used for the active input's
                    ' border and caption, and cB is the near-black caption background of the
                    ' inactive ones.
                    Dim cB As Color = Color.FromArgb(155, 10, 10, 10)
                    ' The highlight follows the stored Switcher_SelectedInput, not sChannelNumber.
                    ' The tests run in the order 1, 2, 3, 4, blk, clr, so a value containing
                    ' several markers takes the first match.
                    If glob_BlackmagicSetings.Switcher_SelectedInput.Trim.ToLower.Contains("1") Then
                        gbxInput1.GroupBorderColor = cG
                        gbxInput1.TextBackColor = cG
                        gbxInput2.GroupBorderColor = Color.Silver
                        gbxInput2.TextBackColor = cB
                        gbxInput3.GroupBorderColor = Color.Silver
                        gbxInput3.TextBackColor = cB
                        gbxInput4.GroupBorderColor = Color.Silver
                        gbxInput4.TextBackColor = cB
                        picInput_Misc_BLK.BackgroundImage = My.Resources.SW_BLK_WHITE
                        picInput_Misc_CLR.BackgroundImage = My.Resources.SW_CLR_WHITE
                    ElseIf glob_BlackmagicSetings.Switcher_SelectedInput.Trim.ToLower.Contains("2") Then
                        gbxInput1.GroupBorderColor = Color.Silver
                        gbxInput1.TextBackColor = cB
                        gbxInput2.GroupBorderColor = cG
                        gbxInput2.TextBackColor = cG
                        gbxInput3.GroupBorderColor = Color.Silver
                        gbxInput3.TextBackColor = cB
                        gbxInput4.GroupBorderColor = Color.Silver
                        gbxInput4.TextBackColor = cB
                        picInput_Misc_BLK.BackgroundImage = My.Resources.SW_BLK_WHITE
                        picInput_Misc_CLR.BackgroundImage = My.Resources.SW_CLR_WHITE
                    ElseIf glob_BlackmagicSetings.Switcher_SelectedInput.Trim.ToLower.Contains("3") Then
                        gbxInput1.GroupBorderColor = Color.Silver
                        gbxInput1.TextBackColor = cB
                        gbxInput2.GroupBorderColor = Color.Silver
                        gbxInput2.TextBackColor = cB
                        gbxInput3.GroupBorderColor = cG
                        gbxInput3.TextBackColor = cG
                        gbxInput4.GroupBorderColor = Color.Silver
                        gbxInput4.TextBackColor = cB
                        picInput_Misc_BLK.BackgroundImage = My.Resources.SW_BLK_WHITE
                        picInput_Misc_CLR.BackgroundImage = My.Resources.SW_CLR_WHITE
                    ElseIf glob_BlackmagicSetings.Switcher_SelectedInput.Trim.ToLower.Contains("4") Then
                        gbxInput1.GroupBorderColor = Color.Silver
                        gbxInput1.TextBackColor = cB
                        gbxInput2.GroupBorderColor = Color.Silver
                        gbxInput2.TextBackColor = cB
                        gbxInput3.GroupBorderColor = Color.Silver
                        gbxInput3.TextBackColor = cB
                        gbxInput4.GroupBorderColor = cG
                        gbxInput4.TextBackColor = cG
                        picInput_Misc_BLK.BackgroundImage = My.Resources.SW_BLK_WHITE
                        picInput_Misc_CLR.BackgroundImage = My.Resources.SW_CLR_WHITE
                    ElseIf glob_BlackmagicSetings.Switcher_SelectedInput.Trim.ToLower.Contains("blk") Then
                        gbxInput1.GroupBorderColor = Color.Silver
                        gbxInput1.TextBackColor = cB
                        gbxInput2.GroupBorderColor = Color.Silver
                        gbxInput2.TextBackColor = cB
                        gbxInput3.GroupBorderColor = Color.Silver
                        gbxInput3.TextBackColor = cB
                        gbxInput4.GroupBorderColor = Color.Silver
                        gbxInput4.TextBackColor = cB
                        picInput_Misc_BLK.BackgroundImage = My.Resources.SW_BLK_GREEN
                        picInput_Misc_CLR.BackgroundImage = My.Resources.SW_CLR_WHITE
                    ElseIf glob_BlackmagicSetings.Switcher_SelectedInput.Trim.ToLower.Contains("clr") Then
                        gbxInput1.GroupBorderColor = Color.Silver
                        gbxInput1.TextBackColor = cB
                        gbxInput2.GroupBorderColor = Color.Silver
                        gbxInput2.TextBackColor = cB
                        gbxInput3.GroupBorderColor = Color.Silver
                        gbxInput3.TextBackColor = cB
                        gbxInput4.GroupBorderColor = Color.Silver
                        gbxInput4.TextBackColor = cB
                        picInput_Misc_BLK.BackgroundImage = My.Resources.SW_BLK_WHITE
                        picInput_Misc_CLR.BackgroundImage = My.Resources.SW_CLR_GREEN
                    Else
                        ' A selected input that matches none of the tests is drawn as if input 1
                        ' were active.
                        gbxInput1.GroupBorderColor = cG
                        gbxInput1.TextBackColor = cG
                        gbxInput2.GroupBorderColor = Color.Silver
                        gbxInput2.TextBackColor = cB
                        gbxInput3.GroupBorderColor = Color.Silver
                        gbxInput3.TextBackColor = cB
                        gbxInput4.GroupBorderColor = Color.Silver
                        gbxInput4.TextBackColor = cB
                        picInput_Misc_BLK.BackgroundImage = My.Resources.SW_BLK_WHITE
                        picInput_Misc_CLR.BackgroundImage = My.Resources.SW_CLR_WHITE
                    End If

                    ' Invalidate makes the group boxes and pictures repaint with the colours and
                    ' images just set.
                    gbxInput1.Invalidate()
                    gbxInput2.Invalidate()
                    gbxInput3.Invalidate()
                    gbxInput4.Invalidate()

                    picInput_Misc_BLK.Invalidate()
                    picInput_Misc_CLR.Invalidate()
                End If
            End If
        End If
    End Sub

    Private Sub picInput_Misc_BLK_MouseUp(sender As Object, e As MouseEventArgs) Handles picInput_Misc_BLK.MouseUp
        ' Falls back to "Cut" when the settings object or its stored transition is Nothing, so the
        ' click always sends some transition name; the CLR and preview-panel handlers use the same
        ' fallback.
        Dim curSelectedTransition As String = "Cut"
        If glob_ProgramSettings Is Nothing = False Then
            If glob_ProgramSettings.Switcher_SelectedTransition Is Nothing = False Then
                curSelectedTransition = glob_ProgramSettings.Switcher_SelectedTransition
            End If
        End If

        ' Channel "5" belongs to the BLK picture; the CLR picture below sends "6".
        setSwitcherInput("5", curSelectedTransition)
    End Sub
    Private Sub picInput_Misc_CLR_MouseUp(sender As Object, e As MouseEventArgs) Handles picInput_Misc_CLR.MouseUp
        Dim curSelectedTransition As String = "Cut"
        If glob_ProgramSettings Is Nothing = False Then
            If glob_ProgramSettings.Switcher_SelectedTransition Is Nothing = False Then
                curSelectedTransition = glob_ProgramSettings.Switcher_SelectedTransition
            End If
        End If

        setSwitcherInput("6", curSelectedTransition)
    End Sub

    Private Sub pnlInput1_Preview_MouseHover(sender As Object, e As EventArgs) Handles pnlInput1_Preview.MouseHover
        ' The tooltip shows whatever the format timer last stored for this input, so it can trail
        ' the actual signal by up to one timer interval.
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


    'pnlInput1_Preview, pnlInput2_Preview,pnlInput3_Preview, pnlInput4_Preview
    Private Sub pnlInput_Preview_MouseUp(sender As Object, e As MouseEventArgs) Handles pnlInput1_Preview.MouseUp, pnlInput4_Preview.MouseUp, pnlInput3_Preview.MouseUp, pnlInput2_Preview.MouseUp
        Dim curSelectedTransition As String = "Cut"
        If glob_ProgramSettings Is Nothing = False Then
            If glob_ProgramSettings.Switcher_SelectedTransition Is Nothing = False Then
                curSelectedTransition = glob_ProgramSettings.Switcher_SelectedTransition
            End If
        End If

        ' The channel comes from the panel's name, so pnlInput3_Preview becomes "3". Renaming a
        ' panel breaks this: a leftover string that is not numeric is rejected by the IsNumeric
        ' test in setSwitcherInput.
        Dim nPN As String = CType(sender, Panel).Name.Replace("pnlInput", "").Replace("_Preview", "")

        setSwitcherInput(nPN, curSelectedTransition)

    End Sub

    ''' <summary>
    ''' CheckedChanged fires both for the button losing the check and for the one gaining it. Each
    ''' of these two handlers therefore acts only when its own button is checked, showing its panel,
    ''' hiding the other and swapping the green and grey back colours.
    ''' </summary>
    Private Sub rbShowSwitcher_CheckedChanged(sender As Object, e As EventArgs) Handles rbShowSwitcher.CheckedChanged
        If rbShowSwitcher.Checked = True Then
            pnlSwitcher_PreviewWindows.Visible = True
            pnlSwitcher_Transitions.Visible = False

            rbShowSwitcher.BackColor = Color.Green
            rbShowTransitions.BackColor = Color.DarkGray
        End If
    End Sub
    Private Sub rbShowTransitions_CheckedChanged(sender As Object, e As EventArgs) Handles rbShowTransitions.CheckedChanged
        If rbShowTransitions.Checked = True Then
            pnlSwitcher_PreviewWindows.Visible = False
            pnlSwitcher_Transitions.Visible = True

            rbShowSwitcher.BackColor = Color.DarkGray
            rbShowTransitions.BackColor = Color.Green
        End If
    End Sub

    ''' <summary>
    ''' Shared by all six transition buttons. On each change every icon is reset to white and then
    ''' only the checked one turns green, which also covers the event raised for the button being
    ''' unchecked.
    ''' </summary>
    Private Sub rbTrans_Cut_CheckedChanged(sender As Object, e As EventArgs) Handles rbTrans_Cut.CheckedChanged, rbTrans_Fade.CheckedChanged, rbTrans_WipeLeft.CheckedChanged, rbTrans_WipeDown.CheckedChanged, rbTrans_WipeRight.CheckedChanged, rbTrans_WipeUp.CheckedChanged
        'Reset the BG of all the transitions
        rbTrans_Cut.BackgroundImage = My.Resources.cut_white
        rbTrans_Fade.BackgroundImage = My.Resources.fade_white
        rbTrans_WipeUp.BackgroundImage = My.Resources.wipe_up_white
        rbTrans_WipeRight.BackgroundImage = My.Resources.wipe_right_white
        rbTrans_WipeDown.BackgroundImage = My.Resources.wipe_down_white
        rbTrans_WipeLeft.BackgroundImage = My.Resources.wipe_left_white

        If rbTrans_Cut.Checked = True Then
            rbTrans_Cut.BackgroundImage = My.Resources.cut_green
            ' The stored names are read back by the click handlers that call setSwitcherInput, so
            ' changing a string here changes the transition name the player controls receive.
            glob_ProgramSettings.Switcher_SelectedTransition = "Cut"
        ElseIf rbTrans_Fade.Checked = True Then
            rbTrans_Fade.BackgroundImage = My.Resources.fade_green
            glob_ProgramSettings.Switcher_SelectedTransition = "Crossfade"
        ElseIf rbTrans_WipeUp.Checked = True Then
            rbTrans_WipeUp.BackgroundImage = My.Resources.wipe_up_green
            glob_ProgramSettings.Switcher_SelectedTransition = "Wipe_Up"
        ElseIf rbTrans_WipeRight.Checked = True Then
            rbTrans_WipeRight.BackgroundImage = My.Resources.wipe_right_green
            glob_ProgramSettings.Switcher_SelectedTransition = "Wipe_Right"
        ElseIf rbTrans_WipeDown.Checked = True Then
            rbTrans_WipeDown.BackgroundImage = My.Resources.wipe_down_green
            glob_ProgramSettings.Switcher_SelectedTransition = "Wipe_Down"
        ElseIf rbTrans_WipeLeft.Checked = True Then
            rbTrans_WipeLeft.BackgroundImage = My.Resources.wipe_left_green
            glob_ProgramSettings.Switcher_SelectedTransition = "Wipe_Left"
        End If
    End Sub

#End Region

#Region "MENUS"
    Private Sub frmUI_QueryAccessibilityHelp(sender As Object, e As QueryAccessibilityHelpEventArgs) Handles Me.QueryAccessibilityHelp

    End Sub

    Private Sub EndUserLicenseAgreementToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EndUserLicenseAgreementToolStripMenuItem.Click
        Dim d As New diaEULA
        ' The flag is set before ShowDialog so the dialog opens with bShowAgreementCheckbox
        ' already False; the dialog is closed and disposed once it returns.
        d.bShowAgreementCheckbox = False
        d.ShowDialog(Me)
        d.Close()
        d.Dispose()
    End Sub
#End Region

End Class
