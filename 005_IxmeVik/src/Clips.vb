' Holds several settings and data classes plus a small script runner. clsScripts is built with a
' media folder and, when asked, launches every file found in that folder's Startup or Shutdown
' subfolder, creating the subfolder instead if it is missing. clsRTDSettings keeps four parallel
' slots of connection settings and two parallel groups of XML source settings. Each RTD slot is
' reachable through its own numbered properties or through indexed properties that route a slot
' number from 1 to 4 to them. The roster, scaler and process classes are plain holders whose
' fields other code fills and reads.
Imports System.IO

#Region "StatCrew"
''' <summary>
''' Both the outer class and the nested Players class carry Serializable, because runtime
''' serialization of the roster also has to serialize every element of the player array.
''' </summary>
<Serializable()> _
Public Class clsStatCrewRoster
    ''' <summary>
    ''' Public array with no initializer, so it is Nothing until a caller assigns it; nothing in
    ''' this class creates or resizes it.
    ''' </summary>
    Public _players As Players()
    <Serializable()> _
    Public Class Players
        ''' <summary>
        ''' The fields start as empty strings so the Trim calls in the getters never run on Nothing
        ''' for a fresh instance. The setters call Trim on the incoming value, so assigning Nothing
        ''' throws.
        ''' </summary>
        Private _Team As String = ""
        Private _PlayerName As String = ""
        Private _HeadshotImagePath As String = ""

        ''' <summary>
        ''' Trimmed on both set and get, so assigning "  Home " stores and returns "Home".
        ''' </summary>
        Public Property Team() As String
            Get
                Return _Team.Trim
            End Get
            Set(ByVal value As String)
                _Team = value.Trim
            End Set
        End Property
        Public Property PlayerName() As String
            Get
                Return _PlayerName.Trim
            End Get
            Set(ByVal value As String)
                _PlayerName = value.Trim
            End Set
        End Property
        ''' <summary>
        ''' Unlike Team and PlayerName, the headshot path is stored and returned exactly as given:
        ''' no trimming, and Nothing is accepted.
        ''' </summary>
        Public Property HeadshotImagePath() As String
            Get
                Return _HeadshotImagePath
            End Get
            Set(ByVal value As String)
                _HeadshotImagePath = value
            End Set
        End Property
    End Class
End Class
#End Region
''' <summary>
''' Runs user-placed files at program start or stop. The media folder is fixed at construction, and
''' both public methods hand off to SearchDir with a flag choosing the subfolder.
''' </summary>
Public Class clsScripts
    Private myMediaPath As String
    ''' <summary>
    ''' Passing Nothing throws on EndsWith, so a real path is required.
    ''' </summary>
    Sub New(ByVal MediaPath As String)
        ' Ensures the path ends in a backslash so later concatenation makes a child folder:
        ' "D:\Media" becomes "D:\Media\", and the startup folder checked is "D:\Media\Startup".
        If Not MediaPath.EndsWith("\") Then MediaPath &= "\"

        myMediaPath = MediaPath
    End Sub
    ''' <summary>
    '''  Runs all files in the media path\Startup folder
    ''' </summary>
    Public Sub RunStartupScripts()
        'Check for the existance the the startup directory
        If Directory.Exists(myMediaPath & "Startup") Then
            ' Files run only when the folder already exists. On the first call with no folder, the
            ' folder is created and nothing runs, so files placed there later run on the next
            ' call.
            SearchDir(True) 'True = Work on startup files
        Else
            ' Any failure to create the folder, such as a bad path or no permission, is swallowed:
            ' nothing runs and no error reaches the caller.
            Try
                Directory.CreateDirectory(myMediaPath & "Startup")
            Catch ex As Exception

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Runs all files in the media path\Shutdown folder
    ''' </summary>
    Public Sub RunShutdownScripts()
        'Check for the existance the the shutdown directory
        If Directory.Exists(myMediaPath & "Shutdown") Then
            ' Same rule as startup: a missing Shutdown folder is created and nothing runs on that
            ' call.
            SearchDir(False) 'False = Shutdown files
        Else
            Try
                Directory.CreateDirectory(myMediaPath & "Shutdown")
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Lists only the top-level files of the chosen subfolder, because GetFiles is called without a
    ''' recursive option. The order is whatever GetFiles returns, which is not guaranteed to be
    ''' sorted. Each file is handed to Process.Start by path, so the system opens it with its
    ''' associated program. Nothing waits for a started process to finish, so the files run
    ''' alongside one another and alongside the caller.
    ''' </summary>
    Private Sub SearchDir(ByVal Startup As Boolean)
        If Startup Then 'We are working with startup files
            Dim aryStartup As String()
            Try
                ' If the listing fails, for example because the folder was removed after the
                ' existence check, the array becomes Nothing and the loop below is skipped.
                aryStartup = Directory.GetFiles(myMediaPath & "Startup")
            Catch ex As Exception
                aryStartup = Nothing
            End Try
            If aryStartup IsNot Nothing Then
                For i As Integer = 0 To aryStartup.Length - 1
                    Try
                        ' Only the startup branch checks glob_FileExists before launching. Each
                        ' file has its own Try blocks, so an exception from the check or from the
                        ' launch skips just that file and the rest still run.
                        If glob_FileExists(aryStartup(i)) Then
                            Try
                                Process.Start(aryStartup(i))
                            Catch ex As Exception

                            End Try
                        End If
                    Catch ex As Exception

                    End Try
                Next
            End If
        Else 'We are working with shutdown files
            Dim aryShutdown As String()
            Try
                aryShutdown = Directory.GetFiles(myMediaPath & "Shutdown")
            Catch ex As Exception
                aryShutdown = Nothing
            End Try
            If aryShutdown IsNot Nothing Then
                For i As Integer = 0 To aryShutdown.Length - 1
                    Try
                        ' The shutdown branch launches each listed path without a prior existence
                        ' check. Its per-file Try keeps one failed launch from stopping the
                        ' remaining files.
                        Process.Start(aryShutdown(i))
                    Catch ex As Exception

                    End Try
                Next
            End If
        End If
    End Sub
End Class

''' <summary>
''' Plain holder of device connection fields, all public strings with defaults. pset and screen
''' default to the string "1", not a number.
''' </summary>
Public Class clsScalerInfo
    Public ip As String = ""
    Public pset As String = "1"
    Public screen As String = "1"
    ''' <summary>
    ''' The JsonProperty attributes make Json.NET read and write these two fields under the names
    ''' sUsername and sPassword. Every other field keeps its own name in JSON.
    ''' </summary>
    <Newtonsoft.Json.JsonProperty("sUsername")> Public usr As String = ""
    <Newtonsoft.Json.JsonProperty("sPassword")> Public pswd As String = ""
    Public manu As String = ""
    Public model As String = ""

    Sub New()

    End Sub
End Class
''' <summary>
''' Four RTD slots and two XML source groups, each a parallel copy of the same fields with a numeric
''' suffix. A change to one slot's handling has to be repeated for the others to keep them alike.
''' </summary>
<Serializable()> _
Public Class clsRTDSettings
    ''' <summary>
    ''' NotSelected is the first member, value 0, and is the starting source type for both XML
    ''' groups.
    ''' </summary>
    Public Enum XMLSrcType
        NotSelected
        MappedDrive
        FTPServer
        URL
    End Enum
    Private _EnableRTD As Boolean = False
    Private _EnableDTR As Boolean = False
    Private _EnableRTS As Boolean = False
    ''' <summary>
    ''' In every slot the shared-memory flag defaults to True, while the enabled, DTR and RTS flags
    ''' default to False.
    ''' </summary>
    Private _EnableSM1 As Boolean = True
    Private _RTDPort As String = ""
    Private _RTDdll As String = ""
    Private _RTD1_OCM As String = ""

    Private _EnableRTD2 As Boolean = False
    Private _EnableDTR2 As Boolean = False
    Private _EnableRTS2 As Boolean = False
    Private _EnableSM2 As Boolean = True
    Private _RTDPort2 As String = ""
    Private _RTDdll2 As String = ""
    Private _RTD2_OCM As String = ""

    Private _EnableRTD3 As Boolean = False
    Private _EnableDTR3 As Boolean = False
    Private _EnableRTS3 As Boolean = False
    Private _EnableSM3 As Boolean = True
    Private _RTDPort3 As String = ""
    Private _RTDdll3 As String = ""
    Private _RTD3_OCM As String = ""

    Private _EnableRTD4 As Boolean = False
    Private _EnableDTR4 As Boolean = False
    Private _EnableRTS4 As Boolean = False
    Private _EnableSM4 As Boolean = True
    Private _RTDPort4 As String = ""
    Private _RTDdll4 As String = ""
    Private _RTD4_OCM As String = ""

    Public Property RTD1_Enabled() As Boolean
        Get
            Return _EnableRTD
        End Get
        Set(ByVal value As Boolean)
            _EnableRTD = value
        End Set
    End Property
    Public Property RTD1_UseDTR() As Boolean
        Get
            Return _EnableDTR
        End Get
        Set(ByVal value As Boolean)
            _EnableDTR = value
        End Set
    End Property
    Public Property RTD1_UseRTS() As Boolean
        Get
            Return _EnableRTS
        End Get
        Set(ByVal value As Boolean)
            _EnableRTS = value
        End Set
    End Property
    Public Property RTD1_SharedMemory() As Boolean
        Get
            Return _EnableSM1
        End Get
        Set(ByVal value As Boolean)
            _EnableSM1 = value
        End Set
    End Property
    ''' <summary>
    ''' The connection, DLL path and on-connect message setters all trim the value, so Nothing
    ''' throws, and surrounding spaces are never stored.
    ''' </summary>
    Public Property RTD1_Connection() As String
        Get
            Return _RTDPort
        End Get
        Set(ByVal value As String)
            _RTDPort = value.Trim
        End Set
    End Property
    Public Property RTD1_DLLPath() As String
        Get
            Return _RTDdll
        End Get
        Set(ByVal value As String)
            _RTDdll = value.Trim
        End Set
    End Property
    Public Property RTD1_OnConnectMessage() As String
        Get
            Return _RTD1_OCM
        End Get
        Set(ByVal value As String)
            _RTD1_OCM = value.Trim
        End Set
    End Property

    Public Property RTD2_Enabled() As Boolean
        Get
            Return _EnableRTD2
        End Get
        Set(ByVal value As Boolean)
            _EnableRTD2 = value
        End Set
    End Property
    Public Property RTD2_UseDTR() As Boolean
        Get
            Return _EnableDTR2
        End Get
        Set(ByVal value As Boolean)
            _EnableDTR2 = value
        End Set
    End Property
    Public Property RTD2_UseRTS() As Boolean
        Get
            Return _EnableRTS2
        End Get
        Set(ByVal value As Boolean)
            _EnableRTS2 = value
        End Set
    End Property
    Public Property RTD2_SharedMemory() As Boolean
        Get
            Return _EnableSM2
        End Get
        Set(ByVal value As Boolean)
            _EnableSM2 = value
        End Set
    End Property
    Public Property RTD2_Connection() As String
        Get
            Return _RTDPort2
        End Get
        Set(ByVal value As String)
            _RTDPort2 = value.Trim
        End Set
    End Property
    Public Property RTD2_DLLPath() As String
        Get
            Return _RTDdll2
        End Get
        Set(ByVal value As String)
            _RTDdll2 = value.Trim
        End Set
    End Property
    Public Property RTD2_OnConnectMessage() As String
        Get
            Return _RTD2_OCM
        End Get
        Set(ByVal value As String)
            _RTD2_OCM = value.Trim
        End Set
    End Property

    Public Property RTD3_Enabled() As Boolean
        Get
            Return _EnableRTD3
        End Get
        Set(ByVal value As Boolean)
            _EnableRTD3 = value
        End Set
    End Property
    Public Property RTD3_UseDTR() As Boolean
        Get
            Return _EnableDTR3
        End Get
        Set(ByVal value As Boolean)
            _EnableDTR3 = value
        End Set
    End Property
    Public Property RTD3_UseRTS() As Boolean
        Get
            Return _EnableRTS3
        End Get
        Set(ByVal value As Boolean)
            _EnableRTS3 = value
        End Set
    End Property
    Public Property RTD3_SharedMemory() As Boolean
        Get
            Return _EnableSM3
        End Get
        Set(ByVal value As Boolean)
            _EnableSM3 = value
        End Set
    End Property
    Public Property RTD3_Connection() As String
        Get
            Return _RTDPort3
        End Get
        Set(ByVal value As String)
            _RTDPort3 = value.Trim
        End Set
    End Property
    Public Property RTD3_DLLPath() As String
        Get
            Return _RTDdll3
        End Get
        Set(ByVal value As String)
            _RTDdll3 = value.Trim
        End Set
    End Property
    Public Property RTD3_OnConnectMessage() As String
        Get
            Return _RTD3_OCM
        End Get
        Set(ByVal value As String)
            _RTD3_OCM = value.Trim
        End Set
    End Property

    Public Property RTD4_Enabled() As Boolean
        Get
            Return _EnableRTD4
        End Get
        Set(ByVal value As Boolean)
            _EnableRTD4 = value
        End Set
    End Property
    Public Property RTD4_UseDTR() As Boolean
        Get
            Return _EnableDTR4
        End Get
        Set(ByVal value As Boolean)
            _EnableDTR4 = value
        End Set
    End Property
    Public Property RTD4_UseRTS() As Boolean
        Get
            Return _EnableRTS4
        End Get
        Set(ByVal value As Boolean)
            _EnableRTS4 = value
        End Set
    End Property
    Public Property RTD4_SharedMemory() As Boolean
        Get
            Return _EnableSM4
        End Get
        Set(ByVal value As Boolean)
            _EnableSM4 = value
        End Set
    End Property
    Public Property RTD4_Connection() As String
        Get
            Return _RTDPort4
        End Get
        Set(ByVal value As String)
            _RTDPort4 = value.Trim
        End Set
    End Property
    Public Property RTD4_DLLPath() As String
        Get
            Return _RTDdll4
        End Get
        Set(ByVal value As String)
            _RTDdll4 = value.Trim
        End Set
    End Property
    Public Property RTD4_OnConnectMessage() As String
        Get
            Return _RTD4_OCM
        End Get
        Set(ByVal value As String)
            _RTD4_OCM = value.Trim
        End Set
    End Property

    ''' <summary>
    ''' Default makes settings(n) shorthand for this property. Slot 2, for example, maps to
    ''' RTD2_Enabled, so settings(2) = True sets it. Any n outside 1 to 4 reads as False, and a
    ''' write to such an n is ignored. The values live only in the numbered properties; this indexed
    ''' view is marked XmlIgnore.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> _
    Default Public Property RTD_Enabled(ByVal n As Integer) As Boolean
        Get
            Select Case n
                Case 1
                    Return RTD1_Enabled
                Case 2
                    Return RTD2_Enabled
                Case 3
                    Return RTD3_Enabled
                Case 4
                    Return RTD4_Enabled
            End Select
            Return False
        End Get
        Set(ByVal value As Boolean)
            Select Case n
                Case 1
                    RTD1_Enabled = value
                Case 2
                    RTD2_Enabled = value
                Case 3
                    RTD3_Enabled = value
                Case 4
                    RTD4_Enabled = value
            End Select
        End Set
    End Property
    ''' <summary>
    ''' Routes slot numbers 1 to 4 the same way as RTD_Enabled. An out-of-range n reads False and a
    ''' write to it is dropped.
    ''' </summary>
    Public Property RTD_UseDTR(ByVal n As Integer) As Boolean
        Get
            Select Case n
                Case 1
                    Return RTD1_UseDTR
                Case 2
                    Return RTD2_UseDTR
                Case 3
                    Return RTD3_UseDTR
                Case 4
                    Return RTD4_UseDTR
            End Select
            Return False
        End Get
        Set(ByVal value As Boolean)
            Select Case n
                Case 1
                    RTD1_UseDTR = value
                Case 2
                    RTD2_UseDTR = value
                Case 3
                    RTD3_UseDTR = value
                Case 4
                    RTD4_UseDTR = value
            End Select
        End Set
    End Property
    Public Property RTD_UseRTS(ByVal n As Integer) As Boolean
        Get
            Select Case n
                Case 1
                    Return RTD1_UseRTS
                Case 2
                    Return RTD2_UseRTS
                Case 3
                    Return RTD3_UseRTS
                Case 4
                    Return RTD4_UseRTS
            End Select
            Return False
        End Get
        Set(ByVal value As Boolean)
            Select Case n
                Case 1
                    RTD1_UseRTS = value
                Case 2
                    RTD2_UseRTS = value
                Case 3
                    RTD3_UseRTS = value
                Case 4
                    RTD4_UseRTS = value
            End Select
        End Set
    End Property
    Public Property RTD_SharedMemory(ByVal n As Integer) As Boolean
        Get
            Select Case n
                Case 1
                    Return RTD1_SharedMemory
                Case 2
                    Return RTD2_SharedMemory
                Case 3
                    Return RTD3_SharedMemory
                Case 4
                    Return RTD4_SharedMemory
            End Select
            Return False
        End Get
        Set(ByVal value As Boolean)
            Select Case n
                Case 1
                    RTD1_SharedMemory = value
                Case 2
                    RTD2_SharedMemory = value
                Case 3
                    RTD3_SharedMemory = value
                Case 4
                    RTD4_SharedMemory = value
            End Select
        End Set
    End Property
    ''' <summary>
    ''' Writes go through the numbered setters, so the trimming there still applies. An out-of-range
    ''' n reads as an empty string rather than Nothing.
    ''' </summary>
    Public Property RTD_Connection(ByVal n As Integer) As String
        Get
            Select Case n
                Case 1
                    Return RTD1_Connection
                Case 2
                    Return RTD2_Connection
                Case 3
                    Return RTD3_Connection
                Case 4
                    Return RTD4_Connection
            End Select
            Return ""
        End Get
        Set(ByVal value As String)
            Select Case n
                Case 1
                    RTD1_Connection = value
                Case 2
                    RTD2_Connection = value
                Case 3
                    RTD3_Connection = value
                Case 4
                    RTD4_Connection = value
            End Select
        End Set
    End Property
    Public Property RTD_DLLPath(ByVal n As Integer) As String
        Get
            Select Case n
                Case 1
                    Return RTD1_DLLPath
                Case 2
                    Return RTD2_DLLPath
                Case 3
                    Return RTD3_DLLPath
                Case 4
                    Return RTD4_DLLPath
            End Select
            Return ""
        End Get
        Set(ByVal value As String)
            Select Case n
                Case 1
                    RTD1_DLLPath = value
                Case 2
                    RTD2_DLLPath = value
                Case 3
                    RTD3_DLLPath = value
                Case 4
                    RTD4_DLLPath = value
            End Select
        End Set
    End Property
    ''' <summary>
    ''' Routes the on-connect message like the other indexed properties. A write with an n outside 1
    ''' to 4 changes nothing.
    ''' </summary>
    Public Property RTD_OnConnectMessage(ByVal n As Integer) As String
        Get
            Select Case n
                Case 1
                    Return RTD1_OnConnectMessage
                Case 2
                    Return RTD2_OnConnectMessage
                Case 3
                    Return RTD3_OnConnectMessage
                Case 4
                    Return RTD4_OnConnectMessage
            End Select
            Return ""
        End Get
        Set(ByVal value As String)
            Select Case n
                Case 1
                    RTD1_OnConnectMessage = value
                Case 2
                    RTD2_OnConnectMessage = value
                Case 3
                    RTD3_OnConnectMessage = value
                Case 4
                    RTD4_OnConnectMessage = value
            End Select
        End Set
    End Property


    ''' <summary>
    ''' Second block of settings: two XML source groups with identical fields, the second marked by
    ''' a 2 in each name.
    ''' </summary>
    Private _srctype As XMLSrcType = XMLSrcType.NotSelected
    Private _StatCrewXMLPath As String = ""
    Private _StatCrewXPathDef As String = ""
    ''' <summary>
    ''' The refresh interval is kept as the text "30" and never parsed here, so any number check or
    ''' conversion is left to the code that reads it.
    ''' </summary>
    Private _StatCrewRefreshTime As String = "30"
    Private _StatCrewUseFTP As Boolean = False
    Private _StatCrewFTP_Un As String = ""
    Private _StatCrewFTP_PWD As String = ""
    Private _StatCrewHTTP_Un As String = ""
    Private _StatCrewHTTP_PWD As String = ""

    Private _srctype2 As XMLSrcType = XMLSrcType.NotSelected
    Private _StatCrew2XMLPath As String = ""
    Private _StatCrew2XPathDef As String = ""
    Private _StatCrew2RefreshTime As String = "30"
    Private _StatCrew2UseFTP As Boolean = False
    Private _StatCrew2FTP_Un As String = ""
    Private _StatCrew2FTP_PWD As String = ""
    Private _StatCrew2HTTP_Un As String = ""
    Private _StatCrew2HTTP_PWD As String = ""

#Region "Stat Crew 1"
    ''' <summary>
    ''' Any source type other than FTPServer clears the FTP user name and password. Set the type
    ''' before the credentials: storing credentials and then choosing URL erases them. The HTTP user
    ''' name and password are never cleared by a type change.
    ''' </summary>
    Public Property StatCrewXMLSrcType() As XMLSrcType
        Get
            Return _srctype
        End Get
        Set(ByVal value As XMLSrcType)
            _srctype = value
            If value <> XMLSrcType.FTPServer Then
                _StatCrewFTP_PWD = ""
                _StatCrewFTP_Un = ""
            End If
        End Set
    End Property
    Public Property StatCrewXMLPath() As String
        Get
            Return _StatCrewXMLPath
        End Get
        Set(ByVal value As String)
            _StatCrewXMLPath = value
        End Set
    End Property
    Public Property StatCrewXPathDef() As String
        Get
            Return _StatCrewXPathDef
        End Get
        Set(ByVal value As String)
            _StatCrewXPathDef = value
        End Set
    End Property
    Public Property StatCrewRefreshTimeInSeconds() As String
        Get
            Return _StatCrewRefreshTime
        End Get
        Set(ByVal value As String)
            _StatCrewRefreshTime = value
        End Set
    End Property
    ''' <summary>
    ''' The getter always reads False. Writing True sets the source type to FTPServer without
    ''' clearing anything, and writing False does nothing. As a result, a True written into this
    ''' property by a loader becomes the FTPServer type. Writing the settings back out always stores
    ''' False here, and the source type is carried only by StatCrewXMLSrcType.
    ''' </summary>
    Public Property StatCrewUseFTP() As Boolean
        Get
            Return False 'return as false everytime, always use new property
        End Get
        Set(ByVal value As Boolean)
            If value Then _srctype = XMLSrcType.FTPServer
        End Set
    End Property
    Public Property StatCrewFTP_Un() As String
        Get
            Return _StatCrewFTP_Un
        End Get
        Set(ByVal value As String)
            _StatCrewFTP_Un = value
        End Set
    End Property
    Public Property StatCrewFTP_PWD() As String
        Get
            Return _StatCrewFTP_PWD
        End Get
        Set(ByVal value As String)
            _StatCrewFTP_PWD = value
        End Set
    End Property
    Public Property StatCrewHTTP_Un() As String
        Get
            Return _StatCrewHTTP_Un
        End Get
        Set(ByVal value As String)
            _StatCrewHTTP_Un = value
        End Set
    End Property
    Public Property StatCrewHTTP_PWD() As String
        Get
            Return _StatCrewHTTP_PWD
        End Get
        Set(ByVal value As String)
            _StatCrewHTTP_PWD = value
        End Set
    End Property
#End Region
#Region "Stat Crew 2"
    ''' <summary>
    ''' Same rule as the first group: choosing any type other than FTPServer wipes the second
    ''' group's FTP credentials, so assign the type first.
    ''' </summary>
    Public Property StatCrew2XMLSrcType() As XMLSrcType
        Get
            Return _srctype2
        End Get
        Set(ByVal value As XMLSrcType)
            _srctype2 = value
            If value <> XMLSrcType.FTPServer Then
                _StatCrew2FTP_PWD = ""
                _StatCrew2FTP_Un = ""
            End If
        End Set
    End Property
    Public Property StatCrew2XMLPath() As String
        Get
            Return _StatCrew2XMLPath
        End Get
        Set(ByVal value As String)
            _StatCrew2XMLPath = value
        End Set
    End Property
    Public Property StatCrew2XPathDef() As String
        Get
            Return _StatCrew2XPathDef
        End Get
        Set(ByVal value As String)
            _StatCrew2XPathDef = value
        End Set
    End Property
    Public Property StatCrew2RefreshTimeInSeconds() As String
        Get
            Return _StatCrew2RefreshTime
        End Get
        Set(ByVal value As String)
            _StatCrew2RefreshTime = value
        End Set
    End Property
    ''' <summary>
    ''' Mirrors StatCrewUseFTP for the second group: it reads False every time, and writing True
    ''' only sets _srctype2 to FTPServer.
    ''' </summary>
    Public Property StatCrew2UseFTP() As Boolean
        Get
            Return False 'return as false everytime, always use new property
        End Get
        Set(ByVal value As Boolean)
            If value Then _srctype2 = XMLSrcType.FTPServer
        End Set
    End Property
    Public Property StatCrew2FTP_Un() As String
        Get
            Return _StatCrew2FTP_Un
        End Get
        Set(ByVal value As String)
            _StatCrew2FTP_Un = value
        End Set
    End Property
    Public Property StatCrew2FTP_PWD() As String
        Get
            Return _StatCrew2FTP_PWD
        End Get
        Set(ByVal value As String)
            _StatCrew2FTP_PWD = value
        End Set
    End Property
    Public Property StatCrew2HTTP_Un() As String
        Get
            Return _StatCrew2HTTP_Un
        End Get
        Set(ByVal value As String)
            _StatCrew2HTTP_Un = value
        End Set
    End Property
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
''' <summary>
''' Holds the pieces needed to launch a program: a path, an argument string and a window style.
''' Nothing in this class starts a process. The path and arguments default to empty strings.
''' </summary>
Public Class clsStartProcess
    Private _FilePath As String = ""
    Private _Arguments As String = ""
    ''' <summary>
    ''' The window style defaults to Hidden, so a launch built from an untouched instance would show
    ''' no window unless a caller changes this.
    ''' </summary>
    Private _WindowStyle As ProcessWindowStyle = ProcessWindowStyle.Hidden

    Public Property FilePath() As String
        Get
            Return _FilePath
        End Get
        Set(ByVal value As String)
            _FilePath = value
        End Set
    End Property
    Public Property Arguments() As String
        Get
            Return _Arguments
        End Get
        Set(ByVal value As String)
            _Arguments = value
        End Set
    End Property
    Public Property WindowStyle() As ProcessWindowStyle
        Get
            Return _WindowStyle
        End Get
        Set(ByVal value As ProcessWindowStyle)
            _WindowStyle = value
        End Set
    End Property

    Sub New()

    End Sub
End Class
