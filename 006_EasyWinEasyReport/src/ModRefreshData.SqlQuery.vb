Option Strict Off
Option Explicit On
Partial Module ModRefreshData
    Public Sub RefreshData0(ByVal Form As ReportForm)
        '-----------------------------------------------------------------
        '引发刷新数据(从服务器读取数据)之前事件
        Dim _BeforeRefreshDataEventArgs As EventHandler.BeforeRefreshDataEventArgs
        Dim NodeFilterSQL As String
        Dim NodeFilterDescribe As String
        Dim NodeFilter As String
        Dim NodeKey As String

        _BeforeRefreshDataEventArgs = New EventHandler.BeforeRefreshDataEventArgs
        _BeforeRefreshDataEventArgs._ReportID = Form.ReportID
        _BeforeRefreshDataEventArgs._BasicTree = Form.TreeView1
        _BeforeRefreshDataEventArgs._ReportGrid = Form.Grid
        _BeforeRefreshDataEventArgs.m_Parameters = Form.Parameters
        '设置节点过滤信息
        _BeforeRefreshDataEventArgs.NodeFilterSQL = NodeFilterSQL
        ' NodeFilterSQL and NodeFilterDescribe are not assigned yet, so the handler starts from
        ' Nothing; their values are read back below only when the handler clears UseNodeFilterSQL.
        _BeforeRefreshDataEventArgs.NodeFilterDescribe = NodeFilterDescribe
        _BeforeRefreshDataEventArgs.UseNodeFilterSQL = True
        IEventHandler._BeforeRefreshData(Form, _BeforeRefreshDataEventArgs)
        ' A cancelled event returns before the status text, parameters or grid change, so the
        ' previous data stays on screen.
        If _BeforeRefreshDataEventArgs.Cancel Then
            _BeforeRefreshDataEventArgs = Nothing
            Exit Sub
        End If
        '设置动态过滤信息
        Dim gDynamicFilterSQL As String = _BeforeRefreshDataEventArgs.DynamicFilterSQL
        Dim gDynamicFilterDescribe As String = _BeforeRefreshDataEventArgs.DynamicFilterDescribe

        '-----------------------------------------------------------------
        Form.StatusBarStateText = EasyUser.GetLanguageText("Report.frmReport.StatusBar.stbState", "状态：正在从服务器读取数据......")

        ' The dynamic filter joins BasicFilterSQL only when AttachFilterSQL is not blank; the
        ' block after the filter labels also inserts it into the query whenever it is not empty.
        Dim BasicFilterSQL As String
        Dim BasicFilterDescribe As String
        ' The query is built up in tmpSQL2, starting from the form's source text.
        Dim tmpSQL2 As String = Form.SourceString

        '基本过滤字符串为控件重新设定的过滤
        BasicFilterSQL = Form.AttachFilterSQL & IIf(Trim(Form.AttachFilterSQL) <> "" And Trim(gDynamicFilterSQL) <> "", " And (" & gDynamicFilterSQL & ")", "")
        '过滤字符串为控件重新设定的过滤和动态过滤
        BasicFilterDescribe = Form.AttachFilterDescribe & IIf(Trim(Form.AttachFilterDescribe) <> "" And Trim(gDynamicFilterDescribe) <> "", " 并且 ", "") & gDynamicFilterDescribe

        '设置参数
        If Not Form.Parameters Is Nothing Then
            ' With an empty parameter collection, SetPara is skipped and no parameter is set.
            If Form.Parameters.Count > 0 Then
                Dim ParaFilter As String
                '设置参数
                If Form.TreeView1.SelectedGroupID = 0 And Form.TreeView1.SelectedNID = 0 And Form.TreeView1.SelectedItemID = 0 Then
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

                    ParaFilter = ""
                ElseIf Form.TreeView1.SelectedGroupNodeKey <> "" Then
                    If Form.Parameters.IndexOf("@NodeKey") <> -1 Then
                        Form.Parameters("@NodeKey").Value = Form.TreeView1.SelectedGroupNodeKey
                        Form.Parameters("@NodeKey").Descript = Form.TreeView1.SelectedNode.Text
                    End If
                    If Form.Parameters.IndexOf("@ID") <> -1 Then
                        Form.Parameters("@ID").Value = 0
                        Form.Parameters("@ID").Descript = ""
                    End If

                    If Form.Parameters.IndexOf("@NID") <> -1 Then
                        Form.Parameters("@NID").Value = 0
                        Form.Parameters("@NID").Descript = ""
                    End If

                    ' ParaFilter is a prefix match, so key "001" also takes "00101" and "00102".
                    ParaFilter = Form.FilterBasicGroupTableAlias & ".FNodeKey Like '" & Form.TreeView1.SelectedGroupNodeKey & "%'"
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

                    ' The numeric NID is appended without quotes.
                    ParaFilter = Form.FilterBasicTableAlias & ".FParentID =" & Form.TreeView1.SelectedNID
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

                    '设置当前选择的节点名称说明
                    ParaFilter = Form.FilterBasicTableAlias & ".FID=" & Form.TreeView1.SelectedItemID
                End If
                '设置当前选择的节点类型
                If LCase(Form.FilterBasicTableName) = "t_item" Then
                    If Form.Parameters.IndexOf("@ItemClassID") <> -1 Then '设置当前选择的节点类型编号
                        Form.Parameters("@ItemClassID").Value = Form.TreeView1.SelectedItemClassID
                        Form.Parameters("@ItemClassID").Descript = ""
                    End If

                    '优化资料(树过滤基本资料)
                    If Form.TreeView1.SelectedItemClassID <> "" Then
                        ' The class condition goes in front of any node condition already in
                        ' ParaFilter.
                        ParaFilter = Form.FilterBasicTableAlias & ".FItemClassID='" & Form.TreeView1.SelectedItemClassID & "'" & IIf(ParaFilter <> "", " And " & ParaFilter, "")
                    End If
                End If

                '使用基本表名作为过滤
                If Form.FilterBasicTableName <> "" Then
                    ' @BasicFilter is only set when a basic table is configured.
                    If Form.Parameters.IndexOf("@BasicFilter") <> -1 Then
                        Form.Parameters("@BasicFilter").Value = ParaFilter
                        Form.Parameters("@BasicFilter").Descript = ""
                    End If
                End If

                '设置参数
                tmpSQL2 = SetPara(tmpSQL2, Form.Parameters, BasicFilterSQL, ParaFilter, False)
            End If
        End If
        ' System parameters are substituted whether or not SetPara ran.
        tmpSQL2 = EasyWhere.SetSysPara(tmpSQL2)
        '----准备SQL语句
        If _
                _BeforeRefreshDataEventArgs.UseNodeFilterSQL Then
            ' The tree branches below put one node condition into the query in place of the first
            ' "@" character; with no "@" the query is left unchanged, and an empty query becomes
            ' the bare filter text.
            If LCase(Form.FilterBasicTableName) = "t_item" Then
                '优化资料(树过滤基本资料)
                If Form.TreeView1.SelectedItemClassID <> "" Then
                    BasicFilterSQL = Form.FilterBasicTableAlias & ".FItemClassID='" & Form.TreeView1.SelectedItemClassID & "'" & IIf(BasicFilterSQL <> "", " And " & BasicFilterSQL, "")
                    ' The description is rebuilt from AttachFilterDescribe alone, so a dynamic
                    ' description joined earlier is dropped here; the block near the end appends
                    ' it again when it is missing.
                    BasicFilterDescribe = "基础资料=" & Form.TreeView1.SelectedItemClassName & IIf(Form.AttachFilterDescribe <> "", " 并且 ", "") & Form.AttachFilterDescribe
                End If
            End If
            If Form.TreeView1.SelectedGroupID = 0 And Form.TreeView1.SelectedNID = 0 And Form.TreeView1.SelectedItemID = 0 Then
                If tmpSQL2 <> "" Then
                    Dim Pos As Integer
                    Pos = InStr(1, tmpSQL2, "@")
                    If Pos > 0 Then
                        ' FindSQLWhere returning 0 picks " Where ", and any other value picks "
                        ' And ". When it returns 0 for "Select * From t_Item a @", filter
                        ' "a.FID>0" gives "Select * From t_Item a  Where a.FID>0"; with an empty
                        ' filter the "@" is simply removed.
                        tmpSQL2 = Left(tmpSQL2, Pos - 1) & IIf(BasicFilterSQL <> "", IIf(EasyWhere.FindSQLWhere(tmpSQL2) = 0, " Where ", " And "), "") & BasicFilterSQL & Mid(tmpSQL2, Pos + 1)
                    End If
                Else
                    tmpSQL2 = BasicFilterSQL
                End If
                NodeFilterSQL = ""
            ElseIf Form.TreeView1.SelectedGroupID > 0 Then
                NodeKey = Form.TreeView1.SelectedGroupNodeKey
                NodeFilter = NodeFilter & "类别 等于 " & Form.TreeView1.SelectedNode.Text
                If tmpSQL2 <> "" Then
                    Dim Pos As Integer
                    Pos = InStr(1, tmpSQL2, "@")
                    If Pos > 0 Then
                        tmpSQL2 = Left(tmpSQL2, Pos - 1) & IIf(EasyWhere.FindSQLWhere(tmpSQL2) = 0, " Where ", " And ") & Form.FilterBasicGroupTableAlias & ".FNodeKey Like '" & NodeKey & "%' " & IIf(Trim(BasicFilterSQL) <> "", " And " & BasicFilterSQL, "") & Mid(tmpSQL2, Pos + 1)
                    End If
                Else
                    tmpSQL2 = Form.FilterBasicGroupTableAlias & ".FNodeKey Like '" & NodeKey & "%'" & IIf(Trim(BasicFilterSQL) <> "", " And ", "") & BasicFilterSQL

                End If
                ' NodeFilterSQL keeps only the node part for the after-event, without
                ' BasicFilterSQL.
                NodeFilterSQL = Form.FilterBasicGroupTableAlias & ".FNodeKey Like '" & NodeKey & "%'"
            ElseIf Form.TreeView1.SelectedNID > 0 Then
                '优化资料(树过滤基本资料)
                NodeFilter = NodeFilter & "类别 等于 " & Form.TreeView1.SelectedNode.Text
                Dim tmpNID As Integer
                tmpNID = Form.TreeView1.SelectedNID
                If tmpSQL2 <> "" Then
                    Dim Pos As Integer
                    Pos = InStr(1, tmpSQL2, "@")
                    If Pos > 0 Then
                        ' tmpNID is written without quotes, so the condition reads like
                        ' "a.FParentID=12".
                        tmpSQL2 = Left(tmpSQL2, Pos - 1) & IIf(EasyWhere.FindSQLWhere(tmpSQL2) = 0, " Where ", " And ") & Form.FilterBasicTableAlias & ".FParentID=" & tmpNID & IIf(Trim(BasicFilterSQL) <> "", " And " & BasicFilterSQL, "") & Mid(tmpSQL2, Pos + 1)
                    End If
                Else
                    tmpSQL2 = Form.FilterBasicTableAlias & ".FParentID =" & tmpNID & IIf(Trim(BasicFilterSQL) <> "", " And ", "") & BasicFilterSQL
                End If
                NodeFilterSQL = Form.FilterBasicTableAlias & ".FParentID =" & tmpNID
            ElseIf Form.TreeView1.SelectedGroupNodeKey = "" Then
                Dim ID As Integer
                ID = Form.TreeView1.SelectedItemID
                ' The label pairs the root node's text with the selected node's text.
                NodeFilter = NodeFilter & Form.TreeView1.Nodes(0).Text & " 等于 " & Form.TreeView1.SelectedNode.Text
                If tmpSQL2 <> "" Then
                    Dim Pos As Integer
                    Pos = InStr(1, tmpSQL2, "@")
                    If Pos > 0 Then
                        tmpSQL2 = Left(tmpSQL2, Pos - 1) & IIf(EasyWhere.FindSQLWhere(tmpSQL2) = 0, " Where ", " And ") & Form.FilterBasicTableAlias & ".FID=" & ID & IIf(Trim(BasicFilterSQL) <> "", " And ", "") & BasicFilterSQL & Mid(tmpSQL2, Pos + 1)
                    End If
                Else
                    tmpSQL2 = Form.FilterBasicTableAlias & ".FID=" & ID & IIf(Trim(BasicFilterSQL) <> "", " And ", "") & BasicFilterSQL
                End If
                NodeFilterSQL = Form.FilterBasicTableAlias & ".FID=" & ID
            Else
                Dim ID As Integer
                ID = 0
                NodeKey = Form.TreeView1.SelectedGroupNodeKey
                ' In this branch the label names the item class instead of "类别".
                NodeFilter = NodeFilter & Form.TreeView1.SelectedItemClassName & " 等于 " & Form.TreeView1.SelectedNode.Text
                If tmpSQL2 <> "" Then
                    Dim Pos As Integer
                    Pos = InStr(1, tmpSQL2, "@")
                    If Pos > 0 Then
                        tmpSQL2 = Left(tmpSQL2, Pos - 1) & IIf(EasyWhere.FindSQLWhere(tmpSQL2) = 0, " Where ", " And ") & Form.FilterBasicGroupTableAlias & ".FNodeKey Like '" & NodeKey & "%' " & IIf(Trim(BasicFilterSQL) <> "", " And " & BasicFilterSQL, "") & Mid(tmpSQL2, Pos + 1)
                    End If
                Else
                    tmpSQL2 = Form.FilterBasicGroupTableAlias & ".FNodeKey Like '" & NodeKey & "%'" & IIf(Trim(BasicFilterSQL) <> "", " And ", "") & BasicFilterSQL
                End If
                NodeFilterSQL = Form.FilterBasicGroupTableAlias & ".FNodeKey Like '" & NodeKey & "%'"
            End If
        Else
            ' The handler's node filter replaces the tree selection and goes in front of
            ' BasicFilterSQL, which then takes the "@" slot in the same way.
            NodeFilterSQL = _BeforeRefreshDataEventArgs.NodeFilterSQL
            NodeFilterDescribe = _BeforeRefreshDataEventArgs.NodeFilterDescribe
            BasicFilterSQL = NodeFilterSQL & IIf(NodeFilterSQL <> "" And BasicFilterSQL <> "", " And ", "") & BasicFilterSQL
            NodeFilter = NodeFilterDescribe
            If tmpSQL2 <> "" Then
                Dim Pos As Integer
                Pos = InStr(1, tmpSQL2, "@")
                If Pos > 0 Then
                    tmpSQL2 = Left(tmpSQL2, Pos - 1) & IIf(BasicFilterSQL <> "", IIf(EasyWhere.FindSQLWhere(tmpSQL2) = 0, " Where ", " And "), "") & BasicFilterSQL & Mid(tmpSQL2, Pos + 1)
                End If
            Else
                tmpSQL2 = BasicFilterSQL
            End If
        End If
        '准备SQL语句结束-----------------------------------------------------------

        _BeforeRefreshDataEventArgs = Nothing
        '增加外挂的having
        If Form.AttachFilterSQLHaving <> "" Then
            ' The Having text goes before the first "order" word when there is one, or at the end
            ' otherwise; it is joined with " And " when a "having" word is already present.
            Dim Pos As Integer
            Pos = EasyWhere.FindSQLWord(tmpSQL2, "order")
            If Pos = 0 Then
                tmpSQL2 = tmpSQL2 & IIf(EasyWhere.FindSQLWord(tmpSQL2, "having") = 0, " Having ", " And ") & Form.AttachFilterSQLHaving
            Else
                tmpSQL2 = Left(tmpSQL2, Pos - 1) & IIf(EasyWhere.FindSQLWord(tmpSQL2, "having") = 0, " Having ", " And ") & Form.AttachFilterSQLHaving & Mid(tmpSQL2, Pos)
            End If
        End If
        '增加附加的排序方法
        If Form.AttachOrderBySQL <> "" Then
            ' Everything from an existing "order" word onward is cut off and replaced, so "...
            ' Order by a.FCode" with "a.FName" ends with " Order by a.FName" in place of the old
            ' clause.
            Dim Pos As Integer
            Pos = EasyWhere.FindSQLWord(tmpSQL2, "order")
            If Pos = 0 Then
                tmpSQL2 = tmpSQL2 & " Order by " & Form.AttachOrderBySQL
            Else
                tmpSQL2 = Left(tmpSQL2, Pos - 1) & " Order by " & Form.AttachOrderBySQL
            End If
        End If


        ' The labels use NodeFilter, which the tree branches built, and BasicFilterDescribe, which
        ' may have been rebuilt above.
        If Trim(NodeFilter) = "" And Trim(BasicFilterDescribe) = "" Then
            Form.lblFilterDesc.Text = EasyUser.GetLanguageText("Bill.frmBillBaseList.StringFolder.String1", "范围：") & EasyUser.GetLanguageText("Bill.frmBillBaseList.StringFolder.String2", "全部")
            If Form.cmdShowTree.Pressed And Form.cmdShowTree.Visible Then
                Form.lblNodeText.Text = Form.TreeView1.SelectedNode.Text & "-" & EasyUser.GetLanguageText("Bill.frmBillBaseList.StringFolder.String2", "全部")
            Else
                Form.lblNodeText.Text = ""
            End If
        Else
            Form.lblFilterDesc.Text = EasyUser.GetLanguageText("Bill.frmBillBaseList.StringFolder.String1", "范围：") & NodeFilter & IIf(Trim(BasicFilterDescribe) <> "" And Trim(NodeFilter) <> "", " 并且 ", "") & BasicFilterDescribe
            Form.lblNodeText.Text = Form.TreeView1.Nodes(0).Text & "-" & IIf(Form.TreeView1.SelectedNode.Parent Is Nothing, EasyUser.GetLanguageText("Bill.frmBillBaseList.StringFolder.String2", "全部"), Form.TreeView1.SelectedNode.Text)
        End If
        If gDynamicFilterSQL <> "" Then
            Dim Pos As Integer
            Pos = EasyWhere.FindSQLWhere(tmpSQL2)
            If Pos > 0 Then
                ' The condition is inserted after the first Pos+6 characters, counted from the
                ' position FindSQLWhere returns, and is joined to the text that follows with " And
                ' ".
                tmpSQL2 = Left(tmpSQL2, Pos + 6) & "(" & gDynamicFilterSQL & ") And " & Mid(tmpSQL2, Pos + 7)
            Else
                ' Without a Where, a new one goes before the first "order" word, or at the end
                ' when there is none.
                Pos = EasyWhere.FindSQLWord(tmpSQL2, "order")
                If Pos > 0 Then
                    tmpSQL2 = Left(tmpSQL2, Pos - 1) & " Where (" & gDynamicFilterSQL & ")" & Mid(tmpSQL2, Pos)
                Else
                    '不存在Where
                    tmpSQL2 = tmpSQL2 & " Where (" & gDynamicFilterSQL & ")"
                End If
            End If
            ' The description is appended only when BasicFilterDescribe does not already contain
            ' it.
            If gDynamicFilterDescribe <> "" AndAlso InStr(BasicFilterDescribe, gDynamicFilterDescribe) = 0 Then
                Form.lblFilterDesc.Text = Form.lblFilterDesc.Text & IIf(Trim(BasicFilterDescribe) <> "" Or Trim(NodeFilter) <> "", " 并且 ", "") & gDynamicFilterDescribe
            End If
        End If

        '生成统计SQL
        If Form.cmdLevelGroup.Pressed Then
            Dim Pos As Integer
            ' Any order clause is dropped because the statement becomes a subquery; each summary
            ' query adds its own order.
            Pos = EasyWhere.FindSQLWord(tmpSQL2, "order")
            If Pos > 0 Then
                tmpSQL2 = Left(tmpSQL2, Pos - 1)
            End If
            ' The category summary is used when an item class is selected, the node has children,
            ' and its first child's name is empty or its second "|" part starts with "T".
            If Form.TreeView1.SelectedItemClassID <> "" AndAlso Form.TreeView1.SelectedNode.GetNodeCount(False) > 0 AndAlso (Form.TreeView1.SelectedNode.FirstNode.Name = "" Or Left(EasyFC.GetSubString(Form.TreeView1.SelectedNode.FirstNode.Name, "|", 2), 1) = "T") Then
                Dim tmpSQL As String
                Dim dr As DataRow
                Dim dt As DataTable

                tmpSQL = "Select "
                '取出标题
                dt = CnnMain.GetDataTable("Select FFieldName,FFieldAlias from t_r_sql_query_field " & _
                "Where FQueryID='" & Form.ReportID & "' And FQueryType=0 And FOutput=1 And FTableAlias='" & Form.FilterBasicTableAlias & "' And FFieldName in ('FID','FCode','FName')")
                For Each dr In dt.Rows
                    ' The leading columns are the output FID, FCode and FName fields of the basic
                    ' table, read through the group table alias so that they show the category's
                    ' own values.
                    tmpSQL = tmpSQL & Form.FilterBasicGroupTableAlias & "." & dr("FFieldName") & IIf(dr("FFieldAlias") <> "", " As " & dr("FFieldAlias"), "") & ","
                Next
                dt.Dispose()
                dt = Nothing
                ' Rows are grouped one level below the selected key by its first Len(NodeKey)+3
                ' characters: with NodeKey "001", keys "001002005" and "001002007" both fall under
                ' "001002". If NodeKey was never set, Len gives 0 and the first 3 characters are
                ' used.
                tmpSQL = tmpSQL & "a.* from (Select left(b.FNodeKey," & Len(NodeKey) + 3 & ") as FNodeKey,"
                dt = CnnMain.GetDataTable("Select FFieldName,FFieldAlias from t_r_sql_query_field " & _
                "Where FQueryID='" & Form.ReportID & "' And FQueryType=0 And FGroup=1 and FOutput=1 and not (FTableAlias='" & _
                Form.FilterBasicTableAlias & "' And FFieldName in ('FID','FCode','FName')) And not (FTableAlias='" & Form.FilterBasicGroupTableAlias & "' And FFieldName='FNodeKey')")
                For Each dr In dt.Rows
                    ' The other grouping columns are emitted as alias=Null, so the summary keeps
                    ' those columns but leaves them empty.
                    tmpSQL = tmpSQL & IIf(dr("FFieldAlias") <> "", dr("FFieldAlias"), dr("FFieldName")) & "=Null,"
                Next
                dt.Dispose()
                dt = Nothing
                dt = CnnMain.GetDataTable("Select FFieldName,FFieldAlias from t_r_sql_query_field " & _
                "Where FQueryID='" & Form.ReportID & "' And FQueryType=0 And FGroup=0 And FOutput=1")
                For Each dr In dt.Rows
                    ' Measure fields with an alias become Avg when the field text starts with
                    ' "avg(", and Sum otherwise, taken over the inner column: "avg(x.FPrice)"
                    ' aliased FPrice gives "Avg(b.FPrice) As FPrice". Fields without an alias are
                    ' copied as written.
                    tmpSQL = tmpSQL & IIf(dr("FFieldAlias") <> "", IIf(LCase(Left(dr("FFieldName"), 4)) = "avg(", "Avg(", "Sum(") & "b." & dr("FFieldAlias") & ")", dr("FFieldName")) & IIf(dr("FFieldAlias") <> "", " As " & dr("FFieldAlias"), "") & ","
                Next
                dt.Dispose()
                dt = Nothing
                ' Removes the trailing comma left by the last field.
                If Microsoft.VisualBasic.Right(tmpSQL, 1) = "," Then
                    tmpSQL = Microsoft.VisualBasic.Left(tmpSQL, Len(tmpSQL) - 1)
                End If

                Dim tmpTableName As String
                ' For t_item the join table comes from the selected class: FDataStyle 0 uses its
                ' FGroupTableName, and any other value uses the basic table.
                If LCase(Form.FilterBasicTableName) <> "t_item" Then
                    tmpTableName = Form.FilterBasicGroupTableName
                Else
                    Dim drClass As DataRow
                    drClass = CnnMain.GetSingleRow("Select FGroupTableName,FDataStyle from t_itemclass Where FItemClassID='" & Form.TreeView1.SelectedItemClassID & "'")
                    If drClass("FDataStyle") = 0 Then
                        tmpTableName = drClass("FGroupTableName")
                    Else
                        tmpTableName = Form.FilterBasicTableName
                    End If
                End If

                ' The summary rows are joined back to the group table on FNodeKey, also matching
                ' FItemClassID when that table is t_itemgroup, and are sorted by the group's
                ' FCode.
                tmpSQL = tmpSQL & " from (" & tmpSQL2 & ") b group by left(b.FNodeKey," & Len(NodeKey) + 3 & ")) a left outer join " & tmpTableName & " " & Form.FilterBasicGroupTableAlias & " on " & Form.FilterBasicGroupTableAlias & ".FNodeKey=a.FNodeKey" & IIf(LCase(tmpTableName) = "t_itemgroup", " And " & Form.FilterBasicGroupTableAlias & ".FItemClassID='" & Form.TreeView1.SelectedItemClassID & "'", "") & " Order by " & Form.FilterBasicGroupTableAlias & ".FCode"
                tmpSQL2 = tmpSQL
            Else '不含分类节点
                ' Without category children, a non-item table is grouped by its FID, FCode and
                ' FName output columns and ordered by the FCode alias.
                If LCase(Form.FilterBasicTableName) <> "t_item" Then
                    Dim tmpSQL As String
                    Dim OrderBy As String
                    Dim FilterFields As String
                    Dim dr As DataRow
                    Dim dt As DataTable

                    tmpSQL = "Select "
                    '取出标题
                    dt = CnnMain.GetDataTable("Select FFieldName,FFieldAlias from t_r_sql_query_field " & _
                    "Where FQueryID='" & Form.ReportID & "' And FQueryType=0 And FOutput=1 And FTableAlias='" & Form.FilterBasicTableAlias & "' And FFieldName in ('FID','FCode','FName')")
                    For Each dr In dt.Rows
                        tmpSQL = tmpSQL & "b." & IIf(dr("FFieldAlias") <> "", dr("FFieldAlias"), dr("FFieldName")) & ","
                        ' FilterFields collects the same columns for the GROUP BY, and OrderBy is
                        ' taken from the FCode row's alias.
                        FilterFields = FilterFields & IIf(FilterFields <> "", ",", "") & "b." & IIf(dr("FFieldAlias") <> "", dr("FFieldAlias"), dr("FFieldName"))
                        If UCase(Trim(dr("FFieldName"))) = "FCODE" Then
                            OrderBy = " Order by " & dr("FFieldAlias")
                        End If
                    Next
                    dt.Dispose()
                    dt = Nothing
                    dt = CnnMain.GetDataTable("Select FFieldName,FFieldAlias from t_r_sql_query_field " & _
                    "Where FQueryID='" & Form.ReportID & "' And FQueryType=0 And FGroup=1 and FOutput=1 and not (FTableAlias='" & Form.FilterBasicTableAlias & "' And FFieldName in ('FID','FCode','FName')) And not (FTableAlias='" & Form.FilterBasicGroupTableAlias & "' And FFieldName='FNodeKey')")
                    For Each dr In dt.Rows
                        tmpSQL = tmpSQL & IIf(dr("FFieldAlias") <> "", dr("FFieldAlias"), dr("FFieldName")) & "=Null,"
                    Next
                    dt.Dispose()
                    dt = Nothing
                    dt = CnnMain.GetDataTable("Select FFieldName,FFieldAlias from t_r_sql_query_field " & _
                    "Where FQueryID='" & Form.ReportID & "' And FQueryType=0 And FGroup=0 And FOutPut=1")
                    For Each dr In dt.Rows
                        tmpSQL = tmpSQL & IIf(dr("FFieldAlias") <> "", IIf(LCase(Left(dr("FFieldName"), 4)) = "avg(", "Avg(", "Sum(") & "b." & dr("FFieldAlias") & ")", dr("FFieldName")) & IIf(dr("FFieldAlias") <> "", " As " & dr("FFieldAlias"), "") & ","
                    Next
                    If Microsoft.VisualBasic.Right(tmpSQL, 1) = "," Then
                        tmpSQL = Microsoft.VisualBasic.Left(tmpSQL, Len(tmpSQL) - 1)
                    End If
                    tmpSQL = tmpSQL & " from (" & tmpSQL2 & ") b group by " & FilterFields & OrderBy
                    tmpSQL2 = tmpSQL
                Else
                    ' For t_item the rows are grouped by item class, with FID and FCode emptied,
                    ' and joined to t_ItemClass for the class columns.
                    Dim tmpSQL As String
                    Dim dr As DataRow
                    Dim dt As DataTable

                    tmpSQL = "Select "
                    '取出标题
                    dt = CnnMain.GetDataTable("Select FFieldName,FFieldAlias from t_r_sql_query_field " & _
                    "Where FQueryID='" & Form.ReportID & "' And FQueryType=0 And FOutput=1 And FTableAlias='" & Form.FilterBasicTableAlias & "' And FFieldName in ('FID','FCode','FName')")
                    For Each dr In dt.Rows
                        Select Case Trim(LCase(dr("FFieldName")))
                            Case "fid", "fcode"
                                '分组后,这两个字段均为null
                                tmpSQL = tmpSQL & IIf(dr("FFieldAlias") <> "", dr("FFieldAlias"), dr("FFieldName")) & "=" & "Null" & ","
                            Case Else
                                ' FName and any other name field come from the t_ItemClass row
                                ' through the group alias.
                                tmpSQL = tmpSQL & Form.FilterBasicGroupTableAlias & "." & dr("FFieldName") & IIf(dr("FFieldAlias") <> "", " As " & dr("FFieldAlias"), "") & ","
                        End Select
                    Next
                    dt.Dispose()
                    dt = Nothing
                    ' The inner query groups by b.FItemClassID, so each class yields one row.
                    tmpSQL = tmpSQL & "a.* from (Select b.FItemClassID,"
                    dt = CnnMain.GetDataTable("Select FFieldName,FFieldAlias from t_r_sql_query_field " & _
                    "Where FQueryID='" & Form.ReportID & "' And FQueryType=0 And FGroup=1 and FOutput=1 and not (FTableAlias='" & Form.FilterBasicTableAlias & "' And FFieldName in ('FID','FCode','FName','FItemClassID'))")
                    For Each dr In dt.Rows
                        tmpSQL = tmpSQL & IIf(dr("FFieldAlias") <> "", dr("FFieldAlias"), dr("FFieldName")) & "=Null,"
                    Next
                    dt.Dispose()
                    dt = Nothing
                    dt = CnnMain.GetDataTable("Select FFieldName,FFieldAlias from t_r_sql_query_field " & _
                    "Where FQueryID='" & Form.ReportID & "' And FQueryType=0 And FGroup=0 And FOutput=1")
                    For Each dr In dt.Rows
                        tmpSQL = tmpSQL & IIf(dr("FFieldAlias") <> "", IIf(LCase(Left(dr("FFieldName"), 4)) = "avg(", "Avg(", "Sum(") & "b." & dr("FFieldAlias") & ")", dr("FFieldName")) & IIf(dr("FFieldAlias") <> "", " As " & dr("FFieldAlias"), "") & ","
                    Next
                    dt.Dispose()
                    dt = Nothing
                    If Microsoft.VisualBasic.Right(tmpSQL, 1) = "," Then
                        tmpSQL = Microsoft.VisualBasic.Left(tmpSQL, Len(tmpSQL) - 1)
                    End If
                    tmpSQL = tmpSQL & " from (" & tmpSQL2 & ") b group by b.FItemClassID) a left outer join t_ItemClass " & Form.FilterBasicGroupTableAlias & " on " & Form.FilterBasicGroupTableAlias & ".FItemClassID=a.FItemClassID" & " Order by " & Form.FilterBasicGroupTableAlias & ".FItemClassID"
                    tmpSQL2 = tmpSQL
                End If
            End If
        End If
        Dim tmpCNN As EasyDBConnection
        Dim dtResult As DataTable
        Try
            ' SystemID 0 uses the shared account connection; any other value builds a connection
            ' that the inner Finally closes and disposes.
            If Form.SystemID = 0 Then
                tmpCNN = CnnAccount
            Else
                tmpCNN = EasyUser.BuildSrcConnection(CnnMain, Form.SystemID)
            End If
            dtResult = New DataTable
            Dim TimeOut As Integer
            TimeOut = tmpCNN.CommandTimeout
            ' The timeout is 600 for this call only, and the previous value is put back in the
            ' Finally.
            tmpCNN.CommandTimeout = 600
            ' The timeout is restored and a source connection released also when the query fails.
            Try
                tmpCNN.GetDataTable(dtResult, tmpSQL2)
            Finally
                tmpCNN.CommandTimeout = TimeOut
                If Form.SystemID > 0 Then
                    tmpCNN.Close()
                    tmpCNN.Dispose()
                    tmpCNN = Nothing
                End If
            End Try
            ' SetGrid is given the result table before Fill loads it, and SourceString keeps the
            ' final statement that was run.
            SetGrid(Form.Grid, Form.ReportID, Form.ReportStyle, dtResult, Form.Parameters, True)
            Form.Grid.Fill(dtResult, False, False, True)
            Form.Grid.SourceString = tmpSQL2
            dtResult.Dispose()
            dtResult = Nothing
        Catch ex As Exception
            Form.StatusBarStateText = "查询错误:" & ex.Message
            MsgBox("报表查询错误，错误信息:" & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "提示")
            Exit Sub
        End Try
        Form.StatusBarStateText = EasyUser.GetLanguageText("Report.frmReport.StatusBar.stbState2", "状态：数据查询完毕(返回记录") & Form.Grid.Rows.Count & ")"
        If Form.SubtotalFields <> "" Then
            UpdateSubtotal(Form, Form.Grid, Form.SubtotalFields, Form.SubtotalTexts)
        End If
        Dim i As Integer
        For i = 0 To Form.Grid.Cols.Count - 1
            ' Each column with a visibility expression is shown or hidden by evaluating that
            ' expression after parameter and system-value substitution.
            If Form.Grid.Cols(i).DB_VisibleExpress <> "" Then
                Form.Grid.Cols(i).Visible = EasyFC.Evaluate(EasyWhere.SetSysPara(SetPara(Form.Grid.Cols(i).DB_VisibleExpress, Form.Parameters, BasicFilterSQL, BasicFilter, False)))
            End If
        Next
        '-------------------------------------------------------------
        '引发刷新数据之后
        Dim _AfterRefreshDataEventArgs As EventHandler.AfterRefreshDataEventArgs

        _AfterRefreshDataEventArgs = New EventHandler.AfterRefreshDataEventArgs
        _AfterRefreshDataEventArgs._ReportID = Form.ReportID
        _AfterRefreshDataEventArgs.m_SourceString = Form.SourceString
        _AfterRefreshDataEventArgs._BasicTree = Form.TreeView1
        _AfterRefreshDataEventArgs._ReportGrid = Form.Grid
        _AfterRefreshDataEventArgs.m_AttachFilterSQL = Form.AttachFilterSQL
        _AfterRefreshDataEventArgs.m_AttachFilterDescribe = Form.AttachFilterDescribe
        '以下过滤设置
        _AfterRefreshDataEventArgs.m_Parameters = Form.Parameters
        _AfterRefreshDataEventArgs.m_NodeFilterSQL = NodeFilterSQL
        ' NodeFilterDescribe is assigned only in the handler branch; the tree branches build their
        ' text in NodeFilter, which is not passed on.
        _AfterRefreshDataEventArgs.m_NodeFilterDescribe = NodeFilterDescribe
        _AfterRefreshDataEventArgs.m_DynamicFilterSQL = gDynamicFilterSQL
        _AfterRefreshDataEventArgs.m_DynamicFilterDescribe = gDynamicFilterDescribe
        IEventHandler._AfterRefreshData(Form, _AfterRefreshDataEventArgs)
        _AfterRefreshDataEventArgs = Nothing
        ' RefreshChartData gets the grid after subtotals and visibility are applied, and it runs
        ' only while the chart button is pressed.
        If Form.cmdShowChart.Pressed Then
            RefreshChartData(Form, Form.ReportID, Form.Chart, Form.Grid, -1)
        End If

    End Sub
End Module
