' Draws and removes the bug overlays of one display index, and drives an external scaler for that
' display. Draw_BGOverlay paints the background template into a cached ARGB bitmap and passes its
' pixel pointer to the player's BG_Bug layer, either as the next bitmap or as an in-place update.
' Hide_FGBug takes the foreground bug off FG_Bug through a transition to an empty bitmap and frees
' the template's bitmaps. Unless told not to, it also moves the sections of four layers to match
' FG_ClipLayer, then closes the CanvasWallpaper and FG_BugIntro clips. The two scaler methods
' rebuild the layout's JSON scaler command with a chosen preset and launch ScalerControl.exe with
' it as a single argument.
Imports System.Management
Imports System.ServiceProcess
Imports System.IO.Ports
Imports System.Threading
Imports System.Runtime.InteropServices

Partial Public Class uc_PlayCntrl_2
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Renders the background bug template onto a sign-sized bitmap and pushes it to the BG_Bug
    ''' layer. bBusyDrawingBG is True only while a draw is in progress, and it is cleared on the
    ''' early guard exit as well as at the end.
    ''' </summary>
    Public Sub Draw_BGOverlay()


        ' Nothing can be drawn without a display of positive size and at least one graphic
        ' element, so the method leaves at once and marks itself not busy.
        If Displays Is Nothing OrElse Displays.Length <= 0 OrElse Displays(_3DIndex).Sign_Width <= 0 OrElse Displays(_3DIndex).Sign_Height <= 0 OrElse _BackgroundGfxTemplate Is Nothing OrElse _BackgroundGfxTemplate.GfxElements Is Nothing OrElse _BackgroundGfxTemplate.GfxElements.Length = 0 Then
            bBusyDrawingBG = False
            Exit Sub
        Else
            bBusyDrawingBG = True
        End If

        ' Clip options for BG_Bug are set on each draw, before the bitmap is handed over.
        frmUI.mvp.setClipOptions(_3DIndex, _3DLayers.BG_Bug, True, 0, True, False, False)


        Dim nWidth As Integer = Displays(_3DIndex).Sign_Width
        Dim nHeight As Integer = Displays(_3DIndex).Sign_Height
        'create a BMP to draw to
        If _cachedBGBitmap Is Nothing OrElse _cachedBGBitmap.Width <> nWidth OrElse _cachedBGBitmap.Height <> nHeight Then
            ' The bitmap is kept between calls and replaced only when the sign size changes. A
            ' cached 1280x720 bitmap on a 1920x1080 sign is disposed and recreated, while a
            ' matching one is reused and simply redrawn.
            If _cachedBGBitmap IsNot Nothing Then _cachedBGBitmap.Dispose()
            _cachedBGBitmap = New Bitmap(nWidth, nHeight, Imaging.PixelFormat.Format32bppArgb)
        End If

        ' Set by any failure below; it decides whether the bug still counts as new on the next
        ' call.
        Dim ExceptionOccurred As Boolean = False

        Dim _3DImageBufferPtr As IntPtr = IntPtr.Zero


        Try

            ' Draws the template onto the cached bitmap, then exposes its pixel buffer as a
            ' pointer for the player.
            Draw_FGBG_BMP(_cachedBGBitmap, _3DLayers.BG_Bug)


            GetPointerFromBMP(_3DImageBufferPtr, _cachedBGBitmap)

            ' A zero pointer means no buffer was obtained, which counts as a failure.
            If _3DImageBufferPtr <> IntPtr.Zero Then
                ' A new bug goes in through setNextBitmap, whose False result counts as a failure.
                ' A bug already on screen is refreshed in place with setBitmap.
                If bThisIsANewBGBug Then
                    If Not frmUI.mvp.setNextBitmap(_3DIndex, _3DLayers.BG_Bug, _3DImageBufferPtr.ToInt64) Then ExceptionOccurred = True
                Else
                    frmUI.mvp.setBitmap(_3DIndex, _3DLayers.BG_Bug, _3DImageBufferPtr.ToInt64)
                End If
            Else
                ExceptionOccurred = True
            End If

        Catch ex As Exception
            ExceptionOccurred = True
            If ex.Message IsNot Nothing Then
                If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->Draw_BGOverlay setNextBMP Exception " & ex.Message.ToString, True)
            Else
                If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->Draw_BGOverlay setNextBMP Exception NullMSG", True)
            End If
        End Try

        ' This sits after the Try and the Catch takes every exception, so the pointer from
        ' GetPointerFromBMP reaches CleanupBitmapPointer whether or not drawing failed.
        CleanupBitmapPointer(_3DImageBufferPtr)


        ' The new-bug flag is cleared only after a fully successful hand-over, so a failed first
        ' draw is tried again as a new bug on the next call.
        If ExceptionOccurred = False Then bThisIsANewBGBug = False
        bBusyDrawingBG = False
    End Sub


    ''' <summary>
    ''' Starts ScalerControl.exe with the layout's scaler command switched to a preset. A non-blank
    ''' sPreset wins, so " 5 " gives pset "5"; failing that, the layout's default preset number is
    ''' used. Otherwise pset keeps whatever the stored command held, and if that is blank nothing is
    ''' launched.
    ''' </summary>
    Private Sub SetExternalScalerWindow(ByVal sPreset As String)

        ' Requires a layout for the current display index with a non-blank scaler command; any gap
        ' ends the call without a log entry.
        If _3DIndex < 0 OrElse tmpLOCntnr Is Nothing OrElse tmpLOCntnr.Layouts Is Nothing OrElse tmpLOCntnr.Layouts.Length <= 0 Then Exit Sub
        If tmpLOCntnr.Layouts.Length <= _3DIndex Then Exit Sub
        If tmpLOCntnr.Layouts(_3DIndex) Is Nothing Then Exit Sub
        If tmpLOCntnr.Layouts(_3DIndex).sScalerCom.Trim = "" Then Exit Sub

        ' The executable is looked for in the application's directory, and a separator is added
        ' only when the directory path lacks one.
        Dim sExecPath As String = My.Application.Info.DirectoryPath
        If Not sExecPath.EndsWith(IO.Path.DirectorySeparatorChar) Then
            sExecPath &= IO.Path.DirectorySeparatorChar
        End If
        sExecPath &= "ScalerControl.exe"

        If glob_FileExists(sExecPath) = False Then
            If Not LOG Is Nothing Then
                LOG.AddMSG("Cannot find path to SclaerControl.exe", True)
            End If
            Exit Sub
        End If

        Dim SCInfo As New clsScalerInfo

        ' sScalerCom holds the scaler settings as JSON, which fills SCInfo before the preset is
        ' swapped.
        If glob_JSON_DeserializeObject(tmpLOCntnr.Layouts(_3DIndex).sScalerCom, SCInfo) = False Then
            If Not LOG Is Nothing Then
                LOG.AddMSG("SetScalerWindow: DeserializeObject Failed", True)
            End If
            Exit Sub
        End If
        If Not SCInfo Is Nothing Then
            If sPreset.Trim <> "" Then
                SCInfo.pset = sPreset.Trim
            ElseIf tmpLOCntnr.Layouts(_3DIndex).sScalerDefaultPresetNumber.Trim <> "" Then
                SCInfo.pset = tmpLOCntnr.Layouts(_3DIndex).sScalerDefaultPresetNumber.Trim
            End If
            If SCInfo.pset.Trim <> "" Then
                Dim sNewStartObj As String = ""
                ' After serializing, inner quotes are escaped and the whole text is wrapped in
                ' quotes, so {"a":"b"} is passed as "{\"a\":\"b\"}".
                If glob_JSON_SerializeObject(SCInfo, sNewStartObj, False) Then
                    sNewStartObj = """" & sNewStartObj.Replace("""", "\""") & """"   ' one command-line argument, its quotes kept
                    ' With a debugger attached the scaler's window is shown; otherwise it runs
                    ' hidden.
                    If System.Diagnostics.Debugger.IsAttached Then
                        glob_StartExternalProcess(sExecPath, sNewStartObj, ProcessWindowStyle.Normal)
                    Else
                        glob_StartExternalProcess(sExecPath, sNewStartObj, ProcessWindowStyle.Hidden)
                    End If
                Else
                    If Not LOG Is Nothing Then
                        LOG.AddMSG("SetScalerWindow: SerializeObject Failed", True)
                    End If
                End If

            End If

        End If


    End Sub


    ''' <summary>
    ''' Runs only when ExternalScalerPreset is non-blank and the layout carries both a scaler
    ''' command and a default preset number. Unlike SetExternalScalerWindow, a missing
    ''' ScalerControl.exe ends the call without a log entry.
    ''' </summary>
    Public Sub ReturnExternalScalerToDefaultPreset()
        'grab the scaler default preset number, deserialize the data into a new object, replace the preset, then re-serialize the processstart object and pass it along. 

        If ExternalScalerPreset.Trim = "" Then Exit Sub
        If _3DIndex < 0 OrElse tmpLOCntnr Is Nothing OrElse tmpLOCntnr.Layouts Is Nothing OrElse tmpLOCntnr.Layouts.Length <= 0 Then Exit Sub
        If tmpLOCntnr.Layouts.Length <= _3DIndex Then Exit Sub
        If tmpLOCntnr.Layouts(_3DIndex) Is Nothing Then Exit Sub
        If tmpLOCntnr.Layouts(_3DIndex).sScalerCom.Trim = "" Then Exit Sub
        If tmpLOCntnr.Layouts(_3DIndex).sScalerDefaultPresetNumber.Trim = "" Then Exit Sub

        Dim sExecPath As String = My.Application.Info.DirectoryPath
        If Not sExecPath.EndsWith(IO.Path.DirectorySeparatorChar) Then sExecPath &= IO.Path.DirectorySeparatorChar
        sExecPath &= "ScalerControl.exe"

        If glob_FileExists(sExecPath) = False Then
            Exit Sub
        End If

        Dim SCInfo As New clsScalerInfo

        If glob_JSON_DeserializeObject(tmpLOCntnr.Layouts(_3DIndex).sScalerCom, SCInfo) = False Then
            If Not LOG Is Nothing Then
                LOG.AddMSG("ReturnExternalScalerToDefaultPreset: DeserializeObject Failed", True)
            End If
            Exit Sub
        End If

        If Not SCInfo Is Nothing Then
            ' The default preset always replaces whatever preset the stored command held.
            SCInfo.pset = tmpLOCntnr.Layouts(_3DIndex).sScalerDefaultPresetNumber.Trim
            Dim sNewStartObj As String = ""
            If glob_JSON_SerializeObject(SCInfo, sNewStartObj, False) Then
                sNewStartObj = """" & sNewStartObj.Replace("""", "\""") & """"   ' one command-line argument, its quotes kept
                If System.Diagnostics.Debugger.IsAttached Then
                    glob_StartExternalProcess(sExecPath, sNewStartObj, ProcessWindowStyle.Normal)
                Else
                    glob_StartExternalProcess(sExecPath, sNewStartObj, ProcessWindowStyle.Hidden)
                End If
            Else
                If Not LOG Is Nothing Then
                    LOG.AddMSG("ReturnExternalScalerToDefaultPreset: SerializeObject Failed", True)
                End If
            End If

        End If


    End Sub

    ''' <summary>
    ''' The stop button is disabled while Hide_FGBug runs and enabled again once it returns,
    ''' whichever path it took.
    ''' </summary>
    Private Sub cLblMBtn_Stop_FGBug_MouseUp(sender As Object, e As MouseEventArgs) Handles cLblMBtn_Stop_FGBug.MouseUp
        cLblMBtn_Stop_FGBug.Enabled = False
        Hide_FGBug(False)
        cLblMBtn_Stop_FGBug.Enabled = True
    End Sub

    ''' <summary>
    ''' Same pattern for the background bug, through Hide_BGBug.
    ''' </summary>
    Private Sub cLblMBtn_Stop_BGBug_MouseUp(sender As Object, e As MouseEventArgs) Handles cLblMBtn_Stop_BGBug.MouseUp
        cLblMBtn_Stop_BGBug.Enabled = False
        Hide_BGBug(False)
        cLblMBtn_Stop_BGBug.Enabled = True


    End Sub

    ''' <summary>
    ''' Takes the foreground bug off the output. It does nothing while Locked or during abort, and
    ''' when no clip is loaded on FG_Bug it only clears the button label. bByPassResizeWindow skips
    ''' the section realignment. A refused transition or bitmap call ends the method early, leaving
    ''' the button's type and text as they were.
    ''' </summary>
    Public Sub Hide_FGBug(Optional ByVal bByPassResizeWindow As Boolean = False)

        If Locked Then Exit Sub

        If frmUI.aborting Then Exit Sub

        ' A blank file name on FG_Bug means no foreground bug is loaded.
        If Not String.IsNullOrEmpty(frmUI.mvp.getClipFileName(_3DIndex, _3DLayers.FG_Bug).Trim) Then

            If _ForegroundGfxTemplate Is Nothing Then Exit Sub
            ' The template name is blanked first, so it stays blank even if a later step exits.
            If _ForegroundGfxTemplate.TemplateName IsNot Nothing Then
                _ForegroundGfxTemplate.TemplateName = String.Empty
            End If

            If _ForegroundGfxTemplate.GfxElements Is Nothing Then Exit Sub
            ' Playlist timing and playlist mode are shut off before the layer is emptied.
            _PlayListCountdown_FGBug.Stop()

            If FG_BugPlaylist.RunningPlaylistMode Then
                FG_BugPlaylist.RunningPlaylistMode = False
                FG_BugPlaylist.PlaylistItems = Nothing
            End If

            ' An empty element array skips both removal paths and goes straight to closing
            ' FG_BugIntro.
            If _ForegroundGfxTemplate.GfxElements.Length > 0 Then

                ' The first element's type picks the removal path. A live window or background
                ' video layer also resets the external scaler, realigns sections and uses a 0.3
                ' transition. Any other type uses a 0.25 transition with an InCubic easing curve.
                If _ForegroundGfxTemplate.GfxElements(0).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Or _ForegroundGfxTemplate.GfxElements(0).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Then


                    ' The scaler is sent back to its default only if a preset is recorded in
                    ' ExternalScalerPreset.
                    If ExternalScalerPreset.Trim <> "" Then
                        ReturnExternalScalerToDefaultPreset()
                    End If
                    tmrDraw_FGOverlay.Enabled = False
                    SetLabelText_ThreadSafe(cLblMBtn_Stop_FGBug, "")
                    ' A blank remembered transition falls back to Crossfade, and the field keeps
                    ' that value for later calls.
                    If sLastUsedFGBugTransition.Trim = "" Then sLastUsedFGBugTransition = "Crossfade"

                    Dim ExceptionOccurred As Boolean = False
                    Try
                        If frmUI.aborting Then Exit Sub

                        If Not frmUI.mvp.setNextClipTransition(_3DIndex, _3DLayers.FG_Bug, sLastUsedFGBugTransition, 0.3) Then
                            If LOG IsNot Nothing Then LOG.AddMSG("ucPLayCntrl->Hide_FGBug->setNextClipTransition returned FALSE", True)
                            ExceptionOccurred = True
                        End If

                        If frmUI.aborting Then Exit Sub

                        ' The next bitmap is given as a zero pointer, using the transition set
                        ' just above.
                        If Not frmUI.mvp.setNextBitmap(_3DIndex, _3DLayers.FG_Bug, IntPtr.Zero.ToInt64) Then
                            If LOG IsNot Nothing Then LOG.AddMSG("ucPLayCntrl->Hide_FGBug->setNextBitmap returned FALSE", True)
                            ExceptionOccurred = True
                        End If


                    Catch ex As Exception
                        If ex.Message IsNot Nothing Then
                            If LOG IsNot Nothing Then LOG.AddMSG("usPlayCntrl->Hide_FGBug setNextBitmap Failed " & ex.Message.ToString, True)
                        Else
                            If LOG IsNot Nothing Then LOG.AddMSG("usPlayCntrl->Hide_FGBug setNextBitmap Failed", True)
                        End If
                        ExceptionOccurred = True
                    End Try

                    ' On any failure the method stops here, before the elements are released, so
                    ' the template and its bitmaps stay in place.
                    If ExceptionOccurred Then Exit Sub


                    'release elements
                    Dim i As Integer = 0
                    ' Each element's scaled bitmap, and for animated GIFs its film-strip bitmap,
                    ' is disposed and dropped. A failing Dispose is logged and the loop carries on
                    ' with the next element.
                    For i = 0 To _ForegroundGfxTemplate.GfxElements.Length - 1
                        If _ForegroundGfxTemplate.GfxElements(i) IsNot Nothing Then
                            If _ForegroundGfxTemplate.GfxElements(i).ScaledBMP IsNot Nothing Then
                                Try
                                    _ForegroundGfxTemplate.GfxElements(i).ScaledBMP.Dispose()
                                    _ForegroundGfxTemplate.GfxElements(i).ScaledBMP = Nothing
                                Catch ex As Exception
                                    Dim _ExceptionMSG As String = "{MSG}"
                                    If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then _ExceptionMSG = ex.Message
                                    If LOG IsNot Nothing Then LOG.AddMSG("ucPLayCntrl->Hide_FGBug->Error clearing ScaledBMP " & _ExceptionMSG, True)
                                End Try
                            End If
                            If _ForegroundGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF Then
                                If _ForegroundGfxTemplate.GfxElements(i).Gif_Animatior IsNot Nothing AndAlso _ForegroundGfxTemplate.GfxElements(i).Gif_Animatior.bPNGFramesVertFilmStrip IsNot Nothing Then
                                    Try
                                        If _ForegroundGfxTemplate.GfxElements(i).Gif_Animatior.bPNGFramesVertFilmStrip IsNot Nothing Then
                                            _ForegroundGfxTemplate.GfxElements(i).Gif_Animatior.bPNGFramesVertFilmStrip.Dispose()
                                            _ForegroundGfxTemplate.GfxElements(i).Gif_Animatior.bPNGFramesVertFilmStrip = Nothing
                                        End If
                                    Catch ex As Exception
                                        Dim _ExceptionMSG As String = "{MSG}"
                                        If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then _ExceptionMSG = ex.Message
                                        If LOG IsNot Nothing Then LOG.AddMSG("ucPLayCntrl->Hide_FGBug->Error clearing bPNGFramesVertFilmStrip " & _ExceptionMSG, True)
                                    End Try
                                End If

                            End If
                        End If
                    Next
                    ' With GfxElements set to Nothing, a later call that still finds a clip on
                    ' FG_Bug leaves at the GfxElements check above.
                    _ForegroundGfxTemplate.GfxElements = Nothing

                    If frmUI.aborting Then Exit Sub

                    ' Layer 7's section rectangles are read back, and the same sections on layers
                    ' 1 to 4 are moved to them. With no sections there is nothing to realign.
                    Dim SectionCount As Short = frmUI.mvp.getNumSections(_3DIndex, _3DLayers.FG_ClipLayer)


                    ' bByPassResizeWindow skips the realignment entirely; with zero sections the
                    ' loop body never runs.
                    If bByPassResizeWindow = False Then
                        Dim m As Integer
                        Dim CurrentRect As Drawing.Rectangle
                        ' For each section m, FG_ClipLayer's output rectangle is read and applied
                        ' to four layers. The easing curves are set before the moves of duration
                        ' 1.0 that use them.
                        For m = 0 To SectionCount - 1

                            If glob_Debug AndAlso LOG IsNot Nothing Then LOG.AddMSG("[DEBUG] Index: " & _3DIndex.ToString & " uc_PlayCntrl->Hide_FGBug->frmui.mvp.getSectionOutRect", False)
                            If frmUI.aborting Then Exit Sub
                            ' A failed read ends the whole method, so the CanvasWallpaper stop and
                            ' close below do not run.
                            If Not frmUI.mvp.getSectionOutRect(_3DIndex, _3DLayers.FG_ClipLayer, CShort(m), CurrentRect.X, CurrentRect.Y,
                                                               CurrentRect.Width, CurrentRect.Height) Then
                                If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->getSectionOutRect Failed", True)
                                Exit Sub
                            End If
                            ' Only a rectangle at non-negative X and Y with positive size is used.
                            ' X=0, Y=0 at 1920 by 1080 passes, while a zero width or a negative X
                            ' logs and ends the method.
                            If CurrentRect.X >= 0 And CurrentRect.Y >= 0 And CurrentRect.Height > 0 And CurrentRect.Width > 0 Then


                                If frmUI.aborting Then Exit Sub
                                frmUI.mvp.setSectionEasingCurve(_3DIndex, _3DLayers.LIVE, CShort(m), "InCubic", 1.0, 1.0, 0.0)

                                If frmUI.aborting Then Exit Sub
                                frmUI.mvp.setSectionEasingCurve(_3DIndex, _3DLayers.BG_ClipLayer, CShort(m), "InCubic", 1.0, 1.0, 0.0)

                                If frmUI.aborting Then Exit Sub
                                frmUI.mvp.setSectionEasingCurve(_3DIndex, _3DLayers.BG_BugIntro, CShort(m), "InCubic", 1.0, 1.0, 0.0)

                                If frmUI.aborting Then Exit Sub
                                frmUI.mvp.setSectionEasingCurve(_3DIndex, _3DLayers.BG_Bug, CShort(m), "InCubic", 1.0, 1.0, 0.0)

                                If frmUI.aborting Then Exit Sub
                                frmUI.mvp.moveSectionOutRect(_3DIndex, _3DLayers.LIVE, CShort(m), CurrentRect.X, CurrentRect.Y, CurrentRect.Width, CurrentRect.Height, 1.0)

                                If frmUI.aborting Then Exit Sub
                                frmUI.mvp.moveSectionOutRect(_3DIndex, _3DLayers.BG_ClipLayer, CShort(m), CurrentRect.X, CurrentRect.Y, CurrentRect.Width, CurrentRect.Height, 1.0)

                                If frmUI.aborting Then Exit Sub
                                frmUI.mvp.moveSectionOutRect(_3DIndex, _3DLayers.BG_BugIntro, CShort(m), CurrentRect.X, CurrentRect.Y, CurrentRect.Width, CurrentRect.Height, 1.0)

                                If frmUI.aborting Then Exit Sub
                                frmUI.mvp.moveSectionOutRect(_3DIndex, _3DLayers.BG_Bug, CShort(m), CurrentRect.X, CurrentRect.Y, CurrentRect.Width, CurrentRect.Height, 1.0)
                            Else
                                If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->Hide_FGBug->Axmvplay2.getSectionOutRect Returned Invalid size and or position information", True)
                                Exit Sub
                            End If
                            ' Resets the rectangle to all zeros before the next section is read.
                            CurrentRect = Nothing
                        Next
                    End If

                    If frmUI.aborting Then Exit Sub
                    ' This stop and close of clip 0 runs once, after any sections have been
                    ' realigned.
                    frmUI.mvp.stopClip(_3DIndex, _3DLayers.CanvasWallpaper)
                    If frmUI.aborting Then Exit Sub
                    frmUI.mvp.closeClip(_3DIndex, _3DLayers.CanvasWallpaper)

                Else

                    ' Other element types get the same preparation as above, but the scaler is
                    ' left alone and no sections are moved.
                    tmrDraw_FGOverlay.Enabled = False
                    SetLabelText_ThreadSafe(cLblMBtn_Stop_FGBug, "")
                    If sLastUsedFGBugTransition.Trim = "" Then sLastUsedFGBugTransition = "Crossfade"


                    If frmUI.aborting Then Exit Sub
                    ' Unlike the first path, a refused transition or easing curve ends the method
                    ' before the bitmap is changed.
                    If Not frmUI.mvp.setNextClipTransition(_3DIndex, _3DLayers.FG_Bug, sLastUsedFGBugTransition, 0.25) Then
                        If LOG IsNot Nothing Then LOG.AddMSG("ucPLayCntrl->Hide_FGBug->setNextClipTransition 2 returned FALSE", True)
                        Exit Sub
                    End If
                    If Not frmUI.mvp.setNextClipEasingCurve(_3DIndex, _3DLayers.FG_Bug, "InCubic", 0.0, 0.0, 0.0) Then
                        If LOG IsNot Nothing Then LOG.AddMSG("ucPLayCntrl->Hide_FGBug->setNextClipEasingCurve 2 returned FALSE", True)
                        Exit Sub
                    End If

                    Dim ExceptionOccurred As Boolean = False
                    Try
                        If frmUI.aborting Then Exit Sub

                        If Not frmUI.mvp.setNextBitmap(_3DIndex, _3DLayers.FG_Bug, IntPtr.Zero.ToInt64) Then
                            If LOG IsNot Nothing Then LOG.AddMSG("ucPLayCntrl->Hide_FGBug->setNextBitmap 2 returned FALSE", True)
                            ExceptionOccurred = True
                        End If


                    Catch ex As Exception
                        ExceptionOccurred = True
                        If ex.Message IsNot Nothing Then
                            If LOG IsNot Nothing Then LOG.AddMSG("usPlayCntrl->Hide_FGBug setNextBitmap 2 Failed " & ex.Message.ToString, True)
                        Else
                            If LOG IsNot Nothing Then LOG.AddMSG("usPlayCntrl->Hide_FGBug setNextBitmap 2 Failed", True)
                        End If
                        Dim _ExceptionMSG As String = "{MSG}"
                        If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then _ExceptionMSG = ex.Message
                        If LOG IsNot Nothing Then LOG.AddMSG("ucPLayCntrl->Hide_FGBug-> setNextBitmap 2 Failed  " & _ExceptionMSG, True)

                    End Try

                    ' As in the first path, elements are released only after the empty bitmap was
                    ' accepted.
                    If ExceptionOccurred Then Exit Sub


                    'release elements
                    Dim i As Integer = 0
                    For i = 0 To _ForegroundGfxTemplate.GfxElements.Length - 1
                        If _ForegroundGfxTemplate.GfxElements(i) IsNot Nothing Then
                            Try
                                If _ForegroundGfxTemplate.GfxElements(i).ScaledBMP IsNot Nothing Then
                                    _ForegroundGfxTemplate.GfxElements(i).ScaledBMP.Dispose()
                                    _ForegroundGfxTemplate.GfxElements(i).ScaledBMP = Nothing
                                End If
                            Catch ex As Exception
                                Dim _ExceptionMSG As String = "{MSG}"
                                If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then _ExceptionMSG = ex.Message
                                If LOG IsNot Nothing Then LOG.AddMSG("ucPLayCntrl->Hide_FGBug-> ScaledBMP Clear 2 Failed  " & _ExceptionMSG, True)
                            End Try
                            If _ForegroundGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF Then
                                Try
                                    If _ForegroundGfxTemplate.GfxElements(i).Gif_Animatior IsNot Nothing Then
                                        If _ForegroundGfxTemplate.GfxElements(i).Gif_Animatior.bPNGFramesVertFilmStrip IsNot Nothing Then
                                            If _ForegroundGfxTemplate.GfxElements(i).Gif_Animatior.bPNGFramesVertFilmStrip IsNot Nothing Then
                                                _ForegroundGfxTemplate.GfxElements(i).Gif_Animatior.bPNGFramesVertFilmStrip.Dispose()
                                                _ForegroundGfxTemplate.GfxElements(i).Gif_Animatior.bPNGFramesVertFilmStrip = Nothing
                                            End If
                                        End If
                                    End If
                                Catch ex As Exception
                                    Dim _ExceptionMSG As String = "{MSG}"
                                    If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then _ExceptionMSG = ex.Message
                                    If LOG IsNot Nothing Then LOG.AddMSG("ucPLayCntrl->Hide_FGBug-> bPNGFramesVertFilmStrip Clear 2 Failed  " & _ExceptionMSG, True)
                                End Try
                            End If
                        End If
                    Next
                    _ForegroundGfxTemplate.GfxElements = Nothing

                    If frmUI.aborting Then Exit Sub
                    ' Here the stopClip and closeClip results are checked, and a refusal ends the
                    ' method before FG_BugIntro is closed and the button reset.
                    If Not frmUI.mvp.stopClip(_3DIndex, _3DLayers.CanvasWallpaper) Then
                        If LOG IsNot Nothing Then LOG.AddMSG("ucPLayCntrl->Hide_FGBug-> stopClip 2 Failed", True)
                        Exit Sub
                    End If
                    If frmUI.aborting Then Exit Sub
                    If Not frmUI.mvp.closeClip(_3DIndex, _3DLayers.CanvasWallpaper) Then
                        If LOG IsNot Nothing Then LOG.AddMSG("ucPLayCntrl->Hide_FGBug-> closeClip 2 Failed", True)
                        Exit Sub
                    End If


                End If
            End If

            ' Any clip on FG_BugIntro is closed too, on both element paths and for an empty
            ' element array.
            If frmUI.mvp.getClipFileName(_3DIndex, _3DLayers.FG_BugIntro).Trim <> "" Then
                If frmUI.aborting Then Exit Sub
                frmUI.mvp.closeClip(_3DIndex, _3DLayers.FG_BugIntro)
            End If


            ' Playlist state is cleared once more before the button is reset.
            If FG_BugPlaylist.RunningPlaylistMode Then
                FG_BugPlaylist.RunningPlaylistMode = False
                _PlayListCountdown_FGBug.Stop()
                FG_BugPlaylist.PlaylistItems = Nothing
            End If

        Else
            ' With nothing on FG_Bug only the stop label is cleared, and the button type is kept.
            SetLabelText_ThreadSafe(cLblMBtn_Stop_FGBug, "")
            Exit Sub
        End If


        ' Reached only when no step above exited early; the stop button then shows no media button
        ' type and no text.
        cLblMBtn_Stop_FGBug.ButtonType = cLblMediaButton.MediaButtonType.None
        cLblMBtn_Stop_FGBug.Text = ""

    End Sub

End Class
