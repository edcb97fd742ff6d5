Imports Microsoft.Win32

''' <summary>
''' Reads soccer scoreboard values from the Vir_Soccer registry key under the current user into one
''' shared array. On each call it also advances the stored game clock by one second while the clock
''' runs.
''' </summary>
Public Class clsVirScrBrd_Soccer
#Region "EventDefs"
    Public Delegate Sub DataReadyEventHandler(ByVal Data_Fields() As String)
#End Region

#Region "Events"

    Public Event DataReady As DataReadyEventHandler
#End Region
    ''' <summary>
    ''' Thirteen slots (0 to 12) are reused on every tick: 0-4 hold the H_ values, 5-9 the G_
    ''' values, 10 holds Half and 11 the clock.
    ''' </summary>
    Dim Data_Fields(12) As String
    ''' <summary>
    ''' Raises DataReady with the same array instance each time, so subscribers see its contents
    ''' change on the next tick.
    ''' </summary>
    Public Sub _Tick()
        GetScoreboardData()
        GetClock()
        RaiseEvent DataReady(Data_Fields)
    End Sub
    Public Sub GetScoreboardData()


        ' Creating the key first means the OpenSubKey below finds it. Missing values then fall
        ' back to "00", or "0" for Half.
        Registry.CurrentUser.CreateSubKey("Software\\Launchpad\\Vir_Soccer").Close()
        Dim rkSBData As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\\Launchpad\\Vir_Soccer", False)
        Data_Fields(0) = CStr(rkSBData.GetValue("H_Score", "00"))
        Data_Fields(1) = CStr(rkSBData.GetValue("H_Shots", "00"))
        Data_Fields(2) = CStr(rkSBData.GetValue("H_Saves", "00"))
        Data_Fields(3) = CStr(rkSBData.GetValue("H_CK", "00"))
        Data_Fields(4) = CStr(rkSBData.GetValue("H_Fouls", "00"))
        Data_Fields(5) = CStr(rkSBData.GetValue("G_Score", "00"))
        Data_Fields(6) = CStr(rkSBData.GetValue("G_Shots", "00"))
        Data_Fields(7) = CStr(rkSBData.GetValue("G_Saves", "00"))
        Data_Fields(8) = CStr(rkSBData.GetValue("G_CK", "00"))
        Data_Fields(9) = CStr(rkSBData.GetValue("G_Fouls", "00"))
        Data_Fields(10) = CStr(rkSBData.GetValue("Half", "0"))
        rkSBData.Close()


    End Sub

    Public Sub GetClock()
        Dim bRunning As Boolean
        Dim bIncrease As Boolean
        Dim ClockVal As String

        Dim KeyVirScrBrd As Microsoft.Win32.RegistryKey = Nothing
        Dim bErr As Boolean = False
        Try
            ' The key is opened writable because the advanced clock is written back. If it cannot
            ' be opened or is missing, slot 11 keeps its previous value.
            KeyVirScrBrd = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\Launchpad\\Vir_Soccer", True)
        Catch
            bErr = True
        End Try
        If bErr Then
            Exit Sub
        End If
        If KeyVirScrBrd Is Nothing Then
            Exit Sub
        End If
        Dim sTemp As String = ""
        sTemp = CStr(KeyVirScrBrd.GetValue("ClockRunning", "FALSE"))
        If sTemp <> "" Then
            ' The comparison is case-insensitive, and any other text counts as False.
            If UCase(sTemp) = "TRUE" Then
                bRunning = True
            Else
                bRunning = False
            End If
        End If
        sTemp = ""
        sTemp = CStr(KeyVirScrBrd.GetValue("ClockIncrease", "FALSE"))
        If sTemp <> "" Then
            If UCase(sTemp) = "TRUE" Then
                bIncrease = True
            Else
                bIncrease = False
            End If
        End If

        ClockVal = CStr(KeyVirScrBrd.GetValue("ClockValue", "00:00"))
        If ClockVal <> "" Then
            ClockVal = CalculateNewClockValue(ClockVal, bRunning, bIncrease)
            Data_Fields(11) = ClockVal
            KeyVirScrBrd.Close()
            ' The key is reopened before writing. The stored value becomes the start point for the
            ' next call, so each call moves a running clock one second.
            KeyVirScrBrd = Registry.CurrentUser.OpenSubKey("Software\\Launchpad\\Vir_Soccer", True)
            KeyVirScrBrd.SetValue("ClockValue", ClockVal)
        End If
        KeyVirScrBrd.Close()


    End Sub
    ''' <summary>
    ''' Parses "mm:ss" as an offset from Date.MinValue, so minutes may exceed 59: "90:05" counting
    ''' up gives "90:06". A missing colon, non-numeric parts or negative parts give "Error".
    ''' </summary>
    Private Function CalculateNewClockValue(ByVal CurClkVal As String, ByVal ClkRunning As Boolean, _
                                            ByVal ClkIncrease As Boolean) As String

        Dim NewClock As Date
        If CurClkVal.Contains(":") = False Then
            Return "Error"
        End If
        Dim ClkParts() As String = CurClkVal.Split(":"c)
        Try
            NewClock = Date.MinValue.AddMinutes(CInt(ClkParts(0))).AddSeconds(CInt(ClkParts(1)))
        Catch ex As Exception
            Return "Error"
        End Try
        If ClkRunning Then
            If ClkIncrease Then
                NewClock = NewClock.AddSeconds(1)
            Else
                ' Counting down stops at "00:00" here, because subtracting below Date.MinValue
                ' would throw.
                If NewClock = Date.MinValue Then
                    Return NewClock.ToString("mm:ss")
                Else
                    NewClock = NewClock.AddSeconds(-1)
                End If
            End If
        End If
        ' Minutes are the whole total minutes, padded to two digits. "09:59" counting up becomes
        ' "10:00", and a clock over 99 minutes shows three digits.
        Return Format(Int((NewClock - Date.MinValue).TotalMinutes), "00") & ":" & NewClock.ToString("ss")


    End Function
End Class
