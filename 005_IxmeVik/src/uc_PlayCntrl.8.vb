' Turns graphic template files into playout layer settings and keeps the play control's preview
' feedback current. PassTemplateXML reads and checks a template, drops image elements whose media
' file is missing, and hands it to the foreground or background loader; a user click during a
' running playlist cancels that playlist first. The foreground loader releases the previous
' template's bitmaps, then drives the player through wallpaper, live window and background video
' geometry, intro video and APNG frames before storing the template in _ForegroundGfxTemplate and
' relabelling the stop button. The geometry steps scale template rectangles from sign-size
' coordinates into each output section. GrabThumb4Panel keeps two preview panels in step with the
' current clips, and DrawPie draws clip progress; player calls are guarded by frmUI.aborting
' checks so a shutdown can stop a sequence midway.
Partial Public Class uc_PlayCntrl
    Inherits System.Windows.Forms.UserControl


    ''''''''''''''''''''''''''''''''''''''''
    '' XML template bits...

#Region "Template Playlisting of Background and Foreground Bugs"

#End Region

#Region "Draw the UI to see if it's running and if it's playlist/animated"

    ''' <summary>
    ''' Draws a progress pie into e: the elapsed share of the clip gets a faint gray fill, the rest
    ''' a light white fill, and a one-degree red edge marks the current position. Nothing is drawn
    ''' unless length and position both exceed 1, position is below length and both draw sizes
    ''' exceed 1 pixel, so an unstarted, finished or unknown clip leaves the area untouched.
    ''' </summary>
    Private Sub DrawPie(ByRef e As Graphics, dClipTotalLength As Double, dClipPosition As Double, iDrawWidth As Integer, iDrawHeight As Integer)

        ' Low alpha values (10, 70 and 175 out of 255) keep the pie translucent over whatever is
        ' already painted, with the red edge the most visible part.
        Dim colorSolid As Color = Color.FromArgb(10, Color.Gray)
        Dim colorClear As Color = Color.FromArgb(70, Color.White)
        Dim colorEdge As Color = Color.FromArgb(175, Color.Red)

        Dim SolidBrush = New SolidBrush(colorSolid)
        Dim ClearBrush = New SolidBrush(colorClear)
        Dim PiePen = New Pen(colorEdge)

        ' -1 is only a starting value; it is replaced whenever the guards below let the
        ' calculation run.
        Dim iDegrees As Integer = -1

        If dClipTotalLength > 1 And dClipPosition > 1 And dClipPosition < dClipTotalLength Then
            If iDrawWidth > 1 And iDrawHeight > 1 Then

                ' Double-to-Integer assignment rounds to the nearest whole degree; for example
                ' position 30 of length 120 gives 0.25 * 360 = 90 degrees. A very early position
                ' can round to 0 and is then skipped by the next check.
                iDegrees = 360.0 * (dClipPosition / dClipTotalLength)
                If iDegrees > 0 And iDegrees < 360 Then

                    Dim rectangle As New Rectangle(0, 0, iDrawWidth, iDrawHeight)

                    ' Moving the origin down by the rectangle height and rotating by -90 degrees
                    ' makes angle 0 point straight up, so the sweep starts at twelve o'clock and
                    ' runs clockwise; for a square area the rectangle still covers the same
                    ' pixels. These transforms are applied to the caller's Graphics object.
                    e.TranslateTransform(0, (2 * rectangle.Y) + rectangle.Height)
                    e.RotateTransform(-90)
                    e.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

                    ' Draw pie to screen.            
                    e.FillPie(SolidBrush, rectangle, 0, iDegrees)
                    ' Together with the gray fill this covers all 360 degrees; at 90 degrees the
                    ' gray covers 0 to 90 and the white the remaining 270.
                    e.FillPie(ClearBrush, rectangle, iDegrees, 360 - iDegrees)
                    ' An outlined one-degree sweep gives a thin red wedge at the boundary between
                    ' elapsed and remaining.
                    e.DrawPie(PiePen, rectangle, iDegrees, 1)

                End If
            End If
        End If

        colorSolid = Nothing
        colorClear = Nothing

        ' Disposal runs whether or not anything was drawn, because the brushes and pen are created
        ' before the guards.
        SolidBrush.Dispose()
        SolidBrush = Nothing
        ClearBrush.Dispose()
        ClearBrush = Nothing
        PiePen.Dispose()
        PiePen = Nothing

    End Sub

#End Region

#Region "callback from playlists that updates the LY and BG bug frames on the display"

    ''' <summary>
    ''' Shows the thumbnail of ClipName in the BG or FG preview panel (pnl_BVprogram or
    ''' pnl_NBVprogram). Each panel's BackgroundImageSRC holds the clip name it currently shows and
    ''' is used to skip redundant loads; an empty value means the tiled transparent placeholder is
    ''' showing. A layer other than BG_ClipLayer or FG_ClipLayer changes nothing.
    ''' </summary>
    Private Sub GrabThumb4Panel(Layer As _3DLayers, ClipName As String)

        ClipName = ClipName.Trim
        ' Whitespace-only names and the __BITMAP__ marker, in any letter case, both mean there is
        ' no clip thumbnail to show.
        If ClipName.Trim = "" Or ClipName.ToUpper.Trim = "__BITMAP__" Then
            '' blank the preview?
            If Layer = _3DLayers.BG_ClipLayer Then
                ' Only a panel that is not already blank is blanked, so repeated empty names cause
                ' no redraw. Update makes the panel repaint at once instead of waiting for the
                ' message loop.
                If pnl_BVprogram.BackgroundImageSRC <> "" Then
                    pnl_BVprogram.BackgroundImageLayout = ImageLayout.Tile
                    pnl_BVprogram.BackgroundImage = My.Resources.TransparentBG.Clone
                    pnl_BVprogram.BackgroundImageSRC = ""
                    pnl_BVprogram.Update()
                End If
            ElseIf Layer = _3DLayers.FG_ClipLayer Then
                If pnl_NBVprogram.BackgroundImageSRC <> "" Then
                    pnl_NBVprogram.BackgroundImageLayout = ImageLayout.Tile
                    pnl_NBVprogram.BackgroundImage = My.Resources.TransparentBG.Clone
                    pnl_NBVprogram.BackgroundImageSRC = ""
                    pnl_NBVprogram.Update()
                End If
            End If

        Else

            If Not String.IsNullOrEmpty(ClipName) Then

                '' update the preview?
                If Layer = _3DLayers.BG_ClipLayer Then
                    ' Names compare trimmed and case-insensitively, so " clip1" and "CLIP1" count
                    ' as the same clip and the file is not reloaded.
                    If pnl_BVprogram.BackgroundImageSRC.Trim.ToUpper = ClipName.Trim.ToUpper Then
                        '' no need to update, already th esame
                        Exit Sub
                    End If
                ElseIf Layer = _3DLayers.FG_ClipLayer Then
                    If pnl_NBVprogram.BackgroundImageSRC.Trim.ToUpper = ClipName.Trim.ToUpper Then
                        '' no need to update, already th esame
                        Exit Sub
                    End If
                End If

                Dim tmpThumb As Image = Nothing
                ' If no thumbnail path is found or the file does not exist, the method returns
                ' without touching the panel, which keeps its previous image and
                ' BackgroundImageSRC.
                Dim ThumbPaths As String = glob_FindThumbnailPath(ClipName)

                If Not String.IsNullOrEmpty(ThumbPaths) Then

                    If glob_FileExists(ThumbPaths) Then


                        '' Attempt To SafeLoad From File
                        tmpThumb = SafeImageFromFile(ThumbPaths)

                        If Not tmpThumb Is Nothing Then

                            If Layer = _3DLayers.BG_ClipLayer Then
                                pnl_BVprogram.BackgroundImageLayout = ImageLayout.Stretch
                                ' The old image is captured before the swap and disposed only
                                ' after the panel holds the new clone, so the panel is not left
                                ' holding a disposed image. The clone gives the panel its own
                                ' copy, which is why tmpThumb is disposed afterwards.
                                Dim oldBGImg As Image = pnl_BVprogram.BackgroundImage
                                pnl_BVprogram.BackgroundImage = tmpThumb.Clone
                                If oldBGImg IsNot Nothing Then oldBGImg.Dispose()
                                ' The name is recorded only after a successful swap, which lets
                                ' the same-name check above skip later calls for this clip.
                                pnl_BVprogram.BackgroundImageSRC = ClipName
                                pnl_BVprogram.Update()
                            ElseIf Layer = _3DLayers.FG_ClipLayer Then
                                pnl_NBVprogram.BackgroundImageLayout = ImageLayout.Stretch
                                Dim oldFGImg As Image = pnl_NBVprogram.BackgroundImage
                                pnl_NBVprogram.BackgroundImage = tmpThumb.Clone
                                If oldFGImg IsNot Nothing Then oldFGImg.Dispose()
                                pnl_NBVprogram.BackgroundImageSRC = ClipName
                                pnl_NBVprogram.Update()
                            End If

                            tmpThumb.Dispose()
                            tmpThumb = Nothing

                        Else
                            ' On a failed load the panel is blanked and BackgroundImageSRC is
                            ' cleared.
                            LOG.AddMSG("GrabThumb4Panel Attempt to Create Thumbnail for ucPlayControl Failed [" + ThumbPaths + "]", True)

                            ' Blanking clears BackgroundImageSRC, so a later call with the same
                            ' clip name tries the load again rather than being skipped.
                            If Layer = _3DLayers.BG_ClipLayer Then
                                pnl_BVprogram.BackgroundImageLayout = ImageLayout.Tile
                                pnl_BVprogram.BackgroundImage = My.Resources.TransparentBG.Clone
                                pnl_BVprogram.BackgroundImageSRC = ""
                                pnl_BVprogram.Update()
                            ElseIf Layer = _3DLayers.FG_ClipLayer Then
                                pnl_NBVprogram.BackgroundImageLayout = ImageLayout.Tile
                                pnl_NBVprogram.BackgroundImage = My.Resources.TransparentBG.Clone
                                pnl_NBVprogram.BackgroundImageSRC = ""
                                pnl_NBVprogram.Update()
                            End If

                        End If

                    End If

                End If

            End If

        End If

    End Sub

#End Region

#Region "This is called to load templates when you click their buttons"

    ''' <summary>
    ''' Loads a template when its button is clicked or a playlist plays it. FilePath must name an
    ''' existing template XML file; bShowOnBackground picks the background loader and overlay
    ''' instead of the foreground ones, and bCalledByPlaylist separates a playlist-driven load from
    ''' a user click. Each failure is logged and returns before any layer is changed.
    ''' </summary>
    Private Sub PassTemplateXML(FilePath As String, bShowOnBackground As Boolean, Optional bCalledByPlaylist As Boolean = False)

        '' clean it up!
        FilePath = FilePath.Trim


        '' Is it a valid path?
        If String.IsNullOrEmpty(FilePath) Then
            LOG.AddMSG("ucPlayCntrl->PassTemplateXML FilePath is NULL", True)
            Exit Sub
        End If
        If Not glob_FileExists(FilePath) Then
            LOG.AddMSG("ucPlayCntrl->PassTemplateXML FilePath is INVALID", True)
            Exit Sub
        End If

        Dim tmpGFX As New clsGFXTemplate
        ' DeSerializeXmlData fills tmpGFX from the file; a False result and a Nothing template are
        ' both treated as failure.
        If Not DeSerializeXmlData(FilePath, tmpGFX) Then
            LOG.AddMSG("ucPlayCntrl->PassTemplateXML DeSerializeXmlData FAILED", True)

            Exit Sub

        End If

        If tmpGFX Is Nothing Then
            LOG.AddMSG("ucPlayCntrl->PassTemplateXML tmpGFX is NULL", True)
            Exit Sub

        End If

        '' this removes things like templates not having valid media for image layers...
        RemoveBadFilePaths_template(tmpGFX)


        ' The foreground and background branches mirror each other, each using its own playlist
        ' object.
        If Not bShowOnBackground Then

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            '' Fix for switching from running playlist to static template
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            If Not bCalledByPlaylist AndAlso FG_BugPlaylist.RunningPlaylistMode Then

                ''  User attempting to click on grid during playlist playing
                ''	this mode is activated by clicking a single item on the
                ''	grid while playlist mode is enabled

                ''	Playout wants to disable playlist mode and play the
                ''	clicked on item now. So Disable Playlist mode, clear
                ''	the play list track, and cancel the currently playing clip

                FG_BugPlaylist.RunningPlaylistMode = False
                ' Turning playlist mode off, clearing the items and raising PlayList_Cancel lets
                ' the clicked template replace the playing item; a playlist-driven load skips this
                ' so the playlist keeps running.
                FG_BugPlaylist.PlaylistItems = Nothing
                FG_BugPlaylist.PlayList_Cancel = True

            End If

            ' The template name is the file name without folder or extension, e.g. Score.xml gives
            ' Score; the foreground loader compares it with the stop button's label to decide
            ' whether this is a new bug.
            Load_ForegroundBugs(tmpGFX, IO.Path.GetFileNameWithoutExtension(FilePath))
            Draw_FGOverlay()

        Else

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            '' Fix for switching from running playlist to static template
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            If Not bCalledByPlaylist AndAlso BG_BugPlaylist.RunningPlaylistMode Then

                ''  User attempting to click on grid during playlist playing
                ''	this mode is activated by clicking a single item on the
                ''	grid while playlist mode is enabled

                ''	Playout wants to disable playlist mode and play the
                ''	clicked on item now. So Disable Playlist mode, clear
                ''	the play list track, and cancel the currently playing clip

                BG_BugPlaylist.RunningPlaylistMode = False
                BG_BugPlaylist.PlaylistItems = Nothing
                BG_BugPlaylist.PlayList_Cancel = True

            End If

            ' Background counterpart of the foreground load and overlay draw above, with the name
            ' derived the same way.
            Load_BackgroundBugs(tmpGFX, IO.Path.GetFileNameWithoutExtension(FilePath))
            Draw_BGOverlay()

        End If
        FilePath = Nothing

    End Sub

#Region "checks to see if logo or image layers have actual media paths if not, removes them from the template before we load it."

    ''' <summary>
    ''' Rebuilds Template.GfxElements in its original order, leaving out only image and
    ''' dynamic-image elements whose media path is non-blank but names no existing file. Nothing
    ''' entries, other element types and image elements with a blank path are kept. A removal shifts
    ''' the indices of later elements, which matters because the sizing steps look only at positions
    ''' 0 and 1.
    ''' </summary>
    Private Sub RemoveBadFilePaths_template(ByRef Template As clsGFXTemplate)

        If Not Template Is Nothing Then
            If Not Template.GfxElements Is Nothing Then

                With Template

                    Dim ValidElementsToKeep As New List(Of clsGFXElement)

                    Dim iLoopIt As Integer = 0

                    For iLoopIt = 0 To .GfxElements.Length - 1

                        Dim bAddElem As Boolean = True
                        If Not .GfxElements(iLoopIt) Is Nothing AndAlso (.GfxElements(iLoopIt).GraphicObjType = clsGFXElement.ObjTypes.ImageObj OrElse .GfxElements(iLoopIt).GraphicObjType = clsGFXElement.ObjTypes.DynamicImg) Then
                            If Not String.IsNullOrWhiteSpace(.GfxElements(iLoopIt).GraphicObjMediaPath) Then
                                If Not glob_FileExists(.GfxElements(iLoopIt).GraphicObjMediaPath) Then
                                    '' do not add this one to the cleaned list
                                    bAddElem = False
                                End If
                            End If
                        End If

                        If bAddElem Then
                            ValidElementsToKeep.Add(.GfxElements(iLoopIt))
                        End If
                    Next
                    ' A new array is assigned even when nothing was removed; an empty input stays
                    ' an empty array rather than becoming Nothing.
                    .GfxElements = ValidElementsToKeep.ToArray
                End With

            End If
        End If
    End Sub

#End Region

#Region "After Whole template has been read, yeah, this collects all the info needed for each template element.."

    ''' <summary>
    ''' Makes tmpGFX the current foreground template, releasing any previous one first. When the
    ''' template has at least one element, the player is reconfigured in a fixed order: scaler
    ''' preset, wallpaper, live window geometry, background video geometry, intro video, then APNG
    ''' frames. The template is stored and the stop button relabelled even when it has no elements.
    ''' </summary>
    Private Sub Load_ForegroundBugs(tmpGFX As clsGFXTemplate, TemplateName As String)

        If Not tmpGFX Is Nothing Then

            If Not _ForegroundGfxTemplate Is Nothing Then
                RemoveExisting_FGTemplate()
            End If

            If Not tmpGFX.GfxElements Is Nothing Then

                If tmpGFX.GfxElements.Length > 0 Then

                    SetExternalScalerWindow(tmpGFX.ScalerPreset)   '' IMPORTANT! SubBack isn't necessary..

                    LoadTemplateWallpaper_FG(tmpGFX)
                    ResizeLivelayer_FG(tmpGFX)          '' IMPORTANT!
                    ResizeBGVideo_FG(tmpGFX)            '' IMPORTANT!
                    PlayIntroVideo_FG(tmpGFX)           '' IMPORTANT!
                    LoadAPNGs_FG(tmpGFX)                '' IMPORTANT!

                    '' added so that the block list hints match the current blocks
                    With frmUI.UcStatCrew1
                        ' The block timer is off while interval values and pointer are rebuilt and
                        ' the results applied once, and is switched back on afterwards; the
                        ' pointer restarts at 1.
                        .tmrBlockMove.Enabled = False
                        .UpdateBlockIntervalValues()
                        .iLastPointer_Blocks = 1
                        .ApplyResultsBlockMove()
                        .tmrBlockMove.Enabled = True
                    End With

                End If
            End If

            ' Must run before the label is set below: the label still holds the previous template
            ' name, so loading a template with the same name, in any case, sets bThisIsANewFGBug
            ' to False.
            If cLblMBtn_Stop_FGBug.Text.Trim.ToUpper = TemplateName.Trim.ToUpper Then
                bThisIsANewFGBug = False
            Else
                bThisIsANewFGBug = True
            End If

            ' From here _ForegroundGfxTemplate owns the template, and its bitmaps are released by
            ' RemoveExisting_FGTemplate on the next foreground load.
            _ForegroundGfxTemplate = tmpGFX
            tmpGFX = Nothing

            With cLblMBtn_Stop_FGBug
                .ButtonType = cLblMediaButton.MediaButtonType.StopButton
                SetLabelText_ThreadSafe(cLblMBtn_Stop_FGBug, TemplateName)
            End With

        End If
    End Sub

#End Region

#Region "if the foreground bug was clicked twice, then hide it and reset some foreground buttons.."

    ''' <summary>
    ''' Releases the current foreground template: hides its intro video if it has one, disposes each
    ''' element's scaled bitmap and animation film strip, then clears _ForegroundGfxTemplate.
    ''' Load_ForegroundBugs checks that the field is not Nothing before calling.
    ''' </summary>
    Private Sub RemoveExisting_FGTemplate()

        Dim iLoopit As Integer = 0

        ' A blank last-used transition falls back to Crossfade, so the hide below always has a
        ' named transition.
        If sLastUsedFGBugTransition.Trim = "" Then
            sLastUsedFGBugTransition = "Crossfade"
        End If

        '' hide intro...
        If _ForegroundGfxTemplate.BugIntroVideo.Trim <> "" Then
            Try

                ' An abort here returns from the whole method, skipping the bitmap disposal and
                ' leaving the field set.
                If frmUI.aborting Then Exit Sub

                frmUI.mvp.setNextClipTransition(_3DIndex, _3DLayers.FX_IntroVideo, sLastUsedFGBugTransition, 0.3)

                If frmUI.aborting Then Exit Sub
                ' A zero bitmap handle on FX_IntroVideo is how the intro is hidden here; a False
                ' result is only logged and cleanup continues.
                If Not frmUI.mvp.setNextBitmap(_3DIndex, _3DLayers.FX_IntroVideo, IntPtr.Zero.ToInt64) Then
                    LOG.AddMSG("usPlayCntrl->PassTemplateXML-> Hide RunningBug Failed", True)
                End If
            Catch ex As Exception
                ' Player exceptions are logged, with their message when there is one, and do not
                ' stop the element cleanup below.
                If Not ex.Message Is Nothing Then
                    LOG.AddMSG("usPlayCntrl->PassTemplateXML SetBMP Failed " + ex.Message.ToString, True)
                Else
                    LOG.AddMSG("usPlayCntrl->PassTemplateXML SetBMP Failed", True)
                End If
            End Try
        End If

        iLoopit = 0
        If Not _ForegroundGfxTemplate.GfxElements Is Nothing Then

            For iLoopit = 0 To _ForegroundGfxTemplate.GfxElements.Length - 1

                If Not _ForegroundGfxTemplate.GfxElements(iLoopit) Is Nothing Then

                    ' Each disposed object is also set to Nothing, so the element no longer refers
                    ' to a disposed bitmap.
                    If Not _ForegroundGfxTemplate.GfxElements(iLoopit).ScaledBMP Is Nothing Then
                        _ForegroundGfxTemplate.GfxElements(iLoopit).ScaledBMP.Dispose()
                        _ForegroundGfxTemplate.GfxElements(iLoopit).ScaledBMP = Nothing
                    End If

                    If Not _ForegroundGfxTemplate.GfxElements(iLoopit).Gif_Animatior Is Nothing Then
                        If Not _ForegroundGfxTemplate.GfxElements(iLoopit).Gif_Animatior.bPNGFramesVertFilmStrip Is Nothing Then
                            _ForegroundGfxTemplate.GfxElements(iLoopit).Gif_Animatior.bPNGFramesVertFilmStrip.Dispose()
                            _ForegroundGfxTemplate.GfxElements(iLoopit).Gif_Animatior.bPNGFramesVertFilmStrip = Nothing
                        End If
                    End If

                End If

            Next

        End If

        ' The field is cleared only after disposal because the loop above reaches the elements
        ' through it.
        _ForegroundGfxTemplate = Nothing

    End Sub

#End Region

#Region "Loads the wall paper image/video for a foreground bug - still under testing"

    ''' <summary>
    ''' Sets up or clears the canvas wallpaper for a foreground template. A non-blank
    ''' ParentCanvasWallPaper naming an existing file is opened on BG_ClipLayer with options picked
    ''' by extension; a blank or Nothing value stops and closes whatever clip the CanvasWallpaper
    ''' layer holds. A non-blank value naming no existing file, or one FileInfo rejects, changes
    ''' nothing, so the previous wallpaper stays.
    ''' </summary>
    Private Sub LoadTemplateWallpaper_FG(tmpGFX As clsGFXTemplate)

        If Not tmpGFX Is Nothing Then

            '' wall papers - changes the background of the bug, anywhere, else it loads the file name for something else...

            Dim tmpBugWallPaper As IO.FileInfo = Nothing
            Dim bGotError As Boolean = False
            If Not tmpGFX.ParentCanvasWallPaper Is Nothing Then
                If tmpGFX.ParentCanvasWallPaper.Trim <> "" Then

                    '' This should only be a path to a BMP/JPG image file or to a video file...
                    '' or else it's the file name of the live lineup playout template
                    '' or empty if NO WALL PAPER
                    If glob_FileExists(tmpGFX.ParentCanvasWallPaper.Trim) Then
                        Try
                            tmpBugWallPaper = New IO.FileInfo(tmpGFX.ParentCanvasWallPaper)
                        Catch ex As Exception
                            bGotError = True
                        End Try

                        If bGotError = False Then

                            ''set this and preload it in the playout graphs with a play state, allowing the auto play system to work like normal

                            Dim BugWallPaperOpts As New glob_mvPlay2_ClipOption

                            ' Extensions compare case-insensitively, so .jpg and .JPG both match.
                            ' Stills play once without rewinding.
                            If tmpBugWallPaper.Extension.Trim.ToUpper = ".JPG" Or tmpBugWallPaper.Extension.Trim.ToUpper = ".BMP" Then

                                BugWallPaperOpts.AudioEnabled = False
                                BugWallPaperOpts.AutoClose = False
                                BugWallPaperOpts.AutoRewind = False
                                BugWallPaperOpts.AutoStart = True       '' THIS IS IMPORTAT!
                                BugWallPaperOpts.Layer = _3DLayers.BG_ClipLayer
                                BugWallPaperOpts.NumberOfLoops = 1
                                BugWallPaperOpts.ResizeOption = _ResizeOptions._Stretch

                            ElseIf tmpBugWallPaper.Extension.Trim.ToUpper = ".MOV" Or tmpBugWallPaper.Extension.Trim.ToUpper = ".MPG" Or _
                                    tmpBugWallPaper.Extension.Trim.ToUpper = ".MP4" Or tmpBugWallPaper.Extension.Trim.ToUpper = ".MKV" Or tmpBugWallPaper.Extension.Trim.ToUpper = ".AVI" Then

                                ' Videos rewind and use NumberOfLoops 0, which loops them forever,
                                ' so a wallpaper video does not run out.
                                BugWallPaperOpts.AudioEnabled = False
                                BugWallPaperOpts.AutoClose = False
                                BugWallPaperOpts.AutoRewind = True
                                BugWallPaperOpts.AutoStart = True       '' THIS IS IMPORTAT!
                                BugWallPaperOpts.Layer = _3DLayers.BG_ClipLayer
                                BugWallPaperOpts.NumberOfLoops = 0      ' zero makes it loop forever
                                BugWallPaperOpts.ResizeOption = _ResizeOptions._Stretch

                            Else

                                ' Any other extension gets the same settings as a still image.
                                BugWallPaperOpts.AudioEnabled = False
                                BugWallPaperOpts.AutoClose = False
                                BugWallPaperOpts.AutoRewind = False
                                BugWallPaperOpts.AutoStart = True       '' THIS IS IMPORTAT!
                                BugWallPaperOpts.Layer = _3DLayers.BG_ClipLayer
                                BugWallPaperOpts.NumberOfLoops = 1
                                BugWallPaperOpts.ResizeOption = _ResizeOptions._Stretch

                            End If

                            If frmUI.aborting Then Exit Sub
                            ' Resize mode, playback options, a 0.3 crossfade and the easing curve
                            ' are each sent for the next clip on the layer before openClip is
                            ' called. AutoStart lets the clip play as soon as it opens.
                            frmUI.mvp.setNextClipResizeOption(_3DIndex, BugWallPaperOpts.Layer, CInt(BugWallPaperOpts.ResizeOption), 1)

                            If frmUI.aborting Then Exit Sub

                            frmUI.mvp.setNextClipOptions(_3DIndex, BugWallPaperOpts.Layer, BugWallPaperOpts.AudioEnabled, BugWallPaperOpts.NumberOfLoops, BugWallPaperOpts.AutoStart, BugWallPaperOpts.AutoClose, BugWallPaperOpts.AutoRewind)

                            '' SET NEXT TRANSITIONS
                            If frmUI.aborting Then Exit Sub
                            frmUI.mvp.setNextClipTransition(_3DIndex, BugWallPaperOpts.Layer, "Crossfade", 0.3)

                            If frmUI.aborting Then Exit Sub
                            frmUI.mvp.setNextClipEasingCurve(_3DIndex, BugWallPaperOpts.Layer, "InCubic", 0, 0, 0)

                            If frmUI.aborting Then Exit Sub
                            frmUI.mvp.openClip(_3DIndex, BugWallPaperOpts.Layer, tmpGFX.ParentCanvasWallPaper)

                            ' Thread.Sleep blocks the calling thread for 300 ms after the open, so
                            ' a UI-thread caller freezes for that time.
                            System.Threading.Thread.Sleep(300)

                        End If
                    End If

                Else

                    '' no wall paper
                    If Not frmUI.aborting Then
                        ' The layer is only stopped and closed when it reports a non-blank file
                        ' name, meaning a wallpaper is loaded; stop comes before close, each
                        ' behind its own abort check.
                        If frmUI.mvp.getClipFileName(_3DIndex, _3DLayers.CanvasWallpaper).Trim <> "" Then
                            If Not frmUI.aborting Then
                                frmUI.mvp.stopClip(_3DIndex, _3DLayers.CanvasWallpaper)
                                If Not frmUI.aborting Then
                                    '' this should close the old clip, in the cliplayer (bg layer)
                                    frmUI.mvp.closeClip(_3DIndex, _3DLayers.CanvasWallpaper)
                                End If
                            End If
                        End If
                    End If

                End If
            Else

                '' no wall paper
                If Not frmUI.aborting Then
                    ' A Nothing wallpaper takes the same stop-and-close path as a blank one.
                    If frmUI.mvp.getClipFileName(_3DIndex, _3DLayers.CanvasWallpaper).Trim <> "" Then
                        If Not frmUI.aborting Then
                            frmUI.mvp.stopClip(_3DIndex, _3DLayers.CanvasWallpaper)
                            If Not frmUI.aborting Then
                                '' this should close the old clip, in the cliplayer (bg layer)
                                frmUI.mvp.closeClip(_3DIndex, _3DLayers.CanvasWallpaper)
                            End If
                        End If
                    End If
                End If

            End If
        End If
    End Sub

#End Region

#Region " Resizes the live layer - still under testing"

    ''' <summary>
    ''' Moves the live window to the rectangle of template element 0 when that element is a
    ''' LiveWindow and the display allows resizing. For each output section the element rectangle,
    ''' given in sign-size coordinates, is scaled into that section's output rectangle and the
    ''' LiveWindow section is eased there. A failed section query or a zero sign size ends the
    ''' method; a zero-sized section ends the loop.
    ''' </summary>
    Private Sub ResizeLivelayer_FG(tmpGFX As clsGFXTemplate)

        ''' NOTE: THIS IS OBJECT "0" is the LIVE PLAY OBJECT ON THE FOREGROUND... 
        If Not tmpGFX Is Nothing Then
            If tmpGFX.GfxElements(0).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Then
                If Displays(_3DIndex).bAllowBGResize Then

                    Dim tmpPBounds As Rectangle = tmpGFX.GfxElements(0).GraphicObjRectangle

                    Dim iSectIndex As Integer = 0
                    Dim tmpSRect As New Rectangle
                    Dim tmpSBounds As Rectangle

                    If Not frmUI.aborting Then
                        For iSectIndex = 0 To frmUI.mvp.getNumSections(_3DIndex, _3DLayers.BG_ClipLayer) - 1


                            If glob_Debug Then
                                LOG.AddMSG("[DEBUG] Index: " + _3DIndex.ToString + " ucPlayCntrl->PassTemplateXML->frmui.mvp.getSectionOutRect", False)
                            End If

                            If frmUI.aborting Then Exit Sub
                            If frmUI.mvp.getSectionOutRect(_3DIndex, _3DLayers.FG_ClipLayer, CShort(iSectIndex), tmpSRect.X, tmpSRect.Y, tmpSRect.Width, tmpSRect.Height) Then
                                tmpSBounds = tmpSRect

                                ' A section with zero width or height ends the loop, since scaling
                                ' into it would collapse the live window.
                                If tmpSBounds.Width <= 0 Or tmpSBounds.Height <= 0 Then
                                    Exit For  '' not allowed to have a scaler value of 0x0
                                End If

                                Dim sDimensionWidth As Integer = -1
                                Dim sDimensionHeight As Integer = -1

                                If frmUI.aborting Then Exit Sub
                                ' The sign size is the coordinate space of the template rectangles
                                ' and is read again for each section.
                                frmUI.mvp.getSignSize(_3DIndex, sDimensionWidth, sDimensionHeight)

                                If sDimensionHeight <= 0 Or sDimensionWidth <= 0 Then
                                    LOG.AddMSG("ucPlayCntrl->getSignSize Returned size value of 0 or less!", True)
                                    Exit Sub
                                End If
                                ' Worked example: on a 1920x1080 sign, an element at (480, 270)
                                ' sized 960x540, placed in a section at (100, 50) sized 960x540,
                                ' gives X = 480/1920*960+100 = 340, Y = 270/1080*540+50 = 185, W =
                                ' 480, H = 270. The / operator divides as Double and the Integer
                                ' assignment rounds to nearest.
                                Dim iPL_X As Integer = (tmpPBounds.X / sDimensionWidth * tmpSBounds.Width) + tmpSBounds.X
                                Dim iPL_Y As Integer = (tmpPBounds.Y / sDimensionHeight * tmpSBounds.Height) + tmpSBounds.Y
                                Dim iPL_W As Integer = (tmpPBounds.Width / sDimensionWidth * tmpSBounds.Width)
                                Dim iPL_H As Integer = (tmpPBounds.Height / sDimensionHeight * tmpSBounds.Height)

                                ' Negative positions are clamped to 0, but width and height are
                                ' not reduced to match.
                                If iPL_X < 0 Then iPL_X = 0
                                If iPL_Y < 0 Then iPL_Y = 0

                                ' Only a positive scaled size is applied; an element too small to
                                ' survive rounding leaves that section where it is.
                                If iPL_W > 0 And iPL_H > 0 Then

                                    If glob_Debug Then
                                        LOG.AddMSG("[DEBUG] Index:" + _3DIndex.ToString + " ucPlayCntrl->PassTemplateXML->frmui.mvp.setSectionOutRect:" + _
                                                   " LiveLayer X: " + iPL_X.ToString + " Y: " + iPL_Y.ToString + " W: " + iPL_W.ToString + " H: " + iPL_H.ToString, False)
                                    End If

                                    '' 20150518 scaled positions.. allows comparison to pre-scaled live play objects as well. for fixing playlist bug err..

                                    If frmUI.aborting Then Exit Sub
                                    ' The easing curve is set on the section before the move, the
                                    ' same order ResizeBGVideo_FG uses.
                                    frmUI.mvp.setSectionEasingCurve(_3DIndex, _3DLayers.LiveWindow, iSectIndex, "InCubic", 1, 1, 0)
                                    frmUI.mvp.moveSectionOutRect(_3DIndex, _3DLayers.LiveWindow, iSectIndex, iPL_X, iPL_Y, iPL_W, iPL_H, 1)
                                End If
                                ' Resetting tmpSRect clears the previous section's values before
                                ' the next query.
                                tmpSRect = Nothing
                                sDimensionWidth = Nothing
                                sDimensionHeight = Nothing
                                iPL_X = Nothing
                                iPL_Y = Nothing
                                iPL_W = Nothing
                                iPL_H = Nothing
                            Else
                                ' A failed section query returns at once; later sections keep
                                ' their old rectangles.
                                Exit Sub
                            End If

                        Next
                        tmpPBounds = Nothing
                        iSectIndex = Nothing
                    End If
                End If
            End If
        End If

    End Sub

#End Region

#Region "Resizes the BG Video - still under testing"

    ''' <summary>
    ''' Moves the background clip layer to the template's BG_VideoLayer element, scaling its
    ''' rectangle per section the same way ResizeLivelayer_FG does for the live window. When
    ''' BGBug_ResizeToBGVideo is set, the BG_BugIntro and BG_Bug layers are moved to the same
    ''' rectangle so backdrop and bug line up with the video. Nothing moves when no such element is
    ''' found or resizing is not allowed.
    ''' </summary>
    Private Sub ResizeBGVideo_FG(tmpGFX As clsGFXTemplate)

        If Not tmpGFX Is Nothing Then

            If tmpGFX.GfxElements.Length >= 1 Then

                Dim tmpBGVideoBounds As New Rectangle
                ' Assigning Nothing resets the rectangle to all zeros; a zero width then means no
                ' BG_VideoLayer element was found.
                tmpBGVideoBounds = Nothing

                ''''''''''''''''''''''''''''''''''''''''''''''''''''''
                '' FG BUG VIDEO (FG layer)
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''        

                If tmpGFX.GfxElements.Length = 1 Then

                    ' With a single element only that element is checked, and a Nothing entry is
                    ' skipped.
                    If Not tmpGFX.GfxElements(0) Is Nothing Then
                        If tmpGFX.GfxElements(0).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Then
                            tmpBGVideoBounds = tmpGFX.GfxElements(0).GraphicObjRectangle
                        End If
                    End If

                ElseIf tmpGFX.GfxElements.Length >= 2 Then

                    '' search which one is BGBug
                    If tmpGFX.GfxElements(0).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Then
                        ' With two or more elements, element 0 is preferred and element 1 is the
                        ' only fallback; a BG_VideoLayer further down the list is not found.
                        tmpBGVideoBounds = tmpGFX.GfxElements(0).GraphicObjRectangle
                    ElseIf tmpGFX.GfxElements(1).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Then
                        tmpBGVideoBounds = tmpGFX.GfxElements(1).GraphicObjRectangle
                    End If

                End If

                '' always resize it though, the BG bug video is always resized to the video playback space! and not the live space... So it aligns correctly over the live play when in animation
                If Displays(_3DIndex).bAllowBGResize And tmpBGVideoBounds.Width > 0 Then
                    If Not frmUI.aborting Then
                        Dim iSectIndex As Integer = 0
                        For iSectIndex = 0 To frmUI.mvp.getNumSections(_3DIndex, _3DLayers.BG_ClipLayer) - 1

                            If glob_Debug Then
                                LOG.AddMSG("[DEBUG] Index: " + _3DIndex.ToString + " ucPlayCntrl->PassTemplateXML->frmui.mvp.getSectionOutRect", False)
                            End If

                            ' The rectangles are declared inside the loop, so each section starts
                            ' from an empty rectangle.
                            Dim tmpSRect As New Rectangle
                            Dim tmpSBounds As Rectangle

                            If frmUI.aborting Then Exit Sub

                            If frmUI.mvp.getSectionOutRect(_3DIndex, _3DLayers.FG_ClipLayer, CShort(iSectIndex), tmpSRect.X, tmpSRect.Y, tmpSRect.Width, tmpSRect.Height) Then

                                tmpSBounds = tmpSRect

                                If tmpSBounds.Width <= 0 Or tmpSBounds.Height <= 0 Then
                                    Exit For    '' scaler value can not be 0x0
                                End If

                                Dim sDimensionWidth As Integer = -1
                                Dim sDimensionHeight As Integer = -1

                                If frmUI.aborting Then Exit Sub
                                frmUI.mvp.getSignSize(_3DIndex, sDimensionWidth, sDimensionHeight)

                                If sDimensionHeight <= 0 Or sDimensionWidth <= 0 Then
                                    LOG.AddMSG("ucPlayCntrl->getSignSize Returned size value of 0 or less!", True)
                                    Exit Sub
                                End If
                                ' CInt rounds the Double quotient to nearest, matching the
                                ' implicit conversion in ResizeLivelayer_FG, so the worked example
                                ' there applies unchanged.
                                Dim iBG_X As Integer = CInt(tmpBGVideoBounds.X / sDimensionWidth * tmpSBounds.Width) + tmpSBounds.X
                                Dim iBG_Y As Integer = CInt(tmpBGVideoBounds.Y / sDimensionHeight * tmpSBounds.Height) + tmpSBounds.Y
                                Dim iBG_W As Integer = CInt(tmpBGVideoBounds.Width / sDimensionWidth * tmpSBounds.Width)
                                Dim iBG_H As Integer = CInt(tmpBGVideoBounds.Height / sDimensionHeight * tmpSBounds.Height)

                                If iBG_X < 0 Then iBG_X = 0
                                If iBG_Y < 0 Then iBG_Y = 0

                                If iBG_W > 0 And iBG_H > 0 Then

                                    If glob_Debug Then
                                        LOG.AddMSG("[DEBUG] Index:" + _3DIndex.ToString + " ucPlayCntrl->PassTemplateXML->frmui.mvp.setSectionOutRect: BGVideo X: " + _
                                                   iBG_X.ToString + " Y: " + iBG_Y.ToString + " W: " + iBG_W.ToString + " H: " + iBG_H.ToString, False)
                                    End If

                                    If frmUI.aborting Then Exit Sub
                                    ' Each layer gets its easing curve before its move, with an
                                    ' abort check before every call.
                                    frmUI.mvp.setSectionEasingCurve(_3DIndex, _3DLayers.BG_ClipLayer, CShort(iSectIndex), "InCubic", 1, 1, 0)
                                    If frmUI.aborting Then Exit Sub
                                    frmUI.mvp.moveSectionOutRect(_3DIndex, _3DLayers.BG_ClipLayer, CShort(iSectIndex), iBG_X, iBG_Y, iBG_W, iBG_H, 1)


                                    ' Backdrop and bug layers share the video's rectangle only
                                    ' when this program setting is on; otherwise they keep their
                                    ' own geometry.
                                    If glob_ProgramSettings.BGBug_ResizeToBGVideo Then

                                        '' Resize backdrop and trim
                                        If frmUI.aborting Then Exit Sub
                                        frmUI.mvp.setSectionEasingCurve(_3DIndex, _3DLayers.BG_BugIntro, CShort(iSectIndex), "InCubic", 1, 1, 0)
                                        If frmUI.aborting Then Exit Sub
                                        frmUI.mvp.moveSectionOutRect(_3DIndex, _3DLayers.BG_BugIntro, CShort(iSectIndex), iBG_X, iBG_Y, iBG_W, iBG_H, 1)

                                        If frmUI.aborting Then Exit Sub
                                        frmUI.mvp.setSectionEasingCurve(_3DIndex, _3DLayers.BG_Bug, CShort(iSectIndex), "InCubic", 1, 1, 0)
                                        If frmUI.aborting Then Exit Sub
                                        frmUI.mvp.moveSectionOutRect(_3DIndex, _3DLayers.BG_Bug, CShort(iSectIndex), iBG_X, iBG_Y, iBG_W, iBG_H, 1)

                                    End If
                                End If
                                sDimensionWidth = Nothing
                                sDimensionHeight = Nothing
                                iBG_X = Nothing
                                iBG_Y = Nothing
                                iBG_W = Nothing
                                iBG_H = Nothing
                            Else
                                ' A failed section query returns at once, so later sections are
                                ' not moved at all.
                                Exit Sub
                            End If

                        Next
                        tmpBGVideoBounds = Nothing

                        iSectIndex = Nothing

                    End If
                End If
            End If


        End If
    End Sub

#End Region

#End Region

End Class
