Imports System.Data.OleDb
Imports C1.Win.C1FlexGrid.Design.C1FlexGridDesigner
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyReport
Imports Easy.Win.DB

Partial Public Class frmBasicItemPublicSel
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the grid's columns and SQL for the node just selected, then loads the rows. The
    ''' root node lists detail items of every permitted class from t_Item. Any other node lists one
    ''' class, from its own table, either in a short six-column layout or with one column per
    ''' property description. Columns and filters are rebuilt only when CurGridID changes, so
    ''' reselecting within the same class reuses the form-level SourceString. TreeView1.Tag steers
    ''' loading: while it is empty, only a located record or an empty result is fetched; once it is
    ''' "1" or "2", the real query runs.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        Dim SubSQL As String
        Dim FromSQL As String
        Dim Where1 As String
        Dim dr As DataRow
        Dim MyDataTable As DataTable
        Dim BasicOnRetrieveData As EventHandler.BasicOnRetrieveDataEventArgs
        Dim AttachFilter As String
        Dim FieldCounter As Integer
        Dim MySQLString As String
        Dim drCmd As DataRow
        Dim BasicManagerFormInsertCommand As EventHandler.BasicManagerFormInsertCommandEventArgs
        Dim myDataTable1 As DataTable
        Dim gotoposClass As String
        Dim AttachWhere As String
        Dim TempStr As String
        Dim PosDot As Integer
        Dim vbool As Integer
        Dim varObj, varObj1, varObj2 As Object
        Dim RecordViewProtect As Short
        Dim FieldName, TempFieldName As String

        ' The status text is painted at once so it shows during a slow rebuild. Redraw stays off
        ' until the end of this handler, so the column changes below are not drawn one by one.
        stbState.Text = ModMain.EasyUser.GetLanguageText("Basic.frmBasicItemPublicSel.StatusBar.stbState1", "正在刷新数据") & "..." ' "正在刷新数据..."
        StatusStrip1.Refresh()
        Grid.Redraw = False
        Grid.Styles.Highlight.ForeColor = Color.Black
        ' At the root node the list spans all classes. Edit, delete and disable therefore read
        ' each row's own FItemClassID from the grid.
        If e.Node.Parent Is Nothing Then
            lblLeft.Text = ModMain.EasyUser.GetLanguageText("Basic.frmBasicItemManager.String1", "基础资料") ' "基础资料"
            With Grid
                ' The layout and its filters are rebuilt only when arriving from a different
                ' layout. Staying on the root node keeps the columns and the SourceString built on
                ' an earlier visit.
                If CurGridID <> "EasyBase-t_Item" Then
                    ' Filters and order set for another layout are cleared so they cannot leak
                    ' into this one. RemoveUDFCommand is called here as well as in the class
                    ' branch.
                    AttachFilterSQL = ""
                    AttachFilterDesc = ""
                    AttachOrderBy = ""
                    FilterParameters = Nothing
                    RemoveUDFCommand()
                    .Cols.Clear()
                    .ShowFooter = False
                    ' FItemClassID and FID are hidden but must exist. The edit, delete, disable
                    ' and enable handlers read both from the current row.
                    With .Cols.Add
                        .Caption = "基础资料代码"
                        .FieldName = "FItemClassID"
                        .Visible = False
                        .Visible2 = False
                    End With
                    With .Cols.Add
                        .Caption = "内码" ' "内码"
                        .FieldName = "FID"
                        .FieldType = Easy.Win.EasyGrid.Column.FieldTypeEnum.Numeric
                        .Visible = False
                        .Visible2 = False
                    End With
                    With .Cols.Add
                        .Caption = "上级组" ' "上级组"
                        .FieldName = "FParentName"
                    End With
                    With .Cols.Add
                        .Caption = "代码" ' "代码"
                        .FieldName = "FCode"
                    End With
                    With .Cols.Add
                        .Caption = "名称" ' "名称"
                        .FieldName = "FName"
                    End With
                    With .Cols.Add
                        .Caption = "禁用" ' "禁用"
                        .FieldName = "FDisabled"
                        .FieldType = EasyGrid.Column.FieldTypeEnum.[Boolean]
                        .TextAlign = EasyGrid.Column.AlignEnum.Center
                    End With
                    ' The disable and enable handlers reload a row through UpdateTableName &
                    ' ".FID", so the name must match the table the FID column comes from.
                    .UpdateTableName = "t_Item"
                    ' Each option is on unless the stored local value reads as a number other than
                    ' 1. The default passed is 1, so an unset option counts as on.
                    ShowDisabledPubSimple = IIf(Val(ModMain.EasyUser.ReadLocalValue("EasyBase-ShowDisabledPubSimple", 1)) = 1, True, False)
                    ShowNodeDataFullPathPubSimple = IIf(Val(ModMain.EasyUser.ReadLocalValue("EasyBase-ShowNodeDataFullPathPubSimple", 1)) = 1, True, False)
                    ' With the full-path option on, the parent column shows the group's FFullName
                    ' instead of its FName.
                    If ShowNodeDataFullPathPubSimple Then
                        SourceString = "select t_Item.FItemClassID,t_Item.FID,t_ItemGroup.FFullName as FParentName,t_Item.FCode,t_Item.FName,t_Item.FDisabled From t_Item left outer join t_Item t_ItemGroup on t_Item.FParentID=t_ItemGroup.FID left outer join t_ItemClass on t_Item.FItemClassID=t_ItemClass.FItemClassID Where t_Item.FDetail=1"
                    Else
                        SourceString = "select t_Item.FItemClassID,t_Item.FID,t_ItemGroup.FName as FParentName,t_Item.FCode,t_Item.FName,t_Item.FDisabled From t_Item left outer join t_Item t_ItemGroup on t_Item.FParentID=t_ItemGroup.FID left outer join t_ItemClass on t_Item.FItemClassID=t_ItemClass.FItemClassID Where t_Item.FDetail=1"
                    End If
                    ' The base query already ends in a Where clause, so the fixed filter and the
                    ' disabled filter are joined with And.
                    SourceString = SourceString & IIf(FixedAttachFilter <> "", " And " & FixedAttachFilter, "")
                    If ShowDisabledPubSimple = False Then
                        SourceString = SourceString & " And t_Item.FDisabled=0"
                    End If
                    ' ItemFilter is placed inside the In list exactly as given, so it must already
                    ' be a valid SQL value list.
                    MyDataTable = CnnMain.GetDataTable("Select FItemClassID,FRecordViewProtect,FRetrieveAtOpen from t_ItemClass" & IIf(ItemFilter <> "", " Where FItemClassID In (" & ItemFilter & ")", ""))
                    For Each dr In MyDataTable.Rows
                        ' Each class adds one Or term. Protect 1 lets a row through when it is
                        ' top-level or its parent group allows the user. Protect 2 checks the
                        ' row's own FViewableUsers. Protect 0 adds no check. Any other value adds
                        ' no term, so that class matches none of the terms once SubSQL is not
                        ' empty. Since And binds tighter than Or, each term stays whole. For
                        ' classes A (0) and B (2) the result is "A Or (B And allowed)".
                        If ModMain.EasyUser.CheckEnabledBasicClass(dr.Item("FItemClassID"), 0, False, False, 0) Then
                            varObj = dr.Item("FRecordViewProtect")
                            If varObj = 1 Then
                                SubSQL = SubSQL & IIf(SubSQL <> "", " Or ", "") & "t_Item.FItemClassID='" & dr.Item("FItemClassID") & "' And (t_Item.FParentID=0 Or dbo.OperateAllow(t_ItemGroup.FViewableUsers," & UserID & ")=1)"
                            ElseIf varObj = 2 Then
                                SubSQL = SubSQL & IIf(SubSQL <> "", " Or ", "") & " t_Item.FItemClassID='" & dr.Item("FItemClassID") & "' And dbo.OperateAllow(t_Item.FViewableUsers," & UserID & ")=1"
                            ElseIf varObj = 0 Then
                                SubSQL = SubSQL & IIf(SubSQL <> "", " Or ", "") & " t_Item.FItemClassID='" & dr.Item("FItemClassID") & "'"
                            End If
                        Else
                            ' A class the user may not open still adds a term, but 1<>1 is never
                            ' true, so none of its rows are shown.
                            SubSQL = SubSQL & IIf(SubSQL <> "", " Or ", "") & "t_Item.FItemClassID='" & dr.Item("FItemClassID") & "' And 1<>1"
                        End If
                    Next
                    ' If SubSQL stays empty, no class restriction is added at all.
                    If SubSQL <> "" Then
                        SourceString = SourceString & " And (" & SubSQL & ")"
                    End If
                    .SourceString = SourceString & " Order by t_ItemClass.FIndex,t_Item.FCode"
                End If
            End With
            ' The grid query is reset from the form-level SourceString. Conditions appended on an
            ' earlier visit, such as a location code or a temporary filter, therefore do not pile
            ' up.
            Grid.SourceString = SourceString
            ' lblRight.Tag holds the bracketed title and the total label for the listing.
            lblRight.Tag = "[" & ModMain.EasyUser.GetLanguageText("Basic.frmBasicItemManager.String1", "基础资料") & "]" & ModMain.EasyUser.GetLanguageText("Basic.frmBase.String1", "的内容——共计： ")
            ' While Tag is empty, only a LocationCode triggers a fetch, and only for that one
            ' code. Otherwise nothing is loaded and Tag becomes "1". This lets the MouseUp handler
            ' rerun this method when the same node is clicked again.
            If TreeView1.Tag = "" Then
                If LocationCode <> "" Then
                    Grid.SourceString = Grid.SourceString & " And t_Item.FCode='" & Replace(LocationCode, "'", "''") & "'"
                    Grid.Retrieve()
                Else
                    TreeView1.Tag = "1"
                End If
            Else
                ' The temporary filter is skipped while cmdMore is pressed. The result of
                ' FindSQLWhere picks whether the filter starts a new Where clause or extends the
                ' existing one.
                If TempAttachFilter <> "" AndAlso Not cmdMore.Pressed Then
                    If ModMain.EasyWhere.FindSQLWhere(Grid.SourceString) = 0 Then
                        Grid.SourceString = Grid.SourceString & " where " & TempAttachFilter
                    Else
                        Grid.SourceString = Grid.SourceString & " and " & TempAttachFilter
                    End If
                End If
                Grid.Retrieve()
            End If
            ' The new layout ID is recorded once rows are loaded. Saved settings for it are read
            ' after the automatic column sizing, so anything they set comes last.
            If CurGridID <> "EasyBase-t_Item" Then
                CurGridID = "EasyBase-t_Item"
                Grid.AutoSizeCols(False)
                ModMain.EasyUser.ReadGridSetting(Grid, CurGridID)
                PublicGridCols = True
            End If
        Else
            ' A class or group node. ItemClassID is refreshed first because every query below is
            ' keyed on it.
            ItemClassID = TreeView1.SelectedItemClassID

            lblLeft.Text = ModMain.EasyUser.GetLanguageText("Basic.frmBasicItemManager.String1", "基础资料") ' "基础资料"
            lblRight.Text = ModMain.EasyUser.GetLanguageText("Basic.frmBasicItemManager.StatusBar.stbState2", "正在刷新数据，请等待...") ' "正在刷新数据，请等待..."
            lblRight.Refresh()

            ' The class's table names are spliced directly into the FROM and WHERE text below as
            ' table names and aliases.
            SQLTableName = CnnMain.GetSingleValue("Select FSQLTableName from t_itemclass where FItemClassID='" & ItemClassID & "'")
            GroupTableName = CnnMain.GetSingleValue("Select FGroupTableName from t_itemclass where FItemClassID='" & ItemClassID & "'")
            AttachFilter = ""
            If CurGridID <> "EasyBase-" & SQLTableName Then
                AttachFilterSQL = ""
                AttachFilterDesc = ""
                AttachOrderBy = ""
                FilterParameters = Nothing
                ' The per-class options use keys suffixed with the class ID and default to 1. Two
                ' classes can therefore differ in show-disabled, full path, all levels and detail.
                ShowDisabledPubSimple = IIf(Val(ModMain.EasyUser.ReadLocalValue("EasyBase-ShowDisabledPubSimple", 1)) = 1, True, False)
                ShowNodeDataFullPathPubSimple = IIf(Val(ModMain.EasyUser.ReadLocalValue("EasyBase-ShowNodeDataFullPathPubSimple", 1)) = 1, True, False)
                ShowAllLever = IIf(Val(ModMain.EasyUser.ReadLocalValue("EasyBase-ShowAllLever-" & ItemClassID, 1)) = 1, True, False)
                ShowDisabled = IIf(Val(ModMain.EasyUser.ReadLocalValue("EasyBase-ShowDisabled-" & ItemClassID, 1)) = 1, True, False)
                ShowNodeDataFullPath = IIf(Val(ModMain.EasyUser.ReadLocalValue("EasyBase-ShowNodeDataFullPath-" & ItemClassID, 1)) = 1, True, False)
                ShowDetail = (Val(ModMain.EasyUser.ReadLocalValue("EasyBase-ShowDetail-" & ItemClassID, 1)) = 1)
                ' Without detail, the grid gets the same six columns as the root. The rows are
                ' joined to the class table and its group table, so class-level conditions can
                ' name those tables.
                If ShowDetail = False Then
                    With Grid
                        .Cols.Clear()
                        .ShowFooter = False
                        With .Cols.Add
                            .Caption = "基础资料代码"
                            .FieldName = "FItemClassID"
                            .Visible = False
                            .Visible2 = False
                        End With
                        With .Cols.Add
                            .Caption = "内码" ' "内码"
                            .FieldName = "FID"
                            .FieldType = Easy.Win.EasyGrid.Column.FieldTypeEnum.Numeric
                            .Visible = False
                            .Visible2 = False
                        End With
                        With .Cols.Add
                            .Caption = ModMain.EasyUser.GetLanguageText("Basic.frmBasicItemPublicSel.Grid.FParentName", "上级组") ' "上级组"
                            .FieldName = "FParentName"
                        End With
                        With .Cols.Add
                            .Caption = ModMain.EasyUser.GetLanguageText("Basic.frmBasicItemPublicSel.Grid.FCode", "代码") ' "代码"
                            .FieldName = "FCode"
                        End With
                        With .Cols.Add
                            .Caption = ModMain.EasyUser.GetLanguageText("Basic.frmBasicItemPublicSel.Grid.FName", "名称") ' "名称"
                            .FieldName = "FName"
                        End With
                        With .Cols.Add
                            .Caption = ModMain.EasyUser.GetLanguageText("Basic.frmBasicItemPublicSel.Grid.FDisabled", "禁用") ' "禁用"
                            .FieldName = "FDisabled"
                            .FieldType = EasyGrid.Column.FieldTypeEnum.[Boolean]
                            .TextAlign = EasyGrid.Column.AlignEnum.Center
                        End With
                    End With
                    ' Full parent paths are shown when either the shared option or the class
                    ' option is on.
                    If ShowNodeDataFullPathPubSimple Or ShowNodeDataFullPath Then
                        SourceString = "select t_Item.FItemClassID,t_Item.FID,t_Item1.FFullName as FParentName,t_Item.FCode,t_Item.FName,t_Item.FDisabled From t_Item left outer join t_Item t_Item1 on t_Item.FParentID=t_Item1.FID inner join " & SQLTableName & " on t_Item.FID=" & SQLTableName & ".FID left outer join " & GroupTableName & " on t_Item.FParentID=" & GroupTableName & ".FID"
                    Else
                        SourceString = "select t_Item.FItemClassID,t_Item.FID,t_Item1.FName as FParentName,t_Item.FCode,t_Item.FName,t_Item.FDisabled From t_Item left outer join t_Item t_Item1 on t_Item.FParentID=t_Item1.FID inner join " & SQLTableName & " on t_Item.FID=" & SQLTableName & ".FID left outer join " & GroupTableName & " on t_Item.FParentID=" & GroupTableName & ".FID"
                    End If
                    SourceString = SourceString & " Where t_Item.FItemClassID='" & ItemClassID & "' And t_Item.FDetail=1"
                    ' grouptablename_alias is a form-level field that names the table the FNodeKey
                    ' and group-permission conditions point at. The detail branch may redirect it
                    ' to a join alias.
                    grouptablename_alias = GroupTableName
                    ' A denied class gets 1<>1, which matches no row. Otherwise protect 1 checks
                    ' the parent group's viewers, with top-level rows exempt, and protect 2 checks
                    ' the row's own viewers.
                    If ModMain.EasyUser.CheckEnabledBasicClass(ItemClassID, 0, False, True, 0) Then
                        varObj = CnnMain.GetSingleValue("select FRecordViewProtect from t_ItemClass Where FItemClassID='" & ItemClassID & "'")
                        If varObj = 1 Then
                            SourceString = SourceString & " And (" & SQLTableName & ".FParentID=0 Or dbo.OperateAllow(" & grouptablename_alias & ".FViewableUsers," & UserID & ")=1)"
                        ElseIf varObj = 2 Then
                            SourceString = SourceString & " And dbo.OperateAllow(" & SQLTableName & ".FViewableUsers," & UserID & ")=1"
                        End If
                    Else
                        SourceString = SourceString & " And 1<>1"
                    End If
                Else
                    ' The detail layout is built from t_ItemPropDesc. Property row i becomes grid
                    ' column i and one entry in the select list. Image and document properties are
                    ' left out unless FImageStoreType is 1.
                    FieldName = "Select "
                    ' FromSQL starts from the class table. Each reference property below adds its
                    ' own join to it.
                    FromSQL = "From " & SQLTableName & " left outer join t_Item on " & SQLTableName & ".FID=t_Item.FID"
                    If ModMain.EasyUser.IsDefaultLanguage Then
                        MySQLString = "Select * from t_ItemPropDesc Where FItemClassID='" & ItemClassID & "' and (FDataType<>'图像' and FDataType<>'文档' or FImageStoreType=1) Order by FIndex"
                    Else
                        ' The caption comes from the language table for the current language. When
                        ' no text exists there, it falls back to the property's FName.
                        MySQLString = "Select IsNull(l.FText,a.FName) as FName,a.* from t_ItemPropDesc a left outer join t_LanguageData l on l.FKey='" & SQLTableName & ".'+a.FSQLColumnName And l.FLanguageName='" & ModMain.EasyUser.Language & "' And l.FClass=1 Where a.FItemClassID='" & ItemClassID & "' and (FDataType<>'图像' and FDataType<>'文档' or FImageStoreType=1) Order by a.FIndex"
                    End If
                    myDataTable1 = CnnMain.GetDataTable(MySQLString)
                    With Grid
                        .Cols.Clear()
                        .ShowFooter = False
                        For FieldCounter = 0 To myDataTable1.Rows.Count - 1
                            .Cols.Add()
                            ' PosDot is 0 for a stored column, and a positive position for a
                            ' computed column whose SQL follows the marker.
                            PosDot = InStr(LCase(myDataTable1.Rows(FieldCounter)("FExpress")), "sql:") '获取任务表达式属性中数据库字段标志位置
                            If PosDot = 0 Then
                                ' A property is read straight from the class table when it has no
                                ' source table or when its source field is fname. Every other
                                ' property with a source table is resolved through a join.
                                If Trim(EasyFC.IsNull(myDataTable1.Rows(FieldCounter)("FSrcTable"), "", "", False)) = "" OrElse LCase(Trim(myDataTable1.Rows(FieldCounter)("FSrcField"))) = "fname" Then
                                    ' For data style 1 with full paths on, the class's own name
                                    ' column is replaced by FFullName, kept under the alias FName.
                                    ' The jump skips the plain append so the column is not listed
                                    ' twice.
                                    If TreeView1.SelectedDataStyle = 1 AndAlso (ShowNodeDataFullPathPubSimple Or ShowNodeDataFullPath) Then
                                        If LCase(myDataTable1.Rows(FieldCounter)("FSQLColumnName")) = "fname" Then
                                            FieldName = FieldName & SQLTableName & ".FFullName as FName,"
                                            GoTo Lab1
                                        End If
                                    End If
                                    FieldName = FieldName & SQLTableName & "." & myDataTable1.Rows(FieldCounter)("FSQLColumnName") & ","
Lab1:
                                    ' The grid column takes the property's column name. The data
                                    ' type name then sets the kind of cell: numeric types are
                                    ' right-aligned, logical values centred, and image and
                                    ' document columns get editor type 1 and their server storage
                                    ' path.
                                    .Cols(FieldCounter).FieldName = myDataTable1.Rows(FieldCounter)("FSQLColumnName")
                                    varObj = myDataTable1.Rows(FieldCounter)("FDataType")
                                    If varObj = "整数" OrElse varObj = "实数" OrElse varObj = "货币" Then
                                        .Cols(FieldCounter).FieldType = EasyGrid.Column.FieldTypeEnum.Numeric
                                        .Cols(FieldCounter).TextAlign = EasyGrid.Column.AlignEnum.Right
                                    ElseIf varObj = "日期" Then
                                        .Cols(FieldCounter).FieldType = EasyGrid.Column.FieldTypeEnum.[Date]
                                    ElseIf varObj = "逻辑" Then
                                        .Cols(FieldCounter).FieldType = EasyGrid.Column.FieldTypeEnum.[Boolean]
                                        .Cols(FieldCounter).TextAlign = EasyGrid.Column.AlignEnum.Center
                                    ElseIf varObj = "图像" Then
                                        .Cols(FieldCounter).DB_EditorType = 1
                                        .Cols(FieldCounter).DB_TempAttachFilter = myDataTable1.Rows(FieldCounter)("FImageServerStorePath")
                                        .Cols(FieldCounter).FieldType = EasyGrid.Column.FieldTypeEnum.Image
                                        .Cols(FieldCounter).TextAlign = EasyGrid.Column.AlignEnum.Left
                                    ElseIf varObj = "文档" Then
                                        .Cols(FieldCounter).DB_EditorType = 1
                                        .Cols(FieldCounter).DB_TempAttachFilter = myDataTable1.Rows(FieldCounter)("FImageServerStorePath")
                                        .Cols(FieldCounter).FieldType = EasyGrid.Column.FieldTypeEnum.Document
                                    ElseIf varObj = "颜色" Then
                                        .Cols(FieldCounter).FieldType = EasyGrid.Column.FieldTypeEnum.Color
                                    End If
                                Else
                                    ' Each reference property gets its own join alias, made of the
                                    ' column name and the source field, so two properties pointing
                                    ' at the same table never share a join. For example, column
                                    ' FUnitID with source field FID and display field FName
                                    ' selects FUnitID_FID.FName As FUnitID_FName.
                                    gotoposClass = Trim(myDataTable1.Rows(FieldCounter)("FSQLColumnName")) & "_" & Trim(myDataTable1.Rows(FieldCounter)("FSrcField"))
                                    TempFieldName = Trim(myDataTable1.Rows(FieldCounter)("FSQLColumnName")) & "_" & Trim(myDataTable1.Rows(FieldCounter)("FDisplayField"))
                                    ' The full path replaces the display field only for a
                                    ' parent-ID column whose source is t_itemgroup, the class's
                                    ' own table under style 1, or a group class of data style 1.
                                    If ShowNodeDataFullPathPubSimple Or ShowNodeDataFullPath Then
                                        If LCase(myDataTable1.Rows(FieldCounter)("FSQLColumnName")) = "fparentid" AndAlso (LCase(Trim(myDataTable1.Rows(FieldCounter)("FSrcTable"))) = "t_itemgroup" Or (TreeView1.SelectedDataStyle = 1 AndAlso LCase(Trim(myDataTable1.Rows(FieldCounter)("FSrcTable"))) = LCase(SQLTableName)) Or (LCase(Trim(myDataTable1.Rows(FieldCounter)("FSrcTable"))) <> "t_itemgroup" AndAlso CnnMain.GetSingleValue("Select FDataStyle from t_ItemClass Where FSQLTableName='" & GroupTableName & "'") = 1)) Then
                                            FieldName = FieldName & gotoposClass & ".FFullName As " & TempFieldName & ","
                                        Else
                                            FieldName = FieldName & gotoposClass & "." & myDataTable1.Rows(FieldCounter)("FDisplayField") & " As " & TempFieldName & ","
                                        End If
                                    Else
                                        FieldName = FieldName & gotoposClass & "." & myDataTable1.Rows(FieldCounter)("FDisplayField") & " As " & TempFieldName & ","
                                    End If
                                    ' When the property points at the class's group table, its
                                    ' alias becomes grouptablename_alias. For t_itemgroup or a
                                    ' style-1 group class, FNodeKey is also selected so the
                                    ' all-levels filter can match on it. For any other group
                                    ' class, t_ItemGroup is joined as well, and the group class's
                                    ' own protect setting decides the extra check. In that case
                                    ' top-level rows pass at either level.
                                    If LCase(Trim(myDataTable1.Rows(FieldCounter)("FSrcTable"))) = LCase(GroupTableName) Then
                                        FromSQL = FromSQL & " Left Outer Join " & myDataTable1.Rows(FieldCounter)("FSrcTable") & " " & gotoposClass & " On " & SQLTableName & "." & myDataTable1.Rows(FieldCounter)("FSQLColumnName") & "=" & gotoposClass & "." & myDataTable1.Rows(FieldCounter)("FSrcField")
                                        If LCase(GroupTableName) = "t_itemgroup" Or CnnMain.GetSingleValue("Select FDataStyle from t_ItemClass Where FSQLTableName='" & GroupTableName & "'") = 1 Then
                                            FieldName = FieldName & gotoposClass & ".FNodeKey,"
                                            grouptablename_alias = gotoposClass
                                            RecordViewProtect = CnnMain.GetSingleValue("select FRecordViewProtect from t_ItemClass Where FItemClassID='" & ItemClassID & "'")
                                            If RecordViewProtect = 1 Then
                                                AttachWhere = AttachWhere & IIf(AttachWhere = "", " Where ", " And ") & "(" & SQLTableName & ".FParentID=0 Or dbo.OperateAllow(" & grouptablename_alias & ".FViewableUsers," & UserID & ")=1)"
                                            End If
                                        Else
                                            FromSQL = FromSQL & " Left Outer Join t_ItemGroup " & " On " & gotoposClass & "." & myDataTable1.Rows(FieldCounter)("FSQLColumnName") & "=t_ItemGroup.FID"
                                            grouptablename_alias = "t_ItemGroup"
                                            RecordViewProtect = CnnMain.GetSingleValue("select FRecordViewProtect from t_ItemClass Where FSQLTableName='" & GroupTableName & "'")
                                            If RecordViewProtect = 1 Then
                                                AttachWhere = AttachWhere & IIf(AttachWhere = "", " Where ", " And ") & "(" & SQLTableName & ".FParentID=0 Or " & gotoposClass & ".FParentID=0 Or dbo.OperateAllow(" & grouptablename_alias & ".FViewableUsers," & UserID & ")=1)"
                                            ElseIf RecordViewProtect = 2 Then
                                                AttachWhere = AttachWhere & IIf(AttachWhere = "", " Where ", " And ") & "(" & SQLTableName & ".FParentID=0 Or " & gotoposClass & ".FParentID=0 Or dbo.OperateAllow(" & gotoposClass & ".FViewableUsers," & UserID & ")=1)"
                                            End If
                                        End If
                                    Else
                                        ' Any other reference is joined by its alias. Only when
                                        ' the property maps related-data protection and the
                                        ' referenced class uses protect 2 does the row need the
                                        ' referenced record to be missing or viewable.
                                        FromSQL = FromSQL & " Left Outer Join " & myDataTable1.Rows(FieldCounter)("FSrcTable") & " " & gotoposClass & " On " & SQLTableName & "." & myDataTable1.Rows(FieldCounter)("FSQLColumnName") & "=" & gotoposClass & "." & myDataTable1.Rows(FieldCounter)("FSrcField")
                                        If LCase(myDataTable1.Rows(FieldCounter)("FSrcTable")) <> LCase(SQLTableName) AndAlso myDataTable1.Rows(FieldCounter)("FRelDataProtectMap") Then
                                            varObj1 = CnnMain.GetSingleValue("Select FRecordViewProtect from t_ItemClass Where FSQLTableName='" & myDataTable1.Rows(FieldCounter)("FSrcTable") & "'")
                                            If varObj1 = 2 Then
                                                AttachWhere = AttachWhere & IIf(AttachWhere = "", " Where ", " And ") & "(" & gotoposClass & ".FID Is Null Or dbo.OperateAllow(" & gotoposClass & ".FViewableUsers," & UserID & ")=1)"
                                            End If
                                        End If
                                    End If
                                    ' The grid column is named after the alias used in the select
                                    ' list, so the retrieved field lands in this column.
                                    .Cols(FieldCounter).FieldName = TempFieldName
                                End If
                            Else
                                ' The SQL is taken after the 4-character marker, up to a later
                                ' "local:" marker if there is one. For "sql:a+b local:x", PosDot
                                ' is 1 and vbool is 9, so Mid takes 4 characters from position 5,
                                ' giving "a+b ".
                                vbool = InStr(LCase(myDataTable1.Rows(FieldCounter)("FExpress")), "local:")
                                If PosDot > vbool Or vbool = 0 Then
                                    TempStr = Mid$(myDataTable1.Rows(FieldCounter)("FExpress"), PosDot + 4)
                                Else
                                    TempStr = Mid$(myDataTable1.Rows(FieldCounter)("FExpress"), PosDot + 4, vbool - PosDot - 4)
                                End If
                                FieldName = FieldName & TempStr & " As " & myDataTable1.Rows(FieldCounter)("FSQLColumnName") & ","
                                .Cols(FieldCounter).FieldName = myDataTable1.Rows(FieldCounter)("FSQLColumnName")
                                varObj2 = myDataTable1.Rows(FieldCounter)("FDataType")
                                If varObj2 = "整数" OrElse varObj2 = "实数" OrElse varObj2 = "货币" Then
                                    .Cols(FieldCounter).FieldType = EasyGrid.Column.FieldTypeEnum.Numeric
                                    .Cols(FieldCounter).TextAlign = EasyGrid.Column.AlignEnum.Right
                                ElseIf varObj2 = "日期" Then
                                    .Cols(FieldCounter).FieldType = EasyGrid.Column.FieldTypeEnum.[Date]
                                ElseIf varObj2 = "逻辑" Then
                                    .Cols(FieldCounter).FieldType = EasyGrid.Column.FieldTypeEnum.[Boolean]
                                    .Cols(FieldCounter).TextAlign = EasyGrid.Column.AlignEnum.Center
                                ElseIf varObj2 = "颜色" Then
                                    .Cols(FieldCounter).FieldType = EasyGrid.Column.FieldTypeEnum.Color
                                End If
                            End If
                            ' A protected property is shown only if it is marked visible and the
                            ' user passes CheckEnabled on its FViewableUsers. An unprotected one
                            ' follows FVisible alone.
                            .Cols(FieldCounter).Caption = myDataTable1.Rows(FieldCounter)("FName")
                            If myDataTable1.Rows(FieldCounter)("FProtect") Then
                                .Cols(FieldCounter).Visible = IIf(myDataTable1.Rows(FieldCounter)("FVisible") AndAlso ModMain.EasyUser.CheckEnabled(myDataTable1.Rows(FieldCounter)("FViewableUsers"), 0), True, False)
                            Else
                                .Cols(FieldCounter).Visible = myDataTable1.Rows(FieldCounter)("FVisible")
                            End If
                            ' Visible2 follows Visible for most columns. FID and FDisabled are
                            ' left untouched, and FCheck follows it only when FPropType is above
                            ' 0.
                            Select Case myDataTable1.Rows(FieldCounter)("FSQLColumnName")
                                Case "FID", "FDisabled"
                                Case "FCheck"
                                    If myDataTable1.Rows(FieldCounter)("FPropType") > 0 Then
                                        .Cols(FieldCounter).Visible2 = .Cols(FieldCounter).Visible
                                    End If
                                Case Else
                                    .Cols(FieldCounter).Visible2 = .Cols(FieldCounter).Visible
                            End Select
                        Next
                    End With
                    ' Class-level checks are added after all joins exist. A denied class gets
                    ' 1<>1. Protect 2 filters on the class table's own viewers, while protect 1
                    ' was added inside the loop once the group join was found.
                    If ModMain.EasyUser.CheckEnabledBasicClass(ItemClassID, 0, False, True, 0) Then
                        varObj = CnnMain.GetSingleValue("select FRecordViewProtect from t_ItemClass Where FItemClassID='" & ItemClassID & "'")
                        If varObj = 2 Then
                            AttachWhere = AttachWhere & IIf(AttachWhere = "", " Where ", " And ") & "dbo.OperateAllow(" & SQLTableName & ".FViewableUsers," & UserID & ")=1"
                        End If
                    Else
                        AttachWhere = AttachWhere & IIf(AttachWhere = "", " Where ", " And ") & "1<>1"
                    End If
                    ' The first two grid columns are hidden whatever the first two properties are.
                    Grid.Cols(0).Visible = False
                    Grid.Cols(1).Visible = False
                    ' The last character, the trailing comma after the final column, is cut. With
                    ' no property rows, only "Select" remains before the From clause.
                    SourceString = Microsoft.VisualBasic.Left(FieldName, Len(FieldName) - 1) & " " & FromSQL & AttachWhere
                    ' Rows edited here are reloaded by the class table's FID.
                    Grid.UpdateTableName = SQLTableName
                End If
                ' cmdPrint.Category stores the class's enabling expression and disabled prompt,
                ' separated by a tab. The translated prompt is used only when it is not empty.
                ' When the class has no such command row, Category is left as it was.
                RemoveUDFCommand()
                If ModMain.EasyUser.IsDefaultLanguage Then
                    MySQLString = "Select FEnabledExpress,FDisabledPrompt from t_itemcommand Where FItemClassID='" & ItemClassID & "' And FForm=0 And FUsed=1 And FCommandName='cmdPrint'"
                Else
                    ' Only this query selects FDisabledPrompt_l, which is why reading that column
                    ' is guarded by the same language test.
                    MySQLString = "Select a.FEnabledExpress,a.FDisabledPrompt,isnull(l5.FText,a.FDisabledPrompt) as FDisabledPrompt_l from t_itemcommand a left outer join t_LanguageData l5 on 't_itemcommand." & ItemClassID & ".'+FCommandName+'.FDisabledPrompt'=l5.FKey And l5.FLanguageName='" & ModMain.EasyUser.Language & "' Where a.FItemClassID='" & ItemClassID & "' And a.FForm=0 And a.FUsed=1 And a.FCommandName='cmdPrint'"
                End If
                drCmd = CnnMain.GetSingleRow(MySQLString)
                If drCmd IsNot Nothing Then
                    cmdPrint.Category = drCmd("FEnabledExpress") & vbTab
                    If ModMain.EasyUser.IsDefaultLanguage Then
                        cmdPrint.Category = cmdPrint.Category & drCmd("FDisabledPrompt")
                    Else
                        If drCmd("FDisabledPrompt_l") <> "" Then
                            cmdPrint.Category = cmdPrint.Category & drCmd("FDisabledPrompt_l")
                        Else
                            cmdPrint.Category = cmdPrint.Category & drCmd("FDisabledPrompt")
                        End If
                    End If
                End If
                ' Handlers may add commands for this class. This event is raised only when the
                ' layout is rebuilt.
                BasicManagerFormInsertCommand = New EventHandler.BasicManagerFormInsertCommandEventArgs
                BasicManagerFormInsertCommand._ItemClassID = ItemClassID
                ModMain.IEventHandler._BasicManagerFormInsertCommand(Me, BasicManagerFormInsertCommand)
                BasicManagerFormInsertCommand = Nothing

            End If
            ' Unlike the command event, this one is raised on every selection. A filter it returns
            ' becomes the first part of AttachFilter.
            BasicOnRetrieveData = New EventHandler.BasicOnRetrieveDataEventArgs
            BasicOnRetrieveData._ItemClassID = ItemClassID
            BasicOnRetrieveData._TableName = SQLTableName
            ModMain.IEventHandler._BasicOnRetrieveData(BasicOnRetrieveData)
            If Not (BasicOnRetrieveData.AttachFilter Is Nothing) Then
                AttachFilter = BasicOnRetrieveData.AttachFilter
            End If
            BasicOnRetrieveData = Nothing
            ' Here Where1 serves only as the joiner between filter parts. With event filter X,
            ' temporary filter Y and fixed filter Z, the result is "X And Y And Z". With no event
            ' filter it is "Y And Z".
            If AttachFilter <> "" Then Where1 = " And "
            If TempAttachFilter <> "" AndAlso Not cmdMore.Pressed Then
                AttachFilter = AttachFilter & Where1 & TempAttachFilter
                Where1 = " And "
            End If
            If FixedAttachFilter <> "" Then
                AttachFilter = AttachFilter & Where1 & FixedAttachFilter
                Where1 = " And "
            End If

            ' From here Where1 instead holds the keyword that joins conditions onto SourceString:
            ' Where if the query has no Where clause yet, otherwise And.
            If ModMain.EasyWhere.FindSQLWhere(SourceString) = 0 Then
                Where1 = " Where "
            Else
                Where1 = " And "
            End If

            ' The title shows only the filter description when one exists and the node selects no
            ' group, item or NID. Otherwise it shows the node text, followed by the description if
            ' there is one.
            lblRight.Tag = "[" & IIf(AttachFilterDesc = "" OrElse TreeView1.SelectedGroupNodeKey <> "" OrElse TreeView1.SelectedItemID <> 0 OrElse TreeView1.SelectedNID <> 0, e.Node.Text & IIf(AttachFilterDesc <> "", " 并且 " & AttachFilterDesc, ""), AttachFilterDesc) & "]" & ModMain.EasyUser.GetLanguageText("Basic.frmBase.String1", "的内容——共计： ") ' "的内容—共计：  "

            ' While Tag is empty, a LocationCode fetches just that code and skips AttachFilter.
            ' Without a temporary filter, 1<>1 returns an empty grid. Real rows load when Tag is
            ' set and this method runs again.
            If TreeView1.Tag = "" Then
                Grid.SourceString = SourceString
                If LocationCode <> "" Then
                    Grid.SourceString = Grid.SourceString & Where1 & SQLTableName & ".FCode='" & Replace(LocationCode, "'", "''") & "'"
                    Grid.Retrieve()
                Else
                    If AttachFilter <> "" Then
                        Grid.SourceString = Grid.SourceString & Where1 & "(" & AttachFilter & ")"
                        Where1 = " And "
                    End If
                    If TempAttachFilter <> "" Then
                        Grid.SourceString = Grid.SourceString & " Order by " & SQLTableName & ".FCode"
                        Grid.Retrieve()
                    Else
                        Grid.SourceString = Grid.SourceString & Where1 & "1<>1 Order by " & IIf(AttachOrderBy = "", SQLTableName & ".FCode", AttachOrderBy)
                        Grid.Retrieve()
                    End If
                End If
                ' Tag becomes "1" when the node has a Name or a row came back. Clicking the same
                ' node then reruns this method through MouseUp and takes the full-query branch.
                If TreeView1.SelectedNode.Name <> "" OrElse Grid.Row >= 0 Then
                    TreeView1.Tag = "1"
                End If
            Else
                ' A first-level node lists the whole class. Disabled rows are dropped only when
                ' both show-disabled options are off. AttachFilterSQL follows Where1 directly only
                ' when nothing was appended before it; otherwise it is joined with And.
                If ShowAllLever Then
                    If EasyFC.GetSubStringN(e.Node.Name, "|") = 1 Then '第一级
                        Grid.SourceString = SourceString & IIf(ShowDisabledPubSimple Or ShowDisabled, IIf(Trim(AttachFilter) <> "", Where1 & "(" & AttachFilter & ")", ""), Where1 & SQLTableName & ".FDisabled=0" & IIf(Trim(AttachFilter) <> "", " And (" & AttachFilter & ")", "")) & IIf(AttachFilterSQL <> "", IIf((ShowDisabledPubSimple Or ShowDisabled) AndAlso Trim(AttachFilter) = "", Where1, " And ") & AttachFilterSQL, "") & " Order by " & IIf(AttachOrderBy = "", SQLTableName & ".FCode", AttachOrderBy)
                    Else
                        ' Deeper nodes match their whole subtree: a node key K matches every row
                        ' whose FNodeKey starts with K. Styles 0 and 2 read the key from the group
                        ' alias, style 1 from the class table, and style 3 lists only the direct
                        ' children of SelectedNID. In these cases ShowDisabled alone decides the
                        ' disabled filter.
                        Select Case TreeView1.SelectedDataStyle
                            Case 0, 2
                                Grid.SourceString = SourceString & Where1 & grouptablename_alias & ".FNodeKey Like '" & TreeView1.SelectedGroupNodeKey & "%'" & IIf(ShowDisabled, "", " And " & SQLTableName & ".FDisabled=0") & IIf(Trim(AttachFilter) <> "", " And (" & AttachFilter & ")", "") & IIf(AttachFilterSQL <> "", " And " & AttachFilterSQL, "") & " Order by " & IIf(AttachOrderBy = "", SQLTableName & ".FCode", AttachOrderBy)
                            Case 1
                                Grid.SourceString = SourceString & Where1 & SQLTableName & ".FNodeKey Like '" & TreeView1.SelectedGroupNodeKey & "%'" & IIf(ShowDisabled, "", " And " & SQLTableName & ".FDisabled=0") & IIf(Trim(AttachFilter) <> "", " And (" & AttachFilter & ")", "") & IIf(AttachFilterSQL <> "", " And " & AttachFilterSQL, "") & " Order by " & IIf(AttachOrderBy = "", SQLTableName & ".FCode", AttachOrderBy)
                            Case 3
                                Grid.SourceString = SourceString & Where1 & SQLTableName & ".FParentID=" & TreeView1.SelectedNID & IIf(ShowDisabled, "", " And " & SQLTableName & ".FDisabled=0") & IIf(Trim(AttachFilter) <> "", " And (" & AttachFilter & ")", "") & IIf(AttachFilterSQL <> "", " And " & AttachFilterSQL, "") & " Order by " & IIf(AttachOrderBy = "", SQLTableName & ".FCode", AttachOrderBy)
                        End Select
                    End If
                Else
                    ' Without all levels, only the direct children of the selected group are
                    ' listed. Style 2 instead asks for parent ID -1.
                    If TreeView1.SelectedDataStyle <> 2 Then
                        Grid.SourceString = SourceString & Where1 & SQLTableName & ".FParentID=" & TreeView1.SelectedGroupID & IIf(ShowDisabledPubSimple Or ShowDisabled, "", " And " & SQLTableName & ".FDisabled=0") & IIf(Trim(AttachFilter) <> "", " And (" & AttachFilter & ")", "") & IIf(AttachFilterSQL <> "", " And " & AttachFilterSQL, "") & " Order by " & IIf(AttachOrderBy = "", SQLTableName & ".FCode", AttachOrderBy)
                    Else
                        Grid.SourceString = SourceString & Where1 & SQLTableName & ".FParentID=-1" & IIf(ShowDisabledPubSimple Or ShowDisabled, "", " And " & SQLTableName & ".FDisabled=0") & IIf(Trim(AttachFilter) <> "", " And (" & AttachFilter & ")", "") & IIf(AttachFilterSQL <> "", " And " & AttachFilterSQL, "") & " Order by " & IIf(AttachOrderBy = "", SQLTableName & ".FCode", AttachOrderBy)
                    End If
                End If
                Grid.Retrieve()
            End If

            ' On a layout change the FID column is hidden and widths are sized. Saved settings are
            ' then read under the class's ID for the detail layout, or under the shared t_Item ID
            ' for the short one. PublicGridCols records which of the two is in use.
            If CurGridID <> "EasyBase-" & SQLTableName Then
                CurGridID = "EasyBase-" & SQLTableName
                Grid.Cols("FID").Visible = False
                Grid.AutoSizeCols(False)
                If ShowDetail Then
                    ModMain.EasyUser.ReadGridSetting(Grid, CurGridID)
                Else
                    ModMain.EasyUser.ReadGridSetting(Grid, "EasyBase-t_Item")
                End If
                PublicGridCols = Not ShowDetail
            End If
        End If
        ' Painting resumes only after columns, query and rows are all in place.
        Grid.Redraw = True
        stbState.Text = ModMain.EasyUser.GetLanguageText("Basic.frmBasicItemManager.StatusBar.stbState1", "就绪") '"就绪"
    End Sub
End Class
