' Paints a thumbnail image file into the picture box, stretched to fill the client area, with the
' source file name in white on a black strip along the top and a coloured border around the edge.
' The properties only store values, and OnPaint reads them again on every repaint. The image and
' caption are first drawn onto an offscreen bitmap the size of the client area, which is then
' copied to the screen in one call. The border is drawn last, even when no thumbnail is available.
Imports System.Drawing.Drawing2D
Imports System.IO
Public Class clsExtItmPicBox
    Inherits PictureBox

    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Dim myClr As Color
    ''' <summary>
    ''' An empty string, or a path to a file that does not exist, skips the image and caption step.
    ''' </summary>
    Dim myThbPath As String = ""
    Dim mySRCNme As String = ""

    Dim mySRCPth As String = ""

    Public Overridable Property _BorderColor As Color
        Get
            Return myClr
        End Get
        Set(value As Color)
            myClr = value
        End Set
    End Property
    Public Overridable Property _ThumbNailPath As String
        Get
            Return myThbPath
        End Get
        Set(value As String)
            myThbPath = value
        End Set
    End Property
    Public Overridable Property _SRCFileName As String
        Get
            Return mySRCNme
        End Get
        Set(value As String)
            mySRCNme = value
        End Set
    End Property
    Public Overridable Property _SRCFilePath As String
        Get
            Return mySRCPth
        End Get
        Set(value As String)
            mySRCPth = value
        End Set
    End Property
  

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)

        ' The plain And evaluates both sides, but File.Exists returns False for an empty string
        ' anyway, so only the border is painted.
        If myThbPath <> "" And File.Exists(myThbPath) = True Then
            ' Loading the file again on every paint means changes to the file on disk show up at
            ' the next repaint.
            Using b As New Bitmap(myThbPath)
                If b IsNot Nothing Then
                    ' The buffer matches the client size, so a 200x150 control gets a 200x150
                    ' buffer; a zero width or height makes the Bitmap constructor throw.
                    Using HiQbmp As New Bitmap(Me.ClientRectangle.Width, Me.ClientRectangle.Height, Imaging.PixelFormat.Format32bppRgb)
                        If HiQbmp IsNot Nothing Then
                            Dim g As Graphics = Graphics.FromImage(HiQbmp)
                            If g IsNot Nothing Then
                                With g
                                    ' These settings favour drawing speed over smooth scaling.
                                    .CompositingQuality = CompositingQuality.HighSpeed
                                    .SmoothingMode = SmoothingMode.HighSpeed
                                    .InterpolationMode = InterpolationMode.Low
                                    .CompositingMode = CompositingMode.SourceOver
                                    .PixelOffsetMode = PixelOffsetMode.HighSpeed
                                End With
                                ' The image is stretched to the rectangle without keeping its
                                ' aspect ratio, so a 400x300 image in a 200x200 box is scaled by
                                ' 0.5 horizontally and about 0.67 vertically.
                                g.DrawImage(b, Me.ClientRectangle)
                                Using f As New Font("Times New Roman", 14.0F, FontStyle.Regular, GraphicsUnit.Pixel)
                                    If f IsNot Nothing Then
                                        ' A 20-pixel band behind the 14-pixel text keeps the
                                        ' caption readable on any image.
                                        g.FillRectangle(Brushes.Black, New Rectangle(0, 0, Me.ClientRectangle.Width, 20))
                                        g.DrawString(mySRCNme, f, Brushes.White, 0, 0)

                                    End If
                                    f.Dispose()
                                End Using
                                g.Dispose() : g = Nothing
                                GC.Collect()
                            End If
                            ' The buffer is already client-sized, so an unscaled copy at the
                            ' origin covers the control exactly.
                            e.Graphics.DrawImageUnscaled(HiQbmp, New Point(0, 0))
                            HiQbmp.Dispose()

                        End If
                    End Using
                    b.Dispose()
                End If

            End Using
        End If
        ' The 5-pixel pen is centred on the client rectangle's edge, so part of each stroke falls
        ' outside the visible area and is clipped.
        Dim P As New Pen(myClr, 5)

        e.Graphics.DrawRectangle(P, Me.ClientRectangle)

        P.Dispose() : P = Nothing
        GC.Collect()

    End Sub

End Class
