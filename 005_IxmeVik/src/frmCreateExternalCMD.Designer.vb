<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCreateExternalCMD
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCreateExternalCMD))
        Me.txtIP = New System.Windows.Forms.TextBox
        Me.txtIPPort = New System.Windows.Forms.TextBox
        Me.txtHEX1 = New System.Windows.Forms.TextBox
        Me.lblIP = New System.Windows.Forms.Label
        Me.lblPort = New System.Windows.Forms.Label
        Me.btnSave = New System.Windows.Forms.Button
        Me.gboxTCP_UDP = New System.Windows.Forms.GroupBox
        Me.rbtnHTTP = New System.Windows.Forms.RadioButton
        Me.rbtnUDP = New System.Windows.Forms.RadioButton
        Me.rbtnTCP = New System.Windows.Forms.RadioButton
        Me.Button1 = New System.Windows.Forms.Button
        Me.lblDataHelp = New System.Windows.Forms.Label
        Me.lblPause = New System.Windows.Forms.Label
        Me.txtPause = New System.Windows.Forms.TextBox
        Me.lblHex1 = New System.Windows.Forms.Label
        Me.txtHEX4 = New System.Windows.Forms.TextBox
        Me.lblHex4 = New System.Windows.Forms.Label
        Me.txtHEX3 = New System.Windows.Forms.TextBox
        Me.lblHex3 = New System.Windows.Forms.Label
        Me.txtHEX2 = New System.Windows.Forms.TextBox
        Me.lblHex2 = New System.Windows.Forms.Label
        Me.mygbx_ConnectionDetails = New IxmeVik.myGroupbox
        Me.mygbx_Commands = New IxmeVik.myGroupbox
        Me.gboxTCP_UDP.SuspendLayout()
        Me.mygbx_ConnectionDetails.SuspendLayout()
        Me.mygbx_Commands.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtIP
        '
        Me.txtIP.Location = New System.Drawing.Point(16, 30)
        Me.txtIP.Name = "txtIP"
        Me.txtIP.Size = New System.Drawing.Size(157, 20)
        Me.txtIP.TabIndex = 0
        '
        'txtIPPort
        '
        Me.txtIPPort.Location = New System.Drawing.Point(73, 56)
        Me.txtIPPort.Name = "txtIPPort"
        Me.txtIPPort.Size = New System.Drawing.Size(100, 20)
        Me.txtIPPort.TabIndex = 1
        '
        'txtHEX1
        '
        Me.txtHEX1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtHEX1.Location = New System.Drawing.Point(6, 26)
        Me.txtHEX1.Name = "txtHEX1"
        Me.txtHEX1.Size = New System.Drawing.Size(579, 20)
        Me.txtHEX1.TabIndex = 2
        '
        'lblIP
        '
        Me.lblIP.AutoSize = True
        Me.lblIP.ForeColor = System.Drawing.Color.White
        Me.lblIP.Location = New System.Drawing.Point(179, 33)
        Me.lblIP.Name = "lblIP"
        Me.lblIP.Size = New System.Drawing.Size(134, 14)
        Me.lblIP.TabIndex = 3
        Me.lblIP.Text = "Remote Server IP Address"
        '
        'lblPort
        '
        Me.lblPort.AutoSize = True
        Me.lblPort.ForeColor = System.Drawing.Color.White
        Me.lblPort.Location = New System.Drawing.Point(179, 62)
        Me.lblPort.Name = "lblPort"
        Me.lblPort.Size = New System.Drawing.Size(65, 14)
        Me.lblPort.TabIndex = 5
        Me.lblPort.Text = "Remote Port"
        '
        'btnSave
        '
        Me.btnSave.ForeColor = System.Drawing.Color.White
        Me.btnSave.Location = New System.Drawing.Point(257, 247)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 25)
        Me.btnSave.TabIndex = 6
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'gboxTCP_UDP
        '
        Me.gboxTCP_UDP.Controls.Add(Me.rbtnHTTP)
        Me.gboxTCP_UDP.Controls.Add(Me.rbtnUDP)
        Me.gboxTCP_UDP.Controls.Add(Me.rbtnTCP)
        Me.gboxTCP_UDP.ForeColor = System.Drawing.Color.White
        Me.gboxTCP_UDP.Location = New System.Drawing.Point(453, 33)
        Me.gboxTCP_UDP.Name = "gboxTCP_UDP"
        Me.gboxTCP_UDP.Size = New System.Drawing.Size(197, 45)
        Me.gboxTCP_UDP.TabIndex = 7
        Me.gboxTCP_UDP.TabStop = False
        Me.gboxTCP_UDP.Text = "Command Type"
        '
        'rbtnHTTP
        '
        Me.rbtnHTTP.AutoSize = True
        Me.rbtnHTTP.Location = New System.Drawing.Point(108, 19)
        Me.rbtnHTTP.Name = "rbtnHTTP"
        Me.rbtnHTTP.Size = New System.Drawing.Size(74, 18)
        Me.rbtnHTTP.TabIndex = 2
        Me.rbtnHTTP.Text = "HTTP-GET"
        Me.rbtnHTTP.UseVisualStyleBackColor = True
        '
        'rbtnUDP
        '
        Me.rbtnUDP.AutoSize = True
        Me.rbtnUDP.Location = New System.Drawing.Point(57, 19)
        Me.rbtnUDP.Name = "rbtnUDP"
        Me.rbtnUDP.Size = New System.Drawing.Size(45, 18)
        Me.rbtnUDP.TabIndex = 1
        Me.rbtnUDP.Text = "UDP"
        Me.rbtnUDP.UseVisualStyleBackColor = True
        '
        'rbtnTCP
        '
        Me.rbtnTCP.AutoSize = True
        Me.rbtnTCP.Checked = True
        Me.rbtnTCP.Location = New System.Drawing.Point(6, 19)
        Me.rbtnTCP.Name = "rbtnTCP"
        Me.rbtnTCP.Size = New System.Drawing.Size(44, 18)
        Me.rbtnTCP.TabIndex = 0
        Me.rbtnTCP.TabStop = True
        Me.rbtnTCP.Text = "TCP"
        Me.rbtnTCP.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.ForeColor = System.Drawing.Color.White
        Me.Button1.Location = New System.Drawing.Point(1164, 529)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 25)
        Me.Button1.TabIndex = 8
        Me.Button1.Text = "Load.."
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'lblDataHelp
        '
        Me.lblDataHelp.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDataHelp.ForeColor = System.Drawing.Color.White
        Me.lblDataHelp.Location = New System.Drawing.Point(13, 170)
        Me.lblDataHelp.Name = "lblDataHelp"
        Me.lblDataHelp.Size = New System.Drawing.Size(571, 40)
        Me.lblDataHelp.TabIndex = 9
        Me.lblDataHelp.Text = "..."
        '
        'lblPause
        '
        Me.lblPause.AutoSize = True
        Me.lblPause.ForeColor = System.Drawing.Color.White
        Me.lblPause.Location = New System.Drawing.Point(179, 88)
        Me.lblPause.Name = "lblPause"
        Me.lblPause.Size = New System.Drawing.Size(202, 14)
        Me.lblPause.TabIndex = 9
        Me.lblPause.Text = "Pause Time Between Commands (in MS)"
        '
        'txtPause
        '
        Me.txtPause.Location = New System.Drawing.Point(73, 82)
        Me.txtPause.Name = "txtPause"
        Me.txtPause.Size = New System.Drawing.Size(100, 20)
        Me.txtPause.TabIndex = 8
        '
        'lblHex1
        '
        Me.lblHex1.AutoSize = True
        Me.lblHex1.ForeColor = System.Drawing.Color.White
        Me.lblHex1.Location = New System.Drawing.Point(591, 29)
        Me.lblHex1.Name = "lblHex1"
        Me.lblHex1.Size = New System.Drawing.Size(69, 14)
        Me.lblHex1.TabIndex = 11
        Me.lblHex1.Text = "Command #1"
        '
        'txtHEX4
        '
        Me.txtHEX4.Location = New System.Drawing.Point(6, 147)
        Me.txtHEX4.Name = "txtHEX4"
        Me.txtHEX4.Size = New System.Drawing.Size(579, 20)
        Me.txtHEX4.TabIndex = 16
        '
        'lblHex4
        '
        Me.lblHex4.AutoSize = True
        Me.lblHex4.ForeColor = System.Drawing.Color.White
        Me.lblHex4.Location = New System.Drawing.Point(591, 150)
        Me.lblHex4.Name = "lblHex4"
        Me.lblHex4.Size = New System.Drawing.Size(69, 14)
        Me.lblHex4.TabIndex = 17
        Me.lblHex4.Text = "Command #4"
        '
        'txtHEX3
        '
        Me.txtHEX3.Location = New System.Drawing.Point(6, 105)
        Me.txtHEX3.Name = "txtHEX3"
        Me.txtHEX3.Size = New System.Drawing.Size(579, 20)
        Me.txtHEX3.TabIndex = 14
        '
        'lblHex3
        '
        Me.lblHex3.AutoSize = True
        Me.lblHex3.ForeColor = System.Drawing.Color.White
        Me.lblHex3.Location = New System.Drawing.Point(591, 108)
        Me.lblHex3.Name = "lblHex3"
        Me.lblHex3.Size = New System.Drawing.Size(69, 14)
        Me.lblHex3.TabIndex = 15
        Me.lblHex3.Text = "Command #3"
        '
        'txtHEX2
        '
        Me.txtHEX2.Location = New System.Drawing.Point(6, 66)
        Me.txtHEX2.Name = "txtHEX2"
        Me.txtHEX2.Size = New System.Drawing.Size(579, 20)
        Me.txtHEX2.TabIndex = 12
        '
        'lblHex2
        '
        Me.lblHex2.AutoSize = True
        Me.lblHex2.ForeColor = System.Drawing.Color.White
        Me.lblHex2.Location = New System.Drawing.Point(591, 69)
        Me.lblHex2.Name = "lblHex2"
        Me.lblHex2.Size = New System.Drawing.Size(69, 14)
        Me.lblHex2.TabIndex = 13
        Me.lblHex2.Text = "Command #2"
        '
        'mygbx_ConnectionDetails
        '
        Me.mygbx_ConnectionDetails.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.mygbx_ConnectionDetails.BackgroundPanelImage = My.Resources.Resources.Fade_d_l
        Me.mygbx_ConnectionDetails.Controls.Add(Me.lblPause)
        Me.mygbx_ConnectionDetails.Controls.Add(Me.txtIP)
        Me.mygbx_ConnectionDetails.Controls.Add(Me.txtPause)
        Me.mygbx_ConnectionDetails.Controls.Add(Me.lblPort)
        Me.mygbx_ConnectionDetails.Controls.Add(Me.gboxTCP_UDP)
        Me.mygbx_ConnectionDetails.Controls.Add(Me.txtIPPort)
        Me.mygbx_ConnectionDetails.Controls.Add(Me.lblIP)
        Me.mygbx_ConnectionDetails.DrawGroupBorder = True
        Me.mygbx_ConnectionDetails.GroupBorderColor = System.Drawing.Color.DimGray
        Me.mygbx_ConnectionDetails.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer))
        Me.mygbx_ConnectionDetails.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.mygbx_ConnectionDetails.Location = New System.Drawing.Point(12, 12)
        Me.mygbx_ConnectionDetails.Name = "mygbx_ConnectionDetails"
        Me.mygbx_ConnectionDetails.Size = New System.Drawing.Size(684, 122)
        Me.mygbx_ConnectionDetails.TabIndex = 13
        Me.mygbx_ConnectionDetails.TabStop = False
        Me.mygbx_ConnectionDetails.Text = "Connection Details"
        Me.mygbx_ConnectionDetails.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.mygbx_ConnectionDetails.TextBorderColor = System.Drawing.Color.DimGray
        '
        'mygbx_Commands
        '
        Me.mygbx_Commands.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.mygbx_Commands.BackgroundPanelImage = My.Resources.Resources.Fade_d_l
        Me.mygbx_Commands.Controls.Add(Me.txtHEX4)
        Me.mygbx_Commands.Controls.Add(Me.txtHEX2)
        Me.mygbx_Commands.Controls.Add(Me.lblHex4)
        Me.mygbx_Commands.Controls.Add(Me.btnSave)
        Me.mygbx_Commands.Controls.Add(Me.lblDataHelp)
        Me.mygbx_Commands.Controls.Add(Me.txtHEX3)
        Me.mygbx_Commands.Controls.Add(Me.lblHex1)
        Me.mygbx_Commands.Controls.Add(Me.lblHex3)
        Me.mygbx_Commands.Controls.Add(Me.txtHEX1)
        Me.mygbx_Commands.Controls.Add(Me.lblHex2)
        Me.mygbx_Commands.DrawGroupBorder = True
        Me.mygbx_Commands.GroupBorderColor = System.Drawing.Color.DimGray
        Me.mygbx_Commands.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(70, Byte), Integer))
        Me.mygbx_Commands.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.mygbx_Commands.Location = New System.Drawing.Point(12, 140)
        Me.mygbx_Commands.Name = "mygbx_Commands"
        Me.mygbx_Commands.Size = New System.Drawing.Size(684, 278)
        Me.mygbx_Commands.TabIndex = 14
        Me.mygbx_Commands.TabStop = False
        Me.mygbx_Commands.Text = "Connection Details"
        Me.mygbx_Commands.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.mygbx_Commands.TextBorderColor = System.Drawing.Color.DimGray
        '
        'frmCreateExternalCMD
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(701, 425)
        Me.Controls.Add(Me.mygbx_Commands)
        Me.Controls.Add(Me.mygbx_ConnectionDetails)
        Me.Controls.Add(Me.Button1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmCreateExternalCMD"
        Me.Text = "Create External CMD"
        Me.gboxTCP_UDP.ResumeLayout(False)
        Me.gboxTCP_UDP.PerformLayout()
        Me.mygbx_ConnectionDetails.ResumeLayout(False)
        Me.mygbx_ConnectionDetails.PerformLayout()
        Me.mygbx_Commands.ResumeLayout(False)
        Me.mygbx_Commands.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtIP As System.Windows.Forms.TextBox
    Friend WithEvents txtIPPort As System.Windows.Forms.TextBox
    Friend WithEvents txtHEX1 As System.Windows.Forms.TextBox
    Friend WithEvents lblIP As System.Windows.Forms.Label
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents gboxTCP_UDP As System.Windows.Forms.GroupBox
    Friend WithEvents rbtnUDP As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnTCP As System.Windows.Forms.RadioButton
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents lblDataHelp As System.Windows.Forms.Label
    Friend WithEvents lblHex1 As System.Windows.Forms.Label
    Friend WithEvents txtHEX4 As System.Windows.Forms.TextBox
    Friend WithEvents lblHex4 As System.Windows.Forms.Label
    Friend WithEvents txtHEX3 As System.Windows.Forms.TextBox
    Friend WithEvents lblHex3 As System.Windows.Forms.Label
    Friend WithEvents txtHEX2 As System.Windows.Forms.TextBox
    Friend WithEvents lblHex2 As System.Windows.Forms.Label
    Friend WithEvents lblPause As System.Windows.Forms.Label
    Friend WithEvents txtPause As System.Windows.Forms.TextBox
    Friend WithEvents mygbx_ConnectionDetails As myGroupbox
    Friend WithEvents mygbx_Commands As myGroupbox
    Friend WithEvents rbtnHTTP As System.Windows.Forms.RadioButton
End Class
