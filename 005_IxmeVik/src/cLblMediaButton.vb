' Draws a media-control button (stop, pause, play or skip next) entirely in OnPaint, using GDI+
' paths, brushes and a pen. These are built once and reused until the button type, state or size
' changes. Property setters and the mouse overrides move the state among Normal, Hover, Pressed
' and Disabled. Each change disposes the cached objects through InvalidateCache and requests a
' repaint, and the next OnPaint recreates them through NeedsCacheRebuild and BuildDrawingCache.
' Colors come from per-type, per-state tables, and releasing the mouse raises MouseUp_Custom with
' the button type.
Imports System.Drawing.Drawing2D

Public Class cLblMediaButton

    ' === CONFIGURATION CONSTANTS ===
#Region "Configuration Constants"
    ''' <summary>
    ''' This is the number of pixels between the control edge and the icon. GetIconBounds adds one
    ''' more pixel when the button is pressed.
    ''' </summary>
    Private Const BUTTON_PADDING As Integer = 3
    Private Const CORNER_RADIUS As Integer = 3
    ''' <summary>
    ''' The ratio constants are fractions of the icon rectangle's width. They are applied with CInt,
    ''' which rounds to the nearest integer with ties going to the even value.
    ''' </summary>
    Private Const PAUSE_BAR_WIDTH_RATIO As Double = 0.35
    Private Const PAUSE_BAR_SPACING_RATIO As Double = 0.1
    Private Const PLAY_TRIANGLE_OFFSET_RATIO As Double = 0.15
    Private Const SKIP_TRIANGLE_WIDTH_RATIO As Double = 0.35
    Private Const SKIP_TRIANGLE_SPACING_RATIO As Double = 0.05
    Private Const SHADOW_OFFSET As Integer = 2
    Private Const BORDER_WIDTH As Integer = 1
#End Region

    ' === CACHED DRAWING RESOURCES ===
#Region "Cached Resources"
    ''' <summary>
    ''' The control owns these objects, and only InvalidateCache disposes them. A Nothing path means
    ''' the cache has to be rebuilt before anything can be drawn.
    ''' </summary>
    Private _cachedBackground As GraphicsPath
    Private _cachedIcon As GraphicsPath
    Private _cachedBackgroundBrush As Brush
    Private _cachedIconBrush As Brush
    Private _cachedBorderPen As Pen
    ''' <summary>
    ''' These fields record the size, type and state the cache was built for, so that
    ''' NeedsCacheRebuild can tell when the cache no longer matches the control.
    ''' </summary>
    Private _lastSize As Size
    Private _lastButtonType As MediaButtonType
    Private _lastButtonState As ButtonState
#End Region

    ' === PROPERTIES ===
#Region "Private Variables"
    Private _MyButtonType As MediaButtonType = MediaButtonType.None
    Private _MyButtonState As ButtonState = ButtonState.Normal
    ''' <summary>
    ''' EnableHoverEffects is read only by the mouse enter and leave overrides, EnableShadows only
    ''' in OnPaint, and UseRoundedCorners only while the paths are being built.
    ''' </summary>
    Private _EnableHoverEffects As Boolean = True
    Private _EnableShadows As Boolean = True
    Private _UseRoundedCorners As Boolean = True
#End Region

    ' === ENUMS ===
#Region "Enums"
    Public Enum ButtonState
        Normal = 0
        Hover = 1
        Pressed = 2
        Disabled = 3
    End Enum

    Public Enum MediaButtonType
        None = 0
        StopButton = 1
        PauseButton = 2
        PlayButton = 3
        SkipNextButton = 4
    End Enum
#End Region

    ' === PUBLIC PROPERTIES ===
#Region "Public Properties"
    Public Property ButtonType() As MediaButtonType
        Get
            Return _MyButtonType
        End Get
        Set(ByVal value As MediaButtonType)
            ' The equality guard keeps a repeated assignment of the same value from disposing and
            ' rebuilding the cache for nothing.
            If _MyButtonType <> value Then
                _MyButtonType = value
                InvalidateCache()
                Me.Invalidate()
            End If
        End Set
    End Property

    Public Property CurrentButtonState() As ButtonState
        Get
            Return _MyButtonState
        End Get
        Set(ByVal value As ButtonState)
            If _MyButtonState <> value Then
                _MyButtonState = value
                InvalidateCache()
                Me.Invalidate()
            End If
        End Set
    End Property

    Public Property MouseIsDown() As Boolean
        Get
            ' The mouse counts as down exactly when the state is Pressed, so Disabled, Hover and
            ' Normal all read as False.
            Return (_MyButtonState = ButtonState.Pressed)
        End Get
        Set(ByVal value As Boolean)
            If value Then
                Me.CurrentButtonState = ButtonState.Pressed
            Else
                ' The screen cursor position is converted to client coordinates so the code can
                ' choose Hover if the pointer is still over the control and Normal otherwise. This
                ' choice does not consult EnableHoverEffects.
                Dim currentState As ButtonState = If(Me.ClientRectangle.Contains(Me.PointToClient(Control.MousePosition)), ButtonState.Hover, ButtonState.Normal)
                Me.CurrentButtonState = currentState
            End If
        End Set
    End Property

    Public Property EnableHoverEffects() As Boolean
        Get
            Return _EnableHoverEffects
        End Get
        Set(ByVal value As Boolean)
            _EnableHoverEffects = value
        End Set
    End Property

    Public Property EnableShadows() As Boolean
        Get
            Return _EnableShadows
        End Get
        Set(ByVal value As Boolean)
            _EnableShadows = value
        End Set
    End Property

    Public Property UseRoundedCorners() As Boolean
        Get
            Return _UseRoundedCorners
        End Get
        Set(ByVal value As Boolean)
            _UseRoundedCorners = value
        End Set
    End Property
#End Region

    ' === CACHE MANAGEMENT ===
#Region "Cache Management"
    Private Sub InvalidateCache()
        ' Dispose existing cached resources
        If _cachedBackground IsNot Nothing Then
            _cachedBackground.Dispose()
            _cachedBackground = Nothing
        End If
        If _cachedIcon IsNot Nothing Then
            _cachedIcon.Dispose()
            _cachedIcon = Nothing
        End If
        If _cachedBackgroundBrush IsNot Nothing Then
            _cachedBackgroundBrush.Dispose()
            _cachedBackgroundBrush = Nothing
        End If
        If _cachedIconBrush IsNot Nothing Then
            _cachedIconBrush.Dispose()
            _cachedIconBrush = Nothing
        End If
        If _cachedBorderPen IsNot Nothing Then
            _cachedBorderPen.Dispose()
            _cachedBorderPen = Nothing
        End If
    End Sub

    Protected Overrides Sub OnResize(e As EventArgs)
        MyBase.OnResize(e)
        ' The cached paths and the gradient brush are sized to the old dimensions, so any resize
        ' throws them away.
        InvalidateCache()
    End Sub
#End Region

    ' === PAINTING ===
#Region "Painting"
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        Try
            ' Set up high-quality rendering
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
            e.Graphics.PixelOffsetMode = PixelOffsetMode.HighQuality

            ' Check if we need to rebuild cache
            If NeedsCacheRebuild() Then
                BuildDrawingCache()
            End If

            ' Draw using cached resources
            If _cachedBackground IsNot Nothing AndAlso _cachedIcon IsNot Nothing Then
                ' Draw shadow if enabled
                If EnableShadows AndAlso _MyButtonState <> ButtonState.Pressed Then
                    ' The shadow is drawn first, so the background covers all of it except a
                    ' 2-pixel strip on the right and bottom. Leaving the shadow out when the
                    ' button is pressed, together with the shifted background, makes the button
                    ' look pushed in.
                    DrawShadow(e.Graphics)
                End If

                ' Draw cached background
                If _cachedBackgroundBrush IsNot Nothing Then
                    ' The drawing order is background, then border, then icon, so the icon always
                    ' ends up on top of the fill and the outline.
                    e.Graphics.FillPath(_cachedBackgroundBrush, _cachedBackground)
                End If

                ' Draw cached border
                If _cachedBorderPen IsNot Nothing Then
                    e.Graphics.DrawPath(_cachedBorderPen, _cachedBackground)
                End If

                ' Draw cached icon
                If _cachedIconBrush IsNot Nothing Then
                    e.Graphics.FillPath(_cachedIconBrush, _cachedIcon)
                End If
            End If
        Catch ex As Exception
        End Try
        ' Call the base paint method
        MyBase.OnPaint(e)
    End Sub

    Private Sub DrawShadow(g As Graphics)
        Try
            ' This is black at alpha 30 out of 255, which gives a faint shadow.
            Using shadowBrush As New SolidBrush(Color.FromArgb(30, 0, 0, 0))
                Using shadowPath As New GraphicsPath()
                    ' The cached outline is copied into a separate path so that the translation
                    ' moves only the copy and leaves the cached background in place.
                    shadowPath.AddPath(_cachedBackground, False)
                    Using matrix As New Matrix()
                        matrix.Translate(SHADOW_OFFSET, SHADOW_OFFSET)
                        shadowPath.Transform(matrix)
                    End Using
                    g.FillPath(shadowBrush, shadowPath)
                End Using
            End Using
        Catch ex As Exception
            ' Skip shadow if there's any issue
        End Try
    End Sub
#End Region

    ' === CACHE BUILDING ===
#Region "Cache Building"
    Private Function NeedsCacheRebuild() As Boolean
        ' A zero-size control leaves both paths as Nothing, so this keeps returning True and a
        ' rebuild is attempted on every paint until the control has a size.
        Return _cachedBackground Is Nothing OrElse _cachedIcon Is Nothing OrElse
               _lastSize <> Me.Size OrElse _lastButtonType <> _MyButtonType OrElse
               _lastButtonState <> _MyButtonState
    End Function

    Private Sub BuildDrawingCache()
        Try
            ' The old objects are disposed before being replaced, so that rebuilding does not leak
            ' GDI+ handles.
            InvalidateCache()

            ' Store current state
            _lastSize = Me.Size
            _lastButtonType = _MyButtonType
            _lastButtonState = _MyButtonState

            ' This guard also keeps the gradient rectangle non-empty, which the
            ' LinearGradientBrush constructor requires.
            If Me.Width <= 0 OrElse Me.Height <= 0 Then Return

            ' Build cached graphics
            _cachedBackground = CreateBackgroundPath()
            _cachedIcon = CreateIconPath()

            ' Create cached brushes and pens
            CreateBrushesAndPens()

        Catch ex As Exception
            ' If cache building fails, invalidate it
            InvalidateCache()
        End Try
    End Sub

    Private Function CreateBackgroundPath() As GraphicsPath
        Dim path As New GraphicsPath()
        ' Using Width-1 and Height-1 keeps the 1-pixel border on the right and bottom inside the
        ' control. For example, a 24x24 control gives the rectangle (0,0,23,23) with Right and
        ' Bottom equal to 23.
        Dim rect As New Rectangle(0, 0, Me.Width - 1, Me.Height - 1)

        ' Adjust rectangle for pressed state (move down and right 1 pixel)
        If _MyButtonState = ButtonState.Pressed Then
            ' For a 24-pixel width this gives X=1 and Width=22, so Right stays at 23. The top and
            ' left edges move in by one pixel while the bottom and right edges stay put.
            rect.Offset(1, 1) ' Move the rectangle down and right 1 pixel
            rect.Size = New Size(rect.Width - 1, rect.Height - 1) ' Slightly reduce size to prevent overflow
        End If

        If UseRoundedCorners Then
            AddRoundedRectangle(path, rect, CORNER_RADIUS)
        Else
            path.AddRectangle(rect)
        End If

        Return path
    End Function

    ''' <summary>
    ''' Builds a clockwise outline from four quarter arcs; GraphicsPath joins consecutive arcs with
    ''' straight lines. For the rectangle (0,0,23,23) with radius 3, the 6x6 arc boxes sit at (0,0),
    ''' (17,0), (17,17) and (0,17).
    ''' </summary>
    Private Sub AddRoundedRectangle(path As GraphicsPath, rect As Rectangle, radius As Integer)
        Dim diameter As Integer = radius * 2
        Dim size As New Size(diameter, diameter)
        Dim arcRect As New Rectangle(rect.Location, size)

        ' Top left corner
        path.AddArc(arcRect, 180, 90)

        ' Top right corner
        arcRect.X = rect.Right - diameter
        path.AddArc(arcRect, 270, 90)

        ' Bottom right corner
        arcRect.Y = rect.Bottom - diameter
        path.AddArc(arcRect, 0, 90)

        ' Bottom left corner
        arcRect.X = rect.Left
        path.AddArc(arcRect, 90, 90)

        ' CloseFigure draws the left edge back to the starting arc and keeps the next shape
        ' separate. This matters for the pause icon, which adds two bar figures to one path.
        path.CloseFigure()
    End Sub
#End Region

    ' === ICON CREATION ===
#Region "Icon Creation"
    Private Function CreateIconPath() As GraphicsPath
        Dim path As New GraphicsPath()
        Dim iconRect = GetIconBounds()

        ' MediaButtonType.None matches no case, so the icon path comes back empty but not Nothing,
        ' and the background and border still get drawn.
        Select Case _MyButtonType
            Case MediaButtonType.PlayButton
                CreatePlayIcon(path, iconRect)
            Case MediaButtonType.PauseButton
                CreatePauseIcon(path, iconRect)
            Case MediaButtonType.StopButton
                CreateStopIcon(path, iconRect)
            Case MediaButtonType.SkipNextButton
                CreateSkipNextIcon(path, iconRect)
        End Select

        Return path
    End Function

    Private Function GetIconBounds() As Rectangle
        Dim padding As Integer = BUTTON_PADDING

        ' Increase padding for pressed state
        If _MyButtonState = ButtonState.Pressed Then
            padding += 1
        End If

        Return New Rectangle(padding, padding, Me.Width - (padding * 2), Me.Height - (padding * 2))
    End Function

    Private Sub CreatePlayIcon(path As GraphicsPath, rect As Rectangle)
        ' For an icon rectangle of (3,3,18,18), offsetX is CInt(2.7)=3, which gives the points
        ' (6,3), (21,12) and (6,21). The triangle points right and touches the right edge of the
        ' icon bounds.
        Dim offsetX As Integer = CInt(rect.Width * PLAY_TRIANGLE_OFFSET_RATIO)
        Dim trianglePoints() As Point = {
            New Point(rect.Left + offsetX, rect.Top),
            New Point(rect.Right, rect.Top + rect.Height \ 2),
            New Point(rect.Left + offsetX, rect.Bottom)
        }
        path.AddPolygon(trianglePoints)
    End Sub

    Private Sub CreatePauseIcon(path As GraphicsPath, rect As Rectangle)
        ' For an 18-pixel icon width, barWidth is CInt(6.3)=6 and barSpacing is CInt(1.8)=2, so
        ' totalWidth is 14.
        Dim barWidth As Integer = CInt(rect.Width * PAUSE_BAR_WIDTH_RATIO)
        Dim barSpacing As Integer = CInt(rect.Width * PAUSE_BAR_SPACING_RATIO)
        Dim totalWidth As Integer = (barWidth * 2) + barSpacing
        ' Integer division centers the pair. With Left=3 this gives startX = 3 + 4\2 = 5, so the
        ' bars span 5 to 11 and 13 to 19.
        Dim startX As Integer = rect.Left + (rect.Width - totalWidth) \ 2

        ' Left bar
        Dim leftBarRect As New Rectangle(startX, rect.Top, barWidth, rect.Height)
        If UseRoundedCorners Then
            AddRoundedRectangle(path, leftBarRect, 2)
        Else
            path.AddRectangle(leftBarRect)
        End If

        ' Right bar
        Dim rightBarRect As New Rectangle(startX + barWidth + barSpacing, rect.Top, barWidth, rect.Height)
        If UseRoundedCorners Then
            AddRoundedRectangle(path, rightBarRect, 2)
        Else
            path.AddRectangle(rightBarRect)
        End If
    End Sub

    ''' <summary>
    ''' The stop icon fills the whole icon bounds and uses the smaller radius 2 for its corners when
    ''' rounding is on.
    ''' </summary>
    Private Sub CreateStopIcon(path As GraphicsPath, rect As Rectangle)
        If UseRoundedCorners Then
            AddRoundedRectangle(path, rect, 2)
        Else
            path.AddRectangle(rect)
        End If
    End Sub

    Private Sub CreateSkipNextIcon(path As GraphicsPath, rect As Rectangle)
        ' For an 18-pixel width, triangleWidth is CInt(6.3)=6 and spacing is CInt(0.9)=1, giving
        ' totalWidth 13 and startX = 3 + 5\2 = 5. The triangles then span 5 to 11 and 12 to 18.
        Dim triangleWidth As Integer = CInt(rect.Width * SKIP_TRIANGLE_WIDTH_RATIO)
        Dim spacing As Integer = CInt(rect.Width * SKIP_TRIANGLE_SPACING_RATIO)
        Dim totalWidth As Integer = (triangleWidth * 2) + spacing
        Dim startX As Integer = rect.Left + (rect.Width - totalWidth) \ 2

        ' First triangle
        Dim trianglePoints1() As Point = {
            New Point(startX, rect.Top),
            New Point(startX + triangleWidth, rect.Top + rect.Height \ 2),
            New Point(startX, rect.Bottom)
        }
        path.AddPolygon(trianglePoints1)

        ' Second triangle
        Dim secondStartX As Integer = startX + triangleWidth + spacing
        Dim trianglePoints2() As Point = {
            New Point(secondStartX, rect.Top),
            New Point(secondStartX + triangleWidth, rect.Top + rect.Height \ 2),
            New Point(secondStartX, rect.Bottom)
        }
        path.AddPolygon(trianglePoints2)
    End Sub
#End Region

    ' === BRUSHES AND PENS CREATION ===
#Region "Brushes and Pens Creation"
    Private Sub CreateBrushesAndPens()
        Dim bgTop As Color, bgBottom As Color, iconColor As Color, borderColor As Color
        ' The four colors are passed ByRef and filled in by the table that matches the current
        ' type and state.
        GetProfessionalColors(bgTop, bgBottom, iconColor, borderColor)

        ' Create background gradient brush
        Dim bgRect As New Rectangle(0, 0, Me.Width, Me.Height)
        ' The gradient rectangle covers the whole control, so the fill does not restart part way
        ' down the button. Every table gives equal top and bottom colors, which makes the fill
        ' look solid.
        _cachedBackgroundBrush = New LinearGradientBrush(bgRect, bgTop, bgBottom, LinearGradientMode.Vertical)

        ' Create icon brush
        _cachedIconBrush = New SolidBrush(iconColor)

        ' Create border pen
        _cachedBorderPen = New Pen(borderColor, BORDER_WIDTH)
    End Sub
#End Region

    ' === PROFESSIONAL COLOR SCHEME METHODS ===
#Region "Professional Color Scheme"
    ''' <summary>
    ''' This dispatches on the button type. MediaButtonType.None takes Case Else, which uses fixed
    ''' colors whatever the state is.
    ''' </summary>
    Private Sub GetProfessionalColors(ByRef bgTop As Color, ByRef bgBottom As Color, ByRef iconColor As Color, ByRef borderColor As Color)
        Select Case _MyButtonType
            Case MediaButtonType.PlayButton
                GetPlayColors(bgTop, bgBottom, iconColor, borderColor)
            Case MediaButtonType.PauseButton
                GetPauseColors(bgTop, bgBottom, iconColor, borderColor)
            Case MediaButtonType.StopButton
                GetStopColors(bgTop, bgBottom, iconColor, borderColor)
            Case MediaButtonType.SkipNextButton
                GetSkipNextColors(bgTop, bgBottom, iconColor, borderColor)
            Case Else
                bgTop = Color.FromArgb(255, 64, 64, 64)
                bgBottom = Color.FromArgb(255, 64, 64, 64)
                iconColor = Color.FromArgb(255, 40, 120, 40)
                borderColor = Color.FromArgb(255, 80, 80, 80)
        End Select
    End Sub

    ''' <summary>
    ''' Compared with Normal, Hover lightens the background to 80 and the border to 100, and Pressed
    ''' darkens the background to 48. Disabled gives the icon alpha 120 and the border alpha 150 so
    ''' that they blend into the background.
    ''' </summary>
    Private Sub GetPlayColors(ByRef bgTop As Color, ByRef bgBottom As Color, ByRef iconColor As Color, ByRef borderColor As Color)
        Select Case _MyButtonState
            Case ButtonState.Normal
                bgTop = Color.FromArgb(255, 64, 64, 64)
                bgBottom = Color.FromArgb(255, 64, 64, 64)
                iconColor = Color.FromArgb(255, 27, 156, 43)
                borderColor = Color.FromArgb(255, 80, 80, 80)
            Case ButtonState.Hover
                bgTop = Color.FromArgb(255, 80, 80, 80)
                bgBottom = Color.FromArgb(255, 80, 80, 80)
                iconColor = Color.FromArgb(255, 60, 160, 60)
                borderColor = Color.FromArgb(255, 100, 100, 100)
            Case ButtonState.Pressed
                bgTop = Color.FromArgb(255, 48, 48, 48)
                bgBottom = Color.FromArgb(255, 48, 48, 48)
                iconColor = Color.FromArgb(255, 80, 200, 80)
                borderColor = Color.FromArgb(255, 64, 64, 64)
            Case ButtonState.Disabled
                bgTop = Color.FromArgb(255, 64, 64, 64)
                bgBottom = Color.FromArgb(255, 64, 64, 64)
                iconColor = Color.FromArgb(120, 100, 100, 100)
                borderColor = Color.FromArgb(150, 80, 80, 80)
            Case Else
                GetPlayColors(bgTop, bgBottom, iconColor, borderColor)
        End Select
    End Sub

    ''' <summary>
    ''' Uses the same background and border values per state as GetPlayColors; only the icon colors
    ''' differ.
    ''' </summary>
    Private Sub GetPauseColors(ByRef bgTop As Color, ByRef bgBottom As Color, ByRef iconColor As Color, ByRef borderColor As Color)
        Select Case _MyButtonState
            Case ButtonState.Normal
                bgTop = Color.FromArgb(255, 64, 64, 64)
                bgBottom = Color.FromArgb(255, 64, 64, 64)
                iconColor = Color.FromArgb(255, 220, 180, 40)
                borderColor = Color.FromArgb(255, 80, 80, 80)
            Case ButtonState.Hover
                bgTop = Color.FromArgb(255, 80, 80, 80)
                bgBottom = Color.FromArgb(255, 80, 80, 80)
                iconColor = Color.FromArgb(255, 240, 200, 60)
                borderColor = Color.FromArgb(255, 100, 100, 100)
            Case ButtonState.Pressed
                bgTop = Color.FromArgb(255, 48, 48, 48)
                bgBottom = Color.FromArgb(255, 48, 48, 48)
                iconColor = Color.FromArgb(255, 231, 236, 23)
                borderColor = Color.FromArgb(255, 64, 64, 64)
            Case ButtonState.Disabled
                bgTop = Color.FromArgb(255, 64, 64, 64)
                bgBottom = Color.FromArgb(255, 64, 64, 64)
                iconColor = Color.FromArgb(120, 100, 100, 100)
                borderColor = Color.FromArgb(150, 80, 80, 80)
            Case Else
                GetPauseColors(bgTop, bgBottom, iconColor, borderColor)
        End Select
    End Sub

    ''' <summary>
    ''' Background and border values match the other tables; only the icon colors are specific to
    ''' stop.
    ''' </summary>
    Private Sub GetStopColors(ByRef bgTop As Color, ByRef bgBottom As Color, ByRef iconColor As Color, ByRef borderColor As Color)
        Select Case _MyButtonState
            Case ButtonState.Normal
                bgTop = Color.FromArgb(255, 64, 64, 64)
                bgBottom = Color.FromArgb(255, 64, 64, 64)
                iconColor = Color.FromArgb(255, 255, 40, 46)
                borderColor = Color.FromArgb(255, 80, 80, 80)
            Case ButtonState.Hover
                bgTop = Color.FromArgb(255, 80, 80, 80)
                bgBottom = Color.FromArgb(255, 80, 80, 80)
                iconColor = Color.FromArgb(255, 220, 60, 60)
                borderColor = Color.FromArgb(255, 100, 100, 100)
            Case ButtonState.Pressed
                bgTop = Color.FromArgb(255, 48, 48, 48)
                bgBottom = Color.FromArgb(255, 48, 48, 48)
                iconColor = Color.FromArgb(255, 240, 80, 80)
                borderColor = Color.FromArgb(255, 64, 64, 64)
            Case ButtonState.Disabled
                bgTop = Color.FromArgb(255, 64, 64, 64)
                bgBottom = Color.FromArgb(255, 64, 64, 64)
                iconColor = Color.FromArgb(120, 100, 100, 100)
                borderColor = Color.FromArgb(150, 80, 80, 80)
            Case Else
                GetStopColors(bgTop, bgBottom, iconColor, borderColor)
        End Select
    End Sub

    ''' <summary>
    ''' Background and border values match the other tables; only the icon colors are specific to
    ''' skip next.
    ''' </summary>
    Private Sub GetSkipNextColors(ByRef bgTop As Color, ByRef bgBottom As Color, ByRef iconColor As Color, ByRef borderColor As Color)
        Select Case _MyButtonState
            Case ButtonState.Normal
                bgTop = Color.FromArgb(255, 64, 64, 64)
                bgBottom = Color.FromArgb(255, 64, 64, 64)
                iconColor = Color.FromArgb(255, 40, 140, 180)
                borderColor = Color.FromArgb(255, 80, 80, 80)
            Case ButtonState.Hover
                bgTop = Color.FromArgb(255, 80, 80, 80)
                bgBottom = Color.FromArgb(255, 80, 80, 80)
                iconColor = Color.FromArgb(255, 60, 180, 220)
                borderColor = Color.FromArgb(255, 100, 100, 100)
            Case ButtonState.Pressed
                bgTop = Color.FromArgb(255, 48, 48, 48)
                bgBottom = Color.FromArgb(255, 48, 48, 48)
                iconColor = Color.FromArgb(255, 80, 200, 240)
                borderColor = Color.FromArgb(255, 64, 64, 64)
            Case ButtonState.Disabled
                bgTop = Color.FromArgb(255, 64, 64, 64)
                bgBottom = Color.FromArgb(255, 64, 64, 64)
                iconColor = Color.FromArgb(120, 100, 100, 100)
                borderColor = Color.FromArgb(150, 80, 80, 80)
            Case Else
                GetSkipNextColors(bgTop, bgBottom, iconColor, borderColor)
        End Select
    End Sub
#End Region

    ' === MOUSE EVENT HANDLING ===
#Region "Mouse Event Handling"
    Protected Overrides Sub OnMouseEnter(e As EventArgs)
        MyBase.OnMouseEnter(e)
        ' Entering the control shows Hover only when hover effects are on and the control is
        ' enabled.
        If EnableHoverEffects AndAlso Me.Enabled Then
            Me.CurrentButtonState = ButtonState.Hover
        End If
    End Sub

    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        MyBase.OnMouseLeave(e)
        ' Leaving the control resets the state to Normal under the same two conditions, even when
        ' the button was in the Pressed state.
        If EnableHoverEffects AndAlso Me.Enabled Then
            Me.CurrentButtonState = ButtonState.Normal
        End If
    End Sub

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' Pressed is set for any mouse button, and EnableHoverEffects is not checked here.
        If Me.Enabled Then
            Me.CurrentButtonState = ButtonState.Pressed
        End If
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        If Me.Enabled Then
            ' Check if mouse is still over the control when released
            Dim rc As Rectangle = Me.ClientRectangle
            ' e.Location is already in client coordinates, so no conversion is needed before the
            ' containment test.
            If rc.Contains(e.Location) Then
                Me.CurrentButtonState = ButtonState.Hover ' Return to hover state when mouse is still over button
            Else
                Me.CurrentButtonState = ButtonState.Normal ' Return to normal state if mouse moved away
            End If
            ' The event is raised after the state has been restored, and it fires even when the
            ' pointer is released outside the control.
            RaiseEvent MouseUp_Custom(_MyButtonType)
        End If
    End Sub

    Protected Overrides Sub OnEnabledChanged(e As EventArgs)
        MyBase.OnEnabledChanged(e)
        ' The state setter skips equal values, so a repaint happens only when the state actually
        ' changes. While the control is disabled, the mouse overrides leave Disabled alone because
        ' each of them checks Me.Enabled.
        Me.CurrentButtonState = If(Me.Enabled, ButtonState.Normal, ButtonState.Disabled)
    End Sub

    ''' <summary>
    ''' The event carries the button type, so a single handler can serve several buttons and tell
    ''' them apart.
    ''' </summary>
    Public Event MouseUp_Custom(ByVal ButtonType As MediaButtonType)
#End Region

    ' === CLEANUP ===
#Region "Cleanup"
    Public Sub CleanupResources()
        ' This disposes the cached GDI+ objects. If the control is painted again afterwards,
        ' OnPaint finds the paths Nothing and rebuilds everything.
        InvalidateCache()
    End Sub

#End Region

End Class
