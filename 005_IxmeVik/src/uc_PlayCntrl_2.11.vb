' Drives the background bug, background video and foreground video layers of one display through
' frmUI.mvp, addressed by _3DIndex, and keeps this control's media buttons, labels and preview
' panels in step with what each layer is doing. Stop, pause and play requests come from the custom
' media buttons' MouseUp_Custom events, first halt or toggle that layer's playlist countdown, then
' issue player calls in a fixed order. frmUI.aborting is rechecked before each player call, so a
' shutdown stops the sequence partway. Every stop, pause, play and hide method returns at once
' while Me.Locked is set. The database half prepares myDB and the event table in InitPOP_DB, and
' db_AddRecord later writes clip names and durations under that same sanitized event name.
Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D

Partial Public Class uc_PlayCntrl_2
    Inherits System.Windows.Forms.UserControl


#Region "    Display Events"

    ''' <summary>
    ''' Clears the background bug layer. It acts only when a clip file name is loaded on BG_Bug. The
    ''' parameter is not read in the body.
    ''' </summary>
    Public Sub Hide_BGBug(Optional ByVal bByPassResizeWindow As Boolean = False)
        If Me.Locked Then Exit Sub
        ' Written only when debugging is on and a logger exists.
        If glob_Debug Then If LOG IsNot Nothing Then LOG.AddMSG("[DEBUG] Index:" & _3DIndex.ToString & " uc_PlayCntrl->HideBGBug->frmui.mvp.getClipFileName")
        If frmUI.aborting() Then Exit Sub
        ' An empty file name means nothing is showing on the bug layer. That case goes to the Else
        ' branch, which only clears the stop label.
        If Not frmUI.mvp.getClipFileName(_3DIndex, _3DLayers.BG_Bug) = "" Then
            If _BackgroundGfxTemplate Is Nothing Then Exit Sub
            ' The template name is cleared here and again after disposal, so it is empty even when
            ' the element array turns out to be empty.
            If _BackgroundGfxTemplate.TemplateName IsNot Nothing Then
                _BackgroundGfxTemplate.TemplateName = String.Empty
            End If
            ' A Nothing array returns here, before the intro layer is closed. An empty array skips
            ' the disposal block but still falls through to the intro and playlist cleanup below.
            If _BackgroundGfxTemplate.GfxElements Is Nothing Then Exit Sub

            If _BackgroundGfxTemplate.GfxElements.Length > 0 Then
                ' The countdown is stopped before playlist mode is cleared, so no countdown tick
                ' can start another playlist item while the bug is being hidden.
                _PlayListCountdown_BGBug.Stop()
                If BG_BugPlaylist.RunningPlaylistMode Then
                    BG_BugPlaylist.RunningPlaylistMode = False
                    BG_BugPlaylist.PlaylistItems = Nothing
                End If
                SetLabelText_ThreadSafe(cLblMBtn_Stop_BGBug, "")

                ' When no transition has been used yet, Crossfade is stored. The stored value then
                ' persists for later hides.
                If sLastUsedBGBugTransition.Trim = "" Then
                    sLastUsedBGBugTransition = "Crossfade"
                End If

                If frmUI.aborting Then Exit Sub
                ' The transition and easing curve are set before setNextBitmap, so they are in
                ' place when the empty bitmap is queued. A failure here returns while the template
                ' and its bitmaps are still intact.
                If Not frmUI.mvp.setNextClipTransition(_3DIndex, _3DLayers.BG_Bug, sLastUsedBGBugTransition, 0.25) Then
                    If LOG IsNot Nothing Then
                        LOG.AddMSG("ucPLayCntrl->Hide_BGBug->setNextClipTransition returned FALSE", True)
                    End If
                    Exit Sub
                End If

                If frmUI.aborting Then Exit Sub
                ' The easing curve name is passed as a string together with three zero arguments.
                If Not frmUI.mvp.setNextClipEasingCurve(_3DIndex, _3DLayers.BG_Bug, "InCubic", 0, 0, 0) Then
                    If LOG IsNot Nothing Then
                        LOG.AddMSG("ucPLayCntrl->Hide_BGBug->setNextClipEasingCurve returned FALSE", True)
                    End If
                    Exit Sub
                End If

                Dim bWasError As Boolean = False
                Try
                    If frmUI.aborting Then Exit Sub
                    ' IntPtr.Zero.ToInt64() passes 0 as the bitmap handle. This replaces the bug
                    ' with no bitmap, using the transition set above.
                    If Not frmUI.mvp.setNextBitmap(_3DIndex, _3DLayers.BG_Bug, IntPtr.Zero.ToInt64()) Then
                        If LOG IsNot Nothing Then LOG.AddMSG("usPlayCntrl->Hide_BGBug setNextBitmap Failed", True)
                        bWasError = True
                    End If
                Catch ex As Exception
                    bWasError = True
                    Dim sMSG As String = "{MSG}"
                    If ex IsNot Nothing Then If ex.Message IsNot Nothing Then sMSG = ex.Message
                    If LOG IsNot Nothing Then LOG.AddMSG("ucPLayCntrl->Hide_BGBug-> setNextBitmap Failed  " & sMSG, True)
                End Try

                ' When the bitmap call fails or throws, the method returns without disposing the
                ' template bitmaps and without closing the intro clip.
                If bWasError Then Exit Sub

                Dim iSearch As Integer = 0

                ' Each element's bitmaps are released in their own Try block, so one failing
                ' Dispose is logged and the remaining elements are still released.
                For iSearch = 0 To (_BackgroundGfxTemplate.GfxElements.Length) - 1
                    If _BackgroundGfxTemplate.GfxElements(iSearch) IsNot Nothing Then
                        Try
                            If _BackgroundGfxTemplate.GfxElements(iSearch).ScaledBMP IsNot Nothing Then
                                _BackgroundGfxTemplate.GfxElements(iSearch).ScaledBMP.Dispose()
                                ' Setting the field to Nothing after Dispose means any later pass
                                ' sees Nothing and does not touch a disposed bitmap.
                                _BackgroundGfxTemplate.GfxElements(iSearch).ScaledBMP = Nothing
                            End If
                        Catch ex As Exception
                            Dim sMSG As String = "{MSG}"
                            If ex IsNot Nothing Then If ex.Message IsNot Nothing Then sMSG = ex.Message
                            If LOG IsNot Nothing Then LOG.AddMSG("ucPLayCntrl->Hide_BGBug-> ScaledBMP Clear Failed  " & sMSG, True)
                        End Try

                        ' Only animated GIF elements hold the vertical film strip that also needs
                        ' disposing.
                        If _BackgroundGfxTemplate.GfxElements(iSearch).GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF Then
                            Try
                                If _BackgroundGfxTemplate.GfxElements(iSearch).Gif_Animatior IsNot Nothing Then
                                    If _BackgroundGfxTemplate.GfxElements(iSearch).Gif_Animatior.bPNGFramesVertFilmStrip IsNot Nothing Then
                                        _BackgroundGfxTemplate.GfxElements(iSearch).Gif_Animatior.bPNGFramesVertFilmStrip.Dispose()

                                        _BackgroundGfxTemplate.GfxElements(iSearch).Gif_Animatior.bPNGFramesVertFilmStrip = Nothing
                                    End If

                                End If
                            Catch ex As Exception
                                Dim sMSG As String = "{MSG}"
                                If ex IsNot Nothing Then If ex.Message IsNot Nothing Then sMSG = ex.Message
                                If LOG IsNot Nothing Then LOG.AddMSG("ucPLayCntrl->Hide_BGBug-> bPNGFramesVertFilmStrip Clear Failed  " & sMSG, True)
                            End Try
                        End If
                    End If
                Next
                ' Dropping the array and the name after the loop leaves the template empty, so a
                ' second Hide_BGBug call returns at the GfxElements Is Nothing check.
                _BackgroundGfxTemplate.GfxElements = Nothing
                _BackgroundGfxTemplate.TemplateName = String.Empty

            End If

            If frmUI.aborting Then Exit Sub
            ' The intro layer is closed only when a file name is loaded on it.
            Dim s As String = frmUI.mvp.getClipFileName(_3DIndex, _3DLayers.BG_BugIntro).Trim()
            If Not s = "" Then
                frmUI.mvp.closeClip(_3DIndex, _3DLayers.BG_BugIntro)
            End If
            ' This runs even when the element array was empty, so a running bug playlist is always
            ' stopped once a bug clip is loaded.
            If BG_BugPlaylist.RunningPlaylistMode Then
                BG_BugPlaylist.RunningPlaylistMode = False
                _PlayListCountdown_BGBug.Stop()
                BG_BugPlaylist.PlaylistItems = Nothing
            End If
        Else 'String was empty
            ' Nothing was loaded, so only the stop label is cleared. The button type is left
            ' unchanged.
            SetLabelText_ThreadSafe(cLblMBtn_Stop_BGBug, "")
            Exit Sub
        End If

        cLblMBtn_Stop_BGBug.Text = ""
        ' With ButtonType set to None, the stop button no longer offers a stop action.
        cLblMBtn_Stop_BGBug.ButtonType = cLblMediaButton.MediaButtonType.None

    End Sub

    ''' <summary>
    ''' Toggles looping on the background clip layer. A loop count of 0 is set to 1, and any other
    ''' count is set to 0. For example, 3 becomes 0 and 0 becomes 1.
    ''' </summary>
    Private Sub lblLoop_Click(sender As System.Object, e As System.EventArgs) Handles lblLoopBV.Click

        If frmUI.aborting Then Exit Sub
        If Me.Locked Then Exit Sub

        ' -255 serves as the "no answer" value. When getClipNumLoops returns it, nothing is
        ' changed.
        Dim currentLoop As Integer = -255
        currentLoop = frmUI.mvp.getClipNumLoops(_3DIndex, _3DLayers.BG_ClipLayer)

        If currentLoop = -255 Then
            Exit Sub
        End If

        If currentLoop = 0 Then
            If frmUI.aborting Then Exit Sub
            If Not frmUI.mvp.setClipNumLoops(_3DIndex, _3DLayers.BG_ClipLayer, 1) Then
                If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->lblLoopBV(Click) setLoops=0 FAILED", True)
            End If
        Else
            If frmUI.aborting Then Exit Sub
            If Not frmUI.mvp.setClipNumLoops(_3DIndex, _3DLayers.BG_ClipLayer, 0) Then
                If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->lblLoopBV(Click) setLoops<>0 FAILED", True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does the same loop toggle for the foreground clip layer: 0 becomes 1, any other count
    ''' becomes 0, and -255 returns without changing anything.
    ''' </summary>
    Private Sub lblLoopNBV_Click(sender As System.Object, e As System.EventArgs) Handles lblLoopNBV.Click

        If Me.Locked Then Exit Sub
        Dim currentLoop As Integer = -255
        If frmUI.aborting Then Exit Sub
        currentLoop = frmUI.mvp.getClipNumLoops(_3DIndex, _3DLayers.FG_ClipLayer)

        If currentLoop = -255 Then
            Exit Sub
        End If

        If currentLoop = 0 Then
            If frmUI.aborting Then Exit Sub
            If Not frmUI.mvp.setClipNumLoops(_3DIndex, _3DLayers.FG_ClipLayer, 1) Then
                If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->lblLoopNBV(Click) setLoops=0 FAILED", True)
            End If
        Else

            If frmUI.aborting Then Exit Sub
            If Not frmUI.mvp.setClipNumLoops(_3DIndex, _3DLayers.FG_ClipLayer, 0) Then
                If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->lblLoopNBV(Click) setLoops<>0 FAILED", True)
            End If
        End If

    End Sub

    ''' <summary>
    ''' The custom event passes the button's current type. Only StopButton acts, so a button already
    ''' reset to None ignores clicks.
    ''' </summary>
    Private Sub cLblMBtn_StopBV_MouseUp_Custom(ButtonType As cLblMediaButton.MediaButtonType) Handles cLblMBtn_StopBV.MouseUp_Custom
        If ButtonType = cLblMediaButton.MediaButtonType.StopButton Then
            StopBGV()
        End If
    End Sub

    ''' <summary>
    ''' Stops the background video layer and resets its preview and controls. The stop is either a
    ''' hard cut or a crossfade to an empty bitmap.
    ''' </summary>
    Public Sub StopBGV(Optional ByVal bNoFade As Boolean = False)
        If Me.Locked Then Exit Sub
        ' The button stays disabled until the end of the method. Each early return below leaves it
        ' disabled.
        cLblMBtn_StopBV.Enabled = False
        lblClipPositionBV.Text = ""
        lblClipNameBV.Text = ""

        ' Setting PlayList_Cancel along with clearing the mode and items ends any playlist that is
        ' running on this layer.
        If BGVPlaylist IsNot Nothing Then
            If BGVPlaylist.RunningPlaylistMode Then
                _PlayListCountdown_BGVideo.Stop()
                BGVPlaylist.PlayList_Cancel = True
                BGVPlaylist.RunningPlaylistMode = False
                BGVPlaylist.PlaylistItems = Nothing
            End If
        End If

        If frmUI.aborting Then
            Exit Sub
        End If

        ' The next-clip status is read so a layer that is still Initializing gets a hard stop
        ' instead of a transition.
        Dim PlayerState As _PlayerState = frmUI.mvp.getNextClipStatus(_3DIndex, _3DLayers.BG_ClipLayer)

        ' Or here does not short-circuit, so Displays(_3DIndex) is read on every call. Any one
        ' condition picks the cut path: cut stop level, chroma enabled, bNoFade, or an
        ' initializing next clip.
        If _BGStop2Level = StopClipMethod.Cut Or Displays(_3DIndex).EnableChroma Or bNoFade Or PlayerState = _PlayerState.Initializing Then
            If frmUI.aborting Then Exit Sub
            ' On the cut path, stopClip runs before closeClip so the clip is halted and then
            ' released.
            If Not frmUI.mvp.stopClip(_3DIndex, _3DLayers.BG_ClipLayer) Then
                If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->StopBGV stopClip FAILED", True)
            End If
            If frmUI.aborting Then Exit Sub
            If Not frmUI.mvp.closeClip(_3DIndex, _3DLayers.BG_ClipLayer) Then
                If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->StopBGV stopClip FAILED", True)
            End If
        Else

            If frmUI.aborting Then Exit Sub
            ' On the fade path, the resize option and a 0.25 crossfade are set first, so setBitmap
            ' with handle 0 fades the layer out rather than cutting it.
            If Not frmUI.mvp.setNextClipResizeOption(_3DIndex, _3DLayers.BG_ClipLayer, _ResizeOptions._TileBestFit, 0) Then
                If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->StopBGV setNextClipResizeOption FAILED", True)
            End If
            If frmUI.aborting Then Exit Sub
            If Not frmUI.mvp.setNextClipTransition(_3DIndex, _3DLayers.BG_ClipLayer, "Crossfade", 0.25) Then
                If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->StopBGV setNextClipResizeOption FAILED", True)
            End If

            If frmUI.aborting Then Exit Sub
            If Not frmUI.mvp.setBitmap(_3DIndex, _3DLayers.BG_ClipLayer, IntPtr.Zero.ToInt64()) Then
                If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->StopBGV setNextClipResizeOption FAILED", True)
            End If

        End If

        pnl_BVprogram.BackgroundImageLayout = ImageLayout.Tile
        ' The old image is kept until the new one is assigned, because disposing it first would
        ' leave the panel holding a disposed image.
        Dim oldBVImage As Image = pnl_BVprogram.BackgroundImage
        ' Using disposes the fetched resource image once it has been cloned, so the panel keeps
        ' only the clone.
        Using bmpTransparentBG As Image = My.Resources.TransparentBG
            pnl_BVprogram.BackgroundImage = bmpTransparentBG.Clone
        End Using
        If oldBVImage IsNot Nothing Then oldBVImage.Dispose()
        ' Clearing the source path marks the panel as showing no clip.
        pnl_BVprogram.BackgroundImageSRC = ""

        pnl_BVprogram.Update()

        SetLabelText_ThreadSafe(lblClipPositionBV, "")
        SetLabelText_ThreadSafe(lblClipNameBV, "")

        lblLoopBV.Image = Nothing
        cLblMBtn_StopBV.ButtonType = cLblMediaButton.MediaButtonType.None
        ' Both buttons are set to None, so their MouseUp_Custom handlers ignore clicks until a new
        ' clip resets their types.
        cLblMBtn_PlayPauseBV.ButtonType = cLblMediaButton.MediaButtonType.None

        cLblMBtn_StopBV.Enabled = True


    End Sub


    ''' <summary>
    ''' Only the StopButton type triggers StopFGV. Other types are ignored.
    ''' </summary>
    Private Sub cLblMBtn_StopNBV_MouseUp_Custom(ButtonType As cLblMediaButton.MediaButtonType) Handles cLblMBtn_StopNBV.MouseUp_Custom
        If ButtonType = cLblMediaButton.MediaButtonType.StopButton Then
            StopFGV()
        End If
    End Sub

    ''' <summary>
    ''' Mirrors StopBGV for the foreground layer, using _FGStop2Level, the FG playlist and
    ''' countdown, and the NBV panel and labels.
    ''' </summary>
    Public Sub StopFGV(Optional ByVal bNoFade As Boolean = False)
        If Me.Locked Then Exit Sub
        cLblMBtn_StopNBV.Enabled = False
        lblClipPositionNBV.Text = ""
        lblClipNameNBV.Text = ""
        If FGVPlaylist IsNot Nothing Then
            If FGVPlaylist.RunningPlaylistMode Then
                _PlayListCountdown_FGVideo.Stop()
                FGVPlaylist.PlayList_Cancel = True
                FGVPlaylist.RunningPlaylistMode = False
                FGVPlaylist.PlaylistItems = Nothing
            End If
        End If


        If frmUI.aborting Then Exit Sub
        Dim PlayerState As _PlayerState = frmUI.mvp.getNextClipStatus(_3DIndex, _3DLayers.FG_ClipLayer)

        ' Same selection as StopBGV: a cut stop level, chroma, bNoFade or an Initializing next
        ' clip each force the stop-and-close path.
        If _FGStop2Level = StopClipMethod.Cut Or Displays(_3DIndex).EnableChroma Or bNoFade Or PlayerState = _PlayerState.Initializing Then
            If frmUI.aborting Then Exit Sub
            If Not frmUI.mvp.stopClip(_3DIndex, _3DLayers.FG_ClipLayer) Then
                If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->StopFGV stopClip FAILED", True)
            End If
            If frmUI.aborting Then Exit Sub
            If Not frmUI.mvp.closeClip(_3DIndex, _3DLayers.FG_ClipLayer) Then
                If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->StopFGV closeClip FAILED", True)
            End If
        Else

            If frmUI.aborting Then Exit Sub
            If Not frmUI.mvp.setNextClipResizeOption(_3DIndex, _3DLayers.FG_ClipLayer, _ResizeOptions._TileBestFit, 0) Then
                If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->StopFGV setNextClipResizeOption FAILED", True)
            End If
            If frmUI.aborting Then Exit Sub
            If Not frmUI.mvp.setNextClipTransition(_3DIndex, _3DLayers.FG_ClipLayer, "Crossfade", 0.25) Then
                If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->StopFGV setNextClipTransition FAILED", True)
            End If

            If frmUI.aborting Then Exit Sub
            If Not frmUI.mvp.setBitmap(_3DIndex, _3DLayers.FG_ClipLayer, IntPtr.Zero.ToInt64()) Then
                If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->StopFGV setBitmap FAILED", True)
            End If

        End If

        pnl_NBVprogram.BackgroundImageLayout = ImageLayout.Tile
        ' The resource clone is assigned directly. The previous panel image is not disposed here.
        pnl_NBVprogram.BackgroundImage = My.Resources.TransparentBG.Clone
        pnl_NBVprogram.BackgroundImageSRC = ""

        pnl_NBVprogram.Update()
        SetLabelText_ThreadSafe(lblClipPositionNBV, "")
        SetLabelText_ThreadSafe(lblClipNameNBV, "")
        lblLoopNBV.Image = Nothing
        cLblMBtn_StopNBV.ButtonType = cLblMediaButton.MediaButtonType.None
        cLblMBtn_PlayPauseNBV.ButtonType = cLblMediaButton.MediaButtonType.None

        cLblMBtn_StopNBV.Enabled = True

    End Sub

    ''' <summary>
    ''' The button type shows the next action. Pause pauses, Play plays, and None does nothing.
    ''' </summary>
    Private Sub cLblMBtn_PlayPauseBV_MouseUp_Custom(ButtonType As cLblMediaButton.MediaButtonType) Handles cLblMBtn_PlayPauseBV.MouseUp_Custom
        If ButtonType = cLblMediaButton.MediaButtonType.PauseButton Then
            PauseBGV()
        ElseIf ButtonType = cLblMediaButton.MediaButtonType.PlayButton Then
            PlayBGV()
        End If
    End Sub

    ''' <summary>
    ''' Toggles the background clip between paused and playing, based on the current clip status.
    ''' </summary>
    Public Sub PauseBGV()
        If Me.Locked Then Exit Sub
        ' The status is read before the countdown is touched, so the play/pause decision reflects
        ' the player state at the moment of the click.
        Dim PlayerState As _PlayerState = frmUI.mvp.getCurrentClipStatus(_3DIndex, _3DLayers.BG_ClipLayer)
        ' The playlist countdown is flipped on its own paused flag, not on the player state. For
        ' example, a running countdown with a playing clip becomes a paused countdown with a
        ' paused clip.
        If BGVPlaylist.RunningPlaylistMode Then
            If _PlayListCountdown_BGVideo.IsPaused Then
                _PlayListCountdown_BGVideo.Resume()
            Else
                _PlayListCountdown_BGVideo.Pause()
            End If

        End If
        If frmUI.aborting Then Exit Sub

        ' A Paused clip is resumed and the button then offers Pause. Any other status, including
        ' Stopped, is sent pauseClip and the button then offers Play.
        If PlayerState = _PlayerState.Paused Then
            If Not frmUI.mvp.playClip(_3DIndex, _3DLayers.BG_ClipLayer) Then
                If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->PauseBGV->playClip Returned FALSE ", True)
            End If
            cLblMBtn_PlayPauseBV.ButtonType = cLblMediaButton.MediaButtonType.PauseButton

        Else
            If Not frmUI.mvp.pauseClip(_3DIndex, _3DLayers.BG_ClipLayer) Then
                If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->PauseBGV->pauseClip Returned FALSE ", True)
            End If
            cLblMBtn_PlayPauseBV.ButtonType = cLblMediaButton.MediaButtonType.PlayButton
        End If

    End Sub

    Private Sub cLblMBtn_PlayPauseNBV_MouseUp_Custom(ButtonType As cLblMediaButton.MediaButtonType) Handles cLblMBtn_PlayPauseNBV.MouseUp_Custom
        If ButtonType = cLblMediaButton.MediaButtonType.PauseButton Then
            PauseFGV()
        ElseIf ButtonType = cLblMediaButton.MediaButtonType.PlayButton Then
            PlayFGV()
        End If
    End Sub

    ''' <summary>
    ''' Works like PauseBGV for the foreground layer, except the playlist is checked for Nothing
    ''' before its countdown is toggled.
    ''' </summary>
    Public Sub PauseFGV()
        If Me.Locked Then Exit Sub
        Dim PlayerState As _PlayerState = frmUI.mvp.getCurrentClipStatus(_3DIndex, _3DLayers.FG_ClipLayer)
        If FGVPlaylist IsNot Nothing Then
            If FGVPlaylist.RunningPlaylistMode Then
                If _PlayListCountdown_FGVideo.IsPaused Then
                    _PlayListCountdown_FGVideo.Resume()
                Else
                    _PlayListCountdown_FGVideo.Pause()
                End If
            End If
        End If

        If frmUI.aborting Then Exit Sub

        If PlayerState = _PlayerState.Paused Then
            If Not frmUI.mvp.playClip(_3DIndex, _3DLayers.FG_ClipLayer) Then
                If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->PauseFGV->playClip Returned FALSE", True)
            End If

            cLblMBtn_PlayPauseNBV.ButtonType = cLblMediaButton.MediaButtonType.PauseButton
        Else
            If Not frmUI.mvp.pauseClip(_3DIndex, _3DLayers.FG_ClipLayer) Then
                If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->PauseFGV->pauseClip Returned FALSE", True)
            End If
            cLblMBtn_PlayPauseNBV.ButtonType = cLblMediaButton.MediaButtonType.PlayButton

        End If

    End Sub

    Private Sub cLblMBtn_PlayBV_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs)
        PlayBGV()
    End Sub

    ''' <summary>
    ''' Play never pauses the countdown. It only resumes a paused one, then calls playClip and sets
    ''' the button to offer Pause.
    ''' </summary>
    Private Sub PlayBGV()
        If Me.Locked Then Exit Sub

        If BGVPlaylist IsNot Nothing Then
            If BGVPlaylist.RunningPlaylistMode Then
                If _PlayListCountdown_BGVideo.IsPaused Then
                    _PlayListCountdown_BGVideo.Resume()
                End If
            End If
        End If


        If frmUI.aborting Then Exit Sub
        If Not frmUI.mvp.playClip(_3DIndex, _3DLayers.BG_ClipLayer) Then
            If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->PlayBGV->playClip Returned FALSE", True)
        End If
        ' The button is switched to Pause even when playClip reported failure.
        cLblMBtn_PlayPauseBV.ButtonType = cLblMediaButton.MediaButtonType.PauseButton
    End Sub

    Private Sub cLblMBtn_PlayNBV_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs)

    End Sub

    ''' <summary>
    ''' Same steps as PlayBGV for the foreground layer and its countdown.
    ''' </summary>
    Private Sub PlayFGV()
        If Me.Locked Then Exit Sub

        If FGVPlaylist IsNot Nothing Then
            If FGVPlaylist.RunningPlaylistMode Then
                If _PlayListCountdown_FGVideo.IsPaused Then
                    _PlayListCountdown_FGVideo.Resume()
                End If
            End If
        End If

        If frmUI.aborting Then Exit Sub
        If Not frmUI.mvp.playClip(_3DIndex, _3DLayers.FG_ClipLayer) Then
            If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->PlayFGV->playClip Returned FALSE", True)
        End If
        cLblMBtn_PlayPauseNBV.ButtonType = cLblMediaButton.MediaButtonType.PauseButton
    End Sub

#End Region

    Private Sub ClearQueueToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs)
        ' Setting QueuedSrcPath to an empty string empties the queue.
        QueuedSrcPath = ""
    End Sub


    ''' <summary>
    ''' WithEvents lets Handles clauses attach to whichever BackgroundWorker instance is assigned to
    ''' this field.
    ''' </summary>
    Public WithEvents db_BG_bgWorker As System.ComponentModel.BackgroundWorker

    Public WithEvents db_FG_bgWorker As System.ComponentModel.BackgroundWorker

    'Put all sub DB init methods in this routine
    Public Sub InitializeDB()
        ' Database setup is routed through this single entry point.
        InitPOP_DB()
    End Sub


    ''' <summary>
    ''' Prepares the database: creates it if missing, sets and tests the connection, then makes sure
    ''' the event table exists. Each failure is logged and returns without running the later steps.
    ''' </summary>
    Public Sub InitPOP_DB()

        If LOG IsNot Nothing Then LOG.AddMSG("uc_PlayCntrl->Inititialize POP_DB")
        If frmUI.aborting Then Exit Sub

        If myDB Is Nothing Then
            If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->InitPOP_DB myDB is NULL", True)
            Exit Sub
        End If

        ' Existence and creation are checked before the connection string below is assigned.
        If Not myDB.DoesDBExist() Then
            If Not myDB.CreateDB() Then
                If LOG IsNot Nothing Then LOG.AddMSG("uc_PlayCntrl->InitPOP_DB: Create default DB failed", True)
                Exit Sub
            End If
        End If

        ' The pooling options keep between 1 and 100 pooled connections to the server at the
        ' loopback address.
        myDB.ConnectionString = "User id=root;database=launchpad;server=127.0.0.1;password=YOUR_DB_PASSWORD;Pooling=true;Min Pool Size=1;Max Pool Size=100;Connection Lifetime=300"
        If myDB.TestConnection() = False Then
            If LOG IsNot Nothing Then LOG.AddMSG("uc_PlayCntrl->InitPOP_DB: Connection to DataBase Failed", True)
            Exit Sub
        End If

        If glob_ProgramSettings Is Nothing Then Exit Sub
        ' A blank event name is replaced with default_event. The next check therefore always
        ' passes.
        If glob_ProgramSettings.POP_DB_EventName.Trim() = "" Then glob_ProgramSettings.POP_DB_EventName = "default_event"

        If Not glob_ProgramSettings.POP_DB_EventName.Trim() = "" Then
            ' The sanitized name is written back into the global settings. db_AddRecord later uses
            ' that same name as the table to write into.
            glob_ProgramSettings.POP_DB_EventName = CleanString4Paths(glob_ProgramSettings.POP_DB_EventName.Trim()).Trim
            If Not myDB.DoesTableExist(glob_ProgramSettings.POP_DB_EventName) Then
                If LOG IsNot Nothing Then LOG.AddMSG("uc_PlayCntrl->InitPOP_DB: Create Table " & glob_ProgramSettings.POP_DB_EventName)
                If frmUI.aborting Then Exit Sub
                ' The table is created only when it does not already exist. frmUI.aborting is
                ' rechecked right before the call.
                myDB.TableMGMNT(glob_ProgramSettings.POP_DB_EventName, True, False)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Writes one row for a played clip. ClipName must not be Nothing, because Trim is called on
    ''' it.
    ''' </summary>
    Private Sub db_AddRecord(ClipName As String, PlayDuration As Double)
        ' Negative durations, durations of 32000 or more, and blank names are logged and dropped.
        If PlayDuration < 0 Or PlayDuration >= 32000 Or ClipName.Trim() = "" Then
            If LOG IsNot Nothing Then LOG.AddMSG("uc_PlayCntrl->db_AddRecord Duration or Clip Name was invalid. Duration was (" & PlayDuration.ToString & ") ClipName was (" & ClipName.ToString & ")", True)
            Exit Sub
        End If

        If ClipName.Contains("\") Then
            Dim lastDir As Integer = ClipName.LastIndexOf("\")
            ' Keeps only the part after the last backslash. For example, "D:\a\b.mp4" has its last
            ' backslash at index 4, so Substring(5, 10 - 4 - 1) gives "b.mp4". Names without a
            ' backslash skip this step and are not cleaned.
            ClipName = ClipName.Substring(lastDir + 1, ClipName.Length - lastDir - 1)
            ClipName = CleanString4Paths(ClipName)
        End If

        If myDB IsNot Nothing Then
            ' The record is skipped without logging when the database is not in its working state.
            If myDB.Working Then

                myDB.AddRecord(glob_ProgramSettings.POP_DB_EventName, my_Display_Name, ClipName, PlayDuration)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Returns True when frmUI is Nothing, disposed or aborting. It returns False only when none of
    ''' these hold.
    ''' </summary>
    Private Function isFrmUiOk() As Boolean

        If frmUI Is Nothing Then
            Return True
        End If
        ' The Nothing check comes first, so IsDisposed and aborting are only read on an existing
        ' form.
        If frmUI.IsDisposed Then Return True
        If frmUI.aborting Then Return True

        Return False

    End Function

End Class
