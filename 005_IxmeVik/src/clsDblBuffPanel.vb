' Paints a zoomable preview of a graphics template. The control sizes itself to DisplaySize scaled
' by ZoomPercent, and OnPaint draws every layer in display coordinates under a matching scale
' transform. The layers are painted in a fixed bottom-to-top order: tiled background image,
' wallpaper, intro video frame, template elements, then a grid overlay. Images loaded from file
' paths are cached per path, and the grid and background brushes are cached until their inputs
' change. Property setters route through the Invalidate helpers, which dispose stale resources and
' request a repaint.
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices

Public Class clsDblBuffPanel

    <DllImport("gdi32.dll")>
    Private Shared Function StretchBlt(hdcDest As IntPtr, nXOriginDest As Integer,
                        nYOriginDest As Integer, nWidthDest As Integer,
                        nHeightDest As Integer, hdcSrc As IntPtr, nXOriginSrc As Integer,
                        nYOriginSrc As Integer, nWidthSrc As Integer, nHeightSrc As Integer,
                        dwRop As TernaryRasterOperations) As Boolean
    End Function
    ''' <summary>
    ''' Standard GDI raster operation codes: SRCCOPY copies the source, and SRCPAINT combines source
    ''' and destination with OR.
    ''' </summary>
    Public Enum TernaryRasterOperations As Integer
        SRCCOPY = &HCC0020
        SRCPAINT = &HEE0086
    End Enum

    ' Constants for supported image formats
    Private Const SUPPORTED_IMAGE_EXTENSIONS As String = ".BMP.JPG.JPEG.PNG.GIF"
    Private Const DEFAULT_ZOOM_PERCENT As Integer = 100
    ''' <summary>
    ''' Grid sizes of 0 or 1 are accepted by GridSize but draw no grid.
    ''' </summary>
    Private Const MIN_GRID_SIZE As Integer = 2

    ' Cached resources for performance
    Private _cachedWallpaper As Image = Nothing
    Private _cachedWallpaperPath As String = String.Empty
    Private _cachedIntroFrame As Image = Nothing
    Private _cachedIntroFramePath As String = String.Empty
    Private _gridBitmap As Bitmap = Nothing
    Private _gridTextureBrush As TextureBrush = Nothing
    Private _backgroundTextureBrush As TextureBrush = Nothing

    ' Performance tracking
    Private _needsRedraw As Boolean = True
    Private _lastGridSize As Integer = 0
    Private _lastZoomPercent As Integer = DEFAULT_ZOOM_PERCENT
    Private _lastDisplaySize As Size = Size.Empty
    Private _isDisposed As Boolean = False

    ''' <summary>
    ''' This field is read on every paint. Assigning it does not trigger a repaint by itself.
    ''' </summary>
    Public myGfxTemplate As clsGFXTemplate

#Region "Properties"
    Private _zoomPercent As Integer = DEFAULT_ZOOM_PERCENT
    Public Property ZoomPercent() As Integer
        Get
            Return _zoomPercent
        End Get
        Set(ByVal value As Integer)
            ' Only values from 1 to 1000 are accepted. Anything else, or the current value, is
            ' ignored without error.
            If _zoomPercent <> value AndAlso value > 0 AndAlso value <= 1000 Then
                _zoomPercent = value
                InvalidateLayout()
            End If
        End Set
    End Property

    Private _bltLoc As Point = Point.Empty
    Public Property BltLoc() As Point
        Get
            Return _bltLoc
        End Get
        Set(ByVal value As Point)
            _bltLoc = value
        End Set
    End Property

    Private _displaySize As Size = New Size(800, 600)
    Public Property DisplaySize() As Size
        Get
            Return _displaySize
        End Get
        Set(ByVal value As Size)
            ' Sizes with a zero or negative dimension are ignored, so the layout always has a
            ' positive area to scale.
            If Not _displaySize.Equals(value) AndAlso value.Width > 0 AndAlso value.Height > 0 Then
                _displaySize = value
                InvalidateLayout()
            End If
        End Set
    End Property

    Private _drawRuler As Boolean = False
    Public Property DrawRuler() As Boolean
        Get
            Return _drawRuler
        End Get
        Set(ByVal value As Boolean)
            If _drawRuler <> value Then
                _drawRuler = value
                InvalidateContent()
            End If
        End Set
    End Property

    Private _showRuleResult As Boolean = False
    Public Property ShowRuleResultInEditor() As Boolean
        Get
            Return _showRuleResult
        End Get
        Set(ByVal value As Boolean)
            If _showRuleResult <> value Then
                _showRuleResult = value
                InvalidateContent()
            End If
        End Set
    End Property

    Private _gridSize As Integer = 0
    Public Property GridSize() As Integer
        Get
            Return _gridSize
        End Get
        Set(ByVal value As Integer)
            ' Negative sizes are ignored. A positive size throws away the old grid brush so it is
            ' rebuilt at the new spacing, while 0 only repaints.
            If _gridSize <> value AndAlso value >= 0 Then
                _gridSize = value
                If value > 0 Then
                    InvalidateGrid()
                Else
                    InvalidateContent()
                End If
            End If
        End Set
    End Property

    Private _showGrid As Boolean = False
    Public Property ShowGrid() As Boolean
        Get
            Return _showGrid
        End Get
        Set(ByVal value As Boolean)
            If _showGrid <> value Then
                _showGrid = value
                InvalidateContent()
            End If
        End Set
    End Property

#End Region

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        SetupDoubleBuffering()
    End Sub

    Private Sub SetupDoubleBuffering()
        Try
            ' DoubleBuffered is protected on Control, so it is set through reflection. If that
            ' fails, the control keeps its default painting.
            Dim prop As PropertyInfo = GetType(Control).GetProperty("DoubleBuffered", BindingFlags.Instance Or BindingFlags.NonPublic)
            If prop IsNot Nothing Then
                prop.SetValue(Me, True, Nothing)
            End If
        Catch
        End Try
    End Sub

    Private Sub InvalidateContent()
        _needsRedraw = True
        Invalidate()
    End Sub

    Private Sub InvalidateLayout()
        UpdatePanelSize()
        InvalidateContent()
    End Sub

    Private Sub InvalidateGrid()
        DisposeGridResources()
        InvalidateContent()
    End Sub

    Private Sub UpdatePanelSize()
        If Not _displaySize.IsEmpty AndAlso _displaySize.Width > 0 AndAlso _displaySize.Height > 0 Then
            ' For example, 800x600 at 150% gives 1200x900. Convert.ToInt32 rounds halves to even,
            ' so 750 at 33% (247.5) becomes 248.
            Dim divisor = Decimal.Divide(New Decimal(_zoomPercent), New Decimal(100))
            Dim newW = Convert.ToInt32(Decimal.Multiply(New Decimal(_displaySize.Width), divisor))
            Dim newH = Convert.ToInt32(Decimal.Multiply(New Decimal(_displaySize.Height), divisor))

            ' Size is assigned only on a real change, because every resize also goes through
            ' OnResize and invalidates.
            If Width <> newW OrElse Height <> newH Then
                Size = New Size(newW, newH)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps one image per caller-owned slot, passed ByRef, keyed by the trimmed path. A changed
    ''' path disposes the old image before loading, so a failed or missing load leaves the slot
    ''' empty and the path cleared.
    ''' </summary>
    Private Function LoadCachedImage(imagePath As String, ByRef cachedImage As Image, ByRef cachedPath As String) As Image
        If String.IsNullOrEmpty(imagePath) Then Return Nothing

        Dim cleanPath = imagePath.Trim()
        If String.IsNullOrEmpty(cleanPath) Then Return Nothing

        ' Return cached image if path hasn't changed
        If cachedPath = cleanPath AndAlso cachedImage IsNot Nothing Then
            Return cachedImage
        End If

        ' Dispose old cached image
        If cachedImage IsNot Nothing Then
            cachedImage.Dispose()
            cachedImage = Nothing
        End If

        ' Load new image if file exists and is valid image
        If File.Exists(cleanPath) AndAlso IsValidImageFile(cleanPath) Then
            Try
                cachedImage = SafeImageFromFile(cleanPath)
                cachedPath = cleanPath
                Return cachedImage
            Catch ex As Exception
                cachedPath = String.Empty
                Return Nothing
            End Try
        Else
            cachedPath = String.Empty
            Return Nothing
        End If
    End Function

    Private Function IsValidImageFile(filePath As String) As Boolean
        If String.IsNullOrEmpty(filePath) Then Return False

        Try
            Dim extension = Path.GetExtension(filePath).ToUpperInvariant()
            ' A trailing dot is added to both sides so partial extensions do not match: ".JP." is
            ' not found in ".BMP.JPG.JPEG.PNG.GIF.", but ".JPG." is. A file with no extension
            ' gives "", which the Length check rejects.
            Return extension.Length > 1 AndAlso (SUPPORTED_IMAGE_EXTENSIONS & ".").Contains(extension & ".")
        Catch
            Return False
        End Try
    End Function


    Private Sub CreateGridPattern()
        If _gridSize < MIN_GRID_SIZE OrElse Not _showGrid Then Return
        ' The existing tile is reused while its size still matches _gridSize.
        If _gridBitmap IsNot Nothing AndAlso _gridBitmap.Width = _gridSize AndAlso _gridBitmap.Height = _gridSize Then Return

        DisposeGridResources()

        Try
            _gridBitmap = New Bitmap(_gridSize, _gridSize, Imaging.PixelFormat.Format32bppArgb)
            Using g = Graphics.FromImage(_gridBitmap)
                g.Clear(Color.Transparent)
                Using pen As New Pen(Color.DarkGray, 1.0F)
                    ' Each tile outlines only its own cell. When the TextureBrush tiles it, the
                    ' result is lines every _gridSize display units, which the zoom transform then
                    ' scales.
                    g.DrawRectangle(pen, 0, 0, _gridSize - 1, _gridSize - 1)
                End Using
            End Using

            _gridTextureBrush = New TextureBrush(_gridBitmap)
            _lastGridSize = _gridSize
        Catch ex As Exception
            DisposeGridResources()
        End Try
    End Sub

    Private Sub CreateBackgroundTexture()
        ' The brush is built once per BackgroundImage. OnBackgroundImageChanged disposes it so the
        ' next paint rebuilds it.
        If BackgroundImage Is Nothing OrElse _backgroundTextureBrush IsNot Nothing Then Return

        Try
            _backgroundTextureBrush = New TextureBrush(BackgroundImage)
        Catch
            ' Ignore texture creation errors
        End Try
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        ' Painting is skipped entirely while the control or the display area has no size.
        If _isDisposed OrElse Width <= 0 OrElse Height <= 0 OrElse _displaySize.Width <= 0 OrElse _displaySize.Height <= 0 Then Return

        MyBase.OnPaint(e)
        ConfigureGraphicsSettings(e.Graphics)

        ' With a zoom of 150, every layer below is drawn in 800x600 display units and scaled by
        ' 1.5, which fills the 1200x900 control set by UpdatePanelSize.
        Dim zoomFactor As Single = _zoomPercent / 100.0F
        e.Graphics.ScaleTransform(zoomFactor, zoomFactor)

        ' Call order is stacking order: each later layer paints over the earlier ones.
        DrawBackground(e.Graphics)
        DrawWallpaper(e.Graphics)
        DrawIntroVideoFrame(e.Graphics)
        DrawGraphicElements(e.Graphics)
        DrawGrid(e.Graphics)

        _needsRedraw = False
    End Sub

    Private Sub ConfigureGraphicsSettings(g As Graphics)
        ' These settings favour drawing speed over smoothing quality.
        g.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
        g.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
        g.InterpolationMode = Drawing2D.InterpolationMode.Low
        g.CompositingMode = Drawing2D.CompositingMode.SourceOver
        g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed
    End Sub

    Private Sub DrawBackground(g As Graphics)
        If BackgroundImage Is Nothing Then Return

        CreateBackgroundTexture()
        If _backgroundTextureBrush IsNot Nothing Then
            Try
                ' The texture tiles from the origin across the whole display area.
                g.FillRectangle(_backgroundTextureBrush, New Rectangle(0, 0, _displaySize.Width, _displaySize.Height))
            Catch
                ' Ignore drawing errors
            End Try
        End If
    End Sub

    Private Sub DrawWallpaper(g As Graphics)
        ' The null-conditional stops early when there is no template or no wallpaper path.
        If myGfxTemplate?.ParentCanvasWallPaper Is Nothing Then Return

        Dim wallpaper = LoadCachedImage(myGfxTemplate.ParentCanvasWallPaper, _cachedWallpaper, _cachedWallpaperPath)
        If wallpaper IsNot Nothing Then
            Try
                g.DrawImage(wallpaper, New Rectangle(0, 0, _displaySize.Width, _displaySize.Height))
            Catch
                ' Ignore drawing errors
            End Try
        End If
    End Sub

    Private Sub DrawIntroVideoFrame(g As Graphics)
        ' The sample frame is drawn only when a frame path exists and the intro video name is
        ' non-empty.
        If myGfxTemplate?.BugIntroVideoSampleFrame Is Nothing OrElse String.IsNullOrEmpty(myGfxTemplate.BugIntroVideo) Then Return

        Dim introFrame = LoadCachedImage(myGfxTemplate.BugIntroVideoSampleFrame, _cachedIntroFrame, _cachedIntroFramePath)
        If introFrame IsNot Nothing Then
            Try
                g.DrawImage(introFrame, New Rectangle(0, 0, _displaySize.Width, _displaySize.Height))
            Catch
                ' Ignore drawing errors
            End Try
        End If
    End Sub

    Private Sub DrawGraphicElements(g As Graphics)
        If myGfxTemplate?.GfxElements Is Nothing OrElse myGfxTemplate.GfxElements.Length = 0 Then Return

        Dim i As Integer = 0

        ' Draw first two elements (live window and background video layer) first
        For elementIndex As Integer = 0 To Math.Min(1, myGfxTemplate.GfxElements.Length - 1)
            If myGfxTemplate.GfxElements(elementIndex) Is Nothing Then Continue For

            Select Case myGfxTemplate.GfxElements(elementIndex).GraphicObjType
                Case clsGFXElement.ObjTypes.LiveWindow, clsGFXElement.ObjTypes.BG_VideoLayer
                    Try
                        myGfxTemplate.GfxElements(elementIndex).GraphicObj_GoDraw(g, False, 0, 0, 1D, _drawRuler, _showRuleResult, "")
                        i = elementIndex + 1
                    Catch
                        ' Ignore drawing errors
                    End Try
                Case Else
                    Exit For
            End Select
        Next

        ' Draw remaining elements
        For elementIndex As Integer = i To myGfxTemplate.GfxElements.Length - 1
            If myGfxTemplate.GfxElements(elementIndex) Is Nothing Then Continue For

            Try
                myGfxTemplate.GfxElements(elementIndex).GraphicObj_GoDraw(g, False, 0, 0, 1D, _drawRuler, _showRuleResult, "")
            Catch
                ' Ignore drawing errors
            End Try
        Next
    End Sub

    Private Sub DrawGrid(g As Graphics)
        If Not _showGrid OrElse _gridSize < MIN_GRID_SIZE Then Return

        CreateGridPattern()
        If _gridTextureBrush IsNot Nothing Then
            Try
                ' The grid is painted last, so its lines appear over every element.
                g.FillRectangle(_gridTextureBrush, New Rectangle(0, 0, _displaySize.Width, _displaySize.Height))
            Catch
                ' Ignore drawing errors
            End Try
        End If
    End Sub

    Protected Overrides Sub OnResize(eventArgs As EventArgs)
        MyBase.OnResize(eventArgs)
        ' A repaint is needed after every resize, including those made by UpdatePanelSize.
        InvalidateContent()
    End Sub

    Protected Overrides Sub OnBackgroundImageChanged(e As EventArgs)
        MyBase.OnBackgroundImageChanged(e)
        DisposeBackgroundTexture()
        InvalidateContent()
    End Sub

    ''' <summary>
    ''' The brush is disposed before the bitmap it was built from.
    ''' </summary>
    Private Sub DisposeGridResources()
        If _gridTextureBrush IsNot Nothing Then
            _gridTextureBrush.Dispose()
            _gridTextureBrush = Nothing
        End If

        If _gridBitmap IsNot Nothing Then
            _gridBitmap.Dispose()
            _gridBitmap = Nothing
        End If
    End Sub

    Private Sub DisposeBackgroundTexture()
        If _backgroundTextureBrush IsNot Nothing Then
            _backgroundTextureBrush.Dispose()
            _backgroundTextureBrush = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Clearing both paths makes the next LoadCachedImage call reload from disk instead of
    ''' returning a disposed image.
    ''' </summary>
    Private Sub DisposeCachedImages()
        If _cachedWallpaper IsNot Nothing Then
            _cachedWallpaper.Dispose()
            _cachedWallpaper = Nothing
        End If
        _cachedWallpaperPath = String.Empty

        If _cachedIntroFrame IsNot Nothing Then
            _cachedIntroFrame.Dispose()
            _cachedIntroFrame = Nothing
        End If
        _cachedIntroFramePath = String.Empty
    End Sub

End Class
