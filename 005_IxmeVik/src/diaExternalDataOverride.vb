Public Class diaExternalDataOverride

    ' These public properties will contain the data to be displayed and manipulated in the dialog.
    Public Data_Field_Desc() As String
    Public Data_Fields() As String
    Public Manual_Data_Fields() As String

    ' The dialog calls this provider. It returns an array of string values(Realvalues) in the order of (Data_Field_Desc()) --> 
    Public Property ValuesProvider As Func(Of String())

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub diaExternalDataOverride_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Set the Datagrid styles based on the THEME values.
        glob_SetupDatagridStyle()
        Me.dgvRTDValues.BackgroundColor = _ObraVia_Black
        Me.dgvRTDValues.ColumnHeadersDefaultCellStyle = IxmeVik.glob_DataGridViewColumnStyle
        Me.dgvRTDValues.DefaultCellStyle = IxmeVik.glob_DataGridViewCellStyle
        Me.dgvRTDValues.GridColor = _ObraVia_DarkGrey
        Me.dgvRTDValues.ReadOnly = False
        ' This overrides the designer's EditProgrammatically so that the override cell opens for
        ' editing when it is entered.
        dgvRTDValues.EditMode = DataGridViewEditMode.EditOnEnter
        ' The checks below leave column 3 as the only editable column. A ReadOnly button column
        ' still raises CellClick.
        If (dgvRTDValues.Columns.Count > 0) Then
            dgvRTDValues.Columns(0).ReadOnly = True
        End If
        If (dgvRTDValues.Columns.Count > 1) Then
            dgvRTDValues.Columns(1).ReadOnly = True
        End If
        If (dgvRTDValues.Columns.Count > 2) Then
            dgvRTDValues.Columns(2).ReadOnly = True
        End If
        If (dgvRTDValues.Columns.Count > 3) Then
            dgvRTDValues.Columns(3).ReadOnly = False
        End If
        If (dgvRTDValues.Columns.Count > 4) Then
            dgvRTDValues.Columns(4).ReadOnly = True
        End If
        Me.dgvRTDValues.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        PopulateDataGrid()

    End Sub

    ' Refresh button - reloads the real values
    Private Sub btnReload_Click(sender As System.Object, e As System.EventArgs) Handles btnReload.Click
        ' Refresh real values through an external provider delegate.
        If (ValuesProvider Is Nothing) Then Exit Sub ' Supplier function must be provided.

        Dim realValues() As String
        Try
            ' If the provider throws, the reload is abandoned and the grid is left unchanged.
            realValues = ValuesProvider.Invoke()
        Catch ex As Exception
            Dim errorText As String = ex?.Message

            Exit Sub
        End Try

        If (realValues Is Nothing) Then Exit Sub
        If (Me.Data_Field_Desc Is Nothing) Then Exit Sub
        ' Values are accepted only when there is one per description; otherwise the grid keeps its
        ' old values.
        If (realValues.Length <> Me.Data_Field_Desc.Length) Then Exit Sub

        ' Assigned before either path below, since both rebuild and refresh read Data_Fields.
        Data_Fields = realValues
        ' The row count differs when the grid was left empty on load, for example because
        ' Data_Fields was Nothing or its length did not match; the grid is then rebuilt from
        ' scratch.
        If realValues.Length <> dgvRTDValues.Rows.Count Then
            ' Lengths changed externally -> rebuild grid and keep manual values aligned by index.
            PopulateDataGrid()

        Else
            ' Only the Real Value column is rewritten, so overrides typed into column 3 survive a
            ' reload.
            RefreshRTDValuesDatGrid()
        End If
    End Sub

    Private Sub PopulateDataGrid()
        ' Put values in data fields into column named "Real Value"
        ' 2019.07.22 - Corrected the Manual Data Override column (3) to use the Manual_Data_Fields array.

        dgvRTDValues.Rows.Clear()

        ' When any of these checks fails, the grid stays empty.
        If (Data_Fields Is Nothing) Then Exit Sub
        If (Data_Fields.Length <= 0) Then Exit Sub
        If (Data_Field_Desc Is Nothing) Then Exit Sub
        If (Data_Fields.Length <> Data_Field_Desc.Length) Then Exit Sub

        For x As Integer = 0 To Data_Fields.Length - 1
            Dim row(5) As Object
            Try
                ' 2019.07.22 - corrected the manual column. Old code copied from Real Values instead of manual values array.
                row(0) = New String(x.ToString)
                row(1) = New String(If(Data_Field_Desc(x) Is Nothing, String.Empty, Data_Field_Desc(x).ToString))
                row(2) = New String(If(Data_Fields(x) Is Nothing, String.Empty, Data_Fields(x).ToString))
                row(3) = New String(If(Manual_Data_Fields Is Nothing OrElse x >= Manual_Data_Fields.Length OrElse Manual_Data_Fields(x) Is Nothing, String.Empty, Manual_Data_Fields(x).ToString))
                row(4) = New String("Clear")
                dgvRTDValues.Rows.Add(row)
            Catch ex As Exception
                Dim errorText As String = ex?.Message
            End Try
        Next

        ' With no manual array, edits could not be stored, so the override and Clear columns are
        ' hidden.
        If Manual_Data_Fields Is Nothing OrElse (Manual_Data_Fields IsNot Nothing AndAlso Manual_Data_Fields.Length <= 0) Then
            dgvRTDValues.Columns(3).Visible = False
            dgvRTDValues.Columns(4).Visible = False
        End If

    End Sub

    Private Sub RefreshRTDValuesDatGrid()
        ' Assumes Real_Values grid is already structured (e.g., after PopulateDataGrid) and only updates the value cells.


        If (Data_Fields Is Nothing) Then Exit Sub
        If (Data_Field_Desc Is Nothing) Then Exit Sub
        If (Data_Fields.Length <> Data_Field_Desc.Length) Then Exit Sub
        ' Rows are addressed by array index, so there must be at least as many rows as values.
        If (Data_Fields.Length > (dgvRTDValues.Rows.Count)) Then Exit Sub

        For x As Integer = 0 To Data_Fields.Length - 1
            Try
                dgvRTDValues.Rows(x).Cells(2).Value = If(Data_Fields(x) Is Nothing, String.Empty, Data_Fields(x).ToString)
            Catch ex As Exception

            End Try
        Next

    End Sub

    Private Sub dgvRTDValues_CellEndEdit(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvRTDValues.CellEndEdit
        ' This event saves the changes in value in the manually editable "Manual Override" column into the Manual_Data_Fields() array. Used when the Dialog already has an array passed, 
        ' or when collecting changes, if no Data_Fields() value is provided initially when the dialog is called.

        If (e.ColumnIndex = 3 AndAlso e.RowIndex >= 0) Then
            Dim manualtext As String
            Try
                If Not dgvRTDValues.Rows(e.RowIndex).Cells(e.ColumnIndex).Value Is Nothing Then
                    manualtext = dgvRTDValues.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString
                Else
                    manualtext = ""
                End If
            Catch ex As Exception
                manualtext = ""
            End Try
            Try
                ' Edits are stored only for rows below the array length, and they are stored
                ' trimmed.
                If Manual_Data_Fields.Length > e.RowIndex Then
                    Manual_Data_Fields(e.RowIndex) = manualtext.Trim
                    If manualtext.Trim <> "" Then
                        ' Failed Attempt to mark the value changed:
                        Dim lastColumn As Integer = dgvRTDValues.Columns.Count - 1
                    End If
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub
    ' Handle 'Clear' button cell click (last column): empties the manual override column (3)
    Private Sub dgvRTDValues_CellClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvRTDValues.CellClick
        ' The Clear column is the last one and is assumed to sit directly after the Manual
        ' Override column, which is why the cell at ColumnIndex - 1 is emptied.
        If e.ColumnIndex = Me.dgvRTDValues.Columns.Count - 1 AndAlso e.RowIndex >= 0 Then
            Try
                If (Manual_Data_Fields.Length > e.RowIndex) Then
                    ' The grid cell and the array are both cleared so they stay in step.
                    dgvRTDValues.Rows(e.RowIndex).Cells(e.ColumnIndex - 1).Value = ""
                    Manual_Data_Fields(e.RowIndex) = ""
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Setting DialogResult before Close makes ShowDialog return OK.
    ''' </summary>
    Private Sub OK_Button_Click_1(sender As System.Object, e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
