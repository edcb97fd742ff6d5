Imports Microsoft.Win32
''' <summary>
''' Each tick reads the home and guest stats and the game clock from the user's registry, then
''' raises DataReady with them.
''' </summary>
Public Class clsVirScrBrd_Soccer
    Public Event DataReady(ByVal Data_Fields() As String)
    ''' <summary>
    ''' Indexes 0-11 are filled below. The same array instance is passed on every event, so a
    ''' handler that keeps it will see later ticks overwrite it.
    ''' </summary>
    Private Data_Fields(12) As String
    ''' <summary>
    ''' Stats and clock are read before the event so handlers get one consistent snapshot. GetClock
    ''' also stores the advanced clock, so every call moves a running clock one second.
    ''' </summary>
    Public Sub _Tick()
        GetScoreboardData()
        GetClock()

        RaiseEvent DataReady(Data_Fields)
    End Sub
    Public Sub GetScoreboardData()
        Dim ScoreBoardReg As RegistryKey
        ' Creating the key first means the read-only open below finds it even on first run.
        Registry.CurrentUser.CreateSubKey("Software\\Launchpad\\Vir_Soccer").Close()
        ScoreBoardReg = Registry.CurrentUser.OpenSubKey("Software\\Launchpad\\Vir_Soccer", False)
        ' Values that are missing read as "00".
        Data_Fields(0) = ScoreBoardReg.GetValue("H_Score", "00")
        Data_Fields(1) = ScoreBoardReg.GetValue("H_Shots", "00")
        Data_Fields(2) = ScoreBoardReg.GetValue("H_Saves", "00")
        Data_Fields(3) = ScoreBoardReg.GetValue("H_CK", "00")
        Data_Fields(4) = ScoreBoardReg.GetValue("H_Fouls", "00")
        Data_Fields(5) = ScoreBoardReg.GetValue("G_Score", "00")
        Data_Fields(6) = ScoreBoardReg.GetValue("G_Shots", "00")
        Data_Fields(7) = ScoreBoardReg.GetValue("G_Saves", "00")
        Data_Fields(8) = ScoreBoardReg.GetValue("G_CK", "00")
        Data_Fields(9) = ScoreBoardReg.GetValue("G_Fouls", "00")
        Data_Fields(10) = ScoreBoardReg.GetValue("Half", "0") 'This is a string, not int
        ScoreBoardReg.Close()
    End Sub

    ''' <summary>
    ''' If the key cannot be opened, this returns without touching index 11, so the previous clock
    ''' text is sent again.
    ''' </summary>
    Public Sub GetClock()
        Dim bIncrease As Boolean
        Dim bRunning As Boolean
        Dim sNewClkVal As String
        Dim sRunning As String
        Dim sIncrease As String
        Dim ClkReg As Microsoft.Win32.RegistryKey = Nothing
        Dim NoResultsFlag As Boolean = False
        Try
            'open the clock registry
            ClkReg = Registry.CurrentUser.OpenSubKey("Software\\Launchpad\\Vir_Soccer", True)
        Catch ex As Exception
            NoResultsFlag = True
        End Try
        'If we encountered an error opening the key
        If NoResultsFlag = True Then
            Return
        End If
        If ClkReg Is Nothing Then
            Return
        End If
        'Get all the current clock values
        sRunning = ""
        sRunning = ClkReg.GetValue("ClockRunning", "FALSE")
        ' Only "true" in any letter case counts as set. Any other text means false.
        If sRunning <> "" Then
            If UCase(sRunning) = "TRUE" Then
                bRunning = True
            Else
                bRunning = False
            End If
        End If
        sIncrease = ""
        sIncrease = ClkReg.GetValue("ClockIncrease", "FALSE")
        If sIncrease <> "" Then
            If UCase(sIncrease) = "TRUE" Then
                bIncrease = True
            Else
                bIncrease = False
            End If
        End If
        sNewClkVal = ClkReg.GetValue("ClockValue", "00:00")
        'Change the value
        If sNewClkVal <> "" Then
            sNewClkVal = CalculateNewClockValue(sNewClkVal, bRunning, bIncrease)
            Data_Fields(11) = sNewClkVal
            'write the value back to the registry
            ClkReg.Close()
            ClkReg = Registry.CurrentUser.OpenSubKey("Software\\Launchpad\\Vir_Soccer", True)
            ClkReg.SetValue("ClockValue", sNewClkVal)
        End If
        ClkReg.Close()
    End Sub

    ''' <summary>
    ''' The text is read as minutes:seconds, so "05:00" counting down gives "04:59", and counting
    ''' up from "59:59" gives "60:00". Text that is not minutes:seconds gives "Error", which is then
    ''' stored and keeps returning "Error" until the value is reset.
    ''' </summary>
    Private Function CalculateNewClockValue(ByVal CurClkVal As String, ByVal ClkRunning As Boolean, ByVal ClkIncrease As Boolean) As String
        If CurClkVal.Contains(":") = False Then
            Return "Error"
        End If
        Dim ClkParts() As String = CurClkVal.Split(":"c)
        Dim dCurrClockVAl As Date
        Try
            dCurrClockVAl = Date.MinValue.AddMinutes(CInt(ClkParts(0))).AddSeconds(CInt(ClkParts(1)))
        Catch ex As Exception
            Return "Error"
        End Try

        If ClkRunning = True Then
            If ClkIncrease = True Then 'We need to add a second
                dCurrClockVAl = dCurrClockVAl.AddSeconds(1)
            Else 'we need to subtract a second
                ' Counting down holds at 00:00 instead of going back a second to "59:59".
                If dCurrClockVAl = Date.MinValue Then
                    Return dCurrClockVAl.ToString("mm:ss")
                End If
                dCurrClockVAl = dCurrClockVAl.AddSeconds(-1)
            End If
        End If
        Return Format(Int((dCurrClockVAl - Date.MinValue).TotalMinutes), "00") & ":" & dCurrClockVAl.ToString("ss")
    End Function

End Class
