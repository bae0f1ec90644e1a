Imports System.Windows.Forms
Imports Easy.Win
Imports Easy.Win.EasyWhere
Imports Xunit

' EasyWhere (part 008): the filter dialog of a report, the parameter dialog and schemes, the quick filter bar and
' the sharing of filter schemes, on the warehouse database with a report made as the designer makes it.
Public Class EasyWhereTests
    Implements IClassFixture(Of StockDatabaseFixture)

    Private ReadOnly m_Db As StockDatabaseFixture
    ''' <summary>
    ''' Taken from the administrator login in the constructor; every setup insert and every check
    ''' query in these tests runs on this connection.
    ''' </summary>
    Private ReadOnly m_Cnn As EasyDBConnection
    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so WhereString, HavingString and the
    ''' other results start fresh per test. Within one test, each GetWhere or GetParameter call
    ''' replaces what the previous one left.
    ''' </summary>
    Private ReadOnly m_Where As New Easy.Win.EasyWhere.EasyWhere

    Public Sub New(ByVal Db As StockDatabaseFixture)
        m_Db = Db
        ' The login comes before ReportDefinitions.Wire and before the connection is read, since
        ' both use the logged-in EasyUser.
        Dim eu = Db.LoginAsAdmin()
        ReportDefinitions.Wire(eu)
        m_Cnn = eu.Connection
        ' Stock rows are added only when Base_Materiel is empty. The fixture's database lives
        ' across the class's tests, so they are inserted once, and rows a test inserts itself
        ' (such as M09) stay for the tests after it.
        If CInt(m_Cnn.GetSingleValue("Select count(*) from Base_Materiel")) = 0 Then ReportDefinitions.AddStock(m_Cnn)
    End Sub

    Private Shared Function Grid(ByVal f As Form, ByVal Name As String) As EasyGrid
        Return Ui.Find(Of EasyGrid)(f, Name)
    End Function

    ' One condition row of the filter dialog, entered as a user picks the field, the operator and types the value.
    Private Shared Sub SetCondition(ByVal g As EasyGrid, ByVal Row As Integer, ByVal Join As String, ByVal Item As String, ByVal [Operator] As String, ByVal Value As String)
        ' Row is set before any cell, so the grid's current row is the one being filled, as when a
        ' user clicks into it. The field is set before the operator and value, matching the order
        ' a user picks them in the dialog.
        g.Row = Row
        g.Item(Row, "Item") = Item
        ' The join is written only when given; row 0 has no condition before it and is passed an
        ' empty join.
        If Join <> "" Then g.Item(Row, "Join") = Join
        g.Item(Row, "Operater") = [Operator]
        g.Item(Row, "InputValue") = Value
    End Sub

    ' Answers the filter dialog with one condition row, then OK.
    Private Shared Sub OnCondition(ByVal d As FormDriver, ByVal Item As String, ByVal [Operator] As String, ByVal Value As String)
        ' The handler ignores n and answers every showing of FrmGetWhere the same way: one
        ' condition in row 0, then OK.
        d.On("FrmGetWhere", Sub(f, n)
                                SetCondition(Grid(f, "GridWhere"), 0, "", Item, [Operator], Value)
                                FormDriver.Click(f, "btnOk")
                            End Sub)
    End Sub

    Private Function Rows(ByVal Sql As String) As List(Of String)
        ' Returns the first column of each row as text, in the order the query gives them.
        Return m_Cnn.GetDataTable(Sql).Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0))).ToList()
    End Function

    <Fact>
    Public Sub FilterDialogBuildsTheConditionsAndOrderThatSelectTheRows()
        ReportDefinitions.AddStockReport(m_Cnn, "Q01")
        Using d As New FormDriver
            d.On("FrmGetWhere", Sub(f, n)
                                    Dim g = Grid(f, "GridWhere")
                                    ' The item keys carry a three-digit position before the field
                                    ' name. 大于 on the numeric stock field becomes
                                    ' IsNull(s.FStockNumber,0)>5, and 相似 on the name becomes Like
                                    ' '%螺%', as the assertion below expects.
                                    SetCondition(g, 0, "", "004-FStockNumber", "大于", "5")
                                    SetCondition(g, 1, "并且", "002-FName", "相似", "螺")
                                    ' TabControl1 is reached late-bound through Object; index 1 is
                                    ' the page that holds gridFields and the sort buttons used
                                    ' next.
                                    CType(f.Controls.Find("TabControl1", True)(0), Object).SelectedIndex = 1
                                    Dim fields = Grid(f, "gridFields")
                                    ' FindRow looks for the text FCode in the FFieldAlias column
                                    ' from row 0; the row it returns becomes current, so
                                    ' btnAddOrder adds that field to the sort.
                                    fields.Row = fields.FindRow("FCode", 0, "FFieldAlias")
                                    CType(f.Controls.Find("btnAddOrder", True)(0), Button).PerformClick()
                                    Dim o = Grid(f, "gridOrderByFields")
                                    ' 降序 in the new sort row is what turns into "m.FCode Desc" in
                                    ' OrderByString.
                                    o.Item(0, "FSortType") = "降序"
                                    FormDriver.Click(f, "btnOk")
                                End Sub)
            Assert.True(m_Where.GetWhere("Q01", QueryTypeEnum.Report))
            ' No message box was shown, so every value passed the dialog's checks.
            Assert.Empty(d.Messages)
        End Using
        Assert.Equal("(IsNull(s.FStockNumber,0)>5 And m.FName Like '%螺%')", m_Where.WhereString)
        Assert.Equal("m.FCode Desc", CStr(m_Where.OrderByString))
        ' The two clauses are run against the aliases s and m that the report uses, showing they
        ' are valid SQL there; two stock rows of goods M01 pass the conditions.
        Assert.Equal(New String() {"M01", "M01"}, Rows("Select m.FCode from Materiel_Stock s inner join Base_Materiel m on m.FID=s.FMaterielID Where " & m_Where.WhereString & " Order by " & CStr(m_Where.OrderByString)).ToArray())
    End Sub

    <Fact>
    Public Sub ConditionsOnDatesFlagsListsAndTotalsAreWrittenAsTheirSQL()
        ' The report gets its own SQL, grouped by code and date, with a summed column FTotal.
        ReportDefinitions.AddStockReport(m_Cnn, "Q01B", "Select m.FCode,c.FDate,sum(c.FStockMoney) as FTotal from Materiel_Stock_Check c inner join Base_Materiel m on m.FID=c.FMaterielID @ Group by m.FCode,c.FDate")
        ' The report's fields are replaced by the five added next, so the prefixes 001 to 005
        ' match their positions here.
        m_Cnn.Execute("Delete from t_r_sql_query_field Where FQueryID='Q01B'")
        ' The last number is the data type. As the expected strings show, type 3 (the date) is
        ' compared without IsNull, type 4 (the flag) becomes IsNull(...,0)=1, type 2 wraps in
        ' IsNull(...,0) only for the comparison, and type 1 (text) uses IsNull(...,'').
        ReportDefinitions.AddField(m_Cnn, "Q01B", 1, "c", "FDate", "日期", 3)
        ReportDefinitions.AddField(m_Cnn, "Q01B", 2, "m", "FDisabled", "停用", 4)
        ReportDefinitions.AddField(m_Cnn, "Q01B", 3, "c", "FStockNumber", "数量", 2)
        ReportDefinitions.AddField(m_Cnn, "Q01B", 4, "m", "FCode", "编码", 1)
        ' This field has no table alias; its name is the aggregate sum(c.FStockMoney) and its
        ' alias FTotal, so a condition on it is written into HavingString rather than WhereString.
        ReportDefinitions.AddField(m_Cnn, "Q01B", 5, "", "sum(c.FStockMoney)", "合计", 2, "FTotal")
        Using d As New FormDriver
            d.On("FrmGetWhere", Sub(f, n)
                                    Dim g = Grid(f, "GridWhere")
                                    SetCondition(g, 0, "", "001-FDate", "大于等于", "2024-01-01")
                                    g.Row = 1
                                    g.Item(1, "Item") = "002-FDisabled"
                                    ' The flag is entered as a user does, by checking the cell,
                                    ' then given the value 1; the row gets no join, yet the result
                                    ' joins it with And.
                                    g.SetCellCheck(1, "InputValue", C1.Win.C1FlexGrid.CheckEnum.Checked)
                                    g.Item(1, "InputValue") = "1"
                                    ' 包括 with 4,30 becomes In (4,30) without IsNull; 不包括 with the
                                    ' quoted list becomes IsNull(m.FCode,'') Not In followed by
                                    ' the list.
                                    SetCondition(g, 2, "并且", "003-FStockNumber", "包括", "4,30")
                                    SetCondition(g, 3, "并且", "004-FCode", "不包括", "'M02','M03'")
                                    SetCondition(g, 4, "并且", "005-FTotal", "大于", "10")
                                    FormDriver.Click(f, "btnOk")
                                End Sub)
            Assert.True(m_Where.GetWhere("Q01B", QueryTypeEnum.Report))
            Assert.Empty(d.Messages)
        End Using
        ' Each of the five conditions takes one slot in both clauses: a slot that belongs to the
        ' other clause holds 1=1, keeping the And chain valid. Here four real conditions and one
        ' 1=1 make up WHERE. The expected text has two spaces after Not In, and the comparison is
        ' exact.
        Assert.Equal("(c.FDate>='2024-01-01' And IsNull(m.FDisabled,0)=1 And c.FStockNumber In (4,30) And IsNull(m.FCode,'') Not In  ('M02','M03') And 1=1)", m_Where.WhereString)
        ' HavingString mirrors it: four 1=1 and the total's condition last.
        Assert.Equal("(1=1 And 1=1 And 1=1 And 1=1 And IsNull(sum(c.FStockMoney),0)>10)", m_Where.HavingString)
        ' The description uses the captions instead of the field names, shows the checked flag as
        ' 是 and brackets the lists.
        Assert.Equal("日期 大于等于 2024-01-01 并且 停用 等于 是 并且 数量 包括 (4,30) 并且 编码 不包括 ('M02','M03') 并且 合计 大于 10", m_Where.WhereDepiction)
        ' the clauses run on the database
        m_Cnn.GetDataTable("Select m.FCode from Materiel_Stock_Check c inner join Base_Materiel m on m.FID=c.FMaterielID Where " & m_Where.WhereString & " Group by m.FCode Having " & m_Where.HavingString)
    End Sub

    <Fact>
    Public Sub AConditionOnAnIntegerFieldTypedAsTextFindsItsRows()
        ReportDefinitions.AddStockReport(m_Cnn, "Q01E")
        ' FDataType 1 makes the integer storage field count as text, so the value is quoted and
        ' wrapped in IsNull(...,'').
        m_Cnn.Execute("Update t_r_sql_query_field Set FDataType=1 Where FQueryID='Q01E' And FFieldName='FStorageID'")
        Using d As New FormDriver
            OnCondition(d, "003-FStorageID", "等于", "2")
            Assert.True(m_Where.GetWhere("Q01E", QueryTypeEnum.Report))
        End Using
        ' SQL Server converts the quoted '2' to the integer type of the column for the comparison,
        ' so storage 2 still matches and returns M01.
        Assert.Equal("(IsNull(s.FStorageID,'')='2')", m_Where.WhereString)
        Assert.Equal(New String() {"M01"}, Rows("Select m.FCode from Materiel_Stock s inner join Base_Materiel m on m.FID=s.FMaterielID Where " & m_Where.WhereString).ToArray())
    End Sub

    <Fact>
    Public Sub AValueThatDoesNotFitItsFieldIsRefusedAndTheDialogStaysOpen()
        ReportDefinitions.AddStockReport(m_Cnn, "Q01C")
        Using d As New FormDriver
            d.On("FrmGetWhere", Sub(f, n)
                                    ' The first showing enters abc into the numeric field and
                                    ' presses OK; the dialog refuses it and stays open. The next
                                    ' showing cancels, so GetWhere returns False.
                                    If n > 0 Then FormDriver.Click(f, "btnCancel") : Return
                                    SetCondition(Grid(f, "GridWhere"), 0, "", "004-FStockNumber", "大于", "abc")
                                    FormDriver.Click(f, "btnOk")
                                End Sub)
            Assert.False(m_Where.GetWhere("Q01C", QueryTypeEnum.Report))
            ' The message is the field's caption 数量 followed by the must-be-a-number text, and it
            ' is the only one shown.
            Assert.Equal(New String() {"数量必须为数字！"}, d.Messages.ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub ASharedSchemeSavedFromTheDialogIsChosenAgainFromTheTree()
        ReportDefinitions.AddStockReport(m_Cnn, "Q01D")
        Using d As New FormDriver
            d.On("frmSaveAsProj", Sub(f, n)
                                      FormDriver.SetText(f, "txtProjName", "大库存")
                                      ' RadioButton2 stores the scheme in the database, where
                                      ' t_filterproj is checked below; the key checked there is
                                      ' w-0- followed by the query ID.
                                      Ui.Find(Of RadioButton)(f, "RadioButton2").Checked = True
                                      FormDriver.Click(f, "btnOk")
                                  End Sub)
            d.On("FrmGetWhere", Sub(f, n)
                                    If n > 0 Then FormDriver.Click(f, "btnCancel") : Return
                                    SetCondition(Grid(f, "GridWhere"), 0, "", "004-FStockNumber", "大于等于", "10")
                                    Ui.ClickCommand(f, "cmdSaveAsProj")
                                End Sub)
            ' This first run ends by cancel and returns False, but the scheme saved with
            ' cmdSaveAsProj is already stored.
            Assert.False(m_Where.GetWhere("Q01D", QueryTypeEnum.Report))
            Assert.Equal(1, CInt(m_Cnn.GetSingleValue("Select count(*) from t_filterproj Where FFilterID='w-0-Q01D' And FProjName=N'大库存'")))

            ' The second handler replaces no row; it opens the second root of the tree, which
            ' lists the stored schemes, and selects the new scheme by its key. Selecting it loads
            ' its conditions, so OK alone gives >=10.
            d.On("FrmGetWhere", Sub(f, n)
                                    Dim t = Ui.Find(Of TreeView)(f, "TreeView1")
                                    t.Nodes(1).Expand()
                                    t.SelectedNode = t.Nodes(1).Nodes("大库存")
                                    FormDriver.Click(f, "btnOk")
                                End Sub)
            Assert.True(m_Where.GetWhere("Q01D", QueryTypeEnum.Report))
            Assert.Empty(d.Messages)
        End Using
        Assert.Equal("(IsNull(s.FStockNumber,0)>=10)", m_Where.WhereString)
        ' FilterProjName reports the scheme chosen in the tree.
        Assert.Equal("大库存", m_Where.FilterProjName)
    End Sub

    <Fact>
    Public Sub AReportsLastConditionsArePublishedAndComeBackAsTheDefaultScheme()
        ReportDefinitions.AddStockReport(m_Cnn, "Q04")
        Using d As New FormDriver
            OnCondition(d, "002-FName", "等于", "螺母")
            Assert.True(m_Where.GetWhere("Q04", QueryTypeEnum.Report))
            ' Copies the conditions of the last GetWhere to a public scheme named 公共 of the same
            ' filter key; its detail row keeps the input value 螺母, as checked next.
            m_Where.SaveLocalProjToPublic("Q04", QueryTypeEnum.Report, Nothing, "公共")
            Assert.Equal("螺母", CStr(m_Cnn.GetSingleValue("Select FInputValue from t_filterprojDetail Where FFilterID='w-0-Q04' And FProjName=N'公共'")))

            ' the user changes the conditions; loading the public scheme brings the published ones back
            OnCondition(d, "002-FName", "等于", "垫圈")
            Assert.True(m_Where.GetWhere("Q04", QueryTypeEnum.Report))
            Assert.Equal("(IsNull(m.FName,'')='垫圈')", m_Where.WhereString)
            ' Loads the public scheme back as this computer's conditions; the next dialog then
            ' only presses OK and hands back 螺母 instead of the later 垫圈.
            m_Where.LoadPublicProjToLocal("Q04", QueryTypeEnum.Report, Nothing, "公共")
            d.On("FrmGetWhere", Sub(f, n) FormDriver.Click(f, "btnOk"))
            Assert.True(m_Where.GetWhere("Q04", QueryTypeEnum.Report))
        End Using
        Assert.Equal("(IsNull(m.FName,'')='螺母')", m_Where.WhereString)
    End Sub

    ' A published scheme row with no description value (NULL) is copied as the default scheme.
    <Fact>
    Public Sub APublishedSchemeRowWithoutADescriptionBecomesTheDefaultScheme()
        ReportDefinitions.AddStockReport(m_Cnn, "Q04B")
        Using d As New FormDriver
            OnCondition(d, "002-FName", "等于", "螺母")
            Assert.True(m_Where.GetWhere("Q04B", QueryTypeEnum.Report))
            m_Where.SaveLocalProjToPublic("Q04B", QueryTypeEnum.Report, Nothing, "公共")
            ' The description value of every detail row of the published scheme is cleared to NULL
            ' before it is loaded back; the result must still be the published condition.
            m_Cnn.Execute("Update t_filterprojDetail Set FDescriptValue=NULL Where FFilterID='w-0-Q04B'")
            OnCondition(d, "002-FName", "等于", "垫圈")
            Assert.True(m_Where.GetWhere("Q04B", QueryTypeEnum.Report))
            m_Where.LoadPublicProjToLocal("Q04B", QueryTypeEnum.Report, Nothing, "公共")
            d.On("FrmGetWhere", Sub(f, n) FormDriver.Click(f, "btnOk"))
            Assert.True(m_Where.GetWhere("Q04B", QueryTypeEnum.Report))
        End Using
        Assert.Equal("(IsNull(m.FName,'')='螺母')", m_Where.WhereString)
    End Sub

    <Fact>
    Public Sub ParameterDialogHandsBackTheValuesAndTheirCondition()
        ' Arguments after the query ID: 0, position, field expression, caption, data type,
        ' operator, default value. The storage defaults to 1, shown in row 0 of the dialog.
        ReportDefinitions.AddParameter(m_Cnn, "Q02", 0, 1, "s.FStorageID", "仓库", 2, "等于", "1")
        ReportDefinitions.AddParameter(m_Cnn, "Q02", 0, 2, "m.FName", "名称", 1, "相似", "")
        Using d As New FormDriver
            d.On("FrmGetParameter", Sub(f, n)
                                        Dim g = Grid(f, "Grid")
                                        Assert.Equal("1", CStr(g.Item(0, "InputValue")))
                                        g.Item(1, "InputValue") = "螺"
                                        FormDriver.Click(f, "btnOk")
                                    End Sub)
            Assert.True(m_Where.GetParameter("Q02", ParameterTypeEnum.Report))
            Assert.Empty(d.Messages)
        End Using
        ' Parameters are keyed by the field expression, not by the caption.
        Assert.Equal("螺", CStr(m_Where.Parameters.Item("m.FName").Value))
        ' Unlike the filter dialog, the parameter clause has no IsNull wrapping and no outer
        ' brackets.
        Assert.Equal("s.FStorageID=1 And m.FName Like '%螺%'", m_Where.WhereStringParameter)
        Assert.Equal("仓库 等于 1 并且 名称 相似 螺", m_Where.WhereDepictionParameter)
        ' WhereString, not WhereStringParameter, is used here; after GetParameter it selects M01
        ' and M02, the goods in storage 1 whose names contain 螺.
        Assert.Equal(New String() {"M01", "M02"}, Rows("Select m.FCode from Materiel_Stock s inner join Base_Materiel m on m.FID=s.FMaterielID Where " & m_Where.WhereString & " Order by m.FCode").ToArray())
    End Sub

    <Fact>
    Public Sub AParameterValueWithAQuoteSelectsTheRowsThatHoldIt()
        ' The name is written with a doubled apostrophe in the SQL literal and is stored as O'形圈.
        m_Cnn.Execute("Insert into Base_Materiel(FID,FParentID,FCode,FName,FDisabled) Values(9,0,'M09',N'O''形圈',0)")
        m_Cnn.Execute("Insert into Materiel_Stock(FStorageID,FMaterielID,FStockNumber,FStockMoney) Values(1,9,1,1)")
        ReportDefinitions.AddParameter(m_Cnn, "Q02B", 0, 1, "m.FName", "名称", 1, "等于", "")
        Using d As New FormDriver
            d.On("FrmGetParameter", Sub(f, n)
                                        Grid(f, "Grid").Item(0, "InputValue") = "O'形圈"
                                        FormDriver.Click(f, "btnOk")
                                    End Sub)
            Assert.True(m_Where.GetParameter("Q02B", ParameterTypeEnum.Report))
        End Using
        ' The value is handed back with its single apostrophe; for the clause built from it to run
        ' and match only M09, the apostrophe has to reach the SQL doubled.
        Assert.Equal("O'形圈", CStr(m_Where.Parameters.Item("m.FName").Value))
        Assert.Equal(New String() {"M09"}, Rows("Select m.FCode from Materiel_Stock s inner join Base_Materiel m on m.FID=s.FMaterielID Where " & m_Where.WhereString).ToArray())
    End Sub

    <Fact>
    Public Sub ParameterDefaultsResolveVariablesListsAndTotals()
        ' @MonthStart as the default date resolves to the first day of the current month.
        ReportDefinitions.AddParameter(m_Cnn, "Q02C", 0, 1, "c.FDate", "起始日期", 3, "大于等于", "@MonthStart")
        ' The LIST text pairs values with captions, separated by |; value 0 is described as 在用.
        ReportDefinitions.AddParameter(m_Cnn, "Q02C", 0, 2, "m.FDisabled", "状态", 2, "等于", "0", "LIST:0;在用|1;停用")
        ReportDefinitions.AddParameter(m_Cnn, "Q02C", 0, 3, "s.FStorageID", "仓库", 2, "包括", "1,2")
        ' A parameter on sum(...) goes to SqlHaving rather than SqlWhere.
        ReportDefinitions.AddParameter(m_Cnn, "Q02C", 0, 4, "sum(s.FStockNumber)", "合计", 2, "大于", "5")
        ' @Title adds nothing to either clause; it appears only in the description and in the SQL
        ' text that ExplainParameterInSQLString fills.
        ReportDefinitions.AddParameter(m_Cnn, "Q02C", 0, 5, "@Title", "标题", 1, "等于", "库存")
        Dim Paras As New ParameterCollection
        Dim SqlWhere As String = "", SqlHaving As String = ""
        ' Builds the clauses and the description from the defaults alone, without showing the
        ' dialog; the clauses come back through the ByRef strings.
        Dim Desc = m_Where.SetInitParameter("Q02C", ParameterTypeEnum.Report, Paras, Nothing, SqlWhere, SqlHaving)
        ' The month start is taken from the server's clock, as the resolved @MonthStart is
        ' compared against it.
        Dim Today = CDate(m_Cnn.GetSingleValue("Select getdate()"))
        Dim MonthStart = New Date(Today.Year, Today.Month, 1).ToString("yyyy-MM-dd")
        Assert.Equal("c.FDate>='" & MonthStart & "' And m.FDisabled=0 And s.FStorageID In (1,2)", SqlWhere)
        Assert.Equal("sum(s.FStockNumber)>5", SqlHaving)
        Assert.Equal("在用", CStr(Paras("m.FDisabled").Descript))
        Assert.Equal("起始日期 大于等于 " & MonthStart & " 并且 状态 等于 在用 并且 仓库 包括 (1,2) 并且 合计 大于 5 并且 标题 等于 库存", Desc)
        ' @Title is replaced by its value in quotes, and the rest of the SQL, including In (1,2),
        ' is left as written.
        Assert.Equal("Select '库存' where 1 In (1,2)", m_Where.ExplainParameterInSQLString("Select @Title where 1 In (1,2)", Paras))
    End Sub

    <Fact>
    Public Sub PeriodDatesAndSystemVariablesFollowTheAccountingDay()
        ' With accounting day 25, period 3 of 2024 runs from the 26th of the month before to the
        ' 25th: 2/26 to 3/25.
        Assert.Equal(#2/26/2024#, m_Where.GetPeriodStartDate(2024, 3, 25))
        Assert.Equal(#3/25/2024#, m_Where.GetPeriodEndDate(2024, 3, 25))
        ' Period 1 starts in the previous year, on 12/26/2023.
        Assert.Equal(#12/26/2023#, m_Where.GetPeriodStartDate(2024, 1, 25))
        ' Accounting day 0 ends the period on the last day of its month, 2/29 in the leap year
        ' 2024.
        Assert.Equal(#2/29/2024#, m_Where.GetPeriodEndDate(2024, 2, 0))
        ' Both keys are deleted first so the inserts below do not meet rows from an earlier run,
        ' and again in Finally so later tests see no stored accounting day.
        m_Cnn.Execute("Delete from t_r_syspara Where FKey in ('PeriodDay','Region')")
        m_Cnn.Execute("Insert into t_r_syspara(FKey,FName,FValue,FVisible) Values('PeriodDay',N'会计日','20',1)")
        m_Cnn.Execute("Insert into t_r_syspara(FKey,FName,FValue,FVisible) Values('Region',N'地区',N'华东',1)")
        Try
            ' With no day passed, the stored PeriodDay 20 is used, ending period 5 on 5/20.
            Assert.Equal(#5/20/2024#, m_Where.GetPeriodEndDate(2024, 5))
            ' @LoginUserID becomes 2, the administrator logged in by the constructor; @Region
            ' becomes its value in quotes when it stands alone, and bare inside an existing
            ' literal such as '%@Region%'.
            Assert.Equal("Select * from t Where FUserID=2 And FRegion='华东' And FName like '%华东%'", m_Where.SetSysPara("Select * from t Where FUserID=@LoginUserID And FRegion=@Region And FName like '%@Region%'"))
        Finally
            m_Cnn.Execute("Delete from t_r_syspara Where FKey in ('PeriodDay','Region')")
        End Try
    End Sub

    <Fact>
    Public Sub TheQuickFilterBarTurnsItsValuesIntoConditionsAndAsksForARetrieve()
        ' Use:1 puts the parameter on the quick filter bar.
        ReportDefinitions.AddParameter(m_Cnn, "Q03", 0, 1, "s.FStorageID", "仓库", 2, "等于", "1", "", "Use:1")
        ' The name parameter also carries AR:1, set off by a tab; only a change to this parameter
        ' is expected to count as a retrieve request.
        ReportDefinitions.AddParameter(m_Cnn, "Q03", 0, 2, "m.FName", "名称", 1, "相似", "", "", "Use:1" & vbTab & "AR:1")
        Dim Changed As New List(Of String)
        Dim Handler = Sub(s As Object, e As Easy.Win.EasyWhere.EventHandler.FilterValueChangedEventArgs) Changed.Add(e.FieldName & "=" & CStr(e.Value))
        ' m_Where is never handed to the bar, yet both the FilterValueChanged event and
        ' WhereString are read through it below.
        AddHandler m_Where.EventHandler.FilterValueChanged, Handler
        Using f As New Form
            Dim bar As New ParasFilter With {.QueryID = "Q03", .QueryType = QueryTypeEnum.Report, .Dock = DockStyle.Fill}
            Dim Retrieve As Integer
            AddHandler bar.FilterValueChangedForActiveRetrieve, Sub(s, e) Retrieve += 1
            f.Controls.Add(bar)
            bar.InitFastFilter()
            f.Show()
            ' The name's text box is the one tagged "1"; setting its Value is the only change
            ' made, so one retrieve request and one FilterValueChanged event are expected.
            Dim Name = bar.Controls.OfType(Of Easy.Win.Input.EasyTextBox)().Single(Function(t) CStr(t.Tag) = "1")
            Name.Value = "螺"
            Assert.Equal(1, Retrieve)
            ' GetValues turns the bar's values into the clause checked below: the storage default
            ' 1 and the name typed here.
            Assert.True(bar.GetValues())
        End Using
        ' Removed after the form is disposed, so Changed stops collecting.
        RemoveHandler m_Where.EventHandler.FilterValueChanged, Handler
        ' The storage default set when the bar was built raises no FilterValueChanged; only the
        ' typed name does.
        Assert.Equal(New String() {"m.FName=螺"}, Changed.ToArray())
        Assert.Equal("s.FStorageID=1 And m.FName Like '%螺%'", m_Where.WhereString)
    End Sub

    <Fact>
    Public Sub AProtectedParameterListKeepsTheOrOfItsSourceInsideTheViewFilter()
        ' The source SQL has an Or in its WHERE, the case this test checks once a rights condition
        ' is added.
        ReportDefinitions.AddParameter(m_Cnn, "Q02D", 0, 1, "m.FCode", "编码", 1, "等于", "", "Select FCode,FName from Base_Materiel Where FParentID=0 Or FDisabled=0")
        m_Cnn.Execute("Update t_r_sql_para_field Set FSrcTable='Base_Materiel' Where FQueryID='Q02D'")
        Dim p As New EasyDBConnection.ParameterCollection
        ' The current FRecordViewProtect of item class 04 is kept in a parameter and written back
        ' in Finally, whatever its value, so later tests find it as it was.
        p.Add("@P", m_Cnn.GetSingleValue("Select FRecordViewProtect from t_ItemClass Where FItemClassID='04'"), SqlDbType.Int)
        m_Cnn.Execute("Update t_ItemClass Set FRecordViewProtect=2 Where FItemClassID='04'")
        Dim Source As String = ""
        Try
            Using d As New FormDriver
                d.On("FrmGetParameter", Sub(f, n)
                                            ' Only the list source the dialog gives row 0 is read;
                                            ' the dialog is then cancelled.
                                            Source = CStr(Grid(f, "Grid").Item(0, "SourceString"))
                                            FormDriver.Click(f, "btnCancel")
                                        End Sub)
                m_Where.GetParameter("Q02D", ParameterTypeEnum.Report)
            End Using
        Finally
            m_Cnn.Execute("Update t_ItemClass Set FRecordViewProtect=@P Where FItemClassID='04'", p)
        End Try
        ' The original condition is bracketed before And dbo.OperateAllow(...) is added. Without
        ' the brackets, And binds tighter than Or, so every row with FParentID=0 would pass
        ' whatever its rights.
        Assert.Equal("Select FCode,FName from Base_Materiel Where (FParentID=0 Or FDisabled=0) And dbo.OperateAllow(Base_Materiel.FViewableUsers,2)=1", Source)
    End Sub

    <Fact>
    Public Sub AValueSetOnTheQuickFilterBarIsTheValueItHandsBack()
        ReportDefinitions.AddParameter(m_Cnn, "Q03B", 0, 1, "m.FName", "名称", 1, "等于", "", "", "Use:1")
        Using f As New Form
            Dim bar As New ParasFilter With {.QueryID = "Q03B", .QueryType = QueryTypeEnum.Report, .Dock = DockStyle.Fill}
            f.Controls.Add(bar)
            bar.InitFastFilter()
            f.Show()
            ' ParameterValue, given the bar and the field expression, sets the value in the bar's
            ' box and reads it back from there.
            m_Where.ParameterValue(bar, "m.FName") = "螺母"
            Assert.Equal("螺母", CStr(m_Where.ParameterValue(bar, "m.FName")))
            Assert.True(bar.GetValues())
        End Using
        ' An equality on the bar is written without IsNull.
        Assert.Equal("m.FName='螺母'", m_Where.WhereString)
    End Sub

    <Fact>
    Public Sub ARenamedParameterSchemeBringsItsValuesBackWhenChosenAgain()
        ReportDefinitions.AddParameter(m_Cnn, "Q02F", 0, 1, "m.FName", "名称", 1, "等于", "")
        Using d As New FormDriver
            ' The first save stores 螺母方案 as a shared scheme (RadioButton2).
            d.On("frmSaveAsProj", Sub(f, n)
                                      FormDriver.SetText(f, "txtProjName", "螺母方案")
                                      Ui.Find(Of RadioButton)(f, "RadioButton2").Checked = True
                                      FormDriver.Click(f, "btnOk")
                                  End Sub)
            ' the input box that asks for the new scheme name
            d.On("Form", Sub(f, n)
                             f.Controls.OfType(Of TextBox)().Single().Text = "紧固件"
                             f.DialogResult = DialogResult.OK
                         End Sub)
            d.On("FrmGetParameter", Sub(f, n)
                                        Dim g = Grid(f, "Grid"), t = Ui.Find(Of TreeView)(f, "TreeView1")
                                        If n = 0 Then
                                            g.Item(0, "InputValue") = "螺母"
                                            Ui.ClickCommand(f, "cmdSaveAsProj")
                                        ElseIf n = 1 Then
                                            t.Nodes(1).Expand()
                                            ' The scheme just saved sits under the second root and
                                            ' is selected by its key.
                                            t.SelectedNode = t.Nodes(1).Nodes("螺母方案")
                                            ' the rename command of the tree's context menu
                                            Dim Cmd = f.GetType().GetProperty("cmdEditProjName", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(f)
                                            ' BeginInvoke delays the context menu's rename command
                                            ' until this handler returns, so the rename prompt is
                                            ' answered by the Form handler above. C1Command's
                                            ' non-public Invoke is called as a mouse click on the
                                            ' menu item.
                                            f.BeginInvoke(New MethodInvoker(Sub() GetType(C1.Win.C1Command.C1Command).GetMethod("Invoke", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Cmd, New Object() {C1.Win.C1Command.ClickSourceEnum.Mouse, Nothing})))
                                        Else
                                            g.Item(0, "InputValue") = "垫圈"
                                            ' Selecting the default scheme first and then the
                                            ' renamed one reloads its stored value, replacing the
                                            ' 垫圈 typed just before; the renamed node is found by
                                            ' its text.
                                            t.SelectedNode = t.Nodes(0).Nodes(0)
                                            t.SelectedNode = t.Nodes(1).Nodes.Cast(Of TreeNode)().Single(Function(x) x.Text = "紧固件")
                                            FormDriver.Click(f, "btnOk")
                                        End If
                                    End Sub)
            Assert.True(m_Where.GetParameter("Q02F", ParameterTypeEnum.Report))
        End Using
        ' The value handed back is the one saved under the scheme's old name.
        Assert.Equal("螺母", CStr(m_Where.Parameters.Item("m.FName").Value))
    End Sub

    ' A scheme kept on this computer renamed to the name of another one there is refused, and both keep their names.
    <Fact>
    Public Sub ALocalParameterSchemeRenamedToATakenNameKeepsItsName()
        ReportDefinitions.AddParameter(m_Cnn, "Q02G", 0, 1, "m.FName", "名称", 1, "等于", "")
        ' The two local saves take these names in order.
        Dim Names As New Queue(Of String)({"螺母方案", "紧固件"})
        Dim Kept As String() = Nothing
        Using d As New FormDriver
            d.On("frmSaveAsProj", Sub(f, n)
                                      FormDriver.SetText(f, "txtProjName", Names.Dequeue())
                                      ' RadioButton1 keeps the scheme on this computer, under the
                                      ' tree's first root.
                                      Ui.Find(Of RadioButton)(f, "RadioButton1").Checked = True
                                      FormDriver.Click(f, "btnOk")
                                  End Sub)
            ' the input box that asks for the new scheme name
            d.On("Form", Sub(f, n)
                             f.Controls.OfType(Of TextBox)().Single().Text = "紧固件"
                             f.DialogResult = DialogResult.OK
                         End Sub)
            ' the reconnect question asked when a store cannot be opened
            d.On("FrmWaitReConnect", Sub(f, n) f.Close())
            d.On("FrmGetParameter", Sub(f, n)
                                        Dim t = Ui.Find(Of TreeView)(f, "TreeView1")
                                        ' Showings 0 and 1 each save a scheme, 2 renames 螺母方案 to
                                        ' the name 紧固件 already taken, and the last reads the local
                                        ' names, then cancels.
                                        If n < 2 Then
                                            Ui.ClickCommand(f, "cmdSaveAsProj")
                                        ElseIf n = 2 Then
                                            t.SelectedNode = t.Nodes(0).Nodes("螺母方案")
                                            Dim Cmd = f.GetType().GetProperty("cmdEditProjName", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(f)
                                            f.BeginInvoke(New MethodInvoker(Sub() GetType(C1.Win.C1Command.C1Command).GetMethod("Invoke", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Cmd, New Object() {C1.Win.C1Command.ClickSourceEnum.Mouse, Nothing})))
                                        Else
                                            Kept = t.Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(x) x.Text).ToArray()
                                            FormDriver.Click(f, "btnCancel")
                                        End If
                                    End Sub)
            m_Where.GetParameter("Q02G", ParameterTypeEnum.Report)
            ' The rename is refused with a single message and no other message.
            Assert.Equal(New String() {"该方案名称已存在！"}, d.Messages.ToArray())
        End Using
        ' The local root lists the default scheme first, then both saved schemes under their
        ' original names.
        Assert.Equal(New String() {"默认方案", "螺母方案", "紧固件"}, Kept)
    End Sub

    <Fact>
    Public Sub ChoosingASchemeWithoutSortFieldsAfterOneWithAllOfThemLetsFieldsBeAddedAgain()
        ReportDefinitions.AddStockReport(m_Cnn, "Q01F")
        ' The first save takes 无排序, before any sort field is added; the second takes 全排序 after
        ' every field is added.
        Dim Names As New Queue(Of String)({"无排序", "全排序"})
        Dim AddEnabled, RemoveEnabled As Boolean
        Using d As New FormDriver
            d.On("frmSaveAsProj", Sub(f, n)
                                      FormDriver.SetText(f, "txtProjName", Names.Dequeue())
                                      Ui.Find(Of RadioButton)(f, "RadioButton2").Checked = True
                                      FormDriver.Click(f, "btnOk")
                                  End Sub)
            d.On("FrmGetWhere", Sub(f, n)
                                    Dim t = Ui.Find(Of TreeView)(f, "TreeView1")
                                    Dim AddOrder = Ui.Find(Of Button)(f, "btnAddOrder"), RemoveOrder = Ui.Find(Of Button)(f, "btnRemoveOrder")
                                    If n = 0 Then
                                        Ui.ClickCommand(f, "cmdSaveAsProj")
                                    ElseIf n = 1 Then
                                        CType(f.Controls.Find("TabControl1", True)(0), Object).SelectedIndex = 1
                                        Dim fields = Grid(f, "gridFields")
                                        ' Each field row is made current and added to the sort in
                                        ' turn; the five rows counted below are one per field of
                                        ' the report.
                                        For r = 0 To fields.Rows.Count - 1
                                            fields.Row = r
                                            AddOrder.PerformClick()
                                        Next
                                        Ui.ClickCommand(f, "cmdSaveAsProj")
                                    Else
                                        t.Nodes(1).Expand()
                                        ' 全排序 is chosen first so its full sort list is on screen;
                                        ' choosing 无排序 then has to empty it again.
                                        t.SelectedNode = t.Nodes(1).Nodes("全排序")
                                        t.SelectedNode = t.Nodes(1).Nodes("无排序")
                                        ' With no sort field left, adding has to be enabled again
                                        ' and removing disabled.
                                        AddEnabled = AddOrder.Enabled
                                        RemoveEnabled = RemoveOrder.Enabled
                                        FormDriver.Click(f, "btnCancel")
                                    End If
                                End Sub)
            m_Where.GetWhere("Q01F", QueryTypeEnum.Report)
        End Using
        Assert.Equal(5, CInt(m_Cnn.GetSingleValue("Select count(*) from t_filterprojSortFields Where FFilterID='w-0-Q01F' And FProjName=N'全排序'")))
        Assert.True(AddEnabled)
        Assert.False(RemoveEnabled)
    End Sub

    <Fact>
    Public Sub AnOperatorChosenOnAFilterOfTheMergedSecondQueryRebuildsItsValueEditor()
        ReportDefinitions.AddParameter(m_Cnn, "Q03C", 0, 1, "m.FName", "名称", 1, "等于", "", "", "Use:1")
        ReportDefinitions.AddParameter(m_Cnn, "Q03D", 0, 1, "m.FCode", "编码", 1, "等于", "", "Select FCode,FName from Base_Materiel", "Use:1")
        ' The second query's list takes its value, filter and display from FCode.
        m_Cnn.Execute("Update t_r_sql_para_field Set FSrcField='FCode',FFilterField='FCode',FDisplayField='FCode',FColumnInfo='Name:FCode' Where FQueryID='Q03D'")
        Using f As New Form
            ' QueryID2 and QueryType2 merge the second query's parameters into the same bar.
            Dim bar As New ParasFilter With {.QueryID = "Q03C", .QueryType = QueryTypeEnum.Report, .QueryID2 = "Q03D", .QueryType2 = QueryTypeEnum.Report, .Dock = DockStyle.Fill}
            f.Controls.Add(bar)
            bar.InitFastFilter()
            f.Show()
            ' Choosing 包括 in the operator combo tagged "1" must replace that filter's value editor
            ' with one MultiSelector of the same tag.
            bar.Controls.OfType(Of Easy.Win.Input.ComboBox)().Single(Function(c) CStr(c.Tag) = "1").SelectedValue = "包括"
            Assert.Single(bar.Controls.OfType(Of MultiSelector)().Where(Function(m) CStr(m.Tag) = "1"))
        End Using
    End Sub

    ' The numbers the selection screen lists when F2 is pressed in the value box of a quick filter on the move bills
    ' (template MoveBill) whose dynamic filter (the column FilterColumn of t_r_sql_para_field) is Filter; entering the
    ' box builds that filter.
    Private Function BillsListedByF2(ByVal QueryID As String, ByVal FilterColumn As String, ByVal Filter As String) As String()
        ' Lists FBillNo of Bill_Move_Base on the bar through Use:1.
        ReportDefinitions.AddParameter(m_Cnn, QueryID, 0, 1, "FBillNo", "单号", 1, "等于", "", "Select FBillNo from Bill_Move_Base", "Use:1")
        Dim p As New EasyDBConnection.ParameterCollection
        p.Add("@ID", QueryID, SqlDbType.NVarChar)
        p.Add("@F", Filter, SqlDbType.NVarChar)
        ' The column name is joined into the SQL text, while the query ID and the filter text
        ' travel as parameters.
        m_Cnn.Execute("Update t_r_sql_para_field Set FSrcTable='Bill_Move_Base',FSrcField='FBillNo',FFilterField='FBillNo',FDisplayField='FBillNo',FColumnInfo='Name:FBillNo'," & FilterColumn & "=@F Where FQueryID=@ID", p)
        ' Both bills are of type MoveBill; the filter under test is what leaves only one of them
        ' listed.
        m_Cnn.Execute("Insert into Bill_Move_Base(FBillID,FBillNo,FBillType) Values(9001,'DB9001','MoveBill'),(9002,'DB9002','MoveBill')")
        Dim Numbers As String() = Nothing
        Try
            Using d As New FormDriver, f As New Form
                ' Reads the bill number of every row of the selection grid, then closes it;
                ' Numbers stays Nothing if the screen never opens.
                d.On("frmSelBill", Sub(x, n)
                                       Dim g = Grid(x, "Grid")
                                       Numbers = Enumerable.Range(0, g.Rows.Count).Select(Function(r) CStr(g.Item(r, "FBillNo"))).ToArray()
                                       x.Close()
                                   End Sub)
                Dim bar As New ParasFilter With {.QueryID = QueryID, .QueryType = QueryTypeEnum.Report, .Dock = DockStyle.Fill}
                f.Controls.Add(bar)
                bar.InitFastFilter()
                f.Show()
                Dim Box = bar.Controls.OfType(Of Easy.Win.Input.EasyComboBox)().Single()
                ' Focus comes first, as entering the box is what builds the filter.
                Box.TextBox.Focus()
                ' &H100 is the Windows key-down message, sent with F2.
                FormDriver.Key(Box, &H100, Keys.F2)
            End Using
        Finally
            ' The two bills are deleted even when the test fails, so their IDs can be inserted
            ' again.
            m_Cnn.Execute("Delete from Bill_Move_Base Where FBillID In (9001,9002)")
        End Try
        Return Numbers
    End Function

    <Fact>
    Public Sub F2OnAQuickFilterListsOnlyTheBillsOfItsDynamicTemporaryFilter()
        Assert.Equal(New String() {"DB9002"}, BillsListedByF2("Q03E", "FDynTempAttachFilter", "Bill_Move_Base.FBillNo='DB9002'"))
    End Sub

    <Fact>
    Public Sub F2OnAQuickFilterListsOnlyTheBillsOfItsDynamicFixedFilter()
        Assert.Equal(New String() {"DB9002"}, BillsListedByF2("Q03F", "FDynFixedAttachFilter", "Bill_Move_Base.FBillNo='DB9002'"))
    End Sub

    ' F2 in the value box of a quick filter on the goods (a basic-data class) opens the goods selection screen.
    <Fact>
    Public Sub F2OnAQuickFilterOverGoodsOpensTheGoodsSelection()
        ReportDefinitions.AddParameter(m_Cnn, "Q03G", 0, 1, "m.FCode", "编码", 1, "等于", "", "Select FCode,FName from Base_Materiel", "Use:1")
        ' With Base_Materiel as the list's source table, F2 opens the goods screen rather than
        ' frmSelBill.
        m_Cnn.Execute("Update t_r_sql_para_field Set FSrcTable='Base_Materiel',FSrcField='FCode',FFilterField='FCode',FDisplayField='FCode',FColumnInfo='Name:FCode' Where FQueryID='Q03G'")
        Dim Shown As New List(Of String)
        Using d As New FormDriver, f As New Form
            d.On("BasicItemManagerForm", Sub(x, n)
                                             Shown.Add(x.GetType().Name)
                                             x.Close()
                                         End Sub)
            Dim bar As New ParasFilter With {.QueryID = "Q03G", .QueryType = QueryTypeEnum.Report, .Dock = DockStyle.Fill}
            f.Controls.Add(bar)
            bar.InitFastFilter()
            f.Show()
            Dim Box = bar.Controls.OfType(Of Easy.Win.Input.EasyComboBox)().Single()
            Box.TextBox.Focus()
            FormDriver.Key(Box, &H100, Keys.F2)
        End Using
        Assert.Equal(New String() {"BasicItemManagerForm"}, Shown.ToArray())
    End Sub

    ' A right-click on the blank part of the scheme tree keeps the chosen shared scheme, so the context menu's
    ' delete removes it.
    <Fact>
    Public Sub ARightClickBelowTheParameterSchemesKeepsTheChosenOneForDelete()
        ReportDefinitions.AddParameter(m_Cnn, "Q02H", 0, 1, "m.FName", "名称", 1, "等于", "")
        ' The shared scheme is inserted straight into t_filterproj, with no detail rows.
        m_Cnn.Execute("Insert into t_filterproj(FFilterID,FProjName) Values('w-0-Q02H',N'旧方案')")
        Dim Failure As String = Nothing
        Using d As New FormDriver
            ' Every question, including the delete confirmation, is answered Yes.
            d.Answer = Function(t) DialogResult.Yes
            d.On("FrmGetParameter", Sub(f, n)
                                        Dim t = Ui.Find(Of TreeView)(f, "TreeView1")
                                        If n = 0 Then
                                            t.Nodes(1).Expand()
                                            t.SelectedNode = t.Nodes(1).Nodes("旧方案")
                                            ' A right mouse-down 5 pixels above the bottom of the
                                            ' tree lands below the nodes; the selected 旧方案 must
                                            ' stay selected afterwards.
                                            GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(t, New Object() {New MouseEventArgs(MouseButtons.Right, 1, 5, t.ClientSize.Height - 5, 0)})
                                            Dim Cmd = f.GetType().GetProperty("cmdDeleteProj", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(f)
                                            ' The delete command runs after this handler returns.
                                            ' An exception it throws is caught and its type name
                                            ' kept, so the assertion reports it instead of it
                                            ' escaping the message loop.
                                            f.BeginInvoke(New MethodInvoker(Sub()
                                                                                Try
                                                                                    GetType(C1.Win.C1Command.C1Command).GetMethod("Invoke", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Cmd, New Object() {C1.Win.C1Command.ClickSourceEnum.Mouse, Nothing})
                                                                                Catch ex As Reflection.TargetInvocationException
                                                                                    Failure = ex.InnerException.GetType().Name
                                                                                End Try
                                                                            End Sub))
                                        Else
                                            FormDriver.Click(f, "btnCancel")
                                        End If
                                    End Sub)
            m_Where.GetParameter("Q02H", ParameterTypeEnum.Report)
        End Using
        Assert.Null(Failure)
        ' The scheme row is gone from the database.
        Assert.Equal(0, CInt(m_Cnn.GetSingleValue("Select count(*) from t_filterproj Where FFilterID='w-0-Q02H'")))
    End Sub

    <Fact>
    Public Sub ADescriptionFormatWithAnUnclosedBracketIsKeptAsWritten()
        ReportDefinitions.AddParameter(m_Cnn, "Q02E", 0, 1, "s.FStorageID", "仓库", 2, "等于", "1")
        Dim Paras As New ParameterCollection
        ' This overload only fills Paras with the defaults; its description is not used.
        m_Where.SetInitParameter("Q02E", ParameterTypeEnum.Report, Paras)
        ' [s.FStorageID] is replaced by its value 1, while the unclosed [备注 is kept as written.
        Assert.Equal("仓库 1 [备注", m_Where.ExplainParameterInDescString("仓库 [s.FStorageID] [备注", Paras))
    End Sub

End Class
