<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSysSettings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSysSettings))
        Me.txtClipDir = New System.Windows.Forms.TextBox()
        Me.lblClipDir = New System.Windows.Forms.Label()
        Me.chk_LoadLastBtnPge = New System.Windows.Forms.CheckBox()
        Me.txtRemotePort = New System.Windows.Forms.TextBox()
        Me.lblRemotePortDesc2 = New System.Windows.Forms.Label()
        Me.gbox_ExtCntrl = New System.Windows.Forms.GroupBox()
        Me.btnClrCOM = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.gbxUISize = New System.Windows.Forms.GroupBox()
        Me.lblUISizeDesc = New System.Windows.Forms.Label()
        Me.cboxUISizes = New System.Windows.Forms.ComboBox()
        Me.gbxClipOptions = New System.Windows.Forms.GroupBox()
        Me.chk_BGBugResize = New System.Windows.Forms.CheckBox()
        Me.btnSetDefaultMediaProps = New System.Windows.Forms.Button()
        Me.btnOpenPrevious = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.gbox_RemoteServers = New System.Windows.Forms.GroupBox()
        Me.btnAddNewSvr = New System.Windows.Forms.Button()
        Me.lblSvrDesc = New System.Windows.Forms.Label()
        Me.lblNewSvrIP = New System.Windows.Forms.Label()
        Me.txtNewSvrDesc = New System.Windows.Forms.TextBox()
        Me.txtNewSvrIP = New System.Windows.Forms.TextBox()
        Me.btnRemoveServer = New System.Windows.Forms.Button()
        Me.lstRemoteServers = New System.Windows.Forms.ListBox()
        Me.gbx_HotKeys = New System.Windows.Forms.GroupBox()
        Me.chk_ReqCNTRL4HKeys = New System.Windows.Forms.CheckBox()
        Me.lblDefHKeys = New System.Windows.Forms.Label()
        Me.gbox_AdminPassword = New System.Windows.Forms.GroupBox()
        Me.lblAdminFeatures = New System.Windows.Forms.Label()
        Me.txtAdminPassword = New System.Windows.Forms.TextBox()
        Me.gboxDirectory = New System.Windows.Forms.GroupBox()
        Me.chk_BackupServerExists = New System.Windows.Forms.CheckBox()
        Me.gbox_ButtonStyle = New System.Windows.Forms.GroupBox()
        Me.rbtn_Style_Alt = New System.Windows.Forms.RadioButton()
        Me.rbtn_Style_Default = New System.Windows.Forms.RadioButton()
        Me.gbox_ExtCntrl.SuspendLayout()
        Me.gbxUISize.SuspendLayout()
        Me.gbxClipOptions.SuspendLayout()
        Me.gbox_RemoteServers.SuspendLayout()
        Me.gbx_HotKeys.SuspendLayout()
        Me.gbox_AdminPassword.SuspendLayout()
        Me.gboxDirectory.SuspendLayout()
        Me.gbox_ButtonStyle.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtClipDir
        '
        Me.txtClipDir.Location = New System.Drawing.Point(11, 34)
        Me.txtClipDir.Name = "txtClipDir"
        Me.txtClipDir.Size = New System.Drawing.Size(272, 20)
        Me.txtClipDir.TabIndex = 0
        '
        'lblClipDir
        '
        Me.lblClipDir.AutoSize = True
        Me.lblClipDir.ForeColor = System.Drawing.Color.White
        Me.lblClipDir.Location = New System.Drawing.Point(9, 17)
        Me.lblClipDir.Name = "lblClipDir"
        Me.lblClipDir.Size = New System.Drawing.Size(171, 14)
        Me.lblClipDir.TabIndex = 1
        Me.lblClipDir.Text = "Directory Path (example: C:\Clips\)"
        '
        'chk_LoadLastBtnPge
        '
        Me.chk_LoadLastBtnPge.AutoSize = True
        Me.chk_LoadLastBtnPge.ForeColor = System.Drawing.Color.White
        Me.chk_LoadLastBtnPge.Location = New System.Drawing.Point(11, 57)
        Me.chk_LoadLastBtnPge.Name = "chk_LoadLastBtnPge"
        Me.chk_LoadLastBtnPge.Size = New System.Drawing.Size(281, 18)
        Me.chk_LoadLastBtnPge.TabIndex = 5
        Me.chk_LoadLastBtnPge.Text = "Automatically load last used Button Page on StartUp?"
        Me.chk_LoadLastBtnPge.UseVisualStyleBackColor = True
        '
        'txtRemotePort
        '
        Me.txtRemotePort.Location = New System.Drawing.Point(219, 19)
        Me.txtRemotePort.Name = "txtRemotePort"
        Me.txtRemotePort.Size = New System.Drawing.Size(103, 20)
        Me.txtRemotePort.TabIndex = 6
        Me.txtRemotePort.Text = "8888"
        '
        'lblRemotePortDesc2
        '
        Me.lblRemotePortDesc2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRemotePortDesc2.ForeColor = System.Drawing.Color.White
        Me.lblRemotePortDesc2.Location = New System.Drawing.Point(7, 19)
        Me.lblRemotePortDesc2.Name = "lblRemotePortDesc2"
        Me.lblRemotePortDesc2.Size = New System.Drawing.Size(174, 50)
        Me.lblRemotePortDesc2.TabIndex = 14
        Me.lblRemotePortDesc2.Text = "Remote Interface Port (""COM:#"" Format [@19200 Baud] or TCP:####)"
        '
        'gbox_ExtCntrl
        '
        Me.gbox_ExtCntrl.Controls.Add(Me.btnClrCOM)
        Me.gbox_ExtCntrl.Controls.Add(Me.lblRemotePortDesc2)
        Me.gbox_ExtCntrl.Controls.Add(Me.txtRemotePort)
        Me.gbox_ExtCntrl.ForeColor = System.Drawing.Color.White
        Me.gbox_ExtCntrl.Location = New System.Drawing.Point(11, 117)
        Me.gbox_ExtCntrl.Name = "gbox_ExtCntrl"
        Me.gbox_ExtCntrl.Size = New System.Drawing.Size(384, 90)
        Me.gbox_ExtCntrl.TabIndex = 16
        Me.gbox_ExtCntrl.TabStop = False
        Me.gbox_ExtCntrl.Text = "External Control Options"
        '
        'btnClrCOM
        '
        Me.btnClrCOM.FlatAppearance.BorderSize = 0
        Me.btnClrCOM.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClrCOM.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClrCOM.Location = New System.Drawing.Point(328, 19)
        Me.btnClrCOM.Name = "btnClrCOM"
        Me.btnClrCOM.Size = New System.Drawing.Size(46, 23)
        Me.btnClrCOM.TabIndex = 16
        Me.btnClrCOM.Text = "Clear"
        Me.btnClrCOM.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.BackgroundImage = My.Resources.Knob_Cancel
        Me.Button1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Button1.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.Button1.FlatAppearance.BorderSize = 0
        Me.Button1.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(110, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.Button1.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.ForeColor = System.Drawing.Color.White
        Me.Button1.Location = New System.Drawing.Point(706, 485)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(79, 35)
        Me.Button1.TabIndex = 13
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button1.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.BackgroundImage = My.Resources.Knob_Valid_Green
        Me.btnSave.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnSave.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.btnSave.FlatAppearance.BorderSize = 0
        Me.btnSave.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(110, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.btnSave.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.ForeColor = System.Drawing.Color.White
        Me.btnSave.Location = New System.Drawing.Point(620, 485)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(80, 35)
        Me.btnSave.TabIndex = 2
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'gbxUISize
        '
        Me.gbxUISize.Controls.Add(Me.lblUISizeDesc)
        Me.gbxUISize.Controls.Add(Me.cboxUISizes)
        Me.gbxUISize.ForeColor = System.Drawing.Color.White
        Me.gbxUISize.Location = New System.Drawing.Point(11, 389)
        Me.gbxUISize.Name = "gbxUISize"
        Me.gbxUISize.Size = New System.Drawing.Size(384, 90)
        Me.gbxUISize.TabIndex = 17
        Me.gbxUISize.TabStop = False
        Me.gbxUISize.Text = "UI Size"
        '
        'lblUISizeDesc
        '
        Me.lblUISizeDesc.AutoSize = True
        Me.lblUISizeDesc.ForeColor = System.Drawing.Color.White
        Me.lblUISizeDesc.Location = New System.Drawing.Point(190, 25)
        Me.lblUISizeDesc.Name = "lblUISizeDesc"
        Me.lblUISizeDesc.Size = New System.Drawing.Size(165, 14)
        Me.lblUISizeDesc.TabIndex = 21
        Me.lblUISizeDesc.Text = "Set to primary desktop resolution"
        '
        'cboxUISizes
        '
        Me.cboxUISizes.FormattingEnabled = True
        Me.cboxUISizes.Items.AddRange(New Object() {"1280x1024", "1440x900", "1600x900", "1920x1080"})
        Me.cboxUISizes.Location = New System.Drawing.Point(10, 17)
        Me.cboxUISizes.Name = "cboxUISizes"
        Me.cboxUISizes.Size = New System.Drawing.Size(174, 22)
        Me.cboxUISizes.TabIndex = 21
        '
        'gbxClipOptions
        '
        Me.gbxClipOptions.Controls.Add(Me.chk_BGBugResize)
        Me.gbxClipOptions.Controls.Add(Me.btnSetDefaultMediaProps)
        Me.gbxClipOptions.ForeColor = System.Drawing.Color.White
        Me.gbxClipOptions.Location = New System.Drawing.Point(402, 6)
        Me.gbxClipOptions.Name = "gbxClipOptions"
        Me.gbxClipOptions.Size = New System.Drawing.Size(384, 105)
        Me.gbxClipOptions.TabIndex = 18
        Me.gbxClipOptions.TabStop = False
        Me.gbxClipOptions.Text = "Playback Behavior"
        '
        'chk_BGBugResize
        '
        Me.chk_BGBugResize.AutoSize = True
        Me.chk_BGBugResize.Checked = True
        Me.chk_BGBugResize.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chk_BGBugResize.Location = New System.Drawing.Point(14, 66)
        Me.chk_BGBugResize.Name = "chk_BGBugResize"
        Me.chk_BGBugResize.Size = New System.Drawing.Size(364, 18)
        Me.chk_BGBugResize.TabIndex = 16
        Me.chk_BGBugResize.Text = "Resize Background Bug Templates to Background Video Size & Position"
        Me.chk_BGBugResize.UseVisualStyleBackColor = True
        '
        'btnSetDefaultMediaProps
        '
        Me.btnSetDefaultMediaProps.ForeColor = System.Drawing.Color.White
        Me.btnSetDefaultMediaProps.Location = New System.Drawing.Point(112, 14)
        Me.btnSetDefaultMediaProps.Name = "btnSetDefaultMediaProps"
        Me.btnSetDefaultMediaProps.Size = New System.Drawing.Size(140, 48)
        Me.btnSetDefaultMediaProps.TabIndex = 15
        Me.btnSetDefaultMediaProps.Text = "Set Default Media Properties"
        Me.btnSetDefaultMediaProps.UseVisualStyleBackColor = True
        '
        'btnOpenPrevious
        '
        Me.btnOpenPrevious.ForeColor = System.Drawing.Color.White
        Me.btnOpenPrevious.Location = New System.Drawing.Point(287, 33)
        Me.btnOpenPrevious.Name = "btnOpenPrevious"
        Me.btnOpenPrevious.Size = New System.Drawing.Size(86, 23)
        Me.btnOpenPrevious.TabIndex = 19
        Me.btnOpenPrevious.Text = "..."
        Me.btnOpenPrevious.UseVisualStyleBackColor = True
        '
        'gbox_RemoteServers
        '
        Me.gbox_RemoteServers.Controls.Add(Me.btnAddNewSvr)
        Me.gbox_RemoteServers.Controls.Add(Me.lblSvrDesc)
        Me.gbox_RemoteServers.Controls.Add(Me.lblNewSvrIP)
        Me.gbox_RemoteServers.Controls.Add(Me.txtNewSvrDesc)
        Me.gbox_RemoteServers.Controls.Add(Me.txtNewSvrIP)
        Me.gbox_RemoteServers.Controls.Add(Me.btnRemoveServer)
        Me.gbox_RemoteServers.Controls.Add(Me.lstRemoteServers)
        Me.gbox_RemoteServers.ForeColor = System.Drawing.Color.White
        Me.gbox_RemoteServers.Location = New System.Drawing.Point(11, 210)
        Me.gbox_RemoteServers.Name = "gbox_RemoteServers"
        Me.gbox_RemoteServers.Size = New System.Drawing.Size(384, 175)
        Me.gbox_RemoteServers.TabIndex = 20
        Me.gbox_RemoteServers.TabStop = False
        Me.gbox_RemoteServers.Text = "Remote Servers"
        '
        'btnAddNewSvr
        '
        Me.btnAddNewSvr.Location = New System.Drawing.Point(299, 129)
        Me.btnAddNewSvr.Name = "btnAddNewSvr"
        Me.btnAddNewSvr.Size = New System.Drawing.Size(75, 23)
        Me.btnAddNewSvr.TabIndex = 6
        Me.btnAddNewSvr.Text = "Add"
        Me.btnAddNewSvr.UseVisualStyleBackColor = True
        '
        'lblSvrDesc
        '
        Me.lblSvrDesc.AutoSize = True
        Me.lblSvrDesc.Location = New System.Drawing.Point(157, 153)
        Me.lblSvrDesc.Name = "lblSvrDesc"
        Me.lblSvrDesc.Size = New System.Drawing.Size(61, 14)
        Me.lblSvrDesc.TabIndex = 5
        Me.lblSvrDesc.Text = "Description"
        '
        'lblNewSvrIP
        '
        Me.lblNewSvrIP.AutoSize = True
        Me.lblNewSvrIP.Location = New System.Drawing.Point(7, 153)
        Me.lblNewSvrIP.Name = "lblNewSvrIP"
        Me.lblNewSvrIP.Size = New System.Drawing.Size(59, 14)
        Me.lblNewSvrIP.TabIndex = 4
        Me.lblNewSvrIP.Text = "IP Address"
        '
        'txtNewSvrDesc
        '
        Me.txtNewSvrDesc.Location = New System.Drawing.Point(157, 130)
        Me.txtNewSvrDesc.Name = "txtNewSvrDesc"
        Me.txtNewSvrDesc.Size = New System.Drawing.Size(127, 20)
        Me.txtNewSvrDesc.TabIndex = 3
        '
        'txtNewSvrIP
        '
        Me.txtNewSvrIP.Location = New System.Drawing.Point(10, 130)
        Me.txtNewSvrIP.Name = "txtNewSvrIP"
        Me.txtNewSvrIP.Size = New System.Drawing.Size(141, 20)
        Me.txtNewSvrIP.TabIndex = 2
        '
        'btnRemoveServer
        '
        Me.btnRemoveServer.Location = New System.Drawing.Point(299, 38)
        Me.btnRemoveServer.Name = "btnRemoveServer"
        Me.btnRemoveServer.Size = New System.Drawing.Size(75, 57)
        Me.btnRemoveServer.TabIndex = 1
        Me.btnRemoveServer.Text = "Remove Selected"
        Me.btnRemoveServer.UseVisualStyleBackColor = True
        '
        'lstRemoteServers
        '
        Me.lstRemoteServers.FormattingEnabled = True
        Me.lstRemoteServers.ItemHeight = 14
        Me.lstRemoteServers.Location = New System.Drawing.Point(10, 20)
        Me.lstRemoteServers.Name = "lstRemoteServers"
        Me.lstRemoteServers.Size = New System.Drawing.Size(274, 88)
        Me.lstRemoteServers.TabIndex = 0
        '
        'gbx_HotKeys
        '
        Me.gbx_HotKeys.Controls.Add(Me.chk_ReqCNTRL4HKeys)
        Me.gbx_HotKeys.Controls.Add(Me.lblDefHKeys)
        Me.gbx_HotKeys.ForeColor = System.Drawing.Color.White
        Me.gbx_HotKeys.Location = New System.Drawing.Point(401, 210)
        Me.gbx_HotKeys.Name = "gbx_HotKeys"
        Me.gbx_HotKeys.Size = New System.Drawing.Size(384, 175)
        Me.gbx_HotKeys.TabIndex = 19
        Me.gbx_HotKeys.TabStop = False
        Me.gbx_HotKeys.Text = "Hotkeys"
        '
        'chk_ReqCNTRL4HKeys
        '
        Me.chk_ReqCNTRL4HKeys.AutoSize = True
        Me.chk_ReqCNTRL4HKeys.Location = New System.Drawing.Point(13, 13)
        Me.chk_ReqCNTRL4HKeys.Name = "chk_ReqCNTRL4HKeys"
        Me.chk_ReqCNTRL4HKeys.Size = New System.Drawing.Size(171, 18)
        Me.chk_ReqCNTRL4HKeys.TabIndex = 1
        Me.chk_ReqCNTRL4HKeys.Text = "Require CNTRL Key to be held"
        Me.chk_ReqCNTRL4HKeys.UseVisualStyleBackColor = True
        '
        'lblDefHKeys
        '
        Me.lblDefHKeys.AutoSize = True
        Me.lblDefHKeys.Location = New System.Drawing.Point(14, 30)
        Me.lblDefHKeys.Name = "lblDefHKeys"
        Me.lblDefHKeys.Size = New System.Drawing.Size(16, 14)
        Me.lblDefHKeys.TabIndex = 0
        Me.lblDefHKeys.Text = "..."
        '
        'gbox_AdminPassword
        '
        Me.gbox_AdminPassword.Controls.Add(Me.lblAdminFeatures)
        Me.gbox_AdminPassword.Controls.Add(Me.txtAdminPassword)
        Me.gbox_AdminPassword.ForeColor = System.Drawing.Color.White
        Me.gbox_AdminPassword.Location = New System.Drawing.Point(401, 389)
        Me.gbox_AdminPassword.Name = "gbox_AdminPassword"
        Me.gbox_AdminPassword.Size = New System.Drawing.Size(384, 90)
        Me.gbox_AdminPassword.TabIndex = 21
        Me.gbox_AdminPassword.TabStop = False
        Me.gbox_AdminPassword.Text = "AdminPassword"
        '
        'lblAdminFeatures
        '
        Me.lblAdminFeatures.Location = New System.Drawing.Point(7, 42)
        Me.lblAdminFeatures.Name = "lblAdminFeatures"
        Me.lblAdminFeatures.Size = New System.Drawing.Size(367, 33)
        Me.lblAdminFeatures.TabIndex = 1
        Me.lblAdminFeatures.Text = "Define an Admin Password to required password to access Save / Add / Remove featu" & _
            "res"
        '
        'txtAdminPassword
        '
        Me.txtAdminPassword.Location = New System.Drawing.Point(10, 19)
        Me.txtAdminPassword.Name = "txtAdminPassword"
        Me.txtAdminPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtAdminPassword.Size = New System.Drawing.Size(192, 20)
        Me.txtAdminPassword.TabIndex = 0
        Me.txtAdminPassword.UseSystemPasswordChar = True
        '
        'gboxDirectory
        '
        Me.gboxDirectory.Controls.Add(Me.chk_BackupServerExists)
        Me.gboxDirectory.Controls.Add(Me.btnOpenPrevious)
        Me.gboxDirectory.Controls.Add(Me.txtClipDir)
        Me.gboxDirectory.Controls.Add(Me.lblClipDir)
        Me.gboxDirectory.Controls.Add(Me.chk_LoadLastBtnPge)
        Me.gboxDirectory.ForeColor = System.Drawing.Color.White
        Me.gboxDirectory.Location = New System.Drawing.Point(11, 6)
        Me.gboxDirectory.Name = "gboxDirectory"
        Me.gboxDirectory.Size = New System.Drawing.Size(384, 105)
        Me.gboxDirectory.TabIndex = 22
        Me.gboxDirectory.TabStop = False
        Me.gboxDirectory.Text = "Current Content Directory"
        '
        'chk_BackupServerExists
        '
        Me.chk_BackupServerExists.AutoSize = True
        Me.chk_BackupServerExists.ForeColor = System.Drawing.Color.White
        Me.chk_BackupServerExists.Location = New System.Drawing.Point(11, 81)
        Me.chk_BackupServerExists.Name = "chk_BackupServerExists"
        Me.chk_BackupServerExists.Size = New System.Drawing.Size(187, 18)
        Me.chk_BackupServerExists.TabIndex = 20
        Me.chk_BackupServerExists.Text = "This system has a backup server"
        Me.chk_BackupServerExists.UseVisualStyleBackColor = True
        '
        'gbox_ButtonStyle
        '
        Me.gbox_ButtonStyle.Controls.Add(Me.rbtn_Style_Alt)
        Me.gbox_ButtonStyle.Controls.Add(Me.rbtn_Style_Default)
        Me.gbox_ButtonStyle.ForeColor = System.Drawing.Color.White
        Me.gbox_ButtonStyle.Location = New System.Drawing.Point(401, 117)
        Me.gbox_ButtonStyle.Name = "gbox_ButtonStyle"
        Me.gbox_ButtonStyle.Size = New System.Drawing.Size(384, 90)
        Me.gbox_ButtonStyle.TabIndex = 23
        Me.gbox_ButtonStyle.TabStop = False
        Me.gbox_ButtonStyle.Text = "Button Style"
        '
        'rbtn_Style_Alt
        '
        Me.rbtn_Style_Alt.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbtn_Style_Alt.BackgroundImage = My.Resources.btnStyle_ALT
        Me.rbtn_Style_Alt.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.rbtn_Style_Alt.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.rbtn_Style_Alt.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbtn_Style_Alt.Location = New System.Drawing.Point(194, 16)
        Me.rbtn_Style_Alt.Name = "rbtn_Style_Alt"
        Me.rbtn_Style_Alt.Size = New System.Drawing.Size(160, 65)
        Me.rbtn_Style_Alt.TabIndex = 1
        Me.rbtn_Style_Alt.UseVisualStyleBackColor = True
        '
        'rbtn_Style_Default
        '
        Me.rbtn_Style_Default.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbtn_Style_Default.BackgroundImage = My.Resources.btnStyle_Default
        Me.rbtn_Style_Default.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.rbtn_Style_Default.Checked = True
        Me.rbtn_Style_Default.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.rbtn_Style_Default.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbtn_Style_Default.Location = New System.Drawing.Point(32, 16)
        Me.rbtn_Style_Default.Name = "rbtn_Style_Default"
        Me.rbtn_Style_Default.Size = New System.Drawing.Size(160, 65)
        Me.rbtn_Style_Default.TabIndex = 0
        Me.rbtn_Style_Default.TabStop = True
        Me.rbtn_Style_Default.UseVisualStyleBackColor = True
        '
        'frmSysSettings
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(792, 537)
        Me.Controls.Add(Me.gbox_ButtonStyle)
        Me.Controls.Add(Me.gboxDirectory)
        Me.Controls.Add(Me.gbox_AdminPassword)
        Me.Controls.Add(Me.gbx_HotKeys)
        Me.Controls.Add(Me.gbox_RemoteServers)
        Me.Controls.Add(Me.gbxClipOptions)
        Me.Controls.Add(Me.gbxUISize)
        Me.Controls.Add(Me.gbox_ExtCntrl)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.btnSave)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSysSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "System Settings"
        Me.gbox_ExtCntrl.ResumeLayout(False)
        Me.gbox_ExtCntrl.PerformLayout()
        Me.gbxUISize.ResumeLayout(False)
        Me.gbxUISize.PerformLayout()
        Me.gbxClipOptions.ResumeLayout(False)
        Me.gbxClipOptions.PerformLayout()
        Me.gbox_RemoteServers.ResumeLayout(False)
        Me.gbox_RemoteServers.PerformLayout()
        Me.gbx_HotKeys.ResumeLayout(False)
        Me.gbx_HotKeys.PerformLayout()
        Me.gbox_AdminPassword.ResumeLayout(False)
        Me.gbox_AdminPassword.PerformLayout()
        Me.gboxDirectory.ResumeLayout(False)
        Me.gboxDirectory.PerformLayout()
        Me.gbox_ButtonStyle.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtClipDir As System.Windows.Forms.TextBox
    Friend WithEvents lblClipDir As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents chk_LoadLastBtnPge As System.Windows.Forms.CheckBox
    Friend WithEvents txtRemotePort As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents lblRemotePortDesc2 As System.Windows.Forms.Label
    Friend WithEvents gbox_ExtCntrl As System.Windows.Forms.GroupBox
    Friend WithEvents btnClrCOM As System.Windows.Forms.Button
    Friend WithEvents gbxUISize As System.Windows.Forms.GroupBox
    Friend WithEvents gbxClipOptions As System.Windows.Forms.GroupBox
    Friend WithEvents btnOpenPrevious As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents btnSetDefaultMediaProps As System.Windows.Forms.Button
    Friend WithEvents gbox_RemoteServers As System.Windows.Forms.GroupBox
    Friend WithEvents btnAddNewSvr As System.Windows.Forms.Button
    Friend WithEvents lblSvrDesc As System.Windows.Forms.Label
    Friend WithEvents lblNewSvrIP As System.Windows.Forms.Label
    Friend WithEvents txtNewSvrDesc As System.Windows.Forms.TextBox
    Friend WithEvents txtNewSvrIP As System.Windows.Forms.TextBox
    Friend WithEvents btnRemoveServer As System.Windows.Forms.Button
    Friend WithEvents lstRemoteServers As System.Windows.Forms.ListBox
    Friend WithEvents gbx_HotKeys As System.Windows.Forms.GroupBox
    Friend WithEvents chk_ReqCNTRL4HKeys As System.Windows.Forms.CheckBox
    Friend WithEvents lblDefHKeys As System.Windows.Forms.Label
    Friend WithEvents lblUISizeDesc As System.Windows.Forms.Label
    Friend WithEvents cboxUISizes As System.Windows.Forms.ComboBox
    Friend WithEvents gbox_AdminPassword As System.Windows.Forms.GroupBox
    Friend WithEvents lblAdminFeatures As System.Windows.Forms.Label
    Friend WithEvents txtAdminPassword As System.Windows.Forms.TextBox
    Friend WithEvents gboxDirectory As System.Windows.Forms.GroupBox
    Friend WithEvents gbox_ButtonStyle As System.Windows.Forms.GroupBox
    Friend WithEvents rbtn_Style_Alt As System.Windows.Forms.RadioButton
    Friend WithEvents rbtn_Style_Default As System.Windows.Forms.RadioButton
    Friend WithEvents chk_BGBugResize As System.Windows.Forms.CheckBox
    Friend WithEvents chk_BackupServerExists As System.Windows.Forms.CheckBox
End Class
