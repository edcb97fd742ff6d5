' Loads the global program settings into the settings dialog's controls, lets the user edit them,
' and writes them back to the shared global objects before saving program and remote-server
' settings to disk. The load handler reads glob_ProgramSettings, glob_OutputSettings and
' glob_RemoteServersCollection. The save handler writes glob_ProgramSettings and
' glob_AdminFeaturesLocked, then calls SaveGlobProgramSettings and SaveGlobRemoteServerSettings.
' Adding or removing a remote server edits glob_RemoteServersCollection in memory straight away,
' and this form writes it to disk only when Save runs. After a successful save the form closes and
' sets two flags on frmUI.
Imports System.IO

Public Class frmSysSettings
    
    ''' <summary>
    ''' Copies the current global settings into the controls and writes nothing back, so closing
    ''' without Save discards edits to these fields.
    ''' </summary>
    Private Sub frmSysSettings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        txtClipDir.Text = IxmeVik.glob_ProgramSettings.ClipDirectory
        chk_LoadLastBtnPge.Checked = IxmeVik.glob_ProgramSettings.AutoLoadLastUsedBtnPage
        ' The backup-server option is hidden and forced on; Save also stores True for it.
        chk_BackupServerExists.Visible = False
        chk_BackupServerExists.Checked = True

        ' frmUISize is shown as trimmed text, and Save writes the trimmed combo text back.
        cboxUISizes.Text = IxmeVik.glob_ProgramSettings.frmUISize.ToString.Trim

        chk_ReqCNTRL4HKeys.Checked = IxmeVik.glob_ProgramSettings.HotkeysRequireCNTRL
        ' The hotkey legend depends on the model. MINI and CG list only F2 to F6, while every
        ' other model adds F1 first.
        If glob_ProgramSettings.LaunchPadVersion = IxmeVik.clsProgramSettings.LaunchPad_Models.MINI Or glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.CG Then
            lblDefHKeys.Text = "F2 = Stop All Background Layer Clips" & vbNewLine
            lblDefHKeys.Text &= "F3 = Stop All Background Bug Templates" & vbNewLine
            lblDefHKeys.Text &= "F4 = Stop All Foreground Bug Templates" & vbNewLine
            lblDefHKeys.Text &= "F5 = Stop All Foreground Layer Clips" & vbNewLine
            lblDefHKeys.Text &= "F6 = Stop Audio Clip" & vbNewLine
        Else
            lblDefHKeys.Text = "F1 = Show/Hide All Live Layers" & vbNewLine
            lblDefHKeys.Text &= "F2 = Stop All Background Layer Clips" & vbNewLine
            lblDefHKeys.Text &= "F3 = Stop All Background Bug Templates" & vbNewLine
            lblDefHKeys.Text &= "F4 = Stop All Foreground Bug Templates" & vbNewLine
            lblDefHKeys.Text &= "F5 = Stop All Foreground Layer Clips" & vbNewLine
            lblDefHKeys.Text &= "F6 = Stop Audio Clip" & vbNewLine

            ' The F9 to F12 switcher lines appear only when a card is installed and at least one
            ' device is in inline mode; And evaluates both checks.
            If glob_OutputSettings.IsCardInstalled And glob_OutputSettings.AreAnyDevicesIn_InLineMode Then
                lblDefHKeys.Text &= "F9 = Switcher Input 1" & vbNewLine
                lblDefHKeys.Text &= "F10 = Switcher Input 2" & vbNewLine
                lblDefHKeys.Text &= "F11 = Switcher Input 3" & vbNewLine
                lblDefHKeys.Text &= "F12 = Switcher Input 4" & vbNewLine
            End If
        End If

        ' Shown upper-cased to match the form Save stores, e.g. a stored "tcp:3001" is shown as
        ' "TCP:3001".
        txtRemotePort.Text = IxmeVik.glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper

        ' The stored password is decrypted with the same key Save uses to encrypt it. If
        ' decryption throws or gives an empty string, the box is left empty, and a later Save with
        ' that empty box clears the password and unlocks admin features.
        If glob_ProgramSettings.AdminPassword.Trim <> "" Then
            Dim _Encrypt As New clsEncrypt("launchpad")
            Dim _szDecodedAdminPassword As String = ""
            Dim bDecryptFail As Boolean = False
            Try
                _szDecodedAdminPassword = _Encrypt.DecryptData(glob_ProgramSettings.AdminPassword.Trim)
            Catch ex As Exception
                bDecryptFail = True
            End Try

            If Not bDecryptFail And _szDecodedAdminPassword.Trim <> "" Then
                ' Masking is turned on only when a decrypted password is actually shown.
                txtAdminPassword.PasswordChar = "*"
                txtAdminPassword.UseSystemPasswordChar = True
                txtAdminPassword.Text = _szDecodedAdminPassword
            Else
                txtAdminPassword.Text = ""
            End If

        End If

        ' The chosen style's button gets a LightYellow border and the other gets Black, the same
        ' rule rbtn_Style_Default_CheckedChanged applies.
        If glob_ProgramSettings.MediaBTN_DefaultStyle Then
            rbtn_Style_Default.Checked = True
            rbtn_Style_Default.FlatAppearance.BorderColor = Color.LightYellow
            rbtn_Style_Alt.Checked = False
            rbtn_Style_Alt.FlatAppearance.BorderColor = Color.Black
        Else
            rbtn_Style_Alt.Checked = True
            rbtn_Style_Alt.FlatAppearance.BorderColor = Color.LightYellow
            rbtn_Style_Default.Checked = False
            rbtn_Style_Default.FlatAppearance.BorderColor = Color.Black
        End If

        chk_BGBugResize.Checked = glob_ProgramSettings.BGBug_ResizeToBGVideo

        ' Fills the server list from glob_RemoteServersCollection.
        LoadRemoteServers()

        Me.Text = "LaunchPad Version " & Application.ProductVersion

    End Sub

    ''' <summary>
    ''' Copies control values into glob_ProgramSettings in order, then validates the remote port
    ''' before the password, style and disk-save steps.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        glob_ProgramSettings.BackupServerExists = True
        glob_ProgramSettings.AutoLoadLastUsedBtnPage = True
        glob_ProgramSettings.HotkeysRequireCNTRL = chk_ReqCNTRL4HKeys.Checked
        glob_ProgramSettings.LastUsedBtnPage = ""
        glob_ProgramSettings.ClipDirectory = txtClipDir.Text

        ' An empty size box leaves the stored size unchanged.
        If cboxUISizes.Text <> "" Then glob_ProgramSettings.frmUISize = cboxUISizes.Text.Trim

        ' Port rules: empty text or NONE in any case stores TCP:1001. Any text containing "TCP:"
        ' is stored trimmed and upper-cased, e.g. " tcp:3001 " becomes "TCP:3001". Anything else
        ' shows a format error, stores TCP:1001 and exits without saving to disk or closing, and
        ' the values assigned above stay changed in memory.
        If txtRemotePort.Text.Trim = "" Then txtRemotePort.Text = "NONE"

        If txtRemotePort.Text.Trim.ToUpper() = "NONE" Then
            glob_ProgramSettings.RemoteTCPPort = "TCP:1001"
        ElseIf txtRemotePort.Text.Trim.ToUpper.Contains("TCP:") Then
            glob_ProgramSettings.RemoteTCPPort = txtRemotePort.Text.Trim.ToUpper()
        Else
            Using dMsg As New diaMsgBox("Value not properly formatted. Should be  'TCP:3001' ", "Format Error", True, False, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                dMsg.ShowDialog(Me)
                dMsg.Close()
            End Using

            glob_ProgramSettings.RemoteTCPPort = "TCP:1001"
            Exit Sub
        End If

        ' A non-empty box is encrypted and stored, and if encryption throws, the previously stored
        ' value is kept. An empty box clears the stored password and sets glob_AdminFeaturesLocked
        ' to False.
        If txtAdminPassword.Text.Trim <> "" Then
            Dim _Encrypt As New clsEncrypt("launchpad")
            Dim _szEncodedAdminPassword As String = ""
            Dim bEncryptFail As Boolean = False
            Try
                _szEncodedAdminPassword = _Encrypt.EncryptData(txtAdminPassword.Text.Trim)
            Catch ex As Exception
                bEncryptFail = True
            End Try

            If Not bEncryptFail Then glob_ProgramSettings.AdminPassword = _szEncodedAdminPassword

        Else
            glob_AdminFeaturesLocked = False
            glob_ProgramSettings.AdminPassword = ""
        End If

        glob_ProgramSettings.MediaBTN_DefaultStyle = rbtn_Style_Default.Checked

        glob_ProgramSettings.BGBug_ResizeToBGVideo = chk_BGBugResize.Checked

        'Save settings to disk
        SaveGlobProgramSettings()
        ' Remote servers added or removed in this dialog are written here along with the program
        ' settings.
        SaveGlobRemoteServerSettings()

        Using dMsg As New diaMsgBox("Settings have been saved. Please restart LaunchPad to apply changes", "Restart Required", True, False, False, True, False, 1, diaMsgBox.FontSize.Font_16)
            dMsg.ShowDialog(Me)
            dMsg.Close()
        End Using

        ' The dialog closes before the two frmUI flags are set to True.
        Me.Close()

        frmUI.bConfirmFormClose = True
        frmUI.bRestartNeeded = True

    End Sub

    Private Sub txtPOPEvent_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If Char.IsLetter(e.KeyChar) Or Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        End If
    End Sub


    ''' <summary>
    ''' Closes without copying control values back, but server additions and removals already
    ''' applied to glob_RemoteServersCollection stay in memory.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub btnClrCOM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClrCOM.Click
        ' Save turns NONE into the TCP:1001 value.
        txtRemotePort.Text = "NONE"
    End Sub


    ''' <summary>
    ''' Lets the user pick a clip folder and adds a trailing backslash. It accepts the folder
    ''' directly if the root marker file is there. Otherwise it asks, and on Yes creates that empty
    ''' marker file and accepts the folder. Only the text box changes here; Save copies it to
    ''' ClipDirectory.
    ''' </summary>
    Private Sub btnOpenPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenPrevious.Click


        If Not (Me Is Nothing Or Me.IsDisposed = True) Then

            Dim _dlgResult As Windows.Forms.DialogResult = FolderBrowserDialog1.ShowDialog(Me)

            If _dlgResult = Windows.Forms.DialogResult.OK Or _
                                                  _dlgResult = Windows.Forms.DialogResult.Yes Then

                Dim _szTmpstr As String = FolderBrowserDialog1.SelectedPath.Trim
                FolderBrowserDialog1.Dispose()

                If Not String.IsNullOrEmpty(_szTmpstr) Then


                    ' The backslash lets the marker file name be joined onto the path, e.g.
                    ' "D:\Media" becomes "D:\Media\", which gives the full path that GetFiles
                    ' entries are compared against.
                    If _szTmpstr.Substring((_szTmpstr.Length - 1), 1) <> "\" Then
                        _szTmpstr &= "\"
                    End If

                    Dim _strFiles() As String = Nothing
                    Dim _bLaunchPadManifestFound As Boolean

                    Try
                        ' If listing fails, e.g. the folder is missing or access is denied, the
                        ' array stays Nothing and the text box is left unchanged.
                        _strFiles = Directory.GetFiles(_szTmpstr)

                    Catch ex As Exception
                        _strFiles = Nothing
                    End Try

                    If Not _strFiles Is Nothing Then
                        _bLaunchPadManifestFound = False
                        For x As Integer = 0 To _strFiles.Length - 1
                            ' The comparison is an exact, case-sensitive string match on the full
                            ' path.
                            If _strFiles(x).Trim = _szTmpstr & "_LaunchpadRoot.sys" Then _bLaunchPadManifestFound = True
                        Next

                        If _bLaunchPadManifestFound Then
                            'Confirmed Launchpad directory has manifest file
                            Me.txtClipDir.Text = _szTmpstr

                        Else
                            ' Only a Yes answer accepts a folder without the marker file.
                            Dim _Result As MsgBoxResult = MsgBox("It appears this folder is not a properly formatted Launchpad Media Folder." & vbNewLine & _
                                                                 "Do you still want to use it?", vbYesNo, "Confirm Folder Error")

                            'The folder selected was probably not the correct folder
                            'Create the manifest file in it
                            If _Result = MsgBoxResult.Ok Or _Result = MsgBoxResult.Yes Then
                                Try

                                    ' The stream that File.Create returns is closed at once so no
                                    ' handle stays open. A failure is ignored, so the folder is
                                    ' still accepted without the marker.
                                    File.Create(_szTmpstr & "_LaunchpadRoot.sys").Close()

                                Catch ex As Exception

                                End Try

                                Me.txtClipDir.Text = _szTmpstr

                            End If

                        End If
                    Else
                        'Something went wrong 
                        'Maybe the directory doesn't exist
                    End If


                End If
            End If

        End If

    End Sub


    ''' <summary>
    ''' Lists each server as "name : ip". Null entries and entries missing either value are skipped.
    ''' When the collection is Nothing or empty, the list is not cleared here, so the add and remove
    ''' handlers clear it first.
    ''' </summary>
    Private Sub LoadRemoteServers()

        If Not glob_RemoteServersCollection Is Nothing AndAlso _
        Not glob_RemoteServersCollection.Servers Is Nothing AndAlso _
        glob_RemoteServersCollection.Servers.Length > 0 Then

            lstRemoteServers.Items.Clear()

            For i As Integer = 0 To glob_RemoteServersCollection.Servers.Length - 1
                If Not glob_RemoteServersCollection.Servers(i) Is Nothing AndAlso _
                 (glob_RemoteServersCollection.Servers(i).ServerIPAddress <> "" And _
                 glob_RemoteServersCollection.Servers(i).ServerName <> "") Then
                    Try

                        lstRemoteServers.Items.Add(glob_RemoteServersCollection.Servers(i).ServerName & " : " & _
                                                   glob_RemoteServersCollection.Servers(i).ServerIPAddress)


                    Catch ex As Exception

                    End Try
                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Both the description and the IP must be non-empty after trimming. If the collection is
    ''' Nothing or has no servers, a new collection with a single entry replaces it. Otherwise the
    ''' new entry is appended unless it duplicates an existing one.
    ''' </summary>
    Private Sub btnAddNewSvr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddNewSvr.Click

        If txtNewSvrDesc.Text.Trim <> "" And txtNewSvrIP.Text.Trim <> "" Then

            If Not glob_RemoteServersCollection Is Nothing AndAlso _
               Not glob_RemoteServersCollection.Servers Is Nothing AndAlso _
               glob_RemoteServersCollection.Servers.Length > 0 Then

                For Each _svr As clsRemoteServerCollection.clsRemoteServer In glob_RemoteServersCollection.Servers
                    ' A duplicate is any stored entry whose IP or name exactly equals the trimmed
                    ' input, case-sensitive; one match stops the add.
                    If _svr.ServerIPAddress = txtNewSvrIP.Text.Trim Or _
                       _svr.ServerName = txtNewSvrDesc.Text.Trim Then
                        Using dmsg As New diaMsgBox("A remote server exists that uses these values", "Server Exists", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                            dmsg.ShowDialog(Me)
                            dmsg.Close()
                        End Using
                        Exit Sub
                    End If
                Next


                ' Grows the array by one slot, e.g. with 3 servers ReDim Preserve to upper bound 3
                ' gives 4 slots, and the new server goes in at index 3.
                ReDim Preserve glob_RemoteServersCollection.Servers(glob_RemoteServersCollection.Servers.Length)

                glob_RemoteServersCollection.Servers(glob_RemoteServersCollection.Servers.Length - 1) = New clsRemoteServerCollection.clsRemoteServer
                glob_RemoteServersCollection.Servers(glob_RemoteServersCollection.Servers.Length - 1).ServerIPAddress = txtNewSvrIP.Text.Trim
                glob_RemoteServersCollection.Servers(glob_RemoteServersCollection.Servers.Length - 1).ServerName = txtNewSvrDesc.Text.Trim
                lstRemoteServers.Items.Clear()
                LoadRemoteServers()

            Else
                glob_RemoteServersCollection = New clsRemoteServerCollection

                ReDim glob_RemoteServersCollection.Servers(0)
                glob_RemoteServersCollection.Servers(0) = New clsRemoteServerCollection.clsRemoteServer
                glob_RemoteServersCollection.Servers(0).ServerIPAddress = txtNewSvrIP.Text.Trim
                glob_RemoteServersCollection.Servers(0).ServerName = txtNewSvrDesc.Text.Trim
                lstRemoteServers.Items.Clear()
                LoadRemoteServers()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Removes using the IP of the array entry at the list's selected index. With a single listed
    ''' item the whole array is set to Nothing instead.
    ''' </summary>
    Private Sub btnRemoveServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveServer.Click

        If lstRemoteServers.SelectedIndex >= 0 Then
            ' The array is rebuilt without every entry whose IP matches the selected one, ignoring
            ' case. Kept entries have their names and IPs trimmed.
            If lstRemoteServers.Items.Count > 1 And glob_RemoteServersCollection.Servers.Length >= 2 Then

                Dim _tmpServCol() As clsRemoteServerCollection.clsRemoteServer = Nothing
                Dim _szDeleteServerIP As String = glob_RemoteServersCollection.Servers(lstRemoteServers.SelectedIndex).ServerIPAddress
                Dim _tmpServerStruct As New clsRemoteServerCollection.clsRemoteServer


                For Each _tmpServerStruct In glob_RemoteServersCollection.Servers

                    If Not _tmpServerStruct Is Nothing Then
                        If _tmpServerStruct.ServerIPAddress.Trim.ToLower <> _szDeleteServerIP.Trim.ToLower Then

                            If _tmpServCol Is Nothing Then
                                ReDim _tmpServCol(0)
                                _tmpServCol(0) = New clsRemoteServerCollection.clsRemoteServer
                                _tmpServCol(0).ServerIPAddress = _tmpServerStruct.ServerIPAddress.Trim
                                _tmpServCol(0).ServerName = _tmpServerStruct.ServerName.Trim

                            Else

                                ' Adds one slot for each kept entry, so the rebuilt array keeps
                                ' the original order.
                                ReDim Preserve _tmpServCol(_tmpServCol.Length)
                                _tmpServCol(_tmpServCol.Length - 1) = New clsRemoteServerCollection.clsRemoteServer
                                _tmpServCol(_tmpServCol.Length - 1).ServerIPAddress = _tmpServerStruct.ServerIPAddress.Trim
                                _tmpServCol(_tmpServCol.Length - 1).ServerName = _tmpServerStruct.ServerName.Trim

                            End If

                        End If
                    End If

                Next

                ' If every entry shares the selected IP, the rebuilt array stays Nothing and the
                ' stored servers are left as they were.
                If Not _tmpServCol Is Nothing AndAlso _tmpServCol.Length > 0 Then

                    glob_RemoteServersCollection.Servers = _tmpServCol
                    lstRemoteServers.Items.Clear()
                    LoadRemoteServers()

                End If

            ElseIf lstRemoteServers.Items.Count = 1 Then
                ' A Nothing array is accepted by LoadRemoteServers, and by the add handler, which
                ' then creates a fresh collection.
                glob_RemoteServersCollection.Servers = Nothing
                lstRemoteServers.Items.Clear()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens the media button options dialog. iSelectedBtn is set to -255 and SelectedType to Video
    ''' before MatchToButton is called, and Using disposes the dialog when it finishes.
    ''' </summary>
    Private Sub btnSetDefaultMediaProps_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetDefaultMediaProps.Click
        If Not (Me Is Nothing Or Me.IsDisposed) Then

            Using _dMBO As New diaMediaBtnOptions

                _dMBO.iSelectedBtn = -255
                _dMBO.SelectedType = ucMediaBtn.SRCTypes.Video

                _dMBO.MatchToButton()

                _dMBO.ShowDialog(Me)

                _dMBO.Close()
                _dMBO.Dispose()
            End Using

        End If
    End Sub


    ''' <summary>
    ''' Handles CheckedChanged for both style buttons and reads only rbtn_Style_Default. Whichever
    ''' button raised the event, the checked style's border ends up LightYellow and the other's
    ''' Black.
    ''' </summary>
    Private Sub rbtn_Style_Default_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtn_Style_Default.CheckedChanged, rbtn_Style_Alt.CheckedChanged
        If rbtn_Style_Default.Checked Then
            rbtn_Style_Default.FlatAppearance.BorderColor = Color.LightYellow
            rbtn_Style_Alt.FlatAppearance.BorderColor = Color.Black
        Else
            rbtn_Style_Default.FlatAppearance.BorderColor = Color.Black
            rbtn_Style_Alt.FlatAppearance.BorderColor = Color.LightYellow
        End If

    End Sub

   
End Class
