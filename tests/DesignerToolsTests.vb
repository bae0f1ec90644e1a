Imports System.Reflection
Imports System.Windows.Forms
Imports Easy.Win
Imports Easy.Win.EasyUser
Imports Easy.Designer
Imports Xunit

' The designer's jobs D12-D24 (/work/shared/jobs.md B: reports, print templates, navigation layers, deleting,
' save-as, event scripts, OA definitions, skins, languages, maintenance, SQL objects, view mappings), driven
' through its main window as DesignerTests drives it, on the warehouse database.
Public Class DesignerToolsTests
    Inherits DesignerTestBase
    Implements IClassFixture(Of StockDatabaseFixture)

    Public Sub New(ByVal Db As StockDatabaseFixture)
        MyBase.New(Db)
    End Sub

    ' Clicks the item of the main window's Tools menu whose text starts with Text.
    Private Shared Sub Tool(ByVal Text As String)
        Dim Holder = MainWin.GetType().GetProperty("C1CommandHolder1", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(MainWin)
        For Each c As Object In CObj(Holder).Commands
            If CStr(c.Text).StartsWith(Text) Then
                Invoke(c)
                Return
            End If
        Next
        Throw New ArgumentException(Text)
    End Sub

    Private Sub AddReport(ByVal ReportID As String, ByVal Name As String, ByVal SQL As String)
        Dim p As New EasyDBConnection.ParameterCollection
        p.Add("@ID", ReportID, SqlDbType.NVarChar)
        p.Add("@Name", Name, SqlDbType.NVarChar)
        p.Add("@SQL", SQL, SqlDbType.NVarChar)
        m_Cnn.Execute("Insert into t_r_main(FIndex,FReportID,FReportName,FComment,FReportStyle,FParentID,FSourceString,FVisible,FProtect,FRetrieveAtSelectedBasicNode,FViewableUsers,FSystemID) values(1,@ID,@Name,'',0,0,@SQL,1,1,1,'2',0)", p)
    End Sub

    ' D12: a new SQL report made with "new" on the reports' node opens in the report designer; its SQL written by
    ' hand is saved with the main window's Save.
    <Fact>
    Public Sub ANewReportOpensInTheReportDesignerAndSavesItsSQL()
        Using d As New FormDriver
            d.On("FrmReportNew", Sub(f, n)
                                     FormDriver.SetText(f, "txtReportID", "Rpt1")
                                     FormDriver.SetText(f, "txtReportName", "库存表")
                                     FormDriver.Click(f, "btnOk")
                                 End Sub)
            InDesigner(d, Sub(Root)
                              SelectNode(Root, "R0")
                              ClickButton(Root, "btnNew")
                              Dim f = Root.MdiParent.MdiChildren.OfType(Of FrmReportStyle1)().Single()
                              Assert.Equal("Rpt1", f.ReportID)
                              Command(f, "cmdAutoBuildSQL")
                              Find(Of TextBox)(f, "txtSQL").Text = "Select FItemID from t_Item @"
                              Command(MainWin, "cmdSave")
                              Assert.False(f.Edited)
                          End Sub)
            Assert.Empty(d.Messages)
        End Using
        Assert.Equal("Select FItemID from t_Item @", m_Cnn.GetSingleValue("Select FSourceString from t_r_main Where FReportID='Rpt1' And FReportStyle=0"))
    End Sub

    ' D13: a print template made for a bill template opens in the print designer; a label put on it is saved.
    <Fact>
    Public Sub ANewBillPrintTemplateIsSavedWithItsLabel()
        m_Cnn.Execute("Insert into t_m_form(FTemplateID,FTemplateName,FComment,FClass,FParentID,FWidth,FHeight,FPageName,FPageDirection,FPageWidth,FPageHeight,FScaleControlStyle,FModel,FMultiData,FCodeFormat,FModification,FViewableUsers,FVisible,FProtect,FIndex,FModiDate)" &
                      "values('Dlv','发货单','',0,0,800,500,'自定义','纵向',790,490,0,0,0,'',0,'2',1,1,1,getdate())")
        Using d As New FormDriver
            d.On("frmPrintFormatNew", Sub(f, n)
                                          FormDriver.SetText(f, "txtFormatID", "P1")
                                          FormDriver.SetText(f, "txtFormatName", "发货单格式")
                                          FormDriver.Click(f, "btnOk")
                                      End Sub)
            InDesigner(d, Sub(Root)
                              SelectNode(Root, "M0,|Dlv")
                              ClickButton(Root, "btnNew")
                              Dim f = Root.MdiParent.MdiChildren.OfType(Of frmPrintDesigner)().Single()
                              Command(f, "cmdAddLabel")
                              Command(MainWin, "cmdSave")
                              Assert.False(f.Edited)
                          End Sub)
            Assert.Empty(d.Messages)
        End Using
        Assert.Equal("Dlv", m_Cnn.GetSingleValue("Select FParentID from t_pnt_form Where FClass=0 And FFormatID='P1'"))
        Assert.Equal(1, CInt(m_Cnn.GetSingleValue("Select count(*) from t_pnt_ctl_label Where FClass=0 And FParentID='Dlv' And FFormatID='P1'")))
    End Sub

    ' D14: a new navigation layer opens in the layer designer; a label put on it is saved with the layer.
    <Fact>
    Public Sub ANewNavigationLayerIsSavedWithItsLabel()
        Using d As New FormDriver
            d.On("frmNvgLayerEdit", Sub(f, n)
                                        FormDriver.SetText(f, "txtID", "L1")
                                        FormDriver.SetText(f, "txtName", "采购导航")
                                        FormDriver.Click(f, "btnOk")
                                    End Sub)
            InDesigner(d, Sub(Root)
                              SelectNode(Root, "N0")
                              ClickButton(Root, "btnNew")
                              Dim f = Root.MdiParent.MdiChildren.OfType(Of frmNvgLayerDesigner)().Single()
                              Command(f, "cmdAddLabel")
                              Command(MainWin, "cmdSave")
                              Assert.False(f.Edited)
                          End Sub)
            Assert.Empty(d.Messages)
        End Using
        Assert.Equal("采购导航", m_Cnn.GetSingleValue("Select FLayerName from t_menu_nvg_layer Where FLayerID='L1'"))
        Assert.Equal(1, CInt(m_Cnn.GetSingleValue("Select count(*) from t_menu_nvg_layer_ctl Where FLayerID='L1'")))
    End Sub

    ' D15: deleting a report from the root browser (answered yes) removes it with its query fields.
    <Fact>
    Public Sub DeletingAReportRemovesItsDefinition()
        AddReport("RptDel", "待删报表", "Select 1 @")
        m_Cnn.Execute("Insert into t_r_sql_query_field(FQueryID,FQueryType,FFieldName,FIndex,FOutPut) values('RptDel',0,'FItemID',1,1)")
        Using d As New FormDriver
            d.Answer = Function(t) DialogResult.Yes
            InDesigner(d, Sub(Root)
                              SelectNode(Root, "R0")
                              SelectRow(Root, "FReportID", "RptDel")
                              ClickButton(Root, "btnDelete")
                          End Sub)
            Assert.Equal({"确定删除选中的报表？"}, d.Messages.ToArray())
        End Using
        Assert.Equal(0, CInt(m_Cnn.GetSingleValue("Select count(*) from t_r_main Where FReportID='RptDel'")))
        Assert.Equal(0, CInt(m_Cnn.GetSingleValue("Select count(*) from t_r_sql_query_field Where FQueryID='RptDel'")))
    End Sub

    ' D16: "save as" of the main window copies the open report under a new code and name.
    <Fact>
    Public Sub SaveAsCopiesTheOpenReportUnderANewCode()
        AddReport("RptSrc", "原报表", "Select FItemID from t_Item @")
        Using d As New FormDriver
            d.On("frmReportSaveAs", Sub(f, n)
                                        FormDriver.SetText(f, "txtReportID", "RptCopy")
                                        FormDriver.SetText(f, "txtReportName", "副本报表")
                                        FormDriver.Click(f, "btnOk")
                                    End Sub)
            InDesigner(d, Sub(Root)
                              SelectNode(Root, "R0")
                              SelectRow(Root, "FReportID", "RptSrc")
                              ClickButton(Root, "btnOpen")
                              Command(MainWin, "cmdSaveAs")
                              Assert.Equal("RptCopy", Root.MdiParent.MdiChildren.OfType(Of FrmReportStyle1)().Single().ReportID)
                          End Sub)
            Assert.Equal({"另存为成功！"}, d.Messages.ToArray())
        End Using
        Assert.Equal("副本报表", m_Cnn.GetSingleValue("Select FReportName from t_r_main Where FReportID='RptCopy'"))
        Assert.Equal("Select FItemID from t_Item @", m_Cnn.GetSingleValue("Select FSourceString from t_r_main Where FReportID='RptCopy'"))
        Assert.Equal("原报表", m_Cnn.GetSingleValue("Select FReportName from t_r_main Where FReportID='RptSrc'"))
    End Sub

    ' D17: "rebuild event scripts" of the Tools menu turns a stored user event script into the desktop script module.
    <Fact>
    Public Sub RebuildingEventScriptsWritesTheDesktopScriptModule()
        m_Cnn.Execute("Insert into t_script_hlp(FClass,FEventName,FEventPara,FIndex) values(0,'Login(ByVal sender As Object, ByVal e As LoginArgs)','',1)")
        m_Cnn.Execute("Insert into t_script(FClass,FEventName,FIndex,FScript) values(0,'Login(ByVal sender As Object, ByVal e As LoginArgs)',1,'e.Cancel = False')")
        Using d As New FormDriver
            d.Answer = Function(t) DialogResult.Yes
            InDesigner(d, Sub(Root) Tool("重建事件脚本"))
            Assert.Equal({"重新生成并保存所有事件脚本？", "事件脚本已生成！"}, d.Messages.ToArray())
        End Using
        Dim Script = CStr(m_Cnn.GetSingleValue("Select FScript from t_script Where FClass=-1")).Replace(vbCr, "")
        Assert.Contains("Dim WithEvents UserEvent As Easy.Win.EasyUser.EventHandler = EasyUser.EventHandler", Script)
        Assert.Contains("Private Sub UserEvent_Login(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.LoginArgs) Handles UserEvent.Login" & vbLf & "e.Cancel = False" & vbLf & "End Sub", Script)
        Assert.Equal(1, CInt(m_Cnn.GetSingleValue("Select count(*) from t_script Where FClass=-2")))
    End Sub

    ' D18: in the OA document types (Tools menu) a folder with a document of one approval step is saved.
    <Fact>
    Public Sub AnOADocumentTypeIsSavedInItsFolderWithItsApprovalStep()
        Using d As New FormDriver
            OnDialog(d, "frmDocInfo", Sub(f)
                                          Command(f, "cmdAddFolder")
                                          Command(f, "cmdAddDoc")
                                          ClickButton(f, "btnAddStep")
                                          Command(f, "cmdSave")
                                      End Sub)
            InDesigner(d, Sub(Root) Tool("OA文档类型"))
            Assert.Empty(d.Messages)
        End Using
        Dim Folder = CStr(m_Cnn.GetSingleValue("Select FDocInfoID from t_OA_DocInfo Where FNodeType='folder' And FDocInfoName='新卷宗'"))
        Dim Doc = CStr(m_Cnn.GetSingleValue("Select FDocInfoID from t_OA_DocInfo Where FNodeType='form' And FParentID='" & Folder & "'"))
        Assert.Equal("步骤1", m_Cnn.GetSingleValue("Select FStepName from t_OA_DocChkStep Where FStep=0 And FDocInfoID='" & Doc & "'"))
    End Sub

    ' D19: in the OA functions (Tools menu) a unit made in a new organisation, with a document attached, is saved.
    <Fact>
    Public Sub AnOAFunctionUnitIsSavedWithItsDocument()
        m_Cnn.Execute("Insert into t_OA_DocInfo(FDocInfoID,FDocInfoName,FParentID,FNodeType,FSrcType,FSrcID,FFinalIntoDoc,FFinalStateIntoField,FFilterFieldName,FFilterFieldType,FAttachFilter,FType,FIndex) values('{LEAVE}','请假单','','form',0,'',0,'','',0,'',0,1)")
        Using d As New FormDriver
            OnDialog(d, "frmFunction", Sub(f)
                                           Command(f, "cmdAddFolder")
                                           Command(f, "cmdAddFunc")
                                           Dim Apps = Find(Of TreeView)(f, "tvwAppData")
                                           Apps.SelectedNode = Apps.Nodes.Find("{LEAVE}", True)(0)
                                           ClickButton(f, "btnAddDoc")
                                           Command(f, "cmdSave")
                                       End Sub)
            InDesigner(d, Sub(Root) Tool("OA功能"))
            Assert.Empty(d.Messages)
        End Using
        Dim Org = CStr(m_Cnn.GetSingleValue("Select FFuncID from t_OA_Func Where FFuncName='新业务组织'"))
        Dim Unit = CStr(m_Cnn.GetSingleValue("Select FFuncID from t_OA_Func Where FFuncName='新业务单元' And FParentID='" & Org & "'"))
        Assert.Equal("{LEAVE}", m_Cnn.GetSingleValue("Select FDocInfoID from t_OA_FuncDocs Where FFuncID='" & Unit & "'"))
    End Sub

    ' D20: the skin manager (Tools menu) deletes a scheme with its settings; the other scheme stays.
    <Fact>
    Public Sub DeletingASkinSchemeRemovesItsSettings()
        For Each Name In {"蓝色", "绿色"}
            m_Cnn.Execute("Insert into t_skinproj(FProjName,FIsDefault,FVisible,FIndex) values('" & Name & "',0,1,1)")
            m_Cnn.Execute("Insert into t_skindetail(FProjName,FTopic,FKey,FIntValue1) values('" & Name & "','Grid','BackColor',1)")
        Next
        Using d As New FormDriver
            d.Answer = Function(t) DialogResult.Yes
            OnDialog(d, "frmSkinsMgr", Sub(f)
                                           Dim Grid = Find(Of EasyGrid)(f, "EasyGrid1")
                                           Grid.Row = Enumerable.Range(0, Grid.Rows.Count).First(Function(r) CStr(Grid.Item(r, "FProjName")) = "绿色")
                                           ClickButton(f, "btnDelete")
                                       End Sub)
            InDesigner(d, Sub(Root) Tool("皮肤管理"))
            Assert.Equal({"确定删除皮肤方案""绿色""？"}, d.Messages.ToArray())
        End Using
        Assert.Equal(0, CInt(m_Cnn.GetSingleValue("Select count(*) from t_skindetail Where FProjName='绿色'")))
        Assert.Equal(0, CInt(m_Cnn.GetSingleValue("Select count(*) from t_skinproj Where FProjName='绿色'")))
        Assert.Equal(1, CInt(m_Cnn.GetSingleValue("Select count(*) from t_skindetail Where FProjName='蓝色'")))
    End Sub

    ' D22: a system parameter added in the system parameters (Tools menu) is stored visible.
    <Fact>
    Public Sub ASystemParameterAddedInTheToolIsStored()
        Using d As New FormDriver
            d.On("frmReportSysParaEdit", Sub(f, n)
                                             FormDriver.SetText(f, "txtKey", "CompanyName")
                                             FormDriver.SetText(f, "txtName", "公司名称")
                                             FormDriver.SetText(f, "txtValue", "东方商贸")
                                             FormDriver.Click(f, "btnOk")
                                         End Sub)
            OnDialog(d, "frmSysParaMgr", Sub(f) ClickButton(f, "btnAdd"))
            InDesigner(d, Sub(Root) Tool("系统参数"))
            Assert.Empty(d.Messages)
        End Using
        Assert.Equal("东方商贸", m_Cnn.GetSingleValue("Select FValue from t_r_syspara Where FKey='CompanyName' And FName='公司名称' And FVisible=1"))
    End Sub

    ' D23: the SQL Server objects tool (Tools menu) drops the view selected on its views page.
    <Fact>
    Public Sub TheSQLObjectsToolDropsTheSelectedView()
        m_Cnn.Execute("create view v_DropMe as select FID from t_Item")
        Using d As New FormDriver
            d.Answer = Function(t) DialogResult.Yes
            OnDialog(d, "frmSQLSPMgr", Sub(f)
                                           Find(Of TabControl)(f, "TabControl1").SelectedIndex = 3
                                           Dim Grid = Find(Of EasyGrid)(f, "GridView")
                                           Grid.Row = Enumerable.Range(0, Grid.Rows.Count).First(Function(r) CStr(Grid.Item(r, "name")) = "v_DropMe")
                                           ClickButton(f, "btnDel")
                                       End Sub)
            InDesigner(d, Sub(Root) Tool("存储过程、函数"))
            Assert.Equal({"确定删除视图""v_DropMe"""}, d.Messages.ToArray())
        End Using
        Assert.Equal(0, CInt(m_Cnn.GetSingleValue("Select count(*) from sysobjects Where name='v_DropMe'")))
    End Sub

    ' D24: a view registered in the view mappings (Tools menu) is stored with the basic-data table it stands for (the
    ' common item table).
    <Fact>
    Public Sub AViewMappingIsRegisteredForABasicDataTable()
        m_Cnn.Execute("create view v_Items as select FID from t_Item")
        Using d As New FormDriver
            d.On("frmViewMappingEdit", Sub(f, n)
                                           If n > 0 Then f.Close() : Return
                                           FormDriver.SetText(f, "cmbView", "v_Items")
                                           CType(f.Controls.Find("CmbRelData", True)(0), ComboBox).SelectedIndex = 1
                                           FormDriver.Click(f, "btnOK")
                                       End Sub)
            OnDialog(d, "frmViewMappingMgr", Sub(f) ClickButton(f, "btnAdd"))
            InDesigner(d, Sub(Root) Tool("视图映射"))
            Assert.Empty(d.Messages)
        End Using
        Assert.Equal("t_Item", m_Cnn.GetSingleValue("Select FTableName from t_view_mapping Where FViewName='v_Items'"))
    End Sub

End Class
