Partial Class frmUI
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUI))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewButtonPageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenButtonPageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveButtonsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveButtonPageAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateNewContentFolderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SDIPlayoutConfigurationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NDIOutputsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PlayerWindowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExternalDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SystemSettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsAdjustBrightnessAndColor = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsEditDaytimeProfile = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsEditNighttimeProfile = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsApplyDaytimeProfile = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsApplyNighttimeProfile = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsSetToBlack = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.HeadshotEditorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditHomeHeadshotsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditVisitorHeadshotsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectActiveHomePlayerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectActiveVisitorPlayerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsHotKeysViewer = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowHideClipPropertyIconsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SearchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VisitObraViaWebsiteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StartExplorerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenDisplayPropertiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShutDownSystemToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EnableShellReplacementToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenLogFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetFRToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmOpenWebInterface = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmPublish = New System.Windows.Forms.ToolStripMenuItem()
        Me.AdminLoginToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EndUserLicenseAgreementToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckForUpdateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsEditOverlay = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsCreateOverlayGraphic = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsCreateLink = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsEditClear = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsEditClearLinked = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsCreateVidImgPlaylist = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsEditPlaylist = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsEditCut = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsEditCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsEditPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me._OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.SveFleDiag = New System.Windows.Forms.SaveFileDialog()
        Me.cmsBtnPageName = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RenameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.txtImport = New System.Windows.Forms.ToolStripTextBox()
        Me.tsImportImage = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsImportVideo = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsImportAudio = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsDownloadSceneDeck = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.txtFromExisting = New System.Windows.Forms.ToolStripTextBox()
        Me.tsExistImage = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsExistVideo = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsExistAudio = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsExistOverlay = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsExistPlaylist = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsExistingPlaylists_Video = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsExistingPlaylists_Templates = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsExistingPlaylists_Audio = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsExistingExtrnalCmd = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.txtCreateNew = New System.Windows.Forms.ToolStripTextBox()
        Me.tsCreateGfxPlaylist = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsCreateAudioPlaylist = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsCreateRemote = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsCreateExternalCommand = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsCreateExt_NetworkCommand = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsCreateExt_Process = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.txtEditExisting = New System.Windows.Forms.ToolStripTextBox()
        Me.tsEditLinkProp = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsEditAdd2Link = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsEditExternalCMD = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsEditStartProcess = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsEditRemoteBtn = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsAddSubscription = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsEditTargetSurface = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsEditDescription = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsProperties = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsScheduleButton = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmr1SecondHeatbeat = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.tmrGetPreviewVideoFormat = New System.Windows.Forms.Timer(Me.components)
        Me.tmrMouseHide = New System.Windows.Forms.Timer(Me.components)
        Me.mvp = New Axmvplay25Lib.Axmvplay25()
        Me.UcButtonScheduler1 = New IxmeVik.ucButtonScheduler()
        Me.UcPerformance1 = New IxmeVik.ucPerformance()
        Me.UcExternalCntrl_TCP2 = New IxmeVik.ucExternalCntrl_TCP()
        Me.pnlSwitcher_Container = New IxmeVik.clsMySidePanel()
        Me.pnlSwitcher_PreviewWindows = New System.Windows.Forms.FlowLayoutPanel()
        Me.gbxInput1 = New IxmeVik.myGroupbox()
        Me.pnlInput1_Preview = New System.Windows.Forms.Panel()
        Me.gbxInput2 = New IxmeVik.myGroupbox()
        Me.pnlInput2_Preview = New System.Windows.Forms.Panel()
        Me.gbxInput3 = New IxmeVik.myGroupbox()
        Me.pnlInput3_Preview = New System.Windows.Forms.Panel()
        Me.gbxInput4 = New IxmeVik.myGroupbox()
        Me.pnlInput4_Preview = New System.Windows.Forms.Panel()
        Me.gbxInputMisc = New IxmeVik.myGroupbox()
        Me.picInput_Misc_CLR = New System.Windows.Forms.PictureBox()
        Me.picInput_Misc_BLK = New System.Windows.Forms.PictureBox()
        Me.pnlSwitcher_Transitions = New System.Windows.Forms.Panel()
        Me.rbTrans_WipeLeft = New System.Windows.Forms.RadioButton()
        Me.rbTrans_WipeDown = New System.Windows.Forms.RadioButton()
        Me.rbTrans_Cut = New System.Windows.Forms.RadioButton()
        Me.rbTrans_WipeRight = New System.Windows.Forms.RadioButton()
        Me.rbTrans_WipeUp = New System.Windows.Forms.RadioButton()
        Me.rbTrans_Fade = New System.Windows.Forms.RadioButton()
        Me.pnlSwitcher_Trans_Swap = New System.Windows.Forms.Panel()
        Me.rbShowTransitions = New System.Windows.Forms.RadioButton()
        Me.rbShowSwitcher = New System.Windows.Forms.RadioButton()
        Me.pnlSwitcher_LogoBackground = New System.Windows.Forms.Panel()
        Me.UcStatCrew2 = New IxmeVik.ucStatCrew()
        Me.UcExternalData2 = New IxmeVik.ucExternalData()
        Me.Uc_Audio1 = New IxmeVik.uc_Audio()
        Me.UcStatCrew1 = New IxmeVik.ucStatCrew()
        Me.UcExternalData1 = New IxmeVik.ucExternalData()
        Me.UcExternalCntrl_TCP1 = New IxmeVik.ucExternalCntrl_TCP()
        Me.UcRegKeyWatcher1 = New IxmeVik.ucRegKeyWatcher()
        Me.gboxTabSelect = New IxmeVik.myGroupbox()
        Me.rbtnTab10 = New IxmeVik.cSmoothRadioButton()
        Me.rbtnTab9 = New IxmeVik.cSmoothRadioButton()
        Me.rbtnTab8 = New IxmeVik.cSmoothRadioButton()
        Me.rbtnTab7 = New IxmeVik.cSmoothRadioButton()
        Me.rbtnTab6 = New IxmeVik.cSmoothRadioButton()
        Me.rbtnTab5 = New IxmeVik.cSmoothRadioButton()
        Me.rbtnTab4 = New IxmeVik.cSmoothRadioButton()
        Me.rbtnTab3 = New IxmeVik.cSmoothRadioButton()
        Me.rbtnTab2 = New IxmeVik.cSmoothRadioButton()
        Me.rbtnTab1 = New IxmeVik.cSmoothRadioButton()
        Me.flpUcPlayControls = New System.Windows.Forms.FlowLayoutPanel()
        Me.flpDataAndAudio = New System.Windows.Forms.FlowLayoutPanel()
        Me.UcExternalData3 = New IxmeVik.ucExternalData()
        Me.UcExternalData4 = New IxmeVik.ucExternalData()
        Me.Panel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.Panel2 = New System.Windows.Forms.FlowLayoutPanel()
        Me.Panel3 = New System.Windows.Forms.FlowLayoutPanel()
        Me.Panel4 = New System.Windows.Forms.FlowLayoutPanel()
        Me.Panel5 = New System.Windows.Forms.FlowLayoutPanel()
        Me.Panel6 = New System.Windows.Forms.FlowLayoutPanel()
        Me.Panel7 = New System.Windows.Forms.FlowLayoutPanel()
        Me.Panel8 = New System.Windows.Forms.FlowLayoutPanel()
        Me.Panel9 = New System.Windows.Forms.FlowLayoutPanel()
        Me.Panel10 = New System.Windows.Forms.FlowLayoutPanel()
        Me.UcStopAll1 = New IxmeVik.ucStopAll()
        Me.gbxTrash = New IxmeVik.myGroupbox()
        Me.chkTrashPermanent = New System.Windows.Forms.CheckBox()
        Me.picTrash = New System.Windows.Forms.PictureBox()
        Me.MenuStrip1.SuspendLayout()
        Me.cmsBtnPageName.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.mvp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSwitcher_Container.SuspendLayout()
        Me.pnlSwitcher_PreviewWindows.SuspendLayout()
        Me.gbxInput1.SuspendLayout()
        Me.gbxInput2.SuspendLayout()
        Me.gbxInput3.SuspendLayout()
        Me.gbxInput4.SuspendLayout()
        Me.gbxInputMisc.SuspendLayout()
        CType(Me.picInput_Misc_CLR, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picInput_Misc_BLK, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSwitcher_Transitions.SuspendLayout()
        Me.pnlSwitcher_Trans_Swap.SuspendLayout()
        Me.gboxTabSelect.SuspendLayout()
        Me.flpDataAndAudio.SuspendLayout()
        Me.gbxTrash.SuspendLayout()
        CType(Me.picTrash, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.SettingsToolStripMenuItem, Me.ViewToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.MenuStrip1.Size = New System.Drawing.Size(1264, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewButtonPageToolStripMenuItem, Me.OpenButtonPageToolStripMenuItem, Me.SaveButtonsToolStripMenuItem, Me.SaveButtonPageAsToolStripMenuItem, Me.CreateNewContentFolderToolStripMenuItem})
        Me.FileToolStripMenuItem.ForeColor = System.Drawing.Color.White
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'NewButtonPageToolStripMenuItem
        '
        Me.NewButtonPageToolStripMenuItem.Image = My.Resources.Resources.page_add
        Me.NewButtonPageToolStripMenuItem.Name = "NewButtonPageToolStripMenuItem"
        Me.NewButtonPageToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.NewButtonPageToolStripMenuItem.Size = New System.Drawing.Size(217, 22)
        Me.NewButtonPageToolStripMenuItem.Text = "New Button Page"
        '
        'OpenButtonPageToolStripMenuItem
        '
        Me.OpenButtonPageToolStripMenuItem.Name = "OpenButtonPageToolStripMenuItem"
        Me.OpenButtonPageToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.OpenButtonPageToolStripMenuItem.Size = New System.Drawing.Size(217, 22)
        Me.OpenButtonPageToolStripMenuItem.Text = "Open Button Page"
        '
        'SaveButtonsToolStripMenuItem
        '
        Me.SaveButtonsToolStripMenuItem.Image = My.Resources.Resources.page_accept
        Me.SaveButtonsToolStripMenuItem.Name = "SaveButtonsToolStripMenuItem"
        Me.SaveButtonsToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.SaveButtonsToolStripMenuItem.Size = New System.Drawing.Size(217, 22)
        Me.SaveButtonsToolStripMenuItem.Text = "Save Button Page"
        '
        'SaveButtonPageAsToolStripMenuItem
        '
        Me.SaveButtonPageAsToolStripMenuItem.Image = My.Resources.Resources.page_down
        Me.SaveButtonPageAsToolStripMenuItem.Name = "SaveButtonPageAsToolStripMenuItem"
        Me.SaveButtonPageAsToolStripMenuItem.Size = New System.Drawing.Size(217, 22)
        Me.SaveButtonPageAsToolStripMenuItem.Text = "Save Button Page As..."
        '
        'CreateNewContentFolderToolStripMenuItem
        '
        Me.CreateNewContentFolderToolStripMenuItem.Name = "CreateNewContentFolderToolStripMenuItem"
        Me.CreateNewContentFolderToolStripMenuItem.Size = New System.Drawing.Size(217, 22)
        Me.CreateNewContentFolderToolStripMenuItem.Text = "Create New Content Folder"
        '
        'SettingsToolStripMenuItem
        '
        Me.SettingsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SDIPlayoutConfigurationToolStripMenuItem, Me.NDIOutputsToolStripMenuItem, Me.PlayerWindowToolStripMenuItem, Me.ExternalDataToolStripMenuItem, Me.SystemSettingsToolStripMenuItem, Me.tsAdjustBrightnessAndColor, Me.ToolStripMenuItem1, Me.HeadshotEditorToolStripMenuItem, Me.tsHotKeysViewer})
        Me.SettingsToolStripMenuItem.ForeColor = System.Drawing.Color.White
        Me.SettingsToolStripMenuItem.Name = "SettingsToolStripMenuItem"
        Me.SettingsToolStripMenuItem.Size = New System.Drawing.Size(61, 20)
        Me.SettingsToolStripMenuItem.Text = "Settings"
        '
        'SDIPlayoutConfigurationToolStripMenuItem
        '
        Me.SDIPlayoutConfigurationToolStripMenuItem.Name = "SDIPlayoutConfigurationToolStripMenuItem"
        Me.SDIPlayoutConfigurationToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.SDIPlayoutConfigurationToolStripMenuItem.Text = "Configure SDI Outputs"
        '
        'NDIOutputsToolStripMenuItem
        '
        Me.NDIOutputsToolStripMenuItem.Name = "NDIOutputsToolStripMenuItem"
        Me.NDIOutputsToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.NDIOutputsToolStripMenuItem.Text = "Configure NDI Outputs"
        '
        'PlayerWindowToolStripMenuItem
        '
        Me.PlayerWindowToolStripMenuItem.Name = "PlayerWindowToolStripMenuItem"
        Me.PlayerWindowToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.PlayerWindowToolStripMenuItem.Text = "Configure Playout Zones"
        '
        'ExternalDataToolStripMenuItem
        '
        Me.ExternalDataToolStripMenuItem.Name = "ExternalDataToolStripMenuItem"
        Me.ExternalDataToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.ExternalDataToolStripMenuItem.Text = "External Data"
        '
        'SystemSettingsToolStripMenuItem
        '
        Me.SystemSettingsToolStripMenuItem.Name = "SystemSettingsToolStripMenuItem"
        Me.SystemSettingsToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.SystemSettingsToolStripMenuItem.Text = "System Settings"
        '
        'tsAdjustBrightnessAndColor
        '
        Me.tsAdjustBrightnessAndColor.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsEditDaytimeProfile, Me.tsEditNighttimeProfile, Me.tsApplyDaytimeProfile, Me.tsApplyNighttimeProfile, Me.tsSetToBlack})
        Me.tsAdjustBrightnessAndColor.Name = "tsAdjustBrightnessAndColor"
        Me.tsAdjustBrightnessAndColor.Size = New System.Drawing.Size(213, 22)
        Me.tsAdjustBrightnessAndColor.Text = "Brightness and Color"
        '
        'tsEditDaytimeProfile
        '
        Me.tsEditDaytimeProfile.Name = "tsEditDaytimeProfile"
        Me.tsEditDaytimeProfile.Size = New System.Drawing.Size(270, 22)
        Me.tsEditDaytimeProfile.Text = "Edit Daytime Profile"
        '
        'tsEditNighttimeProfile
        '
        Me.tsEditNighttimeProfile.Name = "tsEditNighttimeProfile"
        Me.tsEditNighttimeProfile.Size = New System.Drawing.Size(270, 22)
        Me.tsEditNighttimeProfile.Text = "Edit Nighttime Profile"
        '
        'tsApplyDaytimeProfile
        '
        Me.tsApplyDaytimeProfile.Name = "tsApplyDaytimeProfile"
        Me.tsApplyDaytimeProfile.ShortcutKeys = CType(((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.Shift) _
            Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.tsApplyDaytimeProfile.Size = New System.Drawing.Size(270, 22)
        Me.tsApplyDaytimeProfile.Text = "Apply Daytime Profile"
        '
        'tsApplyNighttimeProfile
        '
        Me.tsApplyNighttimeProfile.Name = "tsApplyNighttimeProfile"
        Me.tsApplyNighttimeProfile.ShortcutKeys = CType(((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.Shift) _
            Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.tsApplyNighttimeProfile.Size = New System.Drawing.Size(270, 22)
        Me.tsApplyNighttimeProfile.Text = "Apply Nighttime Profile"
        '
        'tsSetToBlack
        '
        Me.tsSetToBlack.Name = "tsSetToBlack"
        Me.tsSetToBlack.ShortcutKeys = CType(((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.Shift) _
            Or System.Windows.Forms.Keys.B), System.Windows.Forms.Keys)
        Me.tsSetToBlack.Size = New System.Drawing.Size(270, 22)
        Me.tsSetToBlack.Text = "Set All to Black"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(213, 22)
        Me.ToolStripMenuItem1.Text = "Proof of Play Settings"
        '
        'HeadshotEditorToolStripMenuItem
        '
        Me.HeadshotEditorToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditHomeHeadshotsToolStripMenuItem, Me.EditVisitorHeadshotsToolStripMenuItem, Me.SelectActiveHomePlayerToolStripMenuItem, Me.SelectActiveVisitorPlayerToolStripMenuItem})
        Me.HeadshotEditorToolStripMenuItem.Name = "HeadshotEditorToolStripMenuItem"
        Me.HeadshotEditorToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.HeadshotEditorToolStripMenuItem.Text = "Headshot Editor"
        '
        'EditHomeHeadshotsToolStripMenuItem
        '
        Me.EditHomeHeadshotsToolStripMenuItem.Name = "EditHomeHeadshotsToolStripMenuItem"
        Me.EditHomeHeadshotsToolStripMenuItem.Size = New System.Drawing.Size(251, 22)
        Me.EditHomeHeadshotsToolStripMenuItem.Text = "Edit Home Headshots"
        '
        'EditVisitorHeadshotsToolStripMenuItem
        '
        Me.EditVisitorHeadshotsToolStripMenuItem.Name = "EditVisitorHeadshotsToolStripMenuItem"
        Me.EditVisitorHeadshotsToolStripMenuItem.Size = New System.Drawing.Size(251, 22)
        Me.EditVisitorHeadshotsToolStripMenuItem.Text = "Edit Visitor Headshots"
        '
        'SelectActiveHomePlayerToolStripMenuItem
        '
        Me.SelectActiveHomePlayerToolStripMenuItem.Name = "SelectActiveHomePlayerToolStripMenuItem"
        Me.SelectActiveHomePlayerToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.H), System.Windows.Forms.Keys)
        Me.SelectActiveHomePlayerToolStripMenuItem.Size = New System.Drawing.Size(251, 22)
        Me.SelectActiveHomePlayerToolStripMenuItem.Text = "Select Active Home Player"
        '
        'SelectActiveVisitorPlayerToolStripMenuItem
        '
        Me.SelectActiveVisitorPlayerToolStripMenuItem.Name = "SelectActiveVisitorPlayerToolStripMenuItem"
        Me.SelectActiveVisitorPlayerToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.SelectActiveVisitorPlayerToolStripMenuItem.Size = New System.Drawing.Size(251, 22)
        Me.SelectActiveVisitorPlayerToolStripMenuItem.Text = "Select Active Visitor Player"
        '
        'tsHotKeysViewer
        '
        Me.tsHotKeysViewer.Name = "tsHotKeysViewer"
        Me.tsHotKeysViewer.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.K), System.Windows.Forms.Keys)
        Me.tsHotKeysViewer.Size = New System.Drawing.Size(213, 22)
        Me.tsHotKeysViewer.Text = "Automation Viewer"
        '
        'ViewToolStripMenuItem
        '
        Me.ViewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShowHideClipPropertyIconsToolStripMenuItem, Me.SearchToolStripMenuItem})
        Me.ViewToolStripMenuItem.ForeColor = System.Drawing.Color.White
        Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
        Me.ViewToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.ViewToolStripMenuItem.Text = "View"
        '
        'ShowHideClipPropertyIconsToolStripMenuItem
        '
        Me.ShowHideClipPropertyIconsToolStripMenuItem.Name = "ShowHideClipPropertyIconsToolStripMenuItem"
        Me.ShowHideClipPropertyIconsToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.T), System.Windows.Forms.Keys)
        Me.ShowHideClipPropertyIconsToolStripMenuItem.Size = New System.Drawing.Size(279, 22)
        Me.ShowHideClipPropertyIconsToolStripMenuItem.Text = "Show / Hide Clip Property Icons"
        '
        'SearchToolStripMenuItem
        '
        Me.SearchToolStripMenuItem.Name = "SearchToolStripMenuItem"
        Me.SearchToolStripMenuItem.Size = New System.Drawing.Size(279, 22)
        Me.SearchToolStripMenuItem.Text = "Search..."
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem, Me.VisitObraViaWebsiteToolStripMenuItem, Me.StartExplorerToolStripMenuItem, Me.OpenDisplayPropertiesToolStripMenuItem, Me.ShutDownSystemToolStripMenuItem, Me.EnableShellReplacementToolStripMenuItem, Me.OpenLogFileToolStripMenuItem, Me.SetFRToolStripMenuItem, Me.tsmOpenWebInterface, Me.tsmPublish, Me.AdminLoginToolStripMenuItem, Me.EndUserLicenseAgreementToolStripMenuItem, Me.CheckForUpdateToolStripMenuItem})
        Me.HelpToolStripMenuItem.ForeColor = System.Drawing.Color.White
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.AboutToolStripMenuItem.Text = "About..."
        '
        'VisitObraViaWebsiteToolStripMenuItem
        '
        Me.VisitObraViaWebsiteToolStripMenuItem.Name = "VisitObraViaWebsiteToolStripMenuItem"
        Me.VisitObraViaWebsiteToolStripMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.VisitObraViaWebsiteToolStripMenuItem.Text = "Visit ObraVia Website"
        '
        'StartExplorerToolStripMenuItem
        '
        Me.StartExplorerToolStripMenuItem.Name = "StartExplorerToolStripMenuItem"
        Me.StartExplorerToolStripMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.StartExplorerToolStripMenuItem.Text = "Start Explorer"
        '
        'OpenDisplayPropertiesToolStripMenuItem
        '
        Me.OpenDisplayPropertiesToolStripMenuItem.Name = "OpenDisplayPropertiesToolStripMenuItem"
        Me.OpenDisplayPropertiesToolStripMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.OpenDisplayPropertiesToolStripMenuItem.Text = "Open Display Properties"
        '
        'ShutDownSystemToolStripMenuItem
        '
        Me.ShutDownSystemToolStripMenuItem.Name = "ShutDownSystemToolStripMenuItem"
        Me.ShutDownSystemToolStripMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.ShutDownSystemToolStripMenuItem.Text = "ShutDown System"
        '
        'EnableShellReplacementToolStripMenuItem
        '
        Me.EnableShellReplacementToolStripMenuItem.Name = "EnableShellReplacementToolStripMenuItem"
        Me.EnableShellReplacementToolStripMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.EnableShellReplacementToolStripMenuItem.Text = "Toggle Shell Replacement"
        Me.EnableShellReplacementToolStripMenuItem.Visible = False
        '
        'OpenLogFileToolStripMenuItem
        '
        Me.OpenLogFileToolStripMenuItem.Name = "OpenLogFileToolStripMenuItem"
        Me.OpenLogFileToolStripMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.OpenLogFileToolStripMenuItem.Text = "Open Log File"
        '
        'SetFRToolStripMenuItem
        '
        Me.SetFRToolStripMenuItem.Name = "SetFRToolStripMenuItem"
        Me.SetFRToolStripMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.SetFRToolStripMenuItem.Text = "SetFR"
        Me.SetFRToolStripMenuItem.Visible = False
        '
        'tsmOpenWebInterface
        '
        Me.tsmOpenWebInterface.Name = "tsmOpenWebInterface"
        Me.tsmOpenWebInterface.Size = New System.Drawing.Size(224, 22)
        Me.tsmOpenWebInterface.Text = "Open Web Interface"
        '
        'tsmPublish
        '
        Me.tsmPublish.Name = "tsmPublish"
        Me.tsmPublish.Size = New System.Drawing.Size(224, 22)
        Me.tsmPublish.Text = "Publish As Release"
        Me.tsmPublish.Visible = False
        '
        'AdminLoginToolStripMenuItem
        '
        Me.AdminLoginToolStripMenuItem.Name = "AdminLoginToolStripMenuItem"
        Me.AdminLoginToolStripMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.AdminLoginToolStripMenuItem.Text = "Admin Login"
        Me.AdminLoginToolStripMenuItem.Visible = False
        '
        'EndUserLicenseAgreementToolStripMenuItem
        '
        Me.EndUserLicenseAgreementToolStripMenuItem.Name = "EndUserLicenseAgreementToolStripMenuItem"
        Me.EndUserLicenseAgreementToolStripMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.EndUserLicenseAgreementToolStripMenuItem.Text = "End User License Agreement"
        '
        'CheckForUpdateToolStripMenuItem
        '
        Me.CheckForUpdateToolStripMenuItem.Name = "CheckForUpdateToolStripMenuItem"
        Me.CheckForUpdateToolStripMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.CheckForUpdateToolStripMenuItem.Text = "Check For Update"
        '
        'tsEditOverlay
        '
        Me.tsEditOverlay.Image = My.Resources.Resources.Template
        Me.tsEditOverlay.Name = "tsEditOverlay"
        Me.tsEditOverlay.Size = New System.Drawing.Size(230, 30)
        Me.tsEditOverlay.Text = "Template Graphic"
        '
        'tsCreateOverlayGraphic
        '
        Me.tsCreateOverlayGraphic.Image = My.Resources.Resources.Template
        Me.tsCreateOverlayGraphic.Name = "tsCreateOverlayGraphic"
        Me.tsCreateOverlayGraphic.Size = New System.Drawing.Size(230, 30)
        Me.tsCreateOverlayGraphic.Text = "Template Graphic ..."
        '
        'tsCreateLink
        '
        Me.tsCreateLink.Image = My.Resources.Resources.Link
        Me.tsCreateLink.Name = "tsCreateLink"
        Me.tsCreateLink.Size = New System.Drawing.Size(230, 30)
        Me.tsCreateLink.Text = "Linked Items ..."
        '
        'tsEditClear
        '
        Me.tsEditClear.Image = My.Resources.Resources.Knob_Cancel
        Me.tsEditClear.Name = "tsEditClear"
        Me.tsEditClear.Size = New System.Drawing.Size(230, 30)
        Me.tsEditClear.Text = "Clear Button"
        '
        'tsEditClearLinked
        '
        Me.tsEditClearLinked.Image = My.Resources.Resources.Knob_Cancel
        Me.tsEditClearLinked.Name = "tsEditClearLinked"
        Me.tsEditClearLinked.Size = New System.Drawing.Size(230, 30)
        Me.tsEditClearLinked.Text = "Clear Linked Items"
        Me.tsEditClearLinked.Visible = False
        '
        'tsCreateVidImgPlaylist
        '
        Me.tsCreateVidImgPlaylist.Image = My.Resources.Resources.VideoPlaylist
        Me.tsCreateVidImgPlaylist.Name = "tsCreateVidImgPlaylist"
        Me.tsCreateVidImgPlaylist.Size = New System.Drawing.Size(230, 30)
        Me.tsCreateVidImgPlaylist.Text = "Video or Image PlayList ..."
        Me.tsCreateVidImgPlaylist.Visible = False
        '
        'tsEditPlaylist
        '
        Me.tsEditPlaylist.Image = My.Resources.Resources.window_edit
        Me.tsEditPlaylist.Name = "tsEditPlaylist"
        Me.tsEditPlaylist.Size = New System.Drawing.Size(230, 30)
        Me.tsEditPlaylist.Text = "Edit Playlist"
        '
        'tsEditCut
        '
        Me.tsEditCut.Image = My.Resources.Resources._Cut
        Me.tsEditCut.Name = "tsEditCut"
        Me.tsEditCut.Size = New System.Drawing.Size(230, 30)
        Me.tsEditCut.Text = "Cut Item"
        '
        'tsEditCopy
        '
        Me.tsEditCopy.Image = My.Resources.Resources._Copy
        Me.tsEditCopy.Name = "tsEditCopy"
        Me.tsEditCopy.Size = New System.Drawing.Size(230, 30)
        Me.tsEditCopy.Text = "Copy Item"
        '
        'tsEditPaste
        '
        Me.tsEditPaste.Enabled = False
        Me.tsEditPaste.Image = My.Resources.Resources._Paste
        Me.tsEditPaste.Name = "tsEditPaste"
        Me.tsEditPaste.Size = New System.Drawing.Size(230, 30)
        Me.tsEditPaste.Text = "Paste Item"
        '
        'SveFleDiag
        '
        Me.SveFleDiag.DefaultExt = "idi"
        Me.SveFleDiag.Filter = "Button Pages|*.idi"
        '
        'cmsBtnPageName
        '
        Me.cmsBtnPageName.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RenameToolStripMenuItem})
        Me.cmsBtnPageName.Name = "cmsBtnPageName"
        Me.cmsBtnPageName.Size = New System.Drawing.Size(118, 26)
        '
        'RenameToolStripMenuItem
        '
        Me.RenameToolStripMenuItem.Name = "RenameToolStripMenuItem"
        Me.RenameToolStripMenuItem.Size = New System.Drawing.Size(117, 22)
        Me.RenameToolStripMenuItem.Text = "Rename"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.txtImport, Me.tsImportImage, Me.tsImportVideo, Me.tsImportAudio, Me.tsDownloadSceneDeck, Me.ToolStripSeparator1, Me.txtFromExisting, Me.tsExistImage, Me.tsExistVideo, Me.tsExistAudio, Me.tsExistOverlay, Me.tsExistPlaylist, Me.tsExistingExtrnalCmd, Me.ToolStripSeparator2, Me.txtCreateNew, Me.tsCreateOverlayGraphic, Me.tsCreateGfxPlaylist, Me.tsCreateVidImgPlaylist, Me.tsCreateAudioPlaylist, Me.tsCreateLink, Me.tsCreateRemote, Me.tsCreateExternalCommand, Me.ToolStripSeparator4, Me.txtEditExisting, Me.tsEditOverlay, Me.tsEditCut, Me.tsEditCopy, Me.tsEditPaste, Me.tsEditClear, Me.tsEditLinkProp, Me.tsEditClearLinked, Me.tsEditPlaylist, Me.tsEditAdd2Link, Me.tsEditExternalCMD, Me.tsEditStartProcess, Me.tsEditRemoteBtn, Me.tsAddSubscription, Me.ToolStripSeparator3, Me.tsEditTargetSurface, Me.tsEditDescription, Me.tsProperties, Me.tsScheduleButton})
        Me.ContextMenuStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ContextMenuStrip1.Name = "ContextMenuStrip"
        Me.ContextMenuStrip1.ShowItemToolTips = False
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(231, 1048)
        '
        'txtImport
        '
        Me.txtImport.AutoSize = False
        Me.txtImport.BackColor = System.Drawing.SystemColors.Control
        Me.txtImport.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtImport.Enabled = False
        Me.txtImport.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.txtImport.Name = "txtImport"
        Me.txtImport.Size = New System.Drawing.Size(150, 23)
        Me.txtImport.Text = "Import New Media"
        Me.txtImport.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tsImportImage
        '
        Me.tsImportImage.BackColor = System.Drawing.Color.Transparent
        Me.tsImportImage.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.tsImportImage.Image = My.Resources.Resources.AddImage48
        Me.tsImportImage.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.tsImportImage.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.tsImportImage.Name = "tsImportImage"
        Me.tsImportImage.Size = New System.Drawing.Size(230, 30)
        Me.tsImportImage.Text = "... New Image"
        Me.tsImportImage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tsImportImage.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
        Me.tsImportImage.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'tsImportVideo
        '
        Me.tsImportVideo.BackColor = System.Drawing.Color.Transparent
        Me.tsImportVideo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.tsImportVideo.Image = My.Resources.Resources.AddVideo48
        Me.tsImportVideo.Name = "tsImportVideo"
        Me.tsImportVideo.Size = New System.Drawing.Size(230, 30)
        Me.tsImportVideo.Text = "... New Video"
        '
        'tsImportAudio
        '
        Me.tsImportAudio.BackColor = System.Drawing.Color.Transparent
        Me.tsImportAudio.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.tsImportAudio.Image = My.Resources.Resources.Add_Audio48
        Me.tsImportAudio.Name = "tsImportAudio"
        Me.tsImportAudio.Size = New System.Drawing.Size(230, 30)
        Me.tsImportAudio.Text = "... New Audio"
        '
        'tsDownloadSceneDeck
        '
        Me.tsDownloadSceneDeck.Image = My.Resources.Resources.download
        Me.tsDownloadSceneDeck.Name = "tsDownloadSceneDeck"
        Me.tsDownloadSceneDeck.Size = New System.Drawing.Size(230, 30)
        Me.tsDownloadSceneDeck.Text = "Visit SceneDeck for NEW Clips"
        Me.tsDownloadSceneDeck.Visible = False
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(227, 6)
        '
        'txtFromExisting
        '
        Me.txtFromExisting.AutoSize = False
        Me.txtFromExisting.BackColor = System.Drawing.SystemColors.Control
        Me.txtFromExisting.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFromExisting.Enabled = False
        Me.txtFromExisting.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.txtFromExisting.Name = "txtFromExisting"
        Me.txtFromExisting.Size = New System.Drawing.Size(150, 23)
        Me.txtFromExisting.Text = "From Existing Media"
        Me.txtFromExisting.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tsExistImage
        '
        Me.tsExistImage.BackColor = System.Drawing.Color.Transparent
        Me.tsExistImage.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.tsExistImage.Image = My.Resources.Resources.dryicons_aesthetica_2_image_16
        Me.tsExistImage.Name = "tsExistImage"
        Me.tsExistImage.Size = New System.Drawing.Size(230, 30)
        Me.tsExistImage.Text = "Image ..."
        Me.tsExistImage.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.tsExistImage.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        '
        'tsExistVideo
        '
        Me.tsExistVideo.BackColor = System.Drawing.Color.Transparent
        Me.tsExistVideo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.tsExistVideo.Image = My.Resources.Resources.dryicons_aesthetica_2_movie_track_16
        Me.tsExistVideo.Name = "tsExistVideo"
        Me.tsExistVideo.Size = New System.Drawing.Size(230, 30)
        Me.tsExistVideo.Text = "Video ..."
        '
        'tsExistAudio
        '
        Me.tsExistAudio.BackColor = System.Drawing.Color.Transparent
        Me.tsExistAudio.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.tsExistAudio.Image = My.Resources.Resources.Thumb_speaker
        Me.tsExistAudio.Name = "tsExistAudio"
        Me.tsExistAudio.Size = New System.Drawing.Size(230, 30)
        Me.tsExistAudio.Text = "Audio ..."
        '
        'tsExistOverlay
        '
        Me.tsExistOverlay.Image = My.Resources.Resources.Template
        Me.tsExistOverlay.Name = "tsExistOverlay"
        Me.tsExistOverlay.Size = New System.Drawing.Size(230, 30)
        Me.tsExistOverlay.Text = "Template Graphic ..."
        '
        'tsExistPlaylist
        '
        Me.tsExistPlaylist.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsExistingPlaylists_Video, Me.tsExistingPlaylists_Templates, Me.tsExistingPlaylists_Audio})
        Me.tsExistPlaylist.Image = My.Resources.Resources.VideoPlaylist
        Me.tsExistPlaylist.Name = "tsExistPlaylist"
        Me.tsExistPlaylist.Size = New System.Drawing.Size(230, 30)
        Me.tsExistPlaylist.Text = "PlayList ..."
        '
        'tsExistingPlaylists_Video
        '
        Me.tsExistingPlaylists_Video.Name = "tsExistingPlaylists_Video"
        Me.tsExistingPlaylists_Video.Size = New System.Drawing.Size(196, 22)
        Me.tsExistingPlaylists_Video.Text = "Video and Image Playlists"
        '
        'tsExistingPlaylists_Templates
        '
        Me.tsExistingPlaylists_Templates.Name = "tsExistingPlaylists_Templates"
        Me.tsExistingPlaylists_Templates.Size = New System.Drawing.Size(196, 22)
        Me.tsExistingPlaylists_Templates.Text = "Template Playlists"
        '
        'tsExistingPlaylists_Audio
        '
        Me.tsExistingPlaylists_Audio.Name = "tsExistingPlaylists_Audio"
        Me.tsExistingPlaylists_Audio.Size = New System.Drawing.Size(196, 22)
        Me.tsExistingPlaylists_Audio.Text = "Audio Playlists"
        '
        'tsExistingExtrnalCmd
        '
        Me.tsExistingExtrnalCmd.Name = "tsExistingExtrnalCmd"
        Me.tsExistingExtrnalCmd.Size = New System.Drawing.Size(230, 30)
        Me.tsExistingExtrnalCmd.Text = "External Command..."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(227, 6)
        '
        'txtCreateNew
        '
        Me.txtCreateNew.BackColor = System.Drawing.SystemColors.Control
        Me.txtCreateNew.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCreateNew.Enabled = False
        Me.txtCreateNew.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.txtCreateNew.Name = "txtCreateNew"
        Me.txtCreateNew.Size = New System.Drawing.Size(150, 23)
        Me.txtCreateNew.Text = "Create New"
        Me.txtCreateNew.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tsCreateGfxPlaylist
        '
        Me.tsCreateGfxPlaylist.Image = My.Resources.Resources.VideoPlaylist
        Me.tsCreateGfxPlaylist.Name = "tsCreateGfxPlaylist"
        Me.tsCreateGfxPlaylist.Size = New System.Drawing.Size(230, 30)
        Me.tsCreateGfxPlaylist.Text = "Template Playlist"
        '
        'tsCreateAudioPlaylist
        '
        Me.tsCreateAudioPlaylist.Image = My.Resources.Resources.AudioPlaylist
        Me.tsCreateAudioPlaylist.Name = "tsCreateAudioPlaylist"
        Me.tsCreateAudioPlaylist.Size = New System.Drawing.Size(230, 30)
        Me.tsCreateAudioPlaylist.Text = "Audio Playlist ..."
        Me.tsCreateAudioPlaylist.Visible = False
        '
        'tsCreateRemote
        '
        Me.tsCreateRemote.Image = My.Resources.Resources.RemoteButton
        Me.tsCreateRemote.Name = "tsCreateRemote"
        Me.tsCreateRemote.Size = New System.Drawing.Size(230, 30)
        Me.tsCreateRemote.Text = "Remote Button"
        '
        'tsCreateExternalCommand
        '
        Me.tsCreateExternalCommand.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsCreateExt_NetworkCommand, Me.tsCreateExt_Process})
        Me.tsCreateExternalCommand.Name = "tsCreateExternalCommand"
        Me.tsCreateExternalCommand.Size = New System.Drawing.Size(230, 30)
        Me.tsCreateExternalCommand.Text = "ExternalCommand"
        '
        'tsCreateExt_NetworkCommand
        '
        Me.tsCreateExt_NetworkCommand.Name = "tsCreateExt_NetworkCommand"
        Me.tsCreateExt_NetworkCommand.Size = New System.Drawing.Size(182, 22)
        Me.tsCreateExt_NetworkCommand.Text = "Network Command"
        '
        'tsCreateExt_Process
        '
        Me.tsCreateExt_Process.Name = "tsCreateExt_Process"
        Me.tsCreateExt_Process.Size = New System.Drawing.Size(182, 22)
        Me.tsCreateExt_Process.Text = "Start External Process"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(227, 6)
        '
        'txtEditExisting
        '
        Me.txtEditExisting.AutoSize = False
        Me.txtEditExisting.BackColor = System.Drawing.SystemColors.Control
        Me.txtEditExisting.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtEditExisting.Enabled = False
        Me.txtEditExisting.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.txtEditExisting.Name = "txtEditExisting"
        Me.txtEditExisting.Size = New System.Drawing.Size(150, 23)
        Me.txtEditExisting.Text = "Edit Existing"
        Me.txtEditExisting.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tsEditLinkProp
        '
        Me.tsEditLinkProp.Image = My.Resources.Resources.Link
        Me.tsEditLinkProp.Name = "tsEditLinkProp"
        Me.tsEditLinkProp.Size = New System.Drawing.Size(230, 30)
        Me.tsEditLinkProp.Text = "Edit Linked Items"
        '
        'tsEditAdd2Link
        '
        Me.tsEditAdd2Link.Image = My.Resources.Resources.add
        Me.tsEditAdd2Link.Name = "tsEditAdd2Link"
        Me.tsEditAdd2Link.Size = New System.Drawing.Size(230, 30)
        Me.tsEditAdd2Link.Text = "Add To Linked Button"
        '
        'tsEditExternalCMD
        '
        Me.tsEditExternalCMD.Image = My.Resources.Resources.btnCommand
        Me.tsEditExternalCMD.Name = "tsEditExternalCMD"
        Me.tsEditExternalCMD.Size = New System.Drawing.Size(230, 30)
        Me.tsEditExternalCMD.Text = "Edit External Command"
        '
        'tsEditStartProcess
        '
        Me.tsEditStartProcess.Name = "tsEditStartProcess"
        Me.tsEditStartProcess.Size = New System.Drawing.Size(230, 30)
        Me.tsEditStartProcess.Text = "Edit Start Process"
        '
        'tsEditRemoteBtn
        '
        Me.tsEditRemoteBtn.Image = My.Resources.Resources.RemoteButton
        Me.tsEditRemoteBtn.Name = "tsEditRemoteBtn"
        Me.tsEditRemoteBtn.Size = New System.Drawing.Size(230, 30)
        Me.tsEditRemoteBtn.Text = "Edit Remote Buton"
        '
        'tsAddSubscription
        '
        Me.tsAddSubscription.Name = "tsAddSubscription"
        Me.tsAddSubscription.Size = New System.Drawing.Size(230, 30)
        Me.tsAddSubscription.Text = "Subscribe to Data Event"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(227, 6)
        Me.ToolStripSeparator3.Visible = False
        '
        'tsEditTargetSurface
        '
        Me.tsEditTargetSurface.Image = My.Resources.Resources.switch_transition
        Me.tsEditTargetSurface.Name = "tsEditTargetSurface"
        Me.tsEditTargetSurface.Size = New System.Drawing.Size(230, 30)
        Me.tsEditTargetSurface.Text = "Assign to a different surface"
        '
        'tsEditDescription
        '
        Me.tsEditDescription.Name = "tsEditDescription"
        Me.tsEditDescription.Size = New System.Drawing.Size(230, 30)
        Me.tsEditDescription.Text = "Edit Description"
        '
        'tsProperties
        '
        Me.tsProperties.Image = My.Resources.Resources.Interface_Settings
        Me.tsProperties.Name = "tsProperties"
        Me.tsProperties.Size = New System.Drawing.Size(230, 30)
        Me.tsProperties.Text = "Properties"
        '
        'tsScheduleButton
        '
        Me.tsScheduleButton.Image = My.Resources.Resources.Interface_Calendar
        Me.tsScheduleButton.Name = "tsScheduleButton"
        Me.tsScheduleButton.Size = New System.Drawing.Size(230, 30)
        Me.tsScheduleButton.Text = "Schedule Button"
        '
        'tmr1SecondHeatbeat
        '
        Me.tmr1SecondHeatbeat.Interval = 1000
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 5000
        Me.ToolTip1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ToolTip1.ForeColor = System.Drawing.Color.White
        Me.ToolTip1.InitialDelay = 1000
        Me.ToolTip1.ReshowDelay = 500
        Me.ToolTip1.ShowAlways = True
        '
        'tmrGetPreviewVideoFormat
        '
        Me.tmrGetPreviewVideoFormat.Interval = 5000
        '
        'tmrMouseHide
        '
        Me.tmrMouseHide.Interval = 5000
        '
        'mvp
        '
        Me.mvp.Enabled = True
        Me.mvp.Location = New System.Drawing.Point(1143, 869)
        Me.mvp.Name = "mvp"
        Me.mvp.OcxState = CType(resources.GetObject("mvp.OcxState"), System.Windows.Forms.AxHost.State)
        Me.mvp.Size = New System.Drawing.Size(100, 50)
        Me.mvp.TabIndex = 99
        Me.mvp.Visible = False
        '
        'UcButtonScheduler1
        '
        Me.UcButtonScheduler1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.UcButtonScheduler1.Location = New System.Drawing.Point(542, 0)
        Me.UcButtonScheduler1.Name = "UcButtonScheduler1"
        Me.UcButtonScheduler1.Size = New System.Drawing.Size(189, 24)
        Me.UcButtonScheduler1.TabIndex = 100
        '
        'UcPerformance1
        '
        Me.UcPerformance1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.UcPerformance1.Location = New System.Drawing.Point(1024, 0)
        Me.UcPerformance1.Name = "UcPerformance1"
        Me.UcPerformance1.Running = False
        Me.UcPerformance1.Size = New System.Drawing.Size(230, 20)
        Me.UcPerformance1.TabIndex = 98
        '
        'UcExternalCntrl_TCP2
        '
        Me.UcExternalCntrl_TCP2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.UcExternalCntrl_TCP2.Location = New System.Drawing.Point(212, 1019)
        Me.UcExternalCntrl_TCP2.MediaDir = ""
        Me.UcExternalCntrl_TCP2.Name = "UcExternalCntrl_TCP2"
        Me.UcExternalCntrl_TCP2.ServerListening = False
        Me.UcExternalCntrl_TCP2.Size = New System.Drawing.Size(157, 30)
        Me.UcExternalCntrl_TCP2.TabIndex = 97
        Me.UcExternalCntrl_TCP2.TCPPort = 0
        Me.UcExternalCntrl_TCP2.Visible = False
        '
        'pnlSwitcher_Container
        '
        Me.pnlSwitcher_Container.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pnlSwitcher_Container.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlSwitcher_Container.Controls.Add(Me.pnlSwitcher_PreviewWindows)
        Me.pnlSwitcher_Container.Controls.Add(Me.pnlSwitcher_Transitions)
        Me.pnlSwitcher_Container.Controls.Add(Me.pnlSwitcher_Trans_Swap)
        Me.pnlSwitcher_Container.Controls.Add(Me.pnlSwitcher_LogoBackground)
        Me.pnlSwitcher_Container.ExpandedWidth = 166
        Me.pnlSwitcher_Container.Location = New System.Drawing.Point(601, 444)
        Me.pnlSwitcher_Container.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlSwitcher_Container.Name = "pnlSwitcher_Container"
        Me.pnlSwitcher_Container.ShrunkWidth = 16
        Me.pnlSwitcher_Container.Size = New System.Drawing.Size(448, 532)
        Me.pnlSwitcher_Container.TabIndex = 96
        '
        'pnlSwitcher_PreviewWindows
        '
        Me.pnlSwitcher_PreviewWindows.Controls.Add(Me.gbxInput1)
        Me.pnlSwitcher_PreviewWindows.Controls.Add(Me.gbxInput2)
        Me.pnlSwitcher_PreviewWindows.Controls.Add(Me.gbxInput3)
        Me.pnlSwitcher_PreviewWindows.Controls.Add(Me.gbxInput4)
        Me.pnlSwitcher_PreviewWindows.Controls.Add(Me.gbxInputMisc)
        Me.pnlSwitcher_PreviewWindows.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.pnlSwitcher_PreviewWindows.Location = New System.Drawing.Point(150, 0)
        Me.pnlSwitcher_PreviewWindows.Name = "pnlSwitcher_PreviewWindows"
        Me.pnlSwitcher_PreviewWindows.Size = New System.Drawing.Size(135, 500)
        Me.pnlSwitcher_PreviewWindows.TabIndex = 10
        '
        'gbxInput1
        '
        Me.gbxInput1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.gbxInput1.BackgroundPanelImage = My.Resources.Resources.Fade_d_l
        Me.gbxInput1.Controls.Add(Me.pnlInput1_Preview)
        Me.gbxInput1.DrawGroupBorder = True
        Me.gbxInput1.GroupBorderColor = System.Drawing.Color.Silver
        Me.gbxInput1.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gbxInput1.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbxInput1.Location = New System.Drawing.Point(3, 3)
        Me.gbxInput1.Name = "gbxInput1"
        Me.gbxInput1.Size = New System.Drawing.Size(128, 95)
        Me.gbxInput1.TabIndex = 2
        Me.gbxInput1.TabStop = False
        Me.gbxInput1.Text = "Cam 1"
        Me.gbxInput1.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbxInput1.TextBorderColor = System.Drawing.Color.DimGray
        '
        'pnlInput1_Preview
        '
        Me.pnlInput1_Preview.Location = New System.Drawing.Point(3, 17)
        Me.pnlInput1_Preview.Name = "pnlInput1_Preview"
        Me.pnlInput1_Preview.Size = New System.Drawing.Size(120, 70)
        Me.pnlInput1_Preview.TabIndex = 1
        '
        'gbxInput2
        '
        Me.gbxInput2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.gbxInput2.BackgroundPanelImage = My.Resources.Resources.Fade_d_l
        Me.gbxInput2.Controls.Add(Me.pnlInput2_Preview)
        Me.gbxInput2.DrawGroupBorder = True
        Me.gbxInput2.GroupBorderColor = System.Drawing.Color.Silver
        Me.gbxInput2.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gbxInput2.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbxInput2.Location = New System.Drawing.Point(3, 104)
        Me.gbxInput2.Name = "gbxInput2"
        Me.gbxInput2.Size = New System.Drawing.Size(128, 95)
        Me.gbxInput2.TabIndex = 3
        Me.gbxInput2.TabStop = False
        Me.gbxInput2.Text = "Cam 2"
        Me.gbxInput2.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbxInput2.TextBorderColor = System.Drawing.Color.DimGray
        '
        'pnlInput2_Preview
        '
        Me.pnlInput2_Preview.Location = New System.Drawing.Point(3, 17)
        Me.pnlInput2_Preview.Name = "pnlInput2_Preview"
        Me.pnlInput2_Preview.Size = New System.Drawing.Size(120, 70)
        Me.pnlInput2_Preview.TabIndex = 1
        '
        'gbxInput3
        '
        Me.gbxInput3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.gbxInput3.BackgroundPanelImage = My.Resources.Resources.Fade_d_l
        Me.gbxInput3.Controls.Add(Me.pnlInput3_Preview)
        Me.gbxInput3.DrawGroupBorder = True
        Me.gbxInput3.GroupBorderColor = System.Drawing.Color.Silver
        Me.gbxInput3.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gbxInput3.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbxInput3.Location = New System.Drawing.Point(3, 205)
        Me.gbxInput3.Name = "gbxInput3"
        Me.gbxInput3.Size = New System.Drawing.Size(128, 95)
        Me.gbxInput3.TabIndex = 4
        Me.gbxInput3.TabStop = False
        Me.gbxInput3.Text = "Cam 3"
        Me.gbxInput3.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbxInput3.TextBorderColor = System.Drawing.Color.DimGray
        '
        'pnlInput3_Preview
        '
        Me.pnlInput3_Preview.Location = New System.Drawing.Point(3, 17)
        Me.pnlInput3_Preview.Name = "pnlInput3_Preview"
        Me.pnlInput3_Preview.Size = New System.Drawing.Size(120, 70)
        Me.pnlInput3_Preview.TabIndex = 1
        '
        'gbxInput4
        '
        Me.gbxInput4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.gbxInput4.BackgroundPanelImage = My.Resources.Resources.Fade_d_l
        Me.gbxInput4.Controls.Add(Me.pnlInput4_Preview)
        Me.gbxInput4.DrawGroupBorder = True
        Me.gbxInput4.GroupBorderColor = System.Drawing.Color.Silver
        Me.gbxInput4.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gbxInput4.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbxInput4.Location = New System.Drawing.Point(3, 306)
        Me.gbxInput4.Name = "gbxInput4"
        Me.gbxInput4.Size = New System.Drawing.Size(128, 95)
        Me.gbxInput4.TabIndex = 5
        Me.gbxInput4.TabStop = False
        Me.gbxInput4.Text = "Cam 4"
        Me.gbxInput4.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbxInput4.TextBorderColor = System.Drawing.Color.DimGray
        '
        'pnlInput4_Preview
        '
        Me.pnlInput4_Preview.Location = New System.Drawing.Point(3, 17)
        Me.pnlInput4_Preview.Name = "pnlInput4_Preview"
        Me.pnlInput4_Preview.Size = New System.Drawing.Size(120, 70)
        Me.pnlInput4_Preview.TabIndex = 1
        '
        'gbxInputMisc
        '
        Me.gbxInputMisc.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.gbxInputMisc.BackgroundPanelImage = My.Resources.Resources.Fade_d_l
        Me.gbxInputMisc.Controls.Add(Me.picInput_Misc_CLR)
        Me.gbxInputMisc.Controls.Add(Me.picInput_Misc_BLK)
        Me.gbxInputMisc.DrawGroupBorder = True
        Me.gbxInputMisc.GroupBorderColor = System.Drawing.Color.Silver
        Me.gbxInputMisc.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gbxInputMisc.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbxInputMisc.Location = New System.Drawing.Point(3, 407)
        Me.gbxInputMisc.Name = "gbxInputMisc"
        Me.gbxInputMisc.Size = New System.Drawing.Size(128, 77)
        Me.gbxInputMisc.TabIndex = 6
        Me.gbxInputMisc.TabStop = False
        Me.gbxInputMisc.Text = "Misc"
        Me.gbxInputMisc.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbxInputMisc.TextBorderColor = System.Drawing.Color.DimGray
        '
        'picInput_Misc_CLR
        '
        Me.picInput_Misc_CLR.BackgroundImage = My.Resources.Resources.SW_CLR_WHITE
        Me.picInput_Misc_CLR.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.picInput_Misc_CLR.Location = New System.Drawing.Point(72, 18)
        Me.picInput_Misc_CLR.Name = "picInput_Misc_CLR"
        Me.picInput_Misc_CLR.Size = New System.Drawing.Size(50, 49)
        Me.picInput_Misc_CLR.TabIndex = 1
        Me.picInput_Misc_CLR.TabStop = False
        '
        'picInput_Misc_BLK
        '
        Me.picInput_Misc_BLK.BackgroundImage = My.Resources.Resources.SW_BLK_WHITE
        Me.picInput_Misc_BLK.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.picInput_Misc_BLK.InitialImage = Nothing
        Me.picInput_Misc_BLK.Location = New System.Drawing.Point(12, 18)
        Me.picInput_Misc_BLK.Name = "picInput_Misc_BLK"
        Me.picInput_Misc_BLK.Size = New System.Drawing.Size(50, 49)
        Me.picInput_Misc_BLK.TabIndex = 0
        Me.picInput_Misc_BLK.TabStop = False
        '
        'pnlSwitcher_Transitions
        '
        Me.pnlSwitcher_Transitions.Controls.Add(Me.rbTrans_WipeLeft)
        Me.pnlSwitcher_Transitions.Controls.Add(Me.rbTrans_WipeDown)
        Me.pnlSwitcher_Transitions.Controls.Add(Me.rbTrans_Cut)
        Me.pnlSwitcher_Transitions.Controls.Add(Me.rbTrans_WipeRight)
        Me.pnlSwitcher_Transitions.Controls.Add(Me.rbTrans_WipeUp)
        Me.pnlSwitcher_Transitions.Controls.Add(Me.rbTrans_Fade)
        Me.pnlSwitcher_Transitions.Location = New System.Drawing.Point(304, 3)
        Me.pnlSwitcher_Transitions.Name = "pnlSwitcher_Transitions"
        Me.pnlSwitcher_Transitions.Size = New System.Drawing.Size(135, 500)
        Me.pnlSwitcher_Transitions.TabIndex = 8
        '
        'rbTrans_WipeLeft
        '
        Me.rbTrans_WipeLeft.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbTrans_WipeLeft.BackgroundImage = My.Resources.Resources.wipe_left_white
        Me.rbTrans_WipeLeft.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.rbTrans_WipeLeft.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbTrans_WipeLeft.Location = New System.Drawing.Point(42, 331)
        Me.rbTrans_WipeLeft.Name = "rbTrans_WipeLeft"
        Me.rbTrans_WipeLeft.Size = New System.Drawing.Size(50, 50)
        Me.rbTrans_WipeLeft.TabIndex = 5
        Me.rbTrans_WipeLeft.UseVisualStyleBackColor = True
        '
        'rbTrans_WipeDown
        '
        Me.rbTrans_WipeDown.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbTrans_WipeDown.BackgroundImage = My.Resources.Resources.wipe_down_white
        Me.rbTrans_WipeDown.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.rbTrans_WipeDown.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbTrans_WipeDown.Location = New System.Drawing.Point(42, 268)
        Me.rbTrans_WipeDown.Name = "rbTrans_WipeDown"
        Me.rbTrans_WipeDown.Size = New System.Drawing.Size(50, 50)
        Me.rbTrans_WipeDown.TabIndex = 4
        Me.rbTrans_WipeDown.UseVisualStyleBackColor = True
        '
        'rbTrans_Cut
        '
        Me.rbTrans_Cut.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbTrans_Cut.BackgroundImage = My.Resources.Resources.cut_white
        Me.rbTrans_Cut.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.rbTrans_Cut.Checked = True
        Me.rbTrans_Cut.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbTrans_Cut.Location = New System.Drawing.Point(42, 16)
        Me.rbTrans_Cut.Name = "rbTrans_Cut"
        Me.rbTrans_Cut.Size = New System.Drawing.Size(50, 50)
        Me.rbTrans_Cut.TabIndex = 0
        Me.rbTrans_Cut.TabStop = True
        Me.rbTrans_Cut.UseVisualStyleBackColor = True
        '
        'rbTrans_WipeRight
        '
        Me.rbTrans_WipeRight.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbTrans_WipeRight.BackgroundImage = My.Resources.Resources.wipe_right_white
        Me.rbTrans_WipeRight.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.rbTrans_WipeRight.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbTrans_WipeRight.Location = New System.Drawing.Point(42, 205)
        Me.rbTrans_WipeRight.Name = "rbTrans_WipeRight"
        Me.rbTrans_WipeRight.Size = New System.Drawing.Size(50, 50)
        Me.rbTrans_WipeRight.TabIndex = 3
        Me.rbTrans_WipeRight.UseVisualStyleBackColor = True
        '
        'rbTrans_WipeUp
        '
        Me.rbTrans_WipeUp.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbTrans_WipeUp.BackgroundImage = My.Resources.Resources.wipe_up_white
        Me.rbTrans_WipeUp.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.rbTrans_WipeUp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbTrans_WipeUp.Location = New System.Drawing.Point(42, 142)
        Me.rbTrans_WipeUp.Name = "rbTrans_WipeUp"
        Me.rbTrans_WipeUp.Size = New System.Drawing.Size(50, 50)
        Me.rbTrans_WipeUp.TabIndex = 2
        Me.rbTrans_WipeUp.UseVisualStyleBackColor = True
        '
        'rbTrans_Fade
        '
        Me.rbTrans_Fade.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbTrans_Fade.BackgroundImage = My.Resources.Resources.fade_white
        Me.rbTrans_Fade.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.rbTrans_Fade.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbTrans_Fade.Location = New System.Drawing.Point(42, 79)
        Me.rbTrans_Fade.Name = "rbTrans_Fade"
        Me.rbTrans_Fade.Size = New System.Drawing.Size(50, 50)
        Me.rbTrans_Fade.TabIndex = 1
        Me.rbTrans_Fade.UseVisualStyleBackColor = True
        '
        'pnlSwitcher_Trans_Swap
        '
        Me.pnlSwitcher_Trans_Swap.Controls.Add(Me.rbShowTransitions)
        Me.pnlSwitcher_Trans_Swap.Controls.Add(Me.rbShowSwitcher)
        Me.pnlSwitcher_Trans_Swap.Location = New System.Drawing.Point(3, 508)
        Me.pnlSwitcher_Trans_Swap.Name = "pnlSwitcher_Trans_Swap"
        Me.pnlSwitcher_Trans_Swap.Size = New System.Drawing.Size(130, 18)
        Me.pnlSwitcher_Trans_Swap.TabIndex = 9
        '
        'rbShowTransitions
        '
        Me.rbShowTransitions.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbShowTransitions.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.rbShowTransitions.BackgroundImage = My.Resources.Resources.switcher_trans_arrows
        Me.rbShowTransitions.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.rbShowTransitions.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbShowTransitions.Location = New System.Drawing.Point(69, 1)
        Me.rbShowTransitions.Margin = New System.Windows.Forms.Padding(0)
        Me.rbShowTransitions.Name = "rbShowTransitions"
        Me.rbShowTransitions.Size = New System.Drawing.Size(60, 18)
        Me.rbShowTransitions.TabIndex = 1
        Me.rbShowTransitions.UseVisualStyleBackColor = False
        '
        'rbShowSwitcher
        '
        Me.rbShowSwitcher.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbShowSwitcher.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.rbShowSwitcher.BackgroundImage = My.Resources.Resources.switch_camera
        Me.rbShowSwitcher.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.rbShowSwitcher.Checked = True
        Me.rbShowSwitcher.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbShowSwitcher.Location = New System.Drawing.Point(1, 1)
        Me.rbShowSwitcher.Margin = New System.Windows.Forms.Padding(0)
        Me.rbShowSwitcher.Name = "rbShowSwitcher"
        Me.rbShowSwitcher.Size = New System.Drawing.Size(60, 18)
        Me.rbShowSwitcher.TabIndex = 0
        Me.rbShowSwitcher.TabStop = True
        Me.rbShowSwitcher.UseVisualStyleBackColor = False
        '
        'pnlSwitcher_LogoBackground
        '
        Me.pnlSwitcher_LogoBackground.BackgroundImage = My.Resources.Resources.bratenex_banner
        Me.pnlSwitcher_LogoBackground.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pnlSwitcher_LogoBackground.Location = New System.Drawing.Point(0, 0)
        Me.pnlSwitcher_LogoBackground.Name = "pnlSwitcher_LogoBackground"
        Me.pnlSwitcher_LogoBackground.Size = New System.Drawing.Size(135, 500)
        Me.pnlSwitcher_LogoBackground.TabIndex = 11
        '
        'UcStatCrew2
        '
        Me.UcStatCrew2.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.UcStatCrew2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.UcStatCrew2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UcStatCrew2.LocalCopyName = "local2.xml"
        Me.UcStatCrew2.Location = New System.Drawing.Point(0, 152)
        Me.UcStatCrew2.Margin = New System.Windows.Forms.Padding(0)
        Me.UcStatCrew2.Name = "UcStatCrew2"
        Me.UcStatCrew2.RefreshTime = 0
        Me.UcStatCrew2.SelectedPlayer_Guest_HeadShotImagePath = ""
        Me.UcStatCrew2.SelectedPlayer_Home_HeadShotImagePath = ""
        Me.UcStatCrew2.ShowAsFullSize = True
        Me.UcStatCrew2.Size = New System.Drawing.Size(275, 68)
        Me.UcStatCrew2.TabIndex = 94
        Me.UcStatCrew2.TitleText = "XML-JSON Connection #2"
        Me.UcStatCrew2.Visible = False
        Me.UcStatCrew2.XMLSrcPath = ""
        Me.UcStatCrew2.XPathDefinitionFile = ""
        '
        'UcExternalData2
        '
        Me.UcExternalData2.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.UcExternalData2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.UcExternalData2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.UcExternalData2.ConsoleDataFields = Nothing
        Me.UcExternalData2.Location = New System.Drawing.Point(136, 0)
        Me.UcExternalData2.ManualOverrideDataFields = Nothing
        Me.UcExternalData2.Margin = New System.Windows.Forms.Padding(0)
        Me.UcExternalData2.Name = "UcExternalData2"
        Me.UcExternalData2.Size = New System.Drawing.Size(136, 42)
        Me.UcExternalData2.TabIndex = 92
        Me.UcExternalData2.TitleText = "Realtime Data #2"
        Me.UcExternalData2.Visible = False
        '
        'Uc_Audio1
        '
        Me.Uc_Audio1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Uc_Audio1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Uc_Audio1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Uc_Audio1.Location = New System.Drawing.Point(0, 220)
        Me.Uc_Audio1.Margin = New System.Windows.Forms.Padding(0)
        Me.Uc_Audio1.Name = "Uc_Audio1"
        Me.Uc_Audio1.Size = New System.Drawing.Size(275, 106)
        Me.Uc_Audio1.TabIndex = 91
        Me.Uc_Audio1.Visible = False
        '
        'UcStatCrew1
        '
        Me.UcStatCrew1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.UcStatCrew1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.UcStatCrew1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UcStatCrew1.LocalCopyName = "local.xml"
        Me.UcStatCrew1.Location = New System.Drawing.Point(0, 84)
        Me.UcStatCrew1.Margin = New System.Windows.Forms.Padding(0)
        Me.UcStatCrew1.Name = "UcStatCrew1"
        Me.UcStatCrew1.RefreshTime = 0
        Me.UcStatCrew1.SelectedPlayer_Guest_HeadShotImagePath = ""
        Me.UcStatCrew1.SelectedPlayer_Home_HeadShotImagePath = ""
        Me.UcStatCrew1.ShowAsFullSize = True
        Me.UcStatCrew1.Size = New System.Drawing.Size(275, 68)
        Me.UcStatCrew1.TabIndex = 89
        Me.UcStatCrew1.TitleText = "XML-JSON Connection #1"
        Me.UcStatCrew1.Visible = False
        Me.UcStatCrew1.XMLSrcPath = ""
        Me.UcStatCrew1.XPathDefinitionFile = ""
        '
        'UcExternalData1
        '
        Me.UcExternalData1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.UcExternalData1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.UcExternalData1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.UcExternalData1.ConsoleDataFields = Nothing
        Me.UcExternalData1.Location = New System.Drawing.Point(0, 0)
        Me.UcExternalData1.ManualOverrideDataFields = Nothing
        Me.UcExternalData1.Margin = New System.Windows.Forms.Padding(0)
        Me.UcExternalData1.Name = "UcExternalData1"
        Me.UcExternalData1.Size = New System.Drawing.Size(136, 42)
        Me.UcExternalData1.TabIndex = 88
        Me.UcExternalData1.TitleText = "Realtime Data #1"
        Me.UcExternalData1.Visible = False
        '
        'UcExternalCntrl_TCP1
        '
        Me.UcExternalCntrl_TCP1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.UcExternalCntrl_TCP1.Location = New System.Drawing.Point(15, 1019)
        Me.UcExternalCntrl_TCP1.MediaDir = ""
        Me.UcExternalCntrl_TCP1.Name = "UcExternalCntrl_TCP1"
        Me.UcExternalCntrl_TCP1.ServerListening = False
        Me.UcExternalCntrl_TCP1.Size = New System.Drawing.Size(157, 30)
        Me.UcExternalCntrl_TCP1.TabIndex = 90
        Me.UcExternalCntrl_TCP1.TCPPort = 0
        Me.UcExternalCntrl_TCP1.Visible = False
        '
        'UcRegKeyWatcher1
        '
        Me.UcRegKeyWatcher1.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.UcRegKeyWatcher1.Location = New System.Drawing.Point(857, 5482)
        Me.UcRegKeyWatcher1.Name = "UcRegKeyWatcher1"
        Me.UcRegKeyWatcher1.Running = False
        Me.UcRegKeyWatcher1.Size = New System.Drawing.Size(48, 196)
        Me.UcRegKeyWatcher1.TabIndex = 87
        Me.UcRegKeyWatcher1.Visible = False
        '
        'gboxTabSelect
        '
        Me.gboxTabSelect.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gboxTabSelect.BackgroundPanelImage = Nothing
        Me.gboxTabSelect.Controls.Add(Me.rbtnTab10)
        Me.gboxTabSelect.Controls.Add(Me.rbtnTab9)
        Me.gboxTabSelect.Controls.Add(Me.rbtnTab8)
        Me.gboxTabSelect.Controls.Add(Me.rbtnTab7)
        Me.gboxTabSelect.Controls.Add(Me.rbtnTab6)
        Me.gboxTabSelect.Controls.Add(Me.rbtnTab5)
        Me.gboxTabSelect.Controls.Add(Me.rbtnTab4)
        Me.gboxTabSelect.Controls.Add(Me.rbtnTab3)
        Me.gboxTabSelect.Controls.Add(Me.rbtnTab2)
        Me.gboxTabSelect.Controls.Add(Me.rbtnTab1)
        Me.gboxTabSelect.DrawGroupBorder = True
        Me.gboxTabSelect.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.gboxTabSelect.Font = New System.Drawing.Font("Arial", 12.0!)
        Me.gboxTabSelect.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gboxTabSelect.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gboxTabSelect.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gboxTabSelect.Location = New System.Drawing.Point(2, 379)
        Me.gboxTabSelect.Margin = New System.Windows.Forms.Padding(0)
        Me.gboxTabSelect.Name = "gboxTabSelect"
        Me.gboxTabSelect.Padding = New System.Windows.Forms.Padding(0)
        Me.gboxTabSelect.Size = New System.Drawing.Size(1130, 40)
        Me.gboxTabSelect.TabIndex = 64
        Me.gboxTabSelect.TabStop = False
        Me.gboxTabSelect.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gboxTabSelect.TextBorderColor = System.Drawing.Color.Black
        '
        'rbtnTab10
        '
        Me.rbtnTab10.AllowDrop = True
        Me.rbtnTab10.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbtnTab10.BackColor = System.Drawing.Color.DimGray
        Me.rbtnTab10.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.rbtnTab10.ContextMenuStrip = Me.cmsBtnPageName
        Me.rbtnTab10.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.rbtnTab10.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(175, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.rbtnTab10.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.rbtnTab10.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.rbtnTab10.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbtnTab10.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.rbtnTab10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.rbtnTab10.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rbtnTab10.Location = New System.Drawing.Point(941, 4)
        Me.rbtnTab10.Name = "rbtnTab10"
        Me.rbtnTab10.Size = New System.Drawing.Size(75, 30)
        Me.rbtnTab10.TabIndex = 9
        Me.rbtnTab10.Tag = "10"
        Me.rbtnTab10.Text = "Page10"
        Me.rbtnTab10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rbtnTab10.UseVisualStyleBackColor = False
        '
        'rbtnTab9
        '
        Me.rbtnTab9.AllowDrop = True
        Me.rbtnTab9.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbtnTab9.BackColor = System.Drawing.Color.DimGray
        Me.rbtnTab9.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.rbtnTab9.ContextMenuStrip = Me.cmsBtnPageName
        Me.rbtnTab9.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.rbtnTab9.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(175, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.rbtnTab9.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.rbtnTab9.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.rbtnTab9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbtnTab9.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.rbtnTab9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.rbtnTab9.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rbtnTab9.Location = New System.Drawing.Point(857, 4)
        Me.rbtnTab9.Name = "rbtnTab9"
        Me.rbtnTab9.Size = New System.Drawing.Size(75, 30)
        Me.rbtnTab9.TabIndex = 8
        Me.rbtnTab9.Tag = "9"
        Me.rbtnTab9.Text = "Page9"
        Me.rbtnTab9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rbtnTab9.UseVisualStyleBackColor = False
        '
        'rbtnTab8
        '
        Me.rbtnTab8.AllowDrop = True
        Me.rbtnTab8.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbtnTab8.BackColor = System.Drawing.Color.DimGray
        Me.rbtnTab8.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.rbtnTab8.ContextMenuStrip = Me.cmsBtnPageName
        Me.rbtnTab8.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.rbtnTab8.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(175, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.rbtnTab8.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.rbtnTab8.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.rbtnTab8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbtnTab8.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.rbtnTab8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.rbtnTab8.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rbtnTab8.Location = New System.Drawing.Point(773, 4)
        Me.rbtnTab8.Name = "rbtnTab8"
        Me.rbtnTab8.Size = New System.Drawing.Size(75, 30)
        Me.rbtnTab8.TabIndex = 7
        Me.rbtnTab8.Tag = "8"
        Me.rbtnTab8.Text = "Page8"
        Me.rbtnTab8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rbtnTab8.UseVisualStyleBackColor = False
        '
        'rbtnTab7
        '
        Me.rbtnTab7.AllowDrop = True
        Me.rbtnTab7.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbtnTab7.BackColor = System.Drawing.Color.DimGray
        Me.rbtnTab7.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.rbtnTab7.ContextMenuStrip = Me.cmsBtnPageName
        Me.rbtnTab7.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.rbtnTab7.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(175, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.rbtnTab7.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.rbtnTab7.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.rbtnTab7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbtnTab7.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.rbtnTab7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.rbtnTab7.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rbtnTab7.Location = New System.Drawing.Point(689, 4)
        Me.rbtnTab7.Name = "rbtnTab7"
        Me.rbtnTab7.Size = New System.Drawing.Size(75, 30)
        Me.rbtnTab7.TabIndex = 6
        Me.rbtnTab7.Tag = "7"
        Me.rbtnTab7.Text = "Page7"
        Me.rbtnTab7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rbtnTab7.UseVisualStyleBackColor = False
        '
        'rbtnTab6
        '
        Me.rbtnTab6.AllowDrop = True
        Me.rbtnTab6.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbtnTab6.BackColor = System.Drawing.Color.DimGray
        Me.rbtnTab6.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.rbtnTab6.ContextMenuStrip = Me.cmsBtnPageName
        Me.rbtnTab6.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.rbtnTab6.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(175, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.rbtnTab6.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.rbtnTab6.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.rbtnTab6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbtnTab6.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.rbtnTab6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.rbtnTab6.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rbtnTab6.Location = New System.Drawing.Point(605, 4)
        Me.rbtnTab6.Name = "rbtnTab6"
        Me.rbtnTab6.Size = New System.Drawing.Size(75, 30)
        Me.rbtnTab6.TabIndex = 5
        Me.rbtnTab6.Tag = "6"
        Me.rbtnTab6.Text = "Page6"
        Me.rbtnTab6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rbtnTab6.UseVisualStyleBackColor = False
        '
        'rbtnTab5
        '
        Me.rbtnTab5.AllowDrop = True
        Me.rbtnTab5.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbtnTab5.BackColor = System.Drawing.Color.DimGray
        Me.rbtnTab5.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.rbtnTab5.ContextMenuStrip = Me.cmsBtnPageName
        Me.rbtnTab5.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.rbtnTab5.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(175, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.rbtnTab5.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.rbtnTab5.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.rbtnTab5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbtnTab5.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.rbtnTab5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.rbtnTab5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rbtnTab5.Location = New System.Drawing.Point(521, 4)
        Me.rbtnTab5.Name = "rbtnTab5"
        Me.rbtnTab5.Size = New System.Drawing.Size(75, 30)
        Me.rbtnTab5.TabIndex = 4
        Me.rbtnTab5.Tag = "5"
        Me.rbtnTab5.Text = "Page5"
        Me.rbtnTab5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rbtnTab5.UseVisualStyleBackColor = False
        '
        'rbtnTab4
        '
        Me.rbtnTab4.AllowDrop = True
        Me.rbtnTab4.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbtnTab4.BackColor = System.Drawing.Color.DimGray
        Me.rbtnTab4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.rbtnTab4.ContextMenuStrip = Me.cmsBtnPageName
        Me.rbtnTab4.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.rbtnTab4.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(175, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.rbtnTab4.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.rbtnTab4.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.rbtnTab4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbtnTab4.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.rbtnTab4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.rbtnTab4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rbtnTab4.Location = New System.Drawing.Point(437, 4)
        Me.rbtnTab4.Name = "rbtnTab4"
        Me.rbtnTab4.Size = New System.Drawing.Size(75, 30)
        Me.rbtnTab4.TabIndex = 3
        Me.rbtnTab4.Tag = "4"
        Me.rbtnTab4.Text = "Page4"
        Me.rbtnTab4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rbtnTab4.UseVisualStyleBackColor = False
        '
        'rbtnTab3
        '
        Me.rbtnTab3.AllowDrop = True
        Me.rbtnTab3.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbtnTab3.BackColor = System.Drawing.Color.DimGray
        Me.rbtnTab3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.rbtnTab3.ContextMenuStrip = Me.cmsBtnPageName
        Me.rbtnTab3.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.rbtnTab3.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(175, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.rbtnTab3.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.rbtnTab3.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.rbtnTab3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbtnTab3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.rbtnTab3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.rbtnTab3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rbtnTab3.Location = New System.Drawing.Point(353, 4)
        Me.rbtnTab3.Name = "rbtnTab3"
        Me.rbtnTab3.Size = New System.Drawing.Size(75, 30)
        Me.rbtnTab3.TabIndex = 2
        Me.rbtnTab3.Tag = "3"
        Me.rbtnTab3.Text = "Page3"
        Me.rbtnTab3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rbtnTab3.UseVisualStyleBackColor = False
        '
        'rbtnTab2
        '
        Me.rbtnTab2.AllowDrop = True
        Me.rbtnTab2.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbtnTab2.BackColor = System.Drawing.Color.DimGray
        Me.rbtnTab2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.rbtnTab2.ContextMenuStrip = Me.cmsBtnPageName
        Me.rbtnTab2.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.rbtnTab2.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(175, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.rbtnTab2.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.rbtnTab2.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.rbtnTab2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbtnTab2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.rbtnTab2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.rbtnTab2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rbtnTab2.Location = New System.Drawing.Point(269, 4)
        Me.rbtnTab2.Name = "rbtnTab2"
        Me.rbtnTab2.Size = New System.Drawing.Size(75, 30)
        Me.rbtnTab2.TabIndex = 1
        Me.rbtnTab2.Tag = "2"
        Me.rbtnTab2.Text = "Page2"
        Me.rbtnTab2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rbtnTab2.UseVisualStyleBackColor = False
        '
        'rbtnTab1
        '
        Me.rbtnTab1.AllowDrop = True
        Me.rbtnTab1.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbtnTab1.BackColor = System.Drawing.Color.DimGray
        Me.rbtnTab1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.rbtnTab1.Checked = True
        Me.rbtnTab1.ContextMenuStrip = Me.cmsBtnPageName
        Me.rbtnTab1.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.rbtnTab1.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(175, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.rbtnTab1.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.rbtnTab1.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.rbtnTab1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.rbtnTab1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.rbtnTab1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.rbtnTab1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rbtnTab1.Location = New System.Drawing.Point(185, 4)
        Me.rbtnTab1.Name = "rbtnTab1"
        Me.rbtnTab1.Size = New System.Drawing.Size(75, 30)
        Me.rbtnTab1.TabIndex = 0
        Me.rbtnTab1.TabStop = True
        Me.rbtnTab1.Tag = "1"
        Me.rbtnTab1.Text = "Page1"
        Me.rbtnTab1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rbtnTab1.UseVisualStyleBackColor = False
        '
        'flpUcPlayControls
        '
        Me.flpUcPlayControls.BackColor = System.Drawing.Color.Transparent
        Me.flpUcPlayControls.Location = New System.Drawing.Point(74, 32)
        Me.flpUcPlayControls.Margin = New System.Windows.Forms.Padding(0)
        Me.flpUcPlayControls.Name = "flpUcPlayControls"
        Me.flpUcPlayControls.Size = New System.Drawing.Size(272, 338)
        Me.flpUcPlayControls.TabIndex = 101
        '
        'flpDataAndAudio
        '
        Me.flpDataAndAudio.BackColor = System.Drawing.Color.Transparent
        Me.flpDataAndAudio.Controls.Add(Me.UcExternalData1)
        Me.flpDataAndAudio.Controls.Add(Me.UcExternalData2)
        Me.flpDataAndAudio.Controls.Add(Me.UcExternalData3)
        Me.flpDataAndAudio.Controls.Add(Me.UcExternalData4)
        Me.flpDataAndAudio.Controls.Add(Me.UcStatCrew1)
        Me.flpDataAndAudio.Controls.Add(Me.UcStatCrew2)
        Me.flpDataAndAudio.Controls.Add(Me.Uc_Audio1)
        Me.flpDataAndAudio.Location = New System.Drawing.Point(988, 26)
        Me.flpDataAndAudio.Name = "flpDataAndAudio"
        Me.flpDataAndAudio.Size = New System.Drawing.Size(275, 338)
        Me.flpDataAndAudio.TabIndex = 102
        '
        'UcExternalData3
        '
        Me.UcExternalData3.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.UcExternalData3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.UcExternalData3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.UcExternalData3.ConsoleDataFields = Nothing
        Me.UcExternalData3.Location = New System.Drawing.Point(0, 42)
        Me.UcExternalData3.ManualOverrideDataFields = Nothing
        Me.UcExternalData3.Margin = New System.Windows.Forms.Padding(0)
        Me.UcExternalData3.Name = "UcExternalData3"
        Me.UcExternalData3.Size = New System.Drawing.Size(136, 42)
        Me.UcExternalData3.TabIndex = 95
        Me.UcExternalData3.TitleText = "Realtime Data #3"
        Me.UcExternalData3.Visible = False
        '
        'UcExternalData4
        '
        Me.UcExternalData4.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.UcExternalData4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.UcExternalData4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.UcExternalData4.ConsoleDataFields = Nothing
        Me.UcExternalData4.Location = New System.Drawing.Point(136, 42)
        Me.UcExternalData4.ManualOverrideDataFields = Nothing
        Me.UcExternalData4.Margin = New System.Windows.Forms.Padding(0)
        Me.UcExternalData4.Name = "UcExternalData4"
        Me.UcExternalData4.Size = New System.Drawing.Size(136, 42)
        Me.UcExternalData4.TabIndex = 96
        Me.UcExternalData4.TitleText = "Realtime Data #4"
        Me.UcExternalData4.Visible = False
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Panel1.Location = New System.Drawing.Point(57, 494)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(20, 20)
        Me.Panel1.TabIndex = 103
        '
        'Panel2
        '
        Me.Panel2.AutoScroll = True
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Panel2.Location = New System.Drawing.Point(83, 494)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(20, 20)
        Me.Panel2.TabIndex = 104
        '
        'Panel3
        '
        Me.Panel3.AutoScroll = True
        Me.Panel3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Panel3.Location = New System.Drawing.Point(109, 494)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(20, 20)
        Me.Panel3.TabIndex = 105
        '
        'Panel4
        '
        Me.Panel4.AutoScroll = True
        Me.Panel4.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Panel4.Location = New System.Drawing.Point(135, 494)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(20, 20)
        Me.Panel4.TabIndex = 106
        '
        'Panel5
        '
        Me.Panel5.AutoScroll = True
        Me.Panel5.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Panel5.Location = New System.Drawing.Point(161, 494)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(20, 20)
        Me.Panel5.TabIndex = 107
        '
        'Panel6
        '
        Me.Panel6.AutoScroll = True
        Me.Panel6.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Panel6.Location = New System.Drawing.Point(57, 524)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(20, 20)
        Me.Panel6.TabIndex = 112
        '
        'Panel7
        '
        Me.Panel7.AutoScroll = True
        Me.Panel7.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Panel7.Location = New System.Drawing.Point(83, 524)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(20, 20)
        Me.Panel7.TabIndex = 111
        '
        'Panel8
        '
        Me.Panel8.AutoScroll = True
        Me.Panel8.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Panel8.Location = New System.Drawing.Point(109, 524)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(20, 20)
        Me.Panel8.TabIndex = 110
        '
        'Panel9
        '
        Me.Panel9.AutoScroll = True
        Me.Panel9.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Panel9.Location = New System.Drawing.Point(135, 524)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(20, 20)
        Me.Panel9.TabIndex = 109
        '
        'Panel10
        '
        Me.Panel10.AutoScroll = True
        Me.Panel10.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Panel10.Location = New System.Drawing.Point(161, 524)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(20, 20)
        Me.Panel10.TabIndex = 108
        '
        'UcStopAll1
        '
        Me.UcStopAll1.BackColor = System.Drawing.Color.Transparent
        Me.UcStopAll1.Location = New System.Drawing.Point(0, 32)
        Me.UcStopAll1.Name = "UcStopAll1"
        Me.UcStopAll1.Size = New System.Drawing.Size(71, 338)
        Me.UcStopAll1.TabIndex = 113
        '
        'gbxTrash
        '
        Me.gbxTrash.BackgroundPanelImage = Nothing
        Me.gbxTrash.Controls.Add(Me.chkTrashPermanent)
        Me.gbxTrash.Controls.Add(Me.picTrash)
        Me.gbxTrash.DrawGroupBorder = True
        Me.gbxTrash.GroupBorderColor = System.Drawing.Color.DimGray
        Me.gbxTrash.GroupPanelColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.gbxTrash.GroupPanelShape = IxmeVik.myGroupbox.PanelType.Squared
        Me.gbxTrash.Location = New System.Drawing.Point(280, 448)
        Me.gbxTrash.Name = "gbxTrash"
        Me.gbxTrash.Size = New System.Drawing.Size(135, 100)
        Me.gbxTrash.TabIndex = 114
        Me.gbxTrash.TabStop = False
        Me.gbxTrash.Text = "Trash - CTRL+Drag"
        Me.gbxTrash.TextBackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.gbxTrash.TextBorderColor = System.Drawing.Color.Black
        '
        'chkTrashPermanent
        '
        Me.chkTrashPermanent.AutoSize = True
        Me.chkTrashPermanent.Location = New System.Drawing.Point(7, 76)
        Me.chkTrashPermanent.Name = "chkTrashPermanent"
        Me.chkTrashPermanent.Size = New System.Drawing.Size(126, 18)
        Me.chkTrashPermanent.TabIndex = 1
        Me.chkTrashPermanent.Text = "Delete From Library?"
        Me.chkTrashPermanent.UseVisualStyleBackColor = True
        '
        'picTrash
        '
        Me.picTrash.AllowDrop = True
        Me.picTrash.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.picTrash.BackgroundImage = My.Resources.Resources.trash_48_closed
        Me.picTrash.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.picTrash.Location = New System.Drawing.Point(43, 20)
        Me.picTrash.Name = "picTrash"
        Me.picTrash.Size = New System.Drawing.Size(48, 48)
        Me.picTrash.TabIndex = 0
        Me.picTrash.TabStop = False
        '
        'frmUI
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.BackgroundImage = My.Resources.Resources.bg_subtle_carbon
        Me.ClientSize = New System.Drawing.Size(1264, 1061)
        Me.Controls.Add(Me.gbxTrash)
        Me.Controls.Add(Me.UcStopAll1)
        Me.Controls.Add(Me.Panel6)
        Me.Controls.Add(Me.Panel7)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.Panel8)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel9)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel10)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.pnlSwitcher_Container)
        Me.Controls.Add(Me.flpDataAndAudio)
        Me.Controls.Add(Me.flpUcPlayControls)
        Me.Controls.Add(Me.UcButtonScheduler1)
        Me.Controls.Add(Me.mvp)
        Me.Controls.Add(Me.UcPerformance1)
        Me.Controls.Add(Me.UcExternalCntrl_TCP2)
        Me.Controls.Add(Me.UcExternalCntrl_TCP1)
        Me.Controls.Add(Me.UcRegKeyWatcher1)
        Me.Controls.Add(Me.gboxTabSelect)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUI"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.cmsBtnPageName.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ContextMenuStrip1.PerformLayout()
        CType(Me.mvp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSwitcher_Container.ResumeLayout(False)
        Me.pnlSwitcher_PreviewWindows.ResumeLayout(False)
        Me.gbxInput1.ResumeLayout(False)
        Me.gbxInput2.ResumeLayout(False)
        Me.gbxInput3.ResumeLayout(False)
        Me.gbxInput4.ResumeLayout(False)
        Me.gbxInputMisc.ResumeLayout(False)
        CType(Me.picInput_Misc_CLR, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picInput_Misc_BLK, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSwitcher_Transitions.ResumeLayout(False)
        Me.pnlSwitcher_Trans_Swap.ResumeLayout(False)
        Me.gboxTabSelect.ResumeLayout(False)
        Me.flpDataAndAudio.ResumeLayout(False)
        Me.gbxTrash.ResumeLayout(False)
        Me.gbxTrash.PerformLayout()
        CType(Me.picTrash, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
