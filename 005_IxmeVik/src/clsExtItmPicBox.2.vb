' Paints a PictureBox as a thumbnail with a caption and a border. The thumbnail file is stretched
' over the whole client area, and a black strip across the top carries the source file name in
' white. A border in the chosen color is drawn over everything. The thumbnail path, source name
' and border color are plain stored values that each paint reads again; their setters only assign,
' so a change shows at the next repaint. The thumbnail and caption are drawn off-screen into a
' bitmap the size of the client area, which is then copied to the screen in one call.
Imports System.Windows.Forms

Public Class clsExtItmPicBox
    Inherits PictureBox

    Friend WithEvents PictureBox1 As PictureBox

    Private myClr As Color
    Private myThbPath As String = ""
    Private mySRCNme As String = ""
    Private mySRCPth As String = ""


    Public Overridable Property _BorderColor() As Color
        Get
            Return myClr
        End Get
        Set(ByVal value As Color)
            myClr = value
        End Set
    End Property

    Public Overridable Overloads Property _ThumbNailPath As String
        Get
            Return myThbPath
        End Get
        Set(ByVal value As String)
            myThbPath = value
        End Set
    End Property

    Public Overridable Overloads Property _SRCFileName As String
        Get
            Return mySRCNme
        End Get
        Set(ByVal value As String)
            mySRCNme = value
        End Set
    End Property

    Public Overridable Overloads Property _SRCFilePath As String
        Get
            Return mySRCPth
        End Get
        Set(ByVal value As String)
            mySRCPth = value
        End Set
    End Property


    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' The base paint runs first, so anything it draws is covered whenever the opaque thumbnail
        ' bitmap is copied over the full client area.
        MyBase.OnPaint(e)

        ' And evaluates both sides. An empty path or a path to a missing file skips straight to
        ' the border.
        If myThbPath <> "" And IO.File.Exists(myThbPath) Then
            ' If SafeImageFromFile gives Nothing, only the border is drawn.
            Using tmpImage As System.Drawing.Image = SafeImageFromFile(myThbPath)
                If tmpImage IsNot Nothing Then
                    Using b = New System.Drawing.Bitmap(Me.ClientRectangle.Width, Me.ClientRectangle.Height, Imaging.PixelFormat.Format32bppRgb)
                        If b IsNot Nothing Then
                            Dim myGraph As Graphics
                            ' If the Graphics cannot be created, Exit Sub returns before the
                            ' border is drawn.
                            Try
                                myGraph = Graphics.FromImage(b)
                            Catch ex As Exception
                                myGraph = Nothing
                                Exit Sub
                            End Try
                            If myGraph IsNot Nothing Then
                                ' Every quality setting favors speed, and interpolation is low
                                ' even though the thumbnail is usually resized.
                                myGraph.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighSpeed
                                myGraph.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
                                myGraph.InterpolationMode = Drawing2D.InterpolationMode.Low
                                myGraph.CompositingMode = Drawing2D.CompositingMode.SourceOver
                                myGraph.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed
                                Try
                                    ' Drawing into ClientRectangle stretches the image to fill it
                                    ' without keeping its aspect ratio. A failure here exits the
                                    ' whole paint, so no border is drawn.
                                    myGraph.DrawImage(tmpImage, Me.ClientRectangle)
                                Catch ex As Exception
                                    'No need to do anything
                                    Exit Sub
                                End Try
                                Using myFont As Font = New Font("Times New Roman", 14, FontStyle.Regular, GraphicsUnit.Pixel)
                                    If myFont IsNot Nothing Then
                                        Try
                                            ' The strip is 20 pixels high across the full width,
                                            ' which leaves room for the 14-pixel font drawn at
                                            ' 0,0. Any failure in the caption is ignored and
                                            ' painting goes on.
                                            myGraph.FillRectangle(Brushes.Black, New Rectangle(0, 0, Me.ClientRectangle.Width, 20))
                                            myGraph.DrawString(mySRCNme, myFont, Brushes.White, 0, 0)
                                        Catch ex As Exception

                                        End Try
                                    End If
                                    myFont.Dispose()
                                End Using
                                myGraph.Dispose()
                                myGraph = Nothing
                                GC.Collect()
                            End If
                            Try
                                ' The finished bitmap is copied 1:1 at the origin, since it
                                ' already matches the client size.
                                e.Graphics.DrawImageUnscaled(b, (New System.Drawing.Point(0, 0)))
                            Catch ex As Exception
                                'No need to do anything
                            End Try
                            If b IsNot Nothing Then
                                b.Dispose()
                            End If
                        End If
                    End Using
                    If tmpImage IsNot Nothing Then
                        tmpImage.Dispose()
                    End If
                End If
            End Using
        End If

        ' The border is drawn last so it sits on top of the thumbnail. The 5-pixel pen is centered
        ' on the rectangle's edges, so part of its width falls outside the client area and is
        ' clipped.
        Dim myPen As New Pen(myClr, 5)
        Try
            e.Graphics.DrawRectangle(myPen, Me.ClientRectangle)
        Catch ex As Exception

        End Try
        myPen.Dispose()
        myPen = Nothing
        GC.Collect()
    End Sub
End Class
