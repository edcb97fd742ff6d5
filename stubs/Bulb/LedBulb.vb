' Stand-in for the outside status-light control Bulb.LedBulb (no package serves it), written from
' the program's callers: a round light in Color that is drawn lit while On is True and dark while
' it is False. Click is the Control's own event.
Public Class LedBulb
    Inherits Control

    Private _Color As Color = Color.LightGreen
    Private _On As Boolean = True

    Public Sub New()
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor, True)
        BackColor = Color.Transparent
        Size = New Size(16, 16)
    End Sub

    Public Property Color As Color
        Get
            Return _Color
        End Get
        Set(value As Color)
            _Color = value
            Invalidate()
        End Set
    End Property

    Public Property [On] As Boolean
        Get
            Return _On
        End Get
        Set(value As Boolean)
            _On = value
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim d As Integer = Math.Min(Width, Height) - 1
        If d <= 0 Then Exit Sub
        Dim r As New Rectangle((Width - d) \ 2, (Height - d) \ 2, d, d)
        ' A dark bulb keeps a third of its colour so that its hue still shows.
        Dim c As Color = If(_On, _Color, Color.FromArgb(_Color.R \ 3, _Color.G \ 3, _Color.B \ 3))
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Using b As New SolidBrush(c), p As New Pen(Color.FromArgb(c.R \ 2, c.G \ 2, c.B \ 2))
            e.Graphics.FillEllipse(b, r)
            e.Graphics.DrawEllipse(p, r)
        End Using
        If _On Then
            ' A small highlight makes a lit bulb read as glowing.
            Using hb As New SolidBrush(Color.FromArgb(160, Color.White))
                e.Graphics.FillEllipse(hb, r.X + d \ 4, r.Y + d \ 5, d \ 3, d \ 4)
            End Using
        End If
    End Sub
End Class
