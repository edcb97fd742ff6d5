''' <summary>
''' A serializable holder for remote servers, each a name and an IP address kept as plain strings
''' with no validation. Servers is a public array field that stays Nothing until assigned, so
''' callers must check it before indexing.
''' </summary>
<System.Serializable()> _
Public Class clsRemoteServerCollection

    <System.Serializable()> _
    Public Class clsRemoteServer

        Private _Name As String = ""
        Private _IP As String = ""

        Public Property ServerName() As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property
        Public Property ServerIPAddress() As String
            Get
                Return _IP
            End Get
            Set(ByVal value As String)
                _IP = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Collection of remote servers/systems controlled by this product
    ''' </summary>
    ''' <remarks></remarks>
    Public Servers() As clsRemoteServer

End Class
