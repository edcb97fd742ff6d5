' Holds the settings for one media button as a serializable data object: the source and its type,
' playback and transition options, a remote command target, a hotkey, real-time subscriptions, a
' stop method and a nested schedule. Most setters store the value as given. A few normalize it
' instead: empty transition name or curve and a zero duration fall back to defaults, remote text
' is trimmed, the hotkey is uppercased, and schedule dates lose their time of day. Playlist paths
' sit in a public array that AddPlayListItem grows by one element per call.
Imports System.Collections.Generic

''' <summary>
''' Serialization walks the whole object graph, so every field type reached from here, including the
''' nested schedule class, must carry this attribute too.
''' </summary>
<Serializable()>
Public Class clsMediaButton
    ''' <summary>
    ''' This needs its own attribute because ButtonSchedule is a field of this type and is
    ''' serialized along with the button.
    ''' </summary>
    <Serializable()>
    Public Class clsSchedule
        Private _bs As Boolean = False
        Public Property IsScheduled() As Boolean
            Get
                Return _bs
            End Get
            Set(ByVal Value As Boolean)
                _bs = Value
            End Set
        End Property

        ''' <summary>
        ''' Stored as given, with no range check; the default is 0.
        ''' </summary>
        Private _dle As Integer = 0
        Public Property DayOfLastExecution() As Integer
            Get
                Return _dle
            End Get
            Set(ByVal Value As Integer)
                _dle = Value
            End Set
        End Property

        Private _rp As Integer = 0
        Public Property RecurPattern() As Integer
            Get
                Return _rp
            End Get
            Set(ByVal Value As Integer)
                _rp = Value
            End Set
        End Property

        ''' <summary>
        ''' The backing field is typed Date while the property is DateTime; in Visual Basic these
        ''' are the same type.
        ''' </summary>
        Private _sd As Date
        Public Property StartDate() As DateTime
            Get
                Return _sd
            End Get
            Set(ByVal Value As DateTime)
                ' The time of day is dropped, so a value at 14:30 is stored as 00:00 of the same
                ' day. The new value also has Unspecified kind, whatever kind the input had.
                _sd = New Date(Value.Year, Value.Month, Value.Day)
            End Set
        End Property

        Private _ed As Date
        Public Property EndDate() As DateTime
            Get
                Return _ed
            End Get
            Set(ByVal Value As DateTime)
                ' The time is stripped in the same way as StartDate, so the two dates can be
                ' compared as whole days.
                _ed = New Date(Value.Year, Value.Month, Value.Day)
            End Set
        End Property

        Private _et As DateTime
        ''' <summary>
        ''' Unlike the two dates, this keeps the full date and time exactly as given.
        ''' </summary>
        Public Property ExecueTime() As DateTime
            Get
                Return _et
            End Get
            Set(ByVal Value As DateTime)
                _et = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Created with each button, so it is not Nothing unless a caller assigns Nothing.
    ''' </summary>
    Public ButtonSchedule As New clsSchedule

    ''' <summary>
    ''' Starts at -255 rather than 0; the setter stores any value unchanged.
    ''' </summary>
    Private myUserClrSwatch As Integer = -255
    Public Property UserSelectedColorSwatch() As Integer
        Get
            Return myUserClrSwatch
        End Get
        Set(ByVal Value As Integer)
            myUserClrSwatch = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing until a list is assigned, so callers must check before enumerating. The setter
    ''' stores the caller's list reference, so later changes to that list show up here.
    ''' </summary>
    Private myLinkedGUIDList As List(Of System.String)
    Public Property LinkedGUIDList() As List(Of System.String)
        Get
            Return myLinkedGUIDList
        End Get
        Set(ByVal Value As List(Of System.String))
            myLinkedGUIDList = Value
        End Set
    End Property

    Private myGUID As String = ""
    Public Property ButtonGUID() As String
        Get
            Return myGUID
        End Get
        Set(ByVal Value As String)
            myGUID = Value
        End Set
    End Property

    ''' <summary>
    ''' Public and Nothing until the first AddPlayListItem call; code can also read or replace it
    ''' directly.
    ''' </summary>
    Public myPlayItems() As String

    ''' <summary>
    ''' Each call copies the whole array. For example, with 3 items, ReDim Preserve myPlayItems(3)
    ''' gives 4 slots (indices 0 to 3), and the new path goes into index 3.
    ''' </summary>
    Public Sub AddPlayListItem(ByVal Path As String)
        ' A Nothing array and an empty one both start over as a single-element array.
        If myPlayItems Is Nothing OrElse myPlayItems.Length = 0 Then
            ReDim myPlayItems(0)
            myPlayItems(0) = Path
        Else
            ReDim Preserve myPlayItems(myPlayItems.Length)
            myPlayItems(myPlayItems.Length - 1) = Path
        End If
    End Sub

    Private myTransitionName As String = "Crossfade"
    Public Property TransitionName() As String
        Get
            Return myTransitionName
        End Get
        Set(ByVal Value As String)
            ' The Visual Basic = operator treats Nothing as "", so both Nothing and an empty
            ' string reset the name to "Crossfade".
            If Value = "" Then
                myTransitionName = "Crossfade"
            Else
                myTransitionName = Value
            End If
        End Set
    End Property

    Private myTransitionCurve As String = "InCubic"
    Public Property TransitionCurve() As String
        Get
            Return myTransitionCurve
        End Get
        Set(ByVal Value As String)
            ' The same rule as TransitionName: Nothing or an empty string resets the curve to
            ' "InCubic".
            If Value = "" Then
                myTransitionCurve = "InCubic"
            Else
                myTransitionCurve = Value
            End If
        End Set
    End Property

    Private myTransitionDuration As Double = 0.5
    Public Property TransitionDuration() As Double
        Get
            Return myTransitionDuration
        End Get
        Set(ByVal Value As Double)
            ' Only exactly 0 maps to 0.5; negative values are stored unchanged.
            If Value = 0 Then
                myTransitionDuration = 0.5
            Else
                myTransitionDuration = Value
            End If
        End Set
    End Property

    Private myClipResizeOption As Integer = 0
    Public Property ResizeMethod() As Integer
        Get
            Return myClipResizeOption
        End Get
        Set(ByVal Value As Integer)
            myClipResizeOption = Value
        End Set
    End Property

    Private myButtonItemNumber As Integer = 0
    Public Property ButtonItemNumber() As Integer
        Get
            Return myButtonItemNumber
        End Get
        Set(ByVal Value As Integer)
            myButtonItemNumber = Value
        End Set
    End Property

    Private myVideoDestination As String = ""
    Public Property VideoDestination() As String
        Get
            Return myVideoDestination
        End Get
        Set(ByVal Value As String)
            myVideoDestination = Value
        End Set
    End Property

    Private mySRCPath As String = ""
    Public Property SRC_Path() As String
        Get
            Return mySRCPath
        End Get
        Set(ByVal Value As String)
            mySRCPath = Value
        End Set
    End Property

    ''' <summary>
    ''' The numbers are explicit, and 9 is skipped. A serialized enum is stored as its number, so
    ''' changing a number would change what saved buttons mean.
    ''' </summary>
    Public Enum SRCTypes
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
        RemoteLinkItem = 18
    End Enum

    Private mySRCType As SRCTypes = SRCTypes.None
    Public Property SRC_Type() As SRCTypes
        Get
            Return mySRCType
        End Get
        Set(ByVal Value As SRCTypes)
            mySRCType = Value
        End Set
    End Property

    Private myImageDelay As Integer = 0
    Public Property ImageDelay() As Integer
        Get
            Return myImageDelay
        End Get
        Set(ByVal Value As Integer)
            myImageDelay = Value
        End Set
    End Property

    Private myThumbnailPath As String = ""
    Public Property ThumbnailPath() As String
        Get
            Return myThumbnailPath
        End Get
        Set(ByVal Value As String)
            myThumbnailPath = Value
        End Set
    End Property

    Private myDescription As String = ""
    Public Property ButtonDescription() As String
        Get
            Return myDescription
        End Get
        Set(ByVal Value As String)
            myDescription = Value
        End Set
    End Property

    Private myBGColor As Integer = 0

    Public Property BGColor() As Integer
        Get
            Return myBGColor
        End Get
        Set(ByVal Value As Integer)
            myBGColor = Value
        End Set
    End Property

    Private myLoop As Boolean = True
    Public Property LoopMedia() As Boolean
        Get
            Return myLoop
        End Get
        Set(ByVal Value As Boolean)
            myLoop = Value
        End Set
    End Property

    Private myShowBug As Boolean = True
    Public Property ShowOnBackgroundLayer() As Boolean
        Get
            Return myShowBug
        End Get
        Set(ByVal Value As Boolean)
            myShowBug = Value
        End Set
    End Property

    Private myRenderAudio As Boolean = True
    Public Property RenderAudio() As Boolean
        Get
            Return myRenderAudio
        End Get
        Set(ByVal Value As Boolean)
            myRenderAudio = Value
        End Set
    End Property

    Private myAutoCloseAtEnd As Boolean = True
    Public Property AutoCloseAtEnd() As Boolean
        Get
            Return myAutoCloseAtEnd
        End Get
        Set(ByVal Value As Boolean)
            myAutoCloseAtEnd = Value
        End Set
    End Property

    Private myAutoStart As Boolean = True
    Public Property AutoStart() As Boolean
        Get
            Return myAutoStart
        End Get
        Set(ByVal Value As Boolean)
            myAutoStart = Value
        End Set
    End Property

    'Remote command . This will contain the command to send remotely
    Private _remCMD As String = ""
    Public Property Remote_Command() As String
        Get
            ' Trimmed again on read, although the setter already stores trimmed text.
            Return _remCMD.Trim
        End Get
        Set(ByVal Value As String)
            ' Value.Trim throws NullReferenceException when Value is Nothing, so this property
            ' cannot be set to Nothing.
            _remCMD = Value.Trim
        End Set
    End Property

    'Remote surface to send command to
    Private _remSurface As Int32 = -1
    Public Property Remote_SurfaceIndex() As Int32
        Get
            Return _remSurface
        End Get
        Set(ByVal Value As Int32)
            _remSurface = Value
        End Set
    End Property

    'Remote surface to send command to
    Private _remSurfaceName As String = ""
    Public Property Remote_SurfaceName() As String
        Get
            Return _remSurfaceName
        End Get
        Set(ByVal Value As String)
            _remSurfaceName = Value
        End Set
    End Property

    Private _remPrimaryIP As String = ""
    Public Property Remote_PrimaryIP() As String
        Get
            Return _remPrimaryIP
        End Get
        Set(ByVal Value As String)
            _remPrimaryIP = Value.Trim
        End Set
    End Property

    Private _remBackupIP As String = ""
    Public Property Remote_BackupIP() As String
        Get
            Return _remBackupIP
        End Get
        Set(ByVal Value As String)
            _remBackupIP = Value.Trim
        End Set
    End Property

    Private myHotKey As String = ""
    Public Property HotKeyChar() As String
        Get
            Return myHotKey.Trim.ToUpper
        End Get
        Set(ByVal Value As String)
            ' Trimmed and uppercased with the current culture, so " a " is stored as "A". The
            ' getter repeats this, which has no further effect.
            myHotKey = Value.Trim.ToUpper
        End Set
    End Property

    ''' <summary>
    ''' All four subscriptions start as the literal "NOTSET" rather than an empty string; their
    ''' setters store any value unchanged, including Nothing.
    ''' </summary>
    Private _RTD1_Sub As String = "NOTSET"
    Public Property RTD1_Subscription() As String
        Get
            Return _RTD1_Sub
        End Get
        Set(ByVal Value As String)
            _RTD1_Sub = Value
        End Set
    End Property

    Private _RTD2_Sub As String = "NOTSET"
    Public Property RTD2_Subscription() As String
        Get
            Return _RTD2_Sub
        End Get
        Set(ByVal Value As String)
            _RTD2_Sub = Value
        End Set
    End Property

    Private _RTD3_Sub As String = "NOTSET"
    Public Property RTD3_Subscription() As String
        Get
            Return _RTD3_Sub
        End Get
        Set(ByVal Value As String)
            _RTD3_Sub = Value
        End Set
    End Property

    Private _RTD4_Sub As String = "NOTSET"
    Public Property RTD4_Subscription() As String
        Get
            Return _RTD4_Sub
        End Get
        Set(ByVal Value As String)
            _RTD4_Sub = Value
        End Set
    End Property

    ''' <summary>
    ''' With no explicit values, Cut is 0, FadeToTransparent is 1 and FadeToBlack is 2. Reordering
    ''' these would change what saved values mean.
    ''' </summary>
    Public Enum StopClipMethod
        Cut
        FadeToTransparent
        FadeToBlack
    End Enum

    ''' <summary>
    ''' The default is FadeToBlack, not the enum's zero value Cut.
    ''' </summary>
    Private _ClipStop As StopClipMethod = StopClipMethod.FadeToBlack
    Public Property ClipStopMethod() As StopClipMethod
        Get
            Return _ClipStop
        End Get
        Set(ByVal Value As StopClipMethod)
            _ClipStop = Value
        End Set
    End Property

End Class
