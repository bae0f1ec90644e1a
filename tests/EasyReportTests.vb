Imports System.IO
Imports System.Windows.Forms
Imports Easy.Win
Imports Xunit

' The definition rows of a simple stock report, in the shape the designer writes them (002: FrmReportNew inserts
' the t_r_main row; ModReportData.SaveReport writes the tables, joins, fields and parameters of a SQL report and
' its SQL text with the "@" where the runtime puts the filter), and the wiring the warehouse program gives the
' libraries after its login (001 ModMain.Main).
Friend Module ReportDefinitions

    ''' <summary>
    ''' The stock query used by default: the filter goes in place of "@", after the join and before
    ''' the Order by, so it never lands after the sort. With no filter it returns the four stock
    ''' rows in material-code order, M01 twice.
    ''' </summary>
    Public Const StockSQL As String = "Select m.FCode,m.FName,s.FStorageID,s.FStockNumber,s.FStockMoney from Materiel_Stock s inner join Base_Materiel m on m.FID=s.FMaterielID @ Order by m.FCode"

    ''' <summary>
    ''' Each library object gets the login's main connection and user ID. All but the print object
    ''' also get the account connection.
    ''' </summary>
    Public Sub Wire(ByVal eu As Easy.Win.EasyUser.EasyUser)
        Dim w As New Easy.Win.EasyWhere.EasyWhere
        w.ConnectionMain = eu.Connection
        w.ConnectionAccount = eu.ConnectionAccount
        w.UserID = eu.LoginUserID
        Dim r As New Easy.Win.EasyReport.EasyReport
        r.ConnectionMain = eu.Connection
        r.ConnectionAccount = eu.ConnectionAccount
        r.UserID = eu.LoginUserID
        Dim p As New Easy.Win.EasyPrint.EasyPrint
        p.Connection = eu.Connection
        p.UserID = eu.LoginUserID
        Dim b As New Easy.Win.EasyBase.EasyBase
        b.ConnectionMain = eu.Connection
        b.ConnectionAccount = eu.ConnectionAccount
        b.UserID = eu.LoginUserID
        Dim x As New Easy.Win.MiriBex.MiriBex
        x.ConnectionMain = eu.Connection
        x.ConnectionAccount = eu.ConnectionAccount
        x.UserID = eu.LoginUserID
    End Sub

    ' Three materials in storage 1 and one in storage 2.
    Public Sub AddStock(ByVal Cnn As EasyDBConnection)
        ' Material IDs 1 to 3 are the FMaterielID values of the stock rows below. All have parent
        ' 0 and FDisabled 0.
        Cnn.Execute("Insert into Base_Materiel(FID,FParentID,FCode,FName,FDisabled) Values(1,0,'M01',N'螺栓',0)")
        Cnn.Execute("Insert into Base_Materiel(FID,FParentID,FCode,FName,FDisabled) Values(2,0,'M02',N'螺母',0)")
        Cnn.Execute("Insert into Base_Materiel(FID,FParentID,FCode,FName,FDisabled) Values(3,0,'M03',N'垫圈',0)")
        ' Storage 1 holds 10, 4 and 30 of M01, M02 and M03 (amounts 25, 2 and 3), and storage 2
        ' holds 7 of M01 (17.5). The tests' expected codes, sums and chart points all come from
        ' these numbers.
        Cnn.Execute("Insert into Materiel_Stock(FStorageID,FMaterielID,FStockNumber,FStockMoney) Values(1,1,10,25)")
        Cnn.Execute("Insert into Materiel_Stock(FStorageID,FMaterielID,FStockNumber,FStockMoney) Values(1,2,4,2)")
        Cnn.Execute("Insert into Materiel_Stock(FStorageID,FMaterielID,FStockNumber,FStockMoney) Values(1,3,30,3)")
        Cnn.Execute("Insert into Materiel_Stock(FStorageID,FMaterielID,FStockNumber,FStockMoney) Values(2,1,7,17.5)")
    End Sub

    ' A SQL report (style 0) over the stock: its row in t_r_main, tables, join and output fields (the filter and
    ' sort fields of the filter dialog).
    Public Sub AddStockReport(ByVal Cnn As EasyDBConnection, ByVal ReportID As String, Optional ByVal SourceString As String = StockSQL)
        ' One parameter collection serves every statement below, so @ID is the same report ID
        ' throughout; @S is read only by the update.
        Dim p As New EasyDBConnection.ParameterCollection
        p.Add("@ID", ReportID, SqlDbType.NVarChar)
        p.Add("@S", SourceString, SqlDbType.NVarChar)
        ' Style 0 marks a SQL report. The row is found by FReportID in every later update, so each
        ' test gives its report an ID of its own.
        Cnn.Execute("Insert into t_r_main(FIndex,FReportID,FReportName,FComment,FReportStyle,FParentID,FVisible,FProtect,FRetrieveAtSelectedBasicNode,FViewableUsers,FSystemID) Values(1,@ID,N'库存表','',0,0,1,1,1,'2',0)", p)
        ' The SQL text is written by a second statement once the row exists. Its Where on
        ' FReportID would update every row carrying a repeated ID.
        Cnn.Execute("Update t_r_main Set FSourceString=@S Where FReportID=@ID", p)
        ' Query type 0 is used for the tables, the join and the fields alike. The aliases s and m
        ' are the ones the source SQL, the parameters and the tests' filter expressions use.
        Cnn.Execute("Insert into t_r_sql_query_table(FQueryID,FQueryType,FIndex,FTableName,FTableAlias) Values(@ID,0,1,'Materiel_Stock','s')", p)
        Cnn.Execute("Insert into t_r_sql_query_table(FQueryID,FQueryType,FIndex,FTableName,FTableAlias) Values(@ID,0,2,'Base_Materiel','m')", p)
        ' The join s.FMaterielID = m.FID, stored as two alias and field pairs with the operator
        ' between them.
        Cnn.Execute("Insert into t_r_sql_query_relation(FQueryID,FQueryType,FIndex,FTableAlias1,FFieldName1,FRelation,FTableAlias2,FFieldName2) Values(@ID,0,1,'s','FMaterielID','=','m','FID')", p)
        ' Indexes 1 to 5 give the column order; the filter dialog names a field by its index, so
        ' FStockNumber is "004-FStockNumber". Data type 1 is used for the text columns and 2 for
        ' the number columns, as the tests' parameters use them.
        AddField(Cnn, ReportID, 1, "m", "FCode", "编码", 1)
        AddField(Cnn, ReportID, 2, "m", "FName", "名称", 1)
        AddField(Cnn, ReportID, 3, "s", "FStorageID", "仓库", 2)
        AddField(Cnn, ReportID, 4, "s", "FStockNumber", "数量", 2)
        AddField(Cnn, ReportID, 5, "s", "FStockMoney", "金额", 2)
    End Sub

    ''' <summary>
    ''' Adds one output field, visible and unprotected, offered to the filter (FFilter 1) and the
    ''' sort (FSort '1'). It has no source table, edit mask or visibility rule, and its alias is
    ''' empty unless given.
    ''' </summary>
    Public Sub AddField(ByVal Cnn As EasyDBConnection, ByVal ReportID As String, ByVal Index As Integer, ByVal TableAlias As String, ByVal FieldName As String, ByVal Caption As String, ByVal DataType As Integer, Optional ByVal FieldAlias As String = "")
        ' A fresh collection for each call, since each field brings its own index, aliases and
        ' caption.
        Dim p As New EasyDBConnection.ParameterCollection
        p.Add("@ID", ReportID, SqlDbType.NVarChar)
        p.Add("@A", FieldAlias, SqlDbType.NVarChar)
        p.Add("@I", Index, SqlDbType.Int)
        p.Add("@T", TableAlias, SqlDbType.NVarChar)
        p.Add("@F", FieldName, SqlDbType.NVarChar)
        p.Add("@C", Caption, SqlDbType.NVarChar)
        p.Add("@D", DataType, SqlDbType.Int)
        Cnn.Execute("Insert into t_r_sql_query_field(FQueryID,FQueryType,FIndex,FTableAlias,FFieldName,FFieldAlias,FCaption,FDataType,FOutPut,FVisible,FProtect,FFilter,FGroup,FSort,FWhereRule,FEditMask,FSrcTable,FSrcField,FDisplayField,FFilterField,FSourceString,FColumnInfo,FSrcEditorType,FVisibleExpress,FViewableUsers)" &
                    " Values(@ID,0,@I,@T,@F,@A,@C,@D,1,1,0,1,'','1','','','','','','','','',0,'','')", p)
    End Sub

    ' A parameter of a report or query (t_r_sql_para_field) and the head row of its parameter table.
    Public Sub AddParameter(ByVal Cnn As EasyDBConnection, ByVal QueryID As String, ByVal QueryType As Integer, ByVal Index As Integer, ByVal ParaName As String, ByVal Caption As String, ByVal DataType As Integer, ByVal [Operator] As String, ByVal DefaultValue As String, Optional ByVal SourceString As String = "", Optional ByVal Style As String = "")
        Dim p As New EasyDBConnection.ParameterCollection
        p.Add("@ID", QueryID, SqlDbType.NVarChar)
        p.Add("@Q", QueryType, SqlDbType.Int)
        p.Add("@I", Index, SqlDbType.Int)
        p.Add("@N", ParaName, SqlDbType.NVarChar)
        p.Add("@C", Caption, SqlDbType.NVarChar)
        p.Add("@D", DataType, SqlDbType.Int)
        p.Add("@O", [Operator], SqlDbType.NVarChar)
        p.Add("@V", DefaultValue, SqlDbType.NVarChar)
        p.Add("@S", SourceString, SqlDbType.NVarChar)
        p.Add("@Y", Style, SqlDbType.NVarChar)
        ' The head row is inserted only when none exists yet for this query ID and query type, so
        ' a second parameter of the same report adds only its field row. FQueryName takes the
        ' query ID.
        Cnn.Execute("Insert into t_r_sql_para(FQueryID,FQueryType,FQueryName,FParentID,FIndex) Select @ID,@Q,@ID,0,0 Where not exists (Select 1 from t_r_sql_para Where FQueryID=@ID And FQueryType=@Q)", p)
        ' The operator is not fixed ('0'), no input is required (FMustInput 0) and the parameter
        ' is visible. SourceString gives a list parameter its choices, as the list test does with
        ' the distinct storages.
        Cnn.Execute("Insert into t_r_sql_para_field(FQueryID,FQueryType,FIndex,FParaName,FCaption,FDataType,FOperator,FOperatorFixed,FDefaultValue,FMustInput,FVisible,FStyle,FEditMask,FSrcTable,FSrcField,FDisplayField,FFilterField,FSourceString,FColumnInfo,FDynFixedAttachFilter,FDynTempAttachFilter,FComment)" &
                    " Values(@ID,@Q,@I,@N,@C,@D,@O,'0',@V,0,1,@Y,'','','','','',@S,'','','','')", p)
    End Sub
End Module

' What a user does on the forms: finds a control by its name, clicks a command (a menu item or toolbar button of
' the command library, found by the command's name).
Friend Module Ui
    ''' <summary>
    ''' Searches the whole control tree below f and takes the first control of that name. No match
    ''' throws from the index; a match of another type throws from the cast.
    ''' </summary>
    Public Function Find(Of T As Control)(ByVal f As Control, ByVal Name As String) As T
        Return CType(f.Controls.Find(Name, True)(0), T)
    End Function

    ''' <summary>
    ''' Finds an item by its exact text, not by a command name. The tests use it for buttons whose
    ''' text comes from the report's data, such as a related report's button text or a saved
    ''' scheme's button.
    ''' </summary>
    Public Sub ClickCommandText(ByVal f As Control, ByVal Text As String)
        Dim it = Items(f).FirstOrDefault(Function(i) i.Text = Text)
        If it Is Nothing Then Throw New InvalidOperationException("no menu item or button " & Text)
        ' Posted rather than clicked at once, so a modal window the click opens does not block the
        ' step that asked for the click.
        f.BeginInvoke(New MethodInvoker(Sub() it.PerformClick()))
    End Sub

    ''' <summary>
    ''' Matches only items whose Tag is a C1CommandLink (tested by type name) with a command of that
    ''' name. Separators and untagged items are ruled out before the late-bound Tag.Command is read.
    ''' </summary>
    Public Sub ClickCommand(ByVal f As Control, ByVal CommandName As String)
        Dim Match As Func(Of ToolStripItem, Boolean) = Function(i) Not TypeOf i Is ToolStripSeparator AndAlso i.Tag IsNot Nothing AndAlso TypeName(i.Tag) = "C1CommandLink" AndAlso i.Tag.Command IsNot Nothing AndAlso i.Tag.Command.Name = CommandName
        Dim it = Items(f).FirstOrDefault(Match)
        If it Is Nothing Then Throw New InvalidOperationException("no menu item or button of command " & CommandName)
        ' posted, as a click comes in: a dialog the command opens is answered by the next steps; a menu item is clicked
        ' in its opened menu
        f.BeginInvoke(New MethodInvoker(Sub()
                                            ' An item inside a menu has a drop-down owner. A
                                            ' toolbar button has none and is clicked as found.
                                            Dim Menu = TryCast(it.OwnerItem, ToolStripDropDownItem)
                                            If Menu IsNot Nothing Then
                                                Menu.ShowDropDown()
                                                ' Looked up again once the menu is open, so the
                                                ' click goes to the item as it stands in the opened
                                                ' menu; First throws if it is no longer there.
                                                it = Items(f).First(Match)
                                            End If
                                            it.PerformClick()
                                            ' Closed after the click so the menu does not stay
                                            ' open over the next step.
                                            If Menu IsNot Nothing Then Menu.HideDropDown()
                                        End Sub))
    End Sub

    ' Mono's save/open dialog: the file name typed into its name box, then Save (or Open).
    Public Sub AnswerFileDialog(ByVal f As Form, ByVal FileName As String)
        ' The name box is the first control of exactly the ComboBox type whose text is not a
        ' pattern such as "*.xls", which tells it apart from the file-type box.
        Dim Name = f.Controls.OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso Not c.Text.Contains("*."))
        Name.Text = FileName
        ' Either label is accepted, so the same answer serves a save dialog and an open dialog.
        Dim Ok = f.Controls.OfType(Of Button)().First(Function(b) b.Text = "Save" OrElse b.Text = "Open")
        ' Posted like the other clicks, so the typed name is in place before the dialog acts on
        ' it.
        f.BeginInvoke(New MethodInvoker(Sub() Ok.PerformClick()))
    End Sub

    ' A button of the print preview's toolbar (a ToolBar: its clicks come in through OnButtonClick).
    Public Sub ClickPreviewButton(ByVal f As Form, ByVal ButtonName As String)
        ' ToolBar is read late-bound from the preview control. ToolBarButton has no PerformClick,
        ' so the click is raised by calling the toolbar's protected OnButtonClick through
        ' reflection with that button.
        Dim Bar As Object = CObj(f.Controls.Find("C1PrintPreview1", True)(0)).ToolBar
        Dim b As ToolBarButton = CType(Bar, ToolBar).Buttons.Cast(Of ToolBarButton)().First(Function(x) x.Name = ButtonName)
        Dim m = GetType(ToolBar).GetMethod("OnButtonClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        f.BeginInvoke(New MethodInvoker(Sub() m.Invoke(Bar, New Object() {New ToolBarButtonClickEventArgs(b)})))
    End Sub

    ''' <summary>
    ''' Collects every ToolStrip item reachable from c: its own items if c is a ToolStrip, then its
    ''' context menu's items, then the same for each child in control order. The order decides which
    ''' item FirstOrDefault takes when two share a text or a command.
    ''' </summary>
    Private Function Items(ByVal c As Control) As List(Of ToolStripItem)
        Dim l As New List(Of ToolStripItem)
        If TypeOf c Is ToolStrip Then
            For Each i As ToolStripItem In CType(c, ToolStrip).Items
                AddItems(i, l)
            Next
        End If
        If c.ContextMenuStrip IsNot Nothing Then
            For Each i As ToolStripItem In c.ContextMenuStrip.Items
                AddItems(i, l)
            Next
        End If
        For Each x As Control In c.Controls
            l.AddRange(Items(x))
        Next
        Return l
    End Function

    ''' <summary>
    ''' Depth first: the item itself, then each drop-down item with its own sub-items.
    ''' </summary>
    Private Sub AddItems(ByVal i As ToolStripItem, ByVal l As List(Of ToolStripItem))
        l.Add(i)
        If TypeOf i Is ToolStripDropDownItem Then
            For Each d As ToolStripItem In CType(i, ToolStripDropDownItem).DropDownItems
                AddItems(d, l)
            Next
        End If
    End Sub
End Module

' EasyReport (part 006): a report opened the way the menu opens it, refreshed with its parameters and the filter
' dialog's conditions, its SQL with the default, fixed and parameter filters, drilling through to a related report,
' subtotals and the export of its grid to Excel, and the saved filter schemes of its toolbar.
Public Class EasyReportTests
    Implements IClassFixture(Of StockDatabaseFixture)

    ''' <summary>
    ''' The admin login's connection, used to write each test's report definitions.
    ''' </summary>
    Private ReadOnly m_Cnn As EasyDBConnection
    ''' <summary>
    ''' The report library object through which Run opens every report of a test.
    ''' </summary>
    Private ReadOnly m_Report As New Easy.Win.EasyReport.EasyReport

    ''' <summary>
    ''' xUnit builds this class anew for each test with the same fixture, so this runs before every
    ''' test. The count guard inserts the stock rows only while Base_Materiel is empty, so they are
    ''' never added twice.
    ''' </summary>
    Public Sub New(ByVal Db As StockDatabaseFixture)
        Dim eu = Db.LoginAsAdmin()
        ReportDefinitions.Wire(eu)
        m_Cnn = eu.Connection
        If CInt(m_Cnn.GetSingleValue("Select count(*) from Base_Materiel")) = 0 Then ReportDefinitions.AddStock(m_Cnn)
    End Sub

    ''' <summary>
    ''' Reads column Col of every grid row, from 0 to Rows.Count - 1. Subtotal and total rows are
    ''' read too, which is how the subtotal tests see "M01小计" and "合计".
    ''' </summary>
    Private Shared Function Codes(ByVal f As Form, Optional ByVal Col As String = "FCode") As String()
        Dim g = Ui.Find(Of EasyGrid)(f, "Grid")
        Return Enumerable.Range(0, g.Rows.Count).Select(Function(i) CStr(g.Item(i, Col))).ToArray()
    End Function

    ' The report window, opened modal as a menu command opens it, handed to Steps each time it is the window on top.
    Private Function Run(ByVal ReportID As String, ByVal d As FormDriver, ByVal Steps As Action(Of Form, Integer), Optional ByVal FilterSQLInitFixed As String = Nothing) As List(Of String)
        ' An FrmAbout window that comes up is closed at once so it does not hold up the run.
        d.On("FrmAbout", Sub(f, n) f.Close())
        ' Steps gets the report window and a turn number starting at 0. The tests use the number
        ' to do one action per turn and close the window on the last.
        d.On("ReportForm", Steps)
        ' Modal, so this returns once the report window is closed. The filter dialog is not shown
        ' on open, so the first read uses the parameters' defaults and FilterSQLInitFixed, the
        ' caller's fixed filter, which may be Nothing.
        m_Report.ShowReport(ReportID, Easy.Win.EasyReport.FormShowConstants.vbModal, Easy.Win.EasyReport.RetrieveAfterOpenEnum.NotShowFilterDialog, FilterSQLInitFixed)
        ' The messages the driver recorded during the run. Most tests expect none; the export test
        ' expects its single confirmation.
        Return d.Messages
    End Function

    <Fact>
    Public Sub AReportOpensWithItsParameterAndIsReadAgainWithTheFilterDialogsConditions()
        ' Parameter s.FStorageID, data type 2, operator "等于", default "1".
        ReportDefinitions.AddStockReport(m_Cnn, "R01")
        ReportDefinitions.AddParameter(m_Cnn, "R01", 0, 1, "s.FStorageID", "仓库", 2, "等于", "1")
        Dim Before As String() = Nothing, After As String() = Nothing, Desc As String = Nothing
        Using d As New FormDriver
            ' Answers the filter dialog: the first condition row gets field 4 written as
            ' "004-FStockNumber", the operator "大于" and the value 5, and then OK is clicked.
            d.On("FrmGetWhere", Sub(f, n)
                                    Dim g = Ui.Find(Of EasyGrid)(f, "GridWhere")
                                    g.Row = 0
                                    g.Item(0, "Item") = "004-FStockNumber"
                                    g.Item(0, "Operater") = "大于"
                                    g.Item(0, "InputValue") = "5"
                                    FormDriver.Click(f, "btnOk")
                                End Sub)
            Dim Messages = Run("R01", d, Sub(f, n)
                                             ' Turn 0 is the report as opened for storage 1: M01,
                                             ' M02 and M03. The search command opens the filter
                                             ' dialog, which the handler above answers.
                                             If n = 0 Then
                                                 Before = Codes(f)
                                                 Ui.ClickCommand(f, "CmdSearch")
                                             Else
                                                 ' This turn comes after the read with the dialog's
                                                 ' condition. In storage 1 only M01 (10) and M03 (30)
                                                 ' have more than 5, so M02 (4) drops out.
                                                 After = Codes(f)
                                                 Desc = Ui.Find(Of Label)(f, "lblFilterDesc").Text
                                                 f.Close()
                                             End If
                                         End Sub)
            Assert.Empty(Messages)
        End Using
        Assert.Equal(New String() {"M01", "M02", "M03"}, Before)
        Assert.Equal(New String() {"M01", "M03"}, After)
        ' The description joins the parameter's condition and the dialog's condition with "并且",
        ' each written as caption, operator and value.
        Assert.Equal("范围：仓库 等于 1 并且 数量 大于 5", Desc)
    End Sub

    <Fact>
    Public Sub TheReportSQLTakesItsParameterValuesTheDefaultFilterAndTheCallersFixedFilter()
        ' The SQL uses the parameter as @Storage in its own Where clause and keeps "@" for the
        ' filters.
        ReportDefinitions.AddStockReport(m_Cnn, "R01B", "Select m.FCode,s.FStockNumber from Materiel_Stock s inner join Base_Materiel m on m.FID=s.FMaterielID Where s.FStorageID=@Storage @ Order by m.FCode")
        ReportDefinitions.AddParameter(m_Cnn, "R01B", 0, 1, "@Storage", "仓库", 2, "等于", "1")
        ' The report's default filter leaves out M02. The doubled quotes inside the SQL literal
        ' store single quotes.
        m_Cnn.Execute("Update t_r_main Set FFilterSQLDefault='m.FCode<>''M02''' Where FReportID='R01B'")
        Dim Rows As String() = Nothing
        Using d As New FormDriver
            ' The caller's fixed filter, s.FStockNumber<20, is the last argument of Run.
            Assert.Empty(Run("R01B", d, Sub(f, n)
                                            Rows = Codes(f)
                                            f.Close()
                                        End Sub, "s.FStockNumber<20"))
        End Using
        ' Storage 1 holds M01 (10), M02 (4) and M03 (30). The default filter removes M02 and the
        ' fixed filter removes M03 (30 is not below 20), leaving M01.
        Assert.Equal(New String() {"M01"}, Rows)
    End Sub

    ' A text parameter's value with an opening bracket and no closing one.
    <Fact>
    Public Sub ATextParameterWithAnOpeningBracketIsReadIntoTheReportSQL()
        ' Left(@Name,2) of the default "螺母[" is "螺母", the name of M02, so only M02 is left out.
        ReportDefinitions.AddStockReport(m_Cnn, "R10", "Select m.FCode from Materiel_Stock s inner join Base_Materiel m on m.FID=s.FMaterielID Where s.FStorageID=1 And m.FName<>Left(@Name,2) @ Order by m.FCode")
        ReportDefinitions.AddParameter(m_Cnn, "R10", 0, 1, "@Name", "名称", 1, "等于", "螺母[")
        Dim Rows As String() = Nothing
        Using d As New FormDriver
            Assert.Empty(Run("R10", d, Sub(f, n)
                                           Rows = Codes(f)
                                           f.Close()
                                       End Sub))
        End Using
        ' M01 and M03 with no message show that the value reached the SQL with its bracket intact.
        Assert.Equal(New String() {"M01", "M03"}, Rows)
    End Sub

    ' A text parameter's value with an apostrophe, placed by its number inside the SQL's own quotes.
    <Fact>
    Public Sub ATextParameterWithAnApostropheIsReadIntoTheReportSQLByItsNumber()
        ' "[1]" inside the SQL's quotes marks where the first parameter's value goes, by its
        ' number.
        ReportDefinitions.AddStockReport(m_Cnn, "R10B", "Select m.FCode from Materiel_Stock s inner join Base_Materiel m on m.FID=s.FMaterielID Where s.FStorageID=1 And m.FName<>'[1]' @ Order by m.FCode")
        ReportDefinitions.AddParameter(m_Cnn, "R10B", 0, 1, "@Name", "名称", 1, "等于", "O'Brien")
        Dim Rows As String() = Nothing
        Using d As New FormDriver
            Assert.Empty(Run("R10B", d, Sub(f, n)
                                           Rows = Codes(f)
                                           f.Close()
                                       End Sub))
        End Using
        ' No material bears that name, so all three codes of storage 1 remain. The empty message
        ' list shows the apostrophe did not break the quoted literal.
        Assert.Equal(New String() {"M01", "M02", "M03"}, Rows)
    End Sub

    <Fact>
    Public Sub DrillingThroughOpensTheRelatedReportForTheStorageOfTheCurrentRow()
        ' The summary report has one row per storage, storage 1 and then 2, by its Order by.
        ReportDefinitions.AddStockReport(m_Cnn, "R03", "Select s.FStorageID,count(*) as FCount,sum(s.FStockNumber) as FQty from Materiel_Stock s @ Group by s.FStorageID Order by s.FStorageID")
        ' The detail report is the plain stock report with a storage parameter whose default is 1.
        ReportDefinitions.AddStockReport(m_Cnn, "R03D")
        m_Cnn.Execute("Update t_r_main Set FReportName=N'库存明细' Where FReportID='R03D'")
        ReportDefinitions.AddParameter(m_Cnn, "R03D", 0, 1, "s.FStorageID", "仓库", 2, "等于", "1")
        ' FToParas pairs the detail's parameter name with the summary column in brackets,
        ' separated by a tab (char(9)). The button text "明细" is what ClickCommandText looks for.
        m_Cnn.Execute("Insert into t_r_relreports(FReportID,FRelReportID,FIndex,FMenuText,FButtonText,FActiveCondition,FDblClickActive,FToFilterSQL,FToFilterDesc,FToParas) Values('R03','R03D',1,'',N'明细','',0,'','','s.FStorageID' + char(9) + '[FStorageID]')")
        Dim Detail As String() = Nothing, Desc As String = Nothing
        Using d As New FormDriver
            Assert.Empty(Run("R03", d, Sub(f, n)
                                           ' The detail window is told apart by its caption, "报表-"
                                           ' plus the report name set above. Closing its owner,
                                           ' the summary window, also closes it, since owned forms
                                           ' close with their owner, and that ends the modal run.
                                           If f.Text = "报表-库存明细" Then
                                               Detail = Codes(f)
                                               Desc = Ui.Find(Of Label)(f, "lblFilterDesc").Text
                                               f.Owner.Close()
                                           ElseIf n = 0 Then
                                               ' the user clicks the row of storage 2
                                               Dim g = Ui.Find(Of EasyGrid)(f, "Grid")
                                               ' Column 0 and row 1 make the row of storage 2
                                               ' current before the command is clicked.
                                               g.Col = 0
                                               g.Row = 1
                                               Ui.ClickCommandText(f, "明细")
                                           End If
                                       End Sub))
        End Using
        Assert.Equal(New String() {"M01"}, Detail)
        ' Storage 2 holds only M01. The description shows the drilled value 2 in place of the
        ' default 1.
        Assert.Equal("范围：仓库 等于 2", Desc)
    End Sub

    ' The related report's parameter takes a list (包括) from a source and has a default: the drilled value replaces it.
    <Fact>
    Public Sub DrillingThroughReplacesTheDefaultOfARelatedListParameter()
        ReportDefinitions.AddStockReport(m_Cnn, "R03L", "Select s.FStorageID,count(*) as FCount from Materiel_Stock s @ Group by s.FStorageID Order by s.FStorageID")
        ReportDefinitions.AddStockReport(m_Cnn, "R03LD")
        m_Cnn.Execute("Update t_r_main Set FReportName=N'库存清单' Where FReportID='R03LD'")
        ' A list parameter (operator "包括") whose choices come from the distinct storages, with
        ' default 1.
        ReportDefinitions.AddParameter(m_Cnn, "R03LD", 0, 1, "s.FStorageID", "仓库", 2, "包括", "1", "Select distinct FStorageID from Materiel_Stock")
        ' The source's value, display and filter field are all FStorageID.
        m_Cnn.Execute("Update t_r_sql_para_field Set FSrcField='FStorageID',FDisplayField='FStorageID',FFilterField='FStorageID' Where FQueryID='R03LD'")
        m_Cnn.Execute("Insert into t_r_relreports(FReportID,FRelReportID,FIndex,FMenuText,FButtonText,FActiveCondition,FDblClickActive,FToFilterSQL,FToFilterDesc,FToParas) Values('R03L','R03LD',1,'',N'清单','',0,'','','s.FStorageID' + char(9) + '[FStorageID]')")
        Dim Detail As String() = Nothing, Desc As String = Nothing
        Using d As New FormDriver
            Assert.Empty(Run("R03L", d, Sub(f, n)
                                           If f.Text = "报表-库存清单" Then
                                               Detail = Codes(f)
                                               Desc = Ui.Find(Of Label)(f, "lblFilterDesc").Text
                                               f.Owner.Close()
                                           ElseIf n = 0 Then
                                               ' the user clicks the row of storage 2
                                               Dim g = Ui.Find(Of EasyGrid)(f, "Grid")
                                               g.Col = 0
                                               g.Row = 1
                                               Ui.ClickCommandText(f, "清单")
                                           End If
                                       End Sub))
        End Using
        Assert.Equal(New String() {"M01"}, Detail)
        ' The list condition shows the drilled storage in brackets, "(2)", in place of the
        ' default.
        Assert.Equal("范围：仓库 包括 (2)", Desc)
    End Sub

    <Fact>
    Public Sub ASavedFilterSchemeOnTheToolbarReadsTheReportAgainWithItsFilterAndOrder()
        ReportDefinitions.AddStockReport(m_Cnn, "R05")
        ' A saved scheme with the filter quantity at least 10, the order code descending and the
        ' button text "大库存", by which the test clicks it.
        m_Cnn.Execute("Insert into t_filterexpand(FFilterID,FQueryID,FProjID,FProjName,FFormButtonText,FExpandToForm,FIndex,FFilterSQL,FHavingSQL,FFilterDesc,FOrderBySQL,FOrderByDesc) Values('e-0-R05','R05','P1',N'大库存',N'大库存',1,1,'s.FStockNumber>=10','',N'数量 大于等于 10','m.FCode Desc',N'编码 降序')")
        Dim Rows As String() = Nothing, Desc As String = Nothing
        Using d As New FormDriver
            Assert.Empty(Run("R05", d, Sub(f, n)
                                           If n = 0 Then
                                               Ui.ClickCommandText(f, "大库存")
                                           Else
                                               Rows = Codes(f)
                                               Desc = Ui.Find(Of Label)(f, "lblFilterDesc").Text
                                               f.Close()
                                           End If
                                       End Sub))
        End Using
        ' At least 10: M01 of storage 1 (10) and M03 (30); M01 of storage 2 (7) and M02 (4) fall
        ' out. Descending code order puts M03 before M01.
        Assert.Equal(New String() {"M03", "M01"}, Rows)
        ' The label shows the scheme's filter description alone, without its order description.
        Assert.Equal("范围：数量 大于等于 10", Desc)
    End Sub

    <Fact>
    Public Sub TheReportGridIsSubtotalledByStorageAndExportedToExcelWithItsSubtotals()
        ' Storage codes S1 and S2 set the order of the storage groups; their names are the
        ' subtotal key.
        m_Cnn.Execute("Insert into Base_Storage(FID,FParentID,FCode,FName,FDisabled) Values(1,0,'S1',N'总仓',0)")
        m_Cnn.Execute("Insert into Base_Storage(FID,FParentID,FCode,FName,FDisabled) Values(2,0,'S2',N'分仓',0)")
        ' Ordered by storage code and then material code, so each storage's rows are together for
        ' the subtotals on FStorageName.
        ReportDefinitions.AddStockReport(m_Cnn, "R04", "Select b.FName as FStorageName,m.FCode,s.FStockNumber from Materiel_Stock s inner join Base_Materiel m on m.FID=s.FMaterielID inner join Base_Storage b on b.FID=s.FStorageID @ Order by b.FCode,m.FCode")
        m_Cnn.Execute("Update t_r_main Set FSubtotalFields='FStorageName' Where FReportID='R04'")
        ' A new name for each run, so the export never meets an existing file.
        Dim FileName = Path.Combine(Path.GetTempPath(), "easy-report-" & Guid.NewGuid().ToString("N") & ".xls")
        Dim Messages As List(Of String)
        Using d As New FormDriver
            ' The export's save dialog is answered with that file name.
            d.On("DialogForm", Sub(f, n) Ui.AnswerFileDialog(f, FileName))
            Messages = Run("R04", d, Sub(f, n)
                                         Select Case n
                                             ' Turn 0 sets a "sum" footer on the quantity column
                                             ' and refreshes, so the grid is read again with it.
                                             Case 0
                                                 ' the user's grid setting: the quantity column sums up
                                                 Ui.Find(Of EasyGrid)(f, "Grid").Cols("FStockNumber").Footer1 = "sum"
                                                 Ui.ClickCommand(f, "cmdRefresh")
                                             ' Turn 1, after the refresh, exports the grid; the
                                             ' turn after the export closes the window.
                                             Case 1
                                                 Ui.ClickCommand(f, "cmdExportGrid")
                                             Case Else
                                                 f.Close()
                                         End Select
                                     End Sub)
        End Using
        ' The single message is the export's confirmation, with the file's path in it.
        Assert.Equal(New String() {"已成功导出到文档" & FileName & "，是否打开该文档？"}, Messages.ToArray())
        Using s = File.OpenRead(FileName)
            Dim Sheet = New NPOI.HSSF.UserModel.HSSFWorkbook(s).GetSheetAt(0)
            ' Row 0, cell 0 holds the report name.
            Assert.Equal("库存表", Sheet.GetRow(0).GetCell(0).StringCellValue)
            ' Rows 3 to LastRowNum are read (LastRowNum - 2 of them), and missing rows are
            ' skipped. Cells 1 to 3 are joined with "|", an absent cell as "".
            Dim Rows = Enumerable.Range(3, Sheet.LastRowNum - 2).Select(Function(r) Sheet.GetRow(r)).Where(Function(r) r IsNot Nothing).
                Select(Function(r) String.Join("|", Enumerable.Range(1, 3).Select(Function(c) If(r.GetCell(c) Is Nothing, "", r.GetCell(c).ToString())))).ToArray()
            ' Storage 1 gives 10 + 4 + 30 = 44 and storage 2 gives 7, so the total is 44 + 7 = 51.
            ' Subtotal rows carry the storage name with "小计" and no material code.
            Assert.Equal(New String() {"总仓|M01|10", "总仓|M02|4", "总仓|M03|30", "总仓小计||44", "分仓|M01|7", "分仓小计||7", "合计||51"}, Rows)
        End Using
    End Sub

    <Fact>
    Public Sub TheChartShowsTheChosenColumnsOfTheCurrentRow()
        ReportDefinitions.AddStockReport(m_Cnn, "R02")
        ' Bind type 1 with FChartColsName "FStockNumber|FStockMoney" charts those two columns of
        ' the current row. The title "[FCode]" takes that row's code.
        m_Cnn.Execute("Update t_r_main Set FChartLoad=1,FChartTypeDefault='2',FChartView3D='0',FChartDataBindType=1,FChartColsName='FStockNumber|FStockMoney',FChartColsCaption='',FChartXText=N'项目',FChartYText=N'值',FChartTitle='[FCode]' Where FReportID='R02'")
        Dim Points As String = Nothing, Header As String = Nothing, Labels As String = Nothing
        Using d As New FormDriver
            Assert.Empty(Run("R02", d, Sub(f, n)
                                           If n = 0 Then
                                               Ui.ClickCommand(f, "cmdShowChart")
                                           Else
                                               ' The chart is the only control of type C1Chart in
                                               ' PanelData, read late-bound.
                                               Dim c As Object = Ui.Find(Of Control)(f, "PanelData").Controls.Cast(Of Control)().Single(Function(x) TypeName(x) = "C1Chart")
                                               Dim Series As Object = c.ChartGroups.Group0.ChartData.SeriesList(0)
                                               ' The first series' points, each written as X:Y.
                                               Points = String.Join(",", CType(Series.PointData, IEnumerable).Cast(Of PointF)().Select(Function(p) p.X & ":" & p.Y))
                                               Labels = String.Join(",", CType(c.ChartArea.AxisX.ValueLabels, IEnumerable).Cast(Of Object)().Select(Function(l) CStr(l.Text)))
                                               Header = c.Header.Text
                                               f.Close()
                                           End If
                                       End Sub))
        End Using
        ' The current row is M01 of storage 1: quantity 10 at X 0 and amount 25 at X 1. The X
        ' labels are the two fields' captions from AddField.
        Assert.Equal("0:10,1:25", Points)
        Assert.Equal("数量,金额", Labels)
        Assert.Equal("M01", Header)
    End Sub

    ' A chart over a column of every row, with two columns to choose from, opens on the grid's first data cell
    ' (the current column is a data column, not the row-number column) and no error is shown.
    <Fact>
    Public Sub AColumnChartWithTwoColumnsOpensWithoutAnError()
        ReportDefinitions.AddStockReport(m_Cnn, "R08")
        ' Bind type 2 over the same two columns, with FChartLoad 2 and no axis or title texts.
        m_Cnn.Execute("Update t_r_main Set FChartLoad=2,FChartTypeDefault='2',FChartView3D='0',FChartDataBindType=2,FChartColsName='FStockNumber|FStockMoney',FChartColsCaption='',FChartXText='',FChartYText='',FChartTitle='' Where FReportID='R08'")
        Using d As New FormDriver
            ' The only check is that no message was shown while the report opened.
            Assert.Empty(Run("R08", d, Sub(f, n) f.Close()))
        End Using
    End Sub

    ' A chart of one series a row over the automatic columns (every visible number column, the first naming the
    ' rows) opens without an error.
    <Fact>
    Public Sub AMultiRowChartOverTheAutomaticColumnsHasASeriesForEachRow()
        ReportDefinitions.AddStockReport(m_Cnn, "R09")
        ' Bind type 4 with no columns named, so the chart uses the automatic columns.
        m_Cnn.Execute("Update t_r_main Set FChartLoad=2,FChartTypeDefault='2',FChartView3D='0',FChartDataBindType=4,FChartColsName='',FChartColsCaption='',FChartXText='',FChartYText='',FChartTitle='' Where FReportID='R09'")
        Dim Count As Integer
        Using d As New FormDriver
            Assert.Empty(Run("R09", d, Sub(f, n)
                                           Dim c As Object = Ui.Find(Of Control)(f, "PanelData").Controls.Cast(Of Control)().Single(Function(x) TypeName(x) = "C1Chart")
                                           Count = c.ChartGroups.Group0.ChartData.SeriesList.Count
                                           f.Close()
                                       End Sub))
        End Using
        ' With no parameter, the report shows all four stock rows, so there are four series.
        Assert.Equal(4, Count)
    End Sub

    ' A double-click on a row opens the related report marked for it, with no prompts about the bill and
    ' basic-data columns the row lacks; a command designed for the report (class 8) opens its report.
    <Fact>
    Public Sub ADoubleClickOpensTheMarkedRelatedReportAndADesignedCommandItsReport()
        ReportDefinitions.AddStockReport(m_Cnn, "R07", "Select s.FStorageID,sum(s.FStockNumber) as FQty from Materiel_Stock s @ Group by s.FStorageID Order by s.FStorageID")
        ReportDefinitions.AddStockReport(m_Cnn, "R07D")
        m_Cnn.Execute("Update t_r_main Set FReportName=N'库存明细' Where FReportID='R07D'")
        ' FDblClickActive 1 marks this related report for the double-click. Its filter
        ' s.FStorageID=[FStorageID] takes the storage from the current row.
        m_Cnn.Execute("Insert into t_r_relreports(FReportID,FRelReportID,FIndex,FMenuText,FButtonText,FActiveCondition,FDblClickActive,FToFilterSQL,FToFilterDesc,FToParas) Values('R07','R07D',1,'','','',1,'s.FStorageID=[FStorageID]','','')")
        ' Command class 8, whose FCommandDefined names the report to open, R07D, with the button
        ' text "全部".
        m_Cnn.Execute("Insert into t_r_command(FReportID,FIndex,FCommandName,FCommandText,FCommandClass,FCommandDefined,FUsed,FInMenuBar,FMenuText,FMenuIndex,FMenuDelimiter,FButtonText,FButtonIndex,FButtonDelimiter,FToolTipText,FContextMenuText,FContextMenuIndex,FContextMenuDelimiter,FEnabledExpress,FDisabledPrompt) Values('R07',1,'cmdAll',N'全部',8,'R07D',1,0,'',0,0,N'全部',0,0,'','',0,0,'','')")
        ' the rule of a designed command may start with a digit: it is not read into the command's class
        m_Cnn.Execute("Insert into t_r_command(FReportID,FIndex,FCommandName,FCommandText,FCommandClass,FCommandDefined,FUsed,FInMenuBar,FMenuText,FMenuIndex,FMenuDelimiter,FButtonText,FButtonIndex,FButtonDelimiter,FToolTipText,FContextMenuText,FContextMenuIndex,FContextMenuDelimiter,FEnabledExpress,FDisabledPrompt) Values('R07',2,'cmdAll2',N'全部2',8,'R07D',1,0,'',0,0,N'全部2',1,0,'','',0,0,'1=1','')")
        Dim Detail As String() = Nothing, Opened As New List(Of String)
        Using d As New FormDriver
            Assert.Empty(Run("R07", d, Sub(f, n)
                                           If f.Text = "报表-库存明细" Then
                                               ' Only the first detail, the one from the
                                               ' double-click, is kept; the two commands open the
                                               ' same report again.
                                               If Detail Is Nothing Then Detail = Codes(f)
                                               Opened.Add(f.Text)
                                               f.Close()
                                           ElseIf n = 0 Then
                                               ' the user double-clicks the row of storage 2
                                               Dim g = Ui.Find(Of EasyGrid)(f, "Grid")
                                               g.Col = 0
                                               g.Row = 1
                                               ' The second data row is Rows.Fixed + 1, column 1.
                                               ' The cursor is set on that cell's centre, and the
                                               ' protected OnDoubleClick is then raised through
                                               ' reflection.
                                               Dim r = g.FlexGrid.GetCellRect(g.FlexGrid.Rows.Fixed + 1, 1)
                                               Cursor.Position = g.FlexGrid.PointToScreen(New Drawing.Point(r.X + r.Width \ 2, r.Y + r.Height \ 2))
                                               GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(g.FlexGrid, New Object() {EventArgs.Empty})
                                           ElseIf n = 1 Then
                                               ' With the report back on top after the detail
                                               ' closed, the two designed commands each open R07D
                                               ' in turn.
                                               Ui.ClickCommand(f, "cmdAll")
                                           ElseIf n = 2 Then
                                               Ui.ClickCommand(f, "cmdAll2")
                                           Else
                                               f.Close()
                                           End If
                                       End Sub))
        End Using
        ' The double-click's detail is filtered on storage 2: M01 only.
        Assert.Equal(New String() {"M01"}, Detail)
        ' Three detail windows opened: one from the double-click, one from cmdAll and one from
        ' cmdAll2.
        Assert.Equal(3, Opened.Count)
    End Sub

    ' 刷新 reads the value typed into the quick filter bar (the rows of storage 2, then none of storage 3, with
    ' the chart of a new report's row shown).
    <Fact>
    Public Sub RefreshTakesTheQuickFilterValue()
        ReportDefinitions.AddStockReport(m_Cnn, "R06")
        ReportDefinitions.AddParameter(m_Cnn, "R06", 0, 1, "s.FStorageID", "仓库", 2, "等于", "1")
        ' FChartLoad 2 also shows the chart while the quick filter is used.
        m_Cnn.Execute("Update t_r_main Set FChartLoad=2 Where FReportID='R06'")
        Dim Storage1, Storage2, Storage3 As String()
        Using d As New FormDriver
            Assert.Empty(Run("R06", d, Sub(f, n)
                                           ' The quick filter's value box is the single
                                           ' EasyTextBox inside FastFilter1.
                                           Dim Value = Ui.Find(Of Control)(f, "FastFilter1").Controls.OfType(Of Easy.Win.Input.EasyTextBox)().Single()
                                           Select Case n
                                               ' Turn 0 shows the default storage 1. Typing 2 and
                                               ' refreshing reads storage 2.
                                               Case 0
                                                   Storage1 = Codes(f)
                                                   Value.Value = "2"
                                                   Ui.ClickCommand(f, "cmdRefresh")
                                               Case 1
                                                   Storage2 = Codes(f)
                                                   ' Storage 3 has no stock rows, so the last read is
                                                   ' empty.
                                                   Value.Value = "3"
                                                   Ui.ClickCommand(f, "cmdRefresh")
                                               Case Else
                                                   Storage3 = Codes(f)
                                                   f.Close()
                                           End Select
                                       End Sub))
        End Using
        Assert.Equal(New String() {"M01", "M02", "M03"}, Storage1)
        Assert.Equal(New String() {"M01"}, Storage2)
        Assert.Empty(Storage3)
    End Sub

    ' A user-defined grid report (style 2) whose designed row lists the materials of storage 2, subtotalled by
    ' material: 刷新 after the user's grid setting sums the quantity, and 刷新 once more, read the row and its
    ' subtotals anew each time.
    <Fact>
    Public Sub AUserGridReportWithAListingRowAndSubtotalsIsRefreshedTwice()
        ' A style 2 report with an empty source string, subtotalled on FCode.
        m_Cnn.Execute("Insert into t_r_main(FIndex,FReportID,FReportName,FComment,FReportStyle,FParentID,FVisible,FProtect,FRetrieveAtSelectedBasicNode,FViewableUsers,FSystemID,FSourceString,FSubtotalFields) Values(1,'R12',N'物料表','',2,0,1,1,1,'2',0,'','FCode')")
        ' Each string holds the first four values of the insert. The two columns are FCode (type
        ' 1) and FStockNumber (type 2), each visible and 80 wide.
        For Each c In New String() {"1,'FCode',N'编码',1", "2,'FStockNumber',N'数量',2"}
            m_Cnn.Execute("Insert into t_r_ud_grid_col(FIndex,FFieldName,FCaption,FFieldType,FReportID,FBackColor,FForeColor,FDynamicCaptionField,FDynamicSourceString,FDynamicTextField,FDynamicValueField,FExpress,FName,FProtect,FSourceString,FViewableUsers,FVisible,FVisibleExpress,FWidth) Values(" & c & ",'R12',-1,-16777216,'','','','','','',0,'','',1,'',80)")
        Next
        ' The single designed row, index 0, takes its rows from FDynamicSourceString, which holds
        ' the stock of storage 2.
        m_Cnn.Execute("Insert into t_r_ud_grid_row(FIndex,FReportID,FHeight,FSourceString,FStyle,FDynamicSourceString) Values(0,'R12',18,'','','Select m.FCode,s.FStockNumber from Materiel_Stock s inner join Base_Materiel m on m.FID=s.FMaterielID Where s.FStorageID=2 Order by m.FCode')")
        Dim Rows As New List(Of String()), Failure As String = Nothing
        Using d As New FormDriver
            Assert.Empty(Run("R12", d, Sub(f, n)
                                           Rows.Add(Codes(f))
                                           If n = 0 Then Ui.Find(Of EasyGrid)(f, "Grid").Cols("FStockNumber").Footer1 = "sum"
                                           If n < 2 AndAlso Failure Is Nothing Then
                                               ' cmdRefresh is read from the form by reflection,
                                               ' and its nonpublic Invoke is called with a mouse
                                               ' click source. The call is posted so the read
                                               ' happens after this step returns.
                                               Dim c = f.GetType().GetProperty("cmdRefresh", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).GetValue(f, Nothing)
                                               f.BeginInvoke(New MethodInvoker(Sub()
                                                                                   Try
                                                                                       GetType(C1.Win.C1Command.C1Command).GetMethod("Invoke", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(c, New Object() {C1.Win.C1Command.ClickSourceEnum.Mouse, Nothing})
                                                                                   Catch ex As Reflection.TargetInvocationException
                                                                                       ' The exception thrown inside the command is taken
                                                                                       ' out of the reflection wrapper and its type name
                                                                                       ' kept. Once it is set, no further refresh is tried
                                                                                       ' and the next turn closes the window.
                                                                                       Failure = ex.InnerException.GetType().Name
                                                                                   End Try
                                                                               End Sub))
                                           Else
                                               f.Close()
                                           End If
                                       End Sub))
        End Using
        Assert.Null(Failure)
        ' The first read has only M01, with no subtotal rows.
        Assert.Equal(New String() {"M01"}, Rows(0))
        Dim Subtotalled = New String() {"M01", "M01小计", "合计"}
        ' After the sum footer is set, the refresh adds M01's subtotal row and the total row, and
        ' the second refresh gives the same rows again.
        Assert.Equal(Subtotalled, Rows(1))
        Assert.Equal(Subtotalled, Rows(2))
    End Sub

    ' The report is subtotalled by a column whose caption is found nowhere, so the subtotal dialog cannot offer it:
    ' the dialog still opens, with the column in neither list.
    <Fact>
    Public Sub TheSubtotalDialogOpensWhenTheSubtotalColumnIsNotOffered()
        ' The storage column is aliased FStore, a name with no field row of its own.
        ReportDefinitions.AddStockReport(m_Cnn, "R11", "Select s.FStorageID as FStore,m.FCode,s.FStockNumber from Materiel_Stock s inner join Base_Materiel m on m.FID=s.FMaterielID @ Order by s.FStorageID,m.FCode")
        ' Subtotal on FStore.
        m_Cnn.Execute("Update t_r_main Set FSubtotalFields='FStore' Where FReportID='R11'")
        Dim Offered As Integer = -1, Chosen As Integer = -1
        Using d As New FormDriver
            d.On("frmSubtotalFieldSet", Sub(f, n)
                                            ' Item counts of the dialog's two lists, List1 and
                                            ' List2.
                                            Offered = Ui.Find(Of Easy.Win.Input.ListBox)(f, "List1").Items.Count
                                            Chosen = Ui.Find(Of Easy.Win.Input.ListBox)(f, "List2").Items.Count
                                            f.Close()
                                        End Sub)
            Assert.Empty(Run("R11", d, Sub(f, n)
                                           If n = 0 Then Ui.ClickCommand(f, "cmdSubtotalFieldSet") Else f.Close()
                                       End Sub))
        End Using
        ' Neither list holds any column, and the dialog opened and closed with no message.
        Assert.Equal(0, Offered)
        Assert.Equal(0, Chosen)
    End Sub

End Class
