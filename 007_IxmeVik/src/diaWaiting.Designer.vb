<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class diaWaiting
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(diaWaiting))
        Me.pbx_Icon = New System.Windows.Forms.PictureBox()
        CType(Me.pbx_Icon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pbx_Icon
        '
        Me.pbx_Icon.Image = CType(resources.GetObject("pbx_Icon.Image"), System.Drawing.Image)
        Me.pbx_Icon.Location = New System.Drawing.Point(0, 0)
        Me.pbx_Icon.Name = "pbx_Icon"
        Me.pbx_Icon.Size = New System.Drawing.Size(150, 150)
        Me.pbx_Icon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbx_Icon.TabIndex = 0
        Me.pbx_Icon.TabStop = False
        '
        'diaWaiting
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(150, 150)
        Me.Controls.Add(Me.pbx_Icon)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "diaWaiting"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "diaWaiting"
        CType(Me.pbx_Icon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pbx_Icon As System.Windows.Forms.PictureBox
End Class
