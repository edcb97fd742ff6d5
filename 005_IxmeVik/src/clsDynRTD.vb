''' <summary>
''' Wraps a console class loaded at run time from an external assembly, so the rest of the program
''' can use it without a compile-time reference. LoadDLL must run first: it creates an instance of
''' ScoreboardConsole.clsConsole, copies its public fields into this class's members, caches its
''' PassByte method and subscribes this object's Handle methods to its events. After that, PassByte
''' pushes bytes into the loaded object, and the loaded object's events come back through the Handle
''' methods and are raised again as this class's own events. Callers therefore subscribe here, never
''' to the reflected object. oObject and miPassByte are the state that links the two directions.
''' </summary>
Public Class clsDynRTD
    ''' <summary>
    ''' Instance created by LoadDLL; Nothing until a load gets that far.
    ''' </summary>
    Dim oObject As Object
    ''' <summary>
    ''' Cached by LoadDLL so each byte passed does not repeat the reflection lookup.
    ''' </summary>
    Private miPassByte As System.Reflection.MethodInfo

    Public DataSourceDescription As String
    Private _AvailableDataFieldsDescription As String()
    Public Property AvailableDataFieldsDescription() As String()
        Get
            Return _AvailableDataFieldsDescription
        End Get
        Set(ByVal value As String())
            _AvailableDataFieldsDescription = value
        End Set
    End Property

    Private _SerialBaudRate As Integer
    Public Property SerialBaudRate As Integer
        Get
            Return _SerialBaudRate
        End Get
        Set(value As Integer)
            _SerialBaudRate = value
        End Set
    End Property

    Private _WrapPayloadInSTXETX As Boolean
    Public Property WrapPayloadInSTXETX As Boolean
        Get
            Return _WrapPayloadInSTXETX
        End Get
        Set(value As Boolean)
            _WrapPayloadInSTXETX = value
        End Set
    End Property


    Public Data_Fields As String()

    Private _AvailableDataEvents As String()
    Public Property AvailableDataEvents() As String()
        Get
            Return _AvailableDataEvents
        End Get
        Set(ByVal value As String())
            _AvailableDataEvents = value
        End Set
    End Property

    Event Data_Ready(Data_Fields As String())
    Event DataEvent(EventDescription As String)
    Event ChangeDrawSpeed(HighSpeed As Boolean)
    Public ConsoleDLLID As String = String.Empty
    Public ConsoleNotes As String = String.Empty

    Private Delegate Sub delDataEvent(EventDescription As String)
    Private Delegate Sub delDataReady(Data_Fields As String())
    Private Delegate Sub delHandleChangeDrawSpeed(HighSpeed As Boolean)

    ''' <summary>
    ''' Must stay Public with this name and signature, because LoadDLL finds it with
    ''' GetType(clsDynRTD).GetMethod and binds it to the loaded event's delegate type.
    ''' </summary>
    Public Sub HandleDataReady(Data_Fields As String())
        RaiseEvent Data_Ready(Data_Fields)
    End Sub
    Public Sub HandleDataEvent(EventDescription As String)
        RaiseEvent DataEvent(EventDescription)
    End Sub

    Public Sub HandleChangeDrawSpeed(HighSpeed As Boolean)
        RaiseEvent ChangeDrawSpeed(HighSpeed)
    End Sub

    ''' <summary>
    ''' Requires a successful LoadDLL first; otherwise miPassByte is Nothing and this call throws.
    ''' </summary>
    Public Sub PassByte(bPass As Byte)
        miPassByte.Invoke(oObject, New Object() {bPass})
    End Sub


    ''' <summary>
    ''' Returns True only when every step succeeds; any exception is logged and turns into False.
    ''' Members set before a failing step keep their new values.
    ''' </summary>
    Public Function LoadDLL(Path As String) As Boolean
        ' A blank or whitespace-only path means nothing is selected, so it returns without
        ' logging.
        If Path.Trim = "" Then Return False 'No console is selected

        Try
            If glob_FileExists(Path) = False Then
                If LOG IsNot Nothing Then LOG.AddMSG("LoadDLL->Saved path is wrong. DLL Does not exist.", True)
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

        Try
            ' If the assembly lacks this type, GetType returns Nothing and CreateInstance throws,
            ' so the Catch below returns False.
            Dim typDLL As Type = System.Reflection.Assembly.LoadFrom(Path).GetType("ScoreboardConsole.clsConsole")
            oObject = Activator.CreateInstance(typDLL)

            ' AvailableDataFields, Data_Fields, ConsoleDescription and SerialBaudRate are
            ' required: a missing field gives a Nothing FieldInfo, and the GetValue call then
            ' throws into the Catch.
            Dim fiAvailableFields As System.Reflection.FieldInfo = typDLL.GetField("AvailableDataFields")
            AvailableDataFieldsDescription = fiAvailableFields.GetValue(oObject)
            fiAvailableFields = Nothing

            Dim fiData_Fields As System.Reflection.FieldInfo = typDLL.GetField("Data_Fields")
            Data_Fields = fiData_Fields.GetValue(oObject)
            fiData_Fields = Nothing

            Dim fiDataSourceDescription As System.Reflection.FieldInfo = typDLL.GetField("ConsoleDescription")
            DataSourceDescription = fiDataSourceDescription.GetValue(oObject).ToString()
            fiDataSourceDescription = Nothing

            Dim fiBaudRate As System.Reflection.FieldInfo = typDLL.GetField("SerialBaudRate")
            SerialBaudRate = fiBaudRate.GetValue(oObject)
            fiBaudRate = Nothing

            Dim fiAvailableDataEvents As System.Reflection.FieldInfo = typDLL.GetField("AvailableDataEvents")
            If fiAvailableDataEvents IsNot Nothing Then
                AvailableDataEvents = fiAvailableDataEvents.GetValue(oObject)
            Else
                If LOG IsNot Nothing Then LOG.AddMSG("clsDynRTD.LoadDLL->DLL File does not have AvailableDataEvents Defined", False)
            End If
            fiAvailableDataEvents = Nothing

            ' There is no Nothing check here, so a DLL without PassByte still loads, and the error
            ' only appears on the first PassByte call.
            miPassByte = typDLL.GetMethod("PassByte")


            ' DataReady is mandatory: unlike DataEvent and ChangeDrawSpeed, there is no Nothing
            ' check, so a DLL without it fails the load.
            Dim einDataReady As System.Reflection.EventInfo = typDLL.GetEvent("DataReady")

            Dim DelDataReady As Type = einDataReady.EventHandlerType
            Dim handlerInfoDataReady As System.Reflection.MethodInfo = GetType(clsDynRTD).GetMethod("HandleDataReady")
            ' CreateDelegate throws if HandleDataReady's parameters do not match the DLL's event
            ' delegate, which also fails the load.
            Dim dHandlerDataReady As [Delegate] = [Delegate].CreateDelegate(DelDataReady, Me, handlerInfoDataReady)

            Dim miAddHandlerDataReady As System.Reflection.MethodInfo = einDataReady.GetAddMethod()
            ' Calling the event's add accessor is the reflection form of AddHandler, so the DLL's
            ' DataReady now calls HandleDataReady on this instance.
            miAddHandlerDataReady.Invoke(oObject, New Object() {dHandlerDataReady})

            ' Optional fields fall back to an empty string, so values from an earlier load do not
            ' carry over.
            Dim fiConsoleDLLID As System.Reflection.FieldInfo = typDLL.GetField("ConsoleDLLID")
            If fiConsoleDLLID IsNot Nothing Then
                ConsoleDLLID = fiConsoleDLLID.GetValue(oObject).ToString()
                fiConsoleDLLID = Nothing
            Else
                ConsoleDLLID = String.Empty
            End If

            Dim fiConsoleNotes As System.Reflection.FieldInfo = typDLL.GetField("ConsoleNotes")
            If fiConsoleNotes IsNot Nothing Then
                ConsoleNotes = fiConsoleNotes.GetValue(oObject).ToString()
                fiConsoleNotes = Nothing
            Else
                ConsoleNotes = String.Empty
            End If

            Dim einDataEvent As System.Reflection.EventInfo = typDLL.GetEvent("DataEvent")
            If einDataEvent IsNot Nothing Then
                Dim DelDataEvent As Type = einDataEvent.EventHandlerType
                Dim handlerInfoDataEvent As System.Reflection.MethodInfo = GetType(clsDynRTD).GetMethod("HandleDataEvent")
                Dim dHandlerDataEvent As [Delegate] = [Delegate].CreateDelegate(DelDataEvent, Me, handlerInfoDataEvent)

                Dim miAddHandlerDataEvent As System.Reflection.MethodInfo = einDataEvent.GetAddMethod()
                miAddHandlerDataEvent.Invoke(oObject, New Object() {dHandlerDataEvent})
            Else
                If LOG IsNot Nothing Then LOG.AddMSG("clsDynRTD.LoadDLL->DLL File does not have DataEvents Defined", False)
            End If

            Dim einChangeDrawSpeed As System.Reflection.EventInfo = typDLL.GetEvent("ChangeDrawSpeed")
            If einChangeDrawSpeed IsNot Nothing Then
                Dim DelChangeDrawSpeed As Type = einChangeDrawSpeed.EventHandlerType
                Dim handlerInfoChangeDrawSpeed As System.Reflection.MethodInfo = GetType(clsDynRTD).GetMethod("HandleChangeDrawSpeed")
                Dim dHandlerChangeDrawSpeed As [Delegate] = [Delegate].CreateDelegate(DelChangeDrawSpeed, Me, handlerInfoChangeDrawSpeed)

                Dim miAddHandlerChangeDrawSpeed As System.Reflection.MethodInfo = einChangeDrawSpeed.GetAddMethod()
                miAddHandlerChangeDrawSpeed.Invoke(oObject, New Object() {dHandlerChangeDrawSpeed})
            Else
                If LOG IsNot Nothing Then LOG.AddMSG("clsDynRTD.LoadDLL->DLL File does not have ChangeDrawSpeed Defined", False)
            End If

            ' If this field is missing, WrapPayloadInSTXETX keeps its current value (False on a
            ' new instance), unlike the optional strings above, which are reset.
            Dim fiWrapPayloadInSTXETX As System.Reflection.FieldInfo = typDLL.GetField("WrapPayloadInSTXETX")
            If fiWrapPayloadInSTXETX IsNot Nothing Then
                WrapPayloadInSTXETX = fiWrapPayloadInSTXETX.GetValue(oObject)
            End If
            fiWrapPayloadInSTXETX = Nothing

            Return True
        Catch ex As Exception
            ' The True flag passed to AddMSG here, as on the missing-file path, differs from the
            ' False used for missing optional members.
            If ex.Message IsNot Nothing Then
                If LOG IsNot Nothing Then LOG.AddMSG("clsDynRTD.LoadDLL->" & ex.Message.ToString, True)
            End If
            Return False
        End Try
    End Function

End Class
