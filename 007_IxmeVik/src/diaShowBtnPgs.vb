''' <summary>
''' Shows the .btn files found in the ButtonPages folder under MediaDir and returns the full path of
''' the chosen file in SelectedItem once the dialog closes with OK. The list is filled by
''' ReadExisting, and selecting a row builds SelectedItem from the stored folder path and the row's
''' file name. Typing in the filter box selects the first row whose text starts with the typed text.
''' Up and Down move the selection, and Enter closes the dialog. Two delete paths send files to the
''' recycle bin after confirmation, then clear and reload the list.
''' </summary>
Public Class diaShowBtnPgs
    ''' <summary>
    ''' Full path of the last selected file, built as ButtonPageDir plus the file name. It keeps its
    ''' last value when the selection is cleared, and it is reset to "" only after a delete removes
    ''' that file.
    ''' </summary>
    Public SelectedItem As String = ""
    ''' <summary>
    ''' Stays "" only until ReadExisting first runs. The list handlers exit early while it is empty.
    ''' </summary>
    Dim ButtonPageDir As String = ""


    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Calls frmUI.Update after the dialog is disposed, whichever result it closed with.
    ''' </summary>
    Private Sub diaShowBtnPgs_Disposed(sender As Object, e As System.EventArgs) Handles MyBase.Disposed
        frmUI.Update()
    End Sub

    Private Sub diaShowBtnPgs_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        lstButtonPages.Items.Clear()
        ' The trailing backslash matters because file names are appended straight onto this folder
        ' path to make full paths.
        ReadExisting(MediaDir & "ButtonPages\")
    End Sub

    ''' <summary>
    ''' Adds only file names (FileInfo.Name) to the list, not full paths, so other code must rebuild
    ''' paths by prefixing ButtonPageDir. It never clears the list, so callers clear it first to
    ''' avoid duplicate rows. It records the folder even when the folder is missing, which leaves
    ''' the list empty.
    ''' </summary>
    Private Sub ReadExisting(PageDir As String)
        ButtonPageDir = PageDir
        If IO.Directory.Exists(ButtonPageDir) Then
            Dim mInfo As IO.FileInfo
            Dim Files() As String = IO.Directory.GetFiles(ButtonPageDir, "*.btn")
            For nIndex As Integer = 0 To Files.Length - 1
                mInfo = New IO.FileInfo(Files(nIndex))
                lstButtonPages.Items.Add(mInfo.Name)
            Next
        End If
    End Sub

    Private Sub lstButtonPages_MouseDoubleClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles lstButtonPages.MouseDoubleClick
        ' SelectedItem was already set by SelectedIndexChanged on the first click of the
        ' double-click.
        If ButtonPageDir = "" Then Exit Sub
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub lstButtonPages_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lstButtonPages.SelectedIndexChanged
        If ButtonPageDir = "" Then Exit Sub
        If lstButtonPages.SelectedIndex > -1 Then
            ' For example, with the folder "<MediaDir>ButtonPages\" and the row "Main.btn",
            ' SelectedItem becomes "<MediaDir>ButtonPages\Main.btn".
            SelectedItem = ButtonPageDir & lstButtonPages.Items(lstButtonPages.SelectedIndex).ToString
            btnDelete.Visible = True
        Else
            btnDelete.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Deletes only the row at SelectedIndex. The list is reloaded whether or not the user
    ''' confirmed.
    ''' </summary>
    Private Sub DeleteButtonPageToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles DeleteButtonPageToolStripMenuItem.Click
        If ButtonPageDir = "" Then Exit Sub
        Dim Index As Integer = lstButtonPages.SelectedIndex
        If Index > -1 Then
            SelectedItem = ButtonPageDir & CStr(lstButtonPages.Items(Index))
            If IO.File.Exists(SelectedItem) Then
                If Me Is Nothing Or Me.IsDisposed Then Exit Sub
                Dim LMsgBox As New diaMsgBox("Are you sure you want to DELETE ButtonPage?", "Confirm", True, True, False, True, False, 1.0)
                Dim Result As DialogResult = LMsgBox.ShowDialog(Me)
                If LMsgBox IsNot Nothing Then LMsgBox.Dispose()
                ' Either OK or Yes counts as confirmation.
                If Result = Windows.Forms.DialogResult.OK Or Result = Windows.Forms.DialogResult.Yes Then
                    My.Computer.FileSystem.DeleteFile(SelectedItem, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
                End If
            End If
            ' After a successful delete the path no longer exists, so the caller will not get a
            ' stale selection.
            If Not IO.File.Exists(SelectedItem) Then SelectedItem = ""
            lstButtonPages.Items.Clear()
            ReadExisting(ButtonPageDir)
        End If
    End Sub

    Private Sub txtFilterNames_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles txtFilterNames.KeyDown
        ' Closes with OK even when no row is selected, leaving SelectedItem at whatever it last
        ' held.
        If e.KeyCode = Keys.Enter Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
            Exit Sub
        ElseIf e.KeyCode = Keys.Down Then
            MoveSelectionDown()
        ElseIf e.KeyCode = Keys.Up Then
            MoveSelectionUp()
        End If
    End Sub

    Private Sub MoveSelectionDown()
        Dim Index As Integer = lstButtonPages.SelectedIndex
        If Index > -1 Then
            ' Stops at the last row without wrapping. With no selection (-1), nothing moves.
            If Index < lstButtonPages.Items.Count - 1 Then
                ' Setting -1 first clears every selected row, so in a multi-select list only the
                ' new row stays selected. It also briefly hides btnDelete until the next line
                ' selects again.
                lstButtonPages.SelectedIndex = -1
                lstButtonPages.SelectedIndex = Index + 1
            End If
        End If
        Index = 0
    End Sub

    Private Sub MoveSelectionUp()
        Dim Index As Integer = lstButtonPages.SelectedIndex
        If Index > -1 Then
            If Index >= 1 Then
                lstButtonPages.SelectedIndex = Index - 1
            End If
        End If
        Index = 0
    End Sub

    Private Sub txtFilterNames_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtFilterNames.TextChanged
        ' With empty text, FindMyString returns the Integer default 0, so clearing the filter
        ' selects the first row. The count check below skips that case when the list is empty.
        Dim Index As Integer = FindMyString(txtFilterNames.Text)
        If Index > -1 Then
            lstButtonPages.SelectedIndex = -1
            If lstButtonPages.Items.Count >= Index + 1 Then lstButtonPages.SelectedIndex = Index
        End If
    End Sub

    ''' <summary>
    ''' Uses ListBox.FindString, a case-insensitive prefix match, which returns -1 when no row
    ''' matches.
    ''' </summary>
    Private Function FindMyString(ByVal searchString As String) As Integer
        ' Ensure that a search string was actually entered.
        If searchString <> String.Empty Then
            ' Search for string match in the ListBox.
            Dim index As Integer = Me.lstButtonPages.FindString(searchString)
            Return index
        End If
    End Function

    Private Sub diaShowBtnPgs_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
        ' Focusing the filter box lets typing filter right away and routes Enter, Up and Down to
        ' txtFilterNames_KeyDown.
        txtFilterNames.Focus()
    End Sub

    ''' <summary>
    ''' Unlike the menu delete, this deletes every selected row. The folder path is rebuilt from
    ''' MediaDir rather than taken from ButtonPageDir.
    ''' </summary>
    Private Sub btnDelete_Click(sender As System.Object, e As System.EventArgs) Handles btnDelete.Click
        If Me Is Nothing Or Me.IsDisposed Then Exit Sub
        Dim LMsgBox As New diaMsgBox("Delete the File(s)?" & vbNewLine & "This cannot be undone!", "Confirm Delete", True, True, False, True, False, 1.0)
        Dim Result As DialogResult = LMsgBox.ShowDialog(Me)
        If LMsgBox IsNot Nothing Then LMsgBox.Dispose()
        If Result = Windows.Forms.DialogResult.OK Or Result = Windows.Forms.DialogResult.Yes Then
            Dim Files As String = MediaDir & "ButtonPages"
            If Not Files.EndsWith("\") Then Files = Files & "\"

            For iItem As Integer = 0 To lstButtonPages.Items.Count - 1
                If lstButtonPages.GetSelected(iItem) Then
                    If IO.File.Exists(Files & lstButtonPages.Items(iItem).ToString.Trim) Then
                        Try
                            ' Each failure is logged and the loop goes on to the next selected
                            ' file. Rows are removed only after the loop ends, so the indexes stay
                            ' valid.
                            My.Computer.FileSystem.DeleteFile(Files & lstButtonPages.Items(iItem).ToString.Trim, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
                        Catch ex As Exception
                            LOG.AddMSG("Error deleting Audio / Template existing file", True)
                            If ex.Message IsNot Nothing Then LOG.AddMSG(ex.Message, False)
                        End Try
                    End If
                    lstButtonPages.SetSelected(iItem, False)
                End If
            Next
            If SelectedItem <> "" AndAlso Not IO.File.Exists(SelectedItem) Then SelectedItem = ""
            lstButtonPages.TopIndex = 0
            lstButtonPages.Items.Clear()
            lstButtonPages.Update()
            ' Also resets ButtonPageDir to the rebuilt folder path.
            ReadExisting(Files)
        End If
    End Sub
End Class
