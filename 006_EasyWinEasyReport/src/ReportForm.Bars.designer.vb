Partial Public Class ReportForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents cmdPreview As C1.Win.C1Command.C1Command
    Friend WithEvents cmdPrint As C1.Win.C1Command.C1Command
    Friend WithEvents cmdClose As C1.Win.C1Command.C1Command
    Friend WithEvents CmdSearch As C1.Win.C1Command.C1Command
    Friend WithEvents cmdRefresh As C1.Win.C1Command.C1Command
    Friend WithEvents cmdShowTree As C1.Win.C1Command.C1Command
    Friend WithEvents cmdViewMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents mniLevelGroup As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdLevelGroup As C1.Win.C1Command.C1Command
    Friend WithEvents mniView_Sep1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdSepView_1 As C1.Win.C1Command.C1Command
    Friend WithEvents mniSearch As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink12 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdFilterRow As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink10 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdLocate As C1.Win.C1Command.C1Command
    Friend WithEvents mniRefresh As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink17 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdFilterExpandMenu As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents C1CommandLink5 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdOpenData As C1.Win.C1Command.C1Command
    Friend WithEvents SepRelReportMenu As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdSepRelReportMenu As C1.Win.C1Command.C1Command
    Friend WithEvents mniShowTree As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdShowChart As C1.Win.C1Command.C1Command
    Friend WithEvents mniShowToolbar As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdShowToolbar As C1.Win.C1Command.C1Command
    Friend WithEvents mniShowStatusBar As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdShowStatusBar As C1.Win.C1Command.C1Command
    Friend WithEvents cmdFileMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents mniPreview As C1.Win.C1Command.C1CommandLink
    Friend WithEvents mniPrint As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdExportGrid As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink15 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdSaveChart As C1.Win.C1Command.C1Command
    Friend WithEvents mniClose As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdOptionMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents mniGridSet As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdGridSet As C1.Win.C1Command.C1Command
    Friend WithEvents cmdGridSetMenu As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents C1CommandLink4 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdChartSet As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink13 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdSubtotalFieldSet As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink18 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdSumSelectionNum As C1.Win.C1Command.C1Command
    Friend WithEvents cmdHelpMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents mniHelp As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdHelp As C1.Win.C1Command.C1Command
#End Region


End Class
