' Routes a click on a media button of the current button page to whatever should play it. Local
' audio goes to the audio control, and display media goes to the play control that
' glob_GetIndexFromName picks from the destination name. External commands and processes get the
' source path, while remote types send one request over a short-lived TCP client. Linked buttons
' are preloaded together: every preload is started, then the code polls until each reports a final
' state or a timeout passes, and only buttons that came back Ok are played. Everything reads the
' shared glob_ButtonPage, ucPlayCntrl and glob_ProgramSettings state.
Imports IxmeVik.modGlobals
Imports System.Threading
Imports System.Windows.Forms.AxHost
Imports Bulb
Imports System.Data.SqlClient
Imports System.Math
Imports System.Net.Sockets
Imports System.Runtime.InteropServices

Partial Public Class frmUI
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks that the button index is valid and the button has a source, then dispatches on
    ''' SRC_Type. Audio, AudioPlaylist and unlocked display playlists return right away. Other types
    ''' run through the remaining If blocks in turn, and at most one of those blocks matches.
    ''' </summary>
    Private Sub PassButtonClick2Preview(ByVal iSelectedButton As Integer)
        If glob_ButtonPage Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons.Length = 0 Then Exit Sub
        ' Bounds check on the index: with 4 buttons, index 4 exits because 4 < 5, while index 3
        ' goes on because 4 < 4 is false.
        If glob_ButtonPage.MediaButtons.Length < (iSelectedButton + 1) Then Exit Sub
        If glob_ButtonPage.MediaButtons(iSelectedButton) Is Nothing Then Exit Sub

        ' A button with a blank path or type None does nothing, so every branch below can rely on
        ' SRC_Path holding text.
        If glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Path.Trim = "" Or _
            glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.None Then Exit Sub


        Dim sFilePath As String = ""
        ' Single audio files are handed straight to the shared audio control and never reach a
        ' display play control.
        If glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.Audio Then
            sFilePath = glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Path
            Uc_Audio1.PassMedia(sFilePath, glob_ButtonPage.MediaButtons(iSelectedButton).LoopMedia, False, False, True)
            sFilePath = ""
            Exit Sub
        End If

        ' Linked buttons pass their GUID list and this index to ProcessLinkList. There is no Exit
        ' Sub here, but none of the later type checks match Linked, so nothing else runs for them.
        If (glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.Linked) AndAlso (glob_ButtonPage.MediaButtons(iSelectedButton).LinkedGUIDList IsNot Nothing) Then
            ProcessLinkList(glob_ButtonPage.MediaButtons(iSelectedButton).LinkedGUIDList, iSelectedButton)
        End If

        If glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.VideoPlaylist Or _
            glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.BugPlaylist Then


            ' The destination is checked before its name is turned into an index, so a missing
            ' output gets a message box and a log entry instead of indexing ucPlayCntrl.
            If glob_DoesDisplayExist(glob_ButtonPage.MediaButtons(iSelectedButton).VideoDestination) = False Then
                MsgBox("Destination Display Output does not exist.We suggest you clear this button and reimport media", MsgBoxStyle.Critical, "Target Missing")
                LOG.AddMSG(Now & " -PassButtonClick2Preview- Destination VideoDestination does not exist", False)
                Exit Sub
            End If

            ' The destination name is turned into the index of its play control in ucPlayCntrl.
            Dim iSelected As Integer = glob_GetIndexFromName(glob_ButtonPage.MediaButtons(iSelectedButton).VideoDestination)

            ' A locked play control ignores the playlist. The code then falls through the later
            ' checks, which never match playlist types, so nothing plays.
            If Not ucPlayCntrl(iSelected).Locked Then
                ucPlayCntrl(iSelected).PassPlayList(glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Path, _
                                                    glob_ButtonPage.MediaButtons(iSelectedButton).LoopMedia, _
                                                    glob_ButtonPage.MediaButtons(iSelectedButton).ShowOnBackgroundLayer, _
                                                    glob_ButtonPage.MediaButtons(iSelectedButton).TransitionName, _
                                                    glob_ButtonPage.MediaButtons(iSelectedButton).TransitionCurve, _
                                                    glob_ButtonPage.MediaButtons(iSelectedButton).TransitionDuration, _
                                                    glob_ButtonPage.MediaButtons(iSelectedButton).RenderAudio, _
                                                    glob_ButtonPage.MediaButtons(iSelectedButton).ResizeMethod)
                Exit Sub
            End If


        ElseIf glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.AudioPlaylist Then
            ' Audio playlists go to the same audio control as single audio files, together with
            ' the loop flag.
            Uc_Audio1.PassPlayList(glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Path, glob_ButtonPage.MediaButtons(iSelectedButton).LoopMedia)
            Exit Sub

        ElseIf glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.ExternalTcpCmd Then
            ' For an external TCP command, SRC_Path holds the command text itself, not a media
            ' file.
            SendExternalCommand(glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Path)
        End If
        If glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.StartProcess Then
            ' For StartProcess, SRC_Path is handed unchanged to StartExternalProcess.
            StartExternalProcess(glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Path)
        End If
        If glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.None Then Exit Sub

        If glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.Image Or _
            glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.Video Or _
            glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.Template Then
            ' Here the destination is trimmed and upper-cased before the lookup. Unlike the
            ' playlist branch, this path does not call glob_DoesDisplayExist first.
            Dim iSelected As Integer = glob_GetIndexFromName(glob_ButtonPage.MediaButtons(iSelectedButton).VideoDestination.Trim.ToUpper)
            sFilePath = glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Path
            ' The arguments are positional, so their order must match PassMedia4_3D's signature.
            ' Calling ToString on ThumbnailPath means this line needs ThumbnailPath to be set.
            ucPlayCntrl(iSelected).PassMedia4_3D(sFilePath, _
                                                 glob_ButtonPage.MediaButtons(iSelectedButton).TransitionName, _
                                                 glob_ButtonPage.MediaButtons(iSelectedButton).TransitionCurve, _
                                                 glob_ButtonPage.MediaButtons(iSelectedButton).TransitionDuration, _
                                                 glob_ButtonPage.MediaButtons(iSelectedButton).LoopMedia, _
                                                 False, _
                                                 glob_ButtonPage.MediaButtons(iSelectedButton).ShowOnBackgroundLayer, _
                                                 True, _
                                                 glob_ButtonPage.MediaButtons(iSelectedButton).ThumbnailPath.ToString, _
                                                 True, _
                                                 False, _
                                                 glob_ButtonPage.MediaButtons(iSelectedButton).AutoCloseAtEnd, _
                                                 glob_ButtonPage.MediaButtons(iSelectedButton).RenderAudio, _
                                                 glob_ButtonPage.MediaButtons(iSelectedButton).ClipStopMethod, _
                                                 glob_ButtonPage.MediaButtons(iSelectedButton).ResizeMethod)
            sFilePath = ""
        End If


        ' Each remote type builds its own client for this one click, then opens a connection,
        ' sends a single request and closes it again. No connection is kept between clicks.
        If glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.RemoteAudio Or _
            glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.RemoteBug Or _
            glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.RemoteClip Or _
            glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.RemoteAudioPlaylist Or _
            glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.RemoteBugPlaylist Or _
            glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.RemoteVideoPlaylist Then


            Dim oTmpExternalControl As New clsExternalControlClient
            oTmpExternalControl.PrimaryRemoteIPAddress = glob_ButtonPage.MediaButtons(iSelectedButton).Remote_PrimaryIP
            oTmpExternalControl.BackupRemoteIPAddress = glob_ButtonPage.MediaButtons(iSelectedButton).Remote_BackupIP
            ' Port parsing: "tcp:5000" becomes "TCP:5000", which splits into two parts, so the
            ' port is 5000. "TCP:5000:1" has three parts and falls back to 1001, as does any
            ' setting without "TCP:". CInt throws if the part after the colon is not numeric.
            If glob_ProgramSettings.RemoteTCPPort <> "" And glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Contains("TCP:") Then
                Dim tmpSplit() As String = glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Split(":"c)
                If tmpSplit IsNot Nothing Then
                    If tmpSplit.Length = 2 Then
                        If tmpSplit(1) IsNot Nothing Then
                            oTmpExternalControl.RemotePort = CInt(tmpSplit(1))
                        Else
                            oTmpExternalControl.RemotePort = 1001
                        End If
                    Else
                        oTmpExternalControl.RemotePort = 1001
                    End If
                Else
                    oTmpExternalControl.RemotePort = 1001
                End If
            Else
                oTmpExternalControl.RemotePort = 1001
            End If


            ' This options object is filled completely only for PLAY. STOP fills in only the
            ' fields that the bug and clip stop calls need.
            Dim tmpTargetedClip = New ucExternalCntrl_TCP.clsRemoteClipOption

            ' Remote_Command is compared after Trim and ToUpper, so "play" and " Play " both
            ' match. Any command other than PLAY or STOP sends nothing.
            If glob_ButtonPage.MediaButtons(iSelectedButton).Remote_Command.Trim.ToUpper = "PLAY" Then
                tmpTargetedClip.BGLayer = glob_ButtonPage.MediaButtons(iSelectedButton).ShowOnBackgroundLayer
                tmpTargetedClip.Looping = glob_ButtonPage.MediaButtons(iSelectedButton).LoopMedia
                tmpTargetedClip.AutoClose = glob_ButtonPage.MediaButtons(iSelectedButton).AutoCloseAtEnd
                tmpTargetedClip.AutoStart = True
                tmpTargetedClip.AudioEnabled = glob_ButtonPage.MediaButtons(iSelectedButton).RenderAudio
                tmpTargetedClip.AutoRewind = False
                tmpTargetedClip.TransitionCurve = glob_ButtonPage.MediaButtons(iSelectedButton).TransitionCurve
                tmpTargetedClip.TransitionDuration = glob_ButtonPage.MediaButtons(iSelectedButton).TransitionDuration
                tmpTargetedClip.TransitionName = glob_ButtonPage.MediaButtons(iSelectedButton).TransitionName
                tmpTargetedClip.FilePath = glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Path
                ' The surface index goes through CShort before it becomes a string, so values
                ' outside -32768..32767 throw an OverflowException here.
                tmpTargetedClip.shTargetSurface = CStr(CShort(glob_ButtonPage.MediaButtons(iSelectedButton).Remote_SurfaceIndex))
                tmpTargetedClip.sTargetSurfaceName = glob_ButtonPage.MediaButtons(iSelectedButton).Remote_SurfaceName
                tmpTargetedClip.ResizeOption = glob_ButtonPage.MediaButtons(iSelectedButton).ResizeMethod

                If glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.RemoteAudio Then
                    ' Each PLAY branch uses the same pattern: open the connection, send, log a
                    ' failed send, then close. CloseConnection runs only when OpenConnection
                    ' succeeded.
                    If oTmpExternalControl.OpenConnection(1) Then
                        If oTmpExternalControl.PlayAudio(tmpTargetedClip) = False Then
                            LOG.AddMSG("Remote Button Failed -> PlayAudio", True)
                        End If
                        oTmpExternalControl.CloseConnection()
                    Else
                        LOG.AddMSG("Remote Connection Failed -> PlayAudio", True)
                    End If

                ElseIf glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.RemoteBug Then
                    If oTmpExternalControl.OpenConnection(1) Then
                        If oTmpExternalControl.PlayBug(tmpTargetedClip) = False Then
                            LOG.AddMSG("Remote Button Failed -> PlayBug", True)
                        End If
                        oTmpExternalControl.CloseConnection()
                    Else
                        LOG.AddMSG("Remote Connection Failed -> PlayBug", True)
                    End If

                ElseIf glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.RemoteClip Then
                    If oTmpExternalControl.OpenConnection(1) Then
                        If oTmpExternalControl.PlayVideoOrImage(tmpTargetedClip) = False Then
                            LOG.AddMSG("Remote Button Failed -> PlayVideoOrImage", True)
                        End If
                        oTmpExternalControl.CloseConnection()
                    Else
                        LOG.AddMSG("Remote Connection Failed -> PlayVideoOrImage", True)
                    End If

                ElseIf glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.RemoteVideoPlaylist Then
                    If oTmpExternalControl.OpenConnection(1) Then
                        ' Remote playlists reuse the same filled options object; the playlist
                        ' source is taken from FilePath, just as for single clips.
                        If oTmpExternalControl.PLAY_VideoPlaylist(tmpTargetedClip) = False Then
                            LOG.AddMSG("Remote Button Failed -> PlayVideoOrImage", True)
                        End If
                        oTmpExternalControl.CloseConnection()
                    Else
                        LOG.AddMSG("Remote Connection Failed -> PlayVideoOrImage", True)
                    End If

                ElseIf glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.RemoteBugPlaylist Then
                    If oTmpExternalControl.OpenConnection(1) Then
                        If oTmpExternalControl.PLAY_BugPlaylist(tmpTargetedClip) = False Then
                            LOG.AddMSG("Remote Button Failed -> PlayVideoOrImage", True)
                        End If
                        oTmpExternalControl.CloseConnection()
                    Else
                        LOG.AddMSG("Remote Connection Failed -> PlayVideoOrImage", True)
                    End If

                ElseIf glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.RemoteAudioPlaylist Then
                    If oTmpExternalControl.OpenConnection(1) Then
                        If oTmpExternalControl.PLAY_AudioPlaylist(tmpTargetedClip) = False Then
                            LOG.AddMSG("Remote Button Failed -> PlayVideoOrImage", True)
                        End If
                        oTmpExternalControl.CloseConnection()
                    Else
                        LOG.AddMSG("Remote Connection Failed -> PlayVideoOrImage", True)
                    End If
                End If
            ElseIf glob_ButtonPage.MediaButtons(iSelectedButton).Remote_Command.Trim.ToUpper = "STOP" Then
                ' Stopping remote audio sends no clip options, so the options object stays unused
                ' on this path.
                If glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.RemoteAudio Then
                    If oTmpExternalControl.OpenConnection(1) Then
                        If oTmpExternalControl.StopAudio() = False Then
                            LOG.AddMSG("Remote Button Failed -> STOPAUDIO", True)
                        End If
                        oTmpExternalControl.CloseConnection()
                    Else
                        LOG.AddMSG("Remote Connection Failed -> STOPAUDIO", True)
                    End If

                ElseIf glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.RemoteBug Then
                    ' These fields must be set again here because the PLAY block that normally
                    ' fills them did not run for a STOP command.
                    tmpTargetedClip.shTargetSurface = CStr(CShort(glob_ButtonPage.MediaButtons(iSelectedButton).Remote_SurfaceIndex))
                    tmpTargetedClip.sTargetSurfaceName = glob_ButtonPage.MediaButtons(iSelectedButton).Remote_SurfaceName
                    tmpTargetedClip.BGLayer = glob_ButtonPage.MediaButtons(iSelectedButton).ShowOnBackgroundLayer

                    If oTmpExternalControl.OpenConnection(1) Then
                        If oTmpExternalControl.StopBug(tmpTargetedClip) = False Then
                            LOG.AddMSG("Remote Button Failed -> STOPBUG", True)
                        End If
                        oTmpExternalControl.CloseConnection()
                    Else
                        LOG.AddMSG("Remote Connection Failed -> STOPBUG", True)
                    End If
                ElseIf glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.RemoteClip Then
                    ' A remote clip stop needs the same surface and layer details as a bug stop,
                    ' so the same three fields are filled before StopVideoOrImage.
                    tmpTargetedClip.shTargetSurface = CStr(CShort(glob_ButtonPage.MediaButtons(iSelectedButton).Remote_SurfaceIndex))
                    tmpTargetedClip.sTargetSurfaceName = glob_ButtonPage.MediaButtons(iSelectedButton).Remote_SurfaceName
                    tmpTargetedClip.BGLayer = glob_ButtonPage.MediaButtons(iSelectedButton).ShowOnBackgroundLayer

                    If oTmpExternalControl.OpenConnection(1) Then
                        If oTmpExternalControl.StopVideoOrImage(tmpTargetedClip) = False Then
                            LOG.AddMSG("Remote Button Failed -> STOPCLIP", True)
                        End If
                        oTmpExternalControl.CloseConnection()
                    Else
                        LOG.AddMSG("Remote Connection Failed -> STOPCLIP", True)
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Outcome codes for linked-button preloading. Preloading marks an item that is still pending
    ''' and is re-polled. Ok is the only result that later leads to playback. The other values are
    ''' final and just leave the item unplayed.
    ''' </summary>
    Private Enum _PreloadResult
        Preloading
        Ok
        Err
        Timeout
        Ignore
        NotSupported
        NotRequired
        NotImplemented
        TimedOut
    End Enum

    ''' <summary>
    ''' Walks the page in its own button order, not the GUID list order, and keeps each button whose
    ''' GUID is in the list. A GUID listed twice still yields its button once, and GUIDs with no
    ''' matching button are skipped without error.
    ''' </summary>
    Private Function getLinkedButtonsList(linkedGUIDList As List(Of String)) As List(Of clsMediaButton)
        Dim output As New List(Of clsMediaButton)
        For Each btn As clsMediaButton In glob_ButtonPage.MediaButtons
            If linkedGUIDList.IndexOf(btn.ButtonGUID) > -1 Then
                output.Add(btn)
            End If
        Next
        Return output
    End Function

    ''' <summary>
    ''' Starts a preload on the play control for the button's destination and reports Preloading,
    ''' which means the result must be polled later. It returns Ignore when there are no displays or
    ''' play controls, or when the index is past the end of the array.
    ''' </summary>
    Private Function preloadVideo(btn As clsMediaButton) As _PreloadResult
        Dim output As _PreloadResult = _PreloadResult.Ignore
        If Displays IsNot Nothing AndAlso ucPlayCntrl IsNot Nothing Then
            Dim iCurrent As Integer = glob_GetIndexFromName(btn.VideoDestination)
            ' Bounds check on the play control array: with 2 controls only indexes 0 and 1 pass,
            ' so index 2 skips the preload.
            If ucPlayCntrl.Length > iCurrent Then
                ucPlayCntrl(iCurrent).PreLoadClip(btn)
                output = _PreloadResult.Preloading
            End If
        End If

        Return output
    End Function

    ''' <summary>
    ''' Only Image and Video buttons really start a preload. The other types get a final code right
    ''' away, so the polling loop never waits on them.
    ''' </summary>
    Private Function preloadItem(btn As clsMediaButton) As _PreloadResult
        Dim output As _PreloadResult = _PreloadResult.NotSupported

        Select Case btn.SRC_Type
            Case clsMediaButton.SRCTypes.Image, clsMediaButton.SRCTypes.Video
                output = preloadVideo(btn)
            Case clsMediaButton.SRCTypes.Template, clsMediaButton.SRCTypes.Audio, clsMediaButton.SRCTypes.AudioPlaylist, _
                clsMediaButton.SRCTypes.VideoPlaylist, clsMediaButton.SRCTypes.BugPlaylist
                output = _PreloadResult.NotRequired
            Case clsMediaButton.SRCTypes.RemoteAudio, clsMediaButton.SRCTypes.RemoteBug, clsMediaButton.SRCTypes.RemoteAudioPlaylist, _
                clsMediaButton.SRCTypes.RemoteBugPlaylist
                output = _PreloadResult.NotImplemented
            Case clsMediaButton.SRCTypes.Linked
                output = _PreloadResult.NotSupported
            Case clsMediaButton.SRCTypes.ExternalTcpCmd
                output = _PreloadResult.NotImplemented
            Case Else
                output = _PreloadResult.NotSupported
        End Select

        Return output
    End Function


    ''' <summary>
    ''' Reads the state of the next clip that mvp holds for this destination index. The layer is 2
    ''' for background-layer buttons and 7 otherwise, so it must match the layer the preload used.
    ''' When there are no play controls or the index is out of range, the state stays Dimentioned
    ''' and the result is NotSupported.
    ''' </summary>
    Private Function checkPreloadStatus(btn As clsMediaButton) As _PreloadResult
        Dim output As _PreloadResult = _PreloadResult.NotSupported
        Dim clipState As _PlayerState = _PlayerState.Dimentioned
        If ucPlayCntrl IsNot Nothing Then
            Dim iCurrent As Integer = glob_GetIndexFromName(btn.VideoDestination)
            If ucPlayCntrl.Length > iCurrent Then
                Dim layer As Short
                If btn.ShowOnBackgroundLayer Then
                    layer = 2
                    clipState = mvp.getNextClipStatus(CShort(iCurrent), layer)
                Else
                    layer = 7
                    clipState = mvp.getNextClipStatus(CShort(iCurrent), layer)
                End If
            End If
        End If

        ' Stopped, Uninitialized and Initializing count as still loading and keep the item
        ' pending. Ready, Paused and Running count as loaded. Any state not listed gives
        ' NotSupported.
        Select Case clipState
            Case _PlayerState.Ready, _PlayerState.Paused, _PlayerState.Running
                output = _PreloadResult.Ok
            Case _PlayerState.ClipError
                output = _PreloadResult.Err
            Case _PlayerState.Uninitialized, _PlayerState.Initializing, _PlayerState.Stopped
                output = _PreloadResult.Preloading
            Case Else
                output = _PreloadResult.NotSupported
        End Select

        Return output
    End Function

    ''' <summary>
    ''' First starts every preload so they load side by side, then polls all pending items in one
    ''' loop. The returned list matches btnList index for index.
    ''' </summary>
    Private Function preloadItems(btnList As List(Of clsMediaButton)) As List(Of _PreloadResult)
        Dim output As New List(Of _PreloadResult)
        For Each btn As clsMediaButton In btnList
            output.Add(preloadItem(btn))
        Next

        Dim playPermitted As Boolean = False
        Dim timedOut As Boolean = False

        Dim startTime As DateTime = Now
        Dim interval As TimeSpan
        Do
            ' DoEvents keeps the form responsive and lets other queued UI work run while this loop
            ' blocks the calling thread.
            Application.DoEvents()

            interval = Now - startTime
            ' The timeout is measured from when polling starts, after all preloads have been
            ' kicked off, against _PreloadTimeOutValMs.
            timedOut = interval.TotalMilliseconds > _PreloadTimeOutValMs

            ' playPermitted starts each pass as true and drops to false when any item is still
            ' loading, so the loop ends only once nothing is pending.
            playPermitted = True
            For i As Integer = 0 To btnList.Count - 1
                If output(i) = _PreloadResult.Preloading Then
                    ' When time runs out, every item still pending is marked TimedOut in that same
                    ' pass, and the loop then exits. Items already final keep their results.
                    If timedOut Then
                        output(i) = _PreloadResult.TimedOut
                    Else
                        Dim btn As New clsMediaButton
                        btn = btnList(i)
                        ' A button is polled only while its result is Preloading, so a final
                        ' answer is never overwritten by a later poll.
                        Dim res = checkPreloadStatus(btn)
                        If res <> _PreloadResult.Preloading Then
                            output(i) = res
                        Else
                            playPermitted = False
                        End If
                    End If
                End If
            Next
            ' Sleeps 1 ms between passes so the loop does not spin at full speed. The sleep is
            ' skipped on the last pass.
            If Not playPermitted And Not timedOut Then Thread.Sleep(1)

        Loop Until playPermitted Or timedOut

        Return output
    End Function

    ''' <summary>
    ''' Plays the already-loaded next clip on the button's destination. The result is false when
    ''' there are no displays or play controls, or when the index is past the end of the array.
    ''' </summary>
    Private Function playButton(btn As clsMediaButton) As Boolean
        Dim success As Boolean = False
        If Displays IsNot Nothing AndAlso ucPlayCntrl IsNot Nothing Then
            Dim iCurrent As Integer = glob_GetIndexFromName(btn.VideoDestination)
            If ucPlayCntrl.Length > iCurrent Then
                If glob_ProgramSettings.Debug Then LOG.AddMSG("frmUI->ProcessLinks2->PlayButton " & btn.SRC_Path, False)
                success = ucPlayCntrl(iCurrent).PlayNextClip(btn, False)
            End If
        End If

        Return success
    End Function

    ''' <summary>
    ''' Resolves linked GUIDs to buttons, preloads them all and then plays each one whose preload
    ''' came back Ok, in page order. Buttons with any other result, including NotRequired types such
    ''' as audio, are not played here.
    ''' </summary>
    Private Sub ProcessLinkList2(linkList As List(Of String), ibtnIndex As Integer)
        Dim btnLst As List(Of clsMediaButton) = getLinkedButtonsList(linkList)
        Dim result As List(Of _PreloadResult)
        Dim runbtnOK = False
        If glob_ProgramSettings.Debug Then LOG.AddMSG("frmUI->ProcessLinks2->PreloadItems starting " & btnLst.Count & "items", False)
        result = preloadItems(btnLst)
        If glob_ProgramSettings.Debug Then LOG.AddMSG("frmUI->ProcessLinks2->PreloadItems finished " & btnLst.Count & "items", False)
        ' In debug mode each result is logged as its numeric enum value, in the same order as
        ' btnLst.
        For i As Integer = 0 To result.Count - 1
            If glob_ProgramSettings.Debug Then LOG.AddMSG("frmUI->ProcessLinks2->PreloadItems[" & i & "] = " & CInt(result(i)), False)
        Next

        ' result was built from btnLst, so both lists share one index. Only the Ok case leads to
        ' playback; every other result skips the button.
        For i As Integer = 0 To btnLst.Count - 1
            runbtnOK = False
            Dim res As _PreloadResult = result(i)
            Select Case res
                Case _PreloadResult.Ok
                    Dim btn As clsMediaButton = btnLst(i)
                    If glob_ProgramSettings.Debug Then LOG.AddMSG("frmUI->ProcessLinks2->PreloadItems " & btn.SRC_Path, False)
                    runbtnOK = playButton(btn)
                    If glob_ProgramSettings.Debug Then LOG.AddMSG("frmUI->ProcessLinks2->playButon Complete " & btn.SRC_Path, False)
            End Select
        Next
    End Sub

End Class
