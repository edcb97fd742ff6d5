' Handles several parts of the main form: an admin password gate that unlocks editing menus,
' mouse-wheel scrolling of whichever of ten tab panels is selected, creation of a new content
' folder followed by a restart, and a video switcher panel. Switcher setup runs once through
' INIT_LoadLivePreviews, which binds up to four capture devices to preview panels through the mvp
' object. A timer then polls each input's signal format into glob_BlackmagicSetings, where the
' hover tooltips read it. Clicks on a preview or on the BLK/CLR pictures call setSwitcherInput,
' which switches every unlocked player and then recolours the input frames.
#Region "Imports"

Imports System
Imports System.IO
Imports System.IO.File
Imports System.IO.Directory
Imports System.Data.SqlClient
Imports System.Xml.XPath
Imports IxmeVik.ClsMetadata
Imports mvPlay2pkg

#End Region

Partial Public Class frmUI
    Inherits System.Windows.Forms.Form

#Region "Admin Login"
    ''' <summary>
    ''' Handles the admin menu item. It does nothing unless admin features are locked and a stored
    ''' admin password exists, so with an empty setting the menus are never unlocked from here and
    ''' no dialog appears.
    ''' </summary>
    Private Sub AdminLoginToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdminLoginToolStripMenuItem.Click
        If glob_AdminFeaturesLocked = True Then
            If Not glob_ProgramSettings.AdminPassword.Trim = "" Then
                Dim oResult As DialogResult = DialogResult.None
                Dim sPass As String = ""
                ' The dialog is built with a password box; its text is read into sPass before the
                ' dialog is disposed, because the control cannot be read afterwards.
                Using dMsg As New diaMsgBox("To access admin features, enter Admin Password in the box below", "Admin LogIn", True, True, True, True, False, 1, diaMsgBox.FontSize.Font_16)
                    oResult = dMsg.ShowDialog(Me)
                    sPass = dMsg.txtPassword.Text
                    dMsg.Close() : dMsg.Dispose()
                End Using
                ' Both OK and Yes count as confirmation, and a blank entry is never compared, so
                ' an empty password leaves the lock in place.
                If oResult = Windows.Forms.DialogResult.OK Or oResult = Windows.Forms.DialogResult.Yes Then
                    If sPass.Trim <> "" Then
                        ' The stored password is kept encrypted and is decrypted with clsEncrypt
                        ' using a fixed key; the typed text is compared as plain text.
                        Dim oEncrypt As New clsEncrypt("launchpad")
                        Dim bLogin As Boolean = False
                        Dim sSettingsPass As String = ""
                        ' If decryption throws, bLogin is set to True, which here only means the
                        ' comparison below is skipped and the features stay locked.
                        Try
                            sSettingsPass = oEncrypt.DecryptData(glob_ProgramSettings.AdminPassword)
                        Catch ex As Exception
                            bLogin = True
                        End Try
                        If bLogin = False Then
                            ' A decrypted value that is empty never matches, so login fails; only
                            ' an exact, case-sensitive match clears glob_AdminFeaturesLocked.
                            If sSettingsPass = "" Then
                            Else
                                If sSettingsPass = sPass Then
                                    glob_AdminFeaturesLocked = False
                                End If
                            End If
                        End If
                    End If
                End If
                ' Whether or not a password was typed, the user is told the outcome, which is read
                ' from the lock flag rather than from the comparison.
                Dim sNotificationMessage$ = ""
                If glob_AdminFeaturesLocked = True Then
                    sNotificationMessage = "Admin LogIn Failed"
                Else
                    sNotificationMessage = "Admin LogIn Success!"
                End If
                Using dMsg = New diaMsgBox(sNotificationMessage, "Login", True, False, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                    dMsg.ShowDialog(Me)
                    dMsg.Dispose()
                End Using
                ' The four editing menu items follow the lock flag, so a failed attempt also turns
                ' them off again even if they were enabled.
                If glob_AdminFeaturesLocked = True Then
                    SettingsToolStripMenuItem.Enabled = False
                    NewButtonPageToolStripMenuItem.Enabled = False
                    SaveButtonsToolStripMenuItem.Enabled = False
                    SaveButtonPageAsToolStripMenuItem.Enabled = False
                Else
                    SettingsToolStripMenuItem.Enabled = True
                    NewButtonPageToolStripMenuItem.Enabled = True
                    SaveButtonsToolStripMenuItem.Enabled = True
                    SaveButtonPageAsToolStripMenuItem.Enabled = True
                End If
            End If
        End If
    End Sub
#End Region

#Region "FrmMain Mouse Wheel"
    ''' <summary>
    ''' Scrolls the panel that belongs to the checked radio button in gboxTabSelect, because the
    ''' form itself, not the panel, receives the wheel event.
    ''' </summary>
    Private Sub frmUI_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        ' Only the sign of iDelta is used. Example: one notch up gives Delta 120 and, with 3
        ' scroll lines, iDelta = 120 * 3 / 120 = 3, which is positive.
        Dim iDelta As Integer = CInt(e.Delta * SystemInformation.MouseWheelScrollLines / 120)
        ' The step is fixed at SmallChange + 20 pixels per event whatever the wheel speed;
        ' scrolling up (positive delta) makes it negative so the view moves toward the top.
        Dim iScrollBy As Integer = Panel1.VerticalScroll.SmallChange + 20
        If iDelta > 0 Then
            iScrollBy = iScrollBy * -1
        End If

        For Each iControl As Control In gboxTabSelect.Controls
            If TypeOf iControl Is RadioButton Then
                Dim rad As RadioButton = DirectCast(iControl, RadioButton)
                If rad.Checked = True Then
                    ' The radio button's Tag holds the tab number 1 to 10, which selects Panel1 to
                    ' Panel10; any other tag scrolls nothing.
                    Select Case rad.Tag
                        Case 1
                            ' A step that would go above the top is clamped to 0. Example: Value
                            ' 15 with a step of -30 would give -15, so Value is set to 0 instead.
                            If Panel1.VerticalScroll.Value + iScrollBy >= 0 Then
                                Panel1.VerticalScroll.Value = Panel1.VerticalScroll.Value + iScrollBy
                                ' PerformLayout is called after changing the scroll value so the
                                ' panel lays out its children at the new offset.
                                Panel1.PerformLayout()
                            Else
                                Panel1.VerticalScroll.Value = 0
                                Panel1.PerformLayout()
                            End If
                        Case 2
                            If Panel2.VerticalScroll.Value + iScrollBy >= 0 Then
                                Panel2.VerticalScroll.Value = Panel2.VerticalScroll.Value + iScrollBy
                                Panel2.PerformLayout()
                            Else
                                Panel2.VerticalScroll.Value = 0
                                Panel2.PerformLayout()
                            End If
                        Case 3
                            If Panel3.VerticalScroll.Value + iScrollBy >= 0 Then
                                Panel3.VerticalScroll.Value = Panel3.VerticalScroll.Value + iScrollBy
                                Panel3.PerformLayout()
                            Else
                                Panel3.VerticalScroll.Value = 0
                                Panel3.PerformLayout()
                            End If
                        Case 4
                            If Panel4.VerticalScroll.Value + iScrollBy >= 0 Then
                                Panel4.VerticalScroll.Value = Panel4.VerticalScroll.Value + iScrollBy
                                Panel4.PerformLayout()
                            Else
                                Panel4.VerticalScroll.Value = 0
                                Panel4.PerformLayout()
                            End If
                        Case 5
                            If Panel5.VerticalScroll.Value + iScrollBy >= 0 Then
                                Panel5.VerticalScroll.Value = Panel5.VerticalScroll.Value + iScrollBy
                                Panel5.PerformLayout()
                            Else
                                Panel5.VerticalScroll.Value = 0
                                Panel5.PerformLayout()
                            End If
                        Case 6
                            If Panel6.VerticalScroll.Value + iScrollBy >= 0 Then
                                Panel6.VerticalScroll.Value = Panel6.VerticalScroll.Value + iScrollBy
                                Panel6.PerformLayout()
                            Else
                                Panel6.VerticalScroll.Value = 0
                                Panel6.PerformLayout()
                            End If
                        Case 7
                            If Panel7.VerticalScroll.Value + iScrollBy >= 0 Then
                                Panel7.VerticalScroll.Value = Panel7.VerticalScroll.Value + iScrollBy
                                Panel7.PerformLayout()
                            Else
                                Panel7.VerticalScroll.Value = 0
                                Panel7.PerformLayout()
                            End If
                        Case 8
                            If Panel8.VerticalScroll.Value + iScrollBy >= 0 Then
                                Panel8.VerticalScroll.Value = Panel8.VerticalScroll.Value + iScrollBy
                                Panel8.PerformLayout()
                            Else
                                Panel8.VerticalScroll.Value = 0
                                Panel8.PerformLayout()
                            End If
                        Case 9
                            If Panel9.VerticalScroll.Value + iScrollBy >= 0 Then
                                Panel9.VerticalScroll.Value = Panel9.VerticalScroll.Value + iScrollBy
                                Panel9.PerformLayout()
                            Else
                                Panel9.VerticalScroll.Value = 0
                                Panel9.PerformLayout()
                            End If
                        Case 10
                            If Panel10.VerticalScroll.Value + iScrollBy >= 0 Then
                                Panel10.VerticalScroll.Value = Panel10.VerticalScroll.Value + iScrollBy
                                Panel10.PerformLayout()
                            Else
                                Panel10.VerticalScroll.Value = 0
                                Panel10.PerformLayout()
                            End If
                    End Select
                End If
            End If
        Next

    End Sub
#End Region

#Region "Create Content Folder"
    ''' <summary>
    ''' Asks for a folder name and builds a new content root under the system's folder on D:, with a
    ''' root marker file and a copy of the display layouts, then closes the form so LaunchPad can be
    ''' restarted on it.
    ''' </summary>
    Private Sub CreateNewContentFolderToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CreateNewContentFolderToolStripMenuItem.Click
        Dim bSuccess As Boolean = False
        Dim oResult As DialogResult = DialogResult.None
        Dim sNewFolderName As String = ""
        Using dMsg As New diaMsgBox("Building a new content folder will not remove your old content." & vbCrLf & "Enter the new folder name below", "Build New Content Folder", True, True, True, False, False, 1, diaMsgBox.FontSize.Font_16)
            oResult = dMsg.ShowDialog(Me)
            sNewFolderName = dMsg.txtPassword.Text.Trim
            dMsg.Close() : dMsg.Dispose()
        End Using
        ' Cancel, an empty name or a missing SystemName all end the handler silently, with no
        ' folder made and no message shown.
        If oResult = Windows.Forms.DialogResult.OK Then
            If String.IsNullOrEmpty(sNewFolderName) Then Exit Sub
            If glob_ProgramSettings Is Nothing Then Exit Sub
            If glob_ProgramSettings.SystemName Is Nothing Then Exit Sub
            If String.IsNullOrEmpty(glob_ProgramSettings.SystemName.Trim) Then Exit Sub
            ' Example: SystemName " Lobby " and name "Spring" give
            ' D:\LaunchpadContent\Lobby\Spring after trimming.
            Dim sNewLPContentRoot As String = "D:\LaunchpadContent\" & glob_ProgramSettings.SystemName.ToString.Trim & "\" & sNewFolderName
            ' An existing folder is left untouched and nothing is reported, so old content is
            ' never overwritten by this step.
            If Directory.Exists(sNewLPContentRoot) Then Exit Sub
            Try
                Directory.CreateDirectory(sNewLPContentRoot)
            Catch ex As Exception
            End Try
            ' A failed CreateDirectory is swallowed above; this check is what stops the handler
            ' when the folder could not be made.
            If Not Directory.Exists(sNewLPContentRoot) Then Exit Sub
            If Not File.Exists(sNewLPContentRoot & "\" & "_LaunchpadRoot.sys") Then
                Try
                    ' The marker file is created empty, and Close releases the handle that
                    ' File.Create returns so the file is not held open.
                    IO.File.Create(sNewLPContentRoot & "\" & "_LaunchpadRoot.sys").Close()
                Catch ex As Exception
                End Try
            End If
            ' bSuccess is set only inside this branch, so if MediaDir has no DisplayLayouts folder
            ' the new root is left in place but no restart is prompted and the form stays open.
            If Directory.Exists(MediaDir & "DisplayLayouts") Then
                Try
                    Directory.CreateDirectory(sNewLPContentRoot & "\" & "DisplayLayouts")
                Catch ex As Exception
                End Try
                If Directory.Exists(MediaDir & "\DisplayLayouts") Then
                    Try
                        ' The third argument is True, so files already in the new DisplayLayouts
                        ' folder are overwritten. A copy error ends the handler without reporting
                        ' success.
                        My.Computer.FileSystem.CopyDirectory(MediaDir & "\DisplayLayouts", sNewLPContentRoot & "\DisplayLayouts", True)
                    Catch ex As Exception
                        Exit Sub
                    End Try
                End If
                bSuccess = True
            End If
        End If
        If bSuccess = True Then
            Using dMsg As New diaMsgBox("Please restart LaunchPad to apply changes", "Restart Required", True, False, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                dMsg.ShowDialog(Me)
                dMsg.Close() : dMsg.Dispose()
            End Using
            ' The flag is cleared before Me.Close so that closing the form after this message goes
            ' ahead as the restart notice describes.
            bConfirmFormClose = False
            Me.Close()
        End If
    End Sub
#End Region

#Region "Hack To Fix _TransitionPanel Skip"
    Private Sub frmUI_LocationChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.LocationChanged
        ' Any move that puts the form more than 5 pixels right or down snaps it back to the
        ' top-left corner; positions at or below 5, including negative ones, are left alone.
        If Me.Location.X > 5 Or Me.Location.Y > 5 Then Me.Location = New System.Drawing.Point(0, 0)
    End Sub
#End Region

#Region "Setup - Switcher"
    ''' <summary>
    ''' Sets the input captions, then, when a capture card is installed, a device is in in-line mode
    ''' and device names are known, opens a live preview of each of up to four inputs in its panel.
    ''' </summary>
    Private Sub INIT_LoadLivePreviews()
        LoadPreviewDescriptions()
        Dim iDevices As Object = mvp.GetNumCaptureDevices
        If Not glob_OutputSettings.lstAvailableInputDeviceNames Is Nothing Then
            If glob_OutputSettings.IsCardInstalled = True And glob_OutputSettings.AreAnyDevicesIn_InLineMode = True And glob_OutputSettings.lstAvailableInputDeviceNames.Count > 0 Then
                Dim oPrevPanels As Panel() = {pnlInput1_Preview, pnlInput2_Preview, pnlInput3_Preview, pnlInput4_Preview}
                For i As Integer = 0 To 3
                    ' Inputs are matched by number: for i = 0 the text "1" is searched for in each
                    ' device name.
                    Dim iInputNumber As String = CStr(i + 1)
                    Dim sDeviceName As String = ""
                    Dim bInputIsFound As Boolean = False
                    ' The first device whose name contains the number wins, and sDeviceName keeps
                    ' that name after Exit For. Example: "Capture 1" matches input 1; a name such
                    ' as "Input 12" would also match input 1 and input 2, and whichever comes
                    ' first in the list is used.
                    For Each sDeviceName In glob_OutputSettings.lstAvailableInputDeviceNames
                        If Not String.IsNullOrEmpty(sDeviceName) Then
                            If sDeviceName.Trim.ToLower.Contains(iInputNumber.Trim.ToLower) Then
                                bInputIsFound = True
                                Exit For
                            End If
                        End If
                    Next
                    ' An input with no matching device gets no preview, and its panel is left as
                    ' it is.
                    If bInputIsFound = True Then
                        ' The timeout is given in seconds and passed in milliseconds: 60 * 1000 =
                        ' 60000.
                        Dim iTimeoutSeconds As Object = 60
                        mvp.AddProgramWindow3(oPrevPanels(i).Handle.ToInt64(), False, iTimeoutSeconds * 1000, 1000)
                        ' A preview sign is created at the panel's size and named by index, e.g.
                        ' "__Preview0__" for the first panel, with one layer named "LIVE".
                        Dim iSignID As Short = mvp.AddPreviewSign(oPrevPanels(i).Width, oPrevPanels(i).Height)
                        mvp.setSignName(iSignID, "__Preview" & i.ToString & "__")
                        Dim iLayerID As Short = mvp.AddLayer(iSignID, "LIVE")
                        ' The section covers the whole panel, with the source and destination
                        ' rectangles both set to the panel's full width and height.
                        Dim iSectionID As Short = mvp.AddSection(iSignID, iLayerID, 0, 0, oPrevPanels(i).Width, oPrevPanels(i).Height, 0, 0, oPrevPanels(i).Width, oPrevPanels(i).Height)
                        mvp.setSectionBkColor(iSignID, iLayerID, iSectionID, 0, 0, 0, 0)
                        mvp.setSignBkColor(iSignID, 0, 0, 255, 255)
                        ' The sign is tied to the same panel handle that was registered as a
                        ' program window above, so the video draws inside that panel.
                        mvp.setSignProgramWindow(iSignID, oPrevPanels(i).Handle.ToInt64())
                        mvp.setSignBrightness(iSignID, 1)
                        LOG.AddMSG("Opening Preview " & i.ToString & " Using " & sDeviceName, False)
                        ' A device that fails to open is only logged; the sign and layer stay
                        ' created and the loop goes on to the next input.
                        If mvp.openVideoDevice2(iSignID, iLayerID, sDeviceName, False, 0, 0) = False Then
                            LOG.AddMSG("Open Preview Windows : openVideoDevice2 Returned FALSE", True)
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies each configured input description into its group box caption; a Nothing or empty
    ''' description keeps the caption set at design time.
    ''' </summary>
    Private Sub LoadPreviewDescriptions()
        If Not glob_ProgramSettings.Switcher_Input1_SourceDesc Is Nothing Then
            If Not glob_ProgramSettings.Switcher_Input1_SourceDesc = "" Then
                gbxInput1.Text = glob_ProgramSettings.Switcher_Input1_SourceDesc
            End If
        End If
        If Not glob_ProgramSettings.Switcher_Input2_SourceDesc Is Nothing Then
            If Not glob_ProgramSettings.Switcher_Input2_SourceDesc = "" Then
                gbxInput2.Text = glob_ProgramSettings.Switcher_Input2_SourceDesc
            End If
        End If
        If Not glob_ProgramSettings.Switcher_Input3_SourceDesc Is Nothing Then
            If Not glob_ProgramSettings.Switcher_Input3_SourceDesc = "" Then
                gbxInput3.Text = glob_ProgramSettings.Switcher_Input3_SourceDesc
            End If
        End If
        If Not glob_ProgramSettings.Switcher_Input4_SourceDesc Is Nothing Then
            If Not glob_ProgramSettings.Switcher_Input4_SourceDesc = "" Then
                gbxInput4.Text = glob_ProgramSettings.Switcher_Input4_SourceDesc
            End If
        End If
    End Sub
#End Region

#Region "Livebox Sizing"
    ''' <summary>
    ''' On each tick, reads the signal format of every known input device and stores it as that
    ''' input's short description, which the preview tooltips show on hover.
    ''' </summary>
    Private Sub tmrGetPreviewVideoFormat_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrGetPreviewVideoFormat.Tick
        If glob_OutputSettings.lstAvailableInputDeviceNames Is Nothing Then Exit Sub
        If glob_OutputSettings.lstAvailableInputDeviceNames.Count = 0 Then Exit Sub
        For i As Integer = 0 To glob_OutputSettings.lstAvailableInputDeviceNames.Count - 1
            Dim sFormat As String = ""
            Dim iInputNum As Short = 0
            ' Sign IDs for the signal query are the device list index plus 10000, e.g. index 0
            ' asks sign 10000.
            Dim iSignID As Short = i + 10000
            sFormat = mvp.getVideoSignalFormat(iSignID, iInputNum)
            ' A blank reply is shown as "No Source", and commas become spaces, e.g. "1080i,59.94"
            ' becomes "1080i 59.94".
            If sFormat.Trim = "" Then sFormat = "No Source"
            sFormat = sFormat.Replace(",", " ")
            ' The digits are tested in order 1 to 4, so a device name containing both "1" and "2"
            ' updates only input 1; a name with none of them is ignored.
            If glob_OutputSettings.lstAvailableInputDeviceNames(i).Contains("1") Then
                glob_BlackmagicSetings.Switcher_Input1_ShortDesc = sFormat
            ElseIf glob_OutputSettings.lstAvailableInputDeviceNames(i).Contains("2") Then
                glob_BlackmagicSetings.Switcher_Input2_ShortDesc = sFormat
            ElseIf glob_OutputSettings.lstAvailableInputDeviceNames(i).Contains("3") Then
                glob_BlackmagicSetings.Switcher_Input3_ShortDesc = sFormat
            ElseIf glob_OutputSettings.lstAvailableInputDeviceNames(i).Contains("4") Then
                glob_BlackmagicSetings.Switcher_Input4_ShortDesc = sFormat
            End If
        Next
    End Sub
#End Region

#Region "Switcher Menu"
    ''' <summary>
    ''' Switches every unlocked player control to the given input with the given transition, then
    ''' redraws the switcher so the selected input is highlighted.
    ''' </summary>
    Private Sub setSwitcherInput(ByVal sChannelNumber As String, ByVal sTransitionName As String)
        Dim iDisplayCount As Integer = -1
        ' iDisplayCount stays -1 when Displays is empty, and a Nothing array exits at once, so no
        ' player is touched in either case.
        If Not Displays Is Nothing Then
            If Displays.Length > 0 Then iDisplayCount = Displays.Length
        Else
            Exit Sub
        End If
        If iDisplayCount = -1 Then Exit Sub
        If sChannelNumber.Trim <> "" Then
            If IsNumeric(sChannelNumber) Then
                ' Only the exact strings "1" to "6" act; other numeric text such as " 1" or "7"
                ' passes IsNumeric but switches nothing, though the highlight below is still
                ' refreshed.
                Select Case sChannelNumber
                    Case "1", "2", "3", "4"
                        For i As Integer = 0 To (iDisplayCount - 1)
                            ' Locked player controls are skipped, so each display can be held on
                            ' its current source while the others switch.
                            If ucPlayCntrl(i).Locked = False Then
                                ucPlayCntrl(i).SwitchLiveInput(sChannelNumber, sTransitionName)
                            End If
                        Next
                    ' Channels 5 and 6 come from the BLK and CLR pictures and are passed on as "5"
                    ' and "6" in the same way as the numbered inputs.
                    Case "5"
                        If iDisplayCount > -1 Then
                            For i As Integer = 0 To (iDisplayCount - 1)
                                If ucPlayCntrl(i).Locked = False Then
                                    ucPlayCntrl(i).SwitchLiveInput("5", sTransitionName)
                                End If
                            Next
                        End If
                    Case "6"
                        If iDisplayCount > -1 Then
                            For i As Integer = 0 To (iDisplayCount - 1)
                                If ucPlayCntrl(i).Locked = False Then
                                    ucPlayCntrl(i).SwitchLiveInput("6", sTransitionName)
                                End If
                            Next
                        End If
                End Select
            End If
        End If
        ' Both colours are partly transparent with alpha 155: green marks the active input, and
        ' the near-black colour clears the caption background of the others.
        Dim clrBrightGreen As Color = Color.FromArgb(155, 55, 220, 39)
        Dim clrClear As Color = Color.FromArgb(155, 10, 10, 10)
        ' The highlight is chosen from glob_BlackmagicSetings.Switcher_SelectedInput rather than
        ' from sChannelNumber, tested in the order 1, 2, 3, 4, blk, clr, so the first match wins.
        If glob_BlackmagicSetings.Switcher_SelectedInput.Trim.ToLower.Contains("1") Then
            gbxInput1.GroupBorderColor = clrBrightGreen
            gbxInput1.TextBackColor = clrBrightGreen
            gbxInput2.GroupBorderColor = System.Drawing.Color.Silver
            gbxInput2.TextBackColor = clrClear
            gbxInput3.GroupBorderColor = System.Drawing.Color.Silver
            gbxInput3.TextBackColor = clrClear
            gbxInput4.GroupBorderColor = System.Drawing.Color.Silver
            gbxInput4.TextBackColor = clrClear
            picInput_Misc_BLK.BackgroundImage = My.Resources.SW_BLK_WHITE
            picInput_Misc_CLR.BackgroundImage = My.Resources.SW_CLR_WHITE
        ElseIf glob_BlackmagicSetings.Switcher_SelectedInput.Trim.ToLower.Contains("2") Then
            gbxInput1.GroupBorderColor = System.Drawing.Color.Silver
            gbxInput1.TextBackColor = clrClear
            gbxInput2.GroupBorderColor = clrBrightGreen
            gbxInput2.TextBackColor = clrBrightGreen
            gbxInput3.GroupBorderColor = System.Drawing.Color.Silver
            gbxInput3.TextBackColor = clrClear
            gbxInput4.GroupBorderColor = System.Drawing.Color.Silver
            gbxInput4.TextBackColor = clrClear
            picInput_Misc_BLK.BackgroundImage = My.Resources.SW_BLK_WHITE
            picInput_Misc_CLR.BackgroundImage = My.Resources.SW_CLR_WHITE
        ElseIf glob_BlackmagicSetings.Switcher_SelectedInput.Trim.ToLower.Contains("3") Then
            gbxInput1.GroupBorderColor = System.Drawing.Color.Silver
            gbxInput1.TextBackColor = clrClear
            gbxInput2.GroupBorderColor = System.Drawing.Color.Silver
            gbxInput2.TextBackColor = clrClear
            gbxInput3.GroupBorderColor = clrBrightGreen
            gbxInput3.TextBackColor = clrBrightGreen
            gbxInput4.GroupBorderColor = System.Drawing.Color.Silver
            gbxInput4.TextBackColor = clrClear
            picInput_Misc_BLK.BackgroundImage = My.Resources.SW_BLK_WHITE
            picInput_Misc_CLR.BackgroundImage = My.Resources.SW_CLR_WHITE
        ElseIf glob_BlackmagicSetings.Switcher_SelectedInput.Trim.ToLower.Contains("4") Then
            gbxInput1.GroupBorderColor = System.Drawing.Color.Silver
            gbxInput1.TextBackColor = clrClear
            gbxInput2.GroupBorderColor = System.Drawing.Color.Silver
            gbxInput2.TextBackColor = clrClear
            gbxInput3.GroupBorderColor = System.Drawing.Color.Silver
            gbxInput3.TextBackColor = clrClear
            gbxInput4.GroupBorderColor = clrBrightGreen
            gbxInput4.TextBackColor = clrBrightGreen
            picInput_Misc_BLK.BackgroundImage = My.Resources.SW_BLK_WHITE
            picInput_Misc_CLR.BackgroundImage = My.Resources.SW_CLR_WHITE
        ElseIf glob_BlackmagicSetings.Switcher_SelectedInput.Trim.ToLower.Contains("blk") Then
            gbxInput1.GroupBorderColor = System.Drawing.Color.Silver
            gbxInput1.TextBackColor = clrClear
            gbxInput2.GroupBorderColor = System.Drawing.Color.Silver
            gbxInput2.TextBackColor = clrClear
            gbxInput3.GroupBorderColor = System.Drawing.Color.Silver
            gbxInput3.TextBackColor = clrClear
            gbxInput4.GroupBorderColor = System.Drawing.Color.Silver
            gbxInput4.TextBackColor = clrClear
            picInput_Misc_BLK.BackgroundImage = My.Resources.SW_BLK_GREEN
            picInput_Misc_CLR.BackgroundImage = My.Resources.SW_CLR_WHITE
        ElseIf glob_BlackmagicSetings.Switcher_SelectedInput.Trim.ToLower.Contains("clr") Then
            gbxInput1.GroupBorderColor = System.Drawing.Color.Silver
            gbxInput1.TextBackColor = clrClear
            gbxInput2.GroupBorderColor = System.Drawing.Color.Silver
            gbxInput2.TextBackColor = clrClear
            gbxInput3.GroupBorderColor = System.Drawing.Color.Silver
            gbxInput3.TextBackColor = clrClear
            gbxInput4.GroupBorderColor = System.Drawing.Color.Silver
            gbxInput4.TextBackColor = clrClear
            picInput_Misc_BLK.BackgroundImage = My.Resources.SW_BLK_WHITE
            picInput_Misc_CLR.BackgroundImage = My.Resources.SW_CLR_GREEN
        Else
            gbxInput1.GroupBorderColor = clrBrightGreen
            gbxInput1.TextBackColor = clrBrightGreen
            gbxInput2.GroupBorderColor = System.Drawing.Color.Silver
            gbxInput2.TextBackColor = clrClear
            gbxInput3.GroupBorderColor = System.Drawing.Color.Silver
            gbxInput3.TextBackColor = clrClear
            gbxInput4.GroupBorderColor = System.Drawing.Color.Silver
            gbxInput4.TextBackColor = clrClear
            picInput_Misc_BLK.BackgroundImage = My.Resources.SW_BLK_WHITE
            picInput_Misc_CLR.BackgroundImage = My.Resources.SW_CLR_WHITE
        End If
        ' The custom group boxes and pictures are invalidated so the new border and caption
        ' colours are repainted at once.
        gbxInput1.Invalidate()
        gbxInput2.Invalidate()
        gbxInput3.Invalidate()
        gbxInput4.Invalidate()
        picInput_Misc_BLK.Invalidate()
        picInput_Misc_CLR.Invalidate()
    End Sub
    ''' <summary>
    ''' Releasing the mouse on the BLK picture selects channel "5" with the currently selected
    ''' transition.
    ''' </summary>
    Private Sub picInput_Misc_BLK_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picInput_Misc_BLK.MouseUp
        setSwitcherInput("5", glob_ProgramSettings.Switcher_SelectedTransition)
    End Sub
    ''' <summary>
    ''' Releasing the mouse on the CLR picture selects channel "6" with the currently selected
    ''' transition.
    ''' </summary>
    Private Sub picInput_Misc_CLR_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picInput_Misc_CLR.MouseUp
        setSwitcherInput("6", glob_ProgramSettings.Switcher_SelectedTransition)
    End Sub
    Private Sub pnlInput1_Preview_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlInput1_Preview.MouseHover
        ' The tooltip text is whatever the format timer last stored for input 1; it stays
        ' unchanged until the next tick updates it.
        ToolTip1.SetToolTip(pnlInput1_Preview, glob_BlackmagicSetings.Switcher_Input1_ShortDesc)
    End Sub
    Private Sub pnlInput2_Preview_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlInput2_Preview.MouseHover
        ToolTip1.SetToolTip(pnlInput2_Preview, glob_BlackmagicSetings.Switcher_Input2_ShortDesc)
    End Sub
    Private Sub pnlInput3_Preview_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlInput3_Preview.MouseHover
        ToolTip1.SetToolTip(pnlInput3_Preview, glob_BlackmagicSetings.Switcher_Input3_ShortDesc)
    End Sub
    Private Sub pnlInput4_Preview_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlInput4_Preview.MouseHover
        ToolTip1.SetToolTip(pnlInput4_Preview, glob_BlackmagicSetings.Switcher_Input4_ShortDesc)
    End Sub
    ''' <summary>
    ''' Releasing the mouse on a preview panel switches to that panel's input number with the
    ''' current transition.
    ''' </summary>
    Private Sub pnlInput1_Preview_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlInput1_Preview.MouseUp
        setSwitcherInput("1", glob_ProgramSettings.Switcher_SelectedTransition)
    End Sub
    Private Sub pnlInput2_Preview_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlInput2_Preview.MouseUp
        setSwitcherInput("2", glob_ProgramSettings.Switcher_SelectedTransition)
    End Sub
    Private Sub pnlInput3_Preview_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlInput3_Preview.MouseUp
        setSwitcherInput("3", glob_ProgramSettings.Switcher_SelectedTransition)
    End Sub
    Private Sub pnlInput4_Preview_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlInput4_Preview.MouseUp
        setSwitcherInput("4", glob_ProgramSettings.Switcher_SelectedTransition)
    End Sub
    ''' <summary>
    ''' Shows the preview windows and hides the transitions panel; only the button that became
    ''' checked acts, so the event raised by the one being unchecked changes nothing.
    ''' </summary>
    Private Sub rbShowSwitcher_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbShowSwitcher.CheckedChanged
        If rbShowSwitcher.Checked = True Then
            pnlSwitcher_PreviewWindows.Visible = True
            pnlSwitcher_Transitions.Visible = False
            rbShowSwitcher.BackColor = Color.Green
            rbShowTransitions.BackColor = Color.DarkGray
        End If
    End Sub
    ''' <summary>
    ''' Shows the transitions panel in place of the preview windows and swaps the green and gray
    ''' backgrounds of the two buttons.
    ''' </summary>
    Private Sub rbShowTransitions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbShowTransitions.CheckedChanged
        If rbShowTransitions.Checked = True Then
            pnlSwitcher_PreviewWindows.Visible = False
            pnlSwitcher_Transitions.Visible = True
            rbShowSwitcher.BackColor = Color.DarkGray
            rbShowTransitions.BackColor = Color.Green
        End If
    End Sub
#End Region

End Class
