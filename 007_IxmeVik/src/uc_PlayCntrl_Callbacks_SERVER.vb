' Advances four playlist layers on one playback channel: the background clip, foreground clip,
' background bug and foreground bug lists, known to ProcessPlayList and to remote peers by the
' surface codes 2, 7, 4 and 6. The timer handlers stop their timer, add the elapsed interval to a
' per-layer millisecond counter and dispatch on the current item's source type. Image and template
' items advance once the counter reaches the item's delay, and video items advance once the player
' reports that the clip position has reached its duration. Advancing goes through the matching
' AdvancePlaylistPointer method, which moves CurrentPlayListItem and passes the surface code to
' ProcessPlayList. A layer whose TimingRole is MasterClockSource then raises MasterPlayListUpdate
' and sends the new item index over TCP to each non-loopback server in
' glob_RemoteServersCollection. Listening layers are instead moved by calls that pass a channel
' and an item index to AdvancePlaylistPointer.
Imports System.Net.Sockets
Imports IxmeVik.modGlobals
Imports IxmeVik.clsExternalControlClient
Imports IxmeVik.ucExternalCntrl_TCP

Partial Public Class uc_PlayCntrl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Advances the background clip list once BGV_AccululatedCounter has reached the current item's
    ''' delay in milliseconds. A counter below the threshold leaves the item playing. The counter is
    ''' only read and reset here, never increased, so it must grow between passes for the list to
    ''' move. Whether or not it advances, the timer is restarted only for the master and independent
    ''' roles.
    ''' </summary>
    Private Sub BG_ClipPlaylist_Tick_Image()
        'this function just advances the playlist pointer then it plays whatever clip the playlist engine got advanced to

        'BG & FG playlists automatically advance even if they are slideshows , this is because its 
        'assumed that the User doesnt intentionally put a lot of pictures in the FG & BG.  So the tmx_VisibleSlideShow
        'timer really isnt used in that case.

        'This timer tries to advance unless
        'A.) There is no playlist
        'B.) There is a playlist but there playlists last clip was  player and there are no more players
showme_again:
        ' CurrentPlayListItem must already be a valid index into PlaylistItems when this runs.
        Dim iCurrent As Double = BGVPlaylist.PlaylistItems(BGVPlaylist.CurrentPlayListItem).DelayInSeconds
        If iCurrent <= 0 Then
            ' A zero or negative delay becomes 1 second, which is 1000 ms after the multiply
            ' below.
            iCurrent = 1
        Else
        End If
        iCurrent = iCurrent * 1000  '1000 milliseconds per second
        ' Example: if the counter grows by 100 per pass, a 3 second delay gives a 3000 ms
        ' threshold, and the 30th pass reaches 3000 and advances.
        If (BGV_AccululatedCounter >= iCurrent) Then

            ' The list is stepped and the new item started through ProcessPlayList(2) before
            ' anyone is told, so the index sent below is the one already advanced to.
            BGV_AdvancePlaylistPointer()
            If BGVPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource Then
                ' Surface code 2 marks the background clip list, and the same code goes into the
                ' TCP message below. The channel and index carried here match the CalledBy and
                ' iPlayIndex arguments that BGV_AdvancePlaylistPointer accepts.
                RaiseEvent MasterPlayListUpdate(Me._3DIndex, 2, BGVPlaylist.CurrentPlayListItem)
                ' Zeroing starts the new item's delay count. Without it, the next image would
                ' advance on the very next pass.
                BGV_AccululatedCounter = 0
                ' A missing collection, a missing array or an empty array each skip the network
                ' sync, and the local advance still stands.
                If glob_RemoteServersCollection Is Nothing = False Then
                    If glob_RemoteServersCollection.Servers Is Nothing = False Then
                        If glob_RemoteServersCollection.Servers.Length > 0 Then
                            ' One client object is reused for every server; only its address and
                            ' port change between iterations.
                            Dim remoteClient As New IxmeVik.clsExternalControlClient
                            Dim opt As New clsRemoteClipOption
                            opt.shTargetSurface = 2
                            opt.TargetVariable = BGVPlaylist.CurrentPlayListItem
                            For Each client In glob_RemoteServersCollection.Servers
                                If client.ServerIPAddress <> "127.0.0.1" And client.ServerIPAddress.ToUpper <> "LOCALHOST" Then
                                    remoteClient.PrimaryRemoteIPAddress = client.ServerIPAddress
                                    ' The port setting is used only when it contains TCP in some
                                    ' letter case. Any other value, including an empty one, falls
                                    ' through to port 1001.
                                    If glob_ProgramSettings.RemoteTCPPort <> "" And glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Contains("TCP") = True Then

                                        ' Example: "tcp:1100" is uppercased to "TCP:1100" and
                                        ' splits into TCP and 1100, giving port 1100. "TCP" alone
                                        ' or "TCP:1:2" has the wrong part count and gets 1001.
                                        Dim parts() As String = glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Split(":")
                                        If parts Is Nothing = False Then
                                            If parts.Length = 2 Then
                                                Dim iPort As Integer
                                                If parts(1) Is Nothing = False AndAlso Integer.TryParse(parts(1), iPort) Then
                                                    ' Text that is not a number, such as "TCP:abc",
                                                    ' falls back to 1001.
                                                    remoteClient.RemotePort = iPort
                                                Else
                                                    remoteClient.RemotePort = 1001
                                                End If
                                            Else
                                                remoteClient.RemotePort = 1001
                                            End If
                                        Else
                                            remoteClient.RemotePort = 1001
                                        End If
                                    Else
                                        remoteClient.RemotePort = 1001
                                    End If
                                    ' Each server gets its own open, send and close cycle. A
                                    ' server that fails to open is passed over, and the loop moves
                                    ' on to the next. The short returned by PLAY_SynchPlayList is
                                    ' stored but not acted on.
                                    If remoteClient.OpenConnection(1) = True Then
                                        Dim responce As Short = remoteClient.PLAY_SynchPlayList(opt)
                                        remoteClient.CloseConnection()
                                    End If
                                End If
                            Next
                            remoteClient = Nothing
                        End If
                    End If
                End If
            Else
                ' Roles other than master also zero the counter on advance, so the next item's
                ' delay is counted from this point.
                BGV_AccululatedCounter = 0
            End If
        End If
        iCurrent = 0
        ' Only these two roles restart the timer. Listener roles move only when
        ' AdvancePlaylistPointer is called with a channel and an index.
        If BGVPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource Or BGVPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.Independant Then
            tmr_BG_ClipPlaylist.Start()
        End If
    End Sub
    ''' <summary>
    ''' Advances the background clip list when the player reports that the current clip's position
    ''' has reached its duration, rather than using a delay. Both values come from frmUI.mvp for
    ''' this channel's BG clip layer.
    ''' </summary>
    Private Sub BG_ClipPlaylist_Tick_Video()
        'this function just advances the playlist pointer then it plays whatever clip the playlist engine got advanced to

        'BG & FG playlists automatically advance even if they are slideshows , this is because its 
        'assumed that the User doesnt intentionally put a lot of pictures in the FG & BG.  So the tmx_VisibleSlideShow
        'timer really isnt used in that case.

        'This timer tries to advance unless
        'A.) There is no playlist
        'B.) There is a playlist but there playlists last clip was  player and there are no more players


        If frmUI.aborting Then
            Exit Sub
        End If
        Dim l_Duration As Double = frmUI.mvp.getClipDuration(Me._3DIndex, _3DLayers.BG_ClipLayer, True)
        If frmUI.aborting Then
            Exit Sub
        End If
        Dim l_Position As Double

        l_Position = frmUI.mvp.getClipPosition(Me._3DIndex, _3DLayers.BG_ClipLayer, True)
        ' A zero or negative duration or position, such as a clip that has not started, never
        ' counts as finished. Example: duration 12.0 with position 12.0 advances, while position 0
        ' waits for a later pass.
        If l_Duration > 0 And l_Position > 0 Then
            If l_Position >= l_Duration Then
                BGV_AdvancePlaylistPointer()
                If BGVPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource Then
                    RaiseEvent MasterPlayListUpdate(Me._3DIndex, 2, BGVPlaylist.CurrentPlayListItem)
                    ' Video is not timed by the counter, but zeroing it means an image item that
                    ' follows starts its delay from zero.
                    BGV_AccululatedCounter = 0
                    If glob_RemoteServersCollection Is Nothing = False Then
                        If glob_RemoteServersCollection.Servers Is Nothing = False Then
                            If glob_RemoteServersCollection.Servers.Length > 0 Then
                                ' Same per-server push as in the image path, with surface code 2
                                ' and the already advanced index.
                                Dim remoteClient As New IxmeVik.clsExternalControlClient
                                Dim opt As New clsRemoteClipOption
                                opt.shTargetSurface = 2
                                opt.TargetVariable = BGVPlaylist.CurrentPlayListItem
                                For Each client In glob_RemoteServersCollection.Servers
                                    If client.ServerIPAddress <> "127.0.0.1" And client.ServerIPAddress.ToUpper <> "LOCALHOST" Then
                                        remoteClient.PrimaryRemoteIPAddress = client.ServerIPAddress
                                        If glob_ProgramSettings.RemoteTCPPort <> "" And glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Contains("TCP") = True Then

                                            Dim parts() As String = glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Split(":")
                                            If parts Is Nothing = False Then
                                                If parts.Length = 2 Then
                                                    Dim iPort As Integer
                                                    If parts(1) Is Nothing = False AndAlso Integer.TryParse(parts(1), iPort) Then
                                                        remoteClient.RemotePort = iPort
                                                    Else
                                                        remoteClient.RemotePort = 1001
                                                    End If
                                                Else
                                                    remoteClient.RemotePort = 1001
                                                End If
                                            Else
                                                remoteClient.RemotePort = 1001
                                            End If
                                        Else
                                            remoteClient.RemotePort = 1001
                                        End If
                                        If remoteClient.OpenConnection(1) = True Then
                                            Dim responce As Short = remoteClient.PLAY_SynchPlayList(opt)
                                            remoteClient.CloseConnection()
                                        End If
                                    End If
                                Next
                                remoteClient = Nothing
                            End If
                        End If
                    End If
                Else
                    BGV_AccululatedCounter = 0
                End If
            End If
        End If
        ' The timer is restarted even when nothing advanced, so master and independent layers keep
        ' polling the clip position.
        If BGVPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource Or BGVPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.Independant Then
            tmr_BG_ClipPlaylist.Start()
        End If

    End Sub

    ''' <summary>
    ''' Moves the background clip list and starts the new item through ProcessPlayList(2). With no
    ''' arguments it steps forward by one. With both a source channel and an item index it jumps to
    ''' that index. A call from this same channel is ignored; ListenToLocalMaster accepts the call
    ''' only from TimingSrcChannel, ListenToNetworkMaster accepts it from any other channel, and
    ''' other roles ignore it. A call with only one of the two arguments set does nothing.
    ''' </summary>
    Public Sub BGV_AdvancePlaylistPointer(Optional ByVal CalledBy As Short = -1, Optional ByVal iPlayIndex As Integer = -1)

        ' A null list, or one with no items, makes every form of the call a no-op.
        If BGVPlaylist Is Nothing Then
            Exit Sub
        End If
        If BGVPlaylist.PlaylistItems Is Nothing = False Then

            If BGVPlaylist.PlaylistItems.Length > 0 Then
                If (iPlayIndex < 0) And (CalledBy < 0) Then
                    ' Example: index 3 becomes 4, and ProcessPlayList(2) then runs for that index.
                    BGVPlaylist.CurrentPlayListItem += 1
                    ProcessPlayList(2)
                ElseIf (iPlayIndex >= 0) And (CalledBy >= 0) Then
                    ' Ignoring its own channel keeps a master's update from being applied a second
                    ' time to a list it has already advanced.
                    If Me._3DIndex = CalledBy Then
                        Exit Sub
                    End If
                    If BGVPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.ListenToLocalMaster Then
                        ' Example: with TimingSrcChannel 1, a call with CalledBy 1 is applied and
                        ' one with CalledBy 3 is ignored.
                        If BGVPlaylist.TimingSrcChannel = CalledBy Then
                            BGVPlaylist.CurrentPlayListItem = iPlayIndex


                            ProcessPlayList(2)

                        End If
                    ElseIf BGVPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.ListenToNetworkMaster Then
                        ' Network listeners take the index from any channel number other than
                        ' their own.
                        BGVPlaylist.CurrentPlayListItem = iPlayIndex

                        ProcessPlayList(2)

                    End If
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' Runs when the foreground clip timer fires. It resets the interval to the global value, stops
    ''' the timer and adds that interval to FGV_AccululatedCounter before dispatching on the current
    ''' item's source type. Image items go to the delay check and video items to the position check,
    ''' and those methods restart the timer for the master and independent roles. An item of any
    ''' other source type leaves the timer stopped.
    ''' </summary>
    Private Sub tmr_FG_ClipPlaylist_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmr_FG_ClipPlaylist.Tick
        tmr_FG_ClipPlaylist.Interval = globPlaylistTimerInterval
        ' Stopping on entry means the next interval begins only after this pass has finished,
        ' including any blocking TCP sync.
        tmr_FG_ClipPlaylist.Stop()
        FGV_AccululatedCounter += globPlaylistTimerInterval
        ' A null list, a cancelled list, a list not in running mode, or one with no items stops
        ' the timer and zeroes the counter, so a later restart counts the delay from zero.
        If FGVPlaylist Is Nothing = False AndAlso FGVPlaylist.PlayList_Cancel = False AndAlso FGVPlaylist.RunningPlaylistMode AndAlso FGVPlaylist.PlaylistItems Is Nothing = False Then
            If FGVPlaylist.PlaylistItems(FGVPlaylist.CurrentPlayListItem).SrcType = clsPlayFile2XML.PlayListItem.SRCTypes.Image Then
                FG_ClipPlaylist_Tick_Image()
            ElseIf FGVPlaylist.PlaylistItems(FGVPlaylist.CurrentPlayListItem).SrcType = clsPlayFile2XML.PlayListItem.SRCTypes.Video Then
                FG_ClipPlaylist_Tick_Video()
            End If
        Else
            tmr_FG_ClipPlaylist.Stop()
            FGV_AccululatedCounter = 0
        End If

    End Sub

    ''' <summary>
    ''' Foreground counterpart of BG_ClipPlaylist_Tick_Image. It works on FGVPlaylist and
    ''' FGV_AccululatedCounter and uses surface code 7 for both the event and the remote sync. The
    ''' counter has already been increased by tmr_FG_ClipPlaylist_Tick on this pass.
    ''' </summary>
    Private Sub FG_ClipPlaylist_Tick_Image()
        'this function just advances the playlist pointer then it plays whatever clip the playlist engine got advanced to

        'BG & FG playlists automatically advance even if they are slideshows , this is because its 
        'assumed that the User doesnt intentionally put a lot of pictures in the FG & BG.  So the tmx_VisibleSlideShow
        'timer really isnt used in that case.

        'This timer tries to advance unless
        'A.) There is no playlist
        'B.) There is a playlist but there playlists last clip was  player and there are no more players
showme_again:
        Dim iCurrent As Double = FGVPlaylist.PlaylistItems(FGVPlaylist.CurrentPlayListItem).DelayInSeconds
        If iCurrent <= 0 Then
            ' A zero or negative delay becomes 1 second, which is 1000 ms after the multiply
            ' below.
            iCurrent = 1
        Else
        End If
        iCurrent = iCurrent * 1000  '1000 milliseconds per second
        ' Example: if each tick adds 250 ms and the delay is 2 seconds, the eighth tick brings the
        ' counter to 2000 and advances.
        If (Me.FGV_AccululatedCounter >= iCurrent) Then
            Me.FGV_AdvancePlaylistPointer()
            If Me.FGVPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource Then
                ' Surface code 7 marks the foreground clip list, both for local listeners and in
                ' the TCP message below.
                RaiseEvent MasterPlayListUpdate(Me._3DIndex, 7, FGVPlaylist.CurrentPlayListItem)
                Me.FGV_AccululatedCounter = 0
                If glob_RemoteServersCollection Is Nothing = False Then
                    If glob_RemoteServersCollection.Servers Is Nothing = False Then
                        If glob_RemoteServersCollection.Servers.Length > 0 Then
                            ' One client is reused for every remote server, and each server is
                            ' reached with its own connection.
                            Dim remoteClient As New IxmeVik.clsExternalControlClient
                            Dim opt As New clsRemoteClipOption
                            opt.shTargetSurface = 7
                            opt.TargetVariable = FGVPlaylist.CurrentPlayListItem
                            For Each client In glob_RemoteServersCollection.Servers
                                If client.ServerIPAddress <> "127.0.0.1" And client.ServerIPAddress.ToUpper <> "LOCALHOST" Then
                                    remoteClient.PrimaryRemoteIPAddress = client.ServerIPAddress
                                    ' Port rules are the same as for the background list: a valid
                                    ' "TCP:n" setting gives port n, and anything else gives 1001.
                                    If glob_ProgramSettings.RemoteTCPPort <> "" And glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Contains("TCP") = True Then

                                        Dim parts() As String = glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Split(":")
                                        If parts Is Nothing = False Then
                                            If parts.Length = 2 Then
                                                Dim iPort As Integer
                                                If parts(1) Is Nothing = False AndAlso Integer.TryParse(parts(1), iPort) Then
                                                    remoteClient.RemotePort = iPort
                                                Else
                                                    remoteClient.RemotePort = 1001
                                                End If
                                            Else
                                                remoteClient.RemotePort = 1001
                                            End If
                                        Else
                                            remoteClient.RemotePort = 1001
                                        End If
                                    Else
                                        remoteClient.RemotePort = 1001
                                    End If
                                    If remoteClient.OpenConnection(1) = True Then
                                        Dim responce As Short = remoteClient.PLAY_SynchPlayList(opt)
                                        remoteClient.CloseConnection()
                                    End If
                                End If
                            Next
                            remoteClient = Nothing
                        End If
                    End If
                End If
            Else
                ' Zeroed for non-master roles as well, so each item's delay starts from its own
                ' advance.
                Me.FGV_AccululatedCounter = 0
            End If
        End If
        iCurrent = 0
        ' Listener roles leave tmr_FG_ClipPlaylist stopped, because the tick handler stopped it on
        ' entry.
        If FGVPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource Or FGVPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.Independant Then
            tmr_FG_ClipPlaylist.Start()
        End If
    End Sub
    ''' <summary>
    ''' Advances the foreground clip list when the player reports that the current clip's position
    ''' has reached its duration on the FG clip layer. Surface code 7 is used for the event and the
    ''' remote sync.
    ''' </summary>
    Private Sub FG_ClipPlaylist_Tick_Video()
        'this function just advances the playlist pointer then it plays whatever clip the playlist engine got advanced to

        'BG & FG playlists automatically advance even if they are slideshows , this is because its 
        'assumed that the User doesnt intentionally put a lot of pictures in the FG & BG.  So the tmx_VisibleSlideShow
        'timer really isnt used in that case.

        'This timer tries to advance unless
        'A.) There is no playlist
        'B.) There is a playlist but there playlists last clip was  player and there are no more players
showme_again:


        ' Returning on abort skips the restart, and the tick handler has already stopped the
        ' timer, so foreground polling ends here.
        If frmUI.aborting Then
            Exit Sub
        End If
        Dim l_Duration As Double = frmUI.mvp.getClipDuration(Me._3DIndex, _3DLayers.FG_ClipLayer, True)
        If frmUI.aborting Then
            Exit Sub
        End If
        Dim l_Position As Double

        l_Position = frmUI.mvp.getClipPosition(Me._3DIndex, _3DLayers.FG_ClipLayer, True)
        ' Both values must be positive. Example: duration 8.0 and position 7.9 waits, and position
        ' 8.0 advances.
        If l_Duration > 0 And l_Position > 0 Then
            If l_Position >= l_Duration Then

                Me.FGV_AdvancePlaylistPointer()
                If Me.FGVPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource Then
                    RaiseEvent MasterPlayListUpdate(Me._3DIndex, 7, FGVPlaylist.CurrentPlayListItem)
                    ' Zeroing here keeps the count that the tick handler adds during video
                    ' playback from cutting short a following image item's delay.
                    Me.FGV_AccululatedCounter = 0
                    If glob_RemoteServersCollection Is Nothing = False Then
                        If glob_RemoteServersCollection.Servers Is Nothing = False Then
                            If glob_RemoteServersCollection.Servers.Length > 0 Then
                                Dim remoteClient As New IxmeVik.clsExternalControlClient
                                Dim opt As New clsRemoteClipOption
                                opt.shTargetSurface = 7
                                opt.TargetVariable = FGVPlaylist.CurrentPlayListItem
                                For Each client In glob_RemoteServersCollection.Servers
                                    ' Loopback entries are skipped, as in the other layers.
                                    If client.ServerIPAddress <> "127.0.0.1" And client.ServerIPAddress.ToUpper <> "LOCALHOST" Then
                                        remoteClient.PrimaryRemoteIPAddress = client.ServerIPAddress
                                        If glob_ProgramSettings.RemoteTCPPort <> "" And glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Contains("TCP") = True Then

                                            Dim parts() As String = glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Split(":")
                                            If parts Is Nothing = False Then
                                                If parts.Length = 2 Then
                                                    Dim iPort As Integer
                                                    If parts(1) Is Nothing = False AndAlso Integer.TryParse(parts(1), iPort) Then
                                                        remoteClient.RemotePort = iPort
                                                    Else
                                                        remoteClient.RemotePort = 1001
                                                    End If
                                                Else
                                                    remoteClient.RemotePort = 1001
                                                End If
                                            Else
                                                remoteClient.RemotePort = 1001
                                            End If
                                        Else
                                            remoteClient.RemotePort = 1001
                                        End If
                                        If remoteClient.OpenConnection(1) = True Then
                                            Dim responce As Short = remoteClient.PLAY_SynchPlayList(opt)
                                            remoteClient.CloseConnection()
                                        End If
                                    End If
                                Next
                                remoteClient = Nothing
                            End If
                        End If
                    End If
                Else
                    Me.FGV_AccululatedCounter = 0
                End If
            End If
        End If

        ' Master and independent roles keep polling even while the clip is still playing.
        If FGVPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource Or FGVPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.Independant Then
            tmr_FG_ClipPlaylist.Start()
        End If
    End Sub

    ''' <summary>
    ''' Moves the foreground clip list and starts the new item through ProcessPlayList(7), under the
    ''' same argument rules as BGV_AdvancePlaylistPointer. No arguments step forward by one. A
    ''' channel and an index together jump to that index for listener roles, and a single argument
    ''' does nothing.
    ''' </summary>
    Public Sub FGV_AdvancePlaylistPointer(Optional ByVal CalledBy As Short = -1, Optional ByVal iPlayIndex As Integer = -1)

        If FGVPlaylist Is Nothing Then
            Exit Sub
        End If
        If FGVPlaylist.PlaylistItems Is Nothing = False Then

            If FGVPlaylist.PlaylistItems.Length > 0 Then
                If (iPlayIndex < 0) And (CalledBy < 0) Then
                    FGVPlaylist.CurrentPlayListItem += 1
                    ProcessPlayList(7)
                ElseIf (iPlayIndex >= 0) And (CalledBy >= 0) Then
                    ' A channel's own update is ignored, because its list has already been
                    ' advanced.
                    If Me._3DIndex = CalledBy Then
                        Exit Sub
                    End If
                    If FGVPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.ListenToLocalMaster Then
                        ' A local listener follows only the channel named in TimingSrcChannel.
                        If FGVPlaylist.TimingSrcChannel = CalledBy Then
                            FGVPlaylist.CurrentPlayListItem = iPlayIndex


                            ProcessPlayList(7)

                        End If
                    ElseIf FGVPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.ListenToNetworkMaster Then
                        ' A network listener accepts the index without comparing CalledBy to
                        ' TimingSrcChannel.
                        FGVPlaylist.CurrentPlayListItem = iPlayIndex

                        ProcessPlayList(7)

                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Timer handler for the background bug list, surface code 4. Unlike the clip lists, it does
    ''' the delay check inline and handles only Template items.
    ''' </summary>
    Private Sub tmrBGBugPlaylist_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmr_BG_BugPlaylist.Tick

        tmr_BG_BugPlaylist.Interval = globPlaylistTimerInterval

        'stop the transition timer
        tmr_BG_BugPlaylist.Stop()

        ' The counter is in milliseconds and grows by one timer interval per tick.
        BG_BUG_AccululatedCounter += globPlaylistTimerInterval
showme_again:

        ' A null, cancelled, non-running or itemless list stops the timer and zeroes the counter.
        If BG_BugPlaylist Is Nothing = False AndAlso BG_BugPlaylist.PlayList_Cancel = False AndAlso BG_BugPlaylist.RunningPlaylistMode AndAlso BG_BugPlaylist.PlaylistItems Is Nothing = False Then
            ' Items of any other source type skip both the advance and the restart, so the timer
            ' stays stopped and the counter keeps its value.
            If BG_BugPlaylist.PlaylistItems(BG_BugPlaylist.CurrentPlayListItem).SrcType = clsPlayFile2XML.PlayListItem.SRCTypes.Template Then

                Dim iCurrent As Double = BG_BugPlaylist.PlaylistItems(BG_BugPlaylist.CurrentPlayListItem).DelayInSeconds
                If iCurrent <= 0 Then
                    ' A zero or negative delay becomes 1 second, which is 1000 ms once
                    ' multiplied.
                    iCurrent = 1
                Else
                End If
                iCurrent = iCurrent * 1000  '1000 milliseconds per second
                ' Example: a 1.5 second delay gives 1500 ms. With 500 ms per tick, the third tick
                ' reaches 1500 and advances.
                If (BG_BUG_AccululatedCounter >= iCurrent) Then

                    BG_BUG_AdvancePlaylistPointer()
                    If BG_BugPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource Then
                        ' Surface code 4 marks the background bug list for local listeners and in
                        ' the TCP message.
                        RaiseEvent MasterPlayListUpdate(Me._3DIndex, 4, BG_BugPlaylist.CurrentPlayListItem)
                        BG_BUG_AccululatedCounter = 0
                        If glob_RemoteServersCollection Is Nothing = False Then
                            If glob_RemoteServersCollection.Servers Is Nothing = False Then
                                If glob_RemoteServersCollection.Servers.Length > 0 Then
                                    Dim remoteClient As New IxmeVik.clsExternalControlClient
                                    Dim opt As New clsRemoteClipOption
                                    opt.shTargetSurface = 4
                                    opt.TargetVariable = BG_BugPlaylist.CurrentPlayListItem
                                    For Each client In glob_RemoteServersCollection.Servers
                                        ' Loopback addresses are skipped, and each remaining
                                        ' server gets its own connection.
                                        If client.ServerIPAddress <> "127.0.0.1" And client.ServerIPAddress.ToUpper <> "LOCALHOST" Then
                                            remoteClient.PrimaryRemoteIPAddress = client.ServerIPAddress
                                            ' Port 1001 is used unless the setting has the form
                                            ' "TCP:n" with a numeric n.
                                            If glob_ProgramSettings.RemoteTCPPort <> "" And glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Contains("TCP") = True Then

                                                Dim parts() As String = glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Split(":")
                                                If parts Is Nothing = False Then
                                                    If parts.Length = 2 Then
                                                        Dim iPort As Integer
                                                        If parts(1) Is Nothing = False AndAlso Integer.TryParse(parts(1), iPort) Then
                                                            remoteClient.RemotePort = iPort
                                                        Else
                                                            remoteClient.RemotePort = 1001
                                                        End If
                                                    Else
                                                        remoteClient.RemotePort = 1001
                                                    End If
                                                Else
                                                    remoteClient.RemotePort = 1001
                                                End If
                                            Else
                                                remoteClient.RemotePort = 1001
                                            End If
                                            ' A server that cannot be opened is skipped, and the
                                            ' response code is not checked.
                                            If remoteClient.OpenConnection(1) = True Then
                                                Dim responce As Short = remoteClient.PLAY_SynchPlayList(opt)
                                                remoteClient.CloseConnection()
                                            End If
                                        End If
                                    Next
                                    remoteClient = Nothing
                                End If
                            End If
                        End If
                    Else
                        ' The counter is zeroed on every advance, whatever the role.
                        BG_BUG_AccululatedCounter = 0
                    End If
                End If
                iCurrent = 0
                ' The timer is restarted only inside the Template branch, and only for master and
                ' independent roles.
                If BG_BugPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource Or BG_BugPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.Independant Then
                    tmr_BG_BugPlaylist.Start()
                End If

            End If

        Else
            tmr_BG_BugPlaylist.Stop()
            BG_BUG_AccululatedCounter = 0
        End If


    End Sub
    ''' <summary>
    ''' Moves the background bug list and starts the new item through ProcessPlayList(4). No
    ''' arguments step forward by one. A channel and an index together jump to that index for
    ''' ListenToLocalMaster when the channel matches TimingSrcChannel, or for ListenToNetworkMaster
    ''' from any other channel.
    ''' </summary>
    Public Sub BG_BUG_AdvancePlaylistPointer(Optional ByVal CalledBy As Short = -1, Optional ByVal iPlayIndex As Integer = -1)
        If BG_BugPlaylist Is Nothing Then
            Exit Sub
        End If
        If BG_BugPlaylist.PlaylistItems Is Nothing = False Then

            If BG_BugPlaylist.PlaylistItems.Length > 0 Then
                If (iPlayIndex < 0) And (CalledBy < 0) Then
                    BG_BugPlaylist.CurrentPlayListItem += 1
                    ProcessPlayList(4)
                ElseIf (iPlayIndex >= 0) And (CalledBy >= 0) Then
                    ' Calls naming this channel are ignored, so a master does not re-apply its own
                    ' update.
                    If Me._3DIndex = CalledBy Then
                        Exit Sub
                    End If
                    If BG_BugPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.ListenToLocalMaster Then
                        ' Example: with TimingSrcChannel 2, only calls with CalledBy 2 move this
                        ' list.
                        If BG_BugPlaylist.TimingSrcChannel = CalledBy Then
                            BG_BugPlaylist.CurrentPlayListItem = iPlayIndex


                            ProcessPlayList(4)

                        End If
                    ElseIf BG_BugPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.ListenToNetworkMaster Then

                        ' A network listener jumps straight to the given index.
                        BG_BugPlaylist.CurrentPlayListItem = iPlayIndex
                        ProcessPlayList(4)


                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Timer handler for the foreground bug list, surface code 6. It follows the same sequence as
    ''' the background bug handler: reset the interval, stop, accumulate, then check the delay of
    ''' Template items only.
    ''' </summary>
    Private Sub tmrFGBugPlaylist_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmr_FG_BugPlaylist.Tick

        tmr_FG_BugPlaylist.Interval = globPlaylistTimerInterval

        'stop the transition timer
        tmr_FG_BugPlaylist.Stop()

        ' The counter is in milliseconds and grows by the Interval set above on each tick.
        FG_BUG_AccululatedCounter += globPlaylistTimerInterval
showme_again:

        If FG_BugPlaylist Is Nothing = False AndAlso FG_BugPlaylist.PlayList_Cancel = False AndAlso FG_BugPlaylist.RunningPlaylistMode AndAlso FG_BugPlaylist.PlaylistItems Is Nothing = False Then
            ' Any non-Template item leaves the timer stopped until something restarts it.
            If FG_BugPlaylist.PlaylistItems(FG_BugPlaylist.CurrentPlayListItem).SrcType = clsPlayFile2XML.PlayListItem.SRCTypes.Template Then
                Dim iCurrent As Double = FG_BugPlaylist.PlaylistItems(FG_BugPlaylist.CurrentPlayListItem).DelayInSeconds
                If iCurrent <= 0 Then
                    ' A zero or negative delay becomes 1 second, which is 1000 ms once
                    ' multiplied.
                    iCurrent = 1
                Else
                End If
                iCurrent = iCurrent * 1000  '1000 milliseconds per second
                ' Example: a delay of 0 is treated as 1 second, so the counter must reach 1000
                ' before the list moves.
                If (FG_BUG_AccululatedCounter >= iCurrent) Then

                    FG_BUG_AdvancePlaylistPointer()
                    If FG_BugPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource Then
                        ' Surface code 6 marks the foreground bug list for local listeners and in
                        ' the TCP message.
                        RaiseEvent MasterPlayListUpdate(Me._3DIndex, 6, FG_BugPlaylist.CurrentPlayListItem)
                        FG_BUG_AccululatedCounter = 0
                        If glob_RemoteServersCollection Is Nothing = False Then
                            If glob_RemoteServersCollection.Servers Is Nothing = False Then
                                If glob_RemoteServersCollection.Servers.Length > 0 Then
                                    Dim remoteClient As New IxmeVik.clsExternalControlClient
                                    Dim opt As New clsRemoteClipOption
                                    opt.shTargetSurface = 6
                                    opt.TargetVariable = FG_BugPlaylist.CurrentPlayListItem
                                    For Each client In glob_RemoteServersCollection.Servers
                                        If client.ServerIPAddress <> "127.0.0.1" And client.ServerIPAddress.ToUpper <> "LOCALHOST" Then
                                            remoteClient.PrimaryRemoteIPAddress = client.ServerIPAddress
                                            ' A setting such as "TCP:1200" gives port 1200, and
                                            ' anything else gives 1001.
                                            If glob_ProgramSettings.RemoteTCPPort <> "" And glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Contains("TCP") = True Then

                                                Dim parts() As String = glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Split(":")
                                                If parts Is Nothing = False Then
                                                    If parts.Length = 2 Then
                                                        Dim iPort As Integer
                                                        If parts(1) Is Nothing = False AndAlso Integer.TryParse(parts(1), iPort) Then
                                                            remoteClient.RemotePort = iPort
                                                        Else
                                                            remoteClient.RemotePort = 1001
                                                        End If
                                                    Else
                                                        remoteClient.RemotePort = 1001
                                                    End If
                                                Else
                                                    remoteClient.RemotePort = 1001
                                                End If
                                            Else
                                                remoteClient.RemotePort = 1001
                                            End If
                                            ' Each server is opened, sent the sync and closed in
                                            ' turn, and a failed open moves on to the next server.
                                            If remoteClient.OpenConnection(1) = True Then
                                                Dim responce As Short = remoteClient.PLAY_SynchPlayList(opt)
                                                remoteClient.CloseConnection()
                                            End If
                                        End If
                                    Next
                                    remoteClient = Nothing
                                End If
                            End If
                        End If
                    Else
                        FG_BUG_AccululatedCounter = 0
                    End If
                End If
                iCurrent = 0
                ' Listener roles are not restarted here and follow the master through
                ' FG_BUG_AdvancePlaylistPointer instead.
                If FG_BugPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource Or FG_BugPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.Independant Then

                    tmr_FG_BugPlaylist.Start()
                End If

            End If
        Else
            ' Stopping and zeroing the counter here means a restarted list counts its first delay
            ' from zero.
            tmr_FG_BugPlaylist.Stop()
            FG_BUG_AccululatedCounter = 0
        End If

    End Sub
    ''' <summary>
    ''' Moves the foreground bug list and starts the new item through ProcessPlayList(6). With no
    ''' arguments it steps forward by one. With both a channel and an index it jumps to that index,
    ''' subject to the same role and channel rules as the other AdvancePlaylistPointer methods. A
    ''' single argument does nothing.
    ''' </summary>
    Public Sub FG_BUG_AdvancePlaylistPointer(Optional ByVal CalledBy As Short = -1, Optional ByVal iPlayIndex As Integer = -1)
        If FG_BugPlaylist Is Nothing Then
            Exit Sub
        End If
        If FG_BugPlaylist.PlaylistItems Is Nothing = False Then

            If FG_BugPlaylist.PlaylistItems.Length > 0 Then
                If (iPlayIndex < 0) And (CalledBy < 0) Then
                    FG_BugPlaylist.CurrentPlayListItem += 1
                    ProcessPlayList(6)
                ElseIf (iPlayIndex >= 0) And (CalledBy >= 0) Then
                    ' Updates that name this channel are dropped, because its list has already
                    ' advanced.
                    If Me._3DIndex = CalledBy Then
                        Exit Sub
                    End If
                    If FG_BugPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.ListenToLocalMaster Then
                        ' A local listener applies the index only when CalledBy equals
                        ' TimingSrcChannel.
                        If FG_BugPlaylist.TimingSrcChannel = CalledBy Then
                            FG_BugPlaylist.CurrentPlayListItem = iPlayIndex


                            ProcessPlayList(6)
                        End If
                    ElseIf FG_BugPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.ListenToNetworkMaster Then
                        ' A network listener applies the index from any other channel.
                        FG_BugPlaylist.CurrentPlayListItem = iPlayIndex


                        ProcessPlayList(6)

                    End If
                End If
            End If
        End If

    End Sub
End Class
