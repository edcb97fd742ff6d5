' Edits a graphics template that is drawn on a zoomable, scrollable panel inside a group box. The
' three add routines follow one pattern. Each decides whether to overwrite the selected text-type
' element of myGfxTemplate.GfxElements (after a Yes/OK confirmation) or append a new one. It then
' binds the element to its data source, places and styles a new element from the form's current
' controls, and ends with ListGFXObjs and ReDraw. Set_child sizes the panel and canvas to a
' display, creating the template when none exists; CenterPanel positions the panel from the scroll
' bars and reruns whenever either bar moves. Drawing helpers paint a percentage ruler above the
' panel on each group box paint and a 32-pixel guide grid as the panel's background image.
Partial Public Class frmTemplate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the button tag passed to Set_child; in the code shown it is written only there.
    ''' </summary>
    Public iButtonTag As Integer

    ''' <summary>
    ''' This sub Adds or overwrites a Dynamically bound Text object, based on the Person Data entered in the user control
    ''' </summary>
    Private Sub AddStatCrewText(ByVal iCntrlIdx As Integer)
        ' Only the two StatCrew control indexes are handled; any other value returns before the
        ' template is touched.
        If iCntrlIdx <> frmUI.ucStatCrewIndex.one And iCntrlIdx <> frmUI.ucStatCrewIndex.two Then Exit Sub
        Dim ft_Replace As Boolean = False
        ' Index of the GfxElements slot the element will occupy: 0 when the array does not exist
        ' yet, the current Length when appending, or the selected list index when replacing.
        Dim iArrayindex As Integer
        If myGfxTemplate.GfxElements Is Nothing Then
            iArrayindex = 0
        Else
            ' The list row index is used directly as the GfxElements index, so list rows and array
            ' slots are assumed to line up; rows 0 and 1 are never offered for replacement.
            If Me.lstGfxObjs.SelectedIndex > 1 Then
                If myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex) IsNot Nothing Then
                    ' Replacement is offered only when the selected element is one of these eight
                    ' text-bearing types; any other kind of element is left alone and a new one is
                    ' appended instead.
                    If myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.DynamicObj Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.RTD1 Or _
                        myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.RTD2 Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or _
                        myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Or _
                        myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.TextObj Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.WebVariable Then
                        ' The prompt appears only when at least one row follows the selection.
                        ' With 5 rows, selection 3 gives 5 - 3 = 2 and prompts, while selection 4
                        ' gives 1 and appends.
                        If lstGfxObjs.Items.Count - lstGfxObjs.SelectedIndex >= 2 Then
                            Dim myDialog As New diaMsgBox("Replace selected Item?", "Replace Selected", True, True, False, False, False, 1.0)
                            Dim myResult As DialogResult = myDialog.ShowDialog(Me)
                            ' Either OK or Yes counts as consent; any other result, such as
                            ' closing the box, appends a new element instead.
                            If myResult = Windows.Forms.DialogResult.OK Or myResult = Windows.Forms.DialogResult.Yes Then
                                iArrayindex = lstGfxObjs.SelectedIndex
                                ft_Replace = True
                            Else
                                iArrayindex = myGfxTemplate.GfxElements.Length
                            End If
                        Else
                            iArrayindex = myGfxTemplate.GfxElements.Length
                        End If
                    Else
                        iArrayindex = myGfxTemplate.GfxElements.Length
                    End If
                Else
                    iArrayindex = myGfxTemplate.GfxElements.Length
                End If
            Else
                iArrayindex = myGfxTemplate.GfxElements.Length
            End If

        End If
        If ft_Replace = False Then
            ' Appending grows the array by exactly one slot because iArrayindex equals the old
            ' Length, or 0 for a new array; Preserve keeps the existing elements.
            ReDim Preserve myGfxTemplate.GfxElements(iArrayindex)
            myGfxTemplate.GfxElements(iArrayindex) = New clsGFXElement

            ' A new element records the panel size it was placed against.
            myGfxTemplate.GfxElements(iArrayindex).GraphicObjParentSize = Me.pnl_Child.Size
        End If

        If iCntrlIdx = frmUI.ucStatCrewIndex.one Then
            myGfxTemplate.GfxElements(iArrayindex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj
        Else
            myGfxTemplate.GfxElements(iArrayindex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2
        End If
        myGfxTemplate.GfxElements(iArrayindex).GraphicObjParentSize = Me.pnl_Child.Size
        If iCntrlIdx = frmUI.ucStatCrewIndex.one Then
            ' The combo box's SelectedIndex serves as the stored field number and as the index
            ' into the control's value array, so a field must be selected before this runs. The
            ' description is the text of the combo item.
            myGfxTemplate.GfxElements(iArrayindex).DynamicSRCDataField = cbox_SCFields.SelectedIndex
        Else
            myGfxTemplate.GfxElements(iArrayindex).DynamicSRCDataField = cbox_SCFields2.SelectedIndex
        End If
        If iCntrlIdx = frmUI.ucStatCrewIndex.one Then
            myGfxTemplate.GfxElements(iArrayindex).DynamicSRCDesc = cbox_SCFields.Items(cbox_SCFields.SelectedIndex).ToString
        Else
            myGfxTemplate.GfxElements(iArrayindex).DynamicSRCDesc = cbox_SCFields2.Items(cbox_SCFields2.SelectedIndex).ToString
        End If

        If iCntrlIdx = frmUI.ucStatCrewIndex.one Then
            ' A field with no current value leaves GraphicObjText unchanged: empty for a new
            ' element, or the old text when replacing.
            If frmUI.UcStatCrew1.StatCrew_Data_Field_Values(cbox_SCFields.SelectedIndex) IsNot Nothing Then
                myGfxTemplate.GfxElements(iArrayindex).GraphicObjText = frmUI.UcStatCrew1.StatCrew_Data_Field_Values(cbox_SCFields.SelectedIndex).ToString
            End If
        Else
            If frmUI.UcStatCrew2.StatCrew_Data_Field_Values(cbox_SCFields2.SelectedIndex) IsNot Nothing Then
                myGfxTemplate.GfxElements(iArrayindex).GraphicObjText = frmUI.UcStatCrew2.StatCrew_Data_Field_Values(cbox_SCFields2.SelectedIndex).ToString
            End If
        End If
        If iCntrlIdx = frmUI.ucStatCrewIndex.one Then
            myGfxTemplate.GfxElements(iArrayindex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj
        Else
            myGfxTemplate.GfxElements(iArrayindex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2
        End If
        ' Only new elements take position and styling from the form. A replaced element keeps its
        ' location, colours, alignment, flags and font; only its binding, type and text change.
        If ft_Replace = False Then
            Dim NewLoc As Point
            NewLoc.Y = 0
            Dim myFont As clsGFXElement.clsFont
            With pnl_Child
                Dim NewX As Integer = .Location.X
                Dim NewXend As Integer = .Width + .Location.X

                Dim iPX As Integer = 0
                ' X is set to the middle of the visible part of the panel, in unzoomed template
                ' coordinates. Example at 50% zoom: the panel is at X = -300 and 1920 wide on
                ' screen, in an 820-wide group box. The right edge 1620 exceeds 820, so iPX = 410
                ' + 300 = 710 and X = 710 / 0.5 = 1420.
                If NewX <= 0 Then
                    'myPanel is partially hidden on the left
                    If NewXend > Me.gbox_parent.Width Then
                        iPX = gbox_parent.Width / 2 + (NewX * -1)
                    Else
                        iPX = NewXend / 2 + (NewX * -1)
                    End If
                    NewLoc.X = iPX / (pnl_Child.ZoomPercent / 100)
                Else
                    'myPanel's left is visible on screen
                    NewXend = pnl_Child.Width / (pnl_Child.ZoomPercent / 100)
                    ' When the left edge is visible, the element goes to the template's horizontal
                    ' centre. A 960-pixel panel at 50% gives 960 / 0.5 = 1920 and X = 960.
                    iPX = NewXend / 2
                    NewLoc.X = iPX
                End If
                ' Y is always 0, so new text starts at the top edge of the template.
                NewLoc.Y = 0
                With myGfxTemplate.GfxElements(iArrayindex)
                    ' Colours come from the swatches' back colours and are stored as ARGB
                    ' integers.
                    .GraphicObjTextColor = picTextColor.BackColor.ToArgb
                    .GraphicObjTextColor2 = picTextColor2.BackColor.ToArgb
                    .GraphicObjTextStrokeColor = picTextStrokeColor.BackColor.ToArgb
                    .GraphicObjLocation = NewLoc
                    .TextAlignment = clsGFXElement.Alignment.AlignCenter
                    .ShowAntiAlias = True
                    .UseWordWrap = chkWordWrap.Checked
                    .ShowDropShadow = chkDropShadow.Checked
                    .ForceUpperCase = chkForceUpper.Checked
                End With
                NewLoc = New Point(0)
                myFont = New clsGFXElement.clsFont
                ' The font last chosen on the form is reused. With none, Times New Roman at size
                ' 14 with style 0 (Regular) is applied.
                If fLastSelectedFont IsNot Nothing Then
                    With myFont
                        .FontFamilyName = fLastSelectedFont.FontFamily.Name.ToString
                        .FontSize = fLastSelectedFont.Size
                        .FontStyle = fLastSelectedFont.Style
                    End With
                    myGfxTemplate.GfxElements(iArrayindex).GraphicObjFont = myFont
                Else
                    With myFont
                        .FontFamilyName = "Times New Roman"
                        .FontSize = 14
                        .FontStyle = 0
                    End With
                    myGfxTemplate.GfxElements(iArrayindex).GraphicObjFont = myFont
                End If
                myFont = Nothing
            End With
        Else
            ' Each property is assigned from itself, so the replaced element keeps its existing
            ' formatting.
            With myGfxTemplate.GfxElements(iArrayindex)
                .GraphicObjTextColor = myGfxTemplate.GfxElements(iArrayindex).GraphicObjTextColor
                .GraphicObjTextColor2 = myGfxTemplate.GfxElements(iArrayindex).GraphicObjTextColor2
                .GraphicObjTextStrokeColor = myGfxTemplate.GfxElements(iArrayindex).GraphicObjTextStrokeColor
                .GraphicObjLocation = myGfxTemplate.GfxElements(iArrayindex).GraphicObjLocation
                .TextAlignment = myGfxTemplate.GfxElements(iArrayindex).TextAlignment
                .ShowAntiAlias = myGfxTemplate.GfxElements(iArrayindex).ShowAntiAlias
                .UseWordWrap = myGfxTemplate.GfxElements(iArrayindex).UseWordWrap
                .ShowDropShadow = myGfxTemplate.GfxElements(iArrayindex).ShowDropShadow
                .ForceUpperCase = myGfxTemplate.GfxElements(iArrayindex).ForceUpperCase
                .GraphicObjFont = myGfxTemplate.GfxElements(iArrayindex).GraphicObjFont
            End With

        End If
        ' Runs on both the append and the replace path, once the array and the element are final.
        ListGFXObjs()
        ReDraw()
    End Sub
    ''' <summary>
    ''' This sub Adds or overwrites a Text Object bound to a Web Variable.
    ''' </summary>
    Private Sub AddWebVBLText()

        ' Uses the same append-or-replace decision as AddStatCrewText. The selected element is
        ' overwritten only if it is a text-type row at index 2 or higher, has a row after it, and
        ' the prompt is confirmed.
        Dim ft_Replace As Boolean = False
        Dim iArrayindex As Integer
        If myGfxTemplate.GfxElements Is Nothing Then
            iArrayindex = 0
        Else
            If Me.lstGfxObjs.SelectedIndex > 1 Then
                If myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex) IsNot Nothing Then
                    If myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.DynamicObj Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.RTD1 Or _
                        myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.RTD2 Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or _
                        myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Or _
                        myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.TextObj Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.WebVariable Then
                        If lstGfxObjs.Items.Count - lstGfxObjs.SelectedIndex >= 2 Then
                            Dim myDialog As New diaMsgBox("Replace selected Item?", "Replace Selected", True, True, False, False, False, 1.0)
                            Dim myResult As DialogResult = myDialog.ShowDialog(Me)
                            ' The dialog is disposed as soon as its result has been read.
                            myDialog.Dispose()
                            If myResult = Windows.Forms.DialogResult.OK Or myResult = Windows.Forms.DialogResult.Yes Then
                                iArrayindex = lstGfxObjs.SelectedIndex
                                ft_Replace = True
                            Else
                                iArrayindex = myGfxTemplate.GfxElements.Length
                            End If
                        Else
                            iArrayindex = myGfxTemplate.GfxElements.Length
                        End If
                    Else
                        iArrayindex = myGfxTemplate.GfxElements.Length
                    End If
                Else
                    iArrayindex = myGfxTemplate.GfxElements.Length
                End If
            Else
                iArrayindex = myGfxTemplate.GfxElements.Length
            End If

        End If
        If ft_Replace = False Then
            ReDim Preserve myGfxTemplate.GfxElements(iArrayindex)
            myGfxTemplate.GfxElements(iArrayindex) = New clsGFXElement
            myGfxTemplate.GfxElements(iArrayindex).GraphicObjParentSize = Me.pnl_Child.Size
        End If

        myGfxTemplate.GfxElements(iArrayindex).GraphicObjType = clsGFXElement.ObjTypes.WebVariable
        ' The user-variable combo's SelectedIndex is stored as the variable number and also used
        ' to look up the variable's current value.
        myGfxTemplate.GfxElements(iArrayindex).WebVariableNumber = cbox_UsrVbls.SelectedIndex
        Dim myVBLs As clsWebVBLs.classVBL = New clsWebVBLs.classVBL
        myVBLs.VBLType = clsWebVBLs.VblType.TextMSG
        ' GetVBL returns a classVBL that replaces the one just built; a Nothing result gives the
        ' element empty text.
        myVBLs = myVBLs.GetVBL(cbox_UsrVbls.SelectedIndex)

        If myVBLs IsNot Nothing Then
            myGfxTemplate.GfxElements(iArrayindex).GraphicObjText = myVBLs.VBLValue
        Else
            myGfxTemplate.GfxElements(iArrayindex).GraphicObjText = ""
        End If
        myVBLs = Nothing

        If ft_Replace = False Then
            Dim NewLoc As Point
            NewLoc.Y = 0
            With pnl_Child
                Dim NewX As Integer = .Location.X
                Dim NewXend As Integer = .Width + .Location.X

                Dim iPX As Integer = 0
                If NewX <= 0 Then
                    'myPanel is partially hidden on the left
                    If NewXend > Me.gbox_parent.Width Then
                        iPX = gbox_parent.Width / 2 + (NewX * -1)
                    Else
                        iPX = NewXend / 2 + (NewX * -1)
                    End If
                    NewLoc.X = iPX / (pnl_Child.ZoomPercent / 100)
                Else
                    'myPanel's left is visible on screen
                    NewXend = pnl_Child.Width / (pnl_Child.ZoomPercent / 100)
                    iPX = NewXend / 2
                    NewLoc.X = iPX
                End If
                NewLoc.Y = 0
                With myGfxTemplate.GfxElements(iArrayindex)
                    .GraphicObjTextColor = picTextColor.BackColor.ToArgb
                    .GraphicObjTextColor2 = picTextColor2.BackColor.ToArgb
                    .GraphicObjTextStrokeColor = picTextStrokeColor.BackColor.ToArgb
                    .GraphicObjLocation = NewLoc
                    ' The type is set again here and in the replace branch, so the element ends up
                    ' as WebVariable on either path.
                    .GraphicObjType = clsGFXElement.ObjTypes.WebVariable
                    .TextAlignment = clsGFXElement.Alignment.AlignCenter
                    .ShowAntiAlias = True
                    .UseWordWrap = chkWordWrap.Checked
                    .ShowDropShadow = chkDropShadow.Checked
                    .ForceUpperCase = chkForceUpper.Checked

                End With
                Dim myFont As New clsGFXElement.clsFont
                If fLastSelectedFont IsNot Nothing Then
                    With myFont
                        .FontFamilyName = fLastSelectedFont.FontFamily.Name.ToString
                        .FontSize = fLastSelectedFont.Size
                        .FontStyle = fLastSelectedFont.Style
                    End With
                    myGfxTemplate.GfxElements(iArrayindex).GraphicObjFont = myFont

                Else
                    With myFont
                        .FontFamilyName = "Times New Roman"
                        .FontSize = 14
                        .FontStyle = 0
                    End With
                    myGfxTemplate.GfxElements(iArrayindex).GraphicObjFont = myFont
                End If
                myFont = Nothing
            End With
        Else
            With myGfxTemplate.GfxElements(iArrayindex)
                .GraphicObjTextColor = myGfxTemplate.GfxElements(iArrayindex).GraphicObjTextColor
                .GraphicObjTextColor2 = myGfxTemplate.GfxElements(iArrayindex).GraphicObjTextColor2
                .GraphicObjTextStrokeColor = myGfxTemplate.GfxElements(iArrayindex).GraphicObjTextStrokeColor
                .GraphicObjLocation = myGfxTemplate.GfxElements(iArrayindex).GraphicObjLocation
                ' In the replace branch only the type actually changes; every other property is
                ' assigned from itself.
                .GraphicObjType = clsGFXElement.ObjTypes.WebVariable
                .TextAlignment = myGfxTemplate.GfxElements(iArrayindex).TextAlignment
                .ShowAntiAlias = myGfxTemplate.GfxElements(iArrayindex).ShowAntiAlias
                .UseWordWrap = myGfxTemplate.GfxElements(iArrayindex).UseWordWrap
                .ShowDropShadow = myGfxTemplate.GfxElements(iArrayindex).ShowDropShadow
                .ForceUpperCase = myGfxTemplate.GfxElements(iArrayindex).ForceUpperCase
                .GraphicObjFont = myGfxTemplate.GfxElements(iArrayindex).GraphicObjFont
            End With

        End If
        ListGFXObjs()
        ReDraw()

    End Sub
    ''' <summary>
    ''' Adds or overwrites a system date/time element using the same append-or-replace decision,
    ''' placement and font defaults as the other add routines. It sets no text, storing only the
    ''' chosen date/time selection index.
    ''' </summary>
    Private Sub AddDateTimeText()

        Dim ft_Replace As Boolean = False
        Dim iArrayindex As Integer
        If myGfxTemplate.GfxElements Is Nothing Then
            iArrayindex = 0
        Else
            If Me.lstGfxObjs.SelectedIndex > 1 Then
                If myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex) IsNot Nothing Then
                    If myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.DynamicObj Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.RTD1 Or _
                        myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.RTD2 Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or _
                        myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Or _
                        myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.TextObj Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.WebVariable Then
                        If lstGfxObjs.Items.Count - lstGfxObjs.SelectedIndex >= 2 Then
                            Dim myDialog As New diaMsgBox("Replace selected Item?", "Replace Selected", True, True, False, False, False, 1.0)
                            Dim myResult As DialogResult = myDialog.ShowDialog(Me)
                            myDialog.Dispose()
                            If myResult = Windows.Forms.DialogResult.OK Or myResult = Windows.Forms.DialogResult.Yes Then
                                iArrayindex = lstGfxObjs.SelectedIndex
                                ft_Replace = True
                            Else
                                iArrayindex = myGfxTemplate.GfxElements.Length
                            End If
                        Else
                            iArrayindex = myGfxTemplate.GfxElements.Length
                        End If
                    Else
                        iArrayindex = myGfxTemplate.GfxElements.Length
                    End If
                Else
                    iArrayindex = myGfxTemplate.GfxElements.Length
                End If
            Else
                iArrayindex = myGfxTemplate.GfxElements.Length
            End If

        End If
        If ft_Replace = False Then
            ReDim Preserve myGfxTemplate.GfxElements(iArrayindex)
            myGfxTemplate.GfxElements(iArrayindex) = New clsGFXElement
            myGfxTemplate.GfxElements(iArrayindex).GraphicObjParentSize = Me.pnl_Child.Size
        End If

        myGfxTemplate.GfxElements(iArrayindex).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime
        ' The combo's SelectedIndex is stored as the selection number. GraphicObjText is not
        ' touched here, so a replaced element keeps its old text.
        myGfxTemplate.GfxElements(iArrayindex).SystemDateTimeSelection = cbox_DateTime.SelectedIndex


        If ft_Replace = False Then
            Dim NewLoc As Point
            NewLoc.Y = 0
            With pnl_Child
                Dim NewX As Integer = .Location.X
                Dim NewXend As Integer = .Width + .Location.X

                Dim iPX As Integer = 0
                If NewX <= 0 Then
                    'myPanel is partially hidden on the left
                    If NewXend > Me.gbox_parent.Width Then
                        iPX = gbox_parent.Width / 2 + (NewX * -1)
                    Else
                        iPX = NewXend / 2 + (NewX * -1)
                    End If
                    NewLoc.X = iPX / (pnl_Child.ZoomPercent / 100)
                Else
                    'myPanel's left is visible on screen
                    NewXend = pnl_Child.Width / (pnl_Child.ZoomPercent / 100)
                    iPX = NewXend / 2
                    NewLoc.X = iPX
                End If
                NewLoc.Y = 0
                With myGfxTemplate.GfxElements(iArrayindex)
                    .GraphicObjTextColor = picTextColor.BackColor.ToArgb
                    .GraphicObjTextColor2 = picTextColor2.BackColor.ToArgb
                    .GraphicObjTextStrokeColor = picTextStrokeColor.BackColor.ToArgb
                    .GraphicObjLocation = NewLoc
                    .GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime
                    .TextAlignment = clsGFXElement.Alignment.AlignCenter
                    .ShowAntiAlias = True
                    .UseWordWrap = chkWordWrap.Checked
                    .ShowDropShadow = chkDropShadow.Checked
                    .ForceUpperCase = chkForceUpper.Checked

                End With
                Dim myFont As New clsGFXElement.clsFont
                If fLastSelectedFont IsNot Nothing Then
                    With myFont
                        .FontFamilyName = fLastSelectedFont.FontFamily.Name.ToString
                        .FontSize = fLastSelectedFont.Size
                        .FontStyle = fLastSelectedFont.Style
                    End With
                    myGfxTemplate.GfxElements(iArrayindex).GraphicObjFont = myFont

                Else
                    With myFont
                        .FontFamilyName = "Times New Roman"
                        .FontSize = 14
                        .FontStyle = 0
                    End With
                    myGfxTemplate.GfxElements(iArrayindex).GraphicObjFont = myFont
                End If
                myFont = Nothing
            End With
        Else
            With myGfxTemplate.GfxElements(iArrayindex)
                .GraphicObjTextColor = myGfxTemplate.GfxElements(iArrayindex).GraphicObjTextColor
                .GraphicObjTextColor2 = myGfxTemplate.GfxElements(iArrayindex).GraphicObjTextColor2
                .GraphicObjTextStrokeColor = myGfxTemplate.GfxElements(iArrayindex).GraphicObjTextStrokeColor
                .GraphicObjLocation = myGfxTemplate.GfxElements(iArrayindex).GraphicObjLocation
                .GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime
                .TextAlignment = myGfxTemplate.GfxElements(iArrayindex).TextAlignment
                .ShowAntiAlias = myGfxTemplate.GfxElements(iArrayindex).ShowAntiAlias
                .UseWordWrap = myGfxTemplate.GfxElements(iArrayindex).UseWordWrap
                .ShowDropShadow = myGfxTemplate.GfxElements(iArrayindex).ShowDropShadow
                .ForceUpperCase = myGfxTemplate.GfxElements(iArrayindex).ForceUpperCase
                .GraphicObjFont = myGfxTemplate.GfxElements(iArrayindex).GraphicObjFont
            End With

        End If
        ListGFXObjs()
        ReDraw()

    End Sub
    ''' <summary>
    ''' Prepares the editor for a target display. It records the caller's settings in form fields
    ''' and sizes the panel and the template canvas to the display resolution. It then resets both
    ''' scroll bars to the start and centres the panel.
    ''' </summary>
    Public Sub Set_child(ByVal displayHeight As Integer, ByVal displaywidth As Integer, ByVal sSelectedDisplay As String, ByVal iSelectedButtonTag As Integer, ByVal ScalerAttached As Integer, _
                             ByVal bLiveSupported As Boolean, ByVal bBGResizeSupported As Boolean)
        iButtonTag = iSelectedButtonTag
        sTargetDisplay = sSelectedDisplay
        ft_allowBGResize = bBGResizeSupported
        ft_allowLive = bLiveSupported
        ' The display index is looked up only for a non-blank name; otherwise iTargetDisplayIndex
        ' keeps its previous value.
        If sSelectedDisplay.Trim <> "" Then
            iTargetDisplayIndex = glob_GetIndexFromName(sSelectedDisplay)
        End If

        Dim newsize As New Size
        newsize.Width = displaywidth
        newsize.Height = displayHeight
        ' DisplaySize and the on-screen Width/Height start out equal, so the panel begins at the
        ' display's full pixel size.
        pnl_Child.DisplaySize = newsize
        pnl_Child.Width = newsize.Width
        pnl_Child.Height = newsize.Height
        ' An existing template keeps its elements; only its canvas size is updated to the new
        ' display.
        If myGfxTemplate Is Nothing Then
            myGfxTemplate = New clsGFXTemplate

        End If
        With myGfxTemplate
            .ParentCanvas.Width = newsize.Width
            .ParentCanvas.Height = newsize.Height
        End With
        Me.hsb_Pan.Minimum = 0
        ' These ranges cover the full display size. CenterPanel replaces the horizontal range with
        ' the hidden width whenever the panel is wider than the group box.
        hsb_Pan.Maximum = newsize.Width
        hsb_Pan.SmallChange = 1
        hsb_Pan.LargeChange = 50
        hsb_Pan.Value = 0

        vsb_Pan.Minimum = 0
        vsb_Pan.Maximum = newsize.Height
        vsb_Pan.SmallChange = 1
        vsb_Pan.LargeChange = 50
        vsb_Pan.Value = 0

        CenterPanel()
        ' Shows the panel's current ZoomPercent in the zoom box, which need not be 100 if the
        ' panel was zoomed earlier.
        cbox_ZoomLevels.Text = pnl_Child.ZoomPercent.ToString
    End Sub
    ''' <summary>
    ''' Picks a zoom so the panel's longer side fits the group box with a 20-pixel margin, then
    ''' applies it to the panel and the zoom box.
    ''' </summary>
    Private Sub AutoSizeChild()
        Dim ft_matchWidth As Boolean = False
        ' A square panel counts as wide and is fitted by width.
        If pnl_Child.Width >= pnl_Child.Height Then
            ft_matchWidth = True
        Else
            ft_matchWidth = False
        End If
        Dim iZoom As Integer = 0
        If ft_matchWidth = True Then
            ' Example: a 1920-wide panel in an 820-wide group box gives (800 / 1920) * 100 =
            ' 41.67, which becomes 42 on assignment to the Integer.
            If pnl_Child.Width < gbox_parent.Width Then
                'apply 100% zoom
                iZoom = 100
            Else
                'calculate smaller zoom value to fit
                iZoom = ((gbox_parent.Width - 20) / pnl_Child.Width) * 100
            End If
        Else
            If pnl_Child.Height < gbox_parent.Height Then
                'apply 100% zoom
                iZoom = 100
            Else
                'calculate smaller zoom values to fit
                iZoom = ((gbox_parent.Height - 20) / pnl_Child.Height) * 100
            End If

        End If
        ' Results below 20, and any above 100, are set to 20.
        If iZoom < 20 Or iZoom > 100 Then iZoom = 20
        pnl_Child.ZoomPercent = iZoom
        System.Windows.Forms.Application.DoEvents()
        pnl_Child.Invalidate()
        cbox_ZoomLevels.Text = iZoom.ToString
        iZoom = 0
    End Sub
    ''' <summary>
    ''' Positions the panel inside the group box. On an axis where the panel fits, it is centred.
    ''' Otherwise it is offset by the negative of that axis's scroll bar value, and the bar is
    ''' shown.
    ''' </summary>
    Private Sub CenterPanel()
        ' The / operator yields a Double that is rounded on assignment. A panel taller than the
        ' box gets a negative top here, which the vertical branch below then overrides.
        Dim myTop As Integer = (gbox_parent.Height - pnl_Child.Height) / 2
        pnl_Child.Top = myTop
        myTop = Nothing
        Dim myLeft As Integer
        If pnl_Child.Width < gbox_parent.Width Then
            hsb_Pan.Visible = False
            myLeft = (gbox_parent.Width - pnl_Child.Width) / 2
            pnl_Child.Left = myLeft
        Else
            ' The bar range follows the hidden part of the panel width and overrides the values
            ' from Set_child. A WinForms scroll bar reaches at most Maximum - LargeChange + 1, so
            ' the panel's right edge comes into view at the end.
            hsb_Pan.Maximum = pnl_Child.Width - gbox_parent.Width + 50 - 1
            ' Example: a 1920-wide panel in an 820-wide box hides 1100 pixels. Maximum becomes
            ' 1149, and the highest reachable value, 1149 - 50 + 1 = 1100, puts Left at -1100 so
            ' the right edges align.
            hsb_Pan.LargeChange = 50
            hsb_Pan.SmallChange = 10
            hsb_Pan.Visible = True
            pnl_Child.Left = hsb_Pan.Value * -1
            hsb_Pan.Refresh()
        End If
        If pnl_Child.Height < gbox_parent.Height Then
            vsb_Pan.Visible = False
            Dim myTop2 = (gbox_parent.Height - pnl_Child.Height) / 2
            pnl_Child.Top = myTop2
        Else
            ' The vertical range is the full panel height, not the hidden part used for the
            ' horizontal bar.
            vsb_Pan.Maximum = pnl_Child.Height
            vsb_Pan.LargeChange = 50
            vsb_Pan.SmallChange = 10
            vsb_Pan.Visible = True
            pnl_Child.Top = vsb_Pan.Value * -1
            vsb_Pan.Refresh()
        End If
        ' Refreshing the group box raises its Paint event, which redraws the ruler at the panel's
        ' new position.
        gbox_parent.Refresh()
    End Sub
    ''' <summary>
    ''' Draws labels on the group box surface in the 20-pixel strip above the panel, at 0, 10, 25,
    ''' 50, 75 and 100 percent of the panel width. Each mark gets a percentage label and, 10 pixels
    ''' higher, its X coordinate in the group box.
    ''' </summary>
    Private Sub DrawTopRuler()
        Dim g As Graphics = gbox_parent.CreateGraphics
        Dim myD As Integer
        Dim myArr() As Integer = {0, 10, 25, 50, 75, 100}
        Dim iPX As Integer = 0
        Dim myRect As New Rectangle
        myRect.X = pnl_Child.Location.X
        myRect.Y = pnl_Child.Location.Y - 20
        myRect.Width = pnl_Child.Width
        myRect.Height = 20

        g.FillRectangle(Brushes.Transparent, myRect)
        Dim drawFormat As StringFormat = StringFormat.GenericTypographic
        ' Centre alignment puts the middle of each label on its mark.
        drawFormat.Alignment = StringAlignment.Center

        For Each myD In myArr
            ' Example: with the panel at X = 50 and 800 wide, the 25% mark is at 50 + 800 * 0.25 =
            ' 250, labelled "25%" and "250px". myD / 100 is floating-point division, so small
            ' percentages are not truncated to 0.
            iPX = myRect.X + (myRect.Width * (myD / 100))
            g.DrawString(myD.ToString & "%", glob_Font_10, Brushes.Red, iPX, myRect.Y, drawFormat)
            g.DrawString(iPX.ToString & "px", glob_Font_10, Brushes.Red, iPX, myRect.Y - 10, drawFormat)

        Next myD
        iPX = 0
        drawFormat.Dispose()
        drawFormat = Nothing
        myRect = Nothing
        ' The Graphics comes from CreateGraphics, so nothing drawn is retained; the ruler is drawn
        ' again on every group box paint.
        g.Dispose()
        g = Nothing
    End Sub
    ''' <summary>
    ''' Renders a guide grid into a bitmap the size of the panel and sets a copy as the panel
    ''' background. The grid has gray lines every 32 pixels, green horizontal lines at the middle
    ''' and quarter heights, and blue vertical lines at the middle and quarter widths.
    ''' </summary>
    Private Sub DrawGridOnChild()
        Dim myBmp As New System.Drawing.Bitmap(pnl_Child.Width, pnl_Child.Height, Imaging.PixelFormat.Format32bppArgb)
        Dim g As Graphics = Graphics.FromImage(myBmp)
        Dim I As Integer
        Dim pen_Gray As Pen
        ' The Double limit is converted to the Integer counter. A 1080-high panel gives 33.75 - 1
        ' = 32.75, rounded to 33, so lines are drawn at 32, 64 and so on up to 1088, the last
        ' lying outside the bitmap.
        For I = 0 To (pnl_Child.Height / 32) - 1
            pen_Gray = New Pen(Color.DarkGray, 1)
            g.DrawLine(pen_Gray, 0, (I + 1) * 32, pnl_Child.Width, (I + 1) * 32)
            pen_Gray.Dispose()
            pen_Gray = Nothing
        Next I
        I = 0
        Dim pen_Green As New Pen(Color.Green, 3)
        ' The 3-pixel green lines are drawn after the horizontal grid and sit over it; the
        ' vertical gray grid is drawn later and crosses them.
        Dim iPY As Single = pnl_Child.Height / 2
        g.DrawLine(pen_Green, 0, iPY, pnl_Child.Width, iPY)
        pen_Green.Dispose()
        pen_Green = Nothing
        Dim pen_GreenLight As New Pen(Color.LightGreen, 3)
        Dim iPY_G1 As Single = pnl_Child.Height * 0.25
        g.DrawLine(pen_GreenLight, 0, iPY_G1, pnl_Child.Width, iPY_G1)
        iPY_G1 = 0

        Dim iPY_G2 As Single = pnl_Child.Height * 0.75
        g.DrawLine(pen_GreenLight, 0, iPY_G2, pnl_Child.Width, iPY_G2)
        iPY_G2 = 0

        pen_GreenLight.Dispose()
        pen_GreenLight = Nothing
        Dim pen_Gray_2 As New Pen(Color.Gray, 1)
        For I = 0 To (pnl_Child.Width / 32) - 1
            g.DrawLine(pen_Gray_2, (I + 1) * 32, 0, (I + 1) * 32, pnl_Child.Height)
        Next I
        pen_Gray_2.Dispose()
        pen_Gray_2 = Nothing
        I = 0
        Dim pen_Blue As New Pen(Color.Blue, 3)
        Dim iPX As Single = pnl_Child.Width / 2
        g.DrawLine(pen_Blue, iPX, 0, iPX, pnl_Child.Height)
        iPX = 0

        pen_Blue.Dispose()
        pen_Blue = Nothing
        Dim pen_BlueLight As New Pen(Color.LightBlue, 3)
        Dim iPX_G1 As Single = pnl_Child.Width * 0.25

        g.DrawLine(pen_BlueLight, iPX_G1, 0, iPX_G1, pnl_Child.Height)
        Dim iPX_G2 As Single = pnl_Child.Width * 0.75
        g.DrawLine(pen_BlueLight, iPX_G2, 0, iPX_G2, pnl_Child.Height)
        pen_BlueLight.Dispose()
        pen_BlueLight = Nothing
        iPX_G1 = 0
        iPX_G2 = 0
        g.Dispose()
        g = Nothing
        ' The panel receives a clone, so disposing myBmp immediately afterwards does not remove
        ' the background.
        pnl_Child.BackgroundImage = CType(myBmp.Clone, Image)
        myBmp.Dispose()
        myBmp = Nothing


    End Sub
    ''' <summary>
    ''' The ruler is painted directly onto the group box rather than held in a control, so it is
    ''' redrawn on every paint.
    ''' </summary>
    Private Sub gbox_parent_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles gbox_parent.Paint
        DrawTopRuler()
    End Sub
    ''' <summary>
    ''' Moving either bar reruns CenterPanel, which sets the panel's Left or Top to the negative of
    ''' that bar's value.
    ''' </summary>
    Private Sub hsb_Pan_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles hsb_Pan.ValueChanged
        CenterPanel()
    End Sub
    Private Sub vsb_Pan_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles vsb_Pan.ValueChanged
        CenterPanel()
    End Sub
End Class
