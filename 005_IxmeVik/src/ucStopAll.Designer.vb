<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucStopAll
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucStopAll))
        Me.btnHideAll_BG_Clips = New System.Windows.Forms.Button()
        Me.gbox_HideAll = New IxmeVik.myGroupbox()
        Me.chkStopRemotes = New System.Windows.Forms.CheckBox()
        Me.btnHideAll_FG_Clips = New System.Windows.Forms.Button()
        Me.btnHideAll_FG_Tmp = New System.Windows.Forms.Button()
        Me.btnHideAll_BG_Tmp = New System.Windows.Forms.Button()
        Me.btnHideAll_Live = New System.Windows.Forms.Button()
        Me.gbox_HideAll.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnHideAll_BG_Clips
        '
        Me.btnHideAll_BG_Clips.BackgroundImage = My.Resources.Resources.StopAll_Arrow
        Me.btnHideAll_BG_Clips.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnHideAll_BG_Clips.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHideAll_BG_Clips.Location = New System.Drawing.Point(21, 65)
        Me.btnHideAll_BG_Clips.Margin = New System.Windows.Forms.Padding(0)
        Me.btnHideAll_BG_Clips.Name = "btnHideAll_BG_Clips"
        Me.btnHideAll_BG_Clips.Size = New System.Drawing.Size(24, 24)
        Me.btnHideAll_BG_Clips.TabIndex = 0
        Me.btnHideAll_BG_Clips.UseVisualStyleBackColor = True
        '
        'gbox_HideAll
        '
        Me.gbox_HideAll.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.gbox_HideAll.BackgroundPanelImage = CType(resources.GetObject("gbox_HideAll.BackgroundPanelImage"), System.Drawing.Image)
        Me.gbox_HideAll.Controls.Add(Me.chkStopRemotes)
        Me.gbox_HideAll.Controls.Add(Me.btnHideAll_FG_Clips)
        Me.gbox_HideAll.Controls.Add(Me.btnHideAll_FG_Tmp)
        Me.gbox_HideAll.Controls.Add(Me.btnHideAll_BG_Tmp)
        Me.gbox_HideAll.Controls.Add(Me.btnHideAll_Live)
        Me.gbox_HideAll.Controls.Add(Me.btnHideAll_BG_Clips)
        Me.gbox_HideAll.DrawGroupBorder = True
        Me.gbox_HideAll.ForeColor = System.Drawing.Color.White
        Me.gbox_HideAll.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbox_HideAll.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gbox_HideAll.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbox_HideAll.Location = New System.Drawing.Point(0, 0)
        Me.gbox_HideAll.Margin = New System.Windows.Forms.Padding(1)
        Me.gbox_HideAll.Name = "gbox_HideAll"
        Me.gbox_HideAll.Size = New System.Drawing.Size(66, 338)
        Me.gbox_HideAll.TabIndex = 36
        Me.gbox_HideAll.TabStop = False
        Me.gbox_HideAll.Text = "Stop All"
        Me.gbox_HideAll.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbox_HideAll.TextBorderColor = System.Drawing.Color.DimGray
        '
        'chkStopRemotes
        '
        Me.chkStopRemotes.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkStopRemotes.BackgroundImage = My.Resources.Resources.RemoteButton_32
        Me.chkStopRemotes.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.chkStopRemotes.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.chkStopRemotes.FlatAppearance.CheckedBackColor = System.Drawing.Color.Lime
        Me.chkStopRemotes.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkStopRemotes.Location = New System.Drawing.Point(17, 276)
        Me.chkStopRemotes.Name = "chkStopRemotes"
        Me.chkStopRemotes.Size = New System.Drawing.Size(32, 32)
        Me.chkStopRemotes.TabIndex = 5
        Me.chkStopRemotes.UseVisualStyleBackColor = True
        Me.chkStopRemotes.Visible = False
        '
        'btnHideAll_FG_Clips
        '
        Me.btnHideAll_FG_Clips.BackgroundImage = My.Resources.Resources.StopAll_Arrow
        Me.btnHideAll_FG_Clips.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnHideAll_FG_Clips.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHideAll_FG_Clips.Location = New System.Drawing.Point(21, 229)
        Me.btnHideAll_FG_Clips.Margin = New System.Windows.Forms.Padding(0)
        Me.btnHideAll_FG_Clips.Name = "btnHideAll_FG_Clips"
        Me.btnHideAll_FG_Clips.Size = New System.Drawing.Size(24, 24)
        Me.btnHideAll_FG_Clips.TabIndex = 4
        Me.btnHideAll_FG_Clips.UseVisualStyleBackColor = True
        '
        'btnHideAll_FG_Tmp
        '
        Me.btnHideAll_FG_Tmp.BackgroundImage = My.Resources.Resources.StopAll_Arrow
        Me.btnHideAll_FG_Tmp.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnHideAll_FG_Tmp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHideAll_FG_Tmp.Location = New System.Drawing.Point(21, 192)
        Me.btnHideAll_FG_Tmp.Margin = New System.Windows.Forms.Padding(0)
        Me.btnHideAll_FG_Tmp.Name = "btnHideAll_FG_Tmp"
        Me.btnHideAll_FG_Tmp.Size = New System.Drawing.Size(24, 24)
        Me.btnHideAll_FG_Tmp.TabIndex = 3
        Me.btnHideAll_FG_Tmp.UseVisualStyleBackColor = True
        '
        'btnHideAll_BG_Tmp
        '
        Me.btnHideAll_BG_Tmp.BackgroundImage = My.Resources.Resources.StopAll_Arrow
        Me.btnHideAll_BG_Tmp.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnHideAll_BG_Tmp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHideAll_BG_Tmp.Location = New System.Drawing.Point(21, 158)
        Me.btnHideAll_BG_Tmp.Margin = New System.Windows.Forms.Padding(0)
        Me.btnHideAll_BG_Tmp.Name = "btnHideAll_BG_Tmp"
        Me.btnHideAll_BG_Tmp.Size = New System.Drawing.Size(24, 24)
        Me.btnHideAll_BG_Tmp.TabIndex = 2
        Me.btnHideAll_BG_Tmp.UseVisualStyleBackColor = True
        '
        'btnHideAll_Live
        '
        Me.btnHideAll_Live.BackgroundImage = My.Resources.Resources.StopAll_Arrow
        Me.btnHideAll_Live.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnHideAll_Live.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHideAll_Live.Location = New System.Drawing.Point(21, 28)
        Me.btnHideAll_Live.Margin = New System.Windows.Forms.Padding(0)
        Me.btnHideAll_Live.Name = "btnHideAll_Live"
        Me.btnHideAll_Live.Size = New System.Drawing.Size(24, 24)
        Me.btnHideAll_Live.TabIndex = 1
        Me.btnHideAll_Live.UseVisualStyleBackColor = True
        '
        'ucStopAll
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.gbox_HideAll)
        Me.Name = "ucStopAll"
        Me.Size = New System.Drawing.Size(71, 338)
        Me.gbox_HideAll.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnHideAll_BG_Clips As System.Windows.Forms.Button
    Friend WithEvents gbox_HideAll As IxmeVik.myGroupbox
    Friend WithEvents btnHideAll_FG_Clips As System.Windows.Forms.Button
    Friend WithEvents btnHideAll_FG_Tmp As System.Windows.Forms.Button
    Friend WithEvents btnHideAll_BG_Tmp As System.Windows.Forms.Button
    Friend WithEvents btnHideAll_Live As System.Windows.Forms.Button
    Friend WithEvents chkStopRemotes As System.Windows.Forms.CheckBox
End Class
