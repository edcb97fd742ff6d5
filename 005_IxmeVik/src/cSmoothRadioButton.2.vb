Imports System.Drawing.Drawing2D

Public Class cSmoothRadioButton
    Inherits RadioButton
    ''' <summary>
    ''' Sets anti-aliased text plus high-quality compositing and smoothing before the base paint, so
    ''' the standard drawing uses them.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        e.Graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        e.Graphics.CompositingQuality = CompositingQuality.HighQuality
        e.Graphics.SmoothingMode = SmoothingMode.HighQuality
        MyBase.OnPaint(e)
    End Sub
End Class
