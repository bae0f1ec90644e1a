Partial Class frmBasicItemPublicSel
    Inherits System.Windows.Forms.Form

End Class
