' Hides the foreground and background bug overlays of one playback channel and asks an external
' ScalerControl.exe to switch scaler presets. The scaler methods read the JSON scaler settings
' stored on the layout at _3DIndex, set the preset, serialize the settings again and pass that
' JSON as the command line of a new ScalerControl.exe process. Hide_FGBug and Hide_BGBug stop the
' bug playlist timers and fade the bug layer to an empty bitmap through frmUI.mvp. They then
' dispose the template's cached bitmaps and drop its element array. The foreground path also
' restores the default scaler preset and copies section rects when its first element is a live
' window or a video layer. Both hide methods return early when Locked is set, when frmUI.aborting
' is set before most player calls, and when a checked call fails, so the later steps are not run.
Imports System.IO
Imports System.Management
Imports System.ServiceProcess
Imports System.Threading
Imports APNGAnimatorNS
Imports AxMVPLAY25Lib
Imports IxmeVik.IxmeVik.clipServer.MPEG
Imports Newtonsoft.Json
Imports NVX

Partial Public Class uc_PlayCntrl
    Inherits System.Windows.Forms.UserControl


#Region "----This Section Routes Scaler Serial Communication Requests To The ScalerControl.EXE Process"


#Region "This Section Sends Unique Scaler Information Passed On The Scaler Tab of Layout Properties To The External ScalerControl.EXE Process"

    ''' <summary>
    ''' Launches ScalerControl.exe with the layout's scaler JSON and picks the preset in this order:
    ''' a non-blank sPreset, then the layout's default preset, then whatever pset the stored JSON
    ''' already holds. For example, sPreset " 4 " sends pset "4", and an empty sPreset with default
    ''' "2" sends "2". If all three are blank, nothing is launched and nothing is logged. Each call
    ''' starts a new process and does not wait for it or read a result.
    ''' </summary>
    Private Sub SetExternalScalerWindow(ByVal sPreset As String)
        '-This Routine Routes Serial Requests To The Scaler
        If _3DIndex >= 0 Then

            ' _3DIndex must index an existing layout. Once _3DIndex is known to be non-negative,
            ' the Length > 0 test is already implied by the Length > _3DIndex test.
            If Not tmpLOCntnr Is Nothing Then
                If Not tmpLOCntnr.Layouts Is Nothing Then
                    If tmpLOCntnr.Layouts.Length > 0 Then
                        If tmpLOCntnr.Layouts.Length > _3DIndex Then
                            If Not tmpLOCntnr.Layouts(_3DIndex) Is Nothing Then
                                ' A blank sScalerCom means the layout carries no scaler settings,
                                ' so the sub ends without logging.
                                If tmpLOCntnr.Layouts(_3DIndex).sScalerCom.Trim <> "" Then
                                    ' Builds the exe path beside the running application and adds
                                    ' a backslash only when DirectoryPath lacks one, so "D" and
                                    ' "D\" both give "D\ScalerControl.exe".
                                    Dim sExePath As String = My.Application.Info.DirectoryPath
                                    If Not sExePath.EndsWith("\") Then
                                        sExePath = sExePath & "\"
                                    End If
                                    sExePath = sExePath & "ScalerControl.exe"
                                    If glob_FileExists(sExePath) Then
                                        Dim SCInfo As New clsScalerInfo
                                        ' sScalerCom holds a clsScalerInfo as JSON. The helper
                                        ' reports a parse failure through its Boolean result
                                        ' rather than an exception, and that failure is logged.
                                        If glob_JSON_DeserializeObject(tmpLOCntnr.Layouts(_3DIndex).sScalerCom, SCInfo) Then
                                            If Not SCInfo Is Nothing Then
                                                If sPreset.Trim <> "" Then
                                                    SCInfo.pset = sPreset.Trim
                                                Else
                                                    If tmpLOCntnr.Layouts(_3DIndex).sScalerDefaultPresetNumber.Trim <> "" Then
                                                        SCInfo.pset = tmpLOCntnr.Layouts(_3DIndex).sScalerDefaultPresetNumber.Trim
                                                    End If
                                                End If
                                                ' Only pset is overwritten; every other scaler
                                                ' setting passes through unchanged from the stored
                                                ' JSON.
                                                If SCInfo.pset.Trim <> "" Then

                                                    Dim sCMDLineParam As String = ""
                                                    ' The whole object, serialized again to JSON,
                                                    ' becomes the command-line argument string.
                                                    If glob_JSON_SerializeObject(SCInfo, sCMDLineParam, False) Then
                                                        ' With a debugger attached the scaler process gets a
                                                        ' visible window; otherwise it runs hidden.
                                                        If Debugger.IsAttached Then
                                                            glob_StartExternalProcess(sExePath, sCMDLineParam, ProcessWindowStyle.Normal)
                                                        Else
                                                            glob_StartExternalProcess(sExePath, sCMDLineParam, ProcessWindowStyle.Hidden)
                                                        End If
                                                    Else
                                                        LOG.AddMSG("SetScalerWindow: SerializeObject Failed", True)
                                                    End If

                                                End If
                                            End If
                                        Else
                                            LOG.AddMSG("SetScalerWindow: DeserializeObject Failed", True)
                                        End If
                                    Else
                                        LOG.AddMSG("Cannot find path to SclaerControl.exe", True)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sends the layout's default preset to ScalerControl.exe, but only while the
    ''' ExternalScalerPreset field is non-blank. It ignores any pset in the stored JSON, and it does
    ''' nothing when the layout has no default preset. This method does not clear
    ''' ExternalScalerPreset, so every call launches the process again. Unlike
    ''' SetExternalScalerWindow, it does not log a missing exe.
    ''' </summary>
    Public Sub ReturnExternalScalerToDefaultPreset()
        If ExternalScalerPreset.Trim <> "" And _3DIndex >= 0 Then
            If Not tmpLOCntnr Is Nothing Then
                If Not tmpLOCntnr.Layouts Is Nothing Then
                    If tmpLOCntnr.Layouts.Length > 0 Then
                        If tmpLOCntnr.Layouts.Length > _3DIndex Then
                            If Not tmpLOCntnr.Layouts(_3DIndex) Is Nothing Then
                                If tmpLOCntnr.Layouts(_3DIndex).sScalerCom.Trim <> "" Then
                                    ' Without a default preset there is nothing to return to, so
                                    ' no process is started.
                                    If tmpLOCntnr.Layouts(_3DIndex).sScalerDefaultPresetNumber.Trim <> "" Then
                                        Dim sExePath As String = My.Application.Info.DirectoryPath
                                        If Not sExePath.EndsWith("\") Then
                                            sExePath = sExePath & "\"
                                        End If
                                        sExePath = sExePath & "ScalerControl.exe"
                                        If glob_FileExists(sExePath) Then
                                            Dim SCInfo As New clsScalerInfo
                                            If glob_JSON_DeserializeObject(tmpLOCntnr.Layouts(_3DIndex).sScalerCom, SCInfo) Then

                                                If Not SCInfo Is Nothing Then
                                                    ' The default preset always replaces the stored pset
                                                    ' here.
                                                    SCInfo.pset = tmpLOCntnr.Layouts(_3DIndex).sScalerDefaultPresetNumber.Trim
                                                    Dim sCMDLineParam As String = ""
                                                    If glob_JSON_SerializeObject(SCInfo, sCMDLineParam, False) Then
                                                        If Debugger.IsAttached Then
                                                            glob_StartExternalProcess(sExePath, sCMDLineParam, ProcessWindowStyle.Normal)
                                                        Else
                                                            glob_StartExternalProcess(sExePath, sCMDLineParam, ProcessWindowStyle.Hidden)
                                                        End If
                                                    Else
                                                        LOG.AddMSG("ReturnExternalScalerToDefaultPreset: SerializeObject Failed", True)
                                                    End If
                                                End If

                                            Else
                                                LOG.AddMSG("ReturnExternalScalerToDefaultPreset: DeserializeObject Failed", True)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

#End Region

#End Region


    ''' <summary>
    ''' Disabling the button while Hide_FGBug runs on the UI thread ignores further clicks until the
    ''' hide finishes, including its possible 500 ms pause.
    ''' </summary>
    Private Sub cLblMBtn_Stop_FGBug_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cLblMBtn_Stop_FGBug.MouseUp
        cLblMBtn_Stop_FGBug.Enabled = False
        Hide_FGBug()
        cLblMBtn_Stop_FGBug.Enabled = True
    End Sub

    ''' <summary>
    ''' Follows the same disable, hide and re-enable pattern as the foreground button, here for the
    ''' background bug.
    ''' </summary>
    Private Sub cLblMBtn_Stop_BGBug_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cLblMBtn_Stop_BGBug.MouseUp
        cLblMBtn_Stop_BGBug.Enabled = False
        Hide_BGBug()
        cLblMBtn_Stop_BGBug.Enabled = True
    End Sub

    ''' <summary>
    ''' Fades the foreground bug out by giving the player a zero bitmap, frees the template's
    ''' bitmaps, then stops and closes the CanvasWallpaper clip and closes any FG_BugIntro clip.
    ''' When the first element is a live window or background video layer, it also restores the
    ''' scaler's default preset and, unless bByPassResizeWindow is True, copies each FG_ClipLayer
    ''' section's output rect onto four other layers. The button type and text are reset only when
    ''' every step runs.
    ''' </summary>
    Public Sub Hide_FGBug(Optional bByPassResizeWindow As Boolean = False)
        ' While Locked is set, the call does nothing.
        If Not Locked Then

            If frmUI.aborting Then Exit Sub
            ' If no clip is loaded on FG_Bug, nothing is showing, so only the label is cleared.
            If String.IsNullOrEmpty(frmUI.mvp.getClipFileName(_3DIndex, _3DLayers.FG_Bug).Trim) Then
                SetLabelText_ThreadSafe(cLblMBtn_Stop_FGBug, "")
                Exit Sub
            End If

            ' A second call after a successful hide finds GfxElements set to Nothing and leaves
            ' through the matching Else below without calling the player.
            If Not _ForegroundGfxTemplate Is Nothing Then
                If Not _ForegroundGfxTemplate.GfxElements Is Nothing Then

                    ' Stopping the timer keeps it from firing during teardown; the 500 ms interval
                    ' is the one the next Start will use.
                    tmr_FG_BugPlaylist.Interval = 500
                    tmr_FG_BugPlaylist.Stop()

                    ' Clearing the mode and the items leaves the playlist with nothing to advance
                    ' to.
                    If FG_BugPlaylist.RunningPlaylistMode Then
                        FG_BugPlaylist.RunningPlaylistMode = False
                        FG_BugPlaylist.PlaylistItems = Nothing
                    End If


                    ' An empty element array skips both branches, so the layer is not faded, but
                    ' the intro clip is still closed and the button is reset below.
                    If _ForegroundGfxTemplate.GfxElements.Length > 0 Then
                        ' Only element 0 decides the branch. Live-window and video-layer bugs take
                        ' the path that also restores the scaler and moves sections.
                        If _ForegroundGfxTemplate.GfxElements(0).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Or _ForegroundGfxTemplate.GfxElements(0).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Then
                            ' ReturnExternalScalerToDefaultPreset checks this field as well;
                            ' testing it here only skips the call.
                            If ExternalScalerPreset.Trim <> "" Then
                                ReturnExternalScalerToDefaultPreset()
                            End If
                            tmrDraw_FGOverlay.Enabled = False
                            SetLabelText_ThreadSafe(cLblMBtn_Stop_FGBug, "")
                            ' Crossfade is the fallback for an empty name, and it is stored in the
                            ' field so later hides reuse it.
                            If sLastUsedFGBugTransition.Trim = "" Then
                                sLastUsedFGBugTransition = "Crossfade"
                            End If

                            Dim bError As Boolean = False
                            Try
                                If frmUI.aborting Then Exit Sub
                                ' The transition, 0.3 in this branch, is set before the bitmap
                                ' change it applies to. No easing curve is set in this branch,
                                ' unlike the other branch and Hide_BGBug.
                                If Not frmUI.mvp.setNextClipTransition(_3DIndex, _3DLayers.FG_Bug, sLastUsedFGBugTransition, 0.3) Then
                                    LOG.AddMSG("ucPLayCntrl->Hide_FGBug->setNextClipTransition returned FALSE", True)
                                    bError = True
                                End If

                                If frmUI.aborting Then Exit Sub
                                ' A zero handle means no bitmap, so the layer transitions to empty
                                ' rather than to a new image.
                                If Not frmUI.mvp.setNextBitmap(_3DIndex, _3DLayers.FG_Bug, IntPtr.Zero.ToInt64) Then
                                    LOG.AddMSG("ucPLayCntrl->Hide_FGBug->setNextBitmap returned FALSE", True)
                                    bError = True
                                End If

                            Catch ex As Exception
                                If Not ex.Message Is Nothing Then
                                    LOG.AddMSG("usPlayCntrl->Hide_FGBug setNextBitmap Failed " & ex.Message.ToString, True)
                                Else
                                    LOG.AddMSG("usPlayCntrl->Hide_FGBug setNextBitmap Failed", True)
                                End If
                                bError = True
                            End Try
                            ' If either call fails, the sub ends here before any bitmap is
                            ' disposed, so the template stays intact for another attempt.
                            If bError Then Exit Sub

                            ' Each element's scaled bitmap and, for animated GIFs, its vertical
                            ' PNG film strip are disposed in their own Try blocks, so one failure
                            ' does not stop the rest of the loop.
                            Dim ii1 As Integer = 0
                            For ii1 = 0 To _ForegroundGfxTemplate.GfxElements.Length - 1
                                If Not _ForegroundGfxTemplate.GfxElements(ii1) Is Nothing Then
                                    If Not _ForegroundGfxTemplate.GfxElements(ii1).ScaledBMP Is Nothing Then
                                        Try
                                            _ForegroundGfxTemplate.GfxElements(ii1).ScaledBMP.Dispose()
                                            _ForegroundGfxTemplate.GfxElements(ii1).ScaledBMP = Nothing
                                        Catch ex As Exception
                                            Dim sMsg As String = "{MSG}"
                                            If Not ex Is Nothing Then
                                                If Not ex.Message Is Nothing Then
                                                    sMsg = ex.Message
                                                End If
                                            End If
                                            LOG.AddMSG("ucPLayCntrl->Hide_FGBug->Error clearing ScaledBMP " & sMsg, True)
                                        End Try
                                    End If


                                    If _ForegroundGfxTemplate.GfxElements(ii1).GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF Then
                                        If Not _ForegroundGfxTemplate.GfxElements(ii1).Gif_Animatior Is Nothing Then
                                            If Not _ForegroundGfxTemplate.GfxElements(ii1).Gif_Animatior.bPNGFramesVertFilmStrip Is Nothing Then

                                                Try
                                                    If Not _ForegroundGfxTemplate.GfxElements(ii1).Gif_Animatior.bPNGFramesVertFilmStrip Is Nothing Then
                                                        _ForegroundGfxTemplate.GfxElements(ii1).Gif_Animatior.bPNGFramesVertFilmStrip.Dispose()
                                                        _ForegroundGfxTemplate.GfxElements(ii1).Gif_Animatior.bPNGFramesVertFilmStrip = Nothing
                                                    End If

                                                Catch ex As Exception
                                                    Dim sMsg As String = "{MSG}"
                                                    If Not ex Is Nothing Then
                                                        If Not ex.Message Is Nothing Then
                                                            sMsg = ex.Message
                                                        End If
                                                    End If
                                                    LOG.AddMSG("ucPLayCntrl->Hide_FGBug->Error clearing bPNGFramesVertFilmStrip " & sMsg, True)
                                                End Try
                                            End If
                                        End If
                                    End If

                                End If
                            Next

                            ' Dropping the array is what the guard at the top of this method later
                            ' sees as an already-hidden bug.
                            _ForegroundGfxTemplate.GfxElements = Nothing

                            If frmUI.aborting Then Exit Sub
                            ' The section count is read from layer 7, but the rects are moved on
                            ' layers 1 to 4. With zero or fewer sections no rect is moved.
                            Dim iNumFGSections As Int16 = frmUI.mvp.getNumSections(_3DIndex, _3DLayers.FG_ClipLayer)
                            If iNumFGSections > 0 Then
                                Dim ii As Integer = 0
                                ' With bByPassResizeWindow True the rects stay where they are, but
                                ' the canvas clip is still stopped and closed.
                                If bByPassResizeWindow = False Then
                                    Dim r As New System.Drawing.Rectangle
                                    For ii = 0 To iNumFGSections - 1
                                        If glob_Debug Then
                                            LOG.AddMSG("[DEBUG] Index: " & _3DIndex.ToString & " uc_PlayCntrl->Hide_FGBug->frmui.mvp.getSectionOutRect", False)
                                        End If
                                        If frmUI.aborting Then Exit Sub
                                        ' A failed read or an out-of-range rect ends the sub
                                        ' part-way through the loop, before layer 0 is stopped and
                                        ' closed; later sections are skipped.
                                        If Not frmUI.mvp.getSectionOutRect(_3DIndex, _3DLayers.FG_ClipLayer, ii, r.X, r.Y, r.Width, r.Height) Then
                                            LOG.AddMSG("ucPlayCntrl->getSectionOutRect Failed", True)
                                            Exit Sub
                                        Else
                                            ' Only a rect with a non-negative origin and a
                                            ' positive size is applied. For example, (0, 0, 1920,
                                            ' 1080) passes, while a width of 0 logs an error and
                                            ' ends the sub.
                                            If r.X >= 0 And r.Y >= 0 And r.Height > 0 And r.Width > 0 Then

                                                If frmUI.aborting Then Exit Sub
                                                ' The easing curves are set on all four layers
                                                ' before any move, so each move uses InCubic.
                                                frmUI.mvp.setSectionEasingCurve(_3DIndex, _3DLayers.LIVE, ii, "InCubic", 1, 1, 0)

                                                If frmUI.aborting Then Exit Sub
                                                frmUI.mvp.setSectionEasingCurve(_3DIndex, _3DLayers.BG_ClipLayer, ii, "InCubic", 1, 1, 0)

                                                If frmUI.aborting Then Exit Sub
                                                frmUI.mvp.setSectionEasingCurve(_3DIndex, _3DLayers.BG_BugIntro, ii, "InCubic", 1, 1, 0)

                                                If frmUI.aborting Then Exit Sub
                                                frmUI.mvp.setSectionEasingCurve(_3DIndex, _3DLayers.BG_Bug, ii, "InCubic", 1, 1, 0)


                                                If frmUI.aborting Then Exit Sub
                                                ' Each target layer gets the same rect as section ii
                                                ' of FG_ClipLayer, so the layers line up with it.
                                                frmUI.mvp.moveSectionOutRect(_3DIndex, _3DLayers.LIVE, ii, r.X, r.Y, r.Width, r.Height, 1)

                                                If frmUI.aborting Then Exit Sub
                                                frmUI.mvp.moveSectionOutRect(_3DIndex, _3DLayers.BG_ClipLayer, ii, r.X, r.Y, r.Width, r.Height, 1)

                                                If frmUI.aborting Then Exit Sub
                                                frmUI.mvp.moveSectionOutRect(_3DIndex, _3DLayers.BG_BugIntro, ii, r.X, r.Y, r.Width, r.Height, 1)

                                                If frmUI.aborting Then Exit Sub
                                                frmUI.mvp.moveSectionOutRect(_3DIndex, _3DLayers.BG_Bug, ii, r.X, r.Y, r.Width, r.Height, 1)


                                            Else
                                                LOG.AddMSG("ucPlayCntrl->Hide_FGBug->Axmvplay2.getSectionOutRect Returned Invalid size and or position information", True)
                                                Exit Sub
                                            End If
                                        End If
                                        ' Resetting r to zeros keeps one section's rect from
                                        ' carrying into the next read.
                                        r = New System.Drawing.Rectangle
                                    Next
                                End If
                                ii = 0
                                iNumFGSections = 0
                            End If
                            ' stopClip and closeClip on layer 0 run once, after any sections have been moved.
                            If frmUI.aborting Then Exit Sub
                            ' Return values are not checked in this branch, so the sub goes on to
                            ' the intro close even if these calls fail.
                            frmUI.mvp.stopClip(_3DIndex, _3DLayers.CanvasWallpaper)
                            If frmUI.aborting Then Exit Sub
                            frmUI.mvp.closeClip(_3DIndex, _3DLayers.CanvasWallpaper)

                        Else
                            ' Any other first element type gets the same fade, but over 0.25 with
                            ' an InCubic curve, and with no scaler or section work.
                            tmrDraw_FGOverlay.Enabled = False
                            SetLabelText_ThreadSafe(cLblMBtn_Stop_FGBug, "")
                            If sLastUsedFGBugTransition.Trim = "" Then
                                sLastUsedFGBugTransition = "Crossfade"
                            End If
                            If frmUI.aborting Then Exit Sub
                            If Not frmUI.mvp.setNextClipTransition(_3DIndex, _3DLayers.FG_Bug, sLastUsedFGBugTransition, 0.25) Then
                                LOG.AddMSG("ucPLayCntrl->Hide_FGBug->setNextClipTransition 2 returned FALSE", True)
                                Exit Sub
                            End If

                            ' The easing curve is set after the transition and before the bitmap,
                            ' in the same order Hide_BGBug uses.
                            If Not frmUI.mvp.setNextClipEasingCurve(_3DIndex, _3DLayers.FG_Bug, "InCubic", 0, 0, 0) Then
                                LOG.AddMSG("ucPLayCntrl->Hide_FGBug->setNextClipEasingCurve 2 returned FALSE", True)
                                Exit Sub
                            End If


                            Dim biError As Boolean = False
                            Try
                                If frmUI.aborting Then Exit Sub
                                If Not frmUI.mvp.setNextBitmap(_3DIndex, _3DLayers.FG_Bug, IntPtr.Zero.ToInt64) Then
                                    LOG.AddMSG("ucPLayCntrl->Hide_FGBug->setNextBitmap 2 returned FALSE", True)
                                    biError = True
                                End If

                            Catch ex As Exception
                                biError = True
                                If Not ex.Message Is Nothing Then
                                    LOG.AddMSG("usPlayCntrl->Hide_FGBug setNextBitmap 2 Failed " & ex.Message.ToString, True)
                                Else
                                    LOG.AddMSG("usPlayCntrl->Hide_FGBug setNextBitmap 2 Failed", True)
                                End If
                                Dim sMsg As String = "{MSG}"
                                If Not ex Is Nothing Then
                                    If Not ex.Message Is Nothing Then
                                        sMsg = ex.Message
                                    End If
                                End If
                                LOG.AddMSG("ucPLayCntrl->Hide_FGBug-> setNextBitmap 2 Failed  " & sMsg, True)
                            End Try
                            If biError Then Exit Sub

                            Dim ii As Integer = 0
                            ' Performs the same disposal as the first branch, but with the
                            ' Animated_GIF check placed outside the film-strip Try.
                            For ii = 0 To _ForegroundGfxTemplate.GfxElements.Length - 1
                                If Not _ForegroundGfxTemplate.GfxElements(ii) Is Nothing Then
                                    Try
                                        If Not _ForegroundGfxTemplate.GfxElements(ii).ScaledBMP Is Nothing Then
                                            _ForegroundGfxTemplate.GfxElements(ii).ScaledBMP.Dispose()
                                            _ForegroundGfxTemplate.GfxElements(ii).ScaledBMP = Nothing
                                        End If
                                    Catch ex As Exception
                                        Dim sMsg As String = "{MSG}"
                                        If Not ex Is Nothing Then
                                            If Not ex.Message Is Nothing Then
                                                sMsg = ex.Message
                                            End If
                                        End If
                                        LOG.AddMSG("ucPLayCntrl->Hide_FGBug-> ScaledBMP Clear 2 Failed  " & sMsg, True)
                                    End Try


                                    If _ForegroundGfxTemplate.GfxElements(ii).GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF Then
                                        Try
                                            If Not _ForegroundGfxTemplate.GfxElements(ii).Gif_Animatior Is Nothing Then
                                                If Not _ForegroundGfxTemplate.GfxElements(ii).Gif_Animatior.bPNGFramesVertFilmStrip Is Nothing Then
                                                    If Not _ForegroundGfxTemplate.GfxElements(ii).Gif_Animatior.bPNGFramesVertFilmStrip Is Nothing Then
                                                        _ForegroundGfxTemplate.GfxElements(ii).Gif_Animatior.bPNGFramesVertFilmStrip.Dispose()
                                                        _ForegroundGfxTemplate.GfxElements(ii).Gif_Animatior.bPNGFramesVertFilmStrip = Nothing
                                                    End If
                                                End If
                                            End If
                                        Catch ex As Exception
                                            Dim sMsg As String = "{MSG}"
                                            If Not ex Is Nothing Then
                                                If Not ex.Message Is Nothing Then
                                                    sMsg = ex.Message
                                                End If
                                            End If
                                            LOG.AddMSG("ucPLayCntrl->Hide_FGBug-> bPNGFramesVertFilmStrip Clear 2 Failed  " & sMsg, True)
                                        End Try
                                    End If

                                End If
                            Next

                            _ForegroundGfxTemplate.GfxElements = Nothing
                            If frmUI.aborting Then Exit Sub

                            ' Here a failed stop or close ends the sub, so FG_BugIntro stays open
                            ' and the button is not reset.
                            If Not frmUI.mvp.stopClip(_3DIndex, _3DLayers.CanvasWallpaper) Then
                                LOG.AddMSG("ucPLayCntrl->Hide_FGBug-> stopClip 2 Failed", True)
                                Exit Sub
                            End If
                            If frmUI.aborting Then Exit Sub
                            If Not frmUI.mvp.closeClip(_3DIndex, _3DLayers.CanvasWallpaper) Then
                                LOG.AddMSG("ucPLayCntrl->Hide_FGBug-> closeClip 2 Failed", True)
                                Exit Sub
                            End If

                        End If

                    End If

                    ' The intro layer is closed whenever it holds a file name. The thread sleeps
                    ' 500 ms first, and when the call comes from the button handler this freezes
                    ' the UI for that time.
                    If frmUI.mvp.getClipFileName(_3DIndex, _3DLayers.FG_BugIntro).Trim <> "" Then
                        Threading.Thread.Sleep(500)
                        If frmUI.aborting Then Exit Sub
                        frmUI.mvp.closeClip(_3DIndex, _3DLayers.FG_BugIntro)
                    End If

                    ' The playlist was already cleared at the top, so this only has an effect if
                    ' RunningPlaylistMode was set back to True in between.
                    If FG_BugPlaylist.RunningPlaylistMode Then
                        FG_BugPlaylist.RunningPlaylistMode = False
                        tmr_FG_BugPlaylist.Stop()
                        FG_BugPlaylist.PlaylistItems = Nothing
                    End If
                Else
                    Exit Sub
                End If
            Else
                Exit Sub
            End If

            ' These are set directly rather than through SetLabelText_ThreadSafe, and they run
            ' only when no Exit Sub fired above.
            cLblMBtn_Stop_FGBug.ButtonType = cLblMediaButton.MediaButtonType.None
            cLblMBtn_Stop_FGBug.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Stops the background bug's playlist timer, fades BG_Bug to an empty bitmap using the
    ''' last-used transition over 0.25 with an InCubic curve, disposes the template's bitmaps, then
    ''' closes BG_BugIntro. Unlike Hide_FGBug, it has no scaler, section or canvas steps.
    ''' </summary>
    Public Sub Hide_BGBug(Optional bByPassResizeWindow As Boolean = False)

        If Not Locked Then

            If glob_Debug Then
                LOG.AddMSG("[DEBUG] Index:" & _3DIndex.ToString & " uc_PlayCntrl->HideBGBug->frmui.mvp.getClipFileName", False)
            End If
            If frmUI.aborting Then Exit Sub
            ' The file name is not trimmed here, so a name of only spaces counts as a loaded clip,
            ' unlike in Hide_FGBug.
            If String.IsNullOrEmpty(frmUI.mvp.getClipFileName(_3DIndex, _3DLayers.BG_Bug)) Then
                SetLabelText_ThreadSafe(cLblMBtn_Stop_BGBug, "")
                Exit Sub
            End If
            If Not _BackgroundGfxTemplate Is Nothing Then
                If Not _BackgroundGfxTemplate.GfxElements Is Nothing Then
                    ' This Length test also wraps the timer stop. With zero elements the fade is
                    ' skipped and the timer is stopped below only if RunningPlaylistMode is set,
                    ' while the intro close and the button reset still run.
                    If _BackgroundGfxTemplate.GfxElements.Length > 0 Then

                        tmr_BG_BugPlaylist.Interval = 500
                        tmr_BG_BugPlaylist.Stop()

                        If BG_BugPlaylist.RunningPlaylistMode Then
                            BG_BugPlaylist.RunningPlaylistMode = False
                            BG_BugPlaylist.PlaylistItems = Nothing
                        End If

                        ' The label is cleared before the player calls, so it stays blank even if
                        ' a later call fails.
                        SetLabelText_ThreadSafe(cLblMBtn_Stop_BGBug, "")

                        If sLastUsedBGBugTransition.Trim = "" Then
                            sLastUsedBGBugTransition = "Crossfade"
                        End If

                        If frmUI.aborting Then Exit Sub
                        ' The transition, easing curve and bitmap must each succeed in turn; any
                        ' failure ends the sub with the template not yet disposed.
                        If Not frmUI.mvp.setNextClipTransition(_3DIndex, _3DLayers.BG_Bug, sLastUsedBGBugTransition, 0.25) Then
                            LOG.AddMSG("ucPLayCntrl->Hide_BGBug->setNextClipTransition returned FALSE", True)
                            Exit Sub
                        End If

                        If frmUI.aborting Then Exit Sub
                        If Not frmUI.mvp.setNextClipEasingCurve(_3DIndex, _3DLayers.BG_Bug, "InCubic", 0, 0, 0) Then
                            LOG.AddMSG("ucPLayCntrl->Hide_BGBug->setNextClipEasingCurve returned FALSE", True)
                            Exit Sub
                        End If


                        Dim bError As Boolean = False
                        Try
                            If frmUI.aborting Then Exit Sub
                            If Not frmUI.mvp.setNextBitmap(_3DIndex, _3DLayers.BG_Bug, IntPtr.Zero.ToInt64) Then
                                LOG.AddMSG("usPlayCntrl->Hide_BGBug setNextBitmap Failed", True)
                                bError = True
                            End If
                        Catch ex As Exception
                            bError = True
                            Dim sMsg As String = "{MSG}"
                            If Not ex Is Nothing Then
                                If Not ex.Message Is Nothing Then
                                    sMsg = ex.Message
                                End If
                            End If
                            LOG.AddMSG("ucPLayCntrl->Hide_BGBug-> setNextBitmap Failed  " & sMsg, True)
                        End Try
                        If bError Then Exit Sub

                        Dim ii As Integer = 0
                        ' Each disposal runs in its own Try block, so one failing element does not
                        ' stop the loop.
                        For ii = 0 To _BackgroundGfxTemplate.GfxElements.Length - 1
                            If Not _BackgroundGfxTemplate.GfxElements(ii) Is Nothing Then
                                Try
                                    If Not _BackgroundGfxTemplate.GfxElements(ii).ScaledBMP Is Nothing Then
                                        _BackgroundGfxTemplate.GfxElements(ii).ScaledBMP.Dispose()
                                        _BackgroundGfxTemplate.GfxElements(ii).ScaledBMP = Nothing
                                    End If
                                Catch ex As Exception
                                    Dim sMsg As String = "{MSG}"
                                    If Not ex Is Nothing Then
                                        If Not ex.Message Is Nothing Then
                                            sMsg = ex.Message
                                        End If
                                    End If
                                    LOG.AddMSG("ucPLayCntrl->Hide_BGBug-> ScaledBMP Clear Failed  " & sMsg, True)

                                End Try


                                If _BackgroundGfxTemplate.GfxElements(ii).GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF Then
                                    Try
                                        If Not _BackgroundGfxTemplate.GfxElements(ii).Gif_Animatior Is Nothing Then
                                            If Not _BackgroundGfxTemplate.GfxElements(ii).Gif_Animatior.bPNGFramesVertFilmStrip Is Nothing Then
                                                If Not _BackgroundGfxTemplate.GfxElements(ii).Gif_Animatior.bPNGFramesVertFilmStrip Is Nothing Then
                                                    _BackgroundGfxTemplate.GfxElements(ii).Gif_Animatior.bPNGFramesVertFilmStrip.Dispose()
                                                    _BackgroundGfxTemplate.GfxElements(ii).Gif_Animatior.bPNGFramesVertFilmStrip = Nothing
                                                End If
                                            End If
                                        End If
                                    Catch ex As Exception
                                        Dim sMsg As String = "{MSG}"
                                        If Not ex Is Nothing Then
                                            If Not ex.Message Is Nothing Then
                                                sMsg = ex.Message
                                            End If
                                        End If
                                        LOG.AddMSG("ucPLayCntrl->Hide_BGBug-> bPNGFramesVertFilmStrip Clear Failed  " & sMsg, True)
                                    End Try
                                End If

                            End If
                        Next
                        ' Dropping the array makes the next call leave at the Else below without
                        ' calling the player.
                        _BackgroundGfxTemplate.GfxElements = Nothing
                    End If

                    If frmUI.aborting Then Exit Sub
                    ' There is no aborting check between the sleep and the close, so the close
                    ' runs even if aborting was set during the 500 ms pause.
                    If frmUI.mvp.getClipFileName(_3DIndex, _3DLayers.BG_BugIntro).Trim <> "" Then
                        Threading.Thread.Sleep(500)
                        frmUI.mvp.closeClip(_3DIndex, _3DLayers.BG_BugIntro)
                    End If

                    If BG_BugPlaylist.RunningPlaylistMode Then
                        BG_BugPlaylist.RunningPlaylistMode = False
                        tmr_BG_BugPlaylist.Stop()
                        BG_BugPlaylist.PlaylistItems = Nothing
                    End If
                Else
                    Exit Sub
                End If
            Else
                Exit Sub

            End If
            ' This is reached only when both the template and its element array existed on entry
            ' and no player call failed.
            cLblMBtn_Stop_BGBug.Text = ""
            cLblMBtn_Stop_BGBug.ButtonType = cLblMediaButton.MediaButtonType.None
        End If
    End Sub

End Class
