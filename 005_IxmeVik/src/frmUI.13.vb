' Fills the selected button slot with media, playlists, overlays, links or command files, in
' response to tool-strip menu clicks. Most handlers read the shared iSelectedButtonTagNumber,
' where -1 means no selection, and get a path or name through a dialog. They then build a
' clsMediaButton with a source type, path, thumbnail field and destination, give it a GUID if it
' has none, pass it to glob_ButtonAvailable with True, and call RefreshCurrentTabOnly. The
' remaining handlers pass the slot number to another form (frmImport, frmExistingItems,
' frmPlayListEdit, frmTemplate, diaLinkedProperties, frmCreateExternalCMD) and create no button
' themselves. Shared state used across them includes MediaDir, glob_ButtonPage.MediaButtons,
' Displays and the single myTemplateEditor instance.
Imports System.IO
Imports Newtonsoft
Imports System.ServiceProcess
Imports System.Management
Imports Newtonsoft.Json
Imports System.Threading.Thread
Imports IxmeVik.MelteRoLockingSystem
Imports System.Net.Sockets
Imports System.Text.UTF8Encoding
Imports WebSocketSharp
Imports System.Net.Mime.MediaTypeNames
Imports System.Windows.Media.Animation
Imports System.Math
Imports DxPlay
Imports System.Runtime.InteropServices

Partial Public Class frmUI
    Inherits System.Windows.Forms.Form

#Region " Tool Strip Item Clicks "

    ''' <summary>
    ''' Video import is left entirely to frmImport, which receives the selected slot number and the
    ''' Video file type; this handler creates no button itself.
    ''' </summary>
    Private Sub tsImportVideo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsImportVideo.Click
        If Me Is Nothing Or Me.IsDisposed Then Exit Sub
        bMouseDown = False
        ' As in the other handlers, -1 means no button is selected, and nothing is opened in that
        ' case.
        If iSelectedButtonTagNumber = -1 Then Exit Sub
        Using dImport As New frmImport()
            dImport.InitializeValues(iSelectedButtonTagNumber, frmImport.FileType.Video)
            dImport.ShowDialog(Me)

            dImport.Close()
            dImport.Dispose()
        End Using
    End Sub
    ''' <summary>
    ''' Copies the chosen audio files into the Audio subfolder of MediaDir and builds Audio buttons
    ''' that point at the copies. With one file, the selected slot is used as it is; with several,
    ''' each file goes to the first free slot found at or after the selected one.
    ''' </summary>
    Private Sub tsImportAudio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsImportAudio.Click
        If glob_ButtonPage.MediaButtons Is Nothing Then Exit Sub
        bMouseDown = False
        If iSelectedButtonTagNumber = -1 Then Exit Sub
        _OpenFileDialog.Filter = "Audio Files|*.wav;*.mp3"
        _OpenFileDialog.ShowHelp = True
        ' Multiselect lets the user pick several files, which sends control into the multi-file
        ' branch below instead of the single-file one.
        _OpenFileDialog.Multiselect = True
        _OpenFileDialog.AutoUpgradeEnabled = False
        _OpenFileDialog.InitialDirectory = "C:\"
        _OpenFileDialog.RestoreDirectory = True

        If Me Is Nothing Or Me.IsDisposed Then Exit Sub
        If _OpenFileDialog.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        ' The backslash is appended to the shared MediaDir itself, not to a local copy, so the
        ' change persists for later readers. Example: "D:\Media" becomes "D:\Media\" and AudDir
        ' becomes "D:\Media\Audio\".
        If Not MediaDir.EndsWith("\") Then MediaDir &= "\"
        Dim AudDir As String = MediaDir & "Audio\"
        ' If the Audio folder cannot be created, the error is logged and the import stops; no file
        ' is copied or assigned.
        If Not New System.IO.DirectoryInfo(AudDir).Exists Then
            Dim bError As Boolean = False
            Try
                Directory.CreateDirectory(AudDir)
            Catch ex As Exception
                LOG.AddMSG("Creating folder " & AudDir & " " & ex.Message, True)
                bError = True
            End Try
            If bError Then Exit Sub
        End If

        If _OpenFileDialog.FileNames Is Nothing Then Exit Sub
        ' A single selection uses FileName and writes to the selected slot without checking
        ' whether that slot is already occupied.
        If _OpenFileDialog.FileNames.Length = 1 Then

            Dim sFilePath As String = _OpenFileDialog.FileName
            If sFilePath = "" Then Exit Sub
            Dim FinfSrc As System.IO.FileInfo = New System.IO.FileInfo(sFilePath)
            If Not Directory.Exists(AudDir) Then Directory.CreateDirectory(AudDir)
            ' The copy runs only when no file of that name is already in the Audio folder, so an
            ' existing file with the same name is reused rather than replaced, even though Copy is
            ' told to overwrite.
            If Not glob_FileExists(AudDir & FinfSrc.Name) Then File.Copy(_OpenFileDialog.FileName, AudDir & FinfSrc.Name, True)

            Dim tButton As New clsMediaButton
            tButton.LoopMedia = False
            tButton.ButtonItemNumber = iSelectedButtonTagNumber
            tButton.SRC_Type = clsMediaButton.SRCTypes.Audio
            tButton.SRC_Path = AudDir & FinfSrc.Name
            ' "AUDIO" goes into both the destination and thumbnail fields as a marker rather than
            ' a display name or image path, matching the other audio handlers.
            tButton.VideoDestination = "AUDIO"
            tButton.ThumbnailPath = "AUDIO"
            tButton.TransitionName = ""
            tButton.TransitionCurve = ""
            tButton.TransitionDuration = 0.5
            ' A GUID is generated only if the button has none, so each button passed to
            ' glob_ButtonAvailable here carries a non-empty identifier.
            If tButton.ButtonGUID.Trim = "" Then tButton.ButtonGUID = System.Guid.NewGuid.ToString
            glob_ButtonAvailable(tButton, True)
            RefreshCurrentTabOnly()
            tButton = Nothing
            FinfSrc = Nothing
            Exit Sub
        ElseIf _OpenFileDialog.FileNames.Length > 1 Then
            ' Empty entries are skipped; each remaining file is copied first and only then given a
            ' slot.
            For Each sFilePath As String In _OpenFileDialog.FileNames
                If sFilePath = "" Then Continue For
                Dim FinfSrc As System.IO.FileInfo = New System.IO.FileInfo(sFilePath)
                If Not Directory.Exists(AudDir) Then Directory.CreateDirectory(AudDir)
                If Not glob_FileExists(AudDir & FinfSrc.Name) Then File.Copy(sFilePath, AudDir & FinfSrc.Name, True)
                Dim iCurrentSelectedPosition As Integer = -1
                If (glob_ButtonPage IsNot Nothing AndAlso glob_ButtonPage.MediaButtons IsNot Nothing) Then
                    ' The scan starts at the selected slot and moves upward, so slots below the
                    ' selection are never used. A slot counts as free when its type is None and
                    ' its path is empty; null entries are passed over.
                    For lp As Integer = iSelectedButtonTagNumber To glob_ButtonPage.MediaButtons.Length - 1
                        If glob_ButtonPage.MediaButtons(lp) Is Nothing Then Continue For
                        Dim imButton As clsMediaButton = glob_ButtonPage.MediaButtons(lp)
                        If imButton.SRC_Type = clsMediaButton.SRCTypes.None And imButton.SRC_Path = "" Then
                            iCurrentSelectedPosition = imButton.ButtonItemNumber 'GET FIRST BUTTON LOCATION FROM CURRENT SELECTED ONWARDS WITH NO IMAGE
                            Exit For
                        End If
                    Next
                End If
                ' When no free slot is found for a file, that file and all later ones get no
                ' button, although this file has already been copied into the Audio folder.
                If iCurrentSelectedPosition = -1 Then Exit For 'WHEN A BUTTON POSITON HAS BEEN USED EXIT FOR IF THERE ARE NO BUTTONS STILL AVAILABLE.

                Dim nuImage As New clsMediaButton
                nuImage.ButtonItemNumber = iCurrentSelectedPosition
                nuImage.LoopMedia = False
                nuImage.SRC_Type = clsMediaButton.SRCTypes.Audio
                nuImage.SRC_Path = AudDir & FinfSrc.Name
                nuImage.VideoDestination = "AUDIO"
                nuImage.ThumbnailPath = "AUDIO"
                If nuImage.ButtonGUID.Trim = "" Then nuImage.ButtonGUID = System.Guid.NewGuid.ToString
                glob_ButtonAvailable(nuImage, True)
                RefreshCurrentTabOnly()
                FinfSrc = Nothing
                nuImage = Nothing
            Next
        End If
    End Sub

    ''' <summary>
    ''' Picking an existing image or video goes through frmExistingItems, which receives the slot
    ''' number and source type; what happens to the chosen item is decided inside that form.
    ''' </summary>
    Private Sub tsExistImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsExistImage.Click
        bMouseDown = False
        If iSelectedButtonTagNumber = -1 Then Exit Sub
        If Me Is Nothing Or Me.IsDisposed Then Exit Sub
        Using Dlg As New frmExistingItems
            Dlg.InitializeForm(iSelectedButtonTagNumber, frmExistingItems.SRCTypes.Image)
            Dlg.ShowDialog(Me)
            Dlg.Close()
            Dlg.Dispose()
        End Using
        ' Forces a full garbage collection after the dialog has been released.
        System.GC.Collect()
    End Sub
    Private Sub tsExistVideo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsExistVideo.Click
        bMouseDown = False
        If iSelectedButtonTagNumber = -1 Then Exit Sub
        If Me Is Nothing Or Me.IsDisposed Then Exit Sub
        Using frmExisting As New frmExistingItems
            frmExisting.InitializeForm(iSelectedButtonTagNumber, frmExistingItems.SRCTypes.Video)
            frmExisting.ShowDialog(Me)
            frmExisting.Close()
            frmExisting.Dispose()
        End Using
    End Sub
    ''' <summary>
    ''' Assigns an existing audio file, chosen through diaExistTmpAudio in Audio mode, to the
    ''' selected slot; the file is referenced in place, not copied.
    ''' </summary>
    Private Sub tsExistAudio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsExistAudio.Click
        If iSelectedButtonTagNumber = -1 Then Exit Sub
        If Me Is Nothing Or Me.IsDisposed Then Exit Sub
        Using Dlg As New diaExistTmpAudio
            Dlg.CurrentType = diaExistTmpAudio.FileType_.Audio
            Dlg.ShowDialog(Me)
            If Dlg.DialogResult = DialogResult.OK Then
                ' The chosen path is read from the dialog's text box before Close and Dispose are
                ' called on the dialog.
                Dim sAudPath As String = Dlg.txtSelectedTemplatePath.Text
                Dlg.Close()
                Dlg.Dispose()
                ' A path that does not exist stops the handler with an error box, and no button is
                ' created.
                If Not glob_FileExists(sAudPath) Then
                    MsgBox("Selected audio clip does not exist", MsgBoxStyle.Critical, "Missing File")
                    Exit Sub
                End If
                If sAudPath = "" Then Exit Sub

                Dim tmpButton As New clsMediaButton
                tmpButton.ButtonItemNumber = iSelectedButtonTagNumber
                With tmpButton
                    .SRC_Type = clsMediaButton.SRCTypes.Audio
                    .SRC_Path = sAudPath
                    .ThumbnailPath = "AUDIO"
                    .VideoDestination = "AUDIO"
                End With
                ' Default properties are applied after the source fields are set and before the
                ' GUID check and the hand-off.
                glob_MediaButton_ApplyDefaultProperties(tmpButton)
                If tmpButton.ButtonGUID.Trim = "" Then tmpButton.ButtonGUID = System.Guid.NewGuid.ToString
                glob_ButtonAvailable(tmpButton, True)
                RefreshCurrentTabOnly()
                tmpButton = Nothing
            Else
                Dlg.Close()
                Dlg.Dispose()
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Assigns an existing overlay template to the selected slot. When there is exactly one
    ''' display, that display is the destination; otherwise the user picks one in diaSelectDisplay.
    ''' The thumbnail path is built under MediaDir\Thumbs\Templates.
    ''' </summary>
    Private Sub tsExistOverlay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsExistOverlay.Click
        If iSelectedButtonTagNumber = -1 Then Exit Sub
        If Me Is Nothing Or Me.IsDisposed Then Exit Sub
        Using Dlg As New diaExistTmpAudio
            Dlg.CurrentType = diaExistTmpAudio.FileType_.Template
            Dlg.ShowDialog(Me)
            If Dlg.DialogResult = DialogResult.OK Then
                Dim sTemplatePath As String = Dlg.txtSelectedTemplatePath.Text

                Dlg.Close()
                Dlg.Dispose()
                Dim tmpButton As New clsMediaButton
                tmpButton.ButtonItemNumber = iSelectedButtonTagNumber
                'DETERMINE VIDEO DESTINATION FOR TEMPLATE
                If sTemplatePath <> "" Then

                    ' With a single entry in Displays no prompt is shown, and its DisplayName,
                    ' trimmed and upper-cased, becomes the destination.
                    If Displays.Length = 1 Then
                        tmpButton.VideoDestination = Displays(0).DisplayName.Trim.ToUpper
                    Else
                        Dim sDestination As String = ""
                        Using diaDest As New diaSelectDisplay
                            ' Cancelling the display prompt leaves from inside the Using block, so
                            ' no button is created.
                            If diaDest.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then Exit Sub
                            sDestination = diaDest.lstbx_Displays.Text.Trim.ToUpper
                            diaDest.Close()
                            diaDest.Dispose()
                        End Using
                        ' If the user confirms with no display selected, VideoDestination keeps
                        ' whatever value the new button already had.
                        If sDestination.Trim <> "" Then tmpButton.VideoDestination = sDestination.Trim.ToUpper
                    End If
                    Dim sTemplateName As String = IO.Path.GetFileNameWithoutExtension(sTemplatePath)
                    Dim sImgPath As String = MediaDir
                    If Not sImgPath.EndsWith("\") Then sImgPath &= "\"
                    ' The thumbnail name is the template's file name without its extension, plus
                    ' ".bmp". For example, template "Score.xyz" with MediaDir "D:\Media" gives
                    ' "D:\Media\Thumbs\Templates\Score.bmp". Only the path is stored; nothing here
                    ' creates or checks that image.
                    sImgPath = sImgPath & "Thumbs\Templates\" & sTemplateName & ".bmp"
                    With tmpButton
                        .SRC_Type = clsMediaButton.SRCTypes.Template
                        .SRC_Path = sTemplatePath
                        .ThumbnailPath = sImgPath
                    End With
                    glob_MediaButton_ApplyDefaultProperties(tmpButton)

                    If tmpButton.ButtonGUID.Trim = "" Then tmpButton.ButtonGUID = System.Guid.NewGuid.ToString
                    glob_ButtonAvailable(tmpButton, True)
                    RefreshCurrentTabOnly()
                    tmpButton = Nothing
                End If
            Else
                Dlg.Hide()
                Dlg.Close()
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Assigns an existing command file to the selected slot, and the file's extension decides
    ''' which kind of button is built.
    ''' </summary>
    Private Sub tsExistingExtrnalCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsExistingExtrnalCmd.Click
        If iSelectedButtonTagNumber = -1 Then Exit Sub
        If Me Is Nothing Or Me.IsDisposed Then Exit Sub
        Using Dlg As New diaExistTmpAudio
            Dlg.CurrentType = diaExistTmpAudio.FileType_.ExternalCmd
            Dlg.ShowDialog(Me)
            If Dlg.DialogResult = DialogResult.OK Then
                Dim sCmdPath As String = Dlg.txtSelectedTemplatePath.Text
                Dlg.Close()
                Dlg.Dispose()
                If Not glob_FileExists(sCmdPath) Then
                    MsgBox("Selected command file does not exist", MsgBoxStyle.Critical, "Missing File")
                    Exit Sub
                End If
                If sCmdPath = "" Then Exit Sub

                Dim tmpButton As New clsMediaButton
                tmpButton.ButtonItemNumber = iSelectedButtonTagNumber
                ' Matching uses the trimmed, lower-cased path, so ".PRC" and ".prc" are treated
                ' alike. A ".prc" file becomes a StartProcess button with "PRC" in both marker
                ' fields.
                If sCmdPath.Trim.ToLower.EndsWith(".prc") = True Then
                    With tmpButton
                        .SRC_Type = clsMediaButton.SRCTypes.StartProcess
                        .SRC_Path = sCmdPath
                        .ThumbnailPath = "PRC"
                        .VideoDestination = "PRC"
                    End With
                    glob_MediaButton_ApplyDefaultProperties(tmpButton)
                ElseIf sCmdPath.Trim.ToLower.EndsWith(".ext") = True Then
                    With tmpButton
                        .SRC_Type = clsMediaButton.SRCTypes.ExternalTcpCmd
                        .SRC_Path = sCmdPath
                        .ThumbnailPath = "CMD"
                        .VideoDestination = "CMD"
                    End With
                    glob_MediaButton_ApplyDefaultProperties(tmpButton)
                Else
                    ' Any other extension leaves without creating a button and without showing a
                    ' message.
                    Exit Sub
                End If
                If tmpButton.ButtonGUID.Trim = "" Then tmpButton.ButtonGUID = System.Guid.NewGuid.ToString
                glob_ButtonAvailable(tmpButton, True)
                RefreshCurrentTabOnly()
                tmpButton = Nothing
            Else
                Dlg.Close()
                Dlg.Dispose()
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Assigns an existing audio playlist. Only ".pla" files are accepted and the destination is
    ''' always "AUDIO", so no display is asked for. The &lt;= -1 test rejects any negative slot
    ''' number, not just -1.
    ''' </summary>
    Private Sub tsExistingPlaylists_Audio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsExistingPlaylists_Audio.Click
        If iSelectedButtonTagNumber <= -1 Then Exit Sub
        If Me Is Nothing Or Me.IsDisposed Then Exit Sub
        Using Dlg As New diaExistTmpAudio
            Dlg.CurrentType = diaExistTmpAudio.FileType_.Playlist_Audio
            Dlg.ShowDialog(Me)
            If Dlg.DialogResult = DialogResult.OK Then
                Dim sPlayfilePath As String = Dlg.txtSelectedTemplatePath.Text
                Dlg.Close()
                Dlg.Dispose()
                If Not glob_FileExists(sPlayfilePath) Then
                    MsgBox("Selected playfile file does not exist", MsgBoxStyle.Critical, "Missing File")
                    Exit Sub
                End If
                If sPlayfilePath = "" Then Exit Sub

                Dim tmpButton As New clsMediaButton
                tmpButton.ButtonItemNumber = iSelectedButtonTagNumber

                If sPlayfilePath.Trim.ToLower.EndsWith(".pla") = True Then
                    Dim pFinfo As IO.FileInfo = New IO.FileInfo(sPlayfilePath)
                    With tmpButton
                        .SRC_Type = clsMediaButton.SRCTypes.AudioPlaylist
                        .SRC_Path = sPlayfilePath
                        ' The thumbnail field holds the playlist's file name; for example,
                        ' "...\PlayLists\Morning.plA" gives "Morning.plA".
                        .ThumbnailPath = pFinfo.Name
                        .VideoDestination = "AUDIO"
                    End With
                    glob_MediaButton_ApplyDefaultProperties(tmpButton)
                Else
                    Exit Sub
                End If
                If tmpButton.ButtonGUID.Trim = "" Then tmpButton.ButtonGUID = System.Guid.NewGuid.ToString
                glob_ButtonAvailable(tmpButton, True)
                RefreshCurrentTabOnly()
                tmpButton = Nothing
            Else
                Dlg.Close()
                Dlg.Dispose()
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Assigns an existing ".plb" playlist as a BugPlaylist. Unlike audio playlists, it needs a
    ''' destination display chosen in diaSelectDisplay.
    ''' </summary>
    Private Sub tsExistingPlaylists_Templates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsExistingPlaylists_Templates.Click
        If iSelectedButtonTagNumber <= -1 Then Exit Sub
        If Me Is Nothing Or Me.IsDisposed Then Exit Sub
        Using Dlg As New diaExistTmpAudio
            Dlg.CurrentType = diaExistTmpAudio.FileType_.Playlist_Templates
            Dlg.ShowDialog(Me)
            If Dlg.DialogResult = DialogResult.OK Then
                Dim sPlayfilePath As String = Dlg.txtSelectedTemplatePath.Text
                Dlg.Close()
                Dlg.Dispose()
                If Not glob_FileExists(sPlayfilePath) Then
                    MsgBox("Selected playfile file does not exist", MsgBoxStyle.Critical, "Missing File")
                    Exit Sub
                End If
                If sPlayfilePath = "" Then Exit Sub

                Dim tmpButton As New clsMediaButton
                tmpButton.ButtonItemNumber = iSelectedButtonTagNumber
                If sPlayfilePath.Trim.ToLower.EndsWith(".plb") = True Then
                    Dim diaDest As New diaSelectDisplay
                    ' The display dialog is not in a Using block here, so it is disposed
                    ' explicitly before the early exit on cancel.
                    If diaDest.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then diaDest.Dispose() : Exit Sub
                    Dim sDestination As String = diaDest.lstbx_Displays.Text.Trim.ToUpper
                    diaDest.Close()
                    diaDest.Dispose()
                    diaDest = Nothing
                    ' Confirming with no display selected also aborts, so a BugPlaylist button
                    ' made here always has a non-empty destination.
                    If String.IsNullOrEmpty(sDestination.Trim) Then Exit Sub
                    Dim pFinfo As IO.FileInfo = New IO.FileInfo(sPlayfilePath)
                    With tmpButton
                        .SRC_Type = clsMediaButton.SRCTypes.BugPlaylist
                        .SRC_Path = sPlayfilePath
                        .ThumbnailPath = pFinfo.Name
                        .VideoDestination = sDestination
                    End With
                    glob_MediaButton_ApplyDefaultProperties(tmpButton)
                Else
                    Exit Sub
                End If
                If tmpButton.ButtonGUID.Trim = "" Then tmpButton.ButtonGUID = System.Guid.NewGuid.ToString
                glob_ButtonAvailable(tmpButton, True)
                RefreshCurrentTabOnly()
                tmpButton = Nothing
            Else
                Dlg.Close()
                Dlg.Dispose()
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Follows the same steps as the template playlist handler, but accepts ".plv" files and builds
    ''' VideoPlaylist buttons.
    ''' </summary>
    Private Sub tsExistingPlaylists_Video_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsExistingPlaylists_Video.Click
        If iSelectedButtonTagNumber <= -1 Then Exit Sub
        If Me Is Nothing Or Me.IsDisposed Then Exit Sub
        Using Dlg As New diaExistTmpAudio
            Dlg.CurrentType = diaExistTmpAudio.FileType_.Playlist_VideosImages
            Dlg.ShowDialog(Me)
            If Dlg.DialogResult = DialogResult.OK Then
                Dim sPlayfilePath As String = Dlg.txtSelectedTemplatePath.Text
                Dlg.Close()
                Dlg.Dispose()
                If Not glob_FileExists(sPlayfilePath) Then
                    MsgBox("Selected playfile file does not exist", MsgBoxStyle.Critical, "Missing File")
                    Exit Sub
                End If
                If sPlayfilePath = "" Then Exit Sub

                Dim tmpButton As New clsMediaButton
                tmpButton.ButtonItemNumber = iSelectedButtonTagNumber
                If sPlayfilePath.Trim.ToLower.EndsWith(".plv") = True Then
                    Dim diaDest As New diaSelectDisplay
                    If diaDest.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then diaDest.Dispose() : Exit Sub
                    Dim sDestination As String = diaDest.lstbx_Displays.Text.Trim.ToUpper
                    diaDest.Close()
                    diaDest.Dispose()
                    diaDest = Nothing
                    If String.IsNullOrEmpty(sDestination.Trim) Then Exit Sub
                    Dim pFinfo As IO.FileInfo = New IO.FileInfo(sPlayfilePath)
                    With tmpButton
                        .SRC_Type = clsMediaButton.SRCTypes.VideoPlaylist
                        .SRC_Path = sPlayfilePath
                        .ThumbnailPath = pFinfo.Name
                        .VideoDestination = sDestination
                    End With
                    glob_MediaButton_ApplyDefaultProperties(tmpButton)
                Else
                    Exit Sub
                End If
                If tmpButton.ButtonGUID.Trim = "" Then tmpButton.ButtonGUID = System.Guid.NewGuid.ToString
                glob_ButtonAvailable(tmpButton, True)
                RefreshCurrentTabOnly()
                tmpButton = Nothing
            Else
                Dlg.Close()
                Dlg.Dispose()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Opens the template editor for a new overlay on a chosen display. Because there is one shared
    ''' myTemplateEditor instance, only one editing session can be open at a time.
    ''' </summary>
    Private Sub CreateTemplateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsCreateOverlayGraphic.Click
        bMouseDown = False
        If iSelectedButtonTagNumber = -1 Then Exit Sub
        Dim diaDest As New diaSelectDisplay
        If diaDest.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then diaDest.Dispose() : Exit Sub
        Dim sDestination As String = diaDest.lstbx_Displays.Text.Trim.ToUpper
        diaDest.Close()
        diaDest.Dispose()
        diaDest = Nothing
        If sDestination.Trim = String.Empty Then Exit Sub
        'DETERMINE HEIGHT AND WIDTH FROM DISPLAY SELECTED
        Dim i As Integer = glob_GetDisplayIndexFromName(sDestination.Trim.ToUpper)
        If i < 0 Then Exit Sub
        ' A missing or disposed editor is replaced with a fresh frmTemplate, so a session that was
        ' closed earlier does not block a new one.
        If myTemplateEditor Is Nothing Then myTemplateEditor = New frmTemplate
        If myTemplateEditor.IsDisposed Then myTemplateEditor = New frmTemplate
        ' A created handle means the current editor has already been shown. Instead of
        ' reinitialising it, the user is told to finish that session and the editor is brought to
        ' the front.
        If myTemplateEditor.IsHandleCreated Then
            Dim diaMsg As New diaMsgBox("Editor is open. Please save and close existing session.", "Editor Open", True, True, False, True, False, 1.0, diaMsgBox.FontSize.Font_16)
            diaMsg.ShowDialog(Me)
            diaMsg.Close()
            diaMsg.Dispose()
            myTemplateEditor.Show()
            myTemplateEditor.BringToFront()
            Exit Sub
        End If
        ' Set_child runs before LoadTemplate_CreateTemplateFile. It receives the chosen display's
        ' height and width, the destination name, the slot number, and the display's scaler
        ' preset, live-capture and background-resize settings.
        myTemplateEditor.Set_child(Displays(i).Sign_Height, Displays(i).Sign_Width, sDestination, iSelectedButtonTagNumber, Displays(i).ExternalScalerPreset, Displays(i).bLiveCapture, Displays(i).bAllowBGResize)

        ' An empty name is passed. If the call returns False, the editor is closed and disposed,
        ' and the IsDisposed check above replaces it on the next click.
        If myTemplateEditor.LoadTemplate_CreateTemplateFile("") = False Then
            myTemplateEditor.Close()
            myTemplateEditor.Dispose()
            Exit Sub
        End If

        myTemplateEditor.Show()
        myTemplateEditor.BringToFront()
    End Sub

    ''' <summary>
    ''' Asks for a new video/image playlist name, builds its file path under MediaDir\PlayLists, and
    ''' passes it with a chosen display to frmPlayListEdit.
    ''' </summary>
    Private Sub tsCreateVidImgPlaylist_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsCreateVidImgPlaylist.Click
        bMouseDown = False
        If iSelectedButtonTagNumber = -1 Then Exit Sub
        If Me Is Nothing Or Me.IsDisposed Then Exit Sub
        ' The default name is the month, day, hour, minute and second joined without padding; for
        ' example, month 3, day 7 at 09:05:02 gives "37952". Because the parts are unpadded, the
        ' existence check below is what stops one such name from overwriting an earlier file.
        Dim sPlayListName As String = InputBox("Name of PlayList", "Create PlayList", Now.Month & Now.Day & Now.Hour & Now.Minute & Now.Second)
        If sPlayListName <> "" Then
            sPlayListName = CleanString4Paths(sPlayListName)
            sPlayListName = CleanStrings4ReservedNames(sPlayListName)
            ' The name is cleaned for path characters and reserved names before the suffix is
            ' added. ".plV" matches the ".plv" test used when an existing video playlist is
            ' picked, because that test lower-cases the path.
            sPlayListName &= ".plV"
            ' MediaDir is joined directly here, with no backslash check like the one in the audio
            ' import.
            Dim sFilePath As String = MediaDir & "PlayLists\" & sPlayListName
            ' If a file with the final name already exists, a message is shown and the handler
            ' leaves, so nothing is overwritten.
            If glob_FileExists(sFilePath) = True Then
                Dim nuMsg As New diaMsgBox("A playlist by that name exists." & vbNewLine & _
                                                        "Please use a different name", "File Exists", True, False, False, True, False, 1.0, diaMsgBox.FontSize.Font_16)
                nuMsg.ShowDialog(Me)
                nuMsg.Dispose()
                Exit Sub 'FILE ALREADY EXISTS
            End If
            Dim sxDestination As String = ""
            Using sdiaDest As New diaSelectDisplay
                If sdiaDest.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then Exit Sub
                sxDestination = sdiaDest.lstbx_Displays.Text.Trim.ToUpper
                sdiaDest.Close()
                sdiaDest.Dispose()
            End Using
            ' An empty display selection ends the handler without opening the playlist editor.
            If sxDestination <> "" Then
                Using promptPlayFile As New frmPlayListEdit
                    ' Initialize receives the full target path, the destination, the VideoPlaylist
                    ' type and the selected slot.
                    promptPlayFile.Initialize(sFilePath, sxDestination, clsMediaButton.SRCTypes.VideoPlaylist, iSelectedButtonTagNumber)
                    promptPlayFile.ShowDialog(Me)
                    promptPlayFile.Close()
                    promptPlayFile.Dispose()
                End Using
            Else : Exit Sub
            End If
        Else : Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Audio counterpart of the handler above, with the same naming and existence checks. It uses
    ''' the ".plA" suffix, which matches the lower-cased ".pla" test, and a fixed "AUDIO"
    ''' destination, so no display prompt appears.
    ''' </summary>
    Private Sub tsCreateAudioPlaylist_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsCreateAudioPlaylist.Click
        bMouseDown = False
        If iSelectedButtonTagNumber = -1 Then Exit Sub
        If Me Is Nothing Or Me.IsDisposed Then Exit Sub
        Dim sPlayListName As String = InputBox("Name of PlayList", "Create PlayList", Now.Month & Now.Day & Now.Hour & Now.Minute & Now.Second)
        If sPlayListName <> "" Then
            sPlayListName = CleanString4Paths(sPlayListName)
            sPlayListName = CleanStrings4ReservedNames(sPlayListName)
            sPlayListName &= ".plA"
            Dim sFilePath As String = MediaDir & "PlayLists\" & sPlayListName
            If glob_FileExists(sFilePath) = True Then
                Dim nuMsg As New diaMsgBox("A playlist by that name exists." & vbNewLine & _
                                                        "Please use a different name", "File Exists", True, False, False, True, False, 1.0, diaMsgBox.FontSize.Font_16)
                nuMsg.ShowDialog(Me)
                nuMsg.Dispose()
                Exit Sub 'FILE ALREADY EXISTS
            End If
            Using promptPlayFile As New frmPlayListEdit
                promptPlayFile.Initialize(sFilePath, "AUDIO", clsMediaButton.SRCTypes.AudioPlaylist, iSelectedButtonTagNumber)
                promptPlayFile.ShowDialog(Me)
                promptPlayFile.Close()
                promptPlayFile.Dispose()
            End Using
        Else : Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Creates a Linked button whose source path is the cleaned name plus ".lnk", unless a link
    ''' with that path already exists on the current page.
    ''' </summary>
    Private Sub CreateLinkedItemsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsCreateLink.Click
        bMouseDown = False
        If iSelectedButtonTagNumber = -1 Then Exit Sub
        Dim sDateString As String = Now.Month & Now.Day & Now.Hour & Now.Minute & Now.Second
        Dim sLinkName As String = InputBox("Name of Linked Button", "Linked Button", sDateString)
        ' Reserved names are cleaned before the empty check, and path characters are cleaned after
        ' it.
        sLinkName = CleanStrings4ReservedNames(sLinkName)
        If String.IsNullOrEmpty(sLinkName) = False Then
            sLinkName = CleanString4Paths(sLinkName)
            Dim tmpButton As New clsMediaButton
            tmpButton.ButtonItemNumber = iSelectedButtonTagNumber
            With tmpButton
                .SRC_Type = clsMediaButton.SRCTypes.Linked
                ' For example, the name "Intro" gives SRC_Path "Intro.lnk" and ThumbnailPath
                ' "Intro.lnk.bmp"; no file is created here.
                .SRC_Path = sLinkName & ".lnk"
                .VideoDestination = "LINK"
                .ThumbnailPath = sLinkName & ".lnk.bmp"
                .ShowOnBackgroundLayer = False
                .LoopMedia = True
            End With
            Dim bExists As Boolean = False
            ' The duplicate check looks only at Linked buttons on the current glob_ButtonPage and
            ' compares paths case-insensitively, so "intro.lnk" blocks "Intro.lnk".
            If glob_ButtonPage.MediaButtons IsNot Nothing AndAlso glob_ButtonPage.MediaButtons.Length > 0 Then
                For Each sButton As clsMediaButton In glob_ButtonPage.MediaButtons
                    If sButton Is Nothing Then Continue For
                    If (sButton.SRC_Type = clsMediaButton.SRCTypes.Linked) AndAlso sButton.SRC_Path.ToLower = tmpButton.SRC_Path.ToLower Then
                        bExists = True
                        Exit For
                    End If
                Next
            End If
            If bExists = True Then
                Dim nuMsg As New diaMsgBox("There is an existing Link using that name.", "Link Exists", False, True, False, False, False, 1.0, diaMsgBox.FontSize.Font_16)
                nuMsg.ShowDialog(Me)
                nuMsg.Dispose()
                Exit Sub
            Else
                ' Defaults are applied and the button is passed on only when no duplicate was
                ' found.
                glob_MediaButton_ApplyDefaultProperties(tmpButton)
                glob_ButtonAvailable(tmpButton, True)
                RefreshCurrentTabOnly()
            End If
            tmpButton = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Opens diaLinkedProperties for the selected slot; the dialog is shown without an owner form.
    ''' </summary>
    Private Sub tsEditLinkProp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsEditLinkProp.Click
        If iSelectedButtonTagNumber = -1 Then Exit Sub
        Using nuDialog As New diaLinkedProperties
            nuDialog.Initialize(iSelectedButtonTagNumber)
            nuDialog.ShowDialog()
            nuDialog.Close()
            nuDialog.Dispose()
        End Using
    End Sub

    ''' <summary>
    ''' Opens the command editor on the selected button's source file. The guards require a page, a
    ''' button array, an entry within range and a non-empty path; for example, with 10 buttons, a
    ''' slot number of 10 exits.
    ''' </summary>
    Private Sub tsEditExternalCMD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsEditExternalCMD.Click
        If iSelectedButtonTagNumber = -1 Then Exit Sub
        If glob_ButtonPage Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons.Length <= iSelectedButtonTagNumber Then Exit Sub
        If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber) Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Path = "" Then Exit Sub
        Using nuDialog As New frmCreateExternalCMD
            ' The existing path is passed to LoadExisting; the button's source type is not checked
            ' in this handler.
            nuDialog.LoadExisting(glob_ButtonPage.MediaButtons(iSelectedButtonTagNumber).SRC_Path)
            nuDialog.ShowDialog()
            nuDialog.Close()
            nuDialog.Dispose()
        End Using
    End Sub

#End Region

End Class
