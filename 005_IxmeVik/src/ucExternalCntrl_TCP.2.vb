Imports System.Net.Sockets
Imports System.ComponentModel
Imports System.Threading
Imports System.Text

''' <summary>
''' Runs a TCP command server inside a user control. A background worker polls the listener and
''' gives each accepted client its own worker, which reads ASCII text and passes it to
''' ProcessSetMessage. ProcessSetMessage cuts the text into '['…']' frames and uses each frame's
''' second byte to pick a GET, PLAY, STOP or SET handler. GET handlers build '*'-joined lists from
''' the media folders or the switcher settings. The other handlers parse '*'-separated fields into a
''' clsRemoteClipOption and raise a matching event through Invoke, so UI handlers run while the
''' socket worker waits. One shared reply string per read is sent back with a line feed.
''' </summary>
Public Class ucExternalCntrl_TCP
    ''' <summary>
    ''' STX and ETX hold the ASCII codes of '[' and ']'. These bytes open and close every command
    ''' frame, and both SplitMultipleComands and each parser search for them.
    ''' </summary>
    Private Const STX As Integer = 91
    Private Const ETX As Integer = 93
    Private Const ACK As Integer = 6
    Private Const NAK As Integer = 21
    ''' <summary>
    ''' 42 is the ASCII code of '*', the character every parser splits its fields on.
    ''' </summary>
    Private Const SEP As Integer = 42
    Private Const CR As Integer = 13

    ''' <summary>
    ''' A new listener is created on each Control_StartServer call. It binds every local address at
    ''' Setting_ListeningPort.
    ''' </summary>
    Private serverSocket As TcpListener
    ''' <summary>
    ''' Holds every accepted client that is still open. The accept thread adds to it, client threads
    ''' remove from it, and the accept loop closes them all on shutdown, so every access is under
    ''' SyncLock on this list.
    ''' </summary>
    Private clients As New List(Of TcpClient)
    ''' <summary>
    ''' Runs the accept loop. HandleClientCommunication also reads this worker's
    ''' CancellationPending, so cancelling it ends the client loops as well as the listener loop.
    ''' </summary>
    Private backgroundWorker As BackgroundWorker

    ''' <summary>
    ''' Read only by Control_StartServer. A new value set through TCPPort takes effect at the next
    ''' start, not on a listener that is already running.
    ''' </summary>
    Private Setting_ListeningPort As Integer = 1001
    ''' <summary>
    ''' Raised by BackgroundWorker_ProgressChanged with the text carried in a progress report.
    ''' </summary>
    Public Event DataReceived(ByVal sMessage As String)

    ''' <summary>
    ''' Root folder for media. GET and PLAY handlers add a trailing backslash through MediaDir when
    ''' it lacks one and resolve the Audio, Templates and PlayLists subfolders beneath it.
    ''' </summary>
    Private myMediaDir As String = ""
    ''' <summary>
    ''' Carries one parsed command to the UI handlers. Each parser fills only the fields its command
    ''' uses, so the rest keep the defaults below. No parser in this class assigns TransitionCurve
    ''' or TransitionDuration, so handlers receive 'InCubic' and 0.5 from these initialisers.
    ''' </summary>
    <Serializable()> _
    Public Class clsRemoteClipOption
        Public sTargetSurfaceName As String = "" 'the name of the DisplaySurface that should recieve the command
        Public FilePath As String = "" 'file path and name to the media file
        Public sCMD As String = "" 'required
        Public BGLayer As Boolean 'True=Background, False=Foreground
        Public AudioEnabled As Boolean 'True = audio should be silenced, False = sound will play normally
        Public Looping As Boolean  'If the media should loop
        Public TransitionName As String = "Crossfade" 'the name of the transition that should be used between the last clip that was on this template and this one
        Public TransitionCurve As String = "InCubic" '''the name of the transition curve that should be used for this clip.
        Public TransitionDuration As Double = 0.5 '''length of the transition should be, in SECONDS
        Public AutoStart As Boolean   '''determines if the media should automatically start when it is put on screen
        Public AutoClose As Boolean '''determines if the media should automatically stop when it has completed playing
        Public AutoRewind As Boolean '''determines if the media should automatically rewind when it has completed playing
        ''' <summary>
        ''' Set by the video parsers from one letter in the message: S gives 0, C gives 6 and Z
        ''' gives 7.
        ''' </summary>
        Public ResizeOption As Integer
        ''' <summary>
        ''' SET Variable and the master-playlist sync store the numeric text they receive here.
        ''' Commands that do not set it leave '1'.
        ''' </summary>
        Public TargetVariable As String = "1"
        Public VariableValue As String = ""
        Public VariableDescription As String = ""
        ''' <summary>
        ''' Stays _NONE unless a Q frame carries 1, 2 or 3.
        ''' </summary>
        Public BrightnessMode As BrightnessModes = BrightnessModes._NONE
        Public HeadShotName As String = ""
        Public HeadShotTeam As String = ""
        Public Hotkey As String = ""
        ''' <summary>
        ''' The values equal the digits a Q frame sends, so '2' selects _NightTime, whose value is
        ''' 2.
        ''' </summary>
        Public Enum BrightnessModes
            _NONE = 0
            _Daytime = 1
            _NightTime = 2
            _BlackOut = 3
        End Enum
    End Class

    ''' <summary>
    ''' Binds the listener first, then starts the accept loop on a new BackgroundWorker. A bind
    ''' failure, such as the port already being in use, is logged, and the method returns before any
    ''' worker is created. The worker field is replaced on every call, and client loops read that
    ''' field for cancellation.
    ''' </summary>
    Public Sub Control_StartServer()

        'Setup the listener
        Dim bAnErrorOccured As Boolean = False
        Dim sMsg As String = ""
        Try
            ' IPAddress.Any accepts connections arriving on any local interface.
            serverSocket = New TcpListener(System.Net.IPAddress.Any, Setting_ListeningPort)
            serverSocket.Start()
        Catch ex As Exception
            ' Copies the exception text so the log line below can include it.
            If ex.Message IsNot Nothing Then
                sMsg = ex.Message
            End If
            bAnErrorOccured = True
        End Try
        If bAnErrorOccured Then
            LOG.AddMSG("Control_StartServer " & sMsg, True)
            Exit Sub
        End If
        backgroundWorker = New System.ComponentModel.BackgroundWorker()
        ' Progress reporting is switched on so that ReportProgress calls reach
        ' BackgroundWorker_ProgressChanged, which raises DataReceived.
        backgroundWorker.WorkerReportsProgress = True
        ' Needed so CancelAsync in Control_StopServer sets CancellationPending instead of
        ' throwing.
        backgroundWorker.WorkerSupportsCancellation = True

        ' HandleClientConnections runs on a thread-pool thread, so the UI thread is not blocked by
        ' the accept loop.
        AddHandler backgroundWorker.DoWork, AddressOf HandleClientConnections
        AddHandler backgroundWorker.ProgressChanged, AddressOf BackgroundWorker_ProgressChanged

        Try
            backgroundWorker.RunWorkerAsync()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Requests cancellation first and then stops the listener. The accept loop sees
    ''' CancellationPending within about 10 ms and closes every client, which makes their blocked
    ''' reads fail and ends their loops. Exceptions are swallowed, including the one raised when
    ''' stop is called before any start has created the fields.
    ''' </summary>
    Public Sub Control_StopServer()
        Try
            backgroundWorker.CancelAsync()
            serverSocket.Stop()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Polls for connections instead of blocking in AcceptTcpClient, so the loop can check
    ''' CancellationPending between polls. Each accepted client is recorded in clients and handed to
    ''' its own BackgroundWorker running HandleClientCommunication. That lets several clients be
    ''' served at the same time.
    ''' </summary>
    Private Sub HandleClientConnections(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        While Not backgroundWorker.CancellationPending
            Try
                ' Pending is true only when a connection is already queued, so AcceptTcpClient
                ' below returns at once. After Control_StopServer stops the listener, Pending
                ' throws. The Catch swallows that, and the loop ends on the cancel flag.
                If serverSocket.Pending() Then
                    Dim client As TcpClient = serverSocket.AcceptTcpClient()
                    SyncLock clients
                        clients.Add(client)
                    End SyncLock

                    ' The per-client worker is not stored anywhere. It ends when its read loop
                    ' ends, and its argument is the accepted TcpClient.
                    Dim bgClientHandler As New BackgroundWorker()
                    AddHandler bgClientHandler.DoWork, AddressOf HandleClientCommunication
                    bgClientHandler.RunWorkerAsync(client)
                End If
            Catch ex As Exception
            End Try

            ' The 10 ms pause keeps the poll from spinning a core while still picking up new
            ' clients quickly.
            Thread.Sleep(10)
        End While

        ' Runs once cancellation is seen. Closing every client here makes pending Read calls in
        ' the client workers throw, which ends those loops too.
        Try
            SyncLock clients
                For Each client As TcpClient In clients
                    client.Close()
                Next
            End SyncLock
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Serves one client. Each Read is treated as a complete batch of commands: it is decoded as
    ''' ASCII, passed to ProcessSetMessage, and answered with the reply text plus a line feed. A
    ''' frame must therefore arrive within a single Read, because the splitter drops any frame cut
    ''' off at the end of a read. The loop ends on a zero-byte read, on any exception, or when the
    ''' accept worker is cancelled.
    ''' </summary>
    Private Sub HandleClientCommunication(sender As Object, e As DoWorkEventArgs)
        Dim client As TcpClient = DirectCast(e.Argument, TcpClient)
        Dim networkStream As NetworkStream = Nothing

        Try
            ' If the stream cannot be obtained the method returns at once. The client then stays
            ' in clients until the accept loop closes it on shutdown.
            networkStream = client.GetStream()
        Catch ex As Exception
            networkStream = Nothing
        End Try
        If networkStream Is Nothing Then
            Exit Sub
        End If
        ' VB array bounds are inclusive, so this buffer holds ReceiveBufferSize + 1 bytes. Read
        ' asks for at most ReceiveBufferSize bytes, which always fits.
        Dim buffer(client.ReceiveBufferSize) As Byte
        Dim bytesRead As Integer
        Dim bDisconnected As Boolean

        ' Checks the accept worker's flag rather than its own, so Control_StopServer ends every
        ' client loop.
        While (Not backgroundWorker.CancellationPending) And (Not bDisconnected)
            Try
                bytesRead = networkStream.Read(buffer, 0, client.ReceiveBufferSize)
                'bytesRead can be 0 when the remote has initiated a shutdown.
                If bytesRead = 0 Then
                    bDisconnected = True
                    Exit Try
                End If
                ' Only the bytesRead bytes just received are decoded. Under ASCII, any byte above
                ' 127 becomes '?'.
                Dim message As String = Encoding.ASCII.GetString(buffer, 0, bytesRead)
                ' Messages containing 'heartbeat' in any case are kept out of the log, but they
                ' are still parsed and answered like any other text.
                If Not message.ToLower.Contains("heartbeat") Then
                    LOG.AddMSG("TCP Message " & message, False)
                End If
                Dim sReply As String = ""
                ' Re-encoding gives ProcessSetMessage the byte form it scans for '[' and ']'. For
                ' plain ASCII input the bytes are the same as those received.
                Dim bMsg() As Byte = Encoding.ASCII.GetBytes(message)
                ProcessSetMessage(bMsg, sReply)
                ' A reply is sent for every read, even when no frame matched. In that case the
                ' client receives only a line feed.
                Dim msg2Send() As Byte = Encoding.ASCII.GetBytes(sReply & vbLf)
                networkStream.Write(msg2Send, 0, msg2Send.Length)
            Catch ex As Exception
                ' Any read or write failure ends this client's loop. This includes the client
                ' being closed by the accept loop during shutdown.
                bDisconnected = True
            End Try

            Thread.Sleep(10)
        End While

        ' The close and the removal share one Try. The lock keeps the removal from running while
        ' the accept loop is closing every client.
        Try
            client.Close()
            SyncLock clients
                clients.Remove(client)
            End SyncLock
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Passes the UserState of a progress report on as the DataReceived text. Handlers receive it
    ''' on whatever thread the BackgroundWorker raised ProgressChanged on.
    ''' </summary>
    Public Sub BackgroundWorker_ProgressChanged(sender As Object, e As ProgressChangedEventArgs)
        'Message recieved from asynchronous thread
        Dim sMsg As String = CStr(e.UserState)
        RaiseEvent DataReceived(sMsg)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Setting this does not check the folder. The GET and PLAY handlers write it back with a
    ''' trailing backslash when it lacks one.
    ''' </summary>
    Public Property MediaDir As String
        Get
            Return myMediaDir
        End Get
        Set(value As String)
            myMediaDir = value
        End Set
    End Property
    ''' <summary>
    ''' Read by Control_StartServer only, so a new value applies at the next start.
    ''' </summary>
    Public Property TCPPort As Integer
        Get
            Return Setting_ListeningPort
        End Get
        Set(value As Integer)
            Setting_ListeningPort = value
        End Set
    End Property
    ''' <summary>
    ''' Mirrors the last value assigned to ServerListening, not whether the listener actually bound.
    ''' </summary>
    Private IAmListening As Boolean

    ''' <summary>
    ''' Every assignment triggers a start (True) or a stop (False), even when the value has not
    ''' changed.
    ''' </summary>
    Public Property ServerListening As Boolean
        Get
            Return IAmListening
        End Get
        Set(value As Boolean)
            IAmListening = value
            If IAmListening Then
                Control_StartServer()
            Else
                Control_StopServer()
            End If
        End Set
    End Property

    Public Event PlayVideoCommand(ByVal cls As clsRemoteClipOption)
    Delegate Sub dPlayVideoCommand(ByVal cls As clsRemoteClipOption)
    ''' <summary>
    ''' Raises PlayVideoCommand on the control's UI thread. When called from a socket worker,
    ''' InvokeRequired is true, and Invoke re-enters this method on the UI thread and blocks until
    ''' the handlers return. The reply is therefore sent only after they finish. Each call/called
    ''' method below follows this same pattern for its own event.
    ''' </summary>
    Public Sub calldPlayVideoCommand(ByVal cls As clsRemoteClipOption)
        If Me.InvokeRequired Then
            Me.Invoke(New dPlayVideoCommand(AddressOf calldPlayVideoCommand), New Object() {cls})
            Exit Sub
        End If
        RaiseEvent PlayVideoCommand(cls)
    End Sub
    ''' <summary>
    ''' Raised for '9' frames. These name only a surface and a layer, so FilePath stays empty.
    ''' </summary>
    Public Event PlayPreLoadedVideoCommand(ByVal cls As clsRemoteClipOption)
    Delegate Sub dPlayPreLoadedVideoCommand(ByVal cls As clsRemoteClipOption)
    Public Sub calldPlayPreLoadedVideoCommand(ByVal cls As clsRemoteClipOption)
        If Me.InvokeRequired Then
            Me.Invoke(New dPlayPreLoadedVideoCommand(AddressOf calldPlayPreLoadedVideoCommand), New Object() {cls})
            Exit Sub
        End If
        RaiseEvent PlayPreLoadedVideoCommand(cls)
    End Sub

    ''' <summary>
    ''' Raised for '1' frames. FilePath points to a .tmp file under MediaDir\Templates, and
    ''' AutoStart is set.
    ''' </summary>
    Public Event PlayBugCommand(ByVal cls As clsRemoteClipOption)
    Delegate Sub dPlayBugCommand(ByVal cls As clsRemoteClipOption)
    Public Sub calldPlayBugCommand(ByVal cls As clsRemoteClipOption)
        If Me.InvokeRequired Then
            Me.Invoke(New dPlayBugCommand(AddressOf calldPlayBugCommand), New Object() {cls})
            Exit Sub
        End If
        RaiseEvent PlayBugCommand(cls)
    End Sub

    ''' <summary>
    ''' Raised for '2' frames. Here TransitionName carries the fade flag 'T' or 'F' rather than a
    ''' transition name, and FilePath is an .mp3 or .wav under Audio.
    ''' </summary>
    Public Event PlayAudioCommand(ByVal cls As clsRemoteClipOption)
    Delegate Sub dPlayAudioCommand(ByVal cls As clsRemoteClipOption)
    Public Sub calldPlayAudioCommand(ByVal cls As clsRemoteClipOption)
        If Me.InvokeRequired Then
            Me.Invoke(New dPlayAudioCommand(AddressOf calldPlayAudioCommand), New Object() {cls})
            Exit Sub
        End If
        RaiseEvent PlayAudioCommand(cls)
    End Sub

    ''' <summary>
    ''' Carries TargetVariable, VariableValue and VariableDescription from a 'P' frame.
    ''' </summary>
    Public Event SetVBLCommand(ByVal cls As clsRemoteClipOption)
    Delegate Sub dSetVBLCommand(ByVal cls As clsRemoteClipOption)
    Public Sub calldSetVBLCommand(ByVal cls As clsRemoteClipOption)
        If Me.InvokeRequired Then
            Me.Invoke(New dSetVBLCommand(AddressOf calldSetVBLCommand), New Object() {cls})
            Exit Sub
        End If
        RaiseEvent SetVBLCommand(cls)
    End Sub


    ''' <summary>
    ''' Only sTargetSurfaceName is set. It holds the whole untrimmed payload of a 'T' frame.
    ''' </summary>
    Public Event SetLiveVideoCommand(ByVal cls As clsRemoteClipOption)
    Delegate Sub dSetLiveVideoCommand(ByVal cls As clsRemoteClipOption)
    Public Sub calldSetLiveVideoCommand(ByVal cls As clsRemoteClipOption)
        If Me.InvokeRequired Then
            Me.Invoke(New dSetLiveVideoCommand(AddressOf calldSetLiveVideoCommand), New Object() {cls})
            Exit Sub
        End If
        RaiseEvent SetLiveVideoCommand(cls)
    End Sub

    ''' <summary>
    ''' sTargetSurfaceName holds the switcher position 1-6 as text, and TransitionName holds the
    ''' transition chosen for it.
    ''' </summary>
    Public Event SetSwitcherInput(ByVal cls As clsRemoteClipOption)
    Delegate Sub dSetSwitcherInput(ByVal cls As clsRemoteClipOption)
    Public Sub calldSetSwitcherInput(ByVal cls As clsRemoteClipOption)
        If Me.InvokeRequired Then
            Me.Invoke(New dSetSwitcherInput(AddressOf calldSetSwitcherInput), New Object() {cls})
            Exit Sub
        End If
        RaiseEvent SetSwitcherInput(cls)
    End Sub


    ''' <summary>
    ''' The event is named SetBrightCommand, but its raising method is calldSetBrightnessCommand. It
    ''' is raised only for brightness modes 1 to 3.
    ''' </summary>
    Public Event SetBrightCommand(ByVal cls As clsRemoteClipOption)
    Delegate Sub dSetBrightCommand(ByVal cls As clsRemoteClipOption)
    Public Sub calldSetBrightnessCommand(ByVal cls As clsRemoteClipOption)
        If Me.InvokeRequired Then
            Me.Invoke(New dSetBrightCommand(AddressOf calldSetBrightnessCommand), New Object() {cls})
            Exit Sub
        End If
        RaiseEvent SetBrightCommand(cls)
    End Sub

    ''' <summary>
    ''' Carries HeadShotTeam ('H' or 'G') and HeadShotName from an 'R' frame.
    ''' </summary>
    Public Event SetStatsPlayerCommand(ByVal cls As clsRemoteClipOption)
    Delegate Sub dSetStatsPlayerCommand(ByVal cls As clsRemoteClipOption)
    Public Sub calledSetStatsPlayerCommand(ByVal cls As clsRemoteClipOption)
        If Me.InvokeRequired Then
            Me.Invoke(New dSetStatsPlayerCommand(AddressOf calledSetStatsPlayerCommand), New Object() {cls})
            Exit Sub
        End If
        RaiseEvent SetStatsPlayerCommand(cls)
    End Sub


    ''' <summary>
    ''' Hotkey holds one upper-cased character. It comes either from an 'S' frame or from a GPI
    ''' message turned into one.
    ''' </summary>
    Public Event SetHotkeyCommand(ByVal cls As clsRemoteClipOption)
    Delegate Sub dSetHotkeyCommand(ByVal cls As clsRemoteClipOption)
    Public Sub calledSetHotkeyCommand(ByVal cls As clsRemoteClipOption)
        If Me.InvokeRequired Then
            Me.Invoke(New dSetHotkeyCommand(AddressOf calledSetHotkeyCommand), New Object() {cls})
            Exit Sub
        End If
        RaiseEvent SetHotkeyCommand(cls)
    End Sub


    ''' <summary>
    ''' Passes a plain Integer instead of clsRemoteClipOption, so the Invoke argument array boxes
    ''' the parser index.
    ''' </summary>
    Public Event SetForceXMLRefreshCommand(ByVal ParserIndex As Integer)
    Delegate Sub dSetForceXMLRefreshCommand(ByVal ParserIndex As Integer)
    Public Sub calledForceXMLRefreshCommand(ByVal ParserIndex As Integer)
        If Me.InvokeRequired Then
            Me.Invoke(New dSetForceXMLRefreshCommand(AddressOf calledForceXMLRefreshCommand), New Object() {ParserIndex})
            Exit Sub
        End If
        RaiseEvent SetForceXMLRefreshCommand(ParserIndex)
    End Sub


    ''' <summary>
    ''' FilePath is a .plV playlist under MediaDir\PlayLists.
    ''' </summary>
    Public Event PlayVideoPlaylistCommand(ByVal cls As clsRemoteClipOption)
    Delegate Sub dPlayVideoPlaylistCommand(ByVal cls As clsRemoteClipOption)
    Public Sub call_dPlayVideoPlaylistCommand(ByVal cls As clsRemoteClipOption)
        If Me.InvokeRequired Then
            Me.Invoke(New dPlayVideoPlaylistCommand(AddressOf call_dPlayVideoPlaylistCommand), New Object() {cls})
            Exit Sub
        End If
        RaiseEvent PlayVideoPlaylistCommand(cls)
    End Sub

    ''' <summary>
    ''' FilePath is a .plB playlist under MediaDir\PlayLists.
    ''' </summary>
    Public Event PlayBugPlaylistCommand(ByVal cls As clsRemoteClipOption)
    Delegate Sub dPlayBugPlaylistCommand(ByVal cls As clsRemoteClipOption)
    Public Sub call_dPlayBugPlaylistCommand(ByVal cls As clsRemoteClipOption)
        If Me.InvokeRequired Then
            Me.Invoke(New dPlayBugPlaylistCommand(AddressOf call_dPlayBugPlaylistCommand), New Object() {cls})
            Exit Sub
        End If
        RaiseEvent PlayBugPlaylistCommand(cls)
    End Sub

    ''' <summary>
    ''' FilePath is a .plA playlist under MediaDir\PlayLists. Only Looping is set besides it.
    ''' </summary>
    Public Event PlayAudioPlaylistCommand(ByVal cls As clsRemoteClipOption)
    Delegate Sub dPlayAudioPlaylistCommand(ByVal cls As clsRemoteClipOption)
    Public Sub call_dPlayAudioPlaylistCommand(ByVal cls As clsRemoteClipOption)
        If Me.InvokeRequired Then
            Me.Invoke(New dPlayAudioPlaylistCommand(AddressOf call_dPlayAudioPlaylistCommand), New Object() {cls})
            Exit Sub
        End If
        RaiseEvent PlayAudioPlaylistCommand(cls)
    End Sub

    ''' <summary>
    ''' Carries BGLayer, the upper-cased surface field and the numeric TargetVariable from an '@'
    ''' frame.
    ''' </summary>
    Public Event Play_MasterPlayListSync(ByVal cls As clsRemoteClipOption)
    Delegate Sub dPlay_MasterPlayListSync(ByVal cls As clsRemoteClipOption)
    Public Sub call_dPlay_MasterPlayListSync(ByVal cls As clsRemoteClipOption)
        If Me.InvokeRequired Then
            Me.Invoke(New dPlay_MasterPlayListSync(AddressOf call_dPlay_MasterPlayListSync), New Object() {cls})
            Exit Sub
        End If
        RaiseEvent Play_MasterPlayListSync(cls)
    End Sub

    ''' <summary>
    ''' Raised for 'W' frames with a surface and a strict BG/FG layer.
    ''' </summary>
    Public Event PauseVideoCommand(ByVal cls As clsRemoteClipOption)
    Delegate Sub dPauseVideoCommand(ByVal cls As clsRemoteClipOption)
    Public Sub calldPauseVideoCommand(ByVal cls As clsRemoteClipOption)
        If Me.InvokeRequired Then
            Me.Invoke(New dPauseVideoCommand(AddressOf calldPauseVideoCommand), New Object() {cls})
            Exit Sub
        End If
        RaiseEvent PauseVideoCommand(cls)
    End Sub


    ''' <summary>
    ''' Raised for '6' frames and by ProcessSTOP_ALL.
    ''' </summary>
    Public Event StopVideoCommand(ByVal cls As clsRemoteClipOption)
    Delegate Sub dStopVideoCommand(ByVal cls As clsRemoteClipOption)
    Public Sub calldStopVideoCommand(ByVal cls As clsRemoteClipOption)
        If Me.InvokeRequired Then
            Me.Invoke(New dStopVideoCommand(AddressOf calldStopVideoCommand), New Object() {cls})
            Exit Sub
        End If
        RaiseEvent StopVideoCommand(cls)
    End Sub

    ''' <summary>
    ''' Raised for '7' frames with a surface and a strict BG/FG layer.
    ''' </summary>
    Public Event StopBugCommand(ByVal cls As clsRemoteClipOption)
    Delegate Sub dStopBugCommand(ByVal cls As clsRemoteClipOption)
    Public Sub calldStopBugCommand(ByVal cls As clsRemoteClipOption)
        If Me.InvokeRequired Then
            Me.Invoke(New dStopBugCommand(AddressOf calldStopBugCommand), New Object() {cls})
            Exit Sub
        End If
        RaiseEvent StopBugCommand(cls)
    End Sub


    ''' <summary>
    ''' Takes no argument, because an '8' frame carries nothing to pass.
    ''' </summary>
    Public Event StopAudioCommand()
    Delegate Sub dStopAudioCommand()
    Public Sub calldStopAudioCommand()
        If Me.InvokeRequired Then
            ' No argument array is passed, because the delegate has no parameters.
            Me.Invoke(New dStopAudioCommand(AddressOf calldStopAudioCommand))
            Exit Sub
        End If
        RaiseEvent StopAudioCommand()
    End Sub

#Region "GET Commands"
    ''' <summary>
    ''' Joins the DisplayName of each non-Nothing entry in Displays with '*', so names Main and Side
    ''' give 'Main*Side'. Returns False with 'No Surfaces' when Displays is Nothing, empty, or
    ''' yields only blank names. Unlike the other GET handlers, it assigns sReply instead of
    ''' appending to it.
    ''' </summary>
    Private Function GET_Surfaces(ByRef sReply As String) As Boolean
        Dim msg As String = ""
        Dim Result As Boolean
        If Displays IsNot Nothing Then
            If Displays.Length > 0 Then
                Dim T As Integer
                For T = 0 To Displays.Length - 1
                    If Displays(T) IsNot Nothing Then
                        Dim tmp As String = Displays(T).DisplayName
                        ' The separator follows every index except the last one.
                        If T <> Displays.Length - 1 Then
                            msg &= tmp & "*"
                        Else
                            msg &= tmp
                        End If
                    End If
                Next
                If msg.Trim <> "" Then
                    sReply = msg
                    Result = True
                Else
                    sReply = "No Surfaces"
                    Result = False
                End If
            Else
                sReply = "No Surfaces"
                Result = False
            End If
        Else
            sReply = "No Surfaces"
            Result = False
        End If
        Return Result
    End Function
    ''' <summary>
    ''' Lists the names of video and image files directly in MediaDir. The names are sorted, joined
    ''' with '*' and appended to sReply. Returns True when names were found and False with
    ''' 'Directory Does Not Exist' when the folder is missing. When no files match, it sets 'No
    ''' Files' and falls to the end of the function, where VB returns the default False.
    ''' </summary>
    Private Function GET_ImagesAndVideos(ByRef sReply As String) As Boolean
        ' Writes the normalised path back through the property, so MediaDir keeps the backslash
        ' for later calls.
        If MediaDir.EndsWith("\") = False Then
            MediaDir = MediaDir & "\"
        End If
        ' This local shadows the myMediaDir field. MediaDir below still reads the field through
        ' the property.
        Dim myMediaDir As System.IO.DirectoryInfo = Nothing
        Try
            myMediaDir = New System.IO.DirectoryInfo(MediaDir)
        Catch ex As Exception
            myMediaDir = Nothing
        End Try
        If myMediaDir Is Nothing Then
            Return False
        End If
        If System.IO.Directory.Exists(MediaDir) Then
            ' Each pattern is queried separately, and the matches from all of them are gathered
            ' into one list before sorting.
            Dim wildCardFilter() As String = {"*.avi", "*.wmv", "*.mpg", "*.mov", "*.mp4", "*.bmp*", "*.jpg", "*.png", "*.mkv"}

            Dim sWldCrd As String
            Dim MediaFiles As New List(Of String)
            For Each sWldCrd In wildCardFilter
                If Not sWldCrd Is Nothing Then
                    'get all the files(only) that are in the source directory.
                    Dim Files() As System.IO.FileInfo = Nothing
                    Try
                        ' TopDirectoryOnly keeps subfolders such as Audio, Templates and PlayLists
                        ' out of this list.
                        Files = myMediaDir.GetFiles(sWldCrd, System.IO.SearchOption.TopDirectoryOnly)
                    Catch ex As Exception
                        ' A pattern whose query fails is skipped. The other patterns still
                        ' contribute their names.
                        Files = Nothing
                    End Try
                    If Files IsNot Nothing Then
                        Dim fileInfo As System.IO.FileInfo = Nothing
                        For Each fileInfo In Files
                            If Not fileInfo Is Nothing Then
                                MediaFiles.Add(fileInfo.Name)
                            End If
                        Next
                    End If
                End If
            Next
            If MediaFiles.Count > 0 Then
                Try
                    ' Uses the default string comparer, so the order is culture-aware
                    ' alphabetical: files 'b.mp4' and 'A.jpg' come out as 'A.jpg*b.mp4'.
                    MediaFiles.Sort()
                Catch ex As Exception
                End Try
                Dim T As Integer
                For T = 0 To MediaFiles.Count - 1
                    If MediaFiles.Item(T).Trim <> "" Then
                        If T <> MediaFiles.Count - 1 Then
                            ' Appends with &=, so the list follows whatever the shared reply
                            ' already held from earlier frames in the same batch.
                            sReply &= MediaFiles.Item(T).Trim & "*"
                        Else
                            sReply &= MediaFiles.Item(T).Trim
                        End If
                    End If
                Next
                Return True
            Else
                ' There is no return here. After the If, VB returns False, the default value of a
                ' Boolean Function.
                sReply = "No Files" & vbNewLine
            End If
        Else
            sReply = "Directory Does Not Exist" & vbNewLine
            Return False
        End If
    End Function
    ''' <summary>
    ''' Lists *.tmp template names in MediaDir\Templates, sorted and '*'-joined onto sReply.
    ''' Existence is checked on MediaDir, not on Templates. When Templates is missing, GetFiles
    ''' throws, Files stays Nothing, and the result is 'No Files' with False.
    ''' </summary>
    Private Function GET_BugList(ByRef sReply As String) As Boolean
        If MediaDir.EndsWith("\") = False Then
            MediaDir = MediaDir & "\"
        End If
        Dim myBugDir As System.IO.DirectoryInfo = Nothing
        Try
            myBugDir = New System.IO.DirectoryInfo(MediaDir & "Templates\")
        Catch ex As Exception
            myBugDir = Nothing
        End Try
        If myBugDir Is Nothing Then
            Return False
        End If
        If System.IO.Directory.Exists(MediaDir) Then

            Dim MediaFiles As New List(Of String)
            Dim Files() As System.IO.FileInfo = Nothing
            Try
                ' The one pattern covers template files in any letter case, because Windows
                ' pattern matching ignores case.
                Files = myBugDir.GetFiles("*.tmp", System.IO.SearchOption.TopDirectoryOnly)
            Catch ex As Exception
                Files = Nothing
            End Try
            If Files IsNot Nothing Then
                Dim fileInfo As System.IO.FileInfo = Nothing
                For Each fileInfo In Files
                    If Not fileInfo Is Nothing Then
                        MediaFiles.Add(fileInfo.Name)
                    End If
                Next
            End If
            If MediaFiles.Count > 0 Then
                Try
                    MediaFiles.Sort()
                Catch ex As Exception
                End Try
                Dim T As Integer
                For T = 0 To MediaFiles.Count - 1
                    If MediaFiles.Item(T).Trim <> "" Then
                        If T <> MediaFiles.Count - 1 Then
                            sReply &= MediaFiles.Item(T).Trim & "*"
                        Else
                            sReply &= MediaFiles.Item(T).Trim
                        End If
                    End If
                Next
                Return True
            Else
                sReply = "No Files" & vbNewLine
            End If
        Else
            sReply = "Directory Does Not Exist" & vbNewLine
            Return False
        End If
    End Function
    ''' <summary>
    ''' Lists .mp3 and .wav names in MediaDir\Audio, sorted and '*'-joined onto sReply. Unlike the
    ''' media list, a pattern whose GetFiles call fails makes the function return False at once,
    ''' leaving sReply as it was.
    ''' </summary>
    Private Function GET_AudioList(ByRef sReply As String) As Boolean
        If MediaDir.EndsWith("\") = False Then
            MediaDir = MediaDir & "\"
        End If
        Dim myMediaDir As System.IO.DirectoryInfo = Nothing
        Try
            myMediaDir = New System.IO.DirectoryInfo(MediaDir & "Audio\")
        Catch ex As Exception
            myMediaDir = Nothing
        End Try
        If myMediaDir Is Nothing Then
            Return False
        End If
        ' This check is on the Audio subfolder itself, so a missing Audio folder gives 'Directory
        ' Does Not Exist'.
        If System.IO.Directory.Exists(MediaDir & "Audio\") Then
            Dim wildCardFilter() As String = {"*.mp3", "*.wav"}

            Dim sWldCrd As String = String.Empty
            Dim MediaFiles As New List(Of String)
            For Each sWldCrd In wildCardFilter
                If Not sWldCrd Is Nothing Then
                    'get all the files(only) that are in the source directory.
                    Dim Files() As System.IO.FileInfo = Nothing
                    Try
                        Files = myMediaDir.GetFiles(sWldCrd, System.IO.SearchOption.TopDirectoryOnly)
                    Catch ex As Exception
                        Files = Nothing
                    End Try
                    If Files Is Nothing Then
                        Return False
                    End If
                    If Files IsNot Nothing Then
                        Dim fileInfo As System.IO.FileInfo = Nothing
                        For Each fileInfo In Files
                            If Not fileInfo Is Nothing Then
                                MediaFiles.Add(fileInfo.Name)
                            End If
                        Next
                    End If
                End If
            Next
            If MediaFiles.Count > 0 Then
                Try
                    MediaFiles.Sort()
                Catch ex As Exception
                End Try
                Dim T As Integer
                For T = 0 To MediaFiles.Count - 1
                    If MediaFiles.Item(T).Trim <> "" Then
                        If T <> MediaFiles.Count - 1 Then
                            sReply &= MediaFiles.Item(T).Trim & "*"
                        Else
                            sReply &= MediaFiles.Item(T).Trim
                        End If
                    End If
                Next
                Return True
            Else
                sReply = "No Files" & vbNewLine
            End If
        Else
            sReply = "Directory Does Not Exist" & vbNewLine
            Return False
        End If
    End Function
    ''' <summary>
    ''' Lists *.plA playlist names in MediaDir\PlayLists. The existence check is on MediaDir, so a
    ''' missing PlayLists folder makes GetFiles throw and ends as 'No Files' with False.
    ''' </summary>
    Private Function GET_AudioPlayList(ByRef sReply As String) As Boolean
        If MediaDir.EndsWith("\") = False Then
            MediaDir = MediaDir & "\"
        End If
        Dim myMediaDir As System.IO.DirectoryInfo = Nothing
        Try
            myMediaDir = New System.IO.DirectoryInfo(MediaDir & "PlayLists\")
        Catch ex As Exception
            myMediaDir = Nothing
        End Try
        If myMediaDir Is Nothing Then
            Return False
        End If
        If System.IO.Directory.Exists(MediaDir) Then
            Dim wildCardFilter() As String = {"*.plA"}

            Dim sWldCrd As String
            Dim MediaFiles As New List(Of String)
            For Each sWldCrd In wildCardFilter
                If Not sWldCrd Is Nothing Then
                    'get all the files(only) that are in the source directory.
                    Dim Files() As System.IO.FileInfo = Nothing
                    Try
                        Files = myMediaDir.GetFiles(sWldCrd, System.IO.SearchOption.TopDirectoryOnly)
                    Catch ex As Exception
                        Files = Nothing
                    End Try
                    If Files IsNot Nothing Then
                        Dim fileInfo As System.IO.FileInfo = Nothing
                        For Each fileInfo In Files
                            If Not fileInfo Is Nothing Then
                                MediaFiles.Add(fileInfo.Name)
                            End If
                        Next
                    End If
                End If
            Next
            If MediaFiles.Count > 0 Then
                Try
                    MediaFiles.Sort()
                Catch ex As Exception
                End Try
                Dim T As Integer
                For T = 0 To MediaFiles.Count - 1
                    If MediaFiles.Item(T).Trim <> "" Then
                        If T <> MediaFiles.Count - 1 Then
                            sReply &= MediaFiles.Item(T).Trim & "*"
                        Else
                            sReply &= MediaFiles.Item(T).Trim
                        End If
                    End If
                Next
                Return True
            Else
                sReply = "No Files" & vbNewLine
            End If
        Else
            sReply = "Directory Does Not Exist" & vbNewLine
            Return False
        End If
    End Function
    ''' <summary>
    ''' Lists *.plB playlist names in MediaDir\PlayLists. When the folder cannot be read, the
    ''' function returns False before touching sReply.
    ''' </summary>
    Private Function GET_BugPlayList(ByRef sReply As String) As Boolean
        If MediaDir.EndsWith("\") = False Then
            MediaDir = MediaDir & "\"
        End If
        Dim myMediaDir As System.IO.DirectoryInfo = Nothing
        Try
            myMediaDir = New System.IO.DirectoryInfo(MediaDir & "PlayLists\")
        Catch ex As Exception
            myMediaDir = Nothing
        End Try
        If myMediaDir Is Nothing Then
            Return False
        End If
        If System.IO.Directory.Exists(MediaDir) Then
            Dim wildCardFilter() As String = {"*.plB"}

            Dim sWldCrd As String
            Dim MediaFiles As New List(Of String)
            For Each sWldCrd In wildCardFilter
                If Not sWldCrd Is Nothing Then
                    'get all the files(only) that are in the source directory.
                    Dim Files() As System.IO.FileInfo = Nothing
                    Try
                        Files = myMediaDir.GetFiles(sWldCrd, System.IO.SearchOption.TopDirectoryOnly)
                    Catch ex As Exception
                        Files = Nothing
                    End Try
                    If Files Is Nothing Then
                        Return False
                    End If
                    If Files IsNot Nothing Then
                        Dim fileInfo As System.IO.FileInfo = Nothing
                        For Each fileInfo In Files
                            If Not fileInfo Is Nothing Then
                                MediaFiles.Add(fileInfo.Name)
                            End If
                        Next
                    End If
                End If
            Next
            If MediaFiles.Count > 0 Then
                Try
                    MediaFiles.Sort()
                Catch ex As Exception
                End Try
                Dim T As Integer
                For T = 0 To MediaFiles.Count - 1
                    If MediaFiles.Item(T).Trim <> "" Then
                        If T <> MediaFiles.Count - 1 Then
                            sReply &= MediaFiles.Item(T).Trim & "*"
                        Else
                            sReply &= MediaFiles.Item(T).Trim
                        End If
                    End If
                Next
                Return True
            Else
                sReply = "No Files" & vbNewLine
            End If
        Else
            sReply = "Directory Does Not Exist" & vbNewLine
            Return False
        End If
    End Function
    ''' <summary>
    ''' Lists *.plV playlist names in MediaDir\PlayLists. The sort, join and fallback replies follow
    ''' the same rules as GET_AudioPlayList.
    ''' </summary>
    Private Function GET_VideoImagePlayList(ByRef sReply As String) As Boolean
        If MediaDir.EndsWith("\") = False Then
            MediaDir = MediaDir & "\"
        End If
        Dim myMediaDir As System.IO.DirectoryInfo = Nothing
        Try
            myMediaDir = New System.IO.DirectoryInfo(MediaDir & "PlayLists\")
        Catch ex As Exception
            myMediaDir = Nothing
        End Try
        If myMediaDir Is Nothing Then
            Return False
        End If
        If System.IO.Directory.Exists(MediaDir) Then
            Dim wildCardFilter() As String = {"*.plV"}

            Dim sWldCrd As String
            Dim MediaFiles As New List(Of String)
            For Each sWldCrd In wildCardFilter
                If Not sWldCrd Is Nothing Then
                    'get all the files(only) that are in the source directory.
                    Dim Files() As System.IO.FileInfo = Nothing
                    Try
                        Files = myMediaDir.GetFiles(sWldCrd, System.IO.SearchOption.TopDirectoryOnly)
                    Catch ex As Exception
                        Files = Nothing
                    End Try
                    If Files IsNot Nothing Then
                        Dim fileInfo As System.IO.FileInfo = Nothing
                        For Each fileInfo In Files
                            If Not fileInfo Is Nothing Then
                                MediaFiles.Add(fileInfo.Name)
                            End If
                        Next
                    End If
                End If
            Next
            If MediaFiles.Count > 0 Then
                Try
                    MediaFiles.Sort()
                Catch ex As Exception
                End Try
                Dim T As Integer
                For T = 0 To MediaFiles.Count - 1
                    If MediaFiles.Item(T).Trim <> "" Then
                        If T <> MediaFiles.Count - 1 Then
                            sReply &= MediaFiles.Item(T).Trim & "*"
                        Else
                            sReply &= MediaFiles.Item(T).Trim
                        End If
                    End If
                Next
                Return True
            Else
                sReply = "No Files" & vbNewLine
            End If
        Else
            sReply = "Directory Does Not Exist" & vbNewLine
            Return False
        End If
    End Function
    ''' <summary>
    ''' Builds a six-letter status string from the switcher settings. Slots 1-4 are the four inputs,
    ''' slot 5 is BLK and slot 6 is CLR. Input slots start as 'D' and become 'E' when their short
    ''' description is non-blank and lacks 'Source'. Finally, the slot whose device name (or
    ''' BLK/CLR, in any case) equals Switcher_SelectedInput becomes 'S'. Example: input 1 'Camera',
    ''' input 2 'Source 2', others blank, selected input matching SDI_2 gives 'ESDDEE'.
    ''' </summary>
    Private Function GET_CurrentVideoSources(ByRef sReply As String) As Boolean
        If glob_BlackmagicSetings IsNot Nothing Then
            If glob_BlackmagicSetings.Switcher_SelectedInput IsNot Nothing Then
                If glob_BlackmagicSetings.Switcher_SelectedInput.Trim <> "" Then
                    ' Indexes 0-3 stand for inputs 1-4. Indexes 4 and 5 are the BLK and CLR slots,
                    ' which start as 'E'.
                    Dim s() As String = {"D", "D", "D", "D", "E", "E"}
                    ' String.Contains is case-sensitive, so a description containing 'source' in
                    ' lower case still marks its slot 'E'.
                    If glob_BlackmagicSetings.Switcher_Input1_ShortDesc.Contains("Source") = False And glob_BlackmagicSetings.Switcher_Input1_ShortDesc.Trim <> "" Then
                        s(0) = "E"
                    End If
                    If glob_BlackmagicSetings.Switcher_Input2_ShortDesc.Contains("Source") = False And glob_BlackmagicSetings.Switcher_Input2_ShortDesc.Trim <> "" Then
                        s(1) = "E"
                    End If
                    If glob_BlackmagicSetings.Switcher_Input3_ShortDesc.Contains("Source") = False And glob_BlackmagicSetings.Switcher_Input3_ShortDesc.Trim <> "" Then
                        s(2) = "E"
                    End If
                    If glob_BlackmagicSetings.Switcher_Input4_ShortDesc.Contains("Source") = False And glob_BlackmagicSetings.Switcher_Input4_ShortDesc.Trim <> "" Then
                        s(3) = "E"
                    End If

                    'set the positions
                    If glob_BlackmagicSetings.Switcher_SelectedInput = glob_OutputSettings.SDI_1.Input_DeviceName Then
                        ' The ElseIf chain marks at most one slot, taking the first device name in
                        ' SDI order that matches.
                        s(0) = "S"
                    ElseIf glob_BlackmagicSetings.Switcher_SelectedInput = glob_OutputSettings.SDI_2.Input_DeviceName Then
                        s(1) = "S"
                    ElseIf glob_BlackmagicSetings.Switcher_SelectedInput = glob_OutputSettings.SDI_3.Input_DeviceName Then
                        s(2) = "S"
                    ElseIf glob_BlackmagicSetings.Switcher_SelectedInput = glob_OutputSettings.SDI_4.Input_DeviceName Then
                        s(3) = "S"
                    ElseIf glob_BlackmagicSetings.Switcher_SelectedInput.ToUpper = "BLK" Then
                        s(4) = "S"
                    ElseIf glob_BlackmagicSetings.Switcher_SelectedInput.ToUpper = "CLR" Then
                        s(5) = "S"
                    End If
                    ' Ends with vbNewLine, and the socket loop then adds its own line feed after
                    ' it.
                    sReply = s(0) & s(1) & s(2) & s(3) & s(4) & s(5) & vbNewLine
                    Return True
                Else
                    sReply = "ERROR: NullValue or Not Numeric" & vbNewLine
                    Return False
                End If
            Else
                sReply = "ERROR: NullValue" & vbNewLine
                Return False
            End If


        Else
            sReply = "ERROR: NullValue" & vbNewLine
            Return False
        End If
    End Function
#End Region
#Region "PLAY Commands"
    ''' <summary>
    ''' Handles a '0' frame of the form
    ''' [0file*surface*layer*transition*loop*autoclose*autostart*resize], where the resize field is
    ''' optional. Seven fields are required, and fields after the eighth are ignored. The file must
    ''' resolve inside MediaDir, exist, and have a video or image extension. The fields then fill a
    ''' clsRemoteClipOption, which PlayVideoCommand receives on the UI thread.
    ''' </summary>
    Private Function ProcessPLAY_Video(ByVal bMsg() As Byte, ByRef sReply As String) As Boolean
        Dim msg As String = ""
        ' The payload ends just before the last ']' and starts at index 2, after '[' and the
        ' command letter. For [0a*b], the loop below copies bytes 2 through LastETX - 1 and gives
        ' 'a*b'.
        Dim LastETX As Integer = Array.LastIndexOf(bMsg, CByte(ETX))
        If LastETX < 0 Then
            Return False
        End If
        Dim i As Integer
        For i = 2 To LastETX - 1
            msg &= Chr(bMsg(i))
        Next
        If msg = "" Then
            Return False
        End If
        ' Split never returns Nothing, and an empty field comes back as an empty string. So the
        ' IsNot Nothing tests below pass for '**', and only the field count rejects short
        ' messages.
        Dim sCMDSplit() As String = msg.Split("*")
        If sCMDSplit Is Nothing Then Return False
        If sCMDSplit.Length >= 7 Then
            If sCMDSplit(0) IsNot Nothing And sCMDSplit(1) IsNot Nothing And sCMDSplit(2) IsNot Nothing And sCMDSplit(3) IsNot Nothing And sCMDSplit(4) IsNot Nothing _
            And sCMDSplit(5) IsNot Nothing And sCMDSplit(6) IsNot Nothing Then

                Dim cls As New clsRemoteClipOption
                If MediaDir.EndsWith("\") = False Then
                    MediaDir = MediaDir & "\"
                End If
                ' The name is taken as sent by the client. IsInsideFolder rejects names such as
                ' '..\x.mp4' that resolve outside MediaDir, and that check runs before the
                ' existence check.
                Dim foundFile As String = MediaDir & sCMDSplit(0)
                If IsInsideFolder(MediaDir, foundFile) = False OrElse IO.File.Exists(foundFile) = False Then
                    sReply = "File could not be found"
                    Return False
                End If
                ' Both sides are compared upper-cased, so a file ending '.MP4' matches '.mp4'.
                Dim extention() As String = {".avi", ".wmv", ".mpg", ".mov", ".mp4", ".bmp", ".jpg", ".png", ".mkv"}
                Dim fi As IO.FileInfo = Nothing
                Try
                    fi = New IO.FileInfo(foundFile)
                Catch ex As Exception
                    fi = Nothing
                End Try
                If fi Is Nothing Then Return False
                Dim bMatch As Boolean = False
                Dim sItem As String = String.Empty
                For Each sItem In extention
                    If (sItem IsNot Nothing) AndAlso sItem.ToUpper = fi.Extension.ToUpper Then
                        bMatch = True
                        Exit For
                    End If
                Next


                If bMatch = False Then
                    sReply = "Incorrect file extention for playing videos or images"
                    Return False
                End If
                cls.FilePath = foundFile
                foundFile = Nothing
                ' The surface name is trimmed but is not checked against Displays here.
                cls.sTargetSurfaceName = sCMDSplit(1).Trim
                ' Only BG selects the background layer. FG and any other text leave BGLayer at its
                ' default False, and writing 'FG' back into the array does not change cls.
                Select Case sCMDSplit(2).ToUpper.Trim
                    Case "BG"
                        cls.BGLayer = True
                    Case "FG"
                        cls.BGLayer = False
                    Case Else
                        sCMDSplit(2) = "FG"
                End Select
                ' A transition is used only when it equals an entry of glob_Transitions exactly as
                ' sent, before trimming. Otherwise, or when the list is empty or Nothing,
                ' 'Crossfade' is used.
                If sCMDSplit(3).ToUpper.Trim <> "" Then
                    If glob_Transitions IsNot Nothing Then
                        If glob_Transitions.Count > 0 Then
                            Dim bTransitionExists As Boolean = False
                            For Each t In glob_Transitions
                                If t = sCMDSplit(3) Then
                                    bTransitionExists = True
                                    Exit For
                                End If
                            Next
                            If bTransitionExists Then
                                cls.TransitionName = sCMDSplit(3).Trim
                            Else
                                cls.TransitionName = "Crossfade"
                            End If
                        Else
                            cls.TransitionName = "Crossfade"
                        End If
                    Else
                        cls.TransitionName = "Crossfade"
                    End If
                Else
                    cls.TransitionName = "Crossfade"
                End If
                ' Only 'T' turns looping on. Anything else leaves it off.
                Select Case sCMDSplit(4).ToUpper.Trim
                    Case "T"
                        cls.Looping = True
                    Case "F"
                        cls.Looping = False
                    Case Else
                        cls.Looping = False
                End Select
                ' AutoClose and AutoStart default to on, and only 'F' turns either of them off.
                Select Case sCMDSplit(5).ToUpper.Trim
                    Case "T"
                        cls.AutoClose = True
                    Case "F"
                        cls.AutoClose = False
                    Case Else
                        cls.AutoClose = True
                End Select

                Select Case sCMDSplit(6).ToUpper.Trim
                    Case "T"
                        cls.AutoStart = True
                    Case "F"
                        cls.AutoStart = False
                    Case Else
                        cls.AutoStart = True
                End Select
                ' Video commands set AudioEnabled and start from ResizeOption 0 before the
                ' optional eighth field is read.
                cls.AudioEnabled = True
                cls.ResizeOption = 0
                ' With eight fields, S, Z or C select 0, 7 or 6, and any other letter keeps 0.
                ' With only seven fields the option becomes 7. Example: a message ending ...*T*F*T
                ' gives 7, while ...*T*F*T*X gives 0.
                If sCMDSplit.Length >= 8 Then
                    If sCMDSplit(7) IsNot Nothing Then
                        Select Case sCMDSplit(7).ToUpper.Trim
                            Case "S"
                                cls.ResizeOption = 0
                            Case "Z"
                                cls.ResizeOption = 7
                            Case "C"
                                cls.ResizeOption = 6
                        End Select
                    Else
                        cls.ResizeOption = 7
                    End If
                Else
                    cls.ResizeOption = 7
                End If
                ' The reply is set before raising the event. The raise blocks in Invoke until the
                ' UI handlers finish, and afterwards the socket loop sends 'OK'.
                sReply = "OK"
                calldPlayVideoCommand(cls)
                Return True
            Else
                sReply = "Required Element was NULL"
                Return False
            End If
        Else
            sReply = "Required Element was Missing"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Handles [9surface*layer]. No file is named, so only the trimmed surface and the layer reach
    ''' PlayPreLoadedVideoCommand. Any layer text other than BG leaves BGLayer False.
    ''' </summary>
    Private Function ProcessPLAY_PRELOADED_VIDEO(ByVal bMsg() As Byte, ByRef sReply As String) As Boolean
        Dim msg As String = ""
        Dim LastETX As Integer = Array.LastIndexOf(bMsg, CByte(ETX))
        If LastETX < 0 Then
            Return False
        End If
        Dim i As Integer
        For i = 2 To LastETX - 1
            msg &= Chr(bMsg(i))
        Next
        If msg = "" Then
            Return False
        End If
        Dim sArrPreLoad() As String = msg.Split("*")
        If sArrPreLoad Is Nothing Then Return False
        If sArrPreLoad.Length >= 2 Then
            If sArrPreLoad(0) IsNot Nothing And sArrPreLoad(1) IsNot Nothing Then

                Dim cls As New clsRemoteClipOption
                If MediaDir.EndsWith("\") = False Then
                    MediaDir = MediaDir & "\"
                End If
                cls.sTargetSurfaceName = sArrPreLoad(0).Trim
                Select Case sArrPreLoad(1).ToUpper.Trim
                    Case "BG"
                        cls.BGLayer = True
                    Case "FG"
                        cls.BGLayer = False
                    Case Else
                        sArrPreLoad(1) = "FG"
                End Select
                sReply = "OK"
                calldPlayPreLoadedVideoCommand(cls)
                Return True
            Else
                sReply = "Required Element was NULL"
                Return False
            End If
        Else
            sReply = "Required Element was Missing"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Handles [1template*surface*transition*layer], where the layer field is optional, for a .tmp
    ''' file under MediaDir\Templates. The transition follows the same glob_Transitions matching
    ''' rule as video. A missing or blank layer means foreground, and AutoStart is always set.
    ''' </summary>
    Private Function ProcessPLAY_Bug(ByVal bMsg() As Byte, ByRef sReply As String) As Boolean
        Dim msg As String = ""
        Dim LastETX As Integer = Array.LastIndexOf(bMsg, CByte(ETX))
        If LastETX < 0 Then
            Return False
        End If
        Dim i As Integer
        For i = 2 To LastETX
            msg &= Chr(bMsg(i))
        Next
        If msg = "" Then
            Return False
        End If
        Dim sCMDSplit() As String = msg.Split("*")
        If sCMDSplit.Length >= 3 Then
            If sCMDSplit(0) IsNot Nothing And sCMDSplit(1) IsNot Nothing And sCMDSplit(2) IsNot Nothing Then
                Dim cls As New clsRemoteClipOption
                If MediaDir.EndsWith("\") = False Then
                    MediaDir = MediaDir & "\"
                End If
                Dim foundFile As String = MediaDir & "Templates\" & sCMDSplit(0)
                ' Checks containment against the Templates folder, so a name cannot reach other
                ' parts of MediaDir through '..'.
                If IsInsideFolder(MediaDir & "Templates\", foundFile) = False OrElse IO.File.Exists(foundFile) = False Then
                    sReply = "File could not be found"
                    Return False
                End If
                Dim fi As New IO.FileInfo(foundFile)
                ' Accepts .tmp in any letter case.
                If fi.Extension.ToUpper <> ".TMP" Then
                    sReply = "Incorrect file extention for playing bugs"
                    Return False
                End If
                cls.FilePath = foundFile
                foundFile = Nothing
                cls.sTargetSurfaceName = sCMDSplit(1).Trim
                If sCMDSplit(2).ToUpper.Trim <> "" Then
                    If glob_Transitions IsNot Nothing Then
                        If glob_Transitions.Count > 0 Then
                            Dim bTransitionExists As Boolean = False
                            For Each t In glob_Transitions
                                If t = sCMDSplit(2) Then
                                    bTransitionExists = True
                                    Exit For
                                End If
                            Next
                            If bTransitionExists Then
                                cls.TransitionName = sCMDSplit(2).Trim
                            Else
                                cls.TransitionName = "Crossfade"
                            End If
                        Else
                            cls.TransitionName = "Crossfade"
                        End If
                    Else
                        cls.TransitionName = "Crossfade"
                    End If
                Else
                    cls.TransitionName = "Crossfade"
                End If
                If sCMDSplit.Length > 3 Then
                    ' In VB, comparing a String with Nothing treats Nothing as empty, so this test
                    ' also skips an empty field.
                    If sCMDSplit(3) <> Nothing Then
                        If String.IsNullOrEmpty(sCMDSplit(3)) = False Then
                            Select Case sCMDSplit(3).Trim.ToUpper
                                Case "BG"
                                    cls.BGLayer = True
                                Case "FG"
                                    cls.BGLayer = False
                                Case Else
                                    cls.BGLayer = False
                            End Select
                        Else
                            cls.BGLayer = False
                        End If
                    Else
                        cls.BGLayer = False
                    End If
                Else
                    cls.BGLayer = False
                End If

                cls.AutoStart = True
                sReply = "OK"
                calldPlayBugCommand(cls)
                cls = Nothing
                Return True
            Else
                sReply = "Required Element was NULL"
                Return False
            End If
        Else
            sReply = "Required Element was Missing"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Handles [2file*fade*loop] for an .mp3 or .wav under MediaDir\Audio. Fade and loop must each
    ''' be T or F, or the command is refused with a message. The fade letter is stored in
    ''' TransitionName. Example: [2theme.mp3*T*F] sets TransitionName 'T' and Looping False.
    ''' </summary>
    Private Function ProcessPLAY_Audio(ByVal bMsg() As Byte, ByRef sReply As String) As Boolean
        Dim msg As String = ""
        Dim LastETX As Integer = Array.LastIndexOf(bMsg, CByte(ETX))
        If LastETX < 0 Then
            Return False
        End If
        Dim i As Integer
        For i = 2 To LastETX - 1
            msg &= Chr(bMsg(i))
        Next
        If msg = "" Then
            Return False
        End If
        ' The whole payload is upper-cased before splitting, so the file is looked up as
        ' 'THEME.MP3'. It still resolves on the usual case-insensitive Windows file systems.
        Dim sCMDSplit() As String = msg.ToUpper.Split("*")
        If sCMDSplit.Length >= 3 Then
            If sCMDSplit(0) IsNot Nothing And sCMDSplit(1) IsNot Nothing And sCMDSplit(2) IsNot Nothing Then

                Dim cls As New clsRemoteClipOption
                If MediaDir.EndsWith("\") = False Then
                    MediaDir = MediaDir & "\"
                End If
                Dim foundFile As String = MediaDir & "Audio\" & sCMDSplit(0)
                If IsInsideFolder(MediaDir & "Audio\", foundFile) = False OrElse IO.File.Exists(foundFile) = False Then
                    sReply = "File could not be found"
                    Return False
                End If
                Dim extention() As String = {".mp3", ".wav"}
                Dim fi As IO.FileInfo = Nothing
                Try
                    fi = New IO.FileInfo(foundFile)
                Catch ex As Exception
                    fi = Nothing
                End Try
                If fi Is Nothing Then Return False
                Dim bMatch As Boolean = False
                Dim sItem As String = String.Empty
                For Each sItem In extention
                    If (sItem IsNot Nothing) AndAlso sItem.ToUpper = fi.Extension.ToUpper Then
                        bMatch = True
                        Exit For
                    End If
                Next


                If bMatch = False Then
                    sReply = "Incorrect file extention for playing videos or images"
                    Return False
                End If
                cls.FilePath = foundFile
                foundFile = Nothing
                Select Case sCMDSplit(1).ToUpper.Trim
                    Case "T"
                        cls.TransitionName = "T"
                    Case "F"
                        cls.TransitionName = "F"
                    Case Else
                        sReply = "Fade should be 'T' or 'F'"
                        Return False
                End Select
                Select Case sCMDSplit(2).ToUpper.Trim
                    Case "T"
                        cls.Looping = True
                    Case "F"
                        cls.Looping = False
                    Case Else
                        sReply = "Loop should be 'T' or 'F'"
                        Return False
                End Select
                sReply = "OK"
                calldPlayAudioCommand(cls)
                cls = Nothing
                Return True
            Else
                sReply = "Required Element was NULL"
                Return False
            End If
        Else
            sReply = "Required Element was Missing"
            Return False
        End If
    End Function
#End Region
#Region "PLAY PlayList Commands"
    ''' <summary>
    ''' Handles [3list.plV*surface*layer*transition*loop*resize], where the last three fields are
    ''' optional, for a playlist in MediaDir\PlayLists. Unlike ProcessPLAY_Video, the transition is
    ''' not checked against glob_Transitions and resize falls back to 0. Fields that are missing
    ''' keep the class defaults: 'Crossfade', no looping and ResizeOption 0.
    ''' </summary>
    Private Function ProcessPLAY_VideoPlaylist(ByVal bMsg() As Byte, ByRef sReply As String) As Boolean
        Dim msg As String = ""
        Dim LastETX As Integer = -1
        Try
            LastETX = Array.LastIndexOf(bMsg, CByte(ETX))
        Catch ex As Exception
            LastETX = -1
        End Try
        If LastETX < 0 Then
            Return False
        End If
        Dim i As Integer
        For i = 2 To LastETX
            msg &= Chr(bMsg(i))
        Next
        If msg = "" Then
            Return False
        End If
        Dim sCMDSplit() As String = msg.Split("*")
        If sCMDSplit.Length >= 3 Then
            If sCMDSplit(0) IsNot Nothing And sCMDSplit(1) IsNot Nothing And sCMDSplit(2) IsNot Nothing Then

                Dim cls As New clsRemoteClipOption
                If MediaDir.EndsWith("\") = False Then
                    MediaDir = MediaDir & "\"
                End If
                Dim foundFile As String = MediaDir & "PlayLists\" & sCMDSplit(0)
                If IsInsideFolder(MediaDir & "PlayLists\", foundFile) = False OrElse IO.File.Exists(foundFile) = False Then
                    sReply = "File could not be found"
                    Return False
                End If
                ' The extension is compared upper-cased, so .PLV and .plv both match.
                Dim extention() As String = {".plV"}
                Dim fi As IO.FileInfo = Nothing
                Try
                    fi = New IO.FileInfo(foundFile)
                Catch ex As Exception
                    fi = Nothing
                End Try
                If fi Is Nothing Then Return False
                Dim bMatch As Boolean = False
                For Each sItem As String In extention
                    If sItem.ToUpper = fi.Extension.ToUpper Then
                        bMatch = True
                        Exit For
                    End If
                Next

                If bMatch = False Then
                    sReply = "Incorrect file extention for playing videos or images"
                    Return False
                End If
                cls.FilePath = foundFile
                foundFile = Nothing
                cls.sTargetSurfaceName = sCMDSplit(1).Trim
                ' Only BG selects the background layer. Other text leaves BGLayer False.
                Select Case sCMDSplit(2).ToUpper.Trim
                    Case "BG"
                        cls.BGLayer = True
                    Case "FG"
                        cls.BGLayer = False
                    Case Else
                        sCMDSplit(2) = "FG"
                End Select
                ' A blank transition field gives 'CrossFade'. Without a fourth field, the class
                ' default 'Crossfade' stays, which differs only in letter case.
                If sCMDSplit.Length >= 4 Then
                    If sCMDSplit(3) IsNot Nothing Then
                        If sCMDSplit(3).Trim <> "" Then
                            cls.TransitionName = sCMDSplit(3).Trim
                        Else
                            cls.TransitionName = "CrossFade"
                        End If
                    Else
                        cls.TransitionName = "CrossFade"
                    End If
                End If

                If sCMDSplit.Length >= 5 Then
                    If sCMDSplit(4) IsNot Nothing Then
                        If sCMDSplit(4).Trim <> "" Then
                            Select Case sCMDSplit(4).Trim.ToUpper
                                Case "T"
                                    cls.Looping = True
                                Case "F"
                                    cls.Looping = False
                                Case Else
                                    cls.Looping = False
                            End Select
                        Else
                            cls.Looping = False
                        End If
                    Else
                        cls.Looping = False
                    End If
                End If
                ' Unlike ProcessPLAY_Video, an unknown or blank resize letter gives 0 here.
                If sCMDSplit.Length >= 6 Then
                    If sCMDSplit(5) IsNot Nothing Then
                        If sCMDSplit(5).Trim <> "" Then
                            Select Case sCMDSplit(5).Trim.ToUpper
                                Case "S"
                                    cls.ResizeOption = 0
                                Case "Z"
                                    cls.ResizeOption = 7
                                Case "C"
                                    cls.ResizeOption = 6
                                Case Else
                                    cls.ResizeOption = 0
                            End Select
                        Else
                            cls.ResizeOption = 0
                        End If
                    Else
                        cls.ResizeOption = 0
                    End If
                End If
                sReply = "OK"
                call_dPlayVideoPlaylistCommand(cls)
                cls = Nothing
                Return True
            Else
                sReply = "Required Element was NULL"
                Return False
            End If
        Else
            sReply = "Required Element was Missing"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Handles [4list.plB*surface*transition*loop*layer], where the last three fields are optional.
    ''' When missing or blank, they fall back to 'CrossFade', no looping and the foreground layer.
    ''' </summary>
    Private Function ProcessPLAY_BugPlaylist(ByVal bMsg() As Byte, ByRef sReply As String) As Boolean
        Dim msg As String = ""
        Dim LastETX As Integer = -1
        Try
            LastETX = Array.LastIndexOf(bMsg, CByte(ETX))
        Catch ex As Exception
            LastETX = -1
        End Try
        If LastETX < 0 Then
            Return False
        End If
        Dim i As Integer
        For i = 2 To LastETX
            msg &= Chr(bMsg(i))
        Next
        If msg = "" Then
            Return False
        End If
        Dim sCMDSplit() As String = msg.Split("*")
        If sCMDSplit.Length >= 2 Then
            If sCMDSplit(0) IsNot Nothing And sCMDSplit(1) IsNot Nothing Then

                Dim cls As New clsRemoteClipOption
                If MediaDir.EndsWith("\") = False Then
                    MediaDir = MediaDir & "\"
                End If
                Dim foundFile As String = MediaDir & "PlayLists\" & sCMDSplit(0)
                If IsInsideFolder(MediaDir & "PlayLists\", foundFile) = False OrElse IO.File.Exists(foundFile) = False Then
                    sReply = "File could not be found"
                    Return False
                End If
                Dim extention() As String = {".plB"}
                Dim fi As IO.FileInfo = Nothing
                Try
                    fi = New IO.FileInfo(foundFile)
                Catch ex As Exception
                    fi = Nothing
                End Try
                If fi Is Nothing Then Return False
                Dim bMatch As Boolean = False
                For Each sItem As String In extention
                    If sItem.ToUpper = fi.Extension.ToUpper Then
                        bMatch = True
                        Exit For
                    End If
                Next

                If bMatch = False Then
                    sReply = "Incorrect file extention for playing Bug Playlist"
                    Return False
                End If
                cls.FilePath = foundFile
                foundFile = Nothing
                cls.sTargetSurfaceName = sCMDSplit(1).Trim
                If sCMDSplit.Length >= 3 Then
                    If sCMDSplit(2) IsNot Nothing Then
                        If sCMDSplit(2).Trim <> "" Then
                            cls.TransitionName = sCMDSplit(2).Trim
                        Else
                            cls.TransitionName = "CrossFade"
                        End If
                    Else
                        cls.TransitionName = "CrossFade"
                    End If
                Else
                    cls.TransitionName = "CrossFade"
                End If
                If sCMDSplit.Length >= 4 Then
                    If sCMDSplit(3) IsNot Nothing Then
                        If sCMDSplit(3).Trim <> "" Then
                            Select Case sCMDSplit(3).Trim.ToUpper
                                Case "T"
                                    cls.Looping = True
                                Case "F"
                                    cls.Looping = False
                                Case Else
                                    cls.Looping = False
                            End Select
                        Else
                            cls.Looping = False
                        End If
                    Else
                        cls.Looping = False
                    End If
                Else
                    cls.Looping = False
                End If
                If sCMDSplit.Length > 4 Then
                    If sCMDSplit(4) <> Nothing Then
                        If String.IsNullOrEmpty(sCMDSplit(4)) = False Then
                            Select Case sCMDSplit(4).Trim.ToUpper
                                Case "BG"
                                    cls.BGLayer = True
                                Case "FG"
                                    cls.BGLayer = False
                                Case Else
                                    cls.BGLayer = False
                            End Select
                        Else
                            cls.BGLayer = False
                        End If
                    Else
                        cls.BGLayer = False
                    End If
                Else
                    cls.BGLayer = False
                End If
                sReply = "OK"
                call_dPlayBugPlaylistCommand(cls)
                cls = Nothing
                Return True
            Else
                sReply = "Required Element was NULL"
                Return False
            End If
        Else
            sReply = "Required Element was Missing"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Handles [5list.plA*loop]. The payload is upper-cased before splitting, the playlist must
    ''' exist under MediaDir\PlayLists, and only 'T' turns looping on. Example: [5mix.plA*t] looks
    ''' up MIX.PLA and sets Looping True.
    ''' </summary>
    Private Function ProcessPLAY_AudioPlaylist(ByVal bMsg() As Byte, ByRef sReply As String) As Boolean
        Dim msg As String = ""
        Dim LastETX As Integer = -1
        Try
            LastETX = Array.LastIndexOf(bMsg, CByte(ETX))
        Catch ex As Exception
            LastETX = -1
        End Try
        If LastETX < 0 Then
            Return False
        End If
        Dim i As Integer
        For i = 2 To LastETX - 1
            msg &= Chr(bMsg(i))
        Next
        If msg = "" Then
            Return False
        End If
        Dim sCMDSplit() As String = msg.ToUpper.Split("*")
        If sCMDSplit.Length >= 2 Then
            If sCMDSplit(0) IsNot Nothing And sCMDSplit(1) IsNot Nothing Then

                Dim cls As New clsRemoteClipOption
                If MediaDir.EndsWith("\") = False Then
                    MediaDir = MediaDir & "\"
                End If
                Dim foundFile As String = MediaDir & "PlayLists\" & sCMDSplit(0)
                If IsInsideFolder(MediaDir & "PlayLists\", foundFile) = False OrElse IO.File.Exists(foundFile) = False Then
                    sReply = "File could not be found"
                    Return False
                End If
                Dim extention() As String = {".plA"}
                Dim fi As IO.FileInfo = Nothing
                Try
                    fi = New IO.FileInfo(foundFile)
                Catch ex As Exception
                    fi = Nothing
                End Try
                If fi Is Nothing Then Return False
                Dim bMatch As Boolean = False
                For Each sItem As String In extention
                    If sItem.ToUpper = fi.Extension.ToUpper Then
                        bMatch = True
                        Exit For
                    End If
                Next

                If bMatch = False Then
                    sReply = "Incorrect file extention for playing Bug Playlist"
                    Return False
                End If
                cls.FilePath = foundFile
                foundFile = Nothing
                If sCMDSplit(1).Trim <> "" Then
                    Select Case sCMDSplit(1).Trim.ToUpper
                        Case "T"
                            cls.Looping = True
                        Case "F"
                            cls.Looping = False
                        Case Else
                            cls.Looping = False
                    End Select
                Else
                    cls.Looping = False
                End If
                sReply = "OK"
                call_dPlayAudioPlaylistCommand(cls)
                cls = Nothing
                Return True
            Else
                sReply = "Required Element was NULL"
                Return False
            End If
        Else
            sReply = "Required Element was Missing"
            Return False
        End If
    End Function
    Private Function ProcessPLAY_SynchMasterPlaylist(ByVal bMsg() As Byte, ByRef sReply As String) As Boolean
        Dim msg As String = ""
        Dim LastETX As Integer = -1
        Try
            LastETX = Array.LastIndexOf(bMsg, CByte(ETX))
        Catch ex As Exception
            LastETX = -1
        End Try
        If LastETX < 0 Then
            Return False
        End If
        Dim i As Integer
        For i = 2 To LastETX - 1
            msg &= Chr(bMsg(i))
        Next
        If msg = "" Then
            Return False
        End If
        Dim sCMDSplit() As String = msg.ToUpper.Split("*")
        If sCMDSplit.Length >= 3 Then
            If sCMDSplit(0) IsNot Nothing And sCMDSplit(1) IsNot Nothing And sCMDSplit(2) IsNot Nothing Then

                Dim cls As New clsRemoteClipOption
                If MediaDir.EndsWith("\") = False Then
                    MediaDir = MediaDir & "\"
                End If
                If sCMDSplit(1).ToUpper.Contains("BG") Then
                    cls.BGLayer = True
                Else
                    cls.BGLayer = False
                End If
                cls.sTargetSurfaceName = sCMDSplit(1)
                ' IsNumeric also accepts text such as ' 2' or '1.5', and that text is stored
                ' exactly as given.
                If IsNumeric(sCMDSplit(2)) = False Then
                    sReply = "ERROR - Target is not numeric"
                    Return False
                Else
                    cls.TargetVariable = sCMDSplit(2)
                End If
                sReply = "OK"
                call_dPlay_MasterPlayListSync(cls)
                cls = Nothing
                Return True
            Else
                sReply = "Required Element was NULL"
                Return False
            End If
        Else
            sReply = "Required Element was Missing"
            Return False
        End If
    End Function
#End Region
#Region "STOP Commands"
    ''' <summary>
    ''' Takes the target surface from the second '*' field, upper-cased and trimmed, and raises
    ''' StopVideoCommand with BGLayer left False.
    ''' </summary>
    Private Function ProcessSTOP_ALL(ByVal bMsg() As Byte, ByRef sReply As String) As Boolean
        Dim msg As String = ""
        Dim LastETX As Integer = -1
        Try
            LastETX = Array.LastIndexOf(bMsg, CByte(ETX))
        Catch ex As Exception
            LastETX = -1
        End Try
        If LastETX < 0 Then
            Return False
        End If
        Dim i As Integer
        For i = 2 To LastETX
            msg &= Chr(bMsg(i))
        Next
        If msg = "" Then
            Return False
        End If
        Dim sCMDSplit() As String = msg.ToUpper.Split("*")
        If sCMDSplit.Length >= 1 Then
            If sCMDSplit(0) IsNot Nothing Then
                Dim cls As New clsRemoteClipOption
                cls.sTargetSurfaceName = sCMDSplit(1).Trim

                sReply = "OK"
                calldStopVideoCommand(cls)
                cls = Nothing
                Return True
            Else
                sReply = "Required Element was NULL"
                Return False
            End If
        Else
            sReply = "Required Element was Missing"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Handles [6surface*layer]. The surface is upper-cased along with the rest of the payload, and
    ''' the layer must be exactly BG or FG or the command is refused. Example: [6main*bg] gives
    ''' surface 'MAIN' and BGLayer True.
    ''' </summary>
    Private Function ProcessSTOP_Videos(ByVal bMsg() As Byte, ByRef sReply As String) As Boolean
        Dim msg As String = ""
        Dim LastETX As Integer = -1
        Try
            LastETX = Array.LastIndexOf(bMsg, CByte(ETX))
        Catch ex As Exception
            LastETX = -1
        End Try
        If LastETX < 0 Then
            Return False
        End If
        Dim i As Integer
        For i = 2 To LastETX - 1
            msg &= Chr(bMsg(i))
        Next
        If msg = "" Then
            Return False
        End If
        Dim sCMDSplit() As String = msg.ToUpper.Split("*")
        If sCMDSplit.Length >= 2 Then
            If sCMDSplit(0) IsNot Nothing Then
                Dim cls As New clsRemoteClipOption
                cls.sTargetSurfaceName = sCMDSplit(0).Trim
                Select Case sCMDSplit(1).ToUpper.Trim
                    Case "BG"
                        cls.BGLayer = True
                    Case "FG"
                        cls.BGLayer = False
                    Case Else
                        sReply = "Layer should be 'FG' or 'BG'"
                        Return False
                End Select
                sReply = "OK"
                calldStopVideoCommand(cls)
                cls = Nothing
                Return True
            Else
                sReply = "Required Element was NULL"
                Return False
            End If
        Else
            sReply = "Required Element was Missing"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Handles [Wsurface*layer] with the same layout and strict layer rule as ProcessSTOP_Videos,
    ''' but raises PauseVideoCommand.
    ''' </summary>
    Private Function ProcessPAUSE_Videos(ByVal bMsg() As Byte, ByRef sReply As String) As Boolean
        Dim msg As String = ""
        Dim LastETX As Integer = -1
        Try
            LastETX = Array.LastIndexOf(bMsg, CByte(ETX))
        Catch ex As Exception
            LastETX = -1
        End Try
        If LastETX < 0 Then
            Return False
        End If
        Dim i As Integer
        For i = 2 To LastETX - 1
            msg &= Chr(bMsg(i))
        Next
        If msg = "" Then
            Return False
        End If
        Dim sCMDSplit() As String = msg.ToUpper.Split("*")
        If sCMDSplit.Length >= 2 Then
            If sCMDSplit(0) IsNot Nothing Then
                Dim cls As New clsRemoteClipOption
                cls.sTargetSurfaceName = sCMDSplit(0).Trim
                Select Case sCMDSplit(1).ToUpper.Trim
                    Case "BG"
                        cls.BGLayer = True
                    Case "FG"
                        cls.BGLayer = False
                    Case Else
                        sReply = "Layer should be 'FG' or 'BG'"
                        Return False
                End Select
                sReply = "OK"
                calldPauseVideoCommand(cls)
                cls = Nothing
                Return True
            Else
                sReply = "Required Element was NULL"
                Return False
            End If
        Else
            sReply = "Required Element was Missing"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Handles [7surface*layer] with the same strict BG/FG rule and raises StopBugCommand.
    ''' </summary>
    Private Function ProcessSTOP_Bugs(ByVal bMsg() As Byte, ByRef sReply As String) As Boolean
        Dim msg As String = ""
        Dim LastETX As Integer = -1
        Try
            LastETX = Array.LastIndexOf(bMsg, CByte(ETX))
        Catch ex As Exception
            LastETX = -1
        End Try
        If LastETX < 0 Then
            Return False
        End If
        Dim i As Integer
        For i = 2 To LastETX - 1
            msg &= Chr(bMsg(i))
        Next
        If msg = "" Then
            Return False
        End If
        Dim sCMDSplit() As String = msg.ToUpper.Split("*")
        If sCMDSplit.Length >= 2 Then
            If sCMDSplit(0) IsNot Nothing Then
                Dim cls As New clsRemoteClipOption
                cls.sTargetSurfaceName = sCMDSplit(0).Trim
                Select Case sCMDSplit(1).ToUpper.Trim
                    Case "BG"
                        cls.BGLayer = True
                    Case "FG"
                        cls.BGLayer = False
                    Case Else
                        sReply = "Layer should be 'FG' or 'BG'"
                        Return False
                End Select


                sReply = "OK"
                calldStopBugCommand(cls)
                cls = Nothing
                Return True
            Else
                sReply = "Required Element was NULL"
                Return False
            End If
        Else
            sReply = "Required Element was Missing"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Handles [8]. It needs only a ']' somewhere in the frame, and any payload is ignored.
    ''' </summary>
    Private Function ProcessSTOP_Audio(ByVal bMsg() As Byte, ByRef sReply As String) As Boolean
        Dim LastETX As Integer = -1
        Try
            LastETX = Array.LastIndexOf(bMsg, CByte(ETX))
        Catch ex As Exception
            LastETX = -1
        End Try
        If LastETX < 0 Then
            Return False
        End If
        sReply = "OK"
        calldStopAudioCommand()
        Return True
    End Function
#End Region
#Region "Set Commmands"
    ''' <summary>
    ''' Handles [Pvariable*value*description]. The variable must be numeric, and the value and
    ''' description are trimmed but keep their case. Example: [P3*Home 21*Score] sets TargetVariable
    ''' '3', VariableValue 'Home 21' and VariableDescription 'Score'. A non-numeric variable is
    ''' refused and logged.
    ''' </summary>
    Private Function ProcessSET_Variable(ByVal bMsg() As Byte, ByRef sReply As String) As Boolean
        Dim msg As String = ""
        Dim LastETX As Integer = -1
        Try
            LastETX = Array.LastIndexOf(bMsg, CByte(ETX))
        Catch ex As Exception
            LastETX = -1
        End Try
        If LastETX < 0 Then
            Return False
        End If
        Dim i As Integer
        For i = 2 To LastETX - 1
            msg &= Chr(bMsg(i))
        Next
        If msg = "" Then
            Return False
        End If
        Dim sCMDSplit() As String = msg.Split("*")
        If sCMDSplit.Length >= 3 Then
            If sCMDSplit(0) IsNot Nothing And sCMDSplit(1) IsNot Nothing And sCMDSplit(2) IsNot Nothing Then

                Dim cls As New clsRemoteClipOption
                If IsNumeric(sCMDSplit(0)) Then
                    ' Trim removes padding that IsNumeric tolerated, so ' 3' is stored as '3'.
                    cls.TargetVariable = sCMDSplit(0).Trim.ToUpper
                Else
                    sReply = "Variable passed is NOT numeric"
                    LOG.AddMSG("ProcessSetVariable->Destination variable was not numeric", True)
                    Return False
                End If
                cls.VariableValue = sCMDSplit(1).Trim
                cls.VariableDescription = sCMDSplit(2).Trim

                sReply = "OK"
                calldSetVBLCommand(cls)
                Return True
            Else
                sReply = "Required Element was NULL"
                Return False
            End If
        Else
            sReply = "Required Element was Missing"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Handles [Rteam*player]. The team must be H or G (in any case, after trimming), and the
    ''' player name must be non-empty. Both values go to SetStatsPlayerCommand.
    ''' </summary>
    Private Function ProcessSET_SelectedPlayer(ByVal bMsg() As Byte, ByRef sReply As String) As Boolean
        Dim msg As String = ""
        Dim LastETX As Integer = -1
        Try
            LastETX = Array.LastIndexOf(bMsg, CByte(ETX))
        Catch ex As Exception
            LastETX = -1
        End Try
        If LastETX < 0 Then
            Return False
        End If
        Dim i As Integer
        For i = 2 To LastETX
            msg &= Chr(bMsg(i))
        Next
        If msg = "" Then
            Return False
        End If
        Dim sCMDSplit() As String = msg.Split("*")
        If sCMDSplit.Length >= 2 Then
            If sCMDSplit(0) IsNot Nothing And sCMDSplit(1) IsNot Nothing Then

                Dim cls As New clsRemoteClipOption
                If String.IsNullOrEmpty(sCMDSplit(0)) = False Then
                    If sCMDSplit(0).Trim.ToUpper = "H" Then
                        cls.HeadShotTeam = "H"
                    ElseIf sCMDSplit(0).Trim.ToUpper = "G" Then
                        cls.HeadShotTeam = "G"
                    Else
                        sReply = "TeamName must not be H or G"
                        Return False
                    End If
                Else
                    sReply = "TeamName must not be NULL"
                    Return False
                End If
                If String.IsNullOrEmpty(sCMDSplit(1)) = False Then
                    cls.HeadShotName = sCMDSplit(1).Trim
                Else
                    sReply = "PlayerName must not be NULL"
                    Return False
                End If

                sReply = "OK"
                calledSetStatsPlayerCommand(cls)
                Return True
            Else
                sReply = "Required Element was NULL"
                Return False
            End If
        Else
            sReply = "Required Element was Missing"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Uses only the byte right after the command letter as the hotkey, so [Sa] gives 'A' and later
    ''' bytes are ignored. '!' serves as the no-value marker, so a '!' hotkey is refused with
    ''' 'ERROR'. The GPI branch of ProcessSetMessage also calls this with a four-byte frame it
    ''' builds.
    ''' </summary>
    Private Function ProcessSET_Hotkey(ByVal bMsg() As Byte, ByRef sReply As String) As Boolean
        Dim LastETX As Integer = -1
        Try
            LastETX = Array.LastIndexOf(bMsg, CByte(ETX))
        Catch ex As Exception
            LastETX = -1
        End Try
        If LastETX < 0 Then
            sReply = "ERROR"
            Return False
        End If
        Dim HotkeyValue As Char = "!"
        Dim ErrorOcuredConverting As Boolean = False
        ' A length above 2 guarantees that index 2 exists.
        If bMsg.Length > 2 Then
            Try
                HotkeyValue = Chr(bMsg(2))
            Catch ex As Exception
                ErrorOcuredConverting = True
            End Try
        Else
            sReply = "ERROR"
            Return False
        End If

        If ErrorOcuredConverting = False And HotkeyValue <> "!" And HotkeyValue.ToString <> "" Then
            'good to go
            Dim cls As New clsRemoteClipOption
            cls.Hotkey = HotkeyValue.ToString.Trim.ToUpper

            sReply = "OK"
            calledSetHotkeyCommand(cls)
            Return True
        Else
            sReply = "ERROR"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Handles [Tname]. Everything between the command letter and the last ']' is passed untrimmed
    ''' as the surface name, including any '*'.
    ''' </summary>
    Private Function ProcessSET_ToggleLiveVideo(ByVal bMsg() As Byte, ByRef sReply As String) As Boolean
        Dim msg As String = ""
        Dim LastETX As Integer = -1
        Try
            LastETX = Array.LastIndexOf(bMsg, CByte(ETX))
        Catch ex As Exception
            LastETX = -1
        End Try
        If LastETX < 0 Then
            Return False
        End If
        Dim i As Integer
        For i = 2 To LastETX - 1
            msg &= Chr(bMsg(i))
        Next
        If msg = "" Then
            Return False
        End If

        Dim cls As New clsRemoteClipOption
        cls.sTargetSurfaceName = msg

        sReply = "OK"
        calldSetLiveVideoCommand(cls)
        Return True
    End Function
    ''' <summary>
    ''' Handles [Uposition*transition] or [Uposition], where the position must be 1-6. Transition
    ''' codes 1-6 map to Cut, Crossfade and four wipes. Any other numeric code keeps the class
    ''' default 'Crossfade', and a missing code gives 'Cut'. Example: [U3*4] selects '3' with
    ''' 'Wipe_Right'. Non-numeric text or extra fields return False without setting the reply.
    ''' </summary>
    Private Function ProcessSET_SwitcherInput(ByVal bMsg() As Byte, ByRef sReply As String) As Boolean
        Dim msg As String = ""
        Dim LastETX As Integer = -1
        Try
            LastETX = Array.LastIndexOf(bMsg, CByte(ETX))
        Catch ex As Exception
            LastETX = -1
        End Try
        If LastETX < 0 Then
            Return False
        End If
        Dim i As Integer
        For i = 2 To LastETX - 1
            msg &= Chr(bMsg(i))
        Next

        Dim Position As String = ""
        Dim Transition As String = ""
        If msg.Contains("*") Then
            Dim s() As String = msg.Split("*")
            ' Exactly two fields are accepted, so 'a*b*c' returns False.
            If s.Length = 2 Then
                Position = s(0).Trim
                Transition = s(1).Trim
                If IsNumeric(Position) And IsNumeric(Transition) Then
                    'good to go
                    Dim cls As New clsRemoteClipOption
                    Select Case Transition
                        Case "1"
                            cls.TransitionName = "Cut"
                        Case "2"
                            cls.TransitionName = "Crossfade"
                        Case "3"
                            cls.TransitionName = "Wipe_Up"
                        Case "4"
                            cls.TransitionName = "Wipe_Right"
                        Case "5"
                            cls.TransitionName = "Wipe_Down"
                        Case "6"
                            cls.TransitionName = "Wipe_Left"
                    End Select
                    Dim setPosition As Integer = 0
                    Dim bPositionConversionError As Boolean = False
                    Try
                        ' CInt rounds, so IsNumeric text such as '2.6' becomes 3 and passes the
                        ' range check.
                        setPosition = CInt(Position)
                    Catch ex As Exception
                        bPositionConversionError = True
                    End Try
                    If bPositionConversionError Or setPosition > 6 Or setPosition < 1 Then
                        sReply = "ERROR:Not Numeric or out of range"
                        Return False
                    Else
                        cls.sTargetSurfaceName = setPosition.ToString

                        sReply = "OK"
                        calldSetSwitcherInput(cls)
                        Return True
                    End If

                Else
                    Return False
                End If
            Else
                Return False
            End If
        Else
            'no transition was passed so use the default one
            If IsNumeric(msg) Then
                Dim cls As New clsRemoteClipOption
                Dim setPosition As Integer = 0
                Dim bPositionConversionError As Boolean = False
                Try
                    setPosition = CInt(msg)
                Catch ex As Exception
                    bPositionConversionError = True
                End Try
                If bPositionConversionError Or setPosition > 6 Or setPosition < 1 Then
                    sReply = "ERROR:Not Numeric or out of range"
                    Return False
                Else
                    cls.sTargetSurfaceName = setPosition.ToString
                    cls.TransitionName = "Cut"
                    sReply = "OK"
                    calldSetSwitcherInput(cls)
                    Return True
                End If
            Else
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' Handles [Vn], where the one character after the command letter is the parser index. A digit
    ''' gives 0-9 and any other character gives 0. Example: [V2] raises
    ''' SetForceXMLRefreshCommand(2), and [Vx] raises it with 0.
    ''' </summary>
    Private Function ProcessSET_ForceXMLReload(ByVal bMsg() As Byte, ByRef sReply As String) As Boolean
        Dim LastETX As Integer = -1
        Try
            LastETX = Array.LastIndexOf(bMsg, CByte(ETX))
        Catch ex As Exception
            LastETX = -1
        End Try
        If LastETX < 0 Then
            sReply = "ERROR"
            Return False
        End If
        Dim HotkeyValue As Char = "!"
        Dim ErrorOcuredConverting As Boolean = False
        If bMsg.Length > 2 Then
            Try
                HotkeyValue = Chr(bMsg(2))
            Catch ex As Exception
                ErrorOcuredConverting = True
            End Try
        Else
            sReply = "ERROR"
            Return False
        End If

        If ErrorOcuredConverting = False And HotkeyValue <> "!" And HotkeyValue.ToString <> "" Then
            'good to go

            sReply = "OK"
            Dim iParserNum As Integer = 0
            If IsNumeric(HotkeyValue) Then
                Try
                    iParserNum = CInt(HotkeyValue.ToString)
                Catch ex As Exception
                    iParserNum = 0
                End Try

            End If
            calledForceXMLRefreshCommand(iParserNum)
            Return True
        Else
            sReply = "ERROR"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Handles [Qn]. The payload runs from two bytes after the last '[' to just before the last
    ''' ']'. Values 1, 2 and 3 select Daytime, NightTime and BlackOut. Any other number replies
    ''' 'ERROR' without raising the event but still returns True. Example: [Q2] sets _NightTime and
    ''' replies OK.
    ''' </summary>
    Private Function ProcessSET_BrightnessMode(ByVal bMsg() As Byte, ByRef sReply As String) As Boolean
        Dim msg As String = ""
        'get the start position
        Dim iStartPos As Integer = -1
        Try
            iStartPos = Array.LastIndexOf(bMsg, CByte(STX))
        Catch ex As Exception
            iStartPos = -1
        End Try
        If iStartPos < 0 Then
            Return False
        End If

        Dim LastETX As Integer = -1
        Try
            LastETX = Array.LastIndexOf(bMsg, CByte(ETX))
        Catch ex As Exception
            LastETX = -1
        End Try
        If LastETX < 0 Then
            Return False
        End If
        ' For an empty frame such as [Q], LastETX - 1 is below iStartPos + 2. The copy is skipped
        ' and the empty payload returns False.
        If LastETX - 1 >= iStartPos + 2 Then
            Dim i As Integer
            For i = iStartPos + 2 To LastETX - 1
                msg &= Chr(bMsg(i))
            Next
        End If

        msg = msg.Trim
        If msg <> "" Then
            If IsNumeric(msg) Then
                'good to go
                Dim cls As New clsRemoteClipOption
                Select Case msg
                    Case "1"
                        cls.BrightnessMode = clsRemoteClipOption.BrightnessModes._Daytime
                        sReply = "OK"
                    Case "2"
                        cls.BrightnessMode = clsRemoteClipOption.BrightnessModes._NightTime
                        sReply = "OK"
                    Case "3"
                        cls.BrightnessMode = clsRemoteClipOption.BrightnessModes._BlackOut
                        sReply = "OK"
                    Case Else
                        cls.BrightnessMode = clsRemoteClipOption.BrightnessModes._NONE
                        sReply = "ERROR"
                End Select

                If sReply = "OK" Then
                    calldSetBrightnessCommand(cls)
                End If

                Return True

            Else
                Return False
            End If
        Else
            Return False
        End If

    End Function
#End Region

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' Cuts a byte stream into frames from '[' to the next ']', keeping both brackets in each
    ''' frame. Bytes outside frames are ignored, and a frame with no closing ']' is dropped.
    ''' Example: 'x[A]y[0a*b][B' yields '[A]' and '[0a*b]'. The caller must pass an existing list;
    ''' for Nothing input the ByRef list is set to Nothing.
    ''' </summary>
    Private Sub SplitMultipleComands(ByVal bCMD() As Byte, ByRef bReturnCMDs As List(Of Byte()))
        If bCMD Is Nothing Then
            bReturnCMDs = Nothing
            Exit Sub
        End If
        Dim b As Integer = STX
        Dim e As Integer = ETX
        Dim ByteRead As Byte
        Dim bStartRecord As Boolean = False
        Dim aReadByteBuffer() As Byte = Nothing
        For Each ByteRead In bCMD
            If ByteRead = b Then
                ' Starting a new one-byte buffer discards any unfinished frame, so '[A[B]' yields
                ' only '[B]'. A '[' or ']' therefore cannot appear inside a field.
                aReadByteBuffer = New Byte(0) {ByteRead}
                bStartRecord = True
            Else
                ' A ']' seen before any '[' is ignored.
                If ByteRead = e Then
                    If bStartRecord Then
                        ' ReDim Preserve grows the buffer by one element for each byte, copying it
                        ' each time.
                        ReDim Preserve aReadByteBuffer(aReadByteBuffer.Length)
                        aReadByteBuffer(aReadByteBuffer.Length - 1) = ByteRead
                        bStartRecord = False
                        bReturnCMDs.Add(aReadByteBuffer)
                    End If
                Else
                    If bStartRecord Then
                        ReDim Preserve aReadByteBuffer(aReadByteBuffer.Length)
                        aReadByteBuffer(aReadByteBuffer.Length - 1) = ByteRead
                    End If
                End If

            End If
        Next
    End Sub
    ''' <summary>
    ''' Resolves both paths to absolute form, collapsing '..' segments. The candidate must start
    ''' with the folder plus a trailing separator, compared without regard to case. Example: folder
    ''' 'C:\Media\' and path 'C:\Media\..\x.mp4' resolve to 'C:\Media\' and 'C:\x.mp4', so the
    ''' result is False. Path text that GetFullPath cannot handle throws, and that also returns
    ''' False.
    ''' </summary>
    Private Function IsInsideFolder(ByVal sFolder As String, ByVal sPath As String) As Boolean
        Try
            Dim sBase As String = IO.Path.GetFullPath(sFolder)
            ' The trailing separator stops a sibling folder such as 'C:\Media2' from passing a
            ' prefix test for 'C:\Media'.
            If Not sBase.EndsWith(IO.Path.DirectorySeparatorChar.ToString) Then
                sBase &= IO.Path.DirectorySeparatorChar
            End If
            Dim sFull As String = IO.Path.GetFullPath(sPath)
            Return sFull.StartsWith(sBase, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Splits the received bytes into frames and dispatches each one on its second byte: A-H run
    ''' the GET lists, digits and '@' run play and stop, W pauses, and P-V run the SET commands.
    ''' Every handler writes to the same Reply, so in a multi-frame batch setters overwrite it and
    ''' list builders append to it. Handler results are not collected: any non-Nothing input that
    ''' yields at least one frame returns True.
    ''' </summary>
    Private Function ProcessSetMessage(ByVal bCMD() As Byte, ByRef Reply As String) As Boolean
        Dim bReturn As Boolean = False
        If bCMD IsNot Nothing Then


            'split up any commands that were multi
            Dim CMD As List(Of Byte()) = New List(Of Byte())
            ' A fresh list is passed so the splitter can add to it. It comes back Nothing only for
            ' Nothing input.
            SplitMultipleComands(bCMD, CMD)
            If CMD Is Nothing Then
                Return False
            End If
            If CMD.Count <= 0 Then Return False
            For Each b In CMD
                ' Frames from the splitter start with '[' and end with ']', so b(1) is the command
                ' letter. For '[]' it is ']' and falls to Case Else.
                If b(0) And b(0) = STX Then
                    If b(b.Length - 1) And b(b.Length - 1) = ETX Then
                        Select Case b(1)
                            Case CByte(0)
                            Case CByte(Asc("A"))
                                GET_Surfaces(Reply)
                            Case CByte(Asc("B"))
                                GET_ImagesAndVideos(Reply)
                            Case CByte(Asc("C"))
                                GET_BugList(Reply)
                            Case CByte(Asc("D"))
                                GET_AudioList(Reply)
                            Case CByte(Asc("E"))
                                GET_AudioPlayList(Reply)
                            Case CByte(Asc("F"))
                                GET_BugPlayList(Reply)
                            Case CByte(Asc("G"))
                                GET_VideoImagePlayList(Reply)
                            Case CByte(Asc("H"))
                                GET_CurrentVideoSources(Reply)
                            Case CByte(Asc("0"))
                                ProcessPLAY_Video(b, Reply)

                            Case CByte(Asc("9"))
                                ProcessPLAY_PRELOADED_VIDEO(b, Reply)

                            Case CByte(Asc("1"))
                                Try
                                    Dim sMSG As String = System.Text.Encoding.ASCII.GetString(b)
                                Catch ex As Exception
                                End Try
                                ProcessPLAY_Bug(b, Reply)
                            Case CByte(Asc("2"))
                                Try
                                    Dim sMSG As String = System.Text.Encoding.ASCII.GetString(b)
                                Catch ex As Exception
                                End Try
                                ProcessPLAY_Audio(b, Reply)
                            Case CByte(Asc("3"))
                                Try
                                    Dim sMSG As String = System.Text.Encoding.ASCII.GetString(b)
                                Catch ex As Exception
                                End Try
                                ProcessPLAY_VideoPlaylist(b, Reply)

                            Case CByte(Asc("4"))
                                Try
                                    Dim sMSG As String = System.Text.Encoding.ASCII.GetString(b)
                                Catch ex As Exception
                                End Try
                                ProcessPLAY_BugPlaylist(b, Reply)
                            Case CByte(Asc("5"))
                                Try
                                    Dim sMSG As String = System.Text.Encoding.ASCII.GetString(b)
                                Catch ex As Exception
                                End Try
                                ProcessPLAY_AudioPlaylist(b, Reply)
                            Case CByte(Asc("@"))
                                Try
                                    Dim sMSG As String = System.Text.Encoding.ASCII.GetString(b)
                                Catch ex As Exception
                                End Try
                                ProcessPLAY_SynchMasterPlaylist(b, Reply)
                            Case CByte(Asc("6"))
                                Try
                                    Dim sMSG As String = System.Text.Encoding.ASCII.GetString(b)
                                Catch ex As Exception
                                End Try
                                ProcessSTOP_Videos(b, Reply)
                            Case CByte(Asc("7"))
                                Try
                                    Dim sMSG As String = System.Text.Encoding.ASCII.GetString(b)
                                Catch ex As Exception
                                End Try
                                ProcessSTOP_Bugs(b, Reply)
                            Case CByte(Asc("8"))
                                Try
                                    Dim sMSG As String = System.Text.Encoding.ASCII.GetString(b)
                                Catch ex As Exception
                                End Try
                                ProcessSTOP_Audio(b, Reply)
                            Case CByte(Asc("W"))
                                Try
                                    Dim sMSG As String = System.Text.Encoding.ASCII.GetString(b)
                                Catch ex As Exception
                                End Try
                                ProcessPAUSE_Videos(b, Reply)

                            Case CByte(Asc("P"))
                                Try
                                    Dim sMSG As String = System.Text.Encoding.ASCII.GetString(b)
                                Catch ex As Exception
                                End Try
                                ProcessSET_Variable(b, Reply)
                            Case CByte(Asc("Q"))
                                Try
                                    Dim sMSG As String = System.Text.Encoding.ASCII.GetString(b)
                                Catch ex As Exception
                                End Try
                                ProcessSET_BrightnessMode(b, Reply)
                            Case CByte(Asc("R"))
                                Try
                                    Dim sMSG As String = System.Text.Encoding.ASCII.GetString(b)
                                Catch ex As Exception
                                End Try
                                ProcessSET_SelectedPlayer(b, Reply)
                            Case CByte(Asc("S"))
                                Try
                                    Dim sMSG As String = System.Text.Encoding.ASCII.GetString(b)
                                Catch ex As Exception
                                End Try
                                ProcessSET_Hotkey(b, Reply)

                            Case CByte(Asc("T"))
                                Try
                                    Dim sMSG As String = System.Text.Encoding.ASCII.GetString(b)
                                Catch ex As Exception
                                End Try
                                ProcessSET_ToggleLiveVideo(b, Reply)

                            Case CByte(Asc("U"))
                                Try
                                    Dim sMSG As String = System.Text.Encoding.ASCII.GetString(b)
                                Catch ex As Exception
                                End Try
                                ProcessSET_SwitcherInput(b, Reply)
                            Case CByte(Asc("V"))
                                Try
                                    Dim sMSG As String = System.Text.Encoding.ASCII.GetString(b)
                                Catch ex As Exception
                                End Try
                                ProcessSET_ForceXMLReload(b, Reply)
                            ' An unknown letter leaves Reply unchanged, and the final Return True
                            ' still reports success.
                            Case Else
                                bReturn = False
                        End Select
                    End If
                Else

                    ' Text outside brackets is checked for a GPI trigger of the form 'GPI n' or
                    ' 'CC GPI n', split on single spaces.
                    Dim sMSG As String = ""
                    Dim bSMSGError As Boolean = False
                    Try
                        sMSG = System.Text.Encoding.ASCII.GetString(b)
                    Catch ex As Exception
                        bSMSGError = True
                    End Try

                    If bSMSGError = False And sMSG.Trim <> "" Then


                        ' Contains looks at the upper-cased text, but the split parts must also
                        ' equal 'GPI' (and 'CC') after trimming. So 'GPI  5' with two spaces
                        ' splits into three parts and fails both checks.
                        If sMSG.ToUpper.Contains("GPI") Then
                            Dim s() As String = sMSG.Split(" ")
                            Dim iButton As Integer = -1
                            If s.Length = 2 Then
                                If s(0) IsNot Nothing And s(1) IsNot Nothing Then
                                    If s(0).Trim.ToUpper = "GPI" And IsNumeric(s(1).Trim) Then
                                        Try
                                            iButton = CInt(s(1).Trim)
                                        Catch ex As Exception
                                            iButton = -1
                                        End Try
                                    End If
                                End If
                            ElseIf s.Length = 3 Then
                                If s(0) IsNot Nothing And s(1) IsNot Nothing And s(2) IsNot Nothing Then
                                    If s(0).Trim.ToUpper = "CC" And s(1).Trim.ToUpper = "GPI" And IsNumeric(s(2).Trim) Then
                                        Try
                                            iButton = CInt(s(2).Trim)
                                        Catch ex As Exception
                                            iButton = -1
                                        End Try
                                    End If
                                End If
                            End If
                            If iButton <> -1 Then
                                'good to go
                                Dim value As Byte = 255

                                ' Numbers 0-9 are sent as their digit character, so GPI 3 becomes
                                ' [S3] and hotkey '3'. Numbers 65-90 are the ASCII codes of A-Z
                                ' and are sent as that letter, so CC GPI 66 gives hotkey 'B'.
                                ' Other numbers raise nothing.
                                If (iButton >= 0) And (iButton <= 9) Then
                                    value = Asc(iButton.ToString)
                                    ' The built frame matches the layout of an 'S' frame, so
                                    ' ProcessSET_Hotkey applies its usual checks and sets Reply.
                                    Dim bMacro(3) As Byte
                                    bMacro(0) = STX
                                    bMacro(1) = Asc("S")
                                    bMacro(2) = value
                                    bMacro(3) = ETX
                                    ProcessSET_Hotkey(bMacro, Reply)
                                ElseIf (iButton >= Asc("A")) And (iButton <= Asc("Z")) Then
                                    value = iButton
                                    Dim bMacro(3) As Byte
                                    bMacro(0) = STX
                                    bMacro(1) = Asc("S")
                                    bMacro(2) = value
                                    bMacro(3) = ETX
                                    ProcessSET_Hotkey(bMacro, Reply)
                                End If
                            End If
                        End If
                    End If

                End If

            Next

            ' Reached for any non-Nothing input with at least one frame, whatever the handlers
            ' returned.
            bReturn = True
            Return True
        End If
        Return bReturn
    End Function
End Class
