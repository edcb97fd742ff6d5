''' <summary>
''' Builds a soccer scoreboard snapshot from values stored under one current-user registry key and
''' raises it as a string array on each _Tick. _Tick first copies the count fields, then advances
''' the stored clock by one second while it is running and writes the new value back, so the
''' registry holds the clock's state between ticks. Because the array is a field, DataReady handlers
''' receive the same instance every time, and the next tick overwrites it.
''' </summary>
Public Class clsVirScrBrd_Soccer
    ''' <summary>
    ''' There are thirteen slots, 0 to 12: slots 0 to 4 hold the H_ values, 5 to 9 the G_ values, 10
    ''' holds Half, and 11 holds the clock.
    ''' </summary>
    Dim Data_Fields(12) As String
    Public Event DataReady(ByVal Data_Fields() As String)

    ''' <summary>
    ''' The fields are filled and the clock advanced before DataReady, so handlers get the values
    ''' for this tick.
    ''' </summary>
    Public Sub _Tick()
        GetScoreboardData()
        GetClock()
        RaiseEvent DataReady(Data_Fields)
    End Sub

    Public Sub GetScoreboardData()
        ' Creating the key first lets the read-only open below find a key even on a fresh profile.
        ' A missing value falls back to "00", or to "0" for Half.
        Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\\Launchpad\\Vir_Soccer").Close()
        Dim rkSBData As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\Launchpad\\Vir_Soccer", False)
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
        rkSBData.Close()
    End Sub

    ''' <summary>
    ''' With ClockRunning set to "TRUE" in any letter case, each call moves ClockValue by one second
    ''' and stores it, so the shown clock keeps real time only when this runs once a second. A
    ''' missing key or an empty ClockValue leaves slot 11 unchanged.
    ''' </summary>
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

                sClockValue = rkSBData.GetValue("ClockValue", "00:00")
                If sClockValue <> "" Then
                    'werk de waarde van de scoreboard clock bij:
                    sClockValue = CalculateNewClockValue(sClockValue, ClockIsRunning, ClockIncrease)
                    Data_Fields(11) = sClockValue
                    rkSBData.Close()
                    rkSBData = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\Launchpad\\Vir_Soccer", True)
                    rkSBData.SetValue("ClockValue", sClockValue)
                End If
                rkSBData.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The "mm:ss" value is read as minutes and seconds. Counting up, "12:59"
    ''' becomes "13:00", and "59:59" becomes "60:00".
    ''' </summary>
    Private Function CalculateNewClockValue(ByVal CurClkVal As String, ByVal ClkRunning As Boolean, ByVal ClkIncrease As Boolean) As String
        ' Both sides of the colon must parse as integers, or Integer.Parse throws. A value with no
        ' colon becomes "Error", which is written back and stays "Error" on later ticks because it
        ' still has no colon.
        Dim sNewClkValue As String
        If Not CurClkVal.Contains(":") Then
            sNewClkValue = "Error"
            Return sNewClkValue
        End If
        'default.date toevoegen aan de waarde van de clock
        Dim parts() As String = CurClkVal.Split(":"c)
        ' The time is held as an offset from DateTime.MinValue, so "05:00" counting down is 300 −
        ' 1 = 299 seconds, shown as "04:59".
        Dim tcur As DateTime = DateTime.MinValue.AddMinutes(Integer.Parse(parts(0))).AddSeconds(Integer.Parse(parts(1)))
        If ClkRunning = True Then
            If ClkIncrease = True Then
                tcur = tcur.AddSeconds(1)
            Else
                ' A countdown holds at "00:00" instead of going below zero.
                If tcur = DateTime.MinValue Then
                    sNewClkValue = FormatClock(tcur)
                    Return sNewClkValue
                Else
                    tcur = tcur.AddSeconds(-1)
                End If
            End If
        End If
        sNewClkValue = FormatClock(tcur)
        Return sNewClkValue
    End Function

    ''' <summary>
    ''' Minutes are the whole elapsed minutes and are not capped at 59, so 3725 seconds gives
    ''' "62:05".
    ''' </summary>
    Private Function FormatClock(ByVal t As DateTime) As String
        Dim span As TimeSpan = t - DateTime.MinValue
        Return CInt(Math.Floor(span.TotalMinutes)).ToString("00") & ":" & span.Seconds.ToString("00")
    End Function
End Class
