' Loads the filter-parameter dialog for one query and fills its controls. When no parameter field
' is styled 'Use:1', it builds one grid row per field from t_r_sql_para_field and turns each
' field's source string into a lookup SQL. Otherwise it hides the grid and hands QueryID,
' QueryType, Parameters and FilterParaDescFormat to ParasFilter1. It then lists the private saved
' filter projects from a local SQLite store in the tree and copies current values from Parameters
' into whichever editor is visible. Finally it reads and clears the shared FilterExpandSupport,
' FilterExpandToMyReportsAllow and FilterProjName values.
Imports System.Data.SqlClient
Imports Easy.Win.DB
Imports Easy.Win.EasyGrid
Imports Easy.Win.MiriBex
Imports Easy.Win.MainMenu

Partial Friend Class FrmGetParameter
    Inherits System.Windows.Forms.Form

    Private Sub FrmGetParameter_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Skin and language are applied only when configured, so the designer text stays as the
        ' fallback in the default language.
        If Not (EasyUser.Skin Is Nothing) Then
            EasyUser.SetSkin(Me)
            C1ContextMenu1.BackColor = EasyUser.Skin.CommandBackColor
        End If
        If EasyUser.IsDefaultLanguage = False Then
            EasyUser.SetFormLanguage("Report.FilterDialog.Parameters", Me)
            TreeView1.Nodes(0).Text = EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.PrivateProject", "私有方案")
            TreeView1.Nodes(1).Text = EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.PublicProject", "共享方案")

            EasyUser.SetCommandLanguage("Report.FilterDialog.CustomFilter.Menu", C1CommandHolder1)
        End If
        EasyComboBox1.Connection = CnnAccount
        EasyComboBox1.TextBox.ShowModalButton = True

        ' The description format is read from the database only when the caller left it empty, so
        ' a value that was passed in takes precedence.
        If FilterParaDescFormat = "" Then
            FilterParaDescFormat = CnnMain.GetSingleValue("Select FParaDescFormat from t_r_sql_para Where FQueryID='" & Replace(QueryID, "'", "''") & "' And FQueryType=" & CInt(QueryType))
        End If

        Dim var_rs As DataTable

        Dim var_sql As String
        Dim I As Integer

        ' A single field whose FStyle starts with 'Use:1' switches the whole dialog to
        ' ParasFilter1; the grid path runs only when the count is zero.
        If CnnMain.GetSingleValue("Select count(*) from t_r_sql_para_field Where FQueryType=" & CInt(QueryType) & " And FQueryID='" & Replace(QueryID, "'", "''") & "' And IsNull(FStyle,'') like 'Use:1%'") = 0 Then
            var_rs = CnnMain.GetDataTable("Select * from t_r_sql_para_field Where FQueryID='" & Replace(QueryID, "'", "''") & "' And FQueryType=" & CInt(QueryType) & " Order by FIndex")
            With Grid
                For Each row As DataRow In var_rs.Rows
                    Dim r As Easy.Win.EasyGrid.RowCollection.Row
                    r = .Rows.Add
                    r("ParaName") = row("FParaName")
                    r("Item") = row("FCaption")
                    ' Field metadata that is not shown is kept in cell Tags, so later grid code
                    ' can read it from the same row.
                    r.Cell("Operater").Tag = row("FOperatorFixed")
                    r("Comment") = row("FComment")
                    r("DataType") = row("FDataType")
                    ' Fields of data type 4 get a checkbox in InputValue instead of typed text.
                    If row("FDataType") = 4 Then
                        Grid.SetCellCheck(r.Index, "InputValue", C1.Win.C1FlexGrid.CheckEnum.Unchecked)
                    End If
                    r.Cell("DataType").Tag = row("FEditMask")
                    r.Cell("InputValue").Tag = row("FFilterField")
                    r.Cell("ReturnValue").Tag = row("FSrcField")
                    r.Cell("DescriptValue").Tag = row("FDisplayField")
                    r("ColumnInfo") = row("FColumnInfo")
                    r.Cell("ColumnInfo").Tag = row("FSrcTable")
                    r("MustInput") = row("FMustInput")
                    r("FixedFilter") = ""
                    r.Cell("MustInput").Tag = row("FDynFixedAttachFilter")
                    r.Cell("Comment").Tag = row("FDynTempAttachFilter")
                    Dim var_sourceString As String
                    var_sourceString = row("FSourceString")
                    var_sql = var_sourceString
                    ' An empty source or one starting with 'list:' is left untouched and gets no
                    ' SourceString tag; every other source becomes lookup SQL.
                    If var_sql <> "" AndAlso LCase(Strings.Left(var_sql, 5)) <> "list:" Then
                        If LCase(Strings.Left(var_sql, 7)) <> "select " Then
                            Dim var_Other As String
                            var_Other = ""
                            Select Case True
                                Case LCase(Strings.Left(var_sql, 6)) = "query:"
                                    Dim var_FQueryID As String
                                    ' A prefixed source is the prefix, a code, then optional extra
                                    ' text. For example, 'query:ABC where x' has its first space
                                    ' at 10, so Mid(var_sql, 7, 3) gives 'ABC' and var_Other is
                                    ' 'where x'.
                                    I = InStr(var_sql, " ")
                                    If I = 0 Then
                                        var_FQueryID = Mid(var_sql, 7)
                                    Else
                                        var_FQueryID = Mid(var_sql, 7, I - 7)
                                    End If
                                    If I > 0 Then
                                        var_Other = Trim(Mid(var_sql, I + 1))
                                    End If
                                    var_sql = MiriBex.GetQuerySQL(var_FQueryID, 1)
                                Case LCase(Strings.Left(var_sql, 5)) = "bill:"
                                    Dim var_FParentCode As String
                                    I = InStr(var_sql, " ")
                                    If I = 0 Then
                                        var_FParentCode = Mid(var_sql, 6)
                                    Else
                                        var_FParentCode = Mid(var_sql, 6, I - 6)
                                    End If
                                    If I > 0 Then
                                        var_Other = Trim(Mid(var_sql, I + 1))
                                    End If
                                    var_sql = MiriBex.GetBillBaseSQL(var_FParentCode, True)
                                    ' The default FBillNo order is added only if the extra text
                                    ' has no ' order '. Extra text that starts with 'order ' has
                                    ' no leading space, so the default is added here and replaced
                                    ' further down.
                                    If InStrRev(LCase(var_Other), " order ") = 0 Then
                                        var_sql = var_sql & " Order By " & row("FSrcTable") & ".FBillNo"
                                    End If
                                Case LCase(Strings.Left(var_sql, 6)) = "basic:"
                                    Dim var_FParentCode As String
                                    I = InStr(var_sql, " ")
                                    If I = 0 Then
                                        var_FParentCode = Mid(var_sql, 7)
                                    Else
                                        var_FParentCode = Mid(var_sql, 7, I - 7)
                                    End If
                                    If I > 0 Then
                                        var_Other = Trim(Mid(var_sql, I + 1))
                                    End If
                                    var_sql = EasyBase.GetBasicSQL(var_FParentCode, True)
                                    If InStrRev(LCase(var_Other), " order ") = 0 Then
                                        var_sql = var_sql & " Order By " & row("FSrcTable") & ".FCode"
                                    End If
                            End Select
                            ' Only an ordering part of the extra text reaches the SQL. For
                            ' example, 'basic:X order by FName' first gets ' Order By T.FCode'.
                            ' Then var_Where becomes ' order by FName' and replaces everything
                            ' from the last ' order ' onward.
                            If var_Other <> "" Then

                                Dim var_Where As String
                                var_Where = ""
                                Select Case True
                                    ' For text starting with 'where ', only the part from its last
                                    ' ' order ' is kept, and that part keeps its leading space.
                                    Case Strings.Left(LCase(var_Other), 6) = "where "
                                        I = InStrRev(LCase(var_Other), " order ")
                                        If I > 0 Then
                                            var_Where = Mid(var_Other, I)
                                        End If
                                    Case Strings.Left(LCase(var_Other), 6) = "order "
                                        var_Where = " " & var_Other
                                    Case Else
                                        I = InStrRev(LCase(var_Other), " order ")
                                        If I > 0 Then
                                            var_Where = Mid(var_Other, I)
                                        End If
                                End Select
                                If var_Where <> "" Then
                                    ' Cutting at the last ' order ' replaces an existing ORDER BY
                                    ' rather than adding a second one.
                                    I = InStrRev(LCase(var_sql), " order ")
                                    If I > 0 Then
                                        var_sql = Strings.Left(var_sql, I - 1) & var_Where
                                    Else
                                        var_sql = var_sql & var_Where
                                    End If

                                End If

                            End If

                        End If


                        Dim var_Order As String
                        var_Order = ""
                        ' The trailing order clause is removed here and added back after the
                        ' row-visibility filter, so that filter lands before ORDER BY.
                        I = InStrRev(LCase(var_sql), " order ")
                        If I > 0 Then
                            var_Order = Mid(var_sql, I)
                            var_sql = Strings.Left(var_sql, I - 1)
                        End If
                        Dim var_HasWhere As Boolean
                        var_HasWhere = False
                        ' When FindSQLWhere reports a position, the text from seven characters
                        ' past it is stored as the row's FixedFilter, and later conditions are
                        ' joined with And instead of Where.
                        I = FindSQLWhere(var_sql)
                        If I > 0 Then
                            r("FixedFilter") = Mid(var_sql, I + 7)
                            var_HasWhere = True
                        End If
                        Dim var_sql2 As String
                        var_sql2 = var_sql
                        Dim var_filterSQL As String
                        var_filterSQL = ""
                        Dim var_RecordViewProtect As Object
                        ' FRecordViewProtect on the source table's item class picks the row
                        ' filter. With 1, visibility is checked on the parent group; with 2, it is
                        ' checked on each record's own FViewableUsers. Any other value adds no
                        ' filter.
                        var_RecordViewProtect = CnnMain.GetSingleValue("Select FRecordViewProtect from t_ItemClass Where FSQLTableName='" & row("FSrcTable") & "'")
                        If var_RecordViewProtect = 1 Then
                            Dim var_FItemClassID As String
                            var_FItemClassID = CnnMain.GetSingleValue("Select FItemClassID from t_ItemClass Where FSQLTableName='" & row("FSrcTable") & "'")
                            Dim var_FGroupTableName As String
                            var_FGroupTableName = CnnMain.GetSingleValue("Select FGroupTableName from t_ItemClass Where FItemClassID='" & var_FItemClassID & "'")
                            ' Records at the root (FParentID=0) always pass. Otherwise the parent
                            ' must be a group that dbo.OperateAllow permits; the FItemClassID
                            ' condition is added only when the group table is t_itemgroup.
                            var_filterSQL = "(" & row("FSrcTable") & ".FParentID=0 Or " & row("FSrcTable") & ".FParentID In " & "(Select FID from " & var_FGroupTableName & " Where " & IIf(LCase(var_FGroupTableName) = "t_itemgroup", "FItemClassID='" & var_FItemClassID & "'", "") & IIf(LCase(var_FGroupTableName) = "t_itemgroup", " And ", "") & "dbo.OperateAllow(FViewableUsers," & ModMain.UserID & ")=1))"
                        ElseIf var_RecordViewProtect = 2 Then
                            var_filterSQL = "dbo.OperateAllow(" & row("FSrcTable") & ".FViewableUsers," & UserID & ")=1"
                        End If
                        If var_filterSQL <> "" Then
                            ' The existing WHERE is rewritten with BracketSQLWhere before And is
                            ' appended, and var_sql2 is re-synced so both SQL versions share the
                            ' same base.
                            If var_HasWhere Then
                                var_sql = BracketSQLWhere(var_sql, I)
                                var_sql2 = var_sql
                            End If
                            var_sql = var_sql & IIf(var_HasWhere, " And ", " Where ") & var_filterSQL
                            var_sql2 = var_sql2 & IIf(var_HasWhere, " And ", " Where ") & var_filterSQL
                            var_HasWhere = True
                        End If
                        var_sql = var_sql & var_Order
                        ' var_sql2 has no order clause and is wrapped as a derived table matched
                        ' on FFilterField equal to a literal '@', then kept in the SourceString
                        ' tag apart from the ordered list SQL.
                        var_sql2 = "Select a.* from (" & var_sql2 & ") a Where " & row("FFilterField") & "='@'"
                        r.Cell("SourceString").Tag = var_sql2
                    End If
                    ' For empty or list: sources this stores the original string unchanged.
                    r("SourceString") = var_sql
                    r.Visible = row("FVisible")
                Next
            End With
            var_rs.Dispose()
            var_rs = Nothing
            ' On the grid path the alternative filter control is hidden, so exactly one editor is
            ' shown.
            ParasFilter1.Visible = False
        Else
            Grid.Visible = False
            ParasFilter1.QueryID = QueryID
            ParasFilter1.QueryType = QueryType
            ParasFilter1.Parameters = Parameters
            ParasFilter1.FilterParaDescFormat = FilterParaDescFormat
            ' Fast-filter setup runs only after all four properties are assigned, since
            ' InitFastFilter is called last.
            TabControlWhere.TabPages(0).Padding = New System.Windows.Forms.Padding(4)
            ParasFilter1.InitFastFilter()
        End If
        Dim var_FilterID As String
        ' Saved projects are keyed by 'w-', the query type, '-', and the query ID, so each query
        ' keeps its own project list.
        var_FilterID = "w-" & QueryType & "-" & QueryID
        Dim TabNode As System.Windows.Forms.TreeNode
        ' The default project node is always added first under the private folder, and the local
        ' query excludes that name so it never appears twice.
        TabNode = TreeView1.Nodes(0).Nodes.Add("默认方案", EasyUser.GetLanguageText("Report.CustomFilter.DefaultProj", "默认方案"))
        TabNode.ImageIndex = 5
        TabNode.SelectedImageIndex = 5
        Dim CnnLocal As EasyDBConnection
        CnnLocal = New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
        var_rs = Nothing
        Try
        If EasyUser.GetLocalConfigConnection(CnnLocal) Then
            Try
                ' If reading t_filterproj fails, the code assumes the local tables are missing. It
                ' creates the project, detail and sort-field tables and runs the same query again;
                ' a second failure is not caught here.
                var_rs = CnnLocal.GetDataTable("Select * from t_filterproj Where FFilterID='" & Replace(var_FilterID, "'", "''") & "' And FProjName<>'默认方案'")
            Catch ex As Exception
                Dim CreateTableSQL As String
                CreateTableSQL = "CREATE TABLE `t_filterproj` (`FFilterID` VarChar (50) NOT NULL, `FProjName` VarChar (255) NOT NULL, `FIndex` Long NULL)"
                CnnLocal.Execute(CreateTableSQL)
                CreateTableSQL = "CREATE TABLE `t_filterprojDetail` (`FFilterID` VarChar (50) NOT NULL, `FProjName` VarChar (255) NOT NULL, `FGridID` Long NOT NULL, `FIndex` Long NOT NULL, `FJoin` VarChar (50) NULL, `FFieldAlias` LongText NULL, `FOperater` VarChar (50) NULL, `FInputValue` LongText NULL, `FReturnValue` LongText NULL, `FDescriptValue` LongText NULL)"
                CnnLocal.Execute(CreateTableSQL)
                CreateTableSQL = "CREATE TABLE `t_filterprojSortFields` (`FFilterID` VarChar (50) NOT NULL, `FProjName` VarChar (255) NOT NULL, `FIndex` Long NOT NULL, `FTableAlias` LongText NOT NULL, `FFieldAlias` LongText NOT NULL, `FSortType` VarChar (4) NULL)"
                CnnLocal.Execute(CreateTableSQL)
                var_rs = CnnLocal.GetDataTable("Select * from t_filterproj Where FFilterID='" & Replace(var_FilterID, "'", "''") & "' And FProjName<>'默认方案'")
            End Try
            ' Private project nodes follow the default node in the order the local query returns
            ' them, each using its name as both key and text.
            For Each row As DataRow In var_rs.Rows
                TabNode = TreeView1.Nodes(0).Nodes.Add(CStr(row("FProjName")), CStr(row("FProjName")))
                TabNode.ImageIndex = 5
                TabNode.SelectedImageIndex = 5
            Next
        End If
        Finally
        ' The local connection is disposed in Finally, so it is released even when creating the
        ' tables or loading projects throws.
        CnnLocal.Dispose()
        CnnLocal = Nothing
        End Try
        TreeView1.Nodes(0).Expand()
        ' Selecting the first child always picks the default project node added above.
        TreeView1.SelectedNode = TreeView1.Nodes(0).Nodes(0)
        ' An empty child gives the shared folder a node, so it shows as expandable without listing
        ' any shared projects yet.
        TreeView1.Nodes(1).Nodes.Add("")

        With Grid
            If .Visible Then
                Dim I2 As Integer
                ' Grid row I2 is paired with Parameters item I2 by position, so Parameters must be
                ' in the same order and at least as long as the grid rows.
                For I2 = 0 To .Rows.Count - 1
                    .Cell(I2, "Operater").Style = GetOperator(Grid)
                    .Item(I2, "Operater") = Parameters.Item(I2).Operator
                    .Item(I2, "InputValue") = Parameters.Item(I2).InputValue
                    .Item(I2, "ReturnValue") = Parameters.Item(I2).Value
                    .Item(I2, "DescriptValue") = Parameters.Item(I2).Descript
                Next
            Else
                ' ParasFilter1 loads its own values from the Parameters it was given earlier.
                ParasFilter1.SetValues()
            End If
        End With

        ' The shared flags are read before being reset to False, so each later dialog must set
        ' them again to get the expand commands.
        cmdFilterExpandMgr.Visible = FilterExpandSupport
        cmdSaveAsFilterExpand.Visible = FilterExpandSupport
        FilterExpandSupport = False
        cmdFilterExpandMgr.UserData = FilterExpandToMyReportsAllow
        FilterExpandToMyReportsAllow = False
        ' Any FilterProjName passed in is cleared once the form has loaded.
        If FilterProjName <> "" Then
            FilterProjName = ""
        End If

    End Sub

End Class
