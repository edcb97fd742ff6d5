' Holds the program's settings as one serializable object with a default for every value. Each
' value sits in a private field behind a property. Most properties pass values straight through.
' Several string setters drop empty or Nothing input, so a blank value cannot overwrite a default,
' and a few setters trim or lowercase what they store. Setting the hub domain rebuilds the full
' hub URI from the fixed prefix and port. The pixel-limit property works out its result from the
' selected model each time it is read. The public colour swatch array is filled from the twenty
' swatch fields when the object is constructed.
Imports Newtonsoft.Json

<Serializable()> Public Class clsProgramSettings

    Private _IrisLocationName As String = ""

    Private _IrisURI As String = ""
    ''' <summary>
    ''' The port keeps its leading colon, so it can be appended right after the host when the full
    ''' URI is built.
    ''' </summary>
    Private _IrisPort As String = ":8765"
    ''' <summary>
    ''' The full hub URI is put together as this prefix, then the host, then the port, with no
    ''' separators added between them.
    ''' </summary>
    Private _IrisPrefix As String = "WSS://"

    ''' <summary>
    ''' Stores the selected model. LaunchPadVersion_MaxPixelLoads pairs each member with the member
    ''' of the same name in LaunchPad_Model_MaxPixelLoads.
    ''' </summary>
    Public Enum LaunchPad_Models
        NotSet = 0
        ''' <summary>
        ''' This alias shares the value 0 with NotSet, so a stored 0 compares equal to either name.
        ''' It carries the XmlIgnore attribute.
        ''' </summary>
        <Xml.Serialization.XmlIgnore> NOT_SET = NotSet
        CG = 1
        MINI = 2
        PRO_3G = 3
        PRO_4k = 4
    End Enum

    ''' <summary>
    ''' The member names match LaunchPad_Models so the getter below can pair them one to one. CG and
    ''' PRO_4k equal the width times height products noted beside them.
    ''' </summary>
    Public Enum LaunchPad_Model_MaxPixelLoads
        NotSet = 0
        CG = 2073600     '1920 x 1080
        MINI = 2073601
        PRO_3G = 4147202
        PRO_4k = 8294400 '3840 x 2160
    End Enum

    ''' <summary>
    ''' Stays empty until either the domain or the full URI property is given a non-empty value.
    ''' </summary>
    Private _IrisHubFullURI As String = String.Empty

    Private _URL_License As String = "https://license.vendor.example"
    Private _URL_Version As String = "http://version.vendor.example"

    Private _HardwareWarrantyDate As String = ""
    Private _SoftwareWarrantyDate As String = ""
    Private _Organisation As String = ""
    ''' <summary>
    ''' Until assigned, this and the other Date fields hold the default Date value, which is
    ''' Date.MinValue.
    ''' </summary>
    Private _LastCallHomeDate As Date

    Private _DayOfLastEXE As Double = 255
    Private _SoftwareTmpLicense As String = ""
    Private _CurrentReleaseVer As String = ""
    Private _SnoozeDate As Date


    Private _Terms As Boolean = False
    Private _TOT As Integer = 500
    Private _LoadedProperly As Boolean = False
    Private _BackupServer As Boolean = True
    Private _PropertyIcons As Boolean = False

    Private _UseVSynch As Boolean = False
    Private _VS_FR As Double = 59.94

    Private _Debug As Boolean = False
    Private _ClipDirectory As String = "D:\LaunchpadContent\"
    Private _AutoLoad As Boolean = True
    Private _LastPage As String = ""

    ''' <summary>
    ''' The port is kept as text, so the default is the word NONE rather than a number, and any
    ''' string is accepted.
    ''' </summary>
    Private _TCPPort As String = "NONE"
    Private _UISize As String = "1280x1024"

    Private _POPEvnt As String = "default_event"

    Private _ShellReplacementMode As Boolean = False
    Private _hkCNTRL As Boolean = False

    ''' <summary>
    ''' Declared with the model enum type, but it holds pixel-load values cast into that type. A
    ''' .NET enum variable can hold a value with no named member, so 8294400 fits here.
    ''' </summary>
    Private _LaunchPadVersion_MaxPixelLoads As LaunchPad_Models = LaunchPad_Models.NotSet

    Private _AllowImproperlySizedMedia As Boolean = False
    Private _LaunchPadVersion As LaunchPad_Models = LaunchPad_Models.NotSet
    Private _AdminPass As String = ""
    Private _BGResize As Boolean = True

    Private _EULA_Agreed As Boolean = False

    Private _BULastMonth As Integer = 0

    ' Interface Colour
    Private iUser_Color1 As Integer = System.Drawing.Color.FromArgb(255, 61, 188, 156).ToArgb
    Private iUser_Color2 As Integer = System.Drawing.Color.FromArgb(255, 46, 204, 113).ToArgb
    Private iUser_Color3 As Integer = System.Drawing.Color.FromArgb(255, 52, 152, 219).ToArgb
    Private iUser_Color4 As Integer = System.Drawing.Color.FromArgb(255, 225, 0, 220).ToArgb
    Private iUser_Color5 As Integer = System.Drawing.Color.FromArgb(255, 61, 86, 110).ToArgb
    Private iUser_Color6 As Integer = System.Drawing.Color.FromArgb(255, 104, 234, 208).ToArgb
    Private iUser_Color7 As Integer = System.Drawing.Color.FromArgb(255, 39, 174, 96).ToArgb
    Private iUser_Color8 As Integer = System.Drawing.Color.FromArgb(255, 38, 68, 187).ToArgb
    Private iUser_Color9 As Integer = System.Drawing.Color.FromArgb(255, 142, 68, 173).ToArgb
    Private iUser_Color10 As Integer = System.Drawing.Color.FromArgb(255, 44, 62, 80).ToArgb
    Private iUser_Color11 As Integer = System.Drawing.Color.FromArgb(255, 241, 196, 15).ToArgb
    Private iUser_Color12 As Integer = System.Drawing.Color.FromArgb(255, 230, 126, 34).ToArgb
    Private iUser_Color13 As Integer = System.Drawing.Color.FromArgb(255, 231, 76, 60).ToArgb
    Private iUser_Color14 As Integer = System.Drawing.Color.FromArgb(255, 236, 240, 241).ToArgb
    Private iUser_Color15 As Integer = System.Drawing.Color.FromArgb(255, 149, 165, 166).ToArgb
    Private iUser_Color16 As Integer = System.Drawing.Color.FromArgb(255, 243, 156, 18).ToArgb
    Private iUser_Color17 As Integer = System.Drawing.Color.FromArgb(255, 211, 84, 0).ToArgb
    Private iUser_Color18 As Integer = System.Drawing.Color.FromArgb(255, 192, 57, 43).ToArgb
    Private iUser_Color19 As Integer = System.Drawing.Color.FromArgb(255, 189, 195, 199).ToArgb
    Private iUser_Color20 As Integer = System.Drawing.Color.FromArgb(255, 127, 140, 141).ToArgb
    ''' <summary>
    ''' Field initializers run in declaration order, so the twenty colour fields are set before this
    ''' array is built (indexes 0 to 19). The array holds copies of the integers, so later changes
    ''' to an iUser_ColorN field do not reach it. Callers can replace entries directly because the
    ''' array is public.
    ''' </summary>
    Public iColorSwatches As Integer() = {iUser_Color1, iUser_Color2, iUser_Color3, iUser_Color4, iUser_Color5, iUser_Color6, iUser_Color7, iUser_Color8, iUser_Color9, iUser_Color10, iUser_Color11, iUser_Color12, iUser_Color13, iUser_Color14, iUser_Color15, iUser_Color16, iUser_Color17, iUser_Color18, iUser_Color19, iUser_Color20}

    Private myUseDefaultMediaButtonStyle As Boolean = True  'Def style = hv most props set to NOTSET.

    Private _SysName As String = ""
    Private _SysFName As String = ""

    ''' <summary>
    ''' Each settings instance creates its own clsMediaButton here.
    ''' </summary>
    Private _ClipBehaviour As New clsMediaButton

    Private _Switcher_SelectedTransition As String = "Cut"
    Private _Switcher_Input1_SourceDesc As String = "Cam 1"
    Private _Switcher_Input2_SourceDesc As String = "Cam 2"
    Private _Switcher_Input3_SourceDesc As String = "Cam 3"
    Private _Switcher_Input4_SourceDesc As String = "Cam 4"

    '******************************************************************
    '******************************** IRIS SUPPORT ********************
    '******************************************************************
    ''' <summary>
    ''' Our CAD generated QR/barcode/etc reference name
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IrisLocationName As String
        Get
            Return _IrisLocationName
        End Get
        Set(value As String)
            ' In VB the = comparison treats Nothing as "", so both empty and Nothing are ignored.
            ' This also means the name cannot be cleared through this property.
            If Not value = "" Then
                _IrisLocationName = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' RR_Control client will establish a websocket/wss to this location to send its important data
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IrisHubIP_Domain As String
        Get
            Return _IrisURI
        End Get
        Set(value As String)
            If Not value = "" Then
                _IrisURI = value
                'also update the full uri
                IrisHubFullURI = IrisHubWSSPrefix + IrisHubIP_Domain + IrisHubCloudPort
            End If
        End Set
    End Property

    ''' <summary>
    ''' WSS/Secure connections only (defined port for hosted service. Is always 8765.)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property IrisHubCloudPort As String
        Get
            Return _IrisPort
        End Get
    End Property

    ''' <summary>
    ''' WSS/Secure Client connections only 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property IrisHubWSSPrefix As String
        Get
            Return _IrisPrefix
        End Get
    End Property

    ''' <summary>
    ''' ws://8.8.8.8:8765    (IP, Local)
    ''' WSS://localhost:8765 (unrouteable cross-domain attempts) 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IrisHubFullURI As String
        Get
            Return _IrisHubFullURI
        End Get
        Set(value As String)
            ' Empty or Nothing is ignored, so once set the full URI cannot be cleared here. A
            ' later domain assignment replaces whatever was stored through this setter.
            If Not value = "" Then
                _IrisHubFullURI = value
            End If
        End Set
    End Property

    Public Property URL_License As String
        Get
            Return _URL_License
        End Get
        Set(value As String)
            ' Unlike the Iris setters, this setter does no empty check, so the URL can be set to
            ' blank or Nothing.
            _URL_License = value
        End Set
    End Property

    Public Property URL_Version As String
        Get
            Return _URL_Version
        End Get
        Set(value As String)
            _URL_Version = value
        End Set
    End Property

    Public Property HardwareWarrantyDate As String
        Get
            Return _HardwareWarrantyDate
        End Get
        Set(value As String)
            ' The same rule applies here as in Organisation below: empty or Nothing keeps the
            ' earlier value.
            If Not value = "" Then
                _HardwareWarrantyDate = value
            End If
        End Set
    End Property

    Public Property SoftwareWarrantyDate As String
        Get
            Return _SoftwareWarrantyDate
        End Get
        Set(value As String)
            If Not value = "" Then
                _SoftwareWarrantyDate = value
            End If
        End Set
    End Property

    Public Property Organisation As String
        Get
            Return _Organisation
        End Get
        Set(value As String)
            If Not value = "" Then
                _Organisation = value
            End If

        End Set
    End Property

    Public Property LastCallHomeDate As Date
        Get
            Return _LastCallHomeDate
        End Get
        Set(value As Date)
            ' Stored without validation. The same holds for SnoozeRemindersUntil.
            _LastCallHomeDate = value
        End Set
    End Property

    Public Property DayOfLastEXE As Double
        Get
            Return _DayOfLastEXE
        End Get
        Set(value As Double)
            ' Any Double is accepted, including the 255 default.
            _DayOfLastEXE = value
        End Set
    End Property

    ''' <summary>
    ''' Grab/set the temporary license that can be added by the server.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SoftwareTempLicense As String
        Get
            Return _SoftwareTmpLicense
        End Get
        Set(value As String)

            _SoftwareTmpLicense = value

        End Set
    End Property

    Public Property CurrentReleaseVersion As String
        Get
            Return _CurrentReleaseVer
        End Get
        Set(value As String)
            ' Trim removes only leading and trailing whitespace; characters inside the string,
            ' such as dots, are untouched. Assigning Nothing throws, because Trim is called on the
            ' value.
            _CurrentReleaseVer = value.Trim 'remove all garbage. Got one reports of removing the dot.
        End Set
    End Property

    Public Property SnoozeRemindersUntil As Date
        Get
            Return _SnoozeDate
        End Get
        Set(value As Date)
            _SnoozeDate = value
        End Set
    End Property

    Public Property TermsOfServiceAgreement As Boolean
        Get
            Return _Terms
        End Get
        Set(value As Boolean)
            ' This flag is separate from EULA_Agreed; setting one does not change the other.
            _Terms = value
        End Set
    End Property

    Public Property TimeOnTargetDelay As Integer
        Get
            Return _TOT
        End Get
        Set(value As Integer)
            ' There is no range check, so zero or a negative delay is stored as given.
            _TOT = value
        End Set
    End Property

    Public Property SettingsWereLoadedProperly As Boolean
        Get
            Return _LoadedProperly
        End Get
        Set(value As Boolean)
            ' Nothing in this class sets the flag, so it stays False until a caller assigns it.
            _LoadedProperly = value
        End Set
    End Property

    Public Property BackupServerExists As Boolean
        Get
            Return _BackupServer
        End Get
        Set(value As Boolean)
            _BackupServer = value
        End Set
    End Property


    Public Property ShowClipPropertyIcons As Boolean
        Get
            Return _PropertyIcons
        End Get
        Set(value As Boolean)
            _PropertyIcons = value
        End Set
    End Property

    Public Property UseVSynch As Boolean
        Get
            Return _UseVSynch
        End Get
        Set(value As Boolean)
            _UseVSynch = value
        End Set
    End Property

    Public Property VSynch_DesiredFrameRate As Double
        Get
            Return _VS_FR
        End Get
        Set(value As Double)
            ' Any Double is stored, with no check against the UseVSynch flag.
            _VS_FR = value
        End Set
    End Property

    Public Property Debug As Boolean
        Get
            Return _Debug
        End Get
        Set(value As Boolean)
            _Debug = value
        End Set
    End Property

    Public Property ClipDirectory As String
        Get
            Return _ClipDirectory
        End Get
        Set(value As String)
            ' The value is stored as given. No trailing backslash is added, although the default
            ' ends with one.
            If Not value = "" Then
                _ClipDirectory = value
            End If
        End Set
    End Property

    Public Property AutoLoadLastUsedBtnPage As Boolean
        Get
            Return _AutoLoad
        End Get
        Set(value As Boolean)
            _AutoLoad = value
        End Set
    End Property

    Public Property LastUsedBtnPage As String
        Get
            Return _LastPage
        End Get
        Set(value As String)
            ' Accepts any string, including empty; the AutoLoad flag is not checked here.
            _LastPage = value
        End Set
    End Property

    Property RemoteTCPPort As String
        Get
            Return _TCPPort
        End Get
        Set(value As String)
            _TCPPort = value
        End Set
    End Property

    Public Property frmUISize As String
        Get
            Return _UISize
        End Get
        Set(value As String)
            ' Kept as text in the same WxH form as the default; it is not parsed or checked here.
            _UISize = value
        End Set
    End Property

    ''' <summary>
    ''' Because of the system of an auto event/DB we need to default to something on UI load or they can just build a crashed public event DB/TBL.  MUST BE ALL LOWERCASE!
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property POP_DB_EventName As String
        Get
            Return _POPEvnt
        End Get
        Set(value As String)
            ' ToLower uses the current culture. For example, "Main_Event" is stored as
            ' "main_event". Assigning Nothing throws.
            _POPEvnt = value.ToLower
        End Set
    End Property

    Public Property ShellReplacementMode As Boolean
        Get
            Return _ShellReplacementMode
        End Get

        Set(value As Boolean)
            _ShellReplacementMode = value
        End Set
    End Property

    Public Property HotkeysRequireCNTRL As Boolean
        Get
            Return _hkCNTRL
        End Get
        Set(value As Boolean)
            _hkCNTRL = value
        End Set
    End Property

    ''' <summary>
    ''' Big undone UI limitation set in settings screen. Only enforced if NOTSET.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property LaunchPadVersion_MaxPixelLoads As LaunchPad_Model_MaxPixelLoads
        Get
            ' The getter recomputes on every read and writes its result into the cached field
            ' before returning it.
            If Not _LaunchPadVersion = LaunchPad_Models.NotSet Then
                ' A stored model value outside the four named members matches no branch. In that
                ' case the field keeps whatever an earlier read left there, which starts as 0.
                If _LaunchPadVersion = LaunchPad_Models.CG Then
                    ' For example, model CG sets the field to 2073600, held in a field of the
                    ' LaunchPad_Models type.
                    _LaunchPadVersion_MaxPixelLoads = CType(LaunchPad_Model_MaxPixelLoads.CG, LaunchPad_Models)
                ElseIf _LaunchPadVersion = LaunchPad_Models.MINI Then
                    _LaunchPadVersion_MaxPixelLoads = CType(LaunchPad_Model_MaxPixelLoads.MINI, LaunchPad_Models)
                ElseIf _LaunchPadVersion = LaunchPad_Models.PRO_3G Then
                    _LaunchPadVersion_MaxPixelLoads = CType(LaunchPad_Model_MaxPixelLoads.PRO_3G, LaunchPad_Models)
                ElseIf _LaunchPadVersion = LaunchPad_Models.PRO_4k Then
                    ' For PRO_4k the field becomes 8294400, which is 3840 times 2160.
                    _LaunchPadVersion_MaxPixelLoads = CType(LaunchPad_Model_MaxPixelLoads.PRO_4k, LaunchPad_Models)
                End If
            Else
                _LaunchPadVersion_MaxPixelLoads = LaunchPad_Models.NotSet
            End If

            ' Casting back to the pixel-load enum returns the member named like the model. For
            ' example, PRO_4k yields LaunchPad_Model_MaxPixelLoads.PRO_4k.
            Return CType(_LaunchPadVersion_MaxPixelLoads, LaunchPad_Model_MaxPixelLoads)

        End Get
    End Property

    Public Property AllowImproperlySizedMedia As Boolean
        Get
            Return _AllowImproperlySizedMedia
        End Get

        Set(value As Boolean)
            _AllowImproperlySizedMedia = value
        End Set
    End Property


    Public Property LaunchPadVersion As LaunchPad_Models
        Get
            Return _LaunchPadVersion
        End Get
        Set(value As LaunchPad_Models)
            ' Stored without a range check. The pixel-limit getter reads it on its next access.
            _LaunchPadVersion = value
        End Set
    End Property

    Public Property AdminPassword As String
        Get
            Return _AdminPass
        End Get
        Set(value As String)
            ' There is no empty check, so the password can be set to blank.
            _AdminPass = value
        End Set
    End Property


    ''' <summary>
    ''' Leave false and allow the system to auto resize your BG to ENGAGEE. Set false for better percentage of running on ENGAGEE's and MINI's. Setting true may cause some windows issues and errors on many native windows media.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property BGBug_ResizeToBGVideo As Boolean
        Get
            Return _BGResize
        End Get
        Set(value As Boolean)
            _BGResize = value
        End Set
    End Property

    Public Property EULA_Agreed As Boolean
        Get
            Return _EULA_Agreed
        End Get
        Set(value As Boolean)
            _EULA_Agreed = value
        End Set
    End Property


    Public Property ManualBackupReminder_LastReminderShown As Integer
        Get
            Return _BULastMonth
        End Get
        Set(value As Integer)
            ' A negative value is ignored and the previous value kept. For example, -1 leaves it
            ' at 0 by default; zero itself is accepted.
            If value >= 0 Then
                _BULastMonth = value
            End If
        End Set
    End Property


    Public Property MediaBTN_DefaultStyle As Boolean
        Get
            Return myUseDefaultMediaButtonStyle
        End Get

        Set(value As Boolean)
            myUseDefaultMediaButtonStyle = value
        End Set
    End Property

    ' System specific Settings
    Public Property SystemName As String
        Get
            Return _SysName
        End Get
        Set(value As String)
            ' Both system names accept any string, including empty or Nothing.
            _SysName = value
        End Set
    End Property

    Public Property SystemFriendlyName As String
        Get
            Return _SysFName
        End Get
        Set(value As String)
            _SysFName = value
        End Set
    End Property

    Public Property Clip_Behaviour As clsMediaButton
        Get
            Return _ClipBehaviour
        End Get
        Set(value As clsMediaButton)
            ' Accepts Nothing, which replaces the instance created when the settings object was
            ' constructed.
            _ClipBehaviour = value
        End Set
    End Property

    Public Property Switcher_SelectedTransition As String
        Get
            ' Because Nothing also equals "" in VB, either one is replaced with "Cut" and written
            ' back to the field. So setting "" and then reading returns "Cut".
            If _Switcher_SelectedTransition = "" Then '' Cut = default
                _Switcher_SelectedTransition = "Cut"
            End If

            Return _Switcher_SelectedTransition
        End Get
        Set(value As String)
            ' No check is made here; the fallback to Cut happens only in the getter.
            _Switcher_SelectedTransition = value
        End Set
    End Property

    Public Property Switcher_Input1_SourceDesc As String
        Get
            Return _Switcher_Input1_SourceDesc
        End Get
        Set(value As String)
            ' Each of the four input descriptions is free text stored as given. Their defaults run
            ' from Cam 1 to Cam 4.
            _Switcher_Input1_SourceDesc = value
        End Set
    End Property

    Public Property Switcher_Input2_SourceDesc As String
        Get
            Return _Switcher_Input2_SourceDesc
        End Get
        Set(value As String)
            _Switcher_Input2_SourceDesc = value
        End Set
    End Property

    Public Property Switcher_Input3_SourceDesc As String
        Get
            Return _Switcher_Input3_SourceDesc
        End Get
        Set(value As String)
            _Switcher_Input3_SourceDesc = value
        End Set
    End Property

    Public Property Switcher_Input4_SourceDesc As String
        Get
            Return _Switcher_Input4_SourceDesc
        End Get
        Set(value As String)
            _Switcher_Input4_SourceDesc = value
        End Set
    End Property

End Class
