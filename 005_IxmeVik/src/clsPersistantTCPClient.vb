' Keeps a TCP connection to one server alive and moves raw bytes both ways on a BackgroundWorker
' thread. ConnectToServer makes the first connection and starts the worker. The worker loop then
' reconnects after a loss, sends queued commands one per pass, reads available bytes and sends
' heartbeats when the link is idle. The worker thread and the caller share the client object under
' clientLock, the disconnect flag and the last-IO time through Interlocked. Queued byte arrays
' travel outward through commandQueue, and received bytes come back through ReportProgress and the
' DataReceived event.
Imports System.Net.Sockets
Imports System.Collections.Concurrent
Imports System.Threading

Public Class clsPersistantTCPClient
    Private client As TcpClient
    ''' <summary>
    ''' Guards every read and replacement of client, because the worker thread and the calling
    ''' thread both open, close and null it.
    ''' </summary>
    Private ReadOnly clientLock As New Object
    Private bgWorker_TCP As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Idle time in milliseconds after the last read, write or heartbeat before the worker queues
    ''' another heartbeat.
    ''' </summary>
    Private client_rcv_timeout As Integer = 10000
    Public Server_Port As Integer = 1001
    Public Server_IPAddress As String = ""
    Public Server_Name As String = ""
    ''' <summary>
    ''' When this is not blank, it is sent followed by CRLF after every successful connect and
    ''' reconnect.
    ''' </summary>
    Public OnConnectMessage As String = "" 'Bsid protocol requres a command at startup

#Region "Events"
    ''' <summary>
    ''' Carries one chunk of whatever a single stream read returned, so one chunk may hold part of a
    ''' message or several messages. The handler receives its own copy of the bytes.
    ''' </summary>
    Public Event DataReceived(ByVal sMessage() As Byte)
    Public Event Connected(ByVal Description As String)
    Public Event ReConnect(ByVal Description As String)
    Public Event ConnectError(ByVal Description As String)
#End Region

    ''' <summary>
    ''' Filled by any thread and drained by the worker, which is why it is a ConcurrentQueue.
    ''' </summary>
    Private commandQueue As ConcurrentQueue(Of Byte())
    ''' <summary>
    ''' Stored as a Long (1 or 0) so that the DisconnectRequest property can read and write it with
    ''' Interlocked across threads.
    ''' </summary>
    Private _disconnectRequest As Long = 0
    ''' <summary>
    ''' Holds DateTime ticks rather than a Date so that dtLastIO can be swapped atomically.
    ''' </summary>
    Private _lastIOTicks As Long = Date.Now.Ticks 'hols the last read of write done or last heartbeat sent

    Public Sub New()
        commandQueue = New ConcurrentQueue(Of Byte())

        bgWorker_TCP = New System.ComponentModel.BackgroundWorker()
        bgWorker_TCP.WorkerReportsProgress = True
        bgWorker_TCP.WorkerSupportsCancellation = True
        ' The worker is created once and reused. ConnectToServer restarts it only when it is not
        ' already running.
        AddHandler bgWorker_TCP.DoWork, AddressOf Me.BackgroundWorker_DoWork
        AddHandler bgWorker_TCP.ProgressChanged, AddressOf Me.BackgroundWorker_ProgressChanged

    End Sub
    ''' <summary>
    ''' Commands are silently dropped once a disconnect has been requested, so nothing is queued for
    ''' a connection that is being torn down.
    ''' </summary>
    Public Sub EnqueueCommand(ByVal bCommand As Byte())
        'Write to commandQueue for transmission
        If DisconnectRequest = True Then Exit Sub

        commandQueue.Enqueue(bCommand)
    End Sub
    ''' <summary>
    ''' Would like to return client.GetStream in a thread safe way
    ''' </summary>
    Private Function GetClientStream() As NetworkStream
        ' The stream is returned outside the lock, so the caller can still fail on it if another
        ' thread closes the client meanwhile. DoWork catches that case.
        If DisconnectRequest Then Return Nothing
        SyncLock clientLock
            If client IsNot Nothing AndAlso client.Connected Then
                Return client.GetStream()
            Else
                Return Nothing
            End If
        End SyncLock
    End Function
    ''' <summary>
    ''' Returns TRUE when the TCP Client is connectedandalive
    ''' </summary>
    Private Function IsClientConnected() As Boolean
        SyncLock clientLock
            Return (client IsNot Nothing AndAlso client.Connected)
        End SyncLock
    End Function
    ''' <summary>
    ''' Queques Connection Request at Attempt
    ''' </summary>
    Public Sub ConnectToServer(Optional connectionTimeout As Integer = 2000)
        ' Clears a previous disconnect so that queued commands are accepted again and a restarted
        ' worker keeps running.
        DisconnectRequest = False
        Try
            Dim newClient As New TcpClient

            ' Seting timeout values
            newClient.ReceiveTimeout = connectionTimeout
            ' These timeouts apply to later blocking reads and writes on the stream as well as to
            ' this attempt.
            newClient.SendTimeout = connectionTimeout

            ' Starting an Async connection attempt
            Dim result = newClient.BeginConnect(Server_IPAddress, Server_Port, Nothing, Nothing)

            ' Wait for the connection to complete or time out
            Dim success = result.AsyncWaitHandle.WaitOne(connectionTimeout, True)

            ' On a timeout the client is closed and never stored. The worker is still started
            ' below, so its reconnect path keeps trying about every 5 seconds.
            If Not success Then
                ' Connection attempt timed out
                newClient.Close()
                RaiseEvent ConnectError("Connection attempt timed out after " & connectionTimeout & " ms")
            Else
                ' Connection successful
                Try
                    ' EndConnect rethrows any connect failure. The socket is closed first, and the
                    ' outer Catch turns the failure into ConnectError.
                    newClient.EndConnect(result)
                Catch
                    newClient.Close()
                    Throw
                End Try

                ' The new client is published only after EndConnect succeeds, so the worker never
                ' sees a half-open socket.
                SyncLock clientLock
                    client = newClient
                End SyncLock

                RaiseEvent Connected("Connected to " & Server_IPAddress)

                ' Sending initial message (e.g. identification)
                If OnConnectMessage.Trim() <> "" Then
                    ' Queued rather than written directly, so the worker thread does all writes to
                    ' the stream.
                    EnqueueCommand(System.Text.Encoding.ASCII.GetBytes(OnConnectMessage & vbCrLf))
                End If
            End If
        Catch ex As Exception
            Dim ErrMsg As String = ""
            If ex.Message IsNot Nothing Then ErrMsg = ex.Message
            RaiseEvent ConnectError(ErrMsg)
        End Try

        ' Starting the background worker if it's not busy
        If Not bgWorker_TCP.IsBusy Then
            ' Runs whether or not the connect succeeded, because the worker loop is what handles
            ' retries.
            bgWorker_TCP.RunWorkerAsync()
        End If
    End Sub

    Private Property DisconnectRequest() As Boolean
        Get
            Return Interlocked.Read(_disconnectRequest) <> 0
        End Get
        Set(value As Boolean)
            ' Stores 1 for True and 0 for False.
            Interlocked.Exchange(_disconnectRequest, If(value, 1, 0))
        End Set
    End Property
    ''' <summary>
    ''' Safely closes client obj and kills heartbeat poller and sets client obj to nothing then EXITS
    ''' 
    ''' </summary>
    Public Sub DisconnectFromServer(Optional waitForShutdown As Boolean = True, Optional timeoutMs As Integer = 6000)
        ' Signal the background worker to stop
        DisconnectRequest = True
        ' Cancel the background worker
        bgWorker_TCP.CancelAsync()

        ' Close the TcpClient and dispose of it
        SyncLock clientLock
            ' Closing the client here makes any read or write blocked on the worker thread fail,
            ' so the loop can reach its exit checks.
            If client IsNot Nothing Then
                Try
                    client.Close()
                Catch ex As Exception
                End Try
                client = Nothing
            End If
        End SyncLock

        ' Optionally wait for the worker to stop
        If waitForShutdown AndAlso bgWorker_TCP IsNot Nothing Then
            ' With the default timeout of 6000 ms this polls up to about 120 times at 50 ms each.
            Dim startTime As Date = Now
            'Waiting for Shutdown
            While bgWorker_TCP.IsBusy AndAlso (Now - startTime).TotalMilliseconds < timeoutMs
                Thread.Sleep(50)
                ' Pumping messages lets completion and progress callbacks that are posted to the
                ' UI thread run, so IsBusy can clear when this is called from the thread that
                ' started the worker.
                Application.DoEvents()
            End While
        End If
    End Sub
    ''' <summary>
    ''' Wraps _lastIOTicks so that both threads read and write one atomic Date value.
    ''' </summary>
    Private Property dtLastIO As Date
        Get
            Return New Date(Interlocked.Read(_lastIOTicks))
        End Get
        Set(ByVal value As Date)
            Interlocked.Exchange(_lastIOTicks, value.Ticks)
        End Set
    End Property
    Private Sub BackgroundWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        Dim worker As System.ComponentModel.BackgroundWorker
        worker = CType(sender, System.ComponentModel.BackgroundWorker)

        If worker IsNot Nothing Then
            'Client Communication loop
            dtLastIO = Date.Now.AddSeconds(10)
            ' VB array bounds are inclusive, so this buffer holds 1025 bytes and each read takes
            ' at most that many.
            Dim bReadBuffer(1024) As Byte
            ' Each pass does four things in order: ensure a connection, send at most one queued
            ' command, read if data is waiting, and otherwise heartbeat when idle.
            Do Until worker.CancellationPending = True OrElse DisconnectRequest
                Try
                    'Check for stream Available
                    If Not IsClientConnected() Then
                        'Client Connection Lost try to reconnect
                        If DisconnectRequest OrElse worker.CancellationPending Then Exit Sub
                        ' Waits 50 × 100 ms = 5 s before reconnecting, and checks for cancellation
                        ' every 100 ms so a disconnect is not held up.
                        For retry As Integer = 0 To 49 '5 seconds of .10 loops
                            If DisconnectRequest OrElse worker.CancellationPending Then Exit Sub
                            Thread.Sleep(100)
                        Next
                        If DisconnectRequest OrElse worker.CancellationPending Then Exit Sub
                        Dim OneCmd As Byte() = Nothing
                        ' Commands queued for the lost connection are discarded, so nothing stale
                        ' is sent on the new one.
                        While (commandQueue.TryDequeue(OneCmd)) 'Empty the commandQueue to prevent command collisions

                        End While
                        ' Raised on the worker thread, not through ReportProgress.
                        RaiseEvent ReConnect("Reconnecting to " & Server_IPAddress)
                        Try
                            Dim newClient As New TcpClient
                            Try
                                ' This Connect blocks with no timeout set by this code, so a slow
                                ' server can hold up this pass.
                                newClient.Connect(Server_IPAddress, Server_Port)
                            Catch
                                newClient.Close()
                                Throw
                            End Try

                            SyncLock clientLock
                                If client IsNot Nothing Then client.Close()
                                client = newClient
                                ' A disconnect may arrive while Connect was blocking. The new
                                ' client is then closed at once, so it does not outlive the
                                ' request.
                                If DisconnectRequest Then
                                    client.Close()
                                    client = Nothing
                                End If
                            End SyncLock
                            ' Queued after the purge above, so the connect message is the first
                            ' thing sent on the new connection.
                            If OnConnectMessage.Trim() <> "" Then EnqueueCommand(System.Text.Encoding.ASCII.GetBytes(OnConnectMessage & vbCrLf))

                        Catch ex As Exception
                            If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                                If LOG IsNot Nothing Then
                                    LOG.AddMSG("PersistantTCP: DoWork Connect Exception " & ex.Message, True)
                                End If
                            End If
                        End Try
                    End If

                    If DisconnectRequest OrElse worker.CancellationPending Then Exit Sub
                    ' When no connection exists, ns is Nothing and the pass only sleeps before the
                    ' next reconnect check.
                    Dim ns As NetworkStream = GetClientStream()

                    If ns IsNot Nothing AndAlso (Not DisconnectRequest) Then

                        'Write Any Any Messages that are queued
                        If Not commandQueue.IsEmpty Then
                            Dim TransmitBuffer As Byte() = Nothing
                            If commandQueue.TryDequeue(TransmitBuffer) AndAlso TransmitBuffer IsNot Nothing Then
                                'Transmit
                                Try
                                    ' One queued command is written per pass, so a long queue
                                    ' drains one item per loop iteration.
                                    ns.Write(TransmitBuffer, 0, TransmitBuffer.Length)
                                    dtLastIO = Date.Now 'Avoiding sending unneeded heartbeats
                                Catch ex As Exception
                                    If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                                        If LOG IsNot Nothing Then
                                            LOG.AddMSG("clsPersistantTCP: Error Writing to Command Queue : " & ex.Message, True)
                                        End If
                                    End If
                                    ' A failed write puts the buffer back at the tail of the
                                    ' queue, so it may now be sent after later commands.
                                    commandQueue.Enqueue(TransmitBuffer)
                                End Try
                            End If
                            'Done transmitting

                        End If

                        Dim DataAlreadyInNetworkStream As Boolean = False
                        SyncLock clientLock
                            ' Available is checked under the lock, so Read is only called when it
                            ' will not block waiting for data.
                            If client IsNot Nothing AndAlso client.Connected Then DataAlreadyInNetworkStream = client.Available > 0
                        End SyncLock

                        If DataAlreadyInNetworkStream AndAlso (Not DisconnectRequest) Then
                            Dim bytesRead As Integer = ns.Read(bReadBuffer, 0, bReadBuffer.Length)

                            If bytesRead > 0 Then
                                ' Copies the received bytes into an array of exactly bytesRead
                                ' elements, so the shared read buffer can be reused on the next
                                ' pass.
                                Dim CommandPacket(bytesRead - 1) As Byte

                                Dim I As Integer = 0
                                For I = 0 To bytesRead - 1 Step 1
                                    CommandPacket(I) = bReadBuffer(I)
                                Next I
                                ' ReportProgress hands the copy to ProgressChanged, which runs on
                                ' the context that started the worker, where DataReceived is
                                ' raised.
                                bgWorker_TCP.ReportProgress(0, CommandPacket)
                                CommandPacket = Nothing
                                dtLastIO = Date.Now 'reset this is a good value to use for generating IO with user
                            End If
                        Else
                            ' Example: if the last IO was at 12:00:00, a heartbeat is queued on
                            ' the first idle pass after 12:00:10. The heartbeat goes out on a
                            ' later pass and resets the clock again.
                            If Date.Now > dtLastIO.AddMilliseconds(client_rcv_timeout) AndAlso Not DisconnectRequest AndAlso Not worker.CancellationPending Then
                                EnqueueCommand(System.Text.Encoding.ASCII.GetBytes("heartbeat" & vbLf))
                                dtLastIO = Date.Now
                            End If
                        End If
                    End If

                Catch ex As Exception

                    Dim ErrMsg As String = ""
                    If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then ErrMsg = ex.Message
                    If LOG IsNot Nothing Then LOG.AddMSG("PersistantTCPClient: BackgroundWorker_Dowork Exception : " & ErrMsg & " Try to Close Client..", False)
                    ' Any failure in the pass drops the client. The next pass then sees no
                    ' connection and enters the 5-second reconnect path.
                    SyncLock clientLock
                        If client IsNot Nothing Then
                            client.Close()
                            client = Nothing
                            If LOG IsNot Nothing Then LOG.AddMSG("clsPersistantTCPClient: BackgroundWorker_Dowork Exception : Closed and Disposed", False)
                        Else
                            If LOG IsNot Nothing Then LOG.AddMSG("clsPersistantTCPClient: BackgroundWorker_Dowork Exception : Client was already NULL or Disconnected", False)
                        End If
                    End SyncLock
                    ' ConnectError is raised on the worker thread here, unlike DataReceived.
                    RaiseEvent ConnectError(ErrMsg)
                End Try
                ' Sleeping 1 ms yields the CPU so that an idle connection does not spin the loop
                ' at full speed.
                Thread.Sleep(1)
            Loop
        End If
    End Sub

    ''' <summary>
    ''' UserState always holds the byte array that DoWork built for this read.
    ''' </summary>
    Public Sub BackgroundWorker_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs)
        Dim myBuffer As Byte()
        myBuffer = CType(e.UserState, Byte())
        RaiseEvent DataReceived(myBuffer)
    End Sub

End Class
