' Wraps a WebSocketSharp connection to one URL and turns its callbacks into events: text messages
' become UTF-8 byte arrays, and errors and progress become StatusMessage. ConnectClient replaces
' any existing socket, wires the handlers and connects synchronously. OnOpen sends the optional
' greeting and starts a 10-second check timer. On each tick, TestAndReconnect reconnects on a
' thread-pool thread when the socket is dead, or when a ping fails after 10 seconds without a
' message; an interlocked flag lets only one reconnect run at a time. CloseClient stops the timer
' before closing so that the check does not reopen the connection.
Imports WebSocketSharp
Imports System.Threading
Imports System.Text
Imports System.Net
Public Class WebSocketClient
    Public URL As String = String.Empty
    ''' <summary>
    ''' Each ConnectClient call replaces this socket, and it stays Nothing until the first call
    ''' creates it, so Send before then fails and reports an error.
    ''' </summary>
    Private socket As WebSocket
    ''' <summary>
    ''' This flag is 1 while a Reconnect call is running and 0 otherwise, and it is changed only
    ''' through Interlocked, so overlapping timer ticks cannot start two connects at once.
    ''' </summary>
    Private iReconnecting As Integer = 0
    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on a thread-pool thread and, with its default AutoReset,
    ''' repeats every interval, so the checks run off the caller's thread.
    ''' </summary>
    Dim WithEvents tmrConnectionCheck As Timers.Timer
    Public Event StatusMessage(ByVal sMessage As String, ByVal IsError As Boolean)
    Public Event DataReceived(ByVal bMessage() As Byte)
    Public Event Opened()
    Public Event Closed()
    ''' <summary>
    ''' Nothing for a Date is its minimum value, so before the first message the 10-second silence
    ''' test in TestAndReconnect is always met and every tick pings.
    ''' </summary>
    Private dtLastMessageReceived As Date = Nothing
    ''' <summary>
    ''' This text is sent right after each open, including reopens made by Reconnect; when it is
    ''' empty, nothing is sent.
    ''' </summary>
    Public onConnectMessage As String = String.Empty

    Public Sub New()
        tmrConnectionCheck = New Timers.Timer()
        ' The interval is 10000 ms, which is 10 seconds. The timer stays off until OnOpen, or a
        ' refused connect, enables it.
        tmrConnectionCheck.Interval = 10000
        tmrConnectionCheck.Enabled = False
    End Sub

    ''' <summary>
    ''' When a step fails, StatusMessage is raised with IsError True and the method stops there; a
    ''' failed close leaves the old socket in place and no new one is made.
    ''' </summary>
    Public Sub ConnectClient()
        Dim ErrorOccured As Boolean = False
        Dim ErrMsg As String = String.Empty
        If Not socket Is Nothing Then
            Try
                socket.Close()
            Catch ex As Exception
                If ex.Message IsNot Nothing Then
                    ErrMsg = ex.Message
                End If
                ErrorOccured = True
            End Try
        End If

        If ErrorOccured Then
            RaiseEvent StatusMessage(ErrMsg, True)
            Exit Sub
        End If

        ' If the library rejects URL, the constructor throws here and the message is reported.
        Try
            socket = New WebSocket(URL)
        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                ErrMsg = ex.Message
            End If
            ErrorOccured = True
        End Try

        If ErrorOccured Then
            RaiseEvent StatusMessage(ErrMsg, True)
            Exit Sub
        End If

        ' The handlers are wired before Connect so that OnOpen, which sends the greeting and
        ' starts the timer, runs for this connection.
        AddHandler socket.OnMessage, New EventHandler(Of MessageEventArgs)(AddressOf OnMessage)
        AddHandler socket.OnOpen, AddressOf OnOpen
        AddHandler socket.OnClose, New EventHandler(Of CloseEventArgs)(AddressOf OnClose)
        AddHandler socket.OnError, New EventHandler(Of ErrorEventArgs)(AddressOf OnError)

        ' ServicePointManager settings apply to the whole process, not only this socket. The
        ' certificate callback accepts a server certificate only when there are no SSL policy
        ' errors.
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12 Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls
        ServicePointManager.ServerCertificateValidationCallback = Function(sender As Object, certificate As System.Security.Cryptography.X509Certificates.X509Certificate, chain As System.Security.Cryptography.X509Certificates.X509Chain, sslPolicyErrors As System.Net.Security.SslPolicyErrors) sslPolicyErrors = System.Net.Security.SslPolicyErrors.None
        Try
            ' Connect blocks until the handshake ends, so once it returns, ReadyState shows
            ' whether the socket opened.
            socket.Connect()
        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                ErrMsg = ex.Message
            End If
            ErrorOccured = True
        End Try

        If ErrorOccured Then
            RaiseEvent StatusMessage(ErrMsg, True)
            Exit Sub
        End If
        ' A refused connect does not throw; the connection check then retries it.
        If socket.ReadyState <> WebSocketState.Open Then
            RaiseEvent StatusMessage("WebSocket connection failed", True)
            tmrConnectionCheck.Enabled = True
            Exit Sub
        End If
        RaiseEvent StatusMessage("Connected to WebSocket", False)

        Try
            ThreadPool.QueueUserWorkItem(New WaitCallback(AddressOf ReceiveLoop))
        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                ErrMsg = ex.Message
            End If
            ErrorOccured = True
        End Try
        If ErrorOccured Then
            RaiseEvent StatusMessage(ErrMsg, True)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' The connection check is stopped first; otherwise a later tick would find the closed socket
    ''' dead and reconnect it.
    ''' </summary>
    Public Sub CloseClient()
        Dim ErrorOccured As Boolean = False
        Dim ErrMsg As String = String.Empty

        Try
            tmrConnectionCheck.Enabled = False
        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                ErrMsg = ex.Message
            End If
            ErrorOccured = True
        End Try

        If ErrorOccured Then
            RaiseEvent StatusMessage(ErrMsg, True)
            Exit Sub
        End If

        ' There is nothing to close until ConnectClient has created a socket.
        If socket IsNot Nothing Then socket.Close()


    End Sub

    ''' <summary>
    ''' Any failure, including having no socket yet, is reported through StatusMessage with IsError
    ''' True instead of being thrown to the caller.
    ''' </summary>
    Public Sub Send(ByVal message As String)
        Try
            socket.Send(message)
        Catch ex As Exception
            If ex IsNot Nothing Then
                If ex.Message IsNot Nothing Then
                    Dim ErrMsg As String = ex.Message
                    RaiseEvent StatusMessage(ErrMsg, True)
                End If
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The greeting goes out before Opened is raised, so Opened listeners see a connection that has
    ''' already sent it. A failed greeting is reported but does not stop the timer start.
    ''' </summary>
    Private Sub OnOpen()
        Dim ErrorOccured As Boolean = False
        Dim ErrMsg As String = String.Empty
        If Not String.IsNullOrEmpty(onConnectMessage) Then
            Send(onConnectMessage)
        End If

        Try
            tmrConnectionCheck.Enabled = True
        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                ErrMsg = ex.Message
            End If
            ErrorOccured = True
        End Try

        If ErrorOccured Then
            RaiseEvent StatusMessage(ErrMsg, True)
            Exit Sub
        End If
        RaiseEvent Opened()

    End Sub

    ''' <summary>
    ''' Only non-empty text is passed on, as its UTF-8 bytes, so "AB" becomes {65, 66}. The receive
    ''' time is stamped only after the DataReceived handlers return, and if a handler throws, the
    ''' exception is swallowed and the stamp is skipped.
    ''' </summary>
    Private Sub OnMessage(ByVal sender As Object, ByVal e As MessageEventArgs)
        If e.Data IsNot Nothing Then
            If Not String.IsNullOrEmpty(e.Data) Then
                Dim bytMsg() As Byte = Nothing
                Try
                    bytMsg = Encoding.UTF8.GetBytes(e.Data)
                    If bytMsg Is Nothing Then Exit Sub
                    If bytMsg.Length < 1 Then Exit Sub
                    RaiseEvent DataReceived(bytMsg)
                    dtLastMessageReceived = Now()
                Catch ex As Exception
                    bytMsg = Nothing
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Closed is raised for every close the socket reports, including closes requested through
    ''' CloseClient.
    ''' </summary>
    Private Sub OnClose(ByVal sender As Object, ByVal e As CloseEventArgs)
        RaiseEvent Closed()
    End Sub

    Private Sub OnError(ByVal sender As Object, ByVal e As ErrorEventArgs)
        If e IsNot Nothing AndAlso e.Message IsNot Nothing Then
            Dim ErrMsg As String = e.Message
            RaiseEvent StatusMessage(ErrMsg, True)
        End If
    End Sub

    ''' <summary>
    ''' Runs on every timer tick. A dead socket is reconnected at once, and a live one is pinged
    ''' only after 10 seconds of silence. For example, with the last message at second 3, the tick
    ''' at 10 is before the limit of 13 and does nothing, while the tick at 20 pings. Reconnect is
    ''' queued so the blocking Connect does not hold the timer thread.
    ''' </summary>
    Private Sub TestAndReconnect()
        Dim ErrorOccured As Boolean = False
        Dim ErrMsg As String = String.Empty
        If Not socket.IsAlive Then
            RaiseEvent StatusMessage("WebSocket connection is closed. Reconnecting...", True)
            Try
                ThreadPool.QueueUserWorkItem(New WaitCallback(AddressOf Reconnect))
            Catch ex As Exception
                If ex.Message IsNot Nothing Then
                    ErrMsg = ex.Message
                End If
                ErrorOccured = True
            End Try
            If ErrorOccured Then
                RaiseEvent StatusMessage(ErrMsg, True)
                Exit Sub
            End If
        Else
            If Now() >= dtLastMessageReceived.AddSeconds(10) Then
                If Not socket.Ping() Then
                    RaiseEvent StatusMessage("WebSocket server Ping returned FALSE. Reconnecting.", True)
                    Try
                        ThreadPool.QueueUserWorkItem(New WaitCallback(AddressOf Reconnect))
                    Catch ex As Exception
                        If ex.Message IsNot Nothing Then
                            ErrMsg = ex.Message
                        End If
                        ErrorOccured = True
                    End Try
                    If ErrorOccured Then
                        RaiseEvent StatusMessage(ErrMsg, True)
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub ReceiveLoop(ByVal state As Object)

    End Sub

    ''' <summary>
    ''' CompareExchange sets the flag from 0 to 1 and returns the old value; a non-zero result means
    ''' another Reconnect is running, so this one quits. Finally clears the flag even when
    ''' ConnectClient throws.
    ''' </summary>
    Private Sub Reconnect(ByVal state As Object)
        If Interlocked.CompareExchange(iReconnecting, 1, 0) <> 0 Then Exit Sub
        Try
            ConnectClient()
        Finally
            Interlocked.Exchange(iReconnecting, 0)
        End Try
    End Sub

    Private Sub tmrConnectionCheck_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmrConnectionCheck.Elapsed
        TestAndReconnect()
    End Sub
End Class
