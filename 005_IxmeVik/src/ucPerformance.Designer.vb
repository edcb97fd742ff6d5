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
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lblGraph = New System.Windows.Forms.Label()
        Me.tmrPollCPU = New System.Windows.Forms.Timer(Me.components)
        Me.lblWarning = New System.Windows.Forms.Label()
        Me.lblUI_Desc = New IxmeVik.cSmoothLabel()
        Me.SuspendLayout()
        '
        'lblGraph
        '
        Me.lblGraph.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblGraph.Location = New System.Drawing.Point(95, 5)
        Me.lblGraph.Name = "lblGraph"
        Me.lblGraph.Size = New System.Drawing.Size(100, 10)
        Me.lblGraph.TabIndex = 1
        Me.lblGraph.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'tmrPollCPU
        '
        '
        'lblWarning
        '
        Me.lblWarning.BackColor = System.Drawing.Color.Red
        Me.lblWarning.Location = New System.Drawing.Point(206, 5)
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.Size = New System.Drawing.Size(10, 10)
        Me.lblWarning.TabIndex = 2
        Me.lblWarning.Visible = False
        '
        'lblUI_Desc
        '
        Me.lblUI_Desc.AutoSize = True
        Me.lblUI_Desc.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUI_Desc.ForeColor = System.Drawing.Color.White
        Me.lblUI_Desc.Location = New System.Drawing.Point(0, 3)
        Me.lblUI_Desc.Name = "lblUI_Desc"
        Me.lblUI_Desc.Size = New System.Drawing.Size(57, 14)
        Me.lblUI_Desc.TabIndex = 0
        Me.lblUI_Desc.Text = "Resource:"
        '
        'ucPerformance
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Controls.Add(Me.lblWarning)
        Me.Controls.Add(Me.lblGraph)
        Me.Controls.Add(Me.lblUI_Desc)
        Me.Name = "ucPerformance"
        Me.Size = New System.Drawing.Size(227, 20)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblUI_Desc As cSmoothLabel
    Friend WithEvents lblGraph As Label
    Friend WithEvents tmrPollCPU As System.Windows.Forms.Timer
    Friend WithEvents lblWarning As System.Windows.Forms.Label

End Class
