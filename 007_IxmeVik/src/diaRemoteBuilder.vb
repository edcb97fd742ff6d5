''' <summary>
''' Builds or edits a media button whose action is a PLAY or STOP command sent to a remote server
''' through the clsExternalControlClient held in _Rem. Load fills the primary and backup server
''' lists from glob_RemoteServersCollection, and Shown then adds the transition names, sets the
''' client's TCP port and, when the caller set btnExisting, copies that button's settings into the
''' controls. Picking a primary server enables fetching media and surface names from the remote, and
''' the test buttons send the current settings at once. setupRemoteClipOptions turns the controls
''' into a clsRemoteClipOption that testing and saving both use. OK turns that option into a new
''' button, which is handed to glob_ButtonAvailable under _uiMediaBtnIndex.
''' </summary>
Public Class diaRemoteBuilder


    ''' <summary>
    ''' Button being edited, set by the caller before the dialog is shown. When it is set, Shown
    ''' pre-fills the controls from it and PostNewButton copies its ButtonDescription. Otherwise the
    ''' dialog starts empty.
    ''' </summary>
    Public btnExisting As clsMediaButton
    'Releases the Modal dialog Caption. Control returns to the caller.
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    'Releases the Modal dialog Caption. Control returns to the caller.
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    ''' <summary>
    ''' Drops the dialog's reference to the remote client when the form closes. Every network action
    ''' goes through _Rem, so nothing can be sent after this.
    ''' </summary>
    Private Sub diaRemoteBuilder_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If _Rem IsNot Nothing Then
            _Rem = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Fills the server lists on Load, which runs before Shown, so LoadExistingRemoteBtn finds the
    ''' rows it searches for.
    ''' </summary>
    Private Sub diaRemoteBuilder_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        LoadRemoteServers()
    End Sub

    ''' <summary>
    ''' Copies a saved remote button into the controls. Buttons that are not one of the six remote
    ''' types are ignored. A Remote_Command other than PLAY or STOP, compared without case, returns
    ''' before any control is changed. Needs the server lists and transitions loaded first, which
    ''' Load and Shown do before calling it.
    ''' </summary>
    Public Sub LoadExistingRemoteBtn(btn As clsMediaButton)
        If btn.SRC_Type = clsMediaButton.SRCTypes.RemoteAudioPlaylist Or _
            btn.SRC_Type = clsMediaButton.SRCTypes.RemoteAudio Or _
            btn.SRC_Type = clsMediaButton.SRCTypes.RemoteBug Or _
            btn.SRC_Type = clsMediaButton.SRCTypes.RemoteBugPlaylist Or _
            btn.SRC_Type = clsMediaButton.SRCTypes.RemoteClip Or _
            btn.SRC_Type = clsMediaButton.SRCTypes.RemoteVideoPlaylist Then

            If btn.Remote_Command.ToUpper = "PLAY" Then
                rbtn_PLAY.Checked = True
            ElseIf btn.Remote_Command.ToUpper = "STOP" Then
                rbtn_STOP.Checked = True
            Else
                Exit Sub
            End If

            ' Checking a type radio can raise the media type handler, which clears lstMEDIA. That
            ' is why the saved path is added to lstMEDIA only after the radios are set.
            If btn.SRC_Type = clsMediaButton.SRCTypes.RemoteClip Then
                rbtn_Clips.Checked = True
            ElseIf btn.SRC_Type = clsMediaButton.SRCTypes.RemoteBug Then
                rbtn_BUGS.Checked = True
            ElseIf btn.SRC_Type = clsMediaButton.SRCTypes.RemoteAudio Then
                rbtn_AUDIO.Checked = True
            ElseIf btn.SRC_Type = clsMediaButton.SRCTypes.RemoteVideoPlaylist Then
                rbtn_VideoPL.Checked = True
            ElseIf btn.SRC_Type = clsMediaButton.SRCTypes.RemoteBugPlaylist Then
                rbtn_BugPL.Checked = True
            ElseIf btn.SRC_Type = clsMediaButton.SRCTypes.RemoteAudioPlaylist Then
                rbtn_AudioPL.Checked = True
            Else
                Exit Sub
            End If

            Dim idx As Integer = -1
            Dim found As Boolean = False

            'Select Remote Primary Server from list
            If btn.Remote_PrimaryIP <> "" Then
                If lstPrimaryServers.Items.Count > 0 Then
                    For idx = 0 To lstPrimaryServers.Items.Count - 1
                        ' Matches the IP at the end of the "Name : IP" row text, so the first row
                        ' ending in the saved IP wins. Selecting it fires SelectedIndexChanged,
                        ' which records the IP and enables the request and test buttons.
                        If lstPrimaryServers.Items(idx).ToString.EndsWith(" : " & btn.Remote_PrimaryIP) Then
                            found = True
                            Exit For
                        End If
                    Next
                    ' When no row matches, the loop ends with idx equal to Items.Count and found
                    ' still False, so nothing is selected.
                    If found = True And idx >= 0 Then
                        lstPrimaryServers.SelectedIndex = idx
                    End If
                End If
            End If

            idx = -1
            found = False

            'Select Remote Backup Server from list
            If btn.Remote_BackupIP <> "" Then
                If lstBackupServers.Items.Count > 0 Then
                    For idx = 0 To lstBackupServers.Items.Count - 1
                        ' Same end-of-row match as the primary list. Selecting the row runs the
                        ' backup handler, which deselects it again if it equals the chosen primary
                        ' IP.
                        If lstBackupServers.Items(idx).ToString.EndsWith(" : " & btn.Remote_BackupIP) Then
                            found = True
                            Exit For
                        End If
                    Next
                    If found = True And idx >= 0 Then
                        lstBackupServers.SelectedIndex = idx
                    End If
                End If
            End If

            ' Shown has already filled lstTransitions at this point. A button with no transition
            ' shows "Crossfade" as its choice.
            If btn.TransitionName <> "" Then
                lstTransitions.SelectedItem = btn.TransitionName
            Else
                lstTransitions.SelectedItem = "Crossfade"
            End If

            If btn.ShowOnBackgroundLayer = True Then
                rbtn_BG.Checked = True
                rbtn_FG.Checked = False
            Else
                rbtn_BG.Checked = False
                rbtn_FG.Checked = True
            End If

            If btn.LoopMedia = True Then
                rbtn_LoopTrue.Checked = True
                rbtn_LoopFalse.Checked = False
            Else
                rbtn_LoopTrue.Checked = False
                rbtn_LoopFalse.Checked = True
            End If

            rbtn_AutoClose_TRUE.Checked = btn.AutoCloseAtEnd
            rbtn_AutoClose_FALSE.Checked = Not btn.AutoCloseAtEnd

            ' Uses the same 0, 7 and 6 codes that setupRemoteClipOptions writes, so a saved button
            ' shows the same choice again. Any other value is shown as stretch.
            If btn.ResizeMethod = 0 Then
                rb_resize_Stretch.Checked = True
                rb_resize_Zoom.Checked = False
                rb_resize_ZoomCrop.Checked = False
            ElseIf btn.ResizeMethod = 7 Then
                rb_resize_Stretch.Checked = False
                rb_resize_Zoom.Checked = True
                rb_resize_ZoomCrop.Checked = False
            ElseIf btn.ResizeMethod = 6 Then
                rb_resize_Stretch.Checked = False
                rb_resize_Zoom.Checked = False
                rb_resize_ZoomCrop.Checked = True
            Else
                rb_resize_Stretch.Checked = True
                rb_resize_Zoom.Checked = False
                rb_resize_ZoomCrop.Checked = False
            End If

            ' The saved path and surface become the only items in their lists, so the button can
            ' be saved again without a request to the server. The request buttons stay enabled so
            ' the lists can be reloaded.
            lstMEDIA.Items.Add(btn.SRC_Path.ToString)
            btnRequestMedia.Enabled = True
            lstSURFACES.Items.Add(btn.Remote_SurfaceName.ToString)
            btnRequestSurfaces.Enabled = True

            ' This writes "NONE" back into the caller's button object. FindStringExact matches a
            ' whole item, ignoring case.
            If btn.HotKeyChar = "" Then btn.HotKeyChar = "NONE"
            Dim hotIDX As Integer = -1
            hotIDX = cbox_HotKeyValue.FindStringExact(btn.HotKeyChar.Trim.ToUpper)
            If hotIDX >= 0 Then cbox_HotKeyValue.SelectedIndex = hotIDX

        End If

    End Sub

    ''' <summary>
    ''' Runs after Load. The setup only goes ahead when at least one server entry exists and both
    ''' glob_Transitions and glob_EaseinCurves hold items. With no server entries, it shows a
    ''' message box owned by this dialog instead.
    ''' </summary>
    Private Sub diaRemoteBuilder_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        If glob_RemoteServersCollection IsNot Nothing Then
            If glob_RemoteServersCollection.Servers IsNot Nothing Then
                If glob_RemoteServersCollection.Servers.Length > 0 Then
                    Dim dat As String
                    ' Transition names and ease-in curve names go into one list, and empty entries
                    ' are skipped.
                    If glob_Transitions IsNot Nothing And glob_EaseinCurves IsNot Nothing Then
                        If glob_Transitions.Count > 0 And glob_EaseinCurves.Count > 0 Then
                            For Each dat In glob_Transitions
                                If dat <> "" Then lstTransitions.Items.Add(dat)
                            Next
                            For Each dat In glob_EaseinCurves
                                If dat <> "" Then lstTransitions.Items.Add(dat)
                            Next
                            mygbox_CONTENT.Enabled = True
                            mygbox_SURFACES.Enabled = True
                            mygbx_MediaType.Enabled = True

                            ' Expected format is "TCP:port", e.g. "tcp:5250" becomes
                            ' {"TCP","5250"} and then port 5250. Any other shape falls back to
                            ' 1001, as does a non-numeric part after the colon.
                            If glob_ProgramSettings.RemoteTCPPort <> "" And glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Contains("TCP") Then
                                Dim pieces() As String = glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Split(":"c)
                                If pieces IsNot Nothing Then
                                    If pieces.Length = 2 Then
                                        Dim iPort As Integer
                                        If pieces(1) IsNot Nothing AndAlso Integer.TryParse(pieces(1), iPort) Then
                                            _Rem.RemotePort = iPort
                                        Else
                                            _Rem.RemotePort = 1001
                                        End If
                                    Else
                                        _Rem.RemotePort = 1001
                                    End If
                                Else
                                    _Rem.RemotePort = 1001
                                End If
                            Else
                                _Rem.RemotePort = 1001
                            End If

                            ' The existing button is loaded last, after the transitions it selects
                            ' from and the port are in place.
                            If btnExisting IsNot Nothing Then
                                LoadExistingRemoteBtn(btnExisting)
                            End If
                        End If
                    End If
                Else
                    If Not Me Is Nothing And Not Me.IsDisposed Then
                        Dim diaMsg As New diaMsgBox("Remote server IP has not been setup. Enter the Server Name or IP in System Settings", "No Remote Setup!", True, True, False, True, False, 1.0)
                        diaMsg.ShowDialog(Me)
                        If diaMsg IsNot Nothing Then diaMsg.Dispose()
                    End If
                End If
            Else
                Dim diaMsg As New diaMsgBox("Remote server IP has not been setup. Enter the Server Name or IP in System Settings", "No Remote Setup!", True, True, False, True, False, 1.0)
                diaMsg.ShowDialog(Me)
                If diaMsg IsNot Nothing Then diaMsg.Dispose()
            End If
        Else
            If Not Me Is Nothing And Not Me.IsDisposed Then
                Dim diaMsg As New diaMsgBox("Remote server IP has not been setup. Enter the Server Name or IP in System Settings", "No Remote Setup!", True, True, False, True, False, 1.0)
                diaMsg.ShowDialog(Me)
                If diaMsg IsNot Nothing Then diaMsg.Dispose()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Adds one "Name : IP" row per server to both lists, in array order. Entries that are Nothing
    ''' or that lack a name or IP are skipped, and duplicates are kept.
    ''' </summary>
    Private Sub LoadRemoteServers()
        If glob_RemoteServersCollection IsNot Nothing Then
            If glob_RemoteServersCollection.Servers IsNot Nothing Then
                If glob_RemoteServersCollection.Servers.Length > 0 Then
                    Dim idx As Integer
                    For idx = 0 To glob_RemoteServersCollection.Servers.Length - 1
                        If glob_RemoteServersCollection.Servers(idx) IsNot Nothing Then
                            If glob_RemoteServersCollection.Servers(idx).ServerIPAddress <> "" And glob_RemoteServersCollection.Servers(idx).ServerName <> "" Then
                                lstPrimaryServers.Items.Add(glob_RemoteServersCollection.Servers(idx).ServerName & " : " & glob_RemoteServersCollection.Servers(idx).ServerIPAddress)
                                lstBackupServers.Items.Add(glob_RemoteServersCollection.Servers(idx).ServerName & " : " & glob_RemoteServersCollection.Servers(idx).ServerIPAddress)
                            End If
                        End If
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' A cleared selection (index -1) keeps the last IP, so the request and test buttons keep using
    ''' it.
    ''' </summary>
    Private Sub lstPrimaryServers_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lstPrimaryServers.SelectedIndexChanged
        If lstPrimaryServers.SelectedIndex > -1 Then
            ' The IP is read back from the "Name : IP" row text, so skipped Servers entries do not
            ' shift it.
            Dim sRow As String = lstPrimaryServers.Items(lstPrimaryServers.SelectedIndex).ToString
            ' Example: for row "Main : srv1", LastIndexOf(" : ") gives 4, and 4 + 3 = 7 starts the
            ' substring at "srv1". Using the last match keeps a name that itself contains " : "
            ' intact.
            _SelectedPrimaryServerIP = sRow.Substring(sRow.LastIndexOf(" : ") + 3)
            btnRequestMedia.Enabled = True
            btnRequestSurfaces.Enabled = True
            btnTestRemoteCommand.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Client that sends every request and command. It is created with the form and gets its IP
    ''' addresses again before each use, from the two fields below.
    ''' </summary>
    Private _Rem As New clsExternalControlClient
    ''' <summary>
    ''' Empty means no primary server is chosen. Every request, test and stop handler exits at once
    ''' in that case.
    ''' </summary>
    Private _SelectedPrimaryServerIP As String = ""
    ''' <summary>
    ''' Empty means no backup. It is passed to the client as an empty address.
    ''' </summary>
    Private _SelectedBackupServerIP As String = ""
    Private _ObjectsEnabled As Boolean = True

    Private Sub lstBackupServers_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lstBackupServers.SelectedIndexChanged
        If lstBackupServers.SelectedIndex > -1 Then
            ' Same rule as the primary list: the IP is read back from the row text.
            Dim sRow As String = lstBackupServers.Items(lstBackupServers.SelectedIndex).ToString
            _SelectedBackupServerIP = sRow.Substring(sRow.LastIndexOf(" : ") + 3)
        End If

        ' The backup may not be the same as the primary. Setting index -1 raises this handler
        ' again, and that pass skips the parse because the index is -1.
        If _SelectedBackupServerIP.Trim = _SelectedPrimaryServerIP.Trim Then
            lstBackupServers.SelectedIndex = -1
            _SelectedBackupServerIP = ""
        End If
    End Sub

    ''' <summary>
    ''' Fills lstMEDIA with the names the server returns for the checked media type. The list is
    ''' cleared first, so a failed request or no checked type leaves it empty.
    ''' </summary>
    Private Sub btnRequestMedia_Click(sender As System.Object, e As System.EventArgs) Handles btnRequestMedia.Click
        If _SelectedPrimaryServerIP.Trim = "" Then Exit Sub
        _Rem.PrimaryRemoteIPAddress = _SelectedPrimaryServerIP.Trim
        _Rem.BackupRemoteIPAddress = _SelectedBackupServerIP.Trim

        lstMEDIA.Items.Clear()

        Dim m As New List(Of String)
        Dim i As Integer

        If rbtn_AUDIO.Checked Then
            'AUDIO 
            If _Rem.RequestAudio(m) = True Then
                For i = 0 To m.Count - 1
                    lstMEDIA.Items.Add(m(i))
                Next i
            End If
        ElseIf rbtn_BUGS.Checked Then
            'BUGS
            If _Rem.RequestBugs(m) = True Then
                For i = 0 To m.Count - 1
                    lstMEDIA.Items.Add(m(i))
                Next i
            End If
        ElseIf rbtn_Clips.Checked Then
            'CLIPS
            If _Rem.RequestClips(m) = True Then
                For i = 0 To m.Count - 1
                    lstMEDIA.Items.Add(m(i))
                Next i
            End If
        ElseIf rbtn_VideoPL.Checked Then
            If _Rem.RequestVideoPlaylist(m) = True Then
                For i = 0 To m.Count - 1
                    lstMEDIA.Items.Add(m(i))
                Next i
            End If
        ElseIf rbtn_BugPL.Checked Then
            If _Rem.RequestBugPlaylist(m) = True Then
                For i = 0 To m.Count - 1
                    lstMEDIA.Items.Add(m(i))
                Next i
            End If
        ElseIf rbtn_AudioPL.Checked Then
            If _Rem.RequestAudioPlaylist(m) = True Then
                For i = 0 To m.Count - 1
                    lstMEDIA.Items.Add(m(i))
                Next i
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same pattern as the media request, but for the surface names. It is not tied to a media
    ''' type.
    ''' </summary>
    Private Sub btnRequestSurfaces_Click(sender As System.Object, e As System.EventArgs) Handles btnRequestSurfaces.Click
        If _SelectedPrimaryServerIP.Trim = "" Then Exit Sub
        _Rem.PrimaryRemoteIPAddress = _SelectedPrimaryServerIP.Trim
        _Rem.BackupRemoteIPAddress = _SelectedBackupServerIP.Trim

        lstSURFACES.Items.Clear()

        Dim m As New List(Of String)
        Dim i As Integer

        If _Rem.RequestSurfaces(m) = True Then
            For i = 0 To m.Count - 1
                lstSURFACES.Items.Add(m(i))
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Reads every option control into rco and always returns True. If a list has items but nothing
    ''' selected, its first item is selected, which changes the form that the test and OK handlers
    ''' inspect next. If no resize radio is checked, rco.ResizeOption is left as it was.
    ''' </summary>
    Private Function setupRemoteClipOptions(ByRef rco As ucExternalCntrl_TCP.clsRemoteClipOption) As Boolean
        Dim fPath As String = ""
        Dim tName As String = ""


        If rbtn_FG.Checked = True Then
            rco.BGLayer = False
        Else
            rco.BGLayer = True
        End If

        If rbtn_LoopTrue.Checked = True Then
            rco.Looping = True
        Else
            rco.Looping = False
        End If

        If rbtn_AutoClose_TRUE.Checked = True Then
            rco.AutoClose = True
        Else
            rco.AutoClose = False
        End If

        If rb_resize_Stretch.Checked Then
            rco.ResizeOption = 0
        ElseIf rb_resize_Zoom.Checked Then
            rco.ResizeOption = 7
        ElseIf rb_resize_ZoomCrop.Checked Then
            rco.ResizeOption = 6
        End If


        ' These three values are fixed and have no control on the form.
        rco.AutoStart = True
        rco.AudioEnabled = True
        rco.AutoRewind = False

        'Setup the FilePath
        If lstMEDIA.SelectedIndex >= 0 Then
            fPath = lstMEDIA.Items(lstMEDIA.SelectedIndex).ToString.Trim
        ElseIf lstMEDIA.SelectedIndex < 0 And lstMEDIA.Items.Count > 0 Then
            lstMEDIA.SelectedIndex = 0
            fPath = lstMEDIA.Items(0).ToString.Trim
        Else
            fPath = ""
        End If
        rco.FilePath = fPath

        'Setup the TransitionName
        If lstTransitions.SelectedIndex >= 0 Then
            tName = lstTransitions.Items(lstTransitions.SelectedIndex).ToString.Trim
        ElseIf lstTransitions.SelectedIndex < 0 And lstTransitions.Items.Count > 0 Then
            lstTransitions.SelectedIndex = 0
            tName = lstTransitions.Items(0).ToString.Trim
        Else
            ' Used only when the transition list is empty. PostNewButton stores this name on the
            ' button.
            tName = "Crossfade"
        End If
        rco.TransitionName = tName

        'Setup the Target Surface
        If lstSURFACES.SelectedIndex >= 0 Then
            rco.sTargetSurfaceName = lstSURFACES.Items(lstSURFACES.SelectedIndex).ToString.Trim
        ElseIf lstSURFACES.SelectedIndex < 0 And lstSURFACES.Items.Count > 0 Then
            lstSURFACES.SelectedIndex = 0
            rco.sTargetSurfaceName = lstSURFACES.Items(0).ToString.Trim
        Else
            rco.sTargetSurfaceName = ""
        End If

        setupRemoteClipOptions = True
    End Function

    ''' <summary>
    ''' Sends the current settings once to the chosen server. It opens a connection per command and
    ''' closes it right after. The command is sent only when OpenConnection(1) returns True.
    ''' </summary>
    Private Sub btnTestRemoteCommand_Click(sender As System.Object, e As System.EventArgs) Handles btnTestRemoteCommand.Click
        If _SelectedPrimaryServerIP.Trim = "" Then Exit Sub
        _Rem.PrimaryRemoteIPAddress = _SelectedPrimaryServerIP.Trim
        _Rem.BackupRemoteIPAddress = _SelectedBackupServerIP.Trim

        Dim rco As New ucExternalCntrl_TCP.clsRemoteClipOption

        Call setupRemoteClipOptions(rco)

        If rbtn_PLAY.Checked = True Then
            'PLAY submCommand 
            If rbtn_Clips.Checked = True Then
                'IMAGES & VIDEOS
                If lstMEDIA.SelectedIndex >= 0 And lstSURFACES.SelectedIndex >= 0 Then
                    If _Rem.OpenConnection(1) = True Then
                        _Rem.PlayVideoOrImage(rco)
                        _Rem.CloseConnection()
                    End If
                End If
            ElseIf rbtn_BUGS.Checked = True Then
                'BUG TEMplates
                If lstMEDIA.SelectedIndex >= 0 And lstSURFACES.SelectedIndex >= 0 Then
                    If _Rem.OpenConnection(1) = True Then
                        _Rem.PlayBug(rco)
                        _Rem.CloseConnection()
                    End If
                End If
            ElseIf rbtn_AUDIO.Checked = True Then
                'AUDIO FILES
                If lstMEDIA.SelectedIndex >= 0 Then
                    If _Rem.OpenConnection(1) = True Then
                        _Rem.PlayAudio(rco)
                        _Rem.CloseConnection()
                    End If
                End If
            ElseIf rbtn_VideoPL.Checked = True Then
                ' The playlist types send without checking for a selection. rco.FilePath may then
                ' be empty.
                If _Rem.OpenConnection(1) = True Then
                    _Rem.PLAY_VideoPlaylist(rco)
                    _Rem.CloseConnection()
                End If
            ElseIf rbtn_BugPL.Checked Then
                If _Rem.OpenConnection(1) = True Then
                    _Rem.PLAY_BugPlaylist(rco)
                    _Rem.CloseConnection()
                End If
            ElseIf rbtn_AudioPL.Checked Then
                If _Rem.OpenConnection(1) = True Then
                    _Rem.PLAY_AudioPlaylist(rco)
                    _Rem.CloseConnection()
                End If
            End If

        ElseIf rbtn_STOP.Checked = True Then
            rco.FilePath = ""

            If rbtn_Clips.Checked = True Then
                If rbtn_BG.Checked Then
                    rco.BGLayer = True
                Else
                    rco.BGLayer = False
                End If
                If _Rem.OpenConnection(1) = True Then
                    _Rem.StopVideoOrImage(rco)
                    _Rem.CloseConnection()
                End If

            ElseIf rbtn_BUGS.Checked = True Then
                If _Rem.OpenConnection(1) = True Then
                    _Rem.StopBug(rco)
                    _Rem.CloseConnection()
                End If
            ElseIf rbtn_AUDIO.Checked = True Then
                If _Rem.OpenConnection(1) = True Then
                    _Rem.StopAudio()
                    _Rem.CloseConnection()
                End If
            End If
        End If
        ' Enabled after any test, even when nothing was sent.
        btnStopTest.Enabled = True
    End Sub

    ''' <summary>
    ''' Undoes a PLAY test for clips, bugs or audio by sending the matching stop command. Nothing is
    ''' sent in STOP mode or for the playlist types.
    ''' </summary>
    Private Sub btnStopTest_Click(sender As System.Object, e As System.EventArgs) Handles btnStopTest.Click

        If _SelectedPrimaryServerIP.Trim = "" Then Exit Sub
        _Rem.PrimaryRemoteIPAddress = _SelectedPrimaryServerIP.Trim
        _Rem.BackupRemoteIPAddress = _SelectedBackupServerIP.Trim

        Dim rco As New ucExternalCntrl_TCP.clsRemoteClipOption
        Call setupRemoteClipOptions(rco)

        If rbtn_PLAY.Checked = True Then
            'PLAY submCommand 
            If rbtn_Clips.Checked = True Then
                'IMAGES & VIDEOS
                If lstMEDIA.SelectedIndex >= 0 And lstSURFACES.SelectedIndex >= 0 Then
                    If _Rem.OpenConnection(1) = True Then
                        _Rem.StopVideoOrImage(rco)
                        _Rem.CloseConnection()
                    End If
                End If
            ElseIf rbtn_BUGS.Checked = True Then
                'BUG TEMplates
                If lstMEDIA.SelectedIndex >= 0 And lstSURFACES.SelectedIndex >= 0 Then
                    If _Rem.OpenConnection(1) = True Then
                        _Rem.StopBug(rco)
                        _Rem.CloseConnection()
                    End If
                End If
            ElseIf rbtn_AUDIO.Checked = True Then
                'AUDIO FILES
                If lstMEDIA.SelectedIndex >= 0 Then
                    If _Rem.OpenConnection(1) = True Then
                        _Rem.StopAudio()
                        _Rem.CloseConnection()
                    End If
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Runs when PLAY is checked or unchecked. STOP mode forces the clip type and greys out the
    ''' playlist types and the content, looping and closing groups. Forcing the clip type also
    ''' clears lstMEDIA through the type handler.
    ''' </summary>
    Private Sub rbtn_PLAY_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbtn_PLAY.CheckedChanged
        If rbtn_STOP.Checked = True Then
            mygbox_CONTENT.Enabled = False
            mygbox_Looping.Enabled = False
            mygbox_CLOSING.Enabled = False
            rbtn_Clips.Checked = True
            rbtn_VideoPL.Enabled = False
            rbtn_BugPL.Enabled = False
            rbtn_AudioPL.Enabled = False
        ElseIf rbtn_PLAY.Checked = True Then
            mygbox_CONTENT.Enabled = True
            mygbox_Looping.Enabled = True
            mygbox_CLOSING.Enabled = True
            rbtn_VideoPL.Enabled = True
            rbtn_BugPL.Enabled = True
            rbtn_AudioPL.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Handles all six media type radios. It runs for the radio losing its check and for the one
    ''' gaining it. lstMEDIA is cleared because its names belong to the previous type. Audio types
    ''' have no surface request, and bug types disable the closing and resize groups.
    ''' </summary>
    Private Sub rbtn_VideoPL_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbtn_AUDIO.CheckedChanged, _
        rbtn_BUGS.CheckedChanged, _
        rbtn_Clips.CheckedChanged, _
        rbtn_VideoPL.CheckedChanged, _
        rbtn_BugPL.CheckedChanged, _
        rbtn_AudioPL.CheckedChanged

        lstMEDIA.Items.Clear()

        If rbtn_AUDIO.Checked = True Or rbtn_AudioPL.Checked Then
            btnRequestSurfaces.Enabled = False
        Else
            btnRequestSurfaces.Enabled = True
        End If

        If rbtn_BUGS.Checked = True Or rbtn_BugPL.Checked Then
            mygbox_CLOSING.Enabled = False
            mygbox_Resize.Enabled = False
        Else
            mygboX_Layer.Enabled = True
            mygboX_Layer.Enabled = True
            mygbox_CLOSING.Enabled = True
            mygbox_Resize.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Builds a new button from rco and the form rather than changing btnExisting. Only
    ''' ButtonDescription is carried over from btnExisting. Requires rco to be non-Nothing in every
    ''' branch that reads rco.FilePath or rco.sTargetSurfaceName.
    ''' </summary>
    Private Function PostNewButton(rco As ucExternalCntrl_TCP.clsRemoteClipOption) As Boolean
        Dim btn As New clsMediaButton

        btn.Remote_PrimaryIP = _SelectedPrimaryServerIP
        btn.Remote_BackupIP = _SelectedBackupServerIP
        If rco IsNot Nothing Then
            btn.ShowOnBackgroundLayer = rco.BGLayer
            btn.LoopMedia = rco.Looping
            btn.AutoCloseAtEnd = rco.AutoClose
            btn.AutoStart = True
            btn.RenderAudio = True
            btn.Remote_SurfaceName = rco.sTargetSurfaceName
            btn.TransitionName = rco.TransitionName
            btn.ResizeMethod = rco.ResizeOption
        End If

        ' A STOP button stores a readable label instead of a file path. For example, stopping a
        ' clip on the background layer of surface "Main" gives "Stop BG Main", and an audio stop
        ' gives "Stop Audio".
        If rbtn_STOP.Checked = True Then
            btn.Remote_Command = "STOP"
            btn.SRC_Path = "STOP"
        Else
            btn.Remote_Command = "PLAY"
            btn.SRC_Path = rco.FilePath
        End If

        If rbtn_AUDIO.Checked = True Then
            btn.SRC_Type = clsMediaButton.SRCTypes.RemoteAudio
            If rbtn_STOP.Checked Then
                btn.SRC_Path = "Stop Audio"
            Else
                btn.SRC_Path = btn.SRC_Path
            End If
        ElseIf rbtn_BUGS.Checked = True Then
            btn.SRC_Type = clsMediaButton.SRCTypes.RemoteBug
            If rbtn_STOP.Checked Then
                btn.SRC_Path = "Stop Bug " & rco.sTargetSurfaceName.ToString
            Else
                btn.SRC_Path = btn.SRC_Path
            End If
        ElseIf rbtn_Clips.Checked = True Then
            btn.SRC_Type = clsMediaButton.SRCTypes.RemoteClip
            If rbtn_STOP.Checked Then
                If rco.BGLayer Then
                    btn.SRC_Path = "Stop BG " & rco.sTargetSurfaceName.ToString
                Else
                    btn.SRC_Path = "Stop FG " & rco.sTargetSurfaceName.ToString
                End If
            Else
                btn.SRC_Path = btn.SRC_Path
            End If
        ElseIf rbtn_VideoPL.Checked = True Then
            btn.SRC_Type = clsMediaButton.SRCTypes.RemoteVideoPlaylist
            If rbtn_STOP.Checked Then
                If rco.BGLayer Then
                    btn.SRC_Path = "Stop BG " & rco.sTargetSurfaceName.ToString
                Else
                    btn.SRC_Path = "Stop FG " & rco.sTargetSurfaceName.ToString
                End If
            Else
                btn.SRC_Path = btn.SRC_Path
            End If
        ElseIf rbtn_BugPL.Checked Then
            btn.SRC_Type = clsMediaButton.SRCTypes.RemoteBugPlaylist
            If rbtn_STOP.Checked Then
                If rco.BGLayer Then
                    btn.SRC_Path = "Stop BG " & rco.sTargetSurfaceName.ToString
                Else
                    btn.SRC_Path = "Stop FG " & rco.sTargetSurfaceName.ToString
                End If
            Else
                btn.SRC_Path = btn.SRC_Path
            End If
        ElseIf rbtn_AudioPL.Checked = True Then
            btn.SRC_Type = clsMediaButton.SRCTypes.RemoteAudioPlaylist
            If rbtn_STOP.Checked Then
                If rco.BGLayer Then
                    btn.SRC_Path = "Stop BG " & rco.sTargetSurfaceName.ToString
                Else
                    btn.SRC_Path = "Stop FG " & rco.sTargetSurfaceName.ToString
                End If
            Else
                btn.SRC_Path = btn.SRC_Path
            End If
        End If


        ' Puts the button into the slot the caller chose. glob_ButtonAvailable receives it with
        ' True.
        btn.ButtonItemNumber = _uiMediaBtnIndex
        If btnExisting IsNot Nothing Then
            btn.ButtonDescription = btnExisting.ButtonDescription
        End If

        'ADD HOT KEY SUPPORT
        If cbox_HotKeyValue.SelectedIndex >= 0 Then btn.HotKeyChar = cbox_HotKeyValue.Items(cbox_HotKeyValue.SelectedIndex).ToString.ToUpper.Trim Else btn.HotKeyChar = "NONE"
        glob_ButtonAvailable(btn, True)

        btn = Nothing

    End Function

    ''' <summary>
    ''' A negative _uiMediaBtnIndex, including the -255 default, means the caller gave no slot. The
    ''' dialog then returns Cancel without saving.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        If _uiMediaBtnIndex < 0 Then
            DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
            Exit Sub
        End If

        Dim rco As New ucExternalCntrl_TCP.clsRemoteClipOption

        Call setupRemoteClipOptions(rco)

        ' A zone is always selected after setupRemoteClipOptions when the zone list has any item.
        ' The button is saved when zones exist or the type is audio. Otherwise nothing is saved,
        ' and the dialog returns Cancel.
        If lstSURFACES.SelectedIndex >= 0 Or rbtn_AUDIO.Checked = True Or rbtn_AudioPL.Checked = True Then
            Call PostNewButton(rco)
            DialogResult = Windows.Forms.DialogResult.OK
        Else
            DialogResult = Windows.Forms.DialogResult.Cancel
        End If

        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Slot number the new button is saved under. The caller must set it to zero or more before OK
    ''' can save.
    ''' </summary>
    Public _uiMediaBtnIndex As Integer = -255 'Keep track of the mediaButton being setup

    ''' <summary>
    ''' Selects the "NONE" entry. PostNewButton then saves "NONE" as the hot key.
    ''' </summary>
    Private Sub btnClearHotKey_Click(sender As System.Object, e As System.EventArgs) Handles btnClearHotKey.Click
        cbox_HotKeyValue.SelectedItem = "NONE"
    End Sub
End Class
