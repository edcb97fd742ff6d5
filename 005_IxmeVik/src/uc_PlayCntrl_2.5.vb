' Loads single media clips onto player layers and moves layer playlists forward, with every player
' call sent through frmUI.mvp for display _3DIndex. PreLoadClip checks the file, builds clip
' options from the button and cancels any running playlist on the target layer. It then stages
' transition, easing and resize settings and opens the clip. Next it plays the clip until it is
' running, pauses it and sets its position to 0. PassPlayList sends .PLV and .PLB files to
' PlaylistHandler_AllLayers_V2 after storing each layer's transition settings, and one countdown
' handler per layer moves that layer's CurrentPlayListItem forward when it fires. The Locked flag
' and frmUI.aborting stop both clip methods before any player call.
Imports System.IO
Imports Newtonsoft.Json
Imports System.Timers

Imports System.Threading

Partial Public Class uc_PlayCntrl_2
    Inherits System.Windows.Forms.UserControl


    ' fields to track specific pieces of media









    Public Function PreLoadClip(btn As clsMediaButton) As Boolean

        ' A blank or whitespace-only path is rejected before the file system is checked.
        If btn.SRC_Path.Trim = "" Then Return False

        ' A locked control refuses to preload; PlayNextClip checks the same flag.
        If Me.Locked Then Return False

        If Not glob_FileExists(btn.SRC_Path) Then Return False

        Dim Extension As String = String.Empty
        Dim ClipOptions As glob_mvPlay2_ClipOption

        ' Any exception from GetExtension is treated as no extension, so the method logs and
        ' returns False instead of throwing.
        Try
            Extension = Path.GetExtension(btn.SRC_Path)
        Catch ex As Exception
            Extension = String.Empty
        End Try

        If String.IsNullOrWhiteSpace(Extension) Then
            If LOG IsNot Nothing Then
                LOG.AddMSG("ucPlayCntrl:PreLoadClip() - Could not find Extension from file " & btn.SRC_Path, True)
            End If
            Return False
        End If


        ClipOptions = New glob_mvPlay2_ClipOption()


        ' Files with a .TMP extension go to the foreground bug layer whatever the button says; any
        ' other file goes to the background or foreground video layer according to
        ' ShowOnBackgroundLayer.
        If Extension.ToUpper = ".TMP" Then
            ClipOptions.Layer = mvPlayLayer._ForegroundBug
        Else
            If btn.ShowOnBackgroundLayer Then
                ClipOptions.Layer = mvPlayLayer._BackgroundVideo
            Else
                ClipOptions.Layer = mvPlayLayer._ForegroundVideo
            End If
        End If


        ClipOptions.AudioEnabled = btn.RenderAudio

        ' A non-looping button gets 1 loop; a looping button gets 0.
        If btn.LoopMedia = False Then
            ClipOptions.NumberOfLoops = 1
        Else
            ClipOptions.NumberOfLoops = 0
        End If

        ClipOptions.AutoClose = btn.AutoCloseAtEnd

        ' Auto start and auto rewind are off because the steps below play, pause and reposition
        ' the clip themselves.
        ClipOptions.AutoStart = False
        ClipOptions.AutoRewind = False

        ' The button's resize method is used only when the display at _3DIndex allows background
        ' resizing; otherwise tile best fit is forced.
        If Extension.ToUpper = ".TMP" Then
            ClipOptions.ResizeOption = _ResizeOptions._NoResize

        Else
            If Displays(_3DIndex).bAllowBGResize Then
                ClipOptions.ResizeOption = btn.ResizeMethod

            Else
                ClipOptions.ResizeOption = _ResizeOptions._TileBestFit

            End If
        End If


        ' Only these ten extensions open a clip. Any other, for example ".GIF", sets
        ' MediaType.None and still reaches the final Return True, so True does not by itself mean
        ' a clip was opened.
        Select Case Extension.ToUpper
            Case ".AVI",
                 ".MPG",
                 ".WMV",
                 ".MOV",
                 ".MP4",
                 ".BMP",
                 ".PNG",
                 ".JPG",
                 ".JPEG",
                 ".MKV"


                If Extension.ToUpper = ".BMP" Or Extension.ToUpper = ".PNG" Or Extension.ToUpper = ".JPG" Or Extension.ToUpper = ".JPEG" Then
                    Me.CurrentMediaType = uc_PlayCntrl_2.MediaType.Picture

                ElseIf Extension.ToUpper = ".AVI" Or Extension.ToUpper = ".MPG" Or Extension.ToUpper = ".WMV" Or Extension.ToUpper = ".MOV" Or Extension.ToUpper = ".MP4" Or Extension.ToUpper = ".MKV" Then
                    Me.CurrentMediaType = uc_PlayCntrl_2.MediaType.Video

                Else
                    Return False

                End If

                ' Setting PlayList_Cancel on the target layer makes that layer's countdown handler
                ' skip moving forward, so a running playlist does not replace the clip being
                ' preloaded.
                If ClipOptions.Layer = mvPlayLayer._BackgroundVideo Then
                    If Me.BGVPlaylist.RunningPlaylistMode Then Me.BGVPlaylist.PlayList_Cancel = True

                ElseIf ClipOptions.Layer = mvPlayLayer._ForegroundVideo Then
                    If Me.FGVPlaylist.RunningPlaylistMode Then Me.FGVPlaylist.PlayList_Cancel = True

                End If

                If frmUI.aborting Then
                    Return False
                End If

                ' The next clip's options, transition, easing curve and resize option are all
                ' staged on this layer before openClip. A False from any of the last three returns
                ' False before anything is opened.
                frmUI.mvp.setNextClipOptions(_3DIndex, ClipOptions.Layer, ClipOptions.AudioEnabled, ClipOptions.NumberOfLoops, ClipOptions.AutoStart, ClipOptions.AutoClose, ClipOptions.AutoRewind)

                If Not frmUI.mvp.setNextClipTransition(_3DIndex, ClipOptions.Layer, btn.TransitionName, btn.TransitionDuration) Then
                    If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl: setNextClipTransition FAILED", True)

                    Return False

                End If

                If Not frmUI.mvp.setNextClipEasingCurve(_3DIndex, ClipOptions.Layer, btn.TransitionCurve, 0, 0, 0) Then
                    If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl: setNextClipEasingCurve FAILED", True)

                    Return False

                End If

                If Not frmUI.mvp.setNextClipResizeOption(_3DIndex, ClipOptions.Layer, ClipOptions.ResizeOption, 1) Then
                    If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl: setNextClipResizeOption FAILED", True)

                    Return False

                End If

                Dim bIsError As Boolean = False

                Try
                    Dim CurrentState As _PlayerState
                    Dim tTimeUp As DateTime

                    CurrentState = _PlayerState.Uninitialized
                    ' Each of the three waits below is limited to 3000 ms, and tTimeUp is reset
                    ' before each one.
                    tTimeUp = Now.AddMilliseconds(3000)

                    If Not frmUI.mvp.openClip(_3DIndex, ClipOptions.Layer, btn.SRC_Path) Then
                        If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl: openClip() FAILED", True)

                        Return False

                    Else
                        'wait for the state to become 'ready' or 'paused'
                        While CurrentState <> _PlayerState.Ready And CurrentState <> _PlayerState.Paused And CurrentState <> _PlayerState.ClipError And DateTime.Now <= tTimeUp
                            ' Busy-polls the next clip's status until it is Ready, Paused or
                            ' ClipError. Thread.Sleep(0) only yields the thread, and a timeout is
                            ' not a failure: execution goes on to playNextClip either way.
                            CurrentState = frmUI.mvp.getNextClipStatus(_3DIndex, ClipOptions.Layer)
                            Thread.Sleep(0)
                        End While

                        tTimeUp = Now.AddMilliseconds(3000)
                        ' From here on the status is read with getCurrentClipStatus instead of
                        ' getNextClipStatus.
                        If Not frmUI.mvp.playNextClip(_3DIndex, ClipOptions.Layer) Then
                            If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl: playNextClip() FAILED", True)
                            Return False

                        End If

                        While CurrentState <> _PlayerState.Running And CurrentState <> _PlayerState.ClipError And DateTime.Now <= tTimeUp
                            ' Waits for Running or ClipError. If the first wait already ended in
                            ' ClipError, this loop's condition is false at once and the error
                            ' check below returns False.
                            CurrentState = frmUI.mvp.getCurrentClipStatus(_3DIndex, ClipOptions.Layer)
                            Thread.Sleep(0)
                        End While


                        ' Only ClipError fails the preload; a timeout while waiting for Running
                        ' still goes on to pause the clip.
                        If CurrentState = _PlayerState.ClipError Then
                            If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl: PlayerState was ClipError", True)
                            Return False

                        Else

                            tTimeUp = Now.AddMilliseconds(3000)
                            ' The clip is paused and then set to position 0 after the Paused wait,
                            ' whether or not Paused was reached in time.
                            frmUI.mvp.pauseClip(_3DIndex, ClipOptions.Layer)
                            While CurrentState <> _PlayerState.Paused And DateTime.Now <= tTimeUp And CurrentState <> _PlayerState.ClipError
                                CurrentState = frmUI.mvp.getCurrentClipStatus(_3DIndex, ClipOptions.Layer)
                                Thread.Sleep(0)
                            End While

                            frmUI.mvp.setClipPosition(_3DIndex, ClipOptions.Layer, 0, True)

                        End If
                    End If
                Catch ex As Exception
                    ' Exceptions are logged with False as the second argument, while the other
                    ' failures here pass True. bIsError then makes the method return False.
                    If ex.Message IsNot Nothing AndAlso Not String.IsNullOrEmpty(ex.Message) Then
                        If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->PreLoadClip mvp.OpenClip " & ex.Message.ToString(), False)
                    End If

                    bIsError = True
                End Try

                If bIsError Then Return False

            Case Else
                Me.CurrentMediaType = uc_PlayCntrl_2.MediaType.None

        End Select

' Reached both by the opened video or picture path and by the unsupported extension path.
DoneWithFunc:
        Extension = Nothing
        ClipOptions = Nothing
        Return True
    End Function


    ''' <summary>
    ''' Starts the clip staged on the button's layer. The layer comes only from
    ''' ShowOnBackgroundLayer, so it is the background or foreground video layer.
    ''' </summary>
    Public Function PlayNextClip(btn As clsMediaButton, Optional bCalledByPlaylist As Boolean = False) As Boolean

DeclarePhase:
        Dim iLayer As Int16

        If Me.Locked Then Return False

MainPhase:
        If btn.ShowOnBackgroundLayer Then
            iLayer = mvPlayLayer._BackgroundVideo
        Else
            iLayer = mvPlayLayer._ForegroundVideo
        End If

        ' A direct call cancels the layer's playlist, turns playlist mode off and drops its items,
        ' so a pending countdown handler finds nothing to move forward. A call from a playlist
        ' clears the cancel flag and turns playlist mode on, so that handler keeps going.
        If Not bCalledByPlaylist Then

            If iLayer = mvPlayLayer._BackgroundVideo Then
                Me.BGVPlaylist.PlayList_Cancel = True
                Me.BGVPlaylist.RunningPlaylistMode = False
                Me.BGVPlaylist.PlaylistItems = Nothing

            ElseIf iLayer = mvPlayLayer._ForegroundVideo Then
                Me.FGVPlaylist.PlayList_Cancel = True
                Me.FGVPlaylist.RunningPlaylistMode = False
                Me.FGVPlaylist.PlaylistItems = Nothing

            ElseIf iLayer = mvPlayLayer._ForegroundBug Then
                Me.BG_BugPlaylist.PlayList_Cancel = True
                Me.BG_BugPlaylist.RunningPlaylistMode = False
                Me.BG_BugPlaylist.PlaylistItems = Nothing

            End If

        Else
            If iLayer = mvPlayLayer._BackgroundVideo Then
                Me.BGVPlaylist.PlayList_Cancel = False
                Me.BGVPlaylist.RunningPlaylistMode = True

            ElseIf iLayer = mvPlayLayer._ForegroundVideo Then
                Me.FGVPlaylist.PlayList_Cancel = False
                Me.FGVPlaylist.RunningPlaylistMode = True

            ElseIf iLayer = mvPlayLayer._ForegroundBug Then
                Me.BG_BugPlaylist.PlayList_Cancel = False
                Me.BG_BugPlaylist.RunningPlaylistMode = True

            End If

        End If

        If frmUI.aborting Then Return False

        ' The result is the player's own result; Locked and aborting return False before any
        ' player call.
        If Not frmUI.mvp.playNextClip(_3DIndex, iLayer) Then
            Return False
        End If

DoneWithFunc:
        Return True
    End Function


    ''' <summary>
    ''' Missing files, blank paths and any extension other than .PLV or .PLB return silently. Bug
    ''' playlists ignore RenderAudio and ResizeMethod and always pass audio off with the stretch
    ''' resize option.
    ''' </summary>
    Public Sub PassPlayList(PlayFilePath As String, argLoopPlaylist As Boolean, ShowOnBackgroundLayer As Boolean, TransitionName As String, TransitionCurve As String, TransitionDuration As Double,
                            RenderAudio As Boolean, Optional ResizeMethod As Integer = 0)

        If String.IsNullOrWhiteSpace(PlayFilePath) Then Exit Sub
        If Not glob_FileExists(PlayFilePath) Then Exit Sub

        Dim Extension As String = String.Empty
        Try
            Extension = Path.GetExtension(PlayFilePath)
        Catch ex As Exception
            Extension = String.Empty
        End Try
        If String.IsNullOrWhiteSpace(Extension) Then Exit Sub


        Select Case Extension.ToUpper
            Case ".PLV"
                ' The transition name, curve and duration are stored in the chosen layer's fields
                ' before control passes to the playlist handler.
                If ShowOnBackgroundLayer Then
                    Me.BGVTransitionName = TransitionName
                    Me.BGVTransitionCurve = TransitionCurve
                    Me.BGVTransitionDuration = TransitionDuration
                    PlaylistHandler_AllLayers_V2(PlayFilePath, argLoopPlaylist, mvPlayLayer._BackgroundVideo, RenderAudio, ResizeMethod)

                Else
                    Me.FGVTransitionName = TransitionName
                    Me.FGVTransitionCurve = TransitionCurve
                    Me.FGVTransitionDuration = TransitionDuration
                    PlaylistHandler_AllLayers_V2(PlayFilePath, argLoopPlaylist, mvPlayLayer._ForegroundVideo, RenderAudio, ResizeMethod)

                End If

            Case ".PLB"
                If ShowOnBackgroundLayer Then
                    Me.BG_BugTransitionName = TransitionName
                    Me.BG_BugTransitionCurve = TransitionCurve
                    Me.BG_BugTransitionDuration = TransitionDuration
                    PlaylistHandler_AllLayers_V2(PlayFilePath, argLoopPlaylist, mvPlayLayer._BackgroundBug, False, _ResizeOptions._Stretch)

                Else
                    Me.FG_BugTransitionName = TransitionName
                    Me.FG_BugTransitionCurve = TransitionCurve
                    Me.FG_BugTransitionDuration = TransitionDuration
                    PlaylistHandler_AllLayers_V2(PlayFilePath, argLoopPlaylist, mvPlayLayer._ForegroundBug, False, _ResizeOptions._Stretch)

                End If

            Case Else
                Return

        End Select

DoneWithFunc:
        Return
    End Sub

    ''' <summary>
    ''' Drops only items with a non-blank SrcPath whose file does not exist; items that are Nothing
    ''' or have a blank path are kept. For example, [exists.mp4, Nothing, gone.mp4] becomes
    ''' [exists.mp4, Nothing] and "Removed 1 items." is logged.
    ''' </summary>
    Private Sub RemoveBadFilePaths_playlist(ByRef _playlist As clsPlaylist)
        If _playlist Is Nothing OrElse _playlist.PlaylistItems Is Nothing Then Exit Sub

        ' l_playlist refers to the same object as _playlist, so assigning its items below changes
        ' the caller's playlist.
        Dim l_playlist As clsPlaylist = _playlist
        Dim tArray As New List(Of clsPlayFile2XML.PlayListItem)
        Dim ProblemFileNames As New List(Of String)
        Dim bAllow As Boolean
        Dim IDX As Integer = 0

        For IDX = 0 To l_playlist.PlaylistItems.Length - 1
            bAllow = True

            If l_playlist.PlaylistItems(IDX) IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(l_playlist.PlaylistItems(IDX).SrcPath) AndAlso Not glob_FileExists(l_playlist.PlaylistItems(IDX).SrcPath) Then
                bAllow = False
                ProblemFileNames.Add(l_playlist.PlaylistItems(IDX).SrcPath)
            End If

            If bAllow Then tArray.Add(l_playlist.PlaylistItems(IDX))
        Next

        ' Replaces the item array even when nothing was removed, so the caller gets a new array
        ' with the same entries.
        l_playlist.PlaylistItems = tArray.ToArray

        If ProblemFileNames IsNot Nothing AndAlso ProblemFileNames.Count > 0 Then
            If LOG IsNot Nothing Then
                LOG.AddMSG("ucPlayCNtrl:RemoveBadFilePaths_playlist - Removed " & ProblemFileNames.Count.ToString & " items.", False)
            End If
        End If

        l_playlist = Nothing
        Return
    End Sub


#Region "PlayListTimers"


    'BACKGROUND VIDEO
    Private Sub _PlayListCountdown_BGVideo_TimeElapsed(sender As Object, e As EventArgs) Handles _PlayListCountdown_BGVideo.TimeElapsed
        ' Each countdown handler stops its countdown and then moves forward only when the playlist
        ' exists, has items and is not cancelled. For example, with 3 items at index 2, 3 > 3 is
        ' false, so the index wraps to 0 if LoopPlaylist is set; otherwise the handler ends
        ' without processing another item.
        _PlayListCountdown_BGVideo.Stop()

        If Me.BGVPlaylist IsNot Nothing Then
            If Me.BGVPlaylist.PlaylistItems IsNot Nothing Then
                If Me.BGVPlaylist.PlaylistItems.Length > 0 Then
                    If Not Me.BGVPlaylist.PlayList_Cancel Then
                        If Me.BGVPlaylist.PlaylistItems.Length > (Me.BGVPlaylist.CurrentPlayListItem + 1) Then
                            Me.BGVPlaylist.CurrentPlayListItem += 1

                        Else
                            If Me.BGVPlaylist.LoopPlaylist Then
                                Me.BGVPlaylist.CurrentPlayListItem = 0
                            Else
                                GoTo DoneWithPlaylist
                            End If
                        End If

                        ' Only called after the index has moved forward or wrapped, so the item
                        ' processed is always the new current one.
                        Me._ProcessNextPlayListItem_AllLayers(mvPlayLayer._BackgroundVideo, False, 0)

                    End If
                End If
            End If
        End If

DoneWithPlaylist:
        Return
    End Sub


    'BACKGROUND BUG
    Private Sub _PlayListCountdown_BGBug_TimeElapsed(sender As Object, e As EventArgs) Handles _PlayListCountdown_BGBug.TimeElapsed
        ' Same moving-forward and wrap logic as the background video handler, applied to the
        ' background bug playlist.
        _PlayListCountdown_BGBug.Stop()

        If Me.BG_BugPlaylist IsNot Nothing Then
            If Me.BG_BugPlaylist.PlaylistItems IsNot Nothing Then
                If Me.BG_BugPlaylist.PlaylistItems.Length > 0 Then
                    If Not Me.BG_BugPlaylist.PlayList_Cancel Then
                        If Me.BG_BugPlaylist.PlaylistItems.Length > (Me.BG_BugPlaylist.CurrentPlayListItem + 1) Then
                            Me.BG_BugPlaylist.CurrentPlayListItem += 1

                        Else
                            If Me.BG_BugPlaylist.LoopPlaylist Then
                                Me.BG_BugPlaylist.CurrentPlayListItem = 0
                            Else
                                GoTo DoneWithPlaylist
                            End If
                        End If
                        Me._ProcessNextPlayListItem_AllLayers(mvPlayLayer._BackgroundBug, False, 0)

                    End If
                End If
            End If
        End If

DoneWithPlaylist:
        Return
    End Sub


    'FOREGROUND BUG
    Private Sub _PlayListCountdown_FGBug_TimeElapsed(sender As Object, e As EventArgs) Handles _PlayListCountdown_FGBug.TimeElapsed
        ' Same moving-forward and wrap logic, applied to the foreground bug playlist.
        _PlayListCountdown_FGBug.Stop()

        If Me.FG_BugPlaylist IsNot Nothing Then
            If Me.FG_BugPlaylist.PlaylistItems IsNot Nothing Then
                If Me.FG_BugPlaylist.PlaylistItems.Length > 0 Then
                    If Not Me.FG_BugPlaylist.PlayList_Cancel Then
                        If Me.FG_BugPlaylist.PlaylistItems.Length > (Me.FG_BugPlaylist.CurrentPlayListItem + 1) Then
                            Me.FG_BugPlaylist.CurrentPlayListItem += 1

                        Else
                            If Me.FG_BugPlaylist.LoopPlaylist Then
                                Me.FG_BugPlaylist.CurrentPlayListItem = 0
                            Else
                                GoTo DoneWithPlaylist
                            End If
                        End If
                        Me._ProcessNextPlayListItem_AllLayers(mvPlayLayer._ForegroundBug, False, 0)

                    End If
                End If
            End If
        End If

DoneWithPlaylist:
        Return
    End Sub


    'FOREGROUND VIDEO
    Private Sub _PlayListCountdown_FGVideo_TimeElapsed(sender As Object, e As EventArgs) Handles _PlayListCountdown_FGVideo.TimeElapsed

        ' Same moving-forward and wrap logic, applied to the foreground video playlist.
        _PlayListCountdown_FGVideo.Stop()

        If Me.FGVPlaylist IsNot Nothing Then
            If Me.FGVPlaylist.PlaylistItems IsNot Nothing Then
                If Me.FGVPlaylist.PlaylistItems.Length > 0 Then
                    If Not Me.FGVPlaylist.PlayList_Cancel Then
                        If Me.FGVPlaylist.PlaylistItems.Length > (Me.FGVPlaylist.CurrentPlayListItem + 1) Then
                            Me.FGVPlaylist.CurrentPlayListItem += 1

                        Else
                            If Me.FGVPlaylist.LoopPlaylist Then
                                Me.FGVPlaylist.CurrentPlayListItem = 0
                            Else
                                GoTo DoneWithPlaylist
                            End If
                        End If
                        Me._ProcessNextPlayListItem_AllLayers(mvPlayLayer._ForegroundVideo, False, 0)

                    End If
                End If
            End If
        End If

DoneWithPlaylist:
        Return
    End Sub


    'AUDIO TRACK
    Private Sub _PlayListCountdown_Audio_TimeElapsed(sender As Object, e As EventArgs) Handles _PlayListCountdown_Audio.TimeElapsed
        ' The audio countdown is only stopped; no audio playlist index is moved forward here.
        _PlayListCountdown_Audio.Stop()

    End Sub

    ''' <summary>
    ''' Sets up all five countdowns the same way: AutoReset off, matching the Stop call at the top
    ''' of each handler, and this control as the synchronizing object.
    ''' </summary>
    Private Sub PlayListCountDownTimers_SETUP()

        Me._PlayListCountdown_BGVideo.AutoReset = False
        Me._PlayListCountdown_BGBug.AutoReset = False
        Me._PlayListCountdown_FGBug.AutoReset = False
        Me._PlayListCountdown_FGVideo.AutoReset = False
        Me._PlayListCountdown_Audio.AutoReset = False

        Me._PlayListCountdown_BGVideo.SynchronizingObject = Me
        Me._PlayListCountdown_BGBug.SynchronizingObject = Me
        Me._PlayListCountdown_FGBug.SynchronizingObject = Me
        Me._PlayListCountdown_FGVideo.SynchronizingObject = Me
        Me._PlayListCountdown_Audio.SynchronizingObject = Me

    End Sub


#End Region

End Class
