' Sends window size and position, and a chroma on/off switch, to a display device as short text
' commands over either a serial port or TCP. It also defines serializable settings classes for
' brightness, colour and button pages. SetParams stores the rectangle in shared state and starts a
' BackgroundWorker. DoWork copies the rectangle under a lock, clamps it, and sends it by serial or
' by SetParamsNet depending on whether the address contains a dot. RunWorkerCompleted starts
' another run when a rectangle arrived during a busy one. ChromaOnOff chooses its transport the
' same way but runs on the caller's thread.
Imports System.Drawing
Public Class clsAnalogWay

    ''' <summary>
    ''' One SerialPort object is reconfigured and reopened for every serial send. DoWork and
    ''' ChromaOnOff both lock on it, so the two never use the port at the same time.
    ''' </summary>
    Private myComPort As New System.IO.Ports.SerialPort
    ''' <summary>
    ''' Holds either a dotted network host or a serial port name such as "COM3". The methods below
    ''' tell the two apart by whether the text contains a dot.
    ''' </summary>
    Private myIP As String
    Public Property IPAddress() As String
        Get
            Return myIP
        End Get
        Set(ByVal value As String)
            myIP = value
        End Set
    End Property

    ''' <summary>
    ''' TCP port for network sends. A value of 0 together with a dotted address makes DoWork and
    ''' ChromaOnOff stop before sending anything.
    ''' </summary>
    Private myIP_Port As Integer
    Public Property IPPort() As Integer
        Get
            Return myIP_Port
        End Get
        Set(ByVal value As Integer)
            myIP_Port = value
        End Set
    End Property

    Public Sub New()
    End Sub

    ''' <summary>
    ''' WithEvents wires the DoWork and RunWorkerCompleted handlers below. Each instance has its own
    ''' worker, so at most one run per instance is in flight.
    ''' </summary>
    Private WithEvents bgWorker As New System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' This field is Shared, so all instances share one pending rectangle. The last SetParams call
    ''' from any instance decides what the worker sends; the worker copies it once before sending.
    ''' </summary>
    Private Shared NewSizeLoc As Rectangle
    Private Shared ReadOnly sizeLocLock As New Object
    ''' <summary>
    ''' Set by SetParams and cleared when a run takes its copy; RunWorkerCompleted starts another
    ''' run while it is still True. The flag is per instance, while the rectangle it refers to is
    ''' shared.
    ''' </summary>
    Private sizeLocPending As Boolean
    Private Sub bgWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgWorker.DoWork
        ' This local copy shadows the shared field, so SetParams calls made while the run is under
        ' way do not change what this run sends.
        Dim NewSizeLoc As Rectangle
        SyncLock sizeLocLock
            ' Copying the rectangle and clearing the flag under one lock means any SetParams call
            ' after this point sets the flag again and gets its own run.
            NewSizeLoc = clsAnalogWay.NewSizeLoc
            sizeLocPending = False
        End SyncLock
        ' Comparing a Rectangle with Nothing tests for the all-zero rectangle, so X, Y, Width and
        ' Height all 0 ends the run without sending.
        If NewSizeLoc = Nothing Then Exit Sub
        ' Negative coordinates are clamped to 0 before commands are built; width and height are
        ' not checked.
        If NewSizeLoc.X < 0 Then NewSizeLoc.X = 0
        If NewSizeLoc.Y < 0 Then NewSizeLoc.Y = 0
        ' A blank address, or port 0 with a network address, ends the update without contacting the device.
        If IPAddress = "" OrElse (IPPort = 0 And IPAddress.Split("."c).Length > 1) Then Exit Sub
        ' Any dot routes to TCP. Otherwise the address must contain "COM" in any letter case to be
        ' used as a port name, and an address with neither sends nothing.
        Dim parts() As String = IPAddress.Split("."c)
        If parts.Length > 1 Then
            SetParamsNet(NewSizeLoc)
        Else
            If IPAddress.ToUpper.Contains("COM") Then
                ' The SyncLock covers configuration, open, all five writes and close, so a
                ' concurrent ChromaOnOff waits for the whole update.
                SyncLock myComPort
                With myComPort
                    ' Fixed 9600 baud, 8 data bits, no parity and one stop bit; the port name is
                    ' the address string exactly as given.
                    .BaudRate = 9600
                    .DataBits = 8
                    .Parity = IO.Ports.Parity.None
                    .StopBits = IO.Ports.StopBits.One
                    .PortName = IPAddress
                End With
                Try
                    ' Open throws if the port does not exist or is in use; the Catch then closes
                    ' the port and this update is dropped without retry.
                    myComPort.Open()
                    Dim StrCmd As String = ""
                    Dim byteSerialOutputArray() As Byte
                    'Set the width
                    StrCmd = "1,2," & NewSizeLoc.Width & "pW"
                    byteSerialOutputArray = StrToByteArray(StrCmd)
                    myComPort.Write(byteSerialOutputArray, 0, byteSerialOutputArray.Length)
                    ' The 150 ms pause after each of the five writes means a serial update spends
                    ' at least 750 ms sleeping on the worker thread.
                    System.Threading.Thread.Sleep(150)

                    StrCmd = ""
                    StrCmd = "1,2," & NewSizeLoc.Height & "pS"
                    byteSerialOutputArray = StrToByteArray(StrCmd)
                    myComPort.Write(byteSerialOutputArray, 0, byteSerialOutputArray.Length)
                    System.Threading.Thread.Sleep(150)

                    StrCmd = ""
                    ' X and Y are sent offset by 32768, so a clamped X of 0 goes out as 32768 and
                    ' X=100 goes out as 32868.
                    StrCmd = "1,2," & (32768 + NewSizeLoc.X) & "pH"
                    byteSerialOutputArray = StrToByteArray(StrCmd)
                    myComPort.Write(byteSerialOutputArray, 0, byteSerialOutputArray.Length)
                    System.Threading.Thread.Sleep(150)

                    StrCmd = ""
                    StrCmd = "1,2," & (32768 + NewSizeLoc.Y) & "pV"
                    byteSerialOutputArray = StrToByteArray(StrCmd)
                    myComPort.Write(byteSerialOutputArray, 0, byteSerialOutputArray.Length)
                    System.Threading.Thread.Sleep(150)

                    StrCmd = ""
                    ' "1TK" is written only after all four values have gone out.
                    StrCmd = "1TK"
                    byteSerialOutputArray = StrToByteArray(StrCmd)
                    myComPort.Write(byteSerialOutputArray, 0, byteSerialOutputArray.Length)
                    System.Threading.Thread.Sleep(150)

                    myComPort.Close()
                Catch ex As Exception
                    myComPort.Close()
                End Try
                End SyncLock
            End If
        End If

    End Sub

    Private Sub bgWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWorker.RunWorkerCompleted
        ' A rectangle stored while the worker was busy is sent by a further run.
        If sizeLocPending And Not bgWorker.IsBusy Then bgWorker.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Queues a window update on the background worker and returns at once. If the worker is still
    ''' busy with an earlier update, no new run starts at once; the rectangle is sent by a further
    ''' run when the current one ends. Each run works from the copy taken when it began.
    ''' </summary>
    Public Function SetParams(ByVal rNewSizeLoc As Rectangle) As Boolean
        ' This lock pairs with the one in DoWork, so a run never reads a rectangle whose pending
        ' flag does not match it.
        SyncLock sizeLocLock
            NewSizeLoc = rNewSizeLoc
            sizeLocPending = True
        End SyncLock
        rNewSizeLoc = Nothing
        bgWorker.WorkerReportsProgress = False
        bgWorker.WorkerSupportsCancellation = False
        ' RunWorkerAsync throws InvalidOperationException when the worker is already busy, hence
        ' the IsBusy check.
        If bgWorker.IsBusy = False And bgWorker.CancellationPending = False Then
            bgWorker.RunWorkerAsync()
        End If
        ' Always returns True, because sending happens later on the worker; transport failures are
        ' never reported to the caller.
        Return True
    End Function

    ''' <summary>
    ''' Sends the same five commands as the serial path over one new TCP connection. Returns True
    ''' once "1TK" is written, and False when the stream is not both writable and readable or when
    ''' any step throws.
    ''' </summary>
    Private Function SetParamsNet(ByVal NewSizeLoc As Rectangle) As Boolean
        ' Repeats the clamping done in DoWork, so this method does not depend on its caller for
        ' it.
        If NewSizeLoc.X < 0 Then NewSizeLoc.X = 0
        If NewSizeLoc.Y < 0 Then NewSizeLoc.Y = 0
        If IPAddress = "" Or IPPort = 0 Then SetParamsNet = False
        Dim client = New System.Net.Sockets.TcpClient()

        Try
            ' Connect blocks the worker thread until it succeeds or fails; a failure throws into
            ' the Catch and the method returns False.
            client.Connect(IPAddress, IPPort)
            With client.GetStream()
                ' WriteTimeout is in milliseconds, so a write that cannot finish within 10 ms
                ' throws and ends the update through the Catch.
                .WriteTimeout = 10
                If .CanWrite And .CanRead Then
                    ' Encode the data string into a byte array.   
                    'Set the width
                    Dim StrCmd As String = "1,2," & NewSizeLoc.Width & "pW"
                    ' Writing StrCmd.Length bytes matches the encoded length here, because every
                    ' character of these commands is a single UTF-8 byte.
                    Dim data() As Byte = StrToByteArray(StrCmd)
                    ' Send the message    
                    .Write(data, 0, StrCmd.Length)
                    ' Pauses are 50 ms between values and 250 ms before "1TK", shorter than the
                    ' 150 ms used on every serial write.
                    System.Threading.Thread.Sleep(50)

                    'Set the height
                    StrCmd = ""
                    StrCmd = "1,2," & NewSizeLoc.Height & "pS"
                    data = StrToByteArray(StrCmd)
                    .Write(data, 0, StrCmd.Length)
                    System.Threading.Thread.Sleep(50)

                    'Set Position X
                    StrCmd = ""
                    StrCmd = "1,2," & (32768 + NewSizeLoc.X) & "pH"
                    data = StrToByteArray(StrCmd)
                    .Write(data, 0, StrCmd.Length)
                    System.Threading.Thread.Sleep(50)

                    'Set Position Y
                    StrCmd = ""
                    StrCmd = "1,2," & (32768 + NewSizeLoc.Y) & "pV"
                    data = StrToByteArray(StrCmd)
                    .Write(data, 0, StrCmd.Length)
                    System.Threading.Thread.Sleep(250)

                    'Update the params
                    StrCmd = ""
                    StrCmd = "1TK"
                    data = StrToByteArray(StrCmd)
                    ' The final write uses data.Length; for this ASCII text it equals the string
                    ' length used by the earlier writes.
                    .Write(data, 0, data.Length)
                    '' Close everything.   
                    client.Close()
                    ' Assigning to the function name records True as the result; Exit Function
                    ' below returns it once the client and stream are closed.
                    SetParamsNet = True
                    .Dispose()
                    client = Nothing
                    StrCmd = vbNullString
                    data = Nothing
                    data = Nothing
                    Exit Function
                Else
                    Return False
                End If
            End With
        Catch ex As Exception
            ' The Catch closes the client whether or not Connect had succeeded, releasing the
            ' socket before False is returned.
            If client.Connected Then client.Close()
            client.Close()
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Switches chroma synchronously on the caller's thread, with the same address rules as DoWork.
    ''' It returns False for a blank address or a dotted address with port 0, uses TCP for any
    ''' dotted address, and uses serial for a name containing "COM".
    ''' </summary>
    Public Function ChromaOnOff(ByVal ChromaEnabled As Boolean) As Boolean
        If IPAddress = "" OrElse (IPPort = 0 And IPAddress.Split("."c).Length > 1) Then Return False
        Dim parts() As String = IPAddress.Split("."c)
        If parts.Length > 1 Then
            Return ChromaByNet(ChromaEnabled)
        Else
            ' An address with no dot and no "COM" falls through to the end of the function, which
            ' then returns the Boolean default, False.
            If IPAddress.ToUpper.Contains("COM") Then
                SyncLock myComPort
                With myComPort
                    .BaudRate = 9600
                    .DataBits = 8
                    .Parity = IO.Ports.Parity.None
                    .StopBits = IO.Ports.StopBits.One
                    .PortName = IPAddress
                End With
                Try
                    myComPort.Open()
                    Dim StrCmd As String = ""
                    Dim byteSerialOutputArray() As Byte
                    If ChromaEnabled = True Then
                        ' The value goes first ("8,2KT" for on, "8,0KT" for off), as in ChromaByNet.
                        StrCmd = "8,2KT"
                    Else
                        StrCmd = "8,0KT"
                    End If

                    byteSerialOutputArray = StrToByteArray(StrCmd)
                    ' The serial path returns True once the bytes are written and the 150 ms pause
                    ' is over; no reply is read from the device.
                    myComPort.Write(byteSerialOutputArray, 0, byteSerialOutputArray.Length)
                    System.Threading.Thread.Sleep(150)

                    myComPort.Close()
                    Return True
                Catch ex As Exception
                    myComPort.Close()
                    Return False
                End Try
                End SyncLock
            End If
        End If

    End Function

    ''' <summary>
    ''' Opens a fresh TCP connection, writes the one chroma command with the same 10 ms write
    ''' timeout, and closes. True means the write completed, not that the device acted on it.
    ''' </summary>
    Private Function ChromaByNet(ByVal ChromaEnabled As Boolean) As Boolean
        Dim client = New System.Net.Sockets.TcpClient()
        Try
            client.Connect(IPAddress, IPPort)
            With client.GetStream()
                .WriteTimeout = 10
                If .CanWrite And .CanRead Then
                    ' Encode the data string into a byte array.    
                    Dim StrCmd As String = ""
                    If ChromaEnabled = True Then
                        StrCmd = "8,2KT"
                    Else
                        StrCmd = "8,0KT"
                    End If

                    Dim data() As Byte = StrToByteArray(StrCmd)
                    ' Send the message   
                    .Write(data, 0, StrCmd.Length)

                    client.Close()
                    .Dispose()
                    client = Nothing
                    StrCmd = vbNullString

                    Return True
                Else
                    Return False
                End If
            End With
        Catch ex As Exception
            If client.Connected Then client.Close()
            client.Close()
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Encodes the text as UTF-8, so for the ASCII commands used here the byte count equals the
    ''' character count. Being Shared, it needs no instance.
    ''' </summary>
    Public Shared Function StrToByteArray(ByVal str As String) As Byte()
        Dim encoding As New System.Text.UTF8Encoding
        Return encoding.GetBytes(str)
    End Function

    ''' <summary>
    ''' Builds a 20-byte ASCII frame. Byte 0 is &amp;H46; bytes 1 to 16 carry five fixed header
    ''' values and three parameter values as two hex characters each; bytes 17 and 18 hold the
    ''' checksum; byte 19 is a carriage return.
    ''' </summary>
    Private Function GenerateWindowWidthCMD(ByVal NewWidth As Integer) As Byte()
        '// The host PC sends the sequence
        'F0 04 00 41 02 20 65 96 7C 0D 
        'to the projector to control the image size Width to be 0x 96 7C (38524).
        'F0 04 00 42 02 20 25 58 F0 0D 
        Dim CmdOut(19) As Byte
        CmdOut(0) = &H46
        Dim lngLength As Byte = &H4
        ' ToString("x2") gives two lowercase hex digits, and Asc turns each into its character
        ' code; 4 becomes "04", written as 48 and 52.
        CmdOut(1) = Asc(lngLength.ToString("x2").Substring(0, 1))
        CmdOut(2) = Asc(lngLength.ToString("x2").Substring(1, 1))
        Dim bytCamW As Byte = &H0
        CmdOut(3) = Asc(bytCamW.ToString("x2").Substring(0, 1))
        CmdOut(4) = Asc(bytCamW.ToString("x2").Substring(1, 1))
        Dim bytACK As Byte = &H41
        CmdOut(5) = Asc(bytACK.ToString("x2").Substring(0, 1))
        CmdOut(6) = Asc(bytACK.ToString("x2").Substring(1, 1))
        Dim bytACKStep As Byte = &H2
        CmdOut(7) = Asc(bytACKStep.ToString("x2").Substring(0, 1))
        CmdOut(8) = Asc(bytACKStep.ToString("x2").Substring(1, 1))
        Dim bytSub2 As Byte = &H20
        CmdOut(9) = Asc(bytSub2.ToString("x2").Substring(0, 1))
        CmdOut(10) = Asc(bytSub2.ToString("x2").Substring(1, 1))

        ' The value is split into three bytes by padding its hex form to six digits. Example: 1920
        ' is "780", padded to "000780", giving parameter bytes 0x00, 0x07 and 0x80. Hex yields
        ' uppercase digits, unlike "x2". Above &HFFFFFF only the first six digits are used.
        Dim strParams As String = Hex(NewWidth)
        strParams = strParams.PadLeft(6, "0"c)
        Dim bytParam1 As Byte = System.Convert.ToInt32(strParams.Substring(0, 2), 16)
        CmdOut(11) = Asc(strParams.Substring(0, 1))
        CmdOut(12) = Asc(strParams.Substring(1, 1))
        Dim bytParam2 As Byte = System.Convert.ToInt32(strParams.Substring(2, 2), 16)
        CmdOut(13) = Asc(strParams.Substring(2, 1))
        CmdOut(14) = Asc(strParams.Substring(3, 1))
        Dim bytParam3 As Byte = System.Convert.ToInt32(strParams.Substring(4, 2), 16)
        CmdOut(15) = Asc(strParams.Substring(4, 1))
        CmdOut(16) = Asc(strParams.Substring(5, 1))

        ' The checksum is the sum of the eight values kept to its low byte. With width 1920:
        ' 4+0+65+2+32+0+7+128 = 238, sent as "ee".
        Dim intCheckSum As Integer = 0
        intCheckSum += lngLength
        intCheckSum += bytCamW
        intCheckSum += bytACK
        intCheckSum += bytACKStep
        intCheckSum += bytSub2
        intCheckSum += bytParam1
        intCheckSum += bytParam2
        intCheckSum += bytParam3
        ' Subtracting 256 until the total fits is the same as taking it modulo 256. Eight bytes
        ' sum to at most 2040, so the loop runs at most seven times.
        While (intCheckSum > 255)
            intCheckSum -= 256
        End While
        CmdOut(17) = Asc(intCheckSum.ToString("x2").Substring(0, 1))
        CmdOut(18) = Asc(intCheckSum.ToString("x2").Substring(1, 1))
        CmdOut(19) = &HD 'Terminate command
        Return CmdOut
    End Function

    ''' <summary>
    ''' Same frame as GenerateWindowWidthCMD; only the last header value differs (&amp;H22 instead
    ''' of &amp;H20), and the checksum changes with it.
    ''' </summary>
    Private Function GenerateWindowHeightCMD(ByVal NewHeight As Integer) As Byte()
        '// The host PC sends the sequence
        'F0 04 00 41 02 22 10 66 4C 0D 
        ' to the projector to control the image size Height to be 0x 10 66 (4198).
        'F0 04 00 42 02 22 81 71 6B 0D 
        Dim CmdOut(19) As Byte
        CmdOut(0) = &H46
        Dim lngLength As Byte = &H4
        CmdOut(1) = Asc(lngLength.ToString("x2").Substring(0, 1))
        CmdOut(2) = Asc(lngLength.ToString("x2").Substring(1, 1))
        Dim bytCamW As Byte = &H0
        CmdOut(3) = Asc(bytCamW.ToString("x2").Substring(0, 1))
        CmdOut(4) = Asc(bytCamW.ToString("x2").Substring(1, 1))
        Dim bytACK As Byte = &H41
        CmdOut(5) = Asc(bytACK.ToString("x2").Substring(0, 1))
        CmdOut(6) = Asc(bytACK.ToString("x2").Substring(1, 1))
        Dim bytACKStep As Byte = &H2
        CmdOut(7) = Asc(bytACKStep.ToString("x2").Substring(0, 1))
        CmdOut(8) = Asc(bytACKStep.ToString("x2").Substring(1, 1))
        Dim bytSub2 As Byte = &H22
        CmdOut(9) = Asc(bytSub2.ToString("x2").Substring(0, 1))
        CmdOut(10) = Asc(bytSub2.ToString("x2").Substring(1, 1))

        Dim strParams As String = Hex(NewHeight)
        strParams = strParams.PadLeft(6, "0"c)
        Dim bytParam1 As Byte = System.Convert.ToInt32(strParams.Substring(0, 2), 16)
        CmdOut(11) = Asc(strParams.Substring(0, 1))
        CmdOut(12) = Asc(strParams.Substring(1, 1))
        Dim bytParam2 As Byte = System.Convert.ToInt32(strParams.Substring(2, 2), 16)
        CmdOut(13) = Asc(strParams.Substring(2, 1))
        CmdOut(14) = Asc(strParams.Substring(3, 1))
        Dim bytParam3 As Byte = System.Convert.ToInt32(strParams.Substring(4, 2), 16)
        CmdOut(15) = Asc(strParams.Substring(4, 1))
        CmdOut(16) = Asc(strParams.Substring(5, 1))

        Dim intCheckSum As Integer = 0
        intCheckSum += lngLength
        intCheckSum += bytCamW
        intCheckSum += bytACK
        intCheckSum += bytACKStep
        intCheckSum += bytSub2
        intCheckSum += bytParam1
        intCheckSum += bytParam2
        intCheckSum += bytParam3
        While (intCheckSum > 255)
            intCheckSum -= 256
        End While
        CmdOut(17) = Asc(intCheckSum.ToString("x2").Substring(0, 1))
        CmdOut(18) = Asc(intCheckSum.ToString("x2").Substring(1, 1))
        CmdOut(19) = &HD 'Terminate command
        Return CmdOut
    End Function

    ''' <summary>
    ''' Same frame as GenerateWindowWidthCMD, with &amp;H1F as the last header value.
    ''' </summary>
    Private Function GenerateWindowPosXCMD(ByVal PosX As Integer) As Byte()
        '// The host PC sends the sequence
        'F0 04 00 41 02 1F 30 0B 4B 0D
        'to the projector to control the horizontal position to be 0x 30 0B (12299).
        'F0 04 00 42 02 1F 62 3B 4C 0D
        Dim CmdOut(19) As Byte
        CmdOut(0) = &H46
        Dim lngLength As Byte = &H4
        CmdOut(1) = Asc(lngLength.ToString("x2").Substring(0, 1))
        CmdOut(2) = Asc(lngLength.ToString("x2").Substring(1, 1))
        Dim bytCamW As Byte = &H0
        CmdOut(3) = Asc(bytCamW.ToString("x2").Substring(0, 1))
        CmdOut(4) = Asc(bytCamW.ToString("x2").Substring(1, 1))
        Dim bytACK As Byte = &H41
        CmdOut(5) = Asc(bytACK.ToString("x2").Substring(0, 1))
        CmdOut(6) = Asc(bytACK.ToString("x2").Substring(1, 1))
        Dim bytACKStep As Byte = &H2
        CmdOut(7) = Asc(bytACKStep.ToString("x2").Substring(0, 1))
        CmdOut(8) = Asc(bytACKStep.ToString("x2").Substring(1, 1))
        Dim bytSub2 As Byte = &H1F
        CmdOut(9) = Asc(bytSub2.ToString("x2").Substring(0, 1))
        CmdOut(10) = Asc(bytSub2.ToString("x2").Substring(1, 1))

        Dim strParams As String = Hex(PosX)
        strParams = strParams.PadLeft(6, "0"c)
        Dim bytParam1 As Byte = System.Convert.ToInt32(strParams.Substring(0, 2), 16)
        CmdOut(11) = Asc(strParams.Substring(0, 1))
        CmdOut(12) = Asc(strParams.Substring(1, 1))
        Dim bytParam2 As Byte = System.Convert.ToInt32(strParams.Substring(2, 2), 16)
        CmdOut(13) = Asc(strParams.Substring(2, 1))
        CmdOut(14) = Asc(strParams.Substring(3, 1))
        Dim bytParam3 As Byte = System.Convert.ToInt32(strParams.Substring(4, 2), 16)
        CmdOut(15) = Asc(strParams.Substring(4, 1))
        CmdOut(16) = Asc(strParams.Substring(5, 1))

        Dim intCheckSum As Integer = 0
        intCheckSum += lngLength
        intCheckSum += bytCamW
        intCheckSum += bytACK
        intCheckSum += bytACKStep
        intCheckSum += bytSub2
        intCheckSum += bytParam1
        intCheckSum += bytParam2
        intCheckSum += bytParam3
        While (intCheckSum > 255)
            intCheckSum -= 256
        End While
        CmdOut(17) = Asc(intCheckSum.ToString("x2").Substring(0, 1))
        CmdOut(18) = Asc(intCheckSum.ToString("x2").Substring(1, 1))
        CmdOut(19) = &HD 'Terminate command
        Return CmdOut
    End Function

    ''' <summary>
    ''' Same frame as GenerateWindowWidthCMD, with &amp;H21 as the last header value.
    ''' </summary>
    Private Function GenerateWindowPosYCMD(ByVal PosY As Integer) As Byte()
        'F0 04 00 41 02 21 88 08 48 0D
        'to the projector to control the vertical position to be 0x 08 88 (2184).
        'F0 04 00 42 02 21 29 00 D2 0D
        Dim CmdOut(19) As Byte
        CmdOut(0) = &H46
        Dim lngLength As Byte = &H4
        CmdOut(1) = Asc(lngLength.ToString("x2").Substring(0, 1))
        CmdOut(2) = Asc(lngLength.ToString("x2").Substring(1, 1))
        Dim bytCamW As Byte = &H0
        CmdOut(3) = Asc(bytCamW.ToString("x2").Substring(0, 1))
        CmdOut(4) = Asc(bytCamW.ToString("x2").Substring(1, 1))
        Dim bytACK As Byte = &H41
        CmdOut(5) = Asc(bytACK.ToString("x2").Substring(0, 1))
        CmdOut(6) = Asc(bytACK.ToString("x2").Substring(1, 1))
        Dim bytACKStep As Byte = &H2
        CmdOut(7) = Asc(bytACKStep.ToString("x2").Substring(0, 1))
        CmdOut(8) = Asc(bytACKStep.ToString("x2").Substring(1, 1))
        Dim bytSub2 As Byte = &H21
        CmdOut(9) = Asc(bytSub2.ToString("x2").Substring(0, 1))
        CmdOut(10) = Asc(bytSub2.ToString("x2").Substring(1, 1))

        Dim strParams As String = Hex(PosY)
        strParams = strParams.PadLeft(6, "0"c)
        Dim bytParam1 As Byte = System.Convert.ToInt32(strParams.Substring(0, 2), 16)
        CmdOut(11) = Asc(strParams.Substring(0, 1))
        CmdOut(12) = Asc(strParams.Substring(1, 1))
        Dim bytParam2 As Byte = System.Convert.ToInt32(strParams.Substring(2, 2), 16)
        CmdOut(13) = Asc(strParams.Substring(2, 1))
        CmdOut(14) = Asc(strParams.Substring(3, 1))
        Dim bytParam3 As Byte = System.Convert.ToInt32(strParams.Substring(4, 2), 16)
        CmdOut(15) = Asc(strParams.Substring(4, 1))
        CmdOut(16) = Asc(strParams.Substring(5, 1))

        Dim intCheckSum As Integer = 0
        intCheckSum += lngLength
        intCheckSum += bytCamW
        intCheckSum += bytACK
        intCheckSum += bytACKStep
        intCheckSum += bytSub2
        intCheckSum += bytParam1
        intCheckSum += bytParam2
        intCheckSum += bytParam3
        While (intCheckSum > 255)
            intCheckSum -= 256
        End While
        CmdOut(17) = Asc(intCheckSum.ToString("x2").Substring(0, 1))
        CmdOut(18) = Asc(intCheckSum.ToString("x2").Substring(1, 1))
        CmdOut(19) = &HD 'Terminate command
        Return CmdOut
    End Function
End Class

#Region "Brightness Color settings"
''' <summary>
''' Marked Serializable together with its element class. DaytimeModeLastUsed starts True; clsBC
''' starts as Nothing, so callers must create the array before indexing it by the slots listed
''' below.
''' </summary>
<Serializable()> _
Public Class clsBrightnessColorSettings
    Public DaytimeModeLastUsed As Boolean = True
    '(0) - Presentation 1 (Daytime/Inside) 
    '(1) - Main Presentation (Daytime/Inside) 
    '(2) - Presentation [Day/Inside ]
    '(3) - Main Presentation (Nightime/Outside)
    '(4) - Presentation 2 (Nightime/Outside) 
    '(5) - NOT USED
    '(6) - Nightime Presentation ( Nightime/Outside)
    '(7) - Orb Presentation -- found in DisplaySettings form. It is a static form. so may or may not be available. 
    Public clsBC() As clsBrightessColor

End Class

<Serializable()> _
Public Class clsBrightessColor
    ''' <summary>
    ''' Keeps separate brightness and colour-correction values for day and night. A new instance
    ''' starts at 100 and -1 for both pairs; the setters accept any value.
    ''' </summary>
    Private myDayBrightness As Single = 100
    Private myDayClrCorrect As Integer = -1
    Private myNightBrightness As Single = 100
    Private myNightClrCorrect As Integer = -1

    Property sDayBrightnessPercentage() As Single
        Get
            Return myDayBrightness
        End Get
        Set(ByVal value As Single)
            myDayBrightness = value
        End Set
    End Property
    Property clrDayColorCorrection_ARGB() As Integer
        Get
            Return myDayClrCorrect
        End Get
        Set(ByVal value As Integer)
            myDayClrCorrect = value
        End Set
    End Property

    Property sNightBrightnessPercentage() As Single
        Get
            Return myNightBrightness
        End Get
        Set(ByVal value As Single)
            myNightBrightness = value
        End Set
    End Property
    Property clrNightColorCorrection_ARGB() As Integer
        Get
            Return myNightClrCorrect
        End Get
        Set(ByVal value As Integer)
            myNightClrCorrect = value
        End Set
    End Property
End Class
#End Region

<Serializable()> _
Public Class clsButtonPage
    ''' <summary>
    ''' ButtonPageVersion starts at 0 and TabNames holds sixteen default names; MediaButtons stays
    ''' Nothing until assigned.
    ''' </summary>
    Public ButtonPageVersion As Integer = 0
    Public TabNames() As String = {"Page1", "Page2", "Page3", "Page4", "Page5", "Page6", "Page7", _
                                   "Page8", "Page9", "Page10", "Page11", "Page12", "Page13", "Page14", _
                                   "Page15", "Page16"}
    Public MediaButtons() As clsMediaButton


End Class
