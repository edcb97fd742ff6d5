' Lets the user browse existing image or video files in MediaDir as pages of thumbnails, pick one,
' and then either turn it into a new media button or send it to the Recycle Bin. InitializeForm
' records the media type and target button, then a Populate routine fills MasterFileList with the
' matching files and calls Draw_Thumbs. Draw_Thumbs filters that list by the letter chosen in
' lstAlphabet and adds one page of clsExtItmPicBox controls, using images from MediaDir's Thumbs
' folder. Clicking a thumbnail stores its source path in sSelectedButton_SourceMediaPath, which
' btnDone and btnDelete then act on. Every redraw clears the thumbnail panel first, and zoom and
' delete also clear MasterFileList because the Populate routines only append to it.
Imports System.IO

Public Class frmExistingItems

#Region "Declarations"

    ''' <summary>
    ''' Index of the button slot that received the drop; btnDone replaces it with the first free
    ''' slot at or after it.
    ''' </summary>
    Private myTargetBtn As Integer
    Private myEditMode As Boolean
    ''' <summary>
    ''' Source path behind the highlighted thumbnail; an empty value means nothing is selected, and
    ''' btnDone and btnDelete exit early on it.
    ''' </summary>
    Private sSelectedButton_SourceMediaPath As String
    ''' <summary>
    ''' All candidate files for the current type, sorted; the Populate routines only add to it, so
    ''' callers clear it before repopulating to avoid duplicate entries.
    ''' </summary>
    Private MasterFileList As List(Of String)
    ''' <summary>
    ''' Zero-based page index into the filtered list.
    ''' </summary>
    Private iPageNumber As Integer
    Private iThumbsPerPage As Integer
    ''' <summary>
    ''' None has the value 0, so comparing myType to Nothing in this form is the same as testing for
    ''' None.
    ''' </summary>
    Public Enum SRCTypes
        None = 0
        Video = 1
        Image = 2
        Template = 3
        Audio = 4
        Linked = 5
    End Enum
    Private myType As SRCTypes
    Private DefaultThumbSize As Size
    ''' <summary>
    ''' Multiplier on DefaultThumbSize: the zoom out button sets 1 and the zoom in button sets 2.
    ''' </summary>
    Private ThumbZoom As Integer

#End Region

    ''' <summary>
    ''' Entry point that stores the type and target slot and then fills the panel. Nothing converts
    ''' to the enum's zero value, so None skips population, and Template, Audio and Linked match no
    ''' case, leaving the panel empty.
    ''' </summary>
    Public Sub InitializeForm(ByVal BtnRecvdTheDrop As Integer,
                              ByVal MediaType As SRCTypes)
        myType = MediaType
        myTargetBtn = BtnRecvdTheDrop
        If Not (myType = Nothing) Then
            Select Case myType
                Case SRCTypes.Image
                    Call Populate_Pics()
                Case SRCTypes.Video
                    Call Populate_Videos()
            End Select
        End If
    End Sub

#Region "Populate"

    Private Sub Populate_Videos()
        Dim sList() As String
        ' If MediaDir is missing, the list is left unchanged and no thumbnails are drawn.
        If Directory.Exists(MediaDir) = True Then
            ' GetFiles takes one pattern per call, so each extension is searched separately and
            ' the results are appended before one sort.
            sList = Directory.GetFiles(MediaDir, "*.mpg", SearchOption.TopDirectoryOnly)
            Dim avi() As String = Directory.GetFiles(MediaDir, "*.avi", SearchOption.TopDirectoryOnly)
            Dim wmv() As String = Directory.GetFiles(MediaDir, "*.wmv", SearchOption.TopDirectoryOnly)
            Dim mov() As String = Directory.GetFiles(MediaDir, "*.mov", SearchOption.TopDirectoryOnly)
            Dim mp4() As String = Directory.GetFiles(MediaDir, "*.mp4", SearchOption.TopDirectoryOnly)
            Dim mkv() As String = Directory.GetFiles(MediaDir, "*.mkv", SearchOption.TopDirectoryOnly)
            Dim S As String
            For Each S In sList
                MasterFileList.Add(S)
            Next
            For Each S In avi
                MasterFileList.Add(S)
            Next
            For Each S In wmv
                MasterFileList.Add(S)
            Next
            For Each S In mov
                MasterFileList.Add(S)
            Next
            For Each S In mp4
                MasterFileList.Add(S)
            Next
            For Each S In mkv
                MasterFileList.Add(S)
            Next
            ' Every path shares the MediaDir prefix, so sorting full paths effectively orders the
            ' files by name across all the extensions.
            MasterFileList.Sort()
            sList = Nothing
            avi = Nothing
            wmv = Nothing
            mov = Nothing
            mp4 = Nothing
            Call Draw_Thumbs()
        End If
    End Sub

    Private Sub Populate_Pics()
        Dim sList() As String
        If Directory.Exists(MediaDir) = True Then
            ' Images are gathered from .jpg, .bmp and .png files in the top directory only.
            sList = Directory.GetFiles(MediaDir, "*.jpg", SearchOption.TopDirectoryOnly)
            Dim bmp() As String = Directory.GetFiles(MediaDir, "*.bmp", SearchOption.TopDirectoryOnly)
            Dim png() As String = Directory.GetFiles(MediaDir, "*.png", SearchOption.TopDirectoryOnly)
            Dim S As String
            For Each S In sList
                MasterFileList.Add(S)
            Next
            For Each S In bmp
                MasterFileList.Add(S)
            Next
            For Each S In png
                MasterFileList.Add(S)
            Next
            MasterFileList.Sort()
            bmp = Nothing
            sList = Nothing
            Call Draw_Thumbs()
        End If
    End Sub

    ''' <summary>
    ''' Returns its result through NewList. With no letter selected, NewList becomes MasterFileList
    ''' itself rather than a filtered copy.
    ''' </summary>
    Private Sub FilterFileList(ByRef NewList As List(Of String))
        If lstAlphabet.SelectedIndex >= 0 Then
            Dim FLT As New List(Of String)
            Dim sIn As String = ""
            For Each sIn In MasterFileList
                Dim fi As New FileInfo(sIn)
                ' The extension is cut at the last dot, so "Clip.01.mp4" gives "Clip.01".
                Dim iLastDot As Integer = fi.Name.LastIndexOf(".")
                Dim FileNameNoExt As String = fi.Name.Substring(0, iLastDot)
                ' This parses as (FileNameNoExt = "") = False, so both halves require a non-empty
                ' name, and a file named only ".png" is skipped.
                If FileNameNoExt = "" = False And FileNameNoExt.Length > 0 Then
                    If lstAlphabet.SelectedItem.ToString.ToUpper = "#" Then
                        Dim iAsc As Integer = Asc(CChar(FileNameNoExt.Substring(0, 1)))
                        ' And binds tighter than Or, so this tests three ranges of the first
                        ' character: codes 32-64 (space, punctuation, digits), 91-96 and 123-126.
                        ' For example, "3rd" (51) and "_intro" (95) pass, but "Beach" (66) does
                        ' not.
                        If iAsc >= 32 And iAsc <= 64 Or iAsc >= 91 And iAsc <= 96 Or iAsc >= 123 And iAsc <= 126 Then
                            FLT.Add(sIn)
                        End If
                    ElseIf lstAlphabet.SelectedItem.ToString.ToUpper = "-" Then
                        'show all
                        FLT.Add(sIn)
                    Else
                        ' Any other item is a case-insensitive prefix match, so "B" keeps both
                        ' "beach" and "Boat".
                        If FileNameNoExt.ToUpper.StartsWith(lstAlphabet.SelectedItem.ToString.ToUpper) Then
                            FLT.Add(sIn)
                        End If
                    End If
                End If

            Next
            NewList = FLT
        Else
            NewList = MasterFileList
        End If

    End Sub

    ''' <summary>
    ''' Adds controls without removing the old ones, so every caller clears flpExisting first.
    ''' </summary>
    Private Sub Draw_Thumbs()
        Dim iStart, iEnd As Integer
        Dim FilteredList As New List(Of String)
        Call FilterFileList(FilteredList)
        ' When the filter leaves nothing, the method returns and the panel stays as the caller
        ' left it.
        If FilteredList.Count <= 0 Then Exit Sub
        ' With 20 thumbs per page, page 2 covers filtered indices 40 through 59.
        iStart = iPageNumber * iThumbsPerPage
        iEnd = iPageNumber * iThumbsPerPage + (iThumbsPerPage - 1)
        For iThumbs As Integer = iStart To iEnd
            ' On the last page this check stops the loop from indexing past the end of the
            ' filtered list.
            If FilteredList.Count >= iThumbs + 1 Then
                If FilteredList(iThumbs) Is Nothing Then Exit For
                Dim fi As New FileInfo(FilteredList(iThumbs))
                Dim iLastDot As Integer = fi.Name.LastIndexOf(".")
                Dim FileNameNoExt As String = fi.Name.Substring(0, iLastDot)
                fi = Nothing
                ' A .bmp thumbnail is preferred and .jpg is used only when no .bmp exists. A file
                ' with neither gets no control, so a page can show fewer than iThumbsPerPage
                ' items.
                If File.Exists(MediaDir & "Thumbs\" & FileNameNoExt & ".bmp") = True Then
                    Dim PBx As New clsExtItmPicBox
                    With PBx
                        ' Name and Tag carry the index within the filtered list, not within
                        ' MasterFileList.
                        .Name = "PBx" & iThumbs.ToString
                        .Tag = iThumbs.ToString
                        .Width = DefaultThumbSize.Width * ThumbZoom
                        .Height = DefaultThumbSize.Height * ThumbZoom
                        .BackgroundImageLayout = ImageLayout.Stretch
                        ._BorderColor = Color.Transparent
                        ._ThumbNailPath = MediaDir & "Thumbs\" & FileNameNoExt & ".bmp"
                        ._SRCFileName = FileNameNoExt
                        ._SRCFilePath = FilteredList(iThumbs)
                    End With
                    Me.flpExisting.Controls.Add(PBx)
                    AddHandler PBx.Click, AddressOf IMG_Click
                Else
                    If File.Exists(MediaDir & "Thumbs\" & FileNameNoExt & ".jpg") = True Then
                        Dim PBx As New clsExtItmPicBox
                        With PBx
                            .Name = "PBx" & iThumbs.ToString
                            .Tag = iThumbs.ToString
                            .Width = DefaultThumbSize.Width * ThumbZoom
                            .Height = DefaultThumbSize.Height * ThumbZoom
                            .BackgroundImageLayout = ImageLayout.Stretch
                            ._BorderColor = Color.Transparent
                            ._ThumbNailPath = MediaDir & "Thumbs\" & FileNameNoExt & ".jpg"
                            ._SRCFileName = FileNameNoExt
                            ._SRCFilePath = FilteredList(iThumbs)
                        End With
                        Me.flpExisting.Controls.Add(PBx)
                        AddHandler PBx.Click, AddressOf IMG_Click
                    End If
                End If
            End If
        Next

        flpExisting.Update()
    End Sub

#End Region

    ''' <summary>
    ''' Clears every border and then highlights the clicked thumbnail. The loop casts each panel
    ''' control to clsExtItmPicBox, which holds because Draw_Thumbs adds only that type. The action
    ''' buttons are shown even if the sender was not a thumbnail.
    ''' </summary>
    Private Sub IMG_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim objType As Type = sender.GetType
        If objType.Name = "clsExtItmPicBox" Then
            For Each C As clsExtItmPicBox In Me.flpExisting.Controls
                C._BorderColor = Color.Transparent
            Next
            Dim thisPic As clsExtItmPicBox = sender
            Try
                sSelectedButton_SourceMediaPath = thisPic._SRCFilePath
                thisPic._BorderColor = Color.LightYellow
            Catch ex As Exception
                LOG.AddMSG("frmExistingItems:IMG_Click " & ex.Message, False)
            End Try
        End If
        ' Repaints the panel so the border changes appear at once.
        flpExisting.Refresh()
        btnCancel.Visible = True
        btnDone.Visible = True
        btnDelete.Visible = True
    End Sub

    ''' <summary>
    ''' Scans glob_ButtonPage.MediaButtons upward from iTargetBtn and returns the first slot whose
    ''' SRC_Type is None, or -1 if none is free. For example, with target 3, slots 3 and 4 used and
    ''' slot 5 empty, it returns 5.
    ''' </summary>
    Private Function GetNextAvailableButtonIndex(ByRef iTargetBtn As Integer)
        For btn As Integer = iTargetBtn To glob_ButtonPage.MediaButtons.Length - 1
            If glob_ButtonPage.MediaButtons(btn).SRC_Type = clsMediaButton.SRCTypes.None Then
                Return btn
            End If
        Next
        Return -1
    End Function

    Private Sub btnDone_Click(sender As Object, e As EventArgs) Handles btnDone.Click
        ' Disabled while the checks and dialogs run, so a second click cannot create another
        ' button; every early exit turns it back on.
        btnDone.Enabled = False
        Dim iNextBtn As Integer = GetNextAvailableButtonIndex(myTargetBtn)
        If iNextBtn < 0 Then btnDone.Enabled = True : Exit Sub
        ' The slot is updated before the file checks, so a later click starts its search from this
        ' slot.
        myTargetBtn = iNextBtn
        If sSelectedButton_SourceMediaPath = "" Then btnDone.Enabled = True : Exit Sub
        If File.Exists(sSelectedButton_SourceMediaPath) = False Then btnDone.Enabled = True : Exit Sub
        ' The new button copies its default playback behaviour from
        ' glob_ProgramSettings.Clip_Behaviour.
        Dim NewMediaButton As New clsMediaButton
        With NewMediaButton

            .ButtonItemNumber = myTargetBtn
            .SRC_Path = sSelectedButton_SourceMediaPath
            .LoopMedia = glob_ProgramSettings.Clip_Behaviour.LoopMedia
            .TransitionName = glob_ProgramSettings.Clip_Behaviour.TransitionName
            .TransitionCurve = glob_ProgramSettings.Clip_Behaviour.TransitionCurve
            .TransitionDuration = glob_ProgramSettings.Clip_Behaviour.TransitionDuration
            .ShowOnBackgroundLayer = glob_ProgramSettings.Clip_Behaviour.ShowOnBackgroundLayer
            .RenderAudio = glob_ProgramSettings.Clip_Behaviour.RenderAudio
            .AutoCloseAtEnd = glob_ProgramSettings.Clip_Behaviour.AutoCloseAtEnd
            .AutoStart = glob_ProgramSettings.Clip_Behaviour.AutoStart
            .ClipStopMethod = glob_ProgramSettings.Clip_Behaviour.ClipStopMethod
            .ResizeMethod = glob_ProgramSettings.Clip_Behaviour.ResizeMethod
        End With
        ' A GUID is assigned only when the button has none.
        If NewMediaButton.ButtonGUID.Trim = "" Then
            NewMediaButton.ButtonGUID = System.Guid.NewGuid.ToString
        End If

        Select Case myType
            Case SRCTypes.Image
                NewMediaButton.SRC_Type = clsMediaButton.SRCTypes.Image

                Dim fi As New FileInfo(sSelectedButton_SourceMediaPath)
                Dim iLastDot As Integer = fi.Name.LastIndexOf(".")
                Dim MediaName As String = fi.Name.Substring(0, iLastDot)
                If MediaName IsNot Nothing Then
                    ' Both extensions are checked in turn, so when both thumbnails exist the .jpg
                    ' path is the one kept. This is the reverse of Draw_Thumbs, which prefers
                    ' .bmp.
                    If File.Exists(MediaDir & "Thumbs\" & MediaName & ".bmp") Then
                        NewMediaButton.ThumbnailPath = MediaDir & "Thumbs\" & MediaName & ".bmp"
                    End If
                    If File.Exists(MediaDir & "Thumbs\" & MediaName & ".jpg") Then
                        NewMediaButton.ThumbnailPath = MediaDir & "Thumbs\" & MediaName & ".jpg"
                    End If
                End If

                'Get Display
                If Me Is Nothing Or Me.IsDisposed Then Exit Sub
                ' The chosen display is read from the dialog's list box after ShowDialog returns
                ' and before the dialog is disposed. A blank choice cancels without creating the
                ' button.
                Dim dD As New diaSelectDisplay
                dD.ShowDialog(Me)
                Dim MonitorClass As String = dD.lstbx_Displays.Text.Trim.ToUpper
                dD.Close()
                dD.Dispose()
                dD = Nothing
                If MonitorClass.Trim = "" Then btnDone.Enabled = True : Exit Sub
                NewMediaButton.VideoDestination = MonitorClass
                ' Images always loop, overriding the LoopMedia default copied above.
                NewMediaButton.LoopMedia = True

                Call glob_ButtonAvailable(NewMediaButton, True)
                btnDone.Enabled = True

            ' Videos follow the same thumbnail and display steps but keep the LoopMedia value from
            ' the defaults.
            Case SRCTypes.Video
                NewMediaButton.SRC_Type = clsMediaButton.SRCTypes.Video

                Dim fi As New FileInfo(sSelectedButton_SourceMediaPath)
                Dim iLastDot As Integer = fi.Name.LastIndexOf(".")
                Dim MediaName As String = fi.Name.Substring(0, iLastDot)
                If MediaName IsNot Nothing Then
                    If File.Exists(MediaDir & "Thumbs\" & MediaName & ".bmp") Then
                        NewMediaButton.ThumbnailPath = MediaDir & "Thumbs\" & MediaName & ".bmp"
                    End If
                    If File.Exists(MediaDir & "Thumbs\" & MediaName & ".jpg") Then
                        NewMediaButton.ThumbnailPath = MediaDir & "Thumbs\" & MediaName & ".jpg"
                    End If
                End If
                If Me Is Nothing Or Me.IsDisposed Then Exit Sub
                Dim dD As New diaSelectDisplay
                dD.ShowDialog(Me)
                Dim MonitorClass As String = dD.lstbx_Displays.Text.Trim.ToUpper
                dD.Close()
                dD.Dispose()
                dD = Nothing
                If MonitorClass.Trim = "" Then btnDone.Enabled = True : Exit Sub
                NewMediaButton.VideoDestination = MonitorClass

                Call glob_ButtonAvailable(NewMediaButton, True)
                btnDone.Enabled = True

        End Select

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Disposes each thumbnail while looping over an ArrayList snapshot, because disposing a
    ''' WinForms control removes it from its parent's Controls collection and would change the live
    ''' collection during enumeration.
    ''' </summary>
    Private Sub btnZoomIn_Click(sender As Object, e As EventArgs) Handles btnZoomIn.Click
        ThumbZoom = 2
        For Each c As Control In New System.Collections.ArrayList(Me.flpExisting.Controls)
            c.Dispose()
            c = Nothing
        Next
        flpExisting.Controls.Clear()
        ' The list is cleared because Populate appends to it. iPageNumber is not reset, so the
        ' same page is redrawn at the new size.
        MasterFileList.Clear()
        If Not (myType = Nothing) Then
            Select Case myType
                Case SRCTypes.Image
                    Call Populate_Pics()
                Case SRCTypes.Video
                    Call Populate_Videos()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Frees only the panel's controls; MasterFileList is untouched, so paging and filtering can
    ''' redraw from it.
    ''' </summary>
    Private Sub DisposeThumbs()
        For Each c As Control In New System.Collections.ArrayList(Me.flpExisting.Controls)
            c.Dispose()
        Next
    End Sub

    Private Sub btnPageBack_Click(sender As Object, e As EventArgs) Handles btnPageBack.Click
        ' Stops at page 0 so the start index never goes negative.
        If iPageNumber <= 0 Then Exit Sub
        DisposeThumbs()
        Me.flpExisting.Controls.Clear()
        Me.Refresh()
        iPageNumber -= 1
        Call Draw_Thumbs()
    End Sub

    ''' <summary>
    ''' Has no upper bound; past the end of the list Draw_Thumbs adds nothing and the page stays
    ''' empty until Back is pressed.
    ''' </summary>
    Private Sub btnPageForward_Click(sender As Object, e As EventArgs) Handles btnPageForward.Click
        DisposeThumbs()
        Me.flpExisting.Controls.Clear()
        Me.flpExisting.Update()
        iPageNumber += 1
        Call Draw_Thumbs()
    End Sub

    ''' <summary>
    ''' A new letter starts again at page 0, because the old page number may lie beyond the end of
    ''' the shorter filtered list.
    ''' </summary>
    Private Sub lstAlphabet_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstAlphabet.SelectedIndexChanged
        If lstAlphabet.SelectedIndex >= 0 Then
            DisposeThumbs()
            flpExisting.Controls.Clear()
            flpExisting.Update()
            iPageNumber = 0
            Call Draw_Thumbs()
        End If
    End Sub

    Private Sub btnZoomOut_Click(sender As Object, e As EventArgs) Handles btnZoomOut.Click
        ThumbZoom = 1
        For Each c As Control In New System.Collections.ArrayList(Me.flpExisting.Controls)
            c.Dispose()
            c = Nothing
        Next
        flpExisting.Controls.Clear()
        MasterFileList.Clear()
        If Not (myType = Nothing) Then
            Select Case myType
                Case SRCTypes.Image
                    Call Populate_Pics()
                Case SRCTypes.Video
                    Call Populate_Videos()
            End Select
        End If
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        If sSelectedButton_SourceMediaPath = "" Then Exit Sub
        If File.Exists(sSelectedButton_SourceMediaPath) = False Then Exit Sub
        If Me Is Nothing Or Me.IsDisposed Then Exit Sub
        Dim dP As New diaMsgBox("Are you SURE you wan to DELETE this media?" & vbCrLf _
                                & "This CANNOT be undone!", "Confirm Delete", True, True, False, True, False, 1)
        Dim TheAnswer As DialogResult = dP.ShowDialog(Me)
        If dP Is Nothing = False Then dP.Dispose()
        ' Either Yes or OK from the confirmation dialog counts as approval.
        If TheAnswer = Windows.Forms.DialogResult.Yes Or TheAnswer = DialogResult.OK Then
            If File.Exists(sSelectedButton_SourceMediaPath) Then

                'Kill Media file
                Dim FailedToMoveImage As Boolean = False
                ' The media file goes to the Recycle Bin. If that throws, the failure is logged
                ' and the method stops, leaving the thumbnail, the list and the selection
                ' unchanged.
                Try
                    'Kill the MEDIA
                    My.Computer.FileSystem.DeleteFile(sSelectedButton_SourceMediaPath, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
                Catch ex As Exception
                    LOG.AddMSG("Tried to Delete file [" & sSelectedButton_SourceMediaPath & "] Failed", True)
                    FailedToMoveImage = True
                End Try
                If FailedToMoveImage Then Exit Sub

                ' FileInfo is built from the path of the file just removed, and only its name is
                ' used to locate the thumbnail.
                Dim fi As New FileInfo(sSelectedButton_SourceMediaPath)
                Dim iLastDot As Integer = fi.Name.LastIndexOf(".")
                Dim MediaName As String = fi.Name.Substring(0, iLastDot)
                'Kill the thumbnail
                If MediaName IsNot Nothing Then
                    ' Only one thumbnail is removed: the .bmp if it exists, otherwise the .jpg. If
                    ' neither exists, only a log entry is written.
                    If File.Exists(MediaDir & "Thumbs\" & MediaName & ".bmp") Then
                        Try
                            My.Computer.FileSystem.DeleteFile(MediaDir & "Thumbs\" & MediaName & ".bmp", FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
                        Catch ex As Exception
                            LOG.AddMSG("Tried to Delete Thumbnail [" & MediaDir & "Thumbs\" & MediaName & ".bmp] Failed", True)
                        End Try
                    Else
                        If File.Exists(MediaDir & "Thumbs\" & MediaName & ".jpg") Then
                            Try
                                My.Computer.FileSystem.DeleteFile(MediaDir & "Thumbs\" & MediaName & ".jpg", FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
                            Catch ex As Exception
                                LOG.AddMSG("Tried to Delete Thumbnail [" & MediaDir & "Thumbs\" & MediaName & ".jpg] Failed", True)
                            End Try
                        Else
                            LOG.AddMSG("Tried to Delete Thumbnail for  [" & sSelectedButton_SourceMediaPath & "] Failed. Thumbnail could not be found", True)
                        End If
                    End If
                End If

                ' Rebuilds the panel and list as the zoom buttons do, so the deleted file
                ' disappears from view.
                For Each c As Control In New System.Collections.ArrayList(Me.flpExisting.Controls)
                    c.Dispose()
                    c = Nothing
                Next
                flpExisting.Controls.Clear()
                MasterFileList.Clear()
                If Not (myType = Nothing) Then
                    Select Case myType
                        Case SRCTypes.Image
                            Call Populate_Pics()
                        Case SRCTypes.Video
                            Call Populate_Videos()
                    End Select
                End If
                ' Clearing the selection makes later Done or Delete clicks exit until a new
                ' thumbnail is picked.
                sSelectedButton_SourceMediaPath = ""

            End If

        End If
    End Sub

    Private Sub frmExistingItems_Disposed(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Relayout applies only when both dimensions exceed 200. For example, a form 1000 wide with a
    ''' 60-wide lstAlphabet gives a panel 910 wide, and the zoom panel is centred 70 pixels above
    ''' the bottom edge.
    ''' </summary>
    Private Sub frmExistingItems_ResizeEnd(sender As Object, e As EventArgs)
        If Me.Height > 200 And Me.Width > 200 Then
            flpExisting.Width = Me.Width - CInt(lstAlphabet.Width * 1.5)
            flpExisting.Height = Me.Height - 70
            pnlZoomControls.Location = New Point(CInt(Me.Width / 2) - CInt(pnlZoomControls.Width / 2), Me.Height - 70)
            pnlOkCancel.Location = New Point((Me.Width - (pnlOkCancel.Width + 25)), Me.Height - 70)
            btnDelete.Location = New Point(2, Me.Height - 65)
        End If
    End Sub
End Class
