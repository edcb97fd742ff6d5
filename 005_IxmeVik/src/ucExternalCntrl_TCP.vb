#Region "Imports"
Imports System 
Imports System.IO 
Imports System.Text 
Imports System.Net.Sockets 
Imports System.Threading 
Imports System.Net
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

#End Region

''' <summary>
''' A WinForms user control that runs a TCP command server. An accept loop on one BackgroundWorker
''' hands each connection to its own worker. That worker reads ASCII payloads and passes them to
''' ProcessSetMessage, which cuts them into STX…ETX frames and dispatches on the frame's second
''' byte. GET_ functions only fill the reply string. Process functions build a clsRemoteClipOption
''' and raise an event through a wrapper that marshals to the UI thread. Start and stop coordinate
''' through _shuttingDown, the lock-guarded client list and the _activeClientWorkers count.
''' </summary>
Public Class ucExternalCntrl_TCP

#Region "Constants"

    ''' <summary>
    ''' Frame delimiters compared against raw bytes. A command frame is the run of bytes from an STX
    ''' byte through the next ETX byte, and byte index 1 inside that frame selects the handler. The
    ''' handlers read their payload from byte 2 up to the last ETX. SplitMultipleComands and every
    ''' Process function rely on these two values matching what clients send.
    ''' </summary>
    Const STX As Integer = 91
    Const ETX As Integer = 93
    Const ACK As Integer = 6
    Const NAK As Integer = 21
    Const SEP As Integer = 42
    Const CR As Integer = 13

#End Region
#Region "Classes"
    ''' <summary>
    ''' One instance carries the parameters of every command event. Each Process function fills only
    ''' the fields its command uses and leaves the rest at the defaults below, so an event handler
    ''' has to know which fields its event sets. The Serializable attribute allows the standard .NET
    ''' formatters to serialize an instance.
    ''' </summary>
    <Serializable()>
     Public Class clsRemoteClipOption
        'Options for the remote Clipserver
#Region "Enumerators"

        ''' <summary>
        ''' ProcessSET_BrightnessMode maps payload "1", "2" and "3" to the three real modes. _NONE
        ''' is what it stores for any other number, and in that case no event is raised.
        ''' </summary>
        Enum BrightnessModes
            _NONE = 0
            _Daytime = 1
            _NightTime = 2
            _BlackOut = 3
        End Enum
#End Region
        ''' <summary>
        ''' The meaning of this field depends on the command. It holds a surface name for play, stop
        ''' and pause commands, the parser index "1" or "2" for the stats-player command, the input
        ''' number "1" to "6" for the switcher command, and the whole raw payload for the live-video
        ''' toggle.
        ''' </summary>
        Public sTargetSurfaceName As String = ""
        Public FilePath As String = ""
        Public sCMD As String = ""
        Public BGLayer As Boolean
        Public AudioEnabled As Boolean
        Public Looping As Boolean
        ''' <summary>
        ''' Play commands replace this with a name matched in glob_Transitions or with a Crossfade
        ''' fallback. The audio command stores the fade flag "T" or "F" here instead of a transition
        ''' name. The switcher command stores a fixed name chosen from its transition code.
        ''' </summary>
        Public TransitionName As String = "Crossfade"
        Public TransitionCurve As String = "InCubic"
        Public TransitionDuration As Double = 0.5
        Public AutoStart As Boolean
        Public AutoClose As Boolean
        Public AutoRewind As Boolean
        ''' <summary>
        ''' Stays 0 unless a command sets it. The video and video-playlist commands map the letters
        ''' S, Z and C onto it, and they apply different defaults when the letter is absent.
        ''' </summary>
        Public ResizeOption As Integer
        ''' <summary>
        ''' The set-variable and master-sync commands store a string here only after IsNumeric
        ''' accepts it. Every other command leaves the "1" default in place.
        ''' </summary>
        Public TargetVariable As String = "1"
        Public VariableValue As String = ""
        Public VariableDescription As String = ""
        ''' <summary>
        ''' Left at _NONE by every command except the brightness command, and that command only
        ''' raises its event with one of the three real modes.
        ''' </summary>
        Public BrightnessMode As BrightnessModes = BrightnessModes._NONE
        Public HeadShotName As String = ""
        Public HeadShotTeam As String = ""
        ''' <summary>
        ''' Holds the single character taken from byte 2 of a hotkey frame, trimmed and upper-cased.
        ''' It is set only by ProcessSET_Hotkey, which the GPI text path also calls with a frame it
        ''' builds itself.
        ''' </summary>
        Public Hotkey As String = ""
        ''' <summary>
        ''' A value of 0 means act at once. The play-video and master-sync commands store a value
        ''' here only when their optional field parses as a Long greater than zero; any other value
        ''' leaves 0.
        ''' </summary>
        Public TimeOnTargetTicks As Long = 0
    End Class
#End Region

    'TCP LISTENER
    Private serverSocket As TcpListener
    ''' <summary>
    ''' Holds every accepted TcpClient whose worker has not yet removed it. The accept loop adds to
    ''' it, each client worker removes itself, and both shutdown paths snapshot and clear it. All of
    ''' this runs on different threads, so every access goes through _clientsLock.
    ''' </summary>
    Private clients As New List(Of TcpClient)
    ''' <summary>
    ''' The accept-loop worker. Client workers also poll this field's CancellationPending, so
    ''' CancelAsync on it winds down all connections as well as the accept loop. Control_StartServer
    ''' replaces it with a new instance on each start.
    ''' </summary>
    Private backgroundWorker As BackgroundWorker
    ''' <summary>
    ''' Read by Control_StartServer when it creates the listener. A change through TCPPort therefore
    ''' reaches the network only at the next start.
    ''' </summary>
    Private Setting_ListeningPort As Integer = 1001 'Local 1500

#Region "Closing state / worker draining"
    ' _shuttingDown is set to 1 by Control_StopServer. The background
    ' worker loops check it on every pass (~25 ms) and exit cooperatively.
    Private _shuttingDown As Integer = 0
    Private ReadOnly _clientsLock As New Object
    ''' <summary>
    ''' Counts the client workers currently inside HandleClientCommunication. It is changed only
    ''' with Interlocked and read with VolatileRead, so the thread running Control_StopServer sees
    ''' the updates made by the worker threads when it waits for the count to reach zero.
    ''' </summary>
    Private _activeClientWorkers As Integer = 0
    ''' <summary>
    ''' Every worker loop and the event gate read this property. VolatileRead stops a loop on a
    ''' worker thread from keeping a stale copy of the flag after Control_StopServer sets it through
    ''' Interlocked.Exchange on another thread.
    ''' </summary>
    Private ReadOnly Property IsShuttingDown As Boolean
        Get
            Return Thread.VolatileRead(_shuttingDown) <> 0
        End Get
    End Property
#End Region

#Region "Start/Stop Server"

    ''' <summary>
    ''' Start the Server Listening
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Control_StartServer()
        ' When creating or starting the listener fails, the error text is kept and logged once,
        ' and no accept worker is created. The worker is built only after the listener has
        ' started, so the accept loop never begins without a listener that was started.
        Dim bError As Boolean = False
        Dim sError As String = ""

        ' Reset the shutdown flag so a restart is not cancelled by the previous stop.
        Interlocked.Exchange(_shuttingDown, 0)
        ' The handle, made on this (the UI) thread, is what the events below are invoked through.
        Dim hWnd As IntPtr = Me.Handle

        ' TCP INIT
        Try
            ' IPAddress.Any binds every local interface on Setting_ListeningPort. Start throws
            ' when the port is already in use, and the Catch below turns that into the logged
            ' error.
            serverSocket = New TcpListener(IPAddress.Any, Setting_ListeningPort)
            serverSocket.Start()
        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                sError = ex.Message
            End If
            bError = True
        End Try
        If bError Then
            If LOG IsNot Nothing Then LOG.AddMSG("Control_StartServer " & sError, True)
        Else
            ' The accept loop runs on a thread-pool thread. WorkerSupportsCancellation must be
            ' True, because without it the CancelAsync call in Control_StopServer would throw
            ' instead of setting CancellationPending.
            backgroundWorker = New BackgroundWorker()
            backgroundWorker.WorkerReportsProgress = True
            backgroundWorker.WorkerSupportsCancellation = True
            AddHandler backgroundWorker.DoWork, AddressOf HandleClientConnections
            AddHandler backgroundWorker.ProgressChanged, AddressOf BackgroundWorker_ProgressChanged

            Try
                ' RunWorkerAsync returns at once. From here on HandleClientConnections runs in the
                ' background until it is cancelled or the shutdown flag is set.
                backgroundWorker.RunWorkerAsync()
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Close down the TCPListener
    ''' </summary>
    Public Sub Control_StopServer()
        ' 0. Signal every background loop to wind down at its next pass.
        Interlocked.Exchange(_shuttingDown, 1)

        ' 1. Flag any previously active serversocket.
        Dim bWasListening As Boolean = (serverSocket IsNot Nothing)

        ' 2. Request cancellation on the accept/enumerate loop.
        Try
            ' CancelAsync only raises CancellationPending. The accept loop and each client loop
            ' notice it on their next pass; this call does not wait for them.
            If backgroundWorker IsNot Nothing Then backgroundWorker.CancelAsync()
        Catch ex As Exception
        End Try

        ' 3. Stop accepting new connections.
        Try
            ' Stopping the listener frees the port. After this the accept loop's Pending call
            ' throws; that loop swallows the error and keeps sleeping until it sees the flag or
            ' the cancellation.
            If serverSocket IsNot Nothing Then serverSocket.Stop()
        Catch ex As Exception
        End Try

        ' 4. Snapshot + clear the client list under lock, then close
        '    every socket so any blocking Read() in a worker ends.
        Dim toClose As TcpClient() = Nothing
        Try
            SyncLock _clientsLock
                ' The list is copied and cleared inside the lock, but the sockets are closed
                ' outside it, so the lock is held only briefly. When each client worker later runs
                ' its own Remove, it finds nothing, and List.Remove simply returns False in that
                ' case.
                toClose = clients.ToArray()
                clients.Clear()
            End SyncLock
        Catch ex As Exception
            toClose = Nothing
        End Try

        ' Counts only the clients whose Close did not throw. The number appears in the log line
        ' below.
        Dim closedCount As Integer = 0
        If toClose IsNot Nothing Then
            For Each c As TcpClient In toClose
                Try
                    ' Closing the client ends a blocked NetworkStream.Read in that client's
                    ' worker, either with an exception or with 0 bytes. Either one ends the
                    ' worker's loop and runs its Finally, which decrements the counter this method
                    ' waits on.
                    c.Close()
                    closedCount += 1
                Catch ex As Exception
                End Try
            Next
        End If

        ' 5. Wait up to 2000 ms for the client workers to finish.
        Dim drainedMs As Integer = 0
        ' Polls every 10 ms for at most 2000 ms and blocks the calling thread while it waits.
        ' Example: two workers that both finish after 35 ms are checked at 0, 10, 20, 30 and 40
        ' ms, so the loop ends with drainedMs at 40.
        Do While Thread.VolatileRead(_activeClientWorkers) > 0 AndAlso drainedMs < 2000
            Thread.Sleep(10)
            drainedMs += 10
        Loop
        ' The count is read once after the wait, so the timeout branch and its log text both use
        ' the same number.
        Dim leftover As Integer = Thread.VolatileRead(_activeClientWorkers)

        ' 6. Only log if we did something observable.
        Try
            If LOG IsNot Nothing Then
                ' A stop on a server that was never started and had no clients writes no log line.
                ' A timeout is logged as an error; a normal drain is logged as information.
                If bWasListening OrElse closedCount > 0 OrElse leftover > 0 Then
                    If leftover > 0 Then
                        If LOG IsNot Nothing Then LOG.AddMSG("TCP StopServer port " & Setting_ListeningPort.ToString() & ": " & "TIMEOUT after " & drainedMs.ToString() & "ms, " & leftover.ToString() & " worker(s) still live (closed " & closedCount.ToString() & " socket(s))", True)
                    ElseIf LOG IsNot Nothing Then
                        ' Routine cooperative teardown.
                        LOG.AddMSG("TCP StopServer port " & Setting_ListeningPort.ToString() & ": closed " & closedCount.ToString() & " socket(s), workers drained in " & drainedMs.ToString() & "ms", False)
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Handles the Client Connections
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleClientConnections(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        ' Cooperative poll loop: ends on cancellation or when the shutdown flag is set.
        Do While Not backgroundWorker.CancellationPending AndAlso Not Me.IsShuttingDown
            ' Pending is checked before AcceptTcpClient, so the accept call never blocks and the
            ' loop condition is re-checked about every 25 ms. Any exception, including Pending on
            ' a stopped listener, is swallowed, and the loop just sleeps and checks again.
            Try
                If serverSocket.Pending Then
                    Dim tcpClient As TcpClient = serverSocket.AcceptTcpClient()

                    ' If Control_StopServer fired while accepting, drop this
                    ' connection instead of starting a new worker.
                    If Me.IsShuttingDown Then
                        ' A connection accepted while a stop is under way is closed at once and is
                        ' never added to clients. This keeps it from outliving the drain in
                        ' Control_StopServer.
                        Try
                            tcpClient.Close()
                        Catch ex As Exception
                        End Try
                        ' Exit Try leaves the Try block and continues at the Sleep below, so the
                        ' loop still re-checks its condition instead of ending here.
                        Exit Try
                    End If

                    ' The client is registered before its worker starts. A stop that runs at the
                    ' same time will therefore find it in its snapshot and close it.
                    SyncLock _clientsLock
                        clients.Add(tcpClient)
                    End SyncLock

                    ' Each connection gets its own BackgroundWorker with cancellation left off. It
                    ' is ended through the shutdown flag, the accept worker's CancellationPending
                    ' and the closing of its socket.
                    Dim worker As New BackgroundWorker()
                    AddHandler worker.DoWork, AddressOf HandleClientCommunication
                    ' The TcpClient travels as the DoWork argument and comes back as e.Argument in
                    ' HandleClientCommunication.
                    worker.RunWorkerAsync(tcpClient)
                End If
            Catch ex As Exception
            End Try
            Thread.Sleep(25)
        Loop

        ' Cooperative shutdown: close every client socket we still hold.
        Try
            ' This is the same snapshot-and-close as in Control_StopServer, for the case where
            ' this loop ends through cancellation. Whichever of the two runs second finds the list
            ' already empty.
            Dim toClose As TcpClient() = Nothing
            SyncLock _clientsLock
                toClose = clients.ToArray()
                clients.Clear()
            End SyncLock
            If toClose IsNot Nothing Then
                For Each c As TcpClient In toClose
                    Try
                        c.Close()
                    Catch ex As Exception
                    End Try
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Handles the Client Communication
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleClientCommunication(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        ' This is the method that will handle the client's communication
        Dim tcpClient As TcpClient = e.Argument
        ' A Nothing argument returns before the counter is incremented, so the increment and
        ' decrement below stay paired.
        If tcpClient Is Nothing Then
            Return
        End If

        ' Count this worker so Control_StopServer can wait for it to finish.
        Interlocked.Increment(_activeClientWorkers)
        ' The Finally block undoes the increment on every way out, including the early Return when
        ' no stream can be obtained.
        Try
            Dim networkStream As NetworkStream = Nothing
            Try
                ' GetStream throws when the client is already closed or not connected, for example
                ' when a stop closed it between accept and this point.
                networkStream = tcpClient.GetStream()
            Catch ex As Exception
                networkStream = Nothing
            End Try
            If networkStream Is Nothing Then
                Return
            End If

            ' VB array bounds are inclusive, so this buffer holds ReceiveBufferSize + 1 bytes, and
            ' each Read asks for at most ReceiveBufferSize of them. The bytes returned by one Read
            ' are handled as one message on their own.
            Dim bytesFrom(tcpClient.ReceiveBufferSize) As Byte
            Dim dataFromClient As String
            ' Setting shouldContinue to True ends the read loop. It is set on end of stream, on
            ' shutdown and on any exception.
            Dim shouldContinue As Boolean = False

            While Not shouldContinue AndAlso
                  Not Me.IsShuttingDown AndAlso
                  Not backgroundWorker.CancellationPending

                Try
                    ' Read blocks until data arrives. It returns 0 when the peer closes the
                    ' connection and throws when the socket is closed under it; both cases end the
                    ' loop.
                    Dim bytesRead = networkStream.Read(bytesFrom, 0, tcpClient.ReceiveBufferSize)
                    If bytesRead <= 0 Then
                        shouldContinue = True
                    Else
                        ' Encoding.ASCII turns each byte above 127 into '?'. Such bytes therefore
                        ' reach ProcessSetMessage as the '?' byte after the text is encoded again
                        ' below.
                        dataFromClient = System.Text.Encoding.ASCII.GetString(bytesFrom, 0, bytesRead)
                        'Ignore the Server heartbeat
                        If Me.IsShuttingDown Then
                            ' A stop that arrives while data was being read wins: the data is
                            ' dropped and gets no reply.
                            shouldContinue = True
                        ElseIf (Not dataFromClient.ToLower.Contains("heartbeat") And Not String.IsNullOrWhiteSpace(dataFromClient)) Then

                            'Log the message
                            If LOG IsNot Nothing Then LOG.AddMSG("TCP Message: " & dataFromClient, False)

                            ' sReply stays empty when no handler sets it, and the client then
                            ' receives a bare line feed. When one payload holds several frames,
                            ' each handler writes to the same string, so only the last value
                            ' written is sent.
                            Dim sReply As String = ""

                            'Convert to bytearray
                            Dim ByteArrayFromString As Byte() = System.Text.Encoding.ASCII.GetBytes(dataFromClient)
                            'Processing command associates with string
                            Me.ProcessSetMessage(ByteArrayFromString, sReply)
                            ' Finally send the reply.
                            Dim reply() As Byte = System.Text.Encoding.ASCII.GetBytes(sReply & Chr(10))
                            ' Each non-heartbeat payload gets one reply line ending in Chr(10),
                            ' whatever ProcessSetMessage returned.
                            networkStream.Write(reply, 0, reply.Length)
                        Else
                            ' Send the heartbeat reply - OK.
                            Dim reply() As Byte = System.Text.Encoding.ASCII.GetBytes("HB-OK" & Chr(10))
                            ' This branch is reached by any payload whose lower-cased text
                            ' contains "heartbeat" and by any payload that is empty or only
                            ' whitespace. Such payloads are never parsed as commands.
                            networkStream.Write(reply, 0, reply.Length)
                        End If
                    End If
                Catch ex As Exception
                    ' The listener or the socket is being closed out from
                    ' under us. Treat it as a cooperative exit.
                    shouldContinue = True
                End Try
                ' The pause only spaces out loop passes. Read itself already blocks while no data
                ' is waiting.
                Thread.Sleep(25)
            End While
        Finally
            ' Remove our client record (Control_StopServer may already have
            ' cleared the list).
            Try
                SyncLock _clientsLock
                    ' The remove is done under the lock. If a stop has already cleared the list,
                    ' it finds nothing to remove.
                    clients.Remove(tcpClient)
                End SyncLock
            Catch ex As Exception
            End Try

            ' Close the socket.
            Try
                ' This runs even when Control_StopServer has already closed this client. Any
                ' exception from the second close is ignored.
                tcpClient.Close()
            Catch ex As Exception
            End Try

            ' The decrement comes last, so the drain wait in Control_StopServer sees zero only
            ' after this client has left the list and its socket is closed.
            Interlocked.Decrement(_activeClientWorkers)
        End Try
    End Sub

    ''' <summary>
    ''' BackgroundWorker raises ProgressChanged through the synchronization context that was current
    ''' when RunWorkerAsync was called. This handler passes the progress UserState on as
    ''' DataReceived text.
    ''' </summary>
    Public Sub BackgroundWorker_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        'Set Activity Overlay
        Dim text As String = CStr(e.UserState)
        RaiseEvent DataReceived(text)
    End Sub

    Private myMediaDir As String = ""

    ''' <summary>
    ''' The root folder for all media lookups. The GET and Play functions add a trailing backslash
    ''' to it in place, so a value set without one reads back with it after the first command. They
    ''' also look in its Templates, Audio and PlayLists subfolders.
    ''' </summary>
    Public Property MediaDir As String
        Get
            Return myMediaDir
        End Get
        Set(ByVal value As String)
            myMediaDir = value
        End Set
    End Property

    ''' <summary>
    ''' Changing the port takes effect at the next Control_StartServer. A listener that is already
    ''' running keeps the port it was started on.
    ''' </summary>
    Public Property TCPPort() As Integer
        Get
            Return Setting_ListeningPort
        End Get
        Set(ByVal Port As Integer)
            Setting_ListeningPort = Port
        End Set
    End Property

    ''' <summary>
    ''' Records the state last requested through ServerListening, not whether the listener actually
    ''' bound.
    ''' </summary>
    Private IAmListening As Boolean


    ''' <summary>
    ''' Every assignment runs the start or the stop routine, whatever the previous value was.
    ''' Setting False runs the full stop, including its wait of up to about two seconds.
    ''' </summary>
    Public Property ServerListening() As Boolean
        Get
            Return IAmListening
        End Get

        Set(ByVal Listening As Boolean)
            IAmListening = Listening
            If IAmListening Then
                Control_StartServer()
            Else
                Control_StopServer()
            End If
        End Set

    End Property

#End Region

    ' Marshal-Target Gate
    ' The events below are only marshalled with BeginInvoke when a control
    ' in the parent chain still has a window handle and is not disposed.
    Private Function GetMarshalTarget() As Control
        ' Walks from this control up the Parent chain and returns the first control whose window
        ' handle exists. It returns Nothing when none has a handle, or when a control being torn
        ' down throws during the walk.
        Try
            Dim c As Control = Me
            Do While c IsNot Nothing
                If c.IsHandleCreated Then Return c
                c = c.Parent
            Loop
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Gate checked by every event wrapper. It refuses while the server is stopping, while this
    ''' control is disposed or disposing, and when no control in the parent chain has a handle.
    ''' Control.BeginInvoke marshals through the nearest ancestor with a handle and throws when
    ''' there is none. InvokeRequired reports False in that case, which would raise the event on the
    ''' worker thread. Checking first avoids both.
    ''' </summary>
    Private Function CanDispatch() As Boolean
        If IsShuttingDown Then Return False
        Try
            If Me.IsDisposed OrElse Me.Disposing Then Return False
            Dim target = GetMarshalTarget()
            If target Is Nothing Then Return False
            If target.IsDisposed OrElse target.Disposing Then Return False
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

#Region "Events"
#Region "Play Video Events"
    ''' <summary>
    ''' Raised from ProcessPLAY_Video. It carries FilePath, sTargetSurfaceName, BGLayer,
    ''' TransitionName, Looping, AutoClose, AutoStart, AudioEnabled, ResizeOption and
    ''' TimeOnTargetTicks.
    ''' </summary>
    Event PlayVideoCommand(ByVal cls As clsRemoteClipOption) 'The Play Video Method was Called Event
    ''' <summary>
    ''' The pattern shared by every wrapper below. The call comes from a client worker thread. When
    ''' InvokeRequired is True, the wrapper re-posts itself with BeginInvoke, and the second pass
    ''' runs on the UI thread, checks CanDispatch again and raises the event. BeginInvoke does not
    ''' wait, so the TCP reply is sent without waiting for the handler and does not report how it
    ''' went. Exceptions, including ones thrown by handlers, are swallowed.
    ''' </summary>
    Public Sub calldPlayVideoCommand(ByVal cls As clsRemoteClipOption)
        If cls Is Nothing Then Return
        Try
            If Not CanDispatch() Then Return
            If Me.InvokeRequired Then
                Me.BeginInvoke(New dPlayVideoCommand(AddressOf calldPlayVideoCommand), New Object() {cls})
            Else
                RaiseEvent PlayVideoCommand(cls)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Delegate Sub dPlayVideoCommand(ByVal cls As clsRemoteClipOption)
    ''' <summary>
    ''' Raised from ProcessPLAY_PRELOADED_VIDEO with only sTargetSurfaceName and BGLayer set. No
    ''' file accompanies it.
    ''' </summary>
    Event PlayPreLoadedVideoCommand(ByVal cls As clsRemoteClipOption) 'The Play Preloaded Video Method was Called Event
    Public Sub calldPlayPreLoadedVideoCommand(ByVal cls As clsRemoteClipOption)
        If cls Is Nothing Then Return
        Try
            If Not CanDispatch() Then Return
            If Me.InvokeRequired Then
                Me.BeginInvoke(New dPlayPreLoadedVideoCommand(AddressOf calldPlayPreLoadedVideoCommand), New Object() {cls})
            Else
                RaiseEvent PlayPreLoadedVideoCommand(cls)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Delegate Sub dPlayPreLoadedVideoCommand(ByVal cls As clsRemoteClipOption)
    ''' <summary>
    ''' Raised from ProcessPLAY_LinkItem with only FilePath set. That value is the first payload
    ''' field as sent; it is not joined to MediaDir or checked for existence.
    ''' </summary>
    Event PlayLinkCommand(ByVal cls As clsRemoteClipOption) 'The Play Link Method was Called Event
    Public Sub calldPlayLinkCommand(ByVal cls As clsRemoteClipOption)
        If cls Is Nothing Then Return
        Try
            If Not CanDispatch() Then Return
            If Me.InvokeRequired Then
                Me.BeginInvoke(New dPlayLinkCommand(AddressOf calldPlayLinkCommand), New Object() {cls})
            Else
                RaiseEvent PlayLinkCommand(cls)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Delegate Sub dPlayLinkCommand(ByVal cls As clsRemoteClipOption)
    ''' <summary>
    ''' Raised from ProcessPLAY_Bug. FilePath has passed the Templates-folder and .tmp checks, and
    ''' the event also carries sTargetSurfaceName, TransitionName, BGLayer and AutoStart set to
    ''' True.
    ''' </summary>
    Event PlayBugCommand(ByVal cls As clsRemoteClipOption) 'The Play Bug Method was Called Event
    Public Sub calldPlayBugCommand(ByVal cls As clsRemoteClipOption)
        If cls Is Nothing Then Return
        Try
            If Not CanDispatch() Then Return
            If Me.InvokeRequired Then
                Me.BeginInvoke(New dPlayBugCommand(AddressOf calldPlayBugCommand), New Object() {cls})
            Else
                RaiseEvent PlayBugCommand(cls)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Delegate Sub dPlayBugCommand(ByVal cls As clsRemoteClipOption)
    ''' <summary>
    ''' Raised from ProcessPLAY_Audio with FilePath, Looping and the fade flag stored in
    ''' TransitionName. No surface name is set.
    ''' </summary>
    Event PlayAudioCommand(ByVal cls As clsRemoteClipOption) 'The Play Audio Method was Called Event
    Public Sub calldPlayAudioCommand(ByVal cls As clsRemoteClipOption)
        If cls Is Nothing Then Return
        Try
            If Not CanDispatch() Then Return
            If Me.InvokeRequired Then
                Me.BeginInvoke(New dPlayAudioCommand(AddressOf calldPlayAudioCommand), New Object() {cls})
            Else
                RaiseEvent PlayAudioCommand(cls)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Delegate Sub dPlayAudioCommand(ByVal cls As clsRemoteClipOption)
#End Region
#Region "Set Variable / Toggle Live Video Events"
    ''' <summary>
    ''' Raised from ProcessSET_Variable with TargetVariable, VariableValue and VariableDescription
    ''' set.
    ''' </summary>
    Event SetVBLCommand(ByVal cls As clsRemoteClipOption) 'The Set VBL Method was Called Event
    Public Sub calldSetVBLCommand(ByVal cls As clsRemoteClipOption)
        If cls Is Nothing Then Return
        Try
            If Not CanDispatch() Then Return
            If Me.InvokeRequired Then
                Me.BeginInvoke(New dSetVBLCommand(AddressOf calldSetVBLCommand), New Object() {cls})
            Else
                RaiseEvent SetVBLCommand(cls)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Delegate Sub dSetVBLCommand(ByVal cls As clsRemoteClipOption)
    ''' <summary>
    ''' Raised from ProcessSET_ToggleLiveVideo. The whole untrimmed payload is in
    ''' sTargetSurfaceName.
    ''' </summary>
    Event SetLiveVideoCommand(ByVal cls As clsRemoteClipOption) 'The Toggle Live Video Method was Called Event
    Public Sub calldSetLiveVideoCommand(ByVal cls As clsRemoteClipOption)
        If cls Is Nothing Then Return
        Try
            If Not CanDispatch() Then Return
            If Me.InvokeRequired Then
                Me.BeginInvoke(New dSetLiveVideoCommand(AddressOf calldSetLiveVideoCommand), New Object() {cls})
            Else
                RaiseEvent SetLiveVideoCommand(cls)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Delegate Sub dSetLiveVideoCommand(ByVal cls As clsRemoteClipOption)
    ''' <summary>
    ''' Raised from ProcessSET_SwitcherInput. sTargetSurfaceName holds the input number "1" to "6",
    ''' and TransitionName holds the transition name.
    ''' </summary>
    Event SetSwitcherInput(ByVal cls As clsRemoteClipOption) 'The Set Switcher Input Method was Called Event
    Public Sub calldSetSwitcherInput(ByVal cls As clsRemoteClipOption)
        If cls Is Nothing Then Return
        Try
            If Not CanDispatch() Then Return
            If Me.InvokeRequired Then
                Me.BeginInvoke(New dSetSwitcherInput(AddressOf calldSetSwitcherInput), New Object() {cls})
            Else
                RaiseEvent SetSwitcherInput(cls)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Delegate Sub dSetSwitcherInput(ByVal cls As clsRemoteClipOption)

#End Region
#Region "Set Brightness Events"
    ''' <summary>
    ''' Raised from ProcessSET_BrightnessMode with BrightnessMode set to one of the three real
    ''' modes.
    ''' </summary>
    Event SetBrightCommand(ByVal cls As clsRemoteClipOption) 'The Set Brightness Method was Called Event
    ''' <summary>
    ''' The wrapper's name differs from the event and delegate it uses, SetBrightCommand and
    ''' dSetBrightCommand, so renaming one of them needs the others checked.
    ''' </summary>
    Public Sub calldSetBrightnessCommand(ByVal cls As clsRemoteClipOption)
        If cls Is Nothing Then Return
        Try
            If Not CanDispatch() Then Return
            If Me.InvokeRequired Then
                Me.BeginInvoke(New dSetBrightCommand(AddressOf calldSetBrightnessCommand), New Object() {cls})
            Else
                RaiseEvent SetBrightCommand(cls)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Delegate Sub dSetBrightCommand(ByVal cls As clsRemoteClipOption)
#End Region
#Region "Set Stats Player Event"
    ''' <summary>
    ''' Raised from ProcessSET_SelectedPlayer. sTargetSurfaceName holds "1" or "2", HeadShotTeam
    ''' holds "H" or "G", and HeadShotName holds the player name.
    ''' </summary>
    Event SetStatsPlayerCommand(ByVal cls As clsRemoteClipOption) 'The Set Statsplayer Method was called event
    Public Sub calledSetStatsPlayerCommand(ByVal cls As clsRemoteClipOption)
        If cls Is Nothing Then Return
        Try
            If Not CanDispatch() Then Return
            If Me.InvokeRequired Then
                Me.BeginInvoke(New dSetStatsPlayerCommand(AddressOf calledSetStatsPlayerCommand), New Object() {cls})
            Else
                RaiseEvent SetStatsPlayerCommand(cls)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Delegate Sub dSetStatsPlayerCommand(ByVal cls As clsRemoteClipOption)
#End Region
#Region "Hotkey Event"
    ''' <summary>
    ''' Raised from ProcessSET_Hotkey with only Hotkey set.
    ''' </summary>
    Event SetHotkeyCommand(ByVal cls As clsRemoteClipOption) 'The Hotkey Method was called event
    Public Sub calledSetHotkeyCommand(ByVal cls As clsRemoteClipOption)
        If cls Is Nothing Then Return
        Try
            If Not CanDispatch() Then Return
            If Me.InvokeRequired Then
                Me.BeginInvoke(New dSetHotkeyCommand(AddressOf calledSetHotkeyCommand), New Object() {cls})
            Else
                RaiseEvent SetHotkeyCommand(cls)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Delegate Sub dSetHotkeyCommand(ByVal cls As clsRemoteClipOption)
#End Region
#Region "Force XMLReload Event"
    ''' <summary>
    ''' Raised from ProcessSET_ForceXMLReload with the digit read from the frame, or with 0 when
    ''' that byte is not a digit.
    ''' </summary>
    Event SetForceXMLRefreshCommand(ByVal ParserIndex As Integer) 'The Force XML Reload was called Event
    ''' <summary>
    ''' The argument here is an Integer rather than an option object, so the guard drops negative
    ''' indexes instead of Nothing.
    ''' </summary>
    Public Sub calledForceXMLRefreshCommand(ByVal ParserIndex As Integer)
        If ParserIndex < 0 Then Return
        Try
            If Not CanDispatch() Then Return
            If Me.InvokeRequired Then
                Me.BeginInvoke(New dSetForceXMLRefreshCommand(AddressOf calledForceXMLRefreshCommand), New Object() {ParserIndex})
            Else
                RaiseEvent SetForceXMLRefreshCommand(ParserIndex)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Delegate Sub dSetForceXMLRefreshCommand(ByVal ParserIndex As Integer)
#End Region
#Region "Play Playlist Events"
    ''' <summary>
    ''' Raised from ProcessPLAY_VideoPlaylist. It carries a .plV FilePath, sTargetSurfaceName and
    ''' BGLayer, and TransitionName, Looping and ResizeOption when those optional fields are
    ''' present.
    ''' </summary>
    Event PlayVideoPlaylistCommand(ByVal cls As clsRemoteClipOption) 'The Video Playlist Method was Called Event
    Public Sub call_dPlayVideoPlaylistCommand(ByVal cls As clsRemoteClipOption)
        If cls Is Nothing Then Return
        Try
            If Not CanDispatch() Then Return
            If Me.InvokeRequired Then
                Me.BeginInvoke(New dPlayVideoPlaylistCommand(AddressOf call_dPlayVideoPlaylistCommand), New Object() {cls})
            Else
                RaiseEvent PlayVideoPlaylistCommand(cls)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Delegate Sub dPlayVideoPlaylistCommand(ByVal cls As clsRemoteClipOption)
    ''' <summary>
    ''' Raised from ProcessPLAY_BugPlaylist. It carries a .plB FilePath, sTargetSurfaceName,
    ''' TransitionName, Looping and BGLayer.
    ''' </summary>
    Event PlayBugPlaylistCommand(ByVal cls As clsRemoteClipOption) 'The Bug Playlist Method was Called Event
    Public Sub call_dPlayBugPlaylistCommand(ByVal cls As clsRemoteClipOption)
        If cls Is Nothing Then Return
        Try
            If Not CanDispatch() Then Return
            If Me.InvokeRequired Then
                Me.BeginInvoke(New dPlayBugPlaylistCommand(AddressOf call_dPlayBugPlaylistCommand), New Object() {cls})
            Else
                RaiseEvent PlayBugPlaylistCommand(cls)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Delegate Sub dPlayBugPlaylistCommand(ByVal cls As clsRemoteClipOption)
    ''' <summary>
    ''' Raised from ProcessPLAY_AudioPlaylist with only a .plA FilePath and Looping set.
    ''' </summary>
    Event PlayAudioPlaylistCommand(ByVal cls As clsRemoteClipOption) 'The Audio Playlist Method was Called Event
    Public Sub call_dPlayAudioPlaylistCommand(ByVal cls As clsRemoteClipOption)
        If cls Is Nothing Then Return
        Try
            If Not CanDispatch() Then Return
            If Me.InvokeRequired Then
                Me.BeginInvoke(New dPlayAudioPlaylistCommand(AddressOf call_dPlayAudioPlaylistCommand), New Object() {cls})
            Else
                RaiseEvent PlayAudioPlaylistCommand(cls)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Delegate Sub dPlayAudioPlaylistCommand(ByVal cls As clsRemoteClipOption)
    ''' <summary>
    ''' Raised from ProcessPLAY_SynchMasterPlaylist with BGLayer, the upper-cased
    ''' sTargetSurfaceName, TargetVariable and TimeOnTargetTicks. The background-name field is
    ''' checked for presence but is not stored.
    ''' </summary>
    Event Play_MasterPlayListSync(ByVal cls As clsRemoteClipOption) 'The Master Playlist Sync Method was Called Event
    Public Sub call_dPlay_MasterPlayListSync(ByVal cls As clsRemoteClipOption)
        If cls Is Nothing Then Return
        Try
            If Not CanDispatch() Then Return
            If Me.InvokeRequired Then
                Me.BeginInvoke(New dPlay_MasterPlayListSync(AddressOf call_dPlay_MasterPlayListSync), New Object() {cls})
            Else
                RaiseEvent Play_MasterPlayListSync(cls)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Delegate Sub dPlay_MasterPlayListSync(ByVal cls As clsRemoteClipOption)
#End Region
#Region "Stop / Pause Videos Events"
    ''' <summary>
    ''' Raised from ProcessPAUSE_Videos with sTargetSurfaceName and BGLayer set.
    ''' </summary>
    Event PauseVideoCommand(ByVal cls As clsRemoteClipOption) 'The Pause Video Method was Called Event
    Public Sub calldPauseVideoCommand(ByVal cls As clsRemoteClipOption)
        If cls Is Nothing Then Return
        Try
            If Not CanDispatch() Then Return
            If Me.InvokeRequired Then
                Me.BeginInvoke(New dPauseVideoCommand(AddressOf calldPauseVideoCommand), New Object() {cls})
            Else
                RaiseEvent PauseVideoCommand(cls)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Delegate Sub dPauseVideoCommand(ByVal cls As clsRemoteClipOption)
    ''' <summary>
    ''' Raised from ProcessSTOP_Videos with sTargetSurfaceName and BGLayer set.
    ''' </summary>
    Event StopVideoCommand(ByVal cls As clsRemoteClipOption) 'The Stop Video Method was Called Event
    Public Sub calldStopVideoCommand(ByVal cls As clsRemoteClipOption)
        If cls Is Nothing Then Return
        Try
            If Not CanDispatch() Then Return
            If Me.InvokeRequired Then
                Me.BeginInvoke(New dStopVideoCommand(AddressOf calldStopVideoCommand), New Object() {cls})
            Else
                RaiseEvent StopVideoCommand(cls)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Delegate Sub dStopVideoCommand(ByVal cls As clsRemoteClipOption)
    ''' <summary>
    ''' Raised from ProcessSTOP_Bugs with sTargetSurfaceName and BGLayer set.
    ''' </summary>
    Event StopBugCommand(ByVal cls As clsRemoteClipOption) 'The Stop Bug Method was Called Event
    Public Sub calldStopBugCommand(ByVal cls As clsRemoteClipOption)
        If cls Is Nothing Then Return
        Try
            If Not CanDispatch() Then Return
            If Me.InvokeRequired Then
                Me.BeginInvoke(New dStopBugCommand(AddressOf calldStopBugCommand), New Object() {cls})
            Else
                RaiseEvent StopBugCommand(cls)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Delegate Sub dStopBugCommand(ByVal cls As clsRemoteClipOption)
    ''' <summary>
    ''' Raised from ProcessSTOP_Audio. It has no parameters, so the handler gets no information
    ''' about which audio to stop.
    ''' </summary>
    Event StopAudioCommand() 'The Stop Audio Method was Called Event
    ''' <summary>
    ''' Unlike the other wrappers, CanDispatch runs before the Try, and the delegate is posted
    ''' without an argument array because the event takes no arguments.
    ''' </summary>
    Public Sub calldStopAudioCommand()
        If Not CanDispatch() Then Return
        Try
            If Me.InvokeRequired Then
                Me.BeginInvoke(New dStopAudioCommand(AddressOf calldStopAudioCommand))
            Else
                RaiseEvent StopAudioCommand()
            End If
        Catch ex As Exception
        End Try
    End Sub
    Delegate Sub dStopAudioCommand()
#End Region

#End Region

    '#########################################################
    '### External Control event calls
    '#########################################################

#Region "GET messages"

    ''' <summary>
    ''' The four layers reported for each display, in the order they appear in the reply.
    ''' </summary>
    Private Shared ReadOnly _RunningMediaLayers As modGlobals._3DLayers() = {modGlobals._3DLayers.BG_Bug, modGlobals._3DLayers.BG_ClipLayer, modGlobals._3DLayers.FG_Bug, modGlobals._3DLayers.FG_ClipLayer}
    ''' <summary>
    ''' Parallel to _RunningMediaLayers: index n of this array is the label written for layer n of
    ''' that one. The two arrays must keep the same length and order.
    ''' </summary>
    Private Shared ReadOnly _RunningMediaLayerNames As String() = {"BG_Bug", "BG_ClipLayer", "FG_Bug", "FG_ClipLayer"}

    'Reply: Index,DisplayName,Layer,RunningName, entries separated by *
    Private Function GET_CurrentlyRunningMedia(ByRef sReply As String) As Boolean
        ' These early returns leave sReply untouched. The client then receives whatever an earlier
        ' frame in the same payload wrote, or an empty line.
        If Displays Is Nothing OrElse Displays.Length <= 0 Then
            Return False
        End If

        ' This function and the other GET functions run on the client's worker thread, not through
        ' the event wrappers.
        Dim liveForm As frmUI = frmUI.LiveUI
        If liveForm Is Nothing Then
            Return False
        End If

        Dim playCntrls() As uc_PlayCntrl_2 = liveForm.ucPlayCntrl
        If playCntrls Is Nothing OrElse playCntrls.Length <= 0 Then
            Return False
        End If

        Dim sb As New StringBuilder(256)
        Dim nEntries As Integer = 0
        Dim nDisplay As Integer = 0
        ' Displays and play controls are paired by index. A display that is Nothing, that lies
        ' beyond the last play control, or whose control is Nothing is skipped. Every display that
        ' is kept adds four entries, so two such displays give eight.
        For nDisplay = 0 To Displays.Length - 1
            If Displays(nDisplay) IsNot Nothing AndAlso nDisplay <= playCntrls.Length - 1 Then
                Dim playCntrl As uc_PlayCntrl_2 = playCntrls(nDisplay)
                If playCntrl IsNot Nothing Then
                    Dim sIndex As String = nDisplay.ToString()
                    Dim sDisplayName As String = Displays(nDisplay).DisplayName
                    For nLayer As Integer = 0 To _RunningMediaLayers.Length - 1
                        Dim layer As modGlobals._3DLayers = _RunningMediaLayers(nLayer)
                        ' The '*' goes before every entry except the first, and each entry ends
                        ' with a comma after the running name. Example: display 0 named Main, with
                        ' only a background clip at C:\m\intro.mp4, gives
                        ' "0,Main,BG_Bug,,*0,Main,BG_ClipLayer,intro.mp4,*0,Main,FG_Bug,,*0,Main,FG_ClipLayer,".
                        If nEntries > 0 Then sb.Append("*"c)
                        sb.Append(sIndex)
                        sb.Append(","c)
                        sb.Append(sDisplayName)
                        sb.Append(","c)
                        sb.Append(_RunningMediaLayerNames(nLayer))
                        sb.Append(","c)

                        Dim sRunningName As String = String.Empty
                        ' Bug layers report the template name of the loaded graphics template. A
                        ' missing template, or one with no name, gives an empty field.
                        If layer = modGlobals._3DLayers.BG_Bug Then
                            Dim bgTemplate As clsGFXTemplate = playCntrl._BackgroundGfxTemplate
                            If bgTemplate IsNot Nothing AndAlso bgTemplate.TemplateName IsNot Nothing Then
                                sRunningName = bgTemplate.TemplateName
                            End If
                        ElseIf layer = modGlobals._3DLayers.FG_Bug Then
                            Dim fgTemplate As clsGFXTemplate = playCntrl._ForegroundGfxTemplate
                            If fgTemplate IsNot Nothing AndAlso fgTemplate.TemplateName IsNot Nothing Then
                                sRunningName = fgTemplate.TemplateName
                            End If
                        ElseIf layer = modGlobals._3DLayers.BG_ClipLayer Then
                            ' Clip layers report only the file name of the running path.
                            ' Path.GetFileName returns Nothing for Nothing, so the check below
                            ' leaves the field empty when no clip is loaded.
                            Dim sBgFile As String = Path.GetFileName(playCntrl._BackgroundRunningName)
                            If sBgFile IsNot Nothing Then
                                sRunningName = sBgFile
                            End If
                        ElseIf layer = modGlobals._3DLayers.FG_ClipLayer Then
                            Dim sFgFile As String = Path.GetFileName(playCntrl._ForegroundRunningName)
                            If sFgFile IsNot Nothing Then
                                sRunningName = sFgFile
                            End If
                        End If

                        sb.Append(sRunningName)
                        sb.Append(","c)
                        nEntries += 1
                    Next
                End If
            End If
        Next

        ' nEntries stays 0 when every display was skipped. sReply is then left as it was.
        If nEntries <= 0 Then
            Return False
        Else
            sReply = sb.ToString()
            Return True
        End If
    End Function

    ''' <summary>
    ''' Lists the source paths of every media button whose SRC_Type is Linked. Each path is followed
    ''' by '*', so two links give "a*b*". When there are no buttons, sReply is not set; when none
    ''' are linked, the reply is "No Links".
    ''' </summary>
    Private Function GET_Links(ByRef sReply As String) As Boolean
        If glob_ButtonPage Is Nothing OrElse glob_ButtonPage.MediaButtons Is Nothing OrElse glob_ButtonPage.MediaButtons.Length = 0 Then
            Return False
        End If

        Dim sb As New StringBuilder()
        Dim btn As New clsMediaButton()
        For Each btn In glob_ButtonPage.MediaButtons
            If btn IsNot Nothing AndAlso btn.SRC_Type = clsMediaButton.SRCTypes.Linked Then
                sb.Append(btn.SRC_Path.ToString() & "*")
            End If
        Next

        If sb.Length > 0 Then
            sReply = sb.ToString()
            Return True
        Else
            sReply = "No Links"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Joins the display names with '*'. A Nothing slot is skipped without a placeholder, so a
    ''' name's position in this reply can differ from its display index; GET_CurrentlyRunningMedia
    ''' reports the index explicitly instead.
    ''' </summary>
    Private Function GET_Surfaces(ByRef sReply As String) As Boolean
        Dim sb As New StringBuilder()
        If Displays IsNot Nothing Then
            If Displays.Length > 0 Then
                Dim t As Integer
                For t = 0 To Displays.Length - 1
                    If Displays(t) IsNot Nothing Then
                        Dim sName As String = Displays(t).DisplayName
                        If t <> Displays.Length - 1 Then
                            sb.Append(sName & "*")
                        Else
                            sb.Append(sName)
                        End If
                    End If
                Next

                If sb.Length > 0 Then
                    sReply = sb.ToString()
                    Return True
                Else
                    sReply = "No Surfaces"
                    Return False
                End If
            Else
                sReply = "No Surfaces"
                Return False
            End If
        Else
            sReply = "No Surfaces"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Lists the top-level files in MediaDir that match the listed image and video patterns. The
    ''' names are merged across patterns, sorted, and joined with '*'.
    ''' </summary>
    Private Function GET_ImagesAndVideos(ByRef sReply As String) As Boolean
        If Not MediaDir.EndsWith("\") Then MediaDir &= "\"

        Dim di As DirectoryInfo = Nothing
        ' The DirectoryInfo constructor throws for a path it cannot accept, and that case returns
        ' False with sReply unchanged. A well-formed path whose folder is missing gets the
        ' "Directory Does Not Exist" reply instead.
        Try
            di = New DirectoryInfo(MediaDir)
        Catch ex As Exception
            di = Nothing
        End Try

        If di Is Nothing Then
            Return False
        ElseIf Directory.Exists(MediaDir) Then
            ' Each pattern is queried on its own, and a failure for one pattern only skips that
            ' pattern. The "*.bmp*" pattern matches any extension that starts with .bmp.
            Dim sFileTypes() As String = {"*.avi", "*.wmv", "*.mpg", "*.mov", "*.mp4", "*.bmp*", "*.jpg", "*.png", "*.mkv"}
            Dim sPattern As String
            Dim lstFiles As New List(Of String)
            For Each sPattern In sFileTypes
                If sPattern IsNot Nothing Then
                    Dim files() As FileInfo = Nothing
                    Try
                        files = di.GetFiles(sPattern, SearchOption.TopDirectoryOnly)
                    Catch ex As Exception
                        files = Nothing
                    End Try
                    If files IsNot Nothing Then
                        Dim fi As FileInfo = Nothing
                        For Each fi In files
                            If fi IsNot Nothing Then
                                lstFiles.Add(fi.Name)
                            End If
                        Next
                    End If
                End If
            Next

            If lstFiles.Count > 0 Then
                Dim t As Integer
                Dim sb As StringBuilder
                Try
                    ' List.Sort uses the default culture-sensitive string comparer. A failure is
                    ' ignored, and the list is then sent unsorted.
                    lstFiles.Sort()
                Catch ex As Exception
                End Try
                sb = New StringBuilder()
                ' Names are trimmed and joined with '*'. The separator is left off only after the
                ' last list position, so {"a.mp4", "b.jpg"} gives "a.mp4*b.jpg".
                For t = 0 To lstFiles.Count - 1
                    If lstFiles(t).Trim <> "" Then
                        If t <> lstFiles.Count - 1 Then
                            sb.Append(lstFiles(t).Trim & "*")
                        Else
                            sb.Append(lstFiles(t).Trim)
                        End If
                    End If
                Next
                If sb.Length > 0 Then
                    sReply = sb.ToString()
                    Return True
                Else
                    ' vbNewLine here, plus the Chr(10) that HandleClientCommunication appends,
                    ' ends this reply with CR LF LF.
                    sReply = "No Files" & vbNewLine
                    Return False
                End If
            Else
                sReply = "No Files" & vbNewLine
                Return False
            End If
        Else
            sReply = "Directory Does Not Exist" & vbNewLine
            Return False
        End If
    End Function

    ''' <summary>
    ''' Lists the .tmp files in MediaDir\Templates. The existence check is made on MediaDir itself,
    ''' so a missing Templates folder makes GetFiles throw. That error is caught and leads to the
    ''' "No Files" reply rather than "Directory Does Not Exist".
    ''' </summary>
    Private Function GET_BugList(ByRef sReply As String) As Boolean
        If Not MediaDir.EndsWith("\") Then MediaDir &= "\"

        Dim di As DirectoryInfo = Nothing
        Try
            di = New DirectoryInfo(MediaDir & "Templates\")
        Catch ex As Exception
            di = Nothing
        End Try

        If di Is Nothing Then
            Return False
        ElseIf Directory.Exists(MediaDir) Then
            Dim lstFiles As New List(Of String)
            Dim files() As FileInfo = Nothing
            Try
                files = di.GetFiles("*.tmp", SearchOption.TopDirectoryOnly)
            Catch ex As Exception
                files = Nothing
            End Try
            If files IsNot Nothing Then
                Dim fi As FileInfo = Nothing
                For Each fi In files
                    If fi IsNot Nothing Then
                        lstFiles.Add(fi.Name)
                    End If
                Next
            End If

            If lstFiles.Count > 0 Then
                Dim t As Integer
                Dim sb As StringBuilder
                Try
                    lstFiles.Sort()
                Catch ex As Exception
                End Try
                sb = New StringBuilder()
                For t = 0 To lstFiles.Count - 1
                    If lstFiles(t).Trim <> "" Then
                        If t <> lstFiles.Count - 1 Then
                            sb.Append(lstFiles(t).Trim & "*")
                        Else
                            sb.Append(lstFiles(t).Trim)
                        End If
                    End If
                Next
                If sb.Length > 0 Then
                    sReply = sb.ToString()
                    Return True
                Else
                    sReply = "No Files" & vbNewLine
                    Return False
                End If
            Else
                sReply = "No Files" & vbNewLine
                Return False
            End If
        Else
            sReply = "Directory Does Not Exist" & vbNewLine
            Return False
        End If
    End Function

    ''' <summary>
    ''' Lists the .mp3 and .wav files in MediaDir\Audio, merged into one sorted list. Here the
    ''' existence check is made on the Audio folder itself.
    ''' </summary>
    Private Function GET_AudioList(ByRef sReply As String) As Boolean
        If Not MediaDir.EndsWith("\") Then MediaDir &= "\"

        Dim di As DirectoryInfo = Nothing
        Try
            di = New DirectoryInfo(MediaDir & "Audio\")
        Catch ex As Exception
            di = Nothing
        End Try

        If di Is Nothing Then
            Return False
        ElseIf Directory.Exists(MediaDir & "Audio\") Then
            Dim sFileTypes() As String = {"*.mp3", "*.wav"}
            Dim sPattern As String = String.Empty
            Dim lstFiles As New List(Of String)
            For Each sPattern In sFileTypes
                If sPattern IsNot Nothing Then
                    Dim files() As FileInfo
                    Try
                        files = di.GetFiles(sPattern, SearchOption.TopDirectoryOnly)
                    Catch ex As Exception
                        files = Nothing
                    End Try
                    ' A GetFiles failure for either pattern returns False at once with sReply
                    ' unchanged, and any names already collected are dropped.
                    If files Is Nothing Then
                        Return False
                    End If
                    If files IsNot Nothing Then
                        Dim fi As FileInfo
                        For Each fi In files
                            If fi IsNot Nothing Then
                                lstFiles.Add(fi.Name)
                            End If
                        Next
                    End If
                End If
            Next

            If lstFiles.Count > 0 Then
                Dim t As Integer
                Dim sb As StringBuilder
                Try
                    lstFiles.Sort()
                Catch ex As Exception
                End Try
                sb = New StringBuilder()
                For t = 0 To lstFiles.Count - 1
                    If lstFiles(t).Trim <> "" Then
                        If t <> lstFiles.Count - 1 Then
                            sb.Append(lstFiles(t).Trim & "*")
                        Else
                            sb.Append(lstFiles(t).Trim)
                        End If
                    End If
                Next
                If sb.Length > 0 Then
                    sReply = sb.ToString()
                    Return True
                Else
                    sReply = "No Files" & vbNewLine
                    Return False
                End If
            Else
                sReply = "No Files" & vbNewLine
                Return False
            End If
        Else
            sReply = "Directory Does Not Exist" & vbNewLine
            Return False
        End If
    End Function

    ''' <summary>
    ''' Lists the audio playlists (.plA) in MediaDir\PlayLists. As in GET_BugList, the existence
    ''' check is on MediaDir, so a missing PlayLists folder ends as "No Files".
    ''' </summary>
    Private Function GET_AudioPlayList(ByRef sReply As String) As Boolean
        If Not MediaDir.EndsWith("\") Then MediaDir &= "\"

        Dim di As DirectoryInfo = Nothing
        Try
            di = New DirectoryInfo(MediaDir & "PlayLists\")
        Catch ex As Exception
            di = Nothing
        End Try

        If di Is Nothing Then
            Return False
        ElseIf Directory.Exists(MediaDir) Then
            Dim sFileTypes() As String = {"*.plA"}
            Dim sPattern As String
            Dim lstFiles As New List(Of String)
            For Each sPattern In sFileTypes
                If sPattern IsNot Nothing Then
                    Dim files() As FileInfo = Nothing
                    Try
                        files = di.GetFiles(sPattern, SearchOption.TopDirectoryOnly)
                    Catch ex As Exception
                        files = Nothing
                    End Try
                    If files IsNot Nothing Then
                        Dim fi As FileInfo
                        For Each fi In files
                            If fi IsNot Nothing Then
                                lstFiles.Add(fi.Name)
                            End If
                        Next
                    End If
                End If
            Next

            If lstFiles.Count > 0 Then
                Dim t As Integer
                Dim sb As StringBuilder
                Try
                    lstFiles.Sort()
                Catch ex As Exception
                End Try
                sb = New StringBuilder()
                For t = 0 To lstFiles.Count - 1
                    If lstFiles(t).Trim <> "" Then
                        If t <> lstFiles.Count - 1 Then
                            sb.Append(lstFiles(t).Trim & "*")
                        Else
                            sb.Append(lstFiles(t).Trim)
                        End If
                    End If
                Next
                If sb.Length > 0 Then
                    sReply = sb.ToString()
                    Return True
                Else
                    sReply = "No Files" & vbNewLine
                    Return False
                End If
            Else
                sReply = "No Files" & vbNewLine
                Return False
            End If
        Else
            sReply = "Directory Does Not Exist" & vbNewLine
            Return False
        End If
    End Function

    ''' <summary>
    ''' Lists the bug playlists (.plB) in the same PlayLists folder as the audio and video
    ''' playlists; the three functions differ only in the extension they look for.
    ''' </summary>
    Private Function GET_BugPlayList(ByRef sReply As String) As Boolean
        If Not MediaDir.EndsWith("\") Then MediaDir &= "\"

        Dim di As DirectoryInfo = Nothing
        Try
            di = New DirectoryInfo(MediaDir & "PlayLists\")
        Catch ex As Exception
            di = Nothing
        End Try

        If di Is Nothing Then
            Return False
        ElseIf Directory.Exists(MediaDir) Then
            Dim sFileTypes() As String = {"*.plB"}
            Dim sPattern As String
            Dim lstFiles As New List(Of String)
            For Each sPattern In sFileTypes
                If sPattern IsNot Nothing Then
                    Dim files() As FileInfo = Nothing
                    Try
                        files = di.GetFiles(sPattern, SearchOption.TopDirectoryOnly)
                    Catch ex As Exception
                        files = Nothing
                    End Try
                    ' Here a GetFiles failure returns False with sReply unchanged, instead of
                    ' falling through to "No Files" as GET_VideoImagePlayList does.
                    If files Is Nothing Then
                        Return False
                    End If
                    If files IsNot Nothing Then
                        Dim fi As FileInfo = Nothing
                        For Each fi In files
                            If fi IsNot Nothing Then
                                lstFiles.Add(fi.Name)
                            End If
                        Next
                    End If
                End If
            Next

            If lstFiles.Count > 0 Then
                Dim t As Integer
                Dim sb As StringBuilder
                Try
                    lstFiles.Sort()
                Catch ex As Exception
                End Try
                sb = New StringBuilder()
                For t = 0 To lstFiles.Count - 1
                    If lstFiles(t).Trim <> "" Then
                        If t <> lstFiles.Count - 1 Then
                            sb.Append(lstFiles(t).Trim & "*")
                        Else
                            sb.Append(lstFiles(t).Trim)
                        End If
                    End If
                Next
                If sb.Length > 0 Then
                    sReply = sb.ToString()
                    Return True
                Else
                    sReply = "No Files" & vbNewLine
                    Return False
                End If
            Else
                sReply = "No Files" & vbNewLine
                Return False
            End If
        Else
            sReply = "Directory Does Not Exist" & vbNewLine
            Return False
        End If
    End Function

    ''' <summary>
    ''' Lists the video and image playlists (.plV) in MediaDir\PlayLists, sorted and joined with
    ''' '*'.
    ''' </summary>
    Private Function GET_VideoImagePlayList(ByRef sReply As String) As Boolean
        If Not MediaDir.EndsWith("\") Then MediaDir &= "\"

        Dim di As DirectoryInfo = Nothing
        Try
            di = New DirectoryInfo(MediaDir & "PlayLists\")
        Catch ex As Exception
            di = Nothing
        End Try

        If di Is Nothing Then
            Return False
        ElseIf Directory.Exists(MediaDir) Then
            Dim sFileTypes() As String = {"*.plV"}
            Dim sPattern As String
            Dim lstFiles As New List(Of String)
            For Each sPattern In sFileTypes
                If sPattern IsNot Nothing Then
                    Dim files() As FileInfo = Nothing
                    Try
                        files = di.GetFiles(sPattern, SearchOption.TopDirectoryOnly)
                    Catch ex As Exception
                        files = Nothing
                    End Try
                    If files IsNot Nothing Then
                        Dim fi As FileInfo = Nothing
                        For Each fi In files
                            If fi IsNot Nothing Then
                                lstFiles.Add(fi.Name)
                            End If
                        Next
                    End If
                End If
            Next

            If lstFiles.Count > 0 Then
                Dim t As Integer
                Dim sb As StringBuilder
                Try
                    lstFiles.Sort()
                Catch ex As Exception
                End Try
                sb = New StringBuilder()
                For t = 0 To lstFiles.Count - 1
                    If lstFiles(t).Trim <> "" Then
                        If t <> lstFiles.Count - 1 Then
                            sb.Append(lstFiles(t).Trim & "*")
                        Else
                            sb.Append(lstFiles(t).Trim)
                        End If
                    End If
                Next
                If sb.Length > 0 Then
                    sReply = sb.ToString()
                    Return True
                Else
                    sReply = "No Files" & vbNewLine
                    Return False
                End If
            Else
                sReply = "No Files" & vbNewLine
                Return False
            End If
        Else
            sReply = "Directory Does Not Exist" & vbNewLine
            Return False
        End If
    End Function

    Private Function GET_CurrentVideoSources(ByRef sReply As String) As Boolean

        ' The reply has six characters, one per slot: D for disabled, E for enabled, S for
        ' selected. Slots 0 to 3 start as D and become E when the matching ShortDesc is not blank
        ' and does not contain "Source"; slots 4 and 5 start as E. The selected input is compared
        ' with the SDI_1 to SDI_4 device names, then with BLK and CLR after upper-casing, and only
        ' the first match becomes S. Example: inputs 1 and 2 named, input 2's device selected
        ' gives "ESDDEE".
        If glob_BlackmagicSetings IsNot Nothing = True Then
            If glob_BlackmagicSetings.Switcher_SelectedInput IsNot Nothing = True Then
                If Not glob_BlackmagicSetings.Switcher_SelectedInput.Trim = "" Then
                    Dim sArr(5) As String   'position 1 = HDMI1,2 = HDMI2, 3=HDMI3, 4=BLK (Black), 5=CLR (Color)
                    'Initialize Array to "Disabled"
                    sArr(0) = "D"
                    sArr(1) = "D"
                    sArr(2) = "D"
                    sArr(3) = "D"
                    sArr(4) = "E"
                    sArr(5) = "E"

                    'Enable each input Name if it contains characters.
                    If glob_BlackmagicSetings.Switcher_Input1_ShortDesc.Contains("Source") = False And Not glob_BlackmagicSetings.Switcher_Input1_ShortDesc.Trim = "" Then
                        sArr(0) = "E"
                    End If
                    If glob_BlackmagicSetings.Switcher_Input2_ShortDesc.Contains("Source") = False And Not glob_BlackmagicSetings.Switcher_Input2_ShortDesc.Trim = "" Then
                        sArr(1) = "E"
                    End If
                    If glob_BlackmagicSetings.Switcher_Input3_ShortDesc.Contains("Source") = False And Not glob_BlackmagicSetings.Switcher_Input3_ShortDesc.Trim = "" Then
                        sArr(2) = "E"
                    End If
                    If glob_BlackmagicSetings.Switcher_Input4_ShortDesc.Contains("Source") = False And Not glob_BlackmagicSetings.Switcher_Input4_ShortDesc.Trim = "" Then
                        sArr(3) = "E"
                    End If


                    'Select the Input that is selected
                    If glob_BlackmagicSetings.Switcher_SelectedInput = glob_OutputSettings.SDI_1.Input_DeviceName Then
                        ' S overwrites the slot whether or not the name check above enabled it, so
                        ' a selected input whose ShortDesc still contains "Source" is reported as
                        ' S.
                        sArr(0) = "S"
                    ElseIf glob_BlackmagicSetings.Switcher_SelectedInput = glob_OutputSettings.SDI_2.Input_DeviceName Then
                        sArr(1) = "S"
                    ElseIf glob_BlackmagicSetings.Switcher_SelectedInput = glob_OutputSettings.SDI_3.Input_DeviceName Then
                        sArr(2) = "S"
                    ElseIf glob_BlackmagicSetings.Switcher_SelectedInput = glob_OutputSettings.SDI_4.Input_DeviceName Then
                        sArr(3) = "S"
                    ElseIf glob_BlackmagicSetings.Switcher_SelectedInput.ToUpper = "BLK" Then
                        sArr(4) = "S"
                    ElseIf glob_BlackmagicSetings.Switcher_SelectedInput.ToUpper = "CLR" Then
                        sArr(5) = "S"
                    End If

                    'Build our Reply
                    sReply = sArr(0) & sArr(1) & sArr(2) & sArr(3) & sArr(4) & sArr(5) & vbNewLine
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

    ''' Processes the CMDs and calls the method events
#Region "Process SET Commands"
    'Process Play_Video
    Private Function ProcessPLAY_Video(ByVal bMsg As Byte(), ByRef sReply As String) As Boolean
        'A Play Command can be one of the following
        'PlayVideo=[Filename],[Slot],[BG/FG],[T_IN],[LoopOption],[AutoCloseOption],[AutoStart],[ResizeOption]
        'PlayVideo=Pipes.avi*BackDrop_L*BG*SLIDE_L*T*T*T*Z
        'Check for ETX We only want the end of the message
        Dim sMSG As String = ""
        ' bMsg is one frame from SplitMultipleComands. Byte 0 is STX, byte 1 is the command byte,
        ' and the payload is read from byte 2 up to but not including the last ETX. Chr turns each
        ' byte into one character.
        Dim iETX As Integer = Array.LastIndexOf(bMsg, CByte(ETX)) 'Find the LAST ETX
        If iETX < 0 Then
            'ERROR No ETX Found
            Return False
        Else
            ' For a frame with nothing between the command byte and ETX, iETX is 2, so this loop
            ' runs from 2 to 1 and does nothing. The empty sMSG then returns False without a
            ' reply.
            For t As Integer = 2 To iETX - 1
                sMSG = sMSG & Chr(bMsg(t))
            Next
        End If

        If Not sMSG = "" Then

            ' Ok we have a proper message from the tcplistener

            Dim sCMDSplit() As String = sMSG.Split(CType("*", Char))
            If sCMDSplit Is Nothing Then
                'ERROR Split has failed
                Return False
            Else
                ' Seven '*'-separated fields are required; an eighth (resize) and a ninth
                ' (time-on-target ticks) are optional. The example
                ' "Pipes.avi*BackDrop_L*BG*SLIDE_L*T*T*T*Z" splits into eight fields.
                If sCMDSplit.Length >= 7 Then
                    If sCMDSplit(0) IsNot Nothing And sCMDSplit(1) IsNot Nothing _
                        And sCMDSplit(2) IsNot Nothing And sCMDSplit(3) IsNot Nothing _
                        And sCMDSplit(4) IsNot Nothing And sCMDSplit(5) IsNot Nothing _
                        And sCMDSplit(6) IsNot Nothing Then

                        'add the TargetSurfaceName
                        Dim RemoteMediaItemOption As New clsRemoteClipOption
                        'Check that the file exists
                        Dim FilePath As String = sCMDSplit(0)
                        ' A blank file name is rejected with only a log line, and sReply keeps its
                        ' earlier value.
                        If String.IsNullOrWhiteSpace(FilePath) Then
                            'The file passed is NULL
                            If LOG IsNot Nothing Then LOG.AddMSG("uc ExternalCntrlTCp: ProcessPLAY_Video: File Passed is NULL", True)
                            Return False
                        Else
                            If Not MediaDir.EndsWith("\") Then MediaDir &= "\"
                            ' A name without a backslash is joined to MediaDir; a name that
                            ' contains one is used as the path exactly as sent.
                            If Not FilePath.Contains("\") Then FilePath = MediaDir & FilePath
                        End If

                        ' A missing file replies "File could not be found" and is also logged as
                        ' an error.
                        If Not glob_FileExists(FilePath) Then
                            sReply = "File could not be found"
                            If LOG IsNot Nothing Then LOG.AddMSG("uc ExternalCntrlTCp: ProcessPLAY_Video: File Could not be found.", True)
                            Return False
                        Else
                            ' Both sides are upper-cased before comparing, so "CLIP.MP4" matches
                            ' ".mp4". This list mirrors the patterns GET_ImagesAndVideos reports.
                            Dim sAllowedExtentions() As String = {".avi", ".wmv", ".mpg", ".mov", ".mp4", ".bmp", ".jpg", ".png", ".mkv"}
                            Dim tFI As FileInfo = Nothing
                            Try
                                tFI = New FileInfo(FilePath)
                            Catch tcErr As Exception
                                tFI = Nothing
                            End Try

                            If tFI Is Nothing Then
                                Return False
                            End If

                            Dim Found As Boolean = False
                            Dim Extention As String = String.Empty
                            For t As Integer = 0 To sAllowedExtentions.Length - 1
                                Extention = sAllowedExtentions(t)
                                If Extention Is Nothing = False Then
                                    If Extention.ToUpper = tFI.Extension.ToUpper Then
                                        Found = True
                                        Exit For
                                    End If
                                End If
                            Next

                            If Found = False Then
                                sReply = "Incorrect file extention for playing videos or images"
                                'Not the correct file type so exit
                                Return False
                            Else
                                RemoteMediaItemOption.FilePath = FilePath
                                FilePath = Nothing
                            End If


                        End If



                        'Start pulling out our values from our array.				
                        'SurfaceName [1]
                        RemoteMediaItemOption.sTargetSurfaceName = sCMDSplit(1).Trim

                        'BG or FG [2]
                        Dim sLyrNo As String = sCMDSplit(2)
                        ' Only "BG" or "FG" (in any case, trimmed) set BGLayer. Any other value
                        ' leaves BGLayer at its False default, which gives the same result as FG.
                        If sLyrNo.ToUpper.Trim = "BG" Then
                            'PLAY AUDIO, SET VBL, AND START PLAYBACK IN BG
                            RemoteMediaItemOption.BGLayer = True
                        ElseIf sLyrNo.ToUpper.Trim = "FG" Then
                            ' PAUSE AUDIO, SET VBL, DONT START ANIMATION
                            RemoteMediaItemOption.BGLayer = False
                        Else
                            sLyrNo = "FG" 'layer disabled
                        End If
                        sLyrNo = Nothing

                        'Transition Name [3]
                        If Not sCMDSplit(3).ToUpper.Trim = "" Then
                            ' The requested name is compared, untrimmed and ignoring case, with
                            ' each entry of glob_Transitions, and the list's own spelling is
                            ' stored. An empty field, a missing or empty list, or no match all
                            ' give "Crossfade". Example: "slide_l" with "SLIDE_L" in the list
                            ' stores "SLIDE_L".
                            If glob_Transitions IsNot Nothing Then
                                If glob_Transitions.Count > 0 Then
                                    'Check List for selected TransName
                                    Dim TransitionName As String = ""
                                    Dim TransValid As Boolean = False


                                    For Each tn As String In glob_Transitions
                                        TransitionName = tn
                                        If String.Equals(tn, sCMDSplit(3), StringComparison.OrdinalIgnoreCase) Then
                                            TransValid = True
                                            Exit For
                                        End If
                                    Next

                                    If TransValid = True Then
                                        'Selected transition is OK - passed validation
                                        RemoteMediaItemOption.TransitionName = TransitionName
                                    Else
                                        RemoteMediaItemOption.TransitionName = "Crossfade"
                                    End If

                                Else
                                    RemoteMediaItemOption.TransitionName = "Crossfade"
                                End If
                            Else
                                RemoteMediaItemOption.TransitionName = "Crossfade"
                            End If
                        Else
                            RemoteMediaItemOption.TransitionName = "Crossfade"
                        End If

                        'Looping [4]			
                        If sCMDSplit(4).ToUpper.Trim = "T" Then
                            ' Looping becomes True only for T. AutoClose and AutoStart below work
                            ' the other way round: they become False only for F and are True for
                            ' any other value.
                            RemoteMediaItemOption.Looping = True
                        ElseIf sCMDSplit(4).ToUpper.Trim = "F" Then
                            RemoteMediaItemOption.Looping = False
                        Else
                            RemoteMediaItemOption.Looping = False
                        End If


                        'AutoClose[5]
                        If sCMDSplit(5).ToUpper.Trim = "T" Then 'Auto close the windows on completion
                            RemoteMediaItemOption.AutoClose = True
                        ElseIf sCMDSplit(5).ToUpper.Trim = "F" Then ' DO not autoclose the windows
                            RemoteMediaItemOption.AutoClose = False
                        Else
                            RemoteMediaItemOption.AutoClose = True
                        End If

                        'AutoStart[6]
                        If sCMDSplit(6).ToUpper.Trim = "T" Then
                            RemoteMediaItemOption.AutoStart = True		
                        ElseIf sCMDSplit(6).ToUpper.Trim = "F" Then
                            RemoteMediaItemOption.AutoStart = False		
                        Else
                            RemoteMediaItemOption.AutoStart = True
                        End If

                        'Audio is enabled by default [7]
                        RemoteMediaItemOption.AudioEnabled = True

                        'Resize [8]
                        RemoteMediaItemOption.ResizeOption = 0
                        ' With an eighth field, S, Z or C pick the mode, and any other letter
                        ' keeps the 0 set above. Without an eighth field the mode is 7. So a
                        ' payload ending "…*T*T*T" gives 7, while one ending "…*T*T*T*X" gives 0.
                        If sCMDSplit.Length >= 8 Then
                            If Not sCMDSplit(7) Is Nothing Then
                                Select Case sCMDSplit(7).ToUpper.Trim
                                    Case "S"    '0 = STRETCH TO FULLSCREEN
                                        RemoteMediaItemOption.ResizeOption = 0
                                    Case "Z"    '7 = CROP TO FULLSCREEN
                                        RemoteMediaItemOption.ResizeOption = 7
                                    Case "C"    '6 = CENTERED
                                        RemoteMediaItemOption.ResizeOption = 6
                                End Select
                            Else
                                RemoteMediaItemOption.ResizeOption = 7
                            End If
                        Else
                            RemoteMediaItemOption.ResizeOption = 7
                        End If

                        ' [9] TimeOnTargetTicks: optional. If present, defers
                        ' the play until DateTime.UtcNow reaches the specified
                        ' Ticks value; if absent/empty/unparseable, plays now.
                        RemoteMediaItemOption.TimeOnTargetTicks = 0L
                        ' The value is kept only when Long.TryParse accepts it and it is greater
                        ' than zero. "123456" is stored, while "0", "-5" or "abc" leave 0.
                        If sCMDSplit.Length > 8 AndAlso sCMDSplit(8) IsNot Nothing Then
                            Dim sTot As String = sCMDSplit(8).Trim
                            Dim nTot As Long = 0
                            If Long.TryParse(sTot, nTot) AndAlso nTot > 0 Then
                                RemoteMediaItemOption.TimeOnTargetTicks = nTot
                            End If
                        End If

                        'Message Back
                        sReply = "OK"

                        'Raise Event
                        Me.calldPlayVideoCommand(RemoteMediaItemOption)
                        Return True
                    Else
                        sReply = "Required Element was NULL"
                        Return False
                    End If
                Else
                    sReply = "Required Element was Missing"
                    Return False
                End If
            End If
        Else
            'No message - Invalid message
            Return False
        End If

    End Function
    'Process the Play Preloaded Video Command
    Private Function ProcessPLAY_PRELOADED_VIDEO(ByVal bMsg As Byte(), ByRef sReply As String) As Boolean
        'A Play Preloaded Video Command can be one of the following
        'PlayPreloadedVideo=[Slot],[BG/FG]
        'PlayPreloadedVideo=1,BG
        'Check for ETX We only want the end of the message
        Dim sMSG As String = ""
        ' Frame extraction is the same as in ProcessPLAY_Video: the payload runs from byte 2 up to
        ' the byte before the last ETX.
        Dim iETX As Integer = Array.LastIndexOf(bMsg, CByte(ETX)) 'Find the LAST ETX
        If iETX < 0 Then
            'ERROR No ETX Found
            Return False
        Else
            For t As Integer = 2 To iETX - 1
                sMSG = sMSG & Chr(bMsg(t))
            Next
        End If

        If Not sMSG = "" Then

            ' Ok we have a proper message from the tcplistener

            Dim sArrPreLoad() As String = sMSG.Split(CType("*", Char))
            If sArrPreLoad Is Nothing Then
                'ERROR Split has failed
                Return False
            Else
                ' Two fields are needed: surface name and layer. MediaDir is normalised, but no
                ' file is looked up, because only the surface and the layer travel with the event.
                ' Example: payload "1*BG" targets surface "1" with BGLayer True.
                If sArrPreLoad.Length >= 2 Then
                    If sArrPreLoad(0) IsNot Nothing And sArrPreLoad(1) IsNot Nothing Then

                        'add the TargetSurfaceName
                        Dim MEDIAOPTION As New clsRemoteClipOption

                        If Not MediaDir.EndsWith("\") Then MediaDir &= "\"

                        'SurfaceName [1]
                        MEDIAOPTION.sTargetSurfaceName = sArrPreLoad(0).Trim


                        'BG or FG [2]
                        Dim sLyrNo As String = sArrPreLoad(1)
                        If sLyrNo.ToUpper.Trim = "BG" Then
                            'PLAY AUDIO, SET VBL, AND START PLAYBACK IN BG
                            MEDIAOPTION.BGLayer = True
                        ElseIf sLyrNo.ToUpper.Trim = "FG" Then
                            ' PAUSE AUDIO, SET VBL, DONT START ANIMATION
                            MEDIAOPTION.BGLayer = False
                        Else
                            sLyrNo = "FG" 'layer disabled
                        End If
                        sLyrNo = Nothing
                        'Message Back
                        sReply = "OK"

                        'Raise Event
                        Me.calldPlayPreLoadedVideoCommand(MEDIAOPTION)
                        Return True
                    Else
                        sReply = "Required Element was NULL"
                        Return False
                    End If
                Else
                    sReply = "Required Element was Missing"
                    Return False
                End If
            End If
        Else
            'No message - Invalid message
            Return False
        End If
    End Function
    'Process the Play Bug
    Private Function ProcessPLAY_Bug(ByVal bMsg As Byte(), ByRef sReply As String) As Boolean
        'A Play Command can be one of the following
        'PlayBugCommand=[BugName], [T_IN], [SurfaceName],[BG/FG],[AutoStart]
        'PlayBugCommand=LT News_SD.tmp*SLIDE_L*T*1 

        'Check for ETX We only want the end of the message
        Dim sMSG As String = ""
        Dim iETX As Integer = Array.LastIndexOf(bMsg, CByte(ETX)) 'Find the LAST ETX
        If iETX < 0 Then
            'ERROR No ETX Found
            Return False
        Else
            For t As Integer = 2 To iETX
                sMSG = sMSG & Chr(bMsg(t))
            Next
        End If

        If Not sMSG = "" Then

            ' Ok we have a proper message from the tcplistener

            Dim sCMDSplit() As String = sMSG.Split(CType("*", Char))
            ' Three fields are needed: bug file name, surface and transition; a fourth chooses BG
            ' or FG. The file name is joined under MediaDir\Templates, and IsInsideFolder turns
            ' away any name that resolves outside that folder, such as "..\x.tmp", before the
            ' existence test.
            If sCMDSplit.Length >= 3 Then
                If sCMDSplit(0) IsNot Nothing And sCMDSplit(1) IsNot Nothing And sCMDSplit(2) IsNot Nothing Then

                    Dim RemoteMediaItemOption As New clsRemoteClipOption

                    'Get the Path to the templates
                    If Not MediaDir.EndsWith("\") Then MediaDir &= "\"

                    'Check the File Path
                    Dim FilePath As String = MediaDir & "Templates\" & sCMDSplit(0)

                    'Check that the file exists
                    If Not IsInsideFolder(MediaDir & "Templates\", FilePath) OrElse Not glob_FileExists(FilePath) Then
                        sReply = "File could not be found"
                        Return False
                    Else
                        'Check the file is a bug and not a scene
                        Dim fi As New FileInfo(FilePath)
                        ' Only .tmp files are accepted as bugs. The extension is upper-cased
                        ' before it is compared.
                        If Not fi.Extension.ToUpper = ".TMP" Then
                            sReply = "Incorrect file extention for playing bugs"
                            Return False
                        Else
                            'ok add the FilePath to the remotemediaitemoption
                            RemoteMediaItemOption.FilePath = FilePath
                            FilePath = Nothing
                        End If


                    End If

                    'Set the TargetSurface
                    RemoteMediaItemOption.sTargetSurfaceName = sCMDSplit(1).Trim

                    'Set the Transition In
                    If Not sCMDSplit(2).ToUpper.Trim = "" Then
                        If glob_Transitions IsNot Nothing Then
                            If glob_Transitions.Count > 0 Then
                                'Check List for selected TransName
                                Dim TransitionName As String = ""
                                Dim TransValid As Boolean = False

                                For Each tn As String In glob_Transitions
                                    TransitionName = tn
                                    If String.Equals(tn, sCMDSplit(2), StringComparison.OrdinalIgnoreCase) Then
                                        TransValid = True
                                        Exit For
                                    End If
                                Next

                                If TransValid = True Then
                                    'Selected transition is OK - passed validation
                                    RemoteMediaItemOption.TransitionName = TransitionName
                                Else
                                    RemoteMediaItemOption.TransitionName = "Crossfade"
                                End If

                            Else
                                RemoteMediaItemOption.TransitionName = "Crossfade"
                            End If
                        Else
                            RemoteMediaItemOption.TransitionName = "Crossfade"
                        End If
                    Else
                        RemoteMediaItemOption.TransitionName = "Crossfade"
                    End If

                    ' BGLayer becomes True only when a fourth field, after trimming and
                    ' upper-casing, equals "BG". Every other case, including a missing fourth
                    ' field, leaves it False.
                    If sCMDSplit.Length > 3 Then
                        If Not sCMDSplit(3) = Nothing Then

                            If Not String.IsNullOrEmpty(sCMDSplit(3)) Then
                                If sCMDSplit(3).Trim.ToUpper = "BG" Then
                                    RemoteMediaItemOption.BGLayer = True
                                ElseIf sCMDSplit(3).Trim.ToUpper = "FG" Then
                                    RemoteMediaItemOption.BGLayer = False
                                Else
                                    RemoteMediaItemOption.BGLayer = False
                                End If
                            Else
                                RemoteMediaItemOption.BGLayer = False
                            End If


                        Else
                            RemoteMediaItemOption.BGLayer = False
                        End If
                    Else
                        RemoteMediaItemOption.BGLayer = False
                    End If

                    'Set default to AutoStart = True 17/07/2015
                    RemoteMediaItemOption.AutoStart = True

                    'Message back
                    sReply = "OK"

                    'Raise Event
                    Me.calldPlayBugCommand(RemoteMediaItemOption)
                    RemoteMediaItemOption = Nothing

                    Return True
                Else
                    sReply = "Required Element was NULL"
                    Return False
                End If
            Else
                sReply = "Required Element was Missing"
                Return False
            End If
        Else
            'No message - Invalid message
            Return False
        End If
    End Function
    'Process Play Audio
    Private Function ProcessPLAY_Audio(ByVal bMsg As Byte(), ByRef sReply As String) As Boolean
        'Filename*Fade*Loop

        'Check for ETX We only want the end of the message
        Dim sMSG As String = ""
        Dim iETX As Integer = Array.LastIndexOf(bMsg, CByte(ETX)) 'Find the LAST ETX
        If iETX < 0 Then
            'ERROR No ETX Found
            Return False
        Else
            For t As Integer = 2 To iETX - 1
                sMSG = sMSG & Chr(bMsg(t))
            Next
        End If

        If Not sMSG = "" Then

            ' Ok we have a proper message from the tcplistener

            Dim sCMDSplit() As String = sMSG.ToUpper.Split(CType("*", Char))
            ' The whole payload is upper-cased before splitting, so the file name is joined under
            ' MediaDir\Audio in capitals, and FilePath carries that upper-cased form. Fade and
            ' Loop accept only T or F; any other value replies with an error text and raises
            ' nothing.
            If sCMDSplit.Length >= 3 Then
                If sCMDSplit(0) IsNot Nothing And sCMDSplit(1) IsNot Nothing And sCMDSplit(2) IsNot Nothing Then
                    Dim RemoteMediaItemOption As New clsRemoteClipOption

                    If Not MediaDir.EndsWith("\") Then MediaDir &= "\"

                    'Check the File Path
                    Dim FilePath As String = MediaDir & "Audio\" & sCMDSplit(0)
                    If Not IsInsideFolder(MediaDir & "Audio\", FilePath) OrElse Not glob_FileExists(FilePath) Then
                        sReply = "File could not be found"
                        Return False
                    Else

                        Dim sAllowedExtentions() As String = {".mp3", ".wav"}
                        Dim tFI As FileInfo = Nothing
                        Try
                            tFI = New FileInfo(FilePath)
                        Catch tcErr As Exception
                            tFI = Nothing
                        End Try

                        If tFI Is Nothing Then
                            Return False
                        End If

                        Dim Found As Boolean = False
                        Dim Extention As String = String.Empty
                        For t As Integer = 0 To sAllowedExtentions.Length - 1
                            Extention = sAllowedExtentions(t)
                            If Extention Is Nothing = False Then
                                If Extention.ToUpper = tFI.Extension.ToUpper Then
                                    Found = True
                                    Exit For
                                End If
                            End If
                        Next

                        If Found = False Then
                            sReply = "Incorrect file extention for playing videos or images"
                            'Not the correct file type so exit
                            Return False
                        Else
                            RemoteMediaItemOption.FilePath = FilePath
                            FilePath = Nothing
                        End If


                    End If

                    'Fade
                    If sCMDSplit(1).ToUpper.Trim = "T" Then
                        ' The fade flag is passed on in TransitionName as "T" or "F", not as a
                        ' transition name from glob_Transitions.
                        RemoteMediaItemOption.TransitionName = "T"
                    ElseIf sCMDSplit(1).ToUpper.Trim = "F" Then
                        RemoteMediaItemOption.TransitionName = "F"
                    Else
                        sReply = "Fade should be 'T' or 'F'"
                        Return False
                    End If


                    'Looper
                    If sCMDSplit(2).ToUpper.Trim = "T" Then
                        RemoteMediaItemOption.Looping = True
                    ElseIf sCMDSplit(2).ToUpper.Trim = "F" Then
                        RemoteMediaItemOption.Looping = False
                    Else
                        sReply = "Loop should be 'T' or 'F'"
                        Return False
                    End If



                    'Message Back
                    sReply = "OK"

                    'Raise Event
                    Me.calldPlayAudioCommand(RemoteMediaItemOption)
                    RemoteMediaItemOption = Nothing
                    Return True
                Else
                    sReply = "Required Element was NULL"
                    Return False
                End If
            Else
                sReply = "Required Element was Missing"
                Return False
            End If
        Else
            'No message - Invalid message
            Return False
        End If
    End Function
    'Process Play playlist
    Private Function ProcessPLAY_VideoPlaylist(ByVal bMsg As Byte(), ByRef sReply As String) As Boolean

        'Check for ETX We only want the end of the message
        Dim sMSG As String = ""
        Dim iETX As Integer = -1
        ' Array.LastIndexOf throws for a Nothing array. The Catch turns that into the same result
        ' as a frame with no ETX.
        Try
            iETX = Array.LastIndexOf(bMsg, CByte(ETX)) 'Find the LAST ETX
        Catch ex As Exception
            iETX = -1
        End Try

        If iETX < 0 Then
            'ERROR No ETX Found
            Return False
        Else
            For t As Integer = 2 To iETX
                sMSG = sMSG & Chr(bMsg(t))
            Next
        End If

        If Not sMSG = "" Then

            ' Ok we have a proper message from the tcplistener

            Dim sCMDSplit() As String = sMSG.Split(CType("*", Char))
            ' Three fields are needed: playlist name, surface and layer. Transition, loop and
            ' resize are optional fourth, fifth and sixth fields. Unlike ProcessPLAY_Video, an
            ' unknown or missing resize letter gives 0, and an unmatched transition is stored as
            ' "CrossFade" with a capital F.
            If sCMDSplit.Length >= 3 Then
                If sCMDSplit(0) IsNot Nothing And sCMDSplit(1) IsNot Nothing And sCMDSplit(2) IsNot Nothing Then

                    Dim RemoteMediaItemOption As New clsRemoteClipOption

                    If Not MediaDir.EndsWith("\") Then MediaDir &= "\"

                    'Check the File Path
                    Dim FilePath As String = MediaDir & "PlayLists\" & sCMDSplit(0)

                    'Check that the file exists
                    If Not IsInsideFolder(MediaDir & "PlayLists\", FilePath) OrElse Not glob_FileExists(FilePath) Then
                        sReply = "File could not be found"
                        Return False
                    Else
                        'Check the file is a video playlist
                        Dim sAllowedExtentions() As String = {".plV"}
                        Dim tFI As FileInfo = Nothing
                        Try
                            tFI = New FileInfo(FilePath)
                        Catch tcErr As Exception
                            tFI = Nothing
                        End Try
                        If tFI Is Nothing Then
                            Return False
                        End If

                        Dim Found As Boolean = False

                        For t As Integer = 0 To sAllowedExtentions.Length - 1
                            If sAllowedExtentions(t).ToUpper = tFI.Extension.ToUpper Then
                                Found = True
                                Exit For
                            End If
                        Next

                        If Found = False Then
                            sReply = "Incorrect file extention for playing videos or images"
                            'Not the correct file type so exit
                            Return False
                        Else
                            RemoteMediaItemOption.FilePath = FilePath
                            FilePath = Nothing
                        End If


                    End If

                    'Set the TargetSurface
                    RemoteMediaItemOption.sTargetSurfaceName = sCMDSplit(1).Trim

                    'Set the BG/FG
                    Dim sLyrNo As String = sCMDSplit(2)
                    ' Any layer value other than BG leaves BGLayer at False.
                    If sLyrNo.ToUpper.Trim = "BG" Then
                        RemoteMediaItemOption.BGLayer = True
                    ElseIf sLyrNo.ToUpper.Trim = "FG" Then
                        RemoteMediaItemOption.BGLayer = False
                    Else
                        sLyrNo = "FG" 'layer disabled
                    End If
                    sLyrNo = Nothing

                    'Set the Transition In
                    If sCMDSplit.Length >= 4 Then
                        If Not sCMDSplit(3) Is Nothing Then

                            If Not sCMDSplit(3).Trim = "" Then
                                'Verify teh transition
                                Dim TransitionName As String = ""
                                Dim TransValid As Boolean = False

                                For Each tn As String In glob_Transitions
                                    TransitionName = tn
                                    If String.Equals(tn, sCMDSplit(3), StringComparison.OrdinalIgnoreCase) Then
                                        TransValid = True
                                        Exit For
                                    End If
                                Next

                                If TransValid = True Then
                                    'Selected transition is OK - passed validation
                                    RemoteMediaItemOption.TransitionName = TransitionName
                                Else
                                    RemoteMediaItemOption.TransitionName = "CrossFade"
                                End If
                            Else
                                RemoteMediaItemOption.TransitionName = "CrossFade"
                            End If
                        Else
                            RemoteMediaItemOption.TransitionName = "CrossFade"
                        End If
                    End If

                    'Set the Looper
                    If sCMDSplit.Length >= 5 Then
                        If Not sCMDSplit(4) Is Nothing Then
                            If Not sCMDSplit(4).Trim = "" Then
                                If sCMDSplit(4).Trim.ToUpper = "T" Then
                                    RemoteMediaItemOption.Looping = True
                                ElseIf sCMDSplit(4).Trim.ToUpper = "F" Then
                                    RemoteMediaItemOption.Looping = False
                                Else
                                    RemoteMediaItemOption.Looping = False
                                End If
                            Else
                                RemoteMediaItemOption.Looping = False
                            End If
                        Else
                            RemoteMediaItemOption.Looping = False
                        End If
                    End If

                    'Set the ResizeOption
                    If sCMDSplit.Length >= 6 Then
                        If Not sCMDSplit(5) Is Nothing Then
                            If Not sCMDSplit(5).Trim = "" Then
                                ' S, Z and C map to the same modes as in ProcessPLAY_Video. An
                                ' unknown letter or a blank field gives 0.
                                If sCMDSplit(5).Trim.ToUpper = "S" Then
                                    RemoteMediaItemOption.ResizeOption = 0
                                ElseIf sCMDSplit(5).Trim.ToUpper = "Z" Then
                                    RemoteMediaItemOption.ResizeOption = 7
                                ElseIf sCMDSplit(5).Trim.ToUpper = "C" Then
                                    RemoteMediaItemOption.ResizeOption = 6
                                Else
                                    RemoteMediaItemOption.ResizeOption = 0
                                End If
                            Else
                                RemoteMediaItemOption.ResizeOption = 0
                            End If
                        Else
                            RemoteMediaItemOption.ResizeOption = 0
                        End If
                    End If

                    sReply = "OK"

                    'Raise Event
                    Me.call_dPlayVideoPlaylistCommand(RemoteMediaItemOption)
                    RemoteMediaItemOption = Nothing

                    Return True
                Else
                    sReply = "Required Element was NULL"
                    Return False
                End If
            Else
                sReply = "Required Element was Missing"
                Return False
            End If

        Else
            'No message - Invalid message
            Return False
        End If
    End Function
    'Process Play BugPlaylist
    Private Function ProcessPLAY_BugPlaylist(ByVal bMsg As Byte(), ByRef sReply As String) As Boolean

        'Check for ETX We only want the end of the message
        Dim sMSG As String = ""
        Dim iETX As Integer = -1
        Try
            iETX = Array.LastIndexOf(bMsg, CByte(ETX)) 'Find the LAST ETX
        Catch ex As Exception
            iETX = -1
        End Try

        If iETX < 0 Then
            'ERROR No ETX Found
            Return False
        Else
            For t As Integer = 2 To iETX
                sMSG = sMSG & Chr(bMsg(t))
            Next
        End If

        If Not sMSG = "" Then

            ' Ok we have a proper message from the tcplistener

            Dim sCMDSplit() As String = sMSG.Split(CType("*", Char))
            ' Two fields are needed: playlist name and surface. The optional fields come in the
            ' order transition, loop, layer, which differs from the video playlist, where the
            ' layer is the third field.
            If sCMDSplit.Length >= 2 Then
                If sCMDSplit(0) IsNot Nothing And sCMDSplit(1) IsNot Nothing Then

                    Dim RemoteMediaItemOption As New clsRemoteClipOption

                    If Not MediaDir.EndsWith("\") Then MediaDir &= "\"

                    'Check the File Path
                    Dim FilePath As String = MediaDir & "PlayLists\" & sCMDSplit(0)

                    'Check that the file exists
                    If Not IsInsideFolder(MediaDir & "PlayLists\", FilePath) OrElse Not glob_FileExists(FilePath) Then
                        sReply = "File could not be found"
                        Return False
                    Else
                        'Check the file is a bug playlist
                        Dim sAllowedExtentions() As String = {".plB"}
                        Dim tFI As FileInfo = Nothing
                        Try
                            tFI = New FileInfo(FilePath)
                        Catch ex As Exception
                            tFI = Nothing
                        End Try
                        If tFI Is Nothing Then
                            Return False
                        End If

                        Dim Found As Boolean = False

                        For t As Integer = 0 To sAllowedExtentions.Length - 1
                            If sAllowedExtentions(t).ToUpper = tFI.Extension.ToUpper Then
                                Found = True
                                Exit For
                            End If
                        Next

                        If Found = False Then
                            sReply = "Incorrect file extention for playing Bug Playlist"
                            'Not the correct file type so exit
                            Return False
                        Else
                            RemoteMediaItemOption.FilePath = FilePath
                            FilePath = Nothing
                        End If


                    End If

                    'Set the TargetSurface
                    RemoteMediaItemOption.sTargetSurfaceName = sCMDSplit(1).Trim

                    'Set the Transition In
                    If sCMDSplit.Length >= 3 Then
                        If Not sCMDSplit(2) Is Nothing Then

                            If Not sCMDSplit(2).Trim = "" Then
                                'Verify teh transition
                                Dim TransitionName As String = ""
                                Dim TransValid As Boolean = False

                                For Each tn As String In glob_Transitions
                                    TransitionName = tn
                                    If String.Equals(tn, sCMDSplit(2), StringComparison.OrdinalIgnoreCase) Then
                                        TransValid = True
                                        Exit For
                                    End If
                                Next

                                If TransValid = True Then
                                    'Selected transition is OK - passed validation
                                    RemoteMediaItemOption.TransitionName = TransitionName
                                Else
                                    RemoteMediaItemOption.TransitionName = "CrossFade"
                                End If
                            Else
                                RemoteMediaItemOption.TransitionName = "CrossFade"
                            End If
                        Else
                            RemoteMediaItemOption.TransitionName = "CrossFade"
                        End If
                    Else
                        RemoteMediaItemOption.TransitionName = "CrossFade"
                    End If

                    'Set the Looper
                    If sCMDSplit.Length >= 4 Then
                        If Not sCMDSplit(3) Is Nothing Then
                            If Not sCMDSplit(3).Trim = "" Then
                                If sCMDSplit(3).Trim.ToUpper = "T" Then
                                    RemoteMediaItemOption.Looping = True
                                ElseIf sCMDSplit(3).Trim.ToUpper = "F" Then
                                    RemoteMediaItemOption.Looping = False
                                Else
                                    RemoteMediaItemOption.Looping = False
                                End If
                            Else
                                RemoteMediaItemOption.Looping = False
                            End If
                        Else
                            RemoteMediaItemOption.Looping = False
                        End If
                    Else
                        RemoteMediaItemOption.Looping = False
                    End If

                    If sCMDSplit.Length > 4 Then
                        If Not sCMDSplit(4) = Nothing Then

                            If Not String.IsNullOrEmpty(sCMDSplit(4)) Then
                                If sCMDSplit(4).Trim.ToUpper = "BG" Then
                                    RemoteMediaItemOption.BGLayer = True
                                ElseIf sCMDSplit(4).Trim.ToUpper = "FG" Then
                                    RemoteMediaItemOption.BGLayer = False
                                Else
                                    RemoteMediaItemOption.BGLayer = False
                                End If
                            Else
                                RemoteMediaItemOption.BGLayer = False
                            End If


                        Else
                            RemoteMediaItemOption.BGLayer = False
                        End If
                    Else
                        RemoteMediaItemOption.BGLayer = False
                    End If

                    sReply = "OK"

                    'Raise Event
                    Me.call_dPlayBugPlaylistCommand(RemoteMediaItemOption)
                    RemoteMediaItemOption = Nothing
                    Return True
                Else
                    sReply = "Required Element was NULL"
                    Return False
                End If
            Else
                sReply = "Required Element was Missing"
                Return False
            End If
        Else
            'No message - Invalid message
            Return False
        End If
    End Function
    'Process Play Audio Playlist
    Private Function ProcessPLAY_AudioPlaylist(ByVal bMsg As Byte(), ByRef sReply As String) As Boolean

        'Check for ETX We only want the end of the message
        Dim sMSG As String = ""
        Dim iETX As Integer = -1
        Try
            iETX = Array.LastIndexOf(bMsg, CByte(ETX)) 'Find the LAST ETX
        Catch ex As Exception
            iETX = -1
        End Try

        If iETX < 0 Then
            'ERROR No ETX Found
            Return False
        Else
            For t As Integer = 2 To iETX - 1
                sMSG = sMSG & Chr(bMsg(t))
            Next
        End If

        If Not sMSG = "" Then

            ' Ok we have a proper message from the tcplistener

            Dim sCMDSplit() As String = sMSG.ToUpper.Split(CType("*", Char))
            ' The payload is upper-cased before splitting. Two fields are needed: playlist name
            ' and loop flag. Only FilePath and Looping travel with the event, and no surface is
            ' set.
            If sCMDSplit.Length >= 2 Then
                If sCMDSplit(0) IsNot Nothing And sCMDSplit(1) IsNot Nothing Then

                    Dim RemoteMediaItemOption As New clsRemoteClipOption

                    If Not MediaDir.EndsWith("\") Then MediaDir &= "\"

                    'Check the File Path
                    Dim FilePath As String = MediaDir & "PlayLists\" & sCMDSplit(0)

                    'Check that the file exists
                    If Not IsInsideFolder(MediaDir & "PlayLists\", FilePath) OrElse Not glob_FileExists(FilePath) Then
                        sReply = "File could not be found"
                        Return False
                    Else
                        'Check the file is an audio playlist
                        Dim sAllowedExtentions() As String = {".plA"}
                        Dim tFI As FileInfo = Nothing
                        Try
                            tFI = New FileInfo(FilePath)
                        Catch ex As Exception
                            tFI = Nothing
                        End Try
                        If tFI Is Nothing Then
                            Return False
                        End If

                        Dim Found As Boolean = False

                        For t As Integer = 0 To sAllowedExtentions.Length - 1
                            If sAllowedExtentions(t).ToUpper = tFI.Extension.ToUpper Then
                                Found = True
                                Exit For
                            End If
                        Next

                        If Found = False Then
                            sReply = "Incorrect file extention for playing Bug Playlist"
                            'Not the correct file type so exit
                            Return False
                        Else
                            RemoteMediaItemOption.FilePath = FilePath
                            FilePath = Nothing
                        End If


                    End If

                    'Set the Looper
                    If Not sCMDSplit(1).Trim = "" Then
                        If sCMDSplit(1).Trim.ToUpper = "T" Then
                            RemoteMediaItemOption.Looping = True
                        ElseIf sCMDSplit(1).Trim.ToUpper = "F" Then
                            RemoteMediaItemOption.Looping = False
                        Else
                            RemoteMediaItemOption.Looping = False
                        End If
                    Else
                        RemoteMediaItemOption.Looping = False
                    End If


                    sReply = "OK"

                    'Raise Event
                    Me.call_dPlayAudioPlaylistCommand(RemoteMediaItemOption)
                    RemoteMediaItemOption = Nothing
                    Return True
                Else
                    sReply = "Required Element was NULL"
                    Return False
                End If
            Else
                sReply = "Required Element was Missing"
                Return False
            End If
        Else
            'No message - Invalid message
            Return False
        End If
    End Function

    'Process Link Playback 
    Private Function ProcessPLAY_LinkItem(ByVal bMsg As Byte(), ByRef sReply As String) As Boolean
        'Filename

        'Check for ETX We only want the end of the message
        Dim sMSG As String = ""
        Dim iETX As Integer = Array.LastIndexOf(bMsg, CByte(ETX)) 'Find the LAST ETX
        If iETX < 0 Then
            'ERROR No ETX Found
            Return False
        Else
            For t As Integer = 2 To iETX
                sMSG = sMSG & Chr(bMsg(t))
            Next
        End If

        If Not sMSG = "" Then

            ' Ok we have a proper message from the tcplistener

            Dim sCMDSplit() As String = sMSG.Split(CType("*", Char))
            If sCMDSplit Is Nothing Then
                'ERROR Split has failed
                Return False
            Else
                ' Only the first field is used. It becomes FilePath as sent, with no MediaDir
                ' join, no folder containment test and no extension check.
                If sCMDSplit.Length >= 1 Then
                    If sCMDSplit(0) IsNot Nothing Then
                        Dim RemoteMediaItemOption As New clsRemoteClipOption

                        'Check the File Path
                        Dim FilePath As String = sCMDSplit(0)
                        If String.IsNullOrWhiteSpace(FilePath) Then
                            'The file passed is NULL
                            If LOG IsNot Nothing Then LOG.AddMSG("uc ExternalCntrlTCp: ProcessPLAY_Link: FileName Passed is NULL", True)
                            Return False
                        End If


                        'Set Parameters in the Options
                        RemoteMediaItemOption.FilePath = FilePath
                        sReply = "OK"
                        Me.calldPlayLinkCommand(RemoteMediaItemOption)
                        Return True
                    Else
                        sReply = "Required Element was NULL"
                        Return False
                    End If
                Else
                    sReply = "Required Element was Missing"
                    Return False
                End If
            End If
        Else
            'No message - Invalid message
            Return False
        End If

    End Function
#End Region

#Region "Process SYNCH Command"
    'Process Master Playlist
    Private Function ProcessPLAY_SynchMasterPlaylist(ByVal bMsg As Byte(), ByRef sReply As String) As Boolean
        'A Play Command can be one of the following
        'Play SynchMaster=GFX_RIGHT*SURFACE_1*21
        ' SYNCHMASTER=[BackGroundName*TargetCompName*TargetVarible]
        'SYNCH for the BG layer only.
        'Check for ETX We only want the end of the message
        Dim sMSG As String = ""
        Dim iETX As Integer = -1
        Try
            iETX = Array.LastIndexOf(bMsg, CByte(ETX)) 'Find the LAST ETX
        Catch ex As Exception
            iETX = -1
        End Try

        If iETX < 0 Then
            'ERROR No ETX Found
            Return False
        Else
            For t As Integer = 2 To iETX - 1
                sMSG = sMSG & Chr(bMsg(t))
            Next
        End If

        If Not sMSG = "" Then

            ' Ok we have a proper message from the tcplistener
            Dim sCMDSplit() As String = sMSG.ToUpper.Split(CType("*", Char))
            ' The payload is upper-cased. Its fields are background name (checked only for
            ' presence), surface and numeric target, with optional ticks as a fourth field.
            ' BGLayer is set when the surface contains "BG" anywhere, so "SUBGROUP" counts. The
            ' example "GFX_RIGHT*SURFACE_1*21" gives BGLayer False, surface "SURFACE_1", target
            ' "21" and ticks 0.
            If sCMDSplit.Length >= 3 Then
                If sCMDSplit(0) IsNot Nothing And sCMDSplit(1) IsNot Nothing And sCMDSplit(2) IsNot Nothing Then
                    'add the TargetSurfaceName
                    Dim RemoteMediaItemOption As New clsRemoteClipOption

                    If Not MediaDir.EndsWith("\") Then MediaDir &= "\"

                    'Check to ensure the selected Surface is the BG Clip layer
                    If sCMDSplit(1).ToUpper.Contains("BG") = True Then
                        RemoteMediaItemOption.BGLayer = True
                    Else
                        RemoteMediaItemOption.BGLayer = False
                    End If

                    'SurfaceName [1]
                    RemoteMediaItemOption.sTargetSurfaceName = sCMDSplit(1)

                    'Insert Value
                    If IsNumeric(sCMDSplit(2)) = True Then
                        ' IsNumeric also accepts forms such as " 21" or "2.5", and these are
                        ' stored untrimmed exactly as sent.
                        RemoteMediaItemOption.TargetVariable = sCMDSplit(2)
                    Else
                        sReply = "ERROR - Target is not numeric"
                        Return False
                    End If

                    RemoteMediaItemOption.TimeOnTargetTicks = 0
                    If sCMDSplit.Length > 3 AndAlso sCMDSplit(3) IsNot Nothing Then
                        Dim sTot As String = sCMDSplit(3).Trim
                        Dim nTot As Long = 0
                        If Long.TryParse(sTot, nTot) AndAlso nTot > 0 Then
                            RemoteMediaItemOption.TimeOnTargetTicks = nTot
                        End If
                    End If

                    'Message Back
                    sReply = "OK"

                    'Raise Event
                    Me.call_dPlay_MasterPlayListSync(RemoteMediaItemOption)
                    RemoteMediaItemOption = Nothing
                    Return True
                Else
                    sReply = "Required Element was NULL"
                    Return False
                End If
            Else
                sReply = "Required Element was Missing"
                Return False
            End If
        Else
            'No message - Invalid message
            Return False
        End If
    End Function
#End Region

#Region "Process STOP Media Commands"

    'Process AllFrnt.STOP
    Private Function ProcessSTOP_ALL(ByVal bMsg As Byte(), ByRef sReply As String) As Boolean

        'Check for ETX We only want the end of the message
        Dim sMSG As String = ""
        Dim iETX As Integer = -1
        Try
            iETX = Array.LastIndexOf(bMsg, CByte(ETX)) 'Find the LAST ETX
        Catch ex As Exception
            iETX = -1
        End Try

        If iETX < 0 Then
            'ERROR No ETX Found
            Return False
        Else
            For t As Integer = 2 To iETX
                sMSG = sMSG & Chr(bMsg(t))
            Next
        End If

        If Not sMSG = "" Then

            ' Ok we have a proper message from the tcplistener

            Dim sCMDSplit() As String = sMSG.ToUpper.Split(CType("*", Char))
            If sCMDSplit.Length >= 1 Then
                If sCMDSplit(0) IsNot Nothing Then
                    Dim RemoteMediaItemOption As New clsRemoteClipOption
                    RemoteMediaItemOption.sTargetSurfaceName = sCMDSplit(1).Trim
                    'Message Back
                    sReply = "OK"
                    'Raise Event
                    Me.calldStopVideoCommand(RemoteMediaItemOption)
                    RemoteMediaItemOption = Nothing
                    Return True
                Else
                    sReply = "Required Element was NULL"
                    Return False
                End If
            Else
                sReply = "Required Element was Missing"
                Return False
            End If

        Else
            'No message - Invalid message
            Return False
        End If
    End Function

    'Process Stop Video
    Private Function ProcessSTOP_Videos(ByVal bMsg As Byte(), ByRef sReply As String) As Boolean
        ' Far Stop Video [SurfaceNo]*[BG/FG]

        'Check for ETX We only want the end of the message
        Dim sMSG As String = ""
        Dim iETX As Integer = -1
        Try
            iETX = Array.LastIndexOf(bMsg, CByte(ETX)) 'Find the LAST ETX
        Catch ex As Exception
            iETX = -1
        End Try
        If iETX < 0 Then
            'ERROR No ETX Found
            Return False
        Else
            For t As Integer = 2 To iETX - 1
                sMSG = sMSG & Chr(bMsg(t))
            Next
        End If

        If Not sMSG = "" Then

            ' Ok we have a proper message from the tcplistener

            Dim sCMDSplit() As String = sMSG.ToUpper.Split(CType("*", Char))
            ' The payload is upper-cased, with fields [surface]*[BG/FG]. Unlike the play commands,
            ' an unrecognised layer is an error and nothing is raised. Example: "2*fg" gives
            ' surface "2" with BGLayer False.
            If sCMDSplit.Length >= 2 Then
                If sCMDSplit(0) IsNot Nothing Then
                    Dim RemoteMediaItemOption As New clsRemoteClipOption

                    'sCMDSplit[0] will the the TargetSurfaceName
                    RemoteMediaItemOption.sTargetSurfaceName = sCMDSplit(0).Trim

                    'Check the LayerNumber
                    Dim sLyrNo As String = sCMDSplit(1)
                    If sLyrNo.ToUpper.Trim = "BG" Then
                        RemoteMediaItemOption.BGLayer = True
                    ElseIf sLyrNo.ToUpper.Trim = "FG" Then
                        RemoteMediaItemOption.BGLayer = False
                    Else
                        sReply = "Layer should be 'FG' or 'BG'"
                        Return False
                    End If
                    sLyrNo = Nothing


                    'Message back
                    sReply = "OK"

                    'Raise Event
                    Me.calldStopVideoCommand(RemoteMediaItemOption)

                    RemoteMediaItemOption = Nothing

                    Return True
                Else
                    sReply = "Required Element was NULL"
                    Return False
                End If
            Else
                sReply = "Required Element was Missing"
                Return False
            End If
        Else
            'No message - Invalid message
            Return False
        End If
    End Function
    'Process Pause Video
    Private Function ProcessPAUSE_Videos(ByVal bMsg As Byte(), ByRef sReply As String) As Boolean
        ' Pause Video [SurfaceNo]*[BG/FG]

        'Check for ETX We only want the end of the message
        Dim sMSG As String = ""
        Dim iETX As Integer = -1
        Try
            iETX = Array.LastIndexOf(bMsg, CByte(ETX)) 'Find the LAST ETX
        Catch ex As Exception
            iETX = -1
        End Try
        If iETX < 0 Then
            'ERROR No ETX Found
            Return False
        Else
            For t As Integer = 2 To iETX - 1
                sMSG = sMSG & Chr(bMsg(t))
            Next
        End If

        If Not sMSG = "" Then

            ' Ok we have a proper message from the tcplistener

            Dim sCMDSplit() As String = sMSG.ToUpper.Split(CType("*", Char))
            ' Same field layout and layer rule as ProcessSTOP_Videos; a valid frame raises
            ' PauseVideoCommand instead.
            If sCMDSplit.Length >= 2 Then
                If sCMDSplit(0) IsNot Nothing Then
                    Dim RemoteMediaItemOption As New clsRemoteClipOption

                    'sCMDSplit[0] will the the TargetSurfaceName
                    RemoteMediaItemOption.sTargetSurfaceName = sCMDSplit(0).Trim

                    'Check the LayerNumber
                    Dim sLyrNo As String = sCMDSplit(1)
                    If sLyrNo.ToUpper.Trim = "BG" Then
                        RemoteMediaItemOption.BGLayer = True
                    ElseIf sLyrNo.ToUpper.Trim = "FG" Then
                        RemoteMediaItemOption.BGLayer = False
                    Else
                        sReply = "Layer should be 'FG' or 'BG'"
                        Return False
                    End If
                    sLyrNo = Nothing
                    'Message back
                    sReply = "OK"

                    'Raise Event
                    Me.calldPauseVideoCommand(RemoteMediaItemOption)

                    RemoteMediaItemOption = Nothing

                    Return True
                Else
                    sReply = "Required Element was NULL"
                    Return False
                End If
            Else
                sReply = "Required Element was Missing"
                Return False
            End If
        Else
            'No message - Invalid message
            Return False
        End If
    End Function
    'Process Stop Bug
    Private Function ProcessSTOP_Bugs(ByVal bMsg As Byte(), ByRef sReply As String) As Boolean

        'Check for ETX We only want the end of the message
        Dim sMSG As String = ""
        Dim iETX As Integer = -1
        Try
            iETX = Array.LastIndexOf(bMsg, CByte(ETX)) 'Find the LAST ETX
        Catch ex As Exception
            iETX = -1
        End Try
        If iETX < 0 Then
            'ERROR No ETX Found
            Return False
        Else
            For t As Integer = 2 To iETX - 1
                sMSG = sMSG & Chr(bMsg(t))
            Next
        End If

        If Not sMSG = "" Then

            ' Ok we have a proper message from the tcplistener

            Dim sCMDSplit() As String = sMSG.ToUpper.Split(CType("*", Char))
            ' Same field layout and layer rule as the stop-video command; a valid frame raises
            ' StopBugCommand.
            If sCMDSplit.Length >= 2 Then
                If sCMDSplit(0) IsNot Nothing Then
                    Dim RemoteMediaItemOption As New clsRemoteClipOption
                    'sCMDSplit(0) will be the surface to STOP
                    RemoteMediaItemOption.sTargetSurfaceName = sCMDSplit(0).Trim

                    'Determine the Layer
                    Dim sLyrNo As String = sCMDSplit(1)
                    If sLyrNo.ToUpper.Trim = "BG" Then
                        RemoteMediaItemOption.BGLayer = True
                    ElseIf sLyrNo.ToUpper.Trim = "FG" Then
                        RemoteMediaItemOption.BGLayer = False
                    Else
                        sReply = "Layer should be 'FG' or 'BG'"
                        Return False
                    End If
                    sLyrNo = Nothing

                    'Message Back
                    sReply = "OK"
                    'Raise Event
                    Me.calldStopBugCommand(RemoteMediaItemOption)
                    RemoteMediaItemOption = Nothing
                    Return True
                Else
                    sReply = "Required Element was NULL"
                    Return False
                End If
            Else
                sReply = "Required Element was Missing"
                Return False
            End If

        Else
            'No message - Invalid message
            Return False
        End If
    End Function
    'Process Stop Audio
    Private Function ProcessSTOP_Audio(ByVal bMsg As Byte(), ByRef sReply As String) As Boolean

        'Check for ETX We only want the end of the message
        Dim iETX As Integer = -1
        Try
            iETX = Array.LastIndexOf(bMsg, CByte(ETX)) 'Find the LAST ETX
        Catch ex As Exception
            iETX = -1
        End Try
        ' Any frame that contains an ETX stops audio. The payload is not read, so extra fields are
        ' ignored.
        If iETX < 0 Then
            'ERROR No ETX Found
            Return False
        Else
            'Message Back
            sReply = "OK"
            'Raise Event
            Me.calldStopAudioCommand()
            Return True
        End If

    End Function
#End Region

#Region "Process SET Commands"

    'Set the Virtual Layer Parameters and then raise the event
    Private Function ProcessSET_Variable(ByVal bMsg As Byte(), ByRef sReply As String) As Boolean
        'Set Variable
        'SetVBL1.*ShowTitle*T
        'ProcessSET_Variable

        'Check for ETX We only want the end of the message
        Dim sMSG As String = ""
        Dim iETX As Integer = -1
        Try
            iETX = Array.LastIndexOf(bMsg, CByte(ETX)) 'Find the LAST ETX
        Catch ex As Exception
            iETX = -1
        End Try
        If iETX < 0 Then
            'ERROR No ETX Found
            Return False
        Else
            For t As Integer = 2 To iETX - 1
                sMSG = sMSG & Chr(bMsg(t))
            Next
        End If

        If Not sMSG = "" Then

            ' Ok we have a proper message from the tcplistener

            Dim sCMDSplit() As String = sMSG.Split(CType("*", Char))
            ' Fields are target variable, value and description. Example: payload "3*ShowTitle*T"
            ' sets TargetVariable "3", VariableValue "ShowTitle" and VariableDescription "T". The
            ' target must pass IsNumeric, otherwise the command is logged and rejected.
            If sCMDSplit.Length >= 3 Then
                If sCMDSplit(0) IsNot Nothing And sCMDSplit(1) IsNot Nothing And sCMDSplit(2) IsNot Nothing Then
                    'add the TargetSurfaceName
                    Dim RemoteMediaItemOption As New clsRemoteClipOption

                    'Check if the TargetVar is a number
                    If IsNumeric(sCMDSplit(0)) = True Then
                        RemoteMediaItemOption.TargetVariable = sCMDSplit(0).Trim.ToUpper
                    Else
                        sReply = "Variable passed is NOT numeric"
                        If LOG IsNot Nothing Then LOG.AddMSG("ProcessSetVariable->Destination variable was not numeric", True)
                        Return False
                    End If
                    RemoteMediaItemOption.VariableValue = sCMDSplit(1).Trim
                    RemoteMediaItemOption.VariableDescription = sCMDSplit(2).Trim
                    'Message Back
                    sReply = "OK"
                    'Raise Event
                    Me.calldSetVBLCommand(RemoteMediaItemOption)
                    Return True
                Else
                    sReply = "Required Element was NULL"
                    Return False
                End If
            Else
                sReply = "Required Element was Missing"
                Return False
            End If
        Else
            'No message - Invalid message
            Return False
        End If
    End Function

    ''' <summary>
    ''' Reads the parser index, the team letter and the player name from three '*'-separated fields
    ''' and raises the stats-player event.
    ''' </summary>
    Private Function ProcessSET_SelectedPlayer(ByVal bMsg As Byte(), ByRef sReply As String) As Boolean
        'SetVBL=[STATSPLAYER],[HOME TEAM]H or G, [HOME TEAM PLAYER NAME, OPTIONAL]Double Star* ,[AWAY TEAM] H or G,[AWAY PLAYER NAME, OPTIONAL]Double Star*
        '(STATSPLAYER)=[IW_HOMEPLAYER],[H],[Double Star*]

        'Check for ETX We only want the end of the message
        Dim sMSG As String = ""
        Dim iETX As Integer = -1
        Try
            iETX = Array.LastIndexOf(bMsg, CByte(ETX)) 'Find the LAST ETX
        Catch ex As Exception
            iETX = -1
        End Try
        If iETX < 0 Then
            'ERROR No ETX Found
            Return False
        Else
            For t As Integer = 2 To iETX
                sMSG = sMSG & Chr(bMsg(t))
            Next
        End If

        'Ok should have a string ready to split
        If Not sMSG = "" Then

            ' Ok we have a proper message from the tcplistener
            Dim sCMDSplit() As String = sMSG.Split(CType("*", Char))

            ' Three fields are required. The team must be H or G in any case, and the name must
            ' not be empty.
            If Not sCMDSplit.Length < 3 Then
                If Not sCMDSplit(0) Is Nothing AndAlso Not sCMDSplit(1) Is Nothing AndAlso Not sCMDSplit(2) Is Nothing Then
                    'add the TargetSurfaceName
                    Dim RemoteMediaItemOption As New clsRemoteClipOption

                    'Interperate the SurfaceName into the ParserIndex
                    If Not String.IsNullOrEmpty(sCMDSplit(0)) Then
                        ' Any index other than 1 or 2 falls back to "1". The warning written to
                        ' sReply here is replaced by "OK" once the remaining fields pass.
                        If sCMDSplit(0).Trim.ToUpper = "1" Then
                            RemoteMediaItemOption.sTargetSurfaceName = "1"
                        ElseIf sCMDSplit(0).Trim.ToUpper = "2" Then
                            RemoteMediaItemOption.sTargetSurfaceName = "2"
                        Else
                            sReply = "Parser Index wrong. Default to 1"
                            RemoteMediaItemOption.sTargetSurfaceName = "1"
                        End If
                    Else
                        sReply = "Parser Index Not Set. Default to 1"
                        RemoteMediaItemOption.sTargetSurfaceName = "1"
                    End If

                    'Insert Value
                    If Not String.IsNullOrEmpty(sCMDSplit(1)) Then
                        If sCMDSplit(1).Trim.ToUpper = "H" Then
                            RemoteMediaItemOption.HeadShotTeam = "H"
                        ElseIf sCMDSplit(1).Trim.ToUpper = "G" Then
                            RemoteMediaItemOption.HeadShotTeam = "G"
                        Else
                            sReply = "TeamName must not be H or G"
                            Return False
                        End If
                    Else
                        sReply = "TeamName must not be NULL"
                        Return False
                    End If

                    If Not String.IsNullOrEmpty(sCMDSplit(2)) Then
                        RemoteMediaItemOption.HeadShotName = sCMDSplit(2).Trim
                    Else
                        sReply = "PlayerName must not be NULL"
                        Return False
                    End If


                    'Message Back
                    sReply = "OK"
                    'Raise Event
                    Me.calledSetStatsPlayerCommand(RemoteMediaItemOption)
                    Return True
                Else
                    sReply = "Required Element was NULL"
                    Return False
                End If
            Else
                sReply = "Required Element was Missing"
                Return False
            End If
        Else
            'No message - Invalid message
            Return False
        End If
    End Function
    ''' <summary>
    ''' Reads only byte 2, the first payload byte, as the hotkey. '!' marks "nothing read", so a
    ''' frame whose key byte is '!' itself is rejected. A letter is upper-cased before it is raised,
    ''' so a payload of "a" raises "A". The GPI path in ProcessSetMessage also calls this function,
    ''' with a four-byte frame it builds itself.
    ''' </summary>
    Private Function ProcessSET_Hotkey(ByVal bMsg As Byte(), ByRef sReply As String) As Boolean
        'SetHotkey Format
        'SetHotkey=0,STX,83,X,ETX  X=0-9
        'SetHotkey=0,STX,83,X,ETX  X=A-Z into layer 2


        Dim HotKey As Char
        Dim HotKeyConversionError As Boolean

        'Check for ETX We only want the end of the message
        Dim iETX As Integer = -1
        Try
            iETX = Array.LastIndexOf(bMsg, CByte(ETX)) 'Find the LAST ETX
        Catch ex As Exception
            iETX = -1
        End Try

        If iETX < 0 Then
            'ERROR No ETX Found
            sReply = "ERROR"
            Return False
        Else

            'Set Defaults
            HotKey = Chr(33) '!
            HotKeyConversionError = False

            ' A length above 2 guarantees that byte 2 exists before it is read.
            If bMsg.Length > 2 Then
                Try
                    HotKey = Chr(bMsg(2))
                Catch ex As Exception
                    HotKeyConversionError = True
                End Try
            Else
                sReply = "ERROR"
                Return False
            End If
        End If

        If HotKeyConversionError = False And CType(HotKey, String) <> "!" And HotKey.ToString <> "" Then

            'Add the ClipOption to the Class
            Dim MediaOption As New clsRemoteClipOption
            MediaOption.Hotkey = HotKey.ToString.Trim.ToUpper

            'Message Back
            sReply = "OK"
            'Raise Event
            Me.calledSetHotkeyCommand(MediaOption)
            Return True
        Else
            sReply = "ERROR"
            Return False
        End If


    End Function
    ''' <summary>
    ''' The whole payload between byte 2 and the last ETX, untrimmed and unsplit, becomes the target
    ''' surface. For example, payload "S1" targets "S1".
    ''' </summary>
    Private Function ProcessSET_ToggleLiveVideo(ByVal bMsg As Byte(), ByRef sReply As String) As Boolean

        'Show S1 LiveVideo OnINput 1
        Dim sSurface As String = ""


        'Check for ETX We only want the end of the message
        Dim iETX As Integer = -1
        Try
            iETX = Array.LastIndexOf(bMsg, CByte(ETX)) 'Find the LAST ETX
        Catch ex As Exception
            iETX = -1
        End Try
        If iETX < 0 Then
            'ERROR No ETX Found
            Return False
        Else
            For t As Integer = 2 To iETX - 1
                sSurface = sSurface & Chr(bMsg(t))
            Next
        End If

        ' An empty payload returns False without a reply.
        If Not sSurface = "" Then
            'add the TargetSurfaceName
            Dim RemoteMediaItemOption As New clsRemoteClipOption

            'Insert Value
            RemoteMediaItemOption.sTargetSurfaceName = sSurface

            'Message Back
            sReply = "OK"

            'Raise Event
            Me.calldSetLiveVideoCommand(RemoteMediaItemOption)
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Selects a switcher input from 1 to 6, with an optional transition code. With '*', exactly
    ''' two numeric parts are required; without it, the whole payload is the input and the
    ''' transition is Cut. Examples: "3*4" selects input 3 with Wipe_Right, and "2" selects input 2
    ''' with Cut.
    ''' </summary>
    Private Function ProcessSET_SwitcherInput(ByVal bMsg As Byte(), ByRef sReply As String) As Boolean

        'Check for ETX We only want the end of the message
        Dim sMSG As String = ""

        Dim iETX As Integer = -1
        Try
            iETX = Array.LastIndexOf(bMsg, CByte(ETX)) 'Find the LAST ETX
        Catch ex As Exception
            iETX = -1
        End Try
        If iETX < 0 Then
            'ERROR No ETX Found
            Return False
        Else
            For t As Integer = 2 To iETX - 1
                sMSG = sMSG & Chr(bMsg(t))
            Next
        End If

        'User can either set the INPUT only
        '1
        '2
        '3

        'OR it can also set the TRANSITION
        '1*2
        '2*1
        '3*1

		Dim sInput As String = ""
		Dim sTransName As String = ""

        ' A payload with '*' but more or fewer than two parts, such as "1*2*3", returns False
        ' without a reply.
        If sMSG.Contains("*") = True Then
            Dim Arr2() As String = sMSG.Split(CType("*", Char))
            If Arr2.Length = 2 Then
                sInput = Arr2(0).Trim
                sTransName = Arr2(1).Trim

                'Validations
                If IsNumeric(sInput) = True And IsNumeric(sTransName) Then

                    'Add the ClipOption to the Class
                    Dim RemoteMediaItemOption As New clsRemoteClipOption

                    'Get the TransitionName
                    Select Case sTransName
                        ' Codes 1 to 6 choose a name. Any other numeric code, such as 9, leaves
                        ' the class default "Crossfade".
                        Case "1"
                            RemoteMediaItemOption.TransitionName = "Cut"
                        Case "2"
                            RemoteMediaItemOption.TransitionName = "Crossfade"
                        Case "3"
                            RemoteMediaItemOption.TransitionName = "Wipe_Up"
                        Case "4"
                            RemoteMediaItemOption.TransitionName = "Wipe_Right"
                        Case "5"
                            RemoteMediaItemOption.TransitionName = "Wipe_Down"
                        Case "6"
                            RemoteMediaItemOption.TransitionName = "Wipe_Left"
                    End Select

                    'Get the Input Value
                    Dim nVal As Integer = 0
                    Dim eRR As Boolean = False

                    Try
                        ' Converting a numeric string to Integer rounds it, using banker's
                        ' rounding, so "2.5" becomes 2 and passes the 1 to 6 range check.
                        nVal = CType(sInput, Integer)
                    Catch ex As Exception
                        eRR = True
                    End Try

                    If eRR = True Or nVal > 6 Or nVal < 1 Then
                        sReply = "ERROR:Not Numeric or out of range"
                        Return False
                    Else
                        RemoteMediaItemOption.sTargetSurfaceName = nVal.ToString

                        'Message Back
                        sReply = "OK"
                        'Raise the Events
                        Me.calldSetSwitcherInput(RemoteMediaItemOption)
                        Return True
                    End If

                Else
                    ' A non-numeric input or transition code returns False without a reply.
                    Return False
                End If
            Else
                Return False
            End If

        Else
            ' Without '*', the same range rule applies to the whole payload.
            If IsNumeric(sMSG) = True Then
                'Add the ClipOption to the Class
                Dim MediaOption As New clsRemoteClipOption

                Dim nVal As Integer = 0
                Dim eRR As Boolean = False

                Try
                    nVal = CType(sMSG, Integer)
                Catch ex As Exception
                    eRR = True
                End Try

                If eRR = True Or nVal > 6 Or nVal < 1 Then
                    sReply = "ERROR:Not Numeric or out of range"
                    Return False
                Else
                    MediaOption.sTargetSurfaceName = nVal.ToString
                    'Get the transition type
                    MediaOption.TransitionName = "Cut"

                    'Message Back
                    sReply = "OK"
                    'Raise Event
                    Me.calldSetSwitcherInput(MediaOption)
                    Return True
                End If

            Else
                Return False
            End If
        End If

    End Function

    ''' <summary>
    ''' Reads byte 2 as the parser index for an XML reload. A digit becomes the index, so payload
    ''' "2" raises 2. Any other character except '!' still replies OK and raises index 0.
    ''' </summary>
    Private Function ProcessSET_ForceXMLReload(ByVal bMsg As Byte(), ByRef sReply As String) As Boolean
        'Return a true-false if we have a proper connection.
        Dim iETX As Integer = -1
        Try
            iETX = Array.LastIndexOf(bMsg, CByte(ETX)) 'Find the LAST ETX
        Catch ex As Exception
            iETX = -1
        End Try
        If iETX < 0 Then
            'ERROR No ETX Found
            sReply = "ERROR"
            Return False
        Else
            'We will return an optional value that will be the
            'ParserIndex. Parsers are either 1 or 2

            Dim sWhich As Char = Chr(33) '!
            Dim cError As Boolean = False
            If bMsg.Length > 2 Then
                Try
                    sWhich = Chr(bMsg(2))
                Catch ex As Exception
                    cError = True
                End Try
            Else
                sReply = "ERROR"
                Return False
            End If

            ' '!' means "nothing read", as in ProcessSET_Hotkey. sReply is set to OK before the
            ' index is converted, so a non-digit still gets OK.
            If cError = False And CType(sWhich, String) <> "!" And sWhich.ToString <> "" Then
                'We have a valid parser selected
                sReply = "OK"

                Dim ParserIndex As Integer = 0
                'Convert the ParserIndex
                If IsNumeric(sWhich) = True Then
                    Try
                        ParserIndex = CType(sWhich.ToString, Integer)
                    Catch ex As Exception
                        ParserIndex = 0
                    End Try
                End If

                'Raise Event
                calledForceXMLRefreshCommand(ParserIndex)

                Return True
            Else
                sReply = "ERROR"
                Return False
            End If

        End If
    End Function
    ''' <summary>
    ''' Frames from SplitMultipleComands contain a single STX, at index 0, so searching for the last
    ''' STX and reading from two bytes past it starts at byte 2, the same as the other handlers.
    ''' </summary>
    Private Function ProcessSET_BrightnessMode(ByVal bMsg As Byte(), ByRef sReply As String) As Boolean
        Dim sSetting As String = ""

        'Check for STX
        Dim nSTX As Integer = -1
        Try
            nSTX = Array.LastIndexOf(bMsg, CByte(STX)) 'Find the LAST STX
        Catch ex As Exception
            nSTX = -1
        End Try
        If nSTX < 0 Then
            'ERROR No STX Found
            Return False
        End If

        Dim nETX As Integer = -1
        Try
            nETX = Array.LastIndexOf(bMsg, CByte(ETX)) 'Find the LAST ETX
        Catch ex As Exception
            nETX = -1
        End Try
        If nETX < 0 Then
            'ERROR No ETX Found
            Return False
        Else
            ' The guard skips reading when the payload is empty. For example, a frame made of STX,
            ' Q and ETX gives nETX 2 and nSTX 0, so nothing is read.
            If nETX - 1 >= nSTX + 2 Then
                For t As Integer = nSTX + 2 To nETX - 1
                    sSetting = sSetting & Chr(bMsg(t))
                Next
            End If
        End If


        'This is should be the BrightnessMode option 
        '1|2|3

        sSetting = sSetting.Trim

        ' After trimming, the payload must be numeric. The values 1, 2 and 3 pick a mode and reply
        ' OK. Any other number replies ERROR and raises no event, but still returns True.
        If Not sSetting = "" Then
            If IsNumeric(sSetting) Then

                'We have a setting so we need to create the RemoteMedia Option and process
                Dim RemoteMediaItemOption As New clsRemoteClipOption

                If sSetting = "1" Then
                    'Set Daytime
                    RemoteMediaItemOption.BrightnessMode = clsRemoteClipOption.BrightnessModes._Daytime
                    sReply = "OK"
                ElseIf sSetting = "2" Then
                    'set NightTime
                    RemoteMediaItemOption.BrightnessMode = clsRemoteClipOption.BrightnessModes._NightTime
                    sReply = "OK"
                ElseIf sSetting = "3" Then
                    'set BlackOut
                    RemoteMediaItemOption.BrightnessMode = clsRemoteClipOption.BrightnessModes._BlackOut
                    sReply = "OK"
                Else
                    RemoteMediaItemOption.BrightnessMode = clsRemoteClipOption.BrightnessModes._NONE
                    sReply = "ERROR"
                End If

                'Message Back
                If sReply = "OK" Then
                    'Raise Event
                    Me.calldSetBrightnessCommand(RemoteMediaItemOption)
                End If


                ' True here only means the payload was numeric; sReply shows whether a mode was
                ' applied.
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If

    End Function

#End Region

#Region "Tcp Process Event "
    ''' <summary>
    ''' Raised only from BackgroundWorker_ProgressChanged, with the progress UserState converted to
    ''' text.
    ''' </summary>
    Event DataReceived(ByVal sMessage As String)

#End Region

#Region "Functions"
    ''' <summary>
    ''' Returns True when sPath resolves to a location inside the folder sBase
    ''' </summary>
    Private Function IsInsideFolder(ByVal sBase As String, ByVal sPath As String) As Boolean
        ' Both paths are made absolute with Path.GetFullPath, which resolves ".." segments, and
        ' the base gets a trailing backslash so that a sibling folder such as Audio2 does not pass
        ' as inside Audio. Example: base C:\M\Audio\ and path C:\M\Audio\..\x.mp3 resolve to
        ' C:\M\x.mp3, which is outside. Any exception, such as an illegal path character, gives
        ' False.
        Try
            Dim sFullBase As String = Path.GetFullPath(sBase)
            If Not sFullBase.EndsWith("\") Then sFullBase &= "\"
            Dim sFull As String = Path.GetFullPath(sPath)
            Return sFull.StartsWith(sFullBase, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Processes string for multiple commands
    ''' </summary>
    ''' <param name="bCMD">Must be an array of bytes</param>
    ''' <param name="bReturnCMDs">Will output as a list of byte arrays</param>
    ''' <remarks></remarks>
    Private Sub SplitMultipleComands(ByVal bCMD() As Byte, ByRef bReturnCMDs As List(Of Byte()))
        ' A Nothing input sets the output list to Nothing, and ProcessSetMessage checks for that.
        If bCMD Is Nothing Then
            bReturnCMDs = Nothing
            Exit Sub
        Else
            'CMD may contain multiple commands like [STX]Var1[ETX][STX]Var2[ETX] etc etc
            Dim nSTX As Integer = STX
            Dim nETX As Integer = ETX

            Dim b As Byte
            Dim bFoundSTX As Boolean = False
            Dim Newbyte() As Byte = Nothing

            ' A scan that holds one open frame at a time. An STX starts a fresh frame and drops
            ' any unfinished one. Other bytes are appended only while a frame is open. An ETX
            ' closes the frame and adds it; an ETX with no open frame is ignored. Example: STX A
            ' ETX x STX B STX C ETX yields two frames, STX A ETX and STX C ETX.
            For Each b In bCMD
                If b = nSTX Then
                    'find the first STXs
                    ReDim Newbyte(0)
                    Newbyte(0) = b
                    bFoundSTX = True
                ElseIf b = nETX Then
                    'find the first ETX
                    If bFoundSTX = True Then
                        ' The new upper bound equals the old Length, so each byte grows the array
                        ' by one element, and ReDim Preserve copies the frame every time.
                        ReDim Preserve Newbyte(Newbyte.Length)
                        Newbyte(Newbyte.Length - 1) = b
                        bFoundSTX = False
                        ' The array just added is not touched again: the next STX allocates a
                        ' fresh array with ReDim, so frames already in the list stay as they are.
                        bReturnCMDs.Add(Newbyte)
                    Else
                        'Remainder of the bytes are disregarded.
                    End If
                Else
                    If bFoundSTX = True Then
                        ReDim Preserve Newbyte(Newbyte.Length)
                        Newbyte(Newbyte.Length - 1) = b
                    End If

                End If
            Next

        End If
    End Sub

    ''' <summary>
    ''' Looks for PERMITED GET commands
    ''' </summary>
    ''' <param name="bCMD"></param>
    ''' <param name="Reply"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ProcessSetMessage(ByVal bCMD() As Byte, ByRef Reply As String) As Boolean
        ' Runs on the client's worker thread. It returns True whenever at least one frame was
        ' found, whatever the handlers returned; their Boolean results are discarded, and only
        ' Reply reaches the client.
        Dim bHandleMessageOK As Boolean = False

        If bCMD IsNot Nothing Then
            'Split the command bytarray if it has more than one command.

            Dim cmd As New List(Of Byte())
            ' cmd goes in empty and comes back filled with complete STX…ETX frames in the order
            ' they arrived.
            SplitMultipleComands(bCMD, cmd)

            If cmd Is Nothing Then
                Return False
            ElseIf cmd.Count <= 0 Then
                Return False
            Else
                bHandleMessageOK = False
                ' Frames are handled in order against the same Reply, so a later handler
                ' overwrites the reply of an earlier one.
                For Each bCommand As Byte() In cmd

                    'HANDLE [STX].... [ETX]
                    If (bCommand(0) <> Nothing And bCommand(0) = STX) Then
                        'Message processing
                        If (bCommand(bCommand.Length - 1) <> Nothing And bCommand(bCommand.Length - 1) = ETX) Then
                            'Ok the Message Starts and ends correctly 
                            'Processing Message with STX ETX and not empty
                            If bCommand(1) <> Nothing Then

                                'HANDLE [STX].[A*].....[ETX]
#Region "GET Commands"
                                Select Case bCommand(1)
                                    Case Is = Nothing
                                    Case Is = Asc("A") '65
                                        GET_Surfaces(Reply)

                                    Case Is = Asc("B") '66
                                        GET_ImagesAndVideos(Reply)

                                    Case Is = Asc("C") '67
                                        GET_BugList(Reply)

                                    Case Is = Asc("D") '68
                                        GET_AudioList(Reply)

                                    Case Is = Asc("E") '69
                                        GET_AudioPlayList(Reply)

                                    Case Is = Asc("F") '70
                                        GET_BugPlayList(Reply)

                                    Case Is = Asc("G") '71
                                        GET_VideoImagePlayList(Reply)

                                    Case Is = Asc("H") '72
                                        GET_CurrentVideoSources(Reply)

                                    Case Is = Asc("I") '73
                                        GET_Links(Reply)

                                    Case Is = Asc("K") '75
                                        GET_CurrentlyRunningMedia(Reply)

                                    Case Is = Asc("0") '48
                                        'Play Video or image
                                        ProcessPLAY_Video(bCommand, Reply)

                                    Case Is = Asc("9") '57
                                        'Play a Preloaded Video or image
                                        ProcessPLAY_PRELOADED_VIDEO(bCommand, Reply)

                                    Case Is = Asc("1") '49
                                        ' Check the variable was OK with the chr conversion
                                        Try
                                            Dim oCMD As String = System.Text.Encoding.ASCII.GetString(bCommand)
                                        Catch ex As Exception
                                            'EXCEPTION ON CONVERTING TO STRING So CMD is abandoned
                                        End Try
                                        ProcessPLAY_Bug(bCommand, Reply)

                                    Case Is = Asc("2") '50
                                        ' Check the variable was OK with the chr conversion
                                        Try
                                            Dim oCMD As String = System.Text.Encoding.ASCII.GetString(bCommand)
                                        Catch ex As Exception
                                            'EXCEPTION ON CONVERTING TO STRING So CMD is abandoned
                                        End Try
                                        ProcessPLAY_Audio(bCommand, Reply)

                                    Case Is = Asc("3") '51
                                        ' Check the variable was OK with the chr conversion
                                        Try
                                            Dim oCMD As String = System.Text.Encoding.ASCII.GetString(bCommand)
                                        Catch ex As Exception
                                            'EXCEPTION ON CONVERTING TO STRING So CMD is abandoned
                                        End Try
                                        ProcessPLAY_VideoPlaylist(bCommand, Reply)


                                    Case Is = Asc("4") '52
                                        ' Check the variable was OK with the chr conversion
                                        Try
                                            Dim oCMD As String = System.Text.Encoding.ASCII.GetString(bCommand)
                                        Catch ex As Exception
                                            'EXCEPTION ON CONVERTING TO STRING So CMD is abandoned
                                        End Try
                                        ProcessPLAY_BugPlaylist(bCommand, Reply)

                                    Case Is = Asc("5") '53
                                        ' Check the variable was OK with the chr conversion
                                        Try
                                            Dim oCMD As String = System.Text.Encoding.ASCII.GetString(bCommand)
                                        Catch ex As Exception
                                            'EXCEPTION ON CONVERTING TO STRING So CMD is abandoned
                                        End Try
                                        ProcessPLAY_AudioPlaylist(bCommand, Reply)

                                    Case Is = Asc("@") '64
                                        ' Check the variable was OK with the chr conversion
                                        Try
                                            Dim oCMD As String = System.Text.Encoding.ASCII.GetString(bCommand)
                                        Catch ex As Exception
                                            'EXCEPTION ON CONVERTING TO STRING So CMD is abandoned
                                        End Try
                                        ProcessPLAY_SynchMasterPlaylist(bCommand, Reply)

                                    Case Is = Asc("J") '74
                                        'Play Link Item
                                        ' Check the variable was OK with the chr conversion
                                        Try
                                            Dim oCMD As String = System.Text.Encoding.ASCII.GetString(bCommand)
                                        Catch ex As Exception
                                            'EXCEPTION ON CONVERTING TO STRING So CMD is abandoned
                                        End Try
                                        ProcessPLAY_LinkItem(bCommand, Reply)

#End Region

#Region "STOP Commands"

                                    Case Is = Asc("6") '54 Stop Video
                                        ' Check the variable was OK with the chr conversion
                                        Try
                                            Dim oCMD As String = System.Text.Encoding.ASCII.GetString(bCommand)
                                        Catch ex As Exception
                                            'EXCEPTION ON CONVERTING TO STRING So CMD is abandoned
                                        End Try
                                        ProcessSTOP_Videos(bCommand, Reply)

                                    Case Is = Asc("7") '55 Stop Bug
                                        ' Check the variable was OK with the chr conversion
                                        Try
                                            Dim oCMD As String = System.Text.Encoding.ASCII.GetString(bCommand)
                                        Catch ex As Exception
                                            'EXCEPTION ON CONVERTING TO STRING So CMD is abandoned
                                        End Try
                                        ProcessSTOP_Bugs(bCommand, Reply)

                                    Case Is = Asc("8") '56 Stop Audio
                                        ' Check the variable was OK with the chr conversion
                                        Try
                                            Dim oCMD As String = System.Text.Encoding.ASCII.GetString(bCommand)
                                        Catch ex As Exception
                                            'EXCEPTION ON CONVERTING TO STRING So CMD is abandoned
                                        End Try
                                        ProcessSTOP_Audio(bCommand, Reply)
#End Region

#Region "PAUSE Video Commands"
                                    Case Is = Asc("W") '87 PAUSE Video
                                        ' Check the variable was OK with the chr conversion
                                        Try
                                            Dim oCMD As String = System.Text.Encoding.ASCII.GetString(bCommand)
                                        Catch ex As Exception
                                            'EXCEPTION ON CONVERTING TO STRING So CMD is abandoned
                                        End Try
                                        ProcessPAUSE_Videos(bCommand, Reply)
#End Region

#Region "SET Variable / States"
                                    Case Is = Asc("P") '80 Set Variable On a Surface
                                        ' Check the variable was OK with the chr conversion
                                        Try
                                            Dim oCMD As String = System.Text.Encoding.ASCII.GetString(bCommand)
                                        Catch ex As Exception
                                            'EXCEPTION ON CONVERTING TO STRING So CMD is abandoned
                                        End Try
                                        ProcessSET_Variable(bCommand, Reply)

                                    Case Is = Asc("Q") '81 Set Brightness Mode
                                        ' Check the variable was OK with the chr conversion
                                        Try
                                            Dim oCMD As String = System.Text.Encoding.ASCII.GetString(bCommand)
                                        Catch ex As Exception
                                            'EXCEPTION ON CONVERTING TO STRING So CMD is abandoned
                                        End Try
                                        ProcessSET_BrightnessMode(bCommand, Reply)

                                    Case Is = Asc("R") '82 Set Selected Player
                                        ' Check the variable was OK with the chr conversion
                                        Try
                                            Dim oCMD As String = System.Text.Encoding.ASCII.GetString(bCommand)
                                        Catch ex As Exception
                                            'EXCEPTION ON CONVERTING TO STRING So CMD is abandoned
                                        End Try
                                        ProcessSET_SelectedPlayer(bCommand, Reply)

                                    Case Is = Asc("S") '83 Set Hotkey
                                        ' Check the variable was OK with the chr conversion
                                        Try
                                            Dim oCMD As String = System.Text.Encoding.ASCII.GetString(bCommand)
                                        Catch ex As Exception
                                            'EXCEPTION ON CONVERTING TO STRING So CMD is abandoned
                                        End Try
                                        ProcessSET_Hotkey(bCommand, Reply)

                                    Case Is = Asc("T") '84 Set Toggle Surface
                                        ' Check the variable was OK with the chr conversion
                                        Try
                                            Dim oCMD As String = System.Text.Encoding.ASCII.GetString(bCommand)
                                        Catch ex As Exception
                                            'EXCEPTION ON CONVERTING TO STRING So CMD is abandoned
                                        End Try
                                        ProcessSET_ToggleLiveVideo(bCommand, Reply)

                                    Case Is = Asc("U") '85 Set Switcher Input
                                        ' Check the variable was OK with the chr conversion
                                        Try
                                            Dim oCMD As String = System.Text.Encoding.ASCII.GetString(bCommand)
                                        Catch ex As Exception
                                            'EXCEPTION ON CONVERTING TO STRING So CMD is abandoned
                                        End Try
                                        ProcessSET_SwitcherInput(bCommand, Reply)

                                    Case Is = Asc("V") '86 Force XML Refresh
                                        ' Check the variable was OK with the chr conversion
                                        Try
                                            Dim oCMD As String = System.Text.Encoding.ASCII.GetString(bCommand)
                                        Catch ex As Exception
                                            'EXCEPTION ON CONVERTING TO STRING So CMD is abandoned
                                        End Try
                                        ProcessSET_ForceXMLReload(bCommand, Reply)
#End Region

#Region "Default / Exit"
                                    ' A command byte not listed above, such as L, does nothing and
                                    ' leaves Reply as it was. The function still returns True
                                    ' after the loop.
                                    Case Else
                                        bHandleMessageOK = False
#End Region
                                End Select
                            End If
                        End If
#Region "Pelmelix"
                    Else
                        'Pelmelix After Telnerio
                        Dim res As String = ""
                        Dim err As Boolean = False
                        Try
                            ' Decodes the command as text and looks for GPI commands in two forms,
                            ' "GPI n" and "CC GPI n", split on single spaces. An n from 0 to 9
                            ' selects the hotkey with that digit, an n from 65 to 90 selects the
                            ' letter with that character code, and any other n is ignored.
                            res = System.Text.Encoding.ASCII.GetString(bCommand)
                        Catch ex As Exception
                            err = True
                        End Try
                        If err = False And res.Trim <> "" Then
                            'XX Check if command is equal to Pelmelix
                            If res.ToUpper.Contains("GPI") = True Then
                                'XX Splits the Line and Create the array

                                Dim array_Commands() As String = res.Split(CType(" ", Char))
                                Dim nCommand As Integer = -1

                                ' Exactly two or three words are required, so a double space or a
                                ' trailing space changes the word count and the line is ignored. A
                                ' part that fails to convert leaves nCommand at -1.
                                If array_Commands.Length = 2 Then
                                    If Not array_Commands(0) Is Nothing And Not array_Commands(1) Is Nothing Then
                                        If array_Commands(0).Trim.ToUpper = "GPI" And IsNumeric(array_Commands(1).Trim) = True Then
                                            'XX Verify Data
                                            Try
                                                nCommand = CType(array_Commands(1).Trim, Integer)
                                            Catch ex As Exception
                                                nCommand = -1
                                            End Try
                                        End If
                                    End If
                                ElseIf array_Commands.Length = 3 Then
                                    If Not array_Commands(0) Is Nothing And Not array_Commands(1) Is Nothing And Not array_Commands(2) Is Nothing Then
                                        If array_Commands(0).Trim.ToUpper = "CC" And array_Commands(1).Trim.ToUpper = "GPI" _
                                            And IsNumeric(array_Commands(2).Trim) = True Then
                                            'XX Verify Data
                                            Try
                                                nCommand = CType(array_Commands(2).Trim, Integer)
                                            Catch ex As Exception
                                                nCommand = -1
                                            End Try
                                        End If
                                    End If
                                End If


                                ' XX SPECIFIED COMMAND FOR THE GPI COMMAND
                                If Not nCommand = -1 Then
                                    Dim nSetHotKey As Byte = 255
                                    Dim value() As Byte

                                    If nCommand >= 0 And nCommand <= 9 Then
                                        ' The number is turned into its digit character, so 7
                                        ' becomes Asc("7"). A four-byte frame of STX, S, key and
                                        ' ETX is then built so that ProcessSET_Hotkey finds the
                                        ' key at byte 2, just as in a network frame.
                                        nSetHotKey = CType(Asc(nCommand.ToString), Byte)
                                        value = {STX, Asc("S"), nSetHotKey, ETX}
                                        'XXX We call the SET HotKey Option
                                        ProcessSET_Hotkey(value, Reply)
                                    ElseIf nCommand >= 65 And nCommand <= 90 Then 'VALUES are ASCII Letters to Upper from A to Z
                                        ' Values from 65 to 90 already are the character codes of
                                        ' A to Z and are used as the key byte unchanged.
                                        nSetHotKey = CType(nCommand, Byte)
                                        value = {STX, Asc("S"), nSetHotKey, ETX}
                                        ProcessSET_Hotkey(value, Reply)
                                    End If

                                End If

                            End If

                        End If
#End Region
                    End If

                Next
                ' Reached after every frame has been handled, whatever each handler did.
                bHandleMessageOK = True
                Return True
            End If
        Else

            ' A Nothing input returns False without touching Reply.
            Return bHandleMessageOK
        End If

    End Function

#End Region

End Class
