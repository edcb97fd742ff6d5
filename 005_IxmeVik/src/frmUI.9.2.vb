' Routes a clicked media button to the right player by its source type: local audio, display
' playlists, single clips, external TCP commands, new processes, or commands for remote servers
' over persistent TCP clients. Linked buttons hold a list of other buttons' GUIDs. Before that
' list is processed, it is cleaned of recursive entries, unknown GUIDs and media conflicts.
' ProcessLinkList2 turns the GUIDs into buttons, asks each display control to preload its clip,
' then polls until every preload settles or times out, and plays only the items that came back Ok.
' All methods share glob_ButtonPage.MediaButtons, the ucPlayCntrl array indexed by display, and
' the lstTCPClients list.
#Region "Imports"

Imports System
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Management
Imports System.Threading
Imports System.Windows


Imports IxmeVik.clsDisplaySurface

Imports MySql.Data
Imports MySql.Data.Types
Imports MySql.Data.MySqlClient
Imports Newtonsoft.Json
Imports System.Net.Sockets
#End Region


Partial Public Class frmUI
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the guards in order, so a missing page, a missing array, an out-of-range index or a
    ''' missing button exits before any member is read. SRC_Type is a single value, so at most one
    ''' of the later type branches does work for a given click.
    ''' </summary>
    Private Sub PassButtonClick2Preview(ByVal iSelectedButton As Integer)
        If glob_ButtonPage Is Nothing = True Then Exit Sub
        If glob_ButtonPage.MediaButtons Is Nothing = True Then Exit Sub
        ' The index is out of range when Length is not at least index + 1. For example, with 10
        ' buttons, index 10 gives 10 < 11 and exits, while index 9 passes.
        If glob_ButtonPage.MediaButtons.Length < (iSelectedButton + 1) = True Then Exit Sub
        If glob_ButtonPage.MediaButtons(iSelectedButton) Is Nothing = True Then Exit Sub
        ' A path that is empty or only spaces, or a type of None, means there is nothing to play.
        ' `Or` evaluates both sides.
        If glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Path.Trim = "" Or glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.None Then Exit Sub


        LOG.AddMSG("PassButton " & iSelectedButton.ToString & " Type " & glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type.ToString & " [" & glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Path.ToString & "]", False)
        Dim tPath As String = ""

        ' Local audio goes only to the audio control and returns here, so it never reaches the
        ' display-based branches below.
        If glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.Audio Then
            PassButtonClick2Preview_AUDIO(iSelectedButton)
            Exit Sub
        End If

        ' A Linked button is processed only when its list object exists. A list that exists but is
        ' empty still goes through cleaning and ProcessLinkList.
        If glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.Linked AndAlso glob_ButtonPage.MediaButtons(iSelectedButton).LinkedGUIDList IsNot Nothing Then
            PassButtonClick2Preview_LINK(iSelectedButton)
        End If

        If glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.VideoPlaylist Or glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.BugPlaylist Then
            PassButtonClick2Preview_VideoBugPLAYLIST(iSelectedButton)
        ElseIf glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.AudioPlaylist Then
            PassButtonClick2Preview_AudioPLAYLIST(iSelectedButton)
        End If

        If glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.ExternalTcpCmd Then
            SendExternalCommand(glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Path)
        End If
        If glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.StartProcess Then
            StartExternalProcess(glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Path)
        End If


        If glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type <> clsMediaButton.SRCTypes.None Then

            If glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.Image Or glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.Video Or glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.Template Then
                ' The destination name is trimmed and upper-cased before lookup. A negative index
                ' means no display matched, and the click is silently dropped.
                Dim iSelectedDisplay As Integer = glob_GetDisplayIndexFromName(glob_ButtonPage.MediaButtons(iSelectedButton).VideoDestination.Trim.ToUpper)
                If iSelectedDisplay < 0 Then Exit Sub
                tPath = glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Path
                ' Image, Video and Template buttons all go through PassMedia4_3D. The transition,
                ' loop, layer, thumbnail, auto-close, audio, stop and resize settings are taken
                ' straight from the button, and the remaining arguments are fixed literals.
                ucPlayCntrl(iSelectedDisplay).PassMedia4_3D(tPath, glob_ButtonPage.MediaButtons(iSelectedButton).TransitionName, glob_ButtonPage.MediaButtons(iSelectedButton).TransitionCurve, glob_ButtonPage.MediaButtons(iSelectedButton).TransitionDuration, glob_ButtonPage.MediaButtons(iSelectedButton).LoopMedia, False, glob_ButtonPage.MediaButtons(iSelectedButton).ShowOnBackgroundLayer, True, glob_ButtonPage.MediaButtons(iSelectedButton).ThumbnailPath.ToString, True, False, glob_ButtonPage.MediaButtons(iSelectedButton).AutoCloseAtEnd, glob_ButtonPage.MediaButtons(iSelectedButton).RenderAudio, glob_ButtonPage.MediaButtons(iSelectedButton).ClipStopMethod, glob_ButtonPage.MediaButtons(iSelectedButton).ResizeMethod)
                tPath = ""
            End If

            ' Every remote type is forwarded to ProcessRemote with AutoStart left at its default
            ' of True.
            If glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.RemoteAudio Or glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.RemoteBug Or glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.RemoteClip Or glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.RemoteAudioPlaylist Or glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.RemoteBugPlaylist Or glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.RemoteVideoPlaylist Then
                ProcessRemote(glob_ButtonPage.MediaButtons(iSelectedButton))
            End If

        End If

    End Sub

    Private Sub PassButtonClick2Preview_AudioPLAYLIST(ByVal iSelectedButton As Integer)

        ' Audio playlists go to the single audio control with the button's loop flag. No
        ' destination or lock checks are made.
        Uc_Audio1.PassPlayList(glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Path, glob_ButtonPage.MediaButtons(iSelectedButton).LoopMedia)

    End Sub
    Private Sub PassButtonClick2Preview_VideoBugPLAYLIST(ByVal iSelectedButton As Integer)
        ' Unlike the single-clip path, a missing destination here raises a critical message box
        ' and a log entry. The name is passed as stored, not trimmed or upper-cased.
        If glob_DoesDisplayExist(glob_ButtonPage.MediaButtons(iSelectedButton).VideoDestination) = False Then
            MsgBox("Destination Display Output does not exist.We suggest you clear this button and reimport media", MsgBoxStyle.Critical, "Target Missing")
            LOG.AddMSG(Now & " -PassButtonClick2Preview- Destination VideoDestination does not exist", False)
            Exit Sub
        End If
        Dim iSelectedDisplay As Integer = glob_GetDisplayIndexFromName(glob_ButtonPage.MediaButtons(iSelectedButton).VideoDestination)
        If iSelectedDisplay < 0 Then Exit Sub
        Dim sTargetPath As String = glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Path
        ' A locked player control ignores the playlist without any message.
        If ucPlayCntrl(iSelectedDisplay).Locked = True Then Exit Sub

        ucPlayCntrl(iSelectedDisplay).PassPlayList(sTargetPath, glob_ButtonPage.MediaButtons(iSelectedButton).LoopMedia, glob_ButtonPage.MediaButtons(iSelectedButton).ShowOnBackgroundLayer, glob_ButtonPage.MediaButtons(iSelectedButton).TransitionName, glob_ButtonPage.MediaButtons(iSelectedButton).TransitionCurve, glob_ButtonPage.MediaButtons(iSelectedButton).TransitionDuration, glob_ButtonPage.MediaButtons(iSelectedButton).RenderAudio, glob_ButtonPage.MediaButtons(iSelectedButton).ResizeMethod)
    End Sub

    Private Sub PassButtonClick2Preview_AUDIO(ByVal iSelectedButton As Integer)
        Dim tPath As String = glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Path
        ' Audio needs a real local file. Both the empty-path and missing-file cases are logged
        ' with the True flag and skipped.
        If String.IsNullOrEmpty(tPath) = True Then
            LOG.AddMSG("PassButtonClick2Preview_AUDIO:  SRC Path was NULL", True)
            Exit Sub
        End If

        If File.Exists(tPath) = False Then
            LOG.AddMSG("PassButtonClick2Preview_AUDIO:  SRC Path did not exist", True)
            Exit Sub
        End If

        Dim bPlay As Boolean = True
        Dim bLoop As Boolean = glob_ButtonPage.MediaButtons(iSelectedButton).LoopMedia

        ' bPlay is always True here, so the audio control is told to start, and loops when the
        ' button's LoopMedia is set.
        Uc_Audio1.PassMedia(tPath, bLoop, True, False, bPlay)

        tPath = ""

    End Sub
    Private Sub PassButtonClick2Preview_LINK(ByVal iSelectedButton As Integer)

        ' Cleaning happens in this order, before the splash appears and before the list is
        ' processed. Recursive references are removed first, then GUIDs with no matching button,
        ' then entries that conflict over the same output.
        CleanLinkListRemoveRecursiveCalls(iSelectedButton, glob_ButtonPage.MediaButtons(iSelectedButton).ButtonGUID)
        CleanLinkListRemoveInvalidUUIDs(iSelectedButton)
        CleanLinkListRemoveMediaConflicts(iSelectedButton)

        show_working_splash()
        ProcessLinkList(glob_ButtonPage.MediaButtons(iSelectedButton).LinkedGUIDList, iSelectedButton)
        hide_working_splash()


    End Sub

    ''' <summary>
    ''' Commands from ProcessRemote reach only servers that already have a client in this list. When
    ''' it is Nothing or empty, nothing is sent.
    ''' </summary>
    Private Property lstTCPClients As List(Of clsPersistantTCPClient)
    ''' <summary>
    ''' Builds one command string from the button and queues it as ASCII bytes on every client whose
    ''' server address matches the primary or backup IP.
    ''' </summary>
    Private Sub ProcessRemote(ByVal Btn As clsMediaButton, Optional AutoStart As Boolean = True)

        Dim rcO As New ucExternalCntrl_TCP.clsRemoteClipOption
        Dim rcCB As New clsExternalControlProtocolCommandBuilder
        Dim lstTargets As New List(Of String)

        ' Only non-empty addresses become targets, and each is trimmed. With no primary and no
        ' backup IP the method does nothing.
        If Btn.Remote_PrimaryIP <> "" Then lstTargets.Add(Btn.Remote_PrimaryIP.Trim)
        If Btn.Remote_BackupIP <> "" Then lstTargets.Add(Btn.Remote_BackupIP.Trim)

        If lstTargets IsNot Nothing AndAlso lstTargets.Count > 0 Then

            Dim tmp As String = ""

            ' The command word is trimmed and compared in upper case, so " play " matches. Any
            ' word other than PLAY or STOP leaves tmp empty, and nothing is sent.
            If Btn.Remote_Command.Trim.ToUpper = "PLAY" Then

                ' The option object is filled only for PLAY. AutoRewind is always False, and
                ' AutoStart comes from the caller.
                rcO.BGLayer = Btn.ShowOnBackgroundLayer
                rcO.Looping = Btn.LoopMedia
                rcO.AutoClose = Btn.AutoCloseAtEnd
                rcO.AutoStart = AutoStart
                rcO.AudioEnabled = Btn.RenderAudio
                rcO.AutoRewind = False
                rcO.TransitionCurve = Btn.TransitionCurve
                rcO.TransitionDuration = Btn.TransitionDuration
                rcO.TransitionName = Btn.TransitionName
                rcO.FilePath = Btn.SRC_Path
                rcO.sTargetSurfaceName = Btn.Remote_SurfaceName
                rcO.ResizeOption = Btn.ResizeMethod

                If Btn.SRC_Type = clsMediaButton.SRCTypes.RemoteAudio Then
                    tmp = rcCB.BuildPlayAudioCMD(rcO)
                ElseIf Btn.SRC_Type = clsMediaButton.SRCTypes.RemoteBug Then
                    tmp = rcCB.BuildPlayBugCMD(rcO)
                ElseIf Btn.SRC_Type = clsMediaButton.SRCTypes.RemoteClip Then
                    tmp = rcCB.BuildPlayClipCMD(rcO)
                ElseIf Btn.SRC_Type = clsMediaButton.SRCTypes.RemoteVideoPlaylist Then
                    tmp = rcCB.BuildPlayVideoPlaylistCMD(rcO)
                ElseIf Btn.SRC_Type = clsMediaButton.SRCTypes.RemoteBugPlaylist Then
                    tmp = rcCB.BuildPlayBugPlaylistCMD(rcO)
                ElseIf Btn.SRC_Type = clsMediaButton.SRCTypes.RemoteAudioPlaylist Then
                    tmp = rcCB.BuildPlayAudioPlaylistCMD(rcO)
                End If

            ElseIf Btn.Remote_Command.Trim.ToUpper = "STOP" Then
                If Btn.SRC_Type = clsMediaButton.SRCTypes.RemoteAudio Then
                    tmp = rcCB.BuildStopAudioCommand
                ElseIf Btn.SRC_Type = clsMediaButton.SRCTypes.RemoteBug Then
                    rcO.sTargetSurfaceName = Btn.Remote_SurfaceName
                    rcO.BGLayer = Btn.ShowOnBackgroundLayer
                    tmp = rcCB.BuildStopBugCMD(rcO)
                ElseIf Btn.SRC_Type = clsMediaButton.SRCTypes.RemoteClip Then
                    rcO.sTargetSurfaceName = Btn.Remote_SurfaceName
                    rcO.BGLayer = Btn.ShowOnBackgroundLayer
                    tmp = rcCB.BuildStopVideoCMD(rcO)
                End If

            End If

            ' Each target is matched against every client by trimmed address, so more than one
            ' client with the same address each receives the command. An exception from one client
            ' is caught, so the remaining clients are still tried.
            If tmp.Trim <> "" Then
                For Each srv As String In lstTargets
                    If srv IsNot Nothing AndAlso lstTCPClients IsNot Nothing AndAlso lstTCPClients.Count > 0 Then
                        For Each cli As clsPersistantTCPClient In lstTCPClients
                            If cli IsNot Nothing AndAlso cli.Server_IPAddress.Trim = srv.Trim Then
                                Try
                                    cli.EnqueueCommand(System.Text.Encoding.ASCII.GetBytes(tmp))
                                Catch ex As Exception

                                End Try
                            End If
                        Next
                    End If
                Next

            End If

        End If
    End Sub

    ''' <summary>
    ''' Walks the page in button order, not link-list order, so the returned list follows page
    ''' order. IndexOf uses default string equality, so a GUID that differs only by case will not
    ''' match. Nothing entries on the page are skipped, so the result never contains Nothing.
    ''' </summary>
    Private Function getLinkedButtonsList(linkedGUIDList As List(Of String)) As List(Of clsMediaButton)
        Dim lst As New List(Of clsMediaButton)

        '//build list of linked buttons
        Dim btn As clsMediaButton = Nothing
        For Each btn In glob_ButtonPage.MediaButtons
            If btn IsNot Nothing Then
                If linkedGUIDList.IndexOf(btn.ButtonGUID) > -1 Then
                    lst.Add(btn)
                End If
            End If
        Next

        Return lst
    End Function

    ''' <summary>
    ''' Returns Ignore when the displays or controls are missing, when the destination is unknown,
    ''' or when the index lies past the control array. Returns Preloading only after PreLoadClip has
    ''' been issued.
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
    ''' Only Image and Video are actually preloaded. Template, audio and playlist types report
    ''' NotRequired. RemoteClip and RemoteVideoPlaylist are not listed, so they fall to Case Else
    ''' and report NotSupported.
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
    ''' Maps the player state of the button's target layer to a preload result. Layer 2 is used for
    ''' the background and 7 otherwise. If the display lookup fails or the index is past the array,
    ''' sts keeps its starting value and the result is NotSupported.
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

        ' Paused, Ready and Running count as loaded. ClipError is reported as Err. Stopped,
        ' Initializing and Uninitialized keep Preloading, so preloadItems keeps polling that item.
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
    ''' Nothing entries are skipped when results are added, so resultList lines up with btnList only
    ''' when btnList has none. That holds for lists built by getLinkedButtonsList.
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

        ' DoEvents keeps the UI responsive while waiting. Despite its name, retry ends the loop:
        ' it starts True each pass and turns False when any item is still preloading. For example,
        ' with [Preloading, NotRequired, Preloading], suppose pass one turns item 0 into Ok while
        ' item 2 stays Preloading; retry becomes False and the loop sleeps. If pass two turns item
        ' 2 into Ok, retry stays True and the loop exits.
        Do
            Application.DoEvents()
            delta = Now - startTS
            ' The timeout is judged once per pass, before the items are checked. On the pass where
            ' it first holds, every item still Preloading becomes TimedOut and the loop ends.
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

            ' Sleeps for 1 ms only while something is still loading and time remains, so a
            ' finished or timed-out pass returns at once.
            If retry = False And timeout = False Then
                Thread.Sleep(1)
            End If

        Loop Until retry = True Or timeout = True

        Return resultList
    End Function

    ''' <summary>
    ''' Returns False when the displays or controls are missing, the destination is unknown, or the
    ''' index is past the array. Otherwise it returns whatever PlayNextClip reports for the
    ''' preloaded clip.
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
    ''' Appends the source button's GUID to the destination button's link list, then saves the page.
    ''' Every guard exits silently except a conflict, which is shown to the user in a dialog.
    ''' </summary>
    Public Sub AddItemToLinkButton(ByVal iSRCButonIndex As Integer, ByVal iDSTBtnIndex As Integer)
        If iDSTBtnIndex < 0 Then Exit Sub
        If glob_ButtonPage Is Nothing = True Then Exit Sub
        If glob_ButtonPage.MediaButtons Is Nothing = True Then Exit Sub
        If glob_ButtonPage.MediaButtons.Length <= iSRCButonIndex Then Exit Sub
        If glob_ButtonPage.MediaButtons.Length <= iDSTBtnIndex Then Exit Sub
        If glob_ButtonPage.MediaButtons(iSRCButonIndex) Is Nothing = True Then Exit Sub
        If glob_ButtonPage.MediaButtons(iDSTBtnIndex) Is Nothing = True Then Exit Sub

        Dim sGUID As String = ""
        sGUID = glob_ButtonPage.MediaButtons(iSRCButonIndex).ButtonGUID.Trim
        If String.IsNullOrEmpty(sGUID) Then Exit Sub
        ' This parses as (SRC_Type = Linked) = False, so only a Linked destination can receive
        ' items.
        If glob_ButtonPage.MediaButtons(iDSTBtnIndex).SRC_Type = clsMediaButton.SRCTypes.Linked = False Then Exit Sub

        ' The list is created on first use. The duplicate check ignores case, so "abc" and "ABC"
        ' count as the same GUID.
        If glob_ButtonPage.MediaButtons(iDSTBtnIndex).LinkedGUIDList Is Nothing Then glob_ButtonPage.MediaButtons(iDSTBtnIndex).LinkedGUIDList = New List(Of String)
        If glob_ButtonPage.MediaButtons(iDSTBtnIndex).LinkedGUIDList.Contains(sGUID, StringComparer.OrdinalIgnoreCase) = True Then Exit Sub

        If AddItemToLinkButton_Conflict(glob_ButtonPage.MediaButtons(iDSTBtnIndex).LinkedGUIDList, sGUID) = True Then
            Dim dia As New diaMsgBox("Cannot add this item to link.There is an existing item referencing the same Output Zone and Layer", "Conflict", True, True, False, True, False, 1.0, IxmeVik.diaMsgBox.FontSize.Font_16)
            dia.ShowDialog(Me)
            dia.Close()
            dia.Dispose()
            Exit Sub
        End If
        glob_ButtonPage.MediaButtons(iDSTBtnIndex).LinkedGUIDList.Add(sGUID)

        SaveButtonPage(False, True)
    End Sub

    ''' <summary>
    ''' Reports a conflict when the candidate would share an output with a button already in the
    ''' link list. Remote types conflict when the primary IP, surface name, layer and type all
    ''' match. Local types conflict when the destination, type and layer all match. For example, two
    ''' Video buttons on the same display's foreground conflict, while one on the background and one
    ''' on the foreground do not. A candidate of type None, or a GUID that cannot be resolved, never
    ''' conflicts.
    ''' </summary>
    Private Function AddItemToLinkButton_Conflict(ByVal ExistingGUIDs As List(Of String), ByVal GUIDtoAdd As String) As Boolean
        If ExistingGUIDs Is Nothing Then Return False
        If ExistingGUIDs.Count <= 0 Then Return False
        If String.IsNullOrEmpty(GUIDtoAdd) Then Return False
        If glob_ButtonPage Is Nothing Then Return False
        If glob_ButtonPage.MediaButtons Is Nothing Then Return False

        Dim Index As Integer = -1
        If DoesGUIDExist(GUIDtoAdd, Index) = False Then Return False
        If Index < 0 Then Return False
        If glob_ButtonPage.MediaButtons(Index) Is Nothing Then Return False

        For Each s As String In ExistingGUIDs
            Dim iEx As Integer = -1
            If DoesGUIDExist(s, iEx) = True AndAlso iEx >= 0 Then
                If glob_ButtonPage.MediaButtons(Index).SRC_Type <> clsMediaButton.SRCTypes.None Then
                    If glob_ButtonPage.MediaButtons(Index).SRC_Type = clsMediaButton.SRCTypes.RemoteAudio Or
                        glob_ButtonPage.MediaButtons(Index).SRC_Type = clsMediaButton.SRCTypes.RemoteAudioPlaylist Or
                        glob_ButtonPage.MediaButtons(Index).SRC_Type = clsMediaButton.SRCTypes.RemoteBug Or
                        glob_ButtonPage.MediaButtons(Index).SRC_Type = clsMediaButton.SRCTypes.RemoteBugPlaylist Or
                        glob_ButtonPage.MediaButtons(Index).SRC_Type = clsMediaButton.SRCTypes.RemoteClip Or
                        glob_ButtonPage.MediaButtons(Index).SRC_Type = clsMediaButton.SRCTypes.RemoteVideoPlaylist Then
                        ' Any single difference in server, surface, layer or type means this
                        ' existing item does not clash, so the loop moves on to the next one.
                        If glob_ButtonPage.MediaButtons(Index).Remote_PrimaryIP <> glob_ButtonPage.MediaButtons(iEx).Remote_PrimaryIP OrElse
                            glob_ButtonPage.MediaButtons(Index).Remote_SurfaceName <> glob_ButtonPage.MediaButtons(iEx).Remote_SurfaceName OrElse
                            glob_ButtonPage.MediaButtons(Index).ShowOnBackgroundLayer <> glob_ButtonPage.MediaButtons(iEx).ShowOnBackgroundLayer OrElse
                            glob_ButtonPage.MediaButtons(Index).SRC_Type <> glob_ButtonPage.MediaButtons(iEx).SRC_Type Then
                            Continue For
                        End If

                        Return True
                    Else
                        ' An Image and a Video on the same destination and layer differ in
                        ' SRC_Type, so they are not treated as a conflict.
                        If glob_ButtonPage.MediaButtons(Index).VideoDestination = glob_ButtonPage.MediaButtons(iEx).VideoDestination AndAlso
                        glob_ButtonPage.MediaButtons(Index).SRC_Type = glob_ButtonPage.MediaButtons(iEx).SRC_Type AndAlso
                        glob_ButtonPage.MediaButtons(Index).ShowOnBackgroundLayer = glob_ButtonPage.MediaButtons(iEx).ShowOnBackgroundLayer Then
                            Return True
                        End If
                    End If
                End If
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Playback starts only after every preload has settled or timed out. Items that came back
    ''' NotRequired, Ignore, Err, TimedOut or NotSupported are not played by this method.
    ''' </summary>
    Private Sub ProcessLinkList2(ByVal linkList As List(Of String), ibtnIndex As Integer)
        Dim btnList As List(Of clsMediaButton) = getLinkedButtonsList(linkList)
        Dim preloadResultList As New List(Of _PreloadResult)
        '//verify are image/video files have enough memory loaded
        '//buffer can handle all out
        If glob_ProgramSettings.Debug Then LOG.AddMSG("frmUI->ProcessLinks2->PreloadItems starting " + btnList.Count.ToString + "items", False)
        preloadResultList = preloadItems(btnList)
        If glob_ProgramSettings.Debug Then LOG.AddMSG("frmUI->ProcessLinks2->PreloadItems finished " + btnList.Count.ToString + "items", False)

        ' Logs each result, in debug mode only, by its position in the list.
        For i As Integer = 0 To preloadResultList.Count - 1
            If glob_ProgramSettings.Debug Then LOG.AddMSG("frmUI->ProcessLinks2->PreloadItems[" + i.ToString + "] = " & preloadResultList(i), False)
        Next

        Dim res As Boolean
        Dim Btn As clsMediaButton
        ' preloadResultList(i) is assumed to match btnList(i). That holds because btnList contains
        ' no Nothing entries.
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
    ''' Cleans a link list by removing invalid UUIDs if they are present
    ''' </summary>
    Private Sub CleanLinkListRemoveInvalidUUIDs(ByVal ibtnIndex As Integer)
        ' Removes link entries whose GUID no longer matches any button on the page. Entries that
        ' are Nothing or empty are not copied, so they stay in the list.
        If glob_ButtonPage Is Nothing Then Return
        If glob_ButtonPage.MediaButtons Is Nothing Then Return
        If glob_ButtonPage.MediaButtons.Length < ibtnIndex Then Return
        If glob_ButtonPage.MediaButtons(ibtnIndex) Is Nothing Then Return
        If glob_ButtonPage.MediaButtons(ibtnIndex).LinkedGUIDList Is Nothing Then Return
        If glob_ButtonPage.MediaButtons(ibtnIndex).LinkedGUIDList.Count <= 0 Then Return

        ' Works from a copy because removing items from the live list while a For Each is running
        ' over it would throw. Each copied occurrence triggers one Remove, so a repeated invalid
        ' GUID is removed every time it appears.
        Dim lstCopy As New List(Of String)
        Dim sGuid As String = ""
        For Each sGuid In glob_ButtonPage.MediaButtons(ibtnIndex).LinkedGUIDList
            If String.IsNullOrEmpty(sGuid) = False Then lstCopy.Add(sGuid)
        Next

        sGuid = ""
        For Each sGuid In lstCopy
            Dim iTMP As Integer = -1
            If DoesGUIDExist(sGuid, iTMP) = False Then
                LOG.AddMSG("Remove invalid GUID in LinkList [" + sGuid + "]", True)
                glob_ButtonPage.MediaButtons(ibtnIndex).LinkedGUIDList.Remove(sGuid)
            End If
        Next
    End Sub

End Class
