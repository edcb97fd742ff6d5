Imports System.ComponentModel
Imports System.IO.Ports
Imports System.Runtime.InteropServices
Imports System.Threading

''' <summary>
''' Bytes from the selected transport (serial port, raw TCP, UDP or WebSocket) reach the translator
''' object myclsRTD one byte at a time through PassByte, always on the UI thread. The translator
''' raises Data_Ready with decoded fields, which are stored, optionally published as JSON to a named
''' shared-memory block, and announced to the host through External_Data_Ready. The call order is
''' InitializeTranslator, which loads the DLL and then configures the connection, followed by
''' CloseTranslator for teardown. ConfigureSharedMemory can be called at any time to turn on
''' publishing.
''' </summary>
Public Class ucExternalData

    ''' <summary>
    ''' Gate for every receive path. It is set only once a transport has been configured and cleared
    ''' first in CloseTranslator, so data arriving during teardown is dropped instead of being
    ''' passed to the translator.
    ''' </summary>
    Private gPortOpen As Boolean
    '
    ' TCP/UDP/WEBSOCKET Clients ----------------------------------------------
    ' TCP Connection using PersistantTCPClient
    Private WithEvents TCPClient As New clsPersistantTCPClient
    ' UDP Connection using UDPListener
    Private WithEvents UDPListener As New clsUDPListener
    ' Secure and Robust WebSocket Client
    Private WithEvents myRobustWS As RobustWebSocketClient
    ' Data translator class
    Private WithEvents myclsRTD As New IxmeVik.clsDynRTD
    'Driver LED/Status

    Private LED_Status As Bulb.LedBulb

    ''' <summary>
    ''' Raised on the UI thread, and also from the manual override click. Burst updates are
    ''' coalesced through _DrawPending so at most one notification is queued at a time.
    ''' </summary>
    Public Event External_Data_Ready()
    ''' <summary>
    ''' Relays each translator DataEvent description to the host, posted to the UI thread by
    ''' SafeBeginInvoke.
    ''' </summary>
    Public Event External_DataEvent(EventDesc As String)
    ''' <summary>
    ''' Gets or sets whether the RTD object is supplying data fast or slow
    ''' </summary>
    ''' <remarks></remarks>
    Public HighSpeedDrawing As Boolean = True
    ''' <summary>
    ''' Text label associated with this DLL Display
    ''' </summary>
    Private _myTitleText As String = String.Empty
    ''' <summary>
    ''' How is this RTD object connected
    ''' </summary>
    Public _ConMeth As New ConnectionMethod
    ''' <summary>
    ''' Holds the parsed connection settings. ConfigureConnection fills it from the connection
    ''' string, and the port-check timer and the WebSocket Connected handler read it back.
    ''' </summary>
    Public Class ConnectionMethod
        ''' <summary>
        ''' Numbering starts at NotSelected = 0 and follows declaration order, so Serial is 1 and
        ''' WebSocket is 4. The timer's Select Case tests these values and skips only NotSelected.
        ''' </summary>
        Enum ConMethods
            NotSelected = 0
            [Serial]
            TCP 'Raw
            UDP 'Raw
            [WebSocket]
        End Enum
        ''' <summary>
        ''' Alias for NotSelected, so comparing Method against disabled tests whether any transport
        ''' was chosen.
        ''' </summary>
        Public Const disabled As ConMethods = ConMethods.NotSelected
        Private _ConMethod As ConMethods = ConMethods.NotSelected
        Private _ComPortName As String = ""
        Private _IP As String = ""
        ''' <summary>
        ''' Assigning Nothing to an Integer yields 0. The UDP branch of ConfigureConnection treats a
        ''' port of 0 as a failed conversion.
        ''' </summary>
        Private _Port As Integer = Nothing
        Private _OnConectMSG As String = ""
        ''' <summary>
        ''' Connection Method To Establish Connection
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property Method As ConMethods
            Set(ByVal value As ConMethods)
                _ConMethod = value
            End Set
            Get
                Return _ConMethod
            End Get
        End Property
        ''' <summary>
        ''' ComPort name if Method = ConMethods.[Serial]
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property ComPortName As String
            Set(ByVal value As String)
                _ComPortName = value
            End Set
            Get
                Return _ComPortName
            End Get
        End Property
        ''' <summary>
        ''' IP Address if Method = ConMethods.TCP or ConMethods.UDP
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property IPAddress() As String
            Set(ByVal value As String)
                _IP = value
            End Set
            Get
                Return _IP
            End Get
        End Property
        ''' <summary>
        ''' Port Number if Method = ConMethods.TCP or ConMethods.UDP
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property Port() As Integer
            Set(value As Integer)
                _Port = value
            End Set
            Get
                Return _Port
            End Get
        End Property
        ''' <summary>
        ''' (Optional) String to send on connecting to server eg for WebSocket Communication
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property OnConnectMessage() As String
            Set(value As String)
                _OnConectMSG = value
            End Set
            Get
                Return _OnConectMSG
            End Get
        End Property
    End Class
    ''' <summary>
    ''' One field of the published payload, pairing a field description with its current display
    ''' value taken from GetConsoleDataFields.
    ''' </summary>
    Private Class clsPublishNode
        Private _Desc As String = String.Empty
        Public Property VBLDesc() As String
            Set(value As String)
                _Desc = value
            End Set
            Get
                Return _Desc
            End Get
        End Property
        Private _Value As String = String.Empty
        Public Property VBLValue() As String
            Set(value As String)
                _Value = value
            End Set
            Get
                Return _Value
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Root object handed to glob_JSON_SerializeObject in PublishDataAsJSON. Its public members
    ''' (DllDesc, DllID, Nodes) form the object graph written to shared memory.
    ''' </summary>
    Private Class clsPublishCollection
        ''' <summary>
        ''' PublishDataAsJSON replaces this list wholesale with a fully built list, so a partially
        ''' filled list is never serialized.
        ''' </summary>
        Public Nodes As New List(Of clsPublishNode)
        Private _DLLDesc As String = String.Empty
        Public Property DllDesc() As String
            Set(value As String)
                _DLLDesc = value
            End Set
            Get
                Return _DLLDesc
            End Get
        End Property
        Private _DLLID As String = String.Empty
        Public Property DllID() As String
            Set(value As String)
                _DLLID = value
            End Set
            Get
                Return _DLLID
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Guards Console_Data_Fields, which is written from translator callbacks and read from UI code
    ''' and publishing.
    ''' </summary>
    Private ReadOnly _consoleDataLock As New Object
    ''' <summary>
    ''' Latest decoded values from the translator, stored as the array reference passed in, not as a
    ''' copy. Reads go through ConsoleDataFields, which clones under the lock.
    ''' </summary>
    Private Console_Data_Fields() As String

    ''' <summary>
    ''' Per-field manual values. A non-empty entry at index i replaces field i in
    ''' GetConsoleDataFields. InitializeTranslator sizes it to the field count and fills it with "".
    ''' </summary>
    Private Override_Data_Fields() As String
    ''' <summary>
    ''' Empty means publishing is off. myclsRTD_Data_Ready and the override click publish only when
    ''' this holds a name.
    ''' </summary>
    Public myMemoryMapName As String = String.Empty
    ''' <summary>
    ''' Stays Nothing if OpenMemoryMappedFile fails, in which case WriteToMemoryMappedFile logs and
    ''' skips each write.
    ''' </summary>
    Private myMMF As IO.MemoryMappedFiles.MemoryMappedFile
    ''' <summary>
    ''' Newest serialized payload, written by PublishDataAsJSON and read by WriteToMemoryMappedFile,
    ''' both under _publishLock.
    ''' </summary>
    Private PublishJSON As String = String.Empty
    ''' <summary>
    ''' Last payload actually written to the map. It is updated only after a successful write, so an
    ''' identical payload that failed to write is tried again on the next publish.
    ''' </summary>
    Private PublishJSON_Last As String = String.Empty
    ''' <summary>
    ''' Named auto-reset event set after each successful write, so a reader can wait on it instead
    ''' of polling the map.
    ''' </summary>
    Public myMMFEvent As System.Threading.EventWaitHandle = Nothing
    ''' <summary>
    ''' Capacity of the map in bytes. Five bytes are reserved for the header (a Boolean at offset 0
    ''' and an Int32 length at offset 1), so the framed payload may be at most 65531 bytes.
    ''' </summary>
    Private MemoryMappedFile_MaxSize As Long = 65536
    ''' <summary>
    ''' Serializes access to PublishJSON between the JSON builder and the writer, which may run on
    ''' different threads.
    ''' </summary>
    Private ReadOnly _publishLock As New Object

    ''' <summary>
    ''' The caption is stored and mirrored into the myBG_ExtData text. A Nothing value is stored but
    ''' leaves the displayed caption unchanged.
    ''' </summary>
    Public Property TitleText As String
        Get
            Return _myTitleText
        End Get
        Set(value As String)
            _myTitleText = value
            If _myTitleText IsNot Nothing Then myBG_ExtData.Text = _myTitleText
        End Set
    End Property

    ''' <summary>
    ''' Returns the translator's description array itself, not a copy. Its order defines the field
    ''' index used by ConsoleDataFields and the override array.
    ''' </summary>
    Public ReadOnly Property Supported_Data_Fields As String()
        Get
            If myclsRTD IsNot Nothing AndAlso myclsRTD.AvailableDataFieldsDescription IsNot Nothing Then
                Return myclsRTD.AvailableDataFieldsDescription
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property Available_Data_Events As String()
        Get
            If myclsRTD IsNot Nothing AndAlso myclsRTD.AvailableDataEvents IsNot Nothing Then
                Return myclsRTD.AvailableDataEvents
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' The getter returns a clone taken under the lock, so callers can hold or modify the result
    ''' without racing later Data_Ready updates.
    ''' </summary>
    Public Property ConsoleDataFields As String()
        Get
            SyncLock _consoleDataLock
                If Console_Data_Fields Is Nothing Then Return Nothing
                Return CType(Console_Data_Fields.Clone(), String())
            End SyncLock
        End Get
        Set(value As String())
            SyncLock _consoleDataLock
                ' Only the reference is swapped. The translator's array is not copied here, which
                ' is why the getter clones.
                Console_Data_Fields = value
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' Unlike ConsoleDataFields this is not locked or copied. The override dialog receives this
    ''' exact array reference.
    ''' </summary>
    Public Property ManualOverrideDataFields As String()
        Get
            Return Override_Data_Fields
        End Get
        Set(value As String())
            Override_Data_Fields = value
        End Set
    End Property

    ''' <summary>
    ''' Merges stored values with manual overrides. Example: base {"10","20","30"} and overrides
    ''' {"", "99", Nothing} give {"10","99","30"}. If the override array is Nothing or has a
    ''' different length, the base clone is returned unchanged, so a length mismatch silently
    ''' disables every override.
    ''' </summary>
    Public ReadOnly Property GetConsoleDataFields As String()
        Get
            ' Reads through ConsoleDataFields so the merge works on a locked snapshot and never on
            ' the live array.
            Dim baseFields() As String = ConsoleDataFields
            If baseFields Is Nothing Then Return Nothing
            If baseFields.Length <= 0 Then Return baseFields
            Dim overrideFields() As String = ManualOverrideDataFields
            If overrideFields Is Nothing OrElse overrideFields.Length <> baseFields.Length Then Return baseFields
            Dim result(baseFields.Length - 1) As String
            For icnt = 0 To result.Length - 1
                If overrideFields(icnt) IsNot Nothing AndAlso overrideFields(icnt) <> "" Then
                    result(icnt) = overrideFields(icnt)
                Else
                    result(icnt) = baseFields(icnt)
                End If
            Next
            Return result
        End Get
    End Property

    ''' <summary>
    ''' The map is opened before the event is created. A null or empty name leaves both unset and
    ''' myMemoryMapName empty, so publishing stays off.
    ''' </summary>
    Public Sub ConfigureSharedMemory(sMapName As String)
        If String.IsNullOrEmpty(sMapName) Then Exit Sub
        If LOG IsNot Nothing Then LOG.AddMSG("Enabling shared memory with mapname " & sMapName, False)
        myMemoryMapName = sMapName
        OpenMemoryMappedFile(sMapName)
        CreateMMFEvent()
    End Sub

    Private Sub CreateMMFEvent()
        ' The "Global\" prefix places the event in the session-wide kernel namespace, and the
        ' "Event" suffix separates its name from the map of the same base name.
        Dim eventName As String = "Global\" & myMemoryMapName & "Event"
        If LOG IsNot Nothing Then LOG.AddMSG("CreateMMFEvent [" & eventName & "]", False)
        Try
            ' Opens the event if another process already created it under this name, otherwise
            ' creates it unsignalled. With AutoReset, each Set releases one waiting thread and
            ' then resets.
            myMMFEvent = New EventWaitHandle(False, EventResetMode.AutoReset, eventName)
        Catch ex As Exception
            If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                If LOG IsNot Nothing Then LOG.AddMSG("CreateMMFEvent: " & ex.Message, True)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' The handle is disposed but the field is not cleared to Nothing.
    ''' </summary>
    Private Sub CloseMMFEvent()
        Try
            If myMMFEvent IsNot Nothing Then myMMFEvent.Dispose()
        Catch ex As Exception
            If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                If LOG IsNot Nothing Then LOG.AddMSG("CloseMMFEvent: " & ex.Message, True)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' The map is created with an access rule granting FullControl to the well-known World SID, so
    ''' processes running under other accounts can open the same "Global\" name. CreateOrOpen
    ''' attaches to an existing map of that name if one exists.
    ''' </summary>
    Private Sub OpenMemoryMappedFile(sMapName As String)
        Dim MemoryMappedFileName As String = "Global\" & sMapName
        Try
            ' Create security object to allow all users access to shared memory.
            Dim Security As New IO.MemoryMappedFiles.MemoryMappedFileSecurity
            Security.AddAccessRule(New System.Security.AccessControl.AccessRule(Of IO.MemoryMappedFiles.MemoryMappedFileRights)(New System.Security.Principal.SecurityIdentifier(System.Security.Principal.WellKnownSidType.WorldSid, Nothing), IO.MemoryMappedFiles.MemoryMappedFileRights.FullControl, System.Security.AccessControl.AccessControlType.Allow))
            ' Create the shared memory area.
            myMMF = IO.MemoryMappedFiles.MemoryMappedFile.CreateOrOpen(MemoryMappedFileName, MemoryMappedFile_MaxSize, IO.MemoryMappedFiles.MemoryMappedFileAccess.ReadWrite, IO.MemoryMappedFiles.MemoryMappedFileOptions.None, Security, IO.HandleInheritability.Inheritable)
            If LOG IsNot Nothing Then LOG.AddMSG("RTD.SharedMemory : Shared memory created. " & MemoryMappedFileName, False)
        Catch ex As Exception
            If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                If LOG IsNot Nothing Then LOG.AddMSG("RTD.SharedMemory : ERROR Creating Shared Memory : " & ex.Message, True)
            End If
            ' Clearing the field on failure is what WriteToMemoryMappedFile checks before each
            ' write.
            myMMF = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Disposes the map, but the field keeps its reference afterwards.
    ''' </summary>
    Private Sub CloseMemoryMappedFile()
        If Not myMMF Is Nothing Then
            Try
                myMMF.Dispose()
                If LOG IsNot Nothing Then LOG.AddMSG("RTD.SharedMemory : Writer: Closed", False)
            Catch ex As Exception
                If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                    If LOG IsNot Nothing Then LOG.AddMSG("RTD.SharedMemory : ERROR : " & ex.Message, True)
                End If
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Layout written: offset 0 a Boolean True, offsets 1-4 an Int32 framed length, then the framed
    ''' bytes from offset 5. Example: a 10-byte JSON becomes 12 framed bytes (2, the ten JSON bytes,
    ''' 3), so the length field holds 12 and the data fills offsets 5 to 16.
    ''' </summary>
    Private Sub WriteToMemoryMappedFile()
        Dim sData As String = Nothing
        Dim bNewData As Boolean = False

        ' Lock access
        SyncLock _publishLock
            ' The snapshot is taken inside the lock, but the comparison against PublishJSON_Last
            ' is repeated outside it because only this method writes PublishJSON_Last.
            sData = PublishJSON
            'Check if Changes
            If sData IsNot Nothing AndAlso sData <> PublishJSON_Last Then bNewData = True
        End SyncLock

        ' We do not need to continue write data
        If bNewData = False OrElse sData Is Nothing OrElse sData = PublishJSON_Last Then Exit Sub

        ' This check comes after the change test, so an unchanged payload returns silently even
        ' when no map exists.
        If myMMF Is Nothing Then
            If LOG IsNot Nothing Then LOG.AddMSG("RTD.SharedMemory : Cannot write - MemoryMappedFile not initialized", True)
            Exit Sub
        End If
        Try
            ' A new view accessor is created per write and disposed by Using, so no view stays
            ' mapped between publishes.
            Using Vaccessor As IO.MemoryMappedFiles.MemoryMappedViewAccessor = myMMF.CreateViewAccessor()
                If Vaccessor Is Nothing Then
                    If LOG IsNot Nothing Then LOG.AddMSG("RTD.SharedMemory : Failed to create ViewAccessor", True)
                    Exit Sub
                End If
                ' Convert the string data to a byte array, and the byte array to a structure.
                Dim bytesFromString As Byte() = System.Text.Encoding.UTF8.GetBytes(sData)
                ' Add control bytes at the start and end
                Dim structureBytes As Byte() = New Byte(bytesFromString.Length + 1) {}
                ' write control bytes
                structureBytes(0) = 2
                ' JSON bytes start at index 1, between the STX at index 0 and the ETX placed in
                ' the last slot of the length+2 buffer.
                Array.Copy(bytesFromString, 0, structureBytes, 1, bytesFromString.Length)
                structureBytes(structureBytes.Length - 1) = 3

                ' Example: with the default capacity of 65536 the limit is 65531 framed bytes, so
                ' JSON longer than 65529 UTF-8 bytes is rejected and logged on every publish until
                ' it shrinks.
                If structureBytes.Length > MemoryMappedFile_MaxSize - 5 Then
                    If LOG IsNot Nothing Then LOG.AddMSG("RTD.SharedMemory : Data too large (" & structureBytes.Length & " bytes, max " & MemoryMappedFile_MaxSize & ")", True)
                    Exit Sub
                End If
                ' Writes the flag byte at offset 0 before the length and data.
                Vaccessor.Write(0, True)
                Vaccessor.Write(1, structureBytes.Length)
                ' The data is written after the header fields, and Flush follows, before the event
                ' is signalled.
                Vaccessor.WriteArray(Of Byte)(5, structureBytes, 0, structureBytes.Length)
                Vaccessor.Flush()
            End Using
            ' Recorded only after the write completed without an exception, which keeps failed
            ' writes eligible for retry.
            PublishJSON_Last = sData

            ' Signal RTDMon that new data is available - no polling wait needed
            If myMMFEvent IsNot Nothing Then myMMFEvent.Set()
        Catch ex As Exception
            If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                If LOG IsNot Nothing Then LOG.AddMSG("RTD.SharedMemory : ERROR Writing : " & ex.Message, True)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Builds the JSON and then writes it. Any exception from either step is swallowed here, so a
    ''' publishing failure never reaches translator callbacks.
    ''' </summary>
    Private Sub PublishData()
        Try
            PublishDataAsJSON()
            WriteToMemoryMappedFile()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Publishes only when descriptions and values are both non-empty and of equal length and the
    ''' data source description is non-blank. Each lookup falls back to Nothing or an empty string
    ''' if it throws.
    ''' </summary>
    Private Sub PublishDataAsJSON()
        Dim Desc() As String = Nothing
        Dim Values() As String = Nothing
        Dim sDLLDesc As String = String.Empty
        Dim sDLLID As String = String.Empty
        Try
            Desc = Me.Supported_Data_Fields
        Catch ex As Exception
            Desc = Nothing
        End Try
        Try
            Values = Me.GetConsoleDataFields
        Catch ex As Exception
            Values = Nothing
        End Try
        Try
            sDLLDesc = myclsRTD.DataSourceDescription
        Catch ex As Exception
            sDLLDesc = String.Empty
        End Try
        Try
            sDLLID = myclsRTD.ConsoleDLLID
        Catch ex As Exception
            sDLLID = String.Empty
        End Try
        ' With no descriptions or no values yet, for example before the first Data_Ready, nothing
        ' is published and PublishJSON keeps its previous payload.
        If Desc IsNot Nothing AndAlso Values IsNot Nothing AndAlso Desc.Length > 0 AndAlso Values.Length > 0 Then
            ' If DataSourceDescription returns Nothing, Trim throws here and the exception ends in
            ' PublishData's catch, so nothing is published.
            If Not String.IsNullOrEmpty(sDLLDesc.Trim) Then
                Dim pColl As New clsPublishCollection
                pColl.DllDesc = sDLLDesc
                pColl.DllID = sDLLID

                ' Descriptions and values are paired by index, so a count mismatch aborts instead
                ' of publishing misaligned pairs.
                If Desc.Length <> Values.Length Then
                    If LOG IsNot Nothing Then LOG.AddMSG("PublishDataAsJSON: Field count mismatch - Desc:" & Desc.Length & " Values:" & Values.Length, True)
                    Exit Sub
                End If
                ' iterate through data values and build output string
                Dim nodeList As New List(Of clsPublishNode)
                Dim bError As Boolean = False
                For icnt = 0 To Desc.Length - 1
                    Try
                        Dim aNode As New clsPublishNode
                        aNode.VBLDesc = Desc(icnt)
                        aNode.VBLValue = Values(icnt)
                        nodeList.Add(aNode)
                    Catch ex As Exception
                        If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                            If LOG IsNot Nothing Then LOG.AddMSG("PublishDataAsJSON: Error at index " & icnt & ": " & ex.Message, True)
                        End If
                        bError = True
                        Exit For
                    End Try
                Next
                ' Publishing is all-or-nothing. A failure at any index discards the whole list.
                If bError OrElse nodeList.Count = 0 Then Exit Sub
                pColl.Nodes = nodeList
                Dim sJSON As String = String.Empty
                Try
                    ' The third argument's meaning lies inside glob_JSON_SerializeObject. A False
                    ' return or an exception leaves sJSON empty, so the previous payload stays in
                    ' place.
                    If Not glob_JSON_SerializeObject(pColl, sJSON, True) Then
                        ' json may contain odd data
                        sJSON = String.Empty
                    End If
                Catch ex As Exception
                    If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                        If LOG IsNot Nothing Then LOG.AddMSG("PublishDataAsJSON: JSON serialization error: " & ex.Message, True)
                    End If
                    sJSON = String.Empty
                End Try
                ' PublishJSON changes only when serialization produced text, so
                ' WriteToMemoryMappedFile sees either the old or the new complete payload.
                If Not String.IsNullOrEmpty(sJSON) Then
                    SyncLock _publishLock
                        PublishJSON = sJSON
                    End SyncLock
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Informs frmUI that this class wants to change the draw speed
    ''' </summary>
    ''' <param name="HighSpeed"></param>
    ''' <remarks></remarks>
    Public Event ChangeDrawSpeed(HighSpeed As Boolean)
    ''' <summary>
    ''' Initialises the Data Translator Class
    ''' </summary>
    ''' <param name="sConnection"></param>
    ''' <param name="sDLLPath"></param>
    ''' <remarks></remarks>
    Public Sub InitializeTranslator(ByVal sConnection As String, ByVal sDLLPath As String, bDTR As Boolean, bRTS As Boolean)
        ' sDLLPath must not be Nothing, because Trim is called on it. A blank path logs and
        ' returns without loading anything or configuring a connection.
        If LOG IsNot Nothing Then LOG.AddMSG("Loading RTD DLL Library: " & sDLLPath, False)
        If sDLLPath.Trim = "" Then Exit Sub

        'FIRST load the DLL so the console Labels are populated
        'Load RTD DLL
        If glob_FileExists(sDLLPath) Then
            ' The DLL is loaded before the connection is configured so the field list exists
            ' before any bytes reach PassByte.
            If myclsRTD.LoadDLL(sDLLPath) Then
                If myclsRTD.Data_Fields IsNot Nothing Then
                    If myclsRTD.Data_Fields.Length <= 0 Then Exit Sub
                    ' Set Console_Data to initially contain the default found
                    ' for the chosen console type before overrides are applied
                    Console_Data_Fields = CType(myclsRTD.Data_Fields.Clone(), String())
                    ' The override array is sized to the field count and filled with "", which
                    ' matches the length test in GetConsoleDataFields and leaves every override
                    ' inactive.
                    ReDim Override_Data_Fields(ConsoleDataFields.Length - 1)
                    For icnt = 0 To Override_Data_Fields.Length - 1
                        Override_Data_Fields(icnt) = ""
                    Next
                End If
            Else
                If LOG IsNot Nothing Then LOG.AddMSG("Failed to load RTD DLL Library", True)
                ' dll must be faulty or file corrupt
                UpdateLEDStatus(LEDState._NotSet)
                Exit Sub
            End If
        Else
            If LOG IsNot Nothing Then LOG.AddMSG("RTD DLL file could not be found at saved path", True)
            Exit Sub
        End If
        ' myclsRTD is created with the control and is never reassigned in this class, so this
        ' branch runs whenever loading succeeded.
        If myclsRTD IsNot Nothing Then
            ' Find out what type of data is provided by this data translator
            Dim numVariables% = -255
            numVariables% = myclsRTD.AvailableDataFieldsDescription.Length - 1
            ' set the maximum number of allowed fields to be returned
            If numVariables% > 0 Then ReDim Console_Data_Fields(numVariables%)
            ' Whatever the ReDim above allocated is replaced here by a fresh clone of the
            ' translator's Data_Fields.
            Console_Data_Fields = CType(myclsRTD.Data_Fields.Clone, String())

            ' Refresh repaints the control with the newly loaded field set before the transport
            ' starts delivering data.
            Refresh()


            ' Actually setup connection
            ConfigureConnection(sConnection, bDTR, bRTS)
        Else
            If LOG IsNot Nothing Then LOG.AddMSG("Loading RTD DLL Library: FAILED" & sDLLPath, False)
        End If

    End Sub

    ''' <summary>
    ''' Async Sub, so InitializeTranslator regains control at the first Await (only in the WebSocket
    ''' branch) and the remaining statements run later on the UI context. The outer Try turns any
    ''' uncaught failure into a logged error and a red LED.
    ''' </summary>
    Private Async Sub ConfigureConnection(ByVal sConnection As String, bDTR As Boolean, bRTS As Boolean)
        Try
            ' Also throws if sConnection is Nothing. That exception is caught by the outer
            ' handler.
            If sConnection.Trim = "" Then
                If LOG IsNot Nothing Then LOG.AddMSG("RTD Connection String is NULL", False)
                Exit Sub
            End If
            If LOG IsNot Nothing Then LOG.AddMSG("RTD Connection String is " & sConnection & " DTR Enabled: " & bDTR.ToString & " RTS Enabled: " & bRTS.ToString, False)

            ' Serial is chosen when the text contains "COM" but none of the other scheme markers.
            ' A WebSocket URL whose host contains "com" therefore still takes the WebSocket
            ' branch, because "WS:" or "WSS:" excludes it here.
            If sConnection.Trim.ToUpper.Contains("COM") And Not sConnection.Trim.ToUpper.Contains("WS:") And Not sConnection.Trim.ToUpper.Contains("WSS:") And Not sConnection.ToUpper.Contains("TCP[") And Not sConnection.ToUpper.Contains("UDP[") Then
                If LOG IsNot Nothing Then LOG.AddMSG("RTD Connection: SERIAL", False)
                _ConMeth.Method = ConnectionMethod.ConMethods.Serial
                ' Example: "com3" is stored and used as the port name "COM3". The port is only
                ' configured here. The first tick of tmrPortCheck opens it.
                _ConMeth.ComPortName = sConnection.Trim.ToUpper
                If myclsRTD IsNot Nothing Then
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
                    ' Data received before the timer opens the port cannot arrive, so setting the
                    ' gate now is harmless.
                    gPortOpen = True
                    If myclsRTD.DataSourceDescription IsNot Nothing Then
                        lblProtocolDesc.Text = myclsRTD.DataSourceDescription
                        UpdateLEDStatus(LEDState._Waiting)
                    Else
                        lblProtocolDesc.Text = String.Empty
                        UpdateLEDStatus(LEDState._NotSet)
                    End If
                End If
            ElseIf sConnection.ToUpper.Contains("TCP[") Then
                If LOG IsNot Nothing Then LOG.AddMSG("RTD Connection: TCP", False)
                ' CompareMethod.Text makes the prefix removal case-insensitive, so "tcp[" and
                ' "TCP[" both work. Example: "TCP[host:5000]" becomes "host:5000" after the
                ' bracket is removed.
                sConnection = Strings.Replace(sConnection, "TCP[", "", 1, -1, CompareMethod.Text)
                sConnection = sConnection.Replace("]", "")
                sConnection = sConnection.Trim
                Dim sParts() As String = sConnection.Split(":"c)
                ' Exactly one colon is required. A host with extra colons, or a missing or
                ' non-numeric port, skips configuration without logging, but the timer below is
                ' still enabled.
                If sParts.Length = 2 Then
                    Dim sIP As String = sParts(0)
                    _ConMeth.IPAddress = sIP
                    TCPClient.Server_IPAddress = sIP
                    Dim iPort As Integer = -1
                    If IsNumeric(sParts(1)) Then
                        iPort = CInt(sParts(1))
                        _ConMeth.Port = iPort
                        TCPClient.Server_Port = iPort
                        _ConMeth.Method = ConnectionMethod.ConMethods.TCP
                        gPortOpen = True
                        If myclsRTD.DataSourceDescription IsNot Nothing Then
                            lblProtocolDesc.Text = myclsRTD.DataSourceDescription
                            UpdateLEDStatus(LEDState._Waiting)
                        Else
                            lblProtocolDesc.Text = String.Empty
                            UpdateLEDStatus(LEDState._NotSet)
                        End If
                        ' The on-connect text comes from _ConMeth, so it must be set on _ConMeth
                        ' before this method runs to take effect.
                        TCPClient.OnConnectMessage = _ConMeth.OnConnectMessage
                        ' Starts the connection with the 2000 argument. Later connection results
                        ' arrive through the Connected, ReConnect and ConnectError events.
                        TCPClient.ConnectToServer(2000)
                        UpdateLEDStatus(LEDState._Waiting)
                    End If
                End If
            ElseIf sConnection.ToUpper.Contains("UDP[") Then
                If LOG IsNot Nothing Then LOG.AddMSG("RTD Connection: UDP", False)
                sConnection = Strings.Replace(sConnection, "UDP[", "", 1, -1, CompareMethod.Text)
                sConnection = sConnection.Replace("]", "")
                sConnection = sConnection.Trim
                ' Example: "UDP[5005]" reduces to "5005" and listens on port 5005. Only a local
                ' listening port is taken, with no address.
                If IsNumeric(sConnection) Then
                    _ConMeth.Method = ConnectionMethod.ConMethods.UDP
                    Try
                        ' A port of 0, or a value CInt cannot convert, leaves _ConMeth.Port at 0,
                        ' which the check below reports as a conversion error.
                        _ConMeth.Port = CInt(sConnection)
                        UDPListener.UDPListeningPort = CInt(sConnection)
                        If LOG IsNot Nothing Then LOG.AddMSG("UDP Port = " & UDPListener.UDPListeningPort, False)
                        UDPListener.ReceiveTimeout = 60000
                        UDPListener.EnableLogging = True
                        UDPListener.EnableKeepaliveLogging = False
                    Catch ex As Exception
                        _ConMeth.Port = 0
                    End Try
                    If _ConMeth.Port = 0 Then
                        If LOG IsNot Nothing Then LOG.AddMSG("Error converting (" & sConnection & ") to INT", True)
                        Exit Sub
                    End If
                    gPortOpen = True
                    If myclsRTD.DataSourceDescription IsNot Nothing Then
                        lblProtocolDesc.Text = myclsRTD.DataSourceDescription
                        UpdateLEDStatus(LEDState._Waiting)
                    Else
                        lblProtocolDesc.Text = String.Empty
                        UpdateLEDStatus(LEDState._NotSet)
                    End If
                    If LOG IsNot Nothing Then LOG.AddMSG("Start UDP Listener...", False)
                    UDPListener.StartListener()
                    UpdateLEDStatus(LEDState._Waiting)
                Else
                    If LOG IsNot Nothing Then LOG.AddMSG("Port needs to be an integer", True)
                    Exit Sub
                End If
            ElseIf sConnection.ToUpper.Contains("WS://") Or sConnection.ToUpper.Contains("WSS://") Then
                If LOG IsNot Nothing Then LOG.AddMSG("RTD Connection: WebSocket", False)
                ' An earlier WebSocket client is closed and disposed before a new one is created,
                ' so reconfiguring does not leave two clients feeding the translator.
                If myRobustWS IsNot Nothing Then
                    Try
                        Await myRobustWS.CloseAsync()
                        myRobustWS.Dispose()
                        myRobustWS = Nothing
                    Catch ex As Exception
                    End Try
                End If
                _ConMeth.Method = ConnectionMethod.ConMethods.WebSocket
                gPortOpen = True
                If myclsRTD.DataSourceDescription IsNot Nothing Then
                    lblProtocolDesc.Text = myclsRTD.DataSourceDescription
                    UpdateLEDStatus(LEDState._Waiting)
                Else
                    lblProtocolDesc.Text = String.Empty
                    UpdateLEDStatus(LEDState._NotSet)
                End If
                Try
                    ' New Uri throws on malformed text. That path logs and returns before the
                    ' timer below is enabled.
                    myRobustWS = New RobustWebSocketClient(New Uri(sConnection.Trim), Nothing, 50000)
                Catch ex As Exception
                    If LOG IsNot Nothing Then LOG.AddMSG("Error Creating RobustWebSocketClient", True)
                    myRobustWS = Nothing
                End Try
                If myRobustWS Is Nothing Then Exit Sub
                Try
                    If LOG IsNot Nothing Then LOG.AddMSG("Connecting to WebSocket Address [" & sConnection & "]", False)
                    ' Connection success is reported through the Connected event. Exceptions from
                    ' this call are caught and not logged.
                    Await myRobustWS.ConnectAsync()
                Catch ex As Exception
                    If ex IsNot Nothing Then
                        Dim myMsg As String = ex.Message
                    End If
                End Try
            End If

            ' The first tick comes after 5 seconds, and the tick handler then stretches the
            ' interval to 60 seconds.
            If Not String.IsNullOrEmpty(sConnection.Trim) Then
                tmrPortCheck.Interval = 5000
                tmrPortCheck.Enabled = True
            End If
        Catch ex As Exception
            If LOG IsNot Nothing Then LOG.AddMSG("ConfigureConnection failed: " & If(ex?.Message, "Unknown error"), True)
            UpdateLEDStatus(LEDState._Error)
        End Try
    End Sub

    ''' <summary>
    ''' Async Sub, so the caller continues once the WebSocket close is awaited. The LED reset, label
    ''' clear and shared-memory close run only after that close finishes. The map name is left set.
    ''' </summary>
    Public Async Sub CloseTranslator()
        ' Cleared first, so receive handlers on other threads stop forwarding data before the
        ' transports are torn down.
        gPortOpen = False
        tmrPortCheck.Enabled = False
        If SerialPort.IsOpen Then
            Try
                SerialPort.DiscardInBuffer()
                SerialPort.Close()
            Catch ex As Exception
                If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                    If LOG IsNot Nothing Then LOG.AddMSG("ucExternalData Close Translator " & ex.Message, True)
                End If
            End Try
        End If
        Try
            ' Called whatever the configured method, so a failure from an unused client is only
            ' logged.
            TCPClient.DisconnectFromServer(False, 6000)
        Catch ex As Exception
            If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                If LOG IsNot Nothing Then LOG.AddMSG("ucExternalData Close Translator TCP " & ex.Message, True)
            End If
        End Try
        Try
            UDPListener.StopListener()
        Catch ex As Exception
            If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                If LOG IsNot Nothing Then LOG.AddMSG("ucExternalData Close Translator UDP " & ex.Message, True)
            End If
        End Try
        Try
            If myRobustWS IsNot Nothing Then
                ' Awaited before Dispose so the close completes on the live client. The field is
                ' cleared so a later ConfigureConnection does not close it again.
                Await myRobustWS.CloseAsync()
                myRobustWS.Dispose()
                myRobustWS = Nothing
            End If
        Catch ex As Exception
            If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                If LOG IsNot Nothing Then LOG.AddMSG("ucExternalData Close Translator WebSocket " & ex.Message, True)
            End If
        End Try
        UpdateLEDStatus(LEDState._NotSet)
        lblProtocolDesc.Text = ""
        Try
            CloseMemoryMappedFile()
            CloseMMFEvent()
        Catch ex As Exception
            If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                If LOG IsNot Nothing Then LOG.AddMSG("ucExternalData: Close Translator: Closing Memory Mapped Files " & ex.Message, False)
            End If
        End Try
    End Sub

    '
    ' Serial -----------------------------------------------------------------
    Private Sub SerialPort_DataReceived(ByVal sender As System.Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SerialPort.DataReceived
        ' This handler runs on a thread owned by SerialPort, not the UI thread, which is why the
        ' gate check and BeginInvoke are needed.
        If Not gPortOpen Then Exit Sub ' piece of code has to go otherwise a read operation occurs when disconnect is pressed before port is closed on thread not main window

        Dim numBytes As Integer = 0
        Dim readBuffer() As Byte = Nothing
        Dim bError As Boolean = False

        Try
            ' Sizes the buffer to whatever is already queued. Example: 17 bytes pending gives a
            ' 17-byte buffer, and Read may still return fewer, which numBytes records.
            readBuffer = New Byte(SerialPort.BytesToRead - 1) {}
            numBytes = SerialPort.Read(readBuffer, 0, readBuffer.Length)
        Catch ex As Exception
            If LOG IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                LOG.AddMSG("ucExternalData DataReceived Serial Port " & ex.Message, True)
            End If
            bError = True
        End Try

        ' A failed read or zero bytes produces no UI work.
        If bError OrElse readBuffer Is Nothing OrElse numBytes <= 0 Then Exit Sub

        Try
            ' Each event gets its own buffer captured by the lambda, so queued calls never share
            ' an array. Failures to post, for example without a window handle, are ignored.
            Me.BeginInvoke(CType(Sub() ProcessSerialData(readBuffer, numBytes), [Delegate]))
        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Set only while bytes are being passed, so a nested call on the UI thread drops its chunk
    ''' instead of interleaving bytes into the translator.
    ''' </summary>
    Private _ProcessingSerialData As Boolean = False
    Private Sub ProcessSerialData(readBuffer() As Byte, numBytes As Integer)
        If _ProcessingSerialData Then
            Exit Sub
        End If

        Try
            ' While the main form is drawing, the whole chunk is discarded rather than queued, so
            ' serial bytes received in that window never reach the translator.
            If frmUI.IsDrawingBusy Then Exit Sub

            _ProcessingSerialData = True

            ' Pass data to RTD processor
            For i = 0 To numBytes - 1
                myclsRTD.PassByte(readBuffer(i))
            Next

        Catch ex As Exception
            If LOG IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                LOG.AddMSG("ucExternalData ProcessSerialData Error: " & ex.Message, True)
            End If
        Finally
            _ProcessingSerialData = False
        End Try
    End Sub

    ''' <summary>
    ''' Raised on the serial port's event thread, not marshalled, so handlers must marshal any UI
    ''' work themselves.
    ''' </summary>
    Public Event Error_COM(ByVal msg As String)

    Private Sub SerialPort_ErrorReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialErrorReceivedEventArgs) Handles SerialPort.ErrorReceived
        RaiseEvent Error_COM(e.EventType.ToString)
    End Sub
    '
    ' TCP -------------------------------------------------------------------
    Private Sub TCPClient_DataReceived(bMessage() As Byte) Handles TCPClient.DataReceived
        ' Runs on the TCP client's thread. The checks keep closed ports and empty messages from
        ' queuing UI work.
        If Not gPortOpen OrElse bMessage Is Nothing OrElse bMessage.Length <= 0 OrElse myclsRTD Is Nothing Then Exit Sub ' piece of code has to go otherwise a read operation occurs when disconnect is pressed before port is closed on thread not main window
        Try
            Me.BeginInvoke(CType(Sub() ProcessTCPData(bMessage), [Delegate]))
        Catch
        End Try
    End Sub
    Private _ProcessingTCPData As Boolean = False
    ''' <summary>
    ''' Like the serial path, this drops a message that arrives while drawing is busy or a message
    ''' is already being passed.
    ''' </summary>
    Private Sub ProcessTCPData(bMessage() As Byte)
        If _ProcessingTCPData Then
            Exit Sub
        End If

        If myclsRTD Is Nothing Then
            Exit Sub
        End If

        Try
            If frmUI.IsDrawingBusy Then Exit Sub

            _ProcessingTCPData = True

            ' Worked example: {65,66} grows to {65,66,0,0}, the backward loop shifts it to
            ' {65,65,66,0}, and then index 0 gets STX (2) and the last index ETX (3), giving
            ' {2,65,66,3}. ReDim Preserve allocates a new array, so the caller's array is not
            ' modified.
            If myclsRTD.WrapPayloadInSTXETX Then
                ReDim Preserve bMessage(bMessage.Length + 1) ' add an empty cell at the end of the array

                Dim i As Integer
                ' The loop runs from high to low so each byte is moved before its slot is
                ' overwritten.
                For i = bMessage.Length - 2 To 0 Step -1
                    bMessage(i + 1) = bMessage(i)
                Next

                bMessage(0) = 2 ' insert STX
                bMessage(bMessage.Length - 1) = 3 ' insert ETX
            End If

            For Each charValue As Byte In bMessage
                Try
                    myclsRTD.PassByte(charValue)
                Catch ex As Exception
                    If ex IsNot Nothing Then
                        Dim myMsg As String = ex.Message
                    End If
                End Try
            Next

            UpdateLEDStatus(LEDState._Success)

        Catch ex As Exception
            If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                If LOG IsNot Nothing Then LOG.AddMSG("ucExternalData ProcessTCPData Error: " & ex.Message, True)
            End If
        Finally
            _ProcessingTCPData = False
        End Try
    End Sub
    ''' <summary>
    ''' Handles both Connected and ReConnect and sets yellow in both cases. Green appears only once
    ''' data has been passed.
    ''' </summary>
    Private Sub TCPClient_onDisconnect() Handles TCPClient.Connected, TCPClient.ReConnect
        UpdateLEDStatus(LEDState._Waiting)
        If LOG IsNot Nothing Then LOG.AddMSG("ucExternalData: Connected or ReConnected", False)
    End Sub
    ''' <summary>
    ''' Logs a generic line first, then the description only when it is non-blank.
    ''' </summary>
    Private Sub TCPClient_onError(Description As String) Handles TCPClient.ConnectError
        If LOG IsNot Nothing Then LOG.AddMSG("ucExternalData: ConnectError", True)
        UpdateLEDStatus(LEDState._Error)
        If Description IsNot Nothing AndAlso Description.Trim <> "" Then
            If LOG IsNot Nothing Then LOG.AddMSG("ucExternalData->TCPClient-> " & Description, True)
        End If
    End Sub
    '
    ' UDP --------------------------------------------------------------------
    Private _LatestUDPData() As Byte
    ''' <summary>
    ''' Together with the data and arrival time, this holds only the newest packet. Older packets
    ''' are overwritten before the UI thread reads them, so bursts are reduced to the latest packet.
    ''' </summary>
    Private _LatestUDPEndpoint As Net.IPEndPoint
    Private _LatestUDPArrivalTime As Double
    ''' <summary>
    ''' Set to 1 while a ProcessUDPDataAsync call is queued or running, so the listener thread posts
    ''' at most one at a time.
    ''' </summary>
    Private _ProcessUDPPending As Integer = 0
    ''' <summary>
    ''' Set by the listener on every packet and cleared by the processing loop before each snapshot.
    ''' Seeing 1 again means a newer packet arrived during processing.
    ''' </summary>
    Private _NewUDPDataArrived As Integer = 0
    Private _udpDataLock As New Object
    ''' <summary>
    ''' Set to 1 while an External_Data_Ready notification is queued. It is reset after the event is
    ''' raised or when posting fails.
    ''' </summary>
    Private _DrawPending As Integer = 0
    Private _ProcessingUDPData As Boolean = False
    ''' <summary>
    ''' Runs on the listener's thread. It does no parsing, only stores the packet and ensures one
    ''' UI-thread processing loop is scheduled.
    ''' </summary>
    Private Sub UDPListener_DataReceived(ByVal data As Byte(), ByVal remoteEndPoint As Net.IPEndPoint) Handles UDPListener.DataReceived
        If remoteEndPoint Is Nothing OrElse data Is Nothing Then Exit Sub

        'Capture the exact time the data was received for triggering light sources
        Dim dPacketArrivalTime As Double = Now.TimeOfDay.TotalMilliseconds

        ' Data, endpoint and time are stored together under the lock so the loop never pairs a
        ' packet with another packet's endpoint.
        SyncLock _udpDataLock
            _LatestUDPData = data
            _LatestUDPEndpoint = remoteEndPoint
            _LatestUDPArrivalTime = dPacketArrivalTime
        End SyncLock

        ' The flag is raised before the pending test so a loop already running sees the new packet
        ' on its next check.
        Interlocked.Exchange(_NewUDPDataArrived, 1)


        ' Exchange returns the previous value. Only the caller that flips 0 to 1 posts the loop.
        If Interlocked.Exchange(_ProcessUDPPending, 1) = 0 Then
            Try
                ' lightweight - just begins async processing loop if not already running
                ' this does NOT block the network thread despite the variable name
                Me.BeginInvoke(CType(Sub() ProcessUDPDataAsync(), [Delegate]))
            Catch
                ' If posting fails, pending is reset so a later packet can try again. Otherwise
                ' the flag would stay at 1 and block all future processing.
                Interlocked.Exchange(_ProcessUDPPending, 0)
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Runs on the UI thread. Trace: packets A, B and C arrive while A is being processed, then the
    ''' next pass reads only C, so B is never processed.
    ''' </summary>
    Private Sub ProcessUDPDataAsync()
        Try
            Do
                ' Cleared before the snapshot, so a packet landing after this line sets it again
                ' and forces another pass.
                Interlocked.Exchange(_NewUDPDataArrived, 0)

                Dim data As Byte()
                Dim remoteEndPoint As Net.IPEndPoint
                Dim dPacketArrivalTime As Double
                SyncLock _udpDataLock
                    data = _LatestUDPData
                    remoteEndPoint = _LatestUDPEndpoint
                    dPacketArrivalTime = _LatestUDPArrivalTime
                End SyncLock
                ' Exit Sub still runs the Finally block, which releases the pending flag.
                If data Is Nothing Then Exit Sub
                ProcessUDPData(data, remoteEndPoint, dPacketArrivalTime)

            Loop While Interlocked.CompareExchange(_NewUDPDataArrived, 0, 0) = 1
        Finally
            Interlocked.Exchange(_ProcessUDPPending, 0)

            ' Closes the gap in which a packet arrives after the loop condition was read but
            ' before pending was reset. Without this re-check that packet would wait for the next
            ' arrival.
            If Interlocked.CompareExchange(_NewUDPDataArrived, 0, 0) = 1 Then
                If Interlocked.Exchange(_ProcessUDPPending, 1) = 0 Then
                    Try
                        Me.BeginInvoke(CType(Sub() ProcessUDPDataAsync(), [Delegate]))
                    Catch
                        Interlocked.Exchange(_ProcessUDPPending, 0)
                    End Try
                End If
            End If

        End Try
    End Sub
    ''' <summary>
    ''' Unlike the serial, TCP and WebSocket paths, this does not check frmUI.IsDrawingBusy. The
    ''' coalescing above limits the backlog instead.
    ''' </summary>
    Private Sub ProcessUDPData(ByVal data As Byte(), ByVal remoteEndPoint As Net.IPEndPoint, ByVal dPacketArrivalTime As Double)
        If _ProcessingUDPData Then
            Exit Sub
        End If

        Try
            _ProcessingUDPData = True

            If Not gPortOpen OrElse data Is Nothing OrElse data.Length <= 0 OrElse myclsRTD Is Nothing Then Exit Sub

            ' Works on a copy because the same array is still held in _LatestUDPData and may be
            ' processed again by a later pass.
            Dim workingData(data.Length - 1) As Byte
            Array.Copy(data, workingData, data.Length)

            ' Same STX/ETX framing as the TCP path, with a two-byte growth and a backward shift.
            If myclsRTD.WrapPayloadInSTXETX Then
                ReDim Preserve workingData(workingData.Length + 1) ' add an empty cell at the end of the array

                Dim i As Integer
                For i = workingData.Length - 2 To 0 Step -1
                    workingData(i + 1) = workingData(i)
                Next

                workingData(0) = 2 'insert STX
                workingData(workingData.Length - 1) = 3 'insert ETX
            End If

            ' Each byte is guarded separately, so one failing byte is logged and the rest of the
            ' packet is still passed.
            For Each charValue As Byte In workingData
                Try
                    myclsRTD.PassByte(charValue)
                Catch ex As Exception
                    If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                        If LOG IsNot Nothing Then LOG.AddMSG(String.Format("ucExternalData UDP DataReceived PassByte Error: {0}", ex.Message), True)
                    End If
                End Try
            Next

            UpdateLEDStatus(LEDState._Success)

        Catch ex As Exception
            If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                If LOG IsNot Nothing Then LOG.AddMSG(String.Format("ucExternalData UDP DataReceived Error: {0}", ex.Message), True)
            End If
            UpdateLEDStatus(LEDState._Error)
        Finally
            _ProcessingUDPData = False
        End Try
    End Sub
    ''' <summary>
    ''' Any listener error turns the LED red. The next packet processed sets it green again.
    ''' </summary>
    Private Sub UDPListener_ErrorOccurred(errorMessage As String, exception As Exception) Handles UDPListener.ErrorOccurred
        Try
            If exception IsNot Nothing Then
                If LOG IsNot Nothing Then LOG.AddMSG(String.Format("ucExternalData UDP Error: {0} - {1}", errorMessage, exception.Message), True)
            Else
                If LOG IsNot Nothing Then LOG.AddMSG(String.Format("ucExternalData UDP Error: {0}", errorMessage), True)
            End If

            UpdateLEDStatus(LEDState._Error)
        Catch ex As Exception
            ' Avoid exceptions in error handler
        End Try
    End Sub
    ''' <summary>
    ''' Yellow marks a bound listener that has not yet received data.
    ''' </summary>
    Private Sub UDPListener_ListenerStarted() Handles UDPListener.ListenerStarted
        ' LOG will already be updated
        Try
            If LOG IsNot Nothing Then LOG.AddMSG(String.Format("UDP Listener started on port {0}", UDPListener.UDPListeningPort), False)
            UpdateLEDStatus(LEDState._Waiting)
        Catch ex As Exception
            ' Avoid exceptions in error handler
        End Try
    End Sub
    Private Sub UDPListener_ListenerStopped() Handles UDPListener.ListenerStopped
        ' LOG will already be updated
        Try
            If LOG IsNot Nothing Then LOG.AddMSG("UDP Listener stopped", False)
            UpdateLEDStatus(LEDState._NotSet)
        Catch ex As Exception
            ' Avoid exceptions in error handler
        End Try
    End Sub
    ''' <summary>
    ''' Both branches set yellow, so a keepalive timeout never shows as an error.
    ''' </summary>
    Private Sub UDPListener_KeepaliveTimeout() Handles UDPListener.KeepaliveTimeout
        Try
            ' LOG will already be updated
            ' This event fires when no data is received within the keepalive timeout period
            ' Update LED to indicate waiting state (not necessarily an error)
            If UDPListener.TimeSinceLastData > TimeSpan.FromHours(2) Then
                UpdateLEDStatus(LEDState._Waiting)
            Else
                UpdateLEDStatus(LEDState._Waiting)
            End If
        Catch ex As Exception
            ' Avoid exceptions in error handler
        End Try
    End Sub
    '
    ' WebSocket------------------------------------------------------------
    Private Async Sub myRobustWS_Connected(ByVal sender As Object, ByVal e As System.EventArgs) Handles myRobustWS.Connected
        ' The delay gives the connection a short settle time before the optional on-connect
        ' message is sent. The message is sent only when _ConMeth.OnConnectMessage is non-blank.
        If sender Is Nothing Then Exit Sub
        If LOG IsNot Nothing Then LOG.AddMSG("ucExternalData: myRobustWS.Connected: Connected", False)
        ' When the robustClient.Connected event fires you can be sure the
        ' connection is established and messages can be sent
        ' to the server immediately
        Await Task.Delay(100)
        If _ConMeth IsNot Nothing And _ConMeth.OnConnectMessage IsNot Nothing And Not String.IsNullOrEmpty(_ConMeth.OnConnectMessage.Trim) Then
            If LOG IsNot Nothing Then LOG.AddMSG("ucExternalData: myRobustWS.Connected: Sending OnConnectMessage " & _ConMeth.OnConnectMessage, False)
            Try
                Await myRobustWS.SendMessageAsync(_ConMeth.OnConnectMessage)
            Catch ex As Exception
                If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                    If LOG IsNot Nothing Then LOG.AddMSG("ucExternalData: myRobustWS.Connected: Error Sending OnConnectMessage " & ex.Message, True)
                End If
            End Try
        End If
        ' Yellow until data or an auth success message arrives, even if the on-connect message
        ' failed to send.
        UpdateLEDStatus(LEDState._Waiting)
    End Sub

    ''' <summary>
    ''' Only logged. The LED keeps its last state.
    ''' </summary>
    Private Sub myRobustWS_Disconnected(ByVal sender As Object, ByVal e As System.EventArgs) Handles myRobustWS.Disconnected
        If LOG IsNot Nothing Then LOG.AddMSG("ucExternalData: myRobustWS.Disconnected", False)

    End Sub
    ''' <summary>
    ''' A WebSocket error is shown as yellow, not red.
    ''' </summary>
    Private Sub myRobustWS_ErrorOccurred(ByVal sender As Object, ByVal e As System.Exception) Handles myRobustWS.ErrorOccurred
        Dim sMSG As String = "NULL"
        If e IsNot Nothing AndAlso e.Message IsNot Nothing Then sMSG = e.Message
        If LOG IsNot Nothing Then LOG.AddMSG("ucExternalData: myRobustWS.ErrorOccurred " & sMSG, True)
        ' Red on this transport comes only from an auth failure message or from the outer
        ' ConfigureConnection handler.
        UpdateLEDStatus(LEDState._Waiting)
    End Sub

    ''' <summary>
    ''' Runs on the client's thread. Blank messages are ignored.
    ''' </summary>
    Private Sub myRobustWS_MessageReceived(ByVal sender As Object, ByVal message As String) Handles myRobustWS.MessageReceived
        If message Is Nothing OrElse String.IsNullOrEmpty(message.Trim) Then Exit Sub

        ' Parse Authentication Requests
        If message.Trim.ToLower.Contains("auth_") Then
            ' Any message containing "auth_" in any case is treated as status and never passed to
            ' the translator. Example: "AUTH_SUCCESS" turns the LED green, and "auth_failure"
            ' turns it red.
            If LOG IsNot Nothing Then LOG.AddMSG("ucExternalData: WebSocket RECV AUTH:" & message, False)
            ' "success" is tested before "failure", so a message containing both shows green.
            If message.Trim.ToLower.Contains("success") Then UpdateLEDStatus(LEDState._Success) : Exit Sub
            If message.Trim.ToLower.Contains("failure") Then UpdateLEDStatus(LEDState._Error) : Exit Sub
            Exit Sub
        End If

        ' If SafeBeginInvoke cannot post, for example while the control is disposing, the message
        ' is dropped.
        If gPortOpen Then
            If Me.InvokeRequired Then
                SafeBeginInvoke(New MethodInvoker(Sub() ProcessWebSocketData(message)))
            Else
                ProcessWebSocketData(message)
            End If
        End If
    End Sub
    Private _ProcessingWebSocketData As Boolean = False
    ''' <summary>
    ''' Converts the text to UTF-8 and passes every non-zero byte to the translator on the UI
    ''' thread. It drops the message while drawing is busy or already processing.
    ''' </summary>
    Private Sub ProcessWebSocketData(message As String)
        If _ProcessingWebSocketData Then
            Exit Sub
        End If
        Try

            If frmUI.IsDrawingBusy Then Exit Sub
            _ProcessingWebSocketData = True
            ' Pass string to RTD processing

            Dim data() As Byte = Nothing
            Try
                ' UTF-8 encodes each U+0000 character as a zero byte, and the loop below skips
                ' those bytes.
                data = System.Text.Encoding.UTF8.GetBytes(message)
            Catch ex As Exception
                data = Nothing
            End Try
            If data Is Nothing Then Exit Sub
            If data.Length <= 0 Then Exit Sub

            ' STX/ETX Wrapping
            If myclsRTD.WrapPayloadInSTXETX Then
                ReDim Preserve data(data.Length + 1) ' add an empty cell at the end of the array

                Dim i As Integer
                For i = data.Length - 2 To 0 Step -1
                    data(i + 1) = data(i)
                Next

                data(0) = 2 'insert STX
                data(data.Length - 1) = 3 'insert ETX
            End If

            ' To the data translator
            For Each charValue As Byte In data
                ' STX and ETX are non-zero, so framing bytes always pass this test.
                If charValue <> 0 Then
                    Try
                        myclsRTD.PassByte(charValue)
                    Catch ex As Exception
                        If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                            If LOG IsNot Nothing Then LOG.AddMSG("ucExternalData: WebSocket: ProcessWebSocketData: Error passing bytes to DLL " & ex.Message, False)
                        End If
                    End Try
                End If
            Next

            UpdateLEDStatus(LEDState._Success)

        Catch ex As Exception
            If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                If LOG IsNot Nothing Then LOG.AddMSG("ucExternalData ProcessWebSocketData Error: " & ex.Message, True)
            End If
        Finally
            _ProcessingWebSocketData = False
        End Try
    End Sub
    Private _DrawEventPending As Integer = 0
    '
    'LED -------------------------------------------------------------------
    Private Sub tmrPortCheck_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrPortCheck.Tick
        ' The tick does nothing until a transport has been configured. After its first run it
        ' switches to a 60-second interval.
        If gPortOpen = True Then
            Select Case _ConMeth.Method
                Case ConnectionMethod.ConMethods.NotSelected
                Case Else
                    ' SetLED is called directly, bypassing UpdateLEDStatus's same-state check.
                    ' Each tick therefore forces yellow, even over green, until new data or events
                    ' change it.
                    SetLED(LEDState._Waiting)
            End Select

            Select Case _ConMeth.Method
                Case ConnectionMethod.ConMethods.Serial
                    ' The serial port is opened here only. A port that fails or is unplugged is
                    ' retried on each tick.
                    If Not SerialPort.IsOpen Then
                        Dim bError As Boolean = False
                        Dim sMSG As String = String.Empty
                        Try
                            ' On success the LED shows yellow. Green follows when the translator
                            ' reports data.
                            SerialPort.Open()
                            UpdateLEDStatus(LEDState._Waiting)
                        Catch ex As Exception
                            bError = True
                            If ex.Message IsNot Nothing Then sMSG = ex.Message
                        End Try
                        If bError Then
                            UpdateLEDStatus(LEDState._Error)
                            If Not String.IsNullOrEmpty(sMSG) Then If LOG IsNot Nothing Then LOG.AddMSG("ucExternalData->Could not open COM Port: " & sMSG, True)

                        End If
                    End If
                Case ConnectionMethod.ConMethods.TCP
                Case ConnectionMethod.ConMethods.UDP

            End Select
            ' Applies after every tick, so only the first check comes 5 seconds after
            ' configuration.
            tmrPortCheck.Interval = 60000
        End If
    End Sub

    ''' <summary>
    ''' Returns False instead of throwing when the post cannot happen, so callers can undo flags
    ''' they set before posting.
    ''' </summary>
    Private Function SafeBeginInvoke(action As MethodInvoker) As Boolean
        If action Is Nothing Then Return False
        Try
            If Me.IsDisposed OrElse Me.Disposing Then Return False
            ' BeginInvoke needs a window handle, so without one the action is not posted.
            If Not Me.IsHandleCreated Then Return False
            Me.BeginInvoke(action)
            Return True
        Catch ex As ObjectDisposedException
            Return False
        Catch ex As InvalidOperationException
            Return False
        Catch ex As Exception
            If ex IsNot Nothing Then
                Dim myMsg As String = ex.Message
            End If
            Return False
        End Try
    End Function

    Public Delegate Sub ChangeDrawSpeed_Delegate(HighSpeed As Boolean)

    ''' <summary>
    ''' Runs on whatever thread the translator raises the event on and forwards the value to the UI
    ''' thread when needed.
    ''' </summary>
    Public Sub myclsRTD_ChangeDrawSpeed(HighSpeed As Boolean) Handles myclsRTD.ChangeDrawSpeed
        Try
            If Me.InvokeRequired Then
                Dim d As New ChangeDrawSpeed_Delegate(AddressOf ChangeDrawSpeed_Handler)
                Me.BeginInvoke(d, New Object() {HighSpeed})
            Else
                ChangeDrawSpeed_Handler(HighSpeed)
            End If
        Catch ex As Exception
            If ex IsNot Nothing Then
                Dim myMsg As String = ex.Message
            End If
        End Try
    End Sub

    Private Sub ChangeDrawSpeed_Handler(HighSpeed As Boolean)
        ' Example: a True request while HighSpeedDrawing is already True raises nothing. Only a
        ' change updates the field and notifies the host.
        If HighSpeedDrawing <> HighSpeed Then
            HighSpeedDrawing = HighSpeed
            RaiseEvent ChangeDrawSpeed(HighSpeed)
        End If
    End Sub

    ''' <summary>
    ''' Runs on the translator's calling thread, which is the UI thread for the transport paths in
    ''' this class. It stores the fields, publishes to shared memory when a map name is set, and
    ''' queues one External_Data_Ready.
    ''' </summary>
    Public Sub myclsRTD_Data_Ready(Data_Fields() As String) Handles myclsRTD.Data_Ready
        If Data_Fields Is Nothing OrElse Data_Fields.Length <= 0 Then Exit Sub
        ' The translator's array is stored by reference, and readers get clones through
        ' ConsoleDataFields.
        ConsoleDataFields = Data_Fields
        ' Publishing happens before the redraw is queued, so shared memory is updated even when a
        ' notification is already pending.
        If Not String.IsNullOrEmpty(myMemoryMapName) Then PublishData()
        ' Example: five Data_Ready calls before the UI thread runs queue one notification, and the
        ' stored fields then hold the fifth set. _DrawPending is reset in Finally after the event
        ' is raised.
        If Interlocked.Exchange(_DrawPending, 1) = 0 AndAlso Not SafeBeginInvoke(New MethodInvoker(Sub()
                                                                                                         Try
                                                                                                             RaiseEvent External_Data_Ready()
                                                                                                         Catch ex As Exception
                                                                                                         Finally
                                                                                                             Interlocked.Exchange(_DrawPending, 0)
                                                                                                         End Try
                                                                                                     End Sub)) Then
            ' Posting failed, so the flag is released here. Otherwise no later update could ever
            ' queue a notification.
            Interlocked.Exchange(_DrawPending, 0)
        End If
        ' Each decoded update turns the LED green.
        UpdateLEDStatus(LEDState._Success)
    End Sub

    Public Delegate Sub myRTDData_Ready_Delegate(ByVal Fields() As String)

    ''' <summary>
    ''' Same store-and-notify sequence as myclsRTD_Data_Ready, except that publishing comes after
    ''' the redraw is queued and all exceptions are swallowed.
    ''' </summary>
    Private Sub myRTDData_Ready_Handler(Fields() As String)
        If Fields Is Nothing OrElse Fields.Length <= 0 Then Exit Sub
        Try
            ConsoleDataFields = Fields
            If Interlocked.Exchange(_DrawPending, 1) = 0 AndAlso Not SafeBeginInvoke(New MethodInvoker(Sub()
                                                                                                             Try
                                                                                                                 RaiseEvent External_Data_Ready()
                                                                                                             Finally
                                                                                                                 Interlocked.Exchange(_DrawPending, 0)
                                                                                                             End Try
                                                                                                         End Sub)) Then
                Interlocked.Exchange(_DrawPending, 0)
            End If
            If Not String.IsNullOrEmpty(myMemoryMapName) Then PublishData()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Each event is posted separately with no coalescing, so every description reaches the host in
    ''' order.
    ''' </summary>
    Public Sub myclsRTD_DataEvent(EventDesc As String) Handles myclsRTD.DataEvent
        SafeBeginInvoke(New MethodInvoker(Sub() RaiseEvent External_DataEvent(EventDesc)))
    End Sub

    ''' <summary>
    ''' The value order matters only as identity. SetLED maps each value to a border color of
    ''' myBG_ExtData.
    ''' </summary>
    Public Enum LEDState
        _NotSet = 0
        _Success = 1
        _Error = 2
        _Waiting = 3
    End Enum

    Public Delegate Sub SetLED_Delegate(lState As LEDState)

    Private _CurrentLEDState As LEDState
    Private iMaxWidth As Integer = 227
    Private iMinWidth As Integer = 98

    ''' <summary>
    ''' Re-posts itself to myBG_ExtData's thread when called from another thread. The applied state
    ''' is recorded only after the color is set and repainted.
    ''' </summary>
    Private Sub SetLED(lState As LEDState)
        If myBG_ExtData.InvokeRequired Then
            myBG_ExtData.BeginInvoke(CType(Sub() SetLED(lState), [Delegate]))
            Exit Sub
        End If
        Select Case lState
            Case LEDState._NotSet
                myBG_ExtData.TextBorderColor = Color.DimGray
            Case LEDState._Error
                myBG_ExtData.TextBorderColor = Color.Red
            Case LEDState._Success
                myBG_ExtData.TextBorderColor = Color.LightGreen
            Case LEDState._Waiting
                myBG_ExtData.TextBorderColor = Color.Yellow
            Case Else
                myBG_ExtData.TextBorderColor = Color.DimGray
        End Select
        myBG_ExtData.Refresh()
        ' UpdateLEDStatus compares against this value, so it reflects only states that were
        ' actually applied.
        _CurrentLEDState = lState
    End Sub

    ''' <summary>
    ''' Skips a change equal to the last applied state. Because _CurrentLEDState changes only when
    ''' SetLED runs, several identical requests can still be queued before the first one applies.
    ''' </summary>
    Private Sub UpdateLEDStatus(NewState As LEDState)
        Try
            If NewState = _CurrentLEDState Then Exit Sub
            Dim d As New SetLED_Delegate(AddressOf SetLED)
            Try
                ' Always posted, even from the UI thread, so the color changes after the current
                ' message finishes. Without a handle the post fails and the request is dropped.
                Me.BeginInvoke(d, New Object() {NewState})
            Catch ex As Exception
                If ex IsNot Nothing Then
                    Dim myMsg As String = ex.Message
                End If
            End Try
        Catch ex As Exception
        End Try
    End Sub
    '
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub myBG_ExtData_MouseUp(sender As Object, e As MouseEventArgs) Handles pic_Port.MouseUp, myBG_ExtData.MouseUp
    End Sub

    ''' <summary>
    ''' Never returns Nothing, which gives the override dialog an empty array before the first data
    ''' arrives. It is also passed as ValuesProvider so the dialog can fetch fresh clones.
    ''' </summary>
    Private Function SnapshotConsoleDataFields() As String()
        Dim data = ConsoleDataFields
        If data Is Nothing Then Return New String() {}
        Return data
    End Function

    Private Sub pbx_ManualOveride_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbx_ManualOveride.Click
        ' No dialog is shown until the DLL is loaded and the stored fields exist.
        If Supported_Data_Fields Is Nothing Or Console_Data_Fields Is Nothing Then Exit Sub
        ' Manual_Data_Fields receives the live override array, not a copy, so GetConsoleDataFields
        ' reads whatever that array holds after the dialog closes.
        Dim tmpOverride = New diaExternalDataOverride() With {
            .Data_Field_Desc = Supported_Data_Fields,
            .Data_Fields = SnapshotConsoleDataFields(),
            .Manual_Data_Fields = ManualOverrideDataFields,
            .ValuesProvider = AddressOf SnapshotConsoleDataFields
        }
        ' Modal, so the notification and publish below run only after the dialog is dismissed.
        tmpOverride.ShowDialog(CType(Me, Windows.Forms.IWin32Window))
        tmpOverride.Close()
        tmpOverride.Dispose()

        ' Raised directly on the UI thread without the _DrawPending coalescing, so the host
        ' redraws with the overrides at once.
        RaiseEvent External_Data_Ready()
        ' Republishes so the shared-memory payload reflects the new overrides. The written JSON
        ' changes only if the merged values differ from the last payload written.
        If Not String.IsNullOrEmpty(myMemoryMapName) Then PublishData()
    End Sub

    Private Sub myBG_ExtData_MouseDown(sender As Object, e As MouseEventArgs) Handles myBG_ExtData.MouseDown
    End Sub

End Class
