''' <summary>
''' Radio button that switches its Graphics to anti-aliased text and high-quality smoothing and
''' compositing before the base control paints, so the standard drawing uses those settings.
''' </summary>
Public Class cSmoothRadioButton
    Inherits System.Windows.Forms.RadioButton

    Protected Overloads Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        e.Graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        e.Graphics.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighQuality
        e.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality

        'perform the standard painting operations
        MyBase.OnPaint(e)
    End Sub
End Class
