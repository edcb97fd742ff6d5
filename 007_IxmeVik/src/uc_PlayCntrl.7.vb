' Manages the foreground and background overlay layers of one display. It can play an optional
' intro clip on the FG_BugIntro layer, and it swaps background templates, releasing the bitmaps
' held by the old template. To draw an overlay, it renders a template's elements onto a
' display-sized ARGB bitmap, turns that into a GDI handle, passes the handle to frmUI.mvp and then
' deletes it. The bThisIsANewFGBug and bThisIsANewBGBug flags choose between setNextBitmap for a
' first showing and setBitmap for a refresh, and a redraw is skipped when the template is not new
' and has no live element types. bBusyDrawingFG and bBusyDrawingBG are raised while a draw runs
' and lowered before it returns. The class also sends window rectangles and a chroma switch to an
' external scaler, creating that scaler's client on first use.
Partial Public Class uc_PlayCntrl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Holds the last chroma state sent to the Analog Way scaler; it is written only after
    ''' ChromaOnOff has been called, so it is not set when the scaler is a TVOne.
    ''' </summary>
    Private myScalerChromaState As Boolean

    ''' <summary>
    ''' Created on first use by the scaler methods below and reused afterwards, so ExternalScalerIP
    ''' is read once; a later change to that property does not reach an existing client.
    ''' </summary>
    Private TVOne As clsTVOne
    Private AnalogWayPLS300 As clsAnalogWay

#Region "Background/Foreground Overlay Templates"
    ''' <summary>
    ''' Play Intro Video for Overlay BackGround or Foreground Templates if any
    ''' </summary>
    Private Sub PlayIntroVideo_FG(ByVal tmpGFX As clsGFXTemplate)
        ' An empty or whitespace path means there is no intro: the Else branch only closes a clip
        ' still loaded on the layer, and no waiting happens.
        If tmpGFX.BugIntroVideo.Trim <> "" Then
            If frmUI.aborting Then Exit Sub
            ' Any clip already on the layer is closed before the new one opens, but only when the
            ' layer reports a non-blank file name.
            If frmUI.mvp.getClipFileName(Me._3DIndex, _3DLayers.FG_BugIntro).Trim <> "" Then frmUI.mvp.closeClip(Me._3DIndex, _3DLayers.FG_BugIntro)
            ' If the file is missing, the method returns with the layer closed and nothing played.
            If IO.File.Exists(tmpGFX.BugIntroVideo.Trim) = True Then
                If frmUI.aborting Then Exit Sub
                frmUI.mvp.setNextClipResizeOption(Me._3DIndex, _3DLayers.FG_BugIntro, _ResizeOptions._Stretch, 0) 'x and y at zero scales it to the full screen.
                Dim tmStart As DateTime

                ' This value is passed as the loop argument to setNextClipOptions below.
                Dim i_Loops As Integer = 0
                If tmpGFX.BugIntroVideoLoop = True Then
                    i_Loops = 0 'Loop at end
                Else
                    i_Loops = 1 'Loop once at end
                End If

                If frmUI.aborting Then Exit Sub
                frmUI.mvp.setNextClipOptions(Me._3DIndex, _3DLayers.FG_BugIntro, True, i_Loops, True, False, False)

                frmUI.mvp.openClip(Me._3DIndex, _3DLayers.FG_BugIntro, tmpGFX.BugIntroVideo)

                ' Polls every 50 ms, pumping UI messages, for up to 5 seconds until the layer
                ' reports PLAYING or abort is raised. If the clip never reaches PLAYING, the
                ' method returns without waiting on it.
                tmStart = Now()
                Dim s1 As String = ""
                Do Until Now() >= tmStart.AddSeconds(5) Or frmUI.mvp.getCurrentClipStatus(Me._3DIndex, _3DLayers.FG_BugIntro) = clsTVPClipBaseStates.PLAYING Or frmUI.aborting 'Wait for start.
                    Threading.Thread.Sleep(50)
                    Windows.Forms.Application.DoEvents()
                Loop
                If frmUI.aborting Then Exit Sub
                If frmUI.mvp.getCurrentClipStatus(Me._3DIndex, _3DLayers.FG_BugIntro) = clsTVPClipBaseStates.PLAYING Then
                    ' A looping intro returns as soon as it starts, so the caller carries on while
                    ' it plays; a one-shot intro blocks the caller here until it is nearly
                    ' finished.
                    If Not tmpGFX.BugIntroVideoLoop Then
                        Dim d_CurrentDuration As Double = 0
                        Dim d_Position As Double = 0
                        If frmUI.aborting Then Exit Sub
                        d_CurrentDuration = frmUI.mvp.getClipDuration(Me._3DIndex, _3DLayers.FG_BugIntro, True)
                        ' A zero or negative duration skips the end wait entirely.
                        If d_CurrentDuration > 0 Then
                            If frmUI.aborting Then Exit Sub
                            d_Position = frmUI.mvp.getClipPosition(Me._3DIndex, _3DLayers.FG_BugIntro, True)
                            tmStart = DateTime.Now()
                            ' Stops when less than 0.5 s remains or when wall-clock time passes
                            ' the full duration. Example: a 10 s clip first read at position 2 s
                            ' exits when the position reaches 9.5 s, or after 10 s of waiting if
                            ' the position stalls.
                            Do Until (d_CurrentDuration - d_Position) < 0.5 Or Now() > tmStart.AddSeconds(d_CurrentDuration) Or frmUI.aborting

                                If frmUI.aborting Then Exit Sub
                                d_Position = frmUI.mvp.getClipPosition(Me._3DIndex, _3DLayers.FG_BugIntro, True)

                                Windows.Forms.Application.DoEvents()
                                Threading.Thread.Sleep(50)
                            Loop
                        End If
                    End If
                End If
            End If
        Else
            If frmUI.aborting Then Exit Sub
            If frmUI.mvp.getClipFileName(Me._3DIndex, _3DLayers.FG_BugIntro).Trim <> "" Then frmUI.mvp.closeClip(Me._3DIndex, _3DLayers.FG_BugIntro)
        End If
    End Sub

    ''' <summary>
    ''' Replaces the active background template, releasing the old one first. The stop label holds
    ''' the last name shown; the match at the label check succeeds only if TemplateName is passed
    ''' already trimmed and upper-cased. When tmpGFX is Nothing, the field is still cleared below
    ''' without the old bitmaps being disposed, and bThisIsANewBGBug is left as it was.
    ''' </summary>
    Private Sub Load_BackgroundBugs(ByVal tmpGFX As clsGFXTemplate, ByVal TemplateName As String)
        If tmpGFX Is Nothing = False Then
            If Me._BackgroundGfxTemplate Is Nothing = False Then
                'Remove existing background template
                RemoveExisting_BGTemplate()
            End If

            If tmpGFX.GfxElements Is Nothing = False Then
                If tmpGFX.GfxElements.Length > 0 Then
                    ' The block-move timer is stopped while the intervals are reloaded, the
                    ' pointer is reset to 1 and the first block is applied, then it is restarted
                    ' so rotation begins from the first block.
                    frmUI.UcStatCrew1.tmrBlockMove.Enabled = False
                    frmUI.UcStatCrew1.UpdateBlockIntervalValues()
                    frmUI.UcStatCrew1.iLastPointer_Blocks = 1
                    frmUI.UcStatCrew1.ApplyResultsBlockMove()

                    frmUI.UcStatCrew1.tmrBlockMove.Enabled = True
                End If
            End If

            ' bThisIsANewBGBug decides whether Draw_BGOverlay sends the bitmap as a next bitmap or
            ' refreshes the current one.
            If cLblMBtn_Stop_BGBug.Text.Trim.ToUpper = TemplateName Then
                'Same as last time
                bThisIsANewBGBug = False
            Else
                'Ok, this is a new overlay from the last one used
                bThisIsANewBGBug = True
            End If

        End If
        ' Assigned after the removal above, so RemoveExisting_BGTemplate always sees the outgoing
        ' template.
        Me._BackgroundGfxTemplate = tmpGFX
        tmpGFX = Nothing

        Me.cLblMBtn_Stop_BGBug.Visible = True
        ' The label text set here is what the next call compares against to detect a repeated
        ' template.
        SetLabelText_ThreadSafe(Me.cLblMBtn_Stop_BGBug, TemplateName)
    End Sub
#End Region
#Region "BG/FG Control templates"
    ''' <summary>
    ''' Requires _BackgroundGfxTemplate to be non-Nothing, since it is dereferenced at once. When
    ''' the template had an intro video, the BG_Bug layer is cleared by queuing a zero handle with
    ''' the last-used transition, falling back to "Crossfade". The element bitmaps are then disposed
    ''' and the field is cleared.
    ''' </summary>
    Private Sub RemoveExisting_BGTemplate()
        If Me.sLastUsedBGBugTransition.Trim = "" Then Me.sLastUsedBGBugTransition = "Crossfade"


        If _BackgroundGfxTemplate.BugIntroVideo.Trim <> "" Then
            'Need to unload the video clip.
            Dim isError As Boolean = False
            ' Failures here are only logged; the disposal loop below runs either way.
            Try
                If frmUI.aborting Then Exit Sub
                frmUI.mvp.setNextClipTransition(Me._3DIndex, _3DLayers.BG_Bug, sLastUsedBGBugTransition, 0.3) 'Clear bitmap by defined transition
                If frmUI.aborting Then Exit Sub
                ' Passing a zero handle as the next bitmap is how the layer is emptied through the
                ' transition set just above.
                If frmUI.mvp.setNextBitmap(Me._3DIndex, _3DLayers.BG_Bug, IntPtr.Zero.ToInt64) = False Then
                    LOG.AddMSG("usPlayCntrl->PassTemplateXML-> Hide RunningBug Failed", True)
                    isError = True
                End If
            Catch ex As Exception
                If ex.Message Is Nothing = False Then
                    LOG.AddMSG("usPlayCntrl->PassTemplateXML SetBMP Failed " & ex.Message.ToString, True)
                Else
                    LOG.AddMSG("usPlayCntrl->PassTemplateXML SetBMP Failed", True)
                End If
                isError = True
            End Try

        End If
        Dim i2 As Integer = 0
        If _BackgroundGfxTemplate.GfxElements Is Nothing = False Then
            ' Each element's scaled bitmap and GIF frame bitmap are disposed and set to Nothing,
            ' so later code sees them as released rather than holding disposed objects.
            For i2 = 0 To _BackgroundGfxTemplate.GfxElements.Length - 1
                If _BackgroundGfxTemplate.GfxElements(i2) Is Nothing = False Then
                    If _BackgroundGfxTemplate.GfxElements(i2).ScaledBMP Is Nothing = False Then
                        _BackgroundGfxTemplate.GfxElements(i2).ScaledBMP.Dispose()
                        _BackgroundGfxTemplate.GfxElements(i2).ScaledBMP = Nothing
                    End If
                    If _BackgroundGfxTemplate.GfxElements(i2).Gif_Animatior Is Nothing = False Then
                        If _BackgroundGfxTemplate.GfxElements(i2).Gif_Animatior.bPNGFrames Is Nothing = False Then
                            _BackgroundGfxTemplate.GfxElements(i2).Gif_Animatior.bPNGFrames.Dispose()
                            _BackgroundGfxTemplate.GfxElements(i2).Gif_Animatior.bPNGFrames = Nothing
                        End If
                    End If
                End If
            Next
        End If
        Me._BackgroundGfxTemplate = Nothing
    End Sub

#Region "Control cLabelForeBackgrounds (setup in XML 'hidden')"

    ''' <summary>
    ''' Allocates a 32bpp ARGB bitmap sized to this display's sign width and height, so overlay
    ''' pixels keep their transparency. A failure, such as a zero or negative size, logs an error
    ''' and returns False with BMP set to Nothing.
    ''' </summary>
    Private Function CreateOverlayBMP(ByRef BMP As Bitmap) As Boolean
        Dim IsError As Boolean = False
        Try
            BMP = New Bitmap(Displays(Me._3DIndex).Sign_Width, Displays(Me._3DIndex).Sign_Height, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
        Catch ex As Exception
            LOG.AddMSG("ucPlayCntrl->DrawOverlay Error creating bitmap. ", True)
            IsError = True
        End Try
        If IsError = True Then
            If BMP Is Nothing = False Then BMP.Dispose()
            BMP = Nothing
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Wraps BMP in a Graphics object tuned for speed over quality. SourceOver blending lets later
    ''' elements paint over earlier ones while transparent areas show through. On failure it returns
    ''' False with GFX set to Nothing; on success the caller owns GFX and must dispose it.
    ''' </summary>
    Private Function CreateGFX_BMP(ByRef BMP As Bitmap, ByRef GFX As Graphics) As Boolean
        Dim IsError As Boolean = False
        Try
            GFX = Graphics.FromImage(BMP)
        Catch ex As Exception
            IsError = True
        End Try
        If IsError = False And (GFX Is Nothing) = False Then
            With GFX
                .CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                .SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                .InterpolationMode = Drawing2D.InterpolationMode.Low
                .CompositingMode = Drawing2D.CompositingMode.SourceOver
                .PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed
            End With
            Return True
        End If
        GFX = Nothing
        Return False
    End Function
    ''' <summary>
    ''' Converts the bitmap into a GDI bitmap handle, which the caller must later release with
    ''' DeleteObject. It returns True only when a non-zero handle was produced; after an exception
    ''' it deletes any handle obtained and returns False.
    ''' </summary>
    Private Function GetPointerFromBMP(ByRef iPTR As IntPtr, ByRef BMP As Bitmap)
        Dim IsError As Boolean = False
        Dim noBMP As Boolean = False
        Dim nullVar
        If BMP.PixelFormat = Imaging.PixelFormat.Format32bppArgb Then
        End If
        Try
            ' Transparent black is passed as the background colour for the GDI bitmap.
            iPTR = BMP.GetHbitmap(Color.FromArgb(0, 0, 0, 0))
        Catch ex As Exception
            IsError = True
        End Try
        If IsError Then
            If iPTR <> Nothing AndAlso iPTR <> IntPtr.Zero Then
                DeleteObject(iPTR)
                iPTR = Nothing
            End If
            Return False
        Else
            If iPTR <> Nothing AndAlso iPTR <> IntPtr.Zero Then
                Return True
            Else
                Return nullVar
            End If
        End If
    End Function
    ''' <summary>
    ''' Fills BMP, creating it when Nothing, by drawing each foreground element in array order at
    ''' the top-left origin. On a setup failure it lowers the busy flag and returns; the caller then
    ''' checks BMP.
    ''' </summary>
    Private Sub Draw_FG_BMP(ByRef BMP As Bitmap)
        Dim GFX As Graphics = Nothing
        If BMP Is Nothing Then
            If CreateOverlayBMP(BMP) = False Then
                Me.bBusyDrawingFG = False
                Exit Sub
            End If
        End If
        If CreateGFX_BMP(BMP, GFX) = False Then
            Me.bBusyDrawingFG = False
            Exit Sub
        End If
        Dim oEl As clsGFXElement
        For Each oEl In Me._ForegroundGfxTemplate.GfxElements
            oEl.GraphicObj_GoDraw(GFX, True, 0, 0, 100, False, True, "")
        Next
        GFX.Dispose()
        GFX = Nothing
    End Sub
    ''' <summary>
    ''' Called to push the foreground overlay to mvp. It returns early when there is no template, no
    ''' elements, or nothing new to draw. Otherwise it renders a fresh bitmap, sends its handle,
    ''' then frees both the handle and the bitmap.
    ''' </summary>
    Public Sub Draw_FGOverlay()
        Dim BMP As Bitmap 'Just to see if we need to actually update this overlay or reuse the previous one we sent to SSI.  (if the tmpBMP isnothing)
        Dim IsError As Boolean = False
        Me.bBusyDrawingFG = True
        If Me._ForegroundGfxTemplate Is Nothing Then
            Me.bBusyDrawingFG = False
            Exit Sub
        Else
            If Me._ForegroundGfxTemplate.GfxElements Is Nothing Then
                Me.bBusyDrawingFG = False
                Exit Sub
            Else
                If Me._ForegroundGfxTemplate.GfxElements.Length = 0 Then
                    Me.bBusyDrawingFG = False
                    Exit Sub
                End If
            End If
        End If
        'Ok there are things to render so get them setup then
        If bThisIsANewFGBug = False Then
            ' A bug that is already on screen is redrawn only when it holds elements whose content
            ' can change, such as live data, date/time or animated GIFs.
            If TemplateHasDynamicVariables(Me._ForegroundGfxTemplate) = False Then
                Me.bBusyDrawingFG = False
                Exit Sub
            End If
        End If

        'Am I tricking it into thinking it holds the bitmap for the first state?
        frmUI.mvp.setClipOptions(Me._3DIndex, _3DLayers.FG_Bug, True, 0, True, False, False)

        ' BMP is still Nothing here, so each call allocates a fresh bitmap rather than reusing
        ' one.
        Draw_FG_BMP(BMP)
        Dim BMP_Pointer As IntPtr = Nothing
        ' OrElse ensures a handle is requested only when a bitmap was actually produced.
        If BMP Is Nothing OrElse Not GetPointerFromBMP(BMP_Pointer, BMP) Then
            If BMP IsNot Nothing Then BMP.Dispose()
            Me.bBusyDrawingFG = False
            Exit Sub
        End If
        Dim IsBugError As Boolean = False
        Try
            ' On abort, the handle and bitmap are released before returning, so nothing is sent to
            ' mvp.
            If frmUI.aborting Then
                If BMP_Pointer <> IntPtr.Zero Then DeleteObject(BMP_Pointer)
                BMP.Dispose()
                Me.bBusyDrawingFG = False
                Exit Sub
            End If
            ' A new bug is queued with setNextBitmap and its result is checked; a refresh of the
            ' current bug uses setBitmap, whose result is not checked.
            If bThisIsANewFGBug = True Then
                If Not frmUI.mvp.setNextBitmap(Me._3DIndex, _3DLayers.FG_Bug, BMP_Pointer.ToInt64) Then IsBugError = True
            Else
                frmUI.mvp.setBitmap(Me._3DIndex, _3DLayers.FG_Bug, BMP_Pointer.ToInt64)
            End If

        Catch ex As Exception
            IsBugError = True
            If ex.Message Is Nothing = False Then
                LOG.AddMSG("ucPlayCntrl->Draw_FGOverlay setNextBMP Exception " & ex.Message.ToString, True)
            Else
                LOG.AddMSG("ucPlayCntrl->Draw_FGOverlay setNextBMP Exception NullMSG", True)
            End If
        End Try
        ' The handle is deleted once the send returns, whether or not the send succeeded.
        If BMP_Pointer <> IntPtr.Zero Then
            Threading.Thread.Sleep(0)
            DeleteObject(BMP_Pointer)
        End If
        BMP.Dispose()
        BMP = Nothing
        ' The new-bug flag is cleared only after a successful send, so a failed first send is
        ' tried again as setNextBitmap on the next draw.
        If IsBugError = False Then Me.bThisIsANewFGBug = False

        'This function ENDS by providing the new SSI GFX Template Data for this overlay.
        'We are done here, SSI now has the new visual on the screen when/if the screen overlay is active again.
        Me.bBusyDrawingFG = False
    End Sub
    ''' <summary>
    ''' Returns True as soon as any element is one of the eleven listed types whose content can
    ''' change between draws. It returns False for Nothing, for a template without elements, or when
    ''' no element matches.
    ''' </summary>
    Private Function TemplateHasDynamicVariables(ByVal tmp As clsGFXTemplate) As Boolean
        If tmp Is Nothing = False Then
            If tmp.GfxElements Is Nothing = False Then
                If tmp.GfxElements.Length > 0 Then 'depend on this value being not -1 until the GFXTemplate is deleted.

                    Dim i1 As Integer = 0
                    For i1 = 0 To tmp.GfxElements.Length - 1 'Cycle through the loaded GFXElements and check their type
                        If tmp.GfxElements(i1).GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF Or tmp.GfxElements(i1).GraphicObjType = clsGFXElement.ObjTypes.DynamicImg Or tmp.GfxElements(i1).GraphicObjType = clsGFXElement.ObjTypes.DynamicObj Or tmp.GfxElements(i1).GraphicObjType = clsGFXElement.ObjTypes.RTD1 Or tmp.GfxElements(i1).GraphicObjType = clsGFXElement.ObjTypes.RTD2 Or tmp.GfxElements(i1).GraphicObjType = clsGFXElement.ObjTypes.StatCrew_Headshot_Guest Or tmp.GfxElements(i1).GraphicObjType = clsGFXElement.ObjTypes.StatCrew_Headshot_Home Or tmp.GfxElements(i1).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or tmp.GfxElements(i1).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or tmp.GfxElements(i1).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Or tmp.GfxElements(i1).GraphicObjType = clsGFXElement.ObjTypes.WebVariable Then
                            Return True
                        End If
                    Next
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Layer 4 selects the background template and layer 6 the foreground; any other layer number
    ''' returns False. For example, (6, WebVariable) is True only if some foreground element has
    ''' that type.
    ''' </summary>
    Public Function HasVariables_ByType(ByVal Layer As Short, ByVal ObjType As clsGFXElement.ObjTypes) As Boolean
        Dim GFX As clsGFXTemplate
        If Layer = 4 Then
            GFX = Me._BackgroundGfxTemplate
        ElseIf Layer = 6 Then
            GFX = Me._ForegroundGfxTemplate
        Else
            Return False
        End If

        If GFX Is Nothing = False Then
            If GFX.GfxElements Is Nothing = False Then
                If GFX.GfxElements.Length > 0 Then 'depend on this value being not -1 until the GFXTemplate is deleted.

                    Dim i1 As Integer = 0
                    For i1 = 0 To GFX.GfxElements.Length - 1 'Cycle through the loaded GFXElements and check their type
                        If GFX.GfxElements(i1).GraphicObjType = ObjType Then
                            Return True
                        End If
                    Next
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Renders the background template the same way Draw_FG_BMP renders the foreground, lowering
    ''' bBusyDrawingBG on a setup failure.
    ''' </summary>
    Private Sub Draw_BG_BMP(ByRef BMP As Bitmap)
        Dim GFX As Graphics = Nothing
        If BMP Is Nothing Then
            If CreateOverlayBMP(BMP) = False Then
                Me.bBusyDrawingBG = False
                Exit Sub
            End If
        End If
        If CreateGFX_BMP(BMP, GFX) = False Then
            Me.bBusyDrawingBG = False
            Exit Sub
        End If
        Dim oEl As clsGFXElement
        For Each oEl In Me._BackgroundGfxTemplate.GfxElements
            'Use top left of screen as position.
            oEl.GraphicObj_GoDraw(GFX, True, 0, 0, 100, False, True, "")
        Next
        GFX.Dispose()
        GFX = Nothing
    End Sub
    ''' <summary>
    ''' Background counterpart of Draw_FGOverlay. It checks abort before touching mvp, and it sets
    ''' clip options only when the bug is new.
    ''' </summary>
    Public Sub Draw_BGOverlay()
        Dim BMP As Bitmap 'Just to see if we need to actually update this overlay or reuse the previous one we sent to SSI.  (if the tmpBMP isnothing)
        Dim IsError As Boolean = False
        Me.bBusyDrawingBG = True
        If Me._BackgroundGfxTemplate Is Nothing Then
            Me.bBusyDrawingBG = False
            Exit Sub
        Else
            If Me._BackgroundGfxTemplate.GfxElements Is Nothing Then
                Me.bBusyDrawingBG = False
                Exit Sub
            Else
                If Me._BackgroundGfxTemplate.GfxElements.Length = 0 Then
                    Me.bBusyDrawingBG = False
                    Exit Sub
                End If
            End If
        End If
        'Ok there are things to render so get them setup then
        If bThisIsANewBGBug = False Then
            If TemplateHasDynamicVariables(Me._BackgroundGfxTemplate) = False Then
                'Wasn't a new bug and will not be updated, so this does NOTHING.  Previous bug stays,
                'as its just a bug already sent in setNextBitmap and active now.
                Me.bBusyDrawingBG = False
                Exit Sub
            End If
        End If


        ' Abort is checked before any mvp call, so an abort leaves the layer untouched.
        If frmUI.aborting Then Me.bBusyDrawingBG = False : Exit Sub
        ' Clip options are set only for a first showing; a refresh leaves the layer's options
        ' unchanged.
        If bThisIsANewBGBug Then
            frmUI.mvp.setClipOptions(Me._3DIndex, _3DLayers.BG_Bug, True, 0, True, False, False)
        End If

        ' BMP starts as Nothing, so a new bitmap is allocated for every draw.
        Draw_BG_BMP(BMP)
        Dim BMP_Pointer As IntPtr = Nothing
        If BMP Is Nothing OrElse Not GetPointerFromBMP(BMP_Pointer, BMP) Then
            If BMP IsNot Nothing Then BMP.Dispose()
            Me.bBusyDrawingBG = False
            Exit Sub
        End If
        Dim IsBugError As Boolean = False
        Try
            If frmUI.aborting Then
                If BMP_Pointer <> IntPtr.Zero Then DeleteObject(BMP_Pointer)
                BMP.Dispose()
                Me.bBusyDrawingBG = False
                Exit Sub
            End If
            ' A new bug goes through setNextBitmap, with the layer's transition, and its failure
            ' is tracked; a refresh replaces the shown bitmap through setBitmap.
            If bThisIsANewBGBug = True Then
                If Not frmUI.mvp.setNextBitmap(Me._3DIndex, _3DLayers.BG_Bug, BMP_Pointer.ToInt64) Then IsBugError = True
            Else
                frmUI.mvp.setBitmap(Me._3DIndex, _3DLayers.BG_Bug, BMP_Pointer.ToInt64)
            End If

        Catch ex As Exception
            IsBugError = True
            If ex.Message Is Nothing = False Then
                LOG.AddMSG("ucPlayCntrl->Draw_BGOverlay setNextBMP Exception " & ex.Message.ToString, True)
            Else
                LOG.AddMSG("ucPlayCntrl->Draw_BGOverlay setNextBMP Exception NullMSG", True)
            End If
        End Try
        ' The handle is freed after the call, whatever its outcome.
        If BMP_Pointer <> IntPtr.Zero Then
            Threading.Thread.Sleep(0)
            DeleteObject(BMP_Pointer)
        End If
        BMP.Dispose()
        BMP = Nothing
        ' Leaving the flag set after a failure makes the next draw retry as a new bug.
        If IsBugError = False Then Me.bThisIsANewBGBug = False

        'This function ENDS by providing the new SSI GFX Template Data for this overlay.
        'We are done here, SSI now has the new visual on the screen when/if the screen overlay is active again.
        Me.bBusyDrawingBG = False
    End Sub

#End Region

#End Region

#Region "Scaler Definitions"
    ''' <summary>
    ''' A value of ExternalScaler above zero means a scaler is configured. The TVOne client uses
    ''' port 10001 and the Analog Way client uses port 10500. Any other positive value falls through
    ''' the Select and sends nothing.
    ''' </summary>
    Private Sub SetExternalScalerWindow(ByVal recNewRectangle As Rectangle)
        Dim sMSG As String
        If CInt(Me.ExternalScaler) > 0 Then
            sMSG = "uc_PlayCntrl->SetExternalScalerWindow: Size as " & recNewRectangle.ToString
            LOG.AddMSG(sMSG, False)

            If CInt(Me.ExternalScaler) > 0 Then
                'Master consoles control a scaler too.
                Select Case ExternalScaler
                    Case clsDisplaySurface.Scalers.TVOne
                        If Me.TVOne Is Nothing Then
                            Me.TVOne = New clsTVOne
                            Me.TVOne.IPAddress = Me.ExternalScalerIP
                            Me.TVOne.IPPort = 10001
                        End If
                        Me.TVOne.SetParams(recNewRectangle)
                    Case clsDisplaySurface.Scalers.AnalogWay_PLS300
                        If Me.AnalogWayPLS300 Is Nothing Then
                            Me.AnalogWayPLS300 = New clsAnalogWay
                            Me.AnalogWayPLS300.IPAddress = Me.ExternalScalerIP
                            Me.AnalogWayPLS300.IPPort = 10500
                        End If
                        Me.AnalogWayPLS300.SetParams(recNewRectangle)
                End Select
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same dispatch and lazy client creation as SetExternalScalerWindow, without logging, sending
    ''' the full-screen rectangle.
    ''' </summary>
    Private Sub ReturnExternalScalerToFullScreen(ByVal recFullScreen As Rectangle)
        If CInt(Me.ExternalScaler) > 0 Then
            'Master consoles control a scaler too.
            Select Case Me.ExternalScaler
                Case clsDisplaySurface.Scalers.TVOne
                    If Me.TVOne Is Nothing Then
                        Me.TVOne = New clsTVOne
                        Me.TVOne.IPAddress = Me.ExternalScalerIP
                        Me.TVOne.IPPort = 10001
                    End If
                    Me.TVOne.SetParams(recFullScreen)
                Case clsDisplaySurface.Scalers.AnalogWay_PLS300
                    If Me.AnalogWayPLS300 Is Nothing Then
                        Me.AnalogWayPLS300 = New clsAnalogWay
                        Me.AnalogWayPLS300.IPAddress = Me.ExternalScalerIP
                        Me.AnalogWayPLS300.IPPort = 10500
                    End If
                    Me.AnalogWayPLS300.SetParams(recFullScreen)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' TVOne returns without sending anything or updating myScalerChromaState; only the Analog Way
    ''' path sends the switch and records it.
    ''' </summary>
    Private Sub ScalerChromaControl(ByVal ChromaEnabled As Boolean)
        If CInt(Me.ExternalScaler) > 0 Then
            'Master consoles control a scaler too.
            Select Case Me.ExternalScaler
                Case clsDisplaySurface.Scalers.TVOne
                    Return 'Not setup for chroma.
                Case clsDisplaySurface.Scalers.AnalogWay_PLS300
                    If Me.AnalogWayPLS300 Is Nothing Then
                        Me.AnalogWayPLS300 = New clsAnalogWay
                        Me.AnalogWayPLS300.IPAddress = Me.ExternalScalerIP
                        Me.AnalogWayPLS300.IPPort = 10500
                    End If
                    Me.AnalogWayPLS300.ChromaOnOff(ChromaEnabled)
                    Me.myScalerChromaState = ChromaEnabled
            End Select
        End If
    End Sub
#End Region

    ''' <summary>
    ''' The button stays disabled while Hide_FGBug runs, so repeated clicks cannot start a second
    ''' hide until it returns.
    ''' </summary>
    Private Sub cLblMBtn_Stop_FGBug_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles cLblMBtn_Stop_FGBug.MouseUp
        cLblMBtn_Stop_FGBug.Enabled = False
        Hide_FGBug(False)
        cLblMBtn_Stop_FGBug.Enabled = True
    End Sub

    ''' <summary>
    ''' Same pattern for the background bug: the button is disabled while Hide_BGBug runs and
    ''' re-enabled after it returns.
    ''' </summary>
    Private Sub cLblMBtn_Stop_BGBug_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles cLblMBtn_Stop_BGBug.MouseUp
        cLblMBtn_Stop_BGBug.Enabled = False
        Hide_BGBug(False)
        cLblMBtn_Stop_BGBug.Enabled = True
    End Sub

End Class
