' Checks each configured remote server and warns about it, loads linked buttons' clips into the
' display players before any of them plays, hands remote clip requests to a player on the form's
' thread, and unlocks admin menu items after a password check. The player work shares two things.
' One is the ucPlayCntrl array, indexed by the display index that glob_GetDisplayIndexFromName or
' LegacyRemoteDisplayIndexOrDisplayName returns. The other is mvp.getNextClipStatus, read for
' layer 2 (background) or layer 7 (top). For a list of linked buttons, the calls run in a fixed
' order: preloadItem for each button, then polling through checkPreloadStatus, then playButton
' only for items whose result is Ok.
Imports System.ComponentModel
Imports System.IO
Imports System.Threading

' Members that only the older pieces (frmUI.N.2.vb, out of the build) hold.
Partial Public Class frmUI
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Tests every non-null server in glob_RemoteServersCollection on the port taken from
    ''' glob_ProgramSettings.RemoteTCPPort, and shows one modal warning for each server that fails
    ''' the test. If no usable port is found, no server is tested.
    ''' </summary>
    Private Sub Test_Remote_Servers()
        '++1 For each remote server
        'Try to connect via TCP 1001

        If glob_RemoteServersCollection IsNot Nothing AndAlso glob_RemoteServersCollection.Servers IsNot Nothing AndAlso glob_RemoteServersCollection.Servers.Length > 0 Then
            For Each server As clsRemoteServerCollection.clsRemoteServer In glob_RemoteServersCollection.Servers
                If server IsNot Nothing Then
                    Dim bFound As Boolean = True
                    Dim bOpen As Boolean = True
                    Dim port As Integer = 0
                    ' Only the "TCP:n" form yields a port. "TCP:1001" splits into {"TCP","1001"}
                    ' and gives 1001. A plain "1001", or a value with a second colon such as
                    ' "TCP:1001:x", leaves port at 0, so no test is made and no warning is shown.
                    If Not glob_ProgramSettings.RemoteTCPPort.Trim = "" Then
                        If glob_ProgramSettings.RemoteTCPPort.Trim.Contains("TCP:") Then
                            Dim params() As String = glob_ProgramSettings.RemoteTCPPort.Trim.Split(":"c)
                            If params.Length = 2 Then
                                If IsNumeric(params(1)) Then
                                    ' IsNumeric also accepts text that CInt cannot hold, such as a
                                    ' number beyond Integer range. The Catch then sets port back
                                    ' to 0, so that server is skipped.
                                    Try
                                        port = CInt(params(1))
                                    Catch ex As Exception
                                        port = 0
                                    End Try
                                End If
                            End If
                        End If
                        If port > 0 Then
                            ' Offline is tested before closed, so a server that was not found gets
                            ' only the offline message, never both.
                            TestRemoteServer(server.ServerIPAddress, port, bFound, bOpen)
                            'check if found
                            If Not bFound Then
                                Dim sMsg As String = "ATTENTION: Your remote server [" & server.ServerIPAddress.Trim & "] is offline." & vbNewLine & _
                                    "Remote buttons will not work" & vbNewLine & _
                                    "Please ensure it is powered on and is on the network."

                                ' Each failing server opens its own dialog and blocks this loop
                                ' until it is dismissed, so three offline servers mean three
                                ' dialogs in turn.
                                With New diaMsgBox(sMsg, "Remote Server Offline", True, False, False, False, False, 1.0, diaMsgBox.FontSize.Font_16)
                                    .ShowDialog(Me)
                                    .Close()
                                    .Dispose()
                                End With
                            ElseIf Not bOpen Then
                                Dim sMsg As String = "ATTENTION: Your remote server [" & server.ServerIPAddress.Trim & "] is not open for connections." & vbNewLine & _
                                    "Remote buttons will not work" & vbNewLine & _
                                    "Please open System Settings and ensure External Control Options are set to TCP:1001 or another port."

                                With New diaMsgBox(sMsg, "Remote Server Offline", True, False, False, False, False, 1.0, diaMsgBox.FontSize.Font_16)
                                    .ShowDialog(Me)
                                    .Close()
                                    .Dispose()
                                End With
                            End If

                        End If
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Starts the preload of an image or video on the player of the button's VideoDestination and
    ''' reports Preloading. Whether the clip is actually ready is read later by checkPreloadStatus.
    ''' It returns Ignore when there are no displays or players, when the display name is unknown
    ''' (index below 0), or when the index lies past the end of ucPlayCntrl.
    ''' </summary>
    Private Function preloadVideo(btn As clsMediaButton) As _PreloadResult
        Dim retVal As _PreloadResult = _PreloadResult.Ignore

        If Displays Is Nothing = False AndAlso ucPlayCntrl Is Nothing = False Then
            Dim dispIndex As Integer = glob_GetDisplayIndexFromName(btn.VideoDestination)
            If dispIndex < 0 Then
                Return retVal
            End If

            If ucPlayCntrl.Length > dispIndex Then
                ucPlayCntrl(dispIndex).PreLoadClip(btn)
                retVal = _PreloadResult.Preloading
            End If
        End If
        Return retVal
    End Function

    ''' <summary>
    ''' Gives each button its first preload result by source type. Only Image and Video start a real
    ''' preload. Every other type gets a result other than Preloading, so preloadItems never polls
    ''' it, and ProcessLinkList2, which plays only Ok items, does not play it.
    ''' </summary>
    Private Function preloadItem(btn As clsMediaButton) As _PreloadResult
        Dim retVal As _PreloadResult = _PreloadResult.NotSupported

        Select Case btn.SRC_Type
            Case clsMediaButton.SRCTypes.Image,
                 clsMediaButton.SRCTypes.Video
                retVal = preloadVideo(btn)

            Case clsMediaButton.SRCTypes.Audio,
                 clsMediaButton.SRCTypes.AudioPlaylist,
                 clsMediaButton.SRCTypes.BugPlaylist,
                 clsMediaButton.SRCTypes.VideoPlaylist,
                 clsMediaButton.SRCTypes.Template
                retVal = _PreloadResult.NotRequired

            Case clsMediaButton.SRCTypes.RemoteAudio,
                clsMediaButton.SRCTypes.RemoteAudioPlaylist,
                clsMediaButton.SRCTypes.RemoteBug,
                clsMediaButton.SRCTypes.RemoteBugPlaylist
                retVal = _PreloadResult.NotImplemented

            Case clsMediaButton.SRCTypes.Linked
                retVal = _PreloadResult.NotSupported
            Case clsMediaButton.SRCTypes.ExternalTcpCmd
                retVal = _PreloadResult.NotImplemented

            Case Else
                retVal = _PreloadResult.NotSupported


        End Select

        Return retVal
    End Function

    ''' <summary>
    ''' Turns the player's next-clip state on the button's layer into a preload result: 2 when
    ''' ShowOnBackgroundLayer is set, otherwise 7.
    ''' </summary>
    Private Function checkPreloadStatus(btn As clsMediaButton) As _PreloadResult
        Dim retVal As _PreloadResult = _PreloadResult.NotSupported
        Dim sts As _PlayerState = _PlayerState.Dimentioned
        '//player status starts at 0 which is invalid
        '//so define the state as one not catered so we can
        '//ensure we catch an error in the getNextClipStatus

        If ucPlayCntrl Is Nothing = False Then
            Dim dispIndex As Integer = glob_GetDisplayIndexFromName(btn.VideoDestination)
            If dispIndex < 0 Then
                Return retVal
            End If

            If ucPlayCntrl.Length > dispIndex Then
                Dim layer As Int16

                If btn.ShowOnBackgroundLayer Then
                    layer = 2 '// back layer
                    sts = mvp.getNextClipStatus(dispIndex, layer)
                Else
                    layer = 7
                    sts = mvp.getNextClipStatus(dispIndex, layer)
                End If
            End If
        End If

        ' Paused, Ready and Running all count as loaded (Ok). Stopped, Initializing and
        ' Uninitialized keep the item at Preloading, so preloadItems asks again on its next pass.
        Select Case sts
            Case _PlayerState.Paused,
                _PlayerState.Ready,
                _PlayerState.Running

                retVal = _PreloadResult.Ok
            Case _PlayerState.ClipError
                retVal = _PreloadResult.Err
            Case _PlayerState.Stopped,
                _PlayerState.Initializing,
                _PlayerState.Uninitialized

                retVal = _PreloadResult.Preloading
            Case Else
                retVal = _PreloadResult.NotSupported
        End Select

        Return retVal
    End Function

    ''' <summary>
    ''' Starts every preload first, then polls until no item is left at Preloading or the time limit
    ''' passes. The list it returns is read by the same index as btnList.
    ''' </summary>
    Private Function preloadItems(btnList As List(Of clsMediaButton)) As List(Of _PreloadResult)
        Dim resultList As New List(Of _PreloadResult)

        'send preload
        For Each btn As clsMediaButton In btnList
            If btn IsNot Nothing Then
                resultList.Add(preloadItem(btn))
            End If
        Next

        'wait for preload result

        Dim retry As Boolean = False
        Dim timeout As Boolean = False
        Dim startTS As Date = Now
        Dim delta As TimeSpan

        ' Each pass pumps messages so the players can make progress, then re-checks every item
        ' still at Preloading. retry stays True only when none of them is still preloading, and
        ' that ends the loop. Once _PreloadTimeOutValMs is passed, the same pass marks each
        ' remaining Preloading item TimedOut. For example, with a 2000 ms limit, an item still
        ' loading at 2001 ms becomes TimedOut and the loop ends after that pass.
        Do
            Application.DoEvents()
            delta = Now - startTS
            timeout = (delta.TotalMilliseconds > _PreloadTimeOutValMs)
            retry = True

            For i As Integer = 0 To btnList.Count - 1
                If resultList(i) = _PreloadResult.Preloading Then
                    If timeout = True Then
                        resultList(i) = _PreloadResult.TimedOut
                    Else
                        Dim btn As New clsMediaButton
                        btn = btnList(i)
                        Dim res As _PreloadResult = checkPreloadStatus(btn)
                        If res <> _PreloadResult.Preloading Then
                            resultList(i) = res
                        Else
                            retry = False
                        End If
                    End If
                End If
            Next

            ' Sleeps for 1 ms only when another pass will follow, so the loop does not spin at
            ' full speed between polls.
            If retry = False And timeout = False Then
                Thread.Sleep(1)
            End If

        Loop Until retry = True Or timeout = True

        Return resultList
    End Function

    ''' <summary>
    ''' Starts the button's clip as the next clip on its display's player and returns PlayNextClip's
    ''' result. It returns False when there are no displays or players, or when the display cannot
    ''' be resolved.
    ''' </summary>
    Private Function playButton(btn As clsMediaButton) As Boolean
        Dim retVal As Boolean = False
        If Displays Is Nothing = False AndAlso ucPlayCntrl Is Nothing = False Then
            Dim dispIndex As Integer = glob_GetDisplayIndexFromName(btn.VideoDestination)
            If dispIndex < 0 Then
                Return retVal
            End If

            If ucPlayCntrl.Length > dispIndex Then
                If glob_ProgramSettings.Debug Then LOG.AddMSG("frmUI->ProcessLinks2->PlayButton " + btn.SRC_Path, False)
                retVal = ucPlayCntrl(dispIndex).PlayNextClip(btn, False)
            End If
        End If


        Return retVal
    End Function

    ''' <summary>
    ''' Resolves the links to buttons and preloads all of them before any one starts, so the clips
    ''' that load in time start one right after another. Items that end as NotRequired, Err,
    ''' TimedOut or any other result apart from Ok are not played here.
    ''' </summary>
    Private Sub ProcessLinkList2(ByVal linkList As List(Of String), ibtnIndex As Integer)
        Dim btnList As List(Of clsMediaButton) = getLinkedButtonsList(linkList)
        Dim preloadResultList As New List(Of _PreloadResult)
        '//verify are image/video files have enough memory loaded
        '//buffer can handle all out
        If glob_ProgramSettings.Debug Then LOG.AddMSG("frmUI->ProcessLinks2->PreloadItems starting " + btnList.Count.ToString + "items", False)
        preloadResultList = preloadItems(btnList)
        If glob_ProgramSettings.Debug Then LOG.AddMSG("frmUI->ProcessLinks2->PreloadItems finished " + btnList.Count.ToString + "items", False)

        For i As Integer = 0 To preloadResultList.Count - 1
            If glob_ProgramSettings.Debug Then LOG.AddMSG("frmUI->ProcessLinks2->PreloadItems[" + i.ToString + "] = " & preloadResultList(i), False)
        Next

        Dim res As Boolean
        Dim Btn As clsMediaButton
        For i As Integer = 0 To btnList.Count - 1
            res = False
            Select Case preloadResultList(i)
                Case _PreloadResult.Ok
                    Btn = btnList(i)
                    If glob_ProgramSettings.Debug Then LOG.AddMSG("frmUI->ProcessLinks2->PreloadItems " + Btn.SRC_Path, False)
                    res = playButton(Btn)
                    If glob_ProgramSettings.Debug Then LOG.AddMSG("frmUI->ProcessLinks2->playButon Complete " + Btn.SRC_Path, False)
            End Select

        Next
    End Sub

    ''' <summary>
    ''' Works in two passes over the pressed button's LinkedGUIDList: it first preloads every linked
    ''' clip, then plays them all. LinkList only decides whether this runs at all. The GUIDs walked
    ''' are always the ones from the button itself, and a GUID that appears twice is handled twice
    ''' in each pass.
    ''' </summary>
    Private Sub ProcessLinkList(ByVal LinkList As List(Of String), ByVal ibtnIndex As Integer)

        If Not glob_ButtonPage Is Nothing Then
            If Not glob_ButtonPage.MediaButtons Is Nothing Then
                If glob_ButtonPage.MediaButtons.Length > ibtnIndex Then
                    If Not glob_ButtonPage.MediaButtons(ibtnIndex) Is Nothing Then
                        If Not LinkList Is Nothing Then
                            If LinkList.Count > 0 Then
                                Dim sGUID As String = String.Empty
                                For Each sGUID In glob_ButtonPage.MediaButtons(ibtnIndex).LinkedGUIDList
                                    'Preload each clip, this ensures that any LOOP THROUGH DURTION is loaded properrly
                                    'BUTTONS HAVE A LOOP OF 0 AS THE SETTINGS LIMIT MIN LOOP COUNTER TO 1
                                    'WE DO NOT EVEN NEED TO QUERY THEM
                                    'IE: BUTTON CLIP A = DUR 10, LOOP 2
                                    'BANK HAS GUID LIST A,A,B,C,D
                                    'CLIP A WILL HAVE 0 DUR/LOOP STORED, BUT BELOW WE CAN FLAG FOR PROCESS
                                    'they are auto set to Flag ~ Remove Clip when live, after they have played
                                    If Not sGUID Is Nothing Then
                                        LINKBUTTON_PreLoadClipsFromGUIDs(sGUID)
                                    End If
                                Next
                                'Allow things to load, 500ms should be plenty to let the app breathe
                                Dim before As DateTime = Now
                                ' A busy wait of 500 ms that keeps pumping messages, giving the
                                ' preloads time to progress while the window stays responsive,
                                ' before the play pass begins.
                                Do While Now < before.AddMilliseconds(500) : My.Application.DoEvents() : Loop
                                'Now load every video into the players we require... AFTER ALLOWING PRELOAD OF ALL CLIPS
                                For Each sGUID In glob_ButtonPage.MediaButtons(ibtnIndex).LinkedGUIDList
                                    If Not sGUID Is Nothing Then
                                        LINKBUTTON_PlayButtonsFromGUIDs(sGUID)
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Looks up the button for sGUID. For a Video or Image, it clears the target layer and preloads
    ''' the clip there. A RemoteClip is handed to ProcessRemote with False. A Linked button does
    ''' nothing, so a link inside a link is not followed.
    ''' </summary>
    Private Sub LINKBUTTON_PreLoadClipsFromGUIDs(ByVal sGUID As String)
        Dim clsMB As New clsMediaButton
        Dim iBTNIDX As Integer = -1
        If LINKBUTTON_GUIDMatchFound(sGUID, clsMB, iBTNIDX) Then
            'found it
            If Not clsMB Is Nothing Then
                If iBTNIDX >= 0 Then
                    Select Case clsMB.SRC_Type
                        Case clsMediaButton.SRCTypes.Video,
                             clsMediaButton.SRCTypes.Image
                            Dim iDisplayIndex As Integer = glob_GetDisplayIndexFromName(clsMB.VideoDestination)
                            If iDisplayIndex < 0 Then : Exit Sub : End If
                            Dim beforeKill As DateTime = Now
                            'kill anything currently playing
                            If clsMB.ShowOnBackgroundLayer Then
                                ucPlayCntrl(iDisplayIndex).StopPlayList(2) 'BackgroundLayer
                            Else
                                ucPlayCntrl(iDisplayIndex).StopPlayList(7) 'TopLayer
                            End If
                            ' The stop still happens on a locked player, but the new clip is not
                            ' preloaded into it.
                            If ucPlayCntrl(iDisplayIndex).Locked Then : Exit Sub : End If
                            ucPlayCntrl(iDisplayIndex).PreLoadClip(clsMB)
                        Case clsMediaButton.SRCTypes.RemoteClip
                            ProcessRemote(clsMB, False)
                        Case clsMediaButton.SRCTypes.Linked

                    End Select
                End If
            End If
        End If
    End Sub

	Private Property lstTCPClients As List(Of clsPersistantTCPClient)

	Private Sub TCPClient_DataReceived(ByVal sMessage As Byte())
	End Sub

	''' <summary>
	''' Queues Message as ASCII bytes to every client in lstTCPClients whose server address matches
	''' IPAddress after trimming. Several matches each get the message, and no match sends nothing.
	''' </summary>
	Public Sub TCPClientList_SendMessage(ByVal IPAddress As String, ByVal Message As String)
		Dim s As New clsPersistantTCPClient
		For Each s In lstTCPClients
			If s.Server_IPAddress.Trim = IPAddress.Trim Then
				s.EnqueueCommand(System.Text.Encoding.ASCII.GetBytes(Message))
			End If
		Next
	End Sub

	''' <summary>
	''' Lets PassMedia_Sub re-post itself to the form's thread through BeginInvoke.
	''' </summary>
	Delegate Sub PassMedia_Delegate(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)

	''' <summary>
	''' Resolves the target surface name to a display and ignores the request when the index is
	''' negative or no player exists there. A request arriving off the UI thread is posted back to
	''' the form and returns at once. If the posting throws, the exception is caught and that
	''' request is dropped.
	''' </summary>
	Private Sub PassMedia_Sub(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
		Dim displayIndex As Integer = LegacyRemoteDisplayIndexOrDisplayName(cls.sTargetSurfaceName)

		If displayIndex >= 0 AndAlso ucPlayCntrl.Length >= displayIndex + 1 AndAlso ucPlayCntrl(displayIndex) IsNot Nothing Then
			If mvp.InvokeRequired Then
				Dim d As New PassMedia_Delegate(AddressOf PassMedia_Sub)
				Try
					Me.BeginInvoke(d, New Object() {cls})
				Catch ex As Exception

				End Try
			Else

				'Passmedia is always 3D
				If Not cls.AutoStart Then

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

					' Polls the next-clip status of the chosen layer (2 background, 7 top) until
					' it reaches 2 or more or 5 seconds pass. Starting iStatus at -1 makes sure at
					' least one query is made, and DoEvents keeps the window painting while it
					' waits.
					Dim iTimeStart As Date = Now
					Dim iStatus As Short = -1
					Dim iLayer As Short
					If cls.BGLayer = True Then
						iLayer = 2
					Else
						iLayer = 7
					End If
					While (iStatus < 2 And (Now <= iTimeStart.AddSeconds(5)))
						iStatus = mvp.getNextClipStatus(CShort(displayIndex), iLayer)
						Application.DoEvents()
					End While

				Else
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
    ''' Runs only while admin features are locked and an admin password is set; otherwise the click
    ''' does nothing. The prompt counts as accepted on OK or Yes with a non-blank entry. The entry
    ''' is compared with the stored password after it is decrypted. If decryption throws, bLogin is
    ''' set and the comparison is skipped, so the features stay locked. An empty decrypted password
    ''' also leaves them locked.
    ''' </summary>
    Private Sub AdminLoginToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdminLoginToolStripMenuItem.Click
        If glob_AdminFeaturesLocked = True Then
            If Not glob_ProgramSettings.AdminPassword.Trim = "" Then
                Dim oResult As DialogResult = DialogResult.None
                Dim sPass As String = ""
                Using dMsg As New diaMsgBox("To access admin features, enter Admin Password in the box below", "Admin LogIn", True, True, True, True, False, 1, diaMsgBox.FontSize.Font_16)
                    oResult = dMsg.ShowDialog(Me)
                    sPass = dMsg.txtPassword.Text
                    dMsg.Close() : dMsg.Dispose()
                End Using
                If oResult = Windows.Forms.DialogResult.OK Or oResult = Windows.Forms.DialogResult.Yes Then
                    If sPass.Trim <> "" Then
                        Dim oEncrypt As New clsEncrypt("launchpad")
                        Dim bLogin As Boolean = False
                        Dim sSettingsPass As String = ""
                        Try
                            sSettingsPass = oEncrypt.DecryptData(glob_ProgramSettings.AdminPassword)
                        Catch ex As Exception
                            bLogin = True
                        End Try
                        If bLogin = False Then
                            If sSettingsPass = "" Then
                            Else
                                If sSettingsPass = sPass Then
                                    glob_AdminFeaturesLocked = False
                                End If
                            End If
                        End If
                    End If
                End If
                ' A result message is shown after every attempt, including a cancelled prompt,
                ' which reports failure.
                Dim sNotificationMessage$ = ""
                If glob_AdminFeaturesLocked = True Then
                    sNotificationMessage = "Admin LogIn Failed"
                Else
                    sNotificationMessage = "Admin LogIn Success!"
                End If
                Using dMsg = New diaMsgBox(sNotificationMessage, "Login", True, False, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                    dMsg.ShowDialog(Me)
                    dMsg.Dispose()
                End Using
                ' The four settings and page-saving menu items follow the lock state, so a
                ' successful login enables all of them at once.
                If glob_AdminFeaturesLocked = True Then
                    SettingsToolStripMenuItem.Enabled = False
                    NewButtonPageToolStripMenuItem.Enabled = False
                    SaveButtonsToolStripMenuItem.Enabled = False
                    SaveButtonPageAsToolStripMenuItem.Enabled = False
                Else
                    SettingsToolStripMenuItem.Enabled = True
                    NewButtonPageToolStripMenuItem.Enabled = True
                    SaveButtonsToolStripMenuItem.Enabled = True
                    SaveButtonPageAsToolStripMenuItem.Enabled = True
                End If
            End If
        End If
    End Sub

    Private Sub flpUcPlayControls_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles flpUcPlayControls.Scroll

    End Sub

    ''' <summary>
    ''' Preloading (0) is the only value that preloadItems keeps polling, and Ok is the only one
    ''' that ProcessLinkList2 plays. The negative values name the ways a preload can fail.
    ''' </summary>
    Public Enum _PreloadResult
        Preloading = 0
        Ok = 1
        NotRequired = 2
        Ignore = 3
        Err = -1
        NotSupported = -2
        NotImplemented = -3
        FileNotFound = -4
        TimedOut = -5
    End Enum
End Class
