Partial Class frmTemplate
    Inherits System.Windows.Forms.Form

    Friend WithEvents cbox_Data2 As System.Windows.Forms.ComboBox
End Class
