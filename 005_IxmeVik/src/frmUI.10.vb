' Manages link buttons and outgoing device commands for the main form. The CleanLinkList routines
' prune a button's LinkedGUIDList of empty, self-referencing, missing and conflicting GUIDs. They
' resolve each GUID against glob_ButtonPage.MediaButtons through DoesGUIDExist and
' LINKBUTTON_GUIDMatchFound. The LINKBUTTON_ and ProcessLinkList routines then send the resolved
' buttons to the players, either preloading and playing clips per sign or passing clicks to
' preview with a shared time-on-target. Command files are deserialised from XML and either start a
' process or go to SendNetworkData, which runs bgNetSend or queues under queueLock; the worker
' sends byte arrays over TCP, UDP or HTTP GET with pauses between them.
Imports Bulb
Imports System.Drawing.Drawing2D

Imports System.ComponentModel


Partial Public Class frmUI
    Inherits System.Windows.Forms.Form

#Region "Class Objects"


#End Region

#Region "EVENT XX: User Includes"

    ''' <summary>
    ''' Prunes the link list of button ibtnIndex by dropping GUIDs that match no button on the page.
    ''' Entries are first copied to CleanGUIDS so that removing from LinkedGUIDList does not change
    ''' the list being enumerated. List.Remove takes out only the first matching entry on each pass.
    ''' </summary>
    Private Sub CleanLinkListRemoveInvalidUUIDs(ByVal ibtnIndex As Integer)

        'Those UUIDs that are invalid - this should only happen is someone deletes a button from the button page
        If glob_ButtonPage IsNot Nothing AndAlso glob_ButtonPage.MediaButtons IsNot Nothing AndAlso glob_ButtonPage.MediaButtons.Length >= ibtnIndex AndAlso glob_ButtonPage.MediaButtons(ibtnIndex) IsNot Nothing AndAlso glob_ButtonPage.MediaButtons(ibtnIndex).LinkedGUIDList IsNot Nothing AndAlso glob_ButtonPage.MediaButtons(ibtnIndex).LinkedGUIDList.Count > 0 Then
            Dim CleanGUIDS As New List(Of String)
            Dim sTemp As String = ""
            For Each sTemp In glob_ButtonPage.MediaButtons(ibtnIndex).LinkedGUIDList
                If Not String.IsNullOrEmpty(sTemp) Then CleanGUIDS.Add(sTemp)
            Next

            'now remap
            sTemp = ""
            For Each sTemp In CleanGUIDS
                ' DoesGUIDExist compares trimmed, lower-cased text, so "ABC " counts as existing
                ' when a button has GUID "abc".
                If Not DoesGUIDExist(sTemp) Then
                    LOG.AddMSG("Remove invalid GUID in LinkList [" & sTemp & "]", True)
                    glob_ButtonPage.MediaButtons(ibtnIndex).LinkedGUIDList.Remove(sTemp)
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Removes linked GUIDs whose buttons would compete for the same player layer, and any GUID not
    ''' found on the page. Each removal changes the live LinkedGUIDList that the conflict check
    ''' reads, so the last of a conflicting set survives. With [A, B] aimed at the same destination
    ''' and layer, A is removed while B is still listed; B is then checked against [B] alone and
    ''' kept.
    ''' </summary>
    Private Sub CleanLinkListRemoveMediaConflicts(ByVal ibtnIndex As Integer)

        'If is possible to Put multiple links in a LINK button at the same button on a single VideoDestination
        'this has to be removed in preprocessing because if not, there is video start overrides in the grid
        If glob_ButtonPage IsNot Nothing AndAlso glob_ButtonPage.MediaButtons IsNot Nothing AndAlso glob_ButtonPage.MediaButtons.Length >= ibtnIndex AndAlso glob_ButtonPage.MediaButtons(ibtnIndex) IsNot Nothing AndAlso glob_ButtonPage.MediaButtons(ibtnIndex).LinkedGUIDList IsNot Nothing AndAlso glob_ButtonPage.MediaButtons(ibtnIndex).LinkedGUIDList.Count > 0 Then

            Dim CleanGUIDS As New List(Of String)
            Dim sTemp As String = ""
            For Each sTemp In glob_ButtonPage.MediaButtons(ibtnIndex).LinkedGUIDList
                ' Entries are trimmed before copying, so the later Remove calls look for the
                ' trimmed text.
                If sTemp IsNot Nothing AndAlso Not String.IsNullOrEmpty(sTemp.Trim) Then CleanGUIDS.Add(sTemp.Trim)
            Next

            'now remap
            sTemp = ""
            For Each sTemp In CleanGUIDS
                Dim iMBC_ButtonIndex As Integer = -1
                If DoesGUIDExist(sTemp, iMBC_ButtonIndex) Then
                    ' The index here is the ButtonItemNumber from DoesGUIDExist. A negative value
                    ' ends the whole cleanup, and the GUIDs after this one are not examined.
                    If iMBC_ButtonIndex < 0 Then Exit Sub

                    ' Skips GUIDs that are no longer in the live list, compared ignoring case.
                    If glob_ButtonPage.MediaButtons(ibtnIndex).LinkedGUIDList.Contains(sTemp, StringComparer.OrdinalIgnoreCase) Then
                        Dim mbMatch As clsMediaButton = Nothing
                        ' LINKBUTTON_GUIDMatchFound overwrites iMBC_ButtonIndex with the array
                        ' position and fills mbMatch. The conflict test then scans the current
                        ' list, not the CleanGUIDS snapshot.
                        If LINKBUTTON_GUIDMatchFound(sTemp, mbMatch, iMBC_ButtonIndex) AndAlso CleanLinkListRemoveMediaConflicts_IsConflicted(mbMatch, glob_ButtonPage.MediaButtons(ibtnIndex).LinkedGUIDList) Then
                            LOG.AddMSG("CleanLinkListRemoveMediaConflicts: Conflicted GUID Found. Remove " & sTemp, True)
                            glob_ButtonPage.MediaButtons(ibtnIndex).LinkedGUIDList.Remove(sTemp)
                        End If
                    End If
                Else
                    LOG.AddMSG("GUID is in list but does not exist in button page - Remove It " & sTemp, True)
                    glob_ButtonPage.MediaButtons(ibtnIndex).LinkedGUIDList.Remove(sTemp)
                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Returns True when any other GUID in lstAllGUIDs resolves to a button with the same non-empty
    ''' VideoDestination (ignoring case and spaces), the same SRC_Type and the same
    ''' ShowOnBackgroundLayer value. Buttons of type ExternalTcpCmd or StartProcess never count as
    ''' conflicts.
    ''' </summary>
    Private Function CleanLinkListRemoveMediaConflicts_IsConflicted(ByVal mbCurrentButton As clsMediaButton, ByVal lstAllGUIDs As List(Of String)) As Boolean

        Dim CleanGUIDS As New List(Of String)
        Dim sTemp As String = ""
        For Each sTemp In lstAllGUIDs
            If sTemp IsNot Nothing AndAlso Not String.IsNullOrEmpty(sTemp.Trim) Then CleanGUIDS.Add(sTemp.Trim)
        Next

        For Each sTemp In CleanGUIDS
            Dim iMBC_ButtonIndex As Integer = -1
            Dim mbMatch As clsMediaButton = Nothing
            If LINKBUTTON_GUIDMatchFound(sTemp, mbMatch, iMBC_ButtonIndex) Then
                ' The current button is skipped by GUID, so a list holding only its own GUID gives
                ' False.
                If Not sTemp.Trim.ToLower = mbCurrentButton.ButtonGUID.Trim.ToLower Then 'not me
                    If glob_ButtonPage.MediaButtons(iMBC_ButtonIndex) IsNot Nothing AndAlso (Not String.IsNullOrEmpty(glob_ButtonPage.MediaButtons(iMBC_ButtonIndex).VideoDestination.Trim) And Not String.IsNullOrEmpty(mbCurrentButton.VideoDestination.Trim)) AndAlso glob_ButtonPage.MediaButtons(iMBC_ButtonIndex).VideoDestination.Trim.ToLower = mbCurrentButton.VideoDestination.Trim.ToLower Then 'same video destination
                        If Not glob_ButtonPage.MediaButtons(iMBC_ButtonIndex).SRC_Type = clsMediaButton.SRCTypes.ExternalTcpCmd And Not glob_ButtonPage.MediaButtons(iMBC_ButtonIndex).SRC_Type = clsMediaButton.SRCTypes.StartProcess Then
                            If glob_ButtonPage.MediaButtons(iMBC_ButtonIndex).SRC_Type = mbCurrentButton.SRC_Type AndAlso glob_ButtonPage.MediaButtons(iMBC_ButtonIndex).ShowOnBackgroundLayer = mbCurrentButton.ShowOnBackgroundLayer Then
                                'CONFLICTED
                                Return True
                            End If
                        End If
                    End If
                End If
            End If
        Next

        'no conflicts 
        Return False

    End Function

    ''' <summary>
    ''' Removes entries equal to btnGUID, ignoring case and surrounding spaces, so a link button
    ''' cannot list itself among the buttons it fires.
    ''' </summary>
    Private Sub CleanLinkListRemoveRecursiveCalls(ByVal ibtnIndex As Integer, ByVal btnGUID As String)

        'Those GUIDs that are actually pointing towards the button itself
        If glob_ButtonPage IsNot Nothing AndAlso glob_ButtonPage.MediaButtons IsNot Nothing AndAlso glob_ButtonPage.MediaButtons.Length >= ibtnIndex AndAlso glob_ButtonPage.MediaButtons(ibtnIndex) IsNot Nothing AndAlso glob_ButtonPage.MediaButtons(ibtnIndex).LinkedGUIDList IsNot Nothing AndAlso glob_ButtonPage.MediaButtons(ibtnIndex).LinkedGUIDList.Count > 0 Then
            Dim CleanGUIDS As New List(Of String)
            Dim sTemp As String = ""
            For Each sTemp In glob_ButtonPage.MediaButtons(ibtnIndex).LinkedGUIDList
                If sTemp IsNot Nothing AndAlso Not String.IsNullOrEmpty(sTemp.Trim) Then CleanGUIDS.Add(sTemp.Trim)
            Next

            'now remap
            sTemp = ""
            For Each sTemp In CleanGUIDS
                If sTemp.Trim.ToLower = btnGUID.Trim.ToLower Then
                    LOG.AddMSG("Remove recursive GUID in LinkList [" & sTemp & "]", True)
                    glob_ButtonPage.MediaButtons(ibtnIndex).LinkedGUIDList.Remove(sTemp)
                End If
            Next


        End If
    End Sub

    ''' <summary>
    ''' Reports whether any other button's LinkedGUIDList holds the GUID of button ibtnIndex,
    ''' compared trimmed and lower-cased. Returns False for a missing page or an empty GUID. A
    ''' button carrying the same GUID as the one checked is treated as itself and skipped.
    ''' </summary>
    Private Function DependancyCheck_IsGUIDBeingUsedByLink(ByVal ibtnIndex As Integer) As Boolean
        If glob_ButtonPage Is Nothing Then Return False
        If glob_ButtonPage.MediaButtons Is Nothing Then Return False
        If glob_ButtonPage.MediaButtons.Length < ibtnIndex Then Return False
        If glob_ButtonPage.MediaButtons(ibtnIndex) Is Nothing Then Return False

        Dim GUIDToLookFor As String = glob_ButtonPage.MediaButtons(ibtnIndex).ButtonGUID.Trim.ToLower
        If String.IsNullOrEmpty(GUIDToLookFor) Then Return False

        For Each mBtn As clsMediaButton In glob_ButtonPage.MediaButtons
            If mBtn IsNot Nothing Then
                If Not mBtn.ButtonGUID.Trim.ToLower = GUIDToLookFor.Trim.ToLower Then
                    If mBtn.LinkedGUIDList IsNot Nothing Then
                        For Each _sGUID As String In mBtn.LinkedGUIDList
                            If _sGUID.Trim.ToLower = GUIDToLookFor.Trim.ToLower Then
                                Return True
                            End If
                        Next
                    End If
                End If
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Looks up sGUID among the page's buttons, ignoring case and spaces. On a hit iButtonIndex
    ''' gets the button's ButtonItemNumber, not the array position that LINKBUTTON_GUIDMatchFound
    ''' returns. On a miss iButtonIndex keeps whatever value was passed in.
    ''' </summary>
    Private Function DoesGUIDExist(ByVal sGUID As String, Optional ByRef iButtonIndex As Integer = -1) As Boolean
        If String.IsNullOrEmpty(sGUID) Then Return False

        If glob_ButtonPage Is Nothing OrElse glob_ButtonPage.MediaButtons Is Nothing OrElse glob_ButtonPage.MediaButtons.Length <= 0 Then Return False

        sGUID = sGUID.Trim.ToLower

        For Each mbc As clsMediaButton In glob_ButtonPage.MediaButtons
            If mbc IsNot Nothing Then
                If sGUID = mbc.ButtonGUID.Trim.ToLower Then
                    iButtonIndex = mbc.ButtonItemNumber
                    Return True
                End If
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Starts every playable linked button of ibtnIndex on preview at one shared target time.
    ''' LinkList is only checked for being non-empty; the GUIDs actually read come from the button's
    ''' own LinkedGUIDList. Linked and None buttons are left out, so links do not chain into further
    ''' links here.
    ''' </summary>
    Private Sub ProcessLinkList_TimeOnTarget(ByVal LinkList As List(Of String), ByVal ibtnIndex As Integer)

        'this function starts by pre-loading the clips on the listed signIndex's starting at time (now + ms)
        'pre-load the clipplayer to specified time
        If glob_ButtonPage IsNot Nothing AndAlso glob_ButtonPage IsNot Nothing AndAlso glob_ButtonPage.MediaButtons IsNot Nothing AndAlso glob_ButtonPage.MediaButtons.Length > ibtnIndex AndAlso glob_ButtonPage.MediaButtons(ibtnIndex) IsNot Nothing AndAlso LinkList IsNot Nothing AndAlso LinkList.Count > 0 Then

            ' build list of buttons
            Dim sTemp As String = String.Empty
            Dim mbList As New List(Of clsMediaButton)
            Dim iSignInterface As New List(Of Integer)

            For Each sTemp In glob_ButtonPage.MediaButtons(ibtnIndex).LinkedGUIDList
                If sTemp IsNot Nothing Then
                    ' A fresh instance is passed in and stays non-Nothing when the GUID is
                    ' unmatched. The iMatchIndex >= 0 test is therefore what rejects misses.
                    Dim mBtn As New clsMediaButton
                    Dim iMatchIndex As Integer = -1
                    LINKBUTTON_GUIDMatchFound(sTemp, mBtn, iMatchIndex)
                    If mBtn IsNot Nothing AndAlso iMatchIndex >= 0 AndAlso Not mBtn.SRC_Type = clsMediaButton.SRCTypes.Linked AndAlso Not mBtn.SRC_Type = clsMediaButton.SRCTypes.None Then
                        mbList.Add(mBtn)
                        iSignInterface.Add(iMatchIndex)
                    End If
                End If
            Next

            If iSignInterface IsNot Nothing AndAlso iSignInterface.Count > 0 Then
                Dim TimeOnTarget As Long = 0
                Dim dtTarget As DateTime = Nothing
                ' The delay comes from settings when positive, otherwise 2000 ms. Example: with
                ' TimeOnTargetDelay 500, the target is now plus 500 ms, then converted to UTC and
                ' stored as DateTime ticks of 100 ns each.
                If glob_ProgramSettings IsNot Nothing AndAlso glob_ProgramSettings.TimeOnTargetDelay > 0 Then
                    LOG.AddMSG("Build TimeOnTarget value = now + " & glob_ProgramSettings.TimeOnTargetDelay.ToString & " From Settings..", False)
                    dtTarget = Now.AddMilliseconds(glob_ProgramSettings.TimeOnTargetDelay)
                Else
                    LOG.AddMSG("Build TimeOnTarget value = now + 2000 Static.", False)
                    dtTarget = Now.AddMilliseconds(2000)
                End If

                ' Converting to UTC before reading Ticks makes the value independent of the
                ' machine's local time zone.
                dtTarget = dtTarget.ToUniversalTime
                TimeOnTarget = dtTarget.Ticks

                ' All targets receive the same TimeOnTarget value, which lines their starts up.
                ' They are passed in list order.
                Dim iTargetIndex As Integer = -1
                For Each iTargetIndex In iSignInterface
                    If iTargetIndex >= 0 Then
                        PassButtonClick2Preview(iTargetIndex, TimeOnTarget)
                    End If
                Next
            End If

        End If

    End Sub

    ''' <summary>
    ''' Sets up, without playing, each Video or Image button on the player for its VideoDestination.
    ''' RemoteClip buttons go through ProcessRemote with audio loaded. Other types are ignored.
    ''' </summary>
    Private Sub LINKBUTTON_PreLoadClipsFromGUIDs(ByVal lstBTNs As List(Of clsMediaButton))
        'This loads up the clips on the playback mode list - DOES NOT PLAY but is setup to play
        Dim mbCurrent As clsMediaButton = New clsMediaButton
        For Each mbCurrent In lstBTNs
            If mbCurrent IsNot Nothing Then
                Select Case mbCurrent.SRC_Type
                    Case clsMediaButton.SRCTypes.Video, clsMediaButton.SRCTypes.Image
                        'here we need to find all the clips that are linked and load them into the next stream
                        'get their stream and load it up

                        ' BUG LIST ITEM #018 - 06.02-10 - Fine tuning...
                        ' ISSUE: Button Link list is gonna find button index based on BUTTON GUID
                        ' need to make sure that the button is supposed to show up on the grid on a specific sign (video destination)
                        Dim iSignIndex As Integer = modGlobals.glob_GetDisplayIndexFromName(mbCurrent.VideoDestination)
                        ' Buttons whose destination maps to a negative index, or whose player is
                        ' Locked, are skipped.
                        If iSignIndex >= 0 Then
                            If Not Me.ucPlayCntrl(iSignIndex).Locked Then

                                ' Uses playlist 2 when the button shows on the background layer,
                                ' otherwise 7. That slot is stopped before PreLoadClip, so the
                                ' preloaded clip replaces what the slot held.
                                Dim playListIndex As Short = 7
                                If mbCurrent.ShowOnBackgroundLayer Then
                                    playListIndex = 2
                                    'FIX list item #086, do not stop a play list item that is used for a different purpose
                                    Me.ucPlayCntrl(iSignIndex).StopPlayList(playListIndex)
                                Else
                                    'FIX list item #086, do not stop a play list item that is used for a different purpose
                                    Me.ucPlayCntrl(iSignIndex).StopPlayList(playListIndex)
                                End If
                                LOG.AddMSG("LINKBUTTON_PreLoadClipsFromGUIDs : Preload SignIndex:" & iSignIndex.ToString & " Layer: " & playListIndex.ToString, False)
                                Me.ucPlayCntrl(iSignIndex).PreLoadClip(mbCurrent)
                            End If
                        End If
                        '  end fix

                    Case clsMediaButton.SRCTypes.RemoteClip
                        Dim loadAudio As Boolean = True
                        ProcessRemote(mbCurrent, loadAudio, 0)

                End Select

            End If
        Next

    End Sub

    ''' <summary>
    ''' Plays what LINKBUTTON_PreLoadClipsFromGUIDs set up. It uses the same destination and
    ''' playlist rules (7, or 2 for background), so mvp.playClip starts the slot that was preloaded.
    ''' RemoteClip buttons go to ProcessRemote with loadAudio False. Any other non-Linked type is
    ''' resolved by GUID again and passed to preview with time 0.
    ''' </summary>
    Private Sub LINKBUTTON_PlayNextClipsFromGUIDs(ByVal lstBTNs As List(Of clsMediaButton))
        Dim mbCurrent As clsMediaButton = New clsMediaButton
        For Each mbCurrent In lstBTNs
            If mbCurrent IsNot Nothing AndAlso Not mbCurrent.SRC_Type = clsMediaButton.SRCTypes.Linked Then
                Select Case mbCurrent.SRC_Type
                    Case clsMediaButton.SRCTypes.Video, clsMediaButton.SRCTypes.Image
                        'here we need to find all the clips that are linked and load them into the next stream
                        'get their stream and load it up

                        ' BUG LIST ITEM #018 - 06.02-10 - Fine tuning...
                        ' ISSUE: Button Link list is gonna find button index based on BUTTON GUID
                        ' need to make sure that the button is supposed to show up on the grid on a specific sign (video destination)
                        Dim iSignIndex As Integer = modGlobals.glob_GetDisplayIndexFromName(mbCurrent.VideoDestination)
                        If iSignIndex >= 0 Then
                            If Not Me.ucPlayCntrl(iSignIndex).Locked Then

                                'can only do this if vid dest and sig index are in pairs - fullscreen or grid
                                Dim playListIndex As Short = 7
                                If mbCurrent.ShowOnBackgroundLayer Then
                                    playListIndex = 2
                                End If
                                mvp.playClip(iSignIndex, playListIndex)
                            End If
                        End If
                        '  end fix


                    Case clsMediaButton.SRCTypes.RemoteClip
                        Dim loadAudio As Boolean = False
                        ProcessRemote(mbCurrent, loadAudio, 0)
                    Case Else
                        Dim iBtnIndex As Integer = -1
                        ' The lookup replaces mbCurrent with the page's button for that GUID, so
                        ' the index passed on is its array position.
                        If LINKBUTTON_GUIDMatchFound(mbCurrent.ButtonGUID, mbCurrent, iBtnIndex) AndAlso mbCurrent IsNot Nothing AndAlso iBtnIndex >= 0 AndAlso Not mbCurrent.SRC_Type = clsMediaButton.SRCTypes.Linked Then
                            PassButtonClick2Preview(iBtnIndex, 0)
                        End If

                End Select

            End If
        Next

    End Sub

    ''' <summary>
    ''' Previews the single button named by sGUID, passing 0 where ProcessLinkList_TimeOnTarget
    ''' passes a UTC tick count. Unknown GUIDs and Linked buttons do nothing.
    ''' </summary>
    Private Sub LINKBUTTON_PlayButtonsFromGUIDs(ByVal sGUID As String)
        Dim mBtn As clsMediaButton = New clsMediaButton
        Dim iBtnIndex As Integer = -1
        If LINKBUTTON_GUIDMatchFound(sGUID, mBtn, iBtnIndex) AndAlso mBtn IsNot Nothing AndAlso iBtnIndex >= 0 AndAlso Not mBtn.SRC_Type = clsMediaButton.SRCTypes.Linked Then
            PassButtonClick2Preview(iBtnIndex, 0)
        End If
    End Sub

    ''' <summary>
    ''' Returns the array position of the first button whose GUID matches sGUID, ignoring case and
    ''' surrounding spaces. On a miss iButtonIndex is set to -1 and clsMB is left untouched, so
    ''' callers test the return value or the index rather than clsMB.
    ''' </summary>
    Private Function LINKBUTTON_GUIDMatchFound(ByVal sGUID As String, ByRef clsMB As clsMediaButton, ByRef iButtonIndex As Integer) As Boolean
        'Loop through ALL the Buttons until we find the ButtonNumber that corresponds with tho button index
        If glob_ButtonPage Is Nothing OrElse glob_ButtonPage.MediaButtons Is Nothing OrElse glob_ButtonPage.MediaButtons.Length <= 0 Then Return False
        If String.IsNullOrWhiteSpace(sGUID) Then Return False

        For i As Integer = 0 To glob_ButtonPage.MediaButtons.Length - 1
            If glob_ButtonPage.MediaButtons(i) IsNot Nothing AndAlso glob_ButtonPage.MediaButtons(i).ButtonGUID.Trim.ToUpper = sGUID.Trim.ToUpper Then
                clsMB = glob_ButtonPage.MediaButtons(i)
                iButtonIndex = i
                Return True
            End If
        Next

        iButtonIndex = -1
        Return False  'not found
    End Function

    ''' <summary>
    ''' sPath names an XML file holding a clsStartProcess. After deserialising, its FilePath,
    ''' Arguments and WindowStyle launch the process. A blank path does nothing, and a missing file
    ''' only writes a log line.
    ''' </summary>
    Private Sub StartExternalProcess(ByVal sPath As String)
        'This path points to a file that needs to be serialized
        If sPath.Trim = "" Then Exit Sub
        If Not glob_FileExists(sPath) Then
            LOG.AddMSG("StartExternalProcess > Requested PRC File does not exist : " & sPath, True)
            Exit Sub
        End If

        Dim objStartProcess As New clsStartProcess
        If DeSerializeXmlData(sPath, objStartProcess) AndAlso objStartProcess IsNot Nothing Then
            glob_StartExternalProcess(objStartProcess.FilePath, objStartProcess.Arguments, objStartProcess.WindowStyle)
        End If
    End Sub

    ''' <summary>
    ''' Follows the same pattern for a clsExternalTcpCmd file, which is handed to SendNetworkData. A
    ''' missing file is skipped without a log line.
    ''' </summary>
    Private Sub SendExternalCommand(ByVal sPath As String)

        'This path points to a file that needs to be serialized
        If sPath.Trim = "" Then Exit Sub
        If Not glob_FileExists(sPath) Then
            Exit Sub
        End If

        Dim objSendExternalCommand As New clsExternalTcpCmd
        If DeSerializeXmlData(sPath, objSendExternalCommand) AndAlso objSendExternalCommand IsNot Nothing Then
            If Not SendNetworkData(objSendExternalCommand) Then
                LOG.AddMSG("frmUI: SendExternalCommand: SendNetworkData() Failed", False)
            End If
        End If

    End Sub

#Region "BACKGROUND TCP WORKER"


    ' Thread-safe queue for pending commands

    Private Sub bgNetSend_DoWork2(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgNetSend.DoWork

        bgNetSend.WorkerReportsProgress = False
        bgNetSend.WorkerSupportsCancellation = True

        ' Runs on the BackgroundWorker thread with the clsExternalTcpCmd given to RunWorkerAsync.
        ' Nothing is sent unless Cmd1Bytes is set. Up to four payloads are then sent in the order
        ' Cmd1 to Cmd4, skipping any that are Nothing. The pause between them is
        ' msPauseBetweenCMDs, or 50 ms when that value is zero or negative.
        Dim clsEXT As clsExternalTcpCmd = DirectCast(e.Argument, clsExternalTcpCmd)

        If clsEXT IsNot Nothing AndAlso clsEXT.Cmd1Bytes IsNot Nothing Then
            Dim cmds As New List(Of Byte())

            If clsEXT.Cmd1Bytes IsNot Nothing Then cmds.Add(clsEXT.Cmd1Bytes)
            If clsEXT.Cmd2Bytes IsNot Nothing Then cmds.Add(clsEXT.Cmd2Bytes)
            If clsEXT.Cmd3Bytes IsNot Nothing Then cmds.Add(clsEXT.Cmd3Bytes)
            If clsEXT.Cmd4Bytes IsNot Nothing Then cmds.Add(clsEXT.Cmd4Bytes)

            Dim cmdPause As Integer = 50 'def
            If clsEXT.msPauseBetweenCMDs > 0 Then cmdPause = clsEXT.msPauseBetweenCMDs

            If Not bgNetSend.CancellationPending Then
                ' A Protocol other than TCP, UDP or HTTP_GET sends nothing.
                Select Case clsEXT.Protocol
                    Case clsExternalTcpCmd.ConnectionMethods.TCP
                        TCP_Send(clsEXT.IPAddress, clsEXT.IPPort, cmds, cmdPause)
                    Case clsExternalTcpCmd.ConnectionMethods.UDP
                        UDP_Send(clsEXT.IPAddress, clsEXT.IPPort, cmds, cmdPause)
                    Case clsExternalTcpCmd.ConnectionMethods.HTTP_GET
                        HTTP_Send(cmds, cmdPause)
                End Select
            End If

        End If

    End Sub

    ''' <summary>
    ''' Each payload is read as ASCII text and requested as a URL with GET. Cancellation and
    ''' aborting() are checked before each payload. The pause follows every entry, including empty
    ''' ones.
    ''' </summary>
    Private Sub HTTP_Send(ByRef lB As List(Of Byte()), Optional ByVal iPause As Integer = 50)
        'This just turns into a web get request

        For Each ByteArray In lB

            Dim sTemp As String = ""
            If bgNetSend.CancellationPending Then Exit Sub
            If aborting() Then Exit Sub

            If ByteArray IsNot Nothing AndAlso ByteArray.Length > 0 Then
                sTemp = System.Text.Encoding.ASCII.GetString(ByteArray)
                SendWebRequest(sTemp)
            End If
            System.Threading.Thread.Sleep(iPause)

        Next

    End Sub

    ''' <summary>
    ''' Sets process-wide ServicePointManager options (Expect100Continue and TLS 1.0, 1.1 and 1.2)
    ''' before each request, which also affects other web requests in the process. Returns True only
    ''' for a 200 OK response, whose body is read to the end and discarded. If the request cannot be
    ''' created, the function ends without a Return and so yields the Boolean default False.
    ''' </summary>
    Private Function SendWebRequest(ByVal sURL As String) As Boolean
        System.Net.ServicePointManager.Expect100Continue = True
        System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls Or Net.SecurityProtocolType.Tls11 Or Net.SecurityProtocolType.Tls12

        Dim request As System.Net.HttpWebRequest = Nothing

        Try
            'Create Temp WebRequest
            request = System.Net.HttpWebRequest.Create(sURL)
        Catch ex As Exception
            LOG.AddMSG("SendWebRequest > " & ex.Message, True)
            request = Nothing
        End Try

        If request IsNot Nothing Then
            'Setup WebRequest
            request.Method = "GET"

            'Declarations
            Dim objStream As System.IO.Stream = Nothing
            Dim objResponse As System.Net.HttpWebResponse = Nothing
            Dim bSuccessful As Boolean = False

            'Try the webrequest
            Try
                ' Error statuses normally surface as a WebException from GetResponse and land in
                ' the Catch, which logs and returns False.
                objResponse = request.GetResponse
                If objResponse.StatusCode = System.Net.HttpStatusCode.OK Then
                    bSuccessful = True
                    objStream = objResponse.GetResponseStream()
                    Dim objReader = New System.IO.StreamReader(objStream)
                    Dim sOut As String = objReader.ReadToEnd
                    objReader.Close()
                    objReader.Dispose()
                    objStream.Close()
                End If
                objStream = Nothing
                objResponse.Close()
                objResponse = Nothing

                request = Nothing

                Return bSuccessful
            Catch ex As Exception
                If objResponse IsNot Nothing Then objResponse.Close()
                LOG.AddMSG("SendWebRequest > " & ex.Message, True)
                Return False
            End Try
        End If

    End Function

    ''' <summary>
    ''' Connect on a UdpClient only sets the default remote endpoint so that Send can omit the
    ''' address; no handshake takes place. A failing Send for one datagram is ignored and the
    ''' remaining datagrams still go out. The client is closed at the end on every path.
    ''' </summary>
    Private Sub UDP_Send(ByVal IP As String, ByVal Port As Integer, ByRef lB As List(Of Byte()), Optional ByVal iPause As Integer = 50)
        Dim bError As Boolean = False

        Dim ucUDP As New System.Net.Sockets.UdpClient
        If Not bgNetSend.CancellationPending AndAlso Not aborting() Then

            Try
                ucUDP.Connect(IP.Trim, Port)
            Catch ex As Exception
                LOG.AddMSG("UDP_Send > " & ex.Message, True)
                bError = True
            End Try

            If Not bError Then

                For Each ByteArray In lB

                    If bgNetSend.CancellationPending Then Exit For
                    If aborting() Then Exit For

                    If ByteArray IsNot Nothing AndAlso ByteArray.Length > 0 Then
                        Try
                            ucUDP.Send(ByteArray, ByteArray.Length)
                        Catch ex As Exception
                        End Try
                    End If
                    System.Threading.Thread.Sleep(iPause)
                Next

            End If

        End If

        Try
            ucUDP.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Connects with a 2000 ms limit by waiting on the BeginConnect handle. It then writes each
    ''' payload with 1000 ms read and write timeouts and pauses after each one. A connect timeout is
    ''' logged before returning, socket errors are logged, other exceptions only close the client,
    ''' and the client is closed on every path.
    ''' </summary>
    Private Sub TCP_Send(ByVal IP As String, ByVal Port As Integer, ByRef lB As List(Of Byte()), Optional ByVal iPause As Integer = 50)

        Dim client As System.Net.Sockets.TcpClient = Nothing
        Try
            client = New System.Net.Sockets.TcpClient
            Dim iWait As Integer = 2000
            Dim result As IAsyncResult = client.BeginConnect(IP.Trim, Port, Nothing, Nothing)
            ' WaitOne returns False when the connection has not finished within iWait. Closing the
            ' client then abandons the pending connect.
            If Not result.AsyncWaitHandle.WaitOne(iWait, True) Then
                LOG.AddMSG("TCP_Send > no connection to " & IP & ":" & Port.ToString, True)
                client.Close()
                Exit Sub
            End If

            client.EndConnect(result)
            Dim stream As Net.Sockets.NetworkStream = client.GetStream()
            stream.ReadTimeout = 1000
            stream.WriteTimeout = 1000

            If stream.CanWrite Then
                For Each ByteArray In lB
                    If bgNetSend.CancellationPending OrElse aborting() Then Exit For
                    If ByteArray IsNot Nothing AndAlso ByteArray.Length > 0 Then
                        stream.Write(ByteArray, 0, ByteArray.Length)
                    End If
                    System.Threading.Thread.Sleep(iPause)
                Next
            End If

            stream.Close()
            client.Close()

        Catch ex As System.Net.Sockets.SocketException
            LOG.AddMSG("TCP_Send > " & IP & ":" & Port.ToString & " " & ex.Message, True)
            If client IsNot Nothing Then client.Close()
        Catch ex As System.ArgumentNullException
            If client IsNot Nothing Then client.Close()
        Catch ex As Exception
            If client IsNot Nothing Then client.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Under queueLock, starts bgNetSend with clsEXT when the worker is idle and not cancelling;
    ''' otherwise adds the command to netCommandQueue. RunWorkerAsync throws on a busy worker, which
    ''' the IsBusy check avoids. Returns True in both branches, so the result means the command was
    ''' accepted, not delivered.
    ''' </summary>
    Private Function SendNetworkData(ByVal clsEXT As clsExternalTcpCmd) As Boolean
        SyncLock queueLock
            If Not bgNetSend.IsBusy And Not bgNetSend.CancellationPending Then
                ' Start work immediately
                bgNetSend.RunWorkerAsync(clsEXT)
            Else
                ' Worker busy or stopping, enqueue command for later
                netCommandQueue.Enqueue(clsEXT)
                LOG.AddMSG("SendNetworkData: Worker busy, command queued. Queue size: " & netCommandQueue.Count.ToString, False)
            End If
        End SyncLock

        Return True
    End Function


#End Region

#Region "Low Level Control Functions"

    ''' <summary>
    ''' For each sign index from 0 to getSignCount - 1, plays the background clip, bug and
    ''' foreground clip layers in that order, then moves preview audio to program. A negative sign
    ''' count skips the video loop, but the audio still moves.
    ''' </summary>
    Private Sub All2Program()

        If Me.ucPlayCntrl IsNot Nothing Then
            'this moves whatever is playing on layer 6 (preview) and then puts it onto layer 2 (Program)

            'go through all the streams and move them
            Dim NumberOfschannels As Integer = -1
            NumberOfschannels = mvp.getSignCount
            Dim i As Integer = 0
            If NumberOfschannels > -1 Then
                For i = 0 To NumberOfschannels - 1
                    mvp.playClip(i, _3DLayers.BG_ClipLayer)

                    'new logic for playing items that the Sign output audio to live
                    'do this on pre-play clip

                    mvp.playClip(i, _3DLayers.FG_Bug)
                    mvp.playClip(i, _3DLayers.FG_ClipLayer)
                Next
            End If

            'for the sake of speed we are not fading the audio in or out
            'just make sure that we are clearing audio quickly.
            Me.Uc_Audio1.MovePreviewToProgram()

        End If

    End Sub

    ''' <summary>
    ''' Stops background and foreground video on every player, passing False to each stop call, then
    ''' stops audio. Audio is stopped whenever ucPlayCntrl exists, even when it is empty.
    ''' </summary>
    Private Sub StopAll()

        If Me.ucPlayCntrl IsNot Nothing AndAlso Me.ucPlayCntrl.Length > 0 Then
            'loop tho players
            For i As Integer = 0 To Me.ucPlayCntrl.Length - 1
                Me.ucPlayCntrl(i).StopBGV(False)
                Me.ucPlayCntrl(i).StopFGV(False)
            Next
        End If

        If Me.ucPlayCntrl IsNot Nothing Then
            Me.Uc_Audio1.StopAudio()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Dragging over a tab checks its radio button, so the tab becomes selected while the drag is
    ''' still in progress.
    ''' </summary>
    Private Sub rbtnTab_DragOver(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles rbtnTab1.DragOver, rbtnTab2.DragOver, rbtnTab3.DragOver, rbtnTab4.DragOver, rbtnTab5.DragOver, rbtnTab6.DragOver, rbtnTab7.DragOver, rbtnTab8.DragOver, rbtnTab9.DragOver, rbtnTab10.DragOver
        'this event should "Click" that tab and pass the digest drop event
        If TypeOf (sender) Is RadioButton Then
            Dim rbtn As RadioButton = CType(sender, RadioButton)
            If rbtn IsNot Nothing Then
                rbtn.Checked = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Converts the drag's screen coordinates (e.X, e.Y) into the panel's client coordinates, so
    ''' AutoScrollPanel receives a point relative to that panel.
    ''' </summary>
    Private Sub Panel_DragOver(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles Panel1.DragOver, Panel2.DragOver, Panel3.DragOver, Panel4.DragOver, Panel5.DragOver, Panel6.DragOver, Panel7.DragOver, Panel8.DragOver, Panel9.DragOver, Panel10.DragOver
        If TypeOf (sender) Is Panel Then
            Dim olv As Panel = CType(sender, Panel)
            If olv IsNot Nothing Then

                Dim dropPoint As Point = olv.PointToClient(New Point(e.X, e.Y))

                AutoScrollPanel(olv, dropPoint)
            End If
        End If
    End Sub

#End Region

End Class
