''' <summary>
''' Holds the executable path, arguments and window style for launching a process; both strings
''' start empty.
''' </summary>
Public Class clsStartProcess
    'path to exe
    Private _EP As String = ""
    Public Property FilePath() As String
        Get
            Return _EP
        End Get
        Set(ByVal value As String)
            _EP = value
        End Set
    End Property

    'arguments
    Private _ARG As String = ""
    Public Property Arguments() As String
        Get
            Return _ARG
        End Get
        Set(ByVal value As String)
            _ARG = value
        End Set
    End Property

    'windowstyle
    Private _WS As ProcessWindowStyle = ProcessWindowStyle.Hidden
    ''' <summary>
    ''' Defaults to Hidden, so no window is shown for the process unless a caller picks another
    ''' style.
    ''' </summary>
    Public Property WindowStyle() As ProcessWindowStyle
        Get
            Return _WS
        End Get
        Set(ByVal value As ProcessWindowStyle)
            _WS = value
        End Set
    End Property
End Class
