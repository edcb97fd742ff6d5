' Backend helpers for the main form. They keep each media button's list of linked GUIDs consistent
' by dropping unknown entries, display clashes and self-links, and they play a link by preloading
' every target, pausing, then triggering each one. They also load external process and network
' command definitions from XML files and hand the network ones to the bgNetSend worker, which
' sends them over TCP, UDP or HTTP GET. The rest covers playing or stopping all outputs, laying
' out and renaming the tab strip, and routing Ctrl hotkeys. All of this reads the shared
' glob_ButtonPage.MediaButtons array, the ucPlayCntrl players and the single bgNetSend worker.
Option Explicit On
Imports System.IO
Imports System.ComponentModel
Imports System.Net
Imports System.Threading

Partial Public Class frmUI
    Inherits System.Windows.Forms.Form

    '#Array for common usercontrols related backend properties/functions rather than UI

#Region "Generic Tools / functions"

    ''' <summary>
    ''' Cleans the link list of the button at ibtnIndex in place. Entries whose GUID no longer
    ''' matches any button are removed. Entries whose target would clash on screen with another
    ''' entry in the same list are also removed.
    ''' </summary>
    Private Sub CleanLinkListRemoveMediaConflicts(ByVal ibtnIndex As Integer)
        If Not glob_ButtonPage Is Nothing Then
            If Not glob_ButtonPage.MediaButtons Is Nothing Then
                If glob_ButtonPage.MediaButtons.Length >= ibtnIndex Then
                    If Not glob_ButtonPage.MediaButtons(ibtnIndex) Is Nothing Then
                        If Not glob_ButtonPage.MediaButtons(ibtnIndex).LinkedGUIDList Is Nothing Then
                            If glob_ButtonPage.MediaButtons(ibtnIndex).LinkedGUIDList.Count > 0 Then
                                ' Trimmed, non-empty copy of the list. The loop below removes
                                ' items from LinkedGUIDList, and removing from a list while For
                                ' Each walks it would throw, so the loop walks this copy instead.
                                Dim sList As New List(Of String)
                                Dim sGUID As String = ""
                                For Each sGUID In glob_ButtonPage.MediaButtons(ibtnIndex).LinkedGUIDList
                                    If Not sGUID Is Nothing Then
                                        If Not String.IsNullOrEmpty(sGUID.Trim) Then
                                            sList.Add(sGUID.Trim)
                                        End If
                                    End If
                                Next
                                'force thru some cleaning on the list, check for things 
                                'that can cause conflicts
                                sGUID = ""
                                Dim iBTNIDX As Integer = -1
                                ' The live list shrinks as this loop runs, so each later conflict
                                ' check sees the list without the entries already removed.
                                ' Example: the list is A,B and both play video clips to the same
                                ' destination on the same layer. A clashes with B and is removed.
                                ' B is then checked against a list holding only B, so B stays.
                                For Each sGUID In sList
                                    iBTNIDX = -1
                                    ' iBTNIDX receives ButtonItemNumber and is then used as an
                                    ' index into MediaButtons.
                                    If DoesGUIDExist(sGUID, iBTNIDX) Then
                                        'found it
                                        If iBTNIDX >= 0 Then
                                            If glob_ButtonPage.MediaButtons(ibtnIndex).LinkedGUIDList.Contains(sGUID, StringComparer.OrdinalIgnoreCase) Then
                                                ' The whole current list is passed, so the target is
                                                ' compared against every other entry, not just its
                                                ' neighbours.
                                                If CleanLinkListRemoveMediaConflicts_IsConflicted(glob_ButtonPage.MediaButtons(iBTNIDX), glob_ButtonPage.MediaButtons(ibtnIndex).LinkedGUIDList) Then
                                                    LOG.AddMSG("CleanLinkListRemoveMediaConflicts: Conflicted GUID Found. Remove " & sGUID, True)
                                                    glob_ButtonPage.MediaButtons(ibtnIndex).LinkedGUIDList.Remove(sGUID)
                                                End If
                                            End If
                                        Else
                                            ' A match reporting a negative item number ends all
                                            ' further cleaning of this list.
                                            Exit For
                                        End If
                                    Else
                                        'TO REMOVE A GUID FROM THE DATABASE UI
                                        glob_ButtonPage.MediaButtons(ibtnIndex).LinkedGUIDList.Remove(sGUID)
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
    ''' Returns True when some other entry in lstAllGUIDs points to a button with the same
    ''' destination, source type and layer as mbCurrentButton. Both destinations must be non-empty
    ''' and compare trimmed and in any case. An empty destination on either side never counts as a
    ''' clash.
    ''' </summary>
    Private Function CleanLinkListRemoveMediaConflicts_IsConflicted(ByVal mbCurrentButton As clsMediaButton, ByVal lstAllGUIDs As List(Of String)) As Boolean
        Dim sList As New List(Of String)
        Dim sGUID As String = ""
        For Each sGUID In lstAllGUIDs
            If Not sGUID Is Nothing Then
                If Not String.IsNullOrEmpty(sGUID.Trim) Then
                    sList.Add(sGUID.Trim)
                End If
            End If
        Next
        sGUID = ""
        Dim iBTNIDX As Integer = -1
        For Each sGUID In sList
            iBTNIDX = -1
            ' Entries that match no button are skipped here; the caller removes them separately.
            If DoesGUIDExist(sGUID, iBTNIDX) Then
                'found it
                If iBTNIDX < 0 Then Return False
                ' The button's own GUID is skipped, because comparing a button with itself would
                ' always match on every field.
                If sGUID.Trim.ToLower = mbCurrentButton.ButtonGUID.Trim.ToLower Then
                    'GUID LIST CAN NOT CONTAIN ITS SELF, SO DO NOT CHECK ITS SELF
                    'THIS AS A CHECK WILL ALWAYS RESULT IN CONFLICT
                Else
                    If Not glob_ButtonPage.MediaButtons(iBTNIDX) Is Nothing Then
                        ' Example: Screen1 and " screen1 ", both ImgClip with
                        ' ShowOnBackgroundLayer False, clash and return True. If one of them is on
                        ' the background layer, they do not clash.
                        If Not String.IsNullOrEmpty(glob_ButtonPage.MediaButtons(iBTNIDX).VideoDestination.Trim) And Not String.IsNullOrEmpty(mbCurrentButton.VideoDestination.Trim) Then
                            'Look for double ups and conflicts in display, createing dead locks
                            If glob_ButtonPage.MediaButtons(iBTNIDX).VideoDestination.Trim.ToLower = mbCurrentButton.VideoDestination.Trim.ToLower Then
                                If glob_ButtonPage.MediaButtons(iBTNIDX).SRC_Type = mbCurrentButton.SRC_Type Then
                                    If glob_ButtonPage.MediaButtons(iBTNIDX).ShowOnBackgroundLayer = mbCurrentButton.ShowOnBackgroundLayer Then
                                        'display conflict!
                                        Return True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Removes every entry equal to btnGUID, compared trimmed and in any case, so a button cannot
    ''' list itself as a link target. Each matching copy in the scanned list triggers its own
    ''' Remove, so duplicate self-links are all removed.
    ''' </summary>
    Private Sub CleanLinkListRemoveRecursiveCalls(ByVal ibtnIndex As Integer, ByVal btnGUID As String)
        If Not glob_ButtonPage Is Nothing Then
            If Not glob_ButtonPage.MediaButtons Is Nothing Then
                If glob_ButtonPage.MediaButtons.Length >= ibtnIndex Then
                    If Not glob_ButtonPage.MediaButtons(ibtnIndex) Is Nothing Then
                        If Not glob_ButtonPage.MediaButtons(ibtnIndex).LinkedGUIDList Is Nothing Then
                            If glob_ButtonPage.MediaButtons(ibtnIndex).LinkedGUIDList.Count > 0 Then
                                Dim sList As New List(Of String)
                                Dim sGUID As String = ""
                                For Each sGUID In glob_ButtonPage.MediaButtons(ibtnIndex).LinkedGUIDList
                                    If Not sGUID Is Nothing Then
                                        If Not String.IsNullOrEmpty(sGUID.Trim) Then
                                            sList.Add(sGUID.Trim)
                                        End If
                                    End If
                                Next
                                'force thru some cleaning on the list, check for things 
                                'that can cause conflicts
                                sGUID = ""
                                ' Walks the copy so that removing from LinkedGUIDList during the
                                ' loop is allowed.
                                For Each sGUID In sList
                                    If sGUID.Trim.ToLower = btnGUID.Trim.ToLower Then
                                        LOG.AddMSG("Remove recursive GUID in LinkList [" & sGUID & "]", True)
                                        glob_ButtonPage.MediaButtons(ibtnIndex).LinkedGUIDList.Remove(sGUID)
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
    ''' Returns True when any other button on the page has this button's GUID in its LinkedGUIDList.
    ''' A button with an empty GUID is never reported as used.
    ''' </summary>
    Private Function DependancyCheck_IsGUIDBeingUsedByLink(ByVal ibtnIndex As Integer) As Boolean
        If glob_ButtonPage Is Nothing Then : Return False
        ElseIf glob_ButtonPage.MediaButtons Is Nothing Then : Return False
        ElseIf glob_ButtonPage.MediaButtons.Length < ibtnIndex Then : Return False
        ElseIf glob_ButtonPage.MediaButtons(ibtnIndex) Is Nothing Then : Return False
        Else
            Dim btnGUID As String = glob_ButtonPage.MediaButtons(ibtnIndex).ButtonGUID.Trim.ToLower
            If String.IsNullOrEmpty(btnGUID) Then
                Return False
            Else
                ' Every button is scanned, including those of any source type; the first match
                ' returns at once.
                For Each btn In glob_ButtonPage.MediaButtons
                    If Not btn Is Nothing Then
                        'look through the entire page and try to find if the GUID
                        'is in use by a button that is a link ~ and is trying to stop it!
                        If Not btn.ButtonGUID.Trim.ToLower = btnGUID.Trim.ToLower Then
                            ' Buttons with the same GUID as the checked one are skipped above, so
                            ' only links held by other buttons count.
                            If Not btn.LinkedGUIDList Is Nothing Then
                                For Each sGUID In btn.LinkedGUIDList
                                    If sGUID.Trim.ToLower = btnGUID.Trim.ToLower Then
                                        Return True
                                    End If
                                Next
                            End If
                        End If
                    End If
                Next
            End If
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns True for the first button whose GUID equals sGUID, both trimmed and in any case.
    ''' iButtonIndex receives ButtonItemNumber, not the array position, and is left untouched when
    ''' nothing matches.
    ''' </summary>
    Private Function DoesGUIDExist(ByVal sGUID As String, Optional ByRef iButtonIndex As Integer = -1) As Boolean
        If glob_ButtonPage Is Nothing Then : Return False
        ElseIf glob_ButtonPage.MediaButtons Is Nothing Then : Return False
        ElseIf String.IsNullOrEmpty(sGUID) Then : Return False
        Else
            'This function will see if the GUID still exists within our databse. 
            'It can be used to clean our list of any missing ID's
            For Each btn In glob_ButtonPage.MediaButtons
                If Not btn Is Nothing Then
                    If sGUID.Trim.ToLower = btn.ButtonGUID.Trim.ToLower Then
                        iButtonIndex = btn.ButtonItemNumber
                        Return True
                    End If
                End If
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' Runs a link button in two passes over its LinkedGUIDList: first every target is preloaded,
    ''' then every target is played. LinkList must be non-null and non-empty for anything to run,
    ''' but the loops walk the button's own LinkedGUIDList. Duplicate GUIDs are processed once per
    ''' occurrence.
    ''' </summary>
    Private Sub ProcessLinkList(ByVal LinkList As List(Of String), ByVal ibtnIndex As Integer)

        If Not glob_ButtonPage Is Nothing Then
            If Not glob_ButtonPage.MediaButtons Is Nothing Then
                If glob_ButtonPage.MediaButtons.Length > ibtnIndex Then
                    If Not glob_ButtonPage.MediaButtons(ibtnIndex) Is Nothing Then
                        If Not LinkList Is Nothing Then
                            If LinkList.Count > 0 Then
                                Dim sGUID As String = String.Empty
                                ' Preload pass: stops the target layers and loads clips before
                                ' anything plays.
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
                                ' Busy-waits for 500 ms while pumping the message queue, so the UI
                                ' stays responsive and other event handlers can run before
                                ' playback starts.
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
    ''' Prepares one link target for playback. Video and image clips stop the chosen layer on their
    ''' display and preload there. Remote clips go to ProcessRemote with False. Linked targets are
    ''' not followed, so nesting goes only one level deep.
    ''' </summary>
    Private Sub LINKBUTTON_PreLoadClipsFromGUIDs(ByVal sGUID As String)
        Dim clsMB As New clsMediaButton
        Dim iBTNIDX As Integer = -1
        ' On a match, clsMB is replaced by the page's own button object and iBTNIDX holds its
        ' array position.
        If LINKBUTTON_GUIDMatchFound(sGUID, clsMB, iBTNIDX) Then
            'found it
            If Not clsMB Is Nothing Then
                If iBTNIDX >= 0 Then
                    Select Case clsMB.SRC_Type
                        Case clsMediaButton.SRCTypes.VideoClip,
                             clsMediaButton.SRCTypes.ImgClip
                            ' A destination name that maps to no display gives a negative index,
                            ' and the clip is skipped.
                            Dim iDisplayIndex As Integer = glob_GetDisplayIndexFromName(clsMB.VideoDestination)
                            If iDisplayIndex < 0 Then : Exit Sub : End If
                            Dim beforeKill As DateTime = Now
                            'kill anything currently playing
                            If clsMB.ShowOnBackgroundLayer Then
                                ' Background-layer buttons clear pixelLayer_2 and all others clear
                                ' pixelLayer_7, the same layers All2Program uses for BG and FG.
                                ucPlayCntrl(iDisplayIndex).StopPlayList(mvPlay_Layers.pixelLayer_2) 'BackgroundLayer
                            Else
                                ucPlayCntrl(iDisplayIndex).StopPlayList(mvPlay_Layers.pixelLayer_7) 'TopLayer
                            End If
                            ' The layer is already stopped by this point, but a locked player gets
                            ' no preload.
                            If ucPlayCntrl(iDisplayIndex).Locked Then : Exit Sub : End If
                            ucPlayCntrl(iDisplayIndex).PreLoadClip(clsMB)
                        Case clsMediaButton.SRCTypes.RemoteClip
                            ProcessRemote(clsMB, False)
                        ' Linked targets are left for the play pass, which skips them as well.
                        Case clsMediaButton.SRCTypes.Linked

                    End Select
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Triggers one link target through PassButtonClick2Preview, using its array position. Targets
    ''' that are themselves links are not triggered, so a link cannot start another link from here.
    ''' </summary>
    Private Sub LINKBUTTON_PlayButtonsFromGUIDs(ByVal sGUID As String)
        Dim clsMB As New clsMediaButton
        Dim iBTNIDX As Integer = -1
        If LINKBUTTON_GUIDMatchFound(sGUID, clsMB, iBTNIDX) Then
            'found it
            If Not clsMB Is Nothing Then
                If iBTNIDX >= 0 Then
                    If clsMB.SRC_Type <> clsMediaButton.SRCTypes.Linked Then
                        PassButtonClick2Preview(iBTNIDX)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Finds the first button whose GUID matches sGUID, trimmed and in any case. It returns the
    ''' button object and its position in MediaButtons. This differs from DoesGUIDExist, which
    ''' reports ButtonItemNumber.
    ''' </summary>
    Private Function LINKBUTTON_GUIDMatchFound(ByVal sGUID As String, ByRef clsMB As clsMediaButton, ByRef iButtonIndex As Integer) As Boolean
        If glob_ButtonPage Is Nothing Then : Return False
        ElseIf glob_ButtonPage.MediaButtons Is Nothing Then : Return False
        ElseIf glob_ButtonPage.MediaButtons.Length <= 0 Then : Return False
        Else
            If Not sGUID Is Nothing Then
                Dim i As Integer = -1
                For i = 0 To glob_ButtonPage.MediaButtons.Length - 1
                    If Not glob_ButtonPage.MediaButtons(i) Is Nothing Then
                        If glob_ButtonPage.MediaButtons(i).ButtonGUID.Trim.ToUpper = sGUID.Trim.ToUpper Then
                            clsMB = glob_ButtonPage.MediaButtons(i)
                            iButtonIndex = i
                            Return True
                        End If
                    End If
                Next
            End If
            ' A Nothing sGUID or no match resets the index to -1 and leaves clsMB untouched. The
            ' early guard returns above leave both arguments as passed in.
            iButtonIndex = -1
            Return False
        End If
    End Function


    ''' <summary>
    ''' Reads a clsStartProcess definition from the XML file at sPath and launches its FilePath with
    ''' its Arguments and WindowStyle. A missing file is logged. A failed or empty deserialization
    ''' does nothing.
    ''' </summary>
    Private Sub StartExternalProcess(ByVal sPath As String)
        'Storage is in xml format for all these external commands, the external commands are called by guids
        'This function simply gets us running in the worker and acts as a wrapper function
        If Not sPath.Trim = "" Then
            If Not File.Exists(sPath) Then
                LOG.AddMSG("StartExternalProcess > Requested PRC File does not exist : " & sPath, True)
            Else
                Dim strtprocess As New clsStartProcess
                'DeSerialize the startprocess :)
                If DeSerializeXmlData(sPath, strtprocess) Then
                    If Not strtprocess Is Nothing Then
                        'FIRE IT UP!
                        glob_StartExternalProcess(strtprocess.FilePath, strtprocess.Arguments, strtprocess.WindowStyle)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads a clsExternalTcpCmd from the XML file at sPath and queues it on the network worker.
    ''' Unlike StartExternalProcess, a missing file is not logged. The Boolean from SendNetworkData
    ''' is ignored, so a command arriving while the worker is busy is dropped.
    ''' </summary>
    Private Sub SendExternalCommand(ByVal sPath As String)
        'Storage is in xml format for all these external commands, the external commands are called by guids
        'This function simply gets us running in the worker and acts as a wrapper function
        If Not sPath.Trim = "" Then
            If File.Exists(sPath) Then
                Dim exTCP As New clsExternalTcpCmd
                'DeSerialize the external command
                If DeSerializeXmlData(sPath, exTCP) Then
                    If Not exTCP Is Nothing Then
                        'FIRE IT UP!
                        SendNetworkData(exTCP)
                    End If
                End If
            End If
        End If
    End Sub

#End Region

#Region "UDP/TCP/HTTP worker command"

    ''' <summary>
    ''' Runs on the worker thread with the clsExternalTcpCmd passed to RunWorkerAsync. Cmd1 to Cmd4
    ''' are sent in that order, and any that are Nothing are left out. Nothing is sent unless
    ''' Cmd1Bytes is set.
    ''' </summary>
    Private Sub bgNetSend_DoWork2(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgNetSend.DoWork
        bgNetSend.WorkerReportsProgress = False
        bgNetSend.WorkerSupportsCancellation = True
        Dim exTCP As clsExternalTcpCmd = DirectCast(e.Argument, clsExternalTcpCmd)
        If Not exTCP Is Nothing Then
            If Not exTCP.Cmd1Bytes Is Nothing Then 'If we even have one command ready to send then send it!
                Dim lBytes As New List(Of Byte())
                'Load our commands in order
                If Not exTCP.Cmd1Bytes Is Nothing Then
                    lBytes.Add(exTCP.Cmd1Bytes)
                End If

                If Not exTCP.Cmd2Bytes Is Nothing Then
                    lBytes.Add(exTCP.Cmd2Bytes)
                End If

                If Not exTCP.Cmd3Bytes Is Nothing Then
                    lBytes.Add(exTCP.Cmd3Bytes)
                End If

                If Not exTCP.Cmd4Bytes Is Nothing Then
                    lBytes.Add(exTCP.Cmd4Bytes)
                End If

                ' The pause applies after each command. A zero or negative msPauseBetweenCMDs
                ' keeps the 50 ms default, so a setting of 0 still waits 50 ms.
                Dim iPause As Integer = 50
                If exTCP.msPauseBetweenCMDs > 0 Then
                    iPause = exTCP.msPauseBetweenCMDs
                End If

                If bgNetSend.CancellationPending Then : Exit Sub : End If
                ' HTTP_GET ignores IPAddress and IPPort; each command's bytes must hold the full
                ' URL. Other protocol values send nothing.
                Select Case exTCP.Protocol
                    Case clsExternalTcpCmd.ConnectionMethods.TCP
                        TCP_Send(exTCP.IPAddress, exTCP.IPPort, lBytes, iPause)
                    Case clsExternalTcpCmd.ConnectionMethods.UDP
                        UDP_Send(exTCP.IPAddress, exTCP.IPPort, lBytes, iPause)
                    Case clsExternalTcpCmd.ConnectionMethods.HTTP_GET
                        HTTP_Send(lBytes, iPause)
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sends each byte array as its own HTTP GET, with the bytes decoded as ASCII text to form the
    ''' URL. Cancellation and aborting() are checked before each command. The pause follows every
    ''' item, including empty ones.
    ''' </summary>
    Private Sub HTTP_Send(ByRef lB As List(Of Byte()), Optional ByVal iPause As Integer = 50)
        Dim sCMD As Byte()
        For Each sCMD In lB
            Dim sTosend As String = ""
            If Not bgNetSend.CancellationPending Then
            Else : Exit Sub
            End If
            If Not aborting() Then
            Else : Exit Sub
            End If

            If Not sCMD Is Nothing Then
                If sCMD.Length > 0 Then
                    'EVERY command MUST BE A SEPARATE HTML call. STACKING ON ONE PIPE HAS TOO HIGH A RISK OF PACKETS DROPPING
                    'AND DUE TO THE SPEEDS WE ARE DEALING WITH, JUST SEND QUK AND FORGET
                    sTosend = System.Text.Encoding.ASCII.GetString(sCMD)
                    ' The result is not checked; failures are only logged inside SendWebRequest.
                    SendWebRequest(sTosend)
                End If
            End If
            Thread.Sleep(iPause)
        Next
    End Sub

    ''' <summary>
    ''' Sends one GET to sURL and returns True only for a 200 response. A URL that cannot be parsed
    ''' fails at Create and returns False. Error statuses make GetResponse throw a WebException,
    ''' which lands in the Catch and also returns False.
    ''' </summary>
    Private Function SendWebRequest(ByVal sURL As String) As Boolean
        ' These ServicePointManager settings are process-wide, so they also apply to every later
        ' web request made by the application.
        Net.ServicePointManager.Expect100Continue = True
        Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls Or Net.SecurityProtocolType.Tls11 Or Net.SecurityProtocolType.Tls12
        Dim objRequest As HttpWebRequest = Nothing
        Try
            objRequest = CType(System.Net.WebRequest.Create(sURL), HttpWebRequest)
        Catch ex As Exception
            LOG.AddMSG("SendWebRequest > " & ex.Message, True)
            objRequest = Nothing
        End Try
        If objRequest Is Nothing Then : Return False
        Else
            objRequest.Method = "GET"
            Dim stReturn As Stream = Nothing
            Dim objResponse As HttpWebResponse = Nothing
            Dim bRet As Boolean = False
            Try

                ' GetResponse blocks the worker until the server answers or the request's default
                ' timeout passes.
                objResponse = CType(objRequest.GetResponse(), HttpWebResponse)
                If objResponse.StatusCode = HttpStatusCode.OK Then
                    'a server does not have to handle a get ramp request with data
                    bRet = True
                    stReturn = objResponse.GetResponseStream()
                    Dim objStreamReader = New StreamReader(stReturn)
                    ' The body is read to the end and discarded, so the connection is finished
                    ' before the response is closed.
                    objStreamReader.ReadToEnd()
                    objStreamReader.Close()
                    objStreamReader.Dispose()
                    stReturn.Close()
                End If
                stReturn = Nothing
                objResponse.Close()
                objResponse = Nothing
                objRequest = Nothing
                Return bRet
            Catch e As Exception
                If Not objResponse Is Nothing Then objResponse.Close()
                LOG.AddMSG("SendWebRequest > " & e.Message, True)
                Return False
            End Try
        End If
    End Function

    ''' <summary>
    ''' Sends each non-empty byte array as one datagram to IP:Port. Connect only fixes the default
    ''' remote end point, so a bad host name or port shows up there. An unreachable listener does
    ''' not.
    ''' </summary>
    Private Sub UDP_Send(ByVal IP As String, ByVal Port As Integer, ByRef lB As List(Of Byte()), Optional ByVal iPause As Integer = 50)
        Dim bError As Boolean = False
        Dim udpC As New Net.Sockets.UdpClient
        If bgNetSend.CancellationPending Then : udpC.Close() : Exit Sub : End If
        If aborting() Then : udpC.Close() : Exit Sub : End If

        Try
            ' If Connect fails, the error is logged, no datagrams go out, and the client is still
            ' closed below.
            udpC.Connect(IP.Trim, Port)
        Catch ex As Exception
            Dim sError_UDPsend As String = ex.Message
            LOG.AddMSG("UDP_Send > " & sError_UDPsend, True)
            bError = True
        End Try

        If Not bError Then
            For Each sCMD In lB
                If bgNetSend.CancellationPending Then : Exit For : End If
                If aborting() Then : Exit For : End If
                If Not sCMD Is Nothing Then
                    If sCMD.Length > 0 Then
                        Try
                            ' Send errors are swallowed, so the remaining commands are still
                            ' tried.
                            udpC.Send(sCMD, sCMD.Length)
                        Catch ex As Exception

                        End Try
                    End If
                End If
                Thread.Sleep(iPause)
            Next
        End If

        Try
            udpC.Close()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Opens one TCP connection to IP:Port and writes every non-empty command to the same stream in
    ''' order. The pause after each write keeps separate commands from arriving as one burst.
    ''' </summary>
    Private Sub TCP_Send(ByVal IP As String, ByVal Port As Integer, ByRef lB As List(Of Byte()), Optional ByVal iPause As Integer = 50)
        Dim clientSocket As Net.Sockets.TcpClient = Nothing
        Try
            ' The constructor resolves the host and connects at once, so an unreachable peer
            ' throws a SocketException here and that gets logged.
            clientSocket = New System.Net.Sockets.TcpClient(IP.Trim, Port)
            Dim netStream As Net.Sockets.NetworkStream
            netStream = clientSocket.GetStream
            If netStream.CanWrite Then
                ' Cancellation or aborting() ends the loop early, but the stream and socket are
                ' still closed.
                For Each sCMD In lB
                    If bgNetSend.CancellationPending Then : Exit For : End If
                    If aborting() Then : Exit For : End If
                    If Not sCMD Is Nothing Then
                        If sCMD.Length > 0 Then
                            netStream.Write(sCMD, 0, sCMD.Length)
                        End If
                    End If
                    Thread.Sleep(iPause)
                Next
            End If
            'Release resources
            netStream.Close()
            clientSocket.Close()
        Catch e As System.Net.Sockets.SocketException
            ' Socket failures are logged. An ArgumentNullException, from a missing host, is
            ' dropped without a log entry.
            Dim ex_TCP As String = e.Message
            LOG.AddMSG("TCP_Send > " & ex_TCP, True)
        Catch e As ArgumentNullException
            Dim ex_TCP As String = e.Message
        Finally
            If Not clientSocket Is Nothing Then clientSocket.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Starts the worker only when it is idle and not cancelling, so at most one command set is
    ''' sent at a time. Otherwise it returns False and the command is not queued.
    ''' </summary>
    Private Function SendNetworkData(ByVal clsEXT As clsExternalTcpCmd) As Boolean
        If Not bgNetSend.IsBusy And Not bgNetSend.CancellationPending Then
            bgNetSend.RunWorkerAsync(clsEXT)
            Return True
        End If
        Return False
    End Function

#End Region

#Region "Tab Buttons Sub's and functions"

    ''' <summary>
    ''' Plays every sign on the background, program and foreground layers, then moves the audio
    ''' preview to program. A sign count of 0 or -1 skips the video loop, but the audio move still
    ''' runs.
    ''' </summary>
    Private Sub All2Program()
        If Not ucPlayCntrl Is Nothing Then
            Dim iClipCount As Integer = -1
            iClipCount = mvp.getSignCount()
            Dim i As Integer = 0
            If iClipCount > -1 Then
                ' Signs are addressed by index 0 to count - 1 through mvp, not through
                ' ucPlayCntrl.
                For i = 0 To iClipCount - 1
                    mvp.playClip(i, mvPlay_Layers.pixelLayer_2)            'BG
                    mvp.playClip(i, mvPlay_Layers.pixelLayer_6)            'program
                    mvp.playClip(i, mvPlay_Layers.pixelLayer_7)          'fg
                Next
            End If
            Uc_Audio1.MovePreviewToProgram()
        End If
    End Sub

    ''' <summary>
    ''' Stops the background and foreground video on every play control, passing False to each, then
    ''' stops the audio.
    ''' </summary>
    Private Sub StopAll()
        If Not ucPlayCntrl Is Nothing Then
            If ucPlayCntrl.Length > 0 Then
                Dim i As Integer = 0
                For i = 0 To ucPlayCntrl.Length - 1
                    ucPlayCntrl(i).StopBGV(False)
                    ucPlayCntrl(i).StopFGV(False)
                Next
            End If
        End If
        If Not ucPlayCntrl Is Nothing Then
            Uc_Audio1.StopAudio()
        End If
    End Sub

#End Region

#Region "Tab Changing Code"

    ''' <summary>
    ''' Checking a tab while something is dragged over it switches to that tab's panel, so the drop
    ''' can land on a panel that was hidden.
    ''' </summary>
    Private Sub rbtnTab_DragOver(sender As Object, e As DragEventArgs) Handles rbtnTab1.DragOver, rbtnTab2.DragOver, rbtnTab3.DragOver, rbtnTab4.DragOver, rbtnTab5.DragOver, rbtnTab6.DragOver, rbtnTab7.DragOver, rbtnTab8.DragOver, rbtnTab9.DragOver, rbtnTab10.DragOver
        If TypeOf sender Is RadioButton Then
            DirectCast(sender, RadioButton).Checked = True 'Will force the colors to set via checkedchanged, causes panel changing
        End If

    End Sub

    ''' <summary>
    ''' CheckedChanged fires for the tab being unchecked as well as the one being checked. Only the
    ''' checked tab, with a Tag set, switches panels.
    ''' </summary>
    Private Sub rbtnTab_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnTab1.CheckedChanged, rbtnTab2.CheckedChanged, rbtnTab3.CheckedChanged, rbtnTab4.CheckedChanged, rbtnTab5.CheckedChanged, rbtnTab6.CheckedChanged, rbtnTab7.CheckedChanged, rbtnTab8.CheckedChanged, rbtnTab9.CheckedChanged, rbtnTab10.CheckedChanged
        If TypeOf sender Is RadioButton Then
            Dim rbtn As RadioButton = DirectCast(sender, RadioButton)
            ' The Tag is converted to an Integer for SetPanelByRbtn, so it must hold the tab's
            ' number, matching the rbtnTabN and PanelN names.
            If rbtn.Checked And rbtn.Tag <> Nothing Then
                SetPanelByRbtn(rbtn.Tag)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Marks tab CallingBtn by turning its text black and every other tab light grey. It then
    ''' resizes the tabs and centres them in gboxTabSelect, and brings PanelN to the front.
    ''' </summary>
    Private Sub SetPanelByRbtn(ByVal CallingBtn As Integer)
        Dim cCalling As New Color
        Dim cSelected As New Color
        cCalling = Color.FromArgb(255, 222, 222, 222)       'non selected
        cSelected = Color.FromArgb(255, 0, 0, 0)            'selected

        'Change all buttons on the groupbox where we can to set font color back to white
        rbtnTab1.ForeColor = cCalling
        rbtnTab2.ForeColor = cCalling
        rbtnTab3.ForeColor = cCalling
        rbtnTab4.ForeColor = cCalling
        rbtnTab5.ForeColor = cCalling
        rbtnTab6.ForeColor = cCalling
        rbtnTab7.ForeColor = cCalling
        rbtnTab8.ForeColor = cCalling
        rbtnTab9.ForeColor = cCalling
        rbtnTab10.ForeColor = cCalling

        'Now we change the font of current panel
        Dim sCBTN As String = "rbtnTab" & CallingBtn.ToString
        ' Finds the tab by building its name, so CallingBtn 3 colours rbtnTab3.
        For Each sControl As Control In gboxTabSelect.Controls
            If sControl.Name.ToLower = sCBTN.ToLower Then
                sControl.ForeColor = cSelected
                sControl.Refresh()
            End If
        Next

        Dim iTEMP_TotalWidth As Integer = 0
        For Each sControl As Control In gboxTabSelect.Controls
            If TypeOf sControl Is RadioButton Then
                ' Each radio button gets 10% of the group box width, rounded to an Integer.
                ' Example: a width of 805 gives 80.5, which rounds to 80.
                sControl.Width = gboxTabSelect.Width * 0.1
            End If
        Next

        For Each sControl As Control In gboxTabSelect.Controls
            If TypeOf sControl Is RadioButton Then
                iTEMP_TotalWidth += sControl.Width
            End If
        Next

        If iTEMP_TotalWidth > 0 Then
            Dim iLeftOffSet As Integer = 0
            If iTEMP_TotalWidth < gboxTabSelect.Width Then
                'Space is to be halved
                If gboxTabSelect.Width - iTEMP_TotalWidth >= 2 Then
                    ' Continuing the example, if the ten tabs are the only radio buttons they
                    ' total 800, so the offset is (805 - 800) / 2 = 2.5, which rounds to 2. A gap
                    ' of 0 or 1 pixel leaves the offset at 0.
                    iLeftOffSet = (gboxTabSelect.Width - iTEMP_TotalWidth) / 2
                End If
            End If

            ' The tabs are placed side by side from the offset, in fixed order 1 to 10, whatever
            ' order they have in the Controls collection.
            rbtnTab1.Left = iLeftOffSet
            rbtnTab2.Left = rbtnTab1.Left + rbtnTab1.Width
            rbtnTab3.Left = rbtnTab2.Left + rbtnTab2.Width
            rbtnTab4.Left = rbtnTab3.Left + rbtnTab3.Width
            rbtnTab5.Left = rbtnTab4.Left + rbtnTab4.Width
            rbtnTab6.Left = rbtnTab5.Left + rbtnTab5.Width
            rbtnTab7.Left = rbtnTab6.Left + rbtnTab6.Width
            rbtnTab8.Left = rbtnTab7.Left + rbtnTab7.Width
            rbtnTab9.Left = rbtnTab8.Left + rbtnTab8.Width
            rbtnTab10.Left = rbtnTab9.Left + rbtnTab9.Width
        End If

        BringPanelFront("Panel" & CallingBtn.ToString)
    End Sub

    ''' <summary>
    ''' Renames the right-clicked tab and saves the button page.
    ''' </summary>
    Private Sub RenameToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RenameToolStripMenuItem.Click
        Dim sInput As String = ""
        ' InputBox returns an empty string on Cancel, which ends the rename.
        sInput = InputBox("Enter New Tab Name", "Rename", "")
        If Not sInput = String.Empty Then
            sInput = CleanString4Paths(sInput)
            If Not sInput = String.Empty Then
                Dim failed As Boolean = False
                Try
                    ' The menu item's owner is the context menu, and SourceControl is the tab that
                    ' was right-clicked. Any failure here sets failed to True and skips the save.
                    Dim contMenu As ContextMenuStrip = CType(DirectCast(sender, ToolStripMenuItem).Owner, ContextMenuStrip)
                    ' Finds the tab by name anywhere inside the form's nested controls. An empty
                    ' result throws on (0) and is handled by the Catch.
                    Dim radbtn As RadioButton = CType(Me.Controls.Find(contMenu.SourceControl.Name, True)(0), RadioButton)
                    radbtn.Text = sInput
                    ' Names longer than 10 characters get the 12-point bold font, and shorter ones
                    ' get the 16-point bold font.
                    If sInput.Length > 10 Then
                        radbtn.Font = glob_Font_12_Bold
                    Else
                        radbtn.Font = glob_Font_16_Bold
                    End If
                Catch ex As Exception
                    failed = True
                End Try
                If Not failed Then
                    ' A page whose ButtonPageName is blank is saved with (True, False), and a
                    ' named page is saved with (False, True).
                    If glob_ButtonPage.ButtonPageName.Trim = String.Empty Then
                        SaveButtonPage(True, False)
                    Else
                        SaveButtonPage(False, True)
                    End If
                End If
            End If
        End If
    End Sub

#End Region

#Region "Form events / Keystrokes"

    ''' <summary>
    ''' Every key release goes to Process_Function_Keys first. With Ctrl held, the key is then
    ''' turned into one character and sent as a hotkey to the buttons.
    ''' </summary>
    Private Sub frmUI_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        Process_Function_Keys(e.KeyValue, e, False)
        If e.Control Then
            e.SuppressKeyPress = True
            Dim sKey As String = String.Empty
            ' Number-pad keys are mapped to digits directly. Other keys go through KeysConverter,
            ' and a conversion error gives an empty string.
            Select Case e.KeyValue
                Case Keys.NumPad0 : sKey = "0"
                Case Keys.NumPad1 : sKey = "1"
                Case Keys.NumPad2 : sKey = "2"
                Case Keys.NumPad3 : sKey = "3"
                Case Keys.NumPad4 : sKey = "4"
                Case Keys.NumPad5 : sKey = "5"
                Case Keys.NumPad6 : sKey = "6"
                Case Keys.NumPad7 : sKey = "7"
                Case Keys.NumPad8 : sKey = "8"
                Case Keys.NumPad9 : sKey = "9"
                Case Else
                    Dim kCon As KeysConverter = New KeysConverter
                    Try
                        sKey = kCon.ConvertToString(e.KeyCode)
                    Catch ex As Exception
                        sKey = String.Empty
                    End Try
            End Select
            sKey = sKey.Trim.ToUpper
            ' Only single-character names are forwarded. For example, Ctrl+A sends "A", but
            ' Ctrl+F5 gives "F5" and is ignored.
            If sKey.Length = 1 Then
                SendHotKeyToButtons(sKey)
            End If
        Else
            'Do nothing, not a valid keystroke to process
        End If
    End Sub

#End Region

End Class
