<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class diaUpdate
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
        Me.pic_UpgradeImage = New System.Windows.Forms.PictureBox()
        Me.chkSnooze = New System.Windows.Forms.CheckBox()
        Me.lblNotOnline = New IxmeVik.cSmoothLabel()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.pic_UpgradeImage, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(434, 457)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(272, 36)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OK_Button.ForeColor = System.Drawing.Color.White
        Me.OK_Button.Location = New System.Drawing.Point(14, 4)
        Me.OK_Button.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(107, 28)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "Contact Us"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.ForeColor = System.Drawing.Color.White
        Me.Cancel_Button.Location = New System.Drawing.Point(165, 4)
        Me.Cancel_Button.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(78, 28)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'pic_UpgradeImage
        '
        Me.pic_UpgradeImage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pic_UpgradeImage.Image = My.Resources.Resources.obravia_warrantyrenewal_popup
        Me.pic_UpgradeImage.Location = New System.Drawing.Point(9, 9)
        Me.pic_UpgradeImage.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.pic_UpgradeImage.Name = "pic_UpgradeImage"
        Me.pic_UpgradeImage.Size = New System.Drawing.Size(700, 400)
        Me.pic_UpgradeImage.TabIndex = 1
        Me.pic_UpgradeImage.TabStop = False
        '
        'chkSnooze
        '
        Me.chkSnooze.AutoSize = True
        Me.chkSnooze.ForeColor = System.Drawing.Color.White
        Me.chkSnooze.Location = New System.Drawing.Point(9, 476)
        Me.chkSnooze.Name = "chkSnooze"
        Me.chkSnooze.Size = New System.Drawing.Size(224, 20)
        Me.chkSnooze.TabIndex = 4
        Me.chkSnooze.Text = "Don't remind me again for 30 days"
        Me.chkSnooze.UseVisualStyleBackColor = True
        '
        'lblNotOnline
        '
        Me.lblNotOnline.AutoSize = True
        Me.lblNotOnline.ForeColor = System.Drawing.Color.White
        Me.lblNotOnline.Location = New System.Drawing.Point(264, 411)
        Me.lblNotOnline.Name = "lblNotOnline"
        Me.lblNotOnline.Size = New System.Drawing.Size(192, 16)
        Me.lblNotOnline.TabIndex = 5
        Me.lblNotOnline.Text = "Not Online? Call (555) 010-0199"
        '
        'diaUpdate
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(720, 508)
        Me.Controls.Add(Me.lblNotOnline)
        Me.Controls.Add(Me.chkSnooze)
        Me.Controls.Add(Me.pic_UpgradeImage)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "diaUpdate"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Update Software Warranty"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.pic_UpgradeImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents pic_UpgradeImage As System.Windows.Forms.PictureBox
    Friend WithEvents chkSnooze As System.Windows.Forms.CheckBox
    Friend WithEvents lblNotOnline As IxmeVik.cSmoothLabel

End Class
