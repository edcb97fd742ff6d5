' A user control that loads a data-translator library, chooses serial, TCP or UDP from a
' connection string, and hands every received byte to that translator one at a time through
' myclsRTD.PassByte. InitializeTranslator parses the string into _ConMeth, sets gPortOpen and
' starts tmrPortCheck. Each tick then opens the serial port, connects the TCP client or starts a
' background UDP receive thread. The translator's Data_Ready and DataEvent are posted to the UI
' thread with BeginInvoke and raised again as External_Data_Ready and External_DataEvent, while an
' LED bulb shows gray, yellow, red or green status. CloseTranslator clears gPortOpen, stops the
' timer and tears down all three transports.
Imports clsTCPClient
Imports Bulb
Imports System.Net
Imports System.Net.Sockets

Public Class ucExternalData

#Region "Declarations"
    ''' <summary>
    ''' Set True only when InitializeTranslator accepts a connection form; the serial and TCP
    ''' receive handlers and the timer tick return at once while it is False, so bytes arriving
    ''' after CloseTranslator are dropped.
    ''' </summary>
    Dim gPortOpen As Boolean
    Private WithEvents TCPClient As New SocketsClient
    Private WithEvents receivingUdpClient As UdpClient
    Private ThreadReceive As Threading.Thread
    ''' <summary>
    ''' Loop condition of ReceiveUDPMessages; reset to False when a UDP form is parsed and set True
    ''' by CloseTranslator to end the receive loop.
    ''' </summary>
    Dim flagAbortUDP As Boolean = False

    ''' <summary>
    ''' Declared WithEvents so its ChangeDrawSpeed, Data_Ready and DataEvent events reach the
    ''' handlers in the RTD region.
    ''' </summary>
    Private WithEvents myclsRTD As New clsDynRTD

    ''' <summary>
    ''' Created in Load; SetLED dereferences it, so every status update relies on Load having run.
    ''' </summary>
    Dim LED_Status As LedBulb

    Public Event External_Data_Ready()
    Public Event External_DataEvent(ByVal EventDesc As String)
    Public HighSpeedDrawing As Boolean = True
    Public _ConMeth As New ConnectionMethod
    ''' <summary>
    ''' Holds the settings parsed by InitializeTranslator. While Method is NotSelected the tick attempts
    ''' no connection.
    ''' </summary>
    Public Class ConnectionMethod
        Enum ConMethods
            NotSelected
            Serial
            TCP
            UDP
        End Enum

        Private _ConMethod As ConMethods = ConMethods.NotSelected
        Public Property Method As ConMethods
            Get
                Return _ConMethod
            End Get
            Set(ByVal value As ConMethods)
                _ConMethod = value
            End Set
        End Property

        Private _ComPortName As String = ""
        Public Property ComPortName As String
            Get
                Return _ComPortName
            End Get
            Set(ByVal value As String)
                _ComPortName = value
            End Set
        End Property

        Private _IP As String = ""
        Public Property IPAddress As String
            Get
                Return _IP
            End Get
            Set(ByVal value As String)
                _IP = value
            End Set
        End Property

        Private _Port As Integer = 0
        Public Property Port As Integer
            Get
                Return _Port
            End Get
            Set(ByVal value As Integer)
                _Port = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' SetLED maps these by name to colours; any value outside the four falls to Case Else and
    ''' shows dark gray, like _NotSet.
    ''' </summary>
    Public Enum LEDState
        _NotSet = 0
        _Success = 1
        _Waiting = 3
        _Error = 2
    End Enum

#End Region

    ''' <summary>
    ''' The bulb takes pic_Port's size and location so it is drawn in that picture's place on
    ''' myBG_ExtData, starting gray until the first SetLED call.
    ''' </summary>
    Private Sub ucExternalData_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        LED_Status = New LedBulb
        With LED_Status
            .Size = pic_Port.Size
            .Color = Color.Gray
            .On = True
            .Location = pic_Port.Location
        End With
        myBG_ExtData.Controls.Add(LED_Status)
    End Sub


    ''' <summary>
    ''' Does nothing when sDLLPath is blank. A missing file or a failed load logs and returns before
    ''' any method is chosen, so the timer is not started. Examples: "COM3" gives Serial on COM3,
    ''' "TCP[host:4001]" gives host and port 4001, and "UDP[5000]" listens on port 5000.
    ''' </summary>
    Public Sub InitializeTranslator(ByVal sConnection As String, _
                                    ByVal sDLLPath As String, _
                                    ByVal bDTR As Boolean, _
                                    ByVal bRTS As Boolean)

        If Not (sDLLPath.Trim = "") Then
            If IO.File.Exists(sDLLPath) Then
                Dim bLoaded As Boolean = myclsRTD.LoadDLL(sDLLPath)
                If bLoaded Then
                    If myclsRTD.Data_Fields IsNot Nothing Then
                        Console_Data_Fields = myclsRTD.Data_Fields
                    End If
                Else
                    LOG.AddMSG("Failed to load RTD DLL Library", True)
                    If LED_Status.InvokeRequired Then
                        Dim d As New SetLED_Delegate(AddressOf SetLED)
                        Me.BeginInvoke(d, New Object() {LEDState._NotSet})
                    Else
                        SetLED(LEDState._NotSet)
                    End If
                    Exit Sub
                End If
            Else
                LOG.AddMSG("RTD DLL file could not be found at saved path", True)
                Exit Sub
            End If

            Dim mVal As Integer = -255

            ' Highest index for one slot per available field description; for example, 12
            ' descriptions give indices 0 to 11.
            mVal = myclsRTD.AvailableDataFieldsDescription.Length - 1
            ReDim Console_Data_Fields(mVal)
            ' The field array is then taken from the translator itself.
            Console_Data_Fields = myclsRTD.Data_Fields
            Me.Refresh()

            ' Accepted forms are anything containing "COM", "TCP[host:port]" and "UDP[port]". A
            ' TCP[ or UDP[ form is never taken as COM, even if its host name holds "com".
            If sConnection.Trim.ToUpper.Contains("COM") And Not sConnection.ToUpper.Contains("TCP[") And Not sConnection.ToUpper.Contains("UDP[") Then
                _ConMeth.Method = ConnectionMethod.ConMethods.Serial
                _ConMeth.ComPortName = sConnection.Trim.ToUpper

                If myclsRTD IsNot Nothing Then
                    ' The port is configured as 8 data bits, no parity, one stop bit and no
                    ' handshake, at the translator's baud rate. A threshold of 1 raises
                    ' DataReceived as soon as any byte waits. The port is not opened here; the
                    ' timer tick opens it.
                    With SerialPort
                        .BaudRate = myclsRTD.SerialBaudRate
                        .DataBits = 8
                        .Handshake = IO.Ports.Handshake.None
                        .Parity = IO.Ports.Parity.None
                        .ReceivedBytesThreshold = 1
                        .StopBits = IO.Ports.StopBits.One
                        .PortName = sConnection.Trim.ToUpper
                        .DtrEnable = bDTR
                        .RtsEnable = bRTS
                    End With
                    gPortOpen = True
                    lblProtocolDesc.Text = myclsRTD.DataSourceDescription
                End If

            ElseIf sConnection.ToUpper.Contains("TCP[") Then
                ' CompareMethod.Text removes "TCP[" in any letter case; every "]" is then removed,
                ' and the rest must split on ':' into exactly two parts. An IPv6 address or a
                ' missing port therefore leaves Method unchanged and gPortOpen not set.
                sConnection = Strings.Replace(sConnection, "TCP[", "", 1, -1, CompareMethod.Text)
                sConnection = sConnection.Replace("]", "")
                sConnection = sConnection.Trim
                Dim ar As String() = sConnection.Split(":"c)
                If ar.Length = 2 Then
                    Dim IP As String = ar(0)
                    _ConMeth.IPAddress = IP
                    Dim Port As Integer = -1

                    ' A non-numeric port keeps the host already stored in IPAddress but leaves
                    ' Method unchanged.
                    If IsNumeric(ar(1)) Then
                        Port = CInt(ar(1))
                        _ConMeth.Port = Port
                        _ConMeth.Method = ConnectionMethod.ConMethods.TCP
                        gPortOpen = True
                        lblProtocolDesc.Text = myclsRTD.DataSourceDescription
                    End If
                End If
            ElseIf sConnection.ToUpper.Contains("UDP[") Then
                flagAbortUDP = False
                sConnection = Strings.Replace(sConnection, "UDP[", "", 1, -1, CompareMethod.Text)
                sConnection = sConnection.Replace("]", "")
                sConnection = sConnection.Trim
                ' IsNumeric can accept text that CInt cannot hold, e.g. "99999999999". The catch
                ' then stores port 0, and the tick skips UDP because it requires Port > 0.
                If IsNumeric(sConnection) Then
                    _ConMeth.Method = ConnectionMethod.ConMethods.UDP
                    Try
                        _ConMeth.Port = CInt(sConnection)
                    Catch ex As Exception
                        _ConMeth.Port = 0
                    End Try

                    gPortOpen = True

                    lblProtocolDesc.Text = myclsRTD.DataSourceDescription
                End If

            End If

            ' sConnection is the stripped text here, so the timer starts whenever anything
            ' remains, even if no method was chosen. The first tick comes after 5 seconds; the
            ' tick itself then switches to 60-second retries.
            If Not (String.IsNullOrEmpty(sConnection.Trim)) Then
                tmrPortCheck.Interval = 5000
                tmrPortCheck.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Order matters: clearing gPortOpen first makes the receive handlers drop data, and stopping
    ''' the timer prevents a reconnect while the transports are closed. Exceptions from each
    ''' teardown step are swallowed so the later steps still run.
    ''' </summary>
    Public Sub CloseTranslator()
        gPortOpen = False
        tmrPortCheck.Enabled = False
        If SerialPort.IsOpen Then
            Try
                SerialPort.DiscardInBuffer()
                SerialPort.Close()
            Catch ex As Exception
                Dim mExcept As String = ex.Message
            End Try
        End If
        Try
            TCPClient.Disconnect()
        Catch ex As Exception
            Dim mExcept As String = ex.Message

        End Try

        If ThreadReceive IsNot Nothing Then
            Try
                ' The flag and the abort request both end the loop in ReceiveUDPMessages. With the
                ' 2000 ms receive timeout, the loop re-checks them about every 2 seconds.
                flagAbortUDP = True
                ThreadReceive.Abort()
                Dim dtStart As DateTime = Now
                ' Waits while the thread is alive and under 5 seconds have passed, pumping UI
                ' messages so posted BeginInvoke calls can still run.
                While Not (Not ThreadReceive.IsAlive Or _
                           Now > dtStart.AddSeconds(5))
                    Application.DoEvents()
                End While
                receivingUdpClient.Close()
                ThreadReceive = Nothing
            Catch ex As Exception
                Console.WriteLine(ex.Message)
            End Try
        End If

        ' Resets the bulb to dark gray, marshalling through BeginInvoke when called off the UI
        ' thread.
        If Not LED_Status Is Nothing Then
            If LED_Status.InvokeRequired Then
                Dim d As New SetLED_Delegate(AddressOf SetLED)
                Me.BeginInvoke(d, New Object() {LEDState._NotSet})
            Else
                SetLED(LEDState._NotSet)
            End If
        End If

        lblProtocolDesc.Text = ""
    End Sub


#Region "Serial Port Functionality"


    ''' <summary>
    ''' A buffer one byte longer than BytesToRead is filled by Read. Only the m bytes actually read
    ''' are passed, in order, to the translator.
    ''' </summary>
    Private Sub SerialPort_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SerialPort.DataReceived
        If Not gPortOpen Then Exit Sub

        Dim i As Integer
        Dim dataByte As Byte()
        dataByte = New Byte(SerialPort.BytesToRead) {}
        Dim m As Integer = 0
        m = SerialPort.Read(dataByte, 0, dataByte.Length)
        For i = 0 To (m - 1)
            myclsRTD.PassByte(dataByte(i))
        Next
        dataByte = Nothing

        i = 0
        m = 0

    End Sub

    Public Event Error_COM(ByVal msg As String)

    Private Sub SerialPort_ErrorReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialErrorReceivedEventArgs) Handles SerialPort.ErrorReceived
        ' The message is the error type's name, such as "Frame" or "Overrun". It is raised
        ' directly from the serial port's event, without BeginInvoke.
        RaiseEvent Error_COM(e.EventType.ToString)
    End Sub


#End Region
#Region "TCP Client Functionality"

    ''' <summary>
    ''' Both connect and disconnect show yellow; the bulb only turns green when the translator
    ''' reports data through Data_Ready.
    ''' </summary>
    Private Sub TCPClient_onConnect() Handles TCPClient.onConnect
        If LED_Status.InvokeRequired Then
            Dim d As New SetLED_Delegate(AddressOf SetLED)
            Me.BeginInvoke(d, New Object() {LEDState._Waiting})
        Else
            SetLED(LEDState._Waiting)
        End If
    End Sub
    ''' <summary>
    ''' TotalBytes is not used; every element of Data is passed to the translator in order.
    ''' </summary>
    Private Sub TCPClient_onDataArrival(ByVal Data() As Byte, ByVal TotalBytes As Integer) Handles TCPClient.onDataArrival
        If Not gPortOpen Then Exit Sub
        For Each b As Byte In Data
            myclsRTD.PassByte(b)
        Next
    End Sub
    Private Sub TCPClient_onDisconnect() Handles TCPClient.onDisconnect
        If LED_Status.InvokeRequired Then
            Dim d As New SetLED_Delegate(AddressOf SetLED)
            Me.BeginInvoke(d, New Object() {LEDState._Waiting})
        Else
            SetLED(LEDState._Waiting)
        End If
    End Sub
    Private Sub TCPClient_onError(ByVal Description As String) Handles TCPClient.onError
        ' Shows red, and logs the description only when it has visible text.
        If LED_Status.InvokeRequired Then
            Dim d As New SetLED_Delegate(AddressOf SetLED)
            Me.BeginInvoke(d, New Object() {LEDState._Error})
        Else
            SetLED(LEDState._Error)
        End If
        If Description IsNot Nothing Then
            If Not (Description.Trim = "") Then
                LOG.AddMSG("ucExternalData->TCPClient-> " & Description, True)
            End If
        End If
    End Sub

#End Region
#Region "UDP Client Functionality"

    ''' <summary>
    ''' Runs on ThreadReceive. Datagrams from any sender are accepted, and each byte is passed to
    ''' the translator. Receive blocks for up to the 2000 ms timeout and then throws; the catch
    ''' writes the error to the console and the loop re-checks its exit conditions.
    ''' </summary>
    Public Sub ReceiveUDPMessages()
        If Not LED_Status Is Nothing Then
            If LED_Status.InvokeRequired Then
                Dim d As New SetLED_Delegate(AddressOf SetLED)
                Me.BeginInvoke(d, New Object() {LEDState._Waiting})
            Else
                SetLED(LEDState._Waiting)
            End If
        End If

        While Not (flagAbortUDP = True Or ThreadReceive.ThreadState = System.Threading.ThreadState.AbortRequested)
            Try
                Dim receivedData As Byte() = receivingUdpClient.Receive(New IPEndPoint(IPAddress.Any, 0))

                If receivedData IsNot Nothing Then
                    If receivedData.Length > 0 Then
                        For Each ba As Byte In receivedData
                            myclsRTD.PassByte(ba)
                        Next
                    End If
                End If
            Catch ex As Exception
                If ex.Message IsNot Nothing Then
                    Console.WriteLine(ex.Message)
                End If
            End Try
        End While
    End Sub

#End Region
#Region "Connection Timer Functionality"

    ''' <summary>
    ''' Shows yellow first for any selected method, then attempts only what is missing: it opens a
    ''' closed serial port, connects TCP when a host and positive port are set and the client is not
    ''' connected, and starts UDP only when no receive thread exists. Any failure shows red and is
    ''' logged.
    ''' </summary>
    Private Sub tmrPortCheck_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrPortCheck.Tick
        If Not gPortOpen Then Exit Sub

        If _ConMeth.Method <> ConnectionMethod.ConMethods.NotSelected Then
            SetLED(LEDState._Waiting)
        End If

        If _ConMeth.Method = ConnectionMethod.ConMethods.Serial Then
            If Not SerialPort.IsOpen Then
                Try
                    SerialPort.Open()
                    If LED_Status.InvokeRequired Then
                        Dim d As New SetLED_Delegate(AddressOf SetLED)
                        Me.BeginInvoke(d, New Object() {LEDState._Waiting})
                    Else
                        SetLED(LEDState._Waiting)
                    End If

                Catch ex As Exception
                    If LED_Status.InvokeRequired Then
                        Dim d As New SetLED_Delegate(AddressOf SetLED)
                        Me.BeginInvoke(d, New Object() {LEDState._Error})
                    Else
                        SetLED(LEDState._Error)
                    End If
                    If ex.Message IsNot Nothing Then
                        LOG.AddMSG("ucExternalData->Could not open COM Port: " & ex.Message, True)
                    End If

                End Try
            End If
        ElseIf _ConMeth.Method = ConnectionMethod.ConMethods.TCP Then
            'Check if TCP Connected
            If _ConMeth.IPAddress <> "" And _
               _ConMeth.Port > 0 And _
                Not TCPClient.Connected Then
                Try
                    TCPClient.Connect(_ConMeth.IPAddress, _ConMeth.Port)
                    If LED_Status.InvokeRequired Then
                        Dim d As New SetLED_Delegate(AddressOf SetLED)
                        Me.BeginInvoke(d, New Object() {LEDState._Waiting})
                    Else
                        SetLED(LEDState._Waiting)
                    End If

                Catch ex As Exception
                    If LED_Status.InvokeRequired Then
                        Dim d As New SetLED_Delegate(AddressOf SetLED)
                        Me.BeginInvoke(d, New Object() {LEDState._Error})
                    Else
                        SetLED(LEDState._Error)
                    End If
                    If ex.Message IsNot Nothing Then
                        LOG.AddMSG("ucExternalData->Could not connect to TCP Server: " & ex.Message, True)
                    End If
                End Try
            End If
        ElseIf _ConMeth.Method = ConnectionMethod.ConMethods.UDP Then
            If _ConMeth.Port > 0 Then
                Try
                    Dim flag As Boolean = False
                    ' A receive thread that already exists is never restarted here;
                    ' CloseTranslator sets ThreadReceive back to Nothing.
                    If ThreadReceive Is Nothing Then
                        flag = True
                    End If
                    If flag Then
                        If LED_Status.InvokeRequired Then
                            Dim d As New SetLED_Delegate(AddressOf SetLED)
                            Me.BeginInvoke(d, New Object() {LEDState._Waiting})
                        Else
                            SetLED(LEDState._Waiting)
                        End If

                        ' Creating the UdpClient binds the local port. If the port is already in
                        ' use this throws, and the catch shows red and logs the message.
                        receivingUdpClient = New UdpClient(_ConMeth.Port)
                        receivingUdpClient.Client.ReceiveTimeout = 2000
                        ThreadReceive = New Threading.Thread(AddressOf ReceiveUDPMessages)
                        ' The receive thread is asked for a single-threaded apartment before it
                        ' starts.
                        ThreadReceive.TrySetApartmentState(Threading.ApartmentState.STA)
                        ThreadReceive.Start()
                    End If
                Catch ex As Exception
                    If LED_Status.InvokeRequired Then
                        Dim d As New SetLED_Delegate(AddressOf SetLED)
                        Me.BeginInvoke(d, New Object() {LEDState._Error})
                    Else
                        SetLED(LEDState._Error)
                    End If
                    If ex.Message IsNot Nothing Then
                        LOG.AddMSG("ucExternalData->Could not create UDP Client: " & ex.Message, True)
                    End If
                End Try

            End If
        End If
        ' After the first 5-second attempt, retries happen once a minute.
        tmrPortCheck.Interval = 60000
    End Sub
#End Region
#Region "RTD Data Functionality"

    Public Sub myclsRTD_ChangeDrawSpeed(ByVal HighSpeed As Boolean) Handles myclsRTD.ChangeDrawSpeed
        ' Stored before the event is raised, so ChangeDrawSpeed handlers read the new value from
        ' HighSpeedDrawing.
        Me.HighSpeedDrawing = HighSpeed
        RaiseEvent ChangeDrawSpeed(HighSpeed)
    End Sub

    '---- Handles RTD Events for DM Interface -----

    Public Sub myclsRTD_Data_Ready(ByVal Data_Fields As String()) Handles myclsRTD.Data_Ready
        ' Shows green on every data report. The fields are then posted to the UI thread, so
        ' External_Data_Ready is raised there after ConsoleDataFields has been updated.
        If LED_Status.InvokeRequired Then
            Dim d As New SetLED_Delegate(AddressOf SetLED)
            Me.BeginInvoke(d, New Object() {LEDState._Success})
        ElseIf LED_Status.InvokeRequired Then
            Dim d As New SetLED_Delegate(AddressOf SetLED)
            Me.BeginInvoke(d, New Object() {LEDState._Success})
        Else
            SetLED(LEDState._Success)
        End If

        Dim s As New Data_Ready_Delegate(AddressOf Me.Data_Ready_Handler)
        Me.BeginInvoke(s, New Object() {Data_Fields})
    End Sub

    Private Sub Data_Ready_Handler(ByVal Fields() As String)
        ' Replaced by the array reference from the event, so listeners of External_Data_Ready read
        ' the latest fields through ConsoleDataFields.
        Me.ConsoleDataFields = Fields
        RaiseEvent External_Data_Ready()
    End Sub

    Public Sub myclsRTD_DataEvent(ByVal EventDesc As String) Handles myclsRTD.DataEvent
        ' Posted to the UI thread like Data_Ready, so External_DataEvent is raised there.
        Dim s As New Data_Event_Delegate(AddressOf Me.Data_Event_Handler)
        Me.BeginInvoke(s, New Object() {EventDesc})
    End Sub

    Private Sub Data_Event_Handler(ByVal EventDesc As Object)
        ' The description arrives through an Object parameter and CStr turns it back into the
        ' event's String.
        RaiseEvent External_DataEvent(CStr(EventDesc))
    End Sub

    Public Delegate Sub SetLED_Delegate(ByVal lState As LEDState)


    ''' <summary>
    ''' Sets the bulb directly, so callers off the UI thread go through SetLED_Delegate and
    ''' BeginInvoke. Refresh repaints the colour at once instead of waiting for the next paint.
    ''' </summary>
    Private Sub SetLED(ByVal lState As LEDState)
        Select Case lState
            Case LEDState._NotSet
                LED_Status.Color = Color.DarkGray
            Case LEDState._Error
                LED_Status.Color = Color.Red
            Case LEDState._Success
                LED_Status.Color = Color.LightGreen
            Case LEDState._Waiting
                LED_Status.Color = Color.Yellow
            Case Else
                LED_Status.Color = Color.DarkGray
        End Select
        LED_Status.Refresh()
    End Sub


#End Region

#Region "Data Source List"
    ''' <summary>
    ''' Returns the translator's field descriptions; myclsRTD is created at declaration, so Nothing
    ''' is returned only if it has been cleared.
    ''' </summary>
    Public ReadOnly Property Supported_Data_Fields As String()
        Get
            If Not myclsRTD Is Nothing Then
                Return myclsRTD.AvailableDataFieldsDescription()
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property Available_Data_Events As String()
        Get
            If Not myclsRTD Is Nothing Then
                Return myclsRTD.AvailableDataEvents
            Else
                Return Nothing
            End If
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Written by InitializeTranslator when the library loads and replaced by each Data_Ready
    ''' report.
    ''' </summary>
    Private Console_Data_Fields As String()
    Public Property ConsoleDataFields As String()
        Get
            Return Console_Data_Fields
        End Get
        Set(ByVal value As String())
            Console_Data_Fields = value
        End Set
    End Property

    Public Delegate Sub Data_Ready_Delegate(ByVal Fields As String())
    Public Delegate Sub Data_Event_Delegate(ByVal EventDesc As String)

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Raised directly from the translator's handler, without the BeginInvoke marshalling used for
    ''' the data events.
    ''' </summary>
    Public Event ChangeDrawSpeed(ByVal HighSpeed As Boolean)
End Class
