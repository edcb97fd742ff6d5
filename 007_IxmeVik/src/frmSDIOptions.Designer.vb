<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSDIOptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim ComponentResourceManager As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSDIOptions))
        Me.gbox_LiveVideo = New System.Windows.Forms.GroupBox()
        Me.gboxSDIOptions2 = New System.Windows.Forms.GroupBox()
        Me.btnClearSDICapID2 = New System.Windows.Forms.Button()
        Me.chkKeyFill2 = New System.Windows.Forms.CheckBox()
        Me.lblSDIOutParamDesc2 = New System.Windows.Forms.Label()
        Me.cbox_captureCapabilities2 = New System.Windows.Forms.ComboBox()
        Me.chkEnableSDIInput2 = New System.Windows.Forms.CheckBox()
        Me.chkEnableSwitcherMode = New System.Windows.Forms.CheckBox()
        Me.pbx_Decklink = New System.Windows.Forms.PictureBox()
        Me.gboxSDIOptions1 = New System.Windows.Forms.GroupBox()
        Me.btnClearSDICapID1 = New System.Windows.Forms.Button()
        Me.gbox_ZoomSettings = New System.Windows.Forms.GroupBox()
        Me.rbtn_CenterNCrop = New System.Windows.Forms.RadioButton()
        Me.picCenterNCrop = New System.Windows.Forms.PictureBox()
        Me.rbtn_ZoomAndCrop = New System.Windows.Forms.RadioButton()
        Me.picZoomNCrop = New System.Windows.Forms.PictureBox()
        Me.chkDualChannel = New System.Windows.Forms.CheckBox()
        Me.gboxAdvancedSDIOptions = New System.Windows.Forms.GroupBox()
        Me.lblEmulate = New System.Windows.Forms.Label()
        Me.lblAdvWidthHeight = New System.Windows.Forms.Label()
        Me.txtAdvSizeWidth = New System.Windows.Forms.TextBox()
        Me.txtAdvSizeHeight = New System.Windows.Forms.TextBox()
        Me.chkKeyFill1 = New System.Windows.Forms.CheckBox()
        Me.lblSDIOutParamDesc1 = New System.Windows.Forms.Label()
        Me.chkStretchSDI = New System.Windows.Forms.CheckBox()
        Me.cbox_captureCapabilities1 = New System.Windows.Forms.ComboBox()
        Me.chkEnableSDIInput1 = New System.Windows.Forms.CheckBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tabSDICard = New System.Windows.Forms.TabPage()
        Me.picSDIPorts = New System.Windows.Forms.PictureBox()
        Me.tbSDIConn = New System.Windows.Forms.TabPage()
        Me.picSDIConnect = New System.Windows.Forms.PictureBox()
        Me.tbDVIConn = New System.Windows.Forms.TabPage()
        Me.pbx_DVIConn = New System.Windows.Forms.PictureBox()
        Me.tbDualKF = New System.Windows.Forms.TabPage()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.gbox_LiveVideo.SuspendLayout()
        Me.gboxSDIOptions2.SuspendLayout()
        CType(Me.pbx_Decklink, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gboxSDIOptions1.SuspendLayout()
        Me.gbox_ZoomSettings.SuspendLayout()
        CType(Me.picCenterNCrop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picZoomNCrop, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gboxAdvancedSDIOptions.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.tabSDICard.SuspendLayout()
        CType(Me.picSDIPorts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbSDIConn.SuspendLayout()
        CType(Me.picSDIConnect, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbDVIConn.SuspendLayout()
        CType(Me.pbx_DVIConn, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbDualKF.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gbox_LiveVideo
        '
        Me.gbox_LiveVideo.Controls.Add(Me.gboxSDIOptions2)
        Me.gbox_LiveVideo.Controls.Add(Me.chkEnableSwitcherMode)
        Me.gbox_LiveVideo.Controls.Add(Me.pbx_Decklink)
        Me.gbox_LiveVideo.Controls.Add(Me.gboxSDIOptions1)
        Me.gbox_LiveVideo.Controls.Add(Me.TabControl1)
        Me.gbox_LiveVideo.Controls.Add(Me.lblStatus)
        Me.gbox_LiveVideo.ForeColor = System.Drawing.Color.White
        Me.gbox_LiveVideo.Location = New System.Drawing.Point(8, 5)
        Me.gbox_LiveVideo.Name = "gbox_LiveVideo"
        Me.gbox_LiveVideo.Size = New System.Drawing.Size(762, 647)
        Me.gbox_LiveVideo.TabIndex = 18
        Me.gbox_LiveVideo.TabStop = False
        Me.gbox_LiveVideo.Text = "SDI Video Settings"
        '
        'gboxSDIOptions2
        '
        Me.gboxSDIOptions2.Controls.Add(Me.btnClearSDICapID2)
        Me.gboxSDIOptions2.Controls.Add(Me.chkKeyFill2)
        Me.gboxSDIOptions2.Controls.Add(Me.lblSDIOutParamDesc2)
        Me.gboxSDIOptions2.Controls.Add(Me.cbox_captureCapabilities2)
        Me.gboxSDIOptions2.Controls.Add(Me.chkEnableSDIInput2)
        Me.gboxSDIOptions2.Enabled = False
        Me.gboxSDIOptions2.Location = New System.Drawing.Point(384, 425)
        Me.gboxSDIOptions2.Name = "gboxSDIOptions2"
        Me.gboxSDIOptions2.Size = New System.Drawing.Size(336, 179)
        Me.gboxSDIOptions2.TabIndex = 33
        Me.gboxSDIOptions2.TabStop = False
        Me.gboxSDIOptions2.Text = "SDI Output B  -  Uses SDI Output Pin #1"
        '
        'btnClearSDICapID2
        '
        Me.btnClearSDICapID2.BackgroundImage = My.Resources.Resources.Knob_Cancel
        Me.btnClearSDICapID2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnClearSDICapID2.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.btnClearSDICapID2.FlatAppearance.BorderSize = 0
        Me.btnClearSDICapID2.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(110, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.btnClearSDICapID2.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.btnClearSDICapID2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClearSDICapID2.ForeColor = System.Drawing.Color.White
        Me.btnClearSDICapID2.Location = New System.Drawing.Point(95, 138)
        Me.btnClearSDICapID2.Name = "btnClearSDICapID2"
        Me.btnClearSDICapID2.Size = New System.Drawing.Size(147, 35)
        Me.btnClearSDICapID2.TabIndex = 33
        Me.btnClearSDICapID2.Text = "Remove SDI Output"
        Me.btnClearSDICapID2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnClearSDICapID2.UseVisualStyleBackColor = True
        '
        'chkKeyFill2
        '
        Me.chkKeyFill2.AutoSize = True
        Me.chkKeyFill2.Location = New System.Drawing.Point(19, 66)
        Me.chkKeyFill2.Name = "chkKeyFill2"
        Me.chkKeyFill2.Size = New System.Drawing.Size(207, 18)
        Me.chkKeyFill2.TabIndex = 26
        Me.chkKeyFill2.Text = "Output Key Signal on  ""SDI Output #2"""
        Me.chkKeyFill2.UseVisualStyleBackColor = True
        '
        'lblSDIOutParamDesc2
        '
        Me.lblSDIOutParamDesc2.AutoSize = True
        Me.lblSDIOutParamDesc2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSDIOutParamDesc2.Location = New System.Drawing.Point(16, 16)
        Me.lblSDIOutParamDesc2.Name = "lblSDIOutParamDesc2"
        Me.lblSDIOutParamDesc2.Size = New System.Drawing.Size(200, 16)
        Me.lblSDIOutParamDesc2.TabIndex = 25
        Me.lblSDIOutParamDesc2.Text = "Select desired SDI output format."
        '
        'cbox_captureCapabilities2
        '
        Me.cbox_captureCapabilities2.FormattingEnabled = True
        Me.cbox_captureCapabilities2.Location = New System.Drawing.Point(19, 36)
        Me.cbox_captureCapabilities2.Name = "cbox_captureCapabilities2"
        Me.cbox_captureCapabilities2.Size = New System.Drawing.Size(215, 22)
        Me.cbox_captureCapabilities2.TabIndex = 24
        '
        'chkEnableSDIInput2
        '
        Me.chkEnableSDIInput2.AutoSize = True
        Me.chkEnableSDIInput2.ForeColor = System.Drawing.Color.DimGray
        Me.chkEnableSDIInput2.Location = New System.Drawing.Point(19, 90)
        Me.chkEnableSDIInput2.Name = "chkEnableSDIInput2"
        Me.chkEnableSDIInput2.Size = New System.Drawing.Size(131, 18)
        Me.chkEnableSDIInput2.TabIndex = 27
        Me.chkEnableSDIInput2.Text = "Enable SDI Input Port?"
        Me.chkEnableSDIInput2.UseVisualStyleBackColor = True
        Me.chkEnableSDIInput2.Visible = False
        '
        'chkEnableSwitcherMode
        '
        Me.chkEnableSwitcherMode.AutoSize = True
        Me.chkEnableSwitcherMode.Location = New System.Drawing.Point(321, 610)
        Me.chkEnableSwitcherMode.Name = "chkEnableSwitcherMode"
        Me.chkEnableSwitcherMode.Size = New System.Drawing.Size(134, 18)
        Me.chkEnableSwitcherMode.TabIndex = 32
        Me.chkEnableSwitcherMode.Text = "Enable Switcher Mode"
        Me.chkEnableSwitcherMode.UseVisualStyleBackColor = True
        '
        'pbx_Decklink
        '
        Me.pbx_Decklink.Image = My.Resources.Resources.Decklink_Pins_v3
        Me.pbx_Decklink.InitialImage = Nothing
        Me.pbx_Decklink.Location = New System.Drawing.Point(23, 19)
        Me.pbx_Decklink.Name = "pbx_Decklink"
        Me.pbx_Decklink.Size = New System.Drawing.Size(700, 400)
        Me.pbx_Decklink.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbx_Decklink.TabIndex = 26
        Me.pbx_Decklink.TabStop = False
        '
        'gboxSDIOptions1
        '
        Me.gboxSDIOptions1.Controls.Add(Me.btnClearSDICapID1)
        Me.gboxSDIOptions1.Controls.Add(Me.gbox_ZoomSettings)
        Me.gboxSDIOptions1.Controls.Add(Me.chkDualChannel)
        Me.gboxSDIOptions1.Controls.Add(Me.gboxAdvancedSDIOptions)
        Me.gboxSDIOptions1.Controls.Add(Me.chkKeyFill1)
        Me.gboxSDIOptions1.Controls.Add(Me.lblSDIOutParamDesc1)
        Me.gboxSDIOptions1.Controls.Add(Me.chkStretchSDI)
        Me.gboxSDIOptions1.Controls.Add(Me.cbox_captureCapabilities1)
        Me.gboxSDIOptions1.Controls.Add(Me.chkEnableSDIInput1)
        Me.gboxSDIOptions1.Location = New System.Drawing.Point(42, 425)
        Me.gboxSDIOptions1.Name = "gboxSDIOptions1"
        Me.gboxSDIOptions1.Size = New System.Drawing.Size(336, 179)
        Me.gboxSDIOptions1.TabIndex = 25
        Me.gboxSDIOptions1.TabStop = False
        Me.gboxSDIOptions1.Text = "SDI Output A  - Uses SDI Output Pin #3"
        '
        'btnClearSDICapID1
        '
        Me.btnClearSDICapID1.BackgroundImage = My.Resources.Resources.Knob_Cancel
        Me.btnClearSDICapID1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnClearSDICapID1.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.btnClearSDICapID1.FlatAppearance.BorderSize = 0
        Me.btnClearSDICapID1.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(110, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.btnClearSDICapID1.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.btnClearSDICapID1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClearSDICapID1.ForeColor = System.Drawing.Color.White
        Me.btnClearSDICapID1.Location = New System.Drawing.Point(95, 138)
        Me.btnClearSDICapID1.Name = "btnClearSDICapID1"
        Me.btnClearSDICapID1.Size = New System.Drawing.Size(147, 35)
        Me.btnClearSDICapID1.TabIndex = 32
        Me.btnClearSDICapID1.Text = "Remove SDI Output"
        Me.btnClearSDICapID1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnClearSDICapID1.UseVisualStyleBackColor = True
        '
        'gbox_ZoomSettings
        '
        Me.gbox_ZoomSettings.Controls.Add(Me.rbtn_CenterNCrop)
        Me.gbox_ZoomSettings.Controls.Add(Me.picCenterNCrop)
        Me.gbox_ZoomSettings.Controls.Add(Me.rbtn_ZoomAndCrop)
        Me.gbox_ZoomSettings.Controls.Add(Me.picZoomNCrop)
        Me.gbox_ZoomSettings.Location = New System.Drawing.Point(498, 125)
        Me.gbox_ZoomSettings.Name = "gbox_ZoomSettings"
        Me.gbox_ZoomSettings.Size = New System.Drawing.Size(222, 138)
        Me.gbox_ZoomSettings.TabIndex = 31
        Me.gbox_ZoomSettings.TabStop = False
        Me.gbox_ZoomSettings.Text = "Advanced Options:  Zoom Options"
        Me.gbox_ZoomSettings.Visible = False
        '
        'rbtn_CenterNCrop
        '
        Me.rbtn_CenterNCrop.AutoSize = True
        Me.rbtn_CenterNCrop.Location = New System.Drawing.Point(114, 103)
        Me.rbtn_CenterNCrop.Name = "rbtn_CenterNCrop"
        Me.rbtn_CenterNCrop.Size = New System.Drawing.Size(100, 18)
        Me.rbtn_CenterNCrop.TabIndex = 30
        Me.rbtn_CenterNCrop.Text = "CenterAndCrop"
        Me.rbtn_CenterNCrop.UseVisualStyleBackColor = True
        '
        'picCenterNCrop
        '
        Me.picCenterNCrop.BackgroundImage = My.Resources.Resources.SDI_CenterNCrop
        Me.picCenterNCrop.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.picCenterNCrop.Location = New System.Drawing.Point(8, 82)
        Me.picCenterNCrop.Name = "picCenterNCrop"
        Me.picCenterNCrop.Size = New System.Drawing.Size(100, 50)
        Me.picCenterNCrop.TabIndex = 32
        Me.picCenterNCrop.TabStop = False
        '
        'rbtn_ZoomAndCrop
        '
        Me.rbtn_ZoomAndCrop.AutoSize = True
        Me.rbtn_ZoomAndCrop.Checked = True
        Me.rbtn_ZoomAndCrop.Location = New System.Drawing.Point(114, 39)
        Me.rbtn_ZoomAndCrop.Name = "rbtn_ZoomAndCrop"
        Me.rbtn_ZoomAndCrop.Size = New System.Drawing.Size(95, 18)
        Me.rbtn_ZoomAndCrop.TabIndex = 29
        Me.rbtn_ZoomAndCrop.TabStop = True
        Me.rbtn_ZoomAndCrop.Text = "ZoomAndCrop"
        Me.rbtn_ZoomAndCrop.UseVisualStyleBackColor = True
        '
        'picZoomNCrop
        '
        Me.picZoomNCrop.BackgroundImage = My.Resources.Resources.SDI_ZoomNCrop
        Me.picZoomNCrop.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.picZoomNCrop.Location = New System.Drawing.Point(8, 19)
        Me.picZoomNCrop.Name = "picZoomNCrop"
        Me.picZoomNCrop.Size = New System.Drawing.Size(100, 50)
        Me.picZoomNCrop.TabIndex = 31
        Me.picZoomNCrop.TabStop = False
        '
        'chkDualChannel
        '
        Me.chkDualChannel.AutoSize = True
        Me.chkDualChannel.Location = New System.Drawing.Point(498, 79)
        Me.chkDualChannel.Name = "chkDualChannel"
        Me.chkDualChannel.Size = New System.Drawing.Size(172, 18)
        Me.chkDualChannel.TabIndex = 30
        Me.chkDualChannel.Text = "Enable Dual Channel SDI Mode"
        Me.chkDualChannel.UseVisualStyleBackColor = True
        Me.chkDualChannel.Visible = False
        '
        'gboxAdvancedSDIOptions
        '
        Me.gboxAdvancedSDIOptions.Controls.Add(Me.lblEmulate)
        Me.gboxAdvancedSDIOptions.Controls.Add(Me.lblAdvWidthHeight)
        Me.gboxAdvancedSDIOptions.Controls.Add(Me.txtAdvSizeWidth)
        Me.gboxAdvancedSDIOptions.Controls.Add(Me.txtAdvSizeHeight)
        Me.gboxAdvancedSDIOptions.Location = New System.Drawing.Point(498, 16)
        Me.gboxAdvancedSDIOptions.Name = "gboxAdvancedSDIOptions"
        Me.gboxAdvancedSDIOptions.Size = New System.Drawing.Size(191, 57)
        Me.gboxAdvancedSDIOptions.TabIndex = 29
        Me.gboxAdvancedSDIOptions.TabStop = False
        Me.gboxAdvancedSDIOptions.Text = "Advanced Options:  Emulate Size"
        Me.gboxAdvancedSDIOptions.Visible = False
        '
        'lblEmulate
        '
        Me.lblEmulate.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEmulate.Location = New System.Drawing.Point(6, 64)
        Me.lblEmulate.Name = "lblEmulate"
        Me.lblEmulate.Size = New System.Drawing.Size(179, 66)
        Me.lblEmulate.TabIndex = 29
        Me.lblEmulate.Text = "Use this when the final SDI output device is an LED screen. Enter the size of the" & _
    " LED screen in pixels"
        '
        'lblAdvWidthHeight
        '
        Me.lblAdvWidthHeight.AutoSize = True
        Me.lblAdvWidthHeight.Location = New System.Drawing.Point(48, 39)
        Me.lblAdvWidthHeight.Name = "lblAdvWidthHeight"
        Me.lblAdvWidthHeight.Size = New System.Drawing.Size(98, 14)
        Me.lblAdvWidthHeight.TabIndex = 28
        Me.lblAdvWidthHeight.Text = "Width    X    Height "
        '
        'txtAdvSizeWidth
        '
        Me.txtAdvSizeWidth.Location = New System.Drawing.Point(41, 16)
        Me.txtAdvSizeWidth.Name = "txtAdvSizeWidth"
        Me.txtAdvSizeWidth.Size = New System.Drawing.Size(49, 20)
        Me.txtAdvSizeWidth.TabIndex = 25
        Me.txtAdvSizeWidth.Text = "0"
        '
        'txtAdvSizeHeight
        '
        Me.txtAdvSizeHeight.Location = New System.Drawing.Point(96, 16)
        Me.txtAdvSizeHeight.Name = "txtAdvSizeHeight"
        Me.txtAdvSizeHeight.Size = New System.Drawing.Size(49, 20)
        Me.txtAdvSizeHeight.TabIndex = 26
        Me.txtAdvSizeHeight.Text = "0"
        '
        'chkKeyFill1
        '
        Me.chkKeyFill1.AutoSize = True
        Me.chkKeyFill1.Location = New System.Drawing.Point(19, 66)
        Me.chkKeyFill1.Name = "chkKeyFill1"
        Me.chkKeyFill1.Size = New System.Drawing.Size(204, 18)
        Me.chkKeyFill1.TabIndex = 22
        Me.chkKeyFill1.Text = "Output Key Signal on ""SDI Output #4"""
        Me.chkKeyFill1.UseVisualStyleBackColor = True
        '
        'lblSDIOutParamDesc1
        '
        Me.lblSDIOutParamDesc1.AutoSize = True
        Me.lblSDIOutParamDesc1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSDIOutParamDesc1.Location = New System.Drawing.Point(16, 16)
        Me.lblSDIOutParamDesc1.Name = "lblSDIOutParamDesc1"
        Me.lblSDIOutParamDesc1.Size = New System.Drawing.Size(200, 16)
        Me.lblSDIOutParamDesc1.TabIndex = 3
        Me.lblSDIOutParamDesc1.Text = "Select desired SDI output format."
        '
        'chkStretchSDI
        '
        Me.chkStretchSDI.AutoSize = True
        Me.chkStretchSDI.Location = New System.Drawing.Point(498, 101)
        Me.chkStretchSDI.Name = "chkStretchSDI"
        Me.chkStretchSDI.Size = New System.Drawing.Size(201, 18)
        Me.chkStretchSDI.TabIndex = 24
        Me.chkStretchSDI.Text = "Stretch Live Layer [OFF = AutoCrop]"
        Me.chkStretchSDI.UseVisualStyleBackColor = True
        Me.chkStretchSDI.Visible = False
        '
        'cbox_captureCapabilities1
        '
        Me.cbox_captureCapabilities1.FormattingEnabled = True
        Me.cbox_captureCapabilities1.Location = New System.Drawing.Point(19, 36)
        Me.cbox_captureCapabilities1.Name = "cbox_captureCapabilities1"
        Me.cbox_captureCapabilities1.Size = New System.Drawing.Size(215, 22)
        Me.cbox_captureCapabilities1.TabIndex = 0
        '
        'chkEnableSDIInput1
        '
        Me.chkEnableSDIInput1.AutoSize = True
        Me.chkEnableSDIInput1.ForeColor = System.Drawing.Color.DimGray
        Me.chkEnableSDIInput1.Location = New System.Drawing.Point(19, 90)
        Me.chkEnableSDIInput1.Name = "chkEnableSDIInput1"
        Me.chkEnableSDIInput1.Size = New System.Drawing.Size(131, 18)
        Me.chkEnableSDIInput1.TabIndex = 23
        Me.chkEnableSDIInput1.Text = "Enable SDI Input Port?"
        Me.chkEnableSDIInput1.UseVisualStyleBackColor = True
        Me.chkEnableSDIInput1.Visible = False
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tabSDICard)
        Me.TabControl1.Controls.Add(Me.tbSDIConn)
        Me.TabControl1.Controls.Add(Me.tbDVIConn)
        Me.TabControl1.Controls.Add(Me.tbDualKF)
        Me.TabControl1.Location = New System.Drawing.Point(23, 653)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(72, 32)
        Me.TabControl1.TabIndex = 6
        Me.TabControl1.Visible = False
        '
        'tabSDICard
        '
        Me.tabSDICard.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tabSDICard.Controls.Add(Me.picSDIPorts)
        Me.tabSDICard.Location = New System.Drawing.Point(4, 23)
        Me.tabSDICard.Name = "tabSDICard"
        Me.tabSDICard.Padding = New System.Windows.Forms.Padding(3)
        Me.tabSDICard.Size = New System.Drawing.Size(64, 5)
        Me.tabSDICard.TabIndex = 0
        Me.tabSDICard.Text = "SDI Ports"
        '
        'picSDIPorts
        '
        Me.picSDIPorts.Image = My.Resources.Resources.Quad_Card
        Me.picSDIPorts.InitialImage = Nothing
        Me.picSDIPorts.Location = New System.Drawing.Point(1, 1)
        Me.picSDIPorts.Name = "picSDIPorts"
        Me.picSDIPorts.Size = New System.Drawing.Size(729, 216)
        Me.picSDIPorts.TabIndex = 0
        Me.picSDIPorts.TabStop = False
        '
        'tbSDIConn
        '
        Me.tbSDIConn.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tbSDIConn.Controls.Add(Me.picSDIConnect)
        Me.tbSDIConn.Location = New System.Drawing.Point(4, 22)
        Me.tbSDIConn.Name = "tbSDIConn"
        Me.tbSDIConn.Padding = New System.Windows.Forms.Padding(3)
        Me.tbSDIConn.Size = New System.Drawing.Size(64, 6)
        Me.tbSDIConn.TabIndex = 1
        Me.tbSDIConn.Text = "SDI Output Connection Diagram"
        '
        'picSDIConnect
        '
        Me.picSDIConnect.Image = My.Resources.Resources.Quad_SDI
        Me.picSDIConnect.Location = New System.Drawing.Point(3, 3)
        Me.picSDIConnect.Name = "picSDIConnect"
        Me.picSDIConnect.Size = New System.Drawing.Size(725, 214)
        Me.picSDIConnect.TabIndex = 0
        Me.picSDIConnect.TabStop = False
        '
        'tbDVIConn
        '
        Me.tbDVIConn.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tbDVIConn.Controls.Add(Me.pbx_DVIConn)
        Me.tbDVIConn.Location = New System.Drawing.Point(4, 22)
        Me.tbDVIConn.Name = "tbDVIConn"
        Me.tbDVIConn.Size = New System.Drawing.Size(64, 6)
        Me.tbDVIConn.TabIndex = 2
        Me.tbDVIConn.Text = "DVI Output Connection Diagram"
        '
        'pbx_DVIConn
        '
        Me.pbx_DVIConn.Image = My.Resources.Resources.DVI_Quad_Connection
        Me.pbx_DVIConn.Location = New System.Drawing.Point(3, 3)
        Me.pbx_DVIConn.Name = "pbx_DVIConn"
        Me.pbx_DVIConn.Size = New System.Drawing.Size(725, 215)
        Me.pbx_DVIConn.TabIndex = 0
        Me.pbx_DVIConn.TabStop = False
        '
        'tbDualKF
        '
        Me.tbDualKF.Controls.Add(Me.PictureBox1)
        Me.tbDualKF.Location = New System.Drawing.Point(4, 22)
        Me.tbDualKF.Name = "tbDualKF"
        Me.tbDualKF.Padding = New System.Windows.Forms.Padding(3)
        Me.tbDualKF.Size = New System.Drawing.Size(64, 6)
        Me.tbDualKF.TabIndex = 3
        Me.tbDualKF.Text = "Dual Channel Key&Fill"
        Me.tbDualKF.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.Quad_Dual_KF
        Me.PictureBox1.Location = New System.Drawing.Point(3, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(725, 215)
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(97, 660)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(16, 14)
        Me.lblStatus.TabIndex = 4
        Me.lblStatus.Text = "..."
        Me.lblStatus.Visible = False
        '
        'Button1
        '
        Me.Button1.BackgroundImage = My.Resources.Resources.Knob_Cancel
        Me.Button1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Button1.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.Button1.FlatAppearance.BorderSize = 0
        Me.Button1.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(110, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.Button1.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.ForeColor = System.Drawing.Color.White
        Me.Button1.Location = New System.Drawing.Point(685, 658)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 35)
        Me.Button1.TabIndex = 20
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button1.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.BackgroundImage = My.Resources.Resources.Knob_Valid_Green
        Me.btnSave.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnSave.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.btnSave.FlatAppearance.BorderSize = 0
        Me.btnSave.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(110, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.btnSave.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.ForeColor = System.Drawing.Color.White
        Me.btnSave.Location = New System.Drawing.Point(599, 658)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(80, 35)
        Me.btnSave.TabIndex = 19
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'frmSDIOptions
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(779, 712)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.gbox_LiveVideo)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.White
        Me.Icon = CType(ComponentResourceManager.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSDIOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SDI Video Output Options"
        Me.gbox_LiveVideo.ResumeLayout(False)
        Me.gbox_LiveVideo.PerformLayout()
        Me.gboxSDIOptions2.ResumeLayout(False)
        Me.gboxSDIOptions2.PerformLayout()
        CType(Me.pbx_Decklink, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gboxSDIOptions1.ResumeLayout(False)
        Me.gboxSDIOptions1.PerformLayout()
        Me.gbox_ZoomSettings.ResumeLayout(False)
        Me.gbox_ZoomSettings.PerformLayout()
        CType(Me.picCenterNCrop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picZoomNCrop, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gboxAdvancedSDIOptions.ResumeLayout(False)
        Me.gboxAdvancedSDIOptions.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.tabSDICard.ResumeLayout(False)
        CType(Me.picSDIPorts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbSDIConn.ResumeLayout(False)
        CType(Me.picSDIConnect, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbDVIConn.ResumeLayout(False)
        CType(Me.pbx_DVIConn, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbDualKF.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gbox_LiveVideo As System.Windows.Forms.GroupBox
    Friend WithEvents lblSDIOutParamDesc1 As System.Windows.Forms.Label
    Friend WithEvents cbox_captureCapabilities1 As System.Windows.Forms.ComboBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tabSDICard As System.Windows.Forms.TabPage
    Friend WithEvents tbSDIConn As System.Windows.Forms.TabPage
    Friend WithEvents picSDIPorts As System.Windows.Forms.PictureBox
    Friend WithEvents picSDIConnect As System.Windows.Forms.PictureBox
    Friend WithEvents tbDVIConn As System.Windows.Forms.TabPage
    Friend WithEvents chkKeyFill1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnableSDIInput1 As System.Windows.Forms.CheckBox
    Friend WithEvents pbx_DVIConn As System.Windows.Forms.PictureBox
    Friend WithEvents gboxSDIOptions1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkStretchSDI As System.Windows.Forms.CheckBox
    Friend WithEvents lblAdvWidthHeight As System.Windows.Forms.Label
    Friend WithEvents txtAdvSizeHeight As System.Windows.Forms.TextBox
    Friend WithEvents txtAdvSizeWidth As System.Windows.Forms.TextBox
    Friend WithEvents gboxAdvancedSDIOptions As System.Windows.Forms.GroupBox
    Friend WithEvents chkDualChannel As System.Windows.Forms.CheckBox
    Friend WithEvents tbDualKF As System.Windows.Forms.TabPage
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents rbtn_CenterNCrop As System.Windows.Forms.RadioButton
    Friend WithEvents rbtn_ZoomAndCrop As System.Windows.Forms.RadioButton
    Friend WithEvents picZoomNCrop As System.Windows.Forms.PictureBox
    Friend WithEvents picCenterNCrop As System.Windows.Forms.PictureBox
    Friend WithEvents gbox_ZoomSettings As System.Windows.Forms.GroupBox
    Friend WithEvents lblEmulate As System.Windows.Forms.Label
    Friend WithEvents chkEnableSwitcherMode As System.Windows.Forms.CheckBox
    Friend WithEvents pbx_Decklink As System.Windows.Forms.PictureBox
    Friend WithEvents gboxSDIOptions2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkKeyFill2 As System.Windows.Forms.CheckBox
    Friend WithEvents lblSDIOutParamDesc2 As System.Windows.Forms.Label
    Friend WithEvents cbox_captureCapabilities2 As System.Windows.Forms.ComboBox
    Friend WithEvents chkEnableSDIInput2 As System.Windows.Forms.CheckBox
    Friend WithEvents btnClearSDICapID2 As System.Windows.Forms.Button
    Friend WithEvents btnClearSDICapID1 As System.Windows.Forms.Button
End Class
