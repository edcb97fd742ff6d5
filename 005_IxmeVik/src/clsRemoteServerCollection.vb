''' <summary>
''' Serializable container for remote servers: a public array of nested records, each holding a
''' server name and an address string exactly as given. Nothing is validated, and the array stays
''' Nothing until assigned.
''' </summary>
<Serializable()> Public Class clsRemoteServerCollection

    Public Servers() As clsRemoteServer

    <Serializable()> Public Class clsRemoteServer

        Private _Name As String = ""
        Private _IP As String = ""

        Public Property ServerName As String
            Get
                Return _Name
            End Get
            Set(value As String)
                _Name = value
            End Set
        End Property

        Public Property ServerIPAddress As String
            Get
                Return _IP
            End Get
            Set(value As String)
                _IP = value
            End Set
        End Property

    End Class
End Class
