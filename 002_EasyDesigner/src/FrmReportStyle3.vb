''' <summary>
''' Designer of a custom grid report (t_r_main FReportStyle 2): the data source of the report
''' (FSourceString), its output fields (t_r_sql_query_field FQueryType 0) and the grid it shows,
''' described by columns (t_r_ud_grid_col), rows (t_r_ud_grid_row) and cells with their
''' expressions (t_r_ud_grid_cell). Opened by ModReportData.LoadReport and saved by
''' ModReportData.SaveReport.
''' </summary>
Public Class FrmReportStyle3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Kept for the same purpose as in the stored-procedure designer, but this form's Load does not
    ''' read it.
    ''' </summary>
    Public SystemID As Integer
    ''' <summary>
    ''' Key used for the lock, for the defaults of new rows in every grid, for retrieving all four
    ''' grids, and for the title.
    ''' </summary>
    Public ReportID As String
    Public ReportName As String
    ''' <summary>
    ''' When True no lock is taken or released, all grids and the source text become read-only, and
    ''' Edited stays False.
    ''' </summary>
    Public DataLocked As Boolean
    Private m_Edited As Boolean

    ''' <summary>Windows made when first opened; SaveReport writes their grids.</summary>
    Public frmRelReportsMgr As frmRelationReportsMgr
    ''' <summary>
    ''' This form has no column-set window, so Closed has no child window to dispose.
    ''' </summary>
    Public frmCommandMgr As frmReportCommandMgr

    ''' <summary>
    ''' Holds the report's source statement; changes to it mark the report edited once the form is
    ''' visible.
    ''' </summary>
    Friend WithEvents txtSourceString As System.Windows.Forms.TextBox
    Friend WithEvents GridField As Easy.Win.EasyGrid
    Friend WithEvents GridCol As Easy.Win.EasyGrid
    Friend WithEvents GridRow As Easy.Win.EasyGrid
    Friend WithEvents GridCell As Easy.Win.EasyGrid
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents C1MainMenu1 As C1.Win.C1Command.C1MainMenu
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents C1CommandDock1 As C1.Win.C1Command.C1CommandDock
    Friend WithEvents C1ToolBar1 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents cmdDesignMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents cmdCellExpress As C1.Win.C1Command.C1Command
    Friend WithEvents cmdCellProperty As C1.Win.C1Command.C1Command
    Friend WithEvents cmdRelReportsMgr As C1.Win.C1Command.C1Command
    Friend WithEvents cmdCommandMgr As C1.Win.C1Command.C1Command
    Friend WithEvents cmdCopyID As C1.Win.C1Command.C1Command
    Friend WithEvents cmdSave As C1.Win.C1Command.C1Command
    Friend WithEvents cmdClose As C1.Win.C1Command.C1Command
    Friend WithEvents cmdExport As C1.Win.C1Command.C1Command

    Public Sub New()
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.C1CommandHolder1.Owner = Me
        Me.cmdDesignMenu = New C1.Win.C1Command.C1CommandMenu
        Me.cmdDesignMenu.Name = "cmdDesignMenu"
        Me.cmdDesignMenu.Text = "设计(&D)"
        Me.C1CommandHolder1.Commands.Add(Me.cmdDesignMenu)
        Me.cmdCellExpress = ModReportData.NewCommand(C1CommandHolder1, "cmdCellExpress", "单元格表达式(&E)...", Nothing)
        Me.cmdCellProperty = ModReportData.NewCommand(C1CommandHolder1, "cmdCellProperty", "单元格属性(&P)...", Nothing)
        Me.cmdRelReportsMgr = ModReportData.NewCommand(C1CommandHolder1, "cmdRelReportsMgr", "关联报表(&L)...", Nothing)
        Me.cmdCommandMgr = ModReportData.NewCommand(C1CommandHolder1, "cmdCommandMgr", "附加命令(&M)...", Nothing)
        Me.cmdCopyID = ModReportData.NewCommand(C1CommandHolder1, "cmdCopyID", "复制报表代码(&C)", Nothing)
        Me.cmdCopyID.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftC
        Me.cmdSave = ModReportData.NewCommand(C1CommandHolder1, "cmdSave", "保存", Nothing)
        Me.cmdSave.Enabled = False
        Me.cmdClose = ModReportData.NewCommand(C1CommandHolder1, "cmdClose", "关闭", Nothing)
        Me.cmdExport = ModReportData.NewCommand(C1CommandHolder1, "cmdExport", "导出", Nothing)
        Me.cmdDesignMenu.CommandLinks.AddRange(ModReportData.Links(cmdCellExpress, cmdCellProperty, cmdRelReportsMgr, cmdCommandMgr, cmdCopyID))
        Me.C1MainMenu1 = New C1.Win.C1Command.C1MainMenu
        Me.C1MainMenu1.CommandHolder = Me.C1CommandHolder1
        Me.C1MainMenu1.CommandLinks.Add(New C1.Win.C1Command.C1CommandLink(Me.cmdDesignMenu))
        Me.C1MainMenu1.Dock = System.Windows.Forms.DockStyle.Top
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.CommandLinks.AddRange(ModReportData.Links(cmdSave, cmdClose, cmdExport))
        Me.C1CommandDock1 = New C1.Win.C1Command.C1CommandDock
        Me.C1CommandDock1.Controls.Add(Me.C1ToolBar1)
        Me.C1CommandDock1.Visible = False

        Me.txtSourceString = New System.Windows.Forms.TextBox
        Me.txtSourceString.Name = "txtSourceString"
        ' Multiline with both scroll bars so long statements stay readable.
        Me.txtSourceString.Multiline = True
        Me.txtSourceString.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtSourceString.Dock = System.Windows.Forms.DockStyle.Fill

        Me.GridField = New Easy.Win.EasyGrid
        Me.GridField.Name = "GridField"
        ' The field grid is built the same way as in the stored-procedure designer.
        ModReportData.BuildFieldGrid(Me.GridField, 0)

        Me.GridCol = New Easy.Win.EasyGrid
        Me.GridCol.Name = "GridCol"
        ' Column definitions load ordered by their column number FIndex.
        ModReportData.SetupGrid(Me.GridCol, "t_r_ud_grid_col", "Select * from t_r_ud_grid_col Where FReportID='@' Order by FIndex")
        ModReportData.AddCol(Me.GridCol, "FReportID", "报表代码", , 60, True, False)
        ModReportData.AddCol(Me.GridCol, "FIndex", "列号", Easy.Win.EasyGrid.Column.FieldTypeEnum.Numeric, 40, True)
        ModReportData.AddCol(Me.GridCol, "FName", "列名", , 90)
        ModReportData.AddCol(Me.GridCol, "FCaption", "标题", , 100)
        ModReportData.AddCol(Me.GridCol, "FFieldName", "字段", , 90)
        ' New columns default to data type 1, width 75 and visible; the value list limits the type
        ' to the four listed entries.
        ModReportData.AddCol(Me.GridCol, "FFieldType", "数据类型", Easy.Win.EasyGrid.Column.FieldTypeEnum.Numeric, 60, , , "1|2|3|4").DefaultValue = "1"
        ModReportData.AddCol(Me.GridCol, "FWidth", "宽度", Easy.Win.EasyGrid.Column.FieldTypeEnum.Numeric, 50).DefaultValue = "75"
        ModReportData.AddCol(Me.GridCol, "FVisible", "显示", Easy.Win.EasyGrid.Column.FieldTypeEnum.Boolean, 40).DefaultValue = "1"
        ModReportData.AddCol(Me.GridCol, "FProtect", "保护", Easy.Win.EasyGrid.Column.FieldTypeEnum.Boolean, 40)
        ModReportData.AddCol(Me.GridCol, "FExpress", "表达式", , 120)
        ModReportData.AddCol(Me.GridCol, "FSourceString", "来源语句", , 120)
        ModReportData.AddCol(Me.GridCol, "FDynamicSourceString", "动态列来源", , 120)
        ModReportData.AddCol(Me.GridCol, "FDynamicCaptionField", "动态标题字段", , 80)
        ModReportData.AddCol(Me.GridCol, "FDynamicValueField", "动态值字段", , 80)
        ModReportData.AddCol(Me.GridCol, "FDynamicTextField", "动态文本字段", , 80)
        ModReportData.AddCol(Me.GridCol, "FBackColor", "背景色", Easy.Win.EasyGrid.Column.FieldTypeEnum.Numeric, 60).DefaultValue = "-1"
        ModReportData.AddCol(Me.GridCol, "FForeColor", "前景色", Easy.Win.EasyGrid.Column.FieldTypeEnum.Numeric, 60).DefaultValue = "-16777216"
        ModReportData.AddCol(Me.GridCol, "FVisibleExpress", "显示条件", , 90)
        ModReportData.AddCol(Me.GridCol, "FViewableUsers", "可见用户", , 90)

        Me.GridRow = New Easy.Win.EasyGrid
        Me.GridRow.Name = "GridRow"
        ' Row definitions load ordered by their row number FIndex.
        ModReportData.SetupGrid(Me.GridRow, "t_r_ud_grid_row", "Select * from t_r_ud_grid_row Where FReportID='@' Order by FIndex")
        ModReportData.AddCol(Me.GridRow, "FReportID", "报表代码", , 60, True, False)
        ModReportData.AddCol(Me.GridRow, "FIndex", "行号", Easy.Win.EasyGrid.Column.FieldTypeEnum.Numeric, 40, True)
        ' New rows default to a height of 22.
        ModReportData.AddCol(Me.GridRow, "FHeight", "行高", Easy.Win.EasyGrid.Column.FieldTypeEnum.Numeric, 50).DefaultValue = "22"
        ModReportData.AddCol(Me.GridRow, "FStyle", "风格", , 50)
        ModReportData.AddCol(Me.GridRow, "FSourceString", "来源语句", , 200)
        ModReportData.AddCol(Me.GridRow, "FDynamicSourceString", "动态行来源", , 200)

        Me.GridCell = New Easy.Win.EasyGrid
        Me.GridCell.Name = "GridCell"
        ' Row and column indexes are shown one higher than they are stored, so stored row 0,
        ' column 2 appears as row 1, column 3, and the grid holds the shifted values when
        ' SaveReport reads it.
        ModReportData.SetupGrid(Me.GridCell, "t_r_ud_grid_cell", "Select FReportID,FRowIndex+1 as FRowIndex,FColIndex+1 as FColIndex,FText,FExpress,FSourceString,FColSrc_ValueField,FStyle from t_r_ud_grid_cell Where FReportID='@' Order by FRowIndex,FColIndex")
        Me.GridCell.DataOrderColumn = ""
        ModReportData.AddCol(Me.GridCell, "FReportID", "报表代码", , 60, True, False)
        ModReportData.AddCol(Me.GridCell, "FRowIndex", "行号", Easy.Win.EasyGrid.Column.FieldTypeEnum.Numeric, 40, True)
        ModReportData.AddCol(Me.GridCell, "FColIndex", "列号", Easy.Win.EasyGrid.Column.FieldTypeEnum.Numeric, 40, True)
        ModReportData.AddCol(Me.GridCell, "FText", "文字", , 120)
        ModReportData.AddCol(Me.GridCell, "FExpress", "表达式", , 200)
        ModReportData.AddCol(Me.GridCell, "FSourceString", "来源语句", , 150)
        ModReportData.AddCol(Me.GridCell, "FColSrc_ValueField", "列来源值字段", , 90)
        ModReportData.AddCol(Me.GridCell, "FStyle", "风格", , 50)

        ' Pages in order: source statement, fields, columns, rows, cells.
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Dim PageSource As New System.Windows.Forms.TabPage("数据来源")
        PageSource.Controls.Add(Me.txtSourceString)
        Me.TabControl1.TabPages.Add(PageSource)
        Me.TabControl1.TabPages.Add(GridPage("字段", Me.GridField))
        Me.TabControl1.TabPages.Add(GridPage("列", Me.GridCol))
        Me.TabControl1.TabPages.Add(GridPage("行", Me.GridRow))
        Me.TabControl1.TabPages.Add(GridPage("单元格", Me.GridCell))

        ' Added before the dock and the menu so the tab control is docked last and fills the space
        ' the two bars leave.
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.C1CommandDock1)
        Me.Controls.Add(Me.C1MainMenu1)
        Me.ClientSize = New System.Drawing.Size(900, 560)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "报表"
    End Sub

    ''' <summary>A page holding one definition grid with its add/insert/delete buttons.</summary>
    Private Function GridPage(ByVal Text As String, ByVal Grid As Easy.Win.EasyGrid) As System.Windows.Forms.TabPage
        ' Used once for each grid in the constructor, so each grid's ItemChanged handler is
        ' attached exactly once.
        Dim Page As New System.Windows.Forms.TabPage(Text)
        ' The lambdas capture Grid, so each page's buttons act only on that page's grid.
        Dim Panel As System.Windows.Forms.Panel = ModReportData.GridWithButtons(Grid, _
            ModReportData.NewButton("btnAdd", "添加", Sub(s, e) Grid.Rows.Insert()), _
            ModReportData.NewButton("btnInsert", "插入", Sub(s, e) Grid.Rows.Insert(Grid.Row)), _
            ModReportData.NewButton("btnDelete", "删除", Sub(s, e) DeleteRow(Grid)))
        Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Page.Controls.Add(Panel)
        ' Grid_ItemChanged has no Handles clause, so this is the only place that connects grid
        ' edits to Edited.
        AddHandler Grid.ItemChanged, AddressOf Grid_ItemChanged
        Return Page
    End Function

    Private Sub DeleteRow(ByVal Grid As Easy.Win.EasyGrid)
        ' Empty grids are ignored; a deletion raises no ItemChanged, so the report is marked
        ' edited here.
        If Grid.Rows.Count > 0 Then
            Grid.Rows.Delete()
            Edited = True
        End If
    End Sub

    Public Property Edited() As Boolean
        Get
            Return m_Edited
        End Get
        Set(ByVal Value As Boolean)
            If DataLocked AndAlso Value Then MsgBox("当前数据被其它用户锁定，此时所做的修改无法保存，请关闭后重试！", MsgBoxStyle.Information, "提示")
            ' A locked report gets the message on each attempted edit, and the flag stays False
            ' because Value And Not DataLocked is False.
            m_Edited = Value And Not DataLocked
            ' Inside the MDI main window the main save command follows this flag as well as the
            ' form's own.
            If Me.MdiParent IsNot Nothing Then ModMain.MainWin.cmdSave.Enabled = m_Edited
            Me.cmdSave.Enabled = m_Edited
            ' Example: ReportID "R01", ReportName "Sales" gives "报表-R01-Sales*" when edited,
            ' "报表-R01-Sales(只读)" when locked, plain otherwise.
            Me.Text = "报表-" & ReportID & "-" & ReportName & IIf(m_Edited, "*", IIf(DataLocked, "(只读)", ""))
        End Set
    End Property

    Private Sub FrmReportStyle3_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.cmdSave.Visible = Me.MdiParent Is Nothing
        Me.cmdClose.Visible = Me.MdiParent Is Nothing
        Me.C1CommandDock1.Visible = Me.MdiParent Is Nothing
        ' Takes the lock only when the data is not locked, the same condition Closed uses to
        ' release it.
        If Not DataLocked Then ModMain.EasyUser.LockData("t_r_main", ReportID, Nothing)
        ' The title is set directly so loading does not go through Edited.
        Me.Text = "报表-" & ReportID & "-" & ReportName & IIf(DataLocked, "(只读)", "")
        ModMain.SetMenu(True)
        ' The field grid is keyed by FQueryID, so its default is set apart and the loop below
        ' skips it for FReportID.
        Me.GridField.Cols("FQueryID").DefaultValue = ReportID
        ' Every grid gets the main connection, loads this report's rows and becomes read-only when
        ' the data is locked.
        For Each Grid As Easy.Win.EasyGrid In New Easy.Win.EasyGrid() {GridField, GridCol, GridRow, GridCell}
            If Grid IsNot GridField Then Grid.Cols("FReportID").DefaultValue = ReportID
            Grid.Connection = ModMain.Cnn
            Grid.Retrieve(ReportID)
            Grid.AllowEditing = Not DataLocked
        Next
        ' Locked reports cannot change their source statement.
        Me.txtSourceString.ReadOnly = DataLocked
    End Sub

    Private Sub FrmReportStyle3_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Commits any pending cell edit in each grid before Edited is read.
        For Each Grid As Easy.Win.EasyGrid In New Easy.Win.EasyGrid() {GridField, GridCol, GridRow, GridCell}
            Grid.FinishEditing()
        Next
        If Not Edited Then Exit Sub
        ' Yes saves and cancels the close if saving fails; Cancel keeps the window; No closes and
        ' discards changes.
        Select Case MsgBox("是否保存当前报表？", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, "提示")
            Case MsgBoxResult.Yes
                If Not Save() Then e.Cancel = True
            Case MsgBoxResult.Cancel
                e.Cancel = True
        End Select
    End Sub

    Private Sub FrmReportStyle3_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Releases the lock only when Load took it.
        If Not DataLocked Then ModMain.EasyUser.UnLockData("t_r_main", ReportID)
    End Sub

    ''' <summary>Saves in one transaction; False (with a message) when it fails.</summary>
    Public Function Save() As Boolean
        ' The status line returns to ready afterwards whether the save worked or failed, since the
        ' Catch does not rethrow.
        ModMain.MainWin.stbState.Text = "正在保存报表..."
        ' Every table SaveReport writes is covered by this one transaction, so a failure leaves
        ' none of them half written.
        ModMain.Cnn.BeginTrans()
        Try
            ModReportData.SaveReport(Me, ModMain.Cnn)
            ModMain.Cnn.CommitTrans()
            ' Without this line the function returns its default False.
            Save = True
        Catch ex As Exception
            ModMain.Cnn.RollbackTrans()
            MsgBox("保存报表出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
        End Try
        ModMain.MainWin.stbState.Text = "就绪"
    End Function

    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSave.Click
        Save()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdExport_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdExport.Click
        ModData.Export(Me)
    End Sub

    Private Sub cmdCopyID_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCopyID.Click
        System.Windows.Forms.Clipboard.SetDataObject(ReportID)
        MsgBox("已将报表代码复制到系统剪贴板！", MsgBoxStyle.Information, "提示")
    End Sub

    ''' <summary>Edits the expression of the current cell row with the expression builder.</summary>
    Private Sub cmdCellExpress_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCellExpress.Click
        ' With no cell rows there is no current row to edit.
        If GridCell.Rows.Count = 0 Then Exit Sub
        ' Commits a pending edit so the editor opens with the cell's current expression.
        GridCell.FinishEditing()
        Dim frm As New frmReportTextEditor
        frm.TextBox1.Text = CStr(Easy.Win.EasyFC.IsNull(GridCell.Item(, "FExpress"), "", "", False))
        ' Only OK writes the text back and marks the report edited; any other result leaves the
        ' cell unchanged.
        If frm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            GridCell.Item(, "FExpress") = frm.TextBox1.Text
            Edited = True
        End If
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
        frm.Dispose()
    End Sub

    ''' <summary>Shows the property window of the current cell row, kept up to date while it is open.</summary>
    Private Sub cmdCellProperty_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCellProperty.Click
        ' A new property window is made when none exists or the existing one serves another report
        ' form; otherwise the existing one is brought forward.
        If ModReportDesign.PropForm Is Nothing OrElse ModReportDesign.PropForm.ReportForm IsNot Me Then
            Dim frm As New frmReportStyle3_Property
            frm.ReportForm = Me
            ' Owned by this form, so it stays in front of it.
            frm.Owner = Me
            frm.Show()
        Else
            ModReportDesign.PropForm.Activate()
        End If
    End Sub

    Private Sub GridCell_AfterRowColChange(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.AfterRowColChangeEventArgs) Handles GridCell.AfterRowColChange
        ' Only the property window that belongs to this form follows its current cell.
        If ModReportDesign.PropForm IsNot Nothing AndAlso ModReportDesign.PropForm.ReportForm Is Me Then ModReportDesign.PropForm.ShowCell()
    End Sub

    Private Sub cmdRelReportsMgr_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdRelReportsMgr.Click
        If frmRelReportsMgr Is Nothing Then
            frmRelReportsMgr = New frmRelationReportsMgr
            frmRelReportsMgr.ReportID = ReportID
            frmRelReportsMgr.pForm = Me
        End If
        frmRelReportsMgr.ShowDialog()
    End Sub

    Private Sub cmdCommandMgr_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCommandMgr.Click
        If frmCommandMgr Is Nothing Then
            frmCommandMgr = New frmReportCommandMgr
            frmCommandMgr.ReportID = ReportID
            frmCommandMgr.pForm = Me
        End If
        frmCommandMgr.ShowDialog()
    End Sub

    Private Sub txtSourceString_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSourceString.TextChanged
        ' Text set while the form is not visible does not count as an edit.
        If Me.Visible Then Edited = True
    End Sub

    ''' <summary>
    ''' Shared by all four grids through AddHandler in GridPage.
    ''' </summary>
    Private Sub Grid_ItemChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.ItemChangedEventArgs)
        Edited = True
    End Sub

End Class
