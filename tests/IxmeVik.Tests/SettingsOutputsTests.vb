Imports IxmeVik

' Settings, outputs, displays and the remaining dialogs, each opened from the main window's
' handler behind the licence check, as a user would.
Public Class SettingsOutputsTests

    ' Answers each dialog once: by its type name from the map, else with OK. The answer runs after
    ' the timer's tick (a tick does not fire again while one runs), so that a dialog the answer
    ' opens is answered too.
    Private Function Answer(ByVal map As Dictionary(Of String, Action(Of Form)), Optional ByVal seen As List(Of String) = Nothing) As Timer
        ' Holds form references, so each dialog instance is answered on the first tick that sees
        ' it.
        Dim done As New HashSet(Of Form)
        Return AnswerDialogs(Sub(f)
                                 ' A dialog that stays open across later ticks returns here, so
                                 ' its answer is never run twice.
                                 If Not done.Add(f) Then Return
                                 ' Entries read "TypeName:Caption"; the About and EULA tests match
                                 ' on the caption suffix or the type-name prefix.
                                 If seen IsNot Nothing Then seen.Add(f.GetType.Name & ":" & f.Text)
                                 If map IsNot Nothing AndAlso map.ContainsKey(f.GetType.Name) Then
                                     Dim a As Action(Of Form) = map(f.GetType.Name)
                                     f.BeginInvoke(Sub()
                                                       Try
                                                           a(f)
                                                       Catch ex As Exception
                                                           ' The dialog is closed after a failed answer so its
                                                           ' modal loop ends; RunHandler then fails the test
                                                           ' with the recorded text.
                                                           errors.Add(ex.ToString)
                                                           f.Close()
                                                       End Try
                                                   End Sub)
                                 Else
                                     ' Setting DialogResult on a modally shown form ends its
                                     ' ShowDialog with OK, with no control being touched.
                                     f.DialogResult = DialogResult.OK
                                 End If
                             End Sub)
    End Function

    ' What an answer threw (an exception on the dialog's loop would end the test process).
    Private ReadOnly errors As New List(Of String)

    Private Function Ctl(Of T As Control)(ByVal f As Form, ByVal sName As String) As T
        ' Searches nested containers too; when no control has the name, indexing the empty result
        ' throws, and inside an answer that is recorded in errors.
        Return CType(f.Controls.Find(sName, True)(0), T)
    End Function

    ' The program's settings file, kept aside while a test writes its own.
    Private ReadOnly sPgm As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "ObraVia", "Launchpad", "ProgramSettings.pgm")

    ''' <summary>
    ''' The real settings file is copied to ".keep" before the test and copied back afterwards. When
    ''' there was no file, the one the test wrote is deleted instead.
    ''' </summary>
    Private Sub WithSettingsFile(ByVal test As Action)
        Dim sKeep As String = sPgm & ".keep"
        If File.Exists(sPgm) Then File.Copy(sPgm, sKeep, True)
        Dim keepSettings As clsProgramSettings = glob_ProgramSettings
        Try
            test()
        Finally
            ' A failed read leaves its reader open until it is collected.
            GC.Collect() : GC.WaitForPendingFinalizers()
            ' In a single-line If, the colon-joined Copy and Delete both belong to the Then
            ' branch.
            If File.Exists(sKeep) Then File.Copy(sKeep, sPgm, True) : File.Delete(sKeep) Else File.Delete(sPgm)
            ' The same object that was global before the test is put back, not a copy of it.
            glob_ProgramSettings = keepSettings
            ' A save inside the test may have asked for a restart; clearing it keeps the shared
            ' main window running.
            MainWindow().bRestartNeeded = False
        End Try
    End Sub

    ' Runs a main-window handler; the restart it asks for after a save is read and then
    ' withdrawn, so that the main window stays up for the next test.
    Private Function RunHandler(ByVal sHandler As String, ByVal map As Dictionary(Of String, Action(Of Form)), Optional ByVal seen As List(Of String) = Nothing) As Boolean
        ' Collected by OR across every wrapped answer, so a restart asked for by any mapped dialog
        ' is reported even though the flag is cleared each time.
        Dim bRestart As Boolean = False
        ' A copy, so the wrapping below leaves the caller's dictionary unchanged; a Nothing map
        ' becomes empty, and every dialog then gets OK.
        Dim map2 As New Dictionary(Of String, Action(Of Form))(If(map, New Dictionary(Of String, Action(Of Form))))
        ' Answer looks up map2 only when a dialog appears, so it runs the wrapped actions
        ' installed below. A restart set while an unmapped dialog was answered with OK is not
        ' captured.
        Dim tmr As Timer = Answer(map2, seen)
        ' ToList takes a snapshot of the keys, because assigning map2(k) while enumerating Keys
        ' directly would throw.
        For Each k As String In map2.Keys.ToList
            Dim a As Action(Of Form) = map2(k)
            map2(k) = Sub(f)
                          a(f)
                          bRestart = bRestart Or MainWindow().bRestartNeeded
                          MainWindow().bRestartNeeded = False
                      End Sub
        Next
        Try
            ' Handlers behind the admin lock would otherwise stop before opening their dialogs.
            glob_AdminFeaturesLocked = False
            ' The handler gets a Nothing sender and empty arguments, as a menu click would; its
            ' modal dialogs open and are answered inside this call.
            Run(MainWindow(), sHandler, Nothing, EventArgs.Empty)
        Finally
            ' Stopping the timer in Finally keeps it from answering dialogs of later tests.
            tmr.Stop()
        End Try
        ' Checked only after the handler returns, because an exception thrown inside the dialog
        ' loop was caught and recorded instead.
        Assert.True(errors.Count = 0, String.Join(vbLf, errors))
        Return bRestart
    End Function

    <Fact>
    Public Sub SystemSettings_SavedToTheSettingsFileAndReadBack()
        WithSettingsFile(
            Sub()
                NewContentDir()
                Dim bRestart As Boolean = RunHandler("SystemSettingsToolStripMenuItem_Click", New Dictionary(Of String, Action(Of Form)) From {
                    {"frmSysSettings", Sub(f)
                                           ' The port is typed with spaces and in lower case, and
                                           ' the read-back expects "TCP:19501", so the save trims
                                           ' and upper-cases it.
                                           Ctl(Of TextBox)(f, "txtRemotePort").Text = " tcp:19501 "
                                           Ctl(Of CheckBox)(f, "chk_ReqCNTRL4HKeys").Checked = True
                                           Ctl(Of Button)(f, "btnSave").PerformClick()
                                       End Sub}})
                ' True only if the answer's save raised bRestartNeeded.
                Assert.True(bRestart)

                ' A fresh object, so the assertions below can only pass from what the file holds.
                glob_ProgramSettings = New clsProgramSettings
                Assert.True(ReadGlobProgramSettings())
                Assert.Equal("TCP:19501", glob_ProgramSettings.RemoteTCPPort)
                Assert.True(glob_ProgramSettings.HotkeysRequireCNTRL)
            End Sub)
    End Sub

    <Fact>
    Public Sub ProgramSettings_SavedAndReadBackAreEqual()
        WithSettingsFile(
            Sub()
                glob_ProgramSettings = New clsProgramSettings With {.ClipDirectory = NewContentDir(), .RemoteTCPPort = "TCP:19502", .frmUISize = "1280x1024", .Debug = True, .URL_License = "http://127.0.0.1:19503/lic"}
                ' A list the file leaves out comes back empty, not Nothing.
                glob_ProgramSettings.Clip_Behaviour.LinkedGUIDList = New List(Of String)
                ' Comparing the serialized XML checks every serialized member at once rather than
                ' field by field.
                Dim sBefore As String = XmlOf(glob_ProgramSettings)
                SaveGlobProgramSettings()
                glob_ProgramSettings = New clsProgramSettings
                Assert.True(ReadGlobProgramSettings())
                Assert.Equal(sBefore, XmlOf(glob_ProgramSettings))
            End Sub)
    End Sub

    <Fact>
    Public Sub ProgramSettings_MissingFileKeepsTheCurrentOnes_CorruptFileIsAnError()
        WithSettingsFile(
            Sub()
                Dim cur As New clsProgramSettings With {.ClipDirectory = NewContentDir(), .RemoteTCPPort = "TCP:19504"}
                glob_ProgramSettings = cur
                ' A missing file counts as success, and Assert.Same shows the current object is
                ' kept as is.
                File.Delete(sPgm)
                Assert.True(ReadGlobProgramSettings())
                Assert.Same(cur, glob_ProgramSettings)

                ' Truncated XML: the read reports False and the current settings object stays in
                ' place.
                File.WriteAllText(sPgm, "<clsProgramSettings><RemoteTCPPort>TCP:1")
                Assert.False(ReadGlobProgramSettings())
                Assert.Same(cur, glob_ProgramSettings)
            End Sub)
    End Sub


    <Fact>
    Public Sub NDIOutputs_ChosenFormatIsWrittenToTheOutputSettingsFile()
        NewContentDir()
        ' A fresh clsOutputs, so output 1 keeps its untouched format of -1, which is checked
        ' below.
        glob_OutputSettings = New clsOutputs
        Dim bRestart As Boolean = RunHandler("NDIOutputsToolStripMenuItem_Click", New Dictionary(Of String, Action(Of Form)) From {
            {"diaNDIOutputSettings", Sub(f)
                                         ' Choosing format index 3 for output 2 is enough to
                                         ' enable it, as the read-back shows.
                                         Ctl(Of ComboBox)(f, "cbx_NDI_2_CapID").SelectedIndex = 3
                                         Ctl(Of Button)(f, "OK_Button").PerformClick()
                                     End Sub}})
        Assert.True(bRestart)
        ' Replaced before the read, so the values checked come from the output settings file.
        glob_OutputSettings = New clsOutputs
        Assert.True(Read_OutputSettings())
        Assert.True(glob_OutputSettings.NDI_2_Enabled)
        Assert.Equal(3, glob_OutputSettings.NDI_2_CurrentFormat)
        Assert.Equal(-1, glob_OutputSettings.NDI_1_CurrentFormat)
    End Sub

    <Fact>
    Public Sub NDIOutputs_RemovedThenCancelled_StaysOn()
        NewContentDir()
        ' Output 2 starts on with format 3, and this is what must survive the removal and the
        ' Button1 click.
        glob_OutputSettings = New clsOutputs With {.NDI_2_Enabled = True, .NDI_2_CurrentFormat = 3}
        RunHandler("NDIOutputsToolStripMenuItem_Click", New Dictionary(Of String, Action(Of Form)) From {
            {"diaNDIOutputSettings", Sub(f)
                                         Ctl(Of Button)(f, "btnRemoveNDI_2").PerformClick()
                                         ' The settings stay as they started, so this button
                                         ' leaves the dialog without keeping the removal.
                                         Ctl(Of Button)(f, "Button1").PerformClick()
                                     End Sub}})
        Assert.True(glob_OutputSettings.NDI_2_Enabled)
        Assert.Equal(3, glob_OutputSettings.NDI_2_CurrentFormat)
    End Sub

    <Fact>
    Public Sub SDIOutputs_ChosenModeIsWrittenToTheOutputSettingsFile()
        NewContentDir()
        glob_OutputSettings = New clsOutputs
        Dim bRestart As Boolean = RunHandler("SDIPlayoutConfigurationToolStripMenuItem_Click", New Dictionary(Of String, Action(Of Form)) From {
            {"diaSDIOutputSettings", Sub(f)
                                         ' The external-key radio button maps to
                                         ' SDI_Modes.Keying_External in the saved file.
                                         Ctl(Of RadioButton)(f, "rBtn_SDI2_ExternalKey").Checked = True
                                         Ctl(Of Button)(f, "OK_Button").PerformClick()
                                     End Sub}})
        Assert.True(bRestart)
        glob_OutputSettings = New clsOutputs
        Assert.True(Read_OutputSettings())
        Assert.Equal(clsOutputs.SDIOutput.SDI_Modes.Keying_External, glob_OutputSettings.SDI_2.Current_MODE)
    End Sub

    <Fact>
    Public Sub PlayoutZones_NewSurfaceIsSavedInTheLayoutFile()
        ' A content folder as the start makes it: its sub-folders come from BuildSubFolders.
        Directory.Delete(Path.Combine(NewContentDir(), "DisplayLayouts"))
        ' Setting the media folder and then building its sub-folders recreates the DisplayLayouts
        ' folder removed above.
        Run(MainWindow(), "setMediaDir")
        Run(MainWindow(), "BuildSubFolders", Glob("MediaDir"))
        glob_OutputSettings = New clsOutputs
        Dim seen As New List(Of String)
        ' The list of seen dialogs is given so a missing restart shows which dialogs did come up.
        Dim bRestart As Boolean = RunHandler("PlayerWindowToolStripMenuItem_Click", New Dictionary(Of String, Action(Of Form)) From {
            {"frm3DSurfaces", Sub(f)
                                  Ctl(Of TextBox)(f, "txtSurfaceName").Text = "Ribbon"
                                  Ctl(Of TextBox)(f, "txtSurfaceWidth").Text = "1280"
                                  Ctl(Of TextBox)(f, "txtSurfaceHeight").Text = "96"
                                  Ctl(Of Button)(f, "btnAddNewSurface").PerformClick()
                                  Ctl(Of Button)(f, "btnSaveFile").PerformClick()
                              End Sub}}, seen)
        Assert.True(bRestart, String.Join(",", seen))
        ' An empty argument reads the layout file into tmpLOCntnr, which is then fetched through
        ' Glob.
        Assert.True(CBool(Run(MainWindow(), "ReadLayoutToLayoutContainer", "")))
        Dim con As cls3DLayoutContainer = CType(Glob("tmpLOCntnr"), cls3DLayoutContainer)
        ' Single fails on zero or on more than one surface named Ribbon.
        Dim lay As cls3DDisplayLayout = con.Layouts.Single(Function(l) l.SurfaceName = "Ribbon")
        Assert.Equal(New Size(1280, 96), lay.SurfaceSize)
    End Sub

    ' In the playout-zones dialog of a fresh content folder, the surface "Ribbon" (1280x96) is added,
    ' the callback does the rest, and the layouts are saved and read back.
    Private Function LayoutsAfterAddingRibbon(ByVal thenDo As Action(Of Form)) As cls3DLayoutContainer
        Directory.Delete(Path.Combine(NewContentDir(), "DisplayLayouts"))
        Run(MainWindow(), "setMediaDir")
        Run(MainWindow(), "BuildSubFolders", Glob("MediaDir"))
        glob_OutputSettings = New clsOutputs
        ' No signs left by an earlier test for the setup to stop.
        Dim keep As clsDisplaySurface() = Displays
        ' Cleared before the handler runs, and the earlier value is restored in Finally even if
        ' the dialog fails.
        Displays = Nothing
        Try
            RunHandler("PlayerWindowToolStripMenuItem_Click", New Dictionary(Of String, Action(Of Form)) From {
                {"frm3DSurfaces", Sub(f)
                                      Ctl(Of TextBox)(f, "txtSurfaceName").Text = "Ribbon"
                                      Ctl(Of TextBox)(f, "txtSurfaceWidth").Text = "1280"
                                      Ctl(Of TextBox)(f, "txtSurfaceHeight").Text = "96"
                                      Ctl(Of Button)(f, "btnAddNewSurface").PerformClick()
                                      ' Runs after the surface is added and before the save, so
                                      ' whatever it changes is in the file read back below.
                                      thenDo(f)
                                      Ctl(Of Button)(f, "btnSaveFile").PerformClick()
                                  End Sub}})
        Finally
            Displays = keep
        End Try
        Assert.True(CBool(Run(MainWindow(), "ReadLayoutToLayoutContainer", "")))
        Return CType(Glob("tmpLOCntnr"), cls3DLayoutContainer)
    End Function

    <Fact>
    Public Sub PlayoutZones_NewSectionIsSavedWithItsName()
        Dim con As cls3DLayoutContainer = LayoutsAfterAddingRibbon(
            Sub(f)
                ' The section's in and out rectangles are both 640x96 at 0,0, which fits inside
                ' the 1280x96 surface.
                For Each s As String In {"txtInRecPosX", "txtInRecPosY", "txtOutRecPosX", "txtOutRecPosY"}
                    Ctl(Of TextBox)(f, s).Text = "0"
                Next
                For Each s As String In {"txtInRecWidth", "txtOutRecWidth"}
                    Ctl(Of TextBox)(f, s).Text = "640"
                Next
                For Each s As String In {"txtInRecHeight", "txtOutRecHeight"}
                    Ctl(Of TextBox)(f, s).Text = "96"
                Next
                Ctl(Of TextBox)(f, "txtSectionName").Text = "Left"
                Ctl(Of Button)(f, "btnAddNewSection").PerformClick()
            End Sub)
        Dim lay As cls3DDisplayLayout = con.Layouts.Single(Function(l) l.SurfaceName = "Ribbon")
        Assert.Contains(lay.arSections, Function(s) s.SectionName = "Left")
    End Sub

    <Fact>
    Public Sub PlayoutZones_OffersTheNDIOutputThatIsOn()
        NewContentDir()
        Run(MainWindow(), "setMediaDir")
        ' Only the third NDI output is on; outputs 1 and 2 keep the clsOutputs defaults.
        glob_OutputSettings = New clsOutputs With {.NDI_3_Enabled = True}
        Dim items As New List(Of String)
        RunHandler("PlayerWindowToolStripMenuItem_Click", New Dictionary(Of String, Action(Of Form)) From {
            {"frm3DSurfaces", Sub(f)
                                  ' The list must be exactly GFX then NDI 3, so outputs that are
                                  ' off are not offered.
                                  items.AddRange(Ctl(Of ComboBox)(f, "cbox_RenderDevices").Items.Cast(Of String))
                                  ' Closing without saving means no layout is written and no
                                  ' restart is asked for.
                                  f.Close()
                              End Sub}})
        Assert.Equal({"GFX", "NDI 3"}, items)
    End Sub

    <Fact>
    Public Sub EditNighttimeProfile_ChangedBrightnessReachesTheSignAndIsApplied()
        NewContentDir()
        Dim ui As frmUI = MainWindow()
        ' Two signs, so the change on the second can be told apart from the unchanged first.
        OneDisplayPerSign(2)
        ' Night brightness starts at 10 and 20 percent, with a white color correction for both.
        glob_BrightnessColorsettings.clsBC = {New clsBrightessColor With {.sNightBrightnessPercentage = 10, .clrNightColorCorrection_ARGB = Color.White.ToArgb},
                                              New clsBrightessColor With {.sNightBrightnessPercentage = 20, .clrNightColorCorrection_ARGB = Color.White.ToArgb}}
        RunHandler("tsEditNighttimeProfile_Click", New Dictionary(Of String, Action(Of Form)) From {
            {"diaBrightnessColor", Sub(f)
                                       Ctl(Of ListBox)(f, "lstCanvases").SelectedIndex = 1
                                       Ctl(Of ComboBox)(f, "cboxBright").SelectedItem = "50"
                                       Ctl(Of Button)(f, "OK_Button").PerformClick()
                                   End Sub}})
        Assert.Equal(50, CInt(glob_BrightnessColorsettings.clsBC(1).sNightBrightnessPercentage))
        ' 50 percent reaches sign 1 as 0.5, while sign 0 keeps 10 percent as 0.1, so the engine
        ' takes the percentage divided by 100 (to 3 decimals).
        Assert.Equal(0.5F, Engine().Signs(1).Brightness, 3)
        Assert.Equal(0.1F, Engine().Signs(0).Brightness, 3)
        ' False means the night profile, not the daytime one, was the last applied.
        Assert.False(glob_BrightnessColorsettings.DaytimeModeLastUsed)
    End Sub

    <Fact>
    Public Sub SetAllToBlack_EverySignGoesDark()
        OneDisplayPerSign(2)
        Run(MainWindow(), "tsSetToBlack_Click", Nothing, EventArgs.Empty)
        ' Only the two signs made by OneDisplayPerSign are checked; any extra engine signs are
        ' not.
        Assert.All(Engine().Signs.Take(2), Sub(sg) Assert.Equal(0.0F, sg.Brightness, 3))
    End Sub

    ' A display surface for each of the engine's first n signs, as CreateDisplayClasses makes them.
    Private Sub OneDisplayPerSign(ByVal n As Integer)
        Dim mvp As Axmvplay25Lib.Axmvplay25 = CType(Member(MainWindow(), "mvp"), Axmvplay25Lib.Axmvplay25)
        ' Signs are only added, never removed, so the engine may hold more than n.
        While Engine().Signs.Count < n
            mvp.AddSign(1920, 1080)
        End While
        ' Names run "Sign 0" to "Sign n-1", one per index.
        Displays = Enumerable.Range(0, n).Select(Function(i) New clsDisplaySurface With {.DisplayName = "Sign " & i}).ToArray
    End Sub

    <Fact>
    Public Sub About_ShowsVersionAndSupportDates()
        glob_ProgramSettings.SoftwareWarrantyDate = "2031-01-31"
        Dim seen As New List(Of String)
        ' No map: the About dialog is answered with OK and only its caption is recorded.
        RunHandler("AboutToolStripMenuItem_Click", Nothing, seen)
        Assert.Contains(seen, Function(s) s.EndsWith(":About..."))
    End Sub

    <Fact>
    Public Sub Eula_OpensFromTheHelpMenu()
        Dim seen As New List(Of String)
        ' The EULA is closed rather than given OK; a seen entry is recorded whichever way it is
        ' answered.
        RunHandler("EndUserLicenseAgreementToolStripMenuItem_Click", New Dictionary(Of String, Action(Of Form)) From {{"diaEULA", Sub(f) f.Close()}}, seen)
        Assert.Contains(seen, Function(s) s.StartsWith("diaEULA:"))
    End Sub

    <Fact>
    Public Sub CheckForUpdate_TellsOfTheNewerReleaseTheVersionServerGave_NotOfTheSameOne()
        ' The program is 3.0.0.50 (IxmeVik.vbproj).
        Dim sNewer As String = "3.0.0.51"
        ' The version request that a successful licence check-in makes, to a server on this machine.
        glob_ProgramSettings.URL_Version = "http://127.0.0.1:18401"
        ' Listens on the same address and port as URL_Version, so the version request reaches this
        ' listener.
        Dim http As New Net.HttpListener
        http.Prefixes.Add("http://127.0.0.1:18401/")
        http.Start()
        Dim sPath As String = ""
        ' GetContextAsync serves exactly one request; the continuation records the path and sends
        ' the newer version followed by CRLF.
        Dim serve As Threading.Tasks.Task = http.GetContextAsync().ContinueWith(
            Sub(t)
                sPath = t.Result.Request.Url.AbsolutePath
                Dim data() As Byte = Text.Encoding.ASCII.GetBytes(sNewer & vbCrLf)
                t.Result.Response.OutputStream.Write(data, 0, data.Length)
                t.Result.Response.Close()
            End Sub)
        Try
            ' Reached through the member myClsUnlock; True means a version was read from the
            ' server.
            Assert.True(CBool(Run(Member(MainWindow(), "myClsUnlock"), "CheckCurrentVersion")))
        Finally
            ' Stopped in Finally, so the port is freed even when the check fails.
            http.Stop()
        End Try
        Assert.EndsWith("/current_version.txt", sPath)
        ' Equal to the version without CRLF, so the stored value has the line end trimmed.
        Assert.Equal(sNewer, glob_ProgramSettings.CurrentReleaseVersion)
        ' A support date a year ahead of now, so it has not passed when the update check runs.
        glob_ProgramSettings.SoftwareWarrantyDate = Now.AddYears(1).ToString("yyyy-MM-dd")
        Dim sText As String = ""
        ' The message is read from the box's field, and Cancel answers it.
        Dim answer As New Dictionary(Of String, Action(Of Form)) From {
            {"diaMsgBox", Sub(f)
                              sText = CStr(Member(f, "privMessage"))
                              f.DialogResult = DialogResult.Cancel
                          End Sub}}
        RunHandler("CheckForUpdateToolStripMenuItem_Click", answer)
        Assert.Contains("Update Available!", sText)
        ' The program's own version tells of nothing: no dialog.
        glob_ProgramSettings.CurrentReleaseVersion = "3.0.0.50"
        sText = ""
        RunHandler("CheckForUpdateToolStripMenuItem_Click", answer)
        ' Still empty means no message box came up for a version equal to the program's own.
        Assert.Equal("", sText)
    End Sub


    <Fact>
    Public Sub CalculateProgramWindowSize_FindsTheSecondDisplay()
        Dim mon As Display_Settings.Display_Settings = CType(Member(MainWindow(), "myMonitors"), Display_Settings.Display_Settings)
        ' Single requires exactly one non-primary display on the machine running the test.
        Dim second As Display_Settings.Display = mon.Displays.Single(Function(d) Not d.Primary)
        ' The rectangle and the flag are read back from this array after the call, as by-reference
        ' results.
        Dim args() As Object = {Rectangle.Empty, False}
        Assert.True(CBool(Run(MainWindow(), "CalculateProgramWindowSize", args)))
        Assert.True(CBool(args(1)))
        ' The window rectangle starts at the second display's X position.
        Assert.Equal(second.m_Location.X, CType(args(0), Rectangle).X)
    End Sub

    Private Function XmlOf(ByVal o As Object) As String
        Dim sw As New StringWriter
        ' Serialized with the object's runtime type, so members of a derived type are compared
        ' too.
        Dim xs As New Xml.Serialization.XmlSerializer(o.GetType)
        xs.Serialize(sw, o)
        Return sw.ToString
    End Function

    <Fact>
    Public Sub PlayoutZones_DeleteSectionWithASurfaceSelectedKeepsTheSurface()
        Dim con As cls3DLayoutContainer = LayoutsAfterAddingRibbon(
            Sub(f)
                Dim tv As TreeView = Ctl(Of TreeView)(f, "tvSurfaces")
                ' The surface node Ribbon is selected, not a section, before the section delete is
                ' pressed.
                tv.SelectedNode = tv.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "Ribbon")
                Ctl(Of Button)(f, "btnDeleteSection").PerformClick()
            End Sub)
        ' The surface survives a section delete pressed while a surface node is selected.
        Assert.Contains(con.Layouts, Function(l) l.SurfaceName = "Ribbon")
    End Sub

    <Fact>
    Public Sub SystemSettings_RemovingAServerKeepsTheOthersAsTyped()
        Dim keep As clsRemoteServerCollection = glob_RemoteServersCollection
        ' The second server is given a host name rather than an address; it must come back exactly
        ' as typed.
        glob_RemoteServersCollection = New clsRemoteServerCollection With {.Servers = {
            New clsRemoteServerCollection.clsRemoteServer With {.ServerName = "Old Box", .ServerIPAddress = "10.0.0.1"},
            New clsRemoteServerCollection.clsRemoteServer With {.ServerName = "Studio B", .ServerIPAddress = "Studio-B.Local"}}}
        Try
            RunHandler("SystemSettingsToolStripMenuItem_Click", New Dictionary(Of String, Action(Of Form)) From {
                {"frmSysSettings", Sub(f)
                                       ' The first server, Old Box, is the one removed.
                                       Ctl(Of ListBox)(f, "lstRemoteServers").SelectedIndex = 0
                                       Ctl(Of Button)(f, "btnRemoveServer").PerformClick()
                                       Ctl(Of Button)(f, "Button1").PerformClick()
                                   End Sub}})
            ' Single also proves exactly one server is left after the removal.
            Dim svr As clsRemoteServerCollection.clsRemoteServer = glob_RemoteServersCollection.Servers.Single
            Assert.Equal("Studio B", svr.ServerName)
            Assert.Equal("Studio-B.Local", svr.ServerIPAddress)
        Finally
            ' The global collection is restored even if an assertion fails.
            glob_RemoteServersCollection = keep
        End Try
    End Sub

    ' A corrupt settings file, once read, is not kept open: the settings are saved over it.
    <Fact>
    Public Sub ProgramSettings_CorruptFileRead_IsSavedOverAndReadBack()
        WithSettingsFile(
            Sub()
                glob_ProgramSettings = New clsProgramSettings With {.ClipDirectory = NewContentDir(), .RemoteTCPPort = "TCP:19505"}
                ' The same truncated XML as the missing-file test, now followed by a save.
                File.WriteAllText(sPgm, "<clsProgramSettings><RemoteTCPPort>TCP:1")
                Assert.False(ReadGlobProgramSettings())
                ' The save has to overwrite the file the failed read just opened; WithSettingsFile
                ' then collects the reader left open.
                SaveGlobProgramSettings()
                glob_ProgramSettings = New clsProgramSettings
                ' The read succeeds again and returns the port saved above rather than the corrupt
                ' one.
                Assert.True(ReadGlobProgramSettings())
                Assert.Equal("TCP:19505", glob_ProgramSettings.RemoteTCPPort)
            End Sub)
    End Sub

End Class
