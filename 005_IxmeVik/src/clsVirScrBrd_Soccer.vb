''' <summary>
''' Polls the Vir_Soccer registry key and publishes the values through DataReady. Slots 0-4 hold the
''' home stats, 5-9 the guest stats, 10 the half and 11 the clock.
''' </summary>
Public Class clsVirScrBrd_Soccer
    Dim Data_Fields(12) As String
    Public Event DataReady(ByVal Data_Fields() As String)

    ''' <summary>
    ''' Stats are read first, then the clock is advanced, then one event is raised. Handlers receive
    ''' this same array instance, which the next tick overwrites.
    ''' </summary>
    Public Sub _Tick()
        GetScoreboardData()
        GetClock()
        RaiseEvent DataReady(Data_Fields)
    End Sub

    Public Sub GetScoreboardData()
        ' Creating the key first means a first run still finds a key, and every read falls back to
        ' its default.
        Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\\Launchpad\\Vir_Soccer")
        Dim rkSBData As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\Launchpad\\Vir_Soccer", False)
        ' A missing value yields "00", so a fresh board shows zeros.
        Data_Fields(0) = rkSBData.GetValue("H_Score", "00")
        Data_Fields(1) = rkSBData.GetValue("H_Shots", "00")
        Data_Fields(2) = rkSBData.GetValue("H_Saves", "00")
        Data_Fields(3) = rkSBData.GetValue("H_CK", "00")
        Data_Fields(4) = rkSBData.GetValue("H_Fouls", "00")

        Data_Fields(5) = rkSBData.GetValue("G_Score", "00")
        Data_Fields(6) = rkSBData.GetValue("G_Shots", "00")
        Data_Fields(7) = rkSBData.GetValue("G_Saves", "00")
        Data_Fields(8) = rkSBData.GetValue("G_CK", "00")
        Data_Fields(9) = rkSBData.GetValue("G_Fouls", "00")

        Data_Fields(10) = rkSBData.GetValue("Half", "0")
    End Sub

    Public Sub GetClock()
        Dim rkSBData As Microsoft.Win32.RegistryKey = Nothing
        Dim Error_Occured As Boolean = False

        Dim ClockIsRunning, ClockIncrease As Boolean
        Dim sClkInc, sClkRunning, sClockValue As String
        Try
            rkSBData = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\Launchpad\\Vir_Soccer", True)
        Catch ex As Exception
            Error_Occured = True
        End Try
        If Error_Occured = False Then
            If Not rkSBData Is Nothing Then
                sClkRunning = ""
                sClkRunning = rkSBData.GetValue("ClockRunning", "FALSE")
                If sClkRunning <> "" Then
                    If UCase(sClkRunning) = "TRUE" Then
                        ClockIsRunning = True
                    Else
                        ClockIsRunning = False
                    End If
                End If

                sClkInc = ""
                sClkInc = rkSBData.GetValue("ClockIncrease", "FALSE")
                If sClkInc <> "" Then
                    If UCase(sClkInc) = "TRUE" Then
                        ClockIncrease = True
                    Else
                        ClockIncrease = False
                    End If
                End If

                ' The new clock value is written back on every call, so each call moves the stored
                ' clock by at most one second.
                sClockValue = rkSBData.GetValue("ClockValue", "00:00")
                If sClockValue <> "" Then
                    'werk de waarde van de scoreboard clock bij:
                    sClockValue = CalculateNewClockValue(sClockValue, ClockIsRunning, ClockIncrease)
                    Data_Fields(11) = sClockValue
                    rkSBData = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\Launchpad\\Vir_Soccer", True)
                    rkSBData.SetValue("ClockValue", sClockValue)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adding "00:" turns "mm:ss" into hours:minutes:seconds for parsing. Counting up, "12:59"
    ''' becomes "13:00", and "59:59" wraps to "00:00" because the hour is not formatted.
    ''' </summary>
    Private Function CalculateNewClockValue(ByVal CurClkVal As String, ByVal ClkRunning As Boolean, ByVal ClkIncrease As Boolean) As String
        Dim sNewClkValue As String
        If Not CurClkVal.Contains(":") Then
            sNewClkValue = "Error"
        End If
        'default.date toevoegen aan de waarde van de clock
        Dim tcur As DateTime = DateTime.Parse("00:" + CurClkVal)
        If ClkRunning = True Then
            If ClkIncrease = True Then
                tcur = tcur.AddSeconds(1)
            Else
                ' A countdown holds at "00:00" instead of wrapping to "59:59".
                If tcur.Minute = 0 And tcur.Second = 0 Then
                    sNewClkValue = tcur.ToString("mm:ss")
                    Return sNewClkValue
                Else
                    tcur = tcur.AddSeconds(-1)
                End If
            End If
        End If
        sNewClkValue = tcur.ToString("mm:ss")
        Return sNewClkValue
    End Function
End Class
