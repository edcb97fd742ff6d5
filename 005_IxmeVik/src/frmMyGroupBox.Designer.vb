<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMyGroupBox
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
        Me.gbox_Sample = New IxmeVik.myGroupbox()
        Me.SuspendLayout()
        '
        'gbox_Sample
        '
        Me.gbox_Sample.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.gbox_Sample.BackgroundPanelImage = My.Resources.Resources.Fade_d_l
        Me.gbox_Sample.DrawGroupBorder = True
        Me.gbox_Sample.ForeColor = System.Drawing.Color.White
        Me.gbox_Sample.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbox_Sample.GroupPanelColor = System.Drawing.SystemColors.Control
        Me.gbox_Sample.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbox_Sample.Location = New System.Drawing.Point(29, 29)
        Me.gbox_Sample.Name = "gbox_Sample"
        Me.gbox_Sample.Size = New System.Drawing.Size(128, 89)
        Me.gbox_Sample.TabIndex = 7
        Me.gbox_Sample.TabStop = False
        Me.gbox_Sample.Text = "TitleText"
        Me.gbox_Sample.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbox_Sample.TextBorderColor = System.Drawing.Color.Black
        Me.gbox_Sample.Visible = False
        '
        'frmMyGroupBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(553, 443)
        Me.Controls.Add(Me.gbox_Sample)
        Me.Name = "frmMyGroupBox"
        Me.Text = "frmMyGroupBox"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gbox_Sample As IxmeVik.myGroupbox
End Class
