' Draws a pie chart into a new bitmap, with each slice's percentage turned into a sector whose
' color is taken from the slice. Slices are laid out one after another starting at angle 0, and
' any angle left below 360 is filled black. Slice holds the per-slice data, and PieChart holds
' only the drawing rectangle.
Imports System.Drawing
Public Class clsPieChart

    Public Function GenerateChart(ByVal Slices() As Slice, ByVal PieChartRec As PieChart) As Bitmap
        If Slices Is Nothing Then Return Nothing
        If PieChartRec Is Nothing Then Return Nothing

        ' The bitmap is 5 px wider and taller than the rectangle. The rectangle's X and Y are
        ' still applied as offsets inside it.
        Dim thebmp As Bitmap = New Bitmap(PieChartRec.ChartSize.Width + 5, PieChartRec.ChartSize.Height + 5)
        Dim g As Graphics = Graphics.FromImage(thebmp)

        Dim r2 As RectangleF = New RectangleF(PieChartRec.ChartSize.X, PieChartRec.ChartSize.Y, PieChartRec.ChartSize.Width, PieChartRec.ChartSize.Height)

        Dim SliceAngle As Single
        Dim StartAngle As Single = 0

        Dim i As Integer
        For i = 0 To Slices.Length - 1
            ' A Nothing entry ends the drawing, so any slices after it are ignored and the rest of
            ' the circle is filled black below.
            If Slices(i) Is Nothing Then Exit For
            'calculate length of slice's arc
            SliceAngle = 360 * (Slices(i).SliceValuePercentage / 100)

            'display slice's arc
            g.DrawPie(Pens.Transparent, r2, StartAngle, SliceAngle)
            Dim brush2 As SolidBrush = New SolidBrush(Slices(i).SliceColor)
            g.FillPie(brush2, PieChartRec.ChartSize, StartAngle, SliceAngle)
            brush2.Dispose()
            StartAngle += SliceAngle
        Next
        ' In the example above, the remaining 54 degrees are filled black. If the percentages
        ' total 100 or more, no filler is drawn.
        If StartAngle < 360 Then
            Dim lastAngle As Single = 360 - StartAngle
            g.DrawPie(Pens.Transparent, r2, StartAngle, lastAngle)
            g.FillPie(Brushes.Black, PieChartRec.ChartSize, StartAngle, lastAngle)
        End If

        g.Dispose()
        Return thebmp

    End Function
    Public Class Slice
        Property SliceName As String = ""
        Property SliceValuePercentage As Single = 0.0F
        Property SliceColor As Color
        Private SliceWebVBLNum As Integer
        Property SliceWebVBLSrc() As Integer
            Get
                Return SliceWebVBLNum
            End Get
            Set(ByVal value As Integer)
                SliceWebVBLNum = value
            End Set
        End Property
    End Class
    Public Class PieChart
        Public Property ChartSize As Rectangle
    End Class
End Class
