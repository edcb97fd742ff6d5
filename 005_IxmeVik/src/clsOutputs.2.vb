''' <summary>
''' Holds the settings for four SDI channels and four NDI outputs, and maps each SDI channel's mode
''' onto Decklink device names. The device names depend on the card family found in a device name. A
''' caller passes a Decklink device name to AssignDecklinkOutputDevices and
''' AssignDecklinkInputDevices, and each picks one of three generation routines by substring. These
''' routines read and rewrite the shared SDI_1 to SDI_4 objects, sometimes forcing a partner
''' channel's mode to None or Inline, so a mode changed by the output routine is what the input
''' routine later sees. The NDI region keeps per-output enable flags and format indices, and the
''' constructor fills the table of supported NDI formats.
''' </summary>
<Serializable()> Public Class clsOutputs

    Property GFX As Boolean = True
    ''' <summary>
    ''' One SDI channel: its mode, a capture ID, and the Decklink output and input device names that
    ''' the outer class's configuration routines assign to it.
    ''' </summary>
    Public Class SDIOutput
        ''' <summary>
        ''' A new channel starts Inline, so the configuration routines treat it as active until its
        ''' mode is set to None.
        ''' </summary>
        Private _SDI_Mode As SDI_Modes = SDI_Modes.Inline
        ''' <summary>
        ''' -1 means no capture ID. The GEN1 routines test CapID &gt; -1, and for a channel left at
        ''' -1 they clear its output name but still give it an input device.
        ''' </summary>
        Private _SDICID As Integer = -1
        Private OutName As String = ""
        Private InName As String = ""

        Property Current_MODE As SDI_Modes
            Get
                Return _SDI_Mode
            End Get
            Set(value As SDI_Modes)
                _SDI_Mode = value
            End Set
        End Property
        Property CapID As Integer
            Get
                Return _SDICID
            End Get
            Set(value As Integer)
                _SDICID = value
            End Set
        End Property
        Property Output_DeviceName As String
            Get
                Return OutName
            End Get
            Set(value As String)
                OutName = value
            End Set
        End Property
        Property Input_DeviceName As String
            Get
                Return InName
            End Get
            Set(value As String)
                InName = value
            End Set
        End Property

        ''' <summary>
        ''' None makes the routines skip or clear a channel, and Inline pairs an input device with
        ''' an output device. Keying modes get output names only; External keying on GEN1, and
        ''' either keying mode on GEN3, also switches the partner channel off.
        ''' </summary>
        Public Enum SDI_Modes
            None = 0
            Inline = 1
            Keying_Internal = 2
            Keying_External = 3
        End Enum

    End Class

    ''' <summary>
    ''' The four channels are public fields, so they are serialized with the settings. On GEN1 and
    ''' GEN3 cards the routines treat them as pairs 1-2 and 3-4.
    ''' </summary>
    Public SDI_1 As New SDIOutput
    Public SDI_2 As New SDIOutput
    Public SDI_3 As New SDIOutput
    Public SDI_4 As New SDIOutput

    ''' <summary>
    ''' These three fields are runtime state kept out of XML serialization. IsCardInstalled is set
    ''' True only when AssignDecklinkOutputDevices recognises a card family.
    ''' </summary>
    <Xml.Serialization.XmlIgnore> Public IsCardInstalled As Boolean = False
    ''' <summary>
    ''' Set True whenever an input routine gives a channel an Inline input. Nothing in this class
    ''' sets it back to False, so it stays True across later calls.
    ''' </summary>
    <Xml.Serialization.XmlIgnore> Public AreAnyDevicesIn_InLineMode As Boolean = False
    <Xml.Serialization.XmlIgnore> Public lstAvailableInputDeviceNames As New List(Of String)

    ''' <summary>
    ''' Fills the NDI format table, so SupportedNDIFormats is populated on every newly constructed
    ''' instance.
    ''' </summary>
    Public Sub New()
        AddNDIFormats()
    End Sub

    ''' <summary>
    ''' Returns False only for a null or empty name, which is logged. Any other name returns True,
    ''' even if it matches no card family and nothing is configured.
    ''' </summary>
    Public Function AssignDecklinkOutputDevices(ByVal sDeviceName As String) As Boolean

        If String.IsNullOrEmpty(sDeviceName) Then
            LOG.AddMSG("AssignDecklinkOutputDevices Passed EMPTY DeviceName", True)
            Return False
        End If

        ' Matching is case-insensitive and checked in this order, so a name containing both "sdi"
        ' and "quad" is treated as GEN1. For example, "DeckLink Quad 2" lowercases to "decklink
        ' quad 2" and goes to GEN2.
        If sDeviceName.ToLower.Contains("sdi") = True Then
            IsCardInstalled = True
            GEN1_Configure_SDIOutputs()
        ElseIf sDeviceName.ToLower.Contains("quad") = True Then
            IsCardInstalled = True
            GEN2_Configure_SDIOutputs()
        ElseIf sDeviceName.ToLower.Contains("8k") = True Then
            IsCardInstalled = True
            GEN3_Configure_SDIOutputs()
        End If
        Return True
    End Function
    ''' <summary>
    ''' On this family only channels 1 and 3 get output devices, and channels 2 and 4 always lose
    ''' their output names. A channel with a CapID above -1 gets its fixed name, one left at -1 has
    ''' its name cleared, and one in None is left unchanged.
    ''' </summary>
    Private Sub GEN1_Configure_SDIOutputs()
        LOG.AddMSG("Configure SDI Outputs : GEN 1 SDI", False)
        If SDI_1.Current_MODE <> SDIOutput.SDI_Modes.None Then
            If SDI_1.CapID > -1 Then
                SDI_1.Output_DeviceName = "Decklink SDI (1)"
                ' External keying on channel 1 switches channel 2 to None; channel 3 does the same
                ' to channel 4 below.
                If SDI_1.Current_MODE = SDIOutput.SDI_Modes.Keying_External Then
                    SDI_2.Current_MODE = SDIOutput.SDI_Modes.None
                End If
            Else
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
    ''' Each channel is handled on its own. Inline takes the upper block of device numbers (channel
    ''' n gets Quad (n+4)), either keying mode takes the lower block (Quad (n)), and None clears the
    ''' name. For example, SDI_3 in Inline gets "Decklink Quad (7)", and in Keying_Internal gets
    ''' "Decklink Quad (3)".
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
    ''' Channels 2 and 4 decide for their pairs. In a keying mode, channel 2 takes 8K PRO (1) and
    ''' channel 1 is switched to None. In Inline, channel 2 takes 8K PRO (3), and an active channel
    ''' 1 is forced to Inline with 8K PRO (1). When channel 2 is None, its name is cleared and
    ''' channel 1 is left untouched; channel 4 with channel 3 follows the same pattern using devices
    ''' (2) and (4).
    ''' </summary>
    Private Sub GEN3_Configure_SDIOutputs()
        If SDI_2.Current_MODE <> SDIOutput.SDI_Modes.None Then
            If SDI_2.Current_MODE = SDIOutput.SDI_Modes.Keying_Internal Or SDI_2.Current_MODE = SDIOutput.SDI_Modes.Keying_External Then
                SDI_2.Output_DeviceName = "Decklink 8K PRO (1)"
                SDI_1.Current_MODE = SDIOutput.SDI_Modes.None
                SDI_1.Output_DeviceName = ""
            ElseIf SDI_2.Current_MODE = SDIOutput.SDI_Modes.Inline Then
                SDI_2.Output_DeviceName = "Decklink 8K PRO (3)"
                If SDI_1.Current_MODE <> SDIOutput.SDI_Modes.None Then
                    SDI_1.Current_MODE = SDIOutput.SDI_Modes.Inline
                    SDI_1.Output_DeviceName = "Decklink 8K PRO (1)"
                End If

            End If
        Else
            SDI_2.Output_DeviceName = ""
        End If

        If SDI_4.Current_MODE <> SDIOutput.SDI_Modes.None Then

            If SDI_4.Current_MODE = SDIOutput.SDI_Modes.Keying_Internal Or SDI_4.Current_MODE = SDIOutput.SDI_Modes.Keying_External Then
                SDI_4.Output_DeviceName = "Decklink 8K PRO (2)"
                SDI_3.Current_MODE = SDIOutput.SDI_Modes.None
                ' Unlike the channel 1 branch above, channel 3 also loses its input name here.
                SDI_3.Input_DeviceName = ""
                SDI_3.Output_DeviceName = ""
            ElseIf SDI_4.Current_MODE = SDIOutput.SDI_Modes.Inline Then
                SDI_4.Output_DeviceName = "Decklink 8K PRO (4)"
                If SDI_3.Current_MODE <> SDIOutput.SDI_Modes.None Then
                    SDI_3.Current_MODE = SDIOutput.SDI_Modes.Inline
                    SDI_3.Output_DeviceName = "Decklink 8K PRO (2)"
                End If

            End If
        Else
            SDI_4.Output_DeviceName = ""
        End If
    End Sub

    ''' <summary>
    ''' Works like the output version, but an empty name is not logged, and unrecognised names
    ''' return True without changes. After configuring, the mode and both device names of all four
    ''' channels are logged.
    ''' </summary>
    Public Function AssignDecklinkInputDevices(ByVal sDeviceName As String) As Boolean

        If String.IsNullOrEmpty(sDeviceName) Then
            Return False
        End If

        If sDeviceName.ToLower.Contains("sdi") = True Then
            GEN1_Configure_SDIInputs()
        ElseIf sDeviceName.ToLower.Contains("quad") = True Then
            GEN2_Configure_SDIInputs()
        ElseIf sDeviceName.ToLower.Contains("8k") = True Then
            GEN3_Configure_SDIInputs()
        End If
        LOG.AddMSG("SDI #1 Mode [" & SDI_1.Current_MODE.ToString & "] Output [" & SDI_1.Output_DeviceName.ToString & "] Input [" & SDI_1.Input_DeviceName.ToString & "]", False)
        LOG.AddMSG("SDI #2 Mode [" & SDI_2.Current_MODE.ToString & "] Output [" & SDI_2.Output_DeviceName.ToString & "] Input [" & SDI_2.Input_DeviceName.ToString & "]", False)
        LOG.AddMSG("SDI #3 Mode [" & SDI_3.Current_MODE.ToString & "] Output [" & SDI_3.Output_DeviceName.ToString & "] Input [" & SDI_3.Input_DeviceName.ToString & "]", False)
        LOG.AddMSG("SDI #4 Mode [" & SDI_4.Current_MODE.ToString & "] Output [" & SDI_4.Output_DeviceName.ToString & "] Input [" & SDI_4.Input_DeviceName.ToString & "]", False)
        Return True
    End Function

    ''' <summary>
    ''' Channel 1 gets "Decklink SDI (2)" as its input when Inline, or whenever its CapID is -1
    ''' whatever its mode; a keying channel with a real CapID gets no input. Channel 3 follows the
    ''' same rule with "Decklink SDI (4)". Channels 2 and 4 are then switched to None and cleared,
    ''' so after this routine only channels 1 and 3 can be active.
    ''' </summary>
    Private Sub GEN1_Configure_SDIInputs()
        If SDI_1.Current_MODE <> SDIOutput.SDI_Modes.None Then
            If SDI_1.CapID > -1 Then
                If SDI_1.Current_MODE = SDIOutput.SDI_Modes.Inline Then
                    SDI_1.Input_DeviceName = "Decklink SDI (2)"
                    AreAnyDevicesIn_InLineMode = True
                ElseIf SDI_1.Current_MODE = SDIOutput.SDI_Modes.Keying_External Then
                    SDI_1.Input_DeviceName = ""
                Else
                    SDI_1.Input_DeviceName = ""
                End If
            Else
                SDI_1.Input_DeviceName = "Decklink SDI (2)"
                AreAnyDevicesIn_InLineMode = True
            End If

        End If
        ' This runs even when channel 1 is None, so channel 2 is disabled on this family whatever
        ' its earlier setting.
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
    ''' The input device number matches the channel number, so an Inline channel uses Quad (n) for
    ''' input and Quad (n+4) for output. For example, SDI_2 reads from Quad (2) and writes to Quad
    ''' (6). Keying channels get no input, and a None channel keeps whatever input name it had.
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
    ''' This family gets no input devices: all four input names are cleared, and
    ''' AreAnyDevicesIn_InLineMode is not set even for Inline channels.
    ''' </summary>
    Private Sub GEN3_Configure_SDIInputs()
        SDI_1.Input_DeviceName = ""
        SDI_2.Input_DeviceName = ""
        SDI_3.Input_DeviceName = ""
        SDI_4.Input_DeviceName = ""
    End Sub

#Region "NDI"


    ''' <summary>
    ''' Per-output on/off switches for the four NDI outputs, stored alongside the SDI settings.
    ''' </summary>
    Property NDI_1_Enabled As Boolean
    Property NDI_2_Enabled As Boolean
    Property NDI_3_Enabled As Boolean
    Property NDI_4_Enabled As Boolean

    ''' <summary>
    ''' Each starts at -1, which is below the first index of SupportedNDIFormats.
    ''' </summary>
    Property NDI_1_CurrentFormat As Integer = -1
    Property NDI_2_CurrentFormat As Integer = -1
    Property NDI_3_CurrentFormat As Integer = -1
    Property NDI_4_CurrentFormat As Integer = -1

    ''' <summary>
    ''' One NDI video format. The frame rate is fpsNominator / fpsDenominator, e.g. 60000 / 1001 ≈
    ''' 59.94 fps and 30000 / 1000 = 30 fps.
    ''' </summary>
    Public Class NDI_Formats
        Property Description As String = ""
        Property Width As Integer = 0
        Property Height As Integer = 0
        Property fpsNominator As Integer = 0
        Property fpsDenominator As Integer = 0
    End Class

    '1080p60 60000 1000
    '1080p59.94 60000 1001
    '1080p30 30000 1000
    '1080p29.97 30000 1001
    '720p60 60000 1000
    '720p59.94 60000 1001
    '720p30 30000 1000
    '720p29.97 30000 1001

    Public SupportedNDIFormats() As NDI_Formats

    ''' <summary>
    ''' Builds the table one entry at a time. ReDim (0) makes a one-element array, and each ReDim
    ''' Preserve to the current Length raises the upper bound by one, adding an empty slot that
    ''' Length - 1 then addresses. The result has eight entries: 1080p at 60, 59.94, 30 and 29.97
    ''' fps, then 720p at the same four rates, in index order 0 to 7.
    ''' </summary>
    Private Sub AddNDIFormats()
        Dim frmt As New NDI_Formats
        frmt = New NDI_Formats
        frmt.Description = "1080p@60"
        frmt.fpsNominator = 60000
        frmt.fpsDenominator = 1000
        frmt.Width = 1920
        frmt.Height = 1080
        ' Replaces any existing array, so the table is rebuilt from scratch rather than appended
        ' to.
        ReDim SupportedNDIFormats(0)
        SupportedNDIFormats(SupportedNDIFormats.Length - 1) = frmt

        frmt = New NDI_Formats
        ' The description shortens 59.94 to 59; the exact rate comes from 60000 / 1001.
        frmt.Description = "1080p@59"
        frmt.fpsNominator = 60000
        frmt.fpsDenominator = 1001
        frmt.Width = 1920
        frmt.Height = 1080
        ' With Length 1, this becomes ReDim Preserve (1), giving two elements, and index 1
        ' receives the new format.
        ReDim Preserve SupportedNDIFormats(SupportedNDIFormats.Length)
        SupportedNDIFormats(SupportedNDIFormats.Length - 1) = frmt

        frmt = New NDI_Formats
        frmt.Description = "1080p@30"
        frmt.fpsNominator = 30000
        frmt.fpsDenominator = 1000
        frmt.Width = 1920
        frmt.Height = 1080
        ReDim Preserve SupportedNDIFormats(SupportedNDIFormats.Length)
        SupportedNDIFormats(SupportedNDIFormats.Length - 1) = frmt

        frmt = New NDI_Formats
        frmt.Description = "1080p@29"
        frmt.fpsNominator = 30000
        frmt.fpsDenominator = 1001
        frmt.Width = 1920
        frmt.Height = 1080
        ReDim Preserve SupportedNDIFormats(SupportedNDIFormats.Length)
        SupportedNDIFormats(SupportedNDIFormats.Length - 1) = frmt

        ' The 720p entries start at index 4.
        frmt = New NDI_Formats
        frmt.Description = "720p@60"
        frmt.fpsNominator = 60000
        frmt.fpsDenominator = 1000
        frmt.Width = 1280
        frmt.Height = 720
        ReDim Preserve SupportedNDIFormats(SupportedNDIFormats.Length)
        SupportedNDIFormats(SupportedNDIFormats.Length - 1) = frmt

        frmt = New NDI_Formats
        frmt.Description = "720p@59"
        frmt.fpsNominator = 60000
        frmt.fpsDenominator = 1001
        frmt.Width = 1280
        frmt.Height = 720
        ReDim Preserve SupportedNDIFormats(SupportedNDIFormats.Length)
        SupportedNDIFormats(SupportedNDIFormats.Length - 1) = frmt

        frmt = New NDI_Formats
        frmt.Description = "720p@30"
        frmt.fpsNominator = 30000
        frmt.fpsDenominator = 1000
        frmt.Width = 1280
        frmt.Height = 720
        ReDim Preserve SupportedNDIFormats(SupportedNDIFormats.Length)
        SupportedNDIFormats(SupportedNDIFormats.Length - 1) = frmt

        frmt = New NDI_Formats
        frmt.Description = "720p@29"
        frmt.fpsNominator = 30000
        frmt.fpsDenominator = 1001
        frmt.Width = 1280
        frmt.Height = 720
        ReDim Preserve SupportedNDIFormats(SupportedNDIFormats.Length)
        SupportedNDIFormats(SupportedNDIFormats.Length - 1) = frmt
    End Sub

#End Region
End Class
