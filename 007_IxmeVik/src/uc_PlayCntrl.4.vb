' Loads an XML playlist file and plays it on one of four layers: background video (2), foreground
' video (7), background bug (4) or foreground bug (6). PlaylistHandler_AllLayers deserializes the
' file into clsPlayFile2XML, copies its settings onto that layer's playlist object through
' AssignPlaylistAttributes, picks the starting item and calls ProcessPlayList. ProcessPlayList
' first lets PlaylistCancelled and StopOrLoopPlaylist end or wrap the list. It then skips items
' outside their schedule window or with missing files, and hands the current item to the renderer.
' For Independant and MasterClockSource lists it arms a per-layer timer whose tick handler carries
' playback on, while StopPlayList only sets the flags that these paths check.
Imports System.ComponentModel.Component
Imports System.Threading
Imports System.Data.SqlClient
Imports System.Xml.Serialization


Partial Public Class uc_PlayCntrl
    Inherits System.Windows.Forms.UserControl

#Region "Playlist Variables"
#Region "Background Video Playlist Variables"
#End Region

#Region "Foreground Video Playlist Variables"
#End Region

#Region "Background Bug Playlist Variables"
#End Region

#Region "Foreground Bug Playlist Variables"
#End Region
#End Region

    ''' <summary>
    ''' Entry point for all four layers. Layer selects the playlist object: 2 is background video, 7
    ''' foreground video, 4 background bug and 6 foreground bug. Any other value still reads the
    ''' file but starts nothing. RenderAudio and ResizeMethod only take effect on the video layers,
    ''' as AssignPlaylistAttributes shows.
    ''' </summary>
    Private Sub PlaylistHandler_AllLayers(ByVal PlayFilePath As String, _
                                          ByVal argLoopPlaylist As Boolean, _
                                          ByVal Layer As Short, _
                                          ByVal RenderAudio As Boolean, _
                                          Optional ByVal ResizeMethod As modGlobals._ResizeOptions = _ResizeOptions._Stretch)
        Dim Xs As XmlSerializer
        Dim fs As System.IO.StreamReader
        Dim bExitNeeded As Boolean

        ' A missing file is logged and returns before anything is read, so the layer's current
        ' playlist and settings stay as they were.
        If System.IO.File.Exists(PlayFilePath) = False Then
            modGlobals.LOG.AddMSG("PlaylistHandler_AllLayers > FilePath DoesNot Exist [" + PlayFilePath.ToString + "]", True) '020326
            Exit Sub
        End If
        Dim player As New clsPlayFile2XML
        player.PlayFilePath = PlayFilePath
        Xs = New XmlSerializer(player.GetType())
        fs = New System.IO.StreamReader(PlayFilePath)
        bExitNeeded = False

        Try
            ' Deserialize returns a new Object that replaces the instance built above. The
            ' assignment relies on implicit conversion to clsPlayFile2XML.
            player = Xs.Deserialize(fs)
        Catch ex As Exception
            ' On failure the reader is closed here, because the early exit below skips the Close
            ' on the success path.
            If fs IsNot Nothing Then
                fs.Close()
                fs.Dispose()
                fs = Nothing
            End If

            If ex.Message IsNot Nothing Then
                LOG.AddMSG("ucPlayCntrl->PlaylistHandler_AllLayers Deserialize Error - " & ex.Message.ToString, False) '020326
            Else
                LOG.AddMSG("ucPlayCntrl->PlaylistHandler_AllLayers Deserialize Error", False) '020326
            End If
            bExitNeeded = True
        End Try

        If bExitNeeded = True Then
            Exit Sub
        End If

        ' On success the reader is closed before playback starts, so the playlist file is not held
        ' open while the list runs.
        fs.Close()

        Xs = Nothing
        If fs IsNot Nothing Then fs.Dispose()
        fs = Nothing

        Try
            If player IsNot Nothing Then

                ' Attributes are copied before the item checks below. An empty list, or one whose
                ' first path is blank, still updates the layer's timing role, source channel,
                ' audio, resize and loop settings.
                Call AssignPlaylistAttributes(player, Layer, RenderAudio, argLoopPlaylist, ResizeMethod)

                If player.arPlayListItems IsNot Nothing Then
                    If player.arPlayListItems.Length > 0 Then
                        ' Only item 0 is checked here. A blank path there abandons the load before
                        ' the layer's items, index or flags change. A Nothing SrcPath throws on
                        ' Trim and ends in the outer Catch.
                        If player.arPlayListItems(0).SrcPath.Trim = "" Then
                            LOG.AddMSG("PlaylistHandler_AllLayers > Playlist item(0).SrcPath is NULL - Exit Sub", True)
                            Exit Sub
                        End If
                        ' Each layer branch takes the same steps: install the new items, mark the
                        ' list running and not cancelled, choose the start index, then call
                        ' ProcessPlayList for that layer.
                        If Layer = 2 Then
                            BGVPlaylist.PlaylistItems = player.arPlayListItems
                            BGVPlaylist.RunningPlaylistMode = True
                            BGVPlaylist.PlayList_Cancel = False
                            ' Paths are compared trimmed and upper-cased, so reloading the same
                            ' file counts as a resume even if case or surrounding spaces differ.
                            ' With AutoResumePlaylist the index moves one past the item last
                            ' reached and wraps: with 3 items, index 1 becomes 2 and index 2
                            ' becomes 0. The accumulated counter is kept in that case. Any other
                            ' load resets the index and counter to 0 and records the new path.
                            If BGVPlaylist.PlayListSRCPath.Trim.ToUpper = PlayFilePath.Trim.ToUpper Then
                                If player.AutoResumePlaylist Then
                                    If BGVPlaylist.CurrentPlayListItem + 1 < BGVPlaylist.PlaylistItems.Length Then
                                        BGVPlaylist.CurrentPlayListItem += 1
                                    Else
                                        BGVPlaylist.CurrentPlayListItem = 0
                                    End If
                                Else
                                    BGVPlaylist.CurrentPlayListItem = 0
                                    BGV_AccululatedCounter = 0
                                    BGVPlaylist.PlayListSRCPath = PlayFilePath.Trim
                                End If
                            Else
                                BGVPlaylist.CurrentPlayListItem = 0
                                BGV_AccululatedCounter = 0
                                BGVPlaylist.PlayListSRCPath = PlayFilePath.Trim
                            End If
                            ProcessPlayList(2)
                        ElseIf Layer = 7 Then
                            ' Same steps as the background video branch, applied to the foreground
                            ' video playlist and FGV_AccululatedCounter.
                            FGVPlaylist.PlaylistItems = player.arPlayListItems
                            FGVPlaylist.RunningPlaylistMode = True
                            FGVPlaylist.PlayList_Cancel = False
                            If FGVPlaylist.PlayListSRCPath.Trim.ToUpper = PlayFilePath.Trim.ToUpper Then
                                If player.AutoResumePlaylist Then
                                    If FGVPlaylist.CurrentPlayListItem + 1 < FGVPlaylist.PlaylistItems.Length Then
                                        FGVPlaylist.CurrentPlayListItem += 1
                                    Else
                                        FGVPlaylist.CurrentPlayListItem = 0
                                    End If
                                Else
                                    FGVPlaylist.CurrentPlayListItem = 0
                                    FGV_AccululatedCounter = 0
                                    FGVPlaylist.PlayListSRCPath = PlayFilePath.Trim
                                End If
                            Else
                                FGVPlaylist.CurrentPlayListItem = 0
                                FGV_AccululatedCounter = 0
                                FGVPlaylist.PlayListSRCPath = PlayFilePath.Trim
                            End If
                            ProcessPlayList(7)
                        ElseIf Layer = 4 Then
                            ' Same steps for the background bug playlist and its counter.
                            BG_BugPlaylist.PlaylistItems = player.arPlayListItems
                            BG_BugPlaylist.RunningPlaylistMode = True
                            BG_BugPlaylist.PlayList_Cancel = False
                            If BG_BugPlaylist.PlayListSRCPath.Trim.ToUpper = PlayFilePath.Trim.ToUpper Then
                                If player.AutoResumePlaylist Then
                                    If BG_BugPlaylist.CurrentPlayListItem + 1 < BG_BugPlaylist.PlaylistItems.Length Then
                                        BG_BugPlaylist.CurrentPlayListItem += 1
                                    Else
                                        BG_BugPlaylist.CurrentPlayListItem = 0
                                    End If
                                Else
                                    BG_BugPlaylist.CurrentPlayListItem = 0
                                    BG_BUG_AccululatedCounter = 0
                                    BG_BugPlaylist.PlayListSRCPath = PlayFilePath.Trim
                                End If
                            Else
                                BG_BugPlaylist.CurrentPlayListItem = 0
                                BG_BUG_AccululatedCounter = 0
                                BG_BugPlaylist.PlayListSRCPath = PlayFilePath.Trim
                            End If

                            ProcessPlayList(4)
                        ElseIf Layer = 6 Then
                            ' Same steps for the foreground bug playlist and its counter.
                            FG_BugPlaylist.PlaylistItems = player.arPlayListItems
                            FG_BugPlaylist.RunningPlaylistMode = True
                            FG_BugPlaylist.PlayList_Cancel = False
                            If FG_BugPlaylist.PlayListSRCPath.Trim.ToUpper = PlayFilePath.Trim.ToUpper Then
                                If player.AutoResumePlaylist Then
                                    If FG_BugPlaylist.CurrentPlayListItem + 1 < FG_BugPlaylist.PlaylistItems.Length Then
                                        FG_BugPlaylist.CurrentPlayListItem += 1
                                    Else
                                        FG_BugPlaylist.CurrentPlayListItem = 0
                                    End If
                                Else
                                    FG_BugPlaylist.CurrentPlayListItem = 0
                                    FG_BUG_AccululatedCounter = 0
                                    FG_BugPlaylist.PlayListSRCPath = PlayFilePath.Trim
                                End If
                            Else
                                FG_BugPlaylist.CurrentPlayListItem = 0
                                FG_BUG_AccululatedCounter = 0
                                FG_BugPlaylist.PlayListSRCPath = PlayFilePath.Trim
                            End If

                            ProcessPlayList(6)
                        End If

                        ' Only this object's reference is cleared. The layer playlist still holds
                        ' its own reference to the same item array.
                        player.arPlayListItems = Nothing
                        player = Nothing
                    End If
                End If
            End If
        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                LOG.AddMSG("ucPlayCntrl->PlaylistHandler_BGVideo List Items error - " & ex.Message.ToString, False) '020326
            Else
                LOG.AddMSG("ucPlayCntrl->PlaylistHandler_BGVideo List Items error", False) '020326
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Copies per-list settings from the deserialized file onto the playlist object of the chosen
    ''' layer. Layer values other than 2, 7, 4 and 6 change nothing.
    ''' </summary>
    Private Sub AssignPlaylistAttributes(ByVal pl As clsPlayFile2XML, _
                                         ByVal Layer As Short, _
                                         ByVal RenderAudio As Boolean, _
                                         ByVal argLoopPlaylist As Boolean, _
                                         Optional ByVal ResizeMethod As modGlobals._ResizeOptions = modGlobals._ResizeOptions._Stretch)
        'Timing Role
        If Layer = 2 Then
            ' The timing role decides later whether ProcessPlayList skips items by itself and arms
            ' a timer (Independant, MasterClockSource) or leaves the list where it is.
            BGVPlaylist.TimingRole = pl.TimingRole
        ElseIf Layer = 7 Then
            FGVPlaylist.TimingRole = pl.TimingRole
        ElseIf Layer = 6 Then
            FG_BugPlaylist.TimingRole = pl.TimingRole
        ElseIf Layer = 4 Then
            BG_BugPlaylist.TimingRole = pl.TimingRole
        End If

        'source channel to follow if pl.TimingRole = .ExternalSyncSource
        'might not be needed
        If Layer = 2 Then
            BGVPlaylist.TimingSrcChannel = pl.TimingSrcChannel
        ElseIf Layer = 7 Then
            FGVPlaylist.TimingSrcChannel = pl.TimingSrcChannel
        ElseIf Layer = 6 Then
            FG_BugPlaylist.TimingSrcChannel = pl.TimingSrcChannel
        ElseIf Layer = 4 Then
            BG_BugPlaylist.TimingSrcChannel = pl.TimingSrcChannel
        End If

        'AUDIO BED CONTROL ---------------------------------------------
        If Layer = 2 Then ' ----BG VID
            ' The video layers take audio from the caller.
            BGVPlaylist.PlaylistRenderAudio = RenderAudio
        ElseIf Layer = 7 Then 'FG VID
            FGVPlaylist.PlaylistRenderAudio = RenderAudio
        ElseIf Layer = 6 Then
            ' Both bug layers are forced to no audio, whatever the caller passed.
            FG_BugPlaylist.PlaylistRenderAudio = False
        ElseIf Layer = 4 Then
            BG_BugPlaylist.PlaylistRenderAudio = False
        End If
        'END ---- AUDIO BED CONTROL ---------------------------------


        If Layer = 2 Then ' ----BG VID
            ' Only the video layers receive ResizeMethod, so the bug playlists keep whatever
            ' resize value they already had.
            BGVPlaylist.PlaylistResizeMethod = ResizeMethod
        ElseIf Layer = 7 Then 'FG VID
            FGVPlaylist.PlaylistResizeMethod = ResizeMethod
        End If

        If Layer = 2 Then ' ----BG VID
            ' The loop flag is read by StopOrLoopPlaylist when the index passes the last item.
            BGVPlaylist.LoopPlaylist = argLoopPlaylist
        ElseIf Layer = 7 Then 'FG VID
            FGVPlaylist.LoopPlaylist = argLoopPlaylist
        ElseIf Layer = 6 Then
            FG_BugPlaylist.LoopPlaylist = argLoopPlaylist
        ElseIf Layer = 4 Then
            BG_BugPlaylist.LoopPlaylist = argLoopPlaylist
        End If
    End Sub

    ''' <summary>
    ''' Plays the current item of one layer's list, or moves past items that cannot play now. It
    ''' runs at each list start, again after each queued schedule skip, and recursively after a
    ''' missing file. bUsingActiveClipArr first serves as the ByRef exit flag of StopOrLoopPlaylist
    ''' and is then reused to tell PassMedia4_3D whether the item is an image.
    ''' </summary>
    Private Sub ProcessPlayList(ByVal Layer As Short)
        Dim bUsingActiveClipArr As Boolean = False
        Dim bLOOP_CLIP As Boolean = True
        Dim bCutTo As Boolean = True
        Dim sTemplateString As String = ""
        Dim bAuto_Cont_List As Boolean

        ' A layer whose item array is Nothing is marked stopped and cancelled, and nothing plays.
        If PlaylistCancelled(Layer) Then
            Exit Sub
        End If

        ' An index past the end is wrapped to 0 for looping lists. For other lists the layer is
        ' stopped and the flag is set, so this call returns.
        StopOrLoopPlaylist(Layer, bUsingActiveClipArr)

        If bUsingActiveClipArr Then
            Exit Sub
        End If

        If Layer = 2 Then 'handle BGV playback

            ' With an empty item array and LoopPlaylist set, StopOrLoopPlaylist resets the index
            ' to 0, which still fails this test, so nothing plays.
            If BGVPlaylist.CurrentPlayListItem <= BGVPlaylist.PlaylistItems.Length - 1 Then
#Region "Playlist Scheduling Used"
                If BGVPlaylist.PlaylistItems(BGVPlaylist.CurrentPlayListItem).Scheduled Then
                    ' Determine if "Now" falls between Start/EndDateTimes
                    Dim dtNow As DateTime = Now()
                    ' The window excludes both ends. An item from 10:00 to 11:00 is skipped at
                    ' exactly 10:00 and at exactly 11:00, and is played at 10:30.
                    If dtNow > BGVPlaylist.PlaylistItems(BGVPlaylist.CurrentPlayListItem).StartDateTime And _
                        dtNow < BGVPlaylist.PlaylistItems(BGVPlaylist.CurrentPlayListItem).EndDateTime Then

                        '"Now" Does Fall Between Start/EndDateTimes, play the item

                    Else
                        '"Now" Does NOT Fall Between Start/EndDateTimes,
                        '...skip to next playlist item until != .SheduleItem

                        '******2011.06.27 start*****'

                        If BGVPlaylist.PlaylistItems(BGVPlaylist.CurrentPlayListItem).SrcPath = LiveSrcPath Then
                            ' When the out-of-window item's path equals LiveSrcPath, the
                            ' background video layer is stopped before the list moves past it.
                            StopBGV(False) 'skips restting media type to stills
                        End If

                        '******2011.06.27 End*****'

                        If BGVPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource Or _
                           BGVPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.Independant Then
                            ' HasPlayableItem must find a reachable item first. Otherwise a list
                            ' whose items are all out of their windows or missing would keep
                            ' queueing itself forever.
                            If Not HasPlayableItem(BGVPlaylist) Then Exit Sub
                            ' Advance with wrap. With 4 items, index 3 goes to 0 and any lower
                            ' index goes up by one.
                            If BGVPlaylist.PlaylistItems.Length > BGVPlaylist.CurrentPlayListItem + 1 Then
                                BGVPlaylist.CurrentPlayListItem += 1
                            Else
                                BGVPlaylist.CurrentPlayListItem = 0
                            End If
                            ' Each skipped item is queued as a new message. The walk wraps to item
                            ' 0 and goes on until it reaches an item whose window contains now, or
                            ' one that is not scheduled.
                            Me.BeginInvoke(New Action(Of Short)(AddressOf ProcessPlayList), Layer)
                            Exit Sub
                        End If

                        ' Lists with any other timing role return here and leave the index on the
                        ' out-of-window item. Nothing in this method moves them on.
                        Exit Sub
                    End If
                    dtNow = Nothing
                End If
#End Region


                Dim strSrcPath As String = BGVPlaylist.PlaylistItems(BGVPlaylist.CurrentPlayListItem).SrcPath
                ' An empty path or a missing file starts no timer. Independant and MasterClockSource
                ' lists move on to the next item while any item in the list can still be played.
                If strSrcPath = "" OrElse System.IO.File.Exists(strSrcPath) = False Then
                    If (BGVPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.Independant Or _
                        BGVPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource) AndAlso _
                        HasPlayableItem(BGVPlaylist) Then
                        ' This path does not wrap the index and recurses directly instead of
                        ' queueing. If the index passes the end, the recursive call lets
                        ' StopOrLoopPlaylist wrap it or stop the list. With 3 items and item 2
                        ' missing, the index becomes 3, which then loops back to 0 or ends the
                        ' list.
                        BGVPlaylist.CurrentPlayListItem += 1
                        ProcessPlayList(Layer)
                    End If
                    ' Lists with other timing roles simply return and stay on the missing item.
                    Exit Sub
                End If

                ' Cancel is checked again because the DoEvents in StopOrLoopPlaylist can run UI
                ' handlers, such as StopPlayList, between the start of this call and here.
                If BGVPlaylist.PlayList_Cancel = False Then
                    Dim bCutToClip = True 'hack to remove jump cut effect of playing 1sec of the next clip first

                    ' Image items set bUsingActiveClipArr and video items clear it. bLOOP_CLIP and
                    ' bCutTo keep their initial True values.
                    If BGVPlaylist.PlaylistItems(BGVPlaylist.CurrentPlayListItem).SrcType = clsPlayFile2XML.PlayListItem.SRCTypes.Image Then
                        bUsingActiveClipArr = True
                    Else
                        bUsingActiveClipArr = False
                    End If

                    ' Uses the layer's current transition name, curve and duration, stops with a
                    ' fade to transparent, and takes audio and resize from
                    ' AssignPlaylistAttributes.
                    PassMedia4_3D(strSrcPath, BGVTransitionName, BGVTransitionCurve, BGVTransitionDuration, _
                                bUsingActiveClipArr, bLOOP_CLIP, bCutToClip, bCutTo, sTemplateString, True, False, _
                                bAuto_Cont_List, BGVPlaylist.PlaylistRenderAudio, StopClipMethod.FadeToTransparent, BGVPlaylist.PlaylistResizeMethod)

                    If BGVPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.Independant Or _
                        BGVPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource Then

                        ' Only Independant and MasterClockSource lists arm this timer. Its tick
                        ' handler dispatches to the image or video tick routine and adds the
                        ' interval to BGV_AccululatedCounter.
                        tmr_BG_ClipPlaylist.Interval = globPlaylistTimerInterval
                        tmr_BG_ClipPlaylist.Start()
                    End If
                End If
            End If

        ElseIf Layer = 7 Then 'handle FGV playback

            ' Mirrors the background video branch for the foreground layer, using StopFGV, the FGV
            ' transition settings and tmr_FG_ClipPlaylist.
            If FGVPlaylist.CurrentPlayListItem <= FGVPlaylist.PlaylistItems.Length - 1 Then
#Region "Playlist Scheduling Used"
                If FGVPlaylist.PlaylistItems(FGVPlaylist.CurrentPlayListItem).Scheduled Then
                    ' Determine if "Now" falls between Start/EndDateTimes
                    Dim dtNow As DateTime = Now()
                    If dtNow > FGVPlaylist.PlaylistItems(FGVPlaylist.CurrentPlayListItem).StartDateTime And _
                        dtNow < FGVPlaylist.PlaylistItems(FGVPlaylist.CurrentPlayListItem).EndDateTime Then

                        '"Now" Does Fall Between Start/EndDateTimes, play the item

                    Else
                        '"Now" Does NOT Fall Between Start/EndDateTimes,
                        '...skip to next playlist item until != .SheduleItem

                        '******2011.06.27 start*****'

                        If FGVPlaylist.PlaylistItems(FGVPlaylist.CurrentPlayListItem).SrcPath = LiveSrcPath Then
                            StopFGV(False) 'skips restting media type to stills
                        End If

                        '******2011.06.27 End*****'

                        If FGVPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource Or _
                           FGVPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.Independant Then
                            If Not HasPlayableItem(FGVPlaylist) Then Exit Sub
                            If FGVPlaylist.PlaylistItems.Length > FGVPlaylist.CurrentPlayListItem + 1 Then
                                FGVPlaylist.CurrentPlayListItem += 1
                            Else
                                FGVPlaylist.CurrentPlayListItem = 0
                            End If
                            ' As in the background branch, each schedule skip is queued as a new
                            ' message instead of being called directly.
                            Me.BeginInvoke(New Action(Of Short)(AddressOf ProcessPlayList), Layer)
                            Exit Sub
                        End If

                        Exit Sub
                    End If
                    dtNow = Nothing
                End If
#End Region

                Dim strSrcPath As String = FGVPlaylist.PlaylistItems(FGVPlaylist.CurrentPlayListItem).SrcPath
                If strSrcPath = "" OrElse System.IO.File.Exists(strSrcPath) = False Then
                    If (FGVPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.Independant Or _
                        FGVPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource) AndAlso _
                        HasPlayableItem(FGVPlaylist) Then
                        FGVPlaylist.CurrentPlayListItem += 1
                        ' Recurses directly. An index that passes the end is wrapped or ends the
                        ' list in StopOrLoopPlaylist.
                        ProcessPlayList(Layer)
                    End If
                    Exit Sub
                End If

                If FGVPlaylist.PlayList_Cancel = False Then
                    ' Unlike the background video branch, bCutToClip is passed as False for the
                    ' foreground layer.
                    Dim bCutToClip = False 'hack to remove jump cut effect of playing 1sec of the next clip first

                    If FGVPlaylist.PlaylistItems(FGVPlaylist.CurrentPlayListItem).SrcType = clsPlayFile2XML.PlayListItem.SRCTypes.Image Then
                        bUsingActiveClipArr = True
                    Else
                        bUsingActiveClipArr = False
                    End If

                    PassMedia4_3D(strSrcPath, FGVTransitionName, FGVTransitionCurve, FGVTransitionDuration, _
                                    bUsingActiveClipArr, bLOOP_CLIP, bCutToClip, bCutTo, sTemplateString, True, False, _
                                    bAuto_Cont_List, FGVPlaylist.PlaylistRenderAudio, StopClipMethod.FadeToTransparent, FGVPlaylist.PlaylistResizeMethod)


                    If FGVPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.Independant Or _
                        FGVPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource Then

                        ' Only Independant and MasterClockSource foreground lists arm the clip
                        ' timer, with the global interval.
                        tmr_FG_ClipPlaylist.Interval = globPlaylistTimerInterval
                        tmr_FG_ClipPlaylist.Start()
                    End If
                End If
            End If

        ElseIf Layer = 4 Then '      BG_BugPlaylist
            ' Bug lists follow the same schedule and missing-file rules. They hide the bug instead
            ' of stopping video, and send the item as a template through PassTemplateXML instead
            ' of PassMedia4_3D.
            If BG_BugPlaylist.CurrentPlayListItem <= BG_BugPlaylist.PlaylistItems.Length - 1 Then
#Region "Playlist Scheduling Used"
                If BG_BugPlaylist.PlaylistItems(BG_BugPlaylist.CurrentPlayListItem).Scheduled Then
                    ' Determine if "Now" falls between Start/EndDateTimes
                    Dim dtNow As DateTime = Now()
                    If dtNow > BG_BugPlaylist.PlaylistItems(BG_BugPlaylist.CurrentPlayListItem).StartDateTime And _
                        dtNow < BG_BugPlaylist.PlaylistItems(BG_BugPlaylist.CurrentPlayListItem).EndDateTime Then

                        '"Now" Does Fall Between Start/EndDateTimes, play the item

                    Else
                        '"Now" Does NOT Fall Between Start/EndDateTimes,
                        '...skip to next playlist item until != .SheduleItem

                        '******2011.06.27 start*****'

                        If BG_BugPlaylist.PlaylistItems(BG_BugPlaylist.CurrentPlayListItem).SrcPath = LiveSrcPath Then
                            ' When the out-of-window item's path equals LiveSrcPath, the
                            ' background bug is hidden before skipping.
                            Hide_BGBug(False)
                        End If

                        '******2011.06.27 End*****'

                        If BG_BugPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource Or _
                           BG_BugPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.Independant Then
                            If Not HasPlayableItem(BG_BugPlaylist) Then Exit Sub
                            If BG_BugPlaylist.PlaylistItems.Length > BG_BugPlaylist.CurrentPlayListItem + 1 Then
                                BG_BugPlaylist.CurrentPlayListItem += 1
                            Else
                                BG_BugPlaylist.CurrentPlayListItem = 0
                            End If
                            Me.BeginInvoke(New Action(Of Short)(AddressOf ProcessPlayList), Layer)
                            Exit Sub
                        End If

                        Exit Sub
                    End If
                    dtNow = Nothing
                End If
#End Region

                Dim strSrcPath As String = BG_BugPlaylist.PlaylistItems(BG_BugPlaylist.CurrentPlayListItem).SrcPath
                If strSrcPath = "" OrElse System.IO.File.Exists(strSrcPath) = False Then
                    If (BG_BugPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.Independant Or _
                        BG_BugPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource) AndAlso _
                        HasPlayableItem(BG_BugPlaylist) Then
                        BG_BugPlaylist.CurrentPlayListItem += 1
                        ProcessPlayList(Layer)
                    End If
                    Exit Sub
                End If

                If BG_BugPlaylist.PlayList_Cancel = False Then
                    ' Bug items are treated as pictures. frmUI.aborting() is checked before each
                    ' frmUI.mvp call, and returning there leaves without passing the template or
                    ' arming the timer.
                    CurrentMediaType = MediaType.Picture
                    If frmUI.aborting() Then Return
                    ' The BG_Bug transition and easing curve are set before the template is
                    ' passed. The transition name is also kept, trimmed, in
                    ' sLastUsedBGBugTransition.
                    frmUI.mvp.setNextClipTransition(_3DIndex, _3DLayers.BG_Bug, BG_BugTransitionName, BG_BugTransitionDuration)
                    sLastUsedBGBugTransition = BG_BugTransitionName.Trim
                    If frmUI.aborting() Then Return
                    frmUI.mvp.setNextClipEasingCurve(_3DIndex, _3DLayers.BG_Bug, BG_BugTransitionCurve, 0, 0, 0)

                    ' The second argument is True here and False in the foreground bug branch. The
                    ' third is True in both.
                    PassTemplateXML(strSrcPath, True, True)

                    If BG_BugPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.Independant Or _
                        BG_BugPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource Then

                        ' Bug timers use a fixed interval of 500 instead of
                        ' globPlaylistTimerInterval.
                        tmr_BG_BugPlaylist.Interval = 500
                        tmr_BG_BugPlaylist.Enabled = True
                        tmr_BG_BugPlaylist.Start()
                    End If
                End If
            End If
        ElseIf Layer = 6 Then '      FG_BugPlaylist
            If FG_BugPlaylist.CurrentPlayListItem <= FG_BugPlaylist.PlaylistItems.Length - 1 Then
#Region "Playlist Scheduling Used"
                If FG_BugPlaylist.PlaylistItems(FG_BugPlaylist.CurrentPlayListItem).Scheduled Then
                    ' Determine if "Now" falls between Start/EndDateTimes
                    Dim dtNow As DateTime = Now()
                    If dtNow > FG_BugPlaylist.PlaylistItems(FG_BugPlaylist.CurrentPlayListItem).StartDateTime And _
                        dtNow < FG_BugPlaylist.PlaylistItems(FG_BugPlaylist.CurrentPlayListItem).EndDateTime Then

                        '"Now" Does Fall Between Start/EndDateTimes, play the item

                    Else
                        '"Now" Does NOT Fall Between Start/EndDateTimes,
                        '...skip to next playlist item until != .SheduleItem

                        '******2011.06.27 start*****'

                        If FG_BugPlaylist.PlaylistItems(FG_BugPlaylist.CurrentPlayListItem).SrcPath = LiveSrcPath Then
                            ' When the out-of-window item's path equals LiveSrcPath, the
                            ' foreground bug is hidden before skipping.
                            Hide_FGBug(False)
                        End If

                        '******2011.06.27 End*****'

                        If FG_BugPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource Or _
                           FG_BugPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.Independant Then
                            If Not HasPlayableItem(FG_BugPlaylist) Then Exit Sub
                            If FG_BugPlaylist.PlaylistItems.Length > FG_BugPlaylist.CurrentPlayListItem + 1 Then
                                FG_BugPlaylist.CurrentPlayListItem += 1
                            Else
                                FG_BugPlaylist.CurrentPlayListItem = 0
                            End If
                            Me.BeginInvoke(New Action(Of Short)(AddressOf ProcessPlayList), Layer)
                            Exit Sub
                        End If

                        Exit Sub
                    End If
                    dtNow = Nothing
                End If
#End Region

                Dim strSrcPath As String = FG_BugPlaylist.PlaylistItems(FG_BugPlaylist.CurrentPlayListItem).SrcPath
                If strSrcPath = "" OrElse System.IO.File.Exists(strSrcPath) = False Then
                    If (FG_BugPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.Independant Or _
                        FG_BugPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource) AndAlso _
                        HasPlayableItem(FG_BugPlaylist) Then
                        FG_BugPlaylist.CurrentPlayListItem += 1
                        ProcessPlayList(Layer)
                    End If
                    Exit Sub
                End If

                If FG_BugPlaylist.PlayList_Cancel = False Then
                    CurrentMediaType = MediaType.Picture
                    If frmUI.aborting() Then Return
                    ' Same transition setup as the background bug, on the FG_Bug layer, with the
                    ' name kept in sLastUsedFGBugTransition.
                    frmUI.mvp.setNextClipTransition(_3DIndex, _3DLayers.FG_Bug, FG_BugTransitionName, FG_BugTransitionDuration)
                    sLastUsedFGBugTransition = FG_BugTransitionName.Trim
                    If frmUI.aborting() Then Return
                    frmUI.mvp.setNextClipEasingCurve(_3DIndex, _3DLayers.FG_Bug, FG_BugTransitionCurve, 0, 0, 0)

                    PassTemplateXML(strSrcPath, False, True)

                    ' The foreground overlay draw timer is enabled for each foreground bug item
                    ' passed here, whatever the timing role.
                    tmrDraw_FGOverlay.Enabled = True
                    If FG_BugPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.Independant Or _
                        FG_BugPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource Then

                        ' Same fixed interval of 500 as the background bug timer.
                        tmr_FG_BugPlaylist.Interval = 500
                        tmr_FG_BugPlaylist.Enabled = True
                        tmr_FG_BugPlaylist.Start()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' True when some item of the list has an existing file and is unscheduled or in its window now.
    ''' </summary>
    Private Function HasPlayableItem(ByVal pl As clsPlaylist) As Boolean
        ' Now is read once, so every item is tested against the same instant with the same
        ' exclusive window test as ProcessPlayList. PlaylistItems must not be Nothing; callers
        ' reach this only after PlaylistCancelled has checked that.
        Dim dtNow As DateTime = Now()
        For i As Integer = 0 To pl.PlaylistItems.Length - 1
            With pl.PlaylistItems(i)
                If .SrcPath <> "" AndAlso System.IO.File.Exists(.SrcPath) AndAlso _
                   (Not .Scheduled OrElse (dtNow > .StartDateTime And dtNow < .EndDateTime)) Then
                    Return True
                End If
            End With
        Next
        Return False
    End Function

    ''' <summary>
    ''' Declared without a return type, so it returns Object. When the layer's items are Nothing it
    ''' marks the list stopped and cancelled and returns True. Otherwise no Return runs, and the
    ''' caller's If reads the resulting Nothing as False. Unknown layer values also give Nothing.
    ''' </summary>
    Private Function PlaylistCancelled(ByVal Layer As Short)
        If Layer = 2 Then
            If BGVPlaylist.PlaylistItems Is Nothing Then
                BGVPlaylist.RunningPlaylistMode = False
                BGVPlaylist.PlayList_Cancel = True
                Return True
            End If
        ElseIf Layer = 7 Then
            If FGVPlaylist.PlaylistItems Is Nothing Then
                FGVPlaylist.RunningPlaylistMode = False
                FGVPlaylist.PlayList_Cancel = True
                Return True
            End If
        ElseIf Layer = 6 Then
            If FG_BugPlaylist.PlaylistItems Is Nothing Then
                FG_BugPlaylist.RunningPlaylistMode = False
                FG_BugPlaylist.PlayList_Cancel = True
                Return True
            End If
        ElseIf Layer = 4 Then
            If BG_BugPlaylist.PlaylistItems Is Nothing Then
                BG_BugPlaylist.RunningPlaylistMode = False
                BG_BugPlaylist.PlayList_Cancel = True
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Acts only when the index has passed the last item, for example index 3 in a 3-item list.
    ''' bExitNeeded is only ever set to True here, so the caller must pass in False.
    ''' </summary>
    Private Sub StopOrLoopPlaylist(ByVal Layer As Short, ByRef bExitNeeded As Boolean)

        If Layer = 2 Then 'handle BGV playback

            If BGVPlaylist.CurrentPlayListItem > BGVPlaylist.PlaylistItems.Length - 1 Then
                If BGVPlaylist.LoopPlaylist Then
                    ' DoEvents lets pending UI messages run before the restart. Handlers run there
                    ' can change the playlist flags, which ProcessPlayList checks again before
                    ' playing.
                    System.Windows.Forms.Application.DoEvents()
                    BGVPlaylist.CurrentPlayListItem = 0
                Else
                    ' A non-looping list stops its timer, leaves running mode, is marked cancelled
                    ' and is reset to 0. A later load of the same file then starts from item 0, or
                    ' from item 1 when AutoResumePlaylist is set.
                    tmr_BG_ClipPlaylist.Stop()
                    tmr_BG_ClipPlaylist.Enabled = False
                    BGVPlaylist.RunningPlaylistMode = False
                    BGVPlaylist.PlayList_Cancel = True
                    BGVPlaylist.CurrentPlayListItem = 0
                    bExitNeeded = True
                    Exit Sub
                End If
            End If
        ElseIf Layer = 7 Then ' handle FGV playback

            If FGVPlaylist.CurrentPlayListItem > FGVPlaylist.PlaylistItems.Length - 1 Then
                If FGVPlaylist.LoopPlaylist Then
                    System.Windows.Forms.Application.DoEvents()
                    FGVPlaylist.CurrentPlayListItem = 0
                Else
                    tmr_FG_ClipPlaylist.Stop()
                    FGVPlaylist.RunningPlaylistMode = False
                    FGVPlaylist.PlayList_Cancel = True
                    FGVPlaylist.CurrentPlayListItem = 0
                    bExitNeeded = True
                    Exit Sub
                End If
            End If
        ElseIf Layer = 4 Then '      BG_BugPlaylist

            If BG_BugPlaylist.CurrentPlayListItem > BG_BugPlaylist.PlaylistItems.Length - 1 Then
                If BG_BugPlaylist.LoopPlaylist Then
                    System.Windows.Forms.Application.DoEvents()
                    BG_BugPlaylist.CurrentPlayListItem = 0
                Else
                    tmr_BG_BugPlaylist.Stop()
                    tmr_BG_BugPlaylist.Enabled = False
                    BG_BugPlaylist.RunningPlaylistMode = False
                    BG_BugPlaylist.PlayList_Cancel = True
                    BG_BugPlaylist.CurrentPlayListItem = 0
                    bExitNeeded = True
                    Exit Sub
                End If
            End If
        ElseIf Layer = 6 Then ' FG_BugPlaylist

            If FG_BugPlaylist.CurrentPlayListItem > FG_BugPlaylist.PlaylistItems.Length - 1 Then
                If FG_BugPlaylist.LoopPlaylist Then
                    System.Windows.Forms.Application.DoEvents()
                    FG_BugPlaylist.CurrentPlayListItem = 0
                Else
                    tmr_FG_BugPlaylist.Stop()
                    tmr_FG_BugPlaylist.Enabled = False
                    FG_BugPlaylist.RunningPlaylistMode = False
                    FG_BugPlaylist.PlayList_Cancel = True
                    FG_BugPlaylist.CurrentPlayListItem = 0
                    bExitNeeded = True
                    Exit Sub
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Public way to end a layer's list. It clears running mode and sets cancel, but only when the
    ''' list is running, and stops no timers.
    ''' </summary>
    Public Sub StopPlayList(ByVal Layer As Short)

        If Layer = 2 Then ' handle BGV playback
            If BGVPlaylist.RunningPlaylistMode Then
                BGVPlaylist.RunningPlaylistMode = False
                ' The background clip tick handler sees these flags on its next tick, stops its
                ' timer and zeroes the counter. ProcessPlayList plays nothing while cancel is set.
                BGVPlaylist.PlayList_Cancel = True
            End If
        ElseIf Layer = 7 Then ' handle FGV playback
            If FGVPlaylist.RunningPlaylistMode Then
                FGVPlaylist.RunningPlaylistMode = False
                FGVPlaylist.PlayList_Cancel = True
            End If
        ElseIf Layer = 6 Then '      FG_BugPlaylist
            If FG_BugPlaylist.RunningPlaylistMode Then
                FG_BugPlaylist.RunningPlaylistMode = False
                FG_BugPlaylist.PlayList_Cancel = True
            End If
        ElseIf Layer = 4 Then '      BG_BugPlaylist
            If BG_BugPlaylist.RunningPlaylistMode Then
                BG_BugPlaylist.RunningPlaylistMode = False
                BG_BugPlaylist.PlayList_Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs when the background clip timer fires.
    ''' </summary>
    Private Sub tmr_BG_ClipPlaylist_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmr_BG_ClipPlaylist.Tick
        ' The interval is reapplied from globPlaylistTimerInterval so that it matches the amount
        ' added to the counter below.
        tmr_BG_ClipPlaylist.Interval = globPlaylistTimerInterval
        ' The timer is stopped first, so it fires again only if the image or video tick routine,
        ' or ProcessPlayList, starts it again.
        tmr_BG_ClipPlaylist.Stop()
        ' The counter grows by one interval per tick. With an interval of 1000, three ticks since
        ' the last reset give 3000. It is reset on a fresh load and below when playback is no
        ' longer running.
        BGV_AccululatedCounter += globPlaylistTimerInterval

        ' Playback goes on only while the list is running, not cancelled and has items. Otherwise
        ' the timer stays stopped and the counter returns to 0.
        If BGVPlaylist IsNot Nothing And BGVPlaylist.PlayList_Cancel = False And BGVPlaylist.RunningPlaylistMode = True And _
            BGVPlaylist.PlaylistItems IsNot Nothing Then

            ' The current item's SrcType picks the routine. Any other type does nothing and leaves
            ' the timer stopped.
            If BGVPlaylist.PlaylistItems(BGVPlaylist.CurrentPlayListItem).SrcType = clsPlayFile2XML.PlayListItem.SRCTypes.Image Then
                BG_ClipPlaylist_Tick_Image()

            ElseIf BGVPlaylist.PlaylistItems(BGVPlaylist.CurrentPlayListItem).SrcType = clsPlayFile2XML.PlayListItem.SRCTypes.Video Then
                BG_ClipPlaylist_Tick_Video()
            End If
        Else
            tmr_BG_ClipPlaylist.Stop()
            BGV_AccululatedCounter = 0
        End If
    End Sub

End Class
