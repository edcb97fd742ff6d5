' Shows and edits the global program settings and the remote-server list in a dialog form. Load
' copies values from glob_ProgramSettings and glob_RemoteServersCollection into the controls. The
' add and remove buttons change glob_RemoteServersCollection in memory at once and redraw the list
' through LoadRemoteServers. btnSave_Click copies the controls back, stores the admin password
' through clsEncrypt with the same key string used on load, and writes both settings sets with
' SaveGlobProgramSettings and SaveGlobRemoteServerSettings. Closing through Button1 skips those
' writes, but server-list edits already made to the global collection stay in memory.
Imports System.IO

Public Class frmSysSettings

    Private Sub frmSysSettings_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        txtClipDir.Text = glob_ProgramSettings.ClipDirectory
        chk_LoadLastBtnPge.Checked = glob_ProgramSettings.AutoLoadLastUsedBtnPage
        chk_BackupServerExists.Checked = glob_ProgramSettings.BackupServerExists
        ' The size value is shown as its trimmed string, so the combo box text matches the form
        ' that btnSave_Click writes back.
        cboxUISizes.Text = glob_ProgramSettings.frmUISize.ToString.Trim

        chk_ReqCNTRL4HKeys.Checked = glob_ProgramSettings.HotkeysRequireCNTRL

        ' Mini mode lists only F2 to F6. Full mode adds F1, and adds F9 to F12 only when switcher
        ' mode is supported. Each entry ends with CR LF so the label shows one key per line.
        If glob_ProgramSettings.MiniMode Then
            lblDefHKeys.Text = "F2 = Stop All Background Layer Clips" & Chr(13) & Chr(10)
            lblDefHKeys.Text = lblDefHKeys.Text & "F3 = Stop All Background Bug Templates" & Chr(13) & Chr(10)
            lblDefHKeys.Text = lblDefHKeys.Text & "F4 = Stop All Foreground Bug Templates" & Chr(13) & Chr(10)
            lblDefHKeys.Text = lblDefHKeys.Text & "F5 = Stop All Foreground Layer Clips" & Chr(13) & Chr(10)
            lblDefHKeys.Text = lblDefHKeys.Text & "F6 = Stop Audio Clip" & Chr(13) & Chr(10)
        Else
            lblDefHKeys.Text = "F1 = Show/Hide All Live Layers" & Chr(13) & Chr(10)
            lblDefHKeys.Text = lblDefHKeys.Text & "F2 = Stop All Background Layer Clips" & Chr(13) & Chr(10)
            lblDefHKeys.Text = lblDefHKeys.Text & "F3 = Stop All Background Bug Templates" & Chr(13) & Chr(10)
            lblDefHKeys.Text = lblDefHKeys.Text & "F4 = Stop All Foreground Bug Templates" & Chr(13) & Chr(10)
            lblDefHKeys.Text = lblDefHKeys.Text & "F5 = Stop All Foreground Layer Clips" & Chr(13) & Chr(10)
            lblDefHKeys.Text = lblDefHKeys.Text & "F6 = Stop Audio Clip" & Chr(13) & Chr(10)

            If glob_BlackmagicSetings.IsSwitcherModeSupported Then
                lblDefHKeys.Text = lblDefHKeys.Text & "F9 = Switcher Input 1" & Chr(13) & Chr(10)
                lblDefHKeys.Text = lblDefHKeys.Text & "F10 = Switcher Input 2" & Chr(13) & Chr(10)
                lblDefHKeys.Text = lblDefHKeys.Text & "F11 = Switcher Input 3" & Chr(13) & Chr(10)
                lblDefHKeys.Text = lblDefHKeys.Text & "F12 = Switcher Input 4" & Chr(13) & Chr(10)
            End If

        End If

        ' A TCP port wins over a COM port, and "NONE" or blank counts as unset. For example, a
        ' stored TCP value of "tcp:3001 " shows as "TCP:3001" even if a COM port is also stored.
        ' If both are unset, the box shows "NONE".
        If glob_ProgramSettings.RemoteTCPPort.ToString.Trim.ToUpper <> "NONE" And glob_ProgramSettings.RemoteTCPPort.ToString.Trim.ToUpper <> "" Then
            txtRemotePort.Text = glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper
        ElseIf glob_ProgramSettings.RemoteCOMPort.ToString.Trim.ToUpper <> "NONE" And glob_ProgramSettings.RemoteCOMPort.ToString.Trim.ToUpper <> "" Then
            txtRemotePort.Text = glob_ProgramSettings.RemoteCOMPort.Trim.ToUpper
        Else
            txtRemotePort.Text = "NONE"
        End If

        'Attempt to decrypt password data
        If glob_ProgramSettings.AdminPassword.Trim = "" Then
            'do nothing
        Else

            ' The key string matches the one btnSave_Click passes to clsEncrypt, so the value that
            ' save encrypts is the one decrypted here.
            Dim de As clsEncrypt = New clsEncrypt("launchpad")
            Dim sDecryptedData As String = ""

            ' Any exception from DecryptData is caught and only recorded, so a damaged stored
            ' password never stops the form from loading.
            Dim PassDecryptError As Boolean = False
            Try
                sDecryptedData = de.DecryptData(glob_ProgramSettings.AdminPassword.Trim)
            Catch ex As Exception
                PassDecryptError = True
            End Try

            ' On an error or an empty result, the box stays blank. Saving with a blank box then
            ' clears the stored password and unlocks admin features in btnSave_Click.
            If PassDecryptError = False And sDecryptedData.Trim <> "" Then
                txtAdminPassword.PasswordChar = "*"c
                txtAdminPassword.UseSystemPasswordChar = True
                txtAdminPassword.Text = sDecryptedData
            Else
                'Set up data as blank in case of decrypt error
                txtAdminPassword.Text = ""
            End If


        End If

        ' The radio buttons get the same LightYellow/Black border pairing that
        ' rbtn_Style_Default_CheckedChanged applies, so the checked style is highlighted from the
        ' start.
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

        LoadRemoteServers()

        ' The window title is built from the running application's product version.
        MyBase.Text = "LaunchPad Version " & Application.ProductVersion

    End Sub

    ''' <summary>
    ''' Copies every control back into glob_ProgramSettings, checks the remote port text, encrypts
    ''' the password, then saves and closes. A badly formatted port aborts before anything is
    ''' written to disk.
    ''' </summary>
    Private Sub btnSave_Click(sender As System.Object, e As System.EventArgs) Handles btnSave.Click
        'Verfiy data integrity
        Dim bDataError As Boolean = False

        glob_ProgramSettings.BackupServerExists = chk_BackupServerExists.Checked
        glob_ProgramSettings.AutoLoadLastUsedBtnPage = chk_LoadLastBtnPge.Checked

        glob_ProgramSettings.HotkeysRequireCNTRL = chk_ReqCNTRL4HKeys.Checked

        ' The last-used button page is reset to an empty string on every save.
        glob_ProgramSettings.LastUsedBtnPage = ""
        glob_ProgramSettings.ClipDirectory = txtClipDir.Text


        ' A blank combo box keeps the current UI size instead of overwriting it.
        If cboxUISizes.Text <> "" Then
            glob_ProgramSettings.frmUISize = cboxUISizes.Text.Trim
        End If

        ' A blank port is treated as "NONE", and the box is updated to show that.
        If txtRemotePort.Text.Trim = "" Then txtRemotePort.Text = "NONE"

        ' The port kind is picked by whether "COM:" or "TCP:" appears anywhere in the upper-cased
        ' text. For example, "com:1" is stored as RemoteCOMPort "COM:1" and sets RemoteTCPPort to
        ' "NONE". Only one of the two ports is ever left set.
        If txtRemotePort.Text.Trim.ToUpper = "NONE" Then
            glob_ProgramSettings.RemoteTCPPort = "NONE"
            glob_ProgramSettings.RemoteCOMPort = "NONE"
        ElseIf txtRemotePort.Text.Trim.ToUpper.Contains("COM:") Then 'COM Port Supplied
            glob_ProgramSettings.RemoteCOMPort = txtRemotePort.Text.Trim.ToUpper
            glob_ProgramSettings.RemoteTCPPort = "NONE"
        ElseIf txtRemotePort.Text.Trim.ToUpper.Contains("TCP:") Then
            glob_ProgramSettings.RemoteTCPPort = txtRemotePort.Text.Trim.ToUpper
            glob_ProgramSettings.RemoteCOMPort = "NONE"
        Else
            ' On a format error the user is told the expected forms, RemoteTCPPort is set to
            ' "NONE" and the method exits. The checkbox values assigned above are then changed in
            ' memory only, since neither save routine runs.
            Using xMsg As New diaMsgBox("Value not properly formatted. Should be:" & vbNewLine & _
                                        "COM:1 or" & vbNewLine & _
                                        "TCP:3001", "Format Error", True, False, False, True, False, 1.0)
                xMsg.ShowDialog(Me)
                xMsg.Close()
                xMsg.Dispose()
            End Using
            glob_ProgramSettings.RemoteTCPPort = "NONE"
            Exit Sub
        End If

        'Save Password data - Encrypt Password
        If txtAdminPassword.Text.Trim = "" Then
            ' An empty password turns off the admin lock for this session and stores an empty
            ' string.
            glob_AdminFeaturesLocked = False
            glob_ProgramSettings.AdminPassword = ""
        Else

            Dim ce As clsEncrypt = New clsEncrypt("launchpad")
            Dim sEncryptedPassword As String = ""

            Dim PassEncryptError As Boolean = False
            Try
                sEncryptedPassword = ce.EncryptData(txtAdminPassword.Text.Trim)
            Catch ex As Exception
                PassEncryptError = True
            End Try

            ' If encryption throws, AdminPassword keeps its previous value rather than being
            ' cleared.
            If PassEncryptError = False Then
                glob_ProgramSettings.AdminPassword = sEncryptedPassword
            End If

        End If

        glob_ProgramSettings.MediaBTN_DefaultStyle = rbtn_Style_Default.Checked

        glob_ProgramSettings.BGBug_ResizeToBGVideo = chk_BGBugResize.Checked

        ' Program settings are written before the remote server list. Both run only after the port
        ' check above has passed.
        SaveGlobProgramSettings()

        SaveGlobRemoteServerSettings()

        'Let the user know they need to restart LaunchPad to see the change:
        Using xMsg As New diaMsgBox("Settings have been saved. Please restart LaunchPad to apply changes", "Restart Required", True, False, False, True, False, 1.0)
            xMsg.ShowDialog(Me)
            xMsg.Close()
            xMsg.Dispose()
        End Using

        ' The restart and confirm flags on frmUI are set after this form closes.
        Me.Close()
        frmUI.bConfirmFormClose = True
        frmUI.bRestartNeeded = True

    End Sub
    ''' <summary>
    ''' Leaves Handled False for letters and digits and does not change it for any other key.
    ''' </summary>
    Private Sub txtPOPEvent_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        'Return only alphanumeric chars
        If Char.IsLetter(e.KeyChar) Or Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        End If

    End Sub
    ''' <summary>
    ''' Closes without calling either save routine.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
    Private Sub btnClrCOM_Click(sender As System.Object, e As System.EventArgs) Handles btnClrCOM.Click
        ' "NONE" here makes btnSave_Click set both the TCP and COM ports to "NONE".
        txtRemotePort.Text = "NONE"

    End Sub
    ''' <summary>
    ''' Lets the user pick a media folder. The folder is accepted directly if it holds the marker
    ''' file "_LaunchpadRoot.sys". Otherwise the user is asked, and on Yes the marker file is
    ''' created.
    ''' </summary>
    Private Sub btnOpenPrevious_Click(sender As System.Object, e As System.EventArgs) Handles btnOpenPrevious.Click

        If Me Is Nothing = True Or Me.IsDisposed = True Then Exit Sub

        Dim dr As DialogResult = FolderBrowserDialog1.ShowDialog(Me)
        If dr = Windows.Forms.DialogResult.OK Or dr = Windows.Forms.DialogResult.Yes Then
            Dim sDirectoryPath As String = FolderBrowserDialog1.SelectedPath.Trim
            ' The dialog is disposed right after its path is read, so no later code here touches
            ' it.
            FolderBrowserDialog1.Dispose()

            'If directory does not end with a "\" character, add one
            If sDirectoryPath.Substring(sDirectoryPath.Length - 1, 1) <> "\" Then
                sDirectoryPath = sDirectoryPath & "\"
            End If

            Dim sClipFiles() As String = Directory.GetFiles(sDirectoryPath)
            Dim bDataFileExists As Boolean = False
            For Each clipFile As String In sClipFiles
                ' This is an exact, case-sensitive string match against the full path of each file
                ' directly in the folder. Subfolders are not searched.
                If clipFile.Trim = sDirectoryPath & "_LaunchpadRoot.sys" Then bDataFileExists = True
            Next

            If bDataFileExists = True Then
                txtClipDir.Text = sDirectoryPath
            Else
                Dim xMsgResult As MsgBoxResult = MsgBox("It appears this folder is not a properly formatted Launchpad Media Folder." & vbNewLine & _
                                                        "Do you still want to use it?", MsgBoxStyle.YesNo, "Confirm Folder Error")
                ' The marker file is created empty and its stream closed at once, so the folder is
                ' recognised on the next pick without holding the file open.
                If xMsgResult = MsgBoxResult.Ok Or _
                    xMsgResult = MsgBoxResult.Yes Then
                    'Create that file in this folder and assign this as the Media Folder
                    IO.File.Create(sDirectoryPath & "_LaunchpadRoot.sys").Close()
                    txtClipDir.Text = sDirectoryPath
                End If

            End If

        End If


    End Sub

    ''' <summary>
    ''' Fills lstRemoteServers with "Name : IP" for each server that has both a name and an IP. Null
    ''' entries and entries missing either value are skipped. The list is cleared only when the
    ''' array has entries, so the callers clear it first.
    ''' </summary>
    Private Sub LoadRemoteServers()

        If glob_RemoteServersCollection Is Nothing = False AndAlso _
            glob_RemoteServersCollection.Servers Is Nothing = False Then

            If glob_RemoteServersCollection.Servers.Length > 0 Then
                lstRemoteServers.Items.Clear()

                For sArrayIndex As Integer = 0 To glob_RemoteServersCollection.Servers.Length - 1
                    If glob_RemoteServersCollection.Servers(sArrayIndex) Is Nothing = False Then
                        'Make sure data isn't null
                        If glob_RemoteServersCollection.Servers(sArrayIndex).ServerIPAddress <> "" And glob_RemoteServersCollection.Servers(sArrayIndex).ServerName <> "" Then
                            lstRemoteServers.Items.Add(glob_RemoteServersCollection.Servers(sArrayIndex).ServerName & " : " & glob_RemoteServersCollection.Servers(sArrayIndex).ServerIPAddress)
                        End If

                    End If
                Next
            End If

        End If

    End Sub
    ''' <summary>
    ''' Adds a server only when both the description and the IP are filled in. A match on either the
    ''' IP or the name with an existing entry, compared exactly, shows a message and adds nothing.
    ''' </summary>
    Private Sub btnAddNewSvr_Click(sender As System.Object, e As System.EventArgs) Handles btnAddNewSvr.Click

        If txtNewSvrDesc.Text.Trim <> "" And txtNewSvrIP.Text.Trim <> "" Then
            If glob_RemoteServersCollection Is Nothing = False AndAlso _
                glob_RemoteServersCollection.Servers Is Nothing = False Then

                If glob_RemoteServersCollection.Servers.Length > 0 Then
                    'see if the server / ip exists. If it does, throw error and do NOT add it
                    For Each xRemoteServer As clsRemoteServerCollection.clsRemoteServer In glob_RemoteServersCollection.Servers
                        ' A server is rejected if its IP or its name alone matches an existing
                        ' entry. For example, a new name with an existing IP is still turned away.
                        If xRemoteServer.ServerIPAddress = txtNewSvrIP.Text.Trim Or xRemoteServer.ServerName = txtNewSvrDesc.Text.Trim Then
                            'remote server exists already
                            Using xMsg As New diaMsgBox("A remote server exists that uses these values", "Server Exists", True, True, False, True, False, 1.0)
                                xMsg.ShowDialog(Me)
                                xMsg.Close()
                                xMsg.Dispose()
                            End Using
                            Exit Sub

                        End If
                    Next

                    'If we got to this point, the remote server doesn't exist in our settings file, so add it
                    ReDim Preserve glob_RemoteServersCollection.Servers(glob_RemoteServersCollection.Servers.Length)
                    ' ReDim Preserve above grew the array by one slot, so Length - 1 is the new
                    ' empty slot. For example, 3 servers become indices 0 to 3, and the new server
                    ' goes in slot 3.
                    glob_RemoteServersCollection.Servers(glob_RemoteServersCollection.Servers.Length - 1) = New clsRemoteServerCollection.clsRemoteServer
                    glob_RemoteServersCollection.Servers(glob_RemoteServersCollection.Servers.Length - 1).ServerIPAddress = txtNewSvrIP.Text.Trim
                    glob_RemoteServersCollection.Servers(glob_RemoteServersCollection.Servers.Length - 1).ServerName = txtNewSvrDesc.Text.Trim

                    lstRemoteServers.Items.Clear()
                    LoadRemoteServers()

                Else
                    'glob collection exists, but no servers are listed. Shouldn't happen, but add this one too
                    glob_RemoteServersCollection = New clsRemoteServerCollection
                    ' A one-element array is created with upper bound 0, and it holds just the new
                    ' server.
                    glob_RemoteServersCollection.Servers = New clsRemoteServerCollection.clsRemoteServer(0) {}

                    glob_RemoteServersCollection.Servers(0) = New clsRemoteServerCollection.clsRemoteServer
                    glob_RemoteServersCollection.Servers(0).ServerIPAddress = txtNewSvrIP.Text.Trim
                    glob_RemoteServersCollection.Servers(0).ServerName = txtNewSvrDesc.Text.Trim

                    lstRemoteServers.Items.Clear()
                    LoadRemoteServers()

                End If
            Else
                'No remote servers exists. Shouldn't happen (everyone will have at least 1 server), but...
                glob_RemoteServersCollection = New clsRemoteServerCollection
                ' A new collection is created here because the global one or its array was
                ' Nothing, so the added server becomes the only entry.
                glob_RemoteServersCollection.Servers = New clsRemoteServerCollection.clsRemoteServer(0) {}

                glob_RemoteServersCollection.Servers(0) = New clsRemoteServerCollection.clsRemoteServer
                glob_RemoteServersCollection.Servers(0).ServerIPAddress = txtNewSvrIP.Text.Trim
                glob_RemoteServersCollection.Servers(0).ServerName = txtNewSvrDesc.Text.Trim

                lstRemoteServers.Items.Clear()
                LoadRemoteServers()

            End If
        End If


    End Sub

    ''' <summary>
    ''' Removes the selected server by its IP. If it is the only list item, the whole array is set
    ''' to Nothing instead.
    ''' </summary>
    Private Sub btnRemoveServer_Click(sender As System.Object, e As System.EventArgs) Handles btnRemoveServer.Click

        'try and remove the selected server
        If lstRemoteServers.SelectedIndex >= 0 Then
            'Something is selected
            'Check to make sure it won't remove the last server:
            If lstRemoteServers.Items.Count > 1 And _
                glob_RemoteServersCollection.Servers.Length >= 2 Then
                'Removing an item (not removing last)
                Dim xRemoveIP As String = glob_RemoteServersCollection.Servers(lstRemoteServers.SelectedIndex).ServerIPAddress

                ' Stays Nothing until the first kept server, then grows by one slot for each
                ' server that is kept.
                Dim xTempArray() As clsRemoteServerCollection.clsRemoteServer = Nothing

                Dim xTempServer As New clsRemoteServerCollection.clsRemoteServer
                'Invert the selection process (remove anything EXCEPT the selected server)
                For Each xTempServer In glob_RemoteServersCollection.Servers
                    If xTempServer Is Nothing = False Then
                        ' The IP is compared trimmed and lower-cased, so every entry whose IP
                        ' matches the selected one this way is dropped, not just one. Kept entries
                        ' are copied as new objects with their name and IP trimmed.
                        If xTempServer.ServerIPAddress.Trim.ToLower <> xRemoveIP.Trim.ToLower Then
                            If xTempArray Is Nothing = True Then
                                ReDim xTempArray(0)
                                xTempArray(0) = New clsRemoteServerCollection.clsRemoteServer
                                xTempArray(0).ServerIPAddress = xTempServer.ServerIPAddress.Trim
                                xTempArray(0).ServerName = xTempServer.ServerName.Trim
                            Else
                                ReDim Preserve xTempArray(xTempArray.Length)
                                xTempArray(xTempArray.Length - 1) = New clsRemoteServerCollection.clsRemoteServer
                                xTempArray(xTempArray.Length - 1).ServerIPAddress = xTempServer.ServerIPAddress.Trim
                                xTempArray(xTempArray.Length - 1).ServerName = xTempServer.ServerName.Trim
                            End If

                        End If
                    End If
                Next

                ' The global array is replaced only if at least one server was kept.
                If xTempArray Is Nothing = False Then
                    If xTempArray.Length > 0 Then
                        glob_RemoteServersCollection.Servers = xTempArray
                        lstRemoteServers.Items.Clear()
                        LoadRemoteServers()
                    End If
                End If


            ElseIf lstRemoteServers.Items.Count = 1 Then
                'Just removing last server, so null the arrays and descriptions.
                glob_RemoteServersCollection.Servers = Nothing
                ' This branch runs only when exactly one item is listed.
                lstRemoteServers.Items.Clear()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Opens the media-button options dialog for defaults rather than for a specific button. The
    ''' dialog is given the index -255 and the Video type, and MatchToButton runs with those values
    ''' before it is shown.
    ''' </summary>
    Private Sub btnSetDefaultMediaProps_Click(sender As System.Object, e As System.EventArgs) Handles btnSetDefaultMediaProps.Click

        'Load a default media options dialog
        If Me Is Nothing = True Or Me.IsDisposed = True Then Exit Sub

        Using xMediaOpts As New diaMediaBtnOptions
            xMediaOpts.iSelectedBtn = -255
            xMediaOpts.SelectedType = ucMediaBtn.SRCTypes.Video
            xMediaOpts.MatchToButton()

            Dim xDlgResult As DialogResult = xMediaOpts.ShowDialog(Me)
            xMediaOpts.Close()
            xMediaOpts.Dispose()

        End Using

    End Sub

    ''' <summary>
    ''' Both radio buttons share this handler, so whichever one changes, the checked style gets the
    ''' LightYellow border and the other gets Black.
    ''' </summary>
    Private Sub rbtn_Style_Default_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbtn_Style_Default.CheckedChanged, rbtn_Style_Alt.CheckedChanged
        'Set the border color for these radio buttons when checked properly
        If rbtn_Style_Default.Checked Then
            rbtn_Style_Default.FlatAppearance.BorderColor = Color.LightYellow
            rbtn_Style_Alt.FlatAppearance.BorderColor = Color.Black
        Else
            rbtn_Style_Default.FlatAppearance.BorderColor = Color.Black
            rbtn_Style_Alt.FlatAppearance.BorderColor = Color.LightYellow
        End If

    End Sub

End Class
