' Moves and resizes a named window on a remote device over a TCP command-line session, animating
' the change as a series of small steps. Main parses a JSON command-line argument into connection
' settings (kept in ArgValues) and a target rectangle in centre coordinates. It then logs in,
' reads the window's current CanXCentre/CanYCentre/CanWidth/CanHeight and builds about a second's
' worth of intermediate batch commands. It sends those commands paced by MySleepTime, then logs
' out and closes the socket. Every CLI_ call shares the single client field and reads IP,
' credentials and window name from ArgValues, so ConvertArgsToSettings must succeed before any of
' them run; the REST helpers use the same settings with sURL and Basic authentication.
Imports System.Net.Sockets
Imports Newtonsoft.Json

Module modTVOneCorioRest

    ''' <summary>
    ''' Single TCP connection shared by every CLI_ function. CLI_OpenClient creates it on first use,
    ''' and it stays open through login, status read, command send and logout so they all run in one
    ''' session.
    ''' </summary>
    Private WithEvents client As TcpClient
    ''' <summary>
    ''' TCP port of the device's command line; used both for the first connect and for any
    ''' reconnect.
    ''' </summary>
    Private Const TV1_IPPORT As Int32 = 10001
    ''' <summary>
    ''' Milliseconds. It sets the animation step count in AnimateWindow (1000 / 25 = 40 steps) and
    ''' the pause after each command in CLI_SET_WindowStatus, so the 40 commands take roughly one
    ''' second to send.
    ''' </summary>
    Private Const MySleepTime As Integer = 25

    ''' <summary>
    ''' Target URL of every REST request below; each helper sends to it as is.
    ''' </summary>
    Private sURL As String = ""
    ''' <summary>
    ''' Connection settings filled by ConvertArgsToSettings from the JSON argument. Later calls read
    ''' IP, sUsername, sPassword and WindowName from it, so it must be filled before the connection
    ''' is opened.
    ''' </summary>
    Private ArgValues As New clsTVOne_Corio
    ''' <summary>
    ''' Runs the whole sequence: the desired window comes from the arguments, the current one from
    ''' the device, and only the difference between them is animated. Logout is attempted whenever
    ''' login succeeded, even if reading the status failed, and the socket is closed on every path,
    ''' including bad arguments.
    ''' </summary>
    Public Sub Main()

        ' Deletes the previous log so the file holds only this run.
        LOG_CLEAR()

        'Check Args
        Dim Args() As String = System.Environment.GetCommandLineArgs()
        ' Receives the target rectangle from ConvertArgsToSettings, already converted from
        ' top-left X/Y to centre coordinates.
        Dim ARGWindow As New clsCorioWindowAPI

        If ConvertArgsToSettings(Args, ArgValues, ARGWindow) Then
            'Get Window
            Dim sCLIStatus As String = ""

            ' CLI_LogIn opens the connection itself; if it fails, nothing is sent and control
            ' drops straight to CLI_CloseClient.
            If CLI_LogIn() Then

                If CLI_GET_WindowStatus(sCLIStatus) Then
                    If sCLIStatus <> "" Then
                        Dim CurrentWindow As New clsCorioWindowAPI
                        ' Replaces CurrentWindow with a new object filled from the status lines;
                        ' AnimateWindow queues nothing unless all four values come back non-empty.
                        Convert_CLIStatusToObject(sCLIStatus, CurrentWindow)

                        'Build the Update List
                        Dim CMDs As New List(Of String)
                        ' UseJSON False makes each step a CLI batch string rather than JSON,
                        ' matching the telnet-style session used here.
                        AnimateWindow(CurrentWindow, ARGWindow, CMDs, False)

                        'Process the Update List
                        CLI_SET_WindowStatus(CMDs)

                    End If
                Else
                    Console.WriteLine("GET Window Status Failed")
                End If

                'We MUST Close the Connection or else the Window is Locked
                CLI_LogOut()
            End If
        Else
            Dim sMyError As String = "Missing or improperly formatted arguments"
            Console.WriteLine(sMyError)
            LOG(sMyError)

            ' Sample of the expected argument: one JSON object whose sX/sY give the top-left
            ' corner and sWidth/sHeight the size, printed so the caller can see the format.
            Dim sMsg1 As String = "{'IP':'192.168.86.23','WindowName':'Window1','sUsername':'admin','sPassword':'adminpw','sX':'100','sY':'0','sWidth':'320','sHeight':'180'}"
            Console.WriteLine(sMsg1)
            LOG(sMsg1)
        End If

        'Close the client
        CLI_CloseClient()

        Console.WriteLine("END")

    End Sub
    ''' <summary>
    ''' Appends one line per message, prefixed by the seconds since midnight (for example 3661.5 at
    ''' 01:01:01.5), so entries from one run can be timed against each other. The file is opened and
    ''' closed on each call.
    ''' </summary>
    Private Sub LOG(ByVal sMSG As String)

        Using fs As New IO.FileStream("C:\TVone_API_Log.txt", IO.FileMode.Append)
            Using writer As New IO.StreamWriter(fs)
                writer.WriteLine(Now().TimeOfDay.TotalSeconds & ">" & sMSG)
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Removes the log file; LOG opens it with FileMode.Append, which creates it again when it is
    ''' missing.
    ''' </summary>
    Private Sub LOG_CLEAR()

        If IO.File.Exists("C:\TVone_API_Log.txt") = True Then
            IO.File.Delete("C:\TVone_API_Log.txt")
        End If
    End Sub

    ''' <summary>
    ''' Builds the command list that moves CurrentWindow to DesiredWindow in equal steps. It works
    ''' on the string properties, converting with CInt/CDbl each time, and changes CurrentWindow as
    ''' it goes. Each intermediate rectangle becomes one command, and DesiredWindow is appended last
    ''' so rounding never leaves the window short. Nothing is added if either window has an empty
    ''' value or if nothing differs.
    ''' </summary>
    Private Sub AnimateWindow(ByVal CurrentWindow As clsCorioWindowAPI, ByVal DesiredWindow As clsCorioWindowAPI, ByRef CMDs As List(Of String), Optional UseJSON As Boolean = True)

        Dim AnimationTime As Integer = 1000 'The Length in Time to Finish the Open/Close
        Dim SleepTime As Integer = MySleepTime

        ' 1000 / 25 gives 40; "/" divides as floating point and the result is rounded into the
        ' Integer. The loop below emits 39 intermediate commands, plus one final command.
        Dim totalsteps As Integer = AnimationTime / SleepTime

        'Validate the Current Window
        If CurrentWindow.CanXCentre = "" Or CurrentWindow.CanYCentre = "" Or CurrentWindow.CanHeight = "" Or CurrentWindow.CanWidth = "" Then

        ElseIf DesiredWindow.CanXCentre = "" Or DesiredWindow.CanYCentre = "" Or DesiredWindow.CanHeight = "" Or DesiredWindow.CanWidth = "" Then

        Else
            ' Reached only when all eight values are non-empty; the two empty branches above leave
            ' CMDs untouched.
            LOG("Current Window: X=" & CurrentWindow.CanXCentre & " Y=" & CurrentWindow.CanYCentre & " W=" & CurrentWindow.CanWidth & " H=" & CurrentWindow.CanHeight)
            LOG("Desired Window: X=" & DesiredWindow.CanXCentre & " Y=" & DesiredWindow.CanYCentre & " W=" & DesiredWindow.CanWidth & " H=" & DesiredWindow.CanHeight)

            'Calculate the Interval/Steps needed
            Dim TotalXDiff As Integer = CInt(DesiredWindow.CanXCentre) - CInt(CurrentWindow.CanXCentre)
            ' Per-step change; for example, moving X from 260 to 660 gives 400 / 40 = 10 per step.
            ' When the whole distance is below 40 (less than one pixel per step), the step is
            ' forced to ±1 so the window still moves in whole pixels. A zero difference also
            ' becomes +1, and the stop test in the loop then keeps it from being applied.
            Dim StepX As Decimal = TotalXDiff / totalsteps
            If Math.Abs(TotalXDiff) < totalsteps Then
                'We want buuut can't really open/close window with decimals
                If StepX < 0 Then
                    StepX = -1
                Else
                    StepX = 1
                End If
            End If
            LOG("StepX = " & StepX.ToString)

            Dim TotalYDiff As Integer = CInt(DesiredWindow.CanYCentre) - CInt(CurrentWindow.CanYCentre)
            ' Same rule as for X, applied to the vertical centre.
            Dim StepY As Decimal = TotalYDiff / totalsteps
            If Math.Abs(TotalYDiff) < totalsteps Then
                'We want buuut can't really open/close window with decimals
                If StepY < 0 Then
                    StepY = -1
                Else
                    StepY = 1
                End If
            End If
            LOG("StepY = " & StepY.ToString)

            Dim TotalWDiff As Integer = CInt(DesiredWindow.CanWidth) - CInt(CurrentWindow.CanWidth)
            ' Same rule for width; for example, 320 to 800 gives 480 / 40 = 12 pixels per step.
            Dim StepW As Decimal = TotalWDiff / totalsteps
            If Math.Abs(TotalWDiff) < totalsteps Then
                'We want buuut can't really open/close window with decimals
                If StepW < 0 Then
                    StepW = -1
                Else
                    StepW = 1
                End If
            End If
            LOG("StepW = " & StepW.ToString)

            Dim TotalHDiff As Integer = CInt(DesiredWindow.CanHeight) - CInt(CurrentWindow.CanHeight)
            ' Same rule for height.
            Dim StepH As Decimal = TotalHDiff / totalsteps
            If Math.Abs(TotalHDiff) < totalsteps Then
                'We want buuut can't really open/close window with decimals
                If StepH < 0 Then
                    StepH = -1
                Else
                    StepH = 1
                End If
            End If
            LOG("StepH = " & StepH.ToString)

            'Verify if we need to do anything (already at desired position?)
            If TotalXDiff = 0 And TotalYDiff = 0 And TotalWDiff = 0 And TotalHDiff = 0 Then
                ' Already in place: no command is queued, so CLI_SET_WindowStatus receives an
                ' empty list and sends nothing.
                Exit Sub
            End If

            'Animate to Desired Position, incrementally
            For index As Integer = 1 To totalsteps - 1

                ' Each pass moves each dimension by one step unless that would land within one
                ' step of the target, where it holds still. For a 20-pixel change with step 1, the
                ' window stops at 18 and the final command after the loop closes the gap.
                Dim CMD As String = ""

                'Check if we need to Increment
                If Math.Abs(CInt(DesiredWindow.CanXCentre) - (CInt(CurrentWindow.CanXCentre) + StepX)) > Math.Abs(StepX) Then
                    ' The applied increment is CInt(StepX), which rounds halves to even: a step of
                    ' 2.5 moves 2 pixels, so the steps can fall short and the last command makes
                    ' up the difference. The sum is stored back as text.
                    CurrentWindow.CanXCentre = CDbl(CurrentWindow.CanXCentre) + CInt(StepX)
                End If
                If Math.Abs(CInt(DesiredWindow.CanYCentre) - (CInt(CurrentWindow.CanYCentre) + StepY)) > Math.Abs(StepY) Then
                    CurrentWindow.CanYCentre = CDbl(CurrentWindow.CanYCentre) + CInt(StepY)
                End If
                If Math.Abs(CInt(DesiredWindow.CanWidth) - (CInt(CurrentWindow.CanWidth) + StepW)) > Math.Abs(StepW) Then
                    CurrentWindow.CanWidth = CDbl(CurrentWindow.CanWidth) + CInt(StepW)
                End If
                If Math.Abs(CInt(DesiredWindow.CanHeight) - (CInt(CurrentWindow.CanHeight) + StepH)) > Math.Abs(StepH) Then
                    CurrentWindow.CanHeight = CDbl(CurrentWindow.CanHeight) + CInt(StepH)
                End If

                'Build the CMD JSON
                If UseJSON Then
                    ' Both converters clamp negative values to zero before formatting, so a
                    ' rectangle partly past the left or top edge is sent at 0.
                    CMD = ConvertAPIRectangleToJSON(CurrentWindow)
                Else
                    ' The window name comes from the arguments, not from the status reply.
                    CMD = ConvertAPIRectangleToCLIBatch(ArgValues.WindowName, CurrentWindow)
                End If

                Console.WriteLine("Add CMD #" & index & CMD)
                LOG(CMD)
                ' CLI_SET_WindowStatus sends the commands in the order they are added here.
                CMDs.Add(CMD)
            Next

            'Need to Add the Last CMD to Bring the Window to Its Final Position
            If UseJSON Then
                ' Exact target, added after the loop so the last command always matches
                ' DesiredWindow whatever the rounding of the steps.
                CMDs.Add(ConvertAPIRectangleToJSON(DesiredWindow))
            Else
                CMDs.Add(ConvertAPIRectangleToCLIBatch(ArgValues.WindowName, DesiredWindow))
            End If

        End If
    End Sub

    ''' <summary>
    ''' Builds a sample settings object, serialises it with Json.NET and reads it back with the same
    ''' serializer settings ConvertArgsToSettings uses, giving a JSON shape the argument parser
    ''' accepts.
    ''' </summary>
    Private Sub BuildTestARG()
        Dim newtestTVone As New clsTVOne_Corio
        newtestTVone.IP = "192.168.86.25"
        newtestTVone.sWidth = 800
        newtestTVone.sHeight = 400
        newtestTVone.sX = 100
        newtestTVone.sY = 100
        newtestTVone.WindowName = "Window1"
        newtestTVone.sUsername = "admin"
        newtestTVone.sPassword = "adminpw"

        Dim JSON As String = JsonConvert.SerializeObject(newtestTVone)

        Dim ModelToShape As New clsTVOne_Corio
        Dim myset As New JsonSerializerSettings

        myset.FloatFormatHandling = FloatFormatHandling.String
        myset.Formatting = Formatting.None
        ModelToShape = JsonConvert.DeserializeObject(JSON, ModelToShape.GetType, myset)

    End Sub

    ''' <summary>
    ''' Turns the command line into the two objects Main needs: clsCorioSettings receives the
    ''' deserialised JSON (ArgValues in Main), and clsReturnAPIWindow gets the desired window in
    ''' centre coordinates. Returns True only when a JSON argument is found, parsed and has X, Y,
    ''' width and height; every failure path prints its reason and returns False.
    ''' </summary>
    Private Function ConvertArgsToSettings(ByVal Args() As String, ByRef clsCorioSettings As clsTVOne_Corio, ByRef clsReturnAPIWindow As clsCorioWindowAPI) As Boolean

        If Args IsNot Nothing Then
            ' GetCommandLineArgs puts the program path first, so this is normally at least 1 even
            ' without user arguments.
            If Args.Length > 0 Then
                Dim myARGJSON As String = ""
                ' Takes the first argument containing "{" as the JSON; other arguments are
                ' ignored.
                If ReturnProperARG(Args, myARGJSON) Then
                    Console.WriteLine("Passed:  " & myARGJSON)

                    If myARGJSON.Trim <> "" Then

                        Try
                            Dim myset As New JsonSerializerSettings

                            myset.FloatFormatHandling = FloatFormatHandling.String
                            myset.Formatting = Formatting.None
                            ' Replaces the caller's object with a new one built from the JSON.
                            clsCorioSettings = JsonConvert.DeserializeObject(myARGJSON, clsCorioSettings.GetType, myset)

                        Catch ex As Exception
                            ' On a parse error, the message is logged and the object passed in
                            ' stays as it was, so the checks below run against it rather than
                            ' stopping here.
                            If ex.Message IsNot Nothing Then
                                Console.WriteLine(ex.Message)
                                LOG(ex.Message)
                            End If
                        End Try


                        If clsCorioSettings IsNot Nothing Then

                            ' X/Y in the argument are the top-left corner; they are converted to
                            ' the centre values that CanXCentre/CanYCentre hold.
                            If ConvertXYToXYCenter(clsCorioSettings.sX, clsCorioSettings.sY, clsCorioSettings.sWidth, clsCorioSettings.sHeight, clsReturnAPIWindow.CanXCentre, clsReturnAPIWindow.CanYCentre) Then

                                ' Width and height are passed through unchanged.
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
    ''' Scans the arguments in order and returns the first one containing "{" in sReturnARG. If none
    ''' matches, the function reaches its end, returning the Boolean default False with sReturnARG
    ''' left empty.
    ''' </summary>
    Private Function ReturnProperARG(ByVal args() As String, ByRef sReturnARG As String) As Boolean

        sReturnARG = ""

        If args IsNot Nothing Then

            Dim myARG As String = ""
            For Each myARG In args
                If myARG.Contains("{") Then
                    sReturnARG = myARG
                    Return True
                End If
            Next
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Adds half the size to the corner: X=100 with width 320 gives 100 + 160 = 260, and Y=0 with
    ''' height 180 gives 90. The division yields a Double, and storing it in an Integer rounds
    ''' halves to even, so width 321 gives 260.5, stored as 260. If any input is null or empty, it
    ''' returns False and leaves the outputs untouched; non-numeric text makes CType throw.
    ''' </summary>
    Private Function ConvertXYToXYCenter(ByVal X As String, ByVal Y As String, ByVal sWidth As String, ByVal sHeight As String, ByRef XCenter As String, ByRef YCenter As String) As Boolean


        If Not String.IsNullOrEmpty(sWidth) And Not String.IsNullOrEmpty(sHeight) And Not String.IsNullOrEmpty(X) And Not String.IsNullOrEmpty(Y) Then

            Dim iY As Integer = CType(Y, Int32) + CType(sHeight, Int32) / 2
            YCenter = iY.ToString()

            Dim iX As Integer = CType(X, Int32) + CType(sWidth, Int32) / 2
            XCenter = iX.ToString()

            Return True

        End If

        Return False

    End Function

    ''' <summary>
    ''' Value for an HTTP Basic Authorization header: user and password joined by ":" and
    ''' Base64-encoded from their ISO-8859-1 bytes.
    ''' </summary>
    Private Function GetEncodeHeader() As String

        Return Convert.ToBase64String(System.Text.Encoding.GetEncoding("ISO-8859-1").GetBytes(ArgValues.sUsername & ":" & ArgValues.sPassword))
    End Function

    ''' <summary>
    ''' The first call creates the client and connects it to the scaler at once. Later
    ''' calls reuse the client and reconnect only if it has dropped.
    ''' </summary>
    Private Function CLI_OpenClient() As Boolean
        Try
            If client Is Nothing Then
                client = New TcpClient()
                client.Connect(ArgValues.IP, TV1_IPPORT)
            ElseIf client.Connected = False Then
                client.Connect(ArgValues.IP, TV1_IPPORT)
            End If
        Catch ex As Exception
            ' A failed connect is printed and logged. Callers ignore the result and test
            ' client.Connected instead, which is False here because the client object already
            ' exists.
            Console.WriteLine(ex.Message)
            LOG(ex.Message)
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Closes the shared client only if it is still connected; the field keeps the closed object.
    ''' </summary>
    Private Function CLI_CloseClient() As Boolean
        If client IsNot Nothing Then
            If client.Connected = True Then
                client.Close()
            End If
        End If
    End Function
    ''' <summary>
    ''' Login handshake: drop whatever the device has already sent, send login(user,password) ended
    ''' by a carriage return, then collect replies for up to two seconds and treat any "!" in them
    ''' as success. Returns False if the connection is down or the stream cannot both read and
    ''' write.
    ''' </summary>
    Private Function CLI_LogIn() As Boolean

        'Open connection
        CLI_OpenClient()

        If client.Connected Then

            Dim stream As NetworkStream = client.GetStream
            If stream.CanRead And stream.CanWrite Then
                ' An upper bound of 1024 * 2 gives a 2049-byte buffer; each Read takes at most
                ' that much.
                Dim readBytes(1024 * 2) As Byte
                Dim message As String = ""
                Dim numBytesRead As Integer = 0

                'Clear Out the Buffer First
                Threading.Thread.Sleep(100)
                ' Drain stage: after 100 ms, pending data is read and dropped for up to two
                ' seconds, so the reply checked below holds only what follows the login command.
                Dim timeout As Date = Now().AddSeconds(2)
                While stream.DataAvailable And Now() < timeout
                    numBytesRead = stream.Read(readBytes, 0, readBytes.Length)
                    message = System.Text.Encoding.ASCII.GetString(readBytes, 0, numBytesRead)
                End While
                message = ""
                numBytesRead = 0

                'Send CMD
                Dim sCMD As String = "login(" & ArgValues.sUsername & "," & ArgValues.sPassword & ")" & vbCr
                Dim writeBytes As Byte() = System.Text.ASCIIEncoding.ASCII.GetBytes(sCMD)
                stream.Write(writeBytes, 0, writeBytes.Length)

                'Get Response
                Threading.Thread.Sleep(100)
                timeout = Now().AddSeconds(2)
                ' Unlike the drain loop, this keeps waiting in 10 ms naps while nothing is
                ' buffered and appends each chunk, so text from several reads is checked together.
                ' It stops at the first "!" or after two seconds.
                While Now() < timeout And Not message.Contains("!")
                    If stream.DataAvailable Then
                        numBytesRead = stream.Read(readBytes, 0, readBytes.Length)
                        message = message & System.Text.Encoding.ASCII.GetString(readBytes, 0, numBytesRead)
                    Else
                        Threading.Thread.Sleep(10)
                    End If
                End While


                'Verify if was Handshake
                If message.Contains("!") Then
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
    ''' Same drain-send-read pattern as CLI_LogIn with the logout command. Here the reply loop stops
    ''' as soon as nothing is buffered and keeps only the last chunk read, so success depends on "!"
    ''' appearing in that chunk.
    ''' </summary>
    Private Function CLI_LogOut() As Boolean

        'Open connection
        CLI_OpenClient()

        If client.Connected Then

            Dim stream As NetworkStream = client.GetStream
            If stream.CanRead And stream.CanWrite Then
                Dim readBytes(1024 * 2) As Byte
                Dim message As String = ""
                Dim numBytesRead As Integer = 0

                'Clear Out the Buffer First
                Threading.Thread.Sleep(100)
                Dim timeout As Date = Now().AddSeconds(2)
                While stream.DataAvailable And Now() < timeout
                    numBytesRead = stream.Read(readBytes, 0, readBytes.Length)
                    message = System.Text.Encoding.ASCII.GetString(readBytes, 0, numBytesRead)
                End While
                message = ""
                numBytesRead = 0

                'Send CMD
                Dim sCMD As String = "logout" & vbCr
                Dim writeBytes As Byte() = System.Text.ASCIIEncoding.ASCII.GetBytes(sCMD)
                stream.Write(writeBytes, 0, writeBytes.Length)

                'Get Response
                Threading.Thread.Sleep(100)
                timeout = Now().AddSeconds(2)
                While stream.DataAvailable And Now() < timeout
                    numBytesRead = stream.Read(readBytes, 0, readBytes.Length)
                    message = System.Text.Encoding.ASCII.GetString(readBytes, 0, numBytesRead)
                End While


                'Verify if was Handshake
                If message.Contains("!") Then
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
    ''' Sends the bare window name with a carriage return and returns the reply in CLI_Rsp;
    ''' Convert_CLIStatusToObject expects lines such as Window1.CanWidth = 320. Reading stops once
    ''' nothing is buffered after the 100 ms wait, or after two seconds, so the reply must arrive
    ''' within that time. Any non-empty reply counts as success.
    ''' </summary>
    Private Function CLI_GET_WindowStatus(ByRef CLI_Rsp As String) As Boolean

        'Open connection
        CLI_OpenClient()

        If client.Connected Then

            Dim stream As NetworkStream = client.GetStream
            If stream.CanRead And stream.CanWrite Then
                Dim readBytes(1024 * 2) As Byte
                Dim message As String = ""
                Dim numBytesRead As Integer = 0

                'Clear Out the Buffer First
                Threading.Thread.Sleep(100)
                Dim timeout As Date = Now().AddSeconds(2)
                While stream.DataAvailable And Now() < timeout
                    numBytesRead = stream.Read(readBytes, 0, readBytes.Length)
                    message = System.Text.Encoding.ASCII.GetString(readBytes, 0, numBytesRead)
                End While
                message = ""
                numBytesRead = 0

                'Send CMD
                Dim sCMD As String = ArgValues.WindowName & vbCr
                Dim writeBytes As Byte() = System.Text.ASCIIEncoding.ASCII.GetBytes(sCMD)
                stream.Write(writeBytes, 0, writeBytes.Length)

                'Get Response
                Threading.Thread.Sleep(100)
                timeout = Now().AddSeconds(2)
                While stream.DataAvailable And Now() < timeout
                    numBytesRead = stream.Read(readBytes, 0, readBytes.Length)
                    message = message & System.Text.Encoding.ASCII.GetString(readBytes, 0, numBytesRead)
                End While

                'Return the Value
                CLI_Rsp = message

                If CLI_Rsp <> "" Then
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
    ''' Writes each command in list order and waits MySleepTime (25 ms) after each one. No reply is
    ''' read, so True means only that all writes completed; the 40 commands from AnimateWindow span
    ''' about one second. An empty list returns False before connecting.
    ''' </summary>
    Private Function CLI_SET_WindowStatus(ByRef CLI_CMDs As List(Of String)) As Boolean

        'Return False on No CMDs
        If CLI_CMDs.Count <= 0 Then
            Return False
        End If

        'Open connection
        CLI_OpenClient()

        If client.Connected Then

            Dim stream As NetworkStream = client.GetStream
            If stream.CanRead And stream.CanWrite Then

                'Process Each CMD
                Dim sCMD As String = ""
                For Each sCMD In CLI_CMDs

                    'Write the CMD to the Buffer
                    Dim writeBytes As Byte() = System.Text.ASCIIEncoding.ASCII.GetBytes(sCMD)
                    Console.WriteLine("> " & sCMD)
                    stream.Write(writeBytes, 0, writeBytes.Length)
                    stream.Flush()

                    'Give it Time to Process
                    Threading.Thread.Sleep(MySleepTime)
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
    ''' Splits the reply at carriage returns. For each line whose lowercase text contains .canwidth,
    ''' .canheight, .canxcentre or .canycentre, it stores the text after "="; a later matching line
    ''' overwrites an earlier one.
    ''' </summary>
    Private Function Convert_CLIStatusToObject(ByVal CLI_Status As String, ByRef CorioAPIWindow As clsCorioWindowAPI) As Boolean

        CorioAPIWindow = New clsCorioWindowAPI

        ' Splitting on CR alone leaves any LF at the start of the next line; SplitByEqual trims
        ' the value, so the stored numbers carry no line breaks.
        Dim sWindowSplit() As String = CLI_Status.Split(CType(vbCr, Char))

        Dim sStrLine As String = ""

        For Each sStrLine In sWindowSplit
            If sStrLine.ToLower.Contains(".canwidth") Then
                CorioAPIWindow.CanWidth = SplitByEqual(sStrLine)
            End If
            If sStrLine.ToLower.Contains(".canheight") Then
                CorioAPIWindow.CanHeight = SplitByEqual(sStrLine)
            End If
            If sStrLine.ToLower.Contains(".canxcentre") Then
                CorioAPIWindow.CanXCentre = SplitByEqual(sStrLine)
            End If
            If sStrLine.ToLower.Contains(".canycentre") Then
                CorioAPIWindow.CanYCentre = SplitByEqual(sStrLine)
            End If
        Next
    End Function

    ''' <summary>
    ''' Returns the trimmed text after "=" for a line with exactly one "=", so Window1.CanWidth =
    ''' 320 gives "320". With no "=" it returns an empty string; with two or more, the function ends
    ''' without a Return and yields Nothing.
    ''' </summary>
    Private Function SplitByEqual(ByVal Value As String) As String

        If Value.Contains("=") Then
            Dim sSplit() As String = Value.Split("="c)
            If sSplit IsNot Nothing Then
                If sSplit.Length = 2 Then
                    Return sSplit(1).Trim
                End If
            End If
        Else
            Return ""
        End If

    End Function


    ''' <summary>
    ''' GET on sURL with Basic authentication and a one-second timeout; on HTTP 200 the body text
    ''' goes to JSON_Rsp and True is returned. Other statuses that return normally set JSON_Rsp to
    ''' empty; any exception returns False with JSON_Rsp unchanged.
    ''' </summary>
    Private Function GET_WindowStatus_REST(ByRef JSON_Rsp As String) As Boolean

        Try

            Net.ServicePointManager.Expect100Continue = True
            Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls
            ' The second assignment replaces the first, leaving TLS 1.0, 1.1 and 1.2 enabled
            ' process-wide for every later request.
            Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls Or Net.SecurityProtocolType.Tls11 Or Net.SecurityProtocolType.Tls12

            Dim request As Net.HttpWebRequest = System.Net.WebRequest.Create(sURL)
            request.Headers.Add("Authorization", "Basic " & GetEncodeHeader)
            request.PreAuthenticate = True
            request.Timeout = 1000
            request.Method = "GET"

            Dim responseStream As IO.Stream = Nothing
            Dim response As Net.HttpWebResponse = Nothing
            Dim gblnReturn As Boolean = False

            Try
                response = request.GetResponse

                If response.StatusCode = Net.HttpStatusCode.OK Then
                    gblnReturn = True
                    responseStream = response.GetResponseStream()

                    Dim reader As New IO.StreamReader(responseStream)

                    'Returned Params in Response from GET
                    JSON_Rsp = reader.ReadToEnd

                    reader.Close()
                    reader.Dispose()
                    reader = Nothing
                    responseStream.Close()
                Else
                    JSON_Rsp = ""
                End If

                responseStream = Nothing
                response.Close()
                response = Nothing
                request = Nothing


                Return gblnReturn

            Catch ex As Exception
                Return False
            End Try

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' POSTs only the first string of JSON_CMDs as a JSON body with Basic authentication; the rest
    ''' of the list is not sent and no response is read. An empty list makes JSON_CMDs(0) throw,
    ''' which the outer Catch turns into False.
    ''' </summary>
    Private Function POST_LoadPreset(ByRef JSON_CMDs As List(Of String)) As Boolean

        Console.WriteLine("POST_WindowUpdate")

        Try

            Net.ServicePointManager.Expect100Continue = True
            Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls
            Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls Or Net.SecurityProtocolType.Tls11 Or Net.SecurityProtocolType.Tls12

            ' ContentLength is set from these bytes, and the body below is encoded the same way,
            ' so the declared and written lengths match.
            Dim bytes As Byte() = System.Text.Encoding.Default.GetBytes(JSON_CMDs(0))

            Dim request As Net.HttpWebRequest = System.Net.WebRequest.Create(sURL)
            request.Headers.Add("Authorization", "Basic " & GetEncodeHeader)
            request.PreAuthenticate = True
            request.ContentType = "application/json"
            request.ContentLength = bytes.Length
            request.Method = "POST"

            Dim gblnReturn As Boolean = False

            Try

                Dim requestStream As IO.Stream = request.GetRequestStream()

                Dim strCommand As String = JSON_CMDs(0)

                Console.WriteLine("Send: " & strCommand)


                'Write the Command to the REST API Request Stream
                bytes = System.Text.Encoding.Default.GetBytes(JSON_CMDs(0))
                requestStream.Write(bytes, 0, bytes.Length)
                requestStream.Flush()
                requestStream.Close()
                requestStream.Dispose()


                request = Nothing

                Return gblnReturn

            Catch ex As Exception
                Console.WriteLine(ex.Message)
                Return False
            End Try

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Same as POST_LoadPreset but with the PUT method and no timeout set; only JSON_CMDs(0) is
    ''' sent.
    ''' </summary>
    Private Function PUT_WindowUpdate2(ByRef JSON_CMDs As List(Of String)) As Boolean

        Console.WriteLine("PUT_WindowUpdate")

        Try

            Net.ServicePointManager.Expect100Continue = True
            Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls
            Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls Or Net.SecurityProtocolType.Tls11 Or Net.SecurityProtocolType.Tls12

            Dim bytes As Byte() = System.Text.Encoding.Default.GetBytes(JSON_CMDs(0))

            Dim request As Net.HttpWebRequest = System.Net.WebRequest.Create(sURL)
            request.Headers.Add("Authorization", "Basic " & GetEncodeHeader)
            request.PreAuthenticate = True
            request.ContentType = "application/json"
            request.ContentLength = bytes.Length
            request.Method = "PUT"

            Dim gblnReturn As Boolean = False

            Try

                Dim requestStream As IO.Stream = request.GetRequestStream()

                Dim strCommand As String = JSON_CMDs(0)

                Console.WriteLine("Send: " & strCommand)


                'Write the Command to the REST API Request Stream
                bytes = System.Text.Encoding.Default.GetBytes(JSON_CMDs(0))
                requestStream.Write(bytes, 0, bytes.Length)
                requestStream.Flush()
                requestStream.Close()
                requestStream.Dispose()


                request = Nothing

                Return gblnReturn

            Catch ex As Exception
                Console.WriteLine(ex.Message)
                Return False
            End Try

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' PUTs JSON_Rsp as the body to sURL and returns True only when the response status is 200. Any
    ''' exception, including the WebException that HttpWebRequest raises for error statuses or the
    ''' one-second timeout, returns False.
    ''' </summary>
    Private Function PUT_WindowUpdate(ByRef JSON_Rsp As String) As Boolean

        Dim sw As New Stopwatch
        sw.Start()

        Try

            ' Unlike the other REST helpers, this one leaves Expect100Continue as it is.
            Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls
            Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls Or Net.SecurityProtocolType.Tls11 Or Net.SecurityProtocolType.Tls12

            Dim bytes As Byte() = System.Text.Encoding.Default.GetBytes(JSON_Rsp)

            Dim request As Net.HttpWebRequest = System.Net.WebRequest.Create(sURL)
            request.Headers.Add("Authorization", "Basic " & GetEncodeHeader)

            request.PreAuthenticate = True
            request.ContentType = "application/json"
            request.ContentLength = bytes.Length
            request.Method = "PUT"
            request.Timeout = 1000

            Dim gblnReturn As Boolean = False

            Try

                Dim requestStream As IO.Stream = request.GetRequestStream()

                'Write the Command to the REST API Request Stream
                requestStream.Write(bytes, 0, bytes.Length)
                requestStream.Close()
                requestStream.Dispose()

                Dim response As Net.HttpWebResponse = request.GetResponse
                If response.StatusCode = Net.HttpStatusCode.OK Then
                    gblnReturn = True
                End If
                response.Close()

                request = Nothing

                Return gblnReturn

            Catch ex As Exception
                Return False
            End Try

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Reads one value from a JSON object by a SelectToken path. A numeric value is converted to
    ''' Int32 and back to text in iReturn, so "42.0" becomes "42"; a value outside Int32 range sets
    ''' "-32000" and returns False. A non-numeric value leaves iReturn untouched and still returns
    ''' True.
    ''' </summary>
    Private Function ParseJSON(ByVal sJSON As String, ByVal sSearchFor As String, ByRef iReturn As String) As Boolean

        'sSearchFor e.g. $.current_impression.impression_percentage

        Dim GET_Error As Boolean = False

        Dim oJSON As New Newtonsoft.Json.Linq.JObject

        Try
            ' Without a target type, DeserializeObject gives a JObject for object text; an array
            ' or scalar fails the assignment to JObject, and the Catch turns that into False.
            oJSON = JsonConvert.DeserializeObject(sJSON)
        Catch ex As Exception
            GET_Error = True
        End Try

        If GET_Error Then
            Return False

        Else

            'Try and Parse the Value Requested
            Dim sError As Boolean = False
            Try

                Dim myvalue As String = ""

                'Single Result
                myvalue = CType(oJSON.SelectToken(sSearchFor), String)

                If IsNumeric(myvalue) Then
                    'Found, Parse As Integer
                    Try
                        iReturn = CType(myvalue, Int32)
                    Catch ex As Exception
                        sError = True
                        iReturn = -32000
                    End Try
                End If

                LOG(sSearchFor & " = " & myvalue)
                myvalue = Nothing

            Catch ex As Exception
                If ex.Message IsNot Nothing Then
                    If String.IsNullOrEmpty(ex.Message) = False Then
                    End If
                End If
                Return False

            End Try

            If sError Then
                'Error Parsing
                Return False

            Else
                'Parsing Successful
                Return True

            End If
        End If

    End Function
    ''' <summary>
    ''' Clamps each negative position or size to 0 on the given object, then serialises the whole
    ''' object with Json.NET.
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
    ''' Produces one CRLF-separated block: StartBatch, the four assignments prefixed by the window
    ''' name, and EndBatch. For Window1 at centre 260,90 with size 320x180, it yields lines from
    ''' Window1.CanXCentre=260 to Window1.CanHeight=180. Negative values are clamped to 0 first, as
    ''' in the JSON form.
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

        Dim CLI_Batch As String = "StartBatch" & vbCrLf
        CLI_Batch = CLI_Batch & sWindowName & ".CanXCentre=" & TV1Window.CanXCentre & vbCrLf
        CLI_Batch = CLI_Batch & sWindowName & ".CanYCentre=" & TV1Window.CanYCentre & vbCrLf
        CLI_Batch = CLI_Batch & sWindowName & ".CanWidth=" & TV1Window.CanWidth & vbCrLf
        CLI_Batch = CLI_Batch & sWindowName & ".CanHeight=" & TV1Window.CanHeight & vbCrLf
        CLI_Batch = CLI_Batch & "EndBatch" & vbCrLf

        Return CLI_Batch

    End Function

End Module
