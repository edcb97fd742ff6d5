Imports Display_Settings
Imports System.Windows.Forms

''' <summary>
''' The jobs of Display_Settings against the display stand-in (stubs/winapi): the two Xvfb
''' screens and the monitor that displays.runsettings names. The stand-in keeps what a test applies, so
''' each test starts from whatever the displays show.
''' </summary>
Public Class DisplaySettingsTests
    <Fact>
    Public Sub ListsTheDisplaysAndTheirModes()
        Using Settings As New Display_Settings.Display_Settings()
            Assert.Equal(3, Settings.Displays.Length)
            Assert.StartsWith("X screen", Settings.Displays(0).MonitorName)
            Assert.Equal(1, Settings.Displays.Count(Function(D) D.Primary))
            For Each D As Display In Settings.Displays
                Assert.True(D.Attached)
                Assert.Contains(D.Modes, Function(M) M.Size = D.Size AndAlso M.BitsPerPixel = D.BitsPerPixel AndAlso M.Frequency = D.Frequency)
            Next
            Dim Modes() As Mode = Settings.Displays(0).Modes
            Assert.True(Modes(0).Size.Width >= Modes(Modes.Length - 1).Size.Width)
            Assert.Contains(Settings.Displays(0).Size, Settings.Sizes)
        End Using
    End Sub

    <Fact>
    Public Sub AppliesANewSizeDepthRateAndPosition()
        Using Settings As New Display_Settings.Display_Settings()
            Dim Index As Integer = If(Settings.PrimaryDisplayID = 0, 1, 0)
            Dim Disp As Display = Settings.Displays(Index)
            Dim NewMode As Mode = Disp.Modes.First(Function(M) M.Size <> Disp.Size AndAlso M.BitsPerPixel <> Disp.BitsPerPixel AndAlso M.Frequency <> Disp.Frequency)
            Disp.Size = NewMode.Size
            Disp.BitsPerPixel = NewMode.BitsPerPixel
            Disp.Frequency = NewMode.Frequency
            Dim NewLocation As New Point(Disp.Location.X, Disp.Location.Y + 100)
            Disp.Location = NewLocation

            Settings.UpdateSettings()

            Disp = Settings.Displays(Index)
            Assert.Equal(NewMode.Size, Disp.Size)
            Assert.Equal(NewMode.BitsPerPixel, Disp.BitsPerPixel)
            Assert.Equal(NewMode.Frequency, Disp.Frequency)
            Assert.Equal(NewLocation, Disp.Location)
        End Using
    End Sub

    <Fact>
    Public Sub SetsThePrimaryDisplay()
        Using Settings As New Display_Settings.Display_Settings()
            Dim OldPrimary As Integer = Settings.PrimaryDisplayID
            Dim NewPrimary As Integer = 1 - OldPrimary
            Settings.Displays(NewPrimary).SetPrimary()

            Settings.UpdateSettings()

            Assert.Equal(NewPrimary, Settings.PrimaryDisplayID)
            Assert.Equal(NewPrimary, Settings.PrimaryDisplayRegistryID)
            Assert.False(Settings.Displays(OldPrimary).Primary)
            Assert.Equal(Point.Empty, Settings.Displays(NewPrimary).Location)
        End Using
    End Sub

    <Fact>
    Public Sub RefusesAModeTheDisplayDoesNotList()
        Using Settings As New Display_Settings.Display_Settings()
            Dim Index As Integer = If(Settings.PrimaryDisplayID = 0, 1, 0)
            Dim Disp As Display = Settings.Displays(Index)
            Dim OldSize As Size = Disp.Size
            Dim Messages As New List(Of String)
            AddHandler Settings.DebugMSG, Sub(Message) Messages.Add(Message)
            Disp.Size = New Size(1234, 567)

            Settings.UpdateSettings()

            Assert.Contains(Messages, Function(M) M.Contains(Disp.DeviceName) AndAlso M.Contains("DISP_CHANGE_BADMODE"))
            Assert.Equal(OldSize, Settings.Displays(Index).Size)
        End Using
    End Sub

    <Fact>
    Public Sub ReportsTheRefusalInItsResult()
        Using Settings As New Display_Settings.Display_Settings()
            Settings.Displays(If(Settings.PrimaryDisplayID = 0, 1, 0)).Size = New Size(1234, 567)

            Assert.Equal(WinAPI.DisplaySetting_Results.DISP_CHANGE_BADMODE, Settings.UpdateSettings())
        End Using
    End Sub

    <Fact>
    Public Sub AppliesTheDisplaysPassed()
        Using Settings As New Display_Settings.Display_Settings()
            ' The monitor that displays.runsettings names, never the primary nor the first display.
            Dim Index As Integer = Settings.Displays.Length - 1
            Dim Disp As Display = Settings.Displays(Index)
            Dim NewMode As Mode = Disp.Modes.First(Function(M) M.Size <> Disp.Size)
            Disp.Size = NewMode.Size
            Disp.BitsPerPixel = NewMode.BitsPerPixel
            Disp.Frequency = NewMode.Frequency

            Settings.UpdateSettings(New Display() {Disp})

            Assert.Equal(NewMode.Size, Settings.Displays(Index).Size)
        End Using
    End Sub

    <Fact>
    Public Sub TheDepthBoxFollowsTheDisplayChosen()
        Using Settings As New Display_Settings.Display_Settings(), Selection As New ComboBox(), Bpp As New ComboBox()
            ' The Xvfb screen at its own size lists 24 bit, which the second monitor lacks.
            Settings.Displays(0).Size = Settings.Displays(0).Modes.First(Function(M) M.BitsPerPixel = 24).Size
            Settings.DisplaySelection = Selection
            Settings.BPPDisplay = Bpp
            Selection.SelectedIndex = 1

            Bpp.SelectedIndex = Bpp.Items.Count - 1

            Assert.Equal(Bpp.Text, Settings.Displays(1).BitsPerPixel & " bit")
        End Using
    End Sub
End Class
