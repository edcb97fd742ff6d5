' Partial form code that edits a graphics template: it adds or replaces text elements bound to a
' web variable or a system date/time, sizes and centres the preview panel inside its group box,
' and draws a ruler and an alignment grid. Both Add methods share one flow: pick an array slot in
' myGfxTemplate.GfxElements (append, or overwrite the selected list entry after the user
' confirms), fill the element, then call ListGFXObjs and ReDraw. Set_child must run first, since
' it sets the panel's display size and the template canvas and then calls CenterPanel. The pan
' scroll bars and the group box's Paint event call back into CenterPanel and DrawTopRuler, so the
' panel position and ruler follow every scroll.
Partial Public Class frmTemplate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds a text element bound to web variable iDataIndex, or turns the selected text-like
    ''' element into one, and fills its text from the variable's current value.
    ''' </summary>
    Public Sub AddWebVBLText(iDataIndex As Int32)

        ' A value of -1 means no variable was chosen, and the method then changes nothing.
        If iDataIndex <> -1 Then

            ' Slot in GfxElements to write. It equals the array length when appending, or the
            ' selected list index when replacing.
            Dim iInsert As Int32
            ' True when an existing element is overwritten. That element then keeps its own
            ' position, colours and font.
            Dim bAlreadyThere As Boolean = False

            ' With no elements yet, slot 0 is used and the ReDim below creates a one-element
            ' array.
            If myGfxTemplate.GfxElements Is Nothing Then
                iInsert = 0
            Else
                ' Replacing is offered only when the selection is at index 2 or higher and the
                ' selected element has one of the listed text-carrying types. The list index is
                ' used directly as the array index, so list order must match GfxElements.
                If lstGfxObjs.SelectedIndex > 1 AndAlso myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex) IsNot Nothing AndAlso (myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.DynamicObj Or _
                                                                                                                                                   clsGFXElement.IsRTDType(myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType) Or _
                                                                                                                                                   myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or _
                                                                                                                                                   myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or _
                                                                                                                                                   myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Or _
                                                                                                                                                   myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.TextObj Or _
                                                                                                                                                   myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.WebVariable) Then

                    ' The prompt appears only when at least two list items sit at or after the
                    ' selection. With 5 items, selecting index 3 gives 5-3=2 and prompts;
                    ' selecting index 4 gives 1 and appends.
                    If lstGfxObjs.Items.Count - lstGfxObjs.SelectedIndex >= 2 Then


                        'Replace selected Item?
                        Dim aMsgBox As diaMsgBox = New diaMsgBox("Replace selected Item?", "Replace Selected", True, True, False, False, False, 1, diaMsgBox.FontSize.Font_16)
                        Dim dRes As DialogResult = aMsgBox.ShowDialog(Me)
                        aMsgBox.Dispose()

                        ' Either OK or Yes counts as consent. Any other result appends a new
                        ' element instead.
                        If dRes = Windows.Forms.DialogResult.OK Or dRes = Windows.Forms.DialogResult.Yes Then
                            iInsert = lstGfxObjs.SelectedIndex 'insert over top of the current position
                            bAlreadyThere = True
                        Else
                            iInsert = myGfxTemplate.GfxElements.Length
                        End If

                    Else
                        iInsert = myGfxTemplate.GfxElements.Length
                    End If
                Else
                    iInsert = myGfxTemplate.GfxElements.Length
                End If

            End If

            ' When appending, iInsert equals the current length, so ReDim Preserve grows the array
            ' by exactly one while keeping existing elements. The new element records the panel's
            ' size at creation time.
            If bAlreadyThere = False Then
                ReDim Preserve myGfxTemplate.GfxElements(iInsert)
                myGfxTemplate.GfxElements(iInsert) = New clsGFXElement
                myGfxTemplate.GfxElements(iInsert).GraphicObjParentSize = pnl_Child.Size
            End If

            ' Type and variable number are written in both the append and replace paths, so a
            ' replaced element becomes a web variable element.
            myGfxTemplate.GfxElements(iInsert).GraphicObjType = clsGFXElement.ObjTypes.WebVariable
            myGfxTemplate.GfxElements(iInsert).WebVariableNumber = iDataIndex

            Dim aVBLX As clsWebVBLs.classVBL = New clsWebVBLs.classVBL
            aVBLX.VBLType = clsWebVBLs.VblType.TextMSG
            ' GetVBL returns the lookup result, which replaces the instance just built and may be
            ' Nothing. In that case the element's text is set to an empty string.
            aVBLX = aVBLX.GetVBL(iDataIndex)

            If aVBLX IsNot Nothing Then
                myGfxTemplate.GfxElements(iInsert).GraphicObjText = aVBLX.VBLValue
            Else
                myGfxTemplate.GfxElements(iInsert).GraphicObjText = ""
            End If

            aVBLX = Nothing


            ' Only a new element gets default placement and styling. A replaced one skips this
            ' block.
            If bAlreadyThere = False Then

                Dim aPos As Point = New Point

                aPos.Y = 0
                ' Finds the horizontal midpoint of the visible part of the panel in unzoomed
                ' template pixels. Example: panel at X=-200, width 1500, box width 800, zoom 50
                ' gives iPnlRight 1300 > 800, so iMiddle = 400+200 = 600 and X = 600/0.5 = 1200.
                Dim iDiff As Int32 = pnl_Child.Location.X
                Dim iPnlRight As Int32 = pnl_Child.Width + pnl_Child.Location.X
                Dim iMiddle As Int32 = 0

                If iDiff <= 0 Then 'Left Margin passed out of box

                    If iPnlRight > gbox_parent.Width Then
                        iMiddle = CInt(gbox_parent.Width / 2 + (iDiff * -1))
                    Else
                        iMiddle = CInt(iPnlRight / 2 + (iDiff * -1))
                    End If
                    aPos.X = CInt(iMiddle / (pnl_Child.ZoomPercent / 100))

                Else

                    ' When the panel starts inside the box, the midpoint is half the unzoomed
                    ' width. Example: width 600 at zoom 50 gives 1200, so X = 600.
                    iPnlRight = CInt(pnl_Child.Width / (pnl_Child.ZoomPercent / 100))
                    iMiddle = CInt(iPnlRight / 2)
                    aPos.X = iMiddle
                End If
                aPos.Y = 0

                With myGfxTemplate.GfxElements(iInsert)
                    ' Colours come from the three colour picker swatches, stored as ARGB integers.
                    .GraphicObjTextColor = picTextColor.BackColor.ToArgb
                    .GraphicObjTextColor2 = picTextColor2.BackColor.ToArgb
                    .GraphicObjTextStrokeColor = picTextStrokeColor.BackColor.ToArgb
                    .GraphicObjLocation = aPos
                    .GraphicObjType = clsGFXElement.ObjTypes.WebVariable
                    .TextAlignment = clsGFXElement.Alignment.AlignCenter
                    .ShowAntiAlias = True
                    .UseWordWrap = chkWordWrap.Checked
                    .ShowDropShadow = chkDropShadow.Checked
                    .ForceUpperCase = chkForceUpper.Checked

                    Dim newFont As clsGFXElement.clsFont = New clsGFXElement.clsFont

                    ' The font copies the last font the user picked. If none was picked, it falls
                    ' back to Times New Roman 14 with style 0.
                    If fLastSelectedFont IsNot Nothing Then
                        newFont.FontFamilyName = fLastSelectedFont.FontFamily.Name.ToString
                        newFont.FontSize = fLastSelectedFont.Size
                        newFont.FontStyle = CInt(fLastSelectedFont.Style)

                        myGfxTemplate.GfxElements(iInsert).GraphicObjFont = newFont

                    Else
                        newFont.FontFamilyName = "Times New Roman"
                        newFont.FontSize = 14
                        newFont.FontStyle = 0

                        myGfxTemplate.GfxElements(iInsert).GraphicObjFont = newFont

                    End If

                    newFont = Nothing
                End With

            Else
                ' In the replace path, each styling property is assigned its own current value, so
                ' the element keeps its earlier look and only its type changes.
                With myGfxTemplate.GfxElements(iInsert)
                    .GraphicObjTextColor = myGfxTemplate.GfxElements(iInsert).GraphicObjTextColor
                    .GraphicObjTextColor2 = myGfxTemplate.GfxElements(iInsert).GraphicObjTextColor2
                    .GraphicObjTextStrokeColor = myGfxTemplate.GfxElements(iInsert).GraphicObjTextStrokeColor
                    .GraphicObjLocation = myGfxTemplate.GfxElements(iInsert).GraphicObjLocation
                    .GraphicObjType = clsGFXElement.ObjTypes.WebVariable
                    .TextAlignment = myGfxTemplate.GfxElements(iInsert).TextAlignment
                    .ShowAntiAlias = myGfxTemplate.GfxElements(iInsert).ShowAntiAlias
                    .UseWordWrap = myGfxTemplate.GfxElements(iInsert).UseWordWrap
                    .ShowDropShadow = myGfxTemplate.GfxElements(iInsert).ShowDropShadow
                    .ForceUpperCase = myGfxTemplate.GfxElements(iInsert).ForceUpperCase
                    .GraphicObjFont = myGfxTemplate.GfxElements(iInsert).GraphicObjFont
                End With

            End If

            ' Rebuilds the object list so the new or changed element shows there, then repaints
            ' the canvas.
            ListGFXObjs()
            ReDraw()

        End If

    End Sub
    ''' <summary>
    ''' Same flow as AddWebVBLText, but the element shows the system date/time format chosen by
    ''' iDataIndex. No text is fetched here.
    ''' </summary>
    Public Sub AddDateTimeText(iDataIndex As Int32)

        If iDataIndex <> -1 Then

            Dim iInsert As Int32
            Dim bAlreadyThere As Boolean = False

            If myGfxTemplate.GfxElements Is Nothing Then
                iInsert = 0
            Else
                ' The same type filter and index-2-or-higher rule as the web variable path decide
                ' whether replacing is offered.
                If lstGfxObjs.SelectedIndex > 1 AndAlso myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex) IsNot Nothing AndAlso (myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Or _
                                                                                                                                                   clsGFXElement.IsRTDType(myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType) Or _
                                                                                                                                                   myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or _
                                                                                                                                                   myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or _
                                                                                                                                                   myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Or _
                                                                                                                                                   myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.TextObj Or _
                                                                                                                                                   myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.WebVariable) Then

                    ' Prompts only when two or more list items lie at or after the selection.
                    ' Otherwise the new element is appended.
                    If lstGfxObjs.Items.Count - lstGfxObjs.SelectedIndex >= 2 Then


                        'Replace selected Item?
                        Dim aMsgBox As diaMsgBox = New diaMsgBox("Replace selected Item?", "Replace Selected", True, True, False, False, False, 1, diaMsgBox.FontSize.Font_16)
                        Dim dRes As DialogResult = aMsgBox.ShowDialog(Me)
                        aMsgBox.Dispose()

                        If dRes = Windows.Forms.DialogResult.OK Or dRes = Windows.Forms.DialogResult.Yes Then
                            iInsert = lstGfxObjs.SelectedIndex 'insert over top of the current position
                            bAlreadyThere = True
                        Else
                            iInsert = myGfxTemplate.GfxElements.Length
                        End If

                    Else
                        iInsert = myGfxTemplate.GfxElements.Length
                    End If
                Else
                    iInsert = myGfxTemplate.GfxElements.Length
                End If

            End If

            ' Grows the array by one slot for an append and stores the panel size in the new
            ' element.
            If bAlreadyThere = False Then
                ReDim Preserve myGfxTemplate.GfxElements(iInsert)
                myGfxTemplate.GfxElements(iInsert) = New clsGFXElement
                myGfxTemplate.GfxElements(iInsert).GraphicObjParentSize = pnl_Child.Size
            End If

            myGfxTemplate.GfxElements(iInsert).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime
            ' iDataIndex is stored as the date/time selection rather than a variable number.
            myGfxTemplate.GfxElements(iInsert).SystemDateTimeSelection = iDataIndex


            If bAlreadyThere = False Then

                Dim aPos As Point = New Point

                aPos.Y = 0
                ' Centres a new element horizontally on the visible part of the panel, converted
                ' back to unzoomed pixels. The arithmetic is the same as in AddWebVBLText.
                Dim iDiff As Int32 = pnl_Child.Location.X
                Dim iPnlRight As Int32 = pnl_Child.Width + pnl_Child.Location.X
                Dim iMiddle As Int32 = 0

                If iDiff <= 0 Then 'Left Margin passed out of box

                    If iPnlRight > gbox_parent.Width Then
                        iMiddle = CInt(gbox_parent.Width / 2 + (iDiff * -1))
                    Else
                        iMiddle = CInt(iPnlRight / 2 + (iDiff * -1))
                    End If
                    aPos.X = CInt(iMiddle / (pnl_Child.ZoomPercent / 100))

                Else

                    iPnlRight = CInt(pnl_Child.Width / (pnl_Child.ZoomPercent / 100))
                    iMiddle = CInt(iPnlRight / 2)
                    aPos.X = iMiddle
                End If
                aPos.Y = 0

                ' Defaults for a new element: the picker colours, centred alignment, anti-aliasing
                ' on, and the word wrap, drop shadow and upper case checkboxes.
                With myGfxTemplate.GfxElements(iInsert)
                    .GraphicObjTextColor = picTextColor.BackColor.ToArgb
                    .GraphicObjTextColor2 = picTextColor2.BackColor.ToArgb
                    .GraphicObjTextStrokeColor = picTextStrokeColor.BackColor.ToArgb
                    .GraphicObjLocation = aPos
                    .GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime
                    .TextAlignment = clsGFXElement.Alignment.AlignCenter
                    .ShowAntiAlias = True
                    .UseWordWrap = chkWordWrap.Checked
                    .ShowDropShadow = chkDropShadow.Checked
                    .ForceUpperCase = chkForceUpper.Checked

                    Dim newFont As clsGFXElement.clsFont = New clsGFXElement.clsFont

                    ' Uses the last picked font, or Times New Roman 14 with style 0 if none was
                    ' picked.
                    If fLastSelectedFont IsNot Nothing Then
                        newFont.FontFamilyName = fLastSelectedFont.FontFamily.Name.ToString
                        newFont.FontSize = fLastSelectedFont.Size
                        newFont.FontStyle = CInt(fLastSelectedFont.Style)

                        myGfxTemplate.GfxElements(iInsert).GraphicObjFont = newFont

                    Else
                        newFont.FontFamilyName = "Times New Roman"
                        newFont.FontSize = 14
                        newFont.FontStyle = 0

                        myGfxTemplate.GfxElements(iInsert).GraphicObjFont = newFont

                    End If

                    newFont = Nothing
                End With

            Else
                ' A replaced element keeps its own styling and only its type is set to
                ' SystemDateTime.
                With myGfxTemplate.GfxElements(iInsert)
                    .GraphicObjTextColor = myGfxTemplate.GfxElements(iInsert).GraphicObjTextColor
                    .GraphicObjTextColor2 = myGfxTemplate.GfxElements(iInsert).GraphicObjTextColor2
                    .GraphicObjTextStrokeColor = myGfxTemplate.GfxElements(iInsert).GraphicObjTextStrokeColor
                    .GraphicObjLocation = myGfxTemplate.GfxElements(iInsert).GraphicObjLocation
                    .GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime
                    .TextAlignment = myGfxTemplate.GfxElements(iInsert).TextAlignment
                    .ShowAntiAlias = myGfxTemplate.GfxElements(iInsert).ShowAntiAlias
                    .UseWordWrap = myGfxTemplate.GfxElements(iInsert).UseWordWrap
                    .ShowDropShadow = myGfxTemplate.GfxElements(iInsert).ShowDropShadow
                    .ForceUpperCase = myGfxTemplate.GfxElements(iInsert).ForceUpperCase
                    .GraphicObjFont = myGfxTemplate.GfxElements(iInsert).GraphicObjFont
                End With

            End If

            ' Refreshes the object list and the canvas after the element is added or changed.
            ListGFXObjs()
            ReDraw()


        End If

    End Sub

    ''' <summary>
    ''' Configures the editor for a target display: it stores the display and feature flags, sizes
    ''' the preview panel and the template canvas, resets both pan bars, and centres the panel.
    ''' </summary>
    Public Sub Set_child(ByVal displayHeight As Integer, ByVal displaywidth As Integer, ByVal sSelectedDisplay As String, ByVal iSelectedButtonTag As Integer, ScalerPreset As String, bLiveSupported As Boolean, bBGResizeSupported As Boolean)

        Dim aSize As New Size
        ' The button tag, display name and feature flags are stored before the display lookup, so
        ' they are kept even when the method exits early.
        iButtonTag = iSelectedButtonTag

        sTargetDisplay = sSelectedDisplay
        ft_allowBGResize = bBGResizeSupported
        ft_allowLive = bLiveSupported

        ' A blank display name skips the lookup and leaves iTargetDisplayIndex as it was.
        If sSelectedDisplay.Trim <> "" Then

            iTargetDisplayIndex = glob_GetDisplayIndexFromName(sSelectedDisplay)

            ' An unknown display name stops the method here, before any sizing, so the panel and
            ' canvas keep their previous sizes.
            If iTargetDisplayIndex < 0 Then
                Exit Sub
            End If

        End If

        aSize.Width = displaywidth
        aSize.Height = displayHeight

        ' The panel gets the display size both as its DisplaySize and as its control size.
        pnl_Child.DisplaySize = aSize
        pnl_Child.Width = aSize.Width
        pnl_Child.Height = aSize.Height

        ' An existing template is reused, so its elements survive and only its canvas size
        ' changes.
        If myGfxTemplate Is Nothing Then
            myGfxTemplate = New clsGFXTemplate
        End If

        With myGfxTemplate
            .ParentCanvas.Width = aSize.Width
            .ParentCanvas.Height = aSize.Height
        End With

        ' Both pan bars are reset to the start with a range of the full display size. CenterPanel
        ' then recalculates the range and decides whether each bar is visible.
        With hsb_Pan
            .Minimum = 0
            .Maximum = aSize.Width
            .SmallChange = 1
            .LargeChange = 50
            .Value = 0
        End With

        With vsb_Pan
            .Minimum = 0
            .Maximum = aSize.Height
            .SmallChange = 1
            .LargeChange = 50
            .Value = 0
        End With

        CenterPanel()

        ' The zoom combo shows the panel's current zoom.
        cbox_ZoomLevels.Text = pnl_Child.ZoomPercent.ToString

        txtScalerPreset.Text = ScalerPreset

    End Sub
    ''' <summary>
    ''' Picks a zoom percentage that fits the panel into the group box. It uses the width for
    ''' landscape or square panels and the height for portrait panels, with a 20 px margin.
    ''' </summary>
    Private Sub AutoSizeChild()

        Dim bFitHoriz As Boolean = False

        If pnl_Child.Width >= pnl_Child.Height Then
            bFitHoriz = True
        End If

        Dim iPerc As Int32 = 0
        If bFitHoriz Then
            If pnl_Child.Width < gbox_parent.Width Then
                iPerc = 100
            Else
                ' Example: panel width 1920 and box width 1000 give CInt(980/1920*100) = 51.
                iPerc = CInt(((gbox_parent.Width - 20) / pnl_Child.Width) * 100)
            End If


        Else
            If pnl_Child.Height < gbox_parent.Height Then
                iPerc = 100
            Else
                iPerc = CInt(((gbox_parent.Height - 20) / pnl_Child.Height) * 100)
            End If
        End If

        ' Any result below 20 or above 100 is replaced with 20.
        If iPerc < 20 Or iPerc > 100 Then
            iPerc = 20
        End If

        pnl_Child.ZoomPercent = iPerc
        ' Lets pending window messages run so the new zoom takes effect before the repaint is
        ' requested.
        Application.DoEvents()

        pnl_Child.Invalidate()

        ' Keeps the zoom combo in step with the applied zoom.
        cbox_ZoomLevels.Text = iPerc.ToString


        iPerc = 0
    End Sub
    ''' <summary>
    ''' Positions the panel in the group box. An axis that fits is centred and its pan bar hidden;
    ''' an axis that overflows is offset by its pan bar's value. Both pan bars' ValueChanged
    ''' handlers call this method.
    ''' </summary>
    Private Sub CenterPanel()
        Dim iDiff As Int32 = CInt((gbox_parent.Height - pnl_Child.Height) / 2)

        pnl_Child.Top = iDiff

        iDiff = 0

        ' A fitting panel is centred. Example: panel width 600 in a box 1000 wide gives Left =
        ' 200.
        If pnl_Child.Width < gbox_parent.Width Then 'Set scroller width to child width, or parent width
            hsb_Pan.Visible = False
            pnl_Child.Left = CInt((gbox_parent.Width - pnl_Child.Width) / 2)
        Else
            ' The range is the overflow plus 49. With LargeChange 50, the highest value a user can
            ' scroll to is Maximum-LargeChange+1, which equals the overflow. Example: 1920 in 1000
            ' gives Maximum 969 and a top value of 920, which brings the panel's right edge to the
            ' box's right edge.
            hsb_Pan.Maximum = pnl_Child.Width - gbox_parent.Width + 50 - 1
            hsb_Pan.LargeChange = 50
            hsb_Pan.SmallChange = 10
            hsb_Pan.Visible = True
            ' A negative Left slides the panel left by the scroll amount.
            pnl_Child.Left = (hsb_Pan.Value * -1)
            hsb_Pan.Refresh()
        End If

        If pnl_Child.Height < gbox_parent.Height Then
            vsb_Pan.Visible = False
            pnl_Child.Top = CInt((gbox_parent.Height - pnl_Child.Height) / 2)
        Else
            ' The vertical range uses the full panel height rather than the overflow amount.
            vsb_Pan.Maximum = pnl_Child.Height
            vsb_Pan.LargeChange = 50
            vsb_Pan.SmallChange = 10
            vsb_Pan.Visible = True
            pnl_Child.Top = (vsb_Pan.Value * -1)
            vsb_Pan.Refresh()
        End If

        ' The group box repaint raises its Paint event, which redraws the ruler at the panel's new
        ' position.
        gbox_parent.Refresh()

    End Sub
    ''' <summary>
    ''' Draws percentage and pixel labels in a 20 px band above the panel, directly on the group box
    ''' surface. Because that drawing does not persist, the Paint handler calls this method again on
    ''' every repaint.
    ''' </summary>
    Private Sub DrawTopRuler()

        Dim g As System.Drawing.Graphics = Nothing
        Try
            ' If no Graphics can be created, the ruler is skipped.
            g = Me.gbox_parent.CreateGraphics
        Catch ex As Exception
            g = Nothing
        End Try

        If g IsNot Nothing Then

            Dim rRect As Rectangle

            rRect.X = pnl_Child.Location.X
            rRect.Y = pnl_Child.Location.Y - 20
            rRect.Width = pnl_Child.Width
            rRect.Height = 20

            Try
                g.FillRectangle(Brushes.Transparent, rRect)
            Catch ex As Exception
            End Try

            Dim sF As Drawing.StringFormat = Drawing.StringFormat.GenericTypographic
            sF.Alignment = Drawing.StringAlignment.Center

            Dim iPercs() As Int32 = New Int32() {0, 10, 25, 50, 75, 100}
            Dim iCurPos As Int32 = 0

            For Each iPerc As Int32 In iPercs

                ' Each label sits at a fraction of the panel's on-screen width. Example: X=50,
                ' width 1000 and 25% give position 300.
                iCurPos = CInt(rRect.X + (rRect.Width * (iPerc / 100)))

                Try
                    ' The percent label is drawn at the band's top, and the on-screen pixel
                    ' position 10 px above it.
                    g.DrawString(iPerc.ToString & "%", glob_Font_10, Brushes.Red, iCurPos, rRect.Y, sF)
                    g.DrawString(iCurPos.ToString & "px", glob_Font_10, Brushes.Red, iCurPos, rRect.Y - 10, sF)
                Catch ex As Exception
                End Try
            Next

            iCurPos = 0

            sF.Dispose()
            sF = Nothing

            rRect = Nothing

            g.Dispose()
            g = Nothing

        End If

    End Sub
    ''' <summary>
    ''' Builds a bitmap the size of the panel with grey lines every 32 px, thick green lines at half
    ''' height and light green lines at the quarter and three-quarter heights, plus matching blue
    ''' lines across the width, and sets it as the panel background.
    ''' </summary>
    Private Sub DrawGridOnChild()

        Dim bGrid As Bitmap = Nothing

        Try
            ' Bitmap creation can fail, for example at zero size. The whole grid is then skipped.
            bGrid = New Bitmap(pnl_Child.Width, pnl_Child.Height, Drawing.Imaging.PixelFormat.Format32bppArgb)
        Catch ex As Exception
            bGrid = Nothing
        End Try

        If bGrid IsNot Nothing Then

            Dim g As Graphics = Nothing

            Try
                g = Graphics.FromImage(bGrid)
            Catch ex As Exception
                g = Nothing
            End Try

            If g IsNot Nothing Then

                'Horizontal grid lines
                Dim iCount As Int32 = CInt(pnl_Child.Height / 32 - 1)
                ' Lines are drawn at y = 32, 64, up to (iCount+1)*32. Example: height 1080 gives
                ' iCount = CInt(32.75) = 33, so the last line lands at 1088, past the bitmap's
                ' edge.
                For iX As Int32 = 0 To iCount

                    Dim pPen As Pen = New Pen(Color.DarkGray, 1)

                    Try
                        g.DrawLine(pPen, 0, (iX + 1) * 32, pnl_Child.Width, (iX + 1) * 32)
                        pPen.Dispose()
                    Catch ex As Exception
                    End Try

                    pPen = Nothing

                Next iX

                iCount = 0

                'Half Line

                Dim pen_Green As Pen = New Pen(Color.Green, 3)
                Dim iHalfH As Single = CSng(pnl_Child.Height / 2)

                Try
                    g.DrawLine(pen_Green, 0, iHalfH, pnl_Child.Width, iHalfH)
                Catch ex As Exception
                End Try

                pen_Green.Dispose()
                pen_Green = Nothing


                'Quarter Line
                Dim pen_GreenLight As Pen = New Pen(Color.LightGreen, 3)
                Dim iQuart As Single = CSng(pnl_Child.Height * 0.25)

                Try
                    g.DrawLine(pen_GreenLight, 0, iQuart, pnl_Child.Width, iQuart)
                Catch ex As Exception
                End Try

                iQuart = 0
                Dim iThreeQ As Single = CSng(pnl_Child.Height * 0.75)

                Try
                    g.DrawLine(pen_GreenLight, 0, iThreeQ, pnl_Child.Width, iThreeQ)
                Catch ex As Exception
                End Try
                iThreeQ = 0

                pen_GreenLight.Dispose()
                pen_GreenLight = Nothing

                'Vertical grid lines
                Dim pGray As Pen = New Pen(Color.Gray, 1)

                iCount = CInt(pnl_Child.Width / 32 - 1)
                ' Vertical lines follow the same 32 px spacing across the width.
                For iX As Int32 = 0 To iCount

                    Try
                        g.DrawLine(pGray, (iX + 1) * 32, 0, (iX + 1) * 32, pnl_Child.Height)
                    Catch ex As Exception
                    End Try

                Next iX

                pGray.Dispose()
                pGray = Nothing

                iCount = 0

                Dim pen_Blue As Pen = New Pen(Color.Blue, 3)
                Dim iHalfW As Single = CSng((pnl_Child.Width / 2))

                Try
                    g.DrawLine(pen_Blue, iHalfW, 0, iHalfW, pnl_Child.Height)
                Catch ex As Exception
                End Try

                iHalfW = 0

                pen_Blue.Dispose()
                pen_Blue = Nothing

                'Quarter Line

                Dim pen_BlueLight As Pen = New Pen(Color.LightBlue, 3)
                Dim iQuartW As Single = CSng(pnl_Child.Width * 0.25)

                Try
                    g.DrawLine(pen_BlueLight, iQuartW, 0, iQuartW, pnl_Child.Height)
                Catch ex As Exception
                End Try

                Dim iThreeQW As Single = CSng(pnl_Child.Width * 0.75)

                Try
                    g.DrawLine(pen_BlueLight, iThreeQW, 0, iThreeQW, pnl_Child.Height)
                Catch ex As Exception
                End Try

                pen_BlueLight.Dispose()
                pen_BlueLight = Nothing

                iQuartW = 0
                iThreeQW = 0

                g.Dispose()
                g = Nothing


                ' The background gets a clone, so disposing bGrid below does not affect the image
                ' the panel shows.
                pnl_Child.BackgroundImage = CType(bGrid.Clone, Image)

                bGrid.Dispose()

                bGrid = Nothing

            End If

        End If

    End Sub

    ''' <summary>
    ''' Redraws the ruler every time the group box paints.
    ''' </summary>
    Private Sub gbox_parent_Paint(sender As Object, e As PaintEventArgs) Handles gbox_parent.Paint
        DrawTopRuler()
    End Sub

    ''' <summary>
    ''' Scrolling either pan bar moves the panel through CenterPanel, which then repaints the box
    ''' and the ruler.
    ''' </summary>
    Private Sub hsb_Pan_ValueChanged(sender As Object, e As EventArgs) Handles hsb_Pan.ValueChanged
        CenterPanel()

    End Sub

    Private Sub vsb_Pan_ValueChanged(sender As Object, e As EventArgs) Handles vsb_Pan.ValueChanged
        CenterPanel()
    End Sub
End Class
