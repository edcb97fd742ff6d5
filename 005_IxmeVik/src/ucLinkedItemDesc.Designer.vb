<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucLinkedItemDesc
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
        Me.cbox_Video = New System.Windows.Forms.CheckBox()
        Me.cbox_Bug = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'cbox_Video
        '
        Me.cbox_Video.AllowDrop = True
        Me.cbox_Video.AutoSize = True
        Me.cbox_Video.ForeColor = System.Drawing.Color.White
        Me.cbox_Video.Location = New System.Drawing.Point(4, 2)
        Me.cbox_Video.Name = "cbox_Video"
        Me.cbox_Video.Size = New System.Drawing.Size(99, 20)
        Me.cbox_Video.TabIndex = 1
        Me.cbox_Video.Text = "Video/Image"
        Me.cbox_Video.UseVisualStyleBackColor = True
        '
        'cbox_Bug
        '
        Me.cbox_Bug.AllowDrop = True
        Me.cbox_Bug.AutoSize = True
        Me.cbox_Bug.ForeColor = System.Drawing.Color.White
        Me.cbox_Bug.Location = New System.Drawing.Point(98, 3)
        Me.cbox_Bug.Name = "cbox_Bug"
        Me.cbox_Bug.Size = New System.Drawing.Size(97, 20)
        Me.cbox_Bug.TabIndex = 3
        Me.cbox_Bug.Text = "Bug Overlay"
        Me.cbox_Bug.UseVisualStyleBackColor = True
        '
        'ucLinkedItemDesc
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Controls.Add(Me.cbox_Bug)
        Me.Controls.Add(Me.cbox_Video)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "ucLinkedItemDesc"
        Me.Size = New System.Drawing.Size(191, 25)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Public WithEvents cbox_Video As System.Windows.Forms.CheckBox
    Public WithEvents cbox_Bug As System.Windows.Forms.CheckBox
End Class
