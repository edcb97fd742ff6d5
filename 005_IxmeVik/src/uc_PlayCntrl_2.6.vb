Option Strict Off
Option Explicit On
Partial Public Class uc_PlayCntrl_2
    Inherits UserControl
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths


    'Has ucPlayCntrl been placed into the Designer
    '  If it is, neither the Local or Global SrcPath will exist.
    '  The Designer 'creates' the controls using a "System.ComponentModel" namespace
    '  This namespace is not 'used' when your class code instantiates the class, as
    '   the source for the 'data' for the class comes from the XML data code in the Main Form.
    '  Thus, this is a good way to tell if ucPlayCntrl has been DRAGGED into the Designer.

#Region "----------- PROPERTIES -----------"

#Region "------------- Playlist Timers ---------------"
    '---------------------------------------------------------------------
    'DATE: 4/13/2015
    '
    '   Description: Created to handle the Countdown per playlist Layer.
    '                This is used to help handle the playlists more accuratly
    '                The ClsVideoDurationHelper class did not always
    '                return the true length of the SRC for the player to handle
    '                This results in a gap when the 'true' playlist finally finishes.
    '   The timers are members of the class
    '   This gives them the ability to serve as a components
    '   Timer components can be dropped into the form via the designer
    '   When they are, the class instances will be accessible as
    '      " _PlayListCountdown_{BG/FG}{Bug/Video} ", such as the example below.

#Region "--------- COUNTDOWN TIMERS ----------"

#End Region

#Region "--------- MISC ----------"

#End Region


#End Region

#End Region

    ''' <summary>
    ''' Entry function from LIVE to start the playlist.
    ''' </summary>
    ''' <param name="PlayFilePath"></param>
    ''' <param name="argLoopPlaylist"></param>
    ''' <param name="Layer"></param>
    ''' <param name="RenderAudio"></param>
    ''' <param name="ResizeMethod"></param>
    ''' <remarks></remarks>
    Private Sub PlaylistHandler_AllLayers_V2(ByVal PlayFilePath As String, ByVal argLoopPlaylist As Boolean, ByVal Layer As Int16, ByVal RenderAudio As Boolean, Optional ByVal ResizeMethod As _ResizeOptions = _ResizeOptions._Stretch)
        Dim _playlist As clsPlayFile2XML = Nothing
        If String.IsNullOrWhiteSpace(PlayFilePath) Then Exit Sub

        ' A missing playlist file is logged with the error flag set. An empty path returns above
        ' without logging.
        If glob_FileExists(PlayFilePath) = False Then
            If LOG IsNot Nothing Then LOG.AddMSG("PlaylistHandler_AllLayers > FilePath DoesNot Exist [" & PlayFilePath.ToString & "]", True)
            Exit Sub
        End If


        _playlist = New clsPlayFile2XML
        Try

            ' A False result is logged and exits. An exception leaves _playlist Nothing, so the
            ' check below exits without a log entry.
            If DeSerializeXmlData(PlayFilePath, _playlist) = False Then
                If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->PlaylistHandler_AllLayers_V2 Deserialize Error", False)
                Exit Sub
            End If

        Catch ex As Exception
            _playlist = Nothing
        End Try

        If _playlist Is Nothing Then Exit Sub
        If _playlist.arPlayListItems Is Nothing Then Exit Sub
        If _playlist.arPlayListItems.Length < 1 Then Exit Sub

        ' Items pointing at missing files are removed here. This can leave zero items, which is
        ' why the checks are repeated.
        RemoveBadFilePaths_playlist(_playlist)

        If _playlist Is Nothing Then Exit Sub
        If _playlist.arPlayListItems Is Nothing Then Exit Sub
        If _playlist.arPlayListItems.Length < 1 Then Exit Sub


        ' The loaded path is recorded on the playlist so NewPlaylist_ResetCounters can compare it
        ' with the layer's current file.
        _playlist.PlayFilePath = PlayFilePath


        ' Role, channel, audio, resize and loop settings are assigned before the items, so they
        ' are in place when the first item is processed below.
        AssignPlaylistAttributes(_playlist, Layer, RenderAudio, argLoopPlaylist, ResizeMethod)

        '------------------------------------------------------------------------------------------------
        '------------------------------------------------------------------------------------------------
        If Layer = _3DLayers.BG_ClipLayer Then
            ' The layer playlist takes the array reference. Clearing _playlist.arPlayListItems at
            ' the end does not take it away from the layer.
            BGVPlaylist.PlaylistItems = _playlist.arPlayListItems

            ' PlayList_Cancel must be cleared before processing, because _ProcessPlaylistItem_Sync
            ' drops the item while it is set.
            BGVPlaylist.RunningPlaylistMode = True
            BGVPlaylist.PlayList_Cancel = False

            ' String.Compare here is case-sensitive and takes the path untrimmed, while
            ' PlayListSRCPath is stored trimmed. Only an exact match counts as the same file.
            ' Anything else restarts at item 0.
            If String.Compare(BGVPlaylist.PlayListSRCPath, PlayFilePath) = 0 Then
                'NOTE:  CurrentPlayListItem MUST BE UPDATED by using "detecting when a player"
                'has become LIVE (meaning it has just been started...,)
                'So... need to have BOTH BGV and FGV "Players" have a special event that ONLY
                'fires when they become LIVE.  This event will be PASSED to the ParentForm
                'via its "registerEventDelegate" handler.
                'NOTE: this is a toughy, as there is not a good way to KNOW when the last-item
                'in a playlist CLOSES.
                ' One way of doing it, is to make the player send a BeginPlay CLIP_ended event
                ' to itself, in the Play ON TARGET function.
                '
                ' Approach
                'When a playlist is started,  IE: _ProcessNextPlayListItem_V2
                '   (re)Start or Resume it by either using the values 1,2,3 from the .First, or .Last or .Current
                '   Okay, so have the value in _playlist.Current increment by 1.
                'Note: _ProcessNextPlayListItem_V2 either STARTS a playlist "or resumes from the 'state' 
                '   entered by the _playlist.Current which is updated here.
                If _playlist.AutoResumePlaylist Then
                    ' Same file with AutoResumePlaylist steps to the next item and wraps. Example:
                    ' 3 items with current 2 gives 2+1 < 3 false, so 0.
                    If BGVPlaylist.CurrentPlayListItem + 1 < _
                        BGVPlaylist.PlaylistItems.Length Then
                        BGVPlaylist.CurrentPlayListItem = BGVPlaylist.CurrentPlayListItem + 1
                    Else
                        BGVPlaylist.CurrentPlayListItem = 0
                    End If
                Else
                    ' Same file without auto-resume restarts from item 0.
                    BGVPlaylist.CurrentPlayListItem = 0
                    BGVPlaylist.PlayListSRCPath = PlayFilePath.Trim

                End If
            Else
                'If the playlist is not-same, set the Current item marker to 0
                BGVPlaylist.CurrentPlayListItem = 0
                BGVPlaylist.PlayListSRCPath = PlayFilePath.Trim

            End If

            ' 0 * 10000 is 0, so no start time is passed in. Master roles compute their own in the
            ' sync step.
            _ProcessNextPlayListItem_AllLayers(Layer, False, 0 * 10000)

        ElseIf Layer = _3DLayers.FG_ClipLayer Then

            FGVPlaylist.PlaylistItems = _playlist.arPlayListItems

            FGVPlaylist.RunningPlaylistMode = True
            FGVPlaylist.PlayList_Cancel = False

            If String.Compare(FGVPlaylist.PlayListSRCPath, PlayFilePath) = 0 Then
                'NOTE:  CurrentPlayListItem MUST BE UPDATED by using "detecting when a player"
                'has become LIVE (meaning it has just been started...,)
                'So... need to have BOTH BGV and FGV "Players" have a special event that ONLY
                'fires when they become LIVE.  This event will be PASSED to the ParentForm
                'via its "registerEventDelegate" handler.
                'NOTE: this is a toughy, as there is not a good way to KNOW when the last-item
                'in a playlist CLOSES.
                ' One way of doing it, is to make the player send a BeginPlay CLIP_ended event
                ' to itself, in the Play ON TARGET function.
                '
                ' Approach
                'When a playlist is started,  IE: _ProcessNextPlayListItem_V2
                '   (re)Start or Resume it by either using the values 1,2,3 from the .First, or .Last or .Current
                '   Okay, so have the value in _playlist.Current increment by 1.
                'Note: _ProcessNextPlayListItem_V2 either STARTS a playlist "or resumes from the 'state' 
                '   entered by the _playlist.Current which is updated here.
                If _playlist.AutoResumePlaylist Then
                    If FGVPlaylist.CurrentPlayListItem + 1 < _
                        FGVPlaylist.PlaylistItems.Length Then
                        FGVPlaylist.CurrentPlayListItem = FGVPlaylist.CurrentPlayListItem + 1
                    Else
                        FGVPlaylist.CurrentPlayListItem = 0
                    End If
                Else
                    FGVPlaylist.CurrentPlayListItem = 0
                    FGVPlaylist.PlayListSRCPath = PlayFilePath.Trim

                End If
            Else
                'If the playlist is not-same, set the Current item marker to 0
                FGVPlaylist.CurrentPlayListItem = 0
                FGVPlaylist.PlayListSRCPath = PlayFilePath.Trim

            End If

            _ProcessNextPlayListItem_AllLayers(Layer, False, 0 * 10000)

            '------------------------------------------------------------------------------------------------
            '------------------------------------------------------------------------------------------------
        ElseIf Layer = _3DLayers.BG_Bug Then

            BG_BugPlaylist.PlaylistItems = _playlist.arPlayListItems

            BG_BugPlaylist.RunningPlaylistMode = True
            BG_BugPlaylist.PlayList_Cancel = False

            If String.Compare(BG_BugPlaylist.PlayListSRCPath, PlayFilePath) = 0 Then
                'NOTE:  CurrentPlayListItem MUST BE UPDATED by using "detecting when a player"
                'has become LIVE (meaning it has just been started...,)
                'So... need to have BOTH BGV and FGV "Players" have a special event that ONLY
                'fires when they become LIVE.  This event will be PASSED to the ParentForm
                'via its "registerEventDelegate" handler.
                'NOTE: this is a toughy, as there is not a good way to KNOW when the last-item
                'in a playlist CLOSES.
                ' One way of doing it, is to make the player send a BeginPlay CLIP_ended event
                ' to itself, in the Play ON TARGET function.
                '
                ' Approach
                'When a playlist is started,  IE: _ProcessNextPlayListItem_V2
                '   (re)Start or Resume it by either using the values 1,2,3 from the .First, or .Last or .Current
                '   Okay, so have the value in _playlist.Current increment by 1.
                'Note: _ProcessNextPlayListItem_V2 either STARTS a playlist "or resumes from the 'state' 
                '   entered by the _playlist.Current which is updated here.
                If _playlist.AutoResumePlaylist Then
                    If BG_BugPlaylist.CurrentPlayListItem + 1 < _
                        BG_BugPlaylist.PlaylistItems.Length Then
                        BG_BugPlaylist.CurrentPlayListItem = BG_BugPlaylist.CurrentPlayListItem + 1
                    Else
                        BG_BugPlaylist.CurrentPlayListItem = 0
                    End If
                Else
                    BG_BugPlaylist.CurrentPlayListItem = 0
                    BG_BugPlaylist.PlayListSRCPath = PlayFilePath.Trim

                End If
            Else
                'If the playlist is not-same, set the Current item marker to 0
                BG_BugPlaylist.CurrentPlayListItem = 0
                BG_BugPlaylist.PlayListSRCPath = PlayFilePath.Trim

            End If

            _ProcessNextPlayListItem_AllLayers(Layer, False, 0 * 10000)

        ElseIf Layer = _3DLayers.FG_Bug Then
            FG_BugPlaylist.PlaylistItems = _playlist.arPlayListItems

            FG_BugPlaylist.RunningPlaylistMode = True
            FG_BugPlaylist.PlayList_Cancel = False

            If String.Compare(FG_BugPlaylist.PlayListSRCPath, PlayFilePath) = 0 Then
                'NOTE:  CurrentPlayListItem MUST BE UPDATED by using "detecting when a player"
                'has become LIVE (meaning it has just been started...,)
                'So... need to have BOTH BGV and FGV "Players" have a special event that ONLY
                'fires when they become LIVE.  This event will be PASSED to the ParentForm
                'via its "registerEventDelegate" handler.
                'NOTE: this is a toughy, as there is not a good way to KNOW when the last-item
                'in a playlist CLOSES.
                ' One way of doing it, is to make the player send a BeginPlay CLIP_ended event
                ' to itself, in the Play ON TARGET function.
                '
                ' Approach
                'When a playlist is started,  IE: _ProcessNextPlayListItem_V2
                '   (re)Start or Resume it by either using the values 1,2,3 from the .First, or .Last or .Current
                '   Okay, so have the value in _playlist.Current increment by 1.
                'Note: _ProcessNextPlayListItem_V2 either STARTS a playlist "or resumes from the 'state' 
                '   entered by the _playlist.Current which is updated here.
                If _playlist.AutoResumePlaylist Then
                    If FG_BugPlaylist.CurrentPlayListItem + 1 < _
                        FG_BugPlaylist.PlaylistItems.Length Then
                        FG_BugPlaylist.CurrentPlayListItem = FG_BugPlaylist.CurrentPlayListItem + 1
                    Else
                        FG_BugPlaylist.CurrentPlayListItem = 0
                    End If
                Else
                    FG_BugPlaylist.CurrentPlayListItem = 0
                    FG_BugPlaylist.PlayListSRCPath = PlayFilePath.Trim

                End If
            Else
                'If the playlist is not-same, set the Current item marker to 0
                FG_BugPlaylist.CurrentPlayListItem = 0
                FG_BugPlaylist.PlayListSRCPath = PlayFilePath.Trim

            End If

            _ProcessNextPlayListItem_AllLayers(Layer, False, 0 * 10000)

            '------------------------------------------------------------------------------------------------
            '------------------------------------------------------------------------------------------------
        End If

        ' This drops only the local references. The layer playlist still holds the item array.
        _playlist.arPlayListItems = Nothing
        _playlist = Nothing

    End Sub

    ''' <summary>
    ''' Items that are Nothing or have a blank SrcPath are kept. Only a non-blank path failing
    ''' glob_FileExists is dropped. The kept items stay in their original order.
    ''' </summary>
    Private Sub RemoveBadFilePaths_playlist(ByRef _playlist As clsPlayFile2XML)
        If _playlist Is Nothing Then Exit Sub
        If _playlist.arPlayListItems Is Nothing Then Exit Sub

        Dim pllXML As clsPlayFile2XML = _playlist
        Dim goodlist As New List(Of clsPlayFile2XML.PlayListItem)
        Dim badlist As New List(Of String)
        Dim I As Integer = 0

        For I = 0 To pllXML.arPlayListItems.Length - 1
            Dim bKeepItem As Boolean = True
            If pllXML.arPlayListItems(I) IsNot Nothing Then
                If Not String.IsNullOrWhiteSpace(pllXML.arPlayListItems(I).SrcPath) Then
                    If glob_FileExists(pllXML.arPlayListItems(I).SrcPath) = False Then
                        bKeepItem = False
                        badlist.Add(pllXML.arPlayListItems(I).SrcPath)
                    End If
                End If
            End If

            If bKeepItem Then goodlist.Add(pllXML.arPlayListItems(I))
        Next

        ' When every item is dropped, this is an empty array rather than Nothing. Callers
        ' therefore check Length as well.
        pllXML.arPlayListItems = goodlist.ToArray
        _playlist = pllXML

        ' Only the count of removed items is logged, without the error flag.
        If badlist IsNot Nothing AndAlso badlist.Count > 0 Then
            If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl:RemoveBadFilePaths_playlist() - Removed " & badlist.Count.ToString & " items.", False)
        End If

    End Sub

    ''' <summary>
    ''' Unlike PlaylistHandler_AllLayers_V2, the paths here are compared trimmed and lower-cased. A
    ''' different file cancels the layer, sets the index to 0 and clears the items, so
    ''' PlaylistCancelled then reports it cancelled. The same file changes nothing. Both paths must
    ''' be non-Nothing for Trim to run.
    ''' </summary>
    Private Sub NewPlaylist_ResetCounters(ByVal plNew As clsPlayFile2XML, ByVal Layer As Int16)

        If Layer = _3DLayers.BG_ClipLayer Then
            'If the playlist is not-same, set the Current item marker to 0
            If BGVPlaylist.PlayListSRCPath.Trim.ToLower = _
                              plNew.PlayFilePath.Trim.ToLower Then
            Else
                BGVPlaylist.PlayList_Cancel = True
                BGVPlaylist.CurrentPlayListItem = 0
                BGVPlaylist.PlaylistItems = Nothing
            End If

        ElseIf Layer = _3DLayers.FG_ClipLayer Then
            'If the playlist is not-same, set the Current item marker to 0
            If FGVPlaylist.PlayListSRCPath.Trim.ToLower = _
                              plNew.PlayFilePath.Trim.ToLower Then
            Else
                FGVPlaylist.PlayList_Cancel = True
                FGVPlaylist.CurrentPlayListItem = 0
                FGVPlaylist.PlaylistItems = Nothing
            End If
        ElseIf Layer = _3DLayers.FG_Bug Then
            'If the playlist is not-same, set the Current item marker to 0
            If FG_BugPlaylist.PlayListSRCPath.Trim.ToLower = _
                              plNew.PlayFilePath.Trim.ToLower Then
            Else
                FG_BugPlaylist.PlayList_Cancel = True
                FG_BugPlaylist.CurrentPlayListItem = 0
                FG_BugPlaylist.PlaylistItems = Nothing
            End If
        ElseIf Layer = _3DLayers.BG_Bug Then
            'If the playlist is not-same, set the Current item marker to 0
            If BG_BugPlaylist.PlayListSRCPath.Trim.ToLower = _
                              plNew.PlayFilePath.Trim.ToLower Then
            Else
                BG_BugPlaylist.PlayList_Cancel = True
                BG_BugPlaylist.CurrentPlayListItem = 0
                BG_BugPlaylist.PlaylistItems = Nothing
            End If

        End If

    End Sub

    ''' <summary>
    ''' Bug layers always get PlaylistRenderAudio False, whatever RenderAudio says. ResizeMethod is
    ''' applied only to the two clip layers; bug layers keep their previous value.
    ''' </summary>
    Private Sub AssignPlaylistAttributes(ByVal pl As clsPlayFile2XML, ByVal Layer As Int16, ByVal RenderAudio As Boolean, ByVal argLoopPlaylist As Boolean, _
                                         Optional ByVal ResizeMethod As _ResizeOptions = _ResizeOptions._Stretch)

        If Layer = _3DLayers.BG_ClipLayer Then
            BGVPlaylist.TimingRole = pl.TimingRole
        ElseIf Layer = _3DLayers.FG_ClipLayer Then
            FGVPlaylist.TimingRole = pl.TimingRole
        ElseIf Layer = _3DLayers.FG_Bug Then
            FG_BugPlaylist.TimingRole = pl.TimingRole
        ElseIf Layer = _3DLayers.BG_Bug Then
            BG_BugPlaylist.TimingRole = pl.TimingRole
        End If

        If Layer = _3DLayers.BG_ClipLayer Then
            BGVPlaylist.TimingSrcChannel = pl.TimingSrcChannel
        ElseIf Layer = _3DLayers.FG_ClipLayer Then
            FGVPlaylist.TimingSrcChannel = pl.TimingSrcChannel
        ElseIf Layer = _3DLayers.FG_Bug Then
            FG_BugPlaylist.TimingSrcChannel = pl.TimingSrcChannel
        ElseIf Layer = _3DLayers.BG_Bug Then
            BG_BugPlaylist.TimingSrcChannel = pl.TimingSrcChannel
        End If

        If Layer = _3DLayers.BG_ClipLayer Then
            BGVPlaylist.PlaylistRenderAudio = RenderAudio
        ElseIf Layer = _3DLayers.FG_ClipLayer Then
            FGVPlaylist.PlaylistRenderAudio = RenderAudio
        ElseIf Layer = _3DLayers.FG_Bug Then
            FG_BugPlaylist.PlaylistRenderAudio = False
        ElseIf Layer = _3DLayers.BG_Bug Then
            BG_BugPlaylist.PlaylistRenderAudio = False
        End If

        If Layer = _3DLayers.BG_ClipLayer Then
            BGVPlaylist.PlaylistResizeMethod = ResizeMethod
        ElseIf Layer = _3DLayers.FG_ClipLayer Then
            FGVPlaylist.PlaylistResizeMethod = ResizeMethod
        End If

        If Layer = _3DLayers.BG_ClipLayer Then
            BGVPlaylist.LoopPlaylist = argLoopPlaylist
        ElseIf Layer = _3DLayers.FG_ClipLayer Then
            FGVPlaylist.LoopPlaylist = argLoopPlaylist
        ElseIf Layer = _3DLayers.FG_Bug Then
            FG_BugPlaylist.LoopPlaylist = argLoopPlaylist
        ElseIf Layer = _3DLayers.BG_Bug Then
            BG_BugPlaylist.LoopPlaylist = argLoopPlaylist
        End If


    End Sub

    ''' <summary>
    ''' A negative layer is ignored. PlaylistCancelled can itself mark the layer cancelled when its
    ''' items are Nothing.
    ''' </summary>
    Public Sub _ProcessNextPlayListItem_AllLayers(ByVal Layer As Int16, Optional ByVal CalledByPlaylistMaster As Boolean = False, Optional ByVal TimeOnTargetTicks As Long = 0)
        If Layer < 0 Then Exit Sub
        If PlaylistCancelled(Layer) Then Exit Sub

        _ProcessPlaylistItem_Sync(Layer, CalledByPlaylistMaster, TimeOnTargetTicks)
    End Sub

    ''' <summary>
    ''' Each item's DelayInMilliSeconds is filled in only while it is 0, so an existing value is
    ''' kept across passes. Returns False only for a missing or empty list.
    ''' </summary>
    Private Function _ProcessPlaylist_GetDurations(ByRef _playlist As clsPlaylist) As Boolean

        If _playlist Is Nothing Then Return False
        If _playlist.PlaylistItems Is Nothing Then Return False
        If _playlist.PlaylistItems.Length <= 0 Then Return False

        For Each pl As clsPlayFile2XML.PlayListItem In _playlist.PlaylistItems
            If pl IsNot Nothing Then
                If pl.DelayInMilliSeconds = 0 Then
                    'Process the duration only IF it is not already done.
                    If pl.DelayInSeconds > 0 Then
                        ' DelayInSeconds takes precedence over the video length. Example: 5
                        ' becomes 5000 ms. A non-video item with DelayInSeconds 0 stays at 0.
                        pl.DelayInMilliSeconds = pl.DelayInSeconds * 1000
                    ElseIf pl.SrcType = clsPlayFile2XML.PlayListItem.SRCTypes.Video Then
                        If glob_FileExists(pl.SrcPath) Then ' verify path ex
                            Try

                                'USE SRC OF VIEO FILE
                                Dim Info As TimeSpan = clsVideoDurationHelper.GetDuration(pl.SrcPath)

                                ' A TimeSpan equal to its default value counts as an unknown
                                ' length and gets _DefaultPauseTimeMS instead.
                                If Not Info = Nothing Then
                                    pl.DelayInMilliSeconds = Info.TotalMilliseconds
                                Else
                                    'Player cannot determine duration
                                    'So assign a default, (unknown length pause)
                                    If LOG IsNot Nothing Then _
                                        LOG.AddMSG("_ProcessPlaylist_GetDurations: " & pl.SrcPath & _
                                                   " Failed: Assign Default " & _DefaultPauseTimeMS.ToString, False)
                                    pl.DelayInMilliSeconds = _DefaultPauseTimeMS
                                End If
                            Catch ex As Exception
                                If LOG IsNot Nothing Then _
                                    LOG.AddMSG("_ProcessPlaylist_GetDurations: " & pl.SrcPath & _
                                               " Failed: Assign Default " & _DefaultPauseTimeMS.ToString, False)
                                pl.DelayInMilliSeconds = _DefaultPauseTimeMS
                            End Try
                        Else
                            'File path is bad
                            If LOG IsNot Nothing Then LOG.AddMSG("_ProcessPlaylist_GetDurations: Path Invalid " & pl.SrcPath, True)
                            ' Clearing SrcPath makes _ProcessPlaylistItem_Sync exit on this item,
                            ' because the blank path fails glob_FileExists.
                            pl.SrcPath = String.Empty
                        End If
                    End If
                End If
            End If
            ' The threshold is TimeOnTargetDelay plus 1000. Example: a delay of 2000 gives 3000
            ' ms.
            If pl IsNot Nothing AndAlso pl.DelayInMilliSeconds < (glob_ProgramSettings.TimeOnTargetDelay + 1000) Then
                If LOG IsNot Nothing Then LOG.AddMSG("_ProcessPlaylist_GetDurations: " & pl.SrcPath & " Duration is to small. Assign " & CStr((glob_ProgramSettings.TimeOnTargetDelay + 1000)), False)
                pl.DelayInMilliSeconds = glob_ProgramSettings.TimeOnTargetDelay + 1000
            End If
        Next 'Playlist Item GETDURATION Loop

        Return True
    End Function

    ''' <summary>
    ''' Each layer selects its own playlist and transition settings. A layer value outside the four
    ''' cases leaves Playlist Nothing and exits.
    ''' </summary>
    Private Sub _ProcessPlaylistItem_Sync(ByVal layer As _3DLayers, ByVal bCalledByMasterPlaylist As Boolean, Optional ByVal TimeOnTargetTicks As Long = 0)
        If layer < 0 Then Exit Sub

        Dim isTransparent As Boolean = False
        Dim assume_3dSpace As Boolean = True
        Dim AllowScaling As Boolean = True
        Dim setFadeState As Boolean = True
        Dim TransparentBlackMask As Boolean = False
        Dim enableShapeTransform As Boolean = False
        Dim sTransName As String = String.Empty
        Dim sTransCurve As String = String.Empty
        Dim dTransDurMS As Double = 0

        Dim Playlist As clsPlaylist = Nothing
        Select Case layer
            Case _3DLayers.BG_Bug
                Playlist = BG_BugPlaylist
                sTransName = BG_BugTransitionName
                sTransCurve = BG_BugTransitionCurve
                dTransDurMS = BG_BugTransitionDuration
            Case _3DLayers.BG_ClipLayer
                Playlist = BGVPlaylist
                sTransName = BGVTransitionName
                sTransCurve = BGVTransitionCurve
                dTransDurMS = BGVTransitionDuration
            Case _3DLayers.FG_Bug
                Playlist = FG_BugPlaylist
                sTransName = FG_BugTransitionName
                sTransCurve = FG_BugTransitionCurve
                dTransDurMS = FG_BugTransitionDuration
            Case _3DLayers.FG_ClipLayer
                Playlist = FGVPlaylist
                sTransName = FGVTransitionName
                sTransCurve = FGVTransitionCurve
                dTransDurMS = FGVTransitionDuration
        End Select

        If Playlist Is Nothing Then Exit Sub
        If Playlist.PlaylistItems Is Nothing Then Exit Sub
        If Playlist.PlaylistItems.Length <= 0 Then Exit Sub


        'Check the Array CurrentPlayList 'Index' Validity
        If Playlist.CurrentPlayListItem < 0 Then Playlist.CurrentPlayListItem = 0
        'Check the Current Item Index Value fo the Playlist Array
        'Should return something... but, if the Playlist data is bad, or 
        'if the playlist has been cancelled, it may return NOTHING.
        If Playlist.PlaylistItems.Length <= Playlist.CurrentPlayListItem Then Playlist.CurrentPlayListItem = 0

        'A Master playlist called by the Master Playlist itself is skipped here...
        If bCalledByMasterPlaylist AndAlso (Playlist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClock Or _
                                                Playlist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource) Then

        Else
            'Expect the _V2 call to update the rest of the _Play info...
            _ProcessPlaylist_GetDurations(Playlist)

            Try
                If Playlist.PlaylistItems.Length > Playlist.CurrentPlayListItem Then

                    If IsNothing(Playlist.PlaylistItems(Playlist.CurrentPlayListItem)) Then Exit Sub

                    If Playlist.PlaylistItems(Playlist.CurrentPlayListItem).Scheduled Then '4/6/2018 - Code is already in the UI, when 'schedule' button and dd is selected... this is the timer IN the play_ctnrl UC
                        ' Both window bounds are tested against one snapshot. The bounds are
                        ' exclusive, so an item is outside its window at exactly StartDateTime or
                        ' EndDateTime.
                        Dim Now As DateTime = Date.Now  'get a snapshot, so for all condition next we are comparing the same value
                        If Now > Playlist.PlaylistItems(Playlist.CurrentPlayListItem).StartDateTime And _
                            Now < Playlist.PlaylistItems(Playlist.CurrentPlayListItem).EndDateTime Then
                            'Play is in time - continue
                        Else
                            'is scheduled, but not time to play.
                            'IF playlist, then advance to next item.
                            'Regardless... if this item is LIVE - then it must be returned to OFF LIVE>

                            'Notice I AM  assuming all players are SYNCed to the Network Server
                            'Doesn't matter, as if we are here... this is determined to be False
                            'ALSO - Check to see if this player was LIVE.  It must be removed
                            'if the scheduled time has 'expired'

                            If Playlist.PlaylistItems(Playlist.CurrentPlayListItem).SrcPath = LiveSrcPath Then
                                Select Case layer
                                    Case _3DLayers.BG_Bug
                                        Hide_BGBug(False)
                                    Case _3DLayers.BG_ClipLayer
                                        StopBGV(False)
                                    Case _3DLayers.FG_Bug
                                        Hide_FGBug(False)
                                    Case _3DLayers.FG_ClipLayer
                                        StopFGV(False)
                                End Select
                            End If

                            '--------Playlist - Advance Index to next item or End of List-------------------------------------------------
                            ' ONLY if -
                            ' A) THIS playList is Masterclock Source - in which case it will be only one which will call the below function
                            ' B) Independent - likewise)
                            If Playlist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource Or _
                                Playlist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.Independant Then

                                'NOTE: Advanced the playlist one step more, if it was indicated as "Scheduled", 
                                'and it was not in Schedule - If it was in schedule, just exit.

                                'Advance to the next scheduled Playlist item, 
                                'DON'T Play if in the time schedule but not to play at this time
                                Select Case layer
                                    Case _3DLayers.BG_Bug
                                        If BG_BugPlaylist.PlaylistItems.Length > BG_BugPlaylist.CurrentPlayListItem + 1 Then
                                            BG_BugPlaylist.CurrentPlayListItem = BG_BugPlaylist.CurrentPlayListItem + 1
                                        Else
                                            BG_BugPlaylist.CurrentPlayListItem = 0
                                        End If
                                    Case _3DLayers.BG_ClipLayer
                                        If BGVPlaylist.PlaylistItems.Length > BGVPlaylist.CurrentPlayListItem + 1 Then
                                            BGVPlaylist.CurrentPlayListItem = BGVPlaylist.CurrentPlayListItem + 1
                                        Else
                                            BGVPlaylist.CurrentPlayListItem = 0
                                        End If
                                    Case _3DLayers.FG_Bug
                                        If FG_BugPlaylist.PlaylistItems.Length > FG_BugPlaylist.CurrentPlayListItem + 1 Then
                                            FG_BugPlaylist.CurrentPlayListItem = FG_BugPlaylist.CurrentPlayListItem + 1
                                        Else
                                            FG_BugPlaylist.CurrentPlayListItem = 0
                                        End If
                                    Case _3DLayers.FG_ClipLayer
                                        If FGVPlaylist.PlaylistItems.Length > FGVPlaylist.CurrentPlayListItem + 1 Then
                                            FGVPlaylist.CurrentPlayListItem = FGVPlaylist.CurrentPlayListItem + 1
                                        Else
                                            FGVPlaylist.CurrentPlayListItem = 0
                                        End If
                                End Select
                                'NOTE THIS - WE need to keep the Master Clock advancing through the Playlist.
                                'We do NOT want the push through the Parent, which will do the 'magic' and cause
                                ' an updated TimeOnTarget to be DISTRIBUTED.
                                'We want the NEXT Master Clock Source Playlist ITEm to be processed, and this is the most
                                'reasonable and 'eaisest to use' method of doing it.
                                If Not _AnyItemInSchedule(Playlist) Then Exit Sub
                                _ProcessNextPlayListItem_AllLayers(layer, False, 0)

                                Exit Sub
                            End If
                        End If

                        Now = Nothing
                    End If

                    'Assign the SRC path...
                    Dim sFilePath As String = Playlist.PlaylistItems(Playlist.CurrentPlayListItem).SrcPath
                    sFilePath = sFilePath.Trim

                    'Exit if no file path exists...
                    If Not glob_FileExists(sFilePath) Then
                        ' A missing file starts no countdown. Independant and MasterClockSource lists
                        ' move on to the next item while any item in the list can still be played.
                        Dim bEnd As Boolean = False
                        If (Playlist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.Independant Or _
                            Playlist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource) AndAlso _
                            _AnyItemPlayable(Playlist) AndAlso _AdvancePlaylistPointer(layer, -1, -1, bEnd) AndAlso Not bEnd Then
                            _ProcessNextPlayListItem_AllLayers(layer, False, 0)
                        End If
                        Exit Sub
                    End If

                    'Play the file...
                    ' We assign a TimeOnTarget Value here, but, this playlist may be bypassed.
                    ' IE, if it is a replica or slave, this next item may be played AT ANOTHER playlist's setup of the NEXt item in THAT list.
                    Dim TimeOnTarget_LONG As Long = 0
                    ' Only a fresh start with no ticks supplied computes a start time here. For
                    ' MasterClock and MasterClockSource, the start is now plus TimeOnTargetDelay,
                    ' stored as UTC ticks. Example: the 2000 ms default is 20,000,000 ticks ahead.
                    ' Every other role keeps 0 on this path.
                    If Not bCalledByMasterPlaylist And TimeOnTargetTicks = 0 Then
                        'IF THIS IS THE MASTER Playlist Source List (FGV) - then assign the Start & TOT time
                        'NOTE: Master playlist is passed to the network for time placement at the 'master' location for the clock synch.

                        'NOTE10/3/2017:  _ProcessPlaylist_ was flagged False if ANY playlist is calling it during the live time of the first loaded and running "MASTER" playlist.
                        ' IT SHOULD ONLY be True AND Called from the _ProcessNextPlayList_Item routine initially...

                        'IF playlist is media source for ANY OTHER PLAYLIST, then Don't SET the TimeOnTarget as this is calculated down-chain
                        'Also NOTE: Playlist items, when assigned as team members, arent setup/played using this routine and in this context.
                        If Playlist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClock Or _
                            Playlist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource Then
                            Dim Now As DateTime
                            ' 2000 ms is used when glob_ProgramSettings is Nothing or
                            ' TimeOnTargetDelay is 0 or less.
                            Dim GLOBAL_TimeOnTargetMS As Integer = 2000
                            'Backup safety 
                            If Not IsNothing(glob_ProgramSettings) Then
                                If glob_ProgramSettings.TimeOnTargetDelay > 0 Then
                                    GLOBAL_TimeOnTargetMS = glob_ProgramSettings.TimeOnTargetDelay
                                End If
                            End If

                            Now = Date.Now.AddMilliseconds(GLOBAL_TimeOnTargetMS)

                            ' 2/11/2017 - I am almost at the point of saying... 
                            ' WE need to put a wrapper around this playlist loading function.
                            ' it won't play a playlist with a the same first member in succession
                            ' not without changing it first to somethign else, then back...
                            'SO, for example, if the setup to play is a bg playlist with item1 in it, as the last thing that happenned, then
                            'restarted the playlist to do the same thing again, the player wont act on it
                            'BUT, I cannot detect when the playlist ends....

                            TimeOnTarget_LONG = Now.ToUniversalTime.Ticks
                        End If
                    ElseIf Playlist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.ListenToLocalMaster Or _
                            Playlist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.ListenToNetworkMaster Then
                        'NOTE: this Playlist source's Next Src if is called ILO at the TimeOnTarget value here.
                        'This is items being played locally when Master Source call is at the 'server' and passed down the chain
                        TimeOnTarget_LONG = TimeOnTargetTicks
                    End If

                    ' Cancel is checked after the timing is worked out, so a stop issued since the
                    ' load drops this item before anything is sent or played.
                    If Playlist.PlayList_Cancel Then
                        'Stop the playlist item from playing (enqueued effectively canceled), because the Playlist is being stopped currently.
                        Exit Sub
                    Else

                        ' Master roles send the sync with the same ticks before PassMedia4_3D, so
                        ' the remote and local listeners are handed the start time this layer
                        ' uses.
                        If Playlist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource Or _
                            Playlist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClock Then
                            'Send Playlist Sync - Not only to remote devices, but update our own Local Time On Target List...
                            _SendVideoPlaylistSynch(layer, TimeOnTarget_LONG)
                        End If


                        Dim bIsVideoService As Boolean = False

                        ' Only the two BG layers are passed as the video service.
                        If layer = _3DLayers.BG_Bug Or layer = _3DLayers.BG_ClipLayer Then bIsVideoService = True

                        '5/15/2018 : Determine IsTransparent property from the item's source type
                        If Playlist.PlaylistItems(Playlist.CurrentPlayListItem).SrcType = clsPlayFile2XML.PlayListItem.SRCTypes.Image Then
                            isTransparent = True
                        Else
                            isTransparent = False
                        End If

                        ' The countdown is armed only when PassMedia4_3D reports success. A failed
                        ' hand-off leaves the layer waiting for an outside advance.
                        If PassMedia4_3D(sFilePath, sTransName, sTransCurve, dTransDurMS, isTransparent, setFadeState, bIsVideoService, AllowScaling, "", assume_3dSpace, TransparentBlackMask, enableShapeTransform, Playlist.PlaylistRenderAudio, StopClipMethod.FadeToTransparent, Playlist.PlaylistResizeMethod, TimeOnTarget_LONG) Then


                            'Only if I am the Master Clock or infact I am JUST an independant functioning playlist of my own pay-by-play
                            '  do the times get set and monitored and handled below.

                            '20180817:  MADE THIS CHANGE - What if I am loading a playlist that is setup ONLY 
                            '  to be synched to something else - eg a slave playlist... the timer never gets set for it
                            '  so what happens when that slave playlist needs to return to play the next item.
                            '  this fixed the problem of Bug6 only playing first item.
                            If (Playlist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.Independant Or _
                                Playlist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource) Then

                                Select Case layer
                                    Case _3DLayers.BG_ClipLayer
                                        ' The countdown length is the item's DelayInMilliSeconds
                                        ' as filled in by _ProcessPlaylist_GetDurations. Example:
                                        ' DelayInSeconds 5 gives StartTime 5000.
                                        _PlayListCountdown_BGVideo.StartTime = Playlist.PlaylistItems(Playlist.CurrentPlayListItem).DelayInMilliSeconds
                                        _PlayListCountdown_BGVideo.Start()
                                    Case _3DLayers.BG_Bug
                                        _PlayListCountdown_BGBug.StartTime = Playlist.PlaylistItems(Playlist.CurrentPlayListItem).DelayInMilliSeconds
                                        _PlayListCountdown_BGBug.Start()
                                    Case _3DLayers.FG_Bug
                                        _PlayListCountdown_FGBug.StartTime = Playlist.PlaylistItems(Playlist.CurrentPlayListItem).DelayInMilliSeconds
                                        _PlayListCountdown_FGBug.Start()
                                    Case _3DLayers.FG_ClipLayer
                                        _PlayListCountdown_FGVideo.StartTime = Playlist.PlaylistItems(Playlist.CurrentPlayListItem).DelayInMilliSeconds
                                        _PlayListCountdown_FGVideo.Start()
                                End Select

                            End If

                        End If

                    End If
                End If

            Catch ex As Exception
                If Not ex Is Nothing AndAlso ex.Message IsNot Nothing Then
                    If LOG IsNot Nothing Then LOG.AddMSG("ProcessPlaylistItem_Sync: " & ex.Message.ToString, True)
                End If
            End Try

        End If

    End Sub


    ''' <summary>
    ''' Only a Nothing item array counts as cancelled, and it also sets the running and cancel
    ''' flags. An empty array returns False, and _ProcessPlaylistItem_Sync then exits on its length
    ''' check.
    ''' </summary>
    Private Function PlaylistCancelled(ByVal Layer As Int16) As Boolean

        If Layer = _3DLayers.BG_ClipLayer Then
            'Validate the playlist array has a list...
            If BGVPlaylist.PlaylistItems IsNot Nothing Then
                Return False
            Else
                BGVPlaylist.RunningPlaylistMode = False
                BGVPlaylist.PlayList_Cancel = True
                Return True
            End If
        ElseIf Layer = _3DLayers.FG_ClipLayer Then
            'Validate the playlist array has a list...
            If FGVPlaylist.PlaylistItems IsNot Nothing Then
                Return False
            Else
                FGVPlaylist.RunningPlaylistMode = False
                FGVPlaylist.PlayList_Cancel = True
                Return True
            End If
        ElseIf Layer = _3DLayers.FG_Bug Then
            'Validate the playlist array has a list...
            If FG_BugPlaylist.PlaylistItems IsNot Nothing Then
                Return False
            Else
                FG_BugPlaylist.RunningPlaylistMode = False
                FG_BugPlaylist.PlayList_Cancel = True
                Return True
            End If
        ElseIf Layer = _3DLayers.BG_Bug Then
            'Validate the playlist array has a list...
            If BG_BugPlaylist.PlaylistItems Is Nothing Then
                BG_BugPlaylist.RunningPlaylistMode = False
                BG_BugPlaylist.PlayList_Cancel = True
                Return True
            End If
        End If
        Return False

    End Function

    Private Function _AnyItemPlayable(ByVal Playlist As clsPlaylist) As Boolean
        Dim tNow As DateTime = Date.Now
        For Each item As clsPlayFile2XML.PlayListItem In Playlist.PlaylistItems
            If item IsNot Nothing AndAlso item.SrcPath IsNot Nothing AndAlso glob_FileExists(item.SrcPath.Trim) AndAlso _
                (Not item.Scheduled OrElse (tNow > item.StartDateTime And tNow < item.EndDateTime)) Then Return True
        Next
        Return False
    End Function

    Private Function _AnyItemInSchedule(ByVal Playlist As clsPlaylist) As Boolean
        Dim tNow As DateTime = Date.Now
        For Each item As clsPlayFile2XML.PlayListItem In Playlist.PlaylistItems
            If item Is Nothing OrElse Not item.Scheduled OrElse _
                (tNow > item.StartDateTime And tNow < item.EndDateTime) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Only the flags change here. A pending item is dropped when _ProcessPlaylistItem_Sync reaches
    ''' its PlayList_Cancel check.
    ''' </summary>
    Public Sub StopPlayList(ByVal Layer As Int16)
        If Layer = _3DLayers.BG_ClipLayer Then
            If BGVPlaylist.RunningPlaylistMode = True Then
                BGVPlaylist.RunningPlaylistMode = False
                BGVPlaylist.PlayList_Cancel = True
            End If
        ElseIf Layer = _3DLayers.FG_ClipLayer Then
            If FGVPlaylist.RunningPlaylistMode = True Then
                FGVPlaylist.RunningPlaylistMode = False
                FGVPlaylist.PlayList_Cancel = True
            End If
        ElseIf Layer = _3DLayers.FG_Bug Then
            If FG_BugPlaylist.RunningPlaylistMode = True Then
                FG_BugPlaylist.RunningPlaylistMode = False
                FG_BugPlaylist.PlayList_Cancel = True
            End If
        ElseIf Layer = _3DLayers.BG_Bug Then
            If BG_BugPlaylist.RunningPlaylistMode = True Then
                BG_BugPlaylist.RunningPlaylistMode = False
                BG_BugPlaylist.PlayList_Cancel = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Layer numbers 4, 2, 6 and 7 select a playlist. Any other value returns False without
    ''' touching a playlist.
    ''' </summary>
    Public Function _AdvancePlaylistPointer(ByVal layer As Int16, _
                                            Optional ByVal CalledBy As Int16 = -1, _
                                            Optional ByVal iPlayIndex As Integer = -1, _
                                            Optional ByRef bEndOfPlayListReached As Boolean = False) As Boolean
        'Playlist "generic" calls to advance...


        Select Case layer
            Case 4 'BG_Bug
                Return _AdvancePlaylistPointer_Handler(layer, BG_BugPlaylist, CalledBy, iPlayIndex, bEndOfPlayListReached)
            Case 2 'BGV
                Return _AdvancePlaylistPointer_Handler(layer, BGVPlaylist, CalledBy, iPlayIndex, bEndOfPlayListReached)
            Case 6 'FG_Bug
                Return _AdvancePlaylistPointer_Handler(layer, FG_BugPlaylist, CalledBy, iPlayIndex, bEndOfPlayListReached)
            Case 7 'FGV
                Return _AdvancePlaylistPointer_Handler(layer, FGVPlaylist, CalledBy, iPlayIndex, bEndOfPlayListReached)
            Case Else
                Return False
        End Select


    End Function

    Private Function _AdvancePlaylistPointer_Handler(ByRef _layer As Int16, _
                                            ByRef _Playlist As clsPlaylist, _
                                            Optional ByVal CalledBy As Int16 = -1, _
                                            Optional ByVal iPlayIndex As Integer = -1, _
                                            Optional ByRef bEndOfPlayListReached As Boolean = False) As Boolean
        'Playlist "generic" calls to advance...

        If _layer < 0 Then Return False
        If _Playlist Is Nothing Then Return False

        'Player for be called from 3 difference scenerios, recieving a contact 'tag' number, so respond accordingly...
        '  A) from its own player event(does not set the iPlayIndex - so it always remains its Default value of -1)
        '   a)-1) curPlaylist.CurrentPlayListItem + 1
        '   a)-2) Restart via clsPlaylist.LoopPlaylist
        '   a)-3) EndOfPlaylist Reched - wait for Master show directive and the player will then be restarted at CurrentPlayListItem = 0
        '   ***NOTE: May be a local-video-player OR Function and Graphics will have to be handles trivially...


        'Describe the playlist - from the Master show
        'NOTE - by-pass, no-checks : iPlayIndex tell the player what the index should be when we are to play the next file.  It allows the other players 
        '  to 'receive this next clip, but without having to know what the next item was, of where it came from IMHO.

        'NOTE - CalledBy = OtherWise, if this is MasterClockSOURCE, it is us calling ourself...?

        If _Playlist IsNot Nothing Then
            If _Playlist IsNot Nothing AndAlso _
                _Playlist.PlaylistItems IsNot Nothing AndAlso _
                _Playlist.PlaylistItems.Length > 0 Then

                ' Both values -1 is the layer's own advance. Example: 3 items with current 2 gives
                ' nid 3, which wraps to 0 only when LoopPlaylist is set. Otherwise the index stays
                ' on the last item and bEndOfPlayListReached is set. True is returned either way.
                If iPlayIndex < 0 And CalledBy < 0 Then
                    'This is the Playlist "call to advance" to 
                    'The Next Playlist Item 
                    'pointing to the next item to be played in the list.  Else, restart from the beginning.
                    Dim nid As Integer = _Playlist.CurrentPlayListItem + 1
                    If _Playlist.PlaylistItems.Length > nid Then
                        _Playlist.CurrentPlayListItem = nid
                    Else
                        'Check to see if is a 'looped-playlist'
                        If _Playlist.LoopPlaylist Then
                            _Playlist.CurrentPlayListItem = 0
                        Else
                            'NOTE: the player still hasn't moved on to the next playlist item until it is instructed to do so.
                            'We can see where our current index is at from far away, and give it a bit more time to 
                            'complete was is current, instead of doing anything differently.
                            bEndOfPlayListReached = True

                        End If

                    End If

                    Return True

                ElseIf iPlayIndex >= 0 And CalledBy >= 0 Then
                    'Accepting LOCAL TIME SOURCE CALL from MASTER under NETWORK CONTROLLER
                    '  Make sure this player in in the local network time source's "mind"
                    '  Make sure this is called by my 'master'... Can Master Call itself?
                    '    Yes:  ??? But it doesn't need to really as it 'would' or 'could' have done it by itself.
                    'PATH A Important: Player is in LOCAL TIME SOURCE, then accept call by provided c index value
                    '  YES:  playList.PlaylistItems.Length > index value
                    '    YES: playlist.CurrentPlayItem = c index value
                    '    NO:  playlist.CurrentPlayItme = 0
                    'Path B:  Player is in NETWORK TIME SOURCE
                    '   will be processed first at the server and then mass-dispatched to the slave client resources
                    '   Slave client's will NOT call back to NTS the Next Call.  Instead, NTS server - batch calls all the clients.

                    'Packet - from server - said to play item #c
                    'I am who
                    ' My ID is playList.TimingSrcChannels(x) - is it me?
                    ' No - and playlist is LTS

                    'Packet - listen to me - playlist is me, and playlist is LTS,
Path_A:
                    ' A call whose CalledBy equals _3DIndex does not move the pointer.
                    If Not _3DIndex = CalledBy Then
                        'This player is not the calling player...
                        If _Playlist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.ListenToLocalMaster And CalledBy <> 255 Then
                            'Do I hear you Master?
                            If _Playlist.TimingSrcChannel = CalledBy Then
                                'Yes you are my master.
                                'CalledBy is the index of my caller from above...
                                Dim nid As Integer = iPlayIndex

                                If _Playlist.PlaylistItems.Length > nid Then
                                    _Playlist.CurrentPlayListItem = nid
                                Else
                                    _Playlist.CurrentPlayListItem = 0
                                End If

                                Return True
                            Else
                                'No - another master is calling me - am I the 'morning bell for 'em?'
                                GoTo Path_B
                            End If

                        ElseIf _Playlist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.ListenToNetworkMaster And CalledBy = 255 Then
                            'Process the server's call to me directly - do not look at the 'index value' - just trust the server's claim.
                            'Is the Server's call coming at me - then it is for me to play.
                            'index may be different...
                            Dim nid As Integer = iPlayIndex
                            ' A network listener takes only calls with CalledBy 255 and uses the
                            ' index as sent. An out-of-range index restarts at 0.
                            If _Playlist.PlaylistItems.Length > nid Then
                                _Playlist.CurrentPlayListItem = nid
                            Else
                                _Playlist.CurrentPlayListItem = 0
                            End If

                            Return True

                        End If
                    End If

' Nothing runs under this label, so calls reaching it return False.
Path_B:
                    'Path B:  Player is in NETWORK TIME SOURCE
                    '   will be processed first at the server and then mass-dispatched to the slave client resources
                    '   Slave client's will NOT call back to NTS the Next Call.  Instead, NTS server - batch calls all the clients.


                End If

            End If

        End If

        ' False means the pointer was not moved.
        Return False
    End Function

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
End Class
