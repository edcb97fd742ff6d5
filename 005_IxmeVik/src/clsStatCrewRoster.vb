''' <summary>
''' Object containinng the xml roster
''' </summary>
''' <remarks></remarks>
<Serializable()> Public Class clsStatCrewRoster
    ''' <summary>
    ''' contains the array of players for each team
    ''' </summary>
    ''' <remarks></remarks>
    Public _players() As Players
    ''' <summary>
    ''' contains the properties of each team
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> Public Class Players
        ''' <summary>
        ''' team string
        ''' </summary>
        ''' <remarks></remarks>
        Private _Team As String = ""
        ''' <summary>
        ''' Team and player name are trimmed both when set and when read, so comparisons never see
        ''' outer spaces. Setting Nothing throws.
        ''' </summary>
        Public Property Team() As String
            Get
                Return _Team.Trim
            End Get
            Set(ByVal value As String)
                _Team = value.Trim
            End Set
        End Property
        ''' <summary>
        ''' player name string
        ''' </summary>
        ''' <remarks></remarks>
        Private _PlayerName As String = ""
        Public Property PlayerName() As String
            Get
                Return _PlayerName.Trim
            End Get
            Set(ByVal value As String)
                _PlayerName = value.Trim
            End Set
        End Property
        Private _HeadshotImagePath As String = ""
        ''' <summary>
        ''' Unlike the name fields, the headshot path is stored exactly as given, including any
        ''' spaces.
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
