''' <summary>
''' Panel that only stores a background image source string, empty by default.
''' </summary>
Public Class clsPreviewPNL
    Inherits Panel

    Dim _BGSRC As String = ""

    Property BackgroundImageSRC As String
        Get
            Return _BGSRC
        End Get
        Set(value As String)
            _BGSRC = value
        End Set
    End Property

End Class
