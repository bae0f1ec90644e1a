Imports System.IO
Imports System.Windows.Forms
Imports Easy.Win
Imports Easy.Win.MiriBex
Imports Xunit
Imports Hub = Easy.Win.MiriBex.EventHandler

' MiriBex (part 004): the bills of templates made in the designer: a stock-in bill "StockIn" (head table
' Bill_StockIn_Base, lines Bill_StockIn_Detail) and a return bill "StockReturn" kept in the same tables that refers
' to a stock-in bill. They are entered, checked, voided, listed, picked, printed, imported and given their own
' commands through the program's facade (MiriBex) and the windows it opens; the handlers on its event hub read
' what the warehouse program's handlers read (001_part/src/ModMain.vb) and refuse where those refuse.
Public Class MiriBexTests
    Implements IClassFixture(Of StockDatabaseFixture), IDisposable

    Private ReadOnly m_Db As StockDatabaseFixture
    Private ReadOnly m_Cnn As EasyDBConnection
    Private ReadOnly MiriBex As New MiriBex
    ' As the warehouse program does: its handlers read the hub through a WithEvents field.
    Private WithEvents BillEvent As Hub
    Private ReadOnly Seen As New List(Of String)
    ' The event the handlers refuse (e.Cancel), as the program's handlers refuse a date before the period.
    Private Refuse As String = ""

    Public Sub New(ByVal Db As StockDatabaseFixture)
        m_Db = Db
        Dim eu = Db.LoginAsAdmin()
        m_Cnn = eu.Connection
        ' the connections and user every part gets, as the program's Sub Main hands them out
        ReportDefinitions.Wire(eu)
        MiriBex.AppPath = Db.AppDir
        BillEvent = MiriBex.EventHandler
        If CInt(m_Cnn.GetSingleValue("select count(*) from t_m_form where FTemplateID='StockIn'")) = 0 Then MakeTemplates()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        BillEvent = Nothing
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If TypeOf f Is BillManagerForm Then f.Dispose()
        Next
    End Sub

#Region "The templates, as the designer writes them"
    ' A row of a designer table: every column empty (text "", numbers 0, flags off), then the given values, as the
    ' designer's save writes a control (an empty row, then the control's properties).
    Private Sub InsertDesignRow(ByVal Table As String, ByVal ParamArray Values() As Object)
        Dim Schema As DataTable = m_Cnn.GetDataTable("select * from " & Table & " where 1=0")
        Dim Row As DataRow = Schema.NewRow
        For Each c As DataColumn In Schema.Columns
            If c.DataType Is GetType(String) Then
                Row(c) = ""
            ElseIf c.DataType Is GetType(Boolean) Then
                Row(c) = False
            ElseIf c.DataType IsNot GetType(Byte()) AndAlso c.DataType IsNot GetType(Date) AndAlso c.DataType IsNot GetType(Object) Then
                Row(c) = Convert.ChangeType(0, c.DataType)
            End If
        Next
        For i As Integer = 0 To Values.Length - 1 Step 2
            Row(CStr(Values(i))) = Values(i + 1)
        Next
        Dim Fields As String = "", Paras As String = ""
        Dim p As New EasyDBConnection.ParameterCollection
        For Each c As DataColumn In Schema.Columns
            If IsDBNull(Row(c)) Then Continue For
            Fields &= IIf(Fields = "", "", ",") & c.ColumnName
            Paras &= IIf(Paras = "", "", ",") & "@p" & p.Count
            p.Add("@p" & p.Count, Row(c), If(TypeOf Row(c) Is String, SqlDbType.NVarChar, If(TypeOf Row(c) Is Boolean, SqlDbType.Bit, SqlDbType.Int)))
        Next
        m_Cnn.Execute("insert into " & Table & " (" & Fields & ") values (" & Paras & ")", p)
    End Sub

    Private Const Font9 As String = "宋体, 9pt"

    ' A field of a bill's head: a control of class CtlClass bound to FieldName (not saved by the window when Update
    ' is False: the state fields that the commands set; hidden when Visible is False, as the designer puts the key FBillID).
    Private Sub HeadField(ByVal TemplateID As String, ByVal CtlClass As String, ByVal FieldName As String, ByVal Label As String, ByVal DataType As Integer, ByVal Top As Integer,
                          Optional ByVal Update As Boolean = True, Optional ByVal SrcTable As String = "", Optional ByVal SrcField As String = "", Optional ByVal Visible As Boolean = True)
        InsertDesignRow("t_m_ctl_base", "FTemplateID", TemplateID, "FCtlClass", CtlClass, "FName", FieldName, "FFieldName", FieldName, "FLabelText", Label,
                        "FShowLabel", True, "FLeft", 10, "FTop", Top, "FWidth", 200, "FHeight", 21, "FFont", Font9, "FLabelFont", Font9,
                        "FForeColor", Drawing.Color.Black.ToArgb, "FLabelForeColor", Drawing.Color.Black.ToArgb, "FBackColor", -1, "FDataType", DataType,
                        "FVisible", If(Visible, 1, 0), "FEditable", 1, "FEnabled", 1, "FUpdate", If(Update, 1, 0), "FPrint", True, "FDescript", Label,
                        "FSrcTable", SrcTable, "FSrcField", SrcField, "FValue1", If(CtlClass = "TextBox", "32767", ""), "FValue2", If(CtlClass = "TextBox", "0", ""))
    End Sub

    Private Sub LineColumn(ByVal TemplateID As String, ByVal Index As Integer, ByVal FieldName As String, ByVal Caption As String, Optional ByVal Visible As Boolean = True,
                           Optional ByVal DBKey As Boolean = False, Optional ByVal Expression As String = "")
        InsertDesignRow("t_m_ctl_gridcol", "FTemplateID", TemplateID, "FGridID", 0, "FIndex", Index, "FName", FieldName, "FFieldName", FieldName, "FCaption", Caption,
                        "FWidth", 80, "FVisible", If(Visible, 1, 0), "FAllowEdit", Expression = "", "FUpdate", 1, "FDBKey", DBKey, "FFieldType", 2, "FPrint", True,
                        "FBackColor", Drawing.Color.White.ToArgb, "FForeColor", Drawing.Color.Black.ToArgb, "FExpression", Expression)
    End Sub

    Private Sub Command(ByVal TemplateID As String, ByVal Index As Integer, ByVal Name As String, ByVal Text As String, Optional ByVal CommandClass As Integer = 0, Optional ByVal Defined As String = "")
        InsertDesignRow("t_m_Command", "FTemplateID", TemplateID, "FIndex", Index, "FCommandName", Name, "FCommandText", Text, "FMenuText", Text, "FButtonText", If(Name = "cmdMark" OrElse Name = "cmdPickLines", Text, ""),
                        "FUsed", True, "FCommandClass", CommandClass, "FCommandDefined", Defined, "FInMenuBar", 1, "FMenuIndex", 20, "FButtonIndex", 30)
    End Sub

    ' StockIn: numbers RK0001, RK0002, ...; two check levels; voiding, deleting and its own commands "cmdMark" (class
    ' 6: marks the bill, its marker and the time) and "cmdPickLines" (no class: the program's handler does it).
    ' StockReturn (TH0001 ...) refers to the stock-in bill it returns (FSrcBillID, source Bill_StockIn_Base.FBillID).
    Private Sub MakeTemplates()
        m_Cnn.Execute("create table Bill_StockIn_Base (FBillID int not null primary key, FBillNo nvarchar(50), FBillType nvarchar(50), FDate datetime, FStorageID int, FRemark nvarchar(255), " &
                      "FDisabled int default 0, FCheck int default 0, FClosed int default 0, FCheck1 int default 0, FCheck2 int default 0, FCheck3 int default 0, FCheck4 int default 0, " &
                      "FChecker1 nvarchar(50), FChecker2 nvarchar(50), FChecker3 nvarchar(50), FChecker4 nvarchar(50), FCheckDate1 datetime, FCheckDate2 datetime, FCheckDate3 datetime, FCheckDate4 datetime, " &
                      "FReturn1 int default 0, FReturn2 int default 0, FReturn3 int default 0, FReturn4 int default 0, FCheckComment1 nvarchar(255), FCheckComment2 nvarchar(255), FCheckComment3 nvarchar(255), FCheckComment4 nvarchar(255), " &
                      "FSrcBillID int default 0, FMarked int default 0, FMarker nvarchar(50), FMarkDate datetime)")
        m_Cnn.Execute("create table Bill_StockIn_Detail (FBillID int not null, FOrder int not null, FMaterielID int, FNumber decimal(18,4), FPrice decimal(18,4), FMoney decimal(18,4), FMarked int default 0, primary key (FBillID, FOrder))")
        InsertDesignRow("t_m_DBTable", "FGroupID", 1, "FIndex", 1, "FTableID", 1, "FSQLTableName", "Bill_StockIn_Base", "FName", "入库单")
        InsertDesignRow("t_m_DBTable", "FGroupID", 1, "FIndex", 2, "FTableID", 2, "FSQLTableName", "Bill_StockIn_Detail", "FName", "入库单明细")
        For Each t In New String() {"StockIn", "StockReturn"}
            Dim Name As String = If(t = "StockIn", "入库单", "退货单")
            InsertDesignRow("t_m_form", "FTemplateID", t, "FTemplateName", Name, "FClass", 0, "FUpdateTableName", "Bill_StockIn_Base",
                            "FSourceString", "Select Bill_StockIn_Base.* From Bill_StockIn_Base", "FWidth", 720, "FHeight", 480, "FPageWidth", 700, "FPageHeight", 440,
                            "FCodeFormat", If(t = "StockIn", "RK####", "TH####"), "FMultiData", 1, "FFinalCheckLevel", 2, "FVisible", 1, "FIndex", If(t = "StockIn", 1, 2),
                            "FBackColor", Drawing.SystemColors.Control.ToArgb)
            HeadField(t, "TextBox", "FBillID", "内码", 2, 0, False, Visible:=False)
            HeadField(t, "TextBox", "FBillNo", "单号", 1, 10)
            HeadField(t, "DatePicker", "FDate", "日期", 3, 40)
            HeadField(t, "TextBox", "FStorageID", "仓库", 2, 70)
            HeadField(t, "TextBox", "FRemark", "备注", 1, 100)
            If t = "StockReturn" Then HeadField(t, "TextBox", "FSrcBillID", "原入库单", 2, 130, True, "Bill_StockIn_Base", "FBillID")
            HeadField(t, "CheckBox", "FDisabled", "作废", 2, 160, False)
            HeadField(t, "CheckBox", "FCheck1", "审核", 2, 190, False)
            HeadField(t, "CheckBox", "FCheck2", "复核", 2, 220, False)
            HeadField(t, "TextBox", "FChecker1", "审核人", 1, 250, False)
            HeadField(t, "TextBox", "FCheckComment1", "审核意见", 1, 280, False)
            HeadField(t, "CheckBox", "FMarked", "标记", 2, 310, False)
            InsertDesignRow("t_m_ctl_grid", "FTemplateID", t, "FGridID", 0, "FName", "Lines", "FUpdateTableName", "Bill_StockIn_Detail",
                            "FSourceString", "Select Bill_StockIn_Detail.* From Bill_StockIn_Detail Where Bill_StockIn_Detail.FBillID=@ Order By Bill_StockIn_Detail.FOrder",
                            "FLeft", 220, "FTop", 10, "FWidth", 460, "FHeight", 400, "FFont", Font9, "FAllowUpdate", 1, "FAllowEdit", True, "FVisible", 1,
                            "FShowCaption", True, "FShowRowNumber", True, "FSelectionMode", 3, "FRowNumberColWidth", 30, "FDescript", "明细")
            LineColumn(t, 0, "FBillID", "内码", False, True)
            LineColumn(t, 1, "FOrder", "行号", False, True)
            LineColumn(t, 2, "FMaterielID", "商品")
            LineColumn(t, 3, "FNumber", "数量")
            LineColumn(t, 4, "FPrice", "单价")
            LineColumn(t, 5, "FMoney", "金额", Expression:="FNumber*FPrice")
            Dim i As Integer = 0
            For Each c In New String() {"cmdCheck1|审核", "cmdUnCheck1|反审核", "cmdCheck2|复核", "cmdUnCheck2|反复核", "cmdDisable|作废", "cmdUnDisable|恢复", "cmdDelete|删除"}
                i += 1
                Command(t, i, c.Split("|"c)(0), c.Split("|"c)(1))
            Next
        Next
        Command("StockIn", 10, "cmdMark", "标记", 6, "0" & vbTab & "FMarked" & vbTab & "FMarker" & vbTab & "FMarkDate")
        Command("StockIn", 11, "cmdMarkLine", "标记行", 6, "0" & vbTab & "Bill_StockIn_Detail.FMarked")
        Command("StockReturn", 10, "cmdPickLines", "选入库明细")
        ' The print format "F1" of StockIn: its number, date and lines.
        InsertDesignRow("t_pnt_form", "FClass", 0, "FParentID", "StockIn", "FFormatID", "F1", "FFormatName", "入库单格式", "FPageWidth", 210, "FPageHeight", 297,
                        "FMarginLeft", 1, "FMarginTop", 1, "FMarginRight", "1", "FMarginBottom", "1", "FPageDirection", "纵向", "FFixPrint", "0", "FVisible", True, "FDefault", True)
        InsertDesignRow("t_pnt_ctl_base", "FClass", 0, "FParentID", "StockIn", "FFormatID", "F1", "FName", "FBillNo", "FFieldName", "FBillNo", "FCtlClass", "TextBox",
                        "FTop", 20, "FLeft", 20, "FWidth", 200, "FHeight", 24, "FFont", Font9, "FVisible", 1, "FPrint", True, "FDataType", 1, "FLabelText", "单号", "FShowLabel", True)
        InsertDesignRow("t_pnt_ctl_base", "FClass", 0, "FParentID", "StockIn", "FFormatID", "F1", "FName", "FRemark", "FFieldName", "FRemark", "FCtlClass", "TextBox",
                        "FTop", 50, "FLeft", 20, "FWidth", 200, "FHeight", 24, "FFont", Font9, "FVisible", 1, "FPrint", True, "FDataType", 1, "FLabelText", "备注", "FShowLabel", True)
    End Sub
#End Region

#Region "What the program's handlers read"
    Private Sub BillEvent_BeforeSave(ByVal sender As Object, ByVal e As Hub.BeforeSaveEventArgs) Handles BillEvent.BeforeSave
        Seen.Add("BeforeSave " & e.TemplateID & " " & Format(e.DataWindow.BaseItemValue("FDate"), "yyyy-MM-dd"))
        If Refuse = "BeforeSave" Then e.Cancel = True
    End Sub

    Private Sub BillEvent_BeforeCheck1(ByVal sender As Object, ByVal e As Hub.CancelEventArgs) Handles BillEvent.BeforeCheck1
        Seen.Add("BeforeCheck1 " & e.TemplateID & " " & e.BillID & " " & e.DataWindow.BaseItemValue("FRemark") & " " & e.DataWindow.Grid.Rows.Count)
        If Refuse = "BeforeCheck1" Then e.Cancel = True
    End Sub

    Private Sub BillEvent_AfterCheck1(ByVal sender As Object, ByVal e As Hub.CancelEventArgs) Handles BillEvent.AfterCheck1
        ' as the program's handler writes its loss bill: inside the check's transaction, on the same connection
        m_Cnn.Execute("update Bill_StockIn_Base set FClosed=7 where FBillID=" & e.BillID)
        Seen.Add("AfterCheck1 " & e.TemplateID & " " & e.BillID & " " & e.DataWindow.BaseItemValue("FBillNo"))
        If Refuse = "AfterCheck1" Then e.Cancel = True
    End Sub

    Private Sub BillEvent_BeforeUnCheck1(ByVal sender As Object, ByVal e As Hub.BeforeUnCheckEventArgs) Handles BillEvent.BeforeUnCheck1
        Seen.Add("BeforeUnCheck1 " & e.TemplateID & " " & e.BillID & " " & (e.DataWindow.BaseItemEditor("FPeriod") Is Nothing))
        If Refuse = "BeforeUnCheck1" Then e.Cancel = True
    End Sub

    Private Sub BillEvent_GridItemChanged(ByVal sender As Object, ByVal e As Hub.GridItemChangedEventArgs) Handles BillEvent.GridItemChanged
        ' as the program's count bill: a goods code entered brings its price
        If e.TemplateID = "StockIn" AndAlso e.Col = e.Grid.Cols.IndexOf("FMaterielID") AndAlso Val(e.NewValue & "") = 99 Then
            e.Grid.Item(e.Row, "FPrice") = 2.5
        End If
    End Sub

    Private Sub BillEvent_CommandClick(ByVal sender As Object, ByVal e As Hub.CommandClickEventArgs) Handles BillEvent.CommandClick
        Seen.Add("CommandClick " & e.TemplateID & " " & e.CommandName)
        If Refuse = e.CommandName Then e.UnDoDefault = True
        ' as the program's "PointStock": lines picked from another bill fill the grid
        If e.TemplateID = "StockReturn" AndAlso e.CommandName = "cmdPickLines" Then
            Dim dt As DataTable = MiriBex.SelBillDetail("StockIn", 0, "Bill_StockIn_Detail.FBillID=" & e.DataWindow.BaseItemValue("FSrcBillID"))
            If dt IsNot Nothing Then
                MiriBex.StatusBarStatusText(sender) = "正在读取..."
                MiriBex.FillGrid(e.DataWindow.Grid, dt)
                MiriBex.StatusBarStatusText(sender) = "就绪"
            End If
        End If
    End Sub

    Private Sub BillEvent_BeforePrint(ByVal sender As Object, ByVal e As Hub.BeforePrintEventArgs) Handles BillEvent.BeforePrint
        Seen.Add("BeforePrint " & e.TemplateID & " " & e.BillID & " " & e.PrintFormatID)
    End Sub
#End Region

#Region "Helpers"
    Private Function Open(Optional ByVal TemplateID As String = "StockIn", Optional ByVal BillID As Integer = 0) As BillManagerForm
        Dim f = CType(MiriBex.ShowBill(TemplateID, True, Nothing, FormBorderStyle.Sizable, Nothing, FormShowConstants.vbModeless, OperateModeEnum.Brow, BillID), BillManagerForm)
        Assert.NotNull(f)
        MiriBex.CommandPrompt(f) = False
        Return f
    End Function

    ' A bill entered in its window as a user enters it: the head, then a line per (goods, number, price).
    Private Function Enter(ByVal f As BillManagerForm, ByVal Remark As String, ByVal ParamArray Lines()() As Double) As BillDataWindow
        MiriBex.DoCommand(f, "cmdNew")
        Dim dw = MiriBex.DataWindow(f)
        dw("FDate").Value = #2024-05-06#
        dw("FStorageID").Value = 3
        dw("FRemark").Value = Remark
        For i As Integer = 0 To Lines.Length - 1
            If i > 0 Then MiriBex.DoCommand(f, "cmdAddRow")
            dw.Grid.Item(i, "FMaterielID") = Lines(i)(0)
            dw.Grid.Item(i, "FNumber") = Lines(i)(1)
            dw.Grid.Item(i, "FPrice") = Lines(i)(2)
        Next
        Return dw
    End Function

    Private Function NewBill(ByVal Remark As String) As Integer
        Using d As New FormDriver
            Dim f = Open()
            Dim dw = Enter(f, Remark, {11, 2, 1.5})
            MiriBex.DoCommand(f, "cmdSave")
            Assert.Empty(d.Messages)
            NewBill = dw.CurBillID
            f.Dispose()
        End Using
    End Function

    Private Function Head(ByVal BillID As Integer) As DataRow
        Return m_Cnn.GetSingleRow("select * from Bill_StockIn_Base where FBillID=" & BillID)
    End Function
#End Region

    ' A new bill is entered in the bill window (its head and two lines), saved under the template's next number,
    ' and its head and lines are in the bill's tables; BeforeSave saw the bill as entered.
    <Fact>
    Public Sub ABillEnteredInItsWindowIsSavedWithItsHeadLinesAndNumber()
        Using d As New FormDriver
            Dim f = Open()
            Dim dw = Enter(f, "first", {11, 2, 1.5}, {12, 4, 10})
            MiriBex.DoCommand(f, "cmdSave")
            Assert.Empty(d.Messages)
            Assert.Equal(OperateModeEnum.Brow, dw.OperateMode)
            Assert.Contains("BeforeSave StockIn 2024-05-06", Seen)
            Dim h = Head(dw.CurBillID)
            Assert.Matches("^RK\d{4}$", CStr(h("FBillNo")))
            Assert.Equal(dw.BaseItemValue("FBillNo"), h("FBillNo"))
            Assert.Equal(New Object() {"StockIn", "first", 3}, New Object() {h("FBillType"), h("FRemark"), CInt(h("FStorageID"))})
            Dim lines = m_Cnn.GetDataTable("select * from Bill_StockIn_Detail where FBillID=" & dw.CurBillID & " order by FOrder")
            Assert.Equal(New Decimal() {3D, 40D}, lines.Rows.Cast(Of DataRow).Select(Function(r) CDec(r("FMoney"))).ToArray())
        End Using
    End Sub

    ' The numbers follow each other; a number typed by hand that another bill has is refused and nothing is saved.
    <Fact>
    Public Sub BillNumbersFollowEachOtherAndAUsedNumberIsRefused()
        Dim a = CStr(Head(NewBill("n1"))("FBillNo"))
        Dim b = CStr(Head(NewBill("n2"))("FBillNo"))
        Assert.Equal(CInt(a.Substring(2)) + 1, CInt(b.Substring(2)))
        Using d As New FormDriver
            Dim f = Open()
            Dim dw = Enter(f, "typed", {11, 1, 1})
            dw("FBillNo").Value = a
            MiriBex.DoCommand(f, "cmdSave")
            Assert.Equal(OperateModeEnum.Add, dw.OperateMode)
            Assert.Contains(d.Messages, Function(m) m.Contains("已使用"))
            Assert.Equal(1, CInt(m_Cnn.GetSingleValue("select count(*) from Bill_StockIn_Base where FBillNo='" & a & "'")))
        End Using
    End Sub

    ' A handler refusing BeforeSave (as the program refuses a date before the open period) leaves nothing written and
    ' the bill still being added.
    <Fact>
    Public Sub ARefusedBeforeSaveWritesNothing()
        Refuse = "BeforeSave"
        Using d As New FormDriver
            Dim f = Open()
            Dim dw = Enter(f, "refused", {11, 1, 1})
            MiriBex.DoCommand(f, "cmdSave")
            Assert.Equal(OperateModeEnum.Add, dw.OperateMode)
            Assert.Equal(0, CInt(m_Cnn.GetSingleValue("select count(*) from Bill_StockIn_Base where FRemark='refused'")))
        End Using
    End Sub

    ' A default saved for a head field that has no source table is given back as it was saved.
    <Fact>
    Public Sub ASavedDefaultOfAHeadFieldIsGivenBack()
        MiriBex.SaveBaseDefaultValue("StockIn", "FRemark", "样品")
        Try
            Assert.Equal("样品", CStr(MiriBex.GetBaseDefaultSaveValue("StockIn", "FRemark")))
        Finally
            m_Cnn.Execute("delete from t_m_def_base where FTemplateID='StockIn' And FFieldName='FRemark'")
        End Try
    End Sub

    ' A goods code entered in a line raises GridItemChanged with the grid, row, column and new value; what the
    ' handler writes into the line (a price) is saved with it.
    <Fact>
    Public Sub GridItemChangedLetsTheProgramFillTheLine()
        Using d As New FormDriver
            Dim f = Open()
            Dim dw = Enter(f, "price", {11, 4, 1})
            dw.Grid.Item(0, "FMaterielID") = 99
            Assert.Equal(2.5, CDbl(dw.Grid.Item(0, "FPrice")))
            MiriBex.DoCommand(f, "cmdSave")
            Assert.Equal(10D, CDec(m_Cnn.GetSingleValue("select FMoney from Bill_StockIn_Detail where FBillID=" & dw.CurBillID)))
        End Using
    End Sub

    ' Checking level 1 asks for the checker's comment (frmCheckComment) and, as the template's check settings
    ' say, checks level 2 with it; unchecking level 1 takes level 2 and the comment back too. BeforeCheck1/AfterCheck1/
    ' BeforeUnCheck1 see the bill, its head and its lines.
    <Fact>
    Public Sub CheckingWithACommentCascadesToLevelTwoAndUncheckingTakesItBack()
        Dim id = NewBill("check")
        m_Cnn.Execute("insert into t_m_chkexpand (FTemplateID,FLevel,FCheckCommentSupport,FAutoCheckNext,FAutoCheckNextCondition,FAutoCheckComment,FAutoFinalCheck,FChkCmtBasicTable,FCommandPrompt,FOKCommandText,FReturnCommandText,FReturnSupport,FReturnToLevel) values ('StockIn',1,1,1,'','auto',0,'',0,'','',0,0)")
        Try
            Using d As New FormDriver
                d.On("frmCheckComment", Sub(c, n)
                                            FormDriver.SetText(c, "txtComment", "looks right")
                                            FormDriver.Click(c, "btnOK")
                                        End Sub)
                Dim f = Open(BillID:=id)
                MiriBex.DoCommand(f, "cmdCheck1")
                Dim h = Head(id)
                Assert.Equal(New Object() {1, 1, 1, "looks right", 7}, New Object() {CInt(h("FCheck1")), CInt(h("FCheck2")), CInt(h("FCheck")), h("FCheckComment1"), CInt(h("FClosed"))})
                Assert.NotEqual("", h("FChecker1") & "")
                Assert.Equal(New String() {"BeforeCheck1 StockIn " & id & " check 1", "AfterCheck1 StockIn " & id & " " & h("FBillNo")}, Seen.Where(Function(s) s.StartsWith("BeforeCheck1") OrElse s.StartsWith("AfterCheck1")).ToArray())
                MiriBex.DoCommand(f, "cmdUnCheck1")
                h = Head(id)
                Assert.Equal(New Object() {0, 0, 0, ""}, New Object() {CInt(h("FCheck1")), CInt(h("FCheck2")), CInt(h("FCheck")), h("FCheckComment1") & ""})
                Assert.Contains("BeforeUnCheck1 StockIn " & id & " True", Seen)
            End Using
        Finally
            m_Cnn.Execute("delete from t_m_chkexpand where FTemplateID='StockIn'")
        End Try
    End Sub

    ' Level 2 waits for level 1; a refusal in BeforeCheck1 or AfterCheck1 leaves the bill unchecked (what AfterCheck1
    ' wrote is rolled back), one in BeforeUnCheck1 leaves it checked; a checked bill is not edited.
    <Fact>
    Public Sub CheckingFollowsTheLevelsAndTheHandlersRefusals()
        Dim id = NewBill("levels")
        Using d As New FormDriver
            Dim f = Open(BillID:=id)
            MiriBex.DoCommand(f, "cmdCheck2")
            Assert.Equal(0, CInt(Head(id)("FCheck2")))
            For Each r In New String() {"BeforeCheck1", "AfterCheck1"}
                Refuse = r
                MiriBex.DoCommand(f, "cmdCheck1")
                Assert.Equal(New Object() {0, 0}, New Object() {CInt(Head(id)("FCheck1")), CInt(Head(id)("FClosed"))})
            Next
            Refuse = "BeforeUnCheck1"
            MiriBex.DoCommand(f, "cmdCheck1")
            MiriBex.DoCommand(f, "cmdUnCheck1")
            Assert.Equal(1, CInt(Head(id)("FCheck1")))
            d.Messages.Clear()
            MiriBex.DoCommand(f, "cmdEdit")
            Assert.Equal(OperateModeEnum.Brow, MiriBex.DataWindow(f).OperateMode)
            Assert.Contains(d.Messages, Function(m) m.Contains("审核") AndAlso m.Contains("不能修改"))
        End Using
    End Sub

    ' A stock-in bill a return bill refers to is voided, restored, voided again, and not deleted while the
    ' return exists; once the return is voided and deleted, the stock-in bill is deleted with its lines.
    <Fact>
    Public Sub AVoidedBillIsDeletedOnlyWhenNoOtherBillRefersToIt()
        Dim id = NewBill("void")
        Using d As New FormDriver
            Dim r = Open("StockReturn")
            Dim rdw = Enter(r, "return", {11, 1, 1.5})
            rdw("FSrcBillID").Value = id
            MiriBex.DoCommand(r, "cmdSave")
            Dim RelTemplate As String = "", RelName As String = ""
            Assert.True(MiriBex.IsHaveRelationBill("StockIn", id, RelTemplate, RelName))
            Assert.Equal("StockReturn 退货单", RelTemplate & " " & RelName)

            Dim f = Open(BillID:=id)
            MiriBex.DoCommand(f, "cmdDisable")
            MiriBex.DoCommand(f, "cmdUnDisable")
            Assert.Equal(0, CInt(Head(id)("FDisabled")))
            MiriBex.DoCommand(f, "cmdDisable")
            Assert.Equal(1, CInt(Head(id)("FDisabled")))
            d.Messages.Clear()
            d.Answer = Function(m) If(m.Contains("确定删除"), DialogResult.Yes, DialogResult.None)
            MiriBex.DoCommand(f, "cmdDelete")
            Assert.NotNull(Head(id))
            Assert.Contains(d.Messages, Function(m) m.Contains("退货单") AndAlso m.Contains("不能删除"))

            MiriBex.DoCommand(r, "cmdDisable")
            MiriBex.DoCommand(r, "cmdDelete")
            MiriBex.DoCommand(f, "cmdDelete")
            Assert.Null(Head(id))
            Assert.Equal(0, CInt(m_Cnn.GetSingleValue("select count(*) from Bill_StockIn_Detail where FBillID=" & id)))
        End Using
    End Sub

    ' A bill is deleted only after it is voided, and a checked bill is not voided.
    <Fact>
    Public Sub OnlyAVoidedBillIsDeletedAndACheckedOneIsNotVoided()
        Dim id = NewBill("state")
        Using d As New FormDriver
            d.Answer = Function(m) If(m.Contains("确定删除"), DialogResult.Yes, DialogResult.None)
            Dim f = Open(BillID:=id)
            MiriBex.DoCommand(f, "cmdDelete")
            Assert.NotNull(Head(id))
            MiriBex.DoCommand(f, "cmdCheck1")
            MiriBex.DoCommand(f, "cmdDisable")
            Assert.Equal(0, CInt(Head(id)("FDisabled")))
            Assert.Contains(d.Messages, Function(m) m.Contains("还未作废"))
            Assert.Contains(d.Messages, Function(m) m.Contains("已经审核"))
        End Using
    End Sub

    ' The bill management centre shows the template; a new bill added from it is saved; the template's list shows
    ' the bills and checks the ones selected in it (a batch: the program's handlers are told so, and no more after).
    <Fact>
    Public Sub TheManagementCentreAndTheListAddAndCheckBills()
        Dim id = NewBill("listed")
        Dim Centre As New List(Of String)
        Using d As New FormDriver
            d.On("frmBillManagerCenter", Sub(c, n)
                                             If n > 0 Then c.Close() : Return
                                             Dim tv = Ui.Find(Of TreeView)(c, "TreeView1")
                                             Centre.AddRange(tv.Nodes.Cast(Of TreeNode).Select(Function(x) x.Text))
                                             tv.SelectedNode = tv.Nodes.Cast(Of TreeNode).First(Function(x) x.Text = "入库单")
                                             c.BeginInvoke(New MethodInvoker(Sub() c.Controls.OfType(Of FlowLayoutPanel)().First().Controls.OfType(Of Button)().First(Function(b) b.Text.StartsWith("新增")).PerformClick()))
                                         End Sub)
            d.On("BillManagerForm", Sub(c, n)
                                        If n > 0 Then Return
                                        Dim b = CType(c, BillManagerForm)
                                        Dim dw = MiriBex.DataWindow(b)
                                        dw("FDate").Value = #2024-06-01#
                                        dw("FRemark").Value = "from centre"
                                        dw.Grid.Item(0, "FMaterielID") = 13
                                        MiriBex.DoCommand(b, "cmdSave")
                                        b.Close()
                                    End Sub)
            MiriBex.BillMgrCenter(FormShowConstants.vbModal)
            Assert.Contains("入库单", Centre)
            Assert.Equal(1, CInt(m_Cnn.GetSingleValue("select count(*) from Bill_StockIn_Base where FRemark='from centre'")))

            Dim Listed As Integer
            d.On("BillListForm", Sub(c, n)
                                     If n > 0 Then c.Close() : Return
                                     Dim g = Ui.Find(Of EasyGrid)(c, "Grid")
                                     Listed = g.Rows.Count
                                     g.Rows(g.FindRow(id, 0, "FBillID", False, True)).Selected = True
                                     Ui.ClickCommand(c, "cmdCheck1")
                                 End Sub)
            MiriBex.BillList(FormShowConstants.vbModal, "StockIn", Nothing, "列表", RetrieveAfterOpenEnum.NotShowFilterDialog)
            Assert.Equal(CInt(m_Cnn.GetSingleValue("select count(*) from Bill_StockIn_Base where FBillType='StockIn'")), Listed)
            Assert.Equal(1, CInt(Head(id)("FCheck1")))
            Assert.False(MiriBex.BatchProcessing)
        End Using
    End Sub

    ' Checking the list's selected bills, the checker who picks "不批准" in the comment dialog sends them back.
    <Fact>
    Public Sub BillsSentBackFromTheListAreReturnedNotChecked()
        Dim id = NewBill("sent back")
        m_Cnn.Execute("insert into t_m_chkexpand (FTemplateID,FLevel,FCheckCommentSupport,FAutoCheckNext,FAutoCheckNextCondition,FAutoCheckComment,FAutoFinalCheck,FChkCmtBasicTable,FCommandPrompt,FOKCommandText,FReturnCommandText,FReturnSupport,FReturnToLevel) values ('StockIn',1,1,0,'','',0,'',0,'','',1,1)")
        Try
            Using d As New FormDriver
                d.On("frmCheckComment", Sub(c, n) FormDriver.Click(c, "btnNO"))
                d.On("BillListForm", Sub(c, n)
                                         If n > 0 Then c.Close() : Return
                                         Dim g = Ui.Find(Of EasyGrid)(c, "Grid")
                                         g.Rows(g.FindRow(id, 0, "FBillID", False, True)).Selected = True
                                         Ui.ClickCommand(c, "cmdCheck1")
                                     End Sub)
                MiriBex.BillList(FormShowConstants.vbModal, "StockIn", Nothing, "列表", RetrieveAfterOpenEnum.NotShowFilterDialog)
                Dim h = Head(id)
                Assert.Equal(New Object() {0, 1}, New Object() {CInt(h("FCheck1")), CInt(h("FReturn1"))})
            End Using
        Finally
            m_Cnn.Execute("delete from t_m_chkexpand where FTemplateID='StockIn'")
        End Try
    End Sub

    ' A return bill's own command (its handler, as the program's "PointStock") picks lines of the stock-in bill
    ' it refers to (SelBillDetail) and fills its grid with them (FillGrid); the return is saved with those lines.
    <Fact>
    Public Sub LinesPickedFromAnotherBillFillTheGrid()
        Dim id = NewBill("source")
        Using d As New FormDriver
            d.On("frmSelBillDetail", Sub(c, n)
                                         Ui.ClickCommand(c, "cmdSelAll")
                                         Ui.ClickCommand(c, "cmdSelect")
                                     End Sub)
            Dim r = Open("StockReturn")
            Dim dw = Enter(r, "picked")
            dw("FSrcBillID").Value = id
            MiriBex.DoCommand(r, "cmdPickLines")
            Assert.Contains("CommandClick StockReturn cmdPickLines", Seen)
            MiriBex.DoCommand(r, "cmdSave")
            Assert.Equal("就绪", MiriBex.StatusBarStatusText(r))
            ' the empty line the new bill began with is not saved
            Dim lines = m_Cnn.GetDataTable("select FMaterielID,FMoney from Bill_StockIn_Detail where FBillID=" & dw.CurBillID)
            Assert.Equal(1, lines.Rows.Count)
            Assert.Equal(New Decimal() {11, 3}, New Decimal() {CDec(lines.Rows(0)(0)), CDec(lines.Rows(0)(1))})
        End Using
    End Sub

    ' A bill is picked from the template's bills (SelBill, the selection dialog), with its head fields.
    <Fact>
    Public Sub ABillIsPickedFromTheSelectionDialog()
        Dim id = NewBill("pick me")
        Using d As New FormDriver
            d.On("frmSelBill", Sub(c, n)
                                   Dim g = Ui.Find(Of EasyGrid)(c, "Grid")
                                   g.Row = g.FindRow(id, 0, "FBillID", False, True)
                                   Ui.ClickCommand(c, "cmdSelect")
                               End Sub)
            Dim dt = MiriBex.SelBill("StockIn")
            Assert.Equal(1, dt.Rows.Count)
            Assert.Equal(New Object() {id, "pick me"}, New Object() {CInt(dt.Rows(0)("FBillID")), dt.Rows(0)("FRemark")})
        End Using
    End Sub

    ' The selection dialog opens with the bills of the template's quick filter, and a new quick filter value searched
    ' for replaces it.
    <Fact>
    Public Sub TheSelectionDialogFollowsTheQuickFilter()
        NewBill("quick a")
        NewBill("quick b")
        ReportDefinitions.AddParameter(m_Cnn, "StockIn", 0, 1, "Bill_StockIn_Base.FRemark", "备注", 1, "等于", "quick a")
        Try
            Dim Listed As New List(Of String)
            Using d As New FormDriver
                d.On("frmSelBill", Sub(c, n)
                                       Dim g = Ui.Find(Of EasyGrid)(c, "Grid")
                                       Listed.Add(String.Join(",", Enumerable.Range(0, g.Rows.Count).Select(Function(r) CStr(g.Item(r, "FRemark"))).Distinct()))
                                       If n > 0 Then c.Close() : Return
                                       Ui.Find(Of Control)(c, "FastFilter1").Controls.OfType(Of Input.EasyTextBox)().First().Value = "quick b"
                                       Ui.ClickCommand(c, "cmdSearch")
                                   End Sub)
                MiriBex.SelBill("StockIn")
            End Using
            Assert.Equal(New String() {"quick a", "quick b"}, Listed.ToArray())
        Finally
            m_Cnn.Execute("delete from t_r_sql_para_field where FQueryID='StockIn'")
            m_Cnn.Execute("delete from t_r_sql_para where FQueryID='StockIn'")
        End Try
    End Sub

    ' A bill is exported to PDF through its print format; BeforePrint sees the bill and the format; the format's
    ' fields are filled from the bill.
    <Fact>
    Public Sub ABillIsExportedToPdfThroughItsPrintFormat()
        Dim id = NewBill("printed")
        Dim Pdf = Path.Combine(m_Db.DataDir, "bill-" & id & ".pdf")
        Using d As New FormDriver
            d.On("FrmAbout", Sub(c, n) c.Close())
            MiriBex.PrintBill("StockIn", id, Easy.Win.EasyPrint.ExportTypeEnum.PDF, "F1", False, Pdf)
            Assert.Contains("BeforePrint StockIn " & id & " F1", Seen)
            Assert.True(File.Exists(Pdf), String.Join("|", d.Messages))
            Assert.Equal("%PDF", Text.Encoding.ASCII.GetString(File.ReadAllBytes(Pdf), 0, 4))
            Dim f = Open(BillID:=id)
            Dim pdw = MiriBex.GetPrintDataWindow(Easy.Win.EasyPrint.PrintTemplateClassEnum.Bill, "StockIn", "F1")
            MiriBex.SetFormatPrintData(MiriBex.DataWindow(f), pdw)
            Assert.Equal(New Object() {Head(id)("FBillNo"), "printed"}, New Object() {pdw("FBillNo").Text, pdw("FRemark").Text})
        End Using
    End Sub

    ' Lines of an Excel sheet are imported into a new bill (ImportData: its window and the import dialog, the
    ' sheet's columns matched to the grid's by caption) and saved with it.
    <Fact>
    Public Sub LinesImportedFromAnExcelSheetAreSavedWithTheBill()
        Dim Xls = Path.Combine(m_Db.DataDir, "lines.xls")
        Dim Book As Object = Activator.CreateInstance(Reflection.Assembly.LoadFrom(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "C1.C1Excel.dll")).GetType("C1.C1Excel.C1XLBook"))
        Dim Rows = New Object()() {New Object() {"商品", "数量", "单价"}, New Object() {21, 2, 5}, New Object() {22, 3, 7}}
        For r As Integer = 0 To 2
            For c As Integer = 0 To 2
                Book.Sheets(0)(r, c).Value = Rows(r)(c)
            Next
        Next
        Book.Save(Xls)
        Dim Mapped As Integer = -1
        Using d As New FormDriver
            d.On("frmImportGridData", Sub(c, n)
                                          If n = 0 Then
                                              FormDriver.Click(c, "btnGetExcelFile")
                                          Else
                                              Mapped = CType(c.Controls.Find("GridDetail", True)(0), EasyGrid).Rows.Count
                                              FormDriver.Click(c, "btnImport")
                                          End If
                                      End Sub)
            d.On("DialogForm", Sub(c, n) Ui.AnswerFileDialog(c, Xls))
            MiriBex.ImportData("StockIn")
            Dim f = Application.OpenForms.OfType(Of BillManagerForm)().Last()
            Dim dw = MiriBex.DataWindow(f)
            dw("FDate").Value = #2024-05-07#
            MiriBex.DoCommand(f, "cmdSave")
            Assert.Empty(d.Messages)
            ' one mapping row for each of the sheet's three columns
            Assert.Equal(3, Mapped)
            Dim lines = m_Cnn.GetDataTable("select FMaterielID,FMoney from Bill_StockIn_Detail where FBillID=" & dw.CurBillID & " order by FOrder")
            Assert.Equal(New Decimal() {21, 10, 22, 21}, lines.Rows.Cast(Of DataRow).SelectMany(Function(x) New Decimal() {CDec(x(0)), CDec(x(1))}).ToArray())
        End Using
    End Sub

    ' The template's command "cmdMark" (class 6) marks the bill with the user and the time (and "cmdMarkLine" a
    ' line); the hub's CommandClick
    ' sees it first, and a handler that does the command itself (UnDoDefault) stops the class's work.
    <Fact>
    Public Sub ATemplateCommandMarksTheBillUnlessAHandlerDoesIt()
        Dim id = NewBill("mark")
        Dim other = NewBill("mark 2")
        Using d As New FormDriver
            Dim f = Open(BillID:=id)
            MiriBex.DoCommand(f, "cmdMark")
            Assert.Contains("CommandClick StockIn cmdMark", Seen)
            Dim h = Head(id)
            Assert.Equal(1, CInt(h("FMarked")))
            Assert.False(IsDBNull(h("FMarkDate")))
            Assert.Equal(1, CInt(MiriBex.DataWindow(f).BaseItemValue("FMarked")))
            ' defined on a line field, it marks the selected line, which is read again
            MiriBex.DataWindow(f).Grid.Rows(0).Selected = True
            MiriBex.DoCommand(f, "cmdMarkLine")
            Assert.Empty(d.Messages)
            Assert.Equal(1, CInt(m_Cnn.GetSingleValue("select FMarked from Bill_StockIn_Detail where FBillID=" & id)))
            Refuse = "cmdMark"
            Dim g = Open(BillID:=other)
            MiriBex.DoCommand(g, "cmdMark")
            Assert.Equal(0, CInt(Head(other)("FMarked")))
        End Using
    End Sub

    ' Editing a saved bill writes its changed head and replaces its lines (a line deleted in the grid is gone).
    <Fact>
    Public Sub EditingABillRewritesItsHeadAndLines()
        Using d As New FormDriver
            Dim f = Open()
            Dim dw = Enter(f, "before", {11, 2, 1.5}, {12, 4, 10})
            MiriBex.DoCommand(f, "cmdSave")
            Dim No = dw.BaseItemValue("FBillNo")
            MiriBex.DoCommand(f, "cmdEdit")
            dw("FRemark").Value = "after"
            dw.Grid.Row = 0
            MiriBex.DoCommand(f, "cmdDeleteRow")
            MiriBex.DoCommand(f, "cmdSave")
            Assert.Empty(d.Messages)
            Assert.Equal(New Object() {"after", No}, New Object() {Head(dw.CurBillID)("FRemark"), Head(dw.CurBillID)("FBillNo")})
            Dim lines = m_Cnn.GetDataTable("select * from Bill_StockIn_Detail where FBillID=" & dw.CurBillID)
            Assert.Equal(1, lines.Rows.Count)
            Assert.Equal(12, CInt(lines.Rows(0)("FMaterielID")))
        End Using
    End Sub

#Region "A bill as its users fill it"
    ' StockPick: StockIn's design with its store (FStorageID) a list of Base_StoreB06 shown by name, as a basic-data
    ' field the designer binds to its table (value FID, text FName, no list columns; a click opens the list).
    Private Sub MakePickTemplate()
        If CInt(m_Cnn.GetSingleValue("select count(*) from t_m_form where FTemplateID='StockPick'")) > 0 Then Return
        m_Cnn.Execute("create table Base_StoreB06 (FID int not null primary key, FCode nvarchar(50), FName nvarchar(50))")
        m_Cnn.Execute("insert into Base_StoreB06 values (1, 'S01', N'东库')")
        m_Cnn.Execute("insert into Base_StoreB06 values (2, 'S02', N'西库')")
        For Each t In New String() {"t_m_form", "t_m_ctl_base", "t_m_ctl_grid", "t_m_ctl_gridcol", "t_m_Command"}
            For Each r As DataRow In m_Cnn.GetDataTable("select * from " & t & " where FTemplateID='StockIn'").Rows
                Dim Values As New List(Of Object)
                For Each c As DataColumn In r.Table.Columns
                    If IsDBNull(r(c)) Then Continue For
                    Values.Add(c.ColumnName)
                    Values.Add(If(c.ColumnName = "FTemplateID", "StockPick", If(c.ColumnName = "FCodeFormat", "PK####", r(c))))
                Next
                If t = "t_m_ctl_base" AndAlso CStr(r("FFieldName")) = "FStorageID" Then
                    Values.AddRange(New Object() {"FCtlClass", "ComboBox", "FSrcTable", "Base_StoreB06", "FSrcField", "FID", "FTextField", "FName", "FValue2", "0",
                                                  "FSourceString", "Select FID,FCode,FName From Base_StoreB06", "FOpenDropDownStyle", 1})
                End If
                InsertDesignRow(t, Values.ToArray())
            Next
        Next
    End Sub

    ' 批量处理 opens a bill list modeless with the program's window as owner and MDI parent: it opens in that window
    ' (an MDI child shown as an owned window ended the program).
    <Fact>
    Public Sub ABillListOpensInTheProgramsWindow()
        Dim id = NewBill("in list")
        Dim Main As New Form With {.IsMdiContainer = True}
        Main.Show()
        MiriBex.MdiParent = Main
        Try
            MiriBex.BillList(CObj(Main), "StockIn", Nothing, "列表", RetrieveAfterOpenEnum.NotShowFilterDialog)
            Dim l = Main.MdiChildren.OfType(Of BillListForm)().Single()
            Dim g = Ui.Find(Of EasyGrid)(l, "Grid")
            Assert.True(g.FindRow(id, 0, "FBillID", False, True) >= 0)
        Finally
            MiriBex.MdiParent = Nothing
            Main.Dispose()
        End Try
    End Sub

    ' Lines of an .xlsx workbook (read through the Excel stand-in) are imported into a new bill and saved with it
    ' (releasing the stand-in's workbook as a COM object ended the program).
    <Fact>
    Public Sub LinesImportedFromAnXlsxWorkbookAreSavedWithTheBill()
        Dim Xlsx = Path.Combine(m_Db.DataDir, "lines.xlsx")
        Dim Excel As Object = Activator.CreateInstance(Reflection.Assembly.LoadFrom(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Microsoft.Office.Interop.dll")).GetType("Microsoft.Office.Interop.Excel.Application"))
        Dim Sheet As Object = Excel.Workbooks.Add().Sheets(1)
        Dim Rows = New Object()() {New Object() {"商品", "数量", "单价"}, New Object() {31, 2, 4}}
        For r As Integer = 0 To 1
            For c As Integer = 0 To 2
                Sheet.Cells(r + 1, c + 1).Value = Rows(r)(c)
            Next
        Next
        Sheet.SaveAs(Xlsx)
        ' the import dialog's reader reads the workbook and lets it go (an exception in the dialog's clicks would not reach the test)
        Dim Book As New Easy.Win.EasyBase.XlsBook(Xlsx)
        Assert.Equal("商品", CStr(Book.CellText(0, 0, 0)))
        Book.Dispose()
        Using d As New FormDriver
            d.On("frmImportGridData", Sub(c, n)
                                          If n = 0 Then FormDriver.Click(c, "btnGetExcelFile") Else FormDriver.Click(c, "btnImport")
                                      End Sub)
            d.On("DialogForm", Sub(c, n) Ui.AnswerFileDialog(c, Xlsx))
            MiriBex.ImportData("StockIn")
            Dim f = Application.OpenForms.OfType(Of BillManagerForm)().Last()
            Dim dw = MiriBex.DataWindow(f)
            dw("FDate").Value = #2024-05-09#
            MiriBex.DoCommand(f, "cmdSave")
            Assert.Empty(d.Messages)
            Dim lines = m_Cnn.GetDataTable("select FMaterielID,FMoney from Bill_StockIn_Detail where FBillID=" & dw.CurBillID)
            Assert.Equal(New Decimal() {31, 8}, lines.Rows.Cast(Of DataRow).SelectMany(Function(x) New Decimal() {CDec(x(0)), CDec(x(1))}).ToArray())
        End Using
    End Sub

    ' A voided bill whose tables are not registered in t_m_DBTable (the designer registers none) is deleted from
    ' the tables it saves to, head and lines (the delete's query had no group and failed).
    <Fact>
    Public Sub AVoidedBillWhoseTablesAreNotRegisteredIsDeleted()
        Dim id = NewBill("unregistered")
        Dim Registered = m_Cnn.GetDataTable("select * from t_m_DBTable where FSQLTableName like 'Bill_StockIn%'")
        m_Cnn.Execute("delete from t_m_DBTable where FSQLTableName like 'Bill_StockIn%'")
        Try
            Using d As New FormDriver
                d.Answer = Function(m) If(m.Contains("确定删除"), DialogResult.Yes, DialogResult.None)
                Dim f = Open(BillID:=id)
                MiriBex.DoCommand(f, "cmdDisable")
                MiriBex.DoCommand(f, "cmdDelete")
                Assert.DoesNotContain(d.Messages, Function(m) m.Contains("syntax"))
                Assert.Null(Head(id))
                Assert.Equal(0, CInt(m_Cnn.GetSingleValue("select count(*) from Bill_StockIn_Detail where FBillID=" & id)))
            End Using
        Finally
            For Each r As DataRow In Registered.Rows
                InsertDesignRow("t_m_DBTable", r.Table.Columns.Cast(Of DataColumn).Where(Function(c) Not IsDBNull(r(c))).SelectMany(Function(c) New Object() {c.ColumnName, r(c)}).ToArray())
            Next
        End Try
    End Sub

    ' A bill previews with the default template (its head text boxes have no line spacing: "" read as a number
    ' failed), and the preview window's close button is labelled and closes it.
    <Fact>
    Public Sub ABillPreviewsWithTheDefaultTemplateAndItsPreviewCloses()
        Dim id = NewBill("preview")
        Dim Closer As String = Nothing, Pages As Integer
        Using d As New FormDriver
            d.On("frmPrintFormatSel", Sub(c, n)
                                          Ui.Find(Of ListView)(c, "ListView1").Items.Cast(Of ListViewItem)().First(Function(i) CStr(i.Tag) = "").Selected = True
                                          FormDriver.Click(c, "btnOk")
                                      End Sub)
            d.On("FrmAbout", Sub(c, n) c.Close())
            d.On("frmPreview", Sub(c, n)
                                   Dim p As Object = c.Controls.Find("C1PrintPreview1", True)(0)
                                   Pages = p.PageCount
                                   Closer = CType(p.ToolBar, ToolBar).Buttons.Cast(Of ToolBarButton)().First(Function(b) b.Name = "c1pBtnClose").Text
                                   Ui.ClickPreviewButton(c, "c1pBtnClose")
                               End Sub)
            Dim f = Open(BillID:=id)
            MiriBex.DoCommand(f, "cmdPreview")
            Assert.Empty(d.Messages)
        End Using
        Assert.True(Pages >= 1)
        Assert.Equal("关闭", Closer)
        Assert.False(Application.OpenForms.Cast(Of Form)().Any(Function(x) x.GetType().Name = "frmPreview" AndAlso x.Visible))
    End Sub

    ' A store picked into a bill's basic-data field (value FID, text FName) is shown again by name when the saved
    ' bill is opened (the field was blank).
    <Fact>
    Public Sub ABasicDataValuePickedIntoABillIsShownAgain()
        MakePickTemplate()
        Dim id As Integer
        Using d As New FormDriver
            Dim f = Open("StockPick")
            MiriBex.DoCommand(f, "cmdNew")
            Dim dw = MiriBex.DataWindow(f)
            dw("FDate").Value = #2024-05-10#
            dw("FStorageID").Value = 2
            dw.Grid.Item(0, "FMaterielID") = 11
            MiriBex.DoCommand(f, "cmdSave")
            Assert.Empty(d.Messages)
            id = dw.CurBillID
            f.Dispose()
        End Using
        Assert.Equal(2, CInt(Head(id)("FStorageID")))
        Dim g = Open("StockPick", id)
        Assert.Equal(New Object() {2, "西库"}, New Object() {CInt(MiriBex.DataWindow(g)("FStorageID").Value), MiriBex.DataWindow(g)("FStorageID").Text})
    End Sub

    ' A click into a bill's list box opens its list and the bill keeps the focus in the box (StartEditing):
    ' a name typed there is the value when Tab leaves the box, and the list closes (the name was dropped and the list
    ' stayed open); Up then moves on in the list, which Enter picks from.
    <Fact>
    Public Sub ANameTypedAfterAClickOpenedTheListIsTheValue()
        MakePickTemplate()
        Dim f = Open("StockPick")
        MiriBex.DoCommand(f, "cmdNew")
        Dim Box = CType(MiriBex.DataWindow(f)("FStorageID"), Easy.Win.Input.EasyComboBox)
        Dim Click = Sub() Box.TextBox.GetType().GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Box.TextBox, {EventArgs.Empty})
        Dim List = Function() Application.OpenForms.OfType(Of Easy.Win.Input.EasyComboBoxDropDownForm)().SingleOrDefault(Function(x) x.Visible)
        Click()
        Assert.NotNull(List())
        For Each ch In "西库"
            FormDriver.Key(f, &H102, AscW(ch))
        Next
        FormDriver.Key(f, &H100, Keys.Tab)
        Assert.Equal(2, CInt(Box.Value))
        Assert.Null(List())
        Click()
        FormDriver.Key(f, &H100, Keys.Up)
        FormDriver.Key(List(), &H100, Keys.Enter)
        Assert.Equal(1, CInt(Box.Value))
        f.Dispose()
    End Sub

    ' The bill's date box: its calendar draws its days, and a date typed while it is open closes it and is the value
    ' (the calendar stayed open and a later click in it chose another day).
    <Fact>
    Public Sub ADateTypedIntoTheDateBoxIsItsValue()
        Dim f = Open()
        MiriBex.DoCommand(f, "cmdNew")
        Dim Box = CType(MiriBex.DataWindow(f)("FDate"), Easy.Win.Input.EasyDatePicker)
        Box.TextBox.Focus()
        Box.OpenDropDown()
        Dim Calendar = Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible).SelectMany(Function(x) x.Controls.OfType(Of MonthCalendar)()).Single()
        Using Picture As New Drawing.Bitmap(Calendar.Width, Calendar.Height)
            Calendar.DrawToBitmap(Picture, New Drawing.Rectangle(0, 0, Picture.Width, Picture.Height))
            ' the lower half holds the weeks: their day numbers are dark (without them about 330 pixels are, with them
            ' about 870)
            Dim Dark = 0
            For x As Integer = 0 To Picture.Width - 1
                For y As Integer = Picture.Height \ 2 To Picture.Height - 1
                    If Picture.GetPixel(x, y).GetBrightness() < 0.4 Then Dark += 1
                Next
            Next
            Assert.True(Dark > 600, "days drawn: " & Dark)
        End Using
        Box.TextBox.Text = "2026-12-15"
        Assert.False(Calendar.FindForm().Visible)
        Box.FinishEditing()
        Assert.Equal(#2026-12-15#, CDate(Box.Value))
    End Sub
#End Region

    ' Two of the template's own commands put in order (顺序) with no place given (the designer writes 0) show in
    ' that order on the bill's toolbar and in its menu.
    <Fact>
    Public Sub TheTemplatesOwnCommandsShowInTheirOrder()
        InsertDesignRow("t_m_Command", "FTemplateID", "StockReturn", "FIndex", 21, "FCommandName", "cmdRunC", "FMenuText", "RunC", "FButtonText", "RunC", "FUsed", True)
        InsertDesignRow("t_m_Command", "FTemplateID", "StockReturn", "FIndex", 22, "FCommandName", "cmdRunB", "FMenuText", "RunB", "FButtonText", "RunB", "FUsed", True)
        Dim f = Open("StockReturn")
        Dim Menu = CType(f.Controls.Find("C1MainMenu1", True)(0), MenuStrip).Items(0)
        Assert.Equal({"RunC", "RunB"}, CType(Menu, ToolStripMenuItem).DropDownItems.Cast(Of ToolStripItem)().Select(Function(i) i.Text).Take(2).ToArray())
        Assert.Equal({"RunC", "RunB"}, CType(f.Controls.Find("C1ToolBar1", True)(0), ToolStrip).Items.Cast(Of ToolStripItem)().Select(Function(i) i.Text).Take(2).ToArray())
    End Sub

    ' A grid whose key is two columns saves a changed row whose key parts differ from another row's but run together
    ' into the same text (11,2 beside 1,12): the update was refused as a duplicate key.
    <Fact>
    Public Sub AGridRowWhoseKeyPartsRunTogetherLikeAnotherRowsIsSaved()
        m_Cnn.Execute("create table Grid_TwoKeys (FA int not null, FB int not null, primary key (FA, FB))")
        m_Cnn.Execute("insert into Grid_TwoKeys values (1, 12)")
        m_Cnn.Execute("insert into Grid_TwoKeys values (11, 3)")
        Using d As New FormDriver, f As New Form
            Dim g As New EasyGrid
            f.Controls.Add(g)
            For Each c In {"FA", "FB"}
                With g.Cols.Add
                    .Name = c : .FieldName = c : .FieldType = EasyGrid.Column.FieldTypeEnum.Numeric : .DBKey = True : .Update = True
                End With
            Next
            g.Connection = m_Cnn
            g.UpdateTableName = "Grid_TwoKeys"
            g.Fill(m_Cnn.GetDataTable("select FA, FB from Grid_TwoKeys order by FA"))
            f.Show()
            g.Item(1, "FB") = 2
            Assert.True(g.Update())
            Assert.Empty(d.Messages)
        End Using
        Assert.Equal(1, CInt(m_Cnn.GetSingleValue("select count(*) from Grid_TwoKeys where FA=11 and FB=2")))
    End Sub

    ' StockNote: StockIn's design whose lines carry a note (text) and whose price may be edited only while the note is
    ' not "定价": a note holding a double quote (12" pipe) leaves the price editable (the quote broke the expression).
    <Fact>
    Public Sub APriceStaysEditableBesideANoteHoldingADoubleQuote()
        If CInt(m_Cnn.GetSingleValue("select count(*) from t_m_form where FTemplateID='StockNote'")) = 0 Then
            m_Cnn.Execute("alter table Bill_StockIn_Detail add FNote nvarchar(50)")
            For Each t In New String() {"t_m_form", "t_m_ctl_base", "t_m_ctl_grid", "t_m_ctl_gridcol"}
                For Each r As DataRow In m_Cnn.GetDataTable("select * from " & t & " where FTemplateID='StockIn'").Rows
                    Dim Values As New List(Of Object)
                    For Each c As DataColumn In r.Table.Columns
                        If IsDBNull(r(c)) Then Continue For
                        Values.Add(c.ColumnName)
                        Values.Add(If(c.ColumnName = "FTemplateID", "StockNote", If(c.ColumnName = "FCodeFormat", "BZ####", r(c))))
                    Next
                    If t = "t_m_ctl_gridcol" AndAlso CStr(r("FFieldName")) = "FPrice" Then Values.AddRange(New Object() {"FEditableExpress", "Row.FNote<>""定价"""})
                    InsertDesignRow(t, Values.ToArray())
                Next
            Next
            InsertDesignRow("t_m_ctl_gridcol", "FTemplateID", "StockNote", "FGridID", 0, "FIndex", 6, "FName", "FNote", "FFieldName", "FNote", "FCaption", "备注",
                            "FWidth", 80, "FVisible", 1, "FAllowEdit", True, "FUpdate", 1, "FFieldType", 1, "FPrint", True,
                            "FBackColor", Drawing.Color.White.ToArgb, "FForeColor", Drawing.Color.Black.ToArgb)
        End If
        Using d As New FormDriver
            Dim f = Open("StockNote")
            MiriBex.DoCommand(f, "cmdNew")
            Dim g = MiriBex.DataWindow(f).Grid
            g.Item(0, "FNote") = "12"" 管"
            Assert.True(g.StartEditing(0, g.Cols.IndexOf("FPrice")))
            g.FinishEditing()
            Assert.Empty(d.Messages)
            f.Dispose()
        End Using
    End Sub

    ' A return bill's command (class 2) opens the stock-in bill it refers to, found by its field pairs, when that
    ' bill exists: the first pair names a line field (Bill_StockIn_Detail.FMaterielID) and is left out of the
    ' search (the search then began with And and the bill was not found).
    <Fact>
    Public Sub ACommandOpensTheBillItsSecondFieldPairFinds()
        Dim id = NewBill("opened by return")
        Command("StockReturn", 12, "cmdOpenIn", "打开入库单", 2, String.Join(vbTab, "StockIn", "2", "Bill_StockIn_Detail.FMaterielID", "Lines.FMaterielID", "FBillID", "FSrcBillID", "1", "0", "", ""))
        Using d As New FormDriver
            Dim r = Open("StockReturn")
            Dim rdw = Enter(r, "return", {11, 1, 1.5})
            rdw("FSrcBillID").Value = id
            MiriBex.DoCommand(r, "cmdOpenIn")
            Dim f = Application.OpenForms.OfType(Of BillManagerForm)().Last()
            Assert.Equal(New Object() {"StockIn", id, OperateModeEnum.Brow}, New Object() {MiriBex.DataWindow(f).TemplateID, MiriBex.DataWindow(f).CurBillID, MiriBex.DataWindow(f).OperateMode})
        End Using
    End Sub

    ' A return bill's command (class 4, open if found) opens the goods item its field pairs find, when that item
    ' exists: the first pair names a qualified field (Base_Materiel.FName) and is left out of the search. The class's
    ' table was looked up by a column t_ItemClass does not have, and the search then began with And.
    <Fact>
    Public Sub ACommandOpensTheGoodsItemItsSecondFieldPairFinds()
        Dim p As New EasyDBConnection.ParameterCollection
        Dim id = CInt(m_Cnn.GetSingleValue("select isnull(max(FID),0)+1 from t_Item"))
        p.Add("@ID", id, SqlDbType.Int)
        p.Add("@Name", "退货钻头", SqlDbType.NVarChar)
        m_Cnn.Execute("Insert into t_Item(FItemClassID,FParentID,FID,FCode,FName,FFullName,FDetail,FDisabled) Values('04',0,@ID,'T01',@Name,@Name,1,0)", p)
        m_Cnn.Execute("Insert into Base_Materiel(FID,FCode,FParentID,FName,FDisabled,FName_Spell) Values(@ID,'T01',0,@Name,0,'')", p)
        Command("StockReturn", 13, "cmdOpenGoods", "打开商品", 4, String.Join(vbTab, "04", "2", "Base_Materiel.FName", "FRemark", "FID", "Lines.FMaterielID", "1", "0"))
        Dim Shown As Integer = -1
        Using d As New FormDriver
            d.On("BasicItemEditorForm", Sub(e, n)
                                            Shown = DirectCast(e, EasyBase.BasicItemEditorForm).ItemID
                                            e.Close()
                                        End Sub)
            Dim r = Open("StockReturn")
            Enter(r, "return", {id, 1, 1.5})
            MiriBex.DoCommand(r, "cmdOpenGoods")
            Assert.Empty(d.Messages)
        End Using
        Assert.Equal(id, Shown)
    End Sub
End Class
