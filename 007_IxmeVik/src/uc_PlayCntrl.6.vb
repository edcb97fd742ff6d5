' Shows clip thumbnails on two preview panels and loads XML graphics templates ("bugs") onto a
' foreground or background layer of the renderer reached through frmUI.mvp. PassTemplateXML
' deserializes a clsGFXTemplate, stops a running bug playlist on that layer unless the playlist
' made the call, and hands the template to Load_ForegroundBugs or Load_BackgroundBugs before
' redrawing the matching overlay. On the foreground path the previous template is removed and its
' bitmaps disposed, then the wallpaper is set, the live and background-video sections are moved to
' the template's rectangles, and the intro video is played. Shared state is
' _ForegroundGfxTemplate, the stop-button captions, and each panel's BackgroundImageSRC. Most
' renderer calls first check frmUI.aborting, so a load can end partway while the program shuts
' down.
Imports System.Runtime.InteropServices
Imports System.Xml
Imports System.Threading
Imports System.IO
Imports Newtonsoft
Imports Newtonsoft.Json


Partial Public Class uc_PlayCntrl
    Inherits System.Windows.Forms.UserControl

    Dim bThisIsANewBGBug As Boolean
    ''' <summary>
    ''' Set by Load_ForegroundBugs: True when the template name differs from the stop button's
    ''' current caption, False when the same template is loaded again.
    ''' </summary>
    Dim bThisIsANewFGBug As Boolean


#Region "UserThumbnails"
    ''' <summary>
    ''' BackgroundImageSRC works as a cache key for each panel. A blank name or the "__BITMAP__"
    ''' marker shows the transparent placeholder. A name equal to the current one returns at once.
    ''' Any other name looks for ClipDirectory &amp; "Thumbs\" &amp; base name with .bmp, then .jpg.
    ''' For example, "D:\clips\intro.mov" looks for "Thumbs\intro.bmp" and "Thumbs\intro.jpg".
    ''' </summary>
    Private Sub GrabThumb4Panel(ByVal Layer As _3DLayers, ByVal ClipName As String)
        If ClipName.Trim = "" Or ClipName.ToUpper.Trim = "__BITMAP__" Then
            'No thumbnails names was sent so show user default
            'loading picture if this is a picture slot or no picture
            '(Empty slot) if it is nothing set
            If Layer = _3DLayers.BG_ClipLayer Then
                ' The placeholder is assigned only when the panel still holds a source name.
                ' Clearing SRC afterwards stops repeated calls from reloading it, and it also
                ' means the next real clip name can never match the cache.
                If Not pnl_BVprogram.BackgroundImageSRC = "" Then
                    pnl_BVprogram.BackgroundImageLayout = ImageLayout.Tile 'Tile = centered
                    pnl_BVprogram.BackgroundImage = My.Resources.TransparentBG.Clone
                    pnl_BVprogram.BackgroundImageSRC = ""
                    pnl_BVprogram.Update()
                End If
            ElseIf Layer = _3DLayers.FG_ClipLayer Then
                If Not pnl_NBVprogram.BackgroundImageSRC = "" Then
                    pnl_NBVprogram.BackgroundImageLayout = ImageLayout.Tile 'Tile = centered
                    pnl_NBVprogram.BackgroundImage = My.Resources.TransparentBG.Clone
                    pnl_NBVprogram.BackgroundImageSRC = ""
                    pnl_NBVprogram.Update()
                End If
            End If
            'Exit sub
            Exit Sub
        ElseIf ClipName.Trim <> "" Then

            'Check to see if we are reading the image information for the same image
            'if we are exit the sub
            If Layer = _3DLayers.BG_ClipLayer Then
                ' The comparison is trimmed and case-insensitive, so "Intro.mov " and "INTRO.MOV"
                ' count as the same clip and the file is not read again.
                If pnl_BVprogram.BackgroundImageSRC.Trim.ToUpper = ClipName.Trim.ToUpper Then Exit Sub
            ElseIf Layer = _3DLayers.FG_ClipLayer Then
                If pnl_NBVprogram.BackgroundImageSRC.Trim.ToUpper = ClipName.Trim.ToUpper Then Exit Sub
            End If

            Dim fInfo As IO.FileInfo
            Dim sFileName As String
            Dim bmpTemp As Bitmap = Nothing
            Dim sErr As String = ""
            Dim sFullFilePathToBitmap As String

            fInfo = New IO.FileInfo(ClipName.Trim)
            ' Everything after the last dot is dropped: "intro.final.mov" gives "intro.final". The
            ' name must contain a dot, because with none LastIndexOf returns -1 and Substring
            ' throws.
            sFileName = fInfo.Name.Substring(0, fInfo.Name.LastIndexOf("."))
            sFullFilePathToBitmap = ""
            fInfo = Nothing 'Clean up fInfo
            ' The .bmp is checked first and the .jpg check then overwrites the path, so when both
            ' files exist the .jpg is used.
            If File.Exists(glob_ProgramSettings.ClipDirectory & "Thumbs\" & sFileName & ".bmp") Then
                sFullFilePathToBitmap = glob_ProgramSettings.ClipDirectory & "Thumbs\" & sFileName & ".bmp"
            End If
            If File.Exists(glob_ProgramSettings.ClipDirectory & "Thumbs\" & sFileName & ".jpg") Then
                sFullFilePathToBitmap = glob_ProgramSettings.ClipDirectory & "Thumbs\" & sFileName & ".jpg"
            End If


            ' When neither thumbnail exists the path stays blank, no file matches, and the panel
            ' keeps its previous image and source name.
            If File.Exists(sFullFilePathToBitmap) = True Then

                ' The panel receives a clone of this bitmap, so the local copy can be disposed at
                ' the end of the branch without affecting what is displayed.
                bmpTemp = New Bitmap(sFullFilePathToBitmap)
                '3. put bmp in correct spot
                If Not bmpTemp Is Nothing Then
                    If Layer = _3DLayers.BG_ClipLayer Then
                        pnl_BVprogram.BackgroundImageLayout = ImageLayout.Stretch
                        ' The old image is held until the new clone is assigned and only then
                        ' disposed. The panel therefore never points at a disposed image.
                        Dim oldBGImg As Image = pnl_BVprogram.BackgroundImage
                        pnl_BVprogram.BackgroundImage = bmpTemp.Clone
                        If oldBGImg IsNot Nothing Then oldBGImg.Dispose()
                        ' The name is stored as passed, untrimmed. Later comparisons trim both
                        ' sides, so surrounding spaces do not defeat the cache.
                        pnl_BVprogram.BackgroundImageSRC = ClipName
                        pnl_BVprogram.Update()
                    ElseIf Layer = _3DLayers.FG_ClipLayer Then
                        pnl_NBVprogram.BackgroundImageLayout = ImageLayout.Stretch
                        Dim oldFGImg As Image = pnl_NBVprogram.BackgroundImage
                        pnl_NBVprogram.BackgroundImage = bmpTemp.Clone
                        If oldFGImg IsNot Nothing Then oldFGImg.Dispose()
                        pnl_NBVprogram.BackgroundImageSRC = ClipName
                        pnl_NBVprogram.Update()
                    End If
                    bmpTemp.Dispose()
                    bmpTemp = Nothing
                Else
                    If Layer = _3DLayers.BG_ClipLayer Then
                        pnl_BVprogram.BackgroundImageLayout = ImageLayout.Tile 'Tile = centered
                        pnl_BVprogram.BackgroundImage = My.Resources.TransparentBG.Clone
                        pnl_BVprogram.Update()
                    ElseIf Layer = _3DLayers.FG_ClipLayer Then
                        pnl_NBVprogram.BackgroundImageLayout = ImageLayout.Tile 'Tile = centered
                        pnl_NBVprogram.BackgroundImage = My.Resources.TransparentBG.Clone
                        pnl_NBVprogram.Update()
                    End If
                    Exit Sub
                End If
            End If
        End If
    End Sub
#End Region

#Region "Dorvodor.Bug.Template"
    ''' <summary>
    ''' Does nothing for an empty path or a missing file. bShowOnBackground selects the background
    ''' or foreground layer. The template name handed on is the file name without its extension:
    ''' "C:\tpl\Score.xml" becomes "Score", which later becomes the stop button's caption.
    ''' </summary>
    Private Sub PassTemplateXML(ByVal FilePath As String, ByVal bShowOnBackground As Boolean, Optional ByVal bCalledByPlaylist As Boolean = False)
        If FilePath = "" Then
            Exit Sub
        End If
        If Not File.Exists(FilePath) Then
            Exit Sub
        End If
        Dim tmpGFX As New clsGFXTemplate
        ' The serializer is built from the type of the fresh instance, clsGFXTemplate, so the XML
        ' root must match that class.
        Dim sXML_Serializer As New Xml.Serialization.XmlSerializer(tmpGFX.GetType)
        Dim reader As New StreamReader(FilePath)
        Dim bError As Boolean = False
        Try
            ' On success the empty instance is replaced by the deserialized one. On failure the
            ' reader is disposed inside the Catch and the sub returns after logging, without
            ' touching either layer.
            tmpGFX = CType(sXML_Serializer.Deserialize(reader), clsGFXTemplate)
        Catch ex As Exception
            LOG.AddMSG("Failed to deserialize template: " & FilePath, True)
            If Not reader Is Nothing Then
                reader.Dispose()
            End If
            reader = Nothing
            bError = True
        End Try
        If bError = True Then
            Exit Sub
        End If
        ' The reader is released here on the success path, before the layers are changed, so the
        ' file is not left open while the template loads.
        reader.Close()
        sXML_Serializer = Nothing
        If Not reader Is Nothing Then
            reader.Dispose()
        End If
        reader = Nothing
        If Not tmpGFX Is Nothing Then


            If bShowOnBackground = False Then


                If bCalledByPlaylist = False Then  'If the playlist called the extender we should not exit, since this will just keept eh playlist from running properly

                    ' A manual load takes over the layer: playlist mode is turned off, its items
                    ' are dropped and its cancel flag is raised. When the playlist itself is
                    ' loading the template, this block is skipped so the playlist keeps running.
                    If Me.FG_BugPlaylist.RunningPlaylistMode = True Then
                        Me.FG_BugPlaylist.RunningPlaylistMode = False
                        Me.FG_BugPlaylist.PlaylistItems = Nothing
                        Me.FG_BugPlaylist.PlayList_Cancel = True
                    End If

                End If


                ' The template is stored before Draw_FGOverlay runs, so the overlay is drawn from
                ' the new template.
                Load_ForegroundBugs(tmpGFX, Path.GetFileNameWithoutExtension(FilePath))

                Draw_FGOverlay()
            Else
                If bCalledByPlaylist = False Then   'If the playlist called the extender we should not exit, since this will just keept the playlist from running properly

                    If Me.BG_BugPlaylist.RunningPlaylistMode = True Then
                        Me.BG_BugPlaylist.RunningPlaylistMode = False
                        Me.BG_BugPlaylist.PlaylistItems = Nothing
                        Me.BG_BugPlaylist.PlayList_Cancel = True
                    End If

                End If

                Load_BackgroundBugs(tmpGFX, Path.GetFileNameWithoutExtension(FilePath))
                Draw_BGOverlay()
            End If
        End If
        FilePath = Nothing
    End Sub
#End Region




    ''' <summary>
    ''' Any previous template is removed first, so its bitmaps are disposed before the new one
    ''' replaces it. Renderer work runs only when the template has at least one element. A template
    ''' with no elements still becomes the stored template and still sets the stop button caption.
    ''' </summary>
    Private Sub Load_ForegroundBugs(ByVal tmpGFX As clsGFXTemplate, ByVal TemplateName As String)

        If Not tmpGFX Is Nothing Then
            If Not _ForegroundGfxTemplate Is Nothing Then
                RemoveExisting_FGTemplate()
            End If


            If Not tmpGFX.GfxElements Is Nothing AndAlso tmpGFX.GfxElements.Length > 0 Then

                ' The order is wallpaper, live-layer sections, background-video sections, then the
                ' intro video. The Length > 0 check above guarantees that element 0 exists for the
                ' resize steps.
                LoadTemplateWallpaper_FG(tmpGFX)
                ResizeLivelayer_FG(tmpGFX)
                ResizeBGVideo_FG(tmpGFX)
                PlayIntroVideo_FG(tmpGFX)

                ' The block timer is switched off while its intervals are recomputed and its
                ' pointer is reset to 1, then switched back on. This keeps it from ticking against
                ' half-updated values.
                frmUI.UcStatCrew1.tmrBlockMove.Enabled = False
                frmUI.UcStatCrew1.UpdateBlockIntervalValues()
                frmUI.UcStatCrew1.iLastPointer_Blocks = 1
                frmUI.UcStatCrew1.ApplyResultsBlockMove()
                frmUI.UcStatCrew1.tmrBlockMove.Enabled = True

            End If

            ' This comparison runs before the caption is replaced below, so it compares the new
            ' name with the previously loaded one. The test is trimmed and case-insensitive.
            If Me.cLblMBtn_Stop_FGBug.Text.Trim.ToUpper = TemplateName.Trim.ToUpper Then
                bThisIsANewFGBug = False
            Else
                bThisIsANewFGBug = True
            End If
        End If

        ' The template is stored even when it is Nothing. In that case the stored template becomes
        ' Nothing and the caption is still set.
        _ForegroundGfxTemplate = tmpGFX
        tmpGFX = Nothing

        Me.cLblMBtn_Stop_FGBug.Visible = True

        ' Visible is set directly, but the text goes through SetLabelText_ThreadSafe.
        SetLabelText_ThreadSafe(Me.cLblMBtn_Stop_FGBug, TemplateName)

    End Sub
    ''' <summary>
    ''' Requires _ForegroundGfxTemplate to be set, because it is dereferenced without a check. A
    ''' blank last-used transition is replaced by "Crossfade", and that value stays in
    ''' sLastUsedFGBugTransition for later removals. When the template had an intro video, the
    ''' FG_Bug layer gets that transition for 0.3 and is then given a zero bitmap handle. Renderer
    ''' failures are logged but do not stop the disposal below.
    ''' </summary>
    Private Sub RemoveExisting_FGTemplate()
        'This sub is not threadsafe and should only be called from threadsafe subs!
        If sLastUsedFGBugTransition.Trim = "" Then
            sLastUsedFGBugTransition = "Crossfade"
        End If


        If Not _ForegroundGfxTemplate.BugIntroVideo.Trim = "" Then
            'Then a bug intro video was loaded remove it
            Dim bHasError As Boolean = False
            Try
                If frmUI.aborting Then Exit Sub
                frmUI.mvp.setNextClipTransition(Me._3DIndex, _3DLayers.FG_Bug, sLastUsedFGBugTransition, 0.3)
                If frmUI.aborting Then Exit Sub
                If Not frmUI.mvp.setNextBitmap(Me._3DIndex, _3DLayers.FG_Bug, IntPtr.Zero.ToInt64) Then
                    LOG.AddMSG("usPlayCntrl->PassTemplateXML-> Hide RunningBug Failed", True)
                    bHasError = True
                End If
            Catch ex As Exception
                If Not ex.Message Is Nothing Then
                    LOG.AddMSG("usPlayCntrl->PassTemplateXML SetBMP Failed " & ex.Message.ToString, True)
                Else
                    LOG.AddMSG("usPlayCntrl->PassTemplateXML SetBMP Failed", True)
                End If
                bHasError = True
            End Try
        End If

        'Dispose of the older garphic elements
        Dim i As Integer = 0
        ' Each non-null element has its scaled bitmap and its GIF frame set disposed and set to
        ' Nothing. Null entries in the array are skipped.
        If Not _ForegroundGfxTemplate.GfxElements Is Nothing Then
            For i = 0 To _ForegroundGfxTemplate.GfxElements.Length - 1
                If Not _ForegroundGfxTemplate.GfxElements(i) Is Nothing Then
                    If Not _ForegroundGfxTemplate.GfxElements(i).ScaledBMP Is Nothing Then
                        _ForegroundGfxTemplate.GfxElements(i).ScaledBMP.Dispose()
                        _ForegroundGfxTemplate.GfxElements(i).ScaledBMP = Nothing
                    End If
                    If Not _ForegroundGfxTemplate.GfxElements(i).Gif_Animatior Is Nothing Then
                        If Not _ForegroundGfxTemplate.GfxElements(i).Gif_Animatior.bPNGFrames Is Nothing Then
                            _ForegroundGfxTemplate.GfxElements(i).Gif_Animatior.bPNGFrames.Dispose()
                            _ForegroundGfxTemplate.GfxElements(i).Gif_Animatior.bPNGFrames = Nothing
                        End If
                    End If
                End If
            Next
        End If


        ' Clearing the stored template after disposal means nothing keeps using the disposed
        ' bitmaps through it.
        _ForegroundGfxTemplate = Nothing


    End Sub
    ''' <summary>
    ''' Reads ParentCanvasWallPaper. If the path is set and the file exists, it is opened on layer
    ''' 0. If the path is set but the file is missing, nothing changes. If the path is blank or
    ''' Nothing, any clip on the CanvasWallpaper layer is stopped and closed, but only when
    ''' getClipFileName reports a file name.
    ''' </summary>
    Private Sub LoadTemplateWallpaper_FG(ByVal tmpGFX As clsGFXTemplate)

        Dim bHasError As Boolean = False

        If Not tmpGFX.ParentCanvasWallPaper Is Nothing Then
            If Not tmpGFX.ParentCanvasWallPaper.Trim = "" Then
                'Load background video or picture(bitmap or JPEG)
                If File.Exists(tmpGFX.ParentCanvasWallPaper.Trim) = True Then
                    Dim fInfo As FileInfo
                    Try
                        fInfo = New FileInfo(tmpGFX.ParentCanvasWallPaper)
                    Catch ex As Exception
                        bHasError = True
                    End Try
                    If bHasError = True Then Exit Sub
                    Dim tmpBGClipSettings As New glob_mvPlay2_ClipOption
                    ' The extension test is case-insensitive. .jpg and .bmp play once without
                    ' rewind. .mov, .mpg, .mp4, .mkv and .avi use NumberOfLoops 0 with AutoRewind
                    ' on. Any other extension, such as ".jpeg", gets the same settings as the
                    ' still images.
                    If fInfo.Extension.Trim.ToUpper = ".JPG" Or fInfo.Extension.Trim.ToUpper = ".BMP" Then
                        With tmpBGClipSettings
                            .AudioEnabled = False
                            .AutoClose = False
                            .AutoRewind = False
                            .AutoStart = True
                            .Layer = 0
                            .NumberOfLoops = 1
                            .ResizeOption = _ResizeOptions._Stretch
                        End With
                    ElseIf fInfo.Extension.Trim.ToUpper = ".MOV" Or fInfo.Extension.Trim.ToUpper = ".MPG" Or fInfo.Extension.Trim.ToUpper = ".MP4" Or fInfo.Extension.Trim.ToUpper = ".MKV" Or fInfo.Extension.Trim.ToUpper = ".AVI" Then
                        With tmpBGClipSettings
                            .AudioEnabled = False
                            .AutoClose = False
                            .AutoRewind = True
                            .AutoStart = True
                            .Layer = 0
                            .NumberOfLoops = 0
                            .ResizeOption = _ResizeOptions._Stretch
                        End With
                    Else
                        With tmpBGClipSettings
                            .AudioEnabled = False
                            .AutoClose = False
                            .AutoRewind = False
                            .AutoStart = True
                            .Layer = 0
                            .NumberOfLoops = 1
                            .ResizeOption = _ResizeOptions._Stretch
                        End With
                    End If
                    If frmUI.aborting Then Exit Sub
                    ' The settings are sent in a fixed order: resize option, clip options,
                    ' Crossfade transition of 0.3, InCubic easing, and only then openClip. This
                    ' way the clip opens with every option already set.
                    frmUI.mvp.setNextClipResizeOption(Me._3DIndex, tmpBGClipSettings.Layer, CInt(tmpBGClipSettings.ResizeOption), 1)
                    If frmUI.aborting Then Exit Sub
                    frmUI.mvp.setNextClipOptions(Me._3DIndex, tmpBGClipSettings.Layer, tmpBGClipSettings.AudioEnabled, tmpBGClipSettings.NumberOfLoops, tmpBGClipSettings.AutoStart, tmpBGClipSettings.AutoClose, tmpBGClipSettings.AutoRewind)
                    If frmUI.aborting Then Exit Sub
                    frmUI.mvp.setNextClipTransition(Me._3DIndex, tmpBGClipSettings.Layer, "Crossfade", 0.3)
                    If frmUI.aborting Then Exit Sub
                    frmUI.mvp.setNextClipEasingCurve(Me._3DIndex, tmpBGClipSettings.Layer, "InCubic", 0, 0, 0)
                    If frmUI.aborting Then Exit Sub
                    frmUI.mvp.openClip(Me._3DIndex, tmpBGClipSettings.Layer, tmpGFX.ParentCanvasWallPaper)
                    ' Blocks the calling thread for 300 ms after openClip before the section
                    ' resizing that follows.
                    Thread.Sleep(300)
                End If
            Else
                'If there is a background video for this layer remove it
                If frmUI.aborting Then Exit Sub
                Dim sTempString As String
                sTempString = frmUI.mvp.getClipFileName(Me._3DIndex, _3DLayers.CanvasWallpaper)
                ' The clip is stopped before it is closed, and both steps are skipped when the
                ' layer reports no file.
                If Not sTempString.Trim = "" Then
                    If frmUI.aborting Then Exit Sub
                    frmUI.mvp.stopClip(Me._3DIndex, _3DLayers.CanvasWallpaper)
                    If frmUI.aborting Then Exit Sub
                    frmUI.mvp.closeClip(Me._3DIndex, _3DLayers.CanvasWallpaper)
                End If
            End If
        Else
            If frmUI.aborting Then Exit Sub
            Dim sTempString As String
            sTempString = frmUI.mvp.getClipFileName(Me._3DIndex, _3DLayers.CanvasWallpaper)
            If Not sTempString.Trim = "" Then
                If frmUI.aborting Then Exit Sub
                frmUI.mvp.stopClip(Me._3DIndex, _3DLayers.CanvasWallpaper)
                If frmUI.aborting Then Exit Sub
                frmUI.mvp.closeClip(Me._3DIndex, _3DLayers.CanvasWallpaper)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Runs only when element 0 is a LiveWindow and the display allows background resizing. The
    ''' template rectangle is in sign coordinates and is scaled into each section's output
    ''' rectangle. With a 1920x1080 sign, source X 480 and W 960, and a section at X 100 with W
    ''' 1000, the result is X = 480/1920*1000+100 = 350 and W = 960/1920*1000 = 500.
    ''' </summary>
    Private Sub ResizeLivelayer_FG(ByVal tmpGFX As clsGFXTemplate)
        'Resize the MediaObjects 
        Dim i1 As Integer
        Dim sectionsCountF As Short
        Dim pxLTN As Integer
        Dim pxTTN As Integer
        Dim pxWMN As Integer
        Dim pxHMN As Integer
        Dim r As Rectangle

        If tmpGFX.GfxElements(0).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Then
            If Displays(_3DIndex).bAllowBGResize = True Then

                Dim sourceR As Rectangle = tmpGFX.GfxElements(0).GraphicObjRectangle

                If frmUI.aborting Then Exit Sub
                sectionsCountF = frmUI.mvp.getNumSections(Me._3DIndex, _3DLayers.BG_ClipLayer)

                For i1 = 0 To sectionsCountF - 1
                    If glob_Debug = True Then LOG.AddMSG("[DEBUG] Index: " & Me._3DIndex.ToString & " ucPlayCntrl->PassTemplateXML->frmui.mvp.getSectionOutRect", False)
                    If frmUI.aborting Then Exit Sub
                    ' The section count comes from BG_ClipLayer, while each section rectangle is
                    ' read from FG_ClipLayer and the move is applied to LIVE. A failed read ends
                    ' the whole sub. An empty section ends the loop, so any later sections are
                    ' left unchanged.
                    If frmUI.mvp.getSectionOutRect(Me._3DIndex, _3DLayers.FG_ClipLayer, CShort(i1), r.X, r.Y, r.Width, r.Height) = False Then
                        Exit Sub
                    Else
                        If r.Width <= 0 Or r.Height <= 0 Then
                            Exit For
                        End If
                    End If

                    Dim xVSize As Integer = -1
                    Dim yVSize As Integer = -1

                    If frmUI.aborting Then Exit Sub
                    ' The sign size is fetched again for every section. A zero or negative size is
                    ' logged and ends the sub, which also prevents a division by zero below.
                    frmUI.mvp.getSignSize(Me._3DIndex, xVSize, yVSize)

                    If yVSize <= 0 Or xVSize <= 0 Then
                        LOG.AddMSG("ucPlayCntrl->getSignSize Returned size value of 0 or less!", True)
                        Exit Sub
                    End If


                    ' CInt rounds halves to the even number, so a computed 2.5 becomes 2 and 3.5
                    ' becomes 4.
                    pxLTN = CInt((sourceR.X / xVSize * r.Width) + r.X)
                    pxTTN = CInt((sourceR.Y / yVSize * r.Height) + r.Y)
                    pxWMN = CInt((sourceR.Width / xVSize * r.Width))
                    pxHMN = CInt((sourceR.Height / yVSize * r.Height))


                    ' Only the left and top edges are clamped to 0. A result with zero or negative
                    ' width or height skips the move for that section.
                    If pxLTN < 0 Then pxLTN = 0
                    If pxTTN < 0 Then pxTTN = 0

                    If pxWMN > 0 And pxHMN > 0 Then
                        If glob_Debug = True Then LOG.AddMSG("[DEBUG] Index:" & Me._3DIndex.ToString & " ucPlayCntrl->PassTemplateXML->frmui.mvp.setSectionOutRect: LiveLayer X: " & pxLTN.ToString & " Y: " & pxTTN.ToString & " W: " & pxWMN.ToString & " H: " & pxHMN.ToString, False)
                        If frmUI.aborting Then Exit Sub
                        ' The easing curve is set before the move, so the one-unit move to the new
                        ' rectangle uses InCubic.
                        frmUI.mvp.setSectionEasingCurve(Me._3DIndex, _3DLayers.LIVE, CShort(i1), "InCubic", 1, 1, 0)
                        frmUI.mvp.moveSectionOutRect(Me._3DIndex, _3DLayers.LIVE, CShort(i1), pxLTN, pxTTN, pxWMN, pxHMN, 1)
                    End If
                    r = New Rectangle
                    xVSize = 0
                    yVSize = 0
                    pxLTN = 0
                    pxTTN = 0
                    pxWMN = 0
                    pxHMN = 0
                Next
                sectionsCountF = 0
                sourceR = New Rectangle
                i1 = Nothing
            End If
        End If
    End Sub
    ''' <summary>
    ''' Looks for a BG_VideoLayer element in slot 0, then slot 1. When none is found, sourceR keeps
    ''' width 0 and nothing is moved. With exactly one element a null entry is tolerated. With two
    ''' or more, element 0 is read without a null check.
    ''' </summary>
    Private Sub ResizeBGVideo_FG(ByVal tmpGFX As clsGFXTemplate)
        'Resize the MediaObjects 
        Dim i1 As Integer
        Dim sectionsCountF As Short
        Dim pxLTN As Integer
        Dim pxTTN As Integer
        Dim pxWMN As Integer
        Dim pxHMN As Integer
        Dim r As Rectangle

        If tmpGFX.GfxElements.Length >= 1 Then

            Dim sourceR As New Rectangle

            If tmpGFX.GfxElements.Length = 1 Then
                'Determine if this is either temp_BG or BG_VideoLayer
                If Not tmpGFX.GfxElements(0) Is Nothing Then
                    If tmpGFX.GfxElements(0).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Then
                        sourceR = tmpGFX.GfxElements(0).GraphicObjRectangle
                    End If
                End If
            ElseIf tmpGFX.GfxElements.Length >= 2 Then
                'Determine if this is either temp_BG or BG_VideoLayer
                If tmpGFX.GfxElements(0).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Then
                    sourceR = tmpGFX.GfxElements(0).GraphicObjRectangle
                ElseIf tmpGFX.GfxElements(1).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Then
                    sourceR = tmpGFX.GfxElements(1).GraphicObjRectangle
                End If
            End If

            ' The width test is how a "not found" result is skipped: only a rectangle taken from a
            ' BG_VideoLayer element has a positive width.
            If Displays(_3DIndex).bAllowBGResize = True And sourceR.Width > 0 Then
                If frmUI.aborting Then Exit Sub
                sectionsCountF = frmUI.mvp.getNumSections(Me._3DIndex, _3DLayers.BG_ClipLayer)

                For i1 = 0 To sectionsCountF - 1



                    If glob_Debug = True Then LOG.AddMSG("[DEBUG] Index: " & Me._3DIndex.ToString & " ucPlayCntrl->PassTemplateXML->frmui.mvp.getSectionOutRect", False)
                    If frmUI.aborting Then Exit Sub
                    ' The section count, read source and failure handling are the same as in
                    ' ResizeLivelayer_FG. Here the scaled rectangle is applied to BG_ClipLayer.
                    If frmUI.mvp.getSectionOutRect(Me._3DIndex, _3DLayers.FG_ClipLayer, CShort(i1), r.X, r.Y, r.Width, r.Height) = False Then
                        Exit Sub
                    Else
                        If r.Width <= 0 Or r.Height <= 0 Then
                            Exit For
                        End If
                    End If

                    Dim xVSize As Integer = -1
                    Dim yVSize As Integer = -1

                    If frmUI.aborting Then Exit Sub
                    frmUI.mvp.getSignSize(Me._3DIndex, xVSize, yVSize)

                    If yVSize <= 0 Or xVSize <= 0 Then
                        LOG.AddMSG("ucPlayCntrl->getSignSize Returned size value of 0 or less!", True)
                        Exit Sub
                    End If
                    ' This uses the same sign-to-section scaling as the live layer. For example,
                    ' source Y 270 and H 540 on a 1080-high sign, mapped into a section at Y 0
                    ' with H 600, gives Y 150 and H 300.
                    pxLTN = CInt((sourceR.X / xVSize * r.Width) + r.X)
                    pxTTN = CInt((sourceR.Y / yVSize * r.Height) + r.Y)
                    pxWMN = CInt((sourceR.Width / xVSize * r.Width))
                    pxHMN = CInt((sourceR.Height / yVSize * r.Height))
                    If pxLTN < 0 Then pxLTN = 0
                    If pxTTN < 0 Then pxTTN = 0
                    If pxWMN > 0 And pxHMN > 0 Then
                        If glob_Debug = True Then LOG.AddMSG("[DEBUG] Index:" & Me._3DIndex.ToString & " ucPlayCntrl->PassTemplateXML->frmui.mvp.setSectionOutRect: BGVideo X: " & pxLTN.ToString & " Y: " & pxTTN.ToString & " W: " & pxWMN.ToString & " H: " & pxHMN.ToString, False)
                        If frmUI.aborting Then Exit Sub
                        frmUI.mvp.setSectionEasingCurve(Me._3DIndex, _3DLayers.BG_ClipLayer, CShort(i1), "InCubic", 1, 1, 0)
                        If frmUI.aborting Then Exit Sub
                        frmUI.mvp.moveSectionOutRect(Me._3DIndex, _3DLayers.BG_ClipLayer, CShort(i1), pxLTN, pxTTN, pxWMN, pxHMN, 1)

                        ' When the setting is on, the background bug intro and the background bug
                        ' layers get the same rectangle and easing as the video. The background
                        ' bug then follows the resized video section.
                        If glob_ProgramSettings.BGBug_ResizeToBGVideo = True Then
                            If frmUI.aborting Then Exit Sub
                            frmUI.mvp.setSectionEasingCurve(Me._3DIndex, _3DLayers.BG_BugIntro, CShort(i1), "InCubic", 1, 1, 0)
                            If frmUI.aborting Then Exit Sub
                            frmUI.mvp.moveSectionOutRect(Me._3DIndex, _3DLayers.BG_BugIntro, CShort(i1), pxLTN, pxTTN, pxWMN, pxHMN, 1)

                            If frmUI.aborting Then Exit Sub
                            frmUI.mvp.setSectionEasingCurve(Me._3DIndex, _3DLayers.BG_Bug, CShort(i1), "InCubic", 1, 1, 0)
                            If frmUI.aborting Then Exit Sub
                            frmUI.mvp.moveSectionOutRect(Me._3DIndex, _3DLayers.BG_Bug, CShort(i1), pxLTN, pxTTN, pxWMN, pxHMN, 1)

                        End If

                    End If
                    ' The rectangle and computed values are reset before the next section, so a
                    ' failed read never reuses the previous section's numbers.
                    r = New Rectangle
                    xVSize = 0
                    yVSize = 0
                    pxLTN = 0
                    pxTTN = 0
                    pxWMN = 0
                    pxHMN = 0
                Next
                sectionsCountF = 0
                sourceR = New Rectangle
                i1 = Nothing
            End If
        End If


    End Sub


End Class
