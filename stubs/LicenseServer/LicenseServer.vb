' Stand-in for the licence server that IxmeVik's clsUnlock posts to (URL_License plus
' "/license-check.php" and "/check-in.php"). It always refuses: every request is answered with an
' ERROR line and no licence, the answer clsUnlock reads as "no licence for this system".
Imports System.Net
Imports System.Text

Public Class LicenseServer
    Private ReadOnly myListener As New HttpListener

    ''' <summary>
    ''' Prefix such as "http://127.0.0.1:8531/".
    ''' </summary>
    Public Sub New(ByVal sPrefix As String)
        myListener.Prefixes.Add(sPrefix)
    End Sub

    Public Sub Start()
        myListener.Start()
        myListener.BeginGetContext(AddressOf Answer, Nothing)
    End Sub

    Public Sub [Stop]()
        myListener.Close()
    End Sub

    Private Sub Answer(ByVal ar As IAsyncResult)
        Dim ctx As HttpListenerContext
        Try
            ctx = myListener.EndGetContext(ar)
        Catch ex As Exception
            Return ' stopped
        End Try
        myListener.BeginGetContext(AddressOf Answer, Nothing)

        Console.WriteLine(Now.ToString("HH:mm:ss") & " " & ctx.Request.HttpMethod & " " & ctx.Request.Url.AbsolutePath & " -> refused")
        Dim arBody() As Byte = Encoding.UTF8.GetBytes("ERROR=NO LICENSE FOR THIS SYSTEM")
        ctx.Response.ContentType = "text/plain"
        ctx.Response.ContentLength64 = arBody.Length
        ctx.Response.OutputStream.Write(arBody, 0, arBody.Length)
        ctx.Response.Close()
    End Sub
End Class

Public Module Program
    ''' <summary>
    ''' Argument: the port (default 8531). The server listens on 127.0.0.1 only.
    ''' </summary>
    Public Sub Main(ByVal args() As String)
        Dim sPort As String = If(args.Length > 0, args(0), "8531")
        Dim srv As New LicenseServer("http://127.0.0.1:" & sPort & "/")
        srv.Start()
        Console.WriteLine("Licence server stand-in (always refuses) on http://127.0.0.1:" & sPort & "/lic")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module
