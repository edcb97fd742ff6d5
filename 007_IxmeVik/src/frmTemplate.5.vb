' Drives the template editor's element list and the commands on it. Clicks on lstGfxObjs choose
' which context-menu commands appear, based on how many rows are selected and the element's type.
' A selection change either loads one element into the property panel or outlines several, and the
' menu commands delete or reorder entries of myGfxTemplate.GfxElements. List row n and array entry
' n are treated as the same element, so each change to the array is followed by rebuilding the
' list or removing the matching row, and then by ReDraw. SelectedObjIndex, set on left click, is
' the index that delete and move act on, while text edits and the update button use the list's
' current SelectedIndex. The menus keep live window and video background layers out of delete,
' rule editing and reordering; the up and down commands never move them or swap another element
' past them, and move-to-top never moves them.
Imports System.IO
Imports System.Drawing.Drawing2D
Imports MySql
Imports MySql.Data.MySqlClient
Partial Public Class frmTemplate
    Inherits System.Windows.Forms.Form

    '--- Internal Template Engine ---

    Private Sub lstGfxObjs_RightClick_Handler()

        ' With more than one row selected, only the two align commands are shown and every
        ' per-element command is hidden, including the Animated PNG options and full-screen
        ' resize. Items are looked up by their Name key, so a renamed menu item would make
        ' Items(...) return Nothing and the Visible assignment would fail.
        If lstGfxObjs.SelectedIndices.Count > 1 Then


            myContextMenuStrip.Items("DeleteToolStripMenuItem").Visible = False
            myContextMenuStrip.Items("AnimatedPNGOptionsToolStripMenuItem").Visible = False
            myContextMenuStrip.Items("EditRulesToolStripMenuItem").Visible = False
            myContextMenuStrip.Items("MoveToTopToolStripMenuItem").Visible = False
            myContextMenuStrip.Items("MoveUpToolStripMenuItem").Visible = False
            myContextMenuStrip.Items("MoveDownToolStripMenuItem").Visible = False
            myContextMenuStrip.Items("ResizeFullScreenToolStripMenuItem").Visible = False
            myContextMenuStrip.Items("AlignLeftEdgesToolStripMenuItem").Visible = True
            myContextMenuStrip.Items("AlignTopEdgesToolStripMenuItem").Visible = True

            lstGfxObjs.ContextMenuStrip = myContextMenuStrip
            lstGfxObjs.ContextMenuStrip.Show()

        Else
            ' A single selection starts from a default: delete, rule editing and moves are shown,
            ' while resize, align and animation options are hidden; the type checks below then
            ' adjust it. Both branches set all nine named items, so no visibility from a previous
            ' right-click carries over.
            myContextMenuStrip.Items("DeleteToolStripMenuItem").Visible = True
            myContextMenuStrip.Items("EditRulesToolStripMenuItem").Visible = True
            myContextMenuStrip.Items("MoveToTopToolStripMenuItem").Visible = True
            myContextMenuStrip.Items("MoveUpToolStripMenuItem").Visible = True
            myContextMenuStrip.Items("MoveDownToolStripMenuItem").Visible = True
            myContextMenuStrip.Items("ResizeFullScreenToolStripMenuItem").Visible = False
            myContextMenuStrip.Items("AlignLeftEdgesToolStripMenuItem").Visible = False
            myContextMenuStrip.Items("AlignTopEdgesToolStripMenuItem").Visible = False
            myContextMenuStrip.Items("AnimatedPNGOptionsToolStripMenuItem").Visible = False

            Dim ListBoxSelection = lstGfxObjs.SelectedIndex
            ' Each nested test guards the index. With no selection, no template, no element array,
            ' a row past the array's end or an empty slot, the defaults above are kept and the
            ' menu still opens.
            If ListBoxSelection >= 0 Then

                If Not myGfxTemplate Is Nothing Then
                    If Not myGfxTemplate.GfxElements Is Nothing Then
                        If myGfxTemplate.GfxElements.Length > ListBoxSelection Then
                            If Not myGfxTemplate.GfxElements(ListBoxSelection) Is Nothing Then

                                ' Only Animated_GIF elements get the Animated PNG options item.
                                If myGfxTemplate.GfxElements(ListBoxSelection).GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF Then
                                    myContextMenuStrip.Items("AnimatedPNGOptionsToolStripMenuItem").Visible = True
                                End If


                                ' Live window and video background layers are not deleted,
                                ' rule-edited or reordered from this menu, which leaves at most
                                ' the full-screen resize item for them.
                                If myGfxTemplate.GfxElements(ListBoxSelection).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Or _
                                    myGfxTemplate.GfxElements(ListBoxSelection).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Then
                                    myContextMenuStrip.Items("DeleteToolStripMenuItem").Visible = False
                                    myContextMenuStrip.Items("EditRulesToolStripMenuItem").Visible = False
                                    myContextMenuStrip.Items("MoveToTopToolStripMenuItem").Visible = False
                                    myContextMenuStrip.Items("MoveUpToolStripMenuItem").Visible = False
                                    myContextMenuStrip.Items("MoveDownToolStripMenuItem").Visible = False
                                End If

                                '--- Enable Resize Full Screen ---
                                If myGfxTemplate.GfxElements(ListBoxSelection).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Or _
                                    myGfxTemplate.GfxElements(ListBoxSelection).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Or _
                                    myGfxTemplate.GfxElements(ListBoxSelection).GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF Or _
                                    myGfxTemplate.GfxElements(ListBoxSelection).GraphicObjType = clsGFXElement.ObjTypes.DynamicImg Or _
                                    myGfxTemplate.GfxElements(ListBoxSelection).GraphicObjType = clsGFXElement.ObjTypes.ImageObj Or _
                                    myGfxTemplate.GfxElements(ListBoxSelection).GraphicObjType = clsGFXElement.ObjTypes.PNG_Sequence Or _
                                    myGfxTemplate.GfxElements(ListBoxSelection).GraphicObjType = clsGFXElement.ObjTypes.StatCrew_Headshot_Guest Or _
                                    myGfxTemplate.GfxElements(ListBoxSelection).GraphicObjType = clsGFXElement.ObjTypes.StatCrew_Headshot_Home Then
                                    ' Full-screen resize is offered for the eight image- or
                                    ' video-based types listed above, including the two layers
                                    ' whose other commands were just hidden; text, chart and data
                                    ' types never get it.
                                    myContextMenuStrip.Items("ResizeFullScreenToolStripMenuItem").Visible = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            lstGfxObjs.ContextMenuStrip = myContextMenuStrip
            lstGfxObjs.ContextMenuStrip.Show()

        End If


    End Sub

    Private Sub lstGfxObjs_LeftClick_Handler()

        ' A left click records the clicked row in SelectedObjIndex, the index the delete and move
        ' commands use, and sets which of those menu items are visible; with an empty list, delete
        ' and both moves are hidden.
        If lstGfxObjs.Items.Count > 0 Then

            SelectedObjIndex = lstGfxObjs.SelectedIndex

            If SelectedObjIndex < 0 Then Exit Sub

            ' This relies on GfxElements holding at least as many entries as the list has rows. An
            ' empty slot skips the type checks and goes straight to the count-based visibility
            ' below.
            If Not myGfxTemplate.GfxElements(SelectedObjIndex) Is Nothing Then

                ' Holding Ctrl turns the click into a drag whose payload is the element index as a
                ' string, which a drop target can parse back to the array position. Menu
                ' visibility is not changed on this path.
                If My.Computer.Keyboard.CtrlKeyDown Then
                    Dim dd As DragDropEffects
                    Dim DataToPass As String

                    DataToPass = SelectedObjIndex.ToString
                    dd = DoDragDrop(DataToPass, DragDropEffects.All)
                    Exit Sub
                End If

                ' Live window and background layers may only be selected when the display named by
                ' sTargetDisplay allows it: a live window needs bLiveCapture and a background
                ' layer needs bAllowBGResize. Otherwise the selection is cleared and the handler
                ' returns.
                If myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Or myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Then
                    Dim DisplayIndex As Integer = 0
                    DisplayIndex = glob_GetIndexFromName(sTargetDisplay)

                    ' If Displays is missing or the resolved index is past its end, neither
                    ' permission is checked and the layer stays selected.
                    If Not Displays Is Nothing Then
                        If Displays.Length > DisplayIndex Then
                            If myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Then
                                If Displays(DisplayIndex).bLiveCapture Then
                                    '--- OK ---
                                Else
                                    ' Setting SelectedIndex to -1 raises SelectedIndexChanged,
                                    ' whose loader blanks the size fields and stops on -1.
                                    ' SelectedObjIndex still holds the rejected index.
                                    lstGfxObjs.SelectedIndex = -1
                                    lstGfxObjs.Refresh()
                                    Exit Sub
                                End If
                            End If

                            If myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Then
                                If Displays(DisplayIndex).bAllowBGResize Then
                                    '--- OK ---
                                Else
                                    lstGfxObjs.SelectedIndex = -1
                                    lstGfxObjs.Refresh()
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If

                    ' An accepted layer gets the same reduced menu as on right-click, without rule
                    ' editing, moves or delete, and the count-based block below is skipped.
                    EditRulesToolStripMenuItem.Visible = False
                    MoveDownToolStripMenuItem.Visible = False
                    MoveUpToolStripMenuItem.Visible = False
                    MoveToTopToolStripMenuItem.Visible = False
                    DeleteToolStripMenuItem.Visible = False
                    Exit Sub
                Else
                    ' Every other element type may have its rules edited.
                    EditRulesToolStripMenuItem.Visible = True
                End If
            End If

            ' With a single row there is nothing to swap with, so only delete is offered. With two
            ' or more rows both move commands are shown even for the first or last row; the move
            ' routines' own bounds checks handle those ends.
            If lstGfxObjs.Items.Count = 1 Then
                MoveDownToolStripMenuItem.Visible = False
                MoveUpToolStripMenuItem.Visible = False
                DeleteToolStripMenuItem.Visible = True
            Else

                DeleteToolStripMenuItem.Visible = True
                MoveDownToolStripMenuItem.Visible = True
                MoveUpToolStripMenuItem.Visible = True
            End If
        Else
            DeleteToolStripMenuItem.Visible = False
            MoveDownToolStripMenuItem.Visible = False
            MoveUpToolStripMenuItem.Visible = False
        End If
    End Sub


    Private Sub lstGfxObjs_SelectedIndexChanged_MultiSelectVersion(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstGfxObjs.SelectedIndexChanged
        '--- Multi Select --- Users can select more then one object at a time to be moved
        If lstGfxObjs.SelectedIndices.Count > 1 Then
            ' The text box and update button act on lstGfxObjs.SelectedIndex alone, so both are
            ' disabled while several rows are selected.
            txtTextValue.Enabled = False
            btnUpdateGfxObj.Enabled = False
            Dim i As Integer = 0

            ' All outlines are cleared first, so rows deselected since the last change lose their
            ' rectangle; then each selected index is outlined. Example: selecting rows 1 and 3 of
            ' five leaves DrawBoundingRectangle True only on elements 1 and 3.
            If Not myGfxTemplate Is Nothing Then
                If Not myGfxTemplate.GfxElements Is Nothing Then
                    For i = 0 To myGfxTemplate.GfxElements.Length - 1
                        If Not myGfxTemplate.GfxElements(i) Is Nothing Then
                            myGfxTemplate.GfxElements(i).DrawBoundingRectangle = False
                        End If
                    Next i
                End If
            End If


            For i = 0 To lstGfxObjs.SelectedIndices.Count - 1

                If Not myGfxTemplate Is Nothing Then
                    If Not myGfxTemplate.GfxElements Is Nothing Then
                        ' Selected list indices are used directly as array indices, which relies
                        ' on list rows matching GfxElements one-to-one.
                        If Not myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndices(i)) Is Nothing Then
                            myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndices(i)).DrawBoundingRectangle = True
                        End If
                    End If
                End If
            Next i
            ReDraw()
        Else

            ' Dropping back to zero or one selection re-enables the update button. The text box is
            ' re-enabled by the loader only when a TextObj is loaded.
            btnUpdateGfxObj.Enabled = True
            lstGfxObjs_SelectedIndexChanged()

        End If

    End Sub

    ''' <summary>
    ''' Loads the single selected element into the property panel and makes it the only outlined
    ''' element. Size fields and aspect mode are reset before any early exit, so a cleared selection
    ''' or an element with missing media leaves them blank.
    ''' </summary>
    Private Sub lstGfxObjs_SelectedIndexChanged()

        txtImgHeight.Text = ""
        txtImgWidth.Text = ""
        cbox_Aspect.Text = "Independent"

        If lstGfxObjs.SelectedIndex = -1 Then Exit Sub


        Dim iObjSelectedIndex As Integer
        iObjSelectedIndex = lstGfxObjs.SelectedIndex
        If iObjSelectedIndex < 0 Then
            iObjSelectedIndex = 0
            Exit Sub
        End If

        ' Update All is hidden and unchecked for every type, then shown again only for TextObj and
        ' the real-time text types. These are exactly the seven types the update-all loop in
        ' btnUpdateGfxObj_Click restyles.
        chkUpdateAll.Visible = False
        chkUpdateAll.Checked = False

        txtObjName.Text = myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjName
        ' Hidden here and shown again only in the Animated_GIF case.
        AnimatedPNGOptionsToolStripMenuItem.Visible = False

        Select Case myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjType
            Case clsGFXElement.ObjTypes.TextObj
                '--- Text Object ---
                gbox_ImgProp.Enabled = True
                gbox_textProp.Enabled = True

                '--- Load Text Object ---
                txtTextValue.Text = myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjText
                txtTextValue.Enabled = True

                ' The font box shows the family name, a comma and the size; the font style is not
                ' shown.
                txtFont.Text = myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjFont.FontFamilyName & "," & myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjFont.FontSize
                ' Colors are stored as packed ARGB integers: Color.FromArgb converts them here,
                ' and ToArgb converts them back in the update handler.
                picTextColor.BackColor = Color.FromArgb(myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjTextColor)
                picTextColor2.BackColor = Color.FromArgb(myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjTextColor2)
                picTextStrokeColor.BackColor = Color.FromArgb(myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjTextStrokeColor)
                ' The Alignment value is cast straight to a combo index, so the combo's item order
                ' must match the enum; the update handler casts back only indices 0 to 2.
                cbox_TextAlign.SelectedIndex = CInt(myGfxTemplate.GfxElements(iObjSelectedIndex).TextAlignment)

                chkDropShadow.Checked = myGfxTemplate.GfxElements(iObjSelectedIndex).ShowDropShadow
                chkWordWrap.Checked = myGfxTemplate.GfxElements(iObjSelectedIndex).UseWordWrap
                chkForceUpper.Checked = myGfxTemplate.GfxElements(iObjSelectedIndex).ForceUpperCase

                lblPositionDesc.Text = "Position X=" & myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjLocation.X.ToString & " Y=" & myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjLocation.Y.ToString

                chkUpdateAll.Visible = True

                txtImgWidth.Text = myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjRectangle.Width.ToString
                txtImgHeight.Text = myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjRectangle.Height.ToString

            Case clsGFXElement.ObjTypes.ImageObj

                ' If the image's media file is missing, the method returns before the panels are
                ' set, the element is outlined or the canvas redrawn. Only the name field has
                ' changed, and the previous outline stays.
                If File.Exists(myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjMediaPath) Then
                    '--- Picture Object ---
                    gbox_ImgProp.Enabled = True
                    gbox_textProp.Enabled = False

                    txtImgWidth.Text = myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjRectangle.Width.ToString
                    txtImgHeight.Text = myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjRectangle.Height.ToString
                    lblPositionDesc.Text = "Position X=" & myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjLocation.X.ToString & " Y=" & myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjLocation.Y.ToString
                Else
                    Exit Sub
                End If

            Case clsGFXElement.ObjTypes.StatCrew_Headshot_Home, clsGFXElement.ObjTypes.StatCrew_Headshot_Guest
                '--- StatCrew Image Object ---
                gbox_ImgProp.Enabled = True
                gbox_textProp.Enabled = False

                txtImgWidth.Text = myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjRectangle.Width.ToString
                txtImgHeight.Text = myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjRectangle.Height.ToString
                lblPositionDesc.Text = "Position X=" & myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjLocation.X.ToString & " Y=" & myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjLocation.Y.ToString
            Case clsGFXElement.ObjTypes.PieChart
                '--- Charting Object - Pie Chart ---
                gbox_ImgProp.Enabled = True
                gbox_textProp.Enabled = False

                txtImgWidth.Text = myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjRectangle.Width.ToString
                txtImgHeight.Text = myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjRectangle.Height.ToString
                lblPositionDesc.Text = "Position X=" & myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjLocation.X.ToString & " Y=" & myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjLocation.Y.ToString

            Case clsGFXElement.ObjTypes.LiveWindow, clsGFXElement.ObjTypes.BG_VideoLayer
                '--- Live Window Layer or Video Background ---

                Dim sPathToVideoLayer As String

                ' For a layer with no media file, ColorBars_Camera1.png in the application folder
                ' is stored as the element's media path if that file exists. Either way the method
                ' returns without loading size or position, outlining or redrawing, so a later
                ' selection of the same element finds a file.
                If File.Exists(myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjMediaPath) Then
                    '--- Picture Object ---
                    gbox_ImgProp.Enabled = True
                    gbox_textProp.Enabled = False

                    txtImgWidth.Text = myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjRectangle.Width.ToString
                    txtImgHeight.Text = myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjRectangle.Height.ToString
                    lblPositionDesc.Text = "Position X=" & myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjLocation.X.ToString & " Y=" & myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjLocation.Y.ToString

                Else
                    sPathToVideoLayer = System.Windows.Forms.Application.StartupPath & "\ColorBars_Camera1.png"

                    If File.Exists(sPathToVideoLayer) Then
                        '--- Picture Object ---
                        myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjMediaPath = sPathToVideoLayer
                        Exit Sub
                    Else
                        Exit Sub
                    End If

                End If

            ' Data-driven text types share the text styling panel, but their text box only
            ' displays the element's text and is disabled.
            Case clsGFXElement.ObjTypes.RTD1, clsGFXElement.ObjTypes.StatCrewObj,
                clsGFXElement.ObjTypes.WebVariable, clsGFXElement.ObjTypes.SystemDateTime,
                clsGFXElement.ObjTypes.RTD2, clsGFXElement.ObjTypes.StatCrewObj2
                '--- Real Time Values like Data Clocks ---
                '--- Load Text Object ---
                gbox_ImgProp.Enabled = True
                gbox_textProp.Enabled = True

                txtTextValue.Text = myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjText
                txtTextValue.Enabled = False

                txtFont.Text = myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjFont.FontFamilyName & "," & myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjFont.FontSize
                picTextColor.BackColor = Color.FromArgb(myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjTextColor)
                picTextColor2.BackColor = Color.FromArgb(myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjTextColor2)
                picTextStrokeColor.BackColor = Color.FromArgb(myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjTextStrokeColor)
                cbox_TextAlign.SelectedIndex = CInt(myGfxTemplate.GfxElements(iObjSelectedIndex).TextAlignment)

                chkDropShadow.Checked = myGfxTemplate.GfxElements(iObjSelectedIndex).ShowDropShadow
                chkWordWrap.Checked = myGfxTemplate.GfxElements(iObjSelectedIndex).UseWordWrap
                chkForceUpper.Checked = myGfxTemplate.GfxElements(iObjSelectedIndex).ForceUpperCase

                lblPositionDesc.Text = "Position X=" & myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjLocation.X.ToString & " Y=" & myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjLocation.Y.ToString
                chkUpdateAll.Visible = True

                txtImgWidth.Text = myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjRectangle.Width.ToString
                txtImgHeight.Text = myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjRectangle.Height.ToString

            ' The options item is shown before the file check, so it stays visible even when the
            ' GIF file is missing and the method returns early.
            Case clsGFXElement.ObjTypes.Animated_GIF
                AnimatedPNGOptionsToolStripMenuItem.Visible = True

                If File.Exists(myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjMediaPath) Then
                    '--- Animated GIF---
                    gbox_ImgProp.Enabled = True
                    gbox_textProp.Enabled = False

                    txtImgWidth.Text = myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjRectangle.Width.ToString
                    txtImgHeight.Text = myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjRectangle.Height.ToString
                    lblPositionDesc.Text = "Position X=" & myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjLocation.X.ToString & " Y=" & myGfxTemplate.GfxElements(iObjSelectedIndex).GraphicObjLocation.Y.ToString
                Else
                    Exit Sub
                End If


        End Select

        ' Exactly one element ends up outlined: the loop sets DrawBoundingRectangle on the
        ' selected index and clears it on every other, including any left over from group mode.
        ' Types with no Case above, such as DynamicImg or PNG_Sequence, skip the panel setup but
        ' still reach this step and ReDraw.
        Dim i As Integer = 0
        For i = 0 To myGfxTemplate.GfxElements.Length - 1
            If i = iObjSelectedIndex Then
                myGfxTemplate.GfxElements(i).DrawBoundingRectangle = True
            Else
                myGfxTemplate.GfxElements(i).DrawBoundingRectangle = False
            End If
        Next i

        ReDraw()

    End Sub

    ''' <summary>
    ''' Deletes the element at SelectedObjIndex, the row recorded by the last left click, after a
    ''' confirmation dialog. The list's current SelectedIndex only decides whether anything happens.
    ''' </summary>
    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click

        If myGfxTemplate.GfxElements Is Nothing Then Exit Sub
        If lstGfxObjs.SelectedIndex = -1 Then Exit Sub

        Dim Dmsg As New diaMsgBox("Delete Object?", "Confirm", True, True, False, False, False, 1)
        Dim dlgRslt As System.Windows.Forms.DialogResult
        ' The result is read before the dialog is closed and disposed; either OK or Yes counts as
        ' confirmation.
        dlgRslt = Dmsg.ShowDialog(Me)
        Dmsg.Close()
        Dmsg.Dispose()
        Dmsg = Nothing

        If dlgRslt = Windows.Forms.DialogResult.OK Or dlgRslt = Windows.Forms.DialogResult.Yes Then

            Dim i As Integer
            Dim j As Integer

            ' Deleting the last remaining element empties the template by setting GfxElements to
            ' Nothing rather than to a zero-length array. Nothing is what the other handlers test
            ' for.
            If myGfxTemplate.GfxElements.Length < 2 Then

                myGfxTemplate.GfxElements = Nothing
                lstGfxObjs.Items.Clear()
                ReDraw()
            Else


                ' The new array is one slot shorter and receives every element except
                ' SelectedObjIndex, in order. Example: four elements with SelectedObjIndex 1 give
                ' a three-slot array holding old elements 0, 2 and 3. If SelectedObjIndex matches
                ' no index, the j bound keeps writes inside the array and the last element is
                ' dropped.
                Dim myGfxTemplateTEMP(0 To (myGfxTemplate.GfxElements.Length - 2)) As clsGFXElement
                If myGfxTemplate.GfxElements.Length = 1 Then
                    myGfxTemplate.GfxElements(0) = Nothing
                End If

                For i = 0 To myGfxTemplate.GfxElements.Length - 1
                    If i = SelectedObjIndex Then
                        '--- Skip this element ---
                    Else
                        If (j <= myGfxTemplateTEMP.Length - 1) Then
                            myGfxTemplateTEMP(j) = myGfxTemplate.GfxElements(i)
                            j = j + 1
                        End If
                    End If
                Next i

                If myGfxTemplateTEMP.Length > 0 Then
                    ReDim myGfxTemplate.GfxElements(0 To myGfxTemplateTEMP.Length - 1)
                    myGfxTemplate.GfxElements = myGfxTemplateTEMP
                    myGfxTemplateTEMP = Nothing
                End If

                ' The list row at the same index is removed so list positions keep matching array
                ' positions; the list is not rebuilt here as it is after a move.
                lstGfxObjs.Items.RemoveAt(SelectedObjIndex)
                ReDraw()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Moves the element at SelectedObjIndex to array position 2, keeping positions 0 and 1 in
    ''' place and shifting the elements between down by one. Indices below 2, out-of-range indices,
    ''' and live window or background layers are left alone. Example: [A,B,C,D,E] with
    ''' SelectedObjIndex 4 becomes [A,B,E,C,D], and with index 2 the order is unchanged.
    ''' </summary>
    Private Sub MoveToTopToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveToTopToolStripMenuItem.Click
        If myGfxTemplate.GfxElements Is Nothing Then Exit Sub
        If (SelectedObjIndex > (myGfxTemplate.GfxElements.Length - 1)) Then Exit Sub
        If SelectedObjIndex < 2 Then Exit Sub
        If SelectedObjIndex = -1 Then Exit Sub

        If myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Or _
            myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Then
            Exit Sub
        End If

        ' A fresh array of equal length is filled: slot 2 holds the moved element, and the loop
        ' copies the elements from position 2 onward, minus the selected one, into slots 3 and up.
        ' DstIndex therefore finishes at exactly the array's length.
        Dim myGfxTemplateTEMP(0 To (myGfxTemplate.GfxElements.Length - 1)) As clsGFXElement

        myGfxTemplateTEMP(0) = myGfxTemplate.GfxElements(0)
        myGfxTemplateTEMP(1) = myGfxTemplate.GfxElements(1)

        Dim selectedObject As clsGFXElement = myGfxTemplate.GfxElements(SelectedObjIndex)
        myGfxTemplateTEMP(2) = selectedObject
        Dim DstIndex As Integer = 3
        Dim SrcIndex As Integer = 2
        Do While SrcIndex < myGfxTemplate.GfxElements.Length
            If SrcIndex = SelectedObjIndex Then
                SrcIndex = SrcIndex + 1  '--- increment source ---
            Else
                myGfxTemplateTEMP(DstIndex) = myGfxTemplate.GfxElements(SrcIndex)
                DstIndex = DstIndex + 1
                SrcIndex = SrcIndex + 1
            End If
        Loop
        myGfxTemplate.GfxElements = myGfxTemplateTEMP
        myGfxTemplateTEMP = Nothing
        ' The list is rebuilt from the reordered array and the canvas redrawn; this method does
        ' not change SelectedObjIndex.
        ListGFXObjs()
        ReDraw()
    End Sub

    Private Sub MoveUpToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveUpToolStripMenuItem.Click
        MoveGfxObj_UPList()
    End Sub
    ''' <summary>
    ''' Swaps the element with the one before it. A non-negative iSRCIndex replaces SelectedObjIndex
    ''' first, so a caller can name the element directly, while the default -1 keeps the last
    ''' clicked row. Because iSRCIndex is declared As Object, the comparison and assignment are late
    ''' bound.
    ''' </summary>
    Private Sub MoveGfxObj_UPList(Optional ByVal iSRCIndex As Object = -1)

        '--- Move gfx obj up in the stack and refresh the overlay bitmap ---

        If iSRCIndex >= 0 Then
            SelectedObjIndex = iSRCIndex
        End If

        If myGfxTemplate.GfxElements Is Nothing Then Exit Sub
        If (SelectedObjIndex > (myGfxTemplate.GfxElements.Length - 1)) Then Exit Sub
        ' The first element has no predecessor to swap with.
        If SelectedObjIndex = 0 Then Exit Sub
        If SelectedObjIndex = -1 Then Exit Sub

        ' Layers of these two types are never moved by this command.
        If myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Or _
             myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Then
            Exit Sub
        End If

        Dim myGfxTemplateTEMP(0 To (myGfxTemplate.GfxElements.Length)) As clsGFXElement

        myGfxTemplateTEMP = myGfxTemplate.GfxElements

        Dim selectedObject As clsGFXElement = myGfxTemplate.GfxElements(SelectedObjIndex)
        Dim nextObject As clsGFXElement = myGfxTemplate.GfxElements(SelectedObjIndex - 1)

        ' A normal element may not swap places with one of these layers either, so the layers keep
        ' their positions in the stack.
        If nextObject.GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Then
            Exit Sub
        End If
        If nextObject.GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Then
            Exit Sub
        End If

        ' Example: [A,B,C] with SelectedObjIndex 2 becomes [A,C,B], and then the list is rebuilt
        ' and the canvas redrawn.
        myGfxTemplateTEMP(SelectedObjIndex) = nextObject
        myGfxTemplateTEMP(SelectedObjIndex - 1) = selectedObject

        myGfxTemplate.GfxElements = myGfxTemplateTEMP
        myGfxTemplateTEMP = Nothing

        ListGFXObjs()
        ReDraw()
    End Sub

    Private Sub MoveDownToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveDownToolStripMenuItem.Click
        MoveGfxObj_DOWNList()
    End Sub
    ''' <summary>
    ''' Mirror of MoveGfxObj_UPList. It swaps the element with the one after it, uses the same
    ''' iSRCIndex override, and likewise refuses to move a live window or background layer or to
    ''' swap past one.
    ''' </summary>
    Private Sub MoveGfxObj_DOWNList(Optional ByVal iSRCIndex As Object = -1)

        '--- Move gfx obj down in the stack and refresh the overlay bitmap ---

        If iSRCIndex >= 0 Then
            SelectedObjIndex = iSRCIndex
        End If


        If myGfxTemplate.GfxElements Is Nothing Then Exit Sub
        If SelectedObjIndex = -1 Then Exit Sub
        ' The last element, or any index beyond the array, has no successor and stays in place.
        If SelectedObjIndex >= (myGfxTemplate.GfxElements.Length - 1) Then Exit Sub

        If myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Or _
               myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Then
            Exit Sub
        End If

        Dim myGfxTemplateTEMP(0 To (myGfxTemplate.GfxElements.Length)) As clsGFXElement
        myGfxTemplateTEMP = myGfxTemplate.GfxElements

        Dim selectedObject As clsGFXElement = myGfxTemplate.GfxElements(SelectedObjIndex)

        If selectedObject.GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Then
            Exit Sub
        End If
        If selectedObject.GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Then
            Exit Sub
        End If

        ' Example: [A,B,C] with SelectedObjIndex 0 becomes [B,A,C].
        Dim nextObject As clsGFXElement = myGfxTemplate.GfxElements(SelectedObjIndex + 1)
        If nextObject.GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Or nextObject.GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Then Exit Sub
        myGfxTemplateTEMP(SelectedObjIndex) = nextObject
        myGfxTemplateTEMP(SelectedObjIndex + 1) = selectedObject

        myGfxTemplate.GfxElements = myGfxTemplateTEMP
        myGfxTemplateTEMP = Nothing

        ListGFXObjs()
        ReDraw()

    End Sub

    ''' <summary>
    ''' Writes the text box into the selected TextObj on every key release and redraws, so the
    ''' canvas follows typing without pressing Update. Elements of other types are ignored here.
    ''' </summary>
    Private Sub txtTextValue_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTextValue.KeyUp
        Dim ListBoxSelection = lstGfxObjs.SelectedIndex
        If ListBoxSelection >= 0 Then
            If Not myGfxTemplate Is Nothing Then
                If Not myGfxTemplate.GfxElements Is Nothing Then
                    If myGfxTemplate.GfxElements.Length > ListBoxSelection Then
                        If Not myGfxTemplate.GfxElements(ListBoxSelection) Is Nothing Then
                            If myGfxTemplate.GfxElements(ListBoxSelection).GraphicObjType = clsGFXElement.ObjTypes.TextObj Then
                                myGfxTemplate.GfxElements(ListBoxSelection).GraphicObjText = txtTextValue.Text
                                ReDraw()
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Applies the form's styling controls to the selected element, or with Update All to every
    ''' text-bearing element. Nothing happens without a list selection, even when Update All is
    ''' checked.
    ''' </summary>
    Private Sub btnUpdateGfxObj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdateGfxObj.Click
        '-----------------------------
        Dim ListBoxSelection = lstGfxObjs.SelectedIndex
        If ListBoxSelection >= 0 Then

            ' Update All is one-shot: the box is unchecked before the loop, so the next click
            ' updates only the selected element again.
            If chkUpdateAll.Checked Then
                chkUpdateAll.Checked = False
                Dim i As Integer
                ' Every element of the seven text-bearing types gets the styling, whichever row is
                ' selected, but keeps its own text; other types are skipped.
                For i = 0 To myGfxTemplate.GfxElements.Length - 1
                    If myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or _
                        myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.TextObj Or _
                        myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.WebVariable Or _
                        myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.RTD1 Or _
                        myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.RTD2 Or _
                        myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or _
                        myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Then

                        myGfxTemplate.GfxElements(i).GraphicObjTextColor = picTextColor.BackColor.ToArgb
                        myGfxTemplate.GfxElements(i).GraphicObjTextColor2 = picTextColor2.BackColor.ToArgb
                        myGfxTemplate.GfxElements(i).GraphicObjTextStrokeColor = picTextStrokeColor.BackColor.ToArgb
                        myGfxTemplate.GfxElements(i).ShowDropShadow = chkDropShadow.Checked

                        ' Anti-aliasing is set True unconditionally rather than from a control.
                        myGfxTemplate.GfxElements(i).ShowAntiAlias = True
                        myGfxTemplate.GfxElements(i).UseWordWrap = chkWordWrap.Checked
                        myGfxTemplate.GfxElements(i).ForceUpperCase = chkForceUpper.Checked

                        ' Only combo indices 0 to 2 are cast to Alignment; with no combo selection
                        ' (-1) each element keeps its alignment.
                        If cbox_TextAlign.SelectedIndex > -1 And cbox_TextAlign.SelectedIndex <= 2 Then
                            myGfxTemplate.GfxElements(i).TextAlignment = CType(cbox_TextAlign.SelectedIndex, clsGFXElement.Alignment)
                        End If

                        ' The font is built from the family name, size and style of
                        ' fLastSelectedFont. Since the object is created inside the loop, each
                        ' element gets its own clsFont instance.
                        Dim fNewTextFonttoAssign As New clsGFXElement.clsFont

                        fNewTextFonttoAssign.FontFamilyName = fLastSelectedFont.FontFamily.Name.ToString
                        fNewTextFonttoAssign.FontSize = fLastSelectedFont.Size
                        fNewTextFonttoAssign.FontStyle = fLastSelectedFont.Style

                        myGfxTemplate.GfxElements(i).GraphicObjFont = fNewTextFonttoAssign

                    End If
                Next i
            ElseIf myGfxTemplate.GfxElements(ListBoxSelection).GraphicObjType = clsGFXElement.ObjTypes.TextObj Or myGfxTemplate.GfxElements(ListBoxSelection).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or myGfxTemplate.GfxElements(ListBoxSelection).GraphicObjType = clsGFXElement.ObjTypes.RTD1 Or myGfxTemplate.GfxElements(ListBoxSelection).GraphicObjType = clsGFXElement.ObjTypes.WebVariable Or myGfxTemplate.GfxElements(ListBoxSelection).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Or myGfxTemplate.GfxElements(ListBoxSelection).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or myGfxTemplate.GfxElements(ListBoxSelection).GraphicObjType = clsGFXElement.ObjTypes.RTD2 Then
                ' The single-element path writes the text box contents as well as the style, and
                ' only to a text-bearing element. For types where the text box is disabled, it
                ' writes back the text that was loaded into it.
                myGfxTemplate.GfxElements(ListBoxSelection).GraphicObjText = txtTextValue.Text

                ' Unlike the update-all branch, this branch assigns no font, so the element's
                ' GraphicObjFont is left as it was.
                myGfxTemplate.GfxElements(ListBoxSelection).GraphicObjTextColor = picTextColor.BackColor.ToArgb
                myGfxTemplate.GfxElements(ListBoxSelection).GraphicObjTextColor2 = picTextColor2.BackColor.ToArgb
                myGfxTemplate.GfxElements(ListBoxSelection).GraphicObjTextStrokeColor = picTextStrokeColor.BackColor.ToArgb

                myGfxTemplate.GfxElements(ListBoxSelection).ShowDropShadow = chkDropShadow.Checked
                myGfxTemplate.GfxElements(ListBoxSelection).ShowAntiAlias = True
                myGfxTemplate.GfxElements(ListBoxSelection).UseWordWrap = chkWordWrap.Checked

                If cbox_TextAlign.SelectedIndex > -1 And cbox_TextAlign.SelectedIndex <= 2 Then
                    myGfxTemplate.GfxElements(ListBoxSelection).TextAlignment = CType(cbox_TextAlign.SelectedIndex, clsGFXElement.Alignment)
                End If


                myGfxTemplate.GfxElements(ListBoxSelection).ForceUpperCase = chkForceUpper.Checked

            End If

            ' The canvas is redrawn once after either branch.
            ReDraw()
        End If
        '-----------------------------
    End Sub

End Class
