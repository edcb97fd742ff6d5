' Edits the ordered item list of one playlist file and then attaches the saved file to a media
' button on the global button page. Initialize must run first. It builds both grids, collects the
' buttons whose source type and destination fit the playlist type into a sorted, filterable
' "available" list, and loads any existing file. Every add, delete, move or update rewrites the
' PlayItems array and then calls RefreshDataGridView. That call rebuilds the playlist grid,
' restores the selection and syncs the detail controls once through the SelectionChanged handler
' while _suspendPlayListEvents is raised. Saving resolves relative paths under MediaDir, drops
' missing files, fills in durations, writes the XML behind a .bak copy and replaces the target
' button, while thumbnails are loaded once per media path into a cache that lives until the form
' closes.
Imports System.Drawing.Drawing2D
Imports IxmeVik.clsVideoDurationHelper

Imports System.IO


''' <summary>
''' The playlist file and the button page are written only by btnSave_Click; every other handler
''' changes just PlayItems and the controls.
''' </summary>
Public Class frmPlayListEdit

    ''' <summary>
    ''' Either a full path or a bare file name. On save, a value with no backslash is placed under
    ''' MediaDir\PlayLists\, and Save As replaces it with a full path.
    ''' </summary>
    Public PLPath As String
    ''' <summary>
    ''' Set by Initialize in trimmed upper case. LoadAvail matches button destinations against it,
    ''' and save writes it back as the button's VideoDestination.
    ''' </summary>
    Public TargetOutputName As String = ""
    ''' <summary>
    ''' Index into glob_ButtonPage.MediaButtons. Save copies the remaining button settings from that
    ''' slot, so it must point at an existing entry.
    ''' </summary>
    Public TargetButtonIdx As Integer = 0
    Public CurrentDelay As Integer = -1
    ''' <summary>
    ''' Playlist kind chosen in Initialize. It decides which buttons are offered as clips, where
    ''' relative paths resolve on save, and the extension Save As uses.
    ''' </summary>
    Public _PLType As clsMediaButton.SRCTypes = clsMediaButton.SRCTypes.None

    Dim PLxml As clsPlayFile2XML
    ''' <summary>
    ''' Working playlist in play order. Grid rows are rebuilt from it, and each row's Index cell
    ''' holds the array position so a selection can be mapped back to it.
    ''' </summary>
    Dim PlayItems() As clsPlayFile2XML.PlayListItem

    ''' <summary>
    ''' Stays Ignore until save sets it. Save sets OK on success, or Cancel when there is nothing to
    ''' save, no listed file exists or the old file cannot be set aside.
    ''' </summary>
    Public plDialogResult As DialogResult = Windows.Forms.DialogResult.Ignore
    Private Button_GUID As String = ""

    ' Track if we are Saving or SaveAs
    Private _bSaveAsRename As Boolean = False

    ''' <summary>
    ''' Shared by both grids so the thumbnails line up between the available list and the playlist.
    ''' </summary>
    Const THUMB_COL_WIDTH As Integer = 42
    Const GRID_ROW_HEIGHT As Integer = 32

    ' Simple cache: source path -> bitmap thumbnail
    Private _thumbCache As Dictionary(Of String, Image) = New Dictionary(Of String, Image)(StringComparer.OrdinalIgnoreCase)

    ' to prevent feedback loops while we rebuild the playlist grid
    Private _suspendPlayListEvents As Boolean = False

    ' keep one snapshot of all available clips for searching/filtering
    Private AvailClips() As ClipInfo

    ''' <summary>
    ''' Numeric mirror of the button source kinds. CType converts between this enum and
    ''' clsMediaButton.SRCTypes or PlayListItem.SRCTypes by underlying value, so a value here maps
    ''' to whichever member of the other enum has the same number.
    ''' </summary>
    Public Enum SRCTypes As Integer
        None = 0
        Video = 1
        Image = 2
        Template = 3
        Audio = 4
        Linked = 5
        Playlist = 6
    End Enum

    ''' <summary>
    ''' One clip in the available list. Each grid row keeps its ClipInfo in Tag, and AvailClips
    ''' keeps the full set for filtering.
    ''' </summary>
    Public Class ClipInfo

        Public ClipPath As String
        Public ClipName As String
        Public ThumbPath As String
        ''' <summary>
        ''' LoadAvail never sets this, so clips added from the list enter the playlist with a delay
        ''' of 0. Save later defaults images and templates to 5 seconds and probes videos.
        ''' </summary>
        Public ClipDuration As Double
        Public IndexPosition As Integer
        Public ClipType As SRCTypes

        ''' <summary>
        ''' Non-generic comparer for ArrayList.Sort, ordering by ClipName with culture-aware
        ''' String.CompareTo. A clip with no name makes the sort throw, which LoadAvail catches and
        ''' ignores.
        ''' </summary>
        Public Class MyComparer
            Implements IComparer
            Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
                Dim sX As ClipInfo = DirectCast(x, ClipInfo)
                Dim sY As ClipInfo = DirectCast(y, ClipInfo)
                Return sX.ClipName.CompareTo(sY.ClipName)
            End Function

        End Class
    End Class

    ''' <summary>
    ''' Column order matters here: AddAvailRow passes its cell values by position, thumbnail first
    ''' and name second.
    ''' </summary>
    Private Sub InitializeAvailDataGridView()
        ' Avail datagridview has 2 columns: Thumb and MediaFile (Filename)
        dgv_Avail.Columns.Clear()
        dgv_Avail.Rows.Clear()
        dgv_Avail.MultiSelect = True

        ' row height for avail grid (matches Playlist)
        dgv_Avail.RowTemplate.Height = GRID_ROW_HEIGHT

        ' Column 1 - Thumbnail (like button page list)
        Dim imgCol As New DataGridViewImageColumn
        imgCol.Name = "Thumb"
        imgCol.HeaderText = ""
        imgCol.ImageLayout = DataGridViewImageCellLayout.Zoom
        imgCol.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        imgCol.Width = THUMB_COL_WIDTH
        imgCol.MinimumWidth = THUMB_COL_WIDTH
        imgCol.Resizable = DataGridViewTriState.[False]
        imgCol.ReadOnly = True
        imgCol.SortMode = DataGridViewColumnSortMode.NotSortable
        ' With a null NullValue, a row without a thumbnail shows an empty cell instead of the
        ' grid's default placeholder image.
        imgCol.DefaultCellStyle.NullValue = Nothing
        dgv_Avail.Columns.Add(imgCol)

        Dim fileCol As New DataGridViewTextBoxColumn
        fileCol.Name = "MediaFile"
        fileCol.HeaderText = "Media File"
        fileCol.Width = 380  ' 380 + Thumb Col Width 42 = 422 ~ for scroll bar width
        fileCol.ReadOnly = True
        fileCol.SortMode = DataGridViewColumnSortMode.NotSortable
        dgv_Avail.Columns.Add(fileCol)
    End Sub

    ''' <summary>
    ''' Columns are addressed by name throughout the form, so renaming one breaks
    ''' RefreshDataGridView, GetSelectedPlayItemIndices and the SelectionChanged handler. All cells
    ''' are read-only; delay and schedule change only through btnUpdate.
    ''' </summary>
    Private Sub InitializeDataGridView()
        ' Playlist datagridview has 5 columns: Thumb, Index, FileName, Delay and Scheduled
        dgv_PlayList.Columns.Clear()
        dgv_PlayList.Rows.Clear()
        dgv_PlayList.MultiSelect = True

        ' row height for playlist and avail grid
        dgv_PlayList.RowTemplate.Height = GRID_ROW_HEIGHT

        ' Column 0 - Thumbnail (like button page list)
        Dim imgCol As New DataGridViewImageColumn
        imgCol.Name = "Thumb"
        imgCol.HeaderText = ""
        imgCol.ImageLayout = DataGridViewImageCellLayout.Zoom
        imgCol.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        imgCol.Width = THUMB_COL_WIDTH
        imgCol.MinimumWidth = THUMB_COL_WIDTH
        imgCol.Resizable = DataGridViewTriState.[False]
        imgCol.ReadOnly = True
        imgCol.SortMode = DataGridViewColumnSortMode.NotSortable
        imgCol.DefaultCellStyle.NullValue = Nothing
        dgv_PlayList.Columns.Add(imgCol)

        ' Column 1 index
        Dim indexCol As New DataGridViewTextBoxColumn
        indexCol.Name = "Index"
        indexCol.HeaderText = "#"
        indexCol.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        indexCol.MinimumWidth = 20
        indexCol.Width = 35
        indexCol.ReadOnly = True
        indexCol.SortMode = DataGridViewColumnSortMode.NotSortable
        dgv_PlayList.Columns.Add(indexCol)

        ' Column 2 FileName
        Dim fileNameCol As New DataGridViewTextBoxColumn
        fileNameCol.Name = "FileName"
        fileNameCol.HeaderText = "Media File"
        fileNameCol.MinimumWidth = 45
        fileNameCol.Width = 200
        fileNameCol.ReadOnly = True
        fileNameCol.SortMode = DataGridViewColumnSortMode.NotSortable
        dgv_PlayList.Columns.Add(fileNameCol)

        ' Column 3 Delay
        Dim delayCol As New DataGridViewTextBoxColumn
        delayCol.Name = "Delay"
        delayCol.HeaderText = "Delay"
        delayCol.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        delayCol.MinimumWidth = 15
        delayCol.Width = 55
        delayCol.ReadOnly = True
        delayCol.SortMode = DataGridViewColumnSortMode.NotSortable
        dgv_PlayList.Columns.Add(delayCol)

        ' Column 4 Scheduled
        Dim scheduledCol As New DataGridViewTextBoxColumn
        scheduledCol.Name = "Scheduled"
        scheduledCol.HeaderText = "Scheduled"
        scheduledCol.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        scheduledCol.MinimumWidth = 35
        scheduledCol.Width = 85
        scheduledCol.ReadOnly = True
        scheduledCol.SortMode = DataGridViewColumnSortMode.NotSortable
        dgv_PlayList.Columns.Add(scheduledCol)

    End Sub

    ''' <summary>
    ''' A negative index becomes an empty array, so RefreshDataGridView() and ReBuildPlayListbox
    ''' select the last row; an index of 2 becomes {2}.
    ''' </summary>
    Private Sub RefreshDataGridView(Optional ByVal iSelectedIndex As Integer = -1)
        ' Single item wrapper (for existing calls)
        If iSelectedIndex < 0 Then
            RefreshDataGridView(New Integer() {})
        Else
            RefreshDataGridView(New Integer() {iSelectedIndex})
        End If
    End Sub

    ''' <summary>
    ''' Binds PlayItems to the playlist datagrid and multi-selects the given indices.
    ''' </summary>
    Private Sub RefreshDataGridView(ByVal iSelectedIndices() As Integer)
        ' Prevent SelectionChanged feedback while we are rebuilding
        Dim wasSuspended As Boolean = _suspendPlayListEvents
        ' The previous value is saved here and put back in Finally, so a refresh started while the
        ' flag was already raised leaves it raised.
        _suspendPlayListEvents = True
        Try
            ' The grid holds no state of its own; every row is recreated from PlayItems on each
            ' call.
            dgv_PlayList.Rows.Clear()

            If PlayItems IsNot Nothing Then
                For ix As Integer = 0 To PlayItems.Length - 1
                    ' Nothing entries get no row. The Index cell still records the true array
                    ' position ix for each row that is added.
                    If Not PlayItems(ix) Is Nothing Then
                        Dim ri As Integer = dgv_PlayList.Rows.Add()
                        dgv_PlayList.Rows(ri).Cells("Index").Value = ix

                        Dim fInfo As FileInfo = Nothing
                        ' FileInfo throws on paths with invalid characters; the row then shows the
                        ' raw path instead of the bare file name.
                        Try
                            fInfo = New FileInfo(PlayItems(ix).SrcPath)
                            dgv_PlayList.Rows(ri).Cells("FileName").Value = fInfo.Name
                        Catch ex As Exception
                            dgv_PlayList.Rows(ri).Cells("FileName").Value = PlayItems(ix).SrcPath
                        End Try

                        ' Thumbnail image for playlist item
                        dgv_PlayList.Rows(ri).Cells("Thumb").Value = GetThumbImage(PlayItems(ix).SrcPath)

                        ' Shown in seconds as stored, for example 5 for an image or a fractional
                        ' length for a probed video.
                        dgv_PlayList.Rows(ri).Cells("Delay").Value = PlayItems(ix).DelayInSeconds

                        Dim s As String
                        If PlayItems(ix).Scheduled Then
                            s = "Yes"
                        Else
                            s = "No"
                        End If
                        dgv_PlayList.Rows(ri).Cells("Scheduled").Value = s
                    End If
                Next
            End If

            ' Multi-select: make sure we keep all the previous selections, minus any removed
            If dgv_PlayList.Rows.Count > 0 Then
                ' Requested positions are kept only if they are valid row positions on the rebuilt
                ' grid and not repeated. With 5 rows, {3, 3, 9} becomes {3}, and {} falls back to
                ' {4}.
                Dim validSelections As New List(Of Integer)()

                If iSelectedIndices IsNot Nothing Then
                    For Each idx As Integer In iSelectedIndices
                        If idx >= 0 AndAlso idx <= dgv_PlayList.Rows.Count - 1 Then
                            If Not validSelections.Contains(idx) Then
                                validSelections.Add(idx)
                            End If
                        End If
                    Next
                End If

                ' If nothing was explicitly provided, fall back to selecting the last row
                If validSelections.Count = 0 Then
                    validSelections.Add(dgv_PlayList.Rows.Count - 1)
                End If

                ' Sort so the current row is the first (lowest) selected row
                validSelections.Sort()

                ' Errors while moving the current cell or scrolling are swallowed, so a failure
                ' leaves the grid rebuilt but with partial or no selection.
                dgv_PlayList.ClearSelection()
                Try
                    ' Set current cell to the first selected row (so arrows know where to go)
                    dgv_PlayList.CurrentCell = dgv_PlayList.Rows(validSelections(0)).Cells("Index")
                    ' Select all rows in our list
                    For Each idx As Integer In validSelections
                        dgv_PlayList.Rows(idx).Selected = True
                    Next

                    ' Scrolls the lowest selected row to the top of the view.
                    dgv_PlayList.FirstDisplayedScrollingRowIndex = validSelections(0)

                Catch ex As Exception
                    ' do nothing
                End Try
            End If

        Finally
            ' Re-enable handler and fire once so preview/props sync to the final selection
            _suspendPlayListEvents = wasSuspended
        End Try

        ' Skipped when the flag was already raised on entry, so only the outermost refresh
        ' triggers the sync.
        If Not _suspendPlayListEvents Then
            dgv_PlayList_SelectionChanged(dgv_PlayList, EventArgs.Empty)
        End If

    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        MoveAvailToPlaylist()
    End Sub

    ''' <summary>
    ''' Copies the selected available clips into the playlist; they also stay in the available list.
    ''' New items go in front of the first selected playlist item, unless nothing is selected or
    ''' that item is the last one, in which case they are appended. Example: with 5 items and item 1
    ''' selected, adding 2 clips puts them at positions 1 and 2 and reselects position 3, which
    ''' holds the item that was selected before.
    ''' </summary>
    Private Sub MoveAvailToPlaylist()
        If dgv_Avail.SelectedRows.Count = 0 Then
            Exit Sub
        End If

        ' Build a snapshot of selected avail rows
        Dim selectedRows As New List(Of DataGridViewRow)()

        ' SelectedRows does not come in display order, so the rows are gathered first and sorted
        ' by Index below.
        For Each r As DataGridViewRow In dgv_Avail.SelectedRows
            If Not r Is Nothing AndAlso r.Index >= 0 Then
                selectedRows.Add(r)
            End If
        Next

        If selectedRows.Count = 0 Then
            Exit Sub
        End If

        ' Sort by row index so we preserve the order they appear in available list
        selectedRows.Sort(Function(a As DataGridViewRow, b As DataGridViewRow)
                              Return a.Index.CompareTo(b.Index)
                          End Function)

        ' Build PlayListItem list from those rows
        Dim newClips As New List(Of clsPlayFile2XML.PlayListItem)

        For Each ar As DataGridViewRow In selectedRows
            ' Tag holds the ClipInfo set by AddAvailRow; rows with no clip or a blank path are
            ' skipped.
            Dim selclip As ClipInfo = TryCast(ar.Tag, ClipInfo)

            If Not selclip Is Nothing AndAlso _
               Not String.IsNullOrEmpty(selclip.ClipPath) AndAlso _
               selclip.ClipPath.Trim <> "" Then

                Dim el As New clsPlayFile2XML.PlayListItem
                el.SrcPath = selclip.ClipPath
                el.DelayInSeconds = selclip.ClipDuration
                ' Converted by underlying value, so a Video clip (1) becomes the playlist member
                ' numbered 1.
                el.SrcType = CType(selclip.ClipType, clsPlayFile2XML.PlayListItem.SRCTypes)
                newClips.Add(el)
            End If
        Next

        If newClips.Count = 0 Then
            Exit Sub
        End If

        ' Determine insertion point (at the first selected playlist item)
        Dim selectedPlayIndices As List(Of Integer) = GetSelectedPlayItemIndices()
        ' Holds the lowest selected position, since GetSelectedPlayItemIndices returns a sorted
        ' list.
        Dim lastSelectedIndex As Integer = -1

        If selectedPlayIndices.Count > 0 Then
            lastSelectedIndex = selectedPlayIndices(0)
        End If

        Dim items As New List(Of clsPlayFile2XML.PlayListItem)

        ' Copy existing playlist items into list
        If PlayItems IsNot Nothing Then
            For Each it As clsPlayFile2XML.PlayListItem In PlayItems
                If Not it Is Nothing Then
                    items.Add(it)
                End If
            Next
        End If

        ' Appends when the playlist is empty, nothing is selected, or the first selected item is
        ' at or past the last position. With 4 items, selecting position 3 puts the clips at the
        ' end; selecting position 2 puts them before it.
        If items.Count = 0 OrElse lastSelectedIndex < 0 OrElse lastSelectedIndex >= items.Count - 1 Then
            ' append at the end
            items.AddRange(newClips)
            PlayItems = items.ToArray()
            ' Now that it's appended, rebuild the grid and select the last item
            RefreshDataGridView(PlayItems.Length - 1)
        Else
            ' insert at lastSelectedIndex
            items.InsertRange(lastSelectedIndex, newClips)
            PlayItems = items.ToArray()
            ' Reselects the item that was first selected, now pushed down by the number of
            ' inserted clips; the new clips themselves are not selected.
            RefreshDataGridView(lastSelectedIndex + newClips.Count)
        End If

        ' After moving, move avail selection down by one item
        ' Deselect all, and make the next avail row the current selection
        Dim lastAvailIndex As Integer = selectedRows(selectedRows.Count - 1).Index

        ' Moves the available selection one row past the last copied row, so repeated Enter or
        ' Right presses add successive clips. Nothing changes when the last row was the one
        ' copied.
        If dgv_Avail.Rows.Count > lastAvailIndex + 1 Then
            Dim newSel As Integer = lastAvailIndex + 1
            dgv_Avail.ClearSelection()
            dgv_Avail.CurrentCell = dgv_Avail.Rows(newSel).Cells("MediaFile")
            dgv_Avail.Rows(newSel).Selected = True
            dgv_Avail.FirstDisplayedScrollingRowIndex = newSel
        End If

    End Sub

    ''' <summary>
    ''' Returns the distinct selected array positions in ascending order. Each is read from the
    ''' row's Index cell, falling back to the row index when the cell is empty or not numeric. An
    ''' empty list comes back when nothing is selected or the grid has no Index column. Example:
    ''' rows holding 4, 1 and 4 give {1, 4}.
    ''' </summary>
    Private Function GetSelectedPlayItemIndices() As List(Of Integer)
        Dim indices As New List(Of Integer)

        If dgv_PlayList.SelectedRows Is Nothing OrElse dgv_PlayList.SelectedRows.Count = 0 Then
            Return indices
        End If

        If Not dgv_PlayList.Columns.Contains("Index") Then
            Return indices
        End If

        For Each r As DataGridViewRow In dgv_PlayList.SelectedRows
            If r Is Nothing Then Continue For
            If r.Index < 0 Then Continue For

            ' Prefer the stored Index cell value, fallback to row index
            Dim idx As Integer = -1
            ' The cell holds a boxed Integer, so ToString followed by TryParse recovers it
            ' exactly.
            Dim cellVal As Object = r.Cells("Index").Value
            If cellVal Is Nothing OrElse Not Integer.TryParse(cellVal.ToString(), idx) Then
                idx = r.Index
            End If

            If idx >= 0 AndAlso Not indices.Contains(idx) Then
                indices.Add(idx)
            End If
        Next

        ' Keep them sorted 
        indices.Sort()

        Return indices

    End Function

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click, btnPlayDelete.Click
        DeleteSelectedItem()
    End Sub

    ''' <summary>
    ''' Rebuilds PlayItems without the selected positions and without Nothing entries, then selects
    ''' the position of the first removed item, which now holds the item that followed it. With 5
    ''' items, deleting {1, 2} leaves 3 and selects position 1 (the old item 3). Deleting {3, 4}
    ''' selects position 3, which no longer exists, so the refresh falls back to the last row.
    ''' </summary>
    Private Sub DeleteSelectedItem()
        ' Delete currently selected item from the playlist items
        If PlayItems Is Nothing OrElse PlayItems.Length <= 0 Then
            Exit Sub
        End If

        Dim selectedIndices As List(Of Integer) = GetSelectedPlayItemIndices()

        If selectedIndices.Count = 0 Then
            Exit Sub
        End If

        ' remove all items that are selected
        Dim newList As New List(Of clsPlayFile2XML.PlayListItem)

        For ix As Integer = 0 To PlayItems.Length - 1
            If Not PlayItems(ix) Is Nothing AndAlso Not selectedIndices.Contains(ix) Then
                newList.Add(PlayItems(ix))
            End If
        Next

        ' Deleting every item leaves an empty array rather than Nothing; save then cancels because
        ' the length is 0.
        PlayItems = newList.ToArray()

        ' Choose a reasonable selection after deletion:
        Dim firstRemoved As Integer = selectedIndices(0)
        RefreshDataGridView(firstRemoved)
    End Sub

    ''' <summary>
    ''' Must be called before the form is shown. Grid columns are built first because LoadPlayFile
    ''' fills the playlist grid by column name. The target name is stored before LoadAvail because
    ''' LoadAvail filters on it.
    ''' </summary>
    Public Sub Initialize(ByVal PlayListPath As String, ByVal TargetDisplay As String, ByVal plType As clsMediaButton.SRCTypes, ByVal iTargetButton As Integer)
        InitializeAvailDataGridView()
        InitializeDataGridView()

        PLPath = PlayListPath
        Text = "Play List Editor"
        ' The title gets the file name only when the path is non-empty and the file already
        ' exists.
        If PLPath <> "" Then
            If glob_FileExists(PLPath) Then
                Dim f As FileInfo = Nothing
                Try
                    f = New FileInfo(PLPath)
                Catch ex As Exception
                    f = Nothing
                End Try
                If Not f Is Nothing Then
                    Text = Text & " - " & f.Name
                End If
            End If
        End If

        ' Audio playlists have no timing role. These controls stay disabled, and LoadPlayFile and
        ' the role handler skip them for this type.
        If plType = clsMediaButton.SRCTypes.AudioPlaylist Then
            cbox_TimingRole.Enabled = False
            cbox_TimeSynchTo.Enabled = False
        End If

        _PLType = plType
        ' Stored upper-cased so LoadAvail can compare it against upper-cased button destinations.
        TargetOutputName = TargetDisplay.Trim.ToUpper
        TargetButtonIdx = iTargetButton

        LoadAvail(plType)
        LoadPlayFile()


    End Sub

    ''' <summary>
    ''' Builds the available clip list from the global button page according to the playlist type.
    ''' An audio playlist takes audio buttons whose destination is "AUDIO" and whose file exists. A
    ''' video playlist takes image and video buttons routed to the target output, and a bug playlist
    ''' takes template buttons routed to it. The clips are sorted by name, kept in AvailClips for
    ''' filtering and added to the grid. Nothing is listed when the type is None or the target name
    ''' is blank.
    ''' </summary>
    Private Sub LoadAvail(ByVal PLType As clsMediaButton.SRCTypes)
        If PLType <> clsMediaButton.SRCTypes.None _
             AndAlso TargetOutputName.Trim <> "" Then

            Dim availableClips As New ArrayList

            If Not glob_ButtonPage.MediaButtons Is Nothing Then

                Dim i As Integer = 0
                For i = 0 To glob_ButtonPage.MediaButtons.Length - 1
                    ' The scan stops at the first empty slot, so buttons after a gap in the array
                    ' are not offered.
                    If glob_ButtonPage.MediaButtons.Length < i _
                       OrElse glob_ButtonPage.MediaButtons(i) Is Nothing _
                    Then
                        Exit For
                    Else

                        If glob_ButtonPage.MediaButtons(i).SRC_Type = clsMediaButton.SRCTypes.Audio Then    'Add it to the audio PL
                            If PLType = clsMediaButton.SRCTypes.AudioPlaylist Then
                                If glob_ButtonPage.MediaButtons(i).VideoDestination.Trim.ToUpper = "AUDIO" Then   'all audio clips go into the playlist
                                    ' Only the audio branch checks that the path is non-blank and
                                    ' the file exists; the other branches list the clip
                                    ' regardless.
                                    If glob_ButtonPage.MediaButtons(i).SRC_Path.ToString.Trim <> "" AndAlso glob_FileExists(glob_ButtonPage.MediaButtons(i).SRC_Path.ToString.Trim) Then
                                        Dim el As New ClipInfo
                                        el.ClipName = IO.Path.GetFileName(glob_ButtonPage.MediaButtons(i).SRC_Path.ToString.Trim)
                                        el.ClipPath = glob_ButtonPage.MediaButtons(i).SRC_Path.ToString.Trim
                                        el.ClipType = CType(glob_ButtonPage.MediaButtons(i).SRC_Type, SRCTypes)
                                        el.ThumbPath = glob_ButtonPage.MediaButtons(i).ThumbnailPath
                                        If Not el Is Nothing Then
                                            availableClips.Add(el)
                                        End If
                                    End If
                                End If
                            End If

                        ElseIf glob_ButtonPage.MediaButtons(i).SRC_Type = clsMediaButton.SRCTypes.Image _
                        Or glob_ButtonPage.MediaButtons(i).SRC_Type = clsMediaButton.SRCTypes.Video Then
                            If PLType = clsMediaButton.SRCTypes.VideoPlaylist Then
                                ' Case-insensitive match: both sides are trimmed and upper-cased,
                                ' so a destination of "Main " equals "MAIN".
                                If glob_ButtonPage.MediaButtons(i).VideoDestination.Trim.ToUpper = TargetOutputName.Trim.ToUpper Then
                                    Dim el As New ClipInfo
                                    el.ClipName = IO.Path.GetFileName(glob_ButtonPage.MediaButtons(i).SRC_Path.ToString.Trim)
                                    el.ClipPath = glob_ButtonPage.MediaButtons(i).SRC_Path.ToString.Trim
                                    el.ClipType = CType(glob_ButtonPage.MediaButtons(i).SRC_Type, SRCTypes)
                                    el.ThumbPath = glob_ButtonPage.MediaButtons(i).ThumbnailPath
                                    If Not el Is Nothing Then
                                        availableClips.Add(el)
                                    End If
                                End If
                            End If

                        ElseIf glob_ButtonPage.MediaButtons(i).SRC_Type = clsMediaButton.SRCTypes.Template Then
                            If PLType = clsMediaButton.SRCTypes.BugPlaylist Then
                                If glob_ButtonPage.MediaButtons(i).VideoDestination.Trim.ToUpper = TargetOutputName.Trim.ToUpper Then
                                    Dim el As New ClipInfo
                                    el.ClipName = IO.Path.GetFileName(glob_ButtonPage.MediaButtons(i).SRC_Path.ToString.Trim)
                                    el.ClipPath = glob_ButtonPage.MediaButtons(i).SRC_Path.ToString.Trim
                                    el.ClipType = CType(glob_ButtonPage.MediaButtons(i).SRC_Type, SRCTypes)
                                    el.ThumbPath = glob_ButtonPage.MediaButtons(i).ThumbnailPath
                                    If Not el Is Nothing Then
                                        availableClips.Add(el)
                                    End If
                                End If
                            End If
                        End If

                    End If

                Next
                ' Rows are cleared even when no clip qualifies, which leaves an empty list.
                dgv_Avail.Rows.Clear()

                If availableClips IsNot Nothing AndAlso availableClips.Count > 0 Then
                    Dim c As ClipInfo
                    Try
                        ' If the sort throws, the list keeps whatever order it has and loading
                        ' continues.
                        availableClips.Sort(New ClipInfo.MyComparer)
                    Catch ex As Exception
                        'do nothing
                    End Try
                    Try
                        ' ToArray with the element type yields a typed ClipInfo() that CType can
                        ' convert; on failure nothing is shown.
                        AvailClips = CType(availableClips.ToArray(GetType(ClipInfo)), ClipInfo())
                    Catch ex As Exception
                        AvailClips = Nothing
                    End Try

                    If AvailClips IsNot Nothing Then
                        For Each c In AvailClips
                            AddAvailRow(c)
                        Next
                    End If
                End If


            End If
        End If

    End Sub

    ''' <summary>
    ''' Cells are filled by position, thumbnail then name. The row keeps its ClipInfo in Tag so
    ''' MoveAvailToPlaylist can find the full path even after filtering.
    ''' </summary>
    Private Sub AddAvailRow(ci As ClipInfo)
        If ci IsNot Nothing Then

            Dim rowIndex As Integer = dgv_Avail.Rows.Add(GetThumbImage(ci.ClipPath), ci.ClipName)

            ' matches RefreshDataGridview list to set rows with thumbnail images
            dgv_Avail.Rows(rowIndex).Tag = ci

        End If
    End Sub

    ''' <summary>
    ''' Returns the thumbnail for a media path, loading it at most once per path (case-insensitive).
    ''' Misses are cached as Nothing too, so a clip without a thumbnail is not searched for again on
    ''' every refresh. The same Image instance is shared by every row that shows it and is disposed
    ''' only when the form closes.
    ''' </summary>
    Private Function GetThumbImage(ByVal sMediaPathOrName As String) As Image
        ' Nulls/empty names -> null image
        If String.IsNullOrEmpty(sMediaPathOrName) Then
            Return Nothing
        End If

        ' If cached, return it
        Dim cached As Image = Nothing
        ' TryGetValue also succeeds for a cached Nothing, so known misses return here.
        If _thumbCache.TryGetValue(sMediaPathOrName, cached) Then
            Return cached
        End If

        Dim sThumbPath As String = String.Empty

        ' Try to find thumbnail via existing helper
        Try
            ' Errors from the lookup count as no thumbnail.
            sThumbPath = glob_FindThumbnailPath(sMediaPathOrName)
        Catch ex As Exception
            sThumbPath = String.Empty
        End Try

        ' If no valid thumbnail file found, cache null and return null
        If String.IsNullOrEmpty(sThumbPath) Then
            _thumbCache(sMediaPathOrName) = Nothing
            Return Nothing
        End If

        ' Load and cache the bitmap
        Dim bmp As Image = LoadThumbBitmap(sThumbPath)
        _thumbCache(sMediaPathOrName) = bmp
        Return bmp

    End Function

    ''' <summary>
    ''' An image from Image.FromStream needs its stream kept open for its whole life. Copying it
    ''' into a new Bitmap detaches it, so the stream and the file can be closed at once. Any read or
    ''' decode error returns Nothing.
    ''' </summary>
    Private Function LoadThumbBitmap(ByVal sPath As String) As Image

        Try
            Using fs As New IO.FileStream(sPath, IO.FileMode.Open, IO.FileAccess.Read)
                Using img As Image = Image.FromStream(fs)
                    Return New Bitmap(img)
                End Using
            End Using
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Private Sub IMG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' for testing
        If sender.GetType.Name = "PictureBox" Then
            Dim pb As PictureBox
            pb = DirectCast(sender, PictureBox)
            Try
                MsgBox(pb.Tag)
            Catch ex As Exception
                ' Do nothing
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Drops items whose non-blank source path names a file that does not exist, and logs how many
    ''' went. Nothing entries and items with a blank path are kept. Example: 4 items with one
    ''' missing file leave 3 and log "Removed 1 items".
    ''' </summary>
    Private Sub RemoveBadFilePaths_playlist(ByRef _playlist As clsPlayFile2XML)
        If _playlist Is Nothing Then
            Exit Sub
        End If
        If _playlist.arPlayListItems Is Nothing Then
            Exit Sub
        End If


        Dim arSafePlList As New List(Of clsPlayFile2XML.PlayListItem)

        Dim sFilesRemoved As New List(Of String)

        Dim i As Integer = 0
        For i = 0 To _playlist.arPlayListItems.Length - 1

            Dim bExists As Boolean = True
            If Not _playlist.arPlayListItems(i) Is Nothing Then
                ' Check Source File Path
                If Not String.IsNullOrWhiteSpace(_playlist.arPlayListItems(i).SrcPath) Then
                    If Not glob_FileExists(_playlist.arPlayListItems(i).SrcPath) Then
                        bExists = False
                        sFilesRemoved.Add(_playlist.arPlayListItems(i).SrcPath)
                    End If
                End If
            End If

            If bExists = True Then
                arSafePlList.Add(_playlist.arPlayListItems(i))
            End If

        Next

        ' The filtered array replaces the one on the passed playlist object, which LoadPlayFile
        ' then takes as PlayItems.
        _playlist.arPlayListItems = arSafePlList.ToArray()

        If Not sFilesRemoved Is Nothing AndAlso sFilesRemoved.Count > 0 Then
            LOG.AddMSG("frmPlayListEditor:RemoveBadFilePaths_playlist() - Removed " & sFilesRemoved.Count.ToString & " items.", False)
        End If

    End Sub

    ''' <summary>
    ''' Fills the timing role list, then loads the playlist file if it exists. The combo index is
    ''' cast directly to and from PlaylistTimingRole below and in btnSave_Click, so the order the
    ''' roles are added here must match the enum's numbering. When the file does not exist, only the
    ''' sync source list is filled.
    ''' </summary>
    Private Sub LoadPlayFile()

        'populate Timing Roles
        cbox_TimingRole.Items.Add(clsPlayFile2XML.PlaylistTimingRole.Independant.ToString.Replace("Independant", "Independent"))
        cbox_TimingRole.Items.Add(clsPlayFile2XML.PlaylistTimingRole.ListenToLocalMaster.ToString)
        cbox_TimingRole.Items.Add(clsPlayFile2XML.PlaylistTimingRole.MasterClockSource.ToString)
        cbox_TimingRole.Items.Add(clsPlayFile2XML.PlaylistTimingRole.ListenToNetworkMaster.ToString)

        If Not glob_FileExists(PLPath) Then
            PopulateCBOX_TimeSRCNames()
            Exit Sub
        End If

        Dim PLTemp As New clsPlayFile2XML
        'was using the shared "PlXML", now we will create a new instance...
        Try
            ' A False result stops loading. An exception is swallowed and falls through to the
            ' null checks below.
            If Not DeSerializeXmlData(PLPath, PLTemp) Then
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        If PLTemp Is Nothing OrElse PLTemp.arPlayListItems Is Nothing Then
            Exit Sub
        End If

        ' Missing files are dropped before display, so they are neither shown nor saved again.
        RemoveBadFilePaths_playlist(PLTemp)
        PlayItems = PLTemp.arPlayListItems
        RefreshDataGridView()
        ' This also disables the sync combo and hides its label; the block below enables it again
        ' for ListenToLocalMaster.
        PopulateCBOX_TimeSRCNames()

        ' Do we auto-resume uninterrupted playlist
        chkAutoResume.Checked = PLTemp.AutoResumePlaylist

        If _PLType <> clsMediaButton.SRCTypes.AudioPlaylist Then
            ' The stored role is cast to its index in the combo, matching the order the roles were
            ' added above.
            cbox_TimingRole.SelectedIndex = CType(PLTemp.TimingRole, Integer)
            If PLTemp.TimingRole = clsPlayFile2XML.PlaylistTimingRole.ListenToLocalMaster Then
                ' Takes the form's own Enabled value, which is True while the form is usable.
                cbox_TimeSynchTo.Enabled = Enabled
                lblTimingSRC.Visible = True
                ' A saved channel beyond the current display list leaves no selection; for
                ' example, channel 3 with two displays listed gives -1.
                cbox_TimeSynchTo.SelectedIndex = If(PLTemp.TimingSrcChannel < cbox_TimeSynchTo.Items.Count, PLTemp.TimingSrcChannel, -1)
                cbox_TimeSynchTo.Refresh()
            Else
                cbox_TimeSynchTo.SelectedIndex = -1
                cbox_TimeSynchTo.Refresh()
            End If
        End If


        PLTemp = Nothing

    End Sub

    ''' <summary>
    ''' Normalises delays before saving and keeps only items that end with both a positive
    ''' millisecond value and a positive second value. Non-video items with a nonzero type and no
    ''' milliseconds get them from seconds, capped at 300: 7 s gives 7000 ms, and 450 s becomes 300
    ''' s and 300000 ms. Videos with no milliseconds and a listed extension are probed, so a 12.5 s
    ''' clip gets 12500 ms. Items that already carry milliseconds are not recalculated.
    ''' </summary>
    Private Sub VerifyItemDuration()
        ' if an item duration is 0 then check to see if there is a cached time we can use.
        If PlayItems IsNot Nothing AndAlso PlayItems.Length > 0 Then
            Dim alChecked As New List(Of clsPlayFile2XML.PlayListItem)

            For Each P As clsPlayFile2XML.PlayListItem In PlayItems
                If P IsNot Nothing Then
                    If P.SrcType <> clsPlayFile2XML.PlayListItem.SRCTypes.Video _
                       And 0 <> P.SrcType _
                    Then
                        If P.DelayInMilliSeconds = 0 And P.DelayInSeconds > 0 Then
                            If P.DelayInSeconds <= 300 Then ' 5 minutes is max for Delay
                                P.DelayInMilliSeconds = P.DelayInSeconds * 1000
                            Else
                                P.DelayInSeconds = 300 ' 5 minutes is max for Delay
                                P.DelayInMilliSeconds = P.DelayInSeconds * 1000
                            End If
                        End If

                    ElseIf P.SrcType = clsPlayFile2XML.PlayListItem.SRCTypes.Video AndAlso P.DelayInMilliSeconds = 0 Then

                        Dim sExt As String = String.Empty
                        Try
                            sExt = IO.Path.GetExtension(P.SrcPath)
                        Catch ex As Exception
                            sExt = String.Empty
                        End Try
                        If String.IsNullOrWhiteSpace(sExt) Then
                            LOG.AddMSG("VerifyItemDuration: Could not extract Extention form " & P.SrcPath, True)
                            ' Jumping past the keep check drops the item from the result.
                            GoTo noaddthis
                        Else
                            ' Only these container extensions are probed; any other extension
                            ' drops the item.
                            If sExt.ToLower = ".avi" _
                            OrElse sExt.ToLower = ".mov" _
                            OrElse sExt.ToLower = ".mp4" _
                            OrElse sExt.ToLower = ".mpeg" _
                            OrElse sExt.ToLower = ".mpg" _
                            OrElse sExt.ToLower = ".mkv" _
                            Then
                                ' TimeSpan.Zero means the duration could not be read.
                                Dim t As TimeSpan = clsVideoDurationHelper.GetDuration(P.SrcPath)
                                If t <> TimeSpan.Zero Then
                                    P.DelayInMilliSeconds = t.TotalMilliseconds
                                    P.DelayInSeconds = t.TotalSeconds
                                Else
                                    ' remove this entry from playlist
                                    LOG.AddMSG("frmPlayList: VerifyItemDuration: Item " & P.SrcPath & " Could not Get Duration : Remove this item", True)
                                    P.DelayInMilliSeconds = 0           ' disables this item
                                    P.DelayInSeconds = 0
                                End If

                            Else
                                LOG.AddMSG("VerifyItemDuration: Extention not supported. " & sExt, True)
                                GoTo noaddthis
                            End If

                        End If


                    End If

                    ' Items skipped by both branches above, such as type 0, are kept only if they
                    ' already carry both values.
                    If P.DelayInMilliSeconds > 0 And P.DelayInSeconds > 0 Then
                        alChecked.Add(P)
                    End If
noaddthis:
                End If
            Next

            ' When every item fails the check, the old array stays in place and is saved
            ' unchanged.
            If alChecked IsNot Nothing AndAlso alChecked.Count > 0 Then
                PlayItems = alChecked.ToArray()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Same as RefreshDataGridView(), which selects the last row.
    ''' </summary>
    Private Sub ReBuildPlayListbox()
        RefreshDataGridView()
    End Sub

    ''' <summary>
    ''' Saves the playlist and attaches it to the target button. The steps run in this order:
    ''' resolve relative paths and keep only existing files, require one unscheduled item, default
    ''' image and template delays, and normalise durations. It then sets the old file aside, writes
    ''' the XML, rebuilds the button and closes with OK. Save As sets PLPath and _bSaveAsRename
    ''' before calling this. Any early exit leaves the form open.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim bError As Boolean = False

        If PlayItems Is Nothing Then
            plDialogResult = Windows.Forms.DialogResult.Cancel
            Exit Sub
        ElseIf PlayItems.Length <= 0 Then
            plDialogResult = Windows.Forms.DialogResult.Cancel
            Exit Sub
        End If

        ' insure that each item has a valid path
        Dim p As New clsPlayFile2XML.PlayListItem
        Dim arSafe() As clsPlayFile2XML.PlayListItem
        arSafe = Nothing
        Dim bAllScheduled As Boolean = True

        ' Relative paths are resolved before the existence check, and missing files are left out
        ' of arSafe without a message.
        For Each p In PlayItems
            If p Is Nothing Then Exit Sub
            ' Only rooted paths count as absolute. Others are resolved under MediaDir by
            ' playlist type, so "intro.wav" in an audio playlist becomes MediaDir\Audio\intro.wav.
            If Not IO.Path.IsPathRooted(p.SrcPath) Then
                ' no drive letter So assume it is in the media dir
                ' But must look at type
                Dim strTemp As String = p.SrcPath.Trim
                ' Adds the separator to the shared MediaDir itself, so later concatenations see it
                ' too.
                If Not MediaDir.EndsWith("\") Then
                    MediaDir = MediaDir & "\"
                End If
                Select Case _PLType
                    Case = clsMediaButton.SRCTypes.AudioPlaylist
                        p.SrcPath = MediaDir & "Audio\" & strTemp
                    Case = clsMediaButton.SRCTypes.BugPlaylist
                        p.SrcPath = MediaDir & "Templates\" & strTemp
                    Case Else
                        ' includes video or Image
                        p.SrcPath = MediaDir & strTemp
                End Select
            End If

            ' Only files that exist reach arSafe. With items a.png (present) and b.png (missing),
            ' arSafe holds just a.png.
            If glob_FileExists(p.SrcPath) Then
                If arSafe Is Nothing Then
                    ReDim arSafe(0)
                    arSafe(0) = New clsPlayFile2XML.PlayListItem
                    arSafe(0) = p
                Else
                    ' Grows the array by one slot per kept item; the new last slot takes p.
                    ReDim Preserve arSafe(arSafe.Length)
                    arSafe(arSafe.Length - 1) = p
                End If

            End If

            ' At least one item must be unscheduled
            If p.Scheduled = False Then
                ' Counted over all items, including ones dropped above for a missing file.
                bAllScheduled = False
            End If


        Next

        ' When every item is scheduled, the save stops after the warning and nothing is written.
        If bAllScheduled Then
            ' Warn if no unScheduled items
            Dim diaTemp As New diaMsgBox("Warning: At least one (1) item needs to be unScheduled. It will be the default when scheduled items expire", "Schedule Warning", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
            diaTemp.ShowDialog(Me)
            Exit Sub
        End If

        ' When none of the files exist, nothing is written and the result is Cancel, but the form
        ' stays open.
        If arSafe Is Nothing Then
            plDialogResult = Windows.Forms.DialogResult.Cancel
            Exit Sub
        End If

        PlayItems = arSafe
        arSafe = Nothing

        Dim pi As Integer = 0
        For Each p In PlayItems
            If p Is Nothing Then Continue For
            ' Images and templates without a delay get 5 seconds here, which VerifyItemDuration
            ' then turns into 5000 ms. pi tracks the position of p in PlayItems.
            If p.SrcType = clsPlayFile2XML.PlayListItem.SRCTypes.Image _
            Or p.SrcType = clsPlayFile2XML.PlayListItem.SRCTypes.Template Then
                If p.DelayInSeconds <= 0 Then
                    PlayItems(pi).DelayInSeconds = 5
                End If
            End If
            pi += 1
        Next

        ' Must follow the defaulting above; otherwise images with delay 0 would be dropped by its
        ' keep check.
        VerifyItemDuration()

        pi = 0
        p = Nothing

        Dim PLmain As New clsPlayFile2XML
        PLmain.arPlayListItems = PlayItems

        If Not Directory.Exists(MediaDir & "PlayLists") Then
            Directory.CreateDirectory(MediaDir & "PlayLists")
        End If

        ' A value containing a backslash is used as is; a bare name such as Lobby.plV becomes
        ' MediaDir\PlayLists\Lobby.plV.
        If PLPath.Contains("\") Then
            PLmain.PlayFilePath = PLPath
        Else
            PLmain.PlayFilePath = MediaDir & "PlayLists\" & PLPath
        End If

        Dim sBackupPath As String = ""
        If glob_FileExists(PLmain.PlayFilePath) Then
            Try
                ' The old file is set aside before the new one is written and put back if writing
                ' fails. A failure to set it aside stops the save with Cancel.
                Dim sBak As String = PLmain.PlayFilePath & ".bak"
                ' File.Move fails if the destination exists, so an older .bak is removed first.
                If File.Exists(sBak) Then File.Delete(sBak)
                File.Move(PLmain.PlayFilePath, sBak)
                sBackupPath = sBak
            Catch ex As Exception
                ' if we are disposing this form or it is already disposed then
                ' Do not display the error message below.
                If Me IsNot Nothing And Not Me.IsDisposed Then
                    Dim dia As New diaMsgBox("ERROR: Could not delete original playfile during update", "Update Error", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                    dia.ShowDialog(Me)
                    If Not dia Is Nothing Then
                        dia.Dispose()
                    End If
                End If
                plDialogResult = DialogResult.Cancel
                bError = True
                Exit Sub

            End Try
        End If

        ' Settings come from the controls at write time, not from the loaded file.
        PLmain.AutoResumePlaylist = chkAutoResume.Checked

        ' The combo index is cast straight to the role. With no selection, as for audio playlists,
        ' -1 is stored for both role and channel.
        PLmain.TimingRole = CType(cbox_TimingRole.SelectedIndex, clsPlayFile2XML.PlaylistTimingRole)
        PLmain.TimingSrcChannel = cbox_TimeSynchTo.SelectedIndex

        ' On failure, any new file is removed and the backup moved back; the form stays open with
        ' the edits.
        If Not SerializeXmlData(PLmain.PlayFilePath, PLmain) Then
            If sBackupPath <> "" Then
                Try
                    If File.Exists(PLmain.PlayFilePath) Then File.Delete(PLmain.PlayFilePath)
                    File.Move(sBackupPath, PLmain.PlayFilePath)
                Catch ex As Exception
                    ' do nothing
                End Try
            End If
            Dim dia As New diaMsgBox("ERROR: Could not serialize data", "Save Error", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
            dia.ShowDialog(Me)
            If Not dia Is Nothing Then
                dia.Dispose()
            End If
            Exit Sub
        Else
            ' Record the PlayListFile to the button data
            If sBackupPath <> "" Then
                Try
                    ' Reached only after a successful write, so the backup is no longer needed.
                    File.Delete(sBackupPath)
                Catch ex As Exception
                    ' do nothing
                End Try
            End If

            Dim f As New FileInfo(PLmain.PlayFilePath)

            If Not f Is Nothing Then

                ' A fresh button replaces the one at TargetButtonIdx. Its source becomes the
                ' playlist file and its thumbnail the file name, while the display settings are
                ' copied from the existing slot. The description comes from the new file name only
                ' after Save As.
                Dim mbtn As New clsMediaButton

                With mbtn
                    .ButtonItemNumber = TargetButtonIdx
                    .SRC_Type = _PLType
                    .SRC_Path = PLmain.PlayFilePath
                    .VideoDestination = TargetOutputName
                    .ThumbnailPath = f.Name
                    .ShowOnBackgroundLayer = glob_ButtonPage.MediaButtons(TargetButtonIdx).ShowOnBackgroundLayer
                    .LoopMedia = glob_ButtonPage.MediaButtons(TargetButtonIdx).LoopMedia
                    .TransitionName = glob_ButtonPage.MediaButtons(TargetButtonIdx).TransitionName
                    .TransitionCurve = glob_ButtonPage.MediaButtons(TargetButtonIdx).TransitionCurve
                    .TransitionDuration = glob_ButtonPage.MediaButtons(TargetButtonIdx).TransitionDuration
                    .ClipStopMethod = glob_ButtonPage.MediaButtons(TargetButtonIdx).ClipStopMethod
                    .ButtonGUID = glob_ButtonPage.MediaButtons(TargetButtonIdx).ButtonGUID
                    .RenderAudio = glob_ButtonPage.MediaButtons(TargetButtonIdx).RenderAudio
                    If _bSaveAsRename Then
                        .ButtonDescription = Path.GetFileNameWithoutExtension(f.Name)
                    Else
                        .ButtonDescription = glob_ButtonPage.MediaButtons(TargetButtonIdx).ButtonDescription
                    End If
                    .ResizeMethod = glob_ButtonPage.MediaButtons(TargetButtonIdx).ResizeMethod
                    .UserSelectedColorSwatch = glob_ButtonPage.MediaButtons(TargetButtonIdx).UserSelectedColorSwatch
                    .HotKeyChar = glob_ButtonPage.MediaButtons(TargetButtonIdx).HotKeyChar

                    ' Schedule and RTD subscriptions are carried over only when the slot already
                    ' held a source; an empty slot leaves the new button with its defaults.
                    If glob_ButtonPage.MediaButtons(TargetButtonIdx).SRC_Type <> clsMediaButton.SRCTypes.None Then
                        If glob_ButtonPage.MediaButtons(TargetButtonIdx).ButtonSchedule IsNot Nothing Then
                            .ButtonSchedule = glob_ButtonPage.MediaButtons(TargetButtonIdx).ButtonSchedule
                        End If
                        .RTD1_Subscription = glob_ButtonPage.MediaButtons(TargetButtonIdx).RTD1_Subscription
                        .RTD2_Subscription = glob_ButtonPage.MediaButtons(TargetButtonIdx).RTD2_Subscription
                        .RTD3_Subscription = glob_ButtonPage.MediaButtons(TargetButtonIdx).RTD3_Subscription
                        .RTD4_Subscription = glob_ButtonPage.MediaButtons(TargetButtonIdx).RTD4_Subscription
                    End If
                    glob_ButtonAvailable(mbtn, True)

                End With

                mbtn = Nothing

            End If

            f = Nothing

            frmUI.RefreshCurrentTabOnly()

            PLmain = Nothing
            plDialogResult = Windows.Forms.DialogResult.OK
            Me.Close()

        End If

    End Sub

    ''' <summary>
    ''' Right arrow and Enter copy the selected clips, the same as the Add button.
    ''' </summary>
    Private Sub dgv_Avail_KeyDown(sender As Object, e As KeyEventArgs) Handles dgv_Avail.KeyDown
        If dgv_Avail.Rows.Count > 0 Then
            If dgv_Avail.SelectedRows.Count = 0 Then
                Exit Sub
            End If

            If e.KeyCode = Keys.Right OrElse _
               e.KeyCode = Keys.Return Then

                ' Prevent the Right arrow from changing focus to the playlist DataGridView.
                e.Handled = True
                e.SuppressKeyPress = True
                MoveAvailToPlaylist()
            End If
        End If
    End Sub

    Private Sub dgv_Avail_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Avail.DoubleClick
        If dgv_Avail.SelectedRows.Count > 0 Then
            MoveAvailToPlaylist()
        End If
    End Sub

    ''' <summary>
    ''' Previews the thumbnail of the current available row. The lookup uses the displayed file
    ''' name, not the full path stored in Tag. The image comes from SafeImageFromFile rather than
    ''' the cache, so SetPreviewImage can dispose it later without affecting the grid thumbnails.
    ''' </summary>
    Private Sub dgv_Avail_SelectionChanged(sender As Object, e As EventArgs) Handles dgv_Avail.SelectionChanged
        Dim cr As DataGridViewRow
        Dim sMedia As String

        ' Show the Img for the current row
        If dgv_Avail.SelectedRows.Count = 0 Then
            Exit Sub
        End If

        If dgv_Avail.Columns.Contains("MediaFile") Then
            'we assume this is a MediaFile File Path
            cr = dgv_Avail.CurrentRow
            If cr IsNot Nothing AndAlso cr.Index >= 0 Then
                ' The ?. operator yields Nothing for an empty cell, which the next check skips.
                sMedia = cr.Cells("MediaFile").Value?.ToString()
                If Not String.IsNullOrEmpty(sMedia) Then
                    Dim sThumb As String = glob_FindThumbnailPath(sMedia)
                    If String.IsNullOrEmpty(sThumb) Then
                        SetPreviewImage(Nothing)
                        Return
                    Else
                        SetPreviewImage(SafeImageFromFile(sThumb))
                    End If
                End If

            End If

        End If
    End Sub

    ''' <summary>
    ''' Ctrl+Up and Ctrl+Down reorder the selection, and Delete removes it. Marking the key handled
    ''' keeps the grid from also moving its current cell.
    ''' </summary>
    Private Sub dgv_PlayList_KeyDown(sender As Object, e As KeyEventArgs) Handles dgv_PlayList.KeyDown
        ' Control + up arrow key Moves the selected item up
        If e.KeyCode = Keys.Up AndAlso e.Control Then
            e.Handled = True
            e.SuppressKeyPress = True  'Supresses the beep on invalid key if at TOP

            MoveSelectedItemUP()

            Exit Sub

        ElseIf e.KeyCode = Keys.Down AndAlso e.Control Then
            e.Handled = True
            e.SuppressKeyPress = True  'Supresses the beep on invalid key if at BOTTOM

            MoveSelectedItemDOWN()

            Exit Sub
        ElseIf e.KeyCode = Keys.Delete Then
            e.Handled = True
            e.SuppressKeyPress = True
            DeleteSelectedItem()
        End If
    End Sub

    ''' <summary>
    ''' Syncs the preview and the detail controls to the current playlist row. It is skipped while
    ''' _suspendPlayListEvents is raised, so during a rebuild it runs once, from
    ''' RefreshDataGridView, after the final selection is set.
    ''' </summary>
    Private Sub dgv_PlayList_SelectionChanged(sender As Object, e As EventArgs) Handles dgv_PlayList.SelectionChanged
        ' Ignore internal changes while we are rebuilding the grid
        If _suspendPlayListEvents Then
            Exit Sub
        End If

        If dgv_PlayList.SelectedRows Is Nothing OrElse dgv_PlayList.SelectedRows.Count = 0 Then
            Exit Sub
        End If

        Dim r As DataGridViewRow = dgv_PlayList.CurrentRow

        If r Is Nothing Then Exit Sub

        ' Use the row index as the PlayItems index
        Dim idx As Integer = r.Index
        If idx <= -1 OrElse idx >= dgv_PlayList.Rows.Count Then
            Exit Sub
        End If


        ' Show the Img for the current row
        Dim sMediaPath As String = String.Empty      ' Is only the Filename used at this grid
        Try
            If Not dgv_PlayList.Columns.Contains("FileName") Then
                Exit Sub
            Else
                Dim cellVal As Object = dgv_PlayList.Rows(idx).Cells("FileName").Value
                If cellVal Is Nothing Then
                    Exit Sub
                Else
                    sMediaPath = cellVal.ToString()
                End If
            End If

        Catch ex As Exception
            Exit Sub
        End Try

        Dim sThumbPath As String = String.Empty
        ' Only the file name shown in the grid is passed to the lookup, as in the available grid.
        sThumbPath = glob_FindThumbnailPath(sMediaPath)

        If String.IsNullOrEmpty(sThumbPath) Then
            ' no thumb to show
            SetPreviewImage(Nothing)
        Else
            If glob_FileExists(sThumbPath) Then
                Try
                    SetPreviewImage(SafeImageFromFile(sThumbPath))
                Catch ex As Exception
                    SetPreviewImage(Nothing)
                End Try
            Else
                SetPreviewImage(Nothing)
            End If
        End If


        ' If Playindex reflects valid index of PlayItems
        If PlayItems Is Nothing OrElse idx < 0 OrElse PlayItems.Length < idx + 1 Then Exit Sub

        ' Does PlayItems(idx) exist?
        If PlayItems(idx) Is Nothing Then Exit Sub


        ' set controls
        If PlayItems(idx).SrcType = clsPlayFile2XML.PlayListItem.SRCTypes.Video _
        Or PlayItems(idx).SrcType = clsPlayFile2XML.PlayListItem.SRCTypes.Audio Then
            ' Video and audio items get no editable delay here and Apply All is hidden; all other
            ' items can have their delay edited.
            cbox_Delay.Enabled = False
            chkApplyAll.Visible = False
        Else
            cbox_Delay.Enabled = True
            chkApplyAll.Visible = True
        End If

        cbox_Delay.Text = CStr(PlayItems(idx).DelayInSeconds)
        chk_Scheduled.Checked = PlayItems(idx).Scheduled

        ' The date pickers change only for scheduled items, so an unscheduled item shows the
        ' previous dates, which btnUpdate then writes to the selection as well.
        If PlayItems(idx).Scheduled Then
            dtp_Start.Value = PlayItems(idx).StartDateTime
            dtp_End.Value = PlayItems(idx).EndDateTime
        End If

    End Sub

    Private Sub btnUp_Click(sender As Object, e As EventArgs) Handles btnUp.Click
        MoveSelectedItemUP()
    End Sub

    ''' <summary>
    ''' Moves each selected item up one place by swapping it with its upper neighbour, working
    ''' top-down so an adjacent block moves together. Example: selecting {2, 3} in 5 items swaps 2
    ''' with 1, then 3 with 2, leaving the block at {1, 2} and reselecting it. Nothing moves when
    ''' the top selected item is already at 0.
    ''' </summary>
    Private Sub MoveSelectedItemUP()
        ' control+up in playlist
        If PlayItems Is Nothing OrElse PlayItems.Length <= 0 Then
            Exit Sub
        End If

        Dim selectedIndices As List(Of Integer) = GetSelectedPlayItemIndices()

        If selectedIndices.Count = 0 Then
            Exit Sub
        End If

        ' Already at top?
        If selectedIndices(0) <= 0 Then
            Exit Sub
        End If

        ' Positions past the end of PlayItems stop the move.
        If selectedIndices(selectedIndices.Count - 1) > PlayItems.Length - 1 Then
            selectedIndices = Nothing
            Exit Sub
        End If

        ' keep track of where items end up to reselect them all
        Dim arrCurrent(selectedIndices.Count - 1) As Integer

        For i As Integer = 0 To selectedIndices.Count - 1
            Dim selIdx As Integer = selectedIndices(i)

            ' swap item, moving items up
            Dim temp As clsPlayFile2XML.PlayListItem = PlayItems(selIdx - 1)
            Dim temp2 As clsPlayFile2XML.PlayListItem = PlayItems(selIdx)

            PlayItems(selIdx - 1) = temp2
            PlayItems(selIdx) = temp

            arrCurrent(i) = selIdx - 1

            temp = Nothing
            temp2 = Nothing
        Next

        RefreshDataGridView(arrCurrent)

    End Sub

    Private Sub btnDn_Click(sender As Object, e As EventArgs) Handles btnDn.Click
        MoveSelectedItemDOWN()
    End Sub

    ''' <summary>
    ''' Moves each selected item down one place, working bottom-up so an adjacent block moves
    ''' together. Example: {1, 2} in 5 items swaps 2 with 3, then 1 with 2, leaving the block at {2,
    ''' 3}. Nothing moves when the lowest selected item is already last.
    ''' </summary>
    Private Sub MoveSelectedItemDOWN()
        ' control+down in playlist
        If PlayItems Is Nothing OrElse PlayItems.Length <= 0 Then
            Exit Sub
        End If

        Dim selectedIndices As List(Of Integer) = GetSelectedPlayItemIndices()

        If selectedIndices.Count = 0 Then
            Exit Sub
        End If

        ' Already at bottom?
        If selectedIndices(selectedIndices.Count - 1) >= PlayItems.Length - 1 Then
            Exit Sub
        End If

        ' keep track of where items end up to reselect them all
        Dim arrCurrent(selectedIndices.Count - 1) As Integer

        ' move each selected item
        For i As Integer = selectedIndices.Count - 1 To 0 Step -1
            ' Going from the bottom keeps each swap from landing on an item that is still waiting
            ' to move.
            Dim selIdx As Integer = selectedIndices(i)

            ' swap item, moving items down 
            Dim temp As clsPlayFile2XML.PlayListItem = PlayItems(selIdx + 1)
            Dim temp2 As clsPlayFile2XML.PlayListItem = PlayItems(selIdx)

            PlayItems(selIdx + 1) = temp2
            PlayItems(selIdx) = temp

            arrCurrent(i) = selIdx + 1

            temp = Nothing
            temp2 = Nothing
        Next

        RefreshDataGridView(arrCurrent)

    End Sub

    ''' <summary>
    ''' Asks for a new name and saves under MediaDir\PlayLists with the extension for the playlist
    ''' type (.plA audio, .plB bug, .plV otherwise), then runs the normal save. Example: entering
    ''' "Lobby.txt" in a video playlist targets Lobby.plV once the cleaning helpers have run. An
    ''' existing file needs a Yes before it is overwritten.
    ''' </summary>
    Private Sub btnSaveAs_Click(sender As Object, e As EventArgs) Handles btnSaveAs.Click

        If PlayItems Is Nothing OrElse PlayItems.Length <= 0 Then
            Dim diaTemp As New diaMsgBox("There is nothing to save." & vbNewLine & _
                                     "Add at least one item to the playlist first.", "Save As", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
            diaTemp.ShowDialog(Me)
            diaTemp.Dispose()
            Exit Sub
        End If

        Dim suggest As String = String.Empty
        Try
            suggest = IO.Path.GetFileNameWithoutExtension(PLPath)
        Catch ex As Exception
            suggest = String.Empty
        End Try

        ' Screen coordinates of the form's centre, passed to InputBox to place the prompt.
        Dim myX As Integer = CInt(Location.X + (Me.Width / 2))
        Dim myY As Integer = CInt(Location.Y + (Me.Height / 2))

        Dim newName As String = InputBox("Enter New PlayList Name", "Save As..", suggest, myX, myY)

        If newName Is Nothing OrElse String.IsNullOrEmpty(newName.Trim) Then
            Exit Sub
        End If

        newName = CleanStrings4ReservedNames(newName)

        Dim sName As String = String.Empty
        Try
            ' Any extension the user typed is dropped so the type-specific one below is used.
            sName = IO.Path.GetFileNameWithoutExtension(newName.Trim)
        Catch ex As Exception
            sName = newName.Trim
        End Try

        sName = CleanString4Paths(sName)

        If String.IsNullOrEmpty(sName) OrElse String.IsNullOrEmpty(sName.Trim) Then
            Exit Sub
        End If

        Dim sPostFix As String = ".plV"
        Select Case _PLType
            Case = clsMediaButton.SRCTypes.AudioPlaylist
                sPostFix = ".plA"
            Case = clsMediaButton.SRCTypes.BugPlaylist
                sPostFix = ".plB"
            Case Else
                ' includes video or Image
                sPostFix = ".plV"
        End Select

        If Not MediaDir.EndsWith("\") Then
            MediaDir = MediaDir & "\"
        End If

        ' The path always contains a backslash, so btnSave_Click uses it as is rather than
        ' prefixing PlayLists again.
        Dim sFilePath As String = MediaDir & "PlayLists\" & sName.Trim & sPostFix

        If glob_FileExists(sFilePath) Then
            If MsgBox(sName.Trim & sPostFix & vbNewLine & "File Exists. Overwrite Existing?", MsgBoxStyle.YesNo, "File Exists") = MsgBoxResult.No Then
                Exit Sub
            End If
        End If

        ' Both are set before the save so btnSave_Click writes to the new path and takes the
        ' button description from the new name.
        PLPath = sFilePath
        _bSaveAsRename = True
        btnSave_Click(sender, e)

    End Sub

    ''' <summary>
    ''' Closes without saving; plDialogResult keeps its last value.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' The date pickers and labels are shown only while the item is marked scheduled.
    ''' </summary>
    Private Sub chk_Scheduled_CheckedChanged(sender As Object, e As EventArgs) Handles chk_Scheduled.CheckedChanged

        If chk_Scheduled.Checked Then
            dtp_Start.Visible = True
            dtp_End.Visible = True
            lblStart.Visible = True
            lblEnd.Visible = True
        Else
            dtp_Start.Visible = False
            dtp_End.Visible = False
            lblStart.Visible = False
            lblEnd.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Applies the delay, and for a normal update the schedule, to the playlist items. With Apply
    ''' All checked, only image and template delays change, across the whole list. Otherwise every
    ''' selected item gets the schedule flag, the delay and both dates. A non-numeric delay becomes
    ''' 5. Example: "7.5" gives 7.5 s and 7500 ms on each target item.
    ''' </summary>
    Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdate.Click
        ' collect current selected rows in playlist 
        If PlayItems Is Nothing Then
            Exit Sub
        End If

        If chk_Scheduled.Checked = True Then
            ' Checked only when scheduling; the end must not be before the start.
            If dtp_End.Value < dtp_Start.Value Then
                MsgBox("Start Date MUST be before End Date", MsgBoxStyle.Information, "Schedule Error")
                Exit Sub
            End If
        End If

        If Not IsNumeric(cbox_Delay.Text) Then
            cbox_Delay.Text = "5"
        End If
        Dim iDelay As Double = CDbl(cbox_Delay.Text.Trim)
        Dim iDelayMils As Double = iDelay * 1000
        Dim selectedIndices As List(Of Integer) = GetSelectedPlayItemIndices()

        ' Apply All sets only the delay, and only on image and template items.
        If chkApplyAll.Checked Then
            For i As Integer = 0 To PlayItems.Length - 1
                If PlayItems(i).SrcType = clsPlayFile2XML.PlayListItem.SRCTypes.Image _
                OrElse PlayItems(i).SrcType = clsPlayFile2XML.PlayListItem.SRCTypes.Template Then
                    PlayItems(i).DelayInSeconds = iDelay
                    PlayItems(i).DelayInMilliSeconds = iDelayMils
                End If
            Next
            ' Apply All is cleared after one use, so the next update goes back to the selected
            ' items.
            chkApplyAll.Checked = False
        Else
            For Each sel As Integer In selectedIndices
                If sel > -1 AndAlso sel < PlayItems.Length AndAlso PlayItems(sel) IsNot Nothing Then
                    PlayItems(sel).Scheduled = chk_Scheduled.Checked
                    PlayItems(sel).DelayInSeconds = iDelay
                    PlayItems(sel).DelayInMilliSeconds = iDelayMils
                    PlayItems(sel).StartDateTime = dtp_Start.Value
                    PlayItems(sel).EndDateTime = dtp_End.Value
                End If
            Next
        End If

        ' Rebuild the playlist grid and restore the full selection
        RefreshDataGridView(selectedIndices.ToArray())

    End Sub

    ''' <summary>
    ''' Shown each time the box is checked, to warn that Apply All changes delays only.
    ''' </summary>
    Private Sub chkApplyAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkApplyAll.CheckedChanged
        If chkApplyAll.Checked = True Then
            MsgBox("NOTE: This setting will apply the Delay Value to only the IMAGES and BUG OVERLAYS in playlist and will NOT apply any schedule information." _
                   & vbNewLine & "Please select items individually to set schedule information", MsgBoxStyle.Information, "Apply All Note")
        End If
    End Sub

    Private Sub cbox_Delay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbox_Delay.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Adds display names in Displays order, skipping Nothing entries, so the combo index saved as
    ''' TimingSrcChannel refers to a position in this list. It also resets the combo to no
    ''' selection, disabled, with its label hidden.
    ''' </summary>
    Private Sub PopulateCBOX_TimeSRCNames()
        If Displays IsNot Nothing AndAlso Displays.Length > 0 Then
            For i As Integer = 0 To Displays.Length - 1
                If Displays(i) IsNot Nothing Then
                    cbox_TimeSynchTo.Items.Add(Displays(i).DisplayName)
                End If
            Next
        End If
        cbox_TimeSynchTo.SelectedIndex = -1
        cbox_TimeSynchTo.Enabled = False
        lblTimingSRC.Visible = False
    End Sub

    Private Sub txtFind_TextChanged(sender As Object, e As EventArgs) Handles txtFind.TextChanged
        FilterAvailableItems(txtFind.Text)
    End Sub

    ''' <summary>
    ''' Rebuilds the available grid from the AvailClips snapshot, keeping clips whose name contains
    ''' the search text, ignoring case; an empty search shows all. Example: "LOOP" keeps
    ''' intro_loop.mp4. Thumbnails come from the cache, so refiltering does not reload files.
    ''' </summary>
    Private Sub FilterAvailableItems(ByVal searchString As String)
        ' Clear current datagridview
        dgv_Avail.Rows.Clear()

        ' Re-adds items whose names contain the search characters.
        If AvailClips Is Nothing Then
            Exit Sub
        End If

        For i As Integer = 0 To AvailClips.Length - 1
            If AvailClips(i) IsNot Nothing Then
                Dim clipName As String = AvailClips(i).ClipName

                If String.IsNullOrEmpty(searchString) OrElse clipName.IndexOf(searchString, StringComparison.OrdinalIgnoreCase) >= 0 Then
                    AddAvailRow(AvailClips(i))
                End If

            End If
        Next
    End Sub

    Private Function FindMyString(ByVal searchString As String) As Integer
        Return -1
    End Function

    ''' <summary>
    ''' Swaps in a new preview image and disposes the previous one unless it is the same instance.
    ''' Callers pass images that nothing else owns, never cached thumbnails.
    ''' </summary>
    Private Sub SetPreviewImage(ByVal img As Image)
        Dim old As Image = picPreview.Image
        picPreview.Image = img
        If old IsNot Nothing AndAlso old IsNot img Then
            old.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Fills the explanation label once the form is visible.
    ''' </summary>
    Private Sub frmPlayListEdit_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim sExp As String = ""
        sExp = "Timing Roles control how the playlist will advance." & vbNewLine
        sExp = sExp & "InternalClock - use the delays in the playlist." & vbNewLine
        sExp = sExp & "ExternalClock - listen to another playlist for queue" & vbNewLine
        sExp = sExp & "   when to advance." & vbNewLine
        sExp = sExp & "MasterClock - Synch ExternalClock Playlists" & vbNewLine
        sExp = sExp & "   to this playlist." & vbNewLine

        lblExplainTimingRole.Text = sExp

    End Sub

    ''' <summary>
    ''' Index 1 is ListenToLocalMaster, the second role added in LoadPlayFile. Only that role can
    ''' pick a sync source, and any other role clears it.
    ''' </summary>
    Private Sub cbox_TimingRole_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbox_TimingRole.SelectedIndexChanged
        ' enable this settings depending on item clicked
        If _PLType <> clsMediaButton.SRCTypes.AudioPlaylist Then
            If cbox_TimingRole.SelectedIndex >= 0 Then
                If cbox_TimingRole.SelectedIndex = 1 Then
                    cbox_TimeSynchTo.Enabled = True
                    cbox_TimeSynchTo.Refresh()
                    ' listen to master
                Else
                    ' not listen to master
                    cbox_TimeSynchTo.SelectedIndex = -1
                    cbox_TimeSynchTo.Enabled = False
                    cbox_TimeSynchTo.Refresh()

                End If
            Else
                ' no selection yet
                cbox_TimeSynchTo.SelectedIndex = -1
                cbox_TimeSynchTo.Enabled = False
                cbox_TimeSynchTo.Refresh()
            End If
        End If
    End Sub

    Private Sub chkAutoResume_CheckedChanged(sender As Object, e As EventArgs) Handles chkAutoResume.CheckedChanged

    End Sub

    ''' <summary>
    ''' Applies the shared grid styling before the grids are filled.
    ''' </summary>
    Private Sub frmPlayListEdit_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Make the datagridview fit in with other controls
        glob_SetupDatagridStyle()

        Me.dgv_Avail.BackgroundColor = _ObraVia_Black
        dgv_Avail.ColumnHeadersDefaultCellStyle = glob_DataGridViewColumnStyle
        dgv_Avail.DefaultCellStyle = glob_DataGridViewCellStyle
        dgv_Avail.GridColor = _ObraVia_DarkGrey

        Me.dgv_PlayList.BackgroundColor = _ObraVia_Black
        dgv_PlayList.ColumnHeadersDefaultCellStyle = glob_DataGridViewColumnStyle
        dgv_PlayList.DefaultCellStyle = glob_DataGridViewCellStyle
        dgv_PlayList.GridColor = _ObraVia_DarkGrey

    End Sub

    ''' <summary>
    ''' Rows are cleared before the cache is disposed so no cell still shows a disposed image. The
    ''' preview is disposed through SetPreviewImage, then each cached image is disposed once and the
    ''' cache is emptied.
    ''' </summary>
    Private Sub frmPlayListEdit_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Dispose of thumbnail images and cached thumbs so the form fully "flushes" its image memory
        Try

            ' Clear the data grid views
            dgv_Avail.Rows.Clear()
            dgv_PlayList.Rows.Clear()

        Catch ex As Exception 'suppress exceptions
        End Try

        ' Release the preview image

        SetPreviewImage(Nothing)


        ' Cached Nothing entries from thumbnail misses are skipped.
        If _thumbCache IsNot Nothing Then
            ' Dispose all cached images
            For Each img As Image In _thumbCache.Values
                If img IsNot Nothing Then
                    Try
                        img.Dispose()
                    Catch ex As Exception
                        ' do nothing
                    End Try
                End If
            Next

            ' Empty the cache dictionary so those images can be GC'ed
            _thumbCache.Clear()

        End If

    End Sub


End Class
