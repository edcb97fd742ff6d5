' Renders a display's foreground or background bug template into a sign-sized 32-bit ARGB bitmap
' and hands it to frmUI.mvp as a GDI bitmap handle. Before rendering, it loads APNG animations and
' resizes the BG video clip sections to match a template's BG video layer. Draw_FGOverlay reuses
' one cached bitmap and calls Draw_FGBG_BMP. That method collects per-element visibility and dirty
' state, then either clears and redraws everything or redraws only elements that touch a dirty
' rectangle. Nearly every mvp call is preceded by a frmUI.aborting check, so a shutdown stops the
' sequence between calls.
Imports System.Threading
Imports System.Collections.Concurrent

Partial Public Class uc_PlayCntrl_2
    Inherits UserControl

    ''' <summary>
    ''' Only the first two template elements are searched for a BG video layer; the first match
    ''' wins. With no match the rectangle stays zero-width and no section is moved.
    ''' </summary>
    Private Sub ResizeBGVideo_FG(ByVal tmpGFX As clsGFXTemplate)
        ''Method Enhanced 8/27/2015 to add support for resizing the BGVideo when dropped as a Layer into a INOUT Template
        If tmpGFX Is Nothing Then Exit Sub
        If tmpGFX.GfxElements.Length < 1 Then Exit Sub
        Dim FirstBGVideoRect As New Rectangle(0, 0, 0, 0)
        If tmpGFX.GfxElements.Length = 1 Then
            If tmpGFX.GfxElements(0) Is Nothing = False Then
                If tmpGFX.GfxElements(0).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Then FirstBGVideoRect = tmpGFX.GfxElements(0).GraphicObjRectangle
            End If
        ElseIf tmpGFX.GfxElements.Length >= 2 Then
            If tmpGFX.GfxElements(0).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Then
                FirstBGVideoRect = tmpGFX.GfxElements(0).GraphicObjRectangle
            ElseIf tmpGFX.GfxElements(1).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Then
                FirstBGVideoRect = tmpGFX.GfxElements(1).GraphicObjRectangle
            End If
        End If
        '2-4-16
        If Displays(Me._3DIndex).bAllowBGResize = True And FirstBGVideoRect.Width > 0 Then
            ' Each section is mapped separately because the template rectangle is in sign pixels
            ' and every section has its own output rectangle.
            If Not frmUI.aborting Then
                Dim x As Integer
                For x = 0 To frmUI.mvp.getNumSections(Me._3DIndex, _3DLayers.BG_ClipLayer) - 1
                    Dim SectionSz As New Rectangle
                    If glob_Debug = True Then If LOG Is Nothing = False Then LOG.AddMSG("[DEBUG] Index: " & Me._3DIndex.ToString & " ucPlayCntrl->PassTemplateXML->frmui.mvp.getSectionOutRect", 0)
                    If frmUI.aborting Then Exit Sub
                    ' A failed read ends the whole method. An empty section only ends the loop,
                    ' leaving sections already moved in place.
                    If frmUI.mvp.getSectionOutRect(Me._3DIndex, _3DLayers.FG_ClipLayer, x, SectionSz.X, SectionSz.Y, SectionSz.Width, SectionSz.Height) = False Then Exit Sub
                    If SectionSz.Width <= 0 Or SectionSz.Height <= 0 Then Exit For
                    Dim tmpW As Integer = -1
                    Dim tmpH As Integer = -1
                    If frmUI.aborting Then Exit Sub
                    ' The sign size is the reference the template coordinates were drawn against.
                    ' A non-positive size would divide by zero below, so the method logs and
                    ' stops.
                    frmUI.mvp.getSignSize(Me._3DIndex, tmpW, tmpH)
                    If tmpH <= 0 Or tmpW <= 0 Then
                        If LOG Is Nothing = False Then LOG.AddMSG("ucPlayCntrl->getSignSize Returned size value of 0 or less!", 1)
                        Exit Sub
                    End If
                    ' Scales from sign space into section space and offsets by the section origin.
                    ' For example, with a 1920-wide sign, BG X=480, W=960 and a section at X=100,
                    ' W=800: tmpX = 0.25*800+100 = 300, and tmpWidth = 0.5*800 = 400. CInt rounds
                    ' to the nearest integer.
                    Dim tmpX As Integer = CInt((FirstBGVideoRect.X / tmpW) * SectionSz.Width + SectionSz.X)
                    Dim tmpY As Integer = CInt((FirstBGVideoRect.Y / tmpH) * SectionSz.Height + SectionSz.Y)
                    Dim tmpWidth As Integer = CInt((FirstBGVideoRect.Width / tmpW) * SectionSz.Width)
                    Dim tmpHeight As Integer = CInt((FirstBGVideoRect.Height / tmpH) * SectionSz.Height)
                    ' Only the origin is clamped to zero; the width and height are left as scaled.
                    If tmpX < 0 Then tmpX = 0
                    If tmpY < 0 Then tmpY = 0
                    If tmpWidth > 0 And tmpHeight > 0 Then
                        If glob_Debug = True Then If LOG Is Nothing = False Then LOG.AddMSG("[DEBUG] Index:" & Me._3DIndex.ToString & " ucPlayCntrl->PassTemplateXML->frmui.mvp.setSectionOutRect: BGVideo X: " & tmpX.ToString & " Y: " & tmpY.ToString & " W: " & tmpWidth.ToString & " H: " & tmpHeight.ToString, 0)

                        If frmUI.aborting Then Exit Sub
                        ' The easing curve is set before each move so that the 1-unit move on that
                        ' layer and section animates with InCubic.
                        frmUI.mvp.setSectionEasingCurve(Me._3DIndex, _3DLayers.BG_ClipLayer, x, "InCubic", 1, 1, 0)
                        If frmUI.aborting Then Exit Sub
                        Call frmUI.mvp.moveSectionOutRect(Me._3DIndex, _3DLayers.BG_ClipLayer, x, tmpX, tmpY, tmpWidth, tmpHeight, 1)

                        ' When the setting is on, both bug layers follow the same rectangle as the
                        ' BG video, keeping bugs aligned with the resized video.
                        If glob_ProgramSettings.BGBug_ResizeToBGVideo = True Then
                            If frmUI.aborting Then Exit Sub
                            frmUI.mvp.setSectionEasingCurve(Me._3DIndex, _3DLayers.BG_BugIntro, x, "InCubic", 1, 1, 0)
                            If frmUI.aborting Then Exit Sub
                            Call frmUI.mvp.moveSectionOutRect(Me._3DIndex, _3DLayers.BG_BugIntro, x, tmpX, tmpY, tmpWidth, tmpHeight, 1)

                            If frmUI.aborting Then Exit Sub
                            frmUI.mvp.setSectionEasingCurve(Me._3DIndex, _3DLayers.BG_Bug, x, "InCubic", 1, 1, 0)
                            If frmUI.aborting Then Exit Sub
                            Call frmUI.mvp.moveSectionOutRect(Me._3DIndex, _3DLayers.BG_Bug, x, tmpX, tmpY, tmpWidth, tmpHeight, 1)
                        End If
                    End If
                    '2-7-2016
                    SectionSz = New Rectangle(0, 0, 0, 0)
                    tmpW = Nothing : tmpH = Nothing
                    tmpX = Nothing : tmpY = Nothing : tmpWidth = Nothing : tmpHeight = Nothing
                Next
                FirstBGVideoRect = New Rectangle(0, 0, 0, 0)
                x = Nothing
            End If
        End If
    End Sub
    ''' <summary>
    ''' Only elements typed Animated_GIF whose path ends in the exact lowercase ".apng" and whose
    ''' file exists get a clsGifAnimator. An existing animator is reused and reloaded from the path.
    ''' </summary>
    Private Sub LoadAPNGs_FG(ByVal tmpGFX As clsGFXTemplate)
        If tmpGFX Is Nothing = False Then
            Dim CurElem As New clsGFXElement
            For Each CurElem In tmpGFX.GfxElements
                If CurElem Is Nothing = False Then
                    If CurElem.GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF And CurElem.GraphicObjMediaPath.EndsWith(".apng") And glob_FileExists(CurElem.GraphicObjMediaPath) = True Then
                        If CurElem.Gif_Animatior Is Nothing = True Then CurElem.Gif_Animatior = New clsGifAnimator
                        CurElem.Gif_Animatior.GIFPath = CurElem.GraphicObjMediaPath
                        CurElem.Gif_Animatior.LoadGif()
                    End If
                End If
            Next
        End If
    End Sub
    Private Sub RemoveExisting_BGTemplate()
        ' A blank transition name falls back to "Crossfade" before it is used to hide the bug.
        If Me.sLastUsedBGBugTransition.Trim = "" Then Me.sLastUsedBGBugTransition = "Crossfade"
        If Me._BackgroundGfxTemplate.BugIntroVideo.Trim <> "" Then
            Try
                If frmUI.aborting Then Exit Sub
                ' When the template has a bug intro video, a 0.3 transition is queued and a zero
                ' handle is passed as the next BG_Bug bitmap, which clears the running bug.
                ' Failures are only logged, and cleanup continues.
                Call frmUI.mvp.setNextClipTransition(Me._3DIndex, _3DLayers.BG_Bug, Me.sLastUsedBGBugTransition, 0.3)
                If frmUI.aborting Then Exit Sub
                If frmUI.mvp.setNextBitmap(Me._3DIndex, _3DLayers.BG_Bug, IntPtr.Zero.ToInt64) = False Then If LOG Is Nothing = False Then LOG.AddMSG("usPlayCntrl->PassTemplateXML-> Hide RunningBug Failed", 1)
            Catch ex As Exception
                If ex.Message Is Nothing = False Then If LOG Is Nothing = False Then LOG.AddMSG("usPlayCntrl->PassTemplateXML SetBMP Failed " & ex.Message.ToString, 1)
                If ex.Message Is Nothing = True Then If LOG Is Nothing = False Then LOG.AddMSG("usPlayCntrl->PassTemplateXML SetBMP Failed", 1)
            End Try
        End If
        ' Releases each element's scaled bitmap and vertical film strip, then drops the template
        ' reference, so these bitmaps must not be used afterwards.
        Dim z As Integer = 0
        If Me._BackgroundGfxTemplate.GfxElements Is Nothing = False Then
            For z = 0 To Me._BackgroundGfxTemplate.GfxElements.Length - 1
                If Me._BackgroundGfxTemplate.GfxElements(z) Is Nothing = False Then
                    If Me._BackgroundGfxTemplate.GfxElements(z).ScaledBMP Is Nothing = False Then Me._BackgroundGfxTemplate.GfxElements(z).ScaledBMP.Dispose() : Me._BackgroundGfxTemplate.GfxElements(z).ScaledBMP = Nothing
                    If Me._BackgroundGfxTemplate.GfxElements(z).Gif_Animatior Is Nothing = False Then
                        If Me._BackgroundGfxTemplate.GfxElements(z).Gif_Animatior.bPNGFramesVertFilmStrip Is Nothing = False Then Me._BackgroundGfxTemplate.GfxElements(z).Gif_Animatior.bPNGFramesVertFilmStrip.Dispose() : Me._BackgroundGfxTemplate.GfxElements(z).Gif_Animatior.bPNGFramesVertFilmStrip = Nothing
                    End If
                End If
            Next
        End If
        Me._BackgroundGfxTemplate = Nothing
    End Sub
    ''' <summary>
    ''' Same APNG loading as the foreground version, except that elements whose media file is
    ''' missing are skipped before the type check.
    ''' </summary>
    Private Sub LoadAPNGs_BG(ByVal tmpGFX As clsGFXTemplate)
        If tmpGFX Is Nothing = False Then
            Dim CurElem As New clsGFXElement
            For Each CurElem In tmpGFX.GfxElements
                If CurElem Is Nothing = False Then
                    If glob_FileExists(CurElem.GraphicObjMediaPath) = False Then Continue For
                    If CurElem.GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF And CurElem.GraphicObjMediaPath.EndsWith(".apng") Then
                        If CurElem.Gif_Animatior Is Nothing = True Then CurElem.Gif_Animatior = New clsGifAnimator
                        CurElem.Gif_Animatior.GIFPath = CurElem.GraphicObjMediaPath
                        CurElem.Gif_Animatior.LoadGif()
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Any bitmap passed in is disposed and cleared first. On a False return after that point, BMP
    ''' is Nothing. Index and display checks come first so Displays(Me._3DIndex) is never read out
    ''' of range.
    ''' </summary>
    Private Function CreateOverlayBMP(ByRef BMP As Drawing.Bitmap) As Boolean
        CreateOverlayBMP = False
        Dim bError As Boolean = False
        If Me._3DIndex < 0 Then Return False
        If Displays Is Nothing Then Return False
        If Displays.Length <= Me._3DIndex Then Return False

        If BMP Is Nothing = False Then
            Try
                BMP.Dispose()
            Catch ex As Exception
                '2-7-2016
            End Try
            BMP = Nothing
        End If
        If Displays(Me._3DIndex).Sign_Width <= 0 Or Displays(Me._3DIndex).Sign_Height <= 0 Then Return False
        Try
            ' Sized to the sign with an alpha channel so undrawn areas stay transparent over lower
            ' layers.
            BMP = New Drawing.Bitmap(Displays(Me._3DIndex).Sign_Width, Displays(Me._3DIndex).Sign_Height, Drawing.Imaging.PixelFormat.Format32bppArgb)
        Catch ex As Exception
            If LOG Is Nothing = False Then LOG.AddMSG("ucPlayCntrl->DrawOverlay Error creating bitmap. ", 1)
            bError = True
        End Try
        If bError = True Then
            If BMP Is Nothing = False Then BMP.Dispose()
            BMP = Nothing
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Wraps BMP in a Graphics tuned for speed over quality. SourceOver compositing blends element
    ''' alpha onto the canvas. On failure GFX is set to Nothing and False is returned.
    ''' </summary>
    Private Function CreateGFX_BMP(ByRef BMP As Drawing.Bitmap, ByRef GFX As Drawing.Graphics) As Boolean
        CreateGFX_BMP = False
        Dim bError As Boolean = False
        If BMP Is Nothing Then Return False
        Try
            GFX = Graphics.FromImage(BMP)
        Catch ex As Exception : bError = True : End Try
        If bError = False And GFX Is Nothing = False Then
            With GFX
                .CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                .SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                .InterpolationMode = Drawing2D.InterpolationMode.Low
                .CompositingMode = Drawing2D.CompositingMode.SourceOver
                .PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed
            End With
            Return True
        Else
            GFX = Nothing : Return False
        End If
    End Function
    ''' <summary>
    ''' GetHbitmap creates a new GDI bitmap, using transparent black as the background for alpha
    ''' pixels. The caller owns the handle and must free it with DeleteObject, as Draw_FGOverlay
    ''' does through CleanupBitmapPointer.
    ''' </summary>
    Private Function GetPointerFromBMP(ByRef iPTR As IntPtr, ByRef BMP As Drawing.Bitmap) As Boolean
        If BMP Is Nothing Then iPTR = IntPtr.Zero : Return False
        Try
            iPTR = BMP.GetHbitmap(Color.FromArgb(0, 0, 0, 0))
            If iPTR = IntPtr.Zero Then Return False

            Return True
        Catch ex As Exception : iPTR = IntPtr.Zero : Return False
        End Try
    End Function
    ''' <summary>
    ''' Every guarded exit resets bBusyDrawingFG, so the flag is True only while a draw is running.
    ''' </summary>
    Public Sub Draw_FGOverlay()
        If Displays Is Nothing OrElse
           Displays.Length <= 0 OrElse
           Displays(Me._3DIndex).Sign_Width <= 0 OrElse
           Displays(Me._3DIndex).Sign_Height <= 0 OrElse
           Me._ForegroundGfxTemplate Is Nothing Then
            Me.bBusyDrawingFG = False
            Return
        End If
        If Me._ForegroundGfxTemplate.GfxElements Is Nothing OrElse
           Me._ForegroundGfxTemplate.GfxElements.Length = 0 Then
            Me.bBusyDrawingFG = False
            Return
        End If
        Me.bBusyDrawingFG = True
        ' Sets the FG_Bug clip options on each draw, before any bitmap is sent.
        frmUI.mvp.setClipOptions(Me._3DIndex, _3DLayers.FG_Bug, True, 0, True, False, False)
        Dim nW As Integer = Displays(Me._3DIndex).Sign_Width
        Dim nH As Integer = Displays(Me._3DIndex).Sign_Height
        ' --- B10: Bitmap pooling — reuse cached bitmap
        If Me._cachedFGBitmap Is Nothing OrElse
           Me._cachedFGBitmap.Width <> nW OrElse
           Me._cachedFGBitmap.Height <> nH Then
            If Me._cachedFGBitmap IsNot Nothing Then Me._cachedFGBitmap.Dispose()
            Me._cachedFGBitmap = New Bitmap(nW, nH, Imaging.PixelFormat.Format32bppArgb)
        End If
        Dim [error] As Boolean = False
        Dim bmp As IntPtr = IntPtr.Zero
        Try
            Call Draw_FGBG_BMP(Me._cachedFGBitmap, _3DLayers.FG_Bug)
            Call GetPointerFromBMP(bmp, Me._cachedFGBitmap)
            If bmp <> IntPtr.Zero Then
                ' The first bitmap after a new foreground bug goes through setNextBitmap; later
                ' redraws of the same bug replace it with setBitmap.
                If Me.bThisIsANewFGBug Then
                    If Not frmUI.mvp.setNextBitmap(Me._3DIndex, _3DLayers.FG_Bug, bmp.ToInt64) Then [error] = True
                Else
                    frmUI.mvp.setBitmap(Me._3DIndex, _3DLayers.FG_Bug, bmp.ToInt64)
                End If
            Else
                [error] = True
            End If
        Catch ex As Exception
            [error] = True
            If ex.Message IsNot Nothing Then
                If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->Draw_FGOverlay setNextBMP Exception " & ex.Message.ToString, 1)
            ElseIf LOG IsNot Nothing Then
                LOG.AddMSG("ucPlayCntrl->Draw_FGOverlay setNextBMP Exception NullMSG", 1)
            End If
        End Try
        ' The handle is freed whether or not mvp accepted it, so the handle is not kept once the
        ' call returns.
        Call CleanupBitmapPointer(bmp)
        ' The new-bug flag clears only on success, so a failed first send is retried with
        ' setNextBitmap on the next draw.
        If [error] = False Then Me.bThisIsANewFGBug = False
        Me.bBusyDrawingFG = False
    End Sub
    ''' <summary>
    ''' Deletes the GDI handle made by GetPointerFromBMP and always zeroes the caller's variable, so
    ''' a second call does nothing.
    ''' </summary>
    Private Sub CleanupBitmapPointer(ByRef pointer As IntPtr)
        If pointer <> IntPtr.Zero Then
            Try
                DeleteObject(pointer)
            Catch ex As Exception
                If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->CleanupBitmapPointer Exception: " & ex.Message, 1)
            Finally
                pointer = IntPtr.Zero
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns True at the first element whose type can change between draws: animated, dynamic,
    ''' RTD, StatCrew, date/time or web types. Null, empty or all-static templates return False.
    ''' </summary>
    Private Function TemplateHasDynamicVariables(ByVal tmp As clsGFXTemplate) As Boolean
        If tmp Is Nothing Then Return False
        If tmp.GfxElements Is Nothing Then Return False
        If tmp.GfxElements.Length <= 0 Then Return False
        Dim i As Integer = 0
        For i = 0 To tmp.GfxElements.Length - 1
            If tmp.GfxElements(i) Is Nothing = False Then
                If tmp.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF Or _
                tmp.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.DynamicImg Or _
                tmp.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.DynamicObj Or _
                clsGFXElement.IsRTDType(tmp.GfxElements(i).GraphicObjType) Or _
                tmp.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.StatCrew_Headshot_Guest Or _
                tmp.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.StatCrew_Headshot_Home Or _
                tmp.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or _
                tmp.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or _
                tmp.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Or _
                tmp.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.WebVariable Then Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Layer 4 selects the background template and 6 the foreground. Any other value, or an empty
    ''' template, gives False. Otherwise it returns True if any element has exactly ObjType.
    ''' </summary>
    Public Function HasVariables_ByType(ByVal Layer As Short, ByVal ObjType As clsGFXElement.ObjTypes) As Boolean
        Dim tmp As clsGFXTemplate = Nothing
        If Layer = 4 Then tmp = Me._BackgroundGfxTemplate
        If Layer = 6 Then tmp = Me._ForegroundGfxTemplate
        If tmp Is Nothing Then Return False
        If tmp.GfxElements Is Nothing Then Return False
        If tmp.GfxElements.Length <= 0 Then Return False
        Dim i As Integer = 0
        For i = 0 To tmp.GfxElements.Length - 1
            If tmp.GfxElements(i).GraphicObjType = ObjType Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Only BG_Bug and FG_Bug do anything; other layers return without touching BMP. A BMP passed
    ''' as Nothing is created here at sign size.
    ''' </summary>
    Private Sub Draw_FGBG_BMP(ByRef BMP As Drawing.Bitmap, ByVal _Layer As _3DLayers)
        Dim _GFXTMP As clsGFXTemplate = Nothing

        If _Layer = _3DLayers.BG_Bug Or _Layer = _3DLayers.FG_Bug Then
            '----------------------------------------
            '           Set the template
            '----------------------------------------
            If _Layer = _3DLayers.BG_Bug Then _GFXTMP = Me._BackgroundGfxTemplate
            If _Layer = _3DLayers.FG_Bug Then _GFXTMP = Me._ForegroundGfxTemplate

            If _GFXTMP Is Nothing Then Exit Sub
            If _GFXTMP.GfxElements Is Nothing Then Exit Sub
            '----------------------------------------
            '           Create the overlay BMP
            '----------------------------------------
            If BMP Is Nothing Then
                If CreateOverlayBMP(BMP) = False Then Exit Sub '//aborting
            End If
            '----------------------------------------
            '           Set the GFX canvas
            '----------------------------------------
            Dim GFX As Graphics = Nothing
            If CreateGFX_BMP(BMP, GFX) = False Then Exit Sub '//aborting

            ' Dirty-rect aware rendering: collects dirty rects from all visible elements.
            ' If all elements are dirty the canvas is redrawn completely, otherwise only
            ' the elements that intersect a dirty rect are redrawn.

            ' Visible elements that need rendering
            Dim nonDirtyElements As New List(Of ElementRenderInfo)
            ' All visible elements
            Dim phase1Results As New List(Of ElementRenderInfo)
            ' Collect dirty rects from dirty elements
            Dim _localDirtyRects As New List(Of Rectangle)
            Dim anyDirty As Boolean = False
            ' The first pass decides what to draw. Resolved text is computed once per element and
            ' then shared by NeedsRender and CheckDirtyState, so both judge the same value.
            For Each _CurElem As clsGFXElement In _GFXTMP.GfxElements
                If _CurElem Is Nothing Then Continue For
                ' The visibility-change check runs before hidden elements are filtered out. An
                ' element that has just become hidden still adds its rectangle, so its old pixels
                ' are cleared below.
                Dim visible = _CurElem.CheckRulesVisible(True)
                ' Invalidate on rule-visibility change
                If _CurElem.CheckVisibilityChanged(visible) Then
                    _localDirtyRects.Add(_CurElem.BoundingRectangle)
                    anyDirty = True
                End If
                If visible Then
                    Dim _ElemInfo As New ElementRenderInfo
                    _ElemInfo.Element = _CurElem
                    ' Cache UI thread values before parallel task creation for thread safety
                    _CurElem.CacheUIValues()
                    _ElemInfo.ResolvedText = _CurElem.GetResolvedText()
                    _ElemInfo.NeedsRender = _CurElem.NeedsRender(_ElemInfo.ResolvedText)
                    ' Check for changes since the last render
                    If _CurElem.CheckDirtyState(_ElemInfo.ResolvedText) Then
                        _localDirtyRects.Add(_CurElem.BoundingRectangle)
                        anyDirty = True
                    End If
                    phase1Results.Add(_ElemInfo)
                    If _ElemInfo.NeedsRender Then
                        nonDirtyElements.Add(_ElemInfo)
                    End If
                End If
            Next

            ' Pre-render the elements that need rendering in parallel.
            If nonDirtyElements.Count > 0 Then
                Dim ThreadProgress As New ConcurrentBag(Of Integer)
                Try
                    Dim minWT As Integer, minIOT As Integer
                    ThreadPool.GetMinThreads(minWT, minIOT)
                    Dim maxWT As Integer, maxIOT As Integer
                    ThreadPool.GetMaxThreads(maxWT, maxIOT)
                    ' The pool minimum is raised to at least 16, or the item count plus 4, so
                    ' queued items start without pool ramp-up delay. For 3 items this is 16; for
                    ' 20 items it is 24, and the maximum becomes at least 48.
                    Dim targetMin As Integer = Math.Max(nonDirtyElements.Count + 4, 16)
                    ThreadPool.SetMinThreads(targetMin, minIOT)
                    ThreadPool.SetMaxThreads(Math.Max(maxWT, targetMin * 2), maxIOT)
                    Dim countdown As New CountdownEvent(nonDirtyElements.Count)
                    Using countdown
                        For Each _ElemInfo As ElementRenderInfo In nonDirtyElements
                            ThreadPool.QueueUserWorkItem(Sub(state)
                                                             Try
                                                                 ThreadProgress.Add(Thread.CurrentThread.ManagedThreadId)
                                                             Finally
                                                                 countdown.Signal()
                                                             End Try
                                                         End Sub)
                        Next
                        countdown.Wait()
                    End Using
                    ' Collects the distinct managed thread IDs that ran the work items into a
                    ' string array.
                    Dim tmpArray As Object = ThreadProgress.Distinct().ToArray
                    Dim txtArray(tmpArray.Length - 1) As String
                    For z As Integer = 0 To tmpArray.Length - 1
                        txtArray(z) = tmpArray(z).ToString
                    Next
                Catch ex As Exception

                End Try
            End If

            ' Full rebuild only when every visible element is dirty
            Dim fullRebuild As Boolean = False
            ' A full rebuild needs at least one visible element, and every visible element must
            ' report IsDirty. A single clean element switches to the selective path.
            If phase1Results.Count > 0 Then
                fullRebuild = True
                For Each info As ElementRenderInfo In phase1Results
                    If Not info.Element.IsDirty Then
                        fullRebuild = False
                        Exit For
                    End If
                Next
            End If

            ' Create combined region for clip (only used in selective rebuild path)
            Dim combinedRegion As Region = Nothing
            Dim useClip As Boolean = False

            ' With no full rebuild and no dirty rectangles, neither branch runs. No element is
            ' drawn, and the canvas keeps its previous contents.
            If fullRebuild Then
                GFX.Clear(Color.Transparent)
            ElseIf anyDirty AndAlso _localDirtyRects.Count > 0 Then
                ' The dirty rectangles are unioned into one clip region. Clear then erases only
                ' those areas, which also removes elements that became hidden.
                combinedRegion = New Region()
                combinedRegion.MakeEmpty()
                For Each dr As Rectangle In _localDirtyRects
                    combinedRegion.Union(dr)
                Next
                GFX.SetClip(combinedRegion, Drawing2D.CombineMode.Replace)
                GFX.Clear(Color.Transparent)
                useClip = True
            End If

            ' Single pass: full rebuild draws every visible element,
            ' selective rebuild draws only elements that intersect a dirty rect
            Dim elementsRenderedCount2 As Integer = 0

            For d As Integer = 0 To phase1Results.Count - 1
                Dim info = phase1Results(d)
                Try
                    ' The bitmap location is refreshed before CachedElementBitmap and
                    ' ElementBitmapLocation are read for drawing.
                    info.Element.UpdateBitmapLocation(True, 0, 0)

                    Dim elemBmp As Bitmap = info.Element.CachedElementBitmap
                    Dim elemRect As Rectangle = info.Element.BoundingRectangle

                    Dim shouldDraw As Boolean = False

                    If fullRebuild Then
                        shouldDraw = True
                    ElseIf useClip Then
                        For Each dirtyRect As Rectangle In _localDirtyRects
                            ' Under the clip, an element is redrawn if it overlaps any dirty
                            ' rectangle, even if it is clean itself. This keeps overlapping
                            ' neighbours intact after the clear.
                            If elemRect.IntersectsWith(dirtyRect) Then shouldDraw = True : Exit For
                        Next
                    End If

                    If shouldDraw Then
                        If elemBmp IsNot Nothing Then
                            ' A pre-rendered element bitmap is copied unscaled at its location;
                            ' otherwise the element draws itself directly onto the canvas.
                            GFX.DrawImageUnscaled(elemBmp, info.Element.ElementBitmapLocation)
                        Else
                            info.Element.GraphicObj_GoDraw(GFX, True, 0, 0, 100, False, True, "")
                        End If
                        elementsRenderedCount2 += 1
                        ' Marking the element clean after drawing means it will not count as dirty
                        ' on the next pass unless its state changes again.
                        info.Element.MarkClean()
                    End If
                Catch ex As Exception
                    ' If the cached path throws, the element is drawn directly and marked clean
                    ' regardless of shouldDraw. Any second failure is ignored so the remaining
                    ' elements still draw.
                    Try
                        info.Element.GraphicObj_GoDraw(GFX, True, 0, 0, 100, False, True, "")
                        info.Element.MarkClean()
                    Catch
                    End Try
                End Try
            Next

            ' The clip and region are released before the flush so the Graphics holds no reference
            ' to the region when it is disposed.
            If useClip Then GFX.ResetClip()
            If combinedRegion IsNot Nothing Then combinedRegion.Dispose()

            ' A synchronous flush makes sure all drawing has reached the bitmap before the caller
            ' turns it into a GDI handle.
            GFX.Flush(Drawing2D.FlushIntention.Sync)

            If GFX IsNot Nothing = True Then
                Try
                    GFX.Dispose()
                    GFX = Nothing
                Catch ex As Exception : End Try
            End If
        End If
    End Sub

End Class
