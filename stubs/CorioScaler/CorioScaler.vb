' CorioScaler: a stand-in for the video scaler that ScalerControl (003) drives, a device that cannot be
' had here. It is written from what 003's modTVOneCorioRest.2.vb sends, not from any maker document, and
' listens on 127.0.0.1 only.
' Command port (10001 unless another is given), one command per line (CR or CRLF):
'   login(user,password)   "!Done login" for the scaler's own login, else "Login refused"; until then
'                          every other command gets "Not logged in"
'   <window name>          one "<window>.<value> = n" line for CanXCentre, CanYCentre, CanWidth and
'                          CanHeight, then "!Done <window>"
'   StartBatch ... EndBatch   the "<window>.<value>=n" lines between them are applied together at EndBatch
'   logout                 "!Done logout"
' HTTP port (80 unless another is given): POST /api/LoadPreset with Basic authorization and a JSON body
' whose "pset" names a preset; the windows take the places stored under it. The places the windows
' start with are stored as preset 1.
Public Class CorioScaler
    Private Shared ReadOnly ValueNames() As String = {"CanXCentre", "CanYCentre", "CanWidth", "CanHeight"}
    Private ReadOnly myUser As String
    Private ReadOnly myPassword As String
    Private ReadOnly myListener As TcpListener
    Private ReadOnly myHttp As New HttpListener
    Private ReadOnly myWindows As New Dictionary(Of String, Integer())(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly myPresets As New Dictionary(Of String, Dictionary(Of String, Integer()))

    Public Sub New(ByVal iPort As Integer, ByVal iHttpPort As Integer, ByVal sUser As String, ByVal sPassword As String)
        myUser = sUser
        myPassword = sPassword
        myListener = New TcpListener(IPAddress.Loopback, iPort)
        myListener.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
        myHttp.Prefixes.Add("http://127.0.0.1:" & iHttpPort & "/")
    End Sub

    ''' <summary>
    ''' A window at its centre and size on the canvas; the places at Start become preset 1.
    ''' </summary>
    Public Sub AddWindow(ByVal sName As String, ByVal iXCentre As Integer, ByVal iYCentre As Integer, ByVal iWidth As Integer, ByVal iHeight As Integer)
        myWindows(sName) = {iXCentre, iYCentre, iWidth, iHeight}
    End Sub

    ''' <summary>
    ''' "CanXCentre,CanYCentre,CanWidth,CanHeight" of a window, e.g. "260,90,320,180".
    ''' </summary>
    Public Function WindowPlace(ByVal sName As String) As String
        SyncLock myWindows
            Return String.Join(",", myWindows(sName))
        End SyncLock
    End Function

    Public Sub Start()
        SyncLock myWindows
            myPresets("1") = CopyOfWindows()
        End SyncLock
        myListener.Start()
        myHttp.Start()
        Dim tTcp As New Thread(AddressOf AcceptSessions) With {.IsBackground = True}
        tTcp.Start()
        Dim tHttp As New Thread(AddressOf ServeHttp) With {.IsBackground = True}
        tHttp.Start()
    End Sub

    Public Sub [Stop]()
        myListener.Stop()
        myHttp.Close()
    End Sub

    Private Function CopyOfWindows() As Dictionary(Of String, Integer())
        Dim d As New Dictionary(Of String, Integer())(StringComparer.OrdinalIgnoreCase)
        For Each kv In myWindows
            d(kv.Key) = CType(kv.Value.Clone, Integer())
        Next
        Return d
    End Function

    Private Sub AcceptSessions()
        Try
            Do
                Dim client As TcpClient = myListener.AcceptTcpClient()
                Dim t As New Thread(AddressOf RunSession) With {.IsBackground = True}
                t.Start(client)
            Loop
        Catch ex As SocketException
            ' Stop closes the listener.
        End Try
    End Sub

    Private Sub RunSession(ByVal oClient As Object)
        Using client As TcpClient = CType(oClient, TcpClient)
            Dim stream As NetworkStream = client.GetStream
            Dim bLoggedIn As Boolean = False
            Dim batch As List(Of String) = Nothing
            Dim sPending As String = ""
            Dim buffer(4095) As Byte
            Try
                Do
                    Dim n As Integer = stream.Read(buffer, 0, buffer.Length)
                    If n <= 0 Then Exit Do
                    sPending &= Encoding.ASCII.GetString(buffer, 0, n)
                    Dim iEnd As Integer = sPending.IndexOfAny({ControlChars.Cr, ControlChars.Lf})
                    While iEnd >= 0
                        Dim sLine As String = sPending.Substring(0, iEnd).Trim
                        sPending = sPending.Substring(iEnd + 1)
                        If sLine <> "" Then
                            Dim sReply As String = Answer(sLine, bLoggedIn, batch)
                            If sReply <> "" Then
                                Dim b() As Byte = Encoding.ASCII.GetBytes(sReply)
                                stream.Write(b, 0, b.Length)
                            End If
                        End If
                        iEnd = sPending.IndexOfAny({ControlChars.Cr, ControlChars.Lf})
                    End While
                Loop
            Catch ex As IOException
                ' The client closed the connection.
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The reply to one command line ("" for the lines inside a batch).
    ''' </summary>
    Private Function Answer(ByVal sLine As String, ByRef bLoggedIn As Boolean, ByRef batch As List(Of String)) As String
        If sLine.StartsWith("login(", StringComparison.OrdinalIgnoreCase) Then
            bLoggedIn = (sLine = "login(" & myUser & "," & myPassword & ")")
            Return If(bLoggedIn, "!Done login" & vbCrLf, "Login refused" & vbCrLf)
        End If
        If Not bLoggedIn Then Return "Not logged in" & vbCrLf
        If sLine.Equals("logout", StringComparison.OrdinalIgnoreCase) Then
            bLoggedIn = False
            Return "!Done logout" & vbCrLf
        End If
        If sLine.Equals("StartBatch", StringComparison.OrdinalIgnoreCase) Then
            batch = New List(Of String)
            Return ""
        End If
        If sLine.Equals("EndBatch", StringComparison.OrdinalIgnoreCase) AndAlso batch IsNot Nothing Then
            Dim sReply As String = ApplyValues(batch)
            batch = Nothing
            Return sReply
        End If
        If sLine.Contains("=") Then
            If batch IsNot Nothing Then
                batch.Add(sLine)
                Return ""
            End If
            Return ApplyValues(New List(Of String) From {sLine})
        End If
        SyncLock myWindows
            If Not myWindows.ContainsKey(sLine) Then Return "Error: no window " & sLine & vbCrLf
            Dim sReply As String = ""
            For i As Integer = 0 To ValueNames.Length - 1
                sReply &= sLine & "." & ValueNames(i) & " = " & myWindows(sLine)(i) & vbCrLf
            Next
            Return sReply & "!Done " & sLine & vbCrLf
        End SyncLock
    End Function

    ''' <summary>
    ''' Applies "window.value=n" lines all together, or none of them when one names no window or value.
    ''' </summary>
    Private Function ApplyValues(ByVal lines As List(Of String)) As String
        SyncLock myWindows
            Dim changes As New List(Of Tuple(Of String, Integer, Integer))
            For Each sLine In lines
                Dim sParts() As String = sLine.Split("="c)
                Dim iDot As Integer = sParts(0).LastIndexOf("."c)
                Dim iValue As Integer
                If sParts.Length <> 2 OrElse iDot < 0 OrElse Not Integer.TryParse(sParts(1).Trim, iValue) Then Return "Error: " & sLine & vbCrLf
                Dim sWindow As String = sParts(0).Substring(0, iDot).Trim
                Dim iIndex As Integer = Array.FindIndex(ValueNames, Function(s) s.Equals(sParts(0).Substring(iDot + 1).Trim, StringComparison.OrdinalIgnoreCase))
                If iIndex < 0 OrElse Not myWindows.ContainsKey(sWindow) Then Return "Error: " & sLine & vbCrLf
                changes.Add(Tuple.Create(sWindow, iIndex, iValue))
            Next
            For Each c In changes
                myWindows(c.Item1)(c.Item2) = c.Item3
            Next
            For Each sWindow In changes.Select(Function(c) c.Item1).Distinct
                Console.WriteLine(sWindow & ": " & String.Join(",", myWindows(sWindow)))
            Next
        End SyncLock
        Return "!Done" & vbCrLf
    End Function

    Private Sub ServeHttp()
        Try
            Do
                Dim ctx As HttpListenerContext = myHttp.GetContext()
                ctx.Response.StatusCode = LoadPreset(ctx.Request)
                ctx.Response.Close()
            Loop
        Catch ex As HttpListenerException
            ' Stop closes the listener.
        Catch ex As ObjectDisposedException
        End Try
    End Sub

    ''' <summary>
    ''' The HTTP status for a preset load: 401 without the scaler's login, 404 for another path or an
    ''' unknown preset.
    ''' </summary>
    Private Function LoadPreset(ByVal req As HttpListenerRequest) As Integer
        Dim sLogin As String = Convert.ToBase64String(Encoding.GetEncoding("ISO-8859-1").GetBytes(myUser & ":" & myPassword))
        If req.Headers("Authorization") <> "Basic " & sLogin Then Return 401
        If req.HttpMethod <> "POST" OrElse Not req.Url.AbsolutePath.Equals("/api/LoadPreset", StringComparison.OrdinalIgnoreCase) Then Return 404
        Dim sBody As String
        Using r As New StreamReader(req.InputStream)
            sBody = r.ReadToEnd
        End Using
        Dim sPreset As String = CStr(Newtonsoft.Json.Linq.JObject.Parse(sBody)("pset"))
        SyncLock myWindows
            If sPreset Is Nothing OrElse Not myPresets.ContainsKey(sPreset) Then Return 404
            For Each kv In myPresets(sPreset)
                myWindows(kv.Key) = CType(kv.Value.Clone, Integer())
                Console.WriteLine(kv.Key & ": " & String.Join(",", kv.Value))
            Next
        End SyncLock
        Return 200
    End Function
End Class

Module modMain
    ''' <summary>
    ''' CorioScaler.exe [command port] [HTTP port]: one window, Window1, filling a 1920x1080 canvas;
    ''' login admin / adminpw. Runs until it is stopped.
    ''' </summary>
    Sub Main(ByVal args() As String)
        Dim scaler As New CorioScaler(If(args.Length > 0, CInt(args(0)), 10001), If(args.Length > 1, CInt(args(1)), 80), "admin", "adminpw")
        scaler.AddWindow("Window1", 960, 540, 1920, 1080)
        scaler.Start()
        Console.WriteLine("Window1: " & scaler.WindowPlace("Window1"))
        Thread.Sleep(Timeout.Infinite)
    End Sub
End Module
