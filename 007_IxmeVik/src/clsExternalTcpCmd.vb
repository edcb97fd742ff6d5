' Holds the settings for one external command as a plain serializable object: the target address,
' port, protocol choice and the pause between commands, plus up to four raw byte payloads. It has
' no sending logic of its own. A new instance starts with port 0, a 100 ms pause and TCP.
Imports System
<Serializable()> Public Class clsExternalTcpCmd
#Region "class items"
    Private _IP As String = ""
    Private _Port As Integer = 0
    Private _Pause As Integer = 100

    ''' <summary>
    ''' Despite its name, this holds any of the three connection methods, not just TCP.
    ''' </summary>
    Private _UseTCP As ConnectionMethods = ConnectionMethods.TCP
    Enum ConnectionMethods
        TCP
        UDP
        HTTP_GET
    End Enum
#End Region

#Region "object properties"
    Public Property IPAddress() As String
        Get
            Return _IP
        End Get
        Set(ByVal value As String)
            _IP = value
        End Set
    End Property
    Public Property IPPort() As Integer
        Get
            Return _Port
        End Get
        Set(ByVal value As Integer)
            _Port = value
        End Set
    End Property
    Public Property msPauseBetweenCMDs() As Integer
        Get
            Return _Pause
        End Get
        Set(ByVal value As Integer)
            _Pause = value
        End Set
    End Property

    Public Property Protocol() As ConnectionMethods
        Get
            Return _UseTCP
        End Get
        Set(ByVal value As ConnectionMethods)
            _UseTCP = value
        End Set
    End Property

#End Region

#Region "cmd byte stream"
    ''' <summary>
    ''' These public arrays stay Nothing until assigned, and the Serializable attribute includes
    ''' them when the object is serialized.
    ''' </summary>
    Public Cmd1Bytes() As Byte
    Public Cmd2Bytes() As Byte
    Public Cmd3Bytes() As Byte
    Public Cmd4Bytes() As Byte
#End Region

End Class
