Partial Class frmUI
    Inherits System.Windows.Forms.Form

End Class
