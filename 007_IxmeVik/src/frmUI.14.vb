' Routes incoming playout commands to the play controls and the audio player, runs a few system
' menu actions, and handles the context-menu actions that fill the currently selected media
' button. Play commands arrive as a channel number plus clip path: channels 0–4 go to the matching
' ucPlayCntrl entry, 10 goes to Uc_Audio1, and 255 carries keyword commands. The shell-replacement
' item switches the Winlogon "Shell" registry value between Explorer.exe and Launchpad2.exe,
' records the choice in glob_ProgramSettings, then offers a reboot. The button handlers share
' iSelectedButtonTagNumber, where -1 means no button and makes them do nothing. Each builds a
' clsMediaButton from the chosen file or template, gives it a new GUID if its GUID is blank, and
' passes it to glob_ButtonAvailable.
Imports System.IO
Imports MySql.Data.MySqlClient
Imports IxmeVik.frmImport
Imports Newtonsoft.Json
Imports System.ServiceProcess
Imports IxmeVik.shareData
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports IxmeVik.modGlobals
Imports System.Drawing
Imports IxmeVik.UC_TemplateEditor

Partial Public Class frmUI
    Inherits System.Windows.Forms.Form

#Region "Private Vars"
#End Region

#Region "public vars"

#End Region

#Region "Event Handlers"
    ''' <summary>
    ''' Dispatches one command by ChannelNumber; any number other than 0–4, 10 or 255 is ignored,
    ''' and 255 acts only when ClipPath is exactly "ALL", "STOPALL" or "STOPBUG". bByPassPreview is
    ''' used only on the audio channel.
    ''' </summary>
    Private Sub HandleUCExtTCP_Event(ByVal ChannelNumber As Integer, ByVal ClipPath As String, ByVal FileExtention As String, ByVal bByPassPreview As Boolean, ByVal bLoop As Boolean, ByVal bTempHideBug As Boolean)
        '#### Deal with commands received from ucExtTCPCmds class
        If (ChannelNumber > -1) And (ChannelNumber <= 4) Then
            'Channel 0,1,2,3 + 4
            If (Me.ucPlayCntrl.Length >= (ChannelNumber + 1)) Then
                ' Before this, the bounds check has already passed: channel 3 needs
                ' ucPlayCntrl.Length >= 4, so with three controls (3 + 1 = 4 > 3) the command is
                ' dropped without any message.
                If (ucPlayCntrl(ChannelNumber) IsNot Nothing) Then
                    ' The comparison is exact and case-sensitive, so "ply" in lower case goes down
                    ' the single-media branch instead of loading a playlist.
                    If (FileExtention = "PLY") Then
                        ' The two PassPlayList calls differ only in their third argument, which is
                        ' False when the temporary hide-bug flag is set and True otherwise.
                        If (bTempHideBug = True) Then
                            'TEMP string externalCMD.  changes button to [Hide BUG]
                            ucPlayCntrl(ChannelNumber).PassPlayList(ClipPath, bLoop, False, "", "", 0.5, True, 0)
                        Else
                            ucPlayCntrl(ChannelNumber).PassPlayList(ClipPath, bLoop, True, "", "", 0.5, True, 0)
                        End If
                    Else
                        ' Single clips use a fade-to-transparent stop method, and the seventh
                        ' argument is the inverse of bTempHideBug.
                        ucPlayCntrl(ChannelNumber).PassMedia4_3D(ClipPath,
                                                            "", "", 0.5,
                                                            bLoop, False, Not bTempHideBug, True, "", True, False, True, True,
                                                            uc_PlayCntrl.StopClipMethod.FadeToTransparent, 0)
                    End If
                End If
            End If
        ElseIf ChannelNumber = 10 Then
            'Audio player
            If (Uc_Audio1 IsNot Nothing) Then
                ' Channel 10 is the only route that forwards bByPassPreview; the play-control
                ' branches above never read it.
                Uc_Audio1.PassMedia(ClipPath, bLoop, bByPassPreview, False, False)
            End If
        ElseIf ChannelNumber = 255 And ClipPath = "ALL" Then
            'Activate the ALL groups
            All2Program()
        ElseIf ChannelNumber = 255 And ClipPath = "STOPALL" Then
            'Stop ALL
            StopAll()
        ElseIf ChannelNumber = 255 And ClipPath = "STOPBUG" Then
            'Hide ShadowCG
            Dim iShadowCGIdx As Integer = -1
            ' The last element of ucPlayCntrl is treated as the shadow CG control. With an empty
            ' array the index becomes -1, and the next check skips the call.
            iShadowCGIdx = ucPlayCntrl.Length - 1
            If iShadowCGIdx <> -1 Then
                If ucPlayCntrl(iShadowCGIdx) IsNot Nothing Then
                    ' Sends only Hide_FGBug(False) to that last control; no other control or layer
                    ' is changed.
                    ucPlayCntrl(iShadowCGIdx).Hide_FGBug(False)
                End If
            End If
        End If
    End Sub

    Private Sub StartExplorerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartExplorerToolStripMenuItem.Click
        ' Starts a new Explorer process, which gives a desktop and file browser even while the
        ' Winlogon shell points at Launchpad2.exe.
        System.Diagnostics.Process.Start("explorer.exe")
    End Sub

    Private Sub ShutDownSystemToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShutDownSystemToolStripMenuItem.Click
        Dim res As Microsoft.VisualBasic.MsgBoxResult

        ' The shutdown runs only after an explicit Yes. Any other answer leaves the PC running.
        res = MsgBox("Do you REALLY want to ShutDown the PC?", MsgBoxStyle.YesNo, "Shutdown")
        If res = vbYes Then
            Dim strComputer As String = ""
            ' "-s -t 10" asks Windows to power off after a 10-second delay, so the method returns
            ' right away.
            System.Diagnostics.Process.Start("Shutdown.exe", "-s -t 10")
        End If
  
    End Sub

    Private Sub OpenDisplayPropertiesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenDisplayPropertiesToolStripMenuItem.Click
        ' Opens the Display control panel applet through the shell's handling of .cpl files.
        System.Diagnostics.Process.Start("desk.cpl")
    End Sub

    ''' <summary>
    ''' Toggles the logon shell: if the current Shell value is "EXPLORER.EXE" it can be replaced by
    ''' Launchpad2.exe from the startup folder; any other value can be set back to Explorer.exe. The
    ''' key is opened for writing under HKLM, so an open failure is logged and the method ends with
    ''' nothing changed.
    ''' </summary>
    Private Sub EnableShellReplacementToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EnableShellReplacementToolStripMenuItem.Click
        Dim regKey As Microsoft.Win32.RegistryKey = Nothing
        Dim bErr As Boolean = False
        Dim dlgDR As System.Windows.Forms.DialogResult
        Try
            regKey = _
                Microsoft.Win32.Registry.LocalMachine.OpenSubKey(
                    "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon", True
                )
        Catch ex As Exception
            LOG.AddMSG("Creating RegKey HKLM\SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon " & ex.Message, True)
            bErr = True
            Exit Try
        End Try
        If bErr = True Then Exit Sub

        ' The Using block closes the registry key on every way out, including the Exit Sub
        ' statements inside the Select.
        Using regKey
        If regKey IsNot Nothing Then
            Dim sVal = regKey.GetValue("Shell").ToString
            ' A blank or whitespace Shell value ends the method with no prompts and no registry
            ' change.
            If String.IsNullOrEmpty(sVal.Trim) Then Exit Sub
            ' The match ignores case, so "explorer.exe" also counts as Explorer. Every other
            ' value, such as the Launchpad2 path, falls to the re-enable branch.
            Select Case sVal.ToUpper
                Case "EXPLORER.EXE"
                    If Me Is Nothing Then Exit Sub
                    If Me.IsDisposed Then Exit Sub
                    Using dialog As New diaMsgBox(
                        "Are you Sure you wanted to DISABLE Windows Explorer?",
                        "Shell Replacement", True, True, False, True, False, 1
                    )
                        dlgDR = dialog.ShowDialog(Me)
                        If dialog IsNot Nothing Then dialog.Dispose()
                    End Using
                    ' Yes and OK are both taken as confirmation. Any other result leaves the
                    ' registry and settings as they were.
                    If dlgDR = Windows.Forms.DialogResult.Yes Or dlgDR = Windows.Forms.DialogResult.OK Then
                        regKey.SetValue("Shell", Application.StartupPath & "\Launchpad2.exe")
                        ' ShellReplacementMode is set only after the registry write, and
                        ' SaveGlobProgramSettings stores it, so the saved flag follows the value
                        ' just written.
                        glob_ProgramSettings.ShellReplacementMode = True
                        SaveGlobProgramSettings()
                    End If
                Case Else
                    If Me Is Nothing Then Exit Sub
                    If Me.IsDisposed Then Exit Sub
                    Dim iResult As DialogResult = Windows.Forms.DialogResult.None
                    Using dialog As New diaMsgBox(
                "Are you Sure you wanted to RE-ENABLE Windows Explorer?",
                "Shell Replacement", True, True, False, True, False, 1
            )
                        iResult = dialog.ShowDialog(Me)
                        dialog.Close()
                        If dialog IsNot Nothing Then dialog.Dispose()
                    End Using
                    If iResult = DialogResult.Yes Or iResult = DialogResult.OK Then
                        regKey.SetValue("Shell", "Explorer.exe")

                        ' This mirrors the disable branch: the flag is cleared and saved only
                        ' after Explorer.exe has been written back.
                        glob_ProgramSettings.ShellReplacementMode = False
                        SaveGlobProgramSettings()
                    End If
            End Select

            ' The reboot prompt appears after either branch, even when the user declined the
            ' change above.
            If Me Is Nothing Then Exit Sub
            If Me.IsDisposed Then Exit Sub
            Dim finalresponse As DialogResult = DialogResult.None
            Using diabox As New diaMsgBox("Settings will not be applied until next reboot." & Chr(13) & Chr(10) & "Would you like to reboot now?", "Reboot?", True, True, False, True, False, 1)
                finalresponse = diabox.ShowDialog(Me)
                diabox.Close()
                diabox.Dispose()
            End Using
            If finalresponse = System.Windows.Forms.DialogResult.OK Or finalresponse = System.Windows.Forms.DialogResult.Yes Then

                ' "-r -t 5" restarts the machine after five seconds. The new Winlogon shell takes
                ' effect at the next logon.
                System.Diagnostics.Process.Start("Shutdown.exe", "-r -t 5")
            End If
        End If
        End Using
    End Sub

    ''' <summary>
    ''' Shows the DiaDBEvent dialog modally over this form and does nothing with its result.
    ''' </summary>
    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        If Me Is Nothing Then Exit Sub
        If Me.IsDisposed Then Exit Sub
        Using dialog As New DiaDBEvent
            dialog.ShowDialog(Me)
            dialog.Dispose()
        End Using
    End Sub

    ''' <summary>
    ''' Relays a playlist advance from one play control to all the others, so that their pointer for
    ''' the same layer moves to PlayThisItem. Layers 2, 7, 6 and 4 map to BGV, FGV, FG_BUG and
    ''' BG_BUG; any other layer is ignored. The control whose _3DIndex equals CalledBy is skipped.
    ''' For example, CalledBy 1 on layer 7 with controls indexed 0, 1 and 2 calls
    ''' FGV_AdvancePlaylistPointer(1, item) on controls 0 and 2 only.
    ''' </summary>
    Public Sub ucPlayCntrl_MasterPlaylistMessage(ByVal CalledBy As Short, ByVal Layer As Short, ByVal PlayThisItem As Integer)
        If Layer = 2 Or Layer = 6 Or Layer = 4 Or Layer = 7 Then
            If ucPlayCntrl IsNot Nothing AndAlso ucPlayCntrl.Length > 0 Then
                For i = 0 To ucPlayCntrl.Length - 1
                    If ucPlayCntrl(i)._3DIndex <> CalledBy Then
                        If Layer = 2 Then
                            ucPlayCntrl(i).BGV_AdvancePlaylistPointer(CalledBy, PlayThisItem)
                        ElseIf Layer = 7 Then
                            ucPlayCntrl(i).FGV_AdvancePlaylistPointer(CalledBy, PlayThisItem)
                        ElseIf Layer = 6 Then
                            ucPlayCntrl(i).FG_BUG_AdvancePlaylistPointer(CalledBy, PlayThisItem)
                        ElseIf Layer = 4 Then
                            ucPlayCntrl(i).BG_BUG_AdvancePlaylistPointer(CalledBy, PlayThisItem)
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the roster selection to both stat-crew controls, including UcStatCrew1, which raised
    ''' the event, so the two panels show the same player.
    ''' </summary>
    Private Sub UcStatCrew1_ucStatCrew_PlayerSelected(ByVal bHomeTeam As Boolean, ByVal sPlayerName As String) Handles UcStatCrew1.ucStatCrew_PlayerSelected
        UcStatCrew1.SetSelectedPlayerFromRoster(bHomeTeam, sPlayerName)
        UcStatCrew2.SetSelectedPlayerFromRoster(bHomeTeam, sPlayerName)
    End Sub

#End Region

#Region "ToolStrip ContextMenu Images"
    ''' <summary>
    ''' Opens frmImport in Image mode for the selected button. bMouseDown is cleared before the
    ''' checks, so it is false even when the handler exits early.
    ''' </summary>
    Private Sub tsImportImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsImportImage.Click
        bMouseDown = False
        If iSelectedButtonTagNumber = -1 Then Exit Sub
        If Me Is Nothing Then Exit Sub
        If Me.IsDisposed Then Exit Sub
        Using dialog As New frmImport
            dialog.InitializeValues(iSelectedButtonTagNumber, frmImport.FileType.Image)
            dialog.ShowDialog(Me)
            dialog.Close()
            dialog.Dispose()
        End Using
    End Sub

    ''' <summary>
    ''' Same as the image import but in Video mode. Here bMouseDown is cleared only after the form
    ''' checks pass.
    ''' </summary>
    Private Sub tsImportVideo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsImportVideo.Click
        If Me Is Nothing Then Exit Sub
        If Me.IsDisposed Then Exit Sub
        bMouseDown = False
        If iSelectedButtonTagNumber = -1 Then Exit Sub
        Using dialog As New frmImport
            dialog.InitializeValues(iSelectedButtonTagNumber, frmImport.FileType.Video)
            dialog.ShowDialog(Me)
            dialog.Close()
            dialog.Dispose()
        End Using
    End Sub

    ''' <summary>
    ''' Imports audio inline instead of through frmImport. The chosen files are copied into
    ''' MediaDir\Audio\ and turned into audio buttons. One file goes to the selected button. With
    ''' several files, each one goes to the first empty button at or after the selected index.
    ''' </summary>
    Private Sub tsImportAudio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsImportAudio.Click
        Dim btnAudio As clsMediaButton, btn As clsMediaButton
        Dim FI As FileInfo
        Dim SRCFolder As String
        Dim dI As DirectoryInfo

        ' The method exits when the page has no button array, even for a single-file import that
        ' would not scan it.
        If glob_ButtonPage.MediaButtons Is Nothing Then Exit Sub

        bMouseDown = False
        If iSelectedButtonTagNumber = -1 Then Exit Sub

        'Aquire file here THEN proceed
        _OpenFileDialog.Filter = "Audio Files|*.wav;*.mp3"
        ' Multiselect is what makes the multi-file branch below reachable. RestoreDirectory puts
        ' the process's current directory back after the dialog closes.
        _OpenFileDialog.ShowHelp = True
        _OpenFileDialog.Multiselect = True
        _OpenFileDialog.AutoUpgradeEnabled = False
        _OpenFileDialog.InitialDirectory = "C:\"
        _OpenFileDialog.RestoreDirectory = True
        If Me Is Nothing Then Exit Sub
        If Me.IsDisposed Then Exit Sub
        If _OpenFileDialog.ShowDialog(Me) = DialogResult.OK Then
            ' This changes the shared MediaDir itself, so it keeps the trailing backslash after
            ' this call.
            If MediaDir.EndsWith("\") = False Then
                MediaDir &= "\"
            End If
            SRCFolder = MediaDir & "Audio\"
            ' A missing Audio folder is created here. If that fails, the error is logged and the
            ' import stops before any file is copied.
            dI = New DirectoryInfo(SRCFolder)
            If dI.Exists = False Then
                Dim bErr As Boolean = False
                Try
                    Directory.CreateDirectory(SRCFolder)
                Catch ex As Exception
                    LOG.AddMSG("Creating folder " & SRCFolder & " " & ex.Message, True)
                    bErr = True
                    Exit Try
                End Try
                ' If the Audio folder cannot be created, the error is logged and the import stops.
                If bErr = True Then Exit Sub
            End If
            dI = Nothing
            If _OpenFileDialog.FileNames IsNot Nothing Then
                ' With exactly one file, FileName (the same single path) is used and the button
                ' goes to the selected slot without checking whether it is empty.
                If _OpenFileDialog.FileNames.Length = 1 Then
                    Dim strFile As String = _OpenFileDialog.FileName
                    If strFile = "" Then
                    Else
                        FI = New FileInfo(strFile)
                        If Directory.Exists(SRCFolder) = False Then
                            Directory.CreateDirectory(SRCFolder)
                        End If
                        If File.Exists(SRCFolder & FI.Name) = False Then
                            ' The copy happens only when no file of that name is already in the
                            ' Audio folder. A same-named file from another folder therefore reuses
                            ' the copy already there and never replaces it.
                            File.Copy(_OpenFileDialog.FileName, SRCFolder & FI.Name, True)
                        End If

                        'try to create MediaButton.
                        btnAudio = New clsMediaButton()
                        btnAudio.LoopMedia = False
                        btnAudio.ButtonItemNumber = iSelectedButtonTagNumber
                        With btnAudio
                            .SRC_Type = clsMediaButton.SRCTypes.Audio
                            .SRC_Path = SRCFolder & FI.Name
                            .VideoDestination = "AUDIO"
                            .ThumbnailPath = "AUDIO"
                            .TransitionName = ""
                            .TransitionCurve = ""
                            ' The single-file path sets a fixed 0.5 transition with an empty name
                            ' and curve. The multi-file path below leaves these at whatever
                            ' clsMediaButton starts with.
                            .TransitionDuration = 0.5
                        End With
                        ' A GUID is created only when the new button's GUID is blank, so a GUID
                        ' already set by the constructor is kept.
                        If btnAudio.ButtonGUID.Trim = "" Then
                            btnAudio.ButtonGUID = System.Guid.NewGuid.ToString
                        End If
                        glob_ButtonAvailable(btnAudio, True)
                        btnAudio = Nothing
                        FI = Nothing
                    End If


                ElseIf _OpenFileDialog.FileNames.Length > 1 Then
                    Dim iBtnNum As Integer
                    ' Empty names are skipped. Each file is copied under the same no-overwrite
                    ' rule as the single-file case before a slot is looked for.
                    For Each strFile2x As String In _OpenFileDialog.FileNames
                        If strFile2x = "" Then Continue For
                        FI = New FileInfo(strFile2x)
                        If Directory.Exists(SRCFolder) = False Then
                            Directory.CreateDirectory(SRCFolder)
                        End If
                        If File.Exists(SRCFolder & FI.Name) = False Then
                            File.Copy(strFile2x, SRCFolder & FI.Name, True)
                        End If
                        'FIRST make sure destination button is free
                        iBtnNum = -1
                        If glob_ButtonPage IsNot Nothing Then
                            If glob_ButtonPage.MediaButtons IsNot Nothing Then
                                ' The scan starts again at the selected index for each file. The
                                ' next file lands on a different button only if the previous
                                ' assignment has made that slot non-empty in
                                ' glob_ButtonPage.MediaButtons. For example, with 5 selected, 5
                                ' and 6 filled and 7 empty, the file goes to button 7.
                                For CurrentButtonNo As Integer = iSelectedButtonTagNumber To glob_ButtonPage.MediaButtons.Length - 1
                                    If glob_ButtonPage.MediaButtons(CurrentButtonNo) IsNot Nothing Then
                                        btn = glob_ButtonPage.MediaButtons(CurrentButtonNo)
                                        If (btn.SRC_Type = clsMediaButton.SRCTypes.None) And (btn.SRC_Path = "") Then
                                            ' The button's own ButtonItemNumber is taken, not the
                                            ' array index CurrentButtonNo.
                                            iBtnNum = btn.ButtonItemNumber
                                            Exit For
                                        End If
                                    End If
                                Next
                                btn = Nothing
                            End If
                        End If
                        ' When no empty button remains, the whole import stops. Files already
                        ' copied and buttons already assigned in earlier passes stay as they are.
                        If iBtnNum = -1 Then
                            'did not find an empty button.... abort
                            Exit Sub
                        End If
                        btnAudio = New clsMediaButton()
                        btnAudio.ButtonItemNumber = iBtnNum
                        btnAudio.LoopMedia = False
                        With btnAudio
                            .SRC_Type = clsMediaButton.SRCTypes.Audio
                            .SRC_Path = SRCFolder & FI.Name
                            .VideoDestination = "AUDIO"
                            .ThumbnailPath = "AUDIO"
                        End With
                        If btnAudio.ButtonGUID.Trim = "" Then
                            btnAudio.ButtonGUID = System.Guid.NewGuid.ToString
                        End If
                        glob_ButtonAvailable(btnAudio, True)
                        FI = Nothing
                        btnAudio = Nothing

                    Next
                End If
            End If
        End If

    End Sub
#End Region

#Region "ToolStrip ContextMenu Exist Images"
    ''' <summary>
    ''' Opens frmExistingItems in Image mode for the selected button, then forces a garbage
    ''' collection once the form is gone.
    ''' </summary>
    Private Sub tsExistImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsExistImage.Click
        bMouseDown = False
        If iSelectedButtonTagNumber = -1 Then Exit Sub
        If Me Is Nothing Then Exit Sub
        If Me.IsDisposed Then Exit Sub
        Using diaForm As New frmExistingItems
            diaForm.InitializeForm(iSelectedButtonTagNumber, frmExistingItems.SRCTypes.Image)
            diaForm.ShowDialog(Me)
            diaForm.Close()
            diaForm.Dispose()
        End Using
        GC.Collect()
    End Sub

    ''' <summary>
    ''' The Video-mode counterpart of the existing-image handler, without the forced collection.
    ''' </summary>
    Private Sub tsExistVideo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsExistVideo.Click
        bMouseDown = False
        If iSelectedButtonTagNumber = -1 Then Exit Sub
        If Me Is Nothing Then Exit Sub
        If Me.IsDisposed Then Exit Sub
        Using diaForm As New frmExistingItems
            diaForm.InitializeForm(iSelectedButtonTagNumber, frmExistingItems.SRCTypes.Video)
            diaForm.ShowDialog(Me)
            diaForm.Close()
            diaForm.Dispose()
        End Using
    End Sub

    ''' <summary>
    ''' Assigns an existing audio clip chosen in diaExistTmpAudio. The path is read from the
    ''' dialog's text box before the dialog is closed. Loop and transition settings come from the
    ''' program's default clip behaviour.
    ''' </summary>
    Private Sub tsExistAudio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsExistAudio.Click
        If iSelectedButtonTagNumber = -1 Then Exit Sub
        If Me Is Nothing Then Exit Sub
        If Me.IsDisposed Then Exit Sub
        Using dialog As New diaExistTmpAudio
            dialog.CurrentType = diaExistTmpAudio.FileType_.Audio
            dialog.ShowDialog(Me)
            If dialog.DialogResult = Windows.Forms.DialogResult.OK Then
                Dim TmpPath As String = dialog.txtSelectedTemplatePath.Text
                dialog.Close()
                dialog.Dispose()
                ' An empty path also fails File.Exists, so a blank selection gets the missing-file
                ' message as well.
                If File.Exists(TmpPath) = False Then
                    MsgBox("Selected audio clip does not exist", MsgBoxStyle.Critical, "Missing File")
                    Exit Sub
                End If
                If TmpPath <> "" Then
                    Dim btnAudio As clsMediaButton
                    btnAudio = New clsMediaButton()
                    btnAudio.ButtonItemNumber = iSelectedButtonTagNumber
                    With btnAudio
                        .SRC_Type = clsMediaButton.SRCTypes.Audio
                        .SRC_Path = TmpPath
                        .ThumbnailPath = "AUDIO"
                        .VideoDestination = "AUDIO"
                        .LoopMedia = glob_ProgramSettings.Clip_Behaviour.LoopMedia
                        .TransitionName = glob_ProgramSettings.Clip_Behaviour.TransitionName
                        .TransitionCurve = glob_ProgramSettings.Clip_Behaviour.TransitionCurve
                        .TransitionDuration = glob_ProgramSettings.Clip_Behaviour.TransitionDuration
                    End With
                    If btnAudio.ButtonGUID.Trim = "" Then
                        btnAudio.ButtonGUID = System.Guid.NewGuid.ToString
                    End If
                    glob_ButtonAvailable(btnAudio, True)
                    btnAudio = Nothing
                End If
            Else
                dialog.Close()
                dialog.Dispose()
            End If
        End Using
    End Sub


    ''' <summary>
    ''' Assigns an existing template to the selected button. The template path is used as both
    ''' source and thumbnail, and the output display is picked as described below. No file-existence
    ''' check is made, and LoopMedia is not set here.
    ''' </summary>
    Private Sub tsExistOverlay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsExistOverlay.Click
        If iSelectedButtonTagNumber = -1 Then Exit Sub

        If Me Is Nothing Then Exit Sub
        If Me.IsDisposed Then Exit Sub
        Using dialog As New diaExistTmpAudio
            dialog.CurrentType = diaExistTmpAudio.FileType_.Template
            dialog.ShowDialog(Me)
            If dialog.DialogResult = Windows.Forms.DialogResult.OK Then
                Dim TmpPath As String = dialog.txtSelectedTemplatePath.Text
                dialog.Close()
                dialog.Dispose()

                Dim btnOverlay As New clsMediaButton
                btnOverlay.ButtonItemNumber = iSelectedButtonTagNumber
                If TmpPath <> "" Then
                    '###################################################################################
                    'Display choice
                    Dim sGroup As String
                    ' With exactly one display, its name is used directly. With none or several,
                    ' the user picks one. If the pick is blank, VideoDestination stays at the
                    ' button's default.
                    If Displays.Length = 1 Then
                        'just one display found, use this one directly for output
                        btnOverlay.VideoDestination = Displays(0).DisplayName.Trim.ToUpper
                    Else
                        sGroup = ""
                        Using DiaSD As New diaSelectDisplay
                            DiaSD.ShowDialog(Me)
                            sGroup = DiaSD.lstbx_Displays.Text.Trim.ToUpper()
                            DiaSD.Close()
                            DiaSD.Dispose()
                        End Using
                        If sGroup.Trim <> "" Then btnOverlay.VideoDestination = sGroup.Trim.ToUpper()
                    End If
                    '###################################################################################


                    With btnOverlay
                        .SRC_Type = clsMediaButton.SRCTypes.Template
                        .SRC_Path = TmpPath
                        .ThumbnailPath = TmpPath
                        .TransitionName = glob_ProgramSettings.Clip_Behaviour.TransitionName
                        .TransitionCurve = glob_ProgramSettings.Clip_Behaviour.TransitionCurve
                        .TransitionDuration = glob_ProgramSettings.Clip_Behaviour.TransitionDuration
                    End With
                    If btnOverlay.ButtonGUID.Trim = "" Then
                        btnOverlay.ButtonGUID = System.Guid.NewGuid.ToString
                    End If
                    glob_ButtonAvailable(btnOverlay, True)
                    btnOverlay = Nothing
                End If
            Else
                dialog.Hide()
                dialog.Close()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Assigns an existing command file. Its extension, after trimming and ignoring case, decides
    ''' the button type: "Go.PRC" becomes a StartProcess button marked "PRC", and "x.ext" becomes an
    ''' ExternalTcpCmd button marked "CMD".
    ''' </summary>
    Private Sub tsExistingExtrnalCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsExistingExtrnalCmd.Click
        If iSelectedButtonTagNumber = -1 Then Exit Sub

        If Me Is Nothing Then Exit Sub
        If Me.IsDisposed Then Exit Sub
        Using dialog As New diaExistTmpAudio
            dialog.CurrentType = diaExistTmpAudio.FileType_.ExternalCmd
            dialog.ShowDialog(Me)
            If dialog.DialogResult = Windows.Forms.DialogResult.OK Then
                Dim TmpPath As String = dialog.txtSelectedTemplatePath.Text
                dialog.Close()
                dialog.Dispose()
                If File.Exists(TmpPath) = False Then
                    MsgBox("Selected command file does not exist", MsgBoxStyle.Critical, "Missing File")
                    Exit Sub
                End If
                If TmpPath <> "" Then
                    Dim btnCmd As clsMediaButton
                    btnCmd = New clsMediaButton()
                    btnCmd.ButtonItemNumber = iSelectedButtonTagNumber
                    If TmpPath.Trim.ToLower.EndsWith(".prc") = True Then
                        With btnCmd
                            .SRC_Type = clsMediaButton.SRCTypes.StartProcess
                            .SRC_Path = TmpPath
                            .ThumbnailPath = "PRC"
                            .VideoDestination = "PRC"
                            .LoopMedia = glob_ProgramSettings.Clip_Behaviour.LoopMedia
                            .TransitionName = glob_ProgramSettings.Clip_Behaviour.TransitionName
                            .TransitionCurve = glob_ProgramSettings.Clip_Behaviour.TransitionCurve
                            .TransitionDuration = glob_ProgramSettings.Clip_Behaviour.TransitionDuration
                            .ClipStopMethod = glob_ProgramSettings.Clip_Behaviour.ClipStopMethod
                        End With
                    ElseIf TmpPath.Trim.ToLower.EndsWith(".ext") = True Then
                        With btnCmd
                            .SRC_Type = clsMediaButton.SRCTypes.ExternalTcpCmd
                            .SRC_Path = TmpPath
                            .ThumbnailPath = "CMD"
                            .VideoDestination = "CMD"
                            .LoopMedia = glob_ProgramSettings.Clip_Behaviour.LoopMedia
                            .TransitionName = glob_ProgramSettings.Clip_Behaviour.TransitionName
                            .TransitionCurve = glob_ProgramSettings.Clip_Behaviour.TransitionCurve
                            .TransitionDuration = glob_ProgramSettings.Clip_Behaviour.TransitionDuration
                            .ClipStopMethod = glob_ProgramSettings.Clip_Behaviour.ClipStopMethod
                        End With
                    Else
                        ' Any other extension ends the handler without assigning a button.
                        Exit Sub
                    End If
                    If btnCmd.ButtonGUID.Trim = "" Then
                        btnCmd.ButtonGUID = System.Guid.NewGuid.ToString
                    End If
                    glob_ButtonAvailable(btnCmd, True)
                    btnCmd = Nothing
                End If
            Else
                dialog.Close()
                dialog.Dispose()
            End If
        End Using
    End Sub
#End Region

#Region "ToolStrip ContextMenu Background"
    ''' <summary>
    ''' Opens frmSelectDisplays for the selected button. Unlike the other handlers, it does not
    ''' first check whether this form is disposed.
    ''' </summary>
    Private Sub CreateTemplateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsCreateOverlayGraphic.Click
        bMouseDown = False
        If iSelectedButtonTagNumber = -1 Then Exit Sub

        Using diaOG As New frmSelectDisplays
            diaOG.InitializeValues(iSelectedButtonTagNumber)
            diaOG.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' Creates an image/video playlist. The user gives a name, then picks a display group, then
    ''' edits the list. Cancelling the name box or choosing no display stops the process before the
    ''' editor opens.
    ''' </summary>
    Private Sub tsCreateVidImgPlaylist_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsCreateVidImgPlaylist.Click
        bMouseDown = False
        If iSelectedButtonTagNumber = -1 Then Exit Sub

        If Me Is Nothing Then Exit Sub
        If Me.IsDisposed Then Exit Sub
        Dim msg As String = "Name of PlayList"
        Dim title As String = "Create PlayList"
        ' The parts are joined without zero-padding: month 3, day 5, hour 14, minute 7 and second
        ' 9 give "351479".
        Dim DefaultName As String =
            CStr(Now.Month) & CStr(Now.Day) & CStr(Now.Hour) & CStr(Now.Minute) & CStr(Now.Second)
        Dim sPlayListName As String = InputBox(msg, title, DefaultName)

        Dim strGrp As String

        If sPlayListName = "" Then Exit Sub
        ' The typed name is passed through CleanString4Paths before it is used as the playlist
        ' file name.
        sPlayListName = CleanString4Paths(sPlayListName)


        strGrp = ""
        Using diaOG As New diaSelectDisplay

            diaOG.ShowDialog(Me)
            strGrp = diaOG.lstbx_Displays.Text.Trim.ToUpper
            diaOG.Close()
            diaOG.Dispose()
        End Using
        If strGrp = "" Then Exit Sub

        Using form As New frmPlayListEdit
            ' The ".plV" suffix, the chosen display group and the VideoPlaylist type tell the
            ' editor which kind of list it is building and which button it belongs to.
            form.Initialize(sPlayListName & ".plV", strGrp, clsMediaButton.SRCTypes.VideoPlaylist, iSelectedButtonTagNumber)
            form.ShowDialog(Me)
            form.Close()
            form.Dispose()
        End Using

    End Sub

    ''' <summary>
    ''' The audio counterpart of the playlist creator. It asks for no display and always targets the
    ''' fixed "AUDIO" group with a ".plA" file.
    ''' </summary>
    Private Sub tsCreateAudioPlaylist_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsCreateAudioPlaylist.Click
        bMouseDown = False
        If iSelectedButtonTagNumber = -1 Then Exit Sub
        If Me Is Nothing Then Exit Sub
        If Me.IsDisposed Then Exit Sub
        Dim msg As String = "Name of PlayList"
        Dim title As String = "Create PlayList"
        ' Joining the integer parts with & gives the same digits as the CStr version in the video
        ' playlist handler.
        Dim DefaultName As String = Now.Month & Now.Day & Now.Hour & Now.Minute & Now.Second
        Dim sPlayListName As String = InputBox(msg, title, DefaultName)

        If sPlayListName = "" Then Exit Sub
        sPlayListName = CleanString4Paths(sPlayListName)
        Using form As New frmPlayListEdit
            form.Initialize(sPlayListName & ".plA", "AUDIO", clsMediaButton.SRCTypes.AudioPlaylist, iSelectedButtonTagNumber)
            form.ShowDialog(Me)
            form.Close()
            form.Dispose()
        End Using


    End Sub


#End Region

End Class
