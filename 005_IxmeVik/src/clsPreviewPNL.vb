''' <summary>
''' A Windows Forms Panel that also carries a background image source string, which defaults to
''' empty.
''' </summary>
Public Class clsPreviewPNL
    Inherits System.Windows.Forms.Panel
    Public Property BackgroundImageSRC As String
        Get
            Return _BGSRC
        End Get
        Set(ByVal value As String)
            _BGSRC = value
        End Set
    End Property
    Private _BGSRC As String = ""
End Class
