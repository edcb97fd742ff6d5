' Keeps the form's grid of graphic elements and the elements' positions and sizes in step with the
' loaded template. ListGFXObjs rebuilds the grid from myGfxTemplate.GfxElements, treating grid row
' and list index as the element's array index. The nudge, align, center, distribute and
' full-screen routines read geometry through ReturnObjectPosition and write it back through the
' SetObject_* setters, which apply the bound rules, then call ReDraw. Arrow keys, U/D/L/R key
' presses and drag-and-drop on dgvGfxObjs drive these edits. Rows for live window and BG video
' layer elements can't be dragged or dropped onto.
Option Explicit On

Partial Public Class frmTemplate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds dgvGfxObjs with one row per listed element: column 0 a type-prefixed label, column
    ''' 1 a visibility icon and column 2 a rule icon. Rows are added in element order, so row n is
    ''' element n only while every earlier element produced a row.
    ''' </summary>
    Private Sub ListGFXObjs()
        Dim icnSingleMove As Image
        Dim idxNew As Integer
        Dim Visible As Boolean
        Dim elementDescription As String
        Dim hasRule As Boolean

        'ListBox help: https://msdn.microsoft.com/en-us/library/b7x0w7cw(v=vs.110).aspx

        If myGfxTemplate.GfxElements Is Nothing Then Exit Sub

        ' Old rows are removed only when there is an element array; with Nothing the grid keeps
        ' its previous rows.
        dgvGfxObjs.Rows.Clear()


        'List all graphic elements of the template
        For i = 0 To myGfxTemplate.GfxElements.Length - 1
            ' The first empty slot ends the listing, so no element after a gap gets a row.
            If myGfxTemplate.GfxElements(i) Is Nothing Then
                'Exhausted the list!
                Exit For
            End If

            hasRule = False

            ' An element counts as ruled when its operator, trimmed, is not empty and is not
            ' "NONE" in any letter case.
            If myGfxTemplate.GfxElements(i).Rule.Param_Operator.Trim <> "" And myGfxTemplate.GfxElements(i).Rule.Param_Operator.Trim.ToUpper <> "NONE" Then hasRule = True

            Visible = myGfxTemplate.GfxElements(i).Visible

            elementDescription = ""

            ' Each type maps to a label prefix, e.g. a text object named "Score" shows "T:Score".
            ' A type with no branch below, or a name-only type with an empty name, leaves the
            ' label empty and gets no row.
            If myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Then
                elementDescription = "[Live Window]"
            ElseIf myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Then
                elementDescription = "[BG Video Layer]"
            ElseIf myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.TextObj Then
                elementDescription = "T:" & myGfxTemplate.GfxElements(i).GraphicObjName
            ElseIf myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.RTD1 Then
                elementDescription = "RTD1:" & myGfxTemplate.GfxElements(i).DynamicSRCDesc
            ElseIf myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.RTD2 Then
                elementDescription = "RTD2:" & myGfxTemplate.GfxElements(i).DynamicSRCDesc
            ElseIf myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.RTD3 Then
                elementDescription = "RTD3:" & myGfxTemplate.GfxElements(i).DynamicSRCDesc
            ElseIf myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.RTD4 Then
                elementDescription = "RTD4:" & myGfxTemplate.GfxElements(i).DynamicSRCDesc
            ElseIf myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Then
                elementDescription = "SC1:" & myGfxTemplate.GfxElements(i).DynamicSRCDesc
            ElseIf myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Then
                elementDescription = "SC2:" & myGfxTemplate.GfxElements(i).DynamicSRCDesc
            ElseIf myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.StatCrew_Headshot_Home Or myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.StatCrew_Headshot_Guest Then
                elementDescription = myGfxTemplate.GfxElements(i).GraphicObjName
            ElseIf myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.ImageObj Then
                elementDescription = "PIC:" & myGfxTemplate.GfxElements(i).GraphicObjName
            ElseIf myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF Then
                elementDescription = "APNG:" & myGfxTemplate.GfxElements(i).GraphicObjName
            ElseIf myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.PNG_Sequence Then
                elementDescription = "PNG:" & myGfxTemplate.GfxElements(i).GraphicObjName
            ElseIf myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.WebVariable Then

                ' The description comes from the web variable looked up by number. If that
                ' variable has no description, its number is shown, e.g. "REG:7". If the lookup
                ' returns Nothing, the text is "REG7" with no colon.
                Dim tmpVBL = New clsWebVBLs.classVBL
                tmpVBL = tmpVBL.GetVBL(myGfxTemplate.GfxElements(i).WebVariableNumber)

                If tmpVBL IsNot Nothing Then

                    If tmpVBL.VBLDesc = "" Then
                        elementDescription = "REG:" & myGfxTemplate.GfxElements(i).WebVariableNumber
                    Else
                        elementDescription = "REG:" & tmpVBL.VBLDesc
                    End If

                Else
                    elementDescription = "REG" & myGfxTemplate.GfxElements(i).WebVariableNumber
                End If

                ''object file: clsWebVBLs.vb

            ElseIf myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Then
                ' This instance is created only to read its SystemDateTimeFormats list, and is
                ' dropped after the label is built.
                Dim tmpDateTimeGfx As New clsGFXElement
                ' Only a selection below the length of the format list is shown. For example, with
                ' 5 formats, selections 0 to 4 get a "D/T:" label with the format. Any other selection
                ' gets "D/T:" alone, so the element still gets its row.
                If myGfxTemplate.GfxElements(i).SystemDateTimeSelection >= 0 AndAlso tmpDateTimeGfx.SystemDateTimeFormats.Length >= myGfxTemplate.GfxElements(i).SystemDateTimeSelection + 1 Then
                    elementDescription = "D/T:" & tmpDateTimeGfx.SystemDateTimeFormats(myGfxTemplate.GfxElements(i).SystemDateTimeSelection).ToString
                Else
                    elementDescription = "D/T:"
                End If
                tmpDateTimeGfx = Nothing
            ElseIf myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.PieChart Then
                elementDescription = myGfxTemplate.GfxElements(i).GraphicObjName
            End If

            ' Only elements with a label get a row. Rows are filled through the index that
            ' Rows.Add returns.
            If elementDescription <> "" Then
                idxNew = dgvGfxObjs.Rows.Add()

                dgvGfxObjs.Rows(idxNew).Cells(0).Value = elementDescription

                Dim isLiveWindow As Boolean = False

                ' The live-window test compares the label text, so it depends on the two literal
                ' labels set above.
                If elementDescription = "[Live Window]" OrElse elementDescription = "[BG Video Layer]" Then isLiveWindow = True
                'Visibility
                dgvGfxObjs.Rows(idxNew).Cells(1).ToolTipText = "Visibility"

                ' Live window and BG video layer rows show a transparent 16x16 bitmap instead of a
                ' visibility icon. This keeps the image column filled. A resource that comes back
                ' Nothing leaves the cell unset.
                If isLiveWindow = False Then
                    If Visible Then
                        icnSingleMove = My.Resources.KnobValidGreen_16x16
                        If icnSingleMove IsNot Nothing Then
                            dgvGfxObjs.Rows(idxNew).Cells(1).Value = icnSingleMove
                        End If
                    Else
                        icnSingleMove = My.Resources.KnobCancelRed_16x16
                        If icnSingleMove IsNot Nothing Then
                            dgvGfxObjs.Rows(idxNew).Cells(1).Value = icnSingleMove
                        End If
                    End If
                Else
                    Dim emptyIcon As New Bitmap(16, 16)
                    Using g As Graphics = Graphics.FromImage(emptyIcon)
                        g.Clear(Color.Transparent)
                    End Using
                    dgvGfxObjs.Rows(idxNew).Cells(1).Value = emptyIcon
                End If

                dgvGfxObjs.Rows(idxNew).Cells(2).ToolTipText = "Rules"

                ' Rows without a rule get the same transparent placeholder, so every listed row
                ' has a value in column 2.
                If hasRule Then
                    icnSingleMove = My.Resources.gfxRule_16x16
                    If icnSingleMove IsNot Nothing Then
                        dgvGfxObjs.Rows(idxNew).Cells(2).Value = icnSingleMove
                    End If
                Else
                    Dim emptyIcon As New Bitmap(16, 16)
                    Using g As Graphics = Graphics.FromImage(emptyIcon)
                        g.Clear(Color.Transparent)
                    End Using
                    dgvGfxObjs.Rows(idxNew).Cells(2).Value = emptyIcon
                End If
            End If
        Next

        ' Clearing the selection after the refill means no row looks selected until the user picks
        ' one.
        dgvGfxObjs.ClearSelection()
        dgvGfxObjs.Refresh()

    End Sub

    ''' <summary>
    ''' Copies an element's location into ObjLoc and its rectangle's width and height into ObjWidth
    ''' and ObjHeight, returning True. It returns False, leaving the ByRef outputs untouched, when
    ''' the template, the array or the slot is missing or the index is past the end. The index is
    ''' checked only against the upper bound.
    ''' </summary>
    Private Function ReturnObjectPosition(ByVal idx_ofTemplateElement As Integer, ByRef ObjLoc As Point, Optional ByRef ObjWidth As Integer = -1, Optional ByRef ObjHeight As Integer = -1) As Boolean

        If myGfxTemplate Is Nothing Then Return False
        If myGfxTemplate.GfxElements Is Nothing Then Return False
        If myGfxTemplate.GfxElements.Length <= idx_ofTemplateElement Then Return False
        If myGfxTemplate.GfxElements(idx_ofTemplateElement) Is Nothing Then Return False

        Dim tmpLoc As Point

        tmpLoc.X = myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjLocation.X
        tmpLoc.Y = myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjLocation.Y

        ObjWidth = myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjRectangle.Width
        ObjHeight = myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjRectangle.Height

        ObjLoc = tmpLoc
        Return True

    End Function

    ''' <summary>
    ''' Sets only X and keeps the current Y. A BG video layer or live window moves only while its
    ''' right edge stays inside the parent width. For example, with width 200 and parent width 1920,
    ''' X=1720 is accepted and X=1721 is ignored. Other types take any X.
    ''' </summary>
    Private Sub SetObject_XPosition(ByVal idx_ofTemplateElement As Integer, ByVal New_X_Value As Integer)
        If myGfxTemplate Is Nothing Then Exit Sub
        If myGfxTemplate.GfxElements Is Nothing Then Exit Sub
        If myGfxTemplate.GfxElements.Length <= idx_ofTemplateElement Then Exit Sub
        If myGfxTemplate.GfxElements(idx_ofTemplateElement) Is Nothing Then Exit Sub

        Dim tmpLoc As Point

        tmpLoc.Y = myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjLocation.Y
        tmpLoc.X = New_X_Value

        If myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Or myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Then
            If New_X_Value + myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjRectangle.Width <= myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjParentSize.Width Then
                myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjLocation = tmpLoc
            End If
        Else
            myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjLocation = tmpLoc
        End If

    End Sub
    ''' <summary>
    ''' Same rule as SetObject_XPosition on the vertical axis: only Y changes, and a BG video layer
    ''' or live window moves only if Y plus its height does not exceed the parent height.
    ''' </summary>
    Private Sub SetObject_YPosition(ByVal idx_ofTemplateElement As Integer, ByVal New_Y_Value As Integer)
        If myGfxTemplate Is Nothing Then Exit Sub
        If myGfxTemplate.GfxElements Is Nothing Then Exit Sub
        If myGfxTemplate.GfxElements.Length <= idx_ofTemplateElement Then Exit Sub
        If myGfxTemplate.GfxElements(idx_ofTemplateElement) Is Nothing Then Exit Sub

        Dim tmpLoc As Point
        tmpLoc.Y = New_Y_Value
        tmpLoc.X = myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjLocation.X

        If myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Or myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Then
            If New_Y_Value + myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjRectangle.Height <= myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjParentSize.Height Then
                myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjLocation = tmpLoc
            End If
        Else
            myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjLocation = tmpLoc
        End If

    End Sub
    ''' <summary>
    ''' Replaces the whole stored rectangle, X and Y included, but only when both width and height
    ''' are positive. A zero or negative size is ignored.
    ''' </summary>
    Private Sub SetObject_Size(ByVal idx_ofTemplateElement As Integer, ByVal New_Rec As Rectangle)
        If myGfxTemplate Is Nothing Then Exit Sub
        If myGfxTemplate.GfxElements Is Nothing Then Exit Sub
        If myGfxTemplate.GfxElements.Length <= idx_ofTemplateElement Then Exit Sub
        If myGfxTemplate.GfxElements(idx_ofTemplateElement) Is Nothing Then Exit Sub

        If New_Rec.Width <= 0 Or New_Rec.Height <= 0 Then Exit Sub

        myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjRectangle = New_Rec

    End Sub

    ''' <summary>
    ''' Moves every selected element up one pixel. Each list index is used as the element index. The
    ''' position label is shown only for a single selection and cleared for several.
    ''' </summary>
    Private Sub MoveObjectsUP()
        Dim i As Integer
        Dim pos As Point
        Dim idxElement As Integer
        Dim iW As Integer
        Dim iH As Integer

        For i = 0 To lstGfxObjs.SelectedIndices.Count - 1

            idxElement = lstGfxObjs.SelectedIndices.Item(i)

            ' The Y written back is the read Y minus one. For a BG video layer or live window, the
            ' setter may still refuse it, yet the label shows the new value either way.
            If ReturnObjectPosition(idxElement, pos, iW, iH) Then
                pos.Y -= 1
                SetObject_YPosition(idxElement, pos.Y)
                If lstGfxObjs.SelectedIndices.Count = 1 Then
                    lblPositionDesc.Text = "Position X=" & pos.X.ToString & " Y=" & pos.Y.ToString
                Else
                    lblPositionDesc.Text = ""
                End If
            End If
        Next

        ReDraw()

    End Sub
    ''' <summary>
    ''' Sets every selected element's Y to the average Y, and only when more than one is selected.
    ''' </summary>
    Private Sub AlignTopEdgesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AlignTopEdgesToolStripMenuItem.Click
        Dim i As Integer
        Dim avgT As Integer
        ' -255 marks "no average computed". The move below runs only when avgT differs from it.
        avgT = -255
        Dim t As Integer
        t = 0
        Dim idxElement As Integer
        Dim pos As Point
        Dim iW As Integer
        Dim iH As Integer

        If lstGfxObjs.SelectedIndices.Count > 1 Then
            For i = 0 To lstGfxObjs.SelectedIndices.Count - 1

                idxElement = lstGfxObjs.SelectedIndices.Item(i)
                iW = -1
                iH = -1
                If ReturnObjectPosition(idxElement, pos, iW, iH) Then
                    t += pos.Y
                End If
            Next
            ' The sum covers only elements whose position could be read, but it is divided by the
            ' whole selection count. The Double quotient is rounded to Integer with banker's
            ' rounding: Y values 10 and 15 give 12.5, stored as 12.
            avgT = t / lstGfxObjs.SelectedIndices.Count
        End If

        If Not (avgT = -255) Then
            For i = 0 To lstGfxObjs.SelectedIndices.Count - 1
                idxElement = lstGfxObjs.SelectedIndices.Item(i)
                SetObject_YPosition(idxElement, avgT)
            Next
        End If

        ReDraw()
    End Sub
    ''' <summary>
    ''' Moves every selected element down one pixel, with the same label rule as MoveObjectsUP. Any
    ''' vertical bound comes only from SetObject_YPosition.
    ''' </summary>
    Private Sub MoveObjectsDown()
        Dim i As Integer
        Dim pos As Point
        Dim idxElement As Integer
        Dim iW As Integer
        Dim iH As Integer

        For i = 0 To lstGfxObjs.SelectedIndices.Count - 1

            idxElement = lstGfxObjs.SelectedIndices.Item(i)

            If ReturnObjectPosition(idxElement, pos, iW, iH) Then
                pos.Y += 1
                SetObject_YPosition(idxElement, pos.Y)
                If lstGfxObjs.SelectedIndices.Count = 1 Then
                    lblPositionDesc.Text = "Position X=" & pos.X.ToString & " Y=" & pos.Y.ToString
                Else
                    lblPositionDesc.Text = ""
                End If
            End If
        Next

        ReDraw()
    End Sub
    ''' <summary>
    ''' Moves every selected element left one pixel. Elements already at X=0 or less are skipped, so
    ''' this step never takes X below zero.
    ''' </summary>
    Private Sub MoveObjectsLeft()
        Dim i As Integer
        Dim pos As Point
        Dim idxElement As Integer
        Dim iW As Integer
        Dim iH As Integer

        For i = 0 To lstGfxObjs.SelectedIndices.Count - 1

            idxElement = lstGfxObjs.SelectedIndices.Item(i)

            If ReturnObjectPosition(idxElement, pos, iW, iH) Then

                If pos.X > 0 Then
                    pos.X -= 1
                    SetObject_XPosition(idxElement, pos.X)

                    If lstGfxObjs.SelectedIndices.Count = 1 Then
                        lblPositionDesc.Text = "Position X=" & pos.X.ToString & " Y=" & pos.Y.ToString
                    Else
                        lblPositionDesc.Text = ""
                    End If
                End If

            End If
        Next

        ReDraw()
    End Sub
    ''' <summary>
    ''' Sets every selected element's X to the average X of the selection. It uses the same
    ''' sentinel, the full-count divisor and the same rounding as the top-edge alignment.
    ''' </summary>
    Private Sub AlignLeftEdgesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AlignLeftEdgesToolStripMenuItem.Click
        Dim i As Integer
        Dim avgX As Integer = -255
        Dim x As Integer = 0
        Dim idxElement As Integer
        Dim pos As Point
        Dim iW As Integer
        Dim iH As Integer

        If lstGfxObjs.SelectedIndices.Count > 1 Then
            For i = 0 To lstGfxObjs.SelectedIndices.Count - 1
                idxElement = lstGfxObjs.SelectedIndices.Item(i)
                iW = -1
                iH = -1
                If ReturnObjectPosition(idxElement, pos, iW, iH) Then
                    x += pos.X
                End If
            Next
            ' For example, X values 3 and 8 give 5.5, which banker's rounding stores as 6.
            avgX = x / lstGfxObjs.SelectedIndices.Count
        End If

        If avgX <> -255 Then
            For i = 0 To lstGfxObjs.SelectedIndices.Count - 1
                idxElement = lstGfxObjs.SelectedIndices.Item(i)
                SetObject_XPosition(idxElement, avgX)

                ' This branch always sees more than one selected, because avgX is set only in that
                ' case, so the label is cleared.
                If lstGfxObjs.SelectedIndices.Count = 1 Then
                    lblPositionDesc.Text = "Position X=" & pos.X.ToString & " Y=" & pos.Y.ToString
                Else
                    lblPositionDesc.Text = ""
                End If

            Next
        End If

        ReDraw()

    End Sub
    Private Sub AlignCentersToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AlignCentersToolStripMenuItem.Click
        CenterObjects()
    End Sub
    Private Sub DistributeVerticallyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DistributeVerticallyToolStripMenuItem.Click
        VerticalDistance_Average()
    End Sub
    ''' <summary>
    ''' Aligns the horizontal centers of the selected elements. The average center is found first,
    ''' and then each element's X is set to that center minus half its width.
    ''' </summary>
    Private Sub CenterObjects()
        Dim i As Integer
        Dim avgX As Integer = 0
        Dim x As Integer = 0
        ' -1024 is the "not computed" marker, and it is replaced only when more than one element
        ' is selected.
        Dim centerX As Integer = -1024
        Dim idxElement As Integer
        Dim pos As Point
        Dim iW As Integer
        Dim iH As Integer

        If lstGfxObjs.SelectedIndices.Count > 1 Then
            For i = 0 To lstGfxObjs.SelectedIndices.Count - 1
                idxElement = lstGfxObjs.SelectedIndices.Item(i)
                iW = 0 'ignore
                iH = -1 'ignore
                If ReturnObjectPosition(idxElement, pos, iW, iH) Then
                    ' Each element adds its center, X plus half its width. For example, X=0 with
                    ' W=100 adds 50, and X=200 with W=50 adds 225. Their sum of 275 over 2 gives
                    ' centerX 138 after rounding.
                    x += pos.X + CInt(iW / 2)
                End If
            Next
            centerX = x / lstGfxObjs.SelectedIndices.Count
        End If

        If Not (centerX = -1024) Then
            For i = 0 To lstGfxObjs.SelectedIndices.Count - 1
                idxElement = lstGfxObjs.SelectedIndices.Item(i)
                iW = 0 'ignore
                iH = -1 'ignore
                If ReturnObjectPosition(idxElement, pos, iW, iH) Then
                    ' Continuing the example, the first element's X becomes 138-50=88 and the
                    ' second's becomes 138-25=113. A fractional result is rounded when it is
                    ' stored in the Integer.
                    Dim newX As Integer = centerX - iW / 2
                    SetObject_XPosition(idxElement, newX)
                End If

                If lstGfxObjs.SelectedIndices.Count = 1 Then
                    lblPositionDesc.Text = "Position X=" & pos.X.ToString & " Y=" & pos.Y.ToString
                Else
                    lblPositionDesc.Text = ""
                End If

            Next
        End If

        ReDraw()

    End Sub
    ''' <summary>
    ''' Spaces the selected elements evenly in Y, in top-to-bottom order. The topmost and
    ''' bottommost keep their Y. The ones in between are placed at the top Y plus 1, 2, ... times
    ''' the spacing.
    ''' </summary>
    Private Sub VerticalDistance_Average()
        'check that more than one objecet has been selected
        If lstGfxObjs.SelectedIndices Is Nothing Then Exit Sub

        ' Boxes record both the rectangle and the element index, so the sort by Y does not lose
        ' track of which element each box moves.
        Dim i As Integer = 0
        Dim myBoxes As List(Of CustomRectangle) = New List(Of CustomRectangle)

        If lstGfxObjs.SelectedIndices.Count > 1 Then
            'get bounding box coordinates of each selected object
            For i = 0 To lstGfxObjs.SelectedIndices.Count - 1


                Dim idxElement As Integer = lstGfxObjs.SelectedIndices.Item(i)
                Dim operatingLoc As New Point
                Dim iW As Integer
                Dim iH As Integer

                ' Only elements whose position can be read are collected, so myBoxes can hold
                ' fewer boxes than the selection.
                If ReturnObjectPosition(idxElement, operatingLoc, iW, iH) Then
                    Dim rec As New System.Drawing.Rectangle(operatingLoc, New Drawing.Size(iW, iH))
                    Dim tmpCust As New CustomRectangle
                    tmpCust._Rectangle = rec
                    tmpCust._Index = idxElement
                    myBoxes.Add(tmpCust)
                End If

            Next

            ' The boxes are sorted by Y. With only two boxes the spacing is 0 and both keep
            ' their position.
            myBoxes.Sort(Function(a, b) a._Rectangle.Y.CompareTo(b._Rectangle.Y))
            If myBoxes IsNot Nothing AndAlso myBoxes.Count > 1 Then

                Dim spacingValue As Integer = -1

                ' For Y values 10, 30 and 100, the spacing is (100-10)/2=45. For 0, 5, 20 and 60,
                ' it is 60/3=20.
                spacingValue = CalcAverageSpacing(myBoxes)

                Dim staticY As Integer
                Dim idxElement As Integer

                ' The topmost box is written back with its own Y, so it does not move. The running
                ' Y then starts one spacing below it.
                staticY = myBoxes(0)._Rectangle.Y
                idxElement = myBoxes(0)._Index
                SetObject_YPosition(idxElement, staticY)

                staticY += spacingValue

                ' A negative spacing from CalcAverageSpacing leaves the middle boxes where
                ' they are.
                If spacingValue >= 0 Then
                    ' The middle boxes get top+spacing, top+2*spacing and so on. In the four-box
                    ' example, Y 5 becomes 20 and Y 20 becomes 40. With two boxes this loop does
                    ' not run.
                    For i = 1 To myBoxes.Count - 2
                        If Not (i <= 0) Then
                            If Not (myBoxes(i) Is Nothing) Then
                                idxElement = myBoxes(i)._Index
                                SetObject_YPosition(idxElement, staticY)
                                staticY += spacingValue
                            End If
                        End If
                    Next
                End If

                ' The bottom box is written back with its own Y, which pins the far end of the
                ' spread.
                staticY = myBoxes(myBoxes.Count - 1)._Rectangle.Y
                idxElement = myBoxes(myBoxes.Count - 1)._Index
                SetObject_YPosition(idxElement, staticY)

            End If

            ReDraw()
        End If
    End Sub
    ''' <summary>
    ''' Returns the Y range of the boxes divided by the number of gaps, which is the count minus
    ''' one. Fewer than three boxes, or Nothing, give 0.
    ''' </summary>
    Private Function CalcAverageSpacing(ByVal Boxes As List(Of CustomRectangle)) As Integer
        If Boxes Is Nothing Then Return 0
        If Boxes.Count < 3 Then Return 0 'need three boxes for this math to work

        Dim lowest_Y As Integer = Integer.MaxValue
        Dim highest_Y As Integer = Integer.MinValue

        Dim i As Integer = 0

        ' Empty entries are skipped when finding the minimum and maximum Y. They still count
        ' toward the divisor.
        For i = 0 To Boxes.Count - 1
            If Not Boxes(i) Is Nothing Then
                If Boxes(i)._Rectangle.Y < lowest_Y Then
                    lowest_Y = Boxes(i)._Rectangle.Y
                End If

                If Boxes(i)._Rectangle.Y > highest_Y Then
                    highest_Y = Boxes(i)._Rectangle.Y
                End If
            End If
        Next


        ' Highest can be below lowest only when no box was counted.
        If highest_Y < lowest_Y Then
            lowest_Y += 10
        End If


        Dim totalY As Integer = highest_Y - lowest_Y
        Dim avgSpacing As Integer = 0

        Try
            ' The Double quotient is rounded when it is stored, e.g. a range of 91 over 2 gaps
            ' gives 45.5, stored as 46.
            avgSpacing = totalY / (Boxes.Count - 1)
        Catch ex As Exception
            avgSpacing = 0
        End Try

        Return avgSpacing

    End Function
    ''' <summary>
    ''' Moves every selected element right one pixel. For a BG video layer or live window, the
    ''' setter stops it at the parent's right edge.
    ''' </summary>
    Private Sub MoveObjectsRight()
        Dim i As Integer
        Dim pos As Point
        Dim idxElement As Integer
        Dim iW As Integer
        Dim iH As Integer

        For i = 0 To lstGfxObjs.SelectedIndices.Count - 1

            idxElement = lstGfxObjs.SelectedIndices.Item(i)

            If ReturnObjectPosition(idxElement, pos, iW, iH) Then
                pos.X += 1
                SetObject_XPosition(idxElement, pos.X)
                If lstGfxObjs.SelectedIndices.Count = 1 Then
                    lblPositionDesc.Text = "Position X=" & pos.X.ToString & " Y=" & pos.Y.ToString
                Else
                    lblPositionDesc.Text = ""
                End If
            End If
        Next

        ReDraw()
    End Sub
    Private Sub ResizeFullScreenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResizeFullScreenToolStripMenuItem.Click
        ResizeObjectFullScreen()
    End Sub
    ''' <summary>
    ''' Makes every selected element fill the template's parent canvas and moves it to 0,0.
    ''' </summary>
    Private Sub ResizeObjectFullScreen()
        Dim i As Integer
        Dim idxElement As Integer
        Dim rec As Rectangle

        For i = 0 To lstGfxObjs.SelectedIndices.Count - 1
            idxElement = lstGfxObjs.SelectedIndices.Item(i)

            rec = New Rectangle(0, 0, myGfxTemplate.ParentCanvas.Width, myGfxTemplate.ParentCanvas.Height)
            ' The size is stored before the position, so the edge check that SetObject_XPosition
            ' and SetObject_YPosition make for live window and BG video layer elements uses the
            ' new width and height.
            SetObject_Size(idxElement, rec)
            SetObject_XPosition(idxElement, 0)
            SetObject_YPosition(idxElement, 0)
        Next
        ReDraw()

    End Sub
    ''' <summary>
    ''' Maps keys sent to the grid to element edits. Ctrl+Up and Ctrl+Down call the list-order
    ''' routines with -1, and plain arrows nudge the selected elements by one pixel. Any other key
    ''' gets the base handling.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean


        ' Only keys sent to the grid are handled here. Keys for any other window go to the base
        ' handling at once.
        If Not (msg.HWnd = dgvGfxObjs.Handle) Then Return MyBase.ProcessCmdKey(msg, keyData)

        ' Ctrl+arrow must be tested before the plain arrow, because both branches check the exact
        ' key combination and the plain-arrow cases come after.
        If keyData = Keys.Control + Keys.Up Then
            MoveGfxObj_UPList(-1)
        ElseIf keyData = Keys.Up Then
            MoveObjectsUP()
            ProcessCmdKey = True
            Exit Function
        ElseIf keyData = Keys.Control + Keys.Down Then
            MoveGfxObj_DOWNList(-1)
        ElseIf keyData = Keys.Down Then
            MoveObjectsDown()
        ElseIf keyData = Keys.Right Then
            MoveObjectsRight()
        ElseIf keyData = Keys.Left Then
            MoveObjectsLeft()
        Else
            Return MyBase.ProcessCmdKey(msg, keyData)
        End If

        ' Every arrow key that reaches this point while the grid has focus is reported as handled.
        ' The grid's own arrow-key row movement therefore does not run.
        ProcessCmdKey = True

    End Function

    ''' <summary>
    ''' Lets the letters U, D, L and R, in either case, nudge the element at SelectedObjIndex by one
    ''' pixel. No edge checks are made here.
    ''' </summary>
    Private Sub dgvGfxObjs_KeyPress(sender As Object, e As KeyPressEventArgs) Handles dgvGfxObjs.KeyPress

        If SelectedObjIndex < 0 Then Return

        ' The key is marked handled before the letter is looked at. While an element is selected,
        ' the grid therefore ignores every typed character, not only the four letters.
        e.Handled = True

        Dim posGfxObj As Point

        Dim err As Boolean = False

        Try
            ' A failed read of the element resets SelectedObjIndex to -1. Later key presses then
            ' return at once until a new selection is made.
            posGfxObj = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation
        Catch ex As Exception
            SelectedObjIndex = -1
            err = True
        End Try

        If err = True Then Exit Sub

        Select Case UCase(CStr(e.KeyChar))
            Case "U"
                'Up
                posGfxObj.Y -= 1
                myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation = posGfxObj
            Case "D"
                'Down
                posGfxObj.Y += 1
                myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation = posGfxObj
            Case "L"
                'Left
                posGfxObj.X -= 1
                myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation = posGfxObj
            Case "R"
                'Right
                posGfxObj.X += 1
                myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation = posGfxObj
        End Select

        ' The list selection is moved to the edited element only for indices above 0 that are
        ' inside the list's range.
        If SelectedObjIndex <> 0 And SelectedObjIndex <> -1 And SelectedObjIndex <= lstGfxObjs.Items.Count - 1 Then
            lstGfxObjs.SelectedIndex = SelectedObjIndex
        End If

        ReDraw()

    End Sub

    ''' <summary>
    ''' Completes a row drag that dgvGfxObjs_MouseDown started. The dragged data is the source row
    ''' index as an Int32, and the row under the drop point is the target.
    ''' </summary>
    Private Sub dgvGfxObjs_DragDrop(sender As Object, e As DragEventArgs) Handles dgvGfxObjs.DragDrop

        ' The mouse locations are relative to the screen, so they must be 
        ' converted to client coordinates.
        Dim clientPoint As Point = dgvGfxObjs.PointToClient(New Point(e.X, e.Y))

        ' Get the row index of the item the mouse is below. 
        Dim intNewIdx As Integer
        intNewIdx = dgvGfxObjs.HitTest(clientPoint.X, clientPoint.Y).RowIndex

        ' A drop below the last row targets the last row. A drop anywhere else outside the rows,
        ' or on a grid with no visible last row, does nothing.
        If intNewIdx < 0 OrElse intNewIdx >= dgvGfxObjs.Rows.Count Then
            Dim lastRowRect As Rectangle = dgvGfxObjs.GetRowDisplayRectangle(dgvGfxObjs.Rows.Count - 1, False)
            If lastRowRect.Height > 0 AndAlso clientPoint.Y > lastRowRect.Bottom Then
                intNewIdx = dgvGfxObjs.Rows.Count - 1
            Else
                Exit Sub
            End If
        End If

        Dim idxOld As Integer = CInt(e.Data.GetData(GetType(System.Int32)))

        If idxOld <> intNewIdx Then
            ' The move happens only when neither the source nor the target is a live window or BG
            ' video layer. Out-of-range or empty slots pass this test, so the range checks here do
            ' not block the move.
            If idxOld < 0 OrElse idxOld >= myGfxTemplate.GfxElements.Length OrElse myGfxTemplate.GfxElements(idxOld) Is Nothing OrElse (myGfxTemplate.GfxElements(idxOld).GraphicObjType <> clsGFXElement.ObjTypes.LiveWindow AndAlso myGfxTemplate.GfxElements(idxOld).GraphicObjType <> clsGFXElement.ObjTypes.BG_VideoLayer) Then
                If intNewIdx < 0 OrElse intNewIdx >= myGfxTemplate.GfxElements.Length OrElse myGfxTemplate.GfxElements(intNewIdx) Is Nothing OrElse (myGfxTemplate.GfxElements(intNewIdx).GraphicObjType <> clsGFXElement.ObjTypes.LiveWindow AndAlso myGfxTemplate.GfxElements(intNewIdx).GraphicObjType <> clsGFXElement.ObjTypes.BG_VideoLayer) Then
                    MoveGfxObj_Direct(idxOld, intNewIdx)
                    ' The drag marker is reset only after a completed move. Refused drops leave
                    ' dragRowIndex as MouseDown set it.
                    dragRowIndex = -1
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the move cursor only for data carrying an Int32, which is the row index placed by
    ''' MouseDown. Any other dragged data is refused.
    ''' </summary>
    Private Sub dgvGfxObjs_DragOver(sender As Object, e As DragEventArgs) Handles dgvGfxObjs.DragOver

        If e.Data.GetDataPresent(GetType(System.Int32)) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If

    End Sub

    ''' <summary>
    ''' A right click goes to the right-click handler. A left click goes to the left-click handler
    ''' and may then start a row drag.
    ''' </summary>
    Private Sub dgvGfxObjs_MouseDown(sender As Object, e As MouseEventArgs) Handles dgvGfxObjs.MouseDown
        Dim hitInfo As DataGridView.HitTestInfo = dgvGfxObjs.HitTest(e.X, e.Y)
        If (e.Button = MouseButtons.Right) Then
            lstGfxObjs_RightClick_Handler()
        Else
            If (e.Button = MouseButtons.Left) Then
                lstGfxObjs_LeftClick_Handler()
                ' The drag starts only on a real row outside column 1, the visibility column,
                ' whose element exists. Live window and BG video layer rows never start a drag.
                If (hitInfo.RowIndex >= 0 AndAlso hitInfo.RowIndex < dgvGfxObjs.Rows.Count) AndAlso hitInfo.ColumnIndex <> 1 AndAlso hitInfo.RowIndex < myGfxTemplate.GfxElements.Length AndAlso myGfxTemplate.GfxElements(hitInfo.RowIndex) IsNot Nothing Then
                    If myGfxTemplate.GfxElements(hitInfo.RowIndex).GraphicObjType <> clsGFXElement.ObjTypes.LiveWindow AndAlso myGfxTemplate.GfxElements(hitInfo.RowIndex).GraphicObjType <> clsGFXElement.ObjTypes.BG_VideoLayer Then
                        Me.dragRowIndex = hitInfo.RowIndex
                        ' DoDragDrop does not return until the drop or cancel is finished, so
                        ' dgvGfxObjs_DragDrop runs while this handler is still in progress.
                        Me.dgvGfxObjs.DoDragDrop(CType(hitInfo.RowIndex, Object), DragDropEffects.Move)
                    End If
                End If
            End If
        End If
    End Sub
End Class
