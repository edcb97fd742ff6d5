' Keeps the foreground-clip and two bug playlists of a play-control panel in step across local
' windows and remote servers, and polls the background clip layer to refresh its buttons and
' labels. Each bug playlist has a timer whose tick adds the timer interval to a millisecond
' counter and, once the current template item's delay is reached, advances that playlist through
' its AdvancePlaylistPointer method. When a playlist is the master clock source, the new index is
' raised through MasterPlayListUpdate for local windows and sent over TCP to each remote server
' that is not loopback. Listening windows take that index through the same AdvancePlaylistPointer
' methods, which also step the pointer locally when called with no arguments. Label text goes
' through a BeginInvoke wrapper so the setters can be called from any thread.
Imports IxmeVik.clsPlayFile2XML
Imports System.ComponentModel
Imports System.IO
Imports System.Threading.Thread
Imports System.Xml.XPath
Imports System.Timers

Partial Public Class uc_PlayCntrl
    Inherits System.Windows.Forms.UserControl

#Region "FGV Eventhandlers and helper functions"

    ''' <summary>
    ''' Two call shapes are accepted. With both arguments left at -1 the pointer moves forward by
    ''' one. With both arguments 0 or more, the sender's window index and its playlist index are
    ''' applied according to this playlist's timing role. A mixed call, such as CalledBy 2 with
    ''' iPlayIndex -1, falls through both branches and changes nothing.
    ''' </summary>
    Public Sub FGV_AdvancePlaylistPointer(Optional ByVal CalledBy As Short = -1, Optional iPlayIndex As Integer = -1)
        ' Exits quietly while no playlist or no items are loaded, so neither branch below ever
        ' runs against an empty list.
        If FGVPlaylist Is Nothing Then Exit Sub
        If FGVPlaylist.PlaylistItems Is Nothing Then Exit Sub
        If FGVPlaylist.PlaylistItems.Length <= 0 Then Exit Sub
        If iPlayIndex < 0 And CalledBy < 0 Then
            '1) Request to increment Playlist pointer From ThisWindow...
            '       so Increment This clip's playlist pointer and send commands to
            '       OTHER windows if timing is tied - set by user via radio buttons
            FGVPlaylist.CurrentPlayListItem += 1
            ' The advanced pointer is handed to ProcessPlayList for the FG clip channel. No master
            ' broadcast happens here; FG_SendVideoPlaylistSynch does that separately.
            ProcessPlayList(clsPlayFile2XML.CHANNEL_NUMBER.chnFG_ClipLayer)
            Exit Sub
        End If
        If iPlayIndex >= 0 And CalledBy >= 0 Then
            '2) Given the change came from ANOTHER winsow, this window must set itself
            'to the index of the incoming window IF AND ONLY IF the source window index matches
            'the setting in the mySyncWindow...

            'Now we must set The current playlist pointer to Match.
            If _3DIndex <> CalledBy Then
                ' A window never applies an index it raised itself, because CalledBy must differ
                ' from _3DIndex. A local listener only follows the one window named in
                ' TimingSrcChannel. For example, with TimingSrcChannel 1, a call with CalledBy 1
                ' and iPlayIndex 4 sets the pointer to 4, while the same call from window 2 is
                ' ignored.
                If Me.FGVPlaylist.TimingRole = PlaylistTimingRole.ListenToLocalMaster Then
                    'Is this new index posting from our target window?
                    If Me.FGVPlaylist.TimingSrcChannel = CalledBy Then
                        'Yes Master Window has changed - so we must complyto our mySyncWindow's index, like it or not :)
                        FGVPlaylist.CurrentPlayListItem = iPlayIndex
                        'so clean house
                        ProcessPlayList(clsPlayFile2XML.CHANNEL_NUMBER.chnFG_ClipLayer)
                        Exit Sub
                    End If
                End If

                ' A network listener accepts the index from any other window without checking
                ' TimingSrcChannel. MasterClockSource and Independant roles match neither test, so
                ' an incoming index leaves their pointer unchanged.
                If Me.FGVPlaylist.TimingRole = PlaylistTimingRole.ListenToNetworkMaster Then
                    'Yes Master Window has changed - so we must complyto our mySyncWindow's index, like it or not :)
                    FGVPlaylist.CurrentPlayListItem = iPlayIndex
                    'so clean house
                    ProcessPlayList(clsPlayFile2XML.CHANNEL_NUMBER.chnFG_ClipLayer)
                End If

            End If
        End If
    End Sub


    ''' <summary>
    ''' Runs only when this FG clip playlist is the master clock source. It announces the current
    ''' index rather than advancing it: first to local windows through the event, then to each
    ''' remote server.
    ''' </summary>
    Public Sub FG_SendVideoPlaylistSynch()
        If FGVPlaylist.TimingRole <> PlaylistTimingRole.MasterClockSource Then Exit Sub
        RaiseEvent MasterPlayListUpdate(Me._3DIndex, clsPlayFile2XML.CHANNEL_NUMBER.chnFG_ClipLayer, FGVPlaylist.CurrentPlayListItem)


        ' Restarting the FG clip counter at 0 makes the next delay for the master be measured from
        ' this broadcast.
        FGV_AccululatedCounter = 0

        'Send Message to remote Servers!
        If (glob_RemoteServersCollection IsNot Nothing) AndAlso (glob_RemoteServersCollection.Servers IsNot Nothing) AndAlso (glob_RemoteServersCollection.Servers.Length > 0) Then
            ' One client object serves every server in turn; the address and port are reset on
            ' each pass of the loop.
            Dim myCLient As New clsExternalControlClient()
            Dim myCmds As New ucExternalCntrl_TCP.clsRemoteClipOption()
            ' Remote peers receive the layer name as text and the playlist index as a string. For
            ' example, index 3 is sent as "3".
            myCmds.sTargetSurfaceName = _3DLayers.FG_ClipLayer.ToString()
            myCmds.TargetVariable = CStr(FGVPlaylist.CurrentPlayListItem)

            For Each Server As clsRemoteServerCollection.clsRemoteServer In glob_RemoteServersCollection.Servers
                ' Loopback entries are skipped because windows on this machine already receive the
                ' index through MasterPlayListUpdate. The "localhost" test ignores case; the IP
                ' test is an exact string match.
                If (Server.ServerIPAddress <> "127.0.0.1") And (Server.ServerIPAddress.ToUpper <> "LOCALHOST") Then

                    myCLient.PrimaryRemoteIPAddress = Server.ServerIPAddress

                    ' RemoteTCPPort is expected as "TCP:<port>". It is trimmed, upper-cased and
                    ' split on ':', so " tcp:2000 " gives port 2000. An empty setting, one without
                    ' "TCP", a value with no second part or more than one colon, or a non-numeric
                    ' port such as "TCP:abc" all fall back to port 1001.
                    If (glob_ProgramSettings.RemoteTCPPort <> "") And (glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Contains("TCP")) Then
                        Dim sa() As String = glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Split(":")
                        If sa IsNot Nothing Then
                            If sa.Length = 2 Then
                                Dim iPort As Integer
                                If sa(1) IsNot Nothing AndAlso Integer.TryParse(sa(1), iPort) Then
                                    myCLient.RemotePort = iPort
                                Else
                                    myCLient.RemotePort = 1001
                                End If
                            Else
                                myCLient.RemotePort = 1001
                            End If
                        Else
                            myCLient.RemotePort = 1001
                        End If
                    Else
                        myCLient.RemotePort = 1001
                    End If

                    ' A server that cannot be opened is skipped without logging, and the loop
                    ' moves on to the next server.
                    If myCLient.OpenConnection(1) Then
                        myCLient.PLAY_SynchPlayList(myCmds)
                        myCLient.CloseConnection()
                    End If
                End If
            Next
            myCLient = Nothing
        End If
    End Sub

#End Region
#Region "BG_Bug Eventhandlers and helper functions"

    ''' <summary>
    ''' The timer is stopped on entry and restarted at the end only for MasterClockSource or
    ''' Independant playlists. Listener playlists therefore do not time themselves and move only
    ''' when an index arrives through BG_BUG_AdvancePlaylistPointer. The interval is re-read each
    ''' tick so a change to globPlaylistTimerInterval takes effect on the next start.
    ''' </summary>
    Private Sub tmrBGBugPlaylist_Tick(sender As Object, e As EventArgs) Handles tmr_BG_BugPlaylist.Tick

        tmr_BG_BugPlaylist.Interval = globPlaylistTimerInterval
        tmr_BG_BugPlaylist.Stop()
        ' The counter is in milliseconds and grows by one timer interval per tick.
        BG_BUG_AccululatedCounter += globPlaylistTimerInterval

        ' The plain And evaluates every operand, including the members of BG_BugPlaylist. If the
        ' playlist is cancelled, not in running mode or has no items, the else branch stops the
        ' timer and clears the counter.
        If (Me.BG_BugPlaylist IsNot Nothing) And (Not Me.BG_BugPlaylist.PlayList_Cancel) And (Me.BG_BugPlaylist.RunningPlaylistMode) And (Me.BG_BugPlaylist.PlaylistItems IsNot Nothing) Then
            ' Only template items are timed here. For any other source type the tick skips the
            ' restart below, so the timer stays stopped.
            If (Me.BG_BugPlaylist.PlaylistItems(Me.BG_BugPlaylist.CurrentPlayListItem).SrcType = PlayListItem.SRCTypes.Template) Then
                Dim PlayNextTime As Double

                PlayNextTime = Me.BG_BugPlaylist.PlaylistItems(Me.BG_BugPlaylist.CurrentPlayListItem).DelayInSeconds
                ' The delay is converted from seconds to milliseconds to match the counter. With a
                ' 100 ms interval and DelayInSeconds 5, PlayNextTime is 5000 and the pointer
                ' advances on the 50th tick. A delay of 0 or less becomes 1000.0, which is
                ' 1,000,000 ms after scaling.
                If PlayNextTime <= 0 Then PlayNextTime = 1000.0
                PlayNextTime *= 1000

                If BG_BUG_AccululatedCounter >= PlayNextTime Then
                    ' The pointer advances before the broadcast, so the event and the remote
                    ' servers receive the new index.
                    BG_BUG_AdvancePlaylistPointer()

                    ' Only a master clears its counter after the broadcast. A non-master clears it
                    ' in the else branch, so every role starts timing the next item from zero.
                    If (BG_BugPlaylist.TimingRole = PlaylistTimingRole.MasterClockSource) Then
                        RaiseEvent MasterPlayListUpdate(Me._3DIndex, clsPlayFile2XML.CHANNEL_NUMBER.chnBG_Bug, BG_BugPlaylist.CurrentPlayListItem)
                        BG_BUG_AccululatedCounter = 0

                        'Send Message to remote Servers!
                        If (glob_RemoteServersCollection IsNot Nothing) AndAlso (glob_RemoteServersCollection.Servers IsNot Nothing) AndAlso (glob_RemoteServersCollection.Servers.Length > 0) Then
                            Dim myCLient As New clsExternalControlClient()
                            Dim myCmds As New ucExternalCntrl_TCP.clsRemoteClipOption()
                            ' This uses the same per-server send and port parsing as
                            ' FG_SendVideoPlaylistSynch, but targets the BG_Bug layer name.
                            myCmds.sTargetSurfaceName = _3DLayers.BG_Bug.ToString()
                            myCmds.TargetVariable = CStr(BG_BugPlaylist.CurrentPlayListItem)

                            For Each Server As clsRemoteServerCollection.clsRemoteServer In glob_RemoteServersCollection.Servers
                                If (Server.ServerIPAddress <> "127.0.0.1") And (Server.ServerIPAddress.ToUpper <> "LOCALHOST") Then

                                    myCLient.PrimaryRemoteIPAddress = Server.ServerIPAddress

                                    If (glob_ProgramSettings.RemoteTCPPort <> "") And (glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Contains("TCP")) Then
                                        Dim sa() As String = glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Split(":")
                                        If sa IsNot Nothing Then
                                            If sa.Length = 2 Then
                                                Dim iPort As Integer
                                                If sa(1) IsNot Nothing AndAlso Integer.TryParse(sa(1), iPort) Then
                                                    myCLient.RemotePort = iPort
                                                Else
                                                    myCLient.RemotePort = 1001
                                                End If
                                            Else
                                                myCLient.RemotePort = 1001
                                            End If
                                        Else
                                            myCLient.RemotePort = 1001
                                        End If
                                    Else
                                        myCLient.RemotePort = 1001
                                    End If

                                    If myCLient.OpenConnection(1) Then
                                        myCLient.PLAY_SynchPlayList(myCmds)
                                        myCLient.CloseConnection()
                                    End If
                                End If
                            Next
                            myCLient = Nothing
                        End If
                    Else
                        BG_BUG_AccululatedCounter = 0
                    End If
                End If
                ' PlayNextTime is recomputed from the current item on every tick, so the value 0
                ' set here is not read again.
                PlayNextTime = 0
                If (Me.BG_BugPlaylist.TimingRole = PlaylistTimingRole.MasterClockSource) Or (Me.BG_BugPlaylist.TimingRole = PlaylistTimingRole.Independant) Then
                    tmr_BG_BugPlaylist.Start()
                End If
            End If
        Else
            tmr_BG_BugPlaylist.Stop()
            BG_BUG_AccululatedCounter = 0
        End If
    End Sub
    ''' <summary>
    ''' Follows the same call rules as FGV_AdvancePlaylistPointer. It applies them to BG_BugPlaylist
    ''' and hands the result to ProcessPlayList for the BG_Bug channel. The tick above calls it with
    ''' no arguments to step forward by one.
    ''' </summary>
    Public Sub BG_BUG_AdvancePlaylistPointer(Optional ByVal CalledBy As Short = -1, Optional iPlayIndex As Integer = -1)
        If BG_BugPlaylist Is Nothing Then Exit Sub
        If BG_BugPlaylist.PlaylistItems Is Nothing Then Exit Sub
        If BG_BugPlaylist.PlaylistItems.Length <= 0 Then Exit Sub

        If iPlayIndex < 0 And CalledBy < 0 Then
            '1) Request to increment Playlist pointer From ThisWindow...
            '       so Increment This clip's playlist pointer and send commands to
            '       OTHER windows if timing is tied - set by user via radio buttons
            BG_BugPlaylist.CurrentPlayListItem += 1
            ProcessPlayList(clsPlayFile2XML.CHANNEL_NUMBER.chnBG_Bug)
            Exit Sub
        End If
        If iPlayIndex >= 0 And CalledBy >= 0 Then
            '2) Given the change came from ANOTHER winsow, this window must set itself
            'to the index of the incoming window IF AND ONLY IF the source window index matches
            'the setting in the mySyncWindow...

            'Now we must set The current playlist pointer to Match.
            If _3DIndex <> CalledBy Then
                ' A local listener applies the index only from the window named in
                ' TimingSrcChannel. After a match it exits, so the network check below is not
                ' reached.
                If Me.BG_BugPlaylist.TimingRole = PlaylistTimingRole.ListenToLocalMaster Then
                    'Is this new index posting from our target window?
                    If Me.BG_BugPlaylist.TimingSrcChannel = CalledBy Then
                        'Yes Master Window has changed - so we must complyto our mySyncWindow's index, like it or not :)
                        BG_BugPlaylist.CurrentPlayListItem = iPlayIndex
                        'so clean house
                        ProcessPlayList(clsPlayFile2XML.CHANNEL_NUMBER.chnBG_Bug)
                        Exit Sub
                    End If
                End If

                ' A network listener takes the index from any other window. Master and Independant
                ' playlists ignore incoming indexes.
                If Me.BG_BugPlaylist.TimingRole = PlaylistTimingRole.ListenToNetworkMaster Then
                    'Yes Master Window has changed - so we must complyto our mySyncWindow's index, like it or not :)
                    BG_BugPlaylist.CurrentPlayListItem = iPlayIndex
                    'so clean house
                    ProcessPlayList(clsPlayFile2XML.CHANNEL_NUMBER.chnBG_Bug)
                End If
            End If
        End If
    End Sub
#End Region
#Region "FG_Bug Eventhandlers and helper functions"

    ''' <summary>
    ''' Mirrors the BG bug tick for FG_BugPlaylist. The timer is stopped on entry and restarted only
    ''' for master or independent roles. The FG_BUG counter gains one interval per tick.
    ''' </summary>
    Private Sub tmrFGBugPlaylist_Tick(sender As Object, e As EventArgs) Handles tmr_FG_BugPlaylist.Tick

        tmr_FG_BugPlaylist.Interval = globPlaylistTimerInterval
        tmr_FG_BugPlaylist.Stop()
        FG_BUG_AccululatedCounter += globPlaylistTimerInterval

        If (Me.FG_BugPlaylist IsNot Nothing) And (Not Me.FG_BugPlaylist.PlayList_Cancel) And (Me.FG_BugPlaylist.RunningPlaylistMode) And (Me.FG_BugPlaylist.PlaylistItems IsNot Nothing) Then
            ' Non-template items leave the timer stopped, as in the BG bug tick.
            If (Me.FG_BugPlaylist.PlaylistItems(Me.FG_BugPlaylist.CurrentPlayListItem).SrcType = PlayListItem.SRCTypes.Template) Then
                Dim PlayNextTime As Double

                PlayNextTime = Me.FG_BugPlaylist.PlaylistItems(Me.FG_BugPlaylist.CurrentPlayListItem).DelayInSeconds
                ' With the same conversion as the BG bug tick, DelayInSeconds 2.5 gives 2500 ms,
                ' and a delay of 0 or less gives 1,000,000 ms.
                If PlayNextTime <= 0 Then PlayNextTime = 1000.0
                PlayNextTime *= 1000

                If FG_BUG_AccululatedCounter >= PlayNextTime Then
                    FG_BUG_AdvancePlaylistPointer()
                    ' The master raises the new FG_Bug index for local windows, clears its
                    ' counter, then sends the index to each remote server that is not loopback.
                    If (FG_BugPlaylist.TimingRole = PlaylistTimingRole.MasterClockSource) Then
                        RaiseEvent MasterPlayListUpdate(Me._3DIndex, clsPlayFile2XML.CHANNEL_NUMBER.chnFG_Bug, FG_BugPlaylist.CurrentPlayListItem)

                        FG_BUG_AccululatedCounter = 0

                        'Send Message to remote Servers!
                        If (glob_RemoteServersCollection IsNot Nothing) AndAlso (glob_RemoteServersCollection.Servers IsNot Nothing) AndAlso (glob_RemoteServersCollection.Servers.Length > 0) Then
                            Dim myCLient As New clsExternalControlClient()
                            Dim myCmds As New ucExternalCntrl_TCP.clsRemoteClipOption()
                            myCmds.sTargetSurfaceName = _3DLayers.FG_Bug.ToString()
                            myCmds.TargetVariable = CStr(FG_BugPlaylist.CurrentPlayListItem)

                            For Each Server As clsRemoteServerCollection.clsRemoteServer In glob_RemoteServersCollection.Servers
                                If (Server.ServerIPAddress <> "127.0.0.1") And (Server.ServerIPAddress.ToUpper <> "LOCALHOST") Then

                                    myCLient.PrimaryRemoteIPAddress = Server.ServerIPAddress

                                    ' Port selection matches the other senders: the number after
                                    ' "TCP:" if it parses, otherwise 1001.
                                    If (glob_ProgramSettings.RemoteTCPPort <> "") And (glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Contains("TCP")) Then
                                        Dim sa() As String = glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Split(":")
                                        If sa IsNot Nothing Then
                                            If sa.Length = 2 Then
                                                Dim iPort As Integer
                                                If sa(1) IsNot Nothing AndAlso Integer.TryParse(sa(1), iPort) Then
                                                    myCLient.RemotePort = iPort
                                                Else
                                                    myCLient.RemotePort = 1001
                                                End If
                                            Else
                                                myCLient.RemotePort = 1001
                                            End If
                                        Else
                                            myCLient.RemotePort = 1001
                                        End If
                                    Else
                                        myCLient.RemotePort = 1001
                                    End If

                                    If myCLient.OpenConnection(1) Then
                                        myCLient.PLAY_SynchPlayList(myCmds)
                                        myCLient.CloseConnection()
                                    End If
                                End If
                            Next
                            myCLient = Nothing
                        End If
                    Else
                        ' A non-master only clears its counter here; its pointer follows the index
                        ' received from its master.
                        FG_BUG_AccululatedCounter = 0
                    End If
                End If
                PlayNextTime = 0
                ' Listener roles fall outside this test, so their timer is not restarted after
                ' this tick.
                If (Me.FG_BugPlaylist.TimingRole = PlaylistTimingRole.MasterClockSource) Or (Me.FG_BugPlaylist.TimingRole = PlaylistTimingRole.Independant) Then
                    tmr_FG_BugPlaylist.Start()
                End If
            End If
        Else
            tmr_FG_BugPlaylist.Stop()
            FG_BUG_AccululatedCounter = 0
        End If
    End Sub
    ''' <summary>
    ''' Same rules as FGV_AdvancePlaylistPointer, applied to FG_BugPlaylist and the FG_Bug channel.
    ''' </summary>
    Public Sub FG_BUG_AdvancePlaylistPointer(Optional ByVal CalledBy As Short = -1, Optional iPlayIndex As Integer = -1)
        If FG_BugPlaylist Is Nothing Then Exit Sub
        If FG_BugPlaylist.PlaylistItems Is Nothing Then Exit Sub
        If FG_BugPlaylist.PlaylistItems.Length <= 0 Then Exit Sub
        If iPlayIndex < 0 And CalledBy < 0 Then
            '1) Request to increment Playlist pointer From ThisWindow...
            '       so Increment This clip's playlist pointer and send commands to
            '       OTHER windows if timing is tied - set by user via radio buttons
            FG_BugPlaylist.CurrentPlayListItem += 1
            ProcessPlayList(clsPlayFile2XML.CHANNEL_NUMBER.chnFG_Bug)
            Exit Sub
        End If
        If iPlayIndex >= 0 And CalledBy >= 0 Then
            '2) Given the change came from ANOTHER winsow, this window must set itself
            'to the index of the incoming window IF AND ONLY IF the source window index matches
            'the setting in the mySyncWindow...

            'Now we must set The current playlist pointer to Match.
            If _3DIndex <> CalledBy Then
                ' The index is accepted only when it comes from the window named in
                ' TimingSrcChannel, and never from this window's own _3DIndex.
                If Me.FG_BugPlaylist.TimingRole = PlaylistTimingRole.ListenToLocalMaster Then
                    'Is this new index posting from our target window?
                    If Me.FG_BugPlaylist.TimingSrcChannel = CalledBy Then
                        'Yes Master Window has changed - so we must complyto our mySyncWindow's index, like it or not :)
                        FG_BugPlaylist.CurrentPlayListItem = iPlayIndex
                        'so clean house
                        ProcessPlayList(clsPlayFile2XML.CHANNEL_NUMBER.chnFG_Bug)
                        Exit Sub
                    End If
                End If

                ' A network listener follows any other window's index without checking the source
                ' channel.
                If Me.FG_BugPlaylist.TimingRole = PlaylistTimingRole.ListenToNetworkMaster Then
                    'Yes Master Window has changed - so we must complyto our mySyncWindow's index, like it or not :)
                    FG_BugPlaylist.CurrentPlayListItem = iPlayIndex
                    'so clean house
                    ProcessPlayList(clsPlayFile2XML.CHANNEL_NUMBER.chnFG_Bug)
                End If
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' The LED is created with the control but is added to gbox_Live only on PRO_3G models.
    ''' </summary>
    Private WithEvents LEDLive As Bulb.LedBulb = New Bulb.LedBulb()
    ''' <summary>
    ''' Both background workers already exist because their field initializers run before this body.
    ''' They are set up here to report progress and accept cancellation.
    ''' </summary>
    Sub New()
        InitializeComponent()
        ' Inicjalizacja BackgroundWorker z właściwości formularza
        If db_BG_bgWorker IsNot Nothing Then
            db_BG_bgWorker.WorkerReportsProgress = True ' Worker raportuje postęp
            db_BG_bgWorker.WorkerSupportsCancellation = True ' Worker może anulować operację
        End If
        ' Add any initialization after the InitializeComponent() call.
        If db_FG_bgWorker IsNot Nothing Then
            db_FG_bgWorker.WorkerReportsProgress = True ' Worker raportuje postęp
            db_FG_bgWorker.WorkerSupportsCancellation = True ' Worker może anulować operację
        End If
        ' An alpha of 50 out of 255 lets the content behind the position label show through while
        ' keeping its RGB colour.
        lblClipPositionBV.BackColor = Color.FromArgb(50, 32, 32, 32)
    End Sub

    ''' <summary>
    ''' On PRO_3G models the LED is placed over pic_liveLED with the same location and size,
    ''' coloured light green, and starts off. Exit Sub then keeps the group box visible. Every other
    ''' model hides the live group.
    ''' </summary>
    Private Sub uc_PlayCntrl_Load(sender As Object, e As EventArgs) Handles Me.Load
        If glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.PRO_3G Then
            LEDLive.Location = pic_liveLED.Location
            LEDLive.Size = pic_liveLED.Size
            LEDLive.Color = Color.LightGreen
            gbox_Live.Controls.Add(LEDLive)
            LEDLive.On = False
            Exit Sub
        End If
        gbox_Live.Visible = False
    End Sub

    Private QueuedSrcPath As String = ""
    Private LiveSrcPath As String = ""
    Private QueuedBugSRC As String = ""
    Private LiveBugSRC As String = ""
    Private QueuedPLayListSRC As String = ""
    ''' <summary>
    ''' Both last-used transition names start as "Crossfade".
    ''' </summary>
    Private sLastUsedFGClipTransition As String = "Crossfade"
    Private sLastUsedBGClipTransition As String = "Crossfade"

#Region "BG_Video Methods and Properties"
    '----------------------------------------------------------------
    '----------------THESE METHODS ARE SUBS TO HANDLE TIMERS---------
    '----------------------------------------------------------------
    Private sMediaDirectory As String = glob_ProgramSettings.ClipDirectory
    Private myZoom As Integer = 1
    Private POP_BGVMedia_Src As String = ""

    Private POP_FGVMedia_Src As String = ""


    ''' <summary>
    ''' Only the alpha channel changes to 25; each label keeps its current RGB colour.
    ''' </summary>
    Private Sub SetLabelOpacity()
        '90% Transparent
        lblClipPositionBV.BackColor = System.Drawing.Color.FromArgb(25, Me.lblClipPositionBV.BackColor)
        lblClipPositionNBV.BackColor = System.Drawing.Color.FromArgb(25, Me.lblClipPositionNBV.BackColor)
    End Sub
    ''' <summary>
    ''' When called off the UI thread, it re-posts itself through BeginInvoke and returns at once,
    ''' so the text changes later on the UI thread. Exceptions from BeginInvoke are swallowed, so
    ''' the update is simply lost.
    ''' </summary>
    Private Sub SetLabelText_ThreadSafe(ByVal Label As Label, ByVal text As String)
        If Label.InvokeRequired Then
            Dim d As New SetLabelText_Delegate(AddressOf SetLabelText_ThreadSafe)
            Try
                Me.BeginInvoke(d, New Object() {Label, text})
            Catch ex As Exception

            End Try
        Else
            Label.Text = text
        End If
    End Sub

    ''' <summary>
    ''' The timer is disabled while the poll runs, so the interval counts from the end of each poll
    ''' rather than overlapping it.
    ''' </summary>
    Private Sub tmr_BG_ClipProperties_Tick(sender As Object, e As EventArgs) Handles tmrBGClipProperties.Tick
        tmrBGClipProperties.Enabled = False
        Process_BG_VideoProperties()
        tmrBGClipProperties.Enabled = True
    End Sub

    ''' <summary>
    ''' Before each call into the player, the poll checks aborting and exits quietly if it is set.
    ''' The clip name is read once per poll, and a read failure is logged and ends the poll without
    ''' touching the buttons.
    ''' </summary>
    Private Sub Process_BG_VideoProperties()
        If My.Forms.frmUI.aborting() Then Exit Sub
        If My.Forms.frmUI.aborting() Then Exit Sub
        My.Forms.frmUI.mvp.getNextClipStatus(_3DIndex, _3DLayers.BG_ClipLayer)
        If My.Forms.frmUI.aborting() Then Exit Sub

        Dim PlayerState As _PlayerState = My.Forms.frmUI.mvp.getCurrentClipStatus(_3DIndex, _3DLayers.BG_ClipLayer)
        Dim sClipName As String = "NOTSET"
        Dim bError As Boolean = False
        Try
            sClipName = My.Forms.frmUI.mvp.getClipFileName(_3DIndex, _3DLayers.BG_ClipLayer)
        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                LOG.AddMSG("ucPlayCntrl->ProcessBGVideo->BG->getClipName Error:" & ex.Message.ToString(), True)
            Else
                LOG.AddMSG("ucPlayCntrl->ProcessBGVideo->BG->getClipName Error", True)
            End If
            bError = True
        End Try
        If bError Then Exit Sub

        ' "__BITMAP__" in any case makes the poll stop and close the BG clip layer.
        If sClipName IsNot Nothing AndAlso sClipName.ToUpper = "__BITMAP__" Then
            My.Forms.frmUI.mvp.stopClip(_3DIndex, _3DLayers.BG_ClipLayer)
            My.Forms.frmUI.mvp.closeClip(_3DIndex, _3DLayers.BG_ClipLayer)
        End If
        ' Nothing and the exact "__BITMAP__" are cleared to empty so the thumbnail and the checks
        ' below get a usable string.
        If sClipName = Nothing Or sClipName = "__BITMAP__" Then
            sClipName = String.Empty
        End If
        GrabThumb4Panel(_3DLayers.BG_ClipLayer, sClipName)

        ' A real clip name sets the buttons by player state. States not listed in the Select, if
        ' any, leave the buttons as they were but still pass the name to UpdateDB_BGV. An empty
        ' name resets to stopped and passes "" to the database update.
        If (sClipName.Trim <> "") And (sClipName.Trim.ToUpper <> "NOTSET") And (sClipName.Trim.ToUpper <> "__BITMAP__") Then
            Select Case PlayerState
                Case _PlayerState.Running
                    SetBGButtons_Running(sClipName)
                Case _PlayerState.Paused
                    SetBGButtons_Paused(sClipName)
                Case _PlayerState.Dimentioned, _PlayerState.Uninitialized, _PlayerState.Stopped
                    SetBGButtons_Stopped()
                Case _PlayerState.ClipError
                    SetBGButtons_Stopped()
            End Select
            UpdateDB_BGV(sClipName)
        Else
            SetBGButtons_Stopped()
            UpdateDB_BGV("")
        End If
    End Sub

    ''' <summary>
    ''' Truncates toward zero, then splits the result into minutes and seconds with a separate sign.
    ''' For example, 125.7 gives "02:05", -65 gives "-01:05" and -30 gives "-00:30". Minutes are
    ''' zero-padded to at least two digits, so 6000 seconds gives "100:00".
    ''' </summary>
    Private Function SecondsToTimeFormat(ByVal iTotalSeconds As Object) As String
        Dim iMinutes As Integer
        Dim iSeconds As Integer
        Dim bNegative As Boolean = False

        iMinutes = CInt(Math.Truncate(CDbl(iTotalSeconds)) \ 60)
        If iMinutes < 0 Then
            bNegative = True
            iMinutes = iMinutes * -1
        End If
        iSeconds = CInt(Math.Truncate(CDbl(iTotalSeconds)) Mod 60)
        If iSeconds < 0 Then
            bNegative = True
            iSeconds = iSeconds * -1
        End If

        Dim sSign As String = ""
        If bNegative Then
            sSign = "-"
        End If
        Return sSign & String.Format("{0:D2}:{1:D2}", iMinutes, iSeconds)
    End Function

    ''' <summary>
    ''' Returns the time remaining, not the elapsed position. With a duration of 90.5 and a position
    ''' of 30.2, the remaining 60.3 seconds show as "01:00". It returns "-/-" when the position is
    ''' negative and "" while aborting. A duration shorter than the position gives "00:00".
    ''' </summary>
    Private Function GetBGClipPosition() As String
        Dim sResult As String = ""
        Dim dPosition As Double = -1

        If My.Forms.frmUI.aborting() Then
            sResult = ""
            Return sResult
        End If

        dPosition = My.Forms.frmUI.mvp.getClipPosition(_3DIndex, _3DLayers.BG_ClipLayer, True)
        If dPosition < 0 Then
            sResult = "-/-"
        Else
            Dim dDuration As Double = -1
            If My.Forms.frmUI.aborting() Then
                sResult = ""
                Return sResult
            End If
            dDuration = My.Forms.frmUI.mvp.getClipDuration(_3DIndex, _3DLayers.BG_ClipLayer, True)
            If dDuration < 0 Then
                dDuration = 0
            End If
            Dim dRemaining As Double = 0
            If dDuration >= dPosition Then
                dRemaining = dDuration - dPosition
            End If
            If dRemaining >= 0 Then
                sResult = SecondsToTimeFormat(dRemaining)
            End If
        End If
        Return sResult
    End Function

    ''' <summary>
    ''' While the clip runs, the play/pause button shows Pause. The label shows only the file name,
    ''' and an invalid path leaves it blank.
    ''' </summary>
    Private Sub SetBGButtons_Running(ByVal sFilePath As String)
        cLblMBtn_StopBV.ButtonType = cLblMediaButton.MediaButtonType.StopButton
        cLblMBtn_PlayPauseBV.ButtonType = cLblMediaButton.MediaButtonType.PauseButton
        lblClipPositionBV.Visible = True
        SetLabelText_ThreadSafe(lblClipPositionBV, GetBGClipPosition())
        lblClipNameBV.Visible = True

        Dim sFileName As String = ""
        Dim fi As FileInfo = Nothing
        Dim iLoops As Integer
        Try
            fi = New FileInfo(sFilePath)
        Catch ex As Exception
            fi = Nothing
        End Try
        If fi IsNot Nothing Then
            sFileName = fi.Name
        End If
        fi = Nothing
        SetLabelText_ThreadSafe(lblClipNameBV, sFileName)

        lblLoopBV.Visible = True
        ' -255 marks "no loop count read". It stays in place while aborting, so the loop image is
        ' not changed. A count of 0 selects the mobius32 image and any other count selects x1_32.
        iLoops = -255
        If Not My.Forms.frmUI.aborting() Then
            iLoops = My.Forms.frmUI.mvp.getClipNumLoops(_3DIndex, _3DLayers.BG_ClipLayer)
            If iLoops <> -255 Then
                If iLoops = 0 Then
                    Try
                        SetLoopBVImage(My.Resources.mobius32)
                    Catch ex As Exception
                    End Try
                Else
                    Try
                        SetLoopBVImage(My.Resources.x1_32)
                    Catch ex As Exception
                    End Try
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as the running state except that the play/pause button shows Play, so the next press
    ''' resumes the clip.
    ''' </summary>
    Private Sub SetBGButtons_Paused(ByVal sFilePath As String)
        cLblMBtn_StopBV.ButtonType = cLblMediaButton.MediaButtonType.StopButton
        cLblMBtn_PlayPauseBV.ButtonType = cLblMediaButton.MediaButtonType.PlayButton
        lblClipPositionBV.Visible = True
        SetLabelText_ThreadSafe(lblClipPositionBV, GetBGClipPosition())
        lblClipNameBV.Visible = True

        Dim sFileName As String = ""
        Dim fi As FileInfo = Nothing
        Dim iLoops As Integer
        Try
            fi = New FileInfo(sFilePath)
        Catch ex As Exception
            fi = Nothing
        End Try
        If fi IsNot Nothing Then
            sFileName = fi.Name
        End If
        fi = Nothing
        SetLabelText_ThreadSafe(lblClipNameBV, sFileName)

        lblLoopBV.Visible = True
        iLoops = -255
        If Not My.Forms.frmUI.aborting() Then
            iLoops = My.Forms.frmUI.mvp.getClipNumLoops(_3DIndex, _3DLayers.BG_ClipLayer)
            If iLoops <> -255 Then
                If iLoops = 0 Then
                    Try
                        SetLoopBVImage(My.Resources.mobius32)
                    Catch ex As Exception
                    End Try
                Else
                    Try
                        SetLoopBVImage(My.Resources.x1_32)
                    Catch ex As Exception
                    End Try
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears and hides the position, name and loop labels, and sets both media buttons to None.
    ''' </summary>
    Private Sub SetBGButtons_Stopped()
        cLblMBtn_StopBV.ButtonType = cLblMediaButton.MediaButtonType.None
        cLblMBtn_PlayPauseBV.ButtonType = cLblMediaButton.MediaButtonType.None
        SetLabelText_ThreadSafe(lblClipPositionBV, "")
        lblClipPositionBV.Visible = False
        lblClipPositionBV.Invalidate()
        SetLabelText_ThreadSafe(lblClipNameBV, "")
        lblClipNameBV.Visible = False
        lblClipNameBV.Invalidate()
        lblLoopBV.Image = Nothing
        lblLoopBV.Visible = False
    End Sub

    ''' <summary>
    ''' Each My.Resources access yields a new Image, so the label keeps a clone and the Using block
    ''' disposes the passed-in copy. The old image is disposed only after the new one is assigned,
    ''' so the label never holds a disposed image.
    ''' </summary>
    Private Sub SetLoopBVImage(ByVal res As Image)
        Dim oldImage As Image = lblLoopBV.Image
        Using res
            lblLoopBV.Image = CType(res.Clone(), Image)
        End Using
        If oldImage IsNot Nothing Then oldImage.Dispose()
    End Sub

#End Region
#Region "BG_Video Methods and Properties"
    Private sLastPathPassedTo3D As String = ""

#End Region

#Region "Properties - Clip to Play ans Stop tos"

#End Region
#Region "Enumerators- Live Sources"

#End Region
#Region "Video Playlist Vars"

    ''' <summary>
    ''' The playlists are created with the control, but they are public fields that can be replaced.
    ''' That is why the AdvancePlaylistPointer methods still check them for Nothing.
    ''' </summary>
    Public BGVPlaylist As clsPlaylist = New clsPlaylist()
    Public BGV_AccululatedCounter As Double = 0

    Public FGVPlaylist As clsPlaylist = New clsPlaylist()
    ''' <summary>
    ''' Milliseconds counter for the FG clip playlist; FG_SendVideoPlaylistSynch sets it back to 0
    ''' after each master broadcast.
    ''' </summary>
    Public FGV_AccululatedCounter As Double = 0

#End Region
#Region "Video Playlist Vars"

    Public BG_BugPlaylist As clsPlaylist = New clsPlaylist()

#End Region

#Region "Video Playlist Vars"

    Public FG_BugPlaylist As clsPlaylist = New clsPlaylist()

#End Region
#Region " Background Graphics"


    Private _ForegroundGfxTemplate As clsGFXTemplate = New clsGFXTemplate()
    Private _BackgroundGfxTemplate As clsGFXTemplate = New clsGFXTemplate()

#End Region

    ''' <summary>
    ''' Both workers are set in the constructor to report progress and support cancellation.
    ''' </summary>
    Dim db_BG_bgWorker As New BackgroundWorker ' BackgroundWorker
    Dim db_FG_bgWorker As New BackgroundWorker ' BackgroundWorker

End Class
