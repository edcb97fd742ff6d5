Partial Class frmTemplate
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.gbox_parent = New System.Windows.Forms.GroupBox()
        Me.pnl_Child = New IxmeVik.clsDblBuffPanel()
        Me.hsb_Pan = New System.Windows.Forms.HScrollBar()
        Me.vsb_Pan = New System.Windows.Forms.VScrollBar()
        Me.pnlToolBox = New System.Windows.Forms.Panel()
        Me.lblAddNew = New System.Windows.Forms.Label()
        Me.btnAddTxt = New System.Windows.Forms.Button()
        Me.btnAddPic = New System.Windows.Forms.Button()
        Me.btnData = New System.Windows.Forms.Button()
        Me.tab_Data = New System.Windows.Forms.TabControl()
        Me.tab_RTD1 = New System.Windows.Forms.TabPage()
        Me.cbox_Data1 = New System.Windows.Forms.ComboBox()
        Me.btnAddDynamicText1 = New System.Windows.Forms.Button()
        Me.tab_RTD2 = New System.Windows.Forms.TabPage()
        Me.cbox_Data2 = New System.Windows.Forms.ComboBox()
        Me.btnAddDynamicText2 = New System.Windows.Forms.Button()
        Me.tab_StatCrew = New System.Windows.Forms.TabPage()
        Me.cbox_SCFields = New System.Windows.Forms.ComboBox()
        Me.btnAddStatCrewObj = New System.Windows.Forms.Button()
        Me.lblAddPlayerPic = New System.Windows.Forms.Label()
        Me.btnAddStatCrewPlayerHeadshot_HOME = New System.Windows.Forms.Button()
        Me.btnAddStatCrewPlayerHeadshot_GUEST = New System.Windows.Forms.Button()
        Me.tab_StatCrew2 = New System.Windows.Forms.TabPage()
        Me.cbox_SCFields2 = New System.Windows.Forms.ComboBox()
        Me.btnAddStatCrewObj2 = New System.Windows.Forms.Button()
        Me.tp_UsrVBLs = New System.Windows.Forms.TabPage()
        Me.cbox_UsrVbls = New System.Windows.Forms.ComboBox()
        Me.btnAddUsrVBL = New System.Windows.Forms.Button()
        Me.tab_DateTime = New System.Windows.Forms.TabPage()
        Me.cbox_DateTime = New System.Windows.Forms.ComboBox()
        Me.btnAddDateTime = New System.Windows.Forms.Button()
        Me.lblDateHelp = New System.Windows.Forms.Label()
        Me.dgvGfxObjs = New System.Windows.Forms.DataGridView()
        Me.colObjectName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colVisible = New System.Windows.Forms.DataGridViewImageColumn()
        Me.colRule = New System.Windows.Forms.DataGridViewImageColumn()
        Me.gbox_Zoom = New System.Windows.Forms.GroupBox()
        Me.btnZoomOut = New System.Windows.Forms.Button()
        Me.cbox_ZoomLevels = New System.Windows.Forms.ComboBox()
        Me.btnZoomIn = New System.Windows.Forms.Button()
        Me.chkShowAlignGrid = New System.Windows.Forms.CheckBox()
        Me.chkApplyRulesInEditor = New System.Windows.Forms.CheckBox()
        Me.gbx_Thumb = New System.Windows.Forms.GroupBox()
        Me.pbxThumbNail = New System.Windows.Forms.PictureBox()
        Me.btnCaptureThumbnail = New System.Windows.Forms.Button()
        Me.btnResetThumbnail = New System.Windows.Forms.Button()
        Me.lblCNTRLMove = New System.Windows.Forms.Label()
        Me.gbox_properties = New System.Windows.Forms.GroupBox()
        Me.lblObjName = New System.Windows.Forms.Label()
        Me.txtObjName = New System.Windows.Forms.TextBox()
        Me.lblPositionDesc = New System.Windows.Forms.Label()
        Me.btnUpdateGfxObj = New System.Windows.Forms.Button()
        Me.chkUpdateAll = New System.Windows.Forms.CheckBox()
        Me.gbox_textProp = New System.Windows.Forms.GroupBox()
        Me.lblTextValue = New System.Windows.Forms.Label()
        Me.txtTextValue = New System.Windows.Forms.TextBox()
        Me.txtFont = New System.Windows.Forms.TextBox()
        Me.btnShowFontDia = New System.Windows.Forms.Button()
        Me.lblAlign = New System.Windows.Forms.Label()
        Me.cbox_TextAlign = New System.Windows.Forms.ComboBox()
        Me.chkDropShadow = New System.Windows.Forms.CheckBox()
        Me.chkWordWrap = New System.Windows.Forms.CheckBox()
        Me.chkForceUpper = New System.Windows.Forms.CheckBox()
        Me.gbox_TextColor = New System.Windows.Forms.GroupBox()
        Me.picTextColor = New System.Windows.Forms.PictureBox()
        Me.picTextColor2 = New System.Windows.Forms.PictureBox()
        Me.picTextStrokeColor = New System.Windows.Forms.PictureBox()
        Me.gbox_ImgProp = New System.Windows.Forms.GroupBox()
        Me.lblImgWidth = New System.Windows.Forms.Label()
        Me.txtImgWidth = New System.Windows.Forms.TextBox()
        Me.txtImgHeight = New System.Windows.Forms.TextBox()
        Me.cbox_Aspect = New System.Windows.Forms.ComboBox()
        Me.hscrlImgSize = New System.Windows.Forms.HScrollBar()
        Me.gbox_trans = New System.Windows.Forms.GroupBox()
        Me.lblShow = New System.Windows.Forms.Label()
        Me.cbox_Show = New System.Windows.Forms.ComboBox()
        Me.lblRemove = New System.Windows.Forms.Label()
        Me.cbox_Remove = New System.Windows.Forms.ComboBox()
        Me.gbox_WallPaper = New System.Windows.Forms.GroupBox()
        Me.picTextFillColor = New System.Windows.Forms.PictureBox()
        Me.btnSetWallPaper = New System.Windows.Forms.Button()
        Me.lblWallpaperPathDesc = New System.Windows.Forms.Label()
        Me.gbox_IntroVid = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnAddIntroVid = New System.Windows.Forms.Button()
        Me.lblIntroVideoPathDesc = New System.Windows.Forms.Label()
        Me.gbxScalerPreset = New System.Windows.Forms.GroupBox()
        Me.lblScalerPresetDesc = New System.Windows.Forms.Label()
        Me.txtScalerPreset = New System.Windows.Forms.TextBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnSaveAs = New System.Windows.Forms.Button()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.myContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.myFontDialog = New System.Windows.Forms.FontDialog()
        Me.myOpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.mySaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.myColorDialog = New System.Windows.Forms.ColorDialog()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditRulesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnimatedPNGOptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MoveToTopToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MoveUpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MoveDownToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResizeFullScreenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AlignLeftEdgesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AlignTopEdgesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AlignCentersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DistributeVerticallyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.gbox_parent.SuspendLayout()
        Me.pnlToolBox.SuspendLayout()
        Me.tab_Data.SuspendLayout()
        Me.tab_RTD1.SuspendLayout()
        Me.tab_RTD2.SuspendLayout()
        Me.tab_StatCrew.SuspendLayout()
        Me.tab_StatCrew2.SuspendLayout()
        Me.tp_UsrVBLs.SuspendLayout()
        Me.tab_DateTime.SuspendLayout()
        Me.gbox_Zoom.SuspendLayout()
        Me.gbx_Thumb.SuspendLayout()
        Me.gbox_properties.SuspendLayout()
        Me.gbox_textProp.SuspendLayout()
        Me.gbox_TextColor.SuspendLayout()
        Me.gbox_ImgProp.SuspendLayout()
        Me.gbox_trans.SuspendLayout()
        Me.gbox_WallPaper.SuspendLayout()
        Me.gbox_IntroVid.SuspendLayout()
        Me.gbxScalerPreset.SuspendLayout()
        CType(Me.dgvGfxObjs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxThumbNail, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picTextColor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picTextColor2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picTextStrokeColor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picTextFillColor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.myContextMenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnl_Child
        '
        Me.pnl_Child.BackColor = System.Drawing.Color.Black
        Me.pnl_Child.Location = New System.Drawing.Point(41, 239)
        Me.pnl_Child.Size = New System.Drawing.Size(640, 360)
        Me.pnl_Child.Name = "pnl_Child"
        '
        'lblAddNew
        '
        Me.lblAddNew.AutoSize = True
        Me.lblAddNew.Location = New System.Drawing.Point(6, 11)
        Me.lblAddNew.Text = "Add:"
        Me.lblAddNew.Name = "lblAddNew"
        '
        'btnAddTxt
        '
        Me.btnAddTxt.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddTxt.Location = New System.Drawing.Point(44, 4)
        Me.btnAddTxt.Size = New System.Drawing.Size(64, 28)
        Me.btnAddTxt.Text = "Text"
        Me.btnAddTxt.UseVisualStyleBackColor = False
        Me.btnAddTxt.Name = "btnAddTxt"
        '
        'btnAddPic
        '
        Me.btnAddPic.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddPic.Location = New System.Drawing.Point(112, 4)
        Me.btnAddPic.Size = New System.Drawing.Size(64, 28)
        Me.btnAddPic.Text = "Image"
        Me.btnAddPic.UseVisualStyleBackColor = False
        Me.btnAddPic.Name = "btnAddPic"
        '
        'btnData
        '
        Me.btnData.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnData.Location = New System.Drawing.Point(180, 4)
        Me.btnData.Size = New System.Drawing.Size(70, 28)
        Me.btnData.Text = "Data..."
        Me.btnData.UseVisualStyleBackColor = False
        Me.btnData.Name = "btnData"
        '
        'tab_Data
        '
        Me.tab_Data.Controls.Add(Me.tab_RTD1)
        Me.tab_Data.Controls.Add(Me.tab_RTD2)
        Me.tab_Data.Controls.Add(Me.tab_StatCrew)
        Me.tab_Data.Controls.Add(Me.tab_StatCrew2)
        Me.tab_Data.Controls.Add(Me.tp_UsrVBLs)
        Me.tab_Data.Controls.Add(Me.tab_DateTime)
        Me.tab_Data.Location = New System.Drawing.Point(6, 36)
        Me.tab_Data.SelectedIndex = 0
        Me.tab_Data.Size = New System.Drawing.Size(244, 70)
        Me.tab_Data.Visible = False
        Me.tab_Data.Name = "tab_Data"
        '
        'tab_RTD1
        '
        Me.tab_RTD1.Controls.Add(Me.cbox_Data1)
        Me.tab_RTD1.Controls.Add(Me.btnAddDynamicText1)
        Me.tab_RTD1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tab_RTD1.Location = New System.Drawing.Point(4, 22)
        Me.tab_RTD1.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_RTD1.Size = New System.Drawing.Size(236, 44)
        Me.tab_RTD1.Text = "RTD #1"
        Me.tab_RTD1.Name = "tab_RTD1"
        '
        'cbox_Data1
        '
        Me.cbox_Data1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbox_Data1.ForeColor = System.Drawing.Color.White
        Me.cbox_Data1.FormattingEnabled = True
        Me.cbox_Data1.Location = New System.Drawing.Point(3, 6)
        Me.cbox_Data1.Size = New System.Drawing.Size(196, 21)
        Me.cbox_Data1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbox_Data1.Name = "cbox_Data1"
        '
        'btnAddDynamicText1
        '
        Me.btnAddDynamicText1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddDynamicText1.Location = New System.Drawing.Point(205, 4)
        Me.btnAddDynamicText1.Size = New System.Drawing.Size(24, 24)
        Me.btnAddDynamicText1.Text = "+"
        Me.btnAddDynamicText1.UseVisualStyleBackColor = False
        Me.btnAddDynamicText1.Name = "btnAddDynamicText1"
        '
        'tab_RTD2
        '
        Me.tab_RTD2.Controls.Add(Me.cbox_Data2)
        Me.tab_RTD2.Controls.Add(Me.btnAddDynamicText2)
        Me.tab_RTD2.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tab_RTD2.Location = New System.Drawing.Point(4, 22)
        Me.tab_RTD2.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_RTD2.Size = New System.Drawing.Size(236, 44)
        Me.tab_RTD2.Text = "RTD #2"
        Me.tab_RTD2.Name = "tab_RTD2"
        '
        'cbox_Data2
        '
        Me.cbox_Data2.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbox_Data2.ForeColor = System.Drawing.Color.White
        Me.cbox_Data2.FormattingEnabled = True
        Me.cbox_Data2.Location = New System.Drawing.Point(3, 6)
        Me.cbox_Data2.Size = New System.Drawing.Size(196, 21)
        Me.cbox_Data2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbox_Data2.Name = "cbox_Data2"
        '
        'btnAddDynamicText2
        '
        Me.btnAddDynamicText2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddDynamicText2.Location = New System.Drawing.Point(205, 4)
        Me.btnAddDynamicText2.Size = New System.Drawing.Size(24, 24)
        Me.btnAddDynamicText2.Text = "+"
        Me.btnAddDynamicText2.UseVisualStyleBackColor = False
        Me.btnAddDynamicText2.Name = "btnAddDynamicText2"
        '
        'tab_StatCrew
        '
        Me.tab_StatCrew.Controls.Add(Me.cbox_SCFields)
        Me.tab_StatCrew.Controls.Add(Me.btnAddStatCrewObj)
        Me.tab_StatCrew.Controls.Add(Me.lblAddPlayerPic)
        Me.tab_StatCrew.Controls.Add(Me.btnAddStatCrewPlayerHeadshot_HOME)
        Me.tab_StatCrew.Controls.Add(Me.btnAddStatCrewPlayerHeadshot_GUEST)
        Me.tab_StatCrew.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tab_StatCrew.Location = New System.Drawing.Point(4, 22)
        Me.tab_StatCrew.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_StatCrew.Size = New System.Drawing.Size(236, 44)
        Me.tab_StatCrew.Text = "XML Src #1"
        Me.tab_StatCrew.Name = "tab_StatCrew"
        '
        'cbox_SCFields
        '
        Me.cbox_SCFields.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbox_SCFields.ForeColor = System.Drawing.Color.White
        Me.cbox_SCFields.FormattingEnabled = True
        Me.cbox_SCFields.Location = New System.Drawing.Point(3, 6)
        Me.cbox_SCFields.Size = New System.Drawing.Size(196, 21)
        Me.cbox_SCFields.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbox_SCFields.Name = "cbox_SCFields"
        '
        'btnAddStatCrewObj
        '
        Me.btnAddStatCrewObj.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddStatCrewObj.Location = New System.Drawing.Point(205, 4)
        Me.btnAddStatCrewObj.Size = New System.Drawing.Size(24, 24)
        Me.btnAddStatCrewObj.Text = "+"
        Me.btnAddStatCrewObj.UseVisualStyleBackColor = False
        Me.btnAddStatCrewObj.Name = "btnAddStatCrewObj"
        '
        'lblAddPlayerPic
        '
        Me.lblAddPlayerPic.AutoSize = True
        Me.lblAddPlayerPic.Location = New System.Drawing.Point(3, 34)
        Me.lblAddPlayerPic.Text = "Add Player Image"
        Me.lblAddPlayerPic.Name = "lblAddPlayerPic"
        '
        'btnAddStatCrewPlayerHeadshot_HOME
        '
        Me.btnAddStatCrewPlayerHeadshot_HOME.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddStatCrewPlayerHeadshot_HOME.Location = New System.Drawing.Point(100, 30)
        Me.btnAddStatCrewPlayerHeadshot_HOME.Size = New System.Drawing.Size(60, 24)
        Me.btnAddStatCrewPlayerHeadshot_HOME.Text = "Home"
        Me.btnAddStatCrewPlayerHeadshot_HOME.UseVisualStyleBackColor = False
        Me.btnAddStatCrewPlayerHeadshot_HOME.Name = "btnAddStatCrewPlayerHeadshot_HOME"
        '
        'btnAddStatCrewPlayerHeadshot_GUEST
        '
        Me.btnAddStatCrewPlayerHeadshot_GUEST.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddStatCrewPlayerHeadshot_GUEST.Location = New System.Drawing.Point(166, 30)
        Me.btnAddStatCrewPlayerHeadshot_GUEST.Size = New System.Drawing.Size(60, 24)
        Me.btnAddStatCrewPlayerHeadshot_GUEST.Text = "Guest"
        Me.btnAddStatCrewPlayerHeadshot_GUEST.UseVisualStyleBackColor = False
        Me.btnAddStatCrewPlayerHeadshot_GUEST.Name = "btnAddStatCrewPlayerHeadshot_GUEST"
        '
        'tab_StatCrew2
        '
        Me.tab_StatCrew2.Controls.Add(Me.cbox_SCFields2)
        Me.tab_StatCrew2.Controls.Add(Me.btnAddStatCrewObj2)
        Me.tab_StatCrew2.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tab_StatCrew2.Location = New System.Drawing.Point(4, 22)
        Me.tab_StatCrew2.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_StatCrew2.Size = New System.Drawing.Size(236, 44)
        Me.tab_StatCrew2.Text = "XML Src #2"
        Me.tab_StatCrew2.Name = "tab_StatCrew2"
        '
        'cbox_SCFields2
        '
        Me.cbox_SCFields2.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbox_SCFields2.ForeColor = System.Drawing.Color.White
        Me.cbox_SCFields2.FormattingEnabled = True
        Me.cbox_SCFields2.Location = New System.Drawing.Point(3, 6)
        Me.cbox_SCFields2.Size = New System.Drawing.Size(196, 21)
        Me.cbox_SCFields2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbox_SCFields2.Name = "cbox_SCFields2"
        '
        'btnAddStatCrewObj2
        '
        Me.btnAddStatCrewObj2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddStatCrewObj2.Location = New System.Drawing.Point(205, 4)
        Me.btnAddStatCrewObj2.Size = New System.Drawing.Size(24, 24)
        Me.btnAddStatCrewObj2.Text = "+"
        Me.btnAddStatCrewObj2.UseVisualStyleBackColor = False
        Me.btnAddStatCrewObj2.Name = "btnAddStatCrewObj2"
        '
        'tp_UsrVBLs
        '
        Me.tp_UsrVBLs.Controls.Add(Me.cbox_UsrVbls)
        Me.tp_UsrVBLs.Controls.Add(Me.btnAddUsrVBL)
        Me.tp_UsrVBLs.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tp_UsrVBLs.Location = New System.Drawing.Point(4, 22)
        Me.tp_UsrVBLs.Padding = New System.Windows.Forms.Padding(3)
        Me.tp_UsrVBLs.Size = New System.Drawing.Size(236, 44)
        Me.tp_UsrVBLs.Text = "Other Sources"
        Me.tp_UsrVBLs.Name = "tp_UsrVBLs"
        '
        'cbox_UsrVbls
        '
        Me.cbox_UsrVbls.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbox_UsrVbls.ForeColor = System.Drawing.Color.White
        Me.cbox_UsrVbls.FormattingEnabled = True
        Me.cbox_UsrVbls.Location = New System.Drawing.Point(3, 6)
        Me.cbox_UsrVbls.Size = New System.Drawing.Size(196, 21)
        Me.cbox_UsrVbls.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbox_UsrVbls.Name = "cbox_UsrVbls"
        '
        'btnAddUsrVBL
        '
        Me.btnAddUsrVBL.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddUsrVBL.Location = New System.Drawing.Point(205, 4)
        Me.btnAddUsrVBL.Size = New System.Drawing.Size(24, 24)
        Me.btnAddUsrVBL.Text = "+"
        Me.btnAddUsrVBL.UseVisualStyleBackColor = False
        Me.btnAddUsrVBL.Name = "btnAddUsrVBL"
        '
        'tab_DateTime
        '
        Me.tab_DateTime.Controls.Add(Me.cbox_DateTime)
        Me.tab_DateTime.Controls.Add(Me.btnAddDateTime)
        Me.tab_DateTime.Controls.Add(Me.lblDateHelp)
        Me.tab_DateTime.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.tab_DateTime.Location = New System.Drawing.Point(4, 22)
        Me.tab_DateTime.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_DateTime.Size = New System.Drawing.Size(236, 44)
        Me.tab_DateTime.Text = "DateTime"
        Me.tab_DateTime.Name = "tab_DateTime"
        '
        'cbox_DateTime
        '
        Me.cbox_DateTime.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbox_DateTime.ForeColor = System.Drawing.Color.White
        Me.cbox_DateTime.FormattingEnabled = True
        Me.cbox_DateTime.Location = New System.Drawing.Point(3, 6)
        Me.cbox_DateTime.Size = New System.Drawing.Size(196, 21)
        Me.cbox_DateTime.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbox_DateTime.Name = "cbox_DateTime"
        '
        'btnAddDateTime
        '
        Me.btnAddDateTime.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddDateTime.Location = New System.Drawing.Point(205, 4)
        Me.btnAddDateTime.Size = New System.Drawing.Size(24, 24)
        Me.btnAddDateTime.Text = "+"
        Me.btnAddDateTime.UseVisualStyleBackColor = False
        Me.btnAddDateTime.Name = "btnAddDateTime"
        '
        'lblDateHelp
        '
        Me.lblDateHelp.AutoSize = True
        Me.lblDateHelp.Location = New System.Drawing.Point(3, 32)
        Me.lblDateHelp.Text = "Date & Time formats follow the system region settings"
        Me.lblDateHelp.Name = "lblDateHelp"
        '
        'dgvGfxObjs
        '
        Me.dgvGfxObjs.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colObjectName, Me.colVisible, Me.colRule})
        Me.dgvGfxObjs.AllowDrop = True
        Me.dgvGfxObjs.AllowUserToAddRows = False
        Me.dgvGfxObjs.AllowUserToDeleteRows = False
        Me.dgvGfxObjs.AllowUserToResizeRows = False
        Me.dgvGfxObjs.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvGfxObjs.Location = New System.Drawing.Point(6, 38)
        Me.dgvGfxObjs.MultiSelect = True
        Me.dgvGfxObjs.RowHeadersVisible = False
        Me.dgvGfxObjs.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvGfxObjs.Size = New System.Drawing.Size(244, 420)
        Me.dgvGfxObjs.Name = "dgvGfxObjs"
        '
        'colObjectName
        '
        Me.colObjectName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colObjectName.HeaderText = "Object"
        Me.colObjectName.ReadOnly = True
        Me.colObjectName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colObjectName.Name = "colObjectName"
        '
        'colVisible
        '
        Me.colVisible.HeaderText = "Vis"
        Me.colVisible.Width = 32
        Me.colVisible.Name = "colVisible"
        '
        'colRule
        '
        Me.colRule.HeaderText = "Rule"
        Me.colRule.ReadOnly = True
        Me.colRule.Width = 36
        Me.colRule.Name = "colRule"
        '
        'gbox_Zoom
        '
        Me.gbox_Zoom.Controls.Add(Me.btnZoomOut)
        Me.gbox_Zoom.Controls.Add(Me.cbox_ZoomLevels)
        Me.gbox_Zoom.Controls.Add(Me.btnZoomIn)
        Me.gbox_Zoom.Controls.Add(Me.chkShowAlignGrid)
        Me.gbox_Zoom.Controls.Add(Me.chkApplyRulesInEditor)
        Me.gbox_Zoom.ForeColor = System.Drawing.Color.White
        Me.gbox_Zoom.Location = New System.Drawing.Point(6, 464)
        Me.gbox_Zoom.Size = New System.Drawing.Size(244, 80)
        Me.gbox_Zoom.TabStop = False
        Me.gbox_Zoom.Text = "Zoom"
        Me.gbox_Zoom.Name = "gbox_Zoom"
        '
        'btnZoomOut
        '
        Me.btnZoomOut.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnZoomOut.Location = New System.Drawing.Point(6, 18)
        Me.btnZoomOut.Size = New System.Drawing.Size(28, 24)
        Me.btnZoomOut.Text = "-"
        Me.btnZoomOut.UseVisualStyleBackColor = False
        Me.btnZoomOut.Name = "btnZoomOut"
        '
        'cbox_ZoomLevels
        '
        Me.cbox_ZoomLevels.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbox_ZoomLevels.ForeColor = System.Drawing.Color.White
        Me.cbox_ZoomLevels.FormattingEnabled = True
        Me.cbox_ZoomLevels.Location = New System.Drawing.Point(38, 20)
        Me.cbox_ZoomLevels.Size = New System.Drawing.Size(72, 21)
        Me.cbox_ZoomLevels.Name = "cbox_ZoomLevels"
        Me.cbox_ZoomLevels.Items.AddRange(New Object() {"25", "50", "75", "100", "150", "200", "300", "400"})
        '
        'btnZoomIn
        '
        Me.btnZoomIn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnZoomIn.Location = New System.Drawing.Point(114, 18)
        Me.btnZoomIn.Size = New System.Drawing.Size(28, 24)
        Me.btnZoomIn.Text = "+"
        Me.btnZoomIn.UseVisualStyleBackColor = False
        Me.btnZoomIn.Name = "btnZoomIn"
        '
        'chkShowAlignGrid
        '
        Me.chkShowAlignGrid.AutoSize = True
        Me.chkShowAlignGrid.Location = New System.Drawing.Point(150, 22)
        Me.chkShowAlignGrid.Text = "Align Grid"
        Me.chkShowAlignGrid.UseVisualStyleBackColor = True
        Me.chkShowAlignGrid.Name = "chkShowAlignGrid"
        '
        'chkApplyRulesInEditor
        '
        Me.chkApplyRulesInEditor.AutoSize = True
        Me.chkApplyRulesInEditor.Location = New System.Drawing.Point(6, 52)
        Me.chkApplyRulesInEditor.Text = "Apply Rules in Editor"
        Me.chkApplyRulesInEditor.UseVisualStyleBackColor = True
        Me.chkApplyRulesInEditor.Name = "chkApplyRulesInEditor"
        '
        'gbx_Thumb
        '
        Me.gbx_Thumb.Controls.Add(Me.pbxThumbNail)
        Me.gbx_Thumb.Controls.Add(Me.btnCaptureThumbnail)
        Me.gbx_Thumb.Controls.Add(Me.btnResetThumbnail)
        Me.gbx_Thumb.ForeColor = System.Drawing.Color.White
        Me.gbx_Thumb.Location = New System.Drawing.Point(6, 550)
        Me.gbx_Thumb.Size = New System.Drawing.Size(244, 120)
        Me.gbx_Thumb.TabStop = False
        Me.gbx_Thumb.Text = "Thumbnail"
        Me.gbx_Thumb.Name = "gbx_Thumb"
        '
        'pbxThumbNail
        '
        Me.pbxThumbNail.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbxThumbNail.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pbxThumbNail.Location = New System.Drawing.Point(6, 20)
        Me.pbxThumbNail.Size = New System.Drawing.Size(90, 90)
        Me.pbxThumbNail.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbxThumbNail.TabStop = False
        Me.pbxThumbNail.Name = "pbxThumbNail"
        '
        'btnCaptureThumbnail
        '
        Me.btnCaptureThumbnail.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCaptureThumbnail.Location = New System.Drawing.Point(104, 20)
        Me.btnCaptureThumbnail.Size = New System.Drawing.Size(132, 28)
        Me.btnCaptureThumbnail.Text = "Capture"
        Me.btnCaptureThumbnail.UseVisualStyleBackColor = False
        Me.btnCaptureThumbnail.Name = "btnCaptureThumbnail"
        '
        'btnResetThumbnail
        '
        Me.btnResetThumbnail.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnResetThumbnail.Location = New System.Drawing.Point(104, 54)
        Me.btnResetThumbnail.Size = New System.Drawing.Size(132, 28)
        Me.btnResetThumbnail.Text = "Reset"
        Me.btnResetThumbnail.UseVisualStyleBackColor = False
        Me.btnResetThumbnail.Name = "btnResetThumbnail"
        '
        'lblCNTRLMove
        '
        Me.lblCNTRLMove.AutoSize = True
        Me.lblCNTRLMove.Location = New System.Drawing.Point(6, 676)
        Me.lblCNTRLMove.Text = "Arrow keys move the selection." & ControlChars.NewLine & "CTRL+Up/Down moves it in the list."
        Me.lblCNTRLMove.Name = "lblCNTRLMove"
        '
        'gbox_properties
        '
        Me.gbox_properties.Controls.Add(Me.lblObjName)
        Me.gbox_properties.Controls.Add(Me.txtObjName)
        Me.gbox_properties.Controls.Add(Me.lblPositionDesc)
        Me.gbox_properties.Controls.Add(Me.btnUpdateGfxObj)
        Me.gbox_properties.Controls.Add(Me.chkUpdateAll)
        Me.gbox_properties.Controls.Add(Me.gbox_textProp)
        Me.gbox_properties.Controls.Add(Me.gbox_ImgProp)
        Me.gbox_properties.Controls.Add(Me.gbox_trans)
        Me.gbox_properties.ForeColor = System.Drawing.Color.White
        Me.gbox_properties.Location = New System.Drawing.Point(258, 4)
        Me.gbox_properties.Size = New System.Drawing.Size(256, 470)
        Me.gbox_properties.TabStop = False
        Me.gbox_properties.Text = "Properties"
        Me.gbox_properties.Name = "gbox_properties"
        '
        'lblObjName
        '
        Me.lblObjName.AutoSize = True
        Me.lblObjName.Location = New System.Drawing.Point(6, 21)
        Me.lblObjName.Text = "Name:"
        Me.lblObjName.Name = "lblObjName"
        '
        'txtObjName
        '
        Me.txtObjName.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txtObjName.ForeColor = System.Drawing.Color.White
        Me.txtObjName.Location = New System.Drawing.Point(50, 18)
        Me.txtObjName.Size = New System.Drawing.Size(198, 20)
        Me.txtObjName.ReadOnly = True
        Me.txtObjName.Name = "txtObjName"
        '
        'lblPositionDesc
        '
        Me.lblPositionDesc.AutoSize = True
        Me.lblPositionDesc.Location = New System.Drawing.Point(6, 44)
        Me.lblPositionDesc.Text = "Position"
        Me.lblPositionDesc.Name = "lblPositionDesc"
        '
        'btnUpdateGfxObj
        '
        Me.btnUpdateGfxObj.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnUpdateGfxObj.Location = New System.Drawing.Point(6, 62)
        Me.btnUpdateGfxObj.Size = New System.Drawing.Size(80, 26)
        Me.btnUpdateGfxObj.Text = "Update"
        Me.btnUpdateGfxObj.UseVisualStyleBackColor = False
        Me.btnUpdateGfxObj.Name = "btnUpdateGfxObj"
        '
        'chkUpdateAll
        '
        Me.chkUpdateAll.AutoSize = True
        Me.chkUpdateAll.Location = New System.Drawing.Point(94, 67)
        Me.chkUpdateAll.Text = "Update All Text"
        Me.chkUpdateAll.UseVisualStyleBackColor = True
        Me.chkUpdateAll.Visible = False
        Me.chkUpdateAll.Name = "chkUpdateAll"
        '
        'gbox_textProp
        '
        Me.gbox_textProp.Controls.Add(Me.lblTextValue)
        Me.gbox_textProp.Controls.Add(Me.txtTextValue)
        Me.gbox_textProp.Controls.Add(Me.txtFont)
        Me.gbox_textProp.Controls.Add(Me.btnShowFontDia)
        Me.gbox_textProp.Controls.Add(Me.lblAlign)
        Me.gbox_textProp.Controls.Add(Me.cbox_TextAlign)
        Me.gbox_textProp.Controls.Add(Me.chkDropShadow)
        Me.gbox_textProp.Controls.Add(Me.chkWordWrap)
        Me.gbox_textProp.Controls.Add(Me.chkForceUpper)
        Me.gbox_textProp.Controls.Add(Me.gbox_TextColor)
        Me.gbox_textProp.ForeColor = System.Drawing.Color.White
        Me.gbox_textProp.Location = New System.Drawing.Point(6, 92)
        Me.gbox_textProp.Size = New System.Drawing.Size(244, 230)
        Me.gbox_textProp.TabStop = False
        Me.gbox_textProp.Text = "Text"
        Me.gbox_textProp.Name = "gbox_textProp"
        '
        'lblTextValue
        '
        Me.lblTextValue.AutoSize = True
        Me.lblTextValue.Location = New System.Drawing.Point(6, 21)
        Me.lblTextValue.Text = "Text:"
        Me.lblTextValue.Name = "lblTextValue"
        '
        'txtTextValue
        '
        Me.txtTextValue.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txtTextValue.ForeColor = System.Drawing.Color.White
        Me.txtTextValue.Location = New System.Drawing.Point(44, 18)
        Me.txtTextValue.Size = New System.Drawing.Size(194, 20)
        Me.txtTextValue.Name = "txtTextValue"
        '
        'txtFont
        '
        Me.txtFont.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txtFont.ForeColor = System.Drawing.Color.White
        Me.txtFont.Location = New System.Drawing.Point(6, 44)
        Me.txtFont.Size = New System.Drawing.Size(150, 20)
        Me.txtFont.Name = "txtFont"
        '
        'btnShowFontDia
        '
        Me.btnShowFontDia.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnShowFontDia.Location = New System.Drawing.Point(160, 42)
        Me.btnShowFontDia.Size = New System.Drawing.Size(78, 24)
        Me.btnShowFontDia.Text = "Font..."
        Me.btnShowFontDia.UseVisualStyleBackColor = False
        Me.btnShowFontDia.Name = "btnShowFontDia"
        '
        'lblAlign
        '
        Me.lblAlign.AutoSize = True
        Me.lblAlign.Location = New System.Drawing.Point(6, 73)
        Me.lblAlign.Text = "Align:"
        Me.lblAlign.Name = "lblAlign"
        '
        'cbox_TextAlign
        '
        Me.cbox_TextAlign.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbox_TextAlign.ForeColor = System.Drawing.Color.White
        Me.cbox_TextAlign.FormattingEnabled = True
        Me.cbox_TextAlign.Location = New System.Drawing.Point(50, 70)
        Me.cbox_TextAlign.Size = New System.Drawing.Size(110, 21)
        Me.cbox_TextAlign.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbox_TextAlign.Name = "cbox_TextAlign"
        Me.cbox_TextAlign.Items.AddRange(New Object() {"Left", "Center", "Right"})
        '
        'chkDropShadow
        '
        Me.chkDropShadow.AutoSize = True
        Me.chkDropShadow.Location = New System.Drawing.Point(6, 98)
        Me.chkDropShadow.Text = "Drop Shadow"
        Me.chkDropShadow.UseVisualStyleBackColor = True
        Me.chkDropShadow.Name = "chkDropShadow"
        '
        'chkWordWrap
        '
        Me.chkWordWrap.AutoSize = True
        Me.chkWordWrap.Location = New System.Drawing.Point(120, 98)
        Me.chkWordWrap.Text = "Word Wrap"
        Me.chkWordWrap.UseVisualStyleBackColor = True
        Me.chkWordWrap.Name = "chkWordWrap"
        '
        'chkForceUpper
        '
        Me.chkForceUpper.AutoSize = True
        Me.chkForceUpper.Location = New System.Drawing.Point(6, 122)
        Me.chkForceUpper.Text = "Upper Case"
        Me.chkForceUpper.UseVisualStyleBackColor = True
        Me.chkForceUpper.Name = "chkForceUpper"
        '
        'gbox_TextColor
        '
        Me.gbox_TextColor.Controls.Add(Me.picTextColor)
        Me.gbox_TextColor.Controls.Add(Me.picTextColor2)
        Me.gbox_TextColor.Controls.Add(Me.picTextStrokeColor)
        Me.gbox_TextColor.ForeColor = System.Drawing.Color.White
        Me.gbox_TextColor.Location = New System.Drawing.Point(6, 146)
        Me.gbox_TextColor.Size = New System.Drawing.Size(232, 76)
        Me.gbox_TextColor.TabStop = False
        Me.gbox_TextColor.Text = "Color 1 / Color 2 / Stroke"
        Me.gbox_TextColor.Name = "gbox_TextColor"
        '
        'picTextColor
        '
        Me.picTextColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picTextColor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picTextColor.Location = New System.Drawing.Point(10, 22)
        Me.picTextColor.Size = New System.Drawing.Size(40, 40)
        Me.picTextColor.TabStop = False
        Me.picTextColor.BackColor = System.Drawing.Color.White
        Me.picTextColor.Name = "picTextColor"
        '
        'picTextColor2
        '
        Me.picTextColor2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picTextColor2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picTextColor2.Location = New System.Drawing.Point(60, 22)
        Me.picTextColor2.Size = New System.Drawing.Size(40, 40)
        Me.picTextColor2.TabStop = False
        Me.picTextColor2.BackColor = System.Drawing.Color.White
        Me.picTextColor2.Name = "picTextColor2"
        '
        'picTextStrokeColor
        '
        Me.picTextStrokeColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picTextStrokeColor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picTextStrokeColor.Location = New System.Drawing.Point(110, 22)
        Me.picTextStrokeColor.Size = New System.Drawing.Size(40, 40)
        Me.picTextStrokeColor.TabStop = False
        Me.picTextStrokeColor.BackColor = System.Drawing.Color.Black
        Me.picTextStrokeColor.Name = "picTextStrokeColor"
        '
        'gbox_ImgProp
        '
        Me.gbox_ImgProp.Controls.Add(Me.lblImgWidth)
        Me.gbox_ImgProp.Controls.Add(Me.txtImgWidth)
        Me.gbox_ImgProp.Controls.Add(Me.txtImgHeight)
        Me.gbox_ImgProp.Controls.Add(Me.cbox_Aspect)
        Me.gbox_ImgProp.Controls.Add(Me.hscrlImgSize)
        Me.gbox_ImgProp.ForeColor = System.Drawing.Color.White
        Me.gbox_ImgProp.Location = New System.Drawing.Point(6, 326)
        Me.gbox_ImgProp.Size = New System.Drawing.Size(244, 100)
        Me.gbox_ImgProp.TabStop = False
        Me.gbox_ImgProp.Text = "Size"
        Me.gbox_ImgProp.Name = "gbox_ImgProp"
        '
        'lblImgWidth
        '
        Me.lblImgWidth.AutoSize = True
        Me.lblImgWidth.Location = New System.Drawing.Point(6, 22)
        Me.lblImgWidth.Text = "W / H:"
        Me.lblImgWidth.Name = "lblImgWidth"
        '
        'txtImgWidth
        '
        Me.txtImgWidth.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txtImgWidth.ForeColor = System.Drawing.Color.White
        Me.txtImgWidth.Location = New System.Drawing.Point(54, 19)
        Me.txtImgWidth.Size = New System.Drawing.Size(60, 20)
        Me.txtImgWidth.Name = "txtImgWidth"
        '
        'txtImgHeight
        '
        Me.txtImgHeight.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txtImgHeight.ForeColor = System.Drawing.Color.White
        Me.txtImgHeight.Location = New System.Drawing.Point(120, 19)
        Me.txtImgHeight.Size = New System.Drawing.Size(60, 20)
        Me.txtImgHeight.Name = "txtImgHeight"
        '
        'cbox_Aspect
        '
        Me.cbox_Aspect.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbox_Aspect.ForeColor = System.Drawing.Color.White
        Me.cbox_Aspect.FormattingEnabled = True
        Me.cbox_Aspect.Location = New System.Drawing.Point(6, 46)
        Me.cbox_Aspect.Size = New System.Drawing.Size(174, 21)
        Me.cbox_Aspect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbox_Aspect.Name = "cbox_Aspect"
        Me.cbox_Aspect.Items.AddRange(New Object() {"Independent", "Zoom Current", "Zoom Original", "Lock to 4:3", "Lock to 16:9", "Custom", "FullScreen"})
        '
        'hscrlImgSize
        '
        Me.hscrlImgSize.Location = New System.Drawing.Point(6, 74)
        Me.hscrlImgSize.Maximum = 200
        Me.hscrlImgSize.Size = New System.Drawing.Size(232, 17)
        Me.hscrlImgSize.Value = 100
        Me.hscrlImgSize.Name = "hscrlImgSize"
        '
        'gbox_trans
        '
        Me.gbox_trans.Controls.Add(Me.lblShow)
        Me.gbox_trans.Controls.Add(Me.cbox_Show)
        Me.gbox_trans.Controls.Add(Me.lblRemove)
        Me.gbox_trans.Controls.Add(Me.cbox_Remove)
        Me.gbox_trans.ForeColor = System.Drawing.Color.White
        Me.gbox_trans.Location = New System.Drawing.Point(6, 430)
        Me.gbox_trans.Size = New System.Drawing.Size(244, 34)
        Me.gbox_trans.TabStop = False
        Me.gbox_trans.Text = "Transitions"
        Me.gbox_trans.Visible = False
        Me.gbox_trans.Name = "gbox_trans"
        '
        'lblShow
        '
        Me.lblShow.AutoSize = True
        Me.lblShow.Location = New System.Drawing.Point(6, 14)
        Me.lblShow.Text = "Show:"
        Me.lblShow.Name = "lblShow"
        '
        'cbox_Show
        '
        Me.cbox_Show.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbox_Show.ForeColor = System.Drawing.Color.White
        Me.cbox_Show.FormattingEnabled = True
        Me.cbox_Show.Location = New System.Drawing.Point(44, 10)
        Me.cbox_Show.Size = New System.Drawing.Size(72, 21)
        Me.cbox_Show.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbox_Show.Name = "cbox_Show"
        '
        'lblRemove
        '
        Me.lblRemove.AutoSize = True
        Me.lblRemove.Location = New System.Drawing.Point(122, 14)
        Me.lblRemove.Text = "Remove:"
        Me.lblRemove.Name = "lblRemove"
        '
        'cbox_Remove
        '
        Me.cbox_Remove.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cbox_Remove.ForeColor = System.Drawing.Color.White
        Me.cbox_Remove.FormattingEnabled = True
        Me.cbox_Remove.Location = New System.Drawing.Point(174, 10)
        Me.cbox_Remove.Size = New System.Drawing.Size(64, 21)
        Me.cbox_Remove.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbox_Remove.Name = "cbox_Remove"
        '
        'gbox_WallPaper
        '
        Me.gbox_WallPaper.Controls.Add(Me.picTextFillColor)
        Me.gbox_WallPaper.Controls.Add(Me.btnSetWallPaper)
        Me.gbox_WallPaper.Controls.Add(Me.lblWallpaperPathDesc)
        Me.gbox_WallPaper.ForeColor = System.Drawing.Color.White
        Me.gbox_WallPaper.Location = New System.Drawing.Point(258, 480)
        Me.gbox_WallPaper.Size = New System.Drawing.Size(256, 56)
        Me.gbox_WallPaper.TabStop = False
        Me.gbox_WallPaper.Text = "Canvas Color / Wallpaper"
        Me.gbox_WallPaper.Name = "gbox_WallPaper"
        '
        'picTextFillColor
        '
        Me.picTextFillColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picTextFillColor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picTextFillColor.Location = New System.Drawing.Point(8, 20)
        Me.picTextFillColor.Size = New System.Drawing.Size(28, 26)
        Me.picTextFillColor.TabStop = False
        Me.picTextFillColor.BackColor = System.Drawing.Color.Black
        Me.picTextFillColor.Name = "picTextFillColor"
        '
        'btnSetWallPaper
        '
        Me.btnSetWallPaper.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSetWallPaper.Location = New System.Drawing.Point(42, 20)
        Me.btnSetWallPaper.Size = New System.Drawing.Size(40, 26)
        Me.btnSetWallPaper.Text = "..."
        Me.btnSetWallPaper.UseVisualStyleBackColor = False
        Me.btnSetWallPaper.Name = "btnSetWallPaper"
        '
        'lblWallpaperPathDesc
        '
        Me.lblWallpaperPathDesc.AutoSize = False
        Me.lblWallpaperPathDesc.Location = New System.Drawing.Point(88, 26)
        Me.lblWallpaperPathDesc.Text = ""
        Me.lblWallpaperPathDesc.AutoEllipsis = True
        Me.lblWallpaperPathDesc.Size = New System.Drawing.Size(160, 16)
        Me.lblWallpaperPathDesc.Name = "lblWallpaperPathDesc"
        '
        'gbox_IntroVid
        '
        Me.gbox_IntroVid.Controls.Add(Me.Label1)
        Me.gbox_IntroVid.Controls.Add(Me.btnAddIntroVid)
        Me.gbox_IntroVid.Controls.Add(Me.lblIntroVideoPathDesc)
        Me.gbox_IntroVid.ForeColor = System.Drawing.Color.White
        Me.gbox_IntroVid.Location = New System.Drawing.Point(258, 540)
        Me.gbox_IntroVid.Size = New System.Drawing.Size(256, 56)
        Me.gbox_IntroVid.TabStop = False
        Me.gbox_IntroVid.Text = "Intro Video"
        Me.gbox_IntroVid.Name = "gbox_IntroVid"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 26)
        Me.Label1.Text = "File:"
        Me.Label1.Name = "Label1"
        '
        'btnAddIntroVid
        '
        Me.btnAddIntroVid.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddIntroVid.Location = New System.Drawing.Point(42, 20)
        Me.btnAddIntroVid.Size = New System.Drawing.Size(40, 26)
        Me.btnAddIntroVid.Text = "..."
        Me.btnAddIntroVid.UseVisualStyleBackColor = False
        Me.btnAddIntroVid.Name = "btnAddIntroVid"
        '
        'lblIntroVideoPathDesc
        '
        Me.lblIntroVideoPathDesc.AutoSize = False
        Me.lblIntroVideoPathDesc.Location = New System.Drawing.Point(88, 26)
        Me.lblIntroVideoPathDesc.Text = ""
        Me.lblIntroVideoPathDesc.AutoEllipsis = True
        Me.lblIntroVideoPathDesc.Size = New System.Drawing.Size(160, 16)
        Me.lblIntroVideoPathDesc.Name = "lblIntroVideoPathDesc"
        '
        'gbxScalerPreset
        '
        Me.gbxScalerPreset.Controls.Add(Me.lblScalerPresetDesc)
        Me.gbxScalerPreset.Controls.Add(Me.txtScalerPreset)
        Me.gbxScalerPreset.ForeColor = System.Drawing.Color.White
        Me.gbxScalerPreset.Location = New System.Drawing.Point(258, 600)
        Me.gbxScalerPreset.Size = New System.Drawing.Size(256, 50)
        Me.gbxScalerPreset.TabStop = False
        Me.gbxScalerPreset.Text = "External Scaler"
        Me.gbxScalerPreset.Name = "gbxScalerPreset"
        '
        'lblScalerPresetDesc
        '
        Me.lblScalerPresetDesc.AutoSize = True
        Me.lblScalerPresetDesc.Location = New System.Drawing.Point(6, 22)
        Me.lblScalerPresetDesc.Text = "Preset:"
        Me.lblScalerPresetDesc.Name = "lblScalerPresetDesc"
        '
        'txtScalerPreset
        '
        Me.txtScalerPreset.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txtScalerPreset.ForeColor = System.Drawing.Color.White
        Me.txtScalerPreset.Location = New System.Drawing.Point(58, 19)
        Me.txtScalerPreset.Size = New System.Drawing.Size(190, 20)
        Me.txtScalerPreset.Name = "txtScalerPreset"
        '
        'btnSave
        '
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.Location = New System.Drawing.Point(258, 824)
        Me.btnSave.Size = New System.Drawing.Size(80, 32)
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = False
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Name = "btnSave"
        '
        'btnSaveAs
        '
        Me.btnSaveAs.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSaveAs.Location = New System.Drawing.Point(344, 824)
        Me.btnSaveAs.Size = New System.Drawing.Size(80, 32)
        Me.btnSaveAs.Text = "Save As"
        Me.btnSaveAs.UseVisualStyleBackColor = False
        Me.btnSaveAs.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSaveAs.Name = "btnSaveAs"
        '
        'btnExit
        '
        Me.btnExit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnExit.Location = New System.Drawing.Point(430, 824)
        Me.btnExit.Size = New System.Drawing.Size(80, 32)
        Me.btnExit.Text = "Exit"
        Me.btnExit.UseVisualStyleBackColor = False
        Me.btnExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnExit.Name = "btnExit"
        '
        'gbox_parent
        '
        Me.gbox_parent.Controls.Add(Me.pnl_Child)
        Me.gbox_parent.ForeColor = System.Drawing.Color.White
        Me.gbox_parent.Location = New System.Drawing.Point(0, 0)
        Me.gbox_parent.Size = New System.Drawing.Size(722, 838)
        Me.gbox_parent.TabStop = False
        Me.gbox_parent.Text = ""
        Me.gbox_parent.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.gbox_parent.Name = "gbox_parent"
        '
        'hsb_Pan
        '
        Me.hsb_Pan.Location = New System.Drawing.Point(0, 838)
        Me.hsb_Pan.Size = New System.Drawing.Size(722, 17)
        Me.hsb_Pan.Name = "hsb_Pan"
        '
        'vsb_Pan
        '
        Me.vsb_Pan.Location = New System.Drawing.Point(727, 0)
        Me.vsb_Pan.Size = New System.Drawing.Size(17, 838)
        Me.vsb_Pan.Name = "vsb_Pan"
        '
        'pnlToolBox
        '
        Me.pnlToolBox.Controls.Add(Me.lblAddNew)
        Me.pnlToolBox.Controls.Add(Me.btnAddTxt)
        Me.pnlToolBox.Controls.Add(Me.btnAddPic)
        Me.pnlToolBox.Controls.Add(Me.btnData)
        Me.pnlToolBox.Controls.Add(Me.tab_Data)
        Me.pnlToolBox.Controls.Add(Me.dgvGfxObjs)
        Me.pnlToolBox.Controls.Add(Me.gbox_Zoom)
        Me.pnlToolBox.Controls.Add(Me.gbx_Thumb)
        Me.pnlToolBox.Controls.Add(Me.lblCNTRLMove)
        Me.pnlToolBox.Controls.Add(Me.gbox_properties)
        Me.pnlToolBox.Controls.Add(Me.gbox_WallPaper)
        Me.pnlToolBox.Controls.Add(Me.gbox_IntroVid)
        Me.pnlToolBox.Controls.Add(Me.gbxScalerPreset)
        Me.pnlToolBox.Controls.Add(Me.btnSave)
        Me.pnlToolBox.Controls.Add(Me.btnSaveAs)
        Me.pnlToolBox.Controls.Add(Me.btnExit)
        Me.pnlToolBox.AutoScroll = True
        Me.pnlToolBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.pnlToolBox.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlToolBox.Location = New System.Drawing.Point(744, 0)
        Me.pnlToolBox.Size = New System.Drawing.Size(520, 860)
        Me.pnlToolBox.Name = "pnlToolBox"
        '
        'myContextMenuStrip
        '
        Me.myContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DeleteToolStripMenuItem, Me.EditRulesToolStripMenuItem, Me.AnimatedPNGOptionsToolStripMenuItem, Me.MoveToTopToolStripMenuItem, Me.MoveUpToolStripMenuItem, Me.MoveDownToolStripMenuItem, Me.ResizeFullScreenToolStripMenuItem, Me.AlignLeftEdgesToolStripMenuItem, Me.AlignTopEdgesToolStripMenuItem, Me.AlignCentersToolStripMenuItem, Me.DistributeVerticallyToolStripMenuItem})
        Me.myContextMenuStrip.Name = "myContextMenuStrip"
        Me.myContextMenuStrip.Size = New System.Drawing.Size(191, 246)
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'EditRulesToolStripMenuItem
        '
        Me.EditRulesToolStripMenuItem.Name = "EditRulesToolStripMenuItem"
        Me.EditRulesToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.EditRulesToolStripMenuItem.Text = "Edit Rules"
        '
        'AnimatedPNGOptionsToolStripMenuItem
        '
        Me.AnimatedPNGOptionsToolStripMenuItem.Name = "AnimatedPNGOptionsToolStripMenuItem"
        Me.AnimatedPNGOptionsToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.AnimatedPNGOptionsToolStripMenuItem.Text = "Animated PNG Options"
        '
        'MoveToTopToolStripMenuItem
        '
        Me.MoveToTopToolStripMenuItem.Name = "MoveToTopToolStripMenuItem"
        Me.MoveToTopToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.MoveToTopToolStripMenuItem.Text = "Move To Top"
        '
        'MoveUpToolStripMenuItem
        '
        Me.MoveUpToolStripMenuItem.Name = "MoveUpToolStripMenuItem"
        Me.MoveUpToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.MoveUpToolStripMenuItem.Text = "Move Up"
        '
        'MoveDownToolStripMenuItem
        '
        Me.MoveDownToolStripMenuItem.Name = "MoveDownToolStripMenuItem"
        Me.MoveDownToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.MoveDownToolStripMenuItem.Text = "Move Down"
        '
        'ResizeFullScreenToolStripMenuItem
        '
        Me.ResizeFullScreenToolStripMenuItem.Name = "ResizeFullScreenToolStripMenuItem"
        Me.ResizeFullScreenToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.ResizeFullScreenToolStripMenuItem.Text = "Resize Full Screen"
        '
        'AlignLeftEdgesToolStripMenuItem
        '
        Me.AlignLeftEdgesToolStripMenuItem.Name = "AlignLeftEdgesToolStripMenuItem"
        Me.AlignLeftEdgesToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.AlignLeftEdgesToolStripMenuItem.Text = "Align Left Edges"
        '
        'AlignTopEdgesToolStripMenuItem
        '
        Me.AlignTopEdgesToolStripMenuItem.Name = "AlignTopEdgesToolStripMenuItem"
        Me.AlignTopEdgesToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.AlignTopEdgesToolStripMenuItem.Text = "Align Top Edges"
        '
        'AlignCentersToolStripMenuItem
        '
        Me.AlignCentersToolStripMenuItem.Name = "AlignCentersToolStripMenuItem"
        Me.AlignCentersToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.AlignCentersToolStripMenuItem.Text = "Align Centers"
        '
        'DistributeVerticallyToolStripMenuItem
        '
        Me.DistributeVerticallyToolStripMenuItem.Name = "DistributeVerticallyToolStripMenuItem"
        Me.DistributeVerticallyToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.DistributeVerticallyToolStripMenuItem.Text = "Distribute Vertically"
        '
        'myOpenFileDialog
        '
        Me.myOpenFileDialog.RestoreDirectory = True
        '
        'frmTemplate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1264, 860)
        Me.Controls.Add(Me.gbox_parent)
        Me.Controls.Add(Me.hsb_Pan)
        Me.Controls.Add(Me.vsb_Pan)
        Me.Controls.Add(Me.pnlToolBox)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.White
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "frmTemplate"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Template Editor"
        Me.gbxScalerPreset.ResumeLayout(False)
        Me.gbxScalerPreset.PerformLayout()
        Me.gbox_IntroVid.ResumeLayout(False)
        Me.gbox_IntroVid.PerformLayout()
        Me.gbox_WallPaper.ResumeLayout(False)
        Me.gbox_trans.ResumeLayout(False)
        Me.gbox_trans.PerformLayout()
        Me.gbox_ImgProp.ResumeLayout(False)
        Me.gbox_ImgProp.PerformLayout()
        Me.gbox_TextColor.ResumeLayout(False)
        Me.gbox_textProp.ResumeLayout(False)
        Me.gbox_textProp.PerformLayout()
        Me.gbox_properties.ResumeLayout(False)
        Me.gbox_properties.PerformLayout()
        Me.gbx_Thumb.ResumeLayout(False)
        Me.gbox_Zoom.ResumeLayout(False)
        Me.gbox_Zoom.PerformLayout()
        Me.tab_DateTime.ResumeLayout(False)
        Me.tab_DateTime.PerformLayout()
        Me.tp_UsrVBLs.ResumeLayout(False)
        Me.tab_StatCrew2.ResumeLayout(False)
        Me.tab_StatCrew.ResumeLayout(False)
        Me.tab_StatCrew.PerformLayout()
        Me.tab_RTD2.ResumeLayout(False)
        Me.tab_RTD1.ResumeLayout(False)
        Me.tab_Data.ResumeLayout(False)
        Me.pnlToolBox.ResumeLayout(False)
        Me.pnlToolBox.PerformLayout()
        Me.gbox_parent.ResumeLayout(False)
        CType(Me.dgvGfxObjs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxThumbNail, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picTextColor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picTextColor2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picTextStrokeColor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picTextFillColor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.myContextMenuStrip.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents gbox_parent As GroupBox
    Friend WithEvents btnAddTxt As Button
    Friend WithEvents gbox_properties As GroupBox
    Friend WithEvents lblObjName As Label
    Friend WithEvents txtObjName As TextBox
    Friend WithEvents myFontDialog As FontDialog
    Friend WithEvents dgvGfxObjs As DataGridView
    Friend WithEvents colObjectName As DataGridViewTextBoxColumn
    Friend WithEvents colVisible As DataGridViewImageColumn
    Friend WithEvents colRule As DataGridViewImageColumn
    Friend WithEvents btnUpdateGfxObj As Button
    Friend WithEvents btnAddPic As Button
    Friend WithEvents myOpenFileDialog As OpenFileDialog
    Friend WithEvents btnSave As Button
    Friend WithEvents btnExit As Button
    Friend WithEvents myColorDialog As ColorDialog
    Friend WithEvents gbox_textProp As GroupBox
    Friend WithEvents picTextColor As PictureBox
    Friend WithEvents gbox_ImgProp As GroupBox
    Friend WithEvents txtImgHeight As TextBox
    Friend WithEvents lblImgWidth As Label
    Friend WithEvents txtImgWidth As TextBox
    Friend WithEvents btnShowFontDia As Button
    Friend WithEvents txtFont As TextBox
    Friend WithEvents lblTextValue As Label
    Friend WithEvents txtTextValue As TextBox
    Friend WithEvents picTextStrokeColor As PictureBox
    Friend WithEvents myContextMenuStrip As ContextMenuStrip
    Friend WithEvents DeleteToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MoveUpToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MoveDownToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents hsb_Pan As HScrollBar
    Friend WithEvents mySaveFileDialog As SaveFileDialog
    Friend WithEvents hscrlImgSize As HScrollBar
    Friend WithEvents picTextFillColor As PictureBox
    Friend WithEvents tab_Data As TabControl
    Friend WithEvents tab_RTD1 As TabPage
    Friend WithEvents tab_StatCrew As TabPage
    Friend WithEvents btnAddDynamicText1 As Button
    Friend WithEvents btnAddStatCrewObj As Button
    Friend WithEvents cbox_SCFields As ComboBox
    Friend WithEvents tp_UsrVBLs As TabPage
    Friend WithEvents btnAddUsrVBL As Button
    Friend WithEvents cbox_UsrVbls As ComboBox
    Friend WithEvents gbox_trans As GroupBox
    Friend WithEvents lblShow As Label
    Friend WithEvents cbox_Remove As ComboBox
    Friend WithEvents cbox_Show As ComboBox
    Friend WithEvents lblRemove As Label
    Friend WithEvents gbox_Zoom As GroupBox
    Friend WithEvents cbox_ZoomLevels As ComboBox
    Friend WithEvents lblAlign As Label
    Friend WithEvents cbox_Data1 As System.Windows.Forms.ComboBox
    Friend WithEvents cbox_Data2 As System.Windows.Forms.ComboBox
End Class
