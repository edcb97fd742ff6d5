' Holds the settings for one external command target: an address, a port, a pause value that
' starts at 100, and a protocol choice that starts as TCP. It also holds four raw byte payloads.
' The class is marked Serializable, so every field, including the payload arrays, is part of its
' serialized form.
Imports System.Runtime.Serialization.Formatters.Binary

<Serializable()> _
Public Class clsExternalTcpCmd
    Private _IP As String = ""
    Private _Port As Integer = 0
    Private _Pause As Integer = 100
    Public Enum ConnectionMethods
        TCP
        UDP
        HTTP_GET
    End Enum
    Private _UseTCP As ConnectionMethods = ConnectionMethods.TCP
    Public Property IPAddress As String
        Get
            Return _IP
        End Get
        Set(ByVal value As String)
            _IP = value
        End Set
    End Property
    Public Property IPPort As Integer
        Get
            Return _Port
        End Get
        Set(ByVal value As Integer)
            _Port = value
        End Set
    End Property
    Public Property msPauseBetweenCMDs As Integer
        Get
            Return _Pause
        End Get
        Set(ByVal value As Integer)
            _Pause = value
        End Set
    End Property
    Public Property Protocol As ConnectionMethods
        Get
            Return _UseTCP
        End Get
        Set(ByVal value As ConnectionMethods)
            _UseTCP = value
        End Set
    End Property


    ''' <summary>
    ''' These are public fields, not properties, and stay Nothing until assigned, so check for
    ''' Nothing before reading Length.
    ''' </summary>
    Public Cmd1Bytes() As Byte
    Public Cmd2Bytes() As Byte
    Public Cmd3Bytes() As Byte
    Public Cmd4Bytes() As Byte

End Class
