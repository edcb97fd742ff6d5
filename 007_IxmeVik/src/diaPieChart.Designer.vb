<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class diaPieChart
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
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.gbox_Slice1 = New System.Windows.Forms.GroupBox()
        Me.picColor1 = New System.Windows.Forms.PictureBox()
        Me.cbox_UsrVbls1 = New System.Windows.Forms.ComboBox()
        Me.chk_Enable1 = New System.Windows.Forms.CheckBox()
        Me.btnShow2 = New System.Windows.Forms.Button()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.gbox_Slice2 = New System.Windows.Forms.GroupBox()
        Me.picColor2 = New System.Windows.Forms.PictureBox()
        Me.cbox_UsrVbls2 = New System.Windows.Forms.ComboBox()
        Me.btnShow3 = New System.Windows.Forms.Button()
        Me.chk_Enable2 = New System.Windows.Forms.CheckBox()
        Me.gbox_Slice3 = New System.Windows.Forms.GroupBox()
        Me.picColor3 = New System.Windows.Forms.PictureBox()
        Me.btnShow4 = New System.Windows.Forms.Button()
        Me.cbox_UsrVbls3 = New System.Windows.Forms.ComboBox()
        Me.chk_Enable3 = New System.Windows.Forms.CheckBox()
        Me.gbox_Slice4 = New System.Windows.Forms.GroupBox()
        Me.btnShow5 = New System.Windows.Forms.Button()
        Me.picColor4 = New System.Windows.Forms.PictureBox()
        Me.cbox_UsrVbls4 = New System.Windows.Forms.ComboBox()
        Me.chk_Enable4 = New System.Windows.Forms.CheckBox()
        Me.gbox_Slice5 = New System.Windows.Forms.GroupBox()
        Me.picColor5 = New System.Windows.Forms.PictureBox()
        Me.cbox_UsrVbls5 = New System.Windows.Forms.ComboBox()
        Me.chk_Enable5 = New System.Windows.Forms.CheckBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.gbox_Slice1.SuspendLayout()
        CType(Me.picColor1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbox_Slice2.SuspendLayout()
        CType(Me.picColor2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbox_Slice3.SuspendLayout()
        CType(Me.picColor3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbox_Slice4.SuspendLayout()
        CType(Me.picColor4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbox_Slice5.SuspendLayout()
        CType(Me.picColor5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(325, 371)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'gbox_Slice1
        '
        Me.gbox_Slice1.Controls.Add(Me.picColor1)
        Me.gbox_Slice1.Controls.Add(Me.cbox_UsrVbls1)
        Me.gbox_Slice1.Controls.Add(Me.chk_Enable1)
        Me.gbox_Slice1.Controls.Add(Me.btnShow2)
        Me.gbox_Slice1.Location = New System.Drawing.Point(12, 12)
        Me.gbox_Slice1.Name = "gbox_Slice1"
        Me.gbox_Slice1.Size = New System.Drawing.Size(430, 58)
        Me.gbox_Slice1.TabIndex = 1
        Me.gbox_Slice1.TabStop = False
        Me.gbox_Slice1.Text = "Slice1"
        '
        'picColor1
        '
        Me.picColor1.BackColor = System.Drawing.Color.Red
        Me.picColor1.Location = New System.Drawing.Point(316, 27)
        Me.picColor1.Name = "picColor1"
        Me.picColor1.Size = New System.Drawing.Size(25, 21)
        Me.picColor1.TabIndex = 2
        Me.picColor1.TabStop = False
        '
        'cbox_UsrVbls1
        '
        Me.cbox_UsrVbls1.BackColor = System.Drawing.SystemColors.Control
        Me.cbox_UsrVbls1.FormattingEnabled = True
        Me.cbox_UsrVbls1.Location = New System.Drawing.Point(99, 27)
        Me.cbox_UsrVbls1.Name = "cbox_UsrVbls1"
        Me.cbox_UsrVbls1.Size = New System.Drawing.Size(198, 21)
        Me.cbox_UsrVbls1.TabIndex = 1
        '
        'chk_Enable1
        '
        Me.chk_Enable1.AutoSize = True
        Me.chk_Enable1.Location = New System.Drawing.Point(16, 31)
        Me.chk_Enable1.Name = "chk_Enable1"
        Me.chk_Enable1.Size = New System.Drawing.Size(59, 17)
        Me.chk_Enable1.TabIndex = 0
        Me.chk_Enable1.Text = "Enable"
        Me.chk_Enable1.UseVisualStyleBackColor = True
        '
        'btnShow2
        '
        Me.btnShow2.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnShow2.Location = New System.Drawing.Point(395, 12)
        Me.btnShow2.Name = "btnShow2"
        Me.btnShow2.Size = New System.Drawing.Size(29, 40)
        Me.btnShow2.TabIndex = 6
        Me.btnShow2.Text = "+"
        Me.btnShow2.UseVisualStyleBackColor = True
        '
        'gbox_Slice2
        '
        Me.gbox_Slice2.Controls.Add(Me.picColor2)
        Me.gbox_Slice2.Controls.Add(Me.cbox_UsrVbls2)
        Me.gbox_Slice2.Controls.Add(Me.btnShow3)
        Me.gbox_Slice2.Controls.Add(Me.chk_Enable2)
        Me.gbox_Slice2.Location = New System.Drawing.Point(12, 76)
        Me.gbox_Slice2.Name = "gbox_Slice2"
        Me.gbox_Slice2.Size = New System.Drawing.Size(430, 58)
        Me.gbox_Slice2.TabIndex = 3
        Me.gbox_Slice2.TabStop = False
        Me.gbox_Slice2.Text = "Slice2"
        Me.gbox_Slice2.Visible = False
        '
        'picColor2
        '
        Me.picColor2.BackColor = System.Drawing.Color.Khaki
        Me.picColor2.Location = New System.Drawing.Point(316, 27)
        Me.picColor2.Name = "picColor2"
        Me.picColor2.Size = New System.Drawing.Size(25, 21)
        Me.picColor2.TabIndex = 2
        Me.picColor2.TabStop = False
        '
        'cbox_UsrVbls2
        '
        Me.cbox_UsrVbls2.BackColor = System.Drawing.SystemColors.Control
        Me.cbox_UsrVbls2.FormattingEnabled = True
        Me.cbox_UsrVbls2.Location = New System.Drawing.Point(99, 27)
        Me.cbox_UsrVbls2.Name = "cbox_UsrVbls2"
        Me.cbox_UsrVbls2.Size = New System.Drawing.Size(198, 21)
        Me.cbox_UsrVbls2.TabIndex = 1
        '
        'btnShow3
        '
        Me.btnShow3.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnShow3.Location = New System.Drawing.Point(395, 9)
        Me.btnShow3.Name = "btnShow3"
        Me.btnShow3.Size = New System.Drawing.Size(29, 40)
        Me.btnShow3.TabIndex = 7
        Me.btnShow3.Text = "+"
        Me.btnShow3.UseVisualStyleBackColor = True
        '
        'chk_Enable2
        '
        Me.chk_Enable2.AutoSize = True
        Me.chk_Enable2.Location = New System.Drawing.Point(16, 31)
        Me.chk_Enable2.Name = "chk_Enable2"
        Me.chk_Enable2.Size = New System.Drawing.Size(59, 17)
        Me.chk_Enable2.TabIndex = 0
        Me.chk_Enable2.Text = "Enable"
        Me.chk_Enable2.UseVisualStyleBackColor = True
        '
        'gbox_Slice3
        '
        Me.gbox_Slice3.Controls.Add(Me.picColor3)
        Me.gbox_Slice3.Controls.Add(Me.btnShow4)
        Me.gbox_Slice3.Controls.Add(Me.cbox_UsrVbls3)
        Me.gbox_Slice3.Controls.Add(Me.chk_Enable3)
        Me.gbox_Slice3.Location = New System.Drawing.Point(12, 140)
        Me.gbox_Slice3.Name = "gbox_Slice3"
        Me.gbox_Slice3.Size = New System.Drawing.Size(430, 58)
        Me.gbox_Slice3.TabIndex = 3
        Me.gbox_Slice3.TabStop = False
        Me.gbox_Slice3.Text = "Slice3"
        Me.gbox_Slice3.Visible = False
        '
        'picColor3
        '
        Me.picColor3.BackColor = System.Drawing.Color.Blue
        Me.picColor3.Location = New System.Drawing.Point(316, 27)
        Me.picColor3.Name = "picColor3"
        Me.picColor3.Size = New System.Drawing.Size(25, 21)
        Me.picColor3.TabIndex = 2
        Me.picColor3.TabStop = False
        '
        'btnShow4
        '
        Me.btnShow4.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnShow4.Location = New System.Drawing.Point(395, 12)
        Me.btnShow4.Name = "btnShow4"
        Me.btnShow4.Size = New System.Drawing.Size(29, 40)
        Me.btnShow4.TabIndex = 8
        Me.btnShow4.Text = "+"
        Me.btnShow4.UseVisualStyleBackColor = True
        '
        'cbox_UsrVbls3
        '
        Me.cbox_UsrVbls3.BackColor = System.Drawing.SystemColors.Control
        Me.cbox_UsrVbls3.FormattingEnabled = True
        Me.cbox_UsrVbls3.Location = New System.Drawing.Point(99, 27)
        Me.cbox_UsrVbls3.Name = "cbox_UsrVbls3"
        Me.cbox_UsrVbls3.Size = New System.Drawing.Size(198, 21)
        Me.cbox_UsrVbls3.TabIndex = 1
        '
        'chk_Enable3
        '
        Me.chk_Enable3.AutoSize = True
        Me.chk_Enable3.Location = New System.Drawing.Point(16, 31)
        Me.chk_Enable3.Name = "chk_Enable3"
        Me.chk_Enable3.Size = New System.Drawing.Size(59, 17)
        Me.chk_Enable3.TabIndex = 0
        Me.chk_Enable3.Text = "Enable"
        Me.chk_Enable3.UseVisualStyleBackColor = True
        '
        'gbox_Slice4
        '
        Me.gbox_Slice4.Controls.Add(Me.btnShow5)
        Me.gbox_Slice4.Controls.Add(Me.picColor4)
        Me.gbox_Slice4.Controls.Add(Me.cbox_UsrVbls4)
        Me.gbox_Slice4.Controls.Add(Me.chk_Enable4)
        Me.gbox_Slice4.Location = New System.Drawing.Point(12, 204)
        Me.gbox_Slice4.Name = "gbox_Slice4"
        Me.gbox_Slice4.Size = New System.Drawing.Size(430, 58)
        Me.gbox_Slice4.TabIndex = 4
        Me.gbox_Slice4.TabStop = False
        Me.gbox_Slice4.Text = "Slice4"
        Me.gbox_Slice4.Visible = False
        '
        'btnShow5
        '
        Me.btnShow5.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnShow5.Location = New System.Drawing.Point(395, 12)
        Me.btnShow5.Name = "btnShow5"
        Me.btnShow5.Size = New System.Drawing.Size(29, 40)
        Me.btnShow5.TabIndex = 9
        Me.btnShow5.Text = "+"
        Me.btnShow5.UseVisualStyleBackColor = True
        '
        'picColor4
        '
        Me.picColor4.BackColor = System.Drawing.Color.Turquoise
        Me.picColor4.Location = New System.Drawing.Point(316, 27)
        Me.picColor4.Name = "picColor4"
        Me.picColor4.Size = New System.Drawing.Size(25, 21)
        Me.picColor4.TabIndex = 2
        Me.picColor4.TabStop = False
        '
        'cbox_UsrVbls4
        '
        Me.cbox_UsrVbls4.BackColor = System.Drawing.SystemColors.Control
        Me.cbox_UsrVbls4.FormattingEnabled = True
        Me.cbox_UsrVbls4.Location = New System.Drawing.Point(99, 27)
        Me.cbox_UsrVbls4.Name = "cbox_UsrVbls4"
        Me.cbox_UsrVbls4.Size = New System.Drawing.Size(198, 21)
        Me.cbox_UsrVbls4.TabIndex = 1
        '
        'chk_Enable4
        '
        Me.chk_Enable4.AutoSize = True
        Me.chk_Enable4.Location = New System.Drawing.Point(16, 31)
        Me.chk_Enable4.Name = "chk_Enable4"
        Me.chk_Enable4.Size = New System.Drawing.Size(59, 17)
        Me.chk_Enable4.TabIndex = 0
        Me.chk_Enable4.Text = "Enable"
        Me.chk_Enable4.UseVisualStyleBackColor = True
        '
        'gbox_Slice5
        '
        Me.gbox_Slice5.Controls.Add(Me.picColor5)
        Me.gbox_Slice5.Controls.Add(Me.cbox_UsrVbls5)
        Me.gbox_Slice5.Controls.Add(Me.chk_Enable5)
        Me.gbox_Slice5.Location = New System.Drawing.Point(12, 268)
        Me.gbox_Slice5.Name = "gbox_Slice5"
        Me.gbox_Slice5.Size = New System.Drawing.Size(430, 58)
        Me.gbox_Slice5.TabIndex = 5
        Me.gbox_Slice5.TabStop = False
        Me.gbox_Slice5.Text = "Slice5"
        Me.gbox_Slice5.Visible = False
        '
        'picColor5
        '
        Me.picColor5.BackColor = System.Drawing.Color.White
        Me.picColor5.Location = New System.Drawing.Point(316, 27)
        Me.picColor5.Name = "picColor5"
        Me.picColor5.Size = New System.Drawing.Size(25, 21)
        Me.picColor5.TabIndex = 2
        Me.picColor5.TabStop = False
        '
        'cbox_UsrVbls5
        '
        Me.cbox_UsrVbls5.BackColor = System.Drawing.SystemColors.Control
        Me.cbox_UsrVbls5.FormattingEnabled = True
        Me.cbox_UsrVbls5.Location = New System.Drawing.Point(99, 27)
        Me.cbox_UsrVbls5.Name = "cbox_UsrVbls5"
        Me.cbox_UsrVbls5.Size = New System.Drawing.Size(198, 21)
        Me.cbox_UsrVbls5.TabIndex = 1
        '
        'chk_Enable5
        '
        Me.chk_Enable5.AutoSize = True
        Me.chk_Enable5.Location = New System.Drawing.Point(16, 31)
        Me.chk_Enable5.Name = "chk_Enable5"
        Me.chk_Enable5.Size = New System.Drawing.Size(59, 17)
        Me.chk_Enable5.TabIndex = 0
        Me.chk_Enable5.Text = "Enable"
        Me.chk_Enable5.UseVisualStyleBackColor = True
        '
        'diaPieChart
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(483, 412)
        Me.Controls.Add(Me.gbox_Slice5)
        Me.Controls.Add(Me.gbox_Slice4)
        Me.Controls.Add(Me.gbox_Slice3)
        Me.Controls.Add(Me.gbox_Slice2)
        Me.Controls.Add(Me.gbox_Slice1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "diaPieChart"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Pie Chart Setup"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.gbox_Slice1.ResumeLayout(False)
        Me.gbox_Slice1.PerformLayout()
        CType(Me.picColor1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbox_Slice2.ResumeLayout(False)
        Me.gbox_Slice2.PerformLayout()
        CType(Me.picColor2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbox_Slice3.ResumeLayout(False)
        Me.gbox_Slice3.PerformLayout()
        CType(Me.picColor3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbox_Slice4.ResumeLayout(False)
        Me.gbox_Slice4.PerformLayout()
        CType(Me.picColor4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbox_Slice5.ResumeLayout(False)
        Me.gbox_Slice5.PerformLayout()
        CType(Me.picColor5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents gbox_Slice1 As System.Windows.Forms.GroupBox
    Friend WithEvents chk_Enable1 As System.Windows.Forms.CheckBox
    Friend WithEvents cbox_UsrVbls1 As System.Windows.Forms.ComboBox
    Friend WithEvents picColor1 As System.Windows.Forms.PictureBox
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents gbox_Slice2 As System.Windows.Forms.GroupBox
    Friend WithEvents picColor2 As System.Windows.Forms.PictureBox
    Friend WithEvents cbox_UsrVbls2 As System.Windows.Forms.ComboBox
    Friend WithEvents chk_Enable2 As System.Windows.Forms.CheckBox
    Friend WithEvents gbox_Slice3 As System.Windows.Forms.GroupBox
    Friend WithEvents picColor3 As System.Windows.Forms.PictureBox
    Friend WithEvents cbox_UsrVbls3 As System.Windows.Forms.ComboBox
    Friend WithEvents chk_Enable3 As System.Windows.Forms.CheckBox
    Friend WithEvents gbox_Slice4 As System.Windows.Forms.GroupBox
    Friend WithEvents picColor4 As System.Windows.Forms.PictureBox
    Friend WithEvents cbox_UsrVbls4 As System.Windows.Forms.ComboBox
    Friend WithEvents chk_Enable4 As System.Windows.Forms.CheckBox
    Friend WithEvents gbox_Slice5 As System.Windows.Forms.GroupBox
    Friend WithEvents picColor5 As System.Windows.Forms.PictureBox
    Friend WithEvents cbox_UsrVbls5 As System.Windows.Forms.ComboBox
    Friend WithEvents chk_Enable5 As System.Windows.Forms.CheckBox
    Friend WithEvents btnShow2 As System.Windows.Forms.Button
    Friend WithEvents btnShow3 As System.Windows.Forms.Button
    Friend WithEvents btnShow4 As System.Windows.Forms.Button
    Friend WithEvents btnShow5 As System.Windows.Forms.Button

End Class
