' Sends a window size and position to a device, over TCP or a serial line, as four fixed-length
' command frames: width, height, horizontal position and vertical position. A caller sets
' IPAddress and IPPort, then calls SetParams with a Rectangle. SetParams hands the rectangle to a
' BackgroundWorker, so the sending happens off the caller's thread. DoWork picks the transport
' from the address text and builds each frame with one of the four Generate...CMD functions. It
' leaves an error code in the worker result, which RunWorkerCompleted reads back. One run at a
' time is possible per instance; a request made during a run is not queued.
Imports System
Imports System.Net.Sockets
Imports System.Threading
Imports System.ComponentModel
Imports System.IO.Ports
Imports System.Drawing

Public Class clsTVOne

  ''' <summary>
  ''' Codes that DoWork leaves in the worker result; in the shown code DoWork writes only IP_Error
  ''' and COM_Error.
  ''' </summary>
  Public Enum LastError
    NotSet = 0
    IP_Error
    COM_Error
    ParseError
    ScalerError
    NoError
  End Enum


#Region "Local Variables"
  ''' <summary>
  ''' One port object serves every run; DoWork sets its options before each Open and closes it after
  ''' the writes or on failure.
  ''' </summary>
  Private myComPort As SerialPort = New SerialPort
  ''' <summary>
  ''' Holds either a dotted network address or a serial port name; DoWork tells them apart by
  ''' whether the text contains a dot.
  ''' </summary>
  Private myIP As String
  ''' <summary>
  ''' TCP port for the network path; the serial path ignores it.
  ''' </summary>
  Private myIP_Port As Integer
  ''' <summary>
  ''' Runs DoWork on a pool thread; WithEvents is what lets the Handles clauses below attach DoWork
  ''' and RunWorkerCompleted.
  ''' </summary>
  Private WithEvents bgWorker As BackgroundWorker = New BackgroundWorker
  ''' <summary>
  ''' This is Shared, so every instance writes the same rectangle. The worker sends the copy that
  ''' SetParams hands it, so a call made during a run does not change the commands still to be sent.
  ''' </summary>
  Private Shared NewSizeLoc As Rectangle
#End Region


#Region "Properties"
  ''' <summary>
  ''' Set this before SetParams; DoWork reads it later on the worker thread.
  ''' </summary>
  Property IPAddress() As String
    Get
      Return myIP
    End Get
    Set(ByVal value As String)
      myIP = value
    End Set
  End Property

  Property IPPort() As Integer
    Get
      Return myIP_Port
    End Get
    Set(ByVal value As Integer)
      myIP_Port = value
    End Set
  End Property
#End Region


#Region "Public Subs/Functions"

  ''' <summary>
  ''' Starts a background send of rNewSizeLoc. If a send is already running, the request is dropped
  ''' and only the shared NewSizeLoc changes.
  ''' </summary>
  Function SetParams(ByVal rNewSizeLoc As Rectangle) As Boolean
    NewSizeLoc = rNewSizeLoc
    Dim SizeLocArg As Rectangle = rNewSizeLoc
    ' Clears only the local ByVal copy; SizeLocArg is a separate copy of the structure and keeps
    ' the values.
    rNewSizeLoc = Nothing
    ' With cancellation turned off, CancellationPending stays False, so the test below comes down
    ' to IsBusy.
    bgWorker.WorkerReportsProgress = False
    bgWorker.WorkerSupportsCancellation = False
    If bgWorker.IsBusy = False And bgWorker.CancellationPending = False Then
      ' The rectangle is boxed into the worker argument, so DoWork works on its own copy.
      bgWorker.RunWorkerAsync(SizeLocArg)
    End If
  End Function

#End Region


#Region "Private Subs/Functions"
  Private Sub bgWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgWorker.DoWork
    ' This is code that runs on a seperate thread
    ' so any calls to controls must be done with invoke
    Dim NewSizeLoc As Rectangle = DirectCast(e.Argument, Rectangle)

    ' Negative positions are clamped to zero before encoding, because Hex of a negative Integer
    ' gives eight digits, which the six-digit value field cannot hold. Width and height are not
    ' clamped.
    If NewSizeLoc.X < 0 Then NewSizeLoc.X = 0
    If NewSizeLoc.Y < 0 Then NewSizeLoc.Y = 0
    ' IPPort must be nonzero for a network address; a serial port needs none.
    If IPAddress = "" OrElse (IPPort = 0 And IPAddress.Split(".").Length > 1) Then
      e.Result = clsTVOne.LastError.IP_Error
      Exit Sub
    End If

    Dim IP_Parse() As String = IPAddress.Split(".")
    ' Text with a dot splits into two or more parts and takes the TCP path. Otherwise a name
    ' containing COM takes the serial path, and any other text sends nothing and leaves the result
    ' unset.
    If IP_Parse.Length > 1 Then
      Dim Socket_OK As Boolean
      ' Width goes first on its own connection; if it fails, height and position are not sent. A
      ' failure of any send sets IP_Error.
      Socket_OK = SetParams1(NewSizeLoc)
      If Socket_OK = True Then
        ' And, unlike AndAlso, evaluates all three calls, so height, X and Y are each attempted
        ' even when an earlier one fails.
        If Not (SetParams2(NewSizeLoc) And SetParams3(NewSizeLoc) And SetParams4(NewSizeLoc)) Then
          e.Result = clsTVOne.LastError.IP_Error
        End If
      Else
        e.Result = clsTVOne.LastError.IP_Error
      End If
    ElseIf (IPAddress.ToUpper.Contains("COM")) Then
      With myComPort
        ' 57600 baud, 8 data bits, no parity and one stop bit are set on every run while the port
        ' is still closed.
        .BaudRate = 57600
        .DataBits = 8
        .Parity = Parity.None
        .StopBits = StopBits.One
        .PortName = IPAddress
      End With
      Dim BArray() As Byte
      Try
        myComPort.Open()
        BArray = GenerateWindowWidthCMD(NewSizeLoc.Width)
        myComPort.Write(BArray, 0, BArray.Length)
        ' A 200 ms pause separates consecutive frames; there is none after the last frame, before
        ' Close.
        Thread.Sleep(200)
        BArray = GenerateWindowHeightCMD(NewSizeLoc.Height)
        myComPort.Write(BArray, 0, BArray.Length)
        Thread.Sleep(200)

        BArray = GenerateWindowPosXCMD(NewSizeLoc.X)
        myComPort.Write(BArray, 0, BArray.Length)
        Thread.Sleep(200)
        BArray = GenerateWindowPosYCMD(NewSizeLoc.Y)
        myComPort.Write(BArray, 0, BArray.Length)
        myComPort.Close()
      Catch ex As Exception
        ' Reached when Open or any Write throws; frames written before the failure have already
        ' gone out, so the device may hold a partial update.
        myComPort.Close()
        e.Result = clsTVOne.LastError.COM_Error
      End Try
    Else

    End If
    IP_Parse = Nothing
  End Sub

  ''' <summary>
  ''' BackgroundWorker raises this on the thread that started the run when that thread has a
  ''' synchronization context, such as a Forms UI thread.
  ''' </summary>
  Private Sub bgWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWorker.RunWorkerCompleted
    Dim ReShape_Result As LastError
    If e IsNot Nothing Then
      ' A run that never sets e.Result leaves Nothing, which CInt turns into 0. So a completed
      ' send arrives here as NotSet.
      ReShape_Result = CInt(e.Result)
      Select Case ReShape_Result
        Case clsTVOne.LastError.NoError

        Case clsTVOne.LastError.NotSet

      End Select
    Else

    End If
  End Sub

  ''' <summary>
  ''' Sends the width frame over a fresh TCP connection and closes it. Returns True once the write
  ''' completes, and False if the connect or write throws or the stream cannot both read and write.
  ''' No reply is read.
  ''' </summary>
  Private Function SetParams1(ByVal NewSizeLoc As Rectangle) As Boolean
    ' Repeats the clamping DoWork already applied, so X and Y in this copy are never negative even
    ' when called directly.
    If NewSizeLoc.X < 0 Then NewSizeLoc.X = 0
    If NewSizeLoc.Y < 0 Then NewSizeLoc.Y = 0
    If IPAddress = "" Or IPPort = 0 Then SetParams1 = False
    Dim clientSocket As New System.Net.Sockets.TcpClient()
    Try
      clientSocket.Connect(IPAddress, IPPort)
      Dim serverStream As NetworkStream = clientSocket.GetStream()
      ' A write that cannot finish within 10 ms throws and lands in the catch, which returns
      ' False.
      serverStream.WriteTimeout = 10
      If serverStream.CanWrite = True And serverStream.CanRead = True Then

        Dim BArray() As Byte = GenerateWindowWidthCMD(NewSizeLoc.Width)
        serverStream.Write(BArray, 0, BArray.Length)

        ' Closing right after the write means each frame gets its own connection: four connects
        ' per update.
        clientSocket.Close()
        Return True
      Else
        Return False
      End If
    Catch ex As Exception
      If clientSocket.Connected Then clientSocket.Close()
      clientSocket.Close()
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Same as SetParams1, but sends the height frame.
  ''' </summary>
  Private Function SetParams2(ByVal NewSizeLoc As Rectangle) As Boolean
    If NewSizeLoc.X < 0 Then NewSizeLoc.X = 0
    If NewSizeLoc.Y < 0 Then NewSizeLoc.Y = 0
    If IPAddress = "" Or IPPort = 0 Then SetParams2 = False
    Dim clientSocket As New System.Net.Sockets.TcpClient()
    Try
      clientSocket.Connect(IPAddress, IPPort)
      Dim serverStream As NetworkStream = clientSocket.GetStream()
      serverStream.WriteTimeout = 10
      If serverStream.CanWrite = True And serverStream.CanRead = True Then

        Dim BArray() As Byte = GenerateWindowHeightCMD(NewSizeLoc.Height)
        serverStream.Write(BArray, 0, BArray.Length)

        clientSocket.Close()
        Return True
      Else
        Return False
      End If
    Catch ex As Exception
      If clientSocket.Connected Then clientSocket.Close()
      clientSocket.Close()
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Same as SetParams1, but sends the horizontal position frame.
  ''' </summary>
  Private Function SetParams3(ByVal NewSizeLoc As Rectangle) As Boolean
    If NewSizeLoc.X < 0 Then NewSizeLoc.X = 0
    If NewSizeLoc.Y < 0 Then NewSizeLoc.Y = 0
    If IPAddress = "" Or IPPort = 0 Then SetParams3 = False
    Dim clientSocket As New System.Net.Sockets.TcpClient()
    Try
      clientSocket.Connect(IPAddress, IPPort)
      Dim serverStream As NetworkStream = clientSocket.GetStream()
      serverStream.WriteTimeout = 10
      If serverStream.CanWrite = True And serverStream.CanRead = True Then
        Dim BArray() As Byte = GenerateWindowPosXCMD(NewSizeLoc.X)
        serverStream.Write(BArray, 0, BArray.Length)

        clientSocket.Close()
        Return True
      Else
        Return False
      End If
    Catch ex As Exception
      If clientSocket.Connected Then clientSocket.Close()
      clientSocket.Close()
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Same as SetParams1, but sends the vertical position frame.
  ''' </summary>
  Private Function SetParams4(ByVal NewSizeLoc As Rectangle) As Boolean
    If NewSizeLoc.X < 0 Then NewSizeLoc.X = 0
    If NewSizeLoc.Y < 0 Then NewSizeLoc.Y = 0
    If IPAddress = "" Or IPPort = 0 Then SetParams4 = False
    Dim clientSocket As New System.Net.Sockets.TcpClient()
    Try
      clientSocket.Connect(IPAddress, IPPort)
      Dim serverStream As NetworkStream = clientSocket.GetStream()
      serverStream.WriteTimeout = 10
      If serverStream.CanWrite = True And serverStream.CanRead = True Then
        Dim BArray() As Byte = GenerateWindowPosYCMD(NewSizeLoc.Y)
        serverStream.Write(BArray, 0, BArray.Length)

        clientSocket.Close()
        Return True
      Else
        Return False
      End If
    Catch ex As Exception
      If clientSocket.Connected Then clientSocket.Close()
      clientSocket.Close()
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Builds a 20-byte frame: a fixed lead byte, then eight fields written as two ASCII hex
  ''' characters each, then a two-character checksum, then a fixed end byte. The fields are length,
  ''' address, data type, int type, the proc code selecting width, and the value as three bytes.
  ''' </summary>
  Private Function GenerateWindowWidthCMD(ByVal NewWidth As Integer) As Byte()
    Dim BArray(19) As Byte
    BArray(0) = &H46
    Dim data_length As Byte = &H4
    ' x2 formats the byte as two lowercase hex digits, so 0x04 becomes "04", and the frame gets
    ' the character codes of '0' and '4'.
    BArray(1) = Asc(data_length.ToString("x2").Substring(0, 1))
    BArray(2) = Asc(data_length.ToString("x2").Substring(1, 1))

    Dim addr_h As Byte = &H0
    BArray(3) = Asc(addr_h.ToString("x2").Substring(0, 1))
    BArray(4) = Asc(addr_h.ToString("x2").Substring(1, 1))

    Dim data_type As Byte = &H41 'clock setting
    BArray(5) = Asc(data_type.ToString("x2").Substring(0, 1))
    BArray(6) = Asc(data_type.ToString("x2").Substring(1, 1))

    Dim int_type As Byte = &H2  'clock data with data_length = CLOCKSIZE=2
    BArray(7) = Asc(int_type.ToString("x2").Substring(0, 1))
    BArray(8) = Asc(int_type.ToString("x2").Substring(1, 1))

    Dim proc As Byte = &H20 'proc 20 width
    BArray(9) = Asc(proc.ToString("x2").Substring(0, 1))
    BArray(10) = Asc(proc.ToString("x2").Substring(1, 1))

    ' Hex gives uppercase digits without leading zeros, and padding to six digits yields three
    ' value bytes; 867 becomes "000363". A value above 0xFFFFFF gives more than six digits, and
    ' then only the first six are sent.
    Dim newW As String = Hex(NewWidth)  '867 = 0x0363
    newW = newW.PadLeft(6, "0")

    ' Each digit pair is also parsed back into a byte value, used only for the checksum; the frame
    ' itself carries the digit characters.
    Dim Width_1 As Byte = Convert.ToInt32(newW.Substring(0, 2), 16)
    BArray(11) = Asc(newW.Substring(0, 1))
    BArray(12) = Asc(newW.Substring(1, 1))

    Dim Width_2 As Byte = Convert.ToInt32(newW.Substring(2, 2), 16)
    BArray(13) = Asc(newW.Substring(2, 1))
    BArray(14) = Asc(newW.Substring(3, 1))

    Dim Width_3 As Byte = Convert.ToInt32(newW.Substring(4, 2), 16)
    BArray(15) = Asc(newW.Substring(4, 1))
    BArray(16) = Asc(newW.Substring(5, 1))

    ' The checksum is the sum of the eight field values modulo 256. For width 867:
    ' 0x04+0x00+0x41+0x02+0x20+0x00+0x03+0x63 = 205 = 0xCD, sent as "cd".
    Dim sum As Integer = 0
    sum += data_length '0x4
    sum += addr_h '0x0
    sum += data_type '0x41
    sum += int_type '0x02
    sum += proc '0x20

    sum += Width_1 '0x00
    sum += Width_2 '0x03
    sum += Width_3 '0x63

    ' Repeated subtraction of 256 acts as a modulo. The largest possible sum here,
    ' 0x04+0x41+0x02+0x20+3×0xFF = 868, needs three passes to reach 100.
    While (sum > 255) 'Keep 2 digits
      sum = (sum - 256)
    End While
    BArray(17) = Asc(sum.ToString("x2").Substring(0, 1))
    BArray(18) = Asc(sum.ToString("x2").Substring(1, 1))

    ' With 1 + 16 + 2 + 1 bytes the frame fills all 20 slots that BArray(19) declares, since 19 is
    ' the upper bound.
    BArray(19) = &HD
    Return BArray
  End Function

  ''' <summary>
  ''' Same frame layout as GenerateWindowWidthCMD, with proc 0x22 for height; for height 867 the
  ''' checksum is 205 + 2 = 207 = 0xCF.
  ''' </summary>
  Private Function GenerateWindowHeightCMD(ByVal NewHeight As Integer) As Byte()
    Dim BArray(19) As Byte
    BArray(0) = &H46
    Dim data_length As Byte = &H4
    BArray(1) = Asc(data_length.ToString("x2").Substring(0, 1))
    BArray(2) = Asc(data_length.ToString("x2").Substring(1, 1))

    Dim addr_h As Byte = &H0
    BArray(3) = Asc(addr_h.ToString("x2").Substring(0, 1))
    BArray(4) = Asc(addr_h.ToString("x2").Substring(1, 1))

    Dim data_type As Byte = &H41 'clock setting
    BArray(5) = Asc(data_type.ToString("x2").Substring(0, 1))
    BArray(6) = Asc(data_type.ToString("x2").Substring(1, 1))

    Dim int_type As Byte = &H2  'clock data with data_length = CLOCKSIZE=2
    BArray(7) = Asc(int_type.ToString("x2").Substring(0, 1))
    BArray(8) = Asc(int_type.ToString("x2").Substring(1, 1))

    Dim proc As Byte = &H22 'proc 22 height
    BArray(9) = Asc(proc.ToString("x2").Substring(0, 1))
    BArray(10) = Asc(proc.ToString("x2").Substring(1, 1))

    Dim newH As String = Hex(NewHeight)  '867 = 0x0363
    newH = newH.PadLeft(6, "0")

    Dim Height_1 As Byte = Convert.ToInt32(newH.Substring(0, 2), 16)
    BArray(11) = Asc(newH.Substring(0, 1))
    BArray(12) = Asc(newH.Substring(1, 1))

    Dim Height_2 As Byte = Convert.ToInt32(newH.Substring(2, 2), 16)
    BArray(13) = Asc(newH.Substring(2, 1))
    BArray(14) = Asc(newH.Substring(3, 1))

    Dim Height_3 As Byte = Convert.ToInt32(newH.Substring(4, 2), 16)
    BArray(15) = Asc(newH.Substring(4, 1))
    BArray(16) = Asc(newH.Substring(5, 1))

    Dim sum As Integer = 0
    sum += data_length '0x4
    sum += addr_h '0x0
    sum += data_type '0x41
    sum += int_type '0x02
    sum += proc '0x22

    sum += Height_1 '0x00
    sum += Height_2 '0x03
    sum += Height_3 '0x63

    While (sum > 255) 'Keep 2 digits
      sum = (sum - 256)
    End While
    BArray(17) = Asc(sum.ToString("x2").Substring(0, 1))
    BArray(18) = Asc(sum.ToString("x2").Substring(1, 1))

    BArray(19) = &HD
    Return BArray
  End Function

  ''' <summary>
  ''' Same frame layout, with proc 0x1F for horizontal position; for X 867 the checksum is 205 − 1 =
  ''' 204 = 0xCC.
  ''' </summary>
  Private Function GenerateWindowPosXCMD(ByVal PosX As Integer) As Byte()
    Dim BArray(19) As Byte
    BArray(0) = &H46
    Dim data_length As Byte = &H4
    BArray(1) = Asc(data_length.ToString("x2").Substring(0, 1))
    BArray(2) = Asc(data_length.ToString("x2").Substring(1, 1))

    Dim addr_h As Byte = &H0
    BArray(3) = Asc(addr_h.ToString("x2").Substring(0, 1))
    BArray(4) = Asc(addr_h.ToString("x2").Substring(1, 1))

    Dim data_type As Byte = &H41 'clock setting
    BArray(5) = Asc(data_type.ToString("x2").Substring(0, 1))
    BArray(6) = Asc(data_type.ToString("x2").Substring(1, 1))

    Dim int_type As Byte = &H2  'clock data with data_length = CLOCKSIZE=2
    BArray(7) = Asc(int_type.ToString("x2").Substring(0, 1))
    BArray(8) = Asc(int_type.ToString("x2").Substring(1, 1))

    Dim proc As Byte = &H1F 'proc 1f horizontal position
    BArray(9) = Asc(proc.ToString("x2").Substring(0, 1))
    BArray(10) = Asc(proc.ToString("x2").Substring(1, 1))

    Dim newPX As String = Hex(PosX)  '867 = 0x0363
    newPX = newPX.PadLeft(6, "0")

    Dim PosX_1 As Byte = Convert.ToInt32(newPX.Substring(0, 2), 16)
    BArray(11) = Asc(newPX.Substring(0, 1))
    BArray(12) = Asc(newPX.Substring(1, 1))

    Dim PosX_2 As Byte = Convert.ToInt32(newPX.Substring(2, 2), 16)
    BArray(13) = Asc(newPX.Substring(2, 1))
    BArray(14) = Asc(newPX.Substring(3, 1))

    Dim PosX_3 As Byte = Convert.ToInt32(newPX.Substring(4, 2), 16)
    BArray(15) = Asc(newPX.Substring(4, 1))
    BArray(16) = Asc(newPX.Substring(5, 1))

    Dim sum As Integer = 0
    sum += data_length '0x4
    sum += addr_h '0x0
    sum += data_type '0x41
    sum += int_type '0x02
    sum += proc '0x1f

    sum += PosX_1 '0x00
    sum += PosX_2 '0x03
    sum += PosX_3 '0x63

    While (sum > 255) 'Keep 2 digits
      sum = (sum - 256)
    End While
    BArray(17) = Asc(sum.ToString("x2").Substring(0, 1))
    BArray(18) = Asc(sum.ToString("x2").Substring(1, 1))

    BArray(19) = &HD
    Return BArray
  End Function

  ''' <summary>
  ''' Same frame layout, with proc 0x21 for vertical position; for Y 867 the checksum is 205 + 1 =
  ''' 206 = 0xCE.
  ''' </summary>
  Private Function GenerateWindowPosYCMD(ByVal PosY As Integer) As Byte()
    Dim BArray(19) As Byte
    BArray(0) = &H46
    Dim data_length As Byte = &H4
    BArray(1) = Asc(data_length.ToString("x2").Substring(0, 1))
    BArray(2) = Asc(data_length.ToString("x2").Substring(1, 1))

    Dim addr_h As Byte = &H0
    BArray(3) = Asc(addr_h.ToString("x2").Substring(0, 1))
    BArray(4) = Asc(addr_h.ToString("x2").Substring(1, 1))

    Dim data_type As Byte = &H41 'clock setting
    BArray(5) = Asc(data_type.ToString("x2").Substring(0, 1))
    BArray(6) = Asc(data_type.ToString("x2").Substring(1, 1))

    Dim int_type As Byte = &H2  'clock data with data_length = CLOCKSIZE=2
    BArray(7) = Asc(int_type.ToString("x2").Substring(0, 1))
    BArray(8) = Asc(int_type.ToString("x2").Substring(1, 1))

    Dim proc As Byte = &H21 'proc 21 vertical position
    BArray(9) = Asc(proc.ToString("x2").Substring(0, 1))
    BArray(10) = Asc(proc.ToString("x2").Substring(1, 1))

    Dim newPX As String = Hex(PosY)  '867 = 0x0363
    newPX = newPX.PadLeft(6, "0")

    Dim PosY_1 As Byte = Convert.ToInt32(newPX.Substring(0, 2), 16)
    BArray(11) = Asc(newPX.Substring(0, 1))
    BArray(12) = Asc(newPX.Substring(1, 1))

    Dim PosY_2 As Byte = Convert.ToInt32(newPX.Substring(2, 2), 16)
    BArray(13) = Asc(newPX.Substring(2, 1))
    BArray(14) = Asc(newPX.Substring(3, 1))

    Dim PosY_3 As Byte = Convert.ToInt32(newPX.Substring(4, 2), 16)
    BArray(15) = Asc(newPX.Substring(4, 1))
    BArray(16) = Asc(newPX.Substring(5, 1))

    Dim sum As Integer = 0
    sum += data_length '0x4
    sum += addr_h '0x0
    sum += data_type '0x41
    sum += int_type '0x02
    sum += proc '0x21

    sum += PosY_1 '0x00
    sum += PosY_2 '0x03
    sum += PosY_3 '0x63

    While (sum > 255) 'Keep 2 digits
      sum = (sum - 256)
    End While
    BArray(17) = Asc(sum.ToString("x2").Substring(0, 1))
    BArray(18) = Asc(sum.ToString("x2").Substring(1, 1))

    BArray(19) = &HD
    Return BArray
  End Function

#End Region

End Class
