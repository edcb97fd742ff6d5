<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucMediaBtn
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
        Me.picbox_ThumbNail = New System.Windows.Forms.PictureBox()
        Me.lblDesc = New System.Windows.Forms.Label()
        Me.Gbox = New IxmeVik.cGradientBox(Me.components)
        CType(Me.picbox_ThumbNail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picbox_ThumbNail
        '
        Me.picbox_ThumbNail.BackColor = System.Drawing.Color.Black
        Me.picbox_ThumbNail.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.picbox_ThumbNail.ErrorImage = Nothing
        Me.picbox_ThumbNail.InitialImage = Nothing
        Me.picbox_ThumbNail.Location = New System.Drawing.Point(7, 4)
        Me.picbox_ThumbNail.Name = "picbox_ThumbNail"
        Me.picbox_ThumbNail.Size = New System.Drawing.Size(96, 87)
        Me.picbox_ThumbNail.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picbox_ThumbNail.TabIndex = 0
        Me.picbox_ThumbNail.TabStop = False
        '
        'lblDesc
        '
        Me.lblDesc.AllowDrop = True
        Me.lblDesc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDesc.Font = New System.Drawing.Font("Arial", 12.0!)
        Me.lblDesc.Location = New System.Drawing.Point(1, 94)
        Me.lblDesc.Name = "lblDesc"
        Me.lblDesc.Size = New System.Drawing.Size(110, 20)
        Me.lblDesc.TabIndex = 1
        Me.lblDesc.Text = "OnPaint"
        Me.lblDesc.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Gbox
        '
        Me.Gbox.AllowDrop = True
        Me.Gbox.BackColor = Me.Gbox.FrameColor
        Me.Gbox.FrameColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.Gbox.Highlighted_MouseOver = False
        Me.Gbox.Location = New System.Drawing.Point(0, 0)
        Me.Gbox.Name = "Gbox"
        Me.Gbox.Size = New System.Drawing.Size(110, 95)
        Me.Gbox.TabIndex = 12
        '
        'ucMediaBtn
        '
        Me.AllowDrop = True
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.lblDesc)
        Me.Controls.Add(Me.picbox_ThumbNail)
        Me.Controls.Add(Me.Gbox)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "ucMediaBtn"
        Me.Size = New System.Drawing.Size(111, 116)
        CType(Me.picbox_ThumbNail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
