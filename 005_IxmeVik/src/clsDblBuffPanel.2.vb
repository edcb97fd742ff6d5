''' <summary>
''' Double-buffered panel that paints a graphics template at a zoom factor and resizes itself to
''' match. Each paint scales the Graphics by ZoomPercent and then draws in DisplaySize canvas units.
''' The layers go in this order: the tiled BackgroundImage, the template's wallpaper file, any
''' leading video elements, an intro sample frame, the remaining elements in array order, and
''' finally an optional grid. Later layers cover earlier ones, so this order decides what appears on
''' top. The grid cell bitmap is cached in a field between paints and rebuilt when GridSize changes.
''' </summary>
Public Class clsDblBuffPanel
    Inherits Panel

    Public Enum TernaryRasterOperations As Integer
        SRCCOPY = &HCC0020
        SRCPAINT = &HEE0086
    End Enum

    ''' <summary>
    ''' GDI StretchBlt imported through P/Invoke, with the enum above supplying its raster-operation
    ''' argument.
    ''' </summary>
    Public Declare Function StretchBlt Lib "gdi32.dll" (ByVal hdcDest As IntPtr, ByVal nXOriginDest As Integer, ByVal nYOriginDest As Integer, ByVal nWidthDest As Integer, ByVal nHeightDest As Integer, ByVal hdcSrc As IntPtr, ByVal nXOriginSrc As Integer, ByVal nYOriginSrc As Integer, ByVal nWidthSrc As Integer, ByVal nHeightSrc As Integer, ByVal dwRop As TernaryRasterOperations) As Boolean

    Public myGfxTemplate As New clsGFXTemplate
    ''' <summary>
    ''' Percentage applied to both axes; 100 draws the canvas at 1:1.
    ''' </summary>
    Public ZoomPercent As Integer = 100
    Public BltLoc As Point

    ''' <summary>
    ''' Canvas size in unzoomed units. OnPaint draws nothing until both dimensions are positive.
    ''' </summary>
    Private myDisplaySize As Size
    Private myDrawRuler As Boolean = False
    Private myShowRuleResult As Boolean = False
    Private myGrid As Integer = 0
    Private myDrawGrid As Boolean = False
    Private myScale As SizeF
    ''' <summary>
    ''' Cached single grid cell, kept across paints and rebuilt in OnPaint when its size no longer
    ''' matches GridSize.
    ''' </summary>
    Private bGrid As Bitmap

#Region "Properties"

    Public Property DisplaySize() As Size
        Get
            Return myDisplaySize
        End Get
        Set(ByVal value As Size)
            myDisplaySize = value
        End Set
    End Property
    Public Property DrawRuler() As Boolean
        Get
            Return myDrawRuler
        End Get
        Set(ByVal value As Boolean)
            myDrawRuler = value
        End Set
    End Property
    Public Property ShowRuleResultInEditor() As Boolean
        Get
            Return myShowRuleResult
        End Get
        Set(ByVal value As Boolean)
            myShowRuleResult = value
        End Set
    End Property
    Public Property GridSize() As Integer
        Get
            Return myGrid
        End Get
        Set(ByVal value As Integer)
            myGrid = value
            ' Only a positive size calls Invalidate; setting 0 or less does not trigger a repaint
            ' by itself.
            If value > 0 Then Me.Invalidate()
        End Set
    End Property
    Public Property ShowGrid() As Boolean
        Get
            Return myDrawGrid
        End Get
        Set(ByVal value As Boolean)
            myDrawGrid = value
        End Set
    End Property

#End Region


    Public Sub New()
        Me.SetStyle(ControlStyles.DoubleBuffer, True) 'The control will be double-buffered: drawing will first take place on an off-screen image and then be displayed on the screen.
        Me.SetStyle(ControlStyles.UserPaint, True) 'The control paints itself rather than the operating system doing so.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True) 'Mask WM_ERASEBACKGROUND windows message and tell windows that your control handles it internally via EM_PAINT (to be double-buffered properly)
        ' UpdateStyles applies the style bits set above to the control.
        Me.UpdateStyles()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        If Me.Width = 0 Or Me.Height = 0 Then Exit Sub
        If DisplaySize.Width <= 0 Or DisplaySize.Height <= 0 Then Exit Sub

        Dim g As Graphics = e.Graphics
        g.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
        g.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
        g.InterpolationMode = Drawing2D.InterpolationMode.Low
        g.CompositingMode = Drawing2D.CompositingMode.SourceOver 'default: SourceOver
        g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed

        ' VB's / operator is floating-point division, so 150 gives 1.5 rather than 1. A 720x480
        ' canvas at 150 percent resizes the control to 1080x720. The ScaleTransform below lets all
        ' later drawing use unzoomed canvas coordinates.
        Dim scaleEx As Decimal = ZoomPercent / 100
        Dim X, Y As Integer
        X = DisplaySize.Width
        Y = DisplaySize.Height
        Me.Width = CInt(X * scaleEx)
        Me.Height = CInt(Y * scaleEx)

        e.Graphics.ScaleTransform(CSng(scaleEx), CSng(scaleEx))

        If Me.BackgroundImage IsNot Nothing Then
            ' A TextureBrush tiles the image from the origin across the canvas instead of
            ' stretching it.
            Dim bgBrush As New TextureBrush(Me.BackgroundImage)
            Try
                e.Graphics.FillRectangle(bgBrush, New Rectangle(0, 0, DisplaySize.Width, DisplaySize.Height))
            Catch ex As Exception
            End Try
            bgBrush.Dispose() : bgBrush = Nothing
        End If


        If myGfxTemplate IsNot Nothing Then
            If myGfxTemplate.ParentCanvasWallPaper IsNot Nothing Then
                If myGfxTemplate.ParentCanvasWallPaper.Trim() <> "" Then
                    ' The wallpaper is drawn only for an existing file with a .bmp, .jpg or .png
                    ' extension in any letter case. It is loaded anew on every paint, stretched
                    ' over the whole canvas, then disposed.
                    If IO.File.Exists(myGfxTemplate.ParentCanvasWallPaper.Trim) Then
                        Dim EFI As IO.FileInfo : Try : EFI = New IO.FileInfo(myGfxTemplate.ParentCanvasWallPaper.Trim) : Catch ex As Exception : End Try
                        If EFI IsNot Nothing Then
                            If EFI.Extension.ToUpper() = ".BMP" Or EFI.Extension.ToUpper() = ".JPG" Or EFI.Extension.ToUpper() = ".PNG" Then
                                Dim TEimg As Image = modGlobals.SafeImageFromFile(myGfxTemplate.ParentCanvasWallPaper.Trim)
                                If TEimg IsNot Nothing Then
                                    Try
                                        e.Graphics.DrawImage(TEimg, New Rectangle(0, 0, DisplaySize.Width, DisplaySize.Height))
                                    Catch ex As Exception
                                    End Try
                                    TEimg.Dispose() : TEimg = Nothing
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Counts how many leading elements are drawn here as video layers, so the loop below
        ' starts after them and does not draw them twice.
        Dim elemIndex As Integer = 0
TryDrawMainVideo:
        If myGfxTemplate.GfxElements IsNot Nothing AndAlso myGfxTemplate.GfxElements.Length > 0 Then

            'draw MAIN VIDEO IF EXISTS
            If myGfxTemplate.GfxElements.Length > 0 AndAlso myGfxTemplate.GfxElements(0) IsNot Nothing Then
                ' Element 0 is drawn first only when it is a live window or a background video
                ' layer.
                If myGfxTemplate.GfxElements(0).GraphicObjType = IxmeVik.clsGFXElement.ObjTypes.LiveWindow Or myGfxTemplate.GfxElements(0).GraphicObjType = IxmeVik.clsGFXElement.ObjTypes.BG_VideoLayer Then
                    myGfxTemplate.GfxElements(0).GraphicObj_GoDraw(e.Graphics, False, 0, 0, 1D, myDrawRuler, myShowRuleResult, "")
                    elemIndex = 1
                End If
            End If
            ' Element 1 counts as a second video layer only if element 0 was one or is Nothing.
            ' For example, video, video, text gives elemIndex 2, and video, text gives 1. Text,
            ' video gives 0, so element 1 is drawn later in the loop instead.
            If myGfxTemplate.GfxElements.Length > 1 AndAlso myGfxTemplate.GfxElements(1) IsNot Nothing AndAlso (elemIndex = 1 OrElse myGfxTemplate.GfxElements(0) Is Nothing) Then
                If myGfxTemplate.GfxElements(1).GraphicObjType = IxmeVik.clsGFXElement.ObjTypes.LiveWindow Or myGfxTemplate.GfxElements(1).GraphicObjType = IxmeVik.clsGFXElement.ObjTypes.BG_VideoLayer Then
                    myGfxTemplate.GfxElements(1).GraphicObj_GoDraw(e.Graphics, False, 0, 0, 1D, myDrawRuler, myShowRuleResult, "")
                    elemIndex = 2
                End If
            End If

            ' The intro still frame is drawn only when both the intro video path and the frame
            ' path are non-blank. It sits above the video layers and below all other elements.
            If myGfxTemplate IsNot Nothing AndAlso (myGfxTemplate.BugIntroVideo IsNot Nothing And myGfxTemplate.BugIntroVideoSampleFrame IsNot Nothing) Then
                If myGfxTemplate.BugIntroVideo.Trim() <> "" And myGfxTemplate.BugIntroVideoSampleFrame.Trim() <> "" Then
                    If IO.File.Exists(myGfxTemplate.BugIntroVideoSampleFrame.Trim) Then
                        Dim EFI As IO.FileInfo : Try : EFI = New IO.FileInfo(myGfxTemplate.BugIntroVideoSampleFrame.Trim) : Catch ex As Exception : GoTo TryDrawMainVideo : End Try
                        If EFI IsNot Nothing Then
                            If EFI.Extension.ToUpper() = ".BMP" Or EFI.Extension.ToUpper() = ".JPG" Or EFI.Extension.ToUpper() = ".PNG" Then
                                Dim TEimg As Image = modGlobals.SafeImageFromFile(myGfxTemplate.BugIntroVideoSampleFrame.Trim)
                                If TEimg IsNot Nothing Then
                                    Try
                                        e.Graphics.DrawImage(TEimg, New Rectangle(0, 0, DisplaySize.Width, DisplaySize.Height))
                                    Catch ex As Exception
                                    End Try
                                    TEimg.Dispose() : TEimg = Nothing
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' Draws the remaining elements in array order, so a higher index paints over a lower
            ' one.
            For o As Integer = elemIndex To myGfxTemplate.GfxElements.Length - 1

                myGfxTemplate.GfxElements(o).GraphicObj_GoDraw(e.Graphics, False, 0, 0, 1D, myDrawRuler, myShowRuleResult, "")

            Next

        End If


        'draw grid
        If myGrid > 1 And myDrawGrid Then
            If bGrid Is Nothing Then
                ' Each cell is transparent with a dark gray outline. The right and bottom edges at
                ' coordinate myGrid fall outside the bitmap, so only the top and left lines
                ' remain. Tiling the cell therefore gives one line every myGrid units.
                bGrid = New Bitmap(myGrid, myGrid, Imaging.PixelFormat.Format32bppArgb)
                Dim bg As Graphics = Nothing
                Try
                    bg = Graphics.FromImage(bGrid)
                    bg.FillRectangle(Brushes.Transparent, New Rectangle(0, 0, myGrid, myGrid))
                    bg.DrawRectangle(Pens.DarkGray, New Rectangle(0, 0, myGrid, myGrid))
                Catch ex As Exception
                End Try
                If bg IsNot Nothing Then bg.Dispose() : bg = Nothing
            ElseIf bGrid.Width <> myGrid Or bGrid.Height <> myGrid Then
                If bGrid IsNot Nothing Then bGrid.Dispose() : bGrid = Nothing
                Dim bg As Graphics = Nothing
                Try
                    bGrid = New Bitmap(myGrid, myGrid, Imaging.PixelFormat.Format32bppArgb)
                    bg = Graphics.FromImage(bGrid)
                    bg.FillRectangle(Brushes.Transparent, New Rectangle(0, 0, myGrid, myGrid))
                    bg.DrawRectangle(Pens.DarkGray, New Rectangle(0, 0, myGrid, myGrid))
                Catch ex As Exception
                End Try
                If bg IsNot Nothing Then bg.Dispose() : bg = Nothing
            End If
            If bGrid IsNot Nothing Then
                ' The cell is tiled in canvas units, so the zoom scales the spacing as well.
                ' GridSize 20 at 150 percent gives lines about 30 pixels apart on screen.
                Dim TBg As New TextureBrush(bGrid)
                Try
                    e.Graphics.FillRectangle(TBg, New Rectangle(0, 0, DisplaySize.Width, DisplaySize.Height))
                Catch ex As Exception
                End Try
                If TBg IsNot Nothing Then TBg.Dispose()
                TBg = Nothing
            End If
        End If

    End Sub

    ''' <summary>
    ''' Only forwards to Panel. The control's size is set from OnPaint through DisplaySize and
    ''' ZoomPercent instead.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal eventargs As System.EventArgs)
        MyBase.OnResize(eventargs)
    End Sub

    Private Sub clsDblBuffPanel_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed

    End Sub


End Class
