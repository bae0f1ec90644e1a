Imports Easy.Win.Input

Partial Friend Class frmFunctionSet2
    Inherits System.Windows.Forms.Form

#Region " Windows 窗体设计器生成的代码"

#End Region

#Region " 可用用户和用户组 "


    ''' <summary>
    ''' Maintains which users and user groups may use each function node selected in tvwModule.
    ''' Selecting a node reads a 'users;groups' ID list from the table and column given by the
    ''' node's Name and Tag, marks tvwModule.Tag 'set' when the node type is known, and fills
    ''' lstAbleUsers and lstAbleGroups. Each add, remove and paste action builds new ID lists from
    ''' those boxes, has SaveAbleUsers write them to the same column, and then re-runs this handler
    ''' so the boxes show what was stored. Copy keeps the current lists in CopySetUsers and
    ''' CopySetGroups for pasting onto another node.
    ''' </summary>
    Private Sub tvwModule_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwModule.AfterSelect
        ' Set optimistically here; Case Else clears it, so SaveAbleUsers and Copy ignore node
        ' types that are not recognized.
        tvwModule.Tag = "set"
        ' Stays Nothing for unknown nodes and for a ReportColView with an unknown source code. In
        ' VB, Nothing compares equal to "", so both lists are then simply left empty.
        Dim sAble As String
        ' Select Case True runs the first Case whose condition is true, so exact-name cases and
        ' prefix cases must stay unambiguous.
        Select Case True

#Region "基础资料按钮"
            Case e.Node.Name = "BasicView"
                ' For basic-data nodes, Tag holds the item class ID. IsNull turns a NULL column
                ' into '', which the check below treats as no authorization.
                sAble = m_Cnn.GetSingleValue("Select IsNull(FViewableUsers,'') from t_ItemClass Where FItemClassID='" & e.Node.Tag & "'")
            Case e.Node.Name = "BasicAdd"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FAddableUsers,'') from t_ItemClass Where FItemClassID='" & e.Node.Tag & "'")
            Case e.Node.Name = "BasicEdit"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FEditableUsers,'') from t_ItemClass Where FItemClassID='" & e.Node.Tag & "'")
            Case e.Node.Name = "BasicLogicDel"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FLogicDelableUsers,'') from t_ItemClass Where FItemClassID='" & e.Node.Tag & "'")
            Case e.Node.Name = "BasicDelete"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FDelableUsers,'') from t_ItemClass Where FItemClassID='" & e.Node.Tag & "'")
            Case e.Node.Name = "BasicCheck"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FCheckableUsers,'') from t_ItemClass Where FItemClassID='" & e.Node.Tag & "'")
            Case e.Node.Name = "BasicUnCheck"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FUnCheckableUsers,'') from t_ItemClass Where FItemClassID='" & e.Node.Tag & "'")

            Case e.Node.Name = "BasicGroupAdd"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FGroupAddableUsers,'') from t_ItemClass Where FItemClassID='" & e.Node.Tag & "'")
            Case e.Node.Name = "BasicGroupEdit"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FGroupEditableUsers,'') from t_ItemClass Where FItemClassID='" & e.Node.Tag & "'")
            Case e.Node.Name = "BasicGroupDel"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FGroupDelableUsers,'') from t_ItemClass Where FItemClassID='" & e.Node.Tag & "'")

            ' Prefix cases take the text after the colon as the key. For example,
            ' 'BasicFieldView:FName' matches the 15-character prefix, and Mid from position 16
            ' gives 'FName'.
            Case Microsoft.VisualBasic.Left(e.Node.Name, 15) = "BasicFieldView:"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FViewableUsers,'') from t_ItemPropDesc Where FItemClassID='" & e.Node.Tag & "'" & " And FSQLColumnName='" & Mid(e.Node.Name, 16) & "'")
            Case Microsoft.VisualBasic.Left(e.Node.Name, 15) = "BasicFieldEdit:"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FEditableUsers,'') from t_ItemPropDesc Where FItemClassID='" & e.Node.Tag & "'" & " And FSQLColumnName='" & Mid(e.Node.Name, 16) & "'")

            Case Microsoft.VisualBasic.Left(e.Node.Name, 14) = "BasicDataView:"
                ' Here Tag's second tab-separated part names the table, and the node name carries
                ' the record ID. 'BasicDataView:12' queries FID=12; Val gives 0 for non-numeric
                ' text.
                sAble = m_Cnn.GetSingleValue("Select IsNull(FViewableUsers,'') from " & GetSubString(e.Node.Tag, vbTab, 2) & " Where FID=" & Val(Mid(e.Node.Name, 15)))

            Case Microsoft.VisualBasic.Left(e.Node.Name, 14) = "BasicCommand0:"
                ' The digit in the prefix selects FForm=0 or FForm=1, which split one item class's
                ' commands into two sets.
                sAble = m_Cnn.GetSingleValue("Select IsNull(FDoableUsers,'') from t_ItemCommand Where FItemClassID='" & e.Node.Tag & "'" & " And FCommandName='" & Mid(e.Node.Name, 15) & "' And FForm=0")
            Case Microsoft.VisualBasic.Left(e.Node.Name, 14) = "BasicCommand1:"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FDoableUsers,'') from t_ItemCommand Where FItemClassID='" & e.Node.Tag & "'" & " And FCommandName='" & Mid(e.Node.Name, 15) & "' And FForm=1")
#End Region
#Region "直接组装"
            Case e.Node.Name = "AssView"
                ' Direct-assembly nodes key on a type ID in Tag, against t_SubMesType.
                sAble = m_Cnn.GetSingleValue("Select IsNull(FViewableUsers,'') from t_SubMesType Where FTypeID='" & e.Node.Tag & "'")
            Case e.Node.Name = "AssAdd"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FAddableUsers,'') from t_SubMesType Where FTypeID='" & e.Node.Tag & "'")
            Case e.Node.Name = "AssEdit"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FEditableUsers,'') from t_SubMesType Where FTypeID='" & e.Node.Tag & "'")
            Case e.Node.Name = "AssLogicDel"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FLogicDelableUsers,'') from t_SubMesType Where FTypeID='" & e.Node.Tag & "'")
            Case e.Node.Name = "AssDelete"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FDelableUsers,'') from t_SubMesType Where FTypeID='" & e.Node.Tag & "'")

            Case e.Node.Name = "BillView"
                ' Bill nodes key on the form template ID in Tag.
                sAble = m_Cnn.GetSingleValue("Select IsNull(FViewableUsers,'') from t_m_form Where FTemplateID='" & e.Node.Tag & "'")
            Case Microsoft.VisualBasic.Left(e.Node.Name, 12) = "BillCommand:"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FDoableUsers,'') from t_m_Command Where FTemplateID='" & e.Node.Tag & "'" & " And FCommandName='" & Mid(e.Node.Name, 13) & "'")
            Case Microsoft.VisualBasic.Left(e.Node.Name, 11) = "BillButton:"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FDoableUsers,'') from t_m_ctl_button Where FTemplateID='" & e.Node.Tag & "'" & " And FCommandName='" & Mid(e.Node.Name, 12) & "'")
            Case Microsoft.VisualBasic.Left(e.Node.Name, 16) = "BillBaseObjView:"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FViewableUsers,'') from t_m_ctl_base Where FTemplateID='" & e.Node.Tag & "'" & " And FFieldName='" & Mid(e.Node.Name, 17) & "'")
            Case Microsoft.VisualBasic.Left(e.Node.Name, 16) = "BillBaseObjEdit:"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FEditableUsers,'') from t_m_ctl_base Where FTemplateID='" & e.Node.Tag & "'" & " And FFieldName='" & Mid(e.Node.Name, 17) & "'")
            Case Microsoft.VisualBasic.Left(e.Node.Name, 16) = "BillBaseImgView:"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FViewableUsers,'') from t_m_ctl_image Where FTemplateID='" & e.Node.Tag & "'" & " And FFieldName='" & Mid(e.Node.Name, 17) & "'")
            Case Microsoft.VisualBasic.Left(e.Node.Name, 16) = "BillBaseImgEdit:"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FEditableUsers,'') from t_m_ctl_image Where FTemplateID='" & e.Node.Tag & "'" & " And FFieldName='" & Mid(e.Node.Name, 17) & "'")

            Case Microsoft.VisualBasic.Left(e.Node.Name, 13) = "BillGridView:"
                ' FGridID is spliced into the SQL unquoted, as a number taken from the node name.
                sAble = m_Cnn.GetSingleValue("Select IsNull(FViewableUsers,'') from t_m_ctl_grid Where FTemplateID='" & e.Node.Tag & "' And FGridID=" & Mid(e.Node.Name, 14))
            Case Microsoft.VisualBasic.Left(e.Node.Name, 13) = "BillGridEdit:"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FEditableUsers,'') from t_m_ctl_grid Where FTemplateID='" & e.Node.Tag & "' And FGridID=" & Mid(e.Node.Name, 14))
            Case Microsoft.VisualBasic.Left(e.Node.Name, 16) = "BillGridColView:"
                ' Grid-column nodes carry the template ID in Tag part 1 and the field name in part
                ' 2. The grid ID comes from the node name after the 16-character prefix.
                sAble = m_Cnn.GetSingleValue("Select IsNull(FViewableUsers,'') from t_m_ctl_gridcol Where FTemplateID='" & GetSubString(e.Node.Tag, vbTab, 1) & "' And FGridID=" & Mid(e.Node.Name, 17) & " And FFieldName='" & GetSubString(e.Node.Tag, vbTab, 2) & "'")
            Case Microsoft.VisualBasic.Left(e.Node.Name, 16) = "BillGridColEdit:"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FEditableUsers,'') from t_m_ctl_gridcol Where FTemplateID='" & GetSubString(e.Node.Tag, vbTab, 1) & "' And FGridID=" & Mid(e.Node.Name, 17) & " And FFieldName='" & GetSubString(e.Node.Tag, vbTab, 2) & "'")
#End Region
#Region "报表"
            Case e.Node.Name = "ReportView"
                sAble = m_Cnn.GetSingleValue("Select IsNull(FViewableUsers,'') from t_r_main Where FReportID='" & e.Node.Tag & "'")
            Case Microsoft.VisualBasic.Left(e.Node.Name, 14) = "ReportColView:" '报表ID+vbtab&过程返回表名为数字+指定记录字段+列集合编号
                Dim sReportID As String = GetSubString(e.Node.Tag, vbTab, 1) '报表ID
                Dim sComesFrom As String = GetSubString(e.Node.Tag, vbTab, 2)
                ' Tag part 2 selects the source: 0 means SQL query fields matched by FIndex, 1
                ' means stored-procedure column settings, and 2 means user-defined grid columns,
                ' both matched by field name. Any other value leaves sAble unset.
                If sComesFrom = "0" Then
                    sAble = m_Cnn.GetSingleValue("Select IsNull(FViewableUsers,'') from t_r_sql_query_field Where FQueryID='" & sReportID & "' And FIndex=" & Mid(e.Node.Name, 15) & " And FQueryType=0")
                ElseIf sComesFrom = "1" Then
                    '过程的返回表是存储过程返回值，返回表名为基础表名
                    sAble = m_Cnn.GetSingleValue("Select IsNull(FViewableUsers,'') from t_r_sp_colset Where FReportID='" & sReportID & "' And FFieldName='" & Mid(e.Node.Name, 15) & "'")
                ElseIf sComesFrom = "2" Then
                    sAble = m_Cnn.GetSingleValue("Select IsNull(FViewableUsers,'') from t_r_ud_grid_col Where FReportID='" & sReportID & "' And FFieldName='" & Mid(e.Node.Name, 15) & "'")
                End If
#End Region
            Case e.Node.Name = "CustomFunction"
                ' Tag holds the numeric function ID, and Val yields 0 for a non-numeric tag.
                sAble = m_Cnn.GetSingleValue("Select IsNull(FAbleUsers,'') from t_CustomFunctions Where FID=" & Val(e.Node.Tag))
            Case Else
                ' Clearing the marker disables saving and copying for this node.
                tvwModule.Tag = ""
        End Select

        '可用用户
        lstAbleUsers.Clear()
        ' Both boxes are cleared before refilling, so a node with an empty stored list shows empty
        ' boxes.
        lstAbleGroups.Clear()
        If sAble <> "" Then
            ' Part 1 of the stored value is a comma-separated list of user IDs, which goes
            ' directly into the IN (...) clause.
            Dim sUserIDs As String = GetSubString(sAble, ";", 1)
            Dim dt As DataTable
            If sUserIDs <> "" Then
                ' The display name is the login name, followed by the linked employee's name in
                ' brackets when the two differ. For example, user 'ops' linked to employee 'Ops
                ' Lead' shows as 'ops[Ops Lead]'. The left join keeps users with no employee
                ' record.
                dt = m_Cnn.GetDataTable("Select a.FID,FUserName=a.FUserName+case when not e.FName is null and a.FUserName<>e.FName then '['+e.FName+']' else '' end from t_User a left outer join t_Employee e on a.FEmpID=e.FID Where a.FID In (" & sUserIDs & ")" & " Order by a.FID")
                For Each theRow As DataRow In dt.Rows
                    ' Each item keeps its ID as the value, which ListIDs later reads back to
                    ' rebuild the stored list.
                    lstAbleUsers.AddItem(theRow.Item("FUserName"), theRow.Item("FID"))
                Next
                dt.Dispose()
                dt = Nothing
            End If
            ' Part 2 holds the group IDs.
            sUserIDs = GetSubString(sAble, ";", 2)
            If sUserIDs <> "" Then
                ' Groups appear by full name, ordered by FIndex then FID.
                dt = m_Cnn.GetDataTable("Select FID,FFullName from t_UserGroup Where FID In (" & sUserIDs & ")" & " Order By FIndex,FID")
                For Each theRow As DataRow In dt.Rows
                    lstAbleGroups.AddItem(theRow.Item("FFullName"), theRow.Item("FID"))
                Next
                dt.Dispose()
                dt = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' 把授权用户和组（"用户ID,...;组ID,..."）写入所选功能，即 tvwModule_AfterSelect 读取的字段，再重新读出显示。
    ''' </summary>
    Private Sub SaveAbleUsers(ByVal UserIDs As List(Of String), ByVal GroupIDs As List(Of String))
        ' Writes nothing unless this handler recognized the selected node; the check also covers
        ' the case where nothing is selected.
        If tvwModule.Tag <> "set" OrElse tvwModule.SelectedNode Is Nothing Then Exit Sub
        Dim Node As TreeNode = tvwModule.SelectedNode
        ' {0} is filled with the target column, and the list itself is passed as the @Able
        ' parameter.
        Dim sSet As String = " Set {0}=@Able Where "
        Dim sql As String
        Select Case True
            ' Each case uses the same table, column and key as the matching read in
            ' tvwModule_AfterSelect, so whatever is saved is exactly what the reload shows.
            Case Node.Name = "BasicView" : sql = "Update t_ItemClass" & String.Format(sSet, "FViewableUsers") & "FItemClassID='" & Node.Tag & "'"
            Case Node.Name = "BasicAdd" : sql = "Update t_ItemClass" & String.Format(sSet, "FAddableUsers") & "FItemClassID='" & Node.Tag & "'"
            Case Node.Name = "BasicEdit" : sql = "Update t_ItemClass" & String.Format(sSet, "FEditableUsers") & "FItemClassID='" & Node.Tag & "'"
            Case Node.Name = "BasicLogicDel" : sql = "Update t_ItemClass" & String.Format(sSet, "FLogicDelableUsers") & "FItemClassID='" & Node.Tag & "'"
            Case Node.Name = "BasicDelete" : sql = "Update t_ItemClass" & String.Format(sSet, "FDelableUsers") & "FItemClassID='" & Node.Tag & "'"
            Case Node.Name = "BasicCheck" : sql = "Update t_ItemClass" & String.Format(sSet, "FCheckableUsers") & "FItemClassID='" & Node.Tag & "'"
            Case Node.Name = "BasicUnCheck" : sql = "Update t_ItemClass" & String.Format(sSet, "FUnCheckableUsers") & "FItemClassID='" & Node.Tag & "'"
            Case Node.Name = "BasicGroupAdd" : sql = "Update t_ItemClass" & String.Format(sSet, "FGroupAddableUsers") & "FItemClassID='" & Node.Tag & "'"
            Case Node.Name = "BasicGroupEdit" : sql = "Update t_ItemClass" & String.Format(sSet, "FGroupEditableUsers") & "FItemClassID='" & Node.Tag & "'"
            Case Node.Name = "BasicGroupDel" : sql = "Update t_ItemClass" & String.Format(sSet, "FGroupDelableUsers") & "FItemClassID='" & Node.Tag & "'"
            Case Microsoft.VisualBasic.Left(Node.Name, 15) = "BasicFieldView:" : sql = "Update t_ItemPropDesc" & String.Format(sSet, "FViewableUsers") & "FItemClassID='" & Node.Tag & "' And FSQLColumnName='" & Mid(Node.Name, 16) & "'"
            Case Microsoft.VisualBasic.Left(Node.Name, 15) = "BasicFieldEdit:" : sql = "Update t_ItemPropDesc" & String.Format(sSet, "FEditableUsers") & "FItemClassID='" & Node.Tag & "' And FSQLColumnName='" & Mid(Node.Name, 16) & "'"
            Case Microsoft.VisualBasic.Left(Node.Name, 14) = "BasicDataView:" : sql = "Update " & GetSubString(Node.Tag, vbTab, 2) & String.Format(sSet, "FViewableUsers") & "FID=" & Val(Mid(Node.Name, 15))
            Case Microsoft.VisualBasic.Left(Node.Name, 14) = "BasicCommand0:" : sql = "Update t_ItemCommand" & String.Format(sSet, "FDoableUsers") & "FItemClassID='" & Node.Tag & "' And FCommandName='" & Mid(Node.Name, 15) & "' And FForm=0"
            Case Microsoft.VisualBasic.Left(Node.Name, 14) = "BasicCommand1:" : sql = "Update t_ItemCommand" & String.Format(sSet, "FDoableUsers") & "FItemClassID='" & Node.Tag & "' And FCommandName='" & Mid(Node.Name, 15) & "' And FForm=1"
            Case Node.Name = "AssView" : sql = "Update t_SubMesType" & String.Format(sSet, "FViewableUsers") & "FTypeID='" & Node.Tag & "'"
            Case Node.Name = "AssAdd" : sql = "Update t_SubMesType" & String.Format(sSet, "FAddableUsers") & "FTypeID='" & Node.Tag & "'"
            Case Node.Name = "AssEdit" : sql = "Update t_SubMesType" & String.Format(sSet, "FEditableUsers") & "FTypeID='" & Node.Tag & "'"
            Case Node.Name = "AssLogicDel" : sql = "Update t_SubMesType" & String.Format(sSet, "FLogicDelableUsers") & "FTypeID='" & Node.Tag & "'"
            Case Node.Name = "AssDelete" : sql = "Update t_SubMesType" & String.Format(sSet, "FDelableUsers") & "FTypeID='" & Node.Tag & "'"
            Case Node.Name = "BillView" : sql = "Update t_m_form" & String.Format(sSet, "FViewableUsers") & "FTemplateID='" & Node.Tag & "'"
            Case Microsoft.VisualBasic.Left(Node.Name, 12) = "BillCommand:" : sql = "Update t_m_Command" & String.Format(sSet, "FDoableUsers") & "FTemplateID='" & Node.Tag & "' And FCommandName='" & Mid(Node.Name, 13) & "'"
            Case Microsoft.VisualBasic.Left(Node.Name, 11) = "BillButton:" : sql = "Update t_m_ctl_button" & String.Format(sSet, "FDoableUsers") & "FTemplateID='" & Node.Tag & "' And FCommandName='" & Mid(Node.Name, 12) & "'"
            Case Microsoft.VisualBasic.Left(Node.Name, 16) = "BillBaseObjView:" : sql = "Update t_m_ctl_base" & String.Format(sSet, "FViewableUsers") & "FTemplateID='" & Node.Tag & "' And FFieldName='" & Mid(Node.Name, 17) & "'"
            Case Microsoft.VisualBasic.Left(Node.Name, 16) = "BillBaseObjEdit:" : sql = "Update t_m_ctl_base" & String.Format(sSet, "FEditableUsers") & "FTemplateID='" & Node.Tag & "' And FFieldName='" & Mid(Node.Name, 17) & "'"
            Case Microsoft.VisualBasic.Left(Node.Name, 16) = "BillBaseImgView:" : sql = "Update t_m_ctl_image" & String.Format(sSet, "FViewableUsers") & "FTemplateID='" & Node.Tag & "' And FFieldName='" & Mid(Node.Name, 17) & "'"
            Case Microsoft.VisualBasic.Left(Node.Name, 16) = "BillBaseImgEdit:" : sql = "Update t_m_ctl_image" & String.Format(sSet, "FEditableUsers") & "FTemplateID='" & Node.Tag & "' And FFieldName='" & Mid(Node.Name, 17) & "'"
            Case Microsoft.VisualBasic.Left(Node.Name, 13) = "BillGridView:" : sql = "Update t_m_ctl_grid" & String.Format(sSet, "FViewableUsers") & "FTemplateID='" & Node.Tag & "' And FGridID=" & Mid(Node.Name, 14)
            Case Microsoft.VisualBasic.Left(Node.Name, 13) = "BillGridEdit:" : sql = "Update t_m_ctl_grid" & String.Format(sSet, "FEditableUsers") & "FTemplateID='" & Node.Tag & "' And FGridID=" & Mid(Node.Name, 14)
            Case Microsoft.VisualBasic.Left(Node.Name, 16) = "BillGridColView:" : sql = "Update t_m_ctl_gridcol" & String.Format(sSet, "FViewableUsers") & "FTemplateID='" & GetSubString(Node.Tag, vbTab, 1) & "' And FGridID=" & Mid(Node.Name, 17) & " And FFieldName='" & GetSubString(Node.Tag, vbTab, 2) & "'"
            Case Microsoft.VisualBasic.Left(Node.Name, 16) = "BillGridColEdit:" : sql = "Update t_m_ctl_gridcol" & String.Format(sSet, "FEditableUsers") & "FTemplateID='" & GetSubString(Node.Tag, vbTab, 1) & "' And FGridID=" & Mid(Node.Name, 17) & " And FFieldName='" & GetSubString(Node.Tag, vbTab, 2) & "'"
            Case Node.Name = "ReportView" : sql = "Update t_r_main" & String.Format(sSet, "FViewableUsers") & "FReportID='" & Node.Tag & "'"
            Case Microsoft.VisualBasic.Left(Node.Name, 14) = "ReportColView:"
                Dim sReportID As String = GetSubString(Node.Tag, vbTab, 1)
                Select Case GetSubString(Node.Tag, vbTab, 2)
                    Case "0" : sql = "Update t_r_sql_query_field" & String.Format(sSet, "FViewableUsers") & "FQueryID='" & sReportID & "' And FIndex=" & Mid(Node.Name, 15) & " And FQueryType=0"
                    Case "1" : sql = "Update t_r_sp_colset" & String.Format(sSet, "FViewableUsers") & "FReportID='" & sReportID & "' And FFieldName='" & Mid(Node.Name, 15) & "'"
                    Case "2" : sql = "Update t_r_ud_grid_col" & String.Format(sSet, "FViewableUsers") & "FReportID='" & sReportID & "' And FFieldName='" & Mid(Node.Name, 15) & "'"
                    ' An unknown report source writes nothing.
                    Case Else : Exit Sub
                End Select
            Case Node.Name = "CustomFunction" : sql = "Update t_CustomFunctions" & String.Format(sSet, "FAbleUsers") & "FID=" & Val(Node.Tag)
            ' An unrecognized node type writes nothing.
            Case Else : Exit Sub
        End Select
        Dim Paras As New EasyDBConnection.ParameterCollection
        ' Builds 'users;groups'. For example, users 3 and 7 with group 2 give '3,7;2'; no users
        ' with group 2 give ';2'; and two empty lists give ';'.
        Paras.Add("@Able", Join(UserIDs.ToArray(), ",") & ";" & Join(GroupIDs.ToArray(), ","), SqlDbType.NVarChar)
        m_Cnn.Execute(sql, Paras)
        ' Reloads both boxes from the database so they show the saved state. The node is
        ' recognized again, so Tag returns to 'set'.
        tvwModule_AfterSelect(tvwModule, New TreeViewEventArgs(Node))
    End Sub

    ''' <summary>列表中各项的 ID（Value）。</summary>
    Private Function ListIDs(ByVal List As Easy.Win.Input.ListBox) As List(Of String)
        Dim IDs As New List(Of String)
        ' IDs come back in list order, which follows the reload's ORDER BY. This is what lets the
        ' remove buttons drop an entry by SelectedIndex.
        For Index As Integer = 0 To List.ItemCount - 1
            IDs.Add(CStr(List.ItemValue(Index)))
        Next
        Return IDs
    End Function

    '<：授权右边选中的用户或用户组
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ' Tree nodes without a Tag are neither users nor groups and are ignored.
        If tvwUsers.SelectedNode Is Nothing OrElse tvwUsers.SelectedNode.Tag Is Nothing Then Exit Sub
        Dim UserIDs As List(Of String) = ListIDs(lstAbleUsers)
        Dim GroupIDs As List(Of String) = ListIDs(lstAbleGroups)
        Dim sTag As String = tvwUsers.SelectedNode.Tag
        ' A Tag starting with 'U' targets the user list, and any other Tag targets the group list.
        ' IIf returns the list object itself, so adding to IDs changes UserIDs or GroupIDs
        ' directly.
        Dim IDs As List(Of String) = IIf(Microsoft.VisualBasic.Left(sTag, 1) = "U", UserIDs, GroupIDs)
        ' Mid drops the one-letter type prefix, so 'U12' adds '12'. An ID already present is not
        ' added a second time.
        If Not IDs.Contains(Mid(sTag, 2)) Then IDs.Add(Mid(sTag, 2))
        SaveAbleUsers(UserIDs, GroupIDs)
    End Sub

    '<<：授权右边选中节点下的所有用户
    Private Sub btnAddUsers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddUsers.Click
        If tvwUsers.SelectedNode Is Nothing Then Exit Sub
        Dim UserIDs As List(Of String) = ListIDs(lstAbleUsers)
        ' Walks the whole subtree under the selected node, so choosing a folder or group node
        ' authorizes every user beneath it. Group nodes themselves are not added.
        AddNodeUsers(tvwUsers.SelectedNode, UserIDs)
        SaveAbleUsers(UserIDs, ListIDs(lstAbleGroups))
    End Sub

    Private Sub AddNodeUsers(ByVal Node As TreeNode, ByVal UserIDs As List(Of String))
        ' Only nodes whose Tag starts with 'U' contribute. Appending '' makes a missing Tag
        ' compare as an empty string.
        If Microsoft.VisualBasic.Left(Node.Tag & "", 1) = "U" AndAlso Not UserIDs.Contains(Mid(Node.Tag, 2)) Then UserIDs.Add(Mid(Node.Tag, 2))
        ' Children are visited depth-first, so new users are appended in tree order after the IDs
        ' already listed.
        For Each Child As TreeNode In Node.Nodes
            AddNodeUsers(Child, UserIDs)
        Next
    End Sub

    '>：移除选中的授权用户
    Private Sub btnRemoveUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveUser.Click
        If lstAbleUsers.SelectedIndex < 0 Then Exit Sub
        Dim UserIDs As List(Of String) = ListIDs(lstAbleUsers)
        ' Valid because ListIDs returns the IDs in the same order as the list items.
        UserIDs.RemoveAt(lstAbleUsers.SelectedIndex)
        SaveAbleUsers(UserIDs, ListIDs(lstAbleGroups))
    End Sub

    '>>：移除全部授权用户
    Private Sub btnRemoveUsers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveUsers.Click
        ' Keeps the groups and stores an empty user part, for example ';2'.
        SaveAbleUsers(New List(Of String), ListIDs(lstAbleGroups))
    End Sub

    '>：移除选中的授权组
    Private Sub btnRemoveGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveGroup.Click
        If lstAbleGroups.SelectedIndex < 0 Then Exit Sub
        Dim GroupIDs As List(Of String) = ListIDs(lstAbleGroups)
        GroupIDs.RemoveAt(lstAbleGroups.SelectedIndex)
        ' The user list is rebuilt unchanged, so only the selected group is removed.
        SaveAbleUsers(ListIDs(lstAbleUsers), GroupIDs)
    End Sub

    '>>：移除全部授权组
    Private Sub btnRemoveGroups_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveGroups.Click
        ' Keeps the users and stores an empty group part, for example '3,7;'.
        SaveAbleUsers(ListIDs(lstAbleUsers), New List(Of String))
    End Sub

    '复制当前功能的授权用户及组
    Private Sub cmdCopySetUsers_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCopySetUsers.Click
        ' Copying is ignored unless the current node was recognized, so nothing stale is copied
        ' from an unknown node.
        If tvwModule.Tag <> "set" Then Exit Sub
        CopySetUsers = CopyList(lstAbleUsers)
        CopySetGroups = CopyList(lstAbleGroups)
    End Sub

    Private Function CopyList(ByVal List As Easy.Win.Input.ListBox) As Stru_User()
        ' An empty list declares Result(-1), a zero-length array. A copied empty list is therefore
        ' not Nothing and can still be pasted to clear a node's authorizations.
        Dim Result(List.ItemCount - 1) As Stru_User
        For Index As Integer = 0 To List.ItemCount - 1
            Result(Index).ID = List.ItemValue(Index)
            Result(Index).Name = List.Item(Index)
        Next
        Return Result
    End Function

    '把复制的授权用户及组粘贴到当前功能
    Private Sub cmdPasteSetUsers_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPasteSetUsers.Click
        ' Paste does nothing until something has been copied. Whether the target node is
        ' recognized is checked inside SaveAbleUsers.
        If CopySetUsers Is Nothing OrElse CopySetGroups Is Nothing Then Exit Sub
        ' Only the IDs are written; the copied display names are dropped, and the boxes are
        ' refilled from the database instead.
        SaveAbleUsers(CopySetUsers.Select(Function(u) CStr(u.ID)).ToList(), CopySetGroups.Select(Function(g) CStr(g.ID)).ToList())
    End Sub
#End Region

End Class
