Imports System.ComponentModel
Imports System.Text
Imports System.Net.Sockets

Public Class clsPersistantTCPClient
    Private client As TcpClient
    Private backgroundWorker As BackgroundWorker
    ''' <summary>
    ''' Idle interval in ms. After 10000 ms with no read or send, a "heartbeat" line is queued.
    ''' </summary>
    Dim client_rcv_timeout As Integer = 10000
    Public Server_Port As Integer = 1001
    Public Server_IPAddress As String = ""
    Public OnConnectMessage As String = ""

    '============== EVENTS
    Public Event DataReceived(ByVal sMessage() As Byte)
    ' ============================================================
    ' Connected Event
    Public Event Connected()
    ' ============================================================
    ' ReConnect Event
    Public Event ReConnect()
    ' ============================================================
    ' Connection Error Event
    Public Event ConnectError(ByVal Description As String)

    '================== COMMAND QUEUE
    Private commandQueue As List(Of Byte()) = New List(Of Byte())
    '=================== DISCONNECT REQ
    Private DisconnectRequest As Boolean = False

    ''' <summary>
    ''' Time of the last read, send or heartbeat, which is what the idle check compares against.
    ''' </summary>
    Private dtLastIO As DateTime

    Public Sub New()
        ' This component is used to provide a reliable EventHandler for all Persistent Connections
        ' Setup the background worker
        backgroundWorker = New BackgroundWorker()
        ' Received bytes reach DataReceived through ReportProgress and ProgressChanged. They are
        ' raised on the context that called RunWorkerAsync, such as the UI thread.
        backgroundWorker.WorkerReportsProgress = True

        ' Setup the events
        AddHandler backgroundWorker.DoWork, AddressOf BackgroundWorker_DoWork

        AddHandler backgroundWorker.ProgressChanged, AddressOf BackgroundWorker_ProgressChanged

    End Sub

    ' ============================================================ 
    '    This method is called to add a command to the connection queue
    Public Sub EnqueueCommand(ByVal bCommand() As Byte)
        ' Commands are sent first-in first-out, one per loop pass, and only when no incoming bytes
        ' are waiting. The queue is cleared on every reconnect, so anything queued before it is
        ' dropped.
        SyncLock commandQueue
            commandQueue.Add(bCommand)
        End SyncLock
    End Sub

    ' ============================================================ 
    '   This method is called to connect to the remote TCP server based on the config parameters
    Public Sub ConnectToServer(Optional connectionTimeout As Integer = 2000)
        'Reset disconnect requested
        DisconnectRequest = False

        ' Failures are reported through ConnectError rather than thrown.
        Try
            ' Create a TCP client instance
            client = New TcpClient()
            ' Set a timeout for the connection attempt (in milliseconds)
            client.ReceiveTimeout = connectionTimeout
            ' These timeouts also stay on the client for later reads and writes.
            client.SendTimeout = connectionTimeout

            ' Begin an asynchronous connect operation
            Dim asyncResult As IAsyncResult = client.BeginConnect(Server_IPAddress, Server_Port, Nothing, Nothing)

            ' Wait for the connection attempt to complete or for the timeout to elapse
            Dim waitSuccess As Boolean = asyncResult.AsyncWaitHandle.WaitOne(connectionTimeout, True)

            ' On timeout, the Return also skips starting the worker below, so nothing reconnects
            ' until ConnectToServer is called again.
            If Not waitSuccess Then
                ' Connection attempt timed out
                client.Close()
                client = Nothing

                ' Handle the connection timeout as needed
                RaiseEvent ConnectError("Connection attempt timed out after " & connectionTimeout & " ms")
                Return
            End If

            ' Connection successful
            client.EndConnect(asyncResult)
            ' Fire a Connected event 
            RaiseEvent Connected()
            ' Send the On Connect Message 
            If OnConnectMessage.Trim() <> "" Then
                ' Sent with CRLF on this first connect.
                EnqueueCommand(System.Text.Encoding.ASCII.GetBytes(OnConnectMessage & vbCrLf))
            End If
        Catch ex As Exception
            Dim msg As String = ""
            If Not ex.Message Is Nothing Then
                msg = ex.Message
            End If

            RaiseEvent ConnectError(msg)
        End Try

        ' Startup the worker if it isn't already
        If backgroundWorker.IsBusy <> True Then
            ' Start the asynchronous operation.
            backgroundWorker.RunWorkerAsync()
        End If
    End Sub

    ''' <summary>
    ''' The flag is set first so the loop exits instead of reconnecting. Close happens only while
    ''' still connected.
    ''' </summary>
    Public Sub DisconnectFromServer()
        'Set disconnect request 
        DisconnectRequest = True

        ' Attempt to disconnect from server
        If ((Not client Is Nothing) AndAlso (client.Connected)) Then
            client.Close()
            client = Nothing
        End If
    End Sub
    Private Sub BackgroundWorker_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)
        'Initialize the data storage
        dtLastIO = Now()
        ' The upper bound 1024 gives 1025 bytes, so one read takes at most 1025 bytes. A longer
        ' message arrives as several DataReceived events.
        Dim receivedBytes(1024) As Byte

        ' Each pass does at most one thing, in priority order: read incoming data, then send one
        ' queued command, then queue a heartbeat once the link has been idle.
        While (Not DisconnectRequest)
            ' Any exception closes the client and raises ConnectError, and the loop keeps running.
            ' When the next pass finds no connection, it waits 5 s, clears the queue, raises
            ' ReConnect and connects again.
            Try
                'Check for active connection
                If ((client Is Nothing) OrElse (client.Connected = False)) Then
                    'Attempt to reconnect after 5 seconds of no connection
                    Threading.Thread.Sleep(5000)
                    'clear commands queue
                    SyncLock commandQueue
                        commandQueue.Clear()
                    End SyncLock
                    'Raise Reconnect Event
                    RaiseEvent ReConnect()
                    'Create new Client
                    client = New TcpClient()
                    ' Connect Client
                    client.Connect(Server_IPAddress, Server_Port)
                    'Issue OnConnectMessage
                    If OnConnectMessage.Trim <> "" Then
                        ' On reconnect the message is sent with CRLF, as on the first connect.
                        EnqueueCommand(System.Text.Encoding.ASCII.GetBytes(OnConnectMessage & vbCrLf))
                    End If
                End If

                ' Checking Available first keeps Read from blocking while commands wait to be
                ' sent.
                If (client.Available > 0) Then
                    'Read Command data
                    Dim iPos As Integer = client.GetStream().Read(receivedBytes, 0, receivedBytes.Length)
                    'Resize data buffer 
                    Dim validData(iPos - 1) As Byte
                    'Build new Buffer
                    For iIndex As Integer = 0 To iPos - 1
                        ' Copies only the bytes read, e.g. 300 bytes read gives a 300-element
                        ' array.
                        validData(iIndex) = receivedBytes(iIndex)
                    Next
                    'Report data to Progress changed event 
                    backgroundWorker.ReportProgress(0, validData)
                    'clear buffer
                    validData = Nothing
                    'Set I/O Time 
                    dtLastIO = Now()
                ElseIf (commandQueue.Count > 0) Then
                    'Send Command Data
                    Dim bNext() As Byte
                    SyncLock commandQueue
                        bNext = commandQueue(0)
                    End SyncLock
                    If Not bNext Is Nothing Then
                        Try
                            ' A failed write is only logged, and the command is still removed
                            ' below, so it is never retried.
                            client.GetStream().Write(bNext, 0, bNext.Length)
                        Catch sendException As Exception
                            Console.WriteLine("Error sending TCP packet: " & sendException.Message)
                        End Try
                        'Remove the command from the queue
                        SyncLock commandQueue
                            commandQueue.RemoveAt(0)
                        End SyncLock
                    End If

                    ' Set I/O Time
                    dtLastIO = Now()
                ElseIf (Now() > dtLastIO.AddMilliseconds(client_rcv_timeout)) Then
                    'Send the heartbeat
                    EnqueueCommand(System.Text.Encoding.ASCII.GetBytes("heartbeat" & vbLf))
                    ' Set I/O Time
                    dtLastIO = Now()
                End If
            Catch ex As Exception
                Dim failedClient As TcpClient = client
                If (Not failedClient Is Nothing) Then
                    failedClient.Close()
                End If

                Dim msg As String = ""
                If Not ex.Message Is Nothing Then msg = ex.Message
                RaiseEvent ConnectError(msg)

            End Try
            ' Yield Thread to reduce CPU usage
            Threading.Thread.Sleep(1)
        End While

    End Sub


    ''' <summary>
    ''' Unwraps the byte array passed to ReportProgress and forwards it as DataReceived.
    ''' </summary>
    Public Sub BackgroundWorker_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
        Dim data() As Byte = CType(e.UserState, Byte())
        RaiseEvent DataReceived(data)
    End Sub
End Class
