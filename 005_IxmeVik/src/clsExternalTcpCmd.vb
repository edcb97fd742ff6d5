' Builds the text commands of an external control protocol and holds the settings for sending
' them. Each builder in clsExternalControlProtocolCommandBuilder returns one self-contained
' command: two fixed prefix bytes that choose the action, then fields each ended by '*', then a
' closing ']' byte. The Request methods and BuildStopAudioCommand are fixed three-byte commands
' with no fields. The other builders read only the clsRemoteClipOption members their action needs
' and keep no state, so they can be called in any order. clsExternalTcpCmd is a separate
' serializable holder for address, port, pause, protocol and four raw command buffers.
Imports System.Text
''' <summary>
''' Most builders share one buffer pattern. They start with the prefix array, ReDim Preserve it to
''' make room for the UTF-8 field bytes, and copy those bytes in after the prefix. Then they grow
''' the array by one for ']'. Builders that need a file path return an empty result when it is
''' missing, so callers should check the result before sending it.
''' </summary>
Public Class clsExternalControlProtocolCommandBuilder

    ''' <summary>
    ''' A fixed command with no fields. It and the other Request methods differ only in their middle
    ''' byte.
    ''' </summary>
    Public Function RequestSurfaces() As String
        Dim myByte() As Byte = {91, 65, 93}
        ' ASCII decoding is enough here because every byte in the array is below 128.
        Return System.Text.Encoding.ASCII.GetString(myByte)
    End Function

    Public Function RequestClips() As String
        Dim myByte() As Byte = {91, 66, 93}
        Return System.Text.Encoding.ASCII.GetString(myByte)
    End Function

    Public Function RequestBugs() As String
        Dim myByte() As Byte = {91, 67, 93}
        Return System.Text.Encoding.ASCII.GetString(myByte)
    End Function

    Public Function RequestAudio() As String
        Dim myByte() As Byte = {91, 68, 93}
        Return System.Text.Encoding.ASCII.GetString(myByte)
    End Function
    Public Function RequestVideoPlaylist() As String
        Dim myByte() As Byte = {91, 71, 93}
        Return System.Text.Encoding.ASCII.GetString(myByte)
    End Function
    Public Function RequestBugPlaylist() As String
        Dim myByte() As Byte = {91, 70, 93}
        Return System.Text.Encoding.ASCII.GetString(myByte)
    End Function
    Public Function RequestAudioPlaylist() As String
        Dim myByte() As Byte = {91, 69, 93}
        Return System.Text.Encoding.ASCII.GetString(myByte)
    End Function

    Public Function RequestLinkItems() As String
        Dim myByte() As Byte = {91, 73, 93}
        Return System.Text.Encoding.ASCII.GetString(myByte)
    End Function

    Public Function RequestRunningItems() As String
        Dim myByte() As Byte = {91, 75, 93}
        Return System.Text.Encoding.ASCII.GetString(myByte)
    End Function

    ''' <summary>
    ''' Sends only target and layer: the trimmed surface name, or "0" when it is blank, then BG or
    ''' FG. sTargetSurfaceName must not be Nothing, because Trim is called on it.
    ''' </summary>
    Public Function BuildPlayNextClipCMD(clsClip As ucExternalCntrl_TCP.clsRemoteClipOption) As String
        Dim sbCMD As New System.Text.StringBuilder
        If clsClip.sTargetSurfaceName.Trim <> "" Then
            sbCMD.Append(clsClip.sTargetSurfaceName.Trim).Append("*")
        Else
            sbCMD.Append("0*")
        End If
        If clsClip.BGLayer Then sbCMD.Append("BG*") Else sbCMD.Append("FG*")

        ' Worked example: surface "S1" on the foreground gives "S1*FG*", which is 6 bytes. The
        ' array grows from 2 to 8 bytes with the text starting at index 2, then to 9 bytes with
        ' ']' last.
        Dim myByte() As Byte = {91, 57}
        ' ubCMD holds the last index, 1 for the prefix, so ubCMD + 1 is the first free slot. It is
        ' read again after every resize, since each ReDim moves the last index.
        Dim ubCMD As Integer = myByte.GetUpperBound(0)
        ' The UTF-8 bytes are read back as UTF-8, so a name holding "é" comes back unchanged.
        Dim spSetVBL As Byte() = System.Text.Encoding.UTF8.GetBytes(sbCMD.ToString)
        ' ReDim takes an upper bound, so ubCMD plus the length adds exactly that many slots;
        ' Preserve keeps the prefix bytes in place.
        ReDim Preserve myByte(ubCMD + spSetVBL.Length)
        spSetVBL.CopyTo(myByte, ubCMD + 1)
        ubCMD = myByte.GetUpperBound(0)
        ReDim Preserve myByte(ubCMD + 1)
        myByte(ubCMD + 1) = 93  ' ASCII CODE ]
        Return System.Text.Encoding.UTF8.GetString(myByte)
    End Function

    ''' <summary>
    ''' The field order is the format the receiver reads: path, surface or "0", BG/FG, transition
    ''' name, then T/F for Looping, AutoClose and AutoStart, a resize letter, and an optional tick
    ''' count. A FilePath of Nothing or "" gives "", because VB string comparison treats Nothing as
    ''' equal to "".
    ''' </summary>
    Public Function BuildPlayClipCMD(clsClip As ucExternalCntrl_TCP.clsRemoteClipOption) As String
        Dim sCMD As String = ""
        If clsClip.FilePath <> "" Then
            Dim sbCMD As New System.Text.StringBuilder

            sbCMD.Append(clsClip.FilePath).Append("*")
            If clsClip.sTargetSurfaceName.Trim <> "" Then
                sbCMD.Append(clsClip.sTargetSurfaceName.Trim).Append("*")
            Else
                sbCMD.Append("0*")
            End If
            If clsClip.BGLayer Then sbCMD.Append("BG*") Else sbCMD.Append("FG*")
            ' Field values are not escaped, so a '*' inside a transition name, path or surface
            ' name adds an extra separator to the command.
            sbCMD.Append(clsClip.TransitionName).Append("*")
            If clsClip.Looping Then sbCMD.Append("T*") Else sbCMD.Append("F*")
            If clsClip.AutoClose Then sbCMD.Append("T*") Else sbCMD.Append("F*")
            If clsClip.AutoStart Then sbCMD.Append("T*") Else sbCMD.Append("F*")
            ' Any resize value other than these three falls back to "S", the same letter that
            ' stretch sends.
            If clsClip.ResizeOption = ResizeToSurface.Stretch_To_Surface Then
                sbCMD.Append("S*")
            ElseIf clsClip.ResizeOption = ResizeToSurface.Zoom_To_Surface Then
                sbCMD.Append("Z*")
            ElseIf clsClip.ResizeOption = ResizeToSurface.Crop_To_Surface Then
                sbCMD.Append("C*")
            Else
                sbCMD.Append("S*")
            End If

            ' The tick count is appended only when it is positive, so zero or a negative value
            ' leaves the command one field shorter. For example, 5000 adds "5000*" after the
            ' resize letter.
            If clsClip.TimeOnTargetTicks > 0 Then sbCMD.Append(clsClip.TimeOnTargetTicks.ToString & "*")

            Dim myByte() As Byte = {91, 48}
            Dim ubCMD As Integer = myByte.GetUpperBound(0)
            Dim spSetVBL As Byte() = System.Text.Encoding.UTF8.GetBytes(sbCMD.ToString)
            ReDim Preserve myByte(ubCMD + spSetVBL.Length)
            spSetVBL.CopyTo(myByte, ubCMD + 1)
            ubCMD = myByte.GetUpperBound(0)
            ReDim Preserve myByte(ubCMD + 1)
            myByte(ubCMD + 1) = 93  ' ASCII CODE ]
            sCMD = System.Text.Encoding.UTF8.GetString(myByte)
        Else
            sCMD = ""
        End If
        Return sCMD
    End Function

    ''' <summary>
    ''' Here the transition name comes before the BG/FG field, the reverse of the clip command, and
    ''' there are no looping, auto or resize flags.
    ''' </summary>
    Public Function BuildPlayBugCMD(clsClip As ucExternalCntrl_TCP.clsRemoteClipOption) As String
        Dim sCMD As String = ""
        If clsClip.FilePath <> "" Then
            Dim sbCMD As New System.Text.StringBuilder
            sbCMD.Append(clsClip.FilePath).Append("*")
            If clsClip.sTargetSurfaceName.Trim <> "" Then
                sbCMD.Append(clsClip.sTargetSurfaceName.Trim).Append("*")
            Else
                sbCMD.Append("0*")
            End If
            sbCMD.Append(clsClip.TransitionName).Append("*")
            If clsClip.BGLayer Then sbCMD.Append("BG*") Else sbCMD.Append("FG*")

            Dim myByte() As Byte = {91, 49}
            Dim ubCMD As Integer = myByte.GetUpperBound(0)
            Dim spSetVBL As Byte() = System.Text.Encoding.UTF8.GetBytes(sbCMD.ToString)
            ReDim Preserve myByte(ubCMD + spSetVBL.Length)
            spSetVBL.CopyTo(myByte, ubCMD + 1)
            ubCMD = myByte.GetUpperBound(0)
            ReDim Preserve myByte(ubCMD + 1)
            myByte(ubCMD + 1) = 93  ' ASCII CODE ]
            sCMD = System.Text.Encoding.UTF8.GetString(myByte)
        Else
            sCMD = ""
        End If
        Return sCMD
    End Function
    ''' <summary>
    ''' No surface or layer is sent for audio, so sTargetSurfaceName and BGLayer are not read.
    ''' </summary>
    Public Function BuildPlayAudioCMD(clsClip As ucExternalCntrl_TCP.clsRemoteClipOption) As String
        Dim sCMD As String = ""
        'AUDIO|FilePath*Transition*Looping
        If clsClip.FilePath <> "" Then
            Dim sbCMD As New System.Text.StringBuilder
            sbCMD.Append(clsClip.FilePath).Append("*")
            ' The transition name is reduced to a flag. Any name holding FADE in any letter case,
            ' such as "CrossFade", sends T; every other name sends F. TransitionName must not be
            ' Nothing, because ToUpper is called on it.
            If clsClip.TransitionName.ToUpper.Contains("FADE") Then sbCMD.Append("T*") Else sbCMD.Append("F*")
            If clsClip.Looping Then sbCMD.Append("T*") Else sbCMD.Append("F*")
            Dim myByte() As Byte = {91, 50}
            Dim ubCMD As Integer = myByte.GetUpperBound(0)
            Dim spSetVBL As Byte() = System.Text.Encoding.UTF8.GetBytes(sbCMD.ToString)
            ReDim Preserve myByte(ubCMD + spSetVBL.Length)
            spSetVBL.CopyTo(myByte, ubCMD + 1)
            ubCMD = myByte.GetUpperBound(0)
            ReDim Preserve myByte(ubCMD + 1)
            myByte(ubCMD + 1) = 93  ' ASCII CODE ]
            sCMD = System.Text.Encoding.UTF8.GetString(myByte)
        Else
            sCMD = ""
        End If
        Return sCMD
    End Function

    ''' <summary>
    ''' Here a path that is Nothing, empty or only whitespace gives Nothing rather than "". The
    ''' command carries the path as its only field.
    ''' </summary>
    Public Function BuildLinkItemCMD(clsClip As ucExternalCntrl_TCP.clsRemoteClipOption) As String
        Dim sCMD As String

        If String.IsNullOrWhiteSpace(clsClip.FilePath) Then
            sCMD = Nothing
        Else
            Dim sbCMD As New System.Text.StringBuilder
            sbCMD.Append(clsClip.FilePath).Append("*")

            Dim myByte() As Byte = {91, 74} 'J
            Dim ubCMD As Integer = myByte.GetUpperBound(0)
            Dim spSetVBL As Byte() = System.Text.Encoding.UTF8.GetBytes(sbCMD.ToString)
            ReDim Preserve myByte(ubCMD + spSetVBL.Length)
            spSetVBL.CopyTo(myByte, ubCMD + 1)
            ubCMD = myByte.GetUpperBound(0)
            ReDim Preserve myByte(ubCMD + 1)
            myByte(ubCMD + 1) = 93  ' ASCII CODE ]
            sCMD = System.Text.Encoding.UTF8.GetString(myByte)
        End If
        Return sCMD
    End Function

    ''' <summary>
    ''' Sends the same fields as BuildPlayClipCMD up to the resize letter, without the AutoClose,
    ''' AutoStart or tick fields. An empty path returns Nothing, not "".
    ''' </summary>
    Public Function BuildPlayVideoPlaylistCMD(clsClip As ucExternalCntrl_TCP.clsRemoteClipOption) As String
        Dim sCMD As String

        If clsClip.FilePath <> "" Then
            Dim sbCMD As New System.Text.StringBuilder
            sbCMD.Append(clsClip.FilePath).Append("*")
            If clsClip.sTargetSurfaceName.Trim <> "" Then
                sbCMD.Append(clsClip.sTargetSurfaceName.Trim).Append("*")
            Else
                sbCMD.Append("0*")
            End If
            If clsClip.BGLayer Then sbCMD.Append("BG*") Else sbCMD.Append("FG*")
            sbCMD.Append(clsClip.TransitionName).Append("*")
            If clsClip.Looping Then sbCMD.Append("T*") Else sbCMD.Append("F*")
            If clsClip.ResizeOption = ResizeToSurface.Stretch_To_Surface Then
                sbCMD.Append("S*")
            ElseIf clsClip.ResizeOption = ResizeToSurface.Zoom_To_Surface Then
                sbCMD.Append("Z*")
            ElseIf clsClip.ResizeOption = ResizeToSurface.Crop_To_Surface Then
                sbCMD.Append("C*")
            Else
                sbCMD.Append("S*")
            End If
            Dim myByte() As Byte = {91, 51} 'ascii 3
            Dim ubCMD As Integer = myByte.GetUpperBound(0)
            Dim spSetVBL As Byte() = System.Text.Encoding.UTF8.GetBytes(sbCMD.ToString)
            ReDim Preserve myByte(ubCMD + spSetVBL.Length)
            spSetVBL.CopyTo(myByte, ubCMD + 1)
            ubCMD = myByte.GetUpperBound(0)
            ReDim Preserve myByte(ubCMD + 1)
            myByte(ubCMD + 1) = 93  ' ASCII CODE ]
            sCMD = System.Text.Encoding.UTF8.GetString(myByte)
        Else
            sCMD = Nothing
        End If
        Return sCMD
    End Function
    ''' <summary>
    ''' Fields run path, surface, transition, looping flag, then BG/FG, so the layer comes last
    ''' here, unlike the video builders.
    ''' </summary>
    Public Function BuildPlayBugPlaylistCMD(clsClip As ucExternalCntrl_TCP.clsRemoteClipOption) As String
        Dim sCMD As String = ""
        If clsClip.FilePath <> "" Then
            Dim sbCMD As New System.Text.StringBuilder
            sbCMD.Append(clsClip.FilePath).Append("*")
            If clsClip.sTargetSurfaceName.Trim <> "" Then
                sbCMD.Append(clsClip.sTargetSurfaceName.Trim).Append("*")
            Else
                sbCMD.Append("0*")
            End If

            sbCMD.Append(clsClip.TransitionName).Append("*")
            If clsClip.Looping Then sbCMD.Append("T*") Else sbCMD.Append("F*")
            If clsClip.BGLayer Then sbCMD.Append("BG*") Else sbCMD.Append("FG*")

            Dim myByte() As Byte = {91, 52} 'ascii 4
            Dim ubCMD As Integer = myByte.GetUpperBound(0)
            Dim spSetVBL As Byte() = System.Text.Encoding.UTF8.GetBytes(sbCMD.ToString)
            ReDim Preserve myByte(ubCMD + spSetVBL.Length)
            spSetVBL.CopyTo(myByte, ubCMD + 1)
            ubCMD = myByte.GetUpperBound(0)
            ReDim Preserve myByte(ubCMD + 1)
            myByte(ubCMD + 1) = 93  ' ASCII CODE ]
            sCMD = System.Text.Encoding.UTF8.GetString(myByte)
        Else
            sCMD = ""
        End If
        Return sCMD
    End Function

    ''' <summary>
    ''' Only the path and the looping flag are sent, so TransitionName, surface and layer are not
    ''' read.
    ''' </summary>
    Public Function BuildPlayAudioPlaylistCMD(clsClip As ucExternalCntrl_TCP.clsRemoteClipOption) As String
        Dim sCMD As String = ""
        'AUDIO|FilePath*Looping
        If clsClip.FilePath <> "" Then
            Dim sbCMD As New System.Text.StringBuilder
            sbCMD.Append(clsClip.FilePath).Append("*")
            If clsClip.Looping Then sbCMD.Append("T*") Else sbCMD.Append("F*")

            Dim myByte() As Byte = {91, 53} 'ascii 5
            Dim ubCMD As Integer = myByte.GetUpperBound(0)
            Dim spSetVBL As Byte() = System.Text.Encoding.UTF8.GetBytes(sbCMD.ToString)
            ReDim Preserve myByte(ubCMD + spSetVBL.Length)
            spSetVBL.CopyTo(myByte, ubCMD + 1)
            ubCMD = myByte.GetUpperBound(0)
            ReDim Preserve myByte(ubCMD + 1)
            myByte(ubCMD + 1) = 93  ' ASCII CODE ]
            sCMD = System.Text.Encoding.UTF8.GetString(myByte)
        Else
            sCMD = ""
        End If
        Return sCMD
    End Function

    ''' <summary>
    ''' Nothing is checked, so this always returns a command. The first field is the fixed text
    ''' "255". The surface name follows untrimmed, with no "0" fallback, then TargetVariable and the
    ''' optional positive tick count. sTargetSurfaceName must not be Nothing, because ToString is
    ''' called on it.
    ''' </summary>
    Public Function Build_PLAY_SynchPlaylist(clsClip As ucExternalCntrl_TCP.clsRemoteClipOption) As String
        Dim sbCMD As New System.Text.StringBuilder
        sbCMD.Append("255*")
        sbCMD.Append(clsClip.sTargetSurfaceName.ToString).Append("*")
        sbCMD.Append(clsClip.TargetVariable).Append("*")


        If clsClip.TimeOnTargetTicks > 0 Then sbCMD.Append(clsClip.TimeOnTargetTicks.ToString & "*")

        Dim myByte() As Byte = {91, 64}
        Dim ubCMD As Integer = myByte.GetUpperBound(0)
        Dim spSetVBL As Byte() = System.Text.Encoding.UTF8.GetBytes(sbCMD.ToString)
        ReDim Preserve myByte(ubCMD + spSetVBL.Length)
        spSetVBL.CopyTo(myByte, ubCMD + 1)
        ubCMD = myByte.GetUpperBound(0)
        ReDim Preserve myByte(ubCMD + 1)
        myByte(ubCMD + 1) = 93  ' ASCII CODE ]
        Return System.Text.Encoding.UTF8.GetString(myByte)
    End Function

    ''' <summary>
    ''' Carries only target and layer, the same fields as BuildPlayNextClipCMD under a different
    ''' prefix.
    ''' </summary>
    Public Function BuildStopVideoCMD(clsClip As ucExternalCntrl_TCP.clsRemoteClipOption) As String
        Dim sbCMD As New System.Text.StringBuilder
        If clsClip.sTargetSurfaceName.Trim <> "" Then
            sbCMD.Append(clsClip.sTargetSurfaceName.Trim).Append("*")
        Else
            sbCMD.Append("0*")
        End If
        If clsClip.BGLayer Then sbCMD.Append("BG*") Else sbCMD.Append("FG*")

        Dim myByte() As Byte = {91, 54} 'ascii 6
        Dim ubCMD As Integer = myByte.GetUpperBound(0)
        Dim spSetVBL As Byte() = System.Text.Encoding.UTF8.GetBytes(sbCMD.ToString)
        ReDim Preserve myByte(ubCMD + spSetVBL.Length)
        spSetVBL.CopyTo(myByte, ubCMD + 1)

        ubCMD = myByte.GetUpperBound(0)
        ReDim Preserve myByte(ubCMD + 1)
        myByte(ubCMD + 1) = 93  ' ASCII CODE ]
        Return System.Text.Encoding.UTF8.GetString(myByte)
    End Function

    ''' <summary>
    ''' Same fields and steps as BuildStopVideoCMD; only the second prefix byte differs.
    ''' </summary>
    Public Function BuildStopBugCMD(clsClip As ucExternalCntrl_TCP.clsRemoteClipOption) As String

        Dim sbCMD As New System.Text.StringBuilder
        If clsClip.sTargetSurfaceName.Trim <> "" Then
            sbCMD.Append(clsClip.sTargetSurfaceName.Trim).Append("*")
        Else
            sbCMD.Append("0*")
        End If
        If clsClip.BGLayer Then sbCMD.Append("BG*") Else sbCMD.Append("FG*")

        Dim myByte() As Byte = {91, 55} 'ascii 7
        Dim ubCMD As Integer = myByte.GetUpperBound(0)
        Dim spSetVBL As Byte() = System.Text.Encoding.UTF8.GetBytes(sbCMD.ToString)
        ReDim Preserve myByte(ubCMD + spSetVBL.Length)
        spSetVBL.CopyTo(myByte, ubCMD + 1)

        ubCMD = myByte.GetUpperBound(0)
        ReDim Preserve myByte(ubCMD + 1)
        myByte(ubCMD + 1) = 93  ' ASCII CODE ]
        Return System.Text.Encoding.UTF8.GetString(myByte)
    End Function

    ''' <summary>
    ''' Needs no clip options, because the command is fixed and has no fields.
    ''' </summary>
    Public Function BuildStopAudioCommand() As String

        Dim myByte() As Byte = {91, 56, 93} 'ascii 8
        Return System.Text.Encoding.ASCII.GetString(myByte)
    End Function

    ''' <summary>
    ''' Builds the bytes by hand rather than through a StringBuilder, writing 42 after each field.
    ''' It returns "" unless TargetVariable is numeric. And evaluates both sides, but the result
    ''' matches AndAlso because IsNumeric of "" or Nothing is False.
    ''' </summary>
    Public Function BuildSetVBLCMD(clsClip As ucExternalCntrl_TCP.clsRemoteClipOption) As String
        Dim sCMD As String
        If clsClip.TargetVariable <> "" And IsNumeric(clsClip.TargetVariable) Then
            ' The number is sent as its digit characters, so "12" gives two bytes. IsNumeric
            ' also accepts strings such as " 5" or "-1", which are sent as they are.
            Dim bVBL As Byte() = System.Text.Encoding.ASCII.GetBytes(clsClip.TargetVariable.ToString)
            ' Value and description are trimmed before encoding, so surrounding spaces never reach
            ' the command. Neither may be Nothing, since Trim is called on them.
            Dim spVBLname As Byte() = System.Text.Encoding.UTF8.GetBytes(clsClip.VariableDescription.Trim)
            Dim spVBLvalue As Byte() = System.Text.Encoding.UTF8.GetBytes(clsClip.VariableValue.Trim)
            Dim myByte() As Byte = {91, 80}
            Dim ubCMD As Integer = myByte.GetUpperBound(0)
            ' The array grows by exactly the digit count: for "12" it goes from 2 to 4 bytes, and
            ' the separator then makes 5.
            ReDim Preserve myByte(ubCMD + bVBL.Length)
            bVBL.CopyTo(myByte, ubCMD + 1)
            ubCMD = myByte.GetUpperBound(0)
            ReDim Preserve myByte(ubCMD + 1)
            ' 42 is the same '*' separator the other builders append as text. The fields have
            ' no names, so this order is the format: variable number, value, description, each
            ' followed by '*', then ']'.
            myByte(ubCMD + 1) = 42
            ubCMD = myByte.GetUpperBound(0)
            ReDim Preserve myByte(ubCMD + spVBLvalue.Length)
            spVBLvalue.CopyTo(myByte, ubCMD + 1)
            ubCMD = myByte.GetUpperBound(0)
            ReDim Preserve myByte(ubCMD + 1)
            myByte(ubCMD + 1) = 42
            ubCMD = myByte.GetUpperBound(0)
            ' An empty description adds no bytes, so two 42 separators end up side by side and the
            ' field count stays fixed.
            ReDim Preserve myByte(ubCMD + spVBLname.Length)
            spVBLname.CopyTo(myByte, ubCMD + 1)
            ubCMD = myByte.GetUpperBound(0)
            ReDim Preserve myByte(ubCMD + 1)
            myByte(ubCMD + 1) = 42
            ubCMD = myByte.GetUpperBound(0)
            ReDim Preserve myByte(ubCMD + 1)
            myByte(ubCMD + 1) = 93
            sCMD = System.Text.Encoding.ASCII.GetString(myByte)
        Else
            sCMD = ""
        End If
        Return sCMD
    End Function
    ''' <summary>
    ''' Takes the same inputs as BuildSetVBLCMD and returns "" under the same numeric check.
    ''' </summary>
    Public Function BuildSetBrightnessCMD(clsClip As ucExternalCntrl_TCP.clsRemoteClipOption) As String
        Dim sCMD As String
        If clsClip.TargetVariable <> "" And IsNumeric(clsClip.TargetVariable) Then
            ' This has the layout of BuildSetVBLCMD for a one-digit number and differs only in
            ' the second prefix byte.
            Dim bVBL As Byte = CByte(Asc(clsClip.TargetVariable.ToString))
            Dim spVBLname As Byte() = System.Text.Encoding.UTF8.GetBytes(clsClip.VariableDescription.Trim)
            Dim spVBLvalue As Byte() = System.Text.Encoding.UTF8.GetBytes(clsClip.VariableValue.Trim)
            Dim myByte() As Byte = {91, 81}
            Dim ubCMD As Integer = myByte.GetUpperBound(0)
            ReDim Preserve myByte(ubCMD + 1)
            ' Only one byte is written for the number. Asc takes the code of the first character,
            ' so "7" gives the byte for "7" and a longer value keeps only its first character.
            myByte(ubCMD + 1) = bVBL
            ubCMD = myByte.GetUpperBound(0)
            ReDim Preserve myByte(ubCMD + 1)
            myByte(ubCMD + 1) = 42
            ubCMD = myByte.GetUpperBound(0)
            ReDim Preserve myByte(ubCMD + spVBLvalue.Length)
            spVBLvalue.CopyTo(myByte, ubCMD + 1)
            ubCMD = myByte.GetUpperBound(0)
            ReDim Preserve myByte(ubCMD + 1)
            myByte(ubCMD + 1) = 42
            ubCMD = myByte.GetUpperBound(0)
            ReDim Preserve myByte(ubCMD + spVBLname.Length)
            spVBLname.CopyTo(myByte, ubCMD + 1)
            ubCMD = myByte.GetUpperBound(0)
            ReDim Preserve myByte(ubCMD + 1)
            myByte(ubCMD + 1) = 42
            ubCMD = myByte.GetUpperBound(0)
            ReDim Preserve myByte(ubCMD + 1)
            myByte(ubCMD + 1) = 93
            sCMD = System.Text.Encoding.ASCII.GetString(myByte)
        Else
            sCMD = ""
        End If
        Return sCMD
    End Function

    ''' <summary>
    ''' Sends a one-byte surface, then team, then name, each followed by 42, then ']'. It returns ""
    ''' when the surface name is empty or Nothing. HeadShotTeam and HeadShotName must not be
    ''' Nothing, because Trim is called on them.
    ''' </summary>
    Public Function BuildSetHeadShotCMD(clsClip As ucExternalCntrl_TCP.clsRemoteClipOption) As String
        Dim sCMD As String
        If clsClip.sTargetSurfaceName <> "" Then
            ' Only the first character of the surface name is used, in the same way as the number
            ' in BuildSetBrightnessCMD.
            Dim bSurface As Byte = CByte(Asc(clsClip.sTargetSurfaceName.ToString))
            Dim spHST As Byte() = System.Text.Encoding.UTF8.GetBytes(clsClip.HeadShotTeam.Trim)
            Dim spHSN As Byte() = System.Text.Encoding.UTF8.GetBytes(clsClip.HeadShotName.Trim)
            Dim myByte() As Byte = {91, 82}
            Dim ubCMD As Integer = myByte.GetUpperBound(0)
            ReDim Preserve myByte(ubCMD + 1)
            myByte(ubCMD + 1) = bSurface
            ubCMD = myByte.GetUpperBound(0)
            ReDim Preserve myByte(ubCMD + 1)
            myByte(ubCMD + 1) = 42
            ubCMD = myByte.GetUpperBound(0)
            ' An empty team adds no bytes, so the separators sit side by side and the name stays
            ' in the third position.
            ReDim Preserve myByte(ubCMD + spHST.Length)
            spHST.CopyTo(myByte, ubCMD + 1)
            ubCMD = myByte.GetUpperBound(0)
            ReDim Preserve myByte(ubCMD + 1)
            myByte(ubCMD + 1) = 42
            ubCMD = myByte.GetUpperBound(0)
            ReDim Preserve myByte(ubCMD + spHSN.Length)
            spHSN.CopyTo(myByte, ubCMD + 1)
            ubCMD = myByte.GetUpperBound(0)
            ReDim Preserve myByte(ubCMD + 1)
            myByte(ubCMD + 1) = 42
            ubCMD = myByte.GetUpperBound(0)
            ReDim Preserve myByte(ubCMD + 1)
            myByte(ubCMD + 1) = 93
            sCMD = System.Text.Encoding.ASCII.GetString(myByte)
        Else
            sCMD = ""
        End If
        Return sCMD
    End Function

End Class

''' <summary>
''' Holds where and how commands are sent, plus four raw command buffers. Because the class is
''' Serializable, all its fields are written when an instance is serialized, including the private
''' backing fields.
''' </summary>
<Serializable()> Public Class clsExternalTcpCmd
    ''' <summary>
    ''' Protocol stores one of these values; a new instance starts with TCP.
    ''' </summary>
    Public Enum ConnectionMethods
        TCP
        UDP
        HTTP_GET
    End Enum
    Private _IP As String = ""
    Private _Port As Integer = 0
    ''' <summary>
    ''' msPauseBetweenCMDs returns this default of 100 until a caller sets another value.
    ''' </summary>
    Private _Pause As Integer = 100

    ''' <summary>
    ''' Backs Protocol and can hold any ConnectionMethods value, not only TCP.
    ''' </summary>
    Private _UseTCP As ConnectionMethods = ConnectionMethods.TCP

    ''' <summary>
    ''' These public arrays have no initial value, so they stay Nothing until a caller assigns them.
    ''' </summary>
    Public Cmd1Bytes() As Byte
    Public Cmd2Bytes() As Byte
    Public Cmd3Bytes() As Byte
    Public Cmd4Bytes() As Byte

    ''' <summary>
    ''' The setters store values without checks, so an empty address, port 0 or a negative pause is
    ''' kept as given.
    ''' </summary>
    Public Property IPAddress() As String
        Get
            Return _IP
        End Get
        Set(ByVal Value As String)
            _IP = Value
        End Set
    End Property
    Public Property IPPort() As Integer
        Get
            Return _Port

        End Get
        Set(ByVal Value As Integer)
            _Port = Value
        End Set
    End Property
    Public Property msPauseBetweenCMDs() As Integer
        Get
            Return _Pause

        End Get
        Set(ByVal Value As Integer)
            _Pause = Value
        End Set
    End Property

    Public Property Protocol() As ConnectionMethods
        Get
            Return _UseTCP
        End Get
        Set(ByVal Value As ConnectionMethods)
            _UseTCP = Value
        End Set
    End Property

End Class
