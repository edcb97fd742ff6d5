''' <summary>
''' The websocket source of ucExternalData. It is built on WebSocketClient, which holds the
''' websocket-sharp socket, sends, and reconnects from its connection-check timer; this class gives
''' it the awaitable calls and the events that ucExternalData handles. Messages arrive as text.
''' </summary>
Public Class RobustWebSocketClient
    Implements IDisposable

    Private WithEvents myClient As New WebSocketClient
    Private ReadOnly myTimeoutMS As Integer
    Private bOpen As Boolean = False

    Public Event Connected(ByVal sender As Object, ByVal e As EventArgs)
    Public Event Disconnected(ByVal sender As Object, ByVal e As EventArgs)
    Public Event ErrorOccurred(ByVal sender As Object, ByVal e As Exception)
    Public Event MessageReceived(ByVal sender As Object, ByVal message As String)

    ''' <summary>
    ''' sOnConnectMessage is sent on every open (Nothing sends none); iTimeoutMS bounds the wait of
    ''' ConnectAsync.
    ''' </summary>
    Public Sub New(ByVal serverUri As Uri, ByVal sOnConnectMessage As String, ByVal iTimeoutMS As Integer)
        myClient.URL = serverUri.ToString
        myClient.onConnectMessage = sOnConnectMessage
        myTimeoutMS = iTimeoutMS
    End Sub

    Public Async Function ConnectAsync() As Task
        Dim tConnect As Task = Task.Run(Sub() myClient.ConnectClient())
        If Await Task.WhenAny(tConnect, Task.Delay(myTimeoutMS)) IsNot tConnect Then
            RaiseEvent ErrorOccurred(Me, New TimeoutException("No answer from [" & myClient.URL & "] within " & myTimeoutMS.ToString & " ms"))
        ElseIf Not bOpen Then
            RaiseEvent ErrorOccurred(Me, New Net.WebException("Could not connect to [" & myClient.URL & "]"))
        End If
    End Function

    Public Async Function CloseAsync() As Task
        Await Task.Run(Sub() myClient.CloseClient())
    End Function

    Public Async Function SendMessageAsync(ByVal message As String) As Task
        Await Task.Run(Sub() myClient.Send(message))
    End Function

    Private Sub myClient_Opened() Handles myClient.Opened
        bOpen = True
        RaiseEvent Connected(Me, EventArgs.Empty)
    End Sub

    Private Sub myClient_Closed() Handles myClient.Closed
        If bOpen Then
            bOpen = False
            RaiseEvent Disconnected(Me, EventArgs.Empty)
        End If
    End Sub

    Private Sub myClient_StatusMessage(ByVal sMessage As String, ByVal IsError As Boolean) Handles myClient.StatusMessage
        If IsError Then RaiseEvent ErrorOccurred(Me, New Exception(sMessage))
    End Sub

    Private Sub myClient_DataReceived(ByVal bMessage() As Byte) Handles myClient.DataReceived
        RaiseEvent MessageReceived(Me, Text.Encoding.UTF8.GetString(bMessage))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If bOpen Then myClient.CloseClient()
    End Sub
End Class
