' A Label that switches the paint surface to anti-aliased text and high-quality compositing and
' smoothing before the base class draws it.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Public Class cSmoothLabel
    Inherits Label

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        e.Graphics.TextRenderingHint = TextRenderingHint.AntiAlias
        e.Graphics.CompositingQuality = CompositingQuality.HighQuality
        e.Graphics.SmoothingMode = SmoothingMode.HighQuality
        MyBase.OnPaint(e)
    End Sub

End Class
