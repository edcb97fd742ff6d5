' Builds or edits a media button that sends play or stop commands to a remote playout server
' through a TCP client. On Load it fills the primary and backup server lists from the global
' server collection and picks the page's button at _uiMediaBtnIndex. On Shown it fills the
' transitions, reads the port from program settings and pushes that button's settings into the
' controls, so those lists must already be filled. The selected servers give the addresses the
' client uses to fetch media and surface names and to send test commands. setupRemoteClipOptions
' turns the controls into a clip-option object that the test buttons and PostNewButton read, and
' OK posts the finished button to the global store and refreshes the current tab.
Imports System.IO
Imports IxmeVik.ucExternalCntrl_TCP


Public Class diaRemoteBuilder

    ''' <summary>
    ''' One client serves every request from this dialog. Each handler sets the client's primary and
    ''' backup addresses from the current selections just before it connects, so the client keeps no
    ''' server choice of its own between calls. Its port may be set in the Shown handler.
    ''' </summary>
    Private _Rem As New clsExternalControlClient

    ''' <summary>
    ''' Has no Handles clause; the OK logic that posts a button is in Button1_Click.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub diaRemoteBuilder_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Drops the dialog's reference to the shared client when the form closes.
        If _Rem IsNot Nothing Then _Rem = Nothing
    End Sub

    Private Sub diaRemoteBuilder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Servers are listed before the button is looked up. The button's settings go into the
        ' controls later, in the Shown handler, once the transition list has also been filled.
        Me.LoadRemoteServers()
        Me.LoadButton()
    End Sub

    ''' <summary>
    ''' Picks btnExisting from the global button page when _uiMediaBtnIndex names a slot within the
    ''' page's MediaButtons array. A button of any of the seven remote source types is kept. Any
    ''' other type sets btnExisting to Nothing, so OK builds a button with nothing copied over. When
    ''' the index is negative or out of range, btnExisting keeps the blank button it was created
    ''' with.
    ''' </summary>
    Private Sub LoadButton()
        If _uiMediaBtnIndex >= 0 Then
            If glob_ButtonPage IsNot Nothing AndAlso glob_ButtonPage.MediaButtons IsNot Nothing AndAlso glob_ButtonPage.MediaButtons.Length > _uiMediaBtnIndex Then
                If glob_ButtonPage.MediaButtons(_uiMediaBtnIndex).SRC_Type = clsMediaButton.SRCTypes.RemoteAudio Or _
                    glob_ButtonPage.MediaButtons(_uiMediaBtnIndex).SRC_Type = clsMediaButton.SRCTypes.RemoteAudioPlaylist Or _
                    glob_ButtonPage.MediaButtons(_uiMediaBtnIndex).SRC_Type = clsMediaButton.SRCTypes.RemoteBug Or _
                    glob_ButtonPage.MediaButtons(_uiMediaBtnIndex).SRC_Type = clsMediaButton.SRCTypes.RemoteBugPlaylist Or _
                    glob_ButtonPage.MediaButtons(_uiMediaBtnIndex).SRC_Type = clsMediaButton.SRCTypes.RemoteClip Or _
                    glob_ButtonPage.MediaButtons(_uiMediaBtnIndex).SRC_Type = clsMediaButton.SRCTypes.RemoteLinkItem Or _
                    glob_ButtonPage.MediaButtons(_uiMediaBtnIndex).SRC_Type = clsMediaButton.SRCTypes.RemoteVideoPlaylist Then

                    btnExisting = glob_ButtonPage.MediaButtons(_uiMediaBtnIndex)
                Else
                    btnExisting = Nothing
                End If
            End If
        End If
    End Sub

#Region " New Button "

    ''' <summary>
    ''' Button whose settings seed the controls. Its description, GUID, schedule, subscriptions and
    ''' swatch are carried into the saved button. It starts as a new blank button, and LoadButton
    ''' may replace it or set it to Nothing.
    ''' </summary>
    Public btnExisting As New clsMediaButton
    ''' <summary>
    ''' Slot on the button page being edited, set by the caller before the form loads. Any negative
    ''' value, including the -255 default, means no slot: LoadButton looks up nothing, and OK closes
    ''' with Cancel without posting.
    ''' </summary>
    Public _uiMediaBtnIndex As Integer = -255
    ''' <summary>
    ''' Copies a saved remote button into the controls. It returns early, leaving the later controls
    ''' untouched, if the command is neither PLAY nor STOP (compared upper-cased) or the type has no
    ''' radio button. The command and media-type radio buttons are set first because their
    ''' CheckedChanged handlers clear lstSURFACES and lstMEDIA. The saved media path and surface are
    ''' added only afterwards, so those clears cannot wipe them.
    ''' </summary>
    Private Sub LoadExistingRemoteBtn(ByVal btn As clsMediaButton)
        If btn IsNot Nothing AndAlso _
            (btn.SRC_Type = clsMediaButton.SRCTypes.RemoteAudioPlaylist Or _
            btn.SRC_Type = clsMediaButton.SRCTypes.RemoteAudio Or _
            btn.SRC_Type = clsMediaButton.SRCTypes.RemoteBug Or _
            btn.SRC_Type = clsMediaButton.SRCTypes.RemoteBugPlaylist Or _
            btn.SRC_Type = clsMediaButton.SRCTypes.RemoteClip Or _
            btn.SRC_Type = clsMediaButton.SRCTypes.RemoteLinkItem Or _
            btn.SRC_Type = clsMediaButton.SRCTypes.RemoteVideoPlaylist) Then
            '
            'Load the Remote Command type:
            If btn.Remote_Command.ToUpper = "PLAY" Then
                Me.rbtn_PLAY.Checked = True
            ElseIf btn.Remote_Command.ToUpper = "STOP" Then
                Me.rbtn_STOP.Checked = True
            Else
                Exit Sub    'EXIT if the command is not an expected value
            End If
            '
            '
            'Load the Media Type:
            If btn.SRC_Type = clsMediaButton.SRCTypes.RemoteClip Then
                Me.rbtn_Clips.Checked = True
            ElseIf btn.SRC_Type = clsMediaButton.SRCTypes.RemoteBug Then
                Me.rbtn_BUGS.Checked = True
            ElseIf btn.SRC_Type = clsMediaButton.SRCTypes.RemoteAudio Then
                Me.rbtn_AUDIO.Checked = True
            ElseIf btn.SRC_Type = clsMediaButton.SRCTypes.RemoteVideoPlaylist Then
                Me.rbtn_VideoPL.Checked = True
            ElseIf btn.SRC_Type = clsMediaButton.SRCTypes.RemoteBugPlaylist Then
                Me.rbtn_BugPL.Checked = True
            ElseIf btn.SRC_Type = clsMediaButton.SRCTypes.RemoteAudioPlaylist Then
                Me.rbtn_AudioPL.Checked = True
            ElseIf btn.SRC_Type = clsMediaButton.SRCTypes.RemoteLinkItem Then
                Me.rbtn_LinkItems.Checked = True
            Else
                Exit Sub    'EXIT if the media type is not implemented
            End If
            '
            '
            '
            'Load the Primary Server:
            Dim idx As Integer = -1
            Dim found As Boolean = False
            ' Saved buttons hold the server name (see PostNewButton), while list items read "Name
            ' : Address". The StartsWith test matches that name, and the EndsWith test matches an
            ' address stored instead. For example, a saved "Studio" selects the item "Studio : X",
            ' and the separator keeps it from matching "Studio2 : Y".
            If btn.Remote_PrimaryIP <> "" AndAlso Me.lstPrimaryServers.Items.Count > 0 Then
                For idx = 0 To Me.lstPrimaryServers.Items.Count - 1
                    If Me.lstPrimaryServers.Items(idx).ToString.StartsWith(btn.Remote_PrimaryIP & " : ") OrElse Me.lstPrimaryServers.Items(idx).ToString.EndsWith(" : " & btn.Remote_PrimaryIP) Then
                        found = True
                        Exit For
                    End If
                Next idx
                ' When the loop ends without a match, idx is left at Items.Count, so found alone
                ' decides whether a row is selected. Selecting a row raises the selection handler,
                ' which records that server.
                If found And idx >= 0 Then
                    Me.lstPrimaryServers.SelectedIndex = idx
                End If
            End If
            '
            'Load the Backup Server:
            idx = -1
            found = False
            ' Same matching for the backup list. Selecting a row runs the backup handler, which
            ' clears the selection again if it equals the primary picked just above.
            If btn.Remote_BackupIP <> "" AndAlso Me.lstBackupServers.Items.Count > 0 Then
                For idx = 0 To Me.lstBackupServers.Items.Count - 1
                    If Me.lstBackupServers.Items(idx).ToString.StartsWith(btn.Remote_BackupIP & " : ") OrElse Me.lstBackupServers.Items(idx).ToString.EndsWith(" : " & btn.Remote_BackupIP) Then
                        found = True
                        Exit For
                    End If
                Next idx
                If found And idx >= 0 Then
                    Me.lstBackupServers.SelectedIndex = idx
                End If
            End If
            '
            If btn.TransitionName <> "" Then
                Me.lstTransitions.SelectedItem = btn.TransitionName
            Else
                ' A button saved without a transition falls back to Crossfade, the same default
                ' setupRemoteClipOptions uses when the list is empty.
                Me.lstTransitions.SelectedItem = "Crossfade"
            End If
            '
            If btn.ShowOnBackgroundLayer = True Then
                ' Layer, loop and auto-close are each shown as a pair of radio buttons, set so
                ' that exactly one of each pair is checked.
                Me.rbtn_BG.Checked = True
                Me.rbtn_FG.Checked = False
            Else
                Me.rbtn_BG.Checked = False
                Me.rbtn_FG.Checked = True
            End If

            If btn.LoopMedia = True Then
                Me.rbtn_LoopTrue.Checked = True
                Me.rbtn_LoopFalse.Checked = False
            Else
                Me.rbtn_LoopTrue.Checked = False
                Me.rbtn_LoopFalse.Checked = True
            End If
            Me.rbtn_AutoClose_TRUE.Checked = btn.AutoCloseAtEnd
            Me.rbtn_AutoClose_FALSE.Checked = Not btn.AutoCloseAtEnd
            '
            If btn.ResizeMethod = _ResizeOptions._Stretch Then
                Me.rb_resize_Stretch.Checked = True
                Me.rb_resize_Zoom.Checked = False
                Me.rb_resize_ZoomCrop.Checked = False
            ElseIf btn.ResizeMethod = _ResizeOptions._AutoZoom Then
                Me.rb_resize_Stretch.Checked = False
                Me.rb_resize_Zoom.Checked = True
                Me.rb_resize_ZoomCrop.Checked = False
            ElseIf btn.ResizeMethod = _ResizeOptions._ZoomAndCrop Then
                Me.rb_resize_Stretch.Checked = False
                Me.rb_resize_Zoom.Checked = False
                Me.rb_resize_ZoomCrop.Checked = True
            Else
                Me.rb_resize_Stretch.Checked = True
                Me.rb_resize_Zoom.Checked = False
                Me.rb_resize_ZoomCrop.Checked = False
            End If
            '
            'Load the Media File:
            If btn.Remote_Command.ToUpper = "PLAY" Then
                ' In PLAY mode the saved path becomes the only item in the cleared media list. It
                ' is not selected here, but setupRemoteClipOptions selects row 0 when nothing is
                ' selected.
                Me.lstMEDIA.Items.Add(btn.SRC_Path.ToString)
                Me.btnRequestMedia.Enabled = True
            ElseIf btn.Remote_Command.ToUpper = "STOP" Then
                ' A stop button has no media, so the list stays empty and fetching media is
                ' disabled.
                Me.lstMEDIA.Items.Clear()
                Me.btnRequestMedia.Enabled = False
            Else
                Exit Sub    'EXIT if the command is not an expected value
            End If
            '
            '
            'Load the Surface:
            Me.lstSURFACES.Items.Add(btn.Remote_SurfaceName.ToString)
            Me.btnRequestSurfaces.Enabled = True
            '
            '
            'Load the HotKey:
            If btn.HotKeyChar = "" Then btn.HotKeyChar = "NONE"
            Dim idxHotKey As Integer = -1
            ' FindStringExact matches a whole item, ignoring case.
            idxHotKey = Me.cbox_HotKeyValue.FindStringExact(btn.HotKeyChar.Trim.ToUpper)
            If idxHotKey >= 0 Then Me.cbox_HotKeyValue.SelectedIndex = idxHotKey
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Runs after Load has listed the servers. It fills the transitions, enables the content,
    ''' surface and media-type groups, sets the port and loads the existing button only when the
    ''' collection has at least one server and both the transition and ease-in curve lists are
    ''' non-empty. With servers present but either list empty, it returns having done nothing, and
    ''' the groups keep their designer state. With no servers, it shows a setup message instead.
    ''' </summary>
    Private Sub diaRemoteBuilder_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        If glob_RemoteServersCollection IsNot Nothing Then
            If glob_RemoteServersCollection.Servers IsNot Nothing Then
                If glob_RemoteServersCollection.Servers.Length > 0 Then
                    If glob_Transitions IsNot Nothing And glob_EaseinCurves IsNot Nothing Then
                        If glob_Transitions.Count > 0 And glob_EaseinCurves.Count > 0 Then
                            ' Transitions and ease-in curves share one list, with the transitions
                            ' first; empty names are skipped.
                            For Each s As String In glob_Transitions
                                If s <> "" Then Me.lstTransitions.Items.Add(s)
                            Next
                            For Each s As String In glob_EaseinCurves
                                If s <> "" Then Me.lstTransitions.Items.Add(s)
                            Next
                            '
                            Me.mygbox_CONTENT.Enabled = True
                            Me.mygbox_SURFACES.Enabled = True
                            Me.mygbx_MediaType.Enabled = True

                            ' The setting is read as "TCP:port" after trimming and upper-casing.
                            ' For "tcp:5000" the split gives "TCP" and "5000", so RemotePort
                            ' becomes 5000. For "TCP:abc" TryParse fails and 1001 is used. A value
                            ' with no colon, or with more than one, leaves the port untouched.
                            If glob_ProgramSettings.RemoteTCPPort <> "" And glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Contains("TCP") Then
                                Dim sPort As String() = glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Split(CChar(":"))
                                If sPort IsNot Nothing AndAlso sPort.Length = 2 AndAlso sPort(1) IsNot Nothing Then
                                    Try
                                        If Not Integer.TryParse(sPort(1), Me._Rem.RemotePort) Then
                                            Me._Rem.RemotePort = 1001
                                        End If
                                    Catch ex As Exception
                                        Me._Rem.RemotePort = 1001
                                    End Try
                                End If
                            End If
                            ' Loading the button last means the server, transition and hot-key
                            ' lists are already filled when its values are matched against them.
                            Me.LoadExistingRemoteBtn(btnExisting)
                            Exit Sub
                        End If
                    End If
                Else
                    If Not Me Is Nothing And Not Me.IsDisposed Then
                        Dim diaMsg As New diaMsgBox("Remote server IP has not been setup. Enter the Server Name or IP in System Settings", "No Remote Setup!", True, True, False, True, False, 1.0, IxmeVik.diaMsgBox.FontSize.Font_16)
                        diaMsg.ShowDialog(Me)
                        If diaMsg IsNot Nothing Then diaMsg.Dispose()
                    End If
                End If
            Else
                ' A collection whose Servers array is Nothing gets the same setup message as an
                ' empty or missing collection.
                Dim diaMsg As New diaMsgBox("Remote server IP has not been setup. Enter the Server Name or IP in System Settings", "No Remote Setup!", True, True, False, True, False, 1.0, IxmeVik.diaMsgBox.FontSize.Font_16)
                diaMsg.ShowDialog(Me)
                If diaMsg IsNot Nothing Then diaMsg.Dispose()
            End If
        Else
            If Not Me Is Nothing And Not Me.IsDisposed Then
                Dim diaMsg As New diaMsgBox("Remote server IP has not been setup. Enter the Server Name or IP in System Settings", "No Remote Setup!", True, True, False, True, False, 1.0, IxmeVik.diaMsgBox.FontSize.Font_16)
                diaMsg.ShowDialog(Me)
                If diaMsg IsNot Nothing Then diaMsg.Dispose()
            End If
        End If
    End Sub

#Region " Target Servers "

    ''' <summary>
    ''' The client connects to the addresses from the selected rows. PostNewButton stores the names
    ''' on the button as its primary and backup server. An empty string means no selection.
    ''' </summary>
    Private _SelectedPrimaryServerIP As String = ""
    Private _SelectedPrimaryServerName As String = ""
    Private _SelectedBackupServerIP As String = ""
    Private _SelectedBackupServerName As String = ""
    ''' <summary>
    ''' Adds "Name : Address" to both lists, in the same order, for every server that is not Nothing
    ''' and has both a name and an address. Skipped entries make list rows differ from array
    ''' indexes, which ServerIndexForRow undoes.
    ''' </summary>
    Private Sub LoadRemoteServers()
        If glob_RemoteServersCollection IsNot Nothing Then
            If glob_RemoteServersCollection.Servers IsNot Nothing Then
                If glob_RemoteServersCollection.Servers.Length > 0 Then
                    For i As Integer = 0 To (glob_RemoteServersCollection.Servers.Length - 1)
                        If glob_RemoteServersCollection.Servers(i) IsNot Nothing Then
                            If glob_RemoteServersCollection.Servers(i).ServerIPAddress <> "" And glob_RemoteServersCollection.Servers(i).ServerName <> "" Then
                                Me.lstPrimaryServers.Items.Add(glob_RemoteServersCollection.Servers(i).ServerName & " : " & glob_RemoteServersCollection.Servers(i).ServerIPAddress)
                                Me.lstBackupServers.Items.Add(glob_RemoteServersCollection.Servers(i).ServerName & " : " & glob_RemoteServersCollection.Servers(i).ServerIPAddress)
                            End If
                        End If
                    Next
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Finds the array index of the server shown at a list row by counting the servers that pass
    ''' LoadRemoteServers' filter. With Servers = {A, Nothing, C}, row 1 skips index 1 and returns
    ''' 2. If the count never reaches the row, the row number itself is returned.
    ''' </summary>
    Private Function ServerIndexForRow(ByVal row As Integer) As Integer
        Dim n As Integer = -1
        For i As Integer = 0 To (glob_RemoteServersCollection.Servers.Length - 1)
            If glob_RemoteServersCollection.Servers(i) IsNot Nothing Then
                If glob_RemoteServersCollection.Servers(i).ServerIPAddress <> "" And glob_RemoteServersCollection.Servers(i).ServerName <> "" Then
                    n += 1
                    If n = row Then Return i
                End If
            End If
        Next
        Return row
    End Function
    Private Sub lstPrimaryServers_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstPrimaryServers.SelectedIndexChanged
        If Me.lstPrimaryServers.SelectedIndex > -1 Then
            ' The list row is mapped back to its server by counting the servers that
            ' LoadRemoteServers added, in the same order.
            Dim iSrv As Integer = Me.ServerIndexForRow(Me.lstPrimaryServers.SelectedIndex)
            _SelectedPrimaryServerIP = glob_RemoteServersCollection.Servers(iSrv).ServerIPAddress
            _SelectedPrimaryServerName = glob_RemoteServersCollection.Servers(iSrv).ServerName
            '
            Me.btnRequestMedia.Enabled = True
            Me.btnRequestSurfaces.Enabled = True
            Me.btnTestRemoteCommand.Enabled = True
        End If
    End Sub
    Private Sub lstBackupServers_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstBackupServers.SelectedIndexChanged
        If Me.lstBackupServers.SelectedIndex > -1 Then
            ' Uses the same row-to-server mapping as the primary list, since both lists were
            ' filled identically.
            Dim iSrv As Integer = Me.ServerIndexForRow(Me.lstBackupServers.SelectedIndex)
            Me._SelectedBackupServerIP = glob_RemoteServersCollection.Servers(iSrv).ServerIPAddress
            Me._SelectedBackupServerName = glob_RemoteServersCollection.Servers(iSrv).ServerName
        End If
        ' A backup that matches the primary is rejected. Setting SelectedIndex to -1 raises this
        ' handler again; there the comparison still matches, so it only clears the backup again. This
        ' check also runs when no backup row is selected.
        If Me._SelectedBackupServerIP.Trim = Me._SelectedPrimaryServerIP.Trim Then
            Me.lstBackupServers.SelectedIndex = -1
            Me._SelectedBackupServerIP = ""
            Me._SelectedBackupServerName = ""
        End If
    End Sub

#End Region


    Private _ObjectsEnabled As Boolean = True
    ''' <summary>
    ''' Fills the clip options passed in from the current controls and always returns True. Layer,
    ''' loop and auto-close are read from their radio pairs. Resize keeps the object's own value
    ''' when none of its three buttons is checked. For the media, transition and surface lists it
    ''' takes the selected item, or selects row 0 and takes it when the list has items but no
    ''' selection. Because of that, later SelectedIndex checks in the callers pass whenever a list
    ''' is not empty.
    ''' </summary>
    Private Function setupRemoteClipOptions(ByRef rco As ucExternalCntrl_TCP.clsRemoteClipOption) As Boolean
        Dim s_ClipPath As String = ""
        Dim s_TransitionName As String = ""
        '
        '
        '
        If Me.rbtn_FG.Checked Then
            rco.BGLayer = False
        Else
            rco.BGLayer = True
        End If
        '
        If Me.rbtn_LoopTrue.Checked Then
            rco.Looping = True
        Else
            rco.Looping = False
        End If
        '
        If Me.rbtn_AutoClose_TRUE.Checked Then
            rco.AutoClose = True
        Else
            rco.AutoClose = False
        End If
        '
        If Me.rb_resize_Stretch.Checked Then
            rco.ResizeOption = _ResizeOptions._Stretch
        ElseIf Me.rb_resize_Zoom.Checked Then
            rco.ResizeOption = _ResizeOptions._AutoZoom
        ElseIf Me.rb_resize_ZoomCrop.Checked Then
            rco.ResizeOption = _ResizeOptions._ZoomAndCrop
        End If
        '
        rco.AutoStart = True
        rco.AudioEnabled = True
        rco.AutoRewind = False
        '
        '
        If Me.lstMEDIA.SelectedIndex >= 0 Then
            s_ClipPath = Me.lstMEDIA.Items(Me.lstMEDIA.SelectedIndex).ToString.Trim
        ElseIf Me.lstMEDIA.SelectedIndex < 0 And Me.lstMEDIA.Items.Count > 0 Then
            Me.lstMEDIA.SelectedIndex = 0
            s_ClipPath = Me.lstMEDIA.Items(0).ToString.Trim
        Else
            s_ClipPath = ""
        End If
        rco.FilePath = s_ClipPath
        '
        '
        If Me.lstTransitions.SelectedIndex >= 0 Then
            s_TransitionName = Me.lstTransitions.Items(Me.lstTransitions.SelectedIndex).ToString.Trim
        ElseIf Me.lstTransitions.SelectedIndex < 0 And Me.lstTransitions.Items.Count > 0 Then
            Me.lstTransitions.SelectedIndex = 0
            s_TransitionName = Me.lstTransitions.Items(0).ToString.Trim
        Else
            ' With an empty transition list the name falls back to Crossfade.
            s_TransitionName = "Crossfade"
        End If
        rco.TransitionName = s_TransitionName
        '
        '
        '
        If Me.lstSURFACES.SelectedIndex >= 0 Then
            rco.sTargetSurfaceName = Me.lstSURFACES.Items(Me.lstSURFACES.SelectedIndex).ToString.Trim
        ElseIf Me.lstSURFACES.SelectedIndex < 0 And Me.lstSURFACES.Items.Count > 0 Then
            Me.lstSURFACES.SelectedIndex = 0
            rco.sTargetSurfaceName = Me.lstSURFACES.Items(0).ToString.Trim
        Else
            ' An empty surface list sends an empty surface name.
            rco.sTargetSurfaceName = ""
        End If
        '
        Return True
    End Function
    ''' <summary>
    ''' Sends the built command straight to the server once, without saving a button. Each branch
    ''' opens a connection, sends one command and closes it; if OpenConnection returns False,
    ''' nothing is sent and nothing is reported. Clips and bugs need a media row and a surface row,
    ''' and audio needs only a media row. Playlists and link items are sent with whatever path the
    ''' options hold. Nothing happens without a primary server.
    ''' </summary>
    Private Sub btnTestRemoteCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTestRemoteCommand.Click
        If Me._SelectedPrimaryServerIP.Trim <> "" Then
            _Rem.PrimaryRemoteIPAddress = Me._SelectedPrimaryServerIP.Trim
            _Rem.BackupRemoteIPAddress = Me._SelectedBackupServerIP.Trim
            Dim rco As New ucExternalCntrl_TCP.clsRemoteClipOption
            ' Must run before the selection checks below, because it selects row 0 of any
            ' non-empty list.
            Me.setupRemoteClipOptions(rco)
            '
            If Me.rbtn_PLAY.Checked Then
                '
                If Me.rbtn_Clips.Checked Then
                    If Me.lstMEDIA.SelectedIndex >= 0 And Me.lstSURFACES.SelectedIndex >= 0 Then
                        If _Rem.OpenConnection(1) Then
                            _Rem.PlayVideoOrImage(rco)
                            _Rem.CloseConnection()
                        End If
                    End If
                ElseIf Me.rbtn_BUGS.Checked Then
                    If Me.lstMEDIA.SelectedIndex >= 0 And Me.lstSURFACES.SelectedIndex >= 0 Then
                        If _Rem.OpenConnection(1) Then
                            _Rem.PlayBug(rco)
                            _Rem.CloseConnection()
                        End If
                    End If
                ElseIf Me.rbtn_AUDIO.Checked Then
                    If Me.lstMEDIA.SelectedIndex >= 0 Then
                        If _Rem.OpenConnection(1) Then
                            _Rem.PlayAudio(rco)
                            _Rem.CloseConnection()
                        End If
                    End If
                ElseIf Me.rbtn_VideoPL.Checked Then

                    If _Rem.OpenConnection(1) Then
                        ' Playlist and link-item plays check no media or surface row; the options
                        ' are sent as built.
                        _Rem.PLAY_VideoPlaylist(rco)
                        _Rem.CloseConnection()
                    End If
                ElseIf Me.rbtn_BugPL.Checked Then

                    If _Rem.OpenConnection(1) Then
                        _Rem.PLAY_BugPlaylist(rco)
                        _Rem.CloseConnection()
                    End If
                ElseIf Me.rbtn_AudioPL.Checked Then

                    If _Rem.OpenConnection(1) Then
                        _Rem.PLAY_AudioPlaylist(rco)
                        _Rem.CloseConnection()
                    End If
                    '
                ElseIf Me.rbtn_LinkItems.Checked Then
                    If _Rem.OpenConnection(1) Then
                        _Rem.PLAY_LinkItem(rco)
                        _Rem.CloseConnection()
                    End If
                End If
                '
            ElseIf Me.rbtn_STOP.Checked Then
                ' Stop commands carry no file path. In STOP mode only clips, bugs and audio send
                ' anything; the playlist and link-item types fall through.
                rco.FilePath = ""
                If Me.rbtn_Clips.Checked Then
                    ' Here the layer is read from the BG button, whereas setupRemoteClipOptions
                    ' read it from the FG button; the two agree unless neither is checked.
                    If Me.rbtn_BG.Checked Then rco.BGLayer = True Else rco.BGLayer = False
                    If _Rem.OpenConnection(1) Then
                        _Rem.StopVideoOrImage(rco)
                        _Rem.CloseConnection()
                    End If
                ElseIf Me.rbtn_BUGS.Checked Then
                    If _Rem.OpenConnection(1) Then
                        _Rem.StopBug(rco)
                        _Rem.CloseConnection()
                    End If
                ElseIf Me.rbtn_AUDIO.Checked Then
                    If _Rem.OpenConnection(1) Then
                        _Rem.StopAudio()
                        _Rem.CloseConnection()
                    End If
                End If
            End If
            '
            Me.btnStopTest.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Stops a PLAY test for clips, bugs or audio, using the same options and selection checks as
    ''' the test button. In STOP mode, and for the playlist and link-item types, it sends nothing.
    ''' </summary>
    Private Sub btnStopTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStopTest.Click
        If Me._SelectedPrimaryServerIP.Trim <> "" Then
            _Rem.PrimaryRemoteIPAddress = Me._SelectedPrimaryServerIP.Trim
            _Rem.BackupRemoteIPAddress = Me._SelectedBackupServerIP.Trim
            Dim rco As New ucExternalCntrl_TCP.clsRemoteClipOption
            Me.setupRemoteClipOptions(rco)
            '
            If Me.rbtn_PLAY.Checked Then
                '
                If Me.rbtn_Clips.Checked Then
                    If Me.lstMEDIA.SelectedIndex >= 0 And Me.lstSURFACES.SelectedIndex >= 0 Then
                        If _Rem.OpenConnection(1) Then
                            _Rem.StopVideoOrImage(rco)
                            _Rem.CloseConnection()
                            Exit Sub
                        End If
                    End If
                ElseIf Me.rbtn_BUGS.Checked Then
                    If Me.lstMEDIA.SelectedIndex >= 0 And Me.lstSURFACES.SelectedIndex >= 0 Then
                        If _Rem.OpenConnection(1) Then
                            _Rem.StopBug(rco)
                            _Rem.CloseConnection()
                            Exit Sub
                        End If
                    End If
                ElseIf Me.rbtn_AUDIO.Checked Then
                    If Me.lstMEDIA.SelectedIndex >= 0 Then
                        If _Rem.OpenConnection(1) Then
                            _Rem.StopAudio()
                            _Rem.CloseConnection()
                        End If
                    End If
                End If
                '
            End If
        End If
    End Sub
    ''' <summary>
    ''' Only rbtn_PLAY is wired, but its CheckedChanged fires both when it gains and when it loses
    ''' its check, so both modes are handled here. STOP disables content, looping and closing,
    ''' forces the Clips type and disables the three playlist types. Setting rbtn_Clips also raises
    ''' the media-type handler, which clears lstMEDIA. Surfaces are cleared in both modes because
    ''' the STOP list starts with an extra _ALL_ entry.
    ''' </summary>
    Private Sub rbtn_PLAY_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtn_PLAY.CheckedChanged
        If Me.rbtn_STOP.Checked Then
            Me.mygbox_CONTENT.Enabled = False
            Me.mygbox_Looping.Enabled = False
            Me.mygbox_CLOSING.Enabled = False
            Me.rbtn_Clips.Checked = True
            Me.rbtn_VideoPL.Enabled = False
            Me.rbtn_BugPL.Enabled = False
            Me.rbtn_AudioPL.Enabled = False
            Me.lstSURFACES.Items.Clear()
            Me.btnRequestMedia.Enabled = False
        ElseIf Me.rbtn_PLAY.Checked Then
            Me.mygbox_CONTENT.Enabled = True
            Me.mygbox_Looping.Enabled = True
            Me.mygbox_CLOSING.Enabled = True
            Me.rbtn_VideoPL.Enabled = True
            Me.rbtn_BugPL.Enabled = True
            Me.rbtn_AudioPL.Enabled = True
            Me.lstSURFACES.Items.Clear()
            Me.btnRequestMedia.Enabled = True
        End If
        '
    End Sub
    ''' <summary>
    ''' Runs for all seven media types, firing for the button losing its check and for the one
    ''' gaining it, so media fetched for one type never stays listed under another. Audio, audio
    ''' playlists and link items take no surface, so surface requests are disabled for them. Bugs,
    ''' bug playlists and link items disable the closing and resize groups; other types re-enable
    ''' those along with the layer group.
    ''' </summary>
    Private Sub rbtn_VideoPL_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtn_Clips.CheckedChanged, rbtn_BUGS.CheckedChanged, rbtn_AUDIO.CheckedChanged, rbtn_VideoPL.CheckedChanged, rbtn_BugPL.CheckedChanged, rbtn_AudioPL.CheckedChanged, rbtn_LinkItems.CheckedChanged
        Me.lstMEDIA.Items.Clear()
        If Me.rbtn_AUDIO.Checked Or Me.rbtn_AudioPL.Checked Or Me.rbtn_LinkItems.Checked Then
            Me.btnRequestSurfaces.Enabled = False
        Else
            Me.btnRequestSurfaces.Enabled = True
        End If
        '
        If Me.rbtn_BUGS.Checked Or Me.rbtn_BugPL.Checked Or Me.rbtn_LinkItems.Checked Then
            Me.mygbox_CLOSING.Enabled = False
            Me.mygbox_Resize.Enabled = False
        Else
            Me.mygboX_Layer.Enabled = True
            Me.mygboX_Layer.Enabled = True
            Me.mygbox_CLOSING.Enabled = True
            Me.mygbox_Resize.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Builds a new clsMediaButton from the options and radio buttons, hands it to
    ''' glob_ButtonAvailable and refreshes the current tab. The server names, not the addresses, are
    ''' stored in Remote_PrimaryIP and Remote_BackupIP, and LoadExistingRemoteBtn matches them back
    ''' against the list items. A fresh button is always built; fields the dialog does not edit are
    ''' copied from btnExisting, so an edit keeps them.
    ''' </summary>
    Private Sub PostNewButton(ByVal rco As ucExternalCntrl_TCP.clsRemoteClipOption)
        Dim btn As New clsMediaButton
        btn.Remote_PrimaryIP = _SelectedPrimaryServerName
        btn.Remote_BackupIP = _SelectedBackupServerName
        '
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
        '
        If Me.rbtn_STOP.Checked Then
            ' STOP is a placeholder path, which is replaced per type below for every type except
            ' link items.
            btn.Remote_Command = "STOP"
            btn.SRC_Path = "STOP"
        Else
            btn.Remote_Command = "PLAY"
            btn.SRC_Path = rco.FilePath
        End If
        '
        If Me.rbtn_AUDIO.Checked Then
            ' Each type's STOP branch replaces the placeholder with a label built from the layer
            ' and surface. For example, a clip on the background layer of surface Main becomes
            ' "Stop BG Main", and audio, having no surface, becomes "Stop Audio". PLAY keeps
            ' rco.FilePath.
            btn.SRC_Type = clsMediaButton.SRCTypes.RemoteAudio
            If Me.rbtn_STOP.Checked Then
                btn.SRC_Path = "Stop Audio"
            Else
                btn.SRC_Path = btn.SRC_Path
            End If
        ElseIf Me.rbtn_BUGS.Checked Then
            btn.SRC_Type = clsMediaButton.SRCTypes.RemoteBug
            If Me.rbtn_STOP.Checked Then
                btn.SRC_Path = "Stop Bug " & rco.sTargetSurfaceName.ToString
            Else
                btn.SRC_Path = btn.SRC_Path
            End If
        ElseIf Me.rbtn_Clips.Checked Then
            btn.SRC_Type = clsMediaButton.SRCTypes.RemoteClip
            If Me.rbtn_STOP.Checked Then
                If rco.BGLayer Then
                    btn.SRC_Path = "Stop BG " & rco.sTargetSurfaceName.ToString
                Else
                    btn.SRC_Path = "Stop FG " & rco.sTargetSurfaceName.ToString
                End If
            Else
                btn.SRC_Path = btn.SRC_Path
            End If
        ElseIf Me.rbtn_VideoPL.Checked Then
            btn.SRC_Type = clsMediaButton.SRCTypes.RemoteVideoPlaylist
            If Me.rbtn_STOP.Checked Then
                If rco.BGLayer Then
                    btn.SRC_Path = "Stop BG " & rco.sTargetSurfaceName.ToString
                Else
                    btn.SRC_Path = "Stop FG " & rco.sTargetSurfaceName.ToString
                End If
            Else
                btn.SRC_Path = btn.SRC_Path
            End If
        ElseIf Me.rbtn_BugPL.Checked Then
            btn.SRC_Type = clsMediaButton.SRCTypes.RemoteBugPlaylist
            If Me.rbtn_STOP.Checked Then
                If rco.BGLayer Then
                    btn.SRC_Path = "Stop BG " & rco.sTargetSurfaceName.ToString
                Else
                    btn.SRC_Path = "Stop FG " & rco.sTargetSurfaceName.ToString
                End If
            Else
                btn.SRC_Path = btn.SRC_Path
            End If
        ElseIf Me.rbtn_AudioPL.Checked Then
            btn.SRC_Type = clsMediaButton.SRCTypes.RemoteAudioPlaylist
            If Me.rbtn_STOP.Checked Then
                If rco.BGLayer Then
                    btn.SRC_Path = "Stop BG " & rco.sTargetSurfaceName.ToString
                Else
                    btn.SRC_Path = "Stop FG " & rco.sTargetSurfaceName.ToString
                End If
            Else
                btn.SRC_Path = btn.SRC_Path
            End If
        ElseIf Me.rbtn_LinkItems.Checked Then
            btn.SRC_Type = clsMediaButton.SRCTypes.RemoteLinkItem
            btn.SRC_Path = btn.SRC_Path
        End If
        '
        btn.ButtonItemNumber = _uiMediaBtnIndex

        ' The slot number was set on the button just above. The copied fields keep an edited
        ' button's identity, schedule, subscriptions and colour. When btnExisting is Nothing, the
        ' new button keeps its own values for them.
        If btnExisting IsNot Nothing Then
            btn.ButtonDescription = btnExisting.ButtonDescription
            btn.ButtonGUID = btnExisting.ButtonGUID
            If btnExisting.ButtonSchedule IsNot Nothing Then btn.ButtonSchedule = btnExisting.ButtonSchedule
            btn.RTD1_Subscription = btnExisting.RTD1_Subscription
            btn.RTD2_Subscription = btnExisting.RTD2_Subscription
            btn.RTD3_Subscription = btnExisting.RTD3_Subscription
            btn.RTD4_Subscription = btnExisting.RTD4_Subscription
            btn.UserSelectedColorSwatch = btnExisting.UserSelectedColorSwatch
        End If
        '
        '
        '                                        HOT KEY
        '
        If Me.cbox_HotKeyValue.SelectedIndex >= 0 Then
            ' The hot key is stored upper-cased and trimmed. With no selection it becomes NONE,
            ' the same value LoadExistingRemoteBtn looks up for a button without one.
            btn.HotKeyChar = Me.cbox_HotKeyValue.Items(Me.cbox_HotKeyValue.SelectedIndex).ToString.ToUpper.Trim
        Else
            btn.HotKeyChar = "NONE"
        End If
        '
        '
        glob_ButtonAvailable(btn, True)
        '
        '
        frmUI.RefreshCurrentTabOnly()
        '        
        btn = Nothing
    End Sub

    ''' <summary>
    ''' Saves only when a slot was given and a surface is chosen, except for audio, audio playlists
    ''' and link items, which need none. setupRemoteClipOptions runs first and selects row 0 of a
    ''' non-empty surface list, so any listed surface passes the check. A refused save still closes
    ''' the form, with Cancel as the result.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If Me._uiMediaBtnIndex < 0 Then
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
            Exit Sub
        End If
        '
        Dim rco As New ucExternalCntrl_TCP.clsRemoteClipOption
        Me.setupRemoteClipOptions(rco)
        '
        If Me.lstSURFACES.SelectedIndex >= 0 Or Me.rbtn_AUDIO.Checked Or Me.rbtn_AudioPL.Checked Or Me.rbtn_LinkItems.Checked Then
            Me.PostNewButton(rco)
            Me.DialogResult = DialogResult.OK
        Else
            Me.DialogResult = DialogResult.Cancel
        End If
        '
        Me.Close()
    End Sub

    ''' <summary>
    ''' Wired to btnCancel; closes the form without posting anything.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnClearHotKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearHotKey.Click
        ' Selecting by value takes effect only if the combo box holds a NONE item.
        Me.cbox_HotKeyValue.SelectedItem = "NONE"
    End Sub


    ''' <summary>
    ''' The media type is read before the await, and the list is filled only if that type is
    ''' still selected when the reply arrives.
    ''' </summary>
    Private Async Sub btnRequestMedia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRequestMedia.Click
        If Me._SelectedPrimaryServerIP.Trim <> "" Then
            _Rem.PrimaryRemoteIPAddress = Me._SelectedPrimaryServerIP.Trim
            _Rem.BackupRemoteIPAddress = Me._SelectedBackupServerIP.Trim
            '
            Me.lstMEDIA.Items.Clear()
            ' The client fills aMedia. Because the list was cleared first, a failed request or a
            ' type switch during the await leaves it empty.
            Dim aMedia As New List(Of String)
            If Me.rbtn_AUDIO.Checked Then
                If (Await _Rem.RequestAudioAsync(aMedia)) AndAlso Me.rbtn_AUDIO.Checked Then
                    For i As Integer = 0 To (aMedia.Count - 1)
                        Me.lstMEDIA.Items.Add(aMedia(i))
                    Next
                End If
            ElseIf Me.rbtn_BUGS.Checked Then
                If (Await _Rem.RequestBugsAsync(aMedia)) AndAlso Me.rbtn_BUGS.Checked Then
                    For i As Integer = 0 To (aMedia.Count - 1)
                        Me.lstMEDIA.Items.Add(aMedia(i))
                    Next
                End If
            ElseIf Me.rbtn_Clips.Checked Then
                If (Await _Rem.RequestClipsAsync(aMedia)) AndAlso Me.rbtn_Clips.Checked Then
                    For i As Integer = 0 To (aMedia.Count - 1)
                        Me.lstMEDIA.Items.Add(aMedia(i))
                    Next
                End If
            ElseIf Me.rbtn_VideoPL.Checked Then
                If (Await _Rem.RequestVideoPlaylistAsync(aMedia)) AndAlso Me.rbtn_VideoPL.Checked Then
                    For i As Integer = 0 To (aMedia.Count - 1)
                        Me.lstMEDIA.Items.Add(aMedia(i))
                    Next
                End If
            ElseIf Me.rbtn_BugPL.Checked Then
                If (Await _Rem.RequestBugPlaylistAsync(aMedia)) AndAlso Me.rbtn_BugPL.Checked Then
                    For i As Integer = 0 To (aMedia.Count - 1)
                        Me.lstMEDIA.Items.Add(aMedia(i))
                    Next
                End If
            ElseIf Me.rbtn_AudioPL.Checked Then
                If (Await _Rem.RequestAudioPlaylistAsync(aMedia)) AndAlso Me.rbtn_AudioPL.Checked Then
                    For i As Integer = 0 To (aMedia.Count - 1)
                        Me.lstMEDIA.Items.Add(aMedia(i))
                    Next
                End If
            ElseIf Me.rbtn_LinkItems.Checked Then
                If (Await _Rem.RequestLinkItemsAsync(aMedia)) AndAlso Me.rbtn_LinkItems.Checked Then
                    For i As Integer = 0 To (aMedia.Count - 1)
                        Me.lstMEDIA.Items.Add(aMedia(i))
                    Next
                End If
            End If
            '

        End If
    End Sub

    ''' <summary>
    ''' Lists the surfaces the server reports. In STOP mode _ALL_ is added first, so it stays at row
    ''' 0 even if the request fails. In PLAY mode a failed request leaves the list empty.
    ''' </summary>
    Private Async Sub btnRequestSurfaces_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRequestSurfaces.Click
        If Me._SelectedPrimaryServerIP.Trim <> "" Then
            _Rem.PrimaryRemoteIPAddress = Me._SelectedPrimaryServerIP.Trim
            _Rem.BackupRemoteIPAddress = Me._SelectedBackupServerIP.Trim
            '
            Me.lstSURFACES.Items.Clear()
            If Me.rbtn_STOP.Checked Then Me.lstSURFACES.Items.Add("_ALL_")
            Dim aSurfs As New List(Of String)
            If Await _Rem.RequestSurfacesAsync(aSurfs) Then
                For i As Integer = 0 To (aSurfs.Count - 1)
                    Me.lstSURFACES.Items.Add(aSurfs(i))
                Next
            End If
        End If
    End Sub

End Class
