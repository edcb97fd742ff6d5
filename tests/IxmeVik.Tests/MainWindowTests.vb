Imports IxmeVik

' The main window is frmUI's default instance, as the program runs it. Its Load (splash, settings,
' admin and licence checks) is not run here: the tests begin behind the licence check and call the
' steps Load runs after it.
Public Class MainWindowTests

    <Fact>
    Public Sub BehindLicenceCheck_MainWindowComesUpWithPlayControlsAndMediaButtons()
        Dim sDir As String = NewContentDir()
        Dim lay As New cls3DDisplayLayout With {.SurfaceName = "Main", .SurfaceSize = New Size(1920, 1080), .RenderToOutput = "GFX"}
        lay.arSections = {New cls3DDisplayLayout.clsSection With {.SectionName = "Section 1", .rSRC = New Rectangle(0, 0, 1920, 1080), .rDST = New Rectangle(0, 0, 1920, 1080)}}
        Dim con As New cls3DLayoutContainer
        con.Layouts = {lay}
        Assert.True(CBool(Glob("SerializeXmlData", Path.Combine(sDir, "DisplayLayouts", "3DLayout.dlt"), con)))
        ' A new user: no transition or curve list yet, so the start asks the engine for them.
        Dim sLists As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "ObraVia", "Launchpad")
        File.Delete(Path.Combine(sLists, "Transitions01052016.lst"))
        File.Delete(Path.Combine(sLists, "Curves.lst"))
        ' The engine's shader file that ships beside IxmeVik.exe, put beside the running program (here the test host).
        File.Copy(Path.Combine(Path.GetDirectoryName(GetType(frmUI).Assembly.Location), "TxEffect.cso"), Path.Combine(Application.StartupPath, "TxEffect.cso"), True)

        Dim ui As frmUI = MainWindow()
        Dim seen As New List(Of String)
        Dim tmr As Timer = AnswerDialogs(Nothing, seen)
        Try
            Run(ui, "setMediaDir")
            Run(ui, "BuildSubFolders", Glob("MediaDir"))
            Glob("Read_OutputSettings")
            Assert.True(CBool(Run(ui, "ReadLayoutToLayoutContainer", "")))
            Run(ui, "SetupOutputForEachLayout")
            Run(ui, "CreateDisplayClasses", Glob("tmpLOCntnr"))
            Run(ui, "RequestTransitions_Curves")
            Glob("glob_ReadBrightnessColorSettings")
            Run(ui, "setup_UI")
            Run(ui, "Create_ucPlayCtrl_UI", Glob("tmpLOCntnr"))
            Run(ui, "Setup_4_AddUCMediaBtns_NEW")
            Run(ui, "InstanceCLSButtons")
            ' The heartbeat that Load's timer runs each second.
            Run(ui, "tmr1Second_Tick", Nothing, EventArgs.Empty)
        Finally
            tmr.Stop()
        End Try

        Assert.Empty(seen)
        Assert.Equal(Engine().getAvailableTransitions.Split(","c), File.ReadAllLines(Path.Combine(sLists, "Transitions01052016.lst")))
        Assert.Equal(Engine().getAvailableEasingCurves.Split(","c), File.ReadAllLines(Path.Combine(sLists, "Curves.lst")))
        ' The GFX program window, on the second display, stays shown after the heartbeat.
        Assert.True(CType(Member(ui, "_DVI_Form"), Form).Visible)
        Assert.Single(ui.ucPlayCntrl)
        Assert.Equal("Main", ui.ucPlayCntrl(0).DisplayName)
        Assert.Contains(ui.ucPlayCntrl(0), ui.Controls.Find("flpUcPlayControls", True)(0).Controls.Cast(Of Control))
        Assert.NotEmpty(ui.Controls.Find("Panel1", True)(0).Controls.OfType(Of ucMediaBtn))
        Assert.NotEmpty(Glob("glob_ButtonPage").MediaButtons)
    End Sub

    <Fact>
    Public Sub LicenceCheck_WithRefusingServer_IsNotPassed()
        Dim srv As New LicenseServer.LicenseServer("http://127.0.0.1:18531/")
        srv.Start()
        Glob("glob_ProgramSettings").URL_License = "http://127.0.0.1:18531/lic"
        Dim seen As New List(Of String)
        Dim tmr As Timer = AnswerDialogs(Nothing, seen)
        Try
            Assert.False(CBool(Run(MainWindow(), "LicenseEULACheck")))
        Finally
            tmr.Stop()
            srv.Stop()
        End Try
        ' The program asked for a key (nothing typed) and then told of the invalid licence.
        Assert.True(seen.Count >= 2)
        Assert.False(File.Exists(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "ObraVia", "Launchpad", "lpcfg32.dll")))
    End Sub

    <Fact>
    Public Sub ApplyDaytimeProfile_SetsEachSignsBrightnessAndMaskFromTheDayProfile()
        NewContentDir()
        Dim ui As frmUI = MainWindow()
        Dim mvp As Axmvplay25Lib.Axmvplay25 = CType(ui.Controls.Find("mvp", True)(0), Axmvplay25Lib.Axmvplay25)
        Dim engine As mvplay25Engine.Mvplay25Engine = CType(mvp.GetOcx(), mvplay25Engine.Mvplay25Engine)
        While engine.Signs.Count < 2
            mvp.AddSign(1920, 1080)
        End While
        Glob("glob_BrightnessColorsettings").clsBC = {
            New clsBrightessColor With {.sDayBrightnessPercentage = 75, .clrDayColorCorrection_ARGB = Color.Orange.ToArgb, .sNightBrightnessPercentage = 10},
            New clsBrightessColor With {.sDayBrightnessPercentage = 30, .clrDayColorCorrection_ARGB = Color.White.ToArgb, .sNightBrightnessPercentage = 10}}
        Glob("glob_BrightnessColorsettings").DaytimeModeLastUsed = False

        Run(ui, "tsApplyDaytimeProfile_Click", Nothing, EventArgs.Empty)

        Assert.Equal(0.75F, engine.Signs(0).Brightness, 3)
        Assert.Equal(0.3F, engine.Signs(1).Brightness, 3)
        Assert.Equal(New Byte() {255, 165, 0, 255}, engine.Signs(0).ColorMask)
        Assert.True(Glob("glob_BrightnessColorsettings").DaytimeModeLastUsed)
    End Sub

    <Fact>
    Public Sub HotKeysViewer_OpensFrmHotKeys()
        Dim seen As New List(Of String)
        Dim tmr As Timer = AnswerDialogs(Nothing, seen)
        Try
            Run(MainWindow(), "tsHotKeysViewer_Click", Nothing, EventArgs.Empty)
        Finally
            tmr.Stop()
        End Try
        Assert.Contains("frmHotKeys", seen)
    End Sub

    <Fact>
    Public Sub ShowHideClipPropertyIcons_FlipsTheSettingOnEveryMediaButton()
        Dim ui As frmUI = MainWindow()
        Dim pnl As Control = ui.Controls.Find("Panel1", True)(0)
        If Not pnl.Controls.OfType(Of ucMediaBtn).Any Then Run(ui, "Setup_4_AddUCMediaBtns_NEW")
        Dim bBefore As Boolean = Glob("glob_ProgramSettings").ShowClipPropertyIcons

        Run(ui, "ShowHideClipPropertyIconsToolStripMenuItem_Click", Nothing, EventArgs.Empty)

        Assert.Equal(Not bBefore, Glob("glob_ProgramSettings").ShowClipPropertyIcons)
        Assert.All(pnl.Controls.OfType(Of ucMediaBtn), Sub(b) Assert.Equal(Not bBefore, b.ShowPropertyIcons))
    End Sub

    ' Mono's X11 driver shows the cursor whatever Cursor.Hide/Show say: what a test sees is the
    ' timer that the mouse starts and the window's record of the cursor that its tick hid.
    <Fact>
    Public Sub MouseResting_HidesTheCursorAfterTheInterval_MovingAgainShowsIt()
        Dim ui As frmUI = MainWindow()
        Dim tmr As Timer = CType(Member(ui, "tmrMouseHide"), Timer)
        Assert.Equal(5000, tmr.Interval)
        Run(ui, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 5, 5, 0))
        Assert.True(tmr.Enabled)
        tmr.Interval = 50
        Dim t As Date = Now.AddSeconds(5)
        While tmr.Enabled AndAlso Now < t
            Application.DoEvents()
        End While
        Assert.True(CBool(Member(ui, "bMouseHidden")))
        Assert.False(tmr.Enabled)

        Run(ui, "OnMouseEnter", EventArgs.Empty)
        Assert.False(CBool(Member(ui, "bMouseHidden")))
        Assert.True(tmr.Enabled)
        tmr.Stop()
        tmr.Interval = 5000
    End Sub

End Class
