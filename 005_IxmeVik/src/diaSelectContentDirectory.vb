''' <summary>
''' A dialog lists candidate content directories in a one-column grid, preselects the row matching a
''' last-used folder, and returns the chosen path in sSelectedFolder with DialogResult OK. A timer
''' starts when the form is shown and counts down once per tick. When the countdown passes zero, the
''' dialog accepts the current row as if OK were pressed. Pressing a mouse button or turning the
''' wheel over the grid stops the countdown. Cancel closes without changing sSelectedFolder.
''' </summary>
Public Class diaSelectContentDirectory
    Public sSelectedFolder As String = ""
    ''' <summary>
    ''' Counts timer ticks, not time. From 30, auto-accept fires on the 31st tick, when the value
    ''' drops below zero.
    ''' </summary>
    Private iAutoCloseDelay As Short = 30
    Private Sub tmrAutoClose_Tick(sender As Object, e As EventArgs) Handles tmrAutoClose.Tick
        If iAutoCloseDelay <= 5 Then
            Me.Text = "Select Content Directory - AutoClose in [" & iAutoCloseDelay.ToString & "] Seconds."
        End If
        iAutoCloseDelay -= 1
        If iAutoCloseDelay < 0 Then
            tmrAutoClose.Enabled = False
            OK_Button_Clicked()
        End If
    End Sub

    Private Sub OK_Button_Click_1(sender As Object, e As EventArgs) Handles OK_Button.Click
        OK_Button_Clicked()
    End Sub

    ''' <summary>
    ''' Shared by the OK button and the timer. With no current cell, sSelectedFolder keeps its prior
    ''' value, which is empty by default, but the result is still OK.
    ''' </summary>
    Private Sub OK_Button_Clicked()
        If dgvFileList.CurrentCell IsNot Nothing Then
            Dim i As Integer = Me.dgvFileList.CurrentCell.RowIndex
            If i >= 0 Then
                Me.sSelectedFolder = Me.dgvFileList.Rows(i).Cells("ColDir").Value?.ToString
            End If
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub Cancel_Button_Click_1(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Sub New(lstFolders As List(Of String), Optional sLastUsedFolder As String = "")

        ' This call is required by the designer.
        InitializeComponent()

        ' The column is added before the rows so that each Rows.Add fills ColDir.
        dgvFileList.Columns.Add("ColDir", "Content Directory")

        Dim sDir As String
        If lstFolders IsNot Nothing AndAlso lstFolders.Count > 0 Then
            sDir = String.Empty
            For Each sDir In lstFolders
                If sDir IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(sDir) Then
                    dgvFileList.Rows.Add(sDir)
                End If
            Next
        End If

        'If there is a last used folder set it.
        If Not String.IsNullOrWhiteSpace(sLastUsedFolder) Then
            For Each row As DataGridViewRow In dgvFileList.Rows
                If row IsNot Nothing Then
                    Dim c As String = row.Cells("ColDir").Value
                    ' The match ignores case and also accepts a trailing backslash, so a row
                    ' "C:\Data" matches "C:\Data\".
                    If c.ToLower = sLastUsedFolder.ToLower Or (c.ToLower & "\") = sLastUsedFolder.ToLower Then
                        row.Selected = True
                        ' Setting CurrentCell lets OK or the timer return this row without a
                        ' click.
                        dgvFileList.CurrentCell = row.Cells(0)
                        Exit For
                    End If
                End If
            Next
        End If

    End Sub

    Private Sub diaSelectContentDirectory_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        tmrAutoClose.Enabled = True
    End Sub

    ''' <summary>
    ''' Once stopped here, the timer has no restart path except the Shown handler.
    ''' </summary>
    Private Sub dgvFileList_MouseDown(sender As Object, e As MouseEventArgs) Handles dgvFileList.MouseDown
        tmrAutoClose.Enabled = False
    End Sub

    Private Sub dgvFileList_MouseWheel(sender As Object, e As MouseEventArgs) Handles dgvFileList.MouseWheel
        tmrAutoClose.Enabled = False
    End Sub

    Private Sub diaSelectContentDirectory_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'DARK STYLE
        glob_SetupDatagridStyle()

        dgvFileList.BackgroundColor = _ObraVia_Black
        dgvFileList.ColumnHeadersDefaultCellStyle = glob_DataGridViewColumnStyle
        dgvFileList.DefaultCellStyle = glob_DataGridViewCellStyle
        dgvFileList.GridColor = _ObraVia_DarkGrey

    End Sub
End Class
