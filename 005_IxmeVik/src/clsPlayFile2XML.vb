''' <summary>
''' Holds the settings of one playlist file: its path, its array of media items, resume and audio
''' flags, and how its playback timing is shared with other playlists. PlayListItem describes a
''' single media entry, with its source type and path, an optional scheduled date window and a
''' display delay. The Description and Category attributes group these properties when they are
''' shown in a property grid, and Serializable marks both classes for .NET serialization. The
''' TimingRole setter maps the legacy enum values onto the current ones.
''' </summary>
<System.Serializable()> Public Class clsPlayFile2XML

    ''' <summary>
    ''' Only stores values. Nothing here checks that the path exists, that the dates are ordered or
    ''' that the delays are consistent.
    ''' </summary>
    <System.Serializable()> Public Class PlayListItem

        Enum SRCTypes
            None = 0
            Video = 1
            Image = 2
            Template = 3
            Audio = 4
            Linked = 5
            Playlist = 6
        End Enum

        <ComponentModel.Description("Media Type")> _
       <ComponentModel.Category("Source Information")> _
        Public Property SrcType() As SRCTypes
            Get
                Return mySRCType
            End Get
            Set(ByVal value As SRCTypes)
                mySRCType = value
            End Set
        End Property
        Private mySRCType As SRCTypes = SRCTypes.None
        <ComponentModel.Description("Path to Media")> _
        <ComponentModel.Category("Source Information")> _
        Public Property SrcPath() As String
            Get
                Return mySRC
            End Get
            Set(ByVal value As String)
                mySRC = value
            End Set
        End Property
        Private mySRC As String = ""

        <ComponentModel.Description("Does this this media item have a scheduled date range?")> _
        <ComponentModel.Category("Schedule")>
        Public Property Scheduled() As Boolean
            Get
                Return mySchd
            End Get
            Set(ByVal value As Boolean)
                mySchd = value
            End Set
        End Property
        Private mySchd As Boolean

        ''' <summary>
        ''' StartDateTime and EndDateTime both default to Date.MinValue. Nothing in this class
        ''' consults Scheduled when they are set.
        ''' </summary>
        <ComponentModel.Description("Item Valid Start Date and Time")>
        <ComponentModel.Category("Schedule")>
        Public Property StartDateTime() As Date
            Get
                Return mySDateTme
            End Get
            Set(ByVal value As Date)
                mySDateTme = value
            End Set
        End Property
        Private mySDateTme As Date = Date.MinValue

        <ComponentModel.Description("Item Valid Ending Date and Time")>
        <ComponentModel.Category("Schedule")>
        Public Property EndDateTime() As Date
            Get
                Return myEDateTme
            End Get
            Set(ByVal value As Date)
                myEDateTme = value
            End Set
        End Property
        Private myEDateTme As Date = Date.MinValue

        <ComponentModel.Description("Item Duration in Seconds only applys to Image Files")>
        <ComponentModel.Category("Playback")>
        Public Property DelayInSeconds() As Double
            Get
                Return myDelayInSeconds
            End Get
            Set(ByVal value As Double)
                myDelayInSeconds = value
            End Set
        End Property
        Private myDelayInSeconds As Double = 0.0

        ''' <summary>
        ''' This is stored separately from DelayInSeconds, so setting one leaves the other
        ''' unchanged.
        ''' </summary>
        <ComponentModel.Description("Item Duration in Seconds only applys to Image Files")>
        <ComponentModel.Category("Playback")>
        Public Property DelayInMilliSeconds() As Double
            Get
                Return myDelayInMilliSeconds
            End Get
            Set(ByVal value As Double)
                myDelayInMilliSeconds = value
            End Set
        End Property
        Private myDelayInMilliSeconds As Double = 0.0
    End Class
    ''' <summary>
    ''' Values 0–3 are the current roles. Values 20–22 are legacy values that the TimingRole setter
    ''' translates.
    ''' </summary>
    Enum PlaylistTimingRole
        Independant = 0
        ListenToLocalMaster = 1
        MasterClockSource = 2
        ListenToNetworkMaster = 3

        MasterClock = 20
        InternalClock = 21
        ExternalClock = 22
    End Enum
    ''' <summary>
    '''  //WinLabel%%720%%512%%True%%1%%00:00:02.500%%Start IDC500 Player5%%12%%000612%%
    ''' </summary>
    Public Property PlayFilePath() As String
        Get
            Return PLPath
        End Get
        Set(ByVal value As String)
            PLPath = value
        End Set
    End Property
    Private PLPath As String

    ''' <summary>
    ''' A public field that stays Nothing until a caller assigns it, so readers must check it before
    ''' indexing.
    ''' </summary>
    Public arPlayListItems() As PlayListItem


    ''' <summary>
    ''' Determines if playback timer resumes where it left off when ID-Clip is restarted
    ''' </summary>
    Public Property AutoResumePlaylist() As Boolean
        Get
            Return bResumePL
        End Get
        Set(ByVal value As Boolean)
            bResumePL = value
        End Set
    End Property

    Public Property PlaylistRenderAudio() As Boolean
        Get
            Return bPLRenderAudio
        End Get
        Set(ByVal value As Boolean)
            bPLRenderAudio = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the roles for multiple playlists sharing a common timing source.  Default is Independant, or no active playlist.
    ''' </summary>
    Public Property TimingRole() As PlaylistTimingRole
        Get
            Return myTimingRole
        End Get
        Set(ByVal value As PlaylistTimingRole)
            ' Examples: 20 becomes MasterClockSource (2), 21 becomes Independant (0) and 22
            ' becomes ListenToLocalMaster (1). A negative value becomes Independant, and any other
            ' undefined number is stored unchanged.
            If value < 0 Then value = PlaylistTimingRole.Independant
            'Translate old Values to new Values
            If value = PlaylistTimingRole.MasterClock Then value = PlaylistTimingRole.MasterClockSource
            If value = PlaylistTimingRole.InternalClock Then value = PlaylistTimingRole.Independant
            If value = PlaylistTimingRole.ExternalClock Then value = PlaylistTimingRole.ListenToLocalMaster
            ' Only a serializer that goes through this setter translates stored legacy values. One
            ' that restores fields directly keeps them as they are.
            myTimingRole = value
        End Set
    End Property

    Private myTimingRole As PlaylistTimingRole = PlaylistTimingRole.Independant
    ''' <summary>
    ''' Sets the channel for the playlist to listen/read mastertime from for synchronization 
    ''' </summary>
    Public Property TimingSrcChannel() As Integer
        Get
            Return TimeSRC
        End Get
        Set(ByVal value As Integer)
            ' Negative channels are clamped to 0, which is also the default.
            If value < 0 Then value = 0
            TimeSRC = value
        End Set
    End Property
    Private TimeSRC As Integer = 0
    ''' <summary>
    ''' New instances resume playback and render audio unless these defaults are changed.
    ''' </summary>
    Private bResumePL As Boolean = True
    Private bPLRenderAudio As Boolean = True
End Class
