''' <summary>
''' A modal message dialog that draws its message text itself instead of using its label. The
''' constructor stores the message and display options in fields before InitializeComponent runs.
''' OnPaint reads those fields on every repaint to set button visibility and password masking, then
''' draws the message as a filled text path in the hidden label's area. The OK and Cancel handlers
''' set DialogResult and close, which is how a ShowDialog caller learns the choice.
''' </summary>
Public Class diaMsgBox
    Private privMessage As String = ""
    Private bShowCheck As Boolean = True
    Private bShowExit As Boolean = True
    Private bShowPassword As Boolean = False
    Private bShowPasswordAsHash As Boolean = True

    Private Sub OK_Button_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Protected Overrides Sub OnPaint(e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
            ' The label is never shown; its location and size only give the rectangle the message
            ' is drawn in.
            lblMsg.Visible = false
            OK_Button.Visible = bShowCheck
            Cancel_Button.Visible = bShowExit

            txtPassword.Visible = bShowPassword
            ' If text format as password is being specified honor that setting
            If bShowPasswordAsHash Then
                txtPassword.PasswordChar = ChrW(42) '*
            Else
                ' A zero character means the text box shows typed text without masking.
                txtPassword.PasswordChar = ChrW(0)
            End If
            ' When this is True, the system's password glyph replaces the asterisk set above.
            txtPassword.UseSystemPasswordChar = bShowPasswordAsHash


        Dim oStringFormat As System.Drawing.StringFormat = StringFormat.GenericTypographic
            oStringFormat.Alignment = StringAlignment.Center
            Dim oRectF As Rectangle
            oRectF = New Rectangle(lblMsg.Location.X, lblMsg.Location.Y, lblMsg.Width, lblMsg.Height)
        Dim oGraphicsPath = New System.Drawing.Drawing2D.GraphicsPath()
            ' The family and size come from glob_Font_16 and the style from glob_Font_16_Bold. The
            ' text wraps and is centred within the label's rectangle.
            oGraphicsPath.AddString(privMessage, glob_Font_16.FontFamily, glob_Font_16_Bold.Style, glob_Font_16.Size, _
                                  oRectF, oStringFormat)

        Dim oColor As Color = Color.FromArgb(255, 64, 64, 64)
        Dim oBrush As New SolidBrush(oColor)
        e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        e.Graphics.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        ' The text path is filled in solid white.
        e.Graphics.FillPath(Brushes.White, oGraphicsPath)
        oBrush.Dispose()
        oBrush = Nothing
        oColor = Nothing
        oRectF = Nothing
        oGraphicsPath.Dispose()
        oGraphicsPath = Nothing
        oStringFormat.Dispose()
        oStringFormat = Nothing
    End Sub

    Public Sub New(sMessage As String, sTitle As String, Optional bShowCheckButton As Boolean = True, Optional bShowExitButton As Boolean = True, Optional bShowPasswordBox As Boolean = False, Optional FormatPasswordBoxAsHash As Boolean = True, Optional bBorderless As Boolean = False, Optional dOpacity As Double = 1)
        ' These styles give double-buffered drawing through OnPaint, which cuts flicker when the
        ' path is redrawn on each paint.
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.UpdateStyles()
        Me.Opacity = dOpacity
        ' These values take effect only when OnPaint next runs, not when they are assigned here.
        bShowCheck = bShowCheckButton
        bShowExit = bShowExitButton
        bShowPassword = bShowPasswordBox
        bShowPasswordAsHash = FormatPasswordBoxAsHash

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If bBorderless Then Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        Me.Text = sTitle
        privMessage = sMessage
End Sub

    Private Sub diaMsgBox_Shown(sender As Object, e As EventArgs) Handles Me.Shown


    End Sub

    Private Sub diaMsgBox_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

End Class
