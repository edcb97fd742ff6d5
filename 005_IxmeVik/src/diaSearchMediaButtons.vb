''' <summary>
''' Lets the user pick one media button from the global button page by its source file name. On
''' load, it adds three grid columns and lists each button that is not Nothing, has a source type
''' other than None and has a non-empty file name, both in sItems and in the grid. Typing in the
''' search box rebuilds the grid from sItems, keeping rows whose file name contains the text,
''' ignoring case. OK copies the current row's index cell into FindButtonIndex, which stays -1 when
''' no row is current or the cell is not numeric.
''' </summary>
Public Class diaSearchMediaButtons

#Region "Properties"

    ''' <summary>
    ''' Filled only by PopulateList, so filtering can rebuild the grid without scanning the buttons
    ''' again.
    ''' </summary>
    Dim sItems As New List(Of myFileInfo)
    Private Class myFileInfo
        Public Property Index As Integer
        Public Property FileName As String
        Public Property FileType As String
    End Class

    ''' <summary>
    ''' Read by the caller after the dialog closes; -1 means no button was chosen.
    ''' </summary>
    Public FindButtonIndex As Integer = -1

#End Region

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        If dgvFileList.CurrentRow IsNot Nothing AndAlso dgvFileList.CurrentRow.Index > -1 Then
            ' The index cell holds the position in MediaButtons, not the grid row, so a filtered
            ' grid still returns the right button.
            Dim _res As String = CStr(dgvFileList.CurrentRow.Cells("colIndex").Value)
            If IsNumeric(_res) Then
                FindButtonIndex = CInt(_res)
            End If
        End If

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs)
        Me.FindButtonIndex = -1
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub diaSearchMediaButtons_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        dgvFileList.Columns.Add("colIndex", "#")
        dgvFileList.Columns("colIndex").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells

        dgvFileList.Columns.Add("colFileName", "FileName")
        dgvFileList.Columns("colFileName").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells

        dgvFileList.Columns.Add("colType", "Type")
        dgvFileList.Columns("colType").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        PopulateList()

    End Sub

    Private Sub PopulateList()

        ' With nothing to list, the grid keeps its columns but has no rows.
        If glob_ButtonPage Is Nothing OrElse glob_ButtonPage.MediaButtons Is Nothing OrElse glob_ButtonPage.MediaButtons.Length = 0 Then
            Exit Sub
        End If

        For i As Integer = 0 To glob_ButtonPage.MediaButtons.Length - 1
            If glob_ButtonPage.MediaButtons(i) Is Nothing OrElse glob_ButtonPage.MediaButtons(i).SRC_Type = clsMediaButton.SRCTypes.None Then
                Continue For
            End If

            Dim _file As String = String.Empty
            Try
                ' Only the name part is shown and searched; if GetFileName throws, the name is
                ' left empty and the button is skipped.
                _file = System.IO.Path.GetFileName(glob_ButtonPage.MediaButtons(i).SRC_Path)
            Catch ex As Exception
                _file = String.Empty
            End Try

            If Not String.IsNullOrEmpty(_file) Then
                Dim _tmp As New myFileInfo
                With _tmp
                    ' For example, a button at MediaButtons(7) shows 7 even when it is the grid's
                    ' third row.
                    .Index = i
                    .FileName = _file
                    .FileType = glob_ButtonPage.MediaButtons(i).SRC_Type.ToString
                End With
                sItems.Add(_tmp)
                dgvFileList.Rows.Add(New Object() {_tmp.Index, _tmp.FileName, _tmp.FileType})
            End If
        Next
    End Sub

    Private Sub txtSearch_TextChanged(sender As Object, e As EventArgs) Handles txtSearch.TextChanged
        dgvFileList.ClearSelection()
        dgvFileList.Rows.Clear()

        Dim _ctInfo As myFileInfo = Nothing

        ' An empty search text matches every item, because Contains with an empty string is true,
        ' so the full list comes back.
        For Each _ctInfo In sItems
            If _ctInfo IsNot Nothing Then
                Dim _res As Boolean
                Try
                    _res = _ctInfo.FileName.ToUpper.Contains(txtSearch.Text.ToUpper)
                Catch ex As Exception
                    _res = False
                End Try

                If _res Then
                    dgvFileList.Rows.Add(New Object() {_ctInfo.Index, _ctInfo.FileName, _ctInfo.FileType})
                End If
            End If
        Next
    End Sub

End Class
