''' <summary>
''' Contains basic program information defined in settings.xml file
''' </summary>
''' <remarks></remarks>
<System.Serializable()> _
Public Class clsProgramSettings

    ''' <summary>
    ''' Both warranty date setters ignore empty and Nothing values, so once a date is set it can't
    ''' be cleared through the property; the date is kept as text and never parsed.
    ''' </summary>
    Private _HardwareWarrantyDate As String = ""
    Public Property HardwareWarrantyDate() As String
        Get
            Return _HardwareWarrantyDate
        End Get
        Set(ByVal value As String)
            If value <> "" Then _HardwareWarrantyDate = value
        End Set
    End Property
    
    ''' <summary>
    ''' Same rule as the hardware date: an empty value leaves the earlier text in place.
    ''' </summary>
    Private _SoftwareWarrantyDate As String = ""
    Public Property SoftwareWarrantyDate() As String
        Get
            Return _SoftwareWarrantyDate
        End Get
        Set(ByVal value As String)
            If value <> "" Then _SoftwareWarrantyDate = value
        End Set
    End Property

    ''' <summary>
    ''' Date fields without an initialiser start at Date.MinValue until assigned.
    ''' </summary>
    Private _LastCallHomeDate As Date
    Public Property LastCallHomeDate() As Date
        Get
            Return _LastCallHomeDate
        End Get
        Set(ByVal value As Date)
            _LastCallHomeDate = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at 255 and is stored as a Double with no checks.
    ''' </summary>
    Private _DayOfLastEXE As Double = 255
    ''' <summary>
    ''' (DEPRECATING) Holds the date when this program was last run
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>DEPRECATING</remarks>
    Public Property DayOfLastEXE() As Double
        Get
            Return _DayOfLastEXE
        End Get
        Set(ByVal value As Double)
            _DayOfLastEXE = value
        End Set
    End Property

    Private _SoftwareTmpLicense As String = ""
    ''' <summary>
    ''' Holds the temp license assigned when System was originally
    ''' purchased.  That way if license server goes down the system
    ''' can still be activated locally
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SoftwareTempLicense() As String
        Get
            Return _SoftwareTmpLicense
        End Get
        Set(ByVal value As String)
            _SoftwareTmpLicense = value
        End Set
    End Property

    Private _CurrentReleaseVer As String = ""
    ''' <summary>
    ''' (DEPRECATING) Holds the latest version of the program
    ''' currently available to download.  Used to detect when
    ''' a couple a new verions are NOT installed
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>DEPRECATING</remarks>
    Public Property CurrentReleaseVersion() As String
        Get
            Return _CurrentReleaseVer
        End Get
        Set(ByVal value As String)
            ' Surrounding spaces are dropped before storing; a Nothing value throws because Trim
            ' is called on it.
            _CurrentReleaseVer = value.Trim
        End Set
    End Property

    ''' <summary>
    ''' Starts at Date.MinValue until a snooze date is assigned.
    ''' </summary>
    Private _SnoozeDate As Date
    ''' <summary>
    ''' Hold reminder snooze date.  It is the date to
    ''' to bring up reminders again.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SnoozeRemindersUntil() As Date
        Get
            Return _SnoozeDate
        End Get
        Set(ByVal value As Date)
            _SnoozeDate = value
        End Set
    End Property

    Private _Terms As Boolean = False
    Public Property TermsOfServiceAgreement() As Boolean
        Get
            Return _Terms
        End Get
        Set(ByVal value As Boolean)
            _Terms = value
        End Set
    End Property

    ''' <summary>
    ''' False by default, so a settings object built with New reports that it was not loaded
    ''' properly until something sets this flag.
    ''' </summary>
    Private _LoadedProperly As Boolean = False
    Public Property SettingsWereLoadedProperly() As Boolean
        Get
            Return _LoadedProperly
        End Get
        Set(ByVal value As Boolean)
            _LoadedProperly = value
        End Set
    End Property

    Private _BackupServer As Boolean = False
    Public Property BackupServerExists() As Boolean
        Get
            Return _BackupServer
        End Get
        Set(ByVal value As Boolean)
            _BackupServer = value
        End Set
    End Property

    Private _PropertyIcons As Boolean = False
    ''' <summary>
    ''' Weither or not to show propery icons on media buttons
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ShowClipPropertyIcons() As Boolean
        Get
            Return _PropertyIcons
        End Get
        Set(ByVal value As Boolean)
            _PropertyIcons = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 59.94 and accepts any Double, including 0 or negatives, with no validation here.
    ''' </summary>
    Private _VS_FR As Double = 59.94
    Public Property VSynch_DesiredFrameRate() As Double
        Get
            Return _VS_FR
        End Get
        Set(ByVal value As Double)
            _VS_FR = value
        End Set
    End Property

    Private _Debug As Boolean = False
    Public Property Debug() As Boolean
        Get
            Return _Debug
        End Get
        Set(ByVal value As Boolean)
            _Debug = value
        End Set
    End Property

    Private _ClipDirectory As String = "D:\LaunchpadContent\"
    Public Property ClipDirectory() As String
        Get
            Return _ClipDirectory
        End Get
        Set(ByVal value As String)
            ' Ignores empty and Nothing, so the default directory stays until a non-empty path is
            ' set; the setter neither adds nor checks a trailing separator.
            If value <> "" Then _ClipDirectory = value
        End Set
    End Property

    ''' <summary>
    ''' Starts True, while LastUsedBtnPage below starts empty.
    ''' </summary>
    Private _AutoLoad As Boolean = True
    Public Property AutoLoadLastUsedBtnPage() As Boolean
        Get
            Return _AutoLoad
        End Get
        Set(ByVal value As Boolean)
            _AutoLoad = value
        End Set
    End Property

    Private _LastPage As String = ""
    Public Property LastUsedBtnPage() As String
        Get
            Return _LastPage
        End Get
        Set(ByVal value As String)
            _LastPage = value
        End Set
    End Property

    ''' <summary>
    ''' Both remote ports are strings defaulting to the text NONE, so code testing for an unset port
    ''' must compare against that word rather than an empty string.
    ''' </summary>
    Private _TCPPort As String = "NONE"
    Public Property RemoteTCPPort() As String
        Get
            Return _TCPPort
        End Get
        Set(ByVal value As String)
            _TCPPort = value
        End Set
    End Property

    Private _COMPort As String = "NONE"
    Public Property RemoteCOMPort() As String
        Get
            Return _COMPort
        End Get
        Set(ByVal value As String)
            _COMPort = value
        End Set
    End Property

    ''' <summary>
    ''' The size is kept as a single text value in width-x-height form and is not parsed or checked
    ''' here.
    ''' </summary>
    Private _UISize As String = "1280x1024"
    Public Property frmUISize() As String
        Get
            Return _UISize
        End Get
        Set(ByVal value As String)
            _UISize = value
        End Set
    End Property

    ' Holds the last saved? program behaviour.

    Private _POPEvnt As String = "default_event"
    ''' <summary>
    ''' Defines the Program Behaviour Event Name to trigger when the program loads
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property POP_DB_EventName() As String
        Get
            Return _POPEvnt
        End Get
        Set(ByVal value As String)
            ' ToLower folds case, so "Intro_Event" is stored as "intro_event" and names that
            ' differ only in case become identical; assigning Nothing throws.
            _POPEvnt = value.ToLower
        End Set
    End Property

    ' Holds weither or not this program is runing as a shell replacement
    Private _ShellReplacementMode As Boolean = False
    Public Property ShellReplacementMode() As Boolean
        Get
            Return _ShellReplacementMode
        End Get
        Set(ByVal value As Boolean)
            _ShellReplacementMode = value
        End Set
    End Property

    ' Holds weither Hotkeys require the CNTRL key to be pressed
    Private _hkCNTRL As Boolean = False
    Public Property HotkeysRequireCNTRL() As Boolean
        Get
            Return _hkCNTRL
        End Get
        Set(ByVal value As Boolean)
            _hkCNTRL = value
        End Set
    End Property

    ' Holds weither or not to run in MINI view mode
    Private _MiniMode As Boolean = False
    Public Property MiniMode() As Boolean
        Get
            Return _MiniMode
        End Get
        Set(ByVal value As Boolean)
            _MiniMode = value
        End Set
    End Property

    ' Holds the admin password
    Private _AdminPass As String = ""
    Public Property AdminPassword() As String
        Get
            Return _AdminPass
        End Get
        Set(ByVal value As String)
            _AdminPass = value
        End Set
    End Property

    ' Bug Resizing
    Private _BGResize As Boolean = True
    ''' <summary>
    ''' Starts True and is stored unchanged.
    ''' </summary>
    Public Property BGBug_ResizeToBGVideo() As Boolean
        Get
            Return _BGResize
        End Get
        Set(ByVal value As Boolean)
            _BGResize = value
        End Set
    End Property

    Private _EULA_Agreed As Boolean = False
    Public Property EULA_Agreed() As Boolean
        Get
            Return _EULA_Agreed
        End Get
        Set(ByVal value As Boolean)
            _EULA_Agreed = value
        End Set
    End Property

    ' USER DEFINED COLOR SELECTIONS
    Private iUser_Color1 As Integer = Color.FromArgb(255, 61, 188, 156).ToArgb
    ''' <summary>
    ''' Each FromArgb(255, r, g, b).ToArgb call puts alpha 255 in the top byte, so every swatch is a
    ''' negative Integer; for example, the first colour (255, 61, 188, 156) packs to hex FF3DBC9C.
    ''' </summary>
    Private iUser_Color2 As Integer = Color.FromArgb(255, 46, 204, 113).ToArgb
    Private iUser_Color3 As Integer = Color.FromArgb(255, 52, 152, 219).ToArgb
    Private iUser_Color4 As Integer = Color.FromArgb(255, 225, 0, 220).ToArgb
    Private iUser_Color5 As Integer = Color.FromArgb(255, 61, 86, 110).ToArgb
    Private iUser_Color6 As Integer = Color.FromArgb(255, 104, 234, 208).ToArgb
    Private iUser_Color7 As Integer = Color.FromArgb(255, 39, 174, 96).ToArgb
    Private iUser_Color8 As Integer = Color.FromArgb(255, 38, 68, 187).ToArgb
    Private iUser_Color9 As Integer = Color.FromArgb(255, 142, 68, 173).ToArgb
    Private iUser_Color10 As Integer = Color.FromArgb(255, 44, 62, 80).ToArgb
    Private iUser_Color11 As Integer = Color.FromArgb(255, 241, 196, 15).ToArgb
    Private iUser_Color12 As Integer = Color.FromArgb(255, 230, 126, 34).ToArgb
    Private iUser_Color13 As Integer = Color.FromArgb(255, 231, 76, 60).ToArgb
    Private iUser_Color14 As Integer = Color.FromArgb(255, 236, 240, 241).ToArgb
    Private iUser_Color15 As Integer = Color.FromArgb(255, 149, 165, 166).ToArgb
    Private iUser_Color16 As Integer = Color.FromArgb(255, 243, 156, 18).ToArgb
    Private iUser_Color17 As Integer = Color.FromArgb(255, 211, 84, 0).ToArgb
    Private iUser_Color18 As Integer = Color.FromArgb(255, 192, 57, 43).ToArgb
    Private iUser_Color19 As Integer = Color.FromArgb(255, 189, 195, 199).ToArgb
    Private iUser_Color20 As Integer = Color.FromArgb(255, 127, 140, 141).ToArgb

    ''' <summary>
    ''' Field initialisers run in declaration order, so all twenty iUser_Color values exist before
    ''' this array is built. The array holds copies of those Integers, so replacing an entry
    ''' (indexes 0 to 19) doesn't change the matching iUser_Color field, and changing a field
    ''' doesn't change the array.
    ''' </summary>
    Public iColorSwatches() As Integer = New Integer() {iUser_Color1, iUser_Color2, iUser_Color3, iUser_Color4, _
                                                        iUser_Color5, iUser_Color6, iUser_Color7, iUser_Color8, _
                                                        iUser_Color9, iUser_Color10, iUser_Color11, iUser_Color12, _
                                                        iUser_Color13, iUser_Color14, iUser_Color15, iUser_Color16, _
                                                        iUser_Color17, iUser_Color18, iUser_Color19, iUser_Color20}

    ''' <summary>
    ''' Starts True, so the default media-button style is on for a new settings object.
    ''' </summary>
    Private myUseDefaultMediaButtonStyle As Boolean = True
    Public Property MediaBTN_DefaultStyle() As Boolean
        Get
            Return myUseDefaultMediaButtonStyle
        End Get
        Set(ByVal value As Boolean)
            myUseDefaultMediaButtonStyle = value
        End Set
    End Property

    Private _SysName As String = ""
    Public Property SystemName() As String
        Get
            Return _SysName
        End Get
        Set(ByVal value As String)
            _SysName = value
        End Set
    End Property

    ''' <summary>
    ''' Each settings object owns a new clsMediaButton carrying that class's defaults, such as
    ''' Crossfade, InCubic and 0.5; the setter also accepts Nothing, after which Clip_Behaviour
    ''' returns Nothing.
    ''' </summary>
    Private _ClipBehaviour As New clsMediaButton
    Public Property Clip_Behaviour() As clsMediaButton
        Get
            Return _ClipBehaviour
        End Get
        Set(ByVal value As clsMediaButton)
            _ClipBehaviour = value
        End Set
    End Property
    
End Class
