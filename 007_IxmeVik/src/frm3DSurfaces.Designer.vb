<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm3DSurfaces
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm3DSurfaces))
        Me.tvSurfaces = New System.Windows.Forms.TreeView()
        Me.gboxSurface = New System.Windows.Forms.GroupBox()
        Me.cbox_RenderDevices = New System.Windows.Forms.ComboBox()
        Me.lblTargetMonitorDesc = New System.Windows.Forms.Label()
        Me.gboxSurfaceOpt = New System.Windows.Forms.GroupBox()
        Me.chkLiveVideoDeInterlace = New System.Windows.Forms.CheckBox()
        Me.chkLiveVideoStretch = New System.Windows.Forms.CheckBox()
        Me.txtScalerCom = New System.Windows.Forms.TextBox()
        Me.lblScalerCom = New System.Windows.Forms.Label()
        Me.lblScaler = New System.Windows.Forms.Label()
        Me.chkLiveVideo = New System.Windows.Forms.CheckBox()
        Me.cbox_scaler = New System.Windows.Forms.ComboBox()
        Me.lblSurfaceBGColor = New System.Windows.Forms.Label()
        Me.txtSurfaceBGColor = New System.Windows.Forms.TextBox()
        Me.chkBGResize = New System.Windows.Forms.CheckBox()
        Me.btnDeleteSurface = New System.Windows.Forms.Button()
        Me.btnUpdateSurface = New System.Windows.Forms.Button()
        Me.btnAddNewSurface = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblSurfaceHeight = New System.Windows.Forms.Label()
        Me.txtSurfaceHeight = New System.Windows.Forms.TextBox()
        Me.lblSurfaceWidth = New System.Windows.Forms.Label()
        Me.txtSurfaceWidth = New System.Windows.Forms.TextBox()
        Me.txtSurfaceName = New System.Windows.Forms.TextBox()
        Me.lblSurfaceName = New System.Windows.Forms.Label()
        Me.gboxSection = New System.Windows.Forms.GroupBox()
        Me.btnDeleteSection = New System.Windows.Forms.Button()
        Me.btnUpdateSection = New System.Windows.Forms.Button()
        Me.btnAddNewSection = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtOutRecPosX = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblSectionOutX = New System.Windows.Forms.Label()
        Me.lblSectionOutHeight = New System.Windows.Forms.Label()
        Me.txtOutRecPosY = New System.Windows.Forms.TextBox()
        Me.txtOutRecHeight = New System.Windows.Forms.TextBox()
        Me.lblSectionOutY = New System.Windows.Forms.Label()
        Me.lblSectionOutWidth = New System.Windows.Forms.Label()
        Me.txtOutRecWidth = New System.Windows.Forms.TextBox()
        Me.gboxInRect = New System.Windows.Forms.GroupBox()
        Me.lblInExplain = New System.Windows.Forms.Label()
        Me.txtInRecPosX = New System.Windows.Forms.TextBox()
        Me.lblInPix = New System.Windows.Forms.Label()
        Me.lblSectionInX = New System.Windows.Forms.Label()
        Me.lblSectionInHeight = New System.Windows.Forms.Label()
        Me.txtInRecPosY = New System.Windows.Forms.TextBox()
        Me.txtInRecHeight = New System.Windows.Forms.TextBox()
        Me.lblSectionInY = New System.Windows.Forms.Label()
        Me.lblSectionInWidth = New System.Windows.Forms.Label()
        Me.txtInRecWidth = New System.Windows.Forms.TextBox()
        Me.txtSectionName = New System.Windows.Forms.TextBox()
        Me.lblSectionName = New System.Windows.Forms.Label()
        Me.btnSaveFile = New System.Windows.Forms.Button()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.btnCreateBackupLayout = New System.Windows.Forms.Button()
        Me.gboxSurface.SuspendLayout()
        Me.gboxSurfaceOpt.SuspendLayout()
        Me.gboxSection.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.gboxInRect.SuspendLayout()
        Me.SuspendLayout()
        '
        'tvSurfaces
        '
        Me.tvSurfaces.Location = New System.Drawing.Point(2, 7)
        Me.tvSurfaces.Name = "tvSurfaces"
        Me.tvSurfaces.Size = New System.Drawing.Size(127, 567)
        Me.tvSurfaces.TabIndex = 0
        '
        'gboxSurface
        '
        Me.gboxSurface.Controls.Add(Me.cbox_RenderDevices)
        Me.gboxSurface.Controls.Add(Me.lblTargetMonitorDesc)
        Me.gboxSurface.Controls.Add(Me.gboxSurfaceOpt)
        Me.gboxSurface.Controls.Add(Me.btnDeleteSurface)
        Me.gboxSurface.Controls.Add(Me.btnUpdateSurface)
        Me.gboxSurface.Controls.Add(Me.btnAddNewSurface)
        Me.gboxSurface.Controls.Add(Me.Label7)
        Me.gboxSurface.Controls.Add(Me.lblSurfaceHeight)
        Me.gboxSurface.Controls.Add(Me.txtSurfaceHeight)
        Me.gboxSurface.Controls.Add(Me.lblSurfaceWidth)
        Me.gboxSurface.Controls.Add(Me.txtSurfaceWidth)
        Me.gboxSurface.Controls.Add(Me.txtSurfaceName)
        Me.gboxSurface.Controls.Add(Me.lblSurfaceName)
        Me.gboxSurface.ForeColor = System.Drawing.Color.White
        Me.gboxSurface.Location = New System.Drawing.Point(133, 2)
        Me.gboxSurface.Name = "gboxSurface"
        Me.gboxSurface.Size = New System.Drawing.Size(1003, 194)
        Me.gboxSurface.TabIndex = 1
        Me.gboxSurface.TabStop = False
        Me.gboxSurface.Text = "Surface Canvas Info"
        '
        'cbox_RenderDevices
        '
        Me.cbox_RenderDevices.FormattingEnabled = True
        Me.cbox_RenderDevices.Location = New System.Drawing.Point(176, 82)
        Me.cbox_RenderDevices.Name = "cbox_RenderDevices"
        Me.cbox_RenderDevices.Size = New System.Drawing.Size(123, 22)
        Me.cbox_RenderDevices.TabIndex = 30
        '
        'lblTargetMonitorDesc
        '
        Me.lblTargetMonitorDesc.AutoSize = True
        Me.lblTargetMonitorDesc.Location = New System.Drawing.Point(173, 66)
        Me.lblTargetMonitorDesc.Name = "lblTargetMonitorDesc"
        Me.lblTargetMonitorDesc.Size = New System.Drawing.Size(93, 14)
        Me.lblTargetMonitorDesc.TabIndex = 29
        Me.lblTargetMonitorDesc.Text = "Render on Device"
        '
        'gboxSurfaceOpt
        '
        Me.gboxSurfaceOpt.Controls.Add(Me.chkLiveVideoDeInterlace)
        Me.gboxSurfaceOpt.Controls.Add(Me.chkLiveVideoStretch)
        Me.gboxSurfaceOpt.Controls.Add(Me.txtScalerCom)
        Me.gboxSurfaceOpt.Controls.Add(Me.lblScalerCom)
        Me.gboxSurfaceOpt.Controls.Add(Me.lblScaler)
        Me.gboxSurfaceOpt.Controls.Add(Me.chkLiveVideo)
        Me.gboxSurfaceOpt.Controls.Add(Me.cbox_scaler)
        Me.gboxSurfaceOpt.Controls.Add(Me.lblSurfaceBGColor)
        Me.gboxSurfaceOpt.Controls.Add(Me.txtSurfaceBGColor)
        Me.gboxSurfaceOpt.Controls.Add(Me.chkBGResize)
        Me.gboxSurfaceOpt.ForeColor = System.Drawing.Color.White
        Me.gboxSurfaceOpt.Location = New System.Drawing.Point(388, 10)
        Me.gboxSurfaceOpt.Name = "gboxSurfaceOpt"
        Me.gboxSurfaceOpt.Size = New System.Drawing.Size(539, 171)
        Me.gboxSurfaceOpt.TabIndex = 27
        Me.gboxSurfaceOpt.TabStop = False
        Me.gboxSurfaceOpt.Text = "Surface Options"
        '
        'chkLiveVideoDeInterlace
        '
        Me.chkLiveVideoDeInterlace.AutoSize = True
        Me.chkLiveVideoDeInterlace.Location = New System.Drawing.Point(35, 68)
        Me.chkLiveVideoDeInterlace.Name = "chkLiveVideoDeInterlace"
        Me.chkLiveVideoDeInterlace.Size = New System.Drawing.Size(184, 18)
        Me.chkLiveVideoDeInterlace.TabIndex = 31
        Me.chkLiveVideoDeInterlace.Text = "Force DeInterlace of Live Video?"
        Me.chkLiveVideoDeInterlace.UseVisualStyleBackColor = True
        Me.chkLiveVideoDeInterlace.Visible = False
        '
        'chkLiveVideoStretch
        '
        Me.chkLiveVideoStretch.AutoSize = True
        Me.chkLiveVideoStretch.Location = New System.Drawing.Point(35, 44)
        Me.chkLiveVideoStretch.Name = "chkLiveVideoStretch"
        Me.chkLiveVideoStretch.Size = New System.Drawing.Size(201, 18)
        Me.chkLiveVideoStretch.TabIndex = 30
        Me.chkLiveVideoStretch.Text = "Stretch Live Video [OFF = AutoCrop]"
        Me.chkLiveVideoStretch.UseVisualStyleBackColor = True
        Me.chkLiveVideoStretch.Visible = False
        '
        'txtScalerCom
        '
        Me.txtScalerCom.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtScalerCom.Location = New System.Drawing.Point(324, 68)
        Me.txtScalerCom.Name = "txtScalerCom"
        Me.txtScalerCom.Size = New System.Drawing.Size(123, 22)
        Me.txtScalerCom.TabIndex = 29
        Me.txtScalerCom.Visible = False
        '
        'lblScalerCom
        '
        Me.lblScalerCom.AutoSize = True
        Me.lblScalerCom.Location = New System.Drawing.Point(357, 102)
        Me.lblScalerCom.Name = "lblScalerCom"
        Me.lblScalerCom.Size = New System.Drawing.Size(176, 14)
        Me.lblScalerCom.TabIndex = 28
        Me.lblScalerCom.Text = "Scaler Connected to... [COM# or IP]"
        Me.lblScalerCom.Visible = False
        '
        'lblScaler
        '
        Me.lblScaler.AutoSize = True
        Me.lblScaler.Location = New System.Drawing.Point(378, 42)
        Me.lblScaler.Name = "lblScaler"
        Me.lblScaler.Size = New System.Drawing.Size(138, 14)
        Me.lblScaler.TabIndex = 27
        Me.lblScaler.Text = "Synch with External Scaler"
        Me.lblScaler.Visible = False
        '
        'chkLiveVideo
        '
        Me.chkLiveVideo.AutoSize = True
        Me.chkLiveVideo.Location = New System.Drawing.Point(16, 19)
        Me.chkLiveVideo.Name = "chkLiveVideo"
        Me.chkLiveVideo.Size = New System.Drawing.Size(207, 18)
        Me.chkLiveVideo.TabIndex = 6
        Me.chkLiveVideo.Text = "Show Live Video from Capture Card?"
        Me.chkLiveVideo.UseVisualStyleBackColor = True
        '
        'cbox_scaler
        '
        Me.cbox_scaler.FormattingEnabled = True
        Me.cbox_scaler.Items.AddRange(New Object() {"None", "TVOne", "ANALOGWAY"})
        Me.cbox_scaler.Location = New System.Drawing.Point(324, 17)
        Me.cbox_scaler.Name = "cbox_scaler"
        Me.cbox_scaler.Size = New System.Drawing.Size(123, 22)
        Me.cbox_scaler.TabIndex = 26
        Me.cbox_scaler.Visible = False
        '
        'lblSurfaceBGColor
        '
        Me.lblSurfaceBGColor.AutoSize = True
        Me.lblSurfaceBGColor.Location = New System.Drawing.Point(143, 141)
        Me.lblSurfaceBGColor.Name = "lblSurfaceBGColor"
        Me.lblSurfaceBGColor.Size = New System.Drawing.Size(130, 14)
        Me.lblSurfaceBGColor.TabIndex = 8
        Me.lblSurfaceBGColor.Text = "Default Background Color"
        '
        'txtSurfaceBGColor
        '
        Me.txtSurfaceBGColor.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSurfaceBGColor.Location = New System.Drawing.Point(16, 138)
        Me.txtSurfaceBGColor.Name = "txtSurfaceBGColor"
        Me.txtSurfaceBGColor.Size = New System.Drawing.Size(123, 22)
        Me.txtSurfaceBGColor.TabIndex = 7
        Me.txtSurfaceBGColor.Text = "0,0,0"
        '
        'chkBGResize
        '
        Me.chkBGResize.AutoSize = True
        Me.chkBGResize.Location = New System.Drawing.Point(16, 93)
        Me.chkBGResize.Name = "chkBGResize"
        Me.chkBGResize.Size = New System.Drawing.Size(241, 18)
        Me.chkBGResize.TabIndex = 25
        Me.chkBGResize.Text = "Stretch Content to Fit? [OFF = Tile to Best Fit]"
        Me.chkBGResize.UseVisualStyleBackColor = True
        '
        'btnDeleteSurface
        '
        Me.btnDeleteSurface.BackgroundImage = CType(resources.GetObject("btnDeleteSurface.BackgroundImage"), System.Drawing.Image)
        Me.btnDeleteSurface.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnDeleteSurface.FlatAppearance.BorderSize = 0
        Me.btnDeleteSurface.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDeleteSurface.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDeleteSurface.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDeleteSurface.Location = New System.Drawing.Point(933, 127)
        Me.btnDeleteSurface.Name = "btnDeleteSurface"
        Me.btnDeleteSurface.Size = New System.Drawing.Size(50, 45)
        Me.btnDeleteSurface.TabIndex = 24
        Me.btnDeleteSurface.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnDeleteSurface.UseVisualStyleBackColor = True
        '
        'btnUpdateSurface
        '
        Me.btnUpdateSurface.BackgroundImage = CType(resources.GetObject("btnUpdateSurface.BackgroundImage"), System.Drawing.Image)
        Me.btnUpdateSurface.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnUpdateSurface.FlatAppearance.BorderSize = 0
        Me.btnUpdateSurface.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnUpdateSurface.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUpdateSurface.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnUpdateSurface.Location = New System.Drawing.Point(933, 78)
        Me.btnUpdateSurface.Name = "btnUpdateSurface"
        Me.btnUpdateSurface.Size = New System.Drawing.Size(50, 45)
        Me.btnUpdateSurface.TabIndex = 23
        Me.btnUpdateSurface.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnUpdateSurface.UseVisualStyleBackColor = True
        '
        'btnAddNewSurface
        '
        Me.btnAddNewSurface.BackgroundImage = CType(resources.GetObject("btnAddNewSurface.BackgroundImage"), System.Drawing.Image)
        Me.btnAddNewSurface.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnAddNewSurface.FlatAppearance.BorderSize = 0
        Me.btnAddNewSurface.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddNewSurface.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddNewSurface.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAddNewSurface.Location = New System.Drawing.Point(933, 34)
        Me.btnAddNewSurface.Name = "btnAddNewSurface"
        Me.btnAddNewSurface.Size = New System.Drawing.Size(50, 45)
        Me.btnAddNewSurface.TabIndex = 22
        Me.btnAddNewSurface.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAddNewSurface.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(14, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(368, 46)
        Me.Label7.TabIndex = 20
        Me.Label7.Text = resources.GetString("Label7.Text")
        '
        'lblSurfaceHeight
        '
        Me.lblSurfaceHeight.AutoSize = True
        Me.lblSurfaceHeight.Location = New System.Drawing.Point(173, 112)
        Me.lblSurfaceHeight.Name = "lblSurfaceHeight"
        Me.lblSurfaceHeight.Size = New System.Drawing.Size(119, 14)
        Me.lblSurfaceHeight.TabIndex = 5
        Me.lblSurfaceHeight.Text = "Surface Canvas Height"
        '
        'txtSurfaceHeight
        '
        Me.txtSurfaceHeight.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSurfaceHeight.Location = New System.Drawing.Point(176, 128)
        Me.txtSurfaceHeight.Name = "txtSurfaceHeight"
        Me.txtSurfaceHeight.Size = New System.Drawing.Size(123, 22)
        Me.txtSurfaceHeight.TabIndex = 4
        '
        'lblSurfaceWidth
        '
        Me.lblSurfaceWidth.AutoSize = True
        Me.lblSurfaceWidth.Location = New System.Drawing.Point(14, 112)
        Me.lblSurfaceWidth.Name = "lblSurfaceWidth"
        Me.lblSurfaceWidth.Size = New System.Drawing.Size(116, 14)
        Me.lblSurfaceWidth.TabIndex = 3
        Me.lblSurfaceWidth.Text = "Surface Canvas Width"
        '
        'txtSurfaceWidth
        '
        Me.txtSurfaceWidth.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSurfaceWidth.Location = New System.Drawing.Point(14, 128)
        Me.txtSurfaceWidth.Name = "txtSurfaceWidth"
        Me.txtSurfaceWidth.Size = New System.Drawing.Size(123, 22)
        Me.txtSurfaceWidth.TabIndex = 2
        '
        'txtSurfaceName
        '
        Me.txtSurfaceName.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSurfaceName.Location = New System.Drawing.Point(14, 82)
        Me.txtSurfaceName.Name = "txtSurfaceName"
        Me.txtSurfaceName.Size = New System.Drawing.Size(123, 22)
        Me.txtSurfaceName.TabIndex = 1
        '
        'lblSurfaceName
        '
        Me.lblSurfaceName.AutoSize = True
        Me.lblSurfaceName.Location = New System.Drawing.Point(14, 66)
        Me.lblSurfaceName.Name = "lblSurfaceName"
        Me.lblSurfaceName.Size = New System.Drawing.Size(116, 14)
        Me.lblSurfaceName.TabIndex = 0
        Me.lblSurfaceName.Text = "Surface Canvas Name"
        '
        'gboxSection
        '
        Me.gboxSection.Controls.Add(Me.btnDeleteSection)
        Me.gboxSection.Controls.Add(Me.btnUpdateSection)
        Me.gboxSection.Controls.Add(Me.btnAddNewSection)
        Me.gboxSection.Controls.Add(Me.GroupBox1)
        Me.gboxSection.Controls.Add(Me.gboxInRect)
        Me.gboxSection.Controls.Add(Me.txtSectionName)
        Me.gboxSection.Controls.Add(Me.lblSectionName)
        Me.gboxSection.ForeColor = System.Drawing.Color.White
        Me.gboxSection.Location = New System.Drawing.Point(134, 243)
        Me.gboxSection.Name = "gboxSection"
        Me.gboxSection.Size = New System.Drawing.Size(1002, 330)
        Me.gboxSection.TabIndex = 2
        Me.gboxSection.TabStop = False
        Me.gboxSection.Text = "Input / Output Section(s) Info"
        '
        'btnDeleteSection
        '
        Me.btnDeleteSection.BackgroundImage = CType(resources.GetObject("btnDeleteSection.BackgroundImage"), System.Drawing.Image)
        Me.btnDeleteSection.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnDeleteSection.FlatAppearance.BorderSize = 0
        Me.btnDeleteSection.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDeleteSection.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDeleteSection.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDeleteSection.Location = New System.Drawing.Point(932, 199)
        Me.btnDeleteSection.Name = "btnDeleteSection"
        Me.btnDeleteSection.Size = New System.Drawing.Size(50, 45)
        Me.btnDeleteSection.TabIndex = 27
        Me.btnDeleteSection.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnDeleteSection.UseVisualStyleBackColor = True
        '
        'btnUpdateSection
        '
        Me.btnUpdateSection.BackgroundImage = CType(resources.GetObject("btnUpdateSection.BackgroundImage"), System.Drawing.Image)
        Me.btnUpdateSection.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnUpdateSection.FlatAppearance.BorderSize = 0
        Me.btnUpdateSection.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnUpdateSection.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUpdateSection.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnUpdateSection.Location = New System.Drawing.Point(932, 150)
        Me.btnUpdateSection.Name = "btnUpdateSection"
        Me.btnUpdateSection.Size = New System.Drawing.Size(50, 45)
        Me.btnUpdateSection.TabIndex = 26
        Me.btnUpdateSection.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnUpdateSection.UseVisualStyleBackColor = True
        '
        'btnAddNewSection
        '
        Me.btnAddNewSection.BackgroundImage = CType(resources.GetObject("btnAddNewSection.BackgroundImage"), System.Drawing.Image)
        Me.btnAddNewSection.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnAddNewSection.FlatAppearance.BorderSize = 0
        Me.btnAddNewSection.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddNewSection.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddNewSection.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAddNewSection.Location = New System.Drawing.Point(932, 106)
        Me.btnAddNewSection.Name = "btnAddNewSection"
        Me.btnAddNewSection.Size = New System.Drawing.Size(50, 45)
        Me.btnAddNewSection.TabIndex = 25
        Me.btnAddNewSection.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAddNewSection.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtOutRecPosX)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.lblSectionOutX)
        Me.GroupBox1.Controls.Add(Me.lblSectionOutHeight)
        Me.GroupBox1.Controls.Add(Me.txtOutRecPosY)
        Me.GroupBox1.Controls.Add(Me.txtOutRecHeight)
        Me.GroupBox1.Controls.Add(Me.lblSectionOutY)
        Me.GroupBox1.Controls.Add(Me.lblSectionOutWidth)
        Me.GroupBox1.Controls.Add(Me.txtOutRecWidth)
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(500, 73)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(423, 246)
        Me.GroupBox1.TabIndex = 20
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Output Render Rectangle"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(6, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(397, 63)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'txtOutRecPosX
        '
        Me.txtOutRecPosX.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOutRecPosX.Location = New System.Drawing.Point(281, 129)
        Me.txtOutRecPosX.Name = "txtOutRecPosX"
        Me.txtOutRecPosX.Size = New System.Drawing.Size(53, 22)
        Me.txtOutRecPosX.TabIndex = 8
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(135, 112)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(131, 14)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "All Values are in Pixels..."
        '
        'lblSectionOutX
        '
        Me.lblSectionOutX.AutoSize = True
        Me.lblSectionOutX.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblSectionOutX.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSectionOutX.Location = New System.Drawing.Point(54, 135)
        Me.lblSectionOutX.Name = "lblSectionOutX"
        Me.lblSectionOutX.Size = New System.Drawing.Size(219, 16)
        Me.lblSectionOutX.TabIndex = 9
        Me.lblSectionOutX.Text = "Section Output Rectangle Position X"
        '
        'lblSectionOutHeight
        '
        Me.lblSectionOutHeight.AutoSize = True
        Me.lblSectionOutHeight.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblSectionOutHeight.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSectionOutHeight.Location = New System.Drawing.Point(54, 207)
        Me.lblSectionOutHeight.Name = "lblSectionOutHeight"
        Me.lblSectionOutHeight.Size = New System.Drawing.Size(198, 16)
        Me.lblSectionOutHeight.TabIndex = 17
        Me.lblSectionOutHeight.Text = "Section Output Rectangle Height"
        '
        'txtOutRecPosY
        '
        Me.txtOutRecPosY.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOutRecPosY.Location = New System.Drawing.Point(281, 154)
        Me.txtOutRecPosY.Name = "txtOutRecPosY"
        Me.txtOutRecPosY.Size = New System.Drawing.Size(53, 22)
        Me.txtOutRecPosY.TabIndex = 12
        '
        'txtOutRecHeight
        '
        Me.txtOutRecHeight.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOutRecHeight.Location = New System.Drawing.Point(281, 201)
        Me.txtOutRecHeight.Name = "txtOutRecHeight"
        Me.txtOutRecHeight.Size = New System.Drawing.Size(53, 22)
        Me.txtOutRecHeight.TabIndex = 16
        '
        'lblSectionOutY
        '
        Me.lblSectionOutY.AutoSize = True
        Me.lblSectionOutY.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblSectionOutY.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSectionOutY.Location = New System.Drawing.Point(54, 158)
        Me.lblSectionOutY.Name = "lblSectionOutY"
        Me.lblSectionOutY.Size = New System.Drawing.Size(221, 16)
        Me.lblSectionOutY.TabIndex = 13
        Me.lblSectionOutY.Text = "Section Output Rectangle Position Y"
        '
        'lblSectionOutWidth
        '
        Me.lblSectionOutWidth.AutoSize = True
        Me.lblSectionOutWidth.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblSectionOutWidth.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSectionOutWidth.Location = New System.Drawing.Point(54, 181)
        Me.lblSectionOutWidth.Name = "lblSectionOutWidth"
        Me.lblSectionOutWidth.Size = New System.Drawing.Size(195, 16)
        Me.lblSectionOutWidth.TabIndex = 15
        Me.lblSectionOutWidth.Text = "Section Output Rectangle Width"
        '
        'txtOutRecWidth
        '
        Me.txtOutRecWidth.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOutRecWidth.Location = New System.Drawing.Point(281, 177)
        Me.txtOutRecWidth.Name = "txtOutRecWidth"
        Me.txtOutRecWidth.Size = New System.Drawing.Size(53, 22)
        Me.txtOutRecWidth.TabIndex = 14
        '
        'gboxInRect
        '
        Me.gboxInRect.Controls.Add(Me.lblInExplain)
        Me.gboxInRect.Controls.Add(Me.txtInRecPosX)
        Me.gboxInRect.Controls.Add(Me.lblInPix)
        Me.gboxInRect.Controls.Add(Me.lblSectionInX)
        Me.gboxInRect.Controls.Add(Me.lblSectionInHeight)
        Me.gboxInRect.Controls.Add(Me.txtInRecPosY)
        Me.gboxInRect.Controls.Add(Me.txtInRecHeight)
        Me.gboxInRect.Controls.Add(Me.lblSectionInY)
        Me.gboxInRect.Controls.Add(Me.lblSectionInWidth)
        Me.gboxInRect.Controls.Add(Me.txtInRecWidth)
        Me.gboxInRect.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gboxInRect.ForeColor = System.Drawing.Color.White
        Me.gboxInRect.Location = New System.Drawing.Point(9, 73)
        Me.gboxInRect.Name = "gboxInRect"
        Me.gboxInRect.Size = New System.Drawing.Size(423, 246)
        Me.gboxInRect.TabIndex = 19
        Me.gboxInRect.TabStop = False
        Me.gboxInRect.Text = "Input Capture Rectangle"
        '
        'lblInExplain
        '
        Me.lblInExplain.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInExplain.Location = New System.Drawing.Point(6, 25)
        Me.lblInExplain.Name = "lblInExplain"
        Me.lblInExplain.Size = New System.Drawing.Size(401, 63)
        Me.lblInExplain.TabIndex = 19
        Me.lblInExplain.Text = "The Input Capture Rectangle defines the area on the Surface Canvas that is sample" & _
            "d for this section. It does NOT have to be the entire Surface Canvas it can be c" & _
            "ustomized to the user’s desire."
        '
        'txtInRecPosX
        '
        Me.txtInRecPosX.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtInRecPosX.Location = New System.Drawing.Point(270, 129)
        Me.txtInRecPosX.Name = "txtInRecPosX"
        Me.txtInRecPosX.Size = New System.Drawing.Size(53, 22)
        Me.txtInRecPosX.TabIndex = 8
        '
        'lblInPix
        '
        Me.lblInPix.AutoSize = True
        Me.lblInPix.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInPix.Location = New System.Drawing.Point(135, 112)
        Me.lblInPix.Name = "lblInPix"
        Me.lblInPix.Size = New System.Drawing.Size(131, 14)
        Me.lblInPix.TabIndex = 18
        Me.lblInPix.Text = "All Values are in Pixels..."
        '
        'lblSectionInX
        '
        Me.lblSectionInX.AutoSize = True
        Me.lblSectionInX.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblSectionInX.Location = New System.Drawing.Point(46, 135)
        Me.lblSectionInX.Name = "lblSectionInX"
        Me.lblSectionInX.Size = New System.Drawing.Size(208, 16)
        Me.lblSectionInX.TabIndex = 9
        Me.lblSectionInX.Text = "Section Input Rectangle Position X"
        '
        'lblSectionInHeight
        '
        Me.lblSectionInHeight.AutoSize = True
        Me.lblSectionInHeight.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblSectionInHeight.Location = New System.Drawing.Point(46, 205)
        Me.lblSectionInHeight.Name = "lblSectionInHeight"
        Me.lblSectionInHeight.Size = New System.Drawing.Size(187, 16)
        Me.lblSectionInHeight.TabIndex = 17
        Me.lblSectionInHeight.Text = "Section Input Rectangle Height"
        '
        'txtInRecPosY
        '
        Me.txtInRecPosY.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtInRecPosY.Location = New System.Drawing.Point(270, 153)
        Me.txtInRecPosY.Name = "txtInRecPosY"
        Me.txtInRecPosY.Size = New System.Drawing.Size(53, 22)
        Me.txtInRecPosY.TabIndex = 12
        '
        'txtInRecHeight
        '
        Me.txtInRecHeight.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtInRecHeight.Location = New System.Drawing.Point(270, 201)
        Me.txtInRecHeight.Name = "txtInRecHeight"
        Me.txtInRecHeight.Size = New System.Drawing.Size(53, 22)
        Me.txtInRecHeight.TabIndex = 16
        '
        'lblSectionInY
        '
        Me.lblSectionInY.AutoSize = True
        Me.lblSectionInY.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblSectionInY.Location = New System.Drawing.Point(46, 158)
        Me.lblSectionInY.Name = "lblSectionInY"
        Me.lblSectionInY.Size = New System.Drawing.Size(210, 16)
        Me.lblSectionInY.TabIndex = 13
        Me.lblSectionInY.Text = "Section Input Rectangle Position Y"
        '
        'lblSectionInWidth
        '
        Me.lblSectionInWidth.AutoSize = True
        Me.lblSectionInWidth.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblSectionInWidth.Location = New System.Drawing.Point(46, 183)
        Me.lblSectionInWidth.Name = "lblSectionInWidth"
        Me.lblSectionInWidth.Size = New System.Drawing.Size(184, 16)
        Me.lblSectionInWidth.TabIndex = 15
        Me.lblSectionInWidth.Text = "Section Input Rectangle Width"
        '
        'txtInRecWidth
        '
        Me.txtInRecWidth.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtInRecWidth.Location = New System.Drawing.Point(270, 177)
        Me.txtInRecWidth.Name = "txtInRecWidth"
        Me.txtInRecWidth.Size = New System.Drawing.Size(53, 22)
        Me.txtInRecWidth.TabIndex = 14
        '
        'txtSectionName
        '
        Me.txtSectionName.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSectionName.Location = New System.Drawing.Point(109, 23)
        Me.txtSectionName.Name = "txtSectionName"
        Me.txtSectionName.Size = New System.Drawing.Size(123, 22)
        Me.txtSectionName.TabIndex = 7
        '
        'lblSectionName
        '
        Me.lblSectionName.AutoSize = True
        Me.lblSectionName.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSectionName.Location = New System.Drawing.Point(14, 26)
        Me.lblSectionName.Name = "lblSectionName"
        Me.lblSectionName.Size = New System.Drawing.Size(90, 16)
        Me.lblSectionName.TabIndex = 6
        Me.lblSectionName.Text = "Section Name"
        '
        'btnSaveFile
        '
        Me.btnSaveFile.BackgroundImage = My.Resources.Resources.Knob_Valid_Green
        Me.btnSaveFile.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnSaveFile.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.btnSaveFile.FlatAppearance.BorderSize = 0
        Me.btnSaveFile.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSaveFile.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSaveFile.ForeColor = System.Drawing.Color.White
        Me.btnSaveFile.Location = New System.Drawing.Point(1035, 590)
        Me.btnSaveFile.Name = "btnSaveFile"
        Me.btnSaveFile.Size = New System.Drawing.Size(81, 35)
        Me.btnSaveFile.TabIndex = 16
        Me.btnSaveFile.Text = "Save"
        Me.btnSaveFile.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSaveFile.UseVisualStyleBackColor = True
        '
        'btnExit
        '
        Me.btnExit.BackgroundImage = My.Resources.Resources.Knob_Cancel
        Me.btnExit.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnExit.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.btnExit.FlatAppearance.BorderSize = 0
        Me.btnExit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnExit.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExit.ForeColor = System.Drawing.Color.White
        Me.btnExit.Location = New System.Drawing.Point(1153, 590)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(70, 35)
        Me.btnExit.TabIndex = 17
        Me.btnExit.Text = "Exit"
        Me.btnExit.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'btnCreateBackupLayout
        '
        Me.btnCreateBackupLayout.BackgroundImage = My.Resources.Resources.Knob_Valid_Green
        Me.btnCreateBackupLayout.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnCreateBackupLayout.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.btnCreateBackupLayout.FlatAppearance.BorderSize = 0
        Me.btnCreateBackupLayout.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCreateBackupLayout.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCreateBackupLayout.ForeColor = System.Drawing.Color.White
        Me.btnCreateBackupLayout.Location = New System.Drawing.Point(521, 590)
        Me.btnCreateBackupLayout.Name = "btnCreateBackupLayout"
        Me.btnCreateBackupLayout.Size = New System.Drawing.Size(185, 35)
        Me.btnCreateBackupLayout.TabIndex = 18
        Me.btnCreateBackupLayout.Text = "Create Backup Layout"
        Me.btnCreateBackupLayout.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCreateBackupLayout.UseVisualStyleBackColor = True
        '
        'frm3DSurfaces
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1245, 637)
        Me.Controls.Add(Me.btnCreateBackupLayout)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnSaveFile)
        Me.Controls.Add(Me.gboxSection)
        Me.Controls.Add(Me.gboxSurface)
        Me.Controls.Add(Me.tvSurfaces)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm3DSurfaces"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Playout Zones"
        Me.gboxSurface.ResumeLayout(False)
        Me.gboxSurface.PerformLayout()
        Me.gboxSurfaceOpt.ResumeLayout(False)
        Me.gboxSurfaceOpt.PerformLayout()
        Me.gboxSection.ResumeLayout(False)
        Me.gboxSection.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.gboxInRect.ResumeLayout(False)
        Me.gboxInRect.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tvSurfaces As System.Windows.Forms.TreeView
    Friend WithEvents gboxSurface As System.Windows.Forms.GroupBox
    Friend WithEvents gboxSection As System.Windows.Forms.GroupBox
    Friend WithEvents txtSurfaceName As System.Windows.Forms.TextBox
    Friend WithEvents lblSurfaceName As System.Windows.Forms.Label
    Friend WithEvents lblSurfaceHeight As System.Windows.Forms.Label
    Friend WithEvents txtSurfaceHeight As System.Windows.Forms.TextBox
    Friend WithEvents lblSurfaceWidth As System.Windows.Forms.Label
    Friend WithEvents txtSurfaceWidth As System.Windows.Forms.TextBox
    Friend WithEvents chkLiveVideo As System.Windows.Forms.CheckBox
    Friend WithEvents txtSurfaceBGColor As System.Windows.Forms.TextBox
    Friend WithEvents lblSurfaceBGColor As System.Windows.Forms.Label
    Friend WithEvents lblSectionInHeight As System.Windows.Forms.Label
    Friend WithEvents txtInRecHeight As System.Windows.Forms.TextBox
    Friend WithEvents lblSectionInWidth As System.Windows.Forms.Label
    Friend WithEvents txtInRecWidth As System.Windows.Forms.TextBox
    Friend WithEvents lblSectionInY As System.Windows.Forms.Label
    Friend WithEvents txtInRecPosY As System.Windows.Forms.TextBox
    Friend WithEvents lblSectionInX As System.Windows.Forms.Label
    Friend WithEvents txtInRecPosX As System.Windows.Forms.TextBox
    Friend WithEvents txtSectionName As System.Windows.Forms.TextBox
    Friend WithEvents lblSectionName As System.Windows.Forms.Label
    Friend WithEvents lblInExplain As System.Windows.Forms.Label
    Friend WithEvents gboxInRect As System.Windows.Forms.GroupBox
    Friend WithEvents lblInPix As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtOutRecPosX As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblSectionOutX As System.Windows.Forms.Label
    Friend WithEvents lblSectionOutHeight As System.Windows.Forms.Label
    Friend WithEvents txtOutRecPosY As System.Windows.Forms.TextBox
    Friend WithEvents txtOutRecHeight As System.Windows.Forms.TextBox
    Friend WithEvents lblSectionOutY As System.Windows.Forms.Label
    Friend WithEvents lblSectionOutWidth As System.Windows.Forms.Label
    Friend WithEvents txtOutRecWidth As System.Windows.Forms.TextBox
    Friend WithEvents btnSaveFile As System.Windows.Forms.Button
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents btnAddNewSurface As System.Windows.Forms.Button
    Friend WithEvents btnUpdateSurface As System.Windows.Forms.Button
    Friend WithEvents btnDeleteSurface As System.Windows.Forms.Button
    Friend WithEvents btnDeleteSection As System.Windows.Forms.Button
    Friend WithEvents btnUpdateSection As System.Windows.Forms.Button
    Friend WithEvents btnAddNewSection As System.Windows.Forms.Button
    Friend WithEvents chkBGResize As System.Windows.Forms.CheckBox
    Friend WithEvents cbox_scaler As System.Windows.Forms.ComboBox
    Friend WithEvents gboxSurfaceOpt As System.Windows.Forms.GroupBox
    Friend WithEvents txtScalerCom As System.Windows.Forms.TextBox
    Friend WithEvents lblScalerCom As System.Windows.Forms.Label
    Friend WithEvents lblScaler As System.Windows.Forms.Label
    Friend WithEvents lblTargetMonitorDesc As System.Windows.Forms.Label
    Friend WithEvents chkLiveVideoStretch As System.Windows.Forms.CheckBox
    Friend WithEvents btnCreateBackupLayout As System.Windows.Forms.Button
    Friend WithEvents chkLiveVideoDeInterlace As System.Windows.Forms.CheckBox
    Friend WithEvents cbox_RenderDevices As System.Windows.Forms.ComboBox
End Class
