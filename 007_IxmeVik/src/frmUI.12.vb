' Loads XML-described process launches and network commands from disk, and runs the rest of the
' main form's menu, tab and key handling. A command goes from SendExternalCommand to
' SendNetworkData to the bgNetSend worker, which sends up to four byte payloads over TCP, UDP or
' as HTTP GET URLs. The worker pauses between payloads and checks its cancellation flag and
' aborting() before each one. The file also plays or stops media on every play control, switches
' and recentres ten tab radio buttons over their panels, renames a tab, opens modal settings
' dialogs and forwards Ctrl+key combinations as single-character hot keys.
Imports System.Threading
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text
Imports System.Net
Imports System.Net.Sockets

Partial Public Class frmUI
    Inherits System.Windows.Forms.Form

#Region "Variables"

#End Region

#Region "Controls"
#End Region

#Region "Start External Processes"
    ''' <summary>
    ''' Reads a clsStartProcess from the XML file at sPath and launches its FilePath with its
    ''' Arguments and WindowStyle. A blank path returns silently, while a missing file is logged as
    ''' an error.
    ''' </summary>
    Private Sub StartExternalProcess(ByVal sPath As String)
        ' Logic to start up the External Data if requested

        If sPath.Trim = "" Then Exit Sub

        ' The missing file is logged and no process is started.
        If Not System.IO.File.Exists(sPath) Then
            LOG.AddMSG("StartExternalProcess > Requested PRC File does not exist : " & sPath, True)
            Exit Sub
        End If

        Dim objStartProcess As clsStartProcess = New clsStartProcess
        Dim objStreamReaderEXT1 As StreamReader
        Dim x1 As XmlSerializer = Nothing
        Dim bHasError As Boolean = False

        Try
            ' The serializer is built from the runtime type of the default instance, so the file's
            ' root element must match how clsStartProcess serializes.
            x1 = New XmlSerializer(objStartProcess.GetType)
            objStreamReaderEXT1 = New StreamReader(sPath)
            objStartProcess = CType(x1.Deserialize(objStreamReaderEXT1), clsStartProcess)
            x1 = Nothing
            objStreamReaderEXT1.Close()
            objStreamReaderEXT1.Dispose()
        Catch ex As Exception
            ' If parsing fails, the reader is closed if it was opened, and bHasError stops the
            ' default, unfilled instance from being launched below.
            If Not objStreamReaderEXT1 Is Nothing Then
                objStreamReaderEXT1.Close()
                objStreamReaderEXT1.Dispose()
            End If
            LOG.AddMSG("Error Deserializing External Process: " & ex.Message, True)
            bHasError = True
        End Try

        ' Launches only when deserialization succeeded and produced an object.
        If Not objStartProcess Is Nothing And Not bHasError Then
            ' Create the Process Object
            Dim newProc1 As Process = New Process
            newProc1.StartInfo.FileName = objStartProcess.FilePath
            newProc1.StartInfo.Arguments = objStartProcess.Arguments
            ' Shell execute lets FilePath be any file the shell can open through its association,
            ' not only an executable.
            newProc1.StartInfo.UseShellExecute = True
            newProc1.StartInfo.WindowStyle = objStartProcess.WindowStyle

            ' Start the Process
            newProc1.Start()
        End If

    End Sub

#End Region

#Region "Send External Command"
    ''' <summary>
    ''' Returns True once the command file has been parsed and handed to SendNetworkData. The
    ''' transmission itself runs later on the background worker, so True does not mean the data
    ''' reached the device.
    ''' </summary>
    Private Function SendExternalCommand(ByVal sPath As String) As Boolean
        If sPath.Trim = "" Then Return False

        If System.IO.File.Exists(sPath) Then

            Dim cExtCMD As clsExternalTcpCmd = New clsExternalTcpCmd

            Dim objStreamReaderEXT1 As StreamReader
            Dim x1 As XmlSerializer = Nothing

            Dim sPathforcmd As String = sPath

            If System.IO.File.Exists(sPathforcmd) Then ' does file exist
                Try
                    x1 = New XmlSerializer(cExtCMD.GetType)
                    objStreamReaderEXT1 = New StreamReader(sPathforcmd)
                    cExtCMD = CType(x1.Deserialize(objStreamReaderEXT1), clsExternalTcpCmd)
                    objStreamReaderEXT1.Close()
                    objStreamReaderEXT1.Dispose()
                Catch ex As Exception
                    ' On a parse error the reader is closed and False is returned before anything
                    ' is queued.
                    If objStreamReaderEXT1 IsNot Nothing Then objStreamReaderEXT1.Close()
                    LOG.AddMSG("Error Deserializing External Command: " & ex.Message, True)
                    Return False
                End Try
                If Not cExtCMD Is Nothing Then
                    SendNetworkData(cExtCMD)
                End If
            Else
                Return False
            End If

            objStreamReaderEXT1 = Nothing
            x1 = Nothing
            cExtCMD = Nothing

            Return True
        Else
            Return False
        End If

    End Function


#End Region

#Region "NetworkStuff"

    ''' <summary>
    ''' Runs on a worker thread with the clsExternalTcpCmd passed by SendNetworkData. Non-null
    ''' Cmd1Bytes to Cmd4Bytes are collected in that order and sent by the protocol-specific
    ''' routine. The pause defaults to 50 ms and is replaced only by a positive msPauseBetweenCMDs.
    ''' For example, 0 or -5 gives 50 ms and 200 gives 200 ms.
    ''' </summary>
    Private Sub bgNetSend_DoWork2(sender As Object, e As DoWorkEventArgs) Handles bgNetSend.DoWork
        bgNetSend.WorkerReportsProgress = False
        bgNetSend.WorkerSupportsCancellation = True
        Dim cmd As clsExternalTcpCmd
        cmd = CType(e.Argument, clsExternalTcpCmd)
        If Not cmd Is Nothing Then
            ' Cmd1Bytes gates the whole send: when it is null, Cmd2 to Cmd4 are ignored even if
            ' they are set.
            If Not cmd.Cmd1Bytes Is Nothing Then
                Dim iPause As Integer
                Dim lMsgs As List(Of Byte()) = New List(Of Byte())

                If cmd.Cmd1Bytes IsNot Nothing Then lMsgs.Add(cmd.Cmd1Bytes)
                If cmd.Cmd2Bytes IsNot Nothing Then lMsgs.Add(cmd.Cmd2Bytes)
                If cmd.Cmd3Bytes IsNot Nothing Then lMsgs.Add(cmd.Cmd3Bytes)
                If cmd.Cmd4Bytes IsNot Nothing Then lMsgs.Add(cmd.Cmd4Bytes)

                iPause = 50
                If cmd.msPauseBetweenCMDs > 0 Then iPause = cmd.msPauseBetweenCMDs

                ' Cancellation is checked once more before dispatch. A protocol value other than
                ' the three handled sends nothing.
                If bgNetSend.CancellationPending = True Then Exit Sub
                If cmd.Protocol = clsExternalTcpCmd.ConnectionMethods.TCP Then
                    TCP_Send(cmd.IPAddress, cmd.IPPort, lMsgs, iPause)
                ElseIf cmd.Protocol = clsExternalTcpCmd.ConnectionMethods.UDP Then
                    UDP_Send(cmd.IPAddress, cmd.IPPort, lMsgs, iPause)
                ElseIf cmd.Protocol = clsExternalTcpCmd.ConnectionMethods.HTTP_GET Then
                    ' HTTP_GET ignores IPAddress and IPPort, because each payload carries its own
                    ' full URL.
                    HTTP_Send(lMsgs, iPause)
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Decodes each non-empty payload as ASCII into a URL and issues a GET for it, ignoring each
    ''' request's result. It sleeps iPause after every entry, including empty ones and the last, and
    ''' stops before the next payload on cancellation or abort.
    ''' </summary>
    Private Function HTTP_Send(ByRef lB As List(Of Byte()), Optional iPause As Integer = 50) As Boolean

        Dim sURL As String = ""
        For Each b As Byte() In lB
            sURL = ""
            If bgNetSend.CancellationPending = True Then Exit Function
            If aborting() Then Exit Function
            If b Is Nothing = False AndAlso b.Length > 0 Then
                sURL = System.Text.Encoding.ASCII.GetString(b)
                SendWebRequest(sURL)
            End If
            Threading.Thread.Sleep(iPause)
        Next b
    End Function

    ''' <summary>
    ''' Returns True only for a 200 OK response, whose body is read and discarded. The inner catch
    ''' handles request and response failures; GetResponse throws WebException for error statuses,
    ''' and those are logged here. The outer catch covers failures while creating the request, such
    ''' as a malformed URL or a non-HTTP scheme that fails the DirectCast.
    ''' </summary>
    Private Function SendWebRequest(ByVal sURL As String) As Boolean
        Try

            ' Both settings are process-wide on ServicePointManager, so they apply to every later
            ' request in the application, not only this one. The protocol mask permits TLS 1.0,
            ' 1.1 and 1.2.
            System.Net.ServicePointManager.Expect100Continue = True
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls Or System.Net.SecurityProtocolType.Tls11 Or System.Net.SecurityProtocolType.Tls12

            Dim oHttpRequest As System.Net.HttpWebRequest = DirectCast(WebRequest.Create(sURL), HttpWebRequest)
            Dim responseStream As Stream
            oHttpRequest.Method = "GET"
            Dim bReturnVal As Boolean = False
            Dim myHttpWebResponse As HttpWebResponse = Nothing

            Try

                myHttpWebResponse = DirectCast(oHttpRequest.GetResponse(), HttpWebResponse)
                ' Get the response stream into a reader.
                Dim sData As String = ""
                ' A success status other than 200 that does not throw still returns False with an
                ' empty body.
                If myHttpWebResponse.StatusCode = HttpStatusCode.OK Then
                    bReturnVal = True
                    responseStream = myHttpWebResponse.GetResponseStream()
                    Dim streamReader As StreamReader = New StreamReader(responseStream)
                    sData = streamReader.ReadToEnd()
                    streamReader.Close()
                    streamReader.Dispose()
                    streamReader = Nothing
                    responseStream.Close()
                Else
                    sData = ""
                End If
                responseStream = Nothing

                myHttpWebResponse.Close()
                myHttpWebResponse = Nothing
                oHttpRequest = Nothing
                Return bReturnVal
            Catch ex As Exception
                If myHttpWebResponse IsNot Nothing Then myHttpWebResponse.Close()
                LOG.AddMSG("SendWebRequest > " & ex.Message, True)
                Return False
            End Try
        Catch Except As Exception
            LOG.AddMSG("SendWebRequest > " & Except.Message, True)
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Connect only fixes the default remote endpoint, so Send(b, length) needs no address; UDP
    ''' performs no handshake, so errors there come from resolving the address or bad arguments.
    ''' Each payload goes out as one datagram, and the client is closed on every exit path.
    ''' </summary>
    Private Function UDP_Send(ByVal IP As String, ByVal Port As Integer, ByRef lB As List(Of Byte()), Optional iPause As Integer = 50) As Boolean
        Dim bError As Boolean = False

        Dim tSender As New UdpClient
        ' Cancellation and abort are checked before connecting, closing the client before leaving.
        If bgNetSend.CancellationPending = True Then tSender.Close() : Exit Function
        If aborting() Then tSender.Close() : Exit Function
        Try
            tSender.Connect(IP.Trim(), Port)
        Catch ex As Exception
            Dim sMsg As String = ex.Message
            LOG.AddMSG("UDP_Send > " & sMsg, True)
            bError = True
        End Try
        If Not bError Then
            For Each b As Byte() In lB

                If bgNetSend.CancellationPending = True Then Exit For
                If aborting() Then Exit For

                If b Is Nothing = False AndAlso b.Length > 0 Then
                    tSender.Send(b, b.Length)
                End If

                ' Send this shit to the next Data feed
                Threading.Thread.Sleep(iPause)
            Next
        End If
        tSender.Close()

    End Function

    ''' <summary>
    ''' The TcpClient constructor resolves and connects, and every payload is then written in order
    ''' onto one stream with iPause between writes. Socket errors are logged, an
    ''' ArgumentNullException is caught without logging, and the Finally block closes the client on
    ''' every path. Other exceptions, such as an IOException from Write, propagate to the worker,
    ''' and the BackgroundWorker reports them through its completed event's Error.
    ''' </summary>
    Private Function TCP_Send(ByVal IP As String, ByVal Port As Integer, ByRef lB As List(Of Byte()), Optional iPause As Integer = 50) As Boolean
        Dim cClient As TcpClient = Nothing
        Try
            ' Create a TCP Client Connection to the Remote Device
            cClient = New TcpClient(IP.Trim(), Port)
            Dim nsCl As NetworkStream = cClient.GetStream()
            ' Check to see if the stream is legit to write
            If nsCl.CanWrite Then
                ' Loop through the Byte Array and write it out
                For Each b As Byte() In lB

                    If bgNetSend.CancellationPending = True Then Exit For
                    If aborting() Then Exit For

                    If b Is Nothing = False AndAlso b.Length > 0 Then
                        nsCl.Write(b, 0, b.Length)
                    End If
                    ' Send this shit to the next Data feed
                    Threading.Thread.Sleep(iPause)
                Next b


            End If
            ' Close the Connection
            nsCl.Close()
            cClient.Close()

        Catch ex1 As SocketException
            Dim sMsg As String = ex1.Message
            LOG.AddMSG("TCP_Send > " & sMsg, True)
        Catch ex2 As ArgumentNullException
            Dim sMsg As String = ex2.Message
        Finally
            If cClient IsNot Nothing Then cClient.Close()
        End Try

    End Function


    ''' <summary>
    ''' Starts the worker only when it is idle and not cancelling. A command that arrives while a
    ''' send is still running is dropped, not queued.
    ''' </summary>
    Private Function SendNetworkData(ByVal clsEXT As clsExternalTcpCmd) As Boolean
        If bgNetSend.IsBusy = False And bgNetSend.CancellationPending = False Then
            bgNetSend.RunWorkerAsync(clsEXT)
        End If
    End Function

#End Region

#Region "Play All Cliips to Program"
    ''' <summary>
    ''' For each sign index from 0 to getSignCount minus 1, plays the background clip, bug and
    ''' foreground clip layers in that order, then moves audio preview to program. With a count of 3
    ''' that is indices 0, 1 and 2, so nine playClip calls. A count of 0 or less skips the loop but
    ''' still moves the audio.
    ''' </summary>
    Private Sub All2Program()
        ' Play The Clips in the Program 
        If Me.ucPlayCntrl Is Nothing = True Then Exit Sub
        Dim sigNum As Integer = -1
        Dim iLoop As Integer
        sigNum = mvp.getSignCount()
        iLoop = 0
        If sigNum > -1 Then
            ' Send the First Loop for all Media 1 and 2

            For iLoop = 0 To sigNum - 1 Step +1
                mvp.playClip(iLoop, _3DLayers.BG_ClipLayer)
                mvp.playClip(iLoop, _3DLayers.FG_Bug)
                mvp.playClip(iLoop, _3DLayers.FG_ClipLayer)
            Next
        End If

        Uc_Audio1.MovePreviewToProgram()

    End Sub

#End Region

#Region "Stop All Media"

    ''' <summary>
    ''' Stops background and foreground video on every play control, then stops audio. Audio is
    ''' stopped whenever ucPlayCntrl exists, even as an empty array, but not when it is Nothing.
    ''' </summary>
    Private Sub StopAll()
        If Not Me.ucPlayCntrl Is Nothing AndAlso Me.ucPlayCntrl.Length > 0 Then
            Dim iLoop As Integer = 0
            For iLoop = 0 To (ucPlayCntrl.Length - 1)

                ucPlayCntrl(iLoop).StopBGV(False)
                ucPlayCntrl(iLoop).StopFGV(False)
            Next
        End If
        If Me.ucPlayCntrl Is Nothing = True Then Exit Sub
        Uc_Audio1.StopAudio()

    End Sub

#End Region

#Region "Radio Buttons Selecting Tabs"

    ''' <summary>
    ''' Hovering a drag over a tab checks it, which runs CheckedChanged and brings that tab's panel
    ''' to the front while the drag continues.
    ''' </summary>
    Private Sub rbtnTab_DragOver(sender As System.Object, e As System.Windows.Forms.DragEventArgs) Handles rbtnTab1.DragOver, rbtnTab2.DragOver, rbtnTab3.DragOver, rbtnTab4.DragOver, rbtnTab5.DragOver, rbtnTab6.DragOver, rbtnTab7.DragOver, rbtnTab8.DragOver, rbtnTab9.DragOver, rbtnTab10.DragOver
        If TypeOf sender Is RadioButton Then
            Dim rbtn As RadioButton = CType(sender, RadioButton)
            rbtn.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' CheckedChanged fires both for the button losing the check and for the one gaining it, so
    ''' only the newly checked button acts. A tab with no Tag is ignored, and the Tag must convert
    ''' to an Integer.
    ''' </summary>
    Private Sub rbtnTab_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnTab1.CheckedChanged, rbtnTab2.CheckedChanged, rbtnTab3.CheckedChanged, rbtnTab4.CheckedChanged, rbtnTab5.CheckedChanged, rbtnTab6.CheckedChanged, rbtnTab7.CheckedChanged, rbtnTab8.CheckedChanged, rbtnTab9.CheckedChanged, rbtnTab10.CheckedChanged
        If TypeOf sender Is RadioButton Then
            Dim rb As RadioButton = CType(sender, RadioButton)
            If rb.Checked And (rb.Tag <> Nothing) Then
                SetPanelByRbtn(CInt(rb.Tag))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resets all ten tabs to light grey, makes the chosen tab black and brings the matching PanelN
    ''' to the front. It then sizes every RadioButton in the group box to 10% of the box width,
    ''' rounded by CInt, and lays the ten tabs out left to right, centred.
    ''' </summary>
    Private Sub SetPanelByRbtn(ByVal CallingBtn As Integer)
        Dim c As Control
        Dim c1 As Drawing.Color = New Color
        c1 = Color.FromArgb(255, 222, 222, 222)
        Dim c2 As Drawing.Color = New Color
        c2 = Color.FromArgb(255, 0, 0, 0)
        rbtnTab1.ForeColor = c1
        rbtnTab2.ForeColor = c1
        rbtnTab3.ForeColor = c1
        rbtnTab4.ForeColor = c1
        rbtnTab5.ForeColor = c1
        rbtnTab6.ForeColor = c1
        rbtnTab7.ForeColor = c1
        rbtnTab8.ForeColor = c1
        rbtnTab9.ForeColor = c1
        rbtnTab10.ForeColor = c1
        ' A number outside 1 to 10 matches no case, so colours are reset and positions recomputed,
        ' but no panel moves and no width changes.
        Select Case CallingBtn
            Case 1
                rbtnTab1.ForeColor = c2
                Panel1.BringToFront()
                For Each c In gboxTabSelect.Controls
                    If TypeOf c Is RadioButton Then
                        If c.Tag = 1 Then
                            c.Width = CInt(gboxTabSelect.Width * 0.1)
                        Else
                            c.Width = CInt(gboxTabSelect.Width * 0.1)
                        End If

                    End If
                Next
            Case 2
                rbtnTab2.ForeColor = c2
                Panel2.BringToFront()
                For Each c In gboxTabSelect.Controls
                    If TypeOf c Is RadioButton Then
                        If c.Tag = 2 Then
                            c.Width = CInt(gboxTabSelect.Width * 0.1)
                        Else
                            c.Width = CInt(gboxTabSelect.Width * 0.1)
                        End If

                    End If
                Next
            Case 3
                rbtnTab3.ForeColor = c2
                Panel3.BringToFront()
                For Each c In gboxTabSelect.Controls
                    If TypeOf c Is RadioButton Then
                        If c.Tag = 3 Then
                            c.Width = CInt(gboxTabSelect.Width * 0.1)
                        Else
                            c.Width = CInt(gboxTabSelect.Width * 0.1)
                        End If

                    End If
                Next
            Case 4
                rbtnTab4.ForeColor = c2
                Panel4.BringToFront()
                For Each c In gboxTabSelect.Controls
                    If TypeOf c Is RadioButton Then
                        If c.Tag = 4 Then
                            c.Width = CInt(gboxTabSelect.Width * 0.1)
                        Else
                            c.Width = CInt(gboxTabSelect.Width * 0.1)
                        End If

                    End If
                Next
            Case 5
                rbtnTab5.ForeColor = c2
                Panel5.BringToFront()
                For Each c In gboxTabSelect.Controls
                    If TypeOf c Is RadioButton Then
                        If c.Tag = 5 Then
                            c.Width = CInt(gboxTabSelect.Width * 0.1)
                        Else
                            c.Width = CInt(gboxTabSelect.Width * 0.1)
                        End If

                    End If
                Next
            Case 6
                rbtnTab6.ForeColor = c2
                Panel6.BringToFront()
                For Each c In gboxTabSelect.Controls
                    If TypeOf c Is RadioButton Then
                        If c.Tag = 6 Then
                            c.Width = CInt(gboxTabSelect.Width * 0.1)
                        Else
                            c.Width = CInt(gboxTabSelect.Width * 0.1)
                        End If

                    End If
                Next
            Case 7
                rbtnTab7.ForeColor = c2
                Panel7.BringToFront()
                For Each c In gboxTabSelect.Controls
                    If TypeOf c Is RadioButton Then
                        If c.Tag = 7 Then
                            c.Width = CInt(gboxTabSelect.Width * 0.1)
                        Else
                            c.Width = CInt(gboxTabSelect.Width * 0.1)
                        End If

                    End If
                Next
            Case 8
                rbtnTab8.ForeColor = c2
                Panel8.BringToFront()
                For Each c In gboxTabSelect.Controls
                    If TypeOf c Is RadioButton Then
                        If c.Tag = 8 Then
                            c.Width = CInt(gboxTabSelect.Width * 0.1)
                        Else
                            c.Width = CInt(gboxTabSelect.Width * 0.1)
                        End If

                    End If
                Next
            Case 9
                rbtnTab9.ForeColor = c2
                Panel9.BringToFront()
                For Each c In gboxTabSelect.Controls
                    If TypeOf c Is RadioButton Then
                        If c.Tag = 9 Then
                            c.Width = CInt(gboxTabSelect.Width * 0.1)
                        Else
                            c.Width = CInt(gboxTabSelect.Width * 0.1)
                        End If

                    End If
                Next
            Case 10
                rbtnTab10.ForeColor = c2
                Panel10.BringToFront()
                For Each c In gboxTabSelect.Controls
                    If TypeOf c Is RadioButton Then
                        If c.Tag = 10 Then
                            c.Width = CInt(gboxTabSelect.Width * 0.1)
                        Else
                            c.Width = CInt(gboxTabSelect.Width * 0.1)
                        End If

                    End If
                Next

        End Select
        ' Calc the Actual width of the Cntrls
        Dim iTotalWidth As Integer = 0
        ' The total sums every RadioButton in the group box, not only the ten tabs.
        For Each c In gboxTabSelect.Controls
            If TypeOf c Is RadioButton Then
                iTotalWidth += c.Width
            End If
        Next
        If iTotalWidth > 0 Then
            Dim iWaste As Integer = 0
            Dim iCutWidth As Integer = 0
            If iTotalWidth < gboxTabSelect.Width Then
                iWaste = gboxTabSelect.Width - iTotalWidth
                ' Half the leftover width becomes the left margin. For a box 1003 wide, each tab
                ' is CInt(100.3) = 100, the total is 1000 and the waste is 3, so the margin is
                ' CInt(1.5) = 2 under banker's rounding. At 995 wide each tab is CInt(99.5) = 100,
                ' the total of 1000 exceeds the box and the margin stays 0. A waste of 1 also
                ' leaves the margin at 0.
                If iWaste >= 2 Then iCutWidth = CInt((gboxTabSelect.Width - iTotalWidth) / 2)
            End If
            ' Positions chain in tab order 1 to 10, whatever order the Controls collection holds
            ' them in.
            Me.rbtnTab1.Left = iCutWidth
            Me.rbtnTab2.Left = rbtnTab1.Left + rbtnTab1.Width
            Me.rbtnTab3.Left = rbtnTab2.Left + rbtnTab2.Width
            Me.rbtnTab4.Left = rbtnTab3.Left + rbtnTab3.Width
            Me.rbtnTab5.Left = rbtnTab4.Left + rbtnTab4.Width
            Me.rbtnTab6.Left = rbtnTab5.Left + rbtnTab5.Width
            Me.rbtnTab7.Left = rbtnTab6.Left + rbtnTab6.Width
            Me.rbtnTab8.Left = rbtnTab7.Left + rbtnTab7.Width
            Me.rbtnTab9.Left = rbtnTab8.Left + rbtnTab8.Width
            Me.rbtnTab10.Left = rbtnTab9.Left + rbtnTab9.Width
        End If
        ' Forces an immediate repaint of the recoloured and moved tabs.
        Me.Update()
    End Sub


#End Region

#Region "Rename Source"

    ''' <summary>
    ''' Renames the tab that opened the context menu. Blank input, which is also what Cancel
    ''' returns, does nothing. The text is passed through CleanString4Paths, and the button is found
    ''' by name anywhere in the form's control tree, taking the first match.
    ''' </summary>
    Private Sub RenameToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles RenameToolStripMenuItem.Click
        Dim sInput As String = ""

        sInput = InputBox("Enter New Button Name", "Rename", "")
        If sInput <> "" Then
            sInput = CleanString4Paths(sInput)
            Dim ctlRbtn As RadioButton
            Dim cSender As ToolStripMenuItem
            Dim cstrpMenu As ContextMenuStrip
            Dim ftb As Font
            cSender = CType(sender, ToolStripMenuItem)
            cstrpMenu = CType(cSender.Owner, ContextMenuStrip)
            ctlRbtn = CType(Me.Controls.Find(cstrpMenu.SourceControl.Name, True)(0), RadioButton)
            ctlRbtn.Text = sInput
            ' The length is measured after cleaning. "Highlights" has 10 characters and gets the
            ' 16 pt bold font, while "Highlights2" has 11 and gets 12 pt bold.
            If sInput.Length > 10 Then
                ftb = glob_Font_12_Bold
            Else
                ftb = glob_Font_16_Bold
            End If
            ctlRbtn.Font = ftb

        End If
    End Sub

#End Region

#Region "System Settings"

    Private Sub ExternalDataToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ExternalDataToolStripMenuItem.Click
        ' Show the External Data Settings
        If Me Is Nothing = True Or Me.IsDisposed = True Then Exit Sub
        ' The dialog is modal and owned by this form, and Using disposes it when the block ends.
        Using cfrmEXT As New frmExternalDataSettings

            cfrmEXT.ShowDialog(Me)
            cfrmEXT.Close()
            cfrmEXT.Dispose()
        End Using
    End Sub

    Private Sub SystemSettingsToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles SystemSettingsToolStripMenuItem.Click
        ' Show the Setttings for the Program
        If Me Is Nothing = True Or Me.IsDisposed = True Then Exit Sub
        ' While admin features are locked, the menu item does nothing.
        If Not glob_AdminFeaturesLocked Then
            Using cfrmSYS As New frmSysSettings
                cfrmSYS.ShowDialog(Me)
                cfrmSYS.Close()
                ' bRestartNeeded is checked after the dialog returns, and when it is set the main
                ' form closes.
                If Me.bRestartNeeded = True Then
                    Me.Close()
                    Exit Sub
                End If
            End Using
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Builds a multi-line message with the version and the upper-cased support expiry texts. The
    ''' temporary licence warning is added only when SoftwareTempLicense is non-empty.
    ''' </summary>
    Private Sub AboutToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        Dim sMsg As String = ""
        sMsg &= "Launchpad by ObraVia Version: " & Application.ProductVersion & vbCrLf
        sMsg &= "Hardware Support Expires: " & glob_ProgramSettings.HardwareWarrantyDate.ToUpper & vbCrLf
        sMsg &= "Software Support Expires: " & glob_ProgramSettings.SoftwareWarrantyDate.ToUpper & vbCrLf
        If glob_ProgramSettings.SoftwareTempLicense <> "" Then
            sMsg &= "<<<<<<<< TEMPORARY LICENSE WARNING >>>>>>>>" & vbCrLf
            sMsg &= "LICENSE WILL EXPIRE " & glob_ProgramSettings.SoftwareTempLicense & vbCrLf
        End If

        MsgBox(sMsg, MsgBoxStyle.Information, "About...")
    End Sub

    ''' <summary>
    ''' Every released key goes to Process_Function_Keys first. With Ctrl held, the key is turned
    ''' into text, and only results one character long reach SendHotKeyToButtons, so names such as
    ''' "F5" or "Space" are dropped.
    ''' </summary>
    Private Sub frmUI_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Process_Function_Keys(e.KeyValue, e)
        ' check Ctrl key  is pressed while other key
        If e.Control Then
            Dim skey As String = ""
            Select Case e.KeyValue
                ' Numpad keys are mapped to digits explicitly because their converter names are
                ' longer than one character and would fail the length check.
                Case Keys.NumPad0
                    skey = "0"
                Case Keys.NumPad1
                    skey = "1"
                Case Keys.NumPad2
                    skey = "2"
                Case Keys.NumPad3
                    skey = "3"
                Case Keys.NumPad4
                    skey = "4"
                Case Keys.NumPad5
                    skey = "5"
                Case Keys.NumPad6
                    skey = "6"
                Case Keys.NumPad7
                    skey = "7"
                Case Keys.NumPad8
                    skey = "8"
                Case Keys.NumPad9
                    skey = "9"
                Case Else
                    Dim cKY As KeysConverter = New KeysConverter
                    skey = cKY.ConvertToString(e.KeyCode)
            End Select
            ' Trimming and upper-casing make the letter case consistent before the length check
            ' and dispatch.
            skey = skey.Trim.ToUpper

            If skey.Length = 1 Then SendHotKeyToButtons(skey)

        End If
    End Sub

End Class
