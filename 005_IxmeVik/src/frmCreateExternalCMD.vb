''' <summary>
''' Dialog form that builds an external command and saves it as an XML .ext file under the media
''' directory; it can also reload a saved file for editing. A command holds a TCP, UDP or HTTP GET
''' target, up to four byte payloads and a pause. btnSave_Click checks the connection fields and
''' converts each command box into bytes on a clsExternalTcpCmd: hex pairs for TCP/UDP, ASCII text
''' for HTTP. SaveCMDtoXML then writes the file, calls PublishNewButton and closes the form. Callers
''' that want a UI button set _uiMediaBtnIndex first, and LoadExisting fills the controls and fixes
''' the save path.
''' </summary>
Public Class frmCreateExternalCMD
    ''' <summary>
    ''' Set by the caller before the form is shown; any other value becomes the ButtonItemNumber of
    ''' the button that PublishNewButton creates after a successful save.
    ''' </summary>
    Public _uiMediaBtnIndex As Integer = -255   'Flag value: A value of -255 means don't do anything with UI Button
    ''' <summary>
    ''' Set by LoadExisting. When it is not empty, SaveCMDtoXML skips the name prompt and overwrites
    ''' this path.
    ''' </summary>
    Private sExistingFileLoaded As String = ""

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim extCMD As New clsExternalTcpCmd
        ' Only TCP and UDP need an IP address and port. For HTTP those fields are skipped and
        ' IPAddress/IPPort keep the clsExternalTcpCmd defaults, because the URL is typed into the
        ' command boxes.
        If rbtnTCP.Checked = True Or rbtnUDP.Checked = True Then
            Dim bBadInput As Boolean = False
            Dim msgText As String = "Could not save."
            'Check Connection Details 
            If txtIP.Text.Trim = "" Or txtIPPort.Text.Trim = "" Or Not IsNumeric(txtIPPort.Text) Then
                ' All three checks run, so the message lists every problem. An empty port adds
                ' both "Port was empty" and "Port was not a number", because IsNumeric("") is
                ' False.
                If txtIP.Text.Trim = "" Then
                    msgText &= vbNewLine & "IP Address was empty."
                    bBadInput = True
                End If
                If txtIPPort.Text.Trim = "" Then
                    msgText &= vbNewLine & "Port was empty."
                    bBadInput = True
                End If
                If Not IsNumeric(txtIPPort.Text) Then
                    msgText &= vbNewLine & "Port was not a number"
                    bBadInput = True
                End If
            End If
            If bBadInput = True Then
                Dim dia As New diaMsgBox(msgText, "Could not save.", True, False, False, False, False, 1, diaMsgBox.FontSize.Font_16)
                dia.ShowDialog(Me)
                dia.Dispose()
                Exit Sub
            End If
            extCMD.IPAddress = txtIP.Text.Trim
            Try
                ' IsNumeric accepts text that CInt cannot hold. For example, "99999999999" passes
                ' the check, then CInt overflows, and the port falls back to 1001. "12.5" is
                ' rounded to 12.
                extCMD.IPPort = CInt(txtIPPort.Text.Trim)
            Catch ex As Exception
                extCMD.IPPort = 1001
            End Try
            If rbtnTCP.Checked Then extCMD.Protocol = clsExternalTcpCmd.ConnectionMethods.TCP Else extCMD.Protocol = clsExternalTcpCmd.ConnectionMethods.UDP
        ElseIf rbtnHTTP.Checked Then
            extCMD.Protocol = clsExternalTcpCmd.ConnectionMethods.HTTP_GET
        End If

        'Check Pause between CMDs
        If txtPause.Text.Trim <> "" Then
            ' Non-numeric or out-of-range pause text is ignored, and the pause keeps the value
            ' from clsExternalTcpCmd.
            If IsNumeric(txtPause.Text) Then
                Try
                    extCMD.msPauseBetweenCMDs = CInt(txtPause.Text.Trim)
                Catch ex As OverflowException
                End Try
            End If
        End If

        'Check CMD 1 thru 4
        If txtHEX1.Text.Trim <> "" Or txtHEX2.Text.Trim <> "" Or txtHEX3.Text.Trim <> "" Or txtHEX4.Text.Trim <> "" Then
            Dim bytes() As Byte = Nothing
            If txtHEX1.Text.Trim <> "" Then
                If rbtnHTTP.Checked Then
                    ' For HTTP the box holds the URL, which is stored as its ASCII bytes.
                    ' Non-ASCII characters become "?".
                    If ConvertToBytes(txtHEX1.Text, bytes) Then
                        extCMD.Cmd1Bytes = bytes
                    End If
                Else
                    ' If a box does not parse as hex, its CmdN is left unset, and the save still
                    ' goes ahead with the other commands.
                    If ConvertToHEXBytes(txtHEX1.Text, bytes) Then extCMD.Cmd1Bytes = bytes
                End If
            End If
            ' This reset is required. ConvertToHEXBytes appends to any array that is not Nothing,
            ' so without it Cmd2 would begin with Cmd1's bytes.
            bytes = Nothing
            If txtHEX2.Text.Trim <> "" Then
                If rbtnHTTP.Checked Then
                    If ConvertToBytes(txtHEX2.Text, bytes) Then
                        extCMD.Cmd2Bytes = bytes
                    End If
                Else
                    If ConvertToHEXBytes(txtHEX2.Text, bytes) Then extCMD.Cmd2Bytes = bytes
                End If
            End If
            bytes = Nothing
            If txtHEX3.Text.Trim <> "" Then
                If rbtnHTTP.Checked Then
                    If ConvertToBytes(txtHEX3.Text, bytes) Then
                        extCMD.Cmd3Bytes = bytes
                    End If
                Else
                    If ConvertToHEXBytes(txtHEX3.Text, bytes) Then extCMD.Cmd3Bytes = bytes
                End If
            End If
            bytes = Nothing
            If txtHEX4.Text.Trim <> "" Then
                If rbtnHTTP.Checked Then
                    If ConvertToBytes(txtHEX4.Text, bytes) Then
                        extCMD.Cmd4Bytes = bytes
                    End If
                Else
                    If ConvertToHEXBytes(txtHEX4.Text, bytes) Then extCMD.Cmd4Bytes = bytes
                End If
            End If
            bytes = Nothing
            SaveCMDtoXML(extCMD)
        End If
    End Sub

    Private Sub SaveCMDtoXML(ByRef extCMD As clsExternalTcpCmd)
        ' A loaded file is saved back to its own path. Otherwise the user is asked for a name, and
        ' InputBox returns "" on Cancel, so an empty name saves nothing.
        Dim sName As String = sExistingFileLoaded.Trim
        If sName.Trim = "" Then
            sName = InputBox("Command name", "Save as..", "")
            sName = sName.Trim
        End If

        If sName.Trim <> "" Then
            ' This changes the global MediaDir itself, so it ends with "\" for every later user.
            ' For example, a name of "Lights" becomes MediaDir\ExternalCmds\Lights.ext.
            If Not MediaDir.EndsWith("\") Then MediaDir &= "\"
            If IO.Directory.Exists(MediaDir & "ExternalCmds\") = False Then IO.Directory.CreateDirectory(MediaDir & "ExternalCmds\")
            Dim sFile As String
            If sExistingFileLoaded = "" Then
                sFile = MediaDir & "ExternalCmds\" & sName & ".ext"
            Else
                sFile = sExistingFileLoaded
            End If
            Try
                SerializeXmlData(sFile, extCMD)
                If Me Is Nothing Or Me.IsDisposed Then Exit Sub
                Dim dia As New diaMsgBox("External Command Saved", "Save Success", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                dia.ShowDialog(Me)
                If Not dia Is Nothing Then dia.Dispose()
                ' The button is published and the form closed only after serialization succeeds.
                ' An exception is reported to the user and leaves the dialog open.
                PublishNewButton(sFile)
                Me.Close()
            Catch ex As Exception
                ' If serialization fails, the error message is shown and the form stays open with
                ' its inputs intact, so the user can try again.
                Dim diaErr As New diaMsgBox("Could not save." & vbNewLine & ex.Message, "Could not save.", True, False, False, False, False, 1, diaMsgBox.FontSize.Font_16)
                diaErr.ShowDialog(Me)
                diaErr.Dispose()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Builds a media button that points at the saved .ext file and hands it to
    ''' glob_ButtonAvailable. Nothing happens when _uiMediaBtnIndex still holds -255.
    ''' </summary>
    Private Sub PublishNewButton(ByVal sPath As String)
        If _uiMediaBtnIndex <> -255 Then       'Flag value: A value of -255 means don't do anything with UI Button
            Dim uiMediaBtn As New clsMediaButton
            uiMediaBtn.ButtonItemNumber = _uiMediaBtnIndex
            uiMediaBtn.SRC_Type = clsMediaButton.SRCTypes.ExternalTcpCmd
            uiMediaBtn.SRC_Path = sPath
            ' The thumbnail and destination are set to the literal "CMD" instead of a file path.
            uiMediaBtn.ThumbnailPath = "CMD"
            uiMediaBtn.VideoDestination = "CMD"

            ' Loop and transition settings are copied from the global clip behaviour defaults, so
            ' a new command button starts with the same settings as any other new clip.
            uiMediaBtn.LoopMedia = glob_ProgramSettings.Clip_Behaviour.LoopMedia
            uiMediaBtn.TransitionName = glob_ProgramSettings.Clip_Behaviour.TransitionName
            uiMediaBtn.TransitionCurve = glob_ProgramSettings.Clip_Behaviour.TransitionCurve
            uiMediaBtn.TransitionDuration = glob_ProgramSettings.Clip_Behaviour.TransitionDuration
            uiMediaBtn.ClipStopMethod = glob_ProgramSettings.Clip_Behaviour.ClipStopMethod
            If uiMediaBtn.ButtonGUID.Trim = "" Then uiMediaBtn.ButtonGUID = Guid.NewGuid.ToString
            glob_ButtonAvailable(uiMediaBtn, True)
            frmUI.RefreshCurrentTabOnly()
            uiMediaBtn = Nothing
        End If
    End Sub

#Region "External_CMD_Functions"

    ''' <summary>
    ''' Always returns True unless GetBytes throws. It replaces CMDBytes outright, unlike
    ''' ConvertToHEXBytes, which appends.
    ''' </summary>
    Private Function ConvertToBytes(ByVal Text As String, ByRef CMDBytes() As Byte) As Boolean
        Dim bReturn As Boolean = True
        Try
            CMDBytes = System.Text.Encoding.ASCII.GetBytes(Text)
        Catch ex As Exception
            bReturn = False
        End Try
        Return bReturn
    End Function

    ''' <summary>
    ''' Parses space-separated hex tokens into bytes, adding one byte per token. CMDBytes must be
    ''' Nothing on entry to start a new array. For example, " 10 ff 0d " is trimmed and upper-cased
    ''' to "10 FF 0D", which gives {&amp;H10, &amp;HFF, &amp;H0D}.
    ''' </summary>
    Private Function ConvertToHEXBytes(ByVal Text As String, ByRef CMDBytes() As Byte) As Boolean
        Dim bReturn As Boolean = False
        Dim bMustExit As Boolean = False
        'Remove extra spaces
        Text = Text.Trim.ToUpper
        ' The split is on single spaces, so tokens must be separated by exactly one space, as the
        ' help label asks.
        Dim words As String() = Text.Split(New Char() {" "c})
        If words Is Nothing Then Return False
        ' Input with no tokens is rejected. A one-byte command such as "0D" is accepted.
        If words.Length < 1 Then Return False
        Dim sValue As String
        Dim bValue As Byte
        Dim bcurValue As Byte
        For Each sValue In words
            If CMDBytes Is Nothing Then
                ReDim CMDBytes(0)
                CMDBytes(0) = 0
                Try
                    ' A token outside 00–FF, such as "1FF" (511), makes Convert.ToByte throw.
                    ' Non-hex text makes Convert.ToInt32 throw. Either way the function returns
                    ' False, so the caller does not store the partly filled array.
                    bValue = Convert.ToByte(Convert.ToInt32(sValue, 16))
                Catch ex As Exception
                    bMustExit = True
                End Try
                If bMustExit Then
                    Return False
                Else
                    CMDBytes(0) = bValue
                End If
            Else
                ' A VB ReDim takes the upper bound, so passing the current Length grows the array
                ' by exactly one element. A 2-byte array becomes 3 bytes, and the new last slot
                ' receives the parsed value.
                ReDim Preserve CMDBytes(CMDBytes.Length)
                CMDBytes(CMDBytes.Length - 1) = 0
                Try
                    bcurValue = Convert.ToByte(Convert.ToInt32(sValue, 16))
                Catch ex As Exception
                    bMustExit = True
                End Try
                If bMustExit Then
                    Return False
                Else
                    CMDBytes(CMDBytes.Length - 1) = bcurValue
                End If
            End If
        Next
        bReturn = True

        Return bReturn
    End Function

#End Region

#Region "Temporary_Functions_For_Testing"

    ''' <summary>
    ''' Deserializes a fixed path into a local object and then drops it. No form controls or fields
    ''' are changed.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim path As String = "D:\Clips\ExternalCmds\a.ext"
        Dim extCmd As New clsExternalTcpCmd
        If IO.File.Exists(path) Then
            DeSerializeXmlData(path, extCmd)
        End If
        extCmd = Nothing

    End Sub

#End Region

#Region "Load_Settings"

    ''' <summary>
    ''' Fills the form from a saved .ext file and records its path for the next save. An empty or
    ''' missing path leaves the form unchanged.
    ''' </summary>
    Public Sub LoadExisting(ByVal sPath As String)
        sPath = sPath.Trim
        If sPath = "" Then Exit Sub
        If Not IO.File.Exists(sPath) Then Exit Sub
        ' The path is recorded before deserialization is tried. A later save therefore writes to
        ' this file even if loading it failed.
        sExistingFileLoaded = sPath
        Dim extCmd As New clsExternalTcpCmd
        If DeSerializeXmlData(sPath, extCmd) = True Then
            If extCmd Is Nothing Then Exit Sub
            ' The radio button is set before the text boxes are filled. Its CheckedChanged handler
            ' clears txtIP and txtIPPort, so filling them afterwards keeps the loaded values. If
            ' the protocol matches none of the three, the current radio choice is kept.
            If extCmd.Protocol = clsExternalTcpCmd.ConnectionMethods.HTTP_GET Then
                rbtnHTTP.Checked = True
            ElseIf extCmd.Protocol = clsExternalTcpCmd.ConnectionMethods.TCP Then
                rbtnTCP.Checked = True
            ElseIf extCmd.Protocol = clsExternalTcpCmd.ConnectionMethods.UDP Then
                rbtnUDP.Checked = True
            End If
            txtIP.Text = extCmd.IPAddress.ToString
            txtIPPort.Text = extCmd.IPPort.ToString
            txtPause.Text = extCmd.msPauseBetweenCMDs.ToString
            Dim sText As String = ""
            If Not extCmd.Cmd1Bytes Is Nothing Then
                ' The radio button set above decides how the bytes are shown: as ASCII text for
                ' HTTP, or as hex pairs that ConvertToHEXBytes can read back.
                If rbtnHTTP.Checked Then
                    ByteArrayToCharacters(extCmd.Cmd1Bytes, sText)
                Else
                    ByteArrayToHexCharacters(extCmd.Cmd1Bytes, sText)
                End If
                txtHEX1.Text = sText
            End If
            sText = ""
            If Not extCmd.Cmd2Bytes Is Nothing Then
                If rbtnHTTP.Checked Then
                    ByteArrayToCharacters(extCmd.Cmd2Bytes, sText)
                Else
                    ByteArrayToHexCharacters(extCmd.Cmd2Bytes, sText)
                End If
                txtHEX2.Text = sText
            End If
            sText = ""
            If Not extCmd.Cmd3Bytes Is Nothing Then
                If rbtnHTTP.Checked Then
                    ByteArrayToCharacters(extCmd.Cmd3Bytes, sText)
                Else
                    ByteArrayToHexCharacters(extCmd.Cmd3Bytes, sText)
                End If
                txtHEX3.Text = sText
            End If
            sText = ""
            If Not extCmd.Cmd4Bytes Is Nothing Then
                If rbtnHTTP.Checked Then
                    ByteArrayToCharacters(extCmd.Cmd4Bytes, sText)
                Else
                    ByteArrayToHexCharacters(extCmd.Cmd4Bytes, sText)
                End If
                txtHEX4.Text = sText
            End If
        End If
    End Sub

    ''' <summary>
    ''' Pads single-digit Hex output with a leading 0 and puts one space between bytes. For example,
    ''' {&amp;H0A, &amp;HFF} gives "0A FF", which ConvertToHEXBytes turns back into the same bytes.
    ''' </summary>
    Private Sub ByteArrayToHexCharacters(ByVal bArray() As Byte, ByRef sText As String)
        Dim sOutput As String = ""
        Dim bStart As Boolean = True
        For Each b As Byte In bArray
            If Hex(b).ToString.Length = 1 Then
                If bStart Then
                    sOutput &= "0" & Hex(b).ToString
                Else
                    sOutput &= " " & "0" & Hex(b).ToString
                End If
            Else
                If bStart Then
                    sOutput &= Hex(b).ToString
                Else
                    sOutput &= " " & Hex(b).ToString
                End If
            End If
            bStart = False
        Next
        sText = sOutput
    End Sub

    Private Sub ByteArrayToCharacters(ByVal b() As Byte, ByRef sText As String)
        Try
            ' ASCII decoding turns each byte above 127 into "?", so the text round-trips only for
            ' ASCII content.
            sText = System.Text.Encoding.ASCII.GetString(b)
        Catch ex As Exception
            sText = String.Empty
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' One handler serves all three radio buttons. It runs for the button being unchecked and for
    ''' the one being checked, but each branch reads the current state, so the final result matches
    ''' the checked button. For HTTP the IP and port boxes are cleared and disabled, because the
    ''' full URL goes in the command boxes.
    ''' </summary>
    Private Sub rbtnTCP_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnUDP.CheckedChanged, rbtnTCP.CheckedChanged, rbtnHTTP.CheckedChanged
        If rbtnHTTP.Checked Then
            txtIP.Text = ""
            txtIP.Enabled = False
            txtIPPort.Text = ""
            txtIPPort.Enabled = False
            lblDataHelp.Text = "NOTE: For HTTP GET, enter the full URL of the endpoint." & vbNewLine & " Example: http://www.server.com/service.php?val=123"
        Else
            txtIP.Enabled = True
            txtIPPort.Enabled = True
            lblDataHelp.Text = "NOTE: Data must be in HEX and each byte must be separated by a single SPACE character!" & vbNewLine & " Example: '10 FF 0D' "
        End If
    End Sub

End Class
