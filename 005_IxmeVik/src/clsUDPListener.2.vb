' Receives UDP datagrams on a background thread and raises DataReceived with each datagram's
' bytes. StartListener creates a new worker, and its DoWork binds a UdpClient to UDPListeningPort
' and loops on a blocking Receive. Each payload goes through ReportProgress, so ProgressChanged
' raises the event on the thread that owns the worker's synchronization context. StopListener only
' sets a flag that is checked between receives, so the loop ends once the next datagram arrives.
Imports System.Net.Sockets
Imports System.Net

Public Class clsUDPListener

    ''' <summary>
    ''' Read once when DoWork binds the socket, so it must be set before StartListener.
    ''' </summary>
    Public UDPListeningPort As Integer = 1001
    Private backgroundWorker As System.ComponentModel.BackgroundWorker

    Public Event DataReceived(ByVal sMessage() As Byte)

    Public Sub StartListener()
        CancelBackgroundWorker = False
        backgroundWorker = New System.ComponentModel.BackgroundWorker()
        AddHandler backgroundWorker.DoWork, AddressOf Me.BackgroundWorker_DoWork
        AddHandler backgroundWorker.ProgressChanged, AddressOf Me.BackgroundWorker_ProgressChanged
        AddHandler backgroundWorker.RunWorkerCompleted, AddressOf Me.BackgroundWorker_RunWorkerCompleted
        backgroundWorker.WorkerReportsProgress = True
        backgroundWorker.RunWorkerAsync()
    End Sub

    Public Sub StopListener()
        CancelBackgroundWorker = True
    End Sub


    ''' <summary>
    ''' Written by the caller's thread and read by the worker loop before each Receive.
    ''' </summary>
    Private CancelBackgroundWorker As Boolean = False
    Private Sub BackgroundWorker_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        'Waits for a UDP message with a command on the specified port and once detected, reports progress as an extract of the byte array being the command string
        Dim listener As UdpClient = Nothing
        Try
            listener = New UdpClient(UDPListeningPort)
        Catch ex As Exception
            listener = Nothing
        End Try
        ' If binding fails, for example because the port is already in use, the worker ends with
        ' no event and no error report.
        If listener Is Nothing Then Exit Sub
        Do While Not CancelBackgroundWorker
            Dim GroupEp As System.Net.IPEndPoint = Nothing
            Try
                GroupEp = New System.Net.IPEndPoint(IPAddress.Any, 0)
            Catch ex As Exception
                GroupEp = Nothing
            End Try
            If GroupEp Is Nothing Then Exit Sub

            Dim bytes As Byte() = Nothing
            Try
                bytes = listener.Receive(GroupEp)
            Catch ex As Exception
                bytes = Nothing
            End Try
            ' Any receive error ends the worker; StartListener must be called again to resume
            ' listening.
            If bytes Is Nothing Then Exit Sub

            ' The progress value 0 is unused; the byte array travels in UserState and is read back
            ' in ProgressChanged.
            DirectCast(sender, System.ComponentModel.BackgroundWorker).ReportProgress(0, bytes)
            System.Threading.Thread.Sleep(1)
        Loop
        listener.Close()
    End Sub


    Private Sub BackgroundWorker_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        Dim ClipData() As Byte = e.UserState

        'Raise Event Here
        RaiseEvent DataReceived(ClipData)

    End Sub

    Private Sub BackgroundWorker_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)

    End Sub

End Class
