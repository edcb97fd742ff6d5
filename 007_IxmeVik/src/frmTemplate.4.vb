' Shows the elements of the current graphics template in a list box and lets the user nudge,
' align, resize and reorder them from the keyboard, the context menu and drag-and-drop. Data flows
' from the myGfxTemplate.GfxElements array into lstGfxObjs, and the list positions are then used
' directly as array indexes. The move, align and resize commands read each selected element
' through ReturnObjectPosition, write it back through the SetObject_ helpers, and call ReDraw once
' at the end. The list selection, the SelectedObjIndex field and the template array are state
' shared by every handler here.
#Region "frmTemplate Imports"
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Drawing

#End Region

Partial Public Class frmTemplate
    Inherits System.Windows.Forms.Form

#Region " Declarations"
    ''' <summary>
    ''' Index into GfxElements of the element the keyboard handlers act on; a negative value means
    ''' no element, and the handlers check it against the array before use.
    ''' </summary>
    Dim SelectedObjIndex As Integer
#End Region

#Region "List GFX Template Objects"
    ''' <summary>
    ''' Rebuilds lstGfxObjs so that entry N stands for GfxElements(N), with a short type prefix and
    ''' the element's name or data-source description; the index-based methods below depend on each
    ''' element adding exactly one entry.
    ''' </summary>
    Private Sub ListGFXObjs()
        If myGfxTemplate.GfxElements Is Nothing = True Then
            Exit Sub
        End If

        ' The list is emptied before refilling so repeated calls don't stack duplicate entries.
        lstGfxObjs.Items.Clear()
        Dim h As Integer = 0
        Dim I As Integer = 0
        Dim myStarPadding As String


        ' Walks the array from the start and stops at the first empty slot, so any elements stored
        ' after a Nothing entry are not listed.
        For h = I To (myGfxTemplate.GfxElements.Length - 1)
            If myGfxTemplate.GfxElements(h) Is Nothing = True Then Exit For
            myStarPadding = ""
            ' A star marks elements that carry a rule: the operator text, trimmed, must be
            ' non-blank and not "NONE" in any case, so " none " gets no star while ">" does.
            If (myGfxTemplate.GfxElements(h).Rule.Param_Operator.Trim <> "") And (myGfxTemplate.GfxElements(h).Rule.Param_Operator.Trim.ToUpper <> "NONE") Then
                myStarPadding = "*"
            End If
            If myGfxTemplate.GfxElements(h).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Then
                lstGfxObjs.Items.Add("[Live Window]")
                ' The selection is reset after every add, so the list comes back with nothing
                ' selected.
                lstGfxObjs.SelectedIndex = -1
            End If

            If myGfxTemplate.GfxElements(h).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Then
                lstGfxObjs.Items.Add("[BG Video Layer]")
                lstGfxObjs.SelectedIndex = -1
            End If

            If myGfxTemplate.GfxElements(h).GraphicObjType = clsGFXElement.ObjTypes.TextObj Then
                lstGfxObjs.Items.Add("T:" & myGfxTemplate.GfxElements(h).GraphicObjName & myStarPadding)
                lstGfxObjs.SelectedIndex = -1
            End If

            If myGfxTemplate.GfxElements(h).GraphicObjType = clsGFXElement.ObjTypes.RTD1 Then
                lstGfxObjs.Items.Add("RTD1" & myGfxTemplate.GfxElements(h).DynamicSRCDesc & myStarPadding)
                lstGfxObjs.SelectedIndex = -1
            End If

            If myGfxTemplate.GfxElements(h).GraphicObjType = clsGFXElement.ObjTypes.RTD2 Then
                lstGfxObjs.Items.Add("RTD2:" & myGfxTemplate.GfxElements(h).DynamicSRCDesc & myStarPadding)
                lstGfxObjs.SelectedIndex = -1
            End If

            If myGfxTemplate.GfxElements(h).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Then
                lstGfxObjs.Items.Add("SC1:" & myGfxTemplate.GfxElements(h).DynamicSRCDesc & myStarPadding)
                lstGfxObjs.SelectedIndex = -1
            End If

            If myGfxTemplate.GfxElements(h).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Then
                lstGfxObjs.Items.Add("SC2:" & myGfxTemplate.GfxElements(h).DynamicSRCDesc & myStarPadding)
                lstGfxObjs.SelectedIndex = -1
            End If

            If (myGfxTemplate.GfxElements(h).GraphicObjType = clsGFXElement.ObjTypes.StatCrew_Headshot_Home) Or (myGfxTemplate.GfxElements(h).GraphicObjType = clsGFXElement.ObjTypes.StatCrew_Headshot_Guest) Then
                lstGfxObjs.Items.Add(myGfxTemplate.GfxElements(h).GraphicObjName & myStarPadding)
                lstGfxObjs.SelectedIndex = -1
            End If

            If myGfxTemplate.GfxElements(h).GraphicObjType = clsGFXElement.ObjTypes.ImageObj Then
                lstGfxObjs.Items.Add("PIC:" & myGfxTemplate.GfxElements(h).GraphicObjName & myStarPadding)
                lstGfxObjs.SelectedIndex = -1
            End If

            If myGfxTemplate.GfxElements(h).GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF Then
                lstGfxObjs.Items.Add("APNG:" & myGfxTemplate.GfxElements(h).GraphicObjName & myStarPadding)
                lstGfxObjs.SelectedIndex = -1
            End If

            If myGfxTemplate.GfxElements(h).GraphicObjType = clsGFXElement.ObjTypes.PNG_Sequence Then
                lstGfxObjs.Items.Add("PNG:" & myGfxTemplate.GfxElements(h).GraphicObjName & myStarPadding)
                lstGfxObjs.SelectedIndex = -1
            End If

            If myGfxTemplate.GfxElements(h).GraphicObjType = clsGFXElement.ObjTypes.WebVariable Then
                ' The label comes from the web variable registry entry for the element's variable
                ' number, using its description when it is set and otherwise the number itself.
                Dim myVBL As clsWebVBLs.classVBL
                myVBL = New clsWebVBLs.classVBL
                myVBL = myVBL.GetVBL(myGfxTemplate.GfxElements(h).WebVariableNumber)
                If myVBL IsNot Nothing Then
                    If myVBL.VBLDesc = "" Then
                        lstGfxObjs.Items.Add("REG:" & myGfxTemplate.GfxElements(h).WebVariableNumber & myStarPadding)
                    Else
                        lstGfxObjs.Items.Add("REG:" & myVBL.VBLDesc & myStarPadding)
                    End If
                Else
                    ' No registry entry was returned for this number, so the raw number is shown
                    ' instead.
                    lstGfxObjs.Items.Add("REG" & myGfxTemplate.GfxElements(h).WebVariableNumber & myStarPadding)
                End If
            End If

            If myGfxTemplate.GfxElements(h).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Then
                ' A fresh element is created only to read the SystemDateTimeFormats list, which
                ' the stored selection indexes into.
                Dim myTmpGfxElement As clsGFXElement
                myTmpGfxElement = New clsGFXElement
                ' The stored selection is a zero-based index into the format list. For example,
                ' selection 2 needs at least 3 formats. A selection outside the list adds "D/T:" alone.
                If myGfxTemplate.GfxElements(h).SystemDateTimeSelection >= 0 AndAlso myTmpGfxElement.SystemDateTimeFormats.Length >= CInt(myGfxTemplate.GfxElements(h).SystemDateTimeSelection + 1) Then
                    lstGfxObjs.Items.Add("D/T:" & myTmpGfxElement.SystemDateTimeFormats(myGfxTemplate.GfxElements(h).SystemDateTimeSelection).ToString & myStarPadding)
                Else
                    lstGfxObjs.Items.Add("D/T:" & myStarPadding)
                End If
                myTmpGfxElement = Nothing
            End If

            If myGfxTemplate.GfxElements(h).GraphicObjType = clsGFXElement.ObjTypes.PieChart Then
                lstGfxObjs.Items.Add(myGfxTemplate.GfxElements(h).GraphicObjName)
                lstGfxObjs.SelectedIndex = -1
            End If

        Next

        If lstGfxObjs.Items.Count >= 1 Then
        End If
    End Sub

    ''' <summary>
    ''' Copies an element's location into ObjLoc and its rectangle size into the optional width and
    ''' height, returning True only when the template, the array and the slot all exist.
    ''' </summary>
    Private Function ReturnObjectPosition(ByVal idx_ofTemplateElement As Integer, ByRef ObjLoc As Point, Optional ByRef ObjWidth As Integer = -1, Optional ByRef ObjHeight As Integer = -1) As Boolean
        Dim myPoint As Point
        If myGfxTemplate IsNot Nothing Then
            If Not myGfxTemplate.GfxElements Is Nothing Then
                ' Only the upper bound is checked here, so callers must pass an index of zero or
                ' more.
                If myGfxTemplate.GfxElements.Length > idx_ofTemplateElement Then
                    If Not myGfxTemplate.GfxElements(idx_ofTemplateElement) Is Nothing Then
                        myPoint.X = myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjLocation.X
                        myPoint.Y = myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjLocation.Y
                        ObjWidth = myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjRectangle.Width
                        ObjHeight = myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjRectangle.Height
                        ObjLoc = myPoint
                        Return True
                    Else
                        ' Nothing converts to False for a Boolean result, so every failure path
                        ' returns False and leaves ObjLoc unchanged.
                        Return Nothing
                    End If
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Replaces only the X of an element's location, keeping its Y; for video-layer and live-window
    ''' elements the move must keep the right edge inside the parent width.
    ''' </summary>
    Private Sub SetObject_XPosition(ByVal idx_ofTemplateElement As Integer, ByVal New_X_Value As Integer)
        Dim myPoint As Point
        If myGfxTemplate IsNot Nothing Then
            If Not myGfxTemplate.GfxElements Is Nothing Then
                If myGfxTemplate.GfxElements.Length > idx_ofTemplateElement Then
                    If Not myGfxTemplate.GfxElements(idx_ofTemplateElement) Is Nothing Then
                        myPoint.Y = myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjLocation.Y

                        myPoint.X = New_X_Value

                        ' For example, with a parent width of 1920 and an element width of 640,
                        ' X=1280 is accepted (1920 <= 1920) but X=1281 is rejected.
                        If (myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer) Or (myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow) Then
                            If (New_X_Value + myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjRectangle.Width) <= myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjParentSize.Width Then
                                myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjLocation = myPoint
                            Else
                                ' A rejected move is dropped, not clamped, and nothing lower than
                                ' zero is checked here.
                                Exit Sub
                            End If
                        Else
                            myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjLocation = myPoint
                        End If

                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Y counterpart of SetObject_XPosition: keeps X and, for video-layer and live-window elements,
    ''' applies the new Y only if the bottom edge stays within the parent height.
    ''' </summary>
    Private Sub SetObject_YPosition(ByVal idx_ofTemplateElement As Integer, ByVal New_Y_Value As Integer)
        Dim myPoint As Point
        If myGfxTemplate IsNot Nothing Then
            If Not myGfxTemplate.GfxElements Is Nothing Then
                If myGfxTemplate.GfxElements.Length > idx_ofTemplateElement Then
                    If Not myGfxTemplate.GfxElements(idx_ofTemplateElement) Is Nothing Then

                        myPoint.Y = New_Y_Value
                        myPoint.X = myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjLocation.X
                        If (myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer) Or (myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow) Then
                            If (New_Y_Value + myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjRectangle.Height) <= myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjParentSize.Height Then
                                myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjLocation = myPoint
                            Else
                                Exit Sub
                            End If
                        Else
                            myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjLocation = myPoint
                        End If

                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Replaces the element's whole rectangle, its X and Y included, with New_Rec.
    ''' </summary>
    Private Sub SetObject_Size(ByVal idx_ofTemplateElement As Integer, ByVal New_Rec As Rectangle)
        If myGfxTemplate IsNot Nothing Then
            If Not myGfxTemplate.GfxElements Is Nothing Then
                If myGfxTemplate.GfxElements.Length > idx_ofTemplateElement Then
                    If Not myGfxTemplate.GfxElements(idx_ofTemplateElement) Is Nothing Then
                        ' A zero or negative width or height is ignored, so an element can't be
                        ' collapsed to nothing.
                        If (New_Rec.Width > 0) And (New_Rec.Height > 0) Then myGfxTemplate.GfxElements(idx_ofTemplateElement).GraphicObjRectangle = New_Rec
                    End If
                End If
            End If
        End If
    End Sub

#End Region

#Region "INPUT HANDLERS"

    ''' <summary>
    ''' Moves every selected list entry up by one pixel, using each list index as the element index.
    ''' </summary>
    Private Sub MoveObjectsUP()
        Dim i As Integer = 0
        Dim idx As Integer
        Dim myPoint As Point

        For i = 0 To (lstGfxObjs.SelectedIndices.Count - 1)
            idx = lstGfxObjs.SelectedIndices.Item(i)
            If ReturnObjectPosition(idx, myPoint) Then
                myPoint.Y = myPoint.Y - 1
                SetObject_YPosition(idx, myPoint.Y)

                ' The coordinates are shown only for a single selection; with several the label is
                ' cleared because there is no one position to show.
                If lstGfxObjs.SelectedIndices.Count = 1 Then
                    lblPositionDesc.Text = "Position X=" & myPoint.X.ToString & " Y=" & myPoint.Y.ToString
                Else
                    lblPositionDesc.Text = ""
                End If

            End If
        Next
        ' One redraw after the loop, not one per element.
        ReDraw()
    End Sub

    ''' <summary>
    ''' Snaps all selected elements to the average top edge of the selection.
    ''' </summary>
    Private Sub AlignTopEdgesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AlignTopEdgesToolStripMenuItem.Click
        'FIND AVG LOCATION OF TOP EDGE OF SELECTED GFX OBJECTS
        Dim i As Integer = 0
        Dim idx As Integer
        ' -255 is a sentinel for "no target computed"; while it stays, the second loop is skipped.
        Dim nextYPos As Integer = -255
        Dim myAvgLoc As Integer = 0
        Dim myPoint As Point

        ' With zero or one item selected, the jump leaves the sentinel in place, so nothing moves
        ' and only the redraw runs.
        If lstGfxObjs.SelectedIndices.Count <= 1 Then GoTo SetTopEdges

        For i = 0 To (lstGfxObjs.SelectedIndices.Count - 1)
            idx = lstGfxObjs.SelectedIndices.Item(i)
            If ReturnObjectPosition(idx, myPoint) Then
                myAvgLoc = myAvgLoc + myPoint.Y
            End If
        Next

        ' The sum is divided by the full selection count, so an element whose position can't be
        ' read adds 0 but still counts. CInt rounds halves to even: tops at 10 and 15 give 12.5
        ' and become 12.
        nextYPos = CInt(myAvgLoc / lstGfxObjs.SelectedIndices.Count)
SetTopEdges:
        If nextYPos <> -255 Then
            For i = 0 To (lstGfxObjs.SelectedIndices.Count - 1)
                idx = lstGfxObjs.SelectedIndices.Item(i)
                SetObject_YPosition(idx, nextYPos)
            Next
        End If

        ReDraw()
    End Sub

    ''' <summary>
    ''' Same as MoveObjectsUP but one pixel down; SetObject_YPosition decides whether a video-layer
    ''' or live-window element may move.
    ''' </summary>
    Private Sub MoveObjectsDown()
        Dim i As Integer = 0
        Dim idx As Integer
        Dim myPoint As Point

        For i = 0 To (lstGfxObjs.SelectedIndices.Count - 1)
            idx = lstGfxObjs.SelectedIndices.Item(i)
            If ReturnObjectPosition(idx, myPoint) Then
                myPoint.Y = myPoint.Y + 1

                SetObject_YPosition(idx, myPoint.Y)
                If lstGfxObjs.SelectedIndices.Count = 1 Then
                    lblPositionDesc.Text = "Position X=" & myPoint.X.ToString & " Y=" & myPoint.Y.ToString
                Else
                    lblPositionDesc.Text = ""
                End If
            End If

        Next
        ReDraw()
    End Sub

    ''' <summary>
    ''' Moves each selected element one pixel left.
    ''' </summary>
    Private Sub MoveObjectsLeft()
        Dim i As Integer = 0
        Dim idx As Integer
        Dim myPoint As Point

        For i = 0 To (lstGfxObjs.SelectedIndices.Count - 1)
            idx = lstGfxObjs.SelectedIndices.Item(i)
            If ReturnObjectPosition(idx, myPoint) Then
                ' X stops at zero: an element already at X=0 is skipped, and its label is left as
                ' it was.
                If myPoint.X > 0 Then
                    myPoint.X = myPoint.X - 1

                    SetObject_XPosition(idx, myPoint.X)
                    If lstGfxObjs.SelectedIndices.Count = 1 Then
                        lblPositionDesc.Text = "Position X=" & myPoint.X.ToString & " Y=" & myPoint.Y.ToString
                    Else
                        lblPositionDesc.Text = ""
                    End If
                End If
            End If

        Next
        ReDraw()
    End Sub

    ''' <summary>
    ''' Snaps all selected elements to the average left edge, with the same sentinel and
    ''' single-selection jump as the top-edge version.
    ''' </summary>
    Private Sub AlignLeftEdgesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AlignLeftEdgesToolStripMenuItem.Click
        'FIND AVG LOCATION OF LEFT EDGE OF SELECTED GFX OBJECTS
        Dim i As Integer = 0
        Dim idx As Integer
        Dim nextXPos As Integer = -255
        Dim myAvgLoc As Integer = 0
        Dim myPoint As Point
        Dim myNewLoc As Point

        If lstGfxObjs.SelectedIndices.Count <= 1 Then GoTo SetTopEdges

        For i = 0 To (lstGfxObjs.SelectedIndices.Count - 1)
            idx = lstGfxObjs.SelectedIndices.Item(i)
            If ReturnObjectPosition(idx, myPoint) Then
                myAvgLoc = myAvgLoc + myPoint.X
            End If
        Next

        ' Worked example: left edges 100, 200 and 301 sum to 601, and 601/3 = 200.33, which CInt
        ' turns into 200.
        nextXPos = CInt(myAvgLoc / lstGfxObjs.SelectedIndices.Count)
SetTopEdges:
        If nextXPos <> -255 Then
            For i = 0 To (lstGfxObjs.SelectedIndices.Count - 1)
                idx = lstGfxObjs.SelectedIndices.Item(i)
                SetObject_XPosition(idx, nextXPos)

                ' This loop runs only when more than one item is selected, so this test is false
                ' each time and the label is cleared.
                If lstGfxObjs.SelectedIndices.Count = 1 Then
                    lblPositionDesc.Text = "Position X=" & myNewLoc.X.ToString & " Y=" & myNewLoc.Y.ToString
                Else
                    lblPositionDesc.Text = ""
                End If

            Next
        End If

        ReDraw()
    End Sub

    ''' <summary>
    ''' Moves each selected element one pixel right, subject to the right-edge check in
    ''' SetObject_XPosition.
    ''' </summary>
    Private Sub MoveObjectsRight()
        Dim i As Integer = 0
        Dim idx As Integer
        Dim myPoint As Point

        For i = 0 To (lstGfxObjs.SelectedIndices.Count - 1)
            idx = lstGfxObjs.SelectedIndices.Item(i)
            If ReturnObjectPosition(idx, myPoint) Then
                myPoint.X = myPoint.X + 1

                SetObject_XPosition(idx, myPoint.X)
                If lstGfxObjs.SelectedIndices.Count = 1 Then
                    lblPositionDesc.Text = "Position X=" & myPoint.X.ToString & " Y=" & myPoint.Y.ToString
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
    ''' Makes each selected element fill the template's ParentCanvas, anchored at the top-left
    ''' corner.
    ''' </summary>
    Private Sub ResizeObjectFullScreen()
        Dim i As Integer = 0
        Dim idx As Integer
        Dim theRec As Rectangle

        For i = 0 To (lstGfxObjs.SelectedIndices.Count - 1)
            idx = lstGfxObjs.SelectedIndices.Item(i)
            theRec = New Rectangle(0, 0, myGfxTemplate.ParentCanvas.Width, myGfxTemplate.ParentCanvas.Height)
            ' The size is set before the position so that the edge checks in the X and Y setters
            ' for video-layer and live-window elements use the new full-canvas width and height.
            SetObject_Size(idx, theRec)
            SetObject_XPosition(idx, 0)
            SetObject_YPosition(idx, 0)
        Next

        ReDraw()
    End Sub

    ''' <summary>
    ''' Catches arrow keys before the focused control sees them, so they move elements instead of
    ''' changing the list selection.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Dim myPoint As Point
        Dim ZoomModifier As Decimal

        ' Keys sent to txtTextValue are not intercepted, so the arrows keep their normal caret
        ' behaviour while editing text.
        If msg.HWnd = Me.txtTextValue.Handle Then
            'txtTextValue got focus, then
            'handle keystrokes for txtTextValue

        Else

            'txtTextValue not in focus, then
            'handle keystrokes globally
            If SelectedObjIndex >= 0 Then
                ' The guard checks the tracked element, but the move methods act on every entry
                ' selected in lstGfxObjs.
                If (myGfxTemplate.GfxElements IsNot Nothing) AndAlso (myGfxTemplate.GfxElements.Length > SelectedObjIndex) AndAlso (myGfxTemplate.GfxElements(SelectedObjIndex) IsNot Nothing) Then
                    myPoint = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation
                    ZoomModifier = 1
                    ZoomModifier = CDec(pnl_Child.ZoomPercent / 100)

                    Select Case keyData
                        Case Keys.Up
                            MoveObjectsUP()
                            ' Returning True marks the key as handled, so the base class and the
                            ' focused control never receive it.
                            Return True

                        Case Keys.Down
                            MoveObjectsDown()
                            Return True

                        Case Keys.Right
                            MoveObjectsRight()
                            Return True

                        Case Keys.Left
                            MoveObjectsLeft()
                            Return True

                    End Select
                    ' For any other key, the list selection is set back to the tracked element,
                    ' and the key is passed on so normal key processing continues.
                    lstGfxObjs.SelectedIndex = SelectedObjIndex
                End If
            End If

        End If

        ' Any key not consumed above goes through standard WinForms command-key processing.
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    ''' <summary>
    ''' Keeps the given element's current location within bounds for the pressed arrow key and
    ''' redraws; it doesn't shift the element by a step, and the parameter hides the field of the
    ''' same name.
    ''' </summary>
    Private Function HandleCmdKey(ByVal keyData As System.Windows.Forms.Keys, ByVal SelectedObjIndex As Integer) As Boolean

        ' Nothing converts to False, so "no selection" reports the key as unhandled.
        If SelectedObjIndex = -1 Then
            Return Nothing
        End If

        Dim myPoint As Point
        Dim ZoomModifier As Decimal
        myPoint = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation
        ZoomModifier = 1
        ' The panel size is shown zoomed, so dividing by ZoomPercent/100 gives its size in
        ' template units; at 50 percent a 540-pixel panel stands for 1080 units.
        ZoomModifier = CDec(pnl_Child.ZoomPercent / 100)

        If My.Computer.Keyboard.ShiftKeyDown Then
        End If

        Select Case keyData
            Case Keys.Up
                ' Only images, live windows and video layers are held inside the panel; other
                ' element types keep their location as is.
                If (myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjType = clsGFXElement.ObjTypes.ImageObj) Or (myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow) Or (myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer) Then
                    If myPoint.Y < 0 Then myPoint.Y = 0
                End If

                myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation = myPoint
                lblPositionDesc.Text = "Position X=" & myPoint.X.ToString & " Y=" & myPoint.Y.ToString
                ReDraw()
                Return True

            Case Keys.Down
                If (myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjType = clsGFXElement.ObjTypes.ImageObj) Or (myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow) Or (myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer) Then
                    ' Example: at zoom 0.5 with panel height 540 the limit is 1080, so an element
                    ' 200 high at Y=950 (bottom edge 1150) is pulled back to Y=880.
                    If ((myPoint.Y + myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height) > (pnl_Child.Height / ZoomModifier)) Then
                        myPoint.Y = (CInt(pnl_Child.Height / ZoomModifier) - myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height)
                    End If
                End If

                myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation = myPoint
                lblPositionDesc.Text = "Position X=" & myPoint.X.ToString & " Y=" & myPoint.Y.ToString
                ReDraw()
                Return True

            Case Keys.Right
                If (myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjType = clsGFXElement.ObjTypes.ImageObj) Or (myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow) Or (myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer) Then
                    If ((myPoint.X + myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width) > (pnl_Child.Width / ZoomModifier)) Then
                        myPoint.X = (CInt(pnl_Child.Width / ZoomModifier) - myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width)
                    End If
                End If

                myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation = myPoint
                lblPositionDesc.Text = "Position X=" & myPoint.X.ToString & " Y=" & myPoint.Y.ToString
                ReDraw()
                Return True
            Case Keys.Left
                If (myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjType = clsGFXElement.ObjTypes.ImageObj) Or (myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow) Or (myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer) Then
                    If myPoint.X < 0 Then myPoint.X = 0
                End If
                myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation = myPoint
                lblPositionDesc.Text = "Position X=" & myPoint.X.ToString & " Y=" & myPoint.Y.ToString
                ReDraw()
                Return True
            ' Other keys leave the method without a Return, so the result is False.
            Case Else
                Exit Function
        End Select

    End Function

    ''' <summary>
    ''' Letter shortcuts U, D, L and R move the tracked element one pixel, without any bounds
    ''' checks.
    ''' </summary>
    Private Sub lstGfxObjs_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lstGfxObjs.KeyPress
        ' The guard keeps the array accesses below from failing when nothing valid is tracked.
        If SelectedObjIndex < 0 OrElse myGfxTemplate.GfxElements Is Nothing OrElse SelectedObjIndex >= myGfxTemplate.GfxElements.Length OrElse myGfxTemplate.GfxElements(SelectedObjIndex) Is Nothing Then
            Exit Sub
        End If

        ' Every key is marked handled once an element is tracked, so the list box never uses typed
        ' letters to jump between items.
        e.Handled = True
        Dim myPoint As Point
        Dim tmpCharacter As String
        myPoint = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation
        ' UCase makes the shortcuts case-insensitive, so "u" and "U" both move up.
        tmpCharacter = UCase(CStr(e.KeyChar))
        If tmpCharacter = "U" Then
            myPoint.Y = myPoint.Y - 1
            myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation = myPoint
        ElseIf tmpCharacter = "D" Then
            myPoint.Y = myPoint.Y + 1
            myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation = myPoint
        ElseIf tmpCharacter = "L" Then
            myPoint.X = myPoint.X - 1
            myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation = myPoint
        ElseIf tmpCharacter = "R" Then
            myPoint.X = myPoint.X + 1
            myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation = myPoint
        End If

        ' Restores the list selection to the tracked element; index 0 is left out by this test,
        ' and the second check keeps the index within the list.
        If (SelectedObjIndex <> 0) And (SelectedObjIndex <> -1) Then
            If SelectedObjIndex <= (lstGfxObjs.Items.Count - 1) Then lstGfxObjs.SelectedIndex = SelectedObjIndex
        End If
        ReDraw()
    End Sub

#End Region

    Private Sub lstGfxObjs_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstGfxObjs.KeyUp

    End Sub

    ''' <summary>
    ''' Reorders elements when a dragged list item is dropped; the drag data must be the source
    ''' index as text, and anything else ends the drop.
    ''' </summary>
    Private Sub lstGfxObjs_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstGfxObjs.DragDrop
        Dim clientPoint As Point
        Dim movetoIndex As Integer
        Dim movefromIndex As Integer
        Dim screenPoint As Point

        ' DragEventArgs reports screen coordinates, so the list's screen origin is subtracted to
        ' get the client point IndexFromPoint expects.
        screenPoint = lstGfxObjs.PointToScreen(Point.Empty)
        clientPoint.Y = e.Y - screenPoint.Y
        clientPoint.X = e.X - screenPoint.X

        ' A drop below the last item gives no index (-1), and the check below then ignores the
        ' drop.
        movetoIndex = lstGfxObjs.IndexFromPoint(clientPoint)
        Dim obj As String = CStr(e.Data.GetData(DataFormats.StringFormat))
        If Not Integer.TryParse(obj, movefromIndex) Then Exit Sub
        If (movefromIndex > -1) And (movetoIndex > -1) Then

            ' Moving toward the top calls the step method once per position: from 5 to 2 gives
            ' iCount 3 and calls MoveGfxObj_UPList with 5, 4 and 3.
            If movefromIndex > movetoIndex Then
                Dim iCount As Integer = movefromIndex - movetoIndex
                Dim i As Integer = 0

                For i = 0 To (iCount - 1)
                    MoveGfxObj_UPList(movefromIndex - i)
                Next

            ElseIf movefromIndex < movetoIndex Then
                ' Moving toward the bottom works the same way: from 2 to 5 calls
                ' MoveGfxObj_DOWNList with 2, 3 and 4.
                Dim iCount As Integer = movetoIndex - movefromIndex
                Dim i As Integer = 0

                For i = 0 To (iCount - 1)
                    MoveGfxObj_DOWNList(movefromIndex + i)
                Next

            End If
        End If
    End Sub

    Private Sub lstGfxObjs_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstGfxObjs.DragOver
        ' Accepting every effect lets the drop happen whatever effect the drag source offers.
        e.Effect = DragDropEffects.All
    End Sub

    ''' <summary>
    ''' Sends right and left clicks to their own handlers; other mouse buttons do nothing here.
    ''' </summary>
    Private Sub lstGfxObjs_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstGfxObjs.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            lstGfxObjs_RightClick_Handler()

        ElseIf e.Button = Windows.Forms.MouseButtons.Left Then
            lstGfxObjs_LeftClick_Handler()

        End If
    End Sub

End Class
