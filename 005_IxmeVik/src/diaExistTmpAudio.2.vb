''' <summary>
''' Shows a pick list of saved files of one kind (templates, audio clips, external commands, button
''' pages or one of three playlist kinds) from a subfolder of the shared MediaDir, lets the user
''' filter, pick or delete one, and returns OK with the chosen full path left in
''' txtSelectedTemplatePath. The caller sets CurrentType, and for button pages sLastUsedButtonPage,
''' before the form loads, because Load calls diaExistTmpAudio_Initialize with no argument.
''' Initialize clears state, runs the loader for CurrentType to fill lFullFileList, then
''' PopulateDataGrid copies that list into the grid. Selecting a row makes
''' dgvFileList_SelectionChanged rebuild the full path, and OK_Button_Sub turns that path into the
''' dialog result. Button pages also get newest-first sorting, preselection of the last used page,
''' instant acceptance of a single match and an auto-close countdown.
''' </summary>
Public Class diaExistTmpAudio

    Public CurrentType As FileType_
    ''' <summary>
    ''' Full path of the page to preselect. It is used only for ButtonPage listings, and only when
    ''' it ends in ".btn" and the file exists. Rows are matched by file name alone, so the folder
    ''' part of this path is not compared.
    ''' </summary>
    Public sLastUsedButtonPage As String = String.Empty

    ''' <summary>
    ''' Rebuilt from disk on every Initialize. Entries keep the order the loader produced: newest
    ''' first for button pages, and file system order otherwise.
    ''' </summary>
    Private lFullFileList As New List(Of FileEntry)
    ''' <summary>
    ''' Countdown value for tmrAutoClose. Initialize does not reset it, so when a later reload
    ''' re-enables the timer, the count resumes from wherever it stopped.
    ''' </summary>
    Private iAutoCloseDelay As Short = 30

    ''' <summary>
    ''' Each value other than None selects one loader and one folder. None (99) means "keep the
    ''' current type" in Initialize, and it matches no case there or in SelectionChanged, so the
    ''' grid stays empty and no path is produced.
    ''' </summary>
    Public Enum FileType_
        Template = 0
        Audio = 1
        ExternalCmd = 2
        ButtonPage = 3
        Playlist_VideosImages = 4
        Playlist_Templates = 5
        Playlist_Audio = 6
        None = 99
    End Enum
    ''' <summary>
    ''' Holds the bare file name (no directory) and its last write time. SelectionChanged puts the
    ''' directory back from CurrentType.
    ''' </summary>
    Private Class FileEntry
        Public sFileName As String
        Public dFileDate As DateTime
    End Class

    ' ===========================================================================
    Private Sub diaExistTmpAudio_Load1(sender As Object, e As EventArgs) Handles MyBase.Load
        ' ===========================================================================

        dgvFileList.Columns.Add("ColFile", "FileName")
        ' Column order matters here. SelectionChanged reads the file name by index 0, while
        ' SelectLastUsedPage reads it by the name "ColFile".
        dgvFileList.Columns.Add("ColDate", "Last Saved")

        ' Runs with whatever CurrentType the caller assigned and whatever text the filter box
        ' holds at load time.
        diaExistTmpAudio_Initialize()

    End Sub

    ' ===========================================================================
    Private Sub diaExistTmpAudio_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' ===========================================================================

        txtFilterNames.Focus()

    End Sub

    ' ===========================================================================
    Private Sub tmrAutoClose_Tick(sender As Object, e As EventArgs) Handles tmrAutoClose.Tick
        ' ===========================================================================

        If iAutoCloseDelay <= 5 Then
            ' The title changes only in the last ticks. Starting from 30, the title shows [5] down
            ' to [0]. The tick that shows [0] then drops the count to -1 and closes, so 31 ticks
            ' elapse in total.
            Me.Text = "Select Existing... - AutoClose in [" & iAutoCloseDelay.ToString() & "] Seconds."
        End If
        ' The Short suffix keeps the arithmetic in Short and avoids widening to Integer.
        iAutoCloseDelay -= 1S
        ' Stops the timer before closing so that no further tick can call OK_Button_Sub again.
        If iAutoCloseDelay < 0 Then
            tmrAutoClose.Enabled = False
            ' Auto-close goes through the same check as the OK button. It yields OK only if a
            ' row's path is filled in, and Cancel otherwise.
            OK_Button_Sub()
        End If

    End Sub

    ' ===========================================================================
    Private Sub dgvFileList_MouseClick(sender As Object, e As MouseEventArgs) Handles dgvFileList.MouseClick
        ' ===========================================================================
        tmrAutoClose.Enabled = False
    End Sub

    ' ===========================================================================
    Private Sub dgvFileList_MouseWheel(sender As Object, e As MouseEventArgs) Handles dgvFileList.MouseWheel
        ' ===========================================================================
        tmrAutoClose.Enabled = False
    End Sub

    ' ===========================================================================
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' ===========================================================================
        OK_Button_Sub()
    End Sub

    ' ===========================================================================
    Private Sub OK_Button_Sub()
        ' ===========================================================================

        If txtSelectedTemplatePath.Text <> "" Then
            ' Setting DialogResult closes a modal dialog. The caller reads the chosen path from
            ' txtSelectedTemplatePath.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Else
            ' An empty path means nothing was selected, so a press of OK is reported as Cancel
            ' instead.
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        End If

    End Sub


    ' ===========================================================================
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' ===========================================================================
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub


    ' ===========================================================================
    Private Sub diaExistTmpAudio_Initialize(Optional FType As FileType_ = FileType_.None)
        ' ===========================================================================
        If FType <> FileType_.None Then
            ' No caller here passes a type, so every reload uses the CurrentType the caller set.
            CurrentType = FType
        End If

        ' The path is cleared first so that a path from the previous listing cannot be accepted. A
        ' path comes back only when a row is selected in the rebuilt grid.
        txtSelectedTemplatePath.Text = ""
        lFullFileList.Clear()
        dgvFileList.Rows.Clear()

        ' Each loader receives the trimmed filter and wraps it in wildcards. A filter of "intro"
        ' becomes "*intro*.tmp", and an empty filter becomes "**.tmp", which lists every file.
        Select Case CurrentType
            Case FileType_.Template
                lblFilter.Text = "Filter Template Names"
                LoadTemplates(txtFilterNames.Text.Trim)
            Case FileType_.Audio
                lblFilter.Text = "Filter Audio Files"
                LoadAudioClip(txtFilterNames.Text.Trim)
            Case FileType_.ExternalCmd
                lblFilter.Text = "Filter Command Files"
                LoadCommands(txtFilterNames.Text.Trim)
            Case FileType_.ButtonPage
                lblFilter.Text = "Filter Button Pages"
                LoadButtonPages(txtFilterNames.Text.Trim)
            Case FileType_.Playlist_VideosImages
                lblFilter.Text = "Filter Video and Image Playlists"
                LoadPlaylists_Video(txtFilterNames.Text.Trim)
            Case FileType_.Playlist_Templates
                lblFilter.Text = "Filter Template Playlists"
                LoadPlaylists_Templates(txtFilterNames.Text.Trim)
            Case FileType_.Playlist_Audio
                lblFilter.Text = "Filter Audio Playlists"
                LoadPlaylists_Audio(txtFilterNames.Text.Trim)
        End Select

        ' The grid is filled only from lFullFileList, so loaders never touch the grid directly.
        PopulateDataGrid()
    End Sub


    ''' <summary>
    ''' Adds one row per non-null entry. The date cell holds the DateTime value itself rather than a
    ''' formatted string.
    ''' </summary>
    Private Sub PopulateDataGrid()
        For i As Integer = 0 To lFullFileList.Count - 1
            If lFullFileList(i) IsNot Nothing Then
                With lFullFileList(i)
                    dgvFileList.Rows.Add(.sFileName, .dFileDate)
                End With
            End If
        Next

        ' Preselection and single-match acceptance apply only to button pages. The other types
        ' wait for the user.
        If CurrentType = FileType_.ButtonPage Then
            If Not String.IsNullOrEmpty(sLastUsedButtonPage) Then ' A page is passed in
                If sLastUsedButtonPage.EndsWith(".btn") Then ' And its valid ending
                    If IO.File.Exists(sLastUsedButtonPage) Then ' And its valid and exists
                        SelectLastUsedPage(sLastUsedButtonPage)
                    End If
                End If
            End If
            ' Selecting the row fires SelectionChanged, which fills txtSelectedTemplatePath before
            ' OK_Button_Sub checks it. With a filter that leaves exactly one page, the dialog
            ' returns OK at once.
            If dgvFileList.Rows.Count = 1 Then ' And if only one item, go ahead and select if
                dgvFileList.Rows(0).Selected = True
                OK_Button_Sub()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears every selection, then selects and scrolls to the first row whose ColFile text equals
    ''' the file name taken from sPath. If no row matches, it falls back to row 0. If any guard
    ''' fails (empty path, missing file, empty grid or a non-.btn name), the selection is left as it
    ''' was.
    ''' </summary>
    Private Sub SelectLastUsedPage(ByVal sPath As String)
        If Not String.IsNullOrEmpty(sPath) Then ' Path IS passed in
            If IO.File.Exists(sPath) Then ' file exists
                If dgvFileList.Rows.Count > 0 Then ' and we have rows, lets look
                    ' Rows hold names only, so the full path is reduced to its file name before
                    ' comparing. For example, "...\ButtonPages\Main.btn" becomes "Main.btn".
                    Dim sFileNameOnly As String = System.IO.Path.GetFileName(sPath)
                    If Not String.IsNullOrEmpty(sFileNameOnly) Then
                        If sFileNameOnly.EndsWith(".btn") Then
                            For Each DGVR As DataGridViewRow In dgvFileList.Rows
                                DGVR.Selected = False
                            Next
                            Dim bWasFound As Boolean = False
                            For Each DGVR As DataGridViewRow In dgvFileList.Rows
                                Try
                                    ' A row with no value is skipped rather than failing on
                                    ' ToString.
                                    If DGVR.Cells("ColFile").Value IsNot Nothing Then
                                        If DGVR.Cells("ColFile").Value.ToString() = sFileNameOnly Then ' got it....
                                            DGVR.Selected = True
                                            bWasFound = True
                                            ' Ensure scroll is to this row.
                                            dgvFileList.FirstDisplayedScrollingRowIndex = DGVR.Index
                                            ' Only the first matching row is selected.
                                            Exit For
                                        End If
                                    End If
                                Catch ex As Exception

                                End Try
                            Next
                            If bWasFound = False Then ' for some reason the last used file was not found in pages directory.
                                ' Row 0 is safe to use here because the outer check confirmed that
                                ' at least one row exists.
                                dgvFileList.Rows(0).Selected = True ' reset to 1st row selected for safety
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ' ===========================================================================
    Private Function BuildMediaFolder(ByVal sFolderName As String, ByRef sReturnFullPath As String) As Boolean
        ' ===========================================================================

        Dim bHasError As Boolean

        ' MediaDir is shared state, and this call permanently adds the trailing backslash to it.
        ' SelectionChanged joins MediaDir and a folder name with no separator, so it depends on a
        ' loader having run this first.
        If Not MediaDir.EndsWith("\") Then
            MediaDir = MediaDir & "\"
        End If

        ' The folders
        sReturnFullPath = MediaDir & sFolderName
        ' A missing folder is created so that a first-time user gets an empty list instead of an
        ' error. Because CreateDirectory can fail, the result is reported through the return value
        ' rather than thrown.
        If Not System.IO.Directory.Exists(sReturnFullPath) Then
            Try
                System.IO.Directory.CreateDirectory(sReturnFullPath)
            Catch ex As Exception
                bHasError = True
            End Try
        End If

        ' On False, callers skip listing entirely, leaving lFullFileList empty.
        If bHasError Then
            Return (False)
        Else
            Return (True)
        End If

    End Function

    ' ===========================================================================
    Private Sub LoadTemplates(ByVal sFilter As String)
        ' ===========================================================================
        Dim sReturnFullPath As String = String.Empty

        ' Every loader follows the same steps: ensure the folder exists, list the files matching
        ' the pattern, wrap each one in a FileInfo, and add a FileEntry with its name and last
        ' write time.
        If BuildMediaFolder("Templates", sReturnFullPath) Then
            Dim sFiles() As String = Nothing
            Try
                sFiles = System.IO.Directory.GetFiles(sReturnFullPath, "*" & sFilter & "*.tmp")
            Catch ex As Exception
                sFiles = Nothing
            End Try

            ' A failed GetFiles leaves sFiles as Nothing, and the list simply stays empty.
            If sFiles IsNot Nothing Then
                ' Add to FileList
                For i As Integer = 0 To sFiles.Length - 1
                    Dim FInfo As System.IO.FileInfo
                    Try
                        FInfo = New System.IO.FileInfo(sFiles(i))
                    Catch ex As Exception
                        FInfo = Nothing
                    End Try
                    If FInfo IsNot Nothing Then
                        Dim fe As FileEntry = Nothing
                        Try
                            fe = New FileEntry
                        Catch ex As Exception
                            fe = Nothing
                        End Try
                        If fe IsNot Nothing Then
                            ' Only the name is stored, and the path is rebuilt on selection.
                            fe.sFileName = FInfo.Name
                            fe.dFileDate = FInfo.LastWriteTime
                            lFullFileList.Add(fe)
                        End If
                    End If
                Next
            End If
        End If

    End Sub

    ' ===========================================================================
    Private Sub LoadAudioClip(ByVal sFilter As String)
        ' ===========================================================================
        Dim sReturnFullPath As String = String.Empty

        ' Audio merges two patterns, with every .wav first and then every .mp3. The merged list is
        ' not re-sorted by date.
        If BuildMediaFolder("Audio", sReturnFullPath) Then

            Dim sFiles_Wav() As String = Nothing
            Try
                sFiles_Wav = System.IO.Directory.GetFiles(sReturnFullPath, "*" & sFilter & "*.wav")
            Catch ex As Exception
                sFiles_Wav = Nothing
            End Try

            Dim sFiles_Mp3() As String = Nothing
            Try
                sFiles_Mp3 = System.IO.Directory.GetFiles(sReturnFullPath, "*" & sFilter & "*.mp3")
            Catch ex As Exception
                sFiles_Mp3 = Nothing
            End Try

            ' Replacing Nothing with empty arrays lets the size arithmetic below work even when a
            ' search failed.
            If sFiles_Wav Is Nothing Then sFiles_Wav = New String() {}
            If sFiles_Mp3 Is Nothing Then sFiles_Mp3 = New String() {}

            ' VB array bounds are upper indices, so the size is Length sum minus 1. With 3 wav and
            ' 2 mp3 files this gives New String(4), which has 5 slots: wav files fill 0-2 and mp3
            ' files fill 3-4. With no files at all, the bound is -1, which gives an empty array.
            Dim sFiles() As String = New String(sFiles_Wav.Length + sFiles_Mp3.Length - 1) {}
            If sFiles_Wav IsNot Nothing Then
                sFiles_Wav.CopyTo(sFiles, 0)
            End If
            If sFiles_Mp3 IsNot Nothing Then
                ' Copying at offset sFiles_Wav.Length places the mp3 files right after the wav
                ' files.
                sFiles_Mp3.CopyTo(sFiles, sFiles_Wav.Length)
            End If

            If sFiles IsNot Nothing Then
                ' Add to FileList
                For i As Integer = 0 To sFiles.Length - 1
                    Dim FInfo As System.IO.FileInfo = Nothing
                    Try
                        FInfo = New System.IO.FileInfo(sFiles(i))
                    Catch ex As Exception
                        FInfo = Nothing
                    End Try
                    If FInfo IsNot Nothing Then
                        Dim fe As FileEntry = Nothing
                        Try
                            fe = New FileEntry
                        Catch ex As Exception
                            fe = Nothing
                        End Try
                        If fe IsNot Nothing Then
                            fe.sFileName = FInfo.Name
                            fe.dFileDate = FInfo.LastWriteTime
                            lFullFileList.Add(fe)
                        End If
                    End If
                Next
            End If
        End If

    End Sub

    ' ===========================================================================
    Private Sub LoadCommands(ByVal sFilter As String)
        ' ===========================================================================

        Dim sReturnFullPath As String = String.Empty

        ' Command files combine .ext and .prc matches, using the same merge as the audio loader:
        ' every .ext file comes first.
        If BuildMediaFolder("ExternalCmds", sReturnFullPath) Then

            Dim sFiles_Ext() As String = Nothing
            Try
                sFiles_Ext = System.IO.Directory.GetFiles(sReturnFullPath, "*" & sFilter & "*.ext")
            Catch ex As Exception
                sFiles_Ext = Nothing
            End Try

            Dim sFiles_Prc() As String = Nothing
            Try
                sFiles_Prc = System.IO.Directory.GetFiles(sReturnFullPath, "*" & sFilter & "*.prc")
            Catch ex As Exception
                sFiles_Prc = Nothing
            End Try

            If sFiles_Ext Is Nothing Then sFiles_Ext = New String() {}
            If sFiles_Prc Is Nothing Then sFiles_Prc = New String() {}

            ' The same sizing applies here. For example, 1 .ext and 0 .prc files give New
            ' String(0), a single slot.
            Dim sFiles() As String = New String(sFiles_Ext.Length + sFiles_Prc.Length - 1) {}
            If sFiles_Ext IsNot Nothing Then
                sFiles_Ext.CopyTo(sFiles, 0)
            End If
            If sFiles_Prc IsNot Nothing Then
                sFiles_Prc.CopyTo(sFiles, sFiles_Ext.Length)
            End If

            If sFiles IsNot Nothing Then
                ' Add to FileList
                For i As Integer = 0 To sFiles.Length - 1
                    Dim FInfo As System.IO.FileInfo = Nothing
                    Try
                        FInfo = New System.IO.FileInfo(sFiles(i))
                    Catch ex As Exception
                        FInfo = Nothing
                    End Try
                    If FInfo IsNot Nothing Then
                        Dim fe As FileEntry = Nothing
                        Try
                            fe = New FileEntry
                        Catch ex As Exception
                            fe = Nothing
                        End Try
                        If fe IsNot Nothing Then
                            fe.sFileName = FInfo.Name
                            fe.dFileDate = FInfo.LastWriteTime
                            lFullFileList.Add(fe)
                        End If
                    End If
                Next
            End If
        End If

    End Sub

    ' ===========================================================================
    Private Sub LoadButtonPages(ByVal sFilter As String)
        ' ===========================================================================

        Dim bHasError As Boolean = False
        Dim sReturnFullPath As String = String.Empty
        ' Uses DirectoryInfo rather than Directory so that FileInfo objects come back directly for
        ' sorting by date.
        If BuildMediaFolder("ButtonPages", sReturnFullPath) Then

            Dim dInfo As System.IO.DirectoryInfo = Nothing
            Try
                dInfo = New System.IO.DirectoryInfo(sReturnFullPath)
            Catch ex As Exception
                bHasError = True
            End Try

            If Not bHasError Then
                ' Example: a filter of "live" gives "*live*.btn".
                Dim sFilterName As String = "*" & sFilter & "*.btn"
                Dim SortedFileList As System.IO.FileInfo() = Nothing
                Try
                    SortedFileList = dInfo.GetFiles(sFilterName)
                Catch ex As Exception
                    bHasError = True
                End Try

                If Not bHasError Then
                    ' The query is deferred. The ordering actually runs when the For Each below
                    ' enumerates it, and the For Each enumerates this Object late-bound.
                    Dim sortedResults As Object = Nothing
                    Try
                        ' Newest first, so the most recently saved page heads the list.
                        sortedResults = From f As System.IO.FileInfo In SortedFileList Order By f.LastWriteTime Descending
                    Catch ex As Exception
                        bHasError = True
                    End Try

                    If Not bHasError Then
                        For Each file As System.IO.FileInfo In sortedResults
                            If file IsNot Nothing Then
                                Dim fe As FileEntry = Nothing
                                Try
                                    fe = New FileEntry
                                Catch ex As Exception
                                    fe = Nothing
                                End Try
                                If fe IsNot Nothing Then
                                    fe.sFileName = file.Name
                                    fe.dFileDate = file.LastWriteTime
                                    lFullFileList.Add(fe)
                                End If
                            End If
                        Next

                        ' The countdown starts only after a button-page listing succeeds. Because
                        ' every reload passes through here, typing in the filter re-enables the
                        ' timer even after a mouse action stopped it.
                        tmrAutoClose.Enabled = True
                    End If
                End If
            End If
        End If

    End Sub


    ' ===========================================================================
    Private Sub LoadPlaylists_Video(ByVal sFilter As String)
        ' ===========================================================================

        Dim sReturnFullPath As String = String.Empty

        ' All three playlist kinds share the PlayLists folder and differ only in extension: .plV
        ' for videos and images, .plB for templates and .plA for audio.
        If BuildMediaFolder("PlayLists", sReturnFullPath) Then
            Dim sFiles() As String = Nothing
            Try
                sFiles = System.IO.Directory.GetFiles(sReturnFullPath, "*" & sFilter & "*.plV")
            Catch ex As Exception
                sFiles = Nothing
            End Try

            If sFiles IsNot Nothing Then
                ' Add to FileList
                For i As Integer = 0 To sFiles.Length - 1
                    Dim FInfo As New System.IO.FileInfo(sFiles(i))
                    Try
                        FInfo = New System.IO.FileInfo(sFiles(i))
                    Catch ex As Exception
                        FInfo = Nothing
                    End Try
                    If FInfo IsNot Nothing Then
                        Dim fe As FileEntry = Nothing
                        Try
                            fe = New FileEntry
                        Catch ex As Exception
                            fe = Nothing
                        End Try
                        If fe IsNot Nothing Then
                            fe.sFileName = FInfo.Name
                            fe.dFileDate = FInfo.LastWriteTime
                            lFullFileList.Add(fe)
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    ' ===========================================================================
    Private Sub LoadPlaylists_Templates(ByVal sFilter As String)
        ' ===========================================================================

        Dim sReturnFullPath As String = String.Empty

        If BuildMediaFolder("PlayLists", sReturnFullPath) Then
            Dim sFiles() As String = Nothing
            Try
                ' .plB marks template playlists inside the shared PlayLists folder.
                sFiles = System.IO.Directory.GetFiles(sReturnFullPath, "*" & sFilter & "*.plB")
            Catch ex As Exception
                sFiles = Nothing
            End Try

            If sFiles IsNot Nothing Then
                ' Add to FileList
                For i As Integer = 0 To sFiles.Length - 1
                    Dim FInfo As New System.IO.FileInfo(sFiles(i))
                    Try
                        FInfo = New System.IO.FileInfo(sFiles(i))
                    Catch ex As Exception
                        FInfo = Nothing
                    End Try
                    If FInfo IsNot Nothing Then
                        Dim fe As FileEntry = Nothing
                        Try
                            fe = New FileEntry
                        Catch ex As Exception
                            fe = Nothing
                        End Try
                        If fe IsNot Nothing Then
                            fe.sFileName = FInfo.Name
                            fe.dFileDate = FInfo.LastWriteTime
                            lFullFileList.Add(fe)
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    ' ===========================================================================
    Private Sub LoadPlaylists_Audio(ByVal sFilter As String)
        ' ===========================================================================

        Dim sReturnFullPath As String = String.Empty

        If BuildMediaFolder("PlayLists", sReturnFullPath) Then
            Dim sFiles() As String = Nothing
            Try
                ' .plA marks audio playlists inside the shared PlayLists folder.
                sFiles = System.IO.Directory.GetFiles(sReturnFullPath, "*" & sFilter & "*.plA")
            Catch ex As Exception
                sFiles = Nothing
            End Try

            If sFiles IsNot Nothing Then
                ' Add to FileList
                For i As Integer = 0 To sFiles.Length - 1
                    Dim FInfo As New System.IO.FileInfo(sFiles(i))
                    Try
                        FInfo = New System.IO.FileInfo(sFiles(i))
                    Catch ex As Exception
                        FInfo = Nothing
                    End Try
                    If FInfo IsNot Nothing Then
                        Dim fe As FileEntry = Nothing
                        Try
                            fe = New FileEntry
                        Catch ex As Exception
                            fe = Nothing
                        End Try
                        If fe IsNot Nothing Then
                            fe.sFileName = FInfo.Name
                            fe.dFileDate = FInfo.LastWriteTime
                            lFullFileList.Add(fe)
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    ' ===========================================================================
    Private Sub dgvFileList_SelectionChanged(sender As Object, e As EventArgs) Handles dgvFileList.SelectionChanged
        ' ===========================================================================
        Dim bHasError As Boolean = False
        Dim sFullPath As String = ""

        ' Determine full path of directory
        Select Case CurrentType
            ' These folder names must stay in step with the names passed to BuildMediaFolder in
            ' the loaders, or the returned path will point to the wrong directory.
            Case FileType_.Template
                sFullPath = MediaDir & "Templates"
            Case FileType_.Audio
                sFullPath = MediaDir & "Audio"
            Case FileType_.ExternalCmd
                sFullPath = MediaDir & "ExternalCmds"
            Case FileType_.ButtonPage
                sFullPath = MediaDir & "ButtonPages"
            Case FileType_.Playlist_VideosImages, FileType_.Playlist_Templates, FileType_.Playlist_Audio
                sFullPath = MediaDir & "PlayLists"
        End Select
        ' CurrentType None matches no case, so nothing can be selected.
        If sFullPath = "" Then Exit Sub

        If dgvFileList.SelectedRows Is Nothing Then Exit Sub
        If dgvFileList.SelectedRows.Count <= 0 Then Exit Sub
        Dim SelectedRows As DataGridViewSelectedRowCollection = dgvFileList.SelectedRows
        ' Any selection other than exactly one row is ignored, and the previous path is kept.
        If SelectedRows.Count <> 1 Then Exit Sub

        Dim idx As Integer = SelectedRows.Item(0).Index

        Dim sFile As String = Nothing
        Try
            ' Column 0 is ColFile. A row with no value throws here, and the catch below turns that
            ' into a silent exit.
            sFile = dgvFileList.Item(0, idx).Value.ToString
        Catch ex As Exception
            bHasError = True
        End Try
        If bHasError Then Exit Sub

        If sFile.Trim <> "" Then
            ' Example: with MediaDir "D:\Media\" and the row "Main.btn" under ButtonPage, the path
            ' is "D:\Media\ButtonPages\Main.btn".
            Me.txtSelectedTemplatePath.Text = sFullPath & "\" & sFile
            ' Delete is offered only while a real file path is selected.
            btnDelete.Visible = True
        Else
            btnDelete.Visible = False
            Me.txtSelectedTemplatePath.Text = ""
        End If

    End Sub

    ' ===========================================================================
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        ' ===========================================================================
        Dim bHasErr As Boolean

        If txtSelectedTemplatePath.Text.Trim() <> "" Then

            ' The confirmation dialog's answer is read before Dispose, and only that stored value
            ' is used afterwards.
            Dim dlgConfirm As New diaMsgBox("Delete the File(s)?" & vbCrLf & "This cannot be undone!", "Confirm Delete", True, True, False, True, False, 1.0, diaMsgBox.FontSize.Font_16)
            Dim dlgAnswer As System.Windows.Forms.DialogResult = dlgConfirm.ShowDialog(Me)
            If dlgConfirm IsNot Nothing Then
                dlgConfirm.Dispose()
            End If
            ' Either OK or Yes counts as confirmation. The existence check keeps the call from
            ' acting on a path whose file has already gone.
            If (dlgAnswer = System.Windows.Forms.DialogResult.OK Or dlgAnswer = System.Windows.Forms.DialogResult.Yes) AndAlso IO.File.Exists(txtSelectedTemplatePath.Text.Trim()) Then

                bHasErr = False
                Try
                    ' The file is sent to the Recycle Bin rather than removed outright, and only
                    ' error dialogs from the file system are shown.
                    My.Computer.FileSystem.DeleteFile(txtSelectedTemplatePath.Text.Trim(), Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
                Catch ex As Exception
                    bHasErr = True
                    ' Failures are logged instead of shown, and the list is left as it was.
                    LOG.AddMSG("Error deleting Audio / Template / Playlist existing file", True)
                    If ex.Message IsNot Nothing Then
                        LOG.AddMSG(ex.Message, False)
                    End If
                End Try
                If bHasErr = False Then
                    ' Reloads with the current filter so that the deleted file disappears. This
                    ' also clears the stale path before any OK.
                    diaExistTmpAudio_Initialize()
                End If
            End If
        End If

    End Sub

    ' ===========================================================================
    Private Sub pbxSearch_Click(sender As Object, e As EventArgs) Handles pbxSearch.Click
        ' ===========================================================================
        FilterResults()
    End Sub

    ' ===========================================================================
    Private Sub txtFilterNames_KeyDown(sender As Object, e As KeyEventArgs) Handles txtFilterNames.KeyDown
        ' ===========================================================================
        If e.KeyCode = Keys.Enter Then
            ' Enter forces a reload even with an empty filter, which is the way to bring the full
            ' list back.
            FilterResults()
        End If
    End Sub

    ' ===========================================================================
    Private Sub txtFilterNames_TextChanged(sender As Object, e As EventArgs) Handles txtFilterNames.TextChanged
        ' ===========================================================================
        If txtFilterNames.Text <> "" Then
            ' Clearing the box does not reload. After filtering to "live" and deleting the text,
            ' the narrowed list stays until Enter or the search icon is used.
            FilterResults()
        End If
    End Sub

    ' ===========================================================================
    Private Sub FilterResults()
        ' ===========================================================================
        diaExistTmpAudio_Initialize()
    End Sub

End Class
