''' <summary>
''' Holds one capture mode entry: an integer identifier, a text description, and a frame width and
''' height. A new instance starts with identifier -1, an empty description and zero dimensions. The
''' properties read and write the fields directly, with no checks.
''' </summary>
Public Class clsDecklinkCapabilities
    Private _CapID As Integer
    Private _CapDesc As String
    Private _CapWidth As Integer
    Private _CapHeight As Integer

    Public Sub New()
        _CapID = -1
        _CapDesc = ""
        _CapWidth = 0
        _CapHeight = 0

    End Sub

    Public Property CapID() As Integer
        Get
            Return _CapID
        End Get
        Set(ByVal value As Integer)
            _CapID = value
        End Set
    End Property

    Public Property CapDesc() As String
        Get
            Return _CapDesc
        End Get
        Set(ByVal value As String)
            _CapDesc = value
        End Set
    End Property

    Public Property CapWidth() As Integer
        Get
            Return _CapWidth
        End Get
        Set(ByVal value As Integer)
            _CapWidth = value
        End Set
    End Property


    Public Property CapHeight() As Integer
        Get
            Return _CapHeight
        End Get
        Set(ByVal value As Integer)
            _CapHeight = value
        End Set
    End Property

End Class
