''' <summary>
''' Serializable settings holder for switcher mode and two SDI outputs: one on/off flag and the
''' selected input, four input labels with placeholder defaults, and per-output capability ID,
''' description, key-and-fill and live flags, plus capture card and switcher-support flags. Each
''' property only reads or writes its backing field, with no checks or side effects. Formatters that
''' honour the attribute store the private fields by name, so renaming a field breaks reading
''' settings saved earlier.
''' </summary>
<Serializable()>
Public Class clsBlackmagicSettings
    'Switcher Settings
    Private _SwitcherEnabled As Boolean = False
    Public Property EnableSwitcherMode() As Boolean
        Get
            Return _SwitcherEnabled
        End Get
        Set(ByVal value As Boolean)
            _SwitcherEnabled = value
        End Set
    End Property
    ''' <summary>
    ''' Empty until a selection is stored; nothing here checks that it matches one of the four input
    ''' labels.
    ''' </summary>
    Private _Switcher_SelectedInput As String = ""
    Public Property Switcher_SelectedInput() As String
        Get
            Return _Switcher_SelectedInput
        End Get
        Set(ByVal value As String)
            _Switcher_SelectedInput = value
        End Set
    End Property
    ''' <summary>
    ''' Placeholder text is kept until a source name is assigned; the class has a fixed four inputs.
    ''' </summary>
    Private _Switcher_Input1_ShortDesc As String = "[Input 1 - No Source]"
    Public Property Switcher_Input1_ShortDesc() As String
        Get
            Return _Switcher_Input1_ShortDesc
        End Get
        Set(ByVal value As String)
            _Switcher_Input1_ShortDesc = value
        End Set
    End Property
    Private _Switcher_Input2_ShortDesc As String = "[Input 2 - No Source]"
    Public Property Switcher_Input2_ShortDesc() As String
        Get
            Return _Switcher_Input2_ShortDesc
        End Get
        Set(ByVal value As String)
            _Switcher_Input2_ShortDesc = value
        End Set
    End Property
    Private _Switcher_Input3_ShortDesc As String = "[Input 3 - No Source]"
    Public Property Switcher_Input3_ShortDesc() As String
        Get
            Return _Switcher_Input3_ShortDesc
        End Get
        Set(ByVal value As String)
            _Switcher_Input3_ShortDesc = value
        End Set
    End Property
    Private _Switcher_Input4_ShortDesc As String = "[Input 4 - No Source]"
    Public Property Switcher_Input4_ShortDesc() As String
        Get
            Return _Switcher_Input4_ShortDesc
        End Get
        Set(ByVal value As String)
            _Switcher_Input4_ShortDesc = value
        End Set
    End Property

    'LaunchPad 3 Settings
    Private _LP3_SDI1_CapID As Integer = -1
    ''' <summary>
    ''' Starts at -1; the setter does no range checking, so any integer is kept as given.
    ''' </summary>
    Public Property LaunchPad3_SDI1_CapabiltityID() As Integer
        Get
            Return _LP3_SDI1_CapID
        End Get
        Set(ByVal value As Integer)
            _LP3_SDI1_CapID = value
        End Set
    End Property
    Private _LP3_SDI1_OutputDesc As String = ""
    Public Property LaunchPad3_SDI1_OutputDescription() As String
        Get
            Return _LP3_SDI1_OutputDesc
        End Get
        Set(ByVal value As String)
            _LP3_SDI1_OutputDesc = value
        End Set
    End Property
    ''' <summary>
    ''' Key-and-fill flag for output 1, off by default, kept apart from the live flag further down.
    ''' </summary>
    Private _LP3_SDI1_KF As Boolean = False
    Public Property LaunchPad3_SDI1_KeyAndFill() As Boolean
        Get
            Return _LP3_SDI1_KF
        End Get
        Set(ByVal value As Boolean)
            _LP3_SDI1_KF = value
        End Set
    End Property

    ''' <summary>
    ''' Output 2 mirrors output 1 field for field, including the -1 default.
    ''' </summary>
    Private _LP3_SDI2_CapID As Integer = -1
    Public Property LaunchPad3_SDI2_CapabiltityID() As Integer
        Get
            Return _LP3_SDI2_CapID
        End Get
        Set(ByVal value As Integer)
            _LP3_SDI2_CapID = value
        End Set
    End Property
    Private _LP3_SDI2_OutputDesc As String = ""
    Public Property LaunchPad3_SDI2_OutputDescription() As String
        Get
            Return _LP3_SDI2_OutputDesc
        End Get
        Set(ByVal value As String)
            _LP3_SDI2_OutputDesc = value
        End Set
    End Property
    Private _LP3_SDI2_KF As Boolean = False
    Public Property LaunchPad3_SDI2_KeyAndFill() As Boolean
        Get
            Return _LP3_SDI2_KF
        End Get
        Set(ByVal value As Boolean)
            _LP3_SDI2_KF = value
        End Set
    End Property
    ' Moved in from 007's copy: frmSDIOptions reads and sets them.
    Private _CardINstalled As Boolean = False
    ''' <summary>
    ''' With no access modifier, a property in a class is Public in VB, the same as the ones above.
    ''' </summary>
    Property IsCaptureCardInstalled() As Boolean
        Get
            Return _CardINstalled
        End Get
        Set(ByVal value As Boolean)
            _CardINstalled = value
        End Set
    End Property

    Private _SwitcherSupported As Boolean = False
    Property IsSwitcherModeSupported() As Boolean
        Get
            Return _SwitcherSupported
        End Get
        Set(ByVal value As Boolean)
            _SwitcherSupported = value
        End Set
    End Property

    Private _LP3_SDI1_LE As Boolean = False
    Property LaunchPad3_SDI1_LiveEnabled() As Boolean
        Get
            Return _LP3_SDI1_LE
        End Get
        Set(ByVal value As Boolean)
            _LP3_SDI1_LE = value
        End Set
    End Property

    Private _LP3_SDI2_LE As Boolean = False
    Property LaunchPad3_SDI2_LiveEnabled() As Boolean
        Get
            Return _LP3_SDI2_LE
        End Get
        Set(ByVal value As Boolean)
            _LP3_SDI2_LE = value
        End Set
    End Property

End Class
