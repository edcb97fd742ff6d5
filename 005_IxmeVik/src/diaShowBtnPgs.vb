' Lists the .btn files in the ButtonPages folder under MediaDir and lets the user pick one by
' clicking, typing a name prefix in the filter box, or using the arrow keys. The full path of the
' pick is left in SelectedItem for the caller once the dialog closes with OK. Load fills the list
' through ReadExisting, which also records the folder in ButtonPageDir. The selection,
' double-click and menu-delete handlers act only once that folder is set. Both delete paths ask
' for confirmation, send files to the recycle bin and rebuild the list by calling ReadExisting
' again.
Imports System.IO

Public Class diaShowBtnPgs
    ''' <summary>
    ''' Full path of the chosen page, folder plus file name, for the caller to read after the dialog
    ''' closes; reset to empty when its file no longer exists after a delete.
    ''' </summary>
    Public SelectedItem As String = ""
    ''' <summary>
    ''' Set only by ReadExisting; handlers test it as (ButtonPageDir = "") = False, so they do
    ''' nothing until the list has been read once.
    ''' </summary>
    Private ButtonPageDir As String = ""

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub diaShowBtnPgs_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        frmUI.Update()

    End Sub

    Private Sub diaShowBtnPgs_Load(sender As Object, e As EventArgs) Handles Me.Load
        lstButtonPages.Items.Clear()
        ' The path ends with a backslash, so list item names can be appended to it directly to
        ' build SelectedItem.
        ReadExisting(MediaDir & "ButtonPages\")
    End Sub

    Private Sub ReadExisting(ByVal PageDir As String)
        ' Stored even when the folder does not exist, so the handlers still see a non-empty folder
        ' later.
        ButtonPageDir = PageDir
        Dim SubFilesBtn() As String = Nothing
        Dim CurrentFile As FileInfo

        'GET *.btn FILES
        If Directory.Exists(ButtonPageDir) Then
            Try
                ' GetFiles returns full paths; any error here leaves the list empty instead of
                ' throwing out of Load.
                SubFilesBtn = IO.Directory.GetFiles(ButtonPageDir, "*.btn")
            Catch ex As Exception
                SubFilesBtn = Nothing
            End Try
            If SubFilesBtn IsNot Nothing Then
                For i As Integer = 0 To SubFilesBtn.Length - 1
                    CurrentFile = Nothing
                    Try
                        CurrentFile = New FileInfo(SubFilesBtn(i))
                    Catch ex As Exception
                        CurrentFile = Nothing
                    End Try
                    If CurrentFile IsNot Nothing Then
                        ' Only the file name is shown, for example "Main.btn"; the full path is
                        ' rebuilt later by prefixing ButtonPageDir.
                        lstButtonPages.Items.Add(CurrentFile.Name)
                    End If
                Next
            End If

        End If

    End Sub

    Private Sub lstButtonPages_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles lstButtonPages.MouseDoubleClick
        ' Double-click accepts the item the click selected, because SelectedIndexChanged has
        ' already filled SelectedItem.
        If ButtonPageDir = "" = False Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub lstButtonPages_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstButtonPages.SelectedIndexChanged
        If ButtonPageDir = "" = False Then
            If lstButtonPages.SelectedIndex > -1 Then
                ' For example, ButtonPageDir "C:\Media\ButtonPages\" and item "Main.btn" give
                ' "C:\Media\ButtonPages\Main.btn".
                SelectedItem = ButtonPageDir & lstButtonPages.Items(lstButtonPages.SelectedIndex).ToString
                ' The delete button is shown only while at least one item is selected.
                btnDelete.Visible = True
            Else
                btnDelete.Visible = False
            End If
        End If
    End Sub

    Private Sub DeleteButtonPageToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteButtonPageToolStripMenuItem.Click
        Dim isError As Boolean
        If ButtonPageDir = "" = False Then
            Dim idx As Integer = lstButtonPages.SelectedIndex
            If idx > -1 Then
                SelectedItem = ButtonPageDir & CStr(lstButtonPages.Items(idx))
                If File.Exists(SelectedItem) Then
                    If Me Is Nothing Or Me.IsDisposed Then Exit Sub
                    Dim dlg As New diaMsgBox("Are you sure you want to DELETE ButtonPage?", "Confirm", True, True, False, True, False, 1.0, diaMsgBox.FontSize.Font_16)
                    Dim rslt As DialogResult = dlg.ShowDialog(Me)
                    If dlg IsNot Nothing Then dlg.Dispose()
                    ' Either OK or Yes from the message box counts as confirmation.
                    If rslt = Windows.Forms.DialogResult.OK Or rslt = Windows.Forms.DialogResult.Yes Then
                        'DELETE FILE
                        Dim errMsg As String = String.Empty
                        Try
                            ' The file goes to the recycle bin, and only error dialogs are shown
                            ' during the operation.
                            My.Computer.FileSystem.DeleteFile(SelectedItem, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
                        Catch ex As Exception
                            isError = True
                            If ex IsNot Nothing AndAlso ex.Message Is Nothing = False Then
                                errMsg = ex.Message
                            End If
                        End Try
                        If isError Then
                            LOG.AddMSG("ButtonPage DELETE " & errMsg, True)
                        End If
                    End If
                End If
                ' Clears SelectedItem when its file is gone, so the caller never receives a path
                ' to a deleted page, then rereads the same folder.
                If Not File.Exists(SelectedItem) Then SelectedItem = ""
                lstButtonPages.Items.Clear()
                ReadExisting(ButtonPageDir)
            End If
        End If
    End Sub

    Private Sub txtFilterNames_KeyDown(sender As Object, e As KeyEventArgs) Handles txtFilterNames.KeyDown
        ' check to see if the user hit enter...
        If e.KeyCode = Keys.Enter Then
            ' Enter accepts whatever item the filter text last selected.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
            Exit Sub
        End If
        ''down key navigation
        If e.KeyCode = Keys.Down Then
            ' The arrow keys move the list selection while keyboard focus stays in the filter box.
            MoveSelectionDown()
            Exit Sub
        End If

        ''up key navigation
        If e.KeyCode = Keys.Up Then
            MoveSelectionUp()

        End If
    End Sub
    ''' <summary>
    ''' moves to next match down in list
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MoveSelectionDown()
        Dim idx As Integer = lstButtonPages.SelectedIndex
        If idx > -1 Then
            If idx < lstButtonPages.Items.Count - 1 Then
                ' In multi-select mode, setting SelectedIndex adds to the selection, so clear it first.
                lstButtonPages.SelectedIndex = -1
                ' Nothing changes when the last item is already selected or nothing is selected.
                lstButtonPages.SelectedIndex = idx + 1
            End If
        End If
        idx = 0
    End Sub
    ''' <summary>
    ''' moves to next match up in list
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MoveSelectionUp()
        Dim idx As Integer = lstButtonPages.SelectedIndex
        If idx > -1 Then
            If idx >= 1 Then
                ' At the first item, or with no selection, the selection is left as it is.
                lstButtonPages.SelectedIndex = idx - 1
            End If
        End If
        idx = 0
    End Sub

    Private Sub txtFilterNames_TextChanged(sender As Object, e As EventArgs) Handles txtFilterNames.TextChanged
        Dim idx As Integer = FindMyString(txtFilterNames.Text)
        If idx > -1 Then
            ' Clears the selection first, as in MoveSelectionDown, so in multi-select mode only
            ' the match stays selected.
            lstButtonPages.SelectedIndex = -1
            If lstButtonPages.Items.Count >= idx + 1 Then lstButtonPages.SelectedIndex = idx
        End If
    End Sub
    ''' <summary>
    ''' Find the match
    ''' </summary>
    ''' <param name="searchString"></param>
    ''' <returns>index or -1</returns>
    ''' <remarks></remarks>
    Private Function FindMyString(ByVal searchString As String) As Integer
        Dim rtn As Integer = -1
        If Not searchString = String.Empty Then
            ' FindString returns the index of the first item whose text starts with the search
            ' text, ignoring case, or -1; empty text skips the search, so clearing the filter
            ' keeps the current selection.
            Dim idx As Integer = lstButtonPages.FindString(searchString)
            rtn = idx

        End If

        Return rtn
    End Function

    Private Sub diaShowBtnPgs_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Focusing the filter box lets typing start matching at once.
        txtFilterNames.Focus()

    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        If Me Is Nothing Or Me.IsDisposed Then Exit Sub
        Dim dlg As New diaMsgBox("Delete the File(s)?" & vbCrLf & "This cannot be undone!", "Confirm Delete", True, True, False, True, False, 1.0, diaMsgBox.FontSize.Font_16)
        Dim rslt As DialogResult = dlg.ShowDialog(Me)
        If dlg IsNot Nothing Then dlg.Dispose()
        If rslt = Windows.Forms.DialogResult.OK Or rslt = Windows.Forms.DialogResult.Yes Then
            ' The folder path is rebuilt from MediaDir rather than taken from ButtonPageDir, and a
            ' trailing backslash is ensured before file names are appended.
            Dim storagedir As String = MediaDir & "ButtonPages"
            If storagedir.EndsWith("\") = False Then storagedir &= "\"
            For i As Integer = 0 To lstButtonPages.Items.Count - 1
                ' Every selected item is deleted, not only the one at SelectedIndex, so a
                ' multi-selection removes several files in one confirmation.
                If lstButtonPages.GetSelected(i) Then
                    If File.Exists(storagedir & lstButtonPages.Items(i).ToString.Trim) Then
                        Try
                            My.Computer.FileSystem.DeleteFile(storagedir & lstButtonPages.Items(i).ToString.Trim, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
                        Catch ex As Exception
                            LOG.AddMSG("Error deleting Audio / Template existing file", True)
                            If ex.Message IsNot Nothing Then LOG.AddMSG(ex.Message, False)
                        End Try
                    End If
                    ' Each item is deselected as it is handled, which also fires
                    ' SelectedIndexChanged.
                    lstButtonPages.SetSelected(i, False)
                End If
            Next
            ' Keeps SelectedItem only if its file survived the deletions.
            If SelectedItem <> "" AndAlso Not File.Exists(SelectedItem) Then SelectedItem = ""
            lstButtonPages.TopIndex = 0
            lstButtonPages.Items.Clear()
            lstButtonPages.Update()
            ' ReadExisting also resets ButtonPageDir to this rebuilt folder path.
            ReadExisting(storagedir)
        End If
    End Sub
End Class
