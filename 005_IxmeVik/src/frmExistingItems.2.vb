' Lets the user browse media files already in MediaDir as a paged, letter-filtered grid of
' thumbnails, pick one, and then either turn it into a media button or delete it. InitializeForm
' records the target button and media type. A Populate routine then fills MasterFileList from disk
' and calls Draw_Thumbs, which passes the list through FilterFileList and adds one picture box for
' each file on the current page that has a thumbnail. Clicking a thumbnail stores its source path
' in sSelectedButton_SourceMediaPath, and btnDone_Click and btnDelete_Click act on that path.
' Zoom, paging, letter selection and deletion all dispose the shown thumbnails and redraw; zoom
' and delete also reload the list from disk.
Imports System.IO
Public Class frmExistingItems

    ''' <summary>
    ''' Button index where the search for a free media button starts in btnDone_Click; after a
    ''' successful search it holds the index that was found.
    ''' </summary>
    Private myTargetBtn As Integer
    Private myEditMode As Boolean
    ''' <summary>
    ''' Full source path of the thumbnail last clicked; empty until IMG_Click runs, and reset to
    ''' empty after a successful delete.
    ''' </summary>
    Private sSelectedButton_SourceMediaPath As String = ""
    ''' <summary>
    ''' Full paths of every matching media file found in MediaDir, sorted; the Populate routines
    ''' append to it, so callers clear it before reloading.
    ''' </summary>
    Private MasterFileList As New List(Of String)
    ''' <summary>
    ''' Zero-based page shown by Draw_Thumbs; together with iThumbsPerPage it selects which slice of
    ''' the filtered list is drawn.
    ''' </summary>
    Private iPageNumber As Integer = 0
    Private iThumbsPerPage As Integer = 60
    ''' <summary>
    ''' Media kind chosen in InitializeForm; it decides which Populate routine runs on every reload
    ''' and which branch btnDone_Click takes.
    ''' </summary>
    Private myType As SRCTypes
    ''' <summary>
    ''' Must be called before the form is used, because it sets the type and target that every later
    ''' handler reads. Audio and Template load nothing, so the panel stays empty for those types.
    ''' </summary>
    Public Sub InitializeForm(ByVal BtnRecvdTheDrop As Integer, ByVal MediaType As SRCTypes)
        myType = MediaType
        myTargetBtn = BtnRecvdTheDrop
        Select Case myType
            Case SRCTypes.Video
                Populate_Videos()
            Case SRCTypes.Image
                Populate_Pics()
            Case SRCTypes.Audio
            Case SRCTypes.Template
        End Select
    End Sub
    ''' <summary>
    ''' Collects the files for each video extension with a separate top-level GetFiles call. If one
    ''' call throws, only that extension is skipped. The results are merged into MasterFileList,
    ''' sorted, and drawn. Nothing happens if MediaDir does not exist.
    ''' </summary>
    Private Sub Populate_Videos()
        If Directory.Exists(MediaDir) Then
            Dim sList_mpg(), sList_avi(), sList_wmv(), sList_mov(), sList_mp4(), sList_mkv() As String
            Dim sMediaFile As String
            sList_mpg = Nothing : sList_avi = Nothing : sList_wmv = Nothing : sList_mov = Nothing
            sList_mp4 = Nothing : sList_mkv = Nothing
            Try
                sList_mpg = Directory.GetFiles(MediaDir, "*.mpg", SearchOption.TopDirectoryOnly)
            Catch ex As Exception
                sList_mpg = Nothing
            End Try
            Try
                sList_avi = Directory.GetFiles(MediaDir, "*.avi", SearchOption.TopDirectoryOnly)
            Catch ex As Exception
                sList_avi = Nothing
            End Try
            Try
                sList_wmv = Directory.GetFiles(MediaDir, "*.wmv", SearchOption.TopDirectoryOnly)
            Catch ex As Exception
                sList_wmv = Nothing
            End Try
            Try
                sList_mov = Directory.GetFiles(MediaDir, "*.mov", SearchOption.TopDirectoryOnly)
            Catch ex As Exception
                sList_mov = Nothing
            End Try
            Try
                sList_mp4 = Directory.GetFiles(MediaDir, "*.mp4", SearchOption.TopDirectoryOnly)
            Catch ex As Exception
                sList_mp4 = Nothing
            End Try
            Try
                sList_mkv = Directory.GetFiles(MediaDir, "*.mkv", SearchOption.TopDirectoryOnly)
            Catch ex As Exception
                sList_mkv = Nothing
            End Try

            ' Each extension's results are appended in turn; the final Sort puts them in one name
            ' order, so the extension order here does not affect what is shown.
            sMediaFile = String.Empty

            If Not (sList_mpg Is Nothing) Then
                For Each sMediaFile In sList_mpg
                    If Not (sMediaFile Is Nothing) Then
                        MasterFileList.Add(sMediaFile)
                    End If
                Next
            End If
            If Not (sList_avi Is Nothing) Then
                For Each sMediaFile In sList_avi
                    If Not (sMediaFile Is Nothing) Then
                        MasterFileList.Add(sMediaFile)
                    End If
                Next
            End If
            If Not (sList_wmv Is Nothing) Then
                For Each sMediaFile In sList_wmv
                    If Not (sMediaFile Is Nothing) Then
                        MasterFileList.Add(sMediaFile)
                    End If
                Next
            End If
            If Not (sList_mov Is Nothing) Then
                For Each sMediaFile In sList_mov
                    If Not (sMediaFile Is Nothing) Then
                        MasterFileList.Add(sMediaFile)
                    End If
                Next
            End If
            If Not (sList_mp4 Is Nothing) Then
                For Each sMediaFile In sList_mp4
                    If Not (sMediaFile Is Nothing) Then
                        MasterFileList.Add(sMediaFile)
                    End If
                Next
            End If
            If Not (sList_mkv Is Nothing) Then
                For Each sMediaFile In sList_mkv
                    If Not (sMediaFile Is Nothing) Then
                        MasterFileList.Add(sMediaFile)
                    End If
                Next
            End If

            ' Sorts by full path with the default string comparer; because every path shares
            ' MediaDir, this amounts to ordering by file name.
            Try
                MasterFileList.Sort()
            Catch ex As Exception
            End Try
            sList_mpg = Nothing : sList_avi = Nothing : sList_wmv = Nothing : sList_mov = Nothing : sList_mp4 = Nothing
            ' Draws page iPageNumber of the freshly loaded list; the page is not reset here, so a
            ' reload keeps the current page.
            Draw_Thumbs()
        End If
    End Sub
    ''' <summary>
    ''' Same flow as Populate_Videos, applied to jpg, bmp and png files.
    ''' </summary>
    Private Sub Populate_Pics()


        If Directory.Exists(MediaDir) Then
            Dim sList_jpg(), sList_bmp(), sList_png() As String
            Dim sMediaFile As String
            sList_jpg = Nothing : sList_bmp = Nothing : sList_png = Nothing
            Try
                sList_jpg = Directory.GetFiles(MediaDir, "*.jpg", SearchOption.TopDirectoryOnly)
            Catch ex As Exception
                sList_jpg = Nothing
            End Try
            Try
                sList_bmp = Directory.GetFiles(MediaDir, "*.bmp", SearchOption.TopDirectoryOnly)
            Catch ex As Exception
                sList_bmp = Nothing
            End Try
            Try
                sList_png = Directory.GetFiles(MediaDir, "*.png", SearchOption.TopDirectoryOnly)
            Catch ex As Exception
                sList_png = Nothing
            End Try
            sMediaFile = String.Empty


            If Not (sList_jpg Is Nothing) Then
                For Each sMediaFile In sList_jpg
                    If Not (sMediaFile Is Nothing) Then
                        MasterFileList.Add(sMediaFile)
                    End If
                Next
            End If
            If Not (sList_bmp Is Nothing) Then
                For Each sMediaFile In sList_bmp
                    If Not (sMediaFile Is Nothing) Then
                        MasterFileList.Add(sMediaFile)
                    End If
                Next
            End If
            If Not (sList_png Is Nothing) Then
                For Each sMediaFile In sList_png
                    If Not (sMediaFile Is Nothing) Then
                        MasterFileList.Add(sMediaFile)
                    End If
                Next
            End If
            Try
                MasterFileList.Sort()
            Catch ex As Exception
            End Try
            sList_bmp = Nothing : sList_jpg = Nothing
            Draw_Thumbs()
        End If
    End Sub


    ''' <summary>
    ''' Returns through NewList the subset of MasterFileList that matches the letter selected in
    ''' lstAlphabet. With no selection, NewList becomes MasterFileList itself, not a copy. With a
    ''' selection, a file is kept only if its name has a dot and a non-empty part before the last
    ''' dot, so "clip" and ".hidden" are dropped even under "-".
    ''' </summary>
    Private Sub FilterFileList(ByRef NewList As List(Of String))
        'set Newlist If lstAlphabet item
        If lstAlphabet.SelectedIndex >= 0 Then
            
            Dim tList As New List(Of String)
            Dim sFile As String = ""
            For Each sFile In MasterFileList
                Dim FI As FileInfo = Nothing
                Try
                    FI = New FileInfo(sFile)
                Catch ex As Exception
                    FI = Nothing
                End Try
                If Not FI Is Nothing Then
                    Dim idx As Integer = -1
                    Try
                        idx = FI.Name.LastIndexOf(".")
                    Catch ex As Exception
                        idx = -1
                    End Try
                    If idx >= 0 Then
                        Dim tname As String = String.Empty

                        Try
                            tname = FI.Name.Substring(0, idx)
                        Catch ex As Exception
                            tname = String.Empty
                        End Try
                        ' The test uses the base name without its extension; "Beach.mp4" gives
                        ' "Beach", which matches when "B" is selected because both sides are
                        ' uppercased.
                        If tname <> "" And tname.Length > 0 Then
                            'conditions: sel.item="-" return all, sel.item="#" return non-letter, sel.item="A" return tname.StartsWith(A)

                            If lstAlphabet.SelectedItem.ToString.ToUpper = "#" Then
                                ' The first character's code decides "#" membership. The three
                                ' ranges cover space, digits and punctuation (32-64), the symbols
                                ' between the upper and lower case letters (91-96) and those after
                                ' them (123-126). For example, "7up.avi" gives '7' = 55 and is
                                ' kept.
                                Dim i As Integer = Asc(CChar(tname.Substring(0, 1)))

                                If (i >= 32 And i <= 64) Or (i >= 91 And i <= 96) Or (i >= 123 And i <= 126) Then
                                    tList.Add(sFile)
                                End If
                            ElseIf lstAlphabet.SelectedItem.ToString.ToUpper = "-" Then
                                'return all
                                tList.Add(sFile)
                            ElseIf tname.ToUpper.StartsWith(lstAlphabet.SelectedItem.ToString.ToUpper) Then
                                tList.Add(sFile)
                            End If
                        End If

                    End If
                End If
            Next
            ' The filtered list replaces the caller's list; Exit Sub stops the unfiltered
            ' assignment below from overwriting it.
            NewList = tList
            Exit Sub
        End If
        NewList = MasterFileList
    End Sub

    ''' <summary>
    ''' Renders one page of the filtered list into flpExisting. The page covers indices
    ''' iPageNumber*iThumbsPerPage through that value plus iThumbsPerPage-1; for page 2 with 60 per
    ''' page, that is 120 to 179. Indices past the end of the list add nothing, so a page beyond the
    ''' list leaves the panel empty. The caller must clear the old controls first, because this only
    ''' adds.
    ''' </summary>
    Private Sub Draw_Thumbs()
        Dim i As Integer
        Dim tList As New List(Of String)
        FilterFileList(tList)
        If tList.Count <= 0 Then Exit Sub

        Dim StartIdx As Integer = iPageNumber * iThumbsPerPage
        For i = StartIdx To iPageNumber * iThumbsPerPage + (iThumbsPerPage - 1)
            Dim FI As FileInfo
            If tList.Count >= i + 1 Then
                If tList(i) Is Nothing Then
                    Exit For
                Else
                    FI = Nothing
                    Try
                        FI = New FileInfo(tList(i))
                    Catch ex As Exception
                        FI = Nothing
                    End Try
                    If Not FI Is Nothing Then
                        ' The base name (file name up to the last dot) is the key used to find the
                        ' thumbnail in MediaDir's Thumbs folder.
                        Dim idx As Integer = FI.Name.LastIndexOf(".")
                        Try
                            idx = FI.Name.LastIndexOf(".")
                        Catch ex As Exception
                            idx = -1
                        End Try
                        If idx >= 0 Then
                            Dim tname As String = String.Empty
                            Try
                                tname = FI.Name.Substring(0, idx)
                            Catch ex As Exception
                                tname = String.Empty
                            End Try
                            FI = Nothing

                            If Not String.IsNullOrEmpty(tname) Then
                                ' The path is built by plain concatenation, so MediaDir has to end
                                ' with a path separator. A .bmp thumbnail is preferred over a
                                ' .jpg, and a file with neither gets no picture box at all.
                                If File.Exists(MediaDir & "Thumbs\" & tname & ".bmp") Then
                                    Dim extItm As New clsExtItmPicBox

                                    ' Name and Tag carry the index in the filtered list, not in
                                    ' MasterFileList, so they change when the filter or page
                                    ' changes.
                                    extItm.Name = "PBx" & i.ToString
                                    extItm.Tag = i.ToString
                                    ' Size is the 90x75 default times ThumbZoom, so zoom 2 gives
                                    ' 180x150 boxes.
                                    extItm.Width = DefaultThumbSize.Width * ThumbZoom
                                    extItm.Height = DefaultThumbSize.Height * ThumbZoom
                                    extItm.BackgroundImageLayout = ImageLayout.Stretch
                                    extItm._BorderColor = Color.Transparent
                                    extItm._ThumbNailPath = MediaDir & "Thumbs\" & tname & ".bmp"
                                    extItm._SRCFileName = tname
                                    ' The picture box keeps the full source path; IMG_Click copies
                                    ' it into sSelectedButton_SourceMediaPath.
                                    extItm._SRCFilePath = tList(i)
                                    flpExisting.Controls.Add(extItm)
                                    AddHandler extItm.Click, AddressOf IMG_Click

                                ElseIf File.Exists(MediaDir & "Thumbs\" & tname & ".jpg") Then
                                    Dim extItm As New clsExtItmPicBox

                                    extItm.Name = "PBx" & i.ToString
                                    extItm.Tag = i.ToString
                                    extItm.Width = DefaultThumbSize.Width * ThumbZoom
                                    extItm.Height = DefaultThumbSize.Height * ThumbZoom
                                    extItm.BackgroundImageLayout = ImageLayout.Stretch
                                    extItm._BorderColor = Color.Transparent
                                    extItm._ThumbNailPath = MediaDir & "Thumbs\" & tname & ".jpg"
                                    extItm._SRCFileName = tname
                                    extItm._SRCFilePath = tList(i)
                                    flpExisting.Controls.Add(extItm)
                                    AddHandler extItm.Click, AddressOf IMG_Click

                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
        flpExisting.Update()
    End Sub
    ''' <summary>
    ''' Marks the clicked thumbnail as the selection. It resets every box in the panel to a
    ''' transparent border, gives the clicked one a light yellow border, and records its source
    ''' path. Finally it shows the Cancel, Done and Delete buttons, which only make sense once
    ''' something is selected.
    ''' </summary>
    Private Sub IMG_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim tType As Type = sender.GetType
        If Not tType Is Nothing Then
            ' The type is matched by name, so only clicks from clsExtItmPicBox instances change
            ' the selection; other senders still reveal the buttons.
            If tType.Name = "clsExtItmPicBox" Then


                'clear out other picitm highlitng
                Dim clsXtraPB As clsExtItmPicBox
                Dim ctrl As System.Windows.Forms.Control
                For Each ctrl In flpExisting.Controls
                    'is child a picturebox class
                    clsXtraPB = ctrl
                    clsXtraPB._BorderColor = Color.Transparent
                Next

                clsXtraPB = sender
                Try
                    sSelectedButton_SourceMediaPath = clsXtraPB._SRCFilePath
                    clsXtraPB._BorderColor = Color.LightYellow
                Catch ex As Exception
                    LOG.AddMSG("frmExistingItems:IMG_Click " & ex.Message, False)
                End Try
            End If
            ' Refresh repaints the panel so the new border colours show at once.
            flpExisting.Refresh()
            'decide what to dp witht eh btns
            btnCancel.Visible = True
            btnDone.Visible = True
            btnDelete.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Scans MediaButtons from iTargetBtn up to the last index and returns the first index whose
    ''' SRC_Type is None, or -1 if there is none. For example, with a target of 3 and buttons 3 and
    ''' 4 in use, it returns 5 if 5 is free. The argument is read but not changed.
    ''' </summary>
    Private Function GetNextAvailableButtonIndex(ByRef iTargetBtn As Integer)
        Dim lnUBound As Integer = glob_ButtonPage.MediaButtons.Length - 1
        Dim i As Integer
        For i = iTargetBtn To lnUBound
            If glob_ButtonPage.MediaButtons(i).SRC_Type = clsMediaButton.SRCTypes.None Then
                Return i
            End If
        Next

        Return -1
    End Function
    ''' <summary>
    ''' Media kinds handled by this form; btnDone_Click maps Video and Image onto the matching
    ''' clsMediaButton.SRCTypes values.
    ''' </summary>
    Public Enum SRCTypes As Integer
        None = 0
        Video = 1
        Image = 2
        Template = 3
        Audio = 4
        Linked = 5
    End Enum
    Private Sub btnDone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDone.Click
        ' btnDone is enabled again on the paths that reach glob_ButtonAvailable, when no free
        ' button is found, when no file is selected or it is gone and when the display dialog is
        ' cancelled; other early Exit Sub paths leave it disabled.
        btnDone.Enabled = False


        ' The search starts at the stored target, and the found index is kept, so later clicks
        ' start their search from it.
        Dim iNextBtn As Integer = GetNextAvailableButtonIndex(myTargetBtn)
        If iNextBtn < 0 Then btnDone.Enabled = True : Exit Sub
        myTargetBtn = iNextBtn

        ' Builds a new clsMediaButton for the selected file, gives it a thumbnail and a display
        ' chosen in diaSelectDisplay, then applies default properties before handing it to
        ' glob_ButtonAvailable. Finally it refreshes the current tab on frmUI.
        If Not (sSelectedButton_SourceMediaPath Is Nothing) AndAlso sSelectedButton_SourceMediaPath <> "" Then
            If File.Exists(sSelectedButton_SourceMediaPath) Then

                Dim clsNewBtn As New clsMediaButton
                With clsNewBtn
                    .ButtonItemNumber = myTargetBtn
                    .SRC_Path = sSelectedButton_SourceMediaPath
                    ' A GUID is assigned only when the new button does not already have a
                    ' non-blank one.
                    If clsNewBtn.ButtonGUID.Trim = "" Then .ButtonGUID = Guid.NewGuid.ToString
                End With

                Select Case myType
                    Case SRCTypes.Video
                        clsNewBtn.SRC_Type = clsMediaButton.SRCTypes.Video
                        ', sets video destination
                        Dim fiVideo As FileInfo = Nothing
                        Try
                            fiVideo = New FileInfo(sSelectedButton_SourceMediaPath)
                        Catch ex As Exception
                            fiVideo = Nothing
                        End Try
                        If fiVideo Is Nothing Then Exit Sub
                        Dim iLastDot As Integer = -1
                        Try
                            iLastDot = fiVideo.Name.LastIndexOf(".")
                        Catch ex As Exception
                            iLastDot = -1
                        End Try
                        ' iLastDot <= 0 also rejects names that start with a dot, because those
                        ' would leave an empty base name.
                        If iLastDot <= 0 Then Exit Sub
                        Dim sName As String = String.Empty
                        Try
                            sName = fiVideo.Name.Substring(0, iLastDot)
                        Catch ex As Exception
                            sName = String.Empty
                        End Try
                        If String.IsNullOrEmpty(sName) Then Exit Sub
                        Select Case sName
                            Case Else
                                ' Both thumbnail checks run, so when a .bmp and a .jpg both exist
                                ' the .jpg path is kept; Draw_Thumbs prefers the .bmp.
                                If File.Exists(MediaDir & "Thumbs\" & sName & ".bmp") Then
                                    clsNewBtn.ThumbnailPath = MediaDir & "Thumbs\" & sName & ".bmp"
                                End If
                                If File.Exists(MediaDir & "Thumbs\" & sName & ".jpg") Then
                                    clsNewBtn.ThumbnailPath = MediaDir & "Thumbs\" & sName & ".jpg"
                                End If
                        End Select


                        If Me Is Nothing Or Me.IsDisposed Then Exit Sub
                        Dim diaSelectDisplay As diaSelectDisplay = New diaSelectDisplay
                        If diaSelectDisplay.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then

                            diaSelectDisplay.Dispose()
                            btnDone.Enabled = True
                            Exit Sub
                        End If
                        ' The display name is read from the dialog's list box before it is
                        ' disposed, and stored trimmed and uppercased.
                        Dim sSelectedDisplay As String = diaSelectDisplay.lstbx_Displays.Text.Trim.ToUpper
                        diaSelectDisplay.Close()
                        diaSelectDisplay.Dispose()
                        diaSelectDisplay = Nothing
                        If sSelectedDisplay.Trim = "" Then Exit Sub

                        clsNewBtn.VideoDestination = sSelectedDisplay

                        ' Defaults are applied before glob_ButtonAvailable, so that routine
                        ' receives a fully configured button.
                        Call glob_MediaButton_ApplyDefaultProperties(clsNewBtn)
                        Call glob_ButtonAvailable(clsNewBtn, True)

                        btnDone.Enabled = True
                    ' Same steps as the video branch, except that the button is marked as an image
                    ' and set to loop.
                    Case SRCTypes.Image
                        clsNewBtn.SRC_Type = clsMediaButton.SRCTypes.Image

                        Dim fiImage As FileInfo = Nothing
                        Try
                            fiImage = New FileInfo(sSelectedButton_SourceMediaPath)
                        Catch ex As Exception
                            fiImage = Nothing
                        End Try
                        If fiImage Is Nothing Then Exit Sub
                        Dim iLastDot As Integer = -1
                        Try
                            iLastDot = fiImage.Name.LastIndexOf(".")
                        Catch ex As Exception
                            iLastDot = -1
                        End Try
                        If iLastDot <= 0 Then Exit Sub
                        Dim sName As String = String.Empty
                        Try
                            sName = fiImage.Name.Substring(0, iLastDot)
                        Catch ex As Exception
                            sName = String.Empty
                        End Try
                        If String.IsNullOrEmpty(sName) Then Exit Sub
                        Select Case sName
                            Case Else
                                If File.Exists(MediaDir & "Thumbs\" & sName & ".bmp") Then
                                    clsNewBtn.ThumbnailPath = MediaDir & "Thumbs\" & sName & ".bmp"
                                End If
                                If File.Exists(MediaDir & "Thumbs\" & sName & ".jpg") Then
                                    clsNewBtn.ThumbnailPath = MediaDir & "Thumbs\" & sName & ".jpg"
                                End If
                        End Select
                        If Me Is Nothing Or Me.IsDisposed Then Exit Sub

                        Dim diaSelectDisplay As diaSelectDisplay = New diaSelectDisplay
                        If diaSelectDisplay.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
                           
                            diaSelectDisplay.Dispose()
                            btnDone.Enabled = True
                            Exit Sub
                        End If
                        Dim sSelectedDisplay As String = diaSelectDisplay.lstbx_Displays.Text.Trim.ToUpper
                        diaSelectDisplay.Close()
                        diaSelectDisplay.Dispose()
                        diaSelectDisplay = Nothing
                        If sSelectedDisplay.Trim = "" Then Exit Sub

                        clsNewBtn.VideoDestination = sSelectedDisplay
                        ' Image buttons are set to loop their media, which the video branch does
                        ' not set.
                        clsNewBtn.LoopMedia = True

                        Call glob_MediaButton_ApplyDefaultProperties(clsNewBtn)
                        Call glob_ButtonAvailable(clsNewBtn, True)

                        btnDone.Enabled = True
                    ' Audio and Template add no button, but the frmUI refresh below still runs.
                    Case SRCTypes.Audio
                    Case SRCTypes.Template
                End Select

                My.Forms.frmUI.RefreshCurrentTabOnly()
            Else
                btnDone.Enabled = True
            End If
        Else
            btnDone.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Closes and disposes the form without creating a button.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
        Me.Dispose()
    End Sub
    ''' <summary>
    ''' Multiplier for the default thumbnail size: 1 for normal and 2 for zoomed in, set by the zoom
    ''' buttons.
    ''' </summary>
    Private ThumbZoom As Integer = 1
    ''' <summary>
    ''' Sets zoom 2, disposes and clears the current boxes, then reloads the file list from disk so
    ''' Draw_Thumbs rebuilds them at the new size.
    ''' </summary>
    Private Sub btnZoomIn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnZoomIn.Click
        ThumbZoom = 2
        ' The controls are copied into an ArrayList first, because disposing a child control
        ' removes it from flpExisting.Controls and would change the collection during the loop.
        For Each c As System.Windows.Forms.Control In New System.Collections.ArrayList(flpExisting.Controls)
            c.Dispose()
        Next
        flpExisting.Controls.Clear()
        MasterFileList.Clear()
        Select Case myType
            Case SRCTypes.Video
                Populate_Videos()
            Case SRCTypes.Image
                Populate_Pics()
            Case SRCTypes.Audio
            Case SRCTypes.Template
        End Select

    End Sub
    ''' <summary>
    ''' Base thumbnail size in pixels, scaled by ThumbZoom in Draw_Thumbs.
    ''' </summary>
    Private DefaultThumbSize As New Size(90, 75)

    ''' <summary>
    ''' Disposes every thumbnail in the panel, iterating over a snapshot for the same reason as in
    ''' the zoom handlers; callers still clear the collection afterwards.
    ''' </summary>
    Private Sub DisposeThumbs()
        For Each c As System.Windows.Forms.Control In New System.Collections.ArrayList(flpExisting.Controls)
            c.Dispose()
        Next
    End Sub
   
    ''' <summary>
    ''' Steps back one page and redraws; nothing happens on page 0, so the page number never goes
    ''' negative.
    ''' </summary>
    Private Sub btnPageBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPageBack.Click
        If iPageNumber > 0 Then
            DisposeThumbs()
            flpExisting.Controls.Clear()
            Me.Refresh()
            iPageNumber = iPageNumber - 1
            Draw_Thumbs()
        End If
    End Sub

    ''' <summary>
    ''' Advances one page with no upper limit; past the end of the list, Draw_Thumbs draws no boxes.
    ''' </summary>
    Private Sub btnPageForward_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPageForward.Click
        DisposeThumbs()
        flpExisting.Controls.Clear()
        flpExisting.Update()
        iPageNumber = iPageNumber + 1
        Draw_Thumbs()
    End Sub

    ''' <summary>
    ''' Changing the letter filter goes back to page 0, so the new subset is shown from its start; a
    ''' cleared selection (index -1) is ignored.
    ''' </summary>
    Private Sub lstAlphabet_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstAlphabet.SelectedIndexChanged
        If lstAlphabet.SelectedIndex >= 0 Then
            DisposeThumbs()
            flpExisting.Controls.Clear()
            flpExisting.Update()
            iPageNumber = 0
            Draw_Thumbs()
        End If
    End Sub

    ''' <summary>
    ''' Mirror of btnZoomIn_Click, resetting the zoom to 1 and rebuilding from disk.
    ''' </summary>
    Private Sub btnZoomOut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnZoomOut.Click
        ThumbZoom = 1
        For Each c As System.Windows.Forms.Control In New System.Collections.ArrayList(flpExisting.Controls)
            c.Dispose()
        Next
        flpExisting.Controls.Clear()
        MasterFileList.Clear()
        Select Case myType
            Case SRCTypes.Video
                Populate_Videos()
            Case SRCTypes.Image
                Populate_Pics()
            Case SRCTypes.Audio
            Case SRCTypes.Template
        End Select
    End Sub

    ''' <summary>
    ''' After a confirmation dialog, sends the selected file to the Recycle Bin. If that succeeds,
    ''' it also recycles the file's thumbnail and reloads the list. If the delete throws, the
    ''' failure is logged and the thumbnail and list are left untouched.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        If Not (sSelectedButton_SourceMediaPath Is Nothing) Then
            If File.Exists(sSelectedButton_SourceMediaPath) Then
                If Me Is Nothing Or Me.IsDisposed Then Exit Sub
                Dim diaMsgBox As diaMsgBox = New diaMsgBox("Are you SURE you wan to DELETE this media?" & vbCrLf & _
                                                           "This CANNOT be undone!", "Confirm Delete", True, True, False, True, False, 1.0, diaMsgBox.FontSize.Font_16)

                Dim sResult As DialogResult = diaMsgBox.ShowDialog(Me)
                If Not (diaMsgBox Is Nothing) Then
                    diaMsgBox.Dispose()
                End If
                ' Both Yes and OK count as confirmation, whichever the message box returns.
                If sResult = Windows.Forms.DialogResult.Yes Or sResult = Windows.Forms.DialogResult.OK Then
                    ' The existence check is repeated because the file may have gone while the
                    ' dialog was open.
                    If File.Exists(sSelectedButton_SourceMediaPath) Then
                        Dim bFileIsLocked As Boolean = False
                        Try
                            My.Computer.FileSystem.DeleteFile(sSelectedButton_SourceMediaPath, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
                        Catch ex As Exception
                            LOG.AddMSG("Tried to Delete file [" & sSelectedButton_SourceMediaPath & "] Failed", True)
                            bFileIsLocked = True
                        End Try
                        If bFileIsLocked = False Then
                            'delete thumbnail if present

                            Dim fiVideo As FileInfo = Nothing
                            Try
                                fiVideo = New FileInfo(sSelectedButton_SourceMediaPath)
                            Catch ex As Exception
                                fiVideo = Nothing
                            End Try
                            If fiVideo Is Nothing Then Exit Sub
                            Dim iLastDot As Integer = -1
                            Try
                                iLastDot = fiVideo.Name.LastIndexOf(".")
                            Catch ex As Exception
                                iLastDot = -1
                            End Try
                            If iLastDot <= 0 Then Exit Sub
                            Dim sName As String = String.Empty
                            Try
                                sName = fiVideo.Name.Substring(0, iLastDot)
                            Catch ex As Exception
                                sName = String.Empty
                            End Try
                            If String.IsNullOrEmpty(sName) Then Exit Sub
                            ' Only one thumbnail is removed: the .bmp if it exists, otherwise the
                            ' .jpg; a missing thumbnail is logged, not treated as an error.
                            Select Case sName
                                Case Else
                                    If File.Exists(MediaDir & "Thumbs\" & sName & ".bmp") Then
                                        Try
                                            My.Computer.FileSystem.DeleteFile(MediaDir & "Thumbs\" & sName & ".bmp", FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
                                        Catch ex As Exception
                                            LOG.AddMSG("Tried to Delete Thumbnail [" & MediaDir & "Thumbs\" & sName & ".bmp" & "] Failed", True)
                                        End Try
                                    ElseIf File.Exists(MediaDir & "Thumbs\" & sName & ".jpg") Then
                                        Try
                                            My.Computer.FileSystem.DeleteFile(MediaDir & "Thumbs\" & sName & ".jpg", FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
                                        Catch ex As Exception
                                            LOG.AddMSG("Tried to Delete Thumbnail [" & MediaDir & "Thumbs\" & sName & ".jpg" & "] Failed", True)
                                        End Try
                                    Else
                                        LOG.AddMSG("Tried to Delete Thumbnail for  [" & sSelectedButton_SourceMediaPath & "] Failed. Thumbnail could not be found", True)
                                    End If
                            End Select

                            ' The panel and list are rebuilt from disk so the deleted file
                            ' disappears; the current page number is kept.
                            For Each c As System.Windows.Forms.Control In New System.Collections.ArrayList(flpExisting.Controls)

                                c.Dispose()

                            Next
                            flpExisting.Controls.Clear()
                            MasterFileList.Clear()
                            Select Case myType
                                Case SRCTypes.Video
                                    Populate_Videos()
                                Case SRCTypes.Image
                                    Populate_Pics()
                                Case SRCTypes.Audio
                                Case SRCTypes.Template
                            End Select
                            ' The selection is cleared so Done and Delete cannot act on the
                            ' deleted path.
                            sSelectedButton_SourceMediaPath = ""
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub frmExistingItems_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed

    End Sub

    ''' <summary>
    ''' Lays out the controls after a resize, but only when both sides exceed 200 pixels. For an
    ''' 800-wide form with a 100-wide lstAlphabet, the panel becomes 650 wide. The zoom panel is
    ''' centred horizontally, and the OK/Cancel panel and Delete button sit 70 and 65 pixels above
    ''' the bottom edge.
    ''' </summary>
    Private Sub frmExistingItems_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        If Me.Height > 200 And Me.Width > 200 Then
            flpExisting.Width = Me.Width - CInt(lstAlphabet.Width * 1.5)
            flpExisting.Height = Me.Height - 70
            pnlZoomControls.Location = New Point(CInt(Me.Width / 2) - CInt(pnlZoomControls.Width / 2), Me.Height - 70)
            pnlOkCancel.Location = New Point(Me.Width - (pnlOkCancel.Width + 25), Me.Height - 70)
            btnDelete.Location = New Point(2, Me.Height - 65)

        End If
    End Sub
End Class
