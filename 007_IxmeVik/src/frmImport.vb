' Imports video or image files into the media folder and attaches them to media buttons, using a
' wizard-style form that previews a thumbnail and lets the user crop it. SelectFile drives the
' flow: it lists the displays, asks for a display and for files, then sends one file through
' SingleFileImport or several through MultiFileImport. For a single file, CopyFile copies it,
' checks the video data rate and builds the preview; AddToAvailableButton then creates the button.
' For a batch, BatchCopy copies everything, each file gets an automatic thumbnail, and each is
' attached to a free button. SetThumbnailCapture, SaveThumb and SetButtonFace handle the
' interactive crop and the final button settings. Form fields carry the display, type, button tag
' and paths between these steps, and the shared frame extractor is coordinated through global
' flags polled with a timeout.
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Windows.Forms
Imports System.IO
Imports System.Math
Imports System.String

Public Class frmImport

    ''' <summary>
    ''' Kind of media being imported. Video and Image choose the open-file filter and the thumbnail
    ''' method. Template and None make SelectFile close the form before any file is chosen, and
    ''' AddToAvailableButton rejects None.
    ''' </summary>
    Public Enum FileType
        Video = 1
        Image = 2
        Template = 3
        None = 255
    End Enum

    ''' <summary>
    ''' Tag of the button the import was started from. SetButtonFace uses it to index
    ''' glob_ButtonPage.MediaButtons, and AddToAvailableButton starts its free-button search there.
    ''' </summary>
    Private iSelectedButtonTagNumber As Integer
    ''' <summary>
    ''' Display name as chosen in diaSelectDisplay, trimmed and upper-cased. An empty value stops
    ''' SelectFile and makes SetButtonFace do nothing.
    ''' </summary>
    Private sSelectedDisplay As String
    ''' <summary>
    ''' Index into Displays resolved from sSelectedDisplay. Copy10Frames and Copy1Frame read that
    ''' display's size to decide how many sample frames to take.
    ''' </summary>
    Private iSelectedDisplayIndex As Integer
    Private sSelectedVideoSRC As String
    Private eSelectedType As FileType
    Private ThumbDir As String
    Private tmpFileName As String
    Private Zoomed As Boolean
    ''' <summary>
    ''' Full path of the file the user picked in a single import. SetButtonFace takes its name to
    ''' rebuild the copied path and the button label.
    ''' </summary>
    Private SRC_Media_Orig As String
    ''' <summary>
    ''' Thumbnail destination under ThumbDir. SetThumbnailCapture sets it, SaveThumb may change its
    ''' extension to .jpg before saving, and SetButtonFace stores it on the button. SaveThumb does
    ''' nothing while it is empty.
    ''' </summary>
    Private SRC_Media_Thumb As String
    ''' <summary>
    ''' When True, btnSelectDisplay does not advance the wizard tab.
    ''' </summary>
    Private bQuickImport As Boolean
    Private FramePosition As Integer
    ''' <summary>
    ''' Sample-frame count and the maximum frame size handed to the frame extractor. Only the
    ''' display-ratio checks in Copy10Frames and Copy1Frame assign them, so a branch that skips an
    ''' assignment leaves the earlier value in place for the next extraction.
    ''' </summary>
    Private iNumberOfFrames As Integer
    Private iFrameWidth As Integer
    Private iFrameHeight As Integer
    ''' <summary>
    ''' Per-frame bitmaps held by Copy10Frames between extraction and tiling. The array is grown as
    ''' needed and then disposed and cleared once the combined image exists.
    ''' </summary>
    Private bTiles() As Bitmap
    Private SampleFrameSize As Rectangle
    ''' <summary>
    ''' Start of the current wait for the frame extractor. Each progress message moves it forward,
    ''' so the ten-second limit counts from the latest message rather than from the start.
    ''' </summary>
    Private dtStartTimeoutCountingFromHere As DateTime
    ''' <summary>
    ''' Grab point inside picBoxWide at MouseDown, used with bDragging to move the preview box while
    ''' the button is held.
    ''' </summary>
    Private iMseOrig_X As Integer
    Private iMseOrig_Y As Integer
    Private bDragging As Boolean

    ''' <summary>
    ''' Records the source button and media type before the flow starts. With a tag of 255 no type
    ''' is stored, so eSelectedType keeps whatever value it held, and SelectFile's filter choice
    ''' depends on that value.
    ''' </summary>
    Public Sub InitializeValues(ByVal iSelectedButtonTag As Integer, ByVal FileType As FileType)
        iSelectedButtonTagNumber = iSelectedButtonTag
        If iSelectedButtonTagNumber <> 255 Then
            eSelectedType = FileType
        End If
    End Sub

    ''' <summary>
    ''' Sets the shared MediaDir from the clip directory setting and derives ThumbDir by appending
    ''' "Thumbs\" with no separator added, so "D:\Clips\" gives "D:\Clips\Thumbs\".
    ''' </summary>
    Private Sub frmImport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        MediaDir = glob_ProgramSettings.ClipDirectory.Trim
        ThumbDir = MediaDir & "Thumbs\"
    End Sub

    ''' <summary>
    ''' Begins the import by calling SelectFile; the dialogs it opens use this form as their owner.
    ''' </summary>
    Private Sub frmImport_Shown(ByVal sender As Object, ByVal e As System.EventArgs)
        Call SelectFile()
    End Sub

    ''' <summary>
    ''' Runs the interactive steps in order: fill the display list, optionally show format help,
    ''' outline the crop frame, ask for a display, ask for files, then dispatch. If no displays can
    ''' be listed the form closes. An empty display choice just returns and leaves the form open.
    ''' </summary>
    Private Sub SelectFile()

        If InventoryDisplays() = False Then
            Me.Close()
            Return
        End If

        If (Me Is Nothing) Or Me.IsDisposed Then Exit Sub

        ' The format help dialog appears only while the user setting is on. It is modal, and the
        ' flow resumes when it closes.
        If My.Settings.ShowImportFormatHelp Then
            Using _diaImportFormat As New diaImportFormat
                _diaImportFormat.ShowDialog(Me)
                _diaImportFormat.Close()
                _diaImportFormat.Dispose()
            End Using
        End If

        ' Positions the four outline labels around picCap before any thumbnail preview is loaded
        ' into picBoxWide.
        Call DrawBox()

        Using _frmSelectDisplay As New diaSelectDisplay
            _frmSelectDisplay.ShowDialog(Me)
            ' The list text is read after the dialog closes. Trimming and upper-casing it gives
            ' the same form SetButtonFace later uses for VideoDestination and the colour lookup.
            sSelectedDisplay = _frmSelectDisplay.lstbx_Displays.Text.Trim.ToUpper
            _frmSelectDisplay.Close()
            _frmSelectDisplay.Dispose()
        End Using

        If sSelectedDisplay.Trim = "" Then
            Exit Sub
        Else
            If sSelectedDisplay <> "" Then
                ' Converts the chosen name to the index into Displays that the thumbnail routines
                ' read.
                iSelectedDisplayIndex = glob_GetIndexFromName(sSelectedDisplay)
            End If
        End If

        Call Add2_lstStatus("Open SRC File..")

        ' The dialog object is created once and reused, so every property below is set again on
        ' each import.
        If _OpenfileDialog Is Nothing Then _OpenfileDialog = New OpenFileDialog

        _OpenfileDialog.AutoUpgradeEnabled = False
        _OpenfileDialog.ShowHelp = True
        ' Multiselect lets the user pick a batch; more than one file routes to MultiFileImport
        ' below.
        _OpenfileDialog.Multiselect = True
        _OpenfileDialog.InitialDirectory = "C:\"
        _OpenfileDialog.RestoreDirectory = True

        ' The filter depends only on eSelectedType. The video extensions listed are the same six
        ' that BatchCopy and CopyFile test before measuring the data rate.
        Select Case eSelectedType
            Case FileType.Video
                _OpenfileDialog.Filter = "Video Files|*.avi;*.wmv;*.mpg;*.mov;*.mp4;*.mkv"
            Case FileType.Image
                _OpenfileDialog.Filter = "Image Files|*.bmp;*.jpg;*.png"
            Case FileType.None, FileType.Template
                Me.Close()
                Me.Dispose()
                Exit Sub
        End Select

        Dim _result As DialogResult = _OpenfileDialog.ShowDialog(Me)

        ' Any of these four results ends the import and disposes the form. Other results continue
        ' to the selected file names.
        If _result = DialogResult.No Or _result = DialogResult.Cancel Or _result = DialogResult.Ignore Or _result = DialogResult.Abort Then
            Me.Close()
            Me.Dispose()
            Exit Sub
        End If

        ' One file takes the interactive path, with an overwrite prompt and a crop preview. More
        ' than one takes the batch path, which makes thumbnails automatically.
        If _OpenfileDialog.FileNames Is Nothing = False Then
            If _OpenfileDialog.FileNames.Length = 1 Then
                Call SingleFileImport(_OpenfileDialog.FileNames(0))
            ElseIf _OpenfileDialog.FileNames.Length > 1 Then
                Call MultiFileImport(_OpenfileDialog.FileNames)
            End If
        End If

        _result = DialogResult.None

    End Sub

    ''' <summary>
    ''' Copies one file into the media folder and attaches it to a free button for the chosen
    ''' display. A path containing "._" or a missing file closes the form. CopyFile does the copy,
    ''' the data-rate warning and the preview. Only if it succeeds and the form still exists is the
    ''' button search run, and only when the selected display has a positive width and height.
    ''' </summary>
    Private Sub SingleFileImport(ByRef sImportThis As String)
        If sImportThis Is Nothing = False Then
            If sImportThis.Trim <> "" And sImportThis.Contains("._") = False Then
                '[x] Selected [x] Name

                SRC_Media_Orig = sImportThis.Trim
                If Not File.Exists(SRC_Media_Orig) Then
                    Me.Close()
                    Me.Dispose()
                    Exit Sub
                End If

                '[x] Copy the file
                If Not CopyFile(SRC_Media_Orig) Then
                    Exit Sub
                End If

                If (Me Is Nothing) Or Me.IsDisposed Then Exit Sub
                '[x] make a thumbnail they want
                'Take out need to crop frame, thumbnails won't be constrained by this.

                '[x] Find me the FREE button where we can put this item
                '    ...and ONLY if its available
                If Displays Is Nothing = False Then
                    ' iSelectedDisplayIndex must fall inside Displays. When it does not, the
                    ' method ends without adding a button and leaves the form open.
                    If Displays.Length > iSelectedDisplayIndex Then

                        If Displays(iSelectedDisplayIndex).Sign_Width > 0 And Displays(iSelectedDisplayIndex).Sign_Height > 0 Then
                            '[x] CHECK IF THE SIZE IS VALID BEFORE CROPPING

                            If File.Exists(SRC_Media_Orig) Then
                                Dim _FI As New FileInfo(SRC_Media_Orig)

                                If _FI IsNot Nothing And SRC_Media_Orig <> "" Then
                                    ' The file name without its extension becomes the thumbnail
                                    ' base name. For "intro.mp4" that is "intro", which
                                    ' AddToAvailableButton turns into Thumbs\intro.jpg.
                                    Call AddToAvailableButton(SRC_Media_Orig, _FI.Name.Replace(_FI.Extension, ""), eSelectedType, sSelectedDisplay, iSelectedButtonTagNumber)
                                End If

                            End If
                        Else
                            LOG.AddMSG("frmImport->SelectFile Width or Height returned 0", True)
                        End If

                    End If
                Else
                    ' When there is no display list at all, the form is hidden and disposed
                    ' instead of adding a button.
                    Me.Hide()
                    Me.Dispose()
                End If
            Else
                Me.Close()
                Me.Dispose()
                Exit Sub
            End If
        Else
            Me.Close()
            Me.Dispose()
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Batch path. BatchCopy must copy every file first, or nothing else happens. Videos then get
    ''' one thumbnail each from Copy1Frame and are attached on the display already chosen. Images
    ''' get thumbnails from CopyImgtoThumbnail, a display is asked for again, and then they are
    ''' attached. The first thumbnail failure ends the whole batch before any button is assigned.
    ''' </summary>
    Private Sub MultiFileImport(ByRef sFiles() As Object)
        If sFiles Is Nothing Then Exit Sub
        If sFiles.Length <= 0 Then Exit Sub

        If BatchCopy(sFiles) Then
            If eSelectedType = FileType.Video Then

                Dim _FI As FileInfo
                Dim sHoldThis As String = ""

                ' Thumbnails are made from the original source paths. Copy1Frame saves them under
                ' the source file's base name, the same name AddToAvailableButton later writes
                ' into ThumbnailPath.
                For Each sHoldThis In sFiles
                    If File.Exists(sHoldThis) = True And sHoldThis.Contains("._") = False Then
                        _FI = New FileInfo(sHoldThis)

                        If Copy1Frame(sHoldThis, _FI.Name.Replace(_FI.Extension, "")) = False Then Exit Sub
                    End If
                Next

                ' With a display chosen, each file goes to the next free button at or after the
                ' starting tag. Without one, the user is told to attach the clips by hand.
                If sSelectedDisplay.Trim <> "" Then
                    For Each sHoldThis In sFiles
                        If File.Exists(sHoldThis) = True Then
                            _FI = New FileInfo(sHoldThis)
                            If _FI Is Nothing = False And sHoldThis <> "" Then
                                Call AddToAvailableButton(sHoldThis, _FI.Name.Replace(_FI.Extension, ""), eSelectedType, sSelectedDisplay, iSelectedButtonTagNumber)
                            End If
                        End If
                    Next
                Else
                    '[v] no display selected
                    '   > CHANGE - We will no longer pass in a single destination
                    ' - show dialog that we are done
                    Dim _diaMsgBox As New diaMsgBox("Batch import Complete." & Chr(13) & Chr(10) & "Please right click on an available button and Select 'From Existing'", "Import Complete", True, True, False, True, False, 1.0)
                    If (Me Is Nothing) Or Me.IsDisposed Then Exit Sub
                    _diaMsgBox.ShowDialog(Me)
                    _diaMsgBox.Dispose()
                    Me.Dispose()
                End If
                Me.Hide()
                Me.Dispose()

            ElseIf eSelectedType = FileType.Image Then
                Dim _FIThumb As FileInfo
                Dim sHold2Thumb As String = ""

                ' Each image is reduced to a 90x81 JPEG under Thumbs before the display prompt
                ' appears.
                For Each sHold2Thumb In sFiles

                    If File.Exists(sHold2Thumb) = True And sHold2Thumb.StartsWith("._") = False Then
                        _FIThumb = New FileInfo(sHold2Thumb)
                        If CopyImgtoThumbnail(sHold2Thumb, _FIThumb.Name.Replace(_FIThumb.Extension, "")) = False Then Exit Sub
                    End If

                Next

                If (Me Is Nothing) Or Me.IsDisposed Then Exit Sub
                '[v] Request user select display for the clip
                Dim frmSlct As New diaSelectDisplay
                ' The display is asked for only after the thumbnails exist. The Finally block
                ' disposes the dialog even if showing it throws.
                Try

                    frmSlct.ShowDialog(Me)
                    sSelectedDisplay = frmSlct.lstbx_Displays.Text.Trim.ToUpper
                    frmSlct.Close()
                    frmSlct.Dispose()

                Finally
                    If frmSlct IsNot Nothing Then
                        frmSlct.Dispose()
                    End If
                End Try

                ' The chosen name is resolved into its own local index here; iSelectedDisplayIndex
                ' is not updated.
                If sSelectedDisplay <> "" Then
                    Dim _DisplayIndex As Integer = glob_GetIndexFromName(sSelectedDisplay)

                    If Displays Is Nothing = False Then
                        If Displays.Length > _DisplayIndex Then

                            If Displays(_DisplayIndex).Sign_Width > 0 And Displays(_DisplayIndex).Sign_Height > 0 Then
                                '[x] CHECK IF THE SIZE IS VALID BEFORE CROPPING
                                Dim thumbsize As New Size(Displays(_DisplayIndex).Sign_Width, Displays(_DisplayIndex).Sign_Height)

                                For Each sHold2Thumb In sFiles

                                    If File.Exists(sHold2Thumb) = True Then
                                        _FIThumb = New FileInfo(sHold2Thumb)
                                        If _FIThumb Is Nothing = False And sHold2Thumb <> "" Then
                                            Call AddToAvailableButton(sHold2Thumb, _FIThumb.Name.Replace(_FIThumb.Extension, ""), eSelectedType, sSelectedDisplay, iSelectedButtonTagNumber)
                                        End If

                                    End If

                                Next

                            End If

                        End If
                    Else
                        Me.Hide()
                        Me.Dispose()
                    End If
                Else
                    ' Reached when no display was picked in the second prompt. The images are
                    ' copied and have thumbnails but are not assigned to buttons.
                    Dim _diaMsgBox As New diaMsgBox("Batch import Complete." & Chr(13) & Chr(10) & "Please right click on an available button and Select 'From Existing'", "Import Complete", True, True, False, True, False, 1.0)
                    If (Me Is Nothing) Or Me.IsDisposed Then Exit Sub
                    _diaMsgBox.ShowDialog(Me)
                    _diaMsgBox.Dispose()
                    Me.Dispose()
                End If

                Me.Hide()
                Me.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Measures a video's average data rate: file size in bits divided by the duration reported by
    ''' DxPlay, in millions, rounded to two places, written to dClipDR. bAcceptableDataRate is set
    ''' when the rate is below 20. The return value only says whether measuring worked. A missing or
    ''' empty file, zero duration, a graph stuck in the unknown state for 10 seconds, or an
    ''' exception returns False.
    ''' </summary>
    Private Function GetDataRate(ByVal sFullFilePath As String, ByRef bAcceptableDataRate As Boolean, ByRef dClipDR As Double) As Boolean
        '**********************************************************************************************************************
        'Pass in a full file path to a video, and will return true and a true/false on 
        'if the vidlen*filesize/bandwidth returns a value that is less than 20 MBits/sec
        '- Calculating file bandwidth in MBs
        Call Add2_lstStatus("Calculating video data rate...", False)
        Call Add2_lstStatus("Passed [" & sFullFilePath & "]", False)
        Dim _DxPlay As DxPlay.DxPlay = Nothing

        Dim dVidLen As Double = 0
        Dim lFileSize As Long = 0
        Dim bError As Boolean = False

        If File.Exists(sFullFilePath) = False Then Return False

        Try
            '[x] File Length
            Dim oFile As New FileInfo(sFullFilePath)
            lFileSize = oFile.Length
            oFile = Nothing

            '[x] Video Length
            If lFileSize > 0 Then
                _DxPlay = New DxPlay.DxPlay(sFullFilePath)
                If _DxPlay Is Nothing = False Then
                    Dim _timeoutclock As DateTime = Now
                    ' Pumps window messages while the player graph loads, so the form keeps
                    ' repainting. The loop ends on any known state or after 10 seconds.
                    Do Until _DxPlay.getState <> DxPlay.DxPlay.GraphState.GraphStateUnknown Or Now > _timeoutclock.AddSeconds(10)
                        Application.DoEvents()
                    Loop

                    If _DxPlay.getState = DxPlay.DxPlay.GraphState.GraphStateUnknown Then
                        Call Add2_lstStatus("Timeout loading video..", False)
                        bError = True
                    Else
                        dVidLen = _DxPlay.getDuration
                        ' Worked case: a 50,000,000-byte file with a duration of 25 gives
                        ' 400,000,000 bits / 25 = 16,000,000, then 16 after dividing by 1,000,000,
                        ' which is under 20 and so acceptable. A 100,000,000-byte file of the same
                        ' duration gives 32 and is flagged.
                        If dVidLen > 0 Then
                            '- Change the filesize to bits
                            lFileSize *= 8
                            '- Bandwidth calculation
                            Dim dBandwidth As Double = (lFileSize / dVidLen)
                            '- Converting to Mbits/sec (/1,000,000)
                            dBandwidth = (dBandwidth / 1000000)
                            dBandwidth = Round(dBandwidth, 2)
                            dClipDR = dBandwidth

                            If dBandwidth > 0 Then
                                Call Add2_lstStatus("Data Rate: " & dBandwidth.ToString & " Mbps", False)
                                If dBandwidth < 20 Then
                                    bAcceptableDataRate = True
                                Else
                                    bAcceptableDataRate = False
                                End If
                            Else
                                Call Add2_lstStatus("Data rate calculation was negative", True)
                                bError = True
                            End If
                        Else
                            Call Add2_lstStatus("Duration was 0", True)
                            bError = True
                        End If

                    End If
                End If
            Else
                Call Add2_lstStatus("File Size was 0", True)
                bError = True
            End If

        Catch ex As Exception
            If ex IsNot Nothing Then
                Call Add2_lstStatus(ex.Message, True)
                If ex.InnerException IsNot Nothing Then
                    Call Add2_lstStatus(ex.InnerException.Message, True)
                End If
            End If
            bError = True
        End Try

        ' The player is disposed outside the Try, so it is released both after success and after a
        ' caught exception.
        If _DxPlay Is Nothing = False Then
            _DxPlay.Dispose()
            _DxPlay = Nothing
        End If

        If bError = True Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Refills lstbx_Displays with every sign name from frmUI.mvp and selects the first. Returns
    ''' False when the main form is aborting or there are no signs. An abort seen mid-loop leaves
    ''' without assigning a result, which also gives False.
    ''' </summary>
    Private Function InventoryDisplays() As Boolean
        '[x] Need to make sure All Displays are open
        If frmUI.aborting Then Return False

        Dim _SignCount As Integer = frmUI.mvp.getSignCount
        If _SignCount < 1 Then
            Return False
        Else
            lstbx_Displays.Items.Clear()
            For i = 0 To _SignCount - 1
                If frmUI.aborting Then
                    Exit Function
                End If
                lstbx_Displays.Items.Add(frmUI.mvp.getSignName(i))
            Next
            ' At least one sign was listed on this path, so index 0 exists.
            lstbx_Displays.SelectedIndex = 0
            Return True
        End If
    End Function

    Private Sub frmImport_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        Me.Dispose()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Creates a clsMediaButton for a file already copied into MediaDir and hands it to
    ''' glob_ButtonAvailable. Nothing happens for an empty argument, type None, or a missing source
    ''' or copy. The free slot is the first MediaButtons entry from iStartAtButton whose type is
    ''' None and path empty. Its ButtonItemNumber becomes the new button's number, and other
    ''' settings come from Clip_Behaviour.
    ''' </summary>
    Private Function AddToAvailableButton(ByVal sSrcPath As String, ByVal sSrcFileName As String, ByVal BtnType As FileType, ByVal sDestinationSurface As String, Optional ByVal iStartAtButton As Integer = 0) As Boolean
        If Not (sSrcPath <> "" And sSrcFileName <> "" And BtnType <> FileType.None And sDestinationSurface.Trim <> "") Then
            Exit Function
        End If

        If File.Exists(sSrcPath) = False Then
            Exit Function
        End If

        'HANDLE THE DIRECTORY NAME CHANGING.... EVEN MID OPERATION
        If MediaDir.EndsWith("\") = False Then
            MediaDir = MediaDir & "\"
        End If

        Dim _newdestpath As String = ""
        Dim _FI As New FileInfo(sSrcPath)
        _newdestpath = MediaDir & _FI.Name
        Call Add2_lstStatus("Creating a new button for [" & _FI.Name & "]")

        _FI = Nothing

        ' Only a file that actually landed in MediaDir gets a button. If the copy is absent,
        ' buttons are untouched and no message is shown.
        If File.Exists(_newdestpath) = True Then
            '   Find an empty button!
            Dim _iFreeButton As Integer = -1
            Dim i As Integer = 0
            Dim _curButton As clsMediaButton

            If glob_ButtonPage Is Nothing = False Then
                If glob_ButtonPage.MediaButtons Is Nothing = False Then
                    ' Example: a start tag of 5 checks entries 5, 6, 7 and so on, stopping at the
                    ' first empty one. Entries below 5 are never considered.
                    For i = iStartAtButton To glob_ButtonPage.MediaButtons.Length - 1

                        If glob_ButtonPage.MediaButtons(i) Is Nothing = False Then
                            _curButton = glob_ButtonPage.MediaButtons(i)
                            If _curButton.SRC_Type = clsMediaButton.SRCTypes.None And _curButton.SRC_Path = "" Then
                                _iFreeButton = _curButton.ButtonItemNumber
                                Exit For
                            End If
                        End If

                    Next
                    _curButton = Nothing
                End If
            End If

            If _iFreeButton > -1 Then
                '   Make new clsButton for Free Button
                Dim _NewClipButton As New clsMediaButton

                '   Assign the type
                Select Case BtnType
                    ' Images always loop, while videos follow the program's loop setting. Any
                    ' other type ends the method without creating a button.
                    Case FileType.Image
                        _NewClipButton.SRC_Type = clsMediaButton.SRCTypes.Image
                        _NewClipButton.LoopMedia = True
                    Case FileType.Video
                        _NewClipButton.SRC_Type = clsMediaButton.SRCTypes.Video
                        _NewClipButton.LoopMedia = glob_ProgramSettings.Clip_Behaviour.LoopMedia
                    Case Else
                        Exit Function
                End Select

                '- Assign the selected display to this clip button
                With _NewClipButton
                    .ButtonItemNumber = _iFreeButton
                    .ShowOnBackgroundLayer = glob_ProgramSettings.Clip_Behaviour.ShowOnBackgroundLayer
                    .SRC_Path = _newdestpath
                    ' The thumbnail path is built from the base name and matches where Copy1Frame
                    ' and CopyImgtoThumbnail save: the Thumbs folder, <name>.jpg.
                    .ThumbnailPath = MediaDir & "Thumbs\" & sSrcFileName & ".jpg"
                    .TransitionName = glob_ProgramSettings.Clip_Behaviour.TransitionName
                    .TransitionCurve = glob_ProgramSettings.Clip_Behaviour.TransitionCurve
                    .TransitionDuration = glob_ProgramSettings.Clip_Behaviour.TransitionDuration
                    .VideoDestination = sDestinationSurface.Trim.ToUpper
                    .AutoCloseAtEnd = glob_ProgramSettings.Clip_Behaviour.AutoCloseAtEnd
                    .AutoStart = glob_ProgramSettings.Clip_Behaviour.AutoStart
                    .RenderAudio = glob_ProgramSettings.Clip_Behaviour.RenderAudio
                    .ClipStopMethod = glob_ProgramSettings.Clip_Behaviour.ClipStopMethod
                    .ResizeMethod = glob_ProgramSettings.Clip_Behaviour.ResizeMethod
                End With


                Call glob_ButtonAvailable(_NewClipButton, True)
            Else
                '   No buttons available, inform user
                '- Inform user of the action taken
                Dim _diaMsgBox As New diaMsgBox("There was a problem finding an open button" & Chr(13) & Chr(10) & "Please right click on an available button and Select 'From Existing'", "Issue Importing", True, True, False, True, False, 1.0)
                ' With no free button, the user is told to attach the clip manually, and the form
                ' is disposed after the message closes.
                If (Me Is Nothing) Or Me.IsDisposed Then
                    Exit Function
                End If

                If Me.IsDisposed = False Then
                    _diaMsgBox.ShowDialog(Me)
                Else
                    _diaMsgBox.ShowDialog()
                End If
                _diaMsgBox.Dispose()
                Me.Dispose()
            End If
        End If


    End Function

    ''' <summary>
    ''' Appends a tagged line to the status list and selects it, which scrolls the list to the
    ''' newest entry. Update repaints at once because callers run long copy and extraction steps on
    ''' the UI thread. A null message still adds the bare tag.
    ''' </summary>
    Private Sub Add2_lstStatus(ByVal sMSG As String, Optional ByVal IsError As Boolean = False)
        Dim _hold As String

        If IsError = True Then
            _hold = "[ERROR] "
        Else
            _hold = "[INFO] "
        End If

        If sMSG Is Nothing = False Then _hold &= sMSG
        lstStatus.Items.Add(_hold)
        lstStatus.SelectedIndex = lstStatus.Items.Count - 1
        lstStatus.Update()
    End Sub

    ''' <summary>
    ''' Copies every selected file into MediaDir and returns True only when each was copied with
    ''' matching size or skipped as already present. An empty entry, a zero-length file, a copy
    ''' exception or a size mismatch returns False at once, and later files are not copied. An
    ''' existing copy with the same last-write time is skipped; otherwise it is overwritten after
    ''' any read-only flag is cleared.
    ''' </summary>
    Private Function BatchCopy(ByVal sSRCFiles() As String) As Boolean

        If Directory.Exists(MediaDir) = False Then
            Directory.CreateDirectory(MediaDir)
        End If

        If MediaDir.EndsWith("\") = False Then
            MediaDir = MediaDir & "\"
        End If

        If sSRCFiles Is Nothing = False Then
            For Each sSRCFile As String In sSRCFiles
                If sSRCFile Is Nothing = False Then
                    ' A name starting with "._" or an empty entry goes to the Else branch below,
                    ' which ends the batch with False.
                    If sSRCFile <> "" And Path.GetFileName(sSRCFile).StartsWith("._") = False Then

                        Dim fiSRC As New FileInfo(sSRCFile)
                        Dim lSize As Long = fiSRC.Length
                        Call Add2_lstStatus("Processing [" & fiSRC.Name & "]", False)

                        If lSize <= 0 Then
                            Call Add2_lstStatus("ERROR: Source File [" & fiSRC.Name & "] has a size of 0 or negative!", True)
                            Return False
                        End If

                        Dim sDST As String = MediaDir & fiSRC.Name
                        Dim lDSTsize As Long = -1
                        Call Add2_lstStatus("Destination Path [" & sDST & "]", False)
                        '   Check if destination exists
                        If File.Exists(sDST) Then
                            Call Add2_lstStatus("A file exists with same name", False)

                            '   Check if they are the same size or different
                            Dim fiDST As New FileInfo(sDST)
                            ' Equal last-write times are treated as the same file already in the
                            ' library, so it is neither copied nor measured again.
                            If fiSRC.LastWriteTime = fiDST.LastWriteTime Then
                                Call Add2_lstStatus("Existing file has the same modified date, Skipping.", False)
                                Continue For
                            Else
                                Call Add2_lstStatus("Existing file has a different modified date, will be overwritten.", False)
                                If fiDST.IsReadOnly = True Then
                                    Call Add2_lstStatus("File is Read-Only, Setting Attributes...", False)
                                    File.SetAttributes(MediaDir & fiSRC.Name, IO.FileAttributes.Normal)
                                End If
                            End If
                        End If

                        Call Add2_lstStatus("Copying [" & fiSRC.Name & "]", False)
                        Me.Update()
                        ' AllDialogs makes the copy show the standard Windows progress and error
                        ' dialogs, so the user can follow or cancel a large copy. A cancel
                        ' surfaces as an exception and fails the batch.
                        Dim eUI As Microsoft.VisualBasic.FileIO.UIOption = FileIO.UIOption.AllDialogs
                        Dim bError As Boolean = False
                        Try
                            My.Computer.FileSystem.CopyFile(sSRCFile, sDST, eUI)
                            eUI = Nothing
                        Catch ex As Exception
                            Dim _emsg As String = ""
                            If ex.Message IsNot Nothing Then _emsg = ex.Message.ToString
                            Call Add2_lstStatus("Copy Error: " & _emsg, True)
                            Return False
                        End Try


                        If bError = False Then
                            '- Make sure copy completed

                            Dim fiDST As New FileInfo(sDST)
                            ' Equal byte counts are the only check that the copy completed.
                            If fiSRC.Length = fiDST.Length Then
                                Call Add2_lstStatus("File sizes are equal!", False)

                                '[x] Make sure video is low enough bandwidth
                                '   if not, inform user the files will not display
                                If fiSRC.Extension.Trim.ToUpper = ".AVI" Or fiSRC.Extension.Trim.ToUpper = ".MPG" Or fiSRC.Extension.Trim.ToUpper = ".WMV" Or fiSRC.Extension.Trim.ToUpper = ".MOV" Or fiSRC.Extension.Trim.ToUpper = ".MP4" Or fiSRC.Extension.Trim.ToUpper = ".MKV" Then
                                    Dim bAcceptableDR As Boolean = False
                                    Dim dClipDataRate As Double = 0
                                    If GetDataRate(sDST, bAcceptableDR, dClipDataRate) = False Then
                                        Call Add2_lstStatus("Error getting media data rate", True)
                                    Else
                                        If bAcceptableDR = False Then
                                            '   Media is higher than 20 Mbps, inform user
                                            LOG.AddMSG("frmImport > Warn user about high data rate [" & MediaDir & fiSRC.Name & "] Ratedate[" & dClipDataRate.ToString & " Mbps]", True)
                                            Dim _diaMsgBox As New diaMsgBox("Media data rate exceeds 20 Mbps. [" & dClipDataRate.ToString & " Mbps]" &
                                                                            Chr(13) & Chr(10) & "This may cause poor performance." & Chr(13) & Chr(10) &
                                                                            "Please consider rebuilding content at a lower data rate, and monitor CPU usage", "High Data Rate Warning", True, False, False, True, False, 1.0)
                                            _diaMsgBox.ShowDialog(Me)
                                            _diaMsgBox.Close()
                                            _diaMsgBox.Dispose()
                                        End If
                                    End If
                                End If

                            Else
                                Call Add2_lstStatus("Copy Error: File sizes are different", True)
                                Return False
                            End If
                        Else
                            Return False
                        End If

                    Else
                        Call Add2_lstStatus("Items in collection were nothing", True)
                        Return False
                    End If
                Else
                    Call Add2_lstStatus("Items in collection were nothing", True)
                    Return False
                End If


            Next
            ' Reached only after every entry was copied or skipped.
            Return True
        Else
            Call Add2_lstStatus("Passed array is NOTHING", True)
        End If


        Return False
    End Function

    ''' <summary>
    ''' Copies the single selected file into MediaDir, checks the copy, warns about high video data
    ''' rates and builds the preview thumbnail. The parameter hides the field of the same name.
    ''' Returns False for a missing or empty source, a source already inside MediaDir, a copy
    ''' exception, a size mismatch, or a data rate that cannot be measured.
    ''' </summary>
    Private Function CopyFile(ByVal SRC_Media_Orig As String) As Boolean
        If SRC_Media_Orig = "" Or File.Exists(SRC_Media_Orig) = False Then
            Return False
        Else
            Call Add2_lstStatus("Opened File " & SRC_Media_Orig)
            lstStatus.Update()
        End If

        Dim FI As New FileInfo(SRC_Media_Orig)
        '   Get size of source
        Dim lSourceSize As Long = FI.Length
        If lSourceSize <= 0 Then
            Call Add2_lstStatus("ERROR: Source File has a size of 0 or negative!", True)
            Return False
        End If

        Call Add2_lstStatus("Src file size is " & lSourceSize.ToString)

        '   Copy the file
        Call Add2_lstStatus("Copying...")
        Me.Update()

        ' The overwrite branch deletes the destination before copying, so a source that is its own
        ' destination is refused here. Case is ignored, as in Windows paths.
        If String.Equals(MediaDir & FI.Name, SRC_Media_Orig, StringComparison.OrdinalIgnoreCase) Then
            Call Add2_lstStatus("Source file and destination are the same!", True)
            Call Add2_lstStatus("Use the option 'Use Exiting' rather than 'Import New'")
            Me.Update()
            Return False
        End If

        If Directory.Exists(MediaDir) = False Then
            Directory.CreateDirectory(MediaDir)
        End If
        ' A new name is copied with the Windows progress dialogs. An existing name asks the user
        ' first.
        If File.Exists(MediaDir & FI.Name) = False Then
            Dim eUIOption As Microsoft.VisualBasic.FileIO.UIOption = FileIO.UIOption.AllDialogs
            Dim bError As Boolean = False
            Try
                My.Computer.FileSystem.CopyFile(SRC_Media_Orig, MediaDir & FI.Name, eUIOption)
                eUIOption = Nothing
            Catch ex As Exception
                If ex.Message IsNot Nothing Then
                    LOG.AddMSG("frmImport->CopyFile [DST Does Not Exist - Copy] " & ex.Message.ToString, True)
                Else
                    LOG.AddMSG("frmImport->CopyFile [DST Does Not Exist - Copy] No Exception Message", True)
                End If

                Me.Hide()
                Me.Dispose()
                Return False
            End Try

            If bError = True Then Exit Function

        Else
            Dim _msg As New diaMsgBox("A File with this name exists in the media library." & Chr(13) & Chr(10) & "OVERWRITE EXISTING FILE?", "File Exists", True, True, False, True, False, 1.0)

            If (Me Is Nothing) Or Me.IsDisposed Then Return False
            ' OK or Yes clears any read-only flag, deletes the old copy and copies again. Any
            ' other answer keeps the existing file, and the size comparison below then runs
            ' against it.
            Select Case _msg.ShowDialog(Me)
                Case DialogResult.OK, DialogResult.Yes
                    If (File.GetAttributes(MediaDir & FI.Name) And IO.FileAttributes.ReadOnly) = IO.FileAttributes.ReadOnly Then
                        Call Add2_lstStatus("File is Read-Only, Setting Attributes...")
                        File.SetAttributes(MediaDir & FI.Name, IO.FileAttributes.Normal)
                    End If

                    Dim bError As Boolean = False

                    Try
                        Call Add2_lstStatus("Deleting Current File...")
                        File.Delete(MediaDir & FI.Name)
                        Call Add2_lstStatus("Copying New File...")
                        File.Copy(SRC_Media_Orig, MediaDir & FI.Name)
                    Catch ex As Exception
                        If ex.Message IsNot Nothing Then
                            LOG.AddMSG("frmImport->CopyFile [DST Does Exist - Copy] " & ex.Message.ToString, True)
                        Else
                            LOG.AddMSG("frmImport->CopyFile [DST Does Exist - Copy] No Exception Message", True)
                        End If
                        Call Add2_lstStatus("ERROR COPYING FILE.", True)
                        Me.Close()
                        Return False
                    End Try

                    If bError = True Then Exit Function
            End Select
        End If

        Dim vDST_FileInfo As New FileInfo(MediaDir & FI.Name)
        Dim VDST_FileSize As Long = vDST_FileInfo.Length
        Call Add2_lstStatus("New file size is " & VDST_FileSize.ToString)

        ' Worked case: a 12,345,678-byte source passes only if the destination file is also
        ' 12,345,678 bytes. On success the preview is built from the copy, using its name with
        ' extension, such as "intro.mp4".
        If lSourceSize = VDST_FileSize Then
            Call Add2_lstStatus("Copy Success")
            '[x] Make sure video is low enough bandwidth
            '   if not, inform user the files will not display
            If FI.Extension.Trim.ToUpper = ".AVI" Or FI.Extension.Trim.ToUpper = ".MPG" Or FI.Extension.Trim.ToUpper = ".WMV" Or FI.Extension.Trim.ToUpper = ".MOV" Or FI.Extension.Trim.ToUpper = ".MP4" Or FI.Extension.Trim.ToUpper = ".MKV" Then
                Dim bAcceptableDR As Boolean = False
                Dim dClipDataRate As Double = 0
                ' For single imports, a data rate that cannot be measured stops the import, while
                ' a rate of 20 or more only warns.
                If GetDataRate(MediaDir & FI.Name, bAcceptableDR, dClipDataRate) = False Then
                    Call Add2_lstStatus("Error getting media data rate", True)
                    Return False
                Else
                    If bAcceptableDR = False Then
                        '   Media is higher than 20 Mbps, inform user
                        LOG.AddMSG("Warn user about high data rate [" & MediaDir & FI.Name & "] Ratedate[" & dClipDataRate.ToString & " Mbps]", True)
                        Dim _diaMsgBox As New diaMsgBox("Media data rate exceeds 20 Mbps. [" & dClipDataRate.ToString & " Mbps]" &
                                                        Chr(13) & Chr(10) & "This may cause poor performance." & Chr(13) & Chr(10) &
                                                        "Please consider rebuilding content at a lower data rate, and monitor CPU usage", "High Data Rate Warning", True, False, False, True, False, 1.0)
                        _diaMsgBox.ShowDialog(Me)
                        _diaMsgBox.Close()
                        _diaMsgBox.Dispose()
                    End If
                End If
            End If
            '   Create a thumbail!
            CreateThumbnail(vDST_FileInfo.FullName, vDST_FileInfo.Name)
        Else
            Call Add2_lstStatus("Error making copy of source file.", True)
            Return False
        End If

        VDST_FileSize = 0
        vDST_FileInfo = Nothing
        vDST_FileInfo = Nothing

        lSourceSize = 0
        FI = Nothing

        Return True
    End Function

    ''' <summary>
    ''' Loads the preview for the copied file. Videos go through Copy10Frames, which strips the
    ''' extension from sName. Images are redrawn into a fresh bitmap of the same size, and the
    ''' file-backed bitmap is disposed so the image file is not held open. The copy goes to
    ''' SetThumbnailCapture with sName unchanged, such as "logo.png", which SaveThumb later turns
    ''' into "logo.jpg".
    ''' </summary>
    Private Sub CreateThumbnail(ByVal sFullName As String, ByVal sName As String)
        Select Case eSelectedType
            Case FileType.Video
                If Copy10Frames(sFullName, sName) Then
                    lblFramePercentage.Visible = True
                    lblFramePercentage.Text = FramePosition.ToString & "%"
                Else
                    Exit Sub
                End If
            Case FileType.Image
                Dim bError As Boolean = False

                Try
                    Dim bmpNewframe As New Bitmap(sFullName)
                    If bmpNewframe Is Nothing = False Then
                        Dim bmpCombine As New Bitmap(bmpNewframe.Width, bmpNewframe.Height)
                        Dim g As Graphics = Graphics.FromImage(bmpCombine)
                        If g Is Nothing = False Then
                            With g
                                .CompositingQuality = CompositingQuality.HighSpeed
                                .SmoothingMode = SmoothingMode.HighSpeed
                                .InterpolationMode = InterpolationMode.Low
                                .CompositingMode = CompositingMode.SourceOver
                                .PixelOffsetMode = PixelOffsetMode.HighSpeed
                            End With
                            g.DrawImage(bmpNewframe, 0, 0, bmpNewframe.Width, bmpNewframe.Height)
                            g.Dispose()
                            g = Nothing
                        End If
                        bmpNewframe.Dispose()
                        bmpNewframe = Nothing

                        Call SetThumbnailCapture(bmpCombine, sName)
                    End If
                Catch ex As Exception
                    Call Add2_lstStatus("Could not build thumbnail image from SRC image.", True)
                    bError = True
                End Try
                If bError = True Then
                    Exit Sub
                Else
                    btnNxt_copy.Enabled = True
                End If
        End Select
    End Sub


    ''' <summary>
    ''' Finds a display by name, ignoring case and surrounding spaces, and returns its width through
    ''' iWidth. The first match decides: a positive width returns True, otherwise -1 and False. A
    ''' null entry met before the match, an empty name or no list also give -1 and False. When
    ''' nothing matches, iWidth is unchanged and False is returned.
    ''' </summary>
    Private Function GetSignWidthFromName(ByVal sDisplayName As String, ByRef iWidth As Integer) As Boolean
        If sDisplayName.Trim <> "" Then
            If Displays Is Nothing = False Then
                Dim bFound As Boolean = False
                Dim _Display As clsDisplaySurface
                For Each _Display In Displays
                    If _Display Is Nothing = False Then
                        If _Display.DisplayName.Trim.ToUpper = sDisplayName.Trim.ToUpper Then
                            bFound = True
                            If _Display.Sign_Width > 0 Then
                                iWidth = _Display.Sign_Width
                                Return True
                            Else
                                iWidth = -1
                                Return False
                            End If
                        End If
                    Else
                        iWidth = -1
                        Return False
                    End If
                    If bFound Then Exit For
                Next
            Else
                iWidth = -1
                Return False
            End If
        Else
            iWidth = -1
            Return False
        End If
    End Function

    ''' <summary>
    ''' Turns a packed four-character code into text. Each pass masks the low eight bits into one
    ''' character and shifts the next byte down, so the least significant byte becomes the first
    ''' character.
    ''' </summary>
    Private Function FourCCToString(fourcc As Integer) As String
        Dim ch As Byte
        Dim s As String = ""
        For i = 0 To 3
            ch = CByte(fourcc And &HFF)
            s = s & Chr(ch)
            fourcc >>= 8
        Next
        Return s
    End Function


    ''' <summary>
    ''' Builds the video preview strip. A display ratio above 3 asks for 4 frames, capped at 80 high
    ''' unless the display is under 80 high; otherwise 1 frame. After waiting on the extractor's
    ''' global flags, each frame is copied into bTiles, tiled into one 24-bit image, and passed to
    ''' SetThumbnailCapture. Empty arguments, a missing file, extractor failure, timeout, an
    ''' exception or an unreadable frame give False.
    ''' </summary>
    Private Function Copy10Frames(ByVal VideoPath As String, ByVal FileName As String) As Boolean
        If VideoPath = "" Then Exit Function
        If FileName = "" Then Exit Function

        '[X] first we need to check if we will have multiple sample frames
        '    if the selected display has a ratio greater than 3:1, we will create 4 sample frames

        '   FrameHeight must be less than 90/4
        If iSelectedDisplayIndex >= 0 Then
            If Displays Is Nothing = False Then
                If Displays.Length > iSelectedDisplayIndex Then
                    If Displays(iSelectedDisplayIndex) Is Nothing = False Then
                        If Displays(iSelectedDisplayIndex).Sign_Width > 0 And Displays(iSelectedDisplayIndex).Sign_Height > 0 Then
                            '   The ideal thumbnail is 90x80
                            Dim dSDRatio As Decimal = CDec(Displays(iSelectedDisplayIndex).Sign_Width / Displays(iSelectedDisplayIndex).Sign_Height)
                            ' Example: a 1920x360 display has ratio 5.33, so 4 frames at most 80
                            ' high are requested. A 1920x1080 display (1.78) takes 1 frame, with
                            ' the size limits left as they were.
                            If dSDRatio > 3 Then
                                '[X] Sample multiple frames
                                iNumberOfFrames = 4
                                If Displays(iSelectedDisplayIndex).Sign_Height < 80 Then
                                    iFrameWidth = 0
                                    iFrameHeight = 0
                                Else
                                    iFrameWidth = 0
                                    iFrameHeight = 80
                                End If
                            Else
                                iNumberOfFrames = 1
                            End If
                        End If
                    End If
                End If
            End If
        End If

        Call Add2_lstStatus("Extracting Sample Frames...", False)
        Call Add2_lstStatus("Passed " & FileName, False)

        Dim _extract_frame As Bitmap = Nothing
        Dim bError As Boolean = False

        Dim fil As String = VideoPath

        If File.Exists(fil) Then
            Call Add2_lstStatus("Attempting to extract sample frames..", False)
            ' The message flag is cleared before extraction, so only messages from this run are
            ' echoed in the wait below.
            glob_FrmExtractor_MessageReady = False
            glob_mrFrameExtractor.setFrameMaxHeight(iFrameHeight)
            glob_mrFrameExtractor.setFrameMaxWidth(iFrameWidth)
            glob_mrFrameExtractor.preserveAlpha = True

            Try
                glob_mrFrameExtractor.clearFrames()
                glob_mrFrameExtractor.ExtractFrames(fil, iNumberOfFrames)
            Catch ex As Exception
                bError = True
                If ex.Message IsNot Nothing Then LOG.AddMSG("Copy10Frames: " & ex.Message.ToString, True)
            End Try

            If bError = False Then
                '   Wait for the frame extractor to return a value
                glob_FrmExtractor_Working = True
                dtStartTimeoutCountingFromHere = Now
                Do Until glob_FrmExtractor_Working = False Or glob_FrmExtractor_Failed = True Or Now > dtStartTimeoutCountingFromHere.AddSeconds(10)
                    If glob_FrmExtractor_MessageReady = True Then
                        dtStartTimeoutCountingFromHere = Now
                        glob_FrmExtractor_MessageReady = False
                        Call Add2_lstStatus(glob_FrmExtractor_Message)
                    End If
                Loop

                ' Failure and timeout both reset the shared flags for the next extraction and
                ' replace the Next button with Exit.
                If glob_FrmExtractor_Failed = True Then
                    Call Add2_lstStatus("Error Capturing Frame.", True)
                    btn_Exit.Visible = True
                    btnNxt_copy.Visible = False
                    glob_FrmExtractor_Working = False
                    glob_FrmExtractor_Message = ""
                    glob_FrmExtractor_MessageReady = False
                    If _extract_frame Is Nothing = False Then _extract_frame.Dispose()
                    Return False
                ElseIf glob_FrmExtractor_Working = True Then
                    Call Add2_lstStatus("Error Capturing Frame. Timeout of 15 seconds reached.", True)
                    btn_Exit.Visible = True
                    btnNxt_copy.Visible = False
                    glob_FrmExtractor_Working = False
                    glob_FrmExtractor_Message = ""
                    glob_FrmExtractor_MessageReady = False
                    If _extract_frame Is Nothing = False Then _extract_frame.Dispose()
                    Return False
                Else
                    Dim iFrames As Integer = 0
                    ' Preserve keeps any existing tiles, so the loop below can dispose each one
                    ' before replacing it.
                    If bTiles Is Nothing OrElse bTiles.Length < iNumberOfFrames Then ReDim Preserve bTiles(iNumberOfFrames - 1)

                    For iFrames = 0 To iNumberOfFrames - 1
                        Dim frameToDraw As Bitmap = Nothing
                        Try
                            frameToDraw = New Bitmap(glob_mrFrameExtractor.getFrame(iFrames))
                        Catch ex As Exception
                            bError = True
                            If ex.Message IsNot Nothing Then Call Add2_lstStatus(ex.Message.ToString, False)
                        End Try

                        If frameToDraw Is Nothing = False And bError = False Then
                            If frameToDraw.Width > 1 And frameToDraw.Height > 1 Then
                                Call Add2_lstStatus("Source frame #" & iFrames.ToString & " size= " & frameToDraw.Width.ToString & "x" & frameToDraw.Height.ToString, False)
                                Dim _SampleFrameSize As New Size(frameToDraw.Width, frameToDraw.Height)
                                If bTiles(iFrames) Is Nothing Then
                                    ' Each tile is a fresh bitmap at the frame's own size, and the
                                    ' temporary frame copy is disposed right away. An older tile
                                    ' at the same index is disposed before being replaced.
                                    bTiles(iFrames) = New Bitmap(frameToDraw, _SampleFrameSize)
                                    frameToDraw.Dispose()
                                Else
                                    bTiles(iFrames).Dispose()
                                    bTiles(iFrames) = New Bitmap(frameToDraw, _SampleFrameSize)
                                    frameToDraw.Dispose()
                                End If
                                _SampleFrameSize = Nothing
                            End If
                        Else
                            Call Add2_lstStatus("Frame[" & iFrames.ToString & "] Failed", False)
                            If frameToDraw Is Nothing = False Then frameToDraw.Dispose()
                            If _extract_frame Is Nothing = False Then _extract_frame.Dispose()
                            Return False
                        End If
                    Next
                    iFrames = 0

                    If bTiles(0) Is Nothing = False Then
                        Dim _FrameHeight As Integer = bTiles(0).Height
                        Dim _FrameWidth As Integer = bTiles(0).Width
                        Call Add2_lstStatus("Extracted frame size is " & bTiles(0).Width.ToString & "x" & bTiles(0).Height.ToString, False)

                        SampleFrameSize.X = 0
                        SampleFrameSize.Y = 0
                        SampleFrameSize.Width = bTiles(0).Width
                        SampleFrameSize.Height = bTiles(0).Height

                        Dim g As Graphics = Nothing
                        If _FrameHeight > 0 And _FrameWidth > 0 Then

                            Dim Ratio As Decimal = Nothing
                            Ratio = (_FrameWidth / _FrameHeight)


                            ' The first frame's shape picks the layout: frames more than four
                            ' times wider than tall are stacked vertically, others side by side.
                            ' Example: four 142x80 frames (ratio 1.78) give a 568x80 strip; four
                            ' 400x80 frames (ratio 5) give a 400x320 column. Each tile gets a
                            ' light grey outline drawn just inside its right and bottom edges.
                            If Ratio > 4 Then
                                '[x] Create our combined frame
                                _extract_frame = New Bitmap(bTiles(0).Width, bTiles(0).Height * iNumberOfFrames, Imaging.PixelFormat.Format24bppRgb)
                                Call Add2_lstStatus("Combined Image is " & _extract_frame.Width.ToString & "x" & _extract_frame.Height.ToString, False)
                                g = Graphics.FromImage(_extract_frame)
                                If g Is Nothing = False Then
                                    With g
                                        .CompositingQuality = CompositingQuality.HighSpeed
                                        .SmoothingMode = SmoothingMode.HighSpeed
                                        .InterpolationMode = InterpolationMode.Low
                                        .CompositingMode = CompositingMode.SourceOver
                                        .PixelOffsetMode = PixelOffsetMode.HighSpeed
                                    End With

                                    For iFrames = 0 To iNumberOfFrames - 1
                                        If bTiles(iFrames) Is Nothing = False Then
                                            g.DrawImageUnscaled(bTiles(iFrames), New Point(0, bTiles(iFrames).Height * iFrames))
                                            g.DrawRectangle(Pens.LightGray, New Rectangle(0, (bTiles(iFrames).Height * iFrames), bTiles(iFrames).Width - 2, bTiles(iFrames).Height - 2))
                                        End If
                                    Next
                                End If
                            Else
                                '[x] Create our combined frame
                                _extract_frame = New Bitmap((bTiles(0).Width * iNumberOfFrames), bTiles(0).Height, Imaging.PixelFormat.Format24bppRgb)
                                Call Add2_lstStatus("Combined Image is " & _extract_frame.Width.ToString & "x" & _extract_frame.Height.ToString, False)
                                g = Graphics.FromImage(_extract_frame)
                                If g Is Nothing = False Then
                                    With g
                                        .CompositingQuality = CompositingQuality.HighSpeed
                                        .SmoothingMode = SmoothingMode.HighSpeed
                                        .InterpolationMode = InterpolationMode.Low
                                        .CompositingMode = CompositingMode.SourceOver
                                        .PixelOffsetMode = PixelOffsetMode.HighSpeed
                                    End With

                                    For iFrames = 0 To iNumberOfFrames - 1
                                        If bTiles(iFrames) Is Nothing = False Then
                                            g.DrawImageUnscaled(bTiles(iFrames), New Point(bTiles(iFrames).Width * iFrames, 0))
                                            g.DrawRectangle(Pens.LightGray, New Rectangle(bTiles(iFrames).Width * iFrames, 0, bTiles(iFrames).Width - 2, bTiles(iFrames).Height - 2))
                                        End If
                                    Next
                                End If
                            End If
                        End If
                        '   Release the graphics object
                        If g Is Nothing = False Then
                            g.Dispose()
                            g = Nothing
                        End If
                    Else
                        Return False
                    End If

                    '   Clean up the array
                    Dim i As Integer = 0
                    ' Every tile is released and the array dropped, so the next call starts with a
                    ' new array.
                    For i = 0 To bTiles.Length - 1
                        If bTiles(i) Is Nothing = False Then
                            bTiles(i).Dispose()
                            bTiles(i) = Nothing
                        End If
                    Next
                    bTiles = Nothing
                    i = 0

                    '   Save the captured frame
                    If _extract_frame Is Nothing = False Then

                        btnNxt_copy.Enabled = True
                        ' Drops the extension: "intro.mp4" becomes "intro.jpg".
                        Dim sTmpFileName = System.IO.Path.GetFileNameWithoutExtension(FileName)
                        ' SetThumbnailCapture copies the strip into picBoxWide and disposes the
                        ' bitmap it was given.
                        Call SetThumbnailCapture(_extract_frame, sTmpFileName & ".jpg")

                        sTmpFileName = Nothing
                        _extract_frame.Dispose()
                        _extract_frame = Nothing

                        Return True
                    Else
                        LOG.AddMSG(Now & " frmImport:CopyFrame: " & fil & " -FrameGrab Failed", False)
                        btnNxt_copy.Enabled = False
                        Return False
                    End If

                End If
            Else
                Call Add2_lstStatus("Error during frame extraction. See Log", False)
                If _extract_frame Is Nothing = False Then _extract_frame.Dispose()
            End If
        Else
            LOG.AddMSG(Now & " frmImport:CopyFrame- File=" & fil & " -Error: Video was not copied correctly.", False)
            btnNxt_copy.Enabled = False
            Return False
        End If

    End Function

    ''' <summary>
    ''' Makes a fixed 90x81 JPEG thumbnail from one extracted frame for the batch video path, saved
    ''' in the Thumbs folder as FileName.jpg with no preview. Wide displays (ratio above 3) set the
    ''' extractor's size cap as in Copy10Frames; other displays keep the cap from earlier calls. An
    ''' exception, a timeout, a null frame, or a frame 1 pixel wide or high returns False.
    ''' </summary>
    Private Function Copy1Frame(ByVal VideoPath As String, ByVal FileName As String) As Boolean
        If VideoPath = "" Then Return False
        If FileName = "" Then Return False

        Call Add2_lstStatus("Extracting Sample Frame...", False)
        Call Add2_lstStatus("Passed [" & FileName & "]", False)

        Dim _frame_grab As Bitmap = Nothing
        Dim fil As String = VideoPath

        If File.Exists(fil) Then

            Try
                '[X] first we need to check if we will have multiple sample frames
                '    if the selected display has a ratio greater than 3:1, we will create 4 sample frames

                '   FrameHeight must be less than 90/4
                Call Add2_lstStatus("Attempting to extract a sample frame..", False)
                If iSelectedDisplayIndex >= 0 Then
                    If Displays Is Nothing = False Then
                        If Displays.Length > iSelectedDisplayIndex Then
                            If Displays(iSelectedDisplayIndex) Is Nothing = False Then
                                If Displays(iSelectedDisplayIndex).Sign_Width > 0 And Displays(iSelectedDisplayIndex).Sign_Height > 0 Then
                                    '   The ideal thumbnail is 90x80
                                    Dim dSDRatio As Decimal = CDec(Displays(iSelectedDisplayIndex).Sign_Width / Displays(iSelectedDisplayIndex).Sign_Height)
                                    If dSDRatio > 3 Then
                                        '[X] Sample multiple frames
                                        iNumberOfFrames = 4
                                        If Displays(iSelectedDisplayIndex).Sign_Height < 80 Then
                                            iFrameWidth = 0
                                            iFrameHeight = 0
                                        Else
                                            iFrameWidth = 0
                                            iFrameHeight = 80
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

                glob_mrFrameExtractor.setFrameMaxWidth(iFrameWidth)
                glob_mrFrameExtractor.setFrameMaxHeight(iFrameHeight)
                glob_mrFrameExtractor.preserveAlpha = True

                glob_FrmExtractor_MessageReady = False
                glob_mrFrameExtractor.clearFrames()
                ' The extractor is asked for a single frame with the argument 33. Its boolean
                ' result is only logged; the wait below decides the outcome.
                If glob_mrFrameExtractor.ExtractFrame(fil, 33) = True Then
                    Call Add2_lstStatus("Extraction TRUE", False)
                Else
                    Call Add2_lstStatus("Extraction FALSE", True)
                End If

                '   Wait for the frame extractor to return a value
                glob_FrmExtractor_Working = True
                dtStartTimeoutCountingFromHere = Now
                Do Until glob_FrmExtractor_Working = False Or glob_FrmExtractor_Failed = True Or Now > dtStartTimeoutCountingFromHere.AddSeconds(10)
                    If glob_FrmExtractor_MessageReady = True Then
                        dtStartTimeoutCountingFromHere = Now
                        glob_FrmExtractor_MessageReady = False
                        Call Add2_lstStatus(glob_FrmExtractor_Message)
                    End If
                Loop

                ' A Working flag still set after the wait means the 10-second limit ran out. A
                ' Failed flag ends the wait early but is not tested here, so the frame read below
                ' decides the outcome.
                If glob_FrmExtractor_Working = True Then
                    '  Has to be a timeout
                    Call Add2_lstStatus("Error Capturing Frame. Timeout of 15 seconds reached.", True)
                    btn_Exit.Visible = True
                    btnNxt_copy.Visible = False
                    glob_FrmExtractor_MessageReady = False
                    glob_FrmExtractor_Message = ""
                    Return False
                Else
                    '   Display the captured frame
                    Dim newframeA As Bitmap = Nothing
                    Try
                        newframeA = New Bitmap(glob_mrFrameExtractor.getFrame(0))
                    Catch ex As Exception
                        If ex.Message IsNot Nothing Then Call Add2_lstStatus(ex.Message.ToString, False)
                    End Try

                    If newframeA Is Nothing = False Then
                        If newframeA.Width > 1 And newframeA.Height > 1 Then
                            Call Add2_lstStatus("Source frame #1 size= " & newframeA.Width.ToString & "x" & newframeA.Height.ToString, False)

                            '   Manipulate the captured frame
                            Dim _SampleFrameSize As New Size(90, 81)
                            Dim bmpCombineA As New Bitmap(90, 81)
                            Dim gA As Graphics = Graphics.FromImage(bmpCombineA)

                            ' Frames at least 90 wide are cropped to their central 90 columns and
                            ' top 81 rows. Narrower frames are stretched to fill 90x81.
                            If newframeA.Width >= _SampleFrameSize.Width And gA Is Nothing = False Then
                                With gA
                                    .CompositingQuality = CompositingQuality.HighSpeed
                                    .SmoothingMode = SmoothingMode.HighSpeed
                                    .InterpolationMode = InterpolationMode.Low
                                    .CompositingMode = CompositingMode.SourceOver
                                    .PixelOffsetMode = PixelOffsetMode.HighSpeed
                                End With

                                Dim _leftbound As Integer = CInt((newframeA.Width - _SampleFrameSize.Width) / 2)
                                Dim desRect As New Rectangle(0, 0, _SampleFrameSize.Width, _SampleFrameSize.Height)
                                Dim srcRect As New Rectangle(_leftbound, 0, _SampleFrameSize.Width, _SampleFrameSize.Height)
                                ' Graphics.DrawImage takes the destination rectangle before the
                                ' source rectangle. So the frame is read from srcRect and written
                                ' to desRect: for a 320-wide frame, columns 115 to 204 and rows 0
                                ' to 80 land at 0,0 of the 90x81 thumbnail.
                                gA.DrawImage(newframeA, desRect, srcRect, GraphicsUnit.Pixel)
                            Else
                                '   _SampleFrameSize.Width is wider than the screen
                                gA.DrawImage(newframeA, 0, 0, _SampleFrameSize.Width, _SampleFrameSize.Height)
                            End If

                            newframeA.Dispose()
                            gA.Dispose()
                            gA = Nothing
                            _SampleFrameSize = Nothing

                            If MediaDir.EndsWith("\") = False Then
                                MediaDir = MediaDir & "\"
                            End If

                            If Directory.Exists(MediaDir & "\Thumbs") = False Then
                                Directory.CreateDirectory(MediaDir & "\Thumbs")
                            End If

                            bmpCombineA.Save(MediaDir & "\Thumbs\" & FileName & ".jpg", Imaging.ImageFormat.Jpeg)
                            bmpCombineA.Dispose()

                            Return True
                        Else
                            Return False
                        End If
                    Else
                        Call Add2_lstStatus("Extract BMP was NOTHING", True)
                        Return False
                    End If

                End If

            Catch ex As Exception
                Call Add2_lstStatus("Error Capturing Frame.", True)
                If ex.Message IsNot Nothing Then Call Add2_lstStatus(ex.Message.ToString, True)
                Return False
            End Try

        Else
            LOG.AddMSG(Now & " frmImport:CopyFrame- File=" & fil & " -File does not exist", False)
            btnNxt_copy.Enabled = False
            Return False
        End If
    End Function

    ''' <summary>
    ''' Makes a 90x81 JPEG thumbnail for an image file in the Thumbs folder. An image taller than 81
    ''' is first redrawn at height 81 and width 90 times its aspect ratio. The result, or the
    ''' original if it was 81 or less high, is then cropped to its central 90 columns and top 81
    ''' rows. Empty arguments, a missing file or a failed replace give False.
    ''' </summary>
    Private Function CopyImgtoThumbnail(ByVal ImgPath As String, ByVal FileName As String) As Boolean
        If ImgPath.Trim = "" Then Exit Function
        If FileName.Trim = "" Then Exit Function

        If File.Exists(ImgPath.Trim) = False Then Exit Function

        Dim _Size As New Size(90, 81)

        Dim _HoldBMP As New Bitmap(ImgPath.Trim)
        If _HoldBMP Is Nothing = False Then

            If _HoldBMP.Height > _Size.Height Then
                'Create a frame that is the height of the desired ratio
                Dim iScale As Decimal = (_HoldBMP.Width / _HoldBMP.Height)
                If iScale < 0 Then iScale = 1
                Dim bmpCombine As New Bitmap(CInt(_Size.Width * iScale), _Size.Height)
                Dim _gtemp As Graphics = Graphics.FromImage(bmpCombine)

                If _gtemp Is Nothing = False Then
                    With _gtemp
                        .CompositingQuality = CompositingQuality.HighSpeed
                        .SmoothingMode = SmoothingMode.HighSpeed
                        .InterpolationMode = InterpolationMode.Low
                        .CompositingMode = CompositingMode.SourceOver
                        .PixelOffsetMode = PixelOffsetMode.HighSpeed
                    End With

                    Dim desRect As New Rectangle(0, 0, bmpCombine.Width, bmpCombine.Height)
                    Dim srcRect As New Rectangle(0, 0, _HoldBMP.Width, _HoldBMP.Height)
                    _gtemp.DrawImage(_HoldBMP, desRect, srcRect, GraphicsUnit.Pixel)
                    _gtemp.Dispose()
                    _gtemp = Nothing
                End If
                _HoldBMP.Dispose()
                _HoldBMP = New Bitmap(bmpCombine)
                bmpCombine.Dispose()
            End If

            Dim bmpNewSize As New Bitmap(_Size.Width, _Size.Height)
            Dim g As Graphics = Graphics.FromImage(bmpNewSize)
            Dim _LeftBound As Integer = 0
            ' An image 90 or fewer pixels wide keeps a left bound of 0, so the crop reads from its
            ' left edge.
            If _HoldBMP.Width > _Size.Width Then
                _LeftBound = CInt((_HoldBMP.Width - _Size.Width) / 2)
                If _LeftBound < 0 Then _LeftBound = 0
            End If

            If g Is Nothing = False Then
                With g
                    .CompositingQuality = CompositingQuality.HighSpeed
                    .SmoothingMode = SmoothingMode.HighSpeed
                    .InterpolationMode = InterpolationMode.Low
                    .CompositingMode = CompositingMode.SourceOver
                    .PixelOffsetMode = PixelOffsetMode.HighSpeed
                End With
                Dim desRect As New Rectangle(0, 0, _Size.Width, _Size.Height)
                Dim srcRect As New Rectangle(_LeftBound, 0, _Size.Width, _Size.Height)
                g.DrawImage(_HoldBMP, desRect, srcRect, GraphicsUnit.Pixel)
                g.Dispose()
                g = Nothing
            End If

            _HoldBMP.Dispose()


            If MediaDir.EndsWith("\") = False Then MediaDir = MediaDir & "\"
            If Directory.Exists(MediaDir & "\Thumbs") = False Then
                Directory.CreateDirectory(MediaDir & "\Thumbs")
            End If

            ' An existing thumbnail is replaced. A failure in deleting or saving it returns
            ' False.
            If File.Exists(MediaDir & "\Thumbs\" & FileName & ".jpg") Then
                Try
                    File.Delete(MediaDir & "\Thumbs\" & FileName & ".jpg")
                    bmpNewSize.Save(MediaDir & "\Thumbs\" & FileName & ".jpg", Imaging.ImageFormat.Jpeg)
                    bmpNewSize.Dispose()
                Catch ex As Exception
                    bmpNewSize.Dispose()
                    Return False
                End Try
            Else
                bmpNewSize.Save(MediaDir & "\Thumbs\" & FileName & ".jpg", Imaging.ImageFormat.Jpeg)
                bmpNewSize.Dispose()
            End If
            Return True
        End If
    End Function

    ''' <summary>
    ''' Loads a frame into picBoxWide so the user can position it under picCap, and records where
    ''' SaveThumb will write the thumbnail. The frame is copied into the box and the bitmap passed
    ''' in is disposed, so callers must not use it afterwards. The box keeps the frame's aspect
    ''' ratio while it grows to picDST's height or shrinks to fit picDST, and is centred on picCap
    ''' along its longer side.
    ''' </summary>
    Private Sub SetThumbnailCapture(ByVal Frame As Bitmap, ByVal DST_Bitmap_Path As String)
        'HANDLE THE DIRECTORY NAME CHANGING....
        '   Ensure sending a properly sized frame

        Dim NewLoc As New Point
        Call Add2_lstStatus("Setting Thumbnail Image", False)

        Dim PicBoxSz As Size = Frame.Size
        If PicBoxSz.Width < 0 Or Frame.Size.Height < 0 Then
            Call Add2_lstStatus("Passed Frame size is invalid!", True)
            Exit Sub
        End If

        picBoxWide.Size = Frame.Size
        picBoxWide.Image = New Bitmap(Frame)
        Frame.Dispose()
        Frame = Nothing

        PicBoxSz = picBoxWide.Size

        '   make sure the WIDE Box is BIGGER Than the destination
        If picBoxWide.Height < picDST.Height Then
            ' Grows one pixel of height per pass and recomputes the width from the ratio of the
            ' current size.
            Do While picBoxWide.Height < picDST.Height
                Dim iRatio As Double = PicBoxSz.Width / PicBoxSz.Height
                '   Increase the height and width of the wide by 1
                PicBoxSz.Height += 1
                PicBoxSz.Width = CInt(PicBoxSz.Height * iRatio)
                picBoxWide.Size = PicBoxSz
            Loop
        Else
            ' Shrinking stops as soon as either the height or the width fits within picDST.
            Do Until picBoxWide.Height <= picDST.Height Or picBoxWide.Width <= picDST.Width
                Dim iRatio As Double = PicBoxSz.Width / PicBoxSz.Height
                '   Decrease the height and width of the wide by 1
                PicBoxSz.Height -= 1
                PicBoxSz.Width = CInt(PicBoxSz.Height * iRatio)
                picBoxWide.Size = PicBoxSz
            Loop
            picBoxWide.Invalidate()
            picBoxWide.Update()
        End If

        '   We need to center the hoverover box around the bigger box
        If picBoxWide.Width > picBoxWide.Height Then
            '   Widescreen
            NewLoc.Y = (picCap.Location.Y)
            ' Centring example: a 568-wide box over a 90-wide picCap shifts left by CInt(478 / 2)
            ' = 239, which puts picCap over the middle of the box. Tall boxes are shifted up in
            ' the same way.
            Dim _Shift As Integer = CInt((picBoxWide.Width - picCap.Width) / 2)
            NewLoc.X = (picCap.Location.X - _Shift)
        Else
            '   Verticle screen
            NewLoc.X = (picCap.Location.X)
            Dim _Shift As Integer = CInt((picBoxWide.Height - picCap.Height) / 2)
            NewLoc.Y = (picCap.Location.Y - _Shift)
        End If

        picBoxWide.Location = NewLoc
        ' DST_Bitmap_Path is a file name appended to ThumbDir. For images it still carries the
        ' source extension until SaveThumb replaces it with .jpg.
        SRC_Media_Thumb = ThumbDir & DST_Bitmap_Path

    End Sub

    ''' <summary>
    ''' Outlines picCap with four one-pixel labels brought to the front, so the frame stays visible
    ''' above picBoxWide while it is dragged. The bottom and right lines sit at Top + Height and
    ''' Left + Width, just outside picCap.
    ''' </summary>
    Private Sub DrawBox()

        With lbltop
            .Height = 1
            .Width = picCap.Width
            .Top = picCap.Top
            .Left = picCap.Left
            .BringToFront()
        End With

        With lblBottom
            .Height = 1
            .Width = picCap.Width
            .Top = (picCap.Top + picCap.Height)
            .Left = picCap.Left
            .BringToFront()
        End With

        With lblLeft
            .Height = picCap.Height
            .Width = 1
            .Top = picCap.Top
            .Left = picCap.Left
            .BringToFront()
        End With

        With lblRight
            .Height = picCap.Height
            .Width = 1
            .Top = picCap.Top
            .Left = (picCap.Left + picCap.Width)
            .BringToFront()
        End With


    End Sub

    Private Sub btnSaveThumb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveThumb.Click

        Call SaveThumb()

    End Sub

    ''' <summary>
    ''' Saves what the user framed. picBoxWide's image is redrawn at the box's displayed height, and
    ''' the region under picCap is cut out at picCap's offset from the box. The result is saved as
    ''' JPEG at SRC_Media_Thumb, replacing any existing file, and delete or save errors are only
    ''' logged. Video imports then show the loop and background options before SetButtonFace applies
    ''' the result.
    ''' </summary>
    Private Sub SaveThumb()
        If SRC_Media_Thumb = "" Then Exit Sub

        '   Need to use picCap to select the portion of the picture
        '       that we want to save.  First draw it onto a bitmap
        Dim picThumbnail = New Bitmap(picCap.Width, picCap.Height)
        Dim tmpg As Graphics = Graphics.FromImage(picThumbnail)

        If tmpg Is Nothing Then Exit Sub

        Dim desRect As New Rectangle(0, 0, picCap.Width, picCap.Height)

        With tmpg
            .CompositingQuality = CompositingQuality.HighSpeed
            .SmoothingMode = SmoothingMode.HighSpeed
            .InterpolationMode = InterpolationMode.Low
            .CompositingMode = CompositingMode.SourceOver
            .PixelOffsetMode = PixelOffsetMode.HighSpeed
        End With


        ' Example: a 568x80 image shown 120 high is redrawn at CInt(120 x 7.1) = 852 by 120 before
        ' the picCap region is cut from it.
        Dim _Ratio As Double = picBoxWide.Image.Width / picBoxWide.Image.Height
        Dim iScaleRatio As Double = (picBoxWide.Image.Height / picBoxWide.Height)

        Dim _DstWide As Integer = CInt(picBoxWide.Height * _Ratio)
        Dim _DstHigh As Integer = (picBoxWide.Height)

        Dim picTmp As New Bitmap(_DstWide, _DstHigh)
        Dim _gtemp As Graphics = Graphics.FromImage(picTmp)

        If _gtemp Is Nothing = False Then
            With _gtemp
                .CompositingQuality = CompositingQuality.HighSpeed
                .SmoothingMode = SmoothingMode.HighSpeed
                .InterpolationMode = InterpolationMode.Low
                .CompositingMode = CompositingMode.SourceOver
                .PixelOffsetMode = PixelOffsetMode.HighSpeed
            End With
            Dim _AdjDestRect As New Rectangle(0, 0, _DstWide, _DstHigh)
            Dim _AdjSrcRect As New Rectangle(0, 0, picBoxWide.Image.Width, picBoxWide.Image.Height)
            _gtemp.DrawImage(picBoxWide.Image, _AdjDestRect, _AdjSrcRect, GraphicsUnit.Pixel)

            _gtemp.Dispose()
            _gtemp = Nothing
        End If

        Dim _DMTop As Integer = picCap.Location.Y - picBoxWide.Location.Y
        Dim _DMLeft As Integer = picCap.Location.X - picBoxWide.Location.X

        Dim srcRect As Rectangle
        If iScaleRatio > 0 Then
            srcRect = New Rectangle(_DMLeft, _DMTop, picCap.Width, picCap.Height)
        Else
            srcRect = New Rectangle(0, 0, picCap.Width, picCap.Height)
        End If
        ' DrawImage takes the destination first, so picTmp is read at srcRect. With the box at X
        ' = -323 and picCap at X = 280, that means columns 603 to 692.
        tmpg.DrawImage(picTmp, desRect, srcRect, GraphicsUnit.Pixel)

        tmpg.Dispose()
        tmpg = Nothing
        picTmp.Dispose()
        picTmp = Nothing

        If Directory.Exists(ThumbDir) = False Then
            Directory.CreateDirectory(ThumbDir)
        End If

        'Delete this line to allow for saving of the thumbnail as a .png
        '   This will make the button images much less pixelated.
        Dim fiThumb As New FileInfo(SRC_Media_Thumb)
        ' Any non-JPEG extension, such as the .png left by an image import, is swapped for .jpg
        ' because the file is always saved as JPEG.
        If fiThumb.Extension.ToUpper <> ".JPG" Then
            SRC_Media_Thumb = fiThumb.DirectoryName.ToString & "\" & System.IO.Path.GetFileNameWithoutExtension(fiThumb.FullName) & ".jpg"

        End If


        If File.Exists(SRC_Media_Thumb) Then
            Try
                File.Delete(SRC_Media_Thumb)
            Catch ex As Exception
                If ex.Message IsNot Nothing Then
                    LOG.AddMSG("frmImport->SaveThumb-> Error Deleting Thumbnail Image " & ex.Message.ToString, True)
                Else
                    LOG.AddMSG("frmImport->SaveThumb-> Error Deleting Thumbnail Image []", True)
                End If

            End Try
        End If

        Try
            picThumbnail.Save(SRC_Media_Thumb, System.Drawing.Imaging.ImageFormat.Jpeg)
            picThumbnail.Dispose()
            picThumbnail = Nothing
        Catch ex As Exception

            If ex.Message IsNot Nothing Then
                LOG.AddMSG("frmImport->SaveThumb 2-> Error Deleting Thumbnail Image " & ex.Message.ToString, True)
            Else
                LOG.AddMSG("frmImport->SaveThumb 2-> Error Deleting Thumbnail Image []", True)
            End If

        End Try

        If eSelectedType = FileType.Video Then
            cbox_Loop.Visible = True
            cbox_ShowBug.Visible = True
        End If

        Call SetButtonFace()
    End Sub

    Private Sub btnSetButtonFace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetButtonFace.Click
        Call SetButtonFace()
    End Sub

    ''' <summary>
    ''' Applies the finished import to the button the form was opened from. Both the ucMediaBtn
    ''' control found for iSelectedButtonTagNumber and the matching MediaButtons entry get the
    ''' copied path, label, thumbnail and Clip_Behaviour settings, with images forced to loop.
    ''' Nothing happens with no display, no control found or no thumbnail file. On success the
    ''' preview image is released and the form disposed.
    ''' </summary>
    Private Sub SetButtonFace()

        If sSelectedDisplay = "" Then Exit Sub

        Dim fiSrcMedia As FileInfo
        Dim tmpucBtn As New ucMediaBtn
        If glob_Find_ucMediaButton(tmpucBtn, iSelectedButtonTagNumber) Then
            If tmpucBtn Is Nothing = False Then
                If File.Exists(SRC_Media_Thumb) = False Then
                    LOG.AddMSG("frmImport->SetButtonFace-> Thumbnail Image does not exist in Thumbs Directory", True)
                Else
                    tmpucBtn.LoopAlways = glob_ProgramSettings.Clip_Behaviour.LoopMedia
                    tmpucBtn.ShowBug = glob_ProgramSettings.Clip_Behaviour.ShowOnBackgroundLayer
                    tmpucBtn.TransitionName = glob_ProgramSettings.Clip_Behaviour.TransitionName
                    tmpucBtn.TransitionCurve = glob_ProgramSettings.Clip_Behaviour.TransitionCurve
                    tmpucBtn.TransitionDuration = glob_ProgramSettings.Clip_Behaviour.TransitionDuration
                    tmpucBtn.RenderAudio = glob_ProgramSettings.Clip_Behaviour.RenderAudio
                    tmpucBtn.ResizeMethod = glob_ProgramSettings.Clip_Behaviour.ResizeMethod

                    picBoxWide.Image.Dispose()

                    fiSrcMedia = New FileInfo(SRC_Media_Orig)

                    tmpucBtn.ChannelColor = glob_GetIDColorFromName(sSelectedDisplay.Trim.ToUpper)

                    If eSelectedType = FileType.Image Then
                        cbox_Loop.Visible = False
                        cbox_ShowBug.Visible = False
                        tmpucBtn.LoopAlways = True
                    Else
                        tmpucBtn.LoopAlways = glob_ProgramSettings.Clip_Behaviour.LoopMedia
                    End If

                    ' iSelectedButtonTagNumber is used directly as the array index here, so it
                    ' must lie within MediaButtons.
                    glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).VideoDestination = sSelectedDisplay.Trim.ToUpper
                    glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).ShowOnBackgroundLayer = glob_ProgramSettings.Clip_Behaviour.ShowOnBackgroundLayer
                    tmpucBtn.ShowBug = glob_ProgramSettings.Clip_Behaviour.ShowOnBackgroundLayer
                    tmpucBtn.ThumbNailLabel = fiSrcMedia.Name.Replace(fiSrcMedia.Extension, "")

                    ' The path is rebuilt from MediaDir and the source name, which is where
                    ' CopyFile put the copy.
                    glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Path = MediaDir & fiSrcMedia.Name
                    Select Case eSelectedType
                        Case FileType.Image
                            glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type = clsMediaButton.SRCTypes.Image
                            glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).LoopMedia = True
                            tmpucBtn.MediaType = ucMediaBtn.SRCTypes.Image
                        Case FileType.Video
                            cbox_Loop.Visible = True
                            cbox_ShowBug.Visible = True
                            glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Type = clsMediaButton.SRCTypes.Video
                            glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).LoopMedia = glob_ProgramSettings.Clip_Behaviour.LoopMedia
                            tmpucBtn.MediaType = ucMediaBtn.SRCTypes.Video
                    End Select

                    glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).ThumbnailPath = SRC_Media_Thumb
                    tmpucBtn.ThumbNailPath = SRC_Media_Thumb
                    glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).TransitionName = glob_ProgramSettings.Clip_Behaviour.TransitionName
                    glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).TransitionCurve = glob_ProgramSettings.Clip_Behaviour.TransitionCurve
                    glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).TransitionDuration = glob_ProgramSettings.Clip_Behaviour.TransitionDuration
                    glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).RenderAudio = glob_ProgramSettings.Clip_Behaviour.RenderAudio
                    glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).AutoCloseAtEnd = glob_ProgramSettings.Clip_Behaviour.AutoCloseAtEnd
                    glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).AutoStart = glob_ProgramSettings.Clip_Behaviour.AutoStart
                    glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).ClipStopMethod = glob_ProgramSettings.Clip_Behaviour.ClipStopMethod
                    glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).ResizeMethod = glob_ProgramSettings.Clip_Behaviour.ResizeMethod

                    '- Assign GUID to button to allow for uniqueness and not related to collection item
                    If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).ButtonGUID.Trim = "" Then
                        glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).ButtonGUID = Guid.NewGuid.ToString
                    End If

                    Me.Dispose()
                    Me.Close()
                End If
            End If
        End If
    End Sub

    Private Sub btnSelectDisplay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectDisplay.Click
        ' Advances the wizard one tab when a display is selected, except during quick import.
        If lstbx_Displays.SelectedIndex <> -1 AndAlso bQuickImport = False Then
            tabImportWizard.SelectedIndex = tabImportWizard.SelectedIndex + 1
        End If
    End Sub

    Private Sub btnNxt_copy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNxt_copy.Click
        ' Jumps two tabs ahead of the current one.
        tabImportWizard.SelectedIndex = tabImportWizard.SelectedIndex + 2
    End Sub

    ''' <summary>
    ''' Records the grab point in picBoxWide's own coordinates. MouseMove reports positions relative
    ''' to the box as it moves, so adding the difference to Top and Left keeps that point under the
    ''' cursor.
    ''' </summary>
    Private Sub picBoxWide_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picBoxWide.MouseDown
        iMseOrig_X = e.X
        iMseOrig_Y = e.Y
        bDragging = True
    End Sub

    Private Sub picBoxWide_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picBoxWide.MouseMove
        If bDragging = True Then
            Cursor = Cursors.SizeAll
            picBoxWide.Top = picBoxWide.Top + (e.Y - iMseOrig_Y)
            picBoxWide.Left = picBoxWide.Left + (e.X - iMseOrig_X)
        End If
    End Sub

    Private Sub picBoxWide_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picBoxWide.MouseUp
        bDragging = False
    End Sub

    Private Sub btnZ2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZ2.Click
        '   Make everything bigger
        Dim iRatio As Double = picBoxWide.Image.Width / picBoxWide.Image.Height
        ' Zooms in by 10 pixels of width, with the height following the image ratio. Example: a
        ' ratio of 7.1 at width 300 becomes 310 wide and CInt(310 / 7.1) = 44 high.
        picBoxWide.Width += 10

        picBoxWide.Height = CInt(picBoxWide.Width / iRatio)

    End Sub

    Private Sub btnZ1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZ1.Click
        '   Make everything Smaller
        Dim iRatio As Double = picBoxWide.Image.Width / picBoxWide.Image.Height
        ' Zooming out only happens while the width is above 100, so the box stops shrinking once
        ' it reaches about that width.
        If picBoxWide.Width > 100 Then
            picBoxWide.Width -= 10
            picBoxWide.Height = CInt(picBoxWide.Width / iRatio)
        End If

    End Sub

    ''' <summary>
    ''' Returns a new bitmap at half the source's width and height, such as 320x240 to 160x120, with
    ''' CInt rounding. The source is copied first, and the copy, the intermediate and the graphics
    ''' object are disposed. The caller owns the returned bitmap, and the source itself is left
    ''' untouched.
    ''' </summary>
    Private Function ScaleBMP(ByVal SRCPic As Bitmap) As Bitmap

        Dim resultBitmap As Bitmap
        Dim tmpg As Graphics
        Dim Scale As Single = 0.5

        Dim bmpDesintation As Bitmap = New Bitmap(SRCPic)
        resultBitmap = New Bitmap(CInt(bmpDesintation.Width * Scale), CInt(bmpDesintation.Height * Scale))

        If resultBitmap Is Nothing Then
            Return Nothing
        Else
            tmpg = Graphics.FromImage(resultBitmap)
        End If
        If tmpg Is Nothing = False Then
            With tmpg
                .CompositingQuality = CompositingQuality.HighSpeed
                .SmoothingMode = SmoothingMode.HighSpeed
                .InterpolationMode = InterpolationMode.Low
                .CompositingMode = CompositingMode.SourceOver
                .PixelOffsetMode = PixelOffsetMode.HighSpeed
            End With

            tmpg.DrawImage(bmpDesintation, 0, 0, resultBitmap.Width + 1, resultBitmap.Height + 1)
            tmpg.Dispose()
            tmpg = Nothing
            ScaleBMP = New Bitmap(resultBitmap)
        Else
            Return Nothing
        End If

        Scale = Nothing
        bmpDesintation.Dispose()
        bmpDesintation = Nothing

        resultBitmap.Dispose()
        resultBitmap = Nothing

    End Function

    Private Sub btn_Exit_Click(sender As Object, e As EventArgs) Handles btn_Exit.Click
        ' Exit closes and disposes the form without importing further.
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub TabPage1_Click(sender As Object, e As EventArgs) Handles TabPage1.Click

    End Sub
End Class
