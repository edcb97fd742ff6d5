' Builds the form's startup state: NDI outputs, per-surface display and play-control arrays,
' window layout, the content directory, and transitions and curves. INIT_addNDIVideoOut looks up
' the selected format for one of four NDI outputs and registers it with mvp, and
' INT_NDI_setVideoOutRenderer binds a renderer to a sign. CreateDisplayClasses and
' Create_ucPlayCtrl_UI walk the same layouts and skip the same Nothing entries, so Displays and
' ucPlayCntrl share indices; the play controls read Displays, so the display pass must run first.
' setMediaDir scans a partition for marker files to pick the content folder that BuildSubFolders
' and CleanOldButtonPageBackups work inside.
Partial Public Class frmUI
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Matches the output name after Trim and ToUpper, so " ndi 2 " takes the "NDI 2" branch. It
    ''' returns False if the output is disabled, has no format selected, already has a render index,
    ''' or mvp returns a negative renderer. NDIRenderer is ByRef and receives mvp's result, negative
    ''' values included; the unknown-name and early-exit paths leave it untouched.
    ''' </summary>
    Private Function INIT_addNDIVideoOut(ByVal _NDI_ As String, ByRef NDIRenderer As Short) As Boolean
        If glob_OutputSettings Is Nothing Then Return False
        Dim NDI As New clsOutputs
        If NDI Is Nothing Then Return False
        If NDI.SupportedNDIFormats Is Nothing Then Return False
        ' With an empty format list no format index can be resolved, so every output is refused
        ' before any branch runs.
        If NDI.SupportedNDIFormats.Count <= 0 Then Return False
        Dim NDIWidth As Integer = -1
        Dim NDIHeight As Integer = -1
        Dim NDIfps_N As Integer = -1
        Dim NDIfps_D As Integer = -1
        Dim NDI_FMTNAME As String = ""
        Dim HWND As Long = -1
        If _NDI_.Trim.ToUpper = "NDI 1" Then
            If Not glob_OutputSettings.NDI_1_Enabled Then Return False
            If glob_OutputSettings.NDI_1_CurrentFormat < 0 Then Return False
            ' An index above -1 means the output already has a renderer. Nothing here writes this
            ' field, so the guard only takes effect once other code stores a renderer index in it.
            If _NDI1_Form_RenderIndex > -1 Then Return False
            Dim nwF As Integer = glob_OutputSettings.NDI_1_CurrentFormat
            If nwF < 0 Then Return False
            ' nwF indexes SupportedNDIFormats without an upper-bound check, so a saved format
            ' index past the end of the list throws instead of returning False.
            NDIWidth = NDI.SupportedNDIFormats(nwF).Width
            NDIHeight = NDI.SupportedNDIFormats(nwF).Height
            ' Frame rate is passed as a fraction: a numerator of 60 with a denominator of 1 gives
            ' 60 fps.
            NDIfps_N = NDI.SupportedNDIFormats(nwF).fpsNominator
            NDIfps_D = NDI.SupportedNDIFormats(nwF).fpsDenominator
            NDI_FMTNAME = "NDI 1"
            ' Reading Handle on a WinForms form creates the native window if it does not exist
            ' yet. The 64-bit value is what mvp receives as the render target.
            HWND = _NDI1_Form.Handle.ToInt64
            NDIRenderer = mvp.AddNdiVideoOut(HWND, NDI_FMTNAME, NDIWidth, NDIHeight, NDIfps_N, NDIfps_D, True)
            LOG.AddMSG("  AddNdiVideoOut NDI1 Returned NDIRenderer = " & NDIRenderer, False)
            ' A negative value from mvp is treated as failure. The caller still sees that value in
            ' NDIRenderer.
            If NDIRenderer < 0 Then Return False
            Return True
        ElseIf _NDI_.Trim.ToUpper = "NDI 2" Then
            If Not glob_OutputSettings.NDI_2_Enabled Then Return False
            If glob_OutputSettings.NDI_2_CurrentFormat < 0 Then Return False
            If _NDI2_Form_RenderIndex > -1 Then Return False
            Dim nwF As Integer = glob_OutputSettings.NDI_2_CurrentFormat
            If nwF < 0 Then Return False
            NDIWidth = NDI.SupportedNDIFormats(nwF).Width
            NDIHeight = NDI.SupportedNDIFormats(nwF).Height
            NDIfps_N = NDI.SupportedNDIFormats(nwF).fpsNominator
            NDIfps_D = NDI.SupportedNDIFormats(nwF).fpsDenominator
            NDI_FMTNAME = "NDI 2"
            HWND = _NDI2_Form.Handle.ToInt64
            NDIRenderer = mvp.AddNdiVideoOut(HWND, NDI_FMTNAME, NDIWidth, NDIHeight, NDIfps_N, NDIfps_D, True)
            LOG.AddMSG("  AddNdiVideoOut NDI2 Returned NDIRenderer = " & NDIRenderer, False)
            If NDIRenderer < 0 Then Return False
            Return True
        ElseIf _NDI_.Trim.ToUpper = "NDI 3" Then
            If Not glob_OutputSettings.NDI_3_Enabled Then Return False
            If glob_OutputSettings.NDI_3_CurrentFormat < 0 Then Return False
            If _NDI3_Form_RenderIndex > -1 Then Return False
            Dim nwF As Integer = glob_OutputSettings.NDI_3_CurrentFormat
            If nwF < 0 Then Return False
            NDIWidth = NDI.SupportedNDIFormats(nwF).Width
            NDIHeight = NDI.SupportedNDIFormats(nwF).Height
            NDIfps_N = NDI.SupportedNDIFormats(nwF).fpsNominator
            NDIfps_D = NDI.SupportedNDIFormats(nwF).fpsDenominator
            NDI_FMTNAME = "NDI 3"
            HWND = _NDI3_Form.Handle.ToInt64
            NDIRenderer = mvp.AddNdiVideoOut(HWND, NDI_FMTNAME, NDIWidth, NDIHeight, NDIfps_N, NDIfps_D, True)
            LOG.AddMSG("  AddNdiVideoOut NDI3 Returned NDIRenderer = " & NDIRenderer, False)
            If NDIRenderer < 0 Then Return False
            Return True
        ElseIf _NDI_.Trim.ToUpper = "NDI 4" Then
            If Not glob_OutputSettings.NDI_4_Enabled Then Return False
            If glob_OutputSettings.NDI_4_CurrentFormat < 0 Then Return False
            If _NDI4_Form_RenderIndex > -1 Then Return False
            Dim nwF As Integer = glob_OutputSettings.NDI_4_CurrentFormat
            If nwF < 0 Then Return False
            NDIWidth = NDI.SupportedNDIFormats(nwF).Width
            NDIHeight = NDI.SupportedNDIFormats(nwF).Height
            NDIfps_N = NDI.SupportedNDIFormats(nwF).fpsNominator
            NDIfps_D = NDI.SupportedNDIFormats(nwF).fpsDenominator
            NDI_FMTNAME = "NDI 4"
            HWND = _NDI4_Form.Handle.ToInt64
            NDIRenderer = mvp.AddNdiVideoOut(HWND, NDI_FMTNAME, NDIWidth, NDIHeight, NDIfps_N, NDIfps_D, True)
            LOG.AddMSG("  AddNdiVideoOut NDI4 Returned NDIRenderer = " & NDIRenderer, False)
            If NDIRenderer < 0 Then Return False
            Return True
        Else
            ' Any other name, including an empty string, returns False. A Nothing name throws at
            ' Trim before the comparisons.
            Return False
        End If
    End Function

    ''' <summary>
    ''' Binds a renderer index from INIT_addNDIVideoOut to a sign index through mvp. The result code
    ''' is only written to the log, so callers cannot tell whether the binding worked.
    ''' </summary>
    Private Sub INT_NDI_setVideoOutRenderer(ByVal signIndx As Short, ByVal NDIRender As Short)
        Dim ret As Short = -1
        ret = mvp.setSignVideoOutRenderer(signIndx, NDIRender)
        LOG.AddMSG("NDI_setVideoOutRenderer Returned " & ret.ToString & " for SignIndex " & signIndx & " NDIRender " & NDIRender, False)
    End Sub

    ''' <summary>
    ''' Rebuilds Displays with one surface per non-Nothing layout and compacts the indices: layouts
    ''' {A, Nothing, B} give Displays(0)=A and Displays(1)=B. The first ReDim Preserve cuts any
    ''' earlier array down to one element. An empty or missing container exits early and leaves
    ''' Displays as it was.
    ''' </summary>
    Private Sub CreateDisplayClasses(ByVal LayoutCon As cls3DLayoutContainer)
        If LayoutCon Is Nothing OrElse
            LayoutCon.Layouts Is Nothing OrElse
            LayoutCon.Layouts.Length <= 0 Then Exit Sub
        Dim nCount As Integer = 0
        For Each L As cls3DDisplayLayout In LayoutCon.Layouts
            If L Is Nothing Then Continue For
            ReDim Preserve Displays(nCount)
            Displays(nCount) = New clsDisplaySurface
            With Displays(nCount)
                .DisplayName = L.SurfaceName
                ' Sign and output sizes both start at the layout's surface size.
                .Sign_Width = L.SurfaceSize.Width
                .Output_Width = L.SurfaceSize.Width
                .Sign_Height = L.SurfaceSize.Height
                .Output_Height = L.SurfaceSize.Height
                .bAllowBGResize = L.bAllowBGResize
                .bLiveCapture = L.bShowLive
                .bStretchLive = L.bStretchLive
                .ExternalScalerPreset = L.sScalerDefaultPresetNumber
                .ExternalScalerCom = L.sScalerCom
                .BGColor_ARGB = L.ProgramWindowBGColor_ARGB
                .bDeInterlaceLive = L.bDeInterlaceLive
                .RenderToOutput = L.RenderToOutput
            End With
            ' On the MINI and CG models, live capture and external scaler settings are cleared
            ' whatever the layout asks for.
            If glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.MINI Or
                glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.CG Then
                With Displays(nCount)
                    .bLiveCapture = False
                    .ExternalScalerPreset = ""
                    .ExternalScalerCom = ""
                End With
            End If
            ' Live capture survives only if it is still requested and some device is in inline
            ' mode. This step can turn the flag off but never on.
            If Displays(nCount).bLiveCapture Then Displays(nCount).bLiveCapture = glob_OutputSettings.AreAnyDevicesIn_InLineMode
            nCount = nCount + 1
        Next
    End Sub

    ''' <summary>
    ''' Creates one play control per non-Nothing layout, in the same order as CreateDisplayClasses,
    ''' because each control reads Displays(CIndex). Running it first, or on a different container,
    ''' gives missing or mismatched Displays entries. _ChannelColors needs at least as many entries
    ''' as there are non-Nothing layouts.
    ''' </summary>
    Private Sub Create_ucPlayCtrl_UI(ByVal LayoutCon As cls3DLayoutContainer)
        If LayoutCon Is Nothing OrElse
            LayoutCon.Layouts Is Nothing OrElse
            LayoutCon.Layouts.Length <= 0 Then Exit Sub
        LOG.AddMSG("Create ucPlayControls", False)
        ' Layout of the panel is suspended while controls are added. ResumeLayout is in Finally,
        ' so the panel resumes even if a control fails partway through.
        flpUcPlayControls.SuspendLayout()
        Dim CIndex As Integer = 0
        Dim L As cls3DDisplayLayout = Nothing
        Try
            For Each L In LayoutCon.Layouts
                If L Is Nothing Then Continue For
                ReDim Preserve ucPlayCntrl(CIndex)
                ucPlayCntrl(CIndex) = New uc_PlayCntrl_2
                ucPlayCntrl(CIndex)._3DIndex = CIndex
                ucPlayCntrl(CIndex).DisplayName = L.SurfaceName
                ucPlayCntrl(CIndex).ExternalScalerPreset = Displays(CIndex).ExternalScalerPreset
                ucPlayCntrl(CIndex).SwitcherModeSupported = L.bShowLive
                ' Switcher mode uses the same rule as live capture: the layout must allow it and
                ' some device must be in inline mode.
                If ucPlayCntrl(CIndex).SwitcherModeSupported Then
                    ucPlayCntrl(CIndex).SwitcherModeSupported = glob_OutputSettings.AreAnyDevicesIn_InLineMode
                End If
                ucPlayCntrl(CIndex).InitializeDB()
                ucPlayCntrl(CIndex).ReturnExternalScalerToDefaultPreset()
                LOG.AddMSG("IDX: " & CIndex & " Name: " & ucPlayCntrl(CIndex).DisplayName & "SwitcherMode:" & ucPlayCntrl(CIndex).SwitcherModeSupported.ToString & "", False)
                flpUcPlayControls.Controls.Add(ucPlayCntrl(CIndex))
                ucPlayCntrl(CIndex).ID_Color = _ChannelColors(CIndex).ToArgb
                ' Each control raises MasterPlayListUpdate into the form's single shared handler.
                AddHandler ucPlayCntrl(CIndex).MasterPlayListUpdate, AddressOf ucPlayCntrl_MasterPlaylistMessage
                CIndex = CIndex + 1
            Next
        Finally
            flpUcPlayControls.ResumeLayout(True)
        End Try
    End Sub

    ''' <summary>
    ''' Starts the background and foreground clip-property timers on every play control. It does
    ''' nothing until Create_ucPlayCtrl_UI has filled ucPlayCntrl.
    ''' </summary>
    Private Sub StartClipPropertyTimers()
        If ucPlayCntrl Is Nothing OrElse
            ucPlayCntrl.Length <= 0 Then Exit Sub

        For i As Integer = 0 To ucPlayCntrl.Length - 1
            ucPlayCntrl(i).tmrBGClipProperties.Enabled = True
            ucPlayCntrl(i).tmrFGClipProperties.Enabled = True
        Next
    End Sub

    ''' <summary>
    ''' Lays out the main window from the screen working area, with the menu height H as the top
    ''' offset for the upper controls.
    ''' </summary>
    Private Sub setup_UI()
        Dim H As Integer = MenuStrip1.Height
        Dim Margin As Integer = 15
        Dim pScreen As Rectangle = My.Computer.Screen.WorkingArea
        ' A working area wider than 1920 is clamped to exactly 1920x1080, so 2560x1400 becomes
        ' 1920x1080. A 1920x1040 area is left as it is.
        If pScreen.Width > 1920 Then
            pScreen.Width = 1920
            pScreen.Height = 1080
        End If

        Me.Size = New Size(pScreen.Width, pScreen.Height)

        ' The right column is anchored to the right edge with a 15 px margin: width 1920 and
        ' column width 300 put it at X=1605.
        flpDataAndAudio.Location = New Point(pScreen.Width - (flpDataAndAudio.Width + Margin), H)
        UcPerformance1.Location = New Point(flpDataAndAudio.Location.X, 0)
        UcStopAll1.Location = New Point(0, H)
        flpUcPlayControls.Location = New Point(UcStopAll1.Location.X + UcStopAll1.Width, H)
        ' The play-control strip fills the gap between the stop-all control and the right column.
        ' With the column at 1605 and a 100 px stop-all control at X=0, the strip is 1505 wide.
        flpUcPlayControls.Width = flpDataAndAudio.Location.X - flpUcPlayControls.Location.X

        ' The preview and transition panels sit exactly over the logo background and start hidden,
        ' so the switcher area shows one of them at a time.
        pnlSwitcher_PreviewWindows.Location = pnlSwitcher_LogoBackground.Location
        pnlSwitcher_PreviewWindows.Visible = False
        pnlSwitcher_Transitions.Location = pnlSwitcher_LogoBackground.Location
        pnlSwitcher_Transitions.Visible = False
        pnlSwitcher_Container.Width = 140
        pnlSwitcher_Container.Location = New Point(pScreen.Width - (pnlSwitcher_Container.Width + Margin), H + flpDataAndAudio.Height)
        ' The trash group is placed under the switcher only when the height exceeds 1024: a
        ' clamped 1080 shows it, a 1024-tall screen hides it.
        If pScreen.Height > 1024 Then
            gbxTrash.Location = New Point(pnlSwitcher_Container.Location.X, pnlSwitcher_Container.Location.Y + pnlSwitcher_Container.Height)
        Else
            gbxTrash.Visible = False
        End If

        gboxTabSelect.Location = New Point(0, UcStopAll1.Location.Y + UcStopAll1.Height)
        gboxTabSelect.Width = pnlSwitcher_Container.Location.X
        ' nHeight is the space left under the tab selector. The button-page panels get that height
        ' minus 32.
        Dim nHeight As Integer = pScreen.Height - (gboxTabSelect.Location.Y + gboxTabSelect.Height)
        SetButtonPagePanels(gboxTabSelect.Location.X, gboxTabSelect.Location.Y + gboxTabSelect.Height,
                            gboxTabSelect.Width, nHeight - 32)
        SetPanelByRbtn(1)
        ShowUIelements_ProMode()

        ' Centres the scheduler at the top. A form width of 1920 and a scheduler width of 400 give
        ' X=760.
        Dim X As Integer = CInt((Me.Width / 2) - (UcButtonScheduler1.Width / 2))
        UcButtonScheduler1.Location = New Point(X, 0)
    End Sub

    ''' <summary>
    ''' Looks for top-level controls named Panel1 to Panel10, ignoring case, whose type is exactly
    ''' FlowLayoutPanel (a subclass fails the GetType test). It gives all of them the same
    ''' rectangle, so the pages stack and BringPanelFront decides which one shows. Controls nested
    ''' in containers are not searched.
    ''' </summary>
    Private Sub SetButtonPagePanels(ByVal _X As Integer, ByVal _Y As Integer, ByVal _Width As Integer, ByVal _Height As Integer)
        Dim PanelName As String = ""
        Dim PanelCount As Integer = 0
        PanelCount = 1
        Do Until PanelCount > 10
            PanelName = "Panel" & PanelCount.ToString
            For Each ctrl As System.Windows.Forms.Control In Me.Controls
                If ctrl Is Nothing Then Continue For
                If ctrl.Name.ToLower = PanelName.ToLower Then
                    If ctrl.GetType Is GetType(FlowLayoutPanel) Then
                        Try
                            Dim flp As FlowLayoutPanel = CType(ctrl, FlowLayoutPanel)
                            flp.BackColor = Color.Transparent
                            flp.Location = New Point(_X, _Y)
                            flp.Width = _Width
                            flp.Height = _Height
                            ' Scroll settings are applied while AutoScroll is off, then AutoScroll
                            ' is turned back on, leaving a zero horizontal range with the vertical
                            ' bar visible. Any exception here is swallowed and the remaining
                            ' panels are still processed.
                            flp.HorizontalScroll.Maximum = 0
                            flp.AutoScroll = False
                            flp.VerticalScroll.Visible = True
                            flp.AutoScroll = True
                        Catch ex As Exception
                        End Try
                    End If
                End If
            Next
            PanelCount += 1
        Loop
    End Sub

    ''' <summary>
    ''' Brings the first top-level FlowLayoutPanel whose name matches (ignoring case) to the front
    ''' and repaints it. Because the button-page panels overlap, this is what switches the visible
    ''' page. An unknown name does nothing.
    ''' </summary>
    Public Sub BringPanelFront(ByVal sName As String)
        For Each ctrl As System.Windows.Forms.Control In Me.Controls
            If ctrl Is Nothing Then Continue For
            If ctrl.Name.ToLower = sName.ToLower Then
                If ctrl.GetType Is GetType(FlowLayoutPanel) Then
                    Try
                        Dim flp As FlowLayoutPanel = CType(ctrl, FlowLayoutPanel)
                        flp.BringToFront()
                        flp.Refresh()
                        Exit Sub
                    Catch ex As Exception
                    End Try
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the child count of the named top-level FlowLayoutPanel, or 0 if there is no match.
    ''' If several panels share the name, the last one found wins.
    ''' </summary>
    Private Function GetButtonsPerPage(ByVal sPanelName As String) As Integer
        GetButtonsPerPage = 0
        For Each ctrl As System.Windows.Forms.Control In Me.Controls
            If ctrl Is Nothing Then Continue For
            If ctrl.GetType Is GetType(FlowLayoutPanel) Then
                If ctrl.Name.ToLower = sPanelName.ToLower Then
                    GetButtonsPerPage = ctrl.Controls.Count
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Depth-first search under sDir. Each subdirectory that holds a file named _LaunchpadRoot.sys
    ''' is appended to myContentFolders; sDir itself is not checked. The list is never cleared, so
    ''' repeated calls add duplicates.
    ''' </summary>
    Private Sub ContentDirectorySearch(ByVal sDir As String)
        Try
            For Each sD As String In IO.Directory.GetDirectories(sDir)
                Try
                    ' The exclusions are substring tests on the full path, so "\temperature" and
                    ' "\program files (x86)" are skipped as well. Any path containing "$" is
                    ' skipped.
                    If Not sD.Contains("$") And
                        Not sD.ToLower.Contains("\users") And
                        Not sD.ToLower.Contains("\temp") And
                        Not sD.ToLower.Contains("\.") And
                        Not sD.ToLower.Contains("\system volume information") And
                        Not sD.ToLower.Contains("\program files") Then

                        For Each fName As String In IO.Directory.GetFiles(sD, "_LaunchpadRoot.sys")
                            Try
                                Dim Fi As New IO.FileInfo(fName)
                                If myContentFolders Is Nothing Then
                                    myContentFolders = New List(Of String)
                                    myContentFolders.Add(Fi.DirectoryName.ToString)
                                Else
                                    myContentFolders.Add(Fi.DirectoryName.ToString)
                                End If
                                Fi = Nothing
                            Catch ex As Exception
                            End Try
                        Next
                        ' Recursion continues into every subdirectory that passes the filter,
                        ' whether or not it held a marker. Errors below are logged per
                        ' subdirectory, while a failure listing sDir itself is swallowed.
                        ContentDirectorySearch(sD)
                    End If
                Catch ex As Exception
                    If Not ex Is Nothing Then LOG.AddMSG(ex.Message, True)
                End Try
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Creates the fixed set of content subfolders. CreateDirectory also makes missing parents and
    ''' does nothing for existing folders, so "headshots\home" works in any order. The first failure
    ''' ends the loop silently.
    ''' </summary>
    Private Sub BuildSubFolders(ByVal sMediaDir As String)
        If String.IsNullOrEmpty(sMediaDir) Then Exit Sub
        If Not sMediaDir.EndsWith("\") Then sMediaDir = sMediaDir & "\"
        Try
            Dim sDirsToMake() As String = New String() {"Shutdown",
                                                        "headshots",
                                                        "headshots\home",
                                                        "headshots\visitor",
                                                        "DisplayLayouts",
                                                        "RTD",
                                                        "Audio",
                                                        "Startup",
                                                        "ExternalCmds",
                                                        "Templates",
                                                        "Thumbs",
                                                        "ButtonPages",
                                                        "PlayLists"}
            Dim sDir As String = String.Empty
            For Each sDir In sDirsToMake
                If Not String.IsNullOrEmpty(sDir) Then IO.Directory.CreateDirectory(sMediaDir & sDir)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Prefers D:\ when that root exists and falls back to C:\ otherwise. The returned string
    ''' always ends in a backslash.
    ''' </summary>
    Private Function GetPartition() As String
        GetPartition = ""
        If System.IO.Directory.Exists("D:\") Then
            GetPartition = "D:\"
        Else
            GetPartition = "C:\"
        End If
    End Function

    ''' <summary>
    ''' There are three entry cases. If the saved ClipDirectory exists, it becomes MediaDir. If
    ''' MediaDir is "notset", the user names a new folder. Otherwise MediaDir stays as it is. After
    ''' any of these, the partition scan can still replace the choice. MediaDir must not be Nothing,
    ''' because the ElseIf calls Trim on it.
    ''' </summary>
    Private Sub setMediaDir()
        Dim sFolder As String = "Content"
        If IO.Directory.Exists(glob_ProgramSettings.ClipDirectory) Then
            MediaDir = glob_ProgramSettings.ClipDirectory
            If Not MediaDir.EndsWith("\") Then MediaDir = MediaDir & "\"
        ElseIf MediaDir.Trim.ToLower = "notset" Then
            Using diag As New diaMsgBox("Please Enter a name for your first content folder" & vbNewLine &
                                              "Example: 'Football', 'training', 'Default'", "Enter Folder Name", True, False, True, False, False, 1, diaMsgBox.FontSize.Font_16)
                Select Case diag.ShowDialog(Me)
                    Case DialogResult.OK, DialogResult.Yes
                        If diag.txtPassword.Text.Trim <> "" Then
                            ' The default folder name is "Content" unless the user enters
                            ' non-blank text, which is passed through CleanString4Paths.
                            sFolder = diag.txtPassword.Text.Trim
                            sFolder = CleanString4Paths(sFolder)
                        End If
                End Select
                diag.Close()
                diag.Dispose()
            End Using
            ' For example, with D: present, SystemName "Main" and the entry "Football", the path
            ' is D:\LaunchpadContent\Main\Football\.
            MediaDir = GetPartition() & "LaunchpadContent\" & glob_ProgramSettings.SystemName & "\" & sFolder & "\"
            If Not MediaDir.EndsWith("\") Then MediaDir = MediaDir & "\"
            If Not IO.Directory.Exists(MediaDir) Then
                Try
                    IO.Directory.CreateDirectory(MediaDir)
                Catch ex As Exception
                    LOG.AddMSG(ex.Message, True)
                End Try
            End If
            If IO.Directory.Exists(MediaDir) Then glob_ProgramSettings.ClipDirectory = MediaDir
            Try
                ' Writes the marker file so the scan below finds this folder. Dispose closes the
                ' handle at once, and an existing marker is truncated to empty.
                IO.File.Create(MediaDir & "_LaunchpadRoot.sys").Dispose()
            Catch ex As Exception
            End Try
        End If
        ' The scan runs even when a valid saved directory was found, and its results decide the
        ' final folder.
        ContentDirectorySearch(GetPartition())
        If myContentFolders Is Nothing = False Then
            hide_splash()
            ' With more than one content folder the user chooses one, starting from the saved
            ' ClipDirectory. A blank selection leaves MediaDir unchanged.
            If myContentFolders.Count > 1 Then
                Dim sDir As String = ""
                If Not glob_ProgramSettings Is Nothing Then
                    If Not glob_ProgramSettings.ClipDirectory Is Nothing Then sDir = glob_ProgramSettings.ClipDirectory
                End If
                Dim SelRes As DialogResult = DialogResult.Cancel
                Using diag As New diaSelectContentDirectory(myContentFolders, sDir)
                    SelRes = diag.ShowDialog(Me)
                    If diag.sSelectedFolder.Trim = "" Then
                    Else
                        MediaDir = diag.sSelectedFolder
                    End If
                    diag.Close()
                    diag.Dispose()
                End Using
                If SelRes = DialogResult.OK Then
                    If MediaDir.Trim = "" Then
                    Else
                        If Not MediaDir.EndsWith("\") Then MediaDir = MediaDir & "\"
                        ' Switching to a different folder clears LastUsedBtnPage, so a page name
                        ' from the previous folder is not reopened.
                        If glob_ProgramSettings.ClipDirectory <> MediaDir Then glob_ProgramSettings.LastUsedBtnPage = ""
                        glob_ProgramSettings.ClipDirectory = MediaDir
                        Exit Sub
                    End If
                Else
                    ' Cancel or any other result still saves MediaDir. That is the dialog's
                    ' selection if one was made, otherwise the earlier value.
                    If Not MediaDir.EndsWith("\") Then MediaDir = MediaDir & "\"
                    glob_ProgramSettings.ClipDirectory = MediaDir
                    Exit Sub
                End If
            ElseIf Not myContentFolders(0) Is Nothing Then
                MediaDir = myContentFolders(0)
                If Not MediaDir.EndsWith("\") Then MediaDir = MediaDir & "\"
                glob_ProgramSettings.ClipDirectory = MediaDir
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletes old numbered backups from MDir\ButtonPages. A file qualifies if its extension is
    ''' numeric and not .btn (for example "Page1.btn.12" has the extension ".12") and it was last
    ''' written more than 365 days ago. Files go to the Recycle Bin.
    ''' </summary>
    Private Sub CleanOldButtonPageBackups(ByVal MDir As String)
        If Not MDir.EndsWith("\") Then MDir = MDir & "\"
        MDir = MDir & "ButtonPages"
        If Not IO.Directory.Exists(MDir) Then Exit Sub
        Dim sFiles() As String = Nothing
        Try
            sFiles = IO.Directory.GetFiles(MDir)
        Catch ex As Exception
            sFiles = Nothing
        End Try
        If sFiles Is Nothing OrElse sFiles.Length <= 0 Then Exit Sub
        Dim DelCount As Integer = 0
        Dim CurCount As Integer = 0
        For Each fname As String In sFiles
            If fname IsNot Nothing Then
                Try
                    Dim fi As New IO.FileInfo(fname)
                    If fi IsNot Nothing AndAlso
                        Not fname.Trim.ToLower.EndsWith(".btn") AndAlso
                        fi.Extension.Trim.ToLower <> ".btn" AndAlso
                        IsNumeric(fi.Extension) Then
                        ' Age is measured from the last write: a file written 400 days ago is
                        ' removed, one written 300 days ago is kept.
                        If (Now - fi.LastWriteTime).TotalDays > 365 Then
                            DelCount = DelCount + 1
                            CurCount = CurCount + 1
                            ' The progress text counts removals against every file in the folder,
                            ' not only the candidates.
                            log_dspl(String.Format("Removing {0} of {1} archives...", CurCount, sFiles.Length))
                            Try
                                FileIO.FileSystem.DeleteFile(fname, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
                            Catch ex As Exception
                                LOG.AddMSG(String.Format("Failed to delete {0}: {1}", fi.Name, ex.Message), True)
                            End Try
                        End If
                    End If
                Catch ex As Exception
                End Try
            End If
            ' DoEvents runs for every file, deleted or not, so the UI keeps repainting during long
            ' loops.
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' Needs Displays to be filled first and does nothing otherwise. Curves are loaded only if
    ''' transitions loaded, so one dialog path covers each failure.
    ''' </summary>
    Private Sub RequestTransitions_Curves()
        If Displays Is Nothing OrElse
            Displays.Length <= 0 Then Exit Sub

        Me.Text = ">"
        log_dspl(">Loading/Reading Transitions and Curves...")
        If Not LoadTransitions() Then
            log_dspl("Failed to extract transitions!")
            If Me Is Nothing Or Me.IsDisposed Then Exit Sub
            Using diag As New diaMsgBox("LaunchPad could not startup properly. Suggest restart LaunchPad.",
                                       "Failed to extract transitions and curves!", True, False, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                ' OK or Yes clears bConfirmFormClose and closes the form, unless a debugger is
                ' attached, in which case startup goes on. Any other result closes the dialog and
                ' returns without closing the form.
                Select Case diag.ShowDialog(Me)
                    Case DialogResult.OK, DialogResult.Yes
                        diag.Close()
                        diag.Dispose()
                        If Not System.Diagnostics.Debugger.IsAttached Then
                            bConfirmFormClose = False
                            Me.Close()
                        End If
                        Exit Sub
                End Select
                diag.Close()
                diag.Dispose()
            End Using

        ElseIf Not LoadCurves() Then
            log_dspl("Failed to extract Curves!")
            If Me Is Nothing Or Me.IsDisposed Then Exit Sub
            Using diag As New diaMsgBox("LaunchPad could not startup properly. Suggest restart LaunchPad.",
                                       "Failed to extract transitions and curves!", True, False, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                Select Case diag.ShowDialog(Me)
                    Case DialogResult.OK, DialogResult.Yes
                        diag.Close()
                        diag.Dispose()
                        If Not System.Diagnostics.Debugger.IsAttached Then
                            bConfirmFormClose = False
                            Me.Close()
                        End If
                        Exit Sub
                End Select
                diag.Close()
                diag.Dispose()
            End Using
        End If
    End Sub

End Class
