Imports System.Threading

Partial Class uc_PlayCntrl
    Inherits System.Windows.Forms.UserControl

#Region "Private Enumerators and Variables"

    'User Controls must handle transitioning CLIPS automatically...
    ' $$$ BACKGROUND LAYER -BLUE $$$

    ' $$$ FOREGROUND LAYER - RED $$$

    ' $$$ BACKGROUND TMP BUG LAYER $$$

    ' $$$ FOREGROUND *TMP BUG LAYER $$$

#End Region 'Private Enumerators and Variables


#Region "Layer Includes"

#Region "Subsequent Clip Functions not Specific to 1 or 2 Video Mode"

    ''' <summary>
    ''' Only a non-blank SRC_Path does anything, so the Locked check is reached only for such paths.
    ''' If the file is not at the given path, AvailableInCurrentMediaDir is tried next, and a modal
    ''' "missing media" dialog appears only when that also returns False. The method then builds a
    ''' glob_mvPlay2_ClipOption, sets CurrentMediaType, and for known image or video extensions
    ''' pushes the settings to the player and opens the clip.
    ''' </summary>
    Public Sub PreLoadClip(ByVal btn As clsMediaButton)

        If btn.SRC_Path.Trim <> "" Then
            If Locked = True Then Exit Sub
            ' A path that exists as given skips the media-directory fallback entirely.
            If IO.File.Exists(btn.SRC_Path) = False Then
                If AvailableInCurrentMediaDir(btn.SRC_Path) = False Then
                    Dim msgbox As New diaMsgBox("The media referenced by this button is MISSING!", "Missing Media", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                    msgbox.ShowDialog(frmUI)
                    If msgbox Is Nothing = False Then
                        msgbox.Dispose()
                    End If

                    Exit Sub

                End If
            End If
            Dim fInfo As IO.FileInfo = Nothing
            Dim options As glob_mvPlay2_ClipOption
            ' The FileInfo constructor throws on malformed paths such as ones with illegal
            ' characters. That case is caught, fInfo is left as Nothing, and the method ends
            ' without loading anything.
            Try
                fInfo = New IO.FileInfo(btn.SRC_Path)
            Catch ex As Exception
                fInfo = Nothing
            End Try

            If fInfo IsNot Nothing Then
                ' A file with no extension falls through with no player calls and leaves
                ' CurrentMediaType unchanged.
                If String.IsNullOrEmpty(fInfo.Extension) = False Then
                    options = New glob_mvPlay2_ClipOption
                    ' ToUpper makes the test case-insensitive, so "logo.tmp" also matches. A .TMP
                    ' file goes to the temporary bug layer whatever ShowOnBackgroundLayer says.
                    If fInfo.Extension.ToUpper = ".TMP" Then
                        options.Layer = MWLibrary.eLayerTarget.ltBugTmp
                    Else
                        If btn.ShowOnBackgroundLayer = True Then
                            options.Layer = MWLibrary.eLayerTarget.ltBackgroundMovie
                        Else
                            options.Layer = MWLibrary.eLayerTarget.ltForegroundMovie
                        End If
                    End If

                    ' The button's own audio, loop and auto-close flags are copied as they are.
                    ' Only the layer and resize option depend on the file type.
                    options.AudioEnabled = btn.RenderAudio

                    ' A non-looping button is sent one loop. A looping button is sent 0, the value
                    ' this code uses whenever LoopMedia is True.
                    If btn.LoopMedia = False Then
                        options.NumberOfLoops = 1
                    Else
                        options.NumberOfLoops = 0
                    End If

                    options.AutoClose = btn.AutoCloseAtEnd

                    ' The values are saved for use by the playlist management procedures which handle the clips
                    ' without subsequent calls to change these settings
                    options.AutoStart = False
                    options.AutoRewind = False

                    ' For a non-.TMP file on a display that allows background resize, the button's
                    ' ResizeMethod is used. On a display that does not allow it, _TileBestFit is
                    ' forced. A .TMP file always gets _NoResize.
                    If fInfo.Extension.ToUpper <> ".TMP" Then
                        If Displays(_3DIndex).bAllowBGResize = True Then
                            options.ResizeOption = btn.ResizeMethod
                        Else
                            options.ResizeOption = _ResizeOptions._TileBestFit
                        End If
                    Else
                        options.ResizeOption = _ResizeOptions._NoResize
                    End If

                    ' The upper-cased extension picks the media type. Image extensions set Picture
                    ' and video extensions set Video, and CurrentMediaType stays in the shared
                    ' field where PlayNextClip reads it later.
                    Select Case fInfo.Extension.ToUpper
                        Case ".AVI", ".MPG", ".WMV", ".MOV", ".MP4", ".BMP", ".PNG", ".JPG", ".JPEG", ".MKV"

                            If fInfo.Extension.ToUpper = ".BMP" Or _
                               fInfo.Extension.ToUpper = ".PNG" Or _
                               fInfo.Extension.ToUpper = ".JPG" Or _
                               fInfo.Extension.ToUpper = ".JPEG" Then

                                CurrentMediaType = MediaType.Picture

                            ElseIf fInfo.Extension.ToUpper = ".AVI" Or _
                                   fInfo.Extension.ToUpper = ".MPG" Or _
                                   fInfo.Extension.ToUpper = ".WMV" Or _
                                   fInfo.Extension.ToUpper = ".MOV" Or _
                                   fInfo.Extension.ToUpper = ".MP4" Or _
                                   fInfo.Extension.ToUpper = ".MKV" Then

                                CurrentMediaType = MediaType.Video

                            Else
                                Exit Sub
                            End If

                            ' When just loading the media, stop the active playlist controlling output for that layer
                            ' This means both BG-VIDEO layers will stop any playlists for either.
                            If options.Layer = _Layers.enmBGVid Then
                                If BGVPlaylist.RunningPlaylistMode = True Then
                                    ' KILL BGV PLAYLIST 
                                    BGVPlaylist.PlayList_Cancel = True
                                End If
                            ElseIf options.Layer = _Layers.enmFGVid Then
                                If FGVPlaylist.RunningPlaylistMode = True Then
                                    ' KILL FGV PLAYLIST 
                                    FGVPlaylist.PlayList_Cancel = True
                                End If
                            End If

                            ' frmUI.aborting is checked again before every player call. If a
                            ' shutdown starts partway through, the settings already sent stay in
                            ' place and no later call is made.
                            If frmUI.aborting Then Exit Sub
                            ' The next-clip options, then the transition, then the easing curve,
                            ' then the resize option are all set before openClip. They configure
                            ' the clip that openClip loads onto this layer.
                            frmUI.mvp.setNextClipOptions(_3DIndex, _
                                                           options.Layer, _
                                                           options.AudioEnabled, _
                                                           options.NumberOfLoops, _
                                                           options.AutoStart, _
                                                           options.AutoClose, _
                                                           options.AutoRewind)

                            ' Assign Transition Values for FGV Bug Overlay
                            If frmUI.aborting Then Exit Sub
                            frmUI.mvp.setNextClipTransition(_3DIndex, _
                                                        options.Layer, _
                                                        btn.TransitionName, _
                                                        btn.TransitionDuration)

                            If frmUI.aborting Then Exit Sub
                            ' The easing curve name comes from the button, and the three trailing
                            ' arguments are always passed as zero.
                            frmUI.mvp.setNextClipEasingCurve(_3DIndex, _
                                                               options.Layer, _
                                                               btn.TransitionCurve, _
                                                               0, _
                                                               0, _
                                                               0)

                            If frmUI.aborting Then Exit Sub
                            frmUI.mvp.setNextClipResizeOption(_3DIndex, _
                                                              options.Layer, _
                                                              options.ResizeOption, _
                                                              1)
                            ' VideoError lets the method exit after the Try block whenever
                            ' openClip throws, whether or not a message was shown.
                            Dim VideoError As Boolean = False
                            Try
                                If frmUI.aborting Then Exit Sub
                                frmUI.mvp.openClip(_3DIndex, _
                                                       options.Layer, _
                                                       btn.SRC_Path)


                            Catch ex As Exception
                                ' What are the possible Runtime Errors and how should they be handled
                                If ex.Message IsNot Nothing AndAlso String.IsNullOrEmpty(ex.Message) = False Then
                                    LOG.AddMSG("ucPlayCntrl->PassMedia4_3D->VIDEO ERROR " & ex.Message.ToString, False)
                                    StopBGV(True)
                                    StopFGV(True)

                                    Dim msgbox As New diaMsgBox("Error Opening video:" & vbCrLf & _
                                                                btn.SRC_Path & vbCrLf & _
                                                                "Playback has been stopped.", "Open Video Error", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)

                                    msgbox.ShowDialog(frmUI)
                                    If msgbox Is Nothing = False Then
                                        msgbox.Dispose()
                                    End If
                                End If
                                VideoError = True

                            End Try
                            If VideoError = True Then Exit Sub

                        ' Any other extension, .TMP included, only sets CurrentMediaType to None
                        ' here, so no clip options or openClip call reach the player.
                        Case Else
                            CurrentMediaType = MediaType.None

                    End Select

                    fInfo = Nothing
                    options = Nothing
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Returns False when Locked is set, when frmUI.aborting is set, or when the player's
    ''' playNextClip returns False, and returns True otherwise. The layer comes only from
    ''' ShowOnBackgroundLayer, so it is either the background or the foreground video layer.
    ''' </summary>
    Public Function PlayNextClip(ByVal btn As clsMediaButton, Optional ByVal bCalledByPlaylist As Boolean = False) As Boolean

        If Locked = True Then Return False

        Dim Layer As Int16
        If btn.ShowOnBackgroundLayer = True Then
            Layer = _Layers.enmBGVid
        Else
            Layer = _Layers.enmFGVid
        End If

        ' A direct call (bCalledByPlaylist False) cancels the layer's playlist, marks it not
        ' running and drops its items, so the chosen clip replaces the playlist output. A call
        ' from playlist code clears the cancel flag and marks the playlist running, so it keeps
        ' driving the layer.
        If bCalledByPlaylist = False Then
            If Layer = _Layers.enmBGVid Then
                BGVPlaylist.PlayList_Cancel = True
                BGVPlaylist.RunningPlaylistMode = False
                BGVPlaylist.PlaylistItems = Nothing
            ElseIf Layer = _Layers.enmFGVid Then
                FGVPlaylist.PlayList_Cancel = True
                FGVPlaylist.RunningPlaylistMode = False
                FGVPlaylist.PlaylistItems = Nothing
            ElseIf Layer = _Layers.enmFg_Bug Then ' FG is flipped
                BG_BugPlaylist.PlayList_Cancel = True
                BG_BugPlaylist.RunningPlaylistMode = False
                BG_BugPlaylist.PlaylistItems = Nothing
            End If
        Else
            If Layer = _Layers.enmBGVid Then
                BGVPlaylist.PlayList_Cancel = False
                BGVPlaylist.RunningPlaylistMode = True
            ElseIf Layer = _Layers.enmFGVid Then
                FGVPlaylist.PlayList_Cancel = False
                FGVPlaylist.RunningPlaylistMode = True
            ElseIf Layer = _Layers.enmFg_Bug Then ' FG is flipped
                BG_BugPlaylist.PlayList_Cancel = False
                BG_BugPlaylist.RunningPlaylistMode = True
            End If
        End If

        If frmUI.aborting Then Return False

        ' The player is asked to play the clip already prepared for this layer, for example by
        ' PreLoadClip through openClip. A False result is passed straight back to the caller.
        If frmUI.mvp.playNextClip(_3DIndex, _
                                               Layer) = False Then
            Return False
        End If

        Select Case CurrentMediaType
            Case MediaType.Picture

            Case MediaType.Video

        End Select

        Return True

    End Function

#End Region 'Subsequent Clip Functions not Specific to 1 or 2 Video Mode

#Region "Play List Functions"

    ' Layer ENUMS:
    '_Layers.enmBGVid
    '_Layers.enmFGVid
    '_Layers.enmBg_Bug
    '_Layers.enmFg_Bug

    ''' <summary>
    ''' Accepts only playlist file paths
    ''' </summary>
    ''' <param name="PlayFilePath"></param>
    ''' <param name="argLoopPlaylist"></param>
    ''' <param name="ShowOnBackgroundLayer"></param>
    ''' <remarks></remarks>
    Public Sub PassPlayList(ByVal PlayFilePath As String, _
                            ByVal argLoopPlaylist As Boolean, _
                            ByVal ShowOnBackgroundLayer As Boolean, _
                            ByVal TransitionName As String, _
                            ByVal TransitionCurve As String, _
                            ByVal TransitionDuration As Double, _
                            ByVal RenderAudio As Boolean, _
                            Optional ByVal ResizeMethod As Int32 = 0)

        ' Security if called rapidly because some process is checking a function supplied and is too fast for responses...
        ' ie. live source toggle & routed video clips (while stopped and is media selected cant wait for thread response)
        If PlayFilePath = "" Then Exit Sub

        ' A path missing on disk is checked against the current media directory first, and the
        ' method leaves early if it is not there either. Processing still needs File.Exists to
        ' pass on PlayFilePath itself just below.
        If IO.File.Exists(PlayFilePath) = False Then
            If AvailableInCurrentMediaDir(PlayFilePath) = False Then Exit Sub
        End If

        If IO.File.Exists(PlayFilePath) = True Then

            'Need To Check The File Type 
            Dim fInfo As IO.FileInfo = Nothing
            Try
                fInfo = New IO.FileInfo(PlayFilePath)

            Catch ex As Exception
                fInfo = Nothing
            End Try

            If fInfo IsNot Nothing Then

                ' Only .PLV and .PLB extensions are handled, matched case-insensitively, and any
                ' other file is ignored without logging. Each branch first stores the caller's
                ' transition name, curve and duration in that layer's fields, which the per-layer
                ' playlist routines read when they pass each item on.
                Select Case fInfo.Extension.ToUpper

                    ' A .PLV file goes to the background or foreground movie layer using the
                    ' caller's RenderAudio and ResizeMethod.
                    Case ".PLV" ' Backgrounds and Foregrounds
                        If ShowOnBackgroundLayer = True Then

                            BGVTransitionName = TransitionName
                            BGVTransitionCurve = TransitionCurve
                            BGVTransitionDuration = TransitionDuration

                            PlaylistHandler_AllLayers(PlayFilePath, _
                                                argLoopPlaylist, _
                                                MWLibrary.eLayerTarget.ltBackgroundMovie, _
                                                RenderAudio, ResizeMethod)

                        Else

                            FGVTransitionName = TransitionName
                            FGVTransitionCurve = TransitionCurve
                            FGVTransitionDuration = TransitionDuration

                            PlaylistHandler_AllLayers(PlayFilePath, _
                                                argLoopPlaylist, _
                                                MWLibrary.eLayerTarget.ltForegroundMovie, _
                                                RenderAudio, ResizeMethod)
                        End If


                    ' A .PLB file goes to the bug layer when ShowOnBackgroundLayer is True and to
                    ' the temporary bug layer otherwise. Audio is always off and resize is always
                    ' _Stretch, whatever the caller passed.
                    Case ".PLB" ' TMP Bugs
                        If ShowOnBackgroundLayer = True Then

                            BG_BugTransitionName = TransitionName
                            BG_BugTransitionCurve = TransitionCurve
                            BG_BugTransitionDuration = TransitionDuration

                            PlaylistHandler_AllLayers(PlayFilePath, _
                                                argLoopPlaylist, _
                                                MWLibrary.eLayerTarget.ltBug, _
                                                False, _
                                                _ResizeOptions._Stretch)
                        Else

                            FG_BugTransitionName = TransitionName
                            FG_BugTransitionCurve = TransitionCurve
                            FG_BugTransitionDuration = TransitionDuration

                            PlaylistHandler_AllLayers(PlayFilePath, _
                                                argLoopPlaylist, _
                                                MWLibrary.eLayerTarget.ltBugTmp, _
                                                False, _
                                                _ResizeOptions._Stretch)
                        End If

                End Select
                fInfo = Nothing
            End If
        End If
    End Sub


    ''' <summary>
    ''' Reads the playlist XML into a clsPlayFile2XML, copies its attributes onto the target layer's
    ''' playlist object, installs its items, and picks the starting index. It then calls
    ''' ProcessPlayList for that layer. A missing file or a failed deserialization is logged and
    ''' nothing else changes.
    ''' </summary>
    Private Sub PlaylistHandler_AllLayers(ByVal PlayFilePath As String, _
                                          ByVal argLoopPlaylist As Boolean, _
                                          ByVal Layer As Int16, _
                                          ByVal RenderAudio As Boolean, _
                                          Optional ByVal ResizeMethod As _ResizeOptions = _ResizeOptions._Stretch)

        If IO.File.Exists(PlayFilePath) = False Then

            LOG.AddMSG("PlaylistHandler_AllLayers > FilePath DoesNot Exist [" & _
                       PlayFilePath.ToString & "]", True)

            Exit Sub
        End If

        Dim objPlayFile As New clsPlayFile2XML

        ' DeSerializeXmlData fills objPlayFile from the file. A False result leaves every layer's
        ' playlist state untouched.
        If DeSerializeXmlData(PlayFilePath, objPlayFile) = False Then
            LOG.AddMSG("ucPlayCntrl->PlaylistHandler_AllLayers Deserialize Error", False)
            Exit Sub
        End If

        If objPlayFile Is Nothing = False Then
            ' The path is stored on the loaded object so it matches the file it came from.
            objPlayFile.PlayFilePath = PlayFilePath

            ' Make sure playlist items are handleable

            Try

                If objPlayFile IsNot Nothing Then


                    ' Attributes are assigned before the items are checked. A playlist with no
                    ' items, or with a blank first item, still updates the layer's timing role,
                    ' channel, audio, resize and loop settings.
                    AssignPlaylistAttributes(objPlayFile, Layer, RenderAudio, argLoopPlaylist, ResizeMethod)

                    ' A Nothing or empty item array ends processing here without logging, and the
                    ' layer's current items stay in place.
                    If objPlayFile.arPlayListItems Is Nothing = False Then

                        ' We have a valid playlist item array.
                        If objPlayFile.arPlayListItems.Length > 0 Then
                            ' Must have at least one clip or defined transition (empty into a clip with fadeout)
                            If objPlayFile.arPlayListItems(0).SrcPath.Trim = "" Then

                                LOG.AddMSG("PlaylistHandler_AllLayers > Playlist item(0).SrcPath is NULL - Exit Sub", True)
                                Exit Sub

                            End If

                            ' For each layer the new items replace the old ones and the playlist
                            ' is marked running and not cancelled. If the trimmed, upper-cased
                            ' path matches the one already loaded and AutoResumePlaylist is set,
                            ' the index moves on by one, or wraps to 0 when that would pass the
                            ' end. For example, with 5 items an index of 3 becomes 4, and an index
                            ' of 4 becomes 0. Any other case starts at 0, resets the accumulated
                            ' counter and records the path.
                            If Layer = MWLibrary.eLayerTarget.ltBackgroundMovie Then

                                'Continue Current Opened PlayList
                                BGVPlaylist.PlaylistItems = objPlayFile.arPlayListItems
                                BGVPlaylist.RunningPlaylistMode = True
                                BGVPlaylist.PlayList_Cancel = False

                                ' On a resume the accumulated counter is left as it is and the
                                ' stored path is not rewritten, because it already matches.
                                If BGVPlaylist.PlayListSRCPath.Trim.ToUpper = PlayFilePath.Trim.ToUpper Then

                                    'Existing Playlist Detected, Decide to resume or start from 0
                                    If objPlayFile.AutoResumePlaylist = True Then
                                        If BGVPlaylist.CurrentPlayListItem + 1 < BGVPlaylist.PlaylistItems.Length Then
                                            'Resume if possible, else start from 0
                                            BGVPlaylist.CurrentPlayListItem = BGVPlaylist.CurrentPlayListItem + 1
                                            ' NOTE: BGV KVPs Resume off at crtl.counter and the next start time

                                        Else
                                            'If resume gives an index out of bounds of the playlist 
                                            'then the playlist has completed and we start fresh at 0
                                            BGVPlaylist.CurrentPlayListItem = 0
                                        End If
                                    Else
                                        BGVPlaylist.CurrentPlayListItem = 0
                                        BGV_AccululatedCounter = 0
                                        'Particularly needed in the BG Vid instance because many playlists...
                                        BGVPlaylist.PlayListSRCPath = PlayFilePath.Trim

                                    End If

                                Else
                                    ' This is a new play list...
                                    ' Start from 0
                                    BGVPlaylist.CurrentPlayListItem = 0
                                    BGV_AccululatedCounter = 0
                                    'Particularly needed in the BG Vid instance because many playlists...
                                    BGVPlaylist.PlayListSRCPath = PlayFilePath.Trim

                                End If

                                ' Each branch passes its layer to ProcessPlayList, which applies
                                ' the cancel and stop checks before the per-layer routine runs.
                                ProcessPlayList(MWLibrary.eLayerTarget.ltBackgroundMovie)


                            ElseIf Layer = MWLibrary.eLayerTarget.ltForegroundMovie Then

                                'Continue Current Opened PlayList
                                FGVPlaylist.PlaylistItems = objPlayFile.arPlayListItems
                                FGVPlaylist.RunningPlaylistMode = True
                                FGVPlaylist.PlayList_Cancel = False

                                If FGVPlaylist.PlayListSRCPath.Trim.ToUpper = PlayFilePath.Trim.ToUpper Then

                                    'Existing Playlist Detected, Decide to resume or start from 0
                                    If objPlayFile.AutoResumePlaylist = True Then
                                        If FGVPlaylist.CurrentPlayListItem + 1 < FGVPlaylist.PlaylistItems.Length Then
                                            'Resume if possible, else start from 0
                                            FGVPlaylist.CurrentPlayListItem = FGVPlaylist.CurrentPlayListItem + 1
                                            ' NOTE: BGV KVPs Resume off at crtl.counter and the next start time

                                        Else
                                            'If resume gives an index out of bounds of the playlist 
                                            'then the playlist has completed and we start fresh at 0
                                            FGVPlaylist.CurrentPlayListItem = 0
                                        End If
                                    Else
                                        FGVPlaylist.CurrentPlayListItem = 0
                                        FGV_AccululatedCounter = 0
                                        'Particularly needed in the FG Vid instance because many playlists...
                                        FGVPlaylist.PlayListSRCPath = PlayFilePath.Trim

                                    End If

                                Else
                                    ' This is a new play list...
                                    ' Start from 0
                                    FGVPlaylist.CurrentPlayListItem = 0
                                    FGV_AccululatedCounter = 0
                                    'Particularly needed in the FG Vid instance because many playlists...
                                    FGVPlaylist.PlayListSRCPath = PlayFilePath.Trim

                                End If

                                ProcessPlayList(MWLibrary.eLayerTarget.ltForegroundMovie)

                            ElseIf Layer = MWLibrary.eLayerTarget.ltBug Then

                                'Continue Current Opened PlayList
                                BG_BugPlaylist.PlaylistItems = objPlayFile.arPlayListItems
                                BG_BugPlaylist.RunningPlaylistMode = True
                                BG_BugPlaylist.PlayList_Cancel = False

                                ' The bug layer follows the same resume-or-restart rules as the
                                ' background movie branch, using BG_BugPlaylist and
                                ' BG_BUG_AccululatedCounter.
                                If BG_BugPlaylist.PlayListSRCPath.Trim.ToUpper = PlayFilePath.Trim.ToUpper Then

                                    'Existing Playlist Detected, Decide to resume or start from 0
                                    If objPlayFile.AutoResumePlaylist = True Then
                                        If BG_BugPlaylist.CurrentPlayListItem + 1 < BG_BugPlaylist.PlaylistItems.Length Then
                                            'Resume if possible, else start from 0
                                            BG_BugPlaylist.CurrentPlayListItem = BG_BugPlaylist.CurrentPlayListItem + 1
                                            ' NOTE: BGV KVPs Resume off at crtl.counter and the next start time

                                        Else
                                            'If resume gives an index out of bounds of the playlist 
                                            'then the playlist has completed and we start fresh at 0
                                            BG_BugPlaylist.CurrentPlayListItem = 0
                                        End If
                                    Else
                                        BG_BugPlaylist.CurrentPlayListItem = 0
                                        BG_BUG_AccululatedCounter = 0
                                        'Particularly needed in the BG Vid instance because many playlists...
                                        BG_BugPlaylist.PlayListSRCPath = PlayFilePath.Trim

                                    End If

                                Else
                                    ' This is a new play list...
                                    ' Start from 0
                                    BG_BugPlaylist.CurrentPlayListItem = 0
                                    BG_BUG_AccululatedCounter = 0
                                    'Particularly needed in the BG Vid instance because many playlists...
                                    BG_BugPlaylist.PlayListSRCPath = PlayFilePath.Trim

                                End If

                                ProcessPlayList(_Layers.enmBg_Bug)


                            ElseIf Layer = MWLibrary.eLayerTarget.ltBugTmp Then

                                'Continue Current Opened PlayList
                                FG_BugPlaylist.PlaylistItems = objPlayFile.arPlayListItems
                                FG_BugPlaylist.RunningPlaylistMode = True
                                FG_BugPlaylist.PlayList_Cancel = False

                                ' The temporary bug layer follows the same resume-or-restart
                                ' rules, using FG_BugPlaylist and FG_BUG_AccululatedCounter.
                                If FG_BugPlaylist.PlayListSRCPath.Trim.ToUpper = PlayFilePath.Trim.ToUpper Then

                                    'Existing Playlist Detected, Decide to resume or start from 0
                                    If objPlayFile.AutoResumePlaylist = True Then
                                        If FG_BugPlaylist.CurrentPlayListItem + 1 < FG_BugPlaylist.PlaylistItems.Length Then
                                            'Resume if possible, else start from 0
                                            FG_BugPlaylist.CurrentPlayListItem = FG_BugPlaylist.CurrentPlayListItem + 1
                                            ' NOTE: BGV KVPs Resume off at crtl.counter and the next start time

                                        Else
                                            'If resume gives an index out of bounds of the playlist 
                                            'then the playlist has completed and we start fresh at 0
                                            FG_BugPlaylist.CurrentPlayListItem = 0
                                        End If
                                    Else
                                        FG_BugPlaylist.CurrentPlayListItem = 0
                                        FG_BUG_AccululatedCounter = 0
                                        'Particularly needed in the FG Vid instance because many playlists...
                                        FG_BugPlaylist.PlayListSRCPath = PlayFilePath.Trim

                                    End If

                                Else
                                    ' This is a new play list...
                                    ' Start from 0
                                    FG_BugPlaylist.CurrentPlayListItem = 0
                                    FG_BUG_AccululatedCounter = 0
                                    'Particularly needed in the FG Vid instance because many playlists...
                                    FG_BugPlaylist.PlayListSRCPath = PlayFilePath.Trim

                                End If


                                ProcessPlayList(MWLibrary.eLayerTarget.ltBugTmp)

                            End If

                            ' Always Clear the List Objects from the temporary PlayFile
                            objPlayFile.arPlayListItems = Nothing
                            objPlayFile = Nothing


                        End If


                    End If

                End If
            Catch ex As Exception
                ' Any exception from installing the items or from ProcessPlayList ends up here. It
                ' is logged and not rethrown, so the caller sees a normal return.
                If ex.Message IsNot Nothing Then
                    LOG.AddMSG("ucPlayCntrl->PlaylistHandler_BGVideo List Items error - " & ex.Message.ToString, False)
                Else
                    LOG.AddMSG("ucPlayCntrl->PlaylistHandler_BGVideo List Items error", False)
                End If
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Copies the playlist file's timing role and timing source channel onto whichever of the four
    ''' layer playlist objects matches Layer. It also sets that layer's audio, resize and loop
    ''' settings from the caller's arguments. A Layer value matching none of the branches leaves
    ''' every playlist object unchanged.
    ''' </summary>
    Private Sub AssignPlaylistAttributes(ByVal pl As clsPlayFile2XML, _
                                         ByVal Layer As Int16, _
                                         ByVal RenderAudio As Boolean, _
                                         ByVal argLoopPlaylist As Boolean, _
                                         Optional ByVal ResizeMethod As _ResizeOptions = _ResizeOptions._Stretch)

        If Layer = MWLibrary.eLayerTarget.ltBackgroundMovie Then
            BGVPlaylist.TimingRole = pl.TimingRole
        ElseIf Layer = _Layers.enmFGVid Then ' ltForegroundMovie 'FG VID Enum
            FGVPlaylist.TimingRole = pl.TimingRole
        ElseIf Layer = _Layers.enmFg_Bug Then ' ltBugTmp = 6 'FG = 6
            FG_BugPlaylist.TimingRole = pl.TimingRole
        ElseIf Layer = _Layers.enmBg_Bug Then ' FG is flipped and therefore will 'always play off the clock when selected
            BG_BugPlaylist.TimingRole = pl.TimingRole
        End If

        If Layer = MWLibrary.eLayerTarget.ltBackgroundMovie Then
            BGVPlaylist.TimingSrcChannel = pl.TimingSrcChannel
        ElseIf Layer = _Layers.enmFGVid Then
            FGVPlaylist.TimingSrcChannel = pl.TimingSrcChannel
        ElseIf Layer = _Layers.enmFg_Bug Then ' FG is flipped and therefore will 'always play off the clock when selected
            FG_BugPlaylist.TimingSrcChannel = pl.TimingSrcChannel
        ElseIf Layer = _Layers.enmBg_Bug Then
            BG_BugPlaylist.TimingSrcChannel = pl.TimingSrcChannel
        End If


        ' ****************************************************************************
        ' NOTE RENDERAUDIO IS PLAYCONTROL.RENDERAUDIO MEDIA ONLY...

        If Layer = MWLibrary.eLayerTarget.ltBackgroundMovie Then
            BGVPlaylist.PlaylistRenderAudio = RenderAudio
        ElseIf Layer = _Layers.enmFGVid Then
            FGVPlaylist.PlaylistRenderAudio = RenderAudio
        ElseIf Layer = _Layers.enmFg_Bug Then
            ' Both bug layers always get PlaylistRenderAudio False, whatever RenderAudio was
            ' passed.
            FG_BugPlaylist.PlaylistRenderAudio = False
        ElseIf Layer = _Layers.enmBg_Bug Then
            BG_BugPlaylist.PlaylistRenderAudio = False
        End If

        ' NOTE RESIZE METHOD IS PLAYCONTROL.RESIZEMETHOD MEDIA ONLY

        If Layer = MWLibrary.eLayerTarget.ltBackgroundMovie Then
            ' Only the two video layers store a resize method. The bug layers'
            ' PlaylistResizeMethod is not touched here.
            BGVPlaylist.PlaylistResizeMethod = ResizeMethod
        ElseIf Layer = _Layers.enmFGVid Then
            FGVPlaylist.PlaylistResizeMethod = ResizeMethod
        End If

        ' ****************************************************************************
        ' ONLY VIDEO LAYERS LOOP PLAYLISTS - BUGS ALWAYS LOOP ON BGVID PLAYLIST LENGTH

        If Layer = MWLibrary.eLayerTarget.ltBackgroundMovie Then
            ' All four layers take argLoopPlaylist as given.
            BGVPlaylist.LoopPlaylist = argLoopPlaylist
        ElseIf Layer = _Layers.enmFGVid Then ' 7
            FGVPlaylist.LoopPlaylist = argLoopPlaylist
        ElseIf Layer = _Layers.enmFg_Bug Then
            FG_BugPlaylist.LoopPlaylist = argLoopPlaylist
        ElseIf Layer = _Layers.enmBg_Bug Then
            BG_BugPlaylist.LoopPlaylist = argLoopPlaylist
        End If


    End Sub


    ''' <summary>
    ''' This is the single entry point for advancing any layer's playlist, and the per-layer
    ''' routines re-queue it through BeginInvoke. It stops if PlaylistCancelled reports the layer
    ''' cancelled, or if StopOrLoopPlaylist leaves blnStopped True. Otherwise it dispatches to the
    ''' routine for that layer, and an unmatched Layer value does nothing.
    ''' </summary>
    Private Sub ProcessPlayList(ByVal Layer As Int16)

        If PlaylistCancelled(Layer) = True Then Exit Sub

        ' blnStopped starts False, so processing continues unless StopOrLoopPlaylist sets it to
        ' True.
        Dim blnStopped As Boolean = False
        StopOrLoopPlaylist(Layer, blnStopped)

        If blnStopped = True Then Exit Sub


        If Layer = _Layers.enmBGVid Then
            ProcessPlaylist_BGVideo()
        ElseIf Layer = _Layers.enmFGVid Then
            ProcessPlaylist_FGVideo()
        ElseIf Layer = _Layers.enmBg_Bug Then
            ProcessPlaylist_BGBug()
        ElseIf Layer = _Layers.enmFg_Bug Then
            ProcessPlayList_FGBug()
        End If

    End Sub

    ''' <summary>
    ''' Loads the current background playlist item into the player and confirms the player has it
    ''' before timing starts. The flags below are fixed for every background item: load-only, loop
    ''' media, precision mode, no auto-close and not the master clock object. Only blnIsImage
    ''' changes, and it follows each item's SrcType.
    ''' </summary>
    Private Sub ProcessPlaylist_BGVideo()
        Dim blnIsImage As Boolean = False
        Dim blnPrecicionMode As Boolean = True
        Dim blnLoopMedia As Boolean = True
        Dim blnLoadOnly As Boolean = True
        Dim blnAutoClose As Boolean = False
        Dim blnMasterClockObject As Boolean = False

        Try
            ' A missing playlist object, a missing item array or an empty array ends the call
            ' without changing the index.
            If BGVPlaylist Is Nothing Then Exit Sub

            If BGVPlaylist.PlaylistItems Is Nothing Then
                Exit Sub
            End If

            If BGVPlaylist.PlaylistItems.Length <= 0 Then Exit Sub

            ' A negative index is reset to 0 before use.
            If BGVPlaylist.CurrentPlayListItem < 0 Then
                BGVPlaylist.CurrentPlayListItem = 0
            End If

            ' An index past the last item is not wrapped here, so nothing loads until the index is
            ' set elsewhere.
            If BGVPlaylist.CurrentPlayListItem <= BGVPlaylist.PlaylistItems.Length - 1 Then
                If BGVPlaylist.PlaylistItems(BGVPlaylist.CurrentPlayListItem) Is Nothing = True Then Exit Sub

                Dim SRC_Path As String
                ' A scheduled item plays only when the current time is strictly after
                ' StartDateTime and strictly before EndDateTime. Outside that window it is
                ' skipped, and live source output is stopped first if the item points at
                ' LiveSrcPath.
                If BGVPlaylist.PlaylistItems(BGVPlaylist.CurrentPlayListItem).Scheduled = True Then
                    Dim current As DateTime = Now
                    If Not ((current > BGVPlaylist.PlaylistItems(BGVPlaylist.CurrentPlayListItem).StartDateTime) And _
                            (current < BGVPlaylist.PlaylistItems(BGVPlaylist.CurrentPlayListItem).EndDateTime)) Then
                        If BGVPlaylist.PlaylistItems(BGVPlaylist.CurrentPlayListItem).SrcPath = LiveSrcPath Then
                            'If we are deciding to display something else, stop live source output
                            StopBGV(False)
                        End If
                        ' Only the MasterClockSource and Independant timing roles move past a
                        ' skipped scheduled item. The index moves forward and wraps at the end, so
                        ' with 3 items index 2 becomes 0. ProcessPlayList is then queued through
                        ' BeginInvoke, so the next item is tried after the current message
                        ' finishes. Other roles exit with the index unchanged.
                        If BGVPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource Or _
                           BGVPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.Independant Then
                            'User selection simply should move into PL output regardless 
                            If BGVPlaylist.PlaylistItems.Length > BGVPlaylist.CurrentPlayListItem + 1 Then
                                BGVPlaylist.CurrentPlayListItem = BGVPlaylist.CurrentPlayListItem + 1

                            Else
                                BGVPlaylist.CurrentPlayListItem = 0
                            End If
                            Me.BeginInvoke(New Action(Of Int16)(AddressOf ProcessPlayList), CShort(MWLibrary.eLayerTarget.ltBackgroundMovie))
                        End If
                        Exit Sub
                    End If
                    current = Nothing

                End If
                SRC_Path = BGVPlaylist.PlaylistItems(BGVPlaylist.CurrentPlayListItem).SrcPath
                ' An empty source path ends the call. A file that is not on disk is also skipped
                ' without advancing the index.
                If String.IsNullOrEmpty(SRC_Path) = True Then Exit Sub
                If IO.File.Exists(SRC_Path) = True Then

                    ' PlayList_Cancel is checked just before loading, so a cancel raised by
                    ' PreLoadClip or PlayNextClip stops this item from reaching the player.
                    If BGVPlaylist.PlayList_Cancel = False Then

                        Dim AutoStart As Boolean = True

                        If BGVPlaylist.PlaylistItems(BGVPlaylist.CurrentPlayListItem).SrcType = clsPlayFile2XML.PlayListItem.SRCTypes.Image Then
                            blnIsImage = True
                        Else
                            blnIsImage = False
                        End If

                        ' The transition values come from the fields PassPlayList stored, and
                        ' audio and resize come from AssignPlaylistAttributes. FadeToTransparent
                        ' is the stop method passed for every background item.
                        PassMedia4_3D(SRC_Path, _
                                      BGVTransitionName, _
                                      BGVTransitionCurve, _
                                      BGVTransitionDuration, _
                                      blnIsImage, _
                                      blnLoadOnly, _
                                      AutoStart, _
                                      blnLoopMedia, _
                                      "", _
                                      blnPrecicionMode, _
                                      blnMasterClockObject, _
                                      blnAutoClose, _
                                      BGVPlaylist.PlaylistRenderAudio, _
                                      StopClipMethod.FadeToTransparent, _
                                      BGVPlaylist.PlaylistResizeMethod)
                        'This Block prevents CALSARIX from hanging up on the system due to the subsequent return calls being continuously generated if the clip does not load.
                        Dim newMedia As String = String.Empty
                        ' The player's current clip name on the background video layer is polled
                        ' about every 10 ms for up to 2 seconds, until it matches SRC_Path
                        ' (trimmed, case-insensitive). DoEvents keeps the UI message loop running
                        ' during the wait, so other handlers can run before this method continues.
                        Dim Start As Date = Now
                        newMedia = frmUI.mvp.getClipFileName(_3DIndex, (_Layers.enmBGVid))

                        While Not (newMedia.Trim.ToLower = SRC_Path.Trim.ToLower Or Now >= Start.AddSeconds(2))
                            System.Windows.Forms.Application.DoEvents()
                            newMedia = frmUI.mvp.getClipFileName(_3DIndex, _Layers.enmBGVid)
                            System.Threading.Thread.Sleep(10)
                        End While
                        'This Block prevents CALSARIX from hanging up on the system due to the subsequent return calls being continuously generated if the clip does not load.
                        If Not newMedia.Trim.ToLower = SRC_Path.Trim.ToLower Then
                            If BGVPlaylist.PlaylistItems.Length > BGVPlaylist.CurrentPlayListItem + 1 Then
                                BGVPlaylist.CurrentPlayListItem = BGVPlaylist.CurrentPlayListItem + 1
                            Else
                                BGVPlaylist.CurrentPlayListItem = 0
                            End If
                            Me.BeginInvoke(New Action(Of Int16)(AddressOf ProcessPlayList), CShort(_Layers.enmBGVid))
                            Exit Sub
                        End If

                        ' Only the Independant and MasterClockSource roles start
                        ' tmr_BG_ClipPlaylist at globPlaylistTimerInterval. For other roles
                        ' nothing here schedules the next item.
                        If BGVPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.Independant Or _
                            BGVPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource Then

                            tmr_BG_ClipPlaylist.Interval = globPlaylistTimerInterval
                            tmr_BG_ClipPlaylist.Start()

                        End If

                    End If


                End If
            End If
        Catch ex As Exception
            ' Exceptions are logged with the routine name and not rethrown, and the playlist index
            ' stays where it was when the error happened.
            If ex IsNot Nothing Then
                If ex.Message IsNot Nothing Then
                    LOG.AddMSG("ProcessPlaylist_BGVideo: " & ex.Message.ToString, True)
                Else
                    LOG.AddMSG("ProcessPlaylist_BGVideo: " & "ex.Message Is Nothing", True)
                End If
            Else
                LOG.AddMSG("ProcessPlaylist_BGVideo: " & "ex Is Nothing", True)
            End If
        End Try
    End Sub


#End Region 'Play List Functions

#End Region 'Layer Includes

End Class
