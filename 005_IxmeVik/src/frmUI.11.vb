' Handles the main form's tab selector, drag-over scrolling of media panels, keyboard hotkeys and
' remote play requests. Tab radio buttons pass their numeric Tag to SetPanelByRbtn, which
' recolours and re-centres the ten tabs and brings the matching panel forward. Each key release
' goes first through Process_Function_Keys for F1–F12 and Escape; Ctrl-modified characters are
' then matched against the current button page's hotkeys. Remote requests from two external TCP
' controls turn a display name or number into a play control, re-entering through BeginInvoke when
' raised off the UI thread. TCPClientList_Create must fill the shared client list before
' TCPClientList_Connect or TCPClientList_Disconnect walk it.
Option Explicit On
Partial Public Class frmUI
    Inherits System.Windows.Forms.Form

#Region "TRANSITION UC SELECTOR PAGE"

    ''' <summary>
    ''' Drag-over handler for media buttons. Only the button's immediate Parent is tested, so a
    ''' button nested deeper than directly inside a Panel never scrolls anything. DragOver keeps
    ''' firing while the drag hovers, so the panel moves one step per event.
    ''' </summary>
    Private Sub ucMediaBtn_DragOver_ScrollHandler(ByVal sender As Object, ByVal e As DragEventArgs)
        'YOU ONLY SEE THIS SUB WHEN DRAGGING CONTENT ONTO A MEDIA PANEL
        Dim ucMedBtn As Control
        Dim pnlMediaContainer As Panel
        Dim ucMedBtnParentpnlClientPoint As Point
        ' TryCast gives Nothing instead of throwing when the sender is not a Control, so a wrongly
        ' wired event does nothing.
        ucMedBtn = TryCast(sender, Control)
        If ucMedBtn IsNot Nothing Then
            ' DragEventArgs X and Y are screen coordinates, which is why the point is converted
            ' into this parent panel's client space before AutoScrollPanel tests it against the
            ' panel edges.
            pnlMediaContainer = TryCast(ucMedBtn.Parent, Panel)
            If pnlMediaContainer IsNot Nothing Then
                'YOU NEED THE POINT FOR THE CONTROL OVER THE PANEL
                'IN THIS PANELs CoordinateSpace
                ucMedBtnParentpnlClientPoint = pnlMediaContainer.PointToClient(New Point(e.X, e.Y))
                'SEND THE MEDIA CONTAINER, AND WE WILL COLLECT
                '1) IF THE POINT OVER THE PANEL IS UP OR DOWN
                '2) IF WE NEED TO SCROLL OR NOT
                AutoScrollPanel(pnlMediaContainer, ucMedBtnParentpnlClientPoint)
            End If 'If pnlMediaContainer IsNot Nothing Then
        End If 'If ucMedBtn IsNot Nothing Then
    End Sub 'ucMediaBtn_DragOver_ScrollHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)

    ''' <summary>
    ''' Treats the top 50 and bottom 50 pixels of the client area as hot zones. In the top zone
    ''' VerticalScroll.Value moves toward Minimum; in the bottom zone it moves toward the last value
    ''' that still shows a full page. Points above or below the client area, or a null panel, change
    ''' nothing.
    ''' </summary>
    Private Sub AutoScrollPanel(ByVal panel As Panel, ByVal clientPoint As Point)
        If panel IsNot Nothing Then
            ' Step size is SmallChange plus 20, so with a SmallChange of 10 each drag-over event
            ' moves 30 pixels.
            Dim vScrollControlSmallChange As Integer = panel.VerticalScroll.SmallChange + 20
            ' Example: Y = 10 is in the top zone. Y = -5 is outside the panel and is ignored,
            ' because it is neither in the top zone nor in the bottom zone.
            If clientPoint.Y < 50 AndAlso clientPoint.Y >= 0 Then
                'SCROLL DOWN
                If panel.VerticalScroll.Value - vScrollControlSmallChange >= panel.VerticalScroll.Minimum Then
                    ' A full step that would pass Minimum falls to the ElseIf, which clamps
                    ' instead. For example, Value 20 with step 30 gives -10, so Value is set to
                    ' Minimum 0. PerformLayout after each change forces a layout pass at the new
                    ' offset.
                    panel.VerticalScroll.Value = panel.VerticalScroll.Value - vScrollControlSmallChange
                    panel.PerformLayout()
                ElseIf panel.VerticalScroll.Value > panel.VerticalScroll.Minimum Then
                    panel.VerticalScroll.Value = panel.VerticalScroll.Minimum
                    panel.PerformLayout()
                End If

            ElseIf clientPoint.Y > panel.ClientSize.Height - 50 Then
                If clientPoint.Y <= panel.ClientSize.Height Then
                    ' The upper limit is Maximum minus client height plus one. For example,
                    ' Maximum 999 and height 400 give 600, so Value 590 plus step 30 (620) is
                    ' clamped to 600 by the ElseIf.
                    If panel.VerticalScroll.Value + vScrollControlSmallChange <= panel.VerticalScroll.Maximum - panel.ClientSize.Height + 1 Then
                        panel.VerticalScroll.Value = panel.VerticalScroll.Value + vScrollControlSmallChange
                        panel.PerformLayout()

                    ElseIf panel.VerticalScroll.Value < panel.VerticalScroll.Maximum - panel.ClientSize.Height + 1 Then
                        panel.VerticalScroll.Value = panel.VerticalScroll.Maximum - panel.ClientSize.Height + 1
                        panel.PerformLayout()

                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' One handler serves all ten tab buttons. CheckedChanged fires both for the button being
    ''' cleared and for the one being set, so only the newly checked button does any work.
    ''' </summary>
    Private Sub rbtnTab_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnTab1.CheckedChanged,
                                                                                 rbtnTab2.CheckedChanged,
                                                                                 rbtnTab3.CheckedChanged,
                                                                                 rbtnTab4.CheckedChanged,
                                                                                 rbtnTab5.CheckedChanged,
                                                                                 rbtnTab6.CheckedChanged,
                                                                                 rbtnTab7.CheckedChanged,
                                                                                 rbtnTab8.CheckedChanged,
                                                                                 rbtnTab9.CheckedChanged,
                                                                                 rbtnTab10.CheckedChanged
        'IF A RADIO BUTTON IS CHECKED THEN PASS IN THE TAG VALUE
        'THIS CAN BE USED TO SET A CONTROLS TAG PROPERTY 
        'TO MATCH THE PANEL VALUE YOU WOULD LIKE TO BRING TO THE FRONT
        If TypeOf sender Is RadioButton Then
            Dim btn As RadioButton = CType(sender, RadioButton)
            ' The Tag must be set and must parse to a non-negative integer, otherwise the click
            ' switches nothing. SetPanelByRbtn builds both a button name and a panel name from
            ' that number, so rbtnTabN is expected to carry Tag N.
            If (btn.Checked = True) And (btn.Tag <> Nothing) Then
                Dim PanelIndex As Integer = -1
                If Integer.TryParse(btn.Tag.ToString, PanelIndex) Then
                    If PanelIndex > -1 Then
                        SetPanelByRbtn(PanelIndex)

                    End If 'If PanelIndex > -1 Then
                End If 'If Integer.TryParse(btn.Tag.ToString, PanelIndex) Then
            End If 'If (btn.Checked = True) And (btn.Tag <> Nothing) Then
        End If 'If TypeOf sender is RadioButton Then
    End Sub


    ''' <summary>
    ''' Highlights the chosen tab, recomputes widths so the strip sits centred in gboxTabSelect,
    ''' then brings "Panel" plus the number to the front. Sizes are recalculated on every selection,
    ''' so a resized group box is picked up at the next tab change.
    ''' </summary>
    Private Sub SetPanelByRbtn(ByVal CallingBtn As Integer)
        Dim playcolor, nonplaycolor As New Color
        playcolor = Color.FromArgb(255, 222, 222, 222)
        nonplaycolor = Color.FromArgb(255, 0, 0, 0)

        ' All ten tabs are first reset to light grey, so only the selected one ends up black.
        rbtnTab1.ForeColor = playcolor
        rbtnTab2.ForeColor = playcolor
        rbtnTab3.ForeColor = playcolor
        rbtnTab4.ForeColor = playcolor
        rbtnTab5.ForeColor = playcolor
        rbtnTab6.ForeColor = playcolor
        rbtnTab7.ForeColor = playcolor
        rbtnTab8.ForeColor = playcolor
        rbtnTab9.ForeColor = playcolor
        rbtnTab10.ForeColor = playcolor
        ' For example, CallingBtn 3 gives "rbtnTab3", matched case-insensitively. A number with no
        ' matching control leaves every tab grey but still tries to bring its panel forward.
        Dim CallingRbtn As String = "rbtnTab" + CallingBtn.ToString
        For Each ctrl As Control In gboxTabSelect.Controls
            If ctrl.Name.ToLower = CallingRbtn.ToLower Then
                ctrl.ForeColor = nonplaycolor
                ctrl.Refresh()
            End If
        Next 'For Each ctrl As Control In gboxTabSelect.Controls

        'FIRST SET THE WIDTH OF EACH BUTTON SO WE CAN CENTER THEM ACCORDING TO WIDTH
        For Each ctrl As Control In gboxTabSelect.Controls
            If TypeOf ctrl Is RadioButton Then
                ' Each radio button gets a tenth of the group box width. Assigning the Double to
                ' Integer rounds it: width 805 gives 80.5, which VB rounds to even, 80.
                ctrl.Width = gboxTabSelect.Width * 0.1
            End If 'If TypeOf ctrl is rradiobutton
        Next 'For Each ctrl As Control In gboxTabSelect.Controls

        'GET THE TOTAL OF ALL THE RADIO BUTTONS WIDTHS
        Dim TotalWidth As Integer = 0
        ' The sum covers every RadioButton inside the group box, not only rbtnTab1 to rbtnTab10,
        ' so any extra radio button there changes the centring.
        For Each ctrl As Control In gboxTabSelect.Controls
            If TypeOf ctrl Is RadioButton Then
                TotalWidth = TotalWidth + ctrl.Width
            End If 'If TypeOf ctrl is rradiobutton
        Next 'For Each ctrl As Control In gboxTabSelect.Controls

        ' Example: box width 805 and ten buttons of 80 give a total of 800 and a gap of 5. Then
        ' 5/2 = 2.5 rounds to an offset of 2. A gap under 2 pixels, or a strip at least as wide as
        ' the box, keeps the offset at 0 and starts the strip flush left.
        If TotalWidth > 0 Then

            Dim TabSelectOffSET As Integer = 0
            If (TotalWidth < gboxTabSelect.Width) Then
                If gboxTabSelect.Width - TotalWidth >= 2 Then
                    TabSelectOffSET = (gboxTabSelect.Width - TotalWidth) / 2
                End If 'If gboxTabSelect.Width - TotalWidth >= 2 Then
            End If

            ' Buttons are chained left to right in fixed order from the offset, each one starting
            ' where the previous one ends.
            rbtnTab1.Left = TabSelectOffSET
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
        ' The panel name uses the same number as the tab, so 3 brings "Panel3" forward.
        BringPanelFront("Panel" + CallingBtn.ToString)
    End Sub


    ''' <summary>
    ''' Rename handler for the tab context menu. The menu's SourceControl identifies which tab was
    ''' right-clicked. Cancelling the InputBox returns an empty string, which ends the handler here.
    ''' </summary>
    Private Sub RenameToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles _
                                                                        RenameToolStripMenuItem.Click
        Dim NewName As String = ""
        NewName = InputBox("Enter New Tab Name", "Rename")
        If NewName <> String.Empty Then
            ' Both cleaning helpers may strip the whole input, so emptiness is checked again after
            ' them.
            NewName = CleanString4Paths(NewName)
            NewName = CleanStrings4ReservedNames(NewName)
            If NewName <> String.Empty Then
                Dim failed As Boolean = False
                Try
                    ' Any failure here drops into the Catch and skips saving: an owner that is not
                    ' a ContextMenuStrip, no source control, no control of that name, or a match
                    ' that is not a RadioButton. Find searches nested controls, and the first
                    ' match is used.
                    Dim CurrentConMenuStrip As ContextMenuStrip = CType(CType(sender, ToolStripMenuItem).Owner, ContextMenuStrip)
                    Dim radbtn As RadioButton = CType(Me.Controls.Find(CurrentConMenuStrip.SourceControl.Name, True)(0), RadioButton)
                    radbtn.Text = NewName
                    ' Names longer than 10 characters get the 12-point bold font; 10 characters or
                    ' fewer get 16-point bold.
                    If NewName.Length > 10 Then
                        radbtn.Font = glob_Font_12_Bold
                    Else
                        radbtn.Font = glob_Font_16_Bold
                    End If
                Catch ex As Exception
                    failed = True
                End Try
                ' The new name is saved immediately. Which SaveButtonPage flag pair is passed
                ' depends on whether the current button page's name is blank.
                If failed = False Then
                    If glob_ButtonPage.ButtonPageName.Trim = String.Empty Then
                        SaveButtonPage(True, False)
                    Else
                        SaveButtonPage(False, True)
                    End If

                End If


            End If
        End If

    End Sub


    ''' <summary>
    ''' Function keys are processed first on every key release. With Ctrl held, numpad 0 to 9 (key
    ''' values 96 to 105) and the top-row digits (48 to 57) become "0" to "9". Any other key goes
    ''' through KeysConverter, and only single-character results reach the buttons, so names such
    ''' as "F5" or "Space" are ignored.
    ''' </summary>
    Private Sub frmUI_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        ' Function keys and Escape are handled on every release before the Ctrl check below.
        ' Process_Function_Keys applies the Ctrl requirement itself.
        Process_Function_Keys(e.KeyValue, e, False)

        'FOR NUMBERED BUTTON TRIGGERS
        If e.Control = True Then
            e.SuppressKeyPress = True
            Dim sHKeyChar As String = String.Empty
            Select Case e.KeyCode
                Case 96
                    sHKeyChar = "0"
                Case 97
                    sHKeyChar = "1"
                Case 98
                    sHKeyChar = "2"
                Case 99
                    sHKeyChar = "3"
                Case 100
                    sHKeyChar = "4"
                Case 101
                    sHKeyChar = "5"
                Case 102
                    sHKeyChar = "6"
                Case 103
                    sHKeyChar = "7"
                Case 104
                    sHKeyChar = "8"
                Case 105
                    sHKeyChar = "9"
                ' Top-row digit key codes equal the character codes of "0" to "9", so ChrW
                ' converts them directly; for example, 53 becomes "5".
                Case 48 To 57
                    sHKeyChar = ChrW(e.KeyCode)
                Case Else
                    ' KeysConverter returns the key's name, for example "A" for a letter key. A
                    ' conversion that throws leaves an empty string, which the length check drops.
                    Dim kCONV As New KeysConverter
                    Try
                        sHKeyChar = kCONV.ConvertToString(e.KeyCode)
                    Catch ex As Exception
                        sHKeyChar = String.Empty
                    End Try
            End Select 'Select Case e.KeyCode

            'JUST PASS THE FIRST CHARACTER ALONG
            sHKeyChar = sHKeyChar.Trim.ToUpper
            ' Trim and ToUpper run before the length test, so a lower-case result is sent as the
            ' same upper-case character the buttons are compared with.
            If sHKeyChar.Length = 1 Then
                SendHotKeyToButtons(sHKeyChar)
            End If 'If sHKeyChar.length = 1 then
        End If 'IF E.CONTROL = TRUE THEN

    End Sub 'Private Sub frmUI_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp

    ''' <summary>
    ''' When ByPassCntrl is True, the Ctrl setting is ignored and the key always counts. F1 to F5
    ''' act on every unlocked play control below mvp.getSignCount. F6 stops the audio control, F9 to
    ''' F12 switch the switcher to inputs 1 to 4 with the last chosen transition, and Escape calls
    ''' StopAll.
    ''' </summary>
    Public Sub Process_Function_Keys(ByVal KeyVal As Integer, ByVal e As KeyEventArgs, Optional ByVal ByPassCntrl As Boolean = False)
        'ENSURE WE CAN BYPASS THE USE OF CONTROL KEY FOR HOTKEYS
        Dim OKtoProcess As Boolean = False
        If ByPassCntrl = False Then
            'DETERMINE IF CONTTROL IS REQUIRED FOR FIRING EVENTS
            If glob_ProgramSettings.HotkeysRequireCNTRL = True And e.Control = True Then
                OKtoProcess = True
            ElseIf glob_ProgramSettings.HotkeysRequireCNTRL = True And e.Control = False Then
                OKtoProcess = False
            ElseIf glob_ProgramSettings.HotkeysRequireCNTRL = False Then
                OKtoProcess = True
            End If 'if progset.hotkeysrequirectrl = true and e.control = true
        Else
            OKtoProcess = True
        End If 'if bypasscntrl = false

        ' The transition defaults to "Cut" and is replaced by the selected transition from
        ' settings when that is present.
        Dim LastTransition As String = "Cut"
        If glob_ProgramSettings IsNot Nothing Then
            If glob_ProgramSettings.Switcher_SelectedTransition IsNot Nothing Then
                LastTransition = glob_ProgramSettings.Switcher_SelectedTransition
            End If
        End If


        '############################# PROCESS HOTKEY AS NEEDED #############################
        If OKtoProcess = True Then
            ' SuppressKeyPress is set for every key that passes the check, not only the function
            ' keys listed below.
            e.SuppressKeyPress = True
            Dim sKey As String = e.KeyCode.ToString
            LOG.AddMSG("Process FX Key " + sKey, False)
            'Clip LIVE
            Select Case e.KeyCode

                Case Keys.F1

                    ' A sign count of -1 skips the loop, and 0 runs no iterations because the loop
                    ' becomes 0 To -1. ucPlayCntrl is indexed up to count minus one, so it must
                    ' hold at least that many entries.
                    Dim ActiveSignCount As Integer = -1
                    ActiveSignCount = mvp.getSignCount
                    If ActiveSignCount > -1 Then
                        For zX As Integer = 0 To ActiveSignCount - 1
                            ' Locked play controls are skipped, so F1 to F5 leave them as they
                            ' are.
                            If Not ucPlayCntrl(zX).Locked Then
                                ucPlayCntrl(zX).ToggleLiveOnOff(True, False)
                            End If
                        Next
                    End If
                Case Keys.F2
                    'Clip BGV
                    Dim ActiveSignCount As Integer = -1
                    ActiveSignCount = mvp.getSignCount
                    If ActiveSignCount > -1 Then
                        For zX As Integer = 0 To ActiveSignCount - 1
                            If Not ucPlayCntrl(zX).Locked Then
                                ucPlayCntrl(zX).StopBGV(False)
                            End If
                        Next
                    End If
                Case Keys.F3
                    Dim ActiveSignCount As Integer = -1
                    ActiveSignCount = mvp.getSignCount
                    If ActiveSignCount > -1 Then
                        For zX As Integer = 0 To ActiveSignCount - 1
                            If Not ucPlayCntrl(zX).Locked Then
                                ucPlayCntrl(zX).Hide_BGBug(False)
                            End If
                        Next
                    End If
                Case Keys.F4
                    Dim ActiveSignCount As Integer = -1
                    ActiveSignCount = mvp.getSignCount
                    If ActiveSignCount > -1 Then
                        For zX As Integer = 0 To ActiveSignCount - 1
                            If Not ucPlayCntrl(zX).Locked Then
                                ucPlayCntrl(zX).Hide_FGBug(False)
                            End If
                        Next
                    End If
                Case Keys.F5
                    Dim ActiveSignCount As Integer = -1
                    ActiveSignCount = mvp.getSignCount
                    If ActiveSignCount > -1 Then
                        For zX As Integer = 0 To ActiveSignCount - 1
                            If Not ucPlayCntrl(zX).Locked Then
                                ucPlayCntrl(zX).StopFGV(False)
                            End If
                        Next
                    End If
                Case Keys.F6
                    ' F6 does not depend on the sign count; it acts only on the single audio
                    ' control.
                    Uc_Audio1.StopAudio()
                Case Keys.F9
                    ' F9 to F12 need a sign count of at least 0 and loaded settings. They differ
                    ' only in the input string passed, from "1" for F9 up to "4" for F12.
                    If mvp.getSignCount > -1 And glob_ProgramSettings IsNot Nothing Then
                        setSwitcherInput("1", LastTransition)
                    End If
                Case Keys.F10
                    If mvp.getSignCount > -1 And glob_ProgramSettings IsNot Nothing Then
                        setSwitcherInput("2", LastTransition)
                    End If
                Case Keys.F11
                    If mvp.getSignCount > -1 And glob_ProgramSettings IsNot Nothing Then
                        setSwitcherInput("3", LastTransition)
                    End If
                Case Keys.F12
                    If mvp.getSignCount > -1 And glob_ProgramSettings IsNot Nothing Then
                        setSwitcherInput("4", LastTransition)
                    End If
            End Select 'Select Case e.KeyCode

        End If


        ' Escape is checked outside OKtoProcess, so StopAll runs even when the Ctrl requirement is
        ' not met.
        If e.KeyValue = Keys.Escape Then
            StopAll()

        End If
    End Sub

    ''' <summary>
    ''' Compares the key with each media button's HotKeyChar after trimming and upper-casing both
    ''' sides; blank values and "NONE" never match. Every matching button is passed to
    ''' PassButtonClick2Preview, so two buttons sharing a hotkey both fire.
    ''' </summary>
    Private Sub SendHotKeyToButtons(ByVal sHKeyChar As String)
        '1) IF THE BUTTON IS A VIDEO BUTTON WATCH FOR HKEYS
        If sHKeyChar = "" Then Exit Sub
        If glob_ButtonPage IsNot Nothing Then
            If glob_ButtonPage.MediaButtons IsNot Nothing Then
                ' The scan runs only when the array holds more than one entry. Null entries are
                ' skipped in place, so bX always equals the button's position in the array.
                If glob_ButtonPage.MediaButtons.Length > 1 Then

                    For bX As Integer = 0 To glob_ButtonPage.MediaButtons.Length - 1
                        If glob_ButtonPage.MediaButtons(bX) IsNot Nothing Then
                            If (glob_ButtonPage.MediaButtons(bX).HotKeyChar.Trim.ToUpper = sHKeyChar.Trim.ToUpper) And (glob_ButtonPage.MediaButtons(bX).HotKeyChar.Trim.ToUpper <> "") And (glob_ButtonPage.MediaButtons(bX).HotKeyChar.Trim.ToUpper <> "NONE") Then
                                LOG.AddMSG("PassHotKey: [" + sHKeyChar + "] to Button Index " + bX.ToString, False)
                                ' Example: Ctrl+A with button 4's HotKeyChar set to " a " trims
                                ' and upper-cases to "A", so index 4 is passed along with 0.
                                PassButtonClick2Preview(bX, 0)
                            End If
                        End If
                    Next
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds one persistent TCP client for each configured remote server and appends it to
    ''' glob_lstRemoteServerTCPClients; nothing connects until TCPClientList_Connect. Every client
    ''' uses the same port from getCurrentListeningPort, and an empty or unparsable port creates no
    ''' clients. Each call appends without clearing the list.
    ''' </summary>
    Private Sub TCPClientList_Create()
        If glob_RemoteServersCollection IsNot Nothing Then
            If glob_RemoteServersCollection.Servers IsNot Nothing Then
                If glob_RemoteServersCollection.Servers.Length > 0 Then
                    '1) GET THE Currently Listening Port
                    Dim sListeningPort As String = getCurrentListeningPort()
                    ' IsNumeric accepts forms such as "1e3" that Integer.TryParse rejects. In that
                    ' case the port stays -1 and no client is added.
                    If IsNumeric(sListeningPort) Then
                        Dim iListeningPort As Integer = -1
                        Try
                            If Integer.TryParse(sListeningPort, iListeningPort) = False Then
                                iListeningPort = -1
                            End If

                        Catch ex As Exception
                            iListeningPort = -1
                        End Try 'Try

                        If iListeningPort <> -1 Then
                            For Each s As clsRemoteServerCollection.clsRemoteServer In glob_RemoteServersCollection.Servers
                                log_dspl("Add TCP Client to connect IP (" + s.ServerIPAddress.ToString + ") Port (" + iListeningPort.ToString + ")")
                                Dim lpClient As New clsPersistantTCPClient
                                lpClient.Server_IPAddress = s.ServerIPAddress
                                lpClient.Server_Name = s.ServerName
                                lpClient.Server_Port = iListeningPort
                                'ADD EVENT HANDLES

                                AddHandler lpClient.Connected, AddressOf RemoteServer_HandleConnectedReConnected
                                AddHandler lpClient.DataReceived, AddressOf RemoteServer_DataReceived
                                ' Connected and ReConnect share one handler, so both are logged
                                ' with the same "Connected" text.
                                AddHandler lpClient.ReConnect, AddressOf RemoteServer_HandleConnectedReConnected
                                AddHandler lpClient.ConnectError, AddressOf RemoteServer_HandleConnectError
                                'ADD TO LIST
                                glob_lstRemoteServerTCPClients.Add(lpClient)
                            Next 'For Each s As clsRemoteServer In glob_RemoteServersCollection.Servers
                        End If 'If iListeningPort <> -1 then
                    End If 'If IsNumeric(sListeningPort) Then
                End If 'If glob_RemoteServersCollection.Servers.Length > 0 Then
            End If 'If glob_RemoteServersCollection.Servers IsNot Nothing Then
        End If 'If glob_RemoteServersCollection IsNot Nothing Then

    End Sub
    ''' <summary>
    ''' Logs only when both the message and LOG exist; a null message is ignored.
    ''' </summary>
    Private Sub RemoteServer_HandleConnectedReConnected(ByVal sMessage As String)
        If sMessage IsNot Nothing Then
            If LOG IsNot Nothing Then
                LOG.AddMSG("Remote Server : Connected " + sMessage, False)
            End If
        End If
    End Sub
    Private Sub RemoteServer_HandleConnectError(ByVal sMessage As String)
        If sMessage IsNot Nothing Then
            If LOG IsNot Nothing Then
                LOG.AddMSG("Remote Server : Connect Error " + sMessage, False)
            End If
        End If
    End Sub
    Private Sub RemoteServer_DataReceived(ByVal sMessage As Byte())
    End Sub


    ''' <summary>
    ''' Returns the text after the first colon in the trimmed RemoteTCPPort, or "" when there is no
    ''' colon, nothing follows it, or Substring throws. Example: "host:9000" gives IndexOf 4, plus
    ''' one is 5, and Substring(5, 9 - 5) returns "9000". "a:b:9000" returns "b:9000", which
    ''' IsNumeric later rejects.
    ''' </summary>
    Private Function getCurrentListeningPort() As String
        'LET'S START WITH GETTING THE PORT NUMBER OF THE SERVER WE ARE CONNECTING TO
        Dim iIndexOfColon As Integer = glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.IndexOf(":") + 1
        If iIndexOfColon > 0 Then
            Dim sPortNumber As String = ""
            Dim failed As Boolean = False
            Try
                Dim iStringLength As Integer = glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Length
                sPortNumber = glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Substring(iIndexOfColon, iStringLength - iIndexOfColon)
            Catch ex As Exception
                LOG.AddMSG("Error setting port number for RemoteTCPPort", True)
                failed = True
            End Try
            If failed = True Then
                Return ""
            Else
                If sPortNumber <> "" Then
                    Return sPortNumber
                Else
                    Return ""
                End If
            End If
        Else
            LOG.AddMSG("RemoteTCPPort missing colon", False)
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Connects the clients one after another in list order, passing 2000 to each ConnectToServer
    ''' call. The instance created by New is replaced by the loop variable on the first pass.
    ''' </summary>
    Private Sub TCPClientList_Connect()
        Dim clnt As New clsPersistantTCPClient
        For Each clnt In glob_lstRemoteServerTCPClients
            log_dspl("Connecting Client.. " + clnt.Server_IPAddress.ToString + ":" + clnt.Server_Port.ToString)
            clnt.ConnectToServer(2000)
        Next
    End Sub
    ''' <summary>
    ''' Walks the same list as TCPClientList_Connect, passing False and 6000 to each client's
    ''' DisconnectFromServer.
    ''' </summary>
    Private Sub TCPClientList_Disconnect()
        Dim clnt As New clsPersistantTCPClient
        For Each clnt In glob_lstRemoteServerTCPClients
            clnt.DisconnectFromServer(False, 6000)
        Next
    End Sub
    ''' <summary>
    ''' Turns a remote target into a play-control index. Null or empty gives -1; "_ALL_" (trimmed,
    ''' any case) gives -255; a numeric string gives that integer, so "2" gives 2 and "2.5" gives -1
    ''' because TryParse fails; anything else goes through glob_GetDisplayIndexFromName. Every
    ''' caller here stops on a negative result.
    ''' </summary>
    Private Function LegacyRemoteDisplayIndexOrDisplayName(ByVal DisplayName As String) As Integer
        '1) IF FOR SOME REASON WE GET A NUMBER HERE IT IS FOR THE DISPLAY INDEX
        '   USE THE DISPLAY INDEX TO GET THE DISPLAY NAME AND USE THAT INSTEAD
        If String.IsNullOrEmpty(DisplayName) Then Return -1
        If DisplayName.Trim.ToUpper = "_ALL_" Then Return -255
        If IsNumeric(DisplayName) Then
            Dim iNewInt As Integer = -1
            If Integer.TryParse(DisplayName, iNewInt) = False Then
                Return -1
            End If
            Return iNewInt
        Else
            Return glob_GetDisplayIndexFromName(DisplayName)
        End If
    End Function
    ''' <summary>
    ''' Plays one clip on the resolved play control. Off the UI thread it queues itself with
    ''' BeginInvoke and returns, and the queued call repeats every check. It then calls
    ''' PassMedia4_3D with the request's transition, loop, layer, auto-start, auto-close, audio,
    ''' resize and time values and a fade-to-transparent stop.
    ''' </summary>
    Private Sub PassExtCMD_Sub(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
        ' Requests that arrive during shutdown are dropped before any control is touched.
        If _uiShuttingDown Then Exit Sub
        Dim RemoteDisplayName As String = cls.sTargetSurfaceName
        Dim iDisplayIndex As Integer = LegacyRemoteDisplayIndexOrDisplayName(RemoteDisplayName)
        If iDisplayIndex < 0 Then Exit Sub

        If cls Is Nothing Then Exit Sub
        ' The index must fall inside ucPlayCntrl; index 3, for example, needs a Length of at least
        ' 4.
        If ucPlayCntrl.Length < iDisplayIndex + 1 Then Exit Sub
        If ucPlayCntrl(iDisplayIndex) Is Nothing Then Exit Sub
        ' InvokeRequired is read from mvp, while the re-queued call goes through the form's own
        ' BeginInvoke. Exceptions from BeginInvoke are swallowed, so the request is simply
        ' dropped.
        If CType(mvp, Control).InvokeRequired = True Then
            Dim dEL As New PassExtCMD_Delegate(AddressOf PassExtCMD_Sub)
            Try
                Me.BeginInvoke(dEL, New Object() {cls})
            Catch ex As Exception
            End Try
        Else

            ucPlayCntrl(iDisplayIndex).PassMedia4_3D(cls.FilePath, cls.TransitionName, cls.TransitionCurve,
                                                     cls.TransitionDuration, cls.Looping, False,
                                                     cls.BGLayer,
                                                     True, "", cls.AutoStart, False, cls.AutoClose,
                                                     cls.AudioEnabled,
                                                     uc_PlayCntrl_2.StopClipMethod.FadeToTransparent, cls.ResizeOption, cls.TimeOnTargetTicks)
        End If 'If CType(mvp, Control).InvokeRequired = True Then
    End Sub

    ''' <summary>
    ''' Master-playlist sync from either TCP control passes 255 with the target name, variable and
    ''' time. Off the UI thread the call is queued through a lambda that captures cls.
    ''' </summary>
    Private Sub UcExternalCntrl_TCP1_Play_MasterPlayListSync(cls As ucExternalCntrl_TCP.clsRemoteClipOption) _
        Handles UcExternalCntrl_TCP1.Play_MasterPlayListSync,
                UcExternalCntrl_TCP2.Play_MasterPlayListSync
        If cls IsNot Nothing Then
            'FOR CONTROL 255 IT IS A MASTER CONTROL AFFECTING ALL ACTIVE SCREENS
            '1) FIRST GO THROUGH AND MAKE SURE ALL THE REQUIRED SCREENS ARE RUNNING, START AS NEEDED
            If CType(mvp, Control).InvokeRequired = True Then
                Me.BeginInvoke(Sub()
                                   ucPlayCntrl_MasterPlaylistMessage(255, cls.sTargetSurfaceName, cls.TargetVariable,
                                                                     cls.TimeOnTargetTicks)

                               End Sub)
            Else
                ucPlayCntrl_MasterPlaylistMessage(255, cls.sTargetSurfaceName, cls.TargetVariable,
                                                  cls.TimeOnTargetTicks)
            End If 'If CType(mvp, Control).InvokeRequired = True Then

        End If 'If cls IsNot Nothing then
    End Sub

    ''' <summary>
    ''' Video commands from either TCP control take the same single-clip path as bug commands.
    ''' </summary>
    Private Sub UcExternalCntrl_TCP1_PlayCommand(cls As ucExternalCntrl_TCP.clsRemoteClipOption) Handles UcExternalCntrl_TCP1.PlayVideoCommand,
                                                                                                         UcExternalCntrl_TCP2.PlayVideoCommand
        If cls IsNot Nothing Then
            PassExtCMD_Sub(cls)
        End If
    End Sub


    ''' <summary>
    ''' Starts clips that are already preloaded. Index 255 means every play control: for each one,
    ''' the background and then the foreground layer is played if its next-clip status is above 0,
    ''' at least Paused and not ClipError. Any other valid index plays the next clip on the layer
    ''' chosen by cls.BGLayer, without checking status.
    ''' </summary>
    Private Sub PlayPreloadedMedia_Sub(cls As ucExternalCntrl_TCP.clsRemoteClipOption)
        Dim RemoteDisplayName As String = cls.sTargetSurfaceName
        Dim iDisplayIndex As Integer = LegacyRemoteDisplayIndexOrDisplayName(RemoteDisplayName)
        If iDisplayIndex >= 0 Then
            If cls IsNot Nothing Then
                ' The Integer is compared with "255" through VB conversion, so this branch is
                ' taken when the numeric index is 255. That happens when the target is "255" or
                ' the name lookup returns 255.
                If iDisplayIndex = "255" Then
                    For Index255 As Integer = 0 To ucPlayCntrl.Length - 1
                        If ucPlayCntrl(Index255) IsNot Nothing Then
                            ' Marshalling is decided at the first non-null control. The whole
                            ' request is then re-queued and this pass exits, so the loop starts
                            ' over on the UI thread.
                            If CType(mvp, Control).InvokeRequired = True Then
                                Dim dEL As New PlayPreloaded_Delegate(AddressOf PlayPreloadedMedia_Sub)
                                Try
                                    Me.BeginInvoke(dEL, New Object() {cls})
                                Catch ex As Exception
                                End Try
                                Exit Sub
                            Else
                                'FIND A MEDIABUTTON CONTROL AND PLAY THIS CLIP
                                Dim MediaBtn As New clsMediaButton

                                Dim sNextClipStatus As Short = -1
                                ' Status must be above 0 and is then compared against _PlayerState
                                ' values, so the test depends on that enum's numeric order.
                                sNextClipStatus = ucPlayCntrl(Index255).GetNextClipStatus(_3DLayers.BG_ClipLayer)

                                '5=BUSY BUFFERING -- 1 =EMPTY
                                '2PRELOADEDNEXTCLIP = 5, 3PRELOADEDPLAYNEXT = 6
                                If sNextClipStatus > 0 Then
                                    If (sNextClipStatus >= _PlayerState.Paused) And (sNextClipStatus <> _PlayerState.ClipError) Then
                                        MediaBtn.ShowOnBackgroundLayer = True
                                        ' The only property set on this clsMediaButton is the
                                        ' layer flag. The same object is reused for the foreground
                                        ' layer with the flag flipped to False.
                                        ucPlayCntrl(Index255).PlayNextClip(MediaBtn, False)
                                    Else
                                    End If
                                End If
                                sNextClipStatus = -1
                                sNextClipStatus = ucPlayCntrl(Index255).GetNextClipStatus(_3DLayers.FG_ClipLayer)

                                '5=BUSY BUFFERING -- 1 =EMPTY
                                '2PRELOADEDNEXTCLIP = 5, 3PRELOADEDPLAYNEXT = 6
                                If sNextClipStatus > 0 Then
                                    If (sNextClipStatus >= _PlayerState.Paused) And (sNextClipStatus <> _PlayerState.ClipError) Then
                                        MediaBtn.ShowOnBackgroundLayer = False
                                        ucPlayCntrl(Index255).PlayNextClip(MediaBtn, False)
                                    Else
                                    End If
                                End If

                                MediaBtn = Nothing

                            End If
                        End If
                    Next

                ElseIf ucPlayCntrl.Length >= iDisplayIndex + 1 Then
                    If ucPlayCntrl(iDisplayIndex) IsNot Nothing Then
                        If CType(mvp, Control).InvokeRequired = True Then
                            Dim dEL As New PlayPreloaded_Delegate(AddressOf PlayPreloadedMedia_Sub)
                            Try
                                Me.BeginInvoke(dEL, New Object() {cls})
                            Catch ex As Exception
                            End Try
                        Else
                            'FIND A MEDIABUTTON CONTROL AND PLAY THIS CLIP
                            Dim MediaBtn As New clsMediaButton
                            ' The single-target path takes the layer straight from the request's
                            ' BGLayer flag.
                            MediaBtn.ShowOnBackgroundLayer = cls.BGLayer
                            ucPlayCntrl(iDisplayIndex).PlayNextClip(MediaBtn, False)
                            MediaBtn = Nothing

                        End If
                    End If 'If ucPlayCntrl(iDisplayIndex) IsNot Nothing Then
                End If 'if ucPlayCntrl.length >= iDisplayIndex + 1
            End If 'If cls IsNot Nothing Then
        End If 'If iDisplayIndex >= 0 Then
    End Sub

    Private Sub UcExternalCntrl_TCP1_PlayPreLoadedVideoCommand(cls As ucExternalCntrl_TCP.clsRemoteClipOption) Handles UcExternalCntrl_TCP1.PlayPreLoadedVideoCommand,
                                                                                                         UcExternalCntrl_TCP2.PlayPreLoadedVideoCommand
        If cls IsNot Nothing Then
            PlayPreloadedMedia_Sub(cls)
        End If

    End Sub
    ''' <summary>
    ''' Bug commands use the same single-clip path as video commands, PassExtCMD_Sub.
    ''' </summary>
    Private Sub UcExternalCntrl_TCP1_PlayBugCommand(cls As ucExternalCntrl_TCP.clsRemoteClipOption) Handles UcExternalCntrl_TCP1.PlayBugCommand,
                                                                                                            UcExternalCntrl_TCP2.PlayBugCommand
        If cls IsNot Nothing Then
            PassExtCMD_Sub(cls)
        End If
    End Sub
    ''' <summary>
    ''' Hands a playlist file to the resolved play control through PassPlayList, using the request's
    ''' loop, layer, transition, audio and resize values. Off the UI thread it marshals like
    ''' PassExtCMD_Sub, but it has no shutdown check.
    ''' </summary>
    Private Sub Pass2Del_PlayBugPL(cls As ucExternalCntrl_TCP.clsRemoteClipOption)
        Dim RemoteDisplayName As String = cls.sTargetSurfaceName
        Dim iDisplayIndex As Integer = LegacyRemoteDisplayIndexOrDisplayName(RemoteDisplayName)
        If iDisplayIndex >= 0 Then
            If cls IsNot Nothing Then
                If ucPlayCntrl.Length >= iDisplayIndex + 1 Then
                    If ucPlayCntrl(iDisplayIndex) IsNot Nothing Then
                        If CType(mvp, Control).InvokeRequired = True Then
                            Dim dEL As New Play_BugPL_Delegate(AddressOf Pass2Del_PlayBugPL)
                            Try
                                Me.BeginInvoke(dEL, New Object() {cls})
                            Catch ex As Exception

                            End Try
                        Else
                            ' "Bicubic" and 0.5 are fixed arguments here; only the other values
                            ' come from the remote request.
                            ucPlayCntrl(iDisplayIndex).PassPlayList(cls.FilePath, cls.Looping, cls.BGLayer, cls.TransitionName,
                                    "Bicubic",
                                    0.5, cls.AudioEnabled, cls.ResizeOption)
                        End If 'if mvp.invokerequired=true
                    End If
                End If 'if ucplaycntrl.length > iDisplayIndex
            End If 'If cls IsNot Nothing Then
        End If 'If iDisplayIndex >= 0 Then
    End Sub
    Private Sub UcExternalCntrl_TCP1_PlayBugPlaylistCommand(cls As ucExternalCntrl_TCP.clsRemoteClipOption) Handles UcExternalCntrl_TCP1.PlayBugPlaylistCommand,
                                                                                                                   UcExternalCntrl_TCP2.PlayBugPlaylistCommand
        Pass2Del_PlayBugPL(cls)
    End Sub
    ''' <summary>
    ''' Takes the same steps and passes the same PassPlayList arguments as Pass2Del_PlayBugPL; the
    ''' two differ only in the event that calls them.
    ''' </summary>
    Private Sub Pass2Del_PlayVideoPL(cls As ucExternalCntrl_TCP.clsRemoteClipOption)
        Dim DisplayName As String = cls.sTargetSurfaceName
        Dim iDisplayIndex As Integer = LegacyRemoteDisplayIndexOrDisplayName(DisplayName)

        If iDisplayIndex >= 0 Then

            If cls IsNot Nothing Then

                If ucPlayCntrl.Length >= iDisplayIndex + 1 Then

                    If ucPlayCntrl(iDisplayIndex) IsNot Nothing Then

                        If CType(mvp, Control).InvokeRequired = True Then
                            Dim dEL As New Play_VidPL_Delegate(AddressOf Pass2Del_PlayVideoPL)
                            Try
                                Me.BeginInvoke(dEL, New Object() {cls})
                            Catch ex As Exception

                            End Try

                        Else
                            ucPlayCntrl(iDisplayIndex).PassPlayList(cls.FilePath, cls.Looping, cls.BGLayer,
                                                                    cls.TransitionName,
                                                                    "Bicubic",
                                                                    0.5, cls.AudioEnabled, cls.ResizeOption)
                        End If 'if mvp.invokerequired=true
                    End If
                End If 'if ucplaycntrl.length > iDisplayIndex

            End If
        End If
    End Sub

    Private Sub UcExternalCntrl_TCP1_PlayVideoPlaylistCommand(cls As ucExternalCntrl_TCP.clsRemoteClipOption) Handles UcExternalCntrl_TCP1.PlayVideoPlaylistCommand,
                                                                                                                     UcExternalCntrl_TCP2.PlayVideoPlaylistCommand
        Pass2Del_PlayVideoPL(cls)
    End Sub
    ''' <summary>
    ''' Audio playlists always go to Uc_Audio1, so no display index is resolved. The thread check
    ''' reads the audio control itself rather than mvp.
    ''' </summary>
    Private Sub Pass2Del_PlayAudioPL(cls As ucExternalCntrl_TCP.clsRemoteClipOption)

        If cls IsNot Nothing Then
            If Uc_Audio1.InvokeRequired = True Then
                Dim dEL1 As New Play_AudioPL_Delegate(AddressOf Pass2Del_PlayAudioPL)
                Try
                    Me.BeginInvoke(dEL1, New Object() {cls})

                Catch ex As Exception

                End Try
            Else
                Uc_Audio1.PassPlayList(cls.FilePath, cls.Looping)
            End If
        End If
    End Sub
    Private Sub UcExternalCntrl_TCP1_PlayAudioPlaylistCommand(cls As ucExternalCntrl_TCP.clsRemoteClipOption) Handles UcExternalCntrl_TCP1.PlayAudioPlaylistCommand,
                                                                                                                       UcExternalCntrl_TCP2.PlayAudioPlaylistCommand
        Pass2Del_PlayAudioPL(cls)

    End Sub
    ''' <summary>
    ''' A single audio clip goes to Uc_Audio1.PassMedia with the request's path and loop flag plus
    ''' fixed True, False, False. It marshals to the UI thread the same way as the playlist variant.
    ''' </summary>
    Private Sub PassAudio_Sub(cls As ucExternalCntrl_TCP.clsRemoteClipOption)
        If cls IsNot Nothing Then
            If Uc_Audio1.InvokeRequired = True Then
                Dim dEL2 As New PassAudio_Delegate(AddressOf PassAudio_Sub)
                Try
                    Me.BeginInvoke(dEL2, New Object() {cls})

                Catch ex As Exception

                End Try
            Else

                Uc_Audio1.PassMedia(cls.FilePath, cls.Looping, True, False, False)
            End If
        End If
    End Sub
    Private Sub UcExternalCntrl_TCP1_PlayAudioCommand(cls As ucExternalCntrl_TCP.clsRemoteClipOption) Handles UcExternalCntrl_TCP1.PlayAudioCommand,
                                                                                                              UcExternalCntrl_TCP2.PlayAudioCommand
        PassAudio_Sub(cls)

    End Sub

#End Region
End Class
