''' <summary>
''' Hosts a live-data source inside a user control. It loads a translator through clsDynRTD, picks a
''' serial port, TCP server, UDP port or WebSocket by parsing a connection string, and feeds
''' received bytes to the translator's PassByte. When the translator raises Data_Ready, the fields
''' are marshalled to the UI thread, stored, merged with any manual overrides and announced through
''' External_Data_Ready. If a shared-memory name was configured, the merged values are also
''' serialised to JSON and written into a named memory-mapped file, and a named event is set after
''' each changed write. A status LED and a check timer track the connection; InitializeTranslator
''' must run before data is accepted, and CloseTranslator undoes it and releases the shared memory.
''' </summary>
Public Class ucExternalData

#Region "Variables"

#Region "Connection Related Variables"

#Region "TCP Related"

    ''' <summary>
    ''' The three network clients all exist from construction on. ConfigureConnection starts at most
    ''' one of them, and CloseTranslator stops all three whether or not they were started.
    ''' </summary>
    Private WithEvents TCPClient As New clsPersistantTCPClient

#End Region

#Region "UDP Related"

    Private WithEvents UDPListener As New clsUDPListener

#End Region

#Region "Web Socket"

    Private WithEvents WebSocket As New WebSocketClient

#End Region

    ''' <summary>
    ''' Status bulb created in the Load handler and placed over pic_Port. Every colour change goes
    ''' through SetLED, which must run on the UI thread.
    ''' </summary>
    Private LED_Status As Bulb.LedBulb
    ''' <summary>
    ''' Gate for all receive handlers: bytes are handed to the translator only while this is True.
    ''' ConfigureConnection sets it once a connection string is accepted, and CloseTranslator clears
    ''' it.
    ''' </summary>
    Private gPortOpen As Boolean

    ''' <summary>
    ''' Records which transport the connection string selected and its parameters. tmrPortCheck_Tick
    ''' reads Method to decide whether the serial port needs opening.
    ''' </summary>
    Public Class ConnectionMethod

        ''' <summary>
        ''' NotSelected (0) stays in place until ConfigureConnection recognises a connection string.
        ''' </summary>
        Public Enum ConMethods
            NotSelected = 0
            Serial = 1
            TCP = 2
            UDP = 3
            WebSocket = 4
        End Enum

        Private _ConMethod As ConMethods = ConMethods.NotSelected
        Private _ComPortName As String = ""
        Private _IP As String = ""
        Private _Port As Integer = 0
        Private _OnConectMSG As String = ""

        Public Property Method() As ConMethods
            Set(ByVal value As ConMethods)
                _ConMethod = value
            End Set
            Get
                Return _ConMethod
            End Get
        End Property

        Public Property ComPortName() As String
            Set(ByVal value As String)
                _ComPortName = value
            End Set
            Get
                Return _ComPortName
            End Get
        End Property

        Public Property IPAddress() As String
            Set(ByVal value As String)
                _IP = value
            End Set
            Get
                Return _IP
            End Get
        End Property

        ''' <summary>
        ''' Holds the TCP or UDP port parsed from the connection string. For WebSocket it is set to
        ''' 8080 regardless of the URL, and for serial it stays 0.
        ''' </summary>
        Public Property Port() As Integer
            Set(ByVal value As Integer)
                _Port = value
            End Set
            Get
                Return _Port
            End Get
        End Property

        ''' <summary>
        ''' Copied to the TCP and WebSocket clients just before they connect, so it has to be set
        ''' before InitializeTranslator to take effect.
        ''' </summary>
        Public Property OnConnectMessage() As String
            Set(ByVal value As String)
                _OnConectMSG = value
            End Set
            Get
                Return _OnConectMSG
            End Get
        End Property

    End Class

#End Region

#Region "RTD Related"

    ''' <summary>
    ''' Both events reach subscribers on the UI thread: translator callbacks are marshalled with
    ''' BeginInvoke before these fire, and the override dialog raises External_Data_Ready from its
    ''' click handler.
    ''' </summary>
    Public Event External_Data_Ready()
    Public Event External_DataEvent(ByVal EventDesc As String)

    ''' <summary>
    ''' Updated from the translator's ChangeDrawSpeed event and forwarded through this control's own
    ''' ChangeDrawSpeed event.
    ''' </summary>
    Public HighSpeedDrawing As Boolean = True 'is drawing as fast as data is read enabled?
    ''' <summary>
    ''' Translator object that receives the raw byte stream through PassByte and raises Data_Ready,
    ''' DataEvent and ChangeDrawSpeed, which the handlers below relay.
    ''' </summary>
    Private WithEvents myclsRTD As New clsDynRTD
    Public _ConMeth As New ConnectionMethod

    ''' <summary>
    ''' Latest values from the translator, indexed like Supported_Data_Fields and replaced wholesale
    ''' on every Data_Ready.
    ''' </summary>
    Private Console_Data_Fields() As String
    ''' <summary>
    ''' Parallel to Console_Data_Fields. An empty or Nothing entry means no override for that index;
    ''' any other text replaces the live value in GetConsoleDataFields.
    ''' </summary>
    Private Override_Data_Fields() As String

#End Region

#Region "Named Memory Mapped File Related"

    ''' <summary>
    ''' Non-empty only after ConfigureSharedMemory. Data_Ready_Handler and the override dialog
    ''' publish to shared memory only while this holds a name.
    ''' </summary>
    Public myMemoryMapName As String = String.Empty

    Private myMMF As System.IO.MemoryMappedFiles.MemoryMappedFile
    ''' <summary>
    ''' PublishJSON is the latest serialised snapshot and PublishJSON_Last the last one actually
    ''' written, so an unchanged snapshot causes no write and no event.
    ''' </summary>
    Private PublishJSON As String = String.Empty
    Private PublishJSON_Last As String = String.Empty
    ''' <summary>
    ''' Auto-reset named event set after each successful write, releasing one waiting thread per
    ''' signal.
    ''' </summary>
    Public myMMFEvent As System.Threading.EventWaitHandle = Nothing
    ''' <summary>
    ''' Used both as the capacity of the mapping and as the payload limit, so the text may take up
    ''' to 65536 - 5 = 65531 UTF-8 bytes after the header.
    ''' </summary>
    Private MemoryMappedFile_MaxSize As Long = 65536

#End Region

#End Region

#Region "Properties"

    ''' <summary>
    ''' Descriptions of each field as reported by the loaded translator. PublishDataAsJSON pairs
    ''' them by index with the values.
    ''' </summary>
    Public ReadOnly Property Supported_Data_Fields() As String()
        Get
            If myclsRTD IsNot Nothing Then
                Return myclsRTD.AvailableDataFieldsDescription
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Event names the translator can raise through DataEvent, or Nothing when no translator object
    ''' exists.
    ''' </summary>
    Public ReadOnly Property Available_Data_Events() As String()
        Get
            If myclsRTD IsNot Nothing Then
                Return myclsRTD.AvailableDataEvents
            Else
                Return Nothing
            End If
        End Get
    End Property


    Public Property ConsoleDataFields() As String()
        Get
            Return Console_Data_Fields
        End Get
        Set(ByVal value As String())
            Console_Data_Fields = value
        End Set
    End Property

    ''' <summary>
    ''' Replaced by reference. GetConsoleDataFields reads it on every call, so changes to the array
    ''' appear at the next merge.
    ''' </summary>
    Public Property ManualOverrideDataFields() As String()
        Get
            Return Override_Data_Fields
        End Get
        Set(ByVal value As String())
            Override_Data_Fields = value
        End Set
    End Property

    ''' <summary>
    ''' Merges live values with manual overrides index by index. Example: console {"12","3"} with
    ''' overrides {"","7"} yields {"12","7"}. When there is no override array or the lengths differ,
    ''' the console array itself is returned rather than a new one.
    ''' </summary>
    Public ReadOnly Property GetConsoleDataFields() As String()
        Get
            If Not ManualOverrideDataFields Is Nothing Then
                If ConsoleDataFields.Length = ManualOverrideDataFields.Length Then
                    'Lets create the new updated array
                    Dim tmpData(ConsoleDataFields.Length - 1) As String
                    For Index As Integer = 0 To tmpData.Length - 1
                        If ManualOverrideDataFields(Index) IsNot Nothing Then
                            If ManualOverrideDataFields(Index) <> "" Then
                                tmpData(Index) = ManualOverrideDataFields(Index)
                            Else
                                tmpData(Index) = Console_Data_Fields(Index)
                                'the console Index is currently active
                            End If
                        Else
                            tmpData(Index) = Console_Data_Fields(Index)
                        End If
                    Next
                    Return tmpData
                Else
                    Return Console_Data_Fields
                End If
            Else
                Return Console_Data_Fields
            End If
        End Get
    End Property

#End Region

#Region "Methods"

#Region "Named Memory Mapped File Related Methods"

    ''' <summary>
    ''' Empty or Nothing names are ignored, which leaves shared memory off. The name is stored
    ''' before CreateMMFEvent runs because that method builds the event name from myMemoryMapName.
    ''' </summary>
    Public Sub ConfigureSharedMemory(ByVal sMapName As String)
        If String.IsNullOrEmpty(sMapName) = False Then
            LOG.AddMSG("Enabling shared memory with mapname " & sMapName, False)
            Me.myMemoryMapName = sMapName

            OpenMemoryMappedFile(sMapName)
            CreateMMFEvent()
        End If
    End Sub

    ''' <summary>
    ''' Example: the map name "Feed" gives the event "Global\FeedEvent". The constructor creates the
    ''' event or opens an existing one with that name. If it fails, myMMFEvent keeps its previous
    ''' value and writes go ahead without signalling.
    ''' </summary>
    Private Sub CreateMMFEvent()
        Dim EventName As String = "Global\" & Me.myMemoryMapName & "Event"
        LOG.AddMSG("CreateMMFEvent [" & EventName & "]", False)
        Try
            Me.myMMFEvent = New System.Threading.EventWaitHandle(False, System.Threading.EventResetMode.AutoReset, EventName)
        Catch ex As Exception
            If ex IsNot Nothing Then
                If ex.Message IsNot Nothing Then
                    LOG.AddMSG("CreateMMFEvent: " & ex.Message, True)
                End If
            End If
        End Try
    End Sub

    Private Sub CloseMMFEvent()
        Try
            If Me.myMMFEvent IsNot Nothing Then
                myMMFEvent.Dispose()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Uses the Global\ namespace so the mapping is visible across sessions. CreateOrOpen attaches
    ''' to an existing map of that name instead of failing. The access rule grants read/write to the
    ''' world SID so processes under other accounts can open it. On any failure myMMF is left
    ''' Nothing.
    ''' </summary>
    Private Sub OpenMemoryMappedFile(ByVal sMapName As String)
        Dim MapName As String = "Global\" & sMapName
        Try
            'Add the ACL....
            Dim securitySettings As New System.IO.MemoryMappedFiles.MemoryMappedFileSecurity
            securitySettings.AddAccessRule(New System.Security.AccessControl.AccessRule(Of System.IO.MemoryMappedFiles.MemoryMappedFileRights)( _
                            New System.Security.Principal.SecurityIdentifier(System.Security.Principal.WellKnownSidType.WorldSid, Nothing), _
                            System.IO.MemoryMappedFiles.MemoryMappedFileRights.ReadWrite, _
                            System.Security.AccessControl.AccessControlType.Allow))

            ' Capacity is MemoryMappedFile_MaxSize bytes, and the handle is inheritable by child
            ' processes.
            Me.myMMF = System.IO.MemoryMappedFiles.MemoryMappedFile.CreateOrOpen(MapName, MemoryMappedFile_MaxSize, System.IO.MemoryMappedFiles.MemoryMappedFileAccess.ReadWrite, System.IO.MemoryMappedFiles.MemoryMappedFileOptions.None, securitySettings, System.IO.HandleInheritability.Inheritable)
            LOG.AddMSG("RTD.SharedMemory : Shared memory created. " & MapName, False)

        Catch ex As Exception
            If ex IsNot Nothing Then
                If ex.Message IsNot Nothing Then
                    LOG.AddMSG("RTD.SharedMemory : ERROR Creating Shared Memory : " & ex.Message, True)
                End If
            End If
            Me.myMMF = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Only this process's handle is released. Errors are logged and not rethrown, so teardown in
    ''' CloseTranslator continues.
    ''' </summary>
    Private Sub CloseMemoryMappedFile()
        If Me.myMMF IsNot Nothing Then
            Try
                Me.myMMF.Dispose()
                LOG.AddMSG("RTD.SharedMemory : Writer: Closed", False)
            Catch ex As Exception
                If ex IsNot Nothing Then
                    If ex.Message IsNot Nothing Then
                        LOG.AddMSG("RTD.SharedMemory : ERROR : " & ex.Message, True)
                    End If
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Byte 0 holds a Boolean flag written as True, bytes 1-4 the Int32 payload length, then the
    ''' UTF-8 text. Example: a 100-byte JSON puts 100 at offset 1 and the text in bytes 5-104.
    ''' Nothing is written when the snapshot equals the last one written.
    ''' </summary>
    Private Sub WriteToMemoryMappedFile()
        If PublishJSON IsNot Nothing Then
            If PublishJSON <> PublishJSON_Last Then
                Try

                    ' If the map could not be created, myMMF is Nothing here. The resulting
                    ' exception is caught and logged below, and PublishJSON_Last stays unchanged.
                    Using Writer As System.IO.MemoryMappedFiles.MemoryMappedViewAccessor = myMMF.CreateViewAccessor()
                        'Write the semaphore
                        'Write the length of the text
                        'Save the text after 5 bytes
                        Dim sAsByte() As Byte = System.Text.Encoding.UTF8.GetBytes(PublishJSON)

                        ' The region holds a 5-byte header before the text, so header and payload
                        ' together must fit within the map size. An oversized text is not stored as
                        ' PublishJSON_Last and no event is set, so readers keep the previous
                        ' content and the same text is tried again on the next publish.
                        If sAsByte.Length > Me.MemoryMappedFile_MaxSize - 5 Then
                            'too big for the memory space
                            Exit Sub
                        End If

                        Writer.Write(0, True)
                        ' The stored count is the number of bytes that follow, which exceeds the
                        ' character count when the JSON contains non-ASCII characters.
                        Writer.Write(1, sAsByte.Length)
                        Writer.WriteArray(5, sAsByte, 0, sAsByte.Length)
                        Writer.Flush()
                    End Using
                    ' Recorded only after the write completes, so a failed write is retried with
                    ' the same text on the next publish.
                    PublishJSON_Last = PublishJSON

                    'Signal that the data is available
                    If Me.myMMFEvent IsNot Nothing Then
                        ' Signalled after Flush, so a thread woken by the event finds the complete
                        ' payload already in the view.
                        Me.myMMFEvent.Set()
                    End If

                    'Release unused memory
                    GC.Collect()

                Catch ex As Exception
                    If ex IsNot Nothing Then
                        If ex.Message IsNot Nothing Then
                            LOG.AddMSG("RTD.SharedMemory : ERROR Writing : " & ex.Message, True)
                        End If
                    End If
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Serialisation always comes before the write. If serialisation yields nothing, PublishJSON
    ''' keeps its old text and the write step skips it unless that text was never written.
    ''' </summary>
    Private Sub PublishData()
        PublishDataAsJSON()
        Me.WriteToMemoryMappedFile()
    End Sub

    ''' <summary>
    ''' Each source is read inside its own Try, so an exception from the translator only stops
    ''' publishing for this round. A snapshot is built only when descriptions and values are both
    ''' non-empty and equal in length, and the data-source description is not blank. Otherwise
    ''' PublishJSON keeps its previous value.
    ''' </summary>
    Private Sub PublishDataAsJSON()
        'Backup the current data fields
        Dim Supported_Data_Fields() As String = Nothing
        Dim Current_Data_Fields() As String = Nothing
        Dim sDLLDataSourceDesc As String = String.Empty
        Dim sDLLIDEntry As String = String.Empty

        Try
            Supported_Data_Fields = Me.Supported_Data_Fields
        Catch ex As Exception
            Supported_Data_Fields = Nothing
        End Try
        Try
            Current_Data_Fields = Me.GetConsoleDataFields
        Catch ex As Exception
            Current_Data_Fields = Nothing
        End Try
        Try
            sDLLDataSourceDesc = myclsRTD.DataSourceDescription
        Catch ex As Exception
            sDLLDataSourceDesc = String.Empty
        End Try
        Try
            sDLLIDEntry = myclsRTD.ConsoleDLLID
        Catch ex As Exception
            sDLLIDEntry = String.Empty
        End Try

        If Supported_Data_Fields IsNot Nothing Then
            If Current_Data_Fields IsNot Nothing Then
                If Supported_Data_Fields.Length > 0 Then
                    If Current_Data_Fields.Length > 0 Then
                        If String.IsNullOrEmpty(sDLLDataSourceDesc.Trim) = False Then
                            'Good to go
                            Dim PublishCollection As New clsPublishCollection
                            PublishCollection.DllDesc = sDLLDataSourceDesc
                            PublishCollection.DllID = sDLLIDEntry

                            ' Descriptions and values are paired by index; for example,
                            ' description "Speed" at index 0 with value "42" at index 0 becomes
                            ' one node. If the lengths differ, nothing is published.
                            If Supported_Data_Fields.Length = Current_Data_Fields.Length Then
                                Dim iPubCollection As New List(Of clsPublishNode)
                                For i As Integer = 0 To Supported_Data_Fields.Length - 1
                                    Try
                                        Dim tmpNode As New clsPublishNode
                                        tmpNode.VBLDesc = Supported_Data_Fields(i)
                                        tmpNode.VBLValue = Current_Data_Fields(i)
                                        iPubCollection.Add(tmpNode)
                                    Catch ex As Exception
                                        ' A failure on any node discards the whole list. Later
                                        ' iterations then fail too, and nothing is published this
                                        ' round.
                                        iPubCollection = Nothing
                                    End Try
                                Next

                                If iPubCollection IsNot Nothing Then
                                    If iPubCollection.Count > 0 Then
                                        SyncLock PublishCollection.Nodes
                                            PublishCollection.Nodes = iPubCollection
                                        End SyncLock
                                        iPubCollection = Nothing

                                        Dim JSON As String = String.Empty
                                        Try
                                            ' A False return or an exception both leave JSON
                                            ' empty, so PublishJSON is not replaced by a blank
                                            ' value.
                                            If glob_JSON_SerializeObject(PublishCollection, JSON) = False Then
                                                JSON = String.Empty
                                            End If
                                        Catch ex As Exception
                                            JSON = String.Empty
                                        End Try

                                        If String.IsNullOrEmpty(JSON) = False Then
                                            Me.PublishJSON = JSON
                                        End If
                                    End If
                                End If


                            End If
                        End If
                    End If
                End If
            End If
        End If


    End Sub

#End Region

#Region "RTD Related Methods"
    ''' <summary>
    ''' Forwarded from the translator by myclsRTD_ChangeDrawSpeed so the parent can change its
    ''' drawing rate.
    ''' </summary>
    Public Event ChangeDrawSpeed(ByVal HighSpeed As Boolean)
#End Region

#Region "Sub Control"

    ''' <summary>
    ''' The bulb takes pic_Port's size and location so it sits on top of that picture, and it stays
    ''' gray until SetLED is called. Adding it is wrapped so that a failure leaves the control
    ''' usable without a visible LED.
    ''' </summary>
    Private Sub ucExternalData_Load(sender As Object, e As EventArgs) Handles Me.Load

        LED_Status = New Bulb.LedBulb
        With LED_Status
            .Size = Me.pic_Port.Size
            .Color = Color.Gray
            .On = True
            .Location = Me.pic_Port.Location
        End With

        Try
            Me.myBG_ExtData.Controls.Add(LED_Status)
        Catch ex As Exception
        End Try

    End Sub

    Private iMaxWidth As Integer = 227
    Private iMinWidth As Integer = 98

#End Region

    Public Sub New()
        ' InitializeComponent() is required by designer
        InitializeComponent()
    End Sub

#Region "Translator Control Functions"

    ''' <summary>
    ''' Loads the translator DLL, sizes the override array to its fields, then configures the
    ''' connection. A blank path does nothing. A missing file, or an empty Data_Fields array,
    ''' returns before any connection is made. A failed load logs and sets the LED to not-set before
    ''' returning. The connection is configured last because its branches read the translator's baud
    ''' rate and description.
    ''' </summary>
    Public Sub InitializeTranslator(ByVal sConnection As String, ByVal sDLLPath As String, ByVal bDTR As Boolean, ByVal bRTS As Boolean)

        LOG.AddMSG("Loading RTD DLL Library: " & sDLLPath, False)
        If sDLLPath.Trim <> "" Then
            If IO.File.Exists(sDLLPath) Then
                If myclsRTD.LoadDLL(sDLLPath) Then
                    If myclsRTD.Data_Fields IsNot Nothing Then
                        If myclsRTD.Data_Fields.Length > 0 Then
                            Console_Data_Fields = myclsRTD.Data_Fields

                            ' Every override starts as "", meaning no override. The array matches
                            ' the console array's length so that GetConsoleDataFields applies the
                            ' merge.
                            ReDim Override_Data_Fields(ConsoleDataFields.Length - 1)
                            For Index As Integer = 0 To Override_Data_Fields.Length - 1
                                Override_Data_Fields(Index) = ""
                            Next
                        Else
                            Exit Sub
                        End If
                    End If
                Else
                    LOG.AddMSG("Failed to load RTD DLL Library", True)

                    If Me.LED_Status.InvokeRequired Then
                        Dim DG As New SetLED_Delegate(AddressOf Me.SetLED)
                        Try
                            Me.BeginInvoke(DG, New Object() {LEDState._NotSet})
                        Catch ex As Exception
                        End Try
                    Else
                        Me.SetLED(LEDState._NotSet)
                    End If
                    Exit Sub
                End If
            Else
                LOG.AddMSG("RTD DLL file could not be found at saved path", True)
                Exit Sub
            End If


            Dim iDataFieldCount As Integer = -255

            iDataFieldCount = myclsRTD.AvailableDataFieldsDescription.Length - 1

            If iDataFieldCount > 0 Then
                ReDim Console_Data_Fields(iDataFieldCount)
            End If

            Console_Data_Fields = myclsRTD.Data_Fields
            Me.Refresh()
            ConfigureConnection(sConnection, bDTR, bRTS)
        End If
    End Sub

    Private Sub ConfigureConnection(ByVal sConnection As String, ByVal bDTR As Boolean, ByVal bRTS As Boolean)
        If sConnection.Trim = "" Then
            LOG.AddMSG("RTD Connection String is NULL", False)
        Else
            LOG.AddMSG("RTD Connection String is " & sConnection & " DTR Enabled: " & bDTR.ToString & " RTS Enabled: " & bRTS.ToString, False)
            ' Because this test runs first, the WS: and WSS: exclusions keep a WebSocket URL that
            ' happens to contain "com" out of the serial branch.
            If sConnection.Trim.ToUpper.Contains("COM") And sConnection.Trim.ToUpper.Contains("WS:") = False And sConnection.Trim.ToUpper.Contains("WSS:") = False And sConnection.ToUpper.Contains("TCP[") = False And sConnection.ToUpper.Contains("UDP[") = False Then
                LOG.AddMSG("RTD Connection: SERIAL", False)
                _ConMeth.Method = ConnectionMethod.ConMethods.Serial
                _ConMeth.ComPortName = sConnection.Trim.ToUpper

                'Serial connection
                'Step 1: Config COM port
                If myclsRTD IsNot Nothing Then
                    ' The port is set to 8 data bits, no parity, one stop bit and no handshake, at
                    ' the translator's baud rate. A ReceivedBytesThreshold of 1 raises
                    ' DataReceived as soon as one byte is available.
                    With SerialPort
                        .BaudRate = myclsRTD.SerialBaudRate
                        .DataBits = 8
                        .Handshake = IO.Ports.Handshake.None
                        .Parity = IO.Ports.Parity.None
                        .ReceivedBytesThreshold = 1
                        .StopBits = IO.Ports.StopBits.One
                        .PortName = sConnection.Trim.ToUpper 'COMX
                        .DtrEnable = bDTR
                        .RtsEnable = bRTS
                    End With

                    'step 2: open the com port
                    gPortOpen = True
                    ' The port is not opened here. tmrPortCheck_Tick opens it on its first tick, 5
                    ' seconds after this method enables the timer.
                    Me.lblProtocolDesc.Text = myclsRTD.DataSourceDescription

                    If Not Me.LED_Status Is Nothing Then
                        If Me.LED_Status.InvokeRequired Then
                            Dim DG As New SetLED_Delegate(AddressOf Me.SetLED)
                            Try
                                Me.BeginInvoke(DG, New Object() {LEDState._Waiting})
                            Catch ex As Exception
                            End Try

                        Else
                            SetLED(LEDState._Waiting)
                        End If
                    End If

                End If
            ElseIf sConnection.ToUpper.Contains("TCP[") Then
                'TCP Connection
                'Lets get the IP address and Network Port
                'Example: TCP[192.168.1.77:6000]
                LOG.AddMSG("RTD Connection: TCP", False)

                ' CompareMethod.Text removes the prefix in any letter case. Once "]" is also
                ' removed, the remainder must be exactly ip:port.
                sConnection = Strings.Replace(sConnection, "TCP[", "", 1, -1, CompareMethod.Text)
                sConnection = sConnection.Replace("]", "")
                sConnection = sConnection.Trim

                Dim tIPP() As String = sConnection.Split(":"c)
                ' A string with more or fewer than one colon, or a non-numeric port, leaves the
                ' connection unconfigured and logs nothing.
                If tIPP.Length = 2 Then
                    'IP is on 0
                    '192.168.1.77
                    Dim sIP As String = tIPP(0)
                    _ConMeth.IPAddress = sIP
                    TCPClient.Server_IPAddress = sIP

                    '6000
                    Dim iPort As Integer = -1
                    If IsNumeric(tIPP(1)) Then
                        iPort = CInt(tIPP(1))
                        _ConMeth.Port = iPort
                        TCPClient.Server_Port = iPort

                        _ConMeth.Method = ConnectionMethod.ConMethods.TCP
                        gPortOpen = True
                        Me.lblProtocolDesc.Text = myclsRTD.DataSourceDescription

                        TCPClient.OnConnectMessage = _ConMeth.OnConnectMessage
                        ' The LED is set to waiting right after this call. The TCP client's
                        ' Connected, ReConnect and ConnectError events recolour it later.
                        TCPClient.ConnectToServer(2000)

                        If Not Me.LED_Status Is Nothing Then
                            If Me.LED_Status.InvokeRequired Then
                                Dim DG As New SetLED_Delegate(AddressOf Me.SetLED)
                                Try
                                    Me.BeginInvoke(DG, New Object() {LEDState._Waiting})
                                Catch ex As Exception
                                End Try

                            Else
                                SetLED(LEDState._Waiting)
                            End If
                        End If
                    End If

                End If
            ElseIf sConnection.ToUpper.Contains("UDP[") Then

                LOG.AddMSG("RTD Connection: UDP", False)

                sConnection = Strings.Replace(sConnection, "UDP[", "", 1, -1, CompareMethod.Text)
                sConnection = sConnection.Replace("]", "")
                sConnection = sConnection.Trim
                '6000
                If IsNumeric(sConnection) Then
                    Dim iPort As Integer = -1
                    _ConMeth.Method = ConnectionMethod.ConMethods.UDP
                    Try
                        iPort = CInt(sConnection)
                        _ConMeth.Port = iPort
                        Me.UDPListener.UDPListeningPort = iPort
                        LOG.AddMSG("UDP Port = " & Me.UDPListener.UDPListeningPort, True)
                    Catch ex As Exception
                        _ConMeth.Port = 0
                    End Try


                    If _ConMeth.Port = 0 Then
                        LOG.AddMSG("Error converting (" & sConnection & ") to INT", True)
                        Exit Sub
                    End If

                    gPortOpen = True
                    Me.lblProtocolDesc.Text = myclsRTD.DataSourceDescription
                    LOG.AddMSG("Start UDP Listener...", False)
                    ' Listening starts only after the port has been stored in
                    ' UDPListener.UDPListeningPort.
                    UDPListener.StartListener()


                    If Not Me.LED_Status Is Nothing Then
                        If Me.LED_Status.InvokeRequired Then
                            Dim DG As New SetLED_Delegate(AddressOf Me.SetLED)
                            Try
                                Me.BeginInvoke(DG, New Object() {LEDState._Waiting})
                            Catch ex As Exception
                            End Try

                        Else
                            SetLED(LEDState._Waiting)
                        End If
                    End If

                Else
                    LOG.AddMSG("Port needs to be an integer", True)
                    Exit Sub
                End If

            ElseIf sConnection.ToUpper.Contains("WS://") Or sConnection.ToUpper.Contains("WSS://") Then
                LOG.AddMSG("RTD Connection: WebSocket", False)

                _ConMeth.Method = ConnectionMethod.ConMethods.WebSocket
                ' The port is recorded as 8080 regardless of the URL. Only the URL is handed to
                ' the WebSocket client.
                _ConMeth.Port = 8080
                gPortOpen = True
                Me.lblProtocolDesc.Text = myclsRTD.DataSourceDescription

                If Not Me.LED_Status Is Nothing Then
                    If Me.LED_Status.InvokeRequired Then
                        Dim DG As New SetLED_Delegate(AddressOf Me.SetLED)
                        Try
                            Me.BeginInvoke(DG, New Object() {LEDState._Waiting})
                        Catch ex As Exception
                        End Try

                    Else
                        SetLED(LEDState._Waiting)
                    End If
                End If

                LOG.AddMSG("Connecting to WebSocket Address [" & sConnection & "]", False)
                Me.WebSocket.onConnectMessage = _ConMeth.OnConnectMessage
                Me.WebSocket.URL = sConnection.Trim
                Me.WebSocket.ConnectClient()
            End If

            ' For TCP and UDP, sConnection is by now the stripped address or port. The first check
            ' comes 5 seconds after configuration, and tmrPortCheck_Tick then stretches the
            ' interval to 60 seconds.
            If String.IsNullOrEmpty(sConnection.Trim) = False Then
                tmrPortCheck.Interval = 5000
                tmrPortCheck.Enabled = True
            End If

        End If
    End Sub

    'This occurs when the translator is changed by the user
    Public Sub CloseTranslator()
        ' gPortOpen is cleared first so that bytes still arriving on any transport are dropped by
        ' the receive handlers, and the timer is stopped so it cannot reopen the serial port
        ' during teardown. Each transport is closed inside its own Try so that one failure does
        ' not skip the rest.
        gPortOpen = False
        Me.tmrPortCheck.Enabled = False

        'close serial port
        If SerialPort.IsOpen = True Then
            Try
                SerialPort.DiscardInBuffer()
                SerialPort.Close()
            Catch ex As Exception
                If ex IsNot Nothing Then
                    If ex.Message IsNot Nothing Then
                    End If
                End If
            End Try
        End If

        'Disect the TCP Connection
        Try
            TCPClient.DisconnectFromServer()
        Catch ex As Exception
            If ex IsNot Nothing Then
                If ex.Message IsNot Nothing Then
                End If
            End If
        End Try

        'Now the UDP Connection
        Try
            UDPListener.StopListener()
        Catch ex As Exception
        End Try

        'And the WebSocket Connection
        Try
            WebSocket.CloseClient()
        Catch ex As Exception
        End Try

        If Not Me.LED_Status Is Nothing Then
            If Me.LED_Status.InvokeRequired Then
                Dim DG As New SetLED_Delegate(AddressOf Me.SetLED)
                Try
                    Me.BeginInvoke(DG, New Object() {LEDState._NotSet})
                Catch ex As Exception
                End Try

            Else
                SetLED(LEDState._NotSet)
            End If
        End If

        Me.lblProtocolDesc.Text = ""
        ' myMemoryMapName is not cleared here, so ConfigureSharedMemory has to be called again to
        ' recreate the map and its event.
        Me.CloseMemoryMappedFile()
        Me.CloseMMFEvent()
    End Sub

    ''' <summary>
    ''' Runs on the serial port's event thread. The buffer has BytesToRead + 1 slots because VB
    ''' array bounds are inclusive, but only the bRead bytes actually read are passed on, one
    ''' PassByte call each. A read exception drops the batch silently.
    ''' </summary>
    Private Sub SerialPort_DataReceived(sender As Object, e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SerialPort.DataReceived

        If gPortOpen = True Then

            Dim bMessage(SerialPort.BytesToRead) As Byte 'Create byte array of bytes sent to the port
            Dim bRead As Integer = 0
            Dim bReadError As Boolean = False
            Try
                bRead = SerialPort.Read(bMessage, 0, bMessage.Length)   'copy said bytes
            Catch ex As Exception
                bReadError = True
            End Try

            If bReadError = False Then
                'Pass the bytes!
                Dim i As Integer = 0
                For i = 0 To bRead - 1
                    Me.myclsRTD.PassByte(bMessage(i))
                Next

                bMessage = Nothing
                i = Nothing
                bRead = Nothing
            End If

        End If

    End Sub

    Public Event Error_COM(ByVal msg As String)

    ''' <summary>
    ''' Forwards the name of the serial error kind, such as Frame or RXOver, to the parent.
    ''' </summary>
    Private Sub SerialPort_ErrorReceived(sender As Object, e As System.IO.Ports.SerialErrorReceivedEventArgs) Handles SerialPort.ErrorReceived
        RaiseEvent Error_COM(e.EventType.ToString)
    End Sub

    ''' <summary>
    ''' Runs on the TCP client's thread. When the translator asks for framing, the payload is
    ''' wrapped in STX (2) and ETX (3) before byte-by-byte delivery. A PassByte exception skips only
    ''' that byte.
    ''' </summary>
    Private Sub TCPClient_DataReceived(bMessage() As Byte) Handles TCPClient.DataReceived

        If gPortOpen = True Then
            If bMessage IsNot Nothing Then
                If bMessage.Length > 0 Then
                    If myclsRTD IsNot Nothing Then
                        'Pass the byte to the RTD DLL
                        If myclsRTD.WrapPayloadInSTXETX Then
                            'Add STX as first byte and ETX as last
                            ReDim Preserve bMessage(bMessage.Length + 1)
                            ' Upper bound Length + 1 adds two slots, and the loop shifts every
                            ' byte one place right, starting from the end. Example: {a,b,c}
                            ' becomes {a,b,c,0,0}, then {a,a,b,c,0} after the shift, then
                            ' {2,a,b,c,3}.
                            For i As Integer = bMessage.Length - 2 To 0 Step -1
                                bMessage(i + 1) = bMessage(i)
                            Next
                            bMessage(0) = 2
                            bMessage(bMessage.Length - 1) = 3
                        End If

                        For Each b As Byte In bMessage
                            Try
                                myclsRTD.PassByte(b)
                            Catch ex As Exception
                            End Try
                        Next
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Bound to the client's Connected and ReConnect events, both of which set the LED to waiting.
    ''' Green comes only once the translator reports Data_Ready.
    ''' </summary>
    Private Sub TCPClient_onDisconnect() Handles TCPClient.Connected, TCPClient.ReConnect
        If Me.LED_Status.InvokeRequired Then
            Dim DG As New SetLED_Delegate(AddressOf Me.SetLED)
            Try
                Me.BeginInvoke(DG, New Object() {LEDState._Waiting})
            Catch ex As Exception
            End Try

        Else
            SetLED(LEDState._Waiting)
        End If
    End Sub

    ''' <summary>
    ''' A connection error turns the LED red. The description is logged only when it contains
    ''' non-blank text.
    ''' </summary>
    Private Sub TCPClient_onError(ByVal Description As String) Handles TCPClient.ConnectError
        If Me.LED_Status.InvokeRequired Then
            Dim DG As New SetLED_Delegate(AddressOf Me.SetLED)
            Try
                Me.BeginInvoke(DG, New Object() {LEDState._Error})
            Catch ex As Exception
            End Try

        Else
            SetLED(LEDState._Error)
        End If
        If Description IsNot Nothing Then
            If Description.Trim <> "" Then
                LOG.AddMSG("ucExternalData->TCPClient-> " & Description, True)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Uses the same STX/ETX wrapping and per-byte delivery as the TCP handler. In addition, every
    ''' non-empty datagram turns the LED green, whether or not the translator completes a record.
    ''' </summary>
    Private Sub UDPListener_DataReceived(bMessage() As Byte) Handles UDPListener.DataReceived

        If gPortOpen = True Then
            If bMessage IsNot Nothing Then
                If bMessage.Length > 0 Then
                    If myclsRTD IsNot Nothing Then
                        'Pass the byte to the RTD DLL
                        If myclsRTD.WrapPayloadInSTXETX Then
                            'Add STX as first byte and ETX as last
                            ReDim Preserve bMessage(bMessage.Length + 1)
                            For i As Integer = bMessage.Length - 2 To 0 Step -1
                                bMessage(i + 1) = bMessage(i)
                            Next
                            bMessage(0) = 2
                            bMessage(bMessage.Length - 1) = 3
                        End If

                        For Each b As Byte In bMessage
                            Try
                                myclsRTD.PassByte(b)
                            Catch ex As Exception
                            End Try
                        Next

                        If Not Me.LED_Status Is Nothing Then
                            If Me.LED_Status.InvokeRequired Then
                                Dim DG As New SetLED_Delegate(AddressOf Me.SetLED)
                                Try
                                    Me.BeginInvoke(DG, New Object() {LEDState._Success})
                                Catch ex As Exception
                                End Try

                            Else
                                SetLED(LEDState._Success)
                            End If
                        End If

                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Messages are logged only in debug mode, at error level when IsError is set. An error also
    ''' turns the LED red regardless of the debug setting.
    ''' </summary>
    Private Sub WebSocket_StatusMessage(ByVal sMessage As String, ByVal IsError As Boolean) Handles WebSocket.StatusMessage
        If IsError = True Then
            If sMessage IsNot Nothing And glob_ProgramSettings.Debug = True Then
                LOG.AddMSG("ucExternalData->WebSocketClient-> " & sMessage, True)
            End If
            If Me.LED_Status.InvokeRequired Then
                Dim DG As New SetLED_Delegate(AddressOf Me.SetLED)
                Try
                    Me.BeginInvoke(DG, New Object() {LEDState._Error})
                Catch ex As Exception
                End Try

            Else
                SetLED(LEDState._Error)
            End If
        Else
            If sMessage IsNot Nothing And glob_ProgramSettings.Debug = True Then
                LOG.AddMSG("ucExternalData->WebSocketClient-> " & sMessage, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Like the UDP handler, except that zero bytes are not passed to the translator, including
    ''' zeros inside the payload. The added STX and ETX are non-zero, so they always pass.
    ''' </summary>
    Private Sub WebSocket_DataReceived(ByVal bMessage() As Byte) Handles WebSocket.DataReceived


        If gPortOpen = True Then
            If bMessage IsNot Nothing Then
                If bMessage.Length > 0 Then
                    'Pass the byte to the RTD DLL
                    If myclsRTD.WrapPayloadInSTXETX Then
                        'Add STX as first byte and ETX as last
                        ReDim Preserve bMessage(bMessage.Length + 1)
                        For i As Integer = bMessage.Length - 2 To 0 Step -1
                            bMessage(i + 1) = bMessage(i)
                        Next
                        bMessage(0) = 2
                        bMessage(bMessage.Length - 1) = 3
                    End If

                    For Each b As Byte In bMessage
                        If b <> 0 Then
                            Try
                                myclsRTD.PassByte(b)
                            Catch ex As Exception
                            End Try
                        End If
                    Next

                    If Not Me.LED_Status Is Nothing Then
                        If Me.LED_Status.InvokeRequired Then
                            Dim DG As New SetLED_Delegate(AddressOf Me.SetLED)
                            Try
                                Me.BeginInvoke(DG, New Object() {LEDState._Success})
                            Catch ex As Exception
                            End Try

                        Else
                            SetLED(LEDState._Success)
                        End If
                    End If

                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' The first tick fires 5 seconds after ConfigureConnection, later ticks every 60 seconds. Each
    ''' tick first resets the LED to waiting for any selected transport, so green returns only when
    ''' new data arrives. For serial, a closed port is opened here. A failed open turns the LED red,
    ''' logs the error, and is retried on the next tick.
    ''' </summary>
    Private Sub tmrPortCheck_Tick(sender As Object, e As EventArgs) Handles tmrPortCheck.Tick

        If gPortOpen = True Then
            'used to check the com port

            If Me._ConMeth.Method <> ConnectionMethod.ConMethods.NotSelected Then
                SetLED(LEDState._Waiting)
            End If

            If Me._ConMeth.Method = ConnectionMethod.ConMethods.Serial Then
                If SerialPort.IsOpen = False Then
                    Dim bHasError As Boolean = False
                    Dim sErrorMessage As String = String.Empty
                    Try

                        SerialPort.Open()
                        If Me.LED_Status.InvokeRequired Then
                            Dim DG As New SetLED_Delegate(AddressOf Me.SetLED)
                            Try
                                Me.BeginInvoke(DG, New Object() {LEDState._Waiting})
                            Catch ex As Exception
                            End Try

                        Else
                            SetLED(LEDState._Waiting)
                        End If
                    Catch ex As Exception
                        bHasError = True
                        If ex.Message IsNot Nothing Then
                            sErrorMessage = ex.Message
                        End If
                    End Try

                    If bHasError = True Then
                        If Me.LED_Status.InvokeRequired Then
                            Dim DG As New SetLED_Delegate(AddressOf Me.SetLED)
                            Try
                                Me.BeginInvoke(DG, New Object() {LEDState._Error})
                            Catch ex As Exception
                            End Try

                        Else
                            SetLED(LEDState._Error)
                        End If

                        If String.IsNullOrEmpty(sErrorMessage) = False Then
                            LOG.AddMSG("ucExternalData->Could not open COM Port: " & sErrorMessage, True)
                        End If
                    End If
                End If
            ElseIf Me._ConMeth.Method = ConnectionMethod.ConMethods.TCP Then
                'Nothing to do here. The events handle the rest
            ElseIf Me._ConMeth.Method = ConnectionMethod.ConMethods.UDP Then
                'Nothing to do here. The events handle the rest
            ElseIf Me._ConMeth.Method = ConnectionMethod.ConMethods.WebSocket Then
                'Nothing to do here. The events handle the rest
            End If
            ' Set on every tick while a connection is active, so only the first interval is 5
            ' seconds.
            tmrPortCheck.Interval = 60000

        End If

    End Sub

    ''' <summary>
    ''' Stores the translator's drawing-speed request and passes it on unchanged.
    ''' </summary>
    Public Sub myclsRTD_ChangeDrawSpeed(ByVal HighSpeed As Boolean) Handles myclsRTD.ChangeDrawSpeed
        HighSpeedDrawing = HighSpeed

        'Then we need to let the parent know that the change is required if its a low speed device
        RaiseEvent ChangeDrawSpeed(HighSpeed)

    End Sub

    ''' <summary>
    ''' Raised by the translator on whichever thread fed it bytes. The LED is set green, then
    ''' non-empty fields are queued to Data_Ready_Handler on the UI thread. BeginInvoke returns at
    ''' once, so storing and publishing happen later. A BeginInvoke exception, such as one thrown
    ''' before the control's handle exists, drops this update.
    ''' </summary>
    Public Sub myclsRTD_Data_Ready(ByVal Data_Fields() As String) Handles myclsRTD.Data_Ready
        'Lets update the icon to show that we are running ok

        If Me.LED_Status.InvokeRequired Then
            Dim DG As New SetLED_Delegate(AddressOf Me.SetLED)
            Try
                Me.BeginInvoke(DG, New Object() {LEDState._Success})
            Catch ex As Exception
            End Try

        Else
            If Me.LED_Status.InvokeRequired Then
                Dim DG As New SetLED_Delegate(AddressOf Me.SetLED)
                Try
                    Me.BeginInvoke(DG, New Object() {LEDState._Success})
                Catch ex As Exception
                End Try

            Else
                SetLED(LEDState._Success)
            End If
        End If

        If Data_Fields IsNot Nothing Then
            If Data_Fields.Length > 0 Then
                Dim ThreadDelegate As New Data_Ready_Delegate(AddressOf Data_Ready_Handler)
                Try
                    Me.BeginInvoke(ThreadDelegate, New Object() {Data_Fields})
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Delegate used with BeginInvoke so that Data_Ready_Handler runs on the control's UI thread.
    ''' </summary>
    Delegate Sub Data_Ready_Delegate(ByVal Fields() As String)

    ''' <summary>
    ''' Runs on the UI thread. Stores the fields, notifies listeners, then publishes when a map name
    ''' is configured, so the JSON reflects the fields just stored, merged with overrides by
    ''' GetConsoleDataFields.
    ''' </summary>
    Private Sub Data_Ready_Handler(ByVal Fields() As String)
        If Not Fields Is Nothing Then
            If Fields.Length > 0 Then
                ConsoleDataFields = Fields
                RaiseEvent External_Data_Ready()

                'Collect all of the info and pack it off to the named MMF for CEF RTD to consume
                If String.IsNullOrEmpty(Me.myMemoryMapName) = False Then
                    PublishData()
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Marshals translator event descriptions to the UI thread before External_DataEvent is raised.
    ''' If BeginInvoke throws, the event is dropped.
    ''' </summary>
    Public Sub myclsRTD_DataEvent(ByVal EventDesc As String) Handles myclsRTD.DataEvent
        'Lets call the thread with a copy of the data
        Dim ThreadDelegate As New Data_Event_Delegate(AddressOf Data_Event_Handler)
        Try
            Me.BeginInvoke(ThreadDelegate, New Object() {EventDesc})
        Catch ex As Exception

        End Try
    End Sub

    Delegate Sub Data_Event_Delegate(ByVal EventDesc As String)

    ''' <summary>
    ''' Takes Object and converts it with CStr; the delegate always supplies a String.
    ''' </summary>
    Private Sub Data_Event_Handler(ByVal EventDesc As Object)
        RaiseEvent External_DataEvent(CStr(EventDesc))
    End Sub

    ''' <summary>
    ''' Lets SetLED be queued with BeginInvoke from threads other than the UI thread.
    ''' </summary>
    Delegate Sub SetLED_Delegate(ByVal lState As LEDState)

    ''' <summary>
    ''' The values are not in display order: _Error is 2 and _Waiting is 3. SetLED maps not-set to
    ''' dark gray, error to red, success to light green and waiting to yellow.
    ''' </summary>
    Public Enum LEDState
        _NotSet = 0
        _Success = 1
        _Waiting = 3
        _Error = 2
    End Enum

    ''' <summary>
    ''' Must run on the UI thread because it changes the bulb. Callers check
    ''' LED_Status.InvokeRequired and use BeginInvoke otherwise. Unknown values fall back to dark
    ''' gray, and Refresh repaints the bulb at once.
    ''' </summary>
    Private Sub SetLED(ByVal lState As LEDState)

        Select Case lState
            Case LEDState._NotSet
                Me.LED_Status.Color = Color.DarkGray
            Case LEDState._Error
                Me.LED_Status.Color = Color.Red
            Case LEDState._Success
                Me.LED_Status.Color = Color.LightGreen
            Case LEDState._Waiting
                Me.LED_Status.Color = Color.Yellow
            Case Else
                Me.LED_Status.Color = Color.DarkGray
        End Select

        Me.LED_Status.Refresh()

    End Sub

#End Region

    Private Sub myBG_ExtData_MouseUp(sender As Object, e As MouseEventArgs) Handles myBG_ExtData.MouseUp, pic_Port.MouseUp

    End Sub

    ''' <summary>
    ''' Opens the override dialog only when both the descriptions and the live values exist. After
    ''' the dialog closes, listeners are notified and the snapshot is republished, so overrides take
    ''' effect without waiting for new data.
    ''' </summary>
    Private Sub pbx_ManualOveride_Click(sender As Object, e As EventArgs) Handles pbx_ManualOveride.Click
        If Not (Me.Supported_Data_Fields Is Nothing Or Me.Console_Data_Fields Is Nothing) Then
            Dim f As New diaExternalDataOverride
            f.Data_Field_Desc = Me.Supported_Data_Fields
            f.Data_Fields = Me.Console_Data_Fields
            f.Manual_Data_Fields = Me.ManualOverrideDataFields

            f.ShowDialog(Me)

            RaiseEvent External_Data_Ready()
            If String.IsNullOrEmpty(Me.myMemoryMapName) = False Then
                PublishData()
            End If
        End If

    End Sub

#End Region

#Region "Class Helper"

    ''' <summary>
    ''' One description/value pair of the published snapshot.
    ''' </summary>
    Private Class clsPublishNode
        Private _Desc As String = String.Empty
        Private _Value As String = String.Empty

        Public Sub New()

        End Sub

        Public Property VBLDesc() As String
            Get
                Return _Desc
            End Get
            Set(value As String)
                _Desc = value
            End Set
        End Property

        Public Property VBLValue() As String
            Get
                Return _Value
            End Get
            Set(value As String)
                _Value = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Root object serialised by PublishDataAsJSON: the translator's description and ID, plus one
    ''' node per field in field-index order.
    ''' </summary>
    Private Class clsPublishCollection
        Public Nodes As New List(Of clsPublishNode)
        Private _DLLDesc As String = String.Empty
        Private _DLLID As String = String.Empty

        Public Sub New()

        End Sub

        Public Property DllDesc() As String
            Set(value As String)
                _DLLDesc = value
            End Set
            Get
                Return _DLLDesc
            End Get
        End Property

        Public Property DllID() As String
            Set(value As String)
                _DLLID = value
            End Set
            Get
                Return _DLLID
            End Get
        End Property

    End Class

#End Region

End Class
