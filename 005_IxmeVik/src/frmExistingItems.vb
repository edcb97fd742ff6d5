' Lets the user browse the video or image files in MediaDir as pages of thumbnails, then either
' place one on the next free media button or send one to the recycle bin. InitializeForm must run
' first: it records the media kind and the target button, and Populate_Videos or Populate_Pics
' reads MediaDir into MasterFileList. Draw_Thumbs then filters that list by the lstAlphabet letter
' and turns each 60-item page into clsExtItmPicBox controls. Clicking a box stores its source path
' in sSelectedButton_SourceMediaPath, the shared state that btnDone_Click and btnDelete_Click
' read. Zoom changes and the delete button reload the whole list from disk, while dropping a
' thumbnail on the delete button removes only that entry.
Imports System.IO

Public Class frmExistingItems

#Region "declares/enums"
    ''' <summary>
    ''' Media kinds this window can be opened for; InitializeForm loads a list only for Video and
    ''' Image, and btnDone_Click maps only those two onto clsMediaButton.SRCTypes, so the other
    ''' values leave the window empty.
    ''' </summary>
    Enum SRCTypes
        None = 0
        Video = 1
        Image = 2
        Template = 3
        Audio = 4
        Linked = 5
    End Enum
    ''' <summary>
    ''' Index of the button that received the drop; btnDone_Click replaces it with the first free
    ''' button found at or after it, so each later add continues searching from there.
    ''' </summary>
    Private myTargetBtn As Integer
    Private myEditMode As Boolean
    ''' <summary>
    ''' Full path of the thumbnail last clicked; an empty string means nothing is selected, and both
    ''' Done and Delete check it before acting.
    ''' </summary>
    Private sSelectedButton_SourceMediaPath As String = ""

    ''' <summary>
    ''' Every matching file in MediaDir as a full path, sorted; rebuilt from disk by Populate_Videos
    ''' or Populate_Pics and filtered again on each draw.
    ''' </summary>
    Private MasterFileList As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Zero-based page into the filtered list; with 60 per page, page 2 covers indexes 120 through
    ''' 179.
    ''' </summary>
    Private iPageNumber As Integer = 0
    Private iThumbsPerPage As Integer = 60
    Private myType As SRCTypes

    ''' <summary>
    ''' Base thumbnail size, multiplied by ThumbZoom: zoom 1 gives 90 by 75 pixels and zoom 2 gives
    ''' 180 by 150.
    ''' </summary>
    Private DefaultThumbSize As Size = New Size(90, 75)
    Private ThumbZoom As Integer = 1   ' Default zoom level
    ''' <summary>
    ''' Emptied on every reload from disk and when the form is disposed.
    ''' </summary>
    Private thumbnailPathCache As Dictionary(Of String, String) = New Dictionary(Of String, String)

#End Region

#Region "Form Init"
    ''' <summary>
    ''' Call after construction: it stores the media kind and target button, then loads and draws
    ''' the matching files. For None, Template, Audio or Linked nothing is loaded and the panel
    ''' stays empty.
    ''' </summary>
    Sub InitializeForm(ByVal BtnRecvdTheDrop As Integer, ByVal MediaType As SRCTypes)
        myType = MediaType
        myTargetBtn = BtnRecvdTheDrop

        Select Case myType
            Case SRCTypes.None
            Case SRCTypes.Video
                Populate_Videos()
            Case SRCTypes.Image
                Populate_Pics()
        End Select
    End Sub

    ''' <summary>
    ''' Rebuilds MasterFileList from the top level of MediaDir using the video extensions, then
    ''' draws. If MediaDir does not exist, the list and the panel are left untouched.
    ''' </summary>
    Private Sub Populate_Videos()
        If Directory.Exists(MediaDir) Then
            MasterFileList.Clear()
            thumbnailPathCache.Clear()

            Dim extensions() As String = {"*.mpg", "*.avi", "*.wmv", "*.mov", "*.mp4", "*.mkv"}
            For Each ext In extensions
                Try
                    ' A pattern that throws is skipped, so the remaining extensions are still
                    ' gathered.
                    Dim files() As String = Directory.GetFiles(MediaDir, ext, SearchOption.TopDirectoryOnly)
                    If files IsNot Nothing Then
                        MasterFileList.AddRange(files)
                    End If
                Catch ex As Exception
                End Try
            Next

            Try
                ' Sorted by full path with the default string comparer; since every file comes
                ' from the same folder, this works out as name order.
                MasterFileList.Sort()
            Catch ex As Exception
            End Try

            ' Draws with the current page number and letter filter, which a reload does not reset.
            Draw_Thumbs()
        End If
    End Sub

    ''' <summary>
    ''' Works like Populate_Videos but with image extensions. Each path is added only if it is not
    ''' already present, so a file returned by more than one pattern is listed once.
    ''' </summary>
    Private Sub Populate_Pics()
        If Directory.Exists(MediaDir) Then
            MasterFileList.Clear()
            thumbnailPathCache.Clear()

            Dim extensions() As String = {"*.jpg", "*.jpeg", "*.bmp", "*.png", "*.gif", "*.tiff"}
            For Each ext In extensions
                Try
                    Dim files() As String = Directory.GetFiles(MediaDir, ext, SearchOption.TopDirectoryOnly)
                    If files IsNot Nothing Then
                        For Each f As String In files
                            If Not MasterFileList.Contains(f) Then MasterFileList.Add(f)
                        Next
                    End If
                Catch ex As Exception
                End Try
            Next

            Try
                MasterFileList.Sort()
            Catch ex As Exception
            End Try

            Draw_Thumbs()
        End If
    End Sub
#End Region

#Region " Draw Thumbs "
    ''' <summary>
    ''' Returns through NewList the files whose name without extension matches the item selected in
    ''' lstAlphabet. '#' keeps names that start with a printable non-letter ASCII character, '-'
    ''' keeps every name, and any other item keeps names that begin with it, ignoring case. With no
    ''' selection, NewList becomes MasterFileList itself rather than a copy.
    ''' </summary>
    Private Sub FilterFileList(ByRef NewList As List(Of String))
        ' Filter the files based on the selected character
        If lstAlphabet.SelectedIndex >= 0 Then
            Dim FilteredList As List(Of String) = New List(Of String)
            Dim FullFilePath As String = ""

            For Each FullFilePath In MasterFileList
                ' We need the file name without an extension
                ' We need to find the last "." in the file namm and return a substring to it
                Dim FI As FileInfo = Nothing
                Try
                    FI = New FileInfo(FullFilePath)
                Catch ex As Exception
                    FI = Nothing
                End Try
                If Not (FI Is Nothing) Then
                    Dim iLastDot As Integer = -1
                    Try
                        ' Uses the last dot, so 'Clip.v2.mp4' yields 'Clip.v2'. A name with no dot
                        ' is dropped, and a name whose only dot comes first gives an empty name
                        ' and is dropped too.
                        iLastDot = FI.Name.LastIndexOf(".")
                    Catch ex As Exception
                        iLastDot = -1
                    End Try
                    If iLastDot >= 0 Then
                        Dim FileNameNoExt As String = String.Empty
                        Try
                            FileNameNoExt = FI.Name.Substring(0, iLastDot)
                        Catch ex As Exception
                            FileNameNoExt = String.Empty
                        End Try
                        If FileNameNoExt <> "" And FileNameNoExt.Length > 0 Then
                            If lstAlphabet.SelectedItem.ToString.ToUpper = "#" Then
                                Dim iVal As Integer = Asc(CChar(FileNameNoExt.Substring(0, 1)))
                                ' The ASCII ranges 32-64 (space, digits and punctuation up to
                                ' '@'), 91-96 and 123-126 together cover every printable character
                                ' except letters; '3Dogs' starts with code 51 and passes, while
                                ' 'Dogs' starts with 68 and does not.
                                If (iVal >= 32 And iVal <= 64) Or (iVal >= 91 And iVal <= 96) Or (iVal >= 123 And iVal <= 126) Then
                                    FilteredList.Add(FullFilePath)
                                End If
                            ElseIf lstAlphabet.SelectedItem.ToString.ToUpper = "-" Then
                                FilteredList.Add(FullFilePath)
                            Else
                                ' Both sides are upper-cased, so the item 'B' matches both 'beach'
                                ' and 'Boat'.
                                If FileNameNoExt.ToUpper.StartsWith(lstAlphabet.SelectedItem.ToString.ToUpper) Then
                                    FilteredList.Add(FullFilePath)
                                End If
                            End If
                        End If
                    End If
                End If
            Next

            NewList = FilteredList
        Else
            NewList = MasterFileList
        End If

    End Sub

    ''' <summary>
    ''' Redraws the current page in three steps. First it decodes each distinct thumbnail in the
    ''' page range once. Then it builds a picture box only for files whose thumbnail decoded.
    ''' Finally it adds the boxes to flpExisting in one batch and disposes the decoded images. If
    ''' the filtered list is empty, the panel is left exactly as it was.
    ''' </summary>
    Private Sub Draw_Thumbs()
        Dim FilteredFiles As List(Of String) = New List(Of String)
        FilterFileList(FilteredFiles)

        If FilteredFiles.Count > 0 Then
            flpExisting.Visible = False
            ' Hiding the panel and suspending layout during the rebuild avoids a repaint for each
            ' of up to 60 added controls.
            flpExisting.SuspendLayout()
            ClearThumbControls()

            Dim start As Integer = iPageNumber * iThumbsPerPage
            ' The range is inclusive: page 1 gives start 60 and end 119.
            Dim [end] As Integer = iPageNumber * iThumbsPerPage + (iThumbsPerPage - 1)

            Dim ThumbControls As List(Of clsExtItmPicBox) = New List(Of clsExtItmPicBox)
            Dim PictureCache As Dictionary(Of String, Drawing.Image) = New Dictionary(Of String, Drawing.Image)

            ' Preload all unique pictures in this range
            For tnIndex As Integer = start To [end]
                ' Indexes past the end of a short last page are skipped, and on a page beyond the
                ' last one every index is skipped, leaving the panel empty. A Nothing entry in the
                ' list ends the loop for the rest of the page.
                If FilteredFiles.Count >= tnIndex + 1 Then
                    ' Get the thumbnail path for the file
                    If FilteredFiles(tnIndex) Is Nothing Then Exit For

                    Dim ThumbnailPath As String = glob_FindThumbnailPath(FilteredFiles(tnIndex))
                    If Not String.IsNullOrEmpty(ThumbnailPath) AndAlso glob_FileExists(ThumbnailPath) Then
                        ' Several files can resolve to the same thumbnail path; each such image is
                        ' decoded only once.
                        If PictureCache.ContainsKey(ThumbnailPath) Then
                            Continue For
                        End If

                        Dim Pic As Drawing.Image = Nothing
                        Try
                            ' A thumbnail that throws or comes back Nothing is not cached, and in
                            ' the next loop that keeps its file off the page.
                            Pic = SafeImageFromFile(ThumbnailPath)
                            If Not Pic Is Nothing Then
                                PictureCache.Add(ThumbnailPath, Pic)
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                End If
            Next

            ' Make the thumbnail controls
            For tnIndex As Integer = start To [end]
                If FilteredFiles.Count >= tnIndex + 1 Then
                    ' Get the thumbnail path for the file
                    If FilteredFiles(tnIndex) Is Nothing Then Exit For

                    Dim ThumbnailPath As String = glob_FindThumbnailPath(FilteredFiles(tnIndex))
                    ' This cache check ties the two loops together: a file whose thumbnail is
                    ' missing or could not be decoded gets no control.
                    If Not String.IsNullOrEmpty(ThumbnailPath) AndAlso PictureCache.ContainsKey(ThumbnailPath) Then
                        Dim PicBx As clsExtItmPicBox = New clsExtItmPicBox
                        ' Name and Tag hold the index in the filtered list, not in MasterFileList,
                        ' so the same file gets a different number when the letter filter changes.
                        PicBx.Name = "PBx" & tnIndex.ToString
                        PicBx.Tag = tnIndex.ToString
                        PicBx.Width = DefaultThumbSize.Width * ThumbZoom
                        PicBx.Height = DefaultThumbSize.Height * ThumbZoom
                        PicBx.BackgroundImageLayout = ImageLayout.Stretch
                        PicBx._BorderColor = Color.Transparent
                        PicBx._ThumbNailPath = ThumbnailPath
                        PicBx._SRCFilePath = FilteredFiles(tnIndex)
                        Try
                            Dim FI As FileInfo = New FileInfo(FilteredFiles(tnIndex))
                            ' The display name is the file name without its extension, or empty if
                            ' the path cannot be parsed.
                            PicBx._SRCFileName = System.IO.Path.GetFileNameWithoutExtension(FI.Name)
                        Catch ex As Exception
                            PicBx._SRCFileName = String.Empty
                        End Try
                        ThumbControls.Add(PicBx)
                        ' Every handler added here is removed, either in ClearThumbControls or in
                        ' the drag-drop delete, before its control is disposed.
                        AddHandler PicBx.Click, AddressOf IMG_Click
                    End If
                End If
            Next

            ' Draw those controls
            If ThumbControls.Count > 0 Then flpExisting.Controls.AddRange(ThumbControls.ToArray)
            ' Resuming with True performs the pending layout of the new controls before the panel
            ' is shown again.
            flpExisting.ResumeLayout(True)
            flpExisting.Visible = True

            ' Destroy the images
            For Each Pic As Drawing.Image In PictureCache.Values
                If Pic IsNot Nothing Then
                    ' Each box was given only its thumbnail path, not one of these Image objects,
                    ' so the decoded images are released here once the page is built.
                    Pic.Dispose()
                End If
            Next
            PictureCache.Clear()

        End If
    End Sub

    ''' <summary>
    ''' Removes and disposes every control in flpExisting, first unhooking IMG_Click from the
    ''' picture boxes. The controls are copied to a separate list because removing them from
    ''' Controls while enumerating it would change the collection under the loop. If anything
    ''' throws, the fallback clears whatever is left in one call.
    ''' </summary>
    Private Sub ClearThumbControls()
        flpExisting.SuspendLayout()
        Try

            ' Remove the handlers on the controls we plan to destroy
            Dim sys_Controls As List(Of System.Windows.Forms.Control) = New List(Of System.Windows.Forms.Control)
            For Each sCtrl As System.Windows.Forms.Control In flpExisting.Controls
                sys_Controls.Add(sCtrl)
            Next

            ' Remove the event handler from each control
            For Each DelCtrl As System.Windows.Forms.Control In sys_Controls
                If TypeOf DelCtrl Is clsExtItmPicBox Then
                    Try
                        RemoveHandler CType(DelCtrl, clsExtItmPicBox).Click, AddressOf IMG_Click
                    Catch ex As Exception
                    End Try
                End If
                flpExisting.Controls.Remove(DelCtrl)
                Try
                    DelCtrl.Dispose()
                Catch ex As Exception
                End Try
            Next

        Catch ex As Exception
            flpExisting.Controls.Clear()
        End Try
        flpExisting.ResumeLayout(True)
    End Sub

    ''' <summary>
    ''' Marks the clicked thumbnail as the selection. Every box gets a transparent border, the
    ''' sender gets light yellow, and its source path is stored for Done and Delete. The sender's
    ''' type is checked by its name string, and Cancel, Done and Delete become visible from then on.
    ''' </summary>
    Private Sub IMG_Click(sender As Object, e As EventArgs)
        Dim t As Type = sender.GetType
        If t IsNot Nothing Then
            If t.Name = "clsExtItmPicBox" Then
                For Each CTRL In flpExisting.Controls
                    ' Every child of flpExisting is cast to clsExtItmPicBox, so the panel must
                    ' hold only those boxes, as Draw_Thumbs arranges.
                    CType(CTRL, IxmeVik.clsExtItmPicBox)._BorderColor = Color.Transparent
                Next
                Dim ThumbPic As clsExtItmPicBox = CType(sender, clsExtItmPicBox)
                Try
                    sSelectedButton_SourceMediaPath = ThumbPic._SRCFilePath
                    ThumbPic._BorderColor = Color.LightYellow
                Catch ex As Exception
                    LOG.AddMSG("frmExistingItems:IMG_Click " & ex.Message, False)
                End Try
            End If
            ' Refresh repaints the panel so the changed borders show at once.
            flpExisting.Refresh()
            btnCancel.Visible = True
            btnDone.Visible = True
            btnDelete.Visible = True
        End If
    End Sub

#End Region

#Region "Buttons and Lists"
    ''' <summary>
    ''' Scans glob_ButtonPage.MediaButtons upward from iTargetBtn and returns the first index whose
    ''' SRC_Type is None, or -1 if every remaining button is taken; indexes below iTargetBtn are
    ''' never checked. With iTargetBtn 3, buttons 3 and 4 in use and 5 free, it returns 5.
    ''' </summary>
    Private Function GetNextAvailableButtonIndex(ByRef iTargetBtn As Integer)
        ' Find target button
        For ndx As Integer = iTargetBtn To glob_ButtonPage.MediaButtons.Length - 1
            If glob_ButtonPage.MediaButtons(ndx).SRC_Type = clsMediaButton.SRCTypes.None Then
                Return ndx
            End If
        Next
        Return -1
    End Function

    Private Sub btnDone_Click(sender As Object, e As EventArgs) Handles btnDone.Click
        ' Done is re-enabled after a button has been added, when no free button is found, when
        ' no file is selected or it is gone and when the display dialog is cancelled; other early
        ' Exit Sub paths leave it disabled.
        btnDone.Enabled = False
        ' GetNextAvailableButtonIndex declares no return type, so CInt converts its result; a
        ' negative value means every button from the target onward is in use.
        Dim iNextBtn As Integer = CInt(GetNextAvailableButtonIndex(myTargetBtn))
        If iNextBtn < 0 Then btnDone.Enabled = True : Exit Sub
        ' Stored back so the next add starts its search at this button.
        myTargetBtn = iNextBtn

        If myTargetBtn >= 0 Then
            ' A new button is built only when a thumbnail is selected and its file still exists.
            If sSelectedButton_SourceMediaPath <> "" AndAlso glob_FileExists(sSelectedButton_SourceMediaPath) Then
                Dim NwBtn As clsMediaButton = New clsMediaButton
                With NwBtn
                    .ButtonItemNumber = myTargetBtn
                    .SRC_Path = sSelectedButton_SourceMediaPath
                End With

                ' A fresh GUID is assigned only when the constructor left ButtonGUID blank.
                If NwBtn.ButtonGUID.Trim = "" Then
                    NwBtn.ButtonGUID = Guid.NewGuid.ToString
                End If

                Select Case myType
                    Case SRCTypes.Video
                        NwBtn.SRC_Type = clsMediaButton.SRCTypes.Video

                        ' Look for thumbnail
                        Dim FIIMG As FileInfo = Nothing
                        Try
                            FIIMG = New FileInfo(sSelectedButton_SourceMediaPath)
                        Catch ex As Exception
                            FIIMG = Nothing
                        End Try
                        If FIIMG Is Nothing Then
                            Exit Sub
                        Else
                            ' Make the thumb name
                            Dim iLastDot As Integer = -1
                            Try
                                iLastDot = FIIMG.Name.LastIndexOf(".")
                            Catch ex As Exception
                                iLastDot = -1
                            End Try
                            ' For 'Intro.mp4', iLastDot is 5 and MediaName becomes 'Intro'; a name
                            ' with no dot or a leading dot returns here.
                            If iLastDot <= 0 Then Exit Sub
                            Dim MediaName As String = String.Empty
                            Try
                                MediaName = FIIMG.Name.Substring(0, iLastDot)
                            Catch ex As Exception
                                MediaName = String.Empty
                            End Try

                            If String.IsNullOrEmpty(MediaName) Then Exit Sub

                            Select Case MediaName
                                Case Else
                                    ' Both candidates are checked in turn, so when Thumbs holds
                                    ' both Intro.bmp and Intro.jpg the .jpg wins. With neither
                                    ' present, ThumbnailPath keeps whatever the new button started
                                    ' with.
                                    If glob_FileExists(MediaDir & "Thumbs\" & MediaName & ".bmp") Then
                                        NwBtn.ThumbnailPath = MediaDir & "Thumbs\" & MediaName & ".bmp"
                                    End If
                                    If glob_FileExists(MediaDir & "Thumbs\" & MediaName & ".jpg") Then
                                        NwBtn.ThumbnailPath = MediaDir & "Thumbs\" & MediaName & ".jpg"
                                    End If
                            End Select

                            If Me Is Nothing Or Me.IsDisposed Then
                                Exit Sub
                            End If

                            Dim frmBtnText As New diaSelectDisplay
                            ' Modal dialog owned by this form, in which the user picks the display
                            ' for the new button.
                            Dim frmResult As DialogResult = frmBtnText.ShowDialog(Me)
                            If frmResult = Windows.Forms.DialogResult.Cancel Then
                                frmBtnText.Dispose()
                                btnDone.Enabled = True
                                Exit Sub
                            End If
                            ' The chosen display name is trimmed and upper-cased before it is
                            ' stored as VideoDestination; an empty pick ends the add.
                            Dim Destination As String = frmBtnText.lstbx_Displays.Text.Trim.ToUpper
                            frmBtnText.Close()
                            frmBtnText.Dispose()
                            frmBtnText = Nothing
                            If Destination.Trim = "" Then Exit Sub

                            NwBtn.VideoDestination = Destination
                            ' finalize button add
                            glob_MediaButton_ApplyDefaultProperties(NwBtn)
                            glob_ButtonAvailable(NwBtn, True)
                            btnDone.Enabled = True
                        End If
                    Case SRCTypes.Image
                        ' The image path mirrors the video path, except that the display dialog is
                        ' shown outside the thumbnail block and LoopMedia is set.
                        NwBtn.SRC_Type = clsMediaButton.SRCTypes.Image
                        Dim FIIMG As FileInfo = Nothing
                        Try
                            FIIMG = New FileInfo(sSelectedButton_SourceMediaPath)
                        Catch ex As Exception
                            FIIMG = Nothing
                        End Try
                        If FIIMG Is Nothing Then
                            Exit Sub
                        Else
                            ' Make the thumb name
                            Dim iLastDot As Integer = -1
                            Try
                                iLastDot = FIIMG.Name.LastIndexOf(".")
                            Catch ex As Exception
                                iLastDot = -1
                            End Try
                            If iLastDot <= 0 Then Exit Sub
                            Dim MediaName As String = String.Empty
                            Try
                                MediaName = FIIMG.Name.Substring(0, iLastDot)
                            Catch ex As Exception
                                MediaName = String.Empty
                            End Try

                            If String.IsNullOrEmpty(MediaName) Then Exit Sub

                            Select Case MediaName
                                Case Else
                                    If glob_FileExists(MediaDir & "Thumbs\" & MediaName & ".bmp") Then
                                        NwBtn.ThumbnailPath = MediaDir & "Thumbs\" & MediaName & ".bmp"
                                    End If
                                    If glob_FileExists(MediaDir & "Thumbs\" & MediaName & ".jpg") Then
                                        NwBtn.ThumbnailPath = MediaDir & "Thumbs\" & MediaName & ".jpg"
                                    End If
                            End Select
                        End If
                        If Me Is Nothing Or Me.IsDisposed Then
                            Exit Sub
                        End If

                        Dim frmBtnImage As New diaSelectDisplay
                        Dim result As DialogResult = frmBtnImage.ShowDialog(Me)
                        If result = Windows.Forms.DialogResult.Cancel Then
                            frmBtnImage.Dispose()
                            btnDone.Enabled = True
                            Exit Sub
                        End If
                        Dim Destination As String = frmBtnImage.lstbx_Displays.Text.Trim.ToUpper
                        frmBtnImage.Close()
                        frmBtnImage.Dispose()
                        frmBtnImage = Nothing
                        If Destination.Trim = "" Then Exit Sub
                        NwBtn.VideoDestination = Destination
                        ' Images are marked to loop; the video branch leaves LoopMedia as the new
                        ' button had it.
                        NwBtn.LoopMedia = True

                        ' finalize button add
                        glob_MediaButton_ApplyDefaultProperties(NwBtn)
                        glob_ButtonAvailable(NwBtn, True)
                        btnDone.Enabled = True
                    ' None builds nothing but still falls through to the refresh of the buttons
                    ' page below, as do the completed Video and Image adds.
                    Case SRCTypes.None
                        ' can't do this
                End Select
                ' Update the Buttons page with new buttons available
                frmUI.RefreshCurrentTabOnly()
            Else
                ' Reached when nothing is selected or the selected file no longer exists.
                btnDone.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Closes and disposes the window; any current selection is discarded.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Doubles the thumbnail size by setting ThumbZoom to 2, then rebuilds the file list from disk
    ''' and redraws, keeping the current page number and letter filter.
    ''' </summary>
    Private Sub btnZoomIn_Click(sender As Object, e As EventArgs) Handles btnZoomIn.Click
        ThumbZoom = 2   ' Default zoom level
        thumbnailPathCache.Clear()
        ClearThumbControls()
        MasterFileList.Clear()

        Select Case myType
            Case SRCTypes.None
            Case SRCTypes.Video
                Populate_Videos()
            Case SRCTypes.Image
                Populate_Pics()
        End Select
    End Sub

    ''' <summary>
    ''' Stops at page 0.
    ''' </summary>
    Private Sub btnPageBack_Click(sender As Object, e As EventArgs) Handles btnPageBack.Click
        If iPageNumber > 0 Then
            iPageNumber -= 1
            Draw_Thumbs()
        End If
    End Sub

    ''' <summary>
    ''' Advances without checking the filtered count; a page past the end draws an empty panel.
    ''' </summary>
    Private Sub btnPageForward_Click(sender As Object, e As EventArgs) Handles btnPageForward.Click
        iPageNumber += 1
        Draw_Thumbs()
    End Sub

    ''' <summary>
    ''' A new letter restarts at page 0, so the first page of the new filter is shown.
    ''' </summary>
    Private Sub lstAlphabet_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstAlphabet.SelectedIndexChanged
        If lstAlphabet.SelectedIndex >= 0 Then
            iPageNumber = 0
            Draw_Thumbs()
        End If
    End Sub

    ''' <summary>
    ''' Returns to zoom 1 (90 by 75) with the same full reload as zooming in.
    ''' </summary>
    Private Sub btnZoomOut_Click(sender As Object, e As EventArgs) Handles btnZoomOut.Click
        ThumbZoom = 1    ' Default zoom level
        thumbnailPathCache.Clear()
        ClearThumbControls()
        MasterFileList.Clear()

        Select Case myType
            Case SRCTypes.None
            Case SRCTypes.Video
                Populate_Videos()
            Case SRCTypes.Image
                Populate_Pics()
        End Select
    End Sub
#End Region

    ''' <summary>
    ''' Allowing drops on the delete button is what lets the drag handlers below delete a thumbnail
    ''' dragged onto it.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        btnDelete.AllowDrop = True
    End Sub

    ''' <summary>
    ''' Empties the thumbnail path cache once the form is disposed, whether through Cancel or by its
    ''' owner.
    ''' </summary>
    Private Sub frmExistingItems_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        If thumbnailPathCache IsNot Nothing Then
            thumbnailPathCache.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Lays out the controls again only when the user finishes resizing, and only while both sides
    ''' exceed 200 pixels. For an 800 by 600 form with a 40-pixel lstAlphabet, the panel becomes 740
    ''' by 530, the zoom panel is centred horizontally, OK/Cancel sits 25 pixels plus its own width
    ''' from the right edge, and Delete sits at x 2, y 535.
    ''' </summary>
    Private Sub frmExistingItems_ResizeEnd(sender As Object, e As EventArgs) Handles MyBase.ResizeEnd
        If Me.Height > 200 And Me.Width > 200 Then
            flpExisting.Width = Me.Width - CInt(lstAlphabet.Width * 1.5)
            flpExisting.Height = Me.Height - 70
            pnlZoomControls.Location = New Point(CInt(Me.Width / 2) - CInt(pnlZoomControls.Width / 2), Me.Height - 70)
            pnlOkCancel.Location = New Point(Me.Width - (pnlOkCancel.Width + 25), Me.Height - 70)
            btnDelete.Location = New Point(2, Me.Height - 65)
        End If
    End Sub

    ''' <summary>
    ''' Deletes the selected file after confirmation. It first finds which buttons use the file so
    ''' the prompt can say so, then sends the file and its thumbnail to the recycle bin. After that
    ''' it reloads the whole list from disk, and finally clears every button that pointed at the
    ''' file.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        ' Verify no internal error
        If sSelectedButton_SourceMediaPath.Trim <> "" AndAlso glob_FileExists(sSelectedButton_SourceMediaPath) Then
            If Me Is Nothing Or Me.IsDisposed Then
                Exit Sub
            End If

            Dim ButtonsUsingThis As List(Of Integer) = New List(Of Integer)
            ' Runs before the delete so that both the prompt and the later ClearBtn call know
            ' which buttons referenced the file.
            Dim IsUsedByButton As Boolean = IsFileInButtonPage(sSelectedButton_SourceMediaPath, ButtonsUsingThis)

            Dim DeleteMsg As String = "Are you SURE you want to DELETE this media?" & vbCrLf & "[FIU]" & vbCrLf & "This CANNOT be undone!"
            If IsUsedByButton Then
                ' '[FIU]' is a placeholder in the prompt text, replaced either by the in-use note
                ' or by nothing.
                DeleteMsg = DeleteMsg.Replace("[FIU]", "Is it in use in your button page.")
            Else
                DeleteMsg = DeleteMsg.Replace("[FIU]", "")
            End If

            Dim DeleteOK As New diaMsgBox(DeleteMsg, "Confirm Delete", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
            Dim dr As DialogResult = DeleteOK.ShowDialog(Me)
            If Not (DeleteOK Is Nothing) Then
                DeleteOK.Dispose()
            End If

            ' Either Yes or OK counts as confirmation; any other result leaves the file alone.
            If dr = Windows.Forms.DialogResult.Yes Or dr = Windows.Forms.DialogResult.OK Then
                ' Checked again because the file could disappear while the dialog was open.
                If glob_FileExists(sSelectedButton_SourceMediaPath) Then
                    Dim bHasErr As Boolean = False
                    Try
                        My.Computer.FileSystem.DeleteFile(sSelectedButton_SourceMediaPath,
                                                          FileIO.UIOption.OnlyErrorDialogs,
                                                          FileIO.RecycleOption.SendToRecycleBin)
                    Catch ex As Exception
                        LOG.AddMSG("Tried to Delete file [" & sSelectedButton_SourceMediaPath & "] Failed", True)
                        bHasErr = True
                    End Try

                    ' The thumbnail is removed only after the media file was deleted; a failed
                    ' thumbnail delete is logged and the reload still happens.
                    If bHasErr = False Then
                        Dim ThumbnailPath As String = glob_FindThumbnailPath(sSelectedButton_SourceMediaPath)
                        Try
                            My.Computer.FileSystem.DeleteFile(ThumbnailPath,
                                                             FileIO.UIOption.OnlyErrorDialogs,
                                                             FileIO.RecycleOption.SendToRecycleBin)
                        Catch ex As Exception
                            LOG.AddMSG("Tried to Delete Thumbnail [" & ThumbnailPath & "] Failed", True)
                        End Try

                        thumbnailPathCache.Clear()
                        ClearThumbControls()
                        ' A full reload rather than removing one entry, so paging and filtering
                        ' are rebuilt from what is on disk now.
                        MasterFileList.Clear()
                        Select Case myType
                            Case SRCTypes.None
                            Case SRCTypes.Video
                                Populate_Videos()
                            Case SRCTypes.Image
                                Populate_Pics()
                        End Select
                        ' Cleared after the reload because the selected file no longer exists.
                        sSelectedButton_SourceMediaPath = ""

                        If ButtonsUsingThis IsNot Nothing AndAlso ButtonsUsingThis.Count > 0 Then
                            ' Runs last, with the button item numbers gathered before the file was
                            ' deleted.
                            frmUI.ClearBtn(-1, ButtonsUsingThis)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

#Region "Drag Events"
    ''' <summary>
    ''' Accepts a drag only when it carries a 'SourceFilePath' entry, showing the open trash image
    ''' while the drag hovers; DragLeave and DragDrop restore the closed image.
    ''' </summary>
    Private Sub btnDelete_DragEnter(sender As Object, e As DragEventArgs) Handles btnDelete.DragEnter
        If (e.Data.GetDataPresent("SourceFilePath")) Then
            e.Effect = DragDropEffects.Move
            btnDelete.BackgroundImage = My.Resources.trash_48_open
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub btnDelete_DragLeave(sender As Object, e As EventArgs) Handles btnDelete.DragLeave
        btnDelete.BackgroundImage = My.Resources.trash_48_closed
    End Sub

    ''' <summary>
    ''' Repeats the DragEnter check on every move so the drop effect stays set for the whole drag.
    ''' </summary>
    Private Sub btnDelete_DragOver(sender As Object, e As DragEventArgs) Handles btnDelete.DragOver
        If (e.Data.GetDataPresent("SourceFilePath")) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Deletes the file dragged onto the trash button, with the same usage check, confirmation and
    ''' recycle-bin deletes as btnDelete_Click. Instead of reloading, it removes only the dragged
    ''' picture box and the matching MasterFileList entry, so the rest of the page keeps its order.
    ''' </summary>
    Private Sub btnDelete_DragDrop(sender As Object, e As DragEventArgs) Handles btnDelete.DragDrop
        btnDelete.BackgroundImage = My.Resources.trash_48_closed
        Dim sourceFilePath As String = CStr(e.Data.GetData("SourceFilePath"))
        Dim sSourceThumbnailPath As String = CStr(e.Data.GetData("ThumbnailPath"))
        Dim sSourceFileName As String = CStr(e.Data.GetData("FileName"))
        ' TryCast leaves srcPictureBox as Nothing when the dragged data holds no clsExtItmPicBox;
        ' only the file and its list entry are then removed.
        Dim srcPictureBox As clsExtItmPicBox = TryCast(e.Data.GetData("DragSource"), clsExtItmPicBox)

        ' Verify no internal error
        If Not String.IsNullOrEmpty(sourceFilePath) AndAlso glob_FileExists(sourceFilePath) Then
            If Me Is Nothing Or Me.IsDisposed Then
                Exit Sub
            End If

            Dim ButtonsUsingThis As List(Of Integer) = New List(Of Integer)
            Dim IsUsedByButton As Boolean = IsFileInButtonPage(sourceFilePath, ButtonsUsingThis)

            Dim DeleteMsg As String = "Are you SURE you want to DELETE this media?" & vbCrLf & "[FIU]" & vbCrLf & "This CANNOT be undone!"
            If IsUsedByButton Then
                DeleteMsg = DeleteMsg.Replace("[FIU]", "Is it in use in your button page.")
            Else
                DeleteMsg = DeleteMsg.Replace("[FIU]", "")
            End If

            Dim DeleteOK As New diaMsgBox(DeleteMsg, "Confirm Delete", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
            Dim dr As DialogResult = DeleteOK.ShowDialog(Me)
            If Not (DeleteOK Is Nothing) Then
                DeleteOK.Dispose()
            End If

            ' A delete that throws, for example because the file disappeared during the prompt, is
            ' caught and logged, and nothing else changes.
            If dr = Windows.Forms.DialogResult.Yes Or dr = Windows.Forms.DialogResult.OK Then
                Dim bHasErr As Boolean = False
                Try
                    My.Computer.FileSystem.DeleteFile(sourceFilePath,
                                                      FileIO.UIOption.OnlyErrorDialogs,
                                                      FileIO.RecycleOption.SendToRecycleBin)
                Catch ex As Exception
                    LOG.AddMSG("Tried to Delete file [" & sourceFilePath & "] Failed", True)
                    bHasErr = True
                End Try

                If bHasErr = False Then
                    Dim ThumbnailPath As String = glob_FindThumbnailPath(sourceFilePath)
                    Try
                        My.Computer.FileSystem.DeleteFile(ThumbnailPath,
                                                         FileIO.UIOption.OnlyErrorDialogs,
                                                         FileIO.RecycleOption.SendToRecycleBin)
                    Catch ex As Exception
                        LOG.AddMSG("Tried to Delete Thumbnail [" & ThumbnailPath & "] Failed", True)
                    End Try

                    If Not srcPictureBox Is Nothing Then
                        Try
                            '  Remove the handlers on the controls we plan to destroy
                            RemoveHandler srcPictureBox.Click, AddressOf IMG_Click
                            ' The handler is removed and the box taken out of the panel before it
                            ' is disposed, the same order ClearThumbControls uses.
                            flpExisting.Controls.Remove(srcPictureBox)
                            srcPictureBox.Dispose()
                        Catch ex As Exception
                        End Try
                    End If


                    If MasterFileList.Contains(sourceFilePath) Then
                        ' Keeps MasterFileList in step with the disk, so a later redraw or filter
                        ' change no longer includes the deleted file.
                        MasterFileList.Remove(sourceFilePath)
                    End If
                    ' The selection is cleared even when the dragged file was not the selected
                    ' one.
                    sSelectedButton_SourceMediaPath = ""

                    If ButtonsUsingThis IsNot Nothing AndAlso ButtonsUsingThis.Count > 0 Then
                        frmUI.ClearBtn(-1, ButtonsUsingThis)
                    End If
                End If
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Appends to lstBtnItemNumbers the ButtonItemNumber of every button whose SRC_Path matches
    ''' FullFilePath after trimming and ignoring case, and returns True when the list ends up
    ''' non-empty; both callers pass a fresh list. For two buttons numbered 4 and 9 that both point
    ''' at ' Media\Clip.MP4', a query for 'media\clip.mp4' yields [4, 9] and True.
    ''' </summary>
    Private Function IsFileInButtonPage(ByVal FullFilePath As String, ByRef lstBtnItemNumbers As List(Of Integer)) As Boolean
        If glob_ButtonPage Is Nothing Then Return False
        If glob_ButtonPage.MediaButtons Is Nothing Then Return False
        ' A missing or empty button page, or an empty path, returns False at once and leaves the
        ' list untouched.
        If glob_ButtonPage.MediaButtons.Length <= 0 Then Return False
        If String.IsNullOrEmpty(FullFilePath) Then Return False

        For Each btn As clsMediaButton In glob_ButtonPage.MediaButtons
            If btn IsNot Nothing Then
                If Not String.IsNullOrEmpty(btn.SRC_Path) Then
                    If btn.SRC_Path.Trim.ToLower = FullFilePath.Trim.ToLower Then
                        lstBtnItemNumbers.Add(btn.ButtonItemNumber)
                    End If
                End If
            End If
        Next

        If lstBtnItemNumbers Is Nothing Then
            Return False
        Else
            If lstBtnItemNumbers.Count > 0 Then Return True
            Return False
        End If
    End Function
End Class
