Imports C1.Win.C1FlexGrid
Imports Easy.Win.EasyGrid

''' <summary>
''' The form's load, save and the handlers of its check boxes, group trees and base grid. The rights are the viewer
''' lists of the tables ("F…Users": user IDs, ';', group IDs); each cell shows Checked/Unchecked for ID itself and
''' TSGrayed where the right comes from a group (Type 1) or a parent group (Type 2), which is then left as it is.
''' </summary>
Partial Friend Class FrmFunctionSet
    Inherits System.Windows.Forms.Form

    '基础资料的权限列，列名加前后缀即 t_ItemClass 的字段名，例如 Viewable 对应 FViewableUsers
    Private ReadOnly BaseRightCols() As String = {"Viewable", "Addable", "Editable", "Delable", "LogicDelable", "Checkable", "UnCheckable", "GroupAddable", "GroupEditable", "GroupDelable"}
    '基础资料的全部复选列（不含"全部"）
    Private ReadOnly BaseCheckCols() As String = {"Viewable", "Addable", "Editable", "Delable", "LogicDelable", "Checkable", "UnCheckable", "GroupAddable", "GroupEditable", "GroupDelable", "PropViewable", "PropEditable"}
    ''' <summary>
    ''' Holds the class rows loaded by LoadBaseGrid. SaveBasePower looks up a class's FDataStyle and
    ''' table names here to save its record-view tree.
    ''' </summary>
    Private dtbBaseClass As DataTable

#Region "窗体事件"
    Private Sub FrmFunctionSet_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        SetFormLanguage("User.frmFunctionSet", LanguageName, Me)
        SetSkin(Me, ModSkin.Skin)

        ' The caller sets only ID and Type; the caption names that user or group.
        If Type = 1 Then
            Name = ModMain.IsNullValue(ModMain.GetValue(m_Cnn, "Select FUserName from t_User Where FID=@p0", ID))
            Me.Text = "授权-用户[" & Name & "]"
        Else
            Name = ModMain.IsNullValue(ModMain.GetValue(m_Cnn, "Select FGroupName from t_UserGroup Where FID=@p0", ID))
            Me.Text = "授权-用户组[" & Name & "]"
        End If

        ' Function codes are shown, copied, exported and imported only where custom rights may be edited.
        btnCopyFunctionID.Visible = EnabledEditCustomPower
        btnCustomPowerExport.Visible = EnabledEditCustomPower
        btnCustomPowerImport.Visible = EnabledEditCustomPower

        ' The scroll handler keeps an open record-view tree under its row.
        flexgrid = flxgrdBase.FlexGrid

        ' The first tab is open from the start; the others load when they are first selected.
        LoadBaseGrid()
    End Sub

    ''' <summary>
    ''' Fills the base grid with one node row for each protected class in FIndex order, each
    ''' followed by its protected property rows. SetPowerCheck sets every right cell from its list,
    ''' and SetBaseAllable then derives the "全部" column from the finished rows.
    ''' </summary>
    Private Sub LoadBaseGrid()
        Dim rsProp As DataTable
        Dim drClass As DataRow
        Dim drProp As DataRow
        Dim ColName As String
        Dim i As Integer

        ' Only classes with FProtect=1 appear. The F…Users lists read here seed the check states.
        dtbBaseClass = m_Cnn.GetDataTable("Select FItemClassID,FName,FDataStyle,FSQLTableName,FGroupTableName,FCheckActive,FGroupAloneProtect,FRecordViewProtect" & _
            ",FViewableUsers,FAddableUsers,FEditableUsers,FDelableUsers,FLogicDelableUsers,FCheckableUsers,FUnCheckableUsers,FGroupAddableUsers,FGroupEditableUsers,FGroupDelableUsers " & _
            "from t_ItemClass Where FProtect=1 Order by FIndex")
        ' The property rows of all classes are read at once and picked per class with
        ' DataTable.Select below.
        rsProp = m_Cnn.GetDataTable("Select FItemClassID,FIndex,FName,FSQLColumnName,FViewableUsers,FEditableUsers from t_ItemPropDesc Where FProtect=1")

        With flxgrdBase.FlexGrid
            ' Redraw stays off while rows are added and comes back on once the grid is complete.
            .Redraw = False
            ' The outline is drawn in the name column: a class row is a node, its protected properties are its rows.
            .Tree.Column = .Cols("FName").Index
            For Each drClass In dtbBaseClass.Rows
                ' The leading tab leaves the first column empty; the class ID and name fill the
                ' next two.
                .AddItem(ControlChars.Tab & drClass("FItemClassID") & ControlChars.Tab & drClass("FName"))
                i = .Rows.Count - 1
                ' A skipped right column keeps no check box in this row, so neither the save nor
                ' the "全部" check ever sees it.
                For Each ColName In BaseRightCols
                    ' Approval rights exist only for classes that are approved, group rights only where groups are
                    ' protected on their own; those cells get no check box.
                    If (ColName = "Checkable" OrElse ColName = "UnCheckable") AndAlso Not IsTrue(drClass("FCheckActive")) Then Continue For
                    If Strings.Left(ColName, 5) = "Group" AndAlso Not IsTrue(drClass("FGroupAloneProtect")) Then Continue For
                    ' The field name is built from the column name; for example, GroupDelable
                    ' reads FGroupDelableUsers of this class row.
                    SetPowerCheck(flxgrdBase.FlexGrid, i, ColName, drClass("F" & ColName & "Users"))
                Next
                ' The image marks the cell whose click opens the record-view tree (flxgrdBase_Click).
                If Val(drClass("FRecordViewProtect") & "") > 0 Then
                    ' A DBNull FRecordViewProtect becomes "" through the & "", and Val reads that
                    ' as 0, so such a class gets no image.
                    .SetCellImage(i, .Cols("RecordViewPowerSet").Index, ImageListBasicNode.Images(0))
                End If
                ' Marking the row as a node makes it a collapsible class header. SaveBasePower and
                ' SetBaseAllable also use this mark to tell class rows from property rows.
                .Rows(i).IsNode = True

                ' The class ID is quoted with doubled quotes for DataTable.Select, and its
                ' property rows come in FIndex order.
                For Each drProp In rsProp.Select("FItemClassID='" & Replace(drClass("FItemClassID"), "'", "''") & "'", "FIndex")
                    .AddItem(ControlChars.Tab & drClass("FItemClassID") & ControlChars.Tab & "属性-" & drProp("FName"))
                    ' The column name stays in the row so SaveBasePower can find the
                    ' t_ItemPropDesc record again.
                    .SetData(.Rows.Count - 1, .Cols("FSQLColumnName").Index, drProp("FSQLColumnName"))
                    SetPowerCheck(flxgrdBase.FlexGrid, .Rows.Count - 1, "PropViewable", drProp("FViewableUsers"))
                    SetPowerCheck(flxgrdBase.FlexGrid, .Rows.Count - 1, "PropEditable", drProp("FEditableUsers"))
                Next
            Next
            .Redraw = True
        End With
        rsProp.Dispose()
        rsProp = Nothing
        ' Runs once the rows exist, because it reads their check states.
        SetBaseAllable()
    End Sub

    Private Function IsTrue(ByVal Value As Object) As Boolean
        ' DBNull counts as false instead of making CBool throw.
        Return Not IsDBNull(Value) AndAlso CBool(Value)
    End Function

    '与其它页相同的规则：组（或上级组）所有的权限为灰色，否则按 ID 本身是否在列表中
    Private Sub SetPowerCheck(ByVal Grid As C1FlexGrid, ByVal Row As Integer, ByVal ColName As String, ByVal List As Object)
        If (Type = 1 AndAlso GroupIdIsInList(List, ID, Nothing)) OrElse (Type = 2 AndAlso ParentGroupIDsInList(List, ID)) Then
            ' The gray state is what CellChecked and SetBaseColChecked leave alone, so such a cell
            ' is never saved.
            Grid.SetCellCheck(Row, Grid.Cols(ColName).Index, CheckEnum.TSGrayed)
        Else
            Grid.SetCellCheck(Row, Grid.Cols(ColName).Index, IIf(IDIsInList(List, ID, Type), CheckEnum.Checked, CheckEnum.Unchecked))
        End If
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' All four saves share one transaction. A failure in any tab rolls back the changes of
        ' every tab and leaves the form open for another try.
        m_Cnn.BeginTrans()
        Try
            ' The base tab is filled at load, so it is always saved.
            SaveBasePower()
            ' A tab that was never opened was not loaded, so it has nothing to save.
            If tbpBill.Tag = "Loaded" Then SaveBillPower()
            If tbpReport.Tag = "Loaded" Then SaveReportPower()
            ' Custom rights are saved from the root node of tvwExtendPower downward.
            If tbpCustom.Tag = "Loaded" Then SaveCustomPower(tvwExtendPower.Nodes(0))
            m_Cnn.CommitTrans()
        Catch ex As Exception
            If m_Cnn.TransBegined Then m_Cnn.RollbackTrans()
            MsgBox("保存权限失败，信息：" & ex.Message, MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End Try
        ' Only a completed commit closes the form with OK.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
#End Region

#Region "保存"
    ''' <summary>
    ''' Puts ID into (Checked) or takes it out of the list in FieldName of the row that Where (values @p0, @p1, …)
    ''' finds; a list that already says so is not written.
    ''' </summary>
    Private Sub SaveUserList(ByVal TableName As String, ByVal FieldName As String, ByVal Where As String, ByVal Checked As Boolean, ByVal ParamArray Keys() As Object)
        ' Keys are bound in order as @p0, @p1 and so on. For example, Where "FTemplateID=@p0 And
        ' FFieldName=@p1" with Keys ("T1", "FQty") selects that template's FQty row.
        Dim List As String = ModMain.IsNullValue(ModMain.GetValue(m_Cnn, "Select " & FieldName & " from " & TableName & " Where " & Where, Keys))
        ' Nothing is written when the list already agrees with the cell, so untouched cells cost
        ' no update.
        If IDIsInList(List, ID, Type) = Checked Then Exit Sub
        Dim Paras As New EasyDBConnection.ParameterCollection
        Paras.Add("@List", BuildUserList(List, ID, Type, Checked), System.Data.SqlDbType.NVarChar)
        For i As Integer = 0 To Keys.Length - 1
            ' Strings bind as NVarChar and everything else as Int, which is why callers pass
            ' numeric keys through CInt.
            Paras.Add("@p" & i, Keys(i), IIf(TypeOf Keys(i) Is String, System.Data.SqlDbType.NVarChar, System.Data.SqlDbType.Int))
        Next
        m_Cnn.Execute("Update " & TableName & " Set " & FieldName & "=@List Where " & Where, Paras)
    End Sub

    '单元格的勾选：Checked/Unchecked 保存，灰色（来自组）和无复选框的不动
    Private Function CellChecked(ByVal Grid As C1FlexGrid, ByVal Row As Integer, ByVal ColName As String, ByRef Checked As Boolean) As Boolean
        ' A plain box returns True with Checked set. A gray (inherited) cell or a cell without a
        ' box returns False, and the caller skips it.
        Select Case Grid.GetCellCheck(Row, Grid.Cols(ColName).Index)
            Case CheckEnum.Checked
                Checked = True
                Return True
            Case CheckEnum.Unchecked
                Checked = False
                Return True
        End Select
        Return False
    End Function

    Private Sub SaveBasePower()
        Dim r As Integer
        Dim ColName As String
        Dim ClassID As String
        Dim Checked As Boolean
        Dim drClass As DataRow
        With flxgrdBase.FlexGrid
            ' Node rows are classes and carry the class rights. The other rows are property rows,
            ' keyed by their own class ID and column name.
            For r = .Rows.Fixed To .Rows.Count - 1
                ' Appending "" turns an empty cell into "".
                ClassID = .GetData(r, .Cols("FID").Index) & ""
                If .Rows(r).IsNode Then
                    For Each ColName In BaseRightCols
                        If CellChecked(flxgrdBase.FlexGrid, r, ColName, Checked) Then
                            ' For example, an Addable cell that is now Unchecked takes ID out of
                            ' that class's FAddableUsers.
                            SaveUserList("t_ItemClass", "F" & ColName & "Users", "FItemClassID=@p0", Checked, ClassID)
                        End If
                    Next
                    ' The record-view tree exists once its cell was opened (build_tvwBasicNode keeps it in the row).
                    If TypeOf .Rows(r).UserData Is TreeView Then
                        ' The class row is found because every node row of the grid came from
                        ' dtbBaseClass.
                        drClass = dtbBaseClass.Select("FItemClassID='" & Replace(ClassID, "'", "''") & "'")(0)
                        ' Groups are in the group table for data style 0; otherwise the records form the tree themselves.
                        SaveBasicNodePower(IIf(Val(drClass("FDataStyle") & "") = 0, drClass("FGroupTableName") & "", drClass("FSQLTableName") & ""), _
                                           drClass("FSQLTableName") & "", CType(.Rows(r).UserData, TreeView).Nodes(0))
                    End If
                Else
                    If CellChecked(flxgrdBase.FlexGrid, r, "PropViewable", Checked) Then
                        ' A property is found in t_ItemPropDesc by its class ID and column name.
                        SaveUserList("t_ItemPropDesc", "FViewableUsers", "FItemClassID=@p0 And FSQLColumnName=@p1", Checked, ClassID, .GetData(r, .Cols("FSQLColumnName").Index) & "")
                    End If
                    If CellChecked(flxgrdBase.FlexGrid, r, "PropEditable", Checked) Then
                        SaveUserList("t_ItemPropDesc", "FEditableUsers", "FItemClassID=@p0 And FSQLColumnName=@p1", Checked, ClassID, .GetData(r, .Cols("FSQLColumnName").Index) & "")
                    End If
                End If
            Next
        End With
    End Sub

    Private Sub SaveBillPower()
        Dim r As Integer
        Dim TemplateID, Key, Desc As String
        Dim Checked As Boolean
        With flxgrdBill.FlexGrid
            For r = .Rows.Fixed To .Rows.Count - 1
                ' There are three kinds of rows. A command row has FCommandName set, a template
                ' row has neither a command nor a field name, and an item row has a field name.
                TemplateID = .GetData(r, .Cols("FTemplateID").Index) & ""
                Key = .GetData(r, .Cols("FCommandName").Index) & ""
                If Key <> "" Then
                    ' "1-" marks a menu command, "2-" a toolbar button (see TabControl1_SelectedIndexChanged).
                    If CellChecked(flxgrdBill.FlexGrid, r, "Doable", Checked) Then
                        ' Mid(Key, 3) drops the two-character prefix, so "2-Save" saves the button
                        ' Save in t_m_ctl_button.
                        SaveUserList(IIf(Strings.Left(Key, 2) = "1-", "t_m_Command", "t_m_ctl_button"), "FDoableUsers", "FTemplateID=@p0 And FCommandName=@p1", Checked, TemplateID, Mid(Key, 3))
                    End If
                    ' A command row has no other check to save.
                    Continue For
                End If
                Key = .GetData(r, .Cols("FFieldName").Index) & ""
                If Key = "" Then
                    If CellChecked(flxgrdBill.FlexGrid, r, "Viewable", Checked) Then
                        ' A template row holds the form's own view right in t_m_form.
                        SaveUserList("t_m_form", "FViewableUsers", "FTemplateID=@p0", Checked, TemplateID)
                    End If
                    Continue For
                End If
                ' The item rows differ only by the caption's prefix: 表外 base control, 图像 image, 表格N grid, 表列 grid
                ' column (whose key is "grid id, space, field name").
                Desc = Trim(.GetData(r, .Cols("FFieldDesc").Index) & "")
                For Each ColName As String In New String() {"FieldViewable", "FieldEditable"}
                    ' Each of the two field columns is saved separately, so viewing and editing
                    ' can differ.
                    If Not CellChecked(flxgrdBill.FlexGrid, r, ColName, Checked) Then Continue For
                    Dim FieldName As String = IIf(ColName = "FieldViewable", "FViewableUsers", "FEditableUsers")
                    Select Case True
                        Case Strings.Left(Desc, 3) = "表外-"
                            SaveUserList("t_m_ctl_base", FieldName, "FTemplateID=@p0 And FFieldName=@p1", Checked, TemplateID, Key)
                        Case Strings.Left(Desc, 3) = "图像-"
                            SaveUserList("t_m_ctl_image", FieldName, "FTemplateID=@p0 And FFieldName=@p1", Checked, TemplateID, Key)
                        Case Strings.Left(Desc, 3) = "表列-"
                            ' The key "2 FQty" gives FGridID 2, because Val stops at the space,
                            ' and FFieldName "FQty" after it.
                            SaveUserList("t_m_ctl_gridcol", FieldName, "FTemplateID=@p0 And FGridID=@p1 And FFieldName=@p2", Checked, TemplateID, CInt(Val(Key)), Mid(Key, InStr(Key, " ") + 1))
                        ' Compared on two characters because the grid number follows 表格 directly.
                        ' A caption that matches no prefix saves nothing.
                        Case Strings.Left(Desc, 2) = "表格"
                            ' A grid row is keyed by its number alone, so "2" gives FGridID 2.
                            SaveUserList("t_m_ctl_grid", FieldName, "FTemplateID=@p0 And FGridID=@p1", Checked, TemplateID, CInt(Val(Key)))
                    End Select
                Next
            Next
        End With
    End Sub

    Private Sub SaveReportPower()
        Dim r As Integer
        Dim ReportID, FieldName As String
        Dim Checked As Boolean
        With flxgrdReport.FlexGrid
            For r = .Rows.Fixed To .Rows.Count - 1
                ReportID = .GetData(r, .Cols("FReportID").Index) & ""
                FieldName = .GetData(r, .Cols("FFieldName").Index) & ""
                ' A row without a field name stands for the report itself.
                If FieldName = "" Then
                    If CellChecked(flxgrdReport.FlexGrid, r, "Viewable", Checked) Then
                        SaveUserList("t_r_main", "FViewableUsers", "FReportID=@p0", Checked, ReportID)
                    End If
                ElseIf CellChecked(flxgrdReport.FlexGrid, r, "FieldViewable", Checked) Then
                    ' The column's table depends on the report's style, as when the rows were loaded; style 0 keys by
                    ' the column's index.
                    Select Case Val(ModMain.IsNullValue(ModMain.GetValue(m_Cnn, "Select FReportStyle from t_r_main Where FReportID=@p0", ReportID)))
                        ' The style is read again for every checked column row. For example, style
                        ' 0 with field name "3" updates the row with FQueryID equal to the report,
                        ' FIndex 3 and FQueryType 0. Any other style saves nothing.
                        Case 0
                            SaveUserList("t_r_sql_query_field", "FViewableUsers", "FQueryID=@p0 And FIndex=@p1 And FQueryType=0", Checked, ReportID, CInt(Val(FieldName)))
                        Case 1
                            SaveUserList("t_r_sp_colset", "FViewableUsers", "FReportID=@p0 And FFieldName=@p1", Checked, ReportID, FieldName)
                        Case 2
                            SaveUserList("t_r_ud_grid_col", "FViewableUsers", "FReportID=@p0 And FFieldName=@p1", Checked, ReportID, FieldName)
                    End Select
                End If
            Next
        End With
    End Sub

    '其它权限：功能节点（图标 2），SteelBlue 的来自组，不动
    Private Sub SaveCustomPower(ByVal Node As TreeNode)
        Dim ChildNode As TreeNode
        ' Group nodes are not saved themselves; the walk passes through them down to the function
        ' nodes.
        For Each ChildNode In Node.Nodes
            If ChildNode.ImageIndex = 2 Then
                If Not ChildNode.ForeColor.Equals(Color.SteelBlue) Then
                    ' The Tag goes through Val and CInt, so a Tag of "15" binds as Int 15.
                    SaveUserList("t_CustomFunctions", "FAbleUsers", "FID=@p0", ChildNode.Checked, CInt(Val(ChildNode.Tag)))
                End If
            Else
                SaveCustomPower(ChildNode)
            End If
        Next
    End Sub
#End Region

#Region "基础资料全选"
    '把一列的复选框全部勾上或取消，灰色（来自组）的不动
    Private Sub SetBaseColChecked(ByVal ColName As String, ByVal Checked As Boolean)
        ' Gray cells and cells without a box keep their state, and the "全部" column is recomputed
        ' afterward.
        Dim r As Integer
        With flxgrdBase.FlexGrid
            For r = .Rows.Fixed To .Rows.Count - 1
                Select Case .GetCellCheck(r, .Cols(ColName).Index)
                    Case CheckEnum.Checked, CheckEnum.Unchecked
                        .SetCellCheck(r, .Cols(ColName).Index, IIf(Checked, CheckEnum.Checked, CheckEnum.Unchecked))
                End Select
            Next
        End With
        SetBaseAllable()
    End Sub

    '类别行的"全部"：该类别行及其属性行都没有未勾选的权限时勾上
    Private Sub SetBaseAllable()
        Dim r As Integer
        Dim NodeRow As Integer = -1
        Dim bAllable As Boolean
        Dim ColName As String
        With flxgrdBase.FlexGrid
            ' The loop runs one row past the end so the last class is also written. With a class
            ' at r1, its property at r2 and a class at r3, reaching r3 stores r1's result from
            ' rows r1 to r2, and r = Rows.Count stores r3's result. Only an Unchecked cell clears
            ' the flag, so gray cells and cells without a box count as granted.
            For r = .Rows.Fixed To .Rows.Count
                If r = .Rows.Count OrElse .Rows(r).IsNode Then
                    If NodeRow >= 0 Then .SetCellCheck(NodeRow, .Cols("Allable").Index, IIf(bAllable, CheckEnum.Checked, CheckEnum.Unchecked))
                    If r = .Rows.Count Then Exit For
                    NodeRow = r
                    bAllable = True
                End If
                For Each ColName In BaseCheckCols
                    If .GetCellCheck(r, .Cols(ColName).Index) = CheckEnum.Unchecked Then bAllable = False
                Next
            Next
        End With
    End Sub

    Private Sub chkBaseAllable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBaseAllable.CheckedChanged
        ' Each column call recomputes "全部", so the whole grid is scanned once per column, twelve
        ' times in all.
        For Each ColName As String In BaseCheckCols
            SetBaseColChecked(ColName, chkBaseAllable.Checked)
        Next
    End Sub

    Private Sub chkBaseAllViewable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBaseAllViewable.CheckedChanged
        SetBaseColChecked("Viewable", chkBaseAllViewable.Checked)
    End Sub

    Private Sub chkBaseAllAddable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBaseAllAddable.CheckedChanged
        SetBaseColChecked("Addable", chkBaseAllAddable.Checked)
    End Sub

    Private Sub chkBaseAllEditable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBaseAllEditable.CheckedChanged
        SetBaseColChecked("Editable", chkBaseAllEditable.Checked)
    End Sub

    Private Sub chkBaseAllDelable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBaseAllDelable.CheckedChanged
        SetBaseColChecked("Delable", chkBaseAllDelable.Checked)
    End Sub

    Private Sub chkBaseAllLogicDelable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBaseAllLogicDelable.CheckedChanged
        SetBaseColChecked("LogicDelable", chkBaseAllLogicDelable.Checked)
    End Sub

    Private Sub chkGroupAllAddable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGroupAllAddable.CheckedChanged
        SetBaseColChecked("GroupAddable", chkGroupAllAddable.Checked)
    End Sub

    Private Sub chkGroupAllEditable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGroupAllEditable.CheckedChanged
        SetBaseColChecked("GroupEditable", chkGroupAllEditable.Checked)
    End Sub

    Private Sub chkGroupAllDelable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGroupAllDelable.CheckedChanged
        SetBaseColChecked("GroupDelable", chkGroupAllDelable.Checked)
    End Sub

    Private Sub chkBasePropAllViewable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBasePropAllViewable.CheckedChanged
        SetBaseColChecked("PropViewable", chkBasePropAllViewable.Checked)
    End Sub

    Private Sub chkBasePropAllEditable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBasePropAllEditable.CheckedChanged
        SetBaseColChecked("PropEditable", chkBasePropAllEditable.Checked)
    End Sub

    Private Sub flxgrdBase_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles flxgrdBase.DoubleClick
        With flxgrdBase.FlexGrid
            ' The row check skips the header rows and the case where no row is selected.
            If .Row >= .Rows.Fixed AndAlso .Rows(.Row).IsNode Then
                .Rows(.Row).Node.Expanded = Not .Rows(.Row).Node.Expanded
            End If
        End With
    End Sub
#End Region

#Region "单据、报表分组树"
    ''' <summary>
    ''' Replaces a group node's empty child by its subgroups of t_menu_tvw_group (FClass Bill or Report). A node's
    ''' Tag is "FID|FNodeKey" ("All" for the root, so Val gives parent 0); subgroups come before the nodes already there.
    ''' </summary>
    Private Sub LoadGroupNodes(ByVal Node As TreeNode, ByVal GroupClass As String)
        Dim dtbGroup As DataTable
        Dim drGroup As DataRow
        Dim ChildNode As TreeNode
        Dim i As Integer
        ' An empty-text first child is the placeholder of an unloaded node. Once it has been
        ' replaced, later expansions return here at once.
        If Node.Nodes.Count = 0 OrElse Node.Nodes(0).Text <> "" Then Exit Sub
        Node.Nodes(0).Remove()
        ' The whole group table is read on each first expansion and filtered in memory by class
        ' and parent.
        dtbGroup = m_Cnn.GetDataTable("Select FClass,FID,FName,FNodeKey,IsNull(FParentID,0) as FParentID from t_menu_tvw_group Order by FCode")
        ' CInt(Val(Tag)) takes the FID before "|". For example, "12|0012" gives 12, and "All"
        ' gives 0, the root level.
        For Each drGroup In dtbGroup.Select("FClass='" & GroupClass & "' And FParentID=" & CInt(Val(Node.Tag)))
            ' Inserting at i keeps the subgroups in FCode order ahead of any nodes already there.
            ChildNode = Node.Nodes.Insert(i, drGroup("FName") & "")
            i = i + 1
            ChildNode.Tag = drGroup("FID") & "|" & drGroup("FNodeKey")
            ChildNode.ImageIndex = 1
            ChildNode.SelectedImageIndex = 2
            ' A subgroup that has subgroups of its own gets a placeholder child so that it can be
            ' expanded.
            If dtbGroup.Select("FClass='" & GroupClass & "' And FParentID=" & drGroup("FID")).Length > 0 Then ChildNode.Nodes.Add("")
        Next
        dtbGroup.Dispose()
        dtbGroup = Nothing
    End Sub

    '只显示所选分组（含下级组，其 FNodeKey 以本组的开头）的行；"全部"显示所有行
    Private Sub ShowGroupRows(ByVal Grid As C1FlexGrid, ByVal Node As TreeNode)
        Dim r As Integer
        ' NodeKey is the FNodeKey part of the Tag.
        Dim NodeKey As String = EasyFC.GetSubString(CStr(Node.Tag), "|", 2)
        With Grid
            For r = .Rows.Fixed To .Rows.Count - 1
                ' A row shows when its FNodeKey starts with NodeKey. For Tag "12|0012", "001203"
                ' shows and "0013" does not. An empty NodeKey on a non-root node hides every row.
                .Rows(r).Visible = (CStr(Node.Tag) = "All" OrElse (NodeKey <> "" AndAlso Strings.Left(.GetData(r, .Cols("FNodeKey").Index) & "", Len(NodeKey)) = NodeKey))
            Next
        End With
    End Sub

    Private Sub tvwBillGroup_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwBillGroup.AfterExpand
        ' The class string must match FClass in t_menu_tvw_group: "Bill" here and "Report" for the
        ' report tree.
        LoadGroupNodes(e.Node, "Bill")
    End Sub

    Private Sub tvwBillGroup_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwBillGroup.AfterSelect
        ' A node without a Tag leaves the grid as it is.
        If e.Node.Tag Is Nothing Then Exit Sub
        ' Selecting a group limits flxgrdBill to the rows of that group and its subgroups.
        ShowGroupRows(flxgrdBill.FlexGrid, e.Node)
    End Sub

    Private Sub tvwReportGroup_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwReportGroup.AfterExpand
        LoadGroupNodes(e.Node, "Report")
    End Sub

    Private Sub tvwReportGroup_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwReportGroup.AfterSelect
        If e.Node.Tag Is Nothing Then Exit Sub
        ' Applies the same filter to the report grid.
        ShowGroupRows(flxgrdReport.FlexGrid, e.Node)
    End Sub
#End Region

End Class
