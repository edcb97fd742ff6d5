Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports IxmeVik

' External control, remote buttons, live and stats data, registry variables, media-button network
' commands, processes and logs, each through the program's own code, with peers on 127.0.0.1.
Public Class NetworkDataTests

    ' The main window behind the licence check with one surface "Main" (the steps Load runs).
    Private Shared Function MainWindowWithSurface() As frmUI
        ' The layout file is written into the fresh content folder before the window exists, so
        ' that ReadLayoutToLayoutContainer further down finds exactly one surface, "Main", of 1920
        ' by 1080 pixels.
        Dim sDir As String = NewContentDir()
        Dim con As New cls3DLayoutContainer
        con.Layouts = {New cls3DDisplayLayout With {.SurfaceName = "Main", .SurfaceSize = New Size(1920, 1080), .RenderToOutput = "NDI 1"}}
        Glob("SerializeXmlData", Path.Combine(sDir, "DisplayLayouts", "3DLayout.dlt"), con)
        ' The window handle is needed from here on, because the set-up steps below raise and
        ' marshal their work through the window.
        Dim ui As frmUI = MainWindowWithHandle()
        ' setMediaDir comes before anything that uses MediaDir; the PNG written at the end of this
        ' function goes into that folder.
        Run(ui, "setMediaDir")
        ' The output settings are read first and only then changed: the read would otherwise
        ' replace the enabled flag and the format index 0 set on the next two lines.
        Glob("Read_OutputSettings")
        Glob("glob_OutputSettings").NDI_1_Enabled = True
        Glob("glob_OutputSettings").NDI_1_CurrentFormat = 0
        Run(ui, "ReadLayoutToLayoutContainer", "")
        ' The engine's sign, layers and sections for the layout (as its output set-up does), on a
        ' fresh engine: the play control plays on sign 0.
        Engine().Signs.Clear()
        ' The two -1 values are passed as Short because the call is made by name and must match
        ' that method's parameter types.
        Run(ui, "INIT_AddSigns_Layers_Sections_FromLayout", con.Layouts(0), CShort(-1), CShort(-1))
        ' The display classes, the UI and the play control are built in this order from the
        ' container that ReadLayoutToLayoutContainer filled, as Load does.
        Run(ui, "CreateDisplayClasses", Glob("tmpLOCntnr"))
        Run(ui, "setup_UI")
        Run(ui, "Create_ucPlayCtrl_UI", Glob("tmpLOCntnr"))
        Using bmp As New Bitmap(2, 2)
            ' A 2 by 2 PNG named clip.png gives the media listing ([B]) and the play command a
            ' real file. The trailing backslash is trimmed from MediaDir so that Path.Combine does
            ' not get a doubled separator.
            bmp.Save(Path.Combine(CStr(Glob("MediaDir")).TrimEnd("\"c), "clip.png"), Imaging.ImageFormat.Png)
        End Using
        Return ui
    End Function

    ' The main window with its window handle, as when shown: the servers raise their events through it.
    Private Shared Function MainWindowWithHandle() As frmUI
        Dim ui As frmUI = MainWindow()
        ' Reading Handle creates the native window without showing it; calls marshalled to the
        ' window's thread need that handle to exist.
        Dim hWnd As IntPtr = ui.Handle
        Return ui
    End Function

    ' Sends one message and returns the reply up to its LF.
    Private Shared Function Ask(ByVal iPort As Integer, ByVal sMsg As String) As String
        ' Each call opens its own connection, so every message reaches the server as a fresh
        ' client and the socket is closed on return.
        Using c As New TcpClient("127.0.0.1", iPort)
            ' With a 5 s receive timeout, a server that never answers fails the test with an
            ' IOException instead of hanging it.
            c.ReceiveTimeout = 5000
            Dim ns As NetworkStream = c.GetStream()
            ' ASCII is used both ways: the protocol commands sent here are plain ASCII text, and
            ' each reply byte is turned into one character.
            Dim b() As Byte = Text.Encoding.ASCII.GetBytes(sMsg)
            ns.Write(b, 0, b.Length)
            Dim sb As New Text.StringBuilder
            ' The reply is read one byte at a time until LF (10) or until the server closes the
            ' connection (-1). The LF is kept, which is why the tests compare replies with "OK" &
            ' vbLf or with a lone vbLf.
            Do
                Dim i As Integer = ns.ReadByte()
                If i < 0 Then Exit Do
                sb.Append(ChrW(i))
                If i = 10 Then Exit Do
            Loop
            Return sb.ToString
        End Using
    End Function

    ''' <summary>
    ''' Polls cond every 20 ms for at most iSeconds seconds. It never throws on timeout, so each
    ''' caller asserts the condition again afterwards; WaitFor(Function() False, 1) therefore just
    ''' pumps messages for one second.
    ''' </summary>
    Private Shared Sub WaitFor(ByVal cond As Func(Of Boolean), Optional ByVal iSeconds As Integer = 5)
        Dim t0 As Date = Now
        While Not cond() AndAlso (Now - t0).TotalSeconds < iSeconds
            ' DoEvents runs the messages posted to this thread: the servers' events, the
            ' BackgroundWorker completions and the timer that answers dialogs all arrive that way
            ' while the test waits.
            Application.DoEvents()
            Thread.Sleep(20)
        End While
    End Sub

    <Fact>
    Public Sub ExternalControlServer_FromTheRemoteTCPPortSetting_AnswersAndPlaysOnThePlayControl()
        Dim ui As frmUI = MainWindowWithSurface()
        ' The port setting carries a protocol prefix, "TCP:" followed by the number;
        ' setupTcpServer reads it on the next line, so it must be set first.
        Glob("glob_ProgramSettings").RemoteTCPPort = "TCP:19401"
        Run(ui, "setupTcpServer")
        Try
            ' [A] asks for the surfaces and [B] for the media; the single surface and the PNG
            ' written by MainWindowWithSurface must appear in the replies.
            Assert.Contains("Main", Ask(19401, "[A]"))
            Assert.Contains("clip.png", Ask(19401, "[B]"))
            ' The heartbeat is plain text with no brackets, yet it gets a reply of its own.
            Assert.Equal("HB-OK" & vbLf, Ask(19401, "heartbeat"))
            Dim rco As New ucExternalCntrl_TCP.clsRemoteClipOption With {.FilePath = "clip.png", .sTargetSurfaceName = "Main", .BGLayer = True, .AutoStart = True, .TransitionName = "Crossfade", .TransitionCurve = "Linear", .TransitionDuration = 0.5}
            ' The builder produces the framed play command from the option object, so this checks
            ' that the builder and the server agree on the format.
            Assert.Equal("OK" & vbLf, Ask(19401, New clsExternalControlProtocolCommandBuilder().BuildPlayClipCMD(rco)))
            ' The event reaches the main window's thread, whose engine plays it on the BG clip layer.
            Dim bg As Func(Of mvplay25Engine.Clip) = Function() Engine().Signs(0).Layers(2).Current
            WaitFor(Function() bg() IsNot Nothing)
            ' The ?. turns a clip that never arrived into a Nothing argument, so the test fails on
            ' EndsWith instead of a NullReferenceException.
            Assert.EndsWith("clip.png", bg()?.FileName)
        Finally
            ' Listening is switched off in Finally so the port is free again for any later test,
            ' even when an assertion above failed.
            CType(Member(ui, "UcExternalCntrl_TCP1"), ucExternalCntrl_TCP).ServerListening = False
        End Try
    End Sub

    ' A stop-video command written as the protocol comment has it, with no '*' after its last
    ' field: the layer is read without the closing bracket.
    <Fact>
    Public Sub ExternalControlServer_StopVideoWithoutATrailingSeparator_StopsThatLayer()
        Dim ui As frmUI = MainWindowWithSurface()
        Glob("glob_ProgramSettings").RemoteTCPPort = "TCP:19402"
        Run(ui, "setupTcpServer")
        Try
            Dim rco As New ucExternalCntrl_TCP.clsRemoteClipOption With {.FilePath = "clip.png", .sTargetSurfaceName = "Main", .BGLayer = True, .AutoStart = True, .TransitionName = "Crossfade", .TransitionCurve = "Linear", .TransitionDuration = 0.5}
            ' A clip has to be running on the BG layer first; otherwise the stop command below
            ' would have nothing to stop.
            Assert.Equal("OK" & vbLf, Ask(19402, New clsExternalControlProtocolCommandBuilder().BuildPlayClipCMD(rco)))
            Dim bg As Func(Of mvplay25Engine.Clip) = Function() Engine().Signs(0).Layers(2).Current
            WaitFor(Function() bg() IsNot Nothing)

            ' The frame holds the command digit 6, then the surface and the layer separated by
            ' '*', and no '*' before the ']'.
            Assert.Equal("OK" & vbLf, Ask(19402, "[6Main*BG]"))
            ' A stopped layer may either clear its current clip or keep it in a state other than
            ' Running; both count as stopped.
            WaitFor(Function() bg() Is Nothing OrElse bg().State <> mvplay25Engine.ClipState.Running)
            Assert.True(bg() Is Nothing OrElse bg().State <> mvplay25Engine.ClipState.Running)
        Finally
            CType(Member(ui, "UcExternalCntrl_TCP1"), ucExternalCntrl_TCP).ServerListening = False
        End Try
    End Sub

    <Fact>
    Public Sub ExternalControlServer_MalformedFrameAndBareGPIGetAnEmptyReply_SecondServerOnItsFixedPort()
        ' Only the window handle is needed here: the second server lists nothing from a layout in
        ' this test.
        Dim ui As frmUI = MainWindowWithHandle()
        Dim srv2 As ucExternalCntrl_TCP = CType(Member(ui, "UcExternalCntrl_TCP2"), ucExternalCntrl_TCP)
        Dim hot As New List(Of String)
        ' The handler is attached before IntExternalControl2 starts the server, so no hotkey event
        ' can be missed.
        Dim h As ucExternalCntrl_TCP.SetHotkeyCommandEventHandler = Sub(c) hot.Add(c.Hotkey)
        AddHandler srv2.SetHotkeyCommand, h
        Run(ui, "IntExternalControl2")
        Try
            ' A frame without its closing bracket, and a GPI line outside a frame, are dropped:
            ' only the framed commands reach the command table.
            Assert.Equal(vbLf, Ask(12321, "[0clip.png*Main"))
            Assert.Equal(vbLf, Ask(12321, "GPI 3"))
            Assert.Equal("OK" & vbLf, Ask(12321, "[S3]"))
            WaitFor(Function() hot.Count > 0)
            ' Exactly one entry, "3", proves that the bare GPI line produced no hotkey and that
            ' [S3] produced one.
            Assert.Equal({"3"}, hot)
        Finally
            RemoveHandler srv2.SetHotkeyCommand, h
            srv2.ServerListening = False
        End Try
    End Sub

    <Fact>
    Public Sub SecondServer_StartedWithACardInInlineMode_ListsTheContentFoldersMedia()
        Dim ui As frmUI = MainWindowWithSurface()
        ' "NONE" keeps the first server from starting, so whatever answers on 12321 has to come
        ' from the inline-mode branch.
        Glob("glob_ProgramSettings").RemoteTCPPort = "NONE"
        ' The inline-mode flag is global; it is reset in Finally so later tests see it off again.
        Glob("glob_OutputSettings").AreAnyDevicesIn_InLineMode = True
        Run(ui, "setupTcpServer")
        Try
            Assert.Contains("clip.png", Ask(12321, "[B]"))
        Finally
            Glob("glob_OutputSettings").AreAnyDevicesIn_InLineMode = False
            CType(Member(ui, "UcExternalCntrl_TCP2"), ucExternalCntrl_TCP).ServerListening = False
        End Try
    End Sub

    ' A media button's network command file, as frmCreateExternalCMD saves it.
    Private Shared Function CommandFile(ByVal proto As clsExternalTcpCmd.ConnectionMethods, ByVal iPort As Integer, ByVal b() As Byte) As String
        ' A fresh GUID name keeps files from parallel or repeated runs apart. The file holds the
        ' protocol, the loopback address, the port, the raw command bytes and a 10 ms pause
        ' between commands.
        Dim sFile As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".tcp")
        Glob("SerializeXmlData", sFile, New clsExternalTcpCmd With {.Protocol = proto, .IPAddress = "127.0.0.1", .IPPort = iPort, .Cmd1Bytes = b, .msPauseBetweenCMDs = 10})
        Return sFile
    End Function

    ' The network sender's worker, whose end reaches the main window through this thread's
    ' messages (as on the program's UI thread): a send waits on the worker's end, queued.
    Private Shared Function NetSender(ByVal ui As frmUI) As ComponentModel.BackgroundWorker
        ' BackgroundWorker captures the current SynchronizationContext when it starts. Without a
        ' WinForms context on this thread, RunWorkerCompleted would run on the thread pool instead
        ' of being queued here and run by WaitFor's DoEvents. This must therefore run before any
        ' send starts.
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Return CType(Member(ui, "bgNetSend"), ComponentModel.BackgroundWorker)
    End Function

    <Fact>
    Public Sub MediaButtonNetworkCommand_TcpReachesALocalListenerWithItsBytes()
        Dim ui As frmUI = MainWindowWithHandle()
        Dim bg As ComponentModel.BackgroundWorker = NetSender(ui)
        ' The listener is started before the send so the program's connect finds a socket; the
        ' connection then waits in the backlog until it is accepted below.
        Dim tcp As New TcpListener(IPAddress.Loopback, 19410)
        tcp.Start()
        Try
            ' The command file is created and passed in one step, as a media button would pass its
            ' saved file.
            Run(ui, "SendExternalCommand", CommandFile(clsExternalTcpCmd.ConnectionMethods.TCP, 19410, {1, 2, 255}))
            Dim acc As Task(Of TcpClient) = tcp.AcceptTcpClientAsync()
            WaitFor(Function() acc.IsCompleted)
            Assert.True(acc.IsCompleted)
            ' A 16-byte buffer is larger than the 3 bytes sent. Take(rd.Result) keeps only the
            ' bytes actually read, and 255 checks that bytes above 127 pass through unchanged.
            Dim buf(15) As Byte
            Dim rd As Task(Of Integer) = acc.Result.GetStream().ReadAsync(buf, 0, 16)
            WaitFor(Function() rd.IsCompleted)
            Assert.True(rd.IsCompleted)
            Assert.Equal(New Byte() {1, 2, 255}, buf.Take(rd.Result).ToArray)
            acc.Result.Close()
        Finally
            ' The worker is allowed to finish before the listener stops, so the next test does not
            ' start while a send is still busy.
            WaitFor(Function() Not bg.IsBusy)
            tcp.Stop()
        End Try
    End Sub

    ' The main window with its button page, as Load builds it.
    Private Shared Function MainWindowWithButtons() As frmUI
        Dim ui As frmUI = MainWindowWithSurface()
        ' The subfolders are built from MediaDir before the buttons, as Load orders it.
        Run(ui, "BuildSubFolders", Glob("MediaDir"))
        ' Buttons are added only when Panel1 holds none yet, so calling this again on the same
        ' window does not add them twice.
        If Not ui.Controls.Find("Panel1", True)(0).Controls.OfType(Of ucMediaBtn).Any Then Run(ui, "Setup_4_AddUCMediaBtns_NEW")
        ' InstanceCLSButtons runs last, once the button controls exist.
        Run(ui, "InstanceCLSButtons")
        Return ui
    End Function

    ' Runs a main-window menu handler for button iButton; fill gets the dialog it opens on each
    ' tick until it returns True; the prompts that follow get a name and OK. Returns "type:title"
    ' of each form seen.
    Private Shared Function ThroughDialog(ByVal ui As frmUI, ByVal iButton As Integer, ByVal sHandler As String, ByVal fill As Func(Of Form, Boolean)) As List(Of String)
        ' The menu handlers read the selected button from this field, so it is set by reflection
        ' before the handler runs; BindingFlags covers a private or public field.
        GetType(frmUI).GetField("iSelectedButtonTagNumber", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(ui, iButton)
        ' done holds forms already handled, so a form still open on a later tick is not answered
        ' twice.
        Dim seen As New List(Of String), done As New List(Of Form)
        Dim dlg As Form = Nothing
        Dim t0 As Date = Now
        ' The first form handed over is taken to be the handler's dialog. Its title is recorded
        ' once, and fill is retried on each tick until it returns True. After 30 s the dialog is
        ' closed and "timed out" is recorded, so the modal call returns.
        Dim tmr As Windows.Forms.Timer = AnswerDialogs(Sub(f)
                                                           If done.Contains(f) Then Exit Sub
                                                           If dlg Is Nothing Then dlg = f
                                                           If f Is dlg Then
                                                               If seen.Count = 0 Then seen.Add(f.GetType.Name & ":" & f.Text)
                                                               If fill(f) Then
                                                                   done.Add(f)
                                                               ElseIf (Now - t0).TotalSeconds > 30 Then
                                                                   seen.Add("timed out")
                                                                   f.Close()
                                                               End If
                                                           Else
                                                               ' Any other form is treated as a prompt that follows
                                                               ' the dialog: every visible text box gets "cmd" plus
                                                               ' the button number, for example "cmd5" for button
                                                               ' 5, and the prompt is closed with OK. The saved
                                                               ' file names the tests expect come from this.
                                                               done.Add(f)
                                                               seen.Add(f.GetType.Name & ":" & f.Text)
                                                               For Each t As TextBox In AllControls(f).OfType(Of TextBox)
                                                                   If t.Visible Then t.Text = "cmd" & iButton.ToString
                                                               Next
                                                               f.DialogResult = DialogResult.OK
                                                               f.Close()
                                                           End If
                                                       End Sub)
        Try
            ' The handler is called with a Nothing sender and blocks while its modal dialogs are
            ' open; the timer keeps ticking on this thread inside the modal loop.
            Run(ui, sHandler, Nothing, EventArgs.Empty)
        Finally
            ' The timer is stopped even when the handler throws, so it cannot answer forms opened
            ' by a later test.
            tmr.Stop()
        End Try
        Return seen
    End Function

    Private Shared Function AllControls(ByVal c As Control) As IEnumerable(Of Control)
        ' Recursive and depth first: each control comes before its own children, and c itself is
        ' not included. This way text boxes inside group boxes and panels are found.
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    ' Fills the dialog's text boxes and radio button, then clicks its button once the tick is over.
    Private Shared Function Filled(ByVal f As Form, ByVal sButton As String, ParamArray nameValue() As String) As Boolean
        ' nameValue holds pairs of control name and value. A radio button is checked and its value
        ' ignored (the callers pass ""); any other name must be a TextBox, or the cast throws.
        For i As Integer = 0 To nameValue.Length - 1 Step 2
            Dim c As Object = Member(f, nameValue(i))
            If TypeOf c Is RadioButton Then CType(c, RadioButton).Checked = True Else CType(c, TextBox).Text = nameValue(i + 1)
        Next
        ' The click is posted with BeginInvoke instead of being made here, so the save, and any
        ' modal prompt it opens, runs after this timer tick has returned and not inside it.
        f.BeginInvoke(New Action(AddressOf CType(Member(f, sButton), Button).PerformClick))
        Return True
    End Function

    ''' <summary>
    ''' sProto names a radio button such as rbtnUDP or rbtnHTTP; sCmd goes into the first hex field,
    ''' and for HTTP it holds the whole URL.
    ''' </summary>
    Private Shared Function CreateCommand(ByVal ui As frmUI, ByVal iButton As Integer, ByVal sProto As String, ByVal sIP As String, ByVal sPort As String, ByVal sCmd As String) As List(Of String)
        Return ThroughDialog(ui, iButton, "NetworkCommandToolStripMenuItem_Click",
                             Function(f) Filled(f, "btnSave", sProto, "", "txtIP", sIP, "txtIPPort", sPort, "txtHEX1", sCmd))
    End Function

    <Fact>
    Public Sub MediaButtonNetworkCommands_SetUpInTheDialog_UdpAndHttpReachALocalListener()
        Dim ui As frmUI = MainWindowWithButtons()
        Dim bg As ComponentModel.BackgroundWorker = NetSender(ui)
        ' "47 4F" is read as hex; the test later expects the two bytes to arrive as the ASCII text
        ' "GO".
        Dim seen As List(Of String) = CreateCommand(ui, 5, "rbtnUDP", "127.0.0.1", "18103", "47 4F")
        ' The dialog, its name prompt (an InputBox) and its saved notice (then the new button saves
        ' the page, which asks for a page name the first time).
        Assert.Equal({"frmCreateExternalCMD:Create External CMD", "Form:Save as..", "diaMsgBox:Save Success"}, seen.Take(3))
        ' For HTTP the IP and port fields stay empty; the address and port come from the URL in
        ' the command field.
        CreateCommand(ui, 6, "rbtnHTTP", "", "", "http://127.0.0.1:18104/cue?n=7")
        Dim btns As Object = Glob("glob_ButtonPage").MediaButtons
        ' MediaButtons is indexed by button number. A UDP command and an HTTP command are both
        ' stored as ExternalTcpCmd; the path ends in the name typed into the prompt plus ".ext".
        Assert.Equal(clsMediaButton.SRCTypes.ExternalTcpCmd, CType(btns(5).SRC_Type, clsMediaButton.SRCTypes))
        Assert.EndsWith("cmd5.ext", CStr(btns(5).SRC_Path))
        Assert.EndsWith("cmd6.ext", CStr(btns(6).SRC_Path))

        ' The UDP socket is bound before the button is pressed: a datagram sent to a port with no
        ' bound socket is dropped, while one sent to a bound socket waits in its buffer until
        ' ReceiveAsync below.
        Using udp As New UdpClient(New IPEndPoint(IPAddress.Loopback, 18103))
            Dim http As New HttpListener
            http.Prefixes.Add("http://127.0.0.1:18104/")
            http.Start()
            Try
                ' The buttons pressed one after the other: the second send waits for the first's end.
                Run(ui, "PassButtonClick2Preview", 5, 0L)
                Run(ui, "PassButtonClick2Preview", 6, 0L)
                Dim ur As Task(Of UdpReceiveResult) = udp.ReceiveAsync()
                WaitFor(Function() ur.IsCompleted)
                Assert.Equal("GO", Text.Encoding.ASCII.GetString(ur.Result.Buffer))
                Dim ctx As Task(Of HttpListenerContext) = http.GetContextAsync()
                WaitFor(Function() ctx.IsCompleted)
                ' RawUrl holds the path and the query exactly as sent, which shows the command URL
                ' was not rewritten.
                Assert.Equal("/cue?n=7", ctx.Result.Request.RawUrl)
                ' The response is closed so the sender's request completes and its worker can end
                ' before Finally waits on it.
                ctx.Result.Response.Close()
            Finally
                WaitFor(Function() Not bg.IsBusy)
                http.Stop()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub StartProcess_SetUpInTheDialog_StartsTheProcessFromItsButton()
        Dim ui As frmUI = MainWindowWithButtons()
        ' The marker path does not exist yet; only a process started with it as its argument can
        ' create it.
        Dim sMark As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N"))
        Dim seen As List(Of String) = ThroughDialog(ui, 7, "StartExternalProcessToolStripMenuItem_Click",
                                                    Function(f) Filled(f, "btnOK", "txtExePath", "/bin/touch", "txtArg", sMark))
        Assert.Equal({"diaStartProcess:StartProcess", "Form:Save as..", "diaMsgBox:Save Success"}, seen.Take(3))
        Dim btn As Object = Glob("glob_ButtonPage").MediaButtons(7)
        Assert.Equal(clsMediaButton.SRCTypes.StartProcess, CType(btn.SRC_Type, clsMediaButton.SRCTypes))
        ' The saved process file is named after the prompt's "cmd7" with a ".prc" extension.
        Assert.EndsWith("cmd7.prc", CStr(btn.SRC_Path))

        ' Pressing the button starts the process; no dialog is involved at this point.
        Run(ui, "PassButtonClick2Preview", 7, 0L)
        WaitFor(Function() File.Exists(sMark))
        Assert.True(File.Exists(sMark))
    End Sub

    ' Starts live data #1 from the settings, as the main window does, with the console plug-in.
    Private Shared Function StartLiveData(ByVal ui As frmUI, ByVal sConnection As String, Optional ByVal sOnConnect As String = "") As ucExternalData
        Dim uc As ucExternalData = CType(Member(ui, "UcExternalData1"), ucExternalData)
        ' The control's handle is created first, so events it marshals to its own thread have a
        ' window to go to.
        Dim hWnd As IntPtr = uc.Handle
        Dim rtd As Object = Glob("glob_RTDSettings")
        rtd.RTD_Enabled(1) = True
        rtd.RTD_Connection(1) = sConnection
        rtd.RTD_OnConnectMessage(1) = sOnConnect
        ' The console plug-in is loaded from the test's output folder, so it has to be copied
        ' there with the test assembly.
        rtd.RTD_DLLPath(1) = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ScoreboardConsole.dll")
        ' InitExternalData reads the settings written above; changing them afterwards has no
        ' effect on this start.
        Run(ui, "InitExternalData")
        Return uc
    End Function

    Private Shared Sub StopLiveData(ByVal uc As ucExternalData)
        ' The slot is disabled before the translator is closed. The one-second pump lets events
        ' that are already queued run before the next test starts.
        Glob("glob_RTDSettings").RTD_Enabled(1) = False
        uc.CloseTranslator()
        WaitFor(Function() False, 1)
    End Sub

    <Fact>
    Public Sub LiveDataUdpSource_FeedsTheConsolePlugInsDataFields()
        ' Each datagram carries comma-separated fields with no STX/ETX wrapping.
        Dim uc As ucExternalData = StartLiveData(MainWindowWithHandle(), "UDP[19420]")
        Try
            ' The plug-in wants its payload wrapped in STX/ETX: the program wraps each datagram.
            Dim b() As Byte = Text.Encoding.ASCII.GetBytes("12:00,1,3,2")
            Using udp As New UdpClient()
                ' The send is repeated until the fields arrive, because the listener may not have
                ' bound its port yet and a datagram sent earlier is lost; each round waits 100 ms
                ' before checking.
                WaitFor(Function()
                            udp.Send(b, b.Length, "127.0.0.1", 19420)
                            Thread.Sleep(100)
                            Return uc.ConsoleDataFields IsNot Nothing AndAlso uc.ConsoleDataFields.Contains("12:00")
                        End Function)
            End Using
            ' Four comma-separated values become four fields in their original order.
            Assert.Equal({"12:00", "1", "3", "2"}, uc.ConsoleDataFields)
        Finally
            StopLiveData(uc)
        End Try
    End Sub

    <Fact>
    Public Sub LiveDataUdpListener_StoppedRightAfterADatagram_ReportsNoError()
        ' The listener is used alone, without a window, so only its own events are watched.
        Dim udpListener As New clsUDPListener With {.UDPListeningPort = 19421}
        Dim got As New ManualResetEventSlim, stopped As New ManualResetEventSlim
        Dim errors As New List(Of String)
        AddHandler udpListener.DataReceived, Sub(d, ep) got.Set()
        AddHandler udpListener.ErrorOccurred, Sub(m, ex) errors.Add(m)
        AddHandler udpListener.ListenerStopped, Sub() stopped.Set()
        udpListener.StartListener()
        Using udp As New UdpClient()
            ' got.Wait(100) both paces the retries and returns True once a datagram has been
            ' handled.
            WaitFor(Function()
                        udp.Send({1}, 1, "127.0.0.1", 19421)
                        Return got.Wait(100)
                    End Function)
        End Using
        ' Stopped within the 100 ms pause that follows each datagram.
        Thread.Sleep(30)
        udpListener.StopListener()
        ' Stopping must raise ListenerStopped within 5 s and report no error, even though a
        ' receive cycle was still in progress.
        Assert.True(stopped.Wait(5000))
        Assert.Empty(errors)
    End Sub

    <Fact>
    Public Sub LiveDataTcpSource_SendsItsGreetingAndFeedsTheDataFields()
        ' The peer listens before the program starts, so the program's first connect succeeds
        ' without needing a retry.
        Dim tcp As New TcpListener(IPAddress.Loopback, 18100)
        tcp.Start()
        ' uc stays Nothing if StartLiveData throws, which the Finally checks before stopping.
        Dim uc As ucExternalData = Nothing
        Try
            uc = StartLiveData(MainWindowWithHandle(), "TCP[127.0.0.1:18100]", "HELLO")
            Dim acc As Task(Of TcpClient) = tcp.AcceptTcpClientAsync()
            WaitFor(Function() acc.IsCompleted)
            Using peer As TcpClient = acc.Result
                ' The program greets the console with its on-connect message, then reads its data.
                Dim buf(15) As Byte
                Dim rd As Task(Of Integer) = peer.GetStream().ReadAsync(buf, 0, 16)
                WaitFor(Function() rd.IsCompleted)
                ' The greeting arrives with CRLF added after the configured "HELLO".
                Assert.Equal("HELLO" & vbCrLf, Text.Encoding.ASCII.GetString(buf, 0, rd.Result))
                Dim b() As Byte = Text.Encoding.ASCII.GetBytes("08:30,2,5,4")
                ' The data is written raw, with no framing, the same as in the UDP test.
                peer.GetStream().Write(b, 0, b.Length)
                WaitFor(Function() uc.ConsoleDataFields.Contains("08:30"))
            End Using
            Assert.Equal({"08:30", "2", "5", "4"}, uc.ConsoleDataFields)
        Finally
            If uc IsNot Nothing Then StopLiveData(uc)
            tcp.Stop()
        End Try
    End Sub

    ' A websocket console: answers the program's greeting with a data message.
    Private Class ConsoleBehavior
        Inherits WebSocketSharp.Server.WebSocketBehavior
        Protected Overrides Sub OnMessage(e As WebSocketSharp.MessageEventArgs)
            ' Only an exact "SUBSCRIBE" gets an answer, so the data arrives only if the program
            ' sent its greeting as a text message.
            If e.Data = "SUBSCRIBE" Then Send("00:45,4,21,20")
        End Sub
    End Class

    <Fact>
    Public Sub LiveDataWebSocketSource_SendsItsGreetingAndFeedsTheDataFields()
        Dim ws As New WebSocketSharp.Server.WebSocketServer("ws://127.0.0.1:18101")
        ' The service path "/console" has to match the path in the connection URL given to
        ' StartLiveData.
        ws.AddWebSocketService(Of ConsoleBehavior)("/console")
        ws.Start()
        Dim uc As ucExternalData = Nothing
        Try
            uc = StartLiveData(MainWindowWithHandle(), "ws://127.0.0.1:18101/console", "SUBSCRIBE")
            ' The timeout is 10 s here instead of the default 5, leaving room for the websocket
            ' handshake and the greeting round trip.
            WaitFor(Function() uc.ConsoleDataFields.Contains("00:45"), 10)
            Assert.Equal({"00:45", "4", "21", "20"}, uc.ConsoleDataFields)
        Finally
            If uc IsNot Nothing Then StopLiveData(uc)
            ws.Stop()
        End Try
    End Sub

    ' A plug-in file that carries no file description still lets the dialog come up.
    <Fact>
    Public Sub ExternalDataSettings_PluginWithoutADescription_Opens()
        Dim ui As frmUI = MainWindowWithHandle()
        NewContentDir()
        ' A text file with a .dll name stands in for a plug-in that carries no version resource.
        Dim sDll As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".dll")
        File.WriteAllText(sDll, "no version information")
        ' The global plug-in path is saved here and restored in Finally, so later tests get the
        ' path they set.
        Dim sKeep As String = Glob("glob_RTDSettings").RTD_DLLPath(1)
        Glob("glob_RTDSettings").RTD_DLLPath(1) = sDll
        Dim seen As New List(Of String)
        ' With Nothing as the callback the dialogs are only recorded; a single entry shows that no
        ' error box opened before or after the settings dialog.
        Dim tmr As Windows.Forms.Timer = AnswerDialogs(Nothing, seen)
        Try
            Run(ui, "ExternalDataToolStripMenuItem_Click", ui, EventArgs.Empty)
        Finally
            tmr.Stop()
            Glob("glob_RTDSettings").RTD_DLLPath(1) = sKeep
        End Try
        Assert.Equal({"frmExternalDataSettings"}, seen.ToArray)
    End Sub

    <Fact>
    Public Sub ExternalDataSettings_SavesASourceThatIsReadBackAndFeedsTheLiveDataControl()
        Dim ui As frmUI = MainWindowWithHandle()
        NewContentDir()
        ' The plug-in as loaded earlier through the dialog's load button (a file dialog).
        Glob("glob_RTDSettings").RTD_DLLPath(1) = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ScoreboardConsole.dll")
        Dim tcp As New TcpListener(IPAddress.Loopback, 18102)
        tcp.Start()
        Dim seen As New List(Of String)
        ' The callback acts only while at most one form has been recorded. It enables slot 1,
        ' enters the connection and the greeting, and clicks Save.
        Dim tmr As Windows.Forms.Timer = AnswerDialogs(Sub(f)
                                             If seen.Count > 1 Then Exit Sub
                                             CType(Member(f, "chkEnableRTD1"), CheckBox).Checked = True
                                             CType(Member(f, "txtRTD1Connection"), TextBox).Text = "TCP[127.0.0.1:18102]"
                                             CType(Member(f, "txtRTD1_onConnectMessage"), TextBox).Text = "HELLO"
                                             CType(Member(f, "btnSave"), Button).PerformClick()
                                         End Sub, seen)
        Dim uc As ucExternalData = CType(Member(ui, "UcExternalData1"), ucExternalData)
        Try
            Run(ui, "ExternalDataToolStripMenuItem_Click", ui, EventArgs.Empty)
            ' The timer is stopped as soon as the handler returns, so forms opened later are left
            ' alone.
            tmr.Stop()
            Assert.Equal("frmExternalDataSettings", seen(0))

            ' Read back from the saved settings file.
            Glob("glob_RTDSettings").RTD_Connection(1) = ""
            Glob("ReadGlobRTDSettings")
            Dim rtd As Object = Glob("glob_RTDSettings")
            Assert.True(rtd.RTD_Enabled(1))
            Assert.Equal("TCP[127.0.0.1:18102]", rtd.RTD_Connection(1))
            Assert.Equal("HELLO", rtd.RTD_OnConnectMessage(1))

            ' The save started the live-data control on that source.
            Dim acc As Task(Of TcpClient) = tcp.AcceptTcpClientAsync()
            WaitFor(Function() acc.IsCompleted)
            Using peer As TcpClient = acc.Result
                Dim b() As Byte = Text.Encoding.ASCII.GetBytes("05:00,3,7,9")
                peer.GetStream().Write(b, 0, b.Length)
                WaitFor(Function() uc.ConsoleDataFields.Contains("05:00"))
            End Using
            Assert.Equal({"05:00", "3", "7", "9"}, uc.ConsoleDataFields)
        Finally
            tmr.Stop()
            StopLiveData(uc)
            tcp.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub RegistryVariable_WrittenUnderItsKey_ReachesTheProgram()
        ' The watcher is created on its own, with no window, and is driven only by calling
        ' ReadKeysAndPublish.
        Dim w As New ucRegKeyWatcher
        Dim iReady As Integer = 0
        ' iReady counts each publish; the asserts below expect it at 2, then at 3.
        AddHandler w.Registry_Data_Ready, Sub() iReady += 1
        Run(w, "ReadKeysAndPublish")
        ' A random value keeps a match from coming from a key left by an earlier run.
        Dim sValue As String = "v" & Guid.NewGuid.ToString("N").Substring(0, 8)
        ' Another program writes the variable (Mono keeps HKCU in a file store).
        Using k As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\ObraVia\Launchpad\Variable63")
            k.SetValue("VBLValue", sValue)
            k.SetValue("VBLDesc", "Score")
        End Using
        Run(w, "ReadKeysAndPublish")
        ' The first read published once and the read after the external write published again, so
        ' the count is 2.
        Assert.Equal(2, iReady)
        Assert.Equal(sValue, New clsWebVBLs.classVBL().GetVBL(63).VBLValue)

        ' The external control's set-variable command writes it through the watcher.
        w.SetVariable("63", "Home 3", "Score")
        Assert.Equal(3, iReady)
        Assert.Equal("Home 3", New clsWebVBLs.classVBL().GetVBL(63).VBLValue)
    End Sub

    <Fact>
    Public Sub RegistryVariable_KeepsItsJustification_AlsoWhenAnotherProgramWritesItsValue()
        ' Variable 62 is removed first, with False so that a missing key does not throw, so no
        ' earlier settings affect the padding.
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\ObraVia\Launchpad\Variable62", False)
        Dim v As New clsWebVBLs.classVBL With {.VBLType = clsWebVBLs.VblType.TextMSG, .MaxChar = 6, .TextJustification = clsWebVBLs.Justification.Center, .VBLValue = "ab"}
        v.SaveVBL(62, v)
        ' Centred in 6 characters, "ab" leaves 4 spaces, 2 on each side.
        Assert.Equal("  ab  ", New clsWebVBLs.classVBL().GetVBL(62).VBLValue)
        Using k As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\ObraVia\Launchpad\Variable62")
            k.SetValue("VBLValue", "abcd")
        End Using
        ' "abcd" is written straight to the registry without padding; it is read back as " abcd "
        ' because the 2 spare spaces are split 1 and 1 around it.
        Assert.Equal(" abcd ", New clsWebVBLs.classVBL().GetVBL(62).VBLValue)
    End Sub

    ' Starts stats parser #1 from the settings, as the main window does, on a definition that reads the home score.
    Private Shared Function StartStats(ByVal ui As frmUI, ByVal srcType As ucStatCrew.XMLSrcType, ByVal sSource As String) As ucStatCrew
        ' The definition has one variable: the score attribute of the home team element.
        Dim sDef As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".def")
        Dim def As New clsXPathDataSRC
        def.XPathVBL = {New clsXPathDataSRC.clsXPathVBL With {.VBLDesc = "Home Score", .VBLXPathSRC = "/game/team[@side='home']", .VBLXPathAttribute = "score"}}
        Glob("SerializeXmlData", sDef, def)
        Dim rtd As Object = Glob("glob_RTDSettings")
        rtd.StatCrewXMLSrcType = srcType
        rtd.StatCrewXMLPath = sSource
        rtd.StatCrewXPathDef = sDef
        ' The refresh time is stored as a string of seconds; 1 s keeps the tests' waits short.
        rtd.StatCrewRefreshTimeInSeconds = "1"
        Dim sc As ucStatCrew = CType(Member(ui, "UcStatCrew1"), ucStatCrew)
        ' A unique local copy name keeps tests from reading one another's copies of the XML.
        sc.LocalCopyName = Guid.NewGuid.ToString("N") & ".xml"
        Run(ui, "InitStatCrew")
        Return sc
    End Function

    Private Shared Function Game(ByVal iScore As Integer) As String
        ' The single-quoted attributes keep the XML valid inside a VB string; for example,
        ' Game(14) gives <game><team side='home' score='14'/></game>.
        Return "<game><team side='home' score='" & iScore.ToString & "'/></game>"
    End Function

    <Fact>
    Public Sub StatsFile_OnDisk_ReachesTheDataFields_AndSoDoesItsChange()
        Dim ui As frmUI = MainWindowWithHandle()
        ' The parser's workers end through this thread's messages, as on the program's UI thread.
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Dim sXml As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".xml")
        ' The file exists before the parser starts, so its first read already finds a score.
        File.WriteAllText(sXml, Game(14))
        Dim sc As ucStatCrew = StartStats(ui, ucStatCrew.XMLSrcType.MappedDrive, sXml)
        Try
            WaitFor(Function() sc.SnapshotDataFieldValues().Contains("14"), 10)
            ' A single value means the definition's one variable produced one data field.
            Assert.Equal({"14"}, sc.SnapshotDataFieldValues())
            ' The scorer's program writes the file again.
            File.WriteAllText(sXml, Game(21))
            WaitFor(Function() sc.SnapshotDataFieldValues().Contains("21"), 10)
            Assert.Equal({"21"}, sc.SnapshotDataFieldValues())
        Finally
            sc.StopTimer()
        End Try
    End Sub

    <Fact>
    Public Sub StatsFile_ServedOverHttp_ReachesTheDataFields()
        Dim ui As frmUI = MainWindowWithHandle()
        Dim http As New HttpListener
        http.Prefixes.Add("http://127.0.0.1:19430/")
        http.Start()
        ' The server loop answers every request with Game(7), whatever path is asked. The
        ' exception GetContext throws once Stop is called is caught, and the loop then ends
        ' because IsListening is False.
        Dim served As Task = Task.Run(Sub()
                                          While http.IsListening
                                              Try
                                                  Dim ctx As HttpListenerContext = http.GetContext()
                                                  Dim b() As Byte = Text.Encoding.UTF8.GetBytes(Game(7))
                                                  ctx.Response.OutputStream.Write(b, 0, b.Length)
                                                  ctx.Response.Close()
                                              Catch ex As Exception
                                              End Try
                                          End While
                                      End Sub)
        ' The requested path is "/stats.xml", but any path would get the same reply.
        Dim sc As ucStatCrew = StartStats(ui, ucStatCrew.XMLSrcType.URL, "http://127.0.0.1:19430/stats.xml")
        Try
            WaitFor(Function() sc.SnapshotDataFieldValues().Contains("7"), 10)
            Assert.Equal({"7"}, sc.SnapshotDataFieldValues())
        Finally
            sc.StopTimer()
            http.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub ProgramLog_WritesMarkedLinesToItsFile()
        Dim sMark As String = Guid.NewGuid.ToString("N")
        ' True marks an error and False an information line. The first message carries its own
        ' CRLF, and the regex expects it right after the mark.
        Glob("LOG").AddMSG("fault " & sMark & vbCrLf, True)
        Glob("LOG").AddMSG("note " & sMark, False)
        ' The log file is under the local application data folder, in the program's own
        ' subfolders.
        Dim sLog As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "ObraVia", "Launchpad", "Log.txt")
        Dim sText As String = ""
        WaitFor(Function()
                    ' The file is opened with shared read/write and delete access, so this read
                    ' does not collide with the program keeping the log open.
                    Using fs As New FileStream(sLog, FileMode.Open, FileAccess.Read, FileShare.ReadWrite Or FileShare.Delete)
                        sText = New StreamReader(fs).ReadToEnd
                    End Using
                    ' The wait is on the second message, which is written after the first, so both
                    ' are in the file once it is there.
                    Return sText.Contains("note " & sMark)
                End Function)
        Assert.Matches("\[ERROR\] .* -> fault " & sMark & "\r\n", sText)
        Assert.Matches("\[INFO\] .* -> note " & sMark, sText)
    End Sub

    <Fact>
    Public Sub EventLogWriter_WritesAnEntryUnderItsSource()
        Dim sMark As String = Guid.NewGuid.ToString("N")
        ' Mono keeps no event log unless it is given a local store.
        Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", "local:" & Path.Combine(Path.GetTempPath(), "eventlog_" & sMark))
        Dim entries As List(Of Diagnostics.EventLogEntry)
        Try
            ' The module method is found and called by reflection with the message and True; the
            ' assertion below expects True to give an Error entry.
            GetType(frmUI).Assembly.GetType("IxmeVik.modEventLogWriter").GetMethod("glob_WriteSystemLog").Invoke(Nothing, {"event " & sMark, True})
            entries = New Diagnostics.EventLog("Application").Entries.Cast(Of Diagnostics.EventLogEntry)().ToList
        Finally
            Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", Nothing)
        End Try
        ' The entry is matched on message, on the program's source name and on the Error type, all
        ' together.
        Assert.Contains(entries, Function(en) en.Message = "event " & sMark AndAlso en.Source = "ObraVia LaunchPad" AndAlso en.EntryType = Diagnostics.EventLogEntryType.Error)
    End Sub

    ' Builds remote button 8 in diaRemoteBuilder (from its menu handler): the server chosen, its
    ' clips and surfaces requested from it, one of each picked, OK.
    Private Shared Function BuildRemoteButton(ByVal ui As frmUI) As List(Of String)
        ' iStep holds the dialog's progress: 0 waits for the content group to be enabled, 1 waits
        ' for clip.png in the media list, 2 waits for Main in the surface list. tClick times each
        ' request for the 5 s retry.
        Dim iStep As Integer = 0
        Dim tClick As Date
        Return ThroughDialog(ui, 8, "tsCreateRemote_Click",
                             Function(f)
                                 Dim lstMedia As ListBox = CType(Member(f, "lstMEDIA"), ListBox)
                                 Dim lstSurfaces As ListBox = CType(Member(f, "lstSURFACES"), ListBox)
                                 If iStep = 0 AndAlso CType(Member(f, "mygbox_CONTENT"), Control).Enabled Then
                                     ' The first and only server configured by the test is
                                     ' selected before media is requested.
                                     CType(Member(f, "lstPrimaryServers"), ListBox).SelectedIndex = 0
                                     CType(Member(f, "btnRequestMedia"), Button).PerformClick()
                                     tClick = Now
                                     iStep = 1
                                 ElseIf iStep = 1 AndAlso lstMedia.Items.Contains("clip.png") Then
                                     CType(Member(f, "btnRequestSurfaces"), Button).PerformClick()
                                     tClick = Now
                                     iStep = 2
                                 ElseIf iStep = 2 AndAlso lstSurfaces.Items.Contains("Main") Then
                                     lstMedia.SelectedItem = "clip.png"
                                     lstSurfaces.SelectedItem = "Main"
                                     ' Both lists get their selection before OK is clicked through
                                     ' Filled, which returns True and ends the retries.
                                     Return Filled(f, "btnOK")
                                 ElseIf iStep > 0 AndAlso (Now - tClick).TotalSeconds > 5 Then
                                     ' A request that came back empty (its reply timed out) is asked again.
                                     iStep -= 1
                                 End If
                                 Return False
                             End Function)
    End Function

    <Fact>
    Public Sub RemoteButton_BuiltInTheDialog_PlaysOnAnotherInstanceListeningOnThisMachine()
        Dim ui As frmUI = MainWindowWithButtons()
        ' The engine's transitions and curves, as Load reads them.
        Dim lTrans As List(Of String) = CType(Glob("glob_Transitions"), List(Of String))
        ' The engine returns its transitions and curves as comma-separated lists; they are loaded
        ' only when empty, so repeated tests do not add them twice.
        If lTrans.Count = 0 Then lTrans.AddRange(Engine().getAvailableTransitions().Split(","c))
        Dim lCurves As List(Of String) = CType(Glob("glob_EaseinCurves"), List(Of String))
        If lCurves.Count = 0 Then lCurves.AddRange(Engine().getAvailableEasingCurves().Split(","c))
        Dim sPeerMedia As String = Path.Combine(Path.GetTempPath(), "peer_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(sPeerMedia)
        ' The peer's media folder holds a one-byte clip.png; the listing only needs the name.
        File.WriteAllBytes(Path.Combine(sPeerMedia, "clip.png"), {0})
        Dim played As ucExternalCntrl_TCP.clsRemoteClipOption = Nothing
        Using peer As New ucExternalCntrl_TCP
            ' The peer gets its own handle so it can raise PlayVideoCommand on this thread.
            Dim hWnd As IntPtr = peer.Handle
            AddHandler peer.PlayVideoCommand, Sub(c) played = c
            peer.MediaDir = sPeerMedia
            peer.TCPPort = 18105
            peer.ServerListening = True
            ' RemoteTCPPort holds the port the program's clients use for its remote servers, so it
            ' has to match the peer's 18105.
            Glob("glob_ProgramSettings").RemoteTCPPort = "TCP:18105"
            Glob("glob_RemoteServersCollection").Servers = {New clsRemoteServerCollection.clsRemoteServer With {.ServerName = "Peer", .ServerIPAddress = "127.0.0.1"}}
            Dim clients As List(Of clsPersistantTCPClient) = CType(Glob("glob_lstRemoteServerTCPClients"), List(Of clsPersistantTCPClient))
            ' The shared client list is emptied so no clients from an earlier test are still
            ' connected.
            clients.Clear()
            Try
                Dim seen As List(Of String) = BuildRemoteButton(ui)
                Assert.Equal("diaRemoteBuilder:RemoteBuilder", seen(0))
                Dim btn As Object = Glob("glob_ButtonPage").MediaButtons(8)
                Assert.Equal(clsMediaButton.SRCTypes.RemoteClip, CType(btn.SRC_Type, clsMediaButton.SRCTypes))
                ' Remote_PrimaryIP holds the server's name, "Peer", not its address.
                Assert.Equal({"PLAY", "Peer", "clip.png", "Main"}, {btn.Remote_Command, btn.Remote_PrimaryIP, btn.SRC_Path, btn.Remote_SurfaceName})

                ' The button pressed: the program's clients to its remote servers carry it.
                Run(ui, "TCPClientList_Create")
                Run(ui, "TCPClientList_Connect")
                Run(ui, "PassButtonClick2Preview", 8, 0L)
                WaitFor(Function() played IsNot Nothing)
            Finally
                For Each c As clsPersistantTCPClient In clients
                    ' Each client is disconnected with a 2 s wait before the list is cleared and
                    ' the peer stops listening.
                    c.DisconnectFromServer(False, 2000)
                Next
                clients.Clear()
                peer.ServerListening = False
            End Try
        End Using
        ' The asserts run after the peer is disposed; played still holds the option captured by
        ' the handler.
        Assert.NotNull(played)
        Assert.EndsWith("clip.png", played.FilePath)
        Assert.Equal("Main", played.sTargetSurfaceName)
    End Sub

    ' A remote button that names its server, pressed before the program is connected to it, plays
    ' there once it is.
    <Fact>
    Public Sub RemoteButton_PressedBeforeItsServerIsConnected_PlaysThereOnceItIs()
        Dim ui As frmUI = MainWindowWithButtons()
        Dim sPeerMedia As String = Path.Combine(Path.GetTempPath(), "peer_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(sPeerMedia)
        File.WriteAllBytes(Path.Combine(sPeerMedia, "clip.png"), {0})
        Dim played As ucExternalCntrl_TCP.clsRemoteClipOption = Nothing
        Using peer As New ucExternalCntrl_TCP
            Dim hWnd As IntPtr = peer.Handle
            AddHandler peer.PlayVideoCommand, Sub(c) played = c
            peer.MediaDir = sPeerMedia
            peer.TCPPort = 18106
            peer.ServerListening = True
            Glob("glob_ProgramSettings").RemoteTCPPort = "TCP:18106"
            Glob("glob_RemoteServersCollection").Servers = {New clsRemoteServerCollection.clsRemoteServer With {.ServerName = "Peer", .ServerIPAddress = "127.0.0.1"}}
            Dim clients As List(Of clsPersistantTCPClient) = CType(Glob("glob_lstRemoteServerTCPClients"), List(Of clsPersistantTCPClient))
            clients.Clear()
            ' Button 9 is put in place directly as a remote clip for server "Peer", without the
            ' dialog.
            Glob("glob_ButtonAvailable", New clsMediaButton With {.ButtonItemNumber = 9, .SRC_Type = clsMediaButton.SRCTypes.RemoteClip, .Remote_Command = "PLAY", .Remote_PrimaryIP = "Peer", .SRC_Path = "clip.png", .Remote_SurfaceName = "Main"}, False)
            Try
                ' The first press comes while the client list is still empty.
                Run(ui, "PassButtonClick2Preview", 9, 0L)
                Run(ui, "TCPClientList_Create")
                Run(ui, "TCPClientList_Connect")
                ' The second press, once connected, is the one the wait below gives its 5 s to.
                Run(ui, "PassButtonClick2Preview", 9, 0L)
                WaitFor(Function() played IsNot Nothing)
            Finally
                For Each c As clsPersistantTCPClient In clients
                    c.DisconnectFromServer(False, 2000)
                Next
                clients.Clear()
                peer.ServerListening = False
            End Try
        End Using
        Assert.NotNull(played)
        Assert.Equal("Main", played.sTargetSurfaceName)
    End Sub

    <Fact>
    Public Sub RemoteButton_EditedAndSavedAgain_KeepsItsAutoClose()
        Dim ui As frmUI = MainWindowWithButtons()
        Dim lTrans As List(Of String) = CType(Glob("glob_Transitions"), List(Of String))
        If lTrans.Count = 0 Then lTrans.AddRange(Engine().getAvailableTransitions().Split(","c))
        Dim lCurves As List(Of String) = CType(Glob("glob_EaseinCurves"), List(Of String))
        If lCurves.Count = 0 Then lCurves.AddRange(Engine().getAvailableEasingCurves().Split(","c))
        Glob("glob_RemoteServersCollection").Servers = {New clsRemoteServerCollection.clsRemoteServer With {.ServerName = "Peer", .ServerIPAddress = "127.0.0.1"}}
        ' A saved remote clip button that leaves its clip open at the end.
        Dim btn As Object = Glob("glob_ButtonPage").MediaButtons(9)
        ' The button is changed in place on the page, with AutoCloseAtEnd False as the value to
        ' keep.
        btn.SRC_Type = clsMediaButton.SRCTypes.RemoteClip : btn.Remote_Command = "PLAY" : btn.Remote_PrimaryIP = "Peer"
        btn.SRC_Path = "clip.png" : btn.Remote_SurfaceName = "Main" : btn.AutoCloseAtEnd = False
        ' Opened for editing and saved again unchanged.
        ThroughDialog(ui, 9, "tsEditRemoteBtn_Click", Function(f) CType(Member(f, "mygbox_CONTENT"), Control).Enabled AndAlso Filled(f, "btnOK"))
        ' The button is read from the page again, because saving may have replaced the object held
        ' in btn.
        btn = Glob("glob_ButtonPage").MediaButtons(9)
        Assert.Equal({"PLAY", "clip.png", "Main"}, {btn.Remote_Command, btn.SRC_Path, btn.Remote_SurfaceName})
        Assert.False(CBool(btn.AutoCloseAtEnd))
    End Sub

    <Fact>
    Public Sub RemoteServerThatIsNotThere_ReportsAConnectError()
        Dim errors As New List(Of String)
        ' Nothing listens on 19403 in this test, so the connect has to fail.
        Dim c As New clsPersistantTCPClient With {.Server_IPAddress = "127.0.0.1", .Server_Port = 19403}
        AddHandler c.ConnectError, Sub(m) errors.Add(m)
        c.ConnectToServer(1000)
        c.DisconnectFromServer(False, 1000)
        ' One failed connect must raise ConnectError exactly once, even with the disconnect that
        ' follows.
        Assert.Single(errors)
    End Sub

    <Fact>
    Public Sub MediaButtonNetworkCommand_PauseBeyondTheIntegerRange_IsStillSaved()
        Dim ui As frmUI = MainWindowWithButtons()
        Dim bClicked As Boolean = False
        Dim seen As List(Of String) = ThroughDialog(ui, 8, "NetworkCommandToolStripMenuItem_Click",
                                                    Function(f)
                                                        ' bClicked lets Filled run only once; fill always
                                                        ' returns False, so the dialog is never marked done,
                                                        ' and seen.Take(3) ignores anything recorded after
                                                        ' the notice.
                                                        If Not bClicked Then bClicked = Filled(f, "btnSave", "rbtnUDP", "", "txtIP", "127.0.0.1", "txtIPPort", "18105", "txtHEX1", "47 4F", "txtPause", "99999999999")
                                                        Return False
                                                    End Function)
        ' 99999999999 has 11 digits and is larger than Integer.MaxValue, 2147483647, yet the
        ' command is still saved.
        Assert.Equal({"frmCreateExternalCMD:Create External CMD", "Form:Save as..", "diaMsgBox:Save Success"}, seen.Take(3))
        Assert.EndsWith("cmd8.ext", CStr(Glob("glob_ButtonPage").MediaButtons(8).SRC_Path))
    End Sub


    ' Starts stats parser #1 on a file on disk with these variables, paging 3 rows every 5 s.
    Private Shared Function StartStatsOn(ByVal ui As frmUI, ByVal sXml As String, ByVal vbls() As clsXPathDataSRC.clsXPathVBL) As ucStatCrew
        Dim sDef As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".def")
        ' The definition also sets the results table to 3 rows and a hold time of 5. Callers set
        ' LocalCopyName beforehand, because this function does not.
        Glob("SerializeXmlData", sDef, New clsXPathDataSRC With {.XPathVBL = vbls, .DefaultNumberOfRowsInResultsTable = 3, .DefaultHoldTimeRowsInResultsTable = 5})
        Dim rtd As Object = Glob("glob_RTDSettings")
        rtd.StatCrewXMLSrcType = ucStatCrew.XMLSrcType.MappedDrive
        rtd.StatCrewXMLPath = sXml
        rtd.StatCrewXPathDef = sDef
        rtd.StatCrewRefreshTimeInSeconds = "1"
        ' InitStatCrew also reloads the definition, which is how the last test loads a second one
        ' on the same control.
        Run(ui, "InitStatCrew")
        Return CType(Member(ui, "UcStatCrew1"), ucStatCrew)
    End Function

    ' Stops parser #1 and lets a parse still in flight end on this thread: its end is posted to this
    ' test's synchronization context, and a parse that never ends makes the parser drop every later one.
    Private Shared Sub StopStats(ByVal sc As ucStatCrew)
        sc.StopTimer()
        WaitFor(Function() Not CBool(Member(sc, "bBGWorkerRunning")), 10)
    End Sub

    <Fact>
    Public Sub StatsPlayer_WithAnApostropheInTheName_ReachesTheDataFields()
        Dim ui As frmUI = MainWindowWithHandle()
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Dim sXml As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".xml")
        ' The name is in double quotes because it contains an apostrophe.
        File.WriteAllText(sXml, "<game><player name=""O'Brien"" pts='12'/><player name='Smith' pts='7'/></game>")
        CType(Member(ui, "UcStatCrew1"), ucStatCrew).LocalCopyName = Guid.NewGuid.ToString("N") & ".xml"
        ' The <HOMEPLAYER> placeholder sits inside a single-quoted XPath literal while the chosen
        ' name carries an apostrophe; the test passes only when that player's 12 points are read.
        Dim sc As ucStatCrew = StartStatsOn(ui, sXml, {New clsXPathDataSRC.clsXPathVBL With {.VBLDesc = "Points", .VBLXPathSRC = "/game/player[@name='<HOMEPLAYER>']", .VBLXPathAttribute = "pts", .VBL_isPlayerStat = True}})
        Try
            ' The first parse has ended (a re-read asked for while it runs would lose to it).
            WaitFor(Function() File.Exists(sc.LocalCopyPath) AndAlso Not CBool(Member(sc, "bBGWorkerRunning")), 10)
            ' The operator picks the home player from the roster.
            sc.SetSelectedPlayerFromRoster(True, "O'Brien")
            WaitFor(Function() sc.SnapshotDataFieldValues().Contains("12"), 10)
            Assert.Equal({"12"}, sc.SnapshotDataFieldValues())
        Finally
            StopStats(sc)
        End Try
    End Sub

    ' The operator picks a home player written "Last,First [ID]": the headshot filed under the
    ' player's name is taken.
    <Fact>
    Public Sub StatsPlayer_NamedLastFirstWithItsIdAfter_GetsTheHeadshotUnderTheName()
        Dim ui As frmUI = MainWindowWithHandle()
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        ' The headshots folder is created under a fresh content folder, and MediaDir is set again
        ' to point at it.
        Dim sHeads As String = Path.Combine(NewContentDir(), "headshots", "home")
        Run(ui, "setMediaDir")
        Directory.CreateDirectory(sHeads)
        ' Two images are written, so picking the wrong one would fail the file-name check.
        For Each sPic As String In {"Other Player.png", "John Smith.png"}
            ButtonPageTests.BlankImage(Path.Combine("headshots", "home", sPic))
        Next
        Dim sXml As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".xml")
        File.WriteAllText(sXml, "<game><player name='Smith,John [23]' pts='12'/></game>")
        CType(Member(ui, "UcStatCrew1"), ucStatCrew).LocalCopyName = Guid.NewGuid.ToString("N") & ".xml"
        Dim sc As ucStatCrew = StartStatsOn(ui, sXml, {New clsXPathDataSRC.clsXPathVBL With {.VBLDesc = "Points", .VBLXPathSRC = "/game/player[@name='<HOMEPLAYER>']", .VBLXPathAttribute = "pts", .VBL_isPlayerStat = True}})
        Try
            WaitFor(Function() File.Exists(sc.LocalCopyPath) AndAlso Not CBool(Member(sc, "bBGWorkerRunning")), 10)
            ' The entry is written as "Last,First [ID]"; the expected headshot is named "First
            ' Last.png", without the ID.
            sc.SetSelectedPlayerFromRoster(True, "Smith,John [23]")
            Assert.Equal("John Smith.png", Path.GetFileName(sc.SelectedPlayer_Home_HeadShotImagePath))
        Finally
            StopStats(sc)
        End Try
    End Sub

    <Fact>
    Public Sub StatsDefinition_ReloadedWithFewerVariables_PagesNoOldResultColumn()
        Dim ui As frmUI = MainWindowWithHandle()
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Dim sXml As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".xml")
        ' At first the home score and two players' points are present.
        File.WriteAllText(sXml, "<game><team side='home' score='14'/><player pts='3'/><player pts='5'/></game>")
        CType(Member(ui, "UcStatCrew1"), ucStatCrew).LocalCopyName = Guid.NewGuid.ToString("N") & ".xml"
        Dim score As New clsXPathDataSRC.clsXPathVBL With {.VBLDesc = "Home Score", .VBLXPathSRC = "/game/team[@side='home']", .VBLXPathAttribute = "score"}
        ' The second variable is a column result over every player; it fills myResultColumns,
        ' which the block moves page through.
        Dim sc As ucStatCrew = StartStatsOn(ui, sXml, {score, New clsXPathDataSRC.clsXPathVBL With {.VBLDesc = "Points", .VBLXPathSRC = "/game/player", .VBLXPathAttribute = "pts", .VBL_isColumnResult = True}})
        Try
            ' The first parse has ended, so the reload's parse is not dropped.
            WaitFor(Function() Member(sc, "myResultColumns") IsNot Nothing AndAlso Not CBool(Member(sc, "bBGWorkerRunning")), 10)
            Assert.NotNull(Member(sc, "myResultColumns"))
            ' The table drops to one row, then to none: the column pages what is left, not the old rows.
            For Each sRows As String() In {({"<player pts='9'/>", "9"}), ({"", ""})}
                File.WriteAllText(sXml, "<game><team side='home' score='14'/>" & sRows(0) & "</game>")
                WaitFor(Function()
                            ' The block move is applied on each poll, so the column is paged again
                            ' after each new parse.
                            sc.ApplyResultsBlockMove()
                            Return sc.SnapshotDataFieldValues().SequenceEqual({"14", sRows(1)}) AndAlso Not CBool(Member(sc, "bBGWorkerRunning"))
                        End Function, 10)
                Assert.Equal({"14", sRows(1)}, sc.SnapshotDataFieldValues())
            Next
            ' The operator loads a definition with the home score alone; the block timer pages on.
            StartStatsOn(ui, sXml, {score})
            sc.ApplyResultsBlockMove()
            Assert.Single(sc.SnapshotDataFieldValues())
        Finally
            StopStats(sc)
        End Try
    End Sub

End Class
