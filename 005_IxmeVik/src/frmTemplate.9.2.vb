' Adds graphic elements to a template being edited on this form, recolors the selected elements,
' and saves the template as XML bound to a media button. Every editing method works on the shared
' myGfxTemplate.GfxElements array, growing it one slot at a time with ReDim Preserve. After each
' change the code calls ListGFXObjs and then ReDraw, which refresh the element list and the
' pnl_Child canvas. The color methods treat each selected index in lstGfxObjs as an index into
' that array. Saving runs DetermineFilePath2Save, CleanIllegalCharacters, SerializeXmlData and
' WriteThumbnailFile, then rebuilds the media button for iButtonTag and registers it with
' glob_ButtonAvailable.
Imports System.IO
Partial Public Class frmTemplate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Finds the bounding box of all pixels whose alpha is not zero and copies that box into a new
    ''' bitmap. It returns the bitmap through bCroppedImage and the box's top-left corner through
    ''' XPosition and YPosition. It returns False when the file is missing, cannot be loaded, has a
    ''' zero size, or when the crop bitmap cannot be created. On True the caller owns bCroppedImage
    ''' and must dispose it.
    ''' </summary>
    Private Function CropImageToContent(ByVal sPath As String, ByRef XPosition As Integer, ByRef YPosition As Integer, ByRef bCroppedImage As Drawing.Bitmap) As Boolean
        If System.IO.File.Exists(sPath) = False Then
            LOG.AddMSG("CropImageToContent -> Src Image does not exist.", True)
            Return False
        End If

        ' bResults is True here when loading fails, not when it succeeds; the exception message is
        ' kept so it can be logged below.
        Dim bResults As Boolean = False
        Dim sMessage As String = String.Empty
        Dim bmpSrcImage As Drawing.Bitmap = Nothing

        Try
            bmpSrcImage = New Drawing.Bitmap(sPath)
        Catch ex As Exception
            bResults = True
            If ex IsNot Nothing Then
                If ex.Message IsNot Nothing Then
                    sMessage = ex.Message
                End If
            End If
        End Try
        If bResults = True Then
            LOG.AddMSG(sMessage, True)
            Return False
        End If

        If bmpSrcImage Is Nothing Then
            Return False
        ElseIf bmpSrcImage.Width <= 0 Or bmpSrcImage.Height <= 0 Then
            LOG.AddMSG("CropImageToContent -> Src Image size is 0", True)
            Return False
        End If

        ' The minimums start at the image size and the maximums at 0, so the first opaque pixel
        ' found replaces all four values.
        Dim iXMin As Integer = bmpSrcImage.Width
        Dim iYMin As Integer = bmpSrcImage.Height
        Dim iXMax As Integer = 0
        Dim iYMax As Integer = 0
        Dim iX As Integer
        Dim iY As Integer

        'Loop through all pixels
        For iX = 0 To bmpSrcImage.Width - 1
            For iY = 0 To bmpSrcImage.Height - 1
                'Get the pixel color
                Dim myColor As Drawing.Color
                myColor = Nothing

                Try
                    ' When GetPixel throws, myColor stays Nothing (Color.Empty), and the check
                    ' below treats that pixel as blank.
                    myColor = bmpSrcImage.GetPixel(iX, iY)
                Catch ex As Exception
                    myColor = Nothing
                End Try
                ' Only fully transparent pixels (A = 0) are skipped. A pixel with any alpha, even
                ' 1, widens the bounding box.
                If myColor = Nothing OrElse myColor.A = 0 Then
                    'Blank Color. do nothing
                Else
                    'If pixel is non transparent then track it in the Min and Max variables
                    If iX < iXMin Then iXMin = iX
                    If iX > iXMax Then iXMax = iX
                    If iY < iYMin Then iYMin = iY
                    If iY > iYMax Then iYMax = iY
                End If
            Next
        Next

        ' Example: in a 100x50 image whose opaque pixels span x 10..29 and y 5..14, the position
        ' is (10, 5) and the crop is 20x10.
        XPosition = iXMin
        YPosition = iYMin
        ' When no pixel is opaque the minimums keep the image size and the maximums stay 0, so
        ' iWidth = 1 - Width is zero or negative. The Bitmap constructor then throws and the
        ' function returns False.
        Dim iWidth As Integer = (iXMax - iXMin) + 1
        Dim iHeight As Integer = (iYMax - iYMin) + 1
        Dim rectCropArea As New Drawing.Rectangle(iXMin, iYMin, iWidth, iHeight)

        'CROP IMAGE TO SPECIFIED AREA
        Dim bmpCrop As Drawing.Bitmap = Nothing
        Try
            bmpCrop = New Drawing.Bitmap(iWidth, iHeight)
        Catch ex As Exception
            bmpCrop = Nothing
        End Try
        ' The source bitmap is disposed before returning so that GDI+ releases its lock on the
        ' file at sPath.
        If bmpCrop Is Nothing Then
            bmpSrcImage.Dispose()
            bmpSrcImage = Nothing
            Return False
        End If

        Try
            Using g As Drawing.Graphics = Drawing.Graphics.FromImage(bmpCrop)
                ' Copies rectCropArea of the source 1:1 into the whole new bitmap. Drawing
                ' exceptions are swallowed, so True can still come back with an undrawn bitmap.
                g.DrawImage(bmpSrcImage, New Drawing.Rectangle(0, 0, iWidth, iHeight), rectCropArea, Drawing.GraphicsUnit.Pixel)
            End Using
        Catch ex As Exception

        End Try

        ' The caller takes ownership of bmpCrop. Only the source is disposed here, which releases
        ' the file.
        bCroppedImage = bmpCrop
        bmpSrcImage.Dispose()
        bmpSrcImage = Nothing
        bmpCrop = Nothing

        Return True
    End Function

    Private Sub btnAddStatCrewPlayerHeadshot_HOME_Click(sender As Object, e As EventArgs) Handles btnAddStatCrewPlayerHeadshot_HOME.Click
        ' Creates the home headshot folder if needed, ignoring failures. The element is added even
        ' when the folder could not be created.
        If Directory.Exists(MediaDir & "headshots\home\") = False Then
            Try
                Directory.CreateDirectory(MediaDir & "headshots\home\")
            Catch ex As Exception
            End Try
        End If
        Call AddStatCrewPlayerHeadShot(True)
    End Sub

    Private Sub btnAddStatCrewPlayerHeadshot_GUEST_Click(sender As Object, e As EventArgs) Handles btnAddStatCrewPlayerHeadshot_GUEST.Click
        ' Same as the home handler, for the visitor folder. The existence check has no trailing
        ' backslash, but Directory.Exists gives the same answer either way.
        If Directory.Exists(MediaDir & "headshots\visitor") = False Then
            Try
                Directory.CreateDirectory(MediaDir & "headshots\visitor\")
            Catch ex As Exception
            End Try
        End If
        Call AddStatCrewPlayerHeadShot(False)
    End Sub

    ''' <summary>
    ''' Appends one 256x256 headshot element, named and typed for home or visitor, at the current
    ''' horizontal pan position with Y = 0.
    ''' </summary>
    Public Sub AddStatCrewPlayerHeadShot(ByVal IsItHomeTeam As Boolean)
        Dim ObjectName As String = ""
        If IsItHomeTeam = True Then
            ObjectName = "HomePlayerHeadshot"
        Else
            ObjectName = "VisitorPlayerHeadshot"
        End If
        Dim myGfxElementCount As Integer
        If (myGfxTemplate.GfxElements Is Nothing) Then
            myGfxElementCount = 0
        Else
            myGfxElementCount = myGfxTemplate.GfxElements.Length
        End If
        Dim myGFXPOS As Point
        myGFXPOS.X = hsb_Pan.Value
        myGFXPOS.Y = 0

        ' The current count is used as the new upper bound, so the array grows by exactly one.
        ' Example: 3 elements give ReDim (3), 4 slots, and the new element at index 3.
        ReDim Preserve myGfxTemplate.GfxElements(myGfxElementCount)
        myGfxTemplate.GfxElements(myGfxElementCount) = New clsGFXElement
        ' The headshot takes pnl_Child.DisplaySize as its parent size, while the PNG sequence code
        ' below uses pnl_Child.Size.
        myGfxTemplate.GfxElements(myGfxElementCount).GraphicObjParentSize = pnl_Child.DisplaySize
        myGfxTemplate.GfxElements(myGfxElementCount).GraphicObjRectangle = New Rectangle(0, 0, 256, 256)
        myGfxTemplate.GfxElements(myGfxElementCount).GraphicObjName = ObjectName
        myGfxTemplate.GfxElements(myGfxElementCount).GraphicObjLocation = myGFXPOS
        If IsItHomeTeam = True Then
            myGfxTemplate.GfxElements(myGfxElementCount).GraphicObjType = clsGFXElement.ObjTypes.StatCrew_Headshot_Home
        Else
            myGfxTemplate.GfxElements(myGfxElementCount).GraphicObjType = clsGFXElement.ObjTypes.StatCrew_Headshot_Guest
        End If
        ' The list is rebuilt before the canvas redraw so both show the new element.
        Call ListGFXObjs()
        Call ReDraw()
    End Sub

    ''' <summary>
    ''' Lets the user pick the first PNG of a sequence. It copies that PNG's folder into
    ''' MediaDir\PNG_Sequences\&lt;name&gt;\ and appends a looping PNG_Sequence element that points
    ''' at the copied first frame.
    ''' </summary>
    Private Sub btnAddSeq_Click(sender As Object, e As EventArgs)
        MsgBox("Select the first PNG image of your sequence", MsgBoxStyle.Information, "Select PNG")
        myOpenFileDialog.AutoUpgradeEnabled = False
        myOpenFileDialog.ShowHelp = True 'Sets the initial directory
        myOpenFileDialog.InitialDirectory = "C:\"
        myOpenFileDialog.FileName = ""
        myOpenFileDialog.Filter = "PNG Images|*.png"

        ' The form is checked for disposal before a dialog is shown with it as owner.
        If Me Is Nothing Then
            Exit Sub
        End If
        If Me.IsDisposed = True Then
            Exit Sub
        End If

        Dim Result As DialogResult = myOpenFileDialog.ShowDialog(Me)
        If Result = Windows.Forms.DialogResult.OK Then
            Dim sOrigPath As String = myOpenFileDialog.FileName
            Dim myFileInfo As System.IO.FileInfo = Nothing
            Try
                myFileInfo = New System.IO.FileInfo(sOrigPath)
            Catch ex As Exception
                myFileInfo = Nothing
            End Try
            If myFileInfo IsNot Nothing Then
                ' The folder name is the file name up to its first dot. Example: "intro_0001.png"
                ' gives DestDir MediaDir & "PNG_Sequences\intro_0001\".
                Dim FileNameArray() As String = myFileInfo.Name.Split("."c)
                If FileNameArray IsNot Nothing AndAlso FileNameArray.Length > 0 Then
                    Dim PNGSequenceDir As System.IO.DirectoryInfo = Nothing
                    Try
                        PNGSequenceDir = myFileInfo.Directory
                    Catch ex As Exception
                        PNGSequenceDir = Nothing
                    End Try
                    If PNGSequenceDir IsNot Nothing Then
                        Dim DestDir As String = MediaDir & "PNG_Sequences\" & FileNameArray(0) & "\"
                        ' Copying is skipped when the chosen file already sits in DestDir, since
                        ' FullName has no trailing backslash and DestDir does.
                        If PNGSequenceDir.FullName & "\" <> DestDir Then
                            If System.IO.Directory.Exists(DestDir) = False Then
                                Try
                                    System.IO.Directory.CreateDirectory(DestDir)
                                Catch ex As Exception
                                End Try
                            Else
                                Try
                                    System.IO.Directory.GetFiles(DestDir)
                                Catch ex As Exception
                                End Try
                            End If

                            If PNGSequenceDir.FullName <> DestDir Then
                                'Copy SRC PNG Files to Destination
                                CopyDirectory(PNGSequenceDir.FullName, DestDir, True)
                            End If

                        End If

                        ' The flag is set to True and never changed here, so every sequence added
                        ' by this handler gets PNG_Loop = True.
                        Dim PNG_Seq_Loop As Boolean = True

                        'GetDimensions and Position
                        Dim myImage As Image = SafeImageFromFile(DestDir & myFileInfo.Name)
                        If myImage IsNot Nothing Then
                            txtImgWidth.Text = CStr(myImage.Width)
                            txtImgHeight.Text = CStr(myImage.Height)
                            myImage.Dispose()
                            myImage = Nothing
                        End If

                        ' With no elements yet, the array is created with one slot at index 0 and
                        ' the element is placed at Y = 0. The Else branch appends instead and uses
                        ' Y = 10.
                        If myGfxTemplate.GfxElements Is Nothing Then
                            Dim componentLocation As Point
                            componentLocation.X = hsb_Pan.Value
                            componentLocation.Y = 0

                            ReDim myGfxTemplate.GfxElements(0)
                            myGfxTemplate.GfxElements(0) = New clsGFXElement
                            myGfxTemplate.GfxElements(0).GraphicObjParentSize = pnl_Child.Size

                            Dim myImageFile As New FileInfo(DestDir & myFileInfo.Name)
                            Dim xPos As Integer = Me.Location.X + (Me.Width / 2)
                            Dim yPos As Integer = Me.Height / 2
                            Dim myPoint As New Point(xPos, yPos)
                            ' InputBox returns "" when cancelled, so cancelling still adds the
                            ' element, under the default name "PNG0".
                            Dim myObjName As String = InputBox("Enter a name for this field", "New Text Object", myImageFile.Name, myPoint.X, myPoint.Y)
                            If myObjName = "" Then
                                myGfxTemplate.GfxElements(0).GraphicObjName = "PNG0"
                            Else
                                myObjName = CleanString4Paths(myObjName)
                                myGfxTemplate.GfxElements(0).GraphicObjName = myObjName
                            End If

                            If PNG_Seq_Loop = True Then
                                myGfxTemplate.GfxElements(0).PNG_Loop = True
                            Else
                                myGfxTemplate.GfxElements(0).PNG_Loop = False
                            End If

                            If Result = Windows.Forms.DialogResult.OK Or Result = Windows.Forms.DialogResult.Yes Then
                                With myGfxTemplate.GfxElements(0)
                                    .GraphicObjLocation = componentLocation
                                    .GraphicObjType = clsGFXElement.ObjTypes.PNG_Sequence
                                    ' Both properties get the path of the first frame file, not
                                    ' the folder path.
                                    .PNG_Sequence_Directory = DestDir & myFileInfo.Name
                                    .GraphicObjMediaPath = DestDir & myFileInfo.Name
                                End With
                            End If
                        Else
                            Dim componentLocation As Point
                            componentLocation.X = hsb_Pan.Value
                            componentLocation.Y = 10

                            ' Grows the array by one. The new element is the last slot, so with 4
                            ' existing elements myIndex is 4.
                            ReDim Preserve myGfxTemplate.GfxElements(myGfxTemplate.GfxElements.Length)
                            Dim myIndex As Integer = myGfxTemplate.GfxElements.Length - 1
                            myGfxTemplate.GfxElements(myIndex) = New clsGFXElement
                            myGfxTemplate.GfxElements(myIndex).GraphicObjParentSize = pnl_Child.Size

                            Dim myImageFile As New FileInfo(DestDir & myFileInfo.Name)
                            Dim xPos As Integer = Me.Location.X + (Me.Width / 2)
                            Dim yPos As Integer = Me.Height / 2
                            Dim myPoint As New Point(xPos, yPos)
                            Dim myObjName As String = InputBox("Enter a name for this field", "New Text Object", myImageFile.Name, myPoint.X, myPoint.Y)
                            If myObjName = "" Then
                                ' A cancelled or empty name gives "PNG" plus the index, for
                                ' example "PNG4".
                                myGfxTemplate.GfxElements(myIndex).GraphicObjName = "PNG" & CStr(myIndex)
                            Else
                                myObjName = CleanString4Paths(myObjName)
                                myGfxTemplate.GfxElements(myIndex).GraphicObjName = myObjName
                            End If

                            If PNG_Seq_Loop = True Then
                                myGfxTemplate.GfxElements(myIndex).PNG_Loop = True
                            Else
                                myGfxTemplate.GfxElements(myIndex).PNG_Loop = False
                            End If

                            If Result = Windows.Forms.DialogResult.OK Or Result = Windows.Forms.DialogResult.Yes Then
                                With myGfxTemplate.GfxElements(myIndex)
                                    .GraphicObjLocation = componentLocation
                                    .GraphicObjType = clsGFXElement.ObjTypes.PNG_Sequence
                                    .GraphicObjMediaPath = DestDir & myFileInfo.Name
                                    .PNG_Sequence_Directory = DestDir & myFileInfo.Name
                                End With
                            End If
                        End If

                        ' The list and canvas are refreshed in both branches after the element is
                        ' set up.
                        Call ListGFXObjs()
                        Call ReDraw()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies every file of SourcePath into DestPath, then recurses into each subfolder under the
    ''' same name. Files that fail to copy are skipped silently. It throws
    ''' DirectoryNotFoundException when the source folder or the destination's parent folder does
    ''' not exist.
    ''' </summary>
    Private Sub CopyDirectory(ByVal SourcePath As String, ByVal DestPath As String, Optional ByVal Overwrite As Boolean = False)
        Dim SourceDir As System.IO.DirectoryInfo = Nothing
        Try
            SourceDir = New System.IO.DirectoryInfo(SourcePath)
        Catch ex As Exception
            SourceDir = Nothing
        End Try
        ' Failure to build either DirectoryInfo ends the copy quietly, without throwing.
        If SourceDir Is Nothing Then
            Exit Sub
        End If

        Dim DestDir As System.IO.DirectoryInfo = Nothing
        Try
            DestDir = New System.IO.DirectoryInfo(DestPath)
        Catch ex As Exception
            DestDir = Nothing
        End Try
        If DestDir Is Nothing Then
            Exit Sub
        End If

        If SourceDir.Exists Then
            ' Only the parent has to exist, because DestDir itself is created below. Each
            ' recursive call satisfies this for its child, since the parent was created one level
            ' up.
            If Not DestDir.Parent.Exists Then _
                Throw New System.IO.DirectoryNotFoundException _
                    ("Destination directory does not exist: " & _
                        DestDir.Parent.FullName)
            Dim myError As Boolean = False
            If DestDir.Exists = False Then
                Try
                    DestDir.Create()
                Catch ex As Exception
                    myError = True
                End Try
            End If
            ' When DestDir cannot be created, nothing is copied, and the subfolders are not
            ' visited.
            If myError = False Then
                Dim myFileInfo As System.IO.FileInfo = Nothing
                For Each myFileInfo In SourceDir.GetFiles
                    If myFileInfo IsNot Nothing Then
                        ' With Overwrite, existing files are replaced. Without it, a file already
                        ' present is left as is and the source copy is skipped.
                        If Overwrite = True Then
                            Try
                                myFileInfo.CopyTo( _
                                            System.IO.Path.Combine(DestDir.FullName, _
                                                myFileInfo.Name), True)
                            Catch ex As Exception
                            End Try
                        Else
                            If System.IO.File.Exists(System.IO.Path.Combine(DestDir.FullName,
                                                                            myFileInfo.Name)) = False Then
                                Try
                                    myFileInfo.CopyTo( _
                                        System.IO.Path.Combine(DestDir.FullName, _
                                        myFileInfo.Name), False)
                                Catch ex As Exception

                                End Try
                            End If
                        End If
                    End If
                Next

                For Each myDirectoryInfo As DirectoryInfo In SourceDir.GetDirectories
                    ' Passes Overwrite down so the whole tree follows one rule.
                    CopyDirectory(myDirectoryInfo.FullName, System.IO.Path.Combine(DestDir.FullName, myDirectoryInfo.Name), Overwrite)
                Next
            End If
        Else
            Throw New System.IO.DirectoryNotFoundException _
                ("Source directory does not exist: " & _
                    SourceDir.FullName)

        End If
    End Sub

    ''' <summary>
    ''' Opens the color dialog. On OK or Yes it stores the color in the swatch and applies it to the
    ''' selected elements. The canvas is redrawn even when the dialog is cancelled.
    ''' </summary>
    Private Sub picTextColor_Click(sender As Object, e As EventArgs) Handles picTextColor.Click
        If Me Is Nothing Then
            Exit Sub
        End If
        If Me.IsDisposed = True Then
            Exit Sub
        End If
        Dim Result As DialogResult = myColorDialog.ShowDialog(Me)
        If Result = Windows.Forms.DialogResult.OK Or Result = Windows.Forms.DialogResult.Yes Then
            picTextColor.BackColor = myColorDialog.Color
            Call UpdateTextColor1()
        End If
        Call ReDraw()
    End Sub
    Private Sub UpdateTextColor1()
        Dim iCount As Integer
        ' Each selected list index is used as an index into GfxElements, so lstGfxObjs must list
        ' the elements in array order.
        For iCount = 0 To lstGfxObjs.SelectedIndices.Count - 1
            Dim myIndex As Integer = lstGfxObjs.SelectedIndices(iCount)
            ' Only element types that render text are recolored. Other selected elements, such as
            ' images or headshots, keep their color.
            If myGfxTemplate IsNot Nothing AndAlso
                        myGfxTemplate.GfxElements IsNot Nothing AndAlso
                        myGfxTemplate.GfxElements.Length > iCount AndAlso
                        myGfxTemplate.GfxElements(myIndex) IsNot Nothing AndAlso
                        (myGfxTemplate.GfxElements(myIndex).GraphicObjType = clsGFXElement.ObjTypes.DynamicImg Or
                        myGfxTemplate.GfxElements(myIndex).GraphicObjType = clsGFXElement.ObjTypes.RTD1 Or
                        myGfxTemplate.GfxElements(myIndex).GraphicObjType = clsGFXElement.ObjTypes.RTD2 Or
                        myGfxTemplate.GfxElements(myIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or
                        myGfxTemplate.GfxElements(myIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or
                        myGfxTemplate.GfxElements(myIndex).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Or
                        myGfxTemplate.GfxElements(myIndex).GraphicObjType = clsGFXElement.ObjTypes.TextObj Or
                        myGfxTemplate.GfxElements(myIndex).GraphicObjType = clsGFXElement.ObjTypes.WebVariable) Then

                ' The color is stored as a packed ARGB Integer, as returned by ToArgb.
                myGfxTemplate.GfxElements(myIndex).GraphicObjTextColor = picTextColor.BackColor.ToArgb
            End If
        Next iCount
        Call ReDraw()
    End Sub


    ''' <summary>
    ''' Same flow as picTextColor_Click, for the second text color.
    ''' </summary>
    Private Sub picTextColor2_Click(sender As Object, e As EventArgs) Handles picTextColor2.Click
        If Me Is Nothing Then
            Exit Sub
        End If
        If Me.IsDisposed = True Then
            Exit Sub
        End If
        Dim Result As DialogResult = myColorDialog.ShowDialog(Me)
        If Result = Windows.Forms.DialogResult.OK Or Result = Windows.Forms.DialogResult.Yes Then
            picTextColor2.BackColor = myColorDialog.Color
            Call UpdateTextColor2()
        End If
        Call ReDraw()
    End Sub
    ''' <summary>
    ''' Uses the same index mapping and type filter as UpdateTextColor1, but writes
    ''' GraphicObjTextColor2.
    ''' </summary>
    Private Sub UpdateTextColor2()
        Dim iCount As Integer
        For iCount = 0 To lstGfxObjs.SelectedIndices.Count - 1
            Dim myIndex As Integer = lstGfxObjs.SelectedIndices(iCount)
            If myGfxTemplate IsNot Nothing AndAlso
                        myGfxTemplate.GfxElements IsNot Nothing AndAlso
                        myGfxTemplate.GfxElements.Length > iCount AndAlso
                        myGfxTemplate.GfxElements(myIndex) IsNot Nothing AndAlso
                        (myGfxTemplate.GfxElements(myIndex).GraphicObjType = clsGFXElement.ObjTypes.DynamicImg Or
                        myGfxTemplate.GfxElements(myIndex).GraphicObjType = clsGFXElement.ObjTypes.RTD1 Or
                        myGfxTemplate.GfxElements(myIndex).GraphicObjType = clsGFXElement.ObjTypes.RTD2 Or
                        myGfxTemplate.GfxElements(myIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or
                        myGfxTemplate.GfxElements(myIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or
                        myGfxTemplate.GfxElements(myIndex).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Or
                        myGfxTemplate.GfxElements(myIndex).GraphicObjType = clsGFXElement.ObjTypes.TextObj Or
                        myGfxTemplate.GfxElements(myIndex).GraphicObjType = clsGFXElement.ObjTypes.WebVariable) Then

                myGfxTemplate.GfxElements(myIndex).GraphicObjTextColor2 = picTextColor2.BackColor.ToArgb
            End If
        Next iCount
        Call ReDraw()
    End Sub


    ''' <summary>
    ''' Unlike the other text color pickers, this one does not redraw when the dialog is cancelled.
    ''' On OK or Yes the redraw comes from UpdateTextStrokeColor.
    ''' </summary>
    Private Sub picTextStrokeColor_Click(sender As Object, e As EventArgs) Handles picTextStrokeColor.Click
        If Me Is Nothing Then
            Exit Sub
        End If
        If Me.IsDisposed = True Then
            Exit Sub
        End If
        Dim Result As DialogResult = myColorDialog.ShowDialog(Me)
        If Result = Windows.Forms.DialogResult.OK Or Result = Windows.Forms.DialogResult.Yes Then
            picTextStrokeColor.BackColor = myColorDialog.Color
            Call UpdateTextStrokeColor()
        End If
    End Sub
    ''' <summary>
    ''' Uses the same index mapping and type filter as UpdateTextColor1, but writes the stroke
    ''' color.
    ''' </summary>
    Private Sub UpdateTextStrokeColor()
        Dim iCount As Integer
        For iCount = 0 To lstGfxObjs.SelectedIndices.Count - 1
            Dim myIndex As Integer = lstGfxObjs.SelectedIndices(iCount)
            If myGfxTemplate IsNot Nothing AndAlso
                        myGfxTemplate.GfxElements IsNot Nothing AndAlso
                        myGfxTemplate.GfxElements.Length > iCount AndAlso
                        myGfxTemplate.GfxElements(myIndex) IsNot Nothing AndAlso
                        (myGfxTemplate.GfxElements(myIndex).GraphicObjType = clsGFXElement.ObjTypes.DynamicImg Or
                        myGfxTemplate.GfxElements(myIndex).GraphicObjType = clsGFXElement.ObjTypes.RTD1 Or
                        myGfxTemplate.GfxElements(myIndex).GraphicObjType = clsGFXElement.ObjTypes.RTD2 Or
                        myGfxTemplate.GfxElements(myIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or
                        myGfxTemplate.GfxElements(myIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or
                        myGfxTemplate.GfxElements(myIndex).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Or
                        myGfxTemplate.GfxElements(myIndex).GraphicObjType = clsGFXElement.ObjTypes.TextObj Or
                        myGfxTemplate.GfxElements(myIndex).GraphicObjType = clsGFXElement.ObjTypes.WebVariable) Then

                myGfxTemplate.GfxElements(myIndex).GraphicObjTextStrokeColor = picTextStrokeColor.BackColor.ToArgb
            End If
        Next iCount
        Call ReDraw()
    End Sub


    ''' <summary>
    ''' The dialog opens on the current fill color. The chosen color becomes the canvas background,
    ''' and no element is changed.
    ''' </summary>
    Private Sub picTextFillColor_Click(sender As Object, e As EventArgs) Handles picTextFillColor.Click
        If Me Is Nothing Then
            Exit Sub
        End If
        If Me.IsDisposed = True Then
            Exit Sub
        End If
        myColorDialog.Color = picTextFillColor.BackColor
        Dim Result As DialogResult = myColorDialog.ShowDialog(Me)
        If Result = Windows.Forms.DialogResult.OK Or Result = Windows.Forms.DialogResult.Yes Then
            picTextFillColor.BackColor = myColorDialog.Color
            pnl_Child.BackColor = picTextFillColor.BackColor
        End If
    End Sub

    ''' <summary>
    ''' Saves the template as XML in MediaDir\Templates and then updates the media button for
    ''' iButtonTag to play it. Nothing is saved when the template has no elements.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' Zoom goes back to 1 and pending paint messages are processed before
        ' pnl_Child.DisplaySize is read for the saved canvas size.
        ZoomMultiple = 1
        Call ReDraw()
        System.Windows.Forms.Application.DoEvents()
        Dim XMLTempsDir As String = MediaDir & "Templates"
        If Directory.Exists(XMLTempsDir) = False Then
            Try
                Directory.CreateDirectory(XMLTempsDir)
            Catch ex As Exception
            End Try
        End If
        If myGfxTemplate.GfxElements Is Nothing = False Then
            Dim bOverwritingExistingFile As Boolean = False
            ' XMLTempsDir is passed ByRef and comes back as the full file path, or as "" when the
            ' user declines both overwriting and renaming.
            Call DetermineFilePath2Save(XMLTempsDir, bOverwritingExistingFile)
            If String.IsNullOrEmpty(XMLTempsDir) = True Then
                Exit Sub
            End If

            Call CleanIllegalCharacters()

            ' ParentCanvas and BugIntroVideoRectangle are both set to the canvas display size at
            ' zoom 1.
            Dim myTemplate As New clsGFXTemplate
            myTemplate.ParentCanvas = New Rectangle(0, 0, pnl_Child.DisplaySize.Width, pnl_Child.DisplaySize.Height)
            If myGfxTemplate IsNot Nothing Then
                myTemplate.ParentCanvasWallPaper = myGfxTemplate.ParentCanvasWallPaper
            Else
                myTemplate.ParentCanvasWallPaper = ""
            End If
            If myGfxTemplate IsNot Nothing Then
                myTemplate.BugIntroVideo = myGfxTemplate.BugIntroVideo
                myTemplate.BugIntroVideoSampleFrame = myGfxTemplate.BugIntroVideoSampleFrame
                myTemplate.BugIntroVideoLoop = myGfxTemplate.BugIntroVideoLoop
                myTemplate.BugIntroVideoRectangle = New Rectangle(0, 0, pnl_Child.DisplaySize.Width, pnl_Child.DisplaySize.Height)
            End If

            ' Arrays are reference types, so the saved template shares the live element array
            ' rather than a copy.
            myTemplate.GfxElements = myGfxTemplate.GfxElements
            myTemplate.ScalerPreset = txtScalerPreset.Text

            If SerializeXmlData(XMLTempsDir, myTemplate) = False Then
                MsgBox("Error Saving")
                Exit Sub
            Else
                ' The button is updated only when the serialized file exists at the path that was
                ' chosen.
                If File.Exists(XMLTempsDir) = True Then
                    Dim sNewThumb As String = "TEMPLATE"

                    Call WriteThumbnailFile(XMLTempsDir, sNewThumb)
                    Dim myButton As New clsMediaButton

                    'UPDATE MEDIA BUTTON
                    myButton.ButtonItemNumber = iButtonTag
                    ' The RTD subscriptions are copied from the existing button only when
                    ' iButtonTag is a valid index into MediaButtons.
                    If iButtonTag >= 0 AndAlso
                            glob_ButtonPage.MediaButtons IsNot Nothing AndAlso
                            glob_ButtonPage.MediaButtons.Length > iButtonTag Then

                        'reset original RTD subs to current (only the button properties change here)
                        myButton.RTD1_Subscription = glob_ButtonPage.MediaButtons(iButtonTag).RTD1_Subscription
                        myButton.RTD2_Subscription = glob_ButtonPage.MediaButtons(iButtonTag).RTD2_Subscription
                    End If

                    Dim ucMediaBtn1 As New ucMediaBtn
                    ' When the button control for iButtonTag cannot be found, the handler exits
                    ' after the XML is written, without the "Saved" message.
                    If glob_Find_ucMediaButton(ucMediaBtn1, iButtonTag) = True AndAlso
                            ucMediaBtn1 IsNot Nothing Then

                        'UPDATE MEDIA BUTTON
                        myButton.SRC_Type = clsMediaButton.SRCTypes.Template
                        myButton.ThumbnailPath = sNewThumb
                        myButton.VideoDestination = sTargetDisplay
                        myButton.SRC_Path = XMLTempsDir

                        myButton.TransitionName = ucMediaBtn1.TransitionName
                        myButton.TransitionCurve = ucMediaBtn1.TransitionCurve
                        myButton.TransitionDuration = ucMediaBtn1.TransitionDuration
                        If iButtonTag >= 0 AndAlso glob_ButtonPage.MediaButtons IsNot Nothing AndAlso glob_ButtonPage.MediaButtons.Length > iButtonTag Then
                            myButton.ButtonGUID = glob_ButtonPage.MediaButtons(iButtonTag).ButtonGUID
                        End If
                        myButton.ShowOnBackgroundLayer = ucMediaBtn1.ShowBug
                    Else
                        Exit Sub
                    End If
                    ' A new GUID is made when the button had none, or when the user chose a new
                    ' name in DetermineFilePath2Save, which is the only place that sets this flag.
                    If myButton.ButtonGUID = "" Or
                            bOverwritingExistingFile = True Then
                        myButton.ButtonGUID = System.Guid.NewGuid.ToString
                    End If
                    ' The rebuilt button is registered, then only the current tab of frmUI is
                    ' refreshed to show it.
                    Call glob_ButtonAvailable(myButton, True)

                    frmUI.RefreshCurrentTabOnly()

                    myButton = Nothing

                End If

                MsgBox("Saved")
            End If

        End If
    End Sub
    ''' <summary>
    ''' Turns the Templates folder path in myXML2Save into the full file path for myTemplateName. If
    ''' that file exists, the user must confirm overwriting or enter a new name. Declining both, or
    ''' entering a blank name, leaves myXML2Save as "".
    ''' </summary>
    Private Sub DetermineFilePath2Save(ByRef myXML2Save As String, ByRef bOverwritingExistingFile As Boolean)
        ' The existence check covers myTemplateName as given and, when it has no extension, the
        ' ".tmp" file it is saved as. "Score" is saved as Templates\Score.tmp.
        If File.Exists(myXML2Save & "\" & myTemplateName) = True OrElse
                (Path.GetExtension(myTemplateName) = "" AndAlso File.Exists(myXML2Save & "\" & myTemplateName & ".tmp") = True) Then
            'Check for overWrite
            Dim Result As MsgBoxResult = MsgBox("File Exisits. Overwrite File?", MsgBoxStyle.YesNo, "File Exists")
            ' "No" to overwriting leads to the rename prompt. Any other answer keeps the current
            ' name and overwrites.
            If Result = MsgBoxResult.No Then
                Result = MsgBox("Would you like to Create a NEW name?", MsgBoxStyle.YesNo, "Rename?")
                If Result = MsgBoxResult.Ok Or Result = MsgBoxResult.Yes Then
                    Dim xPos As Integer = Me.Location.X + (Me.Width / 2)
                    Dim yPos As Integer = Me.Height / 2
                    Dim myPoint As New Point(xPos, yPos)
                    Dim myTemplateName1 As String = InputBox("Enter a new name for this Template", "New File Name", "", myPoint.X, myPoint.Y)
                    ' A new name is cleaned for path use and also replaces myTemplateName. The
                    ' flag is set so the caller issues a new button GUID.
                    If myTemplateName1 <> "" Then
                        myTemplateName = CleanString4Paths(myTemplateName1)
                        myXML2Save = myXML2Save & "\" & myTemplateName
                        bOverwritingExistingFile = True
                    Else
                        myXML2Save = ""
                        Exit Sub
                    End If
                Else
                    myXML2Save = ""
                    Exit Sub
                End If
            Else
                myXML2Save = myXML2Save & "\" & myTemplateName
            End If
        Else
            myXML2Save = myXML2Save & "\" & myTemplateName
        End If
        Dim myFileInfo2 As New FileInfo(myXML2Save)
        ' A name without an extension gets ".tmp". A name such as "Score.xml" keeps its own
        ' extension.
        If myFileInfo2.Extension = "" Then
            myXML2Save = myXML2Save & ".tmp"
            Dim myFileInfo3 As New FileInfo(myXML2Save)
        End If
    End Sub

End Class
