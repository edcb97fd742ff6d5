''' <summary>
''' Runs ScalerControl.exe as the scaler's users do, against the CorioScaler stand-in on 127.0.0.1.
''' </summary>
Public Class ScalerControlTests

    ''' <summary>
    ''' Runs ScalerControl.exe with one argument (quoted as one) in a fresh folder, where its log
    ''' C:\TVone_API_Log.txt lands, and returns what it printed.
    ''' </summary>
    Private Shared Function RunScalerControl(ByVal sArg As String) As String
        Dim sDir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString)
        Directory.CreateDirectory(Path.Combine(sDir, "C:"))
        Dim psi As New ProcessStartInfo(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ScalerControl.exe"), """" & sArg & """") With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = sDir}
        Using p As Process = Process.Start(psi)
            ' Standard output is read to its end before WaitForExit, so the child never blocks on
            ' a full redirected pipe while the test waits for it to exit.
            Dim sOut As String = p.StandardOutput.ReadToEnd
            p.WaitForExit()
            Return sOut
        End Using
    End Function

    Private Shared Function StartScaler() As CorioScaler.CorioScaler
        ' Every test passes admin and adminpw in its JSON. Window1's starting placement, reported
        ' as "960,540,1920,1080", is what the other tests treat as the untouched state.
        Dim scaler As New CorioScaler.CorioScaler(10001, 80, "admin", "adminpw")
        scaler.AddWindow("Window1", 960, 540, 1920, 1080)
        scaler.Start()
        Return scaler
    End Function

    <Fact>
    Public Sub MovesTheWindowGivenInTheJsonArgument()
        Dim scaler = StartScaler()
        Try
            RunScalerControl("{'IP':'127.0.0.1','WindowName':'Window1','sUsername':'admin','sPassword':'adminpw','sX':'100','sY':'0','sWidth':'320','sHeight':'180'}")
            ' The expected 260,90 is the given corner plus half the size (100+160, 0+90). This
            ' matches Window1 being added at 960,540 for a 1920x1080 window.
            Assert.Equal("260,90,320,180", scaler.WindowPlace("Window1"))
        Finally
            scaler.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub LoadsThePresetTheMainProgramNames()
        Dim scaler = StartScaler()
        Try
            ' Re-adding Window1 moves it off its starting placement, so the poll below passes only
            ' once the preset request has put it back.
            scaler.AddWindow("Window1", 320, 180, 640, 360)
            RunScalerControl("{'ip':'127.0.0.1','pset':'1','screen':'1','sUsername':'admin','sPassword':'adminpw','manu':'tvone','model':'c3'}")
            ' ScalerControl does not wait for the scaler's answer to the preset request.
            Dim sw As Stopwatch = Stopwatch.StartNew
            ' The loop polls every 50 ms for up to 3 seconds; on timeout it falls through to the
            ' assertion, which reports the actual placement.
            While scaler.WindowPlace("Window1") <> "960,540,1920,1080" AndAlso sw.ElapsedMilliseconds < 3000
                Threading.Thread.Sleep(50)
            End While
            Assert.Equal("960,540,1920,1080", scaler.WindowPlace("Window1"))
        Finally
            scaler.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub LeavesTheWindowWhenTheLoginIsRefused()
        Dim scaler = StartScaler()
        Try
            RunScalerControl("{'IP':'127.0.0.1','WindowName':'Window1','sUsername':'admin','sPassword':'wrong','sX':'100','sY':'0','sWidth':'320','sHeight':'180'}")
            ' A refused login must leave Window1 at the placement StartScaler gave it.
            Assert.Equal("960,540,1920,1080", scaler.WindowPlace("Window1"))
        Finally
            scaler.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub EndsWhenTheScalerIsOffline()
        ' No scaler is started here, so nothing answers on 127.0.0.1.
        Dim sOut As String = RunScalerControl("{'IP':'127.0.0.1','WindowName':'Window1','sUsername':'admin','sPassword':'adminpw','sX':'100','sY':'0','sWidth':'320','sHeight':'180'}")
        Assert.Contains("END", sOut)
    End Sub

    <Fact>
    Public Sub PrintsItsUsageForAnArgumentWithoutJson()
        Dim sOut As String = RunScalerControl("Window1")
        Assert.Contains("Missing or improperly formatted arguments", sOut)
        ' The usage text includes an example JSON argument, checked here by one of its pairs.
        Assert.Contains("'sX':'100'", sOut)
    End Sub
End Class
