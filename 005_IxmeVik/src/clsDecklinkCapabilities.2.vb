''' <summary>
''' Holds four settable values, an integer ID, a text description and an integer width and height,
''' as plain properties over private fields. A new instance has ID -1, an empty description and zero
''' width and height, so an ID of -1 marks one that was never assigned.
''' </summary>
Public Class clsDecklinkCapabilities
    Private _CapID As Integer = -1
    Property CapID As Integer
        Get
            Return _CapID
        End Get
        Set(value As Integer)
            _CapID = value
        End Set
    End Property
    Private _CapDesc As String = ""
    Property CapDesc As String
        Get
            Return _CapDesc
        End Get
        Set(value As String)
            _CapDesc = value
        End Set
    End Property
    Private _CapWidth As Integer = 0
    Property CapWidth As Integer
        Get
            Return _CapWidth
        End Get
        Set(value As Integer)
            _CapWidth = value
        End Set
    End Property
    Private _CapHeight As Integer = 0
    Property CapHeight As Integer
        Get
            Return _CapHeight
        End Get
        Set(value As Integer)
            _CapHeight = value
        End Set
    End Property
End Class
