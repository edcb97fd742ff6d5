''' <summary>
''' A dialog that lists three parallel string arrays, which the caller assigns before showing it, as
''' one grid row per index, and lets the user override entries of Manual_Data_Fields. On load,
''' PopulateDataGrid fills dgvRTDValues. When an edit in column 3 ends, the trimmed text is written
''' back into Manual_Data_Fields at that row. A click on the last column empties both that row's
''' cell and its array entry. All three arrays must be assigned before loading, because their Length
''' is read without a check. The caller reads the edited Manual_Data_Fields after the dialog closes.
''' </summary>
Public Class diaExternalDataOverride


    Public Data_Field_Desc() As String
    Public Data_Fields() As String
    Public Manual_Data_Fields() As String


    Private Sub OK_Button_Click(sender As System.Object, e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As System.Object, e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub diaExternalDataOverride_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        PopulateDataGrid()
    End Sub
    Private Sub btnReload_Click(sender As Object, e As EventArgs) Handles btnReload.Click

    End Sub

    Private Sub PopulateDataGrid()

        dgvRTDValues.Rows.Clear()
        ' Index i must be valid in all three arrays, so any length mismatch (for example 3, 3 and
        ' 2) leaves the grid empty.
        If (Not Data_Fields.Length = Data_Field_Desc.Length) Or (Not Data_Fields.Length = Manual_Data_Fields.Length) Then Exit Sub

        For i As Integer = 0 To Data_Fields.Length - 1
            ' Column 0 holds the index as text and column 4 holds the label "Clear"; element 5 is
            ' left Nothing.
            Dim myRowData(5) As Object

            myRowData(0) = New String(i.ToString)
            myRowData(1) = New String(Data_Field_Desc(i).ToString)
            myRowData(2) = New String(Data_Fields(i).ToString)
            myRowData(3) = New String(Manual_Data_Fields(i).ToString)
            myRowData(4) = New String("Clear")

            dgvRTDValues.Rows.Add(myRowData)
        Next

    End Sub

    Private Sub dgvRTDValues_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles dgvRTDValues.CellEndEdit

        ' Column 3 is the manual value column, and header edits (RowIndex -1) are skipped. A
        ' Nothing cell becomes an empty string, and an entry like " 5 " is stored as "5".
        If e.ColumnIndex = 3 Then
            If e.RowIndex >= 0 Then
                Dim _data As String
                Try
                    If dgvRTDValues.Rows(e.RowIndex).Cells(e.ColumnIndex).Value IsNot Nothing Then
                        _data = dgvRTDValues.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString
                    Else
                        _data = ""
                    End If


                Catch ex As Exception
                    _data = ""
                End Try

                Try
                    If Manual_Data_Fields.Length > e.RowIndex Then
                        Manual_Data_Fields(e.RowIndex) = _data.Trim
                        If Not _data.Trim = "" Then
                            Dim _index As Integer = dgvRTDValues.Columns.Count - 1
                        End If
                    End If

                Catch ex As Exception

                End Try

            End If


        End If
    End Sub

    Private Sub dgvRTDValues_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvRTDValues.CellClick
        ' With five columns this is index 4, so the cell to its left, column 3, is blanked
        ' together with the matching array entry.
        If e.ColumnIndex = dgvRTDValues.Columns.Count - 1 Then
            If e.RowIndex >= 0 Then
                Try
                    If Manual_Data_Fields.Length > e.RowIndex Then
                        dgvRTDValues.Rows(e.RowIndex).Cells(e.ColumnIndex - 1).Value = ""
                        Manual_Data_Fields(e.RowIndex) = ""
                    End If
                Catch ex As Exception

                End Try
            End If

        End If
    End Sub

    ''' <summary>
    ''' Only this handler is wired to OK_Button.
    ''' </summary>
    Private Sub OK_Button_Click_1(sender As System.Object, e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
