' Keeps the foreground preview controls, run-time records, thumbnails, canvas wallpaper and live
' window layer of one play control in step with the player reached through frmUI.mvp. This
' control's _3DIndex selects the display, and frmUI.aborting is checked before the player calls so
' a shutdown can stop a sequence part way. State shared across calls includes POP_FGVMedia_Src and
' POP_FGVMedia_Start for run-time logging, the BackgroundImageSRC of each panel for thumbnail
' caching, and _ForegroundGfxTemplate with sLastUsedFGBugTransition for foreground template
' teardown. The drawing, thumbnail and template-cleanup helpers work only on what they are passed
' or on the two panels.
Imports System.Threading
Imports System.Windows.Forms
Imports System.Timers
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Threading.Thread
Imports APNG
Imports System.Xml
Imports Bulb
Imports PC_VolumeControl
Imports System.Runtime.InteropServices.Marshal
Imports System.Collections.Generic
Imports System.Data.OleDb
Imports System.Net.Mail
Imports WebSocketSharp


Partial Public Class uc_PlayCntrl_2
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Puts the foreground controls into the paused look: the stop button stays active and the
    ''' play/pause button shows Play, so the next press resumes. The position, file name and loop
    ''' icon become visible.
    ''' </summary>
    Private Sub SetFGButtons_Paused(sFilePath As String)
        cLblMBtn_StopNBV.ButtonType = cLblMediaButton.MediaButtonType.StopButton
        cLblMBtn_PlayPauseNBV.ButtonType = cLblMediaButton.MediaButtonType.PlayButton

        lblClipPositionNBV.Visible = True
        SetLabelText_ThreadSafe(lblClipPositionNBV, GetFGClipPosition)

        lblClipNameNBV.Visible = True
        Dim sName As String = String.Empty
        ' GetFileName can throw on a malformed path, so the name label then shows an empty string
        ' instead of the call failing.
        Try
            sName = System.IO.Path.GetFileName(sFilePath)
        Catch ex As Exception
            sName = String.Empty
        End Try
        SetLabelText_ThreadSafe(lblClipNameNBV, sName)

        lblLoopNBV.Visible = True
        ' -255 is the "not read" marker; if the player also returns -255, the loop icon keeps
        ' whatever image it already had.
        Dim iNumLoops As Integer = -255

        ' Exiting here leaves the position and name labels filled but skips the loop icon update.
        If frmUI.aborting Then Exit Sub 'abort check
        iNumLoops = frmUI.mvp.getClipNumLoops(Me._3DIndex, _3DLayers.FG_ClipLayer)

        If iNumLoops <> -255 Then
            ' A loop count of zero selects the mobius32 image; any other count selects the x1_32
            ' image.
            If iNumLoops = 0 Then
                Try
                    ' The old image is kept and disposed only after the label holds the new clone,
                    ' so the label never shows a disposed image. Failures are swallowed and the
                    ' message is only kept in a local.
                    Dim oldLoopImg As Image = lblLoopNBV.Image
                    lblLoopNBV.Image = My.Resources.Resources.mobius32.Clone
                    If oldLoopImg IsNot Nothing Then oldLoopImg.Dispose()
                Catch ex As Exception
                    Dim sMSG As String = ex.Message
                End Try
            Else
                Try
                    Dim oldLoopImg As Image = lblLoopNBV.Image
                    lblLoopNBV.Image = My.Resources.Resources.x1_32.Clone
                    If oldLoopImg IsNot Nothing Then oldLoopImg.Dispose()
                Catch ex As Exception
                    Dim sMSG As String = ex.Message
                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns the foreground controls to the idle look: both buttons are set to None, and the
    ''' labels are emptied, hidden and invalidated so the cleared state is repainted at once.
    ''' </summary>
    Private Sub SetFGButtons_Stopped()
        cLblMBtn_StopNBV.ButtonType = cLblMediaButton.MediaButtonType.None
        cLblMBtn_PlayPauseNBV.ButtonType = cLblMediaButton.MediaButtonType.None

        SetLabelText_ThreadSafe(lblClipPositionNBV, "")
        lblClipPositionNBV.Visible = False
        lblClipPositionNBV.Invalidate()
        SetLabelText_ThreadSafe(lblClipNameNBV, "")
        lblClipNameNBV.Visible = False
        lblClipNameNBV.Invalidate()
        lblLoopNBV.Image = Nothing
        lblLoopNBV.Visible = False
    End Sub

    ''' <summary>
    ''' Tracks which foreground clip is running and since when, and records a finished run through
    ''' POP_DB_RecordRunTime when the name changes or becomes blank. Example: Src "a.mp4" started
    ''' 10:00; a call at 10:05 with "b.mp4" records a.mp4 from 10:00, then tracks b.mp4 from now.
    ''' Names equal after trimming and lower-casing count as the same clip, so nothing is recorded.
    ''' </summary>
    Private Sub UpdateDB_FGV(RunningName As String)
        If (RunningName.Trim = "") Then      'XML templates have nothing playing in the foreground
            ' A blank name ends the current run; the record and the reset happen even if recording
            ' reports failure, unlike the change branch below.
            If (POP_FGVMedia_Start <> Nothing And POP_FGVMedia_Src <> "") Then
                POP_DB_RecordRunTime(_3DLayers.FG_ClipLayer, POP_FGVMedia_Start, POP_FGVMedia_Src)
                POP_FGVMedia_Start = Nothing
                POP_FGVMedia_Src = ""
            End If
        ElseIf (POP_FGVMedia_Src.Trim.ToLower <> RunningName.Trim.ToLower) Then
            If (POP_FGVMedia_Start <> Nothing And POP_FGVMedia_Src <> "") Then
                ' If recording fails, the old name and start time are kept, so the next call with
                ' a different name tries to record the same run again.
                If Not POP_DB_RecordRunTime(_3DLayers.FG_ClipLayer, POP_FGVMedia_Start, POP_FGVMedia_Src) Then Exit Sub
                POP_FGVMedia_Src = RunningName
                POP_FGVMedia_Start = Now
            Else
                ' No previous run to record (no start time or no source), so tracking simply
                ' begins.
                POP_FGVMedia_Src = RunningName
                POP_FGVMedia_Start = Now
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws clip progress as a pie over the given area: the swept part in faint gray, the rest in
    ''' translucent white, and a one-degree red line marking the current position. Brushes and pen
    ''' are disposed whether or not anything was drawn.
    ''' </summary>
    Private Sub DrawPie(ByRef e As Graphics, dClipTotalLength As Double, dClipPosition As Double, iDrawWidth As Integer, iDrawHeight As Integer)
        Dim myBrushTotal As SolidBrush               '- fill colors
        Dim myBrushPlayPosition As SolidBrush
        Dim myPen As Pen


        Dim colorClipTotalLengthFill = Color.FromArgb(10, Color.Gray)
        Dim colorClipPlayPosition = Color.FromArgb(70, Color.White)
        Dim colorPen = Color.FromArgb(175, Color.Red)

        myBrushTotal = New SolidBrush(colorClipTotalLengthFill)
        myBrushPlayPosition = New SolidBrush(colorClipPlayPosition)
        myPen = New Pen(colorPen)

        Dim PieMarkerEndAngle As Integer = -1
        ' Nothing is drawn unless length and position exceed 1, position is before the end and the
        ' area is larger than 1x1. Example: position 30 of 120 gives 360 * 0.25 = 90 degrees.
        If dClipTotalLength > 1 And dClipPosition > 1 And dClipPosition < dClipTotalLength And iDrawWidth > 1 And iDrawHeight > 1 Then
            PieMarkerEndAngle = (360 * (dClipPosition / dClipTotalLength))
            If PieMarkerEndAngle > 0 And PieMarkerEndAngle < 360 Then
                Dim Rect As New System.Drawing.Rectangle(0, 0, iDrawWidth, iDrawHeight)
                ' Translating down by the height and rotating -90 makes angle 0 point up with
                ' angles growing clockwise, so for a square area the pie starts at twelve o'clock;
                ' the transform stays on the Graphics passed in.
                e.TranslateTransform(0, 2 * Rect.Y + Rect.Height)
                e.RotateTransform(-90)
                e.SmoothingMode = SmoothingMode.AntiAlias
                e.FillPie(myBrushTotal, Rect, 0, PieMarkerEndAngle)
                e.FillPie(myBrushPlayPosition, Rect, PieMarkerEndAngle, 360 - PieMarkerEndAngle)
                e.DrawPie(myPen, Rect, PieMarkerEndAngle, 1)
            End If
        End If

        colorClipTotalLengthFill = Nothing
        colorClipPlayPosition = Nothing

        myBrushTotal.Dispose()
        myBrushTotal = Nothing

        myBrushPlayPosition.Dispose()
        myBrushPlayPosition = Nothing

        myPen.Dispose()
        myPen = Nothing
    End Sub

    ''' <summary>
    ''' Shows a clip's thumbnail as the background of pnl_BVprogram for the BG clip layer or
    ''' pnl_NBVprogram for the FG clip layer. BackgroundImageSRC holds the clip name shown, and a
    ''' case-insensitive match skips reloading.
    ''' </summary>
    Private Sub GrabThumb4Panel(Layer As _3DLayers, ClipName As String)
        ClipName = ClipName.Trim

        ' A blank name or "__BITMAP__" resets the panel to the tiled TransparentBG image, but only
        ' when a clip thumbnail is currently recorded, so repeated calls do no work.
        If ClipName.Trim = "" Or ClipName.ToUpper.Trim = "__BITMAP__" Then
            If Layer = _3DLayers.BG_ClipLayer Then
                If pnl_BVprogram.BackgroundImageSRC <> "" Then
                    pnl_BVprogram.BackgroundImageLayout = ImageLayout.Tile
                    pnl_BVprogram.BackgroundImage = My.Resources.Resources.TransparentBG.Clone
                    pnl_BVprogram.BackgroundImageSRC = ""
                    pnl_BVprogram.Update()
                End If
            ElseIf Layer = _3DLayers.FG_ClipLayer Then
                If pnl_NBVprogram.BackgroundImageSRC <> "" Then
                    pnl_NBVprogram.BackgroundImageLayout = ImageLayout.Tile
                    pnl_NBVprogram.BackgroundImage = My.Resources.Resources.TransparentBG.Clone
                    pnl_NBVprogram.BackgroundImageSRC = ""
                    pnl_NBVprogram.Update()
                End If
            End If
        ElseIf Not String.IsNullOrEmpty(ClipName) Then
            If Layer = _3DLayers.BG_ClipLayer Then
                If pnl_BVprogram.BackgroundImageSRC.Trim.ToUpper = ClipName.Trim.ToUpper Then Exit Sub

            ElseIf Layer = _3DLayers.FG_ClipLayer Then
                If pnl_NBVprogram.BackgroundImageSRC.Trim.ToUpper = ClipName.Trim.ToUpper Then Exit Sub
            End If

            Dim objImage As Image = Nothing
            Dim sThumbPath As String = ""
            ' A missing thumbnail path or file leaves the panel unchanged, including its
            ' BackgroundImageSRC.
            sThumbPath = glob_FindThumbnailPath(ClipName)

            If Not String.IsNullOrEmpty(sThumbPath) Then
                If glob_FileExists(sThumbPath) Then
                    objImage = SafeImageFromFile(sThumbPath)
                    If Not objImage Is Nothing Then
                        If Layer = _3DLayers.BG_ClipLayer Then
                            pnl_BVprogram.BackgroundImageLayout = ImageLayout.Stretch
                            Dim oldBGImg As Image = pnl_BVprogram.BackgroundImage
                            ' The panel receives a clone and the loaded image is disposed below,
                            ' so the panel owns its own copy; the previous background is disposed
                            ' only after the panel has repainted with the new one.
                            pnl_BVprogram.BackgroundImage = objImage.Clone
                            pnl_BVprogram.BackgroundImageSRC = ClipName
                            pnl_BVprogram.Update()
                            If oldBGImg IsNot Nothing Then oldBGImg.Dispose()
                        ElseIf Layer = _3DLayers.FG_ClipLayer Then
                            pnl_NBVprogram.BackgroundImageLayout = ImageLayout.Stretch
                            Dim oldFGImg As Image = pnl_NBVprogram.BackgroundImage
                            pnl_NBVprogram.BackgroundImage = objImage.Clone
                            pnl_NBVprogram.BackgroundImageSRC = ClipName
                            pnl_NBVprogram.Update()
                            If oldFGImg IsNot Nothing Then oldFGImg.Dispose()
                        End If

                        objImage.Dispose()
                        objImage = Nothing
                    Else
                        If LOG IsNot Nothing Then LOG.AddMSG("GrabThumb4Panel Attempt to Create Thumbnail for ucPlayControl Failed [" & sThumbPath & "]", True)

                        ' BackgroundImageSRC is cleared with the panel, so a later call for this
                        ' clip, or for the clip shown before, loads its thumbnail again.
                        If Layer = _3DLayers.BG_ClipLayer Then
                            pnl_BVprogram.BackgroundImageLayout = ImageLayout.Tile
                            pnl_BVprogram.BackgroundImage = My.Resources.Resources.TransparentBG.Clone
                            pnl_BVprogram.BackgroundImageSRC = ""
                            pnl_BVprogram.Update()
                        ElseIf Layer = _3DLayers.FG_ClipLayer Then
                            pnl_NBVprogram.BackgroundImageLayout = ImageLayout.Tile
                            pnl_NBVprogram.BackgroundImage = My.Resources.Resources.TransparentBG.Clone
                            pnl_NBVprogram.BackgroundImageSRC = ""
                            pnl_NBVprogram.Update()
                        End If
                    End If

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds GfxElements without image or dynamic-image elements whose media path is set but
    ''' names no existing file. Null elements and elements with a blank path are kept. Example:
    ''' [text, image with missing file, Nothing] becomes [text, Nothing].
    ''' </summary>
    Private Sub RemoveBadFilePaths_template(ByRef Template As clsGFXTemplate)
        If Not (Template Is Nothing OrElse Template.GfxElements Is Nothing) Then
            With Template
                Dim ValidElementsToKeep As List(Of clsGFXElement) = New List(Of clsGFXElement)
                Dim i As Integer = 0
                For i = 0 To .GfxElements.Length - 1
                    Dim bAdd As Boolean = True
                    If Not .GfxElements(i) Is Nothing AndAlso (.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.ImageObj Or .GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.DynamicImg) Then
                        If Not String.IsNullOrWhiteSpace(.GfxElements(i).GraphicObjMediaPath) Then
                            If Not glob_FileExists(.GfxElements(i).GraphicObjMediaPath) Then
                                bAdd = False
                            End If
                        End If
                    End If
                    If bAdd Then ValidElementsToKeep.Add(.GfxElements(i))
                Next
                .GfxElements = ValidElementsToKeep.ToArray
            End With
        End If
    End Sub

    ''' <summary>
    ''' Tears down the current foreground template: hides its running bug, frees the bitmaps cached
    ''' on its elements, then drops the template. _ForegroundGfxTemplate must be set, as it is read
    ''' at once. An abort exit skips the teardown and leaves the template in place.
    ''' </summary>
    Private Sub RemoveExisting_FGTemplate()
        ' A blank stored transition falls back to Crossfade so the hide step always has a
        ' transition name.
        If sLastUsedFGBugTransition.Trim = "" Then sLastUsedFGBugTransition = "Crossfade"

        ' The bug layer is touched only when the template had a bug intro video.
        If _ForegroundGfxTemplate.BugIntroVideo.Trim <> "" Then     'only want to hide if a bug was going to be shown
            Try
                If frmUI.aborting Then Exit Sub 'abort check
                frmUI.mvp.setNextClipTransition(Me._3DIndex, _3DLayers.FG_Bug, sLastUsedFGBugTransition, 0.3)

                If frmUI.aborting Then Exit Sub 'abort check
                ' A zero handle is passed as the next FG_Bug bitmap; a False result is only logged
                ' and teardown continues.
                If frmUI.mvp.setNextBitmap(Me._3DIndex, _3DLayers.FG_Bug, IntPtr.Zero.ToInt64) = False Then
                    If LOG IsNot Nothing Then LOG.AddMSG("usPlayCntrl->PassTemplateXML-> Hide RunningBug Failed", True)
                End If
            Catch ex As Exception
                If ex.Message IsNot Nothing Then
                    If LOG IsNot Nothing Then LOG.AddMSG("usPlayCntrl->PassTemplateXML SetBMP Failed " & ex.Message.ToString, True)
                Else
                    If LOG IsNot Nothing Then LOG.AddMSG("usPlayCntrl->PassTemplateXML SetBMP Failed", True)
                End If
            End Try
        End If

        Dim i As Integer = 0
        If Not _ForegroundGfxTemplate.GfxElements Is Nothing Then
            ' Each element's ScaledBMP and filmstrip bitmap are disposed and cleared so the
            ' dropped template holds no live bitmaps.
            For i = 0 To _ForegroundGfxTemplate.GfxElements.Length - 1
                If Not _ForegroundGfxTemplate.GfxElements(i) Is Nothing Then
                    If Not _ForegroundGfxTemplate.GfxElements(i).ScaledBMP Is Nothing Then
                        _ForegroundGfxTemplate.GfxElements(i).ScaledBMP.Dispose()
                        _ForegroundGfxTemplate.GfxElements(i).ScaledBMP = Nothing
                    End If

                    If Not _ForegroundGfxTemplate.GfxElements(i).Gif_Animatior Is Nothing Then
                        If Not _ForegroundGfxTemplate.GfxElements(i).Gif_Animatior.bPNGFramesVertFilmStrip Is Nothing Then
                            _ForegroundGfxTemplate.GfxElements(i).Gif_Animatior.bPNGFramesVertFilmStrip.Dispose()
                            _ForegroundGfxTemplate.GfxElements(i).Gif_Animatior.bPNGFramesVertFilmStrip = Nothing
                        End If
                    End If
                End If
            Next
        End If

        _ForegroundGfxTemplate = Nothing
    End Sub

    ''' <summary>
    ''' Opens the template's canvas wallpaper on layer 0, or stops and closes the CanvasWallpaper
    ''' layer when the template names no wallpaper. A named file that is missing or cannot be read
    ''' into FileInfo leaves the current wallpaper running.
    ''' </summary>
    Private Sub LoadTemplateWallpaper_FG(tmpGFX As clsGFXTemplate)
        If Not tmpGFX Is Nothing Then
            Dim cpFI As FileInfo = Nothing
            Dim bFail As Boolean = False
            If Not (tmpGFX.ParentCanvasWallPaper Is Nothing) Then
                If tmpGFX.ParentCanvasWallPaper.Trim <> "" Then
                    If glob_FileExists(tmpGFX.ParentCanvasWallPaper.Trim) Then
                        Try
                            cpFI = New FileInfo(tmpGFX.ParentCanvasWallPaper)
                        Catch ex As Exception
                            bFail = True
                        End Try
                        If bFail = False Then
                            Dim tmpOPTS As glob_mvPlay2_ClipOption = New glob_mvPlay2_ClipOption
                            ' Every branch disables audio, turns off auto close, auto-starts and
                            ' stretches. JPG, BMP and any unlisted extension play once without
                            ' rewind; the listed video extensions use a loop count of 0 with auto
                            ' rewind.
                            If cpFI.Extension.Trim.ToUpper = ".JPG" Or cpFI.Extension.Trim.ToUpper = ".BMP" Then
                                tmpOPTS.AudioEnabled = False
                                tmpOPTS.AutoClose = False
                                tmpOPTS.AutoRewind = False
                                tmpOPTS.AutoStart = True
                                tmpOPTS.Layer = 0
                                tmpOPTS.NumberOfLoops = 1
                                tmpOPTS.ResizeOption = _ResizeOptions._Stretch
                            ElseIf cpFI.Extension.Trim.ToUpper = ".MOV" Or cpFI.Extension.Trim.ToUpper = ".MPG" Or cpFI.Extension.Trim.ToUpper = ".MP4" Or cpFI.Extension.Trim.ToUpper = ".MKV" Or cpFI.Extension.Trim.ToUpper = ".AVI" Then
                                tmpOPTS.AudioEnabled = False
                                tmpOPTS.AutoClose = False
                                tmpOPTS.AutoRewind = True
                                tmpOPTS.AutoStart = True
                                tmpOPTS.Layer = 0
                                tmpOPTS.NumberOfLoops = 0
                                tmpOPTS.ResizeOption = _ResizeOptions._Stretch
                            Else
                                tmpOPTS.AudioEnabled = False
                                tmpOPTS.AutoClose = False
                                tmpOPTS.AutoRewind = False
                                tmpOPTS.AutoStart = True
                                tmpOPTS.Layer = 0
                                tmpOPTS.NumberOfLoops = 1
                                tmpOPTS.ResizeOption = _ResizeOptions._Stretch
                            End If
                            If frmUI.aborting Then Exit Sub 'abort check
                            ' Resize option, clip options, transition and easing are all "next
                            ' clip" settings, so they are set before openClip for the clip it
                            ' opens to use them.
                            frmUI.mvp.setNextClipResizeOption(Me._3DIndex, tmpOPTS.Layer, tmpOPTS.ResizeOption, 1)

                            If frmUI.aborting Then Exit Sub 'abort check
                            frmUI.mvp.setNextClipOptions(Me._3DIndex, tmpOPTS.Layer, tmpOPTS.AudioEnabled, tmpOPTS.NumberOfLoops, tmpOPTS.AutoStart, tmpOPTS.AutoClose, tmpOPTS.AutoRewind)

                            If frmUI.aborting Then Exit Sub 'abort check
                            frmUI.mvp.setNextClipTransition(Me._3DIndex, tmpOPTS.Layer, "Crossfade", 0.3)

                            If frmUI.aborting Then Exit Sub 'abort check
                            frmUI.mvp.setNextClipEasingCurve(Me._3DIndex, tmpOPTS.Layer, "InCubic", 0, 0, 0)

                            If frmUI.aborting Then Exit Sub 'abort check
                            frmUI.mvp.openClip(Me._3DIndex, tmpOPTS.Layer, tmpGFX.ParentCanvasWallPaper)
                            ' Blocks the calling thread for 300 ms after opening the wallpaper.
                            Thread.Sleep(300)
                        End If
                    End If
                Else
                    If frmUI.aborting Then Exit Sub 'abort check
                    ' A wallpaper value that is present but blank clears the layer, the same as a
                    ' missing value below; the clip is stopped before it is closed.
                    If ((frmUI.mvp.getClipFileName(Me._3DIndex, _3DLayers.CanvasWallpaper).Trim <> "")) Then

                        If frmUI.aborting Then Exit Sub 'abort check
                        frmUI.mvp.stopClip(Me._3DIndex, _3DLayers.CanvasWallpaper)

                        If frmUI.aborting Then Exit Sub 'abort check
                        frmUI.mvp.closeClip(Me._3DIndex, _3DLayers.CanvasWallpaper)
                    End If
                End If
            Else
                If frmUI.aborting Then Exit Sub 'abort check
                If (frmUI.mvp.getClipFileName(Me._3DIndex, _3DLayers.CanvasWallpaper).Trim <> "") Then

                    If frmUI.aborting Then Exit Sub 'abort check
                    frmUI.mvp.stopClip(Me._3DIndex, _3DLayers.CanvasWallpaper)

                    If frmUI.aborting Then Exit Sub 'abort check
                    frmUI.mvp.closeClip(Me._3DIndex, _3DLayers.CanvasWallpaper)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves the live layer to match a template whose first element is a live window, when the
    ''' display allows background resizing. GfxElements must hold at least one element. The element
    ''' rectangle is scaled from sign size into each section's output rectangle, and the LIVE
    ''' section is animated there.
    ''' </summary>
    Private Sub ResizeLivelayer_FG(tmpGFX As clsGFXTemplate)
        If Not tmpGFX Is Nothing Then
            If tmpGFX.GfxElements(0).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Then          'Update the Running Live Window
                If Displays(Me._3DIndex).bAllowBGResize Then
                    Dim rLiveLayer As Rectangle = tmpGFX.GfxElements(0).GraphicObjRectangle

                    Dim sigSECTION_Rect As New Rectangle()
                    Dim i As Integer = 0
                    If frmUI.aborting Then Exit Sub 'abort check
                    ' The loop count comes from the BG clip layer, while each section rectangle is
                    ' read from the FG clip layer through the call's parameters and applied to the
                    ' LIVE layer.
                    For i = 0 To frmUI.mvp.getNumSections(Me._3DIndex, _3DLayers.BG_ClipLayer) - 1
                        If glob_Debug Then If LOG IsNot Nothing Then LOG.AddMSG("[DEBUG] Index: " & Me._3DIndex.ToString & " ucPlayCntrl->PassTemplateXML->frmui.mvp.getSectionOutRect", False)
                        If frmUI.aborting Then Exit Sub 'abort check
                        ' A failed read ends the whole method, while a zero-size section stops the
                        ' loop and leaves later sections unmoved.
                        If frmUI.mvp.getSectionOutRect(Me._3DIndex, _3DLayers.FG_ClipLayer, i, sigSECTION_Rect.X, sigSECTION_Rect.Y, sigSECTION_Rect.Width, sigSECTION_Rect.Height) Then
                            If sigSECTION_Rect.Width > 0 And sigSECTION_Rect.Height > 0 Then
                                Dim iSigW As Integer = -1
                                Dim iSigH As Integer = -1
                                If frmUI.aborting Then Exit Sub 'abort check
                                frmUI.mvp.getSignSize(Me._3DIndex, iSigW, iSigH)
                                If iSigH > 0 And iSigW > 0 Then
                                    ' Example: sign 1920x1080, element (480,270,960,540), section
                                    ' (100,50,800,450) gives X 300, Y 162.5 rounded to even 162, W
                                    ' 400, H 225.
                                    Dim newLiveLayer_X As Integer = (rLiveLayer.X / iSigW) * sigSECTION_Rect.Width + sigSECTION_Rect.X
                                    Dim newLiveLayer_Y As Integer = (rLiveLayer.Y / iSigH) * sigSECTION_Rect.Height + sigSECTION_Rect.Y

                                    Dim newLiveLayer_W As Integer = (rLiveLayer.Width / iSigW) * sigSECTION_Rect.Width
                                    Dim newLiveLayer_H As Integer = (rLiveLayer.Height / iSigH) * sigSECTION_Rect.Height
                                    ' Only X and Y are clamped to zero; a zero or negative width
                                    ' or height skips the move for that section.
                                    If newLiveLayer_X < 0 Then newLiveLayer_X = 0
                                    If newLiveLayer_Y < 0 Then newLiveLayer_Y = 0

                                    If newLiveLayer_W > 0 And newLiveLayer_H > 0 Then
                                        If glob_Debug Then If LOG IsNot Nothing Then LOG.AddMSG("[DEBUG] Index:" & Me._3DIndex.ToString & " ucPlayCntrl->PassTemplateXML->frmui.mvp.setSectionOutRect: LiveLayer X: " & newLiveLayer_X.ToString & " Y: " & newLiveLayer_Y.ToString & " W: " & newLiveLayer_W.ToString & " H: " & newLiveLayer_H.ToString, False)

                                        If frmUI.aborting Then Exit Sub 'abort check
                                        ' The InCubic easing is set on the section before
                                        ' moveSectionOutRect, which animates over a duration of 1.
                                        frmUI.mvp.setSectionEasingCurve(Me._3DIndex, _3DLayers.LIVE, i, "InCubic", 1, 1, 0)
                                        frmUI.mvp.moveSectionOutRect(Me._3DIndex, _3DLayers.LIVE, i, newLiveLayer_X, newLiveLayer_Y, newLiveLayer_W, newLiveLayer_H, 1)
                                    End If
                                    sigSECTION_Rect = Nothing
                                    iSigW = 0
                                    iSigH = 0
                                    newLiveLayer_X = 0
                                    newLiveLayer_Y = 0
                                    newLiveLayer_W = 0
                                    newLiveLayer_H = 0
                                Else
                                    ' An unusable sign size makes scaling impossible, so the error
                                    ' is logged and no further sections are processed.
                                    If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->getSignSize Returned size value of 0 or less!", True)
                                    Exit Sub
                                End If
                            Else
                                Exit For
                            End If
                        Else
                            Exit Sub
                        End If
                    Next
                    rLiveLayer = Nothing

                    i = Nothing
                End If
            End If
        End If
    End Sub

End Class
