''' <summary>
''' Holds one capture capability as plain settable values: a numeric ID, a text description and a
''' frame width and height, with no validation or logic linking them.
''' </summary>
Public Class clsDecklinkCapabilities

    ''' <summary>
    ''' -1 marks an ID that has not been assigned, while the sizes start at 0 and the description
    ''' empty.
    ''' </summary>
    Private _CapID As Integer = -1
    Private _CapDesc As String = ""
    Private _CapWidth As Integer = 0
    Private _CapHeight As Integer = 0

    Public Property CapID As Integer
        Get
            Return _CapID
        End Get
        Set(value As Integer)
            _CapID = value
        End Set
    End Property

    Public Property CapDesc As String
        Get
            Return _CapDesc
        End Get
        Set(value As String)
            _CapDesc = value
        End Set
    End Property

    Public Property CapWidth As Integer
        Get
            Return _CapWidth
        End Get
        Set(value As Integer)
            _CapWidth = value
        End Set
    End Property

    Public Property CapHeight As Integer
        Get
            Return _CapHeight
        End Get
        Set(value As Integer)
            _CapHeight = value
        End Set
    End Property

End Class
