<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucPerformance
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
        Me.lblCPU = New System.Windows.Forms.Label()
        Me.tmrPollCPU = New System.Windows.Forms.Timer(Me.components)
        Me.lblMemoryWarning = New System.Windows.Forms.Label()
        Me.lblCpu_Desc = New IxmeVik.cSmoothLabel()
        Me.SuspendLayout()
        '
        'lblCPU
        '
        Me.lblCPU.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblCPU.Location = New System.Drawing.Point(95, 5)
        Me.lblCPU.Name = "lblCPU"
        Me.lblCPU.Size = New System.Drawing.Size(100, 10)
        Me.lblCPU.TabIndex = 1
        Me.lblCPU.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'tmrPollCPU
        '
        '
        'lblMemoryWarning
        '
        Me.lblMemoryWarning.BackColor = System.Drawing.Color.Red
        Me.lblMemoryWarning.Location = New System.Drawing.Point(206, 5)
        Me.lblMemoryWarning.Name = "lblMemoryWarning"
        Me.lblMemoryWarning.Size = New System.Drawing.Size(10, 10)
        Me.lblMemoryWarning.TabIndex = 2
        Me.lblMemoryWarning.Visible = False
        '
        'lblCpu_Desc
        '
        Me.lblCpu_Desc.AutoSize = True
        Me.lblCpu_Desc.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCpu_Desc.ForeColor = System.Drawing.Color.White
        Me.lblCpu_Desc.Location = New System.Drawing.Point(0, 3)
        Me.lblCpu_Desc.Name = "lblCpu_Desc"
        Me.lblCpu_Desc.Size = New System.Drawing.Size(64, 14)
        Me.lblCpu_Desc.TabIndex = 0
        Me.lblCpu_Desc.Text = "CPU Usage:"
        '
        'ucPerformance
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Controls.Add(Me.lblMemoryWarning)
        Me.Controls.Add(Me.lblCPU)
        Me.Controls.Add(Me.lblCpu_Desc)
        Me.Name = "ucPerformance"
        Me.Size = New System.Drawing.Size(227, 20)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblCpu_Desc As IxmeVik.cSmoothLabel
    Friend WithEvents lblCPU As System.Windows.Forms.Label
    Friend WithEvents lblMemoryWarning As System.Windows.Forms.Label

End Class
