' Lets the user browse, filter, pick and delete files of one kind kept under MediaDir: templates
' (.tmp), audio (.wav and .mp3), external commands (.ext and .prc) or button pages (.btn). The
' caller sets the public CurrentType before showing the dialog. Load builds the grid columns, and
' every reload goes through diaExistTmpAudio_Initialize, which clears state, has the matching Load
' routine fill lFullFileList from disk, then has PopulateDataGrid copy that list into the grid.
' Selecting one row writes the full path into txtSelectedTemplatePath, which OK_Button_Click and
' btnDelete_Click both read. Filtering and a successful delete simply rerun Initialize with the
' text in txtFilterNames.
Imports System.Windows.Forms

Public Class diaExistTmpAudio

    ''' <summary>
    ''' Holds only the bare file name and its last write time; the folder is not stored and is
    ''' rebuilt from CurrentType when a row is selected.
    ''' </summary>
    Private Class FileEntry

        Public sFileName As String
        Public dFileDate As DateTime

        Public Sub New()

        End Sub
    End Class
    ''' <summary>
    ''' None is not a folder kind: passed to diaExistTmpAudio_Initialize it means keep the current
    ''' CurrentType.
    ''' </summary>
    Public Enum FileType_ As Integer

        Template = 0
        Audio = 1
        ExternalCmd = 2
        ButtonPage = 3
        None = 99

    End Enum
    ''' <summary>
    ''' Set by the caller before the dialog is shown; left unset it holds 0, so the dialog lists
    ''' templates.
    ''' </summary>
    Public CurrentType As FileType_
    ''' <summary>
    ''' Rebuilt from disk on every Initialize and then copied into the grid.
    ''' </summary>
    Private lFullFileList As New List(Of FileEntry)

    Private Sub diaExistTmpAudio_Load1(ByVal sender As System.Object, _
                                      ByVal e As System.EventArgs) _
                                    Handles MyBase.Load
        ' Column 0 must stay the file name, because dgvFileList_SelectionChanged reads the name
        ' from column index 0.
        dgvFileList.Columns.Add("ColFile", "FileName")
        dgvFileList.Columns.Add("ColDate", "Last Saved")

        ' Passing None keeps whatever CurrentType the caller assigned.
        diaExistTmpAudio_Initialize(FileType_.None)

    End Sub
    Private Sub diaExistTmpAudio_Shown(ByVal sender As Object, _
                                      ByVal e As System.EventArgs) _
                                    Handles Me.Shown

        ' Focusing the filter box lets the user type a filter and press Enter straight away.
        txtFilterNames.Focus()

    End Sub
    Private Sub OK_Button_Click(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) _
                             Handles OK_Button.Click

        ' An empty path returns Cancel even though OK was pressed, so a caller seeing OK can rely
        ' on a selected path.
        If txtSelectedTemplatePath.Text <> "" Then Me.DialogResult = System.Windows.Forms.DialogResult.OK _
            Else Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, _
                                   ByVal e As System.EventArgs) _
                                 Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

    End Sub

    Private Sub diaExistTmpAudio_Initialize(Optional ByVal FType As FileType_ = FileType_.None)

        If FType <> FileType_.None Then CurrentType = FType

        ' Clearing the list, grid and selected path first means a reload never appends duplicates
        ' or keeps a path from the previous listing.
        txtSelectedTemplatePath.Text = ""
        lFullFileList.Clear()
        dgvFileList.Rows.Clear()

        ' The filter is passed trimmed; for example a filter of " intro " becomes the pattern
        ' *intro*.wav, and an empty filter gives **.wav, matching every file of that extension.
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

        End Select

        PopulateDataGrid()

    End Sub
    Private Sub PopulateDataGrid()

        Dim i As Integer = 0
        i = 0

        ' Rows are added in list order, which is the order the loader appended them.
        While i <= lFullFileList.Count - 1
            If lFullFileList(i) IsNot Nothing Then 'if there's still something at this point..
                Dim fe As FileEntry = lFullFileList(i)
                dgvFileList.Rows.Add(fe.sFileName, fe.dFileDate)
            End If
            i += 1
        End While

    End Sub
    Private Sub LoadTemplates(ByVal sFilter As String)
        Dim sDir As String = MediaDir & "Templates"
        Dim SystemTemplates As String()

        ' A missing folder is created so GetFiles has something to search; a new folder just
        ' yields no rows.
        If (Not System.IO.Directory.Exists(sDir)) Then
            System.IO.Directory.CreateDirectory(sDir)
        End If

        ' If GetFiles rejects the pattern with ArgumentException, for example from characters
        ' typed in the filter, the listing is empty rather than an error.
        Try
            SystemTemplates = System.IO.Directory.GetFiles(sDir, "*" & sFilter & "*.tmp")
        Catch ex As ArgumentException
            SystemTemplates = New String() {}
        End Try

        If SystemTemplates IsNot Nothing Then
            Dim i As Integer = 0

            While i <= SystemTemplates.Length - 1
                Dim fi As New System.IO.FileInfo(SystemTemplates(i))
                Dim fe As New FileEntry

                fe.sFileName = fi.Name
                fe.dFileDate = fi.LastWriteTime

                lFullFileList.Add(fe)

                i += 1
            End While
        End If

    End Sub
    Private Sub LoadAudioClip(ByVal sFilter As String)
        Dim sDir As String = MediaDir & "Audio"
        Dim NbAud As Integer
        Dim SystemAudio1 As String() = Nothing
        Dim SystemAudio2 As String() = Nothing
        Dim SystemAudio As String() = Nothing

        If (Not System.IO.Directory.Exists(sDir)) Then
            System.IO.Directory.CreateDirectory(sDir)
        End If

        ' Both searches share one Try, so an ArgumentException from either one leaves both lists
        ' empty.
        Try
            SystemAudio1 = System.IO.Directory.GetFiles(sDir, "*" & sFilter & "*.wav")
            SystemAudio2 = System.IO.Directory.GetFiles(sDir, "*" & sFilter & "*.mp3")
        Catch ex As ArgumentException
            SystemAudio1 = New String() {}
            SystemAudio2 = New String() {}
        End Try

        ' NbAud is the last index of the merged array: with 3 .wav and 2 .mp3 files it is 4,
        ' giving five slots, and the .mp3 names start at index 3. With no files it is -1, which
        ' ReDim turns into an empty array.
        NbAud = SystemAudio1.Length + SystemAudio2.Length - 1
        ReDim SystemAudio(NbAud)

        SystemAudio1.CopyTo(SystemAudio, 0)
        SystemAudio2.CopyTo(SystemAudio, SystemAudio1.Length)

        If SystemAudio IsNot Nothing Then
            Dim i As Integer = 0

            While i <= SystemAudio.Length - 1
                Dim fi As New System.IO.FileInfo(SystemAudio(i))
                Dim fe As New FileEntry

                fe.sFileName = fi.Name
                fe.dFileDate = fi.LastWriteTime

                lFullFileList.Add(fe)

                i += 1
            End While
        End If

    End Sub
    Private Sub LoadCommands(ByVal sFilter As String)
        Dim sDir As String = MediaDir & "ExternalCmds"
        Dim NbCmd As Integer
        Dim SystemCmds As String() = Nothing
        Dim SystemPrc As String() = Nothing
        Dim SystemCmdFiles As String() = Nothing

        If (Not System.IO.Directory.Exists(sDir)) Then
            System.IO.Directory.CreateDirectory(sDir)
        End If

        Try
            SystemCmds = System.IO.Directory.GetFiles(sDir, "*" & sFilter & "*.ext")
            SystemPrc = System.IO.Directory.GetFiles(sDir, "*" & sFilter & "*.prc")
        Catch ex As ArgumentException
            SystemCmds = New String() {}
            SystemPrc = New String() {}
        End Try

        ' Same merge as for audio: .ext names first, then .prc names starting at index
        ' SystemCmds.Length.
        NbCmd = SystemCmds.Length + SystemPrc.Length - 1
        ReDim SystemCmdFiles(NbCmd)

        SystemCmds.CopyTo(SystemCmdFiles, 0)
        SystemPrc.CopyTo(SystemCmdFiles, SystemCmds.Length)

        If SystemCmdFiles IsNot Nothing Then
            Dim i As Integer = 0

            While i <= SystemCmdFiles.Length - 1
                Dim fi As New System.IO.FileInfo(SystemCmdFiles(i))
                Dim fe As New FileEntry

                fe.sFileName = fi.Name
                fe.dFileDate = fi.LastWriteTime

                lFullFileList.Add(fe)

                i += 1
            End While

        End If

    End Sub
    Private Sub LoadButtonPages(ByVal sFilter As String)
        Dim sDir As String = MediaDir & "ButtonPages"
        Dim SystemPages As String()

        If (Not System.IO.Directory.Exists(sDir)) Then
            System.IO.Directory.CreateDirectory(sDir)
        End If

        ' Button pages use the single .btn extension, so no merge is needed.
        Try
            SystemPages = System.IO.Directory.GetFiles(sDir, "*" & sFilter & "*.btn")
        Catch ex As ArgumentException
            SystemPages = New String() {}
        End Try

        If SystemPages IsNot Nothing Then
            Dim i As Integer = 0

            While i <= SystemPages.Length - 1
                Dim fi As New System.IO.FileInfo(SystemPages(i))
                Dim fe As New FileEntry

                fe.sFileName = fi.Name
                fe.dFileDate = fi.LastWriteTime

                lFullFileList.Add(fe)

                i += 1
            End While
        End If

    End Sub
    Private Sub dgvFileList_SelectionChanged(ByVal sender As System.Object, _
                                            ByVal e As System.EventArgs) _
                                          Handles dgvFileList.SelectionChanged
        Dim sPath As String = ""

        ' The folder is derived again from CurrentType because FileEntry stores only names; it
        ' must match the folder each Load routine searched.
        Select Case CurrentType
            Case FileType_.Template
                sPath = MediaDir & "Templates"

            Case FileType_.Audio
                sPath = MediaDir & "Audio"

            Case FileType_.ExternalCmd
                sPath = MediaDir & "ExternalCmds"

            Case FileType_.ButtonPage
                sPath = MediaDir & "ButtonPages"

        End Select

        ' Only an unrecognised CurrentType such as None leaves sPath empty.
        If sPath = "" Then Exit Sub

        Dim SelctdRow As DataGridViewSelectedRowCollection = dgvFileList.SelectedRows
        Dim IRow As Integer
        ' Anything other than exactly one selected row, including none, leaves the current path
        ' and Delete button as they were.
        If SelctdRow.Count <> 1 Then
            Exit Sub
        Else : IRow = SelctdRow(0).Index
        End If

        Dim sFile As String = dgvFileList.Item(0, IRow).Value.ToString
        If sFile.Trim <> "" Then
            ' Delete is offered only once a real file name is selected.
            txtSelectedTemplatePath.Text = sPath & "\" & sFile
            btnDelete.Visible = True
        Else
            btnDelete.Visible = False
            txtSelectedTemplatePath.Text = ""
        End If

    End Sub
    Private Sub btnDelete_Click(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) _
                             Handles btnDelete.Click

        ' Without a selected path there is nothing to delete, so no confirmation is shown.
        If txtSelectedTemplatePath.Text.Trim = "" Then Exit Sub

        Dim DlMsg As New diaMsgBox("Delete the File(s)?" & Chr(13) & Chr(10) & _
                                  "This cannot be undone!", _
                                  "Confirm Delete", True, True, False, True, False, 1.0)
        Dim DR As DialogResult = DlMsg.ShowDialog(Me)
        ' The message box is disposed right after its result is read; DR keeps the answer.
        If DlMsg IsNot Nothing Then DlMsg.Dispose()

        ' Either OK or Yes counts as confirmation, and the file must still exist on disk.
        If (DR = Windows.Forms.DialogResult.OK Or DR = Windows.Forms.DialogResult.Yes) _
            AndAlso System.IO.File.Exists(txtSelectedTemplatePath.Text.Trim) Then

            Dim bHasError As Boolean = False

            Try
                ' The file goes to the Recycle Bin rather than being removed outright, and only
                ' error dialogs are shown.
                My.Computer.FileSystem.DeleteFile(txtSelectedTemplatePath.Text.Trim, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)

            Catch ex As Exception
                ' On failure the error is logged and the listing is left as it was.
                bHasError = True
                LOG.AddMSG("Error deleting Audio / Template / Playlist existing file", True)
                If ex.Message IsNot Nothing Then LOG.AddMSG(ex.Message, False)

            End Try


            ' A successful delete reloads the listing with the same filter text, which also clears
            ' the selected path.
            If Not bHasError Then diaExistTmpAudio_Initialize(FileType_.None)

        End If

    End Sub
    Private Sub txtFilterNames_KeyDown(ByVal sender As System.Object, _
                                      ByVal e As System.Windows.Forms.KeyEventArgs) _
                                    Handles txtFilterNames.KeyDown
        ' Enter in the filter box rescans the folder; the filter is applied by GetFiles, not to
        ' the rows already shown.
        If e.KeyCode = Keys.Enter Then

            FilterResults()

        End If

    End Sub
    Private Sub diaExistTmpAudio_Load(ByVal sender As System.Object, _
                                     ByVal e As System.EventArgs) _
                                   Handles Me.KeyDown

    End Sub
    Private Sub pbxSearch_Click(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) _
                             Handles pbxSearch.Click

        FilterResults()

    End Sub
    Private Sub FilterResults()

        ' Filtering rereads the folder from disk with the current filter text, keeping
        ' CurrentType.
        diaExistTmpAudio_Initialize(FileType_.None)

    End Sub
End Class
