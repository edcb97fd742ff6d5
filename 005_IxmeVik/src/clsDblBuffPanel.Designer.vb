Partial Class clsDblBuffPanel
    Inherits System.Windows.Forms.Panel

    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not _isDisposed Then
            If disposing Then
                DisposeGridResources()
                DisposeBackgroundTexture()
                DisposeCachedImages()
            End If
            _isDisposed = True
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        SetStyle(ControlStyles.AllPaintingInWmPaint Or
                 ControlStyles.UserPaint Or
                 ControlStyles.DoubleBuffer Or
                 ControlStyles.ResizeRedraw, True)
        UpdateStyles()
    End Sub

End Class
