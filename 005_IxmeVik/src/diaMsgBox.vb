' Shows a message dialog that draws its text by hand instead of through a label. The constructor
' stores the message and the visibility flags before InitializeComponent builds the controls.
' OnPaint applies those flags to the buttons and the password box on each repaint. It then lays
' the message out as a path inside the hidden label's bounds, grows the form if the text is tall,
' and fills the path. The OK and Cancel buttons set DialogResult and close the form, so callers
' read the outcome from ShowDialog.
Imports System.Drawing.Text
Imports System.Drawing.Drawing2D
Public Class diaMsgBox

    Dim privMessage As String = ""
    Dim bShowCheck As Boolean = True
    Dim bShowExit As Boolean = True
    Dim bShowPassword As Boolean = False
    Dim bShowPasswordAsHash As Boolean = True
    Dim iFontSize As Integer = 12
    Public DefaultFontSize As FontSize = FontSize.Font_16
    Private Sub OK_Button_Click_1(sender As System.Object, e As System.EventArgs) Handles OK_Button.Click
        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click_1(sender As System.Object, e As System.EventArgs) Handles Cancel_Button.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Protected Overrides Sub OnPaint(e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        ' The label only supplies a layout rectangle; hiding it stops its own text from drawing
        ' under the painted path.
        lblMsg.Visible = False
        OK_Button.Visible = bShowCheck
        Cancel_Button.Visible = bShowExit
        txtPassword.Visible = bShowPassword
        ' UseSystemPasswordChar is set from the same flag, so masking turns on or off in both
        ' properties together.
        If bShowPasswordAsHash Then
            txtPassword.PasswordChar = "*"c
        Else
            txtPassword.PasswordChar = Nothing
        End If
        txtPassword.UseSystemPasswordChar = bShowPasswordAsHash

        Dim tStr As Drawing.StringFormat = Drawing.StringFormat.GenericTypographic
        tStr.Alignment = Drawing.StringAlignment.Center

        Dim tR As Rectangle
        Dim tPth As Drawing2D.GraphicsPath

        tR = New Rectangle(lblMsg.Location.X, lblMsg.Location.Y, lblMsg.Width, lblMsg.Height)
        tPth = New Drawing2D.GraphicsPath()

        ' Family and size come from the plain font and the style from the bold one, so the message
        ' is drawn bold. A value outside the four enum members adds nothing to the path, and no
        ' text is drawn.
        Select Case DefaultFontSize
            Case FontSize.Font_16
                tPth.AddString(privMessage, glob_Font_16.FontFamily, glob_Font_16_Bold.Style, glob_Font_16.Size, tR, tStr)
            Case FontSize.Font_12
                tPth.AddString(privMessage, glob_Font_12.FontFamily, glob_Font_12_Bold.Style, glob_Font_12.Size, tR, tStr)
            Case FontSize.Font_10
                tPth.AddString(privMessage, glob_Font_10.FontFamily, glob_Font_10_Bold.Style, glob_Font_10.Size, tR, tStr)
            Case FontSize.Font_8
                tPth.AddString(privMessage, glob_Font_8.FontFamily, glob_Font_8_Bold.Style, glob_Font_8.Size, tR, tStr)
        End Select

        ' Example: a path 150 pixels tall sets the form height to 250. A path of 100 pixels or
        ' less leaves the designer height unchanged.
        Dim iTextHeight As Integer = tPth.GetBounds().Height
        If iTextHeight > 100 Then
            Me.Height = iTextHeight + 100
        End If

        Dim tColor As Color = Color.FromArgb(255, 64, 64, 64)
        Dim tBrush As New SolidBrush(tColor)


        e.Graphics.TextRenderingHint = TextRenderingHint.AntiAlias
        e.Graphics.CompositingQuality = CompositingQuality.HighQuality
        e.Graphics.SmoothingMode = SmoothingMode.HighQuality
        e.Graphics.FillPath(Brushes.White, tPth)
        tBrush.Dispose()
        tColor = Nothing
        tR = Nothing
        tPth.Dispose()
        tPth = Nothing

        tStr.Dispose()
        tStr = Nothing


    End Sub
    ''' <summary>
    ''' Border, paint styles and opacity are set before InitializeComponent, and the stored flags
    ''' take effect only when OnPaint runs.
    ''' </summary>
    Public Sub New(ByVal sMessage As String, ByVal sTitle As String, Optional bShowCheckButton As Boolean = True, Optional bShowExitButton As Boolean = True, Optional bShowPasswordBox As Boolean = False, Optional FormatPasswordBoxAsHash As Boolean = True, Optional bBorderless As Boolean = False, Optional dOpacity As Double = 1.0, Optional iFontSize As FontSize = FontSize.Font_16)
        If bBorderless Then
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        End If
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)

        Me.UpdateStyles()
        Me.Opacity = dOpacity

        Me.DefaultFontSize = iFontSize
        bShowCheck = bShowCheckButton
        bShowExit = bShowExitButton
        bShowPassword = bShowPasswordBox
        bShowPasswordAsHash = FormatPasswordBoxAsHash


        ' The Me.InitializeComponent call is required by the Windows Form Designer. 
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        ' Set the form title.
        Me.Text = sTitle
        privMessage = sMessage

    End Sub
    ''' <summary>
    ''' Each member's value equals the number in its name, and OnPaint picks the matching font by
    ''' member.
    ''' </summary>
    Public Enum FontSize
        Font_8 = 8
        Font_10 = 10
        Font_12 = 12
        Font_16 = 16
    End Enum

    Private Sub diaMsgBox_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown

    End Sub

    Private Sub diaMsgBox_Load(sender As Object, e As System.EventArgs) Handles Me.Load

    End Sub
End Class
