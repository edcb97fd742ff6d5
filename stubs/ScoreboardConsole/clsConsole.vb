' Small scoreboard-console plug-in of the kind that clsDynRTD loads by reflection (the makers'
' console DLLs are outside code that cannot be had). It reads the bytes it is passed as messages
' STX (2) ... ETX (3) whose text holds the fields in AvailableDataFields order, separated by
' commas, e.g. STX "12:00,1,3,2" ETX. Each complete message updates Data_Fields and raises
' DataReady; a changed score or period raises DataEvent; a clock that starts or stops showing
' tenths (the last minute) raises ChangeDrawSpeed.
Public Class clsConsole
    Public ConsoleDescription As String = "Scoreboard console (STX clock,period,home,guest ETX)"
    Public ConsoleDLLID As String = "ScoreboardConsole.Text"
    Public ConsoleNotes As String = "Comma separated fields between STX and ETX"
    Public SerialBaudRate As Integer = 9600
    Public WrapPayloadInSTXETX As Boolean = True
    Public AvailableDataFields As String() = {"Clock", "Period", "Home Score", "Guest Score"}
    Public AvailableDataEvents As String() = {"Period Change", "Home Score Change", "Guest Score Change"}
    Public Data_Fields As String() = {"", "", "", ""}

    Public Event DataReady(Data_Fields As String())
    Public Event DataEvent(EventDescription As String)
    Public Event ChangeDrawSpeed(HighSpeed As Boolean)

    Private myMessage As New Text.StringBuilder
    Private bInMessage As Boolean = False
    Private bHighSpeed As Boolean = False

    Public Sub PassByte(bPass As Byte)
        If bPass = 2 Then
            myMessage.Clear()
            bInMessage = True
        ElseIf bPass = 3 Then
            If bInMessage Then TakeMessage(myMessage.ToString)
            bInMessage = False
        ElseIf bInMessage Then
            myMessage.Append(Chr(bPass))
        End If
    End Sub

    Private Sub TakeMessage(sMessage As String)
        Dim sParts As String() = sMessage.Split(","c)
        For i As Integer = 0 To Math.Min(sParts.Length, Data_Fields.Length) - 1
            Dim sValue As String = sParts(i).Trim
            If i > 0 AndAlso Data_Fields(i) <> "" AndAlso Data_Fields(i) <> sValue Then
                RaiseEvent DataEvent(AvailableDataEvents(i - 1))
            End If
            Data_Fields(i) = sValue
        Next
        If Data_Fields(0).Contains(".") <> bHighSpeed Then
            bHighSpeed = Not bHighSpeed
            RaiseEvent ChangeDrawSpeed(bHighSpeed)
        End If
        RaiseEvent DataReady(Data_Fields)
    End Sub
End Class
