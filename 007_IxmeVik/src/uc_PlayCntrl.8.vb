' Hides the foreground and background overlay graphics ("bugs") shown through frmUI.mvp, toggles
' looping on the background and foreground clip layers, and stops the background video. Every
' player call is addressed by this control's _3DIndex and a _3DLayers value. Nearly every player
' call is preceded by a check of frmUI.aborting, and the Locked flag blocks each public action.
' Each hide sends an empty bitmap with a transition to the bug layer first. Only once the player
' accepts it are the template's scaled bitmaps and GIF frames disposed and the element array
' released. Stopping the background video also hands the media source and its played seconds to
' db_BG_bgWorker for logging.
Imports System.IO
Imports System.Threading
Imports APNG.PngBuilder
Imports System.IO.Directory
Imports Newtonsoft.Json
Imports System.ComponentModel

Partial Public Class uc_PlayCntrl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Runs only when the FG_Bug layer reports a clip file name and _ForegroundGfxTemplate still
    ''' holds an element array, so the elements are released at most once. The first element's type
    ''' picks the path. LiveWindow and BG_VideoLayer templates also restore the external scaler and
    ''' move the background layers' sections back. Any other type only fades the bug out.
    ''' bByPassResizeWindow=True keeps the section rectangles as they are, but layer 0 is still
    ''' stopped and closed.
    ''' </summary>
    Sub Hide_FGBug(Optional ByVal bByPassResizeWindow As Boolean = False)

        Dim iHeight As Integer
        Dim iWidth As Integer
        Dim iX As Integer
        Dim iY As Integer
        Dim ptDestination As Rectangle
        Dim rcSourceSect As Rectangle

        ' Any exit on Locked or frmUI.aborting leaves the bug, its playlist and the stop button
        ' untouched.
        If Locked = True Then Exit Sub

        Dim path As String = ""

        If frmUI.aborting Then Exit Sub
        ' An empty file name means nothing is loaded on FG_Bug, so the whole method does nothing
        ' and the stop button keeps its visibility.
        path = frmUI.mvp.getClipFileName(_3DIndex, _3DLayers.FG_Bug)
        If path <> "" Then
            If _ForegroundGfxTemplate Is Nothing Then Exit Sub
            If _ForegroundGfxTemplate.GfxElements Is Nothing Then Exit Sub

            ' The playlist timer is stopped and its items dropped before the bug is cleared, so
            ' the playlist cannot bring the bug back in the middle of the hide.
            tmr_FG_BugPlaylist.Interval = 500
            tmr_FG_BugPlaylist.Stop()

            If FG_BugPlaylist.RunningPlaylistMode = True Then
                FG_BugPlaylist.RunningPlaylistMode = False
                FG_BugPlaylist.PlaylistItems = Nothing
            End If

            ' An empty element array skips the fade and goes straight to closing the intro clip
            ' and hiding the stop button.
            If _ForegroundGfxTemplate.GfxElements.Length > 0 Then

                ' Only element 0 is inspected. A template whose first element is a live window or
                ' background video layer takes the resize path, even if later elements are plain
                ' graphics.
                If _ForegroundGfxTemplate.GfxElements(0).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Or _ForegroundGfxTemplate.GfxElements(0).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Then
                    ' --------------------------- Live Window (existing BG image is on a secondary screen) tell the channel to scale back down to fullscreen
                    If Me.ExternalScaler > 0 Then
                        If glob_Debug Then LOG.AddMSG("[DEBUG] Index:" & Me._3DIndex.ToString & " uc_PlayCntrl->Hide_FGBug->frmui.mvp.getSectionOutRect", False)
                        If frmUI.aborting Then Exit Sub
                        If frmUI.mvp.getSectionOutRect(_3DIndex, _3DLayers.FG_ClipLayer, 0, iX, iY, iWidth, iHeight) = False Then
                            LOG.AddMSG("uc_PlayCntrl:ReturnScaler To FullScreen: Failed getting output section 0 from _3D Index " & Me._3DIndex.ToString, False)
                            Exit Sub
                        Else
                            ptDestination.X = iX
                            ptDestination.Y = iY
                            ptDestination.Width = iWidth
                            ptDestination.Height = iHeight
                            If glob_Debug Then LOG.AddMSG("[DEBUG] Index:" & Me._3DIndex.ToString & " uc_PlayCntrl->Hide_FGBug: Returning to Full screen as XY= " & iX.ToString & "," & iY.ToString & "Size= " & ptDestination.Width.ToString & "x" & ptDestination.Height.ToString, False)
                            ReturnExternalScalerToFullScreen(ptDestination)
                            ptDestination = Nothing
                        End If
                        iX = 0 : iY = 0 : iWidth = 0 : iHeight = 0
                    End If
                    ' Stopping the overlay redraw timer before the empty bitmap is sent keeps it
                    ' from drawing the template that is about to be disposed.
                    tmrDraw_FGOverlay.Enabled = False
                    SetLabelText_ThreadSafe(cLblMBtn_Stop_FGBug, "")
                    ' A blank transition name defaults to Crossfade and is stored back, so later
                    ' hides of this bug use the same transition.
                    If Me.sLastUsedFGBugTransition.Trim = "" Then Me.sLastUsedFGBugTransition = "Crossfade"
                    Dim bFail As Boolean = False
                    Try
                        If frmUI.aborting Then Exit Sub
                        frmUI.mvp.setNextClipTransition(_3DIndex, _3DLayers.FG_Bug, sLastUsedFGBugTransition, 0.3)
                        If frmUI.aborting Then Exit Sub
                        ' A zero handle sends an empty bitmap, so the bug fades out with the
                        ' chosen transition (0.3 here, 0.25 in the plain path). A False return or
                        ' an exception exits before anything is disposed, so the template stays
                        ' intact and a later call can try again.
                        If frmUI.mvp.setNextBitmap(_3DIndex, _3DLayers.FG_Bug, IntPtr.Zero.ToInt64) = False Then
                            LOG.AddMSG("usPlayCntrl->Hide_FGBug SetBMP Failed", True)
                            bFail = True
                        End If
                    Catch ex As Exception
                        If ex.Message IsNot Nothing Then
                            LOG.AddMSG("usPlayCntrl->Hide_FGBug SetBMP Failed " & ex.Message.ToString, True)
                        Else
                            LOG.AddMSG("usPlayCntrl->Hide_FGBug SetBMP Failed", True)
                        End If
                        bFail = True
                    End Try
                    If bFail Then Exit Sub

                    ' Disposal happens only after the player accepted the empty bitmap. Null
                    ' elements are skipped. Animated GIF elements also lose their PNG frame
                    ' buffers.
                    Dim i1 As Integer = 0
                    For i1 = 0 To _ForegroundGfxTemplate.GfxElements.Length - 1
                        If _ForegroundGfxTemplate.GfxElements(i1) IsNot Nothing Then
                            If _ForegroundGfxTemplate.GfxElements(i1).ScaledBMP IsNot Nothing Then
                                _ForegroundGfxTemplate.GfxElements(i1).ScaledBMP.Dispose()
                                _ForegroundGfxTemplate.GfxElements(i1).ScaledBMP = Nothing
                            End If
                            If _ForegroundGfxTemplate.GfxElements(i1).GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF Then
                                If _ForegroundGfxTemplate.GfxElements(i1).Gif_Animatior IsNot Nothing Then
                                    If _ForegroundGfxTemplate.GfxElements(i1).Gif_Animatior.bPNGFrames IsNot Nothing Then
                                        If _ForegroundGfxTemplate.GfxElements(i1).Gif_Animatior.bPNGFrames IsNot Nothing Then
                                            _ForegroundGfxTemplate.GfxElements(i1).Gif_Animatior.bPNGFrames.Dispose()
                                            _ForegroundGfxTemplate.GfxElements(i1).Gif_Animatior.bPNGFrames = Nothing
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                    ' With GfxElements set to Nothing, a repeated call exits at the GfxElements Is
                    ' Nothing check and never disposes twice.
                    _ForegroundGfxTemplate.GfxElements = Nothing

                    If frmUI.aborting Then Exit Sub
                    ' With zero sections on layer 7 only layer 0 is stopped and closed before
                    ' layer 5, the playlist reset and the stop button below are handled.
                    Dim n As Short = frmUI.mvp.getNumSections(_3DIndex, _3DLayers.FG_ClipLayer)
                    Dim i As Integer = 0
                    If n > 0 Then
                        ' Each section's output rectangle on FG_ClipLayer is copied onto the same
                        ' section index of the LIVE, BG_ClipLayer, BG_BugIntro and BG_Bug layers.
                        ' For example, with n=2, sections 0 and 1 are each read once and applied
                        ' to all four layers.
                        If bByPassResizeWindow = False Then
                            For i = 0 To n - 1
                                If glob_Debug Then LOG.AddMSG("[DEBUG] Index: " & Me._3DIndex.ToString & " uc_PlayCntrl->Hide_FGBug->frmui.mvp.getSectionOutRect", False)
                                If frmUI.aborting Then Exit Sub
                                ' If a read fails partway, the sections already moved stay moved
                                ' and layer 0 is neither stopped nor closed.
                                If frmUI.mvp.getSectionOutRect(_3DIndex, _3DLayers.FG_ClipLayer, i, rcSourceSect.X, rcSourceSect.Y, rcSourceSect.Width, rcSourceSect.Height) = False Then LOG.AddMSG("ucPlayCntrl->getSectionOutRect Failed", True) : Exit Sub
                                ' A negative origin or a zero size counts as invalid and ends the
                                ' hide with the same partial result as a failed read.
                                If rcSourceSect.X >= 0 And rcSourceSect.Y >= 0 And rcSourceSect.Height > 0 And rcSourceSect.Width > 0 Then
                                    If frmUI.aborting Then Exit Sub
                                    ' The InCubic easing is set on all four layers before any of
                                    ' them is moved, so every move of this section uses it.
                                    frmUI.mvp.setSectionEasingCurve(_3DIndex, _3DLayers.LIVE, i, "InCubic", 1, 1, 0)
                                    If frmUI.aborting Then Exit Sub
                                    frmUI.mvp.setSectionEasingCurve(_3DIndex, _3DLayers.BG_ClipLayer, i, "InCubic", 1, 1, 0)
                                    If frmUI.aborting Then Exit Sub
                                    frmUI.mvp.setSectionEasingCurve(_3DIndex, _3DLayers.BG_BugIntro, i, "InCubic", 1, 1, 0)
                                    If frmUI.aborting Then Exit Sub
                                    frmUI.mvp.setSectionEasingCurve(_3DIndex, _3DLayers.BG_Bug, i, "InCubic", 1, 1, 0)
                                    If frmUI.aborting Then Exit Sub
                                    frmUI.mvp.moveSectionOutRect(_3DIndex, _3DLayers.LIVE, i, rcSourceSect.X, rcSourceSect.Y, rcSourceSect.Width, rcSourceSect.Height, 1)
                                    If frmUI.aborting Then Exit Sub
                                    frmUI.mvp.moveSectionOutRect(_3DIndex, _3DLayers.BG_ClipLayer, i, rcSourceSect.X, rcSourceSect.Y, rcSourceSect.Width, rcSourceSect.Height, 1)
                                    If frmUI.aborting Then Exit Sub
                                    frmUI.mvp.moveSectionOutRect(_3DIndex, _3DLayers.BG_BugIntro, i, rcSourceSect.X, rcSourceSect.Y, rcSourceSect.Width, rcSourceSect.Height, 1)
                                    If frmUI.aborting Then Exit Sub
                                    frmUI.mvp.moveSectionOutRect(_3DIndex, _3DLayers.BG_Bug, i, rcSourceSect.X, rcSourceSect.Y, rcSourceSect.Width, rcSourceSect.Height, 1)
                                Else
                                    LOG.AddMSG("ucPlayCntrl->Hide_FGBug->Axmvplay2.getSectionOutRect Returned Invalid size and or position information", True)
                                    Exit Sub
                                End If
                                ' Clearing the rectangle means the next section starts from zeros
                                ' rather than the previous section's values.
                                rcSourceSect = Nothing
                            Next
                        End If
                        ' Layer 0 is stopped and closed once, after every section has been
                        ' moved; when resizing is bypassed the sections are left untouched.
                        If frmUI.aborting Then Exit Sub
                        frmUI.mvp.stopClip(_3DIndex, _3DLayers.CanvasWallpaper)
                        If frmUI.aborting Then Exit Sub
                        frmUI.mvp.closeClip(_3DIndex, _3DLayers.CanvasWallpaper)
                    Else
                        If frmUI.aborting Then Exit Sub
                        frmUI.mvp.stopClip(_3DIndex, _3DLayers.CanvasWallpaper)
                        If frmUI.aborting Then Exit Sub
                        frmUI.mvp.closeClip(_3DIndex, _3DLayers.CanvasWallpaper)
                    End If
                    i = 0
                    n = 0
                Else

                    ' For plain graphics there is no scaler or section work: the bug fades out
                    ' over 0.25 with an InCubic curve, and then layer 0 is stopped and closed.
                    tmrDraw_FGOverlay.Enabled = False
                    SetLabelText_ThreadSafe(cLblMBtn_Stop_FGBug, "")
                    If Me.sLastUsedFGBugTransition.Trim = "" Then Me.sLastUsedFGBugTransition = "Crossfade"
                    If frmUI.aborting Then Exit Sub
                    frmUI.mvp.setNextClipTransition(_3DIndex, _3DLayers.FG_Bug, sLastUsedFGBugTransition, 0.25)
                    frmUI.mvp.setNextClipEasingCurve(_3DIndex, _3DLayers.FG_Bug, "InCubic", 0, 0, 0)
                    Dim bFail As Boolean = False
                    Try
                        If frmUI.aborting Then Exit Sub
                        If frmUI.mvp.setNextBitmap(_3DIndex, _3DLayers.FG_Bug, IntPtr.Zero.ToInt64) = False Then
                            LOG.AddMSG("usPlayCntrl->Hide_FGBug setBMP Failed", True)
                            bFail = True
                        End If
                    Catch ex As Exception
                        bFail = True
                        If ex.Message IsNot Nothing Then
                            LOG.AddMSG("usPlayCntrl->Hide_FGBug setBMP Failed " & ex.Message.ToString, True)
                        Else
                            LOG.AddMSG("usPlayCntrl->Hide_FGBug setBMP Failed", True)
                        End If
                    End Try
                    If bFail Then Exit Sub

                    Dim i As Integer = 0
                    For i = 0 To _ForegroundGfxTemplate.GfxElements.Length - 1
                        If _ForegroundGfxTemplate.GfxElements(i) IsNot Nothing Then
                            If _ForegroundGfxTemplate.GfxElements(i).ScaledBMP IsNot Nothing Then
                                _ForegroundGfxTemplate.GfxElements(i).ScaledBMP.Dispose()
                                _ForegroundGfxTemplate.GfxElements(i).ScaledBMP = Nothing
                            End If
                            If _ForegroundGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF Then
                                If _ForegroundGfxTemplate.GfxElements(i).Gif_Animatior IsNot Nothing Then
                                    If _ForegroundGfxTemplate.GfxElements(i).Gif_Animatior.bPNGFrames IsNot Nothing Then
                                        If _ForegroundGfxTemplate.GfxElements(i).Gif_Animatior.bPNGFrames IsNot Nothing Then
                                            _ForegroundGfxTemplate.GfxElements(i).Gif_Animatior.bPNGFrames.Dispose()
                                            _ForegroundGfxTemplate.GfxElements(i).Gif_Animatior.bPNGFrames = Nothing
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                    _ForegroundGfxTemplate.GfxElements = Nothing
                    If frmUI.aborting Then Exit Sub
                    frmUI.mvp.stopClip(_3DIndex, _3DLayers.CanvasWallpaper)
                    If frmUI.aborting Then Exit Sub
                    frmUI.mvp.closeClip(_3DIndex, _3DLayers.CanvasWallpaper)
                End If
            End If

            ' An intro clip still open on FG_BugIntro is closed after a 500 ms Thread.Sleep, which
            ' blocks whichever thread called this method.
            If frmUI.mvp.getClipFileName(_3DIndex, _3DLayers.FG_BugIntro).Trim <> "" Then
                Thread.Sleep(500)
                If frmUI.aborting Then Exit Sub
                frmUI.mvp.closeClip(_3DIndex, _3DLayers.FG_BugIntro)
            End If
            ' The playlist is checked again so it is off when the method ends, even if it was
            ' switched back on while the hide was running.
            If FG_BugPlaylist.RunningPlaylistMode = True Then
                FG_BugPlaylist.RunningPlaylistMode = False
                tmr_FG_BugPlaylist.Stop()
                FG_BugPlaylist.PlaylistItems = Nothing
            End If
            ' The stop button is hidden only on a full run, after the layers were cleared.
            cLblMBtn_Stop_FGBug.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Same order as the plain path of Hide_FGBug, applied to BG_Bug and _BackgroundGfxTemplate:
    ''' stop-button label, transition, empty bitmap, then disposal. It has no section moves and does
    ''' not close layer 0, and bByPassResizeWindow does not change what it does.
    ''' </summary>
    Sub Hide_BGBug(Optional ByVal bByPassResizeWindow As Boolean = False)
        If Locked = True Then Exit Sub
        Dim path As String = ""

        If glob_Debug Then LOG.AddMSG("[DEBUG] Index:" & Me._3DIndex.ToString & " uc_PlayCntrl->HideBug->frmui.mvp.getClipFileName", False)
        If frmUI.aborting Then Exit Sub
        path = frmUI.mvp.getClipFileName(Me._3DIndex, _3DLayers.BG_Bug)
        If path <> "" Then
            If _BackgroundGfxTemplate Is Nothing Then Exit Sub
            If _BackgroundGfxTemplate.GfxElements Is Nothing Then Exit Sub

            ' An empty element array skips the fade and disposal but still closes the intro clip
            ' and stops the playlist.
            If _BackgroundGfxTemplate.GfxElements.Length > 0 Then
                SetLabelText_ThreadSafe(cLblMBtn_Stop_BGBug, "")
                ' A blank transition defaults to Crossfade and is stored for later hides of the
                ' background bug.
                If Me.sLastUsedBGBugTransition.Trim = "" Then Me.sLastUsedBGBugTransition = "Crossfade"
                If frmUI.aborting Then Exit Sub
                frmUI.mvp.setNextClipTransition(Me._3DIndex, _3DLayers.BG_Bug, Me.sLastUsedBGBugTransition, 0.25)
                If frmUI.aborting Then Exit Sub
                frmUI.mvp.setNextClipEasingCurve(Me._3DIndex, _3DLayers.BG_Bug, "InCubic", 0, 0, 0)
                Dim bFail As Boolean = False
                Try
                    If frmUI.aborting Then Exit Sub
                    ' The elements are released only after the empty bitmap is accepted. A failure
                    ' or exception exits and leaves the template and the stop button as they were.
                    If frmUI.mvp.setNextBitmap(Me._3DIndex, _3DLayers.BG_Bug, IntPtr.Zero.ToInt64) = False Then
                        LOG.AddMSG("usPlayCntrl->Hide_FGBug setBMP Failed", True)
                        bFail = True
                    End If
                Catch ex As Exception
                    bFail = True
                    If ex.Message IsNot Nothing Then
                        LOG.AddMSG("usPlayCntrl->Hide_FGBug setBMP Failed " & ex.Message.ToString, True)
                    Else
                        LOG.AddMSG("usPlayCntrl->Hide_FGBug setBMP Failed", True)
                    End If
                End Try
                If bFail Then Exit Sub
                Dim i As Integer = 0
                ' Each non-null element's scaled bitmap is disposed. Animated GIF elements also
                ' lose their PNG frames. The array is then set to Nothing, so a repeated call
                ' stops at the null check.
                For i = 0 To _BackgroundGfxTemplate.GfxElements.Length - 1
                    If _BackgroundGfxTemplate.GfxElements(i) IsNot Nothing Then
                        If _BackgroundGfxTemplate.GfxElements(i).ScaledBMP IsNot Nothing Then
                            _BackgroundGfxTemplate.GfxElements(i).ScaledBMP.Dispose()
                            _BackgroundGfxTemplate.GfxElements(i).ScaledBMP = Nothing
                        End If
                        If _BackgroundGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF Then
                            If _BackgroundGfxTemplate.GfxElements(i).Gif_Animatior IsNot Nothing Then
                                If _BackgroundGfxTemplate.GfxElements(i).Gif_Animatior.bPNGFrames IsNot Nothing Then
                                    If _BackgroundGfxTemplate.GfxElements(i).Gif_Animatior.bPNGFrames IsNot Nothing Then
                                        _BackgroundGfxTemplate.GfxElements(i).Gif_Animatior.bPNGFrames.Dispose()
                                        _BackgroundGfxTemplate.GfxElements(i).Gif_Animatior.bPNGFrames = Nothing
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
                _BackgroundGfxTemplate.GfxElements = Nothing
            End If

            If frmUI.aborting Then Exit Sub
            ' The 500 ms sleep blocks the calling thread before the BG_BugIntro clip is closed.
            If frmUI.mvp.getClipFileName(Me._3DIndex, _3DLayers.BG_BugIntro).Trim <> "" Then
                Thread.Sleep(500)
                frmUI.mvp.closeClip(Me._3DIndex, _3DLayers.BG_BugIntro)
            End If
            ' Stopping the playlist and its timer together keeps the timer from starting a new bug
            ' after the hide.
            If BG_BugPlaylist.RunningPlaylistMode = True Then
                BG_BugPlaylist.RunningPlaylistMode = False
                tmr_BG_BugPlaylist.Stop()
                BG_BugPlaylist.PlaylistItems = Nothing
            End If
            cLblMBtn_Stop_BGBug.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Switches the background clip layer's loop count between 0 and 1. A reading of 0 sets 1, and
    ''' any other reading, for example 3, sets 0. A returned value of -255 makes the click do
    ''' nothing.
    ''' </summary>
    Private Sub lblLoop_Click(sender As Object, e As EventArgs) Handles lblLoopBV.Click
        If Locked = True Then Exit Sub
        Dim iNumloops As Integer = -255
        If frmUI.aborting Then Exit Sub
        iNumloops = frmUI.mvp.getClipNumLoops(Me._3DIndex, _3DLayers.BG_ClipLayer)

        If iNumloops <> -255 Then
            If iNumloops = 0 Then
                If frmUI.aborting Then Exit Sub
                If frmUI.mvp.setClipNumLoops(Me._3DIndex, _3DLayers.BG_ClipLayer, 1) = False Then LOG.AddMSG("ucPlayCntrl->lblLoopBV(Click) setLoops=0 FAILED", True)
            Else
                If frmUI.aborting Then Exit Sub
                If frmUI.mvp.setClipNumLoops(Me._3DIndex, _3DLayers.BG_ClipLayer, 0) = False Then LOG.AddMSG("ucPlayCntrl->lblLoopBV(Click) setLoops<>0 FAILED", True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same toggle as lblLoop_Click, applied to FG_ClipLayer. A reading of 0 becomes 1, any other
    ''' value becomes 0, and -255 leaves the layer as it is.
    ''' </summary>
    Private Sub lblLoopNBV_Click(sender As Object, e As EventArgs) Handles lblLoopNBV.Click
        If Locked = True Then Exit Sub
        Dim iNumloops As Integer = -255

        If frmUI.aborting Then Exit Sub
        iNumloops = frmUI.mvp.getClipNumLoops(Me._3DIndex, _3DLayers.FG_ClipLayer)
        If iNumloops <> -255 Then
            If iNumloops = 0 Then
                If frmUI.aborting Then Exit Sub
                If frmUI.mvp.setClipNumLoops(Me._3DIndex, _3DLayers.FG_ClipLayer, 1) = False Then LOG.AddMSG("ucPlayCntrl->lblLoopNBV(Click) setLoops=0 FAILED", True)
            Else
                If frmUI.aborting Then Exit Sub
                If frmUI.mvp.setClipNumLoops(Me._3DIndex, _3DLayers.FG_ClipLayer, 0) = False Then LOG.AddMSG("ucPlayCntrl->lblLoopNBV(Click) setLoops<>0 FAILED", True)
            End If
        End If

    End Sub

    ''' <summary>
    ''' A mouse-up on the stop button stops the background video and allows a fade.
    ''' </summary>
    Private Sub cLblMBtn_StopBV_MouseUp(sender As Object, e As MouseEventArgs) Handles cLblMBtn_StopBV.MouseUp
        StopBGV()
    End Sub

    ''' <summary>
    ''' Stops the background clip in one of two ways. It cuts (stop, then close) when the stop level
    ''' is Cut, when the next clip is still Initializing, when chroma is enabled for this display,
    ''' or when bNoFade is True. Otherwise it fades to an empty bitmap with a 0.25 crossfade. Either
    ''' way the preview panel, the labels and the buttons are then reset, and any play time that was
    ''' being measured is logged.
    ''' </summary>
    Public Sub StopBGV(Optional ByVal bNoFade As Boolean = False)
        If Locked = True Then Exit Sub
        ' The stop button is disabled while the call runs and enabled again at the end. An exit on
        ' frmUI.aborting leaves it disabled.
        cLblMBtn_StopBV.Enabled = False
        lblClipPositionBV.Visible = False
        lblClipNameBV.Visible = False

        ' The playlist timer is stopped before the playlist is cleared, so it cannot start the
        ' next item after this stop.
        If BGVPlaylist.RunningPlaylistMode = True Then
            tmr_BG_ClipPlaylist.Stop()
            BGVPlaylist.RunningPlaylistMode = False
            BGVPlaylist.PlaylistItems = Nothing
        End If


        If frmUI.aborting Then Exit Sub
        If _BGStop2Level = StopClipMethod.Cut Or frmUI.mvp.getNextClipStatus(Me._3DIndex, _3DLayers.BG_ClipLayer) = _PlayerState.Initializing Or Displays(Me._3DIndex).EnableChroma = True Or bNoFade = True Then
            If frmUI.aborting Then Exit Sub
            frmUI.mvp.stopClip(Me._3DIndex, _3DLayers.BG_ClipLayer)
            If frmUI.aborting Then Exit Sub
            frmUI.mvp.closeClip(Me._3DIndex, _3DLayers.BG_ClipLayer)
        Else
            If frmUI.aborting Then Exit Sub
            frmUI.mvp.setNextClipResizeOption(Me._3DIndex, _3DLayers.BG_ClipLayer, _ResizeOptions._TileBestFit, 0)
            If frmUI.aborting Then Exit Sub
            frmUI.mvp.setNextClipTransition(Me._3DIndex, _3DLayers.BG_ClipLayer, "Crossfade", 0.25)
            If frmUI.aborting Then Exit Sub
            ' The fade path leaves the clip open and only shows an empty bitmap with the
            ' tile-best-fit resize option. Only the cut path calls closeClip.
            frmUI.mvp.setBitmap(Me._3DIndex, _3DLayers.BG_ClipLayer, IntPtr.Zero)

        End If
        pnl_BVprogram.BackgroundImageLayout = ImageLayout.Tile
        ' The old image is kept until the new one is in place and then disposed, so the panel
        ' never shows a disposed image. The resource image is cloned inside Using, so the panel
        ' keeps its own copy while the resource instance is disposed.
        Dim oldBVImage As Image = pnl_BVprogram.BackgroundImage
        Using bmpTransparentBG As Image = My.Resources.TransparentBG
            pnl_BVprogram.BackgroundImage = bmpTransparentBG.Clone
        End Using
        If oldBVImage IsNot Nothing Then oldBVImage.Dispose()
        pnl_BVprogram.BackgroundImageSRC = ""
        pnl_BVprogram.Update()

        ' ---------------------------------------------------- CHECK TO SEE IF PREVIOUS MEDIA WAS DELTA LOGGED
        If POP_BVMedia_Start <> Nothing AndAlso POP_BVMedia_Src <> "" Then
            POP_BVMedia_End = Now
            Dim ss As System.TimeSpan = POP_BVMedia_End.Subtract(POP_BVMedia_Start)

            POP_BVMedia_Start = Nothing
            If db_BG_bgWorker.IsBusy = False Then
                If frmUI.aborting Then Exit Sub
                db_BG_bgWorker.RunWorkerAsync(New Object() {POP_BVMedia_Src, ss.TotalSeconds})
            Else
                ' If the worker is busy, the method waits 500 + _3DIndex × 500 ms while pumping
                ' messages (index 2 waits 1500 ms), then tries once more. If it is still busy, the
                ' record is dropped and only a log line is written.
                Dim dtNowLoop As DateTime = Now
                Do Until Date.Compare(Now, dtNowLoop.AddMilliseconds(500 + (_3DIndex * 500))) >= 0 Or frmUI.aborting
                    Application.DoEvents()
                Loop
                If db_BG_bgWorker.IsBusy = False Then
                    If frmUI.aborting Then Exit Sub
                    db_BG_bgWorker.RunWorkerAsync(New Object() {POP_BVMedia_Src, ss.TotalSeconds})
                Else
                    LOG.AddMSG("ucPlaycntrl->stopBGV-> Cannot write DB because bgWorker IsBusy", True)
                End If
            End If
        End If
        ' ---------------------------------------------------------------------------------------

        SetLabelText_ThreadSafe(lblClipPositionBV, "")
        ' The labels and the loop icon are cleared and the play, pause and stop buttons hidden, so
        ' the panel shows no clip is playing.
        SetLabelText_ThreadSafe(lblClipNameBV, "")
        lblLoopBV.Image = Nothing
        cLblMBtn_StopBV.Visible = False
        cLblMBtn_PlayBV.Visible = False
        cLblMBtn_PauseBV.Visible = False
        cLblMBtn_StopBV.Enabled = True
    End Sub

    ''' <summary>
    ''' A mouse-up on the foreground stop button calls StopFGV with False.
    ''' </summary>
    Private Sub cLblMBtn_StopNBV_MouseUp(sender As Object, e As MouseEventArgs) Handles cLblMBtn_StopNBV.MouseUp
        StopFGV(False)
    End Sub
End Class
