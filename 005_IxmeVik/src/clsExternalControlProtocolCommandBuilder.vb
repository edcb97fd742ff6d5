''' <summary>
''' Builds command strings for an external control protocol, one method per command. Each string is
''' a two-byte header, a body and a closing byte 93. A body is a run of fields taken from a
''' clsRemoteClipOption, each ended by an asterisk, with booleans sent as T or F and the layer as BG
''' or FG. Request commands and the stop-audio command have no body. Play commands give an empty
''' string when FilePath is empty, except the video playlist, which gives Nothing, and the two Set
''' commands give an empty string unless TargetVariable is numeric. No state is kept, so the methods
''' may be called in any order.
''' </summary>
Public Class clsExternalControlProtocolCommandBuilder

    ''' <summary>
    ''' The three bytes are turned into text with ASCII, so the result is exactly three characters.
    ''' The other six Request methods and BuildStopAudioCommand differ only in the middle byte.
    ''' </summary>
    Public Function RequestSurfaces() As String
        Dim tmpARR() As Byte = {91, 65, 93}
        Return System.Text.Encoding.ASCII.GetString(tmpARR)
    End Function

    Public Function RequestClips() As String
        Dim tmpARR() As Byte = {91, 66, 93}
        Return System.Text.Encoding.ASCII.GetString(tmpARR)
    End Function

    Public Function RequestBugs() As String
        Dim tmpARR() As Byte = {91, 67, 93}
        Return System.Text.Encoding.ASCII.GetString(tmpARR)
    End Function

    Public Function RequestAudio() As String
        Dim tmpARR() As Byte = {91, 68, 93}
        Return System.Text.Encoding.ASCII.GetString(tmpARR)
    End Function

    ''' <summary>
    ''' Middle bytes do not follow declaration order: 71 here, 70 for the bug playlist and 69 for
    ''' the audio playlist. Copy the byte a command uses; don't derive it from the method's
    ''' position.
    ''' </summary>
    Public Function RequestVideoPlaylist() As String
        Dim tmpARR() As Byte = {91, 71, 93}
        Return System.Text.Encoding.ASCII.GetString(tmpARR)
    End Function

    Public Function RequestBugPlaylist() As String
        Dim tmpARR() As Byte = {91, 70, 93}
        Return System.Text.Encoding.ASCII.GetString(tmpARR)
    End Function

    Public Function RequestAudioPlaylist() As String
        Dim tmpARR() As Byte = {91, 69, 93}
        Return System.Text.Encoding.ASCII.GetString(tmpARR)
    End Function

    ''' <summary>
    ''' The body is only the surface and the layer. The surface name is trimmed, and a blank one is
    ''' sent as 0. sTargetSurfaceName must not be Nothing, because Trim is called on it.
    ''' </summary>
    Public Function BuildPlayNextClipCMD(ByVal clsClip As ucExternalCntrl_TCP.clsRemoteClipOption) As String

        Dim cmdToRtn As String = ""
        Dim tmpARR() As Byte

        If clsClip.sTargetSurfaceName.Trim <> "" Then
            cmdToRtn &= clsClip.sTargetSurfaceName.ToString.Trim & "*"
        Else
            cmdToRtn &= "0*"
        End If
        If clsClip.BGLayer = True Then
            cmdToRtn &= "BG*"
        Else
            cmdToRtn &= "FG*"
        End If

        ' Body "Main*BG*" (8 bytes): the header has upper bound 1, so the resize gives 1+8+1=10
        ' bytes and the body is copied from index 2. The upper bound is then 9, the array grows to
        ' 11, and index 10 gets 93. UTF-8 decoding returns the header, the body and the closing
        ' character unchanged.
        tmpARR = New Byte() {91, 57}
        Dim cur_bound_index As Integer
        Dim byDat() As Byte = System.Text.Encoding.UTF8.GetBytes(cmdToRtn)
        cur_bound_index = tmpARR.GetUpperBound(0)
        Array.Resize(tmpARR, cur_bound_index + byDat.Length + 1)
        byDat.CopyTo(tmpARR, cur_bound_index + 1)
        cur_bound_index = tmpARR.GetUpperBound(0)
        Array.Resize(tmpARR, cur_bound_index + 1 + 1)
        tmpARR(cur_bound_index + 1) = 93
        Return System.Text.Encoding.UTF8.GetString(tmpARR)

    End Function

    ''' <summary>
    ''' VB compares Nothing as equal to "", so a FilePath of Nothing also returns "". The field
    ''' order is path, surface, layer, transition, loop, auto-close, auto-start, resize. The
    ''' receiver reads fields by position, so this order must be kept.
    ''' </summary>
    Public Function BuildPlayClipCMD(ByVal clsClip As ucExternalCntrl_TCP.clsRemoteClipOption) As String
        If clsClip.FilePath <> "" Then
            Dim cmdToRtn As String = ""
            Dim tmpARR() As Byte

            cmdToRtn = clsClip.FilePath & "*"

            If clsClip.sTargetSurfaceName.Trim <> "" Then
                cmdToRtn &= clsClip.sTargetSurfaceName.ToString.Trim & "*"
            Else
                cmdToRtn &= "0*"
            End If
            If clsClip.BGLayer = True Then
                cmdToRtn &= "BG*"
            Else
                cmdToRtn &= "FG*"
            End If
            
            ' The transition is appended untrimmed. An empty or Nothing name still adds its
            ' asterisk, which keeps the later fields in their places.
            cmdToRtn &= clsClip.TransitionName & "*"
            ' The three flags that follow are loop, auto-close and auto-start, in that order, each
            ' sent as T or F.
            If clsClip.Looping = True Then
                cmdToRtn &= "T*"
            Else
                cmdToRtn &= "F*"
            End If
            If clsClip.AutoClose = True Then
                cmdToRtn &= "T*"
            Else
                cmdToRtn &= "F*"
            End If
            If clsClip.AutoStart = True Then
                cmdToRtn &= "T*"
            Else
                cmdToRtn &= "F*"
            End If

            ' Any resize value other than Zoom or Crop falls back to S, the same letter as
            ' stretch.
            If clsClip.ResizeOption = eResizeType.StretchOrSqueezeImageToFillFrameNOBars Then
                cmdToRtn &= "S*"
            ElseIf clsClip.ResizeOption = eResizeType.Zoom Then
                cmdToRtn &= "Z*"
            ElseIf clsClip.ResizeOption = eResizeType.Crop Then
                cmdToRtn &= "C*"
            Else
                cmdToRtn &= "S*"
            End If

            ' Example: path "a.mp4", blank surface, FG, "Cut", loop on, auto-close off, auto-start
            ' on, Zoom gives the body "a.mp4*0*FG*Cut*T*F*T*Z*" of 23 bytes. That makes 26 bytes
            ' with the header and the closing byte.
            tmpARR = New Byte() {91, 48}
            Dim cur_bound_index As Integer
            Dim byDat() As Byte = System.Text.Encoding.UTF8.GetBytes(cmdToRtn)
            cur_bound_index = tmpARR.GetUpperBound(0)
            Array.Resize(tmpARR, cur_bound_index + byDat.Length + 1)
            byDat.CopyTo(tmpARR, cur_bound_index + 1)
            cur_bound_index = tmpARR.GetUpperBound(0)
            Array.Resize(tmpARR, cur_bound_index + 1 + 1)
            tmpARR(cur_bound_index + 1) = 93
            Return System.Text.Encoding.UTF8.GetString(tmpARR)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Here the transition comes before the layer, the reverse of BuildPlayClipCMD. There are no
    ''' flags or resize field.
    ''' </summary>
    Public Function BuildPlayBugCMD(ByVal clsClip As ucExternalCntrl_TCP.clsRemoteClipOption) As String
        If clsClip.FilePath <> "" Then
            Dim cmdToRtn As String = ""
            Dim tmpARR() As Byte

            cmdToRtn = clsClip.FilePath & "*"

            If clsClip.sTargetSurfaceName.Trim <> "" Then
                cmdToRtn &= clsClip.sTargetSurfaceName.ToString.Trim & "*"
            Else
                cmdToRtn &= "0*"
            End If
            cmdToRtn &= clsClip.TransitionName & "*"
            If clsClip.BGLayer = True Then
                cmdToRtn &= "BG*"
            Else
                cmdToRtn &= "FG*"
            End If

            tmpARR = New Byte() {91, 49}
            Dim cur_bound_index As Integer
            Dim byDat() As Byte = System.Text.Encoding.UTF8.GetBytes(cmdToRtn)
            cur_bound_index = tmpARR.GetUpperBound(0)
            Array.Resize(tmpARR, cur_bound_index + byDat.Length + 1)
            byDat.CopyTo(tmpARR, cur_bound_index + 1)
            cur_bound_index = tmpARR.GetUpperBound(0)
            Array.Resize(tmpARR, cur_bound_index + 1 + 1)
            tmpARR(cur_bound_index + 1) = 93
            Return System.Text.Encoding.UTF8.GetString(tmpARR)
        Else
            Return ""
        End If
    End Function

    Public Function BuildPlayAudioCMD(ByVal clsClip As ucExternalCntrl_TCP.clsRemoteClipOption) As String
        If clsClip.FilePath <> "" Then
            Dim cmdToRtn As String = ""
            Dim tmpARR() As Byte

            cmdToRtn = clsClip.FilePath & "*"
            ' The fade flag is T when the upper-cased transition name contains FADE: "CrossFade"
            ' gives T and "Cut" gives F. TransitionName must not be Nothing, because ToUpper is
            ' called on it.
            If clsClip.TransitionName.ToUpper.Contains("FADE") Then
                cmdToRtn &= "T*"
            Else
                cmdToRtn &= "F*"
            End If
            If clsClip.Looping = True Then
                cmdToRtn &= "T*"
            Else
                cmdToRtn &= "F*"
            End If


            tmpARR = New Byte() {91, 50}
            Dim cur_bound_index As Integer
            Dim byDat() As Byte = System.Text.Encoding.UTF8.GetBytes(cmdToRtn)
            cur_bound_index = tmpARR.GetUpperBound(0)
            Array.Resize(tmpARR, cur_bound_index + byDat.Length + 1)
            byDat.CopyTo(tmpARR, cur_bound_index + 1)
            cur_bound_index = tmpARR.GetUpperBound(0)
            Array.Resize(tmpARR, cur_bound_index + 1 + 1)
            tmpARR(cur_bound_index + 1) = 93
            Return System.Text.Encoding.UTF8.GetString(tmpARR)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' The order is path, surface, layer, transition, loop, resize. There are no auto-close or
    ''' auto-start flags.
    ''' </summary>
    Public Function BuildPlayVideoPlaylistCMD(ByVal clsClip As ucExternalCntrl_TCP.clsRemoteClipOption) As String
        If clsClip.FilePath <> "" Then
            Dim cmdToRtn As String = ""
            Dim tmpARR() As Byte

            cmdToRtn = clsClip.FilePath & "*"

            If clsClip.sTargetSurfaceName.Trim <> "" Then
                cmdToRtn &= clsClip.sTargetSurfaceName.ToString.Trim & "*"
            Else
                cmdToRtn &= "0*"
            End If

            If clsClip.BGLayer = True Then
                cmdToRtn &= "BG*" 'Set BG
            Else
                cmdToRtn &= "FG*" 'Set FG
            End If

            cmdToRtn &= clsClip.TransitionName & "*" 'Set the Transition
            If clsClip.Looping = True Then
                cmdToRtn &= "T*" 'Set Loop to True
            Else
                cmdToRtn &= "F*" 'Set Loop to False
            End If

            If clsClip.ResizeOption = eResizeType.StretchOrSqueezeImageToFillFrameNOBars Then
                cmdToRtn &= "S*"
            ElseIf clsClip.ResizeOption = eResizeType.Zoom Then
                cmdToRtn &= "Z*"
            ElseIf clsClip.ResizeOption = eResizeType.Crop Then
                cmdToRtn &= "C*"
            Else
                cmdToRtn &= "S*"
            End If

            tmpARR = New Byte() {91, 51}
            Dim cur_bound_index As Integer
            Dim byDat() As Byte = System.Text.Encoding.UTF8.GetBytes(cmdToRtn)
            cur_bound_index = tmpARR.GetUpperBound(0)
            Array.Resize(tmpARR, cur_bound_index + byDat.Length + 1)
            byDat.CopyTo(tmpARR, cur_bound_index + 1)
            cur_bound_index = tmpARR.GetUpperBound(0)
            Array.Resize(tmpARR, cur_bound_index + 1 + 1)
            tmpARR(cur_bound_index + 1) = 93
            Return System.Text.Encoding.UTF8.GetString(tmpARR)
        Else
            ' This returns Nothing rather than "". A VB comparison with "" still matches it, but
            ' calling a member on the result throws.
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' The order is path, surface, transition, loop, layer, so the layer comes last here.
    ''' </summary>
    Public Function BuildPlayBugPlaylistCMD(ByVal clsClip As ucExternalCntrl_TCP.clsRemoteClipOption) As String
        If clsClip.FilePath <> "" Then
            Dim cmdToRtn As String = ""
            Dim tmpARR() As Byte

            cmdToRtn = clsClip.FilePath & "*"

            If clsClip.sTargetSurfaceName.Trim <> "" Then
                cmdToRtn &= clsClip.sTargetSurfaceName.ToString.Trim & "*"
            Else
                cmdToRtn &= "0*"
            End If

            cmdToRtn &= clsClip.TransitionName & "*" 'Set the Transition
            If clsClip.Looping = True Then
                cmdToRtn &= "T*" 'Set Loop to True
            Else
                cmdToRtn &= "F*" 'Set Loop to False
            End If

            If clsClip.BGLayer = True Then
                cmdToRtn &= "BG*" 'Set BG
            Else
                cmdToRtn &= "FG*" 'Set FG
            End If

            tmpARR = New Byte() {91, 52}
            Dim cur_bound_index As Integer
            Dim byDat() As Byte = System.Text.Encoding.UTF8.GetBytes(cmdToRtn)
            cur_bound_index = tmpARR.GetUpperBound(0)
            Array.Resize(tmpARR, cur_bound_index + byDat.Length + 1)
            byDat.CopyTo(tmpARR, cur_bound_index + 1)
            cur_bound_index = tmpARR.GetUpperBound(0)
            Array.Resize(tmpARR, cur_bound_index + 1 + 1)
            tmpARR(cur_bound_index + 1) = 93
            Return System.Text.Encoding.UTF8.GetString(tmpARR)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Only the path and the loop flag are sent. There is no surface, layer or transition.
    ''' </summary>
    Public Function BuildPlayAudioPlaylistCMD(ByVal clsClip As ucExternalCntrl_TCP.clsRemoteClipOption) As String
        If clsClip.FilePath <> "" Then
            Dim cmdToRtn As String = ""
            Dim tmpARR() As Byte

            cmdToRtn = clsClip.FilePath & "*"
            If clsClip.Looping = True Then
                cmdToRtn &= "T*" 'Set Loop to True
            Else
                cmdToRtn &= "F*" 'Set Loop to False
            End If


            tmpARR = New Byte() {91, 53}
            Dim cur_bound_index As Integer
            Dim byDat() As Byte = System.Text.Encoding.UTF8.GetBytes(cmdToRtn)
            cur_bound_index = tmpARR.GetUpperBound(0)
            Array.Resize(tmpARR, cur_bound_index + byDat.Length + 1)
            byDat.CopyTo(tmpARR, cur_bound_index + 1)
            cur_bound_index = tmpARR.GetUpperBound(0)
            Array.Resize(tmpARR, cur_bound_index + 1 + 1)
            tmpARR(cur_bound_index + 1) = 93
            Return System.Text.Encoding.UTF8.GetString(tmpARR)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' There is no FilePath check, so a command is always built. The first field is always 255. The
    ''' surface name is neither trimmed nor replaced by 0 when blank, and ToString on a Nothing name
    ''' throws.
    ''' </summary>
    Public Function Build_PLAY_SynchPlaylist(ByVal clsClip As ucExternalCntrl_TCP.clsRemoteClipOption) As String

        Dim cmdToRtn As String = ""
        Dim tmpARR() As Byte
        cmdToRtn = "255*"
        cmdToRtn &= clsClip.sTargetSurfaceName.ToString & "*" 'Set the Surface Name
        cmdToRtn &= clsClip.TargetVariable & "*" 'Set the Variable to Monitor


        tmpARR = New Byte() {91, 64}
        Dim cur_bound_index As Integer
        Dim byDat() As Byte = System.Text.Encoding.UTF8.GetBytes(cmdToRtn)
        cur_bound_index = tmpARR.GetUpperBound(0)
        Array.Resize(tmpARR, cur_bound_index + byDat.Length + 1)
        byDat.CopyTo(tmpARR, cur_bound_index + 1)
        cur_bound_index = tmpARR.GetUpperBound(0)
        Array.Resize(tmpARR, cur_bound_index + 1 + 1)
        tmpARR(cur_bound_index + 1) = 93
        Return System.Text.Encoding.UTF8.GetString(tmpARR)

    End Function

    ''' <summary>
    ''' The body is the same as in BuildPlayNextClipCMD; only the second header byte differs, 54
    ''' here against 57 there.
    ''' </summary>
    Public Function BuildStopVideoCMD(ByVal clsClip As ucExternalCntrl_TCP.clsRemoteClipOption) As String

        Dim cmdToRtn As String = ""
        Dim tmpARR() As Byte
        If clsClip.sTargetSurfaceName.Trim <> "" Then
            cmdToRtn &= clsClip.sTargetSurfaceName.ToString.Trim & "*"
        Else
            cmdToRtn &= "0*"
        End If
        If clsClip.BGLayer = True Then
            cmdToRtn &= "BG*"
        Else
            cmdToRtn &= "FG*"
        End If

        tmpARR = New Byte() {91, 54}
        Dim cur_bound_index As Integer
        Dim byDat() As Byte = System.Text.Encoding.UTF8.GetBytes(cmdToRtn)
        cur_bound_index = tmpARR.GetUpperBound(0)
        Array.Resize(tmpARR, cur_bound_index + byDat.Length + 1)
        byDat.CopyTo(tmpARR, cur_bound_index + 1)
        cur_bound_index = tmpARR.GetUpperBound(0)
        Array.Resize(tmpARR, cur_bound_index + 1 + 1)
        tmpARR(cur_bound_index + 1) = 93
        Return System.Text.Encoding.UTF8.GetString(tmpARR)

    End Function

    ''' <summary>
    ''' Same body as BuildStopVideoCMD; only the second header byte, 55, tells them apart.
    ''' </summary>
    Public Function BuildStopBugCMD(ByVal clsClip As ucExternalCntrl_TCP.clsRemoteClipOption) As String

        Dim cmdToRtn As String = ""
        Dim tmpARR() As Byte

        If clsClip.sTargetSurfaceName.Trim <> "" Then
            cmdToRtn &= clsClip.sTargetSurfaceName.ToString.Trim & "*"
        Else
            cmdToRtn &= "0*"
        End If
        If clsClip.BGLayer = True Then
            cmdToRtn &= "BG*"
        Else
            cmdToRtn &= "FG*"
        End If

        tmpARR = New Byte() {91, 55}
        Dim cur_bound_index As Integer
        Dim byDat() As Byte = System.Text.Encoding.UTF8.GetBytes(cmdToRtn)
        cur_bound_index = tmpARR.GetUpperBound(0)
        Array.Resize(tmpARR, cur_bound_index + byDat.Length + 1)
        byDat.CopyTo(tmpARR, cur_bound_index + 1)
        cur_bound_index = tmpARR.GetUpperBound(0)
        Array.Resize(tmpARR, cur_bound_index + 1 + 1)
        tmpARR(cur_bound_index + 1) = 93
        Return System.Text.Encoding.UTF8.GetString(tmpARR)
    End Function

    ''' <summary>
    ''' A fixed three-byte command with no body; it takes no clip options.
    ''' </summary>
    Public Function BuildStopAudioCommand() As String
        Dim tmpARR() As Byte = {91, 56, 93}
        Return System.Text.Encoding.ASCII.GetString(tmpARR)
    End Function


    ''' <summary>
    ''' Builds a command only when TargetVariable is non-empty and numeric; otherwise returns "".
    ''' The body is built as raw bytes: the ID digits, the value and the description, each followed by
    ''' byte 42, then 93. VariableValue and VariableDescription must not be Nothing.
    ''' </summary>
    Public Function BuildSetVBLCMD(ByVal clsClip As ucExternalCntrl_TCP.clsRemoteClipOption) As String
        ' And evaluates both sides. IsNumeric also accepts forms such as "-1" or "1.5", and their
        ' characters are sent as they stand.
        If clsClip.TargetVariable <> "" And IsNumeric(clsClip.TargetVariable) = True Then
            ' The ID is sent as its digit characters, so "1" gives the single byte 49 and "12" gives two bytes.
            Dim intID() As Byte = System.Text.Encoding.UTF8.GetBytes(clsClip.TargetVariable.ToString)
            Dim tmpStr() As Byte = System.Text.Encoding.UTF8.GetBytes(clsClip.VariableDescription.Trim)
            Dim tmpVal() As Byte = System.Text.Encoding.UTF8.GetBytes(clsClip.VariableValue.Trim)

            ' Each resize step below works the same way: take the current upper bound, grow the
            ' array by the length of the next part, and write that part just after the old end.
            Dim tmpARR() As Byte = {91, 80}
            Dim cur_bound_index As Integer

            cur_bound_index = tmpARR.GetUpperBound(0)
            Array.Resize(tmpARR, cur_bound_index + intID.Length + 1)
            intID.CopyTo(tmpARR, cur_bound_index + 1)

            cur_bound_index = tmpARR.GetUpperBound(0)
            Array.Resize(tmpARR, cur_bound_index + 1 + 1)
            tmpARR(cur_bound_index + 1) = 42

            cur_bound_index = tmpARR.GetUpperBound(0)
            Array.Resize(tmpARR, cur_bound_index + tmpVal.Length + 1)
            tmpVal.CopyTo(tmpARR, cur_bound_index + 1)

            cur_bound_index = tmpARR.GetUpperBound(0)
            Array.Resize(tmpARR, cur_bound_index + 1 + 1)
            tmpARR(cur_bound_index + 1) = 42

            cur_bound_index = tmpARR.GetUpperBound(0)
            Array.Resize(tmpARR, cur_bound_index + tmpStr.Length + 1)
            tmpStr.CopyTo(tmpARR, cur_bound_index + 1)


            cur_bound_index = tmpARR.GetUpperBound(0)
            Array.Resize(tmpARR, cur_bound_index + 1 + 1)
            tmpARR(cur_bound_index + 1) = 42

            cur_bound_index = tmpARR.GetUpperBound(0)
            Array.Resize(tmpARR, cur_bound_index + 1 + 1)
            tmpARR(cur_bound_index + 1) = 93

            ' ASCII decoding turns every byte above 127 into "?", so an "é" in the value or
            ' description comes out as "??". Example: ID "12", value "5", description "x" gives
            ' 2+2+1+1+1+1+1+1 = 10 bytes.
            Return System.Text.Encoding.ASCII.GetString(tmpARR)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Same checks as BuildSetVBLCMD and the same byte layout for a one-digit ID; only the second header byte differs.
    ''' </summary>
    Public Function BuildSetBrightnessCMD(ByVal clsClip As ucExternalCntrl_TCP.clsRemoteClipOption) As String
        If clsClip.TargetVariable <> "" And IsNumeric(clsClip.TargetVariable) = True Then
            ' Asc takes the code of the first character only, so the ID is always a single byte
            ' whatever the length of TargetVariable.
            Dim intID As Byte = Asc(clsClip.TargetVariable.ToString)
            Dim tmpStr() As Byte = System.Text.Encoding.UTF8.GetBytes(clsClip.VariableDescription.Trim)
            Dim tmpVal() As Byte = System.Text.Encoding.UTF8.GetBytes(clsClip.VariableValue.Trim)

            Dim tmpARR() As Byte = {91, 81}
            Dim cur_bound_index As Integer

            cur_bound_index = tmpARR.GetUpperBound(0)
            Array.Resize(tmpARR, cur_bound_index + 1 + 1)
            tmpARR(cur_bound_index + 1) = intID

            cur_bound_index = tmpARR.GetUpperBound(0)
            Array.Resize(tmpARR, cur_bound_index + 1 + 1)
            tmpARR(cur_bound_index + 1) = 42

            cur_bound_index = tmpARR.GetUpperBound(0)
            Array.Resize(tmpARR, cur_bound_index + tmpVal.Length + 1)
            tmpVal.CopyTo(tmpARR, cur_bound_index + 1)

            cur_bound_index = tmpARR.GetUpperBound(0)
            Array.Resize(tmpARR, cur_bound_index + 1 + 1)
            tmpARR(cur_bound_index + 1) = 42

            cur_bound_index = tmpARR.GetUpperBound(0)
            Array.Resize(tmpARR, cur_bound_index + tmpStr.Length + 1)
            tmpStr.CopyTo(tmpARR, cur_bound_index + 1)

            cur_bound_index = tmpARR.GetUpperBound(0)
            Array.Resize(tmpARR, cur_bound_index + 1 + 1)
            tmpARR(cur_bound_index + 1) = 42

            cur_bound_index = tmpARR.GetUpperBound(0)
            Array.Resize(tmpARR, cur_bound_index + 1 + 1)
            tmpARR(cur_bound_index + 1) = 93

            ' As in BuildSetVBLCMD, non-ASCII bytes from the value or description decode as "?".
            Return System.Text.Encoding.ASCII.GetString(tmpARR)
        Else
            Return ""
        End If
    End Function
End Class
