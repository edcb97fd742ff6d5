<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucTeamColors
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
        Me.lblHome = New System.Windows.Forms.Label()
        Me.lblHome_Color1 = New System.Windows.Forms.Label()
        Me.lblHome_Color2 = New System.Windows.Forms.Label()
        Me.lblGuest_Color2 = New System.Windows.Forms.Label()
        Me.lblGuest_Color1 = New System.Windows.Forms.Label()
        Me.lblGuest = New System.Windows.Forms.Label()
        Me.btnEdit = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblHome
        '
        Me.lblHome.AutoSize = True
        Me.lblHome.ForeColor = System.Drawing.Color.White
        Me.lblHome.Location = New System.Drawing.Point(3, 0)
        Me.lblHome.Name = "lblHome"
        Me.lblHome.Size = New System.Drawing.Size(42, 16)
        Me.lblHome.TabIndex = 0
        Me.lblHome.Text = "Home"
        '
        'lblHome_Color1
        '
        Me.lblHome_Color1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblHome_Color1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblHome_Color1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHome_Color1.Location = New System.Drawing.Point(42, 3)
        Me.lblHome_Color1.Margin = New System.Windows.Forms.Padding(0)
        Me.lblHome_Color1.Name = "lblHome_Color1"
        Me.lblHome_Color1.Size = New System.Drawing.Size(64, 12)
        Me.lblHome_Color1.TabIndex = 1
        Me.lblHome_Color1.Text = "CLR1"
        Me.lblHome_Color1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblHome_Color2
        '
        Me.lblHome_Color2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblHome_Color2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblHome_Color2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHome_Color2.Location = New System.Drawing.Point(112, 3)
        Me.lblHome_Color2.Margin = New System.Windows.Forms.Padding(0)
        Me.lblHome_Color2.Name = "lblHome_Color2"
        Me.lblHome_Color2.Size = New System.Drawing.Size(64, 12)
        Me.lblHome_Color2.TabIndex = 2
        Me.lblHome_Color2.Text = "CLR2"
        Me.lblHome_Color2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblGuest_Color2
        '
        Me.lblGuest_Color2.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblGuest_Color2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblGuest_Color2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGuest_Color2.Location = New System.Drawing.Point(112, 18)
        Me.lblGuest_Color2.Margin = New System.Windows.Forms.Padding(0)
        Me.lblGuest_Color2.Name = "lblGuest_Color2"
        Me.lblGuest_Color2.Size = New System.Drawing.Size(64, 12)
        Me.lblGuest_Color2.TabIndex = 5
        Me.lblGuest_Color2.Text = "CLR2"
        Me.lblGuest_Color2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblGuest_Color1
        '
        Me.lblGuest_Color1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblGuest_Color1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblGuest_Color1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGuest_Color1.Location = New System.Drawing.Point(42, 18)
        Me.lblGuest_Color1.Margin = New System.Windows.Forms.Padding(0)
        Me.lblGuest_Color1.Name = "lblGuest_Color1"
        Me.lblGuest_Color1.Size = New System.Drawing.Size(64, 12)
        Me.lblGuest_Color1.TabIndex = 4
        Me.lblGuest_Color1.Text = "CLR1"
        Me.lblGuest_Color1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblGuest
        '
        Me.lblGuest.AutoSize = True
        Me.lblGuest.ForeColor = System.Drawing.Color.White
        Me.lblGuest.Location = New System.Drawing.Point(3, 15)
        Me.lblGuest.Name = "lblGuest"
        Me.lblGuest.Size = New System.Drawing.Size(43, 16)
        Me.lblGuest.TabIndex = 3
        Me.lblGuest.Text = "Guest"
        '
        'btnEdit
        '
        Me.btnEdit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnEdit.ForeColor = System.Drawing.Color.White
        Me.btnEdit.Location = New System.Drawing.Point(179, 6)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(45, 24)
        Me.btnEdit.TabIndex = 6
        Me.btnEdit.Text = "..."
        Me.btnEdit.UseVisualStyleBackColor = True
        '
        'ucTeamColors
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Controls.Add(Me.btnEdit)
        Me.Controls.Add(Me.lblGuest_Color2)
        Me.Controls.Add(Me.lblGuest_Color1)
        Me.Controls.Add(Me.lblGuest)
        Me.Controls.Add(Me.lblHome_Color2)
        Me.Controls.Add(Me.lblHome_Color1)
        Me.Controls.Add(Me.lblHome)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "ucTeamColors"
        Me.Size = New System.Drawing.Size(227, 35)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblHome As System.Windows.Forms.Label
    Friend WithEvents lblHome_Color1 As System.Windows.Forms.Label
    Friend WithEvents lblHome_Color2 As System.Windows.Forms.Label
    Friend WithEvents lblGuest_Color2 As System.Windows.Forms.Label
    Friend WithEvents lblGuest_Color1 As System.Windows.Forms.Label
    Friend WithEvents lblGuest As System.Windows.Forms.Label
    Friend WithEvents btnEdit As System.Windows.Forms.Button
End Class
