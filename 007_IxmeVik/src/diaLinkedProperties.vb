''' <summary>
''' Dialog that lists the buttons linked to one media button and lets the user remove links, pick a
''' hot key and pick a colour swatch for that button. The caller constructs it and calls Initialize
''' with the button's index in glob_ButtonPage.MediaButtons, and every handler indexes that list
''' through iParentButtonIndex, so Initialize must run first. Initialize previews the current swatch
''' colour and calls DrawListView, which rebuilds both the list and the hot key combo. Load adds the
''' list columns when the form first loads. OK writes the chosen hot key and swatch back to the
''' button and calls glob_ButtonAvailable.
''' </summary>
Public Class diaLinkedProperties

    ''' <summary>
    ''' Index of the edited button in MediaButtons; it stays -1 until Initialize receives a
    ''' non-negative index.
    ''' </summary>
    Dim iParentButtonIndex As Integer = -1
    ''' <summary>
    ''' Stays -1 until a swatch is picked here, and OK copies it to the button only when it is 0 or
    ''' more.
    ''' </summary>
    Dim iSelectedColorSwatch As Integer = -1

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' A negative index, which is also the default, cancels and closes at once; otherwise the index
    ''' is stored before the swatch preview and the list are built.
    ''' </summary>
    Public Sub Initialize(Optional ByVal srcBtnIndex As Integer = -1)
        If srcBtnIndex >= 0 Then
            iParentButtonIndex = srcBtnIndex
            With glob_ButtonPage.MediaButtons(iParentButtonIndex)
                If .UserSelectedColorSwatch >= 0 Then
                    ' Bounds check against the palette, for example swatch 3 with a 3-entry array
                    ' gives 3 > 3 false, so the label keeps its designer colour.
                    If glob_ProgramSettings.iColorSwatches IsNot Nothing AndAlso _
                       glob_ProgramSettings.iColorSwatches.Length > .UserSelectedColorSwatch Then
                        ' The stored Integer is used as a packed ARGB value.
                        lblUserSelectedColor.BackColor = Color.FromArgb(glob_ProgramSettings.iColorSwatches(.UserSelectedColorSwatch))
                    End If
                End If 'set the default bkg to the currently selected color
            End With
            DrawListView()
        Else
            DialogResult = DialogResult.Cancel
            Close()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the list from scratch on each call and is called again after each removal. Each
    ''' linked GUID is resolved by a linear scan over MediaButtons, comparing trimmed upper-case
    ''' text. GUIDs with no match are skipped without notice but stay in LinkedGUIDList.
    ''' </summary>
    Private Sub DrawListView()
        lvLinkedItems.Items.Clear() 'remove all items
        If iParentButtonIndex >= 0 Then
            If (glob_ButtonPage IsNot Nothing) AndAlso (glob_ButtonPage.MediaButtons IsNot Nothing) AndAlso _
                (glob_ButtonPage.MediaButtons(iParentButtonIndex).LinkedGUIDList IsNot Nothing) Then
                For Each linkedGuid As String In glob_ButtonPage.MediaButtons(iParentButtonIndex).LinkedGUIDList
                    If (linkedGuid IsNot Nothing) AndAlso (linkedGuid.Trim <> "") Then
                        Dim bFound As Boolean = False
                        ' Only a placeholder; bFound decides whether a match was made.
                        Dim linkedBtn As New clsMediaButton
                        For Each btn As clsMediaButton In glob_ButtonPage.MediaButtons
                            If (btn IsNot Nothing) AndAlso (btn.ButtonGUID.Trim.ToUpper = linkedGuid.Trim.ToUpper) Then
                                bFound = True
                                linkedBtn = btn
                                Exit For
                            End If
                        Next

                        If (bFound) AndAlso (linkedBtn IsNot Nothing) Then

                            ' Remote types skip the file existence check. Their Type column shows
                            ' the type with the primary IP in brackets, and Destination shows the
                            ' remote surface name. BG is shown whenever ShowOnBackgroundLayer is
                            ' set, with no audio exception here.
                            If ((linkedBtn.SRC_Type = clsMediaButton.SRCTypes.RemoteAudio) Or (linkedBtn.SRC_Type = clsMediaButton.SRCTypes.RemoteBug) Or _
                            (linkedBtn.SRC_Type = clsMediaButton.SRCTypes.RemoteClip) Or _
                           ((linkedBtn.SRC_Type = clsMediaButton.SRCTypes.RemoteAudioPlaylist) Or _
                            (linkedBtn.SRC_Type = clsMediaButton.SRCTypes.RemoteBugPlaylist) Or _
                            (linkedBtn.SRC_Type = clsMediaButton.SRCTypes.RemoteVideoPlaylist))) Then
                                'bypass path check for remote type
                                Dim fiFile As New IO.FileInfo(linkedBtn.SRC_Path)

                                Dim lvi As ListViewItem
                                ' Indices 0 to 4 fill the five columns; index 5 is never assigned.
                                Dim sStrArray(5) As String
                                Dim sShowbkg As String = "FG"
                                If linkedBtn.ShowOnBackgroundLayer Then sShowbkg = "BG"
                                sStrArray(0) = fiFile.Name.Trim
                                sStrArray(1) = linkedBtn.SRC_Type.ToString & "[" & linkedBtn.Remote_PrimaryIP.ToString & "]"
                                sStrArray(2) = linkedBtn.Remote_SurfaceName.ToString
                                sStrArray(3) = sShowbkg
                                ' The GUID goes in the fifth column, which Load hides with width
                                ' 0; removal reads it back from there.
                                sStrArray(4) = linkedBtn.ButtonGUID
                                lvi = New ListViewItem(sStrArray)
                                lvLinkedItems.Items.Add(lvi)
                            Else
                                ' Local items appear only if their file exists on disk; missing
                                ' files are left out of the list.
                                If IO.File.Exists(linkedBtn.SRC_Path) Then
                                    Dim fiFile As New IO.FileInfo(linkedBtn.SRC_Path)
                                    Dim lvi As ListViewItem
                                    Dim sStrArray(5) As String
                                    Dim sShowbkg As String = "FG"
                                    ' Audio and AudioPlaylist always display FG even when the flag
                                    ' is set; the button's flag itself is not changed.
                                    If (linkedBtn.ShowOnBackgroundLayer) And (Not (linkedBtn.SRC_Type = clsMediaButton.SRCTypes.Audio) And Not _
                                                                               (linkedBtn.SRC_Type = clsMediaButton.SRCTypes.AudioPlaylist)) Then
                                        'background is only allowed for non-audio types
                                        sShowbkg = "BG"
                                    End If
                                    sStrArray(0) = fiFile.Name.Trim
                                    sStrArray(1) = linkedBtn.SRC_Type.ToString
                                    sStrArray(2) = linkedBtn.VideoDestination.ToString
                                    sStrArray(3) = sShowbkg
                                    sStrArray(4) = linkedBtn.ButtonGUID
                                    lvi = New ListViewItem(sStrArray)
                                    lvLinkedItems.Items.Add(lvi)
                                End If
                            End If
                        End If
                    End If
                Next

                ' Fills the combo with NONE at index 0, then 0 to 9 (codes 48 to 57) and A to Z
                ' (codes 65 to 90), 37 entries in all. btnClearHotKey relies on NONE being index
                ' 0.
                cbox_HotKeyValue.Items.Clear()
                cbox_HotKeyValue.Items.Add("NONE")
                For kbChar As Integer = 48 To 57
                    cbox_HotKeyValue.Items.Add(Chr(kbChar))
                Next kbChar
                For kbChar As Integer = 65 To 90
                    cbox_HotKeyValue.Items.Add(Chr(kbChar))
                Next kbChar

                'get the current setting 

                If glob_ButtonPage.MediaButtons(iParentButtonIndex).HotKeyChar = "" Then
                    ' Written back to the button itself, so an empty hot key becomes NONE even if
                    ' the dialog is never confirmed, and the lookup below can then select index 0.
                    glob_ButtonPage.MediaButtons(iParentButtonIndex).HotKeyChar = "NONE"
                End If

                Dim ndx As Integer = -1
                ' FindStringExact ignores case. A stored value not in the list leaves no
                ' selection, and then OK leaves the hot key unchanged.
                ndx = cbox_HotKeyValue.FindStringExact((glob_ButtonPage.MediaButtons(iParentButtonIndex).HotKeyChar).Trim.ToUpper)
                If ndx >= 0 Then
                    cbox_HotKeyValue.SelectedIndex = ndx
                End If

            Else
                ' A missing list only sets the result; the form is not closed here.
                DialogResult = DialogResult.Cancel
            End If
        Else
            DialogResult = DialogResult.Cancel
        End If
    End Sub

    Private Sub Cancel_Button_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DialogResult = DialogResult.OK
        Close()
    End Sub

    ''' <summary>
    ''' The hot key is overwritten only when the button's current value is not Nothing and an entry
    ''' is selected. Choosing NONE stores the text NONE rather than an empty string. The swatch is
    ''' overwritten only if one was picked in this session.
    ''' </summary>
    Private Sub OK_Button_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If glob_ButtonPage IsNot Nothing Then
            Dim parentBtn As clsMediaButton = glob_ButtonPage.MediaButtons(iParentButtonIndex)
            With glob_ButtonPage
                If (.MediaButtons IsNot Nothing) Then
                    If (parentBtn.HotKeyChar IsNot Nothing) AndAlso (cbox_HotKeyValue.SelectedIndex >= 0) Then
                        parentBtn.HotKeyChar = cbox_HotKeyValue.Items(cbox_HotKeyValue.SelectedIndex).ToString.ToUpper.Trim
                    End If
                    If (iSelectedColorSwatch >= 0) Then
                        parentBtn.UserSelectedColorSwatch = iSelectedColorSwatch
                    End If
                End If
            End With
            'update the button availability
            glob_ButtonAvailable(parentBtn, True)
        End If
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    Private Sub diaLinkedProperties_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        lvLinkedItems.View = View.Details

        ' Columns take 35, 35, 20 and 10 percent of the list's width at load. For example, a width
        ' of 400 gives 140, 140, 80 and 40.
        Dim iMaxWidth As Integer = lvLinkedItems.Width
        Dim iWidth As Integer = 0
        lvLinkedItems.Columns.Add("FileName")
        iWidth = CInt(iMaxWidth * 0.35)
        lvLinkedItems.Columns(0).Width = iWidth

        lvLinkedItems.Columns.Add("Type")
        iWidth = CInt(iMaxWidth * 0.35)
        lvLinkedItems.Columns(1).Width = iWidth

        lvLinkedItems.Columns.Add("Destination")
        iWidth = CInt(iMaxWidth * 0.2)
        lvLinkedItems.Columns(2).Width = iWidth

        lvLinkedItems.Columns.Add("Layer")
        iWidth = CInt(iMaxWidth * 0.1)
        lvLinkedItems.Columns(3).Width = iWidth

        lvLinkedItems.Columns.Add("GUID")
        lvLinkedItems.Columns(4).Width = 0
    End Sub

    Private Sub lvLinkedItems_SelectedIndexChanged(ByVal sender As System.Object, e As System.EventArgs) Handles lvLinkedItems.SelectedIndexChanged
        ' The remove button is visible only while at least one row is selected.
        If lvLinkedItems.SelectedItems.Count > 0 Then btnRemoveSelected.Visible = True Else btnRemoveSelected.Visible = False
    End Sub

    ''' <summary>
    ''' After a Yes confirmation, each selected row's GUID is removed from the parent's
    ''' LinkedGUIDList and the list is redrawn.
    ''' </summary>
    Private Sub btnRemoveSelected_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveSelected.Click
        Dim selectedItems As ListView.SelectedListViewItemCollection = lvLinkedItems.SelectedItems
        If selectedItems.Count > 0 Then
            Dim yesno As MsgBoxResult = MsgBox("Are you sure?", MsgBoxStyle.YesNo, "Remove Linked Item?")
            If yesno = MsgBoxResult.No Or yesno = MsgBoxResult.Cancel Then
                Exit Sub
            End If

            For Each sItem As ListViewItem In selectedItems
                ' At least five subitems are needed so that index 4, the GUID, exists.
                If (sItem IsNot Nothing) AndAlso (sItem.SubItems IsNot Nothing) AndAlso (sItem.SubItems.Count >= 5) AndAlso (sItem.SubItems(4) IsNot Nothing) Then
                    Dim sGUID As String = sItem.SubItems(4).Text
                    If sGUID.Trim <> "" AndAlso glob_ButtonPage IsNot Nothing AndAlso glob_ButtonPage.MediaButtons IsNot Nothing AndAlso glob_ButtonPage.MediaButtons(iParentButtonIndex).LinkedGUIDList IsNot Nothing Then
                        glob_ButtonPage.MediaButtons(iParentButtonIndex).LinkedGUIDList.Remove(sGUID.Trim)
                        DrawListView()
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Selects NONE and at once sets the button's hot key to an empty string, without waiting for
    ''' OK; the next DrawListView turns that into NONE.
    ''' </summary>
    Private Sub btnClearHotKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearHotKey.Click
        cbox_HotKeyValue.SelectedIndex = 0
        If (glob_ButtonPage IsNot Nothing) AndAlso (glob_ButtonPage.MediaButtons IsNot Nothing) Then
            If (glob_ButtonPage.MediaButtons(iParentButtonIndex).HotKeyChar IsNot Nothing) Then
                glob_ButtonPage.MediaButtons(iParentButtonIndex).HotKeyChar = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the swatch picker modally. On OK with a non-negative index and a palette present, the
    ''' label previews the colour and the index is kept for OK to commit.
    ''' </summary>
    Private Sub lblUserSelectedColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblUserSelectedColor.Click
        Using colorSwatches As New diaColorSwatches
            Dim result As DialogResult = colorSwatches.ShowDialog(Me)
            If (result = DialogResult.OK) Then
                If colorSwatches.SelectedColorIndex >= 0 AndAlso (Not (glob_ProgramSettings.iColorSwatches Is Nothing)) Then
                    'bkg clicked so set the ID color
                    If (glob_ProgramSettings.iColorSwatches.Length > colorSwatches.SelectedColorIndex) Then
                        lblUserSelectedColor.BackColor = Color.FromArgb(glob_ProgramSettings.iColorSwatches(colorSwatches.SelectedColorIndex))
                    End If

                    ' Kept even when the index is past the end of the palette, in which case the
                    ' label keeps its previous colour.
                    iSelectedColorSwatch = colorSwatches.SelectedColorIndex
                End If
            End If
            colorSwatches.Close()
            colorSwatches.Dispose()
        End Using
    End Sub

    Private Sub diaLinkedProperties_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown

    End Sub
End Class
