''' <summary>
''' Holds licence, display, content and switcher settings, each with a default in its field
''' initializer. Several string setters ignore an empty value, so a blank entry keeps the previous
''' or default value.
''' </summary>
<Serializable()> Public Class clsProgramSettings
#Region "Contractual Settings"
    'Hardware and Software warranty dates for system
    Private _HardwareWarrantyDate As String = ""
    Public Property HardwareWarrantyDate() As String
        Get
            Return _HardwareWarrantyDate
        End Get
        Set(ByVal value As String)
            ' An empty value is ignored and the old date is kept. In Visual Basic, Nothing also
            ' compares equal to "", so Nothing is ignored too.
            If value <> "" Then
                _HardwareWarrantyDate = value
            End If
        End Set
    End Property
    Private _SoftwareWarrantyDate As String = ""
    Public Property SoftwareWarrantyDate() As String
        Get
            Return _SoftwareWarrantyDate
        End Get
        Set(ByVal value As String)
            ' Same empty-value rule as the hardware date.
            If value <> "" Then
                _SoftwareWarrantyDate = value
            End If
        End Set
    End Property

    'Organisation
    Private _Organisation As String = ""
    Public Property Organisation() As String
        Get
            Return _Organisation
        End Get
        Set(ByVal value As String)
            ' Empty or Nothing leaves the organisation unchanged, so it cannot be cleared through
            ' this property.
            If value <> "" Then
                _Organisation = value
            End If
        End Set
    End Property
    'warranty system phone home date
    Private _LastCallHomeDate As Date
    ''' <summary>
    ''' Left unset, this holds the Date default of 1 January in year 1, which is earlier than any
    ''' real date.
    ''' </summary>
    Public Property LastCallHomeDate() As Date
        Get
            Return _LastCallHomeDate
        End Get
        Set(ByVal value As Date)
            _LastCallHomeDate = value
        End Set
    End Property
    'LaunchPad does not look up the actual date from a web server
    'on an exe launch. Doing so would eliminate ability of user to change the system
    'date to circumvent the validation. Instead, the last day the current licence was known 
    'to be valid is continually updated.
    Private _DayOfLastEXE As Double = 255 'assume lic has expired until known
    Public Property DayOfLastEXE() As Double
        Get
            Return _DayOfLastEXE
        End Get
        Set(ByVal value As Double)
            _DayOfLastEXE = value
        End Set
    End Property

    'Software tmp license string, valid starts with SYS, if expired starts with #; one string set for both.
    Private _SoftwareTmpLicense As String = ""
    Public Property SoftwareTempLicense() As String
        Get
            Return _SoftwareTmpLicense
        End Get
        Set(ByVal value As String)
            ' Stored exactly as given. The SYS and # prefixes described above are neither checked
            ' nor added here.
            _SoftwareTmpLicense = value
        End Set
    End Property

    'set current release version
    Private _CurrentReleaseVer As String = ""
    Public Property CurrentReleaseVersion() As String
        Get
            Return _CurrentReleaseVer
        End Get
        Set(ByVal value As String)
            ' Trimmed on set, so a Nothing value throws instead of being stored.
            _CurrentReleaseVer = value.Trim
        End Set
    End Property

    'validation reminders can be snoozed until a date
    Private _SnoozeDate As Date
    ''' <summary>
    ''' Unset, this is the Date default, which lies before any real date.
    ''' </summary>
    Public Property SnoozeRemindersUntil() As Date
        Get
            Return _SnoozeDate
        End Get
        Set(ByVal value As Date)
            _SnoozeDate = value
        End Set
    End Property

    'terms of service agreement stored
    Private _Terms As Boolean = False
    Public Property TermsOfServiceAgreement() As Boolean
        Get
            Return _Terms
        End Get
        Set(ByVal value As Boolean)
            _Terms = value
        End Set
    End Property

    'flag to indicate that settings were not loaded from file
    Private _LoadedProperly As Boolean = False
    ''' <summary>
    ''' Starts False, so a new instance stays marked as not loaded until a caller sets it.
    ''' </summary>
    Public Property SettingsWereLoadedProperly() As Boolean
        Get
            Return _LoadedProperly
        End Get
        Set(ByVal value As Boolean)
            _LoadedProperly = value
        End Set
    End Property

    'is there a backup server present
    Private _BackupServer As Boolean = True
    ''' <summary>
    ''' Indicates whether this computer has a backup server it can load media from.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property BackupServerExists() As Boolean
        Get
            Return _BackupServer
        End Get
        Set(ByVal value As Boolean)
            _BackupServer = value
        End Set
    End Property

    'show media properties on clips
    Private _PropertyIcons As Boolean = False
    Public Property ShowClipPropertyIcons() As Boolean
        Get
            Return _PropertyIcons
        End Get
        Set(ByVal value As Boolean)
            _PropertyIcons = value
        End Set
    End Property

    'usevsynch
    Private _UseVSynch As Boolean = False
    Public Property UseVSynch() As Boolean
        Get
            Return _UseVSynch
        End Get
        Set(ByVal value As Boolean)
            _UseVSynch = value
        End Set
    End Property

    'VS FR
    Private _VS_FR As Double = 59.94
    ''' <summary>
    ''' Defaults to 59.94 frames per second. No range is checked here, so zero or negative values
    ''' are stored as given.
    ''' </summary>
    Public Property VSynch_DesiredFrameRate() As Double
        Get
            Return _VS_FR
        End Get
        Set(ByVal value As Double)
            _VS_FR = value
        End Set
    End Property

    'debug
    Private _Debug As Boolean = False
    Public Property Debug() As Boolean
        Get
            Return _Debug
        End Get
        Set(ByVal value As Boolean)
            _Debug = value
        End Set
    End Property

    'media directory
    Private _ClipDirectory As String = "D:\LaunchpadContent\"
    ''' <summary>
    ''' Content directory selected by the user. LaunchPad expects the folder to contain certain folders. It can create all the folders within this location
    ''' upon loading; otherwise, it will produce an error.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ClipDirectory() As String
        Get
            Return _ClipDirectory
        End Get
        Set(ByVal value As String)
            ' Empty or Nothing keeps the current folder. The default ends with a backslash, but a
            ' new value is stored as given, so callers cannot assume a trailing separator.
            If value <> "" Then
                _ClipDirectory = value
            End If
        End Set
    End Property

    'frmTouchClient autoload last used button page?
    Private _AutoLoad As Boolean = True
    Public Property AutoLoadLastUsedBtnPage() As Boolean
        Get
            Return _AutoLoad
        End Get
        Set(ByVal value As Boolean)
            _AutoLoad = value
        End Set
    End Property
    'last used frmTouchClient button page
    Private _LastPage As String = ""
    Public Property LastUsedBtnPage() As String
        Get
            Return _LastPage
        End Get
        Set(ByVal value As String)
            _LastPage = value
        End Set
    End Property
    'App TCP Port
    ''' <summary>
    ''' TCP port used for remote communication between a DrariVik Server and an instance of LaunchPad.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private _TCPPort As String = "NONE"
    ''' <summary>
    ''' Held as text with the default "NONE", so a reader must handle a non-numeric value before
    ''' treating it as a port number.
    ''' </summary>
    Public Property RemoteTCPPort() As String
        Get
            Return _TCPPort
        End Get
        Set(ByVal value As String)
            _TCPPort = value
        End Set
    End Property

    'frmTouch Size
    Private _UISize As String = "1280x1024" 'screen res; defaulted to 1280x1024
    ''' <summary>
    ''' Width and height share one string in the form of the default "1280x1024". It is not parsed
    ''' or checked here.
    ''' </summary>
    Public Property frmUISize() As String
        Get
            Return _UISize
        End Get
        Set(ByVal value As String)
            _UISize = value
        End Set
    End Property

    'popEventName (POP DB) - LOWERCASE!!!!
    Private _POPEvnt As String = "default_event"
    Public Property POP_DB_EventName() As String
        Get
            Return _POPEvnt
        End Get
        Set(ByVal value As String)
            ' Always stored in lower case, e.g. "Main_Event" becomes "main_event". A Nothing value
            ' throws.
            _POPEvnt = value.ToLower
        End Set
    End Property

    'shell repacement mode
    Private _ShellReplacementMode As Boolean = False
    Public Property ShellReplacementMode() As Boolean
        Get
            Return _ShellReplacementMode
        End Get
        Set(ByVal value As Boolean)
            _ShellReplacementMode = value
        End Set
    End Property

    'Hotkeys
    Private _hkCNTRL As Boolean = False
    Public Property HotkeysRequireCNTRL() As Boolean
        Get
            Return _hkCNTRL
        End Get
        Set(ByVal value As Boolean)
            _hkCNTRL = value
        End Set
    End Property

#Region "Pixel Load"
    'user-set version of LaunchPad they are running
    ''' <summary>
    ''' GetPixelCount() returns  maximum supported number of pixels as long value
    ''' </summary>
    ''' <remarks>supported number of pixels for CG and MINI is 1920 * 1080 = 2073600; 
    ''' Pro (3G) = 1920 * 1080 * 2 = 4147202; 
    ''' Pro (4K) = 3840 * 2160 = 8294400 </remarks>
    Private _LaunchPadVersion_MaxPixelLoads As LaunchPad_Model_MaxPixelLoads _
    = LaunchPad_Model_MaxPixelLoads.NotSet
    Private _LaunchPadVersion As LaunchPad_Models = LaunchPad_Models.NotSet
    ''' <summary>
    ''' Recomputed from LaunchPadVersion on every read and cached in the backing field. A model
    ''' value outside the enum matches no branch, so the previously cached value is returned, which
    ''' starts as NotSet.
    ''' </summary>
    Public ReadOnly Property LaunchPadVersion_MaxPixelLoads() As LaunchPad_Model_MaxPixelLoads
        Get
            If _LaunchPadVersion <> LaunchPad_Models.NotSet Then
                If _LaunchPadVersion = LaunchPad_Models.CG Then
                    _LaunchPadVersion_MaxPixelLoads = LaunchPad_Model_MaxPixelLoads.CG
                ElseIf _LaunchPadVersion = LaunchPad_Models.MINI Then
                    _LaunchPadVersion_MaxPixelLoads = LaunchPad_Model_MaxPixelLoads.MINI
                ElseIf _LaunchPadVersion = LaunchPad_Models.PRO_3G Then
                    _LaunchPadVersion_MaxPixelLoads = LaunchPad_Model_MaxPixelLoads.PRO_3G
                ElseIf _LaunchPadVersion = LaunchPad_Models.PRO_4k Then
                    _LaunchPadVersion_MaxPixelLoads = LaunchPad_Model_MaxPixelLoads.PRO_4k
                End If
            Else
                _LaunchPadVersion_MaxPixelLoads = LaunchPad_Model_MaxPixelLoads.NotSet
            End If

            Return _LaunchPadVersion_MaxPixelLoads
        End Get
    End Property
    ''' <summary>
    ''' Each value is the pixel budget itself, so it compares directly with width times height: CG
    ''' is 1920 * 1080 = 2073600 and PRO_4k is 3840 * 2160 = 8294400. MINI is one above CG so the
    ''' two members stay distinct, because equal values would compare equal and share one name.
    ''' </summary>
    Public Enum LaunchPad_Model_MaxPixelLoads
        NotSet = 0
        CG = 2073600
        MINI = 2073601
        PRO_3G = 4147202
        PRO_4k = 8294400
    End Enum

    ''' <summary>
    ''' NotSet = 0 is also the default of an unset field, so an unset model maps to a pixel load of
    ''' 0.
    ''' </summary>
    Public Enum LaunchPad_Models
        NotSet = 0
        CG = 1
        MINI = 2
        PRO_3G = 3
        PRO_4k = 4
    End Enum

    Public Property LaunchPadVersion() As LaunchPad_Models
        Get
            Return _LaunchPadVersion
        End Get
        Set(ByVal value As LaunchPad_Models)
            _LaunchPadVersion = value
        End Set
    End Property
#End Region

    'system admin password
    Private _AdminPass As String = ""
    ''' <summary>
    ''' No hashing happens in this setter; the value is kept exactly as passed in.
    ''' </summary>
    Public Property AdminPassword() As String
        Get
            Return _AdminPass
        End Get
        Set(ByVal value As String)
            'Remember this is returning value in MD5 HASH. Provided password in MD5 must
            'be exactly the same. The hashing is done in the form the setting is sent from
            'clsIni is set and anytime ReadentireFileINI is fired.
            _AdminPass = value
        End Set
    End Property
    'Indicates whether user wants to resize the occupied background video space on the start screen
    'of slectedburned into the BG vid on startup based on the monitor resolution in ServerInfo.ini.
    Private _BGResize As Boolean = True
    ''' <summary>
    ''' Indicates whether the video area of a button with a burned in background video
    ''' should be resized to the size of the video on the start screen.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property BGBug_ResizeToBGVideo() As Boolean
        Get
            Return _BGResize
        End Get
        Set(ByVal value As Boolean)
            _BGResize = value
        End Set
    End Property

    'Check to see if terms have been agreed to, this settings value needs to be set to TRUE to run LaunchPad.
    Private _EULA_Agreed As Boolean = False
    ''' <summary>
    ''' Indicates whether the end-user has agreed to LaunchPad EULA.
    ''' Without this setting set to TRUE, LaunchPad will not run.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property EULA_Agreed() As Boolean
        Get
            Return _EULA_Agreed
        End Get
        Set(ByVal value As Boolean)
            _EULA_Agreed = value
        End Set
    End Property
    Private _BULastMonth As Integer = 0
    ''' <summary>
    ''' Indicates the last month the end user has been shown a manual backup daily reminder.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ManualBackupReminder_LastReminderShown() As Integer
        Get
            Return _BULastMonth
        End Get
        Set(ByVal value As Integer)
            ' Negative values are ignored and the old value is kept. There is no upper bound, so a
            ' value above 12 is stored as given.
            If value >= 0 Then
                _BULastMonth = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' User selected colours
    ''' </summary>
    ''' <remarks></remarks>
    Private iUser_Color1 As Integer = Color.FromArgb(255, 61, 188, 156).ToArgb ' minty
    Private iUser_Color2 As Integer = Color.FromArgb(255, 46, 204, 113).ToArgb ' lime
    Private iUser_Color3 As Integer = Color.FromArgb(255, 52, 152, 219).ToArgb 'azure
    Private iUser_Color4 As Integer = Color.FromArgb(255, 225, 0, 220).ToArgb 'hot pink
    Private iUser_Color5 As Integer = Color.FromArgb(255, 61, 86, 110).ToArgb 'navy
    Private iUser_Color6 As Integer = Color.FromArgb(255, 104, 234, 208).ToArgb 'suda green
    Private iUser_Color7 As Integer = Color.FromArgb(255, 39, 174, 96).ToArgb 'crazy green
    Private iUser_Color8 As Integer = Color.FromArgb(255, 38, 68, 187).ToArgb 'majorelle blue
    Private iUser_Color9 As Integer = Color.FromArgb(255, 142, 68, 173).ToArgb 'wisteria
    Private iUser_Color10 As Integer = Color.FromArgb(255, 44, 62, 80).ToArgb 'wet asphalt
    Private iUser_Color11 As Integer = Color.FromArgb(255, 241, 196, 15).ToArgb 'sun flower
    Private iUser_Color12 As Integer = Color.FromArgb(255, 230, 126, 34).ToArgb 'carrot
    Private iUser_Color13 As Integer = Color.FromArgb(255, 231, 76, 60).ToArgb 'alizarin
    Private iUser_Color14 As Integer = Color.FromArgb(255, 236, 240, 241).ToArgb 'clouds
    Private iUser_Color15 As Integer = Color.FromArgb(255, 149, 165, 166).ToArgb 'concrete
    Private iUser_Color16 As Integer = Color.FromArgb(255, 243, 156, 18).ToArgb 'orange
    Private iUser_Color17 As Integer = Color.FromArgb(255, 211, 84, 0).ToArgb 'pump
    Private iUser_Color18 As Integer = Color.FromArgb(255, 192, 57, 43).ToArgb 'pomegranate
    Private iUser_Color19 As Integer = Color.FromArgb(255, 189, 195, 199).ToArgb 'silver
    Private iUser_Color20 As Integer = Color.FromArgb(255, 127, 140, 141).ToArgb 'asbestos
    ''' <summary>
    ''' Array of user selected colors used for color swatches.
    ''' </summary>
    ''' <remarks></remarks>
    Public iColorSwatches() As Integer = {iUser_Color1, _
iUser_Color2, _
iUser_Color3, _
iUser_Color4, _
iUser_Color5, _
iUser_Color6, _
iUser_Color7, _
iUser_Color8, _
iUser_Color9, _
iUser_Color10, _
iUser_Color11, _
iUser_Color12, _
iUser_Color13, _
iUser_Color14, _
iUser_Color15, _
iUser_Color16, _
iUser_Color17, _
iUser_Color18, _
iUser_Color19, _
iUser_Color20}

    Private myUseDefaultMediaButtonStyle As Boolean = True
    ''' <summary>
    ''' Indicates the default media button style to be used in all new media button instances created by the user
    ''' upon adding of a button to the page. User-selected properties will not be affected and will never be overwritten by this one.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MediaBTN_DefaultStyle() As Boolean
        Get
            Return myUseDefaultMediaButtonStyle
        End Get
        Set(ByVal value As Boolean)
            myUseDefaultMediaButtonStyle = value
        End Set
    End Property
    Private _SysName As String = ""
    Private _SysFName As String = ""

    ''' <summary>
    ''' System name indicates the name this client presents itself as to other devices on the network.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SystemName() As String
        Get
            Return _SysName
        End Get
        Set(ByVal value As String)
            _SysName = value
        End Set
    End Property


    ''' <summary>
    ''' System friendly name provides ability for user to change name displayed in this client's section of the hosting server's
    ''' lauchpad.ini file.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>System name string length must be &lt;= to 15</remarks>
    Public Property SystemFriendlyName() As String
        Get
            Return _SysFName
        End Get
        Set(ByVal value As String)
            ' This setter does not check length, so the 15-character limit in the remarks must be
            ' enforced by the caller.
            _SysFName = value
        End Set
    End Property

    ''' <summary>
    ''' Created with New for every settings instance, so it is not Nothing unless a caller assigns
    ''' Nothing.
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

#Region "Video Switcher Settings"
    Private _Switcher_SelectedTransition As String = "Cut"
    'STC transition chosen by user
    Public Property Switcher_SelectedTransition() As String
        Get
            ' An empty or Nothing value is replaced by "Cut" and stored on first read, so this
            ' property never returns an empty string.
            If _Switcher_SelectedTransition = "" Then _Switcher_SelectedTransition = "Cut"

            Return _Switcher_SelectedTransition
        End Get
        Set(ByVal value As String)
            _Switcher_SelectedTransition = value
        End Set
    End Property

    Private _Switcher_Input1_SourceDesc As String = "Cam 1"
    Public Property Switcher_Input1_SourceDesc() As String
        Get
            Return _Switcher_Input1_SourceDesc
        End Get
        Set(ByVal value As String)
            _Switcher_Input1_SourceDesc = value
        End Set
    End Property

    Private _Switcher_Input2_SourceDesc As String = "Cam 2"
    Public Property Switcher_Input2_SourceDesc() As String
        Get
            Return _Switcher_Input2_SourceDesc
        End Get
        Set(ByVal value As String)
            _Switcher_Input2_SourceDesc = value
        End Set
    End Property

    Private _Switcher_Input3_SourceDesc As String = "Cam 3"
    Public Property Switcher_Input3_SourceDesc() As String
        Get
            Return _Switcher_Input3_SourceDesc
        End Get
        Set(ByVal value As String)
            _Switcher_Input3_SourceDesc = value
        End Set
    End Property

    Private _Switcher_Input4_SourceDesc As String = "Cam 4"
    Public Property Switcher_Input4_SourceDesc() As String
        Get
            Return _Switcher_Input4_SourceDesc
        End Get
        Set(ByVal value As String)
            _Switcher_Input4_SourceDesc = value
        End Set
    End Property
#End Region
#End Region
End Class
