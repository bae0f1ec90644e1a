' Windows form declaring a single command field whose events it can handle.
Partial Public Class FrmReportStyle1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' WithEvents lets methods bind to this command's events through Handles clauses.
    ''' </summary>
    Friend WithEvents cmdCopyID As C1.Win.C1Command.C1Command
#End Region

End Class
