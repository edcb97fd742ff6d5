<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEMPTY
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
        Me.btnOPEN = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtSignIDX = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.txtJSON = New System.Windows.Forms.TextBox()
        Me.btnSendJSON = New System.Windows.Forms.Button()
        Me.cbxLayers = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'btnOPEN
        '
        Me.btnOPEN.Location = New System.Drawing.Point(12, 66)
        Me.btnOPEN.Name = "btnOPEN"
        Me.btnOPEN.Size = New System.Drawing.Size(75, 28)
        Me.btnOPEN.TabIndex = 0
        Me.btnOPEN.Text = "Open"
        Me.btnOPEN.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(93, 66)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 28)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 45)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Label1"
        '
        'txtSignIDX
        '
        Me.txtSignIDX.Location = New System.Drawing.Point(188, 71)
        Me.txtSignIDX.Name = "txtSignIDX"
        Me.txtSignIDX.Size = New System.Drawing.Size(40, 20)
        Me.txtSignIDX.TabIndex = 4
        Me.txtSignIDX.Text = "0"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(234, 74)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(46, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "SignIDX"
        '
        'ComboBox1
        '
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(12, 21)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(692, 21)
        Me.ComboBox1.TabIndex = 6
        '
        'txtJSON
        '
        Me.txtJSON.Location = New System.Drawing.Point(27, 170)
        Me.txtJSON.Name = "txtJSON"
        Me.txtJSON.Size = New System.Drawing.Size(677, 20)
        Me.txtJSON.TabIndex = 7
        '
        'btnSendJSON
        '
        Me.btnSendJSON.Location = New System.Drawing.Point(27, 196)
        Me.btnSendJSON.Name = "btnSendJSON"
        Me.btnSendJSON.Size = New System.Drawing.Size(75, 23)
        Me.btnSendJSON.TabIndex = 8
        Me.btnSendJSON.Text = "Send JSON"
        Me.btnSendJSON.UseVisualStyleBackColor = True
        '
        'cbxLayers
        '
        Me.cbxLayers.FormattingEnabled = True
        Me.cbxLayers.Location = New System.Drawing.Point(286, 71)
        Me.cbxLayers.Name = "cbxLayers"
        Me.cbxLayers.Size = New System.Drawing.Size(121, 21)
        Me.cbxLayers.TabIndex = 9
        '
        'frmEMPTY
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(716, 251)
        Me.Controls.Add(Me.cbxLayers)
        Me.Controls.Add(Me.btnSendJSON)
        Me.Controls.Add(Me.txtJSON)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtSignIDX)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnOPEN)
        Me.Name = "frmEMPTY"
        Me.Text = "frmEMPTY"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOPEN As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtSignIDX As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents txtJSON As System.Windows.Forms.TextBox
    Friend WithEvents btnSendJSON As System.Windows.Forms.Button
    Friend WithEvents cbxLayers As System.Windows.Forms.ComboBox
End Class
