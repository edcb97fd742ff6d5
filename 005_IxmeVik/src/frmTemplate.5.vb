' Manages the graphic-element list of a template editor form: it sets up the context menu for
' single or multiple selections, loads the property panels for the selected element, and deletes
' or reorders entries in myGfxTemplate.GfxElements. Selection reaches the code two ways:
' dgvGfxObjs_SelectionChanged stores the grid row in SelectedObjIndex, while the panel and menu
' logic also reads lstGfxObjs.SelectedIndex and SelectedIndices, so both are expected to point at
' the same array slot. Every reorder or delete builds or changes the element array first, then
' calls ListGFXObjs or removes a list row, then ReDraw, so the list and canvas follow the array.
' LiveWindow and BG_VideoLayer elements are pinned: the menus hide their delete, rules and move
' items, and the move routines refuse to move them or move other elements across them.
Option Explicit On
Option Infer Off
Imports System.Data.SqlClient
Imports clsCasparCGConnectionLib
Imports clsGfxObjLib
Imports FTD2XX_NET
Imports CG.Web.MegaApiClient
Imports Microsoft.Win32
Imports System.Linq
Imports mshtml
Imports Newtonsoft.Json
Imports CoreAudioApi

Partial Public Class frmTemplate
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Sets up the shared context menu from the lstGfxObjs selection. With several rows selected it
    ''' offers only the alignment and distribute items. With one row it offers the per-object items,
    ''' then narrows them by the element's type before attaching the menu to the grid and showing
    ''' it.
    ''' </summary>
    Private Sub lstGfxObjs_RightClick_Handler()
        If lstGfxObjs.SelectedIndices.Count > 1 Then
            Me.myContextMenuStrip.Items("DeleteToolStripMenuItem").Visible = False
            Me.myContextMenuStrip.Items("AnimatedPNGOptionsToolStripMenuItem").Visible = False
            Me.myContextMenuStrip.Items("EditRulesToolStripMenuItem").Visible = False
            Me.myContextMenuStrip.Items("MoveToTopToolStripMenuItem").Visible = False
            Me.myContextMenuStrip.Items("MoveUpToolStripMenuItem").Visible = False
            Me.myContextMenuStrip.Items("MoveDownToolStripMenuItem").Visible = False
            Me.myContextMenuStrip.Items("ResizeFullScreenToolStripMenuItem").Visible = False

            Me.myContextMenuStrip.Items("AlignLeftEdgesToolStripMenuItem").Visible = True
            Me.myContextMenuStrip.Items("AlignTopEdgesToolStripMenuItem").Visible = True
            Me.myContextMenuStrip.Items("AlignCentersToolStripMenuItem").Visible = True


            ' Distribute is offered only from three selected objects upward: two selected leave it
            ' hidden, three or more show it.
            If lstGfxObjs.SelectedIndices.Count >= 3 Then
                Me.myContextMenuStrip.Items("DistributeVerticallyToolStripMenuItem").Visible = True
            Else
                Me.myContextMenuStrip.Items("DistributeVerticallyToolStripMenuItem").Visible = False
            End If

            ' The same menu instance is attached to dgvGfxObjs and shown at its default position;
            ' the Return skips the single-selection setup below, which would otherwise hide the
            ' alignment items again.
            Me.dgvGfxObjs.ContextMenuStrip = Me.myContextMenuStrip
            Me.dgvGfxObjs.ContextMenuStrip.Show()
            Return
        End If

        'if only one item, display normal menu
        Me.myContextMenuStrip.Items("DeleteToolStripMenuItem").Visible = True
        Me.myContextMenuStrip.Items("EditRulesToolStripMenuItem").Visible = True
        Me.myContextMenuStrip.Items("MoveToTopToolStripMenuItem").Visible = True
        Me.myContextMenuStrip.Items("MoveUpToolStripMenuItem").Visible = True
        Me.myContextMenuStrip.Items("MoveDownToolStripMenuItem").Visible = True
        ' Resize-to-full-screen starts hidden and is switched on below only for image and video
        ' element types, so text-like elements never offer it.
        Me.myContextMenuStrip.Items("ResizeFullScreenToolStripMenuItem").Visible = False

        Me.myContextMenuStrip.Items("AlignLeftEdgesToolStripMenuItem").Visible = False
        Me.myContextMenuStrip.Items("AlignTopEdgesToolStripMenuItem").Visible = False
        Me.myContextMenuStrip.Items("AlignCentersToolStripMenuItem").Visible = False
        Me.myContextMenuStrip.Items("DistributeVerticallyToolStripMenuItem").Visible = False

        ' Starts hidden so a previous GIF selection cannot leave it on; only an Animated_GIF
        ' element turns it back on below.
        Me.myContextMenuStrip.Items("AnimatedPNGOptionsToolStripMenuItem").Visible = False

        Dim iIndex As Integer = Me.lstGfxObjs.SelectedIndex
        ' AndAlso short-circuits, so the array is indexed only when the selection is in range and
        ' the slot holds an element; with no selection (-1) the menu is still shown with the
        ' defaults set above.
        If iIndex >= 0 AndAlso Me.myGfxTemplate IsNot Nothing AndAlso Me.myGfxTemplate.GfxElements IsNot Nothing AndAlso Me.myGfxTemplate.GfxElements.Length > iIndex AndAlso Me.myGfxTemplate.GfxElements(iIndex) IsNot Nothing Then

            If myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF Then
                Me.myContextMenuStrip.Items("AnimatedPNGOptionsToolStripMenuItem").Visible = True
            End If

            ' Pinned types lose delete, rule editing and all move items, matching
            ' MoveGfxObj_Direct and MoveGfxObj_UPList, which refuse to move these elements.
            If Me.myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Or Me.myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Then
                Me.myContextMenuStrip.Items("DeleteToolStripMenuItem").Visible = False
                Me.myContextMenuStrip.Items("EditRulesToolStripMenuItem").Visible = False
                Me.myContextMenuStrip.Items("MoveToTopToolStripMenuItem").Visible = False
                Me.myContextMenuStrip.Items("MoveUpToolStripMenuItem").Visible = False
                Me.myContextMenuStrip.Items("MoveDownToolStripMenuItem").Visible = False
            End If

            ' Every listed type is an image or video element, and only these may be resized to
            ' full screen; all other types keep the item hidden.
            If Me.myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Or Me.myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Or
                Me.myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF Or Me.myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.DynamicImg Or
                Me.myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.ImageObj Or Me.myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.PNG_Sequence Or
                Me.myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrew_Headshot_Guest Or Me.myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.StatCrew_Headshot_Home Then
                Me.myContextMenuStrip.Items("ResizeFullScreenToolStripMenuItem").Visible = True
            End If

        End If

        Me.dgvGfxObjs.ContextMenuStrip = Me.myContextMenuStrip
        Me.dgvGfxObjs.ContextMenuStrip.Show()
    End Sub

    ''' <summary>
    ''' Adjusts menu item visibility from SelectedObjIndex, which dgvGfxObjs_SelectionChanged sets,
    ''' and may cancel the lstGfxObjs selection when the selected pinned element is not allowed on
    ''' the target display.
    ''' </summary>
    Private Sub lstGfxObjs_LeftClick_Handler()
        'Enable/Disable Controls
        If Me.lstGfxObjs.Items.Count > 0 Then

            ' SelectedObjIndex is -1 when no grid row is selected; in that case the menu items
            ' keep whatever visibility they already had.
            If SelectedObjIndex >= 0 Then

                If Me.myGfxTemplate.GfxElements(SelectedObjIndex) IsNot Nothing Then
                    If Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Or
                    Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Then
                        'get display index
                        Dim iDisplay As Integer = 0
                        ' The display is looked up by the form's target display name, and the
                        ' result is bounds-checked against Displays before use.
                        iDisplay = modGlobals.glob_GetDisplayIndexFromName(Me.sTargetDisplay)

                        ' When the display cannot be resolved, the permission checks are skipped
                        ' and the element stays selected, with its ordering items hidden below.
                        If Displays IsNot Nothing And iDisplay >= 0 AndAlso Displays.Length > iDisplay Then
                            ' A LiveWindow stays selectable only on a display with live capture,
                            ' and a BG_VideoLayer only where background resize is allowed;
                            ' otherwise the selection is cleared and the method returns without
                            ' touching the menu.
                            If Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow AndAlso Displays(iDisplay).bLiveCapture = False Then
                                Me.lstGfxObjs.SelectedIndex = -1
                                Me.lstGfxObjs.Refresh()
                                Return
                            ElseIf Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer AndAlso Displays(iDisplay).bAllowBGResize = False Then
                                Me.lstGfxObjs.SelectedIndex = -1
                                Me.lstGfxObjs.Refresh()
                                Return
                            End If
                        End If

                        ' A pinned element that may be selected still gets no rules, move or
                        ' delete items, and the return skips the item-count logic below, which
                        ' would show delete again.
                        EditRulesToolStripMenuItem.Visible = False
                        MoveDownToolStripMenuItem.Visible = False
                        MoveUpToolStripMenuItem.Visible = False
                        MoveToTopToolStripMenuItem.Visible = False
                        DeleteToolStripMenuItem.Visible = False
                        Return
                    Else
                        ' Rule editing is shown again here because a pinned element selected
                        ' earlier may have hidden it.
                        EditRulesToolStripMenuItem.Visible = True
                    End If
                End If

                ' With a single list entry there is no neighbour to swap with, so only delete is
                ' offered.
                If Me.lstGfxObjs.Items.Count = 1 Then
                    'disable move up/move down
                    MoveDownToolStripMenuItem.Visible = False
                    MoveUpToolStripMenuItem.Visible = False
                    DeleteToolStripMenuItem.Visible = True

                Else
                    DeleteToolStripMenuItem.Visible = True
                    MoveDownToolStripMenuItem.Visible = True
                    MoveUpToolStripMenuItem.Visible = True
                End If

            End If
        Else
            ' An empty list leaves nothing to delete or move.
            DeleteToolStripMenuItem.Visible = False
            MoveDownToolStripMenuItem.Visible = False
            MoveUpToolStripMenuItem.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Records the first selected grid row as SelectedObjIndex (-1 when none), then chooses multi-
    ''' or single-selection handling from lstGfxObjs.SelectedIndices.
    ''' </summary>
    Private Sub dgvGfxObjs_SelectionChanged(sender As Object, e As EventArgs) Handles dgvGfxObjs.SelectionChanged

        If dgvGfxObjs.SelectedRows.Count > 0 Then
            ' With several rows selected, SelectedRows(0) is just one of them; the multi-selection
            ' branch below reads lstGfxObjs.SelectedIndices instead.
            SelectedObjIndex = dgvGfxObjs.SelectedRows(0).Index
        Else
            SelectedObjIndex = -1
        End If

        'process controls
        If lstGfxObjs.SelectedIndices.Count > 1 Then
            ' Text and the update button are disabled because a single value cannot be edited
            ' across several selected objects.
            Me.txtTextValue.Enabled = False
            Me.btnUpdateGfxObj.Enabled = False
            Dim i As Integer = 0

            ' Clears every element's outline first, so elements that were selected earlier but are
            ' not now lose their rectangle.
            If Me.myGfxTemplate IsNot Nothing AndAlso Me.myGfxTemplate.GfxElements IsNot Nothing Then
                For i = 0 To Me.myGfxTemplate.GfxElements.Length - 1
                    If Me.myGfxTemplate.GfxElements(i) IsNot Nothing Then
                        Me.myGfxTemplate.GfxElements(i).DrawBoundingRectangle = False
                    End If
                Next
            End If

            i = 0
            ' Then outlines each selected element; for example, selecting rows 1 and 3 draws
            ' rectangles on GfxElements(1) and GfxElements(3) only.
            For i = 0 To Me.lstGfxObjs.SelectedIndices.Count - 1
                If Me.myGfxTemplate IsNot Nothing AndAlso Me.myGfxTemplate.GfxElements IsNot Nothing AndAlso Me.myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndices(i)) IsNot Nothing Then
                    Me.myGfxTemplate.GfxElements(lstGfxObjs.SelectedIndices(i)).DrawBoundingRectangle = True
                End If
            Next

            ' Redraws to show the outlines and returns before the single-element panel load, which
            ' would keep only one rectangle.
            Call ReDraw()
            Return
        Else
            ' Re-enables the update button that a previous multi-selection disabled, then loads
            ' the panels for the single selection.
            Me.btnUpdateGfxObj.Enabled = True
            Call lstGfxObjs_SelectedIndexChanged()
        End If
    End Sub

    ''' <summary>
    ''' Loads the property panels from the selected element by its type, gives only that element a
    ''' bounding rectangle and redraws; it is called directly from the grid's selection handler and
    ''' not wired to an event here.
    ''' </summary>
    Private Sub lstGfxObjs_SelectedIndexChanged()

        ' Size fields and aspect mode are reset first, so types that return early, or have no
        ' size, leave them blank rather than showing the previous element's values.
        txtImgHeight.Text = ""
        txtImgWidth.Text = ""
        cbox_Aspect.Text = "Independent"

        ' With no selection only the reset above takes effect.
        If lstGfxObjs.SelectedIndex <> -1 Then
            Dim iIndex As Integer = lstGfxObjs.SelectedIndex

            If iIndex < 0 Then
                iIndex = 0
                Return

            End If

            ' Update-all is hidden and unchecked for every type, then shown again only by the
            ' text-based cases.
            chkUpdateAll.Visible = False
            chkUpdateAll.Checked = False

            txtObjName.Text = Me.myGfxTemplate.GfxElements(iIndex).GraphicObjName
            ' The GIF menu item and the second and stroke colour boxes are reset for each
            ' selection, since the RTD case hides the colour boxes and the Animated_GIF case shows
            ' the menu item.
            Me.AnimatedPNGOptionsToolStripMenuItem.Visible = False
            Me.picTextColor2.Visible = True
            Me.picTextStrokeColor.Visible = True

            Select Case Me.myGfxTemplate.GfxElements(iIndex).GraphicObjType
                Case clsGFXElement.ObjTypes.TextObj
                    gbox_ImgProp.Enabled = True
                    gbox_textProp.Enabled = True
                    txtTextValue.Text = Me.myGfxTemplate.GfxElements(iIndex).GraphicObjText
                    txtTextValue.Enabled = True
                    ' Font is shown as family and size joined by a comma, e.g. family Arial with
                    ' size 24 gives "Arial,24".
                    txtFont.Text = Me.myGfxTemplate.GfxElements(iIndex).GraphicObjFont.FontFamilyName & "," & Me.myGfxTemplate.GfxElements(iIndex).GraphicObjFont.FontSize
                    ' Colours are stored as packed ARGB integers and turned back into Color values
                    ' for the swatches.
                    picTextColor.BackColor = System.Drawing.Color.FromArgb(Me.myGfxTemplate.GfxElements(iIndex).GraphicObjTextColor)
                    picTextColor2.BackColor = System.Drawing.Color.FromArgb(Me.myGfxTemplate.GfxElements(iIndex).GraphicObjTextColor2)
                    picTextStrokeColor.BackColor = System.Drawing.Color.FromArgb(Me.myGfxTemplate.GfxElements(iIndex).GraphicObjTextStrokeColor)

                    ' The alignment value is used directly as the combo index, so the combo's item
                    ' order must match the alignment values.
                    cbox_TextAlign.SelectedIndex = Me.myGfxTemplate.GfxElements(iIndex).TextAlignment
                    chkDropShadow.Checked = Me.myGfxTemplate.GfxElements(iIndex).ShowDropShadow
                    chkWordWrap.Checked = Me.myGfxTemplate.GfxElements(iIndex).UseWordWrap
                    chkForceUpper.Checked = Me.myGfxTemplate.GfxElements(iIndex).ForceUpperCase
                    lblPositionDesc.Text = "Position X=" & Me.myGfxTemplate.GfxElements(iIndex).GraphicObjLocation.X.ToString & " Y=" & Me.myGfxTemplate.GfxElements(iIndex).GraphicObjLocation.Y.ToString

                    Me.chkUpdateAll.Visible = True
                    txtImgWidth.Text = Me.myGfxTemplate.GfxElements(iIndex).GraphicObjRectangle.Width.ToString
                    txtImgHeight.Text = Me.myGfxTemplate.GfxElements(iIndex).GraphicObjRectangle.Height.ToString

                ' A missing media file returns before the image panel is enabled, so no bounding
                ' rectangle update or ReDraw happens for that selection.
                Case clsGFXElement.ObjTypes.ImageObj
                    If modGlobals.glob_FileExists(Me.myGfxTemplate.GfxElements(iIndex).GraphicObjMediaPath) = False Then Return
                    gbox_ImgProp.Enabled = True
                    gbox_textProp.Enabled = False

                    txtImgWidth.Text = Me.myGfxTemplate.GfxElements(iIndex).GraphicObjRectangle.Width.ToString
                    txtImgHeight.Text = Me.myGfxTemplate.GfxElements(iIndex).GraphicObjRectangle.Height.ToString
                    lblPositionDesc.Text = "Position X=" & Me.myGfxTemplate.GfxElements(iIndex).GraphicObjLocation.X.ToString & " Y=" & Me.myGfxTemplate.GfxElements(iIndex).GraphicObjLocation.Y.ToString
                ' Headshot elements are loaded without a media file check, unlike plain images.
                Case clsGFXElement.ObjTypes.StatCrew_Headshot_Home, clsGFXElement.ObjTypes.StatCrew_Headshot_Guest
                    gbox_ImgProp.Enabled = True
                    gbox_textProp.Enabled = False

                    txtImgWidth.Text = Me.myGfxTemplate.GfxElements(iIndex).GraphicObjRectangle.Width.ToString
                    txtImgHeight.Text = Me.myGfxTemplate.GfxElements(iIndex).GraphicObjRectangle.Height.ToString
                    lblPositionDesc.Text = "Position X=" & Me.myGfxTemplate.GfxElements(iIndex).GraphicObjLocation.X.ToString & " Y=" & Me.myGfxTemplate.GfxElements(iIndex).GraphicObjLocation.Y.ToString
                Case clsGFXElement.ObjTypes.PieChart
                    gbox_ImgProp.Enabled = True
                    gbox_textProp.Enabled = False

                    txtImgWidth.Text = Me.myGfxTemplate.GfxElements(iIndex).GraphicObjRectangle.Width.ToString
                    txtImgHeight.Text = Me.myGfxTemplate.GfxElements(iIndex).GraphicObjRectangle.Height.ToString
                    lblPositionDesc.Text = "Position X=" & Me.myGfxTemplate.GfxElements(iIndex).GraphicObjLocation.X.ToString & " Y=" & Me.myGfxTemplate.GfxElements(iIndex).GraphicObjLocation.Y.ToString
                Case clsGFXElement.ObjTypes.LiveWindow, clsGFXElement.ObjTypes.BG_VideoLayer

                    ' With no media file, a placeholder PNG from the application startup folder is
                    ' written into the element's media path; both branches return without filling
                    ' the panel or redrawing.
                    If modGlobals.glob_FileExists(Me.myGfxTemplate.GfxElements(iIndex).GraphicObjMediaPath) = False Then
                        'display placeholder image on screen
                        Dim sPlaceHolderImg As String = Application.StartupPath & "\ColorBars_Camera1.png"
                        If modGlobals.glob_FileExists(sPlaceHolderImg) Then
                            Me.myGfxTemplate.GfxElements(iIndex).GraphicObjMediaPath = sPlaceHolderImg
                            Return
                        Else
                            Return
                        End If
                    Else
                        ' An existing media file gets the same size and position display as the
                        ' image types.
                        gbox_ImgProp.Enabled = True
                        gbox_textProp.Enabled = False

                        txtImgWidth.Text = Me.myGfxTemplate.GfxElements(iIndex).GraphicObjRectangle.Width.ToString
                        txtImgHeight.Text = Me.myGfxTemplate.GfxElements(iIndex).GraphicObjRectangle.Height.ToString
                        lblPositionDesc.Text = "Position X=" & Me.myGfxTemplate.GfxElements(iIndex).GraphicObjLocation.X.ToString & " Y=" & Me.myGfxTemplate.GfxElements(iIndex).GraphicObjLocation.Y.ToString
                    End If


                ' RTD elements keep the text panel enabled for font, colour and alignment, but
                ' their text is read-only, and only the first colour swatch is shown.
                Case clsGFXElement.ObjTypes.RTD1, clsGFXElement.ObjTypes.RTD2, clsGFXElement.ObjTypes.RTD3, clsGFXElement.ObjTypes.RTD4
                    gbox_ImgProp.Enabled = True
                    gbox_textProp.Enabled = True
                    Me.picTextColor2.Visible = False
                    Me.picTextColor.Refresh()
                    Me.picTextStrokeColor.Visible = False
                    Me.picTextStrokeColor.Refresh()
                    txtTextValue.Text = Me.myGfxTemplate.GfxElements(iIndex).GraphicObjText
                    txtTextValue.Enabled = False
                    txtFont.Text = Me.myGfxTemplate.GfxElements(iIndex).GraphicObjFont.FontFamilyName & "," & Me.myGfxTemplate.GfxElements(iIndex).GraphicObjFont.FontSize
                    picTextColor.BackColor = System.Drawing.Color.FromArgb(Me.myGfxTemplate.GfxElements(iIndex).GraphicObjTextColor)
                    picTextColor2.BackColor = System.Drawing.Color.FromArgb(Me.myGfxTemplate.GfxElements(iIndex).GraphicObjTextColor2)
                    picTextStrokeColor.BackColor = System.Drawing.Color.FromArgb(Me.myGfxTemplate.GfxElements(iIndex).GraphicObjTextStrokeColor)

                    cbox_TextAlign.SelectedIndex = Me.myGfxTemplate.GfxElements(iIndex).TextAlignment
                    chkDropShadow.Checked = Me.myGfxTemplate.GfxElements(iIndex).ShowDropShadow
                    chkWordWrap.Checked = Me.myGfxTemplate.GfxElements(iIndex).UseWordWrap
                    chkForceUpper.Checked = Me.myGfxTemplate.GfxElements(iIndex).ForceUpperCase
                    lblPositionDesc.Text = "Position X=" & Me.myGfxTemplate.GfxElements(iIndex).GraphicObjLocation.X.ToString & " Y=" & Me.myGfxTemplate.GfxElements(iIndex).GraphicObjLocation.Y.ToString
                    Me.chkUpdateAll.Visible = True
                    txtImgWidth.Text = Me.myGfxTemplate.GfxElements(iIndex).GraphicObjRectangle.Width.ToString
                    txtImgHeight.Text = Me.myGfxTemplate.GfxElements(iIndex).GraphicObjRectangle.Height.ToString
                ' These types get their text from the element itself, so it is displayed but
                ' cannot be typed over, while font, colours and alignment stay editable.
                Case clsGFXElement.ObjTypes.StatCrewObj, clsGFXElement.ObjTypes.WebVariable, clsGFXElement.ObjTypes.SystemDateTime, clsGFXElement.ObjTypes.StatCrewObj2
                    gbox_ImgProp.Enabled = True
                    gbox_textProp.Enabled = True
                    txtTextValue.Text = Me.myGfxTemplate.GfxElements(iIndex).GraphicObjText
                    txtTextValue.Enabled = False
                    txtFont.Text = Me.myGfxTemplate.GfxElements(iIndex).GraphicObjFont.FontFamilyName & "," & Me.myGfxTemplate.GfxElements(iIndex).GraphicObjFont.FontSize
                    picTextColor.BackColor = System.Drawing.Color.FromArgb(Me.myGfxTemplate.GfxElements(iIndex).GraphicObjTextColor)
                    picTextColor2.BackColor = System.Drawing.Color.FromArgb(Me.myGfxTemplate.GfxElements(iIndex).GraphicObjTextColor2)
                    picTextStrokeColor.BackColor = System.Drawing.Color.FromArgb(Me.myGfxTemplate.GfxElements(iIndex).GraphicObjTextStrokeColor)

                    cbox_TextAlign.SelectedIndex = Me.myGfxTemplate.GfxElements(iIndex).TextAlignment
                    chkDropShadow.Checked = Me.myGfxTemplate.GfxElements(iIndex).ShowDropShadow
                    chkWordWrap.Checked = Me.myGfxTemplate.GfxElements(iIndex).UseWordWrap
                    chkForceUpper.Checked = Me.myGfxTemplate.GfxElements(iIndex).ForceUpperCase
                    lblPositionDesc.Text = "Position X=" & Me.myGfxTemplate.GfxElements(iIndex).GraphicObjLocation.X.ToString & " Y=" & Me.myGfxTemplate.GfxElements(iIndex).GraphicObjLocation.Y.ToString
                    Me.chkUpdateAll.Visible = True
                    txtImgWidth.Text = Me.myGfxTemplate.GfxElements(iIndex).GraphicObjRectangle.Width.ToString
                    txtImgHeight.Text = Me.myGfxTemplate.GfxElements(iIndex).GraphicObjRectangle.Height.ToString
                ' The GIF options item is shown before the file check, so it stays available even
                ' when the file is missing and the method returns.
                Case clsGFXElement.ObjTypes.Animated_GIF
                    AnimatedPNGOptionsToolStripMenuItem.Visible = True
                    If modGlobals.glob_FileExists(Me.myGfxTemplate.GfxElements(iIndex).GraphicObjMediaPath) = False Then Return
                    gbox_ImgProp.Enabled = True
                    gbox_textProp.Enabled = False

                    txtImgWidth.Text = Me.myGfxTemplate.GfxElements(iIndex).GraphicObjRectangle.Width.ToString
                    txtImgHeight.Text = Me.myGfxTemplate.GfxElements(iIndex).GraphicObjRectangle.Height.ToString
                    lblPositionDesc.Text = "Position X=" & Me.myGfxTemplate.GfxElements(iIndex).GraphicObjLocation.X.ToString & " Y=" & Me.myGfxTemplate.GfxElements(iIndex).GraphicObjLocation.Y.ToString

            End Select

            ' Exactly one element, the selected one, ends with its bounding rectangle on; the loop
            ' expects every slot to hold an element.
            For i As Integer = 0 To Me.myGfxTemplate.GfxElements.Length - 1
                If i = iIndex Then
                    Me.myGfxTemplate.GfxElements(i).DrawBoundingRectangle = True
                Else
                    Me.myGfxTemplate.GfxElements(i).DrawBoundingRectangle = False
                End If
            Next

            Call ReDraw()
        End If
    End Sub

    ''' <summary>
    ''' After confirmation, removes the selected element by copying all others in order into an
    ''' array one shorter; when only one element exists the array is set to Nothing and the list
    ''' cleared.
    ''' </summary>
    Private Sub DeleteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteToolStripMenuItem.Click
        'Deletes a graphic object
        If Me.myGfxTemplate.GfxElements IsNot Nothing Then
            If Me.lstGfxObjs.SelectedIndex <> -1 Then
                ' The dialog is shown modally, then closed and disposed once its result has been
                ' read.
                Dim md As New diaMsgBox("Delete Object?", "Confirm", True, True, False, False, False, 1.0, diaMsgBox.FontSize.Font_16)
                Dim res As DialogResult = md.ShowDialog(Me)
                md.Close()
                md.Dispose()
                ' Both OK and Yes count as confirmation.
                If res = Windows.Forms.DialogResult.OK Or res = Windows.Forms.DialogResult.Yes Then
                    If Me.myGfxTemplate.GfxElements.Length >= 2 Then
                        ' The new array has one slot fewer; for 5 elements oTemp1 covers indices 0
                        ' to 3.
                        Dim oTemp1(Me.myGfxTemplate.GfxElements.Length - 2) As clsGFXElement
                        If Me.myGfxTemplate.GfxElements.Length = 1 Then
                            Me.myGfxTemplate.GfxElements(0) = Nothing
                        Else
                            Dim i As Integer
                            Dim iCounter As Integer
                            For i = 0 To Me.myGfxTemplate.GfxElements.Length - 1
                                ' Skips the selected slot and packs the rest; for 5 elements with
                                ' SelectedObjIndex 2, slots 0, 1, 3 and 4 land in 0 to 3. The
                                ' counter check keeps writes inside oTemp1.
                                If i <> SelectedObjIndex AndAlso iCounter < oTemp1.Length Then
                                    oTemp1(iCounter) = Me.myGfxTemplate.GfxElements(i)
                                    iCounter = iCounter + 1
                                End If
                            Next
                        End If

                        If oTemp1.Length > 0 Then
                            ' The shortened copy replaces the template's array.
                            ReDim Me.myGfxTemplate.GfxElements(oTemp1.Length - 1)
                            Me.myGfxTemplate.GfxElements = oTemp1
                            oTemp1 = Nothing
                        End If

                        ' The list row at the same index is removed instead of rebuilding the
                        ' whole list, which keeps list positions aligned with array positions.
                        Me.lstGfxObjs.Items.RemoveAt(SelectedObjIndex)
                        Call ReDraw()
                    Else
                        ' Deleting the last element leaves GfxElements as Nothing, which the other
                        ' handlers test for before indexing.
                        Me.myGfxTemplate.GfxElements = Nothing
                        Me.lstGfxObjs.Items.Clear()
                        Call ReDraw()
                    End If


                End If

            End If
        End If
    End Sub

    Private Sub MoveToTopToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MoveToTopToolStripMenuItem.Click
        ' Moves the selected object in the graphic object array
        ' to the top of the list
        If Me.myGfxTemplate.GfxElements IsNot Nothing Then
            ' Index 0, 1 and -1 are refused, so the first two slots never move and nothing happens
            ' without a selection.
            If SelectedObjIndex <= Me.myGfxTemplate.GfxElements.Length - 1 AndAlso SelectedObjIndex <> 0 AndAlso SelectedObjIndex <> 1 AndAlso SelectedObjIndex <> -1 Then
                ' Pinned LiveWindow and BG_VideoLayer elements cannot be moved to the top.
                If Not (Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Or Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow) Then

                    ' Builds a same-sized array: slots 0 and 1 are kept, the selected element goes
                    ' to slot 2, and the rest follow in order; e.g. six elements with index 4
                    ' selected become order 0, 1, 4, 2, 3, 5.
                    Dim oTemp1(Me.myGfxTemplate.GfxElements.Length - 1) As clsGFXElement
                    oTemp1(0) = Me.myGfxTemplate.GfxElements(0)
                    oTemp1(1) = Me.myGfxTemplate.GfxElements(1)
                    Dim oTempGfx As clsGFXElement = Me.myGfxTemplate.GfxElements(SelectedObjIndex)
                    oTemp1(2) = oTempGfx
                    Dim iCounter As Integer = 3
                    Dim iSourceIndex As Integer = 2

                    ' Walks the source from slot 2 and skips the selected element, which is
                    ' already placed, so each element appears exactly once.
                    While iSourceIndex < Me.myGfxTemplate.GfxElements.Length

                        If iSourceIndex <> SelectedObjIndex Then
                            oTemp1(iCounter) = Me.myGfxTemplate.GfxElements(iSourceIndex)
                            iCounter = iCounter + 1
                            iSourceIndex = iSourceIndex + 1
                        Else
                            iSourceIndex = iSourceIndex + 1
                        End If
                    End While

                    Me.myGfxTemplate.GfxElements = oTemp1
                    oTemp1 = Nothing
                    ' The list is rebuilt from the reordered array, then the canvas is redrawn;
                    ' the selection is not moved to the new position here.
                    Call ListGFXObjs()
                    Call ReDraw()

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Passes no index, so MoveGfxObj_UPList uses the current lstGfxObjs selection.
    ''' </summary>
    Private Sub MoveUpToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MoveUpToolStripMenuItem.Click
        'Moves the selected object up
        'in the graphic object array
        MoveGfxObj_UPList()
        Return
    End Sub
    ''' <summary>
    ''' Moves one element so it ends at destinationIndex and shifts the ones between, then relists,
    ''' redraws and selects the destination row. Out-of-range or equal indexes, or a pinned element
    ''' at either end, leave the array unchanged.
    ''' </summary>
    Private Sub MoveGfxObj_Direct(ByVal sourceIndex As Integer, ByVal destinationIndex As Integer)

        'boundary check indexes
        If Me.myGfxTemplate.GfxElements Is Nothing Then Return
        If sourceIndex < 0 Or sourceIndex >= Me.myGfxTemplate.GfxElements.Length Then Return
        If destinationIndex < 0 Or destinationIndex >= Me.myGfxTemplate.GfxElements.Length Then Return
        If sourceIndex = destinationIndex Then Return

        'can't move a webVideoLayer
        If Not Me.myGfxTemplate.GfxElements(sourceIndex) Is Nothing Then
            ' A pinned element cannot be the one moved.
            If Me.myGfxTemplate.GfxElements(sourceIndex).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Or Me.myGfxTemplate.GfxElements(sourceIndex).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Then Return
        End If

        'can't replace a webVideoLayer
        If Not Me.myGfxTemplate.GfxElements(destinationIndex) Is Nothing Then
            ' A pinned element cannot be displaced from its slot.
            If Me.myGfxTemplate.GfxElements(destinationIndex).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Or Me.myGfxTemplate.GfxElements(destinationIndex).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Then Return
        End If

        Dim oSourceGFX As clsGFXElement
        Dim oTemp1(Me.myGfxTemplate.GfxElements.Length - 1) As clsGFXElement

        oSourceGFX = Me.myGfxTemplate.GfxElements(sourceIndex)
        Dim iSourceIndex As Integer = 0

        ' Copies every other element in order and inserts the moved one when the write position
        ' reaches the destination. For example, [A,B,C,D,E] with source 3 and destination 1
        ' becomes [A,D,B,C,E].
        For i As Integer = 0 To Me.myGfxTemplate.GfxElements.Length - 1
            If i <> sourceIndex Then
                If iSourceIndex = destinationIndex Then
                    oTemp1(iSourceIndex) = oSourceGFX
                    iSourceIndex += 1
                End If
                oTemp1(iSourceIndex) = Me.myGfxTemplate.GfxElements(i)
                iSourceIndex = iSourceIndex + 1
            End If
        Next

        ' When the destination is the last slot, the loop never reaches it as a write position, so
        ' the moved element goes in afterwards: [A,B,C,D,E] with source 1 and destination 4
        ' becomes [A,C,D,E,B].
        If destinationIndex = Me.myGfxTemplate.GfxElements.Length - 1 Then
            oTemp1(destinationIndex) = oSourceGFX
        End If

        Me.myGfxTemplate.GfxElements = oTemp1

        Call ListGFXObjs()
        Me.ReDraw()

        ' After relisting, the grid row at the destination is selected and SelectedObjIndex is set
        ' to match, so a further move acts on the same element.
        If destinationIndex >= 0 AndAlso destinationIndex < Me.dgvGfxObjs.Rows.Count Then

            Me.dgvGfxObjs.Rows(destinationIndex).Selected = True
            Me.SelectedObjIndex = destinationIndex
        End If

    End Sub
    ''' <summary>
    ''' Swaps the chosen element with the one above it. iSRCIndex is an Object compared and assigned
    ''' by implicit conversion; a value below zero means the current lstGfxObjs selection is used.
    ''' </summary>
    Private Sub MoveGfxObj_UPList(Optional ByVal iSRCIndex As Object = -1)
        Dim iIndex As Integer = 0
        If iSRCIndex >= 0 Then
            iIndex = iSRCIndex
        Else
            iIndex = lstGfxObjs.SelectedIndex
        End If

        'Moves the selected object up
        'in the graphic object array
        If Me.myGfxTemplate.GfxElements IsNot Nothing Then
            ' The first row has nothing above it, and -1 means no selection, so both are refused.
            If iIndex <= Me.myGfxTemplate.GfxElements.Length - 1 AndAlso iIndex <> 0 AndAlso iIndex <> -1 Then
                If Not (Me.myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Or Me.myGfxTemplate.GfxElements(iIndex).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow) Then
                    ' oTemp1 ends up referring to the template's own array, so the two writes
                    ' below swap the neighbours in place, and the assignment back stores that same
                    ' array.
                    Dim oTemp1(Me.myGfxTemplate.GfxElements.Length) As clsGFXElement
                    oTemp1 = Me.myGfxTemplate.GfxElements
                    Dim oTempGFX1 As clsGFXElement
                    Dim oTempGFX2 As clsGFXElement

                    oTempGFX1 = Me.myGfxTemplate.GfxElements(iIndex)
                    ' The element above is checked as well, so a movable element can never swap
                    ' past a pinned one.
                    oTempGFX2 = Me.myGfxTemplate.GfxElements(iIndex - 1)

                    If oTempGFX2.GraphicObjType <> clsGFXElement.ObjTypes.LiveWindow And oTempGFX2.GraphicObjType <> clsGFXElement.ObjTypes.BG_VideoLayer Then
                        oTemp1(iIndex) = oTempGFX2
                        oTemp1(iIndex - 1) = oTempGFX1
                        Me.myGfxTemplate.GfxElements = oTemp1
                        oTemp1 = Nothing
                        ' After relisting, the selection follows the element to its new slot;
                        ' moving index 3 up swaps it with 2 and selects row 2, so repeated clicks
                        ' keep moving the same element.
                        Call ListGFXObjs()
                        Call ReDraw()
                        If iIndex > 0 Then
                            Me.lstGfxObjs.SelectedIndex = iIndex - 1
                        End If
                    End If

                End If
            End If
        End If

        Return
    End Sub

    ''' <summary>
    ''' Passes -1, the value that MoveGfxObj_UPList treats as "use the current list selection", to
    ''' the downward move.
    ''' </summary>
    Private Sub MoveDownToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MoveDownToolStripMenuItem.Click
        'Moves the selected object down
        'in the Graphic Object Array
        MoveGfxObj_DOWNList(-1)
    End Sub


End Class
