' Renders a pie chart into a new bitmap from an array of slices, each giving a percentage and a
' fill colour. PieChart supplies the rectangle that both sizes the bitmap and bounds the pie.
' GenerateChart walks the slices in order, turns each percentage into a sweep angle and fills
' consecutive wedges. Any remainder short of a full circle is filled black.
Imports System.Drawing.Drawing2D
Imports System.Drawing

Public Class clsPieChart
    ' ================================================================ 
    ' Pie Chart Element Definitions
    Public Class PieChart
        Private myChartSize As Rectangle
        ''' <summary>
        ''' Serves as the pie's bounding box, and its width and height plus 5 pixels set the
        ''' bitmap's size.
        ''' </summary>
        Property ChartSize() As Rectangle
            Get
                Return myChartSize
            End Get
            Set(ByVal value As Rectangle)
                myChartSize = value
            End Set
        End Property

        Public Sub New()

        End Sub
    End Class

    ' ================================================================
    ' PieChartSlice Definitions
    Public Class Slice
        Private mySliceName As String = ""
        Private mySliceValue As Single = 0.0
        Private mySliceColor As Color
        Private SliceWebVBLNum As Integer

        ' Properties 
        Property SliceName As String
            Get
                Return mySliceName
            End Get
            Set(value As String)
                mySliceName = value
            End Set
        End Property
        ''' <summary>
        ''' GenerateChart reads this as a percentage of the full circle, so 50 sweeps 180 degrees.
        ''' </summary>
        Property SliceValuePercentage As Single
            Get
                Return mySliceValue
            End Get
            Set(value As Single)
                mySliceValue = value
            End Set
        End Property
        Property SliceColor As Color
            Get
                Return mySliceColor
            End Get
            Set(value As Color)
                mySliceColor = value
            End Set
        End Property

        Property SliceWebVBLSrc() As Integer
            Get
                Return SliceWebVBLNum
            End Get
            Set(ByVal value As Integer)
                SliceWebVBLNum = value
            End Set
        End Property

        Public Sub New()

        End Sub
    End Class

    ''' <summary>
    ''' Returns Nothing when either argument is Nothing; otherwise the returned bitmap is not
    ''' disposed here and belongs to the caller.
    ''' </summary>
    Public Function GenerateChart(ByVal Slices As Slice(), ByVal PieChartRec As PieChart) As Bitmap
        ' Check for missing slices 
        If Slices Is Nothing Then Return Nothing
        If PieChartRec Is Nothing Then Return Nothing

        ' Create a Bitmap to draw the pie chart on
        Dim myDrawing As Bitmap = New Bitmap(PieChartRec.ChartSize.Width + 5, PieChartRec.ChartSize.Height + 5)
        Dim MyGraphics As Graphics = Graphics.FromImage(myDrawing)

        ' Get the bounding rectangle 
        Dim BoundRect As RectangleF = New RectangleF(PieChartRec.ChartSize.X, PieChartRec.ChartSize.Y, PieChartRec.ChartSize.Width, PieChartRec.ChartSize.Height)

        ' Cycle through each slice
        Dim SliceAngle As Single
        ' Angles are in degrees, and GDI+ measures them clockwise from the positive x-axis, so the
        ' first slice starts at the 3 o'clock position.
        Dim StartAngle As Single = 0

        For i = 0 To Slices.Length - 1
            ' Processing stops at the first Nothing entry, so slices after it are never drawn.
            If Slices(i) Is Nothing Then Exit For
            'Calculate the slice angle
            SliceAngle = 360 * (Slices(i).SliceValuePercentage / 100.0F)

            ' Draw the slice 
            ' Using a transparent outline 
            MyGraphics.DrawPie(Pens.Transparent, BoundRect, StartAngle, SliceAngle)
            ' Fill with the defined slice color 
            Dim mybrush As New SolidBrush(Slices(i).SliceColor)
            MyGraphics.FillPie(mybrush, PieChartRec.ChartSize, StartAngle, SliceAngle)
            mybrush.Dispose()
            'Increment the StartAngle for the next slice 
            StartAngle += SliceAngle
        Next
        'Deal with rounding issues 
        If StartAngle < 360 Then
            ' Example: three slices of 30 percent sum to 324 degrees, leaving a 36-degree wedge
            ' filled black; when the total reaches 360 or more, no filler is drawn.
            Dim lastAngle As Single = 360 - StartAngle
            MyGraphics.DrawPie(Pens.Transparent, BoundRect, StartAngle, lastAngle)
            MyGraphics.FillPie(Brushes.Black, PieChartRec.ChartSize, StartAngle, lastAngle)
        End If

        ' Only the Graphics is released here; the bitmap itself is returned intact.
        MyGraphics.Dispose()
        Return myDrawing
    End Function
End Class
