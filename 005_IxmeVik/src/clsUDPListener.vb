' Receives UDP datagrams on a configurable port in a background task and hands only the newest one
' to DataReceived subscribers, counting the ones it skips. StartListener checks state and port,
' then runs ListenAsync on the thread pool. That loop binds a UdpClient and waits for each
' datagram, using ReceiveTimeout as a keepalive window. It drains anything queued behind that
' datagram and passes the last one through StoreLatestData and ProcessLatestData. StopListener and
' Dispose end the loop by cancelling the shared token source and closing the client, after which
' ListenAsync's Finally frees both, clears the listening flag and raises ListenerStopped. Flags,
' counters and the timestamp are Integer or Long fields accessed through Interlocked, so the
' public properties can be read from any thread.
Option Explicit On
Option Infer Off

Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.ExceptionServices
Imports System.Threading
Imports System.Text

Public Class clsUDPListener
    Implements IDisposable

    ' Thread-safe event implementation
    Public Event DataReceived(data As Byte(), remoteEndPoint As IPEndPoint)
    Public Event ErrorOccurred(errorMessage As String, exception As Exception)
    Public Event ListenerStarted()
    Public Event ListenerStopped()
    Public Event KeepaliveTimeout()

    ''' <summary>
    ''' Set by StartListener and awaited for at most 2 seconds by Dispose; a new task and token
    ''' source are created on every successful start.
    ''' </summary>
    Private listenerTask As Task
    Private udpClient As UdpClient
    Private cancellationTokenSource As CancellationTokenSource
    ''' <summary>
    ''' Integer flags (0 or 1) are used instead of Boolean so Interlocked.CompareExchange can test
    ''' and set them in one atomic step.
    ''' </summary>
    Private _isDisposed As Integer = 0
    Private _isListening As Integer = 0
    ''' <summary>
    ''' Starts at construction time, so before the first datagram arrives TimeSinceLastData and
    ''' IsResponsive measure from when the object was created.
    ''' </summary>
    Private _lastDataReceivedTicks As Long = DateTime.Now.Ticks

    ''' <summary>
    ''' Single-slot mailbox holding only the newest unprocessed datagram and its sender; guarded by
    ''' _dataLock and paired with the _newDataAvailable flag.
    ''' </summary>
    Private _latestData As Byte() = Nothing
    Private _latestEndPoint As IPEndPoint = Nothing
    Private ReadOnly _dataLock As New Object()
    ''' <summary>
    ''' Set while ProcessLatestData is delivering events so only one caller drains the mailbox at a
    ''' time.
    ''' </summary>
    Private _isProcessingEvent As Integer = 0
    Private _newDataAvailable As Integer = 0

    ' Statistics tracking
    Private _packetsReceived As Long = 0
    Private _packetsProcessed As Long = 0
    Private _packetsDropped As Long = 0

    ' Public properties
    Public Property UDPListeningPort As Integer = 1001
    Public Property ReceiveTimeout As Integer = 30000
    Public Property EnableLogging As Boolean = False
    Public Property EnableKeepaliveLogging As Boolean = False
    Public ReadOnly Property IsListening As Boolean
        Get
            ' Comparing 0 with 0 never changes the value, so this is an atomic read of the flag.
            Return Interlocked.CompareExchange(_isListening, 0, 0) = 1
        End Get
    End Property

    ' Thread-safe statistic property
    Public ReadOnly Property LastDataReceived As DateTime
        Get
            Return New DateTime(Interlocked.Read(_lastDataReceivedTicks))
        End Get
    End Property

    ' Time since last data received
    Public ReadOnly Property TimeSinceLastData As TimeSpan
        Get
            Dim lastData As DateTime = New DateTime(Interlocked.Read(_lastDataReceivedTicks))
            Return DateTime.Now - lastData
        End Get
    End Property

    Public ReadOnly Property PacketsReceived As Long
        Get
            Return Interlocked.Read(_packetsReceived)
        End Get
    End Property

    Public ReadOnly Property PacketsProcessed As Long
        Get
            Return Interlocked.Read(_packetsProcessed)
        End Get
    End Property

    Public ReadOnly Property PacketsDropped As Long
        Get
            Return Interlocked.Read(_packetsDropped)
        End Get
    End Property

    Public Sub New()
    End Sub
    Public Sub StartListener()
        ' Once disposed, the object cannot be restarted; StopListener, by contrast, silently
        ' returns in that state.
        If Interlocked.CompareExchange(_isDisposed, 0, 0) = 1 Then
            Throw New ObjectDisposedException(GetType(clsUDPListener).Name)
        End If

        ' Claims the listening flag before any other work, so a second concurrent call sees 1 and
        ' returns instead of starting a second task on the same port.
        If Interlocked.CompareExchange(_isListening, 1, 0) = 1 Then
            LogMessage("Listener is already running")
            Return
        End If

        If UDPListeningPort < 1 OrElse UDPListeningPort > 65535 Then
            Dim errorMsg As String = $"Invalid port number: {UDPListeningPort}. Must be between 1 and 65535."
            ' The flag is released before reporting the error so a later call with a corrected
            ' port can start again; the error is reported through the event rather than thrown.
            Interlocked.Exchange(_isListening, 0)
            SafeRaiseErrorOccurred(errorMsg, New ArgumentOutOfRangeException(NameOf(UDPListeningPort)))
            Return
        End If

        Try
            cancellationTokenSource = New CancellationTokenSource()
            ' Returns as soon as the task is queued; binding happens inside ListenAsync, so a port
            ' conflict surfaces later through ErrorOccurred on the background thread, not as an
            ' exception here.
            listenerTask = Task.Run(AddressOf ListenAsync)
            LogMessage($"Starting UDP listener on port {UDPListeningPort}")
        Catch ex As Exception
            Dim errorMsg As String = $"Failed to start UDP listener on port {UDPListeningPort}"
            Interlocked.Exchange(_isListening, 0)
            LogMessage($"{errorMsg}: {ex.Message}")
            SafeRaiseErrorOccurred(errorMsg, ex)
        End Try
    End Sub

    Public Sub StopListener()
        If Interlocked.CompareExchange(_isDisposed, 0, 0) = 1 Then
            Return
        End If

        If Interlocked.CompareExchange(_isListening, 0, 0) = 0 Then
            LogMessage("Listener is not running")
            Return
        End If

        Try
            LogMessage("Stopping UDP listener...")
            ' Cancelling stops the loop between iterations, and closing the client makes a pending
            ' ReceiveAsync fail so the loop exits without waiting out ReceiveTimeout. The
            ' listening flag is cleared later by ListenAsync's Finally, not here.
            cancellationTokenSource?.Cancel()
            udpClient?.Close()
        Catch ex As Exception
            LogMessage($"Error while stopping listener: {ex.Message}")
            SafeRaiseErrorOccurred("Error while stopping listener", ex)
        End Try
    End Sub

    ''' <summary>
    ''' May run twice, once from ListenAsync's Finally and once from Dispose; each field is set to
    ''' Nothing after disposal, so the second pass skips it.
    ''' </summary>
    Private Sub CleanupResources()
        Try
            If udpClient IsNot Nothing Then
                udpClient.Close()
                DirectCast(udpClient, IDisposable).Dispose()
                udpClient = Nothing
            End If
        Catch ex As Exception
            LogMessage($"Error disposing UDP client: {ex.Message}")
        End Try

        Try
            cancellationTokenSource?.Dispose()
            cancellationTokenSource = Nothing
        Catch ex As Exception
            LogMessage($"Error disposing cancellation token: {ex.Message}")
        End Try
    End Sub

    Private Sub LogMessage(message As String)
        If Not EnableLogging Then Return
    End Sub

    ' Store latest data non-blocking
    Private Sub StoreLatestData(data As Byte(), endPoint As IPEndPoint)
        SyncLock _dataLock
            ' If data is being replaced before being processed, for now, nothing else will happen. But this can be debugged if needed
            If _latestData IsNot Nothing AndAlso Interlocked.CompareExchange(_newDataAvailable, 0, 0) = 1 Then
                Interlocked.Increment(_packetsDropped)
                If EnableLogging Then
                    LogMessage($"Dropping packet - newer data arrived (Total dropped: {_packetsDropped})")
                End If
            End If

            ' Store the newest data
            _latestData = data
            _latestEndPoint = endPoint
            ' Raised after both fields are written under the lock, so a processor that sees the
            ' flag also finds the matching data and endpoint.
            Interlocked.Exchange(_newDataAvailable, 1)
        End SyncLock
    End Sub

    ' Process latest data non-blocking, thread safe
    Private Sub ProcessLatestData(token As CancellationToken)
        ' Quickly check if another thread is already processing events
        If Interlocked.CompareExchange(_isProcessingEvent, 1, 0) <> 0 Then
            Return ' Exit immediately if already processing, no reason to block
        End If

        Try
            ' Process available data with a loop to ensure we handle newly arrived data
            While Interlocked.CompareExchange(_newDataAvailable, 0, 1) = 1
                If token.IsCancellationRequested Then Exit While

                Dim dataCopy As Byte() = Nothing
                Dim endPointCopy As IPEndPoint = Nothing

                ' Store all latest data in seperate variables and clear it quickly
                SyncLock _dataLock
                    ' The slot is copied and cleared under the lock, and the handler is then
                    ' called outside it, so a slow subscriber never blocks StoreLatestData.
                    dataCopy = _latestData
                    endPointCopy = _latestEndPoint
                    _latestData = Nothing
                    _latestEndPoint = Nothing
                End SyncLock

                ' Process data outside lock if we have something to process
                If dataCopy IsNot Nothing Then
                    Interlocked.Increment(_packetsProcessed)
                    SafeRaiseDataReceived(dataCopy, endPointCopy)
                End If
            End While
        Finally
            ' Release the processing flag
            Interlocked.Exchange(_isProcessingEvent, 0)
        End Try
    End Sub

    ' Reset the packet statistics
    Public Sub ResetStatistics()
        ' Each counter is reset on its own, so a reader running at the same time may see some
        ' counters already zero and others not.
        Interlocked.Exchange(_packetsReceived, 0)
        Interlocked.Exchange(_packetsProcessed, 0)
        Interlocked.Exchange(_packetsDropped, 0)
    End Sub
#Disable Warning BC42353
    ''' <summary>
    ''' Handlers run synchronously on the caller's thread, which for DataReceived is the receive
    ''' loop, so a slow handler delays reception. Any exception a handler throws is swallowed here
    ''' so it cannot end the loop.
    ''' </summary>
    Private Sub SafeRaiseDataReceived(data As Byte(), remoteEndPoint As IPEndPoint)
        Try
            RaiseEvent DataReceived(data, remoteEndPoint)
        Catch ex As Exception
            LogMessage($"Exception in DataReceived event handler: {ex.Message}")
        End Try
    End Sub

    Private Sub SafeRaiseErrorOccurred(errorMessage As String, exception As Exception)
        Try
            RaiseEvent ErrorOccurred(errorMessage, exception)
        Catch ex As Exception
            LogMessage($"Exception in ErrorOccurred event handler: {ex.Message}")
        End Try
    End Sub

    Private Sub SafeRaiseListenerStarted()
        Try
            RaiseEvent ListenerStarted()
        Catch ex As Exception
            LogMessage($"Exception in ListenerStarted event handler: {ex.Message}")
        End Try
    End Sub

    Private Sub SafeRaiseListenerStopped()
        Try
            RaiseEvent ListenerStopped()
        Catch ex As Exception
            LogMessage($"Exception in ListenerStopped event handler: {ex.Message}")
        End Try
    End Sub

    Private Sub SafeRaiseKeepaliveTimeout()
        Try
            RaiseEvent KeepaliveTimeout()
        Catch ex As Exception
            LogMessage($"Exception in KeepaliveTimeout event handler: {ex.Message}")
        End Try
    End Sub
#Enable Warning BC42353
    ' Helper method to check if the UDP traffic is responsive
    Public Function IsResponsive(Optional maxSilentTime As TimeSpan = Nothing) As Boolean
        ' TimeSpan has no null, and Nothing means TimeSpan.Zero, so an explicit zero is also
        ' replaced: IsResponsive(TimeSpan.Zero) checks against 10 minutes.
        If maxSilentTime = Nothing Then
            maxSilentTime = TimeSpan.FromMinutes(10)
        End If

        ' False whenever the listener is stopped, however recent the last packet; while listening,
        ' with a 10-minute limit and the last packet 9 minutes ago, the result is True.
        Return IsListening AndAlso TimeSinceLastData <= maxSilentTime
    End Function

    ' Get listener status for monitoring
    Public Function GetStatus() As String
        Dim sb As New StringBuilder()
        sb.AppendLine($"Listening: {IsListening}")
        sb.AppendLine($"Port: {UDPListeningPort}")
        sb.AppendLine($"Timeout: {ReceiveTimeout}ms")
        ' LastDataReceived is local time from DateTime.Now, formatted to whole seconds.
        sb.AppendLine($"Last Data: {LastDataReceived:yyyy-MM-dd HH:mm:ss}")
        sb.AppendLine($"Time Since Last Data: {TimeSinceLastData}")
        Return sb.ToString()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only the first call gets past this exchange, so repeated Dispose calls, including
        ' concurrent ones, do nothing.
        If Interlocked.CompareExchange(_isDisposed, 1, 0) = 0 Then
            If disposing Then
                Try
                    cancellationTokenSource?.Cancel()
                    udpClient?.Close()
                Catch ex As Exception
                    LogMessage($"Error while stopping listener: {ex.Message}")
                End Try

                ' Wait for task 2s
                Try
                    ' Waits up to 2 seconds for the loop's Finally to run; if the task is still
                    ' running after that, CleanupResources here may run alongside it.
                    listenerTask?.Wait(TimeSpan.FromSeconds(2))
                Catch ex As AggregateException
                    LogMessage($"Task completed with exception during dispose: {ex.InnerException?.Message}")
                End Try

                ' Clean up resources
                CleanupResources()
            End If
        End If
    End Sub

    Private Async Function ListenAsync() As Task
        ' The token is captured once, so each run of the loop is bound to the token source created
        ' by the StartListener call that launched it.
        Dim token = cancellationTokenSource.Token

        Try
            ' Initialize UDP client
            udpClient = New UdpClient(UDPListeningPort)
            Interlocked.Exchange(_isListening, 1)
            SafeRaiseListenerStarted()
            LogMessage($"UDP listener started successfully on port {UDPListeningPort}")

            Dim receiveTask As Task(Of UdpReceiveResult) = Nothing

            While Not token.IsCancellationRequested
                Try
                    ' Start a new receive operation if we have no pending task
                    If receiveTask Is Nothing Then
                        ' A receive left pending by a keepalive timeout is kept and awaited again
                        ' rather than replaced, so no datagram is lost to an abandoned
                        ' ReceiveAsync.
                        receiveTask = udpClient.ReceiveAsync()
                    End If

                    ' Wait for either a result or timeout
                    If Await Task.WhenAny(receiveTask, Task.Delay(ReceiveTimeout, token)) Is receiveTask Then
                        ' Successfully got a result
                        Dim receiveResult = Await receiveTask
                        receiveTask = Nothing  ' Clear the task so we can start a new one

                        ' Zero-length datagrams are discarded without updating the timestamp or
                        ' any counter.
                        If Not receiveResult.Buffer Is Nothing AndAlso receiveResult.Buffer.Length > 0 Then
                            ' Update last data received timestamp atomically
                            Interlocked.Exchange(_lastDataReceivedTicks, DateTime.Now.Ticks)

                            ' Use interlocked to increment the packet counter atomically
                            Interlocked.Increment(_packetsReceived)

                            Dim latestBuffer = receiveResult.Buffer
                            Dim latestRemoteEndPoint = receiveResult.RemoteEndPoint

                            ' Try to get the next packet if available
                            Dim drainCount As Integer = 0
                            ' Reads everything already queued on the socket and keeps only the
                            ' last one. For example, if three datagrams are waiting, ReceiveAsync
                            ' takes the first and two are drained here, so PacketsReceived rises
                            ' by 3, PacketsDropped by 2, and only the third is delivered.
                            While udpClient.Available > 0 AndAlso Not token.IsCancellationRequested
                                Try
                                    ' Receive writes the sender of this datagram into
                                    ' latestRemoteEndPoint through its ByRef parameter, so the
                                    ' endpoint stays paired with latestBuffer.
                                    Dim nextBuffer = udpClient.Receive(latestRemoteEndPoint)
                                    If nextBuffer IsNot Nothing AndAlso nextBuffer.Length > 0 Then
                                        latestBuffer = nextBuffer
                                        drainCount += 1
                                        ' Count this too as a packet received but dropped
                                        Interlocked.Increment(_packetsReceived)
                                        ' Lets also keep track of the packets that are dropped for whatever reason
                                        Interlocked.Increment(_packetsDropped)
                                    End If
                                Catch ex As SocketException
                                    Exit While ' Most likely no more packets.
                                End Try
                            End While
                            ' Only process if we're not shutting down
                            If Not token.IsCancellationRequested Then
                                ' Store data but only process if no other thread is processing
                                StoreLatestData(latestBuffer, latestRemoteEndPoint)
                                ProcessLatestData(token)
                            End If
                        End If
                    Else
                        ' Timeout occurred, but don't dispose socket or stop listener
                        SafeRaiseKeepaliveTimeout()
                        If EnableKeepaliveLogging Then
                            LogMessage($"Keepalive check - no data received in last {ReceiveTimeout}ms, continuing to listen...")
                        End If
                    End If
                Catch ex As OperationCanceledException
                    LogMessage("UDP listener cancelled")
                    Exit While
                Catch ex As SocketException When ex.SocketErrorCode = SocketError.Interrupted OrElse
                                               ex.SocketErrorCode = SocketError.OperationAborted
                    LogMessage("UDP socket was closed")
                    Exit While
                Catch ex As ObjectDisposedException
                    LogMessage("UDP client was disposed")
                    Exit While
                Catch ex As Exception
                    ' Clearing the task forces a fresh ReceiveAsync, and the 100 ms pause below
                    ' throttles a repeating error to about ten reports per second.
                    receiveTask = Nothing ' Make sure we clear the task on errors
                    LogMessage($"Error receiving UDP data: {ex.Message}")
                    SafeRaiseErrorOccurred("Error receiving UDP data", ex)

                    If token.IsCancellationRequested Then Exit While
                End Try

                ' Runs after every delivered packet or error, pausing 100 ms before the next
                ' receive; datagrams arriving during the pause queue on the socket and are
                ' coalesced by the next drain. A cancellation during the pause throws
                ' OperationCanceledException to the outer handler.
                If receiveTask Is Nothing AndAlso Not token.IsCancellationRequested Then
                    Await Task.Delay(100, token)
                End If
            End While
        Catch ex As SocketException When ex.SocketErrorCode = SocketError.AddressAlreadyInUse
            Dim errorMsg = $"Port {UDPListeningPort} is already in use by another application"
            LogMessage(errorMsg)
            SafeRaiseErrorOccurred(errorMsg, ex)
        Catch ex As OperationCanceledException
            LogMessage("UDP listener cancelled")
        Catch ex As Exception
            Dim errorMsg = $"Failed to initialize UDP listener on port {UDPListeningPort}"
            LogMessage($"{errorMsg}: {ex.Message}")
            SafeRaiseErrorOccurred(errorMsg, ex)
        Finally
            ' Runs on every exit path, including a failed bind, so the socket is released,
            ' IsListening becomes False and ListenerStopped is raised even when ListenerStarted
            ' never was.
            CleanupResources()
            Interlocked.Exchange(_isListening, 0)
            LogMessage("UDP listener stopped")
            SafeRaiseListenerStopped()
        End Try
    End Function
End Class
