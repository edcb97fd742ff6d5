' Handles the template editor's menu, button, scrollbar and text-box events that act on the
' elements in myGfxTemplate.GfxElements, either the one at SelectedObjIndex or the ones selected
' in lstGfxObjs. Size edits start in txtImgWidth, txtImgHeight or hscrlImgSize. They go through
' ReturnObjectPosition and SetObject_Size, or write GraphicObjRectangle directly, and then ReDraw
' repaints pnl_Child. The mode chosen in cbox_Aspect decides which size boxes are enabled and how
' a typed height becomes a width. Zoom handlers step pnl_Child.ZoomPercent, copy the value into
' cbox_ZoomLevels and recenter the panel. The rule and animation dialogs are filled from the
' selected element and write back only when they return OK or Yes.
Partial Public Class frmTemplate
    Inherits Form

    ''' <summary>
    ''' States a mouse gesture on the canvas can be in; NA is 0, Dragging is 1, and the later
    ''' members count up from there, so Scale is 2 and the four stretch modes take 3 to 6 in the
    ''' listed order.
    ''' </summary>
    Private Enum eMouseActions
        NA = 0
        Dragging = 1
        Scale
        StretchHorizontallyRight  ' When resizing from right-center handle
        StretchVerticallyDown     ' When resizing from bottom-center handle
        StretchHorizontallyLeft   ' When resizing from left-center handle
        StretchVerticallyUp       ' When resizing from top-center handle
    End Enum


    ''' <summary>
    ''' Holds a Rectangle together with an integer index in one reference object.
    ''' </summary>
    Private Class CustomRectangle
        Public _Rectangle As Rectangle
        Public _Index As Integer
    End Class

    ''' <summary>
    ''' Signature for passing a mouse-move event on to a handler that takes only the MouseEventArgs.
    ''' </summary>
    Public Delegate Sub pnl_Child_DelegateMouseMove(ByVal e As MouseEventArgs)


    ''' <summary>
    ''' In the text of every element of a text-bearing type (both RTD types, both StatCrew types,
    ''' plain text and web variables), replaces each character whose Asc code is outside 32 to 254
    ''' with an underscore; elements of other types are left alone.
    ''' </summary>
    Private Sub CleanIllegalCharacters()
        Dim z As Integer
        For z = 0 To myGfxTemplate.GfxElements.Length - 1
            If myGfxTemplate.GfxElements(z).GraphicObjType = clsGFXElement.ObjTypes.RTD1 Or myGfxTemplate.GfxElements(z).GraphicObjType = clsGFXElement.ObjTypes.RTD2 Or myGfxTemplate.GfxElements(z).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or myGfxTemplate.GfxElements(z).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or myGfxTemplate.GfxElements(z).GraphicObjType = clsGFXElement.ObjTypes.TextObj Or myGfxTemplate.GfxElements(z).GraphicObjType = clsGFXElement.ObjTypes.WebVariable Then
                Dim sz, rv As String
                Dim thechar As Char
                Dim i As Integer
                sz = ""
                rv = myGfxTemplate.GfxElements(z).GraphicObjText
                ' An empty text skips the loop, and the element gets an empty string back.
                For i = 0 To rv.Length - 1
                    thechar = rv(i)
                    Dim myint As Integer
                    ' Asc gives the character's code in the current ANSI code page, so control
                    ' characters such as tab (9) fall below 32 and "A" & vbTab & "B" becomes
                    ' "A_B".
                    myint = Asc(thechar)
                    If myint >= 32 And myint < 255 Then
                        sz = sz & thechar
                    Else
                        sz = sz & "_"
                    End If
                Next i
                myGfxTemplate.GfxElements(z).GraphicObjText = sz
                sz = Nothing
            End If
        Next z
    End Sub

    ''' <summary>
    ''' Finds the bounding box of all elements except LiveWindow ones; through the ByRef parameters,
    ''' ReducedSize gets its width and height and ReducedSizeLocation gets its top-left corner.
    ''' </summary>
    Private Sub CalculateReducedCanvasSize(ByRef ReducedSize As Size, ByRef ReducedSizeLocation As Point)
        Dim x As Integer
        ' The minimum starts at the display height, so any element whose Y is above the bottom
        ' edge lowers it.
        Dim miny As Integer = pnl_Child.DisplaySize.Height
        Dim maxy As Integer
        For x = 0 To myGfxTemplate.GfxElements.Length - 1
            If myGfxTemplate.GfxElements(x).GraphicObjType <> clsGFXElement.ObjTypes.LiveWindow Then 'ignore LW, we cant change real LW pos and resolution
                If myGfxTemplate.GfxElements(x).GraphicObjRectangle.Y < miny Then miny = myGfxTemplate.GfxElements(x).GraphicObjRectangle.Y
            End If
        Next
        maxy = 0
        For x = 0 To myGfxTemplate.GfxElements.Length - 1
            If myGfxTemplate.GfxElements(x).GraphicObjType <> clsGFXElement.ObjTypes.LiveWindow Then 'ignore LW, we cant change real LW pos and resolution
                If myGfxTemplate.GfxElements(x).GraphicObjRectangle.Height + myGfxTemplate.GfxElements(x).GraphicObjRectangle.Y > maxy Then maxy = myGfxTemplate.GfxElements(x).GraphicObjRectangle.Height + myGfxTemplate.GfxElements(x).GraphicObjRectangle.Y
            End If
        Next
        ' Example: elements at Y=100 with height 50 and at Y=300 with height 20 give miny 100 and
        ' maxy 320, so the height is 220. If no element qualifies, maxy stays 0 and the full
        ' display height is used instead.
        If maxy > miny Then
            ReducedSize.Height = maxy - miny
        Else
            ReducedSize.Height = pnl_Child.DisplaySize.Height
        End If
        x = 0

        Dim minx As Integer = pnl_Child.DisplaySize.Width
        Dim maxx As Integer
        For x = 0 To myGfxTemplate.GfxElements.Length - 1
            If myGfxTemplate.GfxElements(x).GraphicObjType <> clsGFXElement.ObjTypes.LiveWindow Then 'ignore LW, we cant change real LW pos and resolution
                If myGfxTemplate.GfxElements(x).GraphicObjRectangle.X < minx Then minx = myGfxTemplate.GfxElements(x).GraphicObjRectangle.X
            End If
        Next
        maxx = 0
        For x = 0 To myGfxTemplate.GfxElements.Length - 1
            If myGfxTemplate.GfxElements(x).GraphicObjType <> clsGFXElement.ObjTypes.LiveWindow Then 'ignore LW, we cant change real LW pos and resolution
                If myGfxTemplate.GfxElements(x).GraphicObjRectangle.Width + myGfxTemplate.GfxElements(x).GraphicObjRectangle.X > maxx Then maxx = myGfxTemplate.GfxElements(x).GraphicObjRectangle.Width + myGfxTemplate.GfxElements(x).GraphicObjRectangle.X
            End If
        Next
        ' The width is worked out the same way from X and Width; with no qualifying element it
        ' falls back to the full display width.
        If maxx > minx Then
            ReducedSize.Width = maxx - minx
        Else
            ReducedSize.Width = pnl_Child.DisplaySize.Width
        End If


        x = 0
        ' These two scans repeat the minimum searches above with the same start values, so the
        ' location equals (minx, miny). With no qualifying element it stays at (display width,
        ' display height) while the size is the full display.
        ReducedSizeLocation.Y = pnl_Child.DisplaySize.Height
        For x = 0 To myGfxTemplate.GfxElements.Length - 1

            If myGfxTemplate.GfxElements(x).GraphicObjType <> clsGFXElement.ObjTypes.LiveWindow Then 'ignore LW, we cant change real LW pos and resolution
                If myGfxTemplate.GfxElements(x).GraphicObjRectangle.Y < ReducedSizeLocation.Y Then ReducedSizeLocation.Y = myGfxTemplate.GfxElements(x).GraphicObjRectangle.Y
            End If
        Next
        x = 0
        ReducedSizeLocation.X = pnl_Child.DisplaySize.Width
        For x = 0 To myGfxTemplate.GfxElements.Length - 1

            If myGfxTemplate.GfxElements(x).GraphicObjType <> clsGFXElement.ObjTypes.LiveWindow Then 'ignore LW, we cant change real LW pos and resolution
                If myGfxTemplate.GfxElements(x).GraphicObjRectangle.X < ReducedSizeLocation.X Then ReducedSizeLocation.X = myGfxTemplate.GfxElements(x).GraphicObjRectangle.X
            End If
        Next
        x = 0
    End Sub

    ''' <summary>
    ''' Sets the element array to Nothing before closing, so any code that reads
    ''' myGfxTemplate.GfxElements afterward sees Nothing.
    ''' </summary>
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Dim MyGC As Integer
        Dim LastElement As clsGFXElement
        If myGfxTemplate.GfxElements IsNot Nothing Then
            MyGC = 0
            MyGC = myGfxTemplate.GfxElements.Length
            If MyGC > 0 Then LastElement = myGfxTemplate.GfxElements(MyGC - 1)

            myGfxTemplate.GfxElements = Nothing
        End If
        Me.Close()
        ' Dispose follows Close so the form's resources are released even when Close leaves the
        ' form undisposed, as it does for a form shown modally.
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Opens the rule editor on the selected element only when the array exists, an element is
    ''' selected, the index is in range and the element already has a Rule; an element with no Rule
    ''' gets no editor.
    ''' </summary>
    Private Sub EditRulesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditRulesToolStripMenuItem.Click
        If myGfxTemplate.GfxElements IsNot Nothing Then
            If SelectedObjIndex <> -1 Then
                ' This is the bounds check: index 3 needs at least 4 elements.
                If myGfxTemplate.GfxElements.Length >= SelectedObjIndex + 1 Then
                    If myGfxTemplate.GfxElements(SelectedObjIndex).Rule IsNot Nothing Then
                        If Me IsNot Nothing Then
                            If Not Me.IsDisposed Then
                                Using LightingRule As New diaGfxRuleEditor
                                    LightingRule.CurrentRules = myGfxTemplate.GfxElements(SelectedObjIndex).Rule
                                    Dim rule As DialogResult
                                    rule = LightingRule.ShowDialog(Me)
                                    ' Only OK or Yes writes the edited rules back; any other
                                    ' result, such as Cancel, leaves the element's Rule as it was.
                                    If rule = Windows.Forms.DialogResult.OK Or rule = Windows.Forms.DialogResult.Yes Then
                                        myGfxTemplate.GfxElements(SelectedObjIndex).Rule = LightingRule.CurrentRules
                                    End If
                                    LightingRule.Close()
                                    LightingRule.Dispose()
                                End Using
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    Private Sub RemoveRuleToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Picking an item in cbox_Data1 enables its add button.
    ''' </summary>
    Private Sub cbox_Data_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbox_Data1.SelectedIndexChanged
        btnAddDynamicText1.Enabled = True
    End Sub

    ''' <summary>
    ''' Sets element 0 to 90 percent of the values in the width and height boxes and keeps its
    ''' position: 640 by 480 gives 576 by 432. CDbl runs without a check, so element 0 must exist
    ''' and both boxes must hold numbers; the Double results are narrowed to Integer when assigned.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim mySize As Rectangle
        mySize = myGfxTemplate.GfxElements(0).GraphicObjRectangle
        mySize.Width = CDbl(txtImgWidth.Text) * 0.9
        mySize.Height = CDbl(txtImgHeight.Text) * 0.9
        myGfxTemplate.GfxElements(0).GraphicObjRectangle = mySize
    End Sub

    ''' <summary>
    ''' Resizes the selected element as the scrollbar moves, using the rule chosen in cbox_Aspect. X
    ''' and Y stay the same because mySize starts as a copy of the current rectangle. ReDraw runs in
    ''' every mode, including Custom, which changes nothing.
    ''' </summary>
    Private Sub hscrlImgSize_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles hscrlImgSize.Scroll
        Dim mySize As Rectangle
        ' -1 means no selection; the index is not checked against the array length here.
        If SelectedObjIndex >= 0 Then
            mySize = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle
            Select Case cbox_Aspect.Text
                Case "Zoom Original"
                    ' A width of "0" keeps the current size.
                    If txtImgWidth.Text = "0" Then
                        mySize.Height = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height
                        mySize.Width = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width
                        myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle = mySize
                    ElseIf IsNumeric(txtImgWidth.Text) And IsNumeric(txtImgHeight.Text) Then
                        ' In Zoom Original the boxes hold the base size and the scrollbar value is
                        ' a percentage of it: width 640 at value 50 gives 320.
                        mySize.Width = CDbl(txtImgWidth.Text) * (hscrlImgSize.Value / 100)
                        mySize.Height = CDbl(txtImgHeight.Text) * (hscrlImgSize.Value / 100)
                        myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle = mySize
                    End If
                Case "Lock to 4:3"

                    ' The height changes by how far the scrollbar moved in this scroll event (its
                    ' Value is still the old one here). A height of 300 and a move from 0 to 30
                    ' give 330, and the width becomes 440.
                    mySize.Height = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height + e.NewValue - hscrlImgSize.Value
                    Dim myaspect As Decimal = 1.33333333333333D
                    mySize.Width = Convert.ToInt32(CDec(mySize.Height) * myaspect)
                    myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle = mySize

                Case "Lock to 16:9"

                    mySize.Height = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height + e.NewValue - hscrlImgSize.Value
                    ' Convert.ToInt32 rounds to the nearest integer, with halves going to even. A
                    ' height of 360 gives 640, and 361 gives 641.78, which rounds to 642.
                    Dim myaspect As Decimal = 1.77777777777778D
                    mySize.Width = Convert.ToInt32(CDec(mySize.Height) * myaspect)
                    myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle = mySize


                Case "Custom"

            End Select
            ReDraw()
        End If
    End Sub

    ''' <summary>
    ''' Toggles GridVisible. Hiding clears pnl_Child.BackgroundImage, which also removes an image
    ''' set by the alignment-image menu item because it uses the same property; showing calls
    ''' DrawGridOnChild before the refresh.
    ''' </summary>
    Private Sub ShowHideGridToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If GridVisible = True Then
            GridVisible = False
            pnl_Child.BackgroundImage = Nothing
            pnl_Child.Refresh()
        Else
            GridVisible = True
            DrawGridOnChild()
            pnl_Child.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick a bmp, jpg or png file and shows it stretched as pnl_Child's background
    ''' image.
    ''' </summary>
    Private Sub InsertAlignmentImageToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim openFileDialog1 As OpenFileDialog
        openFileDialog1 = New OpenFileDialog
        openFileDialog1.AutoUpgradeEnabled = False
        openFileDialog1.ShowHelp = True
        openFileDialog1.InitialDirectory = "C:\"
        openFileDialog1.Filter = "Image Files|*.bmp;*.jpg;*.png"
        openFileDialog1.RestoreDirectory = True
        Dim rule As DialogResult
        If Not Me Is Nothing Then
            If Not Me.IsDisposed Then
                rule = openFileDialog1.ShowDialog(Me)
                If rule = Windows.Forms.DialogResult.OK Then
                    If openFileDialog1.FileName <> "" Then

                        Dim myImage As Image
                        Dim FileLocation As String = ""

                        FileLocation = openFileDialog1.FileName
                        ' The dialog is disposed once its file name has been copied; on the
                        ' empty-name branch below it is disposed there instead.
                        openFileDialog1.Dispose()
                        openFileDialog1 = Nothing
                        Dim hasIssue As Boolean = False


                        myImage = Nothing
                        Try
                            ' Any exception while loading sets hasIssue and leaves no image, so a
                            ' file that can't be read changes nothing and shows no message.
                            myImage = modGlobals.SafeImageFromFile(FileLocation)
                        Catch ex As Exception
                            hasIssue = True
                            myImage = Nothing
                        End Try

                        If hasIssue = False Then
                            If Not myImage Is Nothing Then
                                ' The panel gets a clone, so the loaded image can be disposed
                                ' straight after without affecting what the panel shows.
                                pnl_Child.BackgroundImage = myImage.Clone
                                pnl_Child.BackgroundImageLayout = ImageLayout.Stretch 'Zoom? D/N Tile or Stretch

                                myImage.Dispose()
                                myImage = Nothing
                            End If
                        End If
                    Else
                        openFileDialog1.Dispose()
                        openFileDialog1 = Nothing
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub btnAddStatCrewObj_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddStatCrewObj.Click
        If cbox_SCFields.SelectedIndex <> -1 Then

        End If
    End Sub

    Private Sub btnAddStatCrewObj2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddStatCrewObj2.Click
        If cbox_SCFields2.SelectedIndex <> -1 Then

        End If
    End Sub


    Private Sub btnAddDynamicText_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddDynamicText1.Click
        If cbox_Data1.SelectedIndex <> -1 Then

        End If
    End Sub

    Private Sub btnAddDynamicText_Click_2(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddDynamicText2.Click
        If cbox_Data2.SelectedIndex <> -1 Then

        End If
    End Sub

    ''' <summary>
    ''' Adds a web-variable text element for the chosen list position; with nothing chosen (-1) the
    ''' click does nothing.
    ''' </summary>
    Private Sub btnAddUsrVBL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddUsrVBL.Click
        If cbox_UsrVbls.SelectedIndex <> -1 Then
            AddWebVBLText(cbox_UsrVbls.SelectedIndex)
        End If

    End Sub

    Private Sub btnAddDateTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddDateTime.Click
        If cbox_DateTime.SelectedIndex <> -1 Then 'date/time add button clicked, an item has been selected from the list...
            AddDateTimeText(cbox_DateTime.SelectedIndex)
        End If
    End Sub

    Private Sub lblZoomDesc_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim nz As Decimal
        If e.Delta > 0 Then nz = nz - 1
        If e.Delta < 0 Then nz = nz + 1
    End Sub

    ''' <summary>
    ''' Applies a typed or picked zoom only when the text is numeric, and CInt rounds halves to
    ''' even, so "75.5" gives 76. The 20 to 400 limits used by ZoomIn and ZoomOut are not applied on
    ''' this path.
    ''' </summary>
    Private Sub cbox_ZoomLevels_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbox_ZoomLevels.SelectedIndexChanged
        If IsNumeric(cbox_ZoomLevels.Text) Then
            pnl_Child.ZoomPercent = CInt(cbox_ZoomLevels.Text)
            CenterPanel()
            pnl_Child.Invalidate()
            CenterPanel()
        End If

    End Sub

    Private Sub btnZoomIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZoomIn.Click
        ZoomIn()
    End Sub

    ''' <summary>
    ''' Raises the zoom by 10 points while it is below 400, so 395 can step to 405, and copies the
    ''' new value into cbox_ZoomLevels.
    ''' </summary>
    Private Sub ZoomIn()
        If pnl_Child.ZoomPercent < 400 Then
            Dim myzoom As Decimal
            pnl_Child.ZoomPercent = pnl_Child.ZoomPercent + 10
            cbox_ZoomLevels.Text = pnl_Child.ZoomPercent.ToString
            myzoom = pnl_Child.ZoomPercent / 100
            pnl_Child.Invalidate()
            CenterPanel()
        End If
        ' ReDraw runs even when the limit blocks the step.
        ReDraw()
    End Sub

    Private Sub btnZoomOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZoomOut.Click
        ZoomOut()
    End Sub

    ''' <summary>
    ''' Lowers the zoom by 10 points while it is above 20, so 25 steps to 15; ReDraw runs either
    ''' way.
    ''' </summary>
    Private Sub ZoomOut()
        If pnl_Child.ZoomPercent > 20 Then
            pnl_Child.ZoomPercent = pnl_Child.ZoomPercent - 10
            cbox_ZoomLevels.Text = pnl_Child.ZoomPercent.ToString
            CenterPanel()
        End If
        ReDraw()
    End Sub

    ''' <summary>
    ''' Steps the width text by 10 for each wheel event, after passing it through glob_Clean4INT32.
    ''' Writing the text raises txtImgWidth's TextChanged, which applies the new width to the
    ''' selected objects.
    ''' </summary>
    Private Sub txtImgWidth_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles txtImgWidth.MouseWheel
        txtImgWidth.Text = glob_Clean4INT32(txtImgWidth.Text)

        If IsNumeric(txtImgWidth.Text) Then
            Dim value As Integer
            value = CInt(txtImgWidth.Text)

            ' Values below 1 are treated as 1, but only written back if a step follows: 0 rolled
            ' up becomes 11. Rolling down does nothing at 1 or 2 and never goes below 1, so 5
            ' becomes 1 and 25 becomes 15.
            If value < 1 Then value = 1
            If e.Delta < 0 Then
                If value > 2 Then
                    value = value - 10
                    If value < 1 Then value = 1
                    txtImgWidth.Text = value.ToString
                End If
            End If
            If e.Delta > 0 Then
                value = value + 10
                txtImgWidth.Text = value.ToString
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies a positive width to every object selected in lstGfxObjs and keeps each one's
    ''' position and height. Non-numeric text and "0" are ignored, and cbox_Aspect is not read here.
    ''' cbox_Aspect_SelectedIndexChanged disables this box in Zoom Current and the lock modes, and
    ''' Fullscreen writes the display width into it, which ends up here.
    ''' </summary>
    Private Sub txtImgWidth_TextChanged_MultiSelect(ByVal sender As Object, ByVal e As EventArgs) Handles txtImgWidth.TextChanged
        If IsNumeric(txtImgWidth.Text) And txtImgWidth.Text <> "0" Then
            ' Rewriting the text inside its own TextChanged raises TextChanged again whenever the
            ' text changes, and that second call works on the rewritten text.
            txtImgWidth.Text = glob_Clean4INT32(txtImgWidth.Text)
            ' -255 marks a failed conversion, such as a number too large for Integer; the later
            ' test needs the value to be both not -255 and above 0.
            Dim value As Integer = -255
            Try
                value = CInt(txtImgWidth.Text)
            Catch ex As Exception
                value = -255
            End Try
            If value <> -255 And value > 0 Then
                Dim z As Integer
                Dim newloc As Point
                For z = 0 To lstGfxObjs.SelectedIndices.Count - 1
                    Dim i As Integer
                    i = lstGfxObjs.SelectedIndices(z)
                    Dim w As Integer = -1
                    Dim h As Integer = -1
                    ' Objects whose position and size can't be read are skipped.
                    If Not ReturnObjectPosition(i, newloc, w, h) Then
                        Continue For
                    End If
                    ' Only objects with a positive width and height are resized; those already at
                    ' the value are skipped.
                    If w > 0 And h > 0 Then
                        If w = value Then 'no change
                            Continue For
                        End If

                        Dim NewRect As New Rectangle(newloc.X, newloc.Y, value, h)
                        SetObject_Size(i, NewRect)

                    End If
                Next
                ' ReDraw runs once after the loop, even when no object changed.
                ReDraw()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the same 10-point wheel stepping as the width box, with the same floor of 1, and its
    ''' write raises the height TextChanged handler.
    ''' </summary>
    Private Sub txtImgHeight_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles txtImgHeight.MouseWheel
        txtImgHeight.Text = glob_Clean4INT32(txtImgHeight.Text)
        If IsNumeric(txtImgHeight.Text) Then
            Dim value As Integer
            value = CInt(txtImgHeight.Text)

            If value < 1 Then value = 1
            If e.Delta < 0 Then
                If value > 2 Then
                    value = value - 10
                    If value < 1 Then value = 1
                    txtImgHeight.Text = value.ToString
                End If
            End If
            If e.Delta > 0 Then
                value = value + 10
                txtImgHeight.Text = value.ToString
            End If
        End If
    End Sub


    ''' <summary>
    ''' Shift+Up adds 10. Shift+Down subtracts 10 only when the value is 20 or more, so keys never
    ''' take the height below 10. e.Handled is set whenever Shift is held, even if the text was not
    ''' numeric.
    ''' </summary>
    Private Sub txtImgHeight_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtImgHeight.KeyDown
        Dim value As Integer = 10

        Select Case e.KeyCode 'If you use LEFT/RIGHT/UP/DOWN the text box loses focus, thus the need for these keydown events
            Case Keys.Up
                If e.Shift Then
                    txtImgHeight.Text = glob_Clean4INT32(txtImgHeight.Text)
                    If IsNumeric(txtImgHeight.Text) Then
                        value = CInt(txtImgHeight.Text)
                        value += 10
                        txtImgHeight.Text = value.ToString
                    End If
                    e.Handled = True
                End If
            Case Keys.Down
                If e.Shift Then

                    txtImgHeight.Text = glob_Clean4INT32(txtImgHeight.Text)
                    If IsNumeric(txtImgHeight.Text) Then
                        value = CInt(txtImgHeight.Text)
                        If value >= 20 Then
                            value = value - 10
                            txtImgHeight.Text = value.ToString
                        End If
                    End If
                    e.Handled = True
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Applies the height to each selected object and works out the width from cbox_Aspect.
    ''' Independent keeps the width, Zoom Current keeps the object's own width-to-height ratio, and
    ''' the lock modes use 4:3 or 16:9. Mode text not listed here, such as Fullscreen, Zoom Original
    ''' or Custom, resizes nothing, although ReDraw still runs.
    ''' </summary>
    Private Sub txtImgHeight_TextChanged_MultiSelect(ByVal sender As Object, ByVal e As EventArgs) Handles txtImgHeight.TextChanged
        If IsNumeric(txtImgHeight.Text) And txtImgHeight.Text <> "0" Then 'no divide by 0 plz!
            Dim value As Integer = -255
            Try
                value = CInt(txtImgHeight.Text)
            Catch ex As Exception
                value = -255
            End Try
            If value <> -255 And value > 0 Then
                Dim z As Integer
                Dim newloc As Point
                For z = 0 To lstGfxObjs.SelectedIndices.Count - 1
                    Dim i As Integer
                    i = lstGfxObjs.SelectedIndices(z)
                    Dim w As Integer = -1
                    Dim h As Integer = -1
                    Dim NewWidth As Integer = 0
                    If Not ReturnObjectPosition(i, newloc, w, h) Then
                        Continue For
                    End If
                    If w > 0 And h > 0 Then
                        Select Case cbox_Aspect.Text
                            Case "Independent"
                                If value = h Then 'no change
                                    Continue For
                                End If

                                Dim NewRect As New Rectangle(newloc.X, newloc.Y, w, value)
                                SetObject_Size(i, NewRect)
                            Case "Zoom Current"
                                Dim myaspect As Decimal
                                ' Example: a 400 by 300 object given height 150 has a ratio of
                                ' about 1.3333, which gives a width of 200.
                                myaspect = CDec(w / h)
                                NewWidth = Convert.ToInt32(CDec(value) * myaspect)

                                If value = h Then 'no change
                                    Continue For
                                End If

                                Dim NewRect As New Rectangle(newloc.X, newloc.Y, NewWidth, value)
                                SetObject_Size(i, NewRect)
                            Case "Lock to 4:3"
                                Dim myaspect As Decimal = 1.33333333333333D
                                ' A height of 480 gives 480 × 1.33333333333333 = 639.99999…, which
                                ' rounds to 640.
                                NewWidth = Convert.ToInt32(CDec(value) * myaspect)

                                ' An object whose height already equals the value is skipped, even
                                ' if its width doesn't match the locked ratio.
                                If value = h Then 'no change
                                    Continue For
                                End If

                                Dim NewRect As New Rectangle(newloc.X, newloc.Y, NewWidth, value)
                                SetObject_Size(i, NewRect)

                            Case "Lock to 16:9"
                                Dim myaspect As Decimal = 1.77777777777778D
                                NewWidth = Convert.ToInt32(CDec(value) * myaspect)
                                If value = h Then 'no change
                                    Continue For
                                End If

                                Dim NewRect As New Rectangle(newloc.X, newloc.Y, NewWidth, value)
                                SetObject_Size(i, NewRect)

                        End Select
                    End If
                Next
                ReDraw()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Compares the trimmed, upper-cased text, so case and outer spaces in the list entries don't
    ''' matter here; the scroll and height handlers compare the exact text instead. In the
    ''' ratio-driven modes only the height box stays editable.
    ''' </summary>
    Private Sub cbox_Aspect_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbox_Aspect.SelectedIndexChanged
        Dim myaspect As String
        myaspect = cbox_Aspect.Text.Trim.ToUpper
        Select Case myaspect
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
                ' Fullscreen leaves each box's Enabled state as it was. Setting the height text
                ' raises the height handler, which has no Fullscreen case; setting the width text
                ' then resizes the selected objects' widths to the display width.
                txtImgHeight.Text = pnl_Child.DisplaySize.Height.ToString
                txtImgWidth.Text = pnl_Child.DisplaySize.Width.ToString
        End Select
    End Sub

    ''' <summary>
    ''' Ties pnl_Child's ruler drawing to the check box.
    ''' </summary>
    Private Sub chkShowAlignGrid_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowAlignGrid.CheckedChanged
        pnl_Child.DrawRuler = chkShowAlignGrid.Checked
    End Sub

    Private Sub tmrResize_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Edits the animation settings of the selected element only when its type is Animated_GIF; the
    ''' dialog is first filled with the four current values.
    ''' </summary>
    Private Sub AnimatedPNGOptionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnimatedPNGOptionsToolStripMenuItem.Click
        If myGfxTemplate.GfxElements IsNot Nothing Then
            If SelectedObjIndex <> -1 Then
                If myGfxTemplate.GfxElements.Length >= SelectedObjIndex + 1 Then
                    If Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF Then

                        Using myFrmAPngOption As New diaAPNG_Options
                            myFrmAPngOption.LoadExisting(myGfxTemplate.GfxElements(SelectedObjIndex).Gif_Animatior.AutoStart, _
                                                         myGfxTemplate.GfxElements(SelectedObjIndex).Gif_Animatior.LoopGif, _
                                                         myGfxTemplate.GfxElements(SelectedObjIndex).Gif_Animatior.BlockChildernUntilFinished, _
                                                         myGfxTemplate.GfxElements(SelectedObjIndex).Gif_Animatior.KeepOpenAtEnd)
                            Dim rule As DialogResult
                            rule = myFrmAPngOption.ShowDialog(Me)
                            If rule = Windows.Forms.DialogResult.OK Or rule = Windows.Forms.DialogResult.Yes Then
                                ' On OK or Yes, AutoStart is set to True whatever value went into
                                ' the dialog, while the other three values come from the dialog's
                                ' properties.
                                myGfxTemplate.GfxElements(SelectedObjIndex).Gif_Animatior.AutoStart = True
                                myGfxTemplate.GfxElements(SelectedObjIndex).Gif_Animatior.LoopGif = myFrmAPngOption.APNG_Loop
                                myGfxTemplate.GfxElements(SelectedObjIndex).Gif_Animatior.BlockChildernUntilFinished = myFrmAPngOption.APNG_BlockChildren
                                myGfxTemplate.GfxElements(SelectedObjIndex).Gif_Animatior.KeepOpenAtEnd = myFrmAPngOption.APNG_KeepOpenAtEnd
                            End If
                            myFrmAPngOption.Close()
                            myFrmAPngOption.Dispose()
                        End Using
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub cbox_SCFields_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbox_SCFields.KeyUp
        If e.KeyCode = Keys.Enter Then
            If cbox_SCFields.SelectedIndex <> -1 Then

            End If
        End If
    End Sub

    Private Sub cbox_SCFields2_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbox_SCFields2.KeyUp
        If e.KeyCode = Keys.Enter Then
            If cbox_SCFields2.SelectedIndex <> -1 Then

            End If
        End If
    End Sub

    Private Sub cbox_Data1_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbox_Data1.KeyUp
        If e.KeyCode = Keys.Enter Then
            If cbox_Data1.SelectedIndex <> -1 Then

            End If
        End If
    End Sub

    Private Sub cbox_Data2_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbox_Data2.KeyUp
        If e.KeyCode = Keys.Enter Then
            If cbox_Data2.SelectedIndex <> -1 Then

            End If
        End If
    End Sub

    Private Sub chkUpdateAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUpdateAll.CheckedChanged

    End Sub

    Private Sub chkApplyRulesInEditor_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkApplyRulesInEditor.CheckedChanged
        ' Tells the panel whether to show rule results while editing, following the check box.
        pnl_Child.ShowRuleResultInEditor = chkApplyRulesInEditor.Checked
    End Sub

    Private Sub btnData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnData.Click
        ' The data dialog is built with this form as its argument and shown modally over it; Using
        ' disposes it when it closes.
        Using RTDForm As New diaTemplateRTD(Me)
            RTDForm.ShowDialog(Me)
        End Using
    End Sub

    Private Sub AlignCentersToolStripMenuItem_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles AlignCentersToolStripMenuItem.MouseDown

    End Sub

End Class
