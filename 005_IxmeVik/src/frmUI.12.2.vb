' Wires the form to remote TCP control and routes remote commands to the playback controls, the
' audio control and whole-program actions. It also handles system menu actions such as shell
' replacement, shutdown and the event log dialog. When one playback control or stat crew panel
' changes its selection, the change is copied to the others. Its largest part assigns imported or
' existing media files to the media button picked by iSelectedButtonTagNumber. Each assignment
' builds a clsMediaButton, fills its source fields, applies defaults where a handler calls for
' them, ensures a GUID, passes it to glob_ButtonAvailable and then calls RefreshCurrentTabOnly.
' MediaDir, glob_ButtonPage and bMouseDown are shared form state read or changed along the way.
Imports System.ComponentModel
Imports System.IO
Imports Microsoft.Win32
Imports System.IO.Ports
Imports System.Runtime.CompilerServices

Partial Public Class frmUI
    Inherits System.Windows.Forms.Form

#Region "Declarations"

#End Region

#Region "Methods"

#Region "Init"

    ''' <summary>
    ''' Reads the port from glob_ProgramSettings.RemoteTCPPort, given in the form "prefix:port", and
    ''' starts the first external TCP control listening on it, serving files from MediaDir.
    ''' </summary>
    Private Sub IntExternalControl()

        ' Only a value that is not blank, not NONE (any case, after trimming) and contains a colon
        ' goes on; for example "tcp:5000" passes, while "5000" falls to the final Else.
        If Not glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper = "NONE" And Not glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper = "" And glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Contains(":") Then
            LOG.AddMSG("Attemping to enable RemoteTCPPort")
            ' The +1 turns the colon's zero-based index into the start of the port text, so for
            ' "TCP:5000" the colon at index 3 gives 4.
            Dim lLocOfColon As Integer = glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.IndexOf(":") + 1
            If lLocOfColon > 0 Then
                Dim sPortNumber As String = ""
                Dim iPortNumber As Integer = 0
                Dim bErr As Boolean = False
                Try
                    Dim endIDX As Integer = glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Length
                    ' Takes everything after the colon to the end: for "TCP:5000" the length is 8,
                    ' giving Substring(4, 4) = "5000". Nothing after the first colon is split off,
                    ' so "TCP:50:00" gives "50:00" and CInt fails.
                    sPortNumber = glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Substring(lLocOfColon, endIDX - lLocOfColon)
                    ' A trailing colon with no digits leaves the text empty and the port at 0,
                    ' which later skips the server start without logging an error. Non-numeric
                    ' text makes CInt throw into the Catch.
                    If Not sPortNumber = "" Then iPortNumber = CInt(sPortNumber)

                Catch ex As Exception
                    LOG.AddMSG("Error setting port number for RemoteTCPPort", True)
                    bErr = True
                End Try

                ' The port and media directory are set before ServerListening is turned on, so the
                ' listener starts with both values in place.
                If Not bErr Then
                    If Not sPortNumber = "" Then
                        UcExternalCntrl_TCP1.TCPPort = iPortNumber
                        LOG.AddMSG("tcp port = " & sPortNumber)
                        UcExternalCntrl_TCP1.MediaDir = MediaDir
                        LOG.AddMSG("Media Dir = " & MediaDir)
                        UcExternalCntrl_TCP1.ServerListening = True
                        LOG.AddMSG("Starting TCP Server...")
                    End If
                End If
            Else
                LOG.AddMSG("RemoteTCPPort missing colon")
            End If
        Else
            LOG.AddMSG("RemoteCOMPort missing colon")
        End If

    End Sub

    ''' <summary>
    ''' Starts the second external TCP control on a fixed port. No MediaDir is passed to it and no
    ''' setting is read.
    ''' </summary>
    Private Sub IntExternalControl2()
        UcExternalCntrl_TCP2.TCPPort = 12321
        UcExternalCntrl_TCP2.ServerListening = True
    End Sub

    ''' <summary>
    ''' Handles a remote play request. ChannelNumber picks the target: 0 to 4 index ucPlayCntrl, 10
    ''' is the audio control, and 255 is a command channel whose command is carried in ClipPath. Any
    ''' other number is ignored.
    ''' </summary>
    Private Sub HandleUCExtTCP_Event(ByVal ChannelNumber As Integer,
                                     ByVal ClipPath As String,
                                     ByVal FileExtention As String,
                                     ByVal bByPassPreview As Boolean,
                                     ByVal bLoop As Boolean,
                                     ByVal bTempHideBug As Boolean)

        If ChannelNumber > -1 And ChannelNumber <= 4 Then
            ' Channel n needs an array of at least n+1 entries, so channel 4 is dropped when fewer
            ' than five play controls exist.
            If ucPlayCntrl.Length >= ChannelNumber + 1 Then
                If Not ucPlayCntrl(ChannelNumber) Is Nothing Then
                    ' Only the exact uppercase extension "PLY" is played as a playlist; everything
                    ' else goes to the single-clip path. In both paths bTempHideBug is inverted
                    ' into the bug-visibility flag, so True passes False.
                    If FileExtention = "PLY" Then
                        If bTempHideBug = True Then
                            ucPlayCntrl(ChannelNumber).PassPlayList(ClipPath, bLoop, False, "", "", 0.5, True)
                        Else
                            ucPlayCntrl(ChannelNumber).PassPlayList(ClipPath, bLoop, True, "", "", 0.5, True)
                        End If
                    Else
                        ' Plays one clip with an empty transition name and curve, a 0.5 transition
                        ' duration and the caller's loop flag, and stops the previous clip by
                        ' fading it to transparent.
                        ucPlayCntrl(ChannelNumber).PassMedia4_3D(ClipPath,
                                                                 "",
                                                                 "",
                                                                 0.5,
                                                                 bLoop,
                                                                 False,
                                                                 Not bTempHideBug,
                                                                 True,
                                                                 "",
                                                                 True,
                                                                 False,
                                                                 True,
                                                                 True,
                                                                 uc_PlayCntrl.StopClipMethod.FadeToTransparent)
                    End If
                End If
            End If
        ElseIf ChannelNumber = 10 Then   'audio control
            ' Audio requests ignore the hide-bug flag and pass the preview bypass flag through to
            ' the audio control.
            If Not Uc_Audio1 Is Nothing Then
                Uc_Audio1.PassMedia(ClipPath, bLoop, bByPassPreview, , )
            End If
        ElseIf ChannelNumber = 255 And ClipPath = "ALL" Then
            ' On channel 255, "ALL", "STOPALL" and "STOPBUG" are matched case-sensitively. Any
            ' other text on 255 does nothing.
            All2Program()
        ElseIf ChannelNumber = 255 And ClipPath = "STOPALL" Then
            StopAll()
        ElseIf ChannelNumber = 255 And ClipPath = "STOPBUG" Then
            Dim iShadowCGIdx As Integer = -1
            ' STOPBUG always targets the last play control in the array. An empty array gives -1,
            ' and the check below skips it.
            iShadowCGIdx = ucPlayCntrl.Length - 1
            If iShadowCGIdx <> -1 Then
                If Not ucPlayCntrl(iShadowCGIdx) Is Nothing Then
                    ucPlayCntrl(iShadowCGIdx).Hide_FGBug(False)
                End If
            End If

        End If

    End Sub

#End Region

#Region "Shall Handlers"

    Private Sub StartExplorerToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StartExplorerToolStripMenuItem.Click
        ' Starts the Windows shell process, for use when shell replacement mode has removed it
        ' from logon.
        Process.Start("explorer.exe")
    End Sub

    Private Sub ShutDownSystemToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShutDownSystemToolStripMenuItem.Click
        ' Asks for confirmation, because the shutdown below cannot be undone from this form.
        Dim msgBoxOut As MsgBoxResult = MsgBox("Do you REALLY want to ShutDown the PC?", MsgBoxStyle.YesNo, "Shutdown")

        If msgBoxOut = MsgBoxResult.Yes Then
            ' "-s -t 10" shuts Windows down after a 10-second delay.
            Process.Start("Shutdown.exe", "-s -t 10")
        End If

    End Sub


    Private Sub OpenDisplayPropertiesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpenDisplayPropertiesToolStripMenuItem.Click
        ' Opens the Windows display settings control panel applet.
        Process.Start("desk.cpl")
    End Sub

    ''' <summary>
    ''' Switches the Winlogon Shell value between Windows Explorer and the executable in the
    ''' application's startup folder, saves the matching ShellReplacementMode flag, and then offers
    ''' a reboot.
    ''' </summary>
    Private Sub EnableShellReplacementToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EnableShellReplacementToolStripMenuItem.Click

        Dim reg As RegistryKey = Nothing
        Dim bErr As Boolean = False
        Try
            ' Opening an HKLM key for writing needs elevated rights. A failure is logged and bErr
            ' stops the rest of the handler.
            reg = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon", True)
        Catch ex As Exception
            LOG.AddMSG("Creating RegKey HKLM\SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon " & ex.Message, True)
            bErr = True
        End Try

        ' The Finally below closes the key on every path out of this block, including the early
        ' Exit Sub lines and exceptions.
        Try
        If Not bErr Then
            If Not reg Is Nothing Then
                Dim CurrSetting As String = reg.GetValue("Shell").ToString
                If Not String.IsNullOrEmpty(CurrSetting.Trim) Then
                    ' The comparison ignores case. Any other Shell value, including the
                    ' replacement path, is treated as "replaced" and offers to restore Explorer.
                    Select Case CurrSetting.ToUpper
                        Case "EXPLORER.EXE"
                            If Me Is Nothing Or Me.IsDisposed = True Then Exit Sub
                            Dim msgBoxOut As Windows.Forms.DialogResult
                            Using frm As New diaMsgBox("Are you Sure you wanted to DISABLE Windows Explorer?", "Shell Replacement", True, True,,,, 1, diaMsgBox.FontSize.Font_16)
                                msgBoxOut = frm.ShowDialog(Me)
                                If Not frm Is Nothing Then frm.Dispose()
                            End Using


                            If msgBoxOut = Windows.Forms.DialogResult.Yes Or msgBoxOut = Windows.Forms.DialogResult.OK Then
                                ' Writes the full path of the replacement executable, built from
                                ' Application.StartupPath, as the logon shell.
                                reg.SetValue("Shell", Application.StartupPath & "\Launchpad2.exe")
                                glob_ProgramSettings.ShellReplacementMode = True
                                ' Persists the flag so the rest of the program knows shell
                                ' replacement is active.
                                SaveGlobProgramSettings()
                            End If
                        Case Else
                            If Me Is Nothing Or Me.IsDisposed = True Then Exit Sub
                            Dim msgBoxOut As Windows.Forms.DialogResult = Windows.Forms.DialogResult.None

                            Using frm As New diaMsgBox("Are you Sure you wanted to RE-ENABLE Windows Explorer?", "Shell Replacement", True, True,,,, 1, diaMsgBox.FontSize.Font_16)
                                msgBoxOut = frm.ShowDialog(Me)
                                frm.Close()
                                If Not frm Is Nothing Then frm.Dispose()
                            End Using

                            If msgBoxOut = Windows.Forms.DialogResult.Yes Or msgBoxOut = Windows.Forms.DialogResult.OK Then
                                ' Restores the standard Windows shell value and clears the
                                ' persisted flag.
                                reg.SetValue("Shell", "Explorer.exe")
                                glob_ProgramSettings.ShellReplacementMode = False
                                SaveGlobProgramSettings()

                            End If
                    End Select


                    ' The reboot prompt appears whether or not the shell was changed, because
                    ' Winlogon reads the Shell value only at logon.
                    If Me Is Nothing Or Me.IsDisposed = True Then Exit Sub
                    Dim msgBoxOut2 As Windows.Forms.DialogResult = Windows.Forms.DialogResult.None
                    Using frm As New diaMsgBox("Settings will not be applied until next reboot." & vbNewLine & _
                                               "Would you like to reboot now?", "Reboot?", True, True,,,, 1, diaMsgBox.FontSize.Font_16)
                        msgBoxOut2 = frm.ShowDialog(Me)
                        frm.Close()
                        frm.Dispose()
                    End Using

                    If msgBoxOut2 = Windows.Forms.DialogResult.OK Or msgBoxOut2 = Windows.Forms.DialogResult.Yes Then
                        ' "-r -t 5" restarts the PC after a 5-second delay.
                        Process.Start("Shutdown.exe", "-r -t 5")

                    End If


                End If
            End If
        End If
        Finally
            If Not reg Is Nothing Then reg.Close()
        End Try

    End Sub

#End Region

#Region "Eventlog DB"

    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        ' Opens the event log database dialog modally and disposes it when it closes.
        If Me Is Nothing Or Me.IsDisposed = True Then Exit Sub

        Using frm As New DiaDBEvent

            frm.ShowDialog(Me)
            frm.Dispose()
        End Using

    End Sub

#End Region

#Region "ucPlayCntrl Outbound Messages"
    ''' <summary>
    ''' Called when one playback control advances a playlist. It tells every other playback control
    ''' to move the same layer's playlist pointer to PlayThisItem. CalledBy identifies the sender by
    ''' its _3DIndex.
    ''' </summary>
    Public Sub ucPlayCntrl_MasterPlaylistMessage(ByVal CalledBy As Short, ByVal Layer As String, ByVal PlayThisItem As String)

        ' All three guards exit silently, so a missing layer, a missing item or a non-numeric item
        ' never reaches the playback controls.
        If String.IsNullOrEmpty(Layer) = True Then
            Exit Sub
        End If
        If String.IsNullOrEmpty(PlayThisItem) = True Then
            Exit Sub
        End If
        If IsNumeric(PlayThisItem) = False Then
            Exit Sub
        End If

        Dim iLayer As Short = 0

        ' Maps layer names, ignoring case, to layer numbers. A numeric string is used as the
        ' number itself, so "7" acts the same as "FG_CLIPLAYER".
        Select Case Layer.ToUpper
            Case "BG_BUG"
                iLayer = 4
            Case "BG_BUGINTRO"
                iLayer = 3
            Case "BG_CLIPLAYER"
                iLayer = 2
            Case "BG_CANVASWALLPAPER"
                iLayer = 0
            Case "FG_BUG"
                iLayer = 6
            Case "FG_BUGINTRO"
                iLayer = 5
            Case "FG_CLIPLAYER"
                iLayer = 7
            Case "LIVE"
                iLayer = 1
            Case Else
                If IsNumeric(Layer) = True Then
                    iLayer = CShort(Layer)
                Else
                    Exit Sub
                End If
        End Select

        ' Only the background clip (2), background bug (4), foreground bug (6) and foreground clip
        ' (7) layers are synchronised. Wallpaper (0), live (1) and the two bug intro layers (3 and
        ' 5) are mapped but not forwarded.
        If iLayer = 2 Or iLayer = 6 Or iLayer = 4 Or iLayer = 7 Then
            If Not ucPlayCntrl Is Nothing Then
                If ucPlayCntrl.Length > 0 Then
                    For X As Integer = 0 To ucPlayCntrl.Length - 1
                        ' The sender is skipped so it does not advance its own pointer twice. For
                        ' example, Layer "fg_bug", item "3" and CalledBy 1 send
                        ' FG_BUG_AdvancePlaylistPointer(1, 3) to every control whose _3DIndex is
                        ' not 1.
                        If ucPlayCntrl(X)._3DIndex <> CalledBy Then
                            If iLayer = 2 Then
                                ' CInt rounds a fractional numeric item, so "3.6" becomes 4.
                                ucPlayCntrl(X).BGV_AdvancePlaylistPointer(CalledBy, CInt(PlayThisItem))
                            ElseIf iLayer = 7 Then
                                ucPlayCntrl(X).FGV_AdvancePlaylistPointer(CalledBy, CInt(PlayThisItem))
                            ElseIf iLayer = 6 Then
                                ucPlayCntrl(X).FG_BUG_AdvancePlaylistPointer(CalledBy, CInt(PlayThisItem))
                            ElseIf iLayer = 4 Then
                                ucPlayCntrl(X).BG_BUG_AdvancePlaylistPointer(CalledBy, CInt(PlayThisItem))
                            End If
                        End If
                    Next
                End If
            End If
        End If

    End Sub

    'Alert The Everyone in playhead that UcStatCrew has changed player roster selection
    Private Sub UcStatCrew1_ucStatCrew_PlayerSelected(ByVal bHomeTeam As Boolean, _
                                                      ByVal sPlayerName As String) _
                                                      Handles UcStatCrew1.ucStatCrew_PlayerSelected

        ' Both panels are updated, including the one that raised the event, so the two stay on the
        ' same selection whichever one the user clicked.
        UcStatCrew1.SetSelectedPlayerFromRoster(bHomeTeam, sPlayerName)
        UcStatCrew2.SetSelectedPlayerFromRoster(bHomeTeam, sPlayerName)


    End Sub

    Private Sub UcStatCrew2_ucStatCrew_PlayerSelected(ByVal bHomeTeam As Boolean, _
                                                      ByVal sPlayerName As String) _
                                                      Handles UcStatCrew2.ucStatCrew_PlayerSelected

        ' Same as the first panel's handler, so the selection syncs the same way from either side.
        UcStatCrew1.SetSelectedPlayerFromRoster(bHomeTeam, sPlayerName)
        UcStatCrew2.SetSelectedPlayerFromRoster(bHomeTeam, sPlayerName)

    End Sub

#End Region

#Region "Import Selected File"

    Private Sub tsImportImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsImportImage.Click
        ' Clears the drag flag so the menu click is not later treated as a held mouse button.
        bMouseDown = False

        ' -1 means no media button is selected, and the import dialog is then not shown.
        If iSelectedButtonTagNumber <> -1 Then
            If Me Is Nothing Or Me.IsDisposed = True Then Exit Sub
            Using frm As New frmImport
                ' The import form receives the target button number and whether it should import
                ' an image or a video.
                frm.InitializeValues(iSelectedButtonTagNumber, frmImport.FileType.Image)
                frm.ShowDialog(Me)
                frm.Close()
                frm.Dispose()
            End Using
        End If

    End Sub

    Private Sub tsImportVideo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsImportVideo.Click
        If Me Is Nothing Or Me.IsDisposed = True Then Exit Sub
        bMouseDown = False
        If iSelectedButtonTagNumber <> -1 Then
            Using frm As New frmImport
                frm.InitializeValues(iSelectedButtonTagNumber, frmImport.FileType.Video)
                frm.ShowDialog(Me)
                frm.Close()
                frm.Dispose()
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Copies one or more chosen audio files into MediaDir\Audio\ and turns them into audio media
    ''' buttons. A single file goes onto the selected button; several files go onto the first empty
    ''' buttons found.
    ''' </summary>
    Private Sub tsImportAudio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsImportAudio.Click
        If Not glob_ButtonPage.MediaButtons Is Nothing Then
            bMouseDown = False
            ' Only .wav and .mp3 files can be chosen, and several can be chosen at once.
            _OpenFileDialog.Filter = "Audio Files|*.wav;*.mp3"
            _OpenFileDialog.ShowHelp = True
            _OpenFileDialog.Multiselect = True
            _OpenFileDialog.AutoUpgradeEnabled = False
            _OpenFileDialog.InitialDirectory = "C:\"
            _OpenFileDialog.RestoreDirectory = True


            If Me Is Nothing Or Me.IsDisposed = True Then Exit Sub
            If _OpenFileDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ' The trailing backslash is added to the shared MediaDir itself, so the change
                ' stays in place for later callers.
                If MediaDir.EndsWith("\") = False Then
                    MediaDir = MediaDir & "\"
                End If

                ' For example, MediaDir "D:\Media" becomes "D:\Media\", giving an audio folder of
                ' "D:\Media\Audio\".
                Dim sAudioDir As String = MediaDir & "Audio\"
                Dim diAudio As DirectoryInfo = New DirectoryInfo(sAudioDir)

                If diAudio.Exists = False Then
                    Dim bErr As Boolean = False
                    Try
                        Directory.CreateDirectory(sAudioDir)
                    Catch ex As Exception
                        LOG.AddMSG("Creating folder " & sAudioDir & " " & ex.Message, True)
                        bErr = True
                    End Try
                    ' If the Audio folder cannot be created, the error is logged and the import stops.
                    If bErr = True Then Exit Sub
                End If

                If Not _OpenFileDialog.FileNames Is Nothing Then
                    ' One chosen file always goes to the selected button. More than one file
                    ' triggers the empty-button search below.
                    If _OpenFileDialog.FileNames.Length = 1 Then
                        Dim sFileName As String = _OpenFileDialog.FileName
                        If Not sFileName = "" Then
                            Dim oFileInfo As New System.IO.FileInfo(sFileName)

                            If Not System.IO.Directory.Exists(sAudioDir) Then
                                System.IO.Directory.CreateDirectory(sAudioDir)
                            End If

                            ' A file with the same name already in the Audio folder is kept, not
                            ' overwritten, and the new button points at that existing copy.
                            If Not System.IO.File.Exists(sAudioDir & oFileInfo.Name) Then
                                System.IO.File.Copy(_OpenFileDialog.FileName, sAudioDir & oFileInfo.Name, True)
                            End If

                            ' The single-file button gets the selected button number, no looping,
                            ' and an explicit 0.5 transition with no name or curve. "AUDIO" in the
                            ' destination and thumbnail fields marks it as an audio button.
                            Dim oMediaButt As New clsMediaButton

                            With oMediaButt
                                .LoopMedia = False
                                .ButtonItemNumber = iSelectedButtonTagNumber
                                .SRC_Type = clsMediaButton.SRCTypes.Audio
                                .SRC_Path = sAudioDir & oFileInfo.Name
                                .VideoDestination = "AUDIO"
                                .ThumbnailPath = "AUDIO"
                                .TransitionName = ""
                                .TransitionCurve = ""
                                .TransitionDuration = 0.5
                                ' A GUID is generated only when the new button's GUID is blank, so
                                ' a GUID already present is kept.
                                If .ButtonGUID.Trim = "" Then
                                    .ButtonGUID = Guid.NewGuid.ToString
                                End If
                            End With


                            ' Registers the button and then redraws the current tab, so the new
                            ' button shows at once.
                            glob_ButtonAvailable(oMediaButt, True)
                            RefreshCurrentTabOnly()

                            oMediaButt = Nothing
                            oFileInfo = Nothing
                            Exit Sub
                        End If
                    ElseIf _OpenFileDialog.FileNames.Length > 1 Then
                        ' Each file goes through the same copy steps and then looks for a free
                        ' button.
                        For Each sFileFound As String In _OpenFileDialog.FileNames
                            If Not sFileFound = "" Then
                                Dim oFileInfo As New System.IO.FileInfo(sFileFound)

                                If Not System.IO.Directory.Exists(sAudioDir) Then
                                    System.IO.Directory.CreateDirectory(sAudioDir)
                                End If

                                If Not System.IO.File.Exists(sAudioDir & oFileInfo.Name) Then
                                    System.IO.File.Copy(sFileFound, sAudioDir & oFileInfo.Name, True)
                                End If

                                Dim iTagButNumber As Integer = -1

                                If Not glob_ButtonPage Is Nothing Then
                                    If Not glob_ButtonPage.MediaButtons Is Nothing And iSelectedButtonTagNumber <> -1 Then
                                        Dim oTmpMediaButton As clsMediaButton
                                        ' The search starts again at the selected button for each
                                        ' file and takes the first button with no source type and
                                        ' an empty path. A later file lands on a different button
                                        ' only if the previous assignment leaves that slot
                                        ' non-empty in glob_ButtonPage.MediaButtons.
                                        For iButtonTagNumber As Integer = iSelectedButtonTagNumber To glob_ButtonPage.MediaButtons.Length - 1
                                            If Not glob_ButtonPage.MediaButtons(iButtonTagNumber) Is Nothing Then
                                                oTmpMediaButton = glob_ButtonPage.MediaButtons(iButtonTagNumber)
                                                If oTmpMediaButton.SRC_Type = clsMediaButton.SRCTypes.None And _
                                                    oTmpMediaButton.SRC_Path = "" Then
                                                    iTagButNumber = oTmpMediaButton.ButtonItemNumber
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                        oTmpMediaButton = Nothing
                                    End If
                                End If

                                ' When no empty button remains, the remaining files are skipped.
                                ' The file just copied stays in the Audio folder without a button.
                                If iTagButNumber = -1 Then Exit For

                                Dim oMediaButt As New clsMediaButton

                                With oMediaButt
                                    ' The number comes from the found button's ButtonItemNumber,
                                    ' not from its array index.
                                    .ButtonItemNumber = iTagButNumber
                                    .LoopMedia = False
                                    .SRC_Type = clsMediaButton.SRCTypes.Audio
                                    .SRC_Path = sAudioDir & oFileInfo.Name
                                    .VideoDestination = "AUDIO"
                                    .ThumbnailPath = "AUDIO"
                                    If .ButtonGUID.Trim = "" Then
                                        .ButtonGUID = Guid.NewGuid.ToString
                                    End If
                                End With
                                glob_ButtonAvailable(oMediaButt, True)
                                RefreshCurrentTabOnly()
                                oFileInfo = Nothing
                                oMediaButt = Nothing
                            End If
                        Next

                    End If
                End If

            End If
        End If

    End Sub

#End Region

#Region "Select Existing Items"

    Private Sub tsExistImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsExistImage.Click

        ' Clears the drag flag before opening the dialog, as the import handlers do.
        bMouseDown = False

        If iSelectedButtonTagNumber <> -1 Then
            If Me Is Nothing Or Me.IsDisposed = True Then Exit Sub
            Using frm As New frmExistingItems
                ' The dialog lists existing image items for the selected button number.
                frm.InitializeForm(iSelectedButtonTagNumber, frmExistingItems.SRCTypes.Image)
                frm.ShowDialog(Me)
                frm.Close()
                frm.Dispose()
            End Using
            ' Forces a garbage collection once the image browser has closed.
            GC.Collect()
        End If

    End Sub

    Private Sub tsExistVideo_Click(sender As Object, e As EventArgs) Handles tsExistVideo.Click

        bMouseDown = False

        If iSelectedButtonTagNumber <> -1 Then
            If Me Is Nothing Or Me.IsDisposed = True Then Exit Sub
            Using frm As New frmExistingItems

                ' Same flow as the image handler, but it lists existing videos and skips the
                ' forced garbage collection.
                frm.InitializeForm(iSelectedButtonTagNumber, frmExistingItems.SRCTypes.Video)
                frm.ShowDialog(Me)
                frm.Close()
                frm.Dispose()
            End Using

        End If

    End Sub

    ''' <summary>
    ''' Lets the user pick an existing audio clip in the shared picker dialog and assigns it to the
    ''' selected button.
    ''' </summary>
    Private Sub tsExistAudio_Click(sender As Object, e As EventArgs) Handles tsExistAudio.Click

        If iSelectedButtonTagNumber <> -1 Then
            If Me Is Nothing Or Me.IsDisposed = True Then Exit Sub
            Using frm As New diaExistTmpAudio
                frm.CurrentType = diaExistTmpAudio.FileType_.Audio
                frm.ShowDialog(Me)
                If frm.DialogResult = Windows.Forms.DialogResult.OK Then
                    ' The chosen path is read from the dialog's text box before the dialog is
                    ' disposed.
                    Dim sTemplateFile As String = frm.txtSelectedTemplatePath.Text
                    frm.Close()
                    frm.Dispose()

                    ' A missing file shows a critical message and creates no button. An empty path
                    ' also fails this check.
                    If System.IO.File.Exists(sTemplateFile) = False Then
                        MsgBox("Selected audio clip does not exist", MsgBoxStyle.Critical, "Missing File")
                        Exit Sub
                    End If

                    If Not sTemplateFile = "" Then
                        Dim oMediaButt As New clsMediaButton
                        oMediaButt.ButtonItemNumber = iSelectedButtonTagNumber

                        With oMediaButt
                            .SRC_Type = clsMediaButton.SRCTypes.Audio
                            .SRC_Path = sTemplateFile
                            .ThumbnailPath = "AUDIO"
                            .VideoDestination = "AUDIO"
                        End With

                        ' Defaults are applied after the source fields are set and before the GUID
                        ' check, so the GUID is generated only when the defaults leave it blank.
                        glob_MediaButton_ApplyDefaultProperties(oMediaButt)

                        If oMediaButt.ButtonGUID.Trim = "" Then
                            oMediaButt.ButtonGUID = Guid.NewGuid.ToString
                        End If

                        glob_ButtonAvailable(oMediaButt, True)
                        RefreshCurrentTabOnly()
                        oMediaButt = Nothing
                    End If
                Else
                    frm.Close()
                    frm.Dispose()
                End If
            End Using
        End If


    End Sub

    ''' <summary>
    ''' Assigns an existing template to the selected button. The output display is chosen before the
    ''' thumbnail path is built from the template's name.
    ''' </summary>
    Private Sub tsExistOverlay_Click(sender As Object, e As EventArgs) Handles tsExistOverlay.Click

        If iSelectedButtonTagNumber <> -1 Then
            If Me Is Nothing Or Me.IsDisposed = True Then Exit Sub
            Using frm As New diaExistTmpAudio
                frm.CurrentType = diaExistTmpAudio.FileType_.Template
                frm.ShowDialog(Me)
                If frm.DialogResult = Windows.Forms.DialogResult.OK Then
                    Dim sTemplateFile As String = frm.txtSelectedTemplatePath.Text
                    frm.Close()
                    frm.Dispose()

                    Dim oMediaButt As New clsMediaButton
                    oMediaButt.ButtonItemNumber = iSelectedButtonTagNumber


                    If Not sTemplateFile = "" Then
                        ' With exactly one display its trimmed uppercase name is used directly.
                        ' Otherwise the user picks one, and Cancel ends the handler without
                        ' creating a button.
                        If Displays.Length = 1 Then
                            oMediaButt.VideoDestination = Displays(0).DisplayName.Trim.ToUpper
                        Else
                            Dim sDispDest As String = ""
                            Using dia As New diaSelectDisplay
                                If dia.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
                                    Exit Sub
                                Else
                                    sDispDest = dia.lstbx_Displays.Text.Trim.ToUpper
                                End If
                                dia.Close()
                                dia.Dispose()
                            End Using

                            ' A blank selection leaves the button's default VideoDestination
                            ' unchanged.
                            If Not sDispDest.Trim = "" Then
                                oMediaButt.VideoDestination = sDispDest.Trim.ToUpper
                            End If
                        End If


                        Dim sTemplateOnlyFileName As String = System.IO.Path.GetFileNameWithoutExtension(sTemplateFile)
                        ' A local copy is used here, so MediaDir itself does not gain a trailing
                        ' backslash.
                        Dim sThumbnailPath As String = MediaDir
                        If sThumbnailPath.EndsWith("\") = False Then
                            sThumbnailPath = sThumbnailPath & "\"
                        End If
                        ' For example, MediaDir "D:\Media" and template "C:\T\Score.xml" give
                        ' "D:\Media\Thumbs\Templates\Score.bmp".
                        sThumbnailPath = sThumbnailPath & "Thumbs\Templates\" & sTemplateOnlyFileName & ".bmp"

                        With oMediaButt
                            .SRC_Type = clsMediaButton.SRCTypes.Template
                            .SRC_Path = sTemplateFile
                            .ThumbnailPath = sThumbnailPath
                        End With

                        glob_MediaButton_ApplyDefaultProperties(oMediaButt)

                        If oMediaButt.ButtonGUID.Trim = "" Then
                            oMediaButt.ButtonGUID = Guid.NewGuid.ToString
                        End If

                        glob_ButtonAvailable(oMediaButt, True)
                        RefreshCurrentTabOnly()
                        oMediaButt = Nothing

                    End If

                Else
                    ' On any result other than OK the dialog is hidden and closed, and the Using
                    ' block disposes it.
                    frm.Hide()
                    frm.Close()
                End If

            End Using
        End If

    End Sub

    ''' <summary>
    ''' Assigns an existing command file to the selected button, and its extension decides what kind
    ''' of button it becomes.
    ''' </summary>
    Private Sub tsExistingExtrnalCmd_Click(sender As Object, e As EventArgs) Handles tsExistingExtrnalCmd.Click
        If iSelectedButtonTagNumber <> -1 Then
            If Me Is Nothing Or Me.IsDisposed = True Then Exit Sub
            Using frm As New diaExistTmpAudio
                frm.CurrentType = diaExistTmpAudio.FileType_.ExternalCmd
                frm.ShowDialog(Me)
                If frm.DialogResult = Windows.Forms.DialogResult.OK Then
                    Dim sTemplateFile As String = frm.txtSelectedTemplatePath.Text
                    frm.Close()
                    frm.Dispose()

                    ' A missing command file shows an error and stops before any button is built.
                    If System.IO.File.Exists(sTemplateFile) = False Then
                        MsgBox("Selected command file does not exist", MsgBoxStyle.Critical, "Missing File")
                        Exit Sub
                    End If

                    If Not sTemplateFile = "" Then
                        Dim oMediaButt As New clsMediaButton
                        oMediaButt.ButtonItemNumber = iSelectedButtonTagNumber


                        ' The extension check trims the path and ignores case: ".prc" makes a
                        ' start-process button marked "PRC", and ".ext" makes an external TCP
                        ' command button marked "CMD".
                        If sTemplateFile.Trim.ToLower.EndsWith(".prc") Then
                            With oMediaButt
                                .SRC_Type = clsMediaButton.SRCTypes.StartProcess
                                .SRC_Path = sTemplateFile
                                .ThumbnailPath = "PRC"
                                .VideoDestination = "PRC"
                            End With

                            glob_MediaButton_ApplyDefaultProperties(oMediaButt)

                        ElseIf sTemplateFile.Trim.ToLower.EndsWith(".ext") Then
                            With oMediaButt
                                .SRC_Type = clsMediaButton.SRCTypes.ExternalTcpCmd
                                .SRC_Path = sTemplateFile
                                .ThumbnailPath = "CMD"
                                .VideoDestination = "CMD"
                            End With

                            glob_MediaButton_ApplyDefaultProperties(oMediaButt)
                        Else
                            ' Any other extension ends the handler silently, without creating a
                            ' button.
                            Exit Sub
                        End If
                        If oMediaButt.ButtonGUID.Trim = "" Then
                            oMediaButt.ButtonGUID = Guid.NewGuid.ToString
                        End If
                        glob_ButtonAvailable(oMediaButt, True)
                        RefreshCurrentTabOnly()
                        oMediaButt = Nothing

                    End If
                Else
                    frm.Close()
                    frm.Dispose()
                End If
            End Using
        End If

    End Sub


    ''' <summary>
    ''' Assigns an existing audio playlist to the selected button. Only ".pla" files are accepted,
    ''' and the check ignores case.
    ''' </summary>
    Private Sub tsExistingPlaylists_Audio_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsExistingPlaylists_Audio.Click
        If iSelectedButtonTagNumber > -1 Then
            If Me Is Nothing Or Me.IsDisposed = True Then Exit Sub
            Using frm As New diaExistTmpAudio
                frm.CurrentType = diaExistTmpAudio.FileType_.Playlist_Audio
                frm.ShowDialog(Me)
                If frm.DialogResult = Windows.Forms.DialogResult.OK Then
                    Dim sPlayList As String = frm.txtSelectedTemplatePath.Text
                    frm.Close()
                    frm.Dispose()

                    ' A missing playlist file shows an error and stops before any button is built.
                    If System.IO.File.Exists(sPlayList) = False Then
                        MsgBox("Selected playfile file does not exist", MsgBoxStyle.Critical, "Missing File")
                        Exit Sub
                    End If

                    If Not sPlayList = "" Then
                        Dim oMediaButt As New clsMediaButton
                        oMediaButt.ButtonItemNumber = iSelectedButtonTagNumber


                        If sPlayList.Trim.ToLower.EndsWith(".pla") Then
                            Dim oFileInfo As New FileInfo(sPlayList)
                            With oMediaButt
                                .SRC_Type = clsMediaButton.SRCTypes.AudioPlaylist
                                .SRC_Path = sPlayList
                                ' The thumbnail field holds the playlist's file name, so
                                ' "C:\Lists\Warmup.pla" stores "Warmup.pla".
                                .ThumbnailPath = oFileInfo.Name
                                .VideoDestination = "AUDIO"
                            End With

                            glob_MediaButton_ApplyDefaultProperties(oMediaButt)
                        Else
                            ' Other extensions end the handler silently, without creating a
                            ' button.
                            Exit Sub
                        End If
                        If oMediaButt.ButtonGUID.Trim = "" Then
                            oMediaButt.ButtonGUID = Guid.NewGuid.ToString
                        End If
                        glob_ButtonAvailable(oMediaButt, True)
                        RefreshCurrentTabOnly()
                        oMediaButt = Nothing

                    End If
                Else
                    frm.Close()
                    frm.Dispose()
                End If
            End Using
        End If

    End Sub

#End Region


#End Region

End Class
