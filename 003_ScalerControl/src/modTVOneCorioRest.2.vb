' Moves and resizes a named scaler window from one JSON command-line argument that gives its
' top-left corner and size. Main logs in over a raw TCP text session, reads the window's current
' centre and size, and has AnimateWindow turn the gap into about forty batch commands that
' CLI_SET_WindowStatus sends 25 ms apart. When the argument names a preset (pset) but yields no
' window place, Main instead posts a preset load to the scaler's HTTP API. ArgValues and the
' single TcpClient are module state shared by every CLI and REST helper, so ConvertArgsToSettings
' must fill ArgValues before any connection or request. A text log on drive C is deleted at start
' and appended to throughout.
Imports Newtonsoft.Json
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Module modTVOneCorioRest

#Region "MAIN"
Public Sub Main()
    ' Deleting the log first means the file holds only this run's lines, since LOG always appends.
    LOG_CLEAR()

    ' GetCommandLineArgs puts the program path at index 0, so the JSON argument is found by
    ' scanning the array rather than by position.
    Dim sArgs() As String = Environment.GetCommandLineArgs()
    Dim TV1DesiredWindow As New clsCorioWindowAPI
    ' ArgValues is passed ByRef, so the deserialized settings replace the module field even when
    ' this returns False; the preset branch below relies on that.
    If ConvertArgsToSettings(sArgs, ArgValues, TV1DesiredWindow) Then
        Dim sCurrentStatusJSON As String = ""


        If CLI_LogIn() Then
            If CLI_GET_WindowStatus(sCurrentStatusJSON) Then
                ' A True from CLI_GET_WindowStatus only means some reply text arrived; the four
                ' Can* values are checked for emptiness later in AnimateWindow.
                If Not sCurrentStatusJSON = "" Then
                    Dim TV1CurrentWindow As New clsCorioWindowAPI
                    ' The Boolean result is not used; any property the reply lacks is left empty,
                    ' and AnimateWindow then exits without adding commands, so nothing is sent.
                    Convert_CLIStatusToObject(sCurrentStatusJSON, TV1CurrentWindow)
                    Dim CMDs_CLI As New List(Of String)

                    ' UseJSON is False here, so the list gets CLI batch text rather than JSON
                    ' bodies.
                    AnimateWindow(TV1CurrentWindow, TV1DesiredWindow, CMDs_CLI, False)

                    ' CLI_SET_WindowStatus returns False and sends nothing for an empty list,
                    ' which is what happens when no property differs or a value was missing.
                    CLI_SET_WindowStatus(CMDs_CLI)
                End If
            Else
                Console.WriteLine("GET Window Status Failed")
            End If

            ' Logout is sent only after a successful login, on the same connection the window
            ' commands used.
            CLI_LogOut()
        End If
    ElseIf ArgValues.pset <> "" Then
        ' The main program's scaler call names a preset (clsScalerInfo) and no window place: the scaler loads it.
        sURL = "http://" & ArgValues.IP & "/api/LoadPreset"
        ' The whole settings object is serialized as the POST body, so the scaler receives IP,
        ' credentials and pset together.
        POST_LoadPreset(New List(Of String) From {JsonConvert.SerializeObject(ArgValues)})
    Else
        Dim sMsg As String = "Missing or improperly formatted arguments"
        Console.WriteLine(sMsg)
        LOG(sMsg)
        ' Printed after the error as an example of the expected argument: single-quoted JSON,
        ' which Json.NET's reader accepts, naming IP, window, credentials and the four corner and
        ' size values as strings.
        sMsg = "{'IP':'192.168.86.23','WindowName':'Window1','sUsername':'admin','sPassword':'adminpw','sX':'100','sY':'0','sWidth':'320','sHeight':'180'}"
        Console.WriteLine(sMsg)
        LOG(sMsg)
    End If

    ' Runs on every branch, including the preset and error ones where no socket was opened;
    ' CLI_CloseClient does nothing when the client was never created.
    CLI_CloseClient()
    Console.WriteLine("END")
End Sub

''' <summary>
''' Each line is prefixed with seconds since midnight and a "&gt;"; the file is opened and closed on
''' every call, so lines survive an abrupt exit.
''' </summary>
Private Sub LOG(ByVal sMSG As String)
    Using f As New FileStream("C:\TVone_API_Log.txt", FileMode.Append)
        Using w As New StreamWriter(f)
            w.WriteLine(Now.TimeOfDay.TotalSeconds & ">" & sMSG)
        End Using
    End Using
End Sub
Private Sub LOG_CLEAR()
    If File.Exists("C:\TVone_API_Log.txt") Then
        File.Delete("C:\TVone_API_Log.txt")
    End If
End Sub

''' <summary>
''' Builds one command per 25 ms frame that moves the window from CurrentWindow to DesiredWindow
''' over about one second, then always appends the exact target as the last command. CurrentWindow
''' is stepped in place while the list is built. Nothing is added if any of the eight values is
''' empty or if all four deltas are zero.
''' </summary>
Private Sub AnimateWindow(ByVal CurrentWindow As clsCorioWindowAPI, ByVal DesiredWindow As clsCorioWindowAPI, ByRef CMDs As List(Of String), ByVal UseJSON As Boolean)
    Dim AnimationTime As Integer = 1000
    Dim SleepTime As Integer = MySleepTime
    ' VB's / gives a Double and the Integer assignment converts it: 1000 / 25 = 40 frames, of
    ' which 39 are intermediate and the 40th is the target.
    Dim TotalSteps As Integer = AnimationTime / SleepTime
    Debug.Print("AnimateWindow @ " & Now.Ticks.ToString)
    ' Nothing and "" compare equal here, so a value SplitByEqual returned as Nothing also stops
    ' the animation.
    If CurrentWindow.CanXCentre = "" Or CurrentWindow.CanYCentre = "" Or CurrentWindow.CanHeight = "" Or CurrentWindow.CanWidth = "" Then
        Exit Sub
    End If
    If DesiredWindow.CanXCentre = "" Or DesiredWindow.CanYCentre = "" Or DesiredWindow.CanHeight = "" Or DesiredWindow.CanWidth = "" Then
        Exit Sub
    End If


    'Figure out how much XY will travel with each step
    LOG("Current Window: X=" & CurrentWindow.CanXCentre & " Y=" & CurrentWindow.CanYCentre & " W=" & CurrentWindow.CanWidth & " H=" & CurrentWindow.CanHeight)
    LOG("Desired Window: X=" & DesiredWindow.CanXCentre & " Y=" & DesiredWindow.CanYCentre & " W=" & DesiredWindow.CanWidth & " H=" & DesiredWindow.CanHeight)
    Dim iCurrentDelta_X As Integer = CType(DesiredWindow.CanXCentre, Integer) - CType(CurrentWindow.CanXCentre, Integer)
    Dim mCurrentStepX As Decimal
    ' The step is a Decimal fraction of the delta: X centre 100 to 500 gives 400 / 40 = 10 per
    ' frame.
    mCurrentStepX = CType(iCurrentDelta_X / TotalSteps, Decimal)
    ' A delta smaller than the frame count would give a step under 1, so it is forced to a whole
    ' pixel of the right sign. A zero delta becomes +1, but the move test in the loop then never
    ' passes, so that axis stays put.
    If Math.Abs(iCurrentDelta_X) < TotalSteps Then
        If mCurrentStepX < 0 Then
            mCurrentStepX = -1
        Else
            mCurrentStepX = 1
        End If
    End If
    LOG("StepX = " & mCurrentStepX.ToString)

    Dim iCurrentDelta_Y As Integer = CType(DesiredWindow.CanYCentre, Integer) - CType(CurrentWindow.CanYCentre, Integer)
    Dim mCurrentStepY As Decimal
    mCurrentStepY = CType(iCurrentDelta_Y / TotalSteps, Decimal)
    If Math.Abs(iCurrentDelta_Y) < TotalSteps Then
        If mCurrentStepY < 0 Then
            mCurrentStepY = -1
        Else
            mCurrentStepY = 1
        End If
    End If
    LOG("StepY = " & mCurrentStepY.ToString)

    Dim iCurrentDelta_W As Integer = CType(DesiredWindow.CanWidth, Integer) - CType(CurrentWindow.CanWidth, Integer)
    Dim mCurrentStepW As Decimal
    mCurrentStepW = CType(iCurrentDelta_W / TotalSteps, Decimal)
    If Math.Abs(iCurrentDelta_W) < TotalSteps Then
        If mCurrentStepW < 0 Then
            mCurrentStepW = -1
        Else
            mCurrentStepW = 1
        End If
    End If
    LOG("StepW = " & mCurrentStepW.ToString)

    Dim iCurrentDelta_H As Integer = CType(DesiredWindow.CanHeight, Integer) - CType(CurrentWindow.CanHeight, Integer)
    Dim mCurrentStepH As Decimal
    mCurrentStepH = CType(iCurrentDelta_H / TotalSteps, Decimal)
    If Math.Abs(iCurrentDelta_H) < TotalSteps Then
        If mCurrentStepH < 0 Then
            mCurrentStepH = -1
        Else
            mCurrentStepH = 1
        End If
    End If
    LOG("StepH = " & mCurrentStepH.ToString)


    ' When nothing changes no commands are produced, so Main sends nothing rather than re-sending
    ' the current place.
    If (iCurrentDelta_X = 0 And iCurrentDelta_Y = 0 And iCurrentDelta_W = 0 And iCurrentDelta_H = 0) Then
        Exit Sub
    End If

    ' Frames 1 to 39; the final target command is appended after the loop.
    For currentStep As Integer = 1 To TotalSteps - 1
        Dim s As String = ""

        ' An axis advances only while it would still be more than one step from the target.
        ' Tracing 100 to 500 with step 10: frames 1 to 38 bring X to 480, frame 39 sees a gap of
        ' 10, not more than 10, and holds, then the final command jumps to 500. For 100 to 105
        ' with step 1 it goes 101, 102, 103 and holds there.
        If Math.Abs((CType(DesiredWindow.CanXCentre, Integer)) - ((CType(CurrentWindow.CanXCentre, Integer)) + mCurrentStepX)) > Math.Abs(mCurrentStepX) Then
            ' Convert.ToInt32 rounds a Decimal half to even, so a step of 2.5 (delta 100) moves 2
            ' per frame while the test above still compares against 2.5; the remaining gap is
            ' closed by the final command.
            CurrentWindow.CanXCentre = CType(CurrentWindow.CanXCentre, Double) + Convert.ToInt32(mCurrentStepX)
        End If
        If Math.Abs((CType(DesiredWindow.CanYCentre, Integer)) - ((CType(CurrentWindow.CanYCentre, Integer)) + mCurrentStepY)) > Math.Abs(mCurrentStepY) Then
            CurrentWindow.CanYCentre = CType(CurrentWindow.CanYCentre, Double) + Convert.ToInt32(mCurrentStepY)
        End If
        If Math.Abs((CType(DesiredWindow.CanWidth, Integer)) - ((CType(CurrentWindow.CanWidth, Integer)) + mCurrentStepW)) > Math.Abs(mCurrentStepW) Then
            CurrentWindow.CanWidth = CType(CurrentWindow.CanWidth, Double) + Convert.ToInt32(mCurrentStepW)
        End If
        If Math.Abs((CType(DesiredWindow.CanHeight, Integer)) - ((CType(CurrentWindow.CanHeight, Integer)) + mCurrentStepH)) > Math.Abs(mCurrentStepH) Then
            CurrentWindow.CanHeight = CType(CurrentWindow.CanHeight, Double) + Convert.ToInt32(mCurrentStepH)
        End If

        ' Each frame sends the full rectangle, not only the axes that moved, so frames where every
        ' axis holds still produce identical commands.
        If UseJSON Then
            s = ConvertAPIRectangleToJSON(CurrentWindow)
        Else
            s = ConvertAPIRectangleToCLIBatch(ArgValues.WindowName, CurrentWindow)
        End If
        Console.WriteLine("Add CMD #" & currentStep & s)
        LOG(s)

        CMDs.Add(s)
    Next

    ' The last command carries the exact desired values, so rounding and held frames never leave
    ' the window short of its target.
    If UseJSON Then
        CMDs.Add(ConvertAPIRectangleToJSON(DesiredWindow))
    Else
        CMDs.Add(ConvertAPIRectangleToCLIBatch(ArgValues.WindowName, DesiredWindow))
    End If

End Sub



''' <summary>
''' Builds sample settings, serializes them, and deserializes the text back with the same serializer
''' settings ConvertArgsToSettings uses, printing the JSON to the debug output.
''' </summary>
Private Sub BuildTestARG()
    Dim TempProcessor As New clsTVOne_Corio
    With TempProcessor
        .IP = "192.168.86.25"
        .sWidth = 800
        .sHeight = 400
        .sX = 100
        .sY = 100
        .WindowName = "Window1"
        .sUsername = "admin"
        .sPassword = "adminpw"
    End With
    Dim s As String = JsonConvert.SerializeObject(TempProcessor)
    Debug.Print(s)

    Dim t As New clsTVOne_Corio
    Dim settings As New JsonSerializerSettings()
    With settings
        .FloatFormatHandling = FloatFormatHandling.String
        .Formatting = Formatting.None
    End With
    ' The target type comes from t.GetType(), so the result is a new settings object of the same
    ' type.
    t = DirectCast(JsonConvert.DeserializeObject(s, t.GetType(), settings), clsTVOne_Corio)
End Sub

#Region "ARGs"

''' <summary>
''' Finds the first argument containing "{", deserializes it into clsCorioSettings (the module's
''' ArgValues in Main), and converts its top-left corner and size into the centre and size the
''' scaler uses. Returns True only when a desired window was produced; every other outcome prints a
''' reason and returns False.
''' </summary>
Private Function ConvertArgsToSettings(ByVal Args() As String, ByRef clsCorioSettings As clsTVOne_Corio, ByRef clsReturnAPIWindow As clsCorioWindowAPI) As Boolean
    If Args IsNot Nothing Then
        If Args.Length > 0 Then
            Dim sReturnedArg As String = ""
            If ReturnProperARG(Args, sReturnedArg) Then
                Console.WriteLine("Passed:  " & sReturnedArg)
                If Not sReturnedArg.Trim = "" Then
                    Try
                        Dim serializerSettings As New JsonSerializerSettings()
                        With serializerSettings
                            .FloatFormatHandling = FloatFormatHandling.String
                            .Formatting = Formatting.None
                        End With
                        ' A malformed argument throws here; the exception is printed and logged,
                        ' and clsCorioSettings keeps the object it had, so the corner checks below
                        ' usually fail instead.
                        clsCorioSettings = DirectCast(JsonConvert.DeserializeObject(sReturnedArg, clsCorioSettings.GetType(), serializerSettings), clsTVOne_Corio)
                    Catch ex As Exception
                        If ex.Message IsNot Nothing Then
                            Console.WriteLine(ex.Message)
                            LOG(ex.Message)
                        End If
                    End Try

                    ' Deserializing the literal text null yields Nothing, which is the case
                    ' reported here.
                    If clsCorioSettings IsNot Nothing Then
                        ' Fails when any of sX, sY, sWidth or sHeight is missing, which is the
                        ' case Main treats as a preset request when pset is set.
                        If ConvertXYToXYCenter(clsCorioSettings.sX, clsCorioSettings.sY, clsCorioSettings.sWidth, clsCorioSettings.sHeight, clsReturnAPIWindow.CanXCentre, clsReturnAPIWindow.CanYCentre) Then
                            ' Width and height are copied unchanged; only the position is
                            ' converted from corner to centre.
                            clsReturnAPIWindow.CanWidth = clsCorioSettings.sWidth
                            clsReturnAPIWindow.CanHeight = clsCorioSettings.sHeight
                            Console.WriteLine(clsReturnAPIWindow.CanWidth & "x" & clsReturnAPIWindow.CanHeight & "@" & clsReturnAPIWindow.CanXCentre & "," & clsReturnAPIWindow.CanYCentre)
                            Return True
                        Else
                            Console.WriteLine("Could not convert XY to CentreXY")
                            Return False
                        End If
                    Else
                        Console.WriteLine("Corio class built from ARGs was NULL")
                        Return False
                    End If
                Else
                    Console.WriteLine("Returned ARG was Empty")
                    Return False
                End If
            Else
                Console.WriteLine("Could not find properly formatted ARG")
                Return False
            End If
        Else
            Console.WriteLine("ARGs LEN 0")
            Return False
        End If
    Else
        Console.WriteLine("ARGs NULL")
        Return False
    End If
End Function

''' <summary>
''' Returns the first argument containing "{" (the program path at index 0 normally has none). When
''' none matches, the loop ends without a Return, so the function yields False, the Boolean default,
''' with sReturnARG left empty.
''' </summary>
Private Function ReturnProperARG(args() As String, ByRef sReturnARG As String) As Boolean
    sReturnARG = ""
    If args IsNot Nothing Then
        Dim s As String = ""
        For Each s In args
            Debug.Print(s)
            If s.Contains("{") Then
                sReturnARG = s
                Return True
            End If
        Next
    Else
        Return False
    End If
End Function
''' <summary>
''' Converts a top-left corner to a centre by adding half the width and height. Example: X 100,
''' width 320 gives XCenter "260"; Y 0, height 180 gives YCenter "90". Any empty input returns False
''' and leaves both outputs untouched.
''' </summary>
Private Function ConvertXYToXYCenter(ByVal X As String, ByVal Y As String, ByVal sWidth As String, ByVal sHeight As String, ByRef XCenter As String, ByRef YCenter As String) As Boolean
    If Not String.IsNullOrEmpty(sWidth) And Not String.IsNullOrEmpty(sHeight) And Not String.IsNullOrEmpty(X) And Not String.IsNullOrEmpty(Y) Then
        ' The / makes a Double and the Integer assignment rounds half to even: Y 0 with height 181
        ' gives 90.5, stored as 90.
        Dim iY As Integer = (CType(Y, Integer) + (CType(sHeight, Integer) / 2))
        YCenter = (iY.ToString)

        Dim iX As Integer = (CType(X, Integer) + (CType(sWidth, Integer) / 2))
        XCenter = (iX.ToString)
        Return True
    Else
        Return False
    End If
End Function
#End Region

#Region "CLI"
''' <summary>
''' Filled by ConvertArgsToSettings and read by every CLI and REST helper for IP, credentials,
''' window name and preset.
''' </summary>
Private ArgValues As New clsTVOne_Corio
''' <summary>
''' TCP port of the scaler's text command interface; the HTTP calls use the default port in sURL.
''' </summary>
Private Const TV1_IPPORT As Integer = 10001
''' <summary>
''' Serves both as the pause between sent batches and as the frame length that sets the frame count
''' in AnimateWindow, so changing it changes the number of commands as well as their pacing.
''' </summary>
Private Const MySleepTime As Integer = 25
''' <summary>
''' Builds the HTTP Basic credential: "user:password" encoded as ISO-8859-1 bytes, then Base64.
''' </summary>
Private Function GetEncodeHeader() As String
    Return Convert.ToBase64String(Encoding.GetEncoding("ISO-8859-1").GetBytes(ArgValues.sUsername & ":" & ArgValues.sPassword))
End Function


''' <summary>
''' One connection shared by login, status read, command send and logout; each of them calls
''' CLI_OpenClient first, so the session opened by login is reused.
''' </summary>
Private WithEvents client As System.Net.Sockets.TcpClient
''' <summary>
''' Creates and connects the client on first use and reconnects when it is not connected. Any
''' failure is printed and logged, and False is returned, but callers ignore the result and test
''' client.Connected instead.
''' </summary>
Private Function CLI_OpenClient() As Boolean
    Try
        If client Is Nothing Then
            client = New Net.Sockets.TcpClient()
            client.Connect(ArgValues.IP, TV1_IPPORT)
        ElseIf client.Connected = False Then
            client.Connect(ArgValues.IP, TV1_IPPORT)
        End If
    Catch ex As Exception
        Console.WriteLine(ex.Message)
        LOG(ex.Message)
        Return False
    End Try
    Return True
End Function
Private Function CLI_CloseClient() As Boolean
    If client IsNot Nothing Then
        If client.Connected Then
            client.Close()
        End If
    End If
End Function
''' <summary>
''' Discards any banner text for up to two seconds, sends login(user,password) with a carriage
''' return, then gathers the reply until it contains "!" or two seconds pass. True only if the "!"
''' was seen.
''' </summary>
Private Function CLI_LogIn() As Boolean
    CLI_OpenClient()

    ' If the first connect threw, the client was still created, so Connected is False here rather
    ' than the object being Nothing.
    If client.Connected Then
        Dim stream As NetworkStream = client.GetStream
        If stream.CanRead And stream.CanWrite Then
            Dim myReadBuffer(2048) As Byte
            Dim myCompleteMessage As String = ""

            Thread.Sleep(100)
            Dim myTME As DateTime = Now.AddSeconds(2)
            Dim numberOfBytesRead As Integer
            ' This drain stops as soon as no bytes are waiting, so banner text arriving after the
            ' 100 ms pause is left for the next read.
            While (stream.DataAvailable() And Now < myTME)

                numberOfBytesRead = stream.Read(myReadBuffer, 0, myReadBuffer.Length)
                ' Turn the bytes received into a message
                myCompleteMessage = Encoding.ASCII.GetString(myReadBuffer, 0, numberOfBytesRead)
                Debug.Print("CLI: " & myCompleteMessage)
            End While


            myCompleteMessage = ""
            numberOfBytesRead = 0
            ' Credentials go in plain ASCII inside the command text; a carriage return ends the
            ' command.
            Dim Bytes() As Byte = Encoding.ASCII.GetBytes("login(" & ArgValues.sUsername & "," & ArgValues.sPassword & ")" & Chr(13))
            stream.Write(Bytes, 0, Bytes.Length)
            Thread.Sleep(100)
            myTME = Now.AddSeconds(2)
            ' Unlike the drain loop this one keeps polling every 10 ms while nothing is waiting,
            ' so a slow reply still counts within the two seconds.
            Do While (Now < myTME And Not myCompleteMessage.Contains("!"))
                If stream.DataAvailable() Then
                    ' Read the data stream from the device

                    numberOfBytesRead = stream.Read(myReadBuffer, 0, myReadBuffer.Length)
                    ' Turn the bytes received into a message
                    myCompleteMessage = myCompleteMessage & Encoding.ASCII.GetString(myReadBuffer, 0, numberOfBytesRead)
                    Debug.Print("CLI: " & myCompleteMessage)
                Else
                    Thread.Sleep(10)
                End If
            Loop

            ' The reply is read until its "!" comes or the two seconds are past.
            If myCompleteMessage.Contains("!") Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    Else
        Return False
    End If

End Function
''' <summary>
''' Drains pending text, sends logout, and returns True if the last chunk read contains "!". Main
''' ignores the result.
''' </summary>
Private Function CLI_LogOut() As Boolean
    CLI_OpenClient()

    If client.Connected Then
        Dim stream As NetworkStream = client.GetStream
        If stream.CanRead And stream.CanWrite Then
            Dim myReadBuffer(2048) As Byte
            Dim myCompleteMessage As String = ""


            Thread.Sleep(100)
            Dim myTME As DateTime = Now.AddSeconds(2)
            Dim numberOfBytesRead As Integer
            While (stream.DataAvailable() And Now < myTME)

                numberOfBytesRead = stream.Read(myReadBuffer, 0, myReadBuffer.Length)
                ' Turn the bytes received into a message
                myCompleteMessage = Encoding.ASCII.GetString(myReadBuffer, 0, numberOfBytesRead)
                Debug.Print("CLI: " & myCompleteMessage)
            End While


            myCompleteMessage = ""
            numberOfBytesRead = 0
            Dim Bytes() As Byte = Encoding.ASCII.GetBytes("logout" & Chr(13))
            stream.Write(Bytes, 0, Bytes.Length)
            Thread.Sleep(100)
            myTME = Now.AddSeconds(2)
            ' Stops at the first moment no bytes are waiting, and each chunk replaces the previous
            ' one, so only the last chunk is tested for "!".
            Do While (stream.DataAvailable() And Now < myTME)
                ' Read the data stream from the device

                numberOfBytesRead = stream.Read(myReadBuffer, 0, myReadBuffer.Length)
                ' Turn the bytes received into a message
                myCompleteMessage = Encoding.ASCII.GetString(myReadBuffer, 0, numberOfBytesRead)
                Debug.Print("CLI: " & myCompleteMessage)
            Loop

            If myCompleteMessage.Contains("!") Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    Else
        Return False
    End If
End Function
''' <summary>
''' Drains stale text, sends the bare window name, and returns the accumulated reply. True means
''' only that the reply was not empty.
''' </summary>
Private Function CLI_GET_WindowStatus(ByRef CLI_Rsp As String) As Boolean
    CLI_OpenClient()

    If client.Connected Then
        Dim stream As NetworkStream = client.GetStream
        If stream.CanRead And stream.CanWrite Then

            Dim myReadBuffer(2048) As Byte
            Dim myCompleteMessage As String = ""


            Thread.Sleep(100)
            Dim myTME As DateTime = Now.AddSeconds(2)
            Dim numberOfBytesRead As Integer
            While (stream.DataAvailable() And Now < myTME)

                numberOfBytesRead = stream.Read(myReadBuffer, 0, myReadBuffer.Length)
                ' Turn the bytes received into a message
                myCompleteMessage = Encoding.ASCII.GetString(myReadBuffer, 0, numberOfBytesRead)
                Debug.Print("CLI: " & myCompleteMessage)
            End While


            myCompleteMessage = ""
            numberOfBytesRead = 0
            ' Sending the bare window name returns its property lines. Every chunk read is kept,
            ' so the four Can* lines may come in several.
            Dim Bytes() As Byte = Encoding.ASCII.GetBytes(ArgValues.WindowName & Chr(13))
            stream.Write(Bytes, 0, Bytes.Length)
            Thread.Sleep(100)
            myTME = Now.AddSeconds(2)
            ' Ends when no bytes are waiting after the 100 ms pause or after two seconds, so a
            ' reply that pauses mid-way is cut short and some Can* lines may be missing.
            Do While (stream.DataAvailable() And Now < myTME)
                ' Read the data stream from the device

                numberOfBytesRead = stream.Read(myReadBuffer, 0, myReadBuffer.Length)
                ' Turn the bytes received into a message
                myCompleteMessage = myCompleteMessage & Encoding.ASCII.GetString(myReadBuffer, 0, numberOfBytesRead)
                Debug.Print("CLI: " & myCompleteMessage)
            Loop

            CLI_Rsp = myCompleteMessage

            If Not CLI_Rsp = "" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    Else
        Return False
    End If
End Function
''' <summary>
''' Writes each command text in order, flushing and sleeping 25 ms after each, so 40 commands take
''' at least a second. No reply is read, so True means the writes completed, not that the scaler
''' accepted them.
''' </summary>
Private Function CLI_SET_WindowStatus(ByRef CLI_CMDs As List(Of String)) As Boolean
    If CLI_CMDs.Count = 0 Then
        Return False
    End If
    CLI_OpenClient()

    If client.Connected Then
        Dim stream As NetworkStream = client.GetStream
        If stream.CanRead And stream.CanWrite Then

            Dim s As String = ""
            ' Each entry is already a complete StartBatch to EndBatch block with CRLF line ends,
            ' so nothing is appended.
            For Each CMD In CLI_CMDs
                s = CMD
                Dim sendBytes As [Byte]() = Encoding.ASCII.GetBytes(s)
                Console.WriteLine("> " & s)
                stream.Write(sendBytes, 0, sendBytes.Length)
                stream.Flush()
                Thread.Sleep(MySleepTime)
            Next


            Return True
        Else
            Return False
        End If
    Else
        Return False
    End If

End Function

''' <summary>
''' Scans reply lines for the four Can* properties, case-insensitively, and takes the text after
''' "=". The ByRef argument is replaced by a fresh object first, so values the reply lacks keep that
''' object's defaults. The function never assigns a result, so it returns False.
''' </summary>
Private Function Convert_CLIStatusToObject(ByVal CLI_Status As String, ByRef CorioAPIWindow As clsCorioWindowAPI) As Boolean
    CorioAPIWindow = New clsCorioWindowAPI
    ' Splitting on CR alone leaves the LF of a CRLF at the start of the next line; the Contains
    ' tests and the Trim in SplitByEqual both tolerate it.
    Dim sStatus() As String = CLI_Status.Split(vbCr)
    Dim sLine As String = ""
    For Each sLine In sStatus
        ' A later matching line overwrites an earlier one, so the last occurrence of each property
        ' wins.
        If sLine.ToLower.Contains(".canwidth") Then
            CorioAPIWindow.CanWidth = SplitByEqual(sLine)
        End If
        If sLine.ToLower.Contains(".canheight") Then
            CorioAPIWindow.CanHeight = SplitByEqual(sLine)
        End If
        If sLine.ToLower.Contains(".canxcentre") Then
            CorioAPIWindow.CanXCentre = SplitByEqual(sLine)
        End If
        If sLine.ToLower.Contains(".canycentre") Then
            CorioAPIWindow.CanYCentre = SplitByEqual(sLine)
        End If
    Next
End Function
''' <summary>
''' Returns the trimmed text after the only "=" in a line, e.g. "Window1.CanWidth = 320" gives
''' "320". A line with no "=" gives "", and a line with two or more gives Nothing because the
''' function name is never assigned in that case.
''' </summary>
Private Function SplitByEqual(ByVal Value As String) As String
    SplitByEqual = Nothing
    If Value.Contains("=") Then
        Dim sSplit() As String = Value.Split("=")
        If sSplit IsNot Nothing Then
            If sSplit.Length = 2 Then
                SplitByEqual = sSplit(1).Trim
            End If
        End If
    Else
        Return ""
    End If
End Function

#End Region
#End Region

#Region "REST"

#Region "SERVICES"
''' <summary>
''' Endpoint for the REST helpers; Main sets it to the LoadPreset path before posting.
''' </summary>
Private sURL As String = ""
''' <summary>
''' GETs sURL with Basic authentication and a one-second timeout and returns the body in JSON_Rsp. A
''' non-OK success status sets JSON_Rsp to "" and returns False; error statuses, timeouts and
''' network faults make GetResponse throw, which also returns False with JSON_Rsp unchanged.
''' </summary>
Private Function GET_WindowStatus_REST(ByRef JSON_Rsp As String) As Boolean
    Try
        'GET/PUT/POST services need to negotiate w/ validatereply so one of the secure protocals supported by both sides needs to be used
        'sometimes both Tls and Ssl3
        'sometimes tls12 for tls
        'they both contain SSL in the ServiceProtocolType but they are different things
        System.Net.ServicePointManager.Expect100Continue = True
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls
        ' The second assignment replaces the first, leaving TLS 1.0, 1.1 and 1.2 enabled
        ' process-wide for every request made afterwards.
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls Or System.Net.SecurityProtocolType.Tls11 Or System.Net.SecurityProtocolType.Tls12
        Dim request As System.Net.HttpWebRequest = DirectCast(WebRequest.Create(sURL), HttpWebRequest)
        request.Headers.Add("Authorization", "Basic " & GetEncodeHeader())
        request.PreAuthenticate = True
        request.Timeout = 1000
        request.Method = "GET"

        Dim ReceiveStream As IO.Stream
        Dim HTTPResponse As System.Net.HttpWebResponse
        Dim GET_Success As Boolean = False
        Try
            HTTPResponse = DirectCast(request.GetResponse(), HttpWebResponse)
            If HTTPResponse.StatusCode = HttpStatusCode.OK Then
                GET_Success = True
                ReceiveStream = HTTPResponse.GetResponseStream
                Dim REST_Reader As New StreamReader(ReceiveStream)
                JSON_Rsp = REST_Reader.ReadToEnd
                REST_Reader.Close()
                REST_Reader.Dispose()
                REST_Reader = Nothing
                ReceiveStream.Close()
            Else
                JSON_Rsp = ""
            End If
            ReceiveStream = Nothing
            HTTPResponse.Close()
            HTTPResponse = Nothing
            request = Nothing
            Return GET_Success
        Catch ex As Exception
            Return False
        End Try
    Catch ex As Exception
        Return False
    End Try
End Function

''' <summary>
''' POSTs only the first list entry as a JSON body to sURL with Basic authentication. The response
''' is never requested, so PUT_Success stays False and the function returns False on every path.
''' </summary>
Private Function POST_LoadPreset(ByRef JSON_CMDs As List(Of String)) As Boolean
    Console.WriteLine("POST_WindowUpdate")
    Try
        System.Net.ServicePointManager.Expect100Continue = True
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls Or System.Net.SecurityProtocolType.Tls11 Or System.Net.SecurityProtocolType.Tls12

        Dim sendBytes As Byte()
        ' Encoding.Default follows the machine's code page, so ContentLength is computed from the
        ' same bytes that are written below.
        sendBytes = System.Text.Encoding.Default.GetBytes(JSON_CMDs(0))

        Dim request As System.Net.HttpWebRequest = DirectCast(WebRequest.Create(sURL), HttpWebRequest)
        request.Headers.Add("Authorization", "Basic " & GetEncodeHeader())
        request.PreAuthenticate = True
        request.ContentType = "application/json"
        request.ContentLength = sendBytes.Length
        request.Method = "POST"

        Dim PUT_Success As Boolean = False
        Try
            Dim SendStream As IO.Stream = request.GetRequestStream
            Console.WriteLine("Send: " & JSON_CMDs(0))
            sendBytes = System.Text.Encoding.Default.GetBytes(JSON_CMDs(0))
            SendStream.Write(sendBytes, 0, sendBytes.Length)
            SendStream.Flush()
            Dim ssName As String = ""
            SendStream.Close()
            SendStream.Dispose()

            request = Nothing
            Return PUT_Success
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Return False
        End Try
    Catch ex As Exception
        Return False
    End Try
End Function
''' <summary>
''' Same request as POST_LoadPreset but with the PUT verb: only the first list entry is sent, and no
''' response is read.
''' </summary>
Private Function PUT_WindowUpdate2(ByRef JSON_CMDs As List(Of String)) As Boolean
    Console.WriteLine("PUT_WindowUpdate")
    Try
        System.Net.ServicePointManager.Expect100Continue = True
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls Or System.Net.SecurityProtocolType.Tls11 Or System.Net.SecurityProtocolType.Tls12

        Dim sendBytes As Byte()
        sendBytes = System.Text.Encoding.Default.GetBytes(JSON_CMDs(0))

        Dim request As System.Net.HttpWebRequest = DirectCast(WebRequest.Create(sURL), HttpWebRequest)
        request.Headers.Add("Authorization", "Basic " & GetEncodeHeader())
        request.PreAuthenticate = True
        request.ContentType = "application/json"
        request.ContentLength = sendBytes.Length
        request.Method = "PUT"

        Dim PUT_Success As Boolean = False
        Try
            Dim SendStream As IO.Stream = request.GetRequestStream
            Console.WriteLine("Send: " & JSON_CMDs(0))
            sendBytes = System.Text.Encoding.Default.GetBytes(JSON_CMDs(0))
            SendStream.Write(sendBytes, 0, sendBytes.Length)
            SendStream.Flush()
            Dim ssName As String = ""
            SendStream.Close()
            SendStream.Dispose()

            request = Nothing
            Return PUT_Success
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Return False
        End Try
    Catch ex As Exception
        Return False
    End Try
End Function
''' <summary>
''' PUTs the JSON text in JSON_Rsp, despite its name the request body, to sURL and waits for the
''' reply. True only for HTTP 200; a timeout after one second, an error status or any other
''' exception returns False. Elapsed milliseconds at each stage go to the debug output.
''' </summary>
Private Function PUT_WindowUpdate(ByRef JSON_Rsp As String) As Boolean
    Dim sw As New Stopwatch
    sw.Start()
    Try
        'GET/PUT/POST services need to negotiate w/ validatereply so one of the secure protocals supported by both sides needs to be used
        'sometimes both Tls and Ssl3
        'sometimes tls12 for tls
        'they both contain SSL in the ServiceProtocolType but they are different things
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls Or System.Net.SecurityProtocolType.Tls11 Or System.Net.SecurityProtocolType.Tls12

        Dim sendBytes As Byte()
        sendBytes = System.Text.Encoding.Default.GetBytes(JSON_Rsp)
        Debug.Print("GetBytes: " & sw.ElapsedMilliseconds)
        Dim request As System.Net.HttpWebRequest = DirectCast(WebRequest.Create(sURL), HttpWebRequest)
        request.Headers.Add("Authorization", "Basic " & GetEncodeHeader())
        request.PreAuthenticate = True
        request.ContentType = "application/json"
        request.ContentLength = sendBytes.Length
        request.Method = "PUT"
        request.Timeout = 1000
        Debug.Print("RequestCreated: " & sw.ElapsedMilliseconds)
        Dim PUT_Success As Boolean = False
        Try
            Dim SendStream As IO.Stream = request.GetRequestStream
            Debug.Print("NewStreamCreated: " & sw.ElapsedMilliseconds)
            SendStream.Write(sendBytes, 0, sendBytes.Length)
            SendStream.Close()
            SendStream.Dispose()
            Debug.Print("StreamWritten&Closed: " & sw.ElapsedMilliseconds)
            ' Reading the response is what actually sends the request and waits for the scaler;
            ' without it the status could not be checked.
            Dim HTTPResponse As HttpWebResponse = DirectCast(request.GetResponse(), HttpWebResponse)
            If HTTPResponse.StatusCode = HttpStatusCode.OK Then
                PUT_Success = True
            End If
            HTTPResponse.Close()
            request = Nothing
            Return PUT_Success
        Catch ex As Exception
            Return False
        End Try
    Catch ex As Exception
        Return False
    End Try
End Function

#End Region

#Region "Formatting"
''' <summary>
''' Parses sJSON as an object, looks up the token path sSearchFor, and stores it in iReturn when
''' numeric. Returns False when the text is not a JSON object or the number does not fit an Integer.
''' </summary>
Private Function ParseJSON(ByVal sJSON As String, ByVal sSearchFor As String, ByRef iReturn As String) As Boolean
    ParseJSON = False
    Dim bJSONError As Boolean = False
    Dim oJSON As New Newtonsoft.Json.Linq.JObject
    Try
        oJSON = DirectCast(JsonConvert.DeserializeObject(sJSON), Newtonsoft.Json.Linq.JObject)
    Catch ex As Exception
        bJSONError = True
    End Try
    If bJSONError Then
        Return False
    Else
        Dim bMissingParams As Boolean = False
        Try
            Dim sResult As String = ""
            'oJSON.SelectToken(Key) returns an object. 
            'We convert object -> string -> int
            'If its negative we will destroy that int anyway
            'If its positive we can convert it to int
            sResult = CType(oJSON.SelectToken(sSearchFor), String)
            If IsNumeric(sResult) Then
                Try
                    iReturn = CType(sResult, Integer)
                Catch ex As Exception
                    bMissingParams = True
                    ' Numeric text that overflows, e.g. "3000000000", sets this marker and makes
                    ' the function return False.
                    iReturn = -32000
                End Try
            End If
            Debug.Print(sSearchFor & " = " & sResult)
            LOG(sSearchFor & " = " & sResult)
            sResult = Nothing
        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                If Not String.IsNullOrEmpty(ex.Message) Then
                End If
            End If
            Return False
        End Try
        If bMissingParams Then
            Return False
        Else
            Return True
        End If
    End If
End Function
''' <summary>
''' Clamps negative centre or size values to 0 on the given object itself, then serializes all of
''' its public properties.
''' </summary>
Private Function ConvertAPIRectangleToJSON(ByVal TV1Window As clsCorioWindowAPI) As String
    If CType(TV1Window.CanXCentre, Double) < 0 Then
        TV1Window.CanXCentre = 0
    End If
    If CType(TV1Window.CanYCentre, Double) < 0 Then
        TV1Window.CanYCentre = 0
    End If
    If CType(TV1Window.CanWidth, Double) < 0 Then
        TV1Window.CanWidth = 0
    End If
    If CType(TV1Window.CanHeight, Double) < 0 Then
        TV1Window.CanHeight = 0
    End If

    Return JsonConvert.SerializeObject(TV1Window)
End Function
''' <summary>
''' Clamps negatives to 0 like the JSON version, then wraps the four property assignments in
''' StartBatch and EndBatch. Example for window Window1 at 260,90 size 320x180: "StartBatch",
''' "Window1.CanXCentre=260", "Window1.CanYCentre=90", "Window1.CanWidth=320",
''' "Window1.CanHeight=180", "EndBatch", each line ending in CRLF.
''' </summary>
Private Function ConvertAPIRectangleToCLIBatch(ByVal sWindowName As String, ByVal TV1Window As clsCorioWindowAPI) As String

    If CType(TV1Window.CanXCentre, Double) < 0 Then
        TV1Window.CanXCentre = 0
    End If
    If CType(TV1Window.CanYCentre, Double) < 0 Then
        TV1Window.CanYCentre = 0
    End If
    If CType(TV1Window.CanWidth, Double) < 0 Then
        TV1Window.CanWidth = 0
    End If
    If CType(TV1Window.CanHeight, Double) < 0 Then
        TV1Window.CanHeight = 0
    End If

    Dim sCLIBatch As String = "StartBatch" & vbNewLine
    sCLIBatch += sWindowName & ".CanXCentre=" & TV1Window.CanXCentre & vbNewLine
    sCLIBatch += sWindowName & ".CanYCentre=" & TV1Window.CanYCentre & vbNewLine
    sCLIBatch += sWindowName & ".CanWidth=" & TV1Window.CanWidth & vbNewLine
    sCLIBatch += sWindowName & ".CanHeight=" & TV1Window.CanHeight & vbNewLine
    sCLIBatch += "EndBatch" & vbNewLine

    Return sCLIBatch
End Function

#End Region

#End Region

End Module
