' Edits the playlist file behind one media button. Initialize must run first: it records the
' target output and button index, fills the available-clip list from glob_ButtonPage.MediaButtons
' entries that match the playlist type, and then LoadPlayFile deserializes any existing
' clsPlayFile2XML file into PlayItems and the playlist box. The add, remove, reorder and update
' handlers keep PlayItems in step with the lst_PlayList rows by index, and AvailClips in step with
' the lst_Avail rows. btnSave_Click resolves relative paths under MediaDir and drops missing
' files. It requires at least one unscheduled item, writes the file through SerializeXmlData,
' hands a rebuilt clsMediaButton to glob_ButtonAvailable and reports the outcome in
' plDialogResult.
Imports System.ComponentModel


Public Class frmPlayListEdit


    ''' <summary>
    ''' Playlist file path as passed to Initialize. It may be a bare name; btnSave_Click then places
    ''' it under MediaDir's PlayLists folder.
    ''' </summary>
    Public PLPath As String

    ''' <summary>
    ''' Trimmed and upper-cased by Initialize, so LoadAvail can compare it with each button's
    ''' upper-cased VideoDestination.
    ''' </summary>
    Public TargetOutputName As String = ""
    ''' <summary>
    ''' Index into glob_ButtonPage.MediaButtons. btnSave_Click copies that button's transition, loop
    ''' and other settings into the replacement button, so it must be a valid index there.
    ''' </summary>
    Public TargetButtonIdx As Integer = 0
    Public CurrentDelay As Integer = -1


    ''' <summary>
    ''' Chooses which buttons LoadAvail offers and which MediaDir subfolder relative paths resolve
    ''' to on save. AudioPlaylist also turns off the timing-role controls.
    ''' </summary>
    Public _PLType As clsMediaButton.SRCTypes = clsMediaButton.SRCTypes.None

    Private PLxml As clsPlayFile2XML
    ''' <summary>
    ''' Entry n describes playlist row n. Every handler that adds, removes or swaps rows changes
    ''' this array in the same way, so the handlers can index both with lst_PlayList.SelectedIndex.
    ''' </summary>
    Private PlayItems() As clsPlayFile2XML.PlayListItem


    ''' <summary>
    ''' Stays Ignore until btnSave_Click sets Cancel (nothing to save, delete failure) or OK
    ''' (saved). The Cancel button and the schedule warning leave it unchanged.
    ''' </summary>
    Public plDialogResult As System.Windows.Forms.DialogResult = Windows.Forms.DialogResult.Ignore

    Private Button_GUID As String = ""

    ''' <summary>
    ''' Parallel to lst_Avail rows: each clip appended in LoadAvail adds exactly one row.
    ''' MoveAvailToPlaylist uses the selected row index straight into this array.
    ''' </summary>
    Private AvailClips() As ClipInfo


    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        MoveAvailToPlaylist()
        Return

    End Sub

    ''' <summary>
    ''' Appends a copy of the selected available clip to PlayItems and its file name to the playlist
    ''' box, keeping the two the same length.
    ''' </summary>
    Private Sub MoveAvailToPlaylist()
        Dim idx As Integer = lst_Avail.SelectedIndex
        If idx < 0 Then Exit Sub
        If AvailClips(idx).ClipPath.Trim = "" Then Exit Sub

        If PlayItems Is Nothing Then
            ReDim PlayItems(0)
            PlayItems(0) = New clsPlayFile2XML.PlayListItem
            PlayItems(0).SrcPath = AvailClips(idx).ClipPath
            ' LoadAvail sets no ClipDuration, so this is 0.0 for every clip added here.
            ' btnSave_Click later turns a delay of 0 or less on image and template items into 5
            ' seconds.
            PlayItems(0).DelayInSeconds = AvailClips(idx).ClipDuration
            ' ClipType holds the numeric value of a clsMediaButton type. This cast carries that
            ' number across to the playlist item's own enum.
            PlayItems(0).SrcType = CType(AvailClips(idx).ClipType, clsPlayFile2XML.PlayListItem.SRCTypes)
            Dim uFi As New System.IO.FileInfo(PlayItems(0).SrcPath)
            If Not uFi Is Nothing Then
                lst_PlayList.Items.Add(uFi.Name)
                uFi = Nothing
            End If
        Else
            ' Grows the array by one. With 3 items, the upper bound becomes 3, so the new entry
            ' sits at index 3 = Length - 1.
            ReDim Preserve PlayItems(PlayItems.Length)
            PlayItems(PlayItems.Length - 1) = New clsPlayFile2XML.PlayListItem
            PlayItems(PlayItems.Length - 1).SrcPath = AvailClips(idx).ClipPath
            PlayItems(PlayItems.Length - 1).DelayInSeconds = AvailClips(idx).ClipDuration
            PlayItems(PlayItems.Length - 1).SrcType = CType(AvailClips(idx).ClipType, clsPlayFile2XML.PlayListItem.SRCTypes)
            Dim uFi As New System.IO.FileInfo(PlayItems(PlayItems.Length - 1).SrcPath)
            If Not uFi Is Nothing Then
                lst_PlayList.Items.Add(uFi.Name)
                uFi = Nothing
            End If
        End If
    End Sub

    Private Sub btnRemove_Click(sender As Object, e As EventArgs) Handles btnRemove.Click, btnPlayDelete.Click
        DeleteSelectedItem()
    End Sub

    ''' <summary>
    ''' Removes the selected row and rebuilds PlayItems without that entry, so later indices shift
    ''' down by one exactly as the list rows do.
    ''' </summary>
    Private Sub DeleteSelectedItem()
        Dim i As Integer = lst_Playlist.SelectedIndex
        If i < 0 Then Exit Sub
        Dim strItem As String = lst_Playlist.Items.Item(i).ToString
        Dim j As Integer
        If i > -1 Then
            Dim k As Integer
            ' Sized one smaller than PlayItems. With 4 items, the upper bound 2 gives 3 slots.
            ' With one item, the bound -1 gives an empty array, which btnSave_Click treats as
            ' nothing to save.
            Dim nPlayList(PlayItems.Length - 2) As clsPlayFile2XML.PlayListItem

            k = 0
            j = 0
            For i1 As Integer = 0 To PlayItems.Length - 1
                ' Copies every entry except the selected index. Deleting row 1 of rows 0..3 keeps
                ' rows 0, 2 and 3 in that order.
                If i1 <> i And Not PlayItems(i1) Is Nothing Then
                    nPlayList(k) = New clsPlayFile2XML.PlayListItem
                    nPlayList(k) = PlayItems(i1)
                    k += 1
                End If
            Next
            lst_Playlist.Items.RemoveAt(i)
            PlayItems = nPlayList
        End If
    End Sub

    ''' <summary>
    ''' Entry point the form needs before use. It resets both list boxes, sets the title from the
    ''' file name when the file exists, and fixes type, target and button index. LoadAvail then
    ''' reads TargetOutputName and LoadPlayFile reads PLPath, so the assignments must come first.
    ''' </summary>
    Public Sub Initialize(ByVal PlayListPath As String, ByVal TargetDisplay As String, ByVal plType As clsMediaButton.SRCTypes, _
            ByVal iTargetButton As Integer)

        lst_Avail.Items.Clear()
        lst_PlayList.Items.Clear()

        PLPath = PlayListPath
        Me.Text = "Play List Editor"
        If PLPath <> "" Then
            If System.IO.File.Exists(PLPath) Then
                Dim tFi As New System.IO.FileInfo(PLPath)
                Me.Text = Me.Text & " - " & tFi.Name
                tFi = Nothing
            End If
        End If

        'dirty trick for playing internet radio
        ' need to bypass timing role for this media type
        If plType = clsMediaButton.SRCTypes.AudioPlaylist Then
            Me.cbox_TimingRole.Enabled = False
            Me.cbox_TimeSynchTo.Enabled = False
        End If

        _PLType = plType
        ' The uppercase form lets LoadAvail match destinations regardless of case. For example,
        ' "Screen1" and "SCREEN1 " both become "SCREEN1".
        TargetOutputName = TargetDisplay.Trim.ToUpper
        TargetButtonIdx = iTargetButton
        LoadAvail(plType)
        LoadPlayFile()


    End Sub

    ''' <summary>
    ''' Picks matching buttons in three ways. Audio buttons qualify for an AudioPlaylist when their
    ''' destination is "AUDIO" and the trimmed file exists. Image and Video buttons qualify for a
    ''' VideoPlaylist when their destination equals the target output. Template buttons qualify for
    ''' a BugPlaylist under the same destination test. Only the audio branch checks the file and
    ''' trims the stored path.
    ''' </summary>
    Private Sub LoadAvail(ByVal PLType As clsMediaButton.SRCTypes)

        If PLType = clsMediaButton.SRCTypes.None Then Exit Sub
        If TargetOutputName.Trim = "" Then Exit Sub
        If glob_ButtonPage.MediaButtons Is Nothing Then Exit Sub

        Dim i As Integer = 0
        For i = 0 To glob_ButtonPage.MediaButtons.Length - 1
            If glob_ButtonPage.MediaButtons(i).SRC_Type = clsMediaButton.SRCTypes.Audio Then
                If PLType = clsMediaButton.SRCTypes.AudioPlaylist Then
                    If glob_ButtonPage.MediaButtons(i).VideoDestination.Trim.ToUpper = "AUDIO" Then
                        If Not glob_ButtonPage.MediaButtons(i).SRC_Path.ToString.Trim = "" Then
                            If IO.File.Exists(glob_ButtonPage.MediaButtons(i).SRC_Path.ToString.Trim) = True Then
                                If AvailClips Is Nothing Then
                                    ' ReDim Preserve on a Nothing array creates a one-element
                                    ' array, so the first match goes to index 0.
                                    ReDim Preserve AvailClips(0)
                                    AvailClips(0) = New ClipInfo
                                    AvailClips(0).ClipPath = glob_ButtonPage.MediaButtons(i).SRC_Path.ToString.Trim
                                    AvailClips(0).ClipType = glob_ButtonPage.MediaButtons(i).SRC_Type
                                    AvailClips(0).ThumbPath = glob_ButtonPage.MediaButtons(i).ThumbnailPath

                                    Dim fi As New System.IO.FileInfo(AvailClips(0).ClipPath.Trim)
                                    If Not fi Is Nothing Then
                                        lst_Avail.Items.Add(fi.Name)
                                        fi = Nothing
                                    End If

                                Else
                                    ' Same grow-by-one step as in MoveAvailToPlaylist. The new
                                    ' clip takes index Length - 1 and its row is added right
                                    ' after, keeping rows and array aligned.
                                    ReDim Preserve AvailClips(AvailClips.Length)
                                    AvailClips(AvailClips.Length - 1) = New ClipInfo
                                    AvailClips(AvailClips.Length - 1).ClipPath = glob_ButtonPage.MediaButtons(i).SRC_Path.ToString.Trim
                                    AvailClips(AvailClips.Length - 1).ClipType = glob_ButtonPage.MediaButtons(i).SRC_Type
                                    AvailClips(AvailClips.Length - 1).ThumbPath = glob_ButtonPage.MediaButtons(i).ThumbnailPath

                                    Dim fi As New System.IO.FileInfo(AvailClips(AvailClips.Length - 1).ClipPath.Trim)
                                    If Not fi Is Nothing Then
                                        lst_Avail.Items.Add(fi.Name)
                                        fi = Nothing
                                    End If

                                End If
                            End If
                        End If
                    End If
                End If
            ElseIf glob_ButtonPage.MediaButtons(i).SRC_Type = clsMediaButton.SRCTypes.Image Or glob_ButtonPage.MediaButtons(i).SRC_Type = clsMediaButton.SRCTypes.Video Then
                If PLType = clsMediaButton.SRCTypes.VideoPlaylist Then
                    If glob_ButtonPage.MediaButtons(i).VideoDestination.Trim.ToUpper = TargetOutputName.Trim.ToUpper Then

                        If AvailClips Is Nothing Then
                            ReDim Preserve AvailClips(0)
                            AvailClips(0) = New ClipInfo
                            AvailClips(0).ClipPath = glob_ButtonPage.MediaButtons(i).SRC_Path.ToString
                            AvailClips(0).ClipType = glob_ButtonPage.MediaButtons(i).SRC_Type
                            AvailClips(0).ThumbPath = glob_ButtonPage.MediaButtons(i).ThumbnailPath

                            Dim fi As New System.IO.FileInfo(AvailClips(0).ClipPath.Trim)
                            If Not fi Is Nothing Then
                                lst_Avail.Items.Add(fi.Name)
                                fi = Nothing
                            End If

                        Else
                            ReDim Preserve AvailClips(AvailClips.Length)
                            AvailClips(AvailClips.Length - 1) = New ClipInfo
                            AvailClips(AvailClips.Length - 1).ClipPath = glob_ButtonPage.MediaButtons(i).SRC_Path.ToString
                            AvailClips(AvailClips.Length - 1).ClipType = glob_ButtonPage.MediaButtons(i).SRC_Type
                            AvailClips(AvailClips.Length - 1).ThumbPath = glob_ButtonPage.MediaButtons(i).ThumbnailPath

                            Dim fi As New System.IO.FileInfo(AvailClips(AvailClips.Length - 1).ClipPath.Trim)
                            If Not fi Is Nothing Then
                                lst_Avail.Items.Add(fi.Name)
                                fi = Nothing
                            End If

                        End If

                    End If

                End If

            ElseIf glob_ButtonPage.MediaButtons(i).SRC_Type = clsMediaButton.SRCTypes.Template Then
                If PLType = clsMediaButton.SRCTypes.BugPlaylist Then
                    If glob_ButtonPage.MediaButtons(i).VideoDestination.Trim.ToUpper = TargetOutputName.Trim.ToUpper Then

                        If AvailClips Is Nothing Then
                            ReDim Preserve AvailClips(0)
                            AvailClips(0) = New ClipInfo
                            AvailClips(0).ClipPath = glob_ButtonPage.MediaButtons(i).SRC_Path.ToString
                            AvailClips(0).ClipType = glob_ButtonPage.MediaButtons(i).SRC_Type
                            AvailClips(0).ThumbPath = glob_ButtonPage.MediaButtons(i).ThumbnailPath

                            Dim fi As New System.IO.FileInfo(AvailClips(0).ClipPath.Trim)
                            If Not fi Is Nothing Then
                                lst_Avail.Items.Add(fi.Name)
                                fi = Nothing
                            End If

                        Else
                            ReDim Preserve AvailClips(AvailClips.Length)
                            AvailClips(AvailClips.Length - 1) = New ClipInfo
                            AvailClips(AvailClips.Length - 1).ClipPath = glob_ButtonPage.MediaButtons(i).SRC_Path.ToString
                            AvailClips(AvailClips.Length - 1).ClipType = glob_ButtonPage.MediaButtons(i).SRC_Type
                            AvailClips(AvailClips.Length - 1).ThumbPath = glob_ButtonPage.MediaButtons(i).ThumbnailPath

                            Dim fi As New System.IO.FileInfo(AvailClips(AvailClips.Length - 1).ClipPath.Trim)
                            If Not fi Is Nothing Then
                                lst_Avail.Items.Add(fi.Name)
                                fi = Nothing
                            End If

                        End If

                    End If

                End If


            End If

            lst_Avail.Focus()

        Next
    End Sub

    ''' <summary>
    ''' Shows the Tag of a clicked PictureBox. The test compares the runtime type name, so a
    ''' subclass of PictureBox does not match.
    ''' </summary>
    Private Sub IMG_Click(sender As Object, e As EventArgs)
        Dim tType As Type
        tType = sender.GetType

        If tType.Name = "PictureBox" Then
            Dim tPict As PictureBox = CType(sender, PictureBox)

            Try
                MsgBox(tPict.Tag)
            Catch ex As Exception

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Fills the timing-role choices, then, if the file exists, deserializes it, lists its items
    ''' and restores the auto-resume, timing-role and sync-source settings.
    ''' </summary>
    Private Sub LoadPlayFile()

        'load the timing role & sync options

        cbox_TimingRole.Items.Add(clsPlayFile2XML.PlaylistTimingRole.Independant.ToString)
        ' List position stands for the role. SelectedIndex is saved as TimingRole and restored
        ' from it, and index 1, the second entry here, is what
        ' cbox_TimingRole_SelectedIndexChanged treats as ListenToLocalMaster. The order of these
        ' Add calls must not change.
        cbox_TimingRole.Items.Add(clsPlayFile2XML.PlaylistTimingRole.ListenToLocalMaster.ToString)
        cbox_TimingRole.Items.Add(clsPlayFile2XML.PlaylistTimingRole.MasterClockSource.ToString)
        cbox_TimingRole.Items.Add(clsPlayFile2XML.PlaylistTimingRole.ListenToNetworkMaster.ToString)


        ' A new playlist has no file yet: only the sync-source names are loaded, and PlayItems
        ' stays Nothing until a clip is added.
        If Not IO.File.Exists(PLPath) Then
            PopulateCBOX_TimeSRCNames()
            Exit Sub
        End If

        Dim XmlPF As New clsPlayFile2XML


        Dim pi As clsPlayFile2XML.PlayListItem
        Dim this_xmlSer As System.Xml.Serialization.XmlSerializer
        Dim this_filerdr As System.IO.StreamReader

        'setup the Load
        this_xmlSer = New XML.Serialization.XmlSerializer(XmlPF.GetType)

        'open the filestream
        this_filerdr = New System.IO.StreamReader(PLPath)
        ' With StreamReader object initialized, you can use xmlserializer to read it
        Dim this_xmlrdr As System.Xml.XmlReader = System.Xml.XmlReader.Create(this_filerdr, New System.Xml.XmlReaderSettings() With {.DtdProcessing = System.Xml.DtdProcessing.Prohibit, .XmlResolver = Nothing})
        ' The reader refuses DTDs and has no resolver, so a file with a DOCTYPE throws. Read and
        ' parse exceptions are not caught here and pass to Initialize's caller.
        XmlPF = CType(this_xmlSer.Deserialize(this_xmlrdr), clsPlayFile2XML)
        'close the filestream
        this_filerdr.Close()
        this_xmlSer = Nothing
        this_filerdr.Dispose()
        this_filerdr = Nothing

        ' A file without items returns here with PlayItems Nothing, before the sync-source list
        ' and the saved timing and auto-resume settings are loaded.
        If XmlPF.arPlayListItems Is Nothing Then Exit Sub
        PlayItems = XmlPF.arPlayListItems
        ' Only items whose trimmed path is non-empty and exists on disk get a row. The FindAll
        ' below applies the same test so the array matches the rows.
        For Each pi In PlayItems
            If Not pi.SrcPath.Trim = "" Then
                If IO.File.Exists(pi.SrcPath.Trim) = True Then
                    Dim f As New System.IO.FileInfo(pi.SrcPath.Trim)
                    If Not f Is Nothing Then
                        lst_PlayList.Items.Add(f.Name)
                        f = Nothing
                    End If
                End If
            End If
        Next
        ' Only the listed items are kept, so list rows and PlayItems indices match.
        PlayItems = Array.FindAll(PlayItems, Function(x) Not x.SrcPath.Trim = "" AndAlso IO.File.Exists(x.SrcPath.Trim))
        ' Must run before the sync-source index is restored, because the bound check below
        ' compares against the number of names added. It also resets the combo to no selection and
        ' disabled.
        PopulateCBOX_TimeSRCNames()
        Me.chkAutoResume.Checked = XmlPF.AutoResumePlaylist
        If _PLType = clsMediaButton.SRCTypes.AudioPlaylist Then
            'keep the default independant time role for internet radio setting
        Else
            ' Setting SelectedIndex raises cbox_TimingRole_SelectedIndexChanged, which enables or
            ' clears the sync-source combo before the branch below adjusts it again.
            cbox_TimingRole.SelectedIndex = XmlPF.TimingRole
            If XmlPF.TimingRole = clsPlayFile2XML.PlaylistTimingRole.ListenToLocalMaster Then
                Me.cbox_TimeSynchTo.Enabled = Me.Enabled
                Me.lblTimingSRC.Visible = True
                ' A saved channel beyond the current list falls back to no selection. For example,
                ' channel 3 with only 2 display names gives -1.
                Me.cbox_TimeSynchTo.SelectedIndex = If(XmlPF.TimingSrcChannel < Me.cbox_TimeSynchTo.Items.Count, XmlPF.TimingSrcChannel, -1)
                Me.cbox_TimeSynchTo.Refresh()
            Else
                Me.cbox_TimeSynchTo.SelectedIndex = -1
                Me.cbox_TimeSynchTo.Refresh()
            End If
        End If


        XmlPF = Nothing
        pi = Nothing
    End Sub

    ''' <summary>
    ''' Refills the playlist box from PlayItems with the full path text, skipping entries that are
    ''' Nothing, have an empty path or point at a missing file.
    ''' </summary>
    Private Sub ReBuildPlayListbox()

        If PlayItems Is Nothing Then Exit Sub
        For i As Integer = 0 To PlayItems.Length - 1
            If Not PlayItems Is Nothing Then
                If Not PlayItems(i) Is Nothing Then
                    If PlayItems(i).SrcPath <> "" Then
                        If IO.File.Exists(PlayItems(i).SrcPath) Then
                            Dim fi As New System.IO.FileInfo(PlayItems(i).SrcPath)
                            lst_Playlist.Items.Add(PlayItems(i).SrcPath)
                        End If
                    End If
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' Validates, normalises and writes the playlist, then replaces the target button. Each early
    ''' exit leaves the form open.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        'save out the playfile


        Dim bAllScheduled As Boolean = True
        Dim aborted As Boolean = False
        If PlayItems Is Nothing Then
            plDialogResult = Windows.Forms.DialogResult.Cancel
            Exit Sub
        End If
        If PlayItems.Length <= 0 Then
            plDialogResult = Windows.Forms.DialogResult.Cancel
            Exit Sub
        End If

        Dim fi As System.IO.FileInfo

        Dim pItem As New clsPlayFile2XML.PlayListItem
        Dim PlayItemArray() As clsPlayFile2XML.PlayListItem = Nothing
        For Each pItem In PlayItems
            If pItem Is Nothing Then Exit Sub
            ' A path without a drive separator is treated as relative to MediaDir. In an
            ' AudioPlaylist, "a.mp3" with MediaDir "C:\M" becomes "C:\M\Audio\a.mp3". In a
            ' BugPlaylist it goes under Templates\, and any other type goes directly under
            ' MediaDir. The item objects are rewritten in place.
            If pItem.SrcPath.Contains(":\") Then
            Else
                Dim t As String = pItem.SrcPath.Trim
                ' Appends the separator to the shared MediaDir itself, so later concatenations in
                ' this method can assume it ends with a backslash.
                If MediaDir.EndsWith("\") = False Then MediaDir &= "\"
                If _PLType = clsMediaButton.SRCTypes.AudioPlaylist Then
                    pItem.SrcPath = MediaDir & "Audio\" & t
                ElseIf _PLType = clsMediaButton.SRCTypes.BugPlaylist Then
                    pItem.SrcPath = MediaDir & "Templates\" & t
                Else
                    pItem.SrcPath = MediaDir & t
                End If
            End If
            ' Items whose resolved file is missing are left out of the saved list, but they still
            ' count in the schedule check below.
            If System.IO.File.Exists(pItem.SrcPath) Then
                If PlayItemArray Is Nothing Then
                    ReDim Preserve PlayItemArray(0)
                    PlayItemArray(0) = New clsPlayFile2XML.PlayListItem
                    PlayItemArray(0) = pItem
                Else
                    ReDim Preserve PlayItemArray(PlayItemArray.Length)
                    PlayItemArray(PlayItemArray.Length - 1) = pItem
                End If
            End If

            ' bAllScheduled starts True and flips to False at the first unscheduled item, so it
            ' stays True only when every item is scheduled.
            If pItem.Scheduled = False Then
                bAllScheduled = False ' a schedule can expire. if that happens, the default is the unscheduled item
            End If
        Next

        ' The warning returns without saving and without touching plDialogResult, so the user can
        ' clear a schedule and save again.
        If bAllScheduled = True Then
            'at least one (1) item must NOt be scheduled
            Dim u As New diaMsgBox("Warning: At least one (1) item needs to be unScheduled. It will be the default when scheduled items expire", "Schedule Warning", True, True, False, True, False, 1)
            u.ShowDialog(Me)
            Exit Sub
        End If

        ' Reached when no item's file exists: nothing is written.
        If PlayItemArray Is Nothing Then
            plDialogResult = Windows.Forms.DialogResult.Cancel
            Exit Sub
        End If
        PlayItems = PlayItemArray
        PlayItemArray = Nothing

        Dim m As Integer = 0
        ' After filtering, PlayItems(m) is the same object as pItem. Image and template items with
        ' a delay of 0 or less get 5 seconds, while video and audio delays are kept as they are.
        For Each pItem In PlayItems
            If pItem Is Nothing Then Continue For
            If pItem.SrcType = clsPlayFile2XML.PlayListItem.SRCTypes.Image Or pItem.SrcType = clsPlayFile2XML.PlayListItem.SRCTypes.Template Then
                If pItem.DelayInSeconds <= 0.0 Then
                    PlayItems(m).DelayInSeconds = 5
                End If
            End If
            m += 1
        Next
        m = 0

        pItem = Nothing
        Dim newPf As New clsPlayFile2XML
        newPf.arPlayListItems = PlayItems

        ' The PlayLists folder is created under MediaDir even when PLPath already carries its own
        ' folder.
        If Not System.IO.Directory.Exists(MediaDir & "PlayLists") Then
            System.IO.Directory.CreateDirectory(MediaDir & "PlayLists")
        End If

        ' A path containing a backslash is kept as given. A bare name such as "show1.xml" becomes
        ' MediaDir & "PlayLists\show1.xml".
        If PLPath.Contains("\") = True Then
            newPf.PlayFilePath = PLPath
        Else
            newPf.PlayFilePath = MediaDir & "PlayLists\" & PLPath
        End If
        ' The existing file is deleted before the new one is written. If the delete fails, the
        ' save stops with plDialogResult set to Cancel and the form stays open. If serialisation
        ' then fails, the old contents are written back.
        Dim oldPlayFile() As Byte = Nothing
        If System.IO.File.Exists(newPf.PlayFilePath) = True Then
            Try
                oldPlayFile = System.IO.File.ReadAllBytes(newPf.PlayFilePath)
                System.IO.File.Delete(newPf.PlayFilePath)
            Catch ex As Exception
                If Not Me Is Nothing And Me.IsDisposed = False Then
                    Dim msg As New diaMsgBox("ERROR: Could not delete original playfile during update", "Update Error", True, True, False, True, False, 1)
                    msg.ShowDialog(Me)
                    If Not msg Is Nothing Then
                        msg.Dispose()
                        msg = Nothing
                    End If
                End If

                plDialogResult = Windows.Forms.DialogResult.Cancel
                aborted = True
            End Try
        End If

        If aborted = True Then Exit Sub

        newPf.AutoResumePlaylist = chkAutoResume.Checked
        ' The combo positions are stored, not names. -1 is saved when no timing role or sync
        ' source is selected.
        newPf.TimingRole = cbox_TimingRole.SelectedIndex
        newPf.TimingSrcChannel = cbox_TimeSynchTo.SelectedIndex

        ' SerializeXmlData reports success as a Boolean. On False, the bytes read before the
        ' delete are written back when the file existed.
        Dim result As Boolean = SerializeXmlData(newPf.PlayFilePath, newPf)

        If result = False Then
            If oldPlayFile IsNot Nothing Then
                Try
                    System.IO.File.WriteAllBytes(newPf.PlayFilePath, oldPlayFile)
                Catch ex As Exception
                End Try
            End If
            Dim msg As New diaMsgBox("ERROR: Could not serialize data", "Save Error", True, True, False, True, False, 1)
            msg.ShowDialog(Me)
            If Not msg Is Nothing Then
                msg.Dispose()
                msg = Nothing
                ' msg cannot be Nothing after New, so this exit is always taken after a failed
                ' save: the button is not replaced and plDialogResult stays as it was.
                Exit Sub
            End If
        End If

        fi = Nothing
        fi = New System.IO.FileInfo(newPf.PlayFilePath)
        If Not fi Is Nothing Then
            ' Builds the replacement button from the existing entry at TargetButtonIdx. Type,
            ' path, destination and thumbnail come from this save; every other copied setting,
            ' including ButtonGUID, is carried over unchanged.
            Dim mbtn As New clsMediaButton
            With mbtn
                .ButtonItemNumber = TargetButtonIdx
                .SRC_Type = _PLType
                .SRC_Path = newPf.PlayFilePath
                .VideoDestination = Me.TargetOutputName
                ' The thumbnail field receives the playlist file's name, such as "show1.xml", not
                ' an image path.
                .ThumbnailPath = fi.Name
                .ShowOnBackgroundLayer = glob_ButtonPage.MediaButtons(TargetButtonIdx).ShowOnBackgroundLayer
                .LoopMedia = glob_ButtonPage.MediaButtons(TargetButtonIdx).LoopMedia
                .TransitionName = glob_ButtonPage.MediaButtons(TargetButtonIdx).TransitionName
                .TransitionCurve = glob_ButtonPage.MediaButtons(TargetButtonIdx).TransitionCurve
                .TransitionDuration = glob_ButtonPage.MediaButtons(TargetButtonIdx).TransitionDuration
                .ClipStopMethod = glob_ButtonPage.MediaButtons(TargetButtonIdx).ClipStopMethod
                .ButtonGUID = glob_ButtonPage.MediaButtons(TargetButtonIdx).ButtonGUID
                .RenderAudio = glob_ButtonPage.MediaButtons(TargetButtonIdx).RenderAudio
                .ButtonDescription = glob_ButtonPage.MediaButtons(TargetButtonIdx).ButtonDescription
            End With

            Call glob_ButtonAvailable(mbtn, True)
            mbtn = Nothing
        End If
        fi = Nothing
        newPf = Nothing
        plDialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    ''' <summary>
    ''' The Right arrow key is a shortcut for the Add button on the selected available clip.
    ''' </summary>
    Private Sub lst_Avail_KeyDown(sender As Object, e As KeyEventArgs) Handles lst_Avail.KeyDown
        If lst_Avail.Items.Count <= 0 Then Exit Sub
        Dim i As Integer = lst_Avail.SelectedIndex
        If i < 0 Then Exit Sub
        If e.KeyValue = Keys.Right Then
            If i >= 0 Then
                MoveAvailToPlaylist()
            End If
        End If


    End Sub

    ''' <summary>
    ''' Looks for a preview in MediaDir\Thumbs named after the row's file name without extension,
    ''' trying .bmp before .jpg. For "clip.mp4" it tries Thumbs\clip.bmp, then Thumbs\clip.jpg.
    ''' </summary>
    Private Sub lst_Avail_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lst_Avail.SelectedIndexChanged
        Dim ThumbPath As String = MediaDir & "Thumbs\"
        If lst_Avail.SelectedIndex > -1 Then
            Dim fx As New System.IO.FileInfo(lst_Avail.Items(lst_Avail.SelectedIndex).ToString)
            Dim sPath As String = IO.Path.GetFileNameWithoutExtension(fx.FullName)
            Dim oldPreview As System.Drawing.Image = picPreview.Image
            If System.IO.File.Exists(ThumbPath & sPath & ".bmp") Then
                picPreview.Image = System.Drawing.Image.FromFile(ThumbPath & sPath & ".bmp")
            ElseIf System.IO.File.Exists(ThumbPath & sPath & ".jpg") Then
                picPreview.Image = System.Drawing.Image.FromFile(ThumbPath & sPath & ".jpg")
            Else
                picPreview.Image = Nothing
            End If
            ' Image.FromFile keeps its file open until the image is disposed. Disposing the
            ' replaced preview here releases that handle, and the identity test avoids disposing
            ' the image still shown.
            If oldPreview IsNot Nothing AndAlso oldPreview IsNot picPreview.Image Then oldPreview.Dispose()
        End If


    End Sub

    ''' <summary>
    ''' Draws the row's text as an image file at (55,55). When the text does not load as an image,
    ''' the exception is swallowed and nothing is drawn.
    ''' </summary>
    Private Sub lst_PlayList_DrawItem(sender As Object, e As DrawItemEventArgs) Handles lst_PlayList.DrawItem
        Dim Err As Boolean = False
        Dim ima As System.Drawing.Image
        Try
            ima = System.Drawing.Image.FromFile(lst_Playlist.Items(e.Index).ToString)
        Catch ex As Exception
            ima = Nothing
            Err = True
        End Try
        If Err = True Then Exit Sub
        e.Graphics.DrawImage(ima, 55, 55)
    End Sub

    Private Sub lst_PlayList_KeyUp(sender As Object, e As KeyEventArgs) Handles lst_PlayList.KeyUp

    End Sub

    Private Sub lst_PlayList_KeyDown(sender As Object, e As KeyEventArgs) Handles lst_PlayList.KeyDown
        ' Shift+Up, Shift+Down and Shift+Delete reorder or delete. SuppressKeyPress stops the list
        ' box from also moving its own selection for the same key.
        If e.KeyCode = Keys.Up And e.Shift Then

            e.Handled = True
            e.SuppressKeyPress = True
            MoveSelectedItemUP()
            Exit Sub
        ElseIf e.KeyCode = Keys.Down And e.Shift Then

            e.Handled = True
            e.SuppressKeyPress = True
            MoveSelectedItemDOWN()
            Exit Sub
        ElseIf e.KeyCode = Keys.Delete And e.Shift Then
            e.Handled = True
            e.SuppressKeyPress = True
            DeleteSelectedItem()
            Exit Sub
        End If

        Return
    End Sub

    ''' <summary>
    ''' Shows the item's thumbnail the same way as the available list, then loads its delay and
    ''' schedule into the editing controls that btnUpdate_Click later reads back.
    ''' </summary>
    Private Sub lst_PlayList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lst_PlayList.SelectedIndexChanged
        Dim ThumbPath As String = MediaDir & "Thumbs\"
        Dim i As Integer
        i = lst_Playlist.SelectedIndex
        If i > -1 Then
            Dim fi As New System.IO.FileInfo(lst_Playlist.Items(lst_Playlist.SelectedIndex).ToString)
            Dim sPath As String = IO.Path.GetFileNameWithoutExtension(fi.FullName)
            Dim oldPreview As System.Drawing.Image = picPreview.Image
            If System.IO.File.Exists(ThumbPath & sPath & ".bmp") Then
                Try
                    picPreview.Image = System.Drawing.Image.FromFile(ThumbPath & sPath & ".bmp")
                Catch ex As Exception
                    picPreview.Image = Nothing
                End Try

            ElseIf System.IO.File.Exists(ThumbPath & sPath & ".jpg") Then
                Try
                    picPreview.Image = System.Drawing.Image.FromFile(ThumbPath & sPath & ".jpg")
                Catch ex As Exception
                    picPreview.Image = Nothing
                End Try
            Else
                picPreview.Image = Nothing
            End If
            If oldPreview IsNot Nothing AndAlso oldPreview IsNot picPreview.Image Then oldPreview.Dispose()


            ' The length test guards against a selected row with no matching array entry. For i =
            ' 2, PlayItems needs at least 3 entries.
            If (Not PlayItems Is Nothing) AndAlso ((PlayItems.Length >= i + 1) AndAlso (Not PlayItems(i) Is Nothing)) Then
                ' Video and audio items play for their own length, so their delay is shown but
                ' cannot be edited, and the apply-to-all option is hidden.
                If PlayItems(i).SrcType = clsPlayFile2XML.PlayListItem.SRCTypes.Video Or PlayItems(i).SrcType = clsPlayFile2XML.PlayListItem.SRCTypes.Audio Then
                    cbox_Delay.Enabled = False
                    chkApplyAll.Visible = False
                Else
                    cbox_Delay.Enabled = True
                    chkApplyAll.Visible = True
                End If
                cbox_Delay.Text = PlayItems(i).DelayInSeconds
                chk_Scheduled.Checked = PlayItems(i).Scheduled
                ' The date pickers are only set for scheduled items. Otherwise they keep the
                ' previous values, which btnUpdate_Click writes into the item anyway.
                If PlayItems(i).Scheduled = True Then
                    dtp_Start.Value = PlayItems(i).StartDateTime
                    dtp_End.Value = PlayItems(i).EndDateTime
                End If
            End If

        End If
    End Sub

    Private Sub btnUp_Click(sender As Object, e As EventArgs) Handles btnUp.Click
        MoveSelectedItemUP()
    End Sub

    ''' <summary>
    ''' Swaps the selected row with the one above in both the list box and PlayItems, so indices
    ''' stay aligned. With i = 2, rows 1 and 2 swap and row 1 becomes selected, which reloads the
    ''' editing controls.
    ''' </summary>
    Private Sub MoveSelectedItemUP()
        Dim i As Integer = lst_PlayList.SelectedIndex
        If i > -1 Then
            If Not i = 0 Then
                Dim tempTxt As String = lst_Playlist.Items(i - 1).ToString
                Dim pi2 As clsPlayFile2XML.PlayListItem = PlayItems(i - 1)
                Dim pi As clsPlayFile2XML.PlayListItem = PlayItems(i)
                Dim sTxt As String = lst_Playlist.Items(i).ToString
                lst_Playlist.Items.Item(i - 1) = sTxt
                lst_Playlist.Items.Item(i) = tempTxt

                PlayItems(i - 1) = pi
                PlayItems(i) = pi2
                lst_Playlist.SelectedIndex = i - 1

                tempTxt = Nothing
                pi2 = Nothing
                sTxt = Nothing
                pi = Nothing
            End If
        End If
    End Sub

    Private Sub btnDn_Click(sender As Object, e As EventArgs) Handles btnDn.Click
        MoveSelectedItemDOWN()
    End Sub


    ''' <summary>
    ''' Mirror of MoveSelectedItemUP. The last row, at Count - 1, cannot move down.
    ''' </summary>
    Private Sub MoveSelectedItemDOWN()
        Dim i As Integer = lst_PlayList.SelectedIndex
        If i > -1 Then
            If i <> (lst_Playlist.Items.Count - 1) Then
                Dim tempTxt As String = lst_Playlist.Items(i + 1).ToString
                Dim pi2 As clsPlayFile2XML.PlayListItem = PlayItems(i + 1)
                Dim pi As clsPlayFile2XML.PlayListItem = PlayItems(i)
                Dim sTxt As String = lst_Playlist.Items(i).ToString
                lst_Playlist.Items.Item(i + 1) = sTxt
                lst_Playlist.Items.Item(i) = tempTxt
                PlayItems(i + 1) = pi
                PlayItems(i) = pi2
                lst_Playlist.SelectedIndex = i + 1
                tempTxt = Nothing
                pi2 = Nothing
                sTxt = Nothing
                pi = Nothing
            End If
        End If
    End Sub


    ''' <summary>
    ''' Closes and disposes without saving. plDialogResult keeps whatever it already held, Ignore by
    ''' default.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
        Me.Dispose()


    End Sub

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
    ''' Writes the editing controls back into PlayItems, either into the selected item or, with
    ''' apply-to-all, into the delay of every image and template item.
    ''' </summary>
    Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdate.Click
        If PlayItems Is Nothing Then Exit Sub

        If chk_Scheduled.Checked Then
            Dim dts As DateTime = dtp_Start.Value
            Dim dte As DateTime = dtp_End.Value
            ' Only an end earlier than the start is rejected: start 10:00 with end 09:00 gives a
            ' negative comparison and stops here, while equal times pass.
            If DateTime.Compare(dte, dts) < 0 Then
                MsgBox("Start Date MUST be before End Date", MsgBoxStyle.Information, "Schedule Error")
                Exit Sub
            End If
            dts = Nothing
            dte = Nothing
        End If

        ' A non-numeric delay is replaced with "5" before use, so the conversions below always
        ' receive a number.
        If IsNumeric(cbox_Delay.Text) = False Then
            cbox_Delay.Text = "5"
        End If

        If chkApplyAll.Checked Then
            'apply the delay Value to all the PlayItems
            Dim z As Integer = 0
            For z = 0 To PlayItems.Length - 1
                ' Image and template items receive the delay. Their schedules are left as they are.
                If PlayItems(z).SrcType = clsPlayFile2XML.PlayListItem.SRCTypes.Image Or PlayItems(z).SrcType = clsPlayFile2XML.PlayListItem.SRCTypes.Template Then
                    ' The text is converted implicitly to the Double delay. Video and audio items
                    ' keep their own delay.
                    PlayItems(z).DelayInSeconds = cbox_Delay.Text.Trim
                End If
            Next
            ' Unchecking the box after one use means the next Update applies to a single item
            ' again.
            chkApplyAll.Checked = False
        Else
            Dim y As Integer = 0
            y = lst_PlayList.SelectedIndex
            If y > -1 Then
                ' The dates are copied even when the item is unscheduled, so the pickers' current
                ' values are always stored.
                PlayItems(y).Scheduled = chk_Scheduled.Checked
                PlayItems(y).DelayInSeconds = CDbl(cbox_Delay.Text.Trim)
                PlayItems(y).StartDateTime = dtp_Start.Value
                PlayItems(y).EndDateTime = dtp_End.Value

            End If

        End If
    End Sub

    Private Sub chkApplyAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkApplyAll.CheckedChanged
        If chkApplyAll.Checked = True Then
            MsgBox("NOTE: This setting will apply the Delay Value to only the IMAGES and BUG OVERLAYS in playlist and will NOT apply any schedule information." & vbCrLf & "Please select items individually to set schedule information", MsgBoxStyle.Information, "Apply All Note")
        End If

    End Sub

    Private Sub cbox_Delay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbox_Delay.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Lists the non-Nothing display names in order and leaves the combo cleared, disabled and
    ''' unlabelled. A Nothing entry in Displays is skipped, so a saved TimingSrcChannel is a
    ''' position in this combo, not an index into Displays.
    ''' </summary>
    Private Sub PopulateCBOX_TimeSRCNames()
        'get the names from the display definitions

        If Not Displays Is Nothing Then
            If Displays.Length > 0 Then
                For i As Integer = 0 To Displays.Length - 1
                    If Not Displays(i) Is Nothing Then
                        cbox_TimeSynchTo.Items.Add(Displays(i).DisplayName)
                    End If
                Next
            End If
        End If

        Me.cbox_TimeSynchTo.SelectedIndex = -1
        Me.cbox_TimeSynchTo.Enabled = False
        Me.lblTimingSRC.Visible = False
    End Sub

    ''' <summary>
    ''' Typing selects the first available clip whose name starts with the text. A match outside the
    ''' row count is ignored.
    ''' </summary>
    Private Sub txtFind_TextChanged(sender As Object, e As EventArgs) Handles txtFind.TextChanged
        Dim tIdx As Integer = 0
        tIdx = FindMyString(txtFind.Text)
        If tIdx > -1 Then
            If Me.lst_Avail.Items.Count >= (tIdx + 1) Then
                Me.lst_Avail.SelectedIndex = tIdx
            End If
        End If
    End Sub

    ''' <summary>
    ''' ListBox.FindString does a case-insensitive prefix search and returns -1 when nothing
    ''' matches. With an empty string, the function reaches End Function and returns Integer's
    ''' default 0, so the first row is selected when one exists.
    ''' </summary>
    Private Function FindMyString(ByVal searchString As String) As Integer
        Dim index As Integer

        ' Ensure that a search string has been specified.
        If searchString <> String.Empty Then
            ' Retrieve the index of the item.
            index = Me.lst_Avail.FindString(searchString)
            Return index
        End If

    End Function


    ''' <summary>
    ''' One available clip, built in LoadAvail and read by MoveAvailToPlaylist through the selected
    ''' lst_Avail index.
    ''' </summary>
    Public Class ClipInfo
        Public ClipPath As String
        Public ThumbPath As String
        Public ClipDuration As Double
        Public IndexPosition As Integer
        Public ClipType As SRCTypes


    End Class

    ''' <summary>
    ''' ClipType values arrive from clsMediaButton.SRCTypes and leave as PlayListItem.SRCTypes by
    ''' number, so each member's meaning relies on the other enums using the same numbers.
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
    ''' Sets the explanatory text for the timing roles each time the form is shown.
    ''' </summary>
    Private Sub frmPlayListEdit_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim sT As String = ""
        sT = "Timing Roles control how the playlist will advance." & vbCrLf
        sT &= "InternalClock - use the delays in the playlist." & vbCrLf
        sT &= "ExternalClock - listen to another playlist for queue" & vbCrLf
        sT &= "   when to advance." & vbCrLf
        sT &= "MasterClock - Synch ExternalClock Playlists" & vbCrLf
        sT &= "   to this playlist." & vbCrLf

        Me.lblExplainTimingRole.Text = sT
    End Sub

    ''' <summary>
    ''' Only index 1, ListenToLocalMaster by the order of the Add calls, enables the sync-source
    ''' choice. Every other index, or no selection, clears and disables it. Audio playlists keep the
    ''' controls that Initialize disabled.
    ''' </summary>
    Private Sub cbox_TimingRole_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbox_TimingRole.SelectedIndexChanged
        If _PLType = clsMediaButton.SRCTypes.AudioPlaylist Then Exit Sub
        If Me.cbox_TimingRole.SelectedIndex >= 0 Then
            If Me.cbox_TimingRole.SelectedIndex = 1 Then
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

    Private Sub lst_PlayList_SelectedValueChanged(sender As Object, e As EventArgs) Handles lst_PlayList.SelectedValueChanged

    End Sub




End Class
