''' <summary>
''' Settings for two data feed channels, RTD1 and RTD2, and two XML stats sources. Each pair uses
''' its own fields, so a change to one channel's rules has to be repeated in the other.
''' </summary>
<Serializable()> Public Class clsRTDSettings

    'The following section of properties has been deprecated as of LP version 3. Leaving in file for backward compatibility only.
#Region "Depreciated Properites"
    'Enable RTD for NBClient use
    Private _EnableRTD As Boolean = False
    Public Property RTD1_Enabled() As Boolean
        Get
            Return _EnableRTD
        End Get
        Set(ByVal value As Boolean)
            _EnableRTD = value
        End Set
    End Property
    Private _EnableDTR As Boolean = False
    Public Property RTD1_UseDTR() As Boolean
        Get
            Return _EnableDTR
        End Get
        Set(ByVal value As Boolean)
            _EnableDTR = value
        End Set
    End Property
    Private _EnableRTS As Boolean = False
    Public Property RTD1_UseRTS() As Boolean
        Get
            Return _EnableRTS
        End Get
        Set(ByVal value As Boolean)
            _EnableRTS = value
        End Set
    End Property

    'Enable Shared Memory
    Private _EnableSM1 As Boolean = True
    ''' <summary>
    ''' Shared memory starts enabled, unlike the other RTD flags, which start False.
    ''' </summary>
    Public Property RTD1_SharedMemory() As Boolean
        Get
            Return _EnableSM1
        End Get
        Set(ByVal value As Boolean)
            _EnableSM1 = value
        End Set
    End Property

    'RTD com port name
    Private _RTDPort As String = ""
    Public Property RTD1_Connection() As String
        Get
            Return _RTDPort
        End Get
        Set(ByVal value As String)
            ' Trimmed on set, so reads never carry outer spaces. A Nothing value throws rather
            ' than being stored.
            _RTDPort = value.Trim
        End Set
    End Property
    Private _RTDdll As String = ""
    Public Property RTD1_DLLPath() As String
        Get
            Return _RTDdll
        End Get
        Set(ByVal value As String)
            _RTDdll = value.Trim
        End Set
    End Property
    Private _RTD1_OCM As String = ""
    Public Property RTD1_OnConnectMessage() As String
        Get
            Return _RTD1_OCM
        End Get
        Set(ByVal value As String)
            _RTD1_OCM = value.Trim
        End Set
    End Property
#End Region


    Private _EnableRTD2 As Boolean = False
    ''' <summary>
    ''' ENABLE RTD 2
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RTD2_Enabled() As Boolean
        Get
            Return _EnableRTD2
        End Get
        Set(ByVal value As Boolean)
            _EnableRTD2 = value
        End Set
    End Property
    Private _EnableDTR2 As Boolean = False
    Public Property RTD2_UseDTR() As Boolean
        Get
            Return _EnableDTR2
        End Get
        Set(ByVal value As Boolean)
            _EnableDTR2 = value
        End Set
    End Property
    Private _EnableRTS2 As Boolean = False
    Public Property RTD2_UseRTS() As Boolean
        Get
            Return _EnableRTS2
        End Get
        Set(ByVal value As Boolean)
            _EnableRTS2 = value
        End Set
    End Property
    Private _EnableSM2 As Boolean = True
    Public Property RTD2_SharedMemory() As Boolean
        Get
            Return _EnableSM2
        End Get
        Set(ByVal value As Boolean)
            _EnableSM2 = value
        End Set
    End Property
    Private _RTDPort2 As String = ""
    Public Property RTD2_Connection() As String
        Get
            Return _RTDPort2
        End Get
        Set(ByVal value As String)
            ' Same trimming rule as the RTD1 setters: outer spaces are removed, and Nothing
            ' throws.
            _RTDPort2 = value.Trim
        End Set
    End Property
    Private _RTDdll2 As String = ""
    Public Property RTD2_DLLPath() As String
        Get
            Return _RTDdll2
        End Get
        Set(ByVal value As String)
            _RTDdll2 = value.Trim
        End Set
    End Property
    Private _RTD2_OCM As String = ""
    Public Property RTD2_OnConnectMessage() As String
        Get
            Return _RTD2_OCM
        End Get
        Set(ByVal value As String)
            _RTD2_OCM = value.Trim
        End Set
    End Property

#Region "Statcrew RTD Settings"
    ''' <summary>
    ''' Statcrew XML Source Type enumerator
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum XMLSrcType
        ''' <summary>
        ''' NotSelected = 0 is also the default of an unset field, so a new instance has no source
        ''' chosen.
        ''' </summary>
        NotSelected = 0
        MappedDrive = 1
        FTPServer = 2
        URL = 3
    End Enum
    ''' <summary>
    ''' Type of the source of the Statcrew XML provided by the end user.
    ''' </summary>
    ''' <remarks></remarks>
    Private _srctype As XMLSrcType = XMLSrcType.NotSelected

    ''' <summary>
    ''' Sets/gets the type of the source of the XML file Launchpad will try pulling information from
    ''' </summary>
    ''' <remarks></remarks>
    Public Property StatCrewXMLSrcType() As XMLSrcType
        Get
            Return _srctype
        End Get
        Set(ByVal value As XMLSrcType)
            ' Any type other than FTPServer clears the FTP user name and password, even when the
            ' type already had that value. When settings are applied one by one, set the type
            ' before the FTP credentials or they are wiped. The URL credentials are kept.
            _srctype = value
            If value <> XMLSrcType.FTPServer Then
                _StatCrewFTP_PWD = ""
                _StatCrewFTP_Un = ""
            End If
        End Set
    End Property
    ''' <summary>
    ''' path to statcrew XML file
    ''' </summary>
    ''' <remarks></remarks>
    Private _StatCrewXMLPath As String = ""
    Public Property StatCrewXMLPath() As String
        Get
            Return _StatCrewXMLPath
        End Get
        Set(ByVal value As String)
            _StatCrewXMLPath = value
        End Set
    End Property
    ''' <summary>
    ''' parameter - value pair
    ''' </summary>
    ''' <remarks></remarks>
    Private _StatCrewXPathDef As String = ""
    Public Property StatCrewXPathDef() As String
        Get
            Return _StatCrewXPathDef
        End Get
        Set(ByVal value As String)
            _StatCrewXPathDef = value
        End Set
    End Property
    ''' <summary>
    ''' refresh time in seconds
    ''' </summary>
    ''' <remarks></remarks>
    Private _StatCrewRefreshTime As String = "30"
    ''' <summary>
    ''' The number of seconds is kept as text. The setter accepts any string, including empty or
    ''' non-numeric ones, so readers must parse it themselves.
    ''' </summary>
    Public Property StatCrewRefreshTimeInSeconds() As String
        Get
            Return _StatCrewRefreshTime
        End Get
        Set(ByVal value As String)
            _StatCrewRefreshTime = value

        End Set
    End Property
    'useFTP
    ''' <summary>
    ''' Indicates whether FTP source type is used; backwards compatibility
    ''' </summary>
    ''' <remarks></remarks>
    Private _StatCrewUseFTP As Boolean = False
    ''' <summary>
    ''' The getter always returns False, so anything that writes settings back from this property
    ''' records False. Setting True only switches the type to FTPServer, and setting False leaves
    ''' the type unchanged. This writes the field directly, so the credential clearing in
    ''' StatCrewXMLSrcType does not run.
    ''' </summary>
    Public Property StatCrewUseFTP() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                _srctype = XMLSrcType.FTPServer
            End If
        End Set
    End Property
    ''' <summary>
    ''' ftp username
    ''' </summary>
    ''' <remarks></remarks>
    Private _StatCrewFTP_Un As String = ""
    Public Property StatCrewFTP_Un() As String
        Get
            Return _StatCrewFTP_Un
        End Get
        Set(ByVal value As String)
            _StatCrewFTP_Un = value
        End Set
    End Property
    ''' <summary>
    ''' ftp password
    ''' </summary>
    ''' <remarks></remarks>
    Private _StatCrewFTP_PWD As String = ""
    ''' <summary>
    ''' Cleared whenever the source type is set to anything other than FTPServer.
    ''' </summary>
    Public Property StatCrewFTP_PWD() As String
        Get
            Return _StatCrewFTP_PWD
        End Get
        Set(ByVal value As String)
            _StatCrewFTP_PWD = value
        End Set
    End Property
    ''' <summary>
    ''' URL username
    ''' </summary>
    ''' <remarks></remarks>
    Private _StatCrewHTTP_Un As String = ""
    Public Property StatCrewHTTP_Un() As String
        Get
            Return _StatCrewHTTP_Un
        End Get
        Set(ByVal value As String)
            _StatCrewHTTP_Un = value
        End Set
    End Property
    ''' <summary>
    ''' URL password
    ''' </summary>
    ''' <remarks></remarks>
    Private _StatCrewHTTP_PWD As String = ""
    ''' <summary>
    ''' The URL credentials are not cleared when the source type changes, unlike the FTP ones.
    ''' </summary>
    Public Property StatCrewHTTP_PWD() As String
        Get
            Return _StatCrewHTTP_PWD
        End Get
        Set(ByVal value As String)
            _StatCrewHTTP_PWD = value
        End Set
    End Property
#End Region

#Region "Statcrew 2 RTD Settings"
    ''' <summary>
    ''' Type of the source of the Statcrew XML provided by the end user.
    ''' </summary>
    ''' <remarks></remarks>
    Private _srctype2 As XMLSrcType = XMLSrcType.NotSelected

    ''' <summary>
    ''' Sets/gets the type of the source of the XML file Launchpad will try pulling information from
    ''' </summary>
    ''' <remarks></remarks>
    Public Property StatCrew2XMLSrcType() As XMLSrcType
        Get
            Return _srctype2
        End Get
        Set(ByVal value As XMLSrcType)
            ' Same clearing rule as StatCrewXMLSrcType, so set the type before StatCrew2FTP_Un and
            ' StatCrew2FTP_PWD.
            _srctype2 = value
            If value <> XMLSrcType.FTPServer Then
                _StatCrew2FTP_PWD = ""
                _StatCrew2FTP_Un = ""
            End If
        End Set
    End Property
    ''' <summary>
    ''' path to statcrew 2 XML file
    ''' </summary>
    ''' <remarks></remarks>
    Private _StatCrew2XMLPath As String = ""
    Public Property StatCrew2XMLPath() As String
        Get
            Return _StatCrew2XMLPath
        End Get
        Set(ByVal value As String)
            _StatCrew2XMLPath = value
        End Set
    End Property
    ''' <summary>
    ''' parameter - value pair
    ''' </summary>
    ''' <remarks></remarks>
    Private _StatCrew2XPathDef As String = ""
    Public Property StatCrew2XPathDef() As String
        Get
            Return _StatCrew2XPathDef
        End Get
        Set(ByVal value As String)
            _StatCrew2XPathDef = value
        End Set
    End Property
    ''' <summary>
    ''' refresh time in seconds
    ''' </summary>
    ''' <remarks></remarks>
    Private _StatCrew2RefreshTime As String = "30"
    ''' <summary>
    ''' Also stored as text with a default of "30", and not parsed here.
    ''' </summary>
    Public Property StatCrew2RefreshTimeInSeconds() As String
        Get
            Return _StatCrew2RefreshTime
        End Get
        Set(ByVal value As String)
            _StatCrew2RefreshTime = value

        End Set
    End Property
    'useFTP
    ''' <summary>
    ''' Indicates whether FTP source type is used; backwards compatibility
    ''' </summary>
    ''' <remarks></remarks>
    Private _StatCrew2UseFTP As Boolean = False
    Public Property StatCrew2UseFTP() As Boolean
        Get
            ' Same as StatCrewUseFTP: it always reads False, and True only sets the second
            ' source's type to FTPServer.
            Return False
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                _srctype2 = XMLSrcType.FTPServer
            End If
        End Set
    End Property
    ''' <summary>
    ''' ftp username
    ''' </summary>
    ''' <remarks></remarks>
    Private _StatCrew2FTP_Un As String = ""
    Public Property StatCrew2FTP_Un() As String
        Get
            Return _StatCrew2FTP_Un
        End Get
        Set(ByVal value As String)
            _StatCrew2FTP_Un = value
        End Set
    End Property
    ''' <summary>
    ''' ftp password
    ''' </summary>
    ''' <remarks></remarks>
    Private _StatCrew2FTP_PWD As String = ""
    Public Property StatCrew2FTP_PWD() As String
        Get
            Return _StatCrew2FTP_PWD
        End Get
        Set(ByVal value As String)
            _StatCrew2FTP_PWD = value
        End Set
    End Property
    ''' <summary>
    ''' URL username
    ''' </summary>
    ''' <remarks></remarks>
    Private _StatCrew2HTTP_Un As String = ""
    Public Property StatCrew2HTTP_Un() As String
        Get
            Return _StatCrew2HTTP_Un
        End Get
        Set(ByVal value As String)
            _StatCrew2HTTP_Un = value
        End Set
    End Property
    ''' <summary>
    ''' URL password
    ''' </summary>
    ''' <remarks></remarks>
    Private _StatCrew2HTTP_PWD As String = ""
    Public Property StatCrew2HTTP_PWD() As String
        Get
            Return _StatCrew2HTTP_PWD
        End Get
        Set(ByVal value As String)
            _StatCrew2HTTP_PWD = value
        End Set
    End Property

#End Region

End Class
