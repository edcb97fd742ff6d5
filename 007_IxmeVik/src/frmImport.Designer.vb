<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImport))
        Me._OpenfileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.tabImportWizard = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.lblCopyStatus = New System.Windows.Forms.Label()
        Me.btn_Exit = New System.Windows.Forms.Button()
        Me.btnNxt_copy = New System.Windows.Forms.Button()
        Me.lstStatus = New System.Windows.Forms.ListBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.lblSel = New System.Windows.Forms.Label()
        Me.btnSelectDisplay = New System.Windows.Forms.Button()
        Me.lstbx_Displays = New System.Windows.Forms.ListBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.lblFramePercentage = New System.Windows.Forms.Label()
        Me.btnFrameForward = New System.Windows.Forms.Button()
        Me.btnFrameBack = New System.Windows.Forms.Button()
        Me.btnZ1 = New System.Windows.Forms.Button()
        Me.btnZ2 = New System.Windows.Forms.Button()
        Me.lblRight = New System.Windows.Forms.Label()
        Me.btnSaveThumb = New System.Windows.Forms.Button()
        Me.lblLeft = New System.Windows.Forms.Label()
        Me.lblBottom = New System.Windows.Forms.Label()
        Me.lbltop = New System.Windows.Forms.Label()
        Me.lblFileName = New System.Windows.Forms.Label()
        Me.picDST = New System.Windows.Forms.PictureBox()
        Me.picBoxWide = New System.Windows.Forms.PictureBox()
        Me.picCap = New System.Windows.Forms.PictureBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.cbox_ShowBug = New System.Windows.Forms.CheckBox()
        Me.cbox_Loop = New System.Windows.Forms.CheckBox()
        Me.btnSetButtonFace = New System.Windows.Forms.Button()
        Me.tabImportWizard.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.picDST, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBoxWide, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picCap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        '_OpenfileDialog
        '
        Me._OpenfileDialog.AutoUpgradeEnabled = False
        Me._OpenfileDialog.Filter = "Video Files|*.avi; *.wmv; *.mpg; *.mpeg; *.mp4;*.mkv"
        Me._OpenfileDialog.InitialDirectory = """C:\"""
        Me._OpenfileDialog.Multiselect = True
        Me._OpenfileDialog.RestoreDirectory = True
        Me._OpenfileDialog.ShowHelp = True
        '
        'tabImportWizard
        '
        Me.tabImportWizard.Controls.Add(Me.TabPage1)
        Me.tabImportWizard.Controls.Add(Me.TabPage4)
        Me.tabImportWizard.Controls.Add(Me.TabPage2)
        Me.tabImportWizard.Controls.Add(Me.TabPage3)
        Me.tabImportWizard.Location = New System.Drawing.Point(0, -22)
        Me.tabImportWizard.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.tabImportWizard.Name = "tabImportWizard"
        Me.tabImportWizard.SelectedIndex = 0
        Me.tabImportWizard.Size = New System.Drawing.Size(650, 345)
        Me.tabImportWizard.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.TabPage1.Controls.Add(Me.lblCopyStatus)
        Me.TabPage1.Controls.Add(Me.btn_Exit)
        Me.TabPage1.Controls.Add(Me.btnNxt_copy)
        Me.TabPage1.Controls.Add(Me.lstStatus)
        Me.TabPage1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.TabPage1.Location = New System.Drawing.Point(4, 23)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TabPage1.Size = New System.Drawing.Size(642, 318)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Copy..."
        '
        'lblCopyStatus
        '
        Me.lblCopyStatus.AutoSize = True
        Me.lblCopyStatus.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCopyStatus.ForeColor = System.Drawing.Color.White
        Me.lblCopyStatus.Location = New System.Drawing.Point(252, 4)
        Me.lblCopyStatus.Name = "lblCopyStatus"
        Me.lblCopyStatus.Size = New System.Drawing.Size(139, 19)
        Me.lblCopyStatus.TabIndex = 22
        Me.lblCopyStatus.Text = "Status Messages"
        '
        'btn_Exit
        '
        Me.btn_Exit.BackgroundImage = My.Resources.Resources.Knob_Cancel
        Me.btn_Exit.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btn_Exit.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.btn_Exit.FlatAppearance.BorderSize = 0
        Me.btn_Exit.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
        Me.btn_Exit.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlDark
        Me.btn_Exit.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlDark
        Me.btn_Exit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_Exit.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Exit.ForeColor = System.Drawing.Color.White
        Me.btn_Exit.Location = New System.Drawing.Point(264, 267)
        Me.btn_Exit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btn_Exit.Name = "btn_Exit"
        Me.btn_Exit.Size = New System.Drawing.Size(115, 35)
        Me.btn_Exit.TabIndex = 21
        Me.btn_Exit.UseVisualStyleBackColor = True
        Me.btn_Exit.Visible = False
        '
        'btnNxt_copy
        '
        Me.btnNxt_copy.BackgroundImage = CType(resources.GetObject("btnNxt_copy.BackgroundImage"), System.Drawing.Image)
        Me.btnNxt_copy.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnNxt_copy.Enabled = False
        Me.btnNxt_copy.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.btnNxt_copy.FlatAppearance.BorderSize = 0
        Me.btnNxt_copy.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnNxt_copy.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnNxt_copy.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlDark
        Me.btnNxt_copy.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNxt_copy.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNxt_copy.ForeColor = System.Drawing.Color.White
        Me.btnNxt_copy.Location = New System.Drawing.Point(264, 267)
        Me.btnNxt_copy.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnNxt_copy.Name = "btnNxt_copy"
        Me.btnNxt_copy.Size = New System.Drawing.Size(115, 35)
        Me.btnNxt_copy.TabIndex = 20
        Me.btnNxt_copy.Text = "Next"
        Me.btnNxt_copy.UseVisualStyleBackColor = True
        '
        'lstStatus
        '
        Me.lstStatus.BackColor = System.Drawing.Color.Black
        Me.lstStatus.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstStatus.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lstStatus.FormattingEnabled = True
        Me.lstStatus.HorizontalScrollbar = True
        Me.lstStatus.ItemHeight = 16
        Me.lstStatus.Location = New System.Drawing.Point(0, 27)
        Me.lstStatus.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstStatus.Name = "lstStatus"
        Me.lstStatus.Size = New System.Drawing.Size(640, 228)
        Me.lstStatus.TabIndex = 0
        '
        'TabPage4
        '
        Me.TabPage4.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.TabPage4.Controls.Add(Me.lblSel)
        Me.TabPage4.Controls.Add(Me.btnSelectDisplay)
        Me.TabPage4.Controls.Add(Me.lstbx_Displays)
        Me.TabPage4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabPage4.Location = New System.Drawing.Point(4, 23)
        Me.TabPage4.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TabPage4.Size = New System.Drawing.Size(642, 318)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "selectDisp"
        '
        'lblSel
        '
        Me.lblSel.AutoSize = True
        Me.lblSel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSel.ForeColor = System.Drawing.Color.White
        Me.lblSel.Location = New System.Drawing.Point(213, 4)
        Me.lblSel.Name = "lblSel"
        Me.lblSel.Size = New System.Drawing.Size(217, 19)
        Me.lblSel.TabIndex = 20
        Me.lblSel.Text = "Select a target display area."
        '
        'btnSelectDisplay
        '
        Me.btnSelectDisplay.BackgroundImage = CType(resources.GetObject("btnSelectDisplay.BackgroundImage"), System.Drawing.Image)
        Me.btnSelectDisplay.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnSelectDisplay.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.btnSelectDisplay.FlatAppearance.BorderSize = 0
        Me.btnSelectDisplay.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSelectDisplay.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSelectDisplay.ForeColor = System.Drawing.Color.White
        Me.btnSelectDisplay.Location = New System.Drawing.Point(276, 264)
        Me.btnSelectDisplay.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnSelectDisplay.Name = "btnSelectDisplay"
        Me.btnSelectDisplay.Size = New System.Drawing.Size(75, 38)
        Me.btnSelectDisplay.TabIndex = 19
        Me.btnSelectDisplay.Text = "Next"
        Me.btnSelectDisplay.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSelectDisplay.UseVisualStyleBackColor = True
        '
        'lstbx_Displays
        '
        Me.lstbx_Displays.BackColor = System.Drawing.Color.Black
        Me.lstbx_Displays.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstbx_Displays.ForeColor = System.Drawing.Color.White
        Me.lstbx_Displays.FormattingEnabled = True
        Me.lstbx_Displays.ItemHeight = 27
        Me.lstbx_Displays.Location = New System.Drawing.Point(0, 25)
        Me.lstbx_Displays.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstbx_Displays.Name = "lstbx_Displays"
        Me.lstbx_Displays.Size = New System.Drawing.Size(640, 220)
        Me.lstbx_Displays.TabIndex = 18
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.TabPage2.Controls.Add(Me.lblFramePercentage)
        Me.TabPage2.Controls.Add(Me.btnFrameForward)
        Me.TabPage2.Controls.Add(Me.btnFrameBack)
        Me.TabPage2.Controls.Add(Me.btnZ1)
        Me.TabPage2.Controls.Add(Me.btnZ2)
        Me.TabPage2.Controls.Add(Me.lblRight)
        Me.TabPage2.Controls.Add(Me.btnSaveThumb)
        Me.TabPage2.Controls.Add(Me.lblLeft)
        Me.TabPage2.Controls.Add(Me.lblBottom)
        Me.TabPage2.Controls.Add(Me.lbltop)
        Me.TabPage2.Controls.Add(Me.lblFileName)
        Me.TabPage2.Controls.Add(Me.picDST)
        Me.TabPage2.Controls.Add(Me.picBoxWide)
        Me.TabPage2.Controls.Add(Me.picCap)
        Me.TabPage2.ForeColor = System.Drawing.SystemColors.ButtonFace
        Me.TabPage2.Location = New System.Drawing.Point(4, 23)
        Me.TabPage2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TabPage2.Size = New System.Drawing.Size(642, 318)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Capture Thumbnail"
        '
        'lblFramePercentage
        '
        Me.lblFramePercentage.AutoSize = True
        Me.lblFramePercentage.Location = New System.Drawing.Point(155, 284)
        Me.lblFramePercentage.Name = "lblFramePercentage"
        Me.lblFramePercentage.Size = New System.Drawing.Size(35, 14)
        Me.lblFramePercentage.TabIndex = 17
        Me.lblFramePercentage.Text = "100%"
        Me.lblFramePercentage.Visible = False
        '
        'btnFrameForward
        '
        Me.btnFrameForward.ForeColor = System.Drawing.Color.Black
        Me.btnFrameForward.Location = New System.Drawing.Point(148, 274)
        Me.btnFrameForward.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnFrameForward.Name = "btnFrameForward"
        Me.btnFrameForward.Size = New System.Drawing.Size(32, 32)
        Me.btnFrameForward.TabIndex = 16
        Me.btnFrameForward.Text = "-->"
        Me.btnFrameForward.UseVisualStyleBackColor = True
        Me.btnFrameForward.Visible = False
        '
        'btnFrameBack
        '
        Me.btnFrameBack.ForeColor = System.Drawing.Color.Black
        Me.btnFrameBack.Location = New System.Drawing.Point(148, 274)
        Me.btnFrameBack.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnFrameBack.Name = "btnFrameBack"
        Me.btnFrameBack.Size = New System.Drawing.Size(32, 32)
        Me.btnFrameBack.TabIndex = 15
        Me.btnFrameBack.Text = "<--"
        Me.btnFrameBack.UseVisualStyleBackColor = True
        Me.btnFrameBack.Visible = False
        '
        'btnZ1
        '
        Me.btnZ1.BackgroundImage = CType(resources.GetObject("btnZ1.BackgroundImage"), System.Drawing.Image)
        Me.btnZ1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnZ1.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.btnZ1.FlatAppearance.BorderSize = 0
        Me.btnZ1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnZ1.ForeColor = System.Drawing.Color.Black
        Me.btnZ1.Location = New System.Drawing.Point(436, 269)
        Me.btnZ1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnZ1.Name = "btnZ1"
        Me.btnZ1.Size = New System.Drawing.Size(35, 38)
        Me.btnZ1.TabIndex = 14
        Me.btnZ1.UseVisualStyleBackColor = True
        '
        'btnZ2
        '
        Me.btnZ2.BackgroundImage = CType(resources.GetObject("btnZ2.BackgroundImage"), System.Drawing.Image)
        Me.btnZ2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnZ2.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark
        Me.btnZ2.FlatAppearance.BorderSize = 0
        Me.btnZ2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnZ2.ForeColor = System.Drawing.Color.Black
        Me.btnZ2.Location = New System.Drawing.Point(471, 269)
        Me.btnZ2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnZ2.Name = "btnZ2"
        Me.btnZ2.Size = New System.Drawing.Size(35, 38)
        Me.btnZ2.TabIndex = 13
        Me.btnZ2.UseVisualStyleBackColor = True
        '
        'lblRight
        '
        Me.lblRight.BackColor = System.Drawing.Color.Red
        Me.lblRight.Location = New System.Drawing.Point(155, 230)
        Me.lblRight.Name = "lblRight"
        Me.lblRight.Size = New System.Drawing.Size(100, 24)
        Me.lblRight.TabIndex = 12
        '
        'btnSaveThumb
        '
        Me.btnSaveThumb.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btnSaveThumb.BackgroundImage = CType(resources.GetObject("btnSaveThumb.BackgroundImage"), System.Drawing.Image)
        Me.btnSaveThumb.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnSaveThumb.FlatAppearance.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.btnSaveThumb.FlatAppearance.BorderSize = 0
        Me.btnSaveThumb.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSaveThumb.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSaveThumb.ForeColor = System.Drawing.Color.White
        Me.btnSaveThumb.Location = New System.Drawing.Point(244, 268)
        Me.btnSaveThumb.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnSaveThumb.Name = "btnSaveThumb"
        Me.btnSaveThumb.Size = New System.Drawing.Size(180, 41)
        Me.btnSaveThumb.TabIndex = 6
        Me.btnSaveThumb.Text = "Capture Thumbnail"
        Me.btnSaveThumb.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSaveThumb.UseVisualStyleBackColor = False
        '
        'lblLeft
        '
        Me.lblLeft.BackColor = System.Drawing.Color.Red
        Me.lblLeft.Location = New System.Drawing.Point(155, 190)
        Me.lblLeft.Name = "lblLeft"
        Me.lblLeft.Size = New System.Drawing.Size(100, 24)
        Me.lblLeft.TabIndex = 11
        '
        'lblBottom
        '
        Me.lblBottom.BackColor = System.Drawing.Color.Red
        Me.lblBottom.Location = New System.Drawing.Point(155, 146)
        Me.lblBottom.Name = "lblBottom"
        Me.lblBottom.Size = New System.Drawing.Size(100, 24)
        Me.lblBottom.TabIndex = 10
        '
        'lbltop
        '
        Me.lbltop.BackColor = System.Drawing.Color.Red
        Me.lbltop.Location = New System.Drawing.Point(155, 101)
        Me.lbltop.Name = "lbltop"
        Me.lbltop.Size = New System.Drawing.Size(100, 24)
        Me.lbltop.TabIndex = 9
        '
        'lblFileName
        '
        Me.lblFileName.AutoSize = True
        Me.lblFileName.Location = New System.Drawing.Point(279, 76)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.Size = New System.Drawing.Size(16, 14)
        Me.lblFileName.TabIndex = 7
        Me.lblFileName.Text = "..."
        Me.lblFileName.Visible = False
        '
        'picDST
        '
        Me.picDST.BackColor = System.Drawing.Color.Transparent
        Me.picDST.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picDST.Location = New System.Drawing.Point(530, 101)
        Me.picDST.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.picDST.Name = "picDST"
        Me.picDST.Size = New System.Drawing.Size(90, 81)
        Me.picDST.TabIndex = 5
        Me.picDST.TabStop = False
        Me.picDST.Visible = False
        '
        'picBoxWide
        '
        Me.picBoxWide.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.picBoxWide.BackgroundImage = My.Resources.Resources.TransparentBG
        Me.picBoxWide.InitialImage = Nothing
        Me.picBoxWide.Location = New System.Drawing.Point(148, 8)
        Me.picBoxWide.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.picBoxWide.Name = "picBoxWide"
        Me.picBoxWide.Size = New System.Drawing.Size(359, 258)
        Me.picBoxWide.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picBoxWide.TabIndex = 3
        Me.picBoxWide.TabStop = False
        '
        'picCap
        '
        Me.picCap.BackColor = System.Drawing.Color.Transparent
        Me.picCap.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.picCap.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picCap.Location = New System.Drawing.Point(280, 99)
        Me.picCap.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.picCap.Name = "picCap"
        Me.picCap.Size = New System.Drawing.Size(90, 81)
        Me.picCap.TabIndex = 2
        Me.picCap.TabStop = False
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.TabPage3.Controls.Add(Me.cbox_ShowBug)
        Me.TabPage3.Controls.Add(Me.cbox_Loop)
        Me.TabPage3.Controls.Add(Me.btnSetButtonFace)
        Me.TabPage3.Location = New System.Drawing.Point(4, 23)
        Me.TabPage3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TabPage3.Size = New System.Drawing.Size(642, 318)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Assign2Button"
        '
        'cbox_ShowBug
        '
        Me.cbox_ShowBug.AutoSize = True
        Me.cbox_ShowBug.Checked = True
        Me.cbox_ShowBug.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbox_ShowBug.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbox_ShowBug.Location = New System.Drawing.Point(198, 205)
        Me.cbox_ShowBug.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbox_ShowBug.Name = "cbox_ShowBug"
        Me.cbox_ShowBug.Size = New System.Drawing.Size(236, 28)
        Me.cbox_ShowBug.TabIndex = 2
        Me.cbox_ShowBug.Text = "Preserve Bug Overlay"
        Me.cbox_ShowBug.UseVisualStyleBackColor = True
        Me.cbox_ShowBug.Visible = False
        '
        'cbox_Loop
        '
        Me.cbox_Loop.AutoSize = True
        Me.cbox_Loop.Checked = True
        Me.cbox_Loop.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbox_Loop.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbox_Loop.Location = New System.Drawing.Point(234, 168)
        Me.cbox_Loop.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbox_Loop.Name = "cbox_Loop"
        Me.cbox_Loop.Size = New System.Drawing.Size(139, 28)
        Me.cbox_Loop.TabIndex = 1
        Me.cbox_Loop.Text = "Loop Media"
        Me.cbox_Loop.UseVisualStyleBackColor = True
        Me.cbox_Loop.Visible = False
        '
        'btnSetButtonFace
        '
        Me.btnSetButtonFace.BackgroundImage = CType(resources.GetObject("btnSetButtonFace.BackgroundImage"), System.Drawing.Image)
        Me.btnSetButtonFace.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnSetButtonFace.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.btnSetButtonFace.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSetButtonFace.Font = New System.Drawing.Font("Arial", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSetButtonFace.ForeColor = System.Drawing.Color.White
        Me.btnSetButtonFace.Location = New System.Drawing.Point(224, 78)
        Me.btnSetButtonFace.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnSetButtonFace.Name = "btnSetButtonFace"
        Me.btnSetButtonFace.Size = New System.Drawing.Size(163, 51)
        Me.btnSetButtonFace.TabIndex = 0
        Me.btnSetButtonFace.Text = "Finish"
        Me.btnSetButtonFace.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSetButtonFace.UseVisualStyleBackColor = True
        '
        'frmImport
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.ClientSize = New System.Drawing.Size(649, 325)
        Me.Controls.Add(Me.tabImportWizard)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmImport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "File Import"
        Me.tabImportWizard.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.picDST, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBoxWide, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picCap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _OpenfileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents tabImportWizard As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents picDST As System.Windows.Forms.PictureBox
    Friend WithEvents picBoxWide As System.Windows.Forms.PictureBox
    Friend WithEvents picCap As System.Windows.Forms.PictureBox
    Friend WithEvents lstStatus As System.Windows.Forms.ListBox
    Friend WithEvents btnSaveThumb As System.Windows.Forms.Button
    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents btnSetButtonFace As System.Windows.Forms.Button
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents lstbx_Displays As System.Windows.Forms.ListBox
    Friend WithEvents btnSelectDisplay As System.Windows.Forms.Button
    Friend WithEvents lblSel As System.Windows.Forms.Label
    Friend WithEvents btnNxt_copy As System.Windows.Forms.Button
    Friend WithEvents lblRight As System.Windows.Forms.Label
    Friend WithEvents lblLeft As System.Windows.Forms.Label
    Friend WithEvents lblBottom As System.Windows.Forms.Label
    Friend WithEvents lbltop As System.Windows.Forms.Label
    Friend WithEvents btnZ2 As System.Windows.Forms.Button
    Friend WithEvents btnZ1 As System.Windows.Forms.Button
    Friend WithEvents cbox_Loop As System.Windows.Forms.CheckBox
    Friend WithEvents btnFrameForward As System.Windows.Forms.Button
    Friend WithEvents btnFrameBack As System.Windows.Forms.Button
    Friend WithEvents cbox_ShowBug As System.Windows.Forms.CheckBox
    Friend WithEvents btn_Exit As System.Windows.Forms.Button
    Friend WithEvents lblFramePercentage As System.Windows.Forms.Label
    Friend WithEvents lblCopyStatus As System.Windows.Forms.Label

End Class
