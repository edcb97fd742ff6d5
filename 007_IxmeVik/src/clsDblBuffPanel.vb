' Provides a double-buffered panel that paints a graphics template at a zoom level. Coordinates
' are given in DisplaySize units and scaled by ZoomPercent. Each paint resizes the panel to the
' zoomed canvas, then draws in layers: the tiled background image, a wallpaper file, leading live
' or video layers, a sample frame of the bug intro video, the remaining template elements, and
' finally an optional grid. Image files are reloaded and disposed on every paint. The grid tile is
' the only cached bitmap.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Drawing.Drawing2D

Public Class clsDblBuffPanel
    Inherits System.Windows.Forms.Panel

    Declare Function StretchBlt Lib "gdi32.dll" (ByVal hdcDest As IntPtr, _
ByVal nXOriginDest As Int32, _
ByVal nYOriginDest As Int32, _
ByVal nWidthDest As Int32, _
ByVal nHeightDest As Int32, _
ByVal hdcSrc As IntPtr, _
ByVal nXOriginSrc As Int32, _
ByVal nYOriginSrc As Int32, _
ByVal nWidthSrc As Int32, _
ByVal nHeightSrc As Int32, _
ByVal dwRop As TernaryRasterOperations) As Boolean
    ''' <summary>
    ''' Supplies the wallpaper path, the bug intro video paths and the element array that OnPaint
    ''' draws in order.
    ''' </summary>
    Public myGfxTemplate As New clsGFXTemplate()
    ''' <summary>
    ''' 100 draws at actual size. OnPaint divides by 100, so 150 gives a factor of 1.5.
    ''' </summary>
    Public ZoomPercent As Integer = 100
    Public BltLoc As Point
    ''' <summary>
    ''' The unscaled canvas size. Painting is skipped until both dimensions are positive.
    ''' </summary>
    Private myDisplaySize As Size
    Private myDrawRuler As Boolean = False
    Private myShowRuleResult As Boolean = False

    Private myGrid As Integer = 0
    Private myDrawGrid As Boolean = False
    Public Enum TernaryRasterOperations As Integer
        SRCCOPY = &HCC0020 '/* dest = source */
        SRCPAINT = &HEE0086 '/* dest = source OR dest */
    End Enum
    Private myScale As SizeF
    Private bGrid As Bitmap

    ''' <summary>
    ''' DoubleBuffer with UserPaint and AllPaintingInWmPaint sends all drawing through OnPaint into
    ''' an offscreen buffer. Background erasing and painting then happen in one pass without
    ''' flicker.
    ''' </summary>
    Public Sub New()
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.UpdateStyles()

    End Sub

    Public Property DisplaySize() As Size
        Get
            Return myDisplaySize
        End Get
        Set(ByVal val As Size)
            myDisplaySize = val
        End Set
    End Property
    Public Property DrawRuler() As Boolean
        Get
            Return myDrawRuler
        End Get
        Set(ByVal val As Boolean)
            myDrawRuler = val
        End Set
    End Property
    Public Property ShowRuleResultInEditor() As Boolean
        Get
            Return myShowRuleResult
        End Get
        Set(ByVal val As Boolean)
            myShowRuleResult = val
        End Set
    End Property

    ''' <summary>
    ''' Repaints only for a positive size. The ShowGrid setter does not repaint, so a change there
    ''' shows on the next paint.
    ''' </summary>
    Public Property GridSize() As Integer
        Get
            Return myGrid
        End Get
        Set(ByVal val As Integer)
            myGrid = val
            If val > 0 Then Invalidate()
        End Set
    End Property
    Public Property ShowGrid() As Boolean
        Get
            Return myDrawGrid
        End Get
        Set(ByVal val As Boolean)
            myDrawGrid = val
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        Dim PWI, PHI As Integer
        Dim myScale As Decimal
        Dim GI As Integer

        ' Also avoids building zero-size rectangles and brushes below.
        If Me.Width = 0 Or Me.Height = 0 Then Return
        If DisplaySize.Width <= 0 Or DisplaySize.Height <= 0 Then Return
        Dim G As Graphics = e.Graphics
        G.CompositingQuality = CompositingQuality.HighSpeed
        G.SmoothingMode = SmoothingMode.HighSpeed
        G.InterpolationMode = InterpolationMode.Low
        G.CompositingMode = CompositingMode.SourceOver
        G.PixelOffsetMode = PixelOffsetMode.HighSpeed
        ' Only the local reference is cleared. The quality settings stay on e.Graphics for the
        ' rest of the paint.
        G = Nothing


        ' Example: DisplaySize 720x576 at ZoomPercent 150 resizes the panel to 1080x864. The
        ' transform below maps the 720x576 drawing coordinates onto it.
        myScale = ZoomPercent / 100
        PWI = DisplaySize.Width
        PHI = DisplaySize.Height
        Me.Width = Convert.ToInt32(Decimal.Multiply(PWI, myScale))
        Me.Height = Convert.ToInt32(Decimal.Multiply(PHI, myScale))

        ' Because of this scale transform, every later draw uses DisplaySize units. The element
        ' draw calls therefore pass a zero offset and a scale of one.
        e.Graphics.ScaleTransform(Convert.ToSingle(myScale), Convert.ToSingle(myScale))


        If Not Me.BackgroundImage Is Nothing Then
            ' A TextureBrush repeats the background image, so a small image is tiled across the
            ' whole canvas rather than stretched.
            Dim _tb As New TextureBrush(Me.BackgroundImage)
            e.Graphics.FillRectangle(_tb, New Rectangle(0, 0, DisplaySize.Width, DisplaySize.Height))
            _tb.Dispose() : _tb = Nothing
        End If


        If Not myGfxTemplate Is Nothing Then
            If Not myGfxTemplate.ParentCanvasWallPaper Is Nothing Then
                If Not myGfxTemplate.ParentCanvasWallPaper.Trim = "" Then
                    ' The wallpaper is drawn only for an existing file whose extension, compared
                    ' in upper case, is .BMP, .JPG or .PNG. It is stretched to the full canvas. A
                    ' file that cannot be loaded is skipped silently.
                    If File.Exists(myGfxTemplate.ParentCanvasWallPaper.Trim) Then

                        Dim FInf As FileInfo
                        Try
                            FInf = New FileInfo(myGfxTemplate.ParentCanvasWallPaper.Trim)
                        Catch ex As Exception

                        End Try

                        If Not FInf Is Nothing Then
                            If FInf.Extension.ToUpper = ".BMP" Or FInf.Extension.ToUpper = ".JPG" Or FInf.Extension.ToUpper = ".PNG" Then
                                Dim Bmp As Bitmap
                                Try
                                    Bmp = New Bitmap(myGfxTemplate.ParentCanvasWallPaper.Trim)
                                Catch ex As Exception
                                End Try
                                If Not Bmp Is Nothing Then
                                    e.Graphics.DrawImage(Bmp, New Rectangle(0, 0, DisplaySize.Width, DisplaySize.Height))
                                    Bmp.Dispose() : Bmp = Nothing
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        If Not myGfxTemplate.GfxElements Is Nothing Then
            If Not myGfxTemplate.GfxElements.Length = 0 Then
                GI = 0
                ' A live window or video layer in the first slot is drawn before the bug intro
                ' frame, so the frame sits over it. GI records how many leading elements are
                ' already drawn so the final loop skips them.
                If myGfxTemplate.GfxElements.Length > 0 AndAlso Not myGfxTemplate.GfxElements(0) Is Nothing Then
                    If myGfxTemplate.GfxElements(0).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Or
                       myGfxTemplate.GfxElements(0).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Then
                        myGfxTemplate.GfxElements(0).GraphicObj_GoDraw(e.Graphics, False, 0, 0, Decimal.One, myDrawRuler, myShowRuleResult, "")
                        GI = 1
                    End If
                End If

                ' The second slot is drawn early only if the first was drawn early or is empty.
                ' Example: [LiveWindow, BG_VideoLayer, Text] draws both layers, sets GI to 2, and
                ' leaves Text for the loop. [Text, LiveWindow] keeps GI at 0 and everything is
                ' drawn after the frame.
                If myGfxTemplate.GfxElements.Length > 1 AndAlso Not myGfxTemplate.GfxElements(1) Is Nothing AndAlso (GI = 1 OrElse myGfxTemplate.GfxElements(0) Is Nothing) Then
                    If myGfxTemplate.GfxElements(1).GraphicObjType = clsGFXElement.ObjTypes.LiveWindow Or
                      myGfxTemplate.GfxElements(1).GraphicObjType = clsGFXElement.ObjTypes.BG_VideoLayer Then
                        myGfxTemplate.GfxElements(1).GraphicObj_GoDraw(e.Graphics, False, 0, 0, Decimal.One, myDrawRuler, myShowRuleResult, "")
                        GI = 2
                    End If
                End If

                If Not myGfxTemplate Is Nothing Then
                    ' The sample frame is shown only when both the video path and the frame path
                    ' are non-blank and the frame file exists with an accepted extension. It
                    ' covers the full canvas above the early layers.
                    If Not myGfxTemplate.BugIntroVideo Is Nothing And Not myGfxTemplate.BugIntroVideoSampleFrame Is Nothing Then
                        If Not myGfxTemplate.BugIntroVideo.Trim = "" And Not myGfxTemplate.BugIntroVideoSampleFrame.Trim = "" Then
                            If File.Exists(myGfxTemplate.BugIntroVideoSampleFrame.Trim) Then

                                Dim FInf As FileInfo
                                Try
                                    FInf = New FileInfo(myGfxTemplate.BugIntroVideoSampleFrame.Trim)
                                Catch ex As Exception

                                End Try

                                If Not FInf Is Nothing Then
                                    If FInf.Extension.ToUpper = ".BMP" Or FInf.Extension.ToUpper = ".JPG" Or FInf.Extension.ToUpper = ".PNG" Then
                                        Dim Bmp As Bitmap
                                        Try
                                            Bmp = New Bitmap(myGfxTemplate.BugIntroVideoSampleFrame.Trim)
                                        Catch ex As Exception
                                        End Try
                                        If Not Bmp Is Nothing Then
                                            e.Graphics.DrawImage(Bmp, New Rectangle(0, 0, DisplaySize.Width, DisplaySize.Height))
                                            Bmp.Dispose() : Bmp = Nothing
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If



                ' Draws every element not drawn early, in array order, so later elements paint
                ' over earlier ones.
                For GI = GI To myGfxTemplate.GfxElements.Length - 1
                    myGfxTemplate.GfxElements(GI).GraphicObj_GoDraw(e.Graphics, False, 0, 0, Decimal.One, myDrawRuler, myShowRuleResult, "")
                Next
            End If
        End If

        ' Needs a size above 1 and ShowGrid on. The grid is drawn last, over all elements.
        If myGrid > 1 And myDrawGrid Then
            If Me.bGrid Is Nothing Then
                ' The tile is cached in bGrid and reused across paints while GridSize stays the
                ' same.
                bGrid = New Bitmap(myGrid, myGrid, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
                Dim GridG As Graphics = Nothing
                GridG = Graphics.FromImage(bGrid)
                GridG.FillRectangle(Brushes.Transparent, New Rectangle(0, 0, myGrid, myGrid))
                ' The outline's right and bottom edges fall just outside the bitmap, so each tile
                ' keeps only its top and left lines. Tiling then gives one line every GridSize
                ' units: for GridSize 10 at 150% zoom, every 15 pixels.
                GridG.DrawRectangle(Pens.DarkGray, New Rectangle(0, 0, myGrid, myGrid))
                GridG.Dispose() : GridG = Nothing
            Else
                ' A changed GridSize disposes the old tile and builds one of the new size before
                ' drawing.
                If Not bGrid.Width = myGrid Or Not bGrid.Height = myGrid Then
                    bGrid.Dispose() : bGrid = Nothing
                    bGrid = New Bitmap(myGrid, myGrid, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
                    Dim GridG As Graphics = Nothing
                    GridG = Graphics.FromImage(bGrid)
                    GridG.FillRectangle(Brushes.Transparent, New Rectangle(0, 0, myGrid, myGrid))
                    GridG.DrawRectangle(Pens.DarkGray, New Rectangle(0, 0, myGrid, myGrid))
                    GridG.Dispose() : GridG = Nothing
                End If
            End If

            If bGrid Is Nothing Then Exit Sub
            ' Tiling the transparent tile over the canvas leaves only the dark gray lines visible
            ' over the drawing.
            Dim TB As New TextureBrush(bGrid)
            e.Graphics.FillRectangle(TB, New Rectangle(0, 0, DisplaySize.Width, DisplaySize.Height))
            TB.Dispose() : TB = Nothing

        End If

    End Sub

    ''' <summary>
    ''' Only passes the event to the base panel. The panel's size is set from OnPaint rather than
    ''' here.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal eventargs As System.EventArgs)
        MyBase.OnResize(eventargs)
    End Sub

    Private Sub clsDblBuffPanel_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed

    End Sub

End Class
