' Edits one playlist file: Initialize fills the left list (AvailClips and lst_Avail) from the
' global media buttons that fit the playlist kind and target output, then LoadPlayFile reads any
' existing XML playlist into PlayItems and the right list. PlayItems and lst_PlayList are kept in
' step by index: adding appends to both, deleting removes the same index from both, and moving
' swaps the same pair in both, so a change to one must be mirrored in the other. btnUpdate_Click
' copies the delay and schedule controls back into PlayItems. btnSave_Click resolves relative
' paths, drops missing files, requires at least one unscheduled item, serialises the list and
' registers the playlist on the target button. Initialize sets TargetOutputName and _PLType, which
' LoadAvail and the save step read, so it has to run before the form is used.
Imports System.IO
Public Class frmPlayListEdit
    ''' <summary>
    ''' May be a bare file name or a path; btnSave_Click treats a value with no backslash as a name
    ''' inside MediaDir\PlayLists.
    ''' </summary>
    Public PLPath As String    'playlist path
    Public TargetOutputName As String = ""
    Public TargetButtonIdx As Integer = 0
    Public CurrentDelay As Integer = -1
    ''' <summary>
    ''' Chooses which buttons LoadAvail offers, which subfolder relative item paths are resolved
    ''' into on save, and whether the timing controls are used at all (AudioPlaylist turns them
    ''' off).
    ''' </summary>
    Public _PLType As clsMediaButton.SRCTypes = clsMediaButton.SRCTypes.None
    Private PLxml As clsPlayFile2XML
    ''' <summary>
    ''' Parallel to lst_PlayList: entry i is the item shown on row i. It stays Nothing until the
    ''' first item is added or a playlist file is loaded.
    ''' </summary>
    Private PlayItems() As clsPlayFile2XML.PlayListItem
    ''' <summary>
    ''' Ignore until a save is tried; Cancel when save has nothing to write or cannot delete the old
    ''' file; OK only after a successful save.
    ''' </summary>
    Public plDialogResult As DialogResult = Windows.Forms.DialogResult.Ignore 'set by the form when save or cancel is clicked
    Private Button_GUID As String = ""
    ''' <summary>
    ''' Sorted by ClipName in the same order as the rows of lst_Avail, so lst_Avail.SelectedIndex is
    ''' used directly as an index into this array.
    ''' </summary>
    Private AvailClips() As ClipInfo

#Region "Available"

    ''' <summary>
    ''' One candidate clip taken from a media button. LoadAvail sets only ClipName, ClipPath,
    ''' ClipType and ThumbPath, so ClipDuration stays 0 and an item added from the available list
    ''' starts with DelayInSeconds 0.
    ''' </summary>
    Public Class ClipInfo

        Public ClipPath As String
        Public ClipName As String
        Public ThumbPath As String
        Public ClipDuration As Double
        Public IndexPosition As Integer
        Public ClipType As SRCTypes

        Public Class MyComparer
            Implements IComparer

            ''' <summary>
            ''' Orders clips by ClipName with String.CompareTo. Both arguments must be ClipInfo; a
            ''' Nothing ClipName on the left side throws, which LoadAvail swallows around its Sort
            ''' call.
            ''' </summary>
            Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
            Implements IComparer.Compare
                Dim first As ClipInfo = CType(x, ClipInfo)
                Dim second As ClipInfo = CType(y, ClipInfo)
                Return first.ClipName.CompareTo(second.ClipName)
            End Function
        End Class

    End Class

    ''' <summary>
    ''' Converted to and from clsMediaButton.SRCTypes and PlayListItem.SRCTypes with CType, which
    ''' maps enum values by number, so the numbers here have to match those types for Video, Image,
    ''' Template and Audio.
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

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Me.MoveAvailToPlaylist()
    End Sub

    ''' <summary>
    ''' Appends the selected available clip to the end of both PlayItems and lst_PlayList. The same
    ''' clip can be added more than once.
    ''' </summary>
    Private Sub MoveAvailToPlaylist()
        ' Nothing selected in the available list means nothing to add.
        If Me.lst_Avail.SelectedIndex <= -1 Then Exit Sub
        If Me.AvailClips(Me.lst_Avail.SelectedIndex).ClipPath.Trim = "" Then Exit Sub
        ' The first added item creates a one-element array; later items grow it in the Else
        ' branch.
        If Me.PlayItems Is Nothing Then
            ReDim Me.PlayItems(0)
            Me.PlayItems(0) = New clsPlayFile2XML.PlayListItem
            Me.PlayItems(0).SrcPath = Me.AvailClips(Me.lst_Avail.SelectedIndex).ClipPath
            Me.PlayItems(0).DelayInSeconds = Me.AvailClips(Me.lst_Avail.SelectedIndex).ClipDuration
            Me.PlayItems(0).SrcType = CType(Me.AvailClips(Me.lst_Avail.SelectedIndex).ClipType, clsPlayFile2XML.PlayListItem.SRCTypes)
            ' The row shows only the file name while PlayItems keeps the full path, so rows are
            ' matched to items by index, not by text.
            Dim fInfo As FileInfo = New FileInfo(Me.PlayItems(0).SrcPath)
            If fInfo IsNot Nothing Then
                Me.lst_PlayList.Items.Add(fInfo.Name)
                fInfo = Nothing
            End If
        Else
            ' ReDim Preserve to the current Length adds exactly one slot: with 3 items the bounds
            ' become 0..3 and the new item goes in slot 3.
            ReDim Preserve Me.PlayItems(Me.PlayItems.Length)
            Me.PlayItems(PlayItems.Length - 1) = New clsPlayFile2XML.PlayListItem
            Me.PlayItems(Me.PlayItems.Length - 1).SrcPath = Me.AvailClips(Me.lst_Avail.SelectedIndex).ClipPath
            Me.PlayItems(Me.PlayItems.Length - 1).DelayInSeconds = Me.AvailClips(Me.lst_Avail.SelectedIndex).ClipDuration
            Me.PlayItems(Me.PlayItems.Length - 1).SrcType = CType(Me.AvailClips(Me.lst_Avail.SelectedIndex).ClipType, clsPlayFile2XML.PlayListItem.SRCTypes)
            Dim fInfo As FileInfo = New FileInfo(Me.PlayItems(Me.PlayItems.Length - 1).SrcPath)
            If fInfo IsNot Nothing Then
                Me.lst_PlayList.Items.Add(fInfo.Name)
                fInfo = Nothing
            End If
        End If
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click, btnPlayDelete.Click
        Me.DeleteSelectedItem()
    End Sub

    ''' <summary>
    ''' Builds a new array one shorter than PlayItems, copying every entry except the selected index
    ''' and keeping order. Example: 4 items, row 1 selected, gives a 3-slot array holding old items
    ''' 0, 2 and 3.
    ''' </summary>
    Private Sub DeleteSelectedItem()
        Dim CompareID As Integer = Me.lst_PlayList.SelectedIndex
        Dim strItem As String
        If CompareID < 0 Then Exit Sub
        strItem = Me.lst_PlayList.Items(CompareID).ToString
        If CompareID > -1 Then
            ' An upper bound of Length - 2 gives Length - 1 slots; deleting the only item leaves
            ' an empty array, which btnSave_Click then treats as nothing to save.
            Dim tmpArray(PlayItems.Length - 2) As clsPlayFile2XML.PlayListItem
            Dim i As Integer = 0
            Dim j As Integer = 0
            For i = 0 To PlayItems.Length - 1
                If i <> CompareID And PlayItems(i) IsNot Nothing Then
                    ' The new object is replaced at once by the existing reference, so the kept
                    ' entries are the same item objects, not copies.
                    tmpArray(j) = New clsPlayFile2XML.PlayListItem
                    tmpArray(j) = PlayItems(i)
                    j = j + 1
                End If
            Next i
            ' The same index is removed from the list box so rows and PlayItems stay aligned.
            Me.lst_PlayList.Items.RemoveAt(CompareID)
            PlayItems = tmpArray


        End If
    End Sub


    ''' <summary>
    ''' Entry point for the form: resets both lists, sets the title, stores the playlist kind,
    ''' target output and button index, then fills the available list and loads the existing
    ''' playlist.
    ''' </summary>
    Public Sub Initialize(ByVal PlayListPath As String, ByVal TargetDisplay As String,
                          ByVal plType As clsMediaButton.SRCTypes, ByVal iTargetButton As Integer)
        Me.lst_Avail.Items.Clear()
        Me.lst_PlayList.Items.Clear()
        Me.PLPath = PlayListPath
        Me.Text = "Play List Editor"
        ' The file name is added to the title only when the playlist file already exists.
        If PLPath <> "" Then
            If File.Exists(PLPath) Then
                Dim fInfo As FileInfo = Nothing
                Try
                    fInfo = New FileInfo(Me.PLPath)
                Catch ex As Exception
                    fInfo = Nothing
                End Try
                If fInfo IsNot Nothing Then Me.Text &= " - " & fInfo.Name
            End If
        End If
        ' Audio playlists do not use timing roles, so both timing boxes are disabled;
        ' cbox_TimingRole_SelectedIndexChanged also skips them for this kind.
        If plType = clsMediaButton.SRCTypes.AudioPlaylist Then
            'do not go through all the trouble of sending data to client for this one
            'since it is bypassed anyways
            Me.cbox_TimingRole.Enabled = False
            Me.cbox_TimeSynchTo.Enabled = False
        End If

        Me._PLType = plType
        ' Stored trimmed and upper-case because LoadAvail compares it with each button's
        ' upper-cased VideoDestination.
        Me.TargetOutputName = TargetDisplay.Trim.ToUpper
        Me.TargetButtonIdx = iTargetButton
        Me.LoadAvail(plType)
        Me.LoadPlayFile()
    End Sub

    ''' <summary>
    ''' Selects candidate clips by button type and playlist kind: Audio buttons only for an
    ''' AudioPlaylist whose destination is "AUDIO" and whose file exists; Image or Video buttons
    ''' only for a VideoPlaylist with the same destination as the target; Template buttons only for
    ''' a BugPlaylist with the same destination. Only the audio branch checks that the file exists.
    ''' </summary>
    Private Sub LoadAvail(ByVal PLType As clsMediaButton.SRCTypes)
        If PLType = SRCTypes.None Then Exit Sub 'something is wrong
        ' With no target output name nothing is offered and lst_Avail stays empty.
        If Me.TargetOutputName.Trim = "" Then Exit Sub
        Dim myList As New ArrayList
        Dim BtnIdx As Integer = 0
        If glob_ButtonPage.MediaButtons Is Nothing Then Exit Sub
        For BtnIdx = 0 To glob_ButtonPage.MediaButtons.Length - 1
            If glob_ButtonPage.MediaButtons.Length < BtnIdx Then Exit For
            ' The scan stops at the first Nothing slot, so buttons after a gap in MediaButtons are
            ' not considered.
            If glob_ButtonPage.MediaButtons(BtnIdx) Is Nothing Then Exit For
            'normal audio
            If glob_ButtonPage.MediaButtons(BtnIdx).SRC_Type = clsMediaButton.SRCTypes.Audio Then
                If PLType = clsMediaButton.SRCTypes.AudioPlaylist Then
                    ' Audio buttons are matched by the fixed destination "AUDIO" rather than by
                    ' the target output name.
                    If glob_ButtonPage.MediaButtons(BtnIdx).VideoDestination.Trim.ToUpper = "AUDIO" Then
                        If glob_ButtonPage.MediaButtons(BtnIdx).SRC_Path.ToString.Trim <> "" Then
                            If System.IO.File.Exists(glob_ButtonPage.MediaButtons(BtnIdx).SRC_Path.ToString.Trim) = True Then
                                Dim myInfo As New ClipInfo
                                myInfo.ClipName = IO.Path.GetFileName(glob_ButtonPage.MediaButtons(BtnIdx).SRC_Path.ToString.Trim)
                                myInfo.ClipPath = glob_ButtonPage.MediaButtons(BtnIdx).SRC_Path.ToString.Trim
                                myInfo.ClipType = CType(glob_ButtonPage.MediaButtons(BtnIdx).SRC_Type, SRCTypes)
                                myInfo.ThumbPath = glob_ButtonPage.MediaButtons(BtnIdx).ThumbnailPath
                                If myInfo IsNot Nothing Then
                                    myList.Add(myInfo)
                                End If
                            End If
                        End If
                    End If
                End If
            ElseIf glob_ButtonPage.MediaButtons(BtnIdx).SRC_Type = clsMediaButton.SRCTypes.Image Or
                glob_ButtonPage.MediaButtons(BtnIdx).SRC_Type = clsMediaButton.SRCTypes.Video Then
                If PLType = clsMediaButton.SRCTypes.VideoPlaylist Then
                    If glob_ButtonPage.MediaButtons(BtnIdx).VideoDestination.Trim.ToUpper = Me.TargetOutputName.Trim.ToUpper Then
                        Dim myInfo As New ClipInfo
                        myInfo.ClipName = IO.Path.GetFileName(glob_ButtonPage.MediaButtons(BtnIdx).SRC_Path.ToString.Trim)
                        myInfo.ClipPath = glob_ButtonPage.MediaButtons(BtnIdx).SRC_Path.ToString.Trim
                        myInfo.ClipType = CType(glob_ButtonPage.MediaButtons(BtnIdx).SRC_Type, SRCTypes)
                        myInfo.ThumbPath = glob_ButtonPage.MediaButtons(BtnIdx).ThumbnailPath
                        If myInfo IsNot Nothing Then
                            myList.Add(myInfo)
                        End If
                    End If
                End If
            ElseIf glob_ButtonPage.MediaButtons(BtnIdx).SRC_Type = clsMediaButton.SRCTypes.Template Then
                If PLType = clsMediaButton.SRCTypes.BugPlaylist Then
                    If glob_ButtonPage.MediaButtons(BtnIdx).VideoDestination.Trim.ToUpper = Me.TargetOutputName.Trim.ToUpper Then
                        Dim myInfo As New ClipInfo
                        myInfo.ClipName = IO.Path.GetFileName(glob_ButtonPage.MediaButtons(BtnIdx).SRC_Path.ToString.Trim)
                        myInfo.ClipPath = glob_ButtonPage.MediaButtons(BtnIdx).SRC_Path.ToString.Trim
                        myInfo.ClipType = CType(glob_ButtonPage.MediaButtons(BtnIdx).SRC_Type, SRCTypes)
                        myInfo.ThumbPath = glob_ButtonPage.MediaButtons(BtnIdx).ThumbnailPath
                        If myInfo IsNot Nothing Then
                            myList.Add(myInfo)
                        End If

                    End If
                End If
            End If
        Next BtnIdx
        ' Cleared here so the rows are rebuilt from exactly the AvailClips array built below.
        Me.lst_Avail.Items.Clear()
        ' With no matching buttons the list box stays empty and AvailClips is left as it was.
        If myList IsNot Nothing AndAlso myList.Count > 0 Then
            Try
                ' Sorting before ToArray makes the array and the rows share one order, which
                ' MoveAvailToPlaylist depends on.
                myList.Sort(New ClipInfo.MyComparer)
            Catch ex As Exception

            End Try
            Try
                Me.AvailClips = CType(myList.ToArray(GetType(ClipInfo)), ClipInfo())
            Catch ex As Exception
                Me.AvailClips = Nothing
            End Try
            If Me.AvailClips IsNot Nothing Then
                ' Each entry added above is non-Nothing, so every array entry gets a row and the
                ' indexes line up.
                For Each aPic As ClipInfo In Me.AvailClips
                    If aPic IsNot Nothing Then
                        Me.lst_Avail.Items.Add(aPic.ClipName)
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the Tag of a PictureBox sender in a message box; any other sender type is ignored.
    ''' </summary>
    Private Sub IMG_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If sender.GetType.Name = "PictureBox" Then
            Try
                MsgBox(CType(sender, PictureBox).Tag)
            Catch ex As Exception

            End Try
        End If
    End Sub
#End Region


    ''' <summary>
    ''' Fills the timing-role box, then reads the playlist XML and keeps only items whose files
    ''' still exist, restoring auto-resume, timing role and sync source from the file.
    ''' </summary>
    Private Sub LoadPlayFile()
        'add timing roles
        Me.cbox_TimingRole.Items.Add(clsPlayFile2XML.PlaylistTimingRole.Independant. _
            ToString.Replace("Independant", "Independent"))
        Me.cbox_TimingRole.Items.Add(clsPlayFile2XML.PlaylistTimingRole.ListenToLocalMaster.ToString)
        Me.cbox_TimingRole.Items.Add(clsPlayFile2XML.PlaylistTimingRole.MasterClockSource.ToString)
        Me.cbox_TimingRole.Items.Add(clsPlayFile2XML.PlaylistTimingRole.ListenToNetworkMaster.ToString)

        ' A new playlist has no file yet: only the sync-source names are filled and PlayItems
        ' stays Nothing until the first item is added.
        If Not File.Exists(Me.PLPath) Then
            'definately do not put schedule info on images or bugs until an XML exists
            PopulateCBOX_TimeSRCNames()
            Exit Sub
        End If
        Dim tmpPlXML As New clsPlayFile2XML
        Dim aPlayItem As clsPlayFile2XML.PlayListItem

        ' Items are loaded only when DeSerializeXmlData reports success and the result has an item
        ' array.
        If DeSerializeXmlData(Me.PLPath, tmpPlXML) Then
            If tmpPlXML IsNot Nothing Then
                If tmpPlXML.arPlayListItems IsNot Nothing Then
                    Dim listedItems As New ArrayList
                    For Each aPlayItem In tmpPlXML.arPlayListItems
                        'what if an item was removed from desktop? does the playlist xml stay the same as a playfile?
                        'will just have to do some checking here to be strict with the playlist data matching the actual file, otherwise HUGE problem
                        If aPlayItem.SrcPath.Trim <> "" AndAlso File.Exists(aPlayItem.SrcPath.Trim) Then
                            Dim fInfo As FileInfo = Nothing
                            Try
                                fInfo = New FileInfo(aPlayItem.SrcPath.Trim)
                            Catch ex As Exception
                                fInfo = Nothing
                            End Try
                            If fInfo IsNot Nothing Then
                                If fInfo IsNot Nothing Then
                                    Try
                                        Me.lst_PlayList.Items.Add(fInfo.Name)
                                        ' The item is kept only after its row was added, so every
                                        ' kept item has a matching row at the same index.
                                        listedItems.Add(aPlayItem)
                                    Catch ex As Exception

                                    End Try
                                    fInfo = Nothing
                                End If
                            End If
                        End If
                    Next
                    ' Built from the kept items only; if none survive, PlayItems becomes an empty
                    ' array rather than Nothing.
                    Me.PlayItems = CType(listedItems.ToArray(GetType(clsPlayFile2XML.PlayListItem)), clsPlayFile2XML.PlayListItem())
                    ' This disables the sync box and hides its label; the ListenToLocalMaster
                    ' branch below turns them back on.
                    PopulateCBOX_TimeSRCNames()
                    Me.chkAutoResume.Checked = tmpPlXML.AutoResumePlaylist
                    If Me._PLType <> clsMediaButton.SRCTypes.AudioPlaylist Then
                        ' Setting SelectedIndex raises cbox_TimingRole_SelectedIndexChanged, which
                        ' enables or clears the sync box before the lines below set it again.
                        Me.cbox_TimingRole.SelectedIndex = CInt(tmpPlXML.TimingRole)
                        If tmpPlXML.TimingRole = clsPlayFile2XML.PlaylistTimingRole.ListenToLocalMaster Then
                            ' The sync box takes the form's own Enabled state rather than a fixed
                            ' True.
                            Me.cbox_TimeSynchTo.Enabled = Me.Enabled
                            Me.lblTimingSRC.Visible = True
                            ' The saved channel is restored only if it is a valid row: channel 3
                            ' with two display names gives -1, no selection.
                            Me.cbox_TimeSynchTo.SelectedIndex = If(tmpPlXML.TimingSrcChannel < Me.cbox_TimeSynchTo.Items.Count, tmpPlXML.TimingSrcChannel, -1)
                            Me.cbox_TimeSynchTo.Refresh()
                        Else
                            Me.cbox_TimeSynchTo.SelectedIndex = -1
                            Me.cbox_TimeSynchTo.Refresh()
                        End If
                    End If
                    tmpPlXML = Nothing
                    aPlayItem = Nothing
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends one row per PlayItems entry whose file exists, using the full SrcPath as the row
    ''' text; it does not clear the list box first.
    ''' </summary>
    Private Sub ReBuildPlayListbox()
        If PlayItems Is Nothing Then Exit Sub
        Dim i As Integer = 0
        For i = 0 To PlayItems.Length - 1
            If PlayItems IsNot Nothing AndAlso PlayItems(i) IsNot Nothing _
                AndAlso PlayItems(i).SrcPath <> "" _
                AndAlso File.Exists(PlayItems(i).SrcPath) Then
                Dim fInfo As FileInfo = Nothing
                Try
                    fInfo = New FileInfo(PlayItems(i).SrcPath)
                Catch ex As Exception
                    fInfo = Nothing
                End Try
                If fInfo IsNot Nothing Then
                    Me.lst_PlayList.Items.Add(PlayItems(i).SrcPath)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Validates and normalises PlayItems, writes them with the timing settings to the playlist
    ''' XML, then registers the playlist on the target button and closes the form.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim bFailedToDeleteAtUpdate As Boolean = False
        ' An empty or missing list is not saved; the result becomes Cancel and the form stays
        ' open.
        If Me.PlayItems Is Nothing Then
            Me.plDialogResult = Windows.Forms.DialogResult.Cancel
            Exit Sub
        End If
        If PlayItems.Length <= 0 Then
            Me.plDialogResult = Windows.Forms.DialogResult.Cancel
            Exit Sub
        End If
        Dim pItem As New clsPlayFile2XML.PlayListItem
        Dim tmpPlayItem() As clsPlayFile2XML.PlayListItem = Nothing
        Dim bAllScheduled As Boolean = True
        'MAKE SURE ALL ITEMS ARE PERAMNANTLY OR THEMPORARILY SCHEDULED
        For Each pItem In Me.PlayItems
            ' A Nothing entry ends the save with no message and no change to plDialogResult.
            If pItem Is Nothing Then Exit Sub
            ' A path without a drive-letter part is treated as relative and prefixed by MediaDir
            ' plus a folder for the playlist kind: "logo.png" in a BugPlaylist becomes
            ' MediaDir\Templates\logo.png.
            If Not pItem.SrcPath.Contains(":\") Then
                'if media path is relative instaed of absoulte since there is no drive letter in the path
                Dim tmpSrcPath As String = pItem.SrcPath.Trim
                ' This changes the shared MediaDir value itself, not a local copy.
                If Not MediaDir.EndsWith("\") Then MediaDir &= "\"
                If Me._PLType = clsMediaButton.SRCTypes.AudioPlaylist Then
                    ' pItem refers to the same object as the PlayItems entry, so the resolved path
                    ' is stored there even if the save stops later.
                    pItem.SrcPath = MediaDir & "Audio\" & tmpSrcPath
                ElseIf Me._PLType = clsMediaButton.SRCTypes.BugPlaylist Then
                    pItem.SrcPath = MediaDir & "Templates\" & tmpSrcPath
                Else 'not audio, so Preview Video and Bug Overlay are in same folder
                    pItem.SrcPath = MediaDir & tmpSrcPath
                End If
            End If
            ' Items whose file is missing are left out of the saved list, but their Scheduled flag
            ' still counts in the check below.
            If File.Exists(pItem.SrcPath) Then
                If tmpPlayItem Is Nothing Then
                    ReDim tmpPlayItem(0)
                    tmpPlayItem(0) = New clsPlayFile2XML.PlayListItem
                    tmpPlayItem(0) = pItem
                Else
                    ReDim Preserve tmpPlayItem(tmpPlayItem.Length)
                    tmpPlayItem(tmpPlayItem.Length - 1) = pItem
                End If
            End If
            ' A single unscheduled item is enough to let the save continue; it becomes the
            ' fallback when scheduled items expire.
            If pItem.Scheduled = False Then
                bAllScheduled = False
            End If
        Next
        ' When every item is scheduled the save stops after the warning, with PlayItems and
        ' plDialogResult unchanged.
        If bAllScheduled Then
            Dim msgWarning As New diaMsgBox("Warning: At least one (1) item needs to be unScheduled. It will be the default when scheduled items expire",
                                            "Schedule Warning",
                                            True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
            msgWarning.ShowDialog(Me)

            Exit Sub
        End If
        ' If no item's file exists there is nothing to write and the result becomes Cancel.
        If tmpPlayItem Is Nothing Then
            Me.plDialogResult = Windows.Forms.DialogResult.Cancel
            Exit Sub
        End If
        Me.PlayItems = tmpPlayItem
        tmpPlayItem = Nothing

        'GOTTA REDO THIS BECAUSE SCHEDULED ITEMS NEED TO HAVE CURRENT DELAY SET TO 5 SECONDS TO AVOID INFINATE LOOP
        Dim p As Integer = 0
        ' Image and Template items with a delay of 0 or less get 5 seconds; an item added from the
        ' available list starts with 0 and is saved with 5. Video and Audio delays are left alone.
        For Each pItem In Me.PlayItems
            If pItem IsNot Nothing Then
                If (pItem.SrcType = clsPlayFile2XML.PlayListItem.SRCTypes.Image Or pItem.SrcType = clsPlayFile2XML.PlayListItem.SRCTypes.Template) _
                    AndAlso pItem.DelayInSeconds <= 0 Then
                    ' Every entry is non-Nothing here, so p counts up in step with the loop and
                    ' PlayItems(p) is the same object as pItem.
                    Me.PlayItems(p).DelayInSeconds = 5
                End If
                p += 1
            End If
        Next
        p = 0

        pItem = Nothing
        Dim playFileXML As New clsPlayFile2XML
        playFileXML.arPlayListItems = Me.PlayItems
        ' The PlayLists folder is created if needed, since bare playlist names are saved inside
        ' it.
        If Not Directory.Exists(MediaDir & "PlayLists") Then Directory.CreateDirectory(MediaDir & "PlayLists")
        ' Any backslash marks PLPath as a full path; otherwise it is a name placed under
        ' MediaDir\PlayLists.
        If PLPath.Contains("\") Then
            playFileXML.PlayFilePath = PLPath
        Else
            playFileXML.PlayFilePath = MediaDir & "PlayLists\" & PLPath
        End If

        ' The old file is deleted before the new one is written. If the delete fails, nothing is
        ' written and plDialogResult becomes Cancel. If serialisation then fails, the old contents
        ' are written back to that path.
        Dim oldPlayFile() As Byte = Nothing
        If File.Exists(playFileXML.PlayFilePath) Then
            'delete current voice file to prevent infinate loop giving /m and /f permissions to file here prevents it no matter what
            Try
                ' The old bytes are read before the delete so they can be written back if
                ' serialisation fails.
                oldPlayFile = File.ReadAllBytes(playFileXML.PlayFilePath)
                File.Delete(playFileXML.PlayFilePath)
            Catch ex As Exception
                If Me IsNot Nothing And Not Me.IsDisposed Then
                    Dim MsgError As New diaMsgBox("ERROR: Could not delete original playfile during update",
                                                  "Update Error",
                                                  True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                    MsgError.ShowDialog(Me)
                    If MsgError IsNot Nothing Then MsgError.Dispose()
                End If
                Me.plDialogResult = DialogResult.Cancel
                bFailedToDeleteAtUpdate = True
            End Try
            If bFailedToDeleteAtUpdate Then Exit Sub
        End If
        playFileXML.AutoResumePlaylist = Me.chkAutoResume.Checked

        ' Relies on cbox_TimingRole holding the roles in enum order; with no selection the value
        ' -1 is cast as is.
        playFileXML.TimingRole = CType(Me.cbox_TimingRole.SelectedIndex, clsPlayFile2XML.PlaylistTimingRole)
        ' Holds the row index in cbox_TimeSynchTo, or -1 when no sync display is chosen.
        playFileXML.TimingSrcChannel = Me.cbox_TimeSynchTo.SelectedIndex


        ' On failure the old file is restored when there was one, an error is shown, and the form
        ' stays open with plDialogResult unchanged.
        If SerializeXmlData(playFileXML.PlayFilePath, playFileXML) = False Then
            If oldPlayFile IsNot Nothing Then
                Try
                    File.WriteAllBytes(playFileXML.PlayFilePath, oldPlayFile)
                Catch ex As Exception
                End Try
            End If
            Dim MsgError As New diaMsgBox("ERROR: Could not serialize data",
                                          "Save Error",
                                          True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
            MsgError.ShowDialog(Me)
            If MsgError IsNot Nothing Then MsgError.Dispose()
            Exit Sub
        End If

        ' The saved file's name is used as the button's thumbnail text below.
        Dim fInfo As New FileInfo(playFileXML.PlayFilePath)
        If fInfo IsNot Nothing Then
            ' Builds a replacement button from the existing one at TargetButtonIdx: type, path,
            ' destination and thumbnail come from this playlist and every other listed setting is
            ' copied, so that index must exist in MediaButtons.
            glob_ButtonAvailable(New clsMediaButton With {.ButtonItemNumber = Me.TargetButtonIdx,
                                         .SRC_Type = Me._PLType,
                                         .SRC_Path = playFileXML.PlayFilePath,
                                         .VideoDestination = Me.TargetOutputName,
                                         .ThumbnailPath = fInfo.Name,
                                         .ShowOnBackgroundLayer = glob_ButtonPage.MediaButtons(Me.TargetButtonIdx).ShowOnBackgroundLayer,
                                         .LoopMedia = glob_ButtonPage.MediaButtons(Me.TargetButtonIdx).LoopMedia,
                                         .TransitionName = glob_ButtonPage.MediaButtons(Me.TargetButtonIdx).TransitionName,
                                         .TransitionCurve = glob_ButtonPage.MediaButtons(Me.TargetButtonIdx).TransitionCurve,
                                         .TransitionDuration = glob_ButtonPage.MediaButtons(Me.TargetButtonIdx).TransitionDuration,
                                         .ClipStopMethod = glob_ButtonPage.MediaButtons(Me.TargetButtonIdx).ClipStopMethod,
                                         .ButtonGUID = glob_ButtonPage.MediaButtons(Me.TargetButtonIdx).ButtonGUID,
                                         .RenderAudio = glob_ButtonPage.MediaButtons(Me.TargetButtonIdx).RenderAudio,
                                         .ButtonDescription = glob_ButtonPage.MediaButtons(Me.TargetButtonIdx).ButtonDescription,
                                         .ResizeMethod = glob_ButtonPage.MediaButtons(Me.TargetButtonIdx).ResizeMethod,
                                         .UserSelectedColorSwatch = glob_ButtonPage.MediaButtons(Me.TargetButtonIdx).UserSelectedColorSwatch,
                                         .HotKeyChar = glob_ButtonPage.MediaButtons(Me.TargetButtonIdx).HotKeyChar},
                                         True)
        End If

        fInfo = Nothing
        ' The current tab is refreshed before the result is set to OK and the form closes.
        frmUI.RefreshCurrentTabOnly()
        playFileXML = Nothing
        Me.plDialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub lst_Avail_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lst_Avail.KeyDown
        If Me.lst_Avail.Items.Count <= 0 Then Exit Sub
        Dim iSelected As Integer = Me.lst_Avail.SelectedIndex
        If iSelected < 0 Then Exit Sub
        ' Key value 39 is the right arrow, which moves the selection into the playlist like the
        ' Add button.
        If e.KeyValue = 39 Then
            'right arrow
            If iSelected >= 0 Then
                Me.MoveAvailToPlaylist()
            End If
        End If
    End Sub

    Private Sub lst_Avail_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lst_Avail.DoubleClick
        If Me.lst_Avail.SelectedIndex <= -1 Then Exit Sub
        Me.MoveAvailToPlaylist()
    End Sub

    ''' <summary>
    ''' Previews the selected available clip by looking in MediaDir\Thumbs for its name without
    ''' extension, trying .bmp before .jpg: "intro.mp4" looks for Thumbs\intro.bmp, then
    ''' Thumbs\intro.jpg.
    ''' </summary>
    Private Sub lst_Avail_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lst_Avail.SelectedIndexChanged
        Dim sThumbDir As String = MediaDir & "Thumbs\"
        Dim tmpFNameNoEXT As String
        Dim tmpFinfo As FileInfo
        If Me.lst_Avail.SelectedIndex <= -1 Then Exit Sub
        tmpFinfo = Nothing
        Try
            tmpFinfo = New FileInfo(Me.lst_Avail.Items(Me.lst_Avail.SelectedIndex).ToString)
        Catch ex As Exception
            tmpFinfo = Nothing
        End Try
        If tmpFinfo Is Nothing Then Exit Sub
        If String.IsNullOrEmpty(tmpFinfo.FullName) Then Exit Sub
        tmpFNameNoEXT = Path.GetFileNameWithoutExtension(tmpFinfo.FullName)
        Dim oldPreview As Image = Me.picPreview.Image
        If File.Exists(sThumbDir & tmpFNameNoEXT & ".bmp") Then
            Me.picPreview.Image = SafeImageFromFile(sThumbDir & tmpFNameNoEXT & ".bmp")
        ElseIf File.Exists(sThumbDir & tmpFNameNoEXT & ".jpg") Then
            Me.picPreview.Image = SafeImageFromFile(sThumbDir & tmpFNameNoEXT & ".jpg")
        Else
            Me.picPreview.Image = Nothing
        End If
        ' The old image is disposed only after it has been swapped out, and not when the same
        ' object is still shown.
        If oldPreview IsNot Nothing AndAlso oldPreview IsNot Me.picPreview.Image Then oldPreview.Dispose()
    End Sub

    ''' <summary>
    ''' Treats the row text as an image path and draws it at 55,55; when loading fails or returns
    ''' Nothing, nothing is drawn.
    ''' </summary>
    Private Sub lst_PlayList_DrawItem(sender As Object, e As System.Windows.Forms.DrawItemEventArgs) Handles lst_PlayList.DrawItem
        Dim DisplayImage As Image
        Dim bFailed As Boolean = False
        Try
            DisplayImage = SafeImageFromFile(lst_PlayList.Items(e.Index).ToString)
        Catch ex As Exception
            DisplayImage = Nothing
            bFailed = True
        End Try
        If bFailed Or DisplayImage Is Nothing Then
            Exit Sub
        Else
            Try
                e.Graphics.DrawImage(DisplayImage, 55, 55)
            Catch ex As Exception

            End Try
        End If

    End Sub

    Private Sub lst_PlayList_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lst_PlayList.KeyUp
    End Sub


    ''' <summary>
    ''' Shift+Up, Shift+Down and Shift+Delete are marked handled and suppressed so the list box does
    ''' not also move its selection.
    ''' </summary>
    Private Sub lst_PlayList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lst_PlayList.KeyDown
        If e.KeyCode = Keys.Up AndAlso e.Shift Then
            e.Handled = True
            e.SuppressKeyPress = True
            Me.MoveSelectedItemUP()
        ElseIf e.KeyCode = Keys.Down AndAlso e.Shift Then
            e.Handled = True
            e.SuppressKeyPress = True
            Me.MoveSelectedItemDOWN()
        ElseIf e.KeyCode = Keys.Delete AndAlso e.Shift Then
            e.Handled = True
            e.SuppressKeyPress = True
            Me.DeleteSelectedItem()
        End If
    End Sub

    ''' <summary>
    ''' Shows the thumbnail of the selected playlist row and loads that item's delay and schedule
    ''' into the editing controls that btnUpdate_Click reads.
    ''' </summary>
    Private Sub lst_PlayList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lst_PlayList.SelectedIndexChanged
        Dim sThumbDir As String = MediaDir & "Thumbs\"
        Dim tmpFNameNoEXT As String
        Dim tmpFinfo As FileInfo
        Dim CurrentIndex As Integer = Me.lst_PlayList.SelectedIndex


        If CurrentIndex <= -1 Then Exit Sub
        tmpFinfo = Nothing
        Try
            tmpFinfo = New FileInfo(Me.lst_PlayList.Items(Me.lst_PlayList.SelectedIndex).ToString)
        Catch ex As Exception
            tmpFinfo = Nothing
        End Try
        If tmpFinfo IsNot Nothing Then
            tmpFNameNoEXT = String.Empty
            Try
                tmpFNameNoEXT = Path.GetFileNameWithoutExtension(tmpFinfo.FullName)
            Catch ex As Exception
                tmpFNameNoEXT = String.Empty
            End Try
            Dim oldPreview As Image = Me.picPreview.Image
            If File.Exists(sThumbDir & tmpFNameNoEXT & ".bmp") Then
                Try
                    Me.picPreview.Image = SafeImageFromFile(sThumbDir & tmpFNameNoEXT & ".bmp")
                Catch ex As Exception
                    Me.picPreview.Image = Nothing
                End Try
            ElseIf File.Exists(sThumbDir & tmpFNameNoEXT & ".jpg") Then
                Try
                    Me.picPreview.Image = SafeImageFromFile(sThumbDir & tmpFNameNoEXT & ".jpg")
                Catch ex As Exception
                    Me.picPreview.Image = Nothing
                End Try
            Else
                Me.picPreview.Image = Nothing
            End If
            If oldPreview IsNot Nothing AndAlso oldPreview IsNot Me.picPreview.Image Then oldPreview.Dispose()

            'For DELAY ADJUSTMENT...........
            If Me.PlayItems IsNot Nothing AndAlso (Me.PlayItems.Length >= CurrentIndex + 1 AndAlso Me.PlayItems(CurrentIndex) IsNot Nothing) Then
                ' Video and Audio items play for their own length, so their delay box is disabled
                ' and the apply-to-all option is hidden.
                If Me.PlayItems(CurrentIndex).SrcType = clsPlayFile2XML.PlayListItem.SRCTypes.Video Or
                        Me.PlayItems(CurrentIndex).SrcType = clsPlayFile2XML.PlayListItem.SRCTypes.Audio Then
                    Me.cbox_Delay.Enabled = False
                    Me.chkApplyAll.Visible = False
                Else
                    Me.cbox_Delay.Enabled = True
                    Me.chkApplyAll.Visible = True
                End If
                Me.cbox_Delay.Text = CStr(PlayItems(CurrentIndex).DelayInSeconds)
                Me.chk_Scheduled.Checked = PlayItems(CurrentIndex).Scheduled
                ' The date pickers are set only for scheduled items; otherwise they keep their
                ' previous values, which btnUpdate_Click still writes into the item.
                If PlayItems(CurrentIndex).Scheduled Then
                    Me.dtp_Start.Value = PlayItems(CurrentIndex).StartDateTime
                    Me.dtp_End.Value = PlayItems(CurrentIndex).EndDateTime
                End If
            End If
        End If
    End Sub

    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        Me.MoveSelectedItemUP()
    End Sub


    ''' <summary>
    ''' Swaps the selected row with the one above it in both lst_PlayList and PlayItems; the first
    ''' row cannot move up.
    ''' </summary>
    Private Sub MoveSelectedItemUP()
        Dim ItemIdx As Integer = Me.lst_PlayList.SelectedIndex
        If ItemIdx <= -1 Then Exit Sub
        If ItemIdx = 0 Then Exit Sub
        Dim tmpString1 As String = Me.lst_PlayList.Items(ItemIdx - 1).ToString
        Dim tmpPlayItem1 As clsPlayFile2XML.PlayListItem = Me.PlayItems(ItemIdx - 1)
        Dim tmpString2 As String = Me.lst_PlayList.Items(ItemIdx).ToString
        Dim tmpPlayItem2 As clsPlayFile2XML.PlayListItem = Me.PlayItems(ItemIdx)

        Me.lst_PlayList.Items(ItemIdx - 1) = tmpString2
        Me.lst_PlayList.Items(ItemIdx) = tmpString1

        Me.PlayItems(ItemIdx - 1) = tmpPlayItem2
        Me.PlayItems(ItemIdx) = tmpPlayItem1

        ' The moved row is selected again, so repeated Shift+Up keeps moving the same item.
        Me.lst_PlayList.SelectedIndex = ItemIdx - 1
        tmpString1 = Nothing
        tmpPlayItem1 = Nothing
        tmpString2 = Nothing
        tmpPlayItem2 = Nothing
    End Sub

    Private Sub btnDn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDn.Click
        Me.MoveSelectedItemDOWN()
    End Sub

    ''' <summary>
    ''' Swaps the selected row with the one below it in both lists; the last row cannot move down.
    ''' </summary>
    Private Sub MoveSelectedItemDOWN()
        Dim ItemIdx As Integer = Me.lst_PlayList.SelectedIndex
        If ItemIdx <= -1 Then Exit Sub
        If ItemIdx = Me.lst_PlayList.Items.Count - 1 Then Exit Sub

        Dim tmpString1 As String = Me.lst_PlayList.Items(ItemIdx + 1).ToString
        Dim tmpPlayItem1 As clsPlayFile2XML.PlayListItem = Me.PlayItems(ItemIdx + 1)
        Dim tmpString2 As String = Me.lst_PlayList.Items(ItemIdx).ToString
        Dim tmpPlayItem2 As clsPlayFile2XML.PlayListItem = Me.PlayItems(ItemIdx)

        Me.lst_PlayList.Items(ItemIdx + 1) = tmpString2
        Me.lst_PlayList.Items(ItemIdx) = tmpString1

        Me.PlayItems(ItemIdx + 1) = tmpPlayItem2
        Me.PlayItems(ItemIdx) = tmpPlayItem1

        Me.lst_PlayList.SelectedIndex = ItemIdx + 1
        tmpString1 = Nothing
        tmpPlayItem1 = Nothing
        tmpString2 = Nothing
        tmpPlayItem2 = Nothing
    End Sub

    ''' <summary>
    ''' Closes without saving; plDialogResult is not changed here.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub chk_Scheduled_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Scheduled.CheckedChanged
        If Me.chk_Scheduled.Checked Then
            Me.dtp_Start.Visible = True
            Me.dtp_End.Visible = True
            Me.lblStart.Visible = True
            Me.lblEnd.Visible = True
        Else
            Me.dtp_Start.Visible = False
            Me.dtp_End.Visible = False
            Me.lblStart.Visible = False
            Me.lblEnd.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Writes the editing controls back into PlayItems: with apply-to-all, only the delay of every
    ''' Image and Template item; otherwise delay, schedule flag and both dates of the selected item.
    ''' </summary>
    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        If Me.PlayItems Is Nothing Then Exit Sub
        Dim StartDate As Date, EndDate As Date
        If Me.chk_Scheduled.Checked Then
            StartDate = Me.dtp_Start.Value
            EndDate = Me.dtp_End.Value
            ' An end before the start is rejected; equal start and end are accepted.
            If EndDate < StartDate Then
                MsgBox("Start Date MUST be before End Date", MsgBoxStyle.Information, "Schedule Error")
                Exit Sub
            Else
                StartDate = Nothing
                EndDate = Nothing
            End If
        End If

        ' A non-numeric delay is replaced by "5" in the box itself before it is used.
        If Not (IsNumeric(Me.cbox_Delay.Text)) Then
            Me.cbox_Delay.Text = "5"
        End If

        If Me.chkApplyAll.Checked Then
            Dim i As Integer = 0
            ' Image and template items get the delay. Their schedules are left as they are.
            For i = 0 To PlayItems.Length - 1
                If Me.PlayItems(i).SrcType = clsPlayFile2XML.PlayListItem.SRCTypes.Image Or Me.PlayItems(i).SrcType = clsPlayFile2XML.PlayListItem.SRCTypes.Template Then
                    Me.PlayItems(i).DelayInSeconds = CDbl(Me.cbox_Delay.Text.Trim)
                End If
            Next
            ' The option is cleared after use so the next update changes only the selected item.
            Me.chkApplyAll.Checked = False
        Else
            Dim CurrentIndex As Integer = Me.lst_PlayList.SelectedIndex
            If CurrentIndex <= -1 Then Exit Sub
            ' Both dates are stored even when the item is not scheduled.
            Me.PlayItems(CurrentIndex).Scheduled = Me.chk_Scheduled.Checked
            Me.PlayItems(CurrentIndex).DelayInSeconds = CDbl(Me.cbox_Delay.Text.Trim)
            Me.PlayItems(CurrentIndex).StartDateTime = Me.dtp_Start.Value
            Me.PlayItems(CurrentIndex).EndDateTime = Me.dtp_End.Value
        End If
    End Sub

    Private Sub chkApplyAll_CheckedChanged(sender As Object, e As System.EventArgs) Handles chkApplyAll.CheckedChanged
        'this property causes update function to add this delay to all the cards 
        If Me.chkApplyAll.Checked Then
            MsgBox("NOTE: This setting will apply the Delay Value to only the IMAGES and BUG OVERLAYS in playlist and will NOT apply any schedule information." & vbCrLf _
                   & "Please select items individually to set schedule information", MsgBoxStyle.Information, "Apply All Note")

        End If
    End Sub

    Private Sub cbox_Delay_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cbox_Delay.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Adds one row per non-Nothing entry of Displays, so a row index equals the Displays index
    ''' only when no earlier entry is Nothing; TimingSrcChannel stores the row index.
    ''' </summary>
    Private Sub PopulateCBOX_TimeSRCNames()
        If Displays IsNot Nothing AndAlso Displays.Length > 0 Then
            Dim jDisplays As Integer = 0
            For jDisplays = 0 To Displays.Length - 1
                If Displays(jDisplays) IsNot Nothing Then
                    Me.cbox_TimeSynchTo.Items.Add(Displays(jDisplays).DisplayName)
                End If
            Next jDisplays
        End If
        ' Leaves the sync box empty and disabled; LoadPlayFile or a timing-role change turns it on
        ' again.
        Me.cbox_TimeSynchTo.SelectedIndex = -1
        Me.cbox_TimeSynchTo.Enabled = False
        Me.lblTimingSRC.Visible = False
    End Sub

    ''' <summary>
    ''' Selects the first available clip whose name starts with the typed text; an empty box selects
    ''' the first row.
    ''' </summary>
    Private Sub txtFind_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFind.TextChanged
        Dim iFind As Integer = FindMyString(Me.txtFind.Text)
        If iFind > -1 Then
            If Me.lst_Avail.Items.Count >= iFind + 1 Then
                Me.lst_Avail.SelectedIndex = iFind
            End If
        End If
    End Sub

    ''' <summary>
    ''' ListBox.FindString does a case-insensitive prefix match and returns -1 when nothing matches;
    ''' an empty search returns 0 if there are rows, else -1.
    ''' </summary>
    Private Function FindMyString(ByVal searchString As String) As Integer
        ' Case Insensitive search.
        If searchString <> String.Empty Then
            Dim resultsIndex As Integer = Me.lst_Avail.FindString(searchString)

            Return resultsIndex
        Else
            If Me.lst_Avail.Items.Count > 0 Then
                Return 0
            Else
                Return -1
            End If
        End If
    End Function

    ''' <summary>
    ''' Fills the help label that explains the timing roles once the form is shown.
    ''' </summary>
    Private Sub frmPlayListEdit_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim tmpStr As String = ""
        tmpStr = "Timing Roles control how the playlist will advance." & vbCrLf
        tmpStr &= "InternalClock - use the delays in the playlist." & vbCrLf
        tmpStr &= "ExternalClock - listen to another playlist for queue" & vbCrLf & "   when to advance." & vbCrLf
        tmpStr &= "MasterClock - Synch ExternalClock Playlists" & vbCrLf & "   to this playlist." & vbCrLf
        Me.lblExplainTimingRole.Text = tmpStr
    End Sub

    ''' <summary>
    ''' Role index 1 (ListenToLocalMaster) is the only role that uses a sync source, so only it
    ''' enables the sync box; any other role or no selection clears and disables it.
    ''' </summary>
    Private Sub cbox_TimingRole_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cbox_TimingRole.SelectedIndexChanged
        If Me._PLType = clsMediaButton.SRCTypes.AudioPlaylist Then
            Exit Sub
        End If
        If Me.cbox_TimingRole.SelectedIndex >= 0 Then
            If Me.cbox_TimingRole.SelectedIndex = 1 Then '= ListenToLocalMaster = 1
                Me.cbox_TimeSynchTo.Enabled = True
                Me.cbox_TimeSynchTo.Refresh()
            Else
                Me.cbox_TimeSynchTo.SelectedIndex = -1
                Me.cbox_TimeSynchTo.Enabled = False
                Me.cbox_TimeSynchTo.Refresh()
            End If
        Else
            Me.cbox_TimeSynchTo.SelectedIndex = -1
            Me.cbox_TimeSynchTo.Enabled = False
            Me.cbox_TimeSynchTo.Refresh()
        End If

    End Sub

    Private Sub lst_PlayList_SelectedValueChanged(sender As Object, e As System.EventArgs) Handles lst_PlayList.SelectedValueChanged

    End Sub

    Private Sub chkAutoResume_CheckedChanged(sender As Object, e As System.EventArgs) Handles chkAutoResume.CheckedChanged

    End Sub

    Private Sub frmPlayListEdit_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

    End Sub


End Class
