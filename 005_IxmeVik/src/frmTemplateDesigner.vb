' Lets the user add text-like elements to the template being designed, and turn forced upper case
' on or off for the selected ones. Each add routine first picks an array slot in
' myGfxTemplate.GfxElements. It either grows the array by one at the end or, after a confirm
' dialog, reuses the text-like element selected in lstGfxObjs, whose list positions are treated as
' element indices. A new element takes its colours, flags and font from the form's pickers and
' check boxes and is placed at the top centre of the visible design panel, while a reused element
' keeps its own styling. Every add then rebuilds the object list and repaints, which keeps the
' list and the array in step.
Partial Public Class frmTemplate
    Inherits System.Windows.Forms.Form

#Region "Events"
#Region "Control Events"

    ''' <summary>
    ''' Runs on every tick or untick and copies the box's new state to each selected element whose
    ''' type is one of the text-like kinds tested below. Selected elements of any other type are
    ''' left alone. The panel is redrawn even when nothing was changed.
    ''' </summary>
    Private Sub chkForceUpper_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkForceUpper.CheckedChanged
        ' Apply the upper case setting to every selected text-like object
        Dim itmIdx As Integer = 0
        ' gfxIdx is the element index read from the list selection, while itmIdx only counts
        ' positions within the selection.
        Dim gfxIdx As Integer = 0

        ' With no selection the count is 0, so maxI is -1 and the loop body never runs.
        Dim maxI = lstGfxObjs.SelectedIndices.Count - 1
        For itmIdx = 0 To maxI
            gfxIdx = lstGfxObjs.SelectedIndices.Item(itmIdx) ' the list item index returns the index of the Graphics object in the array (i)
            ' AndAlso stops at a missing template, array or element before any type is read. The
            ' type tests are joined with Or, so once the element exists every one of them is
            ' evaluated.
            If Not myGfxTemplate Is Nothing AndAlso Not myGfxTemplate.GfxElements Is Nothing AndAlso myGfxTemplate.GfxElements.Length > itmIdx AndAlso Not myGfxTemplate.GfxElements(gfxIdx) Is Nothing AndAlso (myGfxTemplate.GfxElements(gfxIdx).GraphicObjType = clsGFXElement.ObjTypes.DynamicObj Or clsGFXElement.IsRTDType(myGfxTemplate.GfxElements(gfxIdx).GraphicObjType) Or myGfxTemplate.GfxElements(gfxIdx).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or myGfxTemplate.GfxElements(gfxIdx).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or myGfxTemplate.GfxElements(gfxIdx).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Or myGfxTemplate.GfxElements(gfxIdx).GraphicObjType = clsGFXElement.ObjTypes.TextObj Or myGfxTemplate.GfxElements(gfxIdx).GraphicObjType = clsGFXElement.ObjTypes.WebVariable) Then
                myGfxTemplate.GfxElements(gfxIdx).ForceUpperCase = chkForceUpper.Checked
            End If
        Next itmIdx

        ' One repaint after the loop shows every changed element with its new casing at once.
        ReDraw()


    End Sub


#End Region

    ''' <summary>
    ''' The button holds no logic of its own; slot choice, naming and placement all happen in
    ''' AddText2.
    ''' </summary>
    Private Sub btnAddTxt_Click(sender As System.Object, e As System.EventArgs) Handles btnAddTxt.Click
        AddText2()
    End Sub

#End Region

#Region "Exterior function calls"
    ''' <summary>
    ''' Adds a plain text element, or turns the selected text-like element into plain text with a
    ''' new name. The slot ends up in objCount: 0 for an empty template, the selected list index
    ''' after a confirmed replace, otherwise the current array length, which is one past the last
    ''' element.
    ''' </summary>
    Private Sub AddText2()
        Dim objCount As Integer
        Dim objDR As DialogResult
        Dim doReplace As Boolean = False
        ' A template with no elements yet starts at slot 0 and is never asked about replacing.
        If myGfxTemplate.GfxElements Is Nothing Then
            objCount = 0
        Else
            ' Only list positions from 2 upward can be offered for replacement. No selection (-1)
            ' and the first two positions go straight to appending.
            If lstGfxObjs.SelectedIndex > 1 Then
                'there is a selected item ' dont check last selected item index good for replacing contents of an existing item.
                If myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex) IsNot Nothing AndAlso (myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.DynamicObj Or clsGFXElement.IsRTDType(myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType) Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.TextObj Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.WebVariable) Then
                    ' Requiring count minus index to be at least 2 keeps the last list entry out.
                    ' With 6 entries, index 4 gives 2 and prompts, while index 5 gives 1 and
                    ' appends.
                    If lstGfxObjs.Items.Count - lstGfxObjs.SelectedIndex >= 2 Then
                        Dim objMsgbox As New diaMsgBox("Replace selected Item?", "Replace Selected", True, True, False, False, False, 1.0, diaMsgBox.FontSize.Font_16)
                        ' The dialog is modal to this form, so the add waits here for the answer.
                        objDR = objMsgbox.ShowDialog(Me)
                        ' Both OK and Yes count as consent. Any other result appends a new element
                        ' instead of replacing.
                        If objDR = Windows.Forms.DialogResult.OK Or objDR = Windows.Forms.DialogResult.Yes Then
                            ' replace the selected elements contents at the selected index
                            objCount = lstGfxObjs.SelectedIndex
                            doReplace = True
                        Else
                            ' Declining the prompt does not cancel the add; a new text element
                            ' still goes at the end of the array.
                            objCount = myGfxTemplate.GfxElements.Length
                        End If
                    Else
                        objCount = myGfxTemplate.GfxElements.Length
                    End If
                Else
                    ' A selected element of a non-text type is never replaced, and the new text
                    ' element is appended instead.
                    objCount = myGfxTemplate.GfxElements.Length
                End If
            Else
                objCount = myGfxTemplate.GfxElements.Length
            End If
        End If

        If Not doReplace Then
            ' On append objCount equals the old length, so ReDim Preserve with it as the upper
            ' bound grows the array by exactly one and keeps existing elements. For example,
            ' elements 0..2 become 0..3 with the new slot 3. When the array was Nothing, objCount
            ' 0 yields a single slot.
            ReDim Preserve myGfxTemplate.GfxElements(objCount)
            myGfxTemplate.GfxElements(objCount) = New clsGFXElement
            ' The panel size is recorded only for a newly created element. A replaced element
            ' keeps the parent size it already had.
            myGfxTemplate.GfxElements(objCount).GraphicObjParentSize = pnl_Child.Size
        End If

        Dim textLoc As Point
        ' The prompt is placed at the form's horizontal centre in screen terms, for example left
        ' 100 and width 800 give 500. Y is the form's vertical centre in screen terms.
        Dim useX As Integer = CInt((Me.Location.X + (Me.Width / 2)))
        Dim useY As Integer = CInt(Me.Location.Y + (Me.Height / 2))
        textLoc = New System.Drawing.Point(useX, useY)
        ' The name prompt appears on both paths, so a replace always renames the element as well.
        Dim objName As String = InputBox("Enter a name for this field", "New Text Object", , textLoc.X, textLoc.Y)
        ' An empty reply, which InputBox also returns on Cancel, falls back to Text plus the slot
        ' index, for example Text4 for slot 4. The element stays in the array either way.
        If objName = "" Then
            myGfxTemplate.GfxElements(objCount).GraphicObjName = "Text" & objCount.ToString
        Else
            ' A non-empty name passes through both cleaning helpers in this order before it is
            ' stored.
            objName = CleanString4Paths(objName)
            objName = CleanStrings4ReservedNames(objName)
            myGfxTemplate.GfxElements(objCount).GraphicObjName = objName
        End If
        objName = Nothing

        ' The font object is made on both paths, but it is stored on the element only in the
        ' new-element branch below.
        Dim txtfont As New clsGFXElement.clsFont()

        If Not doReplace Then
            Dim tLoc As New System.Drawing.Point
            tLoc.Y = 0
            Dim useStartX As Integer = pnl_Child.Location.X
            Dim useEndX As Integer = pnl_Child.Width + pnl_Child.Location.X
            Dim useDist As Integer = 0
            ' The default X aims at the middle of the part of the panel that shows inside
            ' gbox_parent. When the panel's left edge is at or left of the parent's, the hidden
            ' width (-useStartX) is added to half of the shown span. That span is the parent's
            ' width if the panel runs past its right side, else the panel's right edge. Example:
            ' left -200, width 1600, parent 800 gives end 1400 > 800, so 400 + 200 = 600.
            If useStartX <= 0 Then ' its negative
                ' if the end is greater than the gbox 
                If useEndX > gbox_parent.Width Then
                    ' use the width of the box / 2
                    useDist = CInt(gbox_parent.Width / 2 + (useStartX * -1))
                Else
                    ' else use the end of the cross hair / 2
                    useDist = CInt(useEndX / 2 + (useStartX * -1))
                End If
                ' Dividing by the zoom fraction turns screen pixels into unzoomed element
                ' coordinates. At 200 percent, 600 becomes 300; at 50 percent it becomes 1200.
                ' CInt rounds halves to the even integer.
                tLoc.X = CInt(useDist / (pnl_Child.ZoomPercent / 100))
            Else
                ' its positive!!!
                ' so use the width of the hair line / 2
                useEndX = CInt(pnl_Child.Width / (pnl_Child.ZoomPercent / 100))
                ' When the panel starts right of the parent's left edge, no offset is added and X
                ' is half the unzoomed panel width. For example, width 1000 at 50 percent gives
                ' 2000, so X is 1000.
                useDist = CInt(useEndX / 2)
                tLoc.X = useDist
            End If
            tLoc.Y = 0 ' top of the pnl_child

            ' A new element takes the current picker colours and check box states. Alignment is
            ' always centred and anti-aliasing always on, whatever the controls show, and the
            ' displayed text starts out as the element's name.
            With myGfxTemplate.GfxElements(objCount)
                .GraphicObjText = myGfxTemplate.GfxElements(objCount).GraphicObjName
                .GraphicObjTextColor = picTextColor.BackColor.ToArgb
                .GraphicObjTextColor2 = picTextColor2.BackColor.ToArgb()
                .GraphicObjTextStrokeColor = picTextStrokeColor.BackColor.ToArgb
                .GraphicObjLocation = tLoc
                .GraphicObjType = clsGFXElement.ObjTypes.TextObj
                .TextAlignment = clsGFXElement.Alignment.AlignCenter
                .ShowAntiAlias = True
                .UseWordWrap = chkWordWrap.Checked
                .ShowDropShadow = chkDropShadow.Checked
                .ForceUpperCase = chkForceUpper.Checked
                ' fLastSelectedFont is the font last picked on this form. Without one, the element
                ' gets Times New Roman at size 14 with style 0.
                If fLastSelectedFont IsNot Nothing Then
                    txtfont.FontFamilyName = fLastSelectedFont.FontFamily.Name.ToString
                    txtfont.FontSize = fLastSelectedFont.Size
                    txtfont.FontStyle = fLastSelectedFont.Style
                    myGfxTemplate.GfxElements(objCount).GraphicObjFont = txtfont
                Else
                    txtfont.FontFamilyName = "Times New Roman"
                    txtfont.FontSize = 14
                    txtfont.FontStyle = 0
                    myGfxTemplate.GfxElements(objCount).GraphicObjFont = txtfont
                End If
            End With
        Else
            ' On replace the element keeps its colours, location, alignment and flags, because
            ' each property is set to its own current value. Only the text, which becomes the new
            ' name, and the type, which becomes plain text, actually change.
            With myGfxTemplate.GfxElements(objCount)
                .GraphicObjText = myGfxTemplate.GfxElements(objCount).GraphicObjName
                .GraphicObjTextColor = myGfxTemplate.GfxElements(objCount).GraphicObjTextColor
                .GraphicObjTextColor2 = myGfxTemplate.GfxElements(objCount).GraphicObjTextColor2
                .GraphicObjTextStrokeColor = myGfxTemplate.GfxElements(objCount).GraphicObjTextStrokeColor
                .GraphicObjLocation = myGfxTemplate.GfxElements(objCount).GraphicObjLocation
                .GraphicObjType = clsGFXElement.ObjTypes.TextObj
                .TextAlignment = myGfxTemplate.GfxElements(objCount).TextAlignment
                .ShowAntiAlias = myGfxTemplate.GfxElements(objCount).ShowAntiAlias
                .UseWordWrap = myGfxTemplate.GfxElements(objCount).UseWordWrap
                .ShowDropShadow = myGfxTemplate.GfxElements(objCount).ShowDropShadow
                .ForceUpperCase = myGfxTemplate.GfxElements(objCount).ForceUpperCase
                txtfont.FontFamilyName = myGfxTemplate.GfxElements(objCount).GraphicObjFont.FontFamilyName
                txtfont.FontSize = myGfxTemplate.GfxElements(objCount).GraphicObjFont.FontSize
                txtfont.FontStyle = myGfxTemplate.GfxElements(objCount).GraphicObjFont.FontStyle
            End With
        End If

        ' The list is rebuilt so its entries match the array again. The panel is then invalidated,
        ' so it repaints on the next paint cycle instead of through ReDraw.
        ListGFXObjs()
        pnl_Child.Invalidate()
    End Sub
    ''' <summary>
    ''' Adds or repurposes an element bound to one of four external data sources chosen by
    ''' RTDSrcNumber, showing field dataIndex of that source. It uses AddText2's slot choice,
    ''' placement and styling rules but asks for no name. A negative index or a source number below
    ''' 1 does nothing at all.
    ''' </summary>
    Public Sub AddDynamicText(ByVal RTDSrcNumber As Integer, ByVal dataIndex As Integer, ByVal dataDec As String)
        ' RTDSrcNumber is 1-4 : dataIndex is the index in the RTD data fields: dataDec is the data field description
        If RTDSrcNumber >= 1 AndAlso dataIndex >= 0 Then
            Dim objCount As Integer
            Dim objDR As DialogResult
            Dim doReplace As Boolean = False
            ' Slot choice mirrors AddText2: slot 0 for an empty array, the selected index after a
            ' confirmed replace, otherwise the array length.
            If myGfxTemplate.GfxElements Is Nothing Then
                objCount = 0
            Else
                If lstGfxObjs.SelectedIndex > 1 Then
                    'there is a selected item // dont check last selected item index good for replacing contents of an existing item.
                    If myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex) IsNot Nothing AndAlso (myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.DynamicObj Or clsGFXElement.IsRTDType(myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType) Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.TextObj Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.WebVariable) Then
                        If lstGfxObjs.Items.Count - lstGfxObjs.SelectedIndex >= 2 Then
                            Dim objMsgbox As New diaMsgBox("Replace selected Item?", "Replace Selected", True, True, False, False, False, 1.0, diaMsgBox.FontSize.Font_16)
                            ' Modal confirm, as in AddText2. Declining or dismissing it still
                            ' appends a new element.
                            objDR = objMsgbox.ShowDialog(Me)
                            If objDR = Windows.Forms.DialogResult.OK Or objDR = Windows.Forms.DialogResult.Yes Then
                                ' replace the selected elements contents at the selected index
                                objCount = lstGfxObjs.SelectedIndex
                                ' A confirmed replace keeps the chosen element's styling, but the
                                ' element is rebound to the new source below, whatever type it had
                                ' before.
                                doReplace = True
                            Else
                                objCount = myGfxTemplate.GfxElements.Length
                            End If
                        Else
                            objCount = myGfxTemplate.GfxElements.Length
                        End If
                    Else
                        objCount = myGfxTemplate.GfxElements.Length
                    End If
                Else
                    objCount = myGfxTemplate.GfxElements.Length
                End If
            End If

            If Not doReplace Then
                ' The array only grows after the slot decision, so a declined prompt still ends
                ' with one more element.
                ReDim Preserve myGfxTemplate.GfxElements(objCount)
                myGfxTemplate.GfxElements(objCount) = New clsGFXElement
                myGfxTemplate.GfxElements(objCount).GraphicObjParentSize = pnl_Child.Size
            End If

            ' The field index and description are stored on both new and replaced elements, before
            ' the preview text is picked.
            myGfxTemplate.GfxElements(objCount).DynamicSRCDataField = dataIndex
            myGfxTemplate.GfxElements(objCount).DynamicSRCDesc = dataDec

            ' The preview text is the source's current value for that field. The check Length >=
            ' dataIndex + 1 keeps the index in range: 5 fields allow indexes 0 to 4, and index 5
            ' gets the placeholder []. A source that returns no field array also gets [].
            If RTDSrcNumber = 1 Then
                If frmUI.UcExternalData1.GetConsoleDataFields IsNot Nothing Then
                    If frmUI.UcExternalData1.GetConsoleDataFields.Length >= dataIndex + 1 Then
                        myGfxTemplate.GfxElements(objCount).GraphicObjText = frmUI.UcExternalData1.GetConsoleDataFields(dataIndex)
                    Else
                        myGfxTemplate.GfxElements(objCount).GraphicObjText = "[]"
                    End If
                Else
                    myGfxTemplate.GfxElements(objCount).GraphicObjText = "[]"
                End If
            ElseIf RTDSrcNumber = 2 Then
                If frmUI.UcExternalData2.GetConsoleDataFields IsNot Nothing Then
                    If frmUI.UcExternalData2.GetConsoleDataFields.Length >= dataIndex + 1 Then
                        myGfxTemplate.GfxElements(objCount).GraphicObjText = frmUI.UcExternalData2.GetConsoleDataFields(dataIndex)
                    Else
                        myGfxTemplate.GfxElements(objCount).GraphicObjText = "[]"
                    End If
                Else
                    myGfxTemplate.GfxElements(objCount).GraphicObjText = "[]"
                End If
            ElseIf RTDSrcNumber = 3 Then
                If frmUI.UcExternalData3.GetConsoleDataFields IsNot Nothing Then
                    If frmUI.UcExternalData3.GetConsoleDataFields.Length >= dataIndex + 1 Then
                        myGfxTemplate.GfxElements(objCount).GraphicObjText = frmUI.UcExternalData3.GetConsoleDataFields(dataIndex)
                    Else
                        myGfxTemplate.GfxElements(objCount).GraphicObjText = "[]"
                    End If
                Else
                    myGfxTemplate.GfxElements(objCount).GraphicObjText = "[]"
                End If
            ElseIf RTDSrcNumber = 4 Then
                If frmUI.UcExternalData4.GetConsoleDataFields IsNot Nothing Then
                    If frmUI.UcExternalData4.GetConsoleDataFields.Length >= dataIndex + 1 Then
                        myGfxTemplate.GfxElements(objCount).GraphicObjText = frmUI.UcExternalData4.GetConsoleDataFields(dataIndex)
                    Else
                        myGfxTemplate.GfxElements(objCount).GraphicObjText = "[]"
                    End If
                Else
                    myGfxTemplate.GfxElements(objCount).GraphicObjText = "[]"
                End If
            End If

            ' The type follows the source number. A number above 4 passes the entry check but
            ' matches no branch in either chain, so that element gets neither text nor type here.
            If RTDSrcNumber = 1 Then
                myGfxTemplate.GfxElements(objCount).GraphicObjType = clsGFXElement.ObjTypes.RTD1
            ElseIf RTDSrcNumber = 2 Then
                myGfxTemplate.GfxElements(objCount).GraphicObjType = clsGFXElement.ObjTypes.RTD2
            ElseIf RTDSrcNumber = 3 Then
                myGfxTemplate.GfxElements(objCount).GraphicObjType = clsGFXElement.ObjTypes.RTD3
            ElseIf RTDSrcNumber = 4 Then
                myGfxTemplate.GfxElements(objCount).GraphicObjType = clsGFXElement.ObjTypes.RTD4
            End If

            If Not doReplace Then
                Dim tLoc As New System.Drawing.Point
                tLoc.Y = 0
                Dim useStartX As Integer = pnl_Child.Location.X
                Dim useEndX As Integer = pnl_Child.Width + pnl_Child.Location.X

                Dim useDist As Integer = 0
                ' Same top-centre placement as AddText2, worked out in unzoomed panel coordinates.
                If useStartX <= 0 Then ' its negative
                    ' if the end is greater than the gbox 
                    If useEndX > gbox_parent.Width Then
                        ' use the width of the box / 2
                        useDist = CInt(gbox_parent.Width / 2 + (useStartX * -1))
                    Else
                        ' else use the end of the cross hair / 2
                        useDist = CInt(useEndX / 2 + (useStartX * -1))
                    End If
                    tLoc.X = CInt(useDist / (pnl_Child.ZoomPercent / 100))
                Else
                    ' its positive!!!
                    ' so use the width of the hair line / 2
                    useEndX = CInt(pnl_Child.Width / (pnl_Child.ZoomPercent / 100))
                    useDist = CInt(useEndX / 2)
                    tLoc.X = useDist
                End If
                tLoc.Y = 0 ' top of the pnl_child
                ' No name is given to a new dynamic element, and its text stays the field preview
                ' set above.
                With myGfxTemplate.GfxElements(objCount)
                    .GraphicObjTextColor = picTextColor.BackColor.ToArgb
                    .GraphicObjTextColor2 = picTextColor2.BackColor.ToArgb()
                    .GraphicObjTextStrokeColor = picTextStrokeColor.BackColor.ToArgb
                    .GraphicObjLocation = tLoc
                    .TextAlignment = clsGFXElement.Alignment.AlignCenter
                    .ShowAntiAlias = True
                    .UseWordWrap = chkWordWrap.Checked
                    .ShowDropShadow = chkDropShadow.Checked
                    .ForceUpperCase = chkForceUpper.Checked
                    ' A fresh font object is built for each element, from the last picked font or
                    ' the Times New Roman 14 default.
                    Dim txtfont As New clsGFXElement.clsFont()
                    If fLastSelectedFont IsNot Nothing Then
                        txtfont.FontFamilyName = fLastSelectedFont.FontFamily.Name.ToString
                        txtfont.FontSize = fLastSelectedFont.Size
                        txtfont.FontStyle = fLastSelectedFont.Style
                        myGfxTemplate.GfxElements(objCount).GraphicObjFont = txtfont
                    Else
                        txtfont.FontFamilyName = "Times New Roman"
                        txtfont.FontSize = 14
                        txtfont.FontStyle = 0
                        myGfxTemplate.GfxElements(objCount).GraphicObjFont = txtfont
                    End If
                    txtfont = Nothing
                End With
            Else
                ' Replacing keeps styling, location and font by setting each property to its own
                ' current value.
                With myGfxTemplate.GfxElements(objCount)
                    .GraphicObjTextColor = myGfxTemplate.GfxElements(objCount).GraphicObjTextColor
                    .GraphicObjTextColor2 = myGfxTemplate.GfxElements(objCount).GraphicObjTextColor2
                    .GraphicObjTextStrokeColor = myGfxTemplate.GfxElements(objCount).GraphicObjTextStrokeColor
                    .GraphicObjLocation = myGfxTemplate.GfxElements(objCount).GraphicObjLocation
                    .TextAlignment = myGfxTemplate.GfxElements(objCount).TextAlignment
                    .ShowAntiAlias = myGfxTemplate.GfxElements(objCount).ShowAntiAlias
                    .UseWordWrap = myGfxTemplate.GfxElements(objCount).UseWordWrap
                    .ShowDropShadow = myGfxTemplate.GfxElements(objCount).ShowDropShadow
                    .ForceUpperCase = myGfxTemplate.GfxElements(objCount).ForceUpperCase
                    .GraphicObjFont = myGfxTemplate.GfxElements(objCount).GraphicObjFont
                End With
            End If

            ' Unlike AddText2, the panel is repainted right away through ReDraw once the list is
            ' rebuilt.
            ListGFXObjs()
            ReDraw()
        End If
    End Sub
    ''' <summary>
    ''' Adds or repurposes an element bound to one of two StatCrew controls, chosen by iCntrlIdx 1
    ''' or 2; any other value does nothing. Slot choice, placement and styling follow AddText2, and
    ''' no name is asked for.
    ''' </summary>
    Public Sub AddStatCrewText(ByVal iCntrlIdx As Integer, ByVal dataIndex As Integer, ByVal dataDesc As String)
        If iCntrlIdx = 1 OrElse iCntrlIdx = 2 Then
            Dim objCount As Integer
            Dim objDR As DialogResult
            Dim doReplace As Boolean = False
            If myGfxTemplate.GfxElements Is Nothing Then
                objCount = 0
            Else
                If lstGfxObjs.SelectedIndex > 1 Then
                    'there is a selected item  ' dont check last selected item index good for replacing contents of an existing item.
                    If myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex) IsNot Nothing AndAlso (myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.DynamicObj Or clsGFXElement.IsRTDType(myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType) Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.TextObj Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.WebVariable) Then
                        If lstGfxObjs.Items.Count - lstGfxObjs.SelectedIndex >= 2 Then
                            Dim objMsgbox As New diaMsgBox("Replace selected Item?", "Replace Selected", True, True, False, False, False, 1.0, diaMsgBox.FontSize.Font_16)
                            objDR = objMsgbox.ShowDialog(Me)
                            If objDR = Windows.Forms.DialogResult.OK Or objDR = Windows.Forms.DialogResult.Yes Then
                                ' replace the selected elements contents at the selected index
                                objCount = lstGfxObjs.SelectedIndex
                                doReplace = True
                            Else
                                ' Declining the replace still appends a new StatCrew element
                                ' rather than cancelling.
                                objCount = myGfxTemplate.GfxElements.Length
                            End If
                        Else
                            objCount = myGfxTemplate.GfxElements.Length
                        End If
                    Else
                        objCount = myGfxTemplate.GfxElements.Length
                    End If
                Else
                    ' object count = num GFX elements
                    objCount = myGfxTemplate.GfxElements.Length
                End If
            End If

            If Not doReplace Then
                ReDim Preserve myGfxTemplate.GfxElements(objCount)
                myGfxTemplate.GfxElements(objCount) = New clsGFXElement
                myGfxTemplate.GfxElements(objCount).GraphicObjParentSize = pnl_Child.Size
            End If
            ' The type is set straight after the slot is chosen and before the data lookup, so it
            ' holds even when no preview value is found.
            If iCntrlIdx = 1 Then
                myGfxTemplate.GfxElements(objCount).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj
            Else
                myGfxTemplate.GfxElements(objCount).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2
            End If
            ' Unlike the other add routines, the parent size is refreshed here for replaced
            ' elements as well.
            myGfxTemplate.GfxElements(objCount).GraphicObjParentSize = pnl_Child.Size

            myGfxTemplate.GfxElements(objCount).DynamicSRCDataField = dataIndex
            myGfxTemplate.GfxElements(objCount).DynamicSRCDesc = dataDesc

            ' strList stays Nothing when the matching control is missing. In that case the
            ' element's text is not touched.
            Dim strList As ArrayList = Nothing
            Dim itmO As Object
            ' Control 1 supplies StatCrewObj elements and control 2 supplies StatCrewObj2,
            ' matching the type set above.
            If iCntrlIdx = 1 Then
                If frmUI.UcStatCrew1 IsNot Nothing Then
                    strList = frmUI.UcStatCrew1.StatCrew_Data_Field_Values
                End If
            Else
                If frmUI.UcStatCrew2 IsNot Nothing Then
                    strList = frmUI.UcStatCrew2.StatCrew_Data_Field_Values
                End If
            End If
            '------------------------------------------------------------- test for nothing!
            If strList IsNot Nothing Then
                '--------------------------------------------------------- test for valid dataIndex
                If dataIndex >= 0 Then
                    '----------------------------------------------------- test for out of bounds 
                    If dataIndex < strList.Count Then
                        '------------------------------------------------- test for nothing
                        itmO = strList(dataIndex)
                        ' A null entry, a negative index or an index past the end leaves the text
                        ' as it was: the default for a new element, the previous text for a
                        ' replaced one. With 10 values, dataIndex 9 reads the last value and 10 is
                        ' skipped.
                        If Not itmO Is Nothing Then
                            myGfxTemplate.GfxElements(objCount).GraphicObjText = itmO.ToString
                        End If
                    End If
                End If
            End If

            ' New elements get the same top-centre position as in AddText2.
            If Not doReplace Then
                Dim tLoc As New System.Drawing.Point
                tLoc.Y = 0
                Dim useStartX As Integer = pnl_Child.Location.X
                Dim useEndX As Integer = pnl_Child.Width + pnl_Child.Location.X

                Dim useDist As Integer = 0
                If useStartX <= 0 Then ' its negative
                    ' if the end is greater than the gbox 
                    If useEndX > gbox_parent.Width Then
                        ' use the width of the box / 2
                        useDist = CInt(gbox_parent.Width / 2 + (useStartX * -1))
                    Else
                        ' else use the end of the cross hair / 2
                        useDist = CInt(useEndX / 2 + (useStartX * -1))
                    End If
                    tLoc.X = CInt(useDist / (pnl_Child.ZoomPercent / 100))
                Else
                    ' its positive!!!
                    ' so use the width of the hair line / 2
                    useEndX = CInt(pnl_Child.Width / (pnl_Child.ZoomPercent / 100))
                    useDist = CInt(useEndX / 2)
                    tLoc.X = useDist
                End If
                tLoc.Y = 0 ' top of the pnl_child

                ' Colours, flags and font come from the form controls, as in the other add
                ' routines.
                With myGfxTemplate.GfxElements(objCount)
                    .GraphicObjTextColor = picTextColor.BackColor.ToArgb
                    .GraphicObjTextColor2 = picTextColor2.BackColor.ToArgb()
                    .GraphicObjTextStrokeColor = picTextStrokeColor.BackColor.ToArgb
                    .GraphicObjLocation = tLoc
                    .TextAlignment = clsGFXElement.Alignment.AlignCenter
                    .ShowAntiAlias = True
                    .UseWordWrap = chkWordWrap.Checked
                    .ShowDropShadow = chkDropShadow.Checked
                    .ForceUpperCase = chkForceUpper.Checked

                    tLoc = Nothing
                    Dim txtfont As New clsGFXElement.clsFont()
                    If fLastSelectedFont IsNot Nothing Then
                        txtfont.FontFamilyName = fLastSelectedFont.FontFamily.Name.ToString
                        txtfont.FontSize = fLastSelectedFont.Size
                        txtfont.FontStyle = fLastSelectedFont.Style
                        myGfxTemplate.GfxElements(objCount).GraphicObjFont = txtfont
                    Else
                        txtfont.FontFamilyName = "Times New Roman"
                        txtfont.FontSize = 14
                        txtfont.FontStyle = 0
                        myGfxTemplate.GfxElements(objCount).GraphicObjFont = txtfont
                    End If
                    txtfont = Nothing
                End With
            Else
                ' Replaced elements keep their styling, location and font.
                With myGfxTemplate.GfxElements(objCount)
                    .GraphicObjTextColor = myGfxTemplate.GfxElements(objCount).GraphicObjTextColor
                    .GraphicObjTextColor2 = myGfxTemplate.GfxElements(objCount).GraphicObjTextColor2
                    .GraphicObjTextStrokeColor = myGfxTemplate.GfxElements(objCount).GraphicObjTextStrokeColor
                    .GraphicObjLocation = myGfxTemplate.GfxElements(objCount).GraphicObjLocation
                    .TextAlignment = myGfxTemplate.GfxElements(objCount).TextAlignment
                    .ShowAntiAlias = myGfxTemplate.GfxElements(objCount).ShowAntiAlias
                    .UseWordWrap = myGfxTemplate.GfxElements(objCount).UseWordWrap
                    .ShowDropShadow = myGfxTemplate.GfxElements(objCount).ShowDropShadow
                    .ForceUpperCase = myGfxTemplate.GfxElements(objCount).ForceUpperCase
                    .GraphicObjFont = myGfxTemplate.GfxElements(objCount).GraphicObjFont
                End With
            End If

            ' The list is rebuilt so its indices match the array again, then the panel is redrawn.
            ListGFXObjs()
            ReDraw()
        End If
    End Sub
#End Region

End Class
