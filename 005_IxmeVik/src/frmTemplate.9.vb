' Handlers for a group of editor controls on the template form. The aspect combo box decides which
' image-size text boxes are editable, or fills them from the child panel's display size. Two check
' boxes pass their state straight to drawing flags on pnl_Child. A menu item edits the animation
' flags of the selected graphic element through a modal dialog. The nested
' ListBoxCompatibilityWrapper gives a DataGridView ListBox-style members, where each grid row is a
' list entry and column 0 holds its text.
Imports MySqlX.XDevAPI.Relational
Imports IxmeVik.frmTemplate
Imports System.Windows.Forms
Imports IxmeVik.My.Resources
Imports IxmeVik.clsGFXElement
Imports IxmeVik.clsGFXTemplate
Imports IxmeVik.clsFileTransfer
Imports IxmeVik.clsOverlayElement
Imports System.Data.OleDb
Imports System.Threading

Partial Public Class frmTemplate
    Inherits System.Windows.Forms.Form

    Private Sub cbox_Aspect_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbox_Aspect.SelectedIndexChanged
        ' The text is trimmed and upper-cased, so "Lock to 4:3 " matches. The three zoom and lock
        ' modes leave only the height editable. FULLSCREEN writes both sizes from
        ' pnl_Child.DisplaySize but keeps whatever Enabled state the previous choice set. Text
        ' that matches no case changes nothing.
        Select Case cbox_Aspect.Text.Trim().ToUpper()
            Case "INDEPENDENT"
                txtImgHeight.Enabled = True
                txtImgWidth.Enabled = True
            Case "ZOOM CURRENT"
                txtImgHeight.Enabled = True
                txtImgWidth.Enabled = False
            Case "LOCK TO 4:3"
                txtImgHeight.Enabled = True
                txtImgWidth.Enabled = False
            Case "LOCK TO 16:9"
                txtImgHeight.Enabled = True
                txtImgWidth.Enabled = False
            Case "FULLSCREEN"
                txtImgHeight.Text = pnl_Child.DisplaySize.Height.ToString()
                txtImgWidth.Text = pnl_Child.DisplaySize.Width.ToString()
        End Select
    End Sub

    Private Sub chkShowAlignGrid_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowAlignGrid.CheckedChanged
        ' The alignment grid is drawn by the panel itself, so toggling its flag is all that is
        ' needed.
        pnl_Child.DrawRuler = chkShowAlignGrid.Checked
    End Sub

    Private Sub tmrResize_Tick(sender As Object, e As EventArgs)
    End Sub

    Private Sub AnimatedPNGOptionsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AnimatedPNGOptionsToolStripMenuItem.Click
        ' The conditions run in order and stop early: no element array, no selection (-1), an
        ' index past the end, or a type other than Animated_GIF all make the click do nothing. For
        ' example, index 2 needs Length of at least 3. Indexing the array before the range check
        ' passes would throw.
        If myGfxTemplate.GfxElements IsNot Nothing AndAlso SelectedObjIndex <> -1 AndAlso myGfxTemplate.GfxElements.Length >= SelectedObjIndex + 1 AndAlso myGfxTemplate.GfxElements(SelectedObjIndex).GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF Then
            Using dlg As New diaAPNG_Options()
                ' The dialog opens showing the element's current four flags.
                dlg.LoadExisting(myGfxTemplate.GfxElements(SelectedObjIndex).Gif_Animatior.AutoStart, myGfxTemplate.GfxElements(SelectedObjIndex).Gif_Animatior.LoopGif, myGfxTemplate.GfxElements(SelectedObjIndex).Gif_Animatior.BlockChildernUntilFinished, myGfxTemplate.GfxElements(SelectedObjIndex).Gif_Animatior.KeepOpenAtEnd)
                Dim result As DialogResult = dlg.ShowDialog(Me)
                ' Both OK and Yes accept. On accept, AutoStart is forced to True whatever the
                ' dialog showed, while the loop, block-children and keep-open flags take the
                ' dialog's values. Cancelling leaves all four flags unchanged.
                If result = DialogResult.OK Or result = DialogResult.Yes Then
                    myGfxTemplate.GfxElements(SelectedObjIndex).Gif_Animatior.AutoStart = True
                    myGfxTemplate.GfxElements(SelectedObjIndex).Gif_Animatior.LoopGif = dlg.APNG_Loop
                    myGfxTemplate.GfxElements(SelectedObjIndex).Gif_Animatior.BlockChildernUntilFinished = dlg.APNG_BlockChildren
                    myGfxTemplate.GfxElements(SelectedObjIndex).Gif_Animatior.KeepOpenAtEnd = dlg.APNG_KeepOpenAtEnd
                End If
                dlg.Close()
                dlg.Dispose()
            End Using
        End If
    End Sub

    Private Sub cbox_SCFields_KeyUp(sender As Object, e As KeyEventArgs) Handles cbox_SCFields.KeyUp
        If e.KeyCode = Keys.Enter Then
            Select Case cbox_SCFields.SelectedIndex
            End Select
        End If
    End Sub

    Private Sub cbox_SCFields2_KeyUp(sender As Object, e As KeyEventArgs) Handles cbox_SCFields2.KeyUp
        If e.KeyCode = Keys.Enter Then
            Select Case cbox_SCFields2.SelectedIndex
            End Select
        End If
    End Sub

    Private Sub cbox_Data1_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbox_Data1.KeyUp
        If e.KeyCode = Keys.Enter Then
            If cbox_Data1.SelectedIndex <> -1 Then

            End If
        End If
    End Sub

    Private Sub cbox_Data2_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbox_Data2.KeyUp
        If e.KeyCode = Keys.Enter Then
            If cbox_Data2.SelectedIndex <> -1 Then

            End If
        End If
    End Sub

    Private Sub chkUpdateAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkUpdateAll.CheckedChanged
    End Sub

    Private Sub chkApplyRulesInEditor_CheckedChanged(sender As Object, e As EventArgs) Handles chkApplyRulesInEditor.CheckedChanged
        ' When this box is checked, the editor shows the result of each element's rules.
        pnl_Child.ShowRuleResultInEditor = chkApplyRulesInEditor.Checked
    End Sub

    Private Sub btnData_Click(sender As Object, e As EventArgs) Handles btnData.Click
        Dim frm As frmTemplate = Me
        ' The dialog receives this form instance, and ShowDialog blocks until it closes, after
        ' which it is disposed.
        Dim dia As New diaTemplateRTD(frm)
        dia.ShowDialog(Me)
        dia.Dispose()
    End Sub

    Private Sub AlignCentersToolStripMenuItem_MouseDown(sender As Object, e As MouseEventArgs) Handles AlignCentersToolStripMenuItem.MouseDown
    End Sub

    ' Compatibility wrapper
    Public Class ListBoxCompatibilityWrapper
        ''' <summary>
        ''' Every wrapper built from this object shares the same grid, so each read reflects the
        ''' grid's live rows and selection.
        ''' </summary>
        Private dgv As DataGridView
        Public Sub New(dataGridView As DataGridView)
            Me.dgv = dataGridView
        End Sub
        Public ReadOnly Property Items As ItemsWrapper
            Get
                ' A new ItemsWrapper is made on each access; it holds no state besides the grid
                ' reference.
                Return New ItemsWrapper(dgv)
            End Get
        End Property
        ''' <summary>
        ''' The getter returns the index of the first entry in SelectedRows, or -1 when nothing is
        ''' selected.
        ''' </summary>
        Public Property SelectedIndex As Integer
            Get
                If dgv.SelectedRows.Count > 0 Then
                    Return dgv.SelectedRows(0).Index
                End If
                Return -1
            End Get
            Set(value As Integer)
                ' An in-range value replaces the whole selection with one row and scrolls only if
                ' that row is not already displayed. -1 clears the selection. Any other value,
                ' such as 5 on a three-row grid or -2, is ignored and the selection stays as it
                ' was.
                If value >= 0 AndAlso value < dgv.Rows.Count Then
                    dgv.ClearSelection()
                    dgv.Rows(value).Selected = True
                    If Not dgv.Rows(value).Displayed Then
                        dgv.FirstDisplayedScrollingRowIndex = value
                    End If
                ElseIf value = -1 Then
                    dgv.ClearSelection()
                End If
            End Set
        End Property
        Public ReadOnly Property SelectedIndices As SelectedIndicesWrapper
            Get
                ' Like Items, this is rebuilt on each access, so counts and indices follow the
                ' current selection.
                Return New SelectedIndicesWrapper(dgv)
            End Get
        End Property
        Public Property AllowDrop As Boolean
            Get
                Return dgv.AllowDrop
            End Get
            Set(value As Boolean)
                dgv.AllowDrop = value
            End Set
        End Property
        Public Sub Refresh()
            dgv.Refresh()
        End Sub
        Public ReadOnly Property Handle As IntPtr
            Get
                ' This passes through the grid's own window handle.
                Return dgv.Handle
            End Get
        End Property
        Public Property ContextMenuStrip As ContextMenuStrip
            Get
                Return dgv.ContextMenuStrip
            End Get
            Set(value As ContextMenuStrip)
                dgv.ContextMenuStrip = value
            End Set
        End Property
        Public Class ItemsWrapper
            Private dgv As DataGridView
            Public Sub New(dataGridView As DataGridView)
                Me.dgv = dataGridView
            End Sub
            Public Sub Clear()
                dgv.Rows.Clear()
            End Sub
            Public Sub Add(item As String)
                ' Only column 0 is filled; the other cells keep their defaults.
                Dim rowIndex As Integer = dgv.Rows.Add()
                dgv.Rows(rowIndex).Cells(0).Value = item
            End Sub
            ''' <summary>
            ''' Adds a row with an object name, a visibility flag, and a rule flag.
            ''' </summary>
            Public Sub AddRow(objectName As String, visible As Boolean, hasRule As Boolean)
                ' This needs at least three columns. Column 1 gets a green or red 16x16 knob image
                ' depending on visibility, and column 2 gets the rule image only when a rule
                ' exists.
                Dim rowIndex As Integer = dgv.Rows.Add()
                dgv.Rows(rowIndex).Cells(0).Value = objectName

                ' Set the second column based on visibility
                If visible Then
                    dgv.Rows(rowIndex).Cells(1).Value = My.Resources.KnobValidGreen_16x16
                Else
                    dgv.Rows(rowIndex).Cells(1).Value = My.Resources.KnobCancelRed_16x16
                End If

                ' Set the third column based on rule existence
                If hasRule Then
                    dgv.Rows(rowIndex).Cells(2).Value = My.Resources.gfxRule_16x16
                Else
                    dgv.Rows(rowIndex).Cells(2).Value = ""
                End If
            End Sub
            Public Sub RemoveAt(index As Integer)
                ' An out-of-range index is ignored, so callers get no exception.
                If index >= 0 AndAlso index < dgv.Rows.Count Then
                    dgv.Rows.RemoveAt(index)
                End If
            End Sub
            Public ReadOnly Property Count As Integer
                Get
                    Return dgv.Rows.Count
                End Get
            End Property
            Default Public Property Item(index As Integer) As String
                Get
                    ' The getter returns the column 0 text, or an empty string when the index is
                    ' out of range or the cell is Nothing. The setter silently ignores
                    ' out-of-range indexes.
                    If index >= 0 AndAlso index < dgv.Rows.Count Then
                        Dim cellValue = dgv.Rows(index).Cells(0).Value
                        If cellValue IsNot Nothing Then
                            Return cellValue.ToString()
                        End If
                    End If
                    Return ""
                End Get
                Set(value As String)
                    If index >= 0 AndAlso index < dgv.Rows.Count Then
                        dgv.Rows(index).Cells(0).Value = value
                    End If
                End Set
            End Property
        End Class
        Public Class SelectedIndicesWrapper
            Private dgv As DataGridView
            Public Sub New(dataGridView As DataGridView)
                Me.dgv = dataGridView
            End Sub
            Public ReadOnly Property Count As Integer
                Get
                    ' This counts selected rows, not selected cells.
                    Return dgv.SelectedRows.Count
                End Get
            End Property
            Default Public ReadOnly Property Item(index As Integer) As Integer
                Get
                    ' The indices of all selected rows are collected and sorted ascending on every
                    ' call, and the requested position is returned. For example, if rows 4, 1 and
                    ' 7 are selected, Item(0) is 1 and Item(2) is 7. An out-of-range position
                    ' returns -1.
                    If index >= 0 AndAlso index < dgv.SelectedRows.Count Then
                        Dim indices As New List(Of Integer)()
                        For Each row As DataGridViewRow In dgv.SelectedRows
                            indices.Add(row.Index)
                        Next
                        indices.Sort()
                        Return indices(index)
                    End If
                    Return -1
                End Get
            End Property
        End Class
    End Class

    ''' <summary>
    ''' An integer-backed set of mouse action kinds, with NA as zero. Each stretch member pairs an
    ''' axis with a direction.
    ''' </summary>
    Private Enum eMouseActions As Integer
        NA = 0
        Dragging = 1
        Scale = 2

        StretchHorizontallyRight = 3
        StretchVerticallyDown = 4

        StretchHorizontallyLeft = 5
        StretchVerticallyUp = 6
    End Enum

    ''' <summary>
    ''' A mutable holder that pairs a drawing rectangle with an integer index through public fields.
    ''' </summary>
    Private Class CustomRectangle
        Public _Rectangle As Drawing.Rectangle
        Public _Index As Integer
    End Class

    ''' <summary>
    ''' The delegate signature carries only the mouse event arguments, with no sender.
    ''' </summary>
    Public Delegate Sub pnl_Child_DelegateMouseMove(ByVal e As MouseEventArgs)
End Class
