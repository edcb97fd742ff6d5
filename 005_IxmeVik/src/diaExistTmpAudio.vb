' Shows a modal picker that lists saved media files of one kind (templates, audio clips, command
' files, button pages or one of three playlist kinds) from a subfolder of MediaDir. The user
' narrows the list with a name filter, and the dialog returns the chosen file's full path in
' txtSelectedTemplatePath with an OK result. The caller sets CurrentType, and for button pages
' sLastUsedButtonPage, before the form loads. Load builds the grid columns and calls
' diaExistTmpAudio_Initialize, which clears state, runs the matching Load* method to fill
' lFullFileList, and hands that list to PopulateDataGrid for display. Selecting a row rebuilds the
' full path from CurrentType's folder, and files can be sent to the recycle bin by button or by
' dragging a row onto the trash button, after which buttons pointing at the file are cleared and
' the list is reloaded. For button pages a countdown timer ends the dialog by itself unless the
' user clicks or scrolls the grid.
Imports System.IO

Public Class diaExistTmpAudio
    ''' <summary>
    ''' Decides which folder, extensions and labels every other method uses. It must be set before
    ''' Load runs, because Initialize is called from Load without an argument and so keeps whatever
    ''' value is here.
    ''' </summary>
    Public CurrentType As FileType_
    ''' <summary>
    ''' Full path of the button page used last. PopulateDataGrid preselects its row only when it
    ''' ends in ".btn" (a case-sensitive check) and still exists on disk.
    ''' </summary>
    Public sLastUsedButtonPage As String = String.Empty

    ''' <summary>
    ''' Rebuilt from disk on every Initialize and holding only entries that match the current
    ''' filter, so the grid itself does no filtering in memory.
    ''' </summary>
    Private lFullFileList As New List(Of FileEntry)
    ''' <summary>
    ''' Counts timer ticks left before auto-close. LoadButtonPages re-enables the timer on every
    ''' reload, and this count is not reset there, so the countdown resumes from its current value.
    ''' </summary>
    Private iAutoCloseDelay As Int16 = 30

    ''' <summary>
    ''' One listed file: the bare name shown in the ColFile column and the last write time shown
    ''' under "Last Saved".
    ''' </summary>
    Private Class FileEntry
        Public sFileName As String
        Public dFileDate As Date
    End Class

    ''' <summary>
    ''' Kind of file the dialog lists; each value maps to a MediaDir subfolder and to one or two
    ''' extensions in the Load* methods.
    ''' </summary>
    Public Enum FileType_
        Template = 0
        Audio = 1
        ExternalCmd = 2
        ButtonPage = 3
        Playlist_VideosImages = 4
        Playlist_Templates = 5
        Playlist_Audio = 6

        ''' <summary>
        ''' Sentinel for Initialize's optional parameter meaning "keep CurrentType". As the value of
        ''' CurrentType itself it matches no case, so the grid stays empty and no path is set.
        ''' </summary>
        None = 99
    End Enum

    ''' <summary>
    ''' Columns are added here, before Initialize adds rows. The first column is read by index 0 in
    ''' the selection and drag code and by the name "ColFile" in SelectLastUsedPage, so their order
    ''' and names must stay as they are.
    ''' </summary>
    Private Sub diaExistTmpAudio_Load1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        glob_SetupDatagridStyle()
        dgvFileList.BackgroundColor = _ObraVia_Black
        dgvFileList.ColumnHeadersDefaultCellStyle = glob_DataGridViewColumnStyle
        dgvFileList.DefaultCellStyle = glob_DataGridViewCellStyle
        dgvFileList.GridColor = _ObraVia_DarkGrey

        dgvFileList.Columns.Add("ColFile", "FileName")
        dgvFileList.Columns.Add("ColDate", "Last Saved")

        ' Lets rows dragged out of the grid be dropped on the trash button, which then runs
        ' btnDelete_DragDrop.
        btnDelete.AllowDrop = True
        diaExistTmpAudio_Initialize()
    End Sub

    ''' <summary>
    ''' Puts the caret in the filter box once the dialog is visible, so typing narrows the list at
    ''' once.
    ''' </summary>
    Private Sub diaExistTmpAudio_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        txtFilterNames.Focus()
    End Sub

    ''' <summary>
    ''' Worked count from 30: the title starts showing the countdown at 5, then 4, 3, 2, 1 and 0.
    ''' The tick that turns 0 into -1 stops the timer and calls OK_Button_Sub, which is the 31st
    ''' tick after enabling. Whether that ends as OK or Cancel depends on whether a path is set at
    ''' that moment.
    ''' </summary>
    Private Sub tmrAutoClose_Tick(sender As Object, e As EventArgs) Handles tmrAutoClose.Tick
        If iAutoCloseDelay <= 5 Then Me.Text = "Select Existing... - AutoClose in [" & iAutoCloseDelay.ToString & "] Seconds."
        iAutoCloseDelay -= 1
        If iAutoCloseDelay < 0 Then
            tmrAutoClose.Enabled = False
            OK_Button_Sub()
        End If
    End Sub

    ''' <summary>
    ''' Any click in the grid stops the countdown until a reload re-enables it.
    ''' </summary>
    Private Sub dgvFileList_MouseClick(sender As Object, e As MouseEventArgs) Handles dgvFileList.MouseClick
        tmrAutoClose.Enabled = False
    End Sub

    Private Sub dgvFileList_MouseWheel(sender As Object, e As MouseEventArgs) Handles dgvFileList.MouseWheel
        tmrAutoClose.Enabled = False        'user overriding..

    End Sub


    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        OK_Button_Sub()

    End Sub

    ''' <summary>
    ''' The result is decided by the path box alone, which this form fills in
    ''' dgvFileList_SelectionChanged. With a path the dialog ends as OK, otherwise as Cancel.
    ''' Setting DialogResult closes a form shown with ShowDialog.
    ''' </summary>
    Private Sub OK_Button_Sub()
        If txtSelectedTemplatePath.Text <> "" Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Reloads everything from scratch. Passing a FileType_ switches the kind, while leaving it at
    ''' None keeps CurrentType. The path box is cleared first so a stale selection cannot survive
    ''' the reload. The matching Load* method then reads the folder using the trimmed filter text,
    ''' and PopulateDataGrid shows the result.
    ''' </summary>
    Private Sub diaExistTmpAudio_Initialize(Optional FType As FileType_ = FileType_.None)
        If FType <> FileType_.None Then CurrentType = FType
        txtSelectedTemplatePath.Text = ""
        lFullFileList.Clear()
        dgvFileList.Rows.Clear()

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

        PopulateDataGrid()
    End Sub

    ''' <summary>
    ''' Copies lFullFileList into the grid in list order. Button pages therefore appear newest
    ''' first, and other kinds appear in the order Directory.GetFiles returned them.
    ''' </summary>
    Private Sub PopulateDataGrid()
        Dim i As Integer = 0

        For i = 0 To lFullFileList.Count - 1
            If lFullFileList(i) IsNot Nothing Then
                With lFullFileList(i)
                    dgvFileList.Rows.Add(.sFileName, .dFileDate)
                End With
            End If
        Next

        ' Button pages only: first try to preselect the last used page, then, if the filter left
        ' exactly one row, select it and close.
        If CurrentType = FileType_.ButtonPage Then

            If Not String.IsNullOrEmpty(sLastUsedButtonPage) Then
                If sLastUsedButtonPage.EndsWith(".btn") Then        'only set if Button Page format...
                    If glob_FileExists(sLastUsedButtonPage) Then 'only set if the page still exists...
                        SelectLastUsedPage(sLastUsedButtonPage)
                    End If
                End If
            End If

            ' Selecting row 0 raises SelectionChanged, which fills the path box, so OK_Button_Sub
            ' returns OK with that page. With zero or several rows the dialog stays open.
            If dgvFileList.Rows.Count = 1 Then        'If only one, select it and close automatically..
                dgvFileList.Rows(0).Selected = True
                OK_Button_Sub()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Matches by bare file name against the ColFile column, because rows hold names without
    ''' folders. For example, a path ending in "\ButtonPages\Show1.btn" selects the row whose name
    ''' is "Show1.btn".
    ''' </summary>
    Private Sub SelectLastUsedPage(ByVal sPath As String)
        If Not String.IsNullOrEmpty(sPath) Then
            Try
                If Not glob_FileExists(sPath) Then Exit Sub
            Catch ex As Exception
                Exit Sub
            End Try

            If dgvFileList.Rows.Count > 0 Then
                Dim sFileName As String = System.IO.Path.GetFileName(sPath)
                If Not String.IsNullOrEmpty(sFileName) Then
                    If sFileName.EndsWith(".btn") Then

                        ' All rows are deselected first so the found row ends up as the only
                        ' selected one. SelectionChanged needs this because it ignores multi-row
                        ' selections.
                        For Each row As DataGridViewRow In dgvFileList.Rows
                            row.Selected = False
                        Next

                        Dim bPageFound As Boolean = False
                        For Each row As DataGridViewRow In dgvFileList.Rows
                            Try
                                If row.Cells("ColFile").Value IsNot Nothing Then
                                    If row.Cells("ColFile").Value.ToString = sFileName Then
                                        row.Selected = True
                                        bPageFound = True
                                        ' Scrolls the match into view, since it may sit far down a
                                        ' long list.
                                        dgvFileList.FirstDisplayedScrollingRowIndex = row.Index
                                        Exit For
                                    End If
                                End If
                            Catch ex As Exception

                            End Try
                        Next

                        ' When the last page is not in the filtered list, row 0 is selected
                        ' instead so that something is chosen.
                        If Not bPageFound Then
                            dgvFileList.Rows(0).Selected = True
                        End If

                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Makes MediaDir end with a backslash, changing the shared MediaDir itself, then returns
    ''' MediaDir plus the folder name through sReturnFullPath, creating that folder if it is
    ''' missing. It returns False only when creation throws, and the Load* methods then leave the
    ''' list empty.
    ''' </summary>
    Private Function BuildMediaFolder(ByVal sFolderName As String, ByRef sReturnFullPath As String) As Boolean

        ' Other code in this form builds paths as MediaDir & "Templates" with no separator, so it
        ' relies on this append having already run during the load.
        If Not MediaDir.EndsWith("\") Then MediaDir &= "\"
        sReturnFullPath = MediaDir & sFolderName

        Dim bError As Boolean
        If Not Directory.Exists(sReturnFullPath) Then
            Try
                Directory.CreateDirectory(sReturnFullPath)
            Catch ex As Exception
                bError = True
            End Try
        End If

        If bError Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' The pattern "*" &amp; filter &amp; "*.tmp" matches names that contain the filter anywhere
    ''' before the extension. Filter "news" gives "*news*.tmp", and an empty filter gives "**.tmp",
    ''' which lists every template. A failure in listing yields an empty list rather than an error.
    ''' </summary>
    Private Sub LoadTemplates(ByVal sFilter As String)
        Dim sMediaDir As String = String.Empty

        If Me.BuildMediaFolder("Templates", sMediaDir) Then

            Dim sFiles() As String = Nothing
            Try
                sFiles = Directory.GetFiles(sMediaDir, "*" & sFilter & "*.tmp")
            Catch ex As Exception
                sFiles = Nothing
            End Try

            If sFiles IsNot Nothing Then
                Dim ifile As Integer
                For ifile = 0 To sFiles.Length - 1
                    Dim fi As FileInfo
                    Try
                        ' A file that cannot be described is skipped, and the rest of the list
                        ' still loads.
                        fi = New FileInfo(sFiles(ifile))
                    Catch ex As Exception
                        fi = Nothing
                    End Try

                    If fi IsNot Nothing Then
                        Dim fe As FileEntry = Nothing

                        Try
                            fe = New FileEntry
                        Catch ex As Exception
                            fe = Nothing
                        End Try

                        If fe IsNot Nothing Then
                            fe.sFileName = fi.Name
                            fe.dFileDate = fi.LastWriteTime
                            lFullFileList.Add(fe)
                        End If
                    End If

                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same filter pattern as LoadTemplates, run once for .wav and once for .mp3, with the two
    ''' results merged.
    ''' </summary>
    Private Sub LoadAudioClip(ByVal sFilter As String)
        Dim sMediaDir As String = String.Empty

        If Me.BuildMediaFolder("Audio", sMediaDir) Then

            Dim sWAVfiles() As String = Nothing
            Try
                sWAVfiles = Directory.GetFiles(sMediaDir, "*" & sFilter & "*.wav")
            Catch ex As Exception
                sWAVfiles = Nothing
            End Try

            Dim SMP3files() As String = Nothing
            Try
                SMP3files = Directory.GetFiles(sMediaDir, "*" & sFilter & "*.mp3")
            Catch ex As Exception
                SMP3files = Nothing
            End Try

            ' Merges both arrays into one. With 3 WAV and 2 MP3 files, sAllFiles has 5 slots, with
            ' the WAVs at 0 to 2 and the MP3s copied from index 3. With none of either the upper
            ' bound is -1, giving an empty array and no loop passes. A failed search counts as
            ' zero files rather than stopping the other.
            Dim iWAVCount As Integer = If(sWAVfiles IsNot Nothing, sWAVfiles.Length, 0)
            Dim iMP3Count As Integer = If(SMP3files IsNot Nothing, SMP3files.Length, 0)
            Dim sAllFiles(iWAVCount + iMP3Count - 1) As String
            If sWAVfiles IsNot Nothing Then sWAVfiles.CopyTo(sAllFiles, 0)
            If SMP3files IsNot Nothing Then SMP3files.CopyTo(sAllFiles, iWAVCount)

            If sAllFiles IsNot Nothing Then

                Dim ifile As Integer
                For ifile = 0 To sAllFiles.Length - 1
                    Dim fi As FileInfo = Nothing
                    Try
                        fi = New FileInfo(sAllFiles(ifile))
                    Catch ex As Exception
                        fi = Nothing
                    End Try

                    If fi IsNot Nothing Then
                        Dim fe As FileEntry = Nothing

                        Try
                            fe = New FileEntry
                        Catch ex As Exception
                            fe = Nothing
                        End Try

                        If fe IsNot Nothing Then
                            fe.sFileName = fi.Name
                            fe.dFileDate = fi.LastWriteTime
                            lFullFileList.Add(fe)
                        End If
                    End If

                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lists .ext and .prc command files from ExternalCmds, merged the same way as audio with the
    ''' .ext entries first.
    ''' </summary>
    Private Sub LoadCommands(ByVal sFilter As String)
        Dim sMediaDir As String = String.Empty

        If BuildMediaFolder("ExternalCmds", sMediaDir) Then

            'Look for .ext and .prc file types
            Dim sEXTfiles() As String = Nothing
            Dim sPRCfiles() As String = Nothing

            Try
                sEXTfiles = Directory.GetFiles(sMediaDir, "*" & sFilter & "*.ext")
            Catch ex As Exception
                sEXTfiles = Nothing
            End Try

            Try
                sPRCfiles = Directory.GetFiles(sMediaDir, "*" & sFilter & "*.prc")
            Catch ex As Exception
                sPRCfiles = Nothing
            End Try

            'Merge the lists...
            Dim iEXTCount As Integer = If(sEXTfiles IsNot Nothing, sEXTfiles.Length, 0)
            Dim iPRCCount As Integer = If(sPRCfiles IsNot Nothing, sPRCfiles.Length, 0)
            Dim sAllFiles(iEXTCount + iPRCCount - 1) As String
            If sEXTfiles IsNot Nothing Then sEXTfiles.CopyTo(sAllFiles, 0)
            If sPRCfiles IsNot Nothing Then sPRCfiles.CopyTo(sAllFiles, iEXTCount)

            If sAllFiles IsNot Nothing Then

                Dim ifile As Integer
                For ifile = 0 To sAllFiles.Length - 1
                    Dim fi As FileInfo = Nothing
                    Try
                        fi = New FileInfo(sAllFiles(ifile))
                    Catch ex As Exception
                        fi = Nothing
                    End Try

                    If fi IsNot Nothing Then
                        Dim fe As FileEntry = Nothing

                        Try
                            fe = New FileEntry
                        Catch ex As Exception
                            fe = Nothing
                        End Try

                        If fe IsNot Nothing Then
                            fe.sFileName = fi.Name
                            fe.dFileDate = fi.LastWriteTime
                            lFullFileList.Add(fe)
                        End If
                    End If

                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike the other loaders, this one sorts by last write time with the newest first, and it
    ''' starts the auto-close timer. Each step sets bError on failure and all later steps are
    ''' skipped, leaving the list empty and the timer off.
    ''' </summary>
    Private Sub LoadButtonPages(ByVal sFilter As String)
        Dim bError As Boolean = False
        Dim sMediaDir As String = String.Empty

        If BuildMediaFolder("ButtonPages", sMediaDir) Then

            Dim diInfo As DirectoryInfo = Nothing
            Try
                diInfo = New DirectoryInfo(sMediaDir)
            Catch ex As Exception
                bError = True
            End Try
            
            If Not bError Then

                Dim sFilterStr As String = "*" & sFilter & "*.btn"

                Dim FileInfos() As FileInfo = Nothing
                Try
                    FileInfos = diInfo.GetFiles(sFilterStr)
                Catch ex As Exception
                    bError = True
                End Try
                
                If Not bError Then

                    'Sort the files by Date & Time...
                    Dim ItemSorted As Object = Nothing
                    Try
                        ' Orders by LastWriteTime descending, so the most recently saved page
                        ' comes first in the grid.
                        ItemSorted = From f As FileInfo In FileInfos Order By f.LastWriteTime Descending
                    Catch ex As Exception
                        bError = True
                    End Try

                    If Not bError Then

                        For Each fiInfo As FileInfo In CType(ItemSorted, System.Collections.IEnumerable)
                            If fiInfo IsNot Nothing Then
                                Dim fe As FileEntry = Nothing
                                Try
                                    fe = New FileEntry
                                Catch ex As Exception
                                    fe = Nothing
                                End Try

                                If fe IsNot Nothing Then
                                    fe.sFileName = fiInfo.Name
                                    fe.dFileDate = fiInfo.LastWriteTime
                                    lFullFileList.Add(fe)
                                End If
                            End If
                        Next

                        ' Runs on every successful button-page load, including reloads from the
                        ' filter box, so typing restarts a countdown that a click had stopped.
                        tmrAutoClose.Enabled = True
                    End If
                    
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Video and image playlists share the PlayLists folder with the other playlist kinds and are
    ''' told apart only by the .plV extension.
    ''' </summary>
    Private Sub LoadPlaylists_Video(ByVal sFilter As String)
        Dim sMediaDir As String = String.Empty

        If BuildMediaFolder("PlayLists", sMediaDir) Then

            'Look for .pl file types
            Dim sPLfiles() As String = Nothing
            Try
                sPLfiles = Directory.GetFiles(sMediaDir, "*" & sFilter & "*.plV")
            Catch ex As Exception
                sPLfiles = Nothing
            End Try

            If sPLfiles IsNot Nothing Then

                Dim ifile As Integer
                For ifile = 0 To sPLfiles.Length - 1
                    Dim fi As New FileInfo(sPLfiles(ifile))

                    Try
                        fi = New FileInfo(sPLfiles(ifile))
                    Catch ex As Exception
                        fi = Nothing
                    End Try

                    If fi IsNot Nothing Then
                        Dim fe As FileEntry = Nothing

                        Try
                            fe = New FileEntry
                        Catch ex As Exception
                            fe = Nothing
                        End Try

                        If fe IsNot Nothing Then
                            fe.sFileName = fi.Name
                            fe.dFileDate = fi.LastWriteTime
                            lFullFileList.Add(fe)
                        End If
                    End If

                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Template playlists are the .plB files in the shared PlayLists folder.
    ''' </summary>
    Private Sub LoadPlaylists_Templates(ByVal sFilter As String)
        Dim sMediaDir As String = String.Empty

        If BuildMediaFolder("PlayLists", sMediaDir) Then

            'Look for .pl file types
            Dim sPLfiles() As String = Nothing
            Try
                sPLfiles = Directory.GetFiles(sMediaDir, "*" & sFilter & "*.plB")
            Catch ex As Exception
                sPLfiles = Nothing
            End Try

            If sPLfiles IsNot Nothing Then

                Dim ifile As Integer
                For ifile = 0 To sPLfiles.Length - 1
                    Dim fi As New FileInfo(sPLfiles(ifile))

                    Try
                        fi = New FileInfo(sPLfiles(ifile))
                    Catch ex As Exception
                        fi = Nothing
                    End Try

                    If fi IsNot Nothing Then
                        Dim fe As FileEntry = Nothing

                        Try
                            fe = New FileEntry
                        Catch ex As Exception
                            fe = Nothing
                        End Try

                        If fe IsNot Nothing Then
                            fe.sFileName = fi.Name
                            fe.dFileDate = fi.LastWriteTime
                            lFullFileList.Add(fe)
                        End If
                    End If

                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Audio playlists are the .plA files in the shared PlayLists folder.
    ''' </summary>
    Private Sub LoadPlaylists_Audio(ByVal sFilter As String)
        Dim sMediaDir As String = String.Empty

        If BuildMediaFolder("PlayLists", sMediaDir) Then

            'Look for .pl file types
            Dim sPLfiles() As String = Nothing
            Try
                sPLfiles = Directory.GetFiles(sMediaDir, "*" & sFilter & "*.plA")
            Catch ex As Exception
                sPLfiles = Nothing
            End Try

            If sPLfiles IsNot Nothing Then

                Dim ifile As Integer
                For ifile = 0 To sPLfiles.Length - 1
                    Dim fi As New FileInfo(sPLfiles(ifile))

                    Try
                        fi = New FileInfo(sPLfiles(ifile))
                    Catch ex As Exception
                        fi = Nothing
                    End Try

                    If fi IsNot Nothing Then
                        Dim fe As FileEntry = Nothing

                        Try
                            fe = New FileEntry
                        Catch ex As Exception
                            fe = Nothing
                        End Try

                        If fe IsNot Nothing Then
                            fe.sFileName = fi.Name
                            fe.dFileDate = fi.LastWriteTime
                            lFullFileList.Add(fe)
                        End If
                    End If

                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the full path from CurrentType's folder plus the name in column 0 of the single
    ''' selected row. For example, MediaDir "D:\Media\" and row "intro.wav" under Audio give
    ''' "D:\Media\Audio\intro.wav". When several rows are selected or the name cell cannot be read,
    ''' the path box and delete button keep their previous state.
    ''' </summary>
    Private Sub dgvFileList_SelectionChanged(sender As Object, e As EventArgs) Handles dgvFileList.SelectionChanged
        Dim bError As Boolean = False

        Dim sFullPath As String = ""
        Select Case CurrentType
            Case FileType_.Template
                ' No separator is added here, so this depends on BuildMediaFolder having already
                ' made MediaDir end in a backslash.
                sFullPath = MediaDir & "Templates"
            Case FileType_.Audio
                sFullPath = MediaDir & "Audio"
            Case FileType_.ExternalCmd
                sFullPath = MediaDir & "ExternalCmds"
            Case FileType_.ButtonPage
                sFullPath = MediaDir & "ButtonPages"
            Case FileType_.Playlist_VideosImages, FileType_.Playlist_Templates, FileType_.Playlist_Audio
                'All playlists will be in "PlayLists" dir
                sFullPath = MediaDir & "PlayLists"
        End Select

        'Set the Path accordingly..
        If sFullPath <> "" Then
            If dgvFileList.SelectedRows IsNot Nothing Then
                If dgvFileList.SelectedRows.Count > 0 Then
                    With dgvFileList.SelectedRows
                        If .Count = 1 Then
                            Dim iRowIndex As Integer = .Item(0).Index
                            Dim sFileName As String = Nothing
                            Try
                                sFileName = dgvFileList.Item(0, iRowIndex).Value.ToString
                            Catch ex As Exception
                                bError = True
                            End Try

                            If Not bError Then
                                ' A blank name clears the path, which makes OK_Button_Sub return
                                ' Cancel, and hides the delete button.
                                If sFileName.Trim <> "" Then
                                    txtSelectedTemplatePath.Text = sFullPath & "\" & sFileName
                                    btnDelete.Visible = True
                                Else
                                    btnDelete.Visible = False
                                    txtSelectedTemplatePath.Text = ""
                                End If
                                
                            End If
                        End If
                    End With
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' A left press on a cell starts a drag that carries only the bare file name as a string; the
    ''' drop handler rebuilds the folder from CurrentType. Presses on headers or empty space start
    ''' no drag.
    ''' </summary>
    Private Sub dgvFileList_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgvFileList.MouseDown
        If e.Button = MouseButtons.Left Then
            Dim hti As DataGridView.HitTestInfo = dgvFileList.HitTest(e.X, e.Y)

            If hti.RowIndex >= 0 AndAlso hti.Type = DataGridViewHitTestType.Cell Then
                Dim selectedData As String = dgvFileList.Rows(hti.RowIndex).Cells(0).Value?.ToString()

                If Not String.IsNullOrEmpty(selectedData) Then
                    dgvFileList.DoDragDrop(selectedData, DragDropEffects.Move)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds to the caller's list the ButtonItemNumber of each button in glob_ButtonPage whose
    ''' source type matches CurrentType and whose SRC_Path equals the given path, and returns True
    ''' when at least one is found. Button pages themselves, and a missing or empty page, give False
    ''' with the list untouched.
    ''' </summary>
    Private Function IsFileInButtonPage(ByVal FullFilePath As String, ByRef lstBtnItemNumbers As List(Of Int32)) As Boolean
        'PURPOSE:   Check if the selected template is in use in the button page.

        Dim SRCtype As clsMediaButton.SRCTypes = clsMediaButton.SRCTypes.None
        Select Case CurrentType
            Case FileType_.Template
                SRCtype = clsMediaButton.SRCTypes.Template
            Case FileType_.Audio
                SRCtype = clsMediaButton.SRCTypes.Audio
            Case FileType_.ExternalCmd
                SRCtype = clsMediaButton.SRCTypes.ExternalTcpCmd
            Case FileType_.ButtonPage
                Return False        'Added for future compatibility if we ever have nested pages.
            Case FileType_.Playlist_VideosImages
                SRCtype = clsMediaButton.SRCTypes.VideoPlaylist
            Case FileType_.Playlist_Templates
                SRCtype = clsMediaButton.SRCTypes.BugPlaylist
            Case FileType_.Playlist_Audio
                SRCtype = clsMediaButton.SRCTypes.AudioPlaylist
        End Select

        ' Any FileType_ without a mapping, such as None, stops the search here.
        If SRCtype = clsMediaButton.SRCTypes.None Then Return False
        If glob_ButtonPage Is Nothing Then Return False
        If glob_ButtonPage.MediaButtons Is Nothing Then Return False
        If glob_ButtonPage.MediaButtons.Length <= 0 Then Return False


        'Search for all items with the same SRC_Type
        Dim btnSearch As clsMediaButton = New clsMediaButton()
        For Each btnSearch In glob_ButtonPage.MediaButtons
            If btnSearch IsNot Nothing Then
                ' The path is compared with = as a whole string, so the stored path must match the
                ' one built here, including folder and separators.
                If btnSearch.SRC_Type = SRCtype And btnSearch.SRC_Path = FullFilePath Then
                    lstBtnItemNumbers.Add(btnSearch.ButtonItemNumber)
                End If
            End If
        Next

        If lstBtnItemNumbers Is Nothing Then Return False
        If lstBtnItemNumbers.Count > 0 Then Return True

        Return False
    End Function

    ''' <summary>
    ''' Finds buttons that use the selected file, builds the confirmation text and asks the user.
    ''' After confirmation it sends the file to the recycle bin, reloads the list and clears the
    ''' found buttons. The in-use check runs before the question, so the warning reflects the page
    ''' at that moment.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        If txtSelectedTemplatePath.Text.Trim <> "" Then

            Dim lstButtonItems As List(Of Int32) = New List(Of Int32)
            Dim bFIU As Boolean = Me.IsFileInButtonPage(txtSelectedTemplatePath.Text.Trim, lstButtonItems)
            ' "[FIU]" is a placeholder that is either replaced by the in-use warning or removed,
            ' which leaves an empty middle line.
            Dim SMSG As String = "Delete the File(s)?" & vbCrLf & "[FIU]" & vbCrLf & "This cannot be undone!"

            If bFIU = True Then     'give warning of it's existing in any button page...
                SMSG = SMSG.Replace("[FIU]", "This file is in use in your Button Page.")
            Else
                SMSG = SMSG.Replace("[FIU]", "")
            End If

            Dim dm As diaMsgBox = New diaMsgBox(SMSG, "Confirm Delete", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
            Dim dlgRes As DialogResult = dm.ShowDialog(Me)
            If Not dm Is Nothing Then dm.Dispose()

            ' Either OK or Yes counts as confirmation.
            If dlgRes = Windows.Forms.DialogResult.OK Or dlgRes = Windows.Forms.DialogResult.Yes Then
                'Delete it!
                Dim bError As Boolean = False
                If glob_FileExists(txtSelectedTemplatePath.Text.Trim) Then

                    Try
                        ' SendToRecycleBin keeps the file recoverable from the recycle bin, and
                        ' OnlyErrorDialogs shows the shell's error dialogs but no progress
                        ' display.
                        My.Computer.FileSystem.DeleteFile(txtSelectedTemplatePath.Text.Trim, FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
                    Catch ex As Exception
                        bError = True

                        LOG.AddMSG("Error deleting Audio / Template / Playlist existing file", True)
                        If Not ex.Message Is Nothing Then LOG.AddMSG(ex.Message, False)
                    End Try

                    ' The reload clears the path box and rereads the folder, so the deleted file
                    ' drops out of the grid.
                    If Not bError Then diaExistTmpAudio_Initialize()
                End If
                
                'Delete items in buttons...
                If Not lstButtonItems Is Nothing Then
                    If lstButtonItems.Count > 0 Then
                        ' Buttons are cleared only if the delete did not throw. If the file had
                        ' already vanished, nothing was deleted but bError stays False, so the
                        ' buttons are still cleared.
                        If Not bError Then frmUI.ClearBtn(-1, lstButtonItems)
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same confirm-and-delete flow as btnDelete_Click, but for the dragged name, which is joined
    ''' to CurrentType's folder because the drag carries no folder. The closed icon is restored
    ''' first so it reverts whatever the outcome.
    ''' </summary>
    Private Sub btnDelete_DragDrop(sender As Object, e As DragEventArgs) Handles btnDelete.DragDrop
        btnDelete.BackgroundImage = My.Resources.trash_48_closed

        If e.Data.GetDataPresent(GetType(System.String)) Then
            Dim sFileName As String = CStr(e.Data.GetData(GetType(System.String)))
            Dim sFullPath As String = ""

            Select Case CurrentType
                Case FileType_.Template
                    sFullPath = MediaDir & "Templates"
                Case FileType_.Audio
                    sFullPath = MediaDir & "Audio"
                Case FileType_.ExternalCmd
                    sFullPath = MediaDir & "ExternalCmds"
                Case FileType_.ButtonPage
                    sFullPath = MediaDir & "ButtonPages"
                Case FileType_.Playlist_VideosImages, FileType_.Playlist_Templates, FileType_.Playlist_Audio
                    'All playlists will be in "PlayLists" dir
                    sFullPath = MediaDir & "PlayLists"
            End Select

            If sFullPath <> "" Then
                If Not String.IsNullOrEmpty(sFileName) Then
                    Dim FullSRC_Path As String = sFullPath & "\" & sFileName

                    Dim lstButtonItems As List(Of Int32) = New List(Of Int32)
                    Dim bFIU As Boolean = Me.IsFileInButtonPage(FullSRC_Path, lstButtonItems)
                    Dim SMSG As String = "Delete the File(s)?" & vbCrLf & "[FIU]" & vbCrLf & "This cannot be undone!"

                    If bFIU = True Then     'give warning of it's existing in any button page...
                        SMSG = SMSG.Replace("[FIU]", "This file is in use in your Button Page.")
                    Else
                        SMSG = SMSG.Replace("[FIU]", "")
                    End If

                    Dim dm As diaMsgBox = New diaMsgBox(SMSG, "Confirm Delete", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                    Dim dlgRes As DialogResult = dm.ShowDialog(Me)
                    If Not dm Is Nothing Then dm.Dispose()

                    If dlgRes = Windows.Forms.DialogResult.OK Or dlgRes = Windows.Forms.DialogResult.Yes Then
                        If glob_FileExists(FullSRC_Path) Then
                            Dim bError As Boolean = False

                            Try
                                My.Computer.FileSystem.DeleteFile(FullSRC_Path, FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
                            Catch ex As Exception
                                bError = True

                                LOG.AddMSG("Error deleting file via drag and drop", True)
                                If Not ex.Message Is Nothing Then LOG.AddMSG(ex.Message, False)
                            End Try
                            ' bError is scoped to this block, so the button clearing below runs
                            ' after confirmation whether or not the delete succeeded.
                            If Not bError Then diaExistTmpAudio_Initialize()
                        End If
                        
                        'Delete items in buttons...
                        If Not lstButtonItems Is Nothing Then
                            If lstButtonItems.Count > 0 Then
                                frmUI.ClearBtn(-1, lstButtonItems)
                            End If
                        End If
                    End If
                End If
            End If


        End If

    End Sub

    ''' <summary>
    ''' Only string payloads, as sent by dgvFileList_MouseDown, are accepted. The open-lid icon
    ''' marks a valid drop target, and DragLeave or DragDrop puts the closed one back.
    ''' </summary>
    Private Sub btnDelete_DragEnter(sender As Object, e As DragEventArgs) Handles btnDelete.DragEnter
        If (e.Data.GetDataPresent(GetType(System.String))) Then
            e.Effect = DragDropEffects.Move
            btnDelete.BackgroundImage = My.Resources.trash_48_open
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub btnDelete_DragLeave(sender As Object, e As EventArgs) Handles btnDelete.DragLeave
        btnDelete.BackgroundImage = My.Resources.trash_48_closed
    End Sub

    Private Sub pbxSearch_Click(sender As Object, e As EventArgs) Handles pbxSearch.Click
        FilterResults()
    End Sub

    Private Sub txtFilterNames_KeyDown(sender As Object, e As KeyEventArgs) Handles txtFilterNames.KeyDown
        If e.KeyCode = Keys.Enter Then
            FilterResults()
        End If
    End Sub

    ''' <summary>
    ''' Reloads on every edit except when the box becomes empty. Clearing it leaves the previous
    ''' filtered list in place until Enter or the search icon is used.
    ''' </summary>
    Private Sub txtFilterNames_TextChanged(sender As Object, e As EventArgs) Handles txtFilterNames.TextChanged
        If txtFilterNames.Text <> "" Then FilterResults()

    End Sub

    ''' <summary>
    ''' Filters by rereading the folder with the new pattern, which also clears the current
    ''' selection and path.
    ''' </summary>
    Private Sub FilterResults()
        Me.diaExistTmpAudio_Initialize()
    End Sub
End Class
