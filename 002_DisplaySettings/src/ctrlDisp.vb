''' <summary>
''' The picture of one display on the PanelDisplay of Display_Settings: a box with the display's
''' number, framed when it is the selected display and greyed when it is not attached.
''' </summary>
Public Class ctrlDisp
    Inherits Control
    Private m_ScreenNumber As Integer
    Private m_Selected As Boolean
    Private m_Attached As Boolean
    Public Sub New(ByVal ScreenNumber As Integer, ByVal Attached As Boolean)
        MyBase.New()
        m_ScreenNumber = ScreenNumber
        m_Attached = Attached
        SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint, True)
    End Sub
    ''' <summary>
    ''' The index of the display in Display_Settings.Displays.
    ''' </summary>
    Public ReadOnly Property ScreenNumber() As Integer
        Get
            Return m_ScreenNumber
        End Get
    End Property
    Public Property Selected() As Boolean
        Get
            Return m_Selected
        End Get
        Set(ByVal value As Boolean)
            m_Selected = value
            Invalidate()
        End Set
    End Property
    Public Property Attached() As Boolean
        Get
            Return m_Attached
        End Get
        Set(ByVal value As Boolean)
            m_Attached = value
            Invalidate()
        End Set
    End Property
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim Box As New Rectangle(0, 0, Width - 1, Height - 1)
        Using Back As New SolidBrush(If(m_Attached, SystemColors.Highlight, SystemColors.ControlDark))
            e.Graphics.FillRectangle(Back, Box)
        End Using
        Using Frame As New Pen(If(m_Selected, SystemColors.HotTrack, SystemColors.ControlDarkDark), If(m_Selected, 3, 1))
            e.Graphics.DrawRectangle(Frame, Box)
        End Using
        TextRenderer.DrawText(e.Graphics, (m_ScreenNumber + 1).ToString(), Font, Box, SystemColors.HighlightText, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
        MyBase.OnPaint(e)
    End Sub
End Class
