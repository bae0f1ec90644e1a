' Handles a tree node selection by building the grid's SQL and then loading the rows that fall
' under that node. When the grid is not yet set up for the current table, it reads the item
' class's property descriptions and adds one grid column per property. From the same rows it
' assembles a SELECT list, left joins and view-permission conditions into SourceString, and
' CurGridID then marks the table as done so later selections reuse that SQL. Every call appends
' the temporary, fixed, event-supplied, disabled-row and user filters, then a node or open-time
' condition with an ORDER BY, and retrieves. TreeView1.Tag being empty marks the first load.
Option Strict Off
Option Explicit On
Imports System
Imports System.Threading.Thread
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing.Color
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid

Partial Public Class BasicItemManagerForm
    Inherits System.Windows.Forms.Form

    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        Dim sqlstr, conditionstr, strExpress, strTableName, strRecView, strFieldAlias, strWhere As String
        Dim ismasterdetail_detail As Boolean
        Dim blnWhere As Boolean
        Dim i, intpos1, intpos2 As Integer
        Dim intGridSQLType As Short
        Dim ds As DataTable
        Dim EventArgs As EventHandler.BasicOnRetrieveDataEventArgs
        Dim tmpBasicAttachFilter As String

        ' When the fast filter is shown and its Tag is empty, its values are read into
        ' AttachFilterSQL/AttachFilterDesc, and a failed GetValues abandons the whole refresh
        ' before anything is redrawn.
        If FastFilter1.Visible Then
            If FastFilter1.Tag = "" Then
                If Not FastFilter1.GetValues() Then Exit Sub
                Me.AttachFilterSQL = EasyWhere.WhereString
                Me.AttachFilterDesc = EasyWhere.WhereDepiction
            Else
                ' A non-empty Tag skips re-reading the filter for this one selection, and clearing
                ' it makes the next selection read the filter again.
                FastFilter1.Tag = ""
            End If
        End If
        lblLeft.Text = EasyUser.GetLanguageText("Basic.frmBasicItemManager.String1", "基础资料")
        lblRight.Text = EasyUser.GetLanguageText("Basic.frmBasicItemManager.StatusBar.stbState2", "正在刷新数据，请等待...")
        lblRight.Refresh()
        stbState.Text = lblRight.Text
        StatusStrip1.Refresh()

        strTableName = TableName
        ' Redraw stays off until the end of the method so that rebuilding columns and retrieving
        ' rows do not repaint the grid piecemeal.
        Grid.Redraw = False

        ' The columns and base SQL are rebuilt only when the grid was last set up for another
        ' table; CurGridID is updated only after the retrieve below.
        If CurGridID <> "EasyBase-" & strTableName Then
            Dim languagestr As String

            ' sqlstr collects the select list with a trailing comma after each item, and
            ' conditionstr collects the FROM clause plus every left join.
            sqlstr = "Select "
            conditionstr = "From " & TableName
            ' Both queries leave out the two data types handled below as image and document
            ' columns, unless FImageStoreType=1.
            If EasyUser.IsDefaultLanguage Then
                languagestr = "Select * from t_ItemPropDesc Where FItemClassID='" & Replace(ItemClassID, "'", "''") & "' and (FDataType<>'图像' and FDataType<>'文档' or FImageStoreType=1) Order by FIndex"
            Else
                ' For a non-default language the caption comes from t_LanguageData, keyed as table
                ' name plus "." plus column name with FClass=1, and falls back to the property's
                ' own FName.
                languagestr = "Select IsNull(l.FText,a.FName) as FName,a.* from t_ItemPropDesc a left outer join t_LanguageData l on l.FKey='" & Replace(TableName, "'", "''") & ".'+a.FSQLColumnName And l.FLanguageName='" & Replace(EasyUser.Language, "'", "''") & "' And l.FClass=1 Where a.FItemClassID='" & Replace(ItemClassID, "'", "''") & "' and (a.FDataType<>'图像' and a.FDataType<>'文档' or a.FImageStoreType=1) Order by a.FIndex"
            End If
            ds = CnnMain.GetDataTable(languagestr)
            Grid.Cols.Clear()
            Grid.ShowFooter = False
            ' Grid column i is added for property row i, so column indexes and row indexes stay
            ' aligned throughout the loop.
            For i = 0 To ds.Rows.Count - 1
                Grid.Cols.Add()
                ' A non-zero position of "sql:" in FExpress marks a computed column whose SQL text
                ' replaces the table column.
                intpos1 = InStr(LCase(ds.Rows(i)("FExpress")), "sql:")
                If intpos1 = 0 Then
                    ' A property with no source table, or one whose source field is fname, is
                    ' selected straight from the main table and typed from FDataType.
                    If Trim(EasyFC.IsNull(ds.Rows(i)("FSrcTable"), "", "", False)) = "" OrElse LCase(Trim(ds.Rows(i)("FSrcField"))) = "fname" Then
                        sqlstr = sqlstr & TableName & "." & ds.Rows(i)("FSQLColumnName") & ","
                        Grid.Cols(i).FieldName = ds.Rows(i)("FSQLColumnName")
                        Select Case ds.Rows(i)("FDataType")
                            Case "整数", "实数", "货币"
                                Grid.Cols(i).FieldType = EasyGrid.Column.FieldTypeEnum.Numeric
                                Grid.Cols(i).TextAlign = EasyGrid.Column.AlignEnum.Right

                            Case "日期"
                                Grid.Cols(i).FieldType = EasyGrid.Column.FieldTypeEnum.[Date]

                            Case "逻辑"
                                Grid.Cols(i).FieldType = EasyGrid.Column.FieldTypeEnum.[Boolean]
                                Grid.Cols(i).TextAlign = EasyGrid.Column.AlignEnum.Center

                            Case "颜色"
                                Grid.Cols(i).FieldType = EasyGrid.Column.FieldTypeEnum.Color

                            Case "图像"
                                Grid.Cols(i).DB_EditorType = 1
                                Grid.Cols(i).DB_TempAttachFilter = ds.Rows(i)("FImageServerStorePath")
                                Grid.Cols(i).FieldType = EasyGrid.Column.FieldTypeEnum.Image
                                Grid.Cols(i).TextAlign = EasyGrid.Column.AlignEnum.Left

                            Case "文档"
                                Grid.Cols(i).DB_EditorType = 1
                                Grid.Cols(i).DB_TempAttachFilter = ds.Rows(i)("FImageServerStorePath")
                                Grid.Cols(i).FieldType = EasyGrid.Column.FieldTypeEnum.Document
                        End Select
                    Else
                        ' A lookup property selects its raw key column plus a display column from
                        ' a join aliased column_srcfield; e.g. FParentID, FID and FName give join
                        ' alias FParentID_FID and the select item FParentID_FID.FName As
                        ' FParentID_FName.
                        sqlstr = sqlstr & TableName & "." & ds.Rows(i)("FSQLColumnName") & ","
                        strRecView = Trim(ds.Rows(i)("FSQLColumnName")) & "_" & Trim(ds.Rows(i)("FSrcField"))
                        strFieldAlias = Trim(ds.Rows(i)("FSQLColumnName")) & "_" & Trim(ds.Rows(i)("FDisplayField"))
                        If Me.ShowNodeDataFullPath Then
                            Select Case LCase(ds.Rows(i)("FSQLColumnName"))
                                Case "fparentid"
                                    Dim masterdetail_master As Boolean
                                    Dim masterdetail_detail As Boolean
                                    ' FFullName replaces the display field when the source is
                                    ' t_itemgroup, when the tree has a non-zero data style and the
                                    ' source is this same table, or when the group table's class
                                    ' has FDataStyle 1.
                                    masterdetail_master = LCase(Trim(ds.Rows(i)("FSrcTable"))) = "t_itemgroup"
                                    If Me.TreeView1.SelectedDataStyle = 0 OrElse LCase(Trim(ds.Rows(i)("FSrcTable"))) <> LCase(TableName) Then
                                        masterdetail_detail = False
                                    Else
                                        masterdetail_detail = True
                                    End If
                                    If masterdetail_master Or masterdetail_detail Or (Not LCase(Trim(ds.Rows(i)("FSrcTable"))) = "t_itemgroup" AndAlso CnnMain.GetSingleValue("Select FDataStyle from t_ItemClass Where FSQLTableName='" & Replace(Me.GroupTableName, "'", "''") & "'") = 1) Then
                                        ismasterdetail_detail = True
                                    Else
                                        ismasterdetail_detail = False
                                    End If

                                Case Else
                                    ismasterdetail_detail = False
                            End Select
                            If ismasterdetail_detail Then
                                sqlstr = sqlstr & strRecView & ".FFullName As " & strFieldAlias & ","
                            Else
                                sqlstr = sqlstr & strRecView & "." & ds.Rows(i)("FDisplayField") & " As " & strFieldAlias & ","
                            End If
                        Else
                            sqlstr = sqlstr & strRecView & "." & ds.Rows(i)("FDisplayField") & " As " & strFieldAlias & ","
                        End If

                        ' When FParentID points at the group table, that table is joined and its
                        ' alias is kept in grouptablename_alias, which later node selections use
                        ' for the FNodeKey filter after rebuilding is skipped.
                        If LCase(ds.Rows(i)("FSQLColumnName")) = "fparentid" AndAlso LCase(Trim(ds.Rows(i)("FSrcTable"))) = LCase(Me.GroupTableName) Then
                            conditionstr = conditionstr & " Left Outer Join " & ds.Rows(i)("FSrcTable") & " " & strRecView & " On " & Me.TableName & "." & ds.Rows(i)("FSQLColumnName") & "=" & strRecView & "." & ds.Rows(i)("FSrcField")
                            If LCase(Me.GroupTableName) = "t_itemgroup" Or CnnMain.GetSingleValue("Select FDataStyle from t_ItemClass Where FSQLTableName='" & Replace(Me.GroupTableName, "'", "''") & "'") = 1 Then
                                ' FNodeKey is selected only for t_itemgroup or FDataStyle 1 group
                                ' tables. A FRecordViewProtect of 1 on this item class then keeps
                                ' root items (FParentID=0) or items whose group the user may view.
                                sqlstr = sqlstr & strRecView & ".FNodeKey,"
                                grouptablename_alias = strRecView
                                intGridSQLType = CnnMain.GetSingleValue("select FRecordViewProtect from t_ItemClass Where FItemClassID='" & Replace(Me.ItemClassID, "'", "''") & "'")
                                If intGridSQLType = 1 Then
                                    strWhere = strWhere & IIf(strWhere = "", " Where ", " And ") & "(" & TableName & ".FParentID=0 Or dbo.OperateAllow(" & grouptablename_alias & ".FViewableUsers," & UserID & ")=1)"
                                End If
                            Else
                                ' For any other group table, t_ItemGroup is also joined on the
                                ' group row's FParentID. The group table's class then decides the
                                ' check: mode 1 tests t_ItemGroup's viewable users and mode 2
                                ' tests the group row's own.
                                conditionstr = conditionstr & " Left Outer Join t_ItemGroup " & " On " & strRecView & "." & ds.Rows(i)("FSQLColumnName") & "=t_ItemGroup.FID"
                                grouptablename_alias = "t_ItemGroup"
                                intGridSQLType = CnnMain.GetSingleValue("select FRecordViewProtect from t_ItemClass Where FSQLTableName='" & Replace(Me.GroupTableName, "'", "''") & "'")
                                Select Case intGridSQLType
                                    Case 1
                                        strWhere = strWhere & IIf(strWhere = "", " Where ", " And ") & "(" & Me.TableName & ".FParentID=0 Or " & strRecView & ".FParentID=0 Or dbo.OperateAllow(" & grouptablename_alias & ".FViewableUsers," & UserID & ")=1)"
                                    Case 2
                                        strWhere = strWhere & IIf(strWhere = "", " Where ", " And ") & "(" & Me.TableName & ".FParentID=0 Or " & strRecView & ".FParentID=0 Or dbo.OperateAllow(" & strRecView & ".FViewableUsers," & UserID & ")=1)"
                                End Select
                            End If

                        ElseIf CustomGroupTableName <> "" AndAlso LCase(Trim(ds.Rows(i)("FSrcTable"))) = LCase(CustomGroupTableName) Then
                            ' A custom group table is joined and its alias recorded for node
                            ' filtering, but it adds no permission condition.
                            grouptablename_alias = strRecView
                            conditionstr = conditionstr & " Left Outer Join " & ds.Rows(i)("FSrcTable") & " " & strRecView & " On " & Me.TableName & "." & ds.Rows(i)("FSQLColumnName") & "=" & strRecView & "." & ds.Rows(i)("FSrcField")
                        Else
                            conditionstr = conditionstr & " Left Outer Join " & ds.Rows(i)("FSrcTable") & " " & strRecView & " On " & Me.TableName & "." & ds.Rows(i)("FSQLColumnName") & "=" & strRecView & "." & ds.Rows(i)("FSrcField")
                            ' Other lookups to a different table that have FRelDataProtectMap set
                            ' keep rows with no linked record (FID Is Null) or a linked record the
                            ' user may view, but only when the source class's FRecordViewProtect
                            ' is 2.
                            If LCase(ds.Rows(i)("FSrcTable")) <> LCase(TableName) AndAlso ds.Rows(i)("FRelDataProtectMap") Then
                                Select Case CnnMain.GetSingleValue("Select FRecordViewProtect from t_ItemClass Where FSQLTableName='" & Replace(ds.Rows(i)("FSrcTable"), "'", "''") & "'")
                                    Case 2
                                        strWhere = strWhere & IIf(strWhere = "", " Where ", " And ") & "(" & strRecView & ".FID Is Null Or dbo.OperateAllow(" & strRecView & ".FViewableUsers," & UserID & ")=1)"
                                End Select
                            End If
                        End If
                        Grid.Cols(i).FieldName = strFieldAlias
                    End If
                Else
                    ' The expression is the text after "sql:", cut at "local:" when that marker
                    ' comes later; e.g. "sql:A+B local:X" gives intpos1=1, intpos2=9 and
                    ' Mid(s,5,4)="A+B ". Positions found in the lowercased copy are valid in the
                    ' original because lowercasing keeps the length.
                    intpos2 = InStr(LCase(ds.Rows(i)("FExpress")), "local:")
                    If intpos1 > intpos2 Or intpos2 = 0 Then
                        strExpress = Mid(ds.Rows(i)("FExpress"), intpos1 + 4)
                    Else
                        strExpress = Mid(ds.Rows(i)("FExpress"), intpos1 + 4, intpos2 - intpos1 - 4)
                    End If
                    sqlstr = sqlstr & strExpress & " As " & ds.Rows(i)("FSQLColumnName") & ","
                    Grid.Cols(i).FieldName = ds.Rows(i)("FSQLColumnName")
                    Select Case ds.Rows(i)("FDataType")
                        Case "整数", "实数", "货币"
                            Grid.Cols(i).FieldType = EasyGrid.Column.FieldTypeEnum.Numeric
                            Grid.Cols(i).TextAlign = EasyGrid.Column.AlignEnum.Right

                        Case "日期"
                            Grid.Cols(i).FieldType = EasyGrid.Column.FieldTypeEnum.[Date]

                        Case "逻辑"
                            Grid.Cols(i).FieldType = EasyGrid.Column.FieldTypeEnum.[Boolean]
                            Grid.Cols(i).TextAlign = EasyGrid.Column.AlignEnum.Center

                        Case "颜色"
                            Grid.Cols(i).FieldType = EasyGrid.Column.FieldTypeEnum.Color
                    End Select
                End If
                Grid.Cols(i).Caption = ds.Rows(i)("FName")
                ' A protected property's column is visible only if it is flagged visible and
                ' EasyUser.CheckEnabled accepts its FViewableUsers list.
                If ds.Rows(i)("FProtect") Then
                    Grid.Cols(i).Visible = ds.Rows(i)("FVisible") AndAlso EasyUser.CheckEnabled(ds.Rows(i)("FViewableUsers"), 0)
                Else
                    Grid.Cols(i).Visible = ds.Rows(i)("FVisible")
                End If
                ' Visible2 copies Visible for every column except FID and FDisabled; FCheck gets
                ' it only when FPropType is above zero.
                Select Case ds.Rows(i)("FSQLColumnName")
                    Case "FID", "FDisabled"

                    Case "FCheck"
                        If ds.Rows(i)("FPropType") > 0 Then
                            Grid.Cols(i).Visible2 = Grid.Cols(i).Visible
                        End If
                    Case Else
                        Grid.Cols(i).Visible2 = Grid.Cols(i).Visible
                End Select
                ' Image and document columns are hidden after Visible2 has been set, so Visible2
                ' still keeps their configured visibility.
                Select Case ds.Rows(i)("FDataType")
                    Case "图像", "文档"
                        Grid.Cols(i).Visible = False
                End Select
            Next

            ' Record view protection 2 on this item class limits rows to those whose own
            ' FViewableUsers allow the current user.
            If Me.RecordViewProtect = 2 Then
                strWhere = strWhere & IIf(strWhere = "", " Where ", " And ") & "dbo.OperateAllow(" & TableName & ".FViewableUsers," & UserID & ")=1"
            End If
            ' Columns 0 and 1 are hidden whatever their FVisible setting.
            Grid.Cols(0).Visible = False
            Grid.Cols(1).Visible = False

            ' The last character, the trailing comma, is cut off, and strWhere already begins with
            ' " Where " when it holds any condition.
            SourceString = VB.Left(sqlstr, Len(sqlstr) - 1) & " " & conditionstr & strWhere
            Grid.UpdateTableName = TableName
        End If

        ' The retrieve event lets a handler return an extra AttachFilter for this item class and
        ' table, and that filter is appended below.
        EventArgs = New EventHandler.BasicOnRetrieveDataEventArgs()

        EventArgs._ItemClassID = Me.ItemClassID
        EventArgs._TableName = strTableName

        IEventHandler._BasicOnRetrieveData(EventArgs)
        If Not EventArgs.AttachFilter Is Nothing Then
            tmpBasicAttachFilter = EventArgs.AttachFilter
        End If
        EventArgs = Nothing

        ' blnWhere records whether the SQL already has a WHERE, so that each appended filter
        ' starts with " Where " the first time and " And " after that.
        intpos1 = EasyWhere.FindSQLWhere(SourceString)
        If intpos1 > 0 Then
            blnWhere = True
        End If

        ' The temporary filter is dropped while cmdMore is pressed, and the fixed filter, event
        ' filter, disabled-row filter and user filter follow in that order.
        If TempAttachFilter <> "" AndAlso Not cmdMore.Pressed Then
            Grid.SourceString = SourceString & IIf(blnWhere, " And ", " Where ") & "(" & TempAttachFilter & ")"
            blnWhere = True
        Else
            Grid.SourceString = SourceString
        End If

        If FixedAttachFilter <> "" Then
            Grid.SourceString = Grid.SourceString & IIf(blnWhere, " And ", " Where ") & "(" & FixedAttachFilter & ")"
            blnWhere = True
        End If

        If tmpBasicAttachFilter <> "" Then
            Grid.SourceString = Grid.SourceString & IIf(blnWhere, " And ", " Where ") & "(" & tmpBasicAttachFilter & ")"
            blnWhere = True
        End If

        ' Rows whose FDisabled is not 0 are left out unless ShowDisabled is set.
        If Me.ShowDisabled = False Then
            Grid.SourceString = Grid.SourceString & IIf(blnWhere, " And ", " Where ") & TableName & ".FDisabled=0"
            blnWhere = True
        End If

        If Me.AttachFilterSQL <> "" Then
            Grid.SourceString = Grid.SourceString & IIf(blnWhere, " And ", " Where ") & Me.AttachFilterSQL
            blnWhere = True
        End If

        ' An empty Tag marks the first load, which follows the open-time retrieve setting instead
        ' of the selected node. A None type is resolved once from RetrieveAtOpen.
        If TreeView1.Tag = "" Then
            Select Case Me.RetrieveAtOpenType
                Case RetrieveAtOpenEnum.None
                    If Me.RetrieveAtOpen Then
                        Me.RetrieveAtOpenType = RetrieveAtOpenEnum.Retrieve
                    Else
                        Me.RetrieveAtOpenType = RetrieveAtOpenEnum.NoRetrieve
                    End If
            End Select

            Select Case Me.RetrieveAtOpenType
                Case RetrieveAtOpenEnum.Retrieve
                    ' The open-time retrieve orders by FCode alone, ignoring AttachOrderBy, and
                    ' then scrolls to the row whose FCode matches LocationCode.
                    Grid.SourceString = Grid.SourceString & " Order by " & TableName & ".FCode"
                    Grid.Retrieve()
                    If LocationCode <> "" Then
                        Grid.ScrollToRow(Grid.FindRow(LocationCode, 0, "FCode", False, True, True))
                    End If

                Case RetrieveAtOpenEnum.NoRetrieve
                    '等待使用快速查询条件进行数据的读取
                    If LocationCode <> "" Then
                        ' With a location code, only the item with that exact code is loaded.
                        Grid.SourceString = Grid.SourceString & IIf(blnWhere, " And ", " Where ") & TableName & ".FCode='" & Replace(LocationCode, "'", "''") & "'"
                        Grid.Retrieve()
                    Else
                        ' A non-manager form with a temporary filter loads its filtered rows at
                        ' once.
                        If Me.Manager = False AndAlso TempAttachFilter <> "" Then
                            Grid.SourceString = Grid.SourceString & " Order by " & IIf(AttachOrderBy = "", TableName & ".FCode", AttachOrderBy)
                            Grid.Retrieve()
                        Else
                            ' Otherwise the condition 1<>1 returns no rows, so the grid opens
                            ' empty with its columns until a quick query supplies conditions.
                            Grid.SourceString = Grid.SourceString & IIf(blnWhere, " And ", " Where ") & "1<>1 Order by " & IIf(AttachOrderBy = "", TableName & ".FCode", AttachOrderBy)
                            Grid.Retrieve()
                        End If
                    End If
            End Select
            ' Tag is set to "1" so later selections take the node-based branch.
            TreeView1.Tag = "1"

        Else
            ' With all levels shown, the root node lists every row. A group node matches all
            ' descendants by FNodeKey prefix, e.g. key "01" matches "01" and "0102", and falls
            ' back to direct children by SelectedNID when the node has no key.
            If Me.ShowAllLever Then
                If e.Node.Parent Is Nothing Then
                    Grid.SourceString = Grid.SourceString & " Order by " & IIf(AttachOrderBy = "", TableName & ".FCode", AttachOrderBy)
                Else
                    If TreeView1.SelectedGroupNodeKey <> "" Then
                        Grid.SourceString = Grid.SourceString & IIf(blnWhere, " And ", " Where ") & grouptablename_alias & ".FNodeKey" & " Like '" & Replace(TreeView1.SelectedGroupNodeKey, "'", "''") & "%'" & " Order by " & IIf(AttachOrderBy = "", TableName & ".FCode", AttachOrderBy)
                    Else
                        Grid.SourceString = Grid.SourceString & IIf(blnWhere, " And ", " Where ") & TableName & ".FParentID=" & TreeView1.SelectedNID & " Order by " & IIf(AttachOrderBy = "", TableName & ".FCode", AttachOrderBy)
                    End If
                End If
            Else
                ' Without all levels, only direct children are listed. The group ID is used for
                ' t_itemgroup or FDataStyle 1 group tables, then SelectedNID when it is positive,
                ' and otherwise FParentID=-1.
                If LCase(GroupTableName) = "t_itemgroup" Or CnnMain.GetSingleValue("Select FDataStyle from t_ItemClass Where FSQLTableName='" & Replace(Me.GroupTableName, "'", "''") & "'") = 1 Then
                    Grid.SourceString = Grid.SourceString & IIf(blnWhere, " And ", " Where ") & TableName & ".FParentID=" & TreeView1.SelectedGroupID & " Order by " & IIf(AttachOrderBy = "", TableName & ".FCode", AttachOrderBy)
                ElseIf TreeView1.SelectedNID > 0 Then
                    Grid.SourceString = Grid.SourceString & IIf(blnWhere, " And ", " Where ") & TableName & ".FParentID=" & TreeView1.SelectedNID & " Order by " & IIf(AttachOrderBy = "", TableName & ".FCode", AttachOrderBy)
                Else
                    Grid.SourceString = Grid.SourceString & IIf(blnWhere, " And ", " Where ") & TableName & ".FParentID=-1 Order by " & IIf(AttachOrderBy = "", TableName & ".FCode", AttachOrderBy)
                End If
            End If
            Grid.Retrieve()
        End If

        ' On the first load for a table, columns are autosized before the saved layout is read
        ' under the same grid ID, so saved settings take precedence over the autosized widths.
        If CurGridID <> "EasyBase-" & strTableName Then
            CurGridID = "EasyBase-" & strTableName
            Grid.AutoSizeCols(False)
            EasyUser.ReadGridSetting(Grid, "EasyBase-" & TableName)
        End If

        Grid.Redraw = True
        stbState.Text = EasyUser.GetLanguageText("Basic.frmBasicItemManager.StatusBar.stbState1", "就绪")
    End Sub
End Class
