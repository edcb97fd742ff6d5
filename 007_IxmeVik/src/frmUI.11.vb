' Processes the buttons linked to one media button in three passes over its LinkedGUIDList. Each
' pass finds a GUID's entry in glob_ButtonPage.MediaButtons by a trimmed, case-insensitive
' compare. The first pass counts remote-type entries to size an array of clsExternalControlClient
' slots. The second pass stops playlists and preloads local video and image clips, polling mvp for
' the next-clip status; it also hands audio, playlists, external commands and processes to their
' handlers and sends a setup command over TCP for each remote entry. The third pass starts what
' the second prepared, locally or on the remote hosts, and passes templates to their display; the
' passes must run in this order because the third relies on the preloads and on the client slots
' filled by the second.
Imports System.Threading
Imports System.Net.Sockets
Imports System.Management
Imports Bulb
Imports IxmeVik.clsBarValue
Imports Newtonsoft.Json

Partial Public Class frmUI
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' LinkList is only tested for Nothing; the GUIDs actually walked come from the LinkedGUIDList
    ''' of the button at ibtnIndex, whose LoopMedia flag is also used for audio playlists. ibtnIndex
    ''' must be a valid index into MediaButtons.
    ''' </summary>
    Private Sub ProcessLinkList(ByVal LinkList As List(Of String), ibtnIndex As Integer)

        ' Leaving here on Nothing skips all three passes, so no player is touched and no client is
        ' created.
        If LinkList Is Nothing Then Exit Sub
        ' index is shared by every GUID lookup; when a lookup finds nothing the loop ends with
        ' index equal to MediaButtons.Length, which is why bFound, not index, decides whether a
        ' button was found.
        Dim index As Integer
        ' Holds one slot per remote-type linked entry, filled in pass two and read in pass three
        ' and the final cleanup; it stays Nothing when no linked entry is remote, which makes both
        ' remote branches exit early.
        Dim oRemoteOptions As clsExternalControlClient() = Nothing
        ' A non-zero remote count also changes pass three: local video and image entries are then
        ' not played directly but started through the Displays loop in the remote branch.
        Dim nRemoteCount As Integer = 0
        Dim nImageVideoCount As Integer = 0

        ' Pass one only counts; nothing is loaded or sent. An entry is counted once per occurrence
        ' in the list, so a GUID listed twice gets two remote slots, matching how pass two claims
        ' one slot per occurrence.
        For Each sGUID As String In glob_ButtonPage.MediaButtons(ibtnIndex).LinkedGUIDList
            Dim bFound As Boolean = False
            If sGUID IsNot Nothing Then
                For index = 0 To glob_ButtonPage.MediaButtons.Length - 1
                    ' Surrounding spaces and letter case are ignored, e.g. " ab12 " matches
                    ' "AB12"; the first matching button wins.
                    If glob_ButtonPage.MediaButtons(index).ButtonGUID.Trim.ToUpper = sGUID.Trim.ToUpper Then
                        'found the button
                        bFound = True
                        Exit For
                    End If
                Next
            End If
            If bFound Then
                If glob_ButtonPage.MediaButtons.Length > index Then
                    If glob_ButtonPage.MediaButtons(index) Is Nothing = False Then
                        ' The same six remote source types are grouped again in the remote Case of
                        ' passes two and three, so a new remote type must be added in all three
                        ' places.
                        If glob_ButtonPage.MediaButtons(index).SRC_Type = clsMediaButton.SRCTypes.RemoteAudio Or glob_ButtonPage.MediaButtons(index).SRC_Type = clsMediaButton.SRCTypes.RemoteBug Or glob_ButtonPage.MediaButtons(index).SRC_Type = clsMediaButton.SRCTypes.RemoteClip Or glob_ButtonPage.MediaButtons(index).SRC_Type = clsMediaButton.SRCTypes.RemoteVideoPlaylist Or glob_ButtonPage.MediaButtons(index).SRC_Type = clsMediaButton.SRCTypes.RemoteAudioPlaylist Or glob_ButtonPage.MediaButtons(index).SRC_Type = clsMediaButton.SRCTypes.RemoteBugPlaylist Then
                            'Remote Media count
                            nRemoteCount = nRemoteCount + 1
                        ElseIf glob_ButtonPage.MediaButtons(index).SRC_Type = clsMediaButton.SRCTypes.Image Or glob_ButtonPage.MediaButtons(index).SRC_Type = clsMediaButton.SRCTypes.Video Then
                            nImageVideoCount = nImageVideoCount + 1
                        End If
                    End If
                End If
            End If
        Next
        'First Time through, preload all imagevideo and playlists. 
        'init remotes:
        If nRemoteCount > 0 Then
            ' ReDim Preserve on a Nothing array simply creates it, with every slot Nothing; pass
            ' two treats Nothing as a free slot. Example: three remote entries give slots 0 to 2.
            ReDim Preserve oRemoteOptions(nRemoteCount - 1)


        End If
        ' Pass two prepares each entry. bFound2 marks that a free client slot was found; bfound3
        ' marks that waiting on a preload should stop because the player is locked or the preload
        ' failed.
        For Each sGUID As String In glob_ButtonPage.MediaButtons(ibtnIndex).LinkedGUIDList
            Dim bFound As Boolean = False
            Dim bFound2 As Boolean = False
            Dim bfound3 As Boolean = False
            'Find the MediaButton
            If sGUID IsNot Nothing Then
                ' Same lookup as in pass one, repeated for this pass.
                For index = 0 To glob_ButtonPage.MediaButtons.Length - 1
                    If glob_ButtonPage.MediaButtons(index).ButtonGUID.Trim.ToUpper = sGUID.Trim.ToUpper Then
                        'Found the button
                        bFound = True
                        Exit For
                    End If
                Next
            End If
            If bFound Then 'we found the button index
                If glob_ButtonPage.MediaButtons.Length > index Then
                    If glob_ButtonPage.MediaButtons(index) Is Nothing = False Then
                        ' Entries with no source type are skipped here and again in pass three.
                        If glob_ButtonPage.MediaButtons(index).SRC_Type = clsMediaButton.SRCTypes.None Then
                            'Nothing to do for a button without media

                        Else
                            'Process the button based on the Media type: 
                            Select Case glob_ButtonPage.MediaButtons(index).SRC_Type
                                'MEDIA BUTTON SRC_TYPE Video or Image
                                Case clsMediaButton.SRCTypes.Video, clsMediaButton.SRCTypes.Image
                                    Dim nDisplayIndex As Integer
                                    Dim dtStartLoop As DateTime
                                    Dim nStatus As Short
                                    Dim nLayer As Short
                                    ' The display index comes from the button's destination name;
                                    ' a negative result means no matching display and the entry is
                                    ' skipped.
                                    nDisplayIndex = glob_GetIndexFromName(glob_ButtonPage.MediaButtons(index).VideoDestination)
                                    If nDisplayIndex < 0 Then Exit Select
                                    ' Start of the wait window; the first wait loop below allows
                                    ' two seconds from this moment.
                                    dtStartLoop = Now
                                    ' Background clips use layer 2 and foreground clips use layer
                                    ' 7; the same layer number is used to stop the playlist and to
                                    ' poll the next-clip status, so the two must stay in step.
                                    If glob_ButtonPage.MediaButtons(index).ShowOnBackgroundLayer Then
                                        nLayer = 2
                                        If glob_ProgramSettings.Debug Then LOG.AddMSG("frmUI->ProcessLinkList->Stopping Playlists and tmrBVClipProperties  for Sign " & nDisplayIndex.ToString, False)
                                        ucPlayCntrl(nDisplayIndex).StopPlayList(nLayer)
                                    Else
                                        nLayer = 7
                                        If glob_ProgramSettings.Debug Then LOG.AddMSG("frmUI->ProcessLinkList->Stopping Playlists and tmrNBVClipProperties  for Sign " & nDisplayIndex.ToString, False)
                                        ucPlayCntrl(nDisplayIndex).StopPlayList(nLayer)
                                    End If
                                    If glob_ProgramSettings.Debug Then LOG.AddMSG("frmUI->ProcessLinkList->Calling PreLoadClip for Sign " & nDisplayIndex.ToString & " FileName " & glob_ButtonPage.MediaButtons(index).SRC_Path, False)
                                    ' A locked player gets no preload; setting bfound3 makes the
                                    ' wait loop below end on its first test without polling.
                                    If ucPlayCntrl(nDisplayIndex).Locked = False Then
                                        bfound3 = False
                                        ucPlayCntrl(nDisplayIndex).PreLoadClip(glob_ButtonPage.MediaButtons(index))
                                    Else
                                        bfound3 = True
                                    End If
                                    ' The value -1 stands for no status read yet, so the loop does
                                    ' not end on a leftover value from an earlier entry.
                                    nStatus = -1
                                    If glob_ProgramSettings.Debug Then LOG.AddMSG("frmUI->ProcessLinkList Do Until Loop: TimeOut 5secs for Sign " & nDisplayIndex.ToString, False)

                                    ' Waits until two seconds have passed, the status reports
                                    ' Paused, Ready or ClipError, or bfound3 is set. Because Or
                                    ' does not short-circuit, every condition is evaluated on each
                                    ' round.
                                    Do Until Now > dtStartLoop.AddSeconds(2) Or nStatus = _PlayerState.Paused Or nStatus = _PlayerState.Ready Or nStatus = _PlayerState.ClipError Or bfound3 = True
                                        ' Each round polls mvp for the next-clip status of this
                                        ' display and layer; the result is compared against both
                                        ' _PlayerState and dataClipStatus members.
                                        nStatus = mvp.getNextClipStatus(nDisplayIndex, nLayer)
                                        ' A failed preload ends the wait through bfound3 and is
                                        ' logged even when Debug is off.
                                        If nStatus = dataClipStatus.CLIPSTATUS_ERROR_PRELOAD_FAILED Then
                                            LOG.AddMSG("[" & (Now.TimeOfDay.TotalMilliseconds).ToString & " ms] > frmUI->ProcessLinkList->Clip Error on Sign " & nDisplayIndex.ToString & " Status = " & nStatus.ToString, False)
                                            bfound3 = True

                                        ElseIf nStatus = -1 Then
                                            LOG.AddMSG("[" & (Now.TimeOfDay.TotalMilliseconds).ToString & " ms] >  frmUI->ProcessLinkList->Waiting on preload for Sign " & nDisplayIndex.ToString & " Status= " & nStatus.ToString, False)
                                        End If
                                        ' DoEvents keeps the form's message loop running during
                                        ' this busy wait, so other UI events can be handled while
                                        ' this method is still in progress.
                                        System.Windows.Forms.Application.DoEvents()
                                    Loop

                                    If glob_ProgramSettings.Debug Then

                                        ' Elapsed time is formatted as
                                        ' hours:minutes:seconds.milliseconds; for example 1.25
                                        ' seconds gives 00:00:01.250, because {3:00} pads to at
                                        ' least two digits.
                                        Dim st As TimeSpan = Now - dtStartLoop
                                        Dim str As String = String.Format("{0:00}:{1:00}:{2:00}.{3:00}", st.Hours, st.Minutes, st.Seconds, st.Milliseconds)

                                        LOG.AddMSG("Load time for Sign " & nDisplayIndex.ToString & " was " & str & " Clip " & glob_ButtonPage.MediaButtons(index).SRC_Path & "getNextClipStatus [" & nDisplayIndex & "] layer [" & nLayer & "] Status=" & nStatus.ToString, False)
                                        ' 4500 ms is only a logging threshold; the wait loop
                                        ' itself stops after two seconds.
                                        If st.TotalMilliseconds > 4500 Then
                                            LOG.AddMSG("TimeOut", False)
                                        End If
                                    End If
                                    ' A second attempt runs only if the player still reports
                                    ' Uninitialized and neither a lock nor a failure stopped the
                                    ' first wait; the clip is preloaded again with a three-second
                                    ' window.
                                    If nStatus = _PlayerState.Uninitialized And bfound3 = False Then
                                        'The clip is not done loading 
                                        dtStartLoop = Now
                                        'Preload the clip
                                        If glob_ProgramSettings.Debug Then LOG.AddMSG("frmUI->ProcessLinkList->Calling 2nd PreLoadClip for Sign " & nDisplayIndex.ToString & " FileName " & glob_ButtonPage.MediaButtons(index).SRC_Path, False)
                                        ' The lock is tested again before the second preload; if
                                        ' the player is locked now, the second wait ends at once.
                                        If ucPlayCntrl(nDisplayIndex).Locked = False Then
                                            bfound3 = False
                                            ucPlayCntrl(nDisplayIndex).PreLoadClip(glob_ButtonPage.MediaButtons(index))
                                        Else
                                            bfound3 = True
                                        End If

                                        'Wait up to 3 seconds for the preload to finish
                                        Do Until Now > dtStartLoop.AddSeconds(3) Or nStatus = _PlayerState.Paused Or nStatus = _PlayerState.Ready Or nStatus = _PlayerState.ClipError Or bfound3 = True
                                            nStatus = mvp.getNextClipStatus(nDisplayIndex, nLayer)
                                            If nStatus = dataClipStatus.CLIPSTATUS_ERROR_PRELOAD_FAILED Then
                                                '6 = error, 2 = PRELOADED
                                                LOG.AddMSG("[" & (Now.TimeOfDay.TotalMilliseconds).ToString & " ms] > frmUI->ProcessLinkList-> <2nd> load Clip Error on Sign " & nDisplayIndex.ToString & " Status = " & nStatus.ToString, False)
                                                bfound3 = True

                                            ElseIf nStatus = -1 Then
                                                LOG.AddMSG("[" & (Now.TimeOfDay.TotalMilliseconds).ToString & " ms] >  frmUI->ProcessLinkList-> <2nd> load Waiting on preload for Sign " & nDisplayIndex.ToString & " Status= " & nStatus.ToString, False)
                                            End If
                                            System.Windows.Forms.Application.DoEvents()
                                        Loop
                                    End If
                                    ' Resetting these gives the next linked entry a fresh status
                                    ' and wait flag.
                                    nStatus = -1
                                    bfound3 = False


                                Case clsMediaButton.SRCTypes.Audio
                                    ' Audio goes straight to the audio control; the 100 ms sleep
                                    ' blocks the UI thread between hand-offs.
                                    Uc_Audio1.PassMedia(glob_ButtonPage.MediaButtons(index).SRC_Path, glob_ButtonPage.MediaButtons(index).LoopMedia, False, False, False)
                                    Thread.Sleep(100)
                                Case clsMediaButton.SRCTypes.AudioPlaylist
                                    If Uc_Audio1.Locked = False Then
                                        ' The looping flag is taken from the triggering button at
                                        ' ibtnIndex, not from the linked playlist entry.
                                        Uc_Audio1.PassPlayList(glob_ButtonPage.MediaButtons(index).SRC_Path, glob_ButtonPage.MediaButtons(ibtnIndex).LoopMedia)
                                        Thread.Sleep(100)
                                    End If

                                'Remote Commands: 
                                Case clsMediaButton.SRCTypes.RemoteClip, clsMediaButton.SRCTypes.RemoteBug, clsMediaButton.SRCTypes.RemoteAudio, clsMediaButton.SRCTypes.RemoteVideoPlaylist, clsMediaButton.SRCTypes.RemoteBugPlaylist, clsMediaButton.SRCTypes.RemoteAudioPlaylist
                                    ' If pass one found no remote entry, the array was never
                                    ' created and nothing is sent.
                                    If oRemoteOptions Is Nothing Then Exit Select
                                    Dim nIndex As Integer
                                    bFound2 = False
                                    ' Finds the first free slot; after Exit For, nIndex holds its
                                    ' index.
                                    For nIndex = 0 To oRemoteOptions.Length - 1
                                        If oRemoteOptions(nIndex) Is Nothing Then
                                            bFound2 = True
                                            Exit For
                                        End If
                                    Next

                                    ' When every slot is taken, the whole method returns, which
                                    ' skips pass three and the final CloseConnection loop.
                                    If bFound2 = False Then Exit Sub
                                    If bFound2 Then

                                        ' Each remote entry gets a new client that stays in its
                                        ' slot for pass three and the cleanup.
                                        oRemoteOptions(nIndex) = New clsExternalControlClient
                                        oRemoteOptions(nIndex).useTCP = True

                                        oRemoteOptions(nIndex).PrimaryRemoteIPAddress = glob_ButtonPage.MediaButtons(index).Remote_PrimaryIP
                                        oRemoteOptions(nIndex).BackupRemoteIPAddress = glob_ButtonPage.MediaButtons(index).Remote_BackupIP
                                        ' Port rule: the setting must be non-empty, contain "TCP"
                                        ' and split on ":" into exactly two parts; the second part
                                        ' becomes the port. For example, "tcp:5000" is upper-cased
                                        ' to "TCP:5000" and yields 5000, while "TCP" or "TCP:1:2"
                                        ' falls back to 1001.
                                        If Not glob_ProgramSettings.RemoteTCPPort = "" And glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Contains("TCP") Then
                                            Dim spl() As String = glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Split(":")
                                            If spl IsNot Nothing Then
                                                If spl.Length = 2 Then
                                                    If spl(1) IsNot Nothing Then
                                                        ' The text after the colon is assigned as it is; it
                                                        ' was trimmed and upper-cased before the split.
                                                        oRemoteOptions(nIndex).RemotePort = spl(1)
                                                    Else
                                                        oRemoteOptions(nIndex).RemotePort = 1001

                                                    End If
                                                Else
                                                    oRemoteOptions(nIndex).RemotePort = 1001

                                                End If
                                            Else
                                                oRemoteOptions(nIndex).RemotePort = 1001

                                            End If
                                        Else
                                            oRemoteOptions(nIndex).RemotePort = 1001

                                        End If
                                        ' PLAY sends the full option set, while STOP sends only
                                        ' surface and layer for bugs and clips and no options for
                                        ' audio. Any other command leaves the client in its slot
                                        ' without sending anything.
                                        With glob_ButtonPage.MediaButtons(index)
                                            Dim sRemoteOpt As New ucExternalCntrl_TCP.clsRemoteClipOption

                                            If .Remote_Command.Trim.ToUpper = "PLAY" Then

                                                sRemoteOpt.BGLayer = .ShowOnBackgroundLayer
                                                sRemoteOpt.Looping = .LoopMedia
                                                sRemoteOpt.AutoClose = .AutoCloseAtEnd
                                                ' AutoStart and AutoRewind are False in this setup
                                                ' send; pass three's PlayPreloadedVideoOrImage call
                                                ' sends both as True.
                                                sRemoteOpt.AutoStart = False
                                                sRemoteOpt.AutoRewind = False
                                                sRemoteOpt.AudioEnabled = .RenderAudio
                                                sRemoteOpt.TransitionName = .TransitionName
                                                sRemoteOpt.TransitionDuration = .TransitionDuration
                                                sRemoteOpt.TransitionCurve = .TransitionCurve
                                                sRemoteOpt.FilePath = .SRC_Path
                                                ' CShort narrows the surface index to a Short; the
                                                ' surface name is sent alongside it.
                                                sRemoteOpt.shTargetSurface = CShort(.Remote_SurfaceIndex)
                                                sRemoteOpt.sTargetSurfaceName = .Remote_SurfaceName

                                                If .SRC_Type = clsMediaButton.SRCTypes.RemoteAudio Then
                                                    ' Each command opens its own connection with
                                                    ' argument 1 and closes it right after; if
                                                    ' OpenConnection returns False, nothing is sent and
                                                    ' no error is raised here.
                                                    If oRemoteOptions(nIndex).OpenConnection(1) Then
                                                        oRemoteOptions(nIndex).PlayAudio(sRemoteOpt)
                                                        oRemoteOptions(nIndex).CloseConnection()
                                                    End If

                                                ElseIf .SRC_Type = clsMediaButton.SRCTypes.RemoteBug Then
                                                    If oRemoteOptions(nIndex).OpenConnection(1) Then
                                                        oRemoteOptions(nIndex).PlayBug(sRemoteOpt)
                                                        oRemoteOptions(nIndex).CloseConnection()
                                                    End If
                                                ElseIf .SRC_Type = clsMediaButton.SRCTypes.RemoteClip Then
                                                    If oRemoteOptions(nIndex).OpenConnection(1) Then
                                                        oRemoteOptions(nIndex).PlayVideoOrImage(sRemoteOpt)
                                                        oRemoteOptions(nIndex).CloseConnection()
                                                    End If
                                                ElseIf .SRC_Type = clsMediaButton.SRCTypes.RemoteAudioPlaylist Then
                                                    If oRemoteOptions(nIndex).OpenConnection(1) Then
                                                        oRemoteOptions(nIndex).PLAY_AudioPlaylist(sRemoteOpt)
                                                        oRemoteOptions(nIndex).CloseConnection()
                                                    End If
                                                ElseIf .SRC_Type = clsMediaButton.SRCTypes.RemoteBugPlaylist Then
                                                    If oRemoteOptions(nIndex).OpenConnection(1) Then
                                                        oRemoteOptions(nIndex).PLAY_BugPlaylist(sRemoteOpt)
                                                        oRemoteOptions(nIndex).CloseConnection()
                                                    End If
                                                ElseIf .SRC_Type = clsMediaButton.SRCTypes.RemoteVideoPlaylist Then
                                                    If oRemoteOptions(nIndex).OpenConnection(1) Then
                                                        oRemoteOptions(nIndex).PLAY_VideoPlaylist(sRemoteOpt)
                                                        oRemoteOptions(nIndex).CloseConnection()
                                                    End If


                                                End If
                                            ElseIf .Remote_Command.Trim.ToUpper = "STOP" Then
                                                If .SRC_Type = clsMediaButton.SRCTypes.RemoteAudio Then
                                                    If oRemoteOptions(nIndex).OpenConnection(1) Then
                                                        ' The audio stop takes no options, so no target is
                                                        ' set for it.
                                                        oRemoteOptions(nIndex).StopAudio()
                                                        oRemoteOptions(nIndex).CloseConnection()
                                                    End If

                                                ElseIf .SRC_Type = clsMediaButton.SRCTypes.RemoteBug Then
                                                    ' For a stop, only surface and layer are filled in;
                                                    ' the other option fields keep their defaults.
                                                    sRemoteOpt.shTargetSurface = CShort(.Remote_SurfaceIndex)
                                                    sRemoteOpt.sTargetSurfaceName = .Remote_SurfaceName
                                                    sRemoteOpt.BGLayer = .ShowOnBackgroundLayer
                                                    If oRemoteOptions(nIndex).OpenConnection(1) Then
                                                        oRemoteOptions(nIndex).StopBug(sRemoteOpt)
                                                        oRemoteOptions(nIndex).CloseConnection()
                                                    End If

                                                ElseIf .SRC_Type = clsMediaButton.SRCTypes.RemoteClip Then
                                                    sRemoteOpt.shTargetSurface = CShort(.Remote_SurfaceIndex)
                                                    sRemoteOpt.sTargetSurfaceName = .Remote_SurfaceName
                                                    sRemoteOpt.BGLayer = .ShowOnBackgroundLayer
                                                    If oRemoteOptions(nIndex).OpenConnection(1) Then
                                                        oRemoteOptions(nIndex).StopVideoOrImage(sRemoteOpt)
                                                        oRemoteOptions(nIndex).CloseConnection()
                                                    End If

                                                End If


                                            End If

                                        End With

                                    End If

                                ' Playlists are handed to the display's player in this pass and
                                ' are not touched again in pass three.
                                Case clsMediaButton.SRCTypes.VideoPlaylist, clsMediaButton.SRCTypes.BugPlaylist
                                    Dim sPlaylistPath As String
                                    Dim nDisplayIndex As Integer = -1
                                    nDisplayIndex = glob_GetIndexFromName(glob_ButtonPage.MediaButtons(index).VideoDestination)
                                    If nDisplayIndex < 0 Then Exit Select
                                    ' The playlist path is trimmed before it is passed on; a
                                    ' negative display index skips the entry as for clips.
                                    sPlaylistPath = glob_ButtonPage.MediaButtons(index).SRC_Path.Trim

                                    ' A locked player ignores the playlist, and no retry follows.
                                    If ucPlayCntrl(nDisplayIndex).Locked = False Then
                                        ucPlayCntrl(nDisplayIndex).PassPlayList(sPlaylistPath, glob_ButtonPage.MediaButtons(index).LoopMedia, glob_ButtonPage.MediaButtons(index).ShowOnBackgroundLayer, glob_ButtonPage.MediaButtons(index).TransitionName, glob_ButtonPage.MediaButtons(index).TransitionCurve, glob_ButtonPage.MediaButtons(index).TransitionDuration, glob_ButtonPage.MediaButtons(index).RenderAudio, glob_ButtonPage.MediaButtons(index).ResizeMethod)
                                    End If

                                ' The inner test repeats the Case condition, so it is always true
                                ' here.
                                Case clsMediaButton.SRCTypes.ExternalTcpCmd
                                    If glob_ButtonPage.MediaButtons(index).SRC_Type = clsMediaButton.SRCTypes.ExternalTcpCmd Then
                                        ' For this type, SRC_Path carries the command text to
                                        ' send.
                                        SendExternalCommand(glob_ButtonPage.MediaButtons(index).SRC_Path)
                                    End If
                                Case clsMediaButton.SRCTypes.StartProcess
                                    If glob_ButtonPage.MediaButtons(index).SRC_Type = clsMediaButton.SRCTypes.StartProcess Then
                                        ' For this type, SRC_Path is passed as the process to
                                        ' start.
                                        StartExternalProcess(glob_ButtonPage.MediaButtons(index).SRC_Path)
                                    End If

                            End Select
                        End If
                    End If
                End If
            End If

        Next
        'Now , Do the actual requested media layers:
        If glob_ButtonPage.MediaButtons(ibtnIndex).LinkedGUIDList IsNot Nothing Then

            ' Holds the primary IPs that already received PlayPreloadedVideoOrImage in this call;
            ' it is declared outside the loop, so each host is started at most once per call,
            ' across all linked entries.
            Dim RemoteIPList As New List(Of String)
            ' Pass three starts what pass two prepared; the GUID lookup is repeated rather than
            ' stored from the earlier passes.
            For Each sGUID As String In glob_ButtonPage.MediaButtons(ibtnIndex).LinkedGUIDList
                Dim bFound As Boolean = False

                If sGUID IsNot Nothing Then
                    For index = 0 To glob_ButtonPage.MediaButtons.Length - 1
                        If glob_ButtonPage.MediaButtons(index).ButtonGUID.Trim.ToUpper = sGUID.Trim.ToUpper Then
                            'found the button
                            bFound = True
                            Exit For
                        End If
                    Next
                End If
                If bFound Then
                    If glob_ButtonPage.MediaButtons(index).SRC_Type = clsMediaButton.SRCTypes.None Then
                        'Nothing to do for a button without media
                    Else
                        Select Case glob_ButtonPage.MediaButtons(index).SRC_Type
                            Case clsMediaButton.SRCTypes.Video, clsMediaButton.SRCTypes.Image
                                ' When any remote entry is linked, local clips are not started
                                ' here; they are started in the remote branch's Displays loop
                                ' instead, after the remote play commands.
                                If nRemoteCount <> 0 Then Exit Select
                                Dim nDisplayIndex As Integer
                                nDisplayIndex = glob_GetIndexFromName(glob_ButtonPage.MediaButtons(index).VideoDestination)
                                If glob_ProgramSettings.Debug Then LOG.AddMSG("[" & (Now.TimeOfDay.TotalMilliseconds).ToString & " ms] >  frmUI->ProcessLinkList->PlayingPreloadedClip " & nDisplayIndex.ToString, False)
                                If ucPlayCntrl(nDisplayIndex).Locked = False Then

                                    ' PlayNextClip plays the clip preloaded in pass two on this
                                    ' display; a False result is logged with the second argument
                                    ' True.
                                    If ucPlayCntrl(nDisplayIndex).PlayNextClip(glob_ButtonPage.MediaButtons(index), False) = False Then
                                        LOG.AddMSG("frmUI->ProcessLinkList->PlayNextClip Failed", True)

                                    End If
                                    System.Windows.Forms.Application.DoEvents()
                                End If
                                If glob_ProgramSettings.Debug Then LOG.AddMSG("[" & (Now.TimeOfDay.TotalMilliseconds).ToString & " ms] > frmUI->ProcessLinkList->PlayingPreloadedClip DONE", False)

                            Case clsMediaButton.SRCTypes.RemoteClip, clsMediaButton.SRCTypes.RemoteBug, clsMediaButton.SRCTypes.RemoteAudio, clsMediaButton.SRCTypes.RemoteVideoPlaylist, clsMediaButton.SRCTypes.RemoteBugPlaylist, clsMediaButton.SRCTypes.RemoteAudioPlaylist
                                'Remote Commands:

                                If oRemoteOptions Is Nothing Then Exit Select
                                If oRemoteOptions.Length > 0 Then

                                    Dim nIndex As Integer = 0
                                    ' Each created client is considered, but the options always
                                    ' come from the current linked entry at index, not from the
                                    ' entry that created that client.
                                    For nIndex = 0 To oRemoteOptions.Length - 1
                                        If oRemoteOptions(nIndex) IsNot Nothing Then
                                            Dim bSend As Boolean = True
                                            ' Primary IPs are compared without case or surrounding
                                            ' spaces; a match means this host was already started
                                            ' in this call.
                                            If RemoteIPList IsNot Nothing Then
                                                Dim rRemote As String = ""
                                                For Each rRemote In RemoteIPList
                                                    If rRemote.Trim.ToLower = oRemoteOptions(nIndex).PrimaryRemoteIPAddress.Trim.ToLower Then
                                                        bSend = False
                                                    End If
                                                Next
                                            End If
                                            If bSend Then
                                                Dim sRemoteOpt As New ucExternalCntrl_TCP.clsRemoteClipOption

                                                If glob_ButtonPage.MediaButtons(index).Remote_Command.Trim.ToUpper = "PLAY" Then
                                                    sRemoteOpt.BGLayer = glob_ButtonPage.MediaButtons(index).ShowOnBackgroundLayer
                                                    sRemoteOpt.Looping = glob_ButtonPage.MediaButtons(index).LoopMedia
                                                    sRemoteOpt.AutoClose = glob_ButtonPage.MediaButtons(index).AutoCloseAtEnd
                                                    ' AutoStart and AutoRewind are True for the start
                                                    ' command, and surface 255 is sent instead of the
                                                    ' entry's own surface index.
                                                    sRemoteOpt.AutoStart = True
                                                    sRemoteOpt.AudioEnabled = glob_ButtonPage.MediaButtons(index).RenderAudio
                                                    sRemoteOpt.AutoRewind = True
                                                    sRemoteOpt.TransitionName = glob_ButtonPage.MediaButtons(index).TransitionName
                                                    sRemoteOpt.TransitionDuration = glob_ButtonPage.MediaButtons(index).TransitionDuration
                                                    sRemoteOpt.TransitionCurve = glob_ButtonPage.MediaButtons(index).TransitionCurve
                                                    sRemoteOpt.FilePath = glob_ButtonPage.MediaButtons(index).SRC_Path
                                                    sRemoteOpt.shTargetSurface = 255

                                                    ' Only RemoteClip gets a start command here; other
                                                    ' remote types send nothing in this pass, and their
                                                    ' hosts are not added to RemoteIPList.
                                                    If glob_ButtonPage.MediaButtons(index).SRC_Type = clsMediaButton.SRCTypes.RemoteClip Then
                                                        If oRemoteOptions(nIndex).OpenConnection(1) Then
                                                            oRemoteOptions(nIndex).PlayPreloadedVideoOrImage(sRemoteOpt)
                                                            oRemoteOptions(nIndex).CloseConnection()
                                                            ' The IP is recorded only after a successful open,
                                                            ' so a host that could not be reached is tried again
                                                            ' for the next remote entry.
                                                            RemoteIPList.Add(oRemoteOptions(nIndex).PrimaryRemoteIPAddress)
                                                        End If
                                                    End If
                                                End If

                                            End If


                                        End If
                                    Next

                                    ' Local clips preloaded in pass two are started here, once for
                                    ' each remote entry reached in this pass; each display's
                                    ' player is checked for a ready next clip, background layer
                                    ' first.
                                    If Displays IsNot Nothing Then
                                        If Displays.Length > 0 Then
                                            nIndex = 0
                                            ' oTmp is a fresh button used only to carry which
                                            ' layer PlayNextClip should use.
                                            Dim oTmp As New clsMediaButton
                                            For nIndex = 0 To Displays.Length - 1

                                                If Displays(nIndex) IsNot Nothing Then
                                                    ' Status is read from the ucPlayCntrl of the same
                                                    ' index as Displays; a preloaded status or the value
                                                    ' 4 counts as ready. If the background layer is
                                                    ' ready, the foreground layer is not checked.
                                                    If ucPlayCntrl(nIndex).GetNextClipStatus(_3DLayers.BG_ClipLayer) = dataClipStatus.CLIPSTATUS_CLIP_PRELOADED Or ucPlayCntrl(nIndex).GetNextClipStatus(_3DLayers.BG_ClipLayer) = 4 Then
                                                        oTmp.ShowOnBackgroundLayer = True
                                                        ucPlayCntrl(nIndex).PlayNextClip(oTmp, False)
                                                    ElseIf ucPlayCntrl(nIndex).GetNextClipStatus(_3DLayers.FG_ClipLayer) = dataClipStatus.CLIPSTATUS_CLIP_PRELOADED Or ucPlayCntrl(nIndex).GetNextClipStatus(_3DLayers.FG_ClipLayer) = 4 Then
                                                        oTmp.ShowOnBackgroundLayer = False
                                                        ucPlayCntrl(nIndex).PlayNextClip(oTmp, False)
                                                    End If

                                                End If
                                            Next
                                        End If

                                    End If

                                End If

                            ' Templates are handled only in this pass; pass two has no case for
                            ' them.
                            Case clsMediaButton.SRCTypes.Template
                                Dim nDisplayIndex As Integer
                                nDisplayIndex = glob_GetIndexFromName(glob_ButtonPage.MediaButtons(index).VideoDestination)
                                If nDisplayIndex < 0 Then Exit Select

                                If ucPlayCntrl(nDisplayIndex).Locked = False Then
                                    ' The literal flags and the empty string are passed as they
                                    ' stand, with fade to transparent as the stop method.
                                    ucPlayCntrl(nDisplayIndex).PassMedia4_3D(glob_ButtonPage.MediaButtons(index).SRC_Path, _
                                                                            glob_ButtonPage.MediaButtons(index).TransitionName, _
                                                                            glob_ButtonPage.MediaButtons(index).TransitionCurve, _
                                                                            glob_ButtonPage.MediaButtons(index).TransitionDuration, _
                                                                            glob_ButtonPage.MediaButtons(index).LoopMedia, _
                                                                            False, glob_ButtonPage.MediaButtons(index).ShowOnBackgroundLayer, _
                                                                            True, "", True, False, glob_ButtonPage.MediaButtons(index).AutoCloseAtEnd, _
                                                                            glob_ButtonPage.MediaButtons(index).RenderAudio, uc_PlayCntrl.StopClipMethod.FadeToTransparent, _
                                                                            glob_ButtonPage.MediaButtons(index).ResizeMethod)
                                End If

                        End Select

                    End If

                End If
                ' DoEvents after each linked entry lets the UI process messages between starts.
                System.Windows.Forms.Application.DoEvents()

            Next

        End If

        ' Cleanup closes every client still in the array, including those already closed after
        ' their commands, and clears its slot. It is skipped when pass two left through Exit Sub.
        If oRemoteOptions IsNot Nothing Then
            Dim nIndex As Integer
            For nIndex = 0 To oRemoteOptions.Length - 1
                If oRemoteOptions(nIndex) IsNot Nothing Then
                    oRemoteOptions(nIndex).CloseConnection()
                    oRemoteOptions(nIndex) = Nothing
                End If
            Next
        End If
    End Sub

End Class
