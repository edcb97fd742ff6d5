' Runs the template editor form's commands: saving the canvas as a template file and registering a
' media button for it, editing element rules, zooming and centring the canvas panel, and resizing
' elements from the size bar and the width and height boxes. All of these work on the shared
' element array myGfxTemplate.GfxElements, using SelectedObjIndex or the lstGfxObjs selection to
' pick elements. Zoom state lives in pnl_Child (its scale and ZoomPercent) and in ZoomMultiple,
' and saving first undoes a 50% scaling so that element rectangles are measured at full size.
' Changing the width or height box text runs its TextChanged handler, so the wheel, key and aspect
' handlers resize the selection through those handlers.
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.IO

Partial Public Class frmTemplate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' File name of the template inside the media Templates folder; a rename during save replaces
    ''' it with the cleaned new name.
    ''' </summary>
    Public myTemplateName As String

    ''' <summary>
    ''' Set to 0.5 while btnZoom has halved pnl_Child and to 1 after it is restored; btnSave checks
    ''' it to scale the panel back before measuring.
    ''' </summary>
    Private ZoomMultiple As Decimal

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' TempDir starts as the Templates folder under the media folder and is extended below into
        ' the full file path, which later also becomes the button's SRC_Path.
        Dim TempDir As String = modGlobals.MediaDir & "Templates"
        Dim iCnt As Integer = 0

        Dim myGfxTemp As clsGFXTemplate
        Dim myTemplateSize As Size
        Dim NewOriginPoint As Point

        ' Element rectangles are measured below, so a panel halved by the 50% zoom is scaled back
        ' up by 2 and redrawn first; DoEvents lets that repaint run.
        If ZoomMultiple = 0.5 Then Me.pnl_Child.Scale(New SizeF(2, 2))
        ZoomMultiple = 1 : ReDraw()
        Application.DoEvents()
        ' With no elements there is nothing to save, and no folder or file is created.
        If myGfxTemplate.GfxElements Is Nothing Then Exit Sub

        If System.IO.Directory.Exists(TempDir) = False Then
            System.IO.Directory.CreateDirectory(TempDir)
        End If

        Dim FileNameIsNew As Boolean = False

        ' The name is checked as given and, when it has no extension, with the ".tmp" suffix
        ' below that it is saved under.
        If System.IO.File.Exists(TempDir & "\" & myTemplateName) OrElse (System.IO.Path.GetExtension(myTemplateName) = "" AndAlso System.IO.File.Exists(TempDir & "\" & myTemplateName & ".tmp")) Then
            ' Yes keeps the current name and overwrites; No offers a rename, and declining that
            ' ends the save.
            Select Case MsgBox("File Exisits. Overwrite File?", MsgBoxStyle.YesNo, "File Exists")
                Case MsgBoxResult.No
                    Select Case MsgBox("Would you like to Create a NEW name?", MsgBoxStyle.YesNo, "Rename?")
                        Case MsgBoxResult.Ok, MsgBoxResult.Yes
                            ' InputBox takes screen coordinates; x is the form's horizontal
                            ' centre, y is half the form's height.
                            Dim x As Integer = Me.Location.X + (Me.Width / 2)
                            Dim y As Integer = (Me.Height / 2)
                            Dim myLocation As New Point(x, y)
                            Dim myFileName As String = InputBox("Enter a new name for this Template", "New File Name", , myLocation.X, myLocation.Y)
                            ' An empty reply, which is also what Cancel returns, ends the save.
                            If myFileName = "" Then Exit Sub
                            myTemplateName = CleanString4Paths(myFileName)
                            TempDir &= "\" & myTemplateName
                            ' Marks the save as using a new name, so the media button below is
                            ' given a fresh GUID.
                            FileNameIsNew = True
                        Case Else
                            Exit Sub
                    End Select
                Case Else
                    TempDir &= "\" & myTemplateName
            End Select
        Else
            'save the graphics templates
            TempDir &= "\" & myTemplateName
        End If


        Dim SaveFileInfo As New IO.FileInfo(TempDir)

        ' A name with no extension is saved with ".tmp", e.g. "Score" becomes "Score.tmp", which
        ' matches the second existence check above; a name that has an extension is used as is.
        If SaveFileInfo.Extension = "" Then
            TempDir &= ".tmp"
            SaveFileInfo = New IO.FileInfo(TempDir)
        End If


        'find the ZERO point of the template
        Dim templateheight As Integer = pnl_Child.DisplaySize.Height
        ' templateheight ends as the smallest Y of any element that is not a LiveWindow; because
        ' it starts at the display height, it stays there when no such element exists.
        For iCnt = 0 To myGfxTemplate.GfxElements.Length - 1
            'BayWindows do not impact the template Height...ever.
            'so, skip them.
            If myGfxTemplate.GfxElements(iCnt).GraphicObjType <> clsGFXElement.ObjTypes.LiveWindow Then
                If myGfxTemplate.GfxElements(iCnt).GraphicObjRectangle.Y < templateheight Then
                    templateheight = myGfxTemplate.GfxElements(iCnt).GraphicObjRectangle.Y
                End If
            End If
        Next iCnt

        Dim TallestObj As Integer = 0
        ' TallestObj becomes the lowest bottom edge (Y + Height) among those same elements.
        For iCnt = 0 To myGfxTemplate.GfxElements.Length - 1
            'BayWindows do not impact the template Height...ever.
            'so, skip them.
            If myGfxTemplate.GfxElements(iCnt).GraphicObjType <> clsGFXElement.ObjTypes.LiveWindow Then
                If (myGfxTemplate.GfxElements(iCnt).GraphicObjRectangle.Height + myGfxTemplate.GfxElements(iCnt).GraphicObjRectangle.Y) > TallestObj Then
                    TallestObj = myGfxTemplate.GfxElements(iCnt).GraphicObjRectangle.Height + myGfxTemplate.GfxElements(iCnt).GraphicObjRectangle.Y
                End If
            End If
        Next iCnt

        ' E.g. elements spanning Y 100 to 150 and 300 to 380 give top 100, bottom 380 and height
        ' 280; with no counted element TallestObj stays 0 and the display height is used.
        If TallestObj > templateheight Then
            myTemplateSize.Height = TallestObj - templateheight
        Else
            myTemplateSize.Height = pnl_Child.DisplaySize.Height
        End If

        iCnt = 0
        Dim templateleft As Integer = pnl_Child.DisplaySize.Width
        ' The width pass repeats the same scheme on X: the left edge is the smallest X and the
        ' right edge is the largest X + Width, with the display width as the fallback.
        For iCnt = 0 To myGfxTemplate.GfxElements.Length - 1
            'BayWindows do not impact the template Width...ever.
            'so, skip them.
            If myGfxTemplate.GfxElements(iCnt).GraphicObjType <> clsGFXElement.ObjTypes.LiveWindow Then
                If myGfxTemplate.GfxElements(iCnt).GraphicObjRectangle.X < templateleft Then
                    templateleft = myGfxTemplate.GfxElements(iCnt).GraphicObjRectangle.X
                End If
            End If
        Next iCnt

        Dim WidestObj As Integer = 0
        For iCnt = 0 To myGfxTemplate.GfxElements.Length - 1
            'BayWindows do not impact the template Width...ever.
            'so, skip them.
            If myGfxTemplate.GfxElements(iCnt).GraphicObjType <> clsGFXElement.ObjTypes.LiveWindow Then
                If (myGfxTemplate.GfxElements(iCnt).GraphicObjRectangle.Width + myGfxTemplate.GfxElements(iCnt).GraphicObjRectangle.X) > WidestObj Then
                    WidestObj = myGfxTemplate.GfxElements(iCnt).GraphicObjRectangle.Width + myGfxTemplate.GfxElements(iCnt).GraphicObjRectangle.X
                End If
            End If
        Next iCnt

        If WidestObj > templateleft Then
            myTemplateSize.Width = WidestObj - templateleft
        Else
            myTemplateSize.Width = pnl_Child.DisplaySize.Width
        End If

        iCnt = 0
        ' The origin repeats the minimum Y and X searches, so the saved rectangle's corner is the
        ' top-left of the counted elements; with none it is the display's far corner.
        NewOriginPoint.Y = pnl_Child.DisplaySize.Height
        For iCnt = 0 To myGfxTemplate.GfxElements.Length - 1
            'BayWindows do not impact the template Origin...ever.
            'so, skip them.
            If myGfxTemplate.GfxElements(iCnt).GraphicObjType <> clsGFXElement.ObjTypes.LiveWindow Then
                If myGfxTemplate.GfxElements(iCnt).GraphicObjRectangle.Y < NewOriginPoint.Y Then
                    NewOriginPoint.Y = myGfxTemplate.GfxElements(iCnt).GraphicObjRectangle.Y
                End If
            End If
        Next iCnt
        iCnt = 0
        NewOriginPoint.X = pnl_Child.DisplaySize.Width
        For iCnt = 0 To myGfxTemplate.GfxElements.Length - 1
            'BayWindows do not impact the template Origin...ever.
            'so, skip them.
            If myGfxTemplate.GfxElements(iCnt).GraphicObjType <> clsGFXElement.ObjTypes.LiveWindow Then
                If myGfxTemplate.GfxElements(iCnt).GraphicObjRectangle.X < NewOriginPoint.X Then
                    NewOriginPoint.X = myGfxTemplate.GfxElements(iCnt).GraphicObjRectangle.X
                End If
            End If
        Next iCnt

        iCnt = 0
        ' The bounding box of the non-LiveWindow elements, e.g. origin (50,100) and size 600 x
        ' 280; it becomes both ParentCanvas and BugIntroVideoRectangle.
        Dim myTemplateRect As New Rectangle(NewOriginPoint.X, NewOriginPoint.Y, myTemplateSize.Width, myTemplateSize.Height)


        'Text contains characters that can muck with XML tags and fields.
        Dim myText As String = ""
        Dim ch As Char
        Dim myAsc As Integer
        For iCnt = 0 To myGfxTemplate.GfxElements.Length - 1
            ' Only text-bearing types are cleaned: RTD1, RTD2, both StatCrew kinds, TextObj and
            ' WebVariable.
            If myGfxTemplate.GfxElements(iCnt).GraphicObjType = clsGFXElement.ObjTypes.RTD1 _
            Or myGfxTemplate.GfxElements(iCnt).GraphicObjType = clsGFXElement.ObjTypes.RTD2 _
            Or myGfxTemplate.GfxElements(iCnt).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj _
            Or myGfxTemplate.GfxElements(iCnt).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 _
            Or myGfxTemplate.GfxElements(iCnt).GraphicObjType = clsGFXElement.ObjTypes.TextObj _
            Or myGfxTemplate.GfxElements(iCnt).GraphicObjType = clsGFXElement.ObjTypes.WebVariable Then

                myText = ""
                For Each ch In myGfxTemplate.GfxElements(iCnt).GraphicObjText
                    myAsc = Asc(ch)
                    ' Characters whose Asc code is outside 32 to 254, such as tab (9) or line feed
                    ' (10), become underscores; the result is written back into the editor's own
                    ' element array.
                    If myAsc >= 32 And myAsc < 255 Then
                        myText &= ch
                    Else
                        myText &= "_"
                    End If
                Next
                myGfxTemplate.GfxElements(iCnt).GraphicObjText = myText
                myText = Nothing
            End If
        Next


        ' Only the canvas rectangle, the wallpaper and the intro-video settings are carried from
        ' the editor's template into the object that gets serialized.
        myGfxTemp = New clsGFXTemplate
        myGfxTemp.ParentCanvas = myTemplateRect
        If Me.myGfxTemplate IsNot Nothing Then
            myGfxTemp.ParentCanvasWallPaper = Me.myGfxTemplate.ParentCanvasWallPaper
        Else
            myGfxTemp.ParentCanvasWallPaper = ""
        End If
        If Me.myGfxTemplate IsNot Nothing Then
            myGfxTemp.BugIntroVideo = Me.myGfxTemplate.BugIntroVideo
            myGfxTemp.BugIntroVideoSampleFrame = Me.myGfxTemplate.BugIntroVideoSampleFrame
            myGfxTemp.BugIntroVideoLoop = Me.myGfxTemplate.BugIntroVideoLoop
            myGfxTemp.BugIntroVideoRectangle = myTemplateRect

        End If

        myTemplateRect = Nothing
        myTemplateSize = Nothing
        NewOriginPoint = Nothing
        ' The array is assigned by reference, not copied, so the saved elements are exactly those
        ' on the canvas, including the cleaned text.
        myGfxTemp.GfxElements = Me.myGfxTemplate.GfxElements
        Dim FullSavePath As String = TempDir
        ' If the write fails the user is told, and the media button is left as it was.
        If modGlobals.SerializeXmlData(FullSavePath, myGfxTemp) = False Then
            MsgBox("Error Saving")
            Exit Sub
        End If
        MsgBox("Saved")

        ' A media button pointing at the file is built only once the file exists on disk.
        If System.IO.File.Exists(TempDir) Then
            Dim myMediaBtn As clsMediaButton = New clsMediaButton
            myMediaBtn.ButtonItemNumber = Me.iButtonTag
            ' RTD subscriptions are copied from the existing button at iButtonTag only when that
            ' index lies inside the page's MediaButtons array.
            If iButtonTag >= 0 Then
                If glob_ButtonPage.MediaButtons IsNot Nothing Then
                    If glob_ButtonPage.MediaButtons.Length > Me.iButtonTag Then
                        myMediaBtn.RTD1_Subscription = glob_ButtonPage.MediaButtons(Me.iButtonTag).RTD1_Subscription
                        myMediaBtn.RTD2_Subscription = glob_ButtonPage.MediaButtons(Me.iButtonTag).RTD2_Subscription
                    End If
                End If
            End If

            Dim myUcBtn As ucMediaBtn = Nothing
            ' Transition and background-layer settings come from the on-screen button control; if
            ' it can't be found, the file stays saved but no button is registered.
            If glob_Find_ucMediaButton(myUcBtn, Me.iButtonTag) = False Then Exit Sub
            If myUcBtn Is Nothing Then Exit Sub

            With myMediaBtn
                .SRC_Type = clsMediaButton.SRCTypes.Template
                .ThumbnailPath = "TEMPLATE"
                .VideoDestination = Me.sTargetDisplay
                ' SRC_Path is the full file path, including any ".tmp" suffix added above.
                .SRC_Path = TempDir
                .TransitionName = myUcBtn.TransitionName
                .TransitionCurve = myUcBtn.TransitionCurve
                .TransitionDuration = myUcBtn.TransitionDuration
                If Me.iButtonTag >= 0 AndAlso glob_ButtonPage.MediaButtons IsNot Nothing AndAlso glob_ButtonPage.MediaButtons.Length > Me.iButtonTag Then
                    .ButtonGUID = glob_ButtonPage.MediaButtons(Me.iButtonTag).ButtonGUID
                End If
                .ShowOnBackgroundLayer = myUcBtn.ShowBug
            End With

            ' A plain overwrite keeps the existing button's GUID; a missing GUID or a renamed save
            ' gets a new one, so the renamed template does not share the old button's identity.
            If myMediaBtn.ButtonGUID = "" Or FileNameIsNew = True Then
                myMediaBtn.ButtonGUID = Guid.NewGuid().ToString
            End If

            'add to glob mediabtn array
            glob_ButtonAvailable(myMediaBtn, True)

            myMediaBtn = Nothing

        End If

    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Dim myLayerCount As Integer = 0
        Dim myLastObj As clsGFXElement

        ' The element array is dropped before the form is closed and disposed.
        If Me.myGfxTemplate.GfxElements IsNot Nothing Then
            myLayerCount = 0
            myLayerCount = Me.myGfxTemplate.GfxElements.Length
            If myLayerCount > 0 Then
                myLastObj = Me.myGfxTemplate.GfxElements(myLayerCount - 1)
            End If
            Me.myGfxTemplate.GfxElements = Nothing
        End If

        Me.Close()
        Me.Dispose()

    End Sub

    ''' <summary>
    ''' Opens the rule editor for the selected element; it does nothing when there are no elements,
    ''' no selection (-1), an index past the end, or an element with no Rule.
    ''' </summary>
    Private Sub EditRulesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditRulesToolStripMenuItem.Click
        If myGfxTemplate.GfxElements Is Nothing Then Exit Sub
        If SelectedObjIndex = -1 Then Exit Sub

        ' Length >= SelectedObjIndex + 1 is the same as saying the index falls inside the array.
        If myGfxTemplate.GfxElements.Length >= SelectedObjIndex + 1 Then

            If myGfxTemplate.GfxElements(SelectedObjIndex).Rule Is Nothing Then
                Exit Sub
            End If


            If Me Is Nothing Then Exit Sub
            If Me.IsDisposed = True Then Exit Sub

            Using myRuleEditor As New diaGfxRuleEditor
                myRuleEditor.CurrentRules = myGfxTemplate.GfxElements(SelectedObjIndex).Rule
                ' Only Yes or OK writes the edited rules back to the element; any other result
                ' discards them.
                Select Case myRuleEditor.ShowDialog(Me)
                    Case DialogResult.Yes, DialogResult.OK
                        myGfxTemplate.GfxElements(SelectedObjIndex).Rule = myRuleEditor.CurrentRules
                End Select
                myRuleEditor.Close()
                myRuleEditor.Dispose()
            End Using

        End If
    End Sub

    Private Sub RemoveRuleToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub cbox_Data_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbox_Data1.SelectedIndexChanged
        Me.btnAddDynamicText1.Enabled = True
    End Sub

    ''' <summary>
    ''' Sets element 0 to 90 percent of the typed size, e.g. 400 x 300 becomes 360 x 270; both boxes
    ''' need to hold numeric text.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim myRect As Rectangle = myGfxTemplate.GfxElements(0).GraphicObjRectangle
        myRect.Width = CDbl(txtImgWidth.Text) * 0.9
        myRect.Height = CDbl(txtImgHeight.Text) * 0.9
        myGfxTemplate.GfxElements(0).GraphicObjRectangle = myRect
    End Sub

    ''' <summary>
    ''' Resizes the selected element from the size bar according to the aspect mode, then redraws;
    ''' with no selection it does nothing.
    ''' </summary>
    Private Sub hscrlImgSize_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles hscrlImgSize.Scroll
        If SelectedObjIndex < 0 Then Exit Sub
        Dim myRect As Rectangle = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle
        Dim HeightRaw As Integer
        Dim i4Ratio, i16Ratio As Decimal

        Select Case Me.cbox_Aspect.Text
            ' Scales the typed width and height by the bar value as a percentage, e.g. 400 x 300
            ' at 50 gives 200 x 150; a width box holding "0" keeps the current size.
            Case "Zoom Original"
                'if the image is currently 0, then we must "create" height and width from the original source image.
                If txtImgWidth.Text = "0" Then
                    myRect.Height = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height
                    myRect.Width = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width
                ElseIf IsNumeric(txtImgWidth.Text) And IsNumeric(txtImgHeight.Text) Then
                    myRect.Width = CDbl(txtImgWidth.Text) * (hscrlImgSize.Value / 100)
                    myRect.Height = CDbl(txtImgHeight.Text) * (hscrlImgSize.Value / 100)
                End If
                myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle = myRect

            Case "Lock to 4:3"
                ' In the lock modes the current height changes by how far the bar moved in this
                ' scroll event, so the element follows the bar up and down.
                HeightRaw = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height + (e.NewValue - hscrlImgSize.Value)
                myRect.Height = HeightRaw
                ' Width follows height at 4:3, e.g. height 300 gives 300 x 1.33333333333333 =
                ' 399.999..., which Convert.ToInt32 rounds to 400.
                i4Ratio = 1.33333333333333D
                myRect.Width = Convert.ToInt32(New Decimal(myRect.Height) * i4Ratio)
                myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle = myRect
            Case "Lock to 16:9"
                HeightRaw = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height + (e.NewValue - hscrlImgSize.Value)
                myRect.Height = HeightRaw
                ' At 16:9, height 270 gives 480.0000..., so the width is 480.
                i16Ratio = 1.77777777777778D
                myRect.Width = Convert.ToInt32(New Decimal(myRect.Height) * i16Ratio)
                myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle = myRect
            ' Custom leaves the element unchanged before the redraw.
            Case "Custom"

        End Select


        Me.ReDraw()
    End Sub


    ''' <summary>
    ''' The grid and the alignment image both use pnl_Child.BackgroundImage, so hiding the grid also
    ''' clears an alignment image set by the handler below.
    ''' </summary>
    Private Sub ShowHideGridToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Me.GridVisible = True Then
            Me.GridVisible = False
            pnl_Child.BackgroundImage = Nothing
            pnl_Child.Refresh()
        Else
            Me.GridVisible = True
            DrawGridOnChild()
            pnl_Child.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick a bmp, jpg or png and stretches it across the panel background as an
    ''' alignment guide.
    ''' </summary>
    Private Sub InsertAlignmentImageToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim myPicDialog As New OpenFileDialog
        With myPicDialog
            .AutoUpgradeEnabled = False
            .ShowHelp = True
            .InitialDirectory = "C:\"
            .Filter = "Image Files|*.bmp;*.jpg;*.png"
            .RestoreDirectory = True
        End With

        If Me Is Nothing Then Exit Sub
        If Me.IsDisposed = True Then Exit Sub

        Select Case myPicDialog.ShowDialog(Me)
            Case Windows.Forms.DialogResult.OK
                If myPicDialog.FileName <> "" Then
                    Dim errBubbleUp As Boolean
                    Dim FileLocation As String = ""
                    Dim loadImg1 As Bitmap = Nothing
                    errBubbleUp = False
                    FileLocation = myPicDialog.FileName
                    myPicDialog.Dispose()
                    myPicDialog = Nothing
                    Try
                        ' A file that fails to load as a bitmap ends the handler without any
                        ' message.
                        loadImg1 = New Bitmap(FileLocation)
                    Catch ex As Exception
                        errBubbleUp = True
                    End Try
                    If errBubbleUp = True Then Exit Sub
                    If loadImg1 IsNot Nothing Then
                        ' The panel keeps a clone, so the bitmap loaded from the file can be
                        ' disposed right away.
                        pnl_Child.BackgroundImage = CType(loadImg1.Clone, Bitmap)
                        pnl_Child.BackgroundImageLayout = ImageLayout.Stretch
                        loadImg1.Dispose()
                        loadImg1 = Nothing
                    End If
                Else
                    myPicDialog.Dispose()
                    myPicDialog = Nothing
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Each add button acts only when its combo box has a selection; the number passed to the add
    ''' method picks the first or second field set.
    ''' </summary>
    Private Sub btnAddStatCrewObj_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddStatCrewObj.Click
        If cbox_SCFields.SelectedIndex <> -1 Then
            Me.AddStatCrewText(1)
        End If
    End Sub


    Private Sub btnAddStatCrewObj2_Click(sender As Object, e As EventArgs) Handles btnAddStatCrewObj2.Click
        If cbox_SCFields2.SelectedIndex <> -1 Then
            Me.AddStatCrewText(2)
        End If
    End Sub


    Private Sub btnAddDynamicText_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddDynamicText1.Click
        If cbox_Data1.SelectedIndex <> -1 Then
            Me.AddDynamicText(1)
        End If
    End Sub

    Private Sub btnAddDynamicText_Click_2(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddDynamicText2.Click
        If cbox_Data2.SelectedIndex <> -1 Then
            Me.AddDynamicText(2)
        End If
    End Sub


    Private Sub btnAddUsrVBL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddUsrVBL.Click
        If cbox_UsrVbls.SelectedIndex <> -1 Then
            Me.AddWebVBLText()
        End If
    End Sub

    Private Sub btnAddDateTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddDateTime.Click
        If cbox_DateTime.SelectedIndex <> -1 Then
            Me.AddDateTimeText()
        End If
    End Sub

    ''' <summary>
    ''' ZoomMultiple records whether the panel is currently halved, so repeated 50% clicks scale
    ''' only once, and 100% only undoes an existing halving.
    ''' </summary>
    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZoom.Click
        Dim x, y As Integer
        If cbox_ZoomLevels.SelectedIndex <> -1 Then
            Dim myZoom As String = cbox_ZoomLevels.SelectedItem.ToString
            Select Case myZoom
                Case "50%"
                    If ZoomMultiple <> 0.5 Then
                        ZoomMultiple = 0.5
                        Me.pnl_Child.Scale(New SizeF(0.5, 0.5))
                    End If
                Case "100%"
                    If ZoomMultiple = 0.5 Then
                        ZoomMultiple = 1
                        Me.pnl_Child.Scale(New SizeF(2, 2))
                    End If
            End Select

            ' Centres the panel vertically in the group box, e.g. a parent of 600 and a panel of
            ' 540 give a top of 30; a taller panel gets a negative top.
            y = (Me.gbox_parent.Height - pnl_Child.Height) / 2
            pnl_Child.Top = y
            pnl_Child.Left = 0

            ' x stays 0 when the panel is at least as wide as the group box, which leaves the
            ' panel left-aligned.
            If pnl_Child.Width < gbox_parent.Width Then
                x = (Me.gbox_parent.Width - pnl_Child.Width) / 2
                pnl_Child.Left = x
            Else
                pnl_Child.Left = x
            End If

            Me.ReDraw()

        End If

    End Sub

    Private Sub lblZoomDesc_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Delta < 0 Then
        End If
        If e.Delta > 0 Then
        End If
    End Sub

    Private Sub cbox_ZoomLevels_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbox_ZoomLevels.SelectedIndexChanged
        If IsNumeric(cbox_ZoomLevels.Text) Then
            ' Only numeric text is applied as the panel's zoom percent, and the panel is
            ' re-centred around the invalidate.
            pnl_Child.ZoomPercent = CInt(cbox_ZoomLevels.Text)
            CenterPanel()
            pnl_Child.Invalidate()
            CenterPanel()
        End If
    End Sub

    Private Sub btnZoomIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZoomIn.Click
        ZoomIn()
    End Sub

    Private Sub ZoomIn()
        ' Steps up by 10 only while below 400, so from a multiple of ten the zoom stops at exactly
        ' 400; the combo text follows, and ReDraw runs even at the limit.
        If Me.pnl_Child.ZoomPercent < 400 Then
            pnl_Child.ZoomPercent += 10
            Me.cbox_ZoomLevels.Text = pnl_Child.ZoomPercent.ToString
            Dim myZoomMulti As Decimal = pnl_Child.ZoomPercent / 100
            pnl_Child.Invalidate()
            CenterPanel()
        End If
        Me.ReDraw()
    End Sub

    Private Sub btnZoomOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZoomOut.Click
        ZoomOut()
    End Sub

    Private Sub ZoomOut()
        ' Steps down by 10 only while above 20, so from a multiple of ten the lowest zoom is 20.
        If pnl_Child.ZoomPercent > 20 Then
            pnl_Child.ZoomPercent -= 10
            Me.cbox_ZoomLevels.Text = Me.pnl_Child.ZoomPercent.ToString
            CenterPanel()
        End If
        Me.ReDraw()
    End Sub

    ''' <summary>
    ''' The wheel steps the width by 10 after cleaning the text and lifting anything below 1 to 1;
    ''' stepping down acts only above 2 and never goes below 1, e.g. 7 becomes 1. Setting Text runs
    ''' txtImgWidth_TextChanged_MultiSelect, which resizes the selection.
    ''' </summary>
    Private Sub txtImgWidth_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtImgWidth.MouseWheel
        Dim myInt32 As Integer
        txtImgWidth.Text = glob_Clean4INT32(txtImgWidth.Text)
        If IsNumeric(txtImgWidth.Text) = False Then Exit Sub
        myInt32 = CInt(txtImgWidth.Text)
        If myInt32 < 1 Then myInt32 = 1
        If e.Delta < 0 Then 'Down
            If myInt32 > 2 Then
                myInt32 -= 10
                If myInt32 < 1 Then myInt32 = 1
                txtImgWidth.Text = myInt32.ToString
            End If
        End If
        If e.Delta > 0 Then
            myInt32 += 10
            txtImgWidth.Text = myInt32.ToString
        End If
    End Sub

    ''' <summary>
    ''' Applies a typed width to every object selected in lstGfxObjs, keeping each object's position
    ''' and height; non-numeric text, "0" and values not above zero are ignored.
    ''' </summary>
    Private Sub txtImgWidth_TextChanged_MultiSelect(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtImgWidth.TextChanged
        If IsNumeric(txtImgWidth.Text) = False Then Exit Sub
        If txtImgWidth.Text = "0" Then Exit Sub
        Dim myInt32 As Integer
        txtImgWidth.Text = glob_Clean4INT32(txtImgWidth.Text)
        ' -255 marks a failed parse.
        myInt32 = -255

        Try
            myInt32 = CInt(txtImgWidth.Text)
        Catch ex As Exception
            myInt32 = -255
        End Try

        If myInt32 = -255 Then Exit Sub 'bad parse

        If myInt32 > 0 Then

            Dim myIndex As Integer

            For myIndex = 0 To lstGfxObjs.SelectedIndices.Count - 1
                Dim liIndex, liCurHeight, liCurWidth As Integer
                Dim lPosA As Point
                liIndex = lstGfxObjs.SelectedIndices(myIndex)
                ' Both sizes start at -1, so any object that ReturnObjectPosition does not report
                ' with a positive width and height is skipped.
                liCurWidth = -1 : liCurHeight = -1
                If ReturnObjectPosition(liIndex, lPosA, liCurWidth, liCurHeight) Then
                    If liCurWidth > 0 And liCurHeight > 0 Then
                        If liCurWidth <> myInt32 Then
                            Dim myNewRect As Rectangle = New Rectangle(lPosA.X, lPosA.Y, myInt32, liCurHeight)
                            SetObject_Size(liIndex, myNewRect)
                        End If
                    End If
                End If
            Next myIndex
            ' A single redraw follows once all selected objects have been resized.
            ReDraw()
        End If

    End Sub

    ''' <summary>
    ''' Uses the same wheel stepping as the width box, feeding txtImgHeight_TextChanged_MultiSelect.
    ''' </summary>
    Private Sub txtImgHeight_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtImgHeight.MouseWheel
        Dim myInt32 As Integer
        txtImgHeight.Text = glob_Clean4INT32(txtImgHeight.Text)
        If IsNumeric(txtImgHeight.Text) = False Then Exit Sub
        myInt32 = CInt(txtImgHeight.Text)
        If myInt32 < 1 Then myInt32 = 1
        If e.Delta < 0 Then 'Down
            If myInt32 > 2 Then
                myInt32 -= 10
                If myInt32 < 1 Then myInt32 = 1
                txtImgHeight.Text = myInt32.ToString
            End If
        End If
        If e.Delta > 0 Then
            myInt32 += 10
            txtImgHeight.Text = myInt32.ToString
        End If
    End Sub

    ''' <summary>
    ''' Shift+Up adds 10, and Shift+Down subtracts 10 only from 20 upward, so the box is never
    ''' stepped below 10; without Shift the key is left to the text box.
    ''' </summary>
    Private Sub txtImgHeight_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtImgHeight.KeyDown
        Dim MaintainRatio As Boolean = False
        Dim CurrentHeight As Integer = 10

        Select Case e.KeyCode
            Case Keys.Up
                If e.Shift = False Then Exit Sub
                txtImgHeight.Text = glob_Clean4INT32(txtImgHeight.Text)
                If IsNumeric(txtImgHeight.Text) Then
                    CurrentHeight = CInt(txtImgHeight.Text)
                    CurrentHeight += 10
                    txtImgHeight.Text = CurrentHeight.ToString
                End If
                e.Handled = True
            Case Keys.Down
                If e.Shift = False Then Exit Sub
                txtImgHeight.Text = glob_Clean4INT32(txtImgHeight.Text)
                If IsNumeric(txtImgHeight.Text) Then
                    CurrentHeight = CInt(txtImgHeight.Text)
                    If CurrentHeight < 20 Then
                    Else
                        CurrentHeight -= 10
                        txtImgHeight.Text = CurrentHeight.ToString
                    End If
                End If
                e.Handled = True
        End Select


    End Sub

    ''' <summary>
    ''' Applies a typed height to every selected object and derives the width from the aspect mode;
    ''' mode texts without a case here leave the objects unchanged.
    ''' </summary>
    Private Sub txtImgHeight_TextChanged_MultiSelect(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtImgHeight.TextChanged
        If IsNumeric(txtImgHeight.Text) = False Then Exit Sub
        If txtImgHeight.Text = "0" Then Exit Sub
        Dim myInt32 As Integer
        Dim aspect As Decimal
        myInt32 = -255

        Try
            myInt32 = CInt(txtImgHeight.Text)
        Catch ex As Exception
            myInt32 = -255
        End Try

        If myInt32 = -255 Then Exit Sub 'bad parse

        If myInt32 > 0 Then

            Dim myIndex As Integer

            For myIndex = 0 To lstGfxObjs.SelectedIndices.Count - 1
                Dim liIndex, liCurHeight, liCurWidth, liNewWidth As Integer
                Dim lPosA As Point
                liIndex = lstGfxObjs.SelectedIndices(myIndex)
                liCurHeight = -1 : liCurWidth = -1 : liNewWidth = 0
                ' Both handlers treat the third size slot as width and the fourth as height; here
                ' liCurHeight sits in the third slot and liCurWidth in the fourth, so below
                ' liCurHeight holds the width and liCurWidth the height.
                If ReturnObjectPosition(liIndex, lPosA, liCurHeight, liCurWidth) Then
                    If liCurHeight > 0 And liCurWidth > 0 Then

                        Select Case cbox_Aspect.Text
                            Case "Independent"
                                If myInt32 <> liCurWidth Then
                                    Dim myNewRect As Rectangle = New Rectangle(lPosA.X, lPosA.Y, liCurHeight, myInt32)
                                    SetObject_Size(liIndex, myNewRect)
                                End If
                            Case "Zoom Current"
                                ' Keeps the current proportions, e.g. 400 wide by 300 high typed
                                ' to 150 gives aspect 1.33333333333333 and 150 x that = 199.99...,
                                ' so CInt gives a width of 200.
                                aspect = liCurHeight / liCurWidth
                                liNewWidth = CInt(myInt32 * aspect)
                                If myInt32 <> liCurWidth Then
                                    Dim myNewRect As Rectangle = New Rectangle(lPosA.X, lPosA.Y, liNewWidth, myInt32)
                                    SetObject_Size(liIndex, myNewRect)
                                End If
                            Case "Lock to 4:3"
                                ' The width is the height times 4:3, e.g. 300 gives 400; the 16:9
                                ' case below gives 480 for 270.
                                aspect = 1.33333333333333D
                                liNewWidth = CInt(myInt32 * aspect)
                                If myInt32 <> liCurWidth Then
                                    Dim myNewRect As Rectangle = New Rectangle(lPosA.X, lPosA.Y, liNewWidth, myInt32)
                                    SetObject_Size(liIndex, myNewRect)
                                End If
                            Case "Lock to 16:9"
                                aspect = 1.77777777777778D
                                liNewWidth = CInt(myInt32 * aspect)
                                If myInt32 <> liCurWidth Then
                                    Dim myNewRect As Rectangle = New Rectangle(lPosA.X, lPosA.Y, liNewWidth, myInt32)
                                    SetObject_Size(liIndex, myNewRect)
                                End If
                        End Select

                    End If
                End If
            Next myIndex
            ReDraw()
        End If


    End Sub

    ''' <summary>
    ''' In Zoom Current and both lock modes the width comes from the height, so its box is disabled;
    ''' Fullscreen fills both boxes with the display size, and each assignment runs that box's
    ''' TextChanged handler.
    ''' </summary>
    Private Sub cbox_Aspect_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbox_Aspect.SelectedIndexChanged
        'can only set the width to viable if the aspect is set to indep
        Dim myselection As String = cbox_Aspect.Text
        myselection = myselection.Trim.ToUpper
        Select Case myselection
            Case "INDEPENDENT"
                txtImgHeight.Enabled = True
                txtImgWidth.Enabled = True
            Case "ZOOM CURRENT"
                txtImgHeight.Enabled = True
                txtImgWidth.Enabled = False
            Case "LOCK TO 4:3"
                txtImgHeight.Enabled = True
                txtImgWidth.Enabled = False
            Case "LOCK TO 16:9"
                txtImgHeight.Enabled = True
                txtImgWidth.Enabled = False
            Case "FULLSCREEN"
                txtImgHeight.Text = pnl_Child.DisplaySize.Height.ToString
                txtImgWidth.Text = pnl_Child.DisplaySize.Width.ToString
        End Select
    End Sub

    Private Sub chkShowAlignGrid_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowAlignGrid.CheckedChanged
        pnl_Child.DrawRuler = chkShowAlignGrid.Checked
    End Sub

    Private Sub tmrResize_Tick(sender As Object, e As EventArgs)

    End Sub

End Class
