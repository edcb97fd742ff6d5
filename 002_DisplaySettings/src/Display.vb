''' <summary>
''' One display: an adapter and the monitor on it, with its settings and the modes it offers.
''' The settings changed here are only applied by Display_Settings.UpdateSettings.
''' </summary>
Public Class Display
    Private m_Adapter As WinAPI.DISPLAY_DEVICE
    Private m_Monitor As WinAPI.DISPLAY_DEVICE
    Private m_Modes() As Mode
    Private m_Attached As Boolean
    Private m_bpp As Integer
    Private m_Frequency As Integer
    Friend m_Primary As Boolean
    Public m_Size As Size
    Public m_Location As Point
    Public Event SizeChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public Event BitPerPixelChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public Event FrequencyChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public Event LocationChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public Event AttachedChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public Event PrimaryChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public Event StateFlagsChanged(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Reads the current settings of the adapter, or the ones stored for it when it is not attached,
    ''' and every mode it offers, largest first.
    ''' </summary>
    Public Sub New(ByVal Adapter As WinAPI.DISPLAY_DEVICE, ByVal Monitor As WinAPI.DISPLAY_DEVICE)
        m_Adapter = Adapter
        m_Monitor = Monitor
        m_Attached = (Adapter.StateFlags And WinAPI.Display_Device_Stateflags.DISPLAY_DEVICE_ATTACHED_TO_DESKTOP) <> 0
        m_Primary = (Adapter.StateFlags And WinAPI.Display_Device_Stateflags.DISPLAY_DEVICE_PRIMARY_DEVICE) <> 0
        Dim DM As WinAPI.DEVMODE = NewDevMode()
        If WinAPI.EnumDisplaySettings(DeviceName, WinAPI.Enum_DisplaySettings_Mode.ENUM_CURRENT_SETTINGS, DM) = 0 Then
            WinAPI.EnumDisplaySettings(DeviceName, WinAPI.Enum_DisplaySettings_Mode.ENUM_REGISTRY_SETTINGS, DM)
        End If
        m_Size = New Size(CInt(DM.dmPelsWidth), CInt(DM.dmPelsHeight))
        m_Location = New Point(DM.dmPosition.x, DM.dmPosition.y)
        m_bpp = CInt(DM.dmBitsPerPel)
        m_Frequency = CInt(DM.dmDisplayFrequency)
        Dim DevModes As New List(Of WinAPI.DEVMODE)
        Dim I As Integer = 0
        DM = NewDevMode()
        While WinAPI.EnumDisplaySettings(DeviceName, I, DM) <> 0
            DevModes.Add(DM)
            DM = NewDevMode()
            I += 1
        End While
        DevModes.Sort(New DevModeSorter())
        m_Modes = DevModes.ConvertAll(Function(D As WinAPI.DEVMODE) New Mode(D)).ToArray()
    End Sub
    Private Shared Function NewDevMode() As WinAPI.DEVMODE
        Dim Output As New WinAPI.DEVMODE()
        Output.dmDeviceName = New [String](New Char(31) {})
        Output.dmFormName = New [String](New Char(31) {})
        Output.dmSize = CType(Runtime.InteropServices.Marshal.SizeOf(Output), Short)
        Return Output
    End Function
    ''' <summary>
    ''' The name of the monitor, as its driver gives it.
    ''' </summary>
    Public ReadOnly Property MonitorName() As String
        Get
            Return m_Monitor.DeviceString
        End Get
    End Property
    ''' <summary>
    ''' The name of the display adapter, as its driver gives it.
    ''' </summary>
    Public ReadOnly Property AdapterName() As String
        Get
            Return m_Adapter.DeviceString
        End Get
    End Property
    ''' <summary>
    ''' The device name of the adapter (\\.\DISPLAYn), which the display calls take.
    ''' </summary>
    Public ReadOnly Property DeviceName() As String
        Get
            Return m_Adapter.DeviceName
        End Get
    End Property
    ''' <summary>
    ''' The modes the display offers, largest first.
    ''' </summary>
    Public ReadOnly Property Modes() As Mode()
        Get
            Return m_Modes
        End Get
    End Property
    Public ReadOnly Property Primary() As Boolean
        Get
            Return m_Primary
        End Get
    End Property
    ''' <summary>
    ''' Makes this display the primary one; Display_Settings clears the flag on the others.
    ''' </summary>
    Public Sub SetPrimary()
        m_Primary = True
        RaiseEvent PrimaryChanged(Me, New EventArgs)
        RaiseEvent StateFlagsChanged(Me, New EventArgs)
    End Sub
    Public Property Attached() As Boolean
        Get
            Return m_Attached
        End Get
        Set(ByVal value As Boolean)
            If value <> m_Attached Then
                m_Attached = value
                RaiseEvent AttachedChanged(Me, New EventArgs)
                RaiseEvent StateFlagsChanged(Me, New EventArgs)
            End If
        End Set
    End Property
    Public Property Size() As Size
        Get
            Return m_Size
        End Get
        Set(ByVal value As Size)
            If Not value.Equals(m_Size) Then
                m_Size = value
                RaiseEvent SizeChanged(Me, New EventArgs)
            End If
        End Set
    End Property
    Public Property BitsPerPixel() As Integer
        Get
            Return m_bpp
        End Get
        Set(ByVal value As Integer)
            If value <> m_bpp Then
                m_bpp = value
                RaiseEvent BitPerPixelChanged(Me, New EventArgs)
            End If
        End Set
    End Property
    Public Property Frequency() As Integer
        Get
            Return m_Frequency
        End Get
        Set(ByVal value As Integer)
            If value <> m_Frequency Then
                m_Frequency = value
                RaiseEvent FrequencyChanged(Me, New EventArgs)
            End If
        End Set
    End Property
    ''' <summary>
    ''' The top left corner of the display on the desktop; the primary display sits at 0,0.
    ''' </summary>
    Public Property Location() As Point
        Get
            Return m_Location
        End Get
        Set(ByVal value As Point)
            If Not value.Equals(m_Location) Then
                m_Location = value
                RaiseEvent LocationChanged(Me, New EventArgs)
            End If
        End Set
    End Property
End Class
