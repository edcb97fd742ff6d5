' Builds fixed 20-byte ASCII-hex command frames that set a device window's width, height, X and Y
' position, and sends them over TCP or a serial port. SetParams hands a rectangle to a
' BackgroundWorker, and its DoWork picks the transport from IPAddress. A dotted address goes
' through SetParams1 to SetParams4, each opening its own TCP connection. An address containing COM
' is used as a serial port name, and all four frames go over one open port. The four Generate*CMD
' builders produce the frames and differ only in their parameter ID byte. Outcomes come back only
' through e.Result as a LastError value.
Imports System.Net.Sockets
Imports System.IO.Ports

Public Class clsTVOne
    ''' <summary>
    ''' Shared by successive worker runs; SetParams refuses to start a run while one is busy, so
    ''' only one DoWork uses this port at a time.
    ''' </summary>
    Private myComPort As New SerialPort
    ''' <summary>
    ''' The Ip address to the serial port to device
    ''' </summary>
    Public Property IPAddress As String
        Get
            Return myIP
        End Get
        Set(ByVal value As String)
            myIP = value
        End Set
    End Property
    Private myIP As String


    ''' <summary>
    ''' The communcation port to use if communication via IP addres
    ''' </summary>
    Public Property IPPort As Integer
        Get
            Return myIP_Port
        End Get
        Set(ByVal value As Integer)
            myIP_Port = value

        End Set
    End Property
    ''' <summary>
    ''' Zero counts as unset for a network address. With zero there, DoWork stops before sending anything.
    ''' </summary>
    Private myIP_Port As Integer

#Region "Send TVOne commands via IP address"

#Region "Send the Window Width Command"
    ''' <summary>
    ''' Sends only the width frame. Rectangle is a structure passed ByVal, so the X/Y clamping here
    ''' changes only this call's copy. Returns True once the 20 bytes are written and the connection
    ''' closed, and False if the client can't be created, the stream can't both read and write, or
    ''' any connect or write step throws.
    ''' </summary>
    Private Function SetParams1(ByVal NewSizeLoc As Rectangle) As Boolean
        If NewSizeLoc.X < 0 Then
            NewSizeLoc.X = 0
        End If
        If NewSizeLoc.Y < 0 Then NewSizeLoc.Y = 0

        'Deal with invalid IP address data
        If Me.IPAddress = "" Or Me.IPPort = Nothing Then SetParams1 = False

        Dim myTcpClient As TcpClient
        Try
            myTcpClient = New TcpClient
        Catch ex As Exception
            myTcpClient = Nothing
        End Try
        If myTcpClient Is Nothing Then Return False

        Try
            ' Connect blocks the worker thread until the device answers or the attempt fails; a
            ' failure lands in the Catch and yields False.
            myTcpClient.Connect(Me.IPAddress, Me.IPPort)
            Dim NetStream As NetworkStream = myTcpClient.GetStream
            ' WriteTimeout is in milliseconds, so a write that stalls longer than 10 ms throws and
            ' the method returns False.
            NetStream.WriteTimeout = 10
            If NetStream.CanWrite And NetStream.CanRead Then
                Dim CmdArray() As Byte = GenerateWindowWidthCMD(NewSizeLoc.Width)
                NetStream.Write(CmdArray, 0, CmdArray.Length)
                myTcpClient.Close()
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            If myTcpClient.Connected Then myTcpClient.Close()
            myTcpClient.Close()
            Return False
        End Try
    End Function
#End Region

#Region "Send the Window Height Command"
    ''' <summary>
    ''' Same steps as SetParams1 but sends the height frame built from NewSizeLoc.Height.
    ''' </summary>
    Private Function SetParams2(ByVal NewSizeLoc As Rectangle) As Boolean
        If NewSizeLoc.X < 0 Then
            NewSizeLoc.X = 0
        End If
        If NewSizeLoc.Y < 0 Then NewSizeLoc.Y = 0

        'Deal with invalid IP address data
        If Me.IPAddress = "" Or Me.IPPort = Nothing Then SetParams2 = False

        Dim myTcpClient As TcpClient
        Try
            myTcpClient = New TcpClient
        Catch ex As Exception
            myTcpClient = Nothing
        End Try
        If myTcpClient Is Nothing Then Return False

        Try
            myTcpClient.Connect(Me.IPAddress, Me.IPPort)
            Dim NetStream As NetworkStream = myTcpClient.GetStream
            NetStream.WriteTimeout = 10
            If NetStream.CanWrite And NetStream.CanRead Then
                Dim CmdArray() As Byte = GenerateWindowHeightCMD(NewSizeLoc.Height)
                NetStream.Write(CmdArray, 0, CmdArray.Length)
                myTcpClient.Close()
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            If myTcpClient.Connected Then myTcpClient.Close()
            myTcpClient.Close()
            Return False
        End Try
    End Function
#End Region

#Region "Send the Window Pos X Command"
    ''' <summary>
    ''' Same steps as SetParams1 but sends the X position frame, using the X value clamped to zero
    ''' or more.
    ''' </summary>
    Private Function SetParams3(ByVal NewSizeLoc As Rectangle) As Boolean
        If NewSizeLoc.X < 0 Then
            NewSizeLoc.X = 0
        End If
        If NewSizeLoc.Y < 0 Then NewSizeLoc.Y = 0

        'Deal with invalid IP address data
        If Me.IPAddress = "" Or Me.IPPort = Nothing Then SetParams3 = False

        Dim myTcpClient As TcpClient
        Try
            myTcpClient = New TcpClient
        Catch ex As Exception
            myTcpClient = Nothing
        End Try
        If myTcpClient Is Nothing Then Return False

        Try
            myTcpClient.Connect(Me.IPAddress, Me.IPPort)
            Dim NetStream As NetworkStream = myTcpClient.GetStream
            NetStream.WriteTimeout = 10
            If NetStream.CanWrite And NetStream.CanRead Then
                Dim CmdArray() As Byte = GenerateWindowPosXCMD(NewSizeLoc.X)
                NetStream.Write(CmdArray, 0, CmdArray.Length)
                myTcpClient.Close()
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            If myTcpClient.Connected Then myTcpClient.Close()
            myTcpClient.Close()
            Return False
        End Try
    End Function
#End Region

#Region "Send the Window Pos Y Command"
    ''' <summary>
    ''' Same steps as SetParams1 but sends the Y position frame, using the Y value clamped to zero
    ''' or more.
    ''' </summary>
    Private Function SetParams4(ByVal NewSizeLoc As Rectangle) As Boolean
        If NewSizeLoc.X < 0 Then
            NewSizeLoc.X = 0
        End If
        If NewSizeLoc.Y < 0 Then NewSizeLoc.Y = 0

        'Deal with invalid IP address data
        If Me.IPAddress = "" Or Me.IPPort = Nothing Then SetParams4 = False

        Dim myTcpClient As TcpClient
        Try
            myTcpClient = New TcpClient
        Catch ex As Exception
            myTcpClient = Nothing
        End Try
        If myTcpClient Is Nothing Then Return False

        Try
            myTcpClient.Connect(Me.IPAddress, Me.IPPort)
            Dim NetStream As NetworkStream = myTcpClient.GetStream
            NetStream.WriteTimeout = 10
            If NetStream.CanWrite And NetStream.CanRead Then
                Dim CmdArray() As Byte = GenerateWindowPosYCMD(NewSizeLoc.Y)
                NetStream.Write(CmdArray, 0, CmdArray.Length)
                myTcpClient.Close()
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            If myTcpClient.Connected Then myTcpClient.Close()
            myTcpClient.Close()
            Return False
        End Try
    End Function
#End Region

#End Region

#Region "Send TVOne commands via USB COM"
    Private WithEvents bgWorker As New ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Written by SetParams, but DoWork declares a local of the same name, so the worker reads the
    ''' rectangle passed in e.Argument and not this shared field.
    ''' </summary>
    Private Shared NewSizeLoc As Rectangle
    ''' <summary>
    ''' Runs on the worker thread. Sets e.Result only to IP_Error or COM_Error. A successful run or
    ''' an address with neither a dot nor COM leaves it unset.
    ''' </summary>
    Private Sub bgWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgWorker.DoWork
        ' This local shadows the shared NewSizeLoc field for the rest of the method.
        Dim NewSizeLoc As Rectangle = DirectCast(e.Argument, Rectangle)
        'Ensure location and size values are non-negative
        If NewSizeLoc.X < 0 Then NewSizeLoc.X = 0
        ' The clamped values are written into this run's own copy of the rectangle.
        If NewSizeLoc.Y < 0 Then NewSizeLoc.Y = 0

        'Deal with invalid IP address data
        If Me.IPAddress = "" OrElse (Me.IPPort = Nothing And Me.IPAddress.Split(".").Length > 1) Then
            e.Result = LastError.IP_Error
            Exit Sub
        End If

        Dim IpParts() As String = Me.IPAddress.Split(".")
        If IpParts.Length > 1 Then
            ' Width goes first. If it fails, height and position are not tried. A failure of any
            ' send sets IP_Error.
            If SetParams1(NewSizeLoc) Then
                ' VB's And does not short-circuit, so height, X and Y are all sent even when an
                ' earlier one of them fails; any single False still sets IP_Error.
                If Not (SetParams2(NewSizeLoc) And SetParams3(NewSizeLoc) And SetParams4(NewSizeLoc)) Then
                    e.Result = LastError.IP_Error
                End If
            Else
                e.Result = LastError.IP_Error
                Exit Sub
            End If
        ElseIf Me.IPAddress.ToUpper.Contains("COM") Then
            'Set up serial port parameters
            With myComPort
                .BaudRate = 57600
                .DataBits = 8
                .Parity = Parity.None
                .StopBits = StopBits.One
                .PortName = IPAddress
            End With

            Try
                myComPort.Open()

                'Create the command array
                Dim CmdArray() As Byte

                'Window width
                CmdArray = GenerateWindowWidthCMD(NewSizeLoc.Width)
                myComPort.Write(CmdArray, 0, CmdArray.Length)
                ' Each frame is followed by a 200 ms pause before the next; the last frame has
                ' none, and the port closes straight after it.
                System.Threading.Thread.Sleep(200)

                'Window height
                CmdArray = GenerateWindowHeightCMD(NewSizeLoc.Height)
                myComPort.Write(CmdArray, 0, CmdArray.Length)
                System.Threading.Thread.Sleep(200)

                'Window pos X
                CmdArray = GenerateWindowPosXCMD(NewSizeLoc.X)
                myComPort.Write(CmdArray, 0, CmdArray.Length)
                System.Threading.Thread.Sleep(200)

                'Window pos Y
                CmdArray = GenerateWindowPosYCMD(NewSizeLoc.Y)
                myComPort.Write(CmdArray, 0, CmdArray.Length)

                myComPort.Close()

            Catch ex As Exception
                ' Any failure to open or write lands here; the port is closed whether or not it
                ' opened, and the run reports COM_Error.
                myComPort.Close()
                e.Result = LastError.COM_Error
                Exit Sub
            End Try
        End If


    End Sub

    ''' <summary>
    ''' e.Result holds what DoWork assigned, and stays Nothing when DoWork set nothing.
    ''' </summary>
    Private Sub bgWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWorker.RunWorkerCompleted
        If e Is Nothing Then Exit Sub
        Select Case e.Result
            Case LastError.NoError

            Case LastError.COM_Error
            Case LastError.IP_Error
            Case LastError.NotSet
        End Select
    End Sub

    ''' <summary>
    ''' Returns True when a worker run was queued, not when the device accepted the values; the
    ''' actual result only reaches e.Result in the completion handler. Returns False without sending
    ''' when a previous run is still busy.
    ''' </summary>
    Public Function SetParams(ByVal rNewSizeLoc As Rectangle) As Boolean
        NewSizeLoc = rNewSizeLoc
        Dim SizeLocArg As Rectangle = rNewSizeLoc
        ' Clears only this ByVal copy; the caller's rectangle and SizeLocArg are unaffected.
        rNewSizeLoc = Nothing

        bgWorker.WorkerReportsProgress = False
        bgWorker.WorkerSupportsCancellation = False

        If (bgWorker.IsBusy <> True) And (Not bgWorker.CancellationPending) Then
            bgWorker.RunWorkerAsync(SizeLocArg)
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region "Build TVOne Command strings functions"
    ''' <summary>
    ''' Frame layout: byte 0 is &amp;H46, then length, group, subgroup, command and parameter ID as
    ''' two ASCII hex digits each, then three data bytes as six digits, a two-digit checksum, and a
    ''' closing &amp;HD, 20 bytes in all. Only ParamID differs between the four builders: &amp;H20
    ''' width, &amp;H22 height, &amp;H1F X, &amp;H21 Y.
    ''' </summary>
    Private Function GenerateWindowWidthCMD(ByVal NewWidth As Integer) As Byte()
        'Creates the Windows Size command string to send to the device based on the size to set by the passed value
        Dim CmdArray(19) As Byte

        CmdArray(0) = &H46

        Dim LengthVal As Byte = &H4
        ' "x2" gives two lowercase hex digits, so &H4 becomes "04" and is sent as the character
        ' codes of '0' and '4'.
        CmdArray(1) = Asc(LengthVal.ToString("x2").Substring(0, 1))
        CmdArray(2) = Asc(LengthVal.ToString("x2").Substring(1, 1))

        Dim GroupVal As Byte = &H0
        CmdArray(3) = Asc(GroupVal.ToString("x2").Substring(0, 1))
        CmdArray(4) = Asc(GroupVal.ToString("x2").Substring(1, 1))

        Dim SubGroupVal As Byte = &H41
        CmdArray(5) = Asc(SubGroupVal.ToString("x2").Substring(0, 1))
        CmdArray(6) = Asc(SubGroupVal.ToString("x2").Substring(1, 1))

        Dim CommandVal As Byte = &H2
        CmdArray(7) = Asc(CommandVal.ToString("x2").Substring(0, 1))
        CmdArray(8) = Asc(CommandVal.ToString("x2").Substring(1, 1))

        Dim ParamID As Byte = &H20
        CmdArray(9) = Asc(ParamID.ToString("x2").Substring(0, 1))
        CmdArray(10) = Asc(ParamID.ToString("x2").Substring(1, 1))

        ' Hex yields uppercase digits and PadLeft fills to six. For example, 1920 gives "780",
        ' then "000780", so Data1=&H00, Data2=&H07 and Data3=&H80. A value needing more than six
        ' hex digits is not cut down by PadLeft, and only its first six digits are sent.
        Dim DataVal As String = Hex(NewWidth)
        DataVal = DataVal.PadLeft(6, "0")
        Dim Data1 As Byte = Convert.ToInt32(DataVal.Substring(0, 2), 16)
        CmdArray(11) = Asc(DataVal.Substring(0, 1))
        CmdArray(12) = Asc(DataVal.Substring(1, 1))
        Dim Data2 As Byte = Convert.ToInt32(DataVal.Substring(2, 2), 16)
        CmdArray(13) = Asc(DataVal.Substring(2, 1))
        CmdArray(14) = Asc(DataVal.Substring(3, 1))
        Dim Data3 As Byte = Convert.ToInt32(DataVal.Substring(4, 2), 16)
        CmdArray(15) = Asc(DataVal.Substring(4, 1))
        CmdArray(16) = Asc(DataVal.Substring(5, 1))

        ' The checksum is the sum of the eight field byte values, not of the ASCII characters. The
        ' fixed fields add up to 4+0+65+2+32 = 103, and with width 1920 that is 103+0+7+128 = 238,
        ' sent as "ee".
        Dim ChkSum As Integer = 0
        ChkSum += LengthVal
        ChkSum += GroupVal
        ChkSum += SubGroupVal
        ChkSum += CommandVal
        ChkSum += ParamID
        ChkSum += Data1
        ChkSum += Data2
        ChkSum += Data3
        ' Reduces the sum modulo 256. For width 65535 ("00FFFF") the sum is 103+0+255+255 = 613,
        ' which becomes 357 and then 101, sent as "65".
        While ChkSum > 255
            ChkSum -= 256
        End While
        CmdArray(17) = Asc(ChkSum.ToString("x2").Substring(0, 1))
        CmdArray(18) = Asc(ChkSum.ToString("x2").Substring(1, 1))

        CmdArray(19) = &HD

        Return CmdArray
    End Function
    Private Function GenerateWindowHeightCMD(ByVal NewHeight As Integer) As Byte()
        'Creates the Windows Size command string to send to the device based on the size to set by the passed value
        Dim CmdArray(19) As Byte

        CmdArray(0) = &H46

        Dim LengthVal As Byte = &H4
        CmdArray(1) = Asc(LengthVal.ToString("x2").Substring(0, 1))
        CmdArray(2) = Asc(LengthVal.ToString("x2").Substring(1, 1))

        Dim GroupVal As Byte = &H0
        CmdArray(3) = Asc(GroupVal.ToString("x2").Substring(0, 1))
        CmdArray(4) = Asc(GroupVal.ToString("x2").Substring(1, 1))

        Dim SubGroupVal As Byte = &H41
        CmdArray(5) = Asc(SubGroupVal.ToString("x2").Substring(0, 1))
        CmdArray(6) = Asc(SubGroupVal.ToString("x2").Substring(1, 1))

        Dim CommandVal As Byte = &H2
        CmdArray(7) = Asc(CommandVal.ToString("x2").Substring(0, 1))
        CmdArray(8) = Asc(CommandVal.ToString("x2").Substring(1, 1))

        ' Height parameter ID; everything else in this builder matches the width frame.
        Dim ParamID As Byte = &H22
        CmdArray(9) = Asc(ParamID.ToString("x2").Substring(0, 1))
        CmdArray(10) = Asc(ParamID.ToString("x2").Substring(1, 1))

        Dim DataVal As String = Hex(NewHeight)
        DataVal = DataVal.PadLeft(6, "0")
        Dim Data1 As Byte = Convert.ToInt32(DataVal.Substring(0, 2), 16)
        CmdArray(11) = Asc(DataVal.Substring(0, 1))
        CmdArray(12) = Asc(DataVal.Substring(1, 1))
        Dim Data2 As Byte = Convert.ToInt32(DataVal.Substring(2, 2), 16)
        CmdArray(13) = Asc(DataVal.Substring(2, 1))
        CmdArray(14) = Asc(DataVal.Substring(3, 1))
        Dim Data3 As Byte = Convert.ToInt32(DataVal.Substring(4, 2), 16)
        CmdArray(15) = Asc(DataVal.Substring(4, 1))
        CmdArray(16) = Asc(DataVal.Substring(5, 1))

        Dim ChkSum As Integer = 0
        ChkSum += LengthVal
        ChkSum += GroupVal
        ChkSum += SubGroupVal
        ChkSum += CommandVal
        ChkSum += ParamID
        ChkSum += Data1
        ChkSum += Data2
        ChkSum += Data3
        While ChkSum > 255
            ChkSum -= 256
        End While
        CmdArray(17) = Asc(ChkSum.ToString("x2").Substring(0, 1))
        CmdArray(18) = Asc(ChkSum.ToString("x2").Substring(1, 1))

        CmdArray(19) = &HD

        Return CmdArray
    End Function
    Private Function GenerateWindowPosXCMD(ByVal PosX As Integer) As Byte()
        'Creates the Window Pos X command string to send to the device based on the position to set by the passed value
        Dim CmdArray(19) As Byte

        CmdArray(0) = &H46

        Dim LengthVal As Byte = &H4
        CmdArray(1) = Asc(LengthVal.ToString("x2").Substring(0, 1))
        CmdArray(2) = Asc(LengthVal.ToString("x2").Substring(1, 1))

        Dim GroupVal As Byte = &H0
        CmdArray(3) = Asc(GroupVal.ToString("x2").Substring(0, 1))
        CmdArray(4) = Asc(GroupVal.ToString("x2").Substring(1, 1))

        Dim SubGroupVal As Byte = &H41
        CmdArray(5) = Asc(SubGroupVal.ToString("x2").Substring(0, 1))
        CmdArray(6) = Asc(SubGroupVal.ToString("x2").Substring(1, 1))

        Dim CommandVal As Byte = &H2
        CmdArray(7) = Asc(CommandVal.ToString("x2").Substring(0, 1))
        CmdArray(8) = Asc(CommandVal.ToString("x2").Substring(1, 1))

        ' X position parameter ID; DoWork and SetParams3 clamp X to zero or more before it reaches
        ' here.
        Dim ParamID As Byte = &H1F
        CmdArray(9) = Asc(ParamID.ToString("x2").Substring(0, 1))
        CmdArray(10) = Asc(ParamID.ToString("x2").Substring(1, 1))

        Dim DataVal As String = Hex(PosX)
        DataVal = DataVal.PadLeft(6, "0")
        Dim Data1 As Byte = Convert.ToInt32(DataVal.Substring(0, 2), 16)
        CmdArray(11) = Asc(DataVal.Substring(0, 1))
        CmdArray(12) = Asc(DataVal.Substring(1, 1))
        Dim Data2 As Byte = Convert.ToInt32(DataVal.Substring(2, 2), 16)
        CmdArray(13) = Asc(DataVal.Substring(2, 1))
        CmdArray(14) = Asc(DataVal.Substring(3, 1))
        Dim Data3 As Byte = Convert.ToInt32(DataVal.Substring(4, 2), 16)
        CmdArray(15) = Asc(DataVal.Substring(4, 1))
        CmdArray(16) = Asc(DataVal.Substring(5, 1))

        Dim ChkSum As Integer = 0
        ChkSum += LengthVal
        ChkSum += GroupVal
        ChkSum += SubGroupVal
        ChkSum += CommandVal
        ChkSum += ParamID
        ChkSum += Data1
        ChkSum += Data2
        ChkSum += Data3
        While ChkSum > 255
            ChkSum -= 256
        End While
        CmdArray(17) = Asc(ChkSum.ToString("x2").Substring(0, 1))
        CmdArray(18) = Asc(ChkSum.ToString("x2").Substring(1, 1))

        CmdArray(19) = &HD

        Return CmdArray

    End Function
    Private Function GenerateWindowPosYCMD(ByVal PosY As Integer) As Byte()
        'Creates the Window Pos Y command string to send to the device based on the position to set by the passed value
        Dim CmdArray(19) As Byte

        CmdArray(0) = &H46

        Dim LengthVal As Byte = &H4
        CmdArray(1) = Asc(LengthVal.ToString("x2").Substring(0, 1))
        CmdArray(2) = Asc(LengthVal.ToString("x2").Substring(1, 1))

        Dim GroupVal As Byte = &H0
        CmdArray(3) = Asc(GroupVal.ToString("x2").Substring(0, 1))
        CmdArray(4) = Asc(GroupVal.ToString("x2").Substring(1, 1))

        Dim SubGroupVal As Byte = &H41
        CmdArray(5) = Asc(SubGroupVal.ToString("x2").Substring(0, 1))
        CmdArray(6) = Asc(SubGroupVal.ToString("x2").Substring(1, 1))

        Dim CommandVal As Byte = &H2
        CmdArray(7) = Asc(CommandVal.ToString("x2").Substring(0, 1))
        CmdArray(8) = Asc(CommandVal.ToString("x2").Substring(1, 1))

        ' Y position parameter ID; DoWork and SetParams4 clamp Y to zero or more before it reaches
        ' here.
        Dim ParamID As Byte = &H21
        CmdArray(9) = Asc(ParamID.ToString("x2").Substring(0, 1))
        CmdArray(10) = Asc(ParamID.ToString("x2").Substring(1, 1))

        Dim DataVal As String = Hex(PosY)
        DataVal = DataVal.PadLeft(6, "0")
        Dim Data1 As Byte = Convert.ToInt32(DataVal.Substring(0, 2), 16)
        CmdArray(11) = Asc(DataVal.Substring(0, 1))
        CmdArray(12) = Asc(DataVal.Substring(1, 1))
        Dim Data2 As Byte = Convert.ToInt32(DataVal.Substring(2, 2), 16)
        CmdArray(13) = Asc(DataVal.Substring(2, 1))
        CmdArray(14) = Asc(DataVal.Substring(3, 1))
        Dim Data3 As Byte = Convert.ToInt32(DataVal.Substring(4, 2), 16)
        CmdArray(15) = Asc(DataVal.Substring(4, 1))
        CmdArray(16) = Asc(DataVal.Substring(5, 1))

        Dim ChkSum As Integer = 0
        ChkSum += LengthVal
        ChkSum += GroupVal
        ChkSum += SubGroupVal
        ChkSum += CommandVal
        ChkSum += ParamID
        ChkSum += Data1
        ChkSum += Data2
        ChkSum += Data3
        While ChkSum > 255
            ChkSum -= 256
        End While
        CmdArray(17) = Asc(ChkSum.ToString("x2").Substring(0, 1))
        CmdArray(18) = Asc(ChkSum.ToString("x2").Substring(1, 1))

        CmdArray(19) = &HD

        Return CmdArray
    End Function
#End Region

#Region "Status enumeration"
    ''' <summary>
    ''' Status codes placed in the worker's e.Result; DoWork assigns only IP_Error and COM_Error.
    ''' </summary>
    Public Enum LastError
        NotSet = 0
        IP_Error = 1
        COM_Error = 2
        ParseError = 3
        ScalerError = 4
        NoError = 5
    End Enum
#End Region
End Class
