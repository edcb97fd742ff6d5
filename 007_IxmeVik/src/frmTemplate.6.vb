' Lets the user resize, stretch and move graphic elements of a template on the zoomable panel
' pnl_Child with the mouse, and rebuilds the element array so that special layers sit at fixed
' slots. A mouse-down picks an action from where the click lands on the selected element and
' stores it in pnl_Child_MouseAction. Throttled mouse-moves while the left button is held send
' unzoomed coordinates to the matching handler, which rewrites the element's location and
' rectangle. Mouse-up clears the action, so moves do nothing until the next press. The wallpaper
' button toggles between clearing the canvas wallpaper and choosing and copying a new media file.
Partial Public Class frmTemplate
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Shared state between the mouse events: written on mouse-down, read on every handled move,
    ''' and reset to NA on mouse-up.
    ''' </summary>
    Dim pnl_Child_MouseAction As eMouseActions
    ''' <summary>
    ''' Press position in template coordinates, that is, panel pixels divided by the zoom factor.
    ''' </summary>
    Private pPnl_Child_LastMouseDown As Point

    ''' <summary>
    ''' Sets the action for the coming drag from the press position. With one element selected, it
    ''' tests 10x10 boxes around the element's edges and corners in a fixed order, and the first box
    ''' that contains the point wins. When the element is small the boxes overlap, so the order
    ''' decides the action. Two or more selected elements always drag. With nothing selected, the
    ''' action is left as it was.
    ''' </summary>
    Private Sub pnl_Child_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles pnl_Child.MouseDown


        pPnl_Child_LastMouseDown = e.Location

        ' At 200% zoom the factor is 2, so a click at panel (300,100) is stored as (150,50); the
        ' division result is rounded back to whole pixels.
        Dim ZoomSF As Decimal = 1D
        ZoomSF = pnl_Child.ZoomPercent / 100
        pPnl_Child_LastMouseDown.X = pPnl_Child_LastMouseDown.X / ZoomSF
        pPnl_Child_LastMouseDown.Y = pPnl_Child_LastMouseDown.Y / ZoomSF

        If lstGfxObjs.SelectedIndices.Count = 1 Then

            If IsNothing(myGfxTemplate.GfxElements(SelectedObjIndex)) = False Then

                ' Each box extends 5 px either side of an anchor point. This one is centred on the
                ' element's bottom-right corner; for an element at (100,50) sized 40x20 it spans X
                ' 135..145 and Y 65..75.
                Dim TL_Left As Integer = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X + myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width - 5
                Dim TL_Right As Integer = TL_Left + 10

                Dim TL_Top As Integer = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y + myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height - 5
                Dim TL_Bottom As Integer = TL_Top + 10

                ' Centred on the top-right corner (X+W, Y), which in the example spans X 135..145
                ' and Y 45..55, and also scales.
                Dim TL_SE_Left As Integer = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X + myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width - 5
                Dim TL_SE_Right As Integer = TL_SE_Left + 10

                Dim TL_SE_Top As Integer = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y - 5
                Dim TL_SE_Bottom As Integer = TL_SE_Top + 10


                Dim BR_Left As Integer = TL_Left
                Dim BR_Right As Integer = TL_Right

                ' Centred on the midpoint of the right edge, which in the example spans Y 55..65.
                Dim BR_top As Integer = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y + myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height / 2 - 5
                Dim BR_Bottom As Integer = BR_top + 10

                Dim BL_Top As Integer = TL_Top
                Dim BL_Bottom As Integer = TL_Bottom

                ' Centred on the midpoint of the bottom edge, which in the example spans X
                ' 115..125.
                Dim BL_Left As Integer = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X + myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width / 2 - 5
                Dim BL_Right As Integer = BL_Left + 10


                Dim TM_Left As Integer = BL_Left
                Dim TM_Right As Integer = BL_Right

                ' Centred on the midpoint of the top edge.
                Dim TM_Top As Integer = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y - 5
                Dim TM_Bottom As Integer = TM_Top + 10

                Dim ML_Top As Integer = BR_top
                Dim ML_Bottom As Integer = BR_Bottom

                ' Centred on the midpoint of the left edge, which in the example spans X 95..105.
                Dim ML_Left As Integer = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X - 5
                Dim ML_Right As Integer = ML_Left + 10

                ' All comparisons are strict, so a point lying exactly on a box border does not
                ' match that box.
                If pPnl_Child_LastMouseDown.X > TL_Left And pPnl_Child_LastMouseDown.X < TL_Right And pPnl_Child_LastMouseDown.Y > TL_Top And pPnl_Child_LastMouseDown.Y < TL_Bottom Then
                    pnl_Child_MouseAction = eMouseActions.Scale
                ElseIf pPnl_Child_LastMouseDown.X > TL_SE_Left And pPnl_Child_LastMouseDown.X < TL_SE_Right And pPnl_Child_LastMouseDown.Y > TL_SE_Top And pPnl_Child_LastMouseDown.Y < TL_SE_Bottom Then
                    pnl_Child_MouseAction = eMouseActions.Scale
                ElseIf pPnl_Child_LastMouseDown.X > BR_Left And pPnl_Child_LastMouseDown.X < BR_Right And pPnl_Child_LastMouseDown.Y > BR_top And pPnl_Child_LastMouseDown.Y < BR_Bottom Then
                    pnl_Child_MouseAction = eMouseActions.StretchHorizontallyRight
                ElseIf pPnl_Child_LastMouseDown.X > BL_Left And pPnl_Child_LastMouseDown.X < BL_Right And pPnl_Child_LastMouseDown.Y > BL_Top And pPnl_Child_LastMouseDown.Y < BL_Bottom Then
                    pnl_Child_MouseAction = eMouseActions.StretchVerticallyDown
                ElseIf pPnl_Child_LastMouseDown.X > ML_Left And pPnl_Child_LastMouseDown.X < ML_Right And pPnl_Child_LastMouseDown.Y > ML_Top And pPnl_Child_LastMouseDown.Y < ML_Bottom Then
                    pnl_Child_MouseAction = eMouseActions.StretchHorizontallyLeft
                ElseIf pPnl_Child_LastMouseDown.X > TM_Left And pPnl_Child_LastMouseDown.X < TM_Right And pPnl_Child_LastMouseDown.Y > TM_Top And pPnl_Child_LastMouseDown.Y < TM_Bottom Then
                    pnl_Child_MouseAction = eMouseActions.StretchVerticallyUp
                ElseIf pPnl_Child_LastMouseDown.X > myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X And pPnl_Child_LastMouseDown.X < TL_Left And pPnl_Child_LastMouseDown.Y > myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y And pPnl_Child_LastMouseDown.Y < TL_Top Then
                    pnl_Child_MouseAction = eMouseActions.Dragging
                Else
                    pnl_Child_MouseAction = eMouseActions.NA
                End If
            Else
                pnl_Child_MouseAction = eMouseActions.NA
            End If
        ElseIf lstGfxObjs.SelectedIndices.Count >= 2 Then
            pnl_Child_MouseAction = eMouseActions.Dragging

        End If

    End Sub




    ''' <summary>
    ''' Called for each accepted left-button move. It first discards points outside the panel,
    ''' tested in raw panel pixels before unzooming, and then hands unzoomed coordinates to the
    ''' handler chosen on mouse-down. In-bounds moves always redraw, even when the action is NA.
    ''' </summary>
    Private Sub pnl_Child_HandleMouseMove(e As System.Windows.Forms.MouseEventArgs)
        Dim ZoomSF As Decimal = 1D
        ZoomSF = pnl_Child.ZoomPercent / 100
        Dim UnZoomedMouseX As Integer = e.X
        Dim UnZoomedMouseY As Integer = e.Y

        If e.X < 0 Then Exit Sub
        If e.X > pnl_Child.Width Then Exit Sub
        If e.Y < 0 Then Exit Sub
        If e.Y > pnl_Child.Height Then Exit Sub

        UnZoomedMouseX = UnZoomedMouseX / ZoomSF
        UnZoomedMouseY = UnZoomedMouseY / ZoomSF
        If pnl_Child_MouseAction = eMouseActions.Dragging Then
            DragHandler(UnZoomedMouseX, UnZoomedMouseY)
        ElseIf pnl_Child_MouseAction = eMouseActions.Scale Then
            ScaleHandler(UnZoomedMouseX, UnZoomedMouseY)
        ElseIf pnl_Child_MouseAction = eMouseActions.StretchHorizontallyRight Then
            StretchHoriz_RightHandler(UnZoomedMouseX, UnZoomedMouseY)
        ElseIf pnl_Child_MouseAction = eMouseActions.StretchHorizontallyLeft Then
            StretchHoriz_LeftHandler(UnZoomedMouseX, UnZoomedMouseY)
        ElseIf pnl_Child_MouseAction = eMouseActions.StretchVerticallyDown Then
            StretchVert_DownHandler(UnZoomedMouseX, UnZoomedMouseY)
        ElseIf pnl_Child_MouseAction = eMouseActions.StretchVerticallyUp Then
            StretchVert_UpHandler(UnZoomedMouseX, UnZoomedMouseY)
        End If
        ReDraw()
        pnl_Child.Invalidate()
    End Sub

    ''' <summary>
    ''' Combines the selected elements into one bounding box, skipping any whose position cannot be
    ''' read or whose width or height is zero. X and Y start at 32000 so the first real element
    ''' replaces them. Width and Height end up holding the largest right and bottom coordinates
    ''' rather than extents: elements at (10,20) sized 30x40 and at (50,5) sized 10x10 give X=10,
    ''' Y=5, Width=60, Height=60.
    ''' </summary>
    Private Function CalculateTotalRectangleofGFXElements() As Rectangle

        Dim TotalBounds As New Rectangle(32000, 32000, 0, 0)
        Dim bFound As Boolean = False
        For idx As Integer = 0 To lstGfxObjs.SelectedIndices.Count - 1 Step 1
            Dim NdxObject As Integer = lstGfxObjs.SelectedIndices(idx)

            Dim CurrentSelectionPoint As Point
            Dim CurWidth As Integer = 0
            Dim CurHeight As Integer = 0

            If ReturnObjectPosition(NdxObject, CurrentSelectionPoint, CurWidth, CurHeight) = True Then

                If CurWidth > 0 And CurHeight > 0 Then

                    If CurrentSelectionPoint.X < TotalBounds.X Then TotalBounds.X = CurrentSelectionPoint.X
                    If CurrentSelectionPoint.Y < TotalBounds.Y Then TotalBounds.Y = CurrentSelectionPoint.Y
                    If CurrentSelectionPoint.X + CurWidth > TotalBounds.Width Then TotalBounds.Width = CurrentSelectionPoint.X + CurWidth
                    If CurrentSelectionPoint.Y + CurHeight > TotalBounds.Height Then TotalBounds.Height = CurrentSelectionPoint.Y + CurHeight
                    bFound = True
                End If
            End If

        Next
        If bFound Then Return TotalBounds
        ' With no qualifying element, the default Rectangle (all zeros) is returned.
        Return Nothing
    End Function


    ''' <summary>
    ''' Corner scaling that keeps the width-to-height ratio and anchors the top-left corner. It only
    ''' acts while the mouse is right of the element's left edge, so the new width is at least 1.
    ''' </summary>
    Private Sub ScaleHandler(ByVal MouseX_PreScaled As Integer, ByVal MouseY_PreScaled As Integer)
        Me.Cursor = Cursors.SizeNWSE
        If MouseX_PreScaled > myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X Then
            Dim RatioWH As Decimal = 1
            ' Any failure while computing the ratio falls back to 1, which makes the new height
            ' equal the new width.
            Try
                RatioWH = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width / myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height
            Catch ex As Exception
                RatioWH = 1
            End Try
            ' For a 200x100 element the ratio is 2, so a mouse 300 px right of the left edge gives
            ' width 300 and height 150.
            Dim nW As Integer = MouseX_PreScaled - myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X
            Dim nH As Integer = nW / RatioWH

            Dim nR As New Rectangle(myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X, myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y, nW, nH)
            myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle = nR
            pnl_Child.Invalidate()
            txtImgWidth.Text = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width.ToString
            txtImgHeight.Text = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height.ToString
            nR = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Sets the width to the distance from the left edge to the mouse and keeps the height. It only
    ''' acts while the mouse is right of the left edge.
    ''' </summary>
    Private Sub StretchHoriz_RightHandler(ByVal MouseX_PreScaled As Integer, ByVal MouseY_PreScaled As Integer)
        Me.Cursor = Cursors.SizeWE
        If MouseX_PreScaled > myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X Then

            Dim nW As Integer = MouseX_PreScaled - myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X
            Dim nR As New Rectangle(myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X, myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y, nW, myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height)
            myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle = nR
            pnl_Child.Invalidate()
            txtImgWidth.Text = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width.ToString
            txtImgHeight.Text = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height.ToString
            nR = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Moves the left edge to the mouse while the right edge stays put. For X=100 and W=40 the
    ''' right edge is 140, so a mouse at 90 gives X=90 and W=50. It only acts while the mouse is
    ''' left of the right edge, so the width stays positive.
    ''' </summary>
    Private Sub StretchHoriz_LeftHandler(ByVal MouseX_PreScaled As Integer, ByVal MouseY_PreScaled As Integer)
        Me.Cursor = Cursors.SizeWE
        If MouseX_PreScaled < (myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X + myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width) Then

            Dim nX As Integer = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X + myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width
            Dim nW As Integer = nX - MouseX_PreScaled
            Dim nR As New Rectangle(MouseX_PreScaled, myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y, nW, myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height)
            ' The location and the rectangle are both updated, because the hit-testing and the
            ' other handlers read the origin from GraphicObjLocation.
            myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation = New Point(MouseX_PreScaled, myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y)
            myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle = nR
            pnl_Child.Invalidate()
            txtImgWidth.Text = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width.ToString
            txtImgHeight.Text = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height.ToString
            lblPositionDesc.Text = "Position X=" + MouseX_PreScaled.ToString + " Y=" + myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y.ToString
            nR = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Sets the height to the distance from the top edge to the mouse and keeps the width. It only
    ''' acts while the mouse is below the top edge.
    ''' </summary>
    Private Sub StretchVert_DownHandler(ByVal MouseX_PreScaled As Integer, ByVal MouseY_PreScaled As Integer)
        Me.Cursor = Cursors.SizeNS
        If MouseY_PreScaled > myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y Then

            Dim nH As Integer = MouseY_PreScaled - myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y
            Dim nR As New Rectangle(myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X, myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y, myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width, nH)
            myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle = nR
            pnl_Child.Invalidate()
            txtImgWidth.Text = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width.ToString
            txtImgHeight.Text = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height.ToString
            nR = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Moves the top edge to the mouse while the bottom edge stays fixed at Y+H. It only acts while
    ''' the mouse is above the bottom edge, so the height stays positive.
    ''' </summary>
    Private Sub StretchVert_UpHandler(ByVal MouseX_PreScaled As Integer, ByVal MouseY_PreScaled As Integer)
        Me.Cursor = Cursors.SizeNS
        If MouseY_PreScaled < myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y + myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height Then
            Dim nY As Integer = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y + myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height
            Dim nH As Integer = nY - MouseY_PreScaled
            Dim nR As New Rectangle(myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X, MouseY_PreScaled, myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width, nH)
            myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation = New Point(myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X, MouseY_PreScaled)
            myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle = nR
            pnl_Child.Invalidate()
            txtImgWidth.Text = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width.ToString
            txtImgHeight.Text = myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height.ToString
            lblPositionDesc.Text = "Position X=" + myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X.ToString + " Y=" + myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y.ToString
            nR = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Time of day, in milliseconds, of the last move that was handled; used to throttle move
    ''' handling.
    ''' </summary>
    Dim dblLastMoveInMS As Double

    Private Sub pnl_Child_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles pnl_Child.MouseMove

        ' Handles at most one move per 100 ms. The second test also accepts a move when the clock
        ' reads lower than the stored value, as it does after midnight when time of day restarts
        ' at zero.
        If Now.TimeOfDay.TotalMilliseconds > dblLastMoveInMS + 100 Or Now.TimeOfDay.TotalMilliseconds < dblLastMoveInMS Then

            If e.Button = Windows.Forms.MouseButtons.Left Then
                ' The delegate runs the handler synchronously on the UI thread.
                Dim handler As New pnl_Child_DelegateMouseMove(AddressOf pnl_Child_HandleMouseMove)
                handler.Invoke(e)

                ' The timestamp is only advanced when a move was actually processed, so moves
                ' without the left button held never delay the next drag step.
                dblLastMoveInMS = Now.TimeOfDay.TotalMilliseconds

            End If


        End If
    End Sub
    ''' <summary>
    ''' Ends the current action, so later moves without a fresh press change nothing, and restores
    ''' the normal cursor.
    ''' </summary>
    Private Sub pnl_Child_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles pnl_Child.MouseUp
        pnl_Child_MouseAction = eMouseActions.NA
        Me.Cursor = Cursors.Arrow
    End Sub
    ''' <summary>
    ''' The sign of the wheel delta chooses the zoom direction; a zero delta does nothing.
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
    ''' Gives the panel the current template reference before repainting it and re-centring it. When
    ''' no template exists, the panel keeps whatever it had but is still invalidated.
    ''' </summary>
    Public Sub ReDraw()
        If Not IsNothing(myGfxTemplate) Then
            pnl_Child.myGfxTemplate = myGfxTemplate
        End If
        pnl_Child.Invalidate()
        CenterPanel()
    End Sub


    ''' <summary>
    ''' Rebuilds the element array with a live window at index 0. The first existing live window
    ''' takes that slot, replacing the default created here, and any further live windows are
    ''' dropped. All other non-null elements follow in their original order, so [Text, Live, Image,
    ''' Live] becomes [Live, Text, Image]. myGfxTemplate must already exist.
    ''' </summary>
    Private Sub AddLiveWindow()
        Dim bHasLiveWindow As Boolean
        Dim tmpGFX As clsGFXElement
        Dim NewTmpArray(0) As clsGFXElement
        Dim NewArrayNdx As Integer
        ' The default live window fills the panel's display size from the origin and uses a
        ' bundled placeholder image from the startup folder.
        NewTmpArray(0) = New clsGFXElement
        NewTmpArray(0).GraphicObjParentSize = pnl_Child.DisplaySize
        NewTmpArray(0).GraphicObjRectangle = New Rectangle(0, 0, pnl_Child.DisplaySize.Width, pnl_Child.DisplaySize.Height)
        NewTmpArray(0).GraphicObjName = "Live Window"
        With NewTmpArray(0)

            .GraphicObjLocation = New Point(0, 0)
            .GraphicObjType = clsGFXElement.ObjTypes.LiveWindow
            .GraphicObjMediaPath = Application.StartupPath + "\ColorBars_Camera1.png"
            .SupportsLiveVideo = ft_allowLive
        End With
        bHasLiveWindow = False

        ' Empty slots in the old array are skipped and are not carried over.
        If Not IsNothing(myGfxTemplate.GfxElements) AndAlso myGfxTemplate.GfxElements.Length > 0 Then
            For Each tmpGFX In myGfxTemplate.GfxElements
                If IsNothing(tmpGFX) Then Continue For
                If tmpGFX.GraphicObjType = clsGFXElement.ObjTypes.LiveWindow And bHasLiveWindow = False Then
                    NewTmpArray(0) = tmpGFX
                    bHasLiveWindow = True
                ElseIf tmpGFX.GraphicObjType <> clsGFXElement.ObjTypes.LiveWindow Then
                    NewArrayNdx = NewTmpArray.Length
                    ReDim Preserve NewTmpArray(NewArrayNdx)
                    NewTmpArray(NewArrayNdx) = tmpGFX
                End If
            Next
        End If
        myGfxTemplate.GfxElements = NewTmpArray
        NewTmpArray = Nothing

        ListGFXObjs()
        ReDraw()
    End Sub

    ''' <summary>
    ''' Rebuilds the array as [live window or empty, background video layer, other elements]. Slot 0
    ''' keeps the old first element only if it is a live window, and its live-video flag is
    ''' refreshed; otherwise slot 0 is left Nothing. [Live, Text, BG, Image] becomes [Live, BG,
    ''' Text, Image]. Nothing happens when the template has no elements.
    ''' </summary>
    Private Sub AddBGVideoWindow()
        If myGfxTemplate.GfxElements Is Nothing OrElse myGfxTemplate.GfxElements.Length < 1 Then Exit Sub
        Dim BGExist As Boolean
        Dim tmpGFX As clsGFXElement
        Dim NewTmpArray(0) As clsGFXElement
        Dim NewArrayNdx As Integer



        If Not IsNothing(myGfxTemplate.GfxElements(0)) AndAlso myGfxTemplate.GfxElements(0).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Then
            NewTmpArray(0) = myGfxTemplate.GfxElements(0)
            NewTmpArray(0).SupportsLiveVideo = ft_allowLive

        End If

        ' The array was declared with one slot above, so this test always passes and the
        ' background layer is always added.
        If Not IsNothing(NewTmpArray) Then
            ReDim Preserve NewTmpArray(1)

            NewTmpArray(1) = New clsGFXElement
            NewTmpArray(1).GraphicObjParentSize = pnl_Child.DisplaySize
            NewTmpArray(1).GraphicObjRectangle = New Rectangle(0, 0, pnl_Child.DisplaySize.Width, pnl_Child.DisplaySize.Height)
            NewTmpArray(1).GraphicObjName = "BG Video Layer"
            With NewTmpArray(1)

                .GraphicObjLocation = New Point(0, 0)
                .GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer
                .GraphicObjMediaPath = Application.StartupPath + "\bg_video-3.png"
                .SupportsBGVideoResize = ft_allowBGResize
            End With

            BGExist = False

            If Not IsNothing(myGfxTemplate.GfxElements) AndAlso myGfxTemplate.GfxElements.Length > 0 Then
                For Each tmpGFX In myGfxTemplate.GfxElements
                    If IsNothing(tmpGFX) Then Continue For
                    If tmpGFX.GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer And BGExist = False Then
                        NewTmpArray(1) = tmpGFX
                        BGExist = True
                    ElseIf tmpGFX.GraphicObjType <> clsGFXElement.ObjTypes.BG_VideoLayer And tmpGFX.GraphicObjType <> clsGFXElement.ObjTypes.LiveWindow Then
                        NewArrayNdx = NewTmpArray.Length
                        ReDim Preserve NewTmpArray(NewArrayNdx)
                        NewTmpArray(NewArrayNdx) = tmpGFX
                    End If
                Next
            End If
        End If
        myGfxTemplate.GfxElements = NewTmpArray
        NewTmpArray = Nothing

        ListGFXObjs()
        ReDraw()

    End Sub


    ''' <summary>
    ''' Works as a toggle. With a wallpaper set, it clears the path and the button reads "...";
    ''' otherwise it lets the user pick a file, copies it into the media Templates folder, checks
    ''' it, and stores the copy's path with the button reading "CLR".
    ''' </summary>
    Private Sub btnSetWallPaper_Click(sender As System.Object, e As System.EventArgs) Handles btnSetWallPaper.Click
        Dim CopyFullFileName As String
        Dim fiCopy As IO.FileInfo
        Dim nDialogResult As DialogResult
        If IsNothing(myGfxTemplate) Then myGfxTemplate = New clsGFXTemplate
        If myGfxTemplate.ParentCanvasWallPaper <> "" Then
            If Not IsNothing(myGfxTemplate) Then
                myGfxTemplate.ParentCanvasWallPaper = ""
                lblWallpaperPathDesc.Text = ""
                btnSetWallPaper.Text = "..."
            End If
        Else
            ' The dialog starts at the drive root each time and restores the working directory
            ' afterwards; the filter lists both image and video types.
            myOpenFileDialog.AutoUpgradeEnabled = False
            myOpenFileDialog.ShowHelp = True
            myOpenFileDialog.FileName = ""
            myOpenFileDialog.InitialDirectory = "C:\"
            myOpenFileDialog.Filter = "Media Files|*.bmp;*.jpg;*.png;*.mpg;*.avi;*.mov;*.mp4;*.mkv"
            myOpenFileDialog.RestoreDirectory = True

            ' An exception from showing the dialog is swallowed and leaves the result at its
            ' default, which fails the OK test below and ends the click.
            Try
                If Me Is Nothing Or Me.IsDisposed = True Then
                    Exit Sub
                End If


                nDialogResult = myOpenFileDialog.ShowDialog(Me)


            Catch ex As Exception
            End Try

            If nDialogResult <> Windows.Forms.DialogResult.OK Or nDialogResult = Windows.Forms.DialogResult.Yes Then Exit Sub
            Dim OriginalFileName As String = myOpenFileDialog.FileName
            Dim fiOriginal As New IO.FileInfo(OriginalFileName)
            Dim BGDir As String = MediaDir & "Templates\"
            If IO.Directory.Exists(BGDir) = False Then IO.Directory.CreateDirectory(BGDir)
            ' The copy keeps the source's file name, so picking a different file with the same
            ' name targets the same copy path.
            CopyFullFileName = BGDir + fiOriginal.Name
            fiCopy = New IO.FileInfo(CopyFullFileName)
            ' The copy is skipped when the chosen file is already the target, so re-selecting a
            ' file from the Templates folder works without copying it onto itself.
            If OriginalFileName <> CopyFullFileName Then

                Dim CopyOption As FileIO.UIOption = FileIO.UIOption.AllDialogs
                Try
                    ' Any exception from the copy abandons the operation without a message,
                    ' leaving the wallpaper unset.
                    My.Computer.FileSystem.CopyFile(OriginalFileName, CopyFullFileName, CopyOption)
                    ' A length mismatch between source and copy is reported and aborts before the
                    ' wallpaper is set.
                    If fiOriginal.Length <> fiCopy.Length Then
                        If Me Is Nothing Or Me.IsDisposed = True Then
                            Exit Sub
                        End If

                        Dim dMsgBox As New diaMsgBox("Source file and copy are different sizes.", "Copy Error", True, True, False, True, False, 1)
                        dMsgBox.ShowDialog(Me)
                        If Not IsNothing(dMsgBox) Then
                            dMsgBox.Dispose()
                        End If

                        Exit Sub
                    End If
                Catch ex As Exception
                    Exit Sub
                End Try
                CopyOption = Nothing
            End If

            ' Only still images are test-loaded; video files go straight to being stored.
            If fiOriginal.Extension.ToUpper = ".BMP" Or fiOriginal.Extension.ToUpper = ".JPG" Or fiOriginal.Extension.ToUpper = ".PNG" Then
                Dim IMG As Image = Nothing
                Try
                    ' Loading the copy proves it decodes; if it fails, the user is told and the
                    ' wallpaper is left unset.
                    IMG = Image.FromFile(CopyFullFileName)
                Catch ex As Exception
                    If Not Me Is Nothing And Not Me.IsDisposed Then
                        Dim dMsgBox As New diaMsgBox("Selected image is corrupt", "Error drawing image", True, True, False, True, False, 1)
                        dMsgBox.ShowDialog(Me)
                        If Not IsNothing(dMsgBox) Then
                            dMsgBox.Dispose()
                        End If
                        IMG = Nothing
                    End If
                End Try
                If IsNothing(IMG) Then Exit Sub

                ' Compares the image to the panel size. A 1920x1080 image on a 960x540 panel gives
                ' a width ratio of exactly 2 and triggers the warning, which is advisory only and
                ' does not stop the image being used.
                Dim wRatio As Double = IMG.Width / pnl_Child.Size.Width
                Dim hRatio As Double = IMG.Height / pnl_Child.Size.Height
                ' Disposed straight after measuring, because Image.FromFile keeps the file locked
                ' while the image is alive.
                IMG.Dispose()
                If wRatio >= 2 Or hRatio > 2 Then
                    If Me Is Nothing Or Me.IsDisposed = True Then
                        Exit Sub
                    End If
                    Dim dMsgBox As New diaMsgBox("NOTE:" & vbNewLine & "Images should as close to their intended size as possible." & vbNewLine & "Using images which are larger than required can affect performance.", "Image size warning", True, True, False, True, False, 1)
                    dMsgBox.ShowDialog(Me)
                    If Not IsNothing(dMsgBox) Then
                        dMsgBox.Dispose()
                    End If
                End If

            End If



            If IsNothing(myGfxTemplate) Then myGfxTemplate = New clsGFXTemplate

            ' The stored path is the copy in the media folder, while the label shows only the
            ' original file name.
            myGfxTemplate.ParentCanvasWallPaper = CopyFullFileName
            lblWallpaperPathDesc.Text = fiOriginal.Name
            btnSetWallPaper.Text = "CLR"
            ReDraw()
            pnl_Child.Refresh()
        End If

    End Sub
End Class
