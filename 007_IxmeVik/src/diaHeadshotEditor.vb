' A dialog that lets the user link, preview and unlink a headshot image for each name in a roster
' list. Initialize_LoadHeads must run first: it stores the name list and the roster object, fills
' the list box and records whether the home or visitor folder is used. Selecting a name finds the
' player entry with the same trimmed, case-insensitive name and previews its image. Choosing a new
' image copies it into a headshots folder under MediaDir and writes that path into CurrentRoster,
' adding an entry when no name matches. Edits go into CurrentRoster as they happen, and neither OK
' nor Cancel restores earlier values.
Imports System
Imports System.Collections.Generic
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports System.Linq



Public Class diaHeadshotEditor
    ''' <summary>
    ''' Roster whose _players array is searched and updated in place; it is assigned only in
    ''' Initialize_LoadHeads.
    ''' </summary>
    Public CurrentRoster As clsStatCrewRoster
    ''' <summary>
    ''' Picks the home or visitor headshot subfolder for copied images; it stays False if
    ''' initialization exits early.
    ''' </summary>
    Private CurrentTeamIsHOME As Boolean
    ''' <summary>
    ''' Unfiltered name list that FindMyString filters; it is the caller's list object, not a copy.
    ''' </summary>
    Private lFullRoster As New List(Of String)

    Private Sub OK_Button_Click_1(sender As System.Object, e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click_1(sender As System.Object, e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Function Initialize_LoadHeads(ByRef clsPassCurrentHeads As clsStatCrewRoster, LoadHome As Boolean, RosterNames As List(Of String)) As Boolean
        ' Stored before the null check, so the filter box still works from these names even when
        ' no roster was passed.
        lFullRoster = RosterNames
        Dim returnValue As Boolean
        ' Exiting here leaves the list box unfilled and CurrentTeamIsHOME at its previous value.
        If clsPassCurrentHeads Is Nothing Then Exit Function

        CurrentRoster = clsPassCurrentHeads
        ' BeginUpdate/EndUpdate make the list box redraw once after all names are added, not once
        ' per name.
        Me.lstRoster.BeginUpdate()
        Me.lstRoster.Items.Clear()
        Me.pbxHeadshotPreview.BackgroundImage = Nothing

        Dim strFullName As String = ""
        For Each strFullName In RosterNames
            ' Empty or Nothing names are skipped here; the filter in FindMyString skips Nothing too.
            If Not String.IsNullOrEmpty(strFullName) Then
                Me.lstRoster.Items.Add(strFullName)
            End If
        Next

        Me.lstRoster.EndUpdate()
        CurrentTeamIsHOME = LoadHome

    End Function

    Private Sub lstRoster_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lstRoster.SelectedIndexChanged
        Dim strImageFileName As String = ""
        ' The old image is detached from the picture box before it is disposed, so the box never
        ' paints a disposed image.
        Dim oldPreview As System.Drawing.Image = Me.pbxHeadshotPreview.BackgroundImage
        Me.pbxHeadshotPreview.BackgroundImage = Nothing
        If Not oldPreview Is Nothing Then oldPreview.Dispose()

        If Me.lstRoster.SelectedIndex > -1 Then
            Me.btnChangeHeadshotImage.Enabled = True
            If Me.lstRoster.Items(Me.lstRoster.SelectedIndex).ToString <> "" Then
                If SearchRosterForThisName(Me.lstRoster.Items(Me.lstRoster.SelectedIndex).ToString, strImageFileName) Then
                    ' In VB, comparing a string to Nothing with = also matches "", so an empty
                    ' path hides the remove button; a path of only spaces leaves its visibility
                    ' unchanged.
                    If strImageFileName = Nothing Then
                        Me.btnRemoveLink.Visible = False
                    Else
                        If strImageFileName.Trim <> "" Then
                            Me.btnRemoveLink.Visible = True
                        End If
                    End If
                    ' File.Exists is False for an empty or missing path, so such entries show no
                    ' preview.
                    If IO.File.Exists(strImageFileName) Then
                        Dim HeadshotBMP As System.Drawing.Bitmap = Nothing
                        Dim HasError As Boolean = False
                        'Load Image from File
                        Try
                            HeadshotBMP = New System.Drawing.Bitmap(strImageFileName)
                        Catch ex As Exception
                            HasError = True
                        End Try

                        ' A file that cannot be decoded leaves the preview blank without logging.
                        If HasError Then Exit Sub
                        'Load into PictureBox
                        If Not HeadshotBMP Is Nothing Then
                            Try
                                ' The picture box gets a clone so the loaded bitmap can be
                                ' disposed right after.
                                Me.pbxHeadshotPreview.BackgroundImage = HeadshotBMP.Clone
                            Catch ex As Exception
                                Dim strLogmessage As String = ""
                                If ex.Message IsNot Nothing Then strLogmessage = ex.Message
                                LOG.AddMSG("diaHeadShotEditor->lstRoster: Changed " & strLogmessage, True)
                            End Try

                            HeadshotBMP.Dispose()
                            HeadshotBMP = Nothing
                        End If
                    End If
                Else 'Didn't Find Name in Roster
                    ' A listed name with no roster entry shows no image and no remove button.
                    Me.btnRemoveLink.Visible = False
                    Me.pbxHeadshotPreview.BackgroundImage = Nothing
                End If
            End If

        Else
            Me.btnChangeHeadshotImage.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Compares trimmed, upper-cased names, so "  a b " matches "A B"; the first match wins and its
    ''' path is returned through ImagePath.
    ''' </summary>
    Private Function SearchRosterForThisName(SearchPlayerName As String, ByRef ImagePath As String) As Boolean
        If CurrentRoster Is Nothing Then Return False


        If CurrentRoster._players Is Nothing Then Return False
        Dim aPlayer As clsStatCrewRoster.Players
        For Each aPlayer In CurrentRoster._players
            If aPlayer.PlayerName.Trim.ToUpper = SearchPlayerName.Trim.ToUpper Then
                ImagePath = aPlayer.HeadshotImagePath
                Return True
            End If
        Next
        Return False

    End Function

    ''' <summary>
    ''' Returns True only when an existing entry was updated; False means either no roster or that a
    ''' new entry was appended, so False is not a failure signal.
    ''' </summary>
    Private Function UpdateRosterForThisName(SearchPlayerName As String, ImagePath As String) As Boolean
        If CurrentRoster Is Nothing Then Return False

        If CurrentRoster._players IsNot Nothing Then
            Dim aPlayer As clsStatCrewRoster.Players
            For Each aPlayer In CurrentRoster._players
                If aPlayer.PlayerName.Trim.ToUpper = SearchPlayerName.Trim.ToUpper Then
                    aPlayer.HeadshotImagePath = ImagePath
                    Return True
                End If
            Next

            'add new entry if Name was not found
            ReDim Preserve CurrentRoster._players(CurrentRoster._players.Length)
            ' ReDim Preserve to the old Length grows the array by one: with entries 0..2, ReDim(3)
            ' gives indexes 0..3 and the new player goes at index 3.
            CurrentRoster._players(CurrentRoster._players.Length - 1) = New clsStatCrewRoster.Players
            CurrentRoster._players(CurrentRoster._players.Length - 1).PlayerName = SearchPlayerName
            CurrentRoster._players(CurrentRoster._players.Length - 1).HeadshotImagePath = ImagePath
        Else 'first entry
            ' ReDim(0) creates a one-element array for the first player.
            ReDim CurrentRoster._players(0)
            CurrentRoster._players(0) = New clsStatCrewRoster.Players
            CurrentRoster._players(0).PlayerName = SearchPlayerName
            CurrentRoster._players(0).HeadshotImagePath = ImagePath

        End If
        Return False
    End Function

    Private Sub btnChangeHeadshotImage_Click(sender As System.Object, e As System.EventArgs) Handles btnChangeHeadshotImage.Click
        Dim strImageQualifiedName As String = ""
        Dim strKeyName As String = ""
        ' Without a selection there is no name to key the new image to.
        If Me.lstRoster.SelectedIndex < 0 Then Exit Sub

        strKeyName = Me.lstRoster.Items(Me.lstRoster.SelectedIndex).ToString

        Me.diaOpenFile.AutoUpgradeEnabled = False
        Me.diaOpenFile.ShowHelp = True
        Me.diaOpenFile.Multiselect = False
        Me.diaOpenFile.InitialDirectory = "C:\"
        Me.diaOpenFile.Filter = "Image Files|*.bmp;*.jpg;*.png"
        Me.diaOpenFile.RestoreDirectory = True
        If Me Is Nothing Or Me.IsDisposed Then Exit Sub
        If Me.diaOpenFile.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Exit Sub

        strImageQualifiedName = Me.diaOpenFile.FileName

        If (strImageQualifiedName <> "") And File.Exists(strImageQualifiedName) = True Then

            ' Files whose names start with "._" are silently ignored.
            If Path.GetFileName(strImageQualifiedName).StartsWith("._") Then Exit Sub
        Else
            Return
        End If
        Me.pbxHeadshotPreview.BackgroundImage = Nothing
        'Copy Source File to Headshots Directory
        Dim fiFileInfo As FileInfo
        Dim strNewFilePath As String = ""
        fiFileInfo = New FileInfo(strImageQualifiedName)

        If fiFileInfo IsNot Nothing Then
            ' Builds the target folder with exactly one separator after MediaDir, so "D:\Media"
            ' and "D:\Media\" both give "D:\Media\headshots\home\" for the home team.
            If MediaDir.EndsWith("\") Then
                If CurrentTeamIsHOME = True Then
                    strNewFilePath = MediaDir & "headshots\home\"
                Else
                    strNewFilePath = MediaDir & "headshots\visitor\"
                End If
            Else
                If CurrentTeamIsHOME = True Then
                    strNewFilePath = MediaDir & "\headshots\home\"
                Else
                    strNewFilePath = MediaDir & "\headshots\visitor\"
                End If
            End If
        End If

        If IO.Directory.Exists(strNewFilePath) = False Then
            ' CreateDirectory also creates any missing parent folders such as "headshots".
            IO.Directory.CreateDirectory(strNewFilePath)
        End If

        ' The copy keeps the source file's name, so images with the same name from different
        ' folders land on the same target path.
        strNewFilePath = strNewFilePath & fiFileInfo.Name
        fiFileInfo = Nothing

        If strImageQualifiedName <> "" Then

            Dim HasError As Boolean = False
            Try
                ' A file picked from the headshot folder itself is not copied onto itself.
                If Not String.Equals(Path.GetFullPath(strImageQualifiedName), Path.GetFullPath(strNewFilePath), StringComparison.OrdinalIgnoreCase) Then
                    FileCopy(strImageQualifiedName, strNewFilePath)
                End If
            Catch ex As Exception
                HasError = True
                Dim strLogmessage As String = ""
                If ex.Message IsNot Nothing Then strLogmessage = ex.Message
                LOG.AddMSG("diaHeadShotEditor->btnChangeHeadshotImage: Copy " & strLogmessage, True)
            End Try

            ' A failed copy is logged and the roster is left unchanged.
            If HasError Then Exit Sub

            'if copy successful add filename to roster
            Dim finfo As New FileInfo(strNewFilePath)
            ' A zero-length copy is not linked to the player.
            If finfo.Length > 0 Then
                If File.Exists(strNewFilePath) Then
                    Dim HeadshotBMP As System.Drawing.Bitmap = Nothing
                    'Load Image from File
                    Try
                        HeadshotBMP = New System.Drawing.Bitmap(strNewFilePath)
                    Catch ex As Exception
                        HasError = True
                    End Try

                    ' An image that copied but cannot be decoded exits before
                    ' UpdateRosterForThisName, so the roster is not pointed at it.
                    If HasError Then Exit Sub

                    'Load into PictureBox
                    If Not HeadshotBMP Is Nothing Then
                        Try
                            Me.pbxHeadshotPreview.BackgroundImage = HeadshotBMP.Clone
                        Catch ex As Exception
                            Dim strLogmessage As String = ""
                            If ex.Message IsNot Nothing Then strLogmessage = ex.Message
                            LOG.AddMSG("diaHeadShotEditor->btnChangeHeadshotImage: Click " & strLogmessage, True)
                        End Try

                        HeadshotBMP.Dispose()
                        HeadshotBMP = Nothing
                    End If
                End If

                ' The key is the list box text, so the match follows the same trimmed,
                ' case-insensitive rule as the lookup; the return value is ignored.
                UpdateRosterForThisName(strKeyName, strNewFilePath)
            End If
            finfo = Nothing

        End If

    End Sub

    Private Sub btnRemoveLink_Click(sender As System.Object, e As System.EventArgs) Handles btnRemoveLink.Click
        Dim strKeyName As String = ""
        If Me.lstRoster.SelectedIndex < 0 Then Exit Sub

        strKeyName = Me.lstRoster.Items(Me.lstRoster.SelectedIndex).ToString

        ' Writing an empty path unlinks the image; for a name with no roster entry this appends
        ' one with an empty path.
        UpdateRosterForThisName(strKeyName, "")

        Me.pbxHeadshotPreview.BackgroundImage = Nothing
    End Sub

    ''' <summary>
    ''' Keeps names containing searchString in any case under the current culture; an empty search
    ''' keeps every non-Nothing name, including empty ones, which the selection handler then
    ''' ignores. lngRecCount is never assigned, so the function returns 0.
    ''' </summary>
    Private Function FindMyString(searchString As String) As Integer
        Dim lngRecCount As Integer
        Dim found = From it In lFullRoster
                    Where it IsNot Nothing AndAlso it.ToString.IndexOf(searchString, StringComparison.CurrentCultureIgnoreCase) >= 0

        Me.lstRoster.BeginUpdate()
        Me.lstRoster.Items.Clear()
        For Each itemView In found
            Me.lstRoster.Items.Add(itemView.ToString)
        Next
        Me.lstRoster.EndUpdate()


        Return lngRecCount

    End Function

    Private Sub txtFilterNames_TextChanged(sender As Object, e As EventArgs) Handles txtFilterNames.TextChanged
        ' Because FindMyString returns 0, any filter that leaves at least one name selects the
        ' first one. For example, a filter leaving two names gives Count 2 >= 1, index 0 is
        ' selected and its preview loads.
        Dim i As Integer = FindMyString(Me.txtFilterNames.Text)
        If i > -1 Then
            If Me.lstRoster.Items.Count >= i + 1 Then
                Me.lstRoster.SelectedIndex = i
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills the help label with naming and file-type guidance when the dialog opens.
    ''' </summary>
    Private Sub diaHeadshotEditor_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.lblHeadShotTips.Text = "Images can be saved into the Home or Visitor folders under LaunchPad Contant\HeadShots." & vbCrLf & _
                                  "Supported Naming Conventions: 'First Last.ext', 'FirstLast.ext', and 'Last_First.ext'" & vbCrLf & _
                                  "For Stats Systems where the player has an ID# shown as '[####] Name', the headshot image can be found using the Player ID anywhere in the image name." & vbCrLf & _
                                  "Supported image types: .bmp, .jpg, .png"

    End Sub
End Class
