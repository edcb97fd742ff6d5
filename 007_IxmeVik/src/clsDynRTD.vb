''' <summary>
''' Loads a plug-in assembly from a file path at run time and bridges it by reflection. LoadDLL
''' creates an instance of a fixed type name, copies its descriptive fields into this object, keeps
''' its PassByte method, and attaches this object's Handle methods to the plug-in's DataReady event
''' and to DataEvent and ChangeDrawSpeed when present, so each of them is raised again here as this
''' class's own event. If DataReady or a required field is missing, the load fails, is logged and
''' returns False; a missing optional event or AvailableDataEvents is only logged. PassByte forwards
''' one byte and needs a successful load first.
''' </summary>
Public Class clsDynRTD
    Public DataSourceDescription As String
    Public Property AvailableDataFieldsDescription As String()
    Public Property SerialBaudRate As Integer
    Public Data_Fields As String()
    Public Property AvailableDataEvents As String()

    Public Event Data_Ready(ByVal Data_Fields() As String)
    Public Event DataEvent(ByVal EventDescription As String)
    Public Event ChangeDrawSpeed(ByVal HighSpeed As Boolean)

    Private miPassByte As System.Reflection.MethodInfo
    Private oObject As Object

    Public Sub HandleDataReady(ByVal Data_Fields() As String)
        RaiseEvent Data_Ready(Data_Fields)
    End Sub
    Public Sub HandleDataEvent(ByVal EventDescription As String)
        RaiseEvent DataEvent(EventDescription)
    End Sub
    Public Sub HandleChangeDrawSpeed(ByVal HighSpeed As Boolean)
        RaiseEvent ChangeDrawSpeed(HighSpeed)
    End Sub

    Private Delegate Sub delDataReady(ByVal Data_Fields() As String)
    Private Delegate Sub delDataEvent(ByVal EventDescription As String)
    Private Delegate Sub delHandleChangeDrawSpeed(ByVal HighSpeed As Boolean)

    Public Sub PassByte(ByVal bPass As Byte)
        Dim _args(0) As Object
        _args(0) = bPass
        miPassByte.Invoke(oObject, _args)
    End Sub

    Public Function LoadDLL(Path As String) As Boolean
        If Path.Trim = "" Then Return False
        If IO.File.Exists(Path) = False Then
            LOG.AddMSG("LoadDLL->Saved path is wrong. DLL Does not exist.", True)
            Return False
        End If

        Dim retVal As Boolean
        Try
            Dim assFile As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(Path)
            Dim tClass As Type = assFile.GetType("ScoreboardConsole.clsConsole")
            oObject = Activator.CreateInstance(tClass)

            Dim infoFields As System.Reflection.FieldInfo = tClass.GetField("AvailableDataFields")
            AvailableDataFieldsDescription = infoFields.GetValue(oObject)
            infoFields = Nothing

            infoFields = tClass.GetField("Data_Fields")
            Data_Fields = infoFields.GetValue(oObject)
            infoFields = Nothing


            infoFields = tClass.GetField("ConsoleDescription")
            DataSourceDescription = infoFields.GetValue(oObject).ToString
            infoFields = Nothing

            infoFields = tClass.GetField("SerialBaudRate")
            SerialBaudRate = infoFields.GetValue(oObject)
            infoFields = Nothing

            infoFields = tClass.GetField("AvailableDataEvents")
            If Not infoFields Is Nothing Then
                AvailableDataEvents = infoFields.GetValue(oObject)
            Else
                LOG.AddMSG("clsDynRTD.LoadDLL->DLL File does not have AvailableDataEvents Defined", False)
            End If
            infoFields = Nothing

            miPassByte = tClass.GetMethod("PassByte")


            Dim infoEventDataReady As System.Reflection.EventInfo = tClass.GetEvent("DataReady")
            Dim dgt0 As Type = infoEventDataReady.EventHandlerType
            Dim mb0 = GetType(clsDynRTD).GetMethod("HandleDataReady")
            Dim dgRaiseEvent0 As [Delegate] = [Delegate].CreateDelegate(dgt0, Me, mb0)
            Dim miAddEventListener0 As System.Reflection.MethodInfo = infoEventDataReady.GetAddMethod()
            Dim argsEventListener0() As Object = {dgRaiseEvent0}
            miAddEventListener0.Invoke(oObject, argsEventListener0)

            Dim infoEventDataEvent As System.Reflection.EventInfo = tClass.GetEvent("DataEvent")
            If Not infoEventDataEvent Is Nothing Then
                Dim dgt1 As Type = infoEventDataEvent.EventHandlerType
                Dim mb1 = GetType(clsDynRTD).GetMethod("HandleDataEvent")
                Dim dgRaiseEvent1 As [Delegate] = [Delegate].CreateDelegate(dgt1, Me, mb1)
                Dim miAddEventListener1 As System.Reflection.MethodInfo = infoEventDataEvent.GetAddMethod()
                Dim argsEventListener1() As Object = {dgRaiseEvent1}
                miAddEventListener1.Invoke(oObject, argsEventListener1)
            Else
                LOG.AddMSG("clsDynRTD.LoadDLL->DLL File does not have DataEvents Defined", False)
            End If

            Dim infoEventChangeDrawSpeed As System.Reflection.EventInfo = tClass.GetEvent("ChangeDrawSpeed")
            If Not infoEventChangeDrawSpeed Is Nothing Then
                Dim dgt2 As Type = infoEventChangeDrawSpeed.EventHandlerType
                Dim mb2 = GetType(clsDynRTD).GetMethod("HandleChangeDrawSpeed")
                Dim dgRaiseEvent2 As [Delegate] = [Delegate].CreateDelegate(dgt2, Me, mb2)
                Dim miAddEventListener2 As System.Reflection.MethodInfo = infoEventChangeDrawSpeed.GetAddMethod()
                Dim argsEventListener2() As Object = {dgRaiseEvent2}
                miAddEventListener2.Invoke(oObject, argsEventListener2)
            Else
                LOG.AddMSG("clsDynRTD.LoadDLL->DLL File does not have ChangeDrawSpeed Defined", False)
            End If

            retVal = True

        Catch ex As Exception
            If Not ex.Message Is Nothing Then LOG.AddMSG("clsDynRTD.LoadDLL->" & ex.Message.ToString, True)
            retVal = False
        End Try

        Return retVal
    End Function

End Class
