' Imports media files the user picks into the media directory and attaches them to media buttons,
' running as a wizard form driven from its Shown event. ShownImport shows the format help, then
' display selection, then file selection; the chosen display's index and size, the file type and
' the button tag number are kept in fields that later steps read. A single file goes through
' CopyFile, which copies it, checks the video data rate or image size, and builds a frame strip or
' image preview that the user drags and zooms behind the fixed picCap box until SaveThumb writes
' the JPEG and SetButtonFace fills in the button. Several files go through BatchCopy and then get
' a small centred 90x81 thumbnail each, written straight to the Thumbs folder. All of this runs on
' the UI thread and posts progress lines to lstStatus as it goes.
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Diagnostics
Imports System.IO
Imports DxPlay

Public Class frmImport

    ''' <summary>
    ''' The numeric values only act as tags here. SelectFile closes the form for Template and None,
    ''' so only Video and Image ever reach an import.
    ''' </summary>
    Enum FileType As Integer
        Video = 1
        Image = 2
        Template = 3
        None = 255
    End Enum
    ''' <summary>
    ''' Tag number of the media button the import is for, with -1 meaning none. SetButtonFace uses
    ''' it directly as the index into glob_ButtonPage.MediaButtons, and AddToAvailableButton starts
    ''' its search for a free slot from it.
    ''' </summary>
    Private _iSelectedButtonTagNumber As Integer = -1
    ''' <summary>
    ''' Display name picked in diaSelectDisplay, trimmed and upper-cased. When it is empty, the
    ''' batch paths show a 'From Existing' message instead of attaching buttons, and SetButtonFace
    ''' does nothing.
    ''' </summary>
    Private _sSelectedDisplay As String = ""
    ''' <summary>
    ''' Index into Displays for the chosen display. Import_SelectDestination sets it, and the copy,
    ''' frame-extraction and batch steps read it. It stays -1 if no display was resolved.
    ''' </summary>
    Private iSelectedDisplayIndex As Integer = -1
    ''' <summary>
    ''' Width and height of the chosen sign: the target rectangle that GetImageSpecs shrinks
    ''' oversized images into.
    ''' </summary>
    Private sSelectedDisplaySize As Size
    Private sSelectedVideoSRC As String = ""
    ''' <summary>
    ''' Stays None unless InitializeValues receives a real tag, and None makes SelectFile close the
    ''' form.
    ''' </summary>
    Private eSelectedType As FileType = FileType.None

    ''' <summary>
    ''' Must be called before the form is shown, because ShownImport and everything after it read
    ''' both values. With a tag of -1 the type is not stored, so on a fresh form it stays None and
    ''' SelectFile closes the form instead of importing; the later steps therefore do not run with a
    ''' -1 tag.
    ''' </summary>
    Public Sub InitializeValues(iSelectedButtonTag As Integer, FileType As FileType)
        _iSelectedButtonTagNumber = iSelectedButtonTag
        If Not _iSelectedButtonTagNumber = -1 Then
            eSelectedType = FileType
        End If
    End Sub


#Region "Setup"
    ''' <summary>
    ''' MediaDir is reset from the trimmed clip directory setting on every load. ThumbDir is built
    ''' from it straight away, before any step appends a trailing backslash, so ThumbDir only names
    ''' a Thumbs subfolder when the setting already ends in one.
    ''' </summary>
    Private Sub frmImport_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        'On the capture thumbnail page user will drag a box around the area to save as thumbnail and image will save when 'save thumbnail' is pressed
        MediaDir = glob_ProgramSettings.ClipDirectory.Trim
        ThumbDir = MediaDir & "Thumbs\"
    End Sub
    Private Sub frmImport_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
        ' Mono raises Shown before ShowDialog runs its loop (.NET raises it from within), and a form
        ' closed before that loop runs makes ShowDialog throw: the import runs inside the loop.
        BeginInvoke(New MethodInvoker(AddressOf ShownImport))
    End Sub
    ''' <summary>
    ''' Runs the three wizard steps in order. The display must be chosen before the file, because
    ''' the copy and frame-extraction steps size their output from iSelectedDisplayIndex and
    ''' sSelectedDisplaySize. A False from Import_SelectDestination ends the sequence before the
    ''' file dialog opens.
    ''' </summary>
    Private Sub ShownImport()
        Import_ShowFormatHelp()
        If Import_SelectDestination() Then

            SelectFile()
        End If


    End Sub
    ''' <summary>
    ''' Returns True only when a display was picked and its index points at a non-Nothing entry of
    ''' Displays; in that case sSelectedDisplaySize is also filled in. Every other outcome returns
    ''' False. The form closes itself only when InventoryDisplays fails; on a cancel or a bad index
    ''' it stays open.
    ''' </summary>
    Private Function Import_SelectDestination() As Boolean

        If Not InventoryDisplays() Then
            Me.Close()
            Return False
        Else
            Dim diaResult As System.Windows.Forms.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Using dia As New IxmeVik.diaSelectDisplay
                diaResult = dia.ShowDialog(Me)
                If diaResult = System.Windows.Forms.DialogResult.Cancel Then
                    Return False
                Else
                    ' The chosen name is normalised to trimmed upper case, the same form later
                    ' stored as the button's VideoDestination.
                    _sSelectedDisplay = dia.lstbx_Displays.Text.Trim.ToUpper
                    dia.Close()
                    dia.Dispose()
                End If
            End Using
            If String.IsNullOrEmpty(_sSelectedDisplay) Or diaResult = System.Windows.Forms.DialogResult.Cancel Then
                Return False
            Else
                'Get selected display
                If Not String.IsNullOrEmpty(_sSelectedDisplay) Then
                    ' glob_GetDisplayIndexFromName maps the name to a Displays index; a negative
                    ' result fails the checks below.
                    iSelectedDisplayIndex = glob_GetDisplayIndexFromName(_sSelectedDisplay)
                Else
                    Return False
                End If

                'Declare selected display
                If Not iSelectedDisplayIndex < 0 Then
                    If Not Displays Is Nothing Then
                        If Displays.Length > iSelectedDisplayIndex Then
                            If Not Displays(iSelectedDisplayIndex) Is Nothing Then
                                ' Sign_Width and Sign_Height become the resize target for images
                                ' over the pixel limit in GetImageSpecs.
                                sSelectedDisplaySize = New Size(Displays(iSelectedDisplayIndex).Sign_Width, Displays(iSelectedDisplayIndex).Sign_Height)
                                Return True
                            Else
                                Return False
                            End If
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If


            End If
        End If

    End Function
    ''' <summary>
    ''' Shows the format help dialog modally, only when the ShowImportFormatHelp user setting is
    ''' True. Display selection cannot start until it is closed.
    ''' </summary>
    Private Sub Import_ShowFormatHelp()
        If My.Settings.ShowImportFormatHelp = True Then
            Using dia As New IxmeVik.diaImportFormat
                dia.ShowDialog(Me)
                dia.Close()
                dia.Dispose()
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Opens the file picker filtered by eSelectedType. One chosen file goes to SingleFileImport
    ''' and several go to MultiFileImport. Template and None close the form before the dialog
    ''' appears, and so does any dismissal result. The dialog is created on first use and reused
    ''' afterwards, with its options set again on each call.
    ''' </summary>
    Private Sub SelectFile()
        ' Inside an instance method Me cannot be Nothing, so only IsDisposed decides whether
        ' anything runs.
        If Me Is Nothing Or Me.IsDisposed Then

        Else

            ' Outlines picCap before any preview exists, so the capture frame is on top when the
            ' preview appears under it.
            DrawBox()
            Add2_lstStatus("Open SRC File..")

            If _OpenfileDialog Is Nothing Then
                _OpenfileDialog = New OpenFileDialog
            End If
            ' AutoUpgradeEnabled False keeps the older dialog style. Multiselect True is what lets
            ' MultiFileImport receive more than one path.
            _OpenfileDialog.AutoUpgradeEnabled = False
            _OpenfileDialog.ShowHelp = True
            _OpenfileDialog.Multiselect = True
            _OpenfileDialog.InitialDirectory = "C:\"
            ' RestoreDirectory puts the process working directory back after the dialog closes, so
            ' where the user browsed does not affect later relative paths.
            _OpenfileDialog.RestoreDirectory = True
            Select Case eSelectedType
                Case FileType.Video
                    ' Only these six extensions are offered, and CopyFile recognises the same six
                    ' and runs the data-rate check on them.
                    _OpenfileDialog.Filter = ("Video Files|*.avi;*.wmv;*.mpg;*.mov;*.mp4;*.mkv")
                Case FileType.Image
                    ' These three extensions match the ones CopyFile sends through GetImageSpecs.
                    _OpenfileDialog.Filter = ("Image Files|*.bmp;*.jpg;*.png")
                Case FileType.Template
                    Me.Close()
                    Me.Dispose()
                    Exit Sub
                Case FileType.None
                    Me.Close()
                    Me.Dispose()
                    Exit Sub
            End Select

            Dim diaResult As System.Windows.Forms.DialogResult = _OpenfileDialog.ShowDialog(Me)

            ' Only these four results abort the import; OK, and any result not listed here,
            ' continue to the import.
            If diaResult = System.Windows.Forms.DialogResult.No Or diaResult = System.Windows.Forms.DialogResult.Cancel Or diaResult = System.Windows.Forms.DialogResult.Ignore Or diaResult = System.Windows.Forms.DialogResult.Abort Then
                Me.Close()
                Me.Dispose()
                Exit Sub
            End If

            ' A FileNames array of length zero falls through both branches, and the form stays
            ' open with nothing imported.
            If Not _OpenfileDialog.FileNames Is Nothing Then
                If _OpenfileDialog.FileNames.Length = 1 Then
                    SingleFileImport(_OpenfileDialog.FileNames(0))
                ElseIf _OpenfileDialog.FileNames.Length > 1 Then
                    MultiFileImport(_OpenfileDialog.FileNames)
                End If
            End If

            diaResult = Nothing

        End If
    End Sub
    ''' <summary>
    ''' Imports one chosen file. It stores the trimmed path in SRC_Media_Orig, copies and checks it
    ''' with CopyFile using the overwrite prompt and the ten-frame preview, then attaches it to the
    ''' first free button from the selected tag onward. A missing file, a blank path or an empty
    ''' argument closes the form. A CopyFile failure ends the import here, with the reason already
    ''' in lstStatus.
    ''' </summary>
    Private Sub SingleFileImport(ByRef sImportThis As String)

        If Not String.IsNullOrEmpty(sImportThis) Then
            ' Any path containing "._" anywhere is rejected, not only file names that start with
            ' it, so a folder name containing that pair also blocks the file.
            If sImportThis.Contains("._") Then
                Add2_lstStatus("Selected File is Apple Thumbnail Sytem File.", True)
                Exit Sub
            End If
            If Not sImportThis.Trim = "" And Not sImportThis.Contains("._") Then
                ' This is the form field that SetButtonFace later reads for the button label and
                ' the library path.
                SRC_Media_Orig = (sImportThis.Trim)

                If Not System.IO.File.Exists(SRC_Media_Orig) Then
                    Me.Close()
                    Me.Dispose()
                    Exit Sub
                End If
                If CopyFile(SRC_Media_Orig) Then
                    If Not (Me Is Nothing Or Me.IsDisposed) Then
                        If Not Displays Is Nothing Then
                            If Displays.Length > iSelectedDisplayIndex Then
                                ' A button is made only for a sign with a positive width and
                                ' height; otherwise the problem is only logged.
                                If Displays(iSelectedDisplayIndex).Sign_Width > 0 And Displays(iSelectedDisplayIndex).Sign_Height > 0 Then


                                    Dim file As IO.FileInfo = Nothing
                                    If IO.File.Exists(SRC_Media_Orig) Then
                                        Try
                                            file = New IO.FileInfo(SRC_Media_Orig)
                                        Catch ex As Exception
                                            file = Nothing
                                        End Try
                                        If Not file Is Nothing And Not SRC_Media_Orig = "" Then
                                            If Not String.IsNullOrEmpty(file.Extension) Then
                                                ' The label is the file name with the extension text
                                                ' removed by Replace, so clip.mp4 gives clip.
                                                ' Replace removes every occurrence, so a.mp4.mp4
                                                ' gives a.
                                                AddToAvailableButton(SRC_Media_Orig, file.Name.Replace(file.Extension, ""), eSelectedType, _sSelectedDisplay, _iSelectedButtonTagNumber)
                                            End If
                                        End If
                                    End If
                                Else
                                    'width and / or height returned bad data - won't open to target
                                    LOG.AddMSG("frmImport->SelectFile Width or Height returned 0", True)
                                End If
                            End If
                        Else
                            'Nevermind
                            Me.Hide()
                            Me.Close()
                        End If
                    End If
                End If
            Else
                Me.Close()
                Me.Dispose()
            End If
        Else
            Me.Close()
            Me.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Imports several files. BatchCopy first copies and checks each one, then this method walks
    ''' the list again by type, rebuilding a 90x81 thumbnail for each file from its original path
    ''' and attaching the files to free buttons. The first thumbnail failure exits without closing
    ''' the form. When no display name is set, a 'From Existing' message is shown instead of
    ''' attaching. A completed branch hides and closes the form.
    ''' </summary>
    Private Sub MultiFileImport(ByRef sFiles() As Object)
        If sFiles Is Nothing Then

        Else
            If sFiles.Length <= 0 Then

            Else
                Add2_lstStatus("Starting multi-file import...")
                ' A False here means a copy or path check failed partway. Files copied before the
                ' failure remain in the media directory.
                If BatchCopy(sFiles) Then
                    Add2_lstStatus("Batch Copy Success.")
                    ' Only Video and Image have follow-up work. For any other type the method ends
                    ' after BatchCopy and the form stays open.
                    If eSelectedType = FileType.Video Then
                        Add2_lstStatus("Extract sample frame from video...")

                        'Grab 1 Image
                        Dim sOrig As String = ""
                        'loop through the select files and create images
                        For Each sSingleFile In sFiles
                            ' CStr is needed because the array is typed Object; each element is a
                            ' full path from the file dialog.
                            sOrig = CStr(sSingleFile)
                            If System.IO.File.Exists(sOrig) And Not sOrig.Contains("._") Then
                                Dim file As IO.FileInfo = Nothing
                                Try
                                    file = New IO.FileInfo(sOrig)
                                Catch ex As Exception
                                    file = Nothing
                                End Try
                                If Not file Is Nothing Then
                                    If Not String.IsNullOrEmpty(file.Extension) Then
                                        ' Copy1Frame writes a 90x81 JPEG into the Thumbs folder,
                                        ' named after the file stem.
                                        If Not Copy1Frame(sOrig, file.Name.Replace(file.Extension, "")) Then
                                            Exit Sub
                                        End If
                                    End If
                                End If

                            End If
                        Next

                        'Attach to media buttons
                        If Not _sSelectedDisplay.Trim = "" Then
                            ' This second pass hands each still-existing file to
                            ' AddToAvailableButton, which points the new button at the same-named
                            ' copy in MediaDir rather than at the original path.
                            For Each sSingleFile In sFiles
                                sOrig = CStr(sSingleFile)
                                If System.IO.File.Exists(sOrig) Then
                                    Dim file As IO.FileInfo = Nothing
                                    Try
                                        file = New IO.FileInfo(sOrig)
                                    Catch ex As Exception
                                        file = Nothing
                                    End Try
                                    If Not String.IsNullOrEmpty(file.Extension) Then
                                        If Not file Is Nothing And Not sOrig = "" Then
                                            AddToAvailableButton(sOrig, file.Name.Replace(file.Extension, ""), eSelectedType, _sSelectedDisplay, _iSelectedButtonTagNumber)
                                        End If
                                    End If
                                End If
                            Next
                        Else
                            ' Shown when no display name is set, telling the user to attach the
                            ' copied files by hand.
                            Dim diaA As New diaMsgBox("Batch import Complete." & vbNewLine & "Please right click on an available button and Select 'From Existing'", "Import Complete", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                            If Me Is Nothing Or Me.IsDisposed Then Exit Sub
                            diaA.ShowDialog(Me)
                            diaA.Dispose()
                            Me.Close()

                        End If

                        Me.Hide()
                        Me.Close()


                    ElseIf eSelectedType = FileType.Image Then
                        ' Images get a 90x81 centre crop each, written to the Thumbs folder by
                        ' CopyImgtoThumbnail.
                        Add2_lstStatus("Draw thumbnails of Images...")
                        'Grab 1 image
                        Dim sOrig As String = ""
                        'loop through the select files and create images
                        For Each sSingleFile In sFiles
                            sOrig = CStr(sSingleFile)
                            If System.IO.File.Exists(sOrig) And Not sOrig.StartsWith("._") Then
                                Dim file As IO.FileInfo = Nothing
                                Try
                                    file = New IO.FileInfo(sOrig)
                                Catch ex As Exception
                                    file = Nothing
                                End Try
                                If Not file Is Nothing Then
                                    If Not String.IsNullOrEmpty(file.Extension) Then
                                        If Not CopyImgtoThumbnail(sOrig, file.Name.Replace(file.Extension, "")) Then
                                            Add2_lstStatus("Draw thumbnail failed", True)
                                            Exit Sub
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        If Not (Me Is Nothing Or Me.IsDisposed) Then
                            If Not _sSelectedDisplay = "" Then
                                ' The index is looked up again from the name. It equals
                                ' iSelectedDisplayIndex as long as _sSelectedDisplay has not
                                ' changed since Import_SelectDestination.
                                Dim index As Integer = glob_GetDisplayIndexFromName(_sSelectedDisplay)
                                If Not Displays Is Nothing And Not index < 0 Then
                                    If Displays.Length > index Then
                                        If Displays(index).Sign_Width > 0 And Displays(index).Sign_Height > 0 Then
                                            Dim thumbsize As New Size(Displays(index).Sign_Width, Displays(index).Sign_Height)
                                            'Attach Image to media button

                                            For Each sSingleFile In sFiles
                                                sOrig = CStr(sSingleFile)
                                                If System.IO.File.Exists(sOrig) Then
                                                    Dim file As IO.FileInfo = Nothing
                                                    Try
                                                        file = New IO.FileInfo(sOrig)
                                                    Catch ex As Exception
                                                        file = Nothing
                                                    End Try
                                                    If Not file Is Nothing And Not sOrig = "" Then
                                                        If Not String.IsNullOrEmpty(file.Extension) Then
                                                            AddToAvailableButton(sOrig, file.Name.Replace(file.Extension, ""), eSelectedType, _sSelectedDisplay, _iSelectedButtonTagNumber)
                                                        End If
                                                    End If
                                                End If
                                            Next

                                        Else
                                            'invalid sign dimension
                                        End If
                                    End If
                                Else
                                    ' With no usable display entry, the form closes without
                                    ' attaching the images.
                                    Me.Hide()
                                    Me.Close()
                                End If
                            Else
                                Dim diaA As New diaMsgBox("Batch import Complete." & vbNewLine & "Please right click on an available button and Select 'From Existing'", "Import Complete", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                                If Me Is Nothing Or Me.IsDisposed Then Exit Sub
                                diaA.ShowDialog(Me)
                                diaA.Dispose()
                                Me.Close()
                            End If

                            Me.Hide()
                            Me.Close()
                            Exit Sub
                        End If
                    End If
                Else
                    'Abort
                    Add2_lstStatus("Batch Copy Failed.", True)
                End If
            End If

        End If




    End Sub

#End Region

    ''' <summary>
    ''' Opens the library copy with DxPlay to read its frame size, average frame time and duration.
    ''' It checks pixels per frame against the model's limit and derives the average data rate from
    ''' file size and duration. It returns False for a missing or empty file, a player that cannot
    ''' be created or is still loading after ten seconds, a zero dimension, too many pixels or a
    ''' non-positive duration. A frame rate over 60 or a data rate over the model limit is only
    ''' reported, and the clip is still accepted with bAcceptable True. dClipDR receives the rounded
    ''' rate.
    ''' </summary>
    Private Function GetVideoDataRate(sFullFilePath As String, ByRef bAcceptable As Boolean, ByRef dClipDR As Double, ByRef sMessage As String) As Boolean
        'get file size, and video dimmensions
        'get file size and dimension, and video playback length to calculate bitrate
        'compare the bitrate to LAUNCHpad specs and dimension. Accept or Decline
        Add2_lstStatus("Calculating video specs...")
        Add2_lstStatus("Analyze [" & sFullFilePath & "]")

        Dim playback As DxPlay.DxPlay = Nothing
        Dim playback_FileSize As Long = 0
        If Not System.IO.File.Exists(sFullFilePath) Then
            Return False
        End If

        Dim file As IO.FileInfo = Nothing
        Try
            file = New IO.FileInfo(sFullFilePath)
        Catch ex As Exception
            file = Nothing
        End Try
        If file Is Nothing Then
            Add2_lstStatus("Error getting FileInfo", True)
            Return False
        End If

        ' The length is read once here and used for the data rate after the player has been
        ' released.
        playback_FileSize = file.Length
        If playback_FileSize <= 0 Then
            Add2_lstStatus("File Size was <= 0", True)
            Return False
        End If

        Try
            ' A constructor failure is swallowed and then reported as a missing player.
            playback = New DxPlay.DxPlay(sFullFilePath)
        Catch ex As Exception
            playback = Nothing
        End Try
        If playback Is Nothing Then
            Add2_lstStatus("Could not create DxPlay", True)
            Return False
        End If
        ' The wait pumps messages with Application.DoEvents, so the form stays responsive, and
        ' other UI handlers, including this form's buttons, can run while the clip loads.
        Dim startTime As DateTime = Now
        'Wait for loading, at most 10 seconds
        Do Until Not playback.getState = DxPlay.DxPlay.GraphState.Loading Or DateTime.Compare(Now, startTime.AddSeconds(10)) > 0
            Application.DoEvents()
        Loop
        ' If the state is still Loading after the loop, the ten-second limit ran out; the player
        ' is disposed before returning.
        If playback.getState = DxPlay.DxPlay.GraphState.Loading Then
            Add2_lstStatus("Timeout loading video..", True)
            playback.Dispose()
            Return False
        End If
        Dim vidDimensions As Size = playback.getVideoSize
        ' Integer product of width and height: the per-frame pixel count compared against the
        ' limit below.
        Dim vidSize As Integer = vidDimensions.Width * vidDimensions.Height
        Add2_lstStatus("Video dimention: " & vidDimensions.Width.ToString & "x" & vidDimensions.Height.ToString)
        If vidDimensions.Width <= 0 Or vidDimensions.Height <= 0 Then
            Add2_lstStatus("Clip dimension is invalid.", True)
            playback.Dispose()
            Return False
        End If

        ' Stays 0 when the configured model is none of the three, and a limit of 0 rejects every
        ' clip with a positive size.
        Dim maxAllowedPixelsPerFrame As Integer = 0
        If glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.MINI Then
            maxAllowedPixelsPerFrame = 2073600
        ElseIf glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.PRO_3G Then
            maxAllowedPixelsPerFrame = 2073600
        ElseIf glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.PRO_4k Then
            maxAllowedPixelsPerFrame = 8294400
        End If

        'Add wide screen aggregate so we don;t fail for 1920x1090 input or 2048x1080.. should be fine
        maxAllowedPixelsPerFrame = CInt(maxAllowedPixelsPerFrame + (maxAllowedPixelsPerFrame * 0.15))

        ' With the 15% margin, 2073600 becomes 2384640 and 8294400 becomes 9538560. A 2560x1440
        ' clip has 3686400 pixels, so it fails on MINI and PRO_3G and passes on PRO_4k.
        If vidSize > maxAllowedPixelsPerFrame Then
            Add2_lstStatus("Clip dimension exceeds max allowed size.", True)
            playback.Dispose()
            Return False
        End If

        ''frame rate
        Dim avgTimePerFrame As Double = playback.getAvgTimePerFrame
        ' Typed Object, so the comparison below is resolved at run time; 60 is the ceiling quoted
        ' in the message.
        Dim intMaxAllowedFrameRate As Object = 60
        Dim frameRate As Double = 1
        ' A zero or negative frame time leaves frameRate at 1 instead of dividing by zero. An
        ' average frame time of 0.04 gives 1 / 0.04 = 25.
        If avgTimePerFrame > 0 Then
            frameRate = 1 / avgTimePerFrame
        End If
        Add2_lstStatus("Calculated framerate: " & Math.Round(frameRate).ToString)

        ' Exceeding the frame-rate ceiling only adds an error line; the clip is not rejected.
        If frameRate > intMaxAllowedFrameRate Then
            Add2_lstStatus("Clip frame rate exceeds max allowed frame rate of " & intMaxAllowedFrameRate.ToString & "fps.", True)
        End If

        ''max data rate
        Dim maxAllowedDataRate As Double = 0
        ' Per-model limits in Mbps, compared against the computed rate below. An unknown model
        ' leaves 0, so every clip is reported as over the limit but is still accepted.
        If glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.MINI Then
            maxAllowedDataRate = 250
        ElseIf glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.PRO_3G Then
            maxAllowedDataRate = 250
        ElseIf glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.PRO_4k Then
            maxAllowedDataRate = 950
        End If

        ' A non-positive duration would make the division below meaningless, so it is checked
        ' before the arithmetic.
        Dim duration As Double = playback.getDuration
        If duration <= 0 Then
            Add2_lstStatus("Data rate calculation was negative", True)
            playback.Dispose()
            Return False
        End If
        ' The player is released here because nothing more is read from it.
        If Not playback Is Nothing Then
            playback.Dispose()
            playback = Nothing
        End If
        Dim fileSize As Long = playback_FileSize
        'Convert to bits
        fileSize = (fileSize * 8)
        'divide
        Dim dataRate As Double = CDbl(fileSize) / duration
        ' Bits divided by duration, then by one million. A 1,200,000,000-byte file with a duration
        ' of 30 gives 9,600,000,000 / 30 = 320,000,000, which is 320 Mbps: over the 250 limit of
        ' MINI and PRO_3G, within the 950 limit of PRO_4k.
        dataRate = (dataRate / 1000000) 'mbps
        dataRate = Math.Round(dataRate, 2) 'round to 2 digit
        dClipDR = dataRate
        ' Rounding to two places can turn a very small rate such as 0.004 into 0, which this check
        ' then treats as a failure.
        If dataRate <= 0 Then
            Add2_lstStatus("Data rate calculation was negative", True)
            Return False
        End If

        Add2_lstStatus("Data Rate: " & dataRate.ToString & " Mbps")


        ' Over the limit only warns; the clip is still accepted below.
        If dataRate > maxAllowedDataRate Then
            Add2_lstStatus("// Video should be converted before attempting import //", True)
        Else
            Add2_lstStatus("Data Rate: " & dataRate.ToString & " Mbps is acceptable")
        End If
        bAcceptable = True
        Return True

    End Function
    ''' <summary>
    ''' Compares a bit rate with the raw rate of the frames (Width times Height times FPS times
    ''' bitCount) and returns the ratio through dblReturnCompression. Any non-positive input returns
    ''' False and leaves the output untouched; FileSize is only checked for being positive. Example:
    ''' 100x100 at 25 fps and a bitCount of 24 gives 6,000,000, so a bitRate of 600,000 gives 0.1.
    ''' </summary>
    Private Function getVideoCompression(Width As Integer, Height As Integer, FileSize As Long, FPS As Double, bitCount As Short, bitRate As Integer, ByRef dblReturnCompression As Double) As Boolean

        If Width <= 0 Or Height <= 0 Or FileSize <= 0 Or FPS <= 0 Or bitCount <= 0 Or bitRate <= 0 Then
            Return False
        End If

        Dim dblDataSize As Double = (Width * Height * FPS * bitCount) 'size of each pic in bytes * fps 
        If dblDataSize <= 0 Then
            Return False
        End If

        Dim dblCompressionRate As Double = bitRate / dblDataSize


        dblReturnCompression = dblCompressionRate
        Return True
    End Function
#Region "Import"
    ''' <summary>
    ''' Fills this form's lstbx_Displays with the sign names from frmUI.mvp and selects the first
    ''' one. It returns False only when frmUI is aborting or the sign count is below 1. A name that
    ''' throws is skipped, so the list can be shorter than the count and the result is still True.
    ''' </summary>
    Private Function InventoryDisplays() As Boolean
        Dim bReturnVal As Boolean = False

        If frmUI.aborting Then
            Return bReturnVal
        End If

        'obtain the number of displays
        Dim iNumberOfDisplays As Integer = frmUI.mvp.getSignCount

        'make sure there are more than 0 displays
        If iNumberOfDisplays < 1 Then
            Return bReturnVal
        End If


        'add the channels to select display channel dialogue
        lstbx_Displays.Items.Clear()
        Dim iCntr As Integer = 0
        Dim iEndFor As Integer = (iNumberOfDisplays - 1)
        For iCntr = 0 To iEndFor
            Try
                lstbx_Displays.Items.Add(frmUI.mvp.getSignName(CShort(iCntr)))
            Catch ex As Exception
                'this display didn't exist. try to move on
            End Try
        Next
        Try
            ' Setting index 0 throws when no name was added; that is swallowed and the list is
            ' left with no selection.
            lstbx_Displays.SelectedIndex = 0
        Catch ex As Exception
            'nothing. there was no index 0
        End Try

        bReturnVal = True
        Return bReturnVal
    End Function

    ''' <summary>
    ''' Disposes the form as soon as closing starts, so a closed instance cannot be shown again and
    ''' each import needs a new frmImport.
    ''' </summary>
    Private Sub frmImport_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Me.Dispose()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Creates a clsMediaButton for a file already copied into MediaDir and hands it to
    ''' glob_ButtonAvailable. The file at sSrcPath must exist and a same-named file must exist in
    ''' MediaDir, or nothing is created. The first MediaButtons entry from iStartAtButton onward
    ''' whose SRC_Type is None and whose SRC_Path is empty supplies the ButtonItemNumber. If none is
    ''' free, a message is shown and the form closes. frmUI.RefreshCurrentTabOnly runs at the end
    ''' unless an early Exit Sub was taken.
    ''' </summary>
    Private Sub AddToAvailableButton(ByVal sSrcPath As String, ByVal sSrcFileName As String, ByVal BtnType As FileType, ByVal sDestinationSurface As String, Optional ByVal iStartAtButton As Integer = 0)


        Dim ErrorOcurred As Boolean = False

        ' Every text argument must be non-empty and the type must not be None.
        If Not sSrcPath = "" And Not sSrcFileName = "" And Not BtnType = FileType.None And Not sDestinationSurface.Trim = "" Then

            If File.Exists(sSrcPath) Then

                ' Adding the trailing backslash here changes MediaDir for every later step that
                ' builds paths from it.
                If Not MediaDir.EndsWith("\") Then
                    MediaDir = MediaDir & "\"
                End If

                Dim sDestPath As String = ""
                Dim srcFile As IO.FileInfo = Nothing

                Try
                    srcFile = New IO.FileInfo(sSrcPath)
                Catch ex As Exception
                    ErrorOcurred = True
                End Try

                If ErrorOcurred Then Exit Sub

                ' Only the source's file name is kept; the button points at the library copy, so
                ' sSrcPath itself only serves to check that the source still exists.
                sDestPath = MediaDir & srcFile.Name
                Add2_lstStatus("Creating a new button for [" & srcFile.Name & "]")
                srcFile = Nothing

                ' The library copy is required; if CopyFile did not produce it, no button is made.
                If File.Exists(sDestPath) Then
                    ' MediaButtons
                    Dim iAvailableButtonNumber As Integer = -1

                    If glob_ButtonPage Is Nothing Then
                    ElseIf glob_ButtonPage.MediaButtons Is Nothing Then
                    Else

                        ' Example: with iStartAtButton 3, entries 3 and 4 in use and entry 5
                        ' empty, the new button takes entry 5's ButtonItemNumber, which need not
                        ' equal 5.
                        For I_btnIndex As Integer = iStartAtButton To (glob_ButtonPage.MediaButtons.Length - 1)
                            If Not glob_ButtonPage.MediaButtons(I_btnIndex) Is Nothing Then
                                If glob_ButtonPage.MediaButtons(I_btnIndex).SRC_Type = clsMediaButton.SRCTypes.None And glob_ButtonPage.MediaButtons(I_btnIndex).SRC_Path = "" Then
                                    iAvailableButtonNumber = glob_ButtonPage.MediaButtons(I_btnIndex).ButtonItemNumber
                                    Exit For
                                End If
                            End If
                        Next
                    End If

                    If iAvailableButtonNumber > -1 Then
                        Dim newMB As New clsMediaButton
                        Select Case BtnType
                            Case FileType.Video
                                newMB.SRC_Type = clsMediaButton.SRCTypes.Video
                            Case FileType.Image
                                newMB.SRC_Type = clsMediaButton.SRCTypes.Image
                                ' Only images set LoopMedia here.
                                newMB.LoopMedia = True
                            Case Else
                                ' Template and None produce no button, and the refresh at the end
                                ' is skipped.
                                Exit Sub
                        End Select
                        With newMB
                            .ButtonItemNumber = iAvailableButtonNumber
                            .SRC_Path = sDestPath
                            ' Built from sSrcFileName, the extension-less name the callers pass,
                            ' so it names the same .jpg that Copy1Frame and CopyImgtoThumbnail
                            ' write under MediaDir's Thumbs folder.
                            .ThumbnailPath = MediaDir & "Thumbs\" & sSrcFileName & ".jpg"
                            .VideoDestination = sDestinationSurface.Trim.ToUpper
                        End With
                        glob_MediaButton_ApplyDefaultProperties(newMB)

                        'ADD new button to glob_buttonpage 
                        glob_ButtonAvailable(newMB, True)
                    Else
                        Dim diaA As New diaMsgBox("There was a problem finding an open button" & vbNewLine & "Please right click on an available button and Select 'From Existing'", "Issue Importing", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                        If Me Is Nothing Or Me.IsDisposed Then Exit Sub
                        If Not Me.IsDisposed Then
                            Try
                                diaA.ShowDialog(Me)
                            Catch ex As Exception

                            End Try
                        Else
                            Try
                                diaA.ShowDialog()
                            Catch ex As Exception

                            End Try
                        End If

                        diaA.Dispose()
                        Me.Close()
                    End If
                End If
            End If

        End If
        frmUI.RefreshCurrentTabOnly()

    End Sub
    ''' <summary>
    ''' Appends a line tagged [ERROR] or [INFO] to lstStatus, selects it so the list scrolls to the
    ''' newest line, and repaints at once. The import work runs on the UI thread, so without Update
    ''' the lines would only appear after the work finished. A Nothing message still adds the bare
    ''' tag.
    ''' </summary>
    Private Sub Add2_lstStatus(ByVal sMSG As String, Optional ByVal IsError As Boolean = False)
        Dim sOutput As String = ""
        If IsError Then
            sOutput = "[ERROR] "
        Else
            sOutput = "[INFO] "
        End If


        If Not sMSG Is Nothing Then
            sOutput = sOutput & sMSG
        End If
        lstStatus.Items.Add(sOutput)
        lstStatus.SelectedIndex = lstStatus.Items.Count - 1
        lstStatus.Update()
    End Sub
    ''' <summary>
    ''' Copies each path into MediaDir with CopyFile, skipping the overwrite prompt and asking for a
    ''' one-frame thumbnail, and after each good copy tries to attach a button. The first failure
    ''' aborts with False and leaves earlier copies in place. A Nothing or empty entry, or one
    ''' containing "._", also aborts the whole batch. True means every entry was copied; an empty
    ''' array also returns True.
    ''' </summary>
    Private Function BatchCopy(ByVal sSRCFiles() As String) As Boolean
        'a FAILURE will cause method to ABORT

        Dim ErrorOccured As Boolean = False
        If Not System.IO.Directory.Exists(MediaDir) Then
            Try
                System.IO.Directory.CreateDirectory(MediaDir)
            Catch ex As Exception
                ErrorOccured = True
            End Try

            If ErrorOccured Then
                Return False
            End If
        End If
        'Add trailing backslash
        Try
            ' The Try covers a Nothing MediaDir, on which EndsWith would throw.
            If Not MediaDir.EndsWith("\") Then
                MediaDir = MediaDir & "\"
            End If
        Catch ex As Exception
            ErrorOccured = True
        End Try

        If ErrorOccured Then
            Return False
        End If

        If Not sSRCFiles Is Nothing Then


            For Each sSingle As String In sSRCFiles 'these are full file paths

                If Not sSingle Is Nothing Then
                    If Not sSingle = "" And Not sSingle.Contains("._") Then

                        ' With ByPassOverWrite True, an existing library file of the same name is
                        ' reused as the copy, and CopyFile's size comparison then decides whether
                        ' it counts as a success.
                        If Not CopyFile(sSingle, True, 1) Then
                            'Copy Failed
                            Return False
                        Else
                            ' If Displays is Nothing, the form is hidden and closed and the batch
                            ' stops.
                            If Not Displays Is Nothing Then
                                If Displays.Length > iSelectedDisplayIndex Then
                                    If Displays(iSelectedDisplayIndex).Sign_Width > 0 And Displays(iSelectedDisplayIndex).Sign_Height > 0 Then

                                        Dim file As IO.FileInfo = Nothing
                                        ' SRC_Media_Orig here is the form field, not sSingle;
                                        ' CopyFile's parameter of the same name does not change
                                        ' it.
                                        If IO.File.Exists(SRC_Media_Orig) Then
                                            Try
                                                file = New IO.FileInfo(SRC_Media_Orig)
                                            Catch ex As Exception
                                                file = Nothing
                                            End Try
                                            If Not file Is Nothing And Not SRC_Media_Orig = "" Then
                                                If Not String.IsNullOrEmpty(file.Extension) Then
                                                    AddToAvailableButton(SRC_Media_Orig, file.Name.Replace(file.Extension, ""), eSelectedType, _sSelectedDisplay, _iSelectedButtonTagNumber)
                                                End If
                                            End If
                                        End If
                                    Else
                                        'WxH Invalid
                                        LOG.AddMSG("frmImport->SelectFile Width or Height returned 0", True)

                                    End If
                                End If
                            Else
                                Me.Hide()
                                Me.Close()
                                Return False
                            End If
                        End If
                    Else
                        'array item is empty (SNAFU)
                        Add2_lstStatus("Items in collection were nothing", True)
                        Return False
                    End If
                Else
                    'array item is empty (SNAFU)
                    Add2_lstStatus("Items in collection were nothing", True)
                    Return False
                End If
            Next

            Return True
        Else
            Add2_lstStatus("Passed array is NOTHING", True)
            Return False
        End If

    End Function
    ''' <summary>
    ''' Asks whether to replace a same-named file in MediaDir. On OK or Yes it clears a read-only
    ''' flag and deletes that file so CopyFile copies afresh; any other answer sets SkipThisFile. If
    ''' the dialog cannot be shown or the delete fails, it returns with SkipThisFile unchanged, and
    ''' CopyFile then keeps the existing library file because the destination still exists.
    ''' </summary>
    Private Sub OverwriteExistingFile(ByVal sPath As String, ByRef SkipThisFile As Boolean)
        Dim ErrOccured As Boolean = False
        Dim result As System.Windows.Forms.DialogResult
        Dim dia As New diaMsgBox("A File with this name exists in the media library." & vbNewLine & "OVERWRITE EXISTING FILE?", "File Exists", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
        If Me Is Nothing Or Me.IsDisposed Then Exit Sub
        Try
            result = dia.ShowDialog(Me)
        Catch ex As Exception
            ErrOccured = True
        End Try

        If ErrOccured Then
            Exit Sub
        End If

        Dim file As IO.FileInfo = Nothing

        Try
            file = New IO.FileInfo(sPath)
        Catch ex As Exception
            file = Nothing
        End Try
        If file Is Nothing Then
            Exit Sub
        End If
        'If DialogResult.OK or DialogResult.Yes, delete the existing file and copy new file
        If result = System.Windows.Forms.DialogResult.OK Or result = System.Windows.Forms.DialogResult.Yes Then

            If file.IsReadOnly Then
                Add2_lstStatus("File is Read-Only, Setting Attributes...")
                Try
                    ' The path is rebuilt as MediaDir plus the name, so only the name part of
                    ' sPath is used.
                    System.IO.File.SetAttributes(MediaDir & file.Name, System.IO.FileAttributes.Normal)
                Catch ex As Exception
                    'error handling on set attributes, security , etc
                    Add2_lstStatus("Error Setting Attributes...")
                End Try
            End If
            Try
                Add2_lstStatus("Deleting Current File...")
                System.IO.File.Delete(MediaDir & file.Name)
            Catch ex As Exception
                ErrOccured = True
            End Try
            If ErrOccured Then
                'error deleting the dst file
                Add2_lstStatus("Error Deleting Current File...")
                LOG.AddMSG("Error Deleting Current File " & MediaDir & file.Name, False)
                Exit Sub
            End If
        Else
            SkipThisFile = True
        End If

    End Sub
    ''' <summary>
    ''' Copies a source file into MediaDir under the same name and confirms the copy has the
    ''' source's size. It then runs the per-type check (data rate for the six video extensions,
    ''' pixel limit for .bmp, .jpg and .png) and builds the preview with CreateThumbnail, returning
    ''' False at the first failed step. The parameter SRC_Media_Orig shadows the form field of that
    ''' name, so the field is neither read nor changed here. iNumberOfThumbNails is 10 for a single
    ''' import and 1 from BatchCopy.
    ''' </summary>
    Private Function CopyFile(ByVal SRC_Media_Orig As String, Optional ByVal ByPassOverWrite As Boolean = False, Optional ByVal iNumberOfThumbNails As Integer = 10) As Boolean
        'Start MediaLibrary import to MediaDir
        Dim SkipThisFile As Boolean = False
        Dim ErrorOccured As Boolean = False
        If SRC_Media_Orig = "" Then
            Return False
        End If

        If Not System.IO.File.Exists(SRC_Media_Orig) Then
            Return False
        End If


        Add2_lstStatus("Opened File " & SRC_Media_Orig)
        lstStatus.Update()

        Dim oSRC_FileInfo As IO.FileInfo = Nothing
        Dim SRC_FileSize As Long
        Try
            oSRC_FileInfo = New IO.FileInfo(SRC_Media_Orig)

        Catch ex As Exception
            oSRC_FileInfo = Nothing
        End Try
        If oSRC_FileInfo Is Nothing Then
            Add2_lstStatus("Failed to get FileInfo", True)
            Return False
        End If
        SRC_FileSize = -1

        Try
            SRC_FileSize = oSRC_FileInfo.Length
        Catch ex As Exception
            SRC_FileSize = -1
        End Try

        ' FileInfo.Length throws for a missing file; that case becomes -1 and is rejected here
        ' together with empty files.
        If SRC_FileSize <= 0 Then
            Add2_lstStatus("Failed to get File Size", True)
            Return False
        End If

        If SRC_FileSize <= 0 Then
            Add2_lstStatus("Source File has a size of 0 or negative!", True)
            Return False
        End If
        Add2_lstStatus("Src file size is " & SRC_FileSize.ToString)
        Add2_lstStatus("Copying...")

        ' Repaints the form so the status lines are visible before the copy, which can take a
        ' while on the UI thread.
        Me.Update()

        ' The paths are compared ignoring letter case, so this matches a source written as
        ' MediaDir & name in any case.
        If String.Equals(MediaDir & oSRC_FileInfo.Name, SRC_Media_Orig, StringComparison.OrdinalIgnoreCase) Then 'Mediadir comes from cglobals
            Add2_lstStatus("Source file and destination are the same!", True)
            Add2_lstStatus("Use the option 'Use Exiting' rather than 'Import New'")
            Me.Update()
            Return False
        End If

        'Check that media directory exists
        If Not System.IO.Directory.Exists(MediaDir) Then
            Try
                System.IO.Directory.CreateDirectory(MediaDir)
            Catch ex As Exception
                ErrorOccured = True
            End Try
            If ErrorOccured Then
                Add2_lstStatus("Failed to Create Directory " & MediaDir, True)
                Return False
            End If
        End If

        'check if file with that name already exists, if so need to ask user if they want to overwrite. override exists will let us just assume they want to overwrite (in the case of doing a multi drop).
        'This process only checks the destination (media dir) not the source (it assumes the source exists.. Check earlier in the code)
        'if file with same name exists in dst dir, and over write is not bypassed, send to overwrite procedure. Set skip this file to TRUE if user choses not to over write
        If System.IO.File.Exists(MediaDir & oSRC_FileInfo.Name) And Not ByPassOverWrite Then
            ' With ByPassOverWrite False the user decides; a No leaves the library file untouched
            ' and fails the import.
            OverwriteExistingFile(MediaDir & oSRC_FileInfo.Name, SkipThisFile)
            If SkipThisFile Then
                Return False
            End If
        End If


        'Copy File from original source to media library
        Dim fileout As FileIO.UIOption
        ' AllDialogs shows the system copy progress and error dialogs. Cancelling in them raises
        ' an exception, which lands in the Catch below.
        fileout = FileIO.UIOption.AllDialogs
        ' If the destination still exists here (bypass set, or the delete failed), no copy is made
        ' and the existing file is checked in its place.
        If Not System.IO.File.Exists(MediaDir & oSRC_FileInfo.Name) Then
            Try
                FileIO.FileSystem.CopyFile(SRC_Media_Orig, MediaDir & oSRC_FileInfo.Name, fileout)
                fileout = Nothing
            Catch ex As Exception
                If Not ex.Message Is Nothing Then
                    LOG.AddMSG("frmImport->CopyFile [DST Does Not Exist - Copy] " & ex.Message.ToString, True)
                Else
                    LOG.AddMSG("frmImport->CopyFile [DST Does Not Exist - Copy] No Exception Message", True)
                End If
                ' A failed or cancelled copy hides and closes the whole form, not only this step.
                Me.Hide()
                Me.Close()
                ErrorOccured = True
            End Try
            If ErrorOccured Then

                Return False
            End If
        End If

        Dim vDST_FileInfo As IO.FileInfo = Nothing
        Dim VDST_FileSize As Long

        'Check DST file info
        Try
            vDST_FileInfo = New IO.FileInfo(MediaDir & oSRC_FileInfo.Name)
        Catch ex As Exception
            vDST_FileInfo = Nothing
        End Try
        If vDST_FileInfo Is Nothing Then
            Add2_lstStatus("ERROR getting file info for " & MediaDir & oSRC_FileInfo.Name, True)
            Return False
        End If

        'check the file size
        VDST_FileSize = -1
        Try
            VDST_FileSize = vDST_FileInfo.Length
        Catch ex As Exception
            VDST_FileSize = -1
        End Try
        If VDST_FileSize <= 0 Then
            Add2_lstStatus("ERROR getting file size for " & MediaDir & oSRC_FileInfo.Name, True)
            Return False
        End If

        Add2_lstStatus("New file size is " & VDST_FileSize.ToString)
        ' Sizes are compared as the copy check: a 10,485,760-byte source must give a
        ' 10,485,760-byte library file. Any difference fails the import, although the copy stays
        ' in MediaDir.
        If SRC_FileSize = VDST_FileSize Then
            'Filesizes are equal. Proceed to build thumbnail.
            Add2_lstStatus("File Sizes are equal, Copy Success")
        Else
            Add2_lstStatus("Error making copy of source file. File sizes are different.", True)
            Return False
        End If
        If SRC_FileSize = VDST_FileSize Then 'original file size = dst file
            'Filesizes are equal. Proceed to build thumbnail.
            Add2_lstStatus("File Sizes are equal, Copy Success")

            'Get duration and calulate data rate.
            If oSRC_FileInfo.Extension.Trim.ToUpper = ".AVI" Or oSRC_FileInfo.Extension.Trim.ToUpper = ".MPG" Or oSRC_FileInfo.Extension.Trim.ToUpper = ".WMV" Or oSRC_FileInfo.Extension.Trim.ToUpper = ".MOV" Or oSRC_FileInfo.Extension.Trim.ToUpper = ".MP4" Or oSRC_FileInfo.Extension.Trim.ToUpper = ".MKV" Then

                Dim acc_ByRef_BOL As Boolean = False
                Dim dr_ByRef_D As Double = 0
                Dim msg_ByRef_Str As String = ""
                ' The check runs on the library copy, not the source, so a file that fails here
                ' stays in MediaDir.
                If Not GetVideoDataRate(MediaDir & oSRC_FileInfo.Name, acc_ByRef_BOL, dr_ByRef_D, msg_ByRef_Str) Then
                    Add2_lstStatus("Error with media data rate", True)
                    Return False
                End If
                If Not acc_ByRef_BOL Then
                    LOG.AddMSG(msg_ByRef_Str, True)
                End If
            ElseIf oSRC_FileInfo.Extension.Trim.ToUpper = ".BMP" Or oSRC_FileInfo.Extension.Trim.ToUpper = ".JPG" Or oSRC_FileInfo.Extension.Trim.ToUpper = ".PNG" Then

                ' GetImageSpecs may rewrite the library copy at a smaller size, so the thumbnail
                ' below is built from the possibly resized file.
                Dim bGivenSpecs As Boolean = GetImageSpecs(MediaDir & oSRC_FileInfo.Name)
                If Not bGivenSpecs Then
                    'resize image failed
                    Add2_lstStatus("Image is out of spec. Resize.", True)
                    Return False
                Else
                    Add2_lstStatus("Success", False)
                End If
            End If

            ' Other extensions skip both checks and come straight here; CreateThumbnail chooses
            ' its method by eSelectedType, not by extension.
            If Not CreateThumbnail(vDST_FileInfo.FullName, vDST_FileInfo.Name, iNumberOfThumbNails) Then
                Add2_lstStatus("Error creating thumbnail.", True)
                Return False
            End If

            VDST_FileSize = 0
            vDST_FileInfo = Nothing
            vDST_FileInfo = Nothing
            SRC_FileSize = 0
            oSRC_FileInfo = Nothing
            Return True
        Else
            Add2_lstStatus("Error making copy of source file.", True)
            Return False
        End If

    End Function

    ''' <summary>
    ''' Scales an image to fit inside rectWidth x rectHeight while keeping its aspect ratio: an
    ''' image wider in ratio than the target is limited by width, any other by height. Example:
    ''' 4000x2000 (ratio 2) into 1920x1080 (ratio about 1.78) uses 1920 / 4000 = 0.48 and gives
    ''' 1920x960. The caller owns the returned bitmap. A drawing failure is swallowed and leaves the
    ''' bitmap blank.
    ''' </summary>
    Function ResizeImageToRectangle(originalImage As Image, rectWidth As Integer, rectHeight As Integer) As Image
        'Find the aspect ratio of the original image and the rectangle
        Dim sourceRatio As Double = CDbl(originalImage.Width) / CDbl(originalImage.Height)
        Add2_lstStatus("Original Image aspect ratio " & sourceRatio.ToString)
        ' The / operator divides as floating point in Visual Basic, so 1920 / 1080 gives about
        ' 1.78 rather than 1.
        Dim destRatio As Double = rectWidth / rectHeight
        Add2_lstStatus("Desired output aspect ratio " & destRatio.ToString)
        'Decide how the image will be resized depending on the aspect ratio
        Dim scaleFactor As Double = If(sourceRatio > destRatio, rectWidth / originalImage.Width, rectHeight / originalImage.Height)
        Add2_lstStatus("Using scale factor " & scaleFactor.ToString)
        'Find the new size of the image after resizing, rounded to the nearest integer value
        Dim newWidth As Integer = originalImage.Width * scaleFactor
        Dim newHeight As Integer = originalImage.Height * scaleFactor
        Add2_lstStatus("New size is  " & newWidth.ToString & "x" & newHeight.ToString)
        'Draw the image to a rectangle of its new size
        Dim originalResizedImage As New Bitmap(newWidth, newHeight)
        Try
            Using g As Graphics = Graphics.FromImage(originalResizedImage)
                g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                g.DrawImage(originalImage, 0, 0, newWidth, newHeight)
            End Using
        Catch ex As Exception

        End Try

        Return originalResizedImage


    End Function

    ''' <summary>
    ''' Checks a library image against the model's pixel limit plus 5%. When the image is over the
    ''' limit, it replaces the file with a copy resized to the selected sign by
    ''' ResizeImageToRectangle. It returns False if the image cannot be read, has a zero side, or
    ''' the resize or save fails. With the margin, 2073600 becomes 2177280 and 8294400 becomes
    ''' 8709120; an unknown model leaves 0, so any readable image is resized.
    ''' </summary>
    Private Function GetImageSpecs(ImgPath As String) As Boolean

        Dim ErrMsg As String = String.Empty
        Dim ErrorOccured As Boolean = False
        Add2_lstStatus("Analyze " & ImgPath)

        Dim file As IO.FileInfo = Nothing
        Try
            file = New IO.FileInfo(ImgPath)
        Catch ex As Exception
            Add2_lstStatus("GetImageSpecs: Error getting file info", True)
            ErrorOccured = True
            If Not ex Is Nothing Then
                If Not ex.Message Is Nothing Then
                    ErrMsg = ex.Message.ToString
                End If
            End If
        End Try
        If ErrorOccured Then
            Add2_lstStatus(ErrMsg, True)
            Return False
        End If

        Dim maxAllowedPixelsPerFrame As Integer = 0
        If glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.MINI Then
            maxAllowedPixelsPerFrame = 2073600
        ElseIf glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.PRO_3G Then
            maxAllowedPixelsPerFrame = 2073600
        ElseIf glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.PRO_4k Then
            maxAllowedPixelsPerFrame = 8294400
        End If
        maxAllowedPixelsPerFrame = CInt(maxAllowedPixelsPerFrame + (maxAllowedPixelsPerFrame * 0.05))


        Dim Img As Image = Nothing
        Dim bNeedsResize As Boolean = False
        ' The loaded image is disposed at End Using, so Img has to be a separate bitmap, which
        ' ResizeImageToRectangle provides.
        Using ImgBrd As System.Drawing.Image = SafeImageFromFile(ImgPath)
            If Not ImgBrd Is Nothing Then
                If ImgBrd.Width > 0 And ImgBrd.Height > 0 Then
                    ' Example: a 3000x2000 image has 6000000 pixels, which is over 2177280 and
                    ' under 8709120, so it is resized on MINI and PRO_3G only.
                    If (ImgBrd.Width * ImgBrd.Height) > maxAllowedPixelsPerFrame Then
                        bNeedsResize = True
                        Add2_lstStatus("Image size exceeds max allowed. Attempt resize to output size " & sSelectedDisplaySize.Width.ToString & "x" & sSelectedDisplaySize.Height.ToString, True)

                        Try
                            Img = ResizeImageToRectangle(ImgBrd, sSelectedDisplaySize.Width, sSelectedDisplaySize.Height) 'reduce image for playback
                        Catch ex As Exception
                            ErrorOccured = True
                            If Not ex Is Nothing Then
                                If Not ex.Message Is Nothing Then
                                    ErrMsg = ex.Message.ToString
                                End If
                            End If
                        End Try
                        If ErrorOccured Then
                            Add2_lstStatus("ERROR creating resized image", True)
                            Add2_lstStatus(ErrMsg, True)
                            Return False
                        End If
                    End If
                Else
                    Add2_lstStatus("Image has a width or height = 0", True)
                    Return False
                End If
            Else

                Add2_lstStatus("GetImageSpecs: Could not create image to check spec", True)
                Return False
            End If
        End Using
        'new image was created. save it over the file and return true
        If bNeedsResize Then

            If Not Img Is Nothing Then
                Try
                    ' The source image was disposed at End Using, before this save overwrites the
                    ' file it was read from. Save encodes by the bitmap's raw format, not by the
                    ' file's extension.
                    Using fs As New FileStream(ImgPath, FileMode.Create)
                        Img.Save(fs, Img.RawFormat)
                    End Using
                Catch ex As Exception
                    ErrorOccured = True
                    If Not ex Is Nothing Then
                        If Not ex.Message Is Nothing Then
                            ErrMsg = ex.Message.ToString
                        End If
                    End If

                Finally
                    ' Finally disposes the resized bitmap whether or not the save worked.
                    Img.Dispose()
                End Try
                If ErrorOccured Then
                    Add2_lstStatus("ERROR Saving File " & ImgPath, True)
                    Add2_lstStatus(ErrMsg, True)
                    Return False
                End If

            Else
                Add2_lstStatus("New Resized Image was NULL", True)
                Return False
            End If
        End If




        Return True
    End Function

#End Region

    ''' <summary>
    ''' Builds the capture-page preview according to eSelectedType. Video uses Copy10Frames when
    ''' asked for 10 and Copy1Frame when asked for 1; Copy1Frame writes its thumbnail straight to
    ''' disk instead of to the preview. Any other count extracts nothing and still returns True.
    ''' Image copies the file into a new bitmap and hands it to SetThumbnailCapture under the name
    ''' stem plus .jpg. Template and None do nothing and return True.
    ''' </summary>
    Private Function CreateThumbnail(sFullName As String, sName As String, Optional iNumberOfThumbnails As Integer = 10) As Boolean
        'capture frames from input file. if no error then show captured frames.. then clean up
        Select Case eSelectedType
            Case FileType.Video
                If iNumberOfThumbnails = 10 Then
                    If Not Copy10Frames(sFullName, sName) Then
                        Return False
                    End If
                ElseIf iNumberOfThumbnails = 1 Then
                    If Not Copy1Frame(sFullName, sName) Then
                        Return False
                    End If
                End If
                lblFramePercentage.Visible = True
                lblFramePercentage.Text = FramePosition.ToString & "%"
            Case FileType.Image
                Dim bErr As Boolean = False
                Try
                    ' Drawing into a new bitmap lets the loaded source be disposed at once;
                    ' SetThumbnailCapture then takes NewImage and disposes it.
                    Dim Source As System.Drawing.Image = SafeImageFromFile(sFullName)
                    If Not Source Is Nothing Then
                        Dim NewImage As New Bitmap(Source.Width, Source.Height)
                        Dim g As System.Drawing.Graphics = Graphics.FromImage(NewImage)
                        If Not g Is Nothing Then
                            g.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                            g.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                            '
                            g.InterpolationMode = Drawing2D.InterpolationMode.Low
                            g.CompositingMode = Drawing2D.CompositingMode.SourceOver
                            g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed

                            g.DrawImage(Source, 0, 0, Source.Width, Source.Height)

                            g.Dispose()
                            g = Nothing
                        End If
                        Source.Dispose()
                        Source = Nothing
                        SetThumbnailCapture(NewImage, Path.GetFileNameWithoutExtension(sName) & ".jpg")
                    End If
                Catch ex As Exception
                    Add2_lstStatus("Could not build thumbnail image from SRC image.", True)
                    bErr = True
                End Try
                If bErr Then
                    Return False
                End If
                btnNxt_copy.Enabled = True


        End Select
        Return True


    End Function

    ''' <summary>
    ''' Turns a four-character code into text by taking the lowest byte four times and shifting
    ''' right by 8 after each, so the lowest byte becomes the first character: &amp;H44434241 gives
    ''' "ABCD".
    ''' </summary>
    Private Function FourCCToString(fourcc As Int32) As String
        'get FOURCC video codec
        Dim s As String = ""
        For i As Integer = 0 To 3
            Dim j As Byte = (fourcc And 255)
            s &= Chr(j)
            fourcc >>= 8
        Next i
        Return s
    End Function
    ''' <summary>
    ''' Extracts iNumberOfFrames frames from the video with glob_mrFrameExtractor, waits for it to
    ''' finish, keeps the frames in bTiles and joins them into one strip, which becomes the preview
    ''' through SetThumbnailCapture. Very wide signs change the frame count and size caps first. It
    ''' returns False for blank arguments, a missing file, an extractor exception, failure or
    ''' timeout, a frame that cannot be copied, or a missing first tile. glob_FrmExtractor_Working
    ''' is set here after ExtractFrames returns, and the wait relies on the extractor clearing it.
    ''' </summary>
    Private Function Copy10Frames(VideoPath As String, FileName As String) As Boolean

        If String.IsNullOrEmpty(VideoPath.Trim) Then
            Return False
        End If

        If String.IsNullOrEmpty(FileName.Trim) Then
            Return False
        End If


        If iSelectedDisplayIndex >= 0 Then
            If Not Displays Is Nothing Then
                If Displays.Length > iSelectedDisplayIndex Then
                    If Not Displays(iSelectedDisplayIndex) Is Nothing Then
                        If Displays(iSelectedDisplayIndex).Sign_Width > 0 And Displays(iSelectedDisplayIndex).Sign_Height > 0 Then
                            ' A sign more than three times wider than tall gets four frames with
                            ' an 80-pixel height cap, or 0 for both caps when the sign is under 80
                            ' pixels high; 1280x160 has ratio 8 and gets four frames capped at 80.
                            ' These values stay in the fields for later calls on the same form.
                            If (Displays(iSelectedDisplayIndex).Sign_Width / Displays(iSelectedDisplayIndex).Sign_Height > 3) Then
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


        Add2_lstStatus("Extracting Sample Frames...")
        Add2_lstStatus("Passed " & FileName)
        Dim imgGrabFullsize As Bitmap = Nothing
        'Combo full size
        If System.IO.File.Exists(VideoPath) Then
            Add2_lstStatus("Attempting to extract sample frames..")
            ' Cleared before extraction so that only messages posted during this run are shown.
            glob_FrmExtractor_MessageReady = False

            glob_mrFrameExtractor.setFrameMaxHeight(iFrameHeight)
            glob_mrFrameExtractor.setFrameMaxWidth(iFrameWidth)
            glob_mrFrameExtractor.preserveAlpha = True

            Dim bErr As Boolean = False

            Try
                glob_mrFrameExtractor.clearFrames()
                glob_mrFrameExtractor.ExtractFrames(VideoPath, iNumberOfFrames)
            Catch ex As Exception
                bErr = True
                If Not ex.Message Is Nothing Then
                    LOG.AddMSG("Copy10Frames: " & ex.Message.ToString, True)
                End If
            End Try
            If bErr Then

                Add2_lstStatus("Error during frame extraction. See Log")
                If Not imgGrabFullsize Is Nothing Then

                    imgGrabFullsize.Dispose()
                End If
                Return False
            End If


            glob_FrmExtractor_Working = True
            dtStartTimeoutCountingFromHere = Now
            ' The ten-second limit restarts whenever a new extractor message arrives, so an
            ' extraction that keeps reporting can run longer in total. The loop does not pump
            ' window messages, so it can only end early when the flags are changed from another
            ' thread.
            Do Until Not glob_FrmExtractor_Working Or glob_FrmExtractor_Failed Or DateTime.Compare(Now, dtStartTimeoutCountingFromHere.AddSeconds(10)) > 0
                If glob_FrmExtractor_MessageReady = True Then
                    dtStartTimeoutCountingFromHere = Now
                    glob_FrmExtractor_MessageReady = False
                    Add2_lstStatus(glob_FrmExtractor_Message)
                End If
            Loop

            ' Failure and timeout both show the Exit button, hide the Next button and reset the
            ' shared extractor flags so that the next extraction starts from a clean state.
            If glob_FrmExtractor_Failed Then
                Add2_lstStatus("Error Capturing Frame.", True)
                btn_Exit.Visible = True

                btnNxt_copy.Visible = False
                glob_FrmExtractor_Working = False
                glob_FrmExtractor_Message = ""
                glob_FrmExtractor_MessageReady = False
                If Not imgGrabFullsize Is Nothing Then

                    imgGrabFullsize.Dispose()
                End If
                Return False
            ElseIf glob_FrmExtractor_Working Then
                Add2_lstStatus("Error Capturing Frame. Timeout of 15 seconds reached.", True)
                btn_Exit.Visible = True
                btnNxt_copy.Visible = False
                glob_FrmExtractor_Working = False
                glob_FrmExtractor_Message = ""
                glob_FrmExtractor_MessageReady = False
                If Not imgGrabFullsize Is Nothing Then
                    imgGrabFullsize.Dispose()
                End If
                Return False
            Else
                'grab all frames and save as tiles to reassemble in a strip

                Dim iCntr As Integer = 0
                bErr = False
                For iCntr = 0 To (iNumberOfFrames - 1)
                    Dim tmpFull As Bitmap = Nothing

                    Try

                        ' New Bitmap gives this method its own copy, independent of the object
                        ' getFrame returned.
                        tmpFull = New Bitmap(glob_mrFrameExtractor.getFrame(iCntr))
                    Catch ex As Exception
                        bErr = True
                        If Not ex.Message Is Nothing Then
                            Add2_lstStatus(ex.Message.ToString)
                        End If
                    End Try
                    If tmpFull Is Nothing Or bErr = True Then
                        'one of the frames failed... just abort
                        Add2_lstStatus("Frame[" & iCntr.ToString & "] Failed")
                        If Not tmpFull Is Nothing Then
                            tmpFull.Dispose()
                        End If
                        If Not imgGrabFullsize Is Nothing Then
                            imgGrabFullsize.Dispose()
                        End If
                        Return False
                    End If


                    ' Frames of 1 pixel or less in either direction are left out of bTiles; only
                    ' bTiles(0) is required later.
                    If tmpFull.Width > 1 And tmpFull.Height > 1 Then
                        Add2_lstStatus("Source frame #" & iCntr.ToString & " size= " & tmpFull.Width.ToString & "x" & tmpFull.Height.ToString)
                        Dim iFrameSize As New Size(tmpFull.Width, tmpFull.Height)
                        If Not bTiles Is Nothing Then
                            If bTiles(iCntr) Is Nothing Then
                                bTiles(iCntr) = New Bitmap(tmpFull, iFrameSize)
                                tmpFull.Dispose()
                            Else
                                bTiles(iCntr).Dispose()

                                bTiles(iCntr) = New Bitmap(tmpFull, iFrameSize)
                                tmpFull.Dispose()
                            End If
                        End If

                        iFrameSize = Nothing
                    End If


                Next
                iCntr = 0
                Dim copyheight As Integer = 0
                Dim copywidth As Integer = 0
                If Not bTiles Is Nothing Then
                    If Not bTiles(0) Is Nothing Then
                        copyheight = bTiles(0).Height
                        copywidth = bTiles(0).Width
                        Add2_lstStatus("Extracted frame size is " & bTiles(0).Width.ToString & "x" & bTiles(0).Height.ToString)
                        ' Records the first tile's size at the origin.
                        With SampleFrameSize
                            .X = 0
                            .Y = 0
                            .Width = bTiles(0).Width
                            .Height = bTiles(0).Height
                        End With
                        Dim G As Graphics = Nothing
                        'Create a single strip of frames in order for use in capturing a thumbnail image
                        If copyheight > 0 And copywidth > 0 Then
                            ' Tiles more than four times wider than tall are stacked in a column;
                            ' others are placed side by side. Example: 160x90 tiles (ratio about
                            ' 1.78) with 11 frames give a 1760x90 strip, and 400x80 tiles (ratio
                            ' 5) with 4 frames give a 400x320 column.
                            If (copywidth / copyheight > 4) Then
                                'Vertical strip
                                Try
                                    ' The strip has no alpha channel, so any transparency kept by
                                    ' preserveAlpha does not survive into it.
                                    imgGrabFullsize = New Bitmap(bTiles(0).Width, bTiles(0).Height * iNumberOfFrames, Imaging.PixelFormat.Format24bppRgb)
                                Catch ex As Exception
                                    imgGrabFullsize = Nothing
                                End Try
                                If Not imgGrabFullsize Is Nothing Then Add2_lstStatus("Combined Image is " & imgGrabFullsize.Width.ToString & "x" & imgGrabFullsize.Height.ToString)

                                If Not imgGrabFullsize Is Nothing Then
                                    Try
                                        G = Graphics.FromImage(imgGrabFullsize)
                                    Catch ex As Exception

                                    End Try
                                Else
                                    Return False
                                End If
                                If Not G Is Nothing Then
                                    G.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                                    G.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                                    '
                                    G.InterpolationMode = Drawing2D.InterpolationMode.Low
                                    G.CompositingMode = Drawing2D.CompositingMode.SourceOver
                                    G.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed

                                    'draw the input images into vertical band
                                    For iB As Integer = 0 To (iNumberOfFrames - 1)
                                        If Not bTiles(iB) Is Nothing Then

                                            ' Each tile is placed at its own height times its
                                            ' index, and a light grey outline 2 pixels short of
                                            ' the tile's size separates neighbouring frames.
                                            G.DrawImageUnscaled(bTiles(iB), New Point(0, (bTiles(iB).Height * iB)))

                                            G.DrawRectangle(Pens.LightGray, New Rectangle(0, (bTiles(iB).Height * iB), bTiles(iB).Width - 2, bTiles(iB).Height - 2))

                                        End If


                                    Next


                                End If
                            Else
                                'Horizontal style frame strip
                                Try
                                    imgGrabFullsize = New Bitmap((bTiles(0).Width * iNumberOfFrames), bTiles(0).Height, Imaging.PixelFormat.Format24bppRgb)
                                Catch ex As Exception
                                    imgGrabFullsize = Nothing
                                End Try
                                If Not imgGrabFullsize Is Nothing Then Add2_lstStatus("Combined Image is " & imgGrabFullsize.Width.ToString & "x" & imgGrabFullsize.Height.ToString)


                                If Not imgGrabFullsize Is Nothing Then

                                    Try
                                        G = Graphics.FromImage(imgGrabFullsize)
                                    Catch ex As Exception
                                        G = Nothing
                                    End Try
                                Else
                                    Return False
                                End If
                                If Not G Is Nothing Then


                                    G.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                                    G.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                                    '
                                    G.InterpolationMode = Drawing2D.InterpolationMode.Low
                                    G.CompositingMode = Drawing2D.CompositingMode.SourceOver
                                    G.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed

                                    'draw the input images into horizontal band
                                    For iB As Integer = 0 To (iNumberOfFrames - 1)
                                        If Not bTiles(iB) Is Nothing Then
                                            Try
                                                G.DrawImageUnscaled(bTiles(iB), New Point((bTiles(iB).Width * iB), 0))

                                                G.DrawRectangle(Pens.LightGray, New Rectangle(bTiles(iB).Width * iB, 0, bTiles(iB).Width - 2, bTiles(iB).Height - 2))
                                            Catch ex As Exception

                                            End Try
                                        End If
                                    Next

                                End If

                            End If
                        End If
                        If Not G Is Nothing Then
                            G.Dispose()
                            G = Nothing

                        End If
                    Else
                        Return False
                    End If
                End If
                Dim I As Integer = 0
                If Not bTiles Is Nothing Then
                    ' The tiles are disposed now that the strip holds their pixels.
                    For I = 0 To (bTiles.Length - 1)
                        If Not bTiles(I) Is Nothing Then 'dispose only valid objects
                            bTiles(I).Dispose()
                            bTiles(I) = Nothing
                        End If

                    Next
                End If
                bTiles = Nothing
                I = 0


                If Not imgGrabFullsize Is Nothing Then
                    btnNxt_copy.Enabled = True

                    Dim sSavethis As String = String.Empty
                    Try
                        ' The extension is stripped, so "clip.mp4" becomes "clip".
                        sSavethis = Path.GetFileNameWithoutExtension(FileName)
                    Catch ex As Exception
                        sSavethis = String.Empty
                    End Try
                    If Not String.IsNullOrEmpty(sSavethis) Then
                        ' The preview receives the strip, and the thumbnail path becomes ThumbDir
                        ' plus the stem and .jpg.
                        SetThumbnailCapture(imgGrabFullsize, sSavethis & ".jpg")
                    End If
                    sSavethis = Nothing

                    imgGrabFullsize.Dispose()
                    imgGrabFullsize = Nothing
                    Return True
                Else
                    LOG.AddMSG(Now & " frmImport:CopyFrame: " & VideoPath & " -FrameGrab Failed", False)
                    btnNxt_copy.Enabled = False
                    Return False
                End If

            End If

        Else
            LOG.AddMSG(Now & " frmImport:CopyFrame- File=" & VideoPath & " -Error: Video was not copied correctly.", False)
            btnNxt_copy.Enabled = False
            Return False
        End If




    End Function
    ''' <summary>
    ''' Extracts one frame with glob_mrFrameExtractor and writes a 90x81 JPEG named FileName.jpg
    ''' into the Thumbs folder under MediaDir, creating the folder if needed. A frame at least 90
    ''' pixels wide is cropped from its horizontal centre; a narrower one is stretched to 90x81. It
    ''' returns True only after the file is written. Blank arguments, a missing file, a timeout, a
    ''' missing or tiny frame, or any exception give False.
    ''' </summary>
    Private Function Copy1Frame(VideoPath As String, FileName As String) As Boolean
        If VideoPath = "" Then
            Return False
        End If
        If FileName = "" Then
            Return False
        End If
        Add2_lstStatus("Extracting Sample Frame...")
        Add2_lstStatus("Passed [" & FileName & "]")

        If System.IO.File.Exists(VideoPath) Then
            Try
                Add2_lstStatus("Attempting to extract a sample frame..")
                If iSelectedDisplayIndex >= 0 Then
                    If Not Displays Is Nothing Then
                        If Displays.Length > iSelectedDisplayIndex Then
                            If Not Displays(iSelectedDisplayIndex) Is Nothing Then
                                If Displays(iSelectedDisplayIndex).Sign_Width > 0 And Displays(iSelectedDisplayIndex).Sign_Height > 0 Then
                                    ' Same wide-sign rule as Copy10Frames; the caps set here also
                                    ' stay in the fields for later calls.
                                    If Displays(iSelectedDisplayIndex).Sign_Width / Displays(iSelectedDisplayIndex).Sign_Height > 3 Then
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
                ' The result only chooses the status line; the wait below decides success.
                If glob_mrFrameExtractor.ExtractFrame(VideoPath, 33) Then
                    Add2_lstStatus("Extraction TRUE")
                Else
                    Add2_lstStatus("Extraction FALSE", True)
                End If

                glob_FrmExtractor_Working = True
                dtStartTimeoutCountingFromHere = Now
                ' Same message-driven ten-second wait as in Copy10Frames.
                Do Until Not glob_FrmExtractor_Working Or glob_FrmExtractor_Failed Or DateTime.Compare(Now, dtStartTimeoutCountingFromHere.AddSeconds(10)) > 0
                    If glob_FrmExtractor_MessageReady = True Then
                        dtStartTimeoutCountingFromHere = Now
                        glob_FrmExtractor_MessageReady = False
                        Add2_lstStatus(glob_FrmExtractor_Message)
                    End If
                Loop
                If glob_FrmExtractor_Working Then
                    Add2_lstStatus("Error Capturing Frame. Timeout of 15 seconds reached.", True)
                    btn_Exit.Visible = True
                    btnNxt_copy.Visible = False
                    glob_FrmExtractor_MessageReady = False

                    glob_FrmExtractor_Message = ""
                    Return False
                Else
                    Dim bmpGrabFullsize As Bitmap = Nothing
                    Try
                        bmpGrabFullsize = New Bitmap(glob_mrFrameExtractor.getFrame(0))

                    Catch ex As Exception
                        If Not ex.Message Is Nothing Then
                            Add2_lstStatus(ex.Message.ToString)
                        End If
                    End Try
                    If bmpGrabFullsize Is Nothing Then
                        Add2_lstStatus("Extract BMP was NOTHING", True)
                        Return False
                    Else

                        ' Fails when either side is 1 pixel or less.
                        If Not bmpGrabFullsize.Width > 1 Or Not bmpGrabFullsize.Height > 1 Then
                            Add2_lstStatus("Extract BMP width or height was <= 1", True)
                            Return False
                        End If
                        Add2_lstStatus("Source frame #1 size= " & bmpGrabFullsize.Width.ToString & "x" & bmpGrabFullsize.Height.ToString)

                        Dim iScaleThumbW As Integer = 90
                        Dim iScaleThumbH As Integer = 81

                        Dim scaleSize As New Size(iScaleThumbW, iScaleThumbH)
                        Dim scaledBMP As New Bitmap(90, 81)
                        Dim g As Graphics = Nothing
                        Try
                            g = Graphics.FromImage(scaledBMP)

                        Catch ex As Exception
                            g = Nothing
                        End Try
                        If g Is Nothing Then
                            Return False
                        Else
                            ' Example: a 160x120 frame is at least 90 wide, so it is cropped with
                            ' left edge (160 - 90) / 2 = 35. The source rectangle is 35,0,90,81,
                            ' taken unscaled from the top rows.
                            If Not bmpGrabFullsize.Width < scaleSize.Width Then


                                g.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                                g.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                                '
                                g.InterpolationMode = Drawing2D.InterpolationMode.Low
                                g.CompositingMode = Drawing2D.CompositingMode.SourceOver
                                g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed

                                ' An odd difference rounds to the even neighbour: a 161-wide frame
                                ' gives 71 / 2 = 35.5, stored as 36.
                                Dim iLeftBound As Integer = (bmpGrabFullsize.Width - scaleSize.Width) / 2
                                Dim desRect As New Rectangle(0, 0, scaleSize.Width, scaleSize.Height)
                                Dim srcRect As New Rectangle(iLeftBound, 0, scaleSize.Width, scaleSize.Height)

                                Try
                                    g.DrawImage(bmpGrabFullsize, desRect, srcRect, GraphicsUnit.Pixel)
                                Catch ex As Exception

                                End Try

                            Else

                                g.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                                g.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                                ' 
                                g.InterpolationMode = Drawing2D.InterpolationMode.Low
                                g.CompositingMode = Drawing2D.CompositingMode.SourceOver
                                g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed

                                Try
                                    ' Narrower frames are stretched whole to 90x81, which changes
                                    ' their aspect ratio.
                                    g.DrawImage(bmpGrabFullsize, 0, 0, scaleSize.Width, scaleSize.Height)
                                Catch ex As Exception

                                End Try

                            End If


                        End If
                        bmpGrabFullsize.Dispose()
                        g.Dispose()
                        g = Nothing
                        scaleSize = Nothing
                        If Not MediaDir.EndsWith("\") Then
                            MediaDir = MediaDir & "\"
                        End If
                        Dim error1 As Boolean = False
                        If Not System.IO.Directory.Exists(MediaDir & "\Thumbs") Then

                            Try
                                System.IO.Directory.CreateDirectory(MediaDir & "\Thumbs")
                            Catch ex As Exception
                                error1 = True
                            End Try
                            If error1 = True Then
                                Return False
                            Else
                                error1 = False
                                'ready to save images

                            End If
                        Else
                            error1 = False
                        End If
                        Try
                            ' FileMode.Create replaces any earlier thumbnail of the same name.
                            Using fs As New FileStream(MediaDir & "\Thumbs\" & FileName & ".jpg", FileMode.Create)
                                scaledBMP.Save(fs, Imaging.ImageFormat.Jpeg)
                            End Using
                            scaledBMP.Dispose()
                        Catch ex As Exception
                            error1 = True
                        End Try
                        If error1 = True Then
                            Return False
                        Else
                            Return True
                        End If
                    End If

                End If

            Catch ex As Exception
                Add2_lstStatus("Error Capturing Frame.", True)
                If Not ex.Message Is Nothing Then
                    Add2_lstStatus(ex.Message.ToString, True)
                End If
                Return False
            End Try
        Else
            LOG.AddMSG(Now & " frmImport:CopyFrame- File=" & VideoPath & " -File does not exist", False)
            btnNxt_copy.Enabled = False
            Return False
        End If
    End Function
    ''' <summary>
    ''' Makes a 90x81 JPEG thumbnail of an image and writes it to MediaDir's Thumbs folder as
    ''' FileName.jpg, replacing any existing one. An image taller than 81 pixels is first scaled to
    ''' 81 high and 90 times its aspect ratio wide. The result, or the untouched image, is then
    ''' cropped to 90 columns from its horizontal centre. Example: 400x200 has ratio 2, scales to
    ''' 180x81 and is cropped from x = 45.
    ''' </summary>
    Private Function CopyImgtoThumbnail(ImgPath As String, FileName As String) As Boolean
        If ImgPath.Trim = "" Then
            Return False
        End If
        If FileName.Trim = "" Then
            Return False
        End If
        If Not System.IO.File.Exists(ImgPath.Trim) Then
            Return False
        End If

        Add2_lstStatus("Process " & ImgPath)
        Dim iScaleThumbW As Integer = 90
        Dim iScaleThumbH As Integer = 81
        Dim ImageThumbnail As Bitmap = Nothing

        Dim bErr As Boolean = False
        Try
            ' A Bitmap loaded from a path keeps the file open until it is disposed, which happens
            ' after the crop below.
            ImageThumbnail = New Bitmap(ImgPath.Trim)
        Catch ex As Exception
            bErr = True
        End Try
        If bErr = True Then
            Return False
        End If
        If ImageThumbnail Is Nothing Then
            Return False
        Else

            If ImageThumbnail.Height > iScaleThumbH Then
                Dim ScaleCalc As Decimal = (ImageThumbnail.Width / ImageThumbnail.Height)
                If ScaleCalc < 0 Then
                    ScaleCalc = 1
                End If

                Dim TmpImage As Bitmap = Nothing
                Dim TmpImageGraphic As Graphics = Nothing
                Try
                    ' CInt rounds 90 times the ratio, so a 300x200 image gives a 135x81 bitmap,
                    ' and the centre crop then starts at x = 22 because 22.5 rounds to the even
                    ' 22.
                    TmpImage = New Bitmap(CInt(iScaleThumbW * ScaleCalc), iScaleThumbH)
                Catch ex As Exception
                    TmpImage = Nothing
                End Try
                If TmpImage Is Nothing Then
                    Return False
                Else
                    TmpImageGraphic = Nothing
                    Try
                        TmpImageGraphic = Graphics.FromImage(TmpImage)
                    Catch ex As Exception
                        TmpImageGraphic = Nothing
                    End Try

                    If Not TmpImageGraphic Is Nothing Then
                        TmpImageGraphic.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                        TmpImageGraphic.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed

                        TmpImageGraphic.InterpolationMode = Drawing2D.InterpolationMode.Low
                        TmpImageGraphic.CompositingMode = Drawing2D.CompositingMode.SourceOver
                        TmpImageGraphic.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed

                        Dim desRect As New Rectangle(0, 0, TmpImage.Width, TmpImage.Height)
                        Dim srcRect As New Rectangle(0, 0, ImageThumbnail.Width, ImageThumbnail.Height)

                        Try
                            TmpImageGraphic.DrawImage(ImageThumbnail, desRect, srcRect, GraphicsUnit.Pixel)
                        Catch ex As Exception

                        End Try
                        TmpImageGraphic.Dispose()
                        TmpImageGraphic = Nothing
                    End If
                    'reload the scaled image as the image thumbnail here for proper scaling coords.
                    ImageThumbnail.Dispose()
                    ' The scaled copy replaces ImageThumbnail so that the centre crop below
                    ' measures the scaled width.
                    ImageThumbnail = New Bitmap(TmpImage)
                    TmpImage.Dispose()
                End If
            End If

            'pull center - be sure that center > abs(thumbwidth - imagewidth)

            Dim CapGfx As Graphics = Nothing

            Dim capBMP As Bitmap = Nothing
            Try
                capBMP = New Bitmap(iScaleThumbW, iScaleThumbH)
            Catch ex As Exception
                capBMP = Nothing
            End Try
            If capBMP Is Nothing Then
                Return False
            End If

            Try
                CapGfx = Graphics.FromImage(capBMP)
            Catch ex As Exception
                CapGfx = Nothing
            End Try
            If CapGfx Is Nothing Then
                Return False
            End If
            Dim direction As Integer
            direction = 0
            ' An image 90 pixels wide or less is drawn from x = 0 at full size, unscaled, into the
            ' 90x81 frame, leaving any uncovered area empty.
            If ImageThumbnail.Width > iScaleThumbW Then
                direction = (ImageThumbnail.Width - iScaleThumbW) / 2
                If direction < 0 Then
                    direction = 0
                End If
            End If

            'Draw the crop into capBMP
            If Not CapGfx Is Nothing Then
                CapGfx.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                CapGfx.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                '
                CapGfx.InterpolationMode = Drawing2D.InterpolationMode.Low
                CapGfx.CompositingMode = Drawing2D.CompositingMode.SourceOver
                CapGfx.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed

                Try
                    CapGfx.DrawImage(ImageThumbnail, New Rectangle(0, 0, iScaleThumbW, iScaleThumbH), New Rectangle(direction, 0, iScaleThumbW, iScaleThumbH), GraphicsUnit.Pixel) 'this is cropping the width correctly
                    CapGfx.Dispose()
                    CapGfx = Nothing
                Catch ex As Exception

                End Try

            End If
            If Not ImageThumbnail Is Nothing Then
                ImageThumbnail.Dispose()
            End If


            If Not MediaDir.EndsWith("\") Then
                MediaDir = MediaDir & "\"
            End If
            Dim error1 As Boolean = False
            If Not System.IO.Directory.Exists(MediaDir & "\Thumbs") Then

                Try
                    System.IO.Directory.CreateDirectory(MediaDir & "\Thumbs")
                Catch ex As Exception
                    error1 = True
                End Try
                If error1 = True Then
                    Return False
                Else
                    error1 = False
                    'ready to save images
                End If
            Else
                error1 = False
            End If

            ' An existing thumbnail is deleted before writing, although FileMode.Create would also
            ' replace it.
            If System.IO.File.Exists(MediaDir & "\Thumbs\" & FileName & ".jpg") Then
                Try
                    System.IO.File.Delete(MediaDir & "\Thumbs\" & FileName & ".jpg")
                    Using fs As New FileStream(MediaDir & "\Thumbs\" & FileName & ".jpg", FileMode.Create)
                        capBMP.Save(fs, Imaging.ImageFormat.Jpeg)
                    End Using
                Catch ex As Exception
                    error1 = True
                End Try
            Else
                Try
                    Using fs As New FileStream(MediaDir & "\Thumbs\" & FileName & ".jpg", FileMode.Create)
                        capBMP.Save(fs, Imaging.ImageFormat.Jpeg)
                    End Using
                Catch ex As Exception
                    error1 = True
                End Try
            End If

            If Not capBMP Is Nothing Then
                capBMP.Dispose()
            End If
            If error1 = True Then

                Return False
            Else

                Return True

            End If
        End If

    End Function
    ''' <summary>
    ''' Loads a copy of Frame into picBoxWide and scales the box: it grows until it is as tall as
    ''' picDST, or shrinks until either side fits within picDST. It then centres the box on picCap
    ''' along its longer side and sets SRC_Media_Thumb to ThumbDir plus DST_Bitmap_Path for
    ''' SaveThumb. It disposes Frame, so callers must not use their bitmap afterwards.
    ''' </summary>
    Private Sub SetThumbnailCapture(Frame As Bitmap, DST_Bitmap_Path As String)
        Add2_lstStatus("Setting Thumbnail Image")

        If Frame.Size.Width < 0 Or Frame.Size.Height < 0 Then
            Add2_lstStatus("Passed Frame size is invalid!", True)
            Exit Sub
        End If

        ' The box first takes the frame's pixel size; the loops below then scale it.
        picBoxWide.Size = Frame.Size
        ' The picture box gets a copy, so disposing Frame just below does not affect the preview.
        picBoxWide.Image = New Bitmap(Frame)


        Frame.Dispose() 'destroy
        Frame = Nothing


        'START FRAME SCALE

        Dim ScaleSize As Size = Me.picBoxWide.Size

        ' Each step adds one pixel of height and recomputes the width from the current ratio. A
        ' 1760x90 strip against a 120-pixel-high picDST takes 30 steps and ends near 2347x120.
        If picBoxWide.Height < picDST.Height Then
            While picBoxWide.Height < picDST.Height
                Dim ScaleCalc As Double = (ScaleSize.Width / ScaleSize.Height)
                ScaleSize.Height = ScaleSize.Height + 1
                ScaleSize.Width = ScaleSize.Height * ScaleCalc
                picBoxWide.Size = ScaleSize
            End While

        Else
            ' Shrinking stops as soon as either side fits inside picDST, so the preview still
            ' covers the other dimension fully.
            While Not (picBoxWide.Height <= picDST.Height Or picBoxWide.Width <= picDST.Width)
                Dim ScaleCalc As Double = (ScaleSize.Width / ScaleSize.Height)
                ScaleSize.Height = ScaleSize.Height - 1
                ScaleSize.Width = ScaleSize.Height * ScaleCalc
                picBoxWide.Size = ScaleSize
            End While

            picBoxWide.Invalidate()
            picBoxWide.Update()
        End If

        'END FRAME SCALE

        'BEGIN SET LOCATION
        Dim loc As New Point

        ' A box wider than tall is aligned to picCap's top and centred horizontally; any other is
        ' aligned to picCap's left and centred vertically.
        If picBoxWide.Width > picBoxWide.Height Then
            loc.Y = picCap.Location.Y
            ' Example: a 2347-wide box over a 200-wide picCap gives (2347 - 200) / 2 = 1073.5,
            ' stored as 1074, so the box starts 1074 pixels left of picCap and the two centres
            ' line up.
            Dim Delta As Integer = (picBoxWide.Width - picCap.Width) / 2
            loc.X = (picCap.Location.X - Delta)

        Else
            loc.X = picCap.Location.X
            Dim Delta As Integer = (picBoxWide.Height - picCap.Height) / 2
            loc.Y = (picCap.Location.Y - Delta)
        End If

        picBoxWide.Location = loc

        'Save to path
        SRC_Media_Thumb = ThumbDir & DST_Bitmap_Path

        'END SET LOCATION
    End Sub
    ''' <summary>
    ''' Outlines picCap with four 1-pixel labels brought to the front, so the capture frame stays
    ''' visible over the preview that moves beneath it. The bottom and right lines sit just outside
    ''' picCap, at Top + Height and Left + Width.
    ''' </summary>
    Private Sub DrawBox()
        With lbltop
            .Height = 1
            .Width = (picCap.Width)
            .Top = picCap.Top
            .Left = picCap.Left
            .BringToFront()
        End With
        With lblBottom
            .Height = 1
            .Width = (picCap.Width)
            .Top = (picCap.Top + picCap.Height)
            .Left = picCap.Left
            .BringToFront()
        End With
        'Draw left and right edges of box
        With lblLeft
            .Height = (picCap.Height)
            .Width = 1
            .Top = (picCap.Top)
            .Left = (picCap.Left)
            .BringToFront()
        End With
        With lblRight
            .Height = (picCap.Height)
            .Width = 1
            .Top = (picCap.Top)
            .Left = (picCap.Left + picCap.Width)
            .BringToFront()
        End With
    End Sub
#Region "ThumbnailCapture"
    ''' <summary>
    ''' SRC_Media_Orig is the chosen source path set by SingleFileImport. SRC_Media_Thumb is where
    ''' SaveThumb writes the thumbnail and where SetButtonFace expects to find it.
    ''' </summary>
    Private SRC_Media_Orig As String, SRC_Media_Thumb As String
    Private Zoomed As Boolean
    Private tmpFileName As String
    Private ThumbDir As String
    ''' <summary>
    ''' When True, btnSelectDisplay does not advance the wizard.
    ''' </summary>
    Private bQuickImport As Boolean
    ''' <summary>
    ''' Shown as a percentage in lblFramePercentage after a video preview is built.
    ''' </summary>
    Private FramePosition As Integer = 5
    ''' <summary>
    ''' Frame count and size caps passed to glob_mrFrameExtractor. The wide-sign rule in
    ''' Copy10Frames and Copy1Frame changes them to 4 frames, a width cap of 0, and a height cap of
    ''' 0 or 80.
    ''' </summary>
    Private iNumberOfFrames As Integer = 11
    Private iFrameWidth As Integer = 150
    Private iFrameHeight As Integer = 0
    ''' <summary>
    ''' Field initializers run in declaration order, so this array is sized from iNumberOfFrames =
    ''' 11 and has slots 0 to 10. Later changes to iNumberOfFrames do not resize it.
    ''' </summary>
    Private bTiles(iNumberOfFrames - 1) As Bitmap
    Private SampleFrameSize As New Rectangle(0, 0, 0, 0)
    ''' <summary>
    ''' Start of the current extractor wait, moved forward whenever a progress message arrives.
    ''' </summary>
    Private dtStartTimeoutCountingFromHere As DateTime
    ''' <summary>
    ''' Mouse position inside picBoxWide at MouseDown, used as the grab point while dragging.
    ''' </summary>
    Private iMseOrig_X As Integer
    Private iMseOrig_Y As Integer
    ''' <summary>
    ''' True between MouseDown and MouseUp on picBoxWide; MouseMove only moves the box while it is
    ''' set.
    ''' </summary>
    Private bDragging As Boolean


    Private Sub btnSaveThumb_Click(sender As System.Object, e As System.EventArgs) Handles btnSaveThumb.Click 'Save 
        SaveThumb()
    End Sub
    ''' <summary>
    ''' Writes what lies under picCap as a JPEG at SRC_Media_Thumb. It first redraws
    ''' picBoxWide.Image at the box's on-screen height, with the width taken from the image's own
    ''' ratio. It then copies the picCap-sized rectangle at picCap's offset from picBoxWide into a
    ''' picCap-sized bitmap, so both zoom and drag are reflected. After saving it shows the loop and
    ''' bug options for video and calls SetButtonFace. Nothing happens while SRC_Media_Thumb is
    ''' empty.
    ''' </summary>
    Private Sub SaveThumb()
        If Not SRC_Media_Thumb = "" Then

            Dim ImageThumbnail As Bitmap = Nothing
            Try
                ImageThumbnail = New Bitmap(picCap.Width, picCap.Height)
            Catch ex As Exception
                ImageThumbnail = Nothing
            End Try
            If Not ImageThumbnail Is Nothing Then
                Dim ImgThumbGraphic As Graphics = Nothing
                Try
                    ImgThumbGraphic = Graphics.FromImage(ImageThumbnail)
                Catch ex As Exception
                    ImgThumbGraphic = Nothing
                End Try
                If Not ImgThumbGraphic Is Nothing Then
                    ImgThumbGraphic.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                    ImgThumbGraphic.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                    ImgThumbGraphic.InterpolationMode = Drawing2D.InterpolationMode.Low
                    ImgThumbGraphic.CompositingMode = Drawing2D.CompositingMode.SourceOver
                    ImgThumbGraphic.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed
                    Dim desRect As New Rectangle(0, 0, picCap.Width, picCap.Height)

                    Dim scaleFactor As Double = picBoxWide.Image.Width / picBoxWide.Image.Height

                    ' Ratio of image pixels to on-screen height. It is positive whenever both
                    ' heights are, which selects the offset rectangle below.
                    Dim ScalePicBoxWithPic As Double = picBoxWide.Image.Height / picBoxWide.Height

                    ' Example: a 1760x90 image shown in a 120-high box gives TempW = 120 x 19.56,
                    ' about 2347, and TempH = 120.
                    Dim TempW As Integer = picBoxWide.Height * scaleFactor
                    Dim TempH As Integer = picBoxWide.Height
                    Dim ImageScaleSize As Bitmap = Nothing
                    Try
                        ImageScaleSize = New Bitmap(TempW, TempH)
                    Catch ex As Exception
                        ImageScaleSize = Nothing
                    End Try
                    Dim Gfx As Graphics = Nothing
                    If Not ImageScaleSize Is Nothing Then
                        Gfx = Nothing
                        Try
                            Gfx = Graphics.FromImage(ImageScaleSize)
                        Catch ex As Exception
                            Gfx = Nothing
                        End Try
                        If Not Gfx Is Nothing Then
                            Gfx.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
                            Gfx.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                            Gfx.InterpolationMode = Drawing2D.InterpolationMode.Low
                            Gfx.CompositingMode = Drawing2D.CompositingMode.SourceOver
                            Gfx.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed
                            Try
                                Gfx.DrawImage(picBoxWide.Image, New Rectangle(0, 0, TempW, TempH), New Rectangle(0, 0, picBoxWide.Image.Width, picBoxWide.Image.Height), GraphicsUnit.Pixel)
                                Gfx.Dispose()
                            Catch ex As Exception

                            End Try
                            Gfx = Nothing


                            ' These offsets compare two control locations, so picCap and
                            ' picBoxWide must share a parent to line up. Example: picCap at (300,
                            ' 200) and picBoxWide at (-774, 180) give a source rectangle starting
                            ' at (1074, 20).
                            Dim AbsY As Integer = picCap.Location.Y - picBoxWide.Location.Y
                            Dim AbsX As Integer = picCap.Location.X - picBoxWide.Location.X

                            Dim srcRect As Rectangle
                            If ScalePicBoxWithPic > 0 Then
                                srcRect = New Rectangle(AbsX, AbsY, picCap.Width, picCap.Height)
                            Else
                                srcRect = New Rectangle(0, 0, picCap.Width, picCap.Height)
                            End If
                            Try
                                ImgThumbGraphic.DrawImage(ImageScaleSize, desRect, srcRect, GraphicsUnit.Pixel)
                                ImgThumbGraphic.Dispose()
                            Catch ex As Exception

                            End Try

                            ImgThumbGraphic = Nothing
                            If Not ImageScaleSize Is Nothing Then
                                ImageScaleSize.Dispose()
                            End If
                            ImageScaleSize = Nothing
                            If Not System.IO.Directory.Exists(ThumbDir) Then
                                Try
                                    System.IO.Directory.CreateDirectory(ThumbDir)
                                Catch ex As Exception
                                    Exit Sub
                                End Try
                            End If
                            ' A delete failure is only logged; the FileMode.Create write below
                            ' still replaces the file if it can.
                            If System.IO.File.Exists(SRC_Media_Thumb) Then
                                Try
                                    System.IO.File.Delete(SRC_Media_Thumb)
                                Catch ex As Exception
                                    If Not ex.Message Is Nothing Then
                                        LOG.AddMSG("frmImport->SaveThumb-> Error Deleting Thumbnail Image " & ex.Message.ToString, True)
                                    Else
                                        LOG.AddMSG("frmImport->SaveThumb-> Error Deleting Thumbnail Image []", True)
                                    End If
                                End Try
                            End If
                            Try
                                Using fs As New FileStream(SRC_Media_Thumb, FileMode.Create)
                                    ImageThumbnail.Save(fs, Imaging.ImageFormat.Jpeg)
                                End Using
                                ImageThumbnail.Dispose()
                                ImageThumbnail = Nothing
                            Catch ex As Exception
                                If Not ex.Message Is Nothing Then
                                    LOG.AddMSG("frmImport->SaveThumb 2-> Error Deleting Thumbnail Image " & ex.Message.ToString, True)
                                Else
                                    LOG.AddMSG("frmImport->SaveThumb 2-> Error Deleting Thumbnail Image []", True)
                                End If
                            End Try

                            'we have a thumbnail file at save point path  


                            If eSelectedType = FileType.Video Then
                                cbox_Loop.Visible = True
                                cbox_ShowBug.Visible = True
                            End If

                            ' SetButtonFace closes and disposes the form when it gets past its
                            ' checks, so nothing after this call should rely on the form.
                            SetButtonFace()
                        End If
                    End If
                End If
            End If
        End If
    End Sub
#End Region
#Region "Setting Page 2.."


    Private Sub btnSetButtonFace_Click(sender As System.Object, e As System.EventArgs) Handles btnSetButtonFace.Click
        SetButtonFace()
    End Sub
    ''' <summary>
    ''' Applies the import to the button named by _iSelectedButtonTagNumber. It finds that button's
    ''' ucMediaBtn panel and copies the clip behaviour settings to both the panel and the
    ''' glob_ButtonPage.MediaButtons entry at that index. It points the entry at MediaDir plus the
    ''' source file name and at SRC_Media_Thumb, then closes the form. Nothing is done unless a
    ''' display is selected, the panel is found and the thumbnail file exists.
    ''' </summary>
    Private Sub SetButtonFace()
        'Assign ButtonFace to mediabutton

        If Not _sSelectedDisplay = "" Then
            Dim rPanel As New ucMediaBtn
            If glob_Find_ucMediaButton(rPanel, _iSelectedButtonTagNumber) Then
                If rPanel Is Nothing Then
                Else 'GET DISPLAY and assign to mbutton destination
                    If Not System.IO.File.Exists(SRC_Media_Thumb) Then
                        LOG.AddMSG("frmImport->SetButtonFace-> Thumbnail Image does not exist in Thumbs Directory", True)
                        Exit Sub
                    End If
                    rPanel.LoopAlways = glob_ProgramSettings.Clip_Behaviour.LoopMedia
                    rPanel.ShowBug = glob_ProgramSettings.Clip_Behaviour.ShowOnBackgroundLayer
                    rPanel.TransitionName = glob_ProgramSettings.Clip_Behaviour.TransitionName
                    rPanel.TransitionCurve = glob_ProgramSettings.Clip_Behaviour.TransitionCurve
                    rPanel.TransitionDuration = glob_ProgramSettings.Clip_Behaviour.TransitionDuration
                    rPanel.RenderAudio = glob_ProgramSettings.Clip_Behaviour.RenderAudio
                    rPanel.ResizeMethod = glob_ProgramSettings.Clip_Behaviour.ResizeMethod
                    ' Releases the preview bitmap before the form closes below.
                    picBoxWide.Image.Dispose()


                    ' The source's file name is used for both the label and the library path,
                    ' since the library copy has the same name.
                    Dim file As New System.IO.FileInfo(SRC_Media_Orig)

                    rPanel.ChannelColor = glob_GetIDColorFromName(_sSelectedDisplay.Trim.ToUpper)

                    If eSelectedType = FileType.Image Then
                        cbox_Loop.Visible = False
                        cbox_ShowBug.Visible = False
                        rPanel.LoopAlways = True
                    Else
                        rPanel.LoopAlways = glob_ProgramSettings.Clip_Behaviour.LoopMedia
                    End If
                    ' Here the tag number is used directly as the MediaButtons index, whereas
                    ' AddToAvailableButton finds a free entry and uses its ButtonItemNumber.
                    glob_ButtonPage.MediaButtons(_iSelectedButtonTagNumber).VideoDestination = _sSelectedDisplay.Trim.ToUpper
                    glob_ButtonPage.MediaButtons(_iSelectedButtonTagNumber).ShowOnBackgroundLayer = glob_ProgramSettings.Clip_Behaviour.ShowOnBackgroundLayer

                    rPanel.ShowBug = glob_ProgramSettings.Clip_Behaviour.ShowOnBackgroundLayer
                    'Force same name
                    If Not String.IsNullOrEmpty(file.Extension) Then
                        ' The label is the file name with its extension text removed, the same
                        ' rule the callers of AddToAvailableButton use.
                        rPanel.ThumbNailLabel = file.Name.Replace(file.Extension, "")
                    End If
                    glob_ButtonPage.MediaButtons(_iSelectedButtonTagNumber).SRC_Path = (MediaDir & file.Name)
                    'Image or Video?
                    Select Case eSelectedType
                        Case FileType.Video
                            cbox_Loop.Visible = True
                            cbox_ShowBug.Visible = True
                            glob_ButtonPage.MediaButtons(_iSelectedButtonTagNumber).SRC_Type = clsMediaButton.SRCTypes.Video
                            glob_ButtonPage.MediaButtons(_iSelectedButtonTagNumber).LoopMedia = glob_ProgramSettings.Clip_Behaviour.LoopMedia
                            rPanel.MediaType = ucMediaBtn.SRCTypes.Video
                        Case FileType.Image
                            glob_ButtonPage.MediaButtons(_iSelectedButtonTagNumber).SRC_Type = clsMediaButton.SRCTypes.Image
                            glob_ButtonPage.MediaButtons(_iSelectedButtonTagNumber).LoopMedia = True
                            rPanel.MediaType = ucMediaBtn.SRCTypes.Image
                    End Select

                    glob_ButtonPage.MediaButtons(_iSelectedButtonTagNumber).ThumbnailPath = SRC_Media_Thumb
                    rPanel.ThumbNailPath = SRC_Media_Thumb
                    glob_ButtonPage.MediaButtons(_iSelectedButtonTagNumber).TransitionName = glob_ProgramSettings.Clip_Behaviour.TransitionName
                    glob_ButtonPage.MediaButtons(_iSelectedButtonTagNumber).TransitionCurve = glob_ProgramSettings.Clip_Behaviour.TransitionCurve
                    glob_ButtonPage.MediaButtons(_iSelectedButtonTagNumber).TransitionDuration = glob_ProgramSettings.Clip_Behaviour.TransitionDuration
                    glob_ButtonPage.MediaButtons(_iSelectedButtonTagNumber).RenderAudio = glob_ProgramSettings.Clip_Behaviour.RenderAudio
                    glob_ButtonPage.MediaButtons(_iSelectedButtonTagNumber).AutoCloseAtEnd = glob_ProgramSettings.Clip_Behaviour.AutoCloseAtEnd
                    glob_ButtonPage.MediaButtons(_iSelectedButtonTagNumber).AutoStart = glob_ProgramSettings.Clip_Behaviour.AutoStart
                    glob_ButtonPage.MediaButtons(_iSelectedButtonTagNumber).ClipStopMethod = glob_ProgramSettings.Clip_Behaviour.ClipStopMethod
                    glob_ButtonPage.MediaButtons(_iSelectedButtonTagNumber).ResizeMethod = glob_ProgramSettings.Clip_Behaviour.ResizeMethod
                    ' A GUID is assigned only when the entry has none, so importing again into the
                    ' same button keeps its identity.
                    If glob_ButtonPage.MediaButtons(_iSelectedButtonTagNumber).ButtonGUID.Trim = "" Then
                        glob_ButtonPage.MediaButtons(_iSelectedButtonTagNumber).ButtonGUID = System.Guid.NewGuid().ToString
                    End If
                    rPanel.picbox_ThumbNail_Refresh()
                    'set button records for import
                    Me.Close()
                    Me.Dispose()
                End If
            End If
        End If

    End Sub
#End Region
#Region "PageControls"
    ''' <summary>
    ''' Advances the wizard one tab when a display is selected, unless bQuickImport is set.
    ''' </summary>
    Private Sub btnSelectDisplay_Click(sender As System.Object, e As System.EventArgs) Handles btnSelectDisplay.Click
        If Not lstbx_Displays.SelectedIndex = -1 Then
            If bQuickImport = False Then
                tabImportWizard.SelectedIndex = tabImportWizard.SelectedIndex + 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves two tabs ahead, passing over the page in between.
    ''' </summary>
    Private Sub btnNxt_copy_Click(sender As System.Object, e As System.EventArgs) Handles btnNxt_copy.Click
        tabImportWizard.SelectedIndex = tabImportWizard.SelectedIndex + 2
    End Sub

    Private Sub picBoxWide_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles picBoxWide.MouseDown
        iMseOrig_X = e.X
        iMseOrig_Y = e.Y
        bDragging = True
    End Sub

    ''' <summary>
    ''' e is relative to picBoxWide, which moves with the cursor, so the offset from the grab point
    ''' is exactly the distance to move, and moving by it keeps the grab point under the pointer.
    ''' The form's cursor is set to SizeAll while dragging.
    ''' </summary>
    Private Sub picBoxWide_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles picBoxWide.MouseMove
        If bDragging = True Then
            Cursor = Cursors.SizeAll
            picBoxWide.Top = picBoxWide.Top + (e.Y - iMseOrig_Y)
            picBoxWide.Left = picBoxWide.Left + (e.X - iMseOrig_X)

        End If
    End Sub

    Private Sub picBoxWide_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles picBoxWide.MouseUp
        bDragging = False
    End Sub


    ''' <summary>
    ''' Widens the box by 10 pixels and recomputes the height from the image's ratio: a 400x200
    ''' image shown 300 wide becomes 310x155.
    ''' </summary>
    Private Sub btnZ2_Click(sender As System.Object, e As System.EventArgs) Handles btnZ2.Click 'ZOOM in
        Dim ScaleCalc As Double = (picBoxWide.Image.Width / picBoxWide.Image.Height)
        picBoxWide.Width = picBoxWide.Width + 10
        picBoxWide.Height = picBoxWide.Width / ScaleCalc
    End Sub

    ''' <summary>
    ''' Zooming out stops once the width is 100 or less, so from a wider start the smallest width
    ''' reached is between 91 and 100; for example, 105 goes to 95 and stays there.
    ''' </summary>
    Private Sub btnZ1_Click(sender As System.Object, e As System.EventArgs) Handles btnZ1.Click 'zoomout
        Dim ScaleCalc As Double = (picBoxWide.Image.Width / picBoxWide.Image.Height)
        If picBoxWide.Width > 100 Then
            picBoxWide.Width = picBoxWide.Width - 10
            picBoxWide.Height = picBoxWide.Width / ScaleCalc
        End If
    End Sub

#End Region
    ''' <summary>
    ''' Returns a new half-size copy of SRCPic, or Nothing if a bitmap or graphics object cannot be
    ''' created. For example, 400x300 gives 200x150, and 401 wide gives 200 because Math.Round
    ''' rounds halves to even. The source is copied first, so drawing reads from that copy. Drawing
    ''' one pixel past each edge fills the last row and column.
    ''' </summary>
    Private Function ScaleBMP(SRCPic As Bitmap) As Bitmap
        Dim scale As Single = 0.5 'half 

        Dim g As Bitmap = Nothing
        Try
            g = New Bitmap(SRCPic)
        Catch ex As Exception
            g = Nothing
        End Try
        If g Is Nothing Then
            Return Nothing
        End If


        ''''''''''''''''''''''''''''''''''''''
        'Create a bitmap and graphics for our new find resized bitmap
        ''''''''''''''''''''''''''''''''''''''

        Dim b As Bitmap = Nothing
        Try
            b = New Bitmap(CInt(Math.Round(g.Width * scale)), CInt(Math.Round(g.Height * scale)))
        Catch ex As Exception
            b = Nothing
        End Try
        If b Is Nothing Then
            Return Nothing
        End If

        Dim gBmp As Graphics = Nothing
        Try
            gBmp = Graphics.FromImage(b)
        Catch ex As Exception
            gBmp = Nothing
        End Try
        If gBmp Is Nothing Then
            Return Nothing
        Else

            gBmp.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
            gBmp.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
            '
            gBmp.InterpolationMode = Drawing2D.InterpolationMode.Low
            gBmp.CompositingMode = Drawing2D.CompositingMode.SourceOver
            gBmp.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed

            Try
                gBmp.DrawImage(g, 0, 0, b.Width + 1, b.Height + 1)
            Catch ex As Exception

            End Try

            Return b
        End If
    End Function


    Private Sub btn_Exit_Click(sender As System.Object, e As EventArgs) Handles btn_Exit.Click
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub TabPage1_Click(sender As System.Object, e As System.EventArgs) Handles TabPage1.Click

    End Sub
End Class
