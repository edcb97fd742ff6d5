''' <summary>
''' Saves output settings and reads them back into a fresh object to show the values survive, reads
''' settings with no file present to get the defaults, and checks that the camel-case name converter
''' keeps an apostrophe in a last name.
''' </summary>
Public Class GlobalsTests

    ''' <summary>
    ''' Each call makes a new, uniquely named folder under the temp path and sets it as the clip
    ''' directory, so a test starts without a settings file from an earlier one.
    ''' </summary>
    Private Function NewClipDirectory() As String
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "globtest_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(sDir)
        glob_ProgramSettings.ClipDirectory = sDir
        Return sDir
    End Function

    <Fact>
    Public Sub OutputSettingsWrittenThenReadGiveTheSame()
        NewClipDirectory()
        glob_OutputSettings = New clsOutputs
        glob_OutputSettings.SDI_2.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Keying_External
        glob_OutputSettings.SDI_2.CapID = 7
        glob_OutputSettings.NDI_3_Enabled = True
        glob_OutputSettings.NDI_3_CurrentFormat = 5
        SaveGlobOutputSettingsFile()

        ' Replaced before the read, so the asserted values can come only from the saved file.
        glob_OutputSettings = New clsOutputs
        Assert.True(Read_OutputSettings())
        Assert.Equal(clsOutputs.SDIOutput.SDI_Modes.Keying_External, glob_OutputSettings.SDI_2.Current_MODE)
        Assert.Equal(7, glob_OutputSettings.SDI_2.CapID)
        Assert.True(glob_OutputSettings.NDI_3_Enabled)
        Assert.Equal(5, glob_OutputSettings.NDI_3_CurrentFormat)
        Assert.Equal(8, glob_OutputSettings.SupportedNDIFormats.Length)
    End Sub

    <Fact>
    Public Sub MissingOutputSettingsFileGivesTheDefaults()
        NewClipDirectory()
        ' Non-default values are set first, so the assertions show that the read reset them rather
        ' than leaving them as they were.
        glob_OutputSettings.SDI_1.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.None
        glob_OutputSettings.NDI_1_CurrentFormat = 2

        Assert.True(Read_OutputSettings())
        Assert.Equal(clsOutputs.SDIOutput.SDI_Modes.Inline, glob_OutputSettings.SDI_1.Current_MODE)
        Assert.Equal(-1, glob_OutputSettings.NDI_1_CurrentFormat)
    End Sub

    ' A name without a comma keeps the apostrophe of its last name, as the comma forms do.
    <Fact>
    Public Sub NameWithoutACommaKeepsTheApostropheOfItsLastName()
        Dim sName As String = "JOHN O'NEIL"
        Dim sLast As String = ""
        Dim sFirst As String = ""
        glob_ConvertToCamelCase(sName, sLast, sFirst)
        Assert.Equal("John O'Neil", sName)
        Assert.Equal("O'Neil", sLast)
    End Sub
End Class
