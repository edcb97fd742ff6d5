<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class diaConectionBuilder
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
        Me.lstManuf = New System.Windows.Forms.ListBox()
        Me.lstModel = New System.Windows.Forms.ListBox()
        Me.txtIP = New System.Windows.Forms.TextBox()
        Me.lblIP = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtUser = New System.Windows.Forms.TextBox()
        Me.lblPass = New System.Windows.Forms.Label()
        Me.txtPass = New System.Windows.Forms.TextBox()
        Me.lstScreen = New System.Windows.Forms.ListBox()
        Me.lblManuf = New System.Windows.Forms.Label()
        Me.lblModel = New System.Windows.Forms.Label()
        Me.lblScreen = New System.Windows.Forms.Label()
        Me.btnBuild = New System.Windows.Forms.Button()
        Me.txtOutput = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel1.SuspendLayout()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(574, 369)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 31)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 25)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 25)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'lstManuf
        '
        Me.lstManuf.FormattingEnabled = True
        Me.lstManuf.ItemHeight = 14
        Me.lstManuf.Items.AddRange(New Object() {"AnalogWay", "TVOne"})
        Me.lstManuf.Location = New System.Drawing.Point(8, 28)
        Me.lstManuf.Name = "lstManuf"
        Me.lstManuf.Size = New System.Drawing.Size(120, 102)
        Me.lstManuf.TabIndex = 1
        '
        'lstModel
        '
        Me.lstModel.FormattingEnabled = True
        Me.lstModel.ItemHeight = 14
        Me.lstModel.Location = New System.Drawing.Point(134, 28)
        Me.lstModel.Name = "lstModel"
        Me.lstModel.Size = New System.Drawing.Size(120, 102)
        Me.lstModel.TabIndex = 2
        '
        'txtIP
        '
        Me.txtIP.Location = New System.Drawing.Point(8, 147)
        Me.txtIP.Name = "txtIP"
        Me.txtIP.Size = New System.Drawing.Size(150, 20)
        Me.txtIP.TabIndex = 3
        '
        'lblIP
        '
        Me.lblIP.AutoSize = True
        Me.lblIP.Location = New System.Drawing.Point(164, 150)
        Me.lblIP.Name = "lblIP"
        Me.lblIP.Size = New System.Drawing.Size(59, 14)
        Me.lblIP.TabIndex = 5
        Me.lblIP.Text = "IP Address"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(164, 176)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(126, 14)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Username (TVOne Only)"
        '
        'txtUser
        '
        Me.txtUser.Location = New System.Drawing.Point(8, 173)
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Size = New System.Drawing.Size(150, 20)
        Me.txtUser.TabIndex = 6
        '
        'lblPass
        '
        Me.lblPass.AutoSize = True
        Me.lblPass.Location = New System.Drawing.Point(164, 202)
        Me.lblPass.Name = "lblPass"
        Me.lblPass.Size = New System.Drawing.Size(127, 14)
        Me.lblPass.TabIndex = 9
        Me.lblPass.Text = "Password (TVOne Only)"
        '
        'txtPass
        '
        Me.txtPass.Location = New System.Drawing.Point(8, 199)
        Me.txtPass.Name = "txtPass"
        Me.txtPass.Size = New System.Drawing.Size(150, 20)
        Me.txtPass.TabIndex = 8
        '
        'lstScreen
        '
        Me.lstScreen.FormattingEnabled = True
        Me.lstScreen.ItemHeight = 14
        Me.lstScreen.Items.AddRange(New Object() {"1", "2", "3", "4"})
        Me.lstScreen.Location = New System.Drawing.Point(260, 27)
        Me.lstScreen.Name = "lstScreen"
        Me.lstScreen.Size = New System.Drawing.Size(137, 102)
        Me.lstScreen.TabIndex = 10
        '
        'lblManuf
        '
        Me.lblManuf.AutoSize = True
        Me.lblManuf.Location = New System.Drawing.Point(5, 11)
        Me.lblManuf.Name = "lblManuf"
        Me.lblManuf.Size = New System.Drawing.Size(72, 14)
        Me.lblManuf.TabIndex = 11
        Me.lblManuf.Text = "Manufacturer"
        '
        'lblModel
        '
        Me.lblModel.AutoSize = True
        Me.lblModel.Location = New System.Drawing.Point(131, 11)
        Me.lblModel.Name = "lblModel"
        Me.lblModel.Size = New System.Drawing.Size(35, 14)
        Me.lblModel.TabIndex = 12
        Me.lblModel.Text = "Model"
        '
        'lblScreen
        '
        Me.lblScreen.AutoSize = True
        Me.lblScreen.Location = New System.Drawing.Point(257, 11)
        Me.lblScreen.Name = "lblScreen"
        Me.lblScreen.Size = New System.Drawing.Size(140, 14)
        Me.lblScreen.TabIndex = 13
        Me.lblScreen.Text = "Screen# (Analogway Only)"
        '
        'btnBuild
        '
        Me.btnBuild.ForeColor = System.Drawing.Color.Black
        Me.btnBuild.Location = New System.Drawing.Point(12, 251)
        Me.btnBuild.Name = "btnBuild"
        Me.btnBuild.Size = New System.Drawing.Size(75, 23)
        Me.btnBuild.TabIndex = 14
        Me.btnBuild.Text = "Build..."
        Me.btnBuild.UseVisualStyleBackColor = True
        '
        'txtOutput
        '
        Me.txtOutput.Location = New System.Drawing.Point(8, 280)
        Me.txtOutput.Name = "txtOutput"
        Me.txtOutput.Size = New System.Drawing.Size(709, 20)
        Me.txtOutput.TabIndex = 15
        '
        'diaConectionBuilder
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(732, 413)
        Me.Controls.Add(Me.txtOutput)
        Me.Controls.Add(Me.btnBuild)
        Me.Controls.Add(Me.lblScreen)
        Me.Controls.Add(Me.lblModel)
        Me.Controls.Add(Me.lblManuf)
        Me.Controls.Add(Me.lstScreen)
        Me.Controls.Add(Me.lblPass)
        Me.Controls.Add(Me.txtPass)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtUser)
        Me.Controls.Add(Me.lblIP)
        Me.Controls.Add(Me.txtIP)
        Me.Controls.Add(Me.lstModel)
        Me.Controls.Add(Me.lstManuf)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "diaConectionBuilder"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ConectionBuilder"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents lstManuf As System.Windows.Forms.ListBox
    Friend WithEvents lstModel As System.Windows.Forms.ListBox
    Friend WithEvents txtIP As System.Windows.Forms.TextBox
    Friend WithEvents lblIP As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtUser As System.Windows.Forms.TextBox
    Friend WithEvents lblPass As System.Windows.Forms.Label
    Friend WithEvents txtPass As System.Windows.Forms.TextBox
    Friend WithEvents lstScreen As System.Windows.Forms.ListBox
    Friend WithEvents lblManuf As System.Windows.Forms.Label
    Friend WithEvents lblModel As System.Windows.Forms.Label
    Friend WithEvents lblScreen As System.Windows.Forms.Label
    Friend WithEvents btnBuild As System.Windows.Forms.Button
    Friend WithEvents txtOutput As System.Windows.Forms.TextBox

End Class
