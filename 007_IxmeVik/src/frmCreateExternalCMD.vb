' Edits one external command (a TCP, UDP or HTTP GET target plus up to four payloads), stores it
' as an XML-serialized clsExternalTcpCmd in an .ext file under MediaDir\ExternalCmds, and can
' publish a media button that points at that file. Saving starts in btnSave_Click, which validates
' the connection fields and turns each payload box into bytes (ASCII text for HTTP,
' space-separated hex otherwise). It then calls SaveCMDtoXML, which writes the file, calls
' PublishNewButton and closes the form. LoadExisting runs the other way, filling the controls from
' a file and keeping its path in sExistingFileLoaded so that a later save overwrites it without
' asking for a name. Callers must set _uiMediaBtnIndex and call LoadExisting before the user saves
' for either to take effect.
Imports System.Xml.Serialization
Imports System.IO

Public Class frmCreateExternalCMD
    ''' <summary>
    ''' The value -255 means no button slot was given, and PublishNewButton then does nothing after
    ''' a save.
    ''' </summary>
    Public _uiMediaBtnIndex As Integer = -255
    ''' <summary>
    ''' Empty for a new command. LoadExisting sets it to the loaded file's path, and SaveCMDtoXML
    ''' then writes back to that path without prompting.
    ''' </summary>
    Private sExistingFileLoaded As String = ""

    Private Sub btnSave_Click(sender As System.Object, e As System.EventArgs) Handles btnSave.Click
        Dim FILE_CMD As New clsExternalTcpCmd

        ' Only TCP and UDP take an address and port. HTTP skips this block and leaves IPAddress
        ' and IPPort at the values clsExternalTcpCmd starts with. If no radio button is checked,
        ' Protocol also keeps its starting value.
        If rbtnTCP.Checked = True Or rbtnUDP.Checked = True Then
            Dim bDone As Boolean = False
            Dim sMsg As String = "Could not save."
            Dim dia As diaMsgBox

            ' Each failing check replaces sMsg rather than adding to it, so only the last failure
            ' is shown. For example, an empty port fails both the empty test and IsNumeric, and
            ' the user sees "Port was not a number".
            If txtIP.Text.Trim = "" Or txtIPPort.Text.Trim = "" Or Not IsNumeric(txtIPPort.Text) Then

                If txtIP.Text.Trim = "" Then
                    sMsg = vbCrLf & "IP Address was empty."
                    bDone = True
                End If
                If txtIPPort.Text.Trim = "" Then
                    sMsg = vbCrLf & "Port was empty."
                    bDone = True
                End If

                If Not IsNumeric(txtIPPort.Text) Then
                    sMsg = vbCrLf & "Port was not a number"
                    bDone = True
                End If
            End If

            If bDone = True Then
                dia = New diaMsgBox(sMsg, "Could not save.", True, False, False, False, False, 1D)
                dia.ShowDialog(Me)
                dia.Dispose()
                Exit Sub
            End If

            FILE_CMD.IPAddress = txtIP.Text.Trim
            Try
                ' IsNumeric has already passed, so CInt only fails on values outside Integer
                ' range, which fall back to 1001. A decimal port such as "1.5" is rounded by CInt
                ' to 2.
                FILE_CMD.IPPort = CInt(txtIPPort.Text.Trim)
            Catch ex As Exception
                FILE_CMD.IPPort = 1001
            End Try

            If rbtnTCP.Checked = True Then
                FILE_CMD.Protocol = clsExternalTcpCmd.ConnectionMethods.TCP
            Else
                FILE_CMD.Protocol = clsExternalTcpCmd.ConnectionMethods.UDP
            End If
        ElseIf rbtnHTTP.Checked = True Then
            FILE_CMD.Protocol = clsExternalTcpCmd.ConnectionMethods.HTTP_GET
        End If

        ' A blank, non-numeric or out-of-range pause is ignored, so msPauseBetweenCMDs keeps the
        ' value clsExternalTcpCmd starts with.
        If txtPause.Text.Trim <> "" Then
            If IsNumeric(txtPause.Text) Then
                Try
                    FILE_CMD.msPauseBetweenCMDs = CInt(txtPause.Text.Trim)
                Catch ex As OverflowException
                End Try
            End If
        End If


        ' If all four payload boxes are blank, nothing is saved and no message is shown.
        If Not (txtHEX1.Text.Trim = "") Or Not (txtHEX2.Text.Trim = "") Or _
    Not (txtHEX3.Text.Trim = "") Or Not (txtHEX4.Text.Trim = "") Then
            Dim arBytes() As Byte

            '//////////////////CMD1
            If txtHEX1.Text.Trim <> "" Then
                ' HTTP text is stored as the ASCII bytes of the typed URL. Other protocols parse
                ' hex pairs. When parsing fails, Cmd1Bytes is left unset and the save continues
                ' without that command.
                If rbtnHTTP.Checked = True Then
                    If ConvertToBytes(txtHEX1.Text, arBytes) = True Then
                        FILE_CMD.Cmd1Bytes = arBytes
                    End If
                Else
                    If ConvertToHEXBytes(txtHEX1.Text, arBytes) = True Then
                        FILE_CMD.Cmd1Bytes = arBytes
                    End If
                End If
            End If
            ' The arBytes reset is required, not cosmetic. ConvertToHEXBytes appends to any array
            ' it is handed, so without this reset CMD2 would be appended to CMD1's bytes.
            arBytes = Nothing

            '//////////////////CMD2
            If txtHEX2.Text.Trim <> "" Then

                If rbtnHTTP.Checked = True Then
                    If ConvertToBytes(txtHEX2.Text, arBytes) = True Then
                        FILE_CMD.Cmd2Bytes = arBytes
                    End If
                Else
                    If ConvertToHEXBytes(txtHEX2.Text, arBytes) = True Then
                        FILE_CMD.Cmd2Bytes = arBytes
                    End If
                End If
            End If
            arBytes = Nothing

            '//////////////////CMD3
            If txtHEX3.Text.Trim <> "" Then

                If rbtnHTTP.Checked = True Then
                    If ConvertToBytes(txtHEX3.Text, arBytes) = True Then
                        FILE_CMD.Cmd3Bytes = arBytes
                    End If
                Else
                    If ConvertToHEXBytes(txtHEX3.Text, arBytes) = True Then
                        FILE_CMD.Cmd3Bytes = arBytes
                    End If
                End If
            End If
            arBytes = Nothing


            '//////////////////CMD4
            If txtHEX4.Text.Trim <> "" Then
                If rbtnHTTP.Checked = True Then
                    If ConvertToBytes(txtHEX4.Text, arBytes) = True Then
                        FILE_CMD.Cmd4Bytes = arBytes
                    End If
                Else
                    If ConvertToHEXBytes(txtHEX4.Text, arBytes) = True Then
                        FILE_CMD.Cmd4Bytes = arBytes
                    End If
                End If
            End If
            arBytes = Nothing

            SaveCMDtoXML(FILE_CMD)
        End If

    End Sub

    Private Sub SaveCMDtoXML(ByRef extCMD As clsExternalTcpCmd)
        Dim sFileName As String = sExistingFileLoaded.Trim

        If sFileName.Trim = "" Then
            ' A cancelled InputBox returns an empty string, which skips the whole save.
            sFileName = InputBox("Command name", "Save as..", "")
        End If

        If sFileName.Trim <> "" Then
            ' This changes MediaDir itself by adding the trailing backslash that the
            ' "ExternalCmds\" joins below depend on.
            If Not MediaDir.EndsWith("\") Then
                MediaDir &= "\"
            End If

            If Not System.IO.Directory.Exists(MediaDir & "ExternalCmds\") Then
                System.IO.Directory.CreateDirectory(MediaDir & "ExternalCmds\")
            End If

            Dim sPath As String

            If sExistingFileLoaded = "" Then
                ' The typed name is used unchanged as the file name, with ".ext" added.
                sPath = MediaDir & "ExternalCmds\" & sFileName & ".ext"
            Else
                sPath = sExistingFileLoaded
            End If

            ' Any exception here ends the save with a message and leaves the dialog open.
            Try
                SerializeXmlData(sPath, extCMD)

                If Me Is Nothing Or Me.IsDisposed = True Then Exit Sub

                Dim diam As New diaMsgBox("External Command Saved", "Save Success", True, True, False, True, False, 1D)
                diam.ShowDialog(Me)
                If Not (diam Is Nothing) Then
                    diam.Dispose()
                End If

                ' The button is published only after the file is written and the success message
                ' is closed, so its SRC_Path always names a saved file.
                PublishNewButton(sPath)

                Me.Close()
            Catch ex As Exception
                Dim diaErr As New diaMsgBox("Could not save." & vbCrLf & ex.Message, "Could not save.", True, False, False, False, False, 1D)
                diaErr.ShowDialog(Me)
                diaErr.Dispose()
            End Try
        End If
    End Sub

    Private Sub PublishNewButton(sPath As String)
        ' The -255 sentinel means the form was opened without a target slot.
        If _uiMediaBtnIndex = -255 Then Exit Sub

        Dim NewBtn As New clsMediaButton
        NewBtn.ButtonItemNumber = _uiMediaBtnIndex
        With NewBtn
            .SRC_Type = clsMediaButton.SRCTypes.ExternalTcpCmd
            .SRC_Path = sPath
            .ThumbnailPath = "CMD"
            .VideoDestination = "CMD"
            ' The new button's playback settings are copied from the global clip-behaviour
            ' defaults, not from any existing button.
            .LoopMedia = glob_ProgramSettings.Clip_Behaviour.LoopMedia
            .TransitionName = glob_ProgramSettings.Clip_Behaviour.TransitionName
            .TransitionCurve = glob_ProgramSettings.Clip_Behaviour.TransitionCurve
            .TransitionDuration = glob_ProgramSettings.Clip_Behaviour.TransitionDuration
            .ClipStopMethod = glob_ProgramSettings.Clip_Behaviour.ClipStopMethod
        End With

        ' A new GUID is generated only when the button has no ButtonGUID yet.
        If NewBtn.ButtonGUID.Trim = "" Then
            NewBtn.ButtonGUID = Guid.NewGuid.ToString
        End If

        glob_ButtonAvailable(NewBtn, True)
        NewBtn = Nothing
    End Sub

    Private Function ConvertToBytes(Text As String, ByRef CMDBytes() As Byte) As Boolean
        Dim bResult As Boolean = True

        Try

            ' Encoding.ASCII replaces characters outside 0–127 with "?" (&H3F). A URL containing
            ' "é" is therefore stored with a question mark in its place.
            CMDBytes = System.Text.Encoding.ASCII.GetBytes(Text)

        Catch ex As Exception
            bResult = False
        End Try

        Return bResult
    End Function

    ''' <summary>
    ''' Parses space-separated hex bytes. For example, "10 ff 0d" gives {&amp;H10, &amp;HFF,
    ''' &amp;H0D}. It returns False for any token above FF and for an empty token from a doubled
    ''' space. Only a True result is used by the caller.
    ''' </summary>
    Private Function ConvertToHEXBytes(Text As String, ByRef CMDBytes() As Byte) As Boolean
        Dim bError As Boolean = False

        Dim bResult As Byte
        Dim bResult2 As Byte

        ' Any surrounding whitespace is trimmed and the text upper-cased before splitting. Only
        ' single spaces act as separators.
        Text = Text.Trim.ToUpper

        Dim sBytes As String() = Text.Split(" "c)

        If sBytes Is Nothing Then Return False
        If sBytes.Length < 1 Then Return False


        For Each val As String In sBytes
            ' The array grows by one element per token. The first token creates a one-element
            ' array, and each later token uses ReDim Preserve to extend it.
            If CMDBytes Is Nothing Then
                ReDim CMDBytes(0)
                CMDBytes(0) = 0

                Try
                    bResult = Convert.ToByte(Convert.ToInt32(val, 16))
                Catch ex As Exception
                    bError = True
                End Try
                ' On a bad token the loop stops early, leaving a zero in the slot just added. The
                ' caller never stores the array when the result is False, so that zero is
                ' harmless.
                If bError = True Then Exit For

                CMDBytes(0) = bResult

            Else
                ' ReDim Preserve takes an upper bound, so passing the current Length adds exactly
                ' one slot. For example, 2 elements become 3, and the new byte goes at index 2.
                ReDim Preserve CMDBytes(CMDBytes.Length)

                CMDBytes(CMDBytes.Length - 1) = 0

                Try
                    bResult2 = Convert.ToByte(Convert.ToInt32(val, 16))
                Catch ex As Exception
                    bError = True
                End Try
                If bError = True Then Exit For

                CMDBytes(CMDBytes.Length - 1) = bResult2

            End If
        Next

        If bError = True Then
            Return False
        Else
            Return True
        End If
    End Function


    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Dim FILE_CMD As New clsExternalTcpCmd

        Dim reader As IO.StreamReader = Nothing
        Dim serializer As XmlSerializer = Nothing

        Dim path As String = "D:\Clips\ExternalCmds\a.ext"

        If System.IO.File.Exists(path) Then
            Try
                serializer = New XmlSerializer(FILE_CMD.GetType())

                reader = New System.IO.StreamReader(path)
                FILE_CMD = DirectCast(serializer.Deserialize(reader), clsExternalTcpCmd)
                reader.Close()
                reader.Dispose()
            Catch ex As Exception
                If reader IsNot Nothing Then reader.Dispose()
                LOG.AddMSG("Error Deserializing SDI Settings: " + ex.Message, True)
            End Try
        End If

        reader = Nothing
        serializer = Nothing

        FILE_CMD = Nothing
    End Sub

    ''' <summary>
    ''' Returns silently on an empty or missing path. Without a successful load, the form keeps
    ''' whatever its controls already hold.
    ''' </summary>
    Public Sub LoadExisting(sPath As String)
        sPath = sPath.Trim

        If sPath = "" Then Exit Sub

        If System.IO.File.Exists(sPath) = False Then Exit Sub

        ' The path is recorded before deserializing, so even if reading fails, a later save still
        ' overwrites this file.
        sExistingFileLoaded = sPath
        Dim FILE_CMD As New clsExternalTcpCmd

        Dim reader As IO.StreamReader = Nothing
        Dim serializer As XmlSerializer = Nothing

        Try
            serializer = New XmlSerializer(FILE_CMD.GetType())

            reader = New System.IO.StreamReader(sPath)
            FILE_CMD = DirectCast(serializer.Deserialize(reader), clsExternalTcpCmd)
            reader.Close()
            reader.Dispose()
        Catch ex As Exception
            If reader IsNot Nothing Then reader.Dispose()
            LOG.AddMSG("Error Deserializing External Command: " + ex.Message, True)
            Exit Sub
        End Try

        If FILE_CMD Is Nothing Then Exit Sub

        'Check type
        If FILE_CMD.Protocol = clsExternalTcpCmd.ConnectionMethods.HTTP_GET Then
            rbtnHTTP.Checked = True
        Else
            If FILE_CMD.Protocol = clsExternalTcpCmd.ConnectionMethods.TCP Then
                rbtnTCP.Checked = True
            ElseIf FILE_CMD.Protocol = clsExternalTcpCmd.ConnectionMethods.UDP Then
                rbtnUDP.Checked = True
            End If
        End If

        ' These lines run after the radio button is set. For HTTP, the CheckedChanged handler has
        ' already cleared and disabled txtIP and txtIPPort, and the stored values are written back
        ' into the disabled boxes here.
        txtIP.Text = FILE_CMD.IPAddress.ToString
        txtIPPort.Text = FILE_CMD.IPPort.ToString
        txtPause.Text = FILE_CMD.msPauseBetweenCMDs.ToString

        Dim sText As String = ""
        Dim iCount As Integer = 0

        '//First Byte Array
        If FILE_CMD.Cmd1Bytes Is Nothing = False Then
            ' Which decoder runs depends on the radio button set just above. HTTP payloads come
            ' back as ASCII text and the others as hex, mirroring how btnSave_Click encoded them.
            If rbtnHTTP.Checked = True Then
                ByteArrayToCharacters(FILE_CMD.Cmd1Bytes, sText)
            Else
                ByteArrayToHexCharacters(FILE_CMD.Cmd1Bytes, sText)
            End If


            txtHEX1.Text = sText
        End If

        sText = ""
        iCount = 0

        If FILE_CMD.Cmd2Bytes Is Nothing = False Then
            If rbtnHTTP.Checked = True Then
                ByteArrayToCharacters(FILE_CMD.Cmd2Bytes, sText)
            Else
                ByteArrayToHexCharacters(FILE_CMD.Cmd2Bytes, sText)
            End If

            txtHEX2.Text = sText
        End If

        sText = ""
        iCount = 0

        If FILE_CMD.Cmd3Bytes Is Nothing = False Then
            If rbtnHTTP.Checked = True Then
                ByteArrayToCharacters(FILE_CMD.Cmd3Bytes, sText)
            Else
                ByteArrayToHexCharacters(FILE_CMD.Cmd3Bytes, sText)
            End If


            txtHEX3.Text = sText
        End If

        sText = ""
        iCount = 0


        If FILE_CMD.Cmd4Bytes Is Nothing = False Then
            If rbtnHTTP.Checked = True Then
                ByteArrayToCharacters(FILE_CMD.Cmd4Bytes, sText)
            Else
                ByteArrayToHexCharacters(FILE_CMD.Cmd4Bytes, sText)
            End If


            txtHEX4.Text = sText
        End If

        reader = Nothing
        serializer = Nothing

        FILE_CMD = Nothing
    End Sub

    Private Sub ByteArrayToHexCharacters(bArray() As Byte, ByRef sText As String)
        Dim bit As Byte
        Dim sTemp As String = ""
        Dim i As Integer = 0

        ' Hex() gives upper-case digits without padding, so single digits get a leading zero.
        ' Every byte except the first is preceded by one space. For example, {&H10, &HF, &HD}
        ' becomes "10 0F 0D", which ConvertToHEXBytes parses back to the same bytes. An empty
        ' array gives "".
        For Each bit In bArray
            If Hex(bit).ToString.Length = 1 Then
                If i = 0 Then
                    sTemp &= "0" & Hex(bit).ToString
                Else
                    sTemp &= " 0" & Hex(bit).ToString
                End If

            Else
                If i = 0 Then
                    sTemp &= Hex(bit).ToString
                Else
                    sTemp &= " " & Hex(bit).ToString
                End If
            End If
            i += 1
        Next

        sText = sTemp
    End Sub

    Private Sub ByteArrayToCharacters(b() As Byte, ByRef sText As String)
        ' Bytes above &H7F decode as "?", so such payloads do not survive an HTTP load and resave
        ' unchanged.
        sText = System.Text.Encoding.ASCII.GetString(b)
    End Sub

    ''' <summary>
    ''' One handler serves all three radio buttons, and it runs for both the button being unchecked
    ''' and the one being checked. It reads rbtnHTTP's state rather than sender, so both runs reach
    ''' the same result.
    ''' </summary>
    Private Sub rbtnTCP_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbtnTCP.CheckedChanged, rbtnUDP.CheckedChanged, rbtnHTTP.CheckedChanged
        If rbtnHTTP.Checked = True Then
            ' Switching to HTTP erases the address and port. Switching back to TCP or UDP
            ' re-enables the boxes but does not restore their text.
            txtIP.Text = ""
            txtIP.Enabled = False
            txtIPPort.Text = ""
            txtIPPort.Enabled = False

            lblDataHelp.Text = "NOTE: For HTTP GET, enter the full URL of the endpoint." & vbCrLf & " Example: http://www.server.com/service.php?val=123"
        Else
            txtIP.Enabled = True
            txtIPPort.Enabled = True

            lblDataHelp.Text = "NOTE: Data must be in HEX and each byte must be separated by a single SPACE character!" & vbCrLf & " Example: '10 FF 0D' "
        End If
    End Sub

End Class
