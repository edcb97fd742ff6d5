Imports System.Threading

''' <summary>
''' The client side of the external-control protocol that ucExternalCntrl_TCP serves. The command
''' text comes from clsExternalControlProtocolCommandBuilder and goes out through a
''' clsPersistantTCPClient to the primary address, or to the backup when the primary does not
''' answer. The server answers every command with one line ending in LF: "OK" for a play or stop,
''' the names joined by '*' for a request.
''' </summary>
Public Class clsExternalControlClient
    Implements IDisposable

    Public PrimaryRemoteIPAddress As String = ""
    Public BackupRemoteIPAddress As String = ""
    Public RemotePort As Integer = 1001
    ''' <summary>
    ''' How long a command waits for the server's reply line.
    ''' </summary>
    Private Const ReplyTimeoutMS As Integer = 3000

    Private WithEvents myTCP As clsPersistantTCPClient
    Private ReadOnly myCmd As New clsExternalControlProtocolCommandBuilder
    Private bConnected As Boolean = False
    Private sbReply As New System.Text.StringBuilder
    Private myReply As TaskCompletionSource(Of String)

    ''' <summary>
    ''' Tries the primary address, then the backup, each for iTimeoutSeconds. True once one is
    ''' connected.
    ''' </summary>
    Public Function OpenConnection(ByVal iTimeoutSeconds As Integer) As Boolean
        CloseConnection()
        For Each sIP As String In New String() {PrimaryRemoteIPAddress, BackupRemoteIPAddress}
            If sIP IsNot Nothing AndAlso sIP.Trim <> "" Then
                myTCP = New clsPersistantTCPClient
                myTCP.Server_IPAddress = sIP.Trim
                myTCP.Server_Port = RemotePort
                myTCP.ConnectToServer(iTimeoutSeconds * 1000)
                If bConnected Then Return True
                CloseConnection()
            End If
        Next
        Return False
    End Function

    Public Sub CloseConnection()
        If myTCP IsNot Nothing Then
            myTCP.DisconnectFromServer(False)
            myTCP = Nothing
        End If
        bConnected = False
    End Sub

    Private Sub myTCP_Connected(ByVal Description As String) Handles myTCP.Connected
        bConnected = True
    End Sub

    Private Sub myTCP_ConnectError(ByVal Description As String) Handles myTCP.ConnectError
        If LOG IsNot Nothing Then LOG.AddMSG("clsExternalControlClient: " & Description, True)
    End Sub

    Private Sub myTCP_DataReceived(ByVal sMessage() As Byte) Handles myTCP.DataReceived
        SyncLock sbReply
            sbReply.Append(System.Text.Encoding.ASCII.GetString(sMessage))
            Dim sText As String = sbReply.ToString
            If sText.Contains(vbLf) AndAlso myReply IsNot Nothing Then
                sbReply.Clear()
                myReply.TrySetResult(sText.Substring(0, sText.IndexOf(vbLf)).TrimEnd(vbCr(0)))
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Queues sCMD and returns the task of its reply line.
    ''' </summary>
    Private Function SendCommand(ByVal sCMD As String) As Task(Of String)
        SyncLock sbReply
            sbReply.Clear()
            myReply = New TaskCompletionSource(Of String)
        End SyncLock
        If myTCP Is Nothing OrElse String.IsNullOrEmpty(sCMD) Then Return Task.FromResult(Of String)(Nothing)
        myTCP.EnqueueCommand(System.Text.Encoding.ASCII.GetBytes(sCMD))
        Return myReply.Task
    End Function

    ''' <summary>
    ''' Sends a play or stop on the open connection. The wait pumps messages, as
    ''' DisconnectFromServer does, so that the reply reaches this form's thread. True when the
    ''' server answered "OK".
    ''' </summary>
    Private Function SendAndWait(ByVal sCMD As String) As Boolean
        Dim tReply As Task(Of String) = SendCommand(sCMD)
        Dim startTime As Date = Now
        While Not tReply.IsCompleted AndAlso (Now - startTime).TotalMilliseconds < ReplyTimeoutMS
            Thread.Sleep(10)
            Application.DoEvents()
        End While
        Return tReply.IsCompleted AndAlso tReply.Result = "OK"
    End Function

    ''' <summary>
    ''' Opens a connection, sends the request and fills lst with the names of the reply. False when
    ''' no server answers, or the server answered that it has none ("No ...", "Directory Does Not
    ''' Exist").
    ''' </summary>
    Private Async Function RequestListAsync(ByVal sCMD As String, ByVal lst As List(Of String)) As Task(Of Boolean)
        If Not OpenConnection(1) Then Return False
        Dim tReply As Task(Of String) = SendCommand(sCMD)
        Await Task.WhenAny(tReply, Task.Delay(ReplyTimeoutMS))
        CloseConnection()
        If Not tReply.IsCompleted OrElse String.IsNullOrEmpty(tReply.Result) Then Return False
        Dim sReply As String = tReply.Result.Trim
        If sReply.StartsWith("No ") OrElse sReply = "Directory Does Not Exist" Then Return False
        lst.AddRange(sReply.Split("*"c))
        Return True
    End Function

    Public Function RequestSurfacesAsync(ByVal lst As List(Of String)) As Task(Of Boolean)
        Return RequestListAsync(myCmd.RequestSurfaces, lst)
    End Function
    Public Function RequestClipsAsync(ByVal lst As List(Of String)) As Task(Of Boolean)
        Return RequestListAsync(myCmd.RequestClips, lst)
    End Function
    Public Function RequestBugsAsync(ByVal lst As List(Of String)) As Task(Of Boolean)
        Return RequestListAsync(myCmd.RequestBugs, lst)
    End Function
    Public Function RequestAudioAsync(ByVal lst As List(Of String)) As Task(Of Boolean)
        Return RequestListAsync(myCmd.RequestAudio, lst)
    End Function
    Public Function RequestVideoPlaylistAsync(ByVal lst As List(Of String)) As Task(Of Boolean)
        Return RequestListAsync(myCmd.RequestVideoPlaylist, lst)
    End Function
    Public Function RequestBugPlaylistAsync(ByVal lst As List(Of String)) As Task(Of Boolean)
        Return RequestListAsync(myCmd.RequestBugPlaylist, lst)
    End Function
    Public Function RequestAudioPlaylistAsync(ByVal lst As List(Of String)) As Task(Of Boolean)
        Return RequestListAsync(myCmd.RequestAudioPlaylist, lst)
    End Function
    Public Function RequestLinkItemsAsync(ByVal lst As List(Of String)) As Task(Of Boolean)
        Return RequestListAsync(myCmd.RequestLinkItems, lst)
    End Function

    Public Function PlayVideoOrImage(ByVal rco As ucExternalCntrl_TCP.clsRemoteClipOption) As Boolean
        Return SendAndWait(myCmd.BuildPlayClipCMD(rco))
    End Function
    Public Function PlayBug(ByVal rco As ucExternalCntrl_TCP.clsRemoteClipOption) As Boolean
        Return SendAndWait(myCmd.BuildPlayBugCMD(rco))
    End Function
    Public Function PlayAudio(ByVal rco As ucExternalCntrl_TCP.clsRemoteClipOption) As Boolean
        Return SendAndWait(myCmd.BuildPlayAudioCMD(rco))
    End Function
    Public Function PLAY_VideoPlaylist(ByVal rco As ucExternalCntrl_TCP.clsRemoteClipOption) As Boolean
        Return SendAndWait(myCmd.BuildPlayVideoPlaylistCMD(rco))
    End Function
    Public Function PLAY_BugPlaylist(ByVal rco As ucExternalCntrl_TCP.clsRemoteClipOption) As Boolean
        Return SendAndWait(myCmd.BuildPlayBugPlaylistCMD(rco))
    End Function
    Public Function PLAY_AudioPlaylist(ByVal rco As ucExternalCntrl_TCP.clsRemoteClipOption) As Boolean
        Return SendAndWait(myCmd.BuildPlayAudioPlaylistCMD(rco))
    End Function
    Public Function PLAY_LinkItem(ByVal rco As ucExternalCntrl_TCP.clsRemoteClipOption) As Boolean
        Return SendAndWait(myCmd.BuildLinkItemCMD(rco))
    End Function
    Public Function StopVideoOrImage(ByVal rco As ucExternalCntrl_TCP.clsRemoteClipOption) As Boolean
        Return SendAndWait(myCmd.BuildStopVideoCMD(rco))
    End Function
    Public Function StopBug(ByVal rco As ucExternalCntrl_TCP.clsRemoteClipOption) As Boolean
        Return SendAndWait(myCmd.BuildStopBugCMD(rco))
    End Function
    Public Function StopAudio() As Boolean
        Return SendAndWait(myCmd.BuildStopAudioCommand())
    End Function

    ''' <summary>
    ''' Builds the master-playlist sync packet into bCMD, for the caller to queue to each server.
    ''' </summary>
    Public Sub PLAY_SynchPlayList(ByVal rco As ucExternalCntrl_TCP.clsRemoteClipOption, ByRef bCMD As Byte())
        bCMD = System.Text.Encoding.ASCII.GetBytes(myCmd.Build_PLAY_SynchPlaylist(rco))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseConnection()
    End Sub
End Class
