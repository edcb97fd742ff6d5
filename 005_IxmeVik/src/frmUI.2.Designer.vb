Partial Class frmUI
    Inherits System.Windows.Forms.Form

    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents SettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PlayerWindowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsCreateOverlayGraphic As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveButtonsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SveFleDiag As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenButtonPageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents gboxTabSelect As IxmeVik.myGroupbox
    Friend WithEvents tsEditClear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents rbtnTab1 As IxmeVik.cSmoothRadioButton
    Friend WithEvents rbtnTab2 As IxmeVik.cSmoothRadioButton
    Friend WithEvents rbtnTab3 As IxmeVik.cSmoothRadioButton
    Friend WithEvents rbtnTab4 As IxmeVik.cSmoothRadioButton
    Friend WithEvents rbtnTab5 As IxmeVik.cSmoothRadioButton
    Friend WithEvents rbtnTab6 As IxmeVik.cSmoothRadioButton
    Friend WithEvents rbtnTab7 As IxmeVik.cSmoothRadioButton
    Friend WithEvents rbtnTab8 As IxmeVik.cSmoothRadioButton
    Friend WithEvents rbtnTab9 As IxmeVik.cSmoothRadioButton
    Friend WithEvents rbtnTab10 As IxmeVik.cSmoothRadioButton
    Friend WithEvents tsEditOverlay As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmsBtnPageName As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RenameToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExternalDataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SystemSettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsCreateLink As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsEditClearLinked As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveButtonPageAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VisitObraViaWebsiteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsCreateVidImgPlaylist As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsEditPlaylist As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewButtonPageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsEditCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsEditCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsEditPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsEditAdd2Link As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StartExplorerToolStripMenuItem As ToolStripMenuItem
End Class
