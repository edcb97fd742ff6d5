' A vertical volume slider: dragging with the left mouse button moves a bar whose position is
' mapped to a system level (0 to 65000, top is loudest) and a media level (0 to 1), which are then
' raised through VolumeChange. BarPos is shared state: mouse drags write it directly, the
' SystemVolumeLevel setter recomputes it from a level, and Paint draws the bar there. Each drag
' calls Refresh before SetVolume, which may move the bar again through the property setter.
Imports System.Drawing.Drawing2D

Partial Public Class ucVolumeSlider
    Inherits System.Windows.Forms.UserControl

    Private _SysVolume As Integer = 65000, _MediaVolume As Double = 0.985

    Public Property SystemVolumeLevel() As Integer
        Get
            Return _SysVolume
        End Get
        Set(ByVal v As Integer)
            ' Values outside 0 to 65000 are silently ignored. Both comparisons are always
            ' evaluated because And does not short-circuit.
            If v <= 65000 And v >= 0 Then
                If v <> _SysVolume Then
                    _SysVolume = v
                    ' Maps the level back to a pixel offset from the top. For example, with Height
                    ' 200 and v 32500, this gives 200 - 200 / 2 = 100. For v = 0, the floating
                    ' division gives Infinity, so BarPos becomes Height.
                    BarPos = Me.Height - (Me.Height / (65000 / v))
                    Me.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property MediaVolumeLevel() As Double
        Get
            Return _MediaVolume
        End Get
        Set(ByVal v As Double)
            ' Out-of-range values are ignored, and unlike the system level, this setter neither
            ' moves the bar nor repaints.
            If v <= 1 And v >= 0 Then
                If v <> _MediaVolume Then
                    _MediaVolume = v
                End If
            End If
        End Set
    End Property

    Private BarPos As Integer = 1, BarHeight As Integer = 10

    Private Sub ucVolumeSlider_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            BarPos = e.Y
            If BarPos <= 0 Then BarPos = 1
            ' Keeps the bar inside the control. With Height 200 and BarHeight 10, BarPos is
            ' limited to 1 through 187.
            If BarPos > Me.Height - (BarHeight + 3) Then BarPos = Me.Height - (BarHeight + 3)
            Me.Refresh()
            SetVolume()
        End If
    End Sub

    Private iLastsystemVolSent As Integer = -1, dLastMediaVolSent As Double = -1
    Private Sub SetVolume()
        If Me.Height > 0 Then
            If BarPos >= 1 Then

                'Convert Mediavolume position to percentage of height
                Dim dpc As Double = BarPos / Me.Height

                ' The top of the control means full volume. With BarPos 50 and Height 200, dpc is
                ' 0.25, so iSysVol is 48750.
                Dim iSysVol As Integer = 65000 - 65000 * dpc

                If iSysVol <> Me.SystemVolumeLevel Then

                    Try
                        'Reduce Data sent on connection.
                        If Math.Abs(Me.SystemVolumeLevel - iSysVol) > 100 Then

                            ' Going through the property rewrites BarPos from the rounded level,
                            ' so the bar can shift slightly from the mouse position.
                            Me.SystemVolumeLevel = iSysVol
                            Me.MediaVolumeLevel = 1 - dpc

                            ' Media levels under 0.15 snap both levels to zero, which also sends
                            ' the bar to the bottom edge.
                            If Me.MediaVolumeLevel < 0.15 Then
                                SystemVolumeLevel = 0
                                MediaVolumeLevel = 0
                            End If

                            ' The event is raised only when both values differ from the last ones
                            ' sent.
                            If Not (iLastsystemVolSent = Me.SystemVolumeLevel) And Not (dLastMediaVolSent = Me.MediaVolumeLevel) Then
                                RaiseEvent VolumeChange(Me.SystemVolumeLevel, Me.MediaVolumeLevel)
                                iLastsystemVolSent = SystemVolumeLevel
                                dLastMediaVolSent = MediaVolumeLevel
                            End If

                        End If
                    Catch ex As Exception


                    End Try


                End If
                iSysVol = 0
                dpc = 0
            End If
        End If
    End Sub


    Private Sub ucVolumeSlider_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

        Dim error_occured As Boolean = False

        Dim sf As New StringFormat
        ' Draws the label running down the control, centred on its vertical midpoint and starting
        ' at the left edge.
        sf.FormatFlags = StringFormatFlags.DirectionVertical
        sf.Alignment = StringAlignment.Center
        Dim fn As Font = Nothing

        Try
            fn = New Font("Arial", 10.0!, FontStyle.Bold, GraphicsUnit.Pixel)
        Catch ex As Exception
            error_occured = True
        End Try

        If error_occured = False Then
            Try
                e.Graphics.DrawString("VOLUME", fn, Brushes.White, 0, Me.Height / 2, sf)
            Catch ex As Exception : error_occured = True : End Try
        End If


        sf.Dispose() : sf = Nothing
        fn.Dispose() : fn = Nothing

        If error_occured = False Then
            'Build rectangle around middle channel.
            Dim rt_width As Integer = 5
            ' The channel is 5% of the width, centred. For example, a width of 40 gives a channel
            ' 2 pixels wide starting at x 19.
            Dim rt_w As Integer = (Me.Width * (rt_width / 100))
            Dim rt_s As Single = (Me.Width / 2) - (rt_w / 2)
            Dim rt_e As Single = (Me.Width / 2) + (rt_w / 2)
            Dim rt As New Rectangle(rt_s, 0, rt_w, Me.Height)

            ' The gradient runs vertically, from red at the top to white at the bottom of the
            ' channel.
            Dim mybrush As New Drawing2D.LinearGradientBrush(New Point(rt.Width / 2, 0), New Point(rt.Width / 2, rt.Height), Color.Red, Color.White)
            e.Graphics.FillRectangle(mybrush, rt)
            mybrush.Dispose() : mybrush = Nothing
            rt = Nothing : rt_s = Nothing : rt_w = Nothing : rt_width = Nothing

            'Draw Horizontal lines for volume levels:
            For idx As Integer = 1 To 9
                ' Draws nine tick marks at each tenth of the height, each 10% of the width wide
                ' and centred.
                Dim hpos As Integer = Me.Height * (idx / 10)

                Dim wid_pp As Integer = 10
                Dim wp As Integer = Me.Width * (wid_pp / 100)
                Dim sttx As Single = (Me.Width / 2) - (wp / 2)
                Dim endx As Single = (Me.Width / 2) + (wp / 2)
                Try
                    e.Graphics.DrawLine(Pens.Silver, sttx, hpos, endx, hpos)
                Catch ex As Exception
                End Try
                endx = Nothing
                sttx = Nothing
                wp = Nothing
                wid_pp = Nothing
                hpos = Nothing
            Next

            'DRAW Volume slider over the top
            Dim voltopmoved As Integer = BarPos
            ' A bar that would overflow the bottom is drawn above BarPos instead. With Height 200
            ' and BarPos 200, it is drawn at 188.
            If BarPos + BarHeight > Me.Height Then voltopmoved = BarPos - BarHeight - 2
            Dim barrt As New Rectangle(0, voltopmoved, Me.Width - 3, BarHeight)

            'Draw box under mouse as per client preference
            Dim gradientstart As Color = Color.FromArgb(255, 48, 48, 48)
            Dim gradientend As Color = Color.FromArgb(255, 255, 255, 100)
            Dim pntstart As New Point((barrt.Location.X + barrt.Width / 2), 0)
            Dim pntend As New Point((barrt.Location.X + barrt.Width / 2), 5)
            ' The gradient is anchored to y 0 through 5 of the control rather than to the bar's
            ' own top edge.
            Dim gradb As New LinearGradientBrush(pntstart, pntend, gradientstart, gradientend)

            Try
                e.Graphics.FillRectangle(gradb, barrt)
            Catch ex As Exception

            End Try

            gradb.Dispose() : gradb = Nothing
            gradientend = Nothing : gradientstart = Nothing
            pntstart = Nothing : pntend = Nothing

            Try
                ' Outlines the same rectangle that was just filled.
                e.Graphics.DrawRectangle(Pens.DarkGray, barrt)
            Catch ex As Exception
            End Try
            barrt = Nothing
        End If

    End Sub

End Class
