' Draws a vertical volume slider and sends the handle's position to the system master volume. On
' construction the control reads the current volume, first through CoreAudioVolumeControl and then
' through VolumeControl, to place the handle. Mouse down and mouse drag turn the pointer's Y into
' a level, write it out, raise VolumeChange and repaint no more often than a set interval.
' Gradient, border, center line, ticks and label are drawn once into a cached bitmap that is
' rebuilt on resize. OnPaint copies that bitmap and then draws the handle at _barPosition.
Imports System.Drawing.Drawing2D

Public Class ucVolumeSlider
    Inherits UserControl

    Public Event VolumeChange(systemVolume As Integer, mediaLevel As Double)

    ''' <summary>
    ''' _systemVolume runs from 0 to 65000 and _mediaVolume from 0 to 1. Dragging keeps the two in
    ''' step, but each property setter changes only its own field.
    ''' </summary>
    Private _systemVolume As Integer = 65000
    Private _mediaVolume As Double = 0.985
    ''' <summary>
    ''' Top pixel row of the handle. A small value means loud and a large value means quiet.
    ''' </summary>
    Private _barPosition As Integer = 1
    Private _isMouseDown As Boolean = False
    Private _isHovering As Boolean = False
    Private Const MAX_VOLUME As Integer = 65000
    Private Const MIN_VOLUME As Integer = 0
    ''' <summary>
    ''' When the handle sits in the bottom 15% of the height, dragging snaps the volume to zero.
    ''' </summary>
    Private Const MUTE_THRESHOLD As Double = 0.15
    Private Const VOLUME_CHANGE_THRESHOLD As Integer = 100
    Private Const BAR_HEIGHT As Integer = 8
    Private Const BAR_MARGIN As Integer = 3
    ''' <summary>
    ''' Limits repaints during a drag to roughly 30 per second.
    ''' </summary>
    Private Const PAINT_THROTTLE_MS As Integer = 33
    Private _volumeFont As Font
    Private _centerLineBrush As LinearGradientBrush
    Private _tickPen As Pen
    Private _outlinePen As Pen
    Private _staticBackgroundCache As Bitmap
    Private _backgroundNeedsUpdate As Boolean = True
    Private _lastPaintTime As Long = 0

    Public Sub New()
        InitializeComponent()
        InitializeResources()
        SetStyle(ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer, True)
        ' If the size is still zero the call returns early and leaves _backgroundNeedsUpdate set,
        ' so the first paint builds the bitmap instead.
        RegenerateStaticBackground()

        Try
            Dim currentVolume = PC_VolumeControl.CoreAudioVolumeControl.GetMasterVolume()
            _mediaVolume = currentVolume
            ' The master volume is used as a 0-1 fraction and scaled to this control's range, so
            ' 0.5 becomes 32500.
            _systemVolume = CInt(currentVolume * 65000)
            UpdateBarPosition()
        Catch ex As Exception
            Try
                ' Fallback path that reads an integer volume. If this also fails, the field
                ' defaults stay and the handle remains at row 1.
                _systemVolume = PC_VolumeControl.VolumeControl.GetVolume()
                _mediaVolume = _systemVolume / 65000.0
                UpdateBarPosition()
            Catch
            End Try
        End Try
    End Sub

    Private Sub InitializeResources()
        Try
            _volumeFont = New Font("Segoe UI", 8, FontStyle.Bold, GraphicsUnit.Point)
            _tickPen = New Pen(Color.Silver, 1)
            _outlinePen = New Pen(Color.DarkGray, 1)
            ' The gradient needs a positive height. Until there is one, _centerLineBrush stays
            ' Nothing and the background is drawn without the center line.
            UpdateCachedBrushes()
        Catch ex As Exception
            _volumeFont = SystemFonts.DefaultFont
            ' Fallback pens are the shared system instances, not newly created ones.
            _tickPen = Pens.Silver
            _outlinePen = Pens.DarkGray
        End Try
    End Sub

    Private Sub UpdateCachedBrushes()
        _centerLineBrush?.Dispose()
        If Me.Height > 0 Then
            _centerLineBrush = New LinearGradientBrush(New Point(0, 0), New Point(0, Me.Height), Color.FromArgb(255, 0, 0), Color.FromArgb(100, 255, 255, 255))
        End If
    End Sub

    Public Property SystemVolumeLevel As Integer
        Get
            Return _systemVolume
        End Get
        Set(value As Integer)
            ' Out-of-range values are clamped, so 70000 becomes 65000. The handle moves and
            ' repaints only when the stored value actually changes.
            value = Math.Max(MIN_VOLUME, Math.Min(MAX_VOLUME, value))
            If value <> _systemVolume Then
                _systemVolume = value
                UpdateBarPosition()
                Me.Invalidate()
            End If
        End Set
    End Property

    Public Property MediaVolumeLevel As Double
        Get
            Return _mediaVolume
        End Get
        Set(value As Double)
            value = Math.Max(0, Math.Min(1, value))
            ' Changes of 0.001 or less are ignored. This setter neither moves the handle nor
            ' repaints.
            If Math.Abs(value - _mediaVolume) > 0.001 Then
                _mediaVolume = value
            End If
        End Set
    End Property

    Private Sub UpdateBarPosition()
        If Me.Height <= 0 Then Return
        Dim volumeRatio = _systemVolume / 65000.0
        ' With Height 100 and volume 32500 the ratio is 0.5, giving row 50.
        _barPosition = CInt(Me.Height * (1.0 - volumeRatio))
        ' Keeps the handle fully visible. For Height 100, volume 65000 maps to 0 and is raised to
        ' 1, and volume 0 maps to 100 and is lowered to 100-8-3=89.
        _barPosition = Math.Max(1, Math.Min(_barPosition, Me.Height - BAR_HEIGHT - BAR_MARGIN))
    End Sub

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        If e.Button = MouseButtons.Left Then
            _isMouseDown = True
            UpdateVolumeFromMousePosition(e.Y)
            ' Capturing the mouse keeps move and up events coming while the pointer is dragged
            ' outside the control.
            Me.Capture = True
        End If
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        If _isMouseDown Then
            UpdateVolumeFromMousePosition(e.Y)
        End If
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        If e.Button = MouseButtons.Left Then
            _isMouseDown = False
            Me.Capture = False
            Me.Invalidate()
        End If
    End Sub

    Protected Overrides Sub OnMouseEnter(e As EventArgs)
        MyBase.OnMouseEnter(e)
        _isHovering = True
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        MyBase.OnMouseLeave(e)
        _isHovering = False
        Me.Invalidate()
    End Sub

    Private Sub UpdateVolumeFromMousePosition(mouseY As Integer)
        If Me.Height <= 0 Then Return
        Dim now = Environment.TickCount
        ' Uses the same clamp as UpdateBarPosition. For Height 100, Y=1 gives ratio 0.01 and
        ' 64350. Y=89 gives a level of 0.11, which is below MUTE_THRESHOLD and is forced to 0.
        _barPosition = Math.Max(1, Math.Min(mouseY, Me.Height - BAR_HEIGHT - BAR_MARGIN))
        Dim ratio = CDbl(_barPosition) / CDbl(Me.Height)
        Dim newSystemVolume As Integer = CInt(MAX_VOLUME * (1.0 - ratio))
        Dim newMediaLevel As Double = 1.0 - ratio

        If newMediaLevel < MUTE_THRESHOLD Then
            newSystemVolume = 0
            newMediaLevel = 0
        End If

        ' Compared against the old fields before they are overwritten. A change too small to count
        ' still updates the volume but raises no event.
        Dim volumeChanged = Math.Abs(newSystemVolume - _systemVolume) > VOLUME_CHANGE_THRESHOLD OrElse Math.Abs(newMediaLevel - _mediaVolume) > 0.01

        _systemVolume = newSystemVolume
        _mediaVolume = newMediaLevel

        ' The level is written on every drag step, whether or not volumeChanged is set.
        Try
            PC_VolumeControl.CoreAudioVolumeControl.SetMasterVolume(CSng(newMediaLevel))
        Catch ex As Exception
            Try
                PC_VolumeControl.VolumeControl.SetVolume(newSystemVolume)
            Catch
            End Try
        End Try

        If volumeChanged Then
            RaiseEvent VolumeChange(_systemVolume, _mediaVolume)
        End If

        ' The second test repaints after Environment.TickCount wraps around to a smaller value.
        If (now - _lastPaintTime) > PAINT_THROTTLE_MS OrElse now < _lastPaintTime Then
            _lastPaintTime = now
            Me.Invalidate()
        End If
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g = e.Graphics
        g.SmoothingMode = SmoothingMode.AntiAlias
        g.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
        Try
            DrawCachedBackground(g)
            DrawSliderHandle(g)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub DrawCachedBackground(g As Graphics)
        If _backgroundNeedsUpdate Then RegenerateStaticBackground()
        ' The bitmap matches the client size, so it is drawn unscaled at the origin.
        If _staticBackgroundCache IsNot Nothing Then g.DrawImageUnscaled(_staticBackgroundCache, 0, 0)
    End Sub

    Private Sub RegenerateStaticBackground()
        If Me.Width <= 0 OrElse Me.Height <= 0 Then Return
        _staticBackgroundCache?.Dispose()
        _staticBackgroundCache = New Bitmap(Me.Width, Me.Height)

        Using g = Graphics.FromImage(_staticBackgroundCache)
            g.SmoothingMode = SmoothingMode.AntiAlias
            g.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit

            Using bgBrush As New LinearGradientBrush(New Point(0, 0), New Point(Me.Width, 0), Color.FromArgb(45, 45, 48), Color.FromArgb(62, 62, 66))
                g.FillRectangle(bgBrush, Me.ClientRectangle)
            End Using

            Using borderPen As New Pen(Color.FromArgb(VOLUME_CHANGE_THRESHOLD, VOLUME_CHANGE_THRESHOLD, VOLUME_CHANGE_THRESHOLD))
                g.DrawRectangle(borderPen, 0, 0, Me.Width - 1, Me.Height - 1)
            End Using

            If _centerLineBrush IsNot Nothing Then
                Dim centerX = Me.Width \ 2
                ' The center strip is a tenth of the width but never less than 2 pixels, so a
                ' width of 30 gives 3.
                Dim lineWidth = Math.Max(2, Me.Width \ 10)
                Dim rect = New Rectangle(centerX - lineWidth \ 2, 0, lineWidth, Me.Height)
                g.FillRectangle(_centerLineBrush, rect)
            End If

            Dim centerXTick = Me.Width \ 2
            Dim tickLength = Me.Width \ 4
            Using tickPen As New Pen(Color.Silver)
                For i = 1 To 9
                    ' Nine ticks at 10% to 90% of the height. For Height 200 they fall at y = 20,
                    ' 40, … 180.
                    Dim y = CInt(Me.Height * (i / 10.0))
                    g.DrawLine(tickPen, centerXTick - tickLength \ 2, y, centerXTick + tickLength \ 2, y)
                Next
            End Using

            If _volumeFont IsNot Nothing Then
                Using sf As New StringFormat()
                    ' The label is drawn vertically, centered in a 12-pixel strip along the left
                    ' edge.
                    sf.FormatFlags = StringFormatFlags.DirectionVertical
                    sf.Alignment = StringAlignment.Center
                    sf.LineAlignment = StringAlignment.Center
                    Using textBrush As New SolidBrush(Color.FromArgb(200, 200, 200))
                        Dim rect = New RectangleF(2, 0, 12, Me.Height)
                        g.DrawString("VOL", _volumeFont, textBrush, rect, sf)
                    End Using
                End Using
            End If
        End Using

        ' The flag is cleared only after a bitmap has been built, so the zero-size early return
        ' leaves a rebuild pending.
        _backgroundNeedsUpdate = False
    End Sub

    Private Sub DrawSliderHandle(g As Graphics)
        ' The handle spans the full width and is BAR_HEIGHT pixels tall, starting at _barPosition.
        Dim handleRect = New Rectangle(0, _barPosition, Me.Width - 1, BAR_HEIGHT)

        If _isHovering Then
            Using hoverBrush As New SolidBrush(Color.FromArgb(50, VOLUME_CHANGE_THRESHOLD, 150, 255))
                ' The translucent hover halo extends one pixel past the handle on every side.
                Dim hoverRect = New Rectangle(handleRect.X - 1, handleRect.Y - 1, handleRect.Width + 2, handleRect.Height + 2)
                g.FillRectangle(hoverBrush, hoverRect)
            End Using
        End If

        g.FillRectangle(Brushes.Gray, handleRect)
        g.DrawRectangle(_outlinePen, handleRect)

        Using highlightPen As New Pen(Color.FromArgb(150, 255, 255, 255))
            g.DrawLine(highlightPen, handleRect.X + 1, handleRect.Y + 1, handleRect.Right - 2, handleRect.Y + 1)
        End Using
    End Sub

    Protected Overrides Sub OnResize(e As EventArgs)
        MyBase.OnResize(e)
        ' The brush is rebuilt before the background because RegenerateStaticBackground paints
        ' with _centerLineBrush. UpdateBarPosition rescales the handle to the new height.
        UpdateCachedBrushes()
        UpdateBarPosition()
        _backgroundNeedsUpdate = True
        RegenerateStaticBackground()
    End Sub
End Class
