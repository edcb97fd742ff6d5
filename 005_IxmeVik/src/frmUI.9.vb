' Routes a clicked media button to the player its source type calls for: the audio control, a
' display output control, a playlist player, an external TCP command, a started process, or remote
' servers. Every step reads the shared glob_ButtonPage.MediaButtons array by index. Linked buttons
' fan out. Their GUID list is cleaned in place, and each surviving target is replayed through
' PassButtonClick2Preview with one shared UTC tick value, so that all outputs aim at the same
' start instant. Remote buttons resolve server names to addresses through the global TCP client
' list, then queue an ASCII command on every matching client. Link editing adds a source button's
' GUID to a Linked button after a layer/output conflict check and then saves the page.
Option Explicit On
Imports System.IO
Imports System.ServiceProcess
Imports System.Math
Imports Newtonsoft.Json
Imports System.Runtime.InteropServices
Imports WebSocketSharp
Imports IxmeVik.clsComputer_Master


Partial Public Class frmUI
    Inherits Form

#Region "Select Button Single Clicked"

#Region "Button Playback"


    ''' <summary>
    ''' Dispatches by SRC_Type. dtTimeOntarget is 0 for a direct click. When it is called from
    ''' ProcessLinkedButton_Optimized it carries shared UTC ticks, which are handed on to
    ''' PassMedia4_3D and ProcessRemote so linked outputs start together.
    ''' </summary>
    Private Sub PassButtonClick2Preview(iSelectedButton As Integer, Optional dtTimeOntarget As Long = 0)
        ' inspects button object and looks at source and destination data
        'and passes to player -- used when button is clicked

        ' two main methods of playback audio or video 
        Dim bButtonError As Boolean = False

        ' Length < index + 1 rejects an index past the last slot; for example, with 10 buttons,
        ' index 10 fails because 10 < 11.
        If (glob_ButtonPage Is Nothing) OrElse glob_ButtonPage.MediaButtons Is Nothing OrElse glob_ButtonPage.MediaButtons.Length < iSelectedButton + 1 OrElse glob_ButtonPage.MediaButtons(iSelectedButton) Is Nothing Then
            bButtonError = True
        End If

        If bButtonError Then
            LOG.AddMSG("PassButtonClick2Preview Passed Invlaid Button Index " + iSelectedButton.ToString + " -> Exit ", True)
            Exit Sub
        End If

        ' A blank path stops dispatch for every type, so Linked, command and process buttons also
        ' need a non-blank SRC_Path to do anything.
        If (glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Path.Trim = "") Or glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.None Then
            LOG.AddMSG("PassButtonClick2Preview Passed Had NULL SRC_Path or SRCType NONE -> Exit ", True)
            Exit Sub
        End If

        LOG.AddMSG("PassButton " + iSelectedButton.ToString + " Type " + glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type.ToString + " [" + glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Path.ToString + "] DST: [" + glob_ButtonPage.MediaButtons(iSelectedButton).VideoDestination + "]", False)

        Dim path_thumb = ""   'storage for thumbnail path from video file

        ' Audio returns early. The remaining types are tested by independent If blocks, so a type
        ' matching none of them falls through and does nothing.
        If glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.Audio Then
            PassButtonClick2Preview_AUDIO(iSelectedButton)
            Exit Sub
        End If


        ' The link replay calls back into this method once per target. Targets of type Linked are
        ' filtered out there, so the recursion is only one level deep.
        If glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.Linked Then
            If (Not glob_ButtonPage.MediaButtons(iSelectedButton).LinkedGUIDList Is Nothing) Then
                'at this point we call the ucPlaycontrol directly to play the MediaItem
                'Rather than passing the individual button index back to the process load of this routine

                PassButtonClick2Preview_LINK(iSelectedButton)
            End If
        End If

        'PLAYLIST ONTARGET - VideoBugPLAYLIST
        If glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.VideoPlaylist Or glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.BugPlaylist Then
            PassButtonClick2Preview_VideoBugPLAYLIST(iSelectedButton)
        ElseIf glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.AudioPlaylist Then
            PassButtonClick2Preview_AudioPLAYLIST(iSelectedButton)
        End If

        ' For this type SRC_Path carries the command text rather than a file path.
        If glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.ExternalTcpCmd Then
            SendExternalCommand(glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Path)
        End If ' external command

        ' For this type SRC_Path carries what is handed to StartExternalProcess.
        If glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.StartProcess Then
            StartExternalProcess(glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Path)
        End If

        'show plays media file from Path
        If glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type <> clsMediaButton.SRCTypes.None Then

            ' These three types are single items played on a local display output, not lists.
            If glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.Image Or
                                glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.Video Or
                                glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.Template Then ' then single media item to play not list

                ' The destination name is trimmed and upper-cased before lookup. A negative index
                ' means no such display, and the click is dropped with no log.
                Dim _index = glob_GetDisplayIndexFromName(glob_ButtonPage.MediaButtons(iSelectedButton).VideoDestination.Trim.ToUpper)
                ' buttons destination name may not equal the control on screen instance

                If _index >= 0 Then
                    path_thumb = glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Path

                    ' Only the button's own properties and dtTimeOntarget vary here; the literal
                    ' True/False arguments are the same for every click.
                    ucPlayCntrl(_index).PassMedia4_3D(path_thumb,
                                            glob_ButtonPage.MediaButtons(iSelectedButton).TransitionName,
                                            glob_ButtonPage.MediaButtons(iSelectedButton).TransitionCurve,
                                            glob_ButtonPage.MediaButtons(iSelectedButton).TransitionDuration,
                                            glob_ButtonPage.MediaButtons(iSelectedButton).LoopMedia,
                                            False,
                                            glob_ButtonPage.MediaButtons(iSelectedButton).ShowOnBackgroundLayer,
                                            True,
                                            glob_ButtonPage.MediaButtons(iSelectedButton).ThumbnailPath.ToString,
                                            True,
                                            False,
                                            glob_ButtonPage.MediaButtons(iSelectedButton).AutoCloseAtEnd,
                                            glob_ButtonPage.MediaButtons(iSelectedButton).RenderAudio,
                                            glob_ButtonPage.MediaButtons(iSelectedButton).ClipStopMethod,
                                            glob_ButtonPage.MediaButtons(iSelectedButton).ResizeMethod,
                                            dtTimeOntarget)
                    path_thumb = ""


                End If
            End If


            ' Remote types go to ProcessRemote with PreloadClip left at False, so PLAY commands
            ' are built to start at once.
            If glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.RemoteAudio Or
                                        glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.RemoteBug Or
                                        glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.RemoteClip Or
                                        glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.RemoteAudioPlaylist Or
                                        glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.RemoteBugPlaylist Or
                                        glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.RemoteVideoPlaylist Or
                                        glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Type = clsMediaButton.SRCTypes.RemoteLinkItem Then
                ProcessRemote(glob_ButtonPage.MediaButtons(iSelectedButton),, dtTimeOntarget)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Audio playlists always go to the single audio control; VideoDestination is not consulted.
    ''' </summary>
    Private Sub PassButtonClick2Preview_AudioPLAYLIST(ByVal iSelectedButton As Integer)
        Uc_Audio1.PassPlayList(glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Path, glob_ButtonPage.MediaButtons(iSelectedButton).LoopMedia)
    End Sub
    ''' <summary>
    ''' Video and bug playlists need an existing, resolvable destination display and an unlocked
    ''' control; each failure exits before anything plays.
    ''' </summary>
    Private Sub PassButtonClick2Preview_VideoBugPLAYLIST(ByVal iSelectedButton As Integer)
        ' new routine for passing bugs and playlists

        If glob_DoesDisplayExist(glob_ButtonPage.MediaButtons(iSelectedButton).VideoDestination) = False Then
            ' The modal box blocks the UI until dismissed, then the failure is also logged.
            MsgBox("Destination Display Output does not exist.We suggest you clear this button and reimport media", MsgBoxStyle.Critical, "Target Missing")
            LOG.AddMSG(Now & " -PassButtonClick2Preview- Destination VideoDestination does not exist")
            Exit Sub
        End If

        Dim _Index = glob_GetDisplayIndexFromName(glob_ButtonPage.MediaButtons(iSelectedButton).VideoDestination)
        If _Index < 0 Then Exit Sub

        Dim s As String = glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Path 'object new to hold path string

        ' A locked output ignores the playlist silently, with no log entry.
        If ucPlayCntrl(_Index).Locked = False Then ' added this to keep people from messing with the output if locked
            ucPlayCntrl(_Index).PassPlayList(s, glob_ButtonPage.MediaButtons(iSelectedButton).LoopMedia, glob_ButtonPage.MediaButtons(iSelectedButton).ShowOnBackgroundLayer,
                             glob_ButtonPage.MediaButtons(iSelectedButton).TransitionName, glob_ButtonPage.MediaButtons(iSelectedButton).TransitionCurve, glob_ButtonPage.MediaButtons(iSelectedButton).TransitionDuration, glob_ButtonPage.MediaButtons(iSelectedButton).RenderAudio, glob_ButtonPage.MediaButtons(iSelectedButton).ResizeMethod)
        End If

    End Sub

    'send play but no wait
    Private Sub PassButtonClick2Preview_AUDIO(ByVal iSelectedButton As Integer)
        ' Plays one local audio file without waiting for it.
        Dim path_thumb As String

        path_thumb = glob_ButtonPage.MediaButtons(iSelectedButton).SRC_Path

        If path_thumb Is Nothing OrElse path_thumb.Length <= 0 Then
            LOG.AddMSG("PassButtonClick2Preview_AUDIO:  SRC Path was NULL", True)
            Exit Sub
        End If

        ' The file must exist on disk before it is handed to the audio control; a missing file is
        ' only logged.
        If glob_FileExists(path_thumb) = False Then
            LOG.AddMSG("PassButtonClick2Preview_AUDIO:  SRC Path did not exist", True)
            Exit Sub
        End If

        ' Latching is fixed on for button clicks; only looping comes from the button.
        Dim bLatched = True
        Dim bLooped As Boolean = glob_ButtonPage.MediaButtons(iSelectedButton).LoopMedia
        Uc_Audio1.PassMedia(path_thumb, bLooped, True, False, bLatched)

        path_thumb = ""
    End Sub

    ''' <summary>
    ''' The working splash covers the whole link validation and fan-out, which may dispatch several
    ''' buttons.
    ''' </summary>
    Private Sub PassButtonClick2Preview_LINK(ByVal iSelectedButton As Integer)
        'only called if Src_Type = Linked

        show_working_splash()
        ProcessLinkedButton_Optimized(iSelectedButton)
        hide_working_splash()

    End Sub

    ''' <summary>
    ''' Runs in three phases: it validates the link GUIDs against the page, removes bad entries from
    ''' the button's saved list in place, then replays every valid target with one shared
    ''' time-on-target.
    ''' </summary>
    Private Sub ProcessLinkedButton_Optimized(ByVal iSelectedButton As Integer)
        Dim listOfLinkedItems As List(Of String)
        Dim thisButtonId As String
        Dim thisButtonIdTrimmed As String
        Dim lookup As Dictionary(Of String, Integer)
        Dim allItemsWorker As List(Of String)
        Dim validLinkedItems As List(Of String)
        Dim invalidLinkedItems As List(Of String)
        Dim validLinkedIndexes As List(Of Integer)
        Dim validLinkButtons As List(Of clsMediaButton)
        Dim knownGuids As HashSet(Of String)

        ' ------------------------------------------------------------
        ' 1) Validate input and source button
        ' ------------------------------------------------------------
        If glob_ButtonPage Is Nothing Then Exit Sub
        ' Each guard exits silently, so a bad index or an empty page neither plays nor cleans
        ' anything.
        If glob_ButtonPage.MediaButtons Is Nothing Then Exit Sub
        If glob_ButtonPage.MediaButtons.Length < (iSelectedButton + 1) Then Exit Sub
        If glob_ButtonPage.MediaButtons(iSelectedButton) Is Nothing Then Exit Sub

        ' ------------------------------------------------------------
        ' 2) Pull the linked GUID list for the selected button
        ' ------------------------------------------------------------
        listOfLinkedItems = glob_ButtonPage.MediaButtons(iSelectedButton).LinkedGUIDList
        ' A missing or empty link list leaves nothing to clean or play.
        If listOfLinkedItems Is Nothing Then Exit Sub
        If listOfLinkedItems.Count <= 0 Then Exit Sub

        ' ------------------------------------------------------------
        ' 3) Make sure this button has a valid GUID
        ' ------------------------------------------------------------
        thisButtonId = glob_ButtonPage.MediaButtons(iSelectedButton).ButtonGUID
        ' Without its own GUID the button cannot be checked for self-links, so the whole operation
        ' is skipped.
        If String.IsNullOrWhiteSpace(thisButtonId) Then Exit Sub

        thisButtonIdTrimmed = thisButtonId.Trim()

        ' ------------------------------------------------------------
        ' 4) Build a dictionary that maps button GUID -> button array index
        ' ------------------------------------------------------------
        lookup = New Dictionary(Of String, Integer)(glob_ButtonPage.MediaButtons.Length, StringComparer.OrdinalIgnoreCase)
        ' GUIDs are trimmed and compared ignoring case. If two buttons share a GUID, such as "
        ' abc" and "ABC", the lower array index wins because later ones are not added.
        For btnIndex As Integer = 0 To glob_ButtonPage.MediaButtons.Length - 1
            Dim mapButton As clsMediaButton = glob_ButtonPage.MediaButtons(btnIndex)
            If mapButton IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(mapButton.ButtonGUID) Then
                Dim mapKey As String = mapButton.ButtonGUID.Trim()
                If Not lookup.ContainsKey(mapKey) Then
                    lookup(mapKey) = btnIndex
                End If
            End If
        Next

        ' ------------------------------------------------------------
        ' 5) Work on a normalized copy of all linked items
        ' ------------------------------------------------------------
        allItemsWorker = New List(Of String)(listOfLinkedItems)

        ' ------------------------------------------------------------
        ' 6) These are the linked items we actually want to play
        ' ------------------------------------------------------------
        validLinkedItems = New List(Of String)()
        ' These three lists grow in step with validLinkedItems, so position n in each describes
        ' the same link.
        validLinkedIndexes = New List(Of Integer)()
        validLinkButtons = New List(Of clsMediaButton)()

        ' ------------------------------------------------------------
        ' 7) These are the items we will remove from the saved link list
        ' ------------------------------------------------------------
        invalidLinkedItems = New List(Of String)()

        ' ------------------------------------------------------------
        ' 8) Track GUIDs already seen while filtering the link list
        ' ------------------------------------------------------------
        knownGuids = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

        ' ============================================================
        ' 9) Validate every GUID currently stored inside this linked 
        '    buttons GUID list
        ' ============================================================
        For Each itm As String In allItemsWorker
            Dim targetIndex As Integer
            Dim candidateButton As clsMediaButton
            Dim wasAdded As Boolean

            ' Null / blank item in collection
            If String.IsNullOrWhiteSpace(itm) Then
                ' Blank entries are queued for removal from the saved list, not just skipped.
                invalidLinkedItems.Add(itm)
                Continue For
            End If

            ' Reject duplicate entries in the list
            wasAdded = knownGuids.Add(itm.Trim())
            ' HashSet.Add returns False on a repeat, with trimmed, case-insensitive comparison.
            ' The first occurrence stays valid and later ones are queued for removal.
            If wasAdded = False Then
                LOG.AddMSG("Remove duplicate GUID in LinkList [" + itm + "]", True)
                invalidLinkedItems.Add(itm)
                Continue For
            End If

            ' Reject self-linking
            If String.Equals(itm.Trim(), thisButtonIdTrimmed, StringComparison.OrdinalIgnoreCase) Then
                LOG.AddMSG("Remove recursive GUID in LinkList [" + itm + "]", True)
                invalidLinkedItems.Add(itm)
                Continue For
            End If

            ' Reject GUIDs that no longer exist
            targetIndex = -1
            ' A GUID with no button on the current page is treated as stale and removed.
            If lookup.TryGetValue(itm.Trim(), targetIndex) = False Then
                LOG.AddMSG("Remove invalid GUID in LinkList [" + itm + "]", True)
                invalidLinkedItems.Add(itm)
                Continue For
            End If

            ' GUID exists, check the button object
            candidateButton = glob_ButtonPage.MediaButtons(targetIndex)
            If candidateButton Is Nothing Then
                invalidLinkedItems.Add(itm)
                Continue For
            End If

            ' Reject buttons that are themselves Linked and therefore
            ' should not be chained into this linked button, and empty buttons
            If candidateButton.SRC_Type = clsMediaButton.SRCTypes.Linked OrElse candidateButton.SRC_Type = clsMediaButton.SRCTypes.None Then
                ' Linked and empty targets are dropped, which keeps replay to a single level and
                ' avoids dispatching buttons that carry no media.
                invalidLinkedItems.Add(itm)
                Continue For
            End If

            ' ----------------------------------------------------
            ' This item is valid and should remain
            ' ----------------------------------------------------
            validLinkedItems.Add(itm)
            validLinkedIndexes.Add(targetIndex)
            validLinkButtons.Add(candidateButton)
        Next

        ' ============================================================
        ' 10) Remove invalid GUIDs from the real saved linked list
        ' ============================================================
        For Each itm As String In invalidLinkedItems
            ' listOfLinkedItems is the button's own list object, so this edits the stored links.
            ' Removal happens after the loop, which enumerated a copy. List.Remove drops the first
            ' exact match. For example, with ["a","a"], the second "a" was marked invalid,
            ' Remove("a") deletes index 0, and one "a" remains.
            listOfLinkedItems.Remove(itm)
        Next

        ' ============================================================
        ' 11) Resolve the final skip indexes for each valid link button
        ' ============================================================
        Dim skipIndexes As HashSet(Of Integer) = New HashSet(Of Integer)()
        Dim resolvedSkipIndexes As List(Of Integer) = New List(Of Integer)()

        For i As Integer = 0 To validLinkedIndexes.Count - 1
            ' skip if this index has already been selected
            If skipIndexes.Contains(i) = False Then
                ' if a button has more than 1 instance of the same output window we default to the first item.
                resolvedSkipIndexes.Add(validLinkedIndexes(i))
            End If
        Next

        ' ============================================================
        ' 12) Fire PassButtonClick2Preview() for each resolved skip index
        '     using the same TimeOnTargetTicks for the whole group
        ' ============================================================
        If resolvedSkipIndexes.Count > 0 Then
            ' All targets share one start instant, computed once for the batch rather than once
            ' per button.
            Dim calcTimeOnTarget As Date
            Dim sharedTimeOnTargetTicks As Long

            ' Pull the delay from settings once per batch
            If glob_ProgramSettings IsNot Nothing AndAlso glob_ProgramSettings.TimeOnTargetDelay > 0 Then
                LOG.AddMSG("Build TimeOnTarget value = now + " + glob_ProgramSettings.TimeOnTargetDelay.ToString + " From Settings..", False)
                ' TimeOnTargetDelay is in milliseconds. A delay of 250 gives now + 250 ms, and a
                ' delay of 0 or missing settings falls back to 500 ms.
                calcTimeOnTarget = Now.AddMilliseconds(glob_ProgramSettings.TimeOnTargetDelay)
            Else
                LOG.AddMSG("Settings Missing: Build TimeOnTarget value = now + 500 Default.", False)
                calcTimeOnTarget = Now.AddMilliseconds(500)
            End If

            ' The shared value is a UTC Ticks count in 100-nanosecond units; the 500 ms default
            ' adds 5,000,000 ticks.
            calcTimeOnTarget = calcTimeOnTarget.ToUniversalTime
            sharedTimeOnTargetTicks = calcTimeOnTarget.Ticks

            ' Targets are dispatched one after another on this thread, but each carries the same
            ' tick value, so they aim at the same instant rather than at their dispatch times.
            For Each index As Integer In resolvedSkipIndexes
                If index >= 0 Then
                    PassButtonClick2Preview(index, sharedTimeOnTargetTicks)
                End If
            Next
        End If

    End Sub


#End Region


#End Region


#Region "Process Remote Button"

    ''' <summary>
    ''' Finds a remote server's address by name. Names are trimmed and compared in lower case,
    ''' clients without an address are skipped, the first match wins, and String.Empty means no
    ''' match.
    ''' </summary>
    Private Function GetRemoteIPByName(ByVal sServerName As String) As String
        Dim iIndex As Integer

        sServerName = sServerName.Trim.ToLower
        If String.IsNullOrWhiteSpace(sServerName) Then Return String.Empty


        ' A missing or empty client list means no name can resolve.
        If glob_lstRemoteServerTCPClients Is Nothing OrElse glob_lstRemoteServerTCPClients.Count <= 0 Then Return String.Empty


        For iIndex = 0 To glob_lstRemoteServerTCPClients.Count - 1
            If Not glob_lstRemoteServerTCPClients(iIndex) Is Nothing Then
                If String.IsNullOrWhiteSpace(glob_lstRemoteServerTCPClients(iIndex).Server_IPAddress) Then Continue For
                If glob_lstRemoteServerTCPClients(iIndex).Server_Name.Trim.ToLower = sServerName Then
                    Return glob_lstRemoteServerTCPClients(iIndex).Server_IPAddress
                End If
            End If
        Next iIndex

        ' no match
        Return String.Empty

    End Function

    ''' <summary>
    ''' Builds a protocol command string from the button and queues it, ASCII-encoded, on every
    ''' connected client whose address matches the button's primary or backup server.
    ''' </summary>
    Private Sub ProcessRemote(ByVal Btn As clsMediaButton, Optional ByVal PreloadClip As Boolean = False, Optional ByVal lTimeOnTarget As Long = 0)
        Dim cmd As ucExternalCntrl_TCP.clsRemoteClipOption
        Dim cmdBuilder As clsExternalControlProtocolCommandBuilder
        Dim iIndex As Integer

        If Btn Is Nothing Then Exit Sub

        cmd = New ucExternalCntrl_TCP.clsRemoteClipOption
        cmdBuilder = New clsExternalControlProtocolCommandBuilder

        ' The primary server is required; the backup is optional.
        If String.IsNullOrWhiteSpace(Btn.Remote_PrimaryIP) Then
            LOG.AddMSG("ProcessRemote: Remote missing Primary Server IP Address", True)
            Exit Sub
        End If

        Dim sPrimaryIP As String = Btn.Remote_PrimaryIP
        Dim sBackupIP As String = Btn.Remote_BackupIP

        ' convert primary ip from name to IP Address
        If sPrimaryIP.Count(Function(c As Char) c = "."c) <> 3 Then
            ' A value containing exactly three dots is taken as a dotted address and used as is.
            ' Anything else, such as "STUDIO-B", is looked up as a server name, and a failed
            ' lookup yields an empty string that drops that server.
            sPrimaryIP = Me.GetRemoteIPByName(sPrimaryIP)
        End If

        ' convert backup ip from name to IP Address
        If sBackupIP.Count(Function(c As Char) c = "."c) <> 3 Then
            sBackupIP = Me.GetRemoteIPByName(sBackupIP)
        End If

        Dim sIPToMatch As New List(Of String)
        If sPrimaryIP <> "" Then sIPToMatch.Add(sPrimaryIP.Trim)
        If sBackupIP <> "" Then sIPToMatch.Add(sBackupIP.Trim)

        ' If neither server resolves, the method exits without logging.
        If (sIPToMatch Is Nothing OrElse sIPToMatch.Count <= 0) Then Exit Sub
        'at least one IP address is in the button def. Try to send the media to remote server

        LOG.AddMSG("frmUI:ProcessRemote - Building Command...")
        Dim sCmd As String = String.Empty

        ' Remote_Command is trimmed and upper-cased, so "play " matches. AutoStart is the inverse
        ' of PreloadClip, so a preload builds the clip without starting it.
        If Btn.Remote_Command.Trim.ToUpper = "PLAY" Then

            cmd.BGLayer = Btn.ShowOnBackgroundLayer
            cmd.Looping = Btn.LoopMedia
            cmd.AutoClose = Btn.AutoCloseAtEnd
            cmd.AutoStart = Not PreloadClip
            cmd.AudioEnabled = Btn.RenderAudio

            cmd.AutoRewind = False
            cmd.TransitionCurve = Btn.TransitionCurve
            cmd.TransitionDuration = Btn.TransitionDuration
            cmd.TransitionName = Btn.TransitionName
            cmd.FilePath = Btn.SRC_Path
            cmd.sTargetSurfaceName = Btn.Remote_SurfaceName
            cmd.ResizeOption = Btn.ResizeMethod
            ' This is 0 for a direct click and the shared batch ticks when the button is part of a
            ' link.
            cmd.TimeOnTargetTicks = lTimeOnTarget

            ' There is one builder per remote type. A PLAY button whose type matches none of them
            ' leaves sCmd empty, and nothing is sent.
            If Btn.SRC_Type = clsMediaButton.SRCTypes.RemoteAudio Then
                sCmd = cmdBuilder.BuildPlayAudioCMD(cmd)
            ElseIf Btn.SRC_Type = clsMediaButton.SRCTypes.RemoteBug Then
                sCmd = cmdBuilder.BuildPlayBugCMD(cmd)
            ElseIf Btn.SRC_Type = clsMediaButton.SRCTypes.RemoteClip Then
                sCmd = cmdBuilder.BuildPlayClipCMD(cmd)
            ElseIf Btn.SRC_Type = clsMediaButton.SRCTypes.RemoteVideoPlaylist Then
                sCmd = cmdBuilder.BuildPlayVideoPlaylistCMD(cmd)
            ElseIf Btn.SRC_Type = clsMediaButton.SRCTypes.RemoteBugPlaylist Then
                sCmd = cmdBuilder.BuildPlayBugPlaylistCMD(cmd)
            ElseIf Btn.SRC_Type = clsMediaButton.SRCTypes.RemoteAudioPlaylist Then
                sCmd = cmdBuilder.BuildPlayAudioPlaylistCMD(cmd)
            ElseIf Btn.SRC_Type = clsMediaButton.SRCTypes.RemoteLinkItem Then
                sCmd = cmdBuilder.BuildLinkItemCMD(cmd)
            End If

        ElseIf Btn.Remote_Command.Trim.ToUpper = "STOP" And PreloadClip = False Then

            ' STOP is honoured only when not preloading, and only for audio, bug and clip. Other
            ' remote types, or any other command word, leave sCmd empty. Audio stop needs no
            ' surface or layer.
            If Btn.SRC_Type = clsMediaButton.SRCTypes.RemoteAudio Then
                sCmd = cmdBuilder.BuildStopAudioCommand()
            ElseIf Btn.SRC_Type = clsMediaButton.SRCTypes.RemoteBug Then
                cmd.sTargetSurfaceName = Btn.Remote_SurfaceName
                cmd.BGLayer = Btn.ShowOnBackgroundLayer
                sCmd = cmdBuilder.BuildStopBugCMD(cmd)
            ElseIf Btn.SRC_Type = clsMediaButton.SRCTypes.RemoteClip Then
                cmd.sTargetSurfaceName = Btn.Remote_SurfaceName
                cmd.BGLayer = Btn.ShowOnBackgroundLayer
                sCmd = cmdBuilder.BuildStopVideoCMD(cmd)
            End If

        End If

        ' An empty command is skipped without logging.
        If String.IsNullOrEmpty(sCmd) = False Then


            If (Not glob_lstRemoteServerTCPClients Is Nothing) AndAlso glob_lstRemoteServerTCPClients.Count > 0 Then
                For iIndex = 0 To glob_lstRemoteServerTCPClients.Count - 1
                    If Not glob_lstRemoteServerTCPClients(iIndex) Is Nothing Then
                        If String.IsNullOrWhiteSpace(glob_lstRemoteServerTCPClients(iIndex).Server_IPAddress) Then Continue For
                        ' The match is exact on the stored address string, so every client at the
                        ' primary or backup address receives the same command.
                        If sIPToMatch.Contains(glob_lstRemoteServerTCPClients(iIndex).Server_IPAddress) Then
                            LOG.AddMSG("frmUI:ProcessRemote - EnqueueCommand " + sCmd + " to IP " + glob_lstRemoteServerTCPClients(iIndex).Server_IPAddress)
                            ' A failure on one client is logged and the loop continues with the
                            ' remaining clients.
                            Try
                                ' The ASCII encoding replaces any non-ASCII character in the
                                ' command, such as one in a file path, with '?'.
                                glob_lstRemoteServerTCPClients(iIndex).EnqueueCommand(System.Text.Encoding.ASCII.GetBytes(sCmd))
                            Catch ex As Exception
                                If Not ex Is Nothing And Not ex.Message Is Nothing Then
                                    LOG.AddMSG("frmUI:ProcessRemote: EnqueueCommand Error " + ex.Message, True)
                                End If
                            End Try
                        End If
                    End If
                Next iIndex
            Else
                LOG.AddMSG("frmUI:ProcessRemote - glob_lstRemoteServerTCPClients NULL", True)
            End If

        End If
    End Sub

#End Region

#Region "Select a Group of MediaButtons"

    'this routine will return a collection of the buttons associated with the GUID list
    Private Function getLinkedButtonsList(ByVal linkedGUIDList As List(Of String)) As List(Of clsMediaButton)
        ' Results follow page order, not the order of linkedGUIDList. The match is exact and
        ' case-sensitive with no trimming, unlike the link replay.
        Dim btn_list As New List(Of clsMediaButton)
        Dim btn As clsMediaButton = Nothing

        For Each btn In glob_ButtonPage.MediaButtons
            'safe null check for object
            If Not btn Is Nothing Then
                If linkedGUIDList.IndexOf(btn.ButtonGUID) > -1 Then
                    btn_list.Add(btn)
                End If
            End If
        Next

        Return btn_list

    End Function


#End Region

#Region "Enables you to set a link list to a source GUID"

    ''' <summary>
    ''' Adds the source button's trimmed GUID to the destination's link list. The destination must
    ''' be a Linked button, the GUID must be new (ignoring case), and it must pass the output
    ''' conflict check. Self-links and Linked sources are not refused here; replay drops them later.
    ''' </summary>
    Public Sub AddItemToLinkButton(ByVal iSRCButonIndex As Integer, ByVal iDSTBtnIndex As Integer)
        'called when you add a drop on a tag item with the drag and drop onto the sumarity lists on the interface
        Dim _MediaID = ""

        ' A negative destination index exits; the remaining bounds and null checks follow on the
        ' next line.
        If iDSTBtnIndex < 0 Then Exit Sub  ' if the index was invalid then exit
        If (glob_ButtonPage Is Nothing) OrElse (glob_ButtonPage.MediaButtons Is Nothing) OrElse (glob_ButtonPage.MediaButtons.Length <= iSRCButonIndex) OrElse
            (glob_ButtonPage.MediaButtons.Length <= iDSTBtnIndex) OrElse (glob_ButtonPage.MediaButtons(iSRCButonIndex) Is Nothing OrElse glob_ButtonPage.MediaButtons(iDSTBtnIndex) Is Nothing) Then Exit Sub

        _MediaID = glob_ButtonPage.MediaButtons(iSRCButonIndex).ButtonGUID.Trim

        'if invalid media id then exit
        If String.IsNullOrEmpty(_MediaID) OrElse glob_ButtonPage.MediaButtons(iDSTBtnIndex).SRC_Type <> clsMediaButton.SRCTypes.Linked Then Exit Sub

        ' The link list is created on first use, so a fresh Linked button can accept items.
        If glob_ButtonPage.MediaButtons(iDSTBtnIndex).LinkedGUIDList Is Nothing Then
            glob_ButtonPage.MediaButtons(iDSTBtnIndex).LinkedGUIDList = New List(Of String)
        End If

        ' if existing item does not contains guid then add it to the list
        If glob_ButtonPage.MediaButtons(iDSTBtnIndex).LinkedGUIDList.Contains(_MediaID, StringComparer.OrdinalIgnoreCase) = False Then
            'trap for conflict 
            If AddItemToLinkButton_Conflict(glob_ButtonPage.MediaButtons(iDSTBtnIndex).LinkedGUIDList, _MediaID) Then
                'display warning error dialog
                Dim msg As New diaMsgBox("Cannot add this item to link.There is an existing item referencing the same Output Zone and Layer", "Conflict", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                ' The dialog is modal, so the add is abandoned only after the user dismisses the
                ' warning.
                msg.ShowDialog(Me)
                msg.Close()
                msg.Dispose()
                Exit Sub
            Else
                ' The page is saved right after each successful add. A GUID that is already
                ' present returns without a save.
                glob_ButtonPage.MediaButtons(iDSTBtnIndex).LinkedGUIDList.Add(_MediaID)

                'just save changes so this is added to the thumbnails when you finish
                SaveButtonPage(False, True)
            End If
        End If

    End Sub

    ' review list for target output window matches
    'then validate all the presets match
    Private Function AddItemToLinkButton_Conflict(ByVal ExistingGUIDs As List(Of String), ByVal GUIDtoAdd As String) As Boolean
        '0) quit tests
        If ExistingGUIDs Is Nothing OrElse ExistingGUIDs.Count <= 0 Then Return False
        ' Empty input or an empty existing list can never conflict, so the add is allowed.
        If String.IsNullOrEmpty(GUIDtoAdd) Then Return False
        If glob_ButtonPage Is Nothing OrElse glob_ButtonPage.MediaButtons Is Nothing Then Return False

        Dim tstIndex As Integer = -1
        ' If the new GUID does not resolve to a live button, no conflict is reported and the add
        ' goes ahead.
        If DoesGUIDExist(GUIDtoAdd, tstIndex) = False OrElse tstIndex < 0 OrElse glob_ButtonPage.MediaButtons(tstIndex) Is Nothing Then Return False

        ' The new button is compared with each existing linked button in turn, and the first clash
        ' returns True.
        For Each itm As String In ExistingGUIDs
            Dim tstItmIndex As Integer = -1

            If DoesGUIDExist(itm, tstItmIndex) AndAlso tstItmIndex >= 0 Then

                ' Empty buttons never conflict.
                If (glob_ButtonPage.MediaButtons(tstIndex).SRC_Type = clsMediaButton.SRCTypes.None) Then

                ElseIf (glob_ButtonPage.MediaButtons(tstIndex).SRC_Type = clsMediaButton.SRCTypes.RemoteAudio) Or
                       (glob_ButtonPage.MediaButtons(tstIndex).SRC_Type = clsMediaButton.SRCTypes.RemoteAudioPlaylist) Or
                       (glob_ButtonPage.MediaButtons(tstIndex).SRC_Type = clsMediaButton.SRCTypes.RemoteBug) Or
                       (glob_ButtonPage.MediaButtons(tstIndex).SRC_Type = clsMediaButton.SRCTypes.RemoteBugPlaylist) Or
                       (glob_ButtonPage.MediaButtons(tstIndex).SRC_Type = clsMediaButton.SRCTypes.RemoteClip) Or
                       (glob_ButtonPage.MediaButtons(tstIndex).SRC_Type = clsMediaButton.SRCTypes.RemoteVideoPlaylist) Then

                    ' Remote types clash when primary IP, surface, layer flag and type all match;
                    ' for example, two RemoteClip buttons on the same server and surface, both on
                    ' background. RemoteLinkItem is not in this group and falls to the branch
                    ' below.
                    If glob_ButtonPage.MediaButtons(tstIndex).Remote_PrimaryIP = glob_ButtonPage.MediaButtons(tstItmIndex).Remote_PrimaryIP AndAlso
                   glob_ButtonPage.MediaButtons(tstIndex).Remote_SurfaceName = glob_ButtonPage.MediaButtons(tstItmIndex).Remote_SurfaceName AndAlso
                   glob_ButtonPage.MediaButtons(tstIndex).ShowOnBackgroundLayer = glob_ButtonPage.MediaButtons(tstItmIndex).ShowOnBackgroundLayer AndAlso
                   glob_ButtonPage.MediaButtons(tstIndex).SRC_Type = glob_ButtonPage.MediaButtons(tstItmIndex).SRC_Type Then
                        Return True
                    End If
                Else
                    ' Commands and processes never clash. Other types clash on equal
                    ' VideoDestination, type and layer flag, so a Video and an Image sent to the
                    ' same output are allowed because their types differ. String comparisons here
                    ' are exact and case-sensitive.
                    If Not (glob_ButtonPage.MediaButtons(tstIndex).SRC_Type = clsMediaButton.SRCTypes.ExternalTcpCmd) And
                       Not (glob_ButtonPage.MediaButtons(tstIndex).SRC_Type = clsMediaButton.SRCTypes.StartProcess) Then

                        If glob_ButtonPage.MediaButtons(tstIndex).VideoDestination = glob_ButtonPage.MediaButtons(tstItmIndex).VideoDestination AndAlso
                        glob_ButtonPage.MediaButtons(tstIndex).SRC_Type = glob_ButtonPage.MediaButtons(tstItmIndex).SRC_Type AndAlso
                        glob_ButtonPage.MediaButtons(tstIndex).ShowOnBackgroundLayer = glob_ButtonPage.MediaButtons(tstItmIndex).ShowOnBackgroundLayer Then
                            Return True
                        End If
                    End If
                End If
            End If
        Next

        ' No existing link shares the same output and layer, so the add is permitted.
        Return False
    End Function

#End Region


End Class
