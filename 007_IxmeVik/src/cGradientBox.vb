''' <summary>
''' Draws a label as a rounded panel filled with a vertical gradient and outlined in one of two pen
''' colours. OnPaint builds the rounded path, the gradient brush and an outline copy of the path on
''' first use and keeps them in fields for later paints. The Disposed handler releases those three
''' cached objects. Highlighted picks the outline pen and FrameColor sets the gradient's end colour.
''' </summary>
Public Class cGradientBox
    Inherits System.Windows.Forms.Label

#Region "Data"
    ''' <summary>
    ''' Only read during painting; setting Highlighted does not invalidate, so the new outline
    ''' appears on the next repaint.
    ''' </summary>
    Private _bHighlighted As Boolean = False
    Private gPth As System.Drawing.Drawing2D.GraphicsPath
    Private linGrBrush As System.Drawing.Drawing2D.LinearGradientBrush
    Private gPthOutline As System.Drawing.Drawing2D.GraphicsPath

    Private pOutlineNormal As New System.Drawing.Pen(Color.FromArgb(200, 32, 32, 32), 3)
    Private pOutlineHighLight As New System.Drawing.Pen(Color.FromArgb(200, 255, 255, 0), 3)

    Private c1 As Color = Color.FromArgb(255, 164, 164, 164)
    ''' <summary>
    ''' Start colour of the gradient, with alpha 32, so the fill fades in from nearly transparent.
    ''' </summary>
    Private c2 As Color = Color.FromArgb(32, 48, 48, 48)

#End Region

    Public Property Highlighted() As Boolean
        Get
            Return _bHighlighted
        End Get
        Set(ByVal value As Boolean)
            _bHighlighted = value
        End Set
    End Property

    Public Property FrameColor() As Color
        Get
            Return c1
        End Get
        Set(ByVal value As Color)
            c1 = value
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        Me.AutoSize = False
        MyBase.OnPaint(e)

        Const iPolyGonDia As Integer = 15

        With e.Graphics
            .CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
            .SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
            .InterpolationMode = Drawing2D.InterpolationMode.Low


            Dim Rect1 As New System.Drawing.Rectangle(Me.Location, Me.Size)
            Dim rect2 As New System.Drawing.Rectangle(Rect1.X, Rect1.Y, iPolyGonDia, iPolyGonDia)

            ' The path is built once, from the size at the first paint. For a 100 x 40 control the
            ' 15-pixel corner arcs sit at (0,0), (82,0), (82,22) and (0,22), since 100-15-3 = 82
            ' and 40-15-3 = 22, so the shape ends at x 97 and y 37.
            If gPth Is Nothing Then
                gPth = New System.Drawing.Drawing2D.GraphicsPath
                gPth.Reset()

                rect2.X = 0
                rect2.Y = 0
                gPth.AddArc(rect2, 180, 90)
                rect2.X = rect2.X + (Rect1.Width - iPolyGonDia - 3)
                gPth.AddArc(rect2, 270, 90)
                rect2.Y = rect2.Y + (Rect1.Height - iPolyGonDia - 3)
                gPth.AddArc(rect2, 0, 90)
                rect2.X = 0
                gPth.AddArc(rect2, 90, 90)

                Dim curPoint As New System.Drawing.Point(0, 0)

                ' CInt rounds 7.5 to 8, so the line runs from the last arc box's corner (0,22) up
                ' to (0,8) before the figure closes.
                curPoint.Y += CInt(iPolyGonDia / 2.0)

                gPth.AddLine(rect2.Location, curPoint)

                curPoint = New Point

                gPth.CloseFigure()
            End If

            If linGrBrush Is Nothing Then
                linGrBrush = New System.Drawing.Drawing2D.LinearGradientBrush(Rect1, c2, c1, 270)
                linGrBrush.WrapMode = System.Drawing.Drawing2D.WrapMode.TileFlipXY

            Else
                ' The cached brush is replaced only when its end colour no longer equals c1, which
                ' happens after FrameColor is set.
                Dim cl() As System.Drawing.Color = linGrBrush.LinearColors
                If cl IsNot Nothing Then
                    If cl.Length = 2 Then
                        If cl(1) <> Nothing Then
                            If cl(1) <> c1 Then
                                linGrBrush = New System.Drawing.Drawing2D.LinearGradientBrush(Rect1, c2, c1, 270)
                            End If
                        End If
                    End If
                End If
                cl = Nothing
            End If

            .FillPath(linGrBrush, gPth)

            If gPthOutline Is Nothing Then
                ' Cloned once from the fill path, so the outline traces the same rounded shape.
                gPthOutline = CType(gPth.Clone, Drawing2D.GraphicsPath)
            End If

            If _bHighlighted Then
                .DrawPath(pOutlineHighLight, gPthOutline)
            Else
                .DrawPath(pOutlineNormal, gPthOutline)
            End If

            Rect1 = Nothing
            rect2 = Nothing

        End With
    End Sub

    Private Sub cGradientBox_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed

        If gPth IsNot Nothing Then gPth.Dispose()
        If linGrBrush IsNot Nothing Then linGrBrush.Dispose()
        If gPthOutline IsNot Nothing Then gPthOutline.Dispose()

    End Sub
End Class
