<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class diaStartProcess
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
        Me.mygbx_ConnectionDetails = New IxmeVik.myGroupbox()
        Me.btnTest = New System.Windows.Forms.Button()
        Me.btnOpenExe = New System.Windows.Forms.Button()
        Me.txtExePath = New System.Windows.Forms.TextBox()
        Me.lblArg = New System.Windows.Forms.Label()
        Me.gboxWindowState = New System.Windows.Forms.GroupBox()
        Me.rbtnMaximized_3 = New System.Windows.Forms.RadioButton()
        Me.rbtnMinimized_2 = New System.Windows.Forms.RadioButton()
        Me.rbtnHidden_1 = New System.Windows.Forms.RadioButton()
        Me.rbtnNormal_0 = New System.Windows.Forms.RadioButton()
        Me.txtArg = New System.Windows.Forms.TextBox()
        Me.lblPath = New System.Windows.Forms.Label()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me._OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.mygbx_ConnectionDetails.SuspendLayout()
        Me.gboxWindowState.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'mygbx_ConnectionDetails
        '
        Me.mygbx_ConnectionDetails.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.mygbx_ConnectionDetails.BackgroundPanelImage = My.Resources.Resources.Fade_d_l
        Me.mygbx_ConnectionDetails.Controls.Add(Me.btnTest)
        Me.mygbx_ConnectionDetails.Controls.Add(Me.btnOpenExe)
        Me.mygbx_ConnectionDetails.Controls.Add(Me.txtExePath)
        Me.mygbx_ConnectionDetails.Controls.Add(Me.lblArg)
        Me.mygbx_ConnectionDetails.Controls.Add(Me.gboxWindowState)
        Me.mygbx_ConnectionDetails.Controls.Add(Me.txtArg)
        Me.mygbx_ConnectionDetails.Controls.Add(Me.lblPath)
        Me.mygbx_ConnectionDetails.DrawGroupBorder = True
        Me.mygbx_ConnectionDetails.ForeColor = System.Drawing.Color.White
        Me.mygbx_ConnectionDetails.GroupBorderColor = System.Drawing.Color.DimGray
        Me.mygbx_ConnectionDetails.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.mygbx_ConnectionDetails.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.mygbx_ConnectionDetails.Location = New System.Drawing.Point(12, 12)
        Me.mygbx_ConnectionDetails.Name = "mygbx_ConnectionDetails"
        Me.mygbx_ConnectionDetails.Size = New System.Drawing.Size(708, 144)
        Me.mygbx_ConnectionDetails.TabIndex = 14
        Me.mygbx_ConnectionDetails.TabStop = False
        Me.mygbx_ConnectionDetails.Text = "Process Details"
        Me.mygbx_ConnectionDetails.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.mygbx_ConnectionDetails.TextBorderColor = System.Drawing.Color.DimGray
        '
        'btnTest
        '
        Me.btnTest.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTest.Location = New System.Drawing.Point(466, 98)
        Me.btnTest.Name = "btnTest"
        Me.btnTest.Size = New System.Drawing.Size(56, 23)
        Me.btnTest.TabIndex = 9
        Me.btnTest.Text = "Test"
        Me.btnTest.UseVisualStyleBackColor = True
        '
        'btnOpenExe
        '
        Me.btnOpenExe.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOpenExe.Location = New System.Drawing.Point(466, 29)
        Me.btnOpenExe.Name = "btnOpenExe"
        Me.btnOpenExe.Size = New System.Drawing.Size(56, 23)
        Me.btnOpenExe.TabIndex = 8
        Me.btnOpenExe.Text = "..."
        Me.btnOpenExe.UseVisualStyleBackColor = True
        '
        'txtExePath
        '
        Me.txtExePath.Location = New System.Drawing.Point(6, 29)
        Me.txtExePath.Name = "txtExePath"
        Me.txtExePath.Size = New System.Drawing.Size(453, 20)
        Me.txtExePath.TabIndex = 0
        '
        'lblArg
        '
        Me.lblArg.AutoSize = True
        Me.lblArg.ForeColor = System.Drawing.Color.White
        Me.lblArg.Location = New System.Drawing.Point(528, 61)
        Me.lblArg.Name = "lblArg"
        Me.lblArg.Size = New System.Drawing.Size(109, 14)
        Me.lblArg.TabIndex = 5
        Me.lblArg.Text = "Command Arguments"
        '
        'gboxWindowState
        '
        Me.gboxWindowState.Controls.Add(Me.rbtnMaximized_3)
        Me.gboxWindowState.Controls.Add(Me.rbtnMinimized_2)
        Me.gboxWindowState.Controls.Add(Me.rbtnHidden_1)
        Me.gboxWindowState.Controls.Add(Me.rbtnNormal_0)
        Me.gboxWindowState.ForeColor = System.Drawing.Color.White
        Me.gboxWindowState.Location = New System.Drawing.Point(6, 81)
        Me.gboxWindowState.Name = "gboxWindowState"
        Me.gboxWindowState.Size = New System.Drawing.Size(332, 45)
        Me.gboxWindowState.TabIndex = 7
        Me.gboxWindowState.TabStop = False
        Me.gboxWindowState.Text = "Window State"
        '
        'rbtnMaximized_3
        '
        Me.rbtnMaximized_3.AutoSize = True
        Me.rbtnMaximized_3.Location = New System.Drawing.Point(241, 19)
        Me.rbtnMaximized_3.Name = "rbtnMaximized_3"
        Me.rbtnMaximized_3.Size = New System.Drawing.Size(75, 18)
        Me.rbtnMaximized_3.TabIndex = 3
        Me.rbtnMaximized_3.Text = "Maximized"
        Me.rbtnMaximized_3.UseVisualStyleBackColor = True
        '
        'rbtnMinimized_2
        '
        Me.rbtnMinimized_2.AutoSize = True
        Me.rbtnMinimized_2.Location = New System.Drawing.Point(154, 19)
        Me.rbtnMinimized_2.Name = "rbtnMinimized_2"
        Me.rbtnMinimized_2.Size = New System.Drawing.Size(71, 18)
        Me.rbtnMinimized_2.TabIndex = 2
        Me.rbtnMinimized_2.Text = "Minimized"
        Me.rbtnMinimized_2.UseVisualStyleBackColor = True
        '
        'rbtnHidden_1
        '
        Me.rbtnHidden_1.AutoSize = True
        Me.rbtnHidden_1.Checked = True
        Me.rbtnHidden_1.Location = New System.Drawing.Point(80, 19)
        Me.rbtnHidden_1.Name = "rbtnHidden_1"
        Me.rbtnHidden_1.Size = New System.Drawing.Size(58, 18)
        Me.rbtnHidden_1.TabIndex = 1
        Me.rbtnHidden_1.TabStop = True
        Me.rbtnHidden_1.Text = "Hidden"
        Me.rbtnHidden_1.UseVisualStyleBackColor = True
        '
        'rbtnNormal_0
        '
        Me.rbtnNormal_0.AutoSize = True
        Me.rbtnNormal_0.Location = New System.Drawing.Point(6, 19)
        Me.rbtnNormal_0.Name = "rbtnNormal_0"
        Me.rbtnNormal_0.Size = New System.Drawing.Size(58, 18)
        Me.rbtnNormal_0.TabIndex = 0
        Me.rbtnNormal_0.Text = "Normal"
        Me.rbtnNormal_0.UseVisualStyleBackColor = True
        '
        'txtArg
        '
        Me.txtArg.Location = New System.Drawing.Point(6, 55)
        Me.txtArg.Name = "txtArg"
        Me.txtArg.Size = New System.Drawing.Size(516, 20)
        Me.txtArg.TabIndex = 1
        '
        'lblPath
        '
        Me.lblPath.AutoSize = True
        Me.lblPath.ForeColor = System.Drawing.Color.White
        Me.lblPath.Location = New System.Drawing.Point(528, 32)
        Me.lblPath.Name = "lblPath"
        Me.lblPath.Size = New System.Drawing.Size(168, 14)
        Me.lblPath.TabIndex = 3
        Me.lblPath.Text = "Path to file to run. (.exe, .bat, etc)"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.btnOK, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btnCancel, 1, 0)
        Me.TableLayoutPanel2.ForeColor = System.Drawing.Color.White
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(562, 170)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(158, 42)
        Me.TableLayoutPanel2.TabIndex = 15
        '
        'btnOK
        '
        Me.btnOK.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnOK.BackgroundImage = My.Resources.Resources.Knob_Valid_Green
        Me.btnOK.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnOK.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.btnOK.FlatAppearance.BorderSize = 0
        Me.btnOK.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnOK.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnOK.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOK.Location = New System.Drawing.Point(11, 6)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(57, 30)
        Me.btnOK.TabIndex = 0
        Me.btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnCancel.BackgroundImage = My.Resources.Resources.Knob_Cancel
        Me.btnCancel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.btnCancel.FlatAppearance.BorderSize = 0
        Me.btnCancel.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnCancel.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnCancel.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.Location = New System.Drawing.Point(82, 6)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(73, 30)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_OpenFileDialog
        '
        Me._OpenFileDialog.FileName = "OpenFileDialog1"
        '
        'diaStartProcess
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(736, 224)
        Me.Controls.Add(Me.TableLayoutPanel2)
        Me.Controls.Add(Me.mygbx_ConnectionDetails)
        Me.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "diaStartProcess"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "StartProcess"
        Me.mygbx_ConnectionDetails.ResumeLayout(False)
        Me.mygbx_ConnectionDetails.PerformLayout()
        Me.gboxWindowState.ResumeLayout(False)
        Me.gboxWindowState.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents mygbx_ConnectionDetails As IxmeVik.myGroupbox
    Friend WithEvents btnTest As System.Windows.Forms.Button
    Friend WithEvents btnOpenExe As System.Windows.Forms.Button
    Friend WithEvents txtExePath As System.Windows.Forms.TextBox
    Friend WithEvents lblArg As System.Windows.Forms.Label
    Friend WithEvents gboxWindowState As System.Windows.Forms.GroupBox
    Friend WithEvents rbtnMinimized_2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnHidden_1 As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnNormal_0 As System.Windows.Forms.RadioButton
    Friend WithEvents txtArg As System.Windows.Forms.TextBox
    Friend WithEvents lblPath As System.Windows.Forms.Label
    Friend WithEvents rbtnMaximized_3 As System.Windows.Forms.RadioButton
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents _OpenFileDialog As System.Windows.Forms.OpenFileDialog
End Class
