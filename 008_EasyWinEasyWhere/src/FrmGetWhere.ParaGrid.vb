' Builds the parameter-entry grid of a filter dialog and keeps its layout between sessions.
' BuildParaGrid defines visible and hidden columns, reads the parameter field definitions of one
' or two queries from t_r_sql_para_field, and adds one row per field. Each row keeps its metadata
' in cell Tags and takes its starting values from the shared Parameters collection. For each
' lookup source that is not a "list:" one, the code resolves it to SQL, splits off the ORDER BY,
' records the existing WHERE body and appends a view-permission filter read from t_ItemClass. The
' other handlers align the edit-button panel with the splitter and save the splitter distance when
' the form closes.
Imports Easy.Win.FC
Imports Easy.Win.DB
Imports Easy.Win.DB.Common

Partial Friend Class FrmGetWhere
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

    Private Sub BuildParaGrid(ByVal QueryID As String, ByVal QueryType As QueryTypeEnum, ByVal QueryID2 As String, ByVal QueryType2 As QueryTypeEnum, ByVal Grid As EasyGrid)
        Dim Zb2 As DataRow, ZdtParaField As DataTable, Zsql As String, Zsql2 As String
        ' The description format is read only while it is still empty, so a value set before this
        ' call is kept. Single quotes in QueryID are doubled before it is placed inside the SQL
        ' literal.
        If Me.FilterParaDescFormat = "" Then Me.FilterParaDescFormat = CnnMain.GetSingleValue("Select FParaDescFormat from t_r_sql_para Where FQueryID='" & Replace(QueryID, "'", "''") & "' And FQueryType=" & CInt(QueryType))
        Me.AppendQueryType = QueryType
        Grid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Grid.AllowEditing = True
        Grid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Grid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Grid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.[Default]
        Grid.ExtendColName(False) = "InputValue"

        ' Only Item, Operater, InputValue and Comment are shown. The hidden columns carry per-row
        ' data that the rest of the code reads by field name, so renaming a FieldName breaks those
        ' lookups.
        Dim ZColumn As EasyGrid.Column
        ZColumn = Grid.Cols.Add
        ZColumn.FieldName = "ParaName"
        ZColumn.Visible = False

        ZColumn = Grid.Cols.Add
        ZColumn.FieldName = "Item"
        ZColumn.Caption = EasyUser.GetLanguageText("Report.Parameters.TabControlWhere.TabPageWhere.Grid.Item", "项目")
        ZColumn.Width = 110
        ZColumn.AllowEditing = False
        ZColumn.BackColor = Color.FromArgb(255, 255, 225)

        ZColumn = Grid.Cols.Add
        ZColumn.FieldName = "Operater"
        ZColumn.Caption = EasyUser.GetLanguageText("Report.Parameters.TabControlWhere.TabPageWhere.Grid.Operater", "操作符")
        ZColumn.Width = 50

        ZColumn = Grid.Cols.Add
        ZColumn.FieldName = "DataType"
        ZColumn.FieldType = EasyGrid.Column.FieldTypeEnum.Numeric
        ZColumn.Visible = False

        ZColumn = Grid.Cols.Add
        ZColumn.FieldName = "SourceString"
        ZColumn.Visible = False

        ZColumn = Grid.Cols.Add
        ZColumn.FieldName = "FixedFilter"
        ZColumn.Visible = False

        ZColumn = Grid.Cols.Add
        ZColumn.FieldName = "DynamicFilter"
        ZColumn.Visible = False

        ZColumn = Grid.Cols.Add
        ZColumn.FieldName = "ColumnInfo"
        ZColumn.Visible = False

        ZColumn = Grid.Cols.Add
        ZColumn.FieldName = "InputValue"
        ZColumn.FieldType = EasyGrid.Column.FieldTypeEnum.Object
        ZColumn.TextAlign = EasyGrid.Column.AlignEnum.Right
        ZColumn.Caption = EasyUser.GetLanguageText("Report.Parameters.TabControlWhere.TabPageWhere.Grid.InputValue", "值")
        ZColumn.Width = 150

        ZColumn = Grid.Cols.Add
        ZColumn.FieldName = "ReturnValue"
        ZColumn.Visible = False

        ZColumn = Grid.Cols.Add
        ZColumn.FieldName = "DescriptValue"
        ZColumn.Visible = False

        ZColumn = Grid.Cols.Add
        ZColumn.FieldName = "Comment"
        ZColumn.Caption = EasyUser.GetLanguageText("Report.Parameters.TabControlWhere.TabPageWhere.Grid.Comment", "说明")
        ZColumn.Width = 80
        ZColumn.AllowEditing = False
        ZColumn.BackColor = Color.FromArgb(255, 255, 225)

        ZColumn = Grid.Cols.Add
        ZColumn.FieldName = "MustInput"
        ZColumn.FieldType = EasyGrid.Column.FieldTypeEnum.Boolean
        ZColumn.Visible = False

        ' The Parameters collection is created and filled only on the first call. InitSetParaGrid
        ' records that this call did the filling, and later calls reuse the existing values.
        If Parameters Is Nothing Then
            Parameters = New ParameterCollection
            SetInitParameter(QueryID, QueryType, Parameters, Nothing, Nothing, Nothing, QueryID2, QueryType2)

            Me.InitSetParaGrid = True
        End If

        ' The second query's fields get FIndex+100 in FIndex2, so they sort after the first
        ' query's fields while those stay below 100. For example, FIndex 3 from QueryID2 sorts as
        ' 103.
        Zsql = "Select FIndex2=FIndex,* from t_r_sql_para_field Where FQueryID='" & Replace(QueryID, "'", "''") & "' And FQueryType=" & CInt(QueryType)
        If QueryID2 <> "" Then Zsql = Zsql & " Union All Select FIndex2=FIndex+100,* from t_r_sql_para_field Where FQueryID='" & Replace(QueryID2, "'", "''") & "' And FQueryType=" & CInt(QueryType2)
        Zsql = Zsql & " Order by FIndex2"
        ZdtParaField = CnnMain.GetDataTable(Zsql)
        Dim ZRowField As EasyGrid.RowCollection.Row
        For Each Zb2 In ZdtParaField.Rows
            ZRowField = Grid.Rows.Add
            With ZRowField
                .Item("ParaName", True) = Zb2("FParaName")
                .Item("Item", True) = Zb2("FCaption")

                .Item("Operater", True) = Zb2("FOperator")
                ' Cell Tags carry extra per-row metadata: the fixed-operator flag, edit mask,
                ' filter field, source and display fields, source table and the two dynamic attach
                ' filters. They are stored under cells whose names do not match their meaning, so
                ' read each one by its cell, not by its content.
                .Cell("Operater").Tag = Zb2("FOperatorFixed")
                .Item("Comment", True) = Zb2("FComment")

                .Item("DataType", True) = Zb2("FDataType")

                ' Data type 4 puts a checkbox in the InputValue cell.
                If Zb2("FDataType") = 4 Then
                    Grid.SetCellCheck(ZRowField.Index, "InputValue", C1.Win.C1FlexGrid.CheckEnum.Unchecked)
                End If

                .Cell("DataType").Tag = Zb2("FEditMask")

                .Cell("InputValue").Tag = Zb2("FFilterField")

                .Cell("ReturnValue").Tag = Zb2("FSrcField")
                .Cell("DescriptValue").Tag = Zb2("FDisplayField")

                .Item("ColumnInfo", True) = Zb2("FColumnInfo")
                .Cell("ColumnInfo").Tag = Zb2("FSrcTable")

                .Item("MustInput", True) = Zb2("FMustInput")

                .Item("FixedFilter", True) = ""
                .Cell("MustInput").Tag = Zb2("FDynFixedAttachFilter")
                .Cell("Comment").Tag = Zb2("FDynTempAttachFilter")

                ' Each FParaName read from the table is looked up in Parameters, which must
                ' already hold an entry for it.
                .Item("InputValue", True) = Parameters.Item(Zb2("FParaName")).InputValue
                .Item("ReturnValue", True) = Parameters.Item(Zb2("FParaName")).Value
                .Item("DescriptValue", True) = Parameters.Item(Zb2("FParaName")).Descript

                ' Zsql is reused to hold the field's source string. An empty source or a "list:"
                ' source skips the SQL rebuild and is stored unchanged at the end of the row.
                Zsql = Zb2("FSourceString")
                If Zsql <> "" AndAlso LCase(Strings.Left(Zsql, 5)) <> "list:" Then
                    'Select FName,FID from t_itemclass
                    'Query:fBill0018 Where FItemClassID=2
                    'Query:fBill0018 Where FItemClassID=2 Order By FCode
                    'Bill:fTrade0004
                    'Bill:fTrade0004 Order By FName
                    'Basic:GetItemBrand
                    'Basic:getItemBrand Where aaaa
                    'Basic:GetItemBrand
                    'select FCode,FCode,FName from t_user where FBuildInSA=0
                    'Query:fBill0018

                    Dim ZOrder As String = "", ZWhere As String = "", ZQueryID As String = "", Zbill As String = "", ZBasicName As String = "", ZInStrN As Integer
                    If LCase(Strings.Left(Zsql, 7)) <> "select " Then
                        ZOrder = ""

                        Select Case True
                            Case LCase(Strings.Left(Zsql, 6)) = "query:"
                                ' Example "Query:fBill0018 Where FItemClassID=2 Order By FCode":
                                ' the first space is at 16, so Mid(Zsql,7,9) gives "fBill0018".
                                ' ZOrder becomes "Where FItemClassID=2 Order By FCode", and only
                                ' its ORDER part is used later.
                                ZInStrN = InStr(Zsql, " ")
                                If ZInStrN = 0 Then
                                    ZQueryID = Mid(Zsql, 7)
                                Else
                                    ZQueryID = Mid(Zsql, 7, ZInStrN - 7)
                                End If
                                If ZInStrN > 0 Then ZOrder = Trim(Mid(Zsql, ZInStrN + 1))

                                Zsql = MiriBex.GetQuerySQL(ZQueryID, QueryTypeEnum.CustomQuery)
                            Case LCase(Strings.Left(Zsql, 5)) = "bill:"
                                ZInStrN = InStr(Zsql, " ")
                                If ZInStrN = 0 Then
                                    Zbill = Mid(Zsql, 6)
                                Else
                                    Zbill = Mid(Zsql, 6, ZInStrN - 6)
                                End If
                                If ZInStrN > 0 Then ZOrder = Trim(Mid(Zsql, ZInStrN + 1))

                                Zsql = MiriBex.GetBillBaseSQL(Zbill, True)
                                ' A default order by FBillNo is appended unless the tail holds "
                                ' order " with a leading space. For the tail "Order By FName" the
                                ' default is still appended, and the "order " case below then
                                ' replaces it.
                                If InStrRev(LCase(ZOrder), " order ") = 0 Then Zsql = Zsql & " Order By " & Zb2("FSrcTable") & ".FBillNo"
                            Case LCase(Strings.Left(Zsql, 6)) = "basic:"
                                ZInStrN = InStr(Zsql, " ")
                                If ZInStrN = 0 Then
                                    ZBasicName = Mid(Zsql, 7)
                                Else
                                    ZBasicName = Mid(Zsql, 7, ZInStrN - 7)
                                End If
                                If ZInStrN > 0 Then ZOrder = Trim(Mid(Zsql, ZInStrN + 1))

                                Zsql = EasyBase.GetBasicSQL(ZBasicName, True)
                                If InStrRev(LCase(ZOrder), " order ") = 0 Then Zsql = Zsql & " Order By " & Zb2("FSrcTable") & ".FCode"
                        End Select

                        ' Only the ORDER BY part of the tail is kept; a WHERE part in the tail is
                        ' not added to the SQL.
                        If ZOrder <> "" Then
                            Dim ZOrderPart As String = ""
                            Select Case True
                                Case Strings.Left(LCase(ZOrder), 6) = "where "
                                    ZInStrN = InStrRev(LCase(ZOrder), " order ")
                                    If ZInStrN > 0 Then ZOrderPart = Mid(ZOrder, ZInStrN)
                                Case Strings.Left(LCase(ZOrder), 6) = "order "
                                    ZOrderPart = " " & ZOrder
                                Case Else
                                    ZInStrN = InStrRev(LCase(ZOrder), " order ")
                                    If ZInStrN > 0 Then ZOrderPart = Mid(ZOrder, ZInStrN)
                            End Select

                            If ZOrderPart <> "" Then
                                ' The last " order " in the resolved SQL is replaced, together
                                ' with everything after it, by the chosen order part. If there is
                                ' none, the order part is appended.
                                ZInStrN = InStrRev(LCase(Zsql), " order ")
                                If ZInStrN > 0 Then
                                    Zsql = Strings.Left(Zsql, ZInStrN - 1) & ZOrderPart
                                Else
                                    Zsql = Zsql & ZOrderPart
                                End If
                            End If
                        End If
                    End If

                    ' The ORDER BY is split off so that filters can be appended to the WHERE
                    ' clause. It is put back at the end of the rebuild.
                    Dim ZSQL_Order As String = ""
                    ZInStrN = InStrRev(LCase(Zsql), " order ")
                    If ZInStrN > 0 Then
                        ZSQL_Order = Mid(Zsql, ZInStrN)
                        Zsql = Strings.Left(Zsql, ZInStrN - 1)
                    End If

                    Dim ZHasWhere As Boolean, ZFixedFilter As String
                    ZHasWhere = False
                    ' When FindSQLWhere returns a position, the text from seven characters past it
                    ' is stored as the row's FixedFilter.
                    ZInStrN = FindSQLWhere(Zsql)
                    If ZInStrN > 0 Then
                        .Item("FixedFilter", True) = Mid(Zsql, ZInStrN + 7)
                        ZHasWhere = True
                    End If

                    ' Zsql2 keeps a copy without ORDER BY, which is used to build the single-row
                    ' lookup below.
                    Zsql2 = Zsql
                    ZFixedFilter = ""
                    Dim ztmpValue As Object, ZItemClassID As String, ZGroupTableName As String
                    ' FRecordViewProtect chooses the filter. With 1, records at the top level or
                    ' in a group the user may view pass, and for t_itemgroup the groups are
                    ' limited to the item class. With 2, each record's own FViewableUsers is
                    ' checked. Any other value adds no filter.
                    ztmpValue = CnnMain.GetSingleValue("Select FRecordViewProtect from t_ItemClass Where FSQLTableName='" & Replace(Zb2("FSrcTable").ToString(), "'", "''") & "'")
                    If ztmpValue = 1 Then
                        ZItemClassID = CnnMain.GetSingleValue("Select FItemClassID from t_ItemClass Where FSQLTableName='" & Replace(Zb2("FSrcTable").ToString(), "'", "''") & "'")
                        ZGroupTableName = CnnMain.GetSingleValue("Select FGroupTableName from t_ItemClass Where FItemClassID='" & Replace(ZItemClassID, "'", "''") & "'")
                        ZFixedFilter = "(" & Zb2("FSrcTable") & ".FParentID=0 Or " & Zb2("FSrcTable") & ".FParentID In " & "(Select FID from " & ZGroupTableName & " Where " & IIf(LCase(ZGroupTableName) = "t_itemgroup", "FItemClassID='" & ZItemClassID & "'", "") & IIf(LCase(ZGroupTableName) = "t_itemgroup", " And ", "") & "dbo.OperateAllow(FViewableUsers," & UserID & ")=1))"
                    ElseIf ztmpValue = 2 Then
                        ZFixedFilter = "dbo.OperateAllow(" & Zb2("FSrcTable") & ".FViewableUsers," & UserID & ")=1"
                    End If
                    If ZFixedFilter <> "" Then
                        ' When a WHERE already exists, Zsql is rewritten by BracketSQLWhere at
                        ' that position before the And is appended. Zsql2 is copied again so that
                        ' both strings carry the same condition.
                        If ZHasWhere Then
                            Zsql = BracketSQLWhere(Zsql, ZInStrN)
                            Zsql2 = Zsql
                        End If
                        Zsql = Zsql & IIf(ZHasWhere, " And ", " Where ") & ZFixedFilter
                        Zsql2 = Zsql2 & IIf(ZHasWhere, " And ", " Where ") & ZFixedFilter
                        ZHasWhere = True
                    End If

                    Zsql = Zsql & ZSQL_Order

                    ' The unordered query becomes a derived table that is filtered by the row's
                    ' filter field against the literal '@'. The result is kept in the SourceString
                    ' Tag, while the ordered SQL goes into the cell value.
                    Zsql2 = "Select a.* from (" & Zsql2 & ") a Where " & Zb2("FFilterField") & "='@'"
                    .Cell("SourceString").Tag = Zsql2
                End If
                .Item("SourceString", True) = Zsql

                ' FVisible decides whether the row is shown; hidden rows are still built.
                .Visible = Zb2("FVisible")
            End With
        Next

        ' The handlers are attached only after all rows are filled, so the filling itself raises
        ' none of them.
        AddHandler Grid.EnterCell, AddressOf GridWhere_EnterCell
        AddHandler Grid.Click, AddressOf GridWhere_Click
        AddHandler Grid.ItemChanged, AddressOf GridWhere_ItemChanged
        AddHandler Grid.BeforeEdit, AddressOf GridWhere_BeforeEdit
    End Sub

    ''' <summary>
    ''' Keeps the edit-button panel just below the splitter, offset by the tab page top plus 8 units
    ''' scaled by rt, and aligned horizontally with btnOk. Nothing moves while the splitter's
    ''' container is hidden.
    ''' </summary>
    Private Sub SplitContainer_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs)
        If sender.Visible Then
            pnlEditbtn.Top = CInt(e.SplitY + TabControlWhere.TabPages(0).Top + 8 * rt)
            pnlEditbtn.Left = btnOk.Left
        End If
    End Sub

    ''' <summary>
    ''' Saves the splitter distance only when TabPageWhere.Tag holds a SplitContainer. For query
    ''' type 1, QueryID "R01" and no attach filter, the key is "w-1-R01-SplD"; an attach filter id
    ''' adds "-" and that id before "-SplD".
    ''' </summary>
    Private Sub FrmGetWhere_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If TabPageWhere.Tag IsNot Nothing AndAlso TypeOf TabPageWhere.Tag Is SplitContainer Then
            EasyUser.SaveLocalValue(("w-" & CInt(QueryType) & "-") & QueryID & IIf(AttachFilterID <> "", "-" & AttachFilterID, "") & "-SplD", CStr(TabPageWhere.Tag.SplitterDistance))
        End If
    End Sub
End Class
