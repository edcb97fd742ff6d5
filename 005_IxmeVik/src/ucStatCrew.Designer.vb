<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucStatCrew
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.tmrLoadXML = New System.Windows.Forms.Timer(Me.components)
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.tmrBlockMove = New System.Windows.Forms.Timer(Me.components)
        Me.MyGbx_XML = New IxmeVik.myGroupbox()
        Me.pbx_ManualOveride = New System.Windows.Forms.PictureBox()
        Me.lblGuestPlayerName = New System.Windows.Forms.Label()
        Me.pic_File = New System.Windows.Forms.PictureBox()
        Me.lblHomePlayerName = New System.Windows.Forms.Label()
        Me.pic_Read = New System.Windows.Forms.PictureBox()
        Me.lblSetGstPlayerDesc = New System.Windows.Forms.Label()
        Me.lblDefineGuestPlayer = New System.Windows.Forms.Label()
        Me.lblDefineHomePlayer = New System.Windows.Forms.Label()
        Me.lblStatCrew = New IxmeVik.cSmoothLabel()
        Me.MyGbx_XML.SuspendLayout()
        CType(Me.pbx_ManualOveride, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_File, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_Read, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tmrLoadXML
        '
        Me.tmrLoadXML.Interval = 1000
        '
        'lblStatus
        '
        Me.lblStatus.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblStatus.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.ForeColor = System.Drawing.Color.White
        Me.lblStatus.Location = New System.Drawing.Point(536, 393)
        Me.lblStatus.Margin = New System.Windows.Forms.Padding(0)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(223, 21)
        Me.lblStatus.TabIndex = 12
        Me.lblStatus.Text = "Status..."
        '
        'tmrBlockMove
        '
        Me.tmrBlockMove.Enabled = True
        Me.tmrBlockMove.Interval = 1000
        '
        'MyGbx_XML
        '
        Me.MyGbx_XML.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.MyGbx_XML.BackgroundPanelImage = My.Resources.Resources.Fade_d_l
        Me.MyGbx_XML.Controls.Add(Me.pbx_ManualOveride)
        Me.MyGbx_XML.Controls.Add(Me.lblGuestPlayerName)
        Me.MyGbx_XML.Controls.Add(Me.pic_File)
        Me.MyGbx_XML.Controls.Add(Me.lblHomePlayerName)
        Me.MyGbx_XML.Controls.Add(Me.pic_Read)
        Me.MyGbx_XML.Controls.Add(Me.lblSetGstPlayerDesc)
        Me.MyGbx_XML.Controls.Add(Me.lblDefineGuestPlayer)
        Me.MyGbx_XML.Controls.Add(Me.lblDefineHomePlayer)
        Me.MyGbx_XML.DrawGroupBorder = True
        Me.MyGbx_XML.GroupBorderColor = System.Drawing.Color.DimGray
        Me.MyGbx_XML.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.MyGbx_XML.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.MyGbx_XML.Location = New System.Drawing.Point(0, 0)
        Me.MyGbx_XML.Margin = New System.Windows.Forms.Padding(0)
        Me.MyGbx_XML.Name = "MyGbx_XML"
        Me.MyGbx_XML.Padding = New System.Windows.Forms.Padding(0)
        Me.MyGbx_XML.Size = New System.Drawing.Size(275, 68)
        Me.MyGbx_XML.TabIndex = 20
        Me.MyGbx_XML.TabStop = False
        Me.MyGbx_XML.Text = "XML - JSON"
        Me.MyGbx_XML.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.MyGbx_XML.TextBorderColor = System.Drawing.Color.DimGray
        '
        'pbx_ManualOveride
        '
        Me.pbx_ManualOveride.BackColor = System.Drawing.Color.Transparent
        Me.pbx_ManualOveride.BackgroundImage = My.Resources.Resources.process
        Me.pbx_ManualOveride.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.pbx_ManualOveride.InitialImage = Nothing
        Me.pbx_ManualOveride.Location = New System.Drawing.Point(256, 0)
        Me.pbx_ManualOveride.Name = "pbx_ManualOveride"
        Me.pbx_ManualOveride.Size = New System.Drawing.Size(16, 16)
        Me.pbx_ManualOveride.TabIndex = 20
        Me.pbx_ManualOveride.TabStop = False
        '
        'lblGuestPlayerName
        '
        Me.lblGuestPlayerName.AutoEllipsis = True
        Me.lblGuestPlayerName.BackColor = System.Drawing.Color.Transparent
        Me.lblGuestPlayerName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblGuestPlayerName.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGuestPlayerName.ForeColor = System.Drawing.Color.White
        Me.lblGuestPlayerName.Location = New System.Drawing.Point(150, 48)
        Me.lblGuestPlayerName.Margin = New System.Windows.Forms.Padding(0)
        Me.lblGuestPlayerName.Name = "lblGuestPlayerName"
        Me.lblGuestPlayerName.Size = New System.Drawing.Size(120, 18)
        Me.lblGuestPlayerName.TabIndex = 19
        Me.lblGuestPlayerName.Text = "Not Set"
        Me.lblGuestPlayerName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pic_File
        '
        Me.pic_File.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.pic_File.InitialImage = Nothing
        Me.pic_File.Location = New System.Drawing.Point(266, 126)
        Me.pic_File.Name = "pic_File"
        Me.pic_File.Size = New System.Drawing.Size(4, 4)
        Me.pic_File.TabIndex = 8
        Me.pic_File.TabStop = False
        Me.pic_File.Visible = False
        '
        'lblHomePlayerName
        '
        Me.lblHomePlayerName.AutoEllipsis = True
        Me.lblHomePlayerName.BackColor = System.Drawing.Color.Transparent
        Me.lblHomePlayerName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHomePlayerName.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHomePlayerName.ForeColor = System.Drawing.Color.White
        Me.lblHomePlayerName.Location = New System.Drawing.Point(4, 48)
        Me.lblHomePlayerName.Margin = New System.Windows.Forms.Padding(0)
        Me.lblHomePlayerName.Name = "lblHomePlayerName"
        Me.lblHomePlayerName.Size = New System.Drawing.Size(120, 18)
        Me.lblHomePlayerName.TabIndex = 18
        Me.lblHomePlayerName.Text = "Not Set"
        Me.lblHomePlayerName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pic_Read
        '
        Me.pic_Read.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.pic_Read.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pic_Read.InitialImage = Nothing
        Me.pic_Read.Location = New System.Drawing.Point(265, 110)
        Me.pic_Read.Name = "pic_Read"
        Me.pic_Read.Size = New System.Drawing.Size(4, 4)
        Me.pic_Read.TabIndex = 10
        Me.pic_Read.TabStop = False
        Me.pic_Read.Visible = False
        '
        'lblSetGstPlayerDesc
        '
        Me.lblSetGstPlayerDesc.BackColor = System.Drawing.Color.Transparent
        Me.lblSetGstPlayerDesc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSetGstPlayerDesc.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSetGstPlayerDesc.ForeColor = System.Drawing.Color.White
        Me.lblSetGstPlayerDesc.Location = New System.Drawing.Point(109, 16)
        Me.lblSetGstPlayerDesc.Margin = New System.Windows.Forms.Padding(0)
        Me.lblSetGstPlayerDesc.Name = "lblSetGstPlayerDesc"
        Me.lblSetGstPlayerDesc.Size = New System.Drawing.Size(52, 30)
        Me.lblSetGstPlayerDesc.TabIndex = 16
        Me.lblSetGstPlayerDesc.Text = "Select Player"
        Me.lblSetGstPlayerDesc.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblSetGstPlayerDesc.Visible = False
        '
        'lblDefineGuestPlayer
        '
        Me.lblDefineGuestPlayer.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblDefineGuestPlayer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDefineGuestPlayer.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDefineGuestPlayer.ForeColor = System.Drawing.Color.White
        Me.lblDefineGuestPlayer.Image = My.Resources.Resources.VisitorHead_32x32
        Me.lblDefineGuestPlayer.Location = New System.Drawing.Point(192, 16)
        Me.lblDefineGuestPlayer.Margin = New System.Windows.Forms.Padding(0)
        Me.lblDefineGuestPlayer.Name = "lblDefineGuestPlayer"
        Me.lblDefineGuestPlayer.Size = New System.Drawing.Size(30, 30)
        Me.lblDefineGuestPlayer.TabIndex = 14
        Me.lblDefineGuestPlayer.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblDefineGuestPlayer.Visible = False
        '
        'lblDefineHomePlayer
        '
        Me.lblDefineHomePlayer.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblDefineHomePlayer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDefineHomePlayer.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDefineHomePlayer.ForeColor = System.Drawing.Color.White
        Me.lblDefineHomePlayer.Image = My.Resources.Resources.HomeHead_32x32
        Me.lblDefineHomePlayer.Location = New System.Drawing.Point(48, 16)
        Me.lblDefineHomePlayer.Name = "lblDefineHomePlayer"
        Me.lblDefineHomePlayer.Size = New System.Drawing.Size(30, 30)
        Me.lblDefineHomePlayer.TabIndex = 13
        Me.lblDefineHomePlayer.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblDefineHomePlayer.Visible = False
        '
        'lblStatCrew
        '
        Me.lblStatCrew.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblStatCrew.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatCrew.ForeColor = System.Drawing.Color.White
        Me.lblStatCrew.Location = New System.Drawing.Point(540, 59)
        Me.lblStatCrew.Name = "lblStatCrew"
        Me.lblStatCrew.Size = New System.Drawing.Size(175, 16)
        Me.lblStatCrew.TabIndex = 17
        Me.lblStatCrew.Text = "XML Stats"
        '
        'ucStatCrew
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Controls.Add(Me.MyGbx_XML)
        Me.Controls.Add(Me.lblStatCrew)
        Me.Controls.Add(Me.lblStatus)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ucStatCrew"
        Me.Size = New System.Drawing.Size(275, 70)
        Me.MyGbx_XML.ResumeLayout(False)
        CType(Me.pbx_ManualOveride, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_File, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_Read, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tmrLoadXML As System.Windows.Forms.Timer
    Private WithEvents pic_File As System.Windows.Forms.PictureBox
    Private WithEvents pic_Read As System.Windows.Forms.PictureBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents lblDefineHomePlayer As System.Windows.Forms.Label
    Friend WithEvents lblDefineGuestPlayer As System.Windows.Forms.Label
    Friend WithEvents lblSetGstPlayerDesc As System.Windows.Forms.Label
    Friend WithEvents lblStatCrew As cSmoothLabel
    Friend WithEvents tmrBlockMove As System.Windows.Forms.Timer
    Friend WithEvents lblHomePlayerName As System.Windows.Forms.Label
    Friend WithEvents lblGuestPlayerName As System.Windows.Forms.Label
    Friend WithEvents MyGbx_XML As myGroupbox
    Private WithEvents pbx_ManualOveride As System.Windows.Forms.PictureBox
End Class
