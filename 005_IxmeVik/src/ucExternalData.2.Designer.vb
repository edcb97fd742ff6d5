<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucExternalData
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.SerialPort = New System.IO.Ports.SerialPort(Me.components)
        Me.tmrPortCheck = New System.Windows.Forms.Timer(Me.components)
        Me.lblRead = New System.Windows.Forms.Label()
        Me.pic_Read = New System.Windows.Forms.PictureBox()
        Me.lblPort = New System.Windows.Forms.Label()
        Me.tmrPerSecond = New System.Windows.Forms.Timer(Me.components)
        Me.myBG_ExtData = New IxmeVik.myGroupbox()
        Me.pbx_ManualOveride = New System.Windows.Forms.PictureBox()
        Me.lblProtocolDesc = New System.Windows.Forms.Label()
        Me.pic_Port = New System.Windows.Forms.PictureBox()
        Me.lblRTDLabel = New IxmeVik.cSmoothLabel()
        CType(Me.pic_Read, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.myBG_ExtData.SuspendLayout()
        CType(Me.pbx_ManualOveride, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic_Port, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SerialPort
        '
        Me.SerialPort.ReadBufferSize = 32
        '
        'tmrPortCheck
        '
        Me.tmrPortCheck.Interval = 5000
        '
        'lblRead
        '
        Me.lblRead.AutoSize = True
        Me.lblRead.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRead.ForeColor = System.Drawing.Color.White
        Me.lblRead.Location = New System.Drawing.Point(620, 95)
        Me.lblRead.Name = "lblRead"
        Me.lblRead.Size = New System.Drawing.Size(38, 16)
        Me.lblRead.TabIndex = 1
        Me.lblRead.Text = "Read"
        Me.lblRead.Visible = False
        '
        'pic_Read
        '
        Me.pic_Read.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.pic_Read.InitialImage = Nothing
        Me.pic_Read.Location = New System.Drawing.Point(661, 88)
        Me.pic_Read.Name = "pic_Read"
        Me.pic_Read.Size = New System.Drawing.Size(26, 26)
        Me.pic_Read.TabIndex = 5
        Me.pic_Read.TabStop = False
        Me.pic_Read.Visible = False
        '
        'lblPort
        '
        Me.lblPort.AutoSize = True
        Me.lblPort.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPort.ForeColor = System.Drawing.Color.White
        Me.lblPort.Location = New System.Drawing.Point(591, 96)
        Me.lblPort.Name = "lblPort"
        Me.lblPort.Size = New System.Drawing.Size(67, 16)
        Me.lblPort.TabIndex = 6
        Me.lblPort.Text = "Open Port"
        Me.lblPort.Visible = False
        '
        'tmrPerSecond
        '
        Me.tmrPerSecond.Interval = 1000
        '
        'myBG_ExtData
        '
        Me.myBG_ExtData.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.myBG_ExtData.BackgroundPanelImage = My.Resources.Resources.Fade_d_l
        Me.myBG_ExtData.Controls.Add(Me.pbx_ManualOveride)
        Me.myBG_ExtData.Controls.Add(Me.lblProtocolDesc)
        Me.myBG_ExtData.Controls.Add(Me.pic_Port)
        Me.myBG_ExtData.DrawGroupBorder = True
        Me.myBG_ExtData.ForeColor = System.Drawing.Color.White
        Me.myBG_ExtData.GroupBorderColor = System.Drawing.Color.DimGray
        Me.myBG_ExtData.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.myBG_ExtData.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.myBG_ExtData.Location = New System.Drawing.Point(0, 0)
        Me.myBG_ExtData.Name = "myBG_ExtData"
        Me.myBG_ExtData.Size = New System.Drawing.Size(223, 38)
        Me.myBG_ExtData.TabIndex = 10
        Me.myBG_ExtData.TabStop = False
        Me.myBG_ExtData.Text = "RealTime Data"
        Me.myBG_ExtData.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.myBG_ExtData.TextBorderColor = System.Drawing.Color.DimGray
        '
        'pbx_ManualOveride
        '
        Me.pbx_ManualOveride.BackColor = System.Drawing.Color.Transparent
        Me.pbx_ManualOveride.BackgroundImage = My.Resources.Resources.process
        Me.pbx_ManualOveride.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.pbx_ManualOveride.InitialImage = Nothing
        Me.pbx_ManualOveride.Location = New System.Drawing.Point(182, 16)
        Me.pbx_ManualOveride.Name = "pbx_ManualOveride"
        Me.pbx_ManualOveride.Size = New System.Drawing.Size(16, 16)
        Me.pbx_ManualOveride.TabIndex = 9
        Me.pbx_ManualOveride.TabStop = False
        '
        'lblProtocolDesc
        '
        Me.lblProtocolDesc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblProtocolDesc.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProtocolDesc.ForeColor = System.Drawing.Color.White
        Me.lblProtocolDesc.Location = New System.Drawing.Point(1, 17)
        Me.lblProtocolDesc.Name = "lblProtocolDesc"
        Me.lblProtocolDesc.Size = New System.Drawing.Size(175, 16)
        Me.lblProtocolDesc.TabIndex = 8
        '
        'pic_Port
        '
        Me.pic_Port.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.pic_Port.InitialImage = Nothing
        Me.pic_Port.Location = New System.Drawing.Point(202, 16)
        Me.pic_Port.Name = "pic_Port"
        Me.pic_Port.Size = New System.Drawing.Size(16, 16)
        Me.pic_Port.TabIndex = 7
        Me.pic_Port.TabStop = False
        Me.pic_Port.Visible = False
        '
        'lblRTDLabel
        '
        Me.lblRTDLabel.AutoSize = True
        Me.lblRTDLabel.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRTDLabel.ForeColor = System.Drawing.Color.White
        Me.lblRTDLabel.Location = New System.Drawing.Point(578, 164)
        Me.lblRTDLabel.Name = "lblRTDLabel"
        Me.lblRTDLabel.Size = New System.Drawing.Size(40, 18)
        Me.lblRTDLabel.TabIndex = 9
        Me.lblRTDLabel.Text = "RTD"
        '
        'ucExternalData
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.Controls.Add(Me.myBG_ExtData)
        Me.Controls.Add(Me.lblRTDLabel)
        Me.Controls.Add(Me.lblPort)
        Me.Controls.Add(Me.pic_Read)
        Me.Controls.Add(Me.lblRead)
        Me.Name = "ucExternalData"
        Me.Size = New System.Drawing.Size(227, 40)
        CType(Me.pic_Read, System.ComponentModel.ISupportInitialize).EndInit()
        Me.myBG_ExtData.ResumeLayout(False)
        CType(Me.pbx_ManualOveride, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic_Port, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
