Imports System.Reflection
Imports System.Windows.Forms
Imports Easy.Win
Imports Easy.Designer
Imports Xunit

' The designer's report, query, parameter, bill-relation and print-template screens, driven as
' DesignerTests drives the designer, on the warehouse database.
Public Class ReportDesignerTests
    Inherits DesignerTestBase
    Implements IClassFixture(Of StockDatabaseFixture)

    ''' <summary>
    ''' xUnit creates the StockDatabaseFixture once for this class and passes the same instance to
    ''' each test's constructor. That is why each test works under its own codes (RS1, QC1, PC1,
    ''' PC2, Ord2/RB1, RG1, RP1, RT1, FE1, RP2).
    ''' </summary>
    Public Sub New(ByVal Db As StockDatabaseFixture)
        MyBase.New(Db)
    End Sub

    ' Picks the row showing Text in the drop-down list of a grid cell's editor, as a user opens the list and
    ' clicks the row.
    Private Shared Sub Pick(ByVal Grid As EasyGrid, ByVal Row As Integer, ByVal Col As String, ByVal Text As String)
        ' The grid's current row and column are set before editing begins. The column position is
        ' looked up by name, so the helper works whatever the column order is.
        Grid.Row = Row
        Grid.Col = Grid.Cols.IndexOf(Col)
        ' The drop-down editor exists only while the cell is being edited. If StartEditing refuses
        ' the cell, the test fails here rather than on a missing list later.
        Assert.True(Grid.StartEditing(Row, Grid.Col))
        ' Editor is held as Object, so OpenDropDown is bound late and works on whatever combo type
        ' the column uses.
        Dim Combo As Object = Grid.Cols(Col).Editor
        Combo.OpenDropDown()
        ' The drop-down opens as a separate form, found by its type name. Last picks the most
        ' recently opened visible one, in case an earlier list is still open.
        Dim List = Application.OpenForms.Cast(Of Form)().Last(Function(x) x.GetType().Name = "EasyComboBoxDropDownForm" AndAlso x.Visible)
        Dim Flex = List.Controls.OfType(Of C1.Win.C1FlexGrid.C1FlexGrid)().Single()
        ' The search starts at row 1, skipping the list grid's row 0, and takes the first row
        ' where any column's text equals Text. For example, "FID" in a list showing FCode then FID
        ' selects the second data row. First throws if nothing matches, which fails the test.
        Flex.Row = Enumerable.Range(1, Flex.Rows.Count - 1).First(Function(r) Enumerable.Range(0, Flex.Cols.Count).Any(Function(c) CStr(Flex(r, c)) = Text))
        ' Hiding the list comes before FinishEditing, so the row chosen in the list is what the
        ' cell commits.
        List.Hide()
        Grid.FinishEditing()
    End Sub

    ' A SQL report made in the report designer, its tables and fields picked from the lists, shows its SQL with
    ' the join on the SQL tab, is saved with a parameter and test-run from the root browser; its row takes the
    ' chart's default binding.
    <Fact>
    Public Sub AReportMadeWithThePickersIsSavedAndTestRun()
        ' Both values are captured inside the designer callback and checked only after the driver
        ' has been disposed and the designer has closed.
        Dim SQL As String = Nothing, TestWindow As String = Nothing
        Using d As New FormDriver
            ' The report is coded RS1 and named 库存. The test window's title later carries that
            ' name as 报表-库存.
            OnNewReport(d, "RS1", "库存")
            InDesigner(d, Sub(Root)
                              ' Node R0 is selected before btnNew, so the new item opens in the
                              ' SQL report designer FrmReportStyle1.
                              SelectNode(Root, "R0")
                              ClickButton(Root, "btnNew")
                              Dim f = Root.MdiParent.MdiChildren.OfType(Of FrmReportStyle1)().Single()
                              Dim Tables = Find(Of EasyGrid)(f, "GridTable"), Relations = Find(Of EasyGrid)(f, "GridRelation"), Fields = Find(Of EasyGrid)(f, "GridField")
                              ' Each entry is "table|alias". The table is picked from the
                              ' drop-down of the row just added (the last row), while the alias is
                              ' written into its cell directly.
                              For Each t In {"Materiel_Stock|s", "Base_Materiel|m"}
                                  ClickButton(f, "btnTableAdd")
                                  Pick(Tables, Tables.Rows.Count - 1, "FTableName", t.Split("|"c)(0))
                                  Tables.Item(Tables.Rows.Count - 1, "FTableAlias") = t.Split("|"c)(1)
                              Next
                              ' A single relation row, s.FMaterielID to m.FID, becomes the "Inner
                              ' Join ... On s.FMaterielID=m.FID" part of the expected SQL.
                              ClickButton(f, "btnRelationAdd")
                              Relations.Item(0, "FTableAlias1") = "s"
                              Pick(Relations, 0, "FFieldName1", "FMaterielID")
                              Relations.Item(0, "FTableAlias2") = "m"
                              Pick(Relations, 0, "FFieldName2", "FID")
                              ' The fields are added in the order m.FCode, then s.FStockNumber.
                              ' That order is the order of the Select list checked at the end.
                              For Each fl In {"m|FCode", "s|FStockNumber"}
                                  ClickButton(f, "btnFieldAdd")
                                  Fields.Item(Fields.Rows.Count - 1, "FTableAlias") = fl.Split("|"c)(0)
                                  Pick(Fields, Fields.Rows.Count - 1, "FFieldName", fl.Split("|"c)(1))
                              Next
                              ' the alias cell opens, as a click opens it, on the tables' aliases, listed as it opens
                              Assert.True(Fields.FlexGrid.StartEditing(1, Fields.Cols.IndexOf("FTableAlias") + 1))
                              ' The aliases are expected in table-row order, s before m, exactly
                              ' as the tables were added.
                              Assert.Equal({"s", "m"}, CType(Fields.FlexGrid.Editor, ComboBox).Items.Cast(Of String)().ToArray())
                              Fields.FinishEditing()
                              ' Tab 1 shows the SQL that the pickers built. The text is read right
                              ' after the tab becomes current.
                              Find(Of TabControl)(f, "TabControl1").SelectedIndex = 1
                              SQL = Find(Of TextBox)(f, "txtSQL").Text
                              Find(Of TabControl)(f, "TabControl1").SelectedIndex = 2
                              Dim Paras = Find(Of EasyGrid)(f, "GridParas")
                              ClickButton(f, "btnParaAdd")
                              ' The parameter is on column s.FStorageID, with data type 2,
                              ' operator 等于 and default value 1.
                              Paras.Item(0, "FParaName") = "s.FStorageID"
                              Paras.Item(0, "FCaption") = "仓库"
                              Paras.Item(0, "FDataType") = 2
                              Paras.Item(0, "FOperator") = "等于"
                              Paras.Item(0, "FDefaultValue") = "1"
                              ' cmdSave on the main window saves the active designer. Edited
                              ' turning False afterwards shows that the save went through.
                              Command(MainWin, "cmdSave")
                              Assert.False(f.Edited)
                              SelectNode(Root, "R0")
                              SelectRow(Root, "FReportID", "RS1")
                              ' btnTest runs the selected report. Single then requires exactly one
                              ' report window to be open.
                              ClickButton(Root, "btnTest")
                              Dim Report = Application.OpenForms.Cast(Of Form)().Single(Function(x) TypeOf x Is Easy.Win.EasyReport.ReportForm)
                              TestWindow = Report.Text
                              Report.Close()
                          End Sub)
            ' d.Messages collects every message box the run showed. An empty list means no error
            ' and no question came up.
            Assert.Empty(d.Messages)
        End Using
        ' Traced from the rows: the Select list comes from the field rows, From comes from the
        ' first table and its alias, and the Inner Join comes from the relation row. The text ends
        ' with " @".
        Assert.Equal("Select m.FCode,s.FStockNumber From Materiel_Stock s Inner Join Base_Materiel m On s.FMaterielID=m.FID @", SQL)
        Assert.Equal("报表-库存", TestWindow)
        ' The saved source string must equal, character for character, the SQL shown on the SQL
        ' tab.
        Assert.Equal(SQL, m_Cnn.GetSingleValue("Select FSourceString from t_r_main Where FReportID='RS1'"))
        Assert.Equal(1, CInt(m_Cnn.GetSingleValue("Select FChartDataBindType from t_r_main Where FReportID='RS1'")))
    End Sub

    ' The query designer checks an unsaved query again after a first check (the check's rolled-back save
    ' leaves the rows to be written again).
    <Fact>
    Public Sub AnUnsavedQueryIsCheckedTwice()
        ' The handler fills in and confirms the new-query dialog that btnNew raises, giving the
        ' query the code QC1.
        Using d As New FormDriver
            d.On("frmReportQueryEdit", Sub(f, n)
                                           FormDriver.SetText(f, "txtQueryID", "QC1")
                                           FormDriver.SetText(f, "txtQueryName", "物料查询")
                                           FormDriver.Click(f, "btnOk")
                                       End Sub)
            InDesigner(d, Sub(Root)
                              SelectNode(Root, "Q0")
                              ClickButton(Root, "btnNew")
                              Dim f = Root.MdiParent.MdiChildren.OfType(Of frmReportQuery)().Single()
                              ClickButton(f, "btnTableAdd")
                              ' The table and field names are written straight into the cells,
                              ' without the drop-down pickers.
                              Find(Of EasyGrid)(f, "GridTable").Item(0, "FTableName") = "Base_Materiel"
                              ClickButton(f, "btnFieldAdd")
                              Find(Of EasyGrid)(f, "GridField").Item(0, "FFieldName") = "FCode"
                              ' The check runs twice in a row on the same unsaved query. Each run
                              ' must give the success message.
                              Command(f, "cmdTestQuery")
                              Command(f, "cmdTestQuery")
                          End Sub)
            ' Exactly two messages, both the success text, in order. Any error message would make
            ' the arrays differ.
            Assert.Equal(New String() {"查询定义正确！", "查询定义正确！"}, d.Messages.ToArray())
        End Using
    End Sub

    ' Editing a parameter's name and hiding it in the parameter-table designer asks nothing and keeps the
    ' designer open (its grid has the quick-filter columns the designer's rules read).
    <Fact>
    Public Sub AParameterCellIsEditedAndHidden()
        Using d As New FormDriver
            d.On("frmReportParameterNew", Sub(f, n)
                                              FormDriver.SetText(f, "txtQueryID", "PC1")
                                              FormDriver.SetText(f, "txtQueryName", "仓库参数")
                                              FormDriver.Click(f, "btnOk")
                                          End Sub)
            InDesigner(d, Sub(Root)
                              SelectNode(Root, "P0")
                              ClickButton(Root, "btnNew")
                              Dim f = Root.MdiParent.MdiChildren.OfType(Of frmReportParameter)().Single()
                              ClickButton(f, "btnFieldAdd")
                              Dim Grid = Find(Of EasyGrid)(f, "GridField")
                              ' The name goes in through the cell editor (StartEditing,
                              ' Editor.Text, FinishEditing), as typing would. This way the grid's
                              ' edit handling runs, rather than a direct Item assignment.
                              Assert.True(Grid.StartEditing(0, Grid.Cols.IndexOf("FParaName")))
                              Grid.FlexGrid.Editor.Text = "FStorageID"
                              Grid.FinishEditing()
                              ' FVisible is set to 0 directly, after the name has been committed.
                              Grid.Item(0, "FVisible") = 0
                              Command(MainWin, "cmdSave")
                          End Sub)
            Assert.Empty(d.Messages)
        End Using
        ' Only rows with FVisible=1 are counted, so a count of 0 for FStorageID means no visible
        ' parameter row of that name was saved.
        Assert.Equal(0, CInt(m_Cnn.GetSingleValue("Select count(*) from t_r_sql_para_field Where FQueryID='PC1' And FParaName='FStorageID' And FVisible=1")))
    End Sub

    ' A parameter table saved on closing (yes to the question) while the list shows 查询参数 has its list row re-read
    ' by its code (the code was taken as the row's SQL, which failed and ended the designer).
    <Fact>
    Public Sub AParameterTableSavedOnClosingHasItsListRowReread()
        Dim Listed As String = Nothing
        Using d As New FormDriver
            ' Yes is given only to the save question (text starting with 是否保存). Any other question
            ' gets None.
            d.Answer = Function(Text) If(Text.StartsWith("是否保存"), DialogResult.Yes, DialogResult.None)
            d.On("frmReportParameterNew", Sub(f, n)
                                              FormDriver.SetText(f, "txtQueryID", "PC2")
                                              FormDriver.SetText(f, "txtQueryName", "库存参数")
                                              FormDriver.Click(f, "btnOk")
                                          End Sub)
            InDesigner(d, Sub(Root)
                              SelectNode(Root, "P0")
                              ClickButton(Root, "btnNew")
                              Dim f = Root.MdiParent.MdiChildren.OfType(Of frmReportParameter)().Single()
                              ClickButton(f, "btnFieldAdd")
                              Find(Of EasyGrid)(f, "GridField").Item(0, "FParaName") = "FStorageID"
                              ' Closing the designer with an unsaved row raises the save question.
                              ' The Yes answer makes the close save PC2 first.
                              f.Close()
                              ' The root list is re-read after the save, so the new code must be
                              ' selectable there.
                              SelectRow(Root, "FQueryID", "PC2")
                              ' With the row argument left out, Item reads the current row, which
                              ' is the one SelectRow just chose.
                              Listed = Find(Of EasyGrid)(Root, "Grid").Item(, "FQueryName")
                          End Sub)
            ' The save question is the only message. A failed re-read of the list row would have
            ' added an error message here.
            Assert.Equal(New String() {"是否保存当前查询参数表？"}, d.Messages.ToArray())
        End Using
        Assert.Equal("库存参数", Listed)
        Assert.Equal(1, CInt(m_Cnn.GetSingleValue("Select count(*) from t_r_sql_para_field Where FQueryID='PC2' And FParaName='FStorageID'")))
    End Sub

    ' Picking a bill in the project relation settings lists its related items; a link deleted and then cancelled
    ' stays through a later save.
    <Fact>
    Public Sub PickingABillListsItsRelatedItems()
        ' Seeding: bill template Ord2, report RB1, and one relation row linking Ord2 to RB1 with
        ' class 报表 and text 订单统计.
        m_Cnn.Execute("Insert into t_m_form(FTemplateID,FTemplateName,FComment,FClass,FParentID,FWidth,FHeight,FPageName,FPageDirection,FPageWidth,FPageHeight,FScaleControlStyle,FModel,FMultiData,FCodeFormat,FModification,FViewableUsers,FVisible,FProtect,FIndex,FModiDate)" &
                      "values('Ord2','订单','',0,0,800,500,'自定义','纵向',790,490,0,0,0,'',0,'2',1,1,1,getdate())")
        m_Cnn.Execute("Insert into t_r_main(FIndex,FReportID,FReportName,FComment,FReportStyle,FParentID,FVisible,FProtect,FRetrieveAtSelectedBasicNode,FViewableUsers,FSystemID) Values(1,'RB1',N'订单统计','',0,0,1,1,1,'2',0)")
        m_Cnn.Execute("Insert into t_m_Rel_BillSet(FTemplateID,FRelTemplateID,FRelFieldName,FGridID,FText,FDispGridID,FOrder,FComment,FClass,FRemoveComFilter,FFilter,FType,FVisible) Values('Ord2','RB1','',-1,N'订单统计',-1,1,'',N'报表',0,'',0,1)")
        Dim Items As String = Nothing
        Using d As New FormDriver
            ' Yes goes to questions starting with 确定要, which covers both the delete confirmation
            ' and the exit confirmation.
            d.Answer = Function(Text) If(Text.StartsWith("确定要"), DialogResult.Yes, DialogResult.None)
            OnDialog(d, "frmBillRelationSet", Sub(f)
                                                  ' Setting the template combo's value to Ord2 makes
                                                  ' the dialog fill its grid with Ord2's related
                                                  ' items.
                                                  Find(Of Easy.Win.Input.EasyComboBox)(f, "cmbTemplate").Value(True) = "Ord2"
                                                  Dim Grid = Find(Of EasyGrid)(f, "Grid")
                                                  ' Each grid row becomes "FClass:FRelTemplateName",
                                                  ' and the rows are joined by commas. With the single
                                                  ' seeded link this gives 报表:订单统计.
                                                  Items = String.Join(",", Enumerable.Range(0, Grid.Rows.Count).Select(Function(r) Grid.Item(r, "FClass") & ":" & Grid.Item(r, "FRelTemplateName")))
                                                  ' The sequence is edit, delete the link, cancel,
                                                  ' edit again, save. The cancel must bring back the
                                                  ' deleted link, so that the final save still writes
                                                  ' it.
                                                  For Each c In {"cmdEdit", "cmdDeleteRel", "cmdCancel", "cmdEdit", "cmdSave"}
                                                      Command(f, c)
                                                  Next
                                              End Sub)
            InDesigner(d, Sub(Root)
                              ' The command is found by the prefix of its text in the main
                              ' window's command holder and invoked, as a menu click would invoke
                              ' it.
                              For Each c In Member(Of Object)(MainWin, "C1CommandHolder1").Commands
                                  If CStr(c.Text).StartsWith("项目关联项设置") Then Invoke(c)
                              Next
                          End Sub)
            ' Two confirmations appear, in order: the delete question and the exit question. A
            ' save error would add a third message.
            Assert.Equal(New String() {"确定要删除选中的关联吗？", "确定要退出关联项设置程序吗？"}, d.Messages.ToArray())
        End Using
        Assert.Equal("报表:订单统计", Items)
        ' Exactly one link row for Ord2 remains in the table after the cancelled delete and the
        ' save.
        Assert.Equal(1, CInt(m_Cnn.GetSingleValue("Select count(*) from t_m_Rel_BillSet Where FTemplateID='Ord2'")))
    End Sub

    ' A grid report (复杂自定义) of two columns with only a 标题 (no 列名, no 字段), one row (nothing typed) and
    ' a cell in each column with its text at the row and column numbers the designer shows, saved and test-run, shows
    ' the texts in their cells, in black, and the same texts after 刷新.
    <Fact>
    Public Sub AGridReportShowsItsCellText()
        Dim Shown As String = Nothing
        Using d As New FormDriver
            ' This call passes a third argument, 2, which the SQL and query reports above do not
            ' pass. The designer that then opens is FrmReportStyle3.
            OnNewReport(d, "RG1", "网格", 2)
            InDesigner(d, Sub(Root)
                              SelectNode(Root, "R0")
                              ClickButton(Root, "btnNew")
                              Dim f = Root.MdiParent.MdiChildren.OfType(Of FrmReportStyle3)().Single()
                              Dim Cols = Find(Of EasyGrid)(f, "GridCol"), Cell = Find(Of EasyGrid)(f, "GridCell")
                              ' Cols is listed twice and Cell twice, giving two columns, one row
                              ' and two cells. Each grid's tab page sits two parents up. The page
                              ' is made current before its own btnAdd is clicked.
                              For Each g In {Cols, Cols, Find(Of EasyGrid)(f, "GridRow"), Cell, Cell}
                                  Dim Page = CType(g.Parent.Parent, TabPage)
                                  CType(Page.Parent, TabControl).SelectedTab = Page
                                  ClickButton(Page, "btnAdd")
                              Next
                              Cols.Item(0, "FCaption") = "A"
                              Cols.Item(1, "FCaption") = "B"
                              ' The row and column numbers are 1-based, as the designer shows
                              ' them. Cell (1,1) holds Hello and cell (1,2) holds World, so the
                              ' report shows them at grid positions (0,0) and (0,1).
                              Cell.Item(0, "FRowIndex") = 1
                              Cell.Item(0, "FColIndex") = 1
                              Cell.Item(0, "FText") = "Hello"
                              Cell.Item(1, "FRowIndex") = 1
                              Cell.Item(1, "FColIndex") = 2
                              Cell.Item(1, "FText") = "World"
                              Command(MainWin, "cmdSave")
                              SelectNode(Root, "R0")
                              SelectRow(Root, "FReportID", "RG1")
                              ClickButton(Root, "btnTest")
                              Dim Report = Application.OpenForms.OfType(Of Easy.Win.EasyReport.ReportForm)().Single()
                              Dim Grid = Find(Of EasyGrid)(Report, "Grid")
                              ' A Color built from ARGB values has its hex ARGB as its Name, so
                              ' opaque black reads ff000000.
                              Shown = Grid.Item(0, 0) & "|" & Grid.Item(0, 1) & "|" & Grid.Cols(0).ForeColor.Name
                              ' After the refresh the same two cells are read again and appended,
                              ' so the expected string repeats Hello|World.
                              Command(Report, "cmdRefresh")
                              Shown &= "|" & Grid.Item(0, 0) & "|" & Grid.Item(0, 1)
                              Report.Close()
                          End Sub)
            Assert.Empty(d.Messages)
        End Using
        Assert.Equal("Hello|World|ff000000|Hello|World", Shown)
    End Sub

    ' A report's print template with a text box, a bar code and a grid column bound to a field in the
    ' property window is saved and opens again.
    <Fact>
    Public Sub APrintTemplateWithATextBoxBarCodeAndBoundColumnOpensAgain()
        ' Report RP1 is seeded so that a print format can be created under it.
        m_Cnn.Execute("Insert into t_r_main(FIndex,FReportID,FReportName,FComment,FReportStyle,FParentID,FVisible,FProtect,FRetrieveAtSelectedBasicNode,FViewableUsers,FSystemID) Values(1,'RP1',N'库存打印','',0,0,1,1,1,'2',0)")
        Dim Reopened As String = Nothing
        Using d As New FormDriver
            d.On("frmPrintFormatNew", Sub(f, n)
                                          FormDriver.SetText(f, "txtFormatID", "PT1")
                                          FormDriver.SetText(f, "txtFormatName", "库存格式")
                                          FormDriver.Click(f, "btnOk")
                                      End Sub)
            InDesigner(d, Sub(Root)
                              ' The node keyed "M1,|RP1" is where new format PT1 is created and
                              ' where it is later listed and reopened.
                              SelectNode(Root, "M1,|RP1")
                              ClickButton(Root, "btnNew")
                              Dim f = Root.MdiParent.MdiChildren.OfType(Of frmPrintDesigner)().Single()
                              Command(f, "cmdAddTextBox")
                              Command(f, "cmdAddBarCode")
                              Command(f, "cmdAddGrid")
                              ' The property window is opened before the grid column is added, so
                              ' the new column's properties are the ones listed.
                              f.ShowPropertyWindow()
                              Command(f, "cmdAddGridCol")
                              Dim Props As C1.Win.C1FlexGrid.C1FlexGrid = Member(Of Object)(Application.OpenForms.OfType(Of frmPrintProperty)().Single(), "PropGrid")
                              ' Only the non-fixed rows are scanned, for the property named
                              ' FieldName. First fails the test if that property is missing.
                              Dim Row = Enumerable.Range(Props.Rows.Fixed, Props.Rows.Count - Props.Rows.Fixed).First(Function(r) CStr(Props(r, "PropName")) = "FieldName")
                              ' The value goes through the property grid's editor (StartEditing,
                              ' Editor.Text, FinishEditing), so the grid commits it to the column
                              ' as a user edit would.
                              Props.StartEditing(Row, Props.Cols("PropValue").Index)
                              Props.Editor.Text = "FCode"
                              Props.FinishEditing()
                              Command(MainWin, "cmdSave")
                              ' The designer is closed and the format reopened from the list, so
                              ' the checked controls are the ones read back from the saved format.
                              f.Close()
                              SelectNode(Root, "M1,|RP1")
                              SelectRow(Root, "FFormatID", "PT1")
                              ClickButton(Root, "btnOpen")
                              Dim g = Root.MdiParent.MdiChildren.OfType(Of frmPrintDesigner)().Single()
                              Dim Page = Find(Of Control)(g, "Page")
                              ' The page's control names are sorted and joined, then the first
                              ' grid column's FieldName is appended, for example
                              ' "BarCode1,Grid1,TextBox1|FCode".
                              Reopened = String.Join(",", Page.Controls.Cast(Of Control)().Select(Function(c) c.Name).OrderBy(Function(x) x)) & "|" & Page.Controls.OfType(Of EasyGrid)().Single().Cols(0).FieldName
                          End Sub)
            Assert.Empty(d.Messages)
        End Using
        Assert.Equal("BarCode1,Grid1,TextBox1|FCode", Reopened)
        ' The saved column row is looked up by class 1, parent report RP1 and format PT1. Its
        ' field name must be FCode.
        Assert.Equal("FCode", m_Cnn.GetSingleValue("Select FFieldName from t_pnt_ctl_gridcol Where FClass=1 And FParentID='RP1' And FFormatID='PT1'"))
    End Sub

    ' A table name typed into the report editor's 数据表 cell lands in the cell (the key that opens the cell's
    ' table picker is sent to it) and the picker's button shows its arrow. Keys go as the message loop hands them
    ' to the control with the focus.
    <Fact>
    Public Sub ATableNameTypedIntoTheTableCellLandsInIt()
        Dim Typed As String = Nothing, Arrow As Integer
        Using d As New FormDriver
            OnNewReport(d, "RT1", "用户")
            InDesigner(d, Sub(Root)
                              SelectNode(Root, "R0")
                              ClickButton(Root, "btnNew")
                              Dim f = Root.MdiParent.MdiChildren.OfType(Of FrmReportStyle1)().Single()
                              Dim Tables = Find(Of EasyGrid)(f, "GridTable")
                              ClickButton(f, "btnTableAdd")
                              Tables.Col = Tables.Cols.IndexOf("FTableName")
                              ' Focus goes to the inner FlexGrid, so the sent keys reach the table
                              ' cell as the message loop would deliver them.
                              Tables.FlexGrid.Focus()
                              For Each ch In "t_User"
                                  ' &H102 is WM_CHAR. Each character of "t_User" is sent as one
                                  ' character message carrying its code.
                                  FormDriver.Key(f, &H102, AscW(ch))
                              Next
                              ' The cell's editor control holds a Button child, and the first one
                              ' is taken as the picker's button.
                              Dim Btn = CType(Tables.Cols("FTableName").Editor, Control).Controls.OfType(Of Button)().First()
                              Using Bmp As New Drawing.Bitmap(Btn.Width, Btn.Height)
                                  Btn.DrawToBitmap(Bmp, Btn.ClientRectangle)
                                  ' Each pixel index i maps to x = i Mod Width and y = i \ Width.
                                  ' For example, width 16 and i = 35 gives (3,2). Any pixel darker
                                  ' than brightness 0.3 counts toward the arrow.
                                  Arrow = Enumerable.Range(0, Bmp.Width * Bmp.Height).Count(Function(i) Bmp.GetPixel(i Mod Bmp.Width, i \ Bmp.Width).GetBrightness() < 0.3)
                              End Using
                              Tables.FinishEditing()
                              ' The value is read after FinishEditing, so it is what the cell
                              ' committed.
                              Typed = Tables.Item(0, "FTableName")
                          End Sub)
        End Using
        Assert.Equal("t_User", Typed)
        Assert.True(Arrow > 0)
    End Sub

    ' A basic-data class with its own edit form, imported on the 基础资料 tab of 引入系统查询定义, brings the fields
    ' of its form (the template of the class's code), not those of the bill the 单据 tab shows selected.
    <Fact>
    Public Sub AClassWithItsOwnEditFormIsImportedFromItsForm()
        ' Class FE1 is seeded with FUseFreeEditForm=1, a form template FE1 whose update table is
        ' Base_Storage, and one form field, FName.
        m_Cnn.Execute("Insert into t_ItemClass(FItemClassID,FParentID,FIndex,FName,FSQLTableName,FVisible,FUseFreeEditForm) Values('FE1',0,99,N'库位','Base_Storage',1,1)")
        m_Cnn.Execute("Insert into t_m_form(FTemplateID,FTemplateName,FClass,FParentID,FIndex,FVisible,FModel,FUpdateTableName) Values('FE1',N'库位',1,0,99,1,0,'Base_Storage')")
        m_Cnn.Execute("Insert into t_m_ctl_base(FTemplateID,FFieldName,FUpdate,FSrcTable,FSrcField,FSourceString,FDescript,FLabelText,FExpression,FTabIndex) Values('FE1','FName',1,'','','',N'名称','','',1)")
        Dim Imported As String = Nothing
        Using d As New FormDriver
            ' Yes goes only to the import confirmation (text starting with 确定导入).
            d.Answer = Function(Text) If(Text.StartsWith("确定导入"), DialogResult.Yes, DialogResult.None)
            OnNewReport(d, "RI1", "库位")
            OnDialog(d, "FrmReportStyle1_ImportSQLDefine", Sub(f)
                                                               ' Tab index 1 is the 基础资料 tab. The class row whose
                                                               ' FItemClassID is FE1 is made current before the
                                                               ' import is clicked.
                                                               Find(Of TabControl)(f, "TabControl1").SelectedIndex = 1
                                                               Dim Classes = Find(Of EasyGrid)(f, "Grid_Basic")
                                                               Classes.Row = Enumerable.Range(0, Classes.Rows.Count).First(Function(r) CStr(Classes.Item(r, "FItemClassID")) = "FE1")
                                                               ClickButton(f, "btnImportBasic")
                                                           End Sub)
            InDesigner(d, Sub(Root)
                              SelectNode(Root, "R0")
                              ClickButton(Root, "btnNew")
                              Dim f = Root.MdiParent.MdiChildren.OfType(Of FrmReportStyle1)().Single()
                              ' cmdImportSysQuery opens the import dialog, which the OnDialog
                              ' handler above drives.
                              Command(f, "cmdImportSysQuery")
                              Dim Tables = Find(Of EasyGrid)(f, "GridTable"), Fields = Find(Of EasyGrid)(f, "GridField")
                              ' The imported tables and fields are each joined by commas. The
                              ' expected result is Base_Storage|FName, coming from FE1's form.
                              Imported = String.Join(",", Enumerable.Range(0, Tables.Rows.Count).Select(Function(r) CStr(Tables.Item(r, "FTableName")))) & "|" &
                                         String.Join(",", Enumerable.Range(0, Fields.Rows.Count).Select(Function(r) CStr(Fields.Item(r, "FFieldName"))))
                          End Sub)
            Assert.Equal(New String() {"确定导入选定基础资料SQL定义？"}, d.Messages.ToArray())
        End Using
        Assert.Equal("Base_Storage|FName", Imported)
    End Sub

    ' A file that is no picture, picked for a print template's image through the all-files filter (a double-click on
    ' the property window's 图片 row), gives a message and leaves the image and the undo list as they were.
    <Fact>
    Public Sub AFileThatIsNoPictureLeavesThePrintImageAsItWas()
        m_Cnn.Execute("Insert into t_r_main(FIndex,FReportID,FReportName,FComment,FReportStyle,FParentID,FVisible,FProtect,FRetrieveAtSelectedBasicNode,FViewableUsers,FSystemID) Values(1,'RP2',N'库存图片','',0,0,1,1,1,'2',0)")
        ' The file sits in the fixture's data directory and holds only text, so it cannot be read
        ' as a picture.
        Dim Txt = IO.Path.Combine(m_Db.DataDir, "不是图片.txt")
        IO.File.WriteAllText(Txt, "不是图片")
        ' Undos starts at -1, so a callback that never reached its count leaves a value that fails
        ' the check for 0.
        Dim Undos As Integer = -1, Kept As Boolean
        Using d As New FormDriver
            d.On("frmPrintFormatNew", Sub(f, n)
                                          FormDriver.SetText(f, "txtFormatID", "PT2")
                                          FormDriver.SetText(f, "txtFormatName", "图片格式")
                                          FormDriver.Click(f, "btnOk")
                                      End Sub)
            ' The file dialog is answered with the text file's path.
            d.On("DialogForm", Sub(f, n) Ui.AnswerFileDialog(f, Txt))
            InDesigner(d, Sub(Root)
                              SelectNode(Root, "M1,|RP2")
                              ClickButton(Root, "btnNew")
                              Dim f = Root.MdiParent.MdiChildren.OfType(Of frmPrintDesigner)().Single()
                              Command(f, "cmdAddImage")
                              f.ShowPropertyWindow()
                              ' The undo list is counted before the failed pick, so the difference
                              ' afterwards shows whether an undo entry was added.
                              Dim Before = f.UndoList.Count
                              Dim Props As C1.Win.C1FlexGrid.C1FlexGrid = Member(Of Object)(Application.OpenForms.OfType(Of frmPrintProperty)().Single(), "PropGrid")
                              Props.Row = Enumerable.Range(Props.Rows.Fixed, Props.Rows.Count - Props.Rows.Fixed).First(Function(r) CStr(Props(r, "PropName")) = "Image")
                              ' OnDoubleClick is protected on Control, so it is invoked through
                              ' reflection. This raises DoubleClick on the property grid with the
                              ' Image row current, as a user's double-click does.
                              GetType(Control).GetMethod("OnDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Props, New Object() {EventArgs.Empty})
                              ' The image control is found by its type name and held as Object, so
                              ' StoreFileData and Image are read late-bound.
                              Dim Img As Object = Find(Of Control)(f, "Page").Controls.Cast(Of Control)().Single(Function(c) c.GetType().Name = "EasyImage")
                              Undos = f.UndoList.Count - Before
                              Kept = Img.StoreFileData Is Nothing AndAlso Img.Image Is Nothing
                          End Sub)
            Assert.Equal(1, d.Messages.Count)
            ' Exactly one message: it begins with 读取图片, followed by the file's full path, followed
            ' by 出错.
            Assert.StartsWith("读取图片" & Txt & "出错", d.Messages(0))
        End Using
        Assert.Equal(0, Undos)
        Assert.True(Kept)
    End Sub
End Class
