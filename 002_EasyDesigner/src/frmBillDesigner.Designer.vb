<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBillDesigner
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.tbEdit = New C1.Win.C1Command.C1ToolBar
        Me.tbAlign = New C1.Win.C1Command.C1ToolBar
        Me.tbObjects = New C1.Win.C1Command.C1ToolBar
        Me.Page = New Easy.Win.Input.Panel
        Me.cmdSave = NewCommand("cmdSave", "保存", System.Windows.Forms.Shortcut.CtrlS)
        Me.cmdUnDo = NewCommand("cmdUnDo", "撤消", System.Windows.Forms.Shortcut.CtrlZ)
        Me.cmdReDo = NewCommand("cmdReDo", "重做", System.Windows.Forms.Shortcut.CtrlY)
        Me.cmdCut = NewCommand("cmdCut", "剪切", System.Windows.Forms.Shortcut.CtrlX)
        Me.cmdCopy = NewCommand("cmdCopy", "复制", System.Windows.Forms.Shortcut.CtrlC)
        Me.cmdPaste = NewCommand("cmdPaste", "粘贴", System.Windows.Forms.Shortcut.CtrlV)
        Me.cmdDelObj = NewCommand("cmdDelObj", "删除", System.Windows.Forms.Shortcut.None)
        Me.cmdSelectAll = NewCommand("cmdSelectAll", "全选", System.Windows.Forms.Shortcut.CtrlA)
        Me.cmdLock = NewCommand("cmdLock", "锁定", System.Windows.Forms.Shortcut.None)
        Me.cmdProperty = NewCommand("cmdProperty", "属性", System.Windows.Forms.Shortcut.F4)
        Me.cmdBuilder = NewCommand("cmdBuilder", "生成对象", System.Windows.Forms.Shortcut.None)
        Me.cmdViewSQL = NewCommand("cmdViewSQL", "查看SQL", System.Windows.Forms.Shortcut.None)
        Me.cmdCommandMgr = NewCommand("cmdCommandMgr", "附加命令", System.Windows.Forms.Shortcut.None)
        Me.cmdAlignLeft = NewCommand("cmdAlignLeft", "左对齐", System.Windows.Forms.Shortcut.None)
        Me.cmdAlignRight = NewCommand("cmdAlignRight", "右对齐", System.Windows.Forms.Shortcut.None)
        Me.cmdAlignTop = NewCommand("cmdAlignTop", "顶端对齐", System.Windows.Forms.Shortcut.None)
        Me.cmdAlignBottom = NewCommand("cmdAlignBottom", "底端对齐", System.Windows.Forms.Shortcut.None)
        Me.cmdAlignHC = NewCommand("cmdAlignHC", "中心对齐", System.Windows.Forms.Shortcut.None)
        Me.cmdAlignVC = NewCommand("cmdAlignVC", "中线对齐", System.Windows.Forms.Shortcut.None)
        Me.cmdAlignCH = NewCommand("cmdAlignCH", "水平居中", System.Windows.Forms.Shortcut.None)
        Me.cmdAlignCV = NewCommand("cmdAlignCV", "垂直居中", System.Windows.Forms.Shortcut.None)
        Me.cmdAlignWidth = NewCommand("cmdAlignWidth", "同宽", System.Windows.Forms.Shortcut.None)
        Me.cmdAlignHeight = NewCommand("cmdAlignHeight", "同高", System.Windows.Forms.Shortcut.None)
        Me.cmdAlignSameAll = NewCommand("cmdAlignSameAll", "同大小", System.Windows.Forms.Shortcut.None)
        Me.cmdAlignSH = NewCommand("cmdAlignSH", "水平等距", System.Windows.Forms.Shortcut.None)
        Me.cmdAlignSV = NewCommand("cmdAlignSV", "垂直等距", System.Windows.Forms.Shortcut.None)
        Me.cmdAlignSH2 = NewCommand("cmdAlignSH2", "水平紧靠", System.Windows.Forms.Shortcut.None)
        Me.cmdAlignSV2 = NewCommand("cmdAlignSV2", "垂直紧靠", System.Windows.Forms.Shortcut.None)
        Me.cmdBringToFront = NewCommand("cmdBringToFront", "置前", System.Windows.Forms.Shortcut.None)
        Me.cmdSendToBack = NewCommand("cmdSendToBack", "置后", System.Windows.Forms.Shortcut.None)
        Me.cmdAddGridCol = NewCommand("cmdAddGridCol", "加列", System.Windows.Forms.Shortcut.None)
        Me.cmdGridInsertColBefore = NewCommand("cmdGridInsertColBefore", "前插列", System.Windows.Forms.Shortcut.None)
        Me.cmdGridInsertColAfter = NewCommand("cmdGridInsertColAfter", "后插列", System.Windows.Forms.Shortcut.None)
        Me.cmdDelGridColSel = NewCommand("cmdDelGridColSel", "删选定列", System.Windows.Forms.Shortcut.None)
        Me.cmdDelGridColHide = NewCommand("cmdDelGridColHide", "删隐藏列", System.Windows.Forms.Shortcut.None)
        Me.cmdHideGridSelCol = NewCommand("cmdHideGridSelCol", "隐藏选定列", System.Windows.Forms.Shortcut.None)
        Me.cmdShowAllGridCol = NewCommand("cmdShowAllGridCol", "显示所有列", System.Windows.Forms.Shortcut.None)
        Me.cmdAddLabel = NewCommand("cmdAddLabel", "标签", System.Windows.Forms.Shortcut.None)
        Me.cmdAddTextBox = NewCommand("cmdAddTextBox", "文本框", System.Windows.Forms.Shortcut.None)
        Me.cmdAddComboBox = NewCommand("cmdAddComboBox", "下拉框", System.Windows.Forms.Shortcut.None)
        Me.cmdAddDatePicker = NewCommand("cmdAddDatePicker", "日期框", System.Windows.Forms.Shortcut.None)
        Me.cmdAddNumericBox = NewCommand("cmdAddNumericBox", "数字框", System.Windows.Forms.Shortcut.None)
        Me.cmdAddCheckBox = NewCommand("cmdAddCheckBox", "复选框", System.Windows.Forms.Shortcut.None)
        Me.cmdAddRadioButton = NewCommand("cmdAddRadioButton", "单选钮", System.Windows.Forms.Shortcut.None)
        Me.cmdAddGrid = NewCommand("cmdAddGrid", "表格", System.Windows.Forms.Shortcut.None)
        Me.cmdAddImage = NewCommand("cmdAddImage", "图片", System.Windows.Forms.Shortcut.None)
        Me.cmdAddLine = NewCommand("cmdAddLine", "线条", System.Windows.Forms.Shortcut.None)
        Me.cmdAddButton = NewCommand("cmdAddButton", "按钮", System.Windows.Forms.Shortcut.None)
        Me.cmdAddTabControl = NewCommand("cmdAddTabControl", "页框", System.Windows.Forms.Shortcut.None)
        Me.cmdAddGroupBox = NewCommand("cmdAddGroupBox", "分组框", System.Windows.Forms.Shortcut.None)
        Me.cmdAddPanel = NewCommand("cmdAddPanel", "容器", System.Windows.Forms.Shortcut.None)
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Owner = Me
        '
        'tbEdit
        '
        Me.tbEdit.ButtonLookHorz = C1.Win.C1Command.ButtonLookFlags.Text
        Me.tbEdit.CommandHolder = Me.C1CommandHolder1
        Me.tbEdit.CommandLinks.AddRange(Links(Me.cmdSave, Me.cmdUnDo, Me.cmdReDo, Me.cmdCut, Me.cmdCopy, Me.cmdPaste, Me.cmdDelObj, Me.cmdSelectAll, _
            Me.cmdLock, Me.cmdProperty, Me.cmdBuilder, Me.cmdViewSQL, Me.cmdCommandMgr, Me.cmdBringToFront, Me.cmdSendToBack))
        Me.tbEdit.Dock = System.Windows.Forms.DockStyle.Top
        Me.tbEdit.Movable = False
        Me.tbEdit.Name = "tbEdit"
        '
        'tbAlign
        '
        Me.tbAlign.ButtonLookHorz = C1.Win.C1Command.ButtonLookFlags.Text
        Me.tbAlign.CommandHolder = Me.C1CommandHolder1
        Me.tbAlign.CommandLinks.AddRange(Links(Me.cmdAlignLeft, Me.cmdAlignRight, Me.cmdAlignTop, Me.cmdAlignBottom, Me.cmdAlignHC, Me.cmdAlignVC, _
            Me.cmdAlignCH, Me.cmdAlignCV, Me.cmdAlignWidth, Me.cmdAlignHeight, Me.cmdAlignSameAll, Me.cmdAlignSH, Me.cmdAlignSV, Me.cmdAlignSH2, Me.cmdAlignSV2, _
            Me.cmdAddGridCol, Me.cmdGridInsertColBefore, Me.cmdGridInsertColAfter, Me.cmdDelGridColSel, Me.cmdDelGridColHide, Me.cmdHideGridSelCol, Me.cmdShowAllGridCol))
        Me.tbAlign.Dock = System.Windows.Forms.DockStyle.Top
        Me.tbAlign.Movable = False
        Me.tbAlign.Name = "tbAlign"
        '
        'tbObjects
        '
        Me.tbObjects.ButtonLookHorz = C1.Win.C1Command.ButtonLookFlags.Text
        Me.tbObjects.CommandHolder = Me.C1CommandHolder1
        Me.tbObjects.CommandLinks.AddRange(Links(Me.cmdAddLabel, Me.cmdAddTextBox, Me.cmdAddComboBox, Me.cmdAddDatePicker, Me.cmdAddNumericBox, _
            Me.cmdAddCheckBox, Me.cmdAddRadioButton, Me.cmdAddGrid, Me.cmdAddImage, Me.cmdAddLine, Me.cmdAddButton, Me.cmdAddTabControl, Me.cmdAddGroupBox, Me.cmdAddPanel))
        Me.tbObjects.Dock = System.Windows.Forms.DockStyle.Top
        Me.tbObjects.Movable = False
        Me.tbObjects.Name = "tbObjects"
        '
        'Page
        '
        Me.Page.AutoScroll = True
        Me.Page.BackColor = System.Drawing.SystemColors.Control
        Me.Page.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Page.Name = "Page"
        '
        'frmBillDesigner
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 560)
        Me.Controls.Add(Me.Page)
        Me.Controls.Add(Me.tbObjects)
        Me.Controls.Add(Me.tbAlign)
        Me.Controls.Add(Me.tbEdit)
        Me.KeyPreview = True
        Me.Name = "frmBillDesigner"
        Me.Text = "单据"
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private Function NewCommand(ByVal Name As String, ByVal Text As String, ByVal Key As System.Windows.Forms.Shortcut) As C1.Win.C1Command.C1Command
        Dim c As New C1.Win.C1Command.C1Command
        c.Name = Name
        c.Text = Text
        c.Shortcut = Key
        Me.C1CommandHolder1.Commands.Add(c)
        Return c
    End Function

    Private Function Links(ByVal ParamArray Commands() As C1.Win.C1Command.C1Command) As C1.Win.C1Command.C1CommandLink()
        Dim l(Commands.Length - 1) As C1.Win.C1Command.C1CommandLink
        For i As Integer = 0 To Commands.Length - 1
            l(i) = New C1.Win.C1Command.C1CommandLink(Commands(i))
        Next
        Return l
    End Function

    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents tbEdit As C1.Win.C1Command.C1ToolBar
    Friend WithEvents tbAlign As C1.Win.C1Command.C1ToolBar
    Friend WithEvents tbObjects As C1.Win.C1Command.C1ToolBar
    Public WithEvents Page As Easy.Win.Input.Panel
    Public WithEvents cmdSave As C1.Win.C1Command.C1Command
    Public WithEvents cmdUnDo As C1.Win.C1Command.C1Command
    Public WithEvents cmdReDo As C1.Win.C1Command.C1Command
    Public WithEvents cmdCut As C1.Win.C1Command.C1Command
    Public WithEvents cmdCopy As C1.Win.C1Command.C1Command
    Public WithEvents cmdPaste As C1.Win.C1Command.C1Command
    Public WithEvents cmdDelObj As C1.Win.C1Command.C1Command
    Public WithEvents cmdSelectAll As C1.Win.C1Command.C1Command
    Public WithEvents cmdLock As C1.Win.C1Command.C1Command
    Public WithEvents cmdProperty As C1.Win.C1Command.C1Command
    Public WithEvents cmdBuilder As C1.Win.C1Command.C1Command
    Public WithEvents cmdViewSQL As C1.Win.C1Command.C1Command
    Public WithEvents cmdCommandMgr As C1.Win.C1Command.C1Command
    Public WithEvents cmdAlignLeft As C1.Win.C1Command.C1Command
    Public WithEvents cmdAlignRight As C1.Win.C1Command.C1Command
    Public WithEvents cmdAlignTop As C1.Win.C1Command.C1Command
    Public WithEvents cmdAlignBottom As C1.Win.C1Command.C1Command
    Public WithEvents cmdAlignHC As C1.Win.C1Command.C1Command
    Public WithEvents cmdAlignVC As C1.Win.C1Command.C1Command
    Public WithEvents cmdAlignCH As C1.Win.C1Command.C1Command
    Public WithEvents cmdAlignCV As C1.Win.C1Command.C1Command
    Public WithEvents cmdAlignWidth As C1.Win.C1Command.C1Command
    Public WithEvents cmdAlignHeight As C1.Win.C1Command.C1Command
    Public WithEvents cmdAlignSameAll As C1.Win.C1Command.C1Command
    Public WithEvents cmdAlignSH As C1.Win.C1Command.C1Command
    Public WithEvents cmdAlignSV As C1.Win.C1Command.C1Command
    Public WithEvents cmdAlignSH2 As C1.Win.C1Command.C1Command
    Public WithEvents cmdAlignSV2 As C1.Win.C1Command.C1Command
    Public WithEvents cmdBringToFront As C1.Win.C1Command.C1Command
    Public WithEvents cmdSendToBack As C1.Win.C1Command.C1Command
    Public WithEvents cmdAddGridCol As C1.Win.C1Command.C1Command
    Public WithEvents cmdGridInsertColBefore As C1.Win.C1Command.C1Command
    Public WithEvents cmdGridInsertColAfter As C1.Win.C1Command.C1Command
    Public WithEvents cmdDelGridColSel As C1.Win.C1Command.C1Command
    Public WithEvents cmdDelGridColHide As C1.Win.C1Command.C1Command
    Public WithEvents cmdHideGridSelCol As C1.Win.C1Command.C1Command
    Public WithEvents cmdShowAllGridCol As C1.Win.C1Command.C1Command
    Public WithEvents cmdAddLabel As C1.Win.C1Command.C1Command
    Public WithEvents cmdAddTextBox As C1.Win.C1Command.C1Command
    Public WithEvents cmdAddComboBox As C1.Win.C1Command.C1Command
    Public WithEvents cmdAddDatePicker As C1.Win.C1Command.C1Command
    Public WithEvents cmdAddNumericBox As C1.Win.C1Command.C1Command
    Public WithEvents cmdAddCheckBox As C1.Win.C1Command.C1Command
    Public WithEvents cmdAddRadioButton As C1.Win.C1Command.C1Command
    Public WithEvents cmdAddGrid As C1.Win.C1Command.C1Command
    Public WithEvents cmdAddImage As C1.Win.C1Command.C1Command
    Public WithEvents cmdAddLine As C1.Win.C1Command.C1Command
    Public WithEvents cmdAddButton As C1.Win.C1Command.C1Command
    Public WithEvents cmdAddTabControl As C1.Win.C1Command.C1Command
    Public WithEvents cmdAddGroupBox As C1.Win.C1Command.C1Command
    Public WithEvents cmdAddPanel As C1.Win.C1Command.C1Command
End Class
