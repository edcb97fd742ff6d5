<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class diaNDIOutputSettings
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
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.gbxNDISettings = New IxmeVik.myGroupbox()
        Me.gbx_NDI_4 = New IxmeVik.myGroupbox()
        Me.btnRemoveNDI_4 = New System.Windows.Forms.Button()
        Me.cbx_NDI_4_CapID = New System.Windows.Forms.ComboBox()
        Me.gbx_NDI_3 = New IxmeVik.myGroupbox()
        Me.btnRemoveNDI_3 = New System.Windows.Forms.Button()
        Me.cbx_NDI_3_CapID = New System.Windows.Forms.ComboBox()
        Me.gbx_NDI_2 = New IxmeVik.myGroupbox()
        Me.btnRemoveNDI_2 = New System.Windows.Forms.Button()
        Me.cbx_NDI_2_CapID = New System.Windows.Forms.ComboBox()
        Me.gbx_NDI_1 = New IxmeVik.myGroupbox()
        Me.btnRemoveNDI_1 = New System.Windows.Forms.Button()
        Me.cbx_NDI_1_CapID = New System.Windows.Forms.ComboBox()
        Me.pbxNDI_Logo = New System.Windows.Forms.PictureBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.gbxNDISettings.SuspendLayout()
        Me.gbx_NDI_4.SuspendLayout()
        Me.gbx_NDI_3.SuspendLayout()
        Me.gbx_NDI_2.SuspendLayout()
        Me.gbx_NDI_1.SuspendLayout()
        CType(Me.pbxNDI_Logo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        Me.Cancel_Button.Location = New System.Drawing.Point(275, 3)
        Me.Cancel_Button.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(78, 43)
        Me.Cancel_Button.TabIndex = 3
        Me.Cancel_Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Button1, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.ForeColor = System.Drawing.Color.White
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(246, 461)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(204, 55)
        Me.TableLayoutPanel1.TabIndex = 4
        '
        'Button1
        '
        Me.Button1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Button1.BackgroundImage = My.Resources.Resources.Knob_Cancel
        Me.Button1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Button1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button1.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Button1.FlatAppearance.BorderSize = 0
        Me.Button1.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
        Me.Button1.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlDark
        Me.Button1.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlDark
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Location = New System.Drawing.Point(111, 6)
        Me.Button1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(84, 43)
        Me.Button1.TabIndex = 1
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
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
        'gbxNDISettings
        '
        Me.gbxNDISettings.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.gbxNDISettings.BackgroundPanelImage = My.Resources.Resources.Fade_d_l
        Me.gbxNDISettings.Controls.Add(Me.gbx_NDI_4)
        Me.gbxNDISettings.Controls.Add(Me.gbx_NDI_3)
        Me.gbxNDISettings.Controls.Add(Me.gbx_NDI_2)
        Me.gbxNDISettings.Controls.Add(Me.gbx_NDI_1)
        Me.gbxNDISettings.DrawGroupBorder = True
        Me.gbxNDISettings.ForeColor = System.Drawing.Color.White
        Me.gbxNDISettings.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbxNDISettings.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.gbxNDISettings.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbxNDISettings.Location = New System.Drawing.Point(12, 12)
        Me.gbxNDISettings.Name = "gbxNDISettings"
        Me.gbxNDISettings.Size = New System.Drawing.Size(430, 415)
        Me.gbxNDISettings.TabIndex = 8
        Me.gbxNDISettings.TabStop = False
        Me.gbxNDISettings.Text = "NDI Settings"
        Me.gbxNDISettings.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbxNDISettings.TextBorderColor = System.Drawing.Color.Black
        '
        'gbx_NDI_4
        '
        Me.gbx_NDI_4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.gbx_NDI_4.BackgroundPanelImage = My.Resources.Resources.Fade_d_l
        Me.gbx_NDI_4.Controls.Add(Me.btnRemoveNDI_4)
        Me.gbx_NDI_4.Controls.Add(Me.cbx_NDI_4_CapID)
        Me.gbx_NDI_4.DrawGroupBorder = True
        Me.gbx_NDI_4.ForeColor = System.Drawing.Color.White
        Me.gbx_NDI_4.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbx_NDI_4.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.gbx_NDI_4.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbx_NDI_4.Location = New System.Drawing.Point(23, 297)
        Me.gbx_NDI_4.Name = "gbx_NDI_4"
        Me.gbx_NDI_4.Size = New System.Drawing.Size(380, 75)
        Me.gbx_NDI_4.TabIndex = 13
        Me.gbx_NDI_4.TabStop = False
        Me.gbx_NDI_4.Text = "NDI 4 Settings"
        Me.gbx_NDI_4.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbx_NDI_4.TextBorderColor = System.Drawing.Color.Black
        '
        'btnRemoveNDI_4
        '
        Me.btnRemoveNDI_4.BackColor = System.Drawing.Color.Transparent
        Me.btnRemoveNDI_4.ForeColor = System.Drawing.Color.Black
        Me.btnRemoveNDI_4.Location = New System.Drawing.Point(318, 18)
        Me.btnRemoveNDI_4.Name = "btnRemoveNDI_4"
        Me.btnRemoveNDI_4.Size = New System.Drawing.Size(55, 23)
        Me.btnRemoveNDI_4.TabIndex = 2
        Me.btnRemoveNDI_4.Text = "Remove"
        Me.btnRemoveNDI_4.UseVisualStyleBackColor = False
        '
        'cbx_NDI_4_CapID
        '
        Me.cbx_NDI_4_CapID.FormattingEnabled = True
        Me.cbx_NDI_4_CapID.Location = New System.Drawing.Point(6, 19)
        Me.cbx_NDI_4_CapID.Name = "cbx_NDI_4_CapID"
        Me.cbx_NDI_4_CapID.Size = New System.Drawing.Size(306, 21)
        Me.cbx_NDI_4_CapID.TabIndex = 0
        Me.cbx_NDI_4_CapID.Text = "Not Set"
        '
        'gbx_NDI_3
        '
        Me.gbx_NDI_3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.gbx_NDI_3.BackgroundPanelImage = My.Resources.Resources.Fade_d_l
        Me.gbx_NDI_3.Controls.Add(Me.btnRemoveNDI_3)
        Me.gbx_NDI_3.Controls.Add(Me.cbx_NDI_3_CapID)
        Me.gbx_NDI_3.DrawGroupBorder = True
        Me.gbx_NDI_3.ForeColor = System.Drawing.Color.White
        Me.gbx_NDI_3.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbx_NDI_3.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.gbx_NDI_3.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbx_NDI_3.Location = New System.Drawing.Point(23, 209)
        Me.gbx_NDI_3.Name = "gbx_NDI_3"
        Me.gbx_NDI_3.Size = New System.Drawing.Size(380, 75)
        Me.gbx_NDI_3.TabIndex = 12
        Me.gbx_NDI_3.TabStop = False
        Me.gbx_NDI_3.Text = "NDI 3 Settings"
        Me.gbx_NDI_3.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbx_NDI_3.TextBorderColor = System.Drawing.Color.Black
        '
        'btnRemoveNDI_3
        '
        Me.btnRemoveNDI_3.BackColor = System.Drawing.Color.Transparent
        Me.btnRemoveNDI_3.ForeColor = System.Drawing.Color.Black
        Me.btnRemoveNDI_3.Location = New System.Drawing.Point(318, 19)
        Me.btnRemoveNDI_3.Name = "btnRemoveNDI_3"
        Me.btnRemoveNDI_3.Size = New System.Drawing.Size(55, 23)
        Me.btnRemoveNDI_3.TabIndex = 2
        Me.btnRemoveNDI_3.Text = "Remove"
        Me.btnRemoveNDI_3.UseVisualStyleBackColor = False
        '
        'cbx_NDI_3_CapID
        '
        Me.cbx_NDI_3_CapID.FormattingEnabled = True
        Me.cbx_NDI_3_CapID.Location = New System.Drawing.Point(6, 19)
        Me.cbx_NDI_3_CapID.Name = "cbx_NDI_3_CapID"
        Me.cbx_NDI_3_CapID.Size = New System.Drawing.Size(306, 21)
        Me.cbx_NDI_3_CapID.TabIndex = 0
        Me.cbx_NDI_3_CapID.Text = "Not Set"
        '
        'gbx_NDI_2
        '
        Me.gbx_NDI_2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.gbx_NDI_2.BackgroundPanelImage = My.Resources.Resources.Fade_d_l
        Me.gbx_NDI_2.Controls.Add(Me.btnRemoveNDI_2)
        Me.gbx_NDI_2.Controls.Add(Me.cbx_NDI_2_CapID)
        Me.gbx_NDI_2.DrawGroupBorder = True
        Me.gbx_NDI_2.ForeColor = System.Drawing.Color.White
        Me.gbx_NDI_2.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbx_NDI_2.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.gbx_NDI_2.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbx_NDI_2.Location = New System.Drawing.Point(23, 121)
        Me.gbx_NDI_2.Name = "gbx_NDI_2"
        Me.gbx_NDI_2.Size = New System.Drawing.Size(380, 75)
        Me.gbx_NDI_2.TabIndex = 11
        Me.gbx_NDI_2.TabStop = False
        Me.gbx_NDI_2.Text = "NDI 2 Settings"
        Me.gbx_NDI_2.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbx_NDI_2.TextBorderColor = System.Drawing.Color.Black
        '
        'btnRemoveNDI_2
        '
        Me.btnRemoveNDI_2.BackColor = System.Drawing.Color.Transparent
        Me.btnRemoveNDI_2.ForeColor = System.Drawing.Color.Black
        Me.btnRemoveNDI_2.Location = New System.Drawing.Point(318, 19)
        Me.btnRemoveNDI_2.Name = "btnRemoveNDI_2"
        Me.btnRemoveNDI_2.Size = New System.Drawing.Size(55, 23)
        Me.btnRemoveNDI_2.TabIndex = 2
        Me.btnRemoveNDI_2.Text = "Remove"
        Me.btnRemoveNDI_2.UseVisualStyleBackColor = False
        '
        'cbx_NDI_2_CapID
        '
        Me.cbx_NDI_2_CapID.FormattingEnabled = True
        Me.cbx_NDI_2_CapID.Location = New System.Drawing.Point(6, 19)
        Me.cbx_NDI_2_CapID.Name = "cbx_NDI_2_CapID"
        Me.cbx_NDI_2_CapID.Size = New System.Drawing.Size(306, 21)
        Me.cbx_NDI_2_CapID.TabIndex = 0
        Me.cbx_NDI_2_CapID.Text = "Not Set"
        '
        'gbx_NDI_1
        '
        Me.gbx_NDI_1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.gbx_NDI_1.BackgroundPanelImage = My.Resources.Resources.Fade_d_l
        Me.gbx_NDI_1.Controls.Add(Me.btnRemoveNDI_1)
        Me.gbx_NDI_1.Controls.Add(Me.cbx_NDI_1_CapID)
        Me.gbx_NDI_1.DrawGroupBorder = True
        Me.gbx_NDI_1.ForeColor = System.Drawing.Color.White
        Me.gbx_NDI_1.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbx_NDI_1.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.gbx_NDI_1.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbx_NDI_1.Location = New System.Drawing.Point(23, 33)
        Me.gbx_NDI_1.Name = "gbx_NDI_1"
        Me.gbx_NDI_1.Size = New System.Drawing.Size(380, 75)
        Me.gbx_NDI_1.TabIndex = 10
        Me.gbx_NDI_1.TabStop = False
        Me.gbx_NDI_1.Text = "NDI 1 Settings"
        Me.gbx_NDI_1.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbx_NDI_1.TextBorderColor = System.Drawing.Color.Black
        '
        'btnRemoveNDI_1
        '
        Me.btnRemoveNDI_1.BackColor = System.Drawing.Color.Transparent
        Me.btnRemoveNDI_1.ForeColor = System.Drawing.Color.Black
        Me.btnRemoveNDI_1.Location = New System.Drawing.Point(319, 17)
        Me.btnRemoveNDI_1.Name = "btnRemoveNDI_1"
        Me.btnRemoveNDI_1.Size = New System.Drawing.Size(55, 23)
        Me.btnRemoveNDI_1.TabIndex = 1
        Me.btnRemoveNDI_1.Text = "Remove"
        Me.btnRemoveNDI_1.UseVisualStyleBackColor = False
        '
        'cbx_NDI_1_CapID
        '
        Me.cbx_NDI_1_CapID.FormattingEnabled = True
        Me.cbx_NDI_1_CapID.Location = New System.Drawing.Point(6, 19)
        Me.cbx_NDI_1_CapID.Name = "cbx_NDI_1_CapID"
        Me.cbx_NDI_1_CapID.Size = New System.Drawing.Size(306, 21)
        Me.cbx_NDI_1_CapID.TabIndex = 0
        Me.cbx_NDI_1_CapID.Text = "Not Set"
        '
        'pbxNDI_Logo
        '
        Me.pbxNDI_Logo.BackColor = System.Drawing.Color.Transparent
        Me.pbxNDI_Logo.BackgroundImage = My.Resources.Resources.NewTek_NDI_150x84
        Me.pbxNDI_Logo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pbxNDI_Logo.Location = New System.Drawing.Point(12, 433)
        Me.pbxNDI_Logo.Name = "pbxNDI_Logo"
        Me.pbxNDI_Logo.Size = New System.Drawing.Size(180, 90)
        Me.pbxNDI_Logo.TabIndex = 9
        Me.pbxNDI_Logo.TabStop = False
        '
        'diaNDIOutputSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(462, 529)
        Me.Controls.Add(Me.pbxNDI_Logo)
        Me.Controls.Add(Me.gbxNDISettings)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "diaNDIOutputSettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "NDI Output Settings"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.gbxNDISettings.ResumeLayout(False)
        Me.gbx_NDI_4.ResumeLayout(False)
        Me.gbx_NDI_3.ResumeLayout(False)
        Me.gbx_NDI_2.ResumeLayout(False)
        Me.gbx_NDI_1.ResumeLayout(False)
        CType(Me.pbxNDI_Logo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents gbxNDISettings As IxmeVik.myGroupbox
    Friend WithEvents gbx_NDI_4 As IxmeVik.myGroupbox
    Friend WithEvents btnRemoveNDI_4 As System.Windows.Forms.Button
    Friend WithEvents cbx_NDI_4_CapID As System.Windows.Forms.ComboBox
    Friend WithEvents gbx_NDI_3 As IxmeVik.myGroupbox
    Friend WithEvents btnRemoveNDI_3 As System.Windows.Forms.Button
    Friend WithEvents cbx_NDI_3_CapID As System.Windows.Forms.ComboBox
    Friend WithEvents gbx_NDI_2 As IxmeVik.myGroupbox
    Friend WithEvents btnRemoveNDI_2 As System.Windows.Forms.Button
    Friend WithEvents cbx_NDI_2_CapID As System.Windows.Forms.ComboBox
    Friend WithEvents gbx_NDI_1 As IxmeVik.myGroupbox
    Friend WithEvents btnRemoveNDI_1 As System.Windows.Forms.Button
    Friend WithEvents cbx_NDI_1_CapID As System.Windows.Forms.ComboBox
    Friend WithEvents pbxNDI_Logo As System.Windows.Forms.PictureBox
End Class
