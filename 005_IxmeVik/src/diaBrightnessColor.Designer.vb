<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class diaBrightnessColor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(diaBrightnessColor))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.gboxBrightness = New IxmeVik.myGroupbox()
        Me.cboxBright = New System.Windows.Forms.ComboBox()
        Me.lblPercentage = New System.Windows.Forms.Label()
        Me.lblStops = New System.Windows.Forms.Label()
        Me.lblND = New System.Windows.Forms.Label()
        Me.cbox_Stops = New System.Windows.Forms.ComboBox()
        Me.cbox_ND = New System.Windows.Forms.ComboBox()
        Me.gbox_Canvases = New IxmeVik.myGroupbox()
        Me.lstCanvases = New System.Windows.Forms.ListBox()
        Me.gbox_Color = New IxmeVik.myGroupbox()
        Me.btnKelvinReset = New System.Windows.Forms.Button()
        Me.lblKelvin = New System.Windows.Forms.Label()
        Me.sbKelvin = New System.Windows.Forms.HScrollBar()
        Me.txtKelvin = New System.Windows.Forms.TextBox()
        Me.lblBlue = New System.Windows.Forms.Label()
        Me.lblGreen = New System.Windows.Forms.Label()
        Me.lblRed = New System.Windows.Forms.Label()
        Me.sbBlue = New System.Windows.Forms.HScrollBar()
        Me.sbGreen = New System.Windows.Forms.HScrollBar()
        Me.sbRed = New System.Windows.Forms.HScrollBar()
        Me.txtRed = New System.Windows.Forms.TextBox()
        Me.txtBlue = New System.Windows.Forms.TextBox()
        Me.txtGreen = New System.Windows.Forms.TextBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.gboxBrightness.SuspendLayout()
        Me.gbox_Canvases.SuspendLayout()
        Me.gbox_Color.SuspendLayout()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(328, 319)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(159, 44)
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
        Me.Cancel_Button.Location = New System.Drawing.Point(82, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(74, 38)
        Me.Cancel_Button.TabIndex = 3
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
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(73, 38)
        Me.OK_Button.TabIndex = 2
        Me.OK_Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'gboxBrightness
        '
        Me.gboxBrightness.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.gboxBrightness.BackgroundPanelImage = CType(resources.GetObject("gboxBrightness.BackgroundPanelImage"), System.Drawing.Image)
        Me.gboxBrightness.Controls.Add(Me.cboxBright)
        Me.gboxBrightness.Controls.Add(Me.lblPercentage)
        Me.gboxBrightness.Controls.Add(Me.lblStops)
        Me.gboxBrightness.Controls.Add(Me.lblND)
        Me.gboxBrightness.Controls.Add(Me.cbox_Stops)
        Me.gboxBrightness.Controls.Add(Me.cbox_ND)
        Me.gboxBrightness.DrawGroupBorder = True
        Me.gboxBrightness.Enabled = False
        Me.gboxBrightness.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gboxBrightness.ForeColor = System.Drawing.Color.White
        Me.gboxBrightness.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gboxBrightness.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.gboxBrightness.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gboxBrightness.Location = New System.Drawing.Point(185, 12)
        Me.gboxBrightness.Name = "gboxBrightness"
        Me.gboxBrightness.Size = New System.Drawing.Size(310, 69)
        Me.gboxBrightness.TabIndex = 1
        Me.gboxBrightness.TabStop = False
        Me.gboxBrightness.Text = "Brightness"
        Me.gboxBrightness.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gboxBrightness.TextBorderColor = System.Drawing.Color.Black
        '
        'cboxBright
        '
        Me.cboxBright.FormattingEnabled = True
        Me.cboxBright.Items.AddRange(New Object() {"150", "145", "140", "135", "130", "125", "120", "115", "110", "105", "100", "95", "90", "85", "80", "75", "70", "65", "60", "55", "50", "45", "40", "35", "30", "25", "20", "15", "12.5", "10", "6.25", "5"})
        Me.cboxBright.Location = New System.Drawing.Point(216, 35)
        Me.cboxBright.Name = "cboxBright"
        Me.cboxBright.Size = New System.Drawing.Size(75, 24)
        Me.cboxBright.TabIndex = 7
        '
        'lblPercentage
        '
        Me.lblPercentage.AutoSize = True
        Me.lblPercentage.Location = New System.Drawing.Point(217, 18)
        Me.lblPercentage.Name = "lblPercentage"
        Me.lblPercentage.Size = New System.Drawing.Size(74, 16)
        Me.lblPercentage.TabIndex = 5
        Me.lblPercentage.Text = "Percentage"
        '
        'lblStops
        '
        Me.lblStops.AutoSize = True
        Me.lblStops.Location = New System.Drawing.Point(116, 19)
        Me.lblStops.Name = "lblStops"
        Me.lblStops.Size = New System.Drawing.Size(67, 16)
        Me.lblStops.TabIndex = 4
        Me.lblStops.Text = "# of Stops"
        '
        'lblND
        '
        Me.lblND.AutoSize = True
        Me.lblND.Location = New System.Drawing.Point(16, 19)
        Me.lblND.Name = "lblND"
        Me.lblND.Size = New System.Drawing.Size(59, 16)
        Me.lblND.TabIndex = 3
        Me.lblND.Text = "ND Filter"
        '
        'cbox_Stops
        '
        Me.cbox_Stops.FormattingEnabled = True
        Me.cbox_Stops.Items.AddRange(New Object() {"0 Stop", ".5 Stop", "1 Stop", "2 Stops", "3 Stops", "4 Stops"})
        Me.cbox_Stops.Location = New System.Drawing.Point(117, 35)
        Me.cbox_Stops.Name = "cbox_Stops"
        Me.cbox_Stops.Size = New System.Drawing.Size(85, 24)
        Me.cbox_Stops.TabIndex = 1
        Me.cbox_Stops.Text = "0 Stop"
        '
        'cbox_ND
        '
        Me.cbox_ND.FormattingEnabled = True
        Me.cbox_ND.Items.AddRange(New Object() {"ND 0.0", "ND 0.15", "ND 0.3", "ND 0.6", "ND 0.9", "ND 1.2"})
        Me.cbox_ND.Location = New System.Drawing.Point(14, 35)
        Me.cbox_ND.Name = "cbox_ND"
        Me.cbox_ND.Size = New System.Drawing.Size(85, 24)
        Me.cbox_ND.TabIndex = 0
        Me.cbox_ND.Text = "ND 0.0"
        '
        'gbox_Canvases
        '
        Me.gbox_Canvases.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.gbox_Canvases.BackgroundPanelImage = My.Resources.Resources.Fade_d_l
        Me.gbox_Canvases.Controls.Add(Me.lstCanvases)
        Me.gbox_Canvases.DrawGroupBorder = True
        Me.gbox_Canvases.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbox_Canvases.ForeColor = System.Drawing.Color.White
        Me.gbox_Canvases.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbox_Canvases.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.gbox_Canvases.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbox_Canvases.Location = New System.Drawing.Point(12, 12)
        Me.gbox_Canvases.Name = "gbox_Canvases"
        Me.gbox_Canvases.Size = New System.Drawing.Size(153, 276)
        Me.gbox_Canvases.TabIndex = 2
        Me.gbox_Canvases.TabStop = False
        Me.gbox_Canvases.Text = "Canvases"
        Me.gbox_Canvases.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbox_Canvases.TextBorderColor = System.Drawing.Color.Black
        '
        'lstCanvases
        '
        Me.lstCanvases.BackColor = System.Drawing.Color.Black
        Me.lstCanvases.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstCanvases.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstCanvases.ForeColor = System.Drawing.Color.White
        Me.lstCanvases.FormattingEnabled = True
        Me.lstCanvases.ItemHeight = 16
        Me.lstCanvases.Location = New System.Drawing.Point(6, 19)
        Me.lstCanvases.Margin = New System.Windows.Forms.Padding(0)
        Me.lstCanvases.Name = "lstCanvases"
        Me.lstCanvases.Size = New System.Drawing.Size(140, 242)
        Me.lstCanvases.TabIndex = 0
        '
        'gbox_Color
        '
        Me.gbox_Color.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.gbox_Color.BackgroundPanelImage = CType(resources.GetObject("gbox_Color.BackgroundPanelImage"), System.Drawing.Image)
        Me.gbox_Color.Controls.Add(Me.btnKelvinReset)
        Me.gbox_Color.Controls.Add(Me.lblKelvin)
        Me.gbox_Color.Controls.Add(Me.sbKelvin)
        Me.gbox_Color.Controls.Add(Me.txtKelvin)
        Me.gbox_Color.Controls.Add(Me.lblBlue)
        Me.gbox_Color.Controls.Add(Me.lblGreen)
        Me.gbox_Color.Controls.Add(Me.lblRed)
        Me.gbox_Color.Controls.Add(Me.sbBlue)
        Me.gbox_Color.Controls.Add(Me.sbGreen)
        Me.gbox_Color.Controls.Add(Me.sbRed)
        Me.gbox_Color.Controls.Add(Me.txtRed)
        Me.gbox_Color.Controls.Add(Me.txtBlue)
        Me.gbox_Color.Controls.Add(Me.txtGreen)
        Me.gbox_Color.DrawGroupBorder = True
        Me.gbox_Color.Enabled = False
        Me.gbox_Color.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbox_Color.ForeColor = System.Drawing.Color.White
        Me.gbox_Color.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbox_Color.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.gbox_Color.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbox_Color.Location = New System.Drawing.Point(185, 87)
        Me.gbox_Color.Name = "gbox_Color"
        Me.gbox_Color.Size = New System.Drawing.Size(310, 153)
        Me.gbox_Color.TabIndex = 3
        Me.gbox_Color.TabStop = False
        Me.gbox_Color.Text = "Color"
        Me.gbox_Color.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbox_Color.TextBorderColor = System.Drawing.Color.Black
        '
        'btnKelvinReset
        '
        Me.btnKelvinReset.Location = New System.Drawing.Point(163, 120)
        Me.btnKelvinReset.Name = "btnKelvinReset"
        Me.btnKelvinReset.Size = New System.Drawing.Size(58, 23)
        Me.btnKelvinReset.TabIndex = 17
        Me.btnKelvinReset.Text = "Reset"
        Me.btnKelvinReset.UseVisualStyleBackColor = True
        '
        'lblKelvin
        '
        Me.lblKelvin.AutoSize = True
        Me.lblKelvin.Location = New System.Drawing.Point(227, 97)
        Me.lblKelvin.Name = "lblKelvin"
        Me.lblKelvin.Size = New System.Drawing.Size(52, 16)
        Me.lblKelvin.TabIndex = 16
        Me.lblKelvin.Text = "Temp K"
        '
        'sbKelvin
        '
        Me.sbKelvin.LargeChange = 1
        Me.sbKelvin.Location = New System.Drawing.Point(19, 94)
        Me.sbKelvin.Maximum = 40000
        Me.sbKelvin.Minimum = 1000
        Me.sbKelvin.Name = "sbKelvin"
        Me.sbKelvin.Size = New System.Drawing.Size(141, 20)
        Me.sbKelvin.TabIndex = 15
        Me.sbKelvin.Value = 6614
        '
        'txtKelvin
        '
        Me.txtKelvin.Location = New System.Drawing.Point(163, 94)
        Me.txtKelvin.Name = "txtKelvin"
        Me.txtKelvin.Size = New System.Drawing.Size(58, 22)
        Me.txtKelvin.TabIndex = 14
        Me.txtKelvin.Text = "1000"
        '
        'lblBlue
        '
        Me.lblBlue.BackColor = System.Drawing.Color.Blue
        Me.lblBlue.Location = New System.Drawing.Point(203, 68)
        Me.lblBlue.Name = "lblBlue"
        Me.lblBlue.Size = New System.Drawing.Size(55, 18)
        Me.lblBlue.TabIndex = 13
        '
        'lblGreen
        '
        Me.lblGreen.BackColor = System.Drawing.Color.Green
        Me.lblGreen.Location = New System.Drawing.Point(203, 45)
        Me.lblGreen.Name = "lblGreen"
        Me.lblGreen.Size = New System.Drawing.Size(55, 18)
        Me.lblGreen.TabIndex = 12
        '
        'lblRed
        '
        Me.lblRed.BackColor = System.Drawing.Color.Red
        Me.lblRed.Location = New System.Drawing.Point(203, 22)
        Me.lblRed.Name = "lblRed"
        Me.lblRed.Size = New System.Drawing.Size(55, 18)
        Me.lblRed.TabIndex = 11
        '
        'sbBlue
        '
        Me.sbBlue.LargeChange = 1
        Me.sbBlue.Location = New System.Drawing.Point(19, 68)
        Me.sbBlue.Maximum = 255
        Me.sbBlue.Name = "sbBlue"
        Me.sbBlue.Size = New System.Drawing.Size(141, 20)
        Me.sbBlue.TabIndex = 10
        Me.sbBlue.Value = 255
        '
        'sbGreen
        '
        Me.sbGreen.LargeChange = 1
        Me.sbGreen.Location = New System.Drawing.Point(19, 45)
        Me.sbGreen.Maximum = 255
        Me.sbGreen.Name = "sbGreen"
        Me.sbGreen.Size = New System.Drawing.Size(141, 20)
        Me.sbGreen.TabIndex = 9
        Me.sbGreen.Value = 255
        '
        'sbRed
        '
        Me.sbRed.LargeChange = 1
        Me.sbRed.Location = New System.Drawing.Point(19, 22)
        Me.sbRed.Maximum = 255
        Me.sbRed.Name = "sbRed"
        Me.sbRed.Size = New System.Drawing.Size(141, 20)
        Me.sbRed.TabIndex = 8
        Me.sbRed.Value = 255
        '
        'txtRed
        '
        Me.txtRed.Enabled = False
        Me.txtRed.Location = New System.Drawing.Point(163, 22)
        Me.txtRed.Name = "txtRed"
        Me.txtRed.Size = New System.Drawing.Size(34, 22)
        Me.txtRed.TabIndex = 2
        Me.txtRed.Text = "255"
        '
        'txtBlue
        '
        Me.txtBlue.Enabled = False
        Me.txtBlue.Location = New System.Drawing.Point(163, 68)
        Me.txtBlue.Name = "txtBlue"
        Me.txtBlue.Size = New System.Drawing.Size(34, 22)
        Me.txtBlue.TabIndex = 1
        Me.txtBlue.Text = "255"
        '
        'txtGreen
        '
        Me.txtGreen.Enabled = False
        Me.txtGreen.Location = New System.Drawing.Point(163, 45)
        Me.txtGreen.Name = "txtGreen"
        Me.txtGreen.Size = New System.Drawing.Size(34, 22)
        Me.txtGreen.TabIndex = 0
        Me.txtGreen.Text = "255"
        '
        'btnSave
        '
        Me.btnSave.BackgroundImage = My.Resources.Resources.SaveBtn_32x32
        Me.btnSave.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnSave.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.btnSave.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnSave.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.Font = New System.Drawing.Font("Arial", 12.0!)
        Me.btnSave.ForeColor = System.Drawing.Color.White
        Me.btnSave.Location = New System.Drawing.Point(302, 253)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(55, 35)
        Me.btnSave.TabIndex = 12
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSave.UseVisualStyleBackColor = True
        Me.btnSave.Visible = False
        '
        'diaBrightnessColor
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(499, 376)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.gbox_Color)
        Me.Controls.Add(Me.gbox_Canvases)
        Me.Controls.Add(Me.gboxBrightness)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "diaBrightnessColor"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Adjust Brightness and Color"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.gboxBrightness.ResumeLayout(False)
        Me.gboxBrightness.PerformLayout()
        Me.gbox_Canvases.ResumeLayout(False)
        Me.gbox_Color.ResumeLayout(False)
        Me.gbox_Color.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents gboxBrightness As myGroupbox
    Friend WithEvents lblStops As System.Windows.Forms.Label
    Friend WithEvents lblND As System.Windows.Forms.Label
    Friend WithEvents cbox_Stops As System.Windows.Forms.ComboBox
    Friend WithEvents cbox_ND As System.Windows.Forms.ComboBox
    Friend WithEvents lblPercentage As System.Windows.Forms.Label
    Friend WithEvents gbox_Canvases As myGroupbox
    Friend WithEvents lstCanvases As System.Windows.Forms.ListBox
    Friend WithEvents gbox_Color As myGroupbox
    Friend WithEvents lblKelvin As System.Windows.Forms.Label
    Friend WithEvents sbKelvin As System.Windows.Forms.HScrollBar
    Friend WithEvents txtKelvin As System.Windows.Forms.TextBox
    Friend WithEvents lblBlue As System.Windows.Forms.Label
    Friend WithEvents lblGreen As System.Windows.Forms.Label
    Friend WithEvents lblRed As System.Windows.Forms.Label
    Friend WithEvents sbBlue As System.Windows.Forms.HScrollBar
    Friend WithEvents sbGreen As System.Windows.Forms.HScrollBar
    Friend WithEvents sbRed As System.Windows.Forms.HScrollBar
    Friend WithEvents txtRed As System.Windows.Forms.TextBox
    Friend WithEvents txtBlue As System.Windows.Forms.TextBox
    Friend WithEvents txtGreen As System.Windows.Forms.TextBox
    Friend WithEvents btnKelvinReset As System.Windows.Forms.Button
    Friend WithEvents cboxBright As System.Windows.Forms.ComboBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
End Class
