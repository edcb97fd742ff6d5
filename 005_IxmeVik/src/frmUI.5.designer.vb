Partial Class frmUI
    Inherits System.Windows.Forms.Form

    Friend WithEvents picInput_Misc_BLK As System.Windows.Forms.PictureBox
    Friend WithEvents UcExternalCntrl_TCP2 As IxmeVik.ucExternalCntrl_TCP
    Friend WithEvents pnlSwitcher_Transitions As System.Windows.Forms.Panel
    Friend WithEvents rbTrans_Cut As System.Windows.Forms.RadioButton
    Friend WithEvents pnlSwitcher_Trans_Swap As System.Windows.Forms.Panel
    Friend WithEvents rbShowTransitions As System.Windows.Forms.RadioButton
    Friend WithEvents rbShowSwitcher As System.Windows.Forms.RadioButton
    Friend WithEvents rbTrans_Fade As System.Windows.Forms.RadioButton
    Friend WithEvents rbTrans_WipeLeft As System.Windows.Forms.RadioButton
    Friend WithEvents rbTrans_WipeDown As System.Windows.Forms.RadioButton
    Friend WithEvents rbTrans_WipeRight As System.Windows.Forms.RadioButton
    Friend WithEvents rbTrans_WipeUp As System.Windows.Forms.RadioButton
    Friend WithEvents UcPerformance1 As IxmeVik.ucPerformance
    Friend WithEvents mvp As Axmvplay25Lib.Axmvplay25
    Friend WithEvents EndUserLicenseAgreementToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UcButtonScheduler1 As IxmeVik.ucButtonScheduler
    Friend WithEvents tsScheduleButton As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsCreateExternalCommand As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsCreateExt_NetworkCommand As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsCreateExt_Process As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsEditStartProcess As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents flpUcPlayControls As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents flpDataAndAudio As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents pnlSwitcher_PreviewWindows As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents pnlSwitcher_LogoBackground As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Panel2 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Panel3 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Panel4 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Panel5 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Panel6 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Panel7 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Panel8 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Panel9 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Panel10 As System.Windows.Forms.FlowLayoutPanel
End Class
