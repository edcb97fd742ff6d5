' Adds text elements to myGfxTemplate.GfxElements that are bound either to a web variable or to a
' system date/time choice, and lays out, pans and decorates the pnl_Child canvas inside
' gbox_parent. Each add routine either appends a new clsGFXElement at the end of the array or,
' after a Yes/OK in a confirmation dialog, retargets the element selected in lstGfxObjs, whose
' list index is used directly as the array index. Each add routine then calls ListGFXObjs and
' ReDraw. Set_child sizes the panel, creates myGfxTemplate when it is Nothing and resets both
' scrollbars. CenterPanel reruns whenever a scrollbar moves, and its refresh of gbox_parent fires
' the Paint handler that draws a ruler above the panel.
Partial Public Class frmTemplate
    Inherits System.Windows.Forms.Form

    '-------FORM SPECIFIC BOUND ITEMS----------------------------------------------------------

    'Sub Callbacks---------
    Sub AddWebVBLText(ByVal iDataIndex As Integer)
        ' An index of -1 means nothing was chosen, and the whole routine then does nothing.
        ' Otherwise it picks a target slot (ipt), optionally replaces the selected element, seeds
        ' the text from the web variable and, for new elements only, applies the form's current
        ' style settings and a centred position.
        If iDataIndex <> -1 Then
            Dim ipt As Integer
            Dim sReplaceExisting As Boolean = False
            ' With no array yet, slot 0 is used and the ReDim below creates a one-element array.
            If myGfxTemplate.GfxElements Is Nothing Then
                ipt = 0
            Else
                ' Any case that does not end in a confirmed replace sets ipt to
                ' GfxElements.Length, so the element is appended after the last existing one.
                If lstGfxObjs.SelectedIndex > 1 Then 'If 0 then user has the template bg object selected, if 1 then safe area object is selected.
                    If Not myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex) Is Nothing Then
                        'user has something selected, find out if they want to add new or replace selected....
                        If myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.DynamicObj Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.RTD1 Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.RTD2 Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.TextObj Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.WebVariable Then
                            ' This asks only when the selection is not the last list entry. For
                            ' example, with 5 items, selecting index 3 gives 5 - 3 = 2 and
                            ' prompts, while selecting index 4 gives 1 and appends without asking.
                            If lstGfxObjs.Items.Count - lstGfxObjs.SelectedIndex >= 2 Then
                                Dim frm_replaceR As New diaMsgBox("Replace selected Item?", "Replace Selected", True, True, False, False, False, 1.0, diaMsgBox.FontSize.Font_16)
                                ' Only Yes or OK reuses the selected slot. Closing the dialog any
                                ' other way falls through to appending.
                                Select Case frm_replaceR.ShowDialog(Me)
                                    Case Windows.Forms.DialogResult.Yes, Windows.Forms.DialogResult.OK
                                        ipt = lstGfxObjs.SelectedIndex
                                        sReplaceExisting = True
                                    Case Else
                                        'we can reset the required variables to "new object" values
                                        ipt = myGfxTemplate.GfxElements.Length
                                End Select
                                ' The dialog is disposed on every path once its result has been
                                ' read.
                                frm_replaceR.Dispose()
                            Else 'there cant be a dynamic object as the selected item, as it is at the bottom of the stack.
                                ipt = myGfxTemplate.GfxElements.Length
                            End If
                        Else 'the currently selected object is not a replaceable type
                            ipt = myGfxTemplate.GfxElements.Length
                        End If
                    Else
                        ipt = myGfxTemplate.GfxElements.Length
                    End If
                Else
                    ipt = myGfxTemplate.GfxElements.Length
                End If
            End If
            ' Because ipt equals the old Length here, ReDim Preserve grows the array by exactly
            ' one and keeps the existing elements. The parent size is captured from pnl_Child when
            ' the element is created.
            If sReplaceExisting = False Then 'resize the array to be 1 index higher 
                ReDim Preserve myGfxTemplate.GfxElements(ipt)
                myGfxTemplate.GfxElements(ipt) = New clsGFXElement
                myGfxTemplate.GfxElements(ipt).GraphicObjParentSize = pnl_Child.Size
            End If

            ' Type and variable number are written for both new and replaced elements, so a
            ' replaced text or date/time element becomes a web-variable element in place.
            myGfxTemplate.GfxElements(ipt).GraphicObjType = clsGFXElement.ObjTypes.WebVariable
            myGfxTemplate.GfxElements(ipt).WebVariableNumber = iDataIndex
            Dim cVBL As New clsWebVBLs.classVBL
            cVBL.VBLType = clsWebVBLs.VblType.TextMSG
            ' GetVBL is called on an instance whose VBLType is TextMSG, and the object it returns
            ' replaces that instance.
            cVBL = cVBL.GetVBL(iDataIndex)
            ' If the lookup returns Nothing, the element starts with empty text instead of
            ' failing.
            If Not cVBL Is Nothing Then
                myGfxTemplate.GfxElements(ipt).GraphicObjText = cVBL.VBLValue
            Else
                myGfxTemplate.GfxElements(ipt).GraphicObjText = ""
            End If
            cVBL = Nothing
            Dim PointWork As New Point

            ' Only new elements get a computed position. A replaced element keeps its current
            ' location.
            If sReplaceExisting = False Then
                PointWork.Y = 0
                'work out a X point center on the visible part of the panel (accounting for zoom and scroll positions...
                Dim leftEdge As Integer = pnl_Child.Location.X
                Dim rightEdge As Integer = pnl_Child.Width + pnl_Child.Location.X
                Dim stopAt As Integer = 0
                Dim viewable As Integer = 0
                Dim halfWide As Integer = 0
                ' Scrolled case: with gbox_parent 1000 wide, the panel at X = -300 and 1920 wide,
                ' rightEdge is 1620, so stopAt = 500 + 300 = 800. At 50% zoom that becomes X =
                ' 1600 in template pixels.
                If leftEdge <= 0 Then 'we are hiding some of the left side of the image
                    If rightEdge > gbox_parent.Width Then 'we can see the right edge of the image
                        stopAt = CInt(gbox_parent.Width / 2 + (leftEdge * -1))
                    Else 'we area no longer showing the right edge of the image, so we need it's loc, plus the insets.
                        ' Example: panel at X = -300 and 1000 wide gives rightEdge 700, so stopAt
                        ' = 350 + 300 = 650, which is X = 650 at 100% zoom.
                        stopAt = CInt(rightEdge / 2 + (leftEdge * -1))
                    End If
                    ' Dividing by the zoom factor turns a screen offset on the panel into an
                    ' unzoomed template coordinate. CInt rounds halves to the nearest even number.
                    PointWork.X = CInt(stopAt / (pnl_Child.ZoomPercent / 100))
                Else
                    'we are showing the left edge of the image, stop at the visible width
                    viewable = CInt(pnl_Child.Width / (pnl_Child.ZoomPercent / 100))
                    ' Unscrolled case: a panel 800 wide at 50% zoom gives viewable = 1600 and X =
                    ' 800, the middle of the panel in template pixels.
                    halfWide = CInt(viewable / 2)
                    PointWork.X = halfWide
                End If
                ' Y is always 0, so new elements start at the top edge.
                PointWork.Y = 0
            End If


            With myGfxTemplate.GfxElements(ipt)
                ' New elements take their colours and the wrap, shadow and upper-case flags from
                ' the form's pickers and checkboxes. Alignment is forced to centre and
                ' anti-aliasing is switched on.
                If sReplaceExisting = False Then 'adding a new object
                    .GraphicObjTextColor = picTextColor.BackColor.ToArgb
                    .GraphicObjTextColor2 = picTextColor2.BackColor.ToArgb
                    .GraphicObjTextStrokeColor = picTextStrokeColor.BackColor.ToArgb
                    .GraphicObjLocation = PointWork
                    .GraphicObjType = clsGFXElement.ObjTypes.WebVariable
                    .TextAlignment = clsGFXElement.Alignment.AlignCenter
                    .ShowAntiAlias = True
                    .UseWordWrap = chkWordWrap.Checked
                    .ShowDropShadow = chkDropShadow.Checked
                    .ForceUpperCase = chkForceUpper.Checked
                    Dim fontWork As New clsGFXElement.clsFont
                    ' The last font chosen in the form is used if there is one. Otherwise the
                    ' element falls back to Times New Roman, 14, Regular.
                    If Not fLastSelectedFont Is Nothing Then
                        fontWork.FontFamilyName = fLastSelectedFont.FontFamily.Name.ToString
                        fontWork.FontSize = fLastSelectedFont.Size
                        fontWork.FontStyle = fLastSelectedFont.Style
                        myGfxTemplate.GfxElements(ipt).GraphicObjFont = fontWork
                    Else
                        fontWork.FontFamilyName = "Times New Roman"
                        fontWork.FontSize = 14
                        fontWork.FontStyle = FontStyle.Regular
                        myGfxTemplate.GfxElements(ipt).GraphicObjFont = fontWork
                    End If
                    fontWork = Nothing
                Else 'We are reusing an existing object
                    ' Each property is assigned its own current value, so a replaced element keeps
                    ' its existing colours, location, alignment, flags and font. Only the type,
                    ' the variable number and the text set above change.
                    .GraphicObjTextColor = myGfxTemplate.GfxElements(ipt).GraphicObjTextColor
                    .GraphicObjTextColor2 = myGfxTemplate.GfxElements(ipt).GraphicObjTextColor2
                    .GraphicObjTextStrokeColor = myGfxTemplate.GfxElements(ipt).GraphicObjTextStrokeColor
                    .GraphicObjLocation = myGfxTemplate.GfxElements(ipt).GraphicObjLocation
                    .GraphicObjType = clsGFXElement.ObjTypes.WebVariable
                    .TextAlignment = myGfxTemplate.GfxElements(ipt).TextAlignment
                    .ShowAntiAlias = myGfxTemplate.GfxElements(ipt).ShowAntiAlias
                    .UseWordWrap = myGfxTemplate.GfxElements(ipt).UseWordWrap
                    .ShowDropShadow = myGfxTemplate.GfxElements(ipt).ShowDropShadow
                    .ForceUpperCase = myGfxTemplate.GfxElements(ipt).ForceUpperCase
                    .GraphicObjFont = myGfxTemplate.GfxElements(ipt).GraphicObjFont
                End If
            End With
            ' Both calls run after the element is fully configured, so they see the finished
            ' element whether it was appended or replaced.
            Call ListGFXObjs()
            Call ReDraw() 'force a redraw after objects have been moved up, down, etc.
        End If
    End Sub

    ''' <summary>
    ''' Follows the same slot-choice, append/replace and placement steps as AddWebVBLText. It stores
    ''' iDataIndex as SystemDateTimeSelection and seeds no text.
    ''' </summary>
    Sub AddDateTimeText(ByVal iDataIndex As Integer)
        If iDataIndex <> -1 Then
            Dim ipt As Integer
            Dim sReplaceExisting As Boolean = False
            If myGfxTemplate.GfxElements Is Nothing Then
                ipt = 0
            Else
                If lstGfxObjs.SelectedIndex > 1 Then 'If 0 then user has the template bg object selected, if 1 then safe area object is selected.
                    If Not myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex) Is Nothing Then
                        'user has something selected, find out if they want to add new or replace selected....
                        If myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.RTD1 Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.RTD2 Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.TextObj Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.WebVariable Then
                            If lstGfxObjs.Items.Count - lstGfxObjs.SelectedIndex >= 2 Then
                                Dim frm_replaceR As New diaMsgBox("Replace selected Item?", "Replace Selected", True, True, False, False, False, 1.0, diaMsgBox.FontSize.Font_16)
                                Select Case frm_replaceR.ShowDialog(Me)
                                    Case Windows.Forms.DialogResult.Yes, Windows.Forms.DialogResult.OK
                                        ipt = lstGfxObjs.SelectedIndex
                                        sReplaceExisting = True
                                    Case Else
                                        'we can reset the required variables to "new object" values
                                        ipt = myGfxTemplate.GfxElements.Length
                                End Select
                                frm_replaceR.Dispose()
                            Else 'there cant be a dynamic object as the selected item, as it is at the bottom of the stack.
                                ipt = myGfxTemplate.GfxElements.Length
                            End If
                        Else 'the currently selected object is not a replaceable type
                            ipt = myGfxTemplate.GfxElements.Length
                        End If
                    Else
                        ipt = myGfxTemplate.GfxElements.Length
                    End If
                Else
                    ipt = myGfxTemplate.GfxElements.Length
                End If
            End If
            If sReplaceExisting = False Then 'resize the array to be 1 index higher 
                ReDim Preserve myGfxTemplate.GfxElements(ipt)
                myGfxTemplate.GfxElements(ipt) = New clsGFXElement
                myGfxTemplate.GfxElements(ipt).GraphicObjParentSize = pnl_Child.Size
            End If
            ' As in AddWebVBLText, a confirmed replace turns the selected element into a date/time
            ' element in place.
            myGfxTemplate.GfxElements(ipt).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime
            myGfxTemplate.GfxElements(ipt).SystemDateTimeSelection = iDataIndex

            'Now set default values for new object
            Dim PointWork As New Point
            ' Same visible-centre calculation as in AddWebVBLText, including the division by the
            ' zoom factor and Y fixed at 0.
            If sReplaceExisting = False Then
                PointWork.Y = 0
                'work out a X point center on the visible part of the panel (accounting for zoom and scroll positions...
                Dim leftEdge As Integer = pnl_Child.Location.X
                Dim rightEdge As Integer = pnl_Child.Width + pnl_Child.Location.X
                Dim stopAt As Integer = 0
                Dim viewable As Integer = 0
                Dim halfWide As Integer = 0
                If leftEdge <= 0 Then 'we are hiding some of the left side of the image
                    If rightEdge > gbox_parent.Width Then 'we can see the right edge of the image
                        stopAt = CInt(gbox_parent.Width / 2 + (leftEdge * -1))
                    Else 'we area no longer showing the right edge of the image, so we need it's loc, plus the insets.
                        stopAt = CInt(rightEdge / 2 + (leftEdge * -1))
                    End If
                    PointWork.X = CInt(stopAt / (pnl_Child.ZoomPercent / 100))
                Else
                    'we are showing the left edge of the image, stop at the visible width
                    viewable = CInt(pnl_Child.Width / (pnl_Child.ZoomPercent / 100))
                    halfWide = CInt(viewable / 2)
                    PointWork.X = halfWide
                End If
                PointWork.Y = 0
            End If
            ' New elements get the form's style defaults, while replaced ones keep their own
            ' through self-assignment, exactly as in AddWebVBLText.
            With myGfxTemplate.GfxElements(ipt)
                If sReplaceExisting = False Then 'adding a new object
                    .GraphicObjTextColor = picTextColor.BackColor.ToArgb
                    .GraphicObjTextColor2 = picTextColor2.BackColor.ToArgb
                    .GraphicObjTextStrokeColor = picTextStrokeColor.BackColor.ToArgb
                    .GraphicObjLocation = PointWork
                    .GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime
                    .TextAlignment = clsGFXElement.Alignment.AlignCenter
                    .ShowAntiAlias = True
                    .UseWordWrap = chkWordWrap.Checked
                    .ShowDropShadow = chkDropShadow.Checked
                    .ForceUpperCase = chkForceUpper.Checked
                    Dim fontWork As New clsGFXElement.clsFont
                    If Not fLastSelectedFont Is Nothing Then
                        fontWork.FontFamilyName = fLastSelectedFont.FontFamily.Name.ToString
                        fontWork.FontSize = fLastSelectedFont.Size
                        fontWork.FontStyle = fLastSelectedFont.Style
                        myGfxTemplate.GfxElements(ipt).GraphicObjFont = fontWork
                    Else
                        fontWork.FontFamilyName = "Times New Roman"
                        fontWork.FontSize = 14
                        fontWork.FontStyle = FontStyle.Regular
                        myGfxTemplate.GfxElements(ipt).GraphicObjFont = fontWork
                    End If
                    fontWork = Nothing
                Else 'We are reusing an existing object
                    .GraphicObjTextColor = myGfxTemplate.GfxElements(ipt).GraphicObjTextColor
                    .GraphicObjTextColor2 = myGfxTemplate.GfxElements(ipt).GraphicObjTextColor2
                    .GraphicObjTextStrokeColor = myGfxTemplate.GfxElements(ipt).GraphicObjTextStrokeColor
                    .GraphicObjLocation = myGfxTemplate.GfxElements(ipt).GraphicObjLocation
                    .GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime
                    .TextAlignment = myGfxTemplate.GfxElements(ipt).TextAlignment
                    .ShowAntiAlias = myGfxTemplate.GfxElements(ipt).ShowAntiAlias
                    .UseWordWrap = myGfxTemplate.GfxElements(ipt).UseWordWrap
                    .ShowDropShadow = myGfxTemplate.GfxElements(ipt).ShowDropShadow
                    .ForceUpperCase = myGfxTemplate.GfxElements(ipt).ForceUpperCase
                    .GraphicObjFont = myGfxTemplate.GfxElements(ipt).GraphicObjFont
                End If
            End With
            Call ListGFXObjs()
            Call ReDraw() 'force a redraw after objects have been moved up, down, etc.
        End If
    End Sub
    'functions and subroutines--------------
    Sub Set_child(ByVal displayHeight As Integer, ByVal displaywidth As Integer, ByVal sSelectedDisplay As String, ByVal iSelectedButtonTag As Integer, ByVal ScalerPreset As String, ByVal bLiveSupported As Boolean, ByVal bBGResizeSupported As Boolean)
        ' The button tag, target display name and both feature flags are stored before any
        ' validation, so they change even when the routine exits early.
        Dim sizework As New Size
        Me.iButtonTag = iSelectedButtonTag
        Me.sTargetDisplay = sSelectedDisplay
        ft_allowBGResize = bBGResizeSupported
        ft_allowLive = bLiveSupported
        ' A blank display name skips the lookup and leaves iTargetDisplayIndex as it was. A name
        ' that cannot be resolved (index below 0) jumps to the end, so the panel, template,
        ' scrollbars and text boxes are not updated at all.
        If sSelectedDisplay.Trim <> "" Then
            iTargetDisplayIndex = glob_GetDisplayIndexFromName(sSelectedDisplay)
            If iTargetDisplayIndex < 0 Then
                GoTo EndOfSetChild
            End If
        End If
        sizework.Width = displaywidth
        sizework.Height = displayHeight
        ' DisplaySize and the panel's Width and Height are all set to the unscaled display
        ' resolution.
        pnl_Child.DisplaySize = sizework
        pnl_Child.Width = sizework.Width
        pnl_Child.Height = sizework.Height
        ' An existing template is kept, and only its ParentCanvas is resized to the new display.
        If myGfxTemplate Is Nothing Then
            myGfxTemplate = New clsGFXTemplate
        End If
        With myGfxTemplate
            .ParentCanvas.Width = sizework.Width
            .ParentCanvas.Height = sizework.Height
        End With
        'set max and min for hscrollbar, this will be the pnl_Child.width
        hsb_Pan.Minimum = 0
        ' These scrollbar settings are a starting point. CenterPanel, called below, replaces them
        ' whenever the panel is larger than gbox_parent.
        hsb_Pan.Maximum = sizework.Width
        hsb_Pan.SmallChange = 1
        hsb_Pan.LargeChange = 50
        ' Both scroll values are reset to 0 so the first layout starts at the panel's top-left
        ' corner.
        hsb_Pan.Value = 0
        vsb_Pan.Minimum = 0
        vsb_Pan.Maximum = sizework.Height
        vsb_Pan.SmallChange = 1
        vsb_Pan.LargeChange = 50
        vsb_Pan.Value = 0
        Call CenterPanel()
        ' Shows whatever zoom pnl_Child already has. Set_child itself does not change the zoom.
        cbox_ZoomLevels.Text = pnl_Child.ZoomPercent.ToString
        txtScalerPreset.Text = ScalerPreset
EndOfSetChild:
    End Sub
    ''' <summary>
    ''' Chooses a zoom that fits the longer side of the panel into gbox_parent with a 20-pixel
    ''' margin, then applies it, repaints and shows it in the zoom combo box.
    ''' </summary>
    Private Sub AutoSizeChild()
        Dim bwidthLarger As Boolean = False
        ' Equal sides count as width-larger, so a square panel is fitted by width.
        If pnl_Child.Width >= pnl_Child.Height Then
            bwidthLarger = True 'this forces width to be the final lenght.
        End If
        Dim zoomlevel As Integer = 0
        If bwidthLarger = True Then
            If pnl_Child.Width < gbox_parent.Width Then
                zoomlevel = 100 'override to 100% when the panel fits
            Else
                ' Example: a panel 1920 wide in a group box 1000 wide gives (980 / 1920) * 100 =
                ' 51.04, which rounds to 51%.
                zoomlevel = CInt(((gbox_parent.Width - 20) / pnl_Child.Width) * 100)
            End If
        Else
            If pnl_Child.Height < gbox_parent.Height Then
                zoomlevel = 100
            Else
                zoomlevel = CInt(((gbox_parent.Height - 20) / pnl_Child.Height) * 100)
            End If

        End If
        ' Results outside 20–100 become 20. For example, a panel 10000 wide in the same box gives
        ' 9.8, which rounds to 10 and is then forced to 20.
        If zoomlevel < 20 Or zoomlevel > 100 Then
            zoomlevel = 20
        End If
        pnl_Child.ZoomPercent = zoomlevel
        ' DoEvents lets pending messages run after the zoom change and before the panel is
        ' invalidated.
        Application.DoEvents()
        pnl_Child.Invalidate()
        cbox_ZoomLevels.Text = zoomlevel.ToString
        zoomlevel = 0
    End Sub
    ''' <summary>
    ''' Positions pnl_Child inside gbox_parent on each axis: centred, with that scrollbar hidden,
    ''' when the panel fits; otherwise offset by the scrollbar value, with the scrollbar shown.
    ''' </summary>
    Private Sub CenterPanel()
        ' This first Top is always overwritten by one of the vertical branches further down.
        Dim xywork As Integer = CInt((gbox_parent.Height - pnl_Child.Height) / 2)
        pnl_Child.Top = xywork
        xywork = 0
        ' Example: a panel 800 wide in a box 1000 wide is placed at Left = 100.
        If pnl_Child.Width < gbox_parent.Width Then
            hsb_Pan.Visible = False
            pnl_Child.Left = CInt((gbox_parent.Width - pnl_Child.Width) / 2)
        Else
            ' Maximum follows the hidden part of the panel width. With LargeChange 50 the highest
            ' reachable value is Maximum - 49, which brings the panel's right edge into view.
            hsb_Pan.Maximum = pnl_Child.Width - gbox_parent.Width + 50 - 1
            hsb_Pan.LargeChange = 50
            hsb_Pan.SmallChange = 10
            hsb_Pan.Visible = True
            ' A scroll value of v shifts the panel left by v pixels, hiding its first v columns.
            pnl_Child.Left = (hsb_Pan.Value * -1)
            hsb_Pan.Refresh()
        End If
        If pnl_Child.Height < gbox_parent.Height Then
            vsb_Pan.Visible = False
            pnl_Child.Top = CInt((gbox_parent.Height - pnl_Child.Height) / 2)
        Else
            ' Unlike the horizontal bar, the vertical Maximum is the full panel height, not just
            ' its hidden part.
            vsb_Pan.Maximum = pnl_Child.Height
            vsb_Pan.LargeChange = 50
            vsb_Pan.SmallChange = 10
            vsb_Pan.Visible = True
            pnl_Child.Top = (vsb_Pan.Value * -1)
            vsb_Pan.Refresh()
        End If
        ' Refreshing gbox_parent repaints it, and that repaint runs DrawTopRuler through the Paint
        ' handler, so the ruler follows the panel's new position.
        gbox_parent.Refresh()
    End Sub
    ''' <summary>
    ''' Draws labels directly on gbox_parent in a 20-pixel band above the panel. Nothing is drawn if
    ''' a Graphics object cannot be created, and each failed label is skipped.
    ''' </summary>
    Private Sub DrawTopRuler()
        Dim g As Graphics = Nothing
        Try
            g = Me.gbox_parent.CreateGraphics() 'graphics layer in memory so we can scale back and forth 
        Catch ex As Exception
            g = Nothing
        End Try
        If Not g Is Nothing Then
            Dim rRuler As Rectangle
            rRuler.X = pnl_Child.Location.X
            ' The band is measured from the panel's current location, so it moves with scrolling
            ' and centring.
            rRuler.Y = pnl_Child.Location.Y - 20
            rRuler.Width = pnl_Child.Width
            rRuler.Height = 20
            Try
                g.FillRectangle(Brushes.Transparent, rRuler)
            Catch ex As Exception

            End Try
            Dim sFormatWork As StringFormat = StringFormat.GenericTypographic
            sFormatWork.Alignment = StringAlignment.Center
            ' Each mark is placed at that percentage of the panel's width. For example, a panel at
            ' X = 100 and 800 wide puts the 25% mark at 100 + 200 = 300.
            Dim iRulerNumbers() As Integer = {0, 10, 25, 50, 75, 100}
            Dim iMaxInPixels As Integer = 0
            For Each iW As Integer In iRulerNumbers
                iMaxInPixels = CInt(rRuler.X + (rRuler.Width * (iW / 100)))
                Try
                    g.DrawString(iW.ToString & "%", glob_Font_10, Brushes.Red, iMaxInPixels, rRuler.Y, sFormatWork)
                    ' The pixel label sits 10 pixels above the percentage label. It shows the x
                    ' position in gbox_parent coordinates, including the panel's offset, not a
                    ' template pixel.
                    g.DrawString(iMaxInPixels.ToString & "px", glob_Font_10, Brushes.Red, iMaxInPixels, rRuler.Y - 10, sFormatWork)

                Catch ex As Exception

                End Try

            Next
            iMaxInPixels = 0
            sFormatWork.Dispose()
            sFormatWork = Nothing
            rRuler = Nothing
            g.Dispose()
            g = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Renders a guide grid into a bitmap the size of the panel and sets it as the panel's
    ''' BackgroundImage. If the bitmap or its Graphics cannot be created, the background is left
    ''' unchanged.
    ''' </summary>
    Private Sub DrawGridOnChild()
        Dim bmWork As Bitmap = Nothing
        Try
            ' A width or height of 0 makes the Bitmap constructor throw, which is caught here so
            ' the grid is simply skipped.
            bmWork = New Bitmap(pnl_Child.Width, pnl_Child.Height, Imaging.PixelFormat.Format32bppArgb)
        Catch ex As Exception
            bmWork = Nothing
        End Try
        If Not bmWork Is Nothing Then
            Dim g2 As Graphics = Nothing
            Try
                g2 = Graphics.FromImage(bmWork)
            Catch ex As Exception
                g2 = Nothing
            End Try
            If Not g2 Is Nothing Then
                ' Gray lines are drawn every 32 pixels. Example: a height of 1080 gives 1080 / 32
                ' - 1 = 32.75, which rounds to 33, so lines are drawn at 32 through 1088; the last
                ' one falls outside the bitmap and is clipped.
                Dim icount As Integer = CInt((pnl_Child.Height / 32) - 1)
                Dim iw As Integer = 0
                For iw = 0 To icount Step 1
                    Dim pWork As New Pen(Color.DarkGray, 1)
                    Try
                        g2.DrawLine(pWork, 0, (iw + 1) * 32, pnl_Child.Width, (iw + 1) * 32)
                        pWork.Dispose()
                    Catch ex As Exception

                    End Try
                    pWork = Nothing
                Next
                iw = 0
                Dim pWorkHCenter As New Pen(Color.Green, 3)
                ' Horizontal guides: a 3-pixel green line at half height, and light green lines at
                ' one quarter and three quarters.
                Dim iyWork As Single = CSng(pnl_Child.Height / 2)
                Try
                    g2.DrawLine(pWorkHCenter, 0, iyWork, pnl_Child.Width, iyWork)
                Catch ex As Exception

                End Try
                pWorkHCenter.Dispose()
                pWorkHCenter = Nothing
                Dim pWorkVCL As New Pen(Color.LightGreen, 3)
                Dim iY1 As Single = CSng(pnl_Child.Height * 0.25)
                Try
                    g2.DrawLine(pWorkVCL, 0, iY1, pnl_Child.Width, iY1)
                Catch ex As Exception

                End Try
                iY1 = 0
                Dim iY2 As Single = CSng(pnl_Child.Height * 0.75)
                Try
                    g2.DrawLine(pWorkVCL, 0, iY2, pnl_Child.Width, iY2)
                Catch ex As Exception

                End Try
                iY2 = 0
                pWorkVCL.Dispose()
                pWorkVCL = Nothing
                Dim pWorkV As New Pen(Color.Gray, 1)
                ' Vertical grid lines use the same every-32-pixel rule, applied to the width.
                Dim intcount2 As Integer = CInt((pnl_Child.Width / 32) - 1)
                Dim iw2 As Integer = 0
                For iw2 = 0 To intcount2 Step 1
                    Try
                        g2.DrawLine(pWorkV, CSng((iw2 + 1) * 32), 0, CSng((iw2 + 1) * 32), pnl_Child.Height)
                    Catch ex As Exception

                    End Try
                Next
                pWorkV.Dispose()
                pWorkV = Nothing
                iw2 = 0
                Dim pWorkHC2 As New Pen(Color.Blue, 3)
                ' Vertical guides: a 3-pixel blue line at half width, and light blue lines at one
                ' quarter and three quarters.
                Dim iXWork As Single = CSng(pnl_Child.Width / 2)
                Try
                    g2.DrawLine(pWorkHC2, iXWork, 0, iXWork, pnl_Child.Height)
                Catch ex As Exception

                End Try
                iXWork = 0
                pWorkHC2.Dispose()
                pWorkHC2 = Nothing
                Dim pWorkVCL2 As New Pen(Color.LightBlue, 3)
                Dim iX1_ As Single = CSng(pnl_Child.Width * 0.25)
                Try
                    g2.DrawLine(pWorkVCL2, iX1_, 0, iX1_, pnl_Child.Height)
                Catch ex As Exception

                End Try
                Dim iX2_ As Single = CSng(pnl_Child.Width * 0.75)
                Try
                    g2.DrawLine(pWorkVCL2, iX2_, 0, iX2_, pnl_Child.Height)
                Catch ex As Exception

                End Try
                pWorkVCL2.Dispose()
                pWorkVCL2 = Nothing
                iX1_ = 0
                iX2_ = 0
                g2.Dispose()
                g2 = Nothing
                ' A clone is handed to the panel so that the working bitmap can be disposed
                ' straight afterwards.
                pnl_Child.BackgroundImage = CType(bmWork.Clone, Bitmap)
                bmWork.Dispose()
                bmWork = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Redraws the ruler on every repaint of the group box, including the one CenterPanel forces.
    ''' </summary>
    Private Sub gbox_parent_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles gbox_parent.Paint
        Call DrawTopRuler()
    End Sub

    ''' <summary>
    ''' Each horizontal scroll re-runs the whole layout, which moves the panel and redraws the
    ''' ruler.
    ''' </summary>
    Private Sub hsb_Pan_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles hsb_Pan.ValueChanged
        Call CenterPanel()
    End Sub

    ''' <summary>
    ''' Vertical scrolling goes through the same CenterPanel layout as horizontal scrolling.
    ''' </summary>
    Private Sub vsb_Pan_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles vsb_Pan.ValueChanged
        Call CenterPanel()
    End Sub

End Class
