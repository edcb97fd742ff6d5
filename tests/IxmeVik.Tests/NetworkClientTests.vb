Imports System.Threading

Public Class NetworkClientTests

    ''' <summary>
    ''' Binding port 0 lets the system pick an unused loopback port; it is read and released so that
    ''' a test can bind it again.
    ''' </summary>
    Private Shared Function FreePort() As Integer
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Dim iPort As Integer = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
        Return iPort
    End Function

    ' Waits as a form's thread does: the replies and the server's events come through its messages.
    Private Shared Sub Pump(tk As Task)
        Dim t0 As Date = Now
        ' Gives up after 10 s whether or not the task finished.
        While Not tk.IsCompleted AndAlso (Now - t0).TotalSeconds < 10
            Application.DoEvents()
            Thread.Sleep(10)
        End While
    End Sub
    Private Shared Function Pumped(Of T)(tk As Task(Of T)) As T
        Pump(tk)
        ' Asserting completion first turns a timeout into a failure instead of blocking on Result
        ' while this thread's messages, which the task needs, go unpumped.
        Assert.True(tk.IsCompleted)
        Return tk.Result
    End Function

    <Fact>
    Public Sub ExternalControlClientRequestsAndPlaysOnTheServer()
        Dim sMedia As String = Path.Combine(Path.GetTempPath(), "media_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(sMedia)
        Using bmp As New Bitmap(2, 2)
            bmp.Save(Path.Combine(sMedia, "clip.png"), Imaging.ImageFormat.Png)
        End Using
        Dim zone As New clsDisplaySurface
        zone.DisplayName = "Zone A"
        Displays = {zone}

        Dim played As ucExternalCntrl_TCP.clsRemoteClipOption = Nothing
        Dim stopped As ucExternalCntrl_TCP.clsRemoteClipOption = Nothing
        ' Replies come back through this thread's messages, as on the program's one UI thread.
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Using server As New ucExternalCntrl_TCP
            ' Reading Handle creates the control's window without putting it on a form, so the
            ' server has a window on this thread to send its replies and events through.
            Dim h As IntPtr = server.Handle
            AddHandler server.PlayVideoCommand, Sub(c) played = c
            AddHandler server.StopVideoCommand, Sub(c) stopped = c
            server.MediaDir = sMedia
            ' The port must be set before Control_StartServer, which listens on it.
            server.TCPPort = FreePort()
            server.Control_StartServer()
            Try
                Dim client As New clsExternalControlClient
                client.PrimaryRemoteIPAddress = "127.0.0.1"
                client.RemotePort = server.TCPPort
                Dim lstSurfaces As New List(Of String), lstClips As New List(Of String)
                Assert.True(Pumped(client.RequestSurfacesAsync(lstSurfaces)))
                Assert.Equal({"Zone A"}, lstSurfaces)
                Assert.True(Pumped(client.RequestClipsAsync(lstClips)))
                ' Only the clip's file name comes back, not the folder it sits in.
                Assert.Equal({"clip.png"}, lstClips)

                Dim rco As New ucExternalCntrl_TCP.clsRemoteClipOption
                rco.FilePath = "clip.png"
                rco.sTargetSurfaceName = "Zone A"
                ' Play and stop both go over this one open connection, which is closed before the
                ' wait for the server's events.
                Assert.True(client.OpenConnection(1))
                Assert.True(client.PlayVideoOrImage(rco))
                Assert.True(client.StopVideoOrImage(rco))
                client.CloseConnection()
                Dim t0 As Date = Now
                ' The events reach the handlers only while messages are pumped; the loop ends once
                ' both have arrived or after 5 s.
                While (played Is Nothing OrElse stopped Is Nothing) AndAlso (Now - t0).TotalSeconds < 5
                    Application.DoEvents()
                    Thread.Sleep(10)
                End While
            Finally
                server.Control_StopServer()
            End Try
        End Using
        Assert.EndsWith("clip.png", played.FilePath)
        Assert.Equal("Zone A", played.sTargetSurfaceName)
        ' The stop's surface name is compared without case.
        Assert.Equal("Zone A", stopped.sTargetSurfaceName, ignoreCase:=True)
    End Sub

    <Fact>
    Public Sub ExternalControlClientWithoutServerFails()
        Dim client As New clsExternalControlClient
        client.PrimaryRemoteIPAddress = "127.0.0.1"
        client.RemotePort = FreePort()
        ' With nothing listening on the released port, both the direct connection and the async
        ' request report False.
        Assert.False(client.OpenConnection(1))
        Assert.False(Pumped(client.RequestSurfacesAsync(New List(Of String))))
    End Sub

    Private Class EchoBehavior
        Inherits WebSocketSharp.Server.WebSocketBehavior
        Protected Overrides Sub OnMessage(e As WebSocketSharp.MessageEventArgs)
            ' The "echo:" prefix lets the test tell the reply from its own message.
            Send("echo:" & e.Data)
        End Sub
    End Class

    <Fact>
    Public Sub RobustWebSocketClientSendsReceivesAndSeesTheDisconnect()
        Dim iPort As Integer = FreePort()
        Dim server As New WebSocketSharp.Server.WebSocketServer("ws://127.0.0.1:" & iPort.ToString)
        server.AddWebSocketService(Of EchoBehavior)("/data")
        server.Start()
        Dim connected As New ManualResetEventSlim, disconnected As New ManualResetEventSlim, received As New ManualResetEventSlim
        Dim sMessage As String = Nothing
        Dim ws As New RobustWebSocketClient(New Uri("ws://127.0.0.1:" & iPort.ToString & "/data"), Nothing, 5000)
        AddHandler ws.Connected, Sub(s, e) connected.Set()
        AddHandler ws.Disconnected, Sub(s, e) disconnected.Set()
        AddHandler ws.MessageReceived, Sub(s, m)
                                           sMessage = m
                                           received.Set()
                                       End Sub
        ' ConnectAsync finishing does not prove the Connected event has fired, so the event is
        ' waited for on its own.
        Pump(ws.ConnectAsync())
        Assert.True(connected.Wait(5000))
        Pump(ws.SendMessageAsync("hello"))
        Assert.True(received.Wait(5000))
        Assert.Equal("echo:hello", sMessage)
        ' Stopping the server closes the socket from its side, which must raise Disconnected.
        server.Stop()
        Assert.True(disconnected.Wait(5000))
        Pump(ws.CloseAsync())
    End Sub

    <Fact>
    Public Sub RobustWebSocketClientWithoutServerReportsAnError()
        Dim errors As New List(Of Exception)
        Dim bConnected As Boolean = False
        Dim ws As New RobustWebSocketClient(New Uri("ws://127.0.0.1:" & FreePort().ToString & "/data"), Nothing, 5000)
        AddHandler ws.ErrorOccurred, Sub(s, e) errors.Add(e)
        AddHandler ws.Connected, Sub(s, e) bConnected = True
        ' The refused connection surfaces through ErrorOccurred while Connected never fires.
        Pump(ws.ConnectAsync())
        Assert.False(bConnected)
        Assert.NotEmpty(errors)
    End Sub

    <Fact>
    Public Sub RobustWebSocketClientClosedBeforeItEverConnectedClosesQuietly()
        Dim ws As New RobustWebSocketClient(New Uri("ws://127.0.0.1:" & FreePort().ToString & "/data"), Nothing, 5000)
        ' Closing a client that never connected must complete without a fault.
        Dim tClose As Task = ws.CloseAsync()
        Pump(tClose)
        Assert.True(tClose.IsCompleted)
        Assert.Null(tClose.Exception)
    End Sub

    <Fact>
    Public Sub RobustWebSocketClientStartedBeforeItsServerConnectsOnceTheServerIsUp()
        Dim iPort As Integer = FreePort()
        Dim connected As New ManualResetEventSlim
        Dim ws As New RobustWebSocketClient(New Uri("ws://127.0.0.1:" & iPort.ToString & "/data"), Nothing, 5000)
        AddHandler ws.Connected, Sub(s, e) connected.Set()
        ' This first connect finds nothing listening; the client must keep checking and connect by
        ' itself once the server starts, within the 25 s wait.
        Pump(ws.ConnectAsync())
        Assert.False(connected.IsSet)
        Dim server As New WebSocketSharp.Server.WebSocketServer("ws://127.0.0.1:" & iPort.ToString)
        server.AddWebSocketService(Of EchoBehavior)("/data")
        server.Start()
        Try
            ' The connection check runs every 10 s.
            Assert.True(connected.Wait(25000))
        Finally
            ' Closing in Finally keeps the client's connection checks from running on after the
            ' test.
            Pump(ws.CloseAsync())
            server.Stop()
        End Try
    End Sub
End Class
