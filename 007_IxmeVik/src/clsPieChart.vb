Imports System.Drawing.Drawing2D

''' <summary>
''' Draws an array of percentage slices into a new bitmap, and the caller owns and must dispose the
''' Bitmap it returns.
''' </summary>
Public Class clsPieChart

    ''' <summary>
    ''' Returns Nothing when either argument is Nothing. Otherwise it draws the slices in array
    ''' order from 0 degrees, each one starting where the previous one ended.
    ''' </summary>
    Public Function GenerateChart(ByVal Slices() As Slice, ByVal PieChartRec As PieChart) As Bitmap
        If Slices Is Nothing Then Return Nothing
        If PieChartRec Is Nothing Then Return Nothing

        ' A 100×100 ChartSize gives a 105×105 bitmap.
        Dim b As New Bitmap(PieChartRec.ChartSize.Width + 5, PieChartRec.ChartSize.Height + 5)
        Dim g As Graphics = Graphics.FromImage(b)
        ' Float copy of ChartSize for DrawPie, while FillPie uses the integer Rectangle, so both
        ' cover one area. X and Y offset the pie, but the bitmap is only 5 pixels larger than
        ' Width and Height, so an offset above 5 clips the right or bottom edge.
        Dim rect As New RectangleF(PieChartRec.ChartSize.X, PieChartRec.ChartSize.Y, PieChartRec.ChartSize.Width, PieChartRec.ChartSize.Height)
        Dim Sweep As Single = 0
        Dim StartAngle As Single = 0
        For i As Integer = 0 To Slices.Length - 1
            ' A Nothing entry ends the loop, so slices after it are not drawn.
            If Slices(i) Is Nothing Then Exit For
            ' Percent becomes degrees: 25 gives 360 × 0.25 = 90. GDI+ measures the angles
            ' clockwise from the x-axis.
            Sweep = 360 * (Slices(i).SliceValuePercentage / 100)
            g.DrawPie(Pens.Transparent, rect, StartAngle, Sweep)
            ' Each slice gets its own brush in its SliceColor, and the brush is disposed as soon
            ' as that slice is filled.
            Dim sb As New SolidBrush(Slices(i).SliceColor)
            g.FillPie(sb, PieChartRec.ChartSize, StartAngle, Sweep)
            sb.Dispose()
            ' Running sum of the sweeps. Slices of 25 and 50 percent leave it at 90 + 180 = 270,
            ' which the leftover test compares with 360.
            StartAngle = StartAngle + Sweep
            Sweep = Sweep
        Next

        ' Any share below 100 percent is filled black, so slices totalling 75 leave a 90 degree
        ' black wedge. Above 100 nothing is added and the slices run past 360.
        If StartAngle < 360 Then
            Dim leftOver As Single = 360 - StartAngle
            g.DrawPie(Pens.Transparent, rect, StartAngle, leftOver)
            g.FillPie(Brushes.Black, PieChartRec.ChartSize, StartAngle, leftOver)
        End If
        g.Dispose()
        Return b

    End Function

    ''' <summary>
    ''' Data holder in which GenerateChart reads only SliceValuePercentage and SliceColor. The
    ''' percentage is out of 100, not a fraction, so 0.25 draws under one degree.
    ''' </summary>
    Public Class Slice
        Private mySliceName As String = ""
        Private mySliceValue As Single = 0
        Private mySliceColor As Color
        Private SliceWebVBLNum As Integer

        Public Property SliceName() As String
            Get
                Return Me.mySliceName
            End Get
            Set(ByVal value As String)
                Me.mySliceName = value
            End Set
        End Property
        Public Property SliceValuePercentage() As Single
            Get
                Return Me.mySliceValue
            End Get
            Set(ByVal value As Single)
                Me.mySliceValue = value
            End Set
        End Property
        Public Property SliceColor() As Color
            Get
                Return Me.mySliceColor
            End Get
            Set(ByVal value As Color)
                Me.mySliceColor = value
            End Set
        End Property
        Public Property SliceWebVBLSrc() As Integer
            Get
                Return Me.SliceWebVBLNum
            End Get
            Set(ByVal value As Integer)
                Me.SliceWebVBLNum = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Holds the Rectangle the pie fills, and its Width and Height also set the bitmap's size.
    ''' </summary>
    Public Class PieChart
        Private myChartSize As Rectangle
        Public Property ChartSize() As Rectangle
            Get
                Return Me.myChartSize
            End Get
            Set(ByVal value As Rectangle)
                Me.myChartSize = value
            End Set
        End Property
    End Class

End Class
