' Reloads a report form's data. A before-refresh event runs first and may cancel the refresh,
' supply a dynamic filter or replace the tree-node filter. The code then combines the attached,
' dynamic and node filters into FilterSQL, BasicFilter and readable descriptions, and writes the
' selected tree node into the form's "@" parameters. Those parameters go to the stored procedure
' named by Form.SourceString, whose table is laid out and filled into the grid. Subtotals, column
' visibility, the after-refresh event and the chart then follow in that order. Form.Parameters is
' shared state: it is changed before the procedure call and read again by later steps.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid
Imports C1.C1Excel
Imports System.Drawing.Drawing2D
Imports C1.Win.C1Chart
Imports C1.Win.C1Command
Imports Easy.Win.EasyWhere
' Imports Easy.Win.EasyGrid: EasyGrid is the grid class now; importing it hid Strings.Left and Right behind Control.Left and Right.
Imports Easy.Win.MiriBex
Imports Easy.Win.EasyBase

Partial Module ModRefreshData
    Private WithEvents Grid As EasyGrid

    Public Sub RefreshData1(ByVal Form As ReportForm)

        '先执行事件

        Dim EventArg As New EventHandler.BeforeRefreshDataEventArgs
        ' The handler receives the report, tree, grid and live parameter collection.
        ' UseNodeFilterSQL starts True, so the tree selection drives filtering unless the handler
        ' turns it off and fills NodeFilterSQL itself.
        EventArg._ReportID = Form.ReportID
        EventArg._BasicTree = Form.TreeView1
        EventArg._ReportGrid = Form.Grid
        EventArg.m_Parameters = Form.Parameters
        EventArg.NodeFilterSQL = ""
        EventArg.NodeFilterDescribe = ""
        EventArg.UseNodeFilterSQL = True
        IEventHandler._BeforeRefreshData(Form, EventArg)

        ' A cancelled refresh leaves the status bar, labels and grid untouched.
        If EventArg.Cancel = True Then
            Exit Sub
        End If


        Dim NodeFilterDescribe As String '节点过滤描述
        Dim NodeDescribe As String

        Dim DynamicFilterSQL As String
        Dim DynamicFilterDescribe As String

        ' The dynamic filter comes only from the before-refresh handler, not from the form.
        DynamicFilterSQL = EventArg.DynamicFilterSQL
        DynamicFilterDescribe = EventArg.DynamicFilterDescribe

        '构造 Sql 语句
        Dim v_String As String
        Dim rs As DataTable
        Dim Sql As String
        Dim Str_NumField As String
        Dim i As Integer

        Form.StatusBarStateText = EasyUser.GetLanguageText("Report.frmReport.StatusBar.stbState", "状态：正在从服务器读取数据......")


        ' 确定数据过滤标准语句
        Dim FilterSQL As String
        Dim FilterDescribe As String
        ' For example, attached "a=1" and dynamic "b=2" give "a=1 And (b=2)". With an empty
        ' attached filter the result is just "(b=2)", and with both empty it is "". Only the
        ' dynamic part is wrapped in brackets.
        FilterSQL = Form.AttachFilterSQL & IIf(Trim(Form.AttachFilterSQL) <> "" And Trim(DynamicFilterSQL) <> "", " And ", "") & IIf(Trim(DynamicFilterSQL) <> "", "(" & DynamicFilterSQL & ")", "")
        FilterDescribe = Form.AttachFilterDescribe & IIf(Trim(Form.AttachFilterDescribe) <> "" And Trim(DynamicFilterDescribe) <> "", " 并且 ", "") & DynamicFilterDescribe


        Dim NodeFilterSQL As String
        If EventArg.UseNodeFilterSQL = True Then
            Dim BasicFilter As String

            ' Branches are tried in order: nothing selected (all three IDs zero), then a group
            ' node, then a node with an NID, and otherwise a single item. Each branch resets the
            ' tree parameters it does not use, so values left over from an earlier refresh never
            ' reach the procedure.
            If Form.TreeView1.SelectedGroupID = 0 And Form.TreeView1.SelectedNID = 0 And Form.TreeView1.SelectedItemID = 0 Then

                ' 确定要传递给存储过程的参数的值
                If Form.Parameters.IndexOf("@NodeKey") <> -1 Then
                    Form.Parameters("@NodeKey").Value = ""
                    Form.Parameters("@NodeKey").Descript = ""
                End If
                If Form.Parameters.IndexOf("@ID") <> -1 Then
                    Form.Parameters("@ID").Value = 0
                    Form.Parameters("@ID").Descript = ""
                End If

                If Form.Parameters.IndexOf("@NID") <> -1 Then
                    Form.Parameters("@NID").Value = 0
                    Form.Parameters("@NID").Descript = ""
                End If

                BasicFilter = ""
            ElseIf Form.TreeView1.SelectedGroupNodeKey <> "" Then

                ' Group-node branch: the group key and node caption go to @NodeKey.
                If Form.Parameters.IndexOf("@NodeKey") <> -1 Then
                    Form.Parameters("@NodeKey").Value = Form.TreeView1.SelectedGroupNodeKey
                    Form.Parameters("@NodeKey").Descript = Form.TreeView1.SelectedNode.Text
                End If

                If Form.Parameters.IndexOf("@ID") <> -1 Then
                    ' In Folder style a group selection sends @ID as 0. In other styles it sends
                    ' the selected item ID.
                    If Form.FilterBasicDataStyle = EFilterBasicDataStyle.Folder Then
                        Form.Parameters("@ID").Value = 0
                        Form.Parameters("@ID").Descript = ""
                    Else
                        Form.Parameters("@ID").Value = Form.TreeView1.SelectedItemID
                        Form.Parameters("@ID").Descript = Form.TreeView1.SelectedNode.Text
                    End If
                   
                End If

                If Form.Parameters.IndexOf("@NID") <> -1 Then
                    Form.Parameters("@NID").Value = 0
                    Form.Parameters("@NID").Descript = ""
                End If

                ' A key of "001" gives "alias.FNodeKey Like '001%'", which matches the group and
                ' every key beneath it. Embedded quotes are doubled to keep the literal intact.
                BasicFilter = Form.FilterBasicGroupTableAlias & ".FNodeKey Like '" & Replace(Form.TreeView1.SelectedGroupNodeKey, "'", "''") & "%'"

                ' The node condition is placed in front of any existing filter and joined with "
                ' And ".
                FilterSQL = Form.FilterBasicGroupTableAlias & ".FNodeKey Like '" & Replace(Form.TreeView1.SelectedGroupNodeKey, "'", "''") & "%'" & IIf(Trim(FilterSQL) <> "", " And ", "") & FilterSQL

                ' NodeFilterDescribe starts as Nothing, which VB concatenation treats as empty, so
                ' the text is simply the caption.
                NodeFilterDescribe = NodeFilterDescribe & "类别 等于 " & Form.TreeView1.SelectedNode.Text
            ElseIf Form.TreeView1.SelectedNID > 0 Then

                If Form.Parameters.IndexOf("@NodeKey") <> -1 Then
                    Form.Parameters("@NodeKey").Value = ""
                    Form.Parameters("@NodeKey").Descript = ""
                End If
                If Form.Parameters.IndexOf("@ID") <> -1 Then
                    Form.Parameters("@ID").Value = 0
                    Form.Parameters("@ID").Descript = ""
                End If

                If Form.Parameters.IndexOf("@NID") <> -1 Then
                    Form.Parameters("@NID").Value = Form.TreeView1.SelectedNID
                    Form.Parameters("@NID").Descript = Form.TreeView1.SelectedNode.Text
                End If

                ' NID branch: rows are matched by their parent ID rather than by a key prefix.
                BasicFilter = Form.FilterBasicTableAlias & ".FParentID=" & Form.TreeView1.SelectedNID

                FilterSQL = Form.FilterBasicTableAlias & ".FParentID=" & Form.TreeView1.SelectedNID & IIf(Trim(FilterSQL) <> "", " And ", "") & FilterSQL

                NodeFilterDescribe = NodeFilterDescribe & "类别 等于 " & Form.TreeView1.SelectedNode.Text

            Else
                If Form.Parameters.IndexOf("@NodeKey") <> -1 Then
                    Form.Parameters("@NodeKey").Value = ""
                    Form.Parameters("@NodeKey").Descript = ""
                End If
                If Form.Parameters.IndexOf("@ID") <> -1 Then
                    Form.Parameters("@ID").Value = Form.TreeView1.SelectedItemID
                    Form.Parameters("@ID").Descript = Form.TreeView1.SelectedNode.Text
                End If
                If Form.Parameters.IndexOf("@NID") <> -1 Then
                    Form.Parameters("@NID").Value = 0
                    Form.Parameters("@NID").Descript = ""
                End If

                ' Item branch: the filter targets exactly one basic-data row by FID.
                BasicFilter = Form.FilterBasicTableAlias & ".FID=" & Form.TreeView1.SelectedItemID

                FilterSQL = Form.FilterBasicTableAlias & ".FID=" & Form.TreeView1.SelectedItemID & IIf(Trim(FilterSQL) <> "", " And ", "") & FilterSQL

                ' The root node's text labels the description, for example "<root> 等于 <item>".
                NodeFilterDescribe = NodeFilterDescribe & Form.TreeView1.Nodes(0).Text & " 等于 " & Form.TreeView1.SelectedNode.Text
            End If

            ' 增加商品类别过滤
            If LCase(Form.FilterBasicTableName) = "t_item" Then
                ' Item-class filtering applies only when the basic table is t_item; the name
                ' comparison ignores case.
                If Form.Parameters.IndexOf("@ItemClassID") <> -1 Then
                    Form.Parameters("@ItemClassID").Value = Form.TreeView1.SelectedItemClassID
                    Form.Parameters("@ItemClassID").Descript = ""
                End If
                If Form.TreeView1.SelectedItemClassID <> "" Then
                    ' Class "A" with an existing BasicFilter "x.FID=5" gives "x.FItemClassID='A'
                    ' And x.FID=5". FilterSQL is not extended here; only BasicFilter and the
                    ' description change.
                    BasicFilter = Form.FilterBasicTableAlias & ".FItemClassID='" & Replace(Form.TreeView1.SelectedItemClassID, "'", "''") & "'" & IIf(BasicFilter <> "", " And " & BasicFilter, "")
                    FilterDescribe = "基础资料=" & Form.TreeView1.SelectedItemClassName & IIf(Trim(FilterDescribe) <> "", " 并且 ", "") & FilterDescribe
                End If
            End If

            ' BasicFilter reaches the server only when the report declares an @BasicFilter
            ' parameter.
            If Form.Parameters.IndexOf("@BasicFilter") <> -1 Then
                Form.Parameters("@BasicFilter").Value = BasicFilter
                Form.Parameters("@BasicFilter").Descript = ""
            End If
        Else
            ' Handler-supplied node filter: it is placed in front of FilterSQL, and the tree
            ' parameters are left as they are. NodeFilterSQL is assigned only in this branch, so
            ' after the tree path it is still empty when passed to the after-refresh event.
            NodeFilterSQL = EventArg.NodeFilterSQL
            NodeDescribe = EventArg.NodeFilterDescribe
            FilterSQL = NodeFilterSQL & IIf(NodeFilterSQL <> "" And FilterSQL <> "", " And ", "") & FilterSQL
            NodeFilterDescribe = NodeDescribe
        End If

        If Trim(NodeFilterDescribe) = "" And Trim(FilterDescribe) = "" Then
            Form.lblFilterDesc.Text = EasyUser.GetLanguageText("Bill.frmBillBaseList.StringFolder.String1", "范围：") & _
                            EasyUser.GetLanguageText("Bill.frmBillBaseList.StringFolder.String2", "全部")
            If Form.cmdShowTree.Pressed = True And Form.cmdShowTree.Visible Then
                Form.lblNodeText.Text = Form.TreeView1.SelectedNode.Text & "-" & EasyUser.GetLanguageText("Bill.frmBillBaseList.StringFolder.String2", "全部")
            Else
                Form.lblNodeText.Text = ""
            End If
        Else
            Form.lblFilterDesc.Text = EasyUser.GetLanguageText("Bill.frmBillBaseList.StringFolder.String1", "范围：") & _
                            NodeFilterDescribe & IIf(Trim(FilterDescribe) <> "" And Trim(NodeFilterDescribe) <> "", " 并且 ", "") & FilterDescribe
            ' When the selected node is the root (it has no parent), the node label shows "全部"
            ' instead of the caption.
            Form.lblNodeText.Text = Form.TreeView1.Nodes(0).Text & "-" & IIf(Form.TreeView1.SelectedNode.Parent Is Nothing, EasyUser.GetLanguageText("Bill.frmBillBaseList.StringFolder.String2", "全部"), Form.TreeView1.SelectedNode.Text)
        End If

        ' 刷新数据

        Dim m_CnnAccount As EasyDBConnection '帐套连接
        ' SystemID 0 reuses the shared account connection. Any other value opens a per-call
        ' connection, which the Finally block closes, so the shared connection stays open.
        If Form.SystemID = 0 Then
            m_CnnAccount = CnnAccount
        Else
            m_CnnAccount = EasyUser.BuildSrcConnection(CnnMain, Form.SystemID)
        End If
        '构造传递参数集合
        Try
            Dim ParameterCollectionToServer As New EasyDBConnection.ParameterCollection
            ' Only entries whose names start with "@" are sent, and each is passed as VarChar
            ' whatever its value type.
            For i = 0 To Form.Parameters.Count - 1
                If Left(Form.Parameters.Item(i).Name, 1) = "@" Then
                    ParameterCollectionToServer.Add(New EasyDBConnection.Parameter(Form.Parameters.Item(i).Name, Form.Parameters.Item(i).Value, SqlDbType.VarChar))
                End If
            Next
            rs = m_CnnAccount.ExecuteProcedureWithResult(Form.SourceString, ParameterCollectionToServer)

            ' The grid layout is set up from the returned table before Fill loads the rows.
            SetGrid(Form.Grid, Form.ReportID, Form.ReportStyle, rs, Form.Parameters, True)

            Form.Grid.Fill(rs, False, False, True)
        Catch E As System.Exception
            ' On failure the status bar and a message box show the error, and the method returns
            ' early. Subtotals, visibility, the after-refresh event and the chart are skipped,
            ' though Finally still runs.
            Form.StatusBarStateText = "查询错误:" & E.Message
            MsgBox("报表查询错误，错误信息:" & E.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        Finally
            If Form.SystemID > 0 Then
                m_CnnAccount.Close()
                m_CnnAccount.Dispose()
                m_CnnAccount = Nothing
            End If
        End Try
        
       
        Form.StatusBarStateText = EasyUser.GetLanguageText("Report.frmReport.StatusBar.stbState2", "状态：数据查询完毕(返回记录") & Form.Grid.Rows.Count & ")"

        '更新小计
        If Form.SubtotalFields <> "" Then
            ' Subtotals are built after the grid is filled, because they work on the loaded rows.
            UpdateSubtotal(Form, Form.Grid, Form.SubtotalFields, Form.SubtotalTexts)
        End If
        ' 计算列可见(用于从权限设置的栏位)
        For i = 0 To Form.Grid.Cols.Count - 1
            ' The column's visibility expression has parameters and filters substituted, then
            ' system values, and the result is evaluated to decide whether the column shows.
            If Form.Grid.Cols(i).DB_VisibleExpress <> "" Then
                Form.Grid.Cols(i).Visible = EasyFC.Evaluate(ModMain.EasyWhere.SetSysPara(SetPara(Form.Grid.Cols(i).DB_VisibleExpress, Form.Parameters, FilterSQL, BasicFilter, False)))
            End If
        Next
        '执行事件
        Dim EventArg1 As New EventHandler.AfterRefreshDataEventArgs
        EventArg1._ReportID = Form.ReportID
        EventArg1.m_SourceString = Form.SourceString
        EventArg1._BasicTree = Form.TreeView1
        EventArg1._ReportGrid = Form.Grid
        EventArg1.m_AttachFilterSQL = Form.AttachFilterSQL
        EventArg1.m_AttachFilterDescribe = Form.AttachFilterDescribe
        EventArg1.m_Parameters = Form.Parameters
        EventArg1.m_NodeFilterSQL = NodeFilterSQL
        EventArg1.m_NodeFilterDescribe = NodeDescribe
        EventArg1.m_DynamicFilterSQL = DynamicFilterSQL
        EventArg1.m_DynamicFilterDescribe = DynamicFilterDescribe
        ' The after-refresh handler sees the filters as they were built during this refresh.
        IEventHandler._AfterRefreshData(Form, EventArg1)
        EventArg1 = Nothing

        ' The chart is rebuilt from the grid only while the chart button is pressed.
        If Form.cmdShowChart.Pressed = True Then
            RefreshChartData(Form, Form.ReportID, Form.Chart, Form.Grid, -1)
        End If

    End Sub

End Module
