Imports System.Threading
Imports System.ComponentModel
Imports System.Management
Imports System.Web
Imports WebSocketSharp
Imports System.Data.OleDb
Imports System.Data.Common
Imports System.Environment
Imports Microsoft.Win32
Partial Public Class frmUI
    Inherits System.Windows.Forms.Form

#Region "    External Control Event Handling (includes 2nd program running on other pc)"
    ''' <summary>
    ''' Maps the command's target surface name to a player index and pauses either that one player
    ''' or every player. A result of -1 means no match and does nothing. When called off the UI
    ''' thread, the single-player path re-posts this same method with the same cls. On that second
    ''' call, on the UI thread, InvokeRequired is False and the pause runs directly. The
    ''' all-displays path instead posts one small lambda per player.
    ''' </summary>
    Private Sub PauseMedia_Sub(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
        If ucPlayCntrl Is Nothing Then Exit Sub
        If cls Is Nothing Then Exit Sub
        ' -1 means the name matched nothing. -255 means all displays. Any other value is used as
        ' an index into ucPlayCntrl and is bounds-checked below.
        Dim idx As Integer = LegacyRemoteDisplayIndexOrDisplayName(cls.sTargetSurfaceName)
        If idx <> -1 Then
            If idx = -255 Then 'all displays
                Dim iz As Integer = 0
                For iz = 0 To ucPlayCntrl.Length - 1
                    If ucPlayCntrl(iz) IsNot Nothing Then
                        If mvp.InvokeRequired Then
                            If Displays IsNot Nothing Then
                                ' Off the UI thread, a player is only paused if Displays also has
                                ' an entry at the same index. The direct branch below does not
                                ' make this check.
                                If Displays.Length > iz Then
                                    Try
                                        ' iz is declared outside the loop, so every lambda would
                                        ' share that one variable. Because BeginInvoke runs the
                                        ' lambdas later, they would all see the final value (for
                                        ' example 3 with three players). Copying it into iD gives
                                        ' each lambda its own index.
                                        Dim iD As Integer = iz
                                        ' BeginInvoke only queues the work, so this method returns
                                        ' before any player is actually paused.
                                        Me.BeginInvoke(Sub()
                                                           ' BGLayer picks the background video layer.
                                                           ' Otherwise the foreground layer is paused.
                                                           If cls.BGLayer Then
                                                               ucPlayCntrl(iD).PauseBGV()
                                                           Else
                                                               ucPlayCntrl(iD).PauseFGV()
                                                           End If
                                                       End Sub)
                                    Catch ex As Exception
                                        ' The message is read into a local and dropped, so a
                                        ' failed post has no further effect.
                                        If ex IsNot Nothing Then
                                            Dim sstatus As String = ex.Message
                                        End If
                                    End Try
                                End If
                            End If
                        Else
                            If cls.BGLayer Then
                                ucPlayCntrl(iz).PauseBGV()
                            Else
                                ucPlayCntrl(iz).PauseFGV()
                            End If
                        End If
                    End If
                Next
                ' Without this exit, the -255 value would fall into the single-index code below.
                Exit Sub
            End If
            ' Index must be below the array length. For example, with 2 players, idx 2 is ignored.
            If ucPlayCntrl.Length > idx Then
                If ucPlayCntrl(idx) IsNot Nothing Then
                    If mvp.InvokeRequired Then
                        ' Re-entry through the delegate keeps all player calls on the UI thread.
                        Dim Update_Dele As New PauseMedia_Delegate(AddressOf PauseMedia_Sub)
                        Try
                            Me.BeginInvoke(Update_Dele, New Object() {cls})
                        Catch ex As Exception
                            If ex IsNot Nothing Then
                                Dim sstatus As String = ex.Message
                            End If
                        End Try
                    Else
                        If cls.BGLayer Then
                            ucPlayCntrl(idx).PauseBGV()
                        Else
                            ucPlayCntrl(idx).PauseFGV()
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' One handler serves both TCP control instances. Both the null check here and the one in
    ''' PauseMedia_Sub stop on an empty player array.
    ''' </summary>
    Private Sub UcExternalCntrl_TCP1_PauseVideoCommand(cls As ucExternalCntrl_TCP.clsRemoteClipOption) Handles UcExternalCntrl_TCP1.PauseVideoCommand, UcExternalCntrl_TCP2.PauseVideoCommand
        'Pause a Video
        If ucPlayCntrl Is Nothing Then Exit Sub

        PauseMedia_Sub(cls)

    End Sub
    ''' <summary>
    ''' Same dispatch as PauseMedia_Sub (-1 ignored, -255 all players, otherwise one bounds-checked
    ''' index), but it stops the chosen layer. The False argument is passed unchanged to StopBGV and
    ''' StopFGV.
    ''' </summary>
    Private Sub StopMedia_Sub(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
        If cls IsNot Nothing Then
            If ucPlayCntrl Is Nothing Then Exit Sub
            Dim idx As Integer = LegacyRemoteDisplayIndexOrDisplayName(cls.sTargetSurfaceName)
            If idx <> -1 Then
                If idx = -255 Then 'all displays
                    Dim iz As Integer = 0
                    For iz = 0 To ucPlayCntrl.Length - 1
                        If ucPlayCntrl(iz) IsNot Nothing Then
                            If mvp.InvokeRequired Then
                                If Displays IsNot Nothing Then
                                    If Displays.Length > iz Then
                                        Try
                                            ' A per-iteration copy, so each queued lambda stops
                                            ' its own player rather than the loop's final index.
                                            Dim iD As Integer = iz
                                            Me.BeginInvoke(Sub()
                                                               If cls.BGLayer Then
                                                                   ucPlayCntrl(iD).StopBGV(False)
                                                               Else
                                                                   ucPlayCntrl(iD).StopFGV(False)
                                                               End If
                                                           End Sub)
                                        Catch ex As Exception
                                            If ex IsNot Nothing Then
                                                Dim sstatus = ex.Message
                                            End If
                                        End Try
                                    End If
                                End If
                            Else
                                If cls.BGLayer Then
                                    ucPlayCntrl(iz).StopBGV(False)
                                Else
                                    ucPlayCntrl(iz).StopFGV(False)
                                End If
                            End If
                        End If

                    Next
                    ' Ends the all-displays case so the single-index branch is not also tried.
                    Exit Sub
                End If
                If ucPlayCntrl.Length > idx Then
                    If ucPlayCntrl(idx) IsNot Nothing Then
                        If mvp.InvokeRequired Then
                            ' Off the UI thread, this method re-posts itself with the same cls and
                            ' performs the stop on that second pass.
                            Dim Update_Dele As New StopMedia_Delegate(AddressOf StopMedia_Sub)
                            Try
                                Me.BeginInvoke(Update_Dele, New Object() {cls})
                            Catch ex As Exception
                            End Try
                        Else
                            If cls.BGLayer Then
                                ucPlayCntrl(idx).StopBGV(False)
                            Else
                                ucPlayCntrl(idx).StopFGV(False)
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Forwards stop commands from either TCP control. The lookup and thread handling happen in
    ''' StopMedia_Sub.
    ''' </summary>
    Private Sub UcExternalCntrl_TCP1_StopAllCommand(cls As ucExternalCntrl_TCP.clsRemoteClipOption) Handles UcExternalCntrl_TCP1.StopVideoCommand, UcExternalCntrl_TCP2.StopVideoCommand
        'Stop a Video
        If ucPlayCntrl Is Nothing Then Exit Sub
        StopMedia_Sub(cls)
    End Sub
    ''' <summary>
    ''' Hides the background or foreground bug overlay on one player or on all of them. It uses the
    ''' same -1, -255 and index rules as the pause and stop methods.
    ''' </summary>
    Private Sub StopBug_Sub(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
        ' cls is read here before its null check below. The StopBugCommand handler rejects a null
        ' cls before calling in.
        Dim idx As Integer = LegacyRemoteDisplayIndexOrDisplayName(cls.sTargetSurfaceName)
        If idx <> -1 Then
            If cls IsNot Nothing Then
                If ucPlayCntrl Is Nothing Then Exit Sub
                If idx = -255 Then 'stop bug all displays
                    Dim iz As Integer = 0
                    For iz = 0 To ucPlayCntrl.Length - 1
                        If ucPlayCntrl(iz) IsNot Nothing Then
                            If ucPlayCntrl(iz) IsNot Nothing Then
                                If mvp.InvokeRequired Then
                                    If Displays IsNot Nothing Then
                                        If Displays.Length > iz Then
                                            Try
                                                ' Copied so each queued lambda targets the player
                                                ' from its own loop pass.
                                                Dim iD As Integer = iz
                                                Me.BeginInvoke(Sub()
                                                                   If cls.BGLayer Then
                                                                       ucPlayCntrl(iD).Hide_BGBug(False)
                                                                   Else
                                                                       ucPlayCntrl(iD).Hide_FGBug(False)
                                                                   End If
                                                               End Sub)
                                            Catch ex As Exception
                                                If ex IsNot Nothing Then
                                                    Dim sstatus As String = ex.Message
                                                End If
                                            End Try
                                        End If
                                    End If
                                Else
                                    If cls.BGLayer Then
                                        ucPlayCntrl(iz).Hide_BGBug(False)
                                    Else
                                        ucPlayCntrl(iz).Hide_FGBug(False)
                                    End If
                                End If
                            End If
                        End If

                    Next
                    Exit Sub
                End If
                If ucPlayCntrl.Length > idx Then
                    If ucPlayCntrl(idx) IsNot Nothing Then
                        If mvp.InvokeRequired Then
                            ' Re-posts itself to the UI thread. The hide runs on that second call.
                            Dim Update_Dele As New StopBug_Delegate(AddressOf StopBug_Sub)
                            Try
                                Me.BeginInvoke(Update_Dele, New Object() {cls})
                            Catch ex As Exception
                                If ex IsNot Nothing Then
                                    Dim sstatus As String = ex.Message
                                End If
                            End Try
                        Else
                            If cls.BGLayer Then
                                ucPlayCntrl(idx).Hide_BGBug(False)
                            Else
                                ucPlayCntrl(idx).Hide_FGBug(False)
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' These checks shield StopBug_Sub, which dereferences cls before testing it.
    ''' </summary>
    Private Sub UcExternalCntrl_TCP1_StopBugCommand(cls As ucExternalCntrl_TCP.clsRemoteClipOption) Handles UcExternalCntrl_TCP1.StopBugCommand, UcExternalCntrl_TCP2.StopBugCommand
        'Stop Reg Bug
        If ucPlayCntrl Is Nothing Then Exit Sub
        If cls Is Nothing Then Exit Sub
        StopBug_Sub(cls)
    End Sub
    ''' <summary>
    ''' Checks InvokeRequired on the audio control itself rather than on mvp. Off its thread, it
    ''' re-posts itself with no arguments and then calls StopAudio there.
    ''' </summary>
    Private Sub StopAudio_Sub()
        If Uc_Audio1.InvokeRequired Then
            Dim Update_Dele As New StopAudio_Delegate(AddressOf StopAudio_Sub)
            BeginInvoke(Update_Dele)
        Else
            Uc_Audio1.StopAudio()
        End If
    End Sub
    Private Sub UcExternalCntrl_TCP1_StopAudioCommand() Handles UcExternalCntrl_TCP1.StopAudioCommand, UcExternalCntrl_TCP2.StopAudioCommand
        'stop the audio player
        StopAudio_Sub()
    End Sub
    ''' <summary>
    ''' Passes the variable name, value and description straight to the key watcher. No thread
    ''' marshalling is done here.
    ''' </summary>
    Private Sub UcExternalCntrl_TCP1_SetVBLCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption) Handles UcExternalCntrl_TCP1.SetVBLCommand, UcExternalCntrl_TCP2.SetVBLCommand
        If cls IsNot Nothing Then
            UcRegKeyWatcher1.SetVariable(cls.TargetVariable, cls.VariableValue, cls.VariableDescription)
        End If

    End Sub
    ''' <summary>
    ''' Only a non-empty numeric surface name is used as a switcher input, together with the
    ''' transition name. For example, "3" is passed on, while "A" or "" is ignored.
    ''' </summary>
    Private Sub UcExternalCntrl_TCP1_SetSwitcherInput(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption) Handles UcExternalCntrl_TCP1.SetSwitcherInput, UcExternalCntrl_TCP2.SetSwitcherInput
        If cls IsNot Nothing Then
            If cls.sTargetSurfaceName <> "" Then
                If IsNumeric(cls.sTargetSurfaceName) Then
                    setSwitcherInput(cls.sTargetSurfaceName, cls.TransitionName)
                End If
            End If
        End If

    End Sub
    Private Sub UcExternalCntrl_TCP1_SetBrightCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption) Handles UcExternalCntrl_TCP1.SetBrightCommand, UcExternalCntrl_TCP2.SetBrightCommand
        If cls IsNot Nothing Then
            ' _None does nothing. The other three modes each call one brightness setter, on the UI
            ' thread when needed. Any mode not listed falls through the Select with no action.
            If cls.BrightnessMode <> ucExternalCntrl_TCP.clsRemoteClipOption.BrightnessModes._None Then
                If mvp.InvokeRequired Then
                    Me.BeginInvoke(Sub()
                                       Select Case cls.BrightnessMode
                                           Case ucExternalCntrl_TCP.clsRemoteClipOption.BrightnessModes._Daytime
                                               SetBrightness_DayTime()
                                           Case ucExternalCntrl_TCP.clsRemoteClipOption.BrightnessModes._NightTime
                                               SetBrightness_NightTime()
                                           Case ucExternalCntrl_TCP.clsRemoteClipOption.BrightnessModes._BlackOut
                                               SetBrightness_Black()
                                       End Select
                                   End Sub)
                Else
                    Select Case cls.BrightnessMode
                        Case ucExternalCntrl_TCP.clsRemoteClipOption.BrightnessModes._Daytime
                            SetBrightness_DayTime()
                        Case ucExternalCntrl_TCP.clsRemoteClipOption.BrightnessModes._NightTime
                            SetBrightness_NightTime()
                        Case ucExternalCntrl_TCP.clsRemoteClipOption.BrightnessModes._BlackOut
                            SetBrightness_Black()
                    End Select
                End If
            End If
        End If
    End Sub
    Private Sub UcExternalCntrl_TCP1_SetStatsPlayerCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption) Handles UcExternalCntrl_TCP1.SetStatsPlayerCommand, UcExternalCntrl_TCP2.SetStatsPlayerCommand
        If cls IsNot Nothing Then

            ' Both the player name and the team code must be non-blank after trimming before
            ' anything is queued.
            If Not String.IsNullOrEmpty(cls.HeadShotName.Trim) AndAlso Not String.IsNullOrEmpty(cls.HeadShotTeam.Trim) Then
                If mvp.InvokeRequired Then
                    Me.BeginInvoke(Sub()
                                       Dim bHometeam As Boolean = False
                                       ' The team code is compared trimmed and uppercased, so " h"
                                       ' counts as "H" and sets the home flag. "G" clears it. Any
                                       ' other code abandons the command inside the lambda.
                                       If cls.HeadShotTeam.Trim.ToUpper = "H" Then
                                           bHometeam = True
                                       ElseIf cls.HeadShotTeam.Trim.ToUpper = "G" Then
                                           bHometeam = False
                                       Else
                                           Exit Sub
                                       End If

                                       ' Surface "2" selects the second stats control. "1" and
                                       ' every other value go to the first.
                                       If cls.sTargetSurfaceName = "1" Then
                                           UcStatCrew1.SetSelectedPlayerFromRoster(bHometeam, cls.HeadShotName)
                                       ElseIf cls.sTargetSurfaceName = "2" Then
                                           UcStatCrew2.SetSelectedPlayerFromRoster(bHometeam, cls.HeadShotName)
                                       Else
                                           UcStatCrew1.SetSelectedPlayerFromRoster(bHometeam, cls.HeadShotName)
                                       End If
                                   End Sub)
                Else
                    ' Same team and target rules as the queued lambda above, run directly when
                    ' already on the UI thread.
                    Dim bHometeam As Boolean = False
                    If cls.HeadShotTeam.Trim.ToUpper = "H" Then
                        bHometeam = True
                    ElseIf cls.HeadShotTeam.Trim.ToUpper = "G" Then
                        bHometeam = False
                    Else
                        Exit Sub
                    End If

                    If cls.sTargetSurfaceName = "1" Then
                        UcStatCrew1.SetSelectedPlayerFromRoster(bHometeam, cls.HeadShotName)
                    ElseIf cls.sTargetSurfaceName = "2" Then
                        UcStatCrew2.SetSelectedPlayerFromRoster(bHometeam, cls.HeadShotName)
                    Else
                        UcStatCrew1.SetSelectedPlayerFromRoster(bHometeam, cls.HeadShotName)
                    End If
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Runs on the UI thread when needed. It sends a single-character hotkey, uppercased, to the
    ''' buttons.
    ''' </summary>
    Private Sub UcExternalCntrl_TCP1_SetHotkeyCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption) Handles UcExternalCntrl_TCP1.SetHotkeyCommand, UcExternalCntrl_TCP2.SetHotkeyCommand
        If cls IsNot Nothing Then
            If mvp.InvokeRequired Then
                Me.BeginInvoke(Sub()
                                   ' The length test uses the untrimmed text, so "a" is sent as
                                   ' "A", but " a" is rejected because its length is 2.
                                   If Not String.IsNullOrEmpty(cls.Hotkey.Trim) And cls.Hotkey.Length = 1 Then
                                       SendHotKeyToButtons(cls.Hotkey.Trim.ToUpper)
                                   End If
                               End Sub)
            Else
                If Not String.IsNullOrEmpty(cls.Hotkey.Trim) And cls.Hotkey.Length = 1 Then
                    SendHotKeyToButtons(cls.Hotkey.Trim.ToUpper)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Forces an immediate stats refresh. ParserIndex 0 targets the first stats control and 1 the
    ''' second; any other index does nothing. The refresh calls HandleTimerTick only when that
    ''' control already has field descriptions loaded (non-null with at least one entry).
    ''' </summary>
    Private Sub UcExternalCntrl_TCP2_SetForceXMLRefreshCommand(ByVal ParserIndex As Integer) Handles UcExternalCntrl_TCP1.SetForceXMLRefreshCommand, UcExternalCntrl_TCP2.SetForceXMLRefreshCommand
        If mvp.InvokeRequired Then
            Me.BeginInvoke(Sub()
                               If ParserIndex >= 0 Then
                                   If ParserIndex = 0 Then
                                       If UcStatCrew1.StatCrew_Data_Field_Desc IsNot Nothing AndAlso UcStatCrew1.StatCrew_Data_Field_Desc.Count > 0 Then
                                           UcStatCrew1.HandleTimerTick()
                                       End If
                                   End If
                                   If ParserIndex = 1 Then
                                       If UcStatCrew2.StatCrew_Data_Field_Desc IsNot Nothing AndAlso UcStatCrew2.StatCrew_Data_Field_Desc.Count > 0 Then
                                           UcStatCrew2.HandleTimerTick()
                                       End If
                                   End If
                               End If
                           End Sub)
        Else
            ' Same index and loaded-data checks as the queued lambda, run directly on the UI
            ' thread.
            If ParserIndex >= 0 Then
                If ParserIndex = 0 Then
                    If UcStatCrew1.StatCrew_Data_Field_Desc IsNot Nothing AndAlso UcStatCrew1.StatCrew_Data_Field_Desc.Count > 0 Then
                        UcStatCrew1.HandleTimerTick()
                    End If
                End If
                If ParserIndex = 1 Then
                    If UcStatCrew2.StatCrew_Data_Field_Desc IsNot Nothing AndAlso UcStatCrew2.StatCrew_Data_Field_Desc.Count > 0 Then
                        UcStatCrew2.HandleTimerTick()
                    End If
                End If

            End If

        End If
    End Sub
    ''' <summary>
    ''' Toggles live input on one player. Because idx must be non-negative, the all-displays value
    ''' -255 and the no-match value -1 are both ignored. Off the UI thread, it re-posts itself with
    ''' the same cls.
    ''' </summary>
    Private Sub UcExternalCntrl_TCP1_SetLiveVideoCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption) Handles UcExternalCntrl_TCP1.SetLiveVideoCommand, UcExternalCntrl_TCP2.SetLiveVideoCommand
        If cls IsNot Nothing Then
            Dim idx As Integer = LegacyRemoteDisplayIndexOrDisplayName(cls.sTargetSurfaceName)
            ' AndAlso short-circuits, so the bounds test runs before ucPlayCntrl(idx) is read. For
            ' example, with 2 players, idx 1 passes (2 >= 2) and idx 2 fails (2 >= 3).
            If idx >= 0 AndAlso Not String.IsNullOrEmpty(cls.sTargetSurfaceName) AndAlso ucPlayCntrl.Length >= idx + 1 AndAlso ucPlayCntrl(idx) IsNot Nothing Then
                If mvp.InvokeRequired Then
                    Dim Update_Dele As New SetLiveVideoCommand_Delegate(AddressOf UcExternalCntrl_TCP1_SetLiveVideoCommand)
                    Try
                        Me.BeginInvoke(Update_Dele, New Object() {cls})
                    Catch ex As Exception
                    End Try
                Else
                    ' Both arguments to ToggleLiveOnOff are fixed at False for remote commands.
                    ucPlayCntrl(idx).ToggleLiveOnOff(False, False)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Starts the first TCP server from the RemoteTCPPort setting. The setting must be non-empty,
    ''' not "NONE", and contain a colon; the port is the text after the first colon. If the port
    ''' text is not an integer, port 1001 is used. If the text after the colon is empty, no server
    ''' is started and nothing further is logged.
    ''' </summary>
    Private Sub IntExternalControl()
        If glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper <> "NONE" And glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper <> "" And glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Contains(":") Then
            LOG.AddMSG("Attemping to enable RemoteTCPPort", False)
            ' For "TCP:5000", IndexOf gives 3 and IDX is 4. Since the outer test requires a colon,
            ' IDX is at least 1 here.
            Dim IDX As Integer = glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.IndexOf(":") + 1
            If IDX > 0 Then
                Dim sPNum As String = ""
                Dim bError As Boolean = False
                Try
                    Dim endIDX As Integer = glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Length
                    ' Continuing the example, endIDX is 8 and Substring(4, 4) yields "5000".
                    sPNum = glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Substring(IDX, endIDX - IDX)
                Catch ex As Exception
                    LOG.AddMSG("Error setting port number for RemoteTCPPort", True)
                    bError = True
                End Try
                If bError = False Then
                    If sPNum <> "" Then
                        ' TryParse writes straight into TCPPort. If parsing fails, the port is
                        ' overwritten with 1001. The log line still shows the original text.
                        If Not Integer.TryParse(sPNum, UcExternalCntrl_TCP1.TCPPort) Then
                            UcExternalCntrl_TCP1.TCPPort = 1001
                        End If
                        LOG.AddMSG("tcp port = " & sPNum, False)
                        UcExternalCntrl_TCP1.MediaDir = MediaDir
                        LOG.AddMSG("Media Dir = " & MediaDir, False)
                        ' The port and media folder are both assigned before ServerListening is
                        ' set to True.
                        UcExternalCntrl_TCP1.ServerListening = True
                        LOG.AddMSG("Starting TCP Server...", False)
                    End If
                End If
            Else
                LOG.AddMSG("RemoteTCPPort missing colon", False)
            End If
        Else
            ' Reached when the setting is empty, "NONE", or has no colon.
            LOG.AddMSG("RemoteCOMPort missing colon", False)
        End If
    End Sub
    ''' <summary>
    ''' The second TCP server always uses port 12321 and the shared media folder, with no setting
    ''' consulted.
    ''' </summary>
    Private Sub IntExternalControl2()
        UcExternalCntrl_TCP2.TCPPort = 12321
        UcExternalCntrl_TCP2.MediaDir = MediaDir
        UcExternalCntrl_TCP2.ServerListening = True
    End Sub
    ''' <summary>
    ''' Routes a TCP play request by channel. Channels 0 to 4 go to a player control if one exists
    ''' at that index. Channel 10 goes to the audio player. Channel 255 with ClipPath "ALL",
    ''' "STOPALL" or "STOPBUG" runs a global action. Any other combination is ignored.
    ''' </summary>
    Private Sub HandleUCExtTCP_Event(ByVal ChannelNumber As Integer, ByVal ClipPath As String, ByVal FileExtention As String, ByVal bByPassPreview As Boolean, ByVal bLoop As Boolean, ByVal bTempHideBug As Boolean)
        If ChannelNumber > -1 And ChannelNumber <= 4 Then
            If ucPlayCntrl.Length >= ChannelNumber + 1 Then
                If ucPlayCntrl(ChannelNumber) IsNot Nothing Then
                    ' The extension "PLY" marks a playlist. Anything else is passed as a single
                    ' clip.
                    If FileExtention = "PLY" Then
                        'start playlist
                        If bTempHideBug Then
                            ' The two playlist calls differ only in the third argument, which is
                            ' the inverse of bTempHideBug.
                            ucPlayCntrl(ChannelNumber).PassPlayList(ClipPath, bLoop, False, "", "", 0.5, True, 0)
                        Else
                            ucPlayCntrl(ChannelNumber).PassPlayList(ClipPath, bLoop, True, "", "", 0.5, True, 0)
                        End If
                    Else
                        'start clip
                        ucPlayCntrl(ChannelNumber).PassMedia4_3D(ClipPath, "", "", 0.5, bLoop, False, Not bTempHideBug, True, "", True, False, True, True, uc_PlayCntrl_2.StopClipMethod.FadeToTransparent, 0, 0L)
                    End If
                End If
            End If
        ElseIf ChannelNumber = 10 Then
            If Uc_Audio1 IsNot Nothing Then
                Uc_Audio1.PassMedia(ClipPath, bLoop, bByPassPreview, False, False)
            End If
        ElseIf ChannelNumber = 255 And ClipPath = "ALL" Then
            'start all
            Call All2Program()
        ElseIf ChannelNumber = 255 And ClipPath = "STOPALL" Then
            'stop all 
            Call StopAll()
        ElseIf ChannelNumber = 255 And ClipPath = "STOPBUG" Then
            'stopallbug'
            Dim iShadowCGIdx As Integer = -1
            ' STOPBUG hides the foreground bug only on the last player in the array. The index is
            ' -1 only when the array is empty.
            iShadowCGIdx = ucPlayCntrl.Length - 1
            If iShadowCGIdx <> -1 Then
                If ucPlayCntrl(iShadowCGIdx) IsNot Nothing Then
                    ucPlayCntrl(iShadowCGIdx).Hide_FGBug(False)
                End If
            End If
        End If
    End Sub
#End Region 'ExternalControl1&2
    ''' <summary>
    ''' Opens a plain Windows Explorer process with no folder argument.
    ''' </summary>
    Private Sub StartExplorerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles StartExplorerToolStripMenuItem.Click
        System.Diagnostics.Process.Start("explorer.exe")
    End Sub
    Private Sub ShutDownSystemToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ShutDownSystemToolStripMenuItem.Click
        ' The confirmation is required. shutdown -s -t 10 powers the PC off after a 10-second
        ' delay.
        Dim iresult As MsgBoxResult = MsgBox("Do you REALLY want to ShutDown the PC?", MsgBoxStyle.YesNo, "Shutdown")
        If iresult = MsgBoxResult.Yes Then
            System.Diagnostics.Process.Start("Shutdown.exe", "-s -t 10")
        End If

    End Sub
    Private Sub OpenDisplayPropertiesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenDisplayPropertiesToolStripMenuItem.Click
        ' desk.cpl is the Windows display settings control panel applet.
        System.Diagnostics.Process.Start("desk.cpl")
    End Sub
    ''' <summary>
    ''' Switches the Winlogon Shell value between Explorer.exe and Launchpad2.exe in the application
    ''' folder, then offers a reboot. Opening the HKLM key for writing can fail without admin
    ''' rights. That failure is logged and nothing else happens.
    ''' </summary>
    Private Sub EnableShellReplacementToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EnableShellReplacementToolStripMenuItem.Click
        Dim COREkey As RegistryKey = Nothing
        Dim failed As Boolean = False
        Try
            COREkey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon", True)
        Catch ex As Exception
            LOG.AddMSG("Creating RegKey HKLM\SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon " & ex.Message, True)
            failed = True
        End Try
        If failed = False Then
            ' The Using block closes the registry key on every exit, including the Exit Sub calls
            ' inside it.
            Using COREkey
            If COREkey IsNot Nothing Then
                Dim sval As String = COREkey.GetValue("Shell").ToString
                If String.IsNullOrEmpty(sval.Trim) = False Then
                    ' Matching is case-insensitive but exact. "explorer.exe" leads to the disable
                    ' prompt. Any other value, such as a full path "C:\Windows\explorer.exe", is
                    ' treated as a replaced shell and leads to the re-enable prompt.
                    Select Case sval.ToUpper
                        Case "EXPLORER.EXE"
                            'prompt to disable explorer and enable launchpad
                            If Me Is Nothing Or Me.IsDisposed Then Exit Sub
                            Dim iResult As Windows.Forms.DialogResult
                            Using dia As New diaMsgBox("Are you Sure you wanted to DISABLE Windows Explorer?", "Shell Replacement", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                                iResult = dia.ShowDialog(Me)
                            End Using
                            If iResult = DialogResult.Yes Or iResult = DialogResult.OK Then
                                ' The full startup path is written, and ShellReplacementMode is
                                ' saved so the program settings match the registry.
                                COREkey.SetValue("Shell", Application.StartupPath & "\Launchpad2.exe")
                                glob_ProgramSettings.ShellReplacementMode = True
                                modGlobals.SaveGlobProgramSettings()
                            End If
                        Case Else
                            'prompt to disable launchpad and enable explorer
                            If Me Is Nothing Or Me.IsDisposed Then Exit Sub
                            Dim iResult As Windows.Forms.DialogResult = DialogResult.None
                            Using dia As New diaMsgBox("Are you Sure you wanted to RE-ENABLE Windows Explorer?", "Shell Replacement", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                                iResult = dia.ShowDialog(Me)
                                dia.Close()
                            End Using
                            If iResult = DialogResult.Yes Or iResult = DialogResult.OK Then
                                ' Restores the standard shell name and clears the saved
                                ' replacement flag to match.
                                COREkey.SetValue("Shell", "Explorer.exe")
                                glob_ProgramSettings.ShellReplacementMode = False
                                modGlobals.SaveGlobProgramSettings()
                            End If
                    End Select
                    'reboot?
                    If Me Is Nothing Or Me.IsDisposed Then Exit Sub
                    Dim NextResult As Windows.Forms.DialogResult = DialogResult.None
                    Using dia As New diaMsgBox("Settings will not be applied until next reboot." & vbCrLf & "Would you like to reboot now?", "Reboot?", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                        NextResult = dia.ShowDialog(Me)
                        dia.Close()
                        dia.Dispose()
                    End Using
                    If NextResult = DialogResult.OK Or NextResult = DialogResult.Yes Then
                        'reboot
                        System.Diagnostics.Process.Start("Shutdown.exe", "-r -t 5")
                        Exit Sub
                    End If
                End If
            End If
            End Using
        End If

    End Sub
    ''' <summary>
    ''' Shows the DiaDBEvent dialog modally, owned by this form.
    ''' </summary>
    Private Sub ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem1.Click
        If Me Is Nothing Or Me.IsDisposed Then Exit Sub
        Using dia As New DiaDBEvent
            dia.ShowDialog(Me)
            dia.Dispose()
        End Using
    End Sub
#Region "Timer"
#Region "Media For UC"
    ''' <summary>
    ''' Relays a playlist position from one player (CalledBy) to every other player, so they follow
    ''' it on the same layer. Layer names are mapped to numbers 0 to 7, and numeric text is also
    ''' accepted. Only layers 2, 4, 6 and 7 are relayed. Each follower first calls
    ''' _AdvancePlaylistPointer. Only if that returns True does it process the item, flagged as
    ''' coming from the master and with the target time passed on.
    ''' </summary>
    Public Sub ucPlayCntrl_MasterPlaylistMessage(ByVal CalledBy As Short, ByVal Layer As String, ByVal PlayThisItem As String, Optional ByVal TimeOnTargetTicks As Long = 0)
        ' PlayThisItem must be numeric because it is later converted with CInt. For example, "12"
        ' moves followers to item 12.
        If Not String.IsNullOrWhiteSpace(Layer) AndAlso Not String.IsNullOrWhiteSpace(PlayThisItem) AndAlso IsNumeric(PlayThisItem) Then
            Dim iLayer As Short = 0
            Select Case Layer.ToUpper
                Case "BG_CANVASWALLPAPER"
                    iLayer = 0
                Case "LIVE"
                    iLayer = 1
                Case "BG_CLIPLAYER"
                    iLayer = 2
                Case "BG_BUGINTRO"
                    iLayer = 3
                Case "BG_BUG"
                    iLayer = 4
                Case "FG_BUGINTRO"
                    iLayer = 5
                Case "FG_BUG"
                    iLayer = 6
                Case "FG_CLIPLAYER"
                    iLayer = 7
                Case Else
                    ' A numeric layer is used as-is. For example, "6" behaves like FG_BUG, while
                    ' "LIVE" maps to 1 and is not relayed.
                    If IsNumeric(Layer) Then
                        iLayer = CShort(Layer)
                    Else
                        Exit Sub
                    End If
            End Select
            ' The four relayed layers are 2, 4, 6 and 7: BG and FG clip layers and BG and FG bugs.
            ' Wallpaper, live and the bug intros are never relayed.
            If (iLayer = 2 Or iLayer = 6 Or iLayer = 4 Or iLayer = 7) AndAlso ucPlayCntrl IsNot Nothing AndAlso ucPlayCntrl.Length > 0 Then
                For i As Integer = 0 To ucPlayCntrl.Length - 1
                    ' Skipping the player whose _3DIndex equals CalledBy stops the sender from
                    ' reprocessing its own message.
                    If ucPlayCntrl(i)._3DIndex <> CalledBy Then
                        Dim bFromMaster As Boolean = True
                        If iLayer = 2 Then
                            If ucPlayCntrl(i)._AdvancePlaylistPointer(iLayer, CalledBy, CInt(PlayThisItem), False) Then
                                ucPlayCntrl(i)._ProcessNextPlayListItem_AllLayers(iLayer, bFromMaster, TimeOnTargetTicks)
                            End If
                        ElseIf iLayer = 7 Then
                            If ucPlayCntrl(i)._AdvancePlaylistPointer(iLayer, CalledBy, CInt(PlayThisItem), False) Then
                                ucPlayCntrl(i)._ProcessNextPlayListItem_AllLayers(iLayer, bFromMaster, TimeOnTargetTicks)
                            End If
                        ElseIf iLayer = 6 Then
                            If ucPlayCntrl(i)._AdvancePlaylistPointer(iLayer, CalledBy, CInt(PlayThisItem), False) Then
                                ucPlayCntrl(i)._ProcessNextPlayListItem_AllLayers(iLayer, bFromMaster, TimeOnTargetTicks)
                            End If
                        ElseIf iLayer = 4 Then
                            If ucPlayCntrl(i)._AdvancePlaylistPointer(iLayer, CalledBy, CInt(PlayThisItem), False) Then
                                ucPlayCntrl(i)._ProcessNextPlayListItem_AllLayers(iLayer, bFromMaster, TimeOnTargetTicks)
                            End If
                        End If
                    End If
                Next
            End If
        End If
    End Sub
#End Region
#End Region
#Region "   UC Events"
    ''' <summary>
    ''' A player picked in a stats control is applied back to that same control. The second
    ''' control's handler below mirrors this.
    ''' </summary>
    Private Sub UcStatCrew1_ucStatCrew_PlayerSelected(bHomeTeam As Boolean, sPlayerName As String) Handles UcStatCrew1.ucStatCrew_PlayerSelected
        UcStatCrew1.SetSelectedPlayerFromRoster(bHomeTeam, sPlayerName)
    End Sub
    Private Sub UcStatCrew2_ucStatCrew_PlayerSelected(bHomeTeam As Boolean, sPlayerName As String) Handles UcStatCrew2.ucStatCrew_PlayerSelected
        UcStatCrew2.SetSelectedPlayerFromRoster(bHomeTeam, sPlayerName)
    End Sub
#End Region


    ''' <summary>
    ''' Opens the import dialog for the currently selected button, set up for image files. A tag
    ''' number of -1 means no button is selected, so nothing opens. bMouseDown is cleared before
    ''' that check.
    ''' </summary>
    Private Sub tsImportImage_Click(sender As Object, e As EventArgs) Handles tsImportImage.Click
        bMouseDown = False
        If iSelectedButtonTagNumber = -1 Then Exit Sub
        If Me Is Nothing Or Me.IsDisposed Then Exit Sub
        Using dia As New frmImport
            ' The dialog receives the button tag and the Image file type before it is shown.
            dia.InitializeValues(iSelectedButtonTagNumber, frmImport.FileType.Image)
            dia.ShowDialog(Me)
            dia.Close()
            dia.Dispose()
        End Using
    End Sub


#Region "DB"
#End Region

End Class
