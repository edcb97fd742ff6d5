Imports IxmeVik

' Playing a button's media from the main window's own handlers (click, double click, hot key,
' schedule tick, live-control keys, Stop All panel) through uc_PlayCntrl_2 and uc_Audio to the
' engine stand-in and the audio stand-ins.
Public Class PlayingTests

    ''' <summary>
    ''' Index of the foreground layer in a sign's Layers list. Layers(FG) exists only when the list
    ''' has at least eight entries: with Count = 7 the indices run 0..6, and UpWithClip's
    ''' Layers.Count &lt;= FG test sends the window through the rebuild.
    ''' </summary>
    Private Const FG As Short = 7 ' _3DLayers.FG_ClipLayer

    ' The main window behind the licence check with one surface "Main" on NDI 1, brought up as
    ' MainWindowTests does, and a new clip file (the engine stand-in only checks that it is there).
    ' Where the window is up but its surface has no layers in the engine (NDI 1 was off), the
    ' engine starts afresh and the outputs and displays are set up again with NDI 1 on.
    Private Function UpWithClip(ByRef sClip As String, Optional ByVal sExt As String = ".mp4") As frmUI
        ' The window may already have been set up by an earlier test, so each branch below does
        ' only the setup that is still missing.
        Dim ui As frmUI = MainWindow()
        ' No play controls means no layout has been built yet, so the whole chain runs in order.
        If ui.ucPlayCntrl Is Nothing OrElse ui.ucPlayCntrl.Length = 0 Then
            ' The layout file is written into the new content folder before the window reads
            ' layouts, so that ReadLayoutToLayoutContainer finds only the single Main surface.
            Dim sDir As String = NewContentDir()
            Dim lay As New cls3DDisplayLayout With {.SurfaceName = "Main", .SurfaceSize = New Size(1920, 1080), .RenderToOutput = "NDI 1"}
            Dim con As New cls3DLayoutContainer
            con.Layouts = {lay}
            Glob("SerializeXmlData", Path.Combine(sDir, "DisplayLayouts", "3DLayout.dlt"), con)
            Run(ui, "setMediaDir")
            Run(ui, "BuildSubFolders", Glob("MediaDir"))
            ' Settings are read first and then changed. Reading after the change would overwrite
            ' the NDI 1 switch that the Main layout renders to.
            Glob("Read_OutputSettings")
            Glob("glob_OutputSettings").NDI_1_Enabled = True
            Glob("glob_OutputSettings").NDI_1_CurrentFormat = 0
            ' The order matters. This fills tmpLOCntnr, which the output, display and play-control
            ' steps below all take. Buttons are added and instanced last, after the UI they sit in
            ' exists.
            Run(ui, "ReadLayoutToLayoutContainer", "")
            Run(ui, "SetupOutputForEachLayout")
            Run(ui, "CreateDisplayClasses", Glob("tmpLOCntnr"))
            Run(ui, "setup_UI")
            Run(ui, "Create_ucPlayCtrl_UI", Glob("tmpLOCntnr"))
            Run(ui, "Setup_4_AddUCMediaBtns_NEW")
            Run(ui, "InstanceCLSButtons")
        ElseIf Engine().Signs.Count = 0 OrElse Engine().Signs(0).Layers.Count <= FG OrElse CInt(Glob("glob_GetDisplayIndexFromName", "Main")) < 0 Then
            ' Signs is cleared before outputs are set up again, so a stale sign with too few
            ' layers cannot stay at index 0, which FGClip reads.
            Engine().Signs.Clear()
            Glob("glob_OutputSettings").NDI_1_Enabled = True
            Glob("glob_OutputSettings").NDI_1_CurrentFormat = 0
            Run(ui, "SetupOutputForEachLayout")
            Run(ui, "CreateDisplayClasses", Glob("tmpLOCntnr"))
        End If
        ' The "N" format gives 32 hex digits with no hyphens, so each call gets a fresh temp file
        ' and tests never share one. The caller picks the extension, for example ".mp3" for audio
        ' buttons.
        sClip = Path.Combine(Path.GetTempPath(), "ixmevik_" & Guid.NewGuid.ToString("N") & sExt)
        ' New Byte(15) gives 16 bytes because Visual Basic array bounds are inclusive.
        File.WriteAllBytes(sClip, New Byte(15) {})
        Return ui
    End Function

    ''' <summary>
    ''' Replaces whatever sits at index iBtn on the global button page. The returned object is the
    ''' one stored there, so callers can still change LoopMedia, HotKeyChar and similar after the
    ''' call. VideoDestination "Main" matches the only surface, and ShowOnBackgroundLayer False
    ''' keeps the clip on the foreground layer.
    ''' </summary>
    Private Function SetButton(ByVal iBtn As Integer, ByVal sSrc As String, Optional ByVal eType As clsMediaButton.SRCTypes = clsMediaButton.SRCTypes.Video) As clsMediaButton
        Dim btn As New clsMediaButton With {.ButtonItemNumber = iBtn, .SRC_Type = eType, .SRC_Path = sSrc, .ThumbnailPath = "", .VideoDestination = "Main", .ShowOnBackgroundLayer = False, .ButtonGUID = Guid.NewGuid.ToString}
        Glob("glob_ButtonPage").MediaButtons(iBtn) = btn
        Return btn
    End Function

    ' What frmUI's button handlers get as sender: the button's picture box, its Tag the number.
    Private Function Pic(ByVal iBtn As Integer) As PictureBox
        ' The Tag holds the same index that SetButton used, as text.
        Return New PictureBox With {.Tag = iBtn.ToString}
    End Function

    ''' <summary>
    ''' Returns Nothing when the foreground layer has no clip, which the F5 test relies on.
    ''' </summary>
    Private Function FGClip() As mvplay25Engine.Clip
        Return Engine().Signs(0).Layers(FG).Current
    End Function

    <Fact>
    Public Sub Click_PlaysTheClipOnItsSurface_StatusComesBack_F5TakesItOff()
        ' Filled in through the ByRef argument of UpWithClip.
        Dim sClip As String = Nothing
        Dim ui As frmUI = UpWithClip(sClip)
        Dim btn As clsMediaButton = SetButton(0, sClip)
        ' LoopMedia False shows up as Loops = 1 on the engine clip, and the duration of 2 as 2.0.
        btn.LoopMedia = False
        btn.TransitionName = "Cut"
        btn.TransitionDuration = 2

        Run(ui, "myMouseUp", Pic(0), New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0), False)

        ' Only the latest open is checked, so opens left by earlier tests do not matter.
        Dim o As mvplay25Engine.Opening = Engine().Opened.Last
        Assert.Equal(sClip, o.FileName)
        Assert.Equal(0S, o.Sign)
        Assert.Equal(FG, o.Layer)
        Assert.Equal(mvplay25Engine.ClipState.Running, FGClip().State)
        Assert.Equal(1, FGClip().Loops)
        Assert.Equal("Cut", FGClip().Transition)
        Assert.Equal(2.0, FGClip().TransitionDuration)
        ' The status timer's handler is called directly instead of waiting for the timer, so
        ' _ForegroundRunningName is refreshed at a known point.
        Run(ui.ucPlayCntrl(0), "tmr_FG_ClipProperties_Tick", Nothing, EventArgs.Empty)
        Assert.Equal(sClip, Member(ui.ucPlayCntrl(0), "_ForegroundRunningName"))

        ' Set explicitly because the setting is global and shared across tests; a bare F5 acts
        ' only while it is False.
        Glob("glob_ProgramSettings").HotkeysRequireCNTRL = False
        Run(ui, "frmUI_KeyUp", ui, New KeyEventArgs(Keys.F5))

        Assert.Null(FGClip())
        Run(ui.ucPlayCntrl(0), "tmr_FG_ClipProperties_Tick", Nothing, EventArgs.Empty)
        Assert.Equal("", Member(ui.ucPlayCntrl(0), "_ForegroundRunningName"))
    End Sub

    <Fact>
    Public Sub DoubleClick_OnAnEmptyButton_OpensItsMenu_OnAFilledOneOnlySelects()
        Dim sClip As String = Nothing
        Dim ui As frmUI = UpWithClip(sClip)
        ' A button that has only its number and no source counts as empty.
        Glob("glob_ButtonPage").MediaButtons(3) = New clsMediaButton With {.ButtonItemNumber = 3}
        SetButton(4, sClip)
        Dim menu As ContextMenuStrip = CType(Member(ui, "ContextMenuStrip1"), ContextMenuStrip)
        ' The open count is taken now, so the assertion at the end can show that the filled
        ' button's double click opens nothing.
        Dim n As Integer = Engine().Opened.Count

        Run(ui, "myMouseDblClick", Pic(3), New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0))
        Assert.True(menu.Visible)
        Assert.True(CType(Member(ui, "txtImport"), ToolStripItem).Available)
        ' Closed so the menu does not stay up for later tests.
        menu.Close()

        Run(ui, "myMouseDblClick", Pic(4), New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0))
        Assert.Equal(4, Member(ui, "iSelectedButtonTagNumber"))
        Assert.Equal(n, Engine().Opened.Count)
    End Sub

    <Fact>
    Public Sub CtrlHotKey_PlaysEveryButtonWithThatKey()
        Dim sClip As String = Nothing
        Dim ui As frmUI = UpWithClip(sClip)
        ' The hot key is stored as a lowercase character and matched against Keys.K combined with
        ' Control.
        SetButton(5, sClip).HotKeyChar = "k"

        Run(ui, "frmUI_KeyUp", ui, New KeyEventArgs(Keys.K Or Keys.Control))

        Assert.Equal(sClip, Engine().Opened.Last.FileName)
        Assert.Equal(sClip, FGClip().FileName)
    End Sub

    <Fact>
    Public Sub CtrlTopRowDigit_PlaysTheButtonWithThatDigit()
        Dim sClip As String = Nothing
        Dim ui As frmUI = UpWithClip(sClip)
        ' Keys.D7 is the top-row 7, not the keypad key.
        SetButton(1, sClip).HotKeyChar = "7"

        Run(ui, "frmUI_KeyUp", ui, New KeyEventArgs(Keys.D7 Or Keys.Control))

        ' With ?. an empty layer fails the equality check instead of throwing.
        Assert.Equal(sClip, FGClip()?.FileName)
    End Sub

    <Fact>
    Public Sub ScheduledButton_FiresAtItsMinuteOnce_NotAtAnother()
        Dim sClip As String = Nothing, sOther As String = Nothing
        Dim ui As frmUI = UpWithClip(sClip)
        ' The returned window is not kept; the call is made only for a second clip file.
        UpWithClip(sOther)
        ' One captured instant is used both as the due time and for the minute check further down.
        Dim dtNow As DateTime = Now
        Dim due As clsMediaButton = SetButton(6, sClip)
        due.ButtonSchedule = New clsMediaButton.clsSchedule With {.IsScheduled = True, .StartDate = Today, .EndDate = Today.AddDays(1), .ExecueTime = dtNow}
        Dim later As clsMediaButton = SetButton(7, sOther)
        ' Thirty minutes before the captured time, so this button is never due during this test.
        ' It must keep IsScheduled True.
        later.ButtonSchedule = New clsMediaButton.clsSchedule With {.IsScheduled = True, .StartDate = Today, .EndDate = Today.AddDays(1), .ExecueTime = dtNow.AddMinutes(-30)}
        Dim sched As ucButtonScheduler = CType(Member(ui, "UcButtonScheduler1"), ucButtonScheduler)
        CType(Member(sched, "chkEnabled"), CheckBox).Checked = True
        Dim n As Integer = Engine().Opened.Count

        ' Two ticks in the same minute: the due button must open exactly once, so a second fire
        ' would add a second entry to the array compared below.
        Run(sched, "Timer1_Tick", Nothing, EventArgs.Empty)
        Run(sched, "Timer1_Tick", Nothing, EventArgs.Empty)

        ' Guards against a minute rollover. For example, a capture at 10:59:59.9 with ticks at
        ' 11:00:00.1 gives Minute 59 against 0, and the checks are skipped. Only the minute is
        ' compared.
        If Now.Minute = dtNow.Minute Then
            Assert.Equal({sClip}, Engine().Opened.Skip(n).Select(Function(o) o.FileName).ToArray)
            ' DayOfLastExecution holds the day of the month of the last run.
            Assert.Equal(Today.Day, due.ButtonSchedule.DayOfLastExecution)
        End If
        ' The only check made whatever the clock does.
        Assert.True(later.ButtonSchedule.IsScheduled)
    End Sub

    <Fact>
    Public Sub StopAllPanel_AndEscape_TakeTheBackgroundLayerOff()
        Dim sClip As String = Nothing
        Dim ui As frmUI = UpWithClip(sClip)
        SetButton(8, sClip).ShowOnBackgroundLayer = True
        ' A Func is used so that each call reads the layer afresh, since Current changes after
        ' every action below.
        Dim bg As Func(Of mvplay25Engine.Clip) = Function() Engine().Signs(0).Layers(2).Current ' _3DLayers.BG_ClipLayer
        Run(ui, "myMouseUp", Pic(8), New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0), False)
        Assert.Equal(sClip, bg().FileName)

        Run(Member(ui, "UcStopAll1"), "btnHideAll_BG_Clips_Click", Nothing, EventArgs.Empty)
        ' Passes whether the clip is removed from the layer or only no longer running.
        Assert.True(bg() Is Nothing OrElse bg().State <> mvplay25Engine.ClipState.Running)

        ' The clip is started again so Escape is tested on its own.
        Run(ui, "myMouseUp", Pic(8), New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0), False)
        Assert.Equal(mvplay25Engine.ClipState.Running, bg().State)
        Run(ui, "frmUI_KeyUp", ui, New KeyEventArgs(Keys.Escape))
        Assert.True(bg() Is Nothing OrElse bg().State <> mvplay25Engine.ClipState.Running)
    End Sub

    <Fact>
    Public Sub AudioButton_PlaysThroughUcAudio_AtTheSlidersVolume()
        Dim sClip As String = Nothing
        Dim ui As frmUI = UpWithClip(sClip, ".mp3")
        SetButton(9, sClip, clsMediaButton.SRCTypes.Audio)
        ' Typed Object so its private members are reached by name.
        Dim aud As Object = Member(ui, "Uc_Audio1")
        Dim slider As ucVolumeSlider = CType(Member(aud, "UcVolumeSlider"), ucVolumeSlider)

        Run(ui, "myMouseUp", Pic(9), New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0), False)

        Dim player As System.Windows.Media.MediaPlayer = CType(Member(aud, "_mediaPlayer"), System.Windows.Media.MediaPlayer)
        Assert.Equal(sClip, player.Source.LocalPath)
        Assert.Equal(slider.MediaVolumeLevel, player.Volume)

        ' Height \ 2 is integer division, giving the vertical middle. The volume is compared to
        ' 0.5 at one decimal place.
        Run(slider, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 0, slider.Height \ 2, 0))
        Run(slider, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, slider.Height \ 2, 0))
        Assert.Equal(0.5, player.Volume, 1)
        ' After the drag, the player follows the slider's level, as it did at start.
        Assert.Equal(slider.MediaVolumeLevel, player.Volume)
    End Sub

    ' The audio panel's Stop fades the clip out; a clip started from another audio button before
    ' the fade has run out plays on.
    <Fact>
    Public Sub AudioStopped_ThenAnotherAudioButton_PlaysOnWhenTheFadeWouldHaveEnded()
        Dim sA As String = Nothing, sB As String = Nothing
        Dim ui As frmUI = UpWithClip(sA, ".mp3")
        UpWithClip(sB, ".mp3")
        SetButton(14, sA, clsMediaButton.SRCTypes.Audio)
        SetButton(15, sB, clsMediaButton.SRCTypes.Audio)
        Dim aud As Object = Member(ui, "Uc_Audio1")

        ' A starts, then Stop begins its fade, then B starts while that fade is still running.
        Run(ui, "myMouseUp", Pic(14), New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0), False)
        Run(aud, "cLblMBtn_Stop_MouseUp", Nothing, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
        Run(ui, "myMouseUp", Pic(15), New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0), False)
        Dim fade As Object = Member(aud, "_fadeOutTimer")
        ' The fade handler runs only while the timer stays enabled, and the count of 100 ends the
        ' loop even if it never switches off.
        For i As Integer = 1 To 100
            If fade.Enabled Then Run(aud, "_fadeOutTimer_Tick", fade, EventArgs.Empty)
        Next

        Dim player As System.Windows.Media.MediaPlayer = CType(Member(aud, "_mediaPlayer"), System.Windows.Media.MediaPlayer)
        ' The ?. chain makes a missing player or source fail the assertion instead of throwing.
        Assert.Equal(sB, player?.Source?.LocalPath)
    End Sub

    ' A video playlist button over clips A and B, 5 s each; returns the FG playlist countdown.
    Private Function PlayPlaylist(ByVal ui As frmUI, ByVal iBtn As Integer, ByVal bLoop As Boolean, ByRef sA As String, ByRef sB As String) As clsCountdownTimer
        ' The window returned by these calls is not kept; the calls make the two clip files.
        UpWithClip(sA)
        UpWithClip(sB)
        Dim pl As New clsPlayFile2XML
        pl.arPlayListItems = {New clsPlayFile2XML.PlayListItem With {.SrcType = clsPlayFile2XML.PlayListItem.SRCTypes.Video, .SrcPath = sA, .DelayInSeconds = 5},
                              New clsPlayFile2XML.PlayListItem With {.SrcType = clsPlayFile2XML.PlayListItem.SRCTypes.Video, .SrcPath = sB, .DelayInSeconds = 5}}
        ' The playlist is saved next to clip A under the same name.
        Dim sPlv As String = Path.ChangeExtension(sA, ".plv")
        ' SerializeXmlData reports success as its result.
        Assert.True(CBool(Glob("SerializeXmlData", sPlv, pl)))
        SetButton(iBtn, sPlv, clsMediaButton.SRCTypes.VideoPlaylist).LoopMedia = bLoop

        Run(ui, "myMouseUp", Pic(iBtn), New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0), False)

        ' The countdown is read after the click that starts the playlist.
        Dim cd As clsCountdownTimer = CType(Member(ui.ucPlayCntrl(0), "_PlayListCountdown_FGVideo"), clsCountdownTimer)
        Assert.Equal(sA, FGClip().FileName)
        Assert.True(cd.IsRunning)
        ' A DelayInSeconds of 5 for the first item gives 5 × 1000 = 5000 ms.
        Assert.Equal(5000.0, cd.StartTime)
        Return cd
    End Function

    <Fact>
    Public Sub LoopedPlaylist_AdvancesAtEachCountdownAndStartsOver()
        Dim sA As String = Nothing, sB As String = Nothing
        Dim ui As frmUI = MainWindow()
        Dim cd As clsCountdownTimer = PlayPlaylist(ui, 10, True, sA, sB)
        Try
            ' The elapsed handler is called directly instead of waiting 5 s. The first call moves
            ' from A to B, and the second wraps back to A because the button loops.
            Run(ui.ucPlayCntrl(0), "_PlayListCountdown_FGVideo_TimeElapsed", cd, EventArgs.Empty)
            Assert.Equal(sB, Engine().Opened.Last.FileName)
            Assert.Equal(sB, FGClip().FileName)
            Run(ui.ucPlayCntrl(0), "_PlayListCountdown_FGVideo_TimeElapsed", cd, EventArgs.Empty)
            Assert.Equal(sA, Engine().Opened.Last.FileName)
            Assert.Equal(sA, FGClip().FileName)
        Finally
            ' Stopped in Finally so the real countdown cannot fire later, during another test.
            cd.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub UnloopedPlaylist_StopsAfterItsLastItem()
        Dim sA As String = Nothing, sB As String = Nothing
        Dim ui As frmUI = MainWindow()
        Dim cd As clsCountdownTimer = PlayPlaylist(ui, 11, False, sA, sB)
        Try
            Run(ui.ucPlayCntrl(0), "_PlayListCountdown_FGVideo_TimeElapsed", cd, EventArgs.Empty)
            Assert.Equal(sB, FGClip().FileName)
            ' Taken before the last elapse, to show that nothing more is opened once the unlooped
            ' list runs out.
            Dim n As Integer = Engine().Opened.Count
            Run(ui.ucPlayCntrl(0), "_PlayListCountdown_FGVideo_TimeElapsed", cd, EventArgs.Empty)
            Assert.Equal(n, Engine().Opened.Count)
            Assert.False(cd.IsRunning)
        Finally
            cd.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub ProgramPreviewPanel_ShowsThePlayingClipsThumbnail_AndClearsWhenItStops()
        Dim sClip As String = Nothing
        Dim ui As frmUI = UpWithClip(sClip)
        SetButton(12, sClip)
        ' The thumbnail is expected under MediaDir\Thumbs, named after the clip without its
        ' extension, as a .jpg.
        Dim sThumb As String = CStr(Glob("MediaDir")) & "Thumbs\" & Path.GetFileNameWithoutExtension(sClip) & ".jpg"
        ' Backslashes are turned into forward slashes for the disk calls.
        Directory.CreateDirectory(Path.GetDirectoryName(sThumb.Replace("\", "/")))
        Using bmp As New Bitmap(16, 9)
            bmp.Save(sThumb.Replace("\", "/"), Imaging.ImageFormat.Jpeg)
        End Using
        Dim pnl As clsPreviewPNL = CType(Member(ui.ucPlayCntrl(0), "pnl_NBVprogram"), clsPreviewPNL)

        Run(ui, "myMouseUp", Pic(12), New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0), False)
        Run(ui.ucPlayCntrl(0), "tmr_FG_ClipProperties_Tick", Nothing, EventArgs.Empty)
        Assert.Equal(sClip, pnl.BackgroundImageSRC)
        ' The panel's image size of 16 × 9 matches the bitmap saved above, which shows the panel
        ' loaded that thumbnail. BackgroundImageSRC, checked above, holds the clip path.
        Assert.Equal(New Size(16, 9), pnl.BackgroundImage.Size)

        Run(ui, "frmUI_KeyUp", ui, New KeyEventArgs(Keys.Escape))
        Run(ui.ucPlayCntrl(0), "tmr_FG_ClipProperties_Tick", Nothing, EventArgs.Empty)
        Assert.Equal("", pnl.BackgroundImageSRC)
    End Sub

    <Fact>
    Public Sub LiveKeys_WhenSetToNeedCtrl_DoNothingAlone_ActWithCtrl()
        Dim sClip As String = Nothing
        Dim ui As frmUI = UpWithClip(sClip)
        SetButton(13, sClip)
        Run(ui, "myMouseUp", Pic(13), New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0), False)
        ' Switched on only inside this test and set back in Finally, because the setting is
        ' global.
        Glob("glob_ProgramSettings").HotkeysRequireCNTRL = True
        Try
            Run(ui, "frmUI_KeyUp", ui, New KeyEventArgs(Keys.F5))
            ' Without Control, F5 leaves the clip running.
            Assert.Equal(mvplay25Engine.ClipState.Running, FGClip().State)

            Run(ui, "frmUI_KeyUp", ui, New KeyEventArgs(Keys.F5 Or Keys.Control))
            Assert.True(FGClip() Is Nothing OrElse FGClip().State <> mvplay25Engine.ClipState.Running)
        Finally
            Glob("glob_ProgramSettings").HotkeysRequireCNTRL = False
        End Try
    End Sub

    ' The switcher's input panels act on play controls showing live (PGM) with a card in inline
    ' mode: set so here, its live layer on.
    Private Function LiveOn(ByVal ui As frmUI) As uc_PlayCntrl_2
        ' Only the first play control is switched into switcher mode, and its live LED is turned
        ' on directly.
        Dim pc As uc_PlayCntrl_2 = ui.ucPlayCntrl(0)
        pc.SwitcherModeSupported = True
        Member(pc, "LEDLive").On = True
        Return pc
    End Function

    <Fact>
    Public Sub SwitcherInputPanel_Clicked_SwitchesTheLiveLayerToThatInputsDevice()
        Dim sClip As String = Nothing
        Dim ui As frmUI = UpWithClip(sClip)
        ' A single available input name. The assertions show input panel 2 taking this entry.
        Glob("glob_OutputSettings").lstAvailableInputDeviceNames = New List(Of String) From {"DeckLink SDI (2)"}
        Dim pc As uc_PlayCntrl_2 = LiveOn(ui)
        Try
            Run(ui, "pnlInput_Preview_MouseUp", Member(ui, "pnlInput2_Preview"), New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))

            Assert.Equal("DeckLink SDI (2)", Glob("glob_BlackmagicSetings").Switcher_SelectedInput)
            Assert.Equal("DeckLink SDI (2)", CType(Member(pc, "lblLiveSrcDesc"), Label).Text)
            ' The clicked input's group gets the highlight colour, and the other group goes back
            ' to silver.
            Assert.Equal(Color.FromArgb(155, 55, 220, 39), CType(Member(ui, "gbxInput2"), myGroupbox).GroupBorderColor)
            Assert.Equal(Color.Silver, CType(Member(ui, "gbxInput1"), myGroupbox).GroupBorderColor)
        Finally
            ' Restored because the play control is shared by later tests.
            pc.SwitcherModeSupported = False
        End Try
    End Sub

    ' The transition picked in the switcher's transitions panel is the one the live layer is
    ' taken off with (a click on the live LED).
    <Fact>
    Public Sub SwitcherTransition_Picked_IsUsedToTakeTheLiveLayerOff()
        Dim sClip As String = Nothing
        Dim ui As frmUI = UpWithClip(sClip)
        ' Checking the radio button runs its handler, which writes the transition name into the
        ' program settings.
        CType(Member(ui, "rbTrans_Fade"), RadioButton).Checked = True
        Assert.Equal("Crossfade", Glob("glob_ProgramSettings").Switcher_SelectedTransition)
        Dim pc As uc_PlayCntrl_2 = LiveOn(ui)
        Try
            Run(pc, "LEDLive_Click", Nothing, EventArgs.Empty)

            Assert.Equal("Crossfade", Engine().Signs(0).Layers(1).NextOptions.Transition)
            Assert.False(CBool(Member(pc, "LEDLive").On))
        Finally
            pc.SwitcherModeSupported = False
            ' The Cut radio is set back so later tests do not inherit a crossfade.
            CType(Member(ui, "rbTrans_Cut"), RadioButton).Checked = True
        End Try
    End Sub

    ' A template button played on the foreground while a background bug playlist runs leaves
    ' that playlist running: at its countdown it goes on to its next template.
    <Fact>
    Public Sub ForegroundTemplate_LeavesTheBackgroundBugPlaylistRunning()
        Dim sClip As String = Nothing
        Dim ui As frmUI = UpWithClip(sClip)
        Dim pc As uc_PlayCntrl_2 = ui.ucPlayCntrl(0)
        ' A six-character GUID suffix keeps the template names unique per run. TemplateName is
        ' later compared against these bare names.
        Dim sNames() As String = {"bgA", "bgB", "fg"}.Select(Function(s) s & Guid.NewGuid.ToString("N").Substring(0, 6)).ToArray
        ' Each template path is MediaDir (with forward slashes) followed by the name and ".tmp".
        Dim sTpls() As String = sNames.Select(Function(s) Glob("MediaDir").ToString.Replace("\", "/") & s & ".tmp").ToArray
        For Each sTpl As String In sTpls
            Dim tpl As New clsGFXTemplate
            tpl.GfxElements = {New clsGFXElement With {.GraphicObjName = "t", .GraphicObjText = "T", .GraphicObjType = clsGFXElement.ObjTypes.TextObj,
                                                       .GraphicObjFont = New clsGFXElement.clsFont With {.FontFamilyName = "Times New Roman", .FontSize = 14},
                                                       .GraphicObjRectangle = New Rectangle(10, 10, 200, 50), .GraphicObjLocation = New Point(10, 10)}}
            Assert.True(CBool(Glob("SerializeXmlData", sTpl, tpl)))
        Next
        Dim pl As New clsPlayFile2XML
        pl.arPlayListItems = {New clsPlayFile2XML.PlayListItem With {.SrcType = clsPlayFile2XML.PlayListItem.SRCTypes.Template, .SrcPath = sTpls(0), .DelayInSeconds = 5},
                              New clsPlayFile2XML.PlayListItem With {.SrcType = clsPlayFile2XML.PlayListItem.SRCTypes.Template, .SrcPath = sTpls(1), .DelayInSeconds = 5}}
        ' The bug playlist is saved next to the first template.
        Dim sPlb As String = Path.ChangeExtension(sTpls(0), ".plb")
        Assert.True(CBool(Glob("SerializeXmlData", sPlb, pl)))
        ' Fetched before the button is played; the test elapses and stops this same object.
        Dim cd As clsCountdownTimer = CType(Member(pc, "_PlayListCountdown_BGBug"), clsCountdownTimer)
        Try
            With SetButton(14, sPlb, clsMediaButton.SRCTypes.BugPlaylist)
                .ShowOnBackgroundLayer = True
                .LoopMedia = True
            End With
            Run(ui, "myMouseUp", Pic(14), New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0), False)
            Assert.True(CBool(Member(Member(pc, "BG_BugPlaylist"), "RunningPlaylistMode")))

            SetButton(15, sTpls(2), clsMediaButton.SRCTypes.Template)
            Run(ui, "myMouseUp", Pic(15), New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0), False)
            ' The countdown is elapsed only after the foreground template is up, which shows the
            ' background playlist survived it.
            Run(pc, "_PlayListCountdown_BGBug_TimeElapsed", cd, EventArgs.Empty)

            Dim t0 As Date = Now
            ' Waits up to 5 s, pumping the message loop, for the background template to become the
            ' playlist's second item. ?. covers a template that is not set yet.
            While Member(pc, "_BackgroundGfxTemplate")?.TemplateName <> sNames(1) AndAlso Now < t0.AddSeconds(5)
                Application.DoEvents()
            End While
            Assert.Equal(sNames(1), Member(pc, "_BackgroundGfxTemplate")?.TemplateName)
        Finally
            ' Cleanup stops the countdown and takes both bug layers down so later tests start
            ' clear.
            cd.Stop()
            pc.Hide_BGBug(True)
            pc.Hide_FGBug(True)
        End Try
    End Sub

    <Fact>
    Public Sub AudioClip_FirstVolumeDragIntoTheMuteZone_MutesTheClip()
        Dim sClip As String = Nothing
        UpWithClip(sClip, ".mp3")
        ' Set to full before the control is made, so the machine's own level does not affect the
        ' starting volume checked below.
        PC_VolumeControl.CoreAudioVolumeControl.SetMasterVolume(1.0F)
        ' The control is made directly, outside the main window, and disposed at the end.
        Using aud As New uc_Audio
            aud.PassMedia(sClip, False, True)
            Dim player As System.Windows.Media.MediaPlayer = CType(Member(aud, "_mediaPlayer"), System.Windows.Media.MediaPlayer)
            Dim slider As ucVolumeSlider = CType(Member(aud, "UcVolumeSlider"), ucVolumeSlider)
            Assert.True(player.Volume > 0.5)

            ' A y of Height is the slider's bottom edge, which must give exactly 0.0 on the first
            ' drag.
            Run(slider, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 0, slider.Height, 0))
            Run(slider, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, slider.Height, 0))
            Assert.Equal(0.0, slider.MediaVolumeLevel)
            Assert.Equal(0.0, player.Volume)
        End Using
    End Sub

    ' A looped playlist whose next clip has gone missing since it was loaded goes on to the clip
    ' after it.
    <Fact>
    Public Sub LoopedPlaylist_GoesPastAClipThatHasGoneMissing()
        Dim sA As String = Nothing, sB As String = Nothing
        Dim ui As frmUI = MainWindow()
        Dim cd As clsCountdownTimer = PlayPlaylist(ui, 10, True, sA, sB)
        Try
            ' B is deleted after the playlist has loaded and while A plays.
            File.Delete(sB)
            Dim n As Integer = Engine().Opened.Count
            Run(ui.ucPlayCntrl(0), "_PlayListCountdown_FGVideo_TimeElapsed", cd, EventArgs.Empty)
            ' Exactly one new open, of A, so no open of B is recorded and the countdown keeps
            ' running.
            Assert.Equal({sA}, Engine().Opened.Skip(n).Select(Function(o) o.FileName).ToArray)
            Assert.True(cd.IsRunning)
        Finally
            cd.Stop()
        End Try
    End Sub

    ' A live-window template with a wallpaper clip, taken off with its stop button while the live
    ' layer has no sections: the wallpaper goes off and the button is cleared.
    <Fact>
    Public Sub LiveWindowTemplate_StoppedWithNoLiveSections_TakesItsWallpaperOff()
        Dim sClip As String = Nothing
        Dim ui As frmUI = UpWithClip(sClip)
        Dim pc As uc_PlayCntrl_2 = ui.ucPlayCntrl(0)
        Dim sTpl As String = Glob("MediaDir").ToString.Replace("\", "/") & "live" & Guid.NewGuid.ToString("N").Substring(0, 6) & ".tmp"
        Dim tpl As New clsGFXTemplate With {.ParentCanvasWallPaper = sClip}
        tpl.GfxElements = {New clsGFXElement With {.GraphicObjName = "w", .GraphicObjType = clsGFXElement.ObjTypes.LiveWindow,
                                                   .GraphicObjRectangle = New Rectangle(0, 0, 960, 540), .GraphicObjLocation = New Point(0, 0)}}
        Assert.True(CBool(Glob("SerializeXmlData", sTpl, tpl)))
        ' A live reference to the layers, so later reads see the engine's current state.
        Dim lay As List(Of mvplay25Engine.Layer) = Engine().Signs(0).Layers
        ' ToList takes a copy of the sections, so they can be put back in Finally after being
        ' cleared.
        Dim secs As List(Of mvplay25Engine.Section) = lay(FG).Sections.ToList
        Try
            SetButton(16, sTpl, clsMediaButton.SRCTypes.Template)
            Run(ui, "myMouseUp", Pic(16), New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0), False)
            Dim t0 As Date = Now
            ' Waits up to 5 s, pumping the message loop, for the template to reach layer 6.
            While lay(6).Current Is Nothing AndAlso Now < t0.AddSeconds(5)
                Application.DoEvents()
            End While
            ' The wallpaper clip sits on layer 0.
            Assert.Equal(sClip, lay(0).Current?.FileName)

            ' Emptied to give the live layer no sections before stop is pressed.
            lay(FG).Sections.Clear()
            Run(pc, "cLblMBtn_Stop_FGBug_MouseUp", Nothing, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))

            Assert.Null(lay(6).Current)
            Assert.Null(lay(0).Current)
            ' The stop button is left with no type once its template is gone.
            Assert.Equal(cLblMediaButton.MediaButtonType.None, CType(Member(pc, "cLblMBtn_Stop_FGBug"), cLblMediaButton).ButtonType)
        Finally
            lay(FG).Sections.Clear()
            lay(FG).Sections.AddRange(secs)
            pc.Hide_FGBug(True)
        End Try
    End Sub

    ' A one-shot countdown, set up as the playlist countdowns are, paused and resumed part way,
    ' fires once for its start.
    <Fact>
    Public Sub OneShotCountdown_PausedAndResumed_FiresOnce()
        Dim n As Integer = 0
        ' AutoReset False makes it one-shot, with 300 ms to run.
        Using cd As New clsCountdownTimer With {.AutoReset = False, .StartTime = 300}
            ' Interlocked is used because the event may be raised on another thread.
            AddHandler cd.TimeElapsed, Sub(s, e) System.Threading.Interlocked.Increment(n)
            cd.Start()
            ' About 100 ms pass before the pause. The 1500 ms wait covers the remaining 200 ms or
            ' so with margin, so a second firing after the resume would show as n = 2.
            System.Threading.Thread.Sleep(100)
            cd.Pause()
            cd.Resume()
            System.Threading.Thread.Sleep(1500)
            Assert.Equal(1, n)
        End Using
    End Sub

End Class
