' Renders the foreground and background overlay templates into bitmaps, hands them to the
' frmUI.mvp player on the FG_Bug and BG_Bug layers, and later takes the foreground one down again.
' Draw_FGOverlay and Draw_BGOverlay render only when a template is new or holds changing element
' types, turn the bitmap into an unmanaged handle with GetPointerFromBMP, pass it as Int64 to
' setNextBitmap (new template) or setBitmap (refresh), then delete the handle and dispose the
' bitmap. The scaler methods read the layout's sScalerCom JSON into clsScalerInfo, set its pset
' and launch ScalerControl.exe with the re-serialized JSON. Hide_FGBug queues an empty bitmap with
' a transition, frees element bitmaps, clears the element array and closes the wallpaper and intro
' layers, checking frmUI.aborting() between player calls.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Partial Public Class uc_PlayCntrl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' bBusyDrawingFG is True while this runs and is reset on each return path shown here. The
    ''' three guards leave the layer untouched when there is no template, no element array or an
    ''' empty one.
    ''' </summary>
    Public Sub Draw_FGOverlay()
        bBusyDrawingFG = True
        If _ForegroundGfxTemplate Is Nothing Then
            bBusyDrawingFG = False
            Exit Sub
        End If
        If _ForegroundGfxTemplate.GfxElements Is Nothing Then
            bBusyDrawingFG = False
            Exit Sub
        End If
        If _ForegroundGfxTemplate.GfxElements.Length = 0 Then
            bBusyDrawingFG = False
            Exit Sub
        End If

        ' Work happens only for a newly assigned template or one with at least one element whose
        ' content can change. Example: a template of static elements with bThisIsANewFGBug False
        ' does nothing beyond toggling the busy flag, so the bitmap already on the layer stays.
        If (bThisIsANewFGBug = True) OrElse (TemplateHasDynamicVariables(_ForegroundGfxTemplate) = True) Then

            ' Clip options for FG_Bug are applied on every render here, new or refresh; the
            ' background path applies them only for a new template.
            frmUI.mvp.setClipOptions(_3DIndex, _3DLayers.FG_Bug, True, 0, True, False, False)
            Dim sbmp As System.Drawing.Bitmap = Nothing

            ' sbmp starts as Nothing and is passed by reference, so the drawing routine supplies
            ' the bitmap that is sent below.
            Draw_FG_BMP(sbmp)
            Dim aptr As IntPtr = IntPtr.Zero
            ' On failure to get a handle the bitmap is freed and nothing reaches the player;
            ' bThisIsANewFGBug stays set, so a later call tries again.
            If GetPointerFromBMP(aptr, sbmp) = False Then
                If sbmp IsNot Nothing Then sbmp.Dispose()
                bBusyDrawingFG = False
                Exit Sub
            End If
            Dim bErr As Boolean = False
            Try
                ' Checked after the handle exists, so the abort path must delete the handle and
                ' dispose the bitmap itself before returning.
                If (frmUI.aborting()) Then
                    If aptr <> IntPtr.Zero Then DeleteObject(aptr)
                    If sbmp IsNot Nothing Then sbmp.Dispose()
                    bBusyDrawingFG = False
                    Return
                End If
                ' A new template goes in through setNextBitmap, which Hide_FGBug pairs with a clip
                ' transition; a refresh of dynamic content swaps the bitmap in place with
                ' setBitmap.
                If (bThisIsANewFGBug = True) Then
                    frmUI.mvp.setNextBitmap(_3DIndex, _3DLayers.FG_Bug, aptr.ToInt64)
                Else
                    frmUI.mvp.setBitmap(_3DIndex, _3DLayers.FG_Bug, aptr.ToInt64)
                End If
            Catch ex As Exception
                ' Setting bErr keeps bThisIsANewFGBug True below, so the next call again uses
                ' setNextBitmap rather than setBitmap.
                bErr = True
                If (Not ex.Message Is Nothing) Then
                    LOG.AddMSG("ucPlayCntrl->Draw_FGOverlay setNextBMP Exception " & ex.Message.ToString, True)
                Else
                    LOG.AddMSG("ucPlayCntrl->Draw_FGOverlay setNextBMP Exception NullMSG", True)
                End If

            End Try
            ' The handle is released with DeleteObject after the player call, on success and on
            ' error alike; Sleep(0) yields the rest of the time slice first.
            If aptr <> IntPtr.Zero Then
                Threading.Thread.Sleep(0)
                DeleteObject(aptr)
            End If

            sbmp.Dispose()
            sbmp = Nothing
            ' Clearing the flag only on success means later calls render only when the template
            ' has dynamic elements and use setBitmap.
            If bErr = False Then bThisIsANewFGBug = False
        End If
        bBusyDrawingFG = False
    End Sub

    ''' <summary>
    ''' Returns True at the first element whose type is one of the eleven listed types; Nothing
    ''' template, Nothing array or zero elements give False.
    ''' </summary>
    Private Function TemplateHasDynamicVariables(ByVal tmp As clsGFXTemplate) As Boolean
        If tmp Is Nothing Then Return False


        If tmp.GfxElements Is Nothing Then Return False

        If tmp.GfxElements.Length > 0 Then
            Dim l As Integer = 0
            For l = 0 To tmp.GfxElements.Length - 1
                ' Or evaluates all eleven comparisons for each element; the result is the same as
                ' with OrElse, only without short-circuiting.
                If tmp.GfxElements(l).GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF Or tmp.GfxElements(l).GraphicObjType = clsGFXElement.ObjTypes.DynamicImg Or tmp.GfxElements(l).GraphicObjType = clsGFXElement.ObjTypes.DynamicObj Or tmp.GfxElements(l).GraphicObjType = clsGFXElement.ObjTypes.RTD1 Or tmp.GfxElements(l).GraphicObjType = clsGFXElement.ObjTypes.RTD2 Or tmp.GfxElements(l).GraphicObjType = clsGFXElement.ObjTypes.StatCrew_Headshot_Guest Or tmp.GfxElements(l).GraphicObjType = clsGFXElement.ObjTypes.StatCrew_Headshot_Home Or tmp.GfxElements(l).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or tmp.GfxElements(l).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or tmp.GfxElements(l).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Or tmp.GfxElements(l).GraphicObjType = clsGFXElement.ObjTypes.WebVariable Then
                    Return True
                End If

            Next
            Return False

        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Layer code 4 selects the background template and 6 the foreground one; any other code
    ''' returns False. Example: HasVariables_ByType(6, WebVariable) is True when any foreground
    ''' element has that type.
    ''' </summary>
    Public Function HasVariables_ByType(ByVal Layer As Short, ByVal ObjType As clsGFXElement.ObjTypes) As Boolean
        Dim tmp As clsGFXTemplate
        If Layer = 4 Then
            tmp = _BackgroundGfxTemplate
        ElseIf Layer = 6 Then
            tmp = _ForegroundGfxTemplate
        Else
            Return False
        End If
        If tmp Is Nothing Then Return False


        If tmp.GfxElements Is Nothing Then Return False

        If tmp.GfxElements.Length > 0 Then
            Dim l As Integer = 0
            For l = 0 To tmp.GfxElements.Length - 1
                If tmp.GfxElements(l).GraphicObjType = ObjType Then
                    Return True
                End If

            Next
            Return False

        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Fills BMP with the background template: creates the bitmap when it arrives as Nothing, wraps
    ''' it in a Graphics via CreateGFX_BMP, and lets each element draw itself. If either helper
    ''' fails it clears bBusyDrawingBG and returns, and the caller goes on to GetPointerFromBMP with
    ''' whatever BMP holds.
    ''' </summary>
    Private Sub Draw_BG_BMP(ByRef BMP As System.Drawing.Bitmap)


        If BMP Is Nothing Then
            If CreateOverlayBMP(BMP) = False Then
                bBusyDrawingBG = False
                Return
            End If
        End If


        Dim g As Graphics = Nothing

        If CreateGFX_BMP(BMP, g) = False Then
            bBusyDrawingBG = False
            Return
        End If


        For Each gfx In _BackgroundGfxTemplate.GfxElements
            ' Exceptions from one element are swallowed, so a failing element is skipped and the
            ' remaining elements still draw.
            Try
                gfx.GraphicObj_GoDraw(g, True, 0, 0, 100, False, True, "")

            Catch ex As Exception

            End Try
        Next
        ' Only the Graphics is disposed here; the bitmap stays owned by Draw_BGOverlay, which
        ' disposes it after sending.
        If Not g Is Nothing Then
            Try
                g.Dispose()
                g = Nothing
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Follows the same flow as Draw_FGOverlay for the BG_Bug layer, with an abort check before any
    ''' rendering, clip options set only for a new template, and a guarded dispose at the end.
    ''' </summary>
    Public Sub Draw_BGOverlay()
        bBusyDrawingBG = True

        If _BackgroundGfxTemplate Is Nothing Then
            bBusyDrawingBG = False
            Exit Sub
        End If
        If _BackgroundGfxTemplate.GfxElements Is Nothing Then
            bBusyDrawingBG = False
            Exit Sub
        End If
        If _BackgroundGfxTemplate.GfxElements.Length = 0 Then
            bBusyDrawingBG = False
            Exit Sub
        End If
        ' Same gate as the foreground: render only for a new background template or one with
        ' dynamic element types.
        If (bThisIsANewBGBug = True) OrElse (TemplateHasDynamicVariables(_BackgroundGfxTemplate) = True) Then

            ' Returning here, before anything is allocated, needs no cleanup beyond the busy flag.
            If frmUI.aborting() Then bBusyDrawingBG = False : Exit Sub

            If bThisIsANewBGBug = True Then
                frmUI.mvp.setClipOptions(_3DIndex, _3DLayers.BG_Bug, True, 0, True, False, False)
            End If

            Dim sbmp As System.Drawing.Bitmap = Nothing
            Draw_BG_BMP(sbmp)

            Dim aptr As IntPtr = IntPtr.Zero
            ' A failed handle conversion frees the bitmap and exits with bThisIsANewBGBug still
            ' set, so the next call retries as a new template.
            If GetPointerFromBMP(aptr, sbmp) = False Then
                If sbmp IsNot Nothing Then sbmp.Dispose()
                bBusyDrawingBG = False
                Exit Sub
            End If


            Dim bErr As Boolean = False

            Try
                If (frmUI.aborting()) Then
                    If aptr <> IntPtr.Zero Then DeleteObject(aptr)
                    If sbmp IsNot Nothing Then sbmp.Dispose()
                    bBusyDrawingBG = False
                    Return
                End If
                ' New template uses setNextBitmap; a dynamic refresh replaces the bitmap with
                ' setBitmap.
                If (bThisIsANewBGBug = True) Then
                    frmUI.mvp.setNextBitmap(_3DIndex, _3DLayers.BG_Bug, aptr.ToInt64)
                Else
                    frmUI.mvp.setBitmap(_3DIndex, _3DLayers.BG_Bug, aptr.ToInt64)
                End If
            Catch ex As Exception
                bErr = True
                If (Not ex.Message Is Nothing) Then
                    LOG.AddMSG("ucPlayCntrl->Draw_BGOverlay setNextBMP Exception " & ex.Message.ToString, True)
                Else
                    LOG.AddMSG("ucPlayCntrl->Draw_BGOverlay setNextBMP Exception NullMSG", True)
                End If
            End Try
            ' The GDI handle is deleted after the player call whether or not it threw.
            If aptr <> IntPtr.Zero Then
                Threading.Thread.Sleep(0)
                DeleteObject(aptr)
            End If
            ' Disposal is wrapped so a failure here cannot skip resetting the new flag and the
            ' busy flag below.
            If sbmp Is Nothing = False Then

                Try
                    sbmp.Dispose()
                    sbmp = Nothing
                Catch ex As Exception

                End Try
            End If
            ' Only a successful hand-off marks the background template as no longer new.
            If bErr = False Then bThisIsANewBGBug = False
        End If
        bBusyDrawingBG = False
    End Sub

    ''' <summary>
    ''' Sends a preset to the external scaler program for this layout. The guard needs a
    ''' non-negative _3DIndex inside the Layouts array, a layout at that index and non-blank
    ''' sScalerCom; otherwise nothing happens and nothing is logged.
    ''' </summary>
    Private Sub SetExternalScalerWindow(ByVal sPreset As String)
        If _3DIndex >= 0 AndAlso tmpLOCntnr IsNot Nothing AndAlso tmpLOCntnr.Layouts IsNot Nothing AndAlso tmpLOCntnr.Layouts.Length > 0 AndAlso tmpLOCntnr.Layouts.Length > _3DIndex AndAlso tmpLOCntnr.Layouts(_3DIndex) IsNot Nothing AndAlso tmpLOCntnr.Layouts(_3DIndex).sScalerCom.Trim <> "" Then
            Dim EXEPath As String = My.Application.Info.DirectoryPath
            ' Ensures a separator before the file name, so both "C:\App" and "C:\App\" give the
            ' same full path.
            If Not EXEPath.EndsWith("\") Then EXEPath &= "\"
            EXEPath &= "ScalerControl.exe"
            If IO.File.Exists(EXEPath) = True Then
                Dim ti As New clsScalerInfo
                Dim sjson As String = modGlobals.tmpLOCntnr.Layouts(_3DIndex).sScalerCom
                ' tmp starts as the new clsScalerInfo and receives the deserialized result by
                ' reference; a failed parse or Nothing result ends the method silently.
                Dim tmp As Object = ti
                If glob_JSON_DeserializeObject(sjson, tmp) = True AndAlso tmp IsNot Nothing Then
                    ti = tmp


                    ' Preset precedence is the trimmed argument, then the layout's default preset,
                    ' then whatever pset came from the JSON. Example: sPreset "  3 " sets pset to
                    ' "3" even when a default exists.
                    If sPreset.Trim <> "" Then
                        ti.pset = sPreset.Trim
                    ElseIf modGlobals.tmpLOCntnr.Layouts(_3DIndex).sScalerDefaultPresetNumber.Trim <> "" Then
                        ti.pset = modGlobals.tmpLOCntnr.Layouts(_3DIndex).sScalerDefaultPresetNumber.Trim
                    End If
                    ' With no preset from any source, the scaler program is not started.
                    If ti.pset.Trim = "" Then Exit Sub

                    Dim objstr As String = ""
                    ' The serialized clsScalerInfo is passed as the process argument string; a
                    ' serialization failure skips the launch.
                    If glob_JSON_SerializeObject(ti, objstr) = True Then
                        ' The scaler window is visible while a debugger is attached and hidden
                        ' otherwise.
                        If Debugger.IsAttached = True Then
                            glob_StartExternalProcess(EXEPath, objstr, ProcessWindowStyle.Normal)
                        Else
                            glob_StartExternalProcess(EXEPath, objstr, ProcessWindowStyle.Hidden)
                        End If
                    End If
                End If
            Else
                ' Only a missing executable is logged; JSON failures above return without a
                ' message.
                LOG.AddMSG("ScalerControl.exe is missing", True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sends the layout's default preset to the scaler, always ignoring any stored preset. It runs
    ''' only when ExternalScalerPreset is non-blank and the layout has both sScalerCom and a default
    ''' preset number.
    ''' </summary>
    Public Sub ReturnExternalScalerToDefaultPreset()
        If ExternalScalerPreset.Trim <> "" And _3DIndex >= 0 AndAlso tmpLOCntnr IsNot Nothing AndAlso tmpLOCntnr.Layouts IsNot Nothing AndAlso tmpLOCntnr.Layouts.Length > 0 AndAlso tmpLOCntnr.Layouts.Length > _3DIndex AndAlso tmpLOCntnr.Layouts(_3DIndex) IsNot Nothing AndAlso tmpLOCntnr.Layouts(_3DIndex).sScalerCom.Trim <> "" AndAlso tmpLOCntnr.Layouts(_3DIndex).sScalerDefaultPresetNumber.Trim <> "" Then
            Dim EXEPath As String = My.Application.Info.DirectoryPath
            If Not EXEPath.EndsWith("\") Then EXEPath &= "\"
            EXEPath &= "ScalerControl.exe"
            If IO.File.Exists(EXEPath) = True Then
                Dim ti As New clsScalerInfo
                Dim sjson As String = modGlobals.tmpLOCntnr.Layouts(_3DIndex).sScalerCom
                Dim tmp As Object = ti
                If glob_JSON_DeserializeObject(sjson, tmp) = True AndAlso tmp IsNot Nothing Then
                    ti = tmp



                    ' Overwrites whatever pset the stored JSON carried with the trimmed default
                    ' preset number.
                    ti.pset = modGlobals.tmpLOCntnr.Layouts(_3DIndex).sScalerDefaultPresetNumber.Trim

                    Dim objstr As String = ""
                    If glob_JSON_SerializeObject(ti, objstr) = True Then
                        If Debugger.IsAttached = True Then
                            glob_StartExternalProcess(EXEPath, objstr, ProcessWindowStyle.Normal)
                        Else
                            glob_StartExternalProcess(EXEPath, objstr, ProcessWindowStyle.Hidden)
                        End If
                    End If
                End If
            Else
                LOG.AddMSG("ScalerControl.exe is missing", True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The stop button is disabled while Hide_FGBug runs and re-enabled after it returns, also
    ''' after an early exit inside it.
    ''' </summary>
    Private Sub cLblMBtn_Stop_FGBug_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles cLblMBtn_Stop_FGBug.MouseUp
        cLblMBtn_Stop_FGBug.Enabled = False
        Hide_FGBug()
        cLblMBtn_Stop_FGBug.Enabled = True
    End Sub
    ''' <summary>
    ''' Same disable, hide, re-enable pattern for the background stop button; Hide_BGBug is called
    ''' on the UI thread from this handler.
    ''' </summary>
    Private Sub cLblMBtn_Stop_BGBug_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles cLblMBtn_Stop_BGBug.MouseUp
        cLblMBtn_Stop_BGBug.Enabled = False
        Hide_BGBug()
        cLblMBtn_Stop_BGBug.Enabled = True
    End Sub
    ''' <summary>
    ''' Takes the foreground template off air. Nothing happens when Locked is set, when aborting,
    ''' when FG_Bug has no clip file name, or when the template or its element array is Nothing,
    ''' which is the case after an earlier successful hide.
    ''' </summary>
    Public Sub Hide_FGBug(Optional ByVal bByPassResizeWindow As Boolean = False)
        If Not Locked Then
            If frmUI.aborting() Then Exit Sub
            If frmUI.mvp.getClipFileName(_3DIndex, _3DLayers.FG_Bug) <> "" Then
                If _ForegroundGfxTemplate Is Nothing = False AndAlso _ForegroundGfxTemplate.GfxElements Is Nothing = False Then
                    ' The playlist timer is stopped with its interval reset to 500, and any
                    ' running playlist is ended and its items dropped so it cannot show another
                    ' template.
                    tmr_FG_BugPlaylist.Interval = 500 : tmr_FG_BugPlaylist.Stop()
                    If FG_BugPlaylist.RunningPlaylistMode = True Then FG_BugPlaylist.RunningPlaylistMode = False : FG_BugPlaylist.PlaylistItems = Nothing

                    If _ForegroundGfxTemplate.GfxElements.Length > 0 Then
                        ' Only the first element decides the branch: LiveWindow or BG_VideoLayer
                        ' takes the branch that also moves sections and may reset the scaler.
                        If _ForegroundGfxTemplate.GfxElements(0).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Or _ForegroundGfxTemplate.GfxElements(0).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Then
                            ' The scaler is returned to its default only when a preset was
                            ' recorded as applied.
                            If ExternalScalerPreset.Trim <> "" Then
                                ReturnExternalScalerToDefaultPreset()
                            End If
                            tmrDraw_FGOverlay.Enabled = False
                            SetLabelText_ThreadSafe(cLblMBtn_Stop_FGBug, "")
                            ' An empty stored transition falls back to "Crossfade", and the
                            ' fallback is kept for later hides.
                            If sLastUsedFGBugTransition.Trim = "" Then sLastUsedFGBugTransition = "Crossfade"

                            Dim bErr As Boolean = False
                            Try
                                If (frmUI.aborting()) Then
                                    Return
                                End If


                                ' The transition is configured before the empty bitmap is queued
                                ' so the next-clip change below uses it, here with duration 0.3.
                                frmUI.mvp.setNextClipTransition(_3DIndex, _3DLayers.FG_Bug, sLastUsedFGBugTransition, 0.3)

                                If (frmUI.aborting()) Then
                                    Return
                                End If
                                ' Queuing IntPtr.Zero as the next bitmap replaces the overlay with
                                ' nothing through the transition; a False result counts as an
                                ' error.
                                If frmUI.mvp.setNextBitmap(_3DIndex, _3DLayers.FG_Bug, IntPtr.Zero.ToInt64) = False Then
                                    LOG.AddMSG("usPlayCntrl->Hide_FGBug SetBMP Failed", True)
                                    bErr = True
                                End If
                            Catch ex As Exception
                                If ex.Message Is Nothing = False Then
                                    LOG.AddMSG("usPlayCntrl->Hide_FGBug SetBMP Failed " & ex.Message.ToString, True)
                                Else
                                    LOG.AddMSG("usPlayCntrl->Hide_FGBug SetBMP Failed", True)
                                End If
                                bErr = True

                            End Try
                            ' On error the method stops before the elements are freed, so the
                            ' template and its element array are left intact.
                            If bErr = True Then Exit Sub

                            Dim l As Integer = 0
                            ' Each element's cached ScaledBMP is disposed, and for animated GIF
                            ' elements the vertical film-strip bitmap too, releasing their GDI
                            ' memory before the array is dropped.
                            For l = 0 To _ForegroundGfxTemplate.GfxElements.Length - 1
                                If _ForegroundGfxTemplate.GfxElements(l) Is Nothing = False Then
                                    If _ForegroundGfxTemplate.GfxElements(l).ScaledBMP Is Nothing = False Then
                                        _ForegroundGfxTemplate.GfxElements(l).ScaledBMP.Dispose()
                                        _ForegroundGfxTemplate.GfxElements(l).ScaledBMP = Nothing
                                    End If

                                    If _ForegroundGfxTemplate.GfxElements(l).GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF Then
                                        If _ForegroundGfxTemplate.GfxElements(l).Gif_Animatior Is Nothing = False Then
                                            If _ForegroundGfxTemplate.GfxElements(l).Gif_Animatior.bPNGFramesVertFilmStrip Is Nothing = False Then


                                                If _ForegroundGfxTemplate.GfxElements(l).Gif_Animatior.bPNGFramesVertFilmStrip Is Nothing = False Then
                                                    _ForegroundGfxTemplate.GfxElements(l).Gif_Animatior.bPNGFramesVertFilmStrip.Dispose()
                                                    _ForegroundGfxTemplate.GfxElements(l).Gif_Animatior.bPNGFramesVertFilmStrip = Nothing
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                            ' With the array set to Nothing, later Draw_FGOverlay calls return at
                            ' their element check and a repeated Hide_FGBug returns at its own
                            ' guard.
                            _ForegroundGfxTemplate.GfxElements = Nothing
                            If (frmUI.aborting()) Then
                                Return
                            End If
                            ' With no sections on layer 7 no rect is moved.
                            Dim nsect As Short = frmUI.mvp.getNumSections(_3DIndex, _3DLayers.FG_ClipLayer)
                            If nsect > 0 Then
                                Dim si As Integer = 0
                                ' bByPassResizeWindow True skips the section moves, but the
                                ' counters are still reset and the wallpaper layer below is still
                                ' stopped and closed.
                                If bByPassResizeWindow = False Then
                                    For si = 0 To nsect - 1

                                        Dim r As New System.Drawing.Rectangle
                                        If glob_Debug = True Then LOG.AddMSG("[DEBUG] Index: " & _3DIndex.ToString & " uc_PlayCntrl->Hide_FGBug->frmui.mvp.getSectionOutRect", False)

                                        If (frmUI.aborting()) Then
                                            Return
                                        End If
                                        ' The out rectangle of section si on FG_ClipLayer is read
                                        ' by reference into r; a failed read logs and ends the
                                        ' whole method, so the wallpaper and intro layers stay
                                        ' open.
                                        If frmUI.mvp.getSectionOutRect(_3DIndex, _3DLayers.FG_ClipLayer, si, r.X, r.Y, r.Width, r.Height) = False Then
                                            LOG.AddMSG("ucPlayCntrl->getSectionOutRect Failed", True)
                                            Exit Sub
                                        End If

                                        ' A rectangle is used only with non-negative position and
                                        ' positive size. Example: (0, 0, 1920, 1080) is copied to
                                        ' the four layers; (-10, 0, 1920, 1080) logs and ends the
                                        ' method.
                                        If r.X >= 0 And r.Y >= 0 And r.Height > 0 And r.Width > 0 Then
                                            If (frmUI.aborting()) Then
                                                Return
                                            End If
                                            ' The "InCubic" easing is set on each target layer's
                                            ' section before the moves below, so the moves run on
                                            ' that curve.
                                            frmUI.mvp.setSectionEasingCurve(_3DIndex, _3DLayers.LIVE, si, "InCubic", 1, 1, 0)
                                            If (frmUI.aborting()) Then
                                                Return
                                            End If
                                            frmUI.mvp.setSectionEasingCurve(_3DIndex, _3DLayers.BG_ClipLayer, si, "InCubic", 1, 1, 0)
                                            If (frmUI.aborting()) Then
                                                Return
                                            End If
                                            frmUI.mvp.setSectionEasingCurve(_3DIndex, _3DLayers.BG_BugIntro, si, "InCubic", 1, 1, 0)
                                            If (frmUI.aborting()) Then
                                                Return
                                            End If
                                            frmUI.mvp.setSectionEasingCurve(_3DIndex, _3DLayers.BG_Bug, si, "InCubic", 1, 1, 0)
                                            If (frmUI.aborting()) Then
                                                Return
                                            End If
                                            ' The same rectangle and section index go to LIVE,
                                            ' BG_ClipLayer, BG_BugIntro and BG_Bug, so all four
                                            ' line up with the foreground clip layer's section.
                                            frmUI.mvp.moveSectionOutRect(_3DIndex, _3DLayers.LIVE, si, r.X, r.Y, r.Width, r.Height, 1)
                                            If (frmUI.aborting()) Then
                                                Return
                                            End If
                                            frmUI.mvp.moveSectionOutRect(_3DIndex, _3DLayers.BG_ClipLayer, si, r.X, r.Y, r.Width, r.Height, 1)
                                            If (frmUI.aborting()) Then
                                                Return
                                            End If
                                            frmUI.mvp.moveSectionOutRect(_3DIndex, _3DLayers.BG_BugIntro, si, r.X, r.Y, r.Width, r.Height, 1)
                                            If (frmUI.aborting()) Then
                                                Return
                                            End If
                                            frmUI.mvp.moveSectionOutRect(_3DIndex, _3DLayers.BG_Bug, si, r.X, r.Y, r.Width, r.Height, 1)
                                        Else
                                            LOG.AddMSG("ucPlayCntrl->Hide_FGBug->Axmvplay2.getSectionOutRect Returned Invalid size and or position information", True)
                                            Exit Sub
                                        End If

                                        ' r is reset to an empty rectangle; each pass also
                                        ' declares a fresh one.
                                        r = Nothing
                                    Next
                                End If
                                si = 0
                                nsect = 0
                            End If
                            ' Layer 0 is stopped and closed once, after any sections have been moved.
                            If (frmUI.aborting()) Then
                                Return
                            End If
                            frmUI.mvp.stopClip(_3DIndex, _3DLayers.CanvasWallpaper)
                            If (frmUI.aborting()) Then
                                Return
                            End If
                            frmUI.mvp.closeClip(_3DIndex, _3DLayers.CanvasWallpaper)
                        Else
                            ' For other element types the hide is shorter: a 0.25 transition with
                            ' an easing curve on the next clip, no scaler reset and no section
                            ' moves.
                            tmrDraw_FGOverlay.Enabled = False
                            SetLabelText_ThreadSafe(cLblMBtn_Stop_FGBug, "")
                            If sLastUsedFGBugTransition.Trim = "" Then sLastUsedFGBugTransition = "Crossfade"

                            If (frmUI.aborting()) Then
                                Return
                            End If
                            frmUI.mvp.setNextClipTransition(_3DIndex, _3DLayers.FG_Bug, sLastUsedFGBugTransition, 0.25)

                            ' The "InCubic" easing for the next clip on FG_Bug is set before the
                            ' empty bitmap is queued, alongside the transition set just above.
                            frmUI.mvp.setNextClipEasingCurve(_3DIndex, _3DLayers.FG_Bug, "InCubic", 0, 0, 0)
                            Dim bErr As Boolean = False
                            Try
                                If (frmUI.aborting()) Then
                                    Return
                                End If
                                If frmUI.mvp.setNextBitmap(_3DIndex, _3DLayers.FG_Bug, IntPtr.Zero.ToInt64) = False Then
                                    LOG.AddMSG("usPlayCntrl->Hide_FGBug setBMP Failed", True)
                                    bErr = True
                                End If
                            Catch ex As Exception
                                bErr = True
                                If Not ex.Message Is Nothing Then
                                    LOG.AddMSG("usPlayCntrl->Hide_FGBug setBMP Failed " & ex.Message.ToString, True)
                                Else
                                    LOG.AddMSG("usPlayCntrl->Hide_FGBug setBMP Failed", True)
                                End If

                            End Try
                            ' On failure the template's elements are kept, as in the other branch.
                            If bErr = True Then Exit Sub

                            Dim l As Integer = 0
                            ' Same release of scaled and film-strip bitmaps as the other branch,
                            ' before the element array is dropped.
                            For l = 0 To _ForegroundGfxTemplate.GfxElements.Length - 1
                                If _ForegroundGfxTemplate.GfxElements(l) Is Nothing = False Then
                                    If _ForegroundGfxTemplate.GfxElements(l).ScaledBMP Is Nothing = False Then
                                        _ForegroundGfxTemplate.GfxElements(l).ScaledBMP.Dispose()
                                        _ForegroundGfxTemplate.GfxElements(l).ScaledBMP = Nothing
                                    End If

                                    If _ForegroundGfxTemplate.GfxElements(l).GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF Then
                                        If _ForegroundGfxTemplate.GfxElements(l).Gif_Animatior Is Nothing = False Then
                                            If _ForegroundGfxTemplate.GfxElements(l).Gif_Animatior.bPNGFramesVertFilmStrip Is Nothing = False Then

                                                If _ForegroundGfxTemplate.GfxElements(l).Gif_Animatior.bPNGFramesVertFilmStrip Is Nothing = False Then
                                                    _ForegroundGfxTemplate.GfxElements(l).Gif_Animatior.bPNGFramesVertFilmStrip.Dispose()
                                                    _ForegroundGfxTemplate.GfxElements(l).Gif_Animatior.bPNGFramesVertFilmStrip = Nothing
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                            _ForegroundGfxTemplate.GfxElements = Nothing
                            If (frmUI.aborting()) Then
                                Return
                            End If
                            ' The wallpaper layer is stopped and then closed, in that order, as in
                            ' the other branch.
                            frmUI.mvp.stopClip(_3DIndex, _3DLayers.CanvasWallpaper)
                            If (frmUI.aborting()) Then
                                Return
                            End If
                            frmUI.mvp.closeClip(_3DIndex, _3DLayers.CanvasWallpaper)
                        End If
                    End If

                    ' When the intro layer holds a clip it is closed after a 500 ms sleep, which
                    ' blocks the calling thread, including the UI thread when reached from the
                    ' stop button handler.
                    If frmUI.mvp.getClipFileName(_3DIndex, _3DLayers.FG_BugIntro).Trim <> "" Then
                        Threading.Thread.Sleep(500)
                        If (frmUI.aborting()) Then
                            Return
                        End If
                        frmUI.mvp.closeClip(_3DIndex, _3DLayers.FG_BugIntro)
                    End If

                    ' Playlist mode is cleared again, this time also stopping the timer and
                    ' dropping the items.
                    If FG_BugPlaylist.RunningPlaylistMode = True Then FG_BugPlaylist.RunningPlaylistMode = False : tmr_FG_BugPlaylist.Stop() : FG_BugPlaylist.PlaylistItems = Nothing
                    ' The stop button is reset to no media type with blank text, matching the
                    ' blank label set earlier through the thread-safe helper.
                    cLblMBtn_Stop_FGBug.ButtonType = cLblMediaButton.MediaButtonType.None
                    cLblMBtn_Stop_FGBug.Text = ""
                End If
            End If
        End If
    End Sub
End Class
