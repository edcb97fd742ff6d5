Partial Class frmUI
    Inherits System.Windows.Forms.Form

    Friend WithEvents ShutDownSystemToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents OpenDisplayPropertiesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EnableShellReplacementToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents tsCreateAudioPlaylist As ToolStripMenuItem
    Friend WithEvents tsCreateGfxPlaylist As ToolStripMenuItem
    Friend WithEvents UcRegKeyWatcher1 As ucRegKeyWatcher
    Friend WithEvents tsImportImage As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents txtImport As ToolStripTextBox
    Friend WithEvents tsImportVideo As ToolStripMenuItem
    Friend WithEvents tsImportAudio As ToolStripMenuItem
    Friend WithEvents txtFromExisting As ToolStripTextBox
    Friend WithEvents tsExistImage As ToolStripMenuItem
    Friend WithEvents tsExistVideo As ToolStripMenuItem
    Friend WithEvents tsExistAudio As ToolStripMenuItem
    Friend WithEvents tsExistOverlay As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents txtCreateNew As ToolStripTextBox
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents txtEditExisting As ToolStripTextBox
    Friend WithEvents UcExternalData1 As ucExternalData
    Friend WithEvents Uc_Audio1 As uc_Audio
    Friend WithEvents UcExternalCntrl_TCP1 As ucExternalCntrl_TCP

    Friend WithEvents UcStatCrew1 As ucStatCrew
    Friend WithEvents SDIPlayoutConfigurationToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents tsDownloadSceneDeck As ToolStripMenuItem
    Friend WithEvents OpenLogFileToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents HeadshotEditorToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditHomeHeadshotsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EditVisitorHeadshotsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents UcExternalData2 As ucExternalData
End Class
