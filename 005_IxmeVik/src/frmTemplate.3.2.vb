' Adds text-type graphic elements to the template being edited. These are plain named text, live
' values from one of two external real-time data sources, or fields from one of two stat feeds.
' Each of the three methods first decides whether to overwrite the element selected in lstGfxObjs,
' after a confirmation dialog, or to append a new clsGFXElement to myGfxTemplate.GfxElements. It
' then fills in the element's type, source and text. New elements take their colours, flags and
' font from the form's current style controls and are placed horizontally centred on the visible
' part of pnl_Child at its top edge, while replaced elements keep their existing styling and
' position. Each method ends by rebuilding the object list with ListGFXObjs and repainting, so the
' list and canvas reflect the changed array.
Partial Public Class frmTemplate
    Inherits System.Windows.Forms.Form

#Region "Graphics Object Handling"
    ''' <summary>
    ''' Prompts for a name and turns it into a text element, either appended or written over a
    ''' confirmed selection; the name also becomes the element's displayed text.
    ''' </summary>
    Private Sub AddText2()
        'See if this is replacing an element or creating a new one
        Dim objIdx As Integer
        ' Stays False unless the user confirms the overwrite dialog; it decides below whether the
        ' array grows and whether styling is taken from the form's controls or kept from the
        ' element.
        Dim replaceSelected As Boolean = False
        ' With no elements yet, the new element goes at index 0 and no replace prompt is shown.
        If myGfxTemplate.GfxElements Is Nothing Then
            objIdx = 0
        Else
            ' List rows 0 and 1 are never offered for replacement, and no selection (-1) also
            ' appends; SelectedIndex is used directly as the array index, so the code relies on
            ' list row n matching GfxElements(n).
            If lstGfxObjs.SelectedIndex > 1 Then
                ' Skips an empty slot at the selected index before its type is read, falling back
                ' to an append.
                If myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex) IsNot Nothing Then
                    ' Only elements of the text-bearing kinds listed here (dynamic, both real-time
                    ' sources, both stat feeds, system date/time, plain text, web variable) can be
                    ' replaced; a selection of any other type leads to an append.
                    If ((myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.DynamicObj Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.RTD1 Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.RTD2 Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.TextObj Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.WebVariable)) Then
                        ' Requires at least one list row after the selection; with 6 rows and row
                        ' 4 selected, 6 - 4 = 2 so the prompt appears, while with row 5 selected
                        ' the difference is 1 and the element is appended.
                        If (lstGfxObjs.Items.Count - lstGfxObjs.SelectedIndex) >= 2 Then
                            Dim myRes As DialogResult
                            Dim diaMsg As New diaMsgBox("Replace selected Item?", "Replace Selected", True, True, False, False, False, 1.0, diaMsgBox.FontSize.Font_16)
                            myRes = diaMsg.ShowDialog(Me)

                            ' Either OK or Yes from the dialog counts as consent; any other result
                            ' appends instead.
                            If myRes = DialogResult.OK Or myRes = DialogResult.Yes Then
                                objIdx = lstGfxObjs.SelectedIndex
                                replaceSelected = True
                            Else
                                ' Length is one past the last index, so using it as objIdx means
                                ' append.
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

        ' Only when appending: ReDim Preserve with upper bound objIdx grows the array to objIdx +
        ' 1 entries and keeps the existing ones, e.g. 4 elements become 5 with the new one at
        ' index 4; in the empty case it creates a one-element array.
        If replaceSelected = False Then
            'Resize GfxElements() array
            ReDim Preserve myGfxTemplate.GfxElements(objIdx)
            myGfxTemplate.GfxElements(objIdx) = New clsGFXElement
            ' Records the panel size at the time the element is created.
            myGfxTemplate.GfxElements(objIdx).GraphicObjParentSize = pnl_Child.Size
        End If

        Dim x As Integer
        Dim y As Integer

        ' Centre of the form in screen coordinates, used as the input box position; Me.Width / 2
        ' is a Double, so CInt rounds the sum.
        x = CInt(Me.Location.X + (Me.Width / 2))
        y = CInt(Me.Location.Y + (Me.Height / 2))

        Dim tmpPt As New Point(x, y)

        Dim strInput As String = InputBox("Enter a name for this field", "New Text Object", "", tmpPt.X, tmpPt.Y)
        ' An empty reply, which InputBox also returns on Cancel, falls back to a name built from
        ' the index, e.g. Text4 for objIdx 4.
        If strInput = "" Then
            myGfxTemplate.GfxElements(objIdx).GraphicObjName = "Text" & objIdx.ToString
        Else
            ' Names typed by the user pass through CleanString4Paths before being stored.
            strInput = CleanString4Paths(strInput)
            myGfxTemplate.GfxElements(objIdx).GraphicObjName = strInput
        End If
        strInput = Nothing

        '*Paint* the image
        Dim tmpGfxFont As New clsGFXElement.clsFont

        ' New elements are placed and styled from the form here; replacements take the other
        ' branch and keep what they had.
        If replaceSelected = False Then

            Dim screenPos As New Point
            Dim p_LocX As Integer
            Dim p_RightEdge As Integer
            Dim p_mid As Integer
            Dim center_x As Integer
            screenPos.Y = 0
            p_LocX = pnl_Child.Location.X
            p_RightEdge = pnl_Child.Width + pnl_Child.Location.X
            center_x = 0
            ' A panel at or past the group box's left edge is scrolled, so the visible centre adds
            ' back the hidden offset; e.g. Location.X -200, Width 1000, group box 600 wide: right
            ' edge 800 exceeds 600, so center_x = 300 + 200 = 500, and at ZoomPercent 200
            ' screenPos.X becomes 250.
            If p_LocX <= 0 Then
                'Panel is off screen to the left
                If p_RightEdge > gbox_parent.Width Then
                    'Both Edges are off screen
                    center_x = gbox_parent.Width / 2 + (p_LocX * -1)
                Else
                    'left edge is of screen but right is visible
                    center_x = p_RightEdge / 2 + (p_LocX * -1)
                End If

                ' Dividing by the zoom factor turns the zoomed pixel offset into unscaled element
                ' coordinates; ZoomPercent must be nonzero, since a zero divisor gives an infinite
                ' or undefined Double that the Integer conversion rejects.
                screenPos.X = center_x / (pnl_Child.ZoomPercent / 100)
            Else
                'panel left edge is visible on screen
                p_RightEdge = pnl_Child.Width / (pnl_Child.ZoomPercent / 100)
                ' Here p_RightEdge holds the unscaled panel width and the element lands at half of
                ' it; Width 800 at ZoomPercent 200 gives 400 unscaled and X = 200.
                p_mid = p_RightEdge / 2
                screenPos.X = p_mid
            End If

            ' New elements always start on the panel's top edge.
            screenPos.Y = 0

            With myGfxTemplate.GfxElements(objIdx)
                ' The entered name doubles as the initial text; colours are stored as ARGB
                ' integers taken from the swatch controls' back colours.
                .GraphicObjText = myGfxTemplate.GfxElements(objIdx).GraphicObjName
                .GraphicObjTextColor = picTextColor.BackColor.ToArgb
                .GraphicObjTextColor2 = picTextColor2.BackColor.ToArgb
                .GraphicObjTextStrokeColor = picTextStrokeColor.BackColor.ToArgb
                .GraphicObjLocation = screenPos
                .GraphicObjType = clsGFXElement.ObjTypes.TextObj
                .TextAlignment = clsGFXElement.Alignment.AlignCenter
                .ShowAntiAlias = True
                .UseWordWrap = chkWordWrap.Checked
                .ShowDropShadow = chkDropShadow.Checked
                .ForceUpperCase = chkForceUpper.Checked
            End With

            ' Uses the most recently chosen font when there is one, otherwise Times New Roman 14
            ' regular.
            If fLastSelectedFont IsNot Nothing Then
                tmpGfxFont.FontFamilyName = fLastSelectedFont.FontFamily.Name.ToString
                tmpGfxFont.FontSize = fLastSelectedFont.Size
                tmpGfxFont.FontStyle = fLastSelectedFont.Style
                myGfxTemplate.GfxElements(objIdx).GraphicObjFont = tmpGfxFont
            Else
                tmpGfxFont.FontFamilyName = "Times New Roman"
                tmpGfxFont.FontSize = 14
                tmpGfxFont.FontStyle = CInt(Drawing.FontStyle.Regular)
                myGfxTemplate.GfxElements(objIdx).GraphicObjFont = tmpGfxFont
            End If
        Else
            ' Each property is assigned its own current value, so the replaced element keeps its
            ' colours, position, alignment and flags; only its text, now the newly entered name,
            ' and its type, forced to TextObj, change.
            With myGfxTemplate.GfxElements(objIdx)
                .GraphicObjText = myGfxTemplate.GfxElements(objIdx).GraphicObjName
                .GraphicObjTextColor = myGfxTemplate.GfxElements(objIdx).GraphicObjTextColor
                .GraphicObjTextColor2 = myGfxTemplate.GfxElements(objIdx).GraphicObjTextColor2
                .GraphicObjTextStrokeColor = myGfxTemplate.GfxElements(objIdx).GraphicObjTextStrokeColor
                .GraphicObjLocation = myGfxTemplate.GfxElements(objIdx).GraphicObjLocation
                .GraphicObjType = clsGFXElement.ObjTypes.TextObj
                .TextAlignment = myGfxTemplate.GfxElements(objIdx).TextAlignment
                .ShowAntiAlias = myGfxTemplate.GfxElements(objIdx).ShowAntiAlias
                .UseWordWrap = myGfxTemplate.GfxElements(objIdx).UseWordWrap
                .ShowDropShadow = myGfxTemplate.GfxElements(objIdx).ShowDropShadow
                .ForceUpperCase = myGfxTemplate.GfxElements(objIdx).ForceUpperCase
            End With

            tmpGfxFont.FontFamilyName = myGfxTemplate.GfxElements(objIdx).GraphicObjFont.FontFamilyName
            tmpGfxFont.FontSize = myGfxTemplate.GfxElements(objIdx).GraphicObjFont.FontSize
            tmpGfxFont.FontStyle = myGfxTemplate.GfxElements(objIdx).GraphicObjFont.FontStyle
        End If

        '*Update the Listbox of GFX Objects In the layer
        ListGFXObjs()

        '*Redraw all layer objects
        pnl_Child.Invalidate()

    End Sub
    ''' <summary>
    ''' Adds or replaces an element bound to field dataIndex of external data source 1 or 2, with
    ''' dataDec as its description; a source number below 1 or a negative index exits before the
    ''' array is touched.
    ''' </summary>
    Public Sub AddDynamicText(ByVal RTDSrcNumber As Integer, ByVal dataIndex As Integer, ByVal dataDec As String)
        If RTDSrcNumber < 1 Then Exit Sub
        If dataIndex < 0 Then Exit Sub

        'See if this is replacing an element or creating a new one
        Dim objIdx As Integer
        ' Same replace-or-append decision as in AddText2: a confirmed replacement of a text-like
        ' element selected past list row 1, otherwise an append at GfxElements.Length.
        Dim replaceSelected As Boolean = False
        If myGfxTemplate.GfxElements Is Nothing Then
            objIdx = 0
        Else
            If lstGfxObjs.SelectedIndex > 1 Then
                If myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex) IsNot Nothing Then
                    If ((myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.DynamicObj Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.RTD1 Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.RTD2 Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.TextObj Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.WebVariable)) Then
                        If (lstGfxObjs.Items.Count - lstGfxObjs.SelectedIndex) >= 2 Then
                            Dim myRes As DialogResult
                            Dim diaMsg As New diaMsgBox("Replace selected Item?", "Replace Selected", True, True, False, False, False, 1.0, diaMsgBox.FontSize.Font_16)
                            myRes = diaMsg.ShowDialog(Me)

                            If myRes = DialogResult.OK Or myRes = DialogResult.Yes Then
                                objIdx = lstGfxObjs.SelectedIndex
                                replaceSelected = True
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
            Else
                objIdx = myGfxTemplate.GfxElements.Length
            End If
        End If

        ' Appending grows the array by exactly one slot; replacing reuses the selected element in
        ' place.
        If replaceSelected = False Then
            'Resize GfxElements() array
            ReDim Preserve myGfxTemplate.GfxElements(objIdx)
            myGfxTemplate.GfxElements(objIdx) = New clsGFXElement
            myGfxTemplate.GfxElements(objIdx).GraphicObjParentSize = pnl_Child.Size
        End If

        'Set data field
        If RTDSrcNumber = 1 Then
            ' Both sources store the field index and description the same way; which source is
            ' meant is recorded only by the element type set further down.
            myGfxTemplate.GfxElements(objIdx).DynamicSRCDataField = dataIndex
        ElseIf RTDSrcNumber = 2 Then
            myGfxTemplate.GfxElements(objIdx).DynamicSRCDataField = dataIndex
        End If

        'Set description
        If RTDSrcNumber = 1 Then
            myGfxTemplate.GfxElements(objIdx).DynamicSRCDesc = dataDec
        ElseIf RTDSrcNumber = 2 Then
            myGfxTemplate.GfxElements(objIdx).DynamicSRCDesc = dataDec
        End If

        ' Seeds the text with the source's current value so real data shows in the editor; with 5
        ' fields, dataIndex 4 passes (5 >= 5) while dataIndex 5 gets the placeholder [], as does a
        ' Nothing field array.
        If RTDSrcNumber = 1 Then
            If frmUI.UcExternalData1.GetConsoleDataFields IsNot Nothing Then
                If frmUI.UcExternalData1.GetConsoleDataFields.Length >= dataIndex + 1 Then
                    myGfxTemplate.GfxElements(objIdx).GraphicObjText = frmUI.UcExternalData1.GetConsoleDataFields(dataIndex)
                Else
                    myGfxTemplate.GfxElements(objIdx).GraphicObjText = "[]"
                End If

            Else
                myGfxTemplate.GfxElements(objIdx).GraphicObjText = "[]"
            End If
        ElseIf RTDSrcNumber = 2 Then
            ' Source 2 applies the same bounds rule against its own field array.
            If frmUI.UcExternalData2.GetConsoleDataFields IsNot Nothing Then
                If frmUI.UcExternalData2.GetConsoleDataFields.Length >= dataIndex + 1 Then
                    myGfxTemplate.GfxElements(objIdx).GraphicObjText = frmUI.UcExternalData2.GetConsoleDataFields(dataIndex)
                Else
                    myGfxTemplate.GfxElements(objIdx).GraphicObjText = "[]"
                End If
            Else
                myGfxTemplate.GfxElements(objIdx).GraphicObjText = "[]"
            End If
        End If

        ' RTD1 or RTD2 ties the element to its source and overrides whatever type a replaced
        ' element had.
        If RTDSrcNumber = 1 Then
            myGfxTemplate.GfxElements(objIdx).GraphicObjType = clsGFXElement.ObjTypes.RTD1
        ElseIf RTDSrcNumber = 2 Then
            myGfxTemplate.GfxElements(objIdx).GraphicObjType = clsGFXElement.ObjTypes.RTD2
        End If

        '*Paint* the image
        Dim tmpGfxFont As New clsGFXElement.clsFont
        ' New elements get the form's styling and the same centred top-edge position as in
        ' AddText2; the text is left alone here because it already holds the data value.
        If replaceSelected = False Then

            Dim screenPos As New Point
            Dim p_LocX As Integer
            Dim p_RightEdge As Integer
            Dim p_mid As Integer
            Dim center_x As Integer
            screenPos.Y = 0
            p_LocX = pnl_Child.Location.X
            p_RightEdge = pnl_Child.Width + pnl_Child.Location.X
            center_x = 0
            If p_LocX <= 0 Then
                'Panel is off screen to the left
                If p_RightEdge > gbox_parent.Width Then
                    'Both Edges are off screen
                    center_x = gbox_parent.Width / 2 + (p_LocX * -1)
                Else
                    'left edge is of screen but right is visible
                    center_x = p_RightEdge / 2 + (p_LocX * -1)
                End If

                ' Same zoom conversion as in AddText2, so the same nonzero ZoomPercent rule holds.
                screenPos.X = center_x / (pnl_Child.ZoomPercent / 100)
            Else
                'panel left edge is visible on screen
                p_RightEdge = pnl_Child.Width / (pnl_Child.ZoomPercent / 100)
                p_mid = p_RightEdge / 2
                screenPos.X = p_mid
            End If

            screenPos.Y = 0

            With myGfxTemplate.GfxElements(objIdx)
                .GraphicObjTextColor = picTextColor.BackColor.ToArgb
                .GraphicObjTextColor2 = picTextColor2.BackColor.ToArgb
                .GraphicObjTextStrokeColor = picTextStrokeColor.BackColor.ToArgb
                .GraphicObjLocation = screenPos
                .TextAlignment = clsGFXElement.Alignment.AlignCenter
                .ShowAntiAlias = True
                .UseWordWrap = chkWordWrap.Checked
                .ShowDropShadow = chkDropShadow.Checked
                .ForceUpperCase = chkForceUpper.Checked
            End With

            If fLastSelectedFont IsNot Nothing Then
                tmpGfxFont.FontFamilyName = fLastSelectedFont.FontFamily.Name.ToString
                tmpGfxFont.FontSize = fLastSelectedFont.Size
                tmpGfxFont.FontStyle = fLastSelectedFont.Style
                myGfxTemplate.GfxElements(objIdx).GraphicObjFont = tmpGfxFont
            Else
                tmpGfxFont.FontFamilyName = "Times New Roman"
                tmpGfxFont.FontSize = 14
                tmpGfxFont.FontStyle = CInt(Drawing.FontStyle.Regular)
                myGfxTemplate.GfxElements(objIdx).GraphicObjFont = tmpGfxFont
            End If
            ' Clears only the local reference; the element keeps the font object just assigned to
            ' it.
            tmpGfxFont = Nothing
        Else
            ' Self-assignments leave the replaced element's styling, position and font unchanged;
            ' only its source field, description, text and type were set above.
            With myGfxTemplate.GfxElements(objIdx)
                .GraphicObjTextColor = myGfxTemplate.GfxElements(objIdx).GraphicObjTextColor
                .GraphicObjTextColor2 = myGfxTemplate.GfxElements(objIdx).GraphicObjTextColor2
                .GraphicObjTextStrokeColor = myGfxTemplate.GfxElements(objIdx).GraphicObjTextStrokeColor
                .GraphicObjLocation = myGfxTemplate.GfxElements(objIdx).GraphicObjLocation
                .TextAlignment = myGfxTemplate.GfxElements(objIdx).TextAlignment
                .ShowAntiAlias = myGfxTemplate.GfxElements(objIdx).ShowAntiAlias
                .UseWordWrap = myGfxTemplate.GfxElements(objIdx).UseWordWrap
                .ShowDropShadow = myGfxTemplate.GfxElements(objIdx).ShowDropShadow
                .ForceUpperCase = myGfxTemplate.GfxElements(objIdx).ForceUpperCase
                .GraphicObjFont = myGfxTemplate.GfxElements(objIdx).GraphicObjFont
            End With
        End If


        '*Update the Listbox of GFX Objects In the layer
        ListGFXObjs()

        'Redraw all layer objects
        ReDraw()
    End Sub
    ''' <summary>
    ''' Adds or replaces an element bound to field dataIndex of stat feed 1 or 2, chosen by
    ''' iCntrlIdx, and any other value exits at once; dataDesc becomes the displayed text, while the
    ''' stored description comes from that feed's field combo box.
    ''' </summary>
    Public Sub AddStatCrewText(ByVal iCntrlIdx As Integer, ByVal dataIndex As Integer, ByVal dataDesc As String)
        If iCntrlIdx <> 1 And iCntrlIdx <> 2 Then
            Exit Sub
        End If

        'See if this is replacing an element or creating a new one
        Dim objIdx As Integer
        ' Same replace-or-append decision as in AddText2 and AddDynamicText.
        Dim replaceSelected As Boolean = False
        If myGfxTemplate.GfxElements Is Nothing Then
            objIdx = 0
        Else
            If lstGfxObjs.SelectedIndex > 1 Then
                If myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex) IsNot Nothing Then
                    If ((myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.DynamicObj Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.RTD1 Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.RTD2 Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.TextObj Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.WebVariable)) Then
                        If (lstGfxObjs.Items.Count - lstGfxObjs.SelectedIndex) >= 2 Then
                            Dim myRes As DialogResult
                            Dim diaMsg As New diaMsgBox("Replace selected Item?", "Replace Selected", True, True, False, False, False, 1.0, diaMsgBox.FontSize.Font_16)
                            myRes = diaMsg.ShowDialog(Me)

                            If myRes = DialogResult.OK Or myRes = DialogResult.Yes Then
                                objIdx = lstGfxObjs.SelectedIndex
                                replaceSelected = True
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
            Else
                objIdx = myGfxTemplate.GfxElements.Length
            End If
        End If

        If replaceSelected = False Then
            'Resize GfxElements() array
            ReDim Preserve myGfxTemplate.GfxElements(objIdx)
            myGfxTemplate.GfxElements(objIdx) = New clsGFXElement
            myGfxTemplate.GfxElements(objIdx).GraphicObjParentSize = pnl_Child.Size
        End If

        ' StatCrewObj or StatCrewObj2 records the feed; the same type is set again after the text
        ' is filled in.
        If iCntrlIdx = 1 Then
            myGfxTemplate.GfxElements(objIdx).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj
        Else
            myGfxTemplate.GfxElements(objIdx).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2
        End If

        ' Runs for replaced elements too, so their parent size is refreshed to the panel's current
        ' size.
        myGfxTemplate.GfxElements(objIdx).GraphicObjParentSize = pnl_Child.Size

        If iCntrlIdx = 1 Then
            myGfxTemplate.GfxElements(objIdx).DynamicSRCDataField = dataIndex

        Else
            myGfxTemplate.GfxElements(objIdx).DynamicSRCDataField = dataIndex
        End If


        ' dataIndex must be a valid item index in cbox_SCFields or cbox_SCFields2, otherwise the
        ' combo box item lookup throws.
        If iCntrlIdx = 1 Then
            myGfxTemplate.GfxElements(objIdx).DynamicSRCDesc = cbox_SCFields.Items(dataIndex).ToString
        Else
            myGfxTemplate.GfxElements(objIdx).DynamicSRCDesc = cbox_SCFields2.Items(dataIndex).ToString
        End If

        ' dataDesc becomes the text only when the feed currently holds a value at dataIndex;
        ' otherwise the text is left as it was, so a replaced element keeps its previous text.
        If iCntrlIdx = 1 Then
            If frmUI.UcStatCrew1.StatCrew_Data_Field_Values(dataIndex) IsNot Nothing Then
                myGfxTemplate.GfxElements(objIdx).GraphicObjText = dataDesc
            End If
        Else
            If frmUI.UcStatCrew2.StatCrew_Data_Field_Values(dataIndex) IsNot Nothing Then
                myGfxTemplate.GfxElements(objIdx).GraphicObjText = dataDesc
            End If
        End If

        If iCntrlIdx = 1 Then
            myGfxTemplate.GfxElements(objIdx).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj
        Else
            myGfxTemplate.GfxElements(objIdx).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2
        End If

        '*Paint* the image
        Dim tmpGfxFont As New clsGFXElement.clsFont
        ' New elements take the form's styling and the same centred top-edge position as in
        ' AddText2.
        If replaceSelected = False Then
            Dim screenPos As New Point
            Dim p_LocX As Integer
            Dim p_RightEdge As Integer
            Dim p_mid As Integer
            Dim center_x As Integer
            screenPos.Y = 0
            p_LocX = pnl_Child.Location.X
            p_RightEdge = pnl_Child.Width + pnl_Child.Location.X
            center_x = 0
            If p_LocX <= 0 Then
                'Panel is off screen to the left
                If p_RightEdge > gbox_parent.Width Then
                    'Both Edges are off screen
                    center_x = gbox_parent.Width / 2 + (p_LocX * -1)
                Else
                    'left edge is of screen but right is visible
                    center_x = p_RightEdge / 2 + (p_LocX * -1)
                End If

                screenPos.X = center_x / (pnl_Child.ZoomPercent / 100)
            Else
                'panel left edge is visible on screen
                p_RightEdge = pnl_Child.Width / (pnl_Child.ZoomPercent / 100)
                p_mid = p_RightEdge / 2
                screenPos.X = p_mid
            End If

            screenPos.Y = 0

            With myGfxTemplate.GfxElements(objIdx)
                .GraphicObjTextColor = picTextColor.BackColor.ToArgb
                .GraphicObjTextColor2 = picTextColor2.BackColor.ToArgb
                .GraphicObjTextStrokeColor = picTextStrokeColor.BackColor.ToArgb
                .GraphicObjLocation = screenPos
                .TextAlignment = clsGFXElement.Alignment.AlignCenter
                .ShowAntiAlias = True
                .UseWordWrap = chkWordWrap.Checked
                .ShowDropShadow = chkDropShadow.Checked
                .ForceUpperCase = chkForceUpper.Checked
            End With

            ' Point is a structure, so the element holds its own copy and resetting the local to
            ' its default does not move the element.
            screenPos = Nothing

            ' Same font choice as the other methods: the last selected font, else Times New Roman
            ' 14 regular.
            If fLastSelectedFont IsNot Nothing Then
                tmpGfxFont.FontFamilyName = fLastSelectedFont.FontFamily.Name.ToString
                tmpGfxFont.FontSize = fLastSelectedFont.Size
                tmpGfxFont.FontStyle = fLastSelectedFont.Style
                myGfxTemplate.GfxElements(objIdx).GraphicObjFont = tmpGfxFont
            Else
                tmpGfxFont.FontFamilyName = "Times New Roman"
                tmpGfxFont.FontSize = 14
                tmpGfxFont.FontStyle = CInt(Drawing.FontStyle.Regular)
                myGfxTemplate.GfxElements(objIdx).GraphicObjFont = tmpGfxFont
            End If
            tmpGfxFont = Nothing
        Else
            ' Self-assignments leave the replaced element's styling, position and font as they
            ' were; only type, parent size, field, description and possibly text changed above.
            With myGfxTemplate.GfxElements(objIdx)
                .GraphicObjTextColor = myGfxTemplate.GfxElements(objIdx).GraphicObjTextColor
                .GraphicObjTextColor2 = myGfxTemplate.GfxElements(objIdx).GraphicObjTextColor2
                .GraphicObjTextStrokeColor = myGfxTemplate.GfxElements(objIdx).GraphicObjTextStrokeColor
                .GraphicObjLocation = myGfxTemplate.GfxElements(objIdx).GraphicObjLocation
                .TextAlignment = myGfxTemplate.GfxElements(objIdx).TextAlignment
                .ShowAntiAlias = myGfxTemplate.GfxElements(objIdx).ShowAntiAlias
                .UseWordWrap = myGfxTemplate.GfxElements(objIdx).UseWordWrap
                .ShowDropShadow = myGfxTemplate.GfxElements(objIdx).ShowDropShadow
                .ForceUpperCase = myGfxTemplate.GfxElements(objIdx).ForceUpperCase
                .GraphicObjFont = myGfxTemplate.GfxElements(objIdx).GraphicObjFont
            End With
        End If

        '*Update the Listbox of GFX Objects In the layer
        ListGFXObjs()

        'Redraw all layer objects
        ReDraw()
    End Sub
#End Region

End Class
