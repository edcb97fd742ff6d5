<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExistingItems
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExistingItems))
        Me.btnDone = New System.Windows.Forms.Button()
        Me.flpExisting = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.picBtn = New System.Windows.Forms.PictureBox()
        Me.btnZoomOut = New System.Windows.Forms.Button()
        Me.btnZoomIn = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.pnlZoomControls = New System.Windows.Forms.Panel()
        Me.btnPageForward = New System.Windows.Forms.Button()
        Me.btnPageBack = New System.Windows.Forms.Button()
        Me.pnlOkCancel = New System.Windows.Forms.Panel()
        Me.lstAlphabet = New System.Windows.Forms.ListBox()
        CType(Me.picBtn, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlZoomControls.SuspendLayout()
        Me.pnlOkCancel.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnDone
        '
        Me.btnDone.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btnDone.BackgroundImage = My.Resources.Resources.Knob_Valid_Green
        Me.btnDone.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnDone.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.btnDone.FlatAppearance.BorderSize = 0
        Me.btnDone.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnDone.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDone.ForeColor = System.Drawing.Color.White
        Me.btnDone.Location = New System.Drawing.Point(3, 3)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.Size = New System.Drawing.Size(75, 37)
        Me.btnDone.TabIndex = 1
        Me.btnDone.Tag = ""
        Me.btnDone.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnDone.UseVisualStyleBackColor = False
        '
        'flpExisting
        '
        Me.flpExisting.AutoScroll = True
        Me.flpExisting.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.flpExisting.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.flpExisting.ForeColor = System.Drawing.Color.Black
        Me.flpExisting.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.flpExisting.Location = New System.Drawing.Point(0, 0)
        Me.flpExisting.Name = "flpExisting"
        Me.flpExisting.Size = New System.Drawing.Size(1013, 528)
        Me.flpExisting.TabIndex = 2
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btnCancel.BackgroundImage = My.Resources.Resources.Knob_Cancel
        Me.btnCancel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnCancel.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.btnCancel.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnCancel.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.ForeColor = System.Drawing.Color.White
        Me.btnCancel.Location = New System.Drawing.Point(79, 3)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 37)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'picBtn
        '
        Me.picBtn.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.picBtn.Image = CType(resources.GetObject("picBtn.Image"), System.Drawing.Image)
        Me.picBtn.Location = New System.Drawing.Point(0, 0)
        Me.picBtn.Margin = New System.Windows.Forms.Padding(0)
        Me.picBtn.Name = "picBtn"
        Me.picBtn.Size = New System.Drawing.Size(110, 94)
        Me.picBtn.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picBtn.TabIndex = 4
        Me.picBtn.TabStop = False
        Me.picBtn.Visible = False
        '
        'btnZoomOut
        '
        Me.btnZoomOut.FlatAppearance.BorderSize = 0
        Me.btnZoomOut.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnZoomOut.Image = CType(resources.GetObject("btnZoomOut.Image"), System.Drawing.Image)
        Me.btnZoomOut.Location = New System.Drawing.Point(89, 3)
        Me.btnZoomOut.Name = "btnZoomOut"
        Me.btnZoomOut.Size = New System.Drawing.Size(32, 34)
        Me.btnZoomOut.TabIndex = 29
        Me.btnZoomOut.UseVisualStyleBackColor = True
        '
        'btnZoomIn
        '
        Me.btnZoomIn.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnZoomIn.FlatAppearance.BorderSize = 0
        Me.btnZoomIn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnZoomIn.Image = CType(resources.GetObject("btnZoomIn.Image"), System.Drawing.Image)
        Me.btnZoomIn.Location = New System.Drawing.Point(130, 3)
        Me.btnZoomIn.Name = "btnZoomIn"
        Me.btnZoomIn.Size = New System.Drawing.Size(32, 34)
        Me.btnZoomIn.TabIndex = 28
        Me.btnZoomIn.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.AllowDrop = True
        Me.btnDelete.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnDelete.BackgroundImage = My.Resources.Resources.trash_48_closed
        Me.btnDelete.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnDelete.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btnDelete.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.btnDelete.FlatAppearance.BorderSize = 0
        Me.btnDelete.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnDelete.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnDelete.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDelete.Location = New System.Drawing.Point(10, 534)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(48, 48)
        Me.btnDelete.TabIndex = 30
        Me.btnDelete.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnDelete.Visible = False
        '
        'pnlZoomControls
        '
        Me.pnlZoomControls.Controls.Add(Me.btnPageForward)
        Me.pnlZoomControls.Controls.Add(Me.btnPageBack)
        Me.pnlZoomControls.Controls.Add(Me.btnZoomIn)
        Me.pnlZoomControls.Controls.Add(Me.btnZoomOut)
        Me.pnlZoomControls.Location = New System.Drawing.Point(398, 539)
        Me.pnlZoomControls.Name = "pnlZoomControls"
        Me.pnlZoomControls.Size = New System.Drawing.Size(250, 41)
        Me.pnlZoomControls.TabIndex = 31
        '
        'btnPageForward
        '
        Me.btnPageForward.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnPageForward.FlatAppearance.BorderSize = 0
        Me.btnPageForward.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPageForward.Image = My.Resources.Resources.forward
        Me.btnPageForward.Location = New System.Drawing.Point(215, 2)
        Me.btnPageForward.Name = "btnPageForward"
        Me.btnPageForward.Size = New System.Drawing.Size(32, 34)
        Me.btnPageForward.TabIndex = 31
        Me.btnPageForward.UseVisualStyleBackColor = True
        '
        'btnPageBack
        '
        Me.btnPageBack.FlatAppearance.BorderSize = 0
        Me.btnPageBack.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPageBack.Image = My.Resources.Resources.back
        Me.btnPageBack.Location = New System.Drawing.Point(3, 4)
        Me.btnPageBack.Name = "btnPageBack"
        Me.btnPageBack.Size = New System.Drawing.Size(32, 34)
        Me.btnPageBack.TabIndex = 30
        Me.btnPageBack.UseVisualStyleBackColor = True
        '
        'pnlOkCancel
        '
        Me.pnlOkCancel.Controls.Add(Me.btnDone)
        Me.pnlOkCancel.Controls.Add(Me.btnCancel)
        Me.pnlOkCancel.Location = New System.Drawing.Point(881, 534)
        Me.pnlOkCancel.Name = "pnlOkCancel"
        Me.pnlOkCancel.Size = New System.Drawing.Size(158, 46)
        Me.pnlOkCancel.TabIndex = 32
        '
        'lstAlphabet
        '
        Me.lstAlphabet.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lstAlphabet.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lstAlphabet.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstAlphabet.ForeColor = System.Drawing.Color.White
        Me.lstAlphabet.FormattingEnabled = True
        Me.lstAlphabet.ItemHeight = 18
        Me.lstAlphabet.Items.AddRange(New Object() {"-", "#", "A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "T", "U", "V", "W", "X", "Y", "Z"})
        Me.lstAlphabet.Location = New System.Drawing.Point(1019, 0)
        Me.lstAlphabet.Name = "lstAlphabet"
        Me.lstAlphabet.Size = New System.Drawing.Size(26, 508)
        Me.lstAlphabet.TabIndex = 35
        '
        'frmExistingItems
        '
        Me.AllowDrop = True
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(1047, 592)
        Me.Controls.Add(Me.lstAlphabet)
        Me.Controls.Add(Me.pnlOkCancel)
        Me.Controls.Add(Me.pnlZoomControls)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.flpExisting)
        Me.Controls.Add(Me.picBtn)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmExistingItems"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select an Existing Item"
        CType(Me.picBtn, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlZoomControls.ResumeLayout(False)
        Me.pnlOkCancel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnDone As System.Windows.Forms.Button
    Friend WithEvents flpExisting As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents picBtn As System.Windows.Forms.PictureBox
    Friend WithEvents btnZoomOut As System.Windows.Forms.Button
    Friend WithEvents btnZoomIn As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents pnlZoomControls As System.Windows.Forms.Panel
    Friend WithEvents pnlOkCancel As System.Windows.Forms.Panel
    Friend WithEvents lstAlphabet As System.Windows.Forms.ListBox
    Friend WithEvents btnPageForward As System.Windows.Forms.Button
    Friend WithEvents btnPageBack As System.Windows.Forms.Button
End Class
