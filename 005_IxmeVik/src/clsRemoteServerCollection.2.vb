''' <summary>
''' Serializable container for a list of remote servers, each pairing a name with an IP address
''' string.
''' </summary>
<Serializable()> Public Class clsRemoteServerCollection

    ''' <summary>
    ''' Public field left Nothing until a caller assigns an array, so readers must check it before
    ''' indexing.
    ''' </summary>
    Public Servers() As clsRemoteServer

    <Serializable()> Public Class clsRemoteServer
        'server name
        Private _Name As String = ""
        Public Property ServerName() As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property

        'server IP address
        Private _IP As String = ""
        Public Property ServerIPAddress() As String
            Get
                Return _IP
            End Get
            Set(ByVal value As String)
                _IP = value
            End Set
        End Property
    End Class
End Class
