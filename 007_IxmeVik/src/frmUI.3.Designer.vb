Partial Class frmUI
    Inherits System.Windows.Forms.Form

    Friend WithEvents tsCreateGfxPlaylist As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents UcRegKeyWatcher1 As ucRegKeyWatcher
    Friend WithEvents tsImportImage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents txtImport As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents tsImportVideo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsImportAudio As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtFromExisting As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents tsExistImage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsExistVideo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsExistAudio As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsExistOverlay As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents txtCreateNew As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents txtEditExisting As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents UcExternalData1 As ucExternalData
    Friend WithEvents Uc_Audio1 As uc_Audio
    Friend WithEvents UcExternalCntrl_TCP1 As ucExternalCntrl_TCP
    Friend WithEvents UcStatCrew1 As ucStatCrew
    Friend WithEvents SDIPlayoutConfigurationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsDownloadSceneDeck As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenLogFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HeadshotEditorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditHomeHeadshotsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditVisitorHeadshotsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UcExternalData2 As ucExternalData
    Friend WithEvents tmrMouseHide As System.Windows.Forms.Timer
    Friend WithEvents tsEditTargetSurface As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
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

End Class
