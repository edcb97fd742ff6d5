' Vertical volume slider: dragging with the left mouse button moves a thumb whose position becomes
' a system volume (0 to 65000) and a media volume (0 to 1), reported through VolumeChange.
' MouseMove clamps the thumb and calls SetVolume, which derives both levels; the SystemVolumeLevel
' setter then recomputes BarPos from the level, so the thumb can snap, e.g. to the bottom when
' muted. Paint draws everything from BarPos and the current size.
Imports System.Drawing.Drawing2D

Public Class ucVolumeSlider
    Private _SysVolume As Integer = 65000 'Win API volume
    Private _MediaVolume As Double = 0.985 'Media volume 0 to 1
    ''' <summary>
    ''' Y of the thumb's top edge in pixels; 1 is the top, loudest position.
    ''' </summary>
    Private BarPos As Integer = 1
    Private BarHeight As Integer = 10
    ''' <summary>
    ''' -1 lies outside both valid ranges, so the first comparison with a real value never matches.
    ''' </summary>
    Private iLastsystemVolSent As Integer = -1
    Private dLastMediaVolSent As Double = -1.0

    Public Property SystemVolumeLevel() As Integer
        Get
            Return _SysVolume
        End Get
        Set(ByVal value As Integer)
            If value <= 65000 And value >= 0 Then
                If value <> _SysVolume Then
                    _SysVolume = value
                    ' Equals Height - Height*value/65000, the inverse of SetVolume's mapping; for
                    ' value 0, 65000/0 is infinite in floating division, so BarPos becomes Height.
                    BarPos = Me.Height - (Me.Height / (65000 / value))
                    Me.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property MediaVolumeLevel() As Double
        Get
            Return _MediaVolume
        End Get
        Set(ByVal value As Double)
            ' Values outside 0 to 1 are ignored; unlike the system level, this setter never moves
            ' the thumb.
            If value <= 1.0 And value >= 0.0 Then
                If value <> _MediaVolume Then
                    _MediaVolume = value

                End If
            End If
        End Set
    End Property

    Private Sub ucVolumeSlider_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        If (e.Button = Windows.Forms.MouseButtons.Left) Then
            BarPos = e.Y
            If BarPos <= 0 Then
                BarPos = 1
            End If
            ' Keeps the thumb plus a 3 pixel margin inside the control, so dragging alone never
            ' reaches BarPos = Height; e.g. Height 200 limits BarPos to 187.
            If BarPos > Me.Height - (BarHeight + 3) Then
                BarPos = Me.Height - (BarHeight + 3)
            End If
            Me.Refresh()
            SetVolume()
        End If
    End Sub

    Private Sub SetVolume()

        ' The top clamp of 1 is computed and sent like any other position.
        If BarPos >= 1 Then
            ' Fraction from the top: Height 200 and BarPos 50 give 0.25, so iSysVol is 48750 and
            ' media volume 0.75.
            Dim dpercenty As Double = Me.BarPos / Me.Height
            Dim iSysVol As Integer = 65000 - (65000 * dpercenty)
            If iSysVol <> Me.SystemVolumeLevel Then
                ' Changes of 100 units or less are dropped, so on a control taller than 650 pixels
                ' a one pixel move may not register.
                If Math.Abs(Me.SystemVolumeLevel - iSysVol) > 100 Then
                    Me.SystemVolumeLevel = iSysVol
                    Me.MediaVolumeLevel = 1.0 - dpercenty
                    ' Below 15% both levels go to zero; e.g. BarPos 175 of 200 gives 0.125, and
                    ' setting SystemVolumeLevel to 0 moves BarPos to Height.
                    If MediaVolumeLevel < 0.15 Then
                        SystemVolumeLevel = 0
                        MediaVolumeLevel = 0
                    End If

                    ' The event fires only when both values differ from the pair last sent.
                    If Not (iLastsystemVolSent = Me.SystemVolumeLevel) And Not (dLastMediaVolSent = Me.MediaVolumeLevel) Then
                        RaiseEvent VolumeChange(Me.SystemVolumeLevel, Me.MediaVolumeLevel)
                        iLastsystemVolSent = Me.SystemVolumeLevel
                        dLastMediaVolSent = Me.MediaVolumeLevel
                    End If


                End If
            End If
            iSysVol = 0
            dpercenty = 0.0
        End If
    End Sub

    Private Sub ucVolumeSlider_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

        Dim SF As New StringFormat()
        SF.FormatFlags = StringFormatFlags.DirectionVertical 'Vertical text
        SF.Alignment = StringAlignment.Center
        Dim FT As New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.Pixel)
        e.Graphics.DrawString("VOLUME", FT, Brushes.White, 0, Me.Height / 2, SF)
        SF.Dispose()
        SF = Nothing
        FT.Dispose()
        FT = Nothing

        'Draw lines ...
        'Middle bar
        Dim perc As Integer = 5
        ' Track is 5% of the width, rounded to an Integer; width 40 gives 2 pixels.
        Dim iBarWidth As Integer = Me.Width * (perc / 100)
        Dim BarX1 As Single = (Me.Width / 2) - (iBarWidth / 2)
        Dim BarX2 As Single = (Me.Width / 2) + (iBarWidth / 2)
        Dim R As Rectangle
        R = New Rectangle(BarX1, 0, iBarWidth, Me.Height)

        With R
            Dim LGB As LinearGradientBrush = New LinearGradientBrush( _
                New Point(.Width / 2, 0), _
                New Point(.Width / 2, .Height), _
                Color.Red, Color.White)
            e.Graphics.FillRectangle(LGB, R)

            LGB.Dispose()
            LGB = Nothing
        End With
        R = Nothing
        BarX2 = Nothing
        BarX1 = Nothing
        perc = Nothing
        iBarWidth = Nothing

        'Horizontal bars
        Dim ihrizpsn As Integer = 0
        Dim ihBarPerc As Integer = 0
        Dim ihBarWidth As Integer = 0
        Dim ihBarX1 As Single = Nothing
        Dim ihBarX2 As Single = Nothing
        For ihrizpsn = 1 To 9
            ' Nine tick marks, one at each tenth of the height.
            Dim ihrizY As Integer = Me.Height * (ihrizpsn / 10)
            ihBarPerc = 10
            ihBarWidth = Me.Width * (ihBarPerc / 100)
            ihBarX1 = (Me.Width / 2) - (ihBarWidth / 2)
            ihBarX2 = (Me.Width / 2) + (ihBarWidth / 2)

            e.Graphics.DrawLine(Pens.Silver, ihBarX1, ihrizY, ihBarX2, ihrizY)
            ihBarX2 = Nothing
            ihBarX1 = Nothing
            ihBarWidth = Nothing
            ihBarPerc = Nothing
            ihrizY = Nothing
        Next

        Dim iBarStartY As Integer = BarPos
        ' Drag clamping keeps BarPos+BarHeight within Height, so this applies only after the
        ' setter puts BarPos at Height; the thumb is then drawn 12 pixels up to stay visible.
        If (BarPos + BarHeight) > Me.Height Then iBarStartY = BarPos - BarHeight - 2
        Dim Rect2 As New Rectangle(0, iBarStartY, Me.Width - 3, BarHeight)
        Dim cTop As Color = Color.FromArgb(255, 48, 48, 48)
        Dim cBottom As Color = Color.FromArgb(255, 255, 255, 100)

        With Rect2.Location
            ' The gradient spans Y 0 to 5 only, so the brush repeats it down the thumb instead of
            ' fitting it to the thumb's position.
            Dim LGB As LinearGradientBrush = New LinearGradientBrush( _
               New Point(.X + Rect2.Width / 2, 0), _
               New Point(.X + Rect2.Width / 2, 5), _
                cTop, cBottom)
            e.Graphics.FillRectangle(LGB, Rect2)

            LGB.Dispose()
            LGB = Nothing
        End With
        e.Graphics.DrawRectangle(Pens.DarkGray, Rect2)
        cTop = Nothing
        cBottom = Nothing
        Rect2 = Nothing

    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Event VolumeChange(ByVal SystemVolume As Integer, ByVal MediaLevel As Double)
End Class
