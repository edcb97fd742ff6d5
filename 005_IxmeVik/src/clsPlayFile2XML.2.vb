''' <summary>
''' Holds a playlist's settings and items: a file path, resume and audio flags, a timing role with
''' its source channel, and an array of PlayListItem entries, each describing one media source with
''' an optional schedule and duration. Both classes are marked Serializable, so their fields can be
''' persisted by .NET runtime serialization. The TimingRole and TimingSrcChannel setters normalise
''' their input, while every other property stores its value unchanged.
''' </summary>
<Serializable()>
Public Class clsPlayFile2XML
    '=== Playlist XML OBJ Build File
    Private PLPath As String
    ''' <summary>
    ''' Public array field that stays Nothing until it is assigned, so callers must check it before
    ''' iterating.
    ''' </summary>
    Public arPlayListItems() As PlayListItem
    ''' <summary>
    ''' Resuming and audio rendering both default to on for a new instance.
    ''' </summary>
    Private bResumePL As Boolean = True
    Private bPLRenderAudio As Boolean = True
    Private myTimingRole As PlaylistTimingRole = PlaylistTimingRole.Independant
    Private TimeSRC As Integer = 0

    Property PlayFilePath() As String
        Get
            Return PLPath
        End Get
        Set(ByVal value As String)
            PLPath = value
        End Set
    End Property

    Property AutoResumePlaylist() As Boolean
        Get
            Return bResumePL
        End Get
        Set(ByVal value As Boolean)
            bResumePL = value
        End Set
    End Property

    Property PlaylistRenderAudio() As Boolean
        Get
            Return bPLRenderAudio
        End Get
        Set(ByVal value As Boolean)
            bPLRenderAudio = value
        End Set
    End Property

    Property TimingRole() As PlaylistTimingRole
        Get
            Return myTimingRole
        End Get
        Set(ByVal value As PlaylistTimingRole)
            ' Maps the 20-range inputs onto core roles: a negative value becomes Independant (0),
            ' 20 becomes 2, 21 becomes 0 and 22 becomes 1; any other value, including 3, is kept
            ' as given.
            If value < 0 Then value = PlaylistTimingRole.Independant
            If value = PlaylistTimingRole.MasterClock Then value = PlaylistTimingRole.MasterClockSource
            If value = PlaylistTimingRole.InternalClock Then value = PlaylistTimingRole.Independant
            If value = PlaylistTimingRole.ExternalClock Then value = PlaylistTimingRole.ListenToLocalMaster
            myTimingRole = value
        End Set
    End Property

    Property TimingSrcChannel() As Integer
        Get
            Return TimeSRC
        End Get
        Set(ByVal value As Integer)
            ' Negative channels clamp to 0, so -3 is stored as 0.
            If value < 0 Then value = 0
            TimeSRC = value
        End Set
    End Property

    '=== ENUMS
    Public Enum PlaylistTimingRole
        Independant = 0
        ListenToLocalMaster = 1
        MasterClockSource = 2
        ListenToNetworkMaster = 3

        ''' <summary>
        ''' These three are accepted only as input; the TimingRole setter translates each into one
        ''' of the roles above before storing it.
        ''' </summary>
        MasterClock = 20
        InternalClock = 21
        ExternalClock = 22
    End Enum

    <Serializable()>
    Public Class PlayListItem
        Private mySRCType As SRCTypes = SRCTypes.None
        Private mySRC As String = ""
        Private mySchd As Boolean
        ''' <summary>
        ''' Both schedule times default to DateTime.MinValue until they are set.
        ''' </summary>
        Private mySDateTme As Date = New DateTime
        Private myEDateTme As Date = New DateTime
        Private myDelayInSeconds As Double = 0

        '=== PROPERTIES
        <System.ComponentModel.Description("Media Type"), System.ComponentModel.Category("Source Information")>
        Property SrcType() As SRCTypes
            Get
                Return mySRCType
            End Get
            Set(ByVal value As SRCTypes)
                mySRCType = value
            End Set
        End Property

        ''' <summary>
        ''' As with SrcType, these attributes supply the text and group shown when an item is edited
        ''' in a PropertyGrid.
        ''' </summary>
        <System.ComponentModel.Description("Path to Media"), System.ComponentModel.Category("Source Information")>
        Property SrcPath() As String
            Get
                Return mySRC
            End Get
            Set(ByVal value As String)
                mySRC = value
            End Set
        End Property

        <System.ComponentModel.Description("Is this media item scheduled"), System.ComponentModel.Category("Schedule")>
        Property Scheduled() As Boolean
            Get
                Return mySchd
            End Get
            Set(ByVal value As Boolean)
                mySchd = value
            End Set
        End Property

        <System.ComponentModel.Description("Item Start Date and Time"), System.ComponentModel.Category("Schedule")>
        Property StartDateTime() As DateTime
            Get
                Return mySDateTme
            End Get
            Set(ByVal value As DateTime)
                mySDateTme = value
            End Set
        End Property

        <System.ComponentModel.Description("Item Ending Date and Time"), System.ComponentModel.Category("Schedule")>
        Property EndDateTime() As DateTime
            Get
                Return myEDateTme
            End Get
            Set(ByVal value As DateTime)
                myEDateTme = value
            End Set
        End Property

        ''' <summary>
        ''' Stored as given with no unit conversion; the editor text describes it in milliseconds,
        ''' e.g. 3000 for three seconds.
        ''' </summary>
        <System.ComponentModel.Description("Item Duration in MilliSeconds (i.e. 3000 = 3 Seconds). Normally only applys to Image Files"), System.ComponentModel.Category("Playback")>
        Property DelayInSeconds() As Double
            Get
                Return myDelayInSeconds
            End Get
            Set(ByVal value As Double)
                myDelayInSeconds = value
            End Set
        End Property

        ''' <summary>
        ''' None (0) is the default for a new item, so a source that was never set reads as None.
        ''' </summary>
        Public Enum SRCTypes
            None = 0
            Video = 1
            Image = 2
            Template = 3
            Audio = 4
            Linked = 5
            Playlist = 6
        End Enum

    End Class

End Class
