' A Panel subclass that adds one string property, BackgroundImageSRC, which is stored and returned
' unchanged.
Imports System.Drawing.Drawing2D

Public Class clsPreviewPNL
    Inherits Panel

    Private _BGSRC As String = ""
    Public Property BackgroundImageSRC As String
        Get
            Return _BGSRC
        End Get
        Set(value As String)
            _BGSRC = value
        End Set
    End Property

End Class
