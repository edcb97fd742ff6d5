' Handles the template editor's media choices: a canvas wallpaper, an intro video and picture
' elements, plus a reordering that keeps a background video layer in a fixed slot. Each picker
' copies the chosen file into the Templates subfolder of modGlobals.MediaDir under its own file
' name, and the template stores the copied path, not the original. The wallpaper and intro-video
' handlers create myGfxTemplate when it is Nothing, and they act as toggles: when a path is
' already set they clear it, otherwise they open the shared myOpenFileDialog. Each successful
' selection ends with ReDraw, and element changes also call ListGFXObjs so the object list matches
' GfxElements.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports Newtonsoft.Json
Imports _System = System
Imports _Drawing = System.Drawing
Imports _IO = System.IO

Partial Public Class frmTemplate
    Inherits System.Windows.Forms.Form

#Region "MediaSelection"

#Region "IntroBG"


    ''' <summary>
    ''' Rebuilds GfxElements in a fixed order. Slot 0 holds the existing element 0 only if it is a
    ''' LiveWindow. Slot 1 holds the first BG_VideoLayer found, or a new default layer if there is
    ''' none. All other elements follow in their original order. For example, [LiveWindow, ImageA,
    ''' BG, TextB] becomes [LiveWindow, BG, ImageA, TextB], and [ImageA, BG] becomes [Nothing, BG,
    ''' ImageA].
    ''' </summary>
    Private Sub AddBGVideoWindow()
        If myGfxTemplate.GfxElements Is Nothing = False Then
            If myGfxTemplate.GfxElements.Length >= 1 Then


                ' Starts with a single slot kept for the live window. If element 0 is not a
                ' LiveWindow, this slot stays Nothing, and readers of GfxElements(0) must allow
                ' for that.
                Dim tmpGfxElls(0) As clsGFXElement
                If myGfxTemplate.GfxElements(0) IsNot Nothing AndAlso myGfxTemplate.GfxElements(0).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Then
                    tmpGfxElls(0) = myGfxTemplate.GfxElements(0)
                    tmpGfxElls(0).SupportsLiveVideo = ft_allowLive
                End If
                If tmpGfxElls Is Nothing = False Then
                    ' tmpGfxElls is never Nothing at this point, so the array always grows to two
                    ' slots here.
                    ReDim Preserve tmpGfxElls(tmpGfxElls.Length)
                    tmpGfxElls(1) = New clsGFXElement
                    ' The default layer covers the whole display size of pnl_Child at origin 0,0,
                    ' with bg_video-3.png from the application folder as its media path.
                    tmpGfxElls(1).GraphicObjParentSize = pnl_Child.DisplaySize
                    tmpGfxElls(1).GraphicObjRectangle = New Rectangle(0, 0, pnl_Child.DisplaySize.Width, pnl_Child.DisplaySize.Height)
                    tmpGfxElls(1).GraphicObjName = "BG Video Layer"
                    With tmpGfxElls(1)
                        .GraphicObjLocation = New System.Drawing.Point(0, 0)
                        .GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer
                        .GraphicObjMediaPath = Application.StartupPath & "\" & "bg_video-3.png"
                        .SupportsBGVideoResize = ft_allowBGResize
                    End With

                    ' Makes sure only the first BG_VideoLayer replaces the default. Any later BG
                    ' layers match neither branch below and are dropped from the rebuilt array.
                    Dim foundVid As Object = False
                    If myGfxTemplate.GfxElements Is Nothing = False AndAlso myGfxTemplate.GfxElements.Length > 0 Then
                        For Each xObj As clsGFXElement In myGfxTemplate.GfxElements
                            If xObj Is Nothing Then Continue For
                            If xObj.GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer And foundVid = False Then
                                ' The existing layer replaces the default, so the
                                ' SupportsBGVideoResize value set above applies only when no layer
                                ' existed. An existing layer keeps its own setting.
                                tmpGfxElls(1) = xObj
                                foundVid = True
                            ElseIf xObj.GraphicObjType <> clsGFXElement.ObjTypes.BG_VideoLayer And xObj.GraphicObjType <> clsGFXElement.ObjTypes.LiveWindow Then
                                ' Appends at the current end, one ReDim per element, which keeps
                                ' the relative order of the remaining elements.
                                Dim tmpNewIndex As Integer = tmpGfxElls.Length
                                ReDim Preserve tmpGfxElls(tmpNewIndex)
                                tmpGfxElls(tmpNewIndex) = xObj
                            End If
                        Next
                    End If
                End If
                myGfxTemplate.GfxElements = tmpGfxElls
                tmpGfxElls = Nothing

                ' The list is refreshed before the canvas is redrawn, because both read the
                ' replaced GfxElements array.
                ListGFXObjs()
                ReDraw()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Toggles the canvas wallpaper. With a path set, a click clears it. Otherwise the user picks
    ''' an image or video, it is copied into the Templates folder, and its copied path becomes
    ''' ParentCanvasWallPaper.
    ''' </summary>
    Private Sub btnSetWallPaper_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetWallPaper.Click
        If myGfxTemplate Is Nothing Then myGfxTemplate = New clsGFXTemplate
        If myGfxTemplate.ParentCanvasWallPaper <> "" Then
            If myGfxTemplate Is Nothing = False Then
                myGfxTemplate.ParentCanvasWallPaper = ""
                Me.lblWallpaperPathDesc.Text = ""
                btnSetWallPaper.Text = "..."
            End If
        Else
            ' These dialog settings are written on every use because the same dialog instance is
            ' shared with the intro-video and picture pickers, which use different filters.
            myOpenFileDialog.AutoUpgradeEnabled = False
            myOpenFileDialog.ShowHelp = True
            myOpenFileDialog.FileName = ""
            myOpenFileDialog.InitialDirectory = "C:\"
            myOpenFileDialog.Filter = "Media Files|*.bmp;*.jpg;*.png;*.mpg;*.avi;*.mov;*.mp4;*.mkv"
            myOpenFileDialog.RestoreDirectory = True
            Dim result As System.Windows.Forms.DialogResult
            Try
                If Me Is Nothing Or Me.IsDisposed Then Exit Sub
                ' If ShowDialog throws, the exception is swallowed and result keeps its default
                ' value, so the check below does not proceed.
                result = myOpenFileDialog.ShowDialog(Me)
            Catch ex As Exception
            End Try
            ' The expression reduces to result = OK: Not (result <> OK Or result = Yes) is true
            ' only for OK.
            If Not (Not result = System.Windows.Forms.DialogResult.OK Or result = System.Windows.Forms.DialogResult.Yes) Then
                Dim sourceMedia As String = myOpenFileDialog.FileName
                Dim srcFinfo As System.IO.FileInfo
                srcFinfo = Nothing
                Try
                    srcFinfo = New System.IO.FileInfo(sourceMedia)
                Catch ex As Exception
                    srcFinfo = Nothing
                End Try
                If srcFinfo Is Nothing = False Then
                    Dim dstFolder As String = modGlobals.MediaDir & "Templates\"

                    If System.IO.Directory.Exists(dstFolder) = False Then
                        Try
                            System.IO.Directory.CreateDirectory(dstFolder)
                        Catch ex As Exception
                        End Try
                    End If
                    ' The destination keeps the source file name, so any different file of the
                    ' same name already in Templates is the copy target.
                    Dim dstPath As String = dstFolder & srcFinfo.Name
                    Dim dstFInfo As System.IO.FileInfo = Nothing
                    Try
                        dstFInfo = New System.IO.FileInfo(dstPath)
                    Catch ex As Exception
                        dstFInfo = Nothing
                    End Try
                    If dstFInfo Is Nothing = False Then
                        ' The copy is skipped when the chosen file already is the destination.
                        ' This is an exact string comparison of the two paths.
                        If sourceMedia <> dstPath Then
                            Dim OverWriteOld As Microsoft.VisualBasic.FileIO.UIOption = Microsoft.VisualBasic.FileIO.UIOption.AllDialogs
                            Try
                                ' With UIOption.AllDialogs the shell shows progress and asks
                                ' before overwriting. A cancel there throws
                                ' OperationCanceledException, and the wallpaper stays unchanged.
                                My.Computer.FileSystem.CopyFile(sourceMedia, dstPath, OverWriteOld)
                                ' A size difference between source and copy shows an error and
                                ' ends the handler without changing the wallpaper.
                                If srcFinfo.Length <> dstFInfo.Length Then
                                    If Me Is Nothing = True Or Me.IsDisposed = True Then Exit Sub
                                    Dim diaX As New diaMsgBox("Source file and copy are different sizes.", "Copy Error", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                                    diaX.ShowDialog(Me)
                                    If diaX Is Nothing = False Then
                                        diaX.Dispose()
                                        diaX = Nothing
                                    End If
                                    Exit Sub
                                End If
                            Catch ex As Exception
                                ' Any copy exception, including the cancel described above, leaves
                                ' the wallpaper unchanged.
                                Exit Sub
                            End Try
                            OverWriteOld = Nothing
                        End If
                        ' Only BMP, JPG and PNG files are loaded for the size check. Video files
                        ' go straight to being set as wallpaper.
                        If srcFinfo.Extension.ToUpper = ".BMP" Or srcFinfo.Extension.ToUpper = ".JPG" Or srcFinfo.Extension.ToUpper = ".PNG" Then
                            Dim imgInP As System.Drawing.Image = Nothing
                            Try
                                ' If the copied image cannot be loaded, the message below is shown
                                ' and imgInP stays Nothing, which leads to Exit Sub further down,
                                ' so a corrupt image is never set.
                                imgInP = modGlobals.SafeImageFromFile(dstPath)
                            Catch exx As Exception
                                If Me Is Nothing = False And Me.IsDisposed = False Then
                                    Dim dia As New diaMsgBox("Selected image is corrupt", "Error drawing image", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                                    dia.ShowDialog(Me)
                                    If dia Is Nothing = False Then
                                        dia.Dispose()
                                        dia = Nothing
                                    End If
                                    imgInP = Nothing
                                End If
                            End Try
                            If imgInP Is Nothing = False Then
                                ' Ratios of image size to panel size. For example, a 3840 px wide
                                ' image on a 1920 px panel gives resDiffW = 2.0, which triggers
                                ' the warning.
                                Dim resDiffW As Double = imgInP.Width / Me.pnl_Child.Size.Width
                                Dim resDiffH As Double = imgInP.Height / Me.pnl_Child.Size.Height
                                ' The image is disposed straight after it is measured, so the file
                                ' is not held open while the wallpaper path is stored.
                                imgInP.Dispose()
                                ' The width ratio warns at exactly 2, while the height ratio must
                                ' exceed 2. The warning is informational only, and the wallpaper
                                ' is still set after it.
                                If resDiffW >= 2 Or resDiffH > 2 Then
                                    If Me Is Nothing = True Or Me.IsDisposed = True Then Exit Sub
                                    Dim diaX As New diaMsgBox("NOTE:" & vbNewLine & "Images should as close to their intended size as possible." & vbNewLine & "Using images which are larger than required can affect performance.", "Image size warning", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                                    diaX.ShowDialog(Me)
                                    If diaX Is Nothing = False Then
                                        diaX.Dispose()
                                        diaX = Nothing
                                    End If
                                End If
                            Else
                                Exit Sub
                            End If
                        End If
                        If myGfxTemplate Is Nothing Then myGfxTemplate = New clsGFXTemplate
                        ' The template stores the copied path inside Templates, not the path the
                        ' user picked.
                        myGfxTemplate.ParentCanvasWallPaper = dstPath
                        Me.lblWallpaperPathDesc.Text = srcFinfo.Name
                        btnSetWallPaper.Text = "CLR"
                        ReDraw()
                        pnl_Child.Refresh()
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Toggles the intro video. Clearing resets both the button and the label to "...". Setting
    ''' copies the video, grabs one frame as a PNG preview beside it, and records both paths on the
    ''' template.
    ''' </summary>
    Private Sub btnAddIntroVid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddIntroVid.Click
        If myGfxTemplate Is Nothing Then myGfxTemplate = New clsGFXTemplate
        If myGfxTemplate.BugIntroVideo <> "" Then
            myGfxTemplate.BugIntroVideo = ""
            Me.btnAddIntroVid.Text = "..."
            Me.lblIntroVideoPathDesc.Text = "..."
            Me.pnl_Child.Invalidate()
        Else
            myOpenFileDialog.AutoUpgradeEnabled = False
            myOpenFileDialog.ShowHelp = True
            myOpenFileDialog.FileName = ""
            myOpenFileDialog.InitialDirectory = "C:\"
            myOpenFileDialog.Filter = "Video Files|*.avi;*.mov;*.mpg;*.mp4;*.mkv"
            myOpenFileDialog.RestoreDirectory = True
            Dim result As System.Windows.Forms.DialogResult
            Try
                If Me Is Nothing Or Me.IsDisposed Then Exit Sub
                result = myOpenFileDialog.ShowDialog(Me)
            Catch ex As Exception
            End Try
            ' As with the wallpaper picker, only a DialogResult of OK continues.
            If Not (Not result = System.Windows.Forms.DialogResult.OK Or result = System.Windows.Forms.DialogResult.Yes) Then
                Dim sourceMedia As String = myOpenFileDialog.FileName
                Dim srcFinfo As System.IO.FileInfo
                srcFinfo = Nothing
                Try
                    srcFinfo = New System.IO.FileInfo(sourceMedia)
                Catch ex As Exception
                    srcFinfo = Nothing
                End Try
                If srcFinfo Is Nothing = False Then
                    Dim dstFolder As String = modGlobals.MediaDir & "Templates\"

                    If System.IO.Directory.Exists(dstFolder) = False Then
                        Try
                            System.IO.Directory.CreateDirectory(dstFolder)
                        Catch ex As Exception
                        End Try
                    End If
                    Dim dstPath As String = dstFolder & srcFinfo.Name
                    Dim dstFInfo As System.IO.FileInfo = Nothing
                    Try
                        dstFInfo = New System.IO.FileInfo(dstPath)
                    Catch ex As Exception
                        dstFInfo = Nothing
                    End Try
                    If dstFInfo Is Nothing = False Then
                        If sourceMedia <> dstPath Then
                            Dim OverWriteOld As Microsoft.VisualBasic.FileIO.UIOption = Microsoft.VisualBasic.FileIO.UIOption.AllDialogs
                            Try
                                ' Unlike the wallpaper handler, a copy exception here is swallowed
                                ' and frame extraction still runs against dstPath. A size
                                ' mismatch, however, does end the handler.
                                My.Computer.FileSystem.CopyFile(sourceMedia, dstPath, OverWriteOld)
                                If srcFinfo.Length <> dstFInfo.Length Then
                                    If Me Is Nothing = True Or Me.IsDisposed = True Then Exit Sub
                                    Dim diaX As New diaMsgBox("Source file and copy are different sizes.", "Copy Error", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                                    diaX.ShowDialog(Me)
                                    If diaX Is Nothing = False Then
                                        diaX.Dispose()
                                        diaX = Nothing
                                    End If
                                    Exit Sub
                                End If
                            Catch ex As Exception
                            End Try
                            OverWriteOld = Nothing
                        End If
                        Dim introVidFrame As _Drawing.Bitmap = Nothing
                        Dim exFrameFailed As Boolean = False
                        Try
                            ' These module-level flags are shared with glob_mrFrameExtractor. They
                            ' are reset before ExtractFrame so the wait loop below sees only this
                            ' request's state.
                            modGlobals.glob_FrmExtractor_Failed = False
                            modGlobals.glob_FrmExtractor_Message = ""
                            Dim cDateTimeL As Date = Now()
                            modGlobals.glob_FrmExtractor_Working = True
                            ' The extractor's maximum frame size is the panel's client size, while
                            ' the preview canvas below uses DisplaySize.
                            modGlobals.glob_mrFrameExtractor.setFrameMaxWidth(Me.pnl_Child.Width)
                            modGlobals.glob_mrFrameExtractor.setFrameMaxHeight(Me.pnl_Child.Height)
                            modGlobals.glob_mrFrameExtractor.preserveAlpha = True
                            modGlobals.glob_mrFrameExtractor.ExtractFrame(dstPath, 100)
                            introVidFrame = New Bitmap(Me.pnl_Child.DisplaySize.Width, Me.pnl_Child.DisplaySize.Height, _Drawing.Imaging.PixelFormat.Format32bppArgb)
                            ' A busy wait on the UI thread that does not yield, so the flags can
                            ' only change through work that ExtractFrame starts or finishes. Each
                            ' MessageReady resets the 10-second deadline. For example, progress
                            ' reported every 3 seconds keeps it waiting, and 10 seconds of silence
                            ' ends it. A timeout without Failed falls through to reading frame 0.
                            Do Until modGlobals.glob_FrmExtractor_Working = False Or modGlobals.glob_FrmExtractor_Failed = True Or (Now() > cDateTimeL.AddSeconds(10))
                                If modGlobals.glob_FrmExtractor_MessageReady = True Then
                                    cDateTimeL = Now()
                                    modGlobals.glob_FrmExtractor_MessageReady = False
                                End If
                            Loop
                            ' On failure the shared flags are cleared for the next caller, and
                            ' exFrameFailed stops the template from being updated.
                            If modGlobals.glob_FrmExtractor_Failed = True Then
                                modGlobals.glob_FrmExtractor_Working = False
                                modGlobals.glob_FrmExtractor_Message = ""
                                modGlobals.glob_FrmExtractor_MessageReady = False
                                exFrameFailed = True
                            Else
                                Dim tmpRetBmp As _Drawing.Bitmap = Nothing
                                ' Frame 0 is copied into a new Bitmap, so the extractor's own
                                ' image is not drawn directly and the copy can be disposed below.
                                tmpRetBmp = New Bitmap(modGlobals.glob_mrFrameExtractor.getFrame(0))
                                If tmpRetBmp Is Nothing = False Then
                                    Dim tmpG As Graphics = Nothing
                                    tmpG = Graphics.FromImage(introVidFrame)
                                    If tmpG Is Nothing = False Then
                                        tmpG.FillRectangle(Brushes.Transparent, New Rectangle(0, 0, Me.pnl_Child.DisplaySize.Width, Me.pnl_Child.DisplaySize.Height))
                                        ' The frame is stretched to the full DisplaySize
                                        ' rectangle, so the video's aspect ratio is not preserved
                                        ' in the preview.
                                        tmpG.DrawImage(tmpRetBmp, New Rectangle(0, 0, Me.pnl_Child.DisplaySize.Width, Me.pnl_Child.DisplaySize.Height))
                                        tmpG.Dispose()
                                        tmpG = Nothing
                                    End If
                                End If
                                tmpRetBmp.Dispose()
                                tmpRetBmp = Nothing
                            End If
                        Catch exB As Exception
                            Dim eMsg As String = ""
                            If exB.Message IsNot Nothing Then
                                eMsg = exB.Message
                            End If
                            ' Extraction exceptions are only logged, with the message text when
                            ' there is one. The template is not changed and no dialog is shown.
                            LOG.AddMSG("btnAddIntro->ExtractFrame-> Error:" & eMsg, True)
                            exFrameFailed = True
                        End Try
                        ' The preview is saved and the video is recorded only when extraction did
                        ' not fail. Otherwise a log line is written instead.
                        If introVidFrame Is Nothing = False And exFrameFailed = False Then
                            If introVidFrame.Width > 0 And introVidFrame.Height > 0 Then
                                ' The preview name is the video's base name plus .png, so
                                ' Templates\intro.mp4 gives Templates\intro.png. Any existing file
                                ' with that name, such as a picture of the same base name, is
                                ' deleted first.
                                If _IO.File.Exists(dstFolder & _IO.Path.GetFileNameWithoutExtension(srcFinfo.Name) & ".png") Then
                                    Try
                                        _IO.File.Delete(dstFolder & _IO.Path.GetFileNameWithoutExtension(srcFinfo.Name) & ".png")
                                    Catch ex As Exception

                                    End Try
                                End If
                                Try
                                    ' A failed save is swallowed, but BugIntroVideoSampleFrame is
                                    ' still set to this PNG path below.
                                    introVidFrame.Save(dstFolder & _IO.Path.GetFileNameWithoutExtension(srcFinfo.Name) & ".png", _Drawing.Imaging.ImageFormat.Png)
                                Catch ex As Exception
                                End Try
                                If myGfxTemplate Is Nothing Then myGfxTemplate = New clsGFXTemplate
                                myGfxTemplate.BugIntroVideo = dstPath
                                myGfxTemplate.BugIntroVideoSampleFrame = dstFolder & _IO.Path.GetFileNameWithoutExtension(srcFinfo.Name) & ".png"
                                ' The intro always plays once, in a rectangle of the panel's Size
                                ' at the origin.
                                myGfxTemplate.BugIntroVideoLoop = False
                                myGfxTemplate.BugIntroVideoRectangle = New Rectangle(0, 0, pnl_Child.Size.Width, pnl_Child.Size.Height)
                                btnAddIntroVid.Text = "CLR"
                                lblIntroVideoPathDesc.Text = srcFinfo.Name
                                ReDraw()
                                pnl_Child.Refresh()
                            End If
                        Else
                            LOG.AddMSG("btnAddIntro->ExtractFrame-> Frame Extracted was NULL or 0x0", True)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

#End Region

#Region "Pics"

    ''' <summary>
    ''' Lets the user pick an image and copies it into Templates, returning the destination path
    ''' through DST. It returns True when the file is in place, either freshly copied or already
    ''' there, and False on cancel, on a bad path or on any copy problem.
    ''' </summary>
    Private Function CopyImageToTemplateFolder(ByRef DST As String) As Boolean
        myOpenFileDialog.AutoUpgradeEnabled = False
        myOpenFileDialog.ShowHelp = True
        myOpenFileDialog.InitialDirectory = "C:\"
        myOpenFileDialog.FileName = ""
        myOpenFileDialog.Filter = "Image Files|*.bmp;*.jpg;*.png;*.apng"
        myOpenFileDialog.RestoreDirectory = True
        Dim result As System.Windows.Forms.DialogResult
        If Me Is Nothing = True Or Me.IsDisposed = True Then Return False
        result = myOpenFileDialog.ShowDialog(Me)
        ' Returns False for every result except OK, the same test as in the other pickers but
        ' written without the outer Not.
        If Not result = System.Windows.Forms.DialogResult.OK Or result = System.Windows.Forms.DialogResult.Yes Then Return False
        Dim sourceMedia As String = myOpenFileDialog.FileName
        If sourceMedia Is Nothing = False Then
            ' A returned path beginning with "._" is refused.
            If sourceMedia.StartsWith("._") = True Then Return False
        End If

        Dim srcFinfo As System.IO.FileInfo = Nothing
        Try
            srcFinfo = New System.IO.FileInfo(sourceMedia)
        Catch ex As Exception
            srcFinfo = Nothing
        End Try
        If srcFinfo Is Nothing = True Then Return False
        Dim dstFolder As String = MediaDir & "Templates\"
        If IO.Directory.Exists(dstFolder) = False Then
            Try
                System.IO.Directory.CreateDirectory(dstFolder)
            Catch ex As Exception
            End Try
        End If
        ' DST is assigned before the copy, so the caller receives the destination path even when
        ' the function later returns False.
        DST = dstFolder & srcFinfo.Name
        Dim dstFInfo As System.IO.FileInfo = Nothing
        Try
            dstFInfo = New System.IO.FileInfo(DST)
        Catch ex As Exception
            dstFInfo = Nothing
        End Try
        If dstFInfo Is Nothing = True Then Return False
        ' When the chosen file already is the destination, it returns True without copying.
        If sourceMedia <> DST Then
            Dim overWriteErr As Boolean = False
            Dim exMessg As String = String.Empty
            Dim OverWriteOld As Microsoft.VisualBasic.FileIO.UIOption = Microsoft.VisualBasic.FileIO.UIOption.AllDialogs
            Try
                My.Computer.FileSystem.CopyFile(sourceMedia, DST, OverWriteOld)
                ' A size mismatch shows an error dialog and turns into a False return rather than
                ' an exception.
                If srcFinfo.Length <> dstFInfo.Length Then
                    Dim diaX As New diaMsgBox("Source file and copy are different sizes.", "Copy Error", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                    diaX.ShowDialog(Me)
                    If diaX Is Nothing = False Then
                        diaX.Dispose()
                        diaX = Nothing
                    End If
                    overWriteErr = True
                End If
            Catch ex As Exception
                ' Any copy exception, including a cancel in the shell's overwrite prompt, gives a
                ' False return. The message is captured in exMessg but not shown.
                overWriteErr = True
                If ex Is Nothing = False Then
                    If ex.Message Is Nothing = False Then
                        exMessg = ex.Message
                    End If
                End If
            End Try
            OverWriteOld = Nothing
            If overWriteErr = False Then
                Return True
            Else
                Return False
            End If
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Adds a picture element, or replaces the media of the selected picture element. The file
    ''' comes from CopyImageToTemplateFolder, the user is asked for a name, and a new element is
    ''' placed at the horizontal centre of the visible canvas.
    ''' </summary>
    Private Sub btnAddPic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddPic.Click
        Dim DST As String = ""
        If CopyImageToTemplateFolder(DST) = False Then
            Return
        Else
            Dim imgInP As System.Drawing.Image = Nothing
            Try
                ' A load failure shows "corrupt" and leaves imgInP as Nothing, which skips the
                ' rest of the handler.
                imgInP = modGlobals.SafeImageFromFile(DST)
            Catch exx As Exception
                If Me Is Nothing = False And Me.IsDisposed = False Then
                    Dim dia As New diaMsgBox("Selected image is corrupt", "Error drawing image", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                    dia.ShowDialog(Me)
                    If dia Is Nothing = False Then
                        dia.Dispose()
                        dia = Nothing
                    End If
                    imgInP = Nothing
                End If
            End Try
            If imgInP Is Nothing = False Then
                Dim resDiffW As Double = imgInP.Width / Me.pnl_Child.Size.Width
                Dim resDiffH As Double = imgInP.Height / Me.pnl_Child.Size.Height
                ' Same advisory as for the wallpaper: width at twice the panel or more, or height
                ' above twice the panel, shows a warning but still continues.
                If resDiffW >= 2 Or resDiffH > 2 Then
                    If Me Is Nothing = True Or Me.IsDisposed = True Then Exit Sub
                    Dim diaX As New diaMsgBox("NOTE:" & vbNewLine & "Images should as close to their intended size as possible." & vbNewLine & "Using images which are larger than required can affect performance.", "Image size warning", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                    diaX.ShowDialog(Me)
                    If diaX Is Nothing = False Then
                        diaX.Dispose()
                        diaX = Nothing
                    End If
                End If
                Dim replaceSelected As Boolean = False
                Dim newLstIndex As Integer
                ' With no elements yet, the new picture becomes element 0 and the array is created
                ' by the ReDim below.
                If myGfxTemplate.GfxElements Is Nothing = True Then
                    newLstIndex = 0
                Else
                    ' The list index is used directly as the GfxElements index. Indices 0 and 1,
                    ' where AddBGVideoWindow puts the live window and background layer, are never
                    ' offered for replacement.
                    If Me.lstGfxObjs.SelectedIndex > 1 Then
                        If myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex) Is Nothing = False Then
                            If myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.DynamicImg Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.ImageObj Then
                                ' Replacement is offered only when the selection is not the last
                                ' list item. With 6 items, index 4 gives 6 - 4 = 2 and asks, while
                                ' index 5 gives 1 and appends.
                                If Me.lstGfxObjs.Items.Count - Me.lstGfxObjs.SelectedIndex >= 2 Then
                                    Dim diaX As New diaMsgBox("Replace selected Item?", "Replace Selected", True, True, False, False, False, 1, diaMsgBox.FontSize.Font_16)
                                    Dim selRes As System.Windows.Forms.DialogResult = diaX.ShowDialog(Me)
                                    If selRes = Windows.Forms.DialogResult.OK Or selRes = Windows.Forms.DialogResult.Yes Then
                                        newLstIndex = Me.lstGfxObjs.SelectedIndex
                                        replaceSelected = True
                                    Else
                                        newLstIndex = myGfxTemplate.GfxElements.Length
                                    End If

                                Else
                                    newLstIndex = myGfxTemplate.GfxElements.Length
                                End If
                            Else
                                newLstIndex = myGfxTemplate.GfxElements.Length
                            End If
                        Else
                            newLstIndex = myGfxTemplate.GfxElements.Length
                        End If
                    Else
                        newLstIndex = myGfxTemplate.GfxElements.Length
                    End If
                End If
                If replaceSelected = True Then
                    ' A replaced element keeps its own rectangle (rebuilt with the same values)
                    ' and its location. The new picture's dimensions are not applied, so it is
                    ' drawn in the old bounds.
                    myGfxTemplate.GfxElements(newLstIndex).GraphicObjMediaPath = DST
                    ' ScaledBMP is disposed and cleared here because a new media path is set.
                    myGfxTemplate.GfxElements(newLstIndex).ScaledBMP.Dispose()
                    myGfxTemplate.GfxElements(newLstIndex).ScaledBMP = Nothing
                    myGfxTemplate.GfxElements(newLstIndex).GraphicObjRectangle = New Rectangle(myGfxTemplate.GfxElements(newLstIndex).GraphicObjRectangle.X, myGfxTemplate.GfxElements(newLstIndex).GraphicObjRectangle.Y, myGfxTemplate.GfxElements(newLstIndex).GraphicObjRectangle.Width, myGfxTemplate.GfxElements(newLstIndex).GraphicObjRectangle.Height)
                Else
                    ' Grows the array by one: newLstIndex equals the old Length, or 0 when no
                    ' array exists, so the new slot is the last.
                    ReDim Preserve myGfxTemplate.GfxElements(newLstIndex)
                    myGfxTemplate.GfxElements(newLstIndex) = New clsGFXElement
                    myGfxTemplate.GfxElements(newLstIndex).GraphicObjParentSize = Me.pnl_Child.Size
                    ' A new element starts at the image's own pixel size. Its location is set
                    ' further down.
                    myGfxTemplate.GfxElements(newLstIndex).GraphicObjRectangle = New Rectangle(0, 0, imgInP.Width, imgInP.Height)
                End If
                Dim fInfo As New _IO.FileInfo(DST)
                ' The X position includes the form's left edge, while the Y position is half the
                ' form height without the form's top edge.
                Dim xLoc As Integer = CInt(Me.Location.X + (Me.Width / 2))
                Dim yLoc As Integer = CInt(Me.Height / 2)
                Dim inputPos As Point = New Point(xLoc, yLoc)
                Dim GifN As String = InputBox("Enter a name for this field", "New Image Object", fInfo.Name, inputPos.X, inputPos.Y)
                ' InputBox returns an empty string on cancel too, so cancelling names the element
                ' "Pic" plus its index, such as Pic5, instead of aborting.
                If GifN = "" Then
                    myGfxTemplate.GfxElements(newLstIndex).GraphicObjName = "Pic" & newLstIndex.ToString()
                Else
                    ' Non-empty names pass through CleanString4Paths before being stored.
                    GifN = CleanString4Paths(GifN)
                    myGfxTemplate.GfxElements(newLstIndex).GraphicObjName = GifN
                End If

                ' Finds the horizontal centre of the part of pnl_Child visible inside gbox_parent,
                ' then divides by the zoom factor to get canvas units. Y is always 0.
                Dim newPoint As Point
                newPoint.Y = 0
                Dim ChildLeftX As Integer = pnl_Child.Location.X
                Dim ChildRightX As Integer = (pnl_Child.Width + pnl_Child.Location.X)
                Dim newCenterPoint As Integer = 0
                ' Example with the panel shifted left: left = -200, width 2000, so right = 1800,
                ' which is more than a 1000-wide parent. The centre is 500 + 200 = 700 px, and at
                ' 200% zoom X = 350.
                If ChildLeftX <= 0 Then
                    If ChildRightX > gbox_parent.Width Then
                        newCenterPoint = CInt(gbox_parent.Width / 2 + (ChildLeftX * -1))
                    Else
                        newCenterPoint = CInt(ChildRightX / 2 + (ChildLeftX * -1))
                    End If
                    newPoint.X = CInt(newCenterPoint / (pnl_Child.ZoomPercent / 100))
                Else
                    ' With the panel's left edge inside the parent, only the unzoomed width
                    ' matters. A width of 960 at 50% zoom gives 1920, so X = 960.
                    ChildRightX = CInt(pnl_Child.Width / (pnl_Child.ZoomPercent / 100))
                    newCenterPoint = CInt(ChildRightX / 2)
                    newPoint.X = newCenterPoint
                End If
                If replaceSelected = True Then
                    ' Assigning the location to itself keeps the position of a replaced element.
                    ' Only new elements get the computed centre point.
                    myGfxTemplate.GfxElements(newLstIndex).GraphicObjLocation = myGfxTemplate.GfxElements(newLstIndex).GraphicObjLocation
                Else
                    myGfxTemplate.GfxElements(newLstIndex).GraphicObjLocation = newPoint
                End If
                With myGfxTemplate.GfxElements(newLstIndex)
                    .ShowAntiAlias = False
                    .GraphicObjMediaPath = DST
                    ' .apng files become Animated_GIF elements that start on their own, play once
                    ' and do not block child elements.
                    If DST.ToLower.EndsWith(".apng") = True Then
                        myGfxTemplate.GfxElements(newLstIndex).GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF
                        myGfxTemplate.GfxElements(newLstIndex).Gif_Animatior.AutoStart = True
                        myGfxTemplate.GfxElements(newLstIndex).Gif_Animatior.LoopGif = False
                        myGfxTemplate.GfxElements(newLstIndex).Gif_Animatior.BlockChildernUntilFinished = False
                    Else
                        ' Every other extension becomes ImageObj, so replacing an Animated_GIF or
                        ' DynamicImg with a still image also changes its type.
                        myGfxTemplate.GfxElements(newLstIndex).GraphicObjType = clsGFXElement.ObjTypes.ImageObj
                    End If
                End With
                ' The selection is cleared before the list is rebuilt, so no stale index refers to
                ' the changed array.
                SelectedObjIndex = -1
                imgInP.Dispose()
                imgInP = Nothing
                ListGFXObjs()
                ReDraw()
            End If
        End If
    End Sub

#End Region

#End Region

End Class
