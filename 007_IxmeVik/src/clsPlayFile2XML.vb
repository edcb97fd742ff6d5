' Describes a playlist as a serializable object: a file path, an array of PlayListItem entries,
' resume and audio flags, and a timing role with a source channel. Each PlayListItem holds a
' source type and path, optional schedule dates and a delay. ComponentModel category and
' description attributes let a property grid group these under Source Information, Schedule and
' Playback. The TimingRole setter maps the values 20, 21 and 22 onto lower roles, and
' TimingSrcChannel raises negative channels to zero.
Imports System.Xml.Serialization
Imports System.IO
Imports System.IO.TextReader
Imports System.ComponentModel
Imports System.Drawing.Design

<System.Serializable()> _
Public Class clsPlayFile2XML

    ''' <summary>
    ''' TimingRole never stores MasterClock, InternalClock or ExternalClock; it maps them to
    ''' MasterClockSource, Independant and ListenToLocalMaster.
    ''' </summary>
    Public Enum PlaylistTimingRole
        Independant = 0
        ListenToLocalMaster = 1
        MasterClockSource = 2
        ListenToNetworkMaster = 3
        MasterClock = 20
        InternalClock = 21
        ExternalClock = 22
    End Enum

    <System.Serializable()> _
    Public Class PlayListItem
        ''' <summary>
        ''' This enum is separate from clsMediaButton.SRCTypes. Members 0 to 5 match by name and
        ''' number, but 6 here is Playlist while there it is VideoPlaylist, and the kinds above 6
        ''' don't exist here, so conversions between them need an explicit mapping.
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
        Private mySRCType As SRCTypes = SRCTypes.None
        Private mySRC As String = ""
        ''' <summary>
        ''' Starts False, so a new item is unscheduled.
        ''' </summary>
        Private mySchd As Boolean
        ''' <summary>
        ''' Assigning Nothing to a Date gives its default value, Date.MinValue, so an item with no
        ''' schedule carries that value as both start and end.
        ''' </summary>
        Private mySDateTme As Date = Nothing
        Private myEDateTme As Date = Nothing
        Private myDelayInSeconds As Double = 0

        <CategoryAttribute("Source Information"), _
        DescriptionAttribute("Media Type")> _
        Public Property SrcType() As SRCTypes
            Get
                Return Me.mySRCType
            End Get
            Set(ByVal value As SRCTypes)
                Me.mySRCType = value
            End Set
        End Property
        <CategoryAttribute("Source Information"), _
        DescriptionAttribute("Path to Media")> _
        Public Property SrcPath() As String
            Get
                Return Me.mySRC
            End Get
            Set(ByVal value As String)
                Me.mySRC = value
            End Set
        End Property
        <CategoryAttribute("Schedule"), _
        DescriptionAttribute("Is this media item scheduled")> _
        Public Property Scheduled() As Boolean
            Get
                Return Me.mySchd
            End Get
            Set(ByVal value As Boolean)
                Me.mySchd = value
            End Set
        End Property
        <CategoryAttribute("Schedule"), _
        DescriptionAttribute("Item Start Date and Time")> _
        Public Property StartDateTime() As Date
            Get
                Return Me.mySDateTme
            End Get
            Set(ByVal value As Date)
                Me.mySDateTme = value
            End Set
        End Property
        <CategoryAttribute("Schedule"), _
        DescriptionAttribute("Item Ending Date and Time")> _
        Public Property EndDateTime() As Date
            Get
                Return Me.myEDateTme
            End Get
            Set(ByVal value As Date)
                Me.myEDateTme = value
            End Set
        End Property
        <CategoryAttribute("Playback"), _
        DescriptionAttribute("Item Duration in MilliSeconds (i.e. 3000 = 3 Seconds). Normally only applys to Image Files")> _
        Public Property DelayInSeconds As Double
            Get
                Return Me.myDelayInSeconds
            End Get
            Set(ByVal value As Double)
                Me.myDelayInSeconds = value
            End Set
        End Property
    End Class


    Private PLPath As String
    ''' <summary>
    ''' Public array that is Nothing until assigned; this class has no add method, so callers size
    ''' and fill it themselves.
    ''' </summary>
    Public arPlayListItems() As PlayListItem
    Private bResumePL As Boolean = True
    Private bPLRenderAudio As Boolean = True
    Private myTimingRole As PlaylistTimingRole = PlaylistTimingRole.Independant
    ''' <summary>
    ''' Backs TimingSrcChannel and starts at channel 0.
    ''' </summary>
    Private TimeSRC As Integer = 0

    Public Property PlayFilePath() As String
        Get
            Return PLPath
        End Get
        Set(ByVal value As String)
            PLPath = value
        End Set
    End Property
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
    Public Property TimingRole() As PlaylistTimingRole
        Get
            Return myTimingRole
        End Get
        Set(ByVal value As PlaylistTimingRole)
            ' A negative input first becomes Independant. Then 20 becomes MasterClockSource (2),
            ' 21 becomes Independant (0) and 22 becomes ListenToLocalMaster (1). Any other value,
            ' including an undefined one such as 7, is stored unchanged.
            If value < 0 Then value = PlaylistTimingRole.Independant

            If value = PlaylistTimingRole.MasterClock Then value = PlaylistTimingRole.MasterClockSource
            If value = PlaylistTimingRole.InternalClock Then value = PlaylistTimingRole.Independant
            If value = PlaylistTimingRole.ExternalClock Then value = PlaylistTimingRole.ListenToLocalMaster

            myTimingRole = value
        End Set
    End Property
    Public Property TimingSrcChannel() As Integer
        Get
            Return TimeSRC
        End Get
        Set(ByVal value As Integer)
            ' Raises only negative values: -3 becomes 0, while 99 is kept because there is no
            ' upper limit.
            If value < 0 Then value = 0
            TimeSRC = value
        End Set
    End Property

End Class
