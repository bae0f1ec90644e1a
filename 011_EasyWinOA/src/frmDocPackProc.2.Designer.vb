Partial Class frmDocPackProc
    Inherits System.Windows.Forms.Form

End Class
