Imports System.IO
Imports System.Reflection

''' <summary>
''' Wraps one instance of the type "ScoreboardConsole.clsConsole", created by reflection from an
''' external DLL in LoadDLL. It copies that object's public fields into these members, relays its
''' events through its own events, and forwards bytes to it through PassByte.
''' </summary>
Public Class clsDynRTD

    ''' <summary>
    ''' Set from the DLL's ConsoleDescription field.
    ''' </summary>
    Public DataSourceDescription As String
    Public Property AvailableDataFieldsDescription() As String()
        Get
            Return _AvailableDataFieldsDescription
        End Get
        Set(ByVal value() As String)
            _AvailableDataFieldsDescription = value
        End Set
    End Property
    Private _AvailableDataFieldsDescription() As String
    Public Property SerialBaudRate As Integer
        Get
            Return _SerialBaudRate
        End Get
        Set(value As Integer)
            _SerialBaudRate = value
        End Set
    End Property
    Private _SerialBaudRate As Integer
    Public Property WrapPayloadInSTXETX As Boolean
        Get
            Return _WrapPayloadInSTXETX
        End Get
        Set(value As Boolean)
            _WrapPayloadInSTXETX = value
        End Set
    End Property
    Private _WrapPayloadInSTXETX As Boolean
    Public Data_Fields() As String

    Public Property AvailableDataEvents() As String()
        Get
            Return _AvailableDataEvents
        End Get
        Set(ByVal value() As String)
            _AvailableDataEvents = value
        End Set
    End Property
    Private _AvailableDataEvents() As String

    Private Delegate Sub delDataReady(ByVal Data_Fields() As String)
    ' Event declaration.
    Event Data_Ready(ByVal Data_Fields() As String)

    Private Delegate Sub delDataEvent(ByVal EventDescription As String)
    ' Event declaration.
    Event DataEvent(ByVal EventDescription As String)

    Private Delegate Sub delHandleChangeDrawSpeed(ByVal HighSpeed As Boolean)
    ' Event declaration.
    Event ChangeDrawSpeed(ByVal HighSpeed As Boolean)

    Public ConsoleDLLID As String = String.Empty
    Public ConsoleNotes As String = String.Empty

    ''' <summary>
    ''' Both stay Nothing until LoadDLL gets past its steps that set them, so PassByte before a
    ''' successful load throws a NullReferenceException.
    ''' </summary>
    Private miPassByte As MethodInfo
    Private oObject As Object

    ''' <summary>
    ''' Must stay Public with this exact name, because LoadDLL finds it with
    ''' GetType(clsDynRTD).GetMethod("HandleDataReady") and binds it to the DLL's DataReady event.
    ''' The DLL event's delegate signature must match, or CreateDelegate throws and LoadDLL returns
    ''' False.
    ''' </summary>
    Public Sub HandleDataReady(ByVal Data_Fields() As String)
        RaiseEvent Data_Ready(Data_Fields)
    End Sub

    Public Sub HandleDataEvent(ByVal EventDescription As String)
        RaiseEvent DataEvent(EventDescription)
    End Sub
    Public Sub HandleChangeDrawSpeed(ByVal HighSpeed As Boolean)
        RaiseEvent ChangeDrawSpeed(HighSpeed)
    End Sub

    ''' <summary>
    ''' Boxes the byte in a one-element argument array and calls the DLL's PassByte on the loaded
    ''' instance. If the DLL has no public PassByte, miPassByte is Nothing and this throws.
    ''' </summary>
    Public Sub PassByte(ByVal bPass As Byte)
        miPassByte.Invoke(oObject, New Object() {bPass})
    End Sub

    ''' <summary>
    ''' Returns True only when every required member is found. The type, AvailableDataFields,
    ''' Data_Fields, ConsoleDescription, SerialBaudRate and the DataReady event are required,
    ''' because a missing one yields Nothing and the exception is caught, logged and turned into
    ''' False. Members assigned before the failing step keep their new values.
    ''' </summary>
    Public Function LoadDLL(ByVal Path As String) As Boolean

        ' A blank or whitespace-only path returns False without writing a log entry.
        If Path.Trim = "" Then Return False
        'Load external DLL assembly into project at runtime
        If Not File.Exists(Path) Then
            LOG.AddMSG("LoadDLL->Saved path is wrong. DLL Does not exist.", True)
            Return False
        End If

        Try

            ' GetType returns Nothing when the type name is absent, so CreateInstance then throws
            ' inside the Try.
            Dim typDLL As Type = System.Reflection.Assembly.LoadFrom(Path).GetType("ScoreboardConsole.clsConsole")
            oObject = Activator.CreateInstance(typDLL)

            Dim fi As FieldInfo = typDLL.GetField("AvailableDataFields")
            ' Converts the Object implicitly; a field of another type throws InvalidCastException,
            ' which is caught below.
            AvailableDataFieldsDescription = fi.GetValue(oObject)
            fi = Nothing

            Dim fi2 As FieldInfo = typDLL.GetField("Data_Fields")
            Data_Fields = fi2.GetValue(oObject)
            fi2 = Nothing

            Dim fi3 As FieldInfo = typDLL.GetField("ConsoleDescription")
            DataSourceDescription = fi3.GetValue(oObject).ToString()
            fi3 = Nothing

            Dim fi4 As FieldInfo = typDLL.GetField("SerialBaudRate")
            SerialBaudRate = fi4.GetValue(oObject)
            fi4 = Nothing

            Dim fi6 As FieldInfo = typDLL.GetField("AvailableDataEvents")
            ' Optional: when absent, AvailableDataEvents keeps whatever value it already had.
            If Not fi6 Is Nothing Then
                AvailableDataEvents = fi6.GetValue(oObject)
            Else
                LOG.AddMSG("clsDynRTD.LoadDLL->DLL File does not have AvailableDataEvents Defined", False)
            End If
            fi6 = Nothing

            ' Not checked here, so a DLL without PassByte still loads successfully.
            miPassByte = typDLL.GetMethod("PassByte")


            'Connect DataReady Event
            Dim EI As EventInfo = typDLL.GetEvent("DataReady")
            ' DataReady is required: if GetEvent returns Nothing, this line throws and LoadDLL
            ' returns False.
            Dim HandlerType As Type = EI.EventHandlerType
            Dim MI As MethodInfo = GetType(clsDynRTD).GetMethod("HandleDataReady")
            Dim handler As [Delegate] = [Delegate].CreateDelegate(HandlerType, Me, MI)
            ' Invoking the event's add accessor on the DLL instance has the same effect as
            ' AddHandler, with Me as the delegate's target.
            Dim AddHandlerMethod As MethodInfo = EI.GetAddMethod()
            Dim args(0) As Object
            args(0) = handler
            AddHandlerMethod.Invoke(oObject, args)

            Dim fi7 As FieldInfo = typDLL.GetField("ConsoleDLLID")
            ' Unlike AvailableDataEvents, this resets to empty when the field is missing. A field
            ' that exists but holds Nothing makes ToString throw, and the load fails.
            If Not fi7 Is Nothing Then
                ConsoleDLLID = fi7.GetValue(oObject).ToString
                fi7 = Nothing
            Else
                ConsoleDLLID = String.Empty
            End If

            Dim fi8 As FieldInfo = typDLL.GetField("ConsoleNotes")
            If Not fi8 Is Nothing Then
                ConsoleNotes = fi8.GetValue(oObject).ToString
                fi8 = Nothing
            Else
                ConsoleNotes = String.Empty
            End If

            'Connect DataEvent Event
            Dim EI2 As EventInfo = typDLL.GetEvent("DataEvent")
            ' Optional event, wired the same way as DataReady but only logged when missing.
            If Not EI2 Is Nothing Then
                Dim HandlerType2 As Type = EI2.EventHandlerType
                Dim MI2 As MethodInfo = GetType(clsDynRTD).GetMethod("HandleDataEvent")
                Dim handler2 As [Delegate] = [Delegate].CreateDelegate(HandlerType2, Me, MI2)
                Dim AddHandlerMethod2 As MethodInfo = EI2.GetAddMethod()
                Dim args2(0) As Object
                args2(0) = handler2
                AddHandlerMethod2.Invoke(oObject, args2)
            Else
                LOG.AddMSG("clsDynRTD.LoadDLL->DLL File does not have DataEvents Defined", False)
            End If

            'Connect ChangeDrawSpeed Event
            Dim EI3 As EventInfo = typDLL.GetEvent("ChangeDrawSpeed")
            If Not EI3 Is Nothing Then
                Dim HandlerType3 As Type = EI3.EventHandlerType
                Dim MI3 As MethodInfo = GetType(clsDynRTD).GetMethod("HandleChangeDrawSpeed")
                Dim handler3 As [Delegate] = [Delegate].CreateDelegate(HandlerType3, Me, MI3)
                Dim AddHandlerMethod3 As MethodInfo = EI3.GetAddMethod()
                Dim args3(0) As Object
                args3(0) = handler3
                AddHandlerMethod3.Invoke(oObject, args3)
            Else
                LOG.AddMSG("clsDynRTD.LoadDLL->DLL File does not have ChangeDrawSpeed Defined", False)
            End If

            Dim fi5 As FieldInfo = typDLL.GetField("WrapPayloadInSTXETX")
            ' When absent, the previous value is kept, which is False on a new instance.
            If Not fi5 Is Nothing Then
                WrapPayloadInSTXETX = fi5.GetValue(oObject)
            End If
            fi5 = Nothing

            Return True
        Catch ex As Exception
            ' Every caught failure is logged with the exception message and reported as False.
            If Not ex.Message Is Nothing Then LOG.AddMSG("clsDynRTD.LoadDLL->" + ex.Message.ToString, True)
            Return False
        End Try

    End Function

End Class
