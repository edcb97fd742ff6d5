' Loads clips and playlists onto the layers of one play control through frmUI.mvp. PreLoadClip
' checks a button's file and builds clip options, then pushes them to the player. It then opens
' the clip, runs it briefly, pauses it and rewinds it, leaving it ready for PlayNextClip to start
' on the same layer. PassPlayList picks a layer from the playlist file's extension and the
' background flag, then calls PlaylistHandler_AllLayers. That handler deserializes the file and
' resets or resumes the layer's shared playlist object and accumulated counter, then hands off to
' _ProcessNextPlayListItem_AllLayers. Failures end in a False return or an early exit, usually
' with a LOG message.
Imports System.IO
Imports System.Threading

Partial Public Class uc_PlayCntrl
    Inherits UserControl

#Region " LOCAL DECLARES "
    'PlayLists
    'FGVPlaylist


#End Region

    ''' <summary>
    ''' Returns True once the clip is opened, paused and rewound on its layer. It also returns True,
    ''' without contacting the player, when the extension is not one of the listed media types. It
    ''' returns False on a blank path, a locked control, a missing or extensionless file,
    ''' aborting(), any failed setup call, a ClipError after play, or an exception.
    ''' </summary>
    Public Function PreLoadClip(btn As clsMediaButton) As Boolean

        ' A blank or whitespace-only path is rejected before any file system check is made.
        If btn.SRC_Path.Trim() = "" Then
            Return False
        End If

        If Locked = True Then
            'this play control is locked, not available.
            Return False
        End If

        If Not glob_FileExists(btn.SRC_Path) Then
            'File not found
            Return False
        End If

        'CHK MEDIA PATH	
        Dim strExt2 As String = String.Empty
        ' Path.GetExtension can throw on a malformed path; the catch maps that to an empty
        ' extension, which the next check rejects like a file with no extension.
        Try
            strExt2 = Path.GetExtension(btn.SRC_Path)
        Catch ex As Exception
            strExt2 = String.Empty
        End Try
        If String.IsNullOrWhiteSpace(strExt2) Then
            LOG.AddMSG("ucPlayCntrl:PreLoadClip() - Could not find Extension from file " & btn.SRC_Path, True)
            Return False
        End If


        ' nco only gathers option values here; they reach the player through the separate
        ' setNextClip calls further down, not as one object.
        Dim nco As New glob_mvPlay2_ClipOption()


        'CHK MEDIA TYPE	
        '*Force playBack to video for animated pngs
        If strExt2.ToUpper = ".TMP" Then
            ' .TMP files go to layer 6 whatever ShowOnBackgroundLayer says; otherwise that flag
            ' picks layer 2 or layer 7. Example: an .MP4 with ShowOnBackgroundLayer True gets
            ' layer 2, with it False gets layer 7.
            nco.Layer = 6
        ElseIf btn.ShowOnBackgroundLayer = True Then
            nco.Layer = 2
        Else
            nco.Layer = 7
        End If

        nco.AudioEnabled = btn.RenderAudio

        ' A non-looping button asks for one pass; a looping button passes 0 as the loop count.
        If Not btn.LoopMedia Then
            nco.NumberOfLoops = 1
        Else
            nco.NumberOfLoops = 0
        End If
        nco.AutoClose = btn.AutoCloseAtEnd
        ' AutoStart and AutoRewind are off because this method starts, pauses and rewinds the clip
        ' itself in the steps below.
        nco.AutoStart = False
        nco.AutoRewind = False

        If strExt2.ToUpper = ".TMP" Then
            nco.ResizeOption = _ResizeOptions._NoResize
        Else
            ' When the display's bAllowBGResize is False, the button's ResizeMethod is ignored and
            ' _TileBestFit is used instead; .TMP files bypass this and get _NoResize.
            If Displays(_3DIndex).bAllowBGResize Then
                nco.ResizeOption = btn.ResizeMethod
            Else
                nco.ResizeOption = _ResizeOptions._TileBestFit
            End If
        End If
    

        '********CHECK MEDIA TYPE BASED ON FILE EXTENSION
        Select Case strExt2.ToUpper
            ' CurrentMediaType is set here, before any player call, so it changes even when a
            ' later step fails and the method returns False.
            Case ".AVI", ".MPG", ".WMV", ".MOV", ".MP4", ".BMP", ".PNG", ".JPG", ".JPEG", ".MKV"
                If strExt2.ToUpper = ".BMP" Or strExt2.ToUpper = ".PNG" Or strExt2.ToUpper = ".JPG" _
                    Or strExt2.ToUpper = ".JPEG" Then
                    CurrentMediaType = MediaType.Picture
                ElseIf strExt2.ToUpper = ".AVI" Or strExt2.ToUpper = ".MPG" Or strExt2.ToUpper = ".WMV" _
                    Or strExt2.ToUpper = ".MOV" Or strExt2.ToUpper = ".MP4" Or strExt2.ToUpper = ".MKV" Then
                    CurrentMediaType = MediaType.Video
                Else
                    Return False
                End If
            ' Any extension not listed, .TMP included, sets CurrentMediaType to None and returns
            ' True without opening anything on the player.
            Case Else
                CurrentMediaType = MediaType.None
                Return True
        End Select


        ' Raises PlayList_Cancel on the target layer's playlist when one is running; unlike
        ' PlayNextClip, the playlist's items and running flag are not cleared here.
        If nco.Layer = 2 Then
            If BGVPlaylist.RunningPlaylistMode Then BGVPlaylist.PlayList_Cancel = True
        ElseIf nco.Layer = 7 Then
            If FGVPlaylist.RunningPlaylistMode Then FGVPlaylist.PlayList_Cancel = True
        End If

        ' aborting() is checked once, just before the first player call; the later steps do not
        ' check it again.
        If frmUI.aborting() Then Return False
        ' Options, transition, easing curve and resize option all go to the next-clip slot for
        ' this display index and layer before openClip is called below.
        frmUI.mvp.setNextClipOptions(_3DIndex, nco.Layer, nco.AudioEnabled, nco.NumberOfLoops, nco.AutoStart, nco.AutoClose, nco.AutoRewind)

        If Not frmUI.mvp.setNextClipTransition(_3DIndex, nco.Layer, btn.TransitionName, btn.TransitionDuration) Then
            LOG.AddMSG("ucPlayCntrl: setNextClipTransition FAILED", True)
            Return False
        End If


        If Not frmUI.mvp.setNextClipEasingCurve(_3DIndex, nco.Layer, btn.TransitionCurve, 0.0, 0.0, 0.0) Then
            LOG.AddMSG("ucPlayCntrl: setNextClipEasingCurve FAILED", True)
            Return False
        End If

        If Not frmUI.mvp.setNextClipResizeOption(_3DIndex, nco.Layer, CInt(nco.ResizeOption), 1) Then
            LOG.AddMSG("ucPlayCntrl: setNextClipResizeOption FAILED", True)
            Return False
        End If


        ' An exception in the open, play and pause sequence sets this flag, so the method returns
        ' False instead of rethrowing.
        Dim iHaveExceptions As Boolean = False
        Try
            Dim state As _PlayerState = _PlayerState.Uninitialized
            ' Now() is read once; tTimeUp is 3000 ms later, and the poll loop stops quietly when
            ' the clock passes it. Example: started at time T, polling ends after T + 3000 ms even
            ' if the state never reached Ready.
            With Now()
                Dim tTimeUp As Date = .AddMilliseconds(3000)
                If Not frmUI.mvp.openClip(_3DIndex, nco.Layer, btn.SRC_Path) Then
                    LOG.AddMSG("ucPlayCntrl: openClip() FAILED", True)
                    Return False
                Else
                    ' A timeout here is not a failure: execution goes on to playNextClip with
                    ' whatever state was read last.
                    Do Until state = _PlayerState.Ready Or state = _PlayerState.Paused Or state = _PlayerState.ClipError Or Date.Now > tTimeUp

                        state = frmUI.mvp.getNextClipStatus(_3DIndex, nco.Layer)
                        ' Sleep(0) only gives up the rest of the time slice, so this loop keeps
                        ' polling and blocks the calling thread for up to three seconds.
                        Thread.Sleep(0)

                    Loop
                End If
            End With

            'Wait for clip to START playing
            With Now()
                ' state carries over from the open loop. If it ended at ClipError, the Do Until
                ' condition already holds after playNextClip is called, so the loop body is
                ' skipped and the check below returns False.
                Dim tTimeUp As Date = .AddMilliseconds(3000)
                If Not frmUI.mvp.playNextClip(_3DIndex, nco.Layer) Then
                    LOG.AddMSG("ucPlayCntrl: playNextClip() FAILED", True)
                    Return False
                Else
                    ' Now polls the current clip rather than the next one, because playNextClip
                    ' has moved the opened clip into play.
                    Do Until state = _PlayerState.Running Or state = _PlayerState.ClipError Or Date.Now > tTimeUp

                        state = frmUI.mvp.getCurrentClipStatus(_3DIndex, nco.Layer)
                        Thread.Sleep(0)

                    Loop
                End If
                ' ClipError is the only state that fails the load here; a timeout that leaves the
                ' state at Ready or Paused still goes on to pause the clip.
                If state = _PlayerState.ClipError Then
                    LOG.AddMSG("ucPlayCntrl: PlayerState was ClipError", True)
                    Return False
                End If
            End With

            'Pause the clip
            With Now()
                ' Whatever state this wait ends in, the code goes on to rewind the clip and return
                ' True unless an exception is raised.
                Dim tTimeUp As Date = .AddMilliseconds(3000)
                frmUI.mvp.pauseClip(_3DIndex, nco.Layer)
                Do Until state = _PlayerState.Paused Or Date.Now > tTimeUp Or state = _PlayerState.ClipError

                    state = frmUI.mvp.getCurrentClipStatus(_3DIndex, nco.Layer)
                    Thread.Sleep(0)

                Loop
            End With

            'Set video clip position to zero
            frmUI.mvp.setClipPosition(_3DIndex, nco.Layer, 0, True)

        Catch ex As Exception
            ' The exception is logged with False as the second argument, while the setup failures
            ' above pass True.
            If ex.Message IsNot Nothing AndAlso Not String.IsNullOrEmpty(ex.Message) Then LOG.AddMSG("ucPlayCntrl->PreLoadClip mvp.OpenClip " & ex.Message.ToString(), False)
            iHaveExceptions = True
        End Try
        If iHaveExceptions Then Return False


        '***********************************************************************************
        '************************** RETURN FUNCTION ****************************************
        '***********************************************************************************
        strExt2 = Nothing
        nco = Nothing
        Return True
        '***********************************************************************************
        '***********************************************************************************
    End Function

    ''' <summary>
    ''' Starts the clip already set up as next on the button's layer (2 when ShowOnBackgroundLayer
    ''' is set, otherwise 7) and returns the player's result. It opens nothing itself, so it relies
    ''' on a clip prepared earlier, as PreLoadClip does. A manual call stops that layer's playlist;
    ''' a playlist-driven call marks it as running and not cancelled.
    ''' </summary>
    Public Function PlayNextClip(btn As clsMediaButton, Optional bCalledByPlaylist As Boolean = False) As Boolean
        If Locked = True Then
            'this play control is locked, not available.
            Return False
        End If

        Dim arrLayer As Int16

        If btn.ShowOnBackgroundLayer Then
            arrLayer = 2
        Else
            arrLayer = 7
        End If

        If bCalledByPlaylist = False Then
            'The playback was NOT triggered by a playlist, so....	
            If arrLayer = 2 Then 'background vid
                ' PlayListSRCPath and CurrentPlayListItem are left as they were, so reloading the
                ' same playlist file later can resume from the stored index when
                ' AutoResumePlaylist is set.
                BGVPlaylist.PlayList_Cancel = True
                BGVPlaylist.RunningPlaylistMode = False
                BGVPlaylist.PlaylistItems = Nothing
            ElseIf arrLayer = 7 Then 'foreground vid
                FGVPlaylist.PlayList_Cancel = True
                FGVPlaylist.RunningPlaylistMode = False
                FGVPlaylist.PlaylistItems = Nothing
            ElseIf arrLayer = 6 Then
                BG_BugPlaylist.PlayList_Cancel = True
                BG_BugPlaylist.RunningPlaylistMode = False
                BG_BugPlaylist.PlaylistItems = Nothing
            End If
        Else
            'this play triggered via playlist, so....
            If arrLayer = 2 Then 'background vid.
                ' A playlist-driven call re-arms the flags but leaves PlaylistItems and the
                ' current index to the playlist code.
                BGVPlaylist.PlayList_Cancel = False
                BGVPlaylist.RunningPlaylistMode = True
            ElseIf arrLayer = 7 Then 'foreground vid.
                FGVPlaylist.PlayList_Cancel = False
                FGVPlaylist.RunningPlaylistMode = True
            ElseIf arrLayer = 6 Then
                BG_BugPlaylist.PlayList_Cancel = False
                BG_BugPlaylist.RunningPlaylistMode = True
            End If
        End If
        
        ' The playlist flags above have already changed by the time this check can return False.
        If frmUI.aborting() Then Return False
        If Not frmUI.mvp.playNextClip(_3DIndex, arrLayer) Then Return False

        Return True
    End Function

#Region "Playlist"
    ''' <summary>
    ''' Accepts only .PLV and .PLB playlist files and ends silently for other extensions, a blank or
    ''' missing path, or a path with no extension. .PLV uses layer 2 or 7, and .PLB uses layer 4 or
    ''' 6, picked by ShowOnBackgroundLayer. The transition name, curve and duration are stored in
    ''' that layer's fields before the playlist is loaded.
    ''' </summary>
    Public Sub PassPlayList(ByVal PlayFilePath As String, ByVal argLoopPlaylist As Boolean,
                   ShowOnBackgroundLayer As Boolean, TransitionName As String, TransitionCurve As String, TransitionDuration As Double, RenderAudio As Boolean, Optional ResizeMethod As Integer = 0)
        ' In VB, comparing Nothing with "" gives True, so a Nothing path also exits at this test.
        If PlayFilePath = "" OrElse Not glob_FileExists(PlayFilePath) Then Exit Sub

        Dim strExt2 As String = String.Empty
        Try
            strExt2 = Path.GetExtension(PlayFilePath)
        Catch ex As Exception
            strExt2 = String.Empty
        End Try
        If String.IsNullOrWhiteSpace(strExt2) Then Exit Sub


        '********CHECK MEDIA TYPE BASED ON FILE EXTENSION
        Select Case strExt2.ToUpper
            Case ".PLV" ' as only available from video player.
                If ShowOnBackgroundLayer Then
                    BGVTransitionName = TransitionName
                    BGVTransitionCurve = TransitionCurve
                    BGVTransitionDuration = TransitionDuration
                    PlaylistHandler_AllLayers(PlayFilePath, argLoopPlaylist, 2, RenderAudio, ResizeMethod)
                Else
                    FGVTransitionName = TransitionName
                    FGVTransitionCurve = TransitionCurve
                    FGVTransitionDuration = TransitionDuration
                    PlaylistHandler_AllLayers(PlayFilePath, argLoopPlaylist, 7, RenderAudio, ResizeMethod)
                End If
            Case ".PLB"
                If ShowOnBackgroundLayer Then
                    BG_BugTransitionName = TransitionName
                    BG_BugTransitionCurve = TransitionCurve
                    BG_BugTransitionDuration = TransitionDuration
                    ' .PLB playlists pass False for RenderAudio and fall back to the handler's
                    ' default _Stretch resize, so the caller's RenderAudio and ResizeMethod are
                    ' not used for these layers.
                    PlaylistHandler_AllLayers(PlayFilePath, argLoopPlaylist, 4, False)
                Else
                    FG_BugTransitionName = TransitionName
                    FG_BugTransitionCurve = TransitionCurve
                    FG_BugTransitionDuration = TransitionDuration
                    PlaylistHandler_AllLayers(PlayFilePath, argLoopPlaylist, 6, False)
                End If
            Case Else
                Return
        End Select
    End Sub

    ''' <summary>
    ''' Rebuilds the item array, keeping only entries whose file exists. Nothing entries and entries
    ''' with a blank SrcPath are kept, because only non-blank paths are tested. Example: [a.mp4
    ''' (exists), Nothing, b.mp4 (missing)] becomes [a.mp4, Nothing], and one removal is logged.
    ''' </summary>
    Private Sub RemoveBadFilePaths_playlist(ByRef _playlist As clsPlaylist)
        If _playlist Is Nothing OrElse _playlist.PlaylistItems Is Nothing Then Exit Sub
        '*******************
        With _playlist
            Dim plItems As New List(Of clsPlayFile2XML.PlayListItem)
            Dim BADfilePaths As New List(Of String)
            Dim n As Integer = 0
            For n = 0 To .PlaylistItems.Length - 1
                Dim bOK As Boolean = True
                If .PlaylistItems(n) IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(.PlaylistItems(n).SrcPath) Then
                    If Not glob_FileExists(.PlaylistItems(n).SrcPath) Then
                        bOK = False
                        BADfilePaths.Add(.PlaylistItems(n).SrcPath)
                    End If
                End If
                If bOK Then plItems.Add(.PlaylistItems(n))
            Next
            ' A new array replaces the old one even when nothing was removed.
            .PlaylistItems = plItems.ToArray
            If BADfilePaths IsNot Nothing AndAlso BADfilePaths.Count > 0 Then LOG.AddMSG("ucPlayCNtrl:RemoveBadFilePaths_playlist - Removed " & BADfilePaths.Count.ToString() & " items.", False)
        End With '*********************************
    End Sub

    ''' <summary>
    ''' Loads a playlist file onto one layer and starts processing it. NewPlaylist_ResetCounters
    ''' runs first and clears the layer only when the file differs from the stored PlayListSRCPath.
    ''' AssignPlaylistAttributes then copies timing, audio, resize and loop settings. The item array
    ''' is installed last, and the index is either moved forward (same file with AutoResumePlaylist)
    ''' or reset to 0. Layer numbers other than 2, 4, 6 and 7 change nothing.
    ''' </summary>
    Private Sub PlaylistHandler_AllLayers(PlayFilePath As String, argLoopPlaylist As Boolean,
                                          Layer As Int16, RenderAudio As Boolean, Optional ResizeMethod As _ResizeOptions = _ResizeOptions._Stretch)
        If Not glob_FileExists(PlayFilePath) Then
            LOG.AddMSG("PlaylistHandler_AllLayers > FilePath DoesNot Exist [" & PlayFilePath.ToString() & "]", True)
            Exit Sub '------------------>> missing file
        End If

        Dim plNew As New clsPlayFile2XML
        ' A failed deserialization is logged and leaves every layer's playlist state untouched.
        If Not DeSerializeXmlData(PlayFilePath, plNew) Then
            LOG.AddMSG("ucPlayCntrl->PlaylistHandler_AllLayers Deserialize Error", False)
            Exit Sub
        End If

        If plNew Is Nothing Then Exit Sub

        ' The path is set on the deserialized object before NewPlaylist_ResetCounters, which
        ' compares it with the layer's stored PlayListSRCPath.
        plNew.PlayFilePath = PlayFilePath
        Try
            If plNew IsNot Nothing Then
                '*********
                '>> For Each Layer - Av item
                '********* 
                '>> Does PlayFile equal the current one playing on this layer?????	
                '>> if so, just update the CurrentItem index to the Next Item number
                '>> Else Load the first item from the PlayFile.
                NewPlaylist_ResetCounters(plNew, Layer)
                Call AssignPlaylistAttributes(plNew, Layer, RenderAudio, argLoopPlaylist, ResizeMethod)

                ' With no items, the attributes stay assigned but items, index and processing are
                ' left alone. A layer already cancelled and cleared by NewPlaylist_ResetCounters
                ' for a different file stays that way.
                If plNew.arPlayListItems IsNot Nothing AndAlso
                    plNew.arPlayListItems.Length > 0 Then

                    ' Only item 0 is checked for a blank path; blank paths in later items are left
                    ' for the item-processing code.
                    If plNew.arPlayListItems(0).SrcPath.Trim = "" Then
                        LOG.AddMSG("PlaylistHandler_AllLayers > Playlist item(0).SrcPath is NULL - Exit Sub", True)
                        Exit Sub '------------------>> Missing NEXT item
                    End If


                    If Layer = 2 Then 'layer = 2
                        BGVPlaylist.PlaylistItems = plNew.arPlayListItems
                        BGVPlaylist.RunningPlaylistMode = True
                        BGVPlaylist.PlayList_Cancel = False
                        ' Paths are compared trimmed and case-insensitively. For the same file
                        ' with AutoResumePlaylist, the index moves to the next item and wraps to 0
                        ' past the end. Example: with 3 items, index 1 becomes 2, while at index 2
                        ' the test 2 + 1 < 3 fails and it wraps to 0. Otherwise the index and the
                        ' accumulated counter reset.
                        If BGVPlaylist.PlayListSRCPath.Trim.ToUpper = PlayFilePath.Trim.ToUpper Then
                            If plNew.AutoResumePlaylist Then
                                '* resume next item, if at end of the Playlist, then go to item 0 
                                If BGVPlaylist.CurrentPlayListItem + 1 < BGVPlaylist.PlaylistItems.Length Then
                                    BGVPlaylist.CurrentPlayListItem += 1
                                Else
                                    BGVPlaylist.CurrentPlayListItem = 0
                                End If
                            Else
                                'Reset the current playlist item index to 0
                                BGVPlaylist.CurrentPlayListItem = 0
                                BGV_AccululatedCounter = 0
                                BGVPlaylist.PlayListSRCPath = PlayFilePath.Trim()
                            End If
                        Else
                            'Reset the current playlist item index to 0
                            BGVPlaylist.CurrentPlayListItem = 0
                            BGV_AccululatedCounter = 0
                            BGVPlaylist.PlayListSRCPath = PlayFilePath.Trim()
                        End If
                        ' PlayList_Cancel was set back to False above, undoing the True that
                        ' NewPlaylist_ResetCounters sets when a different file is loaded.
                        Call _ProcessNextPlayListItem_AllLayers(2)

                    ElseIf Layer = 7 Then 'layer = 7

                        ' Same reset-or-resume steps as layer 2, applied to FGVPlaylist and
                        ' FGV_AccululatedCounter.
                        FGVPlaylist.PlaylistItems = plNew.arPlayListItems
                        FGVPlaylist.RunningPlaylistMode = True
                        FGVPlaylist.PlayList_Cancel = False
                        '>> if same PL, resume the next item, if at end, then go to item 0
                        If FGVPlaylist.PlayListSRCPath.Trim.ToUpper = PlayFilePath.Trim.ToUpper Then
                            If plNew.AutoResumePlaylist Then
                                If FGVPlaylist.CurrentPlayListItem + 1 < FGVPlaylist.PlaylistItems.Length Then
                                    FGVPlaylist.CurrentPlayListItem += 1
                                Else
                                    FGVPlaylist.CurrentPlayListItem = 0
                                End If
                            Else
                                'Reset the current playlist item index to 0
                                FGVPlaylist.CurrentPlayListItem = 0
                                FGV_AccululatedCounter = 0
                                FGVPlaylist.PlayListSRCPath = PlayFilePath.Trim()
                            End If
                        Else 'different PL was played.. 
                            'Reset the current playlist item index to 0
                            FGVPlaylist.CurrentPlayListItem = 0
                            FGV_AccululatedCounter = 0
                            FGVPlaylist.PlayListSRCPath = PlayFilePath.Trim()
                        End If

                        Call _ProcessNextPlayListItem_AllLayers(7)

                    ElseIf Layer = 4 Then 'layer = 4 and alt vid mode						
                        ' Same reset-or-resume steps, applied to BG_BugPlaylist and
                        ' BG_BUG_AccululatedCounter.
                        BG_BugPlaylist.PlaylistItems = plNew.arPlayListItems
                        BG_BugPlaylist.RunningPlaylistMode = True
                        BG_BugPlaylist.PlayList_Cancel = False
                        '>> if same PL, resume the next item, if at end, then go to item 0
                        If BG_BugPlaylist.PlayListSRCPath.Trim.ToUpper = PlayFilePath.Trim.ToUpper Then
                            If plNew.AutoResumePlaylist Then
                                If BG_BugPlaylist.CurrentPlayListItem + 1 < BG_BugPlaylist.PlaylistItems.Length Then
                                    BG_BugPlaylist.CurrentPlayListItem += 1
                                Else
                                    BG_BugPlaylist.CurrentPlayListItem = 0
                                End If
                            Else
                                'Reset the current playlist item index to 0
                                BG_BugPlaylist.CurrentPlayListItem = 0
                                BG_BUG_AccululatedCounter = 0
                                BG_BugPlaylist.PlayListSRCPath = PlayFilePath.Trim()
                            End If
                        Else
                            'Reset the current playlist item index to 0
                            BG_BugPlaylist.CurrentPlayListItem = 0
                            BG_BUG_AccululatedCounter = 0
                            BG_BugPlaylist.PlayListSRCPath = PlayFilePath.Trim()
                        End If
                        Call _ProcessNextPlayListItem_AllLayers(4)

                    ElseIf Layer = 6 Then 'layer = 6 everything
                        ' Same reset-or-resume steps, applied to FG_BugPlaylist and
                        ' FG_BUG_AccululatedCounter.
                        FG_BugPlaylist.PlaylistItems = plNew.arPlayListItems
                        FG_BugPlaylist.RunningPlaylistMode = True
                        FG_BugPlaylist.PlayList_Cancel = False
                        '>> if same PL, resume the next item, if at end, then go to item 0

                        If FG_BugPlaylist.PlayListSRCPath.Trim.ToUpper = PlayFilePath.Trim.ToUpper Then
                            If plNew.AutoResumePlaylist Then
                                If FG_BugPlaylist.CurrentPlayListItem + 1 < FG_BugPlaylist.PlaylistItems.Length Then
                                    FG_BugPlaylist.CurrentPlayListItem += 1
                                Else
                                    FG_BugPlaylist.CurrentPlayListItem = 0
                                End If
                            Else
                                'Reset the current playlist item index to 0
                                FG_BugPlaylist.CurrentPlayListItem = 0
                                FG_BUG_AccululatedCounter = 0
                                FG_BugPlaylist.PlayListSRCPath = PlayFilePath.Trim()
                            End If
                        Else 'different PL was played.. 
                            'Reset the current playlist item index to 0
                            FG_BugPlaylist.CurrentPlayListItem = 0
                            FG_BUG_AccululatedCounter = 0
                            FG_BugPlaylist.PlayListSRCPath = PlayFilePath.Trim()
                        End If
                        Call _ProcessNextPlayListItem_AllLayers(6)
                    End If
                    ' The layer's playlist still holds the same array instance assigned above;
                    ' dropping plNew's reference does not empty it.
                    plNew.arPlayListItems = Nothing
                    plNew = Nothing
                End If
            End If
        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                LOG.AddMSG("ucPlayCntrl->PlaylistHandler_BGVideo List Items error - " & ex.Message.ToString(), False)
            Else : LOG.AddMSG("ucPlayCntrl->PlaylistHandler_BGVideo List Items error", False)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' When the incoming file differs from the layer's stored PlayListSRCPath, this cancels the
    ''' layer's playlist, drops its items, sets its index to 0 and zeroes its accumulated counter.
    ''' The comparison ignores case and surrounding spaces, and the same file leaves everything as
    ''' it is so the handler can resume. The new path is not stored here; PlaylistHandler_AllLayers
    ''' stores it afterwards.
    ''' </summary>
    Private Sub NewPlaylist_ResetCounters(plNew As clsPlayFile2XML, Layer As Int16)
        If Layer = 2 Then 'layer = 2
            If BGVPlaylist.PlayListSRCPath.Trim.ToLower = plNew.PlayFilePath.Trim.ToLower Then Exit Sub
            BGVPlaylist.PlayList_Cancel = True
            BGVPlaylist.CurrentPlayListItem = 0
            BGVPlaylist.PlaylistItems = Nothing
            BGV_AccululatedCounter = 0
        ElseIf Layer = 7 Then 'layer = 7
            If FGVPlaylist.PlayListSRCPath.Trim.ToLower = plNew.PlayFilePath.Trim.ToLower Then Exit Sub
            FGVPlaylist.PlayList_Cancel = True
            FGVPlaylist.CurrentPlayListItem = 0
            FGVPlaylist.PlaylistItems = Nothing
            FGV_AccululatedCounter = 0
        ElseIf Layer = 6 Then 'layer = 6 everything
            If FG_BugPlaylist.PlayListSRCPath.Trim.ToLower = plNew.PlayFilePath.Trim.ToLower Then Exit Sub
            FG_BugPlaylist.PlayList_Cancel = True
            FG_BugPlaylist.CurrentPlayListItem = 0
            FG_BugPlaylist.PlaylistItems = Nothing
            FG_BUG_AccululatedCounter = 0
        ElseIf Layer = 4 Then 'layer = 4 and alt vid mode
            If BG_BugPlaylist.PlayListSRCPath.Trim.ToLower = plNew.PlayFilePath.Trim.ToLower Then Exit Sub
            BG_BugPlaylist.PlayList_Cancel = True
            BG_BugPlaylist.CurrentPlayListItem = 0
            BG_BugPlaylist.PlaylistItems = Nothing
            BG_BUG_AccululatedCounter = 0
        End If
    End Sub

    ''' <summary>
    ''' Copies TimingRole and TimingSrcChannel from the playlist file, and the caller's loop flag,
    ''' onto the layer's playlist object. RenderAudio is honored only on layers 2 and 7, while
    ''' layers 4 and 6 are forced to False. ResizeMethod is stored only for layers 2 and 7, so
    ''' layers 4 and 6 keep the PlaylistResizeMethod they already had.
    ''' </summary>
    Private Sub AssignPlaylistAttributes(pl As clsPlayFile2XML, Layer As Int16, RenderAudio As Boolean, argLoopPlaylist As Boolean, Optional ResizeMethod As _ResizeOptions = _ResizeOptions._Stretch)
        If Layer = 2 Then 'layer = 2
            BGVPlaylist.TimingRole = pl.TimingRole
        ElseIf Layer = 7 Then 'layer = 7
            FGVPlaylist.TimingRole = pl.TimingRole
        ElseIf Layer = 6 Then 'layer = 6 everything
            FG_BugPlaylist.TimingRole = pl.TimingRole
        ElseIf Layer = 4 Then 'layer = 4 and alt vid mode
            BG_BugPlaylist.TimingRole = pl.TimingRole
        End If

        '***********************************************
        '****** TimingSrcChannel *******************
        If Layer = 2 Then 'layer = 2
            BGVPlaylist.TimingSrcChannel = pl.TimingSrcChannel
        ElseIf Layer = 7 Then 'layer = 7
            FGVPlaylist.TimingSrcChannel = pl.TimingSrcChannel
        ElseIf Layer = 6 Then 'layer = 6 everything
            FG_BugPlaylist.TimingSrcChannel = pl.TimingSrcChannel
        ElseIf Layer = 4 Then 'layer = 4 and alt vid mode
            BG_BugPlaylist.TimingSrcChannel = pl.TimingSrcChannel
        End If
        '***********************************************
        '****** RenderAudio      *******************

        If Layer = 2 Then 'layer = 2
            BGVPlaylist.PlaylistRenderAudio = RenderAudio
        ElseIf Layer = 7 Then 'layer = 7
            FGVPlaylist.PlaylistRenderAudio = RenderAudio
        ElseIf Layer = 6 Then 'layer = 6 everything
            FG_BugPlaylist.PlaylistRenderAudio = False
        ElseIf Layer = 4 Then 'layer = 4 and alt vid mode
            BG_BugPlaylist.PlaylistRenderAudio = False
        End If

        '***********************************************
        '****** ResizeMethod      *******************
        If Layer = 2 Then 'layer = 2
            BGVPlaylist.PlaylistResizeMethod = ResizeMethod
        ElseIf Layer = 7 Then 'layer = 7
            FGVPlaylist.PlaylistResizeMethod = ResizeMethod
        End If

        '************************************************
        '***** LoopPlaylist                          *****
        'set the loop playlist property
        '****************************************************

        If Layer = 2 Then 'layer = 2
            BGVPlaylist.LoopPlaylist = argLoopPlaylist
        ElseIf Layer = 7 Then 'layer = 7
            FGVPlaylist.LoopPlaylist = argLoopPlaylist
        ElseIf Layer = 6 Then 'layer = 6 everything
            FG_BugPlaylist.LoopPlaylist = argLoopPlaylist
        ElseIf Layer = 4 Then 'layer = 4 and alt vid mode
            BG_BugPlaylist.LoopPlaylist = argLoopPlaylist
        End If

    End Sub

    ''' <summary>
    ''' Starting point for advancing a layer's playlist. A negative layer or a layer that
    ''' PlaylistCancelled reports as cancelled stops here; otherwise the call goes to
    ''' _ProcessPlaylistItem_Sync with CalledByPlaylistMaster passed through. OrElse keeps
    ''' PlaylistCancelled from being called with a negative layer.
    ''' </summary>
    Public Sub _ProcessNextPlayListItem_AllLayers(Layer As Int16, Optional CalledByPlaylistMaster As Boolean = False)
        If Layer < 0 OrElse PlaylistCancelled(Layer) Then Exit Sub

        Call _ProcessPlaylistItem_Sync(Layer, CalledByPlaylistMaster)
    End Sub

#End Region

End Class
