Imports IxmeVik

' The remaining dialogs and panels of the main window (content folder, hot keys, work splash,
' performance and side panels, display choice, upgrade reminder), each from the place the program
' opens it, behind the licence check.
Public Class SettingsDialogsTests

    ' What an answer threw (an exception on the dialog's loop would end the test process).
    Private ReadOnly errors As New List(Of String)

    ' Runs the action while each new dialog gets its answer once, from the map by type name; the
    ' answer runs after the timer's tick, so that a dialog it opens is answered too.
    Private Function Answered(ByVal act As Action, ByVal map As Dictionary(Of String, Action(Of Form)), Optional ByVal other As Action(Of Form) = Nothing) As List(Of String)
        Dim seen As New List(Of String)
        Dim done As New HashSet(Of Form)
        Dim tmr As Timer = AnswerDialogs(Sub(f)
                                             If Not done.Add(f) Then Return
                                             seen.Add(f.GetType.Name)
                                             Dim a As Action(Of Form) = Nothing
                                             If Not map.TryGetValue(f.GetType.Name, a) Then a = If(other, New Action(Of Form)(Sub(x) x.Close()))
                                             f.BeginInvoke(Sub()
                                                               Try
                                                                   a(f)
                                                               Catch ex As Exception
                                                                   errors.Add(ex.ToString)
                                                                   f.Close()
                                                               End Try
                                                           End Sub)
                                         End Sub)
        Try
            act()
        Finally
            tmr.Stop()
        End Try
        Assert.True(errors.Count = 0, String.Join(vbLf, errors))
        Return seen
    End Function

    Private Function Ctl(Of T As Control)(ByVal f As Control, ByVal sName As String) As T
        Return CType(f.Controls.Find(sName, True)(0), T)
    End Function

    ' An image button on the main surface, put on the page as the program does.
    Private Function ImageButton(ByVal i As Integer, ByVal sHotKey As String) As clsMediaButton
        Dim sPic As String = ButtonPageTests.BlankImage("dlg" & i & "_" & Guid.NewGuid.ToString("N").Substring(0, 4) & ".png")
        Dim b As New clsMediaButton With {.ButtonItemNumber = i, .SRC_Type = clsMediaButton.SRCTypes.Image, .SRC_Path = sPic, .ThumbnailPath = sPic, .VideoDestination = "MAIN", .HotKeyChar = sHotKey}
        glob_ButtonAvailable(b, False)
        Return b
    End Function

    Private Function ReadPage(ByVal sFile As String) As clsButtonPage
        Dim pg As New clsButtonPage
        Assert.True(DeSerializeXmlData(sFile, pg))
        Return pg
    End Function

    ' The start-up search looks for content folders under C:\ or D:\, which Mono does not have;
    ' the test gives the main window the two folders that search would have found, A in use, and
    ' picks B in the dialog. Returns the row marked when the dialog came up.
    Private Function PickSecondContentFolder(ByVal sButton As String, ByRef sA As String, ByRef sB As String) As Integer
        Dim ui As frmUI = MainWindow()
        sA = NewContentDir().TrimEnd("/"c)
        sB = NewContentDir().TrimEnd("/"c)
        glob_ProgramSettings.ClipDirectory = sA & "\"
        glob_ProgramSettings.LastUsedBtnPage = "Main.btn"
        Dim fi As FieldInfo = GetType(frmUI).GetField("myContentFolders", BindingFlags.Instance Or BindingFlags.NonPublic)
        fi.SetValue(ui, New List(Of String) From {sA, sB})
        Dim iRowSelected As Integer = -1
        Try
            Dim seen As List(Of String) = Answered(Sub() Run(ui, "setMediaDir"), New Dictionary(Of String, Action(Of Form)) From {
                {"diaSelectContentDirectory", Sub(f)
                                                  Dim dgv As DataGridView = Ctl(Of DataGridView)(f, "dgvFileList")
                                                  iRowSelected = dgv.CurrentCell.RowIndex
                                                  dgv.CurrentCell = dgv.Rows(1).Cells(0)
                                                  Ctl(Of Button)(f, sButton).PerformClick()
                                              End Sub}})
            Assert.Equal({"diaSelectContentDirectory"}, seen.ToArray)
        Finally
            fi.SetValue(ui, Nothing)
        End Try
        Return iRowSelected
    End Function

    <Fact>
    Public Sub ContentFolder_ChosenInTheDialog_BecomesTheClipDirectory()
        Dim sA As String = "", sB As String = ""
        Assert.Equal(0, PickSecondContentFolder("OK_Button", sA, sB))
        Assert.Equal(sB & "\", glob_ProgramSettings.ClipDirectory)
        Assert.Equal(sB & "\", MediaDir)
        Assert.Equal("", glob_ProgramSettings.LastUsedBtnPage)
    End Sub

    ' Only OK (or the auto-close) takes the marked row: Cancel keeps the folder in use and the page.
    <Fact>
    Public Sub ContentFolder_Cancel_KeepsTheFolderInUseAndTheLastPage()
        Dim sA As String = "", sB As String = ""
        PickSecondContentFolder("Cancel_Button", sA, sB)
        Assert.Equal(sA & "\", glob_ProgramSettings.ClipDirectory)
        Assert.Equal("Main.btn", glob_ProgramSettings.LastUsedBtnPage)
    End Sub

    ' The key is taken from another button on the same surface and layer, which keeps none.
    <Fact>
    Public Sub HotKeys_ChangedFromTheHotKeyViewer_IsSavedWithThePage()
        Dim ui As frmUI = ButtonPageTests.UpWindow()
        Dim sFile As String = ButtonPageTests.SavedAs(ui)
        ImageButton(20, "J")
        ImageButton(22, "M")
        Dim sListed As String = ""
        Dim seen As List(Of String) = Answered(Sub() Run(ui, "tsHotKeysViewer_Click", Nothing, EventArgs.Empty), New Dictionary(Of String, Action(Of Form)) From {
            {"frmHotKeys", Sub(f)
                               Dim lstKeys As ListBox = Ctl(Of ListBox)(f, "lstAvailableHotKeys")
                               lstKeys.SelectedIndex = lstKeys.FindStringExact("J")
                               Dim lstButtons As ListBox = Ctl(Of ListBox)(f, "lstCurrentButtons")
                               sListed = CStr(lstButtons.Items(0))
                               lstButtons.SelectedIndex = 0
                               Ctl(Of Button)(f, "btnEditSelected").PerformClick()
                               Ctl(Of Button)(f, "OK_Button").PerformClick()
                           End Sub},
            {"diaMediaBtnOptions", Sub(f)
                                       Dim cbx As ComboBox = Ctl(Of ComboBox)(f, "cbox_HotKeyValue")
                                       cbx.SelectedIndex = cbx.FindStringExact("M")
                                       Ctl(Of Button)(f, "OK_Button").PerformClick()
                                   End Sub}})

        Assert.Equal({"frmHotKeys", "diaMediaBtnOptions"}, seen.ToArray)
        Assert.StartsWith("Item[20] SourceFile: dlg20_", sListed)
        Assert.Equal("M", glob_ButtonPage.MediaButtons(20).HotKeyChar)
        Assert.Equal("M", ReadPage(sFile).MediaButtons(20).HotKeyChar)
        Assert.Equal("NONE", ReadPage(sFile).MediaButtons(22).HotKeyChar)
    End Sub

    ' Every mode's button switches the lists: from the third data source's events to the
    ' scheduled buttons, the scheduled button is listed.
    <Fact>
    Public Sub HotKeys_FromDataSource3ToScheduled_ListsTheScheduledButton()
        Dim ui As frmUI = ButtonPageTests.UpWindow()
        ImageButton(23, "NONE")
        glob_ButtonPage.MediaButtons(23).ButtonSchedule.IsScheduled = True
        Dim listed As New List(Of String)
        Answered(Sub() Run(ui, "tsHotKeysViewer_Click", Nothing, EventArgs.Empty), New Dictionary(Of String, Action(Of Form)) From {
            {"frmHotKeys", Sub(f)
                               Ctl(Of RadioButton)(f, "rbRTD3_Events").Checked = True
                               Ctl(Of RadioButton)(f, "rbScheduled").Checked = True
                               listed.AddRange(Ctl(Of ListBox)(f, "lstCurrentButtons").Items.Cast(Of String))
                               Ctl(Of Button)(f, "OK_Button").PerformClick()
                           End Sub}})
        Assert.Contains(listed, Function(s) s.StartsWith("Item[23] SourceFile: dlg23_"))
    End Sub

    ' An event of the third data source lists the buttons subscribed to it; the edit button
    ' clears a listed button's subscription.
    <Fact>
    Public Sub HotKeys_DataSource3Event_ListsTheSubscribedButtonAndClearsIt()
        Dim ui As frmUI = ButtonPageTests.UpWindow()
        Run(Member(ui, "UcExternalData3"), "InitializeTranslator", "", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ScoreboardConsole.dll"), False, False)
        ImageButton(24, "NONE").RTD3_Subscription = "Home Score Change"
        Dim listed As New List(Of String)
        Answered(Sub() Run(ui, "tsHotKeysViewer_Click", Nothing, EventArgs.Empty), New Dictionary(Of String, Action(Of Form)) From {
            {"frmHotKeys", Sub(f)
                               Ctl(Of RadioButton)(f, "rbRTD3_Events").Checked = True
                               Dim lstKeys As ListBox = Ctl(Of ListBox)(f, "lstAvailableHotKeys")
                               lstKeys.SelectedIndex = lstKeys.FindStringExact("Home Score Change")
                               listed.AddRange(Ctl(Of ListBox)(f, "lstCurrentButtons").Items.Cast(Of String))
                               Ctl(Of ListBox)(f, "lstCurrentButtons").SelectedIndex = 0
                               Ctl(Of Button)(f, "btnEditSelected").PerformClick()
                               Ctl(Of Button)(f, "OK_Button").PerformClick()
                           End Sub},
            {"diaMsgBox", Sub(f)
                              f.DialogResult = DialogResult.OK
                              f.Close()
                          End Sub}})
        Assert.Contains(listed, Function(s) s.StartsWith("Item[24] SourceFile: dlg24_"))
        Assert.Equal("", glob_ButtonPage.MediaButtons(24).RTD3_Subscription)
    End Sub

    ' The work splash covers the clearing of every button of a new page (and the start of a
    ' linked button's group); it is hidden again when the work is done.
    <Fact>
    Public Sub WorkSplash_IsShownWhileANewPageIsMadeAndHiddenAfter()
        Dim ui As frmUI = ButtonPageTests.UpWindow()
        Dim spl As SplashWorking = CType(Member(ui, "splWorking"), SplashWorking)
        Dim shown As New List(Of String)
        Dim h As EventHandler = Sub() shown.Add(spl.Visible & ":" & Member(spl, "lblWorking").Text)
        AddHandler spl.VisibleChanged, h
        Try
            Answered(Sub() Run(ui, "NewButtonPageToolStripMenuItem_Click", Nothing, EventArgs.Empty), New Dictionary(Of String, Action(Of Form)) From {
                {"diaMsgBox", Sub(f)
                                  f.DialogResult = DialogResult.OK
                                  f.Close()
                              End Sub}}, Sub(f) ButtonPageTests.TypeAndOK(f, "new" & Guid.NewGuid.ToString("N").Substring(0, 6)))
        Finally
            RemoveHandler spl.VisibleChanged, h
        End Try
        Assert.Equal({"True:WORKING...", "False:WORKING..."}, shown.ToArray)
        Assert.False(CBool(Member(ui, "_splashIsShowing")))
    End Sub

    ' Load starts the performance panel's timer; each tick reads one counter, CPU and memory in
    ' turn. (Mono's "Memory" counters read 0, so the memory turn shows 0 MB and the red light.)
    <Fact>
    Public Sub PerformancePanel_StartedAsLoadDoes_ShowsCpuThenMemory()
        Dim perf As ucPerformance = CType(Member(MainWindow(), "UcPerformance1"), ucPerformance)
        perf.Running = True
        Try
            Run(perf, "tmrPollCPU_Tick", Nothing, EventArgs.Empty)
            Dim sCpu As String = Ctl(Of Control)(perf, "lblUI_Desc").Text
            Run(perf, "tmrPollCPU_Tick", Nothing, EventArgs.Empty)
            Dim sRam As String = Ctl(Of Control)(perf, "lblUI_Desc").Text
            Assert.Matches("^CPU Usage: \d+%$", sCpu)
            Assert.Matches("^RAM Avail: [\d,]+ MB$", sRam)
            Assert.True(perf.Running)
            Assert.Equal(3000, CType(Member(perf, "tmrPollCPU"), Timer).Interval)
        Finally
            perf.Running = False
        End Try
    End Sub

    <Fact>
    Public Sub SetupUI_PutsThePerformancePanelAboveTheDataColumnAndTheSidePanelAtTheRightEdge()
        Dim ui As frmUI = MainWindow()
        Run(ui, "setup_UI")
        Dim iWidth As Integer = Math.Min(1920, Screen.PrimaryScreen.WorkingArea.Width)
        Dim flp As Control = Ctl(Of Control)(ui, "flpDataAndAudio")
        Dim side As clsMySidePanel = CType(Member(ui, "pnlSwitcher_Container"), clsMySidePanel)
        Assert.Equal(New Point(flp.Left, 0), CType(Member(ui, "UcPerformance1"), Control).Location)
        Assert.Equal(140, side.Width)
        Assert.Equal(iWidth - (140 + 15), side.Left)
        Assert.Equal(flp.Top + flp.Height, side.Top)
    End Sub

    ' With more than one output the dialog lists the display surfaces made from the layout file and
    ' the user's choice is taken.
    <Fact>
    Public Sub SelectDisplay_SecondOfTwoSurfaces_MovesTheButtonThere()
        Dim ui As frmUI = ButtonPageTests.UpWindow()
        Dim sFile As String = ButtonPageTests.SavedAs(ui)
        ImageButton(21, "NONE")
        GetType(frmUI).GetField("iSelectedButtonTagNumber", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(ui, 21)
        Dim con As New cls3DLayoutContainer With {.Layouts = {New cls3DDisplayLayout With {.SurfaceName = "Main", .SurfaceSize = New Size(1920, 1080)},
                                                              New cls3DDisplayLayout With {.SurfaceName = "Ribbon", .SurfaceSize = New Size(1280, 96)}}}
        Run(ui, "CreateDisplayClasses", con)
        Dim listed As New List(Of String)
        Try
            Dim seen As List(Of String) = Answered(Sub() Run(ui, "tsAssignToAnotherSurface_Click", Nothing, EventArgs.Empty), New Dictionary(Of String, Action(Of Form)) From {
                {"diaSelectDisplay", Sub(f)
                                         Dim lst As ListBox = Ctl(Of ListBox)(f, "lstbx_Displays")
                                         listed.AddRange(lst.Items.Cast(Of String))
                                         lst.SelectedIndex = 1
                                         Ctl(Of Button)(f, "OK_Button").PerformClick()
                                     End Sub}})
            Assert.Equal({"diaSelectDisplay"}, seen.ToArray)
        Finally
            Run(ui, "CreateDisplayClasses", tmpLOCntnr)
        End Try
        Assert.Equal({"Main", "Ribbon"}, listed.ToArray)
        Assert.Equal("RIBBON", glob_ButtonPage.MediaButtons(21).VideoDestination)
        Assert.Equal("RIBBON", ReadPage(sFile).MediaButtons(21).VideoDestination)
    End Sub

    ' Load's upgrade reminder (run after the licence check) shows diaUpdate once the support
    ' date has passed; "remind me later" with Cancel puts the reminder off for 30 days.
    <Fact>
    Public Sub UpgradeReminder_AfterTheSupportDate_ShowsTheUpdateDialog_SnoozeHoldsItOff()
        Dim ui As frmUI = MainWindow()
        glob_ProgramSettings.SoftwareWarrantyDate = Now.AddDays(-3).ToString("yyyy-MM-dd")
        glob_ProgramSettings.SnoozeRemindersUntil = Nothing
        Dim map As New Dictionary(Of String, Action(Of Form)) From {
            {"diaUpdate", Sub(f)
                              Ctl(Of CheckBox)(f, "chkSnooze").Checked = True
                              Ctl(Of Button)(f, "Cancel_Button").PerformClick()
                          End Sub}}
        Assert.Equal({"diaUpdate"}, Answered(Sub() Run(ui, "UpgradeReminder"), map).ToArray)
        Assert.InRange(glob_ProgramSettings.SnoozeRemindersUntil, Now.AddDays(29.9), Now.AddDays(30))

        Assert.Empty(Answered(Sub() Run(ui, "UpgradeReminder"), map))
    End Sub

End Class
