''' <summary>
''' A dialog for linking roster players to headshot image files. Initialize_LoadHeads must run
''' first: it supplies the roster and the list of names and picks the home or visitor folder.
''' Selecting a name looks up that player's stored path in CurrentRoster and previews the file. The
''' change button copies a chosen image into a headshots folder under MediaDir and writes the new
''' path back. The remove button blanks the path, and the filter box rebuilds the list from
''' lFullRoster. Edits go into CurrentRoster as they happen; OK and Cancel only set DialogResult for
''' the caller.
''' </summary>
Public Class diaHeadshotEditor
    Public CurrentRoster As clsStatCrewRoster
    Private CurrentTeamIsHOME As Boolean

    Private Sub OK_Button_Click_1(sender As Object, e As EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click_1(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Unfiltered name source for FindMyString; Initialize_LoadHeads assigns the caller's list
    ''' itself rather than building a new one.
    ''' </summary>
    Private lFullRoster As New List(Of String)
    ''' <summary>
    ''' When the roster passed in is Nothing, only lFullRoster is replaced; the list box, preview
    ''' and CurrentTeamIsHOME keep their previous state, so the team flag stays False (visitor
    ''' folder) if never set.
    ''' </summary>
    Public Sub Initialize_LoadHeads(ByRef clsPassCurrentHeads As IxmeVik.clsStatCrewRoster, ByVal LoadHome As Boolean, ByVal RosterNames As List(Of String))
        lFullRoster = RosterNames
        If clsPassCurrentHeads Is Nothing = False Then
            CurrentRoster = clsPassCurrentHeads

            ' BeginUpdate/EndUpdate batch the additions so the list box repaints once instead of
            ' per item.
            Me.lstRoster.BeginUpdate()
            Me.lstRoster.Items.Clear()
            Me.pbxHeadshotPreview.BackgroundImage = Nothing

            Dim sNext As String = ""
            For Each sNext In RosterNames
                ' Nothing and empty names are left out of the visible list, but they stay in
                ' lFullRoster.
                If String.IsNullOrEmpty(sNext) = False Then Me.lstRoster.Items.Add(sNext)
            Next
            Me.lstRoster.EndUpdate()

            CurrentTeamIsHOME = LoadHome
        End If
    End Sub

    Private Sub lstRoster_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstRoster.SelectedIndexChanged
        Dim sImagePath As String = ""
        ' The old preview is detached before it is disposed, so the picture box never holds a
        ' disposed image.
        Dim oldPreview As Drawing.Image = Me.pbxHeadshotPreview.BackgroundImage
        Me.pbxHeadshotPreview.BackgroundImage = Nothing
        If oldPreview Is Nothing = False Then oldPreview.Dispose()

        If Me.lstRoster.SelectedIndex > -1 Then
            btnChangeHeadshotImage.Enabled = True
            ' An empty entry can still appear after filtering with empty text, because
            ' FindMyString drops only Nothing and "".IndexOf("") is 0; such an entry enables the
            ' change button but shows no preview.
            If Me.lstRoster.Items(Me.lstRoster.SelectedIndex).ToString = "" Then Exit Sub
            If SearchRosterForThisName(Me.lstRoster.Items(Me.lstRoster.SelectedIndex).ToString, sImagePath) = True Then
                ' VB string comparison treats Nothing as "", so this branch runs for any non-empty
                ' path; the remove button is shown only when the path has non-blank characters.
                If sImagePath <> Nothing Then
                    If sImagePath.Trim = "" = False Then
                        btnRemoveLink.Visible = True
                    End If
                Else
                    btnRemoveLink.Visible = False
                End If
                ' File.Exists is False for empty or missing paths, so a stale link simply leaves
                ' the preview blank.
                If IO.File.Exists(sImagePath) Then
                    Dim loadedImage As Drawing.Image = Nothing
                    Dim bFailedToLoad As Boolean = False
                    Try
                        loadedImage = SafeImageFromFile(sImagePath)
                    Catch exLoadImage As Exception
                        bFailedToLoad = True
                        loadedImage = Nothing
                    End Try
                    If bFailedToLoad = False Then
                        If loadedImage Is Nothing = False Then
                            Try
                                ' The preview gets a clone so the loaded image can be disposed
                                ' right after; a failed clone is logged and the preview stays
                                ' empty.
                                Me.pbxHeadshotPreview.BackgroundImage = loadedImage.Clone
                            Catch exChangeImage As Exception
                                Dim sTemp As String = ""
                                If exChangeImage.Message Is Nothing = False Then sTemp = exChangeImage.Message
                                LOG.AddMSG("diaHeadShotEditor->lstRoster: Changed " & sTemp, True)
                            End Try
                            loadedImage.Dispose()
                            loadedImage = Nothing
                        End If
                    End If
                End If
            Else
                ' No roster entry matches this name, so there is no link to remove.
                btnRemoveLink.Visible = False
                Me.pbxHeadshotPreview.BackgroundImage = Nothing
            End If
        Else
            btnChangeHeadshotImage.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Matching ignores case and surrounding spaces, e.g. " john smith " finds "John Smith"; the
    ''' first match wins. ImagePath is written only on a match and is left untouched when the result
    ''' is False.
    ''' </summary>
    Private Function SearchRosterForThisName(ByVal SearchPlayerName As String, ByRef ImagePath As String) As Boolean
        If CurrentRoster Is Nothing = False Then
            If CurrentRoster._players Is Nothing = False Then
                For Each nextPlayer As clsStatCrewRoster.Players In CurrentRoster._players
                    If nextPlayer.PlayerName.Trim.ToUpper = SearchPlayerName.Trim.ToUpper Then
                        ImagePath = nextPlayer.HeadshotImagePath
                        Return True
                    End If
                Next
            Else
                Return False
            End If
            Return False
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns True only when an existing player was updated. False means either a new player entry
    ''' was appended with this name and path, or there is no roster to write to.
    ''' </summary>
    Private Function UpdateRosterForThisName(ByVal SearchPlayerName As String, ByVal ImagePath As String) As Boolean
        If CurrentRoster Is Nothing = False Then
            If CurrentRoster._players Is Nothing = False Then
                For Each nextPlayer As clsStatCrewRoster.Players In CurrentRoster._players
                    If nextPlayer.PlayerName.Trim.ToUpper = SearchPlayerName.Trim.ToUpper Then
                        nextPlayer.HeadshotImagePath = ImagePath
                        Return True
                    End If
                Next
                ' Grows the array by one: with Length 3, ReDim to upper bound 3 gives four slots,
                ' and the new player goes in slot 3.
                ReDim Preserve CurrentRoster._players(CurrentRoster._players.Length)
                CurrentRoster._players(CurrentRoster._players.Length - 1) = New clsStatCrewRoster.Players
                CurrentRoster._players(CurrentRoster._players.Length - 1).PlayerName = SearchPlayerName
                CurrentRoster._players(CurrentRoster._players.Length - 1).HeadshotImagePath = ImagePath
            Else
                ' With no players array yet, a one-element array is created to hold this player.
                ReDim CurrentRoster._players(0)
                CurrentRoster._players(0) = New clsStatCrewRoster.Players
                CurrentRoster._players(0).PlayerName = SearchPlayerName
                CurrentRoster._players(0).HeadshotImagePath = ImagePath
            End If
            Return False
        Else
            Return False
        End If
    End Function

    Private Sub btnChangeHeadshotImage_Click(sender As Object, e As EventArgs) Handles btnChangeHeadshotImage.Click
        ' Copies the chosen image into the team's headshots folder, previews the copy, then
        ' records the copied path, not the original, for the selected name.
        If Me.lstRoster.SelectedIndex >= 0 Then
            Dim sSelectedName As String = ""
            sSelectedName = Me.lstRoster.Items(Me.lstRoster.SelectedIndex).ToString
            diaOpenFile.AutoUpgradeEnabled = False
            diaOpenFile.ShowHelp = True
            diaOpenFile.Multiselect = False
            diaOpenFile.InitialDirectory = "C:\"
            diaOpenFile.Filter = "Image Files|*.bmp;*.jpg;*.png"
            diaOpenFile.RestoreDirectory = True
            If Me Is Nothing = False And Me.IsDisposed = False Then
                If diaOpenFile.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then Exit Sub
                Dim sSelectedImage As String = ""
                sSelectedImage = diaOpenFile.FileName
                ' The path must be non-empty and exist, and files whose name begins with "._" are
                ' ignored.
                If sSelectedImage <> "" And IO.File.Exists(sSelectedImage) And IO.Path.GetFileName(sSelectedImage).StartsWith("._") = False Then
                    Me.pbxHeadshotPreview.BackgroundImage = Nothing
                    Dim sDestFolder As String = ""

                    Dim fiImage As New IO.FileInfo(sSelectedImage)
                    If fiImage Is Nothing = False Then
                        ' Both branches produce the same layout whether or not MediaDir ends in a
                        ' backslash, e.g. "D:\Media" and "D:\Media\" both give
                        ' "D:\Media\headshots\home\" for the home team.
                        If MediaDir.EndsWith("\") = True Then
                            If CurrentTeamIsHOME = True Then
                                sDestFolder = MediaDir & "headshots\home\"
                            Else
                                sDestFolder = MediaDir & "headshots\visitor\"
                            End If
                        Else
                            If CurrentTeamIsHOME = True Then
                                sDestFolder = MediaDir & "\headshots\home\"
                            Else
                                sDestFolder = MediaDir & "\headshots\visitor\"
                            End If
                        End If
                    End If
                    ' CreateDirectory also creates any missing parent folders, such as headshots
                    ' itself.
                    If IO.Directory.Exists(sDestFolder) = False Then
                        IO.Directory.CreateDirectory(sDestFolder)
                    End If
                    ' The copy keeps the source file name, so the stored path is the destination
                    ' folder plus that name.
                    sDestFolder = sDestFolder & fiImage.Name
                    fiImage = Nothing
                    If sSelectedImage = "" = False Then
                        Dim bFailed As Boolean = False
                        ' Skips the copy when the user picked a file already at the destination;
                        ' the comparison is exact and case-sensitive.
                        If sSelectedImage.Equals(sDestFolder) = False Then
                            Try
                                FileCopy(sSelectedImage, sDestFolder)
                            Catch ex As Exception
                                bFailed = True
                                Dim sTemp As String = ""
                                If ex.Message Is Nothing = False Then sTemp = ex.Message
                                LOG.AddMSG("diaHeadShotEditor->btnChangeHeadshotImage: Copy " & sTemp, True)
                            End Try
                            ' A failed copy leaves the roster unchanged.
                            If bFailed = True Then
                                Exit Sub
                            End If
                        End If
                        Dim fiDestImage As New IO.FileInfo(sDestFolder)
                        ' A zero-length destination file is neither previewed nor linked.
                        If fiDestImage.Length > 0 Then
                            If IO.File.Exists(sDestFolder) Then
                                Dim loadedImage As Drawing.Image = Nothing
                                Try
                                    loadedImage = SafeImageFromFile(sDestFolder)
                                Catch exLoadImage As Exception
                                    loadedImage = Nothing
                                    bFailed = True
                                End Try
                                ' An image that fails to load is not linked, even though the copy
                                ' stays on disk.
                                If bFailed = True Then
                                    Exit Sub
                                End If
                                If loadedImage Is Nothing = False Then
                                    Try
                                        Me.pbxHeadshotPreview.BackgroundImage = loadedImage.Clone
                                    Catch exChangeImage As Exception
                                        Dim sTemp As String = ""
                                        If exChangeImage.Message Is Nothing = False Then sTemp = exChangeImage.Message
                                        LOG.AddMSG("diaHeadShotEditor->btnChangeHeadshotImage: Click " & sTemp, True)
                                    End Try
                                    loadedImage.Dispose()
                                    loadedImage = Nothing
                                End If
                            End If
                            ' The link is recorded once the file loaded, even if setting the
                            ' preview failed; an unknown name gets a new roster entry.
                            Call UpdateRosterForThisName(sSelectedName, sDestFolder)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub btnRemoveLink_Click(sender As Object, e As EventArgs) Handles btnRemoveLink.Click
        If Me.lstRoster.SelectedIndex >= 0 Then
            Dim sSelectedName As String = ""
            sSelectedName = Me.lstRoster.Items(Me.lstRoster.SelectedIndex).ToString
            ' Unlinks by storing an empty path. For a name with no roster entry this appends one
            ' with an empty path.
            Call UpdateRosterForThisName(sSelectedName, "")
            Me.pbxHeadshotPreview.BackgroundImage = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the visible list from lFullRoster with a case-insensitive substring match in the
    ''' current culture, e.g. "mit" keeps "John Smith". Returns 0 when anything matched, otherwise
    ''' -1. The query is deferred and runs in the loop below.
    ''' </summary>
    Private Function FindMyString(ByVal searchString As String) As Integer
        Dim temp = (From it As String In lFullRoster
               Where it Is Nothing = False AndAlso it.ToString.IndexOf(searchString, StringComparison.CurrentCultureIgnoreCase) >= 0)

        Me.lstRoster.BeginUpdate()

        Me.lstRoster.Items.Clear()
        For Each t In temp
            Me.lstRoster.Items.Add(t.ToString)
        Next
        Me.lstRoster.EndUpdate()
        If Me.lstRoster.Items.Count > 0 Then Return 0
        Return -1
    End Function

    Private Sub txtFilterNames_TextChanged(sender As Object, e As EventArgs) Handles txtFilterNames.TextChanged
        ' Selecting index 0 raises SelectedIndexChanged, so the first match is previewed and the
        ' change button enabled.
        Dim iSearchIndex As Integer = FindMyString(Me.txtFilterNames.Text)
        If iSearchIndex > -1 Then
            If Me.lstRoster.Items.Count >= iSearchIndex + 1 Then
                Me.lstRoster.SelectedIndex = iSearchIndex
            End If
        End If
    End Sub

    Private Sub diaHeadshotEditor_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Chr(13) & Chr(10) put each tip on its own line in the label.
        lblHeadShotTips.Text = "Images can be saved into the Home or Visitor folders under LaunchpadContent\HeadShots." & Chr(13) & Chr(10) &
            "Supported Naming Conventions: 'First Last.ext', 'FirstLast.ext', and 'Last_First.ext'" & Chr(13) & Chr(10) &
            "For Stats Systems where the player has an ID# shown as '[####] Name', the headshot image can be found using the Player ID anywhere in the image name." & Chr(13) & Chr(10) &
            "Supported image types: .bmp, .jpg, .png"
    End Sub
End Class
