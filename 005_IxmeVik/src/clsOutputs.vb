''' <summary>
''' Holds the settings for four SDI ports and four NDI outputs, and turns the detected capture card
''' family into per-port output and input device names. AssignDecklinkOutputDevices and
''' AssignDecklinkInputDevices each pick a GEN1, GEN2 or GEN3 routine with the same substring test
''' on the device name. Each routine reads every port's Current_MODE, and in GEN1 its CapID, then
''' writes device names. Some routines force a partner port's mode to None, and that change stays on
''' the shared SDIOutput objects. The order of the two Assign calls therefore changes what the
''' second one sees. The constructor fills SupportedNDIFormats with a fixed list of eight formats.
''' </summary>
<Serializable()>
Public Class clsOutputs

    Private _GFX As Boolean = True

    Public SDI_1 As New SDIOutput
    Public SDI_2 As New SDIOutput
    Public SDI_3 As New SDIOutput
    Public SDI_4 As New SDIOutput

    ''' <summary>
    ''' XmlIgnore keeps this and the next two fields out of XML output, so after loading they hold
    ''' their initial values until the Assign methods run again. Nothing in this class sets
    ''' IsCardInstalled back to False.
    ''' </summary>
    <Xml.Serialization.XmlIgnore>
    Public IsCardInstalled As Boolean = False
    ''' <summary>
    ''' Set True by every input routine that gives a port an Inline input name. Only the GEN3
    ''' OutputOnly8K branch sets it back to False, so a True from an earlier call otherwise
    ''' persists.
    ''' </summary>
    <Xml.Serialization.XmlIgnore>
    Public AreAnyDevicesIn_InLineMode As Boolean = False
    ''' <summary>
    ''' Stores list of all available Decklink SDI devices
    ''' </summary>
    <Xml.Serialization.XmlIgnore>
    Public lstAvailableInputDeviceNames As New List(Of String)

    Public Property GFX As Boolean
        Get
            Return _GFX
        End Get
        Set(value As Boolean)
            _GFX = value
        End Set
    End Property

    ''' <summary>
    ''' Per-port state. A new port starts in Inline mode with CapID -1 and empty device names, and
    ''' the configuration routines below rewrite only the names their branches reach.
    ''' </summary>
    Public Class SDIOutput

        Public Enum SDI_Modes
            None = 0
            Inline = 1
            Keying_Internal = 2
            Keying_External = 3
            OutputOnly8K = 4
        End Enum
        Private _SDI_Mode As SDI_Modes = SDI_Modes.Inline
        Public Property Current_MODE As SDI_Modes
            Get
                Return _SDI_Mode
            End Get
            Set(value As SDI_Modes)
                _SDI_Mode = value
            End Set
        End Property

        ''' <summary>
        ''' -1 means no capture ID. GEN1 routines treat any value above -1 as assigned, and GEN2 and
        ''' GEN3 never read it.
        ''' </summary>
        Private _SDICID As Integer = -1
        Public Property CapID As Integer
            Get
                Return _SDICID
            End Get
            Set(value As Integer)
                _SDICID = value
            End Set
        End Property

        Private OutName As String = ""
        Private InName As String = ""
        Public Property Output_DeviceName() As String
            Get
                Return OutName
            End Get
            Set(value As String)
                OutName = value
            End Set
        End Property
        Public Property Input_DeviceName() As String
            Get
                Return InName
            End Get
            Set(value As String)
                InName = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Returns False only for a null or empty name. A name that matches no family still returns
    ''' True and leaves every port and IsCardInstalled unchanged.
    ''' </summary>
    Public Function AssignDecklinkOutputDevices(ByVal sDeviceName As String) As Boolean
        If String.IsNullOrEmpty(sDeviceName) Then LOG.AddMSG("AssignDecklinkOutputDevices Passed EMPTY DeviceName", True) : Return False

        ' The tests run in order on the lower-cased name, so a name containing both "sdi" and
        ' "quad" takes the GEN1 path. For example, "DeckLink 8K Pro" lowers to "decklink 8k pro",
        ' which fails the first two tests and reaches GEN3.
        If sDeviceName.ToLower.Contains("sdi") Then
            LOG.AddMSG("AssignDecklinkOutputDevices: Configure GEN 1 Decklink Name " & sDeviceName, False)
            IsCardInstalled = True : GEN1_Configure_SDIOutputs()
        ElseIf sDeviceName.ToLower.Contains("quad") Then
            LOG.AddMSG("AssignDecklinkOutputDevices: Configure GEN 2 Decklink Name " & sDeviceName, False)
            IsCardInstalled = True : GEN2_Configure_SDIOutputs()
        ElseIf sDeviceName.ToLower.Contains("8k") Then
            IsCardInstalled = True
            LOG.AddMSG("AssignDecklinkOutputDevices: Configure GEN 3 Decklink Name " & sDeviceName, False)
            GEN3_Configure_SDIOutputs()
        End If

        Return True
    End Function

    ''' <summary>
    ''' Only ports 1 and 3 can get an output name on GEN1; ports 2 and 4 are always cleared at the
    ''' end. A port in None mode is skipped, and whatever output name it already had stays.
    ''' </summary>
    Private Sub GEN1_Configure_SDIOutputs()
        If LOG IsNot Nothing Then LOG.AddMSG("Configure SDI Outputs : GEN 1 SDI", False)
        If SDI_1.Current_MODE <> SDIOutput.SDI_Modes.None Then
            If SDI_1.CapID > -1 Then
                SDI_1.Output_DeviceName = "Decklink SDI (1)"
                ' External keying on port 1 disables its partner port 2. Port 3 and port 4 are
                ' paired the same way below.
                If SDI_1.Current_MODE = SDIOutput.SDI_Modes.Keying_External Then
                    SDI_2.Current_MODE = SDIOutput.SDI_Modes.None
                End If
            Else
                ' An active port without a capture ID loses its output name.
                SDI_1.Output_DeviceName = ""
            End If
        End If

        If SDI_3.Current_MODE <> SDIOutput.SDI_Modes.None Then
            If SDI_3.CapID > -1 Then
                SDI_3.Output_DeviceName = "Decklink SDI (3)"
                If SDI_3.Current_MODE = SDIOutput.SDI_Modes.Keying_External Then
                    SDI_4.Current_MODE = SDIOutput.SDI_Modes.None
                End If
            Else
                SDI_3.Output_DeviceName = ""
            End If
        End If
        SDI_2.Output_DeviceName = ""
        SDI_4.Output_DeviceName = ""
    End Sub
    ''' <summary>
    ''' Every active port gets a name, and a None port is cleared. An Inline port uses the connector
    ''' four above its port number, so port 3 Inline maps to "Decklink Quad (7)". Any other active
    ''' mode uses the same number as the port, so port 3 maps to "Decklink Quad (3)".
    ''' </summary>
    Private Sub GEN2_Configure_SDIOutputs()
        If SDI_1.Current_MODE <> SDIOutput.SDI_Modes.None Then
            If SDI_1.Current_MODE = SDIOutput.SDI_Modes.Inline Then
                SDI_1.Output_DeviceName = "Decklink Quad (5)"
            Else
                SDI_1.Output_DeviceName = "Decklink Quad (1)"
            End If
        Else
            SDI_1.Output_DeviceName = ""
        End If
        If SDI_2.Current_MODE <> SDIOutput.SDI_Modes.None Then
            If SDI_2.Current_MODE = SDIOutput.SDI_Modes.Inline Then
                SDI_2.Output_DeviceName = "Decklink Quad (6)"
            Else
                SDI_2.Output_DeviceName = "Decklink Quad (2)"
            End If
        Else
            SDI_2.Output_DeviceName = ""
        End If
        If SDI_3.Current_MODE <> SDIOutput.SDI_Modes.None Then
            If SDI_3.Current_MODE = SDIOutput.SDI_Modes.Inline Then
                SDI_3.Output_DeviceName = "Decklink Quad (7)"
            Else
                SDI_3.Output_DeviceName = "Decklink Quad (3)"
            End If
        Else
            SDI_3.Output_DeviceName = ""
        End If
        If SDI_4.Current_MODE <> SDIOutput.SDI_Modes.None Then
            If SDI_4.Current_MODE = SDIOutput.SDI_Modes.Inline Then
                SDI_4.Output_DeviceName = "Decklink Quad (8)"
            Else
                SDI_4.Output_DeviceName = "Decklink Quad (4)"
            End If
        Else
            SDI_4.Output_DeviceName = ""
        End If
    End Sub
    ''' <summary>
    ''' All four names are cleared first, so ports 1 and 3 always end with no output name. Only
    ''' ports 2 and 4 can be assigned one.
    ''' </summary>
    Private Sub GEN3_Configure_SDIOutputs()
        SDI_1.Output_DeviceName = String.Empty
        SDI_2.Output_DeviceName = String.Empty
        SDI_3.Output_DeviceName = String.Empty
        SDI_4.Output_DeviceName = String.Empty
        LOG.AddMSG("GEN3_Configure_SDIOutputs: SDI_2.Current_MODE = " & SDI_2.Current_MODE.ToString, False)
        If SDI_2.Current_MODE <> SDIOutput.SDI_Modes.None Then
            ' Keying on port 2 takes connector (1) and disables port 1. Inline takes connector
            ' (3).
            If SDI_2.Current_MODE = SDIOutput.SDI_Modes.Keying_Internal Or SDI_2.Current_MODE = SDIOutput.SDI_Modes.Keying_External Then
                SDI_2.Output_DeviceName = "DeckLink 8K Pro (1)"
                SDI_1.Current_MODE = SDIOutput.SDI_Modes.None
                SDI_1.Output_DeviceName = ""
                LOG.AddMSG("GEN3_Configure_SDIOutputs: Keying SDI 2 = " & SDI_2.Output_DeviceName, False)
                LOG.AddMSG("GEN3_Configure_SDIOutputs: Keying SDI 1 (Not Used) = " & SDI_1.Output_DeviceName, False)
            ElseIf SDI_2.Current_MODE = SDIOutput.SDI_Modes.Inline Then
                SDI_2.Output_DeviceName = "DeckLink 8K Pro (3)"
                LOG.AddMSG("GEN3_Configure_SDIOutputs: InLine SDI 2 = " & SDI_2.Output_DeviceName, False)
            ElseIf SDI_2.Current_MODE = SDIOutput.SDI_Modes.OutputOnly8K Then
                LOG.AddMSG("GEN3_Configure_SDIOutputs: SDI 2 in 8K Output only Mode", False)
                SDI_2.Output_DeviceName = "DeckLink 8K Pro (1)"
                LOG.AddMSG("GEN3_Configure_SDIOutputs: 8K Output using SDI 2 = " & SDI_2.Output_DeviceName, False)
            End If
        Else
            LOG.AddMSG("GEN3_Configure_SDIOutputs: SDI_2 Mode NONE. Remove Device Name", False)
            SDI_2.Output_DeviceName = ""
        End If

        LOG.AddMSG("GEN3_Configure_SDIOutputs: SDI_4.Current_MODE = " & SDI_4.Current_MODE.ToString, False)
        If SDI_4.Current_MODE <> SDIOutput.SDI_Modes.None Then
            ' Keying on port 4 takes connector (2), disables port 3 and also clears port 3's input
            ' name. Inline takes connector (4).
            If SDI_4.Current_MODE = SDIOutput.SDI_Modes.Keying_Internal Or SDI_4.Current_MODE = SDIOutput.SDI_Modes.Keying_External Then
                SDI_4.Output_DeviceName = "DeckLink 8K Pro (2)"
                SDI_3.Current_MODE = SDIOutput.SDI_Modes.None
                SDI_3.Input_DeviceName = ""
                SDI_3.Output_DeviceName = ""
                LOG.AddMSG("GEN3_Configure_SDIOutputs: Keying SDI 4 = " & SDI_4.Output_DeviceName, False)
                LOG.AddMSG("GEN3_Configure_SDIOutputs: Keying SDI 3 (Not Used) = " & SDI_3.Output_DeviceName, False)
            ElseIf SDI_4.Current_MODE = SDIOutput.SDI_Modes.Inline Then
                SDI_4.Output_DeviceName = "DeckLink 8K Pro (4)"
                LOG.AddMSG("GEN3_Configure_SDIOutputs: InLine SDI 4 = " & SDI_4.Output_DeviceName, False)
            ElseIf SDI_4.Current_MODE = SDIOutput.SDI_Modes.OutputOnly8K Then
                LOG.AddMSG("GEN3_Configure_SDIOutputs: To use 8K Output only Mode, configure SDI 2", False)
            End If
        Else
            LOG.AddMSG("GEN3_Configure_SDIOutputs: SDI_4 Mode NONE. Remove Device Name", False)
            SDI_4.Output_DeviceName = ""
        End If
    End Sub

    ''' <summary>
    ''' Uses the same dispatch order as AssignDecklinkOutputDevices but logs nothing on empty input
    ''' and never touches IsCardInstalled. The four summary lines are logged even when no family
    ''' matched.
    ''' </summary>
    Public Function AssignDecklinkInputDevices(ByVal sDeviceName As String) As Boolean
        If String.IsNullOrEmpty(sDeviceName) Then Return False

        If sDeviceName.ToLower.Contains("sdi") Then
            GEN1_Configure_SDIInputs()
        ElseIf sDeviceName.ToLower.Contains("quad") Then
            GEN2_Configure_SDIInputs()
        ElseIf sDeviceName.ToLower.Contains("8k") Then
            GEN3_Configure_SDIInputs()
        End If

        LOG.AddMSG("SDI #1 Mode [" & SDI_1.Current_MODE.ToString & "] Output [" & SDI_1.Output_DeviceName.ToString & "] Input [" & SDI_1.Input_DeviceName.ToString & "]", False)
        LOG.AddMSG("SDI #2 Mode [" & SDI_2.Current_MODE.ToString & "] Output [" & SDI_2.Output_DeviceName.ToString & "] Input [" & SDI_2.Input_DeviceName.ToString & "]", False)
        LOG.AddMSG("SDI #3 Mode [" & SDI_3.Current_MODE.ToString & "] Output [" & SDI_3.Output_DeviceName.ToString & "] Input [" & SDI_3.Input_DeviceName.ToString & "]", False)
        LOG.AddMSG("SDI #4 Mode [" & SDI_4.Current_MODE.ToString & "] Output [" & SDI_4.Output_DeviceName.ToString & "] Input [" & SDI_4.Input_DeviceName.ToString & "]", False)

        Return True
    End Function

    ''' <summary>
    ''' The routine only sets AreAnyDevicesIn_InLineMode to True. Ports 2 and 4 always end in None
    ''' with empty names, whatever they held before, so this undoes any port 2 or 4 setup from the
    ''' output routine.
    ''' </summary>
    Private Sub GEN1_Configure_SDIInputs()
        If SDI_1.Current_MODE <> SDIOutput.SDI_Modes.None Then
            If SDI_1.CapID > -1 Then
                ' Port 1 takes its input from connector (2), the port that GEN1 output leaves
                ' unnamed. The Keying_External branch and the Else branch give the same empty
                ' input.
                If SDI_1.Current_MODE = SDIOutput.SDI_Modes.Inline Then
                    SDI_1.Input_DeviceName = "Decklink SDI (2)"
                    AreAnyDevicesIn_InLineMode = True
                ElseIf SDI_1.Current_MODE = SDIOutput.SDI_Modes.Keying_External Then
                    SDI_1.Input_DeviceName = ""
                Else
                    SDI_1.Input_DeviceName = ""
                End If
            Else
                ' An active port with no capture ID gets the Inline input name and sets the Inline
                ' flag, whatever its mode.
                SDI_1.Input_DeviceName = "Decklink SDI (2)"
                AreAnyDevicesIn_InLineMode = True
            End If
        End If
        SDI_2.Current_MODE = SDIOutput.SDI_Modes.None
        SDI_2.Input_DeviceName = ""
        SDI_2.Output_DeviceName = ""

        If SDI_3.Current_MODE <> SDIOutput.SDI_Modes.None Then
            If SDI_3.CapID > -1 Then
                If SDI_3.Current_MODE = SDIOutput.SDI_Modes.Inline Then
                    SDI_3.Input_DeviceName = "Decklink SDI (4)"
                    AreAnyDevicesIn_InLineMode = True
                ElseIf SDI_3.Current_MODE = SDIOutput.SDI_Modes.Keying_External Then
                    SDI_3.Input_DeviceName = ""
                Else
                    SDI_3.Input_DeviceName = ""
                End If
            Else
                SDI_3.Input_DeviceName = "Decklink SDI (4)"
                AreAnyDevicesIn_InLineMode = True
            End If
        End If
        SDI_4.Current_MODE = SDIOutput.SDI_Modes.None
        SDI_4.Input_DeviceName = ""
        SDI_4.Output_DeviceName = ""
    End Sub
    ''' <summary>
    ''' Inline ports take the connector with the same number as the port, the lower half of the GEN2
    ''' numbering. For example, port 2 Inline gets input "Decklink Quad (2)" here and output
    ''' "Decklink Quad (6)" from GEN2_Configure_SDIOutputs. Ports in None keep their previous input
    ''' name.
    ''' </summary>
    Private Sub GEN2_Configure_SDIInputs()
        If SDI_1.Current_MODE <> SDIOutput.SDI_Modes.None Then
            If SDI_1.Current_MODE = SDIOutput.SDI_Modes.Inline Then
                SDI_1.Input_DeviceName = "Decklink Quad (1)"
                AreAnyDevicesIn_InLineMode = True
            Else
                SDI_1.Input_DeviceName = ""
            End If
        End If
        If SDI_2.Current_MODE <> SDIOutput.SDI_Modes.None Then
            If SDI_2.Current_MODE = SDIOutput.SDI_Modes.Inline Then
                SDI_2.Input_DeviceName = "Decklink Quad (2)"
                AreAnyDevicesIn_InLineMode = True
            Else
                SDI_2.Input_DeviceName = ""
            End If
        End If
        If SDI_3.Current_MODE <> SDIOutput.SDI_Modes.None Then
            If SDI_3.Current_MODE = SDIOutput.SDI_Modes.Inline Then
                SDI_3.Input_DeviceName = "Decklink Quad (3)"
                AreAnyDevicesIn_InLineMode = True
            Else
                SDI_3.Input_DeviceName = ""
            End If
        End If
        If SDI_4.Current_MODE <> SDIOutput.SDI_Modes.None Then
            If SDI_4.Current_MODE = SDIOutput.SDI_Modes.Inline Then
                SDI_4.Input_DeviceName = "Decklink Quad (4)"
                AreAnyDevicesIn_InLineMode = True
            Else
                SDI_4.Input_DeviceName = ""
            End If
        End If
    End Sub
    ''' <summary>
    ''' All input names are cleared first, so only ports 2 and 4 can end with one. Port 2 Inline
    ''' pairs input (1) with output (3), and port 4 Inline pairs input (2) with output (4).
    ''' </summary>
    Private Sub GEN3_Configure_SDIInputs()
        SDI_1.Input_DeviceName = ""
        SDI_2.Input_DeviceName = ""
        SDI_3.Input_DeviceName = ""
        SDI_4.Input_DeviceName = ""
        LOG.AddMSG("GEN3_Configure_SDIInputs: SDI_2.Current_MODE " & SDI_2.Current_MODE.ToString, False)
        If SDI_2.Current_MODE <> SDIOutput.SDI_Modes.None Then
            If SDI_2.Current_MODE = SDIOutput.SDI_Modes.Inline Then
                SDI_2.Input_DeviceName = "DeckLink 8K Pro (1)"
                AreAnyDevicesIn_InLineMode = True
                LOG.AddMSG("GEN3_Configure_SDIInputs: SDI 2 input Device [" & SDI_2.Input_DeviceName & "] AreAnyDevicesIn_InLineMode " & AreAnyDevicesIn_InLineMode.ToString, False)
            ElseIf SDI_2.Current_MODE = SDIOutput.SDI_Modes.OutputOnly8K Then
                SDI_2.Input_DeviceName = ""
                AreAnyDevicesIn_InLineMode = False
                LOG.AddMSG("GEN3_Configure_SDIInputs: SDI 2 input Device [" & SDI_2.Input_DeviceName & "] InLine Mode " & AreAnyDevicesIn_InLineMode.ToString, False)
            Else
                SDI_2.Input_DeviceName = ""
            End If
        End If
        LOG.AddMSG("GEN3_Configure_SDIInputs: SDI_4.Current_MODE " & SDI_4.Current_MODE.ToString, False)

        If SDI_4.Current_MODE <> SDIOutput.SDI_Modes.None Then
            If SDI_4.Current_MODE = SDIOutput.SDI_Modes.Inline Then
                SDI_4.Input_DeviceName = "DeckLink 8K Pro (2)"
                AreAnyDevicesIn_InLineMode = True
                LOG.AddMSG("GEN3_Configure_SDIInputs: SDI 4 input Device [" & SDI_4.Input_DeviceName & "] AreAnyDevicesIn_InLineMode " & AreAnyDevicesIn_InLineMode.ToString, False)
            Else
                SDI_4.Input_DeviceName = ""
            End If
        End If

    End Sub


    Public Class NDI_Formats
        Public Property Description As String = ""
        Public Property Width As Integer = 0
        Public Property Height As Integer = 0
        Public Property fpsNominator As Integer = 0
        Public Property fpsDenominator As Integer = 0
    End Class

    ''' <summary>
    ''' These flags default to False, and nothing in this class reads or writes them.
    ''' </summary>
    Public Property NDI_1_Enabled As Boolean
    Public Property NDI_2_Enabled As Boolean
    Public Property NDI_3_Enabled As Boolean
    Public Property NDI_4_Enabled As Boolean

    ''' <summary>
    ''' Each starts at -1, and nothing in this class changes it.
    ''' </summary>
    Public Property NDI_1_CurrentFormat As Integer = -1
    Public Property NDI_2_CurrentFormat As Integer = -1
    Public Property NDI_3_CurrentFormat As Integer = -1
    Public Property NDI_4_CurrentFormat As Integer = -1

    ''' <summary>
    ''' Filled by the constructor. Entries 0 to 3 are 1920x1080 at 60, 59.94, 30 and 29.97 fps, and
    ''' entries 4 to 7 are 1280x720 at the same rates.
    ''' </summary>
    Public SupportedNDIFormats() As NDI_Formats

    Sub New()
        AddNDIFormats()
    End Sub

    ''' <summary>
    ''' ReDim to (0) builds a fresh one-element array, discarding any earlier list. Each later ReDim
    ''' Preserve with the current Length grows the array by exactly one, and the new format goes
    ''' into the last slot at Length - 1. A second call therefore rebuilds the same eight entries
    ''' instead of appending a duplicate set.
    ''' </summary>
    Private Sub AddNDIFormats()

        Dim NDI As New NDI_Formats
        NDI = New NDI_Formats
        NDI.Description = "1080p@60"
        NDI.fpsNominator = 60000
        NDI.fpsDenominator = 1000
        NDI.Width = 1920
        NDI.Height = 1080
        ReDim SupportedNDIFormats(0)
        SupportedNDIFormats(SupportedNDIFormats.Length - 1) = NDI

        NDI = New NDI_Formats
        NDI.Description = "1080p@59"
        NDI.fpsNominator = 60000
        ' The 1001 denominator gives the 59.94 fps variant. The "@29" entries below use 30000/1001
        ' to get about 29.97 fps.
        NDI.fpsDenominator = 1001
        NDI.Width = 1920
        NDI.Height = 1080
        ReDim Preserve SupportedNDIFormats(SupportedNDIFormats.Length)
        SupportedNDIFormats(SupportedNDIFormats.Length - 1) = NDI


        NDI = New NDI_Formats
        NDI.Description = "1080p@30"
        NDI.fpsNominator = 30000
        NDI.fpsDenominator = 1000
        NDI.Width = 1920
        NDI.Height = 1080
        ReDim Preserve SupportedNDIFormats(SupportedNDIFormats.Length)
        SupportedNDIFormats(SupportedNDIFormats.Length - 1) = NDI

        NDI = New NDI_Formats
        NDI.Description = "1080p@29"
        NDI.fpsNominator = 30000
        NDI.fpsDenominator = 1001
        NDI.Width = 1920
        NDI.Height = 1080
        ReDim Preserve SupportedNDIFormats(SupportedNDIFormats.Length)
        SupportedNDIFormats(SupportedNDIFormats.Length - 1) = NDI


        NDI = New NDI_Formats
        NDI.Description = "720p@60"
        NDI.fpsNominator = 60000
        NDI.fpsDenominator = 1000
        NDI.Width = 1280
        NDI.Height = 720
        ReDim Preserve SupportedNDIFormats(SupportedNDIFormats.Length)
        SupportedNDIFormats(SupportedNDIFormats.Length - 1) = NDI

        NDI = New NDI_Formats
        NDI.Description = "720p@59"
        NDI.fpsNominator = 60000
        NDI.fpsDenominator = 1001
        NDI.Width = 1280
        NDI.Height = 720
        ReDim Preserve SupportedNDIFormats(SupportedNDIFormats.Length)
        SupportedNDIFormats(SupportedNDIFormats.Length - 1) = NDI

        NDI = New NDI_Formats
        NDI.Description = "720p@30"
        NDI.fpsNominator = 30000
        NDI.fpsDenominator = 1000
        NDI.Width = 1280
        NDI.Height = 720
        ReDim Preserve SupportedNDIFormats(SupportedNDIFormats.Length)
        SupportedNDIFormats(SupportedNDIFormats.Length - 1) = NDI

        NDI = New NDI_Formats
        NDI.Description = "720p@29"
        NDI.fpsNominator = 30000
        NDI.fpsDenominator = 1001
        NDI.Width = 1280
        NDI.Height = 720
        ReDim Preserve SupportedNDIFormats(SupportedNDIFormats.Length)
        SupportedNDIFormats(SupportedNDIFormats.Length - 1) = NDI
    End Sub
End Class
