' Adds image, headshot and PNG-sequence elements to the template being edited, and recolours the
' text of the selected elements. Each add path grows myGfxTemplate.GfxElements by one slot with
' ReDim Preserve, or reuses a selected slot, and then calls ListGFXObjs and ReDraw so the list box
' and canvas show the changed array. The rows selected in lstGfxObjs are used directly as indexes
' into GfxElements, so the list order must match the array order. The colour pickers all share
' myColorDialog. CopyDirectory brings sequence frames into the media folder, and
' CropImageToContent measures the non-transparent area of an image file.
Imports System.IO

Partial Public Class frmTemplate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies a chosen image into the template data folder and checks that it decodes. It then
    ''' either appends a new element or replaces a selected image element, asks for a name,
    ''' positions new elements in the visible area, sets the element type and refreshes the list and
    ''' canvas.
    ''' </summary>
    Private Sub btnAddPic_Click(sender As Object, e As EventArgs) Handles btnAddPic.Click
        ' Starts empty and is later used as the media path and for FileInfo, so the copy call is
        ' relied on to fill it in.
        Dim TemplateDataFolderPath As String = ""
        Dim Success As Boolean = CopyImageToTemplateFolder(TemplateDataFolderPath)
        ' Stops before the template is touched when the copy does not succeed.
        If Success = False Then Exit Sub

        Dim NewImageFromFileObj As Image = Nothing
        Try
            ' The decoded image is only used for its pixel size, and it is disposed near the end
            ' of the handler.
            NewImageFromFileObj = SafeImageFromFile(TemplateDataFolderPath)
        Catch ex As Exception
            ' The error box is shown only while the form is alive. In either case the image stays
            ' Nothing, so the check below exits.
            If Me IsNot Nothing And Not Me.IsDisposed Then
                Dim MyDialog1 As New diaMsgBox("Selected image is corrupt", "Error drawing image", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                MyDialog1.ShowDialog(Me)
                If MyDialog1 IsNot Nothing Then MyDialog1.Dispose()
                NewImageFromFileObj = Nothing
            End If
        End Try

        If NewImageFromFileObj Is Nothing Then Exit Sub

        ' These are ratios of image size to child panel size. A 3840x1080 image on a 1920x1080
        ' panel gives 2.0 and 1.0, which shows the size warning.
        Dim ScaleOnChild As Double = NewImageFromFileObj.Width / pnl_Child.Size.Width
        Dim ScaleY As Double = NewImageFromFileObj.Height / pnl_Child.Size.Height

        ' The warning is advisory only; the image is still added after it is closed.
        If ScaleOnChild >= 2 Or ScaleY > 2 Then
            If Me Is Nothing Then Exit Sub
            If Me.IsDisposed = True Then Exit Sub
            Dim MyDialog2 As New diaMsgBox("NOTE:" + vbNewLine + "Images should as close to their intended size as possible." + vbNewLine + "Using images which are larger than required can affect performance.", "Image size warning", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
            MyDialog2.ShowDialog(Me)
            If MyDialog2 IsNot Nothing Then MyDialog2.Dispose()
        End If

        ' The default is to append at index Length. A slot is reused only when the user confirms
        ' replacing a selected element of an image type.
        Dim bIsItAReplacement As Boolean = False
        Dim iGfxElementIndex As Integer
        If myGfxTemplate.GfxElements Is Nothing Then
            iGfxElementIndex = 0
        Else
            ' List rows 0 and 1, or no selection (-1), always lead to an append.
            If lstGfxObjs.SelectedIndex > 1 Then
                If myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex) Is Nothing Then
                    iGfxElementIndex = myGfxTemplate.GfxElements.Length
                Else
                    If myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.DynamicImg Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.ImageObj Then
                        ' Asks only when the selected row is not the last one. With 10 items, row
                        ' 8 gives 2 and prompts, while row 9 gives 1 and appends.
                        If lstGfxObjs.Items.Count - lstGfxObjs.SelectedIndex >= 2 Then
                            Dim MyDialogBox As New diaMsgBox("Replace selected Item?", "Replace Selected", True, True, False, False, False, 1, diaMsgBox.FontSize.Font_16)
                            Dim DialogResult As Windows.Forms.DialogResult = MyDialogBox.ShowDialog(Me)
                            ' Any other answer, such as No or Cancel, appends a new element
                            ' instead.
                            If DialogResult = Windows.Forms.DialogResult.OK Or DialogResult = Windows.Forms.DialogResult.Yes Then
                                iGfxElementIndex = lstGfxObjs.SelectedIndex
                                bIsItAReplacement = True
                            Else
                                iGfxElementIndex = myGfxTemplate.GfxElements.Length
                            End If
                        Else
                            iGfxElementIndex = myGfxTemplate.GfxElements.Length
                        End If
                    Else
                        iGfxElementIndex = myGfxTemplate.GfxElements.Length
                    End If
                End If
            Else
                iGfxElementIndex = myGfxTemplate.GfxElements.Length
            End If
        End If

        If bIsItAReplacement = True Then
            ' A replacement keeps the existing element object, its position and its rectangle. The
            ' old scaled bitmap is released and cleared so it is not drawn for the new file.
            myGfxTemplate.GfxElements(iGfxElementIndex).GraphicObjMediaPath = TemplateDataFolderPath
            myGfxTemplate.GfxElements(iGfxElementIndex).ScaledBMP.Dispose()
            myGfxTemplate.GfxElements(iGfxElementIndex).ScaledBMP = Nothing
            myGfxTemplate.GfxElements(iGfxElementIndex).GraphicObjRectangle = New Rectangle(myGfxTemplate.GfxElements(iGfxElementIndex).GraphicObjRectangle.X, myGfxTemplate.GfxElements(iGfxElementIndex).GraphicObjRectangle.Y, myGfxTemplate.GfxElements(iGfxElementIndex).GraphicObjRectangle.Width, myGfxTemplate.GfxElements(iGfxElementIndex).GraphicObjRectangle.Height)
        Else
            ' Using index = Length grows the array by exactly one slot and keeps existing
            ' elements. When GfxElements was Nothing the index is 0, which yields a one-element
            ' array.
            ReDim Preserve myGfxTemplate.GfxElements(iGfxElementIndex)
            myGfxTemplate.GfxElements(iGfxElementIndex) = New clsGFXElement
            myGfxTemplate.GfxElements(iGfxElementIndex).GraphicObjParentSize = pnl_Child.Size
            ' A new element starts at the image's natural pixel size, with the origin at the
            ' top-left.
            myGfxTemplate.GfxElements(iGfxElementIndex).GraphicObjRectangle = New Rectangle(0, 0, NewImageFromFileObj.Width, NewImageFromFileObj.Height)
        End If
        Dim oNewFile As New FileInfo(TemplateDataFolderPath)
        ' X is the horizontal middle of the form in screen coordinates; Y is half the form height.
        Dim iCenterX = CInt(Me.Location.X + (Me.Width / 2))
        Dim iCenterY = CInt(Me.Height / 2)
        Dim PointLocation As Point = New Point(iCenterX, iCenterY)
        Dim NewImgName As String = InputBox("Enter a name for this field", "New Image Object", oNewFile.Name, PointLocation.X, PointLocation.Y)
        ' InputBox also returns an empty string on Cancel, so cancelling still keeps the element,
        ' with a default name such as "Pic5" for index 5.
        If NewImgName = "" Then
            myGfxTemplate.GfxElements(iGfxElementIndex).GraphicObjName = "Pic" + iGfxElementIndex.ToString
        Else
            NewImgName = CleanString4Paths(NewImgName)
            NewImgName = CleanStrings4ReservedNames(NewImgName)
            myGfxTemplate.GfxElements(iGfxElementIndex).GraphicObjName = NewImgName
        End If

        ' Works out an X in unzoomed template units at the middle of the visible part of the child
        ' panel; Y is the top edge.
        Dim newPoint As Point
        newPoint.Y = 0
        Dim ChildLeftX As Integer = pnl_Child.Location.X
        Dim ChildRightX As Integer = pnl_Child.Width + pnl_Child.Location.X
        Dim OffsetX As Integer = 0
        Dim XPanelWidth As Integer
        ' When the panel's left edge is at or left of the viewport, OffsetX is the panel-space
        ' position of the visible centre. For example, left -200, right 1800 and a 1000-wide group
        ' box give 500+200 = 700, which at 50% zoom becomes 1400.
        If ChildLeftX <= 0 Then
            If ChildRightX > gbox_parent.Width Then ' Extends past Right Side
                OffsetX = CInt((gbox_parent.Width / 2) + (ChildLeftX * -1))
            Else ' Fits within area
                ' When the right edge lies inside the group box, the midpoint of 0..ChildRightX is
                ' used: left -100 and right 600 give 300+100 = 400.
                OffsetX = CInt((ChildRightX / 2) + (ChildLeftX * -1))
            End If
            newPoint.X = CInt(OffsetX / (pnl_Child.ZoomPercent / 100))
        Else ' Center starts in Viewport
            ' When the panel starts inside the viewport, the panel's own centre is used. An
            ' 800-pixel panel at 200% zoom is 400 units wide, so X is 200.
            XPanelWidth = CInt(pnl_Child.Width / (pnl_Child.ZoomPercent / 100))
            OffsetX = CInt(XPanelWidth / 2)
            newPoint.X = OffsetX
        End If
        ' A replacement keeps its existing location; only newly added elements receive the
        ' computed point.
        If bIsItAReplacement = True Then
            myGfxTemplate.GfxElements(iGfxElementIndex).GraphicObjLocation = myGfxTemplate.GfxElements(iGfxElementIndex).GraphicObjLocation
        Else
            myGfxTemplate.GfxElements(iGfxElementIndex).GraphicObjLocation = newPoint
        End If
        With myGfxTemplate.GfxElements(iGfxElementIndex)
            .ShowAntiAlias = False
            .GraphicObjMediaPath = TemplateDataFolderPath
            ' Files ending in .apng become Animated_GIF, start automatically, play once and do not
            ' block children. Every other extension, .gif included, becomes ImageObj, so a
            ' replaced DynamicImg is retyped as ImageObj.
            If TemplateDataFolderPath.ToLower.EndsWith(".apng") = True Then
                myGfxTemplate.GfxElements(iGfxElementIndex).GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF
                myGfxTemplate.GfxElements(iGfxElementIndex).Gif_Animatior.AutoStart = True
                myGfxTemplate.GfxElements(iGfxElementIndex).Gif_Animatior.LoopGif = False
                myGfxTemplate.GfxElements(iGfxElementIndex).Gif_Animatior.BlockChildernUntilFinished = False
            Else
                myGfxTemplate.GfxElements(iGfxElementIndex).GraphicObjType = clsGFXElement.ObjTypes.ImageObj
            End If
        End With
        ' The selection index is reset before the list and canvas are rebuilt.
        SelectedObjIndex = -1

        ' Releases the probe image now that its size has been used.
        NewImageFromFileObj.Dispose()
        NewImageFromFileObj = Nothing

        ListGFXObjs()

        ReDraw()
    End Sub
    ''' <summary>
    ''' Loads the image and finds the bounding box of every pixel whose alpha is not zero. The box's
    ''' top-left is returned through XPosition and YPosition, and a new bitmap holding just that box
    ''' is returned through bCroppedImage, which the caller then owns. It returns False for a
    ''' missing file, a load failure, a zero size, or a box that cannot be allocated.
    ''' </summary>
    Private Function CropImageToContent(ByVal sPath As String, ByRef XPosition As Integer, ByRef YPosition As Integer, ByRef bCroppedImage As Bitmap) As Boolean

        If glob_FileExists(sPath) = False Then
            LOG.AddMSG("CropImageToContent -> Src Image does not exist.", True)
            Return False
        End If

        Dim bIsError As Boolean = False
        Dim sErrorMessage As String = String.Empty

        Dim bSourceBitmap As Bitmap = Nothing
        Try
            ' The loaded bitmap keeps the file open until it is disposed further down.
            bSourceBitmap = New Bitmap(sPath)
        Catch ex As Exception
            bIsError = True
            If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                sErrorMessage = ex.Message
            End If
        End Try
        If bIsError = True Then
            LOG.AddMSG(sErrorMessage, True)
            Return False
        End If
        If bSourceBitmap Is Nothing Then Return False

        If bSourceBitmap.Width <= 0 Or bSourceBitmap.Height <= 0 Then
            LOG.AddMSG("CropImageToContent -> Src Image size is 0", True)
            Return False
        End If

        ' The start values are seeded at the far edges and the end values at 0, so the first
        ' opaque pixel found sets both.
        Dim ContentStartX As Integer = bSourceBitmap.Width
        Dim ContentStartY As Integer = bSourceBitmap.Height
        Dim ContentEndX As Integer = 0
        Dim ContentEndY As Integer = 0

        ' Reads every pixel with GetPixel, so the cost grows with width × height.
        For x = 0 To bSourceBitmap.Width - 1
            For y = 0 To bSourceBitmap.Height - 1
                Dim pixelColor As Color
                pixelColor = New Color
                Try
                    pixelColor = bSourceBitmap.GetPixel(x, y)
                Catch ex As Exception
                    ' A pixel that cannot be read becomes the default Color and is skipped by the
                    ' test below.
                    pixelColor = Nothing
                End Try
                If pixelColor <> Nothing Then
                    ' Any alpha above zero counts as content, so faint shadows or glows widen the
                    ' box.
                    If pixelColor.A <> 0 Then
                        If x < ContentStartX Then
                            ContentStartX = x
                        End If
                        If x > ContentEndX Then
                            ContentEndX = x
                        End If
                        If y < ContentStartY Then
                            ContentStartY = y
                        End If
                        If y > ContentEndY Then
                            ContentEndY = y
                        End If
                    End If
                End If
            Next
        Next
        ' Example: a 100x100 image with opaque pixels only in x 10..19 and y 30..39 gives position
        ' (10,30) and a 10x10 crop.
        XPosition = ContentStartX
        YPosition = ContentStartY
        ' A fully transparent image leaves start = Width and end = 0, so a 100-wide image gives
        ' width -99. Creating that bitmap fails below, and the function returns False.
        Dim IntendedWidth As Integer = ContentEndX - ContentStartX + 1
        Dim IntendedHeight As Integer = ContentEndY - ContentStartY + 1
        Dim rectCropping As New Rectangle(ContentStartX, ContentStartY, IntendedWidth, IntendedHeight)

        Dim bCroppingBitmap As Bitmap = Nothing
        Try
            ' A bitmap created with only a size is 32-bit ARGB and starts fully transparent.
            bCroppingBitmap = New Bitmap(IntendedWidth, IntendedHeight)
        Catch ex As Exception
            bCroppingBitmap = Nothing
        End Try
        If bCroppingBitmap Is Nothing Then
            bSourceBitmap.Dispose()
            Return False
        End If

        ' A drawing error is ignored, so True only guarantees a bitmap of the right size and
        ' position.
        Try
            Using g As Graphics = Graphics.FromImage(bCroppingBitmap)
                ' Copies the source box to the origin of the new bitmap at the same size, with no
                ' scaling.
                g.DrawImage(bSourceBitmap, New Rectangle(0, 0, IntendedWidth, IntendedHeight), rectCropping, GraphicsUnit.Pixel)
            End Using
        Catch ex As Exception

        End Try

        ' Ownership of the cropped bitmap passes to the caller; only the source bitmap is disposed
        ' here.
        bCroppedImage = bCroppingBitmap

        bSourceBitmap.Dispose()
        bSourceBitmap = Nothing
        bCroppingBitmap = Nothing

        Return True

    End Function
    ''' <summary>
    ''' Makes sure the home headshot folder under MediaDir exists, ignoring creation errors, and
    ''' then adds the home headshot element. The element is added even if the folder could not be
    ''' made.
    ''' </summary>
    Private Sub btnAddStatCrewPlayerHeadshot_HOME_Click(sender As Object, e As EventArgs) Handles btnAddStatCrewPlayerHeadshot_HOME.Click
        If IO.Directory.Exists(MediaDir + "headshots\home\") = False Then
            Try
                IO.Directory.CreateDirectory(MediaDir + "headshots\home\")
            Catch ex As Exception

            End Try
        End If
        AddStatCrewPlayerHeadShot(True)
    End Sub
    ''' <summary>
    ''' Same as the home handler, but for the visitor headshot folder and the guest element type.
    ''' </summary>
    Private Sub btnAddStatCrewPlayerHeadshot_GUEST_Click(sender As Object, e As EventArgs) Handles btnAddStatCrewPlayerHeadshot_GUEST.Click
        If IO.Directory.Exists(MediaDir + "headshots\visitor") = False Then
            Try
                IO.Directory.CreateDirectory(MediaDir + "headshots\visitor\")
            Catch ex As Exception

            End Try
        End If
        AddStatCrewPlayerHeadShot(False)
    End Sub
    ''' <summary>
    ''' Appends a 256x256 headshot placeholder with a fixed name for each team, at the pan
    ''' scrollbar's X and Y 0; no file is chosen. Repeated calls add further elements with the same
    ''' name. The parent size comes from DisplaySize, whereas the other add paths here use Size.
    ''' </summary>
    Public Sub AddStatCrewPlayerHeadShot(IsItHomeTeam As Boolean)
        Dim sObjName As String = ""
        If IsItHomeTeam = True Then
            sObjName = "HomePlayerHeadshot"
        Else
            sObjName = "VisitorPlayerHeadshot"
        End If
        Dim iGfxElementIndex As Integer
        If myGfxTemplate.GfxElements Is Nothing Then
            iGfxElementIndex = 0
        Else
            iGfxElementIndex = myGfxTemplate.GfxElements.Length
        End If

        Dim NewLocation As Point
        ' The scrollbar value is used directly as the template X coordinate.
        NewLocation.X = hsb_Pan.Value
        NewLocation.Y = 0

        ' Uses the same grow-by-one pattern as the image add: index Length becomes the new last
        ' slot.
        ReDim Preserve myGfxTemplate.GfxElements(iGfxElementIndex)
        myGfxTemplate.GfxElements(iGfxElementIndex) = New clsGFXElement
        myGfxTemplate.GfxElements(iGfxElementIndex).GraphicObjParentSize = pnl_Child.DisplaySize
        myGfxTemplate.GfxElements(iGfxElementIndex).GraphicObjRectangle = New Rectangle(0, 0, 256, 256)
        myGfxTemplate.GfxElements(iGfxElementIndex).GraphicObjName = sObjName
        myGfxTemplate.GfxElements(iGfxElementIndex).GraphicObjLocation = NewLocation
        If IsItHomeTeam = True Then
            myGfxTemplate.GfxElements(iGfxElementIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrew_Headshot_Home
        Else
            myGfxTemplate.GfxElements(iGfxElementIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrew_Headshot_Guest
        End If

        ListGFXObjs()

        ReDraw()
    End Sub
    ''' <summary>
    ''' Lets the user pick the first PNG of a sequence and copies that PNG's whole folder into a
    ''' per-sequence folder under MediaDir. It then appends a PNG_Sequence element that points at
    ''' the copied first frame.
    ''' </summary>
    Private Sub btnAddSeq_Click(sender As Object, e As EventArgs)
        MsgBox("Select the first PNG image of your sequence", MsgBoxStyle.Information, "Select PNG")

        ' The dialog always opens on C:\ with a PNG filter and no preset file name.
        myOpenFileDialog.AutoUpgradeEnabled = False
        myOpenFileDialog.ShowHelp = True
        myOpenFileDialog.InitialDirectory = "C:\"
        myOpenFileDialog.FileName = ""
        myOpenFileDialog.Filter = "PNG Images|*.png"
        If Me Is Nothing Then Exit Sub
        If Me.IsDisposed = True Then Exit Sub
        Dim result As DialogResult = myOpenFileDialog.ShowDialog(Me)

        If result = Windows.Forms.DialogResult.OK Then
            Dim SelectedImageFile As String = myOpenFileDialog.FileName
            Dim oNewFile As FileInfo = Nothing
            Try
                oNewFile = New FileInfo(SelectedImageFile)
            Catch ex As Exception
                oNewFile = Nothing
            End Try
            If oNewFile Is Nothing Then Exit Sub

            ' The folder name is the text before the first dot: "intro.png" gives "intro", and
            ' "intro_0001.png" gives "intro_0001". A name with no dot gives the whole name.
            Dim ImageFolderName As String() = oNewFile.Name.Split("."c)
            If ImageFolderName Is Nothing Then Exit Sub
            If ImageFolderName.Length <= 0 Then Exit Sub

            Dim ImageDirectoryPath As DirectoryInfo = Nothing
            Try
                ImageDirectoryPath = oNewFile.Directory
            Catch ex As Exception
                ImageDirectoryPath = Nothing
            End Try
            If ImageDirectoryPath Is Nothing Then Exit Sub

            ' MediaDir is concatenated directly, so it has to end in a path separator for this to
            ' land inside it.
            Dim NewSequenceDirectory As String = MediaDir + "PNG_Sequences\" + ImageFolderName(0) + "\"

            ' The source path gets a trailing backslash before the comparison, so picking a frame
            ' that is already inside the target folder skips the copy.
            If ImageDirectoryPath.FullName + "\" <> NewSequenceDirectory Then ' The SRC of the File (Original Image) and the Target (Where files go) Do not match
                If Directory.Exists(NewSequenceDirectory) = False Then      ' If the Target Dir does not exist, create it
                    Try
                        ' CreateDirectory also builds any missing parents, so once it succeeds the
                        ' parent check in CopyDirectory passes.
                        Directory.CreateDirectory(NewSequenceDirectory)
                    Catch ex As Exception

                    End Try
                Else
                    Try
                        IO.Directory.GetFiles(NewSequenceDirectory)
                    Catch ex As Exception

                    End Try
                End If
                If ImageDirectoryPath.FullName <> NewSequenceDirectory Then
                    ' Copies the whole source folder, subfolders included, and overwrites files
                    ' with the same name.
                    CopyDirectory(ImageDirectoryPath.FullName, NewSequenceDirectory, True)
                End If
            End If

            ' Set True and not changed here, so new sequence elements get PNG_Loop True.
            Dim bItLoopsEnabled As Boolean = True


            ' Loads the copied first frame to fill the width and height boxes; if it fails to
            ' load, the boxes keep their previous values.
            Dim NewImageFromFileObj As Image = SafeImageFromFile(NewSequenceDirectory + oNewFile.Name)
            If NewImageFromFileObj Is Nothing = False Then
                txtImgWidth.Text = NewImageFromFileObj.Width
                txtImgHeight.Text = NewImageFromFileObj.Height
                NewImageFromFileObj.Dispose()
                NewImageFromFileObj = Nothing
            End If
            ' The first element in an empty template goes to index 0 with Y 0 and the default name
            ' "PNG0". The append branch below uses Y 10 and "PNG" plus the index.
            If myGfxTemplate.GfxElements Is Nothing Then
                Dim newPoint As Point
                newPoint.X = hsb_Pan.Value
                newPoint.Y = 0
                ' ReDim without Preserve is enough here because the array was Nothing.
                ReDim myGfxTemplate.GfxElements(0)
                myGfxTemplate.GfxElements(0) = New clsGFXElement
                myGfxTemplate.GfxElements(0).GraphicObjParentSize = pnl_Child.Size
                Dim oNewFile2 As New FileInfo(NewSequenceDirectory + oNewFile.Name)
                Dim iCenterX = CInt(Me.Location.X + (Me.Width / 2))
                Dim iCenterY = CInt(Me.Height / 2)
                Dim PointLocation As Point = New Point(iCenterX, iCenterY)
                Dim NewPNGName As String = InputBox("Enter a name for this field", "New Text Object", oNewFile2.Name, PointLocation.X, PointLocation.Y)
                If NewPNGName = "" Then
                    myGfxTemplate.GfxElements(0).GraphicObjName = "PNG0"
                Else
                    NewPNGName = CleanString4Paths(NewPNGName)
                    NewPNGName = CleanStrings4ReservedNames(NewPNGName)
                    myGfxTemplate.GfxElements(0).GraphicObjName = NewPNGName
                End If
                If bItLoopsEnabled = True Then
                    myGfxTemplate.GfxElements(0).PNG_Loop = True
                Else
                    myGfxTemplate.GfxElements(0).PNG_Loop = False
                End If
                If result = Windows.Forms.DialogResult.OK Or result = Windows.Forms.DialogResult.Yes Then
                    With myGfxTemplate.GfxElements(0)
                        .GraphicObjLocation = newPoint
                        .GraphicObjType = clsGFXElement.ObjTypes.PNG_Sequence
                        ' Both the sequence directory and the media path receive the full path of
                        ' the copied first frame, not the folder path.
                        .PNG_Sequence_Directory = NewSequenceDirectory + oNewFile.Name
                        .GraphicObjMediaPath = NewSequenceDirectory + oNewFile.Name
                    End With
                End If

            Else
                Dim newPoint As Point
                newPoint.X = hsb_Pan.Value
                newPoint.Y = 10

                ' Grows the array by one; the index is then recomputed as Length - 1, which is the
                ' same new slot.
                Dim iNewElementIndex As Integer = myGfxTemplate.GfxElements.Length
                ReDim Preserve myGfxTemplate.GfxElements(iNewElementIndex)
                iNewElementIndex = myGfxTemplate.GfxElements.Length - 1
                myGfxTemplate.GfxElements(iNewElementIndex) = New clsGFXElement
                myGfxTemplate.GfxElements(iNewElementIndex).GraphicObjParentSize = pnl_Child.Size
                Dim oNewFile2 As New FileInfo(NewSequenceDirectory + oNewFile.Name)
                Dim iCenterX = CInt(Me.Location.X + (Me.Width / 2))
                Dim iCenterY = CInt(Me.Height / 2)
                Dim PointLocation As Point = New Point(iCenterX, iCenterY)
                Dim NewPNGName As String = InputBox("Enter a name for this field", "New Text Object", oNewFile2.Name, PointLocation.X, PointLocation.Y)
                If NewPNGName = "" Then
                    ' For example, a new element at index 2 with no name entered is called "PNG2".
                    myGfxTemplate.GfxElements(iNewElementIndex).GraphicObjName = "PNG" & iNewElementIndex
                Else
                    NewPNGName = CleanString4Paths(NewPNGName)
                    NewPNGName = CleanStrings4ReservedNames(NewPNGName)
                    myGfxTemplate.GfxElements(iNewElementIndex).GraphicObjName = NewPNGName
                End If
                If bItLoopsEnabled = True Then
                    myGfxTemplate.GfxElements(iNewElementIndex).PNG_Loop = True
                Else
                    myGfxTemplate.GfxElements(iNewElementIndex).PNG_Loop = False
                End If
                If result = Windows.Forms.DialogResult.OK Or result = Windows.Forms.DialogResult.Yes Then
                    With myGfxTemplate.GfxElements(iNewElementIndex)
                        .GraphicObjLocation = newPoint
                        .GraphicObjType = clsGFXElement.ObjTypes.PNG_Sequence
                        .GraphicObjMediaPath = NewSequenceDirectory + oNewFile.Name
                        .PNG_Sequence_Directory = NewSequenceDirectory + oNewFile.Name
                    End With
                End If
            End If
            ListGFXObjs()

            ReDraw()
        End If
    End Sub
    ''' <summary>
    ''' Recursively copies a folder tree. With Overwrite True, same-named files are replaced;
    ''' otherwise existing files are left alone. A missing source, or a missing parent of the
    ''' destination, throws DirectoryNotFoundException. A path that cannot be parsed, or a
    ''' destination that cannot be created, exits silently. Individual file copy errors are skipped,
    ''' so the copy can end up partial.
    ''' </summary>
    Private Sub CopyDirectory(ByVal SourcePath As String, ByVal DestPath As String, Optional ByVal Overwrite As Boolean = False)

        Dim SourceDir As IO.DirectoryInfo = Nothing
        Try
            SourceDir = New IO.DirectoryInfo(SourcePath)
        Catch ex As Exception
            SourceDir = Nothing
        End Try
        If SourceDir Is Nothing Then Exit Sub

        Dim DestinationDir As IO.DirectoryInfo = Nothing
        Try
            DestinationDir = New IO.DirectoryInfo(DestPath)
        Catch ex As Exception
            DestinationDir = Nothing
        End Try
        If DestinationDir Is Nothing Then Exit Sub

        ' the source directory must exist, otherwise throw an exception
        If SourceDir.Exists Then
            ' if destination SubDir's parent SubDir does not exist throw an exception
            If Not DestinationDir.Parent.Exists Then
                ' Only the immediate parent has to exist. Deeper destinations are created one
                ' level per recursive call, because each call creates its own folder before
                ' descending.
                Throw New IO.DirectoryNotFoundException _
                    ("Destination directory does not exist: " + DestinationDir.Parent.FullName)
            End If

            If Not DestinationDir.Exists Then
                Dim IsThereAnError As Boolean = False
                Try
                    DestinationDir.Create()
                Catch ex As Exception
                    IsThereAnError = True
                End Try
                If IsThereAnError = True Then Exit Sub
            End If

            Dim SourceFile As IO.FileInfo = Nothing

            ' copy all the files of the current directory
            For Each SourceFile In SourceDir.GetFiles
                ' Only non-Nothing entries are copied; the Overwrite flag decides whether an
                ' existing target file is replaced.
                If IsNothing(SourceFile) = False Then
                    If Overwrite Then
                        Try
                            SourceFile.CopyTo(IO.Path.Combine(DestinationDir.FullName, SourceFile.Name), True)
                        Catch ex As Exception

                        End Try
                    Else
                        ' if Not OverWrite then only copy if SourceFile does not exist yet
                        If glob_FileExists(IO.Path.Combine(DestinationDir.FullName, SourceFile.Name)) = False Then
                            Try
                                SourceFile.CopyTo(IO.Path.Combine(DestinationDir.FullName, SourceFile.Name), False)
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                End If
            Next

            ' Now copy all the SubDirs by invoking this SubRoutine again, recursively.
            Dim SubDir As IO.DirectoryInfo

            For Each SubDir In SourceDir.GetDirectories
                ' Each subfolder is copied into a subfolder of the same name. Its parent is the
                ' destination folder this call has just made, so the parent check passes.
                CopyDirectory(SubDir.FullName, IO.Path.Combine(DestinationDir.FullName, SubDir.Name), Overwrite)
            Next

        Else
            ' if Not SourceDir.exists() then throw DirectoryNotFoundException
            Throw New IO.DirectoryNotFoundException("Source directory does not exist: " + SourceDir.FullName)
        End If

    End Sub
    ''' <summary>
    ''' The dialog is not preloaded, so it opens on the last colour chosen through any picker that
    ''' shares myColorDialog. On OK the swatch is updated and applied to the selection; the canvas
    ''' is redrawn even on Cancel.
    ''' </summary>
    Private Sub picTextColor_Click(sender As Object, e As EventArgs) Handles picTextColor.Click
        If Me Is Nothing Then Exit Sub
        If Me.IsDisposed = True Then Exit Sub
        Dim result As DialogResult = myColorDialog.ShowDialog(Me)
        If result = Windows.Forms.DialogResult.OK Or result = Windows.Forms.DialogResult.Yes Then
            picTextColor.BackColor = myColorDialog.Color
            UpdateTextColor1()
        End If
        ReDraw()
    End Sub
    ''' <summary>
    ''' For each selected list row, writes the swatch colour as a ToArgb integer to the element at
    ''' the same array index, for example opaque red becomes &amp;HFFFF0000 (-65536).
    ''' </summary>
    Private Sub UpdateTextColor1()
        Dim iSel As Integer = 0

        For iSel = 0 To lstGfxObjs.SelectedIndices.Count - 1
            Dim iCurrentlySelectedItem As Integer = lstGfxObjs.SelectedIndices.Item(iSel)
            If myGfxTemplate IsNot Nothing AndAlso myGfxTemplate.GfxElements IsNot Nothing Then
                If myGfxTemplate.GfxElements.Length > iSel Then
                    If myGfxTemplate.GfxElements(iCurrentlySelectedItem) IsNot Nothing Then
                        ' Only text-bearing types take the colour. Types such as ImageObj or
                        ' PNG_Sequence are left unchanged.
                        If myGfxTemplate.GfxElements(iCurrentlySelectedItem).GraphicObjType = clsGFXElement.ObjTypes.DynamicImg Or clsGFXElement.IsRTDType(myGfxTemplate.GfxElements(iCurrentlySelectedItem).GraphicObjType) Or myGfxTemplate.GfxElements(iCurrentlySelectedItem).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or myGfxTemplate.GfxElements(iCurrentlySelectedItem).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or myGfxTemplate.GfxElements(iCurrentlySelectedItem).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Or myGfxTemplate.GfxElements(iCurrentlySelectedItem).GraphicObjType = clsGFXElement.ObjTypes.TextObj Or myGfxTemplate.GfxElements(iCurrentlySelectedItem).GraphicObjType = clsGFXElement.ObjTypes.WebVariable Then
                            myGfxTemplate.GfxElements(iCurrentlySelectedItem).GraphicObjTextColor = picTextColor.BackColor.ToArgb
                        End If
                    End If
                End If
            End If
        Next
        ReDraw()
    End Sub
    ''' <summary>
    ''' Does the same as the first text colour picker, but for the second text colour.
    ''' </summary>
    Private Sub picTextColor2_Click(sender As Object, e As EventArgs) Handles picTextColor2.Click
        If Me Is Nothing Then Exit Sub
        If Me.IsDisposed = True Then Exit Sub
        Dim result As DialogResult = myColorDialog.ShowDialog(Me)
        If result = Windows.Forms.DialogResult.OK Or result = Windows.Forms.DialogResult.Yes Then
            picTextColor2.BackColor = myColorDialog.Color
            UpdateTextColor2()
        End If

        ReDraw()
    End Sub
    ''' <summary>
    ''' Uses the same selection walk and type filter as UpdateTextColor1 but writes
    ''' GraphicObjTextColor2. The type lists in the three update routines need to be kept in step.
    ''' </summary>
    Private Sub UpdateTextColor2()
        Dim iSel As Integer = 0

        For iSel = 0 To lstGfxObjs.SelectedIndices.Count - 1
            Dim iCurrentlySelectedItem As Integer = lstGfxObjs.SelectedIndices.Item(iSel)
            If myGfxTemplate IsNot Nothing AndAlso myGfxTemplate.GfxElements IsNot Nothing Then
                If myGfxTemplate.GfxElements.Length > iSel Then
                    If myGfxTemplate.GfxElements(iCurrentlySelectedItem) IsNot Nothing Then
                        If myGfxTemplate.GfxElements(iCurrentlySelectedItem).GraphicObjType = clsGFXElement.ObjTypes.DynamicImg Or clsGFXElement.IsRTDType(myGfxTemplate.GfxElements(iCurrentlySelectedItem).GraphicObjType) Or myGfxTemplate.GfxElements(iCurrentlySelectedItem).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or myGfxTemplate.GfxElements(iCurrentlySelectedItem).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or myGfxTemplate.GfxElements(iCurrentlySelectedItem).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Or myGfxTemplate.GfxElements(iCurrentlySelectedItem).GraphicObjType = clsGFXElement.ObjTypes.TextObj Or myGfxTemplate.GfxElements(iCurrentlySelectedItem).GraphicObjType = clsGFXElement.ObjTypes.WebVariable Then
                            myGfxTemplate.GfxElements(iCurrentlySelectedItem).GraphicObjTextColor2 = picTextColor2.BackColor.ToArgb
                        End If
                    End If
                End If
            End If

        Next
        ReDraw()
    End Sub
    ''' <summary>
    ''' There is no ReDraw in this handler, so Cancel leaves the canvas as it is; on OK the redraw
    ''' comes from UpdateTextStrokeColor.
    ''' </summary>
    Private Sub picTextStrokeColor_Click(sender As Object, e As EventArgs) Handles picTextStrokeColor.Click
        If Me Is Nothing Then Exit Sub
        If Me.IsDisposed = True Then Exit Sub
        Dim result As DialogResult = myColorDialog.ShowDialog(Me)
        If result = Windows.Forms.DialogResult.OK Or result = Windows.Forms.DialogResult.Yes Then
            picTextStrokeColor.BackColor = myColorDialog.Color
            UpdateTextStrokeColor()
        End If
    End Sub
    ''' <summary>
    ''' Uses the same walk and type filter as the other colour updates, writing
    ''' GraphicObjTextStrokeColor.
    ''' </summary>
    Private Sub UpdateTextStrokeColor()
        Dim iSel As Integer = 0

        For iSel = 0 To lstGfxObjs.SelectedIndices.Count - 1
            Dim iCurrentlySelectedItem As Integer = lstGfxObjs.SelectedIndices.Item(iSel)
            If myGfxTemplate IsNot Nothing AndAlso myGfxTemplate.GfxElements IsNot Nothing Then
                If myGfxTemplate.GfxElements.Length > iSel Then
                    If myGfxTemplate.GfxElements(iCurrentlySelectedItem) IsNot Nothing Then
                        If myGfxTemplate.GfxElements(iCurrentlySelectedItem).GraphicObjType = clsGFXElement.ObjTypes.DynamicImg Or clsGFXElement.IsRTDType(myGfxTemplate.GfxElements(iCurrentlySelectedItem).GraphicObjType) Or myGfxTemplate.GfxElements(iCurrentlySelectedItem).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or myGfxTemplate.GfxElements(iCurrentlySelectedItem).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or myGfxTemplate.GfxElements(iCurrentlySelectedItem).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Or myGfxTemplate.GfxElements(iCurrentlySelectedItem).GraphicObjType = clsGFXElement.ObjTypes.TextObj Or myGfxTemplate.GfxElements(iCurrentlySelectedItem).GraphicObjType = clsGFXElement.ObjTypes.WebVariable Then
                            myGfxTemplate.GfxElements(iCurrentlySelectedItem).GraphicObjTextStrokeColor = picTextStrokeColor.BackColor.ToArgb
                        End If
                    End If
                End If
            End If
        Next
        ReDraw()
    End Sub
    ''' <summary>
    ''' Unlike the other pickers, this one preloads the dialog with the current swatch. The chosen
    ''' colour changes only the swatch and the child panel background; no element is modified and no
    ''' ReDraw is called here.
    ''' </summary>
    Private Sub picTextFillColor_Click(sender As Object, e As EventArgs) Handles picTextFillColor.Click
        If Me Is Nothing Then Exit Sub
        If Me.IsDisposed = True Then Exit Sub
        myColorDialog.Color = picTextFillColor.BackColor
        Dim result As DialogResult = myColorDialog.ShowDialog(Me)
        If result = Windows.Forms.DialogResult.OK Or result = Windows.Forms.DialogResult.Yes Then
            picTextFillColor.BackColor = myColorDialog.Color
            pnl_Child.BackColor = picTextFillColor.BackColor
        End If
    End Sub
End Class
