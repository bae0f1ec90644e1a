Option Strict Off
Option Explicit On
Imports C1.Win.C1Command
Partial Public Class BaseManagerForm
    Inherits System.Windows.Forms.Form

#Region "子项菜单管理--左边(Left), 右边(Right)"
    Friend WithEvents mniDisable As C1CommandLink
    Friend WithEvents mniUnDisable As C1CommandLink
    Friend WithEvents cmdRefresh As C1Command
    Friend WithEvents cmdOption As C1Command
    Friend WithEvents mniHelp As C1CommandLink
    Friend WithEvents mniOption As C1CommandLink
    Friend WithEvents mniGridSet As C1CommandLink
    Friend WithEvents cmdGridSet As C1Command
    Friend WithEvents cmdHelp As C1Command
    Friend WithEvents mniAbout As C1CommandLink
    Friend WithEvents cmdAbout As C1Command
    Friend WithEvents C1CommandDock1 As C1CommandDock
    Friend WithEvents C1ToolBar1 As C1ToolBar
    Friend WithEvents C1ContextMenu1 As C1ContextMenu
    Friend WithEvents tlbPreview As C1CommandLink
    Friend WithEvents tlbPrint As C1CommandLink
    Friend WithEvents tlbRefresh As C1CommandLink
    Friend WithEvents tlbManager As C1CommandLink
    Friend WithEvents tlbNew As C1CommandLink
    Friend WithEvents tlbEdit As C1CommandLink
    Friend WithEvents tlbDelete As C1CommandLink
    Friend WithEvents tlbGridSet As C1CommandLink
    Friend WithEvents tlbExit As C1CommandLink
    Friend WithEvents PanelLeft As System.Windows.Forms.Panel
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents lblLeft As System.Windows.Forms.Label
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents PanelRight As System.Windows.Forms.Panel
    Friend WithEvents lblRight As System.Windows.Forms.Label
    Friend WithEvents Grid As EasyGrid
#End Region

#Region "菜单--页面查找"
    Friend WithEvents mniFind As C1CommandLink
    Friend WithEvents cmdFind As C1Command
    Friend WithEvents tlbFind As C1CommandLink
#End Region

    Friend WithEvents mniRefresh As C1CommandLink
    '右边 菜单
    Friend WithEvents mniManager2 As C1CommandLink
    Friend WithEvents mniNew2 As C1CommandLink
    Friend WithEvents mniEdit2 As C1CommandLink
    Friend WithEvents mniDelete2 As C1CommandLink
    '窗体 工具条
    Friend WithEvents mniDisable2 As C1CommandLink
    Friend WithEvents cmdDisable2 As C1Command
    Friend WithEvents mniUnDisable2 As C1CommandLink
    Friend WithEvents cmdUnDisable2 As C1Command
    Friend WithEvents cmdEdit2 As C1Command
    Friend WithEvents cmdDelete2 As C1Command
    Friend WithEvents cmdManager2 As C1Command
    Friend WithEvents cmdNew2 As C1Command
    Friend WithEvents cmdCheck As C1Command
    Friend WithEvents cmdUnCheck As C1Command
    Friend WithEvents mniCheck As C1CommandLink
    Friend WithEvents mniUnCheck As C1CommandLink
    Friend WithEvents mniCheck2 As C1CommandLink
    Friend WithEvents mniUnCheck2 As C1CommandLink
    Friend WithEvents cmdCheck2 As C1Command
    Friend WithEvents cmdUnCheck2 As C1Command
    Friend WithEvents C1CommandLink1 As C1CommandLink
End Class
