' Handles the template editor's commands for adding picture, player-headshot and PNG-sequence
' elements to myGfxTemplate.GfxElements, and for applying colours from colour-picker boxes to the
' selected list entries. Each add path finds or copies its media under MediaDir, grows the
' GfxElements array by one slot with ReDim Preserve (or reuses a slot on replace), and fills in
' the new clsGFXElement's name, size, location and type. Each add then calls ListGFXObjs followed
' by ReDraw so the list and canvas follow the changed array. The colour handlers share
' myColorDialog; the chosen colour is first stored as the picture box's BackColor, and the Update
' routines read it from there and write it as an ARGB integer into each selected text-capable
' element. CopyDirectory is a recursive helper used by the sequence path.
Imports System.IO
Imports System.Drawing.Graphics
Imports System.Drawing.Drawing2D

Partial Public Class frmTemplate
    Inherits System.Windows.Forms.Form

    'EXPERIMENTAL GRAPHICS CODE
#Region "ADD OBJ OPTIONS"

    ''' <summary>
    ''' Adds one still or .apng image. The file is copied into MediaDir\Templates\ unless it is
    ''' already there, then test-loaded to read its pixel size. It then either replaces the media of
    ''' a selected image-type element or becomes a new element appended at the end of GfxElements. A
    ''' copy failure, size mismatch or unreadable image exits before the array is touched.
    ''' </summary>
    Private Sub btnAddPic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddPic.Click
        Dim ImgPath As String
        Dim ScaleX As Double
        Dim ScaleY As Double

        ' The dialog is reset on each use because myOpenFileDialog is also used by the sequence
        ' path, which sets a different filter.
        myOpenFileDialog.AutoUpgradeEnabled = False
        myOpenFileDialog.ShowHelp = True
        myOpenFileDialog.InitialDirectory = "C:\"
        myOpenFileDialog.FileName = ""
        myOpenFileDialog.Filter = "Image Files|*.bmp;*.jpg;*.png;*.apng"
        myOpenFileDialog.RestoreDirectory = True


        If Me Is Nothing Or Me.IsDisposed = True Then Exit Sub

        Dim userclicked As DialogResult = myOpenFileDialog.ShowDialog(Me)

        If userclicked = Windows.Forms.DialogResult.OK = False Or _
             userclicked = Windows.Forms.DialogResult.Yes = True Then Exit Sub

        Dim fname As String = myOpenFileDialog.FileName
        ' A name beginning with "._" ends the add without any message.
        If fname IsNot Nothing AndAlso fname.StartsWith("._") Then Return

        Dim f As New FileInfo(fname)
        ' All added pictures share one flat folder, so two sources with the same file name map to
        ' the same ImgPath, and the copy then raises the overwrite question.
        Dim sDirectory As String = MediaDir & "Templates\"

        '###########################
        'COPY SOURCE FILE TO GLOB MEDIA DIRECTORY
        If Directory.Exists(sDirectory) = False Then Directory.CreateDirectory(sDirectory)
        ImgPath = sDirectory & f.Name
        Dim localImg As FileInfo = New FileInfo(ImgPath)
        ' When the user picked the file that already sits in the Templates folder, no copy is made
        ' and that file is used as is.
        If fname <> ImgPath Then
            ' AllDialogs shows the Windows copy progress and overwrite-confirmation dialogs. Any
            ' exception, including the user cancelling an overwrite, is logged and ends the add
            ' before any element is created or changed.
            Dim ub As FileIO.UIOption = FileIO.UIOption.AllDialogs
            Try
                My.Computer.FileSystem.CopyFile(fname, ImgPath, ub)
                ' f describes the source and localImg describes ImgPath, so this compares the
                ' source length with the copy's; a mismatch shows an error and abandons the add.
                If f.Length <> localImg.Length Then
                    If Me Is Nothing Or Me.IsDisposed = True Then Exit Sub

                    Dim msg As New diaMsgBox("Source file and copy are different sizes.", "Copy Error", True, True, False, True, False, 1)
                    msg.ShowDialog(Me)
                    If msg IsNot Nothing Then msg.Dispose()
                    Exit Sub
                End If
            Catch ex As Exception
                If ex.Message IsNot Nothing Then LOG.AddMSG("frmTemplate->AddImage " & ex.Message, True)
                Exit Sub
            End Try
            ub = Nothing
        End If
        '###########################

        Dim drawimg As Image = Nothing
        Try
            ' Image.FromFile keeps the file open until the image is disposed, which is why drawimg
            ' is disposed at the end of this method once its width and height have been used.
            drawimg = Image.FromFile(ImgPath)
        Catch ex As Exception
            If Me IsNot Nothing And Me.IsDisposed = False Then
                Dim msg As New diaMsgBox("Selected image is corrupt", "Error drawing image", True, True, False, True, False, 1)
                msg.ShowDialog(Me)
                If msg IsNot Nothing Then msg.Dispose()
                drawimg = Nothing
            End If
        End Try
        ' Reached with Nothing when loading failed; nothing has been added to the template, though
        ' a copied file stays in the Templates folder.
        If drawimg Is Nothing Then Exit Sub

        ' The ratios compare the image with the panel size. For example, a 3840x1080 image on a
        ' 1920x1080 panel gives ScaleX 2.0 and triggers the warning below, which is advisory only
        ' and does not stop the add.
        ScaleX = (CDbl(drawimg.Width) / CDbl(pnl_Child.Size.Width))
        ScaleY = (CDbl(drawimg.Height) / CDbl(pnl_Child.Size.Height))



        ' Width triggers the warning at exactly double the panel size, height only above double.
        If ScaleX >= 2 Or ScaleY > 2 Then
            If Me Is Nothing Or Me.IsDisposed = True Then Exit Sub
            Dim msg As New diaMsgBox("NOTE:" & vbCrLf & "Images should as close to their intended size as possible." & vbCrLf & _
                                     "Using images which are larger than required can affect performance.", _
                                     "Image size warning", True, True, False, True, False, 1)
            msg.ShowDialog(Me)
            If msg IsNot Nothing Then msg.Dispose()
        End If


        'determine to ask for a REPLACE or NEW request
        Dim IsReplaceItem As Boolean = False
        Dim objIdx As Integer
        If myGfxTemplate.GfxElements Is Nothing Then
            objIdx = 0
        Else
            ' A replace is offered only when the list selection is past index 1 and the element at
            ' that same index in GfxElements is an Animated_GIF, DynamicImg or ImageObj; list
            ' positions are used directly as array indices. Every other case sets objIdx to
            ' Length, the first slot past the end.
            If Me.lstGfxObjs.SelectedIndex > 1 Then
                If myGfxTemplate.GfxElements(Me.lstGfxObjs.SelectedIndex) IsNot Nothing Then

                    If myGfxTemplate.GfxElements(Me.lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF Or _
                       myGfxTemplate.GfxElements(Me.lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.DynamicImg Or _
                       myGfxTemplate.GfxElements(Me.lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.ImageObj Then

                        ' The prompt appears only when at least two list items lie at or after the
                        ' selected one. For example, with 6 items and index 4 selected, 6-4=2 and
                        ' the prompt is shown, while index 5 gives 1 and appends instead.
                        If Me.lstGfxObjs.Items.Count - Me.lstGfxObjs.SelectedIndex >= 2 Then
                            Dim msg As New diaMsgBox("Replace selected Item?", "Replace Selected", True, True, False, False, False, 1)
                            Dim cancelres As DialogResult = msg.ShowDialog(Me)
                            If (cancelres = Windows.Forms.DialogResult.OK Or cancelres = Windows.Forms.DialogResult.Yes) Then
                                objIdx = Me.lstGfxObjs.SelectedIndex
                                IsReplaceItem = True
                            Else
                                ' Declining the prompt appends the picture as a new element rather
                                ' than cancelling the add.
                                objIdx = myGfxTemplate.GfxElements.Length
                            End If
                        Else
                            objIdx = myGfxTemplate.GfxElements.Length
                        End If

                    Else
                        objIdx = myGfxTemplate.GfxElements.Length
                    End If
                Else
                    objIdx = myGfxTemplate.GfxElements.Length
                End If
            Else
                objIdx = myGfxTemplate.GfxElements.Length
            End If
        End If

        ' A replace keeps the element's rectangle and location; only the media path changes, and
        ' the old ScaledBMP is disposed and cleared.
        If IsReplaceItem = True Then
            myGfxTemplate.GfxElements(objIdx).GraphicObjMediaPath = ImgPath

            myGfxTemplate.GfxElements(objIdx).ScaledBMP.Dispose()
            myGfxTemplate.GfxElements(objIdx).ScaledBMP = Nothing

            myGfxTemplate.GfxElements(objIdx).GraphicObjRectangle = New Rectangle(myGfxTemplate.GfxElements(objIdx).GraphicObjRectangle.X, _
                                                                                  myGfxTemplate.GfxElements(objIdx).GraphicObjRectangle.Y, _
                                                                                  myGfxTemplate.GfxElements(objIdx).GraphicObjRectangle.Width, _
                                                                                  myGfxTemplate.GfxElements(objIdx).GraphicObjRectangle.Height)
        Else
            ' The upper bound objIdx equals the old Length, or 0 for an empty template, so the
            ' array grows by exactly one slot and existing elements are kept.
            ReDim Preserve myGfxTemplate.GfxElements(objIdx)
            myGfxTemplate.GfxElements(objIdx) = New clsGFXElement
            myGfxTemplate.GfxElements(objIdx).GraphicObjParentSize = Me.pnl_Child.Size
            ' A new element starts at the image's native pixel size, with the panel size recorded
            ' in GraphicObjParentSize.
            myGfxTemplate.GfxElements(objIdx).GraphicObjRectangle = New Rectangle(0, 0, drawimg.Width, drawimg.Height)
        End If
        Dim fi As FileInfo = New FileInfo(ImgPath)
        ' The InputBox is placed half the form width right of the form's left edge and at half the
        ' form height; the Y value does not include the form's top position.
        Dim iInputBoxXcoord As Integer = CInt(Me.Location.X + CDbl(Me.Width / 2))
        Dim iInputBoxYcoord As Integer = CInt(Me.Height / 2)
        Dim newPoint As New Point(iInputBoxXcoord, iInputBoxYcoord)
        Dim sName As String = InputBox("Enter a name for this field", "New Image Object", fi.Name, newPoint.X, newPoint.Y)

        ' An empty reply, which InputBox also returns on Cancel, names the element Pic plus its
        ' index, for example Pic3; otherwise the typed name goes through CleanString4Paths.
        If sName = "" Then
            myGfxTemplate.GfxElements(objIdx).GraphicObjName = "Pic" & objIdx.ToString
        Else
            sName = CleanString4Paths(sName)
            myGfxTemplate.GfxElements(objIdx).GraphicObjName = sName
        End If

        ' Works out a horizontal drop point, in unzoomed template units, at the centre of the part
        ' of pnl_Child visible inside gbox_parent; Y is always 0.
        Dim newloc As Point = Nothing
        Dim pctrLeft As Integer = pnl_Child.Location.X
        Dim pctrRight As Integer = (pnl_Child.Width + pnl_Child.Location.X)
        newloc.Y = 0
        Dim iXoffset As Integer = 0
        ' A left edge at or below zero means the panel is scrolled or wider than its container.
        ' Example: left -400, width 3000 and gbox_parent width 1000 give right 2600 > 1000, so
        ' offset = 500 + 400 = 900 panel pixels, and at ZoomPercent 50 newloc.X = 900 / 0.5 =
        ' 1800.
        If pctrLeft <= 0 Then
            If pctrRight > gbox_parent.Width Then
                iXoffset = CInt((gbox_parent.Width / 2) + (pctrLeft * -1))
            Else
                iXoffset = CInt((pctrRight / 2) + (pctrLeft * -1))
            End If
            newloc.X = CInt(iXoffset / (pnl_Child.ZoomPercent / 100.0))
        Else
            ' When the panel starts right of zero, the drop point is half the panel's unzoomed
            ' width; for example, width 960 at 50 percent gives 1920, then 960.
            pctrRight = CInt(pnl_Child.Width / (pnl_Child.ZoomPercent / 100.0))
            iXoffset = CInt(pctrRight / 2)
            newloc.X = iXoffset
        End If

        ' Replaced items keep their existing location; only new items take newloc.
        If IsReplaceItem = True Then
            myGfxTemplate.GfxElements(objIdx).GraphicObjLocation = myGfxTemplate.GfxElements(objIdx).GraphicObjLocation
        Else
            myGfxTemplate.GfxElements(objIdx).GraphicObjLocation = newloc
        End If

        With myGfxTemplate.GfxElements(objIdx)
            .ShowAntiAlias = False
            .GraphicObjMediaPath = ImgPath
        End With
        ' The type follows the local file's extension: .apng becomes Animated_GIF, started
        ' automatically and played once, and every other accepted extension becomes ImageObj. This
        ' also runs for replaced items, so replacing with a file of the other kind changes the
        ' element's type.
        If localImg.Extension.ToLower = ".apng" Then
            myGfxTemplate.GfxElements(objIdx).GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF
            myGfxTemplate.GfxElements(objIdx).Gif_Animatior.AutoStart = True
            myGfxTemplate.GfxElements(objIdx).Gif_Animatior.LoopGif = False
            myGfxTemplate.GfxElements(objIdx).Gif_Animatior.BlockChildernUntilFinished = False
        Else
            myGfxTemplate.GfxElements(objIdx).GraphicObjType = clsGFXElement.ObjTypes.ImageObj
        End If

        SelectedObjIndex = -1


        drawimg.Dispose()
        drawimg = Nothing
        ListGFXObjs()
        ReDraw()
    End Sub

    ''' <summary>
    ''' Makes sure the home headshot folder exists before the home-team placeholder is added.
    ''' </summary>
    Private Sub btnAddStatCrewPlayerHeadshot_HOME_Click(sender As Object, e As EventArgs) Handles btnAddStatCrewPlayerHeadshot_HOME.Click
        If Directory.Exists(MediaDir & "headshots\home\") = False Then
            Directory.CreateDirectory(MediaDir & "headshots\home\")
        End If
        AddStatCrewPlayerHeadShot(True)
    End Sub

    Private Sub btnAddStatCrewPlayerHeadshot_GUEST_Click(sender As Object, e As EventArgs) Handles btnAddStatCrewPlayerHeadshot_GUEST.Click
        ' The existence test has no trailing separator while the create call has one; both name
        ' the same directory.
        If Directory.Exists(MediaDir & "headshots\visitor") = False Then
            Directory.CreateDirectory(MediaDir & "headshots\visitor\")
        End If
        AddStatCrewPlayerHeadShot(False)
    End Sub
    ''' <summary>
    ''' Appends a fixed 256x256 headshot placeholder named HomePlayerHeadshot or
    ''' VisitorPlayerHeadshot, placed at the horizontal scroll value hsb_Pan.Value on the top edge.
    ''' No file is chosen and no media path is set, so the element is told apart only by its
    ''' GraphicObjType. Unlike the picture path, it records pnl_Child.DisplaySize as the parent size
    ''' and asks for no name, so adding two gives two elements with the same name.
    ''' </summary>
    Private Sub AddStatCrewPlayerHeadShot(IsItHomeTeam As Boolean)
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

        Dim NewLocPoint As Point = New Point
        NewLocPoint.X = Me.hsb_Pan.Value
        NewLocPoint.Y = 0

        ' The index is Length, or 0 when the array is Nothing, so exactly one slot is added at the
        ' end.
        ReDim Preserve myGfxTemplate.GfxElements(iGfxElementIndex)

        myGfxTemplate.GfxElements(iGfxElementIndex) = New clsGFXElement
        myGfxTemplate.GfxElements(iGfxElementIndex).GraphicObjParentSize = Me.pnl_Child.DisplaySize
        myGfxTemplate.GfxElements(iGfxElementIndex).GraphicObjRectangle = New Rectangle(0, 0, 256, 256)
        myGfxTemplate.GfxElements(iGfxElementIndex).GraphicObjName = sObjName

        myGfxTemplate.GfxElements(iGfxElementIndex).GraphicObjLocation = NewLocPoint
        If IsItHomeTeam = True Then
            myGfxTemplate.GfxElements(iGfxElementIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrew_Headshot_Home
        Else
            myGfxTemplate.GfxElements(iGfxElementIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrew_Headshot_Guest
        End If

        ListGFXObjs()
        ReDraw()
    End Sub




    ''' <summary>
    ''' Adds a PNG sequence from the first frame the user picks. The whole folder holding that frame
    ''' is copied into MediaDir\PNG_Sequences\ under a folder named after the frame, unless it is
    ''' already there. The frame's size is then shown in txtImgWidth and txtImgHeight, and one
    ''' PNG_Sequence element is appended with looping on.
    ''' </summary>
    Private Sub btnAddSeq_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        MsgBox("Select the first PNG image of your sequence", MsgBoxStyle.Information, "Select PNG")
        myOpenFileDialog.AutoUpgradeEnabled = False
        myOpenFileDialog.ShowHelp = True
        myOpenFileDialog.InitialDirectory = "C:\"
        myOpenFileDialog.FileName = ""

        myOpenFileDialog.Filter = "PNG Images|*.png"
        If Me Is Nothing Or Me.IsDisposed = True Then Exit Sub
        Dim userclicked As DialogResult = myOpenFileDialog.ShowDialog(Me)
        If userclicked <> Windows.Forms.DialogResult.OK Then Exit Sub

        Dim sDirectory As String
        Dim loopseq As Boolean

        Dim fname As String = myOpenFileDialog.FileName
        Dim fObj As New FileInfo(fname)
        Dim newdirname As String = fObj.Name
        Dim fDir As DirectoryInfo = fObj.Directory
        ' The target folder takes the frame's file name up to the first dot; for example,
        ' intro_0001.png gives PNG_Sequences\intro_0001\, so each distinct first-frame name gets
        ' its own folder.
        sDirectory = MediaDir & "PNG_Sequences\" & newdirname.Split(".")(0) & "\"
        ' DirectoryInfo.FullName has no trailing separator, so one is added before comparing with
        ' sDirectory; when they match, the frames are already in place and nothing is copied.
        If fDir.FullName & "\" <> sDirectory Then
            'CREATE THE SEQ DIRECTORY IF NOT ALREADY IN PROJECT MEDIADIR
            'If directory is outer media project sequence folder - then copy this png image
            ' to the png sequnce directory and pass that message to the template as the mediapath
            If Directory.Exists(sDirectory) = False Then
                Directory.CreateDirectory(sDirectory)
            Else
                Dim directoryFiles() As String = Nothing
                directoryFiles = Directory.GetFiles(sDirectory)
            End If
            If fDir.FullName <> sDirectory Then
                ' Overwrite is True, so frames already in the target folder are replaced, and
                ' sub-folders of the source are copied as well.
                CopyDirectory(fDir.FullName, sDirectory, True)
            End If
        End If

        ' Looping is always on here, and both branches below copy this value into PNG_Loop.
        loopseq = True

        ' The chosen frame is loaded from its copied location only to read its size, then disposed
        ' at once so the file is not held open. A copy or load failure at this point is not
        ' caught.
        Dim drawingimg As Image = Image.FromFile(sDirectory & fObj.Name)
        txtImgWidth.Text = drawingimg.Width
        txtImgHeight.Text = drawingimg.Height
        drawingimg.Dispose()
        drawingimg = Nothing

        ' Both branches do the same work. The first creates a one-element array when the template
        ' is empty, and the second grows an existing array by one. They differ only in the default
        ' name's index and in the Y location, 0 versus 10.
        If myGfxTemplate.GfxElements Is Nothing Then
            'ADD FIRST OBJECT - THIS WILL BE THE FIRST TEMPLATE GFX OBJECT
            'GET THE NAME OF THIS GFX ITEM
            Dim NewLocPoint As Point = New Point
            NewLocPoint.X = Me.hsb_Pan.Value
            NewLocPoint.Y = 0
            ReDim myGfxTemplate.GfxElements(0)
            myGfxTemplate.GfxElements(0) = New clsGFXElement
            myGfxTemplate.GfxElements(0).GraphicObjParentSize = pnl_Child.Size
            Dim fi As FileInfo = New FileInfo(sDirectory & fObj.Name)
            Dim iInputBoxXcoord As Integer = CInt(Me.Location.X + CDbl(Me.Width / 2))
            Dim iInputBoxYcoord As Integer = CInt(Me.Height / 2)

            Dim newPoint As New Point(iInputBoxXcoord, iInputBoxYcoord)
            Dim sName As String = InputBox("Enter a name for this field", "New Text Object", fi.Name, newPoint.X, newPoint.Y)

            ' An empty reply names the element PNG followed by its index, for example PNG0 for the
            ' first element.
            If sName = "" Then
                myGfxTemplate.GfxElements(0).GraphicObjName = "PNG0"
            Else
                sName = CleanString4Paths(sName)
                myGfxTemplate.GfxElements(0).GraphicObjName = sName
            End If

            If loopseq = True Then
                myGfxTemplate.GfxElements(0).PNG_Loop = True
            Else
                myGfxTemplate.GfxElements(0).PNG_Loop = False
            End If
            ' userclicked can only be OK here, since every other result exited right after the
            ' dialog, so this block always runs.
            If userclicked = Windows.Forms.DialogResult.OK Or userclicked = Windows.Forms.DialogResult.Yes = True Then
                With myGfxTemplate.GfxElements(0)
                    .GraphicObjLocation = NewLocPoint
                    .GraphicObjType = clsGFXElement.ObjTypes.PNG_Sequence
                    ' PNG_Sequence_Directory receives the first frame's full file path, the same
                    ' value as GraphicObjMediaPath, not the folder alone.
                    .PNG_Sequence_Directory = sDirectory & fObj.Name
                    .GraphicObjMediaPath = sDirectory & fObj.Name
                End With
            End If
        Else
            Dim NewLocPoint As Point = New Point
            NewLocPoint.X = Me.hsb_Pan.Value
            NewLocPoint.Y = 10
            ' The new upper bound equals the old Length, so the array gains one slot and
            ' NewObjectIndex is its last index.
            ReDim Preserve myGfxTemplate.GfxElements(myGfxTemplate.GfxElements.Length)

            Dim NewObjectIndex As Integer = myGfxTemplate.GfxElements.Length - 1
            myGfxTemplate.GfxElements(NewObjectIndex) = New clsGFXElement()
            myGfxTemplate.GfxElements(NewObjectIndex).GraphicObjParentSize = pnl_Child.Size
            Dim fi As FileInfo = New FileInfo(sDirectory & fObj.Name)
            Dim iInputBoxXcoord As Integer = CInt(Me.Location.X + CDbl(Me.Width / 2))
            Dim iInputBoxYcoord As Integer = CInt(Me.Height / 2)

            Dim newPoint As New Point(iInputBoxXcoord, iInputBoxYcoord)
            Dim sName As String = InputBox("Enter a name for this field", "New Text Object", fi.Name, newPoint.X, newPoint.Y)

            If sName = "" Then
                myGfxTemplate.GfxElements(NewObjectIndex).GraphicObjName = "PNG" & NewObjectIndex
            Else
                sName = CleanString4Paths(sName)
                myGfxTemplate.GfxElements(NewObjectIndex).GraphicObjName = sName
            End If

            If loopseq = True Then
                myGfxTemplate.GfxElements(NewObjectIndex).PNG_Loop = True
            Else
                myGfxTemplate.GfxElements(NewObjectIndex).PNG_Loop = False
            End If
            If userclicked = Windows.Forms.DialogResult.OK Or userclicked = Windows.Forms.DialogResult.Yes = True Then
                With myGfxTemplate.GfxElements(NewObjectIndex)
                    .GraphicObjLocation = NewLocPoint
                    .GraphicObjType = clsGFXElement.ObjTypes.PNG_Sequence
                    .GraphicObjMediaPath = sDirectory & fObj.Name
                    .PNG_Sequence_Directory = sDirectory & fObj.Name
                End With
            End If
        End If


        ListGFXObjs()
        ReDraw()
    End Sub

    ''' <summary>
    ''' Recursively copies every file and sub-folder of SourcePath into DestPath, creating DestPath
    ''' when needed. The destination's parent must already exist, and a missing source throws
    ''' DirectoryNotFoundException. With Overwrite False, files already present in the destination
    ''' are left as they are rather than raising an error.
    ''' </summary>
    Private Sub CopyDirectory(ByVal SourcePath As String, ByVal DestPath As String, _
                          Optional ByVal Overwrite As Boolean = False)

        Dim SourceDir As DirectoryInfo = New DirectoryInfo(SourcePath)
        Dim DestDir As DirectoryInfo = New DirectoryInfo(DestPath)

        ' the source directory must exist, otherwise throw an exception
        If SourceDir.Exists Then
            ' if destination SubDir's parent SubDir does not exist throw an exception
            If Not DestDir.Parent.Exists Then
                Throw New DirectoryNotFoundException _
                    ("Destination directory does not exist: " _
                         + DestDir.Parent.FullName)
            End If

            If Not DestDir.Exists Then
                DestDir.Create()
            End If

            ' copy all the files into the new destination
            For Each file As FileInfo In SourceDir.GetFiles()
                If Overwrite Then
                    file.CopyTo(System.IO.Path.Combine(DestDir.FullName, file.Name), True)
                Else
                    If Not System.IO.File.Exists(System.IO.Path.Combine(DestDir.FullName, file.Name)) Then
                        file.CopyTo(System.IO.Path.Combine(DestDir.FullName, file.Name), False)
                    End If
                End If
            Next

            ' copy all the sub-directories by recursively calling this same routine
            For Each SubDir As DirectoryInfo In SourceDir.GetDirectories()
                ' Each sub-folder keeps its name under the destination; the recursive call's
                ' parent check passes because DestDir was created above.
                CopyDirectory(SubDir.FullName, System.IO.Path.Combine(DestDir.FullName, SubDir.Name), _
                            Overwrite)
            Next
        Else
            Throw New DirectoryNotFoundException( _
                "Source directory does not exist: " + SourceDir.FullName)
        End If
    End Sub

#End Region


#Region "PNL CONTENT - MENU OPTS UPDATE"

    ''' <summary>
    ''' Shows the shared colour dialog and, on OK or Yes, stores the colour on the picture box and
    ''' applies it to the selected elements; the canvas is redrawn even when the dialog is
    ''' cancelled.
    ''' </summary>
    Private Sub picTextColor_Click(sender As Object, e As EventArgs) Handles picTextColor.Click
        If Me Is Nothing Or Me.IsDisposed = True Then Exit Sub
        Dim userclicked As DialogResult = myColorDialog.ShowDialog(Me)
        If userclicked = Windows.Forms.DialogResult.OK Or userclicked = Windows.Forms.DialogResult.Yes Then
            picTextColor.BackColor = myColorDialog.Color
            UpdateTextColor1()
        End If
        ReDraw()
    End Sub

    ''' <summary>
    ''' Writes picTextColor's colour as an ARGB integer into GraphicObjTextColor for each selected
    ''' list entry, using the list index directly as the GfxElements index. Only the eight types
    ''' listed below receive it; other selected elements are skipped without notice.
    ''' </summary>
    Private Sub UpdateTextColor1()
        For iSel As Integer = 0 To lstGfxObjs.SelectedIndices.Count - 1
            Dim sItem As Integer = lstGfxObjs.SelectedIndices(iSel)
            If myGfxTemplate IsNot Nothing AndAlso _
                myGfxTemplate.GfxElements IsNot Nothing AndAlso _
                myGfxTemplate.GfxElements.Length > iSel AndAlso _
                myGfxTemplate.GfxElements(sItem) IsNot Nothing Then

                'NON-TEXT OBJECTS DO NOT HAVE A TEXT COLOR PROPERTY

                If myGfxTemplate.GfxElements(sItem).GraphicObjType = clsGFXElement.ObjTypes.DynamicImg Or _
                myGfxTemplate.GfxElements(sItem).GraphicObjType = clsGFXElement.ObjTypes.RTD1 Or _
                myGfxTemplate.GfxElements(sItem).GraphicObjType = clsGFXElement.ObjTypes.RTD2 Or _
                myGfxTemplate.GfxElements(sItem).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or _
                myGfxTemplate.GfxElements(sItem).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or _
                myGfxTemplate.GfxElements(sItem).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Or _
                myGfxTemplate.GfxElements(sItem).GraphicObjType = clsGFXElement.ObjTypes.TextObj Or _
                myGfxTemplate.GfxElements(sItem).GraphicObjType = clsGFXElement.ObjTypes.WebVariable Then

                    myGfxTemplate.GfxElements(sItem).GraphicObjTextColor = picTextColor.BackColor.ToArgb
                End If
            End If
        Next
        ' ReDraw runs here and again in the click handler that called this method.
        ReDraw()
    End Sub

    ''' <summary>
    ''' Same flow as the first text colour box, feeding the second text colour.
    ''' </summary>
    Private Sub picTextColor2_Click(sender As Object, e As EventArgs) Handles picTextColor2.Click
        If Me Is Nothing Or Me.IsDisposed = True Then Exit Sub
        Dim userclicked As DialogResult = myColorDialog.ShowDialog(Me)
        If userclicked = Windows.Forms.DialogResult.OK Or userclicked = Windows.Forms.DialogResult.Yes Then
            picTextColor2.BackColor = myColorDialog.Color
            UpdateTextColor2()
        End If
        ReDraw()
    End Sub

    ''' <summary>
    ''' Same selection walk and type filter as UpdateTextColor1, writing picTextColor2's colour into
    ''' GraphicObjTextColor2.
    ''' </summary>
    Private Sub UpdateTextColor2()
        For iSel As Integer = 0 To lstGfxObjs.SelectedIndices.Count - 1
            Dim sItem As Integer = lstGfxObjs.SelectedIndices(iSel)
            If myGfxTemplate IsNot Nothing AndAlso _
                myGfxTemplate.GfxElements IsNot Nothing AndAlso _
                myGfxTemplate.GfxElements.Length > iSel AndAlso _
                myGfxTemplate.GfxElements(sItem) IsNot Nothing Then

                'NON-TEXT OBJECTS DO NOT HAVE A TEXT COLOR PROPERTY
                If myGfxTemplate.GfxElements(sItem).GraphicObjType = clsGFXElement.ObjTypes.DynamicImg Or _
                myGfxTemplate.GfxElements(sItem).GraphicObjType = clsGFXElement.ObjTypes.RTD1 Or _
                myGfxTemplate.GfxElements(sItem).GraphicObjType = clsGFXElement.ObjTypes.RTD2 Or _
                myGfxTemplate.GfxElements(sItem).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or _
                myGfxTemplate.GfxElements(sItem).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or _
                myGfxTemplate.GfxElements(sItem).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Or _
                myGfxTemplate.GfxElements(sItem).GraphicObjType = clsGFXElement.ObjTypes.TextObj Or _
                myGfxTemplate.GfxElements(sItem).GraphicObjType = clsGFXElement.ObjTypes.WebVariable Then

                    myGfxTemplate.GfxElements(sItem).GraphicObjTextColor2 = picTextColor2.BackColor.ToArgb
                End If
            End If
        Next
        ReDraw()
    End Sub

    ''' <summary>
    ''' Unlike the two text colour handlers, this one does not redraw itself; UpdateTextStrokeColor
    ''' redraws after writing, so a cancelled dialog leaves the canvas as it is.
    ''' </summary>
    Private Sub picTextStrokeColor_Click(sender As Object, e As EventArgs) Handles picTextStrokeColor.Click
        If Me Is Nothing Or Me.IsDisposed = True Then Exit Sub
        Dim userclicked As DialogResult = myColorDialog.ShowDialog(Me)
        If userclicked = Windows.Forms.DialogResult.OK Or userclicked = Windows.Forms.DialogResult.Yes Then
            picTextStrokeColor.BackColor = myColorDialog.Color
            UpdateTextStrokeColor()
        End If
    End Sub

    ''' <summary>
    ''' Writes the stroke colour into GraphicObjTextStrokeColor for selected elements, using the
    ''' same type list as the text colour routines.
    ''' </summary>
    Private Sub UpdateTextStrokeColor()
        For iSel As Integer = 0 To lstGfxObjs.SelectedIndices.Count - 1
            Dim sItem As Integer = lstGfxObjs.SelectedIndices(iSel)
            If myGfxTemplate IsNot Nothing AndAlso _
                myGfxTemplate.GfxElements IsNot Nothing AndAlso _
                myGfxTemplate.GfxElements.Length > iSel AndAlso _
                myGfxTemplate.GfxElements(sItem) IsNot Nothing Then

                'NON-TEXT OBJECTS DO NOT HAVE A TEXT COLOR PROPERTY
                If myGfxTemplate.GfxElements(sItem).GraphicObjType = clsGFXElement.ObjTypes.DynamicImg Or _
                myGfxTemplate.GfxElements(sItem).GraphicObjType = clsGFXElement.ObjTypes.RTD1 Or _
                myGfxTemplate.GfxElements(sItem).GraphicObjType = clsGFXElement.ObjTypes.RTD2 Or _
                myGfxTemplate.GfxElements(sItem).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or _
                myGfxTemplate.GfxElements(sItem).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or _
                myGfxTemplate.GfxElements(sItem).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Or _
                myGfxTemplate.GfxElements(sItem).GraphicObjType = clsGFXElement.ObjTypes.TextObj Or _
                myGfxTemplate.GfxElements(sItem).GraphicObjType = clsGFXElement.ObjTypes.WebVariable Then

                    myGfxTemplate.GfxElements(sItem).GraphicObjTextStrokeColor = picTextStrokeColor.BackColor.ToArgb
                End If
            End If
        Next
        ReDraw()
    End Sub

    ''' <summary>
    ''' Seeds the dialog with the current fill swatch so it opens on that colour. The chosen colour
    ''' only appears on picTextFillColor and as pnl_Child's background; no element or template
    ''' property is written here, and no redraw is requested.
    ''' </summary>
    Private Sub picTextFillColor_Click(sender As Object, e As EventArgs) Handles picTextFillColor.Click
        If Me Is Nothing Or Me.IsDisposed = True Then Exit Sub
        myColorDialog.Color = Me.picTextFillColor.BackColor
        Dim userclicked As DialogResult = myColorDialog.ShowDialog(Me)
        If userclicked = Windows.Forms.DialogResult.OK Or userclicked = Windows.Forms.DialogResult.Yes Then
            picTextFillColor.BackColor = myColorDialog.Color

            'TEMP SET PARENT BKGRD CONTROL TEMPLATE COLOR
            Me.pnl_Child.BackColor = Me.picTextFillColor.BackColor
        End If

    End Sub

#End Region


End Class
