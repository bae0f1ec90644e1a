' Builds the query-parameter grid for a filter form and keeps its splitter layout. BuildParaGrid
' reads parameter definitions from t_r_sql_para_field and fills one row per parameter. Each row
' gets a lookup SQL, a fixed filter taken from that SQL's WHERE part, and a '@' test query. Row
' values come from the form's Parameters collection, so the collection is created and initialised
' before any row is filled. The grid's event handlers are attached only after all rows exist. Two
' other handlers move the edit-button panel when the splitter moves and store the splitter
' position per query when the form closes.
Option Explicit On

Imports Easy
Imports Easy.Win
Imports C1.Win.C1Command
Imports Easy.Win.MiriBex
Imports Easy.Win.EasyGrid


Partial Friend Class FrmGetWhere
    Inherits System.Windows.Forms.Form

#Region "Declare"

#End Region
#Region "格式化"

    ''' <summary>
    ''' Expects an empty grid, because each call adds all thirteen columns and all four event
    ''' handlers again. Many hidden columns and cell Tags carry per-parameter metadata that the grid
    ''' event handlers read later.
    ''' </summary>
    Private Sub BuildParaGrid(ByVal QueryID As String, ByVal QueryType As QueryTypeEnum, ByVal Grid As EasyGrid)
        ' The description format is read only while it is still empty, so a value set earlier is
        ' kept.
        If FilterParaDescFormat = "" Then
            FilterParaDescFormat = CnnMain.GetSingleValue("Select FParaDescFormat from t_r_sql_para Where FQueryID='" &
            Replace(QueryID, "'", "''") & "' And FQueryType=" & QueryType)
        End If

        AppendQueryType = QueryType

        ' Dragging, sorting and row selection are switched off so rows stay in FIndex order and
        ' users edit cell by cell.
        Grid.AllowDragging() = 0
        Grid.AllowEditing = True
        Grid.AllowSorting() = 0
        Grid.BorderStyle() = 3
        Grid.SelectionMode() = 0
        ' InputValue is the column marked as the grid's extended column.
        Grid.ExtendColName(False) = "InputValue"

        Dim drField As DataRow
        With Grid.Cols.Add
            .FieldName = "ParaName"
            .Visible = False
        End With
        With Grid.Cols.Add
            .FieldName = "Item"
            .Caption = EasyUser.GetLanguageText("Report.Parameters.TabControlWhere.TabPageWhere.Grid.Item", "项目")
            .Width = 110
            .AllowEditing = False
            .BackColor = Color.FromArgb(255, 255, 225)
        End With
        With Grid.Cols.Add
            .FieldName = "Operater"
            .Caption = EasyUser.GetLanguageText("Report.Parameters.TabControlWhere.TabPageWhere.Grid.Operater", "操作符")
            .Width = 50
        End With
        With Grid.Cols.Add
            .FieldName = "DataType"
            .FieldType = EasyGrid.Column.FieldTypeEnum.cvStandard
            .Visible = False
        End With
        With Grid.Cols.Add
            .FieldName = "SourceString"
            .Visible = False
        End With
        With Grid.Cols.Add
            .FieldName = "FixedFilter"
            .Visible = False
        End With
        With Grid.Cols.Add
            .FieldName = "DynamicFilter"
            .Visible = False
        End With
        With Grid.Cols.Add
            .FieldName = "ColumnInfo"
            .Visible = False
        End With
        With Grid.Cols.Add
            .FieldName = "InputValue"
            .FieldType = EasyGrid.Column.FieldTypeEnum.cvString
            .TextAlign = EasyGrid.Column.AlignEnum.cvCenter
            .Caption = EasyUser.GetLanguageText("Report.Parameters.TabControlWhere.TabPageWhere.Grid.InputValue", "值")
            .Width = 150
        End With
        With Grid.Cols.Add
            .FieldName = "ReturnValue"
            .Visible = False
        End With
        With Grid.Cols.Add
            .FieldName = "DescriptValue"
            .Visible = False
        End With

        With Grid.Cols.Add
            .FieldName = "Comment"
            .Caption = EasyUser.GetLanguageText("Report.Parameters.TabControlWhere.TabPageWhere.Grid.Comment", "说明")
            .Width = 80
            .AllowEditing = False
            .BackColor = Color.FromArgb(255, 255, 225)
        End With

        With Grid.Cols.Add
            .FieldName = "MustInput"
            .FieldType = EasyGrid.Column.FieldTypeEnum.cvBoolean
            .Visible = False
        End With
        '设置必要的默认值

        Dim dt As DataTable
        Dim StartPos As Integer
        Dim FilterFun As String
        Dim SrcQuerySQL As String
        Dim Orderby As String
        Dim Use_Where As Boolean
        Dim QuerySourceID As String
        Dim ParentID As String
        Dim AttachFilter As String
        Dim WhereStr As String
        Dim TestWhere As String
        Dim DYN_FIXED_FILTER As String
        Dim GroupTableName As String
        Dim ItemClassID As String
        Dim MainBillSourceID As String
        Dim MainBillFrom As String

        '为了兼容打开旧的界面.必须在这里调用一下.
        If Parameters Is Nothing Then
            ' SetInitParameter must run before the row loop, because every row reads
            ' Parameters.Item(FParaName) below.
            Parameters = New ParameterCollection
            SetInitParameter(QueryID, QueryType, Parameters, Nothing, MainBillSourceID, MainBillFrom)
            '必须在这次取得参数设置.
            InitSetParaGrid = True
        End If
        ' FIndex ordering fixes the display order of the parameters. A query with no matching rows
        ' leaves the grid with columns and no rows.
        dt = CnnMain.GetDataTable("Select * from t_r_sql_para_field Where FQueryID='" & Replace(QueryID, "'", "''") &
                                 "' And FQueryType=" & QueryType & " Order by FIndex")
        For Each drField In dt.Rows
            With Grid.Rows.Add
                .Item("ParaName", True) = drField("FParaName")
                .Item("Item", True) = drField("FCaption")
                .Item("Operater", True) = drField("FOperator")
                .Cell("Operater").Tag = drField("FOperatorFixed") '操作符不可修改标志
                .Item("Comment", True) = drField("FComment")
                .Item("DataType", True) = drField("FDataType")
                ' Data type 4 turns the value cell into a check box instead of free text.
                If drField("FDataType") = 4 Then '当类型为开关量时.改为开关量.
                    Grid.SetCellCheck(.Index, "InputValue", 2)
                End If
                '当类型为对话框时.则增加其折叠后所关联的列的值的设置.
                .Cell("DataType").Tag = drField("FEditMask")
                .Cell("InputValue").Tag = drField("FFilterField")
                .Cell("ReturnValue").Tag = drField("FSrcField")
                .Cell("DescriptValue").Tag = drField("FDisplayField")
                .Item("ColumnInfo", True) = drField("FColumnInfo")
                .Cell("ColumnInfo").Tag = drField("FSrcTable")
                .Item("MustInput", True) = drField("FMustInput")
                .Item("FixedFilter", True) = "" '必须初始化此值
                .Cell("MustInput").Tag = drField("FDynFixedAttachFilter") '将动态附加限制存放于此单元格的Tag中
                .Cell("Comment").Tag = drField("FDynTempAttachFilter") '将动态临时附加限制存放于此单元格的Tag中

                ' These three values come from the parameter of the same name. InputValue holds
                ' what the user sees, and ReturnValue and DescriptValue hold the resolved value
                ' and its description.
                .Item("InputValue", True) = Parameters.Item(drField("FParaName")).InputValue
                .Item("ReturnValue", True) = Parameters.Item(drField("FParaName")).Value
                .Item("DescriptValue", True) = Parameters.Item(drField("FParaName")).Descript
                '取得值得来源,分三类来处理
                '如果是list:为头,表明是取得公式编辑器中定义的值
                '如果是select.为头.表明是取得具体的SQL表达式,这时候用传入的条件进行替换,因为有些用法无法直接修改
                '参数本身所支持的过滤条件.所以区分出来,以便将条件文本进行合并.
                SrcQuerySQL = drField("FSourceString")
                ' An empty source or a list: source needs no SQL processing. The raw string is
                ' stored as SourceString, and the Tag is left without a test query.
                If SrcQuerySQL = "" OrElse LCase(Strings.Left(SrcQuerySQL, 5)) = "list:" Then GoTo NextField '直接跳转到下一步
                ' A source already written as "select ..." is used as it is. The query:, bill: and
                ' basic: prefixes are expanded into SQL first. Any other prefix leaves the string
                ' unchanged.
                If LCase(Strings.Left(SrcQuerySQL, 7)) <> "select " Then
                    AttachFilter = ""
                    Select Case True
                        Case LCase(Strings.Left(SrcQuerySQL, 6)) = "query:"
                            '来自报表的数据源,
                            StartPos = InStr(SrcQuerySQL, " ")
                            If StartPos = 0 Then
                                QuerySourceID = Mid(SrcQuerySQL, 7)
                            Else
                                QuerySourceID = Mid(SrcQuerySQL, 7, StartPos - 7)
                            End If
                            If StartPos > 0 Then
                                AttachFilter = Trim(Mid(SrcQuerySQL, StartPos + 1))
                            End If
                            SrcQuerySQL = MiriBex.GetQuerySQL(QuerySourceID, 1)
                        Case LCase(Strings.Left(SrcQuerySQL, 5)) = "bill:"
                            StartPos = InStr(SrcQuerySQL, " ")
                            If StartPos = 0 Then
                                ParentID = Mid(SrcQuerySQL, 6)
                            Else
                                ParentID = Mid(SrcQuerySQL, 6, StartPos - 6)
                            End If
                            If StartPos > 0 Then
                                AttachFilter = Trim(Mid(SrcQuerySQL, StartPos + 1))
                            End If
                            '取得对应的单据的基本SQL语句
                            SrcQuerySQL = MiriBex.GetBillBaseSQL(ParentID, True)
                            ' A default ordering by bill number is added only when the attached
                            ' filter brings no " order " clause of its own. A filter that starts
                            ' with "order " has no leading space, so it still gets this default,
                            ' but the replacement step below overwrites it.
                            If InStrRev(LCase(AttachFilter), " order ") = 0 Then
                                SrcQuerySQL = SrcQuerySQL & " Order By " & drField("FSrcTable") & ".FBillNo"
                            End If
                        Case LCase(Strings.Left(SrcQuerySQL, 6)) = "basic:"
                            '找到对话框的取值SQL语句,并对基本语句进行赋值
                            StartPos = InStr(SrcQuerySQL, " ")
                            If StartPos = 0 Then
                                FilterFun = Mid(SrcQuerySQL, 7)
                            Else
                                FilterFun = Mid(SrcQuerySQL, 7, StartPos - 7)
                            End If
                            If StartPos > 0 Then
                                AttachFilter = Trim(Mid(SrcQuerySQL, StartPos + 1))
                            End If
                            SrcQuerySQL = EasyBase.GetBasicSQL(FilterFun, True)
                            ' Basic-data lookups default to ordering by FCode under the same rule.
                            If InStrRev(LCase(AttachFilter), " order ") = 0 Then
                                SrcQuerySQL = SrcQuerySQL & " Order By " & drField("FSrcTable") & ".FCode"
                            End If
                    End Select
                    If AttachFilter <> "" Then
                        WhereStr = ""
                        ' Only the ORDER BY tail of the attached filter becomes WhereStr. A filter
                        ' starting with "order " is used whole, with a space added in front.
                        ' Otherwise the text from the last " order " onward is taken, and a filter
                        ' without one yields nothing.
                        Select Case True
                            Case Strings.Left(LCase(AttachFilter), 6) = "where "
                                StartPos = InStrRev(LCase(AttachFilter), " order ")
                                If StartPos > 0 Then
                                    WhereStr = Mid(AttachFilter, StartPos)
                                End If
                            Case Strings.Left(LCase(AttachFilter), 6) = "order "
                                WhereStr = " " & AttachFilter
                            Case Else
                                StartPos = InStrRev(LCase(AttachFilter), " order ")
                                If StartPos > 0 Then
                                    WhereStr = Mid(AttachFilter, StartPos)
                                End If
                        End Select
                        '对WHERE部分进行替换.否则截取并查找是否有where匹配
                        If WhereStr <> "" Then
                            ' The new ordering replaces everything from the source SQL's last "
                            ' order ", or is appended when the SQL has none.
                            StartPos = InStrRev(LCase(SrcQuerySQL), " order ")
                            If StartPos > 0 Then
                                SrcQuerySQL = Strings.Left(SrcQuerySQL, StartPos - 1) & WhereStr
                            Else
                                SrcQuerySQL = SrcQuerySQL & WhereStr
                            End If
                        End If
                    End If
                End If
                '查找是否有order by字符串
                Orderby = ""
                ' ORDER BY is split off here so that conditions can be appended to the WHERE part.
                ' It is reattached afterwards.
                StartPos = InStrRev(LCase(SrcQuerySQL), " order ")
                If StartPos > 0 Then
                    Orderby = Mid(SrcQuerySQL, StartPos)
                    SrcQuerySQL = Strings.Left(SrcQuerySQL, StartPos - 1)
                End If
                Use_Where = False
                ' StartPos is kept from here. BracketSQLWhere reuses it below, so nothing may
                ' reassign it before that call.
                StartPos = FindSQLWhere(SrcQuerySQL)
                If StartPos > 0 Then
                    ' FixedFilter keeps the text starting seven characters past the position
                    ' FindSQLWhere returns. When no WHERE is found it stays "".
                    .Item("FixedFilter", True) = Mid(SrcQuerySQL, StartPos + 7)
                    Use_Where = True
                End If
                '对动态附加限制进行设置
                TestWhere = SrcQuerySQL
                DYN_FIXED_FILTER = ""
                ' FRecordViewProtect of the item class whose SQL table is FSrcTable chooses the
                ' row-visibility filter. Values other than 1 or 2, including no class at all, add
                ' none.
                Select Case CnnMain.GetSingleValue("Select FRecordViewProtect from t_ItemClass Where FSQLTableName='" & Replace(drField("FSrcTable") & "", "'", "''") & "'")
                    Case 1
                        ItemClassID = CnnMain.GetSingleValue("Select FItemClassID from t_ItemClass Where FSQLTableName='" & Replace(drField("FSrcTable") & "", "'", "''") & "'")
                        GroupTableName = CnnMain.GetSingleValue("Select FGroupTableName from t_ItemClass Where FItemClassID='" & Replace(ItemClassID, "'", "''") & "'")
                        ' Mode 1 shows items at the top level (FParentID=0) or inside a group the
                        ' user may view. When the group table is t_itemgroup, the group lookup is
                        ' also narrowed to this item class.
                        DYN_FIXED_FILTER = "(" & drField("FSrcTable") & ".FParentID=0 Or " & drField("FSrcTable") & ".FParentID In " & _
                            "(Select FID from " & GroupTableName & " Where " & IIf(LCase(GroupTableName) = "t_itemgroup",
                                                                                   "FItemClassID='" & _
                            Replace(ItemClassID, "'", "''") & "'", "") & IIf(LCase(GroupTableName) = "t_itemgroup", " And ", "") & "dbo.OperateAllow(FViewableUsers," & UserID & ")=1))"
                    Case 2
                        ' Mode 2 checks the viewable-user list on each item row itself.
                        DYN_FIXED_FILTER = "dbo.OperateAllow(" & drField("FSrcTable") & ".FViewableUsers," & UserID & ")=1"
                End Select
                If DYN_FIXED_FILTER <> "" Then
                    If Use_Where Then
                        ' An existing WHERE is bracketed before " And " is appended, so the added
                        ' condition cannot be absorbed by an OR in the original condition.
                        ' TestWhere is resynced to the bracketed text.
                        SrcQuerySQL = BracketSQLWhere(SrcQuerySQL, StartPos)
                        TestWhere = SrcQuerySQL
                    End If
                    ' Both the lookup SQL and the test SQL receive the same condition, with "
                    ' Where " used only when no WHERE clause exists yet.
                    SrcQuerySQL = SrcQuerySQL & IIf(Use_Where, " And ", " Where ") & DYN_FIXED_FILTER
                    TestWhere = TestWhere & IIf(Use_Where, " And ", " Where ") & DYN_FIXED_FILTER
                    Use_Where = True
                End If
                ' Only the lookup SQL gets its ORDER BY back. The test SQL stays unordered because
                ' SQL Server rejects ORDER BY inside a derived table without TOP.
                SrcQuerySQL = SrcQuerySQL & Orderby
                ' The test query wraps the filtered source as derived table a and compares the
                ' filter field with a '@' placeholder. For example, FFilterField "FNumber" gives
                ' "... a Where FNumber='@'".
                TestWhere = "Select a.* from (" & TestWhere & ") a Where " & drField("FFilterField") & "='@'"
                .Cell("SourceString").Tag = TestWhere
NextField:
                ' Both the processed branch and the skipped branch reach this label, so every row
                ' gets a SourceString value.
                .Item("SourceString", True) = SrcQuerySQL
                ' Hidden parameters are still loaded with their values and SQL. Only their row is
                ' not shown.
                .Visible = drField("FVisible")

            End With
        Next
        ' The handlers are attached after population, so filling the rows fires none of them.
        AddHandler Grid.EnterCell, AddressOf GridWhere_EnterCell
        AddHandler Grid.Click, AddressOf GridWhere_Click
        AddHandler Grid.ItemChanged, AddressOf GridWhere_ItemChanged
        AddHandler Grid.BeforeEdit, AddressOf GridWhere_BeforeEdit
    End Sub

    ''' <summary>
    ''' Keeps the edit-button panel just below the splitter while the container is visible. Its top
    ''' is the split position plus the first tab page's top plus 8 * rt, and it is aligned with
    ''' btnOk.
    ''' </summary>
    Private Sub SplitContainer_SplitterMoved(ByVal sender As Object, ByVal e As SplitterEventArgs)
        If sender.Visible Then
            pnlEditbtn.Top = e.SplitY + TabControlWhere.TabPages(0).Top + 8 * rt
            pnlEditbtn.Left = btnOk.Left
        End If
    End Sub
    ''' <summary>
    ''' The splitter position is saved only when TabPageWhere.Tag holds a SplitContainer. Otherwise
    ''' nothing is stored.
    ''' </summary>
    Private Sub FrmGetWhere_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        If TypeOf TabPageWhere.Tag Is SplitContainer Then
            ' The key separates query type, query and attached filter. For example, type 1, query
            ' "R01" and no AttachFilterID give "w-1-R01-SplD", and an AttachFilterID "F2" gives
            ' "w-1-R01-F2-SplD".
            EasyUser.SaveLocalValue("w-" & QueryType & "-" & QueryID & IIf(AttachFilterID = "", "", "-" & AttachFilterID) & "-" & "SplD", TabPageWhere.Tag.SplitterDistance)
        End If


    End Sub

#End Region

End Class
