' Manages the object list of a graphics-template editor form. Right and left clicks decide which
' context-menu items show, and selection changes fill the property panel and outline the chosen
' elements. Menu handlers delete or reorder entries of myGfxTemplate.GfxElements. Every handler
' treats a list row as an array index, so rows and array positions must stay aligned: delete
' removes the same row from both, and each reorder rebuilds the list with ListGFXObjs. LiveWindow
' and BG_VideoLayer elements are held in place, and panel edits flow back through the text key-up
' and the update button, each followed by ReDraw.
Imports System.IO
Imports Newtonsoft.Json


Partial Public Class frmTemplate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets which items of myContextMenuStrip are visible from the selection count and the selected
    ''' element's type, then shows the menu. Items are found by their designer names, so those name
    ''' strings must match the menu items.
    ''' </summary>
    Private Sub lstGfxObjs_RightClick_Handler()
        Dim i As Integer = 0

        ' With two or more rows selected, only the alignment items apply. Delete, rules, move and
        ' full-screen act on one index, so they are hidden.
        If Me.lstGfxObjs.SelectedIndices.Count > 1 Then
            'TRYING TO SELECT MULTIPLE OBJECTS WITH RIGHT_MOUSE
            myContextMenuStrip.Items("DeleteToolStripMenuItem").Visible = False
            myContextMenuStrip.Items("AnimatedPNGOptionsToolStripMenuItem").Visible = False
            myContextMenuStrip.Items("EditRulesToolStripMenuItem").Visible = False
            myContextMenuStrip.Items("MoveToTopToolStripMenuItem").Visible = False
            myContextMenuStrip.Items("MoveUpToolStripMenuItem").Visible = False
            myContextMenuStrip.Items("MoveDownToolStripMenuItem").Visible = False


            myContextMenuStrip.Items("ResizeFullScreenToolStripMenuItem").Visible = False

            'SHOW ALIGNMENT MENU
            myContextMenuStrip.Items("AlignLeftEdgesToolStripMenuItem").Visible = True
            myContextMenuStrip.Items("AlignTopEdgesToolStripMenuItem").Visible = True
            myContextMenuStrip.Items("AlignCentersToolStripMenuItem").Visible = True
            ' Distribute needs at least three selected rows. For example, two selected rows show
            ' the three align items but leave distribute hidden.
            If Me.lstGfxObjs.SelectedIndices.Count >= 3 Then myContextMenuStrip.Items("DistributeVerticallyToolStripMenuItem").Visible = True Else myContextMenuStrip.Items("DistributeVerticallyToolStripMenuItem").Visible = False


            Me.lstGfxObjs.ContextMenuStrip = Me.myContextMenuStrip
            Me.lstGfxObjs.ContextMenuStrip.Show()

            ' Leaving here keeps the single-object defaults below from overwriting the
            ' multi-select menu.
            Exit Sub
        Else
            'SINGLE OBJECT SELECTED

            myContextMenuStrip.Items("DeleteToolStripMenuItem").Visible = True
            myContextMenuStrip.Items("EditRulesToolStripMenuItem").Visible = True
            myContextMenuStrip.Items("MoveToTopToolStripMenuItem").Visible = True
            myContextMenuStrip.Items("MoveUpToolStripMenuItem").Visible = True
            myContextMenuStrip.Items("MoveDownToolStripMenuItem").Visible = True

            myContextMenuStrip.Items("ResizeFullScreenToolStripMenuItem").Visible = False

            myContextMenuStrip.Items("AlignLeftEdgesToolStripMenuItem").Visible = False
            myContextMenuStrip.Items("AlignTopEdgesToolStripMenuItem").Visible = False
            myContextMenuStrip.Items("AlignCentersToolStripMenuItem").Visible = False
            myContextMenuStrip.Items("DistributeVerticallyToolStripMenuItem").Visible = False

            myContextMenuStrip.Items("AnimatedPNGOptionsToolStripMenuItem").Visible = False

            i = Me.lstGfxObjs.SelectedIndex
            ' Guards against no selection, a missing template, a row past the array end or an
            ' empty slot. In any of those cases the menu opens with the defaults set above.
            If i >= 0 AndAlso Me.myGfxTemplate IsNot Nothing AndAlso Me.myGfxTemplate.GfxElements IsNot Nothing AndAlso Me.myGfxTemplate.GfxElements.Length > i AndAlso Me.myGfxTemplate.GfxElements(i) IsNot Nothing Then
                If Me.myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF Then
                    myContextMenuStrip.Items("AnimatedPNGOptionsToolStripMenuItem").Visible = True 'SHOW ANIMATED PNG OPTIONS MENU
                End If

                ' The type checks stack. A LiveWindow passes this test and the full-screen test
                ' below, so it ends with delete, rules and move hidden but full-screen shown.
                If Me.myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Or Me.myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Then
                    'DONT ALLOW DELETION OF OR RULES EDIT of LIVEWINDOW OR BG-VIDEO
                    myContextMenuStrip.Items("DeleteToolStripMenuItem").Visible = False
                    myContextMenuStrip.Items("EditRulesToolStripMenuItem").Visible = False
                    myContextMenuStrip.Items("MoveToTopToolStripMenuItem").Visible = False
                    myContextMenuStrip.Items("MoveUpToolStripMenuItem").Visible = False
                    myContextMenuStrip.Items("MoveDownToolStripMenuItem").Visible = False
                End If

                ' Full-screen resize is offered only for image-like and video types. Text, data
                ' and pie-chart elements keep it hidden.
                If Me.myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Or Me.myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer _
                    Or Me.myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF _
                    Or Me.myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.DynamicImg Or Me.myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.ImageObj Or Me.myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.PNG_Sequence _
                    Or Me.myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.StatCrew_Headshot_Guest Or Me.myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.StatCrew_Headshot_Home Then
                    'SHOW SET AUTO FULL SCREEN
                    myContextMenuStrip.Items("ResizeFullScreenToolStripMenuItem").Visible = True
                End If

            End If

            Me.lstGfxObjs.ContextMenuStrip = Me.myContextMenuStrip
            Me.lstGfxObjs.ContextMenuStrip.Show()

        End If


    End Sub
    ''' <summary>
    ''' Left-click stores the list index in the form field SelectedObjIndex. The move-to-top
    ''' handler reads that field, not the list, so it must be set before that menu item is used.
    ''' The delete handler sets the field from the list selection itself.
    ''' </summary>
    Private Sub lstGfxObjs_LeftClick_Handler()

        ' An empty list has nothing to act on, so the else branch hides delete and both move
        ' items.
        If lstGfxObjs.Items.Count > 0 Then
            Me.SelectedObjIndex = lstGfxObjs.SelectedIndex

            ' With no selection the field stays -1, which makes the move-to-top handler do
            ' nothing.
            If Me.SelectedObjIndex < 0 Then Exit Sub


            If Not (Me.myGfxTemplate.GfxElements(Me.SelectedObjIndex) Is Nothing) Then
                If myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Or myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Then
                    'ARE ANY IMAGES OF TYPE LIVEWINDOW or BG_VIDEO???

                    Dim iDispIndex As Integer = 0
                    ' Settings of the display named by sTargetDisplay decide whether a LiveWindow
                    ' or BG_VideoLayer may stay selected at all.
                    iDispIndex = glob_GetDisplayIndexFromName(sTargetDisplay)

                    ' If the display index is negative or past the Displays array, these checks
                    ' are skipped. The element then stays selected with its menu items hidden
                    ' below.
                    If Displays IsNot Nothing And iDispIndex >= 0 AndAlso Displays.Length > iDispIndex Then

                        ' A LiveWindow is deselected when the display has no live capture, and a
                        ' BG_VideoLayer is deselected when the display disallows background
                        ' resize. Each case exits before the menu code below runs.
                        If Me.myGfxTemplate.GfxElements(Me.SelectedObjIndex).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Then
                            If Displays(iDispIndex).bLiveCapture = False Then
                                Me.lstGfxObjs.SelectedIndex = -1
                                Me.lstGfxObjs.Refresh()
                                Exit Sub
                            End If
                        ElseIf Me.myGfxTemplate.GfxElements(Me.SelectedObjIndex).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Then
                            'SHOULD ONLY BE ONE BG-VIDEO

                            If Displays(iDispIndex).bAllowBGResize = False Then
                                Me.lstGfxObjs.SelectedIndex = -1
                                Me.lstGfxObjs.Refresh()
                                Exit Sub

                            End If

                        End If
                    End If


                    ' Both protected types reach this point when they stay selected. The exit
                    ' skips the lines below that would show delete and move again.
                    EditRulesToolStripMenuItem.Visible = False
                    MoveDownToolStripMenuItem.Visible = False
                    MoveUpToolStripMenuItem.Visible = False
                    MoveToTopToolStripMenuItem.Visible = False
                    DeleteToolStripMenuItem.Visible = False


                    Exit Sub 'DONT ALLOW MANIPULATION OF LIVEWINDOW

                Else
                    'SHOW EDIT RULES MENU
                    EditRulesToolStripMenuItem.Visible = True
                End If
            End If

            ' With a single object there is no neighbour to swap with, so only delete remains.
            If lstGfxObjs.Items.Count = 1 Then
                'HIDE THE MOVE ONE AWAY MENU ITEMS, NO NEED TO MOVE ANYWHERE
                MoveDownToolStripMenuItem.Visible = False
                MoveUpToolStripMenuItem.Visible = False
                DeleteToolStripMenuItem.Visible = True 'when 1, always show delete
                Exit Sub

            End If

            ' Two or more objects show delete and both moves. The move routines themselves still
            ' refuse at the ends of the array.
            DeleteToolStripMenuItem.Visible = True
            MoveDownToolStripMenuItem.Visible = True
            MoveUpToolStripMenuItem.Visible = True

        Else
            'NO ITEMS, so no good to do anything
            DeleteToolStripMenuItem.Visible = False
            MoveDownToolStripMenuItem.Visible = False
            MoveUpToolStripMenuItem.Visible = False

        End If


    End Sub
    ''' <summary>
    ''' Runs on every selection change. Two or more rows disable text editing and the update button
    ''' and outline all selected objects. Otherwise the update button is re-enabled and the
    ''' single-object path fills the panel.
    ''' </summary>
    Private Sub lstGfxObjs_SelectedIndexChanged_MultiSelectVersion(sender As System.Object, e As System.EventArgs) Handles lstGfxObjs.SelectedIndexChanged


        If lstGfxObjs.SelectedIndices.Count > 1 Then

            'TRYING TO SELECT MULTIPLE OBJECTS
            'Do not allow propertu editing of multiple objects.
            Me.txtTextValue.Enabled = False
            Me.btnUpdateGfxObj.Enabled = False
            Dim i As Integer = 0

            If Me.myGfxTemplate IsNot Nothing Then
                If Me.myGfxTemplate.GfxElements IsNot Nothing Then

                    ' Clears every outline first, so rows deselected since the last change lose
                    ' their rectangle before the selected ones are marked.
                    For i = 0 To Me.myGfxTemplate.GfxElements.Length - 1
                        If Me.myGfxTemplate.GfxElements(i) IsNot Nothing Then
                            Me.myGfxTemplate.GfxElements(i).DrawBoundingRectangle = False
                        End If
                    Next
                End If
            End If

            For i = 0 To Me.lstGfxObjs.SelectedIndices.Count - 1
                If Me.myGfxTemplate IsNot Nothing AndAlso Me.myGfxTemplate.GfxElements IsNot Nothing Then
                    ' SelectedIndices holds list rows that are used directly as array indices,
                    ' which depends on list order matching GfxElements order.
                    If Me.myGfxTemplate.GfxElements(Me.lstGfxObjs.SelectedIndices(i)) IsNot Nothing Then
                        Me.myGfxTemplate.GfxElements(Me.lstGfxObjs.SelectedIndices(i)).DrawBoundingRectangle = True
                    End If
                End If
            Next

            ReDraw()

            Exit Sub
        End If

        Me.btnUpdateGfxObj.Enabled = True
        lstGfxObjs_SelectedIndexChanged()

    End Sub
    ''' <summary>
    ''' The local SelectedObjIndex hides the form field of the same name, so this path never changes
    ''' the value the move-to-top handler reads.
    ''' </summary>
    Private Sub lstGfxObjs_SelectedIndexChanged()
        Dim SelectedObjIndex As Integer = 0
        Dim iX As Integer = 0


        ' Size fields and aspect are reset first. A type with no case below, or a case that exits
        ' early, leaves them blank.
        Me.txtImgHeight.Text = ""
        Me.txtImgWidth.Text = ""

        Me.cbox_Aspect.Text = "Independent"

        If Me.lstGfxObjs.SelectedIndex <> -1 Then


            SelectedObjIndex = Me.lstGfxObjs.SelectedIndex

            If SelectedObjIndex < 0 Then SelectedObjIndex = 0 : Exit Sub 'DEFAULT TO ZERO IF -1

            'HIDE MULTIOBJ AFFECT OPTION
            chkUpdateAll.Visible = False
            chkUpdateAll.Checked = False

            txtObjName.Text = Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjName

            'HIDE MULTIOBJ AFFECT OPTION
            AnimatedPNGOptionsToolStripMenuItem.Visible = False

            ' Each case enables the property groups and copies that type's stored values into the
            ' panel controls. Text-like cases also offer chkUpdateAll.
            Select Case Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjType

                Case Is = clsGFXElement.ObjTypes.TextObj 'IS TEXT OBJ
                    Me.gbox_ImgProp.Enabled = True
                    Me.gbox_textProp.Enabled = True

                    Me.txtTextValue.Text = Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjText
                    Me.txtTextValue.Enabled = True

                    Me.txtFont.Text = Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjFont.FontFamilyName & "," & Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjFont.FontSize

                    Me.picTextColor.BackColor = System.Drawing.Color.FromArgb(Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjTextColor)
                    Me.picTextColor2.BackColor = System.Drawing.Color.FromArgb(Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjTextColor2)

                    Me.picTextStrokeColor.BackColor = System.Drawing.Color.FromArgb(Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjTextStrokeColor)
                    Me.cbox_TextAlign.SelectedIndex = Me.myGfxTemplate.GfxElements(SelectedObjIndex).TextAlignment

                    chkDropShadow.Checked = Me.myGfxTemplate.GfxElements(SelectedObjIndex).ShowDropShadow

                    chkWordWrap.Checked = Me.myGfxTemplate.GfxElements(SelectedObjIndex).UseWordWrap

                    chkForceUpper.Checked = Me.myGfxTemplate.GfxElements(SelectedObjIndex).ForceUpperCase

                    Me.lblPositionDesc.Text = "Position X=" & Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X.ToString & " Y=" & Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y.ToString

                    chkUpdateAll.Visible = True

                    Me.txtImgWidth.Text = Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width.ToString
                    Me.txtImgHeight.Text = Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height.ToString


                ' A missing media file exits before the groups are enabled. It also skips the
                ' outline loop and ReDraw at the end.
                Case Is = clsGFXElement.ObjTypes.ImageObj 'IS IMAGE OBJ

                    'CHECK THAT THE MEDIA FILE EXISTS
                    If System.IO.File.Exists(Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjMediaPath) = False Then Exit Sub

                    Me.gbox_ImgProp.Enabled = True
                    Me.gbox_textProp.Enabled = False

                    Me.txtImgWidth.Text = Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width.ToString
                    Me.txtImgHeight.Text = Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height.ToString
                    Me.lblPositionDesc.Text = "Position X=" & Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X.ToString & " Y=" & Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y.ToString

                Case Is = clsGFXElement.ObjTypes.StatCrew_Headshot_Home, clsGFXElement.ObjTypes.StatCrew_Headshot_Guest
                    Me.gbox_ImgProp.Enabled = True
                    Me.gbox_textProp.Enabled = False

                    Me.txtImgWidth.Text = Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width.ToString
                    Me.txtImgHeight.Text = Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height.ToString
                    Me.lblPositionDesc.Text = "Position X=" & Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X.ToString & " Y=" & Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y.ToString

                Case Is = clsGFXElement.ObjTypes.PieChart 'Is PIE OBJ
                    Me.gbox_ImgProp.Enabled = True
                    Me.gbox_textProp.Enabled = False

                    Me.txtImgWidth.Text = Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width.ToString
                    Me.txtImgHeight.Text = Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height.ToString
                    Me.lblPositionDesc.Text = "Position X=" & Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X.ToString & " Y=" & Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y.ToString

                Case Is = clsGFXElement.ObjTypes.LiveWindow, clsGFXElement.ObjTypes.BG_VideoLayer
                    'CHECK THAT THE MEDIA FILE EXISTS
                    If System.IO.File.Exists(Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjMediaPath) = False Then
                        ' Missing media for a LiveWindow or background layer is replaced by
                        ' ColorBars_Camera1.png from the startup folder when that file exists.
                        ' Either way the handler exits without filling the panel or redrawing.
                        Dim sPath As String = Application.StartupPath & "\ColorBars_Camera1.png"
                        If System.IO.File.Exists(sPath) = False Then Exit Sub
                        'ELSE DEFAULT TO THE VIP COLOR TEST IMG
                        Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjMediaPath = sPath
                        Exit Sub
                    End If
                    Me.gbox_ImgProp.Enabled = True
                    Me.gbox_textProp.Enabled = False

                    Me.txtImgWidth.Text = Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width.ToString
                    Me.txtImgHeight.Text = Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height.ToString
                    Me.lblPositionDesc.Text = "Position X=" & Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X.ToString & " Y=" & Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y.ToString


                ' Data-bound text types show their current text read-only because txtTextValue is
                ' disabled. The key-up handler likewise writes text only for TextObj.
                Case Is = clsGFXElement.ObjTypes.StatCrewObj, clsGFXElement.ObjTypes.RTD1, clsGFXElement.ObjTypes.WebVariable, clsGFXElement.ObjTypes.SystemDateTime, clsGFXElement.ObjTypes.StatCrewObj2, clsGFXElement.ObjTypes.RTD2 'IS TEXT OBJ
                    Me.gbox_ImgProp.Enabled = True
                    Me.gbox_textProp.Enabled = True

                    Me.txtTextValue.Text = Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjText
                    Me.txtTextValue.Enabled = False

                    Me.txtFont.Text = Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjFont.FontFamilyName & "," & Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjFont.FontSize

                    Me.picTextColor.BackColor = System.Drawing.Color.FromArgb(Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjTextColor)
                    Me.picTextColor2.BackColor = System.Drawing.Color.FromArgb(Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjTextColor2)
                    Me.picTextStrokeColor.BackColor = System.Drawing.Color.FromArgb(Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjTextStrokeColor)

                    Me.cbox_TextAlign.SelectedIndex = Me.myGfxTemplate.GfxElements(SelectedObjIndex).TextAlignment

                    chkDropShadow.Checked = Me.myGfxTemplate.GfxElements(SelectedObjIndex).ShowDropShadow
                    chkWordWrap.Checked = Me.myGfxTemplate.GfxElements(SelectedObjIndex).UseWordWrap
                    chkForceUpper.Checked = Me.myGfxTemplate.GfxElements(SelectedObjIndex).ForceUpperCase

                    Me.lblPositionDesc.Text = "Position X=" & Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X.ToString & " Y=" & Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y.ToString
                    chkUpdateAll.Visible = True

                    Me.txtImgWidth.Text = Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width.ToString
                    Me.txtImgHeight.Text = Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height.ToString

                ' The animation options item is shown before the file check, so it stays visible
                ' even when the media file is missing.
                Case Is = clsGFXElement.ObjTypes.Animated_GIF
                    AnimatedPNGOptionsToolStripMenuItem.Visible = True

                    'CHECK THAT THE MEDIA FILE EXISTS
                    If System.IO.File.Exists(Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjMediaPath) = False Then Exit Sub

                    Me.gbox_ImgProp.Enabled = True
                    Me.gbox_textProp.Enabled = False

                    Me.txtImgWidth.Text = Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Width.ToString
                    Me.txtImgHeight.Text = Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjRectangle.Height.ToString
                    Me.lblPositionDesc.Text = "Position X=" & Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.X.ToString & " Y=" & Me.myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjLocation.Y.ToString

            End Select

            ' Only the selected element gets a bounding rectangle. This loop reads every slot
            ' without a Nothing check, so GfxElements must hold no empty entries here.
            For iX = 0 To Me.myGfxTemplate.GfxElements.Length - 1

                If iX = SelectedObjIndex Then
                    Me.myGfxTemplate.GfxElements(iX).DrawBoundingRectangle = True

                Else
                    Me.myGfxTemplate.GfxElements(iX).DrawBoundingRectangle = False

                End If

            Next

            ReDraw()

        End If

    End Sub
    ''' <summary>
    ''' Asks for confirmation first and accepts OK or Yes. It then builds an array one shorter that
    ''' skips SelectedObjIndex, the form field, set here from the list selection. Removing the same row from the
    ''' list keeps list rows and array indices aligned. When the last object goes, GfxElements
    ''' becomes Nothing rather than an empty array, and other handlers test for Nothing.
    ''' </summary>
    Private Sub DeleteToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        'DELETE OBJECT
        Dim diaResult As DialogResult
        Dim sSRC_GfxArray() As clsGFXElement
        Dim i As Integer
        Dim i2 As Integer


        ' Runs only with a template array and a selected row. The field is taken from the list
        ' here, so a stale left-click value is never used.
        If myGfxTemplate.GfxElements IsNot Nothing AndAlso Me.lstGfxObjs.SelectedIndex <> -1 Then
            Me.SelectedObjIndex = Me.lstGfxObjs.SelectedIndex

            'CONFIRM
            Dim MyMessageBox As New diaMsgBox("Delete Object?", "Confirm", True, True, False, False, False, 1, diaMsgBox.FontSize.Font_16)
            diaResult = MyMessageBox.ShowDialog(Me)
            MyMessageBox.Close()
            MyMessageBox.Dispose()
            ' Any result other than OK or Yes leaves the array and the list untouched.
            If diaResult = Windows.Forms.DialogResult.OK Or diaResult = Windows.Forms.DialogResult.Yes Then
                'continue

                If myGfxTemplate.GfxElements.Length >= 2 Then
                    'DimMore than 1
                    ReDim sSRC_GfxArray(0 To myGfxTemplate.GfxElements.Length - 2)

                    If myGfxTemplate.GfxElements.Length = 1 Then myGfxTemplate.GfxElements(0) = Nothing

                    'IGNORE AND CLEAR THE SELECTED OBJ, SKIP OVER IT
                    For i = 0 To myGfxTemplate.GfxElements.Length - 1
                        ' i2 counts only the copied elements. For example, five elements with
                        ' index 2 selected copy e0, e1, e3 and e4 into slots 0 to 3.
                        If i <> SelectedObjIndex Then
                            If i2 < sSRC_GfxArray.Length Then
                                sSRC_GfxArray(i2) = myGfxTemplate.GfxElements(i) 'load all obj to array
                                i2 += 1
                            End If

                        End If
                    Next

                    If sSRC_GfxArray.Length > 0 Then
                        'FINALLY COPY into MAINARRAY obj
                        ReDim myGfxTemplate.GfxElements(sSRC_GfxArray.Length - 1)

                        myGfxTemplate.GfxElements = sSRC_GfxArray 'reset with less
                        sSRC_GfxArray = Nothing 'CLEAR!
                    End If

                    ' The row is removed at the same index as the dropped element, which keeps
                    ' list and array aligned without rebuilding the list.
                    lstGfxObjs.Items.RemoveAt(SelectedObjIndex)
                    Call ReDraw()
                    Exit Sub
                Else
                    'Only 1 OBJECT
                    myGfxTemplate.GfxElements = Nothing 'DELETE!
                    ' Deleting the last object empties both the array and the list.
                    lstGfxObjs.Items.Clear()
                    Call ReDraw()
                    Exit Sub

                End If


            End If
        End If
    End Sub
    ''' <summary>
    ''' Here "top" is index 2: the first two slots keep their elements. Nothing happens when
    ''' nothing is selected, when index 0 or 1 is selected, when the index is past the array end,
    ''' or for LiveWindow and BG_VideoLayer.
    ''' </summary>
    Private Sub MoveToTopToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles MoveToTopToolStripMenuItem.Click
        Dim NewArray() As clsGFXElement
        Dim iCur As Integer = 0
        Dim i As Integer = 0

        If myGfxTemplate.GfxElements Is Nothing Then
            Exit Sub 'DONT DO ANYTHING
        End If

        ' These guards also catch a stale field value, for example after a delete has shortened
        ' the array.
        If Me.SelectedObjIndex > myGfxTemplate.GfxElements.Length - 1 Then
            Exit Sub 'DONT DO ANYTHING
        End If

        If Me.SelectedObjIndex = 0 Then
            Exit Sub 'DONT DO ANYTHING
        End If

        If Me.SelectedObjIndex = 1 Then
            Exit Sub 'DONT DO ANYTHING, the first two slots keep their elements
        End If

        If Me.SelectedObjIndex = -1 Then
            Exit Sub 'DONT DO ANYTHING
        End If


        ' Protected layers are never moved, even though their index passes the checks above.
        If myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Or myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Then
            Exit Sub
        End If


        'LISTVIEW IS ALWAYS 0-> UP ,  ZORDER IS RESERVED, which is reverse order 0-> down

        ReDim NewArray(myGfxTemplate.GfxElements.Length - 1)

        'INSERT IN REVERSE, so the 0 Zorder becomes top numeric index
        'objects before the changed object
        NewArray(0) = myGfxTemplate.GfxElements(0)
        ' Slots 0 and 1 are copied unchanged, so index 2 is the highest place reachable.
        NewArray(1) = myGfxTemplate.GfxElements(1)

        Dim lObj As clsGFXElement = myGfxTemplate.GfxElements(SelectedObjIndex)
        ' For example, five elements with index 3 selected give NewArray = e0, e1, e3, e2, e4.
        NewArray(2) = lObj 'do this first, it goes ontop


        'objects after the changed object
        iCur = 3
        i = 2
        ' The walk from index 2 fills slots 3 onward and skips the selected element. Each element
        ' between slot 2 and the old position shifts down one place, and the ones after it keep
        ' their slots.
        Do While i < myGfxTemplate.GfxElements.Length
            If i <> SelectedObjIndex Then
                NewArray(iCur) = myGfxTemplate.GfxElements(i)
                iCur += 1
                i += 1
            Else
                i += 1 'skip
            End If
        Loop

        myGfxTemplate.GfxElements = NewArray
        NewArray = Nothing 'Clear

        ' The list is rebuilt from the new order so that rows match array positions again.
        Call Me.ListGFXObjs() 'don't clear array but reset list
        ReDraw()

    End Sub
    Private Sub MoveUpToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles MoveUpToolStripMenuItem.Click
        Call MoveGfxObj_UPList()

    End Sub
    ''' <summary>
    ''' Swaps an element with the one at the index before it. A non-negative iSRCIndex chooses the
    ''' element, and the default -1 uses the list selection. The parameter is declared Object, so
    ''' the comparisons and assignment are resolved at run time.
    ''' </summary>
    Private Sub MoveGfxObj_UPList(Optional iSRCIndex As Object = -1)
        'PROBLEM// We are not calculating ZORDER CORRECT. 
        'ONLY HOLDS WELL WHEN THERE ARE NO GROUPS>>> ALWAY SHIFT BY 1 PLACE
        'must find from the Zorder the Layernum first, then we know how to shift BY what value.
        Dim myItem As Integer = 0
        Dim NewArray() As clsGFXElement
        Dim i As Integer = 0

        If iSRCIndex >= 0 Then
            myItem = iSRCIndex
        Else
            myItem = lstGfxObjs.SelectedIndex
        End If

        If myGfxTemplate.GfxElements Is Nothing Then
            Exit Sub 'DONT DO ANYTHING
        End If

        ' An index past the end, index 0 with nothing before it, or -1 with no selection all leave
        ' the array unchanged.
        If myItem > myGfxTemplate.GfxElements.Length - 1 Then
            Exit Sub 'DONT DO ANYTHING
        End If


        If myItem = 0 Then
            Exit Sub 'DONT DO ANYTHING
        End If


        If myItem = -1 Then
            Exit Sub 'DONT DO ANYTHING
        End If

        If myGfxTemplate.GfxElements(myItem).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Or myGfxTemplate.GfxElements(myItem).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Then
            Exit Sub 'DONT DO ANYTHING if LiveWindow or BGVideo
        End If


        'handle variables that may already exist
        ReDim NewArray(myGfxTemplate.GfxElements.Length)
        ' Assigning an array copies only the reference, so NewArray then is GfxElements itself.
        ' The swap below therefore writes directly into the template's array.
        NewArray = myGfxTemplate.GfxElements

        'copy off current
        Dim tmpDest As clsGFXElement = myGfxTemplate.GfxElements(myItem)
        'copy off one up in sequence (7-> 6)
        Dim tmpSRC As clsGFXElement

        'COPY down one step IF OVERALL ZORDER > objzorder, and obj is not LIVEWIND or BG_VID
        tmpSRC = myGfxTemplate.GfxElements(myItem - 1)
        ' A protected neighbour blocks the swap, so no element can pass over it. For example, in
        ' BG, A, B, moving A at index 1 does nothing, while moving B gives BG, B, A.
        If tmpSRC.GraphicObjType <> clsGFXElement.ObjTypes.LiveWindow And tmpSRC.GraphicObjType <> clsGFXElement.ObjTypes.BG_VideoLayer Then

            NewArray(myItem) = tmpSRC
            NewArray(myItem - 1) = tmpDest

            'copy back
            myGfxTemplate.GfxElements = NewArray
            NewArray = Nothing 'CLEAR

            Call Me.ListGFXObjs() 'don't clear array but reset list
            ReDraw()

            'reselect updated obj pos
            If myItem > 0 Then
                ' Setting SelectedIndex raises SelectedIndexChanged, so the moved object is
                ' selected and outlined at its new row.
                lstGfxObjs.SelectedIndex = myItem - 1
            End If

            Exit Sub

        End If

    End Sub
    Private Sub MoveDownToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles MoveDownToolStripMenuItem.Click
        Call MoveGfxObj_DOWNList()


    End Sub
    ''' <summary>
    ''' Mirrors the move-up routine, but swaps with the element at index + 1. It takes the same
    ''' iSRCIndex and list-selection rules.
    ''' </summary>
    Private Sub MoveGfxObj_DOWNList(Optional iSRCIndex As Object = -1)
        'PROBLEM// We are not calculating ZORDER CORRECT. 
        'ONLY HOLDS WELL WHEN THERE ARE NO GROUPS>>> ALWAY SHIFT BY 1 PLACE
        'must find from the Zorder the Layernum first, then we know how to shift BY what value.
        Dim myItem As Integer = 0
        Dim NewArray() As clsGFXElement
        Dim i As Integer = 0

        If iSRCIndex >= 0 Then
            myItem = iSRCIndex
        Else
            myItem = lstGfxObjs.SelectedIndex
        End If

        If myGfxTemplate.GfxElements Is Nothing Then
            Exit Sub 'DONT DO ANYTHING
        End If


        If myItem = -1 Then
            Exit Sub 'DONT DO ANYTHING
        End If

        ' The last index has no following element to swap with, so it exits.
        If myItem = myGfxTemplate.GfxElements.Length - 1 Then
            Exit Sub 'DONT DO ANYTHING, ALREADY HIGHEST
        End If

        If myGfxTemplate.GfxElements(myItem).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Or myGfxTemplate.GfxElements(myItem).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Then
            Exit Sub 'DONT DO ANYTHING
        End If


        'handle variables that may already exist
        ReDim NewArray(myGfxTemplate.GfxElements.Length)
        NewArray = myGfxTemplate.GfxElements

        Dim tmpSRC As clsGFXElement
        'copy off current
        Dim tmpDest As clsGFXElement = myGfxTemplate.GfxElements(myItem)


        If tmpDest.GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Or tmpDest.GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Then
            Exit Sub 'DONT DO ANYTHING
        End If

        'copy off one down in sequence (6-> 7)
        tmpSRC = myGfxTemplate.GfxElements(myItem + 1)
        ' For example, in A, B, LiveWindow, moving B at index 1 does nothing, while moving A gives
        ' B, A, LiveWindow.
        If tmpSRC.GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Or tmpSRC.GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Then
            Exit Sub 'DONT DO ANYTHING
        End If

        NewArray(myItem) = tmpSRC
        NewArray(myItem + 1) = tmpDest

        'copy back
        myGfxTemplate.GfxElements = NewArray
        NewArray = Nothing 'CLEAR

        Call Me.ListGFXObjs() 'don't clear array but reset list
        ReDraw()

        'reselect updated obj pos
        If myItem < lstGfxObjs.Items.Count - 1 Then
            ' Reselecting raises SelectedIndexChanged, which outlines the moved object one row
            ' further down.
            lstGfxObjs.SelectedIndex = myItem + 1
        End If

    End Sub


    ''' <summary>
    ''' Gives a live preview by copying the text box into the element on each key release and
    ''' redrawing. This applies only to TextObj. The bounds checks turn a stale or missing selection
    ''' into a no-op.
    ''' </summary>
    Private Sub txtTextValue_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles txtTextValue.KeyUp
        Dim iSeleIndex As Integer = 0

        iSeleIndex = lstGfxObjs.SelectedIndex
        If iSeleIndex >= 0 Then

            If Me.myGfxTemplate IsNot Nothing AndAlso Me.myGfxTemplate.GfxElements IsNot Nothing AndAlso Me.myGfxTemplate.GfxElements.Length > iSeleIndex Then
                If Me.myGfxTemplate.GfxElements(iSeleIndex) IsNot Nothing Then
                    If Me.myGfxTemplate.GfxElements(iSeleIndex).GraphicObjType = clsGFXElement.ObjTypes.TextObj Then
                        Me.myGfxTemplate.GfxElements(iSeleIndex).GraphicObjText = txtTextValue.Text
                        ReDraw()
                    End If
                End If

            End If
        End If

    End Sub
    ''' <summary>
    ''' Works in two modes. With chkUpdateAll ticked, the panel's styling and the last chosen font
    ''' go to every text-like element, but the text itself does not. Otherwise only the selected
    ''' element receives its text and styling.
    ''' </summary>
    Private Sub btnUpdateGfxObj_Click(sender As System.Object, e As System.EventArgs) Handles btnUpdateGfxObj.Click
        'Update the textbox text and desc text back to the Obj in MEMORY

        Dim iSeleIndex As Integer = 0
        Dim fndIndex As Integer = 0
        Dim i As Integer = 0


        iSeleIndex = Me.lstGfxObjs.SelectedIndex


        If iSeleIndex >= 0 Then

            'UPDATE OBJECT'S PROPERTIES BACK TO GFX OBJECT ARRAY
            If Me.chkUpdateAll.Checked = True Then
                ' The checkbox is cleared before applying, so the next click updates a single
                ' object unless it is ticked again.
                Me.chkUpdateAll.Checked = False

                For i = 0 To Me.myGfxTemplate.GfxElements.Length - 1
                    ' Matches the seven text-like types. Image, video, GIF, headshot and pie
                    ' elements are skipped.
                    If Me.myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj Or Me.myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.TextObj Or Me.myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.WebVariable Or Me.myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.RTD1 Or Me.myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.RTD2 Or Me.myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.StatCrewObj2 Or Me.myGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.SystemDateTime Then
                        'MatchED OBJECT TYPES

                        Me.myGfxTemplate.GfxElements(i).GraphicObjTextColor = picTextColor.BackColor.ToArgb
                        Me.myGfxTemplate.GfxElements(i).GraphicObjTextColor2 = picTextColor2.BackColor.ToArgb
                        Me.myGfxTemplate.GfxElements(i).GraphicObjTextStrokeColor = picTextStrokeColor.BackColor.ToArgb
                        Me.myGfxTemplate.GfxElements(i).ShowDropShadow = Me.chkDropShadow.Checked
                        ' Anti-aliasing is always switched on, since the panel has no control for
                        ' it.
                        Me.myGfxTemplate.GfxElements(i).ShowAntiAlias = True
                        Me.myGfxTemplate.GfxElements(i).UseWordWrap = Me.chkWordWrap.Checked
                        Me.myGfxTemplate.GfxElements(i).ForceUpperCase = Me.chkForceUpper.Checked

                        ' Only alignment indexes 0 to 2 are stored. For example, -1 with no choice
                        ' leaves the element's current alignment.
                        If Me.cbox_TextAlign.SelectedIndex > -1 And Me.cbox_TextAlign.SelectedIndex <= 2 Then
                            'USED TO BE 0-3
                            Me.myGfxTemplate.GfxElements(i).TextAlignment = Me.cbox_TextAlign.SelectedIndex
                        End If


                        ' The font comes from modGlobals.fLastSelectedFont, not from txtFont. A
                        ' new clsFont is made for each element, and the single-object branch never
                        ' changes the font.
                        Dim myFont As New clsGFXElement.clsFont
                        myFont.FontFamilyName = modGlobals.fLastSelectedFont.FontFamily.Name.ToString
                        myFont.FontSize = modGlobals.fLastSelectedFont.Size
                        myFont.FontStyle = modGlobals.fLastSelectedFont.Style
                        Me.myGfxTemplate.GfxElements(i).GraphicObjFont = myFont


                    End If
                Next


            Else

                'UPDATE BACK TO SINGLE OBJECT IN ARRAY
                Select Case Me.myGfxTemplate.GfxElements(iSeleIndex).GraphicObjType
                    ' Other element types have no case here, so the click only triggers ReDraw for
                    ' them.
                    Case clsGFXElement.ObjTypes.TextObj, clsGFXElement.ObjTypes.StatCrewObj, clsGFXElement.ObjTypes.RTD1, clsGFXElement.ObjTypes.WebVariable, clsGFXElement.ObjTypes.SystemDateTime, clsGFXElement.ObjTypes.StatCrewObj2, clsGFXElement.ObjTypes.RTD2
                        Me.myGfxTemplate.GfxElements(iSeleIndex).GraphicObjText = txtTextValue.Text

                        Me.myGfxTemplate.GfxElements(iSeleIndex).GraphicObjTextColor = picTextColor.BackColor.ToArgb
                        Me.myGfxTemplate.GfxElements(iSeleIndex).GraphicObjTextColor2 = picTextColor2.BackColor.ToArgb
                        Me.myGfxTemplate.GfxElements(iSeleIndex).GraphicObjTextStrokeColor = picTextStrokeColor.BackColor.ToArgb
                        Me.myGfxTemplate.GfxElements(iSeleIndex).ShowDropShadow = Me.chkDropShadow.Checked
                        Me.myGfxTemplate.GfxElements(iSeleIndex).ShowAntiAlias = True
                        Me.myGfxTemplate.GfxElements(iSeleIndex).UseWordWrap = Me.chkWordWrap.Checked
                        If Me.cbox_TextAlign.SelectedIndex > -1 And Me.cbox_TextAlign.SelectedIndex <= 2 Then
                            'USED TO BE 0-3
                            Me.myGfxTemplate.GfxElements(iSeleIndex).TextAlignment = Me.cbox_TextAlign.SelectedIndex
                        End If
                        Me.myGfxTemplate.GfxElements(iSeleIndex).ForceUpperCase = Me.chkForceUpper.Checked
                End Select
            End If

            ReDraw()

        End If

    End Sub

End Class
