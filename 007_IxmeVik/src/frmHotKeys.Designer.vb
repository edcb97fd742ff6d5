<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHotKeys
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHotKeys))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.MyGroupbox3 = New IxmeVik.myGroupbox()
        Me.lstCurrentButtons = New System.Windows.Forms.ListBox()
        Me.btnEditSelected = New System.Windows.Forms.Button()
        Me.MyGroupbox1 = New IxmeVik.myGroupbox()
        Me.rbRTD2_Events = New System.Windows.Forms.RadioButton()
        Me.rbRTD1_Events = New System.Windows.Forms.RadioButton()
        Me.rbHotKeys = New System.Windows.Forms.RadioButton()
        Me.lstAvailableHotKeys = New System.Windows.Forms.ListBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.MyGroupbox3.SuspendLayout()
        Me.MyGroupbox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(710, 220)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(228, 47)
        Me.TableLayoutPanel1.TabIndex = 4
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.BackgroundImage = My.Resources.Resources.Knob_Cancel
        Me.Cancel_Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Cancel_Button.FlatAppearance.BorderSize = 0
        Me.Cancel_Button.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
        Me.Cancel_Button.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlDark
        Me.Cancel_Button.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlDark
        Me.Cancel_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Cancel_Button.ForeColor = System.Drawing.Color.White
        Me.Cancel_Button.Location = New System.Drawing.Point(134, 5)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(73, 37)
        Me.Cancel_Button.TabIndex = 3
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.BackColor = System.Drawing.Color.Transparent
        Me.OK_Button.BackgroundImage = My.Resources.Resources.Knob_Valid_Green
        Me.OK_Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.OK_Button.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.OK_Button.FlatAppearance.BorderSize = 0
        Me.OK_Button.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
        Me.OK_Button.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlDark
        Me.OK_Button.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlDark
        Me.OK_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OK_Button.ForeColor = System.Drawing.Color.White
        Me.OK_Button.Location = New System.Drawing.Point(18, 4)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(78, 38)
        Me.OK_Button.TabIndex = 2
        Me.OK_Button.Text = "OK"
        Me.OK_Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.OK_Button.UseVisualStyleBackColor = False
        '
        'MyGroupbox3
        '
        Me.MyGroupbox3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.MyGroupbox3.BackgroundPanelImage = My.Resources.Resources.Fade_d_l
        Me.MyGroupbox3.Controls.Add(Me.lstCurrentButtons)
        Me.MyGroupbox3.Controls.Add(Me.btnEditSelected)
        Me.MyGroupbox3.DrawGroupBorder = True
        Me.MyGroupbox3.ForeColor = System.Drawing.Color.White
        Me.MyGroupbox3.GroupBorderColor = System.Drawing.Color.DimGray
        Me.MyGroupbox3.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.MyGroupbox3.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.MyGroupbox3.Location = New System.Drawing.Point(414, 1)
        Me.MyGroupbox3.Name = "MyGroupbox3"
        Me.MyGroupbox3.Size = New System.Drawing.Size(542, 210)
        Me.MyGroupbox3.TabIndex = 8
        Me.MyGroupbox3.TabStop = False
        Me.MyGroupbox3.Text = "Available Buttons"
        Me.MyGroupbox3.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.MyGroupbox3.TextBorderColor = System.Drawing.Color.DimGray
        '
        'lstCurrentButtons
        '
        Me.lstCurrentButtons.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstCurrentButtons.FormattingEnabled = True
        Me.lstCurrentButtons.ItemHeight = 18
        Me.lstCurrentButtons.Location = New System.Drawing.Point(6, 19)
        Me.lstCurrentButtons.Name = "lstCurrentButtons"
        Me.lstCurrentButtons.Size = New System.Drawing.Size(520, 148)
        Me.lstCurrentButtons.TabIndex = 2
        '
        'btnEditSelected
        '
        Me.btnEditSelected.ForeColor = System.Drawing.Color.White
        Me.btnEditSelected.Location = New System.Drawing.Point(192, 173)
        Me.btnEditSelected.Name = "btnEditSelected"
        Me.btnEditSelected.Size = New System.Drawing.Size(156, 23)
        Me.btnEditSelected.TabIndex = 3
        Me.btnEditSelected.Text = "Edit Selected Item"
        Me.btnEditSelected.UseVisualStyleBackColor = True
        Me.btnEditSelected.Visible = False
        '
        'MyGroupbox1
        '
        Me.MyGroupbox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.MyGroupbox1.BackgroundPanelImage = My.Resources.Resources.Fade_d_l
        Me.MyGroupbox1.Controls.Add(Me.rbRTD2_Events)
        Me.MyGroupbox1.Controls.Add(Me.rbRTD1_Events)
        Me.MyGroupbox1.Controls.Add(Me.rbHotKeys)
        Me.MyGroupbox1.Controls.Add(Me.lstAvailableHotKeys)
        Me.MyGroupbox1.DrawGroupBorder = True
        Me.MyGroupbox1.ForeColor = System.Drawing.Color.White
        Me.MyGroupbox1.GroupBorderColor = System.Drawing.Color.DimGray
        Me.MyGroupbox1.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.MyGroupbox1.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.MyGroupbox1.Location = New System.Drawing.Point(2, 1)
        Me.MyGroupbox1.Name = "MyGroupbox1"
        Me.MyGroupbox1.Size = New System.Drawing.Size(406, 210)
        Me.MyGroupbox1.TabIndex = 6
        Me.MyGroupbox1.TabStop = False
        Me.MyGroupbox1.Text = "Functions"
        Me.MyGroupbox1.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.MyGroupbox1.TextBorderColor = System.Drawing.Color.DimGray
        '
        'rbRTD2_Events
        '
        Me.rbRTD2_Events.AutoSize = True
        Me.rbRTD2_Events.Location = New System.Drawing.Point(24, 141)
        Me.rbRTD2_Events.Name = "rbRTD2_Events"
        Me.rbRTD2_Events.Size = New System.Drawing.Size(90, 18)
        Me.rbRTD2_Events.TabIndex = 2
        Me.rbRTD2_Events.Text = "RTD 2 Events"
        Me.rbRTD2_Events.UseVisualStyleBackColor = True
        '
        'rbRTD1_Events
        '
        Me.rbRTD1_Events.AutoSize = True
        Me.rbRTD1_Events.Location = New System.Drawing.Point(25, 94)
        Me.rbRTD1_Events.Name = "rbRTD1_Events"
        Me.rbRTD1_Events.Size = New System.Drawing.Size(90, 18)
        Me.rbRTD1_Events.TabIndex = 1
        Me.rbRTD1_Events.Text = "RTD 1 Events"
        Me.rbRTD1_Events.UseVisualStyleBackColor = True
        '
        'rbHotKeys
        '
        Me.rbHotKeys.AutoSize = True
        Me.rbHotKeys.Checked = True
        Me.rbHotKeys.Location = New System.Drawing.Point(25, 45)
        Me.rbHotKeys.Name = "rbHotKeys"
        Me.rbHotKeys.Size = New System.Drawing.Size(66, 18)
        Me.rbHotKeys.TabIndex = 0
        Me.rbHotKeys.TabStop = True
        Me.rbHotKeys.Text = "HotKeys"
        Me.rbHotKeys.UseVisualStyleBackColor = True
        '
        'lstAvailableHotKeys
        '
        Me.lstAvailableHotKeys.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstAvailableHotKeys.FormattingEnabled = True
        Me.lstAvailableHotKeys.ItemHeight = 18
        Me.lstAvailableHotKeys.Location = New System.Drawing.Point(153, 45)
        Me.lstAvailableHotKeys.Name = "lstAvailableHotKeys"
        Me.lstAvailableHotKeys.Size = New System.Drawing.Size(247, 112)
        Me.lstAvailableHotKeys.TabIndex = 0
        '
        'frmHotKeys
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(958, 279)
        Me.Controls.Add(Me.MyGroupbox3)
        Me.Controls.Add(Me.MyGroupbox1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmHotKeys"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Automation Viewer"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.MyGroupbox3.ResumeLayout(False)
        Me.MyGroupbox1.ResumeLayout(False)
        Me.MyGroupbox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstAvailableHotKeys As System.Windows.Forms.ListBox
    Friend WithEvents lstCurrentButtons As System.Windows.Forms.ListBox
    Friend WithEvents btnEditSelected As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents MyGroupbox1 As IxmeVik.myGroupbox
    Friend WithEvents rbRTD2_Events As System.Windows.Forms.RadioButton
    Friend WithEvents rbRTD1_Events As System.Windows.Forms.RadioButton
    Friend WithEvents rbHotKeys As System.Windows.Forms.RadioButton
    Friend WithEvents MyGroupbox3 As IxmeVik.myGroupbox
End Class
