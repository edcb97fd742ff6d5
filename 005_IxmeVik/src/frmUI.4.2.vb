' Turns saved layout data, settings and the file system into the running form's state and screen
' layout. CreateDisplayClasses fills the Displays array with one entry per non-null layout.
' Create_ucPlayCtrl_UI then builds one play control per layout, reading Displays at the same
' index, so the two must run in that order on the same container. setup_UI sizes and places the
' fixed controls and the ten button-page panels. setMediaDir, ContentDirectorySearch and
' BuildSubFolders settle the content directory and share the myContentFolders list. AdminLogin,
' Test_Remote_Servers and RequestTransitions_Curves are startup checks that can block on modal
' dialogs or close the form.
Imports IxmeVik.clsProductImageCache
Imports Newtonsoft.Json
Imports System.Net.Sockets
Imports System.IO

Partial Public Class frmUI
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Passes the sign index and renderer choice straight to mvp.setSignVideoOutRenderer and only
    ''' logs the Short it returns; the -1 start value is always overwritten, and nothing here acts
    ''' on a failure code.
    ''' </summary>
    Private Sub INT_NDI_setVideoOutRenderer(ByVal signIndx As Short, ByVal NDIRender As Short)
        Dim cReturn As Short = -1
        cReturn = mvp.setSignVideoOutRenderer(signIndx, NDIRender)
        LOG.AddMSG("NDI_setVideoOutRenderer Returned " & cReturn.ToString & " for SignIndex " & signIndx & " NDIRender " & NDIRender, False)
    End Sub
    ''' <summary>
    ''' Rebuilds Displays from the container, one entry per non-null layout. Null layouts are
    ''' skipped without leaving a gap, so a Displays index can be lower than its layout's position
    ''' in Layouts. Nothing happens for a null or empty container, and Displays keeps whatever it
    ''' held before.
    ''' </summary>
    Private Sub CreateDisplayClasses(LayoutCon As cls3DLayoutContainer)
        If LayoutCon IsNot Nothing AndAlso LayoutCon.Layouts IsNot Nothing AndAlso LayoutCon.Layouts.Length > 0 Then
            Dim iIdx As Integer = 0
            For Each d As cls3DDisplayLayout In LayoutCon.Layouts
                If d IsNot Nothing Then
                    ' ReDim Preserve grows the array one slot at a time. On the first pass it also
                    ' cuts any older, longer array down to one entry, so the array ends up exactly
                    ' as long as the count of non-null layouts.
                    ReDim Preserve Displays(iIdx)
                    Displays(iIdx) = New clsDisplaySurface() 'initialize empty
                    With Displays(iIdx)
                        .DisplayName = d.SurfaceName
                        .Sign_Width = d.SurfaceSize.Width
                        ' Output size starts equal to the surface size; only the layout's surface
                        ' dimensions feed both pairs here.
                        .Output_Width = d.SurfaceSize.Width
                        .Sign_Height = d.SurfaceSize.Height
                        .Output_Height = d.SurfaceSize.Height
                        .bAllowBGResize = d.bAllowBGResize
                        .bLiveCapture = d.bShowLive
                        .bStretchLive = d.bStretchLive
                        .ExternalScalerPreset = d.sScalerDefaultPresetNumber
                        .ExternalScalerCom = d.sScalerCom
                        .BGColor_ARGB = d.ProgramWindowBGColor_ARGB
                        .bDeInterlaceLive = d.bDeInterlaceLive
                        .RenderToOutput = d.RenderToOutput
                    End With
                    ' On the MINI and CG models, live capture and the external scaler preset and
                    ' port are always cleared, whatever the layout asks for.
                    If glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.MINI Or glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.CG Then
                        With Displays(iIdx)
                            .bLiveCapture = False
                            .ExternalScalerPreset = ""
                            .ExternalScalerCom = ""
                        End With
                    End If
                    ' Live capture can only be turned off here, never on: a layout that asks for
                    ' it keeps it only if some output device is in inline mode.
                    If Displays(iIdx).bLiveCapture Then Displays(iIdx).bLiveCapture = glob_OutputSettings.AreAnyDevicesIn_InLineMode
                    iIdx += 1
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Builds one play control per non-null layout, using the same skip-null counting as
    ''' CreateDisplayClasses so that ucPlayCntrl(i) and Displays(i) refer to the same surface.
    ''' Displays must already be built from this container, and _ChannelColors needs at least as
    ''' many entries as there are non-null layouts, or the indexing throws.
    ''' </summary>
    Private Sub Create_ucPlayCtrl_UI(LayoutCon As cls3DLayoutContainer)
        If LayoutCon IsNot Nothing AndAlso LayoutCon.Layouts IsNot Nothing AndAlso LayoutCon.Layouts.Length > 0 Then
            Call LOG.AddMSG("Create ucPlayControls", False)
            Dim iIdx As Integer = 0
            For Each d As cls3DDisplayLayout In LayoutCon.Layouts
                If d IsNot Nothing Then
                    ' Like Displays, the array is resized one slot per control, and each control
                    ' is stored before it is configured and added to the flow panel.
                    ReDim Preserve ucPlayCntrl(iIdx)
                    ucPlayCntrl(iIdx) = New uc_PlayCntrl
                    ' The index stored in the control is the compacted index, matching Displays,
                    ' not the position in Layouts.
                    ucPlayCntrl(iIdx)._3DIndex = CShort(iIdx)
                    ucPlayCntrl(iIdx).DisplayName = d.SurfaceName
                    ucPlayCntrl(iIdx).ExternalScalerPreset = Displays(iIdx).ExternalScalerPreset
                    ucPlayCntrl(iIdx).SwitcherModeSupported = d.bShowLive
                    ' Switcher mode follows the same rule as live capture: requested by the
                    ' layout, then kept only if a device is in inline mode.
                    If ucPlayCntrl(iIdx).SwitcherModeSupported Then ucPlayCntrl(iIdx).SwitcherModeSupported = glob_OutputSettings.AreAnyDevicesIn_InLineMode
                    ' The database is initialised before the scaler is reset to its default
                    ' preset, which uses the preset copied from Displays above.
                    ucPlayCntrl(iIdx).InitializeDB()
                    ucPlayCntrl(iIdx).ReturnExternalScalerToDefaultPreset()
                    LOG.AddMSG("IDX: " & iIdx & " Name: " & ucPlayCntrl(iIdx).DisplayName & "SwitcherMode:" & ucPlayCntrl(iIdx).SwitcherModeSupported.ToString, False)
                    flpUcPlayControls.Controls.Add(ucPlayCntrl(iIdx))
                    ' Controls are added to flpUcPlayControls in index order, so their on-screen
                    ' order follows the compacted layout order.
                    ucPlayCntrl(iIdx).ID_Color = _ChannelColors(iIdx).ToArgb
                    iIdx += 1
                    ' iIdx has already been advanced, so iIdx - 1 points back to the control just
                    ' created.
                    AddHandler ucPlayCntrl(iIdx - 1).MasterPlayListUpdate, AddressOf ucPlayCntrl_MasterPlaylistMessage
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Turns on the background and foreground clip-property timers of every play control. It does
    ''' nothing until Create_ucPlayCtrl_UI has filled ucPlayCntrl.
    ''' </summary>
    Private Sub StartClipPropertyTimers()
        If ucPlayCntrl IsNot Nothing AndAlso ucPlayCntrl.Length > 0 Then
            For i As Integer = 0 To ucPlayCntrl.Length - 1
                ucPlayCntrl(i).tmrBGClipProperties.Enabled = True
                ucPlayCntrl(i).tmrFGClipProperties.Enabled = True
            Next
        End If
    End Sub


    ''' <summary>
    ''' Lays out the main form against the screen's working area. HorizontalMargin holds the menu
    ''' strip height and serves as the top offset, while VerticalMargin is the 15-pixel gap kept
    ''' from the right edge.
    ''' </summary>
    Private Sub setup_UI()
        Dim HorizontalMargin As Integer
        Dim VerticalMargin As Integer = 15

        ''control the main buttons etc.
        HorizontalMargin = MenuStrip1.Height
        With My.Computer.Screen
            Dim Ws As Rectangle = .WorkingArea
            ' Wide screens are capped to a fixed 1920 by 1080 area; a 2560-wide working area gives
            ' a 1920 by 1080 form. Narrower screens keep their own working-area size.
            If Ws.Width > 1920 Then
                Ws.Width = 1920
                Ws.Height = 1080
            End If
            Me.Size = New Size(Ws.Width, Ws.Height)
            ' Right-aligns the data and audio panel: with Ws.Width 1920 and a panel 300 wide, X =
            ' 1920 - (300 + 15) = 1605.
            flpDataAndAudio.Location = New Point((Ws.Width - (flpDataAndAudio.Width + VerticalMargin)), HorizontalMargin)

            UcPerformance1.Location = New Point(flpDataAndAudio.Location.X, 0)
            UcStopAll1.Location = New Point(0, HorizontalMargin)
            flpUcPlayControls.Location = New Point(UcStopAll1.Location.X + UcStopAll1.Width, HorizontalMargin)
            ' The play-control strip fills the space between the stop-all control and the data and
            ' audio panel.
            flpUcPlayControls.Width = flpDataAndAudio.Location.X - flpUcPlayControls.Location.X

            'Switcher Stuff
            pnlSwitcher_PreviewWindows.Location = pnlSwitcher_LogoBackground.Location
            pnlSwitcher_PreviewWindows.Visible = False
            pnlSwitcher_Transitions.Location = pnlSwitcher_LogoBackground.Location
            pnlSwitcher_Transitions.Visible = False
            pnlSwitcher_Container.Width = 140
            ' The switcher column sits right-aligned under the data and audio panel, using the
            ' same 15-pixel right gap.
            pnlSwitcher_Container.Location = New Point((Ws.Width - (pnlSwitcher_Container.Width + VerticalMargin)), HorizontalMargin + flpDataAndAudio.Height)

            'control button pages
            gboxTabSelect.Location = New Point(0, UcStopAll1.Location.Y + UcStopAll1.Height)
            gboxTabSelect.Width = pnlSwitcher_Container.Location.X
            ' The button pages get everything below the tab selector; SetButtonPagePanels receives
            ' 32 pixels less than this height.
            Dim iHeight As Integer = (Ws.Height - (gboxTabSelect.Location.Y + gboxTabSelect.Height))
            SetButtonPagePanels(gboxTabSelect.Location.X, gboxTabSelect.Location.Y + gboxTabSelect.Height, gboxTabSelect.Width, iHeight - 32)
            SetPanelByRbtn(1)
            ShowUIelements_ProMode()
            ' Centres the scheduler horizontally across the form's width at the top edge.
            Dim leftCenter As Integer = (Me.Width / 2) - (UcButtonScheduler1.Width / 2)
            UcButtonScheduler1.Location = New Point(leftCenter, 0)
        End With
    End Sub
    ''' <summary>
    ''' Gives the same position, size and scroll setup to every top-level control named Panel1 to
    ''' Panel10. Names are matched without regard to case, and the type must be exactly
    ''' FlowLayoutPanel. Panels nested inside other containers are not reached, and a missing name
    ''' is skipped silently.
    ''' </summary>
    Private Sub SetButtonPagePanels(ByVal _X As Integer, ByVal _Y As Integer, ByVal _Width As Integer, ByVal _Height As Integer)
        Dim sName As String = ""
        Dim iStart As Integer = 0
        iStart = 1
        For i = iStart To 10
            sName = "Panel" & i.ToString
            For Each c As System.Windows.Forms.Control In Controls
                If c IsNot Nothing Then
                    If c.Name.ToLower = sName.ToLower Then
                        If c.GetType Is GetType(System.Windows.Forms.FlowLayoutPanel) Then
                            Try
                                Dim fLP As System.Windows.Forms.FlowLayoutPanel = DirectCast(c, System.Windows.Forms.FlowLayoutPanel)
                                fLP.BackColor = Color.Transparent
                                fLP.Location = New Point(_X, _Y)
                                fLP.Width = _Width
                                fLP.Height = _Height
                                'remove the horizontal scroll
                                fLP.HorizontalScroll.Maximum = 0
                                ' The horizontal range is zeroed and AutoScroll is turned off and
                                ' back on around showing the vertical bar, so the panel can only
                                ' scroll vertically.
                                fLP.AutoScroll = False
                                fLP.VerticalScroll.Visible = True
                                fLP.AutoScroll = True
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Brings the first top-level FlowLayoutPanel whose name matches (ignoring case) to the front
    ''' and repaints it. An unknown name does nothing, and errors are swallowed.
    ''' </summary>
    Public Sub BringPanelFront(ByVal sName As String)
        For Each c As System.Windows.Forms.Control In Controls
            If c IsNot Nothing Then
                If c.Name.ToLower = sName.ToLower Then
                    If c.GetType Is GetType(System.Windows.Forms.FlowLayoutPanel) Then
                        Try
                            Dim flpMono As System.Windows.Forms.FlowLayoutPanel = DirectCast(c, System.Windows.Forms.FlowLayoutPanel)
                            flpMono.BringToFront()
                            flpMono.Refresh()
                            Exit For
                        Catch ex As Exception

                        End Try
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns the child-control count of the top-level FlowLayoutPanel with this name (ignoring
    ''' case), or 0 if no such panel exists.
    ''' </summary>
    Private Function GetButtonsPerPage(ByVal sPanelName As String) As Integer
        Dim iCnt As Integer = 0
        For Each c As System.Windows.Forms.Control In Controls
            If c IsNot Nothing Then
                If c.GetType Is GetType(System.Windows.Forms.FlowLayoutPanel) Then
                    If c.Name.ToLower = sPanelName.ToLower Then
                        iCnt = c.Controls.Count
                    End If
                End If
            End If
        Next

        Return iCnt
    End Function
    ''' <summary>
    ''' Walks the directory tree below sDir depth-first and appends each folder that directly holds
    ''' the .sys marker file to myContentFolders. The marker is looked for only in subfolders, not
    ''' in sDir itself. The list is created on the first hit and is never cleared here, so every
    ''' call adds to it.
    ''' </summary>
    Private Sub ContentDirectorySearch(ByVal sDir As String)
        ' This helps finding media folders 
        Try
            ' If sDir itself cannot be listed, the outer Catch ends this level silently.
            For Each d As String In Directory.GetDirectories(sDir)
                Try
                    'This removes special system folders
                    If Not d.Contains("$") And Not d.ToLower.Contains("\users") And Not d.ToLower.Contains("\temp") And _
                        Not d.ToLower.Contains("\.") And Not d.ToLower.Contains("\system volume information") And _
                        Not d.ToLower.Contains("\program files") Then

                        ' The folder's own path, without a trailing backslash, is what gets
                        ' stored. For example, a marker in D:\Media\Football adds
                        ' "D:\Media\Football".
                        For Each sysFile As String In Directory.GetFiles(d, "_LaunchpadRoot.sys")
                            Try
                                Dim sFI As New FileInfo(sysFile)
                                If myContentFolders Is Nothing Then
                                    myContentFolders = New List(Of String)
                                    myContentFolders.Add(sFI.DirectoryName.ToString)
                                Else
                                    myContentFolders.Add(sFI.DirectoryName.ToString)
                                End If
                                sFI = Nothing
                            Catch ex As Exception

                            End Try
                        Next

                        ' The search only goes on into folders that passed the exclusion filter,
                        ' so excluded branches are never searched below that point.
                        ContentDirectorySearch(d)
                    End If
                Catch ex As Exception
                    ' Failures inside one subfolder, such as access being denied, are logged and
                    ' the loop moves on to the next sibling.
                    If ex IsNot Nothing Then LOG.AddMSG(ex.Message, True)
                End Try
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Makes sure the media directory has the headshots\home and headshots\visitor subfolders.
    ''' CreateDirectory also creates the missing headshots parent. Creation failures are ignored.
    ''' </summary>
    Private Sub BuildSubFolders(ByVal sMediaDir As String)
        ' this will add typical content folders for Launchpad
        '   to the media directory; this will ensure they exist on startup
        If Not sMediaDir.EndsWith("\") Then sMediaDir &= "\"
        If Not Directory.Exists(sMediaDir & "headshots\home") Then
            Try
                Directory.CreateDirectory(sMediaDir & "headshots\home")
            Catch ex As Exception

            End Try
        End If
        If Not Directory.Exists(sMediaDir & "headshots\visitor") Then
            Try
                Directory.CreateDirectory(sMediaDir & "headshots\visitor")
            Catch ex As Exception

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Returns "D:\" whenever a D: root exists, otherwise "C:\"; only that one drive is checked.
    ''' </summary>
    Private Function GetPartition() As String
        Dim sReturn As String = ""
        If Directory.Exists("D:\") Then
            sReturn = "D:\"
        Else
            sReturn = "C:\"
        End If
        Return sReturn
    End Function
    ''' <summary>
    ''' Settles MediaDir and the stored clip directory. A stored directory that exists is taken as
    ''' is. If it is missing and MediaDir still holds the "notset" placeholder, a new marked content
    ''' folder is created. Then the chosen drive is searched for marked folders, and the result of
    ''' that search can replace the choice.
    ''' </summary>
    Private Sub setMediaDir()
        '++1 This will set up a root media directory for anything (clips, bumpers, commercials, etc.)
        '    This setup folder is based off of what is set in the Program Settings (db: launchpad dir)
        '    if not found, set a default one and programically pick a "content name" off 
        '--2 This will search for any ROOT DIRECTORY folders to choose from

        If Directory.Exists(glob_ProgramSettings.ClipDirectory) Then
            ' When the stored directory exists, nothing is created and the flow goes straight on
            ' to the drive search below.
            MediaDir = glob_ProgramSettings.ClipDirectory
        Else 'if not set
            'find D partition, if not there, use C partition
            'typically "NOTSET"
            If MediaDir.Trim.ToLower = "notset" Then ' it's after booting
                ' Default folder name used when the prompt is cancelled or left blank.
                Dim sFileName As String = "Content"

                'ask the user for a folder name
                Using m As New diaMsgBox("Please Enter a name for your first content folder" & vbNewLine & _
                                        "Example: 'Football', 'training', 'Default'", "Enter Folder Name", True, False, True, False, False, 1.0, diaMsgBox.FontSize.Font_16)
                    ' The dialog's password box serves as the plain entry field; only OK or Yes
                    ' with non-blank text replaces the default, after passing it through
                    ' CleanString4Paths.
                    Dim r As DialogResult = m.ShowDialog(Me)
                    If r = Windows.Forms.DialogResult.OK Or r = Windows.Forms.DialogResult.Yes Then
                        If Not m.txtPassword.Text.Trim = "" Then
                            sFileName = m.txtPassword.Text.Trim
                            sFileName = CleanString4Paths(sFileName)
                        End If
                    End If
                    m.Close()
                    m.Dispose()
                End Using

                'set the base content directory under the partition
                '       if not set in the program settings DB
                MediaDir = GetPartition() & "LaunchpadContent\" & glob_ProgramSettings.SystemName & "\" & sFileName & "\"
                'if the dir doesn't exists, create it
                If Not Directory.Exists(MediaDir) Then
                    ' Creation errors are ignored; the setting below is updated only if the folder
                    ' actually exists afterwards.
                    Try
                        Directory.CreateDirectory(MediaDir)
                    Catch ex As Exception

                    End Try
                End If


                'set program setting
                If Directory.Exists(MediaDir) Then glob_ProgramSettings.ClipDirectory = MediaDir

                ' every CONTENT Directory needs to contain a _LaunchpadRoot.sys file (0kb) or will not show up
                '       when browsing for a content directory
                Try
                    ' File.Create returns an open stream, so Dispose releases the handle at once
                    ' and leaves a zero-byte marker behind that the drive search will find.
                    System.IO.File.Create(MediaDir & "_LaunchpadRoot.sys").Dispose()
                Catch ex As Exception

                End Try

            End If

        End If

        'search the root PARTITION (d , c)
        ContentDirectorySearch(GetPartition())

        'set the media directory
        If myContentFolders IsNot Nothing Then
            ' The splash is hidden only when at least one marked folder was found, before any
            ' selection dialog can appear.
            Call hide_splash()

            ' myContentFolders is only created when a first folder is added, so it holds at least
            ' one entry here; with two or more the user must choose.
            If myContentFolders.Count > 1 Then
                'get the current system content directory if Setup
                'this should be set currently
                Dim CurrContentFolder As String = ""
                If glob_ProgramSettings IsNot Nothing AndAlso glob_ProgramSettings.ClipDirectory IsNot Nothing Then
                    CurrContentFolder = glob_ProgramSettings.ClipDirectory
                End If
                Dim rSelect As DialogResult = DialogResult.Cancel
                'show the Buttons for selection
                Using sdlg As New diaSelectContentDirectory(myContentFolders, CurrContentFolder)
                    ' The selected folder is copied into MediaDir whatever the dialog returns, as
                    ' long as it is not blank.
                    rSelect = sdlg.ShowDialog(Me)
                    If sdlg.sSelectedFolder.Trim <> "" Then
                        MediaDir = sdlg.sSelectedFolder
                    End If
                    sdlg.Close()
                    sdlg.Dispose()
                End Using

                ' On OK with a non-blank choice, a trailing backslash is added, for example
                ' "D:\Media\Football" becomes "D:\Media\Football\", and the setting is saved. On
                ' OK with a blank MediaDir, nothing is saved.
                If rSelect = DialogResult.OK Then
                    If Not MediaDir.Trim = "" Then
                        If Not MediaDir.EndsWith("\") Then MediaDir &= "\"
                        If Not glob_ProgramSettings.ClipDirectory = MediaDir Then
                            ' Switching to another content directory clears the last-used button
                            ' page, since that page name belongs to the old directory.
                            glob_ProgramSettings.LastUsedBtnPage = ""
                        End If
                        glob_ProgramSettings.ClipDirectory = MediaDir
                        Exit Sub
                    End If
                Else
                    ' Any other result also saves MediaDir, which may already hold the dialog's
                    ' selection, without the trailing-backslash step.
                    glob_ProgramSettings.ClipDirectory = MediaDir
                    Exit Sub
                End If
            ElseIf myContentFolders(0) IsNot Nothing Then
                ' With exactly one marked folder it is used without asking, after the trailing
                ' backslash is added.
                MediaDir = myContentFolders(0)
                If Not MediaDir.EndsWith("\") Then MediaDir &= "\"
                glob_ProgramSettings.ClipDirectory = MediaDir
            End If

        End If

    End Sub

    ''' <summary>
    ''' Sends archives in the ButtonPages subfolder to the Recycle Bin once they are more than 365
    ''' days old. Only files whose extension is numeric are archives; for example "page.btn.20" has
    ''' extension ".20" and qualifies, while "page.btn" is kept. Errors on one file skip only that
    ''' file.
    ''' </summary>
    Private Sub CleanOldButtonPageBackups(ByVal MDir As String)

        If Not MDir.EndsWith("\") Then MDir &= "\"
        MDir &= "ButtonPages"
        If Directory.Exists(MDir) Then
            Dim sFiles() As String = Nothing
            Try
                ' An unreadable folder is treated the same as an empty one.
                sFiles = Directory.GetFiles(MDir)
            Catch ex As Exception
                sFiles = Nothing
            End Try
            If sFiles IsNot Nothing Then
                For Each sFile As String In sFiles
                    If sFile IsNot Nothing Then
                        Try
                            Dim fileInfo As System.IO.FileInfo = New System.IO.FileInfo(sFile)
                            If fileInfo IsNot Nothing Then
                                If Not sFile.Trim.ToLower.EndsWith(".btn") Then
                                    If Not fileInfo.Extension.Trim.ToLower = ".btn" Then
                                        If IsNumeric(fileInfo.Extension) Then
                                            Dim changeTime As DateTime = File.GetLastWriteTime(sFile)
                                            ' Turning both times into tick-based TimeSpans and
                                            ' subtracting gives the same result as Now minus the
                                            ' write time.
                                            Dim changedTimeSpan As TimeSpan = New TimeSpan(changeTime.Ticks)

                                            Dim nowTime As DateTime = Now
                                            Dim nowTimeSpan As TimeSpan = New TimeSpan(nowTime.Ticks)

                                            Dim difference As TimeSpan = nowTimeSpan.Subtract(changedTimeSpan)

                                            ' For example, a file last written 400 days ago gives
                                            ' TotalDays 400 > 365 and is removed; one written 365
                                            ' days ago stays.
                                            If difference.TotalDays > 365 Then
                                                LOG.AddMSG("Removing old ButtonPage Archive [" & sFile & "]", False)
                                                log_dspl("Removing Archive [" & fileInfo.Name & "]")
                                                ' Only error dialogs are shown, so a normal delete
                                                ' does not interrupt startup with a prompt.
                                                My.Computer.FileSystem.DeleteFile(sFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)

                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                    End If
                    ' Keeps the UI pumping messages between files while a large folder is
                    ' processed.
                    Application.DoEvents()
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Loads transitions, then curves, only when at least one display exists. Curves are attempted
    ''' only after the transitions load. Either failure shows a modal dialog, and OK or Yes closes
    ''' the form unless a debugger is attached, so a debug session can go on past the failure.
    ''' </summary>
    Private Sub RequestTransitions_Curves()
        If Displays IsNot Nothing AndAlso Displays.Length > 0 Then
            ' The title is set to ">" as the first step of this phase.
            Me.Text = ">"
            'start loading video and audio fades
            Call log_dspl(">Loading/Reading Transitions and Curves...")
            If Not LoadTransitions() Then
                Call log_dspl("Failed to extract transitions!")
                If Not (Me Is Nothing) AndAlso Not Me.IsDisposed Then
                    Using diaMsg As New diaMsgBox("LaunchPad could not startup properly. Suggest restart LaunchPad.", _
                                                  "Failed to extract transitions and curves!", True, False, False, _
                                                  True, False, 1.0, diaMsgBox.FontSize.Font_16)
                        Dim rslt As DialogResult = diaMsg.ShowDialog(Me)
                        diaMsg.Close()
                        diaMsg.Dispose()
                        If rslt = Windows.Forms.DialogResult.OK Or rslt = Windows.Forms.DialogResult.Yes Then
                            If Not System.Diagnostics.Debugger.IsAttached Then
                                bConfirmFormClose = False
                                Me.Close()
                            End If
                        End If
                    End Using
                End If
            Else
                ' Reached only after LoadTransitions succeeded; this failure uses the same dialog
                ' text and close rule as above.
                If Not LoadCurves() Then
                    Call log_dspl("Failed to extract Curves!")
                    If Not (Me Is Nothing) AndAlso Not Me.IsDisposed Then
                        Using diaMsg As New diaMsgBox("LaunchPad could not startup properly. Suggest restart LaunchPad.", "Failed to extract transitions and curves!", True, False, False, True, False, 1.0, diaMsgBox.FontSize.Font_16)
                            Dim rslt As DialogResult = diaMsg.ShowDialog(Me)
                            diaMsg.Close()
                            diaMsg.Dispose()
                            If rslt = Windows.Forms.DialogResult.OK Or rslt = Windows.Forms.DialogResult.Yes Then
                                If Not System.Diagnostics.Debugger.IsAttached Then
                                    bConfirmFormClose = False
                                    Me.Close()
                                End If
                            End If
                        End Using
                    End If
                End If

            End If

        End If

    End Sub


    Private Sub Test_Remote_Servers()
        '++1 For each remote server
        'Try to connect via TCP 1001

        If glob_RemoteServersCollection IsNot Nothing AndAlso glob_RemoteServersCollection.Servers IsNot Nothing AndAlso glob_RemoteServersCollection.Servers.Length > 0 Then
            ' Each listed remote server is probed on the port taken from the RemoteTCPPort
            ' setting. A warning dialog appears for each server found offline or closed. The
            ' setting is the same for every server but is parsed again on each pass.
            For Each server As clsRemoteServerCollection.clsRemoteServer In glob_RemoteServersCollection.Servers
                If server IsNot Nothing Then
                    ' Both flags start True, so no warning appears unless TestRemoteServer changes
                    ' them.
                    Dim bFound As Boolean = True
                    Dim bOpen As Boolean = True
                    Dim port As Integer = 0
                    If Not glob_ProgramSettings.RemoteTCPPort.Trim = "" Then
                        If glob_ProgramSettings.RemoteTCPPort.Trim.Contains("TCP:") Then
                            ' The setting must be exactly two colon-separated parts: "TCP:1001"
                            ' gives port 1001, while "TCP:1001:x" or a non-numeric part leaves
                            ' port at 0.
                            Dim params() As String = glob_ProgramSettings.RemoteTCPPort.Trim.Split(":"c)
                            If params.Length = 2 Then
                                If IsNumeric(params(1)) Then
                                    Try
                                        port = CInt(params(1))
                                    Catch ex As Exception
                                        port = 0
                                    End Try
                                End If
                            End If
                        End If
                        ' A blank, badly formed or non-positive port skips the probe and any
                        ' warning for this server.
                        If port > 0 Then
                            TestRemoteServer(server.ServerIPAddress, port, bFound, bOpen)
                            'check if found
                            If Not bFound Then
                                ' Offline is checked first, so a server that is both unreachable
                                ' and closed gets only the offline message.
                                Dim sMsg As String = "ATTENTION: Your remote server [" & server.ServerIPAddress.Trim & "] is offline." & vbNewLine & _
                                    "Remote buttons will not work" & vbNewLine & _
                                    "Please ensure it is powered on and is on the network."

                                With New diaMsgBox(sMsg, "Remote Server Offline", True, False, False, False, False, 1.0, diaMsgBox.FontSize.Font_16)
                                    .ShowDialog(Me)
                                    .Close()
                                    .Dispose()
                                End With
                            ElseIf Not bOpen Then
                                Dim sMsg As String = "ATTENTION: Your remote server [" & server.ServerIPAddress.Trim & "] is not open for connections." & vbNewLine & _
                                    "Remote buttons will not work" & vbNewLine & _
                                    "Please open System Settings and ensure External Control Options are set to TCP:1001 or another port."

                                With New diaMsgBox(sMsg, "Remote Server Offline", True, False, False, False, False, 1.0, diaMsgBox.FontSize.Font_16)
                                    .ShowDialog(Me)
                                    .Close()
                                    .Dispose()
                                End With
                            End If

                        End If
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Runs only when an admin password is stored. Admin features are locked first and unlocked
    ''' only by a matching entry. The user is told the outcome either way, and on failure four
    ''' settings and button-page menu items are disabled. Nothing here enables them again on
    ''' success.
    ''' </summary>
    Private Sub AdminLogin()
        '++1 if any pword is set, require it
        '--2
        If Not glob_ProgramSettings.AdminPassword.Trim = "" Then
            ' Locking comes before the prompt, so a cancelled or failed login leaves the features
            ' locked.
            glob_AdminFeaturesLocked = True
            AdminLoginToolStripMenuItem.Visible = True
            'show diaMsgbox and ask for pword
            Dim ShowPasswd As DialogResult = Windows.Forms.DialogResult.None
            Dim sPword As String = ""
            Using adminPword As New diaMsgBox("To access admin features, enter Admin Password in the box below", "Admin LogIn", True, True, True, True, False, 1.0, diaMsgBox.FontSize.Font_16)
                ShowPasswd = adminPword.ShowDialog(Me)
                ' The typed text is kept untrimmed; only the blank check below trims it.
                sPword = adminPword.txtPassword.Text
                adminPword.Close()
                adminPword.Dispose()
            End Using

            If ShowPasswd = Windows.Forms.DialogResult.OK Or ShowPasswd = Windows.Forms.DialogResult.Yes Then
                If Not sPword.Trim = "" Then
                    Dim myCrypto As New clsEncrypt("launchpad")
                    Dim bErrorOnPword As Boolean = False
                    Dim sDecryptedPword As String = ""
                    Try
                        ' The stored password is held encrypted and decrypted for comparison. Any
                        ' decryption error leaves the features locked.
                        sDecryptedPword = myCrypto.DecryptData(glob_ProgramSettings.AdminPassword)
                    Catch ex As Exception
                        bErrorOnPword = True
                    End Try
                    If bErrorOnPword = False Then
                        ' The comparison is exact and case-sensitive against the raw typed text,
                        ' so extra spaces around a correct password fail, and a stored value that
                        ' decrypts to an empty string can never match.
                        If Not sDecryptedPword = "" AndAlso sDecryptedPword = sPword Then
                            glob_AdminFeaturesLocked = False
                        End If
                    End If
                End If
            End If
            Dim sMsg As String = ""
            If glob_AdminFeaturesLocked Then
                sMsg = "Admin LogIn Failed"
            Else
                sMsg = "Admin LogIn Success!"
            End If
            'notify user whether log in was successful
            Using m As New diaMsgBox(sMsg, "Login", True, False, False, True, False, 1.0, diaMsgBox.FontSize.Font_16)
                m.ShowDialog(Me)
                m.Close()
                m.Dispose()
            End Using

            ' Only failure changes these menu items here; their enabled state on success is left
            ' as it was.
            If glob_AdminFeaturesLocked Then
                SettingsToolStripMenuItem.Enabled = False
                NewButtonPageToolStripMenuItem.Enabled = False
                SaveButtonsToolStripMenuItem.Enabled = False
                SaveButtonPageAsToolStripMenuItem.Enabled = False
            End If
        End If


    End Sub

End Class
