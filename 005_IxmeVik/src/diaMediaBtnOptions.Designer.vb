<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class diaMediaBtnOptions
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.chkSetToDefault = New System.Windows.Forms.CheckBox()
        Me.myGbx_BorderColor = New IxmeVik.myGroupbox()
        Me.lblUserSelectedColor = New System.Windows.Forms.Label()
        Me.myGbx_HotKey = New IxmeVik.myGroupbox()
        Me.btnClearHotKey = New System.Windows.Forms.Button()
        Me.lblCntrl = New System.Windows.Forms.Label()
        Me.cbox_HotKeyValue = New System.Windows.Forms.ComboBox()
        Me.gbox_CloseMethod = New IxmeVik.myGroupbox()
        Me.cbx_StopMethods = New System.Windows.Forms.ComboBox()
        Me.gbox_AutoClose = New IxmeVik.myGroupbox()
        Me.rbtn_AutoCloseFALSE = New System.Windows.Forms.RadioButton()
        Me.rbtn_AutoCloseTRUE = New System.Windows.Forms.RadioButton()
        Me.gbox_Audio = New IxmeVik.myGroupbox()
        Me.rbtn_RenderAudioFALSE = New System.Windows.Forms.RadioButton()
        Me.rbtn_RenderAudioTRUE = New System.Windows.Forms.RadioButton()
        Me.gbox_Loop = New IxmeVik.myGroupbox()
        Me.rbtn_LoopFalse = New System.Windows.Forms.RadioButton()
        Me.rbtn_LoopTrue = New System.Windows.Forms.RadioButton()
        Me.gbox_Layer = New IxmeVik.myGroupbox()
        Me.rbtn_BackgroundFalse = New System.Windows.Forms.RadioButton()
        Me.rbtn_BackgroundTrue = New System.Windows.Forms.RadioButton()
        Me.gbox_ResizeOptions = New IxmeVik.myGroupbox()
        Me.rbtn_AutoZoom = New System.Windows.Forms.RadioButton()
        Me.rbtn_ZoomCrop = New System.Windows.Forms.RadioButton()
        Me.rbtn_stretch = New System.Windows.Forms.RadioButton()
        Me.gbox_TransitionIN = New IxmeVik.myGroupbox()
        Me.lblDuration = New System.Windows.Forms.Label()
        Me.cbx_Transitions = New System.Windows.Forms.ComboBox()
        Me.txtDuration = New System.Windows.Forms.TextBox()
        Me.cbx_EasingCurves = New System.Windows.Forms.ComboBox()
        Me.lblEasing = New System.Windows.Forms.Label()
        Me.lblTransitions = New System.Windows.Forms.Label()
        Me.btnLoadDefaultProperties = New System.Windows.Forms.Button()
        Me.myGbx_Properties = New IxmeVik.myGroupbox()
        Me.btnLoadFactoryDefaultProperties = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.myGbx_BorderColor.SuspendLayout()
        Me.myGbx_HotKey.SuspendLayout()
        Me.gbox_CloseMethod.SuspendLayout()
        Me.gbox_AutoClose.SuspendLayout()
        Me.gbox_Audio.SuspendLayout()
        Me.gbox_Loop.SuspendLayout()
        Me.gbox_Layer.SuspendLayout()
        Me.gbox_ResizeOptions.SuspendLayout()
        Me.gbox_TransitionIN.SuspendLayout()
        Me.myGbx_Properties.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(300, 775)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(108, 47)
        Me.TableLayoutPanel1.TabIndex = 0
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
        Me.Cancel_Button.ForeColor = System.Drawing.Color.White
        Me.Cancel_Button.Location = New System.Drawing.Point(57, 5)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(48, 37)
        Me.Cancel_Button.TabIndex = 3
        Me.Cancel_Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.BackColor = System.Drawing.Color.Transparent
        Me.OK_Button.BackgroundImage = My.Resources.Resources.Knob_Valid_Green
        Me.OK_Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.OK_Button.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.OK_Button.FlatAppearance.BorderSize = 0
        Me.OK_Button.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
        Me.OK_Button.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlDark
        Me.OK_Button.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlDark
        Me.OK_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OK_Button.ForeColor = System.Drawing.Color.White
        Me.OK_Button.Location = New System.Drawing.Point(3, 4)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(48, 38)
        Me.OK_Button.TabIndex = 2
        Me.OK_Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.OK_Button.UseVisualStyleBackColor = False
        '
        'chkSetToDefault
        '
        Me.chkSetToDefault.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSetToDefault.ForeColor = System.Drawing.Color.White
        Me.chkSetToDefault.Location = New System.Drawing.Point(87, 66)
        Me.chkSetToDefault.Name = "chkSetToDefault"
        Me.chkSetToDefault.Size = New System.Drawing.Size(230, 22)
        Me.chkSetToDefault.TabIndex = 7
        Me.chkSetToDefault.Text = "Save as New Default Properties"
        Me.chkSetToDefault.UseVisualStyleBackColor = True
        '
        'myGbx_BorderColor
        '
        Me.myGbx_BorderColor.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.myGbx_BorderColor.BackgroundPanelImage = My.Resources.Resources.Fade_d_l
        Me.myGbx_BorderColor.Controls.Add(Me.lblUserSelectedColor)
        Me.myGbx_BorderColor.DrawGroupBorder = True
        Me.myGbx_BorderColor.ForeColor = System.Drawing.Color.White
        Me.myGbx_BorderColor.GroupBorderColor = System.Drawing.Color.DimGray
        Me.myGbx_BorderColor.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.myGbx_BorderColor.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.myGbx_BorderColor.Location = New System.Drawing.Point(2, 593)
        Me.myGbx_BorderColor.Name = "myGbx_BorderColor"
        Me.myGbx_BorderColor.Size = New System.Drawing.Size(402, 66)
        Me.myGbx_BorderColor.TabIndex = 16
        Me.myGbx_BorderColor.TabStop = False
        Me.myGbx_BorderColor.Text = "User Defined Border Color"
        Me.myGbx_BorderColor.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.myGbx_BorderColor.TextBorderColor = System.Drawing.Color.Black
        '
        'lblUserSelectedColor
        '
        Me.lblUserSelectedColor.BackColor = System.Drawing.Color.White
        Me.lblUserSelectedColor.ForeColor = System.Drawing.Color.Black
        Me.lblUserSelectedColor.Location = New System.Drawing.Point(11, 22)
        Me.lblUserSelectedColor.Name = "lblUserSelectedColor"
        Me.lblUserSelectedColor.Size = New System.Drawing.Size(380, 31)
        Me.lblUserSelectedColor.TabIndex = 0
        Me.lblUserSelectedColor.Text = "Set Color ID"
        Me.lblUserSelectedColor.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'myGbx_HotKey
        '
        Me.myGbx_HotKey.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.myGbx_HotKey.BackgroundPanelImage = My.Resources.Resources.Fade_d_l
        Me.myGbx_HotKey.Controls.Add(Me.btnClearHotKey)
        Me.myGbx_HotKey.Controls.Add(Me.lblCntrl)
        Me.myGbx_HotKey.Controls.Add(Me.cbox_HotKeyValue)
        Me.myGbx_HotKey.DrawGroupBorder = True
        Me.myGbx_HotKey.ForeColor = System.Drawing.Color.White
        Me.myGbx_HotKey.GroupBorderColor = System.Drawing.Color.DimGray
        Me.myGbx_HotKey.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.myGbx_HotKey.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.myGbx_HotKey.Location = New System.Drawing.Point(2, 514)
        Me.myGbx_HotKey.Name = "myGbx_HotKey"
        Me.myGbx_HotKey.Size = New System.Drawing.Size(402, 67)
        Me.myGbx_HotKey.TabIndex = 15
        Me.myGbx_HotKey.TabStop = False
        Me.myGbx_HotKey.Text = "Assign HotKey"
        Me.myGbx_HotKey.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.myGbx_HotKey.TextBorderColor = System.Drawing.Color.Black
        '
        'btnClearHotKey
        '
        Me.btnClearHotKey.BackgroundImage = My.Resources.Resources.Knob_Cancel
        Me.btnClearHotKey.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnClearHotKey.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.btnClearHotKey.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClearHotKey.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClearHotKey.Location = New System.Drawing.Point(268, 19)
        Me.btnClearHotKey.Name = "btnClearHotKey"
        Me.btnClearHotKey.Size = New System.Drawing.Size(119, 32)
        Me.btnClearHotKey.TabIndex = 4
        Me.btnClearHotKey.Text = "Remove"
        Me.btnClearHotKey.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnClearHotKey.UseVisualStyleBackColor = True
        '
        'lblCntrl
        '
        Me.lblCntrl.AutoSize = True
        Me.lblCntrl.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCntrl.Location = New System.Drawing.Point(16, 29)
        Me.lblCntrl.Name = "lblCntrl"
        Me.lblCntrl.Size = New System.Drawing.Size(72, 18)
        Me.lblCntrl.TabIndex = 2
        Me.lblCntrl.Text = "CNTRL +"
        '
        'cbox_HotKeyValue
        '
        Me.cbox_HotKeyValue.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbox_HotKeyValue.FormattingEnabled = True
        Me.cbox_HotKeyValue.Location = New System.Drawing.Point(91, 25)
        Me.cbox_HotKeyValue.Name = "cbox_HotKeyValue"
        Me.cbox_HotKeyValue.Size = New System.Drawing.Size(149, 26)
        Me.cbox_HotKeyValue.TabIndex = 0
        '
        'gbox_CloseMethod
        '
        Me.gbox_CloseMethod.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.gbox_CloseMethod.BackgroundPanelImage = My.Resources.Resources.Fade_d_l
        Me.gbox_CloseMethod.Controls.Add(Me.cbx_StopMethods)
        Me.gbox_CloseMethod.DrawGroupBorder = True
        Me.gbox_CloseMethod.ForeColor = System.Drawing.Color.White
        Me.gbox_CloseMethod.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbox_CloseMethod.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.gbox_CloseMethod.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbox_CloseMethod.Location = New System.Drawing.Point(2, 388)
        Me.gbox_CloseMethod.Name = "gbox_CloseMethod"
        Me.gbox_CloseMethod.Size = New System.Drawing.Size(402, 51)
        Me.gbox_CloseMethod.TabIndex = 14
        Me.gbox_CloseMethod.TabStop = False
        Me.gbox_CloseMethod.Text = "Close Clip Behavior"
        Me.gbox_CloseMethod.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbox_CloseMethod.TextBorderColor = System.Drawing.Color.Black
        '
        'cbx_StopMethods
        '
        Me.cbx_StopMethods.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbx_StopMethods.FormattingEnabled = True
        Me.cbx_StopMethods.Items.AddRange(New Object() {"Cut", "FadeToTransparent", "FadeToBlack"})
        Me.cbx_StopMethods.Location = New System.Drawing.Point(92, 19)
        Me.cbx_StopMethods.Name = "cbx_StopMethods"
        Me.cbx_StopMethods.Size = New System.Drawing.Size(218, 24)
        Me.cbx_StopMethods.TabIndex = 2
        '
        'gbox_AutoClose
        '
        Me.gbox_AutoClose.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.gbox_AutoClose.BackgroundPanelImage = My.Resources.Resources.Fade_d_l
        Me.gbox_AutoClose.Controls.Add(Me.rbtn_AutoCloseFALSE)
        Me.gbox_AutoClose.Controls.Add(Me.rbtn_AutoCloseTRUE)
        Me.gbox_AutoClose.DrawGroupBorder = True
        Me.gbox_AutoClose.ForeColor = System.Drawing.Color.White
        Me.gbox_AutoClose.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbox_AutoClose.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.gbox_AutoClose.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbox_AutoClose.Location = New System.Drawing.Point(2, 322)
        Me.gbox_AutoClose.Name = "gbox_AutoClose"
        Me.gbox_AutoClose.Size = New System.Drawing.Size(402, 60)
        Me.gbox_AutoClose.TabIndex = 13
        Me.gbox_AutoClose.TabStop = False
        Me.gbox_AutoClose.Text = "End of Clip Behavior"
        Me.gbox_AutoClose.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbox_AutoClose.TextBorderColor = System.Drawing.Color.Black
        '
        'rbtn_AutoCloseFALSE
        '
        Me.rbtn_AutoCloseFALSE.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbtn_AutoCloseFALSE.BackgroundImage = My.Resources.Resources.Knob_Cancel
        Me.rbtn_AutoCloseFALSE.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.rbtn_AutoCloseFALSE.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.rbtn_AutoCloseFALSE.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbtn_AutoCloseFALSE.Location = New System.Drawing.Point(246, 19)
        Me.rbtn_AutoCloseFALSE.Name = "rbtn_AutoCloseFALSE"
        Me.rbtn_AutoCloseFALSE.Size = New System.Drawing.Size(119, 32)
        Me.rbtn_AutoCloseFALSE.TabIndex = 1
        Me.rbtn_AutoCloseFALSE.Text = "Keep Open"
        Me.rbtn_AutoCloseFALSE.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rbtn_AutoCloseFALSE.UseVisualStyleBackColor = True
        '
        'rbtn_AutoCloseTRUE
        '
        Me.rbtn_AutoCloseTRUE.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbtn_AutoCloseTRUE.BackgroundImage = My.Resources.Resources.Knob_Valid_Green
        Me.rbtn_AutoCloseTRUE.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.rbtn_AutoCloseTRUE.Checked = True
        Me.rbtn_AutoCloseTRUE.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.rbtn_AutoCloseTRUE.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbtn_AutoCloseTRUE.Location = New System.Drawing.Point(38, 19)
        Me.rbtn_AutoCloseTRUE.Name = "rbtn_AutoCloseTRUE"
        Me.rbtn_AutoCloseTRUE.Size = New System.Drawing.Size(119, 32)
        Me.rbtn_AutoCloseTRUE.TabIndex = 0
        Me.rbtn_AutoCloseTRUE.TabStop = True
        Me.rbtn_AutoCloseTRUE.Text = "Close Clip"
        Me.rbtn_AutoCloseTRUE.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rbtn_AutoCloseTRUE.UseVisualStyleBackColor = True
        '
        'gbox_Audio
        '
        Me.gbox_Audio.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.gbox_Audio.BackgroundPanelImage = My.Resources.Resources.Fade_d_l
        Me.gbox_Audio.Controls.Add(Me.rbtn_RenderAudioFALSE)
        Me.gbox_Audio.Controls.Add(Me.rbtn_RenderAudioTRUE)
        Me.gbox_Audio.DrawGroupBorder = True
        Me.gbox_Audio.ForeColor = System.Drawing.Color.White
        Me.gbox_Audio.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbox_Audio.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.gbox_Audio.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbox_Audio.Location = New System.Drawing.Point(2, 445)
        Me.gbox_Audio.Name = "gbox_Audio"
        Me.gbox_Audio.Size = New System.Drawing.Size(402, 60)
        Me.gbox_Audio.TabIndex = 12
        Me.gbox_Audio.TabStop = False
        Me.gbox_Audio.Text = "Audio"
        Me.gbox_Audio.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbox_Audio.TextBorderColor = System.Drawing.Color.Black
        '
        'rbtn_RenderAudioFALSE
        '
        Me.rbtn_RenderAudioFALSE.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbtn_RenderAudioFALSE.BackgroundImage = My.Resources.Resources.Knob_Cancel
        Me.rbtn_RenderAudioFALSE.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.rbtn_RenderAudioFALSE.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.rbtn_RenderAudioFALSE.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbtn_RenderAudioFALSE.Location = New System.Drawing.Point(246, 19)
        Me.rbtn_RenderAudioFALSE.Name = "rbtn_RenderAudioFALSE"
        Me.rbtn_RenderAudioFALSE.Size = New System.Drawing.Size(119, 32)
        Me.rbtn_RenderAudioFALSE.TabIndex = 1
        Me.rbtn_RenderAudioFALSE.Text = "No Audio"
        Me.rbtn_RenderAudioFALSE.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rbtn_RenderAudioFALSE.UseVisualStyleBackColor = True
        '
        'rbtn_RenderAudioTRUE
        '
        Me.rbtn_RenderAudioTRUE.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbtn_RenderAudioTRUE.BackgroundImage = My.Resources.Resources.Knob_Valid_Green
        Me.rbtn_RenderAudioTRUE.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.rbtn_RenderAudioTRUE.Checked = True
        Me.rbtn_RenderAudioTRUE.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.rbtn_RenderAudioTRUE.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbtn_RenderAudioTRUE.Location = New System.Drawing.Point(38, 19)
        Me.rbtn_RenderAudioTRUE.Name = "rbtn_RenderAudioTRUE"
        Me.rbtn_RenderAudioTRUE.Size = New System.Drawing.Size(119, 32)
        Me.rbtn_RenderAudioTRUE.TabIndex = 0
        Me.rbtn_RenderAudioTRUE.TabStop = True
        Me.rbtn_RenderAudioTRUE.Text = "Play Audio"
        Me.rbtn_RenderAudioTRUE.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rbtn_RenderAudioTRUE.UseVisualStyleBackColor = True
        '
        'gbox_Loop
        '
        Me.gbox_Loop.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.gbox_Loop.BackgroundPanelImage = My.Resources.Resources.Fade_d_l
        Me.gbox_Loop.Controls.Add(Me.rbtn_LoopFalse)
        Me.gbox_Loop.Controls.Add(Me.rbtn_LoopTrue)
        Me.gbox_Loop.DrawGroupBorder = True
        Me.gbox_Loop.ForeColor = System.Drawing.Color.White
        Me.gbox_Loop.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbox_Loop.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.gbox_Loop.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbox_Loop.Location = New System.Drawing.Point(2, 260)
        Me.gbox_Loop.Name = "gbox_Loop"
        Me.gbox_Loop.Size = New System.Drawing.Size(402, 56)
        Me.gbox_Loop.TabIndex = 11
        Me.gbox_Loop.TabStop = False
        Me.gbox_Loop.Text = "Looping"
        Me.gbox_Loop.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbox_Loop.TextBorderColor = System.Drawing.Color.Black
        '
        'rbtn_LoopFalse
        '
        Me.rbtn_LoopFalse.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbtn_LoopFalse.BackgroundImage = My.Resources.Resources.x1_32
        Me.rbtn_LoopFalse.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.rbtn_LoopFalse.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.rbtn_LoopFalse.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbtn_LoopFalse.Location = New System.Drawing.Point(246, 18)
        Me.rbtn_LoopFalse.Name = "rbtn_LoopFalse"
        Me.rbtn_LoopFalse.Size = New System.Drawing.Size(119, 32)
        Me.rbtn_LoopFalse.TabIndex = 1
        Me.rbtn_LoopFalse.Text = "Play Once"
        Me.rbtn_LoopFalse.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rbtn_LoopFalse.UseVisualStyleBackColor = True
        '
        'rbtn_LoopTrue
        '
        Me.rbtn_LoopTrue.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbtn_LoopTrue.BackgroundImage = My.Resources.Resources.mobius32
        Me.rbtn_LoopTrue.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.rbtn_LoopTrue.Checked = True
        Me.rbtn_LoopTrue.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.rbtn_LoopTrue.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbtn_LoopTrue.Location = New System.Drawing.Point(38, 18)
        Me.rbtn_LoopTrue.Name = "rbtn_LoopTrue"
        Me.rbtn_LoopTrue.Size = New System.Drawing.Size(119, 32)
        Me.rbtn_LoopTrue.TabIndex = 0
        Me.rbtn_LoopTrue.TabStop = True
        Me.rbtn_LoopTrue.Text = "Loop"
        Me.rbtn_LoopTrue.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rbtn_LoopTrue.UseVisualStyleBackColor = True
        '
        'gbox_Layer
        '
        Me.gbox_Layer.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.gbox_Layer.BackgroundPanelImage = My.Resources.Resources.Fade_d_l
        Me.gbox_Layer.Controls.Add(Me.rbtn_BackgroundFalse)
        Me.gbox_Layer.Controls.Add(Me.rbtn_BackgroundTrue)
        Me.gbox_Layer.DrawGroupBorder = True
        Me.gbox_Layer.ForeColor = System.Drawing.Color.White
        Me.gbox_Layer.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbox_Layer.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.gbox_Layer.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbox_Layer.Location = New System.Drawing.Point(2, 192)
        Me.gbox_Layer.Name = "gbox_Layer"
        Me.gbox_Layer.Size = New System.Drawing.Size(402, 62)
        Me.gbox_Layer.TabIndex = 10
        Me.gbox_Layer.TabStop = False
        Me.gbox_Layer.Text = "Layer"
        Me.gbox_Layer.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbox_Layer.TextBorderColor = System.Drawing.Color.Black
        '
        'rbtn_BackgroundFalse
        '
        Me.rbtn_BackgroundFalse.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbtn_BackgroundFalse.BackgroundImage = My.Resources.Resources._Foreground
        Me.rbtn_BackgroundFalse.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.rbtn_BackgroundFalse.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.rbtn_BackgroundFalse.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbtn_BackgroundFalse.Location = New System.Drawing.Point(246, 19)
        Me.rbtn_BackgroundFalse.Name = "rbtn_BackgroundFalse"
        Me.rbtn_BackgroundFalse.Size = New System.Drawing.Size(119, 32)
        Me.rbtn_BackgroundFalse.TabIndex = 1
        Me.rbtn_BackgroundFalse.Text = "Foreground"
        Me.rbtn_BackgroundFalse.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rbtn_BackgroundFalse.UseVisualStyleBackColor = True
        '
        'rbtn_BackgroundTrue
        '
        Me.rbtn_BackgroundTrue.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbtn_BackgroundTrue.BackgroundImage = My.Resources.Resources._Background
        Me.rbtn_BackgroundTrue.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.rbtn_BackgroundTrue.Checked = True
        Me.rbtn_BackgroundTrue.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.rbtn_BackgroundTrue.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbtn_BackgroundTrue.Location = New System.Drawing.Point(38, 19)
        Me.rbtn_BackgroundTrue.Name = "rbtn_BackgroundTrue"
        Me.rbtn_BackgroundTrue.Size = New System.Drawing.Size(119, 32)
        Me.rbtn_BackgroundTrue.TabIndex = 0
        Me.rbtn_BackgroundTrue.TabStop = True
        Me.rbtn_BackgroundTrue.Text = "Background"
        Me.rbtn_BackgroundTrue.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rbtn_BackgroundTrue.UseVisualStyleBackColor = True
        '
        'gbox_ResizeOptions
        '
        Me.gbox_ResizeOptions.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.gbox_ResizeOptions.BackgroundPanelImage = My.Resources.Resources.Fade_d_l
        Me.gbox_ResizeOptions.Controls.Add(Me.rbtn_AutoZoom)
        Me.gbox_ResizeOptions.Controls.Add(Me.rbtn_ZoomCrop)
        Me.gbox_ResizeOptions.Controls.Add(Me.rbtn_stretch)
        Me.gbox_ResizeOptions.DrawGroupBorder = True
        Me.gbox_ResizeOptions.ForeColor = System.Drawing.Color.White
        Me.gbox_ResizeOptions.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbox_ResizeOptions.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.gbox_ResizeOptions.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbox_ResizeOptions.Location = New System.Drawing.Point(2, 130)
        Me.gbox_ResizeOptions.Name = "gbox_ResizeOptions"
        Me.gbox_ResizeOptions.Size = New System.Drawing.Size(402, 55)
        Me.gbox_ResizeOptions.TabIndex = 9
        Me.gbox_ResizeOptions.TabStop = False
        Me.gbox_ResizeOptions.Text = "Resize Options"
        Me.gbox_ResizeOptions.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbox_ResizeOptions.TextBorderColor = System.Drawing.Color.Black
        '
        'rbtn_AutoZoom
        '
        Me.rbtn_AutoZoom.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbtn_AutoZoom.BackgroundImage = My.Resources.Resources.Zoom
        Me.rbtn_AutoZoom.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.rbtn_AutoZoom.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.rbtn_AutoZoom.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbtn_AutoZoom.Location = New System.Drawing.Point(280, 17)
        Me.rbtn_AutoZoom.Name = "rbtn_AutoZoom"
        Me.rbtn_AutoZoom.Size = New System.Drawing.Size(119, 32)
        Me.rbtn_AutoZoom.TabIndex = 2
        Me.rbtn_AutoZoom.Text = "AutoZoom"
        Me.rbtn_AutoZoom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rbtn_AutoZoom.UseVisualStyleBackColor = True
        '
        'rbtn_ZoomCrop
        '
        Me.rbtn_ZoomCrop.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbtn_ZoomCrop.BackgroundImage = My.Resources.Resources.ZoomCrop
        Me.rbtn_ZoomCrop.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.rbtn_ZoomCrop.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.rbtn_ZoomCrop.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbtn_ZoomCrop.Location = New System.Drawing.Point(142, 17)
        Me.rbtn_ZoomCrop.Name = "rbtn_ZoomCrop"
        Me.rbtn_ZoomCrop.Size = New System.Drawing.Size(119, 32)
        Me.rbtn_ZoomCrop.TabIndex = 1
        Me.rbtn_ZoomCrop.Text = "Zoom and Crop"
        Me.rbtn_ZoomCrop.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rbtn_ZoomCrop.UseVisualStyleBackColor = True
        '
        'rbtn_stretch
        '
        Me.rbtn_stretch.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbtn_stretch.BackgroundImage = My.Resources.Resources.Stretch
        Me.rbtn_stretch.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.rbtn_stretch.Checked = True
        Me.rbtn_stretch.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.rbtn_stretch.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbtn_stretch.Location = New System.Drawing.Point(4, 17)
        Me.rbtn_stretch.Name = "rbtn_stretch"
        Me.rbtn_stretch.Size = New System.Drawing.Size(119, 34)
        Me.rbtn_stretch.TabIndex = 0
        Me.rbtn_stretch.TabStop = True
        Me.rbtn_stretch.Text = "Stretch to Fill"
        Me.rbtn_stretch.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rbtn_stretch.UseVisualStyleBackColor = True
        '
        'gbox_TransitionIN
        '
        Me.gbox_TransitionIN.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.gbox_TransitionIN.BackgroundPanelImage = My.Resources.Resources.Fade_d_l
        Me.gbox_TransitionIN.Controls.Add(Me.lblDuration)
        Me.gbox_TransitionIN.Controls.Add(Me.cbx_Transitions)
        Me.gbox_TransitionIN.Controls.Add(Me.txtDuration)
        Me.gbox_TransitionIN.Controls.Add(Me.cbx_EasingCurves)
        Me.gbox_TransitionIN.Controls.Add(Me.lblEasing)
        Me.gbox_TransitionIN.Controls.Add(Me.lblTransitions)
        Me.gbox_TransitionIN.DrawGroupBorder = True
        Me.gbox_TransitionIN.ForeColor = System.Drawing.Color.White
        Me.gbox_TransitionIN.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbox_TransitionIN.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.gbox_TransitionIN.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbox_TransitionIN.Location = New System.Drawing.Point(2, 3)
        Me.gbox_TransitionIN.Name = "gbox_TransitionIN"
        Me.gbox_TransitionIN.Size = New System.Drawing.Size(402, 114)
        Me.gbox_TransitionIN.TabIndex = 8
        Me.gbox_TransitionIN.TabStop = False
        Me.gbox_TransitionIN.Text = "Transitions"
        Me.gbox_TransitionIN.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbox_TransitionIN.TextBorderColor = System.Drawing.Color.Black
        '
        'lblDuration
        '
        Me.lblDuration.AutoSize = True
        Me.lblDuration.Location = New System.Drawing.Point(85, 85)
        Me.lblDuration.Name = "lblDuration"
        Me.lblDuration.Size = New System.Drawing.Size(47, 14)
        Me.lblDuration.TabIndex = 6
        Me.lblDuration.Text = "Duration"
        '
        'cbx_Transitions
        '
        Me.cbx_Transitions.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbx_Transitions.FormattingEnabled = True
        Me.cbx_Transitions.Location = New System.Drawing.Point(23, 19)
        Me.cbx_Transitions.Name = "cbx_Transitions"
        Me.cbx_Transitions.Size = New System.Drawing.Size(218, 24)
        Me.cbx_Transitions.TabIndex = 1
        '
        'txtDuration
        '
        Me.txtDuration.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDuration.Location = New System.Drawing.Point(23, 79)
        Me.txtDuration.Name = "txtDuration"
        Me.txtDuration.Size = New System.Drawing.Size(56, 23)
        Me.txtDuration.TabIndex = 5
        '
        'cbx_EasingCurves
        '
        Me.cbx_EasingCurves.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbx_EasingCurves.FormattingEnabled = True
        Me.cbx_EasingCurves.Location = New System.Drawing.Point(23, 49)
        Me.cbx_EasingCurves.Name = "cbx_EasingCurves"
        Me.cbx_EasingCurves.Size = New System.Drawing.Size(218, 24)
        Me.cbx_EasingCurves.TabIndex = 2
        '
        'lblEasing
        '
        Me.lblEasing.AutoSize = True
        Me.lblEasing.Location = New System.Drawing.Point(247, 54)
        Me.lblEasing.Name = "lblEasing"
        Me.lblEasing.Size = New System.Drawing.Size(77, 14)
        Me.lblEasing.TabIndex = 4
        Me.lblEasing.Text = "Easing Curves"
        '
        'lblTransitions
        '
        Me.lblTransitions.AutoSize = True
        Me.lblTransitions.Location = New System.Drawing.Point(247, 24)
        Me.lblTransitions.Name = "lblTransitions"
        Me.lblTransitions.Size = New System.Drawing.Size(60, 14)
        Me.lblTransitions.TabIndex = 3
        Me.lblTransitions.Text = "Transitions"
        '
        'btnLoadDefaultProperties
        '
        Me.btnLoadDefaultProperties.BackColor = System.Drawing.Color.DimGray
        Me.btnLoadDefaultProperties.ForeColor = System.Drawing.Color.White
        Me.btnLoadDefaultProperties.Location = New System.Drawing.Point(12, 31)
        Me.btnLoadDefaultProperties.Name = "btnLoadDefaultProperties"
        Me.btnLoadDefaultProperties.Size = New System.Drawing.Size(185, 23)
        Me.btnLoadDefaultProperties.TabIndex = 17
        Me.btnLoadDefaultProperties.Text = "Apply my Default Properties"
        Me.btnLoadDefaultProperties.UseVisualStyleBackColor = False
        '
        'myGbx_Properties
        '
        Me.myGbx_Properties.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.myGbx_Properties.BackgroundPanelImage = My.Resources.Resources.Fade_d_l
        Me.myGbx_Properties.Controls.Add(Me.btnLoadFactoryDefaultProperties)
        Me.myGbx_Properties.Controls.Add(Me.btnLoadDefaultProperties)
        Me.myGbx_Properties.Controls.Add(Me.chkSetToDefault)
        Me.myGbx_Properties.DrawGroupBorder = True
        Me.myGbx_Properties.ForeColor = System.Drawing.Color.White
        Me.myGbx_Properties.GroupBorderColor = System.Drawing.Color.DimGray
        Me.myGbx_Properties.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.myGbx_Properties.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.myGbx_Properties.Location = New System.Drawing.Point(3, 665)
        Me.myGbx_Properties.Name = "myGbx_Properties"
        Me.myGbx_Properties.Size = New System.Drawing.Size(402, 94)
        Me.myGbx_Properties.TabIndex = 18
        Me.myGbx_Properties.TabStop = False
        Me.myGbx_Properties.Text = "Clip Property Controls"
        Me.myGbx_Properties.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.myGbx_Properties.TextBorderColor = System.Drawing.Color.Black
        '
        'btnLoadFactoryDefaultProperties
        '
        Me.btnLoadFactoryDefaultProperties.BackColor = System.Drawing.Color.DimGray
        Me.btnLoadFactoryDefaultProperties.ForeColor = System.Drawing.Color.White
        Me.btnLoadFactoryDefaultProperties.Location = New System.Drawing.Point(206, 31)
        Me.btnLoadFactoryDefaultProperties.Name = "btnLoadFactoryDefaultProperties"
        Me.btnLoadFactoryDefaultProperties.Size = New System.Drawing.Size(185, 23)
        Me.btnLoadFactoryDefaultProperties.TabIndex = 18
        Me.btnLoadFactoryDefaultProperties.Text = "Apply Factory Default Properties"
        Me.btnLoadFactoryDefaultProperties.UseVisualStyleBackColor = False
        '
        'diaMediaBtnOptions
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(409, 824)
        Me.Controls.Add(Me.myGbx_Properties)
        Me.Controls.Add(Me.myGbx_BorderColor)
        Me.Controls.Add(Me.myGbx_HotKey)
        Me.Controls.Add(Me.gbox_CloseMethod)
        Me.Controls.Add(Me.gbox_AutoClose)
        Me.Controls.Add(Me.gbox_Audio)
        Me.Controls.Add(Me.gbox_Loop)
        Me.Controls.Add(Me.gbox_Layer)
        Me.Controls.Add(Me.gbox_ResizeOptions)
        Me.Controls.Add(Me.gbox_TransitionIN)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "diaMediaBtnOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Media Options"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.myGbx_BorderColor.ResumeLayout(False)
        Me.myGbx_HotKey.ResumeLayout(False)
        Me.myGbx_HotKey.PerformLayout()
        Me.gbox_CloseMethod.ResumeLayout(False)
        Me.gbox_AutoClose.ResumeLayout(False)
        Me.gbox_Audio.ResumeLayout(False)
        Me.gbox_Loop.ResumeLayout(False)
        Me.gbox_Layer.ResumeLayout(False)
        Me.gbox_ResizeOptions.ResumeLayout(False)
        Me.gbox_TransitionIN.ResumeLayout(False)
        Me.gbox_TransitionIN.PerformLayout()
        Me.myGbx_Properties.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents rbtn_LoopFalse As System.Windows.Forms.RadioButton
    Friend WithEvents rbtn_LoopTrue As System.Windows.Forms.RadioButton
    Friend WithEvents rbtn_BackgroundFalse As System.Windows.Forms.RadioButton
    Friend WithEvents rbtn_BackgroundTrue As System.Windows.Forms.RadioButton
    Friend WithEvents rbtn_RenderAudioFALSE As System.Windows.Forms.RadioButton
    Friend WithEvents rbtn_RenderAudioTRUE As System.Windows.Forms.RadioButton
    Friend WithEvents rbtn_AutoCloseFALSE As System.Windows.Forms.RadioButton
    Friend WithEvents rbtn_AutoCloseTRUE As System.Windows.Forms.RadioButton
    Friend WithEvents cbox_HotKeyValue As System.Windows.Forms.ComboBox
    Friend WithEvents lblCntrl As System.Windows.Forms.Label
    Friend WithEvents chkSetToDefault As System.Windows.Forms.CheckBox
    Friend WithEvents lblDuration As System.Windows.Forms.Label
    Friend WithEvents txtDuration As System.Windows.Forms.TextBox
    Friend WithEvents lblEasing As System.Windows.Forms.Label
    Friend WithEvents lblTransitions As System.Windows.Forms.Label
    Friend WithEvents cbx_EasingCurves As System.Windows.Forms.ComboBox
    Friend WithEvents cbx_Transitions As System.Windows.Forms.ComboBox
    Friend WithEvents btnClearHotKey As System.Windows.Forms.Button
    Friend WithEvents cbx_StopMethods As System.Windows.Forms.ComboBox
    Friend WithEvents rbtn_ZoomCrop As System.Windows.Forms.RadioButton
    Friend WithEvents rbtn_stretch As System.Windows.Forms.RadioButton
    Friend WithEvents rbtn_AutoZoom As System.Windows.Forms.RadioButton
    Friend WithEvents lblUserSelectedColor As System.Windows.Forms.Label
    Friend WithEvents gbox_TransitionIN As IxmeVik.myGroupbox
    Friend WithEvents gbox_ResizeOptions As IxmeVik.myGroupbox
    Friend WithEvents gbox_Layer As IxmeVik.myGroupbox
    Friend WithEvents gbox_Loop As IxmeVik.myGroupbox
    Friend WithEvents gbox_Audio As IxmeVik.myGroupbox
    Friend WithEvents gbox_AutoClose As IxmeVik.myGroupbox
    Friend WithEvents gbox_CloseMethod As IxmeVik.myGroupbox
    Friend WithEvents myGbx_HotKey As IxmeVik.myGroupbox
    Friend WithEvents myGbx_BorderColor As IxmeVik.myGroupbox

    Friend WithEvents btnLoadDefaultProperties As System.Windows.Forms.Button
    Friend WithEvents myGbx_Properties As IxmeVik.myGroupbox
    Friend WithEvents btnLoadFactoryDefaultProperties As System.Windows.Forms.Button
End Class
