''' <summary>
''' Group box drawn by the program: a coloured panel (with an optional image over it and an
''' optional border) under a title box with its own back and border colours.
''' </summary>
Public Class myGroupbox
    Inherits System.Windows.Forms.GroupBox

    Public Enum PanelType
        Squared
    End Enum

    Private _groupBorderColor As Color = Color.DimGray
    Private _textBackColor As Color = Color.Black
    Private _textBorderColor As Color = Color.Black
    Private _backgroundPanelImage As Image = Nothing
    Private _drawGroupBorder As Boolean = True
    Private _groupPanelColor As Color = SystemColors.Control
    Private _groupPanelShape As PanelType = PanelType.Squared

    Public Sub New()
        MyBase.New()
        ' UserPaint makes OnPaint draw the whole control, and AllPaintingInWmPaint with double
        ' buffering avoids flicker. ResizeRedraw is needed because every rectangle is computed
        ' from Width and Height, so a resize must repaint all of it.
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
    End Sub

    Public Property GroupBorderColor() As Color
        Get
            Return _groupBorderColor
        End Get
        Set(ByVal value As Color)
            _groupBorderColor = value
            ' Each setter invalidates so that the new value appears at the next OnPaint; the other
            ' properties follow the same pattern.
            Me.Invalidate()
        End Set
    End Property

    Public Property TextBackColor() As Color
        Get
            Return _textBackColor
        End Get
        Set(ByVal value As Color)
            _textBackColor = value
            Me.Invalidate()
        End Set
    End Property

    Public Property TextBorderColor() As Color
        Get
            Return _textBorderColor
        End Get
        Set(ByVal value As Color)
            _textBorderColor = value
            Me.Invalidate()
        End Set
    End Property

    Public Property BackgroundPanelImage() As Image
        Get
            Return _backgroundPanelImage
        End Get
        Set(ByVal value As Image)
            _backgroundPanelImage = value
            Me.Invalidate()
        End Set
    End Property

    Public Property DrawGroupBorder() As Boolean
        Get
            Return _drawGroupBorder
        End Get
        Set(ByVal value As Boolean)
            _drawGroupBorder = value
            Me.Invalidate()
        End Set
    End Property

    Public Property GroupPanelColor() As Color
        Get
            Return _groupPanelColor
        End Get
        Set(ByVal value As Color)
            _groupPanelColor = value
            Me.Invalidate()
        End Set
    End Property

    Public Property GroupPanelShape() As PanelType
        Get
            Return _groupPanelShape
        End Get
        Set(ByVal value As PanelType)
            _groupPanelShape = value
            Me.Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        e.Graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        e.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality

        ' The title box sits on the top edge; the panel starts half way down it.
        Dim txtSize As SizeF = SizeF.Empty
        ' With empty text, txtSize stays zero and no title box is drawn. titleHeight is then 2,
        ' and the panel starts at y = 1.
        If Me.Text <> "" Then txtSize = e.Graphics.MeasureString(Me.Text, Me.Font)
        Dim titleHeight As Integer = CInt(Math.Ceiling(txtSize.Height)) + 2
        ' The panel's top sits half a title height down, so the title box straddles its top edge.
        ' The width and height are shortened by 1 because DrawRectangle's one-pixel pen reaches
        ' one pixel past the rectangle's size. For example, with a 200x100 control and a text
        ' height of 13.6, titleHeight is 16 and the rectangle is (0, 8, 199, 91), whose border
        ' ends at x = 199 and y = 99.
        Dim panelRect As New Rectangle(0, titleHeight \ 2, Me.Width - 1, Me.Height - (titleHeight \ 2) - 1)

        Using panelBrush As New SolidBrush(_groupPanelColor)
            e.Graphics.FillRectangle(panelBrush, panelRect)
        End Using
        ' The image is stretched over the filled panel, and the border is drawn after it, so the
        ' border stays visible on top of the image.
        If _backgroundPanelImage IsNot Nothing Then
            e.Graphics.DrawImage(_backgroundPanelImage, panelRect)
        End If
        If _drawGroupBorder Then
            Using borderPen As New Pen(_groupBorderColor)
                e.Graphics.DrawRectangle(borderPen, panelRect)
            End Using
        End If

        ' The title is drawn last so that it covers the panel border where the two overlap.
        If Me.Text <> "" Then
            ' The title box is inset 6 pixels from the left and is 4 pixels wider than the text,
            ' which leaves the 2-pixel text offset below on each side. Its height is titleHeight -
            ' 1 for the same pen reason as the panel rectangle.
            Dim titleRect As New Rectangle(6, 0, CInt(Math.Ceiling(txtSize.Width)) + 4, titleHeight - 1)
            Using titleBrush As New SolidBrush(_textBackColor)
                e.Graphics.FillRectangle(titleBrush, titleRect)
            End Using
            Using titlePen As New Pen(_textBorderColor)
                e.Graphics.DrawRectangle(titlePen, titleRect)
            End Using
            Using textBrush As New SolidBrush(Me.ForeColor)
                e.Graphics.DrawString(Me.Text, Me.Font, textBrush, titleRect.X + 2, titleRect.Y + 1)
            End Using
        End If
    End Sub

End Class
