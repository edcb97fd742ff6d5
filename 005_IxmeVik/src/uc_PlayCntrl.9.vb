' Runs the "bug" graphics layers of one playback control: it plays an optional intro clip on the
' foreground intro video layer, swaps background templates in and out, and draws foreground and
' background overlays that are handed to the player as GDI bitmap handles. Load_BackgroundBugs
' clears the old template through RemoveExisting_BGTemplate, preloads APNG strips and marks
' whether the bug is new. Draw_FGOverlay and Draw_BGOverlay each keep a bitmap sized to the
' display and fill it through Draw_FGBG_BMP. That method re-rasterises changed elements in
' parallel on the thread pool, then repaints only the dirty areas in order. The bThisIsANew*Bug
' flags choose between queuing a bitmap with setNextBitmap and replacing it in place with
' setBitmap.
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Imaging
Imports BulbLibrary.MifareUltralight
Imports System.Threading
Imports System

Partial Public Class uc_PlayCntrl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Plays the template's intro clip on the FG_BugIntro layer and, for a non-looping clip, blocks
    ''' until the clip is nearly finished; when the template has no intro path, it empties that
    ''' layer instead. It runs on the calling thread and pumps messages with Application.DoEvents,
    ''' so frmUI.aborting can change while it waits, and every stage checks that flag before going
    ''' on.
    ''' </summary>
    Private Sub PlayIntroVideo_FG(ByVal tmpGFX As clsGFXTemplate)

        If tmpGFX Is Nothing = False Then
            If tmpGFX.BugIntroVideo.Trim <> "" Then

                If frmUI.aborting = False Then
                    'Close any Clips currently loaded in Bug 2 Video Layer
                    If frmUI.mvp.getClipFileName(_3DIndex, _3DLayers.FG_BugIntro).Trim() <> "" Then
                        ' Closing first keeps an older intro clip from staying on the layer when
                        ' the new file is missing or fails to open.
                        frmUI.mvp.closeClip(_3DIndex, _3DLayers.FG_BugIntro)
                    End If

                    ' A path that does not exist leaves the layer empty, because the close above
                    ' has already run.
                    If modGlobals.glob_FileExists(tmpGFX.BugIntroVideo.Trim) Then

                        If frmUI.aborting = False Then

                            'Set Click to Fit for the Video Bug
                            frmUI.mvp.setNextClipResizeOption(_3DIndex, _3DLayers.FG_BugIntro, _ResizeOptions._Stretch, 0)

                            'Set Play To End behavior for the Bug2 Layer.
                            Dim iBUg2LoopMode As Integer = 0

                            ' Loop mode is 0 for a looping clip and 1 for play-to-end;
                            ' Draw_FGOverlay also passes 0 for the looping FG_Bug layer.
                            If tmpGFX.BugIntroVideoLoop = False Then
                                iBUg2LoopMode = 1
                            End If

                            If Not frmUI.aborting() Then
                                ' These are "next clip" options, so they must be set before
                                ' openClip to apply to the clip opened below.
                                frmUI.mvp.setNextClipOptions(_3DIndex, _3DLayers.FG_BugIntro, True, iBUg2LoopMode, True, False, False)

                                'Open the Clip. 
                                frmUI.mvp.openClip(_3DIndex, _3DLayers.FG_BugIntro, tmpGFX.BugIntroVideo)

                                'Prepare to Wait until the Clip is finished loading. Wait a maximum of 5 seconds.
                                Dim dtStartOpenWait As DateTime = Now
                                ' Polls every 50 ms for up to 5 seconds. If the clip never reaches
                                ' Running, the method falls through without waiting for playback.
                                Do Until (Now >= dtStartOpenWait.AddSeconds(5)) Or (frmUI.mvp.getCurrentClipStatus(_3DIndex, _3DLayers.FG_BugIntro) = _PlayerState.Running) Or frmUI.aborting
                                    Thread.Sleep(50)
                                    Application.DoEvents()
                                Loop

                                If frmUI.aborting = False Then
                                    ' A looping clip is left running and the method returns right
                                    ' away; only a play-to-end clip makes the caller wait.
                                    If frmUI.mvp.getCurrentClipStatus(_3DIndex, _3DLayers.FG_BugIntro) = _PlayerState.Running Then
                                        'The media was opened. Run it to completion if IT's IS NOT MEANT TO LOOP
                                        If tmpGFX.BugIntroVideoLoop = False Then
                                            Dim dblLength As Double = 0
                                            Dim dblPosition As Double = 0
                                            If frmUI.aborting = False Then
                                                ' Duration and position are treated as seconds,
                                                ' since the duration is also passed to AddSeconds
                                                ' below. A zero or negative duration skips the wait
                                                ' entirely.
                                                dblLength = frmUI.mvp.getClipDuration(_3DIndex, _3DLayers.FG_BugIntro, True)

                                                If dblLength > 0 Then
                                                    If frmUI.aborting = False Then
                                                        dblPosition = frmUI.mvp.getClipPosition(_3DIndex, _3DLayers.FG_BugIntro, True)

                                                        Dim dtStartPlayWait As DateTime = Now

                                                        ' Stops once less than half a second remains or once
                                                        ' wall-clock time passes the clip length. Example:
                                                        ' with length 12.0 and position 0, the loop ends
                                                        ' when position reaches 11.5 or after 12 s,
                                                        ' whichever comes first, so a stalled position
                                                        ' cannot hang the caller.
                                                        Do Until ((dblLength - dblPosition) < 0.5) Or (Now > dtStartPlayWait.AddSeconds(dblLength)) Or frmUI.aborting
                                                            If frmUI.aborting Then
                                                                Exit Sub
                                                            End If

                                                            'Wait for Clip to Complete
                                                            dblPosition = frmUI.mvp.getClipPosition(_3DIndex, _3DLayers.FG_BugIntro, True)
                                                            Application.DoEvents()
                                                            Thread.Sleep(50)
                                                        Loop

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
            Else

                ' With no intro path set, any clip left from an earlier template is closed so it
                ' does not keep playing under the new one.
                If frmUI.aborting = False Then
                    If frmUI.mvp.getClipFileName(_3DIndex, _3DLayers.FG_BugIntro).Trim() <> "" Then
                        frmUI.mvp.closeClip(_3DIndex, _3DLayers.FG_BugIntro)
                    End If
                End If
            End If

        End If

    End Sub
    ''' <summary>
    ''' Preloads animated PNG strips for foreground elements whose type is Animated_GIF, whose path
    ''' ends in ".apng" (case-sensitive) and whose file exists. An element that already has an
    ''' animator reuses it and simply reloads from the current path.
    ''' </summary>
    Private Sub LoadAPNGs_FG(ByVal tmpGFX As clsGFXTemplate)

        If tmpGFX Is Nothing = False Then
            'Set up any APNG's for this GFX Template
            Dim ItemElement As New clsGFXElement
            For Each ItemElement In tmpGFX.GfxElements
                If ItemElement Is Nothing = False Then
                    ' All three conditions are evaluated with And, not AndAlso, so the file check
                    ' runs even for elements that are not APNGs.
                    If ItemElement.GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF And ItemElement.GraphicObjMediaPath.EndsWith(".apng") And modGlobals.glob_FileExists(ItemElement.GraphicObjMediaPath) Then
                        'Will Attempt to Load The ANimated PNG
                        If ItemElement.Gif_Animatior Is Nothing Then
                            ' Created on demand, so an element keeps its animator across template
                            ' reloads.
                            ItemElement.Gif_Animatior = New clsGifAnimator
                        End If
                        ItemElement.Gif_Animatior.GIFPath = ItemElement.GraphicObjMediaPath
                        ItemElement.Gif_Animatior.LoadGif()

                    End If
                End If
            Next

        End If

    End Sub
    ''' <summary>
    ''' Makes tmpGFX the active background template. The old one is torn down first, then APNG
    ''' strips are preloaded and the statistics block-move timer is restarted. Finally the method
    ''' records whether the bug is new, which decides between setNextBitmap and setBitmap in
    ''' Draw_BGOverlay.
    ''' </summary>
    Private Sub Load_BackgroundBugs(ByVal tmpGFX As clsGFXTemplate, ByVal TemplateName As String)

        If tmpGFX Is Nothing = False Then
            'The requested template is available. Attempt to remove any existing Graphics and Video.
            If _BackgroundGfxTemplate Is Nothing = False Then
                ' Must run before _BackgroundGfxTemplate is reassigned, because
                ' RemoveExisting_BGTemplate works on that field and sets it to Nothing.
                RemoveExisting_BGTemplate()
            End If
            'Start Displaying the New Bug Template.

            'We have background Graphics. Setup par 4 background graphics layer update timer...
            If tmpGFX.GfxElements Is Nothing = False Then
                If tmpGFX.GfxElements.Length > 0 Then
                    ' Strips are loaded before the block-move timer restarts, so the first timed
                    ' update finds them ready.
                    LoadAPNGs_BG(tmpGFX)

                    ' The timer is stopped while the interval values and the block pointer are
                    ' reset, so no tick can run on half-updated state. ApplyResultsBlockMove then
                    ' applies the first block at once instead of waiting a full interval.
                    frmUI.UcStatCrew1.tmrBlockMove.Enabled = False
                    frmUI.UcStatCrew1.UpdateBlockIntervalValues()

                    frmUI.UcStatCrew1.iLastPointer_Blocks = 1

                    frmUI.UcStatCrew1.ApplyResultsBlockMove()

                    'Start the timer for the Par 4 Graphics blocking updates.
                    frmUI.UcStatCrew1.tmrBlockMove.Enabled = True

                End If
            End If

            'Unless we confirm otherwise, we'll treat this as a new background "bug". 
            If cLblMBtn_Stop_BGBug.Text.Trim.ToUpper = TemplateName Then
                ' The label still holds the previous template name here, because it is only set
                ' further down. Only the label side is trimmed and upper-cased, so a match needs
                ' TemplateName to arrive in that form; a match means the same bug is being
                ' reloaded and is updated in place.
                bThisIsANewBGBug = False
            Else
                bThisIsANewBGBug = True
            End If

            'Set the new template as the current background bug.
            _BackgroundGfxTemplate = tmpGFX
            ' Only the local parameter is cleared; the template object itself is now held by
            ' _BackgroundGfxTemplate.
            tmpGFX = Nothing

            ' Setting the label to TemplateName is what the next call compares against when it
            ' decides whether its bug is new.
            cLblMBtn_Stop_BGBug.ButtonType = cLblMediaButton.MediaButtonType.StopButton
            SetLabelText_ThreadSafe(Me.cLblMBtn_Stop_BGBug, TemplateName)


        End If

    End Sub
    ''' <summary>
    ''' Tears down the current background template and ends with _BackgroundGfxTemplate set to
    ''' Nothing. It needs that field to be non-null on entry, as Load_BackgroundBugs checks. It
    ''' returns early if frmUI.aborting is set during the player calls, leaving the template and its
    ''' bitmaps in place.
    ''' </summary>
    Private Sub RemoveExisting_BGTemplate()

        ' Without this default, an empty transition name would be passed to setNextClipTransition
        ' below.
        If sLastUsedBGBugTransition.Trim = "" Then
            'Make sure we at least have a fallback transition - for the Graphics Bug Layer and the Background Video Bug (Bug 3)
            sLastUsedBGBugTransition = "Crossfade"
        End If

        'BG Bug Cleanup
        If _BackgroundGfxTemplate.BugIntroVideo.Trim <> "" Then

            Try
                If frmUI.aborting = False Then
                    ' Queues the transition that the next BG_Bug change uses; 0.3 is passed
                    ' through as the transition's timing argument.
                    frmUI.mvp.setNextClipTransition(_3DIndex, _3DLayers.BG_Bug, sLastUsedBGBugTransition, 0.3)
                Else
                    Exit Sub    'from RemoveExistingBG
                End If
                'Ensure Theres nothing lingering in the BG Bug BMP layer
                If frmUI.aborting = False Then
                    ' A zero handle is queued as the next bitmap so nothing from the outgoing
                    ' template stays on the BG_Bug bitmap layer.
                    If frmUI.mvp.setNextBitmap(_3DIndex, _3DLayers.BG_Bug, IntPtr.Zero.ToInt64) = False Then
                        LOG.AddMSG("usPlayCntrl->PassTemplateXML-> Hide RunningBug Failed", True)
                    End If
                Else
                    Exit Sub    'from RemoveExistingBG
                End If
            Catch ex As Exception
                If ex.Message Is Nothing = False Then
                    LOG.AddMSG("usPlayCntrl->PassTemplateXML SetBMP Failed " & ex.Message.ToString, True)
                Else
                    LOG.AddMSG("usPlayCntrl->PassTemplateXML SetBMP Failed", True)
                End If
            End Try
        End If


        'Cleanup any content left behind.

        'Clear Down any Graphic Elements


        Dim iTmp As Integer = 0
        ' Scaled bitmaps and APNG film strips hold GDI+ memory, so they are disposed and set to
        ' Nothing. That way no later draw can reach a disposed image through this template.
        If _BackgroundGfxTemplate.GfxElements Is Nothing = False Then
            For iTmp = 0 To _BackgroundGfxTemplate.GfxElements.Length - 1
                If _BackgroundGfxTemplate.GfxElements(iTmp) Is Nothing = False Then
                    If _BackgroundGfxTemplate.GfxElements(iTmp).ScaledBMP Is Nothing = False Then
                        _BackgroundGfxTemplate.GfxElements(iTmp).ScaledBMP.Dispose()
                        _BackgroundGfxTemplate.GfxElements(iTmp).ScaledBMP = Nothing
                    End If

                    If Not (_BackgroundGfxTemplate.GfxElements(iTmp).Gif_Animatior Is Nothing) Then
                        If Not (_BackgroundGfxTemplate.GfxElements(iTmp).Gif_Animatior.bPNGFramesVertFilmStrip Is Nothing) Then
                            With _BackgroundGfxTemplate.GfxElements(iTmp).Gif_Animatior
                                .bPNGFramesVertFilmStrip.Dispose()
                                .bPNGFramesVertFilmStrip = Nothing
                            End With
                        End If
                    End If
                End If
            Next
        End If

        ' Clearing the field makes Draw_BGOverlay exit early until Load_BackgroundBugs assigns a
        ' new template.
        _BackgroundGfxTemplate = Nothing

    End Sub
    ''' <summary>
    ''' Background counterpart of LoadAPNGs_FG. It checks that the file exists first, then checks
    ''' for the Animated_GIF type and the ".apng" suffix, and loads or reuses the element's
    ''' animator.
    ''' </summary>
    Private Sub LoadAPNGs_BG(ByVal tmpGFX As clsGFXTemplate)

        If tmpGFX Is Nothing = False Then
            'Set up any APNG's for this GFX Template
            Dim ItemElement As New clsGFXElement
            For Each ItemElement In tmpGFX.GfxElements
                If ItemElement Is Nothing = False Then

                    ' An element whose media file is missing is skipped, as in the foreground
                    ' loader; later elements are still loaded.
                    If modGlobals.glob_FileExists(ItemElement.GraphicObjMediaPath) = False Then
                        Continue For
                    Else
                        ' The ".apng" check is case-sensitive, so a path ending ".APNG" is not
                        ' preloaded.
                        If ItemElement.GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF And ItemElement.GraphicObjMediaPath.EndsWith(".apng") Then
                            'Will Attempt to Load The ANimated PNG
                            If ItemElement.Gif_Animatior Is Nothing Then
                                ItemElement.Gif_Animatior = New clsGifAnimator
                            End If
                            ItemElement.Gif_Animatior.GIFPath = ItemElement.GraphicObjMediaPath
                            ItemElement.Gif_Animatior.LoadGif()

                        End If
                    End If

                End If
            Next

        End If

    End Sub
    ''' <summary>
    ''' Replaces BMP with a transparent-capable 32bpp ARGB bitmap of the display's sign size. Any
    ''' bitmap passed in is disposed first, so once the display checks pass, a False result leaves
    ''' the caller's reference as Nothing. Example: a 1920×1080 sign gives 1920·1080·4 = 8,294,400
    ''' bytes of pixel data.
    ''' </summary>
    Private Function CreateOverlayBMP(ByRef BMP As Bitmap) As Boolean
        Dim bError As Boolean = False
        'Activity on the graphics bug requested
        If _3DIndex < 0 Then
            'No index defined for this instance
            Return False
        Else
            If Displays Is Nothing Then
                Return False
            ElseIf Displays.Length <= _3DIndex Then
                'Display Settings Not Loaded
                Return False
            Else

                'We have Instance ID AND Display Settings. Carry on
                If BMP Is Nothing = False Then
                    ' The old bitmap is released before the size checks, so even a False return
                    ' for bad sizes does not leak it.
                    Try
                        BMP.Dispose()
                    Catch ex As Exception

                    End Try
                    BMP = Nothing
                End If

                ' A zero or negative dimension means the display settings are incomplete; creating
                ' a bitmap with such sizes would throw.
                If Displays(_3DIndex).Sign_Width <= 0 Or Displays(_3DIndex).Sign_Height <= 0 Then
                    'Incomplete Display Settings
                    Return False
                Else
                    'Create the bitmap.
                    Try
                        BMP = New Bitmap(Displays(_3DIndex).Sign_Width, Displays(_3DIndex).Sign_Height, PixelFormat.Format32bppArgb)
                    Catch ex As Exception
                        LOG.AddMSG("ucPlayCntrl->DrawOverlay Error creating bitmap. ", True)
                        bError = True
                    End Try
                    If bError = True Then
                        If BMP Is Nothing = False Then
                            BMP.Dispose()
                        End If
                        BMP = Nothing
                        Return False
                    Else
                        Return True
                    End If
                End If

            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Opens a Graphics on BMP with speed-first quality settings; the caller owns the returned
    ''' Graphics and must dispose it. SourceOver compositing blends each element's alpha over what
    ''' is already drawn, so element order decides stacking.
    ''' </summary>
    Private Function CreateGFX_BMP(ByRef BMP As Bitmap, ByRef GFX As Graphics) As Boolean

        Dim bError As Boolean = False

        If BMP Is Nothing Then
            Return False

        Else
            Try
                ' On failure GFX is set to Nothing, so callers can rely on a False result never
                ' leaving a half-made Graphics behind.
                GFX = Graphics.FromImage(BMP)
            Catch ex As Exception
                bError = True
            End Try

            If bError = False And GFX Is Nothing = False Then
                With GFX
                    .CompositingQuality = CompositingQuality.HighSpeed
                    .SmoothingMode = SmoothingMode.HighSpeed
                    .InterpolationMode = InterpolationMode.Low
                    .CompositingMode = CompositingMode.SourceOver
                    .PixelOffsetMode = PixelOffsetMode.HighSpeed
                End With
                Return True

            Else
                GFX = Nothing
                Return False
            End If

        End If

        Return False

    End Function
    ''' <summary>
    ''' Converts BMP into a GDI HBITMAP handle for the player. Each non-zero handle returned must
    ''' later be released with CleanupBitmapPointer, or GDI objects accumulate with every frame.
    ''' </summary>
    Private Function GetPointerFromBMP(ByRef iPTR As IntPtr, ByRef BMP As Bitmap) As Boolean

        If BMP Is Nothing Then
            iPTR = IntPtr.Zero
            Return False

        Else
            Try
                ' The colour argument is the background used where pixels are transparent; here it
                ' is fully transparent black.
                iPTR = BMP.GetHbitmap(Color.FromArgb(0, 0, 0, 0))
                If iPTR = IntPtr.Zero Then
                    Return False
                Else
                    Return True
                End If
            Catch ex As Exception
                iPTR = IntPtr.Zero
                Return False
            End Try

        End If

        Return False

    End Function
    ''' <summary>
    ''' Renders the foreground template into a cached display-sized bitmap and hands it to the
    ''' player's FG_Bug layer. Each early exit resets bBusyDrawingFG, so code that waits on that
    ''' flag is not left blocked when there is nothing to draw.
    ''' </summary>
    Public Sub Draw_FGOverlay()

        'MAKE SURE DISPLAYS EXIST AND HAVE A REAL RESOLUTION. ELSE ABORT
        If Displays Is Nothing Then
            bBusyDrawingFG = False
            Exit Sub
        End If
        If Displays.Length <= 0 Then
            bBusyDrawingFG = False
            Exit Sub
        End If

        ' Uses Displays(_3DIndex) directly; the guards above only check that the array is
        ' non-empty.
        If Displays(_3DIndex).Sign_Width <= 0 OrElse Displays(_3DIndex).Sign_Height <= 0 Then
            bBusyDrawingFG = False
            Exit Sub
        End If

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

        'Make Sure Bug2 Clip Loops (this code doesn't exist until a call from bug player. may move to actual call locations)
        frmUI.mvp.setClipOptions(_3DIndex, _3DLayers.FG_Bug, True, 0, True, False, False)

        'Make sure my Private/Friend appropriate sized Bitmap is available to the Function at hand.
        Dim iBMPW As Int32 = Displays(_3DIndex).Sign_Width
        ' The cached bitmap persists between calls, because partial redraws in Draw_FGBG_BMP keep
        ' the pixels of unchanged elements from earlier frames.
        Dim iBMPH As Int32 = Displays(_3DIndex).Sign_Height

        ' The bitmap is only reallocated when the sign size changes. Example: going from 1920×1080
        ' to 1280×720 disposes the old bitmap and creates a new 1280×720 one.
        If _cachedFGBitmap Is Nothing OrElse _cachedFGBitmap.Width <> iBMPW OrElse _cachedFGBitmap.Height <> iBMPH Then
            If _cachedFGBitmap IsNot Nothing Then _cachedFGBitmap.Dispose()
            _cachedFGBitmap = New Bitmap(iBMPW, iBMPH, PixelFormat.Format32bppArgb)
        End If

        Dim bFailed As Boolean = False
        ' Set just before drawing and cleared at the end, including after a caught exception.
        bBusyDrawingFG = True

        Dim zIntPtr As IntPtr = IntPtr.Zero
        Try
            Draw_FGBG_BMP(_cachedFGBitmap, _3DLayers.FG_Bug)
            ' The Boolean result is ignored; success is judged by whether the handle came back
            ' non-zero.
            GetPointerFromBMP(zIntPtr, _cachedFGBitmap)

            If zIntPtr = IntPtr.Zero = False Then
                ' A new bug is queued with setNextBitmap, and a failure keeps the flag True so the
                ' next call tries again. An existing bug is replaced in place with setBitmap,
                ' whose result is not checked.
                If bThisIsANewFGBug = True Then
                    If Not frmUI.mvp.setNextBitmap(_3DIndex, _3DLayers.FG_Bug, zIntPtr.ToInt64) Then bFailed = True
                Else
                    frmUI.mvp.setBitmap(_3DIndex, _3DLayers.FG_Bug, zIntPtr.ToInt64)
                End If
            Else
                bFailed = True
            End If
        Catch ex As Exception
            bFailed = True 'Allow it to cycle again - don't permit a bad draw to "stick"
            If ex.Message Is Nothing = False Then
                LOG.AddMSG("ucPlayCntrl->Draw_FGOverlay setNextBMP Exception " & ex.Message.ToString, True)
            Else
                LOG.AddMSG("ucPlayCntrl->Draw_FGOverlay setNextBMP Exception NullMSG", True)
            End If
        End Try

        ' The handle is deleted right after the player call on every path, including after
        ' exceptions, so each call creates and frees exactly one HBITMAP.
        CleanupBitmapPointer(zIntPtr)

        ' Only a successful hand-off ends "new bug" mode; from then on, updates go through
        ' setBitmap.
        If bFailed = False Then
            bThisIsANewFGBug = False
        End If

        bBusyDrawingFG = False

    End Sub
    ''' <summary>
    ''' Frees a GDI handle made by GetPointerFromBMP. ByRef lets it zero the caller's variable in
    ''' the Finally block, so a second call on the same variable does nothing instead of deleting
    ''' twice. A zero handle is skipped.
    ''' </summary>
    Private Sub CleanupBitmapPointer(ByRef pointer As IntPtr)
        If pointer <> IntPtr.Zero Then
            Try
                DeleteObject(pointer)
            Catch ex As Exception
                LOG.AddMSG("ucPlayCntrl->CleanupBitmapPointer Exception: " & ex.Message, True)
            Finally
                pointer = IntPtr.Zero
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Returns True when any element has one of eleven types whose content can change while the
    ''' template is shown, such as animated images, statistics fields, RTD values, system date/time
    ''' or web variables. A null template, a null element list or an empty list all give False.
    ''' </summary>
    Private Function TemplateHasDynamicVariables(ByVal tmp As clsGFXTemplate) As Boolean

        Dim iptr As Integer = 0

        If tmp Is Nothing Then
            Return False
        ElseIf tmp.GfxElements Is Nothing Then
            Return False
        ElseIf tmp.GfxElements.Length > 0 Then
            For iptr = 0 To tmp.GfxElements.Length - 1
                If tmp.GfxElements(iptr) IsNot Nothing Then
                    ' Uses Or rather than OrElse, so all eleven comparisons are evaluated for each
                    ' element before deciding.
                    If tmp.GfxElements(iptr).GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF Or
                            tmp.GfxElements(iptr).GraphicObjType = clsGFXElement.ObjTypes.DynamicImg Or
                            tmp.GfxElements(iptr).GraphicObjType = clsGFXElement.ObjTypes.DynamicObj Or
                            tmp.GfxElements(iptr).GraphicObjType = clsGFXElement.ObjTypes.RTD1 Or
                            tmp.GfxElements(iptr).GraphicObjType = clsGFXElement.ObjTypes.RTD2 Or
                            tmp.GfxElements(iptr).GraphicObjType = clsGFXElement.ObjTypes.StatCrew_Headshot_Guest Or
                            tmp.GfxElements(iptr).GraphicObjType = clsGFXElement.ObjTypes.StatCrew_Headshot_Home Or
                            tmp.GfxElements(iptr).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or
                            tmp.GfxElements(iptr).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or
                            tmp.GfxElements(iptr).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Or
                            tmp.GfxElements(iptr).GraphicObjType = clsGFXElement.ObjTypes.WebVariable Then
                        Return True
                    End If
                End If
            Next
            Return False
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Reports whether the template on the chosen layer has any element of exactly ObjType. Layer 4
    ''' selects the background template and 6 the foreground one; any other value, or a missing
    ''' template or element list, returns False. Example: (6, WebVariable) is True only if the
    ''' foreground template holds a WebVariable element.
    ''' </summary>
    Public Function HasVariables_ByType(ByVal Layer As Short, ByVal ObjType As clsGFXElement.ObjTypes) As Boolean
        Dim tmpTemplate As clsGFXTemplate
        If Layer = 4 Then
            tmpTemplate = _BackgroundGfxTemplate
        ElseIf Layer = 6 Then
            tmpTemplate = _ForegroundGfxTemplate
        Else
            Return False
        End If

        If tmpTemplate Is Nothing Then Return False

        If tmpTemplate.GfxElements Is Nothing Then
            Return False

        ElseIf tmpTemplate.GfxElements.Length > 0 Then
            Dim j As Integer
            For j = 0 To tmpTemplate.GfxElements.Length - 1
                If tmpTemplate.GfxElements(j) IsNot Nothing AndAlso tmpTemplate.GfxElements(j).GraphicObjType = ObjType Then
                    Return True
                End If
            Next
            Return False
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Composes one frame of the FG or BG template into BMP in three phases. First it sorts visible
    ''' elements and collects dirty rectangles. Next it re-rasterises the elements that need it, in
    ''' parallel. Last it clears and repaints on this thread, either the whole bitmap or only the
    ''' dirty areas. When nothing changed, nothing is cleared or drawn and BMP keeps its earlier
    ''' pixels.
    ''' </summary>
    Private Sub Draw_FGBG_BMP(ByRef BMP As Bitmap, ByVal _Layer As _3DLayers)

        ' Any other layer returns without touching BMP.
        If _Layer = _3DLayers.BG_Bug = False And _Layer = _3DLayers.FG_Bug = False Then Exit Sub

        Dim ItemTemplate As clsGFXTemplate = Nothing
        If _Layer = _3DLayers.BG_Bug Then
            ItemTemplate = _BackgroundGfxTemplate
        Else
            ItemTemplate = _ForegroundGfxTemplate
        End If

        If ItemTemplate Is Nothing Then Exit Sub
        If ItemTemplate.GfxElements Is Nothing Then Exit Sub

        Dim bmpOverlay As Boolean = False

        ' If no bitmap is supplied, one is created here; through ByRef the caller receives it and
        ' then owns it.
        If BMP Is Nothing Then
            bmpOverlay = CreateOverlayBMP(BMP)
            If bmpOverlay = False Then
                Exit Sub
            End If
        Else
            'We've passed an already sized Overlay. Proceed accordingly
            bmpOverlay = True
        End If

        Dim g As Graphics = Nothing
        If CreateGFX_BMP(BMP, g) = False Then
            Exit Sub
        End If

        ' elementsToRender holds only the elements whose cached bitmap must be rebuilt;
        ' allVisibleElements holds every visible one and drives the draw phase.
        Dim elementsToRender As New System.Collections.Generic.List(Of uc_PlayCntrl.ElementRenderInfo)()
        Dim allVisibleElements As New System.Collections.Generic.List(Of uc_PlayCntrl.ElementRenderInfo)()
        ' Collect dirty rectangles for partial redraw (visibility toggles, etc.)
        Dim allDirtyRects As New System.Collections.Generic.List(Of System.Drawing.Rectangle)()
        Dim bHasVisibilityChanges As Boolean = False
        For Each itemCopy In ItemTemplate.GfxElements
            If itemCopy IsNot Nothing Then
                ' A change in visibility adds the element's bounds as dirty whether it appears or
                ' disappears, so a hidden element's old pixels are cleared.
                Dim bIsVisible As Boolean = itemCopy.CheckRulesVisible(True)
                ' Detect visibility state changes across ALL elements
                If itemCopy.CheckVisibilityChanged(bIsVisible) Then
                    allDirtyRects.Add(itemCopy.BoundingRectangle)
                    bHasVisibilityChanges = True
                End If
                If bIsVisible Then
                    Dim renderInfo As New uc_PlayCntrl.ElementRenderInfo()
                    renderInfo.Element = itemCopy
                    ' UI values are cached here on the calling thread before the worker threads
                    ' render, so the workers do not read them directly.
                    itemCopy.CacheUIValues()
                    renderInfo.ResolvedText = itemCopy.GetResolvedText()
                    ' NeedsRender decides whether the element's cached bitmap is rebuilt;
                    ' CheckDirtyState separately decides whether its area on the shared bitmap
                    ' must be repainted.
                    renderInfo.NeedsRender = itemCopy.NeedsRender(renderInfo.ResolvedText)
                    ' Check for content-driven dirty rect changes (even static elements may change)
                    If itemCopy.CheckDirtyState(renderInfo.ResolvedText) Then
                        allDirtyRects.Add(itemCopy.BoundingRectangle)
                        bHasVisibilityChanges = True
                    End If
                    allVisibleElements.Add(renderInfo)
                    If renderInfo.NeedsRender Then
                        elementsToRender.Add(renderInfo)
                    End If
                End If
            End If
        Next

        ' The render phase is skipped when no element needs re-rasterising; the draw phase then
        ' reuses each element's existing cached bitmap.
        If elementsToRender.Count > 0 Then
            Dim bmpState = New uc_PlayCntrl.RenderResultState()
            bmpState.SavedElementIds = New System.Collections.Concurrent.ConcurrentBag(Of Integer)()
            Try
                Dim sWorker As Integer
                Dim sCompletionPort As Integer

                System.Threading.ThreadPool.GetMinThreads(sWorker, sCompletionPort)

                Dim sMaxWorker As Integer
                Dim sMaxCompletionPort As Integer

                System.Threading.ThreadPool.GetMaxThreads(sMaxWorker, sMaxCompletionPort)

                ' Raises the pool minimum so the queued items start at once rather than waiting
                ' for thread-pool ramp-up. Example: 20 elements give max(24, 16) = 24 minimum
                ' workers and at least 48 maximum. These settings are process-wide and stay in
                ' effect after this call.
                Dim WantedThreads As Integer = Math.Max(elementsToRender.Count() + 4, 16)

                System.Threading.ThreadPool.SetMinThreads(WantedThreads, sCompletionPort)
                System.Threading.ThreadPool.SetMaxThreads(Math.Max(sMaxWorker, WantedThreads * 2), sMaxCompletionPort)

                Dim bmpState_basic = New uc_PlayCntrl.RenderBatchState()
                bmpState_basic.Results = bmpState
                ' The countdown starts at the number of queued items, so each RenderWorkItem.Run
                ' must signal it once for Wait to return.
                bmpState_basic.Countdown = New System.Threading.CountdownEvent(elementsToRender.Count())

                Try
                    For Each renderItem In elementsToRender
                        Dim pooledState = New uc_PlayCntrl.RenderWorkItem()
                        pooledState.Batch = bmpState_basic
                        pooledState.RenderInfo = renderItem
                        System.Threading.ThreadPool.QueueUserWorkItem(AddressOf pooledState.Run)
                    Next

                    ' Blocks with no timeout until every element is rendered; the draw phase needs
                    ' the finished cached bitmaps.
                    bmpState_basic.Countdown.Wait()
                Finally
                    If bmpState_basic.Countdown IsNot Nothing Then
                        bmpState_basic.Countdown.Dispose()
                    End If
                End Try

                ' Copy ConcurrentBag to array immediately while still on this thread
                Dim ArrayElementsSaved As Object = bmpState.SavedElementIds.Distinct().ToArray()

                Dim longArrayGfxElementsSaved(ArrayElementsSaved.Length() - 1) As String

                For iTmp As Integer = 0 To ArrayElementsSaved.Length() - 1
                    longArrayGfxElementsSaved(iTmp) = ArrayElementsSaved(iTmp).ToString()
                Next

            Catch ex As Exception
                ' Silent error handling 
            End Try
        End If


        ' Determine if first-ever full paint is needed:
        ' All visible elements are dirty AND none are currently rendered in the cache
        Dim bIsFirstPaint As Boolean = False
        ' It counts as a first paint only when every visible element is dirty. One clean element
        ' means earlier pixels are in use, and a partial redraw is used instead.
        If allVisibleElements.Count > 0 Then
            bIsFirstPaint = True
            For Each s In allVisibleElements
                If s.Element.IsDirty = False Then
                    bIsFirstPaint = False
                    Exit For
                End If
            Next
        End If

        ' Clear old content from the live bitmap before drawing the updated animation frame.
        ' First frame clears ALL visible bounds at once (cheap — same as a full Clear on a transparent bmp).
        ' Subsequent frames clear and redraw only bounds whose animation frame actually changed.
        Dim pendingDirtyRegion As System.Drawing.Region = Nothing
        Dim bClearedForPartialRedraw As Boolean = False
        ' A full Clear on a first paint wipes anything left on a reused bitmap; after that, every
        ' visible element is drawn.
        If bIsFirstPaint Then
            g.Clear(Color.Transparent)
        ElseIf bHasVisibilityChanges AndAlso allDirtyRects.Count > 0 Then
            ' Only do expensive union + clip + clear when elements actually change.
            ' PARTIAL REDRAW: Clear and redraw only changed element bounds.
            pendingDirtyRegion = New System.Drawing.Region()
            ' Region starts as infinite, so it is emptied before the dirty rectangles are unioned
            ' in.
            pendingDirtyRegion.MakeEmpty()
            For Each dr In allDirtyRects
                pendingDirtyRegion.Union(dr)
            Next

            ' Clear and redraw changed regions
            g.SetClip(pendingDirtyRegion, System.Drawing.Drawing2D.CombineMode.Replace)
            g.Clear(Color.Transparent)
            bClearedForPartialRedraw = True
        End If

        ' Track how many elements were actually rendered
        Dim iElementsActuallyRendered As Integer = 0

        ' DRAW phase: sequential loop, fast Graphics.DrawImage operations.
        For iTmp As Integer = 0 To allVisibleElements.Count - 1
            ' Drawing follows template order, and with SourceOver, later elements are painted on
            ' top of earlier ones.
            Dim renderInfo = allVisibleElements(iTmp)
            Try
                ' Update Apng Location for the sweep
                renderInfo.Element.UpdateBitmapLocation(True, 0, 0)

                ' Get cached bitmap
                Dim elementBmp As Bitmap = renderInfo.Element.CachedElementBitmap
                ' Example: if only element A at (0,0,100,50) changed, only that area is cleared. A
                ' is redrawn, B at (200,0,100,50) is skipped and keeps its pixels, and an element
                ' overlapping A is redrawn but clipped to A's area.
                Dim elementBounds As System.Drawing.Rectangle = renderInfo.Element.BoundingRectangle

                ' Determine if this element's bounds intersect any dirty region
                Dim bShouldDraw As Boolean = False
                If bIsFirstPaint Then
                    bShouldDraw = True  ' First paint: draw everything
                ElseIf bClearedForPartialRedraw Then
                    ' Partial redraw: only draw elements whose bounds intersect the dirty area
                    For Each dr In allDirtyRects
                        If elementBounds.IntersectsWith(dr) Then
                            bShouldDraw = True
                            Exit For
                        End If
                    Next
                End If

                If bShouldDraw Then
                    If elementBmp IsNot Nothing Then
                        ' The cached bitmap is drawn at its stored location without scaling.
                        ' Without a cached bitmap, the element is drawn directly through
                        ' GraphicObj_GoDraw.
                        g.DrawImageUnscaled(elementBmp, renderInfo.Element.ElementBitmapLocation)
                    Else
                        renderInfo.Element.GraphicObj_GoDraw(g, True, 0, 0, 100D, False, True, "")
                    End If

                    iElementsActuallyRendered += 1
                    renderInfo.Element.MarkClean()
                End If

            Catch drawEx As Exception
                ' After a failed draw, one direct draw is attempted regardless of bShouldDraw. Any
                ' clip set for a partial redraw still applies, and a second failure is ignored.
                Try
                    ' Fallback direct draw
                    renderInfo.Element.GraphicObj_GoDraw(g, True, 0, 0, 100D, False, True, "")
                    renderInfo.Element.MarkClean()
                Catch

                End Try
            End Try
        Next

        ' Reset clip if we set one for partial redraw
        If bClearedForPartialRedraw Then
            ' The clip is reset so the Graphics is not left limited to the dirty region.
            g.ResetClip()
        End If

        ' Cleanup partial redraw resources
        If pendingDirtyRegion IsNot Nothing Then
            pendingDirtyRegion.Dispose()
        End If

        ' The Graphics is disposed here, but BMP is not, because the caller keeps it as its cached
        ' bitmap.
        If g Is Nothing = False Then
            Try
                g.Dispose()
                g = Nothing
            Catch ex As Exception

            End Try

        End If

    End Sub
    ''' <summary>
    ''' Background counterpart of Draw_FGOverlay. It uses _BackgroundGfxTemplate, _cachedBGBitmap,
    ''' bBusyDrawingBG and bThisIsANewBGBug in the same order of steps and sends the result to the
    ''' BG_Bug layer.
    ''' </summary>
    Public Sub Draw_BGOverlay()

        'MAKE SURE DISPLAYS EXIST AND HAVE A REAL RESOLUTION. ELSE ABORT
        If Displays Is Nothing Then
            bBusyDrawingBG = False
            Exit Sub
        End If
        If Displays.Length <= 0 Then
            bBusyDrawingBG = False
            Exit Sub
        End If

        If Displays(_3DIndex).Sign_Width <= 0 OrElse Displays(_3DIndex).Sign_Height <= 0 Then
            bBusyDrawingBG = False
            Exit Sub
        End If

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

        'Make Sure Bug2 Clip Loops (this code doesn't exist until a call from bug player. may move to actual call locations)
        frmUI.mvp.setClipOptions(_3DIndex, _3DLayers.BG_Bug, True, 0, True, False, False)

        'Make sure my Private/Friend appropriate sized Bitmap is available to the Function at hand.
        Dim iBMPW As Int32 = Displays(_3DIndex).Sign_Width
        Dim iBMPH As Int32 = Displays(_3DIndex).Sign_Height

        ' As in the foreground path, the bitmap is kept between calls so unchanged background
        ' elements survive partial redraws, and it is rebuilt only when the sign size changes.
        If _cachedBGBitmap Is Nothing OrElse _cachedBGBitmap.Width <> iBMPW OrElse _cachedBGBitmap.Height <> iBMPH Then
            If _cachedBGBitmap IsNot Nothing Then _cachedBGBitmap.Dispose()
            _cachedBGBitmap = New Bitmap(iBMPW, iBMPH, PixelFormat.Format32bppArgb)
        End If
        Dim bFailed As Boolean = False
        bBusyDrawingBG = True

        Dim zIntPtr As IntPtr = IntPtr.Zero
        Try
            Draw_FGBG_BMP(_cachedBGBitmap, _3DLayers.BG_Bug)
            GetPointerFromBMP(zIntPtr, _cachedBGBitmap)

            If zIntPtr = IntPtr.Zero = False Then
                ' bThisIsANewBGBug is set by Load_BackgroundBugs. A new template is queued with
                ' setNextBitmap so the layer's next-clip transition applies, while a reload of the
                ' same template is replaced in place.
                If bThisIsANewBGBug = True Then
                    If Not frmUI.mvp.setNextBitmap(_3DIndex, _3DLayers.BG_Bug, zIntPtr.ToInt64) Then bFailed = True
                Else
                    frmUI.mvp.setBitmap(_3DIndex, _3DLayers.BG_Bug, zIntPtr.ToInt64)
                End If
            Else
                bFailed = True
            End If
        Catch ex As Exception
            bFailed = True 'Allow it to cycle again - don't permit a bad draw to "stick"
            If ex.Message Is Nothing = False Then
                LOG.AddMSG("ucPlayCntrl->Draw_BGOverlay setNextBMP Exception " & ex.Message.ToString, True)
            Else
                LOG.AddMSG("ucPlayCntrl->Draw_BGOverlay setNextBMP Exception NullMSG", True)
            End If
        End Try

        ' Freed on every path, just like the foreground handle, so no HBITMAP outlives the call.
        CleanupBitmapPointer(zIntPtr)

        ' If the queued hand-off fails, the flag stays True, so the next call queues again instead
        ' of replacing in place.
        If bFailed = False Then
            bThisIsANewBGBug = False
        End If

        bBusyDrawingBG = False

    End Sub
End Class
