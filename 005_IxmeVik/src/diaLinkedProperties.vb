''' <summary>
''' Edits the properties of one media button that links to other buttons: its hotkey, colour swatch,
''' list of linked buttons and thumbnail. Initialize must be called with the button's index in
''' glob_ButtonPage.MediaButtons before the form is used, and that index, held in
''' iParentButtonIndex, is how every handler reaches the button. DrawListView turns the button's
''' linked GUIDs into list rows whose hidden fifth column carries the GUID, which removal and
''' thumbnail generation read back. Thumbnail generation copies up to four linked buttons'
''' thumbnails into a 2x2 grid over the link artwork, saves it as a bitmap and remembers the path.
''' Removals and hotkey clears change the button at once, while the chosen hotkey, colour and
''' thumbnail path are written back only by the OK handler.
''' </summary>
Public Class diaLinkedProperties
    ''' <summary>
    ''' Index of the edited button in glob_ButtonPage.MediaButtons. It stays -1 until Initialize
    ''' receives a non-negative index, and DrawListView sets the result to Cancel while it is still
    ''' negative.
    ''' </summary>
    Private iParentButtonIndex As Integer = -1
    ''' <summary>
    ''' Thumbnail path that OK writes back to the button. Initialize seeds it from the button's
    ''' existing path, and SaveThumb replaces it after a successful save, so an empty value clears
    ''' the button's thumbnail on OK.
    ''' </summary>
    Private myThumbNailPath As String = String.Empty
    ''' <summary>
    ''' Swatch index picked in the colour dialog. It stays -1 unless the user picks one, so OK
    ''' leaves the button's stored swatch unchanged.
    ''' </summary>
    Private iSelectedColorSwatch As Integer = -1


    ''' <summary>
    ''' Loads the button's state into the controls, and a negative or omitted index cancels and
    ''' closes the form instead. The label colour is set only when the stored swatch index falls
    ''' inside the configured palette, e.g. swatch 3 needs at least four palette entries.
    ''' </summary>
    Public Sub Initialize(Optional ByVal srcBtnIndex As Integer = -1)
        If srcBtnIndex >= 0 Then
            'get mediabutton object
            iParentButtonIndex = srcBtnIndex
            Dim mb As clsMediaButton = glob_ButtonPage.MediaButtons(iParentButtonIndex)
            ' If the slot at this index is Nothing, no controls are filled but the form stays
            ' open.
            If mb IsNot Nothing Then
                'now just pick up a few button properties
                If mb.UserSelectedColorSwatch >= 0 Then
                    'set the color of the lblUserColor
                    If glob_ProgramSettings.iColorSwatches IsNot Nothing Then
                        If glob_ProgramSettings.iColorSwatches.Length > mb.UserSelectedColorSwatch Then
                            lblUserSelectedColor.BackColor = Color.FromArgb(glob_ProgramSettings.iColorSwatches(mb.UserSelectedColorSwatch))
                        End If
                    End If
                End If

                'now check if this link has a custom thumb set
                If Not String.IsNullOrEmpty(mb.ThumbnailPath) Then
                    ' Remembering the existing path here keeps it when the user presses OK without
                    ' generating a new thumbnail.
                    myThumbNailPath = mb.ThumbnailPath
                    LoadCustomThumbnail(mb.ThumbnailPath)
                End If

                'Draw Linked GUIDs
                DrawListView()
            End If
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Shows a stored thumbnail only when the file exists and its extension, trimmed and
    ''' lower-cased, is .bmp. Any other extension or a failed load leaves the picture box as it was.
    ''' </summary>
    Private Sub LoadCustomThumbnail(ByVal sThumbPath As String)
        If Not String.IsNullOrEmpty(sThumbPath) AndAlso IO.File.Exists(sThumbPath) Then
            Dim sExt As String = String.Empty
            Try
                sExt = IO.Path.GetExtension(sThumbPath)
            Catch ex As Exception
                sExt = String.Empty
            End Try

            If Not String.IsNullOrEmpty(sExt) Then
                If sExt.Trim.ToLower = ".bmp" Then
                    Dim bThumb As Image = Nothing
                    Try
                        bThumb = SafeImageFromFile(sThumbPath)
                    Catch ex As Exception
                        bThumb = Nothing
                    End Try
                    If bThumb IsNot Nothing Then
                        'got thumbnail
                        pbxThumbnail.BackgroundImage = CType(bThumb.Clone, Image)
                        bThumb.Dispose()
                        bThumb = Nothing
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the linked-items list and the hotkey choices from the button's current data, and is
    ''' called from Initialize and after each removal. Blank GUIDs and GUIDs with no matching button
    ''' are skipped, and if the page, its button array or the link list is missing the dialog result
    ''' becomes Cancel.
    ''' </summary>
    Private Sub DrawListView()
        lvLinkedItems.Items.Clear()
        If iParentButtonIndex >= 0 Then
            If glob_ButtonPage IsNot Nothing AndAlso glob_ButtonPage.MediaButtons IsNot Nothing AndAlso glob_ButtonPage.MediaButtons(iParentButtonIndex).LinkedGUIDList IsNot Nothing Then
                For Each sGUID As String In glob_ButtonPage.MediaButtons(iParentButtonIndex).LinkedGUIDList
                    If sGUID IsNot Nothing AndAlso sGUID.Trim <> "" Then
                        'get this button
                        Dim bFound As Boolean = False
                        Dim b As New clsMediaButton
                        ' Match is trimmed and case-insensitive. When no button matches, b is left
                        ' on the last element, so bFound is what marks a real match.
                        For Each b In glob_ButtonPage.MediaButtons
                            If b IsNot Nothing AndAlso b.ButtonGUID.Trim.ToUpper = sGUID.Trim.ToUpper Then
                                bFound = True
                                Exit For
                            End If
                        Next
                        If bFound AndAlso b IsNot Nothing Then
                            ' Remote sources are listed without a file check. The Type column
                            ' carries the primary address in brackets and the Destination column
                            ' the remote surface name.
                            If b.SRC_Type = clsMediaButton.SRCTypes.RemoteAudio OrElse b.SRC_Type = clsMediaButton.SRCTypes.RemoteBug OrElse b.SRC_Type = clsMediaButton.SRCTypes.RemoteClip OrElse b.SRC_Type = clsMediaButton.SRCTypes.RemoteAudioPlaylist OrElse b.SRC_Type = clsMediaButton.SRCTypes.RemoteBugPlaylist OrElse b.SRC_Type = clsMediaButton.SRCTypes.RemoteVideoPlaylist Then
                                'remote file/bug/audio/playlist doesn't exist locally so just add it

                                Dim fi As New IO.FileInfo(b.SRC_Path)
                                Dim srcLayer As String = "FG"
                                If b.ShowOnBackgroundLayer Then
                                    srcLayer = "BG"
                                End If

                                ' Six slots with the first five filled. Slot 4 holds the GUID for
                                ' the zero-width column that removal and thumbnail code read back.
                                Dim details(5) As String
                                details(0) = fi.Name.Trim
                                details(1) = b.SRC_Type.ToString & "[" & b.Remote_PrimaryIP.ToString & "]"
                                details(2) = b.Remote_SurfaceName.ToString
                                details(3) = srcLayer
                                details(4) = b.ButtonGUID
                                lvLinkedItems.Items.Add(New ListViewItem(details))
                            ElseIf IO.File.Exists(b.SRC_Path) Then
                                'linked media exists
                                'now do i display filename or UID
                                Dim fi As New IO.FileInfo(b.SRC_Path)
                                ' Local sources appear only when the file exists at SRC_Path, so
                                ' missing media drops out of the list. Audio and audio playlists
                                ' always show FG even when the background-layer flag is set.
                                Dim Layer As String = "FG"
                                If b.ShowOnBackgroundLayer Then
                                    If b.SRC_Type = clsMediaButton.SRCTypes.Audio OrElse b.SRC_Type = clsMediaButton.SRCTypes.AudioPlaylist Then
                                        'bg doesn't apply so leave it FG
                                    Else
                                        Layer = "BG"
                                    End If
                                End If

                                Dim details(5) As String
                                details(0) = fi.Name.Trim
                                details(1) = b.SRC_Type.ToString
                                details(2) = b.VideoDestination.ToString
                                details(3) = Layer
                                details(4) = b.ButtonGUID
                                lvLinkedItems.Items.Add(New ListViewItem(details))
                            End If
                        End If
                    End If
                Next

                'assign available hotkeys
                cbox_HotKeyValue.Items.Clear()
                ' "NONE" sits at index 0, which btnClearHotKey relies on. Codes 48 to 57 then add
                ' the digits 0 to 9 and codes 65 to 90 add A to Z, for 37 entries in total.
                cbox_HotKeyValue.Items.Add("NONE")
                Dim iChar As Integer = 48
                Do While iChar <= 57
                    cbox_HotKeyValue.Items.Add(Chr(iChar))
                    iChar = iChar + 1
                Loop

                iChar = 65
                Do While iChar <= 90
                    cbox_HotKeyValue.Items.Add(Chr(iChar))
                    iChar = iChar + 1
                Loop

                'now set this button to its current hotkey
                If glob_ButtonPage.MediaButtons(iParentButtonIndex).HotKeyChar = "" Then
                    ' An empty stored hotkey is rewritten on the button itself as "NONE" so it
                    ' matches the first list entry.
                    glob_ButtonPage.MediaButtons(iParentButtonIndex).HotKeyChar = "NONE"
                End If
                Dim iPos As Integer = -1
                ' The list is rebuilt on every redraw, so the selection is reset to the stored
                ' hotkey. For example, after a removal any hotkey picked but not yet confirmed
                ' with OK is replaced.
                iPos = cbox_HotKeyValue.FindStringExact(glob_ButtonPage.MediaButtons(iParentButtonIndex).HotKeyChar.Trim.ToUpper)
                If iPos >= 0 Then
                    cbox_HotKeyValue.SelectedIndex = iPos
                End If
            Else
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
                Exit Sub
            End If
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If
    End Sub

    Private Sub Cancel_Button_Click_1(sender As System.Object, e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes the dialog's choices back to the button, then hands the button to
    ''' glob_ButtonAvailable and refreshes the current tab. The hotkey is copied upper-cased and
    ''' trimmed only if the button already has a hotkey value and a combo entry is selected. The
    ''' swatch is copied only if one was picked, and the thumbnail path is always copied.
    ''' </summary>
    Private Sub OK_Button_Click_1(sender As System.Object, e As System.EventArgs) Handles OK_Button.Click
        If glob_ButtonPage IsNot Nothing Then
            Dim mb As clsMediaButton = glob_ButtonPage.MediaButtons(iParentButtonIndex)
            If glob_ButtonPage.MediaButtons IsNot Nothing Then

                'hotkey
                If mb.HotKeyChar IsNot Nothing AndAlso cbox_HotKeyValue.SelectedIndex >= 0 Then
                    mb.HotKeyChar = cbox_HotKeyValue.Items(cbox_HotKeyValue.SelectedIndex).ToString.ToUpper.Trim
                End If

                'set color
                If iSelectedColorSwatch >= 0 Then
                    mb.UserSelectedColorSwatch = iSelectedColorSwatch
                End If

                'thumbnail
                mb.ThumbnailPath = myThumbNailPath
            End If

            'write out/update button on buttonpage
            Call glob_ButtonAvailable(mb, True)
        End If

        Call frmUI.RefreshCurrentTabOnly()

        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Builds five columns sized as fractions of the list width that add up to 100 percent, e.g. a
    ''' 400-pixel list gives 140, 140, 80 and 40. The GUID column has width 0, so it stays hidden
    ''' but its sub-item text can still be read.
    ''' </summary>
    Private Sub diaLinkedProperties_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        'draw listview
        lvLinkedItems.View = View.Details
        ' Check boxes mark which linked items feed the generated thumbnail.
        lvLinkedItems.CheckBoxes = True
        Dim iWidth As Integer = lvLinkedItems.Width
        Dim iColWidth As Integer = 0

        lvLinkedItems.Columns.Add("FileName")
        iColWidth = CInt(iWidth * 0.35)
        lvLinkedItems.Columns(0).Width = iColWidth

        lvLinkedItems.Columns.Add("Type")
        iColWidth = CInt(iWidth * 0.35)
        lvLinkedItems.Columns(1).Width = iColWidth

        lvLinkedItems.Columns.Add("Destination")
        iColWidth = CInt(iWidth * 0.2)
        lvLinkedItems.Columns(2).Width = iColWidth

        lvLinkedItems.Columns.Add("Layer")
        iColWidth = CInt(iWidth * 0.1)
        lvLinkedItems.Columns(3).Width = iColWidth

        lvLinkedItems.Columns.Add("GUID")
        lvLinkedItems.Columns(4).Width = 0
    End Sub

    ''' <summary>
    ''' Removal is offered only while at least one row is selected.
    ''' </summary>
    Private Sub lvLinkedItems_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lvLinkedItems.SelectedIndexChanged
        'highlight button to indicate an active state
        If lvLinkedItems.SelectedItems.Count > 0 Then
            btnRemoveSelected.Enabled = True
        Else
            btnRemoveSelected.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' After a Yes confirmation, reads each selected row's GUID from the hidden fifth column and
    ''' removes it from the button's link list directly, so the removal takes effect before OK. The
    ''' list is then redrawn.
    ''' </summary>
    Private Sub btnRemoveSelected_Click_1(sender As System.Object, e As System.EventArgs) Handles btnRemoveSelected.Click
        Dim selItems As ListView.SelectedListViewItemCollection = lvLinkedItems.SelectedItems
        If selItems.Count > 0 Then
            Dim mResult As MsgBoxResult = MsgBox("Are you sure?", MsgBoxStyle.YesNo, "Remove Linked Item?")
            If mResult = MsgBoxResult.No OrElse mResult = MsgBoxResult.Cancel Then
                Exit Sub
            End If

            'get GUID of selected item
            For Each item As ListViewItem In selItems
                ' Rows without a fifth sub-item or with a blank GUID are ignored.
                If item IsNot Nothing AndAlso item.SubItems IsNot Nothing AndAlso item.SubItems.Count >= 5 AndAlso item.SubItems(4) IsNot Nothing Then
                    Dim sGUID As String = item.SubItems(4).Text
                    If sGUID.Trim <> "" Then
                        If glob_ButtonPage IsNot Nothing AndAlso glob_ButtonPage.MediaButtons IsNot Nothing AndAlso glob_ButtonPage.MediaButtons(iParentButtonIndex).LinkedGUIDList IsNot Nothing Then
                            glob_ButtonPage.MediaButtons(iParentButtonIndex).LinkedGUIDList.Remove(sGUID.Trim)

                            'redraw list
                            DrawListView()
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Sets the combo to index 0, "NONE", and blanks the stored hotkey on the button immediately.
    ''' The next DrawListView turns the blank into "NONE".
    ''' </summary>
    Private Sub btnClearHotKey_Click(sender As System.Object, e As System.EventArgs) Handles btnClearHotKey.Click
        'set combobox to NONE
        cbox_HotKeyValue.SelectedIndex = 0
        If glob_ButtonPage IsNot Nothing AndAlso glob_ButtonPage.MediaButtons IsNot Nothing AndAlso glob_ButtonPage.MediaButtons(iParentButtonIndex).HotKeyChar IsNot Nothing Then
            glob_ButtonPage.MediaButtons(iParentButtonIndex).HotKeyChar = ""
        End If
    End Sub

    ''' <summary>
    ''' Opens the swatch picker and accepts an OK or Yes result. The label is recoloured only when
    ''' the chosen index lies inside the palette, but the index is stored whenever the palette
    ''' exists, so OK can save an index that has no colour.
    ''' </summary>
    Private Sub lblUserSelectedColor_Click(sender As System.Object, e As System.EventArgs) Handles lblUserSelectedColor.Click
        'call up color swatches
        Using cs As New diaColorSwatches
            Dim csDiaRes As DialogResult = cs.ShowDialog(Me)
            If csDiaRes = Windows.Forms.DialogResult.OK Or csDiaRes = Windows.Forms.DialogResult.Yes Then
                If cs.SelectedColorIndex >= 0 Then
                    'set selected color Swatch
                    If glob_ProgramSettings.iColorSwatches IsNot Nothing Then
                        If glob_ProgramSettings.iColorSwatches.Length > cs.SelectedColorIndex Then
                            lblUserSelectedColor.BackColor = Color.FromArgb(glob_ProgramSettings.iColorSwatches(cs.SelectedColorIndex))
                        End If
                        iSelectedColorSwatch = cs.SelectedColorIndex
                    End If
                End If
            End If
            cs.Close()
            cs.Dispose()
        End Using
    End Sub

    ''' <summary>
    ''' Builds a composite thumbnail in a fixed order: clear the four tiles, set the link artwork as
    ''' background, auto-check items if none are checked, collect up to four GUIDs, copy their
    ''' thumbnails into the tiles, then paint and save. PaintNewThumbnail draws whatever
    ''' pbxThumbnail shows as its base, so the artwork must be set first.
    ''' </summary>
    Private Sub btnGenerateThumb_Click(sender As System.Object, e As System.EventArgs) Handles btnGenerateThumb.Click
        'reset display
        pbxLinkItem0.BackgroundImage = Nothing
        pbxLinkItem0.Refresh()
        pbxLinkItem1.BackgroundImage = Nothing
        pbxLinkItem1.Refresh()
        pbxLinkItem2.BackgroundImage = Nothing
        pbxLinkItem2.Refresh()
        pbxLinkItem3.BackgroundImage = Nothing
        pbxLinkItem3.Refresh()
        pbxThumbnail.BackgroundImage = CType(My.Resources.Link.Clone(), Image)

        'check if enough items checked. if not then check from top
        SelectItemsForUser()

        'get GUIDs related to selected list
        'paint each checked item as a thumbnail in pbxLinkItem0-3
        Dim GUIDS As New List(Of String)
        GetGUIDsOfCheckedItems(GUIDS)

        'process GUIDS
        processGUIDListForThumbnails(GUIDS)

        'call draw
        Dim bThumb As Bitmap = PaintNewThumbnail()

        ' A Nothing result, from a zero-size picture box or a failed bitmap, leaves the link
        ' artwork showing and saves nothing.
        If bThumb IsNot Nothing Then
            pbxThumbnail.BackgroundImage = CType(bThumb, Image)
            pbxThumbnail.Refresh()

            'now make a thumbnail directory if required
            SaveThumb(bThumb)

        End If
    End Sub

    ''' <summary>
    ''' Checks the first four rows only when nothing is checked. Any existing manual selection, of
    ''' whatever size, is left alone.
    ''' </summary>
    Private Sub SelectItemsForUser()
        'Look at ListView, Check if atleast 4 items are selected
        Dim iChecked As Integer = 0
        For Each i As ListViewItem In lvLinkedItems.Items
            If i IsNot Nothing AndAlso i.Checked = True Then
                iChecked = iChecked + 1
            End If
        Next

        If iChecked <= 0 Then
            'select max 4 objects from top
            For i As Integer = 0 To 3
                ' The empty catch absorbs the index error when the list has fewer than four rows.
                ' For example, with two rows both get checked and indexes 2 and 3 are skipped.
                Try
                    If lvLinkedItems.Items IsNot Nothing AndAlso lvLinkedItems.Items(i) IsNot Nothing Then
                        lvLinkedItems.Items(i).Checked = True
                    End If
                Catch ex As Exception

                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' Clears the list, then collects checked, non-blank GUIDs in list order, keeping at most four.
    ''' Checked rows after the fourth are ignored.
    ''' </summary>
    Private Sub GetGUIDsOfCheckedItems(ByRef GUIDS As List(Of String))
        GUIDS.Clear()
        For Each i As ListViewItem In lvLinkedItems.Items
            If i IsNot Nothing AndAlso i.Checked = True AndAlso i.SubItems IsNot Nothing AndAlso i.SubItems.Count >= 5 AndAlso i.SubItems(4) IsNot Nothing Then
                Dim sGUID As String = i.SubItems(4).Text
                If sGUID.Trim <> "" Then
                    If GUIDS.Count < 4 Then
                        'only add a max of 4 GUIDs
                        GUIDS.Add(sGUID)
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' The tile index advances only for non-empty GUIDs, so tiles fill 0, 1, 2 and 3 without gaps.
    ''' </summary>
    Private Sub processGUIDListForThumbnails(ByRef GUIDS As List(Of String))
        If GUIDS IsNot Nothing Then
            If GUIDS.Count > 0 Then
                Dim i As Integer = 0
                For Each sGUID As String In GUIDS
                    If sGUID IsNot Nothing AndAlso Not String.IsNullOrEmpty(sGUID) Then
                        AssignLinkedItemThumbnail(sGUID, i)
                        i = i + 1
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the on-screen thumbnail of the linked button into tile pictureBoxIndex. A button with
    ''' SRC_Type none, with no thumbnail, or whose image cannot be cloned as a Bitmap leaves the
    ''' tile empty, and indexes above 3 match no Case.
    ''' </summary>
    Private Sub AssignLinkedItemThumbnail(ByVal ButtonGUID As String, ByVal pictureBoxIndex As Integer)
        Dim matchIndex As Integer = -1
        If DoesGUIDExist(ButtonGUID, matchIndex) Then
            ' matchIndex is the button's ButtonItemNumber, used here as a position in
            ' MediaButtons, so the two must agree.
            If matchIndex >= 0 AndAlso glob_ButtonPage.MediaButtons(matchIndex).SRC_Type <> clsMediaButton.SRCTypes.none Then
                Dim uc As New ucMediaBtn
                If glob_Find_ucMediaButton(uc, matchIndex) Then
                    If uc IsNot Nothing Then
                        If uc.picbox_ThumbNail.BackgroundImage IsNot Nothing Then
                            'clone a copy of the image
                            'copy over our bitmap to pbxLinkItem[?]
                            Dim bHasError As Boolean = False
                            Dim bThumb As Bitmap = Nothing
                            Try
                                bThumb = CType(uc.picbox_ThumbNail.BackgroundImage.Clone, Bitmap)
                            Catch ex As Exception
                                bHasError = True
                            End Try

                            If Not bHasError And bThumb IsNot Nothing Then
                                'we have a thumbnail set it to the appropriate index
                                Select Case pictureBoxIndex
                                    Case 0
                                        pbxLinkItem0.BackgroundImage = bThumb
                                    Case 1
                                        pbxLinkItem1.BackgroundImage = bThumb
                                    Case 2
                                        pbxLinkItem2.BackgroundImage = bThumb
                                    Case 3
                                        pbxLinkItem3.BackgroundImage = bThumb
                                End Select
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Saves the bitmap in MediaDir\Thumbs\Links\, creating the folder if needed, under the
    ''' button's SRC_Path plus ".bmp". For example, MediaDir "D:\Media" and SRC_Path "abc" give
    ''' "D:\Media\Thumbs\Links\abc.bmp". Returns False, with the failure logged, on an empty
    ''' MediaDir, a missing button, or a folder or save failure.
    ''' </summary>
    Private Function SaveThumb(ByVal bThumb As Bitmap) As Boolean
        Dim bError As Boolean = False
        If Not String.IsNullOrEmpty(MediaDir) Then
            Dim sThumbPath As String = MediaDir
            If Not sThumbPath.EndsWith("\") Then
                sThumbPath = sThumbPath & "\"
            End If
            sThumbPath = sThumbPath & "Thumbs\Links\"
            If Not IO.Directory.Exists(sThumbPath) Then
                LOG.AddMSG(sThumbPath & " Does not exist. Try to create it.", False)
                Try
                    IO.Directory.CreateDirectory(sThumbPath)
                Catch ex As Exception
                    If ex.Message IsNot Nothing Then
                        LOG.AddMSG(ex.Message, True)
                    End If
                    bError = True
                End Try
                If bError = True Then
                    Return False
                End If
            End If

            'may the source is linked in which case we can set it a thumbpath too
            Dim mb As clsMediaButton = Nothing
            mb = glob_ButtonPage.MediaButtons(iParentButtonIndex)
            If mb IsNot Nothing Then
                'if it is linked or if it can be linked to something then save the thumb.
                If mb.SRC_Type = clsMediaButton.SRCTypes.Linked Or mb.VideoDestination.Trim.ToUpper = "LINK" Then
                    'save the thumbnail in link folder
                    sThumbPath = sThumbPath & mb.SRC_Path & ".bmp"
                    Try
                        bThumb.Save(sThumbPath)
                    Catch ex As Exception
                        If ex.Message IsNot Nothing Then
                            LOG.AddMSG(ex.Message, True)
                        End If
                        bError = True
                    End Try

                    ' The path is recorded only after a successful save, so OK never points the
                    ' button at a file that failed to write.
                    If bError Then Return False

                    'if all ok then save this path to SRCFile
                    myThumbNailPath = sThumbPath
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Looks up a GUID, trimmed and case-insensitive. On a match, iButtonIndex receives the
    ''' button's ButtonItemNumber; otherwise it keeps the value passed in.
    ''' </summary>
    Private Function DoesGUIDExist(ByVal sGUID As String, Optional ByRef iButtonIndex As Integer = -1) As Boolean
        If glob_ButtonPage Is Nothing Then Return False
        If glob_ButtonPage.MediaButtons Is Nothing Then Return False
        If String.IsNullOrEmpty(sGUID) Then Return False
        For Each b As clsMediaButton In glob_ButtonPage.MediaButtons
            If b IsNot Nothing AndAlso sGUID.Trim.ToLower = b.ButtonGUID.Trim.ToLower Then
                iButtonIndex = b.ButtonItemNumber
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Paints a bitmap the size of pbxThumbnail: first the current background stretched to 90 by
    ''' 80, then each filled tile into a 2x2 grid of 40 by 36 cells at x 3 and 47 and y 2 and 42,
    ''' leaving 4-pixel gaps. Drawing errors are swallowed, so a partly drawn bitmap can still be
    ''' returned.
    ''' </summary>
    Private Function PaintNewThumbnail() As Bitmap
        'create a blank bitmap equal to the page height/width
        If pbxThumbnail.Width <= 0 Then Return Nothing
        If pbxThumbnail.Height <= 0 Then Return Nothing
        Dim bRes As Bitmap = Nothing
        Dim bHasError As Boolean = False
        Try
            bRes = New Bitmap(pbxThumbnail.Width, pbxThumbnail.Height)
        Catch ex As Exception
            bHasError = True
        End Try
        If bHasError Then Return Nothing

        If bRes Is Nothing Then Return Nothing

        'try to draw the 4 rectangles
        Dim rect0 As New Rectangle(3, 2, 40, 36)
        Dim rect1 As New Rectangle(47, 2, 40, 36)
        Dim rect2 As New Rectangle(3, 42, 40, 36)
        Dim rect3 As New Rectangle(47, 42, 40, 36)
        Try
            Using g As Graphics = Graphics.FromImage(bRes)
                'first paint the default thumb background
                If pbxThumbnail.BackgroundImage IsNot Nothing Then
                    g.DrawImage(pbxThumbnail.BackgroundImage, New Rectangle(0, 0, 90, 80))
                End If

                'draw image 0, 1, 2, 3
                If pbxLinkItem0.BackgroundImage IsNot Nothing Then
                    g.DrawImage(pbxLinkItem0.BackgroundImage, rect0)
                End If

                If pbxLinkItem1.BackgroundImage IsNot Nothing Then
                    g.DrawImage(pbxLinkItem1.BackgroundImage, rect1)
                End If

                If pbxLinkItem2.BackgroundImage IsNot Nothing Then
                    g.DrawImage(pbxLinkItem2.BackgroundImage, rect2)
                End If

                If pbxLinkItem3.BackgroundImage IsNot Nothing Then
                    g.DrawImage(pbxLinkItem3.BackgroundImage, rect3)
                End If
            End Using
        Catch ex As Exception
            'can't use image
        End Try

        'return bmp
        Return bRes
    End Function

    ''' <summary>
    ''' Uses the same size checks and base drawing as PaintNewThumbnail, but draws only the link
    ''' artwork with no tiles.
    ''' </summary>
    Private Function PaintDefaultThumbnail() As Bitmap
        'create a blank bitmap equal to the page height/width
        If pbxThumbnail.Width <= 0 Then Return Nothing
        If pbxThumbnail.Height <= 0 Then Return Nothing
        Dim bRes As Bitmap = Nothing
        Dim bHasError As Boolean = False
        Try
            bRes = New Bitmap(pbxThumbnail.Width, pbxThumbnail.Height)
        Catch ex As Exception
            bHasError = True
        End Try
        If bHasError Then Return Nothing

        If bRes Is Nothing Then Return Nothing

        'try to draw the default link thumbnail
        Try
            Using g As Graphics = Graphics.FromImage(bRes)
                'first paint the default thumb background
                If My.Resources.Link IsNot Nothing Then
                    g.DrawImage(CType(My.Resources.Link, Image), New Rectangle(0, 0, 90, 80))
                End If

            End Using
        Catch ex As Exception
            'can't use image
        End Try

        'return bmp
        Return bRes
    End Function

    ''' <summary>
    ''' Replaces the thumbnail with the plain link artwork and saves it through SaveThumb. If that
    ''' save succeeds, OK points the button at the reverted file.
    ''' </summary>
    Private Sub btnRevertThumb_Click(sender As System.Object, e As System.EventArgs) Handles btnRevertThumb.Click
        Dim bThumb As Bitmap = PaintDefaultThumbnail()

        If bThumb IsNot Nothing Then
            pbxThumbnail.BackgroundImage = CType(bThumb, Image)
            pbxThumbnail.Refresh()

            'now make a thumbnail directory if required
            SaveThumb(bThumb)

        End If
    End Sub
End Class
