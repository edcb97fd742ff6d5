' Sends window size and position commands, and chroma key on/off commands, to a device over either
' a serial port or TCP. The form of IPAddress picks the route: text with a dot goes to the
' network, text containing "COM" opens that serial port, and anything else sends nothing.
' SetParams stores a rectangle under a lock and starts the background worker. The worker copies
' the rectangle, clamps negative positions and writes width, height, X and Y text commands
' followed by "1TK". RunWorkerCompleted starts another run if a newer rectangle arrived meanwhile.
' ChromaOnOff sends on the caller's thread, and serial sends are serialized by locking the port
' object.
Imports System.IO.Ports
Imports System.Net
Imports System.Net.Sockets

Public Class clsAnalogWay

    ''' <summary>
    ''' One port object per instance, reconfigured, opened and closed on every send, and also used
    ''' as the lock that keeps the worker's and ChromaOnOff's serial writes from interleaving.
    ''' </summary>
    Private ReadOnly myComPort As New SerialPort
    ''' <summary>
    ''' Holds either a dotted network address or a serial port name such as "COM3"; the text itself
    ''' decides which route a send takes.
    ''' </summary>
    Private myIP As String
    Private myIP_Port As Integer
    Public Property IPAddress() As String
        Get
            Return myIP
        End Get
        Set(ByVal value As String)
            myIP = value
        End Set
    End Property
    ''' <summary>
    ''' Read only on the network route; a value of 0 counts as unset there and blocks the send.
    ''' </summary>
    Public Property IPPort() As Integer
        Get
            Return myIP_Port
        End Get
        Set(ByVal value As Integer)
            myIP_Port = value
        End Set
    End Property

#Region "BackGround Worker"
    ''' <summary>
    ''' Runs DoWork off the caller's thread so SetParams returns at once; one worker per instance.
    ''' </summary>
    Private WithEvents bgWorker As New System.ComponentModel.BackgroundWorker

    ''' <summary>
    ''' Shared, so all instances share one pending rectangle. SetParams writes it, and the worker
    ''' copies it once before sending.
    ''' </summary>
    Private Shared NewSizeLoc As Rectangle
    ''' <summary>
    ''' Guards NewSizeLoc together with sizeLocPending so the rectangle and its flag change as a
    ''' pair.
    ''' </summary>
    Private Shared ReadOnly sizeLocLock As New Object
    ''' <summary>
    ''' Per-instance flag: True from SetParams until DoWork takes its copy, which is how
    ''' RunWorkerCompleted knows a newer rectangle is waiting.
    ''' </summary>
    Private sizeLocPending As Boolean
    Private Sub bgWorker_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgWorker.DoWork
        Dim sizeLoc As Rectangle
        ' Copying under the lock means a SetParams call during the send cannot alter the values
        ' mid-way; clearing the flag here lets a call that lands after the copy set it again and
        ' trigger a rerun.
        SyncLock sizeLocLock
            sizeLoc = NewSizeLoc
            sizeLocPending = False
        End SyncLock
        ' Comparing with Nothing tests against the all-zero Rectangle, so a 0,0,0,0 request is
        ' treated as nothing stored and sends nothing.
        If sizeLoc = Nothing Then Exit Sub
        ' Negative positions are clamped to 0 in the copy.
        If sizeLoc.X < 0 Then sizeLoc.X = 0
        If sizeLoc.Y < 0 Then sizeLoc.Y = 0

        ' IPPort = Nothing means port 0, which counts as unset only for a dotted network address.
        If IPAddress = "" OrElse (IPPort = Nothing And Me.IPAddress.Split(".").Length > 1) Then Exit Sub
        If Me.IPAddress.Split(".").Length > 1 Then
            'Network
            SetParamsNet(sizeLoc)
        Else
            ' Upper-casing lets "com3" match as well, while PortName below still gets the text as
            ' typed.
            If Me.IPAddress.ToUpper.Contains("COM") = True Then
                'Com
                SyncLock myComPort
                ' 9600 baud, 8 data bits, no parity, one stop bit is set on every send because the
                ' same port object is reopened each time.
                With myComPort
                    .BaudRate = 9600
                    .DataBits = 8
                    .Parity = Parity.None
                    .StopBits = StopBits.One
                    .PortName = Me.IPAddress
                End With

                Try
                    ' If Open throws (port missing or in use) the Catch closes the port and prints
                    ' the error; nothing reaches the caller, whose SetParams already returned
                    ' True.
                    myComPort.Open()
                    'Analog Way: 1TK 1080i
                    'Analog Way: 1TK 1080p
                    'Analog Way: 1TK 720p

                    Dim DataS As Byte()
                    ' Example: a 1920x1080 rectangle at (-10, 40), after clamping to X=0, sends
                    ' "1,2,1920pW", "1,2,1080pS", "1,2,32768pH", "1,2,32808pV" and then "1TK".
                    DataS = StrToByteArray("1,2," & sizeLoc.Width.ToString & "pW")
                    myComPort.Write(DataS, 0, DataS.Length)
                    ' Five 150 ms pauses mean a full serial send holds the port lock for at least
                    ' 750 ms.
                    System.Threading.Thread.Sleep(150)
                    DataS = StrToByteArray("1,2," & sizeLoc.Height.ToString & "pS")
                    myComPort.Write(DataS, 0, DataS.Length)
                    System.Threading.Thread.Sleep(150)
                    ' In VB + binds tighter than &, so 32768 is added to X as a number before the
                    ' text is joined; X=25 gives "1,2,32793pH".
                    DataS = StrToByteArray("1,2," & 32768 + sizeLoc.X & "pH") '32768
                    myComPort.Write(DataS, 0, DataS.Length)
                    System.Threading.Thread.Sleep(150)
                    DataS = StrToByteArray("1,2," & 32768 + sizeLoc.Y & "pV")
                    myComPort.Write(DataS, 0, DataS.Length)
                    System.Threading.Thread.Sleep(150)
                    DataS = StrToByteArray("1TK")
                    myComPort.Write(DataS, 0, DataS.Length)
                    System.Threading.Thread.Sleep(150)

                    ' The port is closed after each send, so it is not held between calls and
                    ' other code may open it meanwhile.
                    myComPort.Close()
                Catch ex As Exception
                    myComPort.Close()

                    Debug.Print(ex.ToString)
                End Try
                End SyncLock
            Else
                'IP for Web Scaleing
            End If
        End If
    End Sub

    ''' <summary>
    ''' When a SetParams call came in after DoWork took its copy, the flag is True again and this
    ''' starts one more run with the latest rectangle; any rectangles replaced in between are never
    ''' sent.
    ''' </summary>
    Private Sub bgWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWorker.RunWorkerCompleted
        ' A rectangle stored while the worker was busy is sent by a further run.
        If sizeLocPending And Not bgWorker.IsBusy Then bgWorker.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Stores the rectangle and starts the worker, then returns True at once whatever the send
    ''' later does. A call made while the worker is busy starts no new run at once; the stored
    ''' rectangle is replaced and sent by a further run when the current one ends.
    ''' </summary>
    Public Function SetParams(ByVal rNewSizeLoc As System.Drawing.Rectangle) As Boolean
        SyncLock sizeLocLock
            NewSizeLoc = rNewSizeLoc
            sizeLocPending = True
        End SyncLock
        ' Resets only the local ByVal copy; the caller's rectangle is unchanged.
        rNewSizeLoc = Nothing

        With Me.bgWorker
            .WorkerReportsProgress = False
            .WorkerSupportsCancellation = False
            ' While a run is in progress nothing starts here; the stored rectangle is picked up
            ' through RunWorkerCompleted instead.
            If .IsBusy = False And .CancellationPending = False Then
                .RunWorkerAsync()
            End If
        End With
        Return True
    End Function

    ''' <summary>
    ''' Opens a new TCP connection per call, writes the same five commands as the serial route with
    ''' 50 ms gaps and a 250 ms gap before "1TK", then closes. Returns True once all are written and
    ''' False if the stream cannot both read and write or if anything throws; DoWork ignores the
    ''' result.
    ''' </summary>
    Private Function SetParamsNet(ByVal NewSizeLoc As Rectangle) As Boolean
        ' The parameter hides the shared field of the same name, so this clamping changes only the
        ' local copy.
        If NewSizeLoc.X < 0 Then NewSizeLoc.X = 0
        If NewSizeLoc.Y < 0 Then NewSizeLoc.Y = 0

        If IPAddress = "" Or IPPort = Nothing Then SetParamsNet = False
        Dim client As New TcpClient
        Try
            ' Connect blocks until connected or throws; any exception goes to the Catch and the
            ' result becomes False.
            client.Connect(IPAddress, IPPort)

            Dim nwStream As NetworkStream = client.GetStream
            ' A write not finished within 10 ms throws and ends in the Catch with False.
            nwStream.WriteTimeout = 10

            Dim CMD As String
            If nwStream.CanWrite And nwStream.CanRead Then
                CMD = "1,2,"
                CMD += NewSizeLoc.Width.ToString & "pW"
                Dim sendBytesA As [Byte]() = StrToByteArray(CMD)
                ' Using CMD.Length as the byte count relies on the command text being plain ASCII,
                ' where UTF-8 gives one byte per character.
                nwStream.Write(sendBytesA, 0, CMD.Length)
                System.Threading.Thread.Sleep(50)

                CMD = ""
                CMD = "1,2,"
                CMD += NewSizeLoc.Height.ToString & "pS"
                Dim sendBytesB As [Byte]() = StrToByteArray(CMD)
                nwStream.Write(sendBytesB, 0, CMD.Length)
                System.Threading.Thread.Sleep(50)

                CMD = ""
                CMD = "1,2,"
                ' Same numeric offset as the serial route: Y or X plus 32768 before joining, e.g.
                ' X=0 gives "1,2,32768pH".
                CMD += 32768 + NewSizeLoc.X & "pH"
                Dim sendBytesC As [Byte]() = StrToByteArray(CMD)
                nwStream.Write(sendBytesC, 0, CMD.Length)
                System.Threading.Thread.Sleep(50)

                CMD = ""
                CMD = "1,2,"
                CMD += 32768 + NewSizeLoc.Y & "pV"
                Dim sendBytesD As [Byte]() = StrToByteArray(CMD)
                nwStream.Write(sendBytesD, 0, CMD.Length)
                System.Threading.Thread.Sleep(250)

                CMD = ""
                CMD = "1TK"
                Dim sendBytesK As [Byte]() = StrToByteArray(CMD)
                nwStream.Write(sendBytesK, 0, sendBytesK.Length)
                'Analog Way: 1TK 1080i
                'Analog Way: 1TK 1080p
                'Analog Way: 1TK 720p

                client.Close()
                SetParamsNet = True
                nwStream.Dispose()
                client = Nothing
                CMD = Nothing
            Else
                SetParamsNet = False
            End If

        Catch ex As Exception
            If client.Connected = True Then client.Close()
            client.Close()
            SetParamsNet = False
            Dim tmpStr As String
            tmpStr = ex.Message
        End Try
    End Function
#End Region

#Region "Chroma Key Toggle"
    ''' <summary>
    ''' Turns chroma keying on or off. Returns False when the address, or a network address's port,
    ''' is unset, when the address is neither dotted nor a COM name, or when sending throws.
    ''' </summary>
    Public Function ChromaOnOff(ByVal ChromaEnabled As Boolean) As Boolean
        If IPAddress = "" OrElse (IPPort = Nothing And Me.IPAddress.Split(".").Length > 1) Then Return False

        Dim rtn As Boolean = False
        If Me.IPAddress.Split(".").Length > 1 Then
            'Network
            rtn = ChromaByNet(ChromaEnabled)
        Else
            If Me.IPAddress.ToUpper.Contains("COM") = True Then
                'Com

                SyncLock myComPort
                With myComPort
                    .BaudRate = 9600
                    .DataBits = 8
                    .Parity = Parity.None
                    .StopBits = StopBits.One
                    .PortName = Me.IPAddress
                End With

                Try
                    myComPort.Open()
                    Dim DataS As Byte()

                    ' "8,2KT" turns keying on and "8,0KT" turns it off; the same text is used on
                    ' the network route.
                    If ChromaEnabled = True Then
                        DataS = StrToByteArray("8,2KT")
                    Else
                        DataS = StrToByteArray("8,0KT")
                    End If
                    ' Debug.Print is compiled only into debug builds, so this echo of the command
                    ' has no effect in release builds.
                    Debug.Print(System.Text.Encoding.UTF8.GetString(DataS))
                    myComPort.Write(DataS, 0, DataS.Length)
                    System.Threading.Thread.Sleep(150)
                    myComPort.Close()
                    rtn = True
                Catch ex As Exception
                    myComPort.Close()
                    rtn = False
                End Try
                End SyncLock
            Else
                'IP for Web Scaleing
            End If
        End If

        ' Stays False for an address that is neither dotted nor a COM name, since no branch sets
        ' it.
        Return rtn
    End Function

    ''' <summary>
    ''' Opens one TCP connection, writes a single command with no pause, and closes; True after the
    ''' write, False if the stream cannot both read and write or if anything throws.
    ''' </summary>
    Private Function ChromaByNet(ByVal ChromaEnabled As Boolean) As Boolean
        Dim client As New TcpClient
        Try
            client.Connect(IPAddress, IPPort)
            Dim nwStream As NetworkStream = client.GetStream
            ' As in SetParamsNet, a write that does not finish within 10 ms throws and the method
            ' returns False.
            nwStream.WriteTimeout = 10

            Dim CMD As String

            If nwStream.CanWrite And nwStream.CanRead Then
                ' The text order here matches the serial form: "8,2KT".
                If ChromaEnabled = True Then
                    CMD = "8,2KT"
                Else 'chroma off
                    CMD = "8,0KT"
                End If

                Dim sendBytesC As [Byte]() = StrToByteArray(CMD)
                nwStream.Write(sendBytesC, 0, CMD.Length)
                client.Close()
                nwStream.Dispose()
                client = Nothing
                CMD = Nothing

                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            If client.Connected = True Then client.Close()
            client.Close()
            Return False
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Encodes as UTF-8; for the ASCII command texts used here that is one byte per character, e.g.
    ''' "1TK" gives 3 bytes.
    ''' </summary>
    Public Shared Function StrToByteArray(ByVal str As String) As Byte()
        Dim encoding As New System.Text.UTF8Encoding
        Return encoding.GetBytes(str)
    End Function

    ''' <summary>
    ''' Builds a 20-byte frame: byte 0 is &amp;H46, then each field byte as two hex ASCII characters
    ''' (length 04 00, address 41 02, command 20), three data bytes, a two-character checksum and a
    ''' carriage return. The checksum is the sum of the eight field bytes modulo 256.
    ''' </summary>
    Private Function GenerateWindowWidthCMD(ByVal NewWidth As Integer) As Byte()
        Dim RESBYTEARY(19) As Byte

        RESBYTEARY(0) = &H46
        Dim byteLenH As Byte = &H4
        RESBYTEARY(1) = Asc(byteLenH.ToString("x2").Substring(0, 1))
        RESBYTEARY(2) = Asc(byteLenH.ToString("x2").Substring(1, 1))

        Dim byteLenL As Byte = &H0
        RESBYTEARY(3) = Asc(byteLenL.ToString("x2").Substring(0, 1))
        RESBYTEARY(4) = Asc(byteLenL.ToString("x2").Substring(1, 1))

        Dim byteAdrH As Byte = &H41
        RESBYTEARY(5) = Asc(byteAdrH.ToString("x2").Substring(0, 1))
        RESBYTEARY(6) = Asc(byteAdrH.ToString("x2").Substring(1, 1))

        Dim byteAdrL As Byte = &H2
        RESBYTEARY(7) = Asc(byteAdrL.ToString("x2").Substring(0, 1))
        RESBYTEARY(8) = Asc(byteAdrL.ToString("x2").Substring(1, 1))

        Dim byteCmd As Byte = &H20
        RESBYTEARY(9) = Asc(byteCmd.ToString("x2").Substring(0, 1))
        RESBYTEARY(10) = Asc(byteCmd.ToString("x2").Substring(1, 1))

        ' Hex gives upper-case digits, so the data characters are upper case while the fixed
        ' fields, formatted with "x2", are lower case. Example: 1920 = &H780 becomes "000780",
        ' giving data bytes 00, 07, 80.
        Dim tHex As String = Hex(NewWidth)
        ' The value is encoded in full only from 0 to 16,777,215, which fits in six hex digits.
        tHex = tHex.PadLeft(6, "0")
        Dim byteDataH As Byte = Convert.ToInt32(tHex.Substring(0, 2), 16)
        RESBYTEARY(11) = Asc(tHex.Substring(0, 1))
        RESBYTEARY(12) = Asc(tHex.Substring(1, 1))
        Dim byteDataM As Byte = Convert.ToInt32(tHex.Substring(2, 2), 16)
        RESBYTEARY(13) = Asc(tHex.Substring(2, 1))
        RESBYTEARY(14) = Asc(tHex.Substring(3, 1))
        Dim byteDataL As Byte = Convert.ToInt32(tHex.Substring(4, 2), 16)
        RESBYTEARY(15) = Asc(tHex.Substring(4, 1))
        RESBYTEARY(16) = Asc(tHex.Substring(5, 1))

        Dim byteSum As Integer = 0
        byteSum = byteSum + byteLenH
        byteSum = byteSum + byteLenL
        byteSum = byteSum + byteAdrH
        byteSum = byteSum + byteAdrL
        byteSum = byteSum + byteCmd
        byteSum = byteSum + byteDataH
        byteSum = byteSum + byteDataM
        byteSum = byteSum + byteDataL

        ' The loop works as modulo 256; eight bytes sum to at most 2040, so it runs at most 7
        ' times. For width 1920: 4+0+65+2+32+0+7+128 = 238, written as "ee".
        Do While byteSum > 255
            byteSum -= 256
        Loop
        RESBYTEARY(17) = Asc(byteSum.ToString("x2").Substring(0, 1))
        RESBYTEARY(18) = Asc(byteSum.ToString("x2").Substring(1, 1))

        RESBYTEARY(19) = &HD ' CarrageReturn

        Return RESBYTEARY
    End Function
    ''' <summary>
    ''' Same frame as the width command with command byte &amp;H22. Example: 1080 = &amp;H438 gives
    ''' "000438", and the checksum 4+65+2+34+0+4+56 = 165 is written as "a5".
    ''' </summary>
    Private Function GenerateWindowHeightCMD(ByVal NewHeight As Integer) As Byte()
        Dim RESBYTEARY(19) As Byte

        RESBYTEARY(0) = &H46
        Dim byteLenH As Byte = &H4
        RESBYTEARY(1) = Asc(byteLenH.ToString("x2").Substring(0, 1))
        RESBYTEARY(2) = Asc(byteLenH.ToString("x2").Substring(1, 1))

        Dim byteLenL As Byte = &H0
        RESBYTEARY(3) = Asc(byteLenL.ToString("x2").Substring(0, 1))
        RESBYTEARY(4) = Asc(byteLenL.ToString("x2").Substring(1, 1))

        Dim byteAdrH As Byte = &H41
        RESBYTEARY(5) = Asc(byteAdrH.ToString("x2").Substring(0, 1))
        RESBYTEARY(6) = Asc(byteAdrH.ToString("x2").Substring(1, 1))

        Dim byteAdrL As Byte = &H2
        RESBYTEARY(7) = Asc(byteAdrL.ToString("x2").Substring(0, 1))
        RESBYTEARY(8) = Asc(byteAdrL.ToString("x2").Substring(1, 1))

        Dim byteCmd As Byte = &H22
        RESBYTEARY(9) = Asc(byteCmd.ToString("x2").Substring(0, 1))
        RESBYTEARY(10) = Asc(byteCmd.ToString("x2").Substring(1, 1))

        Dim tHex As String = Hex(NewHeight)
        tHex = tHex.PadLeft(6, "0")
        Dim byteDataH As Byte = Convert.ToInt32(tHex.Substring(0, 2), 16)
        RESBYTEARY(11) = Asc(tHex.Substring(0, 1))
        RESBYTEARY(12) = Asc(tHex.Substring(1, 1))
        Dim byteDataM As Byte = Convert.ToInt32(tHex.Substring(2, 2), 16)
        RESBYTEARY(13) = Asc(tHex.Substring(2, 1))
        RESBYTEARY(14) = Asc(tHex.Substring(3, 1))
        Dim byteDataL As Byte = Convert.ToInt32(tHex.Substring(4, 2), 16)
        RESBYTEARY(15) = Asc(tHex.Substring(4, 1))
        RESBYTEARY(16) = Asc(tHex.Substring(5, 1))

        Dim byteSum As Integer = 0
        byteSum = byteSum + byteLenH
        byteSum = byteSum + byteLenL
        byteSum = byteSum + byteAdrH
        byteSum = byteSum + byteAdrL
        byteSum = byteSum + byteCmd
        byteSum = byteSum + byteDataH
        byteSum = byteSum + byteDataM
        byteSum = byteSum + byteDataL

        Do While byteSum > 255
            byteSum -= 256
        Loop
        RESBYTEARY(17) = Asc(byteSum.ToString("x2").Substring(0, 1))
        RESBYTEARY(18) = Asc(byteSum.ToString("x2").Substring(1, 1))

        RESBYTEARY(19) = &HD ' CarrageReturn

        Return RESBYTEARY
    End Function
    ''' <summary>
    ''' Same frame with command byte &amp;H1F; the position is encoded as given, with none of the
    ''' 32768 offset the text commands add.
    ''' </summary>
    Private Function GenerateWindowPosXCMD(ByVal PosX As Integer) As Byte()
        Dim RESBYTEARY(19) As Byte

        RESBYTEARY(0) = &H46
        Dim byteLenH As Byte = &H4
        RESBYTEARY(1) = Asc(byteLenH.ToString("x2").Substring(0, 1))
        RESBYTEARY(2) = Asc(byteLenH.ToString("x2").Substring(1, 1))

        Dim byteLenL As Byte = &H0
        RESBYTEARY(3) = Asc(byteLenL.ToString("x2").Substring(0, 1))
        RESBYTEARY(4) = Asc(byteLenL.ToString("x2").Substring(1, 1))

        Dim byteAdrH As Byte = &H41
        RESBYTEARY(5) = Asc(byteAdrH.ToString("x2").Substring(0, 1))
        RESBYTEARY(6) = Asc(byteAdrH.ToString("x2").Substring(1, 1))

        Dim byteAdrL As Byte = &H2
        RESBYTEARY(7) = Asc(byteAdrL.ToString("x2").Substring(0, 1))
        RESBYTEARY(8) = Asc(byteAdrL.ToString("x2").Substring(1, 1))

        Dim byteCmd As Byte = &H1F
        RESBYTEARY(9) = Asc(byteCmd.ToString("x2").Substring(0, 1))
        RESBYTEARY(10) = Asc(byteCmd.ToString("x2").Substring(1, 1))

        Dim tHex As String = Hex(PosX)
        tHex = tHex.PadLeft(6, "0")
        Dim byteDataH As Byte = Convert.ToInt32(tHex.Substring(0, 2), 16)
        RESBYTEARY(11) = Asc(tHex.Substring(0, 1))
        RESBYTEARY(12) = Asc(tHex.Substring(1, 1))
        Dim byteDataM As Byte = Convert.ToInt32(tHex.Substring(2, 2), 16)
        RESBYTEARY(13) = Asc(tHex.Substring(2, 1))
        RESBYTEARY(14) = Asc(tHex.Substring(3, 1))
        Dim byteDataL As Byte = Convert.ToInt32(tHex.Substring(4, 2), 16)
        RESBYTEARY(15) = Asc(tHex.Substring(4, 1))
        RESBYTEARY(16) = Asc(tHex.Substring(5, 1))

        Dim byteSum As Integer = 0
        byteSum = byteSum + byteLenH
        byteSum = byteSum + byteLenL
        byteSum = byteSum + byteAdrH
        byteSum = byteSum + byteAdrL
        byteSum = byteSum + byteCmd
        byteSum = byteSum + byteDataH
        byteSum = byteSum + byteDataM
        byteSum = byteSum + byteDataL

        Do While byteSum > 255
            byteSum -= 256
        Loop
        RESBYTEARY(17) = Asc(byteSum.ToString("x2").Substring(0, 1))
        RESBYTEARY(18) = Asc(byteSum.ToString("x2").Substring(1, 1))

        RESBYTEARY(19) = &HD ' CarrageReturn

        Return RESBYTEARY
    End Function
    ''' <summary>
    ''' Same frame with command byte &amp;H21; as with X, the value is encoded as given with no
    ''' offset.
    ''' </summary>
    Private Function GenerateWindowPosYCMD(ByVal PosY As Integer) As Byte()
        Dim RESBYTEARY(19) As Byte

        RESBYTEARY(0) = &H46
        Dim byteLenH As Byte = &H4
        RESBYTEARY(1) = Asc(byteLenH.ToString("x2").Substring(0, 1))
        RESBYTEARY(2) = Asc(byteLenH.ToString("x2").Substring(1, 1))

        Dim byteLenL As Byte = &H0
        RESBYTEARY(3) = Asc(byteLenL.ToString("x2").Substring(0, 1))
        RESBYTEARY(4) = Asc(byteLenL.ToString("x2").Substring(1, 1))

        Dim byteAdrH As Byte = &H41
        RESBYTEARY(5) = Asc(byteAdrH.ToString("x2").Substring(0, 1))
        RESBYTEARY(6) = Asc(byteAdrH.ToString("x2").Substring(1, 1))

        Dim byteAdrL As Byte = &H2
        RESBYTEARY(7) = Asc(byteAdrL.ToString("x2").Substring(0, 1))
        RESBYTEARY(8) = Asc(byteAdrL.ToString("x2").Substring(1, 1))

        Dim byteCmd As Byte = &H21
        RESBYTEARY(9) = Asc(byteCmd.ToString("x2").Substring(0, 1))
        RESBYTEARY(10) = Asc(byteCmd.ToString("x2").Substring(1, 1))

        Dim tHex As String = Hex(PosY)
        tHex = tHex.PadLeft(6, "0")
        Dim byteDataH As Byte = Convert.ToInt32(tHex.Substring(0, 2), 16)
        RESBYTEARY(11) = Asc(tHex.Substring(0, 1))
        RESBYTEARY(12) = Asc(tHex.Substring(1, 1))
        Dim byteDataM As Byte = Convert.ToInt32(tHex.Substring(2, 2), 16)
        RESBYTEARY(13) = Asc(tHex.Substring(2, 1))
        RESBYTEARY(14) = Asc(tHex.Substring(3, 1))
        Dim byteDataL As Byte = Convert.ToInt32(tHex.Substring(4, 2), 16)
        RESBYTEARY(15) = Asc(tHex.Substring(4, 1))
        RESBYTEARY(16) = Asc(tHex.Substring(5, 1))

        Dim byteSum As Integer = 0
        byteSum = byteSum + byteLenH
        byteSum = byteSum + byteLenL
        byteSum = byteSum + byteAdrH
        byteSum = byteSum + byteAdrL
        byteSum = byteSum + byteCmd
        byteSum = byteSum + byteDataH
        byteSum = byteSum + byteDataM
        byteSum = byteSum + byteDataL

        Do While byteSum > 255
            byteSum -= 256
        Loop
        RESBYTEARY(17) = Asc(byteSum.ToString("x2").Substring(0, 1))
        RESBYTEARY(18) = Asc(byteSum.ToString("x2").Substring(1, 1))

        RESBYTEARY(19) = &HD ' CarrageReturn

        Return RESBYTEARY
    End Function

End Class
