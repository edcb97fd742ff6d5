<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class diaHeadshotEditor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(diaHeadshotEditor))
        Me.lstRoster = New System.Windows.Forms.ListBox()
        Me.pbxHeadshotPreview = New System.Windows.Forms.PictureBox()
        Me.btnChangeHeadshotImage = New System.Windows.Forms.Button()
        Me.diaOpenFile = New System.Windows.Forms.OpenFileDialog()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.txtFilterNames = New System.Windows.Forms.TextBox()
        Me.pbxSearch = New System.Windows.Forms.PictureBox()
        Me.btnRemoveLink = New System.Windows.Forms.Button()
        Me.lblHeadShotTips = New System.Windows.Forms.Label()
        CType(Me.pbxHeadshotPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel2.SuspendLayout()
        CType(Me.pbxSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lstRoster
        '
        Me.lstRoster.BackColor = System.Drawing.Color.Black
        Me.lstRoster.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstRoster.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstRoster.ForeColor = System.Drawing.Color.White
        Me.lstRoster.FormattingEnabled = True
        Me.lstRoster.ItemHeight = 16
        Me.lstRoster.Location = New System.Drawing.Point(2, 45)
        Me.lstRoster.Name = "lstRoster"
        Me.lstRoster.Size = New System.Drawing.Size(313, 450)
        Me.lstRoster.Sorted = True
        Me.lstRoster.TabIndex = 1
        '
        'pbxHeadshotPreview
        '
        Me.pbxHeadshotPreview.BackColor = System.Drawing.Color.Black
        Me.pbxHeadshotPreview.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.pbxHeadshotPreview.Location = New System.Drawing.Point(321, 63)
        Me.pbxHeadshotPreview.Name = "pbxHeadshotPreview"
        Me.pbxHeadshotPreview.Size = New System.Drawing.Size(433, 268)
        Me.pbxHeadshotPreview.TabIndex = 2
        Me.pbxHeadshotPreview.TabStop = False
        '
        'btnChangeHeadshotImage
        '
        Me.btnChangeHeadshotImage.BackColor = System.Drawing.Color.Black
        Me.btnChangeHeadshotImage.BackgroundImage = My.Resources.Resources.addHeadshot
        Me.btnChangeHeadshotImage.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.btnChangeHeadshotImage.Location = New System.Drawing.Point(497, 337)
        Me.btnChangeHeadshotImage.Name = "btnChangeHeadshotImage"
        Me.btnChangeHeadshotImage.Size = New System.Drawing.Size(80, 80)
        Me.btnChangeHeadshotImage.TabIndex = 3
        Me.btnChangeHeadshotImage.UseVisualStyleBackColor = False
        '
        'diaOpenFile
        '
        Me.diaOpenFile.AutoUpgradeEnabled = False
        Me.diaOpenFile.FileName = "OpenFileDialog1"
        Me.diaOpenFile.InitialDirectory = """C:\"""
        Me.diaOpenFile.RestoreDirectory = True
        Me.diaOpenFile.ShowHelp = True
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel2.ForeColor = System.Drawing.Color.White
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(605, 540)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(157, 40)
        Me.TableLayoutPanel2.TabIndex = 4
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.BackgroundImage = My.Resources.Resources.Knob_Valid_Green
        Me.OK_Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.OK_Button.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.OK_Button.FlatAppearance.BorderSize = 0
        Me.OK_Button.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
        Me.OK_Button.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlDark
        Me.OK_Button.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlDark
        Me.OK_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OK_Button.Location = New System.Drawing.Point(5, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 34)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.BackgroundImage = My.Resources.Resources.Knob_Cancel
        Me.Cancel_Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Cancel_Button.FlatAppearance.BorderSize = 0
        Me.Cancel_Button.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
        Me.Cancel_Button.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlDark
        Me.Cancel_Button.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlDark
        Me.Cancel_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Cancel_Button.Location = New System.Drawing.Point(81, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(73, 34)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtFilterNames
        '
        Me.txtFilterNames.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFilterNames.Location = New System.Drawing.Point(2, 15)
        Me.txtFilterNames.Name = "txtFilterNames"
        Me.txtFilterNames.Size = New System.Drawing.Size(283, 22)
        Me.txtFilterNames.TabIndex = 5
        '
        'pbxSearch
        '
        Me.pbxSearch.BackgroundImage = My.Resources.Resources.search24
        Me.pbxSearch.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pbxSearch.Location = New System.Drawing.Point(291, 17)
        Me.pbxSearch.Name = "pbxSearch"
        Me.pbxSearch.Size = New System.Drawing.Size(24, 24)
        Me.pbxSearch.TabIndex = 9
        Me.pbxSearch.TabStop = False
        '
        'btnRemoveLink
        '
        Me.btnRemoveLink.ForeColor = System.Drawing.Color.White
        Me.btnRemoveLink.Location = New System.Drawing.Point(497, 423)
        Me.btnRemoveLink.Name = "btnRemoveLink"
        Me.btnRemoveLink.Size = New System.Drawing.Size(80, 23)
        Me.btnRemoveLink.TabIndex = 10
        Me.btnRemoveLink.Text = "Clear"
        Me.btnRemoveLink.UseVisualStyleBackColor = True
        Me.btnRemoveLink.Visible = False
        '
        'lblHeadShotTips
        '
        Me.lblHeadShotTips.ForeColor = System.Drawing.Color.White
        Me.lblHeadShotTips.Location = New System.Drawing.Point(4, 502)
        Me.lblHeadShotTips.Name = "lblHeadShotTips"
        Me.lblHeadShotTips.Size = New System.Drawing.Size(595, 78)
        Me.lblHeadShotTips.TabIndex = 11
        Me.lblHeadShotTips.Text = "Headshot Tips"
        '
        'diaHeadshotEditor
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(766, 583)
        Me.Controls.Add(Me.lblHeadShotTips)
        Me.Controls.Add(Me.btnRemoveLink)
        Me.Controls.Add(Me.pbxSearch)
        Me.Controls.Add(Me.txtFilterNames)
        Me.Controls.Add(Me.TableLayoutPanel2)
        Me.Controls.Add(Me.btnChangeHeadshotImage)
        Me.Controls.Add(Me.pbxHeadshotPreview)
        Me.Controls.Add(Me.lstRoster)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "diaHeadshotEditor"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "HeadshotEditor"
        CType(Me.pbxHeadshotPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel2.ResumeLayout(False)
        CType(Me.pbxSearch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstRoster As System.Windows.Forms.ListBox
    Friend WithEvents pbxHeadshotPreview As System.Windows.Forms.PictureBox
    Friend WithEvents btnChangeHeadshotImage As System.Windows.Forms.Button
    Friend WithEvents diaOpenFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents txtFilterNames As System.Windows.Forms.TextBox
    Friend WithEvents pbxSearch As System.Windows.Forms.PictureBox
    Friend WithEvents btnRemoveLink As System.Windows.Forms.Button
    Friend WithEvents lblHeadShotTips As System.Windows.Forms.Label
End Class
