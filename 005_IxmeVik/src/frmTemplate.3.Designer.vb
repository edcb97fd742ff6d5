Partial Class frmTemplate
    Inherits System.Windows.Forms.Form

    Friend WithEvents lstGfxObjs As System.Windows.Forms.ListBox
    Friend WithEvents cbox_Data1 As System.Windows.Forms.ComboBox
End Class
