<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class diaSDIOutputSettings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(diaSDIOutputSettings))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.gbox_SDI_Mode = New IxmeVik.myGroupbox()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.gbx_SDI_4 = New IxmeVik.myGroupbox()
        Me.rBtn_SDI4_None = New System.Windows.Forms.RadioButton()
        Me.rBtn_SDI4_ExternalKeyer = New System.Windows.Forms.RadioButton()
        Me.rBtn_SDI4_InternalKey = New System.Windows.Forms.RadioButton()
        Me.rBtn_SDI4_InLine = New System.Windows.Forms.RadioButton()
        Me.btnRemoveSDI_4 = New System.Windows.Forms.Button()
        Me.cbx_SDI_4_CapID = New System.Windows.Forms.ComboBox()
        Me.gbx_SDI_3 = New IxmeVik.myGroupbox()
        Me.rBtn_SDI3_None = New System.Windows.Forms.RadioButton()
        Me.rBtn_SDI3_ExternalKey = New System.Windows.Forms.RadioButton()
        Me.rBtn_SDI3_InternalKey = New System.Windows.Forms.RadioButton()
        Me.rBtn_SDI3_InLine = New System.Windows.Forms.RadioButton()
        Me.btnRemoveSDI_3 = New System.Windows.Forms.Button()
        Me.cbx_SDI_3_CapID = New System.Windows.Forms.ComboBox()
        Me.gbx_SDI_2 = New IxmeVik.myGroupbox()
        Me.rBtn_SDI2_None = New System.Windows.Forms.RadioButton()
        Me.rBtn_SDI2_ExternalKey = New System.Windows.Forms.RadioButton()
        Me.rBtn_SDI2_InternalKey = New System.Windows.Forms.RadioButton()
        Me.rBtn_SDI2_InLine = New System.Windows.Forms.RadioButton()
        Me.btnRemoveSDI_2 = New System.Windows.Forms.Button()
        Me.cbx_SDI_2_CapID = New System.Windows.Forms.ComboBox()
        Me.gbx_SDI_1 = New IxmeVik.myGroupbox()
        Me.rBtn_SDI1_None = New System.Windows.Forms.RadioButton()
        Me.rBtn_SDI1_ExternalKey = New System.Windows.Forms.RadioButton()
        Me.rBtn_SDI1_InternalKey = New System.Windows.Forms.RadioButton()
        Me.rBtn_SDI1_InLine = New System.Windows.Forms.RadioButton()
        Me.btnRemoveSDI_1 = New System.Windows.Forms.Button()
        Me.cbx_SDI_1_CapID = New System.Windows.Forms.ComboBox()
        Me.pbxDecklinkImage = New System.Windows.Forms.PictureBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.gbox_SDI_Mode.SuspendLayout()
        Me.gbx_SDI_4.SuspendLayout()
        Me.gbx_SDI_3.SuspendLayout()
        Me.gbx_SDI_2.SuspendLayout()
        Me.gbx_SDI_1.SuspendLayout()
        CType(Me.pbxDecklinkImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.ForeColor = System.Drawing.Color.White
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(593, 480)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(204, 55)
        Me.TableLayoutPanel1.TabIndex = 3
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.BackgroundImage = My.Resources.Resources.Knob_Cancel
        Me.Cancel_Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Cancel_Button.FlatAppearance.BorderSize = 0
        Me.Cancel_Button.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
        Me.Cancel_Button.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlDark
        Me.Cancel_Button.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlDark
        Me.Cancel_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Cancel_Button.Location = New System.Drawing.Point(111, 6)
        Me.Cancel_Button.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(84, 43)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.BackgroundImage = My.Resources.Resources.Knob_Valid_Green
        Me.OK_Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.OK_Button.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.OK_Button.FlatAppearance.BorderSize = 0
        Me.OK_Button.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
        Me.OK_Button.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlDark
        Me.OK_Button.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlDark
        Me.OK_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OK_Button.Location = New System.Drawing.Point(12, 6)
        Me.OK_Button.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(78, 43)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'gbox_SDI_Mode
        '
        Me.gbox_SDI_Mode.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.gbox_SDI_Mode.BackgroundPanelImage = My.Resources.Resources.Fade_d_l
        Me.gbox_SDI_Mode.Controls.Add(Me.btnHelp)
        Me.gbox_SDI_Mode.Controls.Add(Me.gbx_SDI_4)
        Me.gbox_SDI_Mode.Controls.Add(Me.gbx_SDI_3)
        Me.gbox_SDI_Mode.Controls.Add(Me.gbx_SDI_2)
        Me.gbox_SDI_Mode.Controls.Add(Me.gbx_SDI_1)
        Me.gbox_SDI_Mode.Controls.Add(Me.pbxDecklinkImage)
        Me.gbox_SDI_Mode.DrawGroupBorder = True
        Me.gbox_SDI_Mode.ForeColor = System.Drawing.Color.White
        Me.gbox_SDI_Mode.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbox_SDI_Mode.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.gbox_SDI_Mode.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbox_SDI_Mode.Location = New System.Drawing.Point(12, 12)
        Me.gbox_SDI_Mode.Name = "gbox_SDI_Mode"
        Me.gbox_SDI_Mode.Size = New System.Drawing.Size(780, 450)
        Me.gbox_SDI_Mode.TabIndex = 5
        Me.gbox_SDI_Mode.TabStop = False
        Me.gbox_SDI_Mode.Text = "SDI I/O Mode"
        Me.gbox_SDI_Mode.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbox_SDI_Mode.TextBorderColor = System.Drawing.Color.Black
        '
        'btnHelp
        '
        Me.btnHelp.ForeColor = System.Drawing.Color.Black
        Me.btnHelp.Location = New System.Drawing.Point(289, 355)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(204, 23)
        Me.btnHelp.TabIndex = 12
        Me.btnHelp.Text = "Understanding SDI Modes"
        Me.btnHelp.UseVisualStyleBackColor = True
        Me.btnHelp.Visible = False
        '
        'gbx_SDI_4
        '
        Me.gbx_SDI_4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.gbx_SDI_4.BackgroundPanelImage = My.Resources.Resources.Fade_d_l
        Me.gbx_SDI_4.Controls.Add(Me.rBtn_SDI4_None)
        Me.gbx_SDI_4.Controls.Add(Me.rBtn_SDI4_ExternalKeyer)
        Me.gbx_SDI_4.Controls.Add(Me.rBtn_SDI4_InternalKey)
        Me.gbx_SDI_4.Controls.Add(Me.rBtn_SDI4_InLine)
        Me.gbx_SDI_4.Controls.Add(Me.btnRemoveSDI_4)
        Me.gbx_SDI_4.Controls.Add(Me.cbx_SDI_4_CapID)
        Me.gbx_SDI_4.DrawGroupBorder = True
        Me.gbx_SDI_4.ForeColor = System.Drawing.Color.White
        Me.gbx_SDI_4.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbx_SDI_4.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.gbx_SDI_4.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbx_SDI_4.Location = New System.Drawing.Point(119, 36)
        Me.gbx_SDI_4.Name = "gbx_SDI_4"
        Me.gbx_SDI_4.Size = New System.Drawing.Size(642, 48)
        Me.gbx_SDI_4.TabIndex = 9
        Me.gbx_SDI_4.TabStop = False
        Me.gbx_SDI_4.Text = "SDI 4 Settings"
        Me.gbx_SDI_4.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbx_SDI_4.TextBorderColor = System.Drawing.Color.Black
        '
        'rBtn_SDI4_None
        '
        Me.rBtn_SDI4_None.AutoSize = True
        Me.rBtn_SDI4_None.Checked = True
        Me.rBtn_SDI4_None.Location = New System.Drawing.Point(190, 19)
        Me.rBtn_SDI4_None.Name = "rBtn_SDI4_None"
        Me.rBtn_SDI4_None.Size = New System.Drawing.Size(50, 18)
        Me.rBtn_SDI4_None.TabIndex = 12
        Me.rBtn_SDI4_None.TabStop = True
        Me.rBtn_SDI4_None.Text = "None"
        Me.rBtn_SDI4_None.UseVisualStyleBackColor = True
        '
        'rBtn_SDI4_ExternalKeyer
        '
        Me.rBtn_SDI4_ExternalKeyer.AutoSize = True
        Me.rBtn_SDI4_ExternalKeyer.Location = New System.Drawing.Point(373, 19)
        Me.rBtn_SDI4_ExternalKeyer.Name = "rBtn_SDI4_ExternalKeyer"
        Me.rBtn_SDI4_ExternalKeyer.Size = New System.Drawing.Size(96, 18)
        Me.rBtn_SDI4_ExternalKeyer.TabIndex = 11
        Me.rBtn_SDI4_ExternalKeyer.Text = "External Keyer"
        Me.rBtn_SDI4_ExternalKeyer.UseVisualStyleBackColor = True
        '
        'rBtn_SDI4_InternalKey
        '
        Me.rBtn_SDI4_InternalKey.AutoSize = True
        Me.rBtn_SDI4_InternalKey.Location = New System.Drawing.Point(473, 19)
        Me.rBtn_SDI4_InternalKey.Name = "rBtn_SDI4_InternalKey"
        Me.rBtn_SDI4_InternalKey.Size = New System.Drawing.Size(92, 18)
        Me.rBtn_SDI4_InternalKey.TabIndex = 10
        Me.rBtn_SDI4_InternalKey.Text = "Internal Keyer"
        Me.rBtn_SDI4_InternalKey.UseVisualStyleBackColor = True
        '
        'rBtn_SDI4_InLine
        '
        Me.rBtn_SDI4_InLine.AutoSize = True
        Me.rBtn_SDI4_InLine.Location = New System.Drawing.Point(246, 19)
        Me.rBtn_SDI4_InLine.Name = "rBtn_SDI4_InLine"
        Me.rBtn_SDI4_InLine.Size = New System.Drawing.Size(114, 18)
        Me.rBtn_SDI4_InLine.TabIndex = 9
        Me.rBtn_SDI4_InLine.Text = "In-Line Processing"
        Me.rBtn_SDI4_InLine.UseVisualStyleBackColor = True
        '
        'btnRemoveSDI_4
        '
        Me.btnRemoveSDI_4.BackColor = System.Drawing.Color.Transparent
        Me.btnRemoveSDI_4.ForeColor = System.Drawing.Color.Black
        Me.btnRemoveSDI_4.Location = New System.Drawing.Point(581, 15)
        Me.btnRemoveSDI_4.Name = "btnRemoveSDI_4"
        Me.btnRemoveSDI_4.Size = New System.Drawing.Size(55, 23)
        Me.btnRemoveSDI_4.TabIndex = 2
        Me.btnRemoveSDI_4.Text = "Remove"
        Me.btnRemoveSDI_4.UseVisualStyleBackColor = False
        Me.btnRemoveSDI_4.Visible = False
        '
        'cbx_SDI_4_CapID
        '
        Me.cbx_SDI_4_CapID.FormattingEnabled = True
        Me.cbx_SDI_4_CapID.Location = New System.Drawing.Point(5, 19)
        Me.cbx_SDI_4_CapID.Name = "cbx_SDI_4_CapID"
        Me.cbx_SDI_4_CapID.Size = New System.Drawing.Size(179, 22)
        Me.cbx_SDI_4_CapID.TabIndex = 0
        Me.cbx_SDI_4_CapID.Text = "Not Set"
        '
        'gbx_SDI_3
        '
        Me.gbx_SDI_3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.gbx_SDI_3.BackgroundPanelImage = My.Resources.Resources.Fade_d_l
        Me.gbx_SDI_3.Controls.Add(Me.rBtn_SDI3_None)
        Me.gbx_SDI_3.Controls.Add(Me.rBtn_SDI3_ExternalKey)
        Me.gbx_SDI_3.Controls.Add(Me.rBtn_SDI3_InternalKey)
        Me.gbx_SDI_3.Controls.Add(Me.rBtn_SDI3_InLine)
        Me.gbx_SDI_3.Controls.Add(Me.btnRemoveSDI_3)
        Me.gbx_SDI_3.Controls.Add(Me.cbx_SDI_3_CapID)
        Me.gbx_SDI_3.DrawGroupBorder = True
        Me.gbx_SDI_3.ForeColor = System.Drawing.Color.White
        Me.gbx_SDI_3.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbx_SDI_3.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.gbx_SDI_3.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbx_SDI_3.Location = New System.Drawing.Point(119, 108)
        Me.gbx_SDI_3.Name = "gbx_SDI_3"
        Me.gbx_SDI_3.Size = New System.Drawing.Size(642, 48)
        Me.gbx_SDI_3.TabIndex = 8
        Me.gbx_SDI_3.TabStop = False
        Me.gbx_SDI_3.Text = "SDI 3 Settings"
        Me.gbx_SDI_3.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbx_SDI_3.TextBorderColor = System.Drawing.Color.Black
        '
        'rBtn_SDI3_None
        '
        Me.rBtn_SDI3_None.AutoSize = True
        Me.rBtn_SDI3_None.Checked = True
        Me.rBtn_SDI3_None.Location = New System.Drawing.Point(190, 18)
        Me.rBtn_SDI3_None.Name = "rBtn_SDI3_None"
        Me.rBtn_SDI3_None.Size = New System.Drawing.Size(50, 18)
        Me.rBtn_SDI3_None.TabIndex = 13
        Me.rBtn_SDI3_None.TabStop = True
        Me.rBtn_SDI3_None.Text = "None"
        Me.rBtn_SDI3_None.UseVisualStyleBackColor = True
        '
        'rBtn_SDI3_ExternalKey
        '
        Me.rBtn_SDI3_ExternalKey.AutoSize = True
        Me.rBtn_SDI3_ExternalKey.Location = New System.Drawing.Point(373, 18)
        Me.rBtn_SDI3_ExternalKey.Name = "rBtn_SDI3_ExternalKey"
        Me.rBtn_SDI3_ExternalKey.Size = New System.Drawing.Size(96, 18)
        Me.rBtn_SDI3_ExternalKey.TabIndex = 8
        Me.rBtn_SDI3_ExternalKey.Text = "External Keyer"
        Me.rBtn_SDI3_ExternalKey.UseVisualStyleBackColor = True
        '
        'rBtn_SDI3_InternalKey
        '
        Me.rBtn_SDI3_InternalKey.AutoSize = True
        Me.rBtn_SDI3_InternalKey.Location = New System.Drawing.Point(474, 18)
        Me.rBtn_SDI3_InternalKey.Name = "rBtn_SDI3_InternalKey"
        Me.rBtn_SDI3_InternalKey.Size = New System.Drawing.Size(92, 18)
        Me.rBtn_SDI3_InternalKey.TabIndex = 7
        Me.rBtn_SDI3_InternalKey.Text = "Internal Keyer"
        Me.rBtn_SDI3_InternalKey.UseVisualStyleBackColor = True
        '
        'rBtn_SDI3_InLine
        '
        Me.rBtn_SDI3_InLine.AutoSize = True
        Me.rBtn_SDI3_InLine.Location = New System.Drawing.Point(246, 18)
        Me.rBtn_SDI3_InLine.Name = "rBtn_SDI3_InLine"
        Me.rBtn_SDI3_InLine.Size = New System.Drawing.Size(114, 18)
        Me.rBtn_SDI3_InLine.TabIndex = 6
        Me.rBtn_SDI3_InLine.Text = "In-Line Processing"
        Me.rBtn_SDI3_InLine.UseVisualStyleBackColor = True
        '
        'btnRemoveSDI_3
        '
        Me.btnRemoveSDI_3.BackColor = System.Drawing.Color.Transparent
        Me.btnRemoveSDI_3.ForeColor = System.Drawing.Color.Black
        Me.btnRemoveSDI_3.Location = New System.Drawing.Point(581, 16)
        Me.btnRemoveSDI_3.Name = "btnRemoveSDI_3"
        Me.btnRemoveSDI_3.Size = New System.Drawing.Size(55, 23)
        Me.btnRemoveSDI_3.TabIndex = 2
        Me.btnRemoveSDI_3.Text = "Remove"
        Me.btnRemoveSDI_3.UseVisualStyleBackColor = False
        Me.btnRemoveSDI_3.Visible = False
        '
        'cbx_SDI_3_CapID
        '
        Me.cbx_SDI_3_CapID.FormattingEnabled = True
        Me.cbx_SDI_3_CapID.Location = New System.Drawing.Point(6, 21)
        Me.cbx_SDI_3_CapID.Name = "cbx_SDI_3_CapID"
        Me.cbx_SDI_3_CapID.Size = New System.Drawing.Size(178, 22)
        Me.cbx_SDI_3_CapID.TabIndex = 0
        Me.cbx_SDI_3_CapID.Text = "Not Set"
        '
        'gbx_SDI_2
        '
        Me.gbx_SDI_2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.gbx_SDI_2.BackgroundPanelImage = My.Resources.Resources.Fade_d_l
        Me.gbx_SDI_2.Controls.Add(Me.rBtn_SDI2_None)
        Me.gbx_SDI_2.Controls.Add(Me.rBtn_SDI2_ExternalKey)
        Me.gbx_SDI_2.Controls.Add(Me.rBtn_SDI2_InternalKey)
        Me.gbx_SDI_2.Controls.Add(Me.rBtn_SDI2_InLine)
        Me.gbx_SDI_2.Controls.Add(Me.btnRemoveSDI_2)
        Me.gbx_SDI_2.Controls.Add(Me.cbx_SDI_2_CapID)
        Me.gbx_SDI_2.DrawGroupBorder = True
        Me.gbx_SDI_2.ForeColor = System.Drawing.Color.White
        Me.gbx_SDI_2.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbx_SDI_2.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.gbx_SDI_2.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbx_SDI_2.Location = New System.Drawing.Point(119, 177)
        Me.gbx_SDI_2.Name = "gbx_SDI_2"
        Me.gbx_SDI_2.Size = New System.Drawing.Size(642, 48)
        Me.gbx_SDI_2.TabIndex = 7
        Me.gbx_SDI_2.TabStop = False
        Me.gbx_SDI_2.Text = "SDI 2 Settings"
        Me.gbx_SDI_2.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbx_SDI_2.TextBorderColor = System.Drawing.Color.Black
        '
        'rBtn_SDI2_None
        '
        Me.rBtn_SDI2_None.AutoSize = True
        Me.rBtn_SDI2_None.Checked = True
        Me.rBtn_SDI2_None.Location = New System.Drawing.Point(190, 14)
        Me.rBtn_SDI2_None.Name = "rBtn_SDI2_None"
        Me.rBtn_SDI2_None.Size = New System.Drawing.Size(50, 18)
        Me.rBtn_SDI2_None.TabIndex = 13
        Me.rBtn_SDI2_None.TabStop = True
        Me.rBtn_SDI2_None.Text = "None"
        Me.rBtn_SDI2_None.UseVisualStyleBackColor = True
        '
        'rBtn_SDI2_ExternalKey
        '
        Me.rBtn_SDI2_ExternalKey.AutoSize = True
        Me.rBtn_SDI2_ExternalKey.Location = New System.Drawing.Point(373, 14)
        Me.rBtn_SDI2_ExternalKey.Name = "rBtn_SDI2_ExternalKey"
        Me.rBtn_SDI2_ExternalKey.Size = New System.Drawing.Size(96, 18)
        Me.rBtn_SDI2_ExternalKey.TabIndex = 8
        Me.rBtn_SDI2_ExternalKey.Text = "External Keyer"
        Me.rBtn_SDI2_ExternalKey.UseVisualStyleBackColor = True
        '
        'rBtn_SDI2_InternalKey
        '
        Me.rBtn_SDI2_InternalKey.AutoSize = True
        Me.rBtn_SDI2_InternalKey.Location = New System.Drawing.Point(474, 14)
        Me.rBtn_SDI2_InternalKey.Name = "rBtn_SDI2_InternalKey"
        Me.rBtn_SDI2_InternalKey.Size = New System.Drawing.Size(92, 18)
        Me.rBtn_SDI2_InternalKey.TabIndex = 7
        Me.rBtn_SDI2_InternalKey.Text = "Internal Keyer"
        Me.rBtn_SDI2_InternalKey.UseVisualStyleBackColor = True
        '
        'rBtn_SDI2_InLine
        '
        Me.rBtn_SDI2_InLine.AutoSize = True
        Me.rBtn_SDI2_InLine.Location = New System.Drawing.Point(246, 14)
        Me.rBtn_SDI2_InLine.Name = "rBtn_SDI2_InLine"
        Me.rBtn_SDI2_InLine.Size = New System.Drawing.Size(114, 18)
        Me.rBtn_SDI2_InLine.TabIndex = 6
        Me.rBtn_SDI2_InLine.Text = "In-Line Processing"
        Me.rBtn_SDI2_InLine.UseVisualStyleBackColor = True
        '
        'btnRemoveSDI_2
        '
        Me.btnRemoveSDI_2.BackColor = System.Drawing.Color.Transparent
        Me.btnRemoveSDI_2.ForeColor = System.Drawing.Color.Black
        Me.btnRemoveSDI_2.Location = New System.Drawing.Point(581, 12)
        Me.btnRemoveSDI_2.Name = "btnRemoveSDI_2"
        Me.btnRemoveSDI_2.Size = New System.Drawing.Size(55, 23)
        Me.btnRemoveSDI_2.TabIndex = 2
        Me.btnRemoveSDI_2.Text = "Remove"
        Me.btnRemoveSDI_2.UseVisualStyleBackColor = False
        Me.btnRemoveSDI_2.Visible = False
        '
        'cbx_SDI_2_CapID
        '
        Me.cbx_SDI_2_CapID.FormattingEnabled = True
        Me.cbx_SDI_2_CapID.Location = New System.Drawing.Point(6, 16)
        Me.cbx_SDI_2_CapID.Name = "cbx_SDI_2_CapID"
        Me.cbx_SDI_2_CapID.Size = New System.Drawing.Size(178, 22)
        Me.cbx_SDI_2_CapID.TabIndex = 0
        Me.cbx_SDI_2_CapID.Text = "Not Set"
        '
        'gbx_SDI_1
        '
        Me.gbx_SDI_1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.gbx_SDI_1.BackgroundPanelImage = My.Resources.Resources.Fade_d_l
        Me.gbx_SDI_1.Controls.Add(Me.rBtn_SDI1_None)
        Me.gbx_SDI_1.Controls.Add(Me.rBtn_SDI1_ExternalKey)
        Me.gbx_SDI_1.Controls.Add(Me.rBtn_SDI1_InternalKey)
        Me.gbx_SDI_1.Controls.Add(Me.rBtn_SDI1_InLine)
        Me.gbx_SDI_1.Controls.Add(Me.btnRemoveSDI_1)
        Me.gbx_SDI_1.Controls.Add(Me.cbx_SDI_1_CapID)
        Me.gbx_SDI_1.DrawGroupBorder = True
        Me.gbx_SDI_1.ForeColor = System.Drawing.Color.White
        Me.gbx_SDI_1.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbx_SDI_1.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.gbx_SDI_1.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbx_SDI_1.Location = New System.Drawing.Point(119, 244)
        Me.gbx_SDI_1.Name = "gbx_SDI_1"
        Me.gbx_SDI_1.Size = New System.Drawing.Size(642, 48)
        Me.gbx_SDI_1.TabIndex = 6
        Me.gbx_SDI_1.TabStop = False
        Me.gbx_SDI_1.Text = "SDI 1 Settings"
        Me.gbx_SDI_1.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbx_SDI_1.TextBorderColor = System.Drawing.Color.Black
        '
        'rBtn_SDI1_None
        '
        Me.rBtn_SDI1_None.AutoSize = True
        Me.rBtn_SDI1_None.Checked = True
        Me.rBtn_SDI1_None.Location = New System.Drawing.Point(189, 19)
        Me.rBtn_SDI1_None.Name = "rBtn_SDI1_None"
        Me.rBtn_SDI1_None.Size = New System.Drawing.Size(50, 18)
        Me.rBtn_SDI1_None.TabIndex = 13
        Me.rBtn_SDI1_None.TabStop = True
        Me.rBtn_SDI1_None.Text = "None"
        Me.rBtn_SDI1_None.UseVisualStyleBackColor = True
        '
        'rBtn_SDI1_ExternalKey
        '
        Me.rBtn_SDI1_ExternalKey.AutoSize = True
        Me.rBtn_SDI1_ExternalKey.Location = New System.Drawing.Point(373, 18)
        Me.rBtn_SDI1_ExternalKey.Name = "rBtn_SDI1_ExternalKey"
        Me.rBtn_SDI1_ExternalKey.Size = New System.Drawing.Size(96, 18)
        Me.rBtn_SDI1_ExternalKey.TabIndex = 5
        Me.rBtn_SDI1_ExternalKey.Text = "External Keyer"
        Me.rBtn_SDI1_ExternalKey.UseVisualStyleBackColor = True
        '
        'rBtn_SDI1_InternalKey
        '
        Me.rBtn_SDI1_InternalKey.AutoSize = True
        Me.rBtn_SDI1_InternalKey.Location = New System.Drawing.Point(474, 19)
        Me.rBtn_SDI1_InternalKey.Name = "rBtn_SDI1_InternalKey"
        Me.rBtn_SDI1_InternalKey.Size = New System.Drawing.Size(92, 18)
        Me.rBtn_SDI1_InternalKey.TabIndex = 4
        Me.rBtn_SDI1_InternalKey.Text = "Internal Keyer"
        Me.rBtn_SDI1_InternalKey.UseVisualStyleBackColor = True
        '
        'rBtn_SDI1_InLine
        '
        Me.rBtn_SDI1_InLine.AutoSize = True
        Me.rBtn_SDI1_InLine.Location = New System.Drawing.Point(246, 19)
        Me.rBtn_SDI1_InLine.Name = "rBtn_SDI1_InLine"
        Me.rBtn_SDI1_InLine.Size = New System.Drawing.Size(114, 18)
        Me.rBtn_SDI1_InLine.TabIndex = 3
        Me.rBtn_SDI1_InLine.Text = "In-Line Processing"
        Me.rBtn_SDI1_InLine.UseVisualStyleBackColor = True
        '
        'btnRemoveSDI_1
        '
        Me.btnRemoveSDI_1.BackColor = System.Drawing.Color.Transparent
        Me.btnRemoveSDI_1.ForeColor = System.Drawing.Color.Black
        Me.btnRemoveSDI_1.Location = New System.Drawing.Point(581, 20)
        Me.btnRemoveSDI_1.Name = "btnRemoveSDI_1"
        Me.btnRemoveSDI_1.Size = New System.Drawing.Size(55, 23)
        Me.btnRemoveSDI_1.TabIndex = 2
        Me.btnRemoveSDI_1.Text = "Remove"
        Me.btnRemoveSDI_1.UseVisualStyleBackColor = False
        Me.btnRemoveSDI_1.Visible = False
        '
        'cbx_SDI_1_CapID
        '
        Me.cbx_SDI_1_CapID.FormattingEnabled = True
        Me.cbx_SDI_1_CapID.Location = New System.Drawing.Point(5, 17)
        Me.cbx_SDI_1_CapID.Name = "cbx_SDI_1_CapID"
        Me.cbx_SDI_1_CapID.Size = New System.Drawing.Size(178, 22)
        Me.cbx_SDI_1_CapID.TabIndex = 0
        Me.cbx_SDI_1_CapID.Text = "Not Set"
        '
        'pbxDecklinkImage
        '
        Me.pbxDecklinkImage.BackgroundImage = CType(resources.GetObject("pbxDecklinkImage.BackgroundImage"), System.Drawing.Image)
        Me.pbxDecklinkImage.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pbxDecklinkImage.Location = New System.Drawing.Point(6, 19)
        Me.pbxDecklinkImage.Name = "pbxDecklinkImage"
        Me.pbxDecklinkImage.Size = New System.Drawing.Size(131, 427)
        Me.pbxDecklinkImage.TabIndex = 11
        Me.pbxDecklinkImage.TabStop = False
        '
        'diaSDIOutputSettings
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(797, 537)
        Me.Controls.Add(Me.gbox_SDI_Mode)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "diaSDIOutputSettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "SDI Output Settings"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.gbox_SDI_Mode.ResumeLayout(False)
        Me.gbx_SDI_4.ResumeLayout(False)
        Me.gbx_SDI_4.PerformLayout()
        Me.gbx_SDI_3.ResumeLayout(False)
        Me.gbx_SDI_3.PerformLayout()
        Me.gbx_SDI_2.ResumeLayout(False)
        Me.gbx_SDI_2.PerformLayout()
        Me.gbx_SDI_1.ResumeLayout(False)
        Me.gbx_SDI_1.PerformLayout()
        CType(Me.pbxDecklinkImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents gbox_SDI_Mode As IxmeVik.myGroupbox
    Friend WithEvents gbx_SDI_1 As IxmeVik.myGroupbox
    Friend WithEvents cbx_SDI_1_CapID As System.Windows.Forms.ComboBox
    Friend WithEvents gbx_SDI_2 As IxmeVik.myGroupbox
    Friend WithEvents cbx_SDI_2_CapID As System.Windows.Forms.ComboBox
    Friend WithEvents gbx_SDI_3 As IxmeVik.myGroupbox
    Friend WithEvents cbx_SDI_3_CapID As System.Windows.Forms.ComboBox
    Friend WithEvents gbx_SDI_4 As IxmeVik.myGroupbox
    Friend WithEvents cbx_SDI_4_CapID As System.Windows.Forms.ComboBox
    Friend WithEvents btnRemoveSDI_4 As System.Windows.Forms.Button
    Friend WithEvents btnRemoveSDI_3 As System.Windows.Forms.Button
    Friend WithEvents btnRemoveSDI_2 As System.Windows.Forms.Button
    Friend WithEvents btnRemoveSDI_1 As System.Windows.Forms.Button
    Friend WithEvents rBtn_SDI1_ExternalKey As System.Windows.Forms.RadioButton
    Friend WithEvents rBtn_SDI1_InternalKey As System.Windows.Forms.RadioButton
    Friend WithEvents rBtn_SDI1_InLine As System.Windows.Forms.RadioButton
    Friend WithEvents rBtn_SDI4_ExternalKeyer As System.Windows.Forms.RadioButton
    Friend WithEvents rBtn_SDI4_InternalKey As System.Windows.Forms.RadioButton
    Friend WithEvents rBtn_SDI4_InLine As System.Windows.Forms.RadioButton
    Friend WithEvents rBtn_SDI3_ExternalKey As System.Windows.Forms.RadioButton
    Friend WithEvents rBtn_SDI3_InternalKey As System.Windows.Forms.RadioButton
    Friend WithEvents rBtn_SDI3_InLine As System.Windows.Forms.RadioButton
    Friend WithEvents rBtn_SDI2_ExternalKey As System.Windows.Forms.RadioButton
    Friend WithEvents rBtn_SDI2_InternalKey As System.Windows.Forms.RadioButton
    Friend WithEvents rBtn_SDI2_InLine As System.Windows.Forms.RadioButton
    Friend WithEvents pbxDecklinkImage As System.Windows.Forms.PictureBox
    Friend WithEvents rBtn_SDI4_None As System.Windows.Forms.RadioButton
    Friend WithEvents rBtn_SDI3_None As System.Windows.Forms.RadioButton
    Friend WithEvents rBtn_SDI2_None As System.Windows.Forms.RadioButton
    Friend WithEvents rBtn_SDI1_None As System.Windows.Forms.RadioButton
    Friend WithEvents btnHelp As System.Windows.Forms.Button
End Class
