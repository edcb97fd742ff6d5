' Part of the template editor form that lets the user reshape graphic elements on the preview
' panel pnl_Child with the mouse, zoom it with the wheel, and attach media files to the template
' held in myGfxTemplate. Mouse moves are throttled and passed to a delegate, while the stretch
' handler edits the element at SelectedObjIndex in place and echoes its size and position to the
' text fields. AddLiveWindow and AddBGVideoWindow rebuild the GfxElements array so those special
' layers sit at fixed front indices. Picked files are copied into the Templates folder under
' MediaDir before the template stores their paths. Most edits finish with ReDraw, which hands the
' template to the panel and repaints it.
Imports System.IO

Partial Public Class frmTemplate
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Drags the top edge of the selected element while its bottom edge stays fixed, so the top
    ''' moves to the mouse Y and the height is whatever remains down to the bottom. For example,
    ''' with Y=100 and height 50 the bottom is 150; a mouse at Y=120 gives top 120 and height 30.
    ''' </summary>
    Private Sub StretchVert_UpHandler(MouseX_PreScaled As Integer, MouseY_PreScaled As Integer)


        Me.Cursor = Cursors.SizeNS

        ' A mouse at or below the bottom edge would give a zero or negative height, so the drag is
        ' ignored there (Y=150 or more in the example above).
        If MouseY_PreScaled >= myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y + myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height Then Exit Sub
        Dim NewHt As Integer = (myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y + myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height) - MouseY_PreScaled
        Dim aRect As New Rectangle(myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X, MouseY_PreScaled, myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width, NewHt)

        ' Location and rectangle both carry the new top, so they are updated together to keep them
        ' in step.
        myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation = New Point(myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X, MouseY_PreScaled)
        myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle = aRect

        ' Invalidate only queues a repaint of the panel rather than drawing at once.
        pnl_Child.Invalidate()

        ' The size fields and position label show the element after the change.
        txtImgWidth.Text = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width.ToString()
        txtImgHeight.Text = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height.ToString()
        lblPositionDesc.Text = "Position X=" & myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X.ToString() & " Y=" & myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y.ToString()

        aRect = Nothing

    End Sub

    ''' <summary>
    ''' Handles at most one drag move every 100 ms, and only while the left button is held.
    ''' </summary>
    Private Sub pnl_Child_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles pnl_Child.MouseMove

        ' TimeOfDay restarts at zero at midnight; the second test catches a current time below the
        ' stored one so the throttle does not stall until the next day.
        If Now.TimeOfDay.TotalMilliseconds > dblLastMoveInMS + 100 Or Now.TimeOfDay.TotalMilliseconds < dblLastMoveInMS Then

            If e.Button = Windows.Forms.MouseButtons.Left Then
                ' Invoke on the delegate runs the handler synchronously on the UI thread, before
                ' the timestamp is recorded.
                Dim handler As New pnl_Child_DelegateMouseMove(AddressOf pnl_Child_HandleMouseMove)
                handler.Invoke(e)
                dblLastMoveInMS = Now.TimeOfDay.TotalMilliseconds
            End If
        End If
    End Sub

    ''' <summary>
    ''' Releasing the button resets the action to NA so later moves no longer resize or move the
    ''' element.
    ''' </summary>
    Private Sub pnl_Child_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles pnl_Child.MouseUp
        pnl_Child_MouseAction = eMouseActions.NA
        Me.Cursor = Cursors.Arrow
    End Sub


    ''' <summary>
    ''' Each wheel event zooms one step in the direction of its delta; a zero delta does nothing.
    ''' </summary>
    Private Sub pnl_Child_MouseWheel(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles pnl_Child.MouseWheel
        If e.Delta < 0 Then
            ZoomOut()
        End If

        If e.Delta > 0 Then
            ZoomIn()
        End If
    End Sub
    ''' <summary>
    ''' Hands the current template to the panel and reloads its animated PNGs, then repaints and
    ''' re-centres the panel even when no template is loaded.
    ''' </summary>
    Public Sub ReDraw()

        If myGfxTemplate IsNot Nothing Then

            pnl_Child.myGfxTemplate = myGfxTemplate
            LoadAPNGs(pnl_Child.myGfxTemplate)

        End If
        pnl_Child.Invalidate()
        CenterPanel()

    End Sub




    ''' <summary>
    ''' Rebuilds GfxElements with exactly one live-window element at index 0 followed by the other
    ''' elements in their original order. It reads myGfxTemplate.GfxElements directly, so a template
    ''' must already exist.
    ''' </summary>
    Private Sub AddLiveWindow()
        'Should only be one.

        Dim nArr(0) As clsGFXElement
        ' A default live window covering the whole display area is prepared first and used only
        ' when the template has none.
        nArr(0) = New clsGFXElement
        With nArr(0)
            .GraphicObjParentSize = pnl_Child.DisplaySize
            .GraphicObjRectangle = New Rectangle(0, 0, pnl_Child.DisplaySize.Width, pnl_Child.DisplaySize.Height)
            .GraphicObjName = "Live Window"
            .GraphicObjLocation = New Point(0, 0)

            .GraphicObjType = clsGFXElement.ObjTypes.LiveWindow
            .GraphicObjMediaPath = Application.StartupPath & "\ColorBars_Camera1.png"
            .SupportsLiveVideo = ft_allowLive

        End With


        ' Tracks whether an existing live window has already taken slot 0.
        Dim bHasLiveWindow As Object = False
        If myGfxTemplate.GfxElements IsNot Nothing AndAlso myGfxTemplate.GfxElements.Length > 0 Then
            Dim genEle As clsGFXElement
            For Each genEle In myGfxTemplate.GfxElements
                If genEle Is Nothing Then Continue For
                ' The first existing live window replaces the default and keeps its settings; any
                ' later live windows fall through both branches and are dropped.
                If (genEle.GraphicObjType = clsGFXElement.ObjTypes.LiveWindow) And (bHasLiveWindow = False) Then
                    nArr(0) = genEle
                    bHasLiveWindow = True
                ElseIf (genEle.GraphicObjType <> clsGFXElement.ObjTypes.LiveWindow) Then
                    ' ReDim Preserve with the current length as the upper bound grows the array by
                    ' one, e.g. a length of 3 becomes indices 0 to 3, and the new last slot takes
                    ' the element.
                    ReDim Preserve nArr(nArr.Length)
                    nArr(nArr.Length - 1) = genEle
                End If
            Next
        End If
        ' Null entries were skipped in the loop, so the rebuilt array also drops any gaps from the
        ' old one.
        myGfxTemplate.GfxElements = nArr

        nArr = Nothing


        ' The element list is refreshed before the redraw so both show the new order.
        ListGFXObjs()

        ReDraw()

    End Sub

    ''' <summary>
    ''' Rebuilds GfxElements as the live window at index 0, one background video layer at index 1,
    ''' then every other element in order. Nothing happens when the template has no elements.
    ''' </summary>
    Private Sub AddBGVideoWindow()

        If myGfxTemplate.GfxElements Is Nothing OrElse myGfxTemplate.GfxElements.Length < 1 Then Exit Sub

        Dim nArr(0) As clsGFXElement

        ' Only a live window already at index 0 is carried over, with its live-video flag
        ' refreshed from ft_allowLive; otherwise slot 0 stays Nothing. Live windows elsewhere are
        ' excluded by the loop below.
        If myGfxTemplate.GfxElements(0) IsNot Nothing AndAlso myGfxTemplate.GfxElements(0).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Then
            nArr(0) = myGfxTemplate.GfxElements(0)
            nArr(0).SupportsLiveVideo = Me.ft_allowLive
        End If

        If nArr IsNot Nothing Then
            ' Growing to two slots reserves index 1 for the background layer, with a full-display
            ' default used when none exists.
            ReDim Preserve nArr(1)
            nArr(1) = New clsGFXElement
            With nArr(1)
                .GraphicObjParentSize = pnl_Child.DisplaySize
                .GraphicObjRectangle = New Rectangle(0, 0, pnl_Child.DisplaySize.Width, pnl_Child.DisplaySize.Height)
                .GraphicObjName = "BG Video Layer"
                .GraphicObjLocation = New Point(0, 0)

                .GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer
                .GraphicObjMediaPath = Application.StartupPath & "\bg_video-3.png"
                .SupportsBGVideoResize = ft_allowBGResize
            End With


            Dim foundVid As Object = False
            If myGfxTemplate.GfxElements IsNot Nothing AndAlso myGfxTemplate.GfxElements.Length > 0 Then
                Dim genEle As clsGFXElement
                For Each genEle In myGfxTemplate.GfxElements
                    If genEle Is Nothing Then Continue For
                    ' The first existing background layer overwrites the default in slot 1;
                    ' further background layers and all live windows are left out of the result.
                    If (genEle.GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer) And (foundVid = False) Then
                        nArr(1) = genEle
                        foundVid = True
                    ElseIf genEle.GraphicObjType <> clsGFXElement.ObjTypes.BG_VideoLayer And genEle.GraphicObjType <> clsGFXElement.ObjTypes.LiveWindow Then
                        ReDim Preserve nArr(nArr.Length)
                        nArr(nArr.Length - 1) = genEle
                    End If
                Next
            End If

        End If

        ' The result holds at least two slots; for example an old order of [live window, text,
        ' logo] becomes [live window, BG layer, text, logo].
        myGfxTemplate.GfxElements = nArr

        nArr = Nothing

        ListGFXObjs()

        ReDraw()

    End Sub

    ''' <summary>
    ''' Toggles the canvas wallpaper: when one is set the button clears it; otherwise the user picks
    ''' an image or video, which is copied into the Templates folder and stored as the wallpaper
    ''' path.
    ''' </summary>
    Private Sub btnSetWallPaper_Click(sender As Object, e As System.EventArgs) Handles btnSetWallPaper.Click

        If myGfxTemplate Is Nothing Then myGfxTemplate = New clsGFXTemplate

        ' The button text switches between "CLR" while a wallpaper is set and "..." while none is.
        If myGfxTemplate.ParentCanvasWallPaper <> "" Then
            If myGfxTemplate IsNot Nothing Then
                myGfxTemplate.ParentCanvasWallPaper = ""
                lblWallpaperPathDesc.Text = ""
                btnSetWallPaper.Text = "..."
            End If
            Exit Sub
        End If

        myOpenFileDialog.AutoUpgradeEnabled = False
        myOpenFileDialog.ShowHelp = True
        myOpenFileDialog.FileName = ""
        myOpenFileDialog.InitialDirectory = "C:\"
        myOpenFileDialog.Filter = "Media Files|*.bmp;*.jpg;*.png;*.mpg;*.avi;*.mov;*.mp4;*.mkv"
        myOpenFileDialog.RestoreDirectory = True


        ' res starts as DialogResult.None, so if ShowDialog throws and the exception is swallowed,
        ' the OK test below fails and nothing changes.
        Dim res As New DialogResult
        Try
            If Me Is Nothing Or Me.IsDisposed Then Exit Sub

            res = myOpenFileDialog.ShowDialog(Me)
        Catch ex As Exception

        End Try
        ' This works out to res = OK; any other result, including Cancel, ends the click without
        ' changes.
        If Not (res <> DialogResult.OK Or (res = DialogResult.Yes)) Then
            Dim newFile As String = myOpenFileDialog.FileName
            Dim SRC As FileInfo = Nothing
            Try
                SRC = New FileInfo(newFile)
            Catch ex As Exception
                SRC = Nothing
            End Try

            If SRC Is Nothing Then Exit Sub

            ' Files keep their original name in the Templates folder, so a same-named file from
            ' another folder maps to the same destination path.
            Dim DestFold As String = MediaDir & "Templates\"
            If Not Directory.Exists(DestFold) Then
                Try
                    Directory.CreateDirectory(DestFold)
                Catch ex As Exception

                End Try
            End If
            Dim DestFile As String = DestFold & SRC.Name
            Dim DST As FileInfo = Nothing
            Try
                DST = New FileInfo(DestFile)
            Catch ex As Exception
                DST = Nothing
            End Try

            If DST Is Nothing Then Exit Sub

            ' When the picked file already is the destination, no copy is made and the existing
            ' file is used.
            If newFile <> DestFile Then

                Dim UIo As Microsoft.VisualBasic.FileIO.UIOption
                UIo = Microsoft.VisualBasic.FileIO.UIOption.AllDialogs
                ' AllDialogs shows the shell's progress and overwrite prompts. Cancelling one
                ' throws, and a failed or cancelled copy leaves the wallpaper unchanged.
                Try
                    FileIO.FileSystem.CopyFile(newFile, DestFile, UIo)
                    ' Equal sizes are taken as a full copy; a mismatch shows an error and leaves
                    ' the wallpaper unchanged.
                    If SRC.Length <> DST.Length Then
                        If Me Is Nothing Or Me.IsDisposed Then Exit Sub
                        Dim tstFrm As New diaMsgBox("Source file and copy are different sizes.", "Copy Error", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                        tstFrm.ShowDialog(Me)
                        If tstFrm IsNot Nothing Then tstFrm.Dispose()
                        Exit Sub
                    End If
                Catch ex As Exception
                    Exit Sub
                End Try
                UIo = Nothing
            End If


            ' Only still images are size-checked; video wallpapers go straight to being stored.
            If SRC.Extension.ToUpper() = ".BMP" Or _
               SRC.Extension.ToUpper() = ".JPG" Or _
               SRC.Extension.ToUpper() = ".PNG" Then

                Dim aImg As Drawing.Image = Nothing

                Try
                    ' A load failure shows a corruption message, and aImg stays Nothing so the
                    ' click ends below.
                    aImg = SafeImageFromFile(DestFile)
                Catch ex As Exception

                    If Not Me Is Nothing And Me.IsDisposed = False Then

                        Dim msgFrm As New diaMsgBox("Selected image is corrupt", "Error drawing image", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                        msgFrm.ShowDialog(Me)
                        If msgFrm IsNot Nothing Then msgFrm.Dispose()

                        aImg = Nothing
                    End If

                End Try

                If aImg Is Nothing Then Exit Sub

                ' Ratios of image size to panel size; e.g. a 1920-pixel-wide image on a 960-pixel
                ' panel gives 2.0.
                Dim TstWidth As Double = aImg.Width / pnl_Child.Size.Width
                Dim TstHeight As Double = aImg.Height / pnl_Child.Size.Height
                aImg.Dispose()

                ' The width test includes 2 but the height test needs more than 2, so a 1080-high
                ' image on a 540-high panel alone does not warn. The warning is advisory and the
                ' image is still used.
                If TstWidth >= 2 Or TstHeight > 2 Then

                    If Me Is Nothing Or Me.IsDisposed Then Exit Sub

                    Dim msgFrm As New diaMsgBox("NOTE:" & vbCrLf & _
                                                "Images should as close to their intended size as possible." & _
                                                vbCrLf & "Using images which are larger than required can affect performance.", _
                                                "Image size warning", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                    msgFrm.ShowDialog(Me)
                    If msgFrm IsNot Nothing Then msgFrm.Dispose()


                End If


            End If

            If myGfxTemplate Is Nothing Then myGfxTemplate = New clsGFXTemplate

            ' The stored path points at the copy in the Templates folder, not at the picked file.
            myGfxTemplate.ParentCanvasWallPaper = DestFile

            lblWallpaperPathDesc.Text = SRC.Name
            btnSetWallPaper.Text = "CLR"

            ' Refresh after ReDraw makes the panel paint now instead of waiting for the queued
            ' invalidate.
            ReDraw()
            pnl_Child.Refresh()

        End If
    End Sub

    ''' <summary>
    ''' Toggles the intro video: when one is set it is cleared; otherwise the picked video is copied
    ''' into the Templates folder, one frame is extracted and saved as a PNG sample beside it, and
    ''' the template records both paths.
    ''' </summary>
    Private Sub btnAddIntroVid_Click(sender As Object, e As System.EventArgs) Handles btnAddIntroVid.Click

        If myGfxTemplate Is Nothing Then myGfxTemplate = New clsGFXTemplate

        If myGfxTemplate.BugIntroVideo <> "" Then
            myGfxTemplate.BugIntroVideo = ""
            btnAddIntroVid.Text = "..."
            lblIntroVideoPathDesc.Text = "..."
            pnl_Child.Invalidate()
            Exit Sub
        End If

        myOpenFileDialog.AutoUpgradeEnabled = False
        myOpenFileDialog.ShowHelp = True
        myOpenFileDialog.FileName = ""
        myOpenFileDialog.InitialDirectory = "C:\"
        myOpenFileDialog.Filter = "Video Files|*.avi;*.mov;*.mpg;*.mp4;*.mkv"
        myOpenFileDialog.RestoreDirectory = True


        Dim res As New DialogResult

        Try
            If Me Is Nothing Or Me.IsDisposed Then Exit Sub

            res = myOpenFileDialog.ShowDialog(Me)
        Catch ex As Exception

        End Try

        If Not (res <> Windows.Forms.DialogResult.OK Or (res = Windows.Forms.DialogResult.Yes)) Then

            Dim newFile As String = myOpenFileDialog.FileName
            Dim SRC As FileInfo = Nothing
            Try
                SRC = New FileInfo(newFile)
            Catch ex As Exception
                SRC = Nothing
            End Try

            If SRC Is Nothing Then Exit Sub

            Dim DestFold As String = MediaDir & "Templates\"
            If Not Directory.Exists(DestFold) Then
                Try
                    Directory.CreateDirectory(DestFold)
                Catch ex As Exception

                End Try
            End If
            Dim DestFile As String = DestFold & SRC.Name
            Dim DST As FileInfo = Nothing
            Try
                DST = New FileInfo(DestFile)
            Catch ex As Exception
                DST = Nothing
            End Try

            If DST Is Nothing Then Exit Sub

            If newFile <> DestFile Then

                Dim UIo As Microsoft.VisualBasic.FileIO.UIOption
                UIo = Microsoft.VisualBasic.FileIO.UIOption.AllDialogs
                ' Unlike the wallpaper handler, a failed or cancelled copy here is swallowed and
                ' the code goes on to extract a frame from DestFile.
                Try
                    FileIO.FileSystem.CopyFile(newFile, DestFile, UIo)
                    If SRC.Length <> DST.Length Then
                        If Me Is Nothing Or Me.IsDisposed Then Exit Sub
                        Dim tstFrm As New diaMsgBox("Source file and copy are different sizes.", "Copy Error", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                        tstFrm.ShowDialog(Me)
                        If tstFrm IsNot Nothing Then tstFrm.Dispose()
                        Exit Sub
                    End If
                Catch ex As Exception
                End Try
                UIo = Nothing
            End If


            Dim IntroFrameBMP As Bitmap = Nothing
            Dim GetFrameFailed As Boolean = False

            Try

                ' The extractor reports progress through shared global flags, so they are reset
                ' before a new extraction starts.
                glob_FrmExtractor_Failed = False
                glob_FrmExtractor_Message = ""
                Dim startFrExTime As Date = Now
                glob_FrmExtractor_Working = True

                ' The frame is limited to the panel size, with alpha kept for transparent video.
                glob_mrFrameExtractor.setFrameMaxWidth(Me.pnl_Child.Width)
                glob_mrFrameExtractor.setFrameMaxHeight(Me.pnl_Child.Height)
                glob_mrFrameExtractor.preserveAlpha = True

                ' Requests a frame from the copied file; the 100 argument is passed through as
                ' given.
                glob_mrFrameExtractor.ExtractFrame(DestFile, 100)

                ' A transparent 32-bit ARGB canvas the size of the panel's display area receives
                ' the frame.
                IntroFrameBMP = New Bitmap(Me.pnl_Child.DisplaySize.Width, Me.pnl_Child.DisplaySize.Height, Imaging.PixelFormat.Format32bppArgb)


                ' Busy-waits on the UI thread until the extractor stops working or fails, or until
                ' 10 seconds pass since the start or the latest ready message, since each message
                ' pushes the deadline back.
                Do While glob_FrmExtractor_Working = True And glob_FrmExtractor_Failed = False And Now <= startFrExTime.AddSeconds(10)
                    If glob_FrmExtractor_MessageReady Then
                        startFrExTime = Now
                        glob_FrmExtractor_MessageReady = False
                    End If
                Loop

                ' On failure the shared flags are cleared so the next extraction starts clean.
                If glob_FrmExtractor_Failed = True Then
                    glob_FrmExtractor_Working = False
                    glob_FrmExtractor_Message = ""
                    glob_FrmExtractor_MessageReady = False
                    GetFrameFailed = True
                Else
                    ' A timeout also reaches this branch with the working flag still set, and
                    ' frame 0 is read. Wrapping it in a new Bitmap gives this method its own copy
                    ' to draw from.
                    Dim IntroFrame As Bitmap = Nothing
                    IntroFrame = New Bitmap(glob_mrFrameExtractor.getFrame(0))
                    If IntroFrame IsNot Nothing Then
                        Dim g As Graphics = Nothing
                        g = Graphics.FromImage(IntroFrameBMP)
                        If g IsNot Nothing Then
                            ' The frame is stretched to fill the display-size canvas, whatever its
                            ' own aspect ratio.
                            g.FillRectangle(Brushes.Transparent, New Rectangle(0, 0, Me.pnl_Child.DisplaySize.Width, Me.pnl_Child.DisplaySize.Height))
                            g.DrawImage(IntroFrame, New Rectangle(0, 0, Me.pnl_Child.DisplaySize.Width, Me.pnl_Child.DisplaySize.Height))
                            g.Dispose()
                            g = Nothing

                        End If

                    End If

                    IntroFrame.Dispose()
                    IntroFrame = Nothing
                End If

            Catch ex As Exception
                ' Any error, including a zero-size canvas, is logged under the button's name and
                ' treated as a failed extraction.
                Dim ExtFrameErr As String = ""
                If ex.Message IsNot Nothing Then ExtFrameErr = ex.Message
                LOG.AddMSG("btnAddIntro->ExtractFrame-> Error:" & ExtFrameErr, True)
                GetFrameFailed = True
            End Try


            If IntroFrameBMP IsNot Nothing And GetFrameFailed = False Then


                If IntroFrameBMP.Width > 0 And IntroFrameBMP.Height > 0 Then

                    ' The sample frame is named after the video with a .png extension, so an older
                    ' sample of the same name is deleted first.
                    If glob_FileExists(DestFold & System.IO.Path.GetFileNameWithoutExtension(SRC.Name) & ".png") Then
                        'Something to do to overwrite.
                        Try
                            File.Delete(DestFold & System.IO.Path.GetFileNameWithoutExtension(SRC.Name) & ".png")
                        Catch ex As Exception

                        End Try

                    End If

                    Try
                        ' A failed save is ignored, and the template still points at the sample
                        ' path.
                        Using fs As New FileStream(DestFold & System.IO.Path.GetFileNameWithoutExtension(SRC.Name) & ".png", FileMode.Create)
                            IntroFrameBMP.Save(fs, Imaging.ImageFormat.Png)
                        End Using
                    Catch ex As Exception

                    End Try

                    If myGfxTemplate Is Nothing Then myGfxTemplate = New clsGFXTemplate


                    myGfxTemplate.BugIntroVideo = DestFile
                    myGfxTemplate.BugIntroVideoSampleFrame = DestFold & System.IO.Path.GetFileNameWithoutExtension(SRC.Name) & ".png"
                    ' Intro videos start out non-looping.
                    myGfxTemplate.BugIntroVideoLoop = False

                    ' The video rectangle uses the panel's Size, while the sample frame was drawn
                    ' at DisplaySize.
                    myGfxTemplate.BugIntroVideoRectangle = New Rectangle(0, 0, Me.pnl_Child.Size.Width, Me.pnl_Child.Size.Height)

                    btnAddIntroVid.Text = "CLR"
                    lblIntroVideoPathDesc.Text = SRC.Name

                    Me.ReDraw()
                    Me.pnl_Child.Refresh()

                End If
            Else

                ' Reached when extraction failed or threw; the template is left unchanged.
                LOG.AddMSG("btnAddIntro->ExtractFrame-> Frame Extracted was NULL or 0x0", True)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Lets the user pick an image and copies it into the Templates folder, returning True when a
    ''' copy is in place. DST receives the destination path as soon as it is built, so the caller
    ''' can see a path even when False is returned after that point.
    ''' </summary>
    Private Function CopyImageToTemplateFolder(ByRef DST As String) As Boolean

        myOpenFileDialog.AutoUpgradeEnabled = False
        myOpenFileDialog.ShowHelp = True
        myOpenFileDialog.InitialDirectory = "C:\"
        myOpenFileDialog.FileName = ""
        myOpenFileDialog.Filter = "Image Files|*.bmp;*.jpg;*.png;*.apng"
        myOpenFileDialog.RestoreDirectory = True


        Dim res As DialogResult

        If Me Is Nothing Or Me.IsDisposed Then Return False

        ' ShowDialog is not wrapped in a Try here, so its exceptions reach the caller.
        res = myOpenFileDialog.ShowDialog(Me)

        ' Any result other than OK returns False.
        If (res <> Windows.Forms.DialogResult.OK) Or (res = Windows.Forms.DialogResult.Yes) Then
            Return False
        End If

        Dim newFile As String = myOpenFileDialog.FileName

        'Stupid osx added hidden files
        If newFile IsNot Nothing AndAlso Path.GetFileName(newFile).StartsWith("._") Then Return False

        Dim SRC As FileInfo = Nothing

        Try
            SRC = New FileInfo(newFile)
        Catch ex As Exception
            SRC = Nothing
        End Try

        If SRC Is Nothing Then Return False


        Dim DestFold As String = MediaDir & "Templates\"

        If Not Directory.Exists(DestFold) Then
            Try
                System.IO.Directory.CreateDirectory(DestFold)
            Catch ex As Exception

            End Try
        End If
        DST = DestFold & SRC.Name
        Dim DestFile As FileInfo = Nothing
        Try
            DestFile = New FileInfo(DST)
        Catch ex As Exception
            DestFile = Nothing
        End Try

        If DestFile Is Nothing Then Return False

        ' When the source already is the destination, no copy is made and True is returned.
        If newFile <> DST Then
            Dim file_already_exist As Boolean = False
            Dim valCopyErrMsg As String = String.Empty
            Dim UIo As Microsoft.VisualBasic.FileIO.UIOption
            UIo = Microsoft.VisualBasic.FileIO.UIOption.AllDialogs
            Try
                FileIO.FileSystem.CopyFile(newFile, DST, UIo)
                ' A size mismatch shows an error and counts as a failure, as does any exception
                ' from the copy, including a cancel in the shell dialogs.
                If SRC.Length <> DestFile.Length Then

                    Dim tstFrm As New diaMsgBox("Source file and copy are different sizes.", "Copy Error", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                    tstFrm.ShowDialog(Me)
                    If tstFrm IsNot Nothing Then tstFrm.Dispose()
                    file_already_exist = True
                End If
            Catch ex As Exception
                file_already_exist = True
                If ex IsNot Nothing Then
                    If ex.Message IsNot Nothing Then valCopyErrMsg = ex.Message
                End If
            End Try
            UIo = 0
            ' Both kinds of failure return False while DST still holds the intended path.
            If file_already_exist Then

                Return False
            End If
        End If

        Return True
    End Function


End Class
