Imports System.Timers
Imports WebSocketSharp

''' <summary>
''' Wraps one websocket-sharp WebSocket at a time. ConnectClient builds and connects it, incoming
''' text is passed on as UTF-8 bytes through DataReceived, and a 10-second timer checks that the
''' link is alive and queues reconnects on the thread pool. Status and error text are reported
''' through StatusMessage rather than thrown.
''' </summary>
Public Class WebSocketClient
#Region "EventDefs"
    Public Delegate Sub StatusMessageEventHandler( _
ByVal sMessage As String, _
ByVal IsError As Boolean)
    Public Delegate Sub DataReceivedEventHandler(ByVal bMessage() As Byte)
#End Region

#Region "variables"

#Region "constants"

#End Region

#Region "Private objects"
    ''' <summary>
    ''' Raises Elapsed on a thread-pool thread every 10 s while enabled. It is enabled after a
    ''' failed connect or when the socket opens, and disabled by CloseClient.
    ''' </summary>
    Private WithEvents tmrConnectionCheck As New System.Timers.Timer
    Private socket As WebSocket
#End Region

#Region "public vars when defined outside this class"
    Public URL As String = String.Empty
#End Region

#Region "private vars"
    ''' <summary>
    ''' Left as Nothing, this is DateTime.MinValue. Until the first message arrives, every check
    ''' that finds the socket alive will therefore ping.
    ''' </summary>
    Private dtLastMessageReceived As DateTime = Nothing
    ''' <summary>
    ''' Reconnect guard: 0 means idle and 1 means a reconnect is running. It is an Integer so
    ''' Interlocked can swap it atomically.
    ''' </summary>
    Private iReconnecting As Integer = 0
    ''' <summary>
    ''' Sent once when the socket opens, if it is not empty.
    ''' </summary>
    Public onConnectMessage As String = String.Empty
#End Region
#End Region

#Region "Event defs"
    Public Event StatusMessage As StatusMessageEventHandler
    Public Event DataReceived As DataReceivedEventHandler
#End Region

#Region "public functions"
    ''' <summary>
    ''' The timer starts disabled, so no checks run before the first ConnectClient.
    ''' </summary>
    Public Sub New()
        tmrConnectionCheck.Interval = 10000
        tmrConnectionCheck.Enabled = False
    End Sub
    Public Sub ConnectClient()
        Dim bErr As Boolean = False
        Dim sErr As String = String.Empty
        ' Any previous socket is closed first. If that throws, the error is reported and no new
        ' socket is built.
        If socket IsNot Nothing Then
            Try
                socket.Close()
            Catch ex As Exception
                If ex.Message IsNot Nothing Then
                    sErr = ex.Message
                End If
                bErr = True
            End Try
        End If
        If bErr Then
            RaiseEvent StatusMessage(sErr, True)
            Exit Sub
        End If

        Try
            ' If the constructor throws, for example on a URL the library rejects, the error is
            ' reported and socket still holds the old, closed instance.
            socket = New WebSocket(URL)
        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                sErr = ex.Message
            End If
            bErr = True
        End Try
        If bErr Then
            RaiseEvent StatusMessage(sErr, True)
            Exit Sub
        End If
        ' Handlers are attached here because a fresh instance is built on every connect.
        AddHandler socket.OnMessage, AddressOf OnMessage
        ' OnOpen takes no arguments, so a lambda adapts it to the event's sender/args signature.
        AddHandler socket.OnOpen, Sub() OnOpen()
        AddHandler socket.OnClose, AddressOf OnClose
        ' These ServicePointManager settings are process-wide and are applied before Connect.
        System.Net.ServicePointManager.Expect100Continue = True
        System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12 Or Net.SecurityProtocolType.Tls11 Or Net.SecurityProtocolType.Tls
        socket.Connect()
        ' After a failed connect the timer is turned on, so the next tick sees a dead socket and
        ' queues Reconnect.
        If Not socket.IsAlive Then
            RaiseEvent StatusMessage("WebSocket connection failed", True)
            tmrConnectionCheck.Enabled = True
            Exit Sub
        End If
        RaiseEvent StatusMessage("Connected to WebSocket", False)
        Try
            Threading.ThreadPool.QueueUserWorkItem(AddressOf ReceiveLoop)
        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                sErr = ex.Message
            End If
            bErr = True
        End Try

        If bErr Then
            RaiseEvent StatusMessage(sErr, True)
        End If


    End Sub

    ''' <summary>
    ''' The timer is stopped before the socket is closed, so a tick cannot start a reconnect right
    ''' after the close.
    ''' </summary>
    Public Sub CloseClient()
        Dim bErr As Boolean = False
        Dim sErr As String = String.Empty
        Try
            tmrConnectionCheck.Enabled = False
        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                sErr = ex.Message
            End If
            bErr = True
        End Try
        If bErr Then
            RaiseEvent StatusMessage(sErr, True)
            Exit Sub
        End If
        If socket IsNot Nothing Then
            socket.Close()
        End If
    End Sub
    ''' <summary>
    ''' A Nothing socket or a failed send lands in the Catch and is reported as an error status
    ''' instead of being thrown.
    ''' </summary>
    Public Sub Send(ByVal message As String)
        Try
            socket.Send(message)
        Catch ex As Exception
            RaiseEvent StatusMessage(If(ex.Message, String.Empty), True)
        End Try
    End Sub
#End Region

#Region "private functs"

#Region "client events"
    ''' <summary>
    ''' Runs when the socket opens. The greeting goes out first, then liveness checks start.
    ''' </summary>
    Private Sub OnOpen()
        Dim bErr As Boolean = False
        Dim sErr As String = String.Empty
        If Not String.IsNullOrEmpty(onConnectMessage) Then
            Send(onConnectMessage)
        End If
        Try
            tmrConnectionCheck.Enabled = True
        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                sErr = ex.Message
            End If
            bErr = True
        End Try
        If bErr Then
            RaiseEvent StatusMessage(sErr, True)
        End If

    End Sub


    Private Sub OnMessage(ByVal sender As Object, ByVal e As MessageEventArgs)
        'for ansi code strings the content returned in Data is the string
        Dim bytMsg() As Byte = Nothing
        If e.Data IsNot Nothing Then
            If Not String.IsNullOrEmpty(e.Data) Then
                Try
                    ' Text is re-encoded as UTF-8 so subscribers always get bytes. Null or empty
                    ' data is dropped before this point.
                    bytMsg = Text.Encoding.UTF8.GetBytes(e.Data)
                    If bytMsg Is Nothing Then
                        Exit Sub
                    End If
                    If bytMsg.Length < 1 Then
                        Exit Sub
                    End If
                    RaiseEvent DataReceived(bytMsg)
                    ' The timestamp is set only after DataReceived returns. If a subscriber
                    ' throws, the Catch discards the exception and the timestamp keeps its old
                    ' value.
                    dtLastMessageReceived = Now
                Catch ex As Exception
                    bytMsg = Nothing
                End Try
            End If
        End If
    End Sub

    Private Sub OnClose(ByVal sender As Object, ByVal e As CloseEventArgs)
    End Sub
#End Region

#Region "reconnect"
    ''' <summary>
    ''' Called on every timer tick. A dead socket queues Reconnect at once. A live socket that has
    ''' been quiet for at least 10 s is pinged, and a failed ping also queues Reconnect. For
    ''' example, with the last message at 12:00:00, a tick at 12:00:08 does nothing and a tick at
    ''' 12:00:11 pings.
    ''' </summary>
    Private Sub TestAndReconnect()
        Dim bErr As Boolean = False
        Dim sErr As String = String.Empty
        If Not socket.IsAlive Then
            RaiseEvent StatusMessage("WebSocket connection is closed. Reconnecting...", True)
            Try
                ' Reconnect runs on the thread pool so the timer thread does not block inside
                ' ConnectClient.
                Threading.ThreadPool.QueueUserWorkItem(AddressOf Reconnect)
            Catch ex As Exception
                If ex.Message IsNot Nothing Then
                    sErr = ex.Message
                End If
                bErr = True
            End Try
            If bErr Then
                RaiseEvent StatusMessage(sErr, True)
                Exit Sub
            End If
        Else
            If Now >= dtLastMessageReceived.AddSeconds(10) Then
                If Not socket.Ping() Then
                    RaiseEvent StatusMessage("WebSocket server Ping returned FALSE. Reconnecting.", True)
                    Try
                        Threading.ThreadPool.QueueUserWorkItem(AddressOf Reconnect)
                    Catch ex As Exception
                        If ex.Message IsNot Nothing Then
                            sErr = ex.Message
                        End If
                        bErr = True
                    End Try
                End If

                If bErr Then
                    RaiseEvent StatusMessage(sErr, True)
                    Exit Sub
                End If
            End If
        End If
    End Sub
#End Region

#Region "unsed"
    Private Sub ReceiveLoop(ByVal state As Object)

    End Sub

    Private Sub Reconnect(ByVal state As Object)
        ' Overlapping ticks can queue several Reconnects. Only the one that swaps 0 to 1 runs
        ' ConnectClient; the rest return at once.
        If Threading.Interlocked.CompareExchange(iReconnecting, 1, 0) <> 0 Then
            Exit Sub
        End If
        Try
            ConnectClient()
        Finally
            ' The flag is reset in Finally so that an exception in ConnectClient does not block
            ' later reconnects.
            Threading.Interlocked.Exchange(iReconnecting, 0)
        End Try
    End Sub
#End Region

#End Region

#Region "events"

    Private Sub tmrConnectionCheck_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmrConnectionCheck.Elapsed
        TestAndReconnect()
    End Sub

#End Region

End Class
