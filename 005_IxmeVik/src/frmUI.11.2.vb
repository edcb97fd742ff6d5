#Region "Imports"
Imports System.Runtime.InteropServices
Imports System.Management

Imports System.Net
Imports System.Net.Sockets
#End Region

Partial Public Class frmUI
	Inherits System.Windows.Forms.Form

#Region "Subs for Function Keys"

	''' <summary>
	''' Handles a function-key press. The gate below decides whether it acts: a caller can set
	''' ByPassCntrl to skip the Control-key rule, and otherwise HotkeysRequireCNTRL decides. For
	''' example, with the setting on, F2 alone does nothing, but Ctrl+F2 stops background video on
	''' every unlocked display.
	''' </summary>
	Public Sub Process_Function_Keys(KeyVal As Integer, e As KeyEventArgs, Optional ByPassCntrl As Boolean = False)

		' Starts closed, so any combination not matched below leaves the hotkeys disabled.
		Dim AllowHotkeyPress As Boolean = False

		If Not ByPassCntrl Then
			' Setting on and Control held is the only way through when Control is required.
			' Setting off lets every press through whatever the modifiers.
			If (glob_ProgramSettings.HotkeysRequireCNTRL And e.Control) Then
				AllowHotkeyPress = True
			ElseIf (glob_ProgramSettings.HotkeysRequireCNTRL And Not e.Control) Then
				AllowHotkeyPress = False
			ElseIf Not glob_ProgramSettings.HotkeysRequireCNTRL Then
				AllowHotkeyPress = True
			End If
		Else
			AllowHotkeyPress = True
		End If

		If AllowHotkeyPress Then

			' Once allowed, every key's press is suppressed, not just the function keys handled
			' below, so the focused control never sees the character.
			e.SuppressKeyPress = True

			Select Case e.KeyValue
				Case Keys.F1

					' getSignCount is read as a display count: 0 runs no iterations, and 3 visits
					' ucPlayCntrl(0) to (2). A control whose Locked flag is set is skipped, so a
					' locked display ignores the group hotkeys.
					Dim i As Integer = -1
					i = mvp.getSignCount
					If i > -1 Then
						For X = 0 To i - 1
							If ucPlayCntrl(X).Locked = False Then
								ucPlayCntrl(X).ToggleLiveOnOff()
							End If
						Next
					End If
					' Returns early so that the Escape check after the Select is not reached.
					Exit Sub

				Case Keys.F2 'Stop All Vid
					Dim i As Integer = -1
					i = mvp.getSignCount
					If i > -1 Then
						For X = 0 To i - 1
							If ucPlayCntrl(X).Locked = False Then
								' F2 stops background-layer video on each unlocked display.
								' Passing False matches the remote stop path further down.
								ucPlayCntrl(X).StopBGV(False)
							End If
						Next
					End If

					Exit Sub
				Case Keys.F3 'Stop Bug All
					Dim i As Integer = -1
					i = mvp.getSignCount
					If i > -1 Then
						For X = 0 To i - 1
							If ucPlayCntrl(X).Locked = False Then
								' F3 hides the background-layer bug, while F4 below hides the
								' foreground-layer bug.
								ucPlayCntrl(X).Hide_BGBug(False)
							End If
						Next
					End If
					Exit Sub
				Case Keys.F4 'Stop Bug All
					Dim i As Integer = -1
					i = mvp.getSignCount
					If i > -1 Then
						For X = 0 To i - 1
							If ucPlayCntrl(X).Locked = False Then
								ucPlayCntrl(X).Hide_FGBug(False)
							End If
						Next
					End If
					Exit Sub
				Case Keys.F5 'Stop All Vid
					Dim i As Integer = -1
					i = mvp.getSignCount
					If i > -1 Then
						For X = 0 To i - 1
							If ucPlayCntrl(X).Locked = False Then
								' F5 stops foreground-layer video on each unlocked display.
								ucPlayCntrl(X).StopFGV(False)
							End If
						Next
					End If

					Exit Sub
				Case Keys.F6
					' F6 stops audio and has no Exit Sub, so control falls through to the Escape
					' test, which does not match.
					Uc_Audio1.StopAudio()
				Case Keys.F9
					' F9 to F12 pick switcher inputs "1" to "4", each using the transition chosen
					' in program settings. The remote SetSwitcherInput command, by contrast, takes
					' its transition from the message.
					If mvp.getSignCount > -1 And Not glob_ProgramSettings Is Nothing Then
						setSwitcherInput("1", glob_ProgramSettings.Switcher_SelectedTransition)
					End If
				Case Keys.F10
					If mvp.getSignCount > -1 And Not glob_ProgramSettings Is Nothing Then
						setSwitcherInput("2", glob_ProgramSettings.Switcher_SelectedTransition)
					End If
				Case Keys.F11
					If mvp.getSignCount > -1 And Not glob_ProgramSettings Is Nothing Then
						setSwitcherInput("3", glob_ProgramSettings.Switcher_SelectedTransition)
					End If
				Case Keys.F12
					If mvp.getSignCount > -1 And Not glob_ProgramSettings Is Nothing Then
						setSwitcherInput("4", glob_ProgramSettings.Switcher_SelectedTransition)
					End If


			End Select
		End If
		' Sits outside the AllowHotkeyPress block, so Escape runs StopAll even when the Control
		' requirement was not met.
		If e.KeyValue = Keys.Escape Then
			StopAll()
			Exit Sub
		End If
	End Sub

	''' <summary>
	''' Forwards a one-character hotkey to the media-button page. Every button whose HotKeyChar
	''' matches, compared trimmed and case-insensitively, gets a preview click, so duplicate
	''' assignments fire several buttons.
	''' </summary>
	Private Sub SendHotKeyToButtons(sHKeyChar As String)

		'Verify string passed is 1 non-zero length
		If Not sHKeyChar = "" Then
			'Verify Media Button Page is configured and contains buttons
			If glob_ButtonPage IsNot Nothing Then
				If glob_ButtonPage.MediaButtons IsNot Nothing Then
					' Requires more than one entry, so a page holding a single button is not
					' searched.
					If glob_ButtonPage.MediaButtons.Length > 1 Then

						'Test button click for each button, filtering out HotKeyChars that are blank or "None"
						For X As Integer = 0 To glob_ButtonPage.MediaButtons.Length - 1
							If glob_ButtonPage.MediaButtons(X) IsNot Nothing Then
								' Buttons whose key is blank or "NONE" never match, even when the
								' incoming string is "none".
								If glob_ButtonPage.MediaButtons(X).HotKeyChar.Trim.ToUpper = sHKeyChar.Trim.ToUpper And
									glob_ButtonPage.MediaButtons(X).HotKeyChar.Trim.ToUpper <> "" And
									glob_ButtonPage.MediaButtons(X).HotKeyChar.Trim.ToUpper <> "NONE" Then

									'Button Click
									PassButtonClick2Preview(X)
								End If
							End If
						Next
					End If
				End If
			End If
		End If
	End Sub
#End Region

#Region "TCP Client Control"
	''' <summary>
	''' Holds one persistent client per configured remote server. TCPClientList_Create fills it, and
	''' Connect, Disconnect and SendMessage walk it in order.
	''' </summary>
	Private Property lstTCPClients As List(Of clsPersistantTCPClient)
	''' <summary>
	''' Builds a client for each remote server, all sharing the port taken from this machine's own
	''' RemoteTCPPort setting. Each client's DataReceived is wired to TCPClient_DataReceived before
	''' the client is added to the list.
	''' </summary>
	Private Sub TCPClientList_Create()
		If glob_RemoteServersCollection IsNot Nothing Then
			If glob_RemoteServersCollection.Servers IsNot Nothing Then
				If glob_RemoteServersCollection.Servers.Length > 0 Then
					'iterate servers
					Dim sPort As String = getCurrentListeningPort()

					' An empty or non-numeric port string skips creating any clients. A numeric
					' value too large for Integer makes CInt throw, and the -1 fallback likewise
					' skips creation.
					If IsNumeric(sPort) Then
						Dim iPort As Integer = -1
						Try
							iPort = CInt(sPort)
						Catch ex As Exception
							iPort = -1
						End Try

						If Not iPort = -1 Then
							For Each svr As clsRemoteServerCollection.clsRemoteServer In glob_RemoteServersCollection.Servers
								log_dspl("Add TCP Client to connect IP (" & svr.ServerIPAddress.ToString & ") Port (" & iPort.ToString & ")")
								Dim newSvr As New clsPersistantTCPClient
								newSvr.Server_IPAddress = svr.ServerIPAddress
								newSvr.Server_Port = iPort
								AddHandler newSvr.DataReceived, AddressOf TCPClient_DataReceived
								lstTCPClients.Add(newSvr)
							Next
						End If
					End If
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' Returns the text after the first colon of RemoteTCPPort, or "" on any problem. For example,
	''' "TCP:5000" gives a colon index of 3, plus 1 is 4, and the length is 8, so Substring(4, 4)
	''' returns "5000".
	''' </summary>
	Private Function getCurrentListeningPort() As String
		' Adding 1 turns the -1 from a missing colon into 0, which is why the test below is > 0.
		' It also makes iColonIndex point at the first character after the colon.
		Dim iColonIndex As Integer = glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.IndexOf(":") + 1
		If iColonIndex > 0 Then
			Dim sPort As String = ""
			Dim bPortError As Boolean = False
			Try
				Dim iLen As Integer = glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Length
				sPort = glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Substring(iColonIndex, iLen - iColonIndex)
			Catch ex As Exception
				LOG.AddMSG("Error setting port number for RemoteTCPPort", True)
				bPortError = True
			End Try
			If bPortError Then
				Return ""
			Else
				' A trailing colon, as in "TCP:", yields an empty substring, and "" is returned
				' without logging.
				If Not sPort = "" Then
					Return sPort
				Else
					Return ""
				End If
			End If
		Else
			LOG.AddMSG("RemoteTCPPort missing colon", False)
			Return ""
		End If

	End Function

	Private Sub TCPClientList_Connect()
		Dim s As New clsPersistantTCPClient
		For Each s In lstTCPClients
			log_dspl("Connecting Client.. " & s.Server_IPAddress.ToString & ":" & s.Server_Port.ToString)
			' Connects the clients one after another, passing 2000 to each ConnectToServer call.
			s.ConnectToServer(2000)
		Next
	End Sub

	Private Sub TCPClientList_Disconnect()
		Dim s As New clsPersistantTCPClient
		For Each s In lstTCPClients
			s.DisconnectFromServer()
		Next
	End Sub

	Private Sub TCPClient_DataReceived(ByVal sMessage As Byte())
	End Sub

	''' <summary>
	''' Queues Message as ASCII bytes on every client whose server address matches IPAddress after
	''' trimming. Characters outside ASCII are encoded as '?', and if no address matches, nothing is
	''' sent.
	''' </summary>
	Public Sub TCPClientList_SendMessage(ByVal IPAddress As String, ByVal Message As String)
		Dim s As New clsPersistantTCPClient
		For Each s In lstTCPClients
			If s.Server_IPAddress.Trim = IPAddress.Trim Then
				s.EnqueueCommand(System.Text.Encoding.ASCII.GetBytes(Message))
			End If
		Next
	End Sub
#End Region

#Region "UCPlayCntrl Methods"

	''' <summary>
	''' Turns a remote target into a display index: empty gives -1, non-numeric text is resolved by
	''' display name, and numeric text is converted directly. For example, "2" gives 2 and "" gives
	''' -1, which every caller treats as "no target".
	''' </summary>
	Private Function LegacyRemoteDisplayIndexOrDisplayName(ByVal DisplayName As String) As Integer
		If String.IsNullOrEmpty(DisplayName) Then
			Return -1
		ElseIf Not IsNumeric(DisplayName) Then
			Return glob_GetDisplayIndexFromName(DisplayName)
		Else
			Return CInt(DisplayName)
		End If
	End Function

	'##' PlayCommand Param 1 return value
	Delegate Sub PassMedia_Delegate(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
	'##' True Pass Media Methods
	Private Sub PassMedia_Sub(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
		' Continues only for a non-negative index inside ucPlayCntrl that refers to an existing
		' control. Anything else drops the command silently.
		Dim displayIndex As Integer = LegacyRemoteDisplayIndexOrDisplayName(cls.sTargetSurfaceName)

		If displayIndex >= 0 AndAlso ucPlayCntrl.Length >= displayIndex + 1 AndAlso ucPlayCntrl(displayIndex) IsNot Nothing Then
			' Off the UI thread, the same call is re-posted through BeginInvoke and runs again on
			' the UI thread. Exceptions from posting are swallowed, so a command can be lost
			' without trace.
			If mvp.InvokeRequired Then
				Dim d As New PassMedia_Delegate(AddressOf PassMedia_Sub)
				Try
					Me.BeginInvoke(d, New Object() {cls})
				Catch ex As Exception

				End Try
			Else

				'Passmedia is always 3D
				If Not cls.AutoStart Then

					' Without AutoStart, the clip is only preloaded into the next-clip slot from
					' the message's options, ready for a later play-preloaded command.
					Dim MediaButton As New clsMediaButton
					MediaButton.AutoCloseAtEnd = cls.AutoClose
					MediaButton.AutoStart = cls.AutoStart
					MediaButton.RenderAudio = cls.AudioEnabled
					MediaButton.SRC_Path = cls.FilePath
					MediaButton.TransitionName = cls.TransitionName
					MediaButton.TransitionCurve = cls.TransitionCurve
					MediaButton.TransitionDuration = cls.TransitionDuration
					MediaButton.LoopMedia = cls.Looping
					MediaButton.ShowOnBackgroundLayer = cls.BGLayer
					MediaButton.ResizeMethod = cls.ResizeOption
					ucPlayCntrl(displayIndex).PreLoadClip(MediaButton)

					Dim iTimeStart As Date = Now
					Dim iStatus As Short = -1
					Dim iLayer As Short
					' Chooses the layer number given to getNextClipStatus: 2 for background and 7
					' otherwise.
					If cls.BGLayer = True Then
						iLayer = 2
					Else
						iLayer = 7
					End If
					' Polls for up to 5 seconds until the next-clip status reaches 2 or more. If
					' the status never gets there, the loop simply times out after 5 seconds.
					' DoEvents keeps the form responsive but can let other handlers run during the
					' wait.
					While (iStatus < 2 And (Now <= iTimeStart.AddSeconds(5)))
						iStatus = mvp.getNextClipStatus(CShort(displayIndex), iLayer)
						Application.DoEvents()
					End While

				Else
					' With AutoStart, the clip is passed straight through to play, always with
					' FadeToTransparent as the stop method and the message's resize option.
					ucPlayCntrl(displayIndex).PassMedia4_3D(
								cls.FilePath,
								cls.TransitionName,
								cls.TransitionCurve,
								cls.TransitionDuration,
								cls.Looping,
								False,
								cls.BGLayer,
								True,
								"",
								cls.AutoStart,
								False,
								cls.AutoClose,
								cls.AudioEnabled,
								uc_PlayCntrl.StopClipMethod.FadeToTransparent,
								cls.ResizeOption)
				End If
			End If

		End If
	End Sub

	''' <summary>
	''' Master Playlist Control - Setting Playlist Item
	''' </summary>
	''' <param name="cls"></param>
	''' <remarks></remarks>
	Private Sub UcExternalCntrl_TCP1_Play_MasterPlayListSync(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption) _
		Handles UcExternalCntrl_TCP1.Play_MasterPlayListSync, UcExternalCntrl_TCP2.Play_MasterPlayListSync
		'we kill two birds with one stone using this class
		ucPlayCntrl_MasterPlaylistMessage(255, cls.sTargetSurfaceName, cls.TargetVariable)
	End Sub

	''' <summary>
	''' Respond to Play Video Command from Remote Control
	''' </summary>
	''' <param name="cls"></param>
	''' <remarks></remarks>
	Private Sub UcExternalCntrl_TCP1_PlayCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption) _
		Handles UcExternalCntrl_TCP1.PlayVideoCommand,
				UcExternalCntrl_TCP2.PlayVideoCommand
		' Play-video and play-bug commands share PassMedia_Sub, so they differ only in the options
		' the message carries.
		PassMedia_Sub(cls)
	End Sub
	''' <summary>
	''' Respond to Play Preloaded commands from ExternalCntrl_TCP
	''' </summary>
	Private Sub PlayPreloadedMedia_Sub(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)

		' A target that resolves to 255 means every display. Any other non-negative value
		' addresses a single display.
		Dim displayIndex As Integer = LegacyRemoteDisplayIndexOrDisplayName(cls.sTargetSurfaceName)
		If displayIndex >= 0 Then
			' The string literal is converted for comparison, so this branch is taken when
			' displayIndex equals 255.
			If displayIndex = "255" Then
				'start both layers on all displays
				For X = 0 To ucPlayCntrl.Length - 1
					If Not ucPlayCntrl(X) Is Nothing Then
						' When invoking is required, the whole call is re-posted at the first
						' existing control and the method returns. The loop then restarts from
						' display 0 on the UI thread.
						If mvp.InvokeRequired Then
							Dim d As New PlayPreloaded_Delegate(AddressOf PlayPreloadedMedia_Sub)
							Try
								Me.BeginInvoke(d, New Object() {cls})
							Catch ex As Exception

							End Try
							Exit Sub

						Else
							Dim tMediaButton As New clsMediaButton
							Dim iStatus As Short = -1
							' Each layer starts only when its status is positive, at or above
							' Paused and not ClipError. Otherwise it is treated as busy and left
							' alone, so one display's layers can start independently.
							iStatus = ucPlayCntrl(X).GetNextClipStatus(_3DLayers.BG_ClipLayer)
							If iStatus > 0 Then
								If iStatus >= _PlayerState.Paused And Not iStatus = _PlayerState.ClipError Then
									tMediaButton.ShowOnBackgroundLayer = True
									ucPlayCntrl(X).PlayNextClip(tMediaButton, False)
								Else
									'Layer busy
								End If
							End If
							' The same button object is reused for both layers, and only
							' ShowOnBackgroundLayer changes between the two PlayNextClip calls.
							iStatus = -1
							iStatus = ucPlayCntrl(X).GetNextClipStatus(_3DLayers.FG_ClipLayer)
							If iStatus > 0 Then
								If iStatus >= _PlayerState.Paused And Not iStatus = _PlayerState.ClipError Then
									tMediaButton.ShowOnBackgroundLayer = False
									ucPlayCntrl(X).PlayNextClip(tMediaButton, False)
								Else
									'Layer busy
								End If
							End If
							tMediaButton = Nothing

						End If
					End If
				Next
			Else

				' A single display plays only the layer chosen by BGLayer. Targets past the end of
				' ucPlayCntrl are ignored.
				If ucPlayCntrl.Length >= displayIndex + 1 Then
					If Not ucPlayCntrl(displayIndex) Is Nothing Then
						If mvp.InvokeRequired Then
							Dim d As New PlayPreloaded_Delegate(AddressOf PlayPreloadedMedia_Sub)
							Try
								Me.BeginInvoke(d, New Object() {cls})
							Catch ex As Exception

							End Try
						Else
							Dim tMediaButton As New clsMediaButton
							tMediaButton.ShowOnBackgroundLayer = cls.BGLayer
							ucPlayCntrl(displayIndex).PlayNextClip(tMediaButton, False)
							tMediaButton = Nothing
						End If
					End If
				End If

			End If
		End If

	End Sub
	Private Sub UcExternalCntrl_TCP1_PlayPreLoadedVideoCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption) _
		Handles UcExternalCntrl_TCP1.PlayPreLoadedVideoCommand,
				UcExternalCntrl_TCP2.PlayPreLoadedVideoCommand
		' Both remote controls route play-preloaded commands through the same sub.
		PlayPreloadedMedia_Sub(cls)
	End Sub

	''' <summary>
	''' Respond to Play Bug command from Remote Control
	''' </summary>
	''' <param name="cls"></param>
	''' <remarks></remarks>
	Private Sub UcExternalCntrl_TCP1_PlayBugCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption) _
		Handles UcExternalCntrl_TCP1.PlayBugCommand,
				UcExternalCntrl_TCP2.PlayBugCommand
		PassMedia_Sub(cls)
	End Sub

	'##' PlayBugPL Param 1 return value
	Delegate Sub Play_BugPL_Delegate(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
	'##' True Pass Playlist Methods
	Private Sub Pass2Del_PlayBugPL(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)

		Dim displayIndex As Integer = LegacyRemoteDisplayIndexOrDisplayName(cls.sTargetSurfaceName)

		' Validates the target the same way PassMedia_Sub does before starting a bug playlist.
		If displayIndex >= 0 AndAlso ucPlayCntrl.Length >= displayIndex + 1 AndAlso ucPlayCntrl(displayIndex) IsNot Nothing Then
			If mvp.InvokeRequired Then
				Dim d As New Play_BugPL_Delegate(AddressOf Pass2Del_PlayBugPL)
				Try
					Me.BeginInvoke(d, New Object() {cls})
				Catch ex As Exception

				End Try
			Else
				' The bug and video playlist paths make identical calls: the message's options
				' plus a fixed "Bicubic" and 0.5.
				ucPlayCntrl(displayIndex).PassPlayList(cls.FilePath, cls.Looping, cls.BGLayer, cls.TransitionName, "Bicubic", 0.5, cls.AudioEnabled, cls.ResizeOption)
			End If
		End If

	End Sub
	Private Sub UcExternalCntrl_TCP1_PlayBugPlaylistCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption) _
		Handles UcExternalCntrl_TCP1.PlayBugPlaylistCommand,
				UcExternalCntrl_TCP2.PlayBugPlaylistCommand
		Pass2Del_PlayBugPL(cls)
	End Sub

	''' <summary>
	''' Respond to Play Preloaded commands from ExternalCntrl_TCP
	''' </summary>
	Private Delegate Sub PlayPreloaded_Delegate(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)

	'##' PassVideoPL Param 1 return value
	Delegate Sub Play_VidPL_Delegate(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
	'##' True Pass Playlist Methods
	Private Sub Pass2Del_PlayVideoPL(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
		Dim displayIndex As Integer = LegacyRemoteDisplayIndexOrDisplayName(cls.sTargetSurfaceName)

		If displayIndex >= 0 AndAlso ucPlayCntrl.Length >= displayIndex + 1 AndAlso ucPlayCntrl(displayIndex) IsNot Nothing Then
			If mvp.InvokeRequired Then
				Dim d As New Play_VidPL_Delegate(AddressOf Pass2Del_PlayVideoPL)
				Try
					Me.BeginInvoke(d, New Object() {cls})
				Catch ex As Exception

				End Try
			Else
				' Same call as the bug playlist, so the message's BGLayer alone selects the layer.
				ucPlayCntrl(displayIndex).PassPlayList(cls.FilePath, cls.Looping, cls.BGLayer, cls.TransitionName, "Bicubic", 0.5, cls.AudioEnabled, cls.ResizeOption)
			End If
		End If
	End Sub

	Private Sub UcExternalCntrl_TCP1_PlayVideoPlaylistCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption) _
		Handles UcExternalCntrl_TCP1.PlayVideoPlaylistCommand,
				UcExternalCntrl_TCP2.PlayVideoPlaylistCommand
		Pass2Del_PlayVideoPL(cls)
	End Sub

	'##' PassAudioPL Param 0 return value
	Delegate Sub Play_AudioPL_Delegate(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
	'##' True Pass Audio Playlist Method 
	Private Sub Pass2Del_PlayAudioPL(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
		' The thread check uses the audio control, because no display is involved in audio
		' playlists.
		If Uc_Audio1.InvokeRequired Then
			Dim d As New Play_AudioPL_Delegate(AddressOf Pass2Del_PlayAudioPL)
			Try
				Me.BeginInvoke(d, New Object() {cls})
			Catch ex As Exception

			End Try
		Else
			Uc_Audio1.PassPlayList(cls.FilePath, cls.Looping)
		End If
	End Sub
	Private Sub UcExternalCntrl_TCP1_PlayAudioPlaylistCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption) _
		Handles UcExternalCntrl_TCP1.PlayAudioPlaylistCommand,
				UcExternalCntrl_TCP2.PlayAudioPlaylistCommand
		Pass2Del_PlayAudioPL(cls)
	End Sub

	''' <summary>
	''' True Pass Audio Method
	''' </summary>
	''' <param name="cls"></param>
	''' <remarks></remarks>
	'##' PassAudio Param 0 return value
	Delegate Sub PassAudio_Delegate(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
	'##' True Pass Media Method
	Private Sub PassAudio_Sub(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
		If Uc_Audio1.InvokeRequired Then
			Dim d As New PassAudio_Delegate(AddressOf PassAudio_Sub)
			Try
				Me.BeginInvoke(d, New Object() {cls})
			Catch ex As Exception

			End Try
		Else
			' Plays a single audio file, with only the path and looping coming from the message.
			' The other three flags are fixed as True, False, False.
			Uc_Audio1.PassMedia(cls.FilePath, cls.Looping, True, False, False)
		End If
	End Sub
	''' <summary>
	''' Respond to Play Audio command from Remote Control
	''' </summary>
	''' <param name="cls"></param>
	''' <remarks></remarks>
	Private Sub UcExternalCntrl_TCP1_PlayAudioCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption) _
		Handles UcExternalCntrl_TCP1.PlayAudioCommand,
				UcExternalCntrl_TCP2.PlayAudioCommand
		PassAudio_Sub(cls)
	End Sub
	''' <summary>
	''' Respond to Pause Video/Audio Command
	''' </summary>
	''' <param name="cls"></param>
	''' <remarks></remarks>
	'##' PauseMedia Param 0 return value
	Delegate Sub PauseMedia_Delegate(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
	'##' True Media Audio Method
	Private Sub PauseMedia_Sub(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)

		Dim displayIndex As Integer = LegacyRemoteDisplayIndexOrDisplayName(cls.sTargetSurfaceName)

		If displayIndex >= 0 AndAlso ucPlayCntrl.Length >= displayIndex + 1 AndAlso ucPlayCntrl(displayIndex) IsNot Nothing Then
			If mvp.InvokeRequired Then
				Dim d As New PauseMedia_Delegate(AddressOf PauseMedia_Sub)
				Try
					Me.BeginInvoke(d, New Object() {cls})
				Catch ex As Exception

				End Try
			Else
				' BGLayer picks which layer's video is paused, and the other layer keeps playing.
				If cls.BGLayer Then
					ucPlayCntrl(displayIndex).PauseBGV()
				Else
					ucPlayCntrl(displayIndex).PauseFGV()
				End If
			End If
		End If

	End Sub
	Private Sub UcExternalCntrl_TCP1_PauseVideoCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption) _
		Handles UcExternalCntrl_TCP1.PauseVideoCommand,
				UcExternalCntrl_TCP2.PauseVideoCommand
		' Checked here because PauseMedia_Sub reads ucPlayCntrl.Length and would fail on a missing
		' array.
		If Not ucPlayCntrl Is Nothing Then
			PauseMedia_Sub(cls)
		End If
	End Sub

	'##' StopAll Param 0 return value
	Delegate Sub StopMedia_Delegate(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
	Private Sub StopMedia_Sub(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
		Dim displayIndex As Integer = LegacyRemoteDisplayIndexOrDisplayName(cls.sTargetSurfaceName)

		If displayIndex >= 0 AndAlso ucPlayCntrl.Length >= displayIndex + 1 AndAlso ucPlayCntrl(displayIndex) IsNot Nothing Then
			If mvp.InvokeRequired Then
				Dim d As New StopMedia_Delegate(AddressOf StopMedia_Sub)
				Try
					Me.BeginInvoke(d, New Object() {cls})
				Catch ex As Exception

				End Try
			Else
				' Stops only the layer chosen by BGLayer on the target display, using the same
				' stop call as the F2 and F5 hotkeys.
				If cls.BGLayer Then
					ucPlayCntrl(displayIndex).StopBGV(False)
				Else
					ucPlayCntrl(displayIndex).StopFGV(False)
				End If
			End If
		End If
	End Sub
	Private Sub UcExternalCntrl_TCP1_StopAllCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption) _
		Handles UcExternalCntrl_TCP1.StopVideoCommand,
				UcExternalCntrl_TCP2.StopVideoCommand
		If Not ucPlayCntrl Is Nothing Then
			StopMedia_Sub(cls)
		End If
	End Sub

	'##' StopBug Param 0 return value
	Delegate Sub StopBug_Delegate(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
	Private Sub StopBug_Sub(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)

		Dim displayIndex As Integer = LegacyRemoteDisplayIndexOrDisplayName(cls.sTargetSurfaceName)

		If displayIndex >= 0 AndAlso ucPlayCntrl.Length >= displayIndex + 1 AndAlso ucPlayCntrl(displayIndex) IsNot Nothing Then
			If mvp.InvokeRequired Then
				Dim d As New StopBug_Delegate(AddressOf StopBug_Sub)
				Try
					Me.BeginInvoke(d, New Object() {cls})
				Catch ex As Exception

				End Try
			Else
				' Hides the bug on the chosen layer, as F3 and F4 do for all unlocked displays.
				If cls.BGLayer Then
					ucPlayCntrl(displayIndex).Hide_BGBug(False)
				Else
					ucPlayCntrl(displayIndex).Hide_FGBug(False)
				End If
			End If
		End If
	End Sub
	Private Sub UcExternalCntrl_TCP1_StopBugCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption) _
		Handles UcExternalCntrl_TCP1.StopBugCommand,
				UcExternalCntrl_TCP2.StopBugCommand
		If Not ucPlayCntrl Is Nothing Then
			StopBug_Sub(cls)
		End If
	End Sub

	'##' StopAudio Param 0 return value
	Delegate Sub StopAudio_Delegate()
	Private Sub StopAudio_Sub()
		If Uc_Audio1.InvokeRequired Then
			Dim d As New StopAudio_Delegate(AddressOf StopAudio_Sub)
			' Unlike the other marshalling paths, this BeginInvoke has no Try, so an exception
			' while posting reaches the caller.
			Me.BeginInvoke(d)
		Else
			Uc_Audio1.StopAudio()
		End If
	End Sub
	Private Sub UcExternalCntrl_TCP1_StopAudioCommand() _
		Handles UcExternalCntrl_TCP1.StopAudioCommand,
				UcExternalCntrl_TCP2.StopAudioCommand
		StopAudio_Sub()
	End Sub

	''' <summary>
	''' Respond to Set Variable Command
	''' </summary>
	''' <param name="cls"></param>
	''' <remarks></remarks>
	Private Sub UcExternalCntrl_TCP1_SetVBLCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption) _
		Handles UcExternalCntrl_TCP1.SetVBLCommand,
				UcExternalCntrl_TCP2.SetVBLCommand
		If Not cls Is Nothing Then
			' Hands the variable name, value and description to the registry-key watcher control.
			UcRegKeyWatcher1.SetVariable(cls.TargetVariable, cls.VariableValue, cls.VariableDescription)
		End If
	End Sub

	''' <summary>
	''' Respond to Set Switcher Input Command
	''' </summary>
	''' <param name="cls"></param>
	''' <remarks></remarks>
	Private Sub UcExternalCntrl_TCP1_SetSwitcherInput(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption) _
		Handles UcExternalCntrl_TCP1.SetSwitcherInput,
				UcExternalCntrl_TCP2.SetSwitcherInput
		If Not cls Is Nothing Then
			If Not cls.sTargetSurfaceName = "" Then
				' Only numeric targets are accepted as switcher inputs; display names are not
				' resolved here. The transition comes from the message.
				If IsNumeric(cls.sTargetSurfaceName) Then
					setSwitcherInput(cls.sTargetSurfaceName, cls.TransitionName)
				End If
			End If
		End If
	End Sub

	Private Sub UcExternalCntrl_TCP1_SetBrightCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption) _
		Handles UcExternalCntrl_TCP1.SetBrightCommand,
				UcExternalCntrl_TCP2.SetBrightCommand
		If Not cls Is Nothing Then
			' _NoChange is ignored, and any mode not listed in the Select does nothing.
			If Not cls.BrightnessMode = ucExternalCntrl_TCP.clsRemoteClipOption.BrightnessModes._NoChange Then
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

	End Sub

	Private Sub UcExternalCntrl_TCP1_SetStatsPlayerCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption) _
		Handles UcExternalCntrl_TCP1.SetStatsPlayerCommand,
				UcExternalCntrl_TCP2.SetStatsPlayerCommand

		If cls IsNot Nothing Then
			' Both name and team must be non-blank. Team "H" selects from one roster (True) and
			' "G" from the other (False); any other team letter is ignored. The name is passed
			' untrimmed.
			If Not String.IsNullOrEmpty(cls.HeadShotName.Trim) And Not String.IsNullOrEmpty(cls.HeadShotTeam.Trim) Then

				If cls.HeadShotTeam.Trim.ToUpper = "H" Then
					UcStatCrew1.SetSelectedPlayerFromRoster(True, cls.HeadShotName)

				ElseIf cls.HeadShotTeam.Trim.ToUpper = "G" Then
					UcStatCrew1.SetSelectedPlayerFromRoster(False, cls.HeadShotName)
				End If

			End If
		End If
	End Sub

	Private Sub UcExternalCntrl_TCP1_SetHotkeyCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption) _
		Handles UcExternalCntrl_TCP1.SetHotkeyCommand, UcExternalCntrl_TCP2.SetHotkeyCommand


		If cls IsNot Nothing Then


			' The length test uses the untrimmed string, so only a single non-space character
			' passes. For example, " " trims to empty and is rejected.
			If Not String.IsNullOrEmpty(cls.Hotkey.Trim) And cls.Hotkey.Length = 1 Then
				SendHotKeyToButtons(cls.Hotkey.Trim.ToUpper)
			End If
		End If
	End Sub

	''' <summary>
	''' TCP Setting Force XML Refresh 
	''' </summary>
	''' <param name="ParserIndex"></param>
	''' <remarks></remarks>
	Private Sub UcExternalCntrl_TCP2_SetForceXMLRefreshCommand(ParserIndex As Integer) _
	Handles UcExternalCntrl_TCP1.SetForceXMLRefreshCommand, UcExternalCntrl_TCP2.SetForceXMLRefreshCommand
		' Parser 0 refreshes UcStatCrew1 and parser 1 refreshes UcStatCrew2; other indexes do
		' nothing. The refresh runs the control's timer-tick handler only after it has field
		' descriptions loaded.
		If ParserIndex >= 0 Then
			If ParserIndex = 0 Then
				'Intervue SC
				If UcStatCrew1.StatCrew_Data_Field_Desc IsNot Nothing Then
					If UcStatCrew1.StatCrew_Data_Field_Desc.Count > 0 Then
						UcStatCrew1.HandleTimerTick()
					End If
				End If
			End If
			If ParserIndex = 1 Then
				'Sports BG
				If UcStatCrew2.StatCrew_Data_Field_Desc IsNot Nothing Then
					If UcStatCrew2.StatCrew_Data_Field_Desc.Count > 0 Then
						UcStatCrew2.HandleTimerTick()
					End If
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' TCP Setting Live Video Toggle
	''' </summary>
	''' <param name="cls"></param>
	''' <remarks></remarks>
	Private Sub UcExternalCntrl_TCP1_SetLiveVideoCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption) _
		Handles UcExternalCntrl_TCP1.SetLiveVideoCommand, UcExternalCntrl_TCP2.SetLiveVideoCommand

		If Not cls Is Nothing Then


			Dim displayIndex As Integer = LegacyRemoteDisplayIndexOrDisplayName(cls.sTargetSurfaceName)

			' Toggles live video on one display, re-posting to the UI thread when needed. The
			' delegate points back at this handler, so the bounds checks run again after
			' marshalling.
			If displayIndex >= 0 AndAlso Not String.IsNullOrEmpty(cls.sTargetSurfaceName) AndAlso
			ucPlayCntrl.Length >= displayIndex + 1 AndAlso ucPlayCntrl(displayIndex) IsNot Nothing Then
				If mvp.InvokeRequired Then
					Dim d As New SetLiveVideoCommand_Delegate(AddressOf UcExternalCntrl_TCP1_SetLiveVideoCommand)
					Try
						Me.BeginInvoke(d, New Object() {cls})
					Catch ex As Exception

					End Try
				Else

					ucPlayCntrl(displayIndex).ToggleLiveOnOff()
				End If
			End If
		End If

	End Sub
	''' <summary>
	''' Delegate for BeginInvoke for Live Video Command
	''' </summary>
	''' <remarks></remarks>
	Private Delegate Sub SetLiveVideoCommand_Delegate(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)

#End Region
End Class
