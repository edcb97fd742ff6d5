' Holds the settings for one media button as a serializable object. These cover the source path
' and type, the transition, playback flags, the remote-command target, the hotkey and a nested
' schedule. Nearly every property passes straight through to a private field that starts with a
' default, so a new button already has a Crossfade transition on the InCubic curve lasting 0.5. A
' few setters normalise their input: the transition setters turn empty or zero values back into
' those defaults, and the remote and hotkey setters trim text. Playlist paths build up in
' myPlayItems through AddPlayListItem.
Imports System.IO
Imports System.IO.TextReader
Imports System.Xml.Serialization

' ************************************************************************************************
' clsMediaButton is an object that represents a XXXX.meltero file stored on the disk.  
' It contains all relavent information about the media file and how it should be treated.
' ************************************************************************************************

<System.Serializable()> _
Public Class clsMediaButton

    ''' <summary>
    ''' Each button creates its own clsSchedule when constructed, and IsScheduled starts False, so a
    ''' new button is unscheduled until that flag is set.
    ''' </summary>
    Public ButtonSchedule As New clsSchedule    ' THIS DEFINES IF AND WHEN THIS btn IS PRESET TO EXECUTE

    ''' <summary>
    ''' Starts at -255 and is stored and returned unchanged through UserSelectedColorSwatch, with no
    ''' range check.
    ''' </summary>
    Private myUserClrSwatch As Integer = -255
    ''' <summary>
    ''' Never initialised here, so LinkedGUIDList returns Nothing until a list is assigned; callers
    ''' must create the list before adding to it.
    ''' </summary>
    Private myLinkedGUIDList As List(Of String)
    Private myGUID As String = ""
    ''' <summary>
    ''' Public array that is Nothing on a new button and grows only through AddPlayListItem or
    ''' direct assignment; readers must check for Nothing before using Length or an index.
    ''' </summary>
    Public myPlayItems() As String
    Private myTransitionName As String = "Crossfade"
    Private myTransitionCurve As String = "InCubic"
    Private myTransitionDuration As Double = 0.5
    Private myClipResizeOption As Integer = 0
    Private myButtonItemNumber As Integer = 0
    ''' <summary>
    ''' The trailing note lists numeric codes, but the field is a String that starts empty, and
    ''' VideoDestination stores any text it is given without checking it.
    ''' </summary>
    Private myVideoDestination As String = "" ' 1=Main Video, 2=ProgramVideo, 0=BGVideo
    Private mySRCPath As String = ""
    Private mySRCType As SRCTypes = SRCTypes.None
    Private myImageDelay As Integer = 0
    Private myThumbnailPath As String = ""
    Private myDescription As String = ""
    Private myBGColor As Integer = 0
    Private myLoop As Boolean = True
    Private myShowBug As Boolean = True
    Private myRenderAudio As Boolean = True
    Private myAutoCloseAtEnd As Boolean = True
    Private myAutoStart As Boolean = True
    ' REMOTE COMMAND PROPERTIES (USED IF SRCType=RemoteClip or RemoteBug)
    Private _remCMD As String = ""
    ''' <summary>
    ''' Defaults to -1; Remote_SurfaceIndex stores any integer as given.
    ''' </summary>
    Private _remSurface As Integer = -1
    Private _remSurfaceName As String = ""
    Private _remPrimaryIP As String = ""
    Private _remBackupIP As String = ""
    Private myHotKey As String = "" ' ExternalButton input prop.. Char(1) value = hotkey action
    ''' <summary>
    ''' Both RTD subscriptions start as the text NOTSET rather than empty, so code testing for an
    ''' unset subscription must compare against that word.
    ''' </summary>
    Private _RTD1_Sub As String = "NOTSET"
    Private _RTD2_Sub As String = "NOTSET"
    Private _ClipStop As StopClipMethod = StopClipMethod.FadeToBlack
    ' END REMOTE COMMAND PROPERTIES

    Public Enum SRCTypes
        ''' <summary>
        ''' Each member has an explicit number and 9 is unused, so adding members doesn't shift
        ''' existing values; anything that stores the number relies on these staying fixed.
        ''' </summary>
        None = 0
        Video = 1
        Image = 2
        Template = 3
        Audio = 4
        Linked = 5
        VideoPlaylist = 6
        AudioPlaylist = 7
        BugPlaylist = 8
        RemoteClip = 10
        RemoteBug = 11
        RemoteAudio = 12
        ExternalTcpCmd = 13
        RemoteVideoPlaylist = 14
        RemoteBugPlaylist = 15
        RemoteAudioPlaylist = 16
        StartProcess = 17
    End Enum

    ''' <summary>
    ''' ClipStopMethod starts at FadeToBlack (2) through _ClipStop.
    ''' </summary>
    Public Enum StopClipMethod
        Cut = 0
        FadeToTransparent = 1
        FadeToBlack = 2
    End Enum

    Public Property UserSelectedColorSwatch() As Integer
        Get
            Return Me.myUserClrSwatch
        End Get
        Set(ByVal value As Integer)
            Me.myUserClrSwatch = value
        End Set
    End Property
    Public Property LinkedGUIDList() As List(Of String)
        Get
            Return Me.myLinkedGUIDList
        End Get
        Set(ByVal value As List(Of String))
            Me.myLinkedGUIDList = value
        End Set
    End Property
    ''' <summary>
    ''' Unique ID Associated with this media
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ButtonGUID() As String
        Get
            Return Me.myGUID
        End Get
        Set(ByVal value As String)
            Me.myGUID = value
        End Set
    End Property

    ''' <summary>
    ''' Adds a new file path to a VideoPlaylist or AudioPlayliist button object.
    ''' </summary>
    ''' <param name="Path"></param>
    ''' <remarks></remarks>
    Public Sub AddPlayListItem(ByVal Path As String)
        ' Grows the array by one on each call. When it is unassigned or empty, ReDim (0) makes
        ' one slot. Otherwise ReDim Preserve to the old Length raises the upper bound by one, so
        ' 3 items become 4 and Path lands at index 3.
        If Me.myPlayItems Is Nothing OrElse Me.myPlayItems.Length = 0 Then
            ReDim Me.myPlayItems(0)
            Me.myPlayItems(0) = Path
        Else
            ReDim Preserve Me.myPlayItems(Me.myPlayItems.Length)
            Me.myPlayItems(Me.myPlayItems.Length - 1) = Path
        End If
    End Sub

    Public Property TransitionName() As String
        Get
            Return Me.myTransitionName
        End Get
        Set(ByVal value As String)
            ' An empty string restores Crossfade, the field's starting value, so the name is never
            ' left empty; in Visual Basic, Nothing compares equal to "" and also takes this
            ' branch.
            If value = "" Then
                Me.myTransitionName = "Crossfade"
            Else
                Me.myTransitionName = value
            End If
        End Set
    End Property
    Public Property TransitionCurve() As String
        Get
            Return Me.myTransitionCurve
        End Get
        Set(ByVal value As String)
            ' Same rule as TransitionName: empty or Nothing brings back InCubic.
            If value = "" Then
                Me.myTransitionCurve = "InCubic"
            Else
                Me.myTransitionCurve = value
            End If
        End Set
    End Property
    Public Property TransitionDuration() As Double
        Get
            Return Me.myTransitionDuration
        End Get
        Set(ByVal value As Double)
            ' Only exactly 0 is replaced by 0.5, so the duration can't be set to zero here;
            ' negative values pass through, so -1 is stored as -1.
            If value = 0 Then
                Me.myTransitionDuration = 0.5
            Else
                Me.myTransitionDuration = value
            End If
        End Set
    End Property
    Public Property ResizeMethod As Integer
        Get
            Return Me.myClipResizeOption
        End Get
        Set(ByVal value As Integer)
            Me.myClipResizeOption = value
        End Set
    End Property
    Public Property ButtonItemNumber As Integer
        Get
            Return Me.myButtonItemNumber
        End Get
        Set(ByVal value As Integer)
            Me.myButtonItemNumber = value
        End Set
    End Property
    Public Property VideoDestination As String
        Get
            Return Me.myVideoDestination
        End Get
        Set(ByVal value As String)
            Me.myVideoDestination = value
        End Set
    End Property
    ''' <summary>
    ''' Full Path Filename located for the media file
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SRC_Path() As String
        Get
            Return Me.mySRCPath
        End Get
        Set(ByVal value As String)
            Me.mySRCPath = value
        End Set
    End Property
    ''' <summary>
    ''' Media Type (i.e. Video, Image, Template, Audio Clip OR Video, Bug, Audio types)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SRC_Type() As SRCTypes
        Get
            Return Me.mySRCType
        End Get
        Set(ByVal value As SRCTypes)
            Me.mySRCType = value
        End Set
    End Property
    Public Property ImageDelay() As Integer
        Get
            Return Me.myImageDelay
        End Get
        Set(ByVal value As Integer)
            Me.myImageDelay = value
        End Set
    End Property
    Public Property ThumbnailPath() As String
        Get
            Return Me.myThumbnailPath
        End Get
        Set(ByVal value As String)
            Me.myThumbnailPath = value
        End Set
    End Property
    Public Property ButtonDescription() As String
        Get
            Return Me.myDescription
        End Get
        Set(ByVal value As String)
            Me.myDescription = value
        End Set
    End Property
    Public Property BGColor() As Integer
        Get
            Return Me.myBGColor
        End Get
        Set(ByVal value As Integer)
            Me.myBGColor = value
        End Set
    End Property
    Public Property LoopMedia As Boolean
        Get
            Return myLoop
        End Get
        Set(ByVal value As Boolean)
            myLoop = value
        End Set
    End Property
    Public Property ShowOnBackgroundLayer As Boolean
        Get
            Return myShowBug
        End Get
        Set(ByVal value As Boolean)
            myShowBug = value
        End Set
    End Property
    Public Property RenderAudio As Boolean
        Get
            Return myRenderAudio
        End Get
        Set(ByVal value As Boolean)
            myRenderAudio = value
        End Set
    End Property
    Public Property AutoCloseAtEnd As Boolean
        Get
            Return myAutoCloseAtEnd
        End Get
        Set(ByVal value As Boolean)
            myAutoCloseAtEnd = value
        End Set
    End Property
    Public Property AutoStart As Boolean
        Get
            Return myAutoStart
        End Get
        Set(ByVal value As Boolean)
            myAutoStart = value
        End Set
    End Property

    ' REMOTE COMMAND ONLY PROPERTIES

    Public Property Remote_Command As String
        Get
            Return Me._remCMD.Trim
        End Get
        Set(ByVal value As String)
            ' Trim runs on the incoming value, so assigning Nothing raises a
            ' NullReferenceException; "  PLAY  " is stored as "PLAY", and the getter trims again.
            Me._remCMD = value.Trim
        End Set
    End Property
    Public Property Remote_SurfaceIndex As Integer
        Get
            Return Me._remSurface
        End Get
        Set(ByVal value As Integer)
            Me._remSurface = value
        End Set
    End Property
    Public Property Remote_SurfaceName As String
        Get
            Return Me._remSurfaceName
        End Get
        Set(ByVal value As String)
            Me._remSurfaceName = value
        End Set
    End Property
    Public Property Remote_PrimaryIP As String
        Get
            Return Me._remPrimaryIP
        End Get
        Set(ByVal value As String)
            ' The setter removes surrounding spaces and the getter returns the field as stored; as
            ' with the other trimmed setters, a Nothing value throws because Trim is called on it.
            Me._remPrimaryIP = value.Trim
        End Set
    End Property
    Public Property Remote_BackupIP As String
        Get
            Return Me._remBackupIP
        End Get
        Set(ByVal value As String)
            Me._remBackupIP = value.Trim
        End Set
    End Property

    Public Property HotKeyChar() As String
        Get
            Return Me.myHotKey.Trim.ToUpper
        End Get
        Set(ByVal value As String)
            ' Trims and upper-cases on both set and get, so " q " is stored and returned as "Q";
            ' assigning Nothing throws because Trim runs on it.
            Me.myHotKey = value.Trim.ToUpper
        End Set
    End Property

    ' RTD DATA KEY SUBSCRIPTIONS (APPLIES TO IMAGE TYPE ONLY)
    Public Property RTD1_Subscription() As String
        Get
            Return _RTD1_Sub
        End Get
        Set(ByVal value As String)
            _RTD1_Sub = value
        End Set
    End Property
    Public Property RTD2_Subscription() As String
        Get
            Return _RTD2_Sub
        End Get
        Set(ByVal value As String)
            _RTD2_Sub = value
        End Set
    End Property

    ' NEW In 3.0.0.50
    Public Property ClipStopMethod As StopClipMethod
        Get
            Return _ClipStop
        End Get
        Set(ByVal value As StopClipMethod)
            _ClipStop = value
        End Set
    End Property

    ' SCHEDULING OBJECT
    <System.Serializable()> _
    Public Class clsSchedule
        ''' <summary>
        ''' _bs backs IsScheduled, _dle DayOfLastExecution, _rp RecurPattern and _et ExecueTime;
        ''' they start at False, 0, 0 and the default Date.
        ''' </summary>
        Private _bs As Boolean = False
        Private _dle As Integer = 0
        Private _rp As Integer = 0
        Private _sd As Date
        Private _ed As Date
        Private _et As Date

        ''' <summary>
        ''' True/False if this clip is scheduled
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property IsScheduled() As Boolean
            Get
                Return _bs
            End Get
            Set(ByVal value As Boolean)
                _bs = value
            End Set
        End Property

        ''' <summary>
        ''' Stored unchanged; no member of clsSchedule reads or updates it, so whatever writes it
        ''' decides what the number means.
        ''' </summary>
        Public Property DayOfLastExecution As Integer
            Get
                Return _dle
            End Get
            Set(ByVal value As Integer)
                _dle = value
            End Set
        End Property

        ''' <summary>
        ''' Holds bit flag values
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property RecurPattern() As Integer
            Get
                ' A plain Integer with no flag constants declared in this class; the setter
                ' accepts any value without masking it.
                Return _rp
            End Get
            Set(ByVal value As Integer)
                _rp = value
            End Set
        End Property

        ''' <summary>
        ''' Start Date is the first day this event should occurr
        ''' </summary>
        ''' <value>TypeDate</value>
        ''' <returns>TypeDate</returns>
        ''' <remarks>Actual start execution time value is stored in 
        ''' <paramref name="ExecueTime"></paramref></remarks>
        Public ReadOnly Property StartDate() As Date
            Get
                Return _sd
            End Get
        End Property
        Public ReadOnly Property EndDate() As Date
            Get
                Return _ed
            End Get
        End Property
        Public Property ExecueTime() As Date
            Get
                Return _et
            End Get
            Set(ByVal value As Date)
                ' Keeps the whole Date value, both the date and the time-of-day parts, exactly as
                ' given.
                _et = value
            End Set
        End Property
    End Class

End Class
