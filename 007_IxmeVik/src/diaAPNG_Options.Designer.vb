<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class diaAPNG_Options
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
        Me.chkAutoStart = New System.Windows.Forms.CheckBox()
        Me.chkLoop = New System.Windows.Forms.CheckBox()
        Me.chkBlockChildren = New System.Windows.Forms.CheckBox()
        Me.chkKeepOpen = New System.Windows.Forms.CheckBox()
        Me.TableLayoutPanel1.SuspendLayout()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(151, 97)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(204, 55)
        Me.TableLayoutPanel1.TabIndex = 1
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
        'chkAutoStart
        '
        Me.chkAutoStart.AutoSize = True
        Me.chkAutoStart.Checked = True
        Me.chkAutoStart.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAutoStart.ForeColor = System.Drawing.Color.White
        Me.chkAutoStart.Location = New System.Drawing.Point(22, 191)
        Me.chkAutoStart.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkAutoStart.Name = "chkAutoStart"
        Me.chkAutoStart.Size = New System.Drawing.Size(245, 20)
        Me.chkAutoStart.TabIndex = 2
        Me.chkAutoStart.Text = "AutoStart APNG when template loads"
        Me.chkAutoStart.UseVisualStyleBackColor = True
        Me.chkAutoStart.Visible = False
        '
        'chkLoop
        '
        Me.chkLoop.AutoSize = True
        Me.chkLoop.ForeColor = System.Drawing.Color.White
        Me.chkLoop.Location = New System.Drawing.Point(22, 13)
        Me.chkLoop.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkLoop.Name = "chkLoop"
        Me.chkLoop.Size = New System.Drawing.Size(210, 20)
        Me.chkLoop.TabIndex = 3
        Me.chkLoop.Text = "Loop APNG (OFF = Play Once)"
        Me.chkLoop.UseVisualStyleBackColor = True
        '
        'chkBlockChildren
        '
        Me.chkBlockChildren.AutoSize = True
        Me.chkBlockChildren.ForeColor = System.Drawing.Color.White
        Me.chkBlockChildren.Location = New System.Drawing.Point(22, 69)
        Me.chkBlockChildren.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkBlockChildren.Name = "chkBlockChildren"
        Me.chkBlockChildren.Size = New System.Drawing.Size(321, 20)
        Me.chkBlockChildren.TabIndex = 4
        Me.chkBlockChildren.Text = "Prevent following layers from loading until complete"
        Me.chkBlockChildren.UseVisualStyleBackColor = True
        '
        'chkKeepOpen
        '
        Me.chkKeepOpen.AutoSize = True
        Me.chkKeepOpen.ForeColor = System.Drawing.Color.White
        Me.chkKeepOpen.Location = New System.Drawing.Point(23, 41)
        Me.chkKeepOpen.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkKeepOpen.Name = "chkKeepOpen"
        Me.chkKeepOpen.Size = New System.Drawing.Size(218, 20)
        Me.chkKeepOpen.TabIndex = 5
        Me.chkKeepOpen.Text = "Keep last frame (OFF = Remove)"
        Me.chkKeepOpen.UseVisualStyleBackColor = True
        '
        'diaAPNG_Options
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(358, 156)
        Me.Controls.Add(Me.chkKeepOpen)
        Me.Controls.Add(Me.chkBlockChildren)
        Me.Controls.Add(Me.chkLoop)
        Me.Controls.Add(Me.chkAutoStart)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "diaAPNG_Options"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "APNG Options"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents chkAutoStart As System.Windows.Forms.CheckBox
    Friend WithEvents chkLoop As System.Windows.Forms.CheckBox
    Friend WithEvents chkBlockChildren As System.Windows.Forms.CheckBox
    Friend WithEvents chkKeepOpen As System.Windows.Forms.CheckBox

End Class
