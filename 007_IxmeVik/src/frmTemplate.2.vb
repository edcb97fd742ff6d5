' Handles the text-formatting controls and the creation of text elements in the template editor.
' The font, alignment, drop-shadow, word-wrap and upper-case handlers all follow one pattern. Each
' walks the rows selected in lstGfxObjs and uses each row number directly as an index into
' myGfxTemplate.GfxElements. It changes only elements of the text-bearing types and calls ReDraw
' once at the end. AddText2 and AddDynamicText pick a slot, either replacing the selected element
' after a confirmation or growing the array by one, then fill it and call ListGFXObjs. New
' elements take their colours and flags from the form's controls and their font from
' fLastSelectedFont, which UpdateFontStyles sets.
Partial Public Class frmTemplate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies the font held by myFontDialog onto every selected text-bearing element. It also
    ''' remembers that font in fLastSelectedFont, so that AddText2 and AddDynamicText give new
    ''' elements the same font. It relies on myFontDialog.Font already holding the wanted font when
    ''' it is called.
    ''' </summary>
    Private Sub UpdateFontStyles()
        Dim intSelIdx As Integer = 0
        ' Always 0, so the loop below starts at the first selected row.
        Dim lngListIndex As Integer = 0
        Dim iIndex As Integer

        Dim fstyle As FontStyle

        Dim IDFont As clsGFXElement.clsFont

        ' intSelIdx counts through the selection, while iIndex is the list row it refers to. The
        ' row number is used directly as the GfxElements index, so the list rows must stay in the
        ' same order as the array. With no selection the body never runs and only ReDraw happens.
        For intSelIdx = lngListIndex To lstGfxObjs.SelectedIndices.Count - 1
            iIndex = lstGfxObjs.SelectedIndices(intSelIdx)
            ' Skips the row when there is no template, no element array, or an empty slot at that
            ' index.
            If Not (myGfxTemplate Is Nothing) AndAlso Not (myGfxTemplate.GfxElements Is Nothing) _
                AndAlso myGfxTemplate.GfxElements.Length > intSelIdx AndAlso Not (myGfxTemplate.GfxElements(iIndex) Is Nothing) Then
                ' Only these eight types carry text settings; every other element type is left
                ' untouched.
                If myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.DynamicImg _
                   Or myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.RTD1 _
                                 Or myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.RTD2 _
                                 Or myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj _
                                 Or myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 _
                                 Or myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime _
                                 Or myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.TextObj _
                                 Or myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.WebVariable _
                    Then
                    'get the clsFont
                    IDFont = New clsGFXElement.clsFont
                    ' A fresh clsFont is built for each element rather than one instance being
                    ' shared across the selection.
                    With IDFont
                        ' Only family name, size and style are stored; other Font details such as
                        ' unit or character set are not carried over.
                        .FontFamilyName = myFontDialog.Font.FontFamily.Name.ToString
                        .FontSize = myFontDialog.Font.Size
                        .FontStyle = myFontDialog.Font.Style
                    End With

                    myGfxTemplate.GfxElements(iIndex).GraphicObjFont = IDFont
                    fstyle = myFontDialog.Font.Style
                    ' Rebuilt from the same three values on each matching element, so it ends up
                    ' equal to the dialog font whenever at least one text element was selected.
                    ' With none selected it keeps its previous value.
                    fLastSelectedFont = New Font(myFontDialog.Font.FontFamily.Name.ToString, myFontDialog.Font.Size, fstyle)

                End If
            End If

        Next
        ' One redraw after all elements are changed, rather than one per element.
        ReDraw()
    End Sub

    ''' <summary>
    ''' Sets the alignment of every selected text-bearing element from the combo box. SelectedIndex
    ''' is cast straight to clsGFXElement.Alignment, so the combo's item order must match the enum's
    ''' numeric values: index 0 becomes the member whose value is 0, and so on.
    ''' </summary>
    Private Sub cbox_TextAlign_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbox_TextAlign.SelectedIndexChanged
        Dim intSelIdx As Integer = 0
        Dim lngListIndex As Integer = 0
        Dim iIndex As Integer

        ' Same selection walk and guards as UpdateFontStyles.
        For intSelIdx = lngListIndex To lstGfxObjs.SelectedIndices.Count - 1
            iIndex = lstGfxObjs.SelectedIndices(intSelIdx)
            If Not (myGfxTemplate Is Nothing) AndAlso Not (myGfxTemplate.GfxElements Is Nothing) _
                AndAlso myGfxTemplate.GfxElements.Length > intSelIdx AndAlso Not (myGfxTemplate.GfxElements(iIndex) Is Nothing) Then
                If myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.DynamicImg _
                   Or myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.RTD1 _
                                 Or myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.RTD2 _
                                 Or myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj _
                                 Or myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 _
                                 Or myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime _
                                 Or myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.TextObj _
                                 Or myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.WebVariable _
                    Then
                    myGfxTemplate.GfxElements(iIndex).TextAlignment = CType(cbox_TextAlign.SelectedIndex, clsGFXElement.Alignment)
                End If
            End If

        Next
        ReDraw()

    End Sub

    ''' <summary>
    ''' Copies the check box state onto ShowDropShadow of each selected text-bearing element.
    ''' CheckedChanged also fires when code sets Checked, so changing the box programmatically
    ''' rewrites the selected elements too.
    ''' </summary>
    Private Sub chkDropShadow_CheckedChanged(sender As Object, e As EventArgs) Handles chkDropShadow.CheckedChanged
        Dim intSelIdx As Integer = 0
        Dim lngListIndex As Integer = 0
        Dim iIndex As Integer

        For intSelIdx = lngListIndex To lstGfxObjs.SelectedIndices.Count - 1
            iIndex = lstGfxObjs.SelectedIndices(intSelIdx)
            If Not (myGfxTemplate Is Nothing) AndAlso Not (myGfxTemplate.GfxElements Is Nothing) _
                AndAlso myGfxTemplate.GfxElements.Length > intSelIdx AndAlso Not (myGfxTemplate.GfxElements(iIndex) Is Nothing) Then
                If myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.DynamicImg _
                   Or myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.RTD1 _
                                 Or myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.RTD2 _
                                 Or myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj _
                                 Or myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 _
                                 Or myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime _
                                 Or myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.TextObj _
                                 Or myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.WebVariable _
                    Then
                    myGfxTemplate.GfxElements(iIndex).ShowDropShadow = chkDropShadow.Checked

                End If
            End If

        Next
        ReDraw()
    End Sub

    ''' <summary>
    ''' Same pattern as the drop-shadow handler, writing UseWordWrap instead.
    ''' </summary>
    Private Sub chkWordWrap_CheckedChanged(sender As Object, e As EventArgs) Handles chkWordWrap.CheckedChanged
        Dim intSelIdx As Integer = 0
        Dim lngListIndex As Integer = 0
        Dim iIndex As Integer

        For intSelIdx = lngListIndex To lstGfxObjs.SelectedIndices.Count - 1
            iIndex = lstGfxObjs.SelectedIndices(intSelIdx)
            If Not (myGfxTemplate Is Nothing) AndAlso Not (myGfxTemplate.GfxElements Is Nothing) _
                AndAlso myGfxTemplate.GfxElements.Length > intSelIdx AndAlso Not (myGfxTemplate.GfxElements(iIndex) Is Nothing) Then
                If myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.DynamicImg _
                   Or myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.RTD1 _
                                 Or myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.RTD2 _
                                 Or myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj _
                                 Or myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 _
                                 Or myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime _
                                 Or myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.TextObj _
                                 Or myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.WebVariable _
                    Then
                    myGfxTemplate.GfxElements(iIndex).UseWordWrap = chkWordWrap.Checked

                End If
            End If

        Next
        ReDraw()

    End Sub

    ''' <summary>
    ''' Same pattern again, writing ForceUpperCase. Only the flag changes here; the stored text
    ''' itself is not altered.
    ''' </summary>
    Private Sub chkForceUpper_CheckedChanged(sender As Object, e As EventArgs) Handles chkForceUpper.CheckedChanged
        Dim intSelIdx As Integer = 0
        Dim lngListIndex As Integer = 0
        Dim iIndex As Integer

        For intSelIdx = lngListIndex To lstGfxObjs.SelectedIndices.Count - 1
            iIndex = lstGfxObjs.SelectedIndices(intSelIdx)
            If Not (myGfxTemplate Is Nothing) AndAlso Not (myGfxTemplate.GfxElements Is Nothing) _
                AndAlso myGfxTemplate.GfxElements.Length > intSelIdx AndAlso Not (myGfxTemplate.GfxElements(iIndex) Is Nothing) Then
                If myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.DynamicImg _
                   Or myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.RTD1 _
                                 Or myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.RTD2 _
                                 Or myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj _
                                 Or myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 _
                                 Or myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime _
                                 Or myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.TextObj _
                                 Or myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.WebVariable _
                    Then
                    myGfxTemplate.GfxElements(iIndex).ForceUpperCase = chkForceUpper.Checked

                End If
            End If

        Next
        ReDraw()
    End Sub

    ''' <summary>
    ''' Button entry point; all the work is in AddText2.
    ''' </summary>
    Private Sub btnAddTxt_Click(sender As Object, e As EventArgs) Handles btnAddTxt.Click
        AddText2()
    End Sub

    ''' <summary>
    ''' Adds a plain text element, or turns the selected element into one. With no array the slot is
    ''' 0. If the selected row is above 1, holds a replaceable element and is not the last row, the
    ''' user is asked whether to replace it. Otherwise, or if the user declines, the slot is
    ''' GfxElements.Length, one past the end.
    ''' </summary>
    Private Sub AddText2()
        Dim bIsReplace As Boolean = False
        Dim lngNewIdx As Integer
        Dim intX As Integer
        Dim intY As Integer
        Dim GraphicObjDefaultLoc As Point

        Dim IDFont As clsGFXElement.clsFont
        Dim sName As String
        Dim myResult As DialogResult
        Dim selReplace As diaMsgBox

        ' With no array yet the new element becomes index 0; ReDim Preserve below then creates a
        ' one-element array.
        If IsNothing(myGfxTemplate.GfxElements) Then
            lngNewIdx = 0
        Else
            'check to see if the User has another object selected to replace
            If lstGfxObjs.SelectedIndex > 1 Then
                ' Reached only when the selected row is 2 or higher, so rows 0 and 1 and an empty
                ' selection (-1) always lead to an append.
                If myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex) IsNot Nothing Then
                    ' Replaceable types are DynamicObj plus the seven text-bearing types that the
                    ' formatting handlers also accept.
                    If myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.DynamicObj _
                    Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.RTD1 _
                                 Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.RTD2 _
                                 Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj _
                                 Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 _
                                 Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime _
                                 Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.TextObj _
                                 Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.WebVariable _
                    Then
                        'Yes! the currently selected item is a valid replace option
                        If (lstGfxObjs.Items.Count - lstGfxObjs.SelectedIndex) >= 2 Then
                            'Ask User if they would like to Replace the selected item
                            selReplace = New diaMsgBox("Replace selected Item?", "Replace Selected", True, True, False, False, False, 1.0)
                            ' Shown only when at least one row follows the selected one. With 6
                            ' rows, row 4 qualifies (6 - 4 = 2) but row 5 does not. The box is
                            ' modal, so the rest of the method waits for the answer.
                            myResult = selReplace.ShowDialog(Me)
                            ' OK and Yes both count as consent; any other result, including
                            ' closing the box, appends a new element instead.
                            If myResult = Windows.Forms.DialogResult.OK Or myResult = Windows.Forms.DialogResult.Yes Then
                                'Yes
                                lngNewIdx = lstGfxObjs.SelectedIndex
                                ' bIsReplace drives every later branch: true keeps the existing
                                ' element object and its placement.
                                bIsReplace = True
                            Else
                                'NO
                                lngNewIdx = myGfxTemplate.GfxElements.Length
                            End If
                        Else
                            'this item can't be replaced
                            lngNewIdx = myGfxTemplate.GfxElements.Length
                        End If

                    Else
                        lngNewIdx = myGfxTemplate.GfxElements.Length
                    End If
                Else
                    lngNewIdx = myGfxTemplate.GfxElements.Length
                End If
            Else
                ' Appending: Length is one past the last index, so 4 elements give slot 4.
                lngNewIdx = myGfxTemplate.GfxElements.Length
            End If
        End If

        ' For an append, ReDim Preserve grows the array so its upper bound is lngNewIdx while
        ' keeping existing elements. The empty slot is then filled with a new element before
        ' anything reads it.
        If Not bIsReplace Then
            'not a replace, an addition
            'resize the array to add a new blank sub
            ReDim Preserve myGfxTemplate.GfxElements(lngNewIdx)
            'Setup the new clsGFXElement Item
            myGfxTemplate.GfxElements(lngNewIdx) = New clsGFXElement
            ' Records the canvas panel's current pixel size on the new element.
            myGfxTemplate.GfxElements(lngNewIdx).GraphicObjParentSize = pnl_Child.Size
        End If

        'set the default location to be in the middle of the screen
        intX = CInt(Me.Location.X + (Me.Width / 2))
        intY = CInt(Me.Location.Y + (Me.Height / 2))

        ' The middle of the form in screen coordinates, used only to position the name prompt.
        ' CInt rounds halves to even.
        GraphicObjDefaultLoc = New Point(intX, intY)

        'get the Name for the Text Object
        sName = InputBox("Enter a name for this field", "New Text Object", "", GraphicObjDefaultLoc.X, GraphicObjDefaultLoc.Y)

        ' InputBox returns an empty string both when the user cancels and when the field is left
        ' blank. Both cases get a default name built from the slot, so slot 3 gives Text3.
        If sName = "" Then
            myGfxTemplate.GfxElements(lngNewIdx).GraphicObjName = "Text" & lngNewIdx.ToString
        Else
            sName = CleanString4Paths(sName)
            myGfxTemplate.GfxElements(lngNewIdx).GraphicObjName = sName
        End If
        sName = Nothing
        'get the clsFont
        IDFont = New clsGFXElement.clsFont

        Dim useStartX As Integer
        Dim useEndX As Integer
        Dim useDist As Integer
        Dim myLoc As Point
        ' Only new elements are placed; a replaced element keeps its location. X aims at the
        ' middle of the part of the canvas visible in gbox_parent, and Y is always 0, the top
        ' edge.
        If Not bIsReplace Then
            'get the location of the child panel
            myLoc.Y = 0
            useStartX = pnl_Child.Location.X
            useEndX = pnl_Child.Width + pnl_Child.Location.X
            useDist = 0

            ' useStartX <= 0 means the canvas is scrolled left or flush with the group box's left
            ' edge.
            If useStartX <= 0 Then
                'this shows the left part of the image
                If useEndX > Me.gbox_parent.Width Then
                    ' The canvas runs past the right edge, so the visible centre is half the group
                    ' box width plus the hidden left part.
                    useDist = CInt(Me.gbox_parent.Width / 2 + (useStartX * -1))
                Else
                    ' The canvas ends inside the group box, so the centre of its visible part is
                    ' used. With the panel at X = -100 and 500 wide: useEndX = 400, useDist = 200
                    ' + 100 = 300.
                    useDist = CInt(useEndX / 2 + (useStartX * -1))
                End If

                ' Converts the centre of the visible area from screen pixels to unscaled template
                ' units. For example, with the panel at X = -200, 1000 wide, in a group box 600
                ' wide: useEndX = 800 is more than 600, so useDist = 300 + 200 = 500, and at ZoomPercent
                ' 50 the item lands at X = 1000. ZoomPercent must not be zero, because a zero
                ' divisor gives infinity and CInt then throws OverflowException.
                myLoc.X = CInt(useDist / (pnl_Child.ZoomPercent / 100))
            Else
                'give the Graphics object the center location of the pnl_Child
                'because the pnl_Child is smaller than the Graphics parent panel
                useEndX = CInt(pnl_Child.Width / (pnl_Child.ZoomPercent / 100))
                ' The panel starts inside the group box, so the whole canvas is visible and its
                ' own centre is used. For example, a panel 400 pixels wide at ZoomPercent 200
                ' gives useEndX = 200 template units and X = 100. CInt rounds halves to even, so 2.5
                ' becomes 2.
                useDist = CInt(useEndX / 2)
                myLoc.X = useDist

            End If

            myLoc.Y = 0

            ' Defaults for a new element. The shown text starts as its name, and colours come from
            ' the three colour swatches as ARGB integers. Alignment is centred, anti-aliasing is
            ' on, and the three check boxes supply wrap, shadow and upper-case.
            With myGfxTemplate.GfxElements(lngNewIdx)
                .GraphicObjText = myGfxTemplate.GfxElements(lngNewIdx).GraphicObjName
                .GraphicObjTextColor = picTextColor.BackColor.ToArgb
                .GraphicObjTextColor2 = picTextColor2.BackColor.ToArgb
                .GraphicObjTextStrokeColor = picTextStrokeColor.BackColor.ToArgb
                .GraphicObjLocation = myLoc
                .GraphicObjType = clsGFXElement.ObjTypes.TextObj
                .TextAlignment = clsGFXElement.Alignment.AlignCenter
                .ShowAntiAlias = True
                .UseWordWrap = chkWordWrap.Checked
                .ShowDropShadow = chkDropShadow.Checked
                .ForceUpperCase = chkForceUpper.Checked
            End With

            ' New elements reuse the last font picked through UpdateFontStyles; until one has been
            ' picked, Times New Roman 14 regular is used.
            If Not (fLastSelectedFont Is Nothing) Then
                With IDFont
                    .FontFamilyName = fLastSelectedFont.FontFamily.Name.ToString
                    .FontSize = fLastSelectedFont.Size
                    .FontStyle = fLastSelectedFont.Style
                End With
                myGfxTemplate.GfxElements(lngNewIdx).GraphicObjFont = IDFont
            Else
                With IDFont
                    .FontFamilyName = "Times New Roman"
                    ' The ! suffix makes this a Single literal, the same type as Font.Size.
                    .FontSize = 14.0!
                    .FontStyle = FontStyle.Regular
                End With
                myGfxTemplate.GfxElements(lngNewIdx).GraphicObjFont = IDFont
            End If
        Else
            'this is a replace
            'setup the currently selected item
            'don't change the items placement
            With myGfxTemplate.GfxElements(lngNewIdx)
                ' On replace the element keeps its own colours, location, alignment and flags.
                ' Only its text, reset to the new name, and its type change.
                .GraphicObjText = myGfxTemplate.GfxElements(lngNewIdx).GraphicObjName
                .GraphicObjTextColor = myGfxTemplate.GfxElements(lngNewIdx).GraphicObjTextColor
                .GraphicObjTextColor2 = myGfxTemplate.GfxElements(lngNewIdx).GraphicObjTextColor2
                .GraphicObjTextStrokeColor = myGfxTemplate.GfxElements(lngNewIdx).GraphicObjTextStrokeColor
                .GraphicObjLocation = myGfxTemplate.GfxElements(lngNewIdx).GraphicObjLocation
                .GraphicObjType = clsGFXElement.ObjTypes.TextObj
                .TextAlignment = myGfxTemplate.GfxElements(lngNewIdx).TextAlignment
                .ShowAntiAlias = myGfxTemplate.GfxElements(lngNewIdx).ShowAntiAlias
                .UseWordWrap = myGfxTemplate.GfxElements(lngNewIdx).UseWordWrap
                .ShowDropShadow = myGfxTemplate.GfxElements(lngNewIdx).ShowDropShadow
                .ForceUpperCase = myGfxTemplate.GfxElements(lngNewIdx).ForceUpperCase
            End With

            With IDFont
                .FontFamilyName = myGfxTemplate.GfxElements(lngNewIdx).GraphicObjFont.FontFamilyName
                .FontSize = myGfxTemplate.GfxElements(lngNewIdx).GraphicObjFont.FontSize
                .FontStyle = myGfxTemplate.GfxElements(lngNewIdx).GraphicObjFont.FontStyle
            End With
        End If

        ' Runs after the element is complete, so ListGFXObjs sees its final name and type;
        ' Invalidate then queues a repaint of the canvas panel.
        ListGFXObjs()
        pnl_Child.Invalidate()
    End Sub

    ''' <summary>
    ''' Adds an element bound to a live data field, or converts the selected element into one.
    ''' RTDSrcNumber 1 uses cbox_Data1 and frmUI.UcExternalData1 and gives type RTD1; 2 uses
    ''' cbox_Data2 and UcExternalData2 and gives RTD2. Only these two values are handled. Slot
    ''' choice and placement follow AddText2, but no name is asked for.
    ''' </summary>
    Private Sub AddDynamicText(Optional ByVal RTDSrcNumber As Integer = 1)
        Dim bIsReplace As Boolean = False
        Dim lngNewIdx As Integer
        Dim GraphicObjDefaultLoc As Point

        Dim IDFont As clsGFXElement.clsFont
        ' Slot selection below matches AddText2, including the confirmation prompt and the rule
        ' that rows 0 and 1 are never replaced.
        If IsNothing(myGfxTemplate.GfxElements) Then
            lngNewIdx = 0
        Else
            'check to see if the User has another object selected to replace
            If lstGfxObjs.SelectedIndex > 1 Then
                If myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex) IsNot Nothing Then
                    If myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.DynamicObj _
                    Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.RTD1 _
                                 Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.RTD2 _
                                 Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj _
                                 Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 _
                                 Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime _
                                 Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.TextObj _
                                 Or myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndex).GraphicObjType = clsGFXElement.ObjTypes.WebVariable _
                    Then

                        'Yes! the currently selected item is a valid replace option
                        If (lstGfxObjs.Items.Count - lstGfxObjs.SelectedIndex) >= 2 Then
                            'Ask User if they would like to Replace the selected item
                            Dim selReplace As diaMsgBox
                            selReplace = New diaMsgBox("Replace selected Item?", "Replace Selected", True, True, False, False, False, 1.0)
                            Dim myResult As DialogResult
                            myResult = selReplace.ShowDialog(Me)

                            If myResult = Windows.Forms.DialogResult.OK Or myResult = Windows.Forms.DialogResult.Yes Then
                                'Yes
                                lngNewIdx = lstGfxObjs.SelectedIndex
                                bIsReplace = True
                            Else
                                'NO
                                lngNewIdx = myGfxTemplate.GfxElements.Length
                            End If
                        Else
                            'this item can't be replaced
                            lngNewIdx = myGfxTemplate.GfxElements.Length
                        End If

                    Else
                        lngNewIdx = myGfxTemplate.GfxElements.Length
                    End If
                Else
                    lngNewIdx = myGfxTemplate.GfxElements.Length
                End If
            Else
                lngNewIdx = myGfxTemplate.GfxElements.Length
            End If
        End If

        ' Append only: grow the array by one and create the element; a replace keeps the existing
        ' object.
        If Not bIsReplace Then
            'not a replace, an addition
            'resize the array to add a new blank sub
            ReDim Preserve myGfxTemplate.GfxElements(lngNewIdx)
            'Setup the new clsGFXElement Item
            myGfxTemplate.GfxElements(lngNewIdx) = New clsGFXElement
            myGfxTemplate.GfxElements(lngNewIdx).GraphicObjParentSize = pnl_Child.Size

        End If

        ' The selected combo index is stored as the field number, and the item's text as its
        ' description.
        If RTDSrcNumber = 1 Then
            myGfxTemplate.GfxElements(lngNewIdx).DynamicSRCDataField = cbox_Data1.SelectedIndex
        ElseIf RTDSrcNumber = 2 Then
            myGfxTemplate.GfxElements(lngNewIdx).DynamicSRCDataField = cbox_Data2.SelectedIndex
        End If

        If RTDSrcNumber = 1 Then
            ' Requires an item to be selected in the chosen combo box: with SelectedIndex at -1,
            ' Items(-1) throws ArgumentOutOfRangeException.
            myGfxTemplate.GfxElements(lngNewIdx).DynamicSRCDesc = cbox_Data1.Items(cbox_Data1.SelectedIndex).ToString
        ElseIf RTDSrcNumber = 2 Then
            myGfxTemplate.GfxElements(lngNewIdx).DynamicSRCDesc = cbox_Data2.Items(cbox_Data2.SelectedIndex).ToString
        End If

        'get the text to print for the dynamic object
        'use the DynamicSRCDataField to reference the string array and get the current value of the selected item
        If RTDSrcNumber = 1 Then
            ' Shows the field's current value as the element text. Index i is read only when there
            ' are at least i + 1 fields, so 5 fields accept indexes 0 to 4. Missing data or a
            ' too-short array shows the placeholder [] instead.
            If Not (My.Forms.frmUI.UcExternalData1.ConsoleDataFields Is Nothing) Then
                If My.Forms.frmUI.UcExternalData1.ConsoleDataFields.Length >= (cbox_Data1.SelectedIndex + 1) Then
                    myGfxTemplate.GfxElements(lngNewIdx).GraphicObjText = My.Forms.frmUI.UcExternalData1.ConsoleDataFields(cbox_Data1.SelectedIndex)
                Else
                    myGfxTemplate.GfxElements(lngNewIdx).GraphicObjText = "[]"
                End If
            Else
                myGfxTemplate.GfxElements(lngNewIdx).GraphicObjText = "[]"
            End If
        ElseIf RTDSrcNumber = 2 Then
            ' Same lookup against the second data source.
            If Not (My.Forms.frmUI.UcExternalData2.ConsoleDataFields Is Nothing) Then
                If My.Forms.frmUI.UcExternalData2.ConsoleDataFields.Length >= (cbox_Data2.SelectedIndex + 1) Then
                    myGfxTemplate.GfxElements(lngNewIdx).GraphicObjText = My.Forms.frmUI.UcExternalData2.ConsoleDataFields(cbox_Data2.SelectedIndex)
                Else
                    myGfxTemplate.GfxElements(lngNewIdx).GraphicObjText = "[]"
                End If
            Else
                myGfxTemplate.GfxElements(lngNewIdx).GraphicObjText = "[]"
            End If
        End If

        ' Set on both new and replaced elements, so a replaced plain text element becomes a data
        ' element.
        If RTDSrcNumber = 1 Then
            myGfxTemplate.GfxElements(lngNewIdx).GraphicObjType = clsGFXElement.ObjTypes.RTD1
        ElseIf RTDSrcNumber = 2 Then
            myGfxTemplate.GfxElements(lngNewIdx).GraphicObjType = clsGFXElement.ObjTypes.RTD2
        End If

        ' Placement matches AddText2: X at the centre of the visible canvas area in unscaled
        ' units, Y at 0. The same nonzero ZoomPercent requirement applies.
        If Not bIsReplace Then
            'get the default location to be the center of the parent PICTUREBOX
            'get the y axis
            GraphicObjDefaultLoc.Y = 0
            'get the middle of the pnl_child x axis

            'get the location of the child panel

            Dim myLoc As Point
            myLoc.Y = 0
            Dim useStartX As Integer = pnl_Child.Location.X
            Dim useEndX As Integer = pnl_Child.Width + pnl_Child.Location.X
            Dim useDist As Integer = 0

            If useStartX <= 0 Then
                'this shows the left part of the image
                If useEndX > Me.gbox_parent.Width Then
                    useDist = CInt(Me.gbox_parent.Width / 2 + (useStartX * -1))
                Else
                    useDist = CInt(useEndX / 2 + (useStartX * -1))
                End If

                myLoc.X = CInt(useDist / (pnl_Child.ZoomPercent / 100))
            Else
                'give the Graphics object the center location of the pnl_Child
                'because the pnl_Child is smaller than the Graphics parent panel
                useEndX = CInt(pnl_Child.Width / (pnl_Child.ZoomPercent / 100))
                useDist = CInt(useEndX / 2)
                myLoc.X = useDist

            End If

            myLoc.Y = 0
            'Now Setup the new clsGFXElement Item
            With myGfxTemplate.GfxElements(lngNewIdx)
                ' Unlike AddText2, GraphicObjText is not set in this block because it already
                ' holds the data value.
                .GraphicObjTextColor = picTextColor.BackColor.ToArgb
                .GraphicObjTextColor2 = picTextColor2.BackColor.ToArgb
                .GraphicObjTextStrokeColor = picTextStrokeColor.BackColor.ToArgb
                .GraphicObjLocation = myLoc
                .TextAlignment = clsGFXElement.Alignment.AlignCenter
                .ShowAntiAlias = True
                .UseWordWrap = chkWordWrap.Checked
                .ShowDropShadow = chkDropShadow.Checked
                .ForceUpperCase = chkForceUpper.Checked
            End With

            'Get Data object's font
            IDFont = New clsGFXElement.clsFont

            ' Same font choice as AddText2: the last picked font, otherwise Times New Roman 14
            ' regular.
            If Not (fLastSelectedFont Is Nothing) Then
                With IDFont
                    .FontFamilyName = fLastSelectedFont.FontFamily.Name.ToString
                    .FontSize = fLastSelectedFont.Size
                    .FontStyle = fLastSelectedFont.Style
                End With
                myGfxTemplate.GfxElements(lngNewIdx).GraphicObjFont = IDFont
            Else
                With IDFont
                    .FontFamilyName = "Times New Roman"
                    .FontSize = 14.0!
                    .FontStyle = FontStyle.Regular
                End With
                myGfxTemplate.GfxElements(lngNewIdx).GraphicObjFont = IDFont
            End If
            IDFont = Nothing

        Else
            'this is a replace
            'setup the currently selected item
            'don't change the items placement
            With myGfxTemplate.GfxElements(lngNewIdx)
                ' Replace keeps every appearance setting, including the font object, so only the
                ' data binding, text and type set above change.
                .GraphicObjTextColor = myGfxTemplate.GfxElements(lngNewIdx).GraphicObjTextColor
                .GraphicObjTextColor2 = myGfxTemplate.GfxElements(lngNewIdx).GraphicObjTextColor2
                .GraphicObjTextStrokeColor = myGfxTemplate.GfxElements(lngNewIdx).GraphicObjTextStrokeColor
                .GraphicObjLocation = myGfxTemplate.GfxElements(lngNewIdx).GraphicObjLocation
                .TextAlignment = myGfxTemplate.GfxElements(lngNewIdx).TextAlignment
                .ShowAntiAlias = myGfxTemplate.GfxElements(lngNewIdx).ShowAntiAlias
                .UseWordWrap = myGfxTemplate.GfxElements(lngNewIdx).UseWordWrap
                .ShowDropShadow = myGfxTemplate.GfxElements(lngNewIdx).ShowDropShadow
                .ForceUpperCase = myGfxTemplate.GfxElements(lngNewIdx).ForceUpperCase
                .GraphicObjFont = myGfxTemplate.GfxElements(lngNewIdx).GraphicObjFont
            End With
        End If

        ' ListGFXObjs runs after the type and text are final, then ReDraw repaints with the new
        ' element.
        ListGFXObjs()
        ReDraw()
    End Sub

End Class
