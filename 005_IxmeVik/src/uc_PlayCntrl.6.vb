Imports System.Xml.XPath
Imports Newtonsoft.Json


Partial Public Class uc_PlayCntrl
    Inherits System.Windows.Forms.UserControl

#Region "Structures & Enumerations"


#End Region


#Region "Variables & Declarations"

    'BGVPlaylist...All BGV variables in this group belong UC_MediaType.video use for BGV (background Video) layer

    'FGVPlaylist...All FGV variables in this group belong UC_MediaType.video use for FGV (foreground Video) layer

    'BG_BugPlaylist...All BG_Bug variables in this group belong UC_MediaType.Bug use for BG_Bug  (Background Bug) layer

    'FG_BugPlaylist...All FG_Bug variables in this group belong UC_MediaType.Bug use for FG_Bug  (Foreground Bug) layer

#End Region

#Region "Playlist Handlers"

    ''' <summary>
    ''' Plays the current item of one layer: it clamps the index, applies the item's schedule, sends
    ''' a sync for MasterClockSource playlists, passes the file to the renderer and starts the layer
    ''' timer. A missing file, a cancelled playlist or a null item ends it without starting the
    ''' timer.
    ''' </summary>
    Private Sub _ProcessPlaylistItem_Sync(ByVal layer As modGlobals._3DLayers, ByVal bCalledByMasterPlaylist As Boolean)
        'bCalledByMasterPlaylist = true then Note: called by masterplaylist above
        'bCalledByMasterPlaylist = False if its called by AdvancePlaylistPointer from the auto-advance timer-events or by the play/pause etc commands from the UI (eg: play command)

        If layer < 0 Then Exit Sub
        Dim bIsImage As Boolean = False
        Dim bUseTransition As Boolean = True
        Dim bResetCounter As Boolean = True

        Dim bPlayLinearAssetHorizen As Boolean = True
        Dim bPlayLinearAssetVertical As Boolean = False
        Dim bPlayAudio As Boolean = False
        Dim sFilename As String = String.Empty
        Dim sTransitionName As String = String.Empty
        Dim sTransitionCurve As String = String.Empty
        Dim dTransitionDuration As Double = 000.0


        ' Layers other than BG_ClipLayer, BG_Bug, FG_Bug and FG_ClipLayer leave this as Nothing,
        ' so nothing below runs.
        Dim _Playlist As clsPlaylist = Nothing
        Select Case layer
            Case _3DLayers.BG_Bug
                _Playlist = BG_BugPlaylist
                sTransitionName = BG_BugTransitionName
                sTransitionCurve = BG_BugTransitionCurve
                dTransitionDuration = BG_BugTransitionDuration
            Case _3DLayers.BG_ClipLayer
                _Playlist = BGVPlaylist
                sTransitionName = BGVTransitionName
                sTransitionCurve = BGVTransitionCurve
                dTransitionDuration = BGVTransitionDuration
            Case _3DLayers.FG_Bug
                _Playlist = FG_BugPlaylist
                sTransitionName = FG_BugTransitionName
                sTransitionCurve = FG_BugTransitionCurve
                dTransitionDuration = FG_BugTransitionDuration
            Case _3DLayers.FG_ClipLayer
                _Playlist = FGVPlaylist
                sTransitionName = FGVTransitionName
                sTransitionCurve = FGVTransitionCurve
                dTransitionDuration = FGVTransitionDuration
        End Select


        If _Playlist IsNot Nothing Then
            If (_Playlist.PlaylistItems IsNot Nothing) Then
                If (_Playlist.PlaylistItems.Length > 0) Then
                    If _Playlist.CurrentPlayListItem < 0 Then
                        _Playlist.CurrentPlayListItem = 0
                    End If
                    ' The index can sit past the end if the playlist was replaced by a shorter
                    ' one. It wraps to the first item rather than failing on the array access.
                    If _Playlist.PlaylistItems.Length <= _Playlist.CurrentPlayListItem Then
                        _Playlist.CurrentPlayListItem = 0
                    End If

                    'playlists with a master timing role are not processed here when called by the master playlist
                    If bCalledByMasterPlaylist = False OrElse (_Playlist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClock Or _Playlist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource) = False Then
                        'the part evaluates for time of day....if the time is within the scheduled period...it all good and nothing changes
                        '..if its not within the schedule time period.....then we move to the next item / revert to default etc
                        Try
                            If (_Playlist.PlaylistItems.Length > _Playlist.CurrentPlayListItem) Then
                                ' A null slot skips straight to the end of the method, so no file
                                ' is played and no timer is started.
                                If _Playlist.PlaylistItems(_Playlist.CurrentPlayListItem) Is Nothing Then GoTo EndProc

                                If (_Playlist.PlaylistItems(_Playlist.CurrentPlayListItem).Scheduled = True) Then
                                    Dim dtNow As DateTime = Now
                                    ' The bounds are exclusive: a time exactly equal to
                                    ' StartDateTime or EndDateTime counts as outside the schedule.
                                    If (dtNow > _Playlist.PlaylistItems(_Playlist.CurrentPlayListItem).StartDateTime And dtNow < _Playlist.PlaylistItems(_Playlist.CurrentPlayListItem).EndDateTime) = False Then
                                        'if its outside of scheduled time..then revert to default/background or to the default audio layer
                                        'below checks to see if this mp was playing (playing any media other than... 
                                        If _Playlist.PlaylistItems(_Playlist.CurrentPlayListItem).SrcPath = LiveSrcPath Then
                                            'outside timeperiod = remove media....within time period = play it
                                            Select Case layer
                                                ' Reached only when the expired item is the one held
                                                ' in LiveSrcPath. Only then is the layer cleared.
                                                Case modGlobals._3DLayers.BG_Bug
                                                    Hide_BGBug(False)
                                                Case modGlobals._3DLayers.BG_ClipLayer
                                                    StopBGV(False)
                                                Case modGlobals._3DLayers.FG_Bug
                                                    Hide_FGBug(False)
                                                Case modGlobals._3DLayers.FG_ClipLayer
                                                    StopFGV(False)
                                                Case Else
                                            End Select
                                        End If

                                        ' Only MasterClockSource and Independant step past an
                                        ' expired item. Other roles fall through and still pass
                                        ' the current item to the renderer below.
                                        If _Playlist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource Or _Playlist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.Independant Then
                                            'if the playlist is not a master...then move on to the next item if it includes schedules...as the before logic applies only for master playlists
                                            'We choose to move on if the scheduled time has passed..otherwise we want to remain in a permanent loop
                                            Select Case layer
                                                Case modGlobals._3DLayers.BG_Bug
                                                    ' This step always wraps to 0 at the end, whatever
                                                    ' LoopPlaylist is set to.
                                                    If (BG_BugPlaylist.PlaylistItems.Length > BG_BugPlaylist.CurrentPlayListItem + 1) Then
                                                        BG_BugPlaylist.CurrentPlayListItem += 1
                                                    Else
                                                        BG_BugPlaylist.CurrentPlayListItem = 0
                                                    End If
                                                Case modGlobals._3DLayers.BG_ClipLayer
                                                    If (BGVPlaylist.PlaylistItems.Length > BGVPlaylist.CurrentPlayListItem + 1) Then
                                                        BGVPlaylist.CurrentPlayListItem += 1
                                                    Else
                                                        BGVPlaylist.CurrentPlayListItem = 0
                                                    End If
                                                Case modGlobals._3DLayers.FG_Bug
                                                    If (FG_BugPlaylist.PlaylistItems.Length > FG_BugPlaylist.CurrentPlayListItem + 1) Then
                                                        FG_BugPlaylist.CurrentPlayListItem += 1
                                                    Else
                                                        FG_BugPlaylist.CurrentPlayListItem = 0
                                                    End If
                                                Case modGlobals._3DLayers.FG_ClipLayer
                                                    If (FGVPlaylist.PlaylistItems.Length > FGVPlaylist.CurrentPlayListItem + 1) Then
                                                        FGVPlaylist.CurrentPlayListItem += 1
                                                    Else
                                                        FGVPlaylist.CurrentPlayListItem = 0
                                                    End If
                                                Case Else
                                            End Select
                                            ' Exit Sub is needed so this call does not also play
                                            ' the expired item after the next one has been
                                            ' handled.
                                            If Not _AnyItemPlayable(_Playlist) Then Exit Sub
                                            Me.BeginInvoke(New Action(Of Int16, Boolean)(AddressOf _ProcessNextPlayListItem_AllLayers), CShort(layer), False)
                                            Exit Sub

                                        End If 'end of inner if for timing roles
                                    End If ' end of if statement if we are within scheduled time
                                    dtNow = Nothing
                                End If

                                sFilename = _Playlist.PlaylistItems(_Playlist.CurrentPlayListItem).SrcPath

                                sFilename = sFilename.Trim()
                                'check if source files exist
                                If glob_FileExists(sFilename) = False Then
                                    ' Independant and MasterClockSource lists move on to the next item
                                    ' while any item in the list can still be played.
                                    Dim bEnd As Boolean = False
                                    If (_Playlist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.Independant Or _
                                        _Playlist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource) AndAlso _
                                        _AnyItemPlayable(_Playlist) AndAlso _AdvancePlaylistPointer(layer, -1, -1, bEnd) AndAlso Not bEnd Then
                                        _ProcessNextPlayListItem_AllLayers(layer, False)
                                    End If
                                    Exit Sub
                                End If

                                'paused:  'will exit loop and exit proc and jump directly to final section...so we dont spin the loop but instead
                                'allow the ongoing flow to continue for the next tick..once we get back to an active flow(player mode) all sections execute as expected
                                If _Playlist.PlayList_Cancel = True Then Exit Sub

                                ' Passed as the time-on-target to both the sync and the renderer.
                                ' It is never changed here, so both always receive 0.
                                Dim lTOT As Long = 0

                                If (_Playlist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource) Then
                                    ' The sync carries CurrentPlayListItem. It is sent before the
                                    ' item goes to the renderer, so remote servers learn the index
                                    ' the local layer is about to show.
                                    _SendVideoPlaylistSynch(layer, lTOT)
                                End If
                                Dim bUseDual As Boolean = False
                                ' Only the two background layers ask the renderer for dual mode.
                                If layer = modGlobals._3DLayers.BG_Bug Or layer = modGlobals._3DLayers.BG_ClipLayer Then
                                    bUseDual = True
                                End If

                                If _Playlist.PlaylistItems(_Playlist.CurrentPlayListItem).SrcType = clsPlayFile2XML.PlayListItem.SRCTypes.Image Then
                                    bIsImage = True
                                Else
                                    bIsImage = False
                                End If

                                PassMedia4_3D(sFilename, sTransitionName, sTransitionCurve, dTransitionDuration, bIsImage, bPlayLinearAssetHorizen, bUseDual, bResetCounter, "", bUseTransition, bPlayAudio, bPlayLinearAssetVertical, _Playlist.PlaylistRenderAudio, StopClipMethod.FadeToTransparent, _Playlist.PlaylistResizeMethod, lTOT)

                                ' Listener roles start no timer of their own. Their index moves
                                ' only through network or local-master calls to
                                ' _AdvancePlaylistPointer.
                                If (_Playlist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.Independant Or _Playlist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource) Then

                                    Select Case layer
                                        Case modGlobals._3DLayers.BG_ClipLayer
                                            ' The interval is reloaded from the global on every
                                            ' start, so a changed global takes effect at the next
                                            ' item.
                                            tmr_BG_ClipPlaylist.Interval = modGlobals.globPlaylistTimerInterval
                                            tmr_BG_ClipPlaylist.Start()
                                        Case modGlobals._3DLayers.BG_Bug
                                            tmr_BG_BugPlaylist.Interval = modGlobals.globPlaylistTimerInterval
                                            tmr_BG_BugPlaylist.Start()
                                        Case modGlobals._3DLayers.FG_Bug
                                            tmr_FG_BugPlaylist.Interval = modGlobals.globPlaylistTimerInterval
                                            tmr_FG_BugPlaylist.Start()
                                        Case modGlobals._3DLayers.FG_ClipLayer
                                            tmr_FG_ClipPlaylist.Interval = modGlobals.globPlaylistTimerInterval
                                            tmr_FG_ClipPlaylist.Start()
                                        Case Else
                                            Exit Select
                                    End Select
                                End If

                            End If
                        Catch ex As Exception
                            If (ex Is Nothing = False) AndAlso ex.Message IsNot Nothing Then
                                LOG.AddMSG("ProcessPlaylistItem_Sync: " & ex.Message.ToString(), True)
                            End If
                        End Try

                    End If
                End If
            End If
        End If
EndProc:

    End Sub

    ''' <summary>
    ''' Returns True only when the layer's playlist has no item array, and it marks that playlist as
    ''' cancelled and not running. The playlist object itself must exist, or the property access
    ''' throws. Unknown layers return False.
    ''' </summary>
    Private Function PlaylistCancelled(ByVal Layer As Int16) As Boolean
        If Layer = 2 Then
            If BGVPlaylist.PlaylistItems IsNot Nothing Then
            Else
                BGVPlaylist.RunningPlaylistMode = False
                BGVPlaylist.PlayList_Cancel = True
                Return True
            End If

        ElseIf Layer = 7 Then
            If FGVPlaylist.PlaylistItems IsNot Nothing Then
            Else
                FGVPlaylist.RunningPlaylistMode = False
                FGVPlaylist.PlayList_Cancel = True
                Return True
            End If

        ElseIf Layer = 6 Then
            If FG_BugPlaylist.PlaylistItems IsNot Nothing Then
            Else
                FG_BugPlaylist.RunningPlaylistMode = False
                FG_BugPlaylist.PlayList_Cancel = True
                Return True
            End If

        ElseIf Layer = 4 Then
            If BG_BugPlaylist.PlaylistItems IsNot Nothing Then
            Else
                BG_BugPlaylist.RunningPlaylistMode = False
                BG_BugPlaylist.PlayList_Cancel = True
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Deals with an index that has run past the end. With looping on, the index goes back to 0.
    ''' Otherwise the timer is stopped, the playlist is cancelled, the index is reset and
    ''' bExitNeeded is raised. bExitNeeded is only ever set to True, so the caller must start it at
    ''' False.
    ''' </summary>
    Private Sub StopOrLoopPlaylist(ByVal Layer As Int16, ByRef bExitNeeded As Boolean)
        If Layer = 2 Then
            If (BGVPlaylist.CurrentPlayListItem > BGVPlaylist.PlaylistItems.Length - 1) Then
                If BGVPlaylist.LoopPlaylist = True Then
                    ' DoEvents lets pending messages, including other layers' timer ticks, run
                    ' before the index is reset. Handlers can therefore re-enter this control at
                    ' this point.
                    Application.DoEvents()
                    BGVPlaylist.CurrentPlayListItem = 0
                Else
                    tmr_BG_ClipPlaylist.Stop()
                    tmr_BG_ClipPlaylist.Enabled = False
                    BGVPlaylist.RunningPlaylistMode = False
                    BGVPlaylist.PlayList_Cancel = True
                    BGVPlaylist.CurrentPlayListItem = 0
                    bExitNeeded = True
                End If
            End If

        ElseIf Layer = 7 Then
            If (FGVPlaylist.CurrentPlayListItem > FGVPlaylist.PlaylistItems.Length - 1) Then
                If FGVPlaylist.LoopPlaylist = True Then
                    Application.DoEvents()
                    FGVPlaylist.CurrentPlayListItem = 0
                Else
                    tmr_FG_ClipPlaylist.Stop()
                    FGVPlaylist.RunningPlaylistMode = False
                    FGVPlaylist.PlayList_Cancel = True
                    FGVPlaylist.CurrentPlayListItem = 0
                    bExitNeeded = True
                End If
            End If

        ElseIf Layer = 4 Then
            If (BG_BugPlaylist.CurrentPlayListItem > BG_BugPlaylist.PlaylistItems.Length - 1) Then
                If BG_BugPlaylist.LoopPlaylist = True Then
                    Application.DoEvents()
                    BG_BugPlaylist.CurrentPlayListItem = 0
                Else
                    tmr_BG_BugPlaylist.Stop()
                    tmr_BG_BugPlaylist.Enabled = False
                    BG_BugPlaylist.RunningPlaylistMode = False
                    BG_BugPlaylist.PlayList_Cancel = True
                    BG_BugPlaylist.CurrentPlayListItem = 0
                    bExitNeeded = True 'we know the playlist has been switched out or cancelled
                End If
            End If

        ElseIf Layer = 6 Then
            If (FG_BugPlaylist.CurrentPlayListItem > FG_BugPlaylist.PlaylistItems.Length - 1) Then
                If FG_BugPlaylist.LoopPlaylist = True Then
                    Application.DoEvents()
                    FG_BugPlaylist.CurrentPlayListItem = 0
                Else
                    tmr_FG_BugPlaylist.Stop()
                    tmr_FG_BugPlaylist.Enabled = False
                    FG_BugPlaylist.RunningPlaylistMode = False
                    FG_BugPlaylist.PlayList_Cancel = True
                    FG_BugPlaylist.CurrentPlayListItem = 0
                    bExitNeeded = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' This only sets flags and does not touch the timer. The next tick sees PlayList_Cancel, stops
    ''' the timer and clears the counter.
    ''' </summary>
    Public Sub StopPlayList(ByVal Layer As Int16)
        If Layer = 2 Then
            If BGVPlaylist.RunningPlaylistMode = True Then
                BGVPlaylist.RunningPlaylistMode = False
                BGVPlaylist.PlayList_Cancel = True
            End If
        ElseIf Layer = 7 Then
            If FGVPlaylist.RunningPlaylistMode = True Then
                FGVPlaylist.RunningPlaylistMode = False
                FGVPlaylist.PlayList_Cancel = True
            End If
        ElseIf Layer = 6 Then
            If FG_BugPlaylist.RunningPlaylistMode = True Then
                FG_BugPlaylist.RunningPlaylistMode = False
                FG_BugPlaylist.PlayList_Cancel = True
            End If
        ElseIf Layer = 4 Then
            If BG_BugPlaylist.RunningPlaylistMode = True Then
                BG_BugPlaylist.RunningPlaylistMode = False
                BG_BugPlaylist.PlayList_Cancel = True
            End If
        End If
    End Sub
#End Region


#Region "Timer Events & Playlist Handling"

    ''' <summary>
    ''' The sender's identity picks the layer. Its counter field is passed ByRef so the handler
    ''' updates the field itself.
    ''' </summary>
    Private Sub _AllTimers_Playlist_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmr_FG_ClipPlaylist.Tick, tmr_BG_ClipPlaylist.Tick, tmr_BG_BugPlaylist.Tick, tmr_FG_BugPlaylist.Tick
        Dim _Timer As System.Windows.Forms.Timer = CType(sender, System.Windows.Forms.Timer)

        If _Timer IsNot Nothing Then
            Dim layer As modGlobals._3DLayers
            If _Timer Is tmr_BG_BugPlaylist = True Then
                layer = modGlobals._3DLayers.BG_Bug
                _AllTimers_Playlist_TickHandler(_Timer, BG_BUG_AccululatedCounter, BG_BugPlaylist, layer)
            ElseIf _Timer Is tmr_BG_ClipPlaylist = True Then
                layer = modGlobals._3DLayers.BG_ClipLayer
                _AllTimers_Playlist_TickHandler(_Timer, BGV_AccululatedCounter, BGVPlaylist, layer)
            ElseIf _Timer Is tmr_FG_BugPlaylist = True Then
                layer = modGlobals._3DLayers.FG_Bug
                _AllTimers_Playlist_TickHandler(_Timer, FG_BUG_AccululatedCounter, FG_BugPlaylist, layer)
            ElseIf _Timer Is tmr_FG_ClipPlaylist = True Then
                layer = modGlobals._3DLayers.FG_ClipLayer
                _AllTimers_Playlist_TickHandler(_Timer, FGV_AccululatedCounter, FGVPlaylist, layer)
            End If
        End If
    End Sub

    ''' <summary>
    ''' One tick for any layer: stop the timer, add the interval to the counter, then let the image
    ''' or video rule decide whether to advance. The timer comes back on only when that rule sets
    ''' the Enabled value passed ByRef.
    ''' </summary>
    Private Sub _AllTimers_Playlist_TickHandler(ByRef _Timer As System.Windows.Forms.Timer, ByRef _AccululatedCounter As Integer, ByRef _Playlist As clsPlaylist, ByRef _layer As modGlobals._3DLayers)
        'bCalledByMasterPlaylist = false when this function is called by the tick event of any of the play-lists.
        'in this case...the playlist is not subject to any timing roles applied to playlists. this function will progress based on its own criteria

        If _Timer IsNot Nothing Then
            If _Playlist IsNot Nothing Then
                If _layer >= 0 Then
                    ' Stopping first keeps ticks from piling up while an item is loading. The
                    ' timer resumes only if the Enabled copy-back below is True.
                    _Timer.Interval = modGlobals.globPlaylistTimerInterval
                    _Timer.Stop()

                    ' Int32.MaxValue ms is about 24.8 days, whatever the interval. The counter is
                    ' zeroed before it can get there.
                    If _AccululatedCounter + modGlobals.globPlaylistTimerInterval >= Int32.MaxValue Then
                        _AccululatedCounter = 0
                    End If
                    Try
                        _AccululatedCounter += modGlobals.globPlaylistTimerInterval
                    Catch ex As Exception
                        _AccululatedCounter = 0
                    End Try

                    Dim bPlaylistEndReached As Boolean = False
                    Dim bResetCounter As Boolean = False
                    ' A cancelled, stopped or empty playlist ends its ticking here. The timer
                    ' stays stopped and the counter is cleared.
                    If _Playlist IsNot Nothing AndAlso _Playlist.PlayList_Cancel = False AndAlso _Playlist.RunningPlaylistMode = True AndAlso _Playlist.PlaylistItems IsNot Nothing AndAlso _Playlist.PlaylistItems.Length > 0 Then

                        ' An index at or past the end skips both branches. Nothing then sets
                        ' Enabled, so the timer stays stopped.
                        If _Playlist.PlaylistItems.Length > _Playlist.CurrentPlayListItem Then
                            'see if its a video clip or image. This decides how the timers advance/progress
                            If _Playlist.PlaylistItems(_Playlist.CurrentPlayListItem).SrcType = clsPlayFile2XML.PlayListItem.SRCTypes.Image Or _Playlist.PlaylistItems(_Playlist.CurrentPlayListItem).SrcType = clsPlayFile2XML.PlayListItem.SRCTypes.Template Then

                                ' _Timer.Enabled is a property passed ByRef, so VB copies the
                                ' callee's value back into it on return. Setting
                                ' bRestartCounterTimer to True restarts the timer. Leaving it
                                ' False keeps the timer stopped after the Stop above.
                                _ClipPlaylist_Tick_Image(_layer, bResetCounter, _Timer.Enabled, bPlaylistEndReached)
                                If bResetCounter = True Then
                                    _AccululatedCounter = 0
                                    _ProcessNextPlayListItem_AllLayers(_layer, False)
                                End If
                            ElseIf _Playlist.PlaylistItems(_Playlist.CurrentPlayListItem).SrcType = clsPlayFile2XML.PlayListItem.SRCTypes.Video Then
                                _ClipPlaylist_Tick_Video(_layer, bResetCounter, _Timer.Enabled, bPlaylistEndReached)
                                If bResetCounter = True Then
                                    _AccululatedCounter = 0
                                    _ProcessNextPlayListItem_AllLayers(_layer, False)
                                End If
                            Else
                            End If

                        End If

                        'if the end of playlist was reached and if loop is not set
                        If bPlaylistEndReached = True And _Playlist.LoopPlaylist = False Then
                            ' _AdvancePlaylistPointer_Handler raises the end flag only when
                            ' looping is off. The index is left on the last item, and the next
                            ' tick stops the timer through the cancel check above.
                            _Playlist.PlayList_Cancel = True
                        End If

                    Else
                        _Timer.Stop()
                        _AccululatedCounter = 0
                    End If

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Advances an image or template item once the layer's counter reaches the item's
    ''' DelayInSeconds.
    ''' </summary>
    Private Sub _ClipPlaylist_Tick_Image(ByVal layer As modGlobals._3DLayers, ByRef bResetCounter As Boolean, ByRef bRestartCounterTimer As Boolean, ByRef bEndOfPlaylistReached As Boolean)
        'determine the proper counter (then field to use)
        If layer < 0 Then Exit Sub
        Dim _Playlist As clsPlaylist = Nothing
        Select Case layer
            Case _3DLayers.BG_Bug
                _Playlist = BG_BugPlaylist
            Case _3DLayers.BG_ClipLayer
                _Playlist = BGVPlaylist
            Case _3DLayers.FG_Bug
                _Playlist = FG_BugPlaylist
            Case _3DLayers.FG_ClipLayer
                _Playlist = FGVPlaylist

        End Select
        If _Playlist IsNot Nothing AndAlso _Playlist.PlaylistItems IsNot Nothing AndAlso _Playlist.PlaylistItems.Length > 0 AndAlso _Playlist.PlaylistItems.Length > _Playlist.CurrentPlayListItem AndAlso _Playlist.PlaylistItems(_Playlist.CurrentPlayListItem) IsNot Nothing Then
            'compare accumulated settings with the relevant layer's settings
            Dim dDelayInMilliseconds As Double = _Playlist.PlaylistItems(_Playlist.CurrentPlayListItem).DelayInSeconds
            If dDelayInMilliseconds <= 0 Then dDelayInMilliseconds = 1
            dDelayInMilliseconds = dDelayInMilliseconds * 1000 'number is in seconds..convert to ms

            Select Case layer
                Case modGlobals._3DLayers.BG_Bug
                    ' The tick handler passed this same field ByRef, so the increment made on this
                    ' tick is already included.
                    If BG_BUG_AccululatedCounter >= dDelayInMilliseconds Then
                        'call a routine that connects to the timer-event commands
                        'if bPlaylistEndReached is true after this call...then we know we are at the end of the playlist
                        _AdvancePlaylistPointer(4, , , bEndOfPlaylistReached)
                        bResetCounter = True
                    End If

                Case modGlobals._3DLayers.BG_ClipLayer
                    If BGV_AccululatedCounter >= dDelayInMilliseconds Then
                        _AdvancePlaylistPointer(2, , , bEndOfPlaylistReached)
                        bResetCounter = True
                    End If
                Case modGlobals._3DLayers.FG_Bug
                    If FG_BUG_AccululatedCounter >= dDelayInMilliseconds Then
                        _AdvancePlaylistPointer(6, , , bEndOfPlaylistReached)
                        bResetCounter = True
                    End If
                Case modGlobals._3DLayers.FG_ClipLayer
                    If FGV_AccululatedCounter >= dDelayInMilliseconds Then
                        _AdvancePlaylistPointer(7, , , bEndOfPlaylistReached)
                        bResetCounter = True
                    End If
                Case Else
            End Select

            ' Listener roles leave the timer stopped after this tick.
            If _Playlist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource Or _Playlist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.Independant Then
                bRestartCounterTimer = True
            End If

        End If
    End Sub

    ''' <summary>
    ''' Advances a video item by asking the renderer for the clip duration and position. When the
    ''' position reads 0 it falls back to the elapsed counter.
    ''' </summary>
    Private Sub _ClipPlaylist_Tick_Video(ByVal layer As modGlobals._3DLayers, ByRef bResetCounter As Boolean, ByRef bRestartCounterTimer As Boolean, ByRef bEndOfPlaylistReached As Boolean)
        If layer < 0 Then Exit Sub
        ' Exiting here leaves bRestartCounterTimer unchanged, so the caller's timer stays stopped.
        If frmUI.aborting Then Exit Sub

        'Note: MvP isn't always returning accurate information. 
        'this routine will ask MvP what the clip position is. If the duration is greater
        'than 0 then MvP we continue to loop until the clip duration reaches the end at which point we advance the playlist pointer.
        'The problem we resolved here was that the routine would ask MvP for the clip position which sometimes returns no
        'value or returns 0 based on some race condition to do with the various threads and speed at which MvP was returning values back. This is an
        'MvP issue and is replicated in most apps built with the MvP SDK.

        'check #1 to see if the clip duration reaches or surpasses the current cliposition
        Dim ClipDuration As Double = frmUI.mvp.getClipDuration(_3DIndex, layer, True)
        ' Duration and position are in seconds, as the ClipDuration * 1000 comparison with the
        ' millisecond counter shows.
        Dim ClipPosition As Double = frmUI.mvp.getClipPosition(_3DIndex, layer, True)

        Dim lAcuumulatedTickCount As Integer
        'determine the proper counter (then field to use)
        Select Case layer
            Case modGlobals._3DLayers.BG_Bug
                lAcuumulatedTickCount = BG_BUG_AccululatedCounter

            Case modGlobals._3DLayers.BG_ClipLayer
                lAcuumulatedTickCount = BGV_AccululatedCounter

            Case modGlobals._3DLayers.FG_Bug
                lAcuumulatedTickCount = FG_BUG_AccululatedCounter
            Case modGlobals._3DLayers.FG_ClipLayer
                lAcuumulatedTickCount = FGV_AccululatedCounter

        End Select


        ' With a valid duration and position, the item advances once the position reaches the
        ' duration.
        If ClipDuration > 0 And ClipPosition > 0 Then
            If ClipPosition >= ClipDuration Then
                _AdvancePlaylistPointer(layer, , , bEndOfPlaylistReached)
                bResetCounter = True
            End If
            'this first case is to over a known issue with non-transparent videos (videos that have no transparent layer. An invalid clipduration and clip position is returned)
        ElseIf ClipDuration > 0 And ClipPosition = 0 Then
            'As in cases where there are no transparent pixels in some of the background video
            'clip MvP returns a 0 for clip position. The result is the playlist timer keeps running while the criteria holds true..obviously it never gets beyond 0
            If lAcuumulatedTickCount > ClipDuration * 1000 Then
                ' A 12.5 s clip whose position keeps reading 0 advances once the counter passes
                ' 12,500 ms.
                _AdvancePlaylistPointer(layer, , , bEndOfPlaylistReached)
                bResetCounter = True
            End If
        Else
            ''in this case we dont advance the playlist pointer but polling does begin anew based on the next ticks
            '' it's possible we have been given a corrupt clip. MvP can encounter bad files especially in command scripts and crash. the defense against
            '' this is when leaving a scene to another scene we dont unload but do calm/stop/make invisible but leave it loaded. lately we have found that leaving
            '' even stopped video with some bad formats in memory can crash MvP. So we will unload now when the scene when the scene has no video in it after a scene change
        End If

        Select Case layer
            ' The intro layers have no playlist timer here, so their restart flag is left as it
            ' is.
            Case modGlobals._3DLayers.BG_BugIntro
            Case modGlobals._3DLayers.BG_Bug
                If BG_BugPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource Or BG_BugPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.Independant Then
                    bRestartCounterTimer = True
                End If
            Case modGlobals._3DLayers.BG_ClipLayer
                If BGVPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource Or BGVPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.Independant Then
                    bRestartCounterTimer = True
                End If
            Case modGlobals._3DLayers.FG_BugIntro
            Case modGlobals._3DLayers.FG_Bug
                If FG_BugPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource Or FG_BugPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.Independant Then
                    bRestartCounterTimer = True
                End If
            Case modGlobals._3DLayers.FG_ClipLayer
                If FGVPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource Or FGVPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.Independant Then
                    bRestartCounterTimer = True
                End If
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' True when some item has an existing file and is unscheduled or in its window now.
    ''' </summary>
    Private Function _AnyItemPlayable(ByVal _Playlist As clsPlaylist) As Boolean
        Dim dtNow As DateTime = Now
        For Each item As clsPlayFile2XML.PlayListItem In _Playlist.PlaylistItems
            If item IsNot Nothing AndAlso item.SrcPath IsNot Nothing AndAlso glob_FileExists(item.SrcPath.Trim) AndAlso _
                (Not item.Scheduled OrElse (dtNow > item.StartDateTime And dtNow < item.EndDateTime)) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Entry point for all playlist moves. With CalledBy and iPlayIndex both at -1 it steps forward
    ''' locally. Otherwise it treats the call as a sync from the network or from a local master.
    ''' Layers without a playlist return False.
    ''' </summary>
    Public Function _AdvancePlaylistPointer(ByVal layer As Int16, Optional CalledBy As Int16 = -1, Optional ByVal iPlayIndex As Integer = -1, Optional ByRef bEndOfPlayListReached As Boolean = False) As Boolean
        Dim _Result As Boolean = False
        Select Case layer
            Case modGlobals._3DLayers.BG_Bug
                _Result = _AdvancePlaylistPointer_Handler(layer, BG_BugPlaylist, CalledBy, iPlayIndex, bEndOfPlayListReached)
            Case modGlobals._3DLayers.BG_ClipLayer
                _Result = _AdvancePlaylistPointer_Handler(layer, BGVPlaylist, CalledBy, iPlayIndex, bEndOfPlayListReached)
            Case modGlobals._3DLayers.FG_Bug
                _Result = _AdvancePlaylistPointer_Handler(layer, FG_BugPlaylist, CalledBy, iPlayIndex, bEndOfPlayListReached)
            Case modGlobals._3DLayers.FG_ClipLayer
                _Result = _AdvancePlaylistPointer_Handler(layer, FGVPlaylist, CalledBy, iPlayIndex, bEndOfPlayListReached)
            Case Else
                _Result = False
        End Select
        Return _Result

    End Function

    ''' <summary>
    ''' Returns True when the index was applied. A local step still returns True at the end of a
    ''' non-looping list, with only bEndOfPlayListReached showing that nothing moved.
    ''' </summary>
    Private Function _AdvancePlaylistPointer_Handler(ByRef _layer As Int16, ByRef _Playlist As clsPlaylist, Optional CalledBy As Int16 = -1, Optional ByVal iPlayIndex As Integer = -1, Optional ByRef bEndOfPlayListReached As Boolean = False) As Boolean

        If _layer < 0 Then Return False
        If _Playlist Is Nothing Then Return False

        If _Playlist IsNot Nothing Then
            If (_Playlist.PlaylistItems IsNot Nothing) Then
                If (_Playlist.PlaylistItems.Length > 0) Then
                    'this signals a normal call from a normal timebased call from schedules...signalled by having an iPlayIndex set to -1 and an empty Calledby...set to -1 (255 or a source index(0-88)
                    'a non-cell normal call comes from a timer based call and that is handled here.
                    If iPlayIndex < 0 And CalledBy < 0 Then
                        Dim _tmpPlaybackIndex As Integer
                        ' Worked example: with 3 items and index 2, the next index is 3, which is
                        ' not less than 3. The index then either wraps to 0 or stays on 2 with the
                        ' end flag raised.
                        _tmpPlaybackIndex = _Playlist.CurrentPlayListItem + 1
                        If (_Playlist.PlaylistItems.Length > _tmpPlaybackIndex) Then
                            _Playlist.CurrentPlayListItem = _tmpPlaybackIndex
                        Else
                            'do we loop..if not..stop else set to 0 and mark the end of the playlist
                            If _Playlist.LoopPlaylist = True Then
                                _Playlist.CurrentPlayListItem = 0
                            Else
                                bEndOfPlayListReached = True
                            End If
                        End If
                        Return True
                    Else
                        'this response to a network call from the synchchroizer user control. Responds differently based on the timing role and by channel index of role is listentolocalmaster
                        'for role listentomaster....the sender of the network call is always a value of 255. 
                        'this signals a network call from the synchroner object to respond. 
                        'First...make sure we are not responding to events we send out so check absence of _layer on _3d object ,... that is... 
                        'circular calls are ignored
                        If iPlayIndex >= 0 And CalledBy >= 0 Then 'where ipPlayIndex = -1 then call was not from the network and CalledBy will be another Index....make sur we dont respond to our own commands
                            ' A call carrying this instance's own _3DIndex is ignored, so
                            ' broadcasts it sent itself are not applied again.
                            If _3DIndex <> CalledBy Then
                                'get live playindex value and compare
                                If _Playlist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.ListenToLocalMaster And CalledBy <> 255 Then
                                    If _Playlist.TimingSrcChannel <> CalledBy Then
                                        GoTo jmp_Exit
                                    End If
                                    Dim _tmpPlaybackIndex As Integer = iPlayIndex
                                    If (_Playlist.PlaylistItems.Length > _tmpPlaybackIndex) Then
                                        _Playlist.CurrentPlayListItem = _tmpPlaybackIndex
                                    Else
                                        ' An index beyond the local playlist falls back to the
                                        ' first item, so a master with a longer list still moves
                                        ' this one.
                                        _Playlist.CurrentPlayListItem = 0
                                    End If
                                    Return True
                                ElseIf _Playlist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.ListenToNetworkMaster And CalledBy = 255 Then
                                    Dim _tmpPlaybackIndex As Integer = iPlayIndex
                                    If (_Playlist.PlaylistItems.Length > _tmpPlaybackIndex) Then
                                        _Playlist.CurrentPlayListItem = _tmpPlaybackIndex
                                    Else
                                        _Playlist.CurrentPlayListItem = 0
                                    End If
                                    Return True
                                Else
                                    'do nothing..this role is incompatible wit other message will 
                                    GoTo jmp_Exit

                                End If
                            Else
                                GoTo jmp_Exit
                            End If
                        Else
                            ' A call with only one of CalledBy and iPlayIndex set is dropped.
                            GoTo jmp_Exit

                        End If

                    End If

                End If
            End If
        End If
jmp_Exit:
        Return False

    End Function

    ''' <summary>
    ''' Only MasterClockSource playlists broadcast. The event fires first, even with no TCP clients,
    ''' and then one packet is queued to each remote server.
    ''' </summary>
    Private Sub _SendVideoPlaylistSynch(ByVal _layer As Int16, Optional ByVal lTimeOnTarget As Long = 0)
        'mod synch
        'This method sends playlist notifications to other instances on the network that the playlist index has been
        'changed so they can ride on that playlist index as a master or sync to a specific instance.

        If _layer < 0 Then Exit Sub
        'first decide which layer...then use the layer to optain a reference to the playlist object that is attached
        Dim _Playlist As clsPlaylist = Nothing
        Dim sSurfaceName As String = String.Empty
        If _layer = modGlobals._3DLayers.BG_Bug Then
            _Playlist = Me.BG_BugPlaylist
            ' The enum member name is the surface name sent to other servers, so renaming these
            ' members changes the value on the wire.
            sSurfaceName = modGlobals._3DLayers.BG_Bug.ToString()
        ElseIf _layer = modGlobals._3DLayers.BG_ClipLayer Then
            _Playlist = Me.BGVPlaylist
            sSurfaceName = modGlobals._3DLayers.BG_ClipLayer.ToString()

        ElseIf _layer = modGlobals._3DLayers.FG_Bug Then
            _Playlist = Me.FG_BugPlaylist
            sSurfaceName = modGlobals._3DLayers.FG_Bug.ToString()
        ElseIf _layer = modGlobals._3DLayers.FG_ClipLayer Then
            _Playlist = Me.FGVPlaylist
            sSurfaceName = modGlobals._3DLayers.FG_ClipLayer.ToString()

        End If
        If _Playlist IsNot Nothing = False Or (String.IsNullOrWhiteSpace(sSurfaceName) = True) Then Exit Sub

        'TOT as it stands now is that the tot set by the 3d object below will
        'be used by the clients. the server machine will present way ahead of
        'the tot. these machines wont if the tot is a value on the past.

        If _Playlist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource Then

            RaiseEvent MasterPlayListUpdate(_3DIndex, sSurfaceName, _Playlist.CurrentPlayListItem)

            If glob_lstRemoteServerTCPClients IsNot Nothing Then
                If glob_lstRemoteServerTCPClients.Count > 0 Then
                    Dim _Opt As New ucExternalCntrl_TCP.clsRemoteClipOption
                    _Opt.sTargetSurfaceName = sSurfaceName
                    ' The index travels as text in the TargetVariable field.
                    _Opt.TargetVariable = CStr(_Playlist.CurrentPlayListItem)
                    'TimeOnTargetTicks= the Ticks setting of .Net DateTime structure time
                    _Opt.TimeOnTargetTicks = lTimeOnTarget

                    ' The packet is built once and the same bytes are queued to every client.
                    Dim _PLAY_SynchPlayList() As Byte = {}
                    Using _TmpClient As New clsExternalControlClient()
                        _TmpClient.PLAY_SynchPlayList(_Opt, _PLAY_SynchPlayList)

                    End Using

                    'now...send the response back to the source of the message
                    If _PLAY_SynchPlayList Is Nothing = False Then
                        Dim i As Integer = 0
                        For i = 0 To glob_lstRemoteServerTCPClients.Count - 1
                            'we dont send synchs if server is this instance or if there
                            'is no address set on the server side. so this code sends
                            'to all the other servers
                            If glob_lstRemoteServerTCPClients(i) IsNot Nothing Then
                                ' Local and blank addresses are skipped so the broadcast goes only
                                ' to other servers.
                                If IsThisIpLocalhost(glob_lstRemoteServerTCPClients(i).Server_IPAddress) = False Then
                                    If glob_lstRemoteServerTCPClients(i).Server_IPAddress.Trim() <> "" Then
                                        glob_lstRemoteServerTCPClients(i).EnqueueCommand(_PLAY_SynchPlayList)
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        End If
    End Sub

    Private Function IsThisIpLocalhost(ByVal sIP As String) As Boolean
        If sIP Is Nothing Then Return False
        If String.IsNullOrEmpty(sIP.Trim) = True Then Return False

        If sIP.Trim = "127.0.0.1" Then Return True
        If sIP.Trim.ToLower = "localhost" Then Return True
        Return False

    End Function

#End Region

End Class
