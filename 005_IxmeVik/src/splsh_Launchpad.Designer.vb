<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class splsh_Launchpad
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.slbl_Splsh_Txt = New IxmeVik.cSmoothLabel()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'slbl_Splsh_Txt
        '
        Me.slbl_Splsh_Txt.BackColor = System.Drawing.Color.Transparent
        Me.slbl_Splsh_Txt.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.slbl_Splsh_Txt.Location = New System.Drawing.Point(2, 139)
        Me.slbl_Splsh_Txt.Name = "slbl_Splsh_Txt"
        Me.slbl_Splsh_Txt.Size = New System.Drawing.Size(493, 125)
        Me.slbl_Splsh_Txt.TabIndex = 1
        Me.slbl_Splsh_Txt.Text = "..."
        Me.slbl_Splsh_Txt.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblStatus
        '
        Me.lblStatus.BackColor = System.Drawing.Color.Transparent
        Me.lblStatus.Location = New System.Drawing.Point(2, 114)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(493, 25)
        Me.lblStatus.TabIndex = 2
        Me.lblStatus.Text = "Initializing.."
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'splsh_Launchpad
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImage = Global.IxmeVik.My.Resources.Resources.SplashScreen_PRO
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(498, 308)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.slbl_Splsh_Txt)
        Me.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "splsh_Launchpad"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents slbl_Splsh_Txt As IxmeVik.cSmoothLabel
    Friend WithEvents lblStatus As System.Windows.Forms.Label
End Class
