Partial Class frmUI
    Inherits System.Windows.Forms.Form

    Friend WithEvents tmr1SecondHeatbeat As System.Windows.Forms.Timer
    Friend WithEvents tsEditTargetSurface As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsCreateRemote As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsHotKeysViewer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelectActiveHomePlayerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelectActiveVisitorPlayerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowHideClipPropertyIconsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsExistPlaylist As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsProperties As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetFRToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsAdjustBrightnessAndColor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsEditDaytimeProfile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsEditNighttimeProfile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsApplyDaytimeProfile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsApplyNighttimeProfile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsExistingExtrnalCmd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmOpenWebInterface As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmPublish As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsSetToBlack As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsEditLinkProp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsEditExternalCMD As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsAddSubscription As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UcStatCrew2 As ucStatCrew
    Friend WithEvents AdminLoginToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsEditDescription As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsEditRemoteBtn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreateNewContentFolderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlInput1_Preview As System.Windows.Forms.Panel
    Friend WithEvents gbxInput1 As myGroupbox
    Friend WithEvents pnlSwitcher_Container As clsMySidePanel
    Friend WithEvents gbxInput4 As myGroupbox
    Friend WithEvents pnlInput4_Preview As System.Windows.Forms.Panel
    Friend WithEvents gbxInput3 As myGroupbox
    Friend WithEvents pnlInput3_Preview As System.Windows.Forms.Panel
    Friend WithEvents gbxInput2 As myGroupbox
    Friend WithEvents pnlInput2_Preview As System.Windows.Forms.Panel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents tmrGetPreviewVideoFormat As System.Windows.Forms.Timer
    Friend WithEvents tmrMouseHide As System.Windows.Forms.Timer
    Friend WithEvents gbxInputMisc As myGroupbox
    Friend WithEvents picInput_Misc_CLR As System.Windows.Forms.PictureBox
End Class
