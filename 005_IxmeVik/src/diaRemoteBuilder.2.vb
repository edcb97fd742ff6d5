''' <summary>
''' Builds or edits a media button that sends PLAY or STOP commands to a remote media server through
''' the client held in _Rem. On Load, both server lists are filled from the global server
''' collection, and then, when the caller has set a valid slot index, the settings of an existing
''' remote-type button are copied into the controls. Shown runs after that: it fills the transition
''' list, enables the content groups and sets the client's TCP port. The user picks servers, fetches
''' media and surface lists from the server, and can send test commands. OK assembles a new
''' clsMediaButton from the controls and hands it to glob_ButtonAvailable. The transition read
''' during Load is parked in _PendingTransitionName until Shown can select it.
''' </summary>
Public Class diaRemoteBuilder
    ''' <summary>
    ''' The one client used for every server request and test. Each click handler copies the
    ''' selected primary and backup addresses into it before calling, because the selection can
    ''' change between calls. Its port is set in the Shown handler.
    ''' </summary>
    Private _Rem As New clsExternalControlClient
    ''' <summary>
    ''' Set from the row text whenever a primary row is selected. While it is blank, the request,
    ''' test and stop-test handlers do nothing.
    ''' </summary>
    Private _SelectedPrimaryServerIP As String = ""
    ''' <summary>
    ''' Cleared back to empty whenever the chosen backup would match the primary, so the client
    ''' never gets the same address twice.
    ''' </summary>
    Private _SelectedBackupServerIP As String = ""
    Private _ObjectsEnabled As Boolean = True
    ''' <summary>
    ''' Carries the loaded button's transition from LoadExistingRemoteBtn to the Shown handler,
    ''' because lstTransitions is still empty during Load. It becomes "Crossfade" when the loaded
    ''' button has no transition.
    ''' </summary>
    Private _PendingTransitionName As String = ""



    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Drops the dialog's reference to the client. No connection is left to close here, because
    ''' every handler that opens one closes it straight after its single command.
    ''' </summary>
    Private Sub diaRemoteBuilder_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If _Rem IsNot Nothing Then
            _Rem = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The order matters. The server rows must exist before LoadButton runs, because
    ''' LoadExistingRemoteBtn selects the stored primary and backup by searching those rows.
    ''' Reversed, no server would be selected.
    ''' </summary>
    Private Sub diaRemoteBuilder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        LoadRemoteServers()
        LoadButton()
    End Sub
    ''' <summary>
    ''' The button being edited. It becomes the page's button when the slot holds a remote type and
    ''' Nothing when the slot holds another type. Otherwise it stays this fresh instance.
    ''' PostNewButton copies its description and GUID.
    ''' </summary>
    Public btnExisting As New clsMediaButton
    ''' <summary>
    ''' Slot on the global button page, set by the caller before the dialog is shown. The negative
    ''' default means no slot, so LoadButton loads nothing and OK closes as Cancel. The value is
    ''' also stored as the new button's ButtonItemNumber.
    ''' </summary>
    Public _uiMediaBtnIndex As Integer = -255
    ''' <summary>
    ''' Each guard must pass before the slot is read. For example, index 3 on a page with 3 buttons
    ''' fails the Length test and nothing is loaded. Only the six remote source types are copied
    ''' into the controls.
    ''' </summary>
    Private Sub LoadButton()
        If _uiMediaBtnIndex >= 0 Then

            If Not glob_ButtonPage Is Nothing Then
                If Not glob_ButtonPage.MediaButtons Is Nothing Then
                    If glob_ButtonPage.MediaButtons.Length > _uiMediaBtnIndex Then
                        If glob_ButtonPage.MediaButtons(_uiMediaBtnIndex).SRC_Type = clsMediaButton.SRCTypes.RemoteAudio Or glob_ButtonPage.MediaButtons(_uiMediaBtnIndex).SRC_Type = clsMediaButton.SRCTypes.RemoteAudioPlaylist Or glob_ButtonPage.MediaButtons(_uiMediaBtnIndex).SRC_Type = clsMediaButton.SRCTypes.RemoteBug Or glob_ButtonPage.MediaButtons(_uiMediaBtnIndex).SRC_Type = clsMediaButton.SRCTypes.RemoteBugPlaylist Or glob_ButtonPage.MediaButtons(_uiMediaBtnIndex).SRC_Type = clsMediaButton.SRCTypes.RemoteClip Or glob_ButtonPage.MediaButtons(_uiMediaBtnIndex).SRC_Type = clsMediaButton.SRCTypes.RemoteVideoPlaylist Then
                            btnExisting = glob_ButtonPage.MediaButtons(_uiMediaBtnIndex)
                            LoadExistingRemoteBtn(btnExisting)
                        Else
                            ' A non-remote button sits in this slot, so there is nothing to copy.
                            ' The saved button then keeps its default description and GUID.
                            btnExisting = Nothing
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Maps a stored remote button back onto the controls. The command must read PLAY or STOP in
    ''' any letter case; any other command returns before anything else is set, leaving the controls
    ''' at their defaults. The media type is chosen after the command because the STOP branch of
    ''' rbtn_PLAY_CheckedChanged forces Clips. The stored path is added only after the type radios
    ''' are set, because the type handler clears lstMEDIA whenever a type changes.
    ''' </summary>
    Private Sub LoadExistingRemoteBtn(ByVal btn As clsMediaButton)
        If btn.SRC_Type = clsMediaButton.SRCTypes.RemoteAudioPlaylist Or btn.SRC_Type = clsMediaButton.SRCTypes.RemoteAudio Or btn.SRC_Type = clsMediaButton.SRCTypes.RemoteBug Or btn.SRC_Type = clsMediaButton.SRCTypes.RemoteBugPlaylist Or btn.SRC_Type = clsMediaButton.SRCTypes.RemoteClip Or btn.SRC_Type = clsMediaButton.SRCTypes.RemoteVideoPlaylist Then
            If btn.Remote_Command.ToUpper = "PLAY" Then
                rbtn_PLAY.Checked = True
            ElseIf btn.Remote_Command.ToUpper = "STOP" Then
                rbtn_STOP.Checked = True
            Else
                Exit Sub
            End If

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

            ' Shared loop counter, reused for the backup search below.
            Dim iIndx As Integer = -1

            If btn.Remote_PrimaryIP <> "" Then
                If lstPrimaryServers.Items.Count > 0 Then
                    Dim bFoundServer As Boolean = False
                    For iIndx = 0 To lstPrimaryServers.Items.Count - 1
                        ' Rows read "Name : IP", so the stored IP is matched at the row's end, and
                        ' the first row ending in it wins. After Exit For, iIndx holds the matching
                        ' row. Without a match it ends at Count, which is why bFoundServer is
                        ' tested too.
                        If lstPrimaryServers.Items(iIndx).ToString.EndsWith(" : " & btn.Remote_PrimaryIP, StringComparison.Ordinal) Then
                            bFoundServer = True
                            Exit For
                        End If
                    Next
                    If bFoundServer = True And iIndx >= 0 Then
                        lstPrimaryServers.SelectedIndex = iIndx
                    End If
                End If
            End If

            iIndx = -1
            If btn.Remote_BackupIP <> "" Then
                If lstBackupServers.Items.Count > 0 Then
                    Dim bFoundServer As Boolean = False
                    For iIndx = 0 To lstBackupServers.Items.Count - 1
                        If lstBackupServers.Items(iIndx).ToString.EndsWith(" : " & btn.Remote_BackupIP, StringComparison.Ordinal) Then
                            bFoundServer = True
                            Exit For
                        End If
                    Next
                    If bFoundServer = True And iIndx >= 0 Then
                        ' The primary was selected first, so its handler has already set
                        ' _SelectedPrimaryServerIP. If the stored backup has the same address, the
                        ' backup handler raised by this line clears the backup selection again.
                        lstBackupServers.SelectedIndex = iIndx
                    End If
                End If
            End If

            ' This is only stored here. The Shown handler selects it once the transition list has
            ' been filled.
            If btn.TransitionName <> "" Then
                _PendingTransitionName = btn.TransitionName
            Else
                _PendingTransitionName = "Crossfade"
            End If

            ' Both radios are set explicitly so the result does not depend on how they are
            ' grouped.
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

            ' Any resize value other than the three known ones falls back to Stretch.
            If btn.ResizeMethod = ResizeType.Stretch Then
                rb_resize_Stretch.Checked = True
                rb_resize_Zoom.Checked = False
                rb_resize_ZoomCrop.Checked = False
            ElseIf btn.ResizeMethod = ResizeType.Zoom Then
                rb_resize_Stretch.Checked = False
                rb_resize_Zoom.Checked = True
                rb_resize_ZoomCrop.Checked = False
            ElseIf btn.ResizeMethod = ResizeType.ZoomCrop Then
                rb_resize_Stretch.Checked = False
                rb_resize_Zoom.Checked = False
                rb_resize_ZoomCrop.Checked = True
            Else
                rb_resize_Stretch.Checked = True
                rb_resize_Zoom.Checked = False
                rb_resize_ZoomCrop.Checked = False
            End If

            ' The stored path and surface are added as single rows, so the button can be saved
            ' again without contacting the server. They are not selected here;
            ' setupRemoteClipOptions selects row 0 later. The request buttons clear these rows
            ' when the lists are fetched fresh.
            lstMEDIA.Items.Add(btn.SRC_Path.ToString)
            btnRequestMedia.Enabled = True

            lstSURFACES.Items.Add(btn.Remote_SurfaceName.ToString)
            btnRequestSurfaces.Enabled = True

            ' An empty hot key is shown as the "NONE" entry.
            If btn.HotKeyChar = "" Then
                btn.HotKeyChar = "NONE"
            End If

            Dim iCboxIndx As Integer = -1
            ' Trimmed and upper-cased before the lookup, so " f5 " is searched as "F5". A result
            ' of -1 means no such entry, and the combo keeps its current selection.
            iCboxIndx = cbox_HotKeyValue.FindStringExact(btn.HotKeyChar.Trim.ToUpper)
            If iCboxIndx >= 0 Then
                cbox_HotKeyValue.SelectedIndex = iCboxIndx
            End If
        End If
    End Sub

    ''' <summary>
    ''' Needs at least one configured server; otherwise a notice is shown and nothing is enabled
    ''' here. Transitions and ease-in curves go into one list, and only when both collections are
    ''' non-empty. If either is empty, the list stays empty, the content groups are not enabled by
    ''' this handler, and the port is not set.
    ''' </summary>
    Private Sub diaRemoteBuilder_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        If Not glob_RemoteServersCollection Is Nothing Then
            If Not glob_RemoteServersCollection.Servers Is Nothing Then
                If glob_RemoteServersCollection.Servers.Length > 0 Then
                    If Not glob_Transitions Is Nothing And Not glob_EaseinCurves Is Nothing Then
                        If glob_Transitions.Count > 0 And glob_EaseinCurves.Count > 0 Then
                            Dim sTrans As String

                            For Each sTrans In glob_Transitions
                                If sTrans <> "" Then
                                    lstTransitions.Items.Add(sTrans)
                                End If
                            Next

                            For Each sTrans In glob_EaseinCurves
                                If sTrans <> "" Then
                                    lstTransitions.Items.Add(sTrans)
                                End If
                            Next
                            ' When the pending name matches no row, nothing becomes selected, and
                            ' setupRemoteClipOptions later falls back to the first row.
                            If _PendingTransitionName <> "" Then lstTransitions.SelectedItem = _PendingTransitionName

                            mygbox_CONTENT.Enabled = True
                            mygbox_SURFACES.Enabled = True
                            mygbx_MediaType.Enabled = True


                            ' Expects a setting shaped like "TCP:port". For example, "tcp:2000 "
                            ' trims and upper-cases to "TCP:2000", splits to {"TCP","2000"} and
                            ' gives port 2000. Any other shape, including an extra colon, falls
                            ' back to 1001, as does a non-numeric part after the colon.
                            ' This block runs only when both the transition and ease-in lists are
                            ' non-empty; otherwise RemotePort is left as the client had it.
                            If glob_ProgramSettings.RemoteTCPPort <> "" And glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Contains("TCP") Then
                                Dim sPort As String() = glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Split(CChar(":"))
                                If Not sPort Is Nothing Then
                                    If sPort.Length = 2 Then
                                        Dim iPort As Integer
                                        If Not sPort(1) Is Nothing AndAlso Integer.TryParse(sPort(1), iPort) Then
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
                        End If
                    End If
                Else
                    ' The notice is modal over this dialog. It is disposed afterwards because a
                    ' form shown with ShowDialog is not disposed when it closes.
                    If Not Me Is Nothing Then
                        If Me.IsDisposed = False Then
                            Dim nomsg As New diaMsgBox("Remote server IP has not been setup. Enter the Server Name or IP in System Settings", "No Remote Setup!",
                                                        True, True, False, True, False, 1.0, diaMsgBox.FontSize.Font_16)
                            nomsg.ShowDialog(Me)
                            If Not nomsg Is Nothing Then
                                nomsg.Dispose()
                                nomsg = Nothing
                            End If
                        End If
                    End If
                End If
            Else
                ' Same notice for a collection whose Servers array is Nothing.
                Dim nomsg As New diaMsgBox("Remote server IP has not been setup. Enter the Server Name or IP in System Settings", "No Remote Setup!",
                                            True, True, False, True, False, 1.0, diaMsgBox.FontSize.Font_16)
                nomsg.ShowDialog(Me)
                If Not nomsg Is Nothing Then
                    nomsg.Dispose()
                    nomsg = Nothing
                End If
            End If
        Else
            If Not Me Is Nothing Then
                If Me.IsDisposed = False Then
                    Dim nomsg As New diaMsgBox("Remote server IP has not been setup. Enter the Server Name or IP in System Settings", "No Remote Setup!",
                                                True, True, False, True, False, 1.0, diaMsgBox.FontSize.Font_16)
                    nomsg.ShowDialog(Me)
                    If Not nomsg Is Nothing Then
                        nomsg.Dispose()
                        nomsg = Nothing
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Null entries and entries missing a name or an IP are skipped. Because of that, row positions
    ''' need not match array positions, which is why the IP is read back from the row text. Both
    ''' lists receive identical rows in the same order.
    ''' </summary>
    Private Sub LoadRemoteServers()
        If Not glob_RemoteServersCollection Is Nothing Then
            If Not glob_RemoteServersCollection.Servers Is Nothing Then
                If glob_RemoteServersCollection.Servers.Length > 0 Then
                    Dim iIndx As Integer

                    For iIndx = 0 To glob_RemoteServersCollection.Servers.Length - 1
                        If Not glob_RemoteServersCollection.Servers(iIndx) Is Nothing Then
                            If glob_RemoteServersCollection.Servers(iIndx).ServerIPAddress <> "" And glob_RemoteServersCollection.Servers(iIndx).ServerName <> "" Then
                                ' Every row has the "Name : IP" shape, which ServerIPFromRow and
                                ' the EndsWith search in LoadExistingRemoteBtn depend on.
                                lstPrimaryServers.Items.Add(glob_RemoteServersCollection.Servers(iIndx).ServerName & " : " & glob_RemoteServersCollection.Servers(iIndx).ServerIPAddress)
                                lstBackupServers.Items.Add(glob_RemoteServersCollection.Servers(iIndx).ServerName & " : " & glob_RemoteServersCollection.Servers(iIndx).ServerIPAddress)
                            End If
                        End If
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the text after the last " : ". For "Main : srv2", the separator is at index 4, and 4
    ''' + 3 = 7 gives "srv2". Using the last separator keeps a name that itself contains " : " from
    ''' cutting the result short.
    ''' </summary>
    Private Function ServerIPFromRow(ByVal sRow As String) As String
        Return sRow.Substring(sRow.LastIndexOf(" : ", StringComparison.Ordinal) + 3)
    End Function

    ''' <summary>
    ''' A selection enables fetching and testing. A cleared selection (index -1) leaves the last IP
    ''' and the enabled buttons unchanged.
    ''' </summary>
    Private Sub lstPrimaryServers_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstPrimaryServers.SelectedIndexChanged
        If lstPrimaryServers.SelectedIndex > -1 Then
            ' The IP is read back from the row text, which LoadRemoteServers writes as
            ' "Name : IP", so skipped server entries do not shift the result.
            _SelectedPrimaryServerIP = ServerIPFromRow(lstPrimaryServers.Items(lstPrimaryServers.SelectedIndex).ToString)
            btnRequestMedia.Enabled = True
            btnRequestSurfaces.Enabled = True
            btnTestRemoteCommand.Enabled = True
        End If
    End Sub

    Private Sub lstBackupServers_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstBackupServers.SelectedIndexChanged
        If lstBackupServers.SelectedIndex > -1 Then
            ' Same rule as the primary list: the IP is read back from the row text.
            _SelectedBackupServerIP = ServerIPFromRow(lstBackupServers.Items(lstBackupServers.SelectedIndex).ToString)
        End If
        ' This runs even when the selection was cleared. A backup equal to the primary is refused
        ' by dropping the selection and clearing the field. Setting SelectedIndex here raises this
        ' handler again; the backup field is now empty, so with a primary chosen the comparison
        ' fails and it stops.
        If _SelectedBackupServerIP.Trim = _SelectedPrimaryServerIP.Trim Then
            lstBackupServers.SelectedIndex = -1
            _SelectedBackupServerIP = ""
        End If
    End Sub

    ''' <summary>
    ''' Fetches the media names of the checked type into lstMEDIA. The list is cleared first, so a
    ''' failed request leaves it empty rather than stale. The client fills the passed List. With no
    ''' type radio checked, the list is cleared and nothing is requested.
    ''' </summary>
    Private Sub btnRequestMedia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRequestMedia.Click
        If _SelectedPrimaryServerIP.Trim <> "" Then
            _Rem.PrimaryRemoteIPAddress = _SelectedPrimaryServerIP.Trim
            _Rem.BackupRemoteIPAddress = _SelectedBackupServerIP.Trim
            lstMEDIA.Items.Clear()
            Dim iIndx As Integer
            Dim iMedia As New List(Of String)
            If rbtn_AUDIO.Checked = True Then
                If _Rem.RequestAudio(iMedia) = True Then
                    For iIndx = 0 To iMedia.Count - 1
                        lstMEDIA.Items.Add(iMedia(iIndx))
                    Next
                End If
            ElseIf rbtn_BUGS.Checked = True Then
                If _Rem.RequestBugs(iMedia) = True Then
                    For iIndx = 0 To iMedia.Count - 1
                        lstMEDIA.Items.Add(iMedia(iIndx))
                    Next
                End If
            ElseIf rbtn_Clips.Checked = True Then
                If _Rem.RequestClips(iMedia) = True Then
                    For iIndx = 0 To iMedia.Count - 1
                        lstMEDIA.Items.Add(iMedia(iIndx))
                    Next
                End If
            ElseIf rbtn_VideoPL.Checked = True Then
                If _Rem.RequestVideoPlaylist(iMedia) = True Then
                    For iIndx = 0 To iMedia.Count - 1
                        lstMEDIA.Items.Add(iMedia(iIndx))
                    Next
                End If
            ElseIf rbtn_BugPL.Checked = True Then
                If _Rem.RequestBugPlaylist(iMedia) = True Then
                    For iIndx = 0 To iMedia.Count - 1
                        lstMEDIA.Items.Add(iMedia(iIndx))
                    Next
                End If
            ElseIf rbtn_AudioPL.Checked = True Then
                If _Rem.RequestAudioPlaylist(iMedia) = True Then
                    For iIndx = 0 To iMedia.Count - 1
                        lstMEDIA.Items.Add(iMedia(iIndx))
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for display surfaces. The list is emptied even when the request fails.
    ''' </summary>
    Private Sub btnRequestSurfaces_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRequestSurfaces.Click
        If _SelectedPrimaryServerIP.Trim <> "" Then
            _Rem.PrimaryRemoteIPAddress = _SelectedPrimaryServerIP.Trim
            _Rem.BackupRemoteIPAddress = _SelectedBackupServerIP.Trim
            lstSURFACES.Items.Clear()
            Dim iIndx As Integer
            Dim iSurfaces As New List(Of String)
            If _Rem.RequestSurfaces(iSurfaces) = True Then
                For iIndx = 0 To iSurfaces.Count - 1
                    lstSURFACES.Items.Add(iSurfaces(iIndx))
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the control state into rco. As a side effect, it selects the first row of the media,
    ''' transition and surface lists when none is selected; the test handlers and the OK handler
    ''' rely on this. If no resize radio is checked, ResizeOption keeps the value rco already had.
    ''' It returns True on every path.
    ''' </summary>
    Private Function setupRemoteClipOptions(ByRef rco As ucExternalCntrl_TCP.clsRemoteClipOption) As Boolean
        Dim sFilePath As String = ""
        Dim sTransition As String = ""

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

        If rb_resize_Stretch.Checked = True Then
            rco.ResizeOption = ResizeType.Stretch
        ElseIf rb_resize_Zoom.Checked = True Then
            rco.ResizeOption = ResizeType.Zoom
        ElseIf rb_resize_ZoomCrop.Checked = True Then
            rco.ResizeOption = ResizeType.ZoomCrop
        End If

        ' Fixed for every command built here: start at once, audio on, no rewind.
        rco.AutoStart = True
        rco.AudioEnabled = True
        rco.AutoRewind = False

        ' For example, two media rows with none selected makes row 0 selected and its text the
        ' path. An empty list gives an empty path.
        If lstMEDIA.SelectedIndex >= 0 Then
            sFilePath = lstMEDIA.Items(lstMEDIA.SelectedIndex).ToString.Trim
        ElseIf lstMEDIA.SelectedIndex < 0 And lstMEDIA.Items.Count > 0 Then
            lstMEDIA.SelectedIndex = 0
            sFilePath = lstMEDIA.Items(0).ToString.Trim
        Else
            sFilePath = ""
        End If

        rco.FilePath = sFilePath

        If lstTransitions.SelectedIndex >= 0 Then
            sTransition = lstTransitions.Items(lstTransitions.SelectedIndex).ToString.Trim
        ElseIf lstTransitions.SelectedIndex < 0 And lstTransitions.Items.Count > 0 Then
            lstTransitions.SelectedIndex = 0
            sTransition = lstTransitions.Items(0).ToString.Trim
        Else
            ' Reached only when the transition list is empty, which happens when the Shown handler
            ' did not fill it.
            sTransition = "Crossfade"
        End If

        rco.TransitionName = sTransition

        If lstSURFACES.SelectedIndex >= 0 Then
            rco.sTargetSurfaceName = lstSURFACES.Items(lstSURFACES.SelectedIndex).ToString.Trim
        ElseIf lstSURFACES.SelectedIndex < 0 And lstSURFACES.Items.Count > 0 Then
            lstSURFACES.SelectedIndex = 0
            rco.sTargetSurfaceName = lstSURFACES.Items(0).ToString.Trim
        Else
            rco.sTargetSurfaceName = ""
        End If

        Return True
    End Function

    ''' <summary>
    ''' Each test opens a connection with argument 1, sends one command and closes. When
    ''' OpenConnection returns False, nothing is sent. setupRemoteClipOptions has just selected
    ''' first rows, so the selection checks fail only when a list is empty. Playlist plays need no
    ''' selection. btnStopTest is enabled whenever a primary is set, even if nothing was sent.
    ''' </summary>
    Private Sub btnTestRemoteCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTestRemoteCommand.Click
        If _SelectedPrimaryServerIP.Trim <> "" Then
            _Rem.PrimaryRemoteIPAddress = _SelectedPrimaryServerIP.Trim
            _Rem.BackupRemoteIPAddress = _SelectedBackupServerIP.Trim

            Dim remoteoptions As New ucExternalCntrl_TCP.clsRemoteClipOption
            setupRemoteClipOptions(remoteoptions)

            If rbtn_PLAY.Checked = True Then
                If rbtn_Clips.Checked = True Then
                    'if we need to test a play video command
                    If lstMEDIA.SelectedIndex >= 0 And lstSURFACES.SelectedIndex >= 0 Then
                        If _Rem.OpenConnection(1) = True Then
                            _Rem.PlayVideoOrImage(remoteoptions)
                            _Rem.CloseConnection()
                        End If
                    End If
                ElseIf rbtn_BUGS.Checked = True Then
                    'if we need to test a play bug command
                    If lstMEDIA.SelectedIndex >= 0 And lstSURFACES.SelectedIndex >= 0 Then
                        If _Rem.OpenConnection(1) = True Then
                            _Rem.PlayBug(remoteoptions)
                            _Rem.CloseConnection()
                        End If
                    End If
                ElseIf rbtn_AUDIO.Checked = True Then
                    'if we need to test a play audio command
                    If lstMEDIA.SelectedIndex >= 0 Then
                        If _Rem.OpenConnection(1) = True Then
                            _Rem.PlayAudio(remoteoptions)
                            _Rem.CloseConnection()
                        End If
                    End If
                ElseIf rbtn_VideoPL.Checked = True Then
                    'if we need to test a play videoPL  command
                    If _Rem.OpenConnection(1) = True Then
                        _Rem.PLAY_VideoPlaylist(remoteoptions)
                        _Rem.CloseConnection()
                    End If
                ElseIf rbtn_BugPL.Checked = True Then
                    'if we need to test a play bugPL  command
                    If _Rem.OpenConnection(1) = True Then
                        _Rem.PLAY_BugPlaylist(remoteoptions)
                        _Rem.CloseConnection()
                    End If
                ElseIf rbtn_AudioPL.Checked = True Then
                    'if we need to test a play audioPL  command
                    If _Rem.OpenConnection(1) = True Then
                        _Rem.PLAY_AudioPlaylist(remoteoptions)
                        _Rem.CloseConnection()
                    End If
                End If
            ElseIf rbtn_STOP.Checked = True Then
                ' Only the clip, bug and audio types have a stop branch here; with any playlist
                ' type checked, nothing is sent.
                remoteoptions.FilePath = ""

                If rbtn_Clips.Checked = True Then
                    ' The layer is taken from rbtn_BG here, overriding the value
                    ' setupRemoteClipOptions read from rbtn_FG.
                    If rbtn_BG.Checked = True Then
                        'if we need to test a stop video command on BG
                        remoteoptions.BGLayer = True
                    Else
                        'if we need to test a stop video command on FG
                        remoteoptions.BGLayer = False
                    End If
                    If _Rem.OpenConnection(1) = True Then
                        _Rem.StopVideoOrImage(remoteoptions)
                        _Rem.CloseConnection()
                    End If
                ElseIf rbtn_BUGS.Checked = True Then
                    'if we need to test a stop Bug command
                    If _Rem.OpenConnection(1) = True Then
                        _Rem.StopBug(remoteoptions)
                        _Rem.CloseConnection()
                    End If
                ElseIf rbtn_AUDIO.Checked = True Then
                    'if we need to test a stop Audio command
                    If _Rem.OpenConnection(1) = True Then
                        _Rem.StopAudio()
                        _Rem.CloseConnection()
                    End If
                End If
            End If

            btnStopTest.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Undoes a PLAY test for clips, bugs and audio by sending the matching stop command. In STOP
    ''' mode or for playlists it sends nothing. The options are rebuilt from the current controls,
    ''' so choosing another surface after the test makes the stop go to that surface.
    ''' </summary>
    Private Sub btnStopTest_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnStopTest.Click
        If _SelectedPrimaryServerIP.Trim <> "" Then
            _Rem.PrimaryRemoteIPAddress = _SelectedPrimaryServerIP.Trim
            _Rem.BackupRemoteIPAddress = _SelectedBackupServerIP.Trim
            Dim remoteoptions As New ucExternalCntrl_TCP.clsRemoteClipOption
            setupRemoteClipOptions(remoteoptions)

            If rbtn_PLAY.Checked = True Then
                If rbtn_Clips.Checked = True Then
                    'stop the tested video
                    If lstMEDIA.SelectedIndex >= 0 And lstSURFACES.SelectedIndex >= 0 Then
                        If _Rem.OpenConnection(1) = True Then
                            _Rem.StopVideoOrImage(remoteoptions)
                            _Rem.CloseConnection()
                        End If
                    End If
                ElseIf rbtn_BUGS.Checked = True Then
                    'stop the tested bug
                    If lstMEDIA.SelectedIndex >= 0 And lstSURFACES.SelectedIndex >= 0 Then
                        If _Rem.OpenConnection(1) = True Then
                            _Rem.StopBug(remoteoptions)
                            _Rem.CloseConnection()
                        End If
                    End If
                ElseIf rbtn_AUDIO.Checked = True Then
                    'stop the tested audio
                    If lstMEDIA.SelectedIndex >= 0 Then
                        If _Rem.OpenConnection(1) = True Then
                            _Rem.StopAudio()
                            _Rem.CloseConnection()
                        End If
                    End If
                End If

            End If

        End If
    End Sub

    ''' <summary>
    ''' Handles only rbtn_PLAY's event, which fires both when it becomes checked and when it becomes
    ''' unchecked, so both radios are read. STOP disables content, looping and closing, forces Clips
    ''' and disables the playlist types. PLAY enables them again.
    ''' </summary>
    Private Sub rbtn_PLAY_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtn_PLAY.CheckedChanged
        If rbtn_STOP.Checked = True Then
            mygbox_CONTENT.Enabled = False
            mygbox_Looping.Enabled = False
            mygbox_CLOSING.Enabled = False
            ' Forcing Clips raises the media-type handler, which empties lstMEDIA.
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
    ''' Shared by all six type radios. A switch raises it for the radio that loses the check and for
    ''' the one that gains it, so the media list is emptied on every change. Audio types need no
    ''' surface, so the surface request is disabled for them. For bugs, only the closing and resize
    ''' groups are disabled; the layer group is left as it was.
    ''' </summary>
    Private Sub rbtn_VideoPL_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtn_Clips.CheckedChanged, rbtn_AUDIO.CheckedChanged, rbtn_BUGS.CheckedChanged, rbtn_BugPL.CheckedChanged, rbtn_AudioPL.CheckedChanged, rbtn_VideoPL.CheckedChanged
        lstMEDIA.Items.Clear()
        If rbtn_AUDIO.Checked = True Or rbtn_AudioPL.Checked = True Then
            btnRequestSurfaces.Enabled = False
        Else
            btnRequestSurfaces.Enabled = True
        End If

        If rbtn_BUGS.Checked = True Or rbtn_BugPL.Checked = True Then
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
    ''' Assembles the button to save from rco plus the radios. In PLAY mode, the source path is the
    ''' chosen file. In STOP mode, it becomes a label: STOP on Clips, background layer, surface
    ''' "Main" gives "Stop BG Main", and STOP on audio gives "Stop Audio".
    ''' </summary>
    Private Sub PostNewButton(ByVal rco As ucExternalCntrl_TCP.clsRemoteClipOption)
        Dim nBtn As New clsMediaButton
        nBtn.Remote_PrimaryIP = _SelectedPrimaryServerIP
        nBtn.Remote_BackupIP = _SelectedBackupServerIP


        If rco IsNot Nothing Then
            nBtn.ShowOnBackgroundLayer = rco.BGLayer
            nBtn.LoopMedia = rco.Looping
            nBtn.AutoCloseAtEnd = rco.AutoClose
            nBtn.AutoStart = True
            nBtn.RenderAudio = True
            nBtn.Remote_SurfaceName = rco.sTargetSurfaceName
            nBtn.TransitionName = rco.TransitionName
            nBtn.ResizeMethod = rco.ResizeOption

        End If
        ' LoadExistingRemoteBtn matches exactly these two words when the button is edited again.
        If rbtn_STOP.Checked = True Then
            nBtn.Remote_Command = "STOP"
            nBtn.SRC_Path = "STOP"
        Else
            nBtn.Remote_Command = "PLAY"
            nBtn.SRC_Path = rco.FilePath
        End If
        If rbtn_AUDIO.Checked = True Then
            nBtn.SRC_Type = clsMediaButton.SRCTypes.RemoteAudio
            If rbtn_STOP.Checked = True Then
                nBtn.SRC_Path = "Stop Audio"

            Else
                nBtn.SRC_Path = nBtn.SRC_Path

            End If

        ElseIf rbtn_BUGS.Checked = True Then
            nBtn.SRC_Type = clsMediaButton.SRCTypes.RemoteBug
            If rbtn_STOP.Checked = True Then
                nBtn.SRC_Path = "Stop Bug " & rco.sTargetSurfaceName.ToString
            Else
                nBtn.SRC_Path = nBtn.SRC_Path
            End If
        ElseIf rbtn_Clips.Checked = True Then
            nBtn.SRC_Type = clsMediaButton.SRCTypes.RemoteClip
            If rbtn_STOP.Checked = True Then
                If rco.BGLayer = True Then
                    nBtn.SRC_Path = "Stop BG " & rco.sTargetSurfaceName.ToString
                Else
                    nBtn.SRC_Path = "Stop FG " & rco.sTargetSurfaceName.ToString
                End If
            Else
                nBtn.SRC_Path = nBtn.SRC_Path
            End If
        ElseIf rbtn_VideoPL.Checked = True Then
            nBtn.SRC_Type = clsMediaButton.SRCTypes.RemoteVideoPlaylist
            If rbtn_STOP.Checked = True Then
                If rco.BGLayer = True Then
                    nBtn.SRC_Path = "Stop BG " & rco.sTargetSurfaceName.ToString
                Else
                    nBtn.SRC_Path = "Stop FG " & rco.sTargetSurfaceName.ToString
                End If
            Else
                nBtn.SRC_Path = nBtn.SRC_Path
            End If
        ElseIf rbtn_BugPL.Checked = True Then
            nBtn.SRC_Type = clsMediaButton.SRCTypes.RemoteBugPlaylist
            If rbtn_STOP.Checked = True Then
                If rco.BGLayer = True Then
                    nBtn.SRC_Path = "Stop BG " & rco.sTargetSurfaceName.ToString
                Else
                    nBtn.SRC_Path = "Stop FG " & rco.sTargetSurfaceName.ToString
                End If
            Else
                nBtn.SRC_Path = nBtn.SRC_Path
            End If
        ElseIf rbtn_AudioPL.Checked = True Then
            nBtn.SRC_Type = clsMediaButton.SRCTypes.RemoteAudioPlaylist
            If rbtn_STOP.Checked = True Then
                If rco.BGLayer = True Then
                    nBtn.SRC_Path = "Stop BG " & rco.sTargetSurfaceName.ToString
                Else
                    nBtn.SRC_Path = "Stop FG " & rco.sTargetSurfaceName.ToString
                End If
            Else
                nBtn.SRC_Path = nBtn.SRC_Path
            End If
        End If

        ' The slot number, and for an edit the description and GUID, are carried over from the
        ' button being replaced. When btnExisting is Nothing, the description and GUID keep their
        ' defaults.
        nBtn.ButtonItemNumber = _uiMediaBtnIndex
        If btnExisting IsNot Nothing Then
            nBtn.ButtonDescription = btnExisting.ButtonDescription
            nBtn.ButtonGUID = btnExisting.ButtonGUID
        End If
        ' Stored trimmed and upper-cased, the form LoadExistingRemoteBtn searches for. No
        ' selection stores "NONE".
        If cbox_HotKeyValue.SelectedIndex >= 0 Then
            nBtn.HotKeyChar = cbox_HotKeyValue.Items(cbox_HotKeyValue.SelectedIndex).ToString.ToUpper.Trim
        Else
            nBtn.HotKeyChar = "NONE"
        End If
        glob_ButtonAvailable(nBtn, True)
        frmUI.RefreshCurrentTabOnly() 'Update UI with new button if need be

        nBtn = Nothing
        Exit Sub
    End Sub

 
    ''' <summary>
    ''' With no slot index, nothing can be saved, so the dialog closes as Cancel.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        If _uiMediaBtnIndex < 0 Then
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
            Exit Sub
        End If

        Dim remoteoptions As New ucExternalCntrl_TCP.clsRemoteClipOption
        setupRemoteClipOptions(remoteoptions)
        ' setupRemoteClipOptions has just selected the first zone if any exist. So this is false
        ' only when the zone list is empty and the type is not audio. In that case nothing is
        ' saved and the dialog closes as Cancel.
        If lstSURFACES.SelectedIndex >= 0 Or rbtn_AUDIO.Checked = True Or rbtn_AudioPL.Checked = True Then
            PostNewButton(remoteoptions)
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Else
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        End If

        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


    ''' <summary>
    ''' Selects the "NONE" entry, which PostNewButton then stores as the hot key.
    ''' </summary>
    Private Sub btnClearHotKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearHotKey.Click
        cbox_HotKeyValue.SelectedItem = "NONE"
    End Sub
End Class
