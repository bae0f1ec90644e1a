' Keeps a report field's row in GridField consistent when one of its cells is edited. When the
' field name changes, the handler resolves the row's table alias through GridTable and asks
' GetSrcDataStyle what kind of source that table is. It then reads the matching metadata
' (t_m_ctl_base, t_m_ctl_gridcol, t_itempropdesc, t_m_DBField or t_CustomTableField) to fill the
' caption, edit mask, data type and the lookup columns FSrcTable, FSourceString, FFilterField,
' FSrcField, FDisplayField and FColumnInfo. Edits to FDataType, FOutPut, FVisible and FSrcTable
' cascade into dependent cells of the same row, and a data type of 6 or 7 opens frmDocStoreSet on
' the grid. Every change sets the shared Edited and SQLDefineEdited flags, and all database reads
' go through ModMain.Cnn.
Imports Microsoft.VisualBasic.Compatibility
Imports Easy.Win
Imports Easy.Win.EasyFC
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyBase
Imports Easy.Win.MiriBex
Partial Public Class FrmReportStyle1
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Handles every cell change in GridField. The Select Case on e.Col decides which dependent
    ''' cells are rewritten, and columns not listed only get the dirty flags set.
    ''' </summary>
    Private Sub GridField_ItemChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.ItemChangedEventArgs)
        With GridField
            ' Both flags are set before any lookup, so the form counts as changed even when the
            ' metadata queries below find nothing and the handler exits early.
            Edited = True
            SQLDefineEdited = True
            Select Case e.Col
                ' A new field name triggers a full reload of the row's descriptive and lookup
                ' columns from metadata. The Case expressions look the column positions up by name
                ' each time the event fires.
                Case GridField.Cols.IndexOf("FFieldName", True)
                    Dim i As Integer
                    Dim sTableName As String
                    ' The row's FTableAlias is first matched against GridTable's alias column. If
                    ' no row matches, the same text is tried against the FTableName column, so a
                    ' row whose alias is the bare table name still resolves. sTableName is left
                    ' unset when neither matches.
                    i = Me.GridTable.FindRow(GridField.Item(e.Row, "FTableAlias"), 0, "FTableAlias", False, True, True)
                    If i >= 0 Then
                        sTableName = Me.GridTable.Item(i, "FTableName")
                    Else
                        i = GridTable.FindRow(GridField.Item(e.Row, "FTableAlias"), 0, "FTableName", False, True, True)
                        If i >= 0 Then sTableName = GridTable.Item(i, "FTableName")
                    End If
                    Dim tmpFilter As String
                    tmpFilter = ""
                    ' When the field's table is the grid's own source (compared
                    ' case-insensitively), the source-type lookup is narrowed to the bill type
                    ' held in DB_SourceFilter; otherwise an empty filter is passed.
                    If LCase(sTableName) = LCase(GridField.DB_SourceString) Then tmpFilter = "FBillType='" & SQLEncode(GridField.DB_SourceFilter) & "'"
                    Dim sTempID As String
                    ' GetSrcDataStyle classifies the table. sTempID is read afterwards as the
                    ' template key (BillBase, BillDetail) or the item class key (Basic) for the
                    ' metadata queries, and the branch chosen decides which metadata table
                    ' describes the field.
                    Select Case GetSrcDataStyle(sTableName, SQLEncode(e.NewValue), tmpFilter, sTempID)
                        Case Win.EasyWhere.QueryTypeEnum.BillBase
                            Dim Row As System.Data.DataRow
                            ' The computed FCaption prefers FDescript, then FLabelText with one
                            ' trailing ASCII or full-width colon removed, then the field name. For
                            ' example, an empty FDescript with FLabelText 'Amount:' gives
                            ' 'Amount'. An unknown field exits without touching the row.
                            Row = ModMain.Cnn.GetSingleRow("Select *,FCaption=case FDescript when '' then case FLabelText when '' then FFieldName else case when right(FLabelText,1)='：' or right(FLabelText,1)=':' then left(FLabelText,len(FLabelText)-1) else FLabelText end end else FDescript end from t_m_ctl_base Where FTemplateID='" & SQLEncode(sTempID) & "' And FFieldName='" & SQLEncode(e.NewValue) & "'")
                            If Row Is Nothing Then Exit Sub
                            ' For a CheckBox the caption comes from FColumnInfo instead of the
                            ' computed FCaption.
                            .Item(, "FCaption") = IIf(Row("FCtlClass") = "CheckBox", Row("FColumnInfo"), Row("FCaption"))
                            ' The lookup columns are blanked first, so a control class that sets
                            ' only some of them, or none, keeps no values from the previously
                            ' chosen field.
                            .Item(, "FSrcTable") = ""
                            .Item(, "FSourceString") = ""
                            .Item(, "FFilterField") = ""
                            .Item(, "FSrcField") = ""
                            .Item(, "FDisplayField") = ""
                            .Item(, "FColumnInfo") = ""
                            .Item(, "FEditMask") = ""
                            Dim bFlag As Boolean
                            bFlag = True
                            '2.正确识别不同编辑风格的数据来源，特别是下拉列表，对其进行适当简化！
                            Dim index As Integer
                            ' bFlag is always True, so each comparison simply tests FCtlClass. The
                            ' chain picks one branch per control class, and any other class keeps
                            ' the blanked lookup columns.
                            If bFlag = (Row("FCtlClass") = "TextBox") Then
                                ' IsNull maps a null source string to '' before the prefix test,
                                ' which is case-insensitive and ignores surrounding spaces.
                                If LCase(Microsoft.VisualBasic.Left(Trim(IsNull(Row("FSourceString"), "", "")), 5)) = "list:" Then
                                    .Item(, "FSrcTable") = Trim(Row("FSourceString"))
                                    .Item(, "FSourceString") = Trim(Row("FSourceString"))
                                    Dim strLists As String
                                    strLists = Mid(Trim(Row("FSourceString")), 6)
                                    ' The first '|'-separated entry of the list is classified by
                                    ' its ';'-separated parts. 'List:A|B' has one part and maps
                                    ' the text to itself; 'List:1;A|2;B' has two and stores the
                                    ' hidden FID while showing FName. More parts leave the lookup
                                    ' columns blank and tell the user to press F2 for detailed
                                    ' setup.
                                    Select Case GetSubStringN(GetSubString(strLists, "|", 1), ";")
                                        Case 1
                                            .Item(, "FFilterField") = "FName"
                                            .Item(, "FSrcField") = "FName"
                                            .Item(, "FDisplayField") = "FName"
                                            .Item(, "FColumnInfo") = "Name:FName;Visible:True"
                                        Case 2
                                            .Item(, "FFilterField") = "FName"
                                            .Item(, "FSrcField") = "FID"
                                            .Item(, "FDisplayField") = "FName"
                                            .Item(, "FColumnInfo") = "Name:FID;Visible:False" & vbTab & "Name:FName;Visible:True"
                                        Case Else
                                            MsgBox("过多的列，请按F2进行详细设置！", MsgBoxStyle.Information, "提示")
                                    End Select
                                End If
                                ' The edit mask is copied for every TextBox, whether its source is
                                ' a list or not.
                                .Item(, "FEditMask") = Row("FEditMask")
                            ElseIf bFlag = (Row("FCtlClass") = "DatePicker") Then
                                ' For a DatePicker the date format is carried in FEditMask.
                                .Item(, "FEditMask") = Row("FFormat")
                            ElseIf bFlag = (Row("FCtlClass") = "ComboBox") Then
                                ' A list-style ComboBox keeps its source string verbatim, while a
                                ' query-style one has its filter replaced below.
                                If LCase(Microsoft.VisualBasic.Left(Trim(IsNull(Row("FSourceString"), "", "")), 5)) = "list:" Then
                                    .Item(, "FSrcTable") = Trim(Row("FSourceString"))
                                    .Item(, "FSourceString") = Trim(Row("FSourceString"))
                                Else
                                    .Item(, "FSrcTable") = Row("FSrcTable")
                                    Dim s01, s02 As String
                                    s01 = Trim(Row("FSourceString"))
                                    ' The query is split at the last ' order ' (kept in s02) and
                                    ' cut at the last ' where '. The control's attach filter, if
                                    ' any, then becomes the only Where clause and the order part
                                    ' is put back. For example, 'Select FID,FName From t_A Where
                                    ' FDel=0 Order by FName' with attach filter 'FType=2' gives
                                    ' 'Select FID,FName From t_A Where FType=2 Order by FName'.
                                    ' Both searches are case-insensitive and need the spaces
                                    ' around the keyword.
                                    index = InStrRev(LCase(s01), " order ")
                                    If index > 0 Then
                                        s02 = Mid(s01, index)
                                        s01 = Microsoft.VisualBasic.Left(s01, index - 1)
                                    End If
                                    index = InStrRev(LCase(s01), " where ")
                                    If index > 0 Then
                                        s01 = Microsoft.VisualBasic.Left(s01, index - 1)
                                    End If
                                    If Trim(Row("FFilterAttachFilter")) <> "" Then
                                        s01 = s01 & " Where " & Row("FFilterAttachFilter")
                                    End If
                                    ' s02 is still unassigned when no order clause was found, and
                                    ' concatenating it then adds nothing.
                                    .Item(, "FSourceString") = s01 & s02
                                End If
                                ' These four come straight from the control definition whether or
                                ' not the source was a list; the display field is taken from
                                ' FFormat.
                                .Item(, "FFilterField") = Row("FTextField")
                                .Item(, "FSrcField") = Row("FSrcField")
                                .Item(, "FDisplayField") = Row("FFormat")
                                .Item(, "FColumnInfo") = Row("FColumnInfo")
                            ElseIf bFlag = (Row("FCtlClass") = "RadioButton") Then
                                ' A RadioButton's options are turned into a 'List:' source.
                                ' FColumnInfo holds tab-separated items, and each item's
                                ' ';'-separated entries are searched for the Text and Value keys.
                                Dim strColumnInfo() As String
                                strColumnInfo = Split(Row("FColumnInfo"), vbTab)
                                Dim s1, s2 As String
                                Dim InnerArr() As String
                                Dim SameValue As Boolean
                                Dim sList As String
                                For index = 0 To strColumnInfo.Length - 1
                                    InnerArr = Split(strColumnInfo(index), ";")
                                    s1 = GetKeyValue(InnerArr, "Text")
                                    s2 = GetKeyValue(InnerArr, "Value")
                                    ' An item without a Value contributes just its text, while one
                                    ' with a Value contributes 'value;text'. For example, items
                                    ' Text:Yes;Value:1 and Text:No;Value:0 give 'List:1;Yes|0;No'.
                                    If s2 = "" Then
                                        sList = sList & IIf(sList <> "", "|", "") & s1
                                    Else
                                        SameValue = True
                                        sList = sList & IIf(sList <> "", "|", "") & s2 & ";" & s1
                                    End If
                                Next
                                .Item(, "FSrcTable") = "List:" & sList
                                .Item(, "FSourceString") = "List:" & sList
                                ' A single item with a Value is enough to select the two-column
                                ' FID/FName mapping; with none, the list maps its text to itself.
                                If SameValue Then
                                    .Item(, "FFilterField") = "FName"
                                    .Item(, "FSrcField") = "FID"
                                    .Item(, "FDisplayField") = "FName"
                                    .Item(, "FColumnInfo") = "Name:FID;Visible:False" & vbTab & "Name:FName;Visible:True"
                                Else
                                    .Item(, "FFilterField") = "FName"
                                    .Item(, "FSrcField") = "FName"
                                    .Item(, "FDisplayField") = "FName"
                                    .Item(, "FColumnInfo") = "Name:FName;Visible:True"
                                End If
                            End If
                            ' The data type is copied unconverted from the control definition for
                            ' every control class.
                            .Item(, "FDataType") = Row("FDataType")
                        Case Win.EasyWhere.QueryTypeEnum.BillDetail
                            Dim Row As System.Data.DataRow
                            ' The grid id is fetched by a nested query on the grid whose update
                            ' table is sTableName and spliced unquoted into the column lookup, so
                            ' the column is matched within that grid of the template.
                            Row = ModMain.Cnn.GetSingleRow("Select * from t_m_ctl_gridcol Where FTemplateID='" & SQLEncode(sTempID) & "' And FGridID=" & ModMain.Cnn.GetSingleValue("Select FGridID from t_m_ctl_grid Where FUpdateTableName='" & SQLEncode(sTableName) & "'") & " And FFieldName='" & SQLEncode(e.NewValue) & "'")
                            If Row Is Nothing Then Exit Sub
                            ' Unlike the BillBase branch, the lookup columns are not blanked here.
                            ' FFilterField, FSrcField, FDisplayField, FColumnInfo and
                            ' FSourceString keep their previous values unless one of the cases
                            ' below sets them.
                            .Item(, "FCaption") = IIf(Trim(Row("FDescript")) <> "", Row("FDescript"), Row("FCaption"))
                            .Item(, "FSrcTable") = Row("FSrcTable")
                            .Item(, "FEditMask") = Row("FEditMask")
                            ' A 'List:' source string takes precedence over FSrcTable and is
                            ' copied to both columns.
                            If LCase(Microsoft.VisualBasic.Left(Trim(IsNull(Row("FSourceString"), "", "")), 5)) = "list:" Then
                                .Item(, "FSrcTable") = Trim(Row("FSourceString"))
                                .Item(, "FSourceString") = Trim(Row("FSourceString"))
                            ElseIf Trim(Row("FSrcTable")) <> "" Then
                                ' The column's own source table is classified again with no field
                                ' or filter. Only Basic and BillBase sources get a generated
                                ' query; any other kind keeps only FSrcTable.
                                Select Case GetSrcDataStyle(Row("FSrcTable"), "", Nothing, Nothing)
                                    Case Win.EasyWhere.QueryTypeEnum.Basic
                                        Dim Row1 As System.Data.DataRow
                                        ' Another column of the same template that uses the same
                                        ' source table and has a non-empty source string is
                                        ' borrowed as the query template.
                                        Row1 = ModMain.Cnn.GetSingleRow("Select * from t_m_ctl_gridcol Where FTemplateID='" & SQLEncode(sTempID) & "' And FSrcTable='" & SQLEncode(Row("FSrcTable")) & "' And not FSourceString like ''")
                                        If Not Row1 Is Nothing Then
                                            .Item(, "FSrcTable") = Row("FSrcTable")
                                            Dim s01, s02 As String
                                            s01 = Trim(Row1("FSourceString"))
                                            Dim index As Integer
                                            index = InStrRev(LCase(s01), " order ")
                                            If index > 0 Then
                                                s02 = Mid(s01, index)
                                                s01 = Microsoft.VisualBasic.Left(s01, index - 1)
                                            End If
                                            index = InStrRev(LCase(s01), " where ")
                                            If index > 0 Then
                                                s01 = Microsoft.VisualBasic.Left(s01, index - 1)
                                            End If
                                            If Trim(Row("FFilterAttachFilter")) <> "" Then
                                                ' The appended text is the attach filter of the
                                                ' column being loaded, not of the borrowed column
                                                ' Row1.
                                                s01 = s01 & " Where " & Row("FFilterAttachFilter")
                                            End If
                                            .Item(, "FSourceString") = s01 & s02
                                            ' Basic sources are searched by code, stored by FID
                                            ' and shown by name, with the column layout taken from
                                            ' the borrowed column.
                                            .Item(, "FFilterField") = "FCode"
                                            .Item(, "FSrcField") = "FID"
                                            .Item(, "FDisplayField") = "FName"
                                            .Item(, "FColumnInfo") = Row1("FColumnInfo")
                                        Else
                                            ' With no column to borrow from, a default code/name
                                            ' query over the source table is built, with three
                                            ' columns and the FID hidden.
                                            .Item(, "FSourceString") = "Select FID,FCode,FName from " & Row("FSrcTable") & " Order by FCode"
                                            .Item(, "FFilterField") = "FCode"
                                            .Item(, "FSrcField") = Row("FSrcField")
                                            .Item(, "FDisplayField") = "FName"
                                            .Item(, "FColumnInfo") = "Name:FID;Visible:False" & vbTab & "Name:FCode;Visible:True" & vbTab & "Name:FName;Visible:True"
                                        End If
                                    Case Win.EasyWhere.QueryTypeEnum.BillBase
                                        Dim Row1 As System.Data.DataRow
                                        Row1 = ModMain.Cnn.GetSingleRow("Select * from t_m_ctl_gridcol Where FTemplateID='" & SQLEncode(sTempID) & "' And FSrcTable='" & SQLEncode(Row("FSrcTable")) & "' And Not FSourceString like ''")
                                        If Not Row1 Is Nothing Then
                                            .Item(, "FSrcTable") = Row("FSrcTable")
                                            Dim s01, s02 As String
                                            s01 = Trim(Row1("FSourceString"))
                                            Dim index As Integer
                                            index = InStrRev(LCase(s01), " order ")
                                            If index > 0 Then
                                                s02 = Mid(s01, index)
                                                s01 = Microsoft.VisualBasic.Left(s01, index - 1)
                                            End If
                                            index = InStrRev(LCase(s01), " where ")
                                            If index > 0 Then
                                                s01 = Microsoft.VisualBasic.Left(s01, index - 1)
                                            End If
                                            If Trim(Row("FFilterAttachFilter")) <> "" Then
                                                s01 = s01 & " Where " & Row("FFilterAttachFilter")
                                            End If
                                            .Item(, "FSourceString") = s01 & s02
                                            ' Bill sources are filtered and shown by bill number
                                            ' and stored by bill id.
                                            .Item(, "FFilterField") = "FBillNo"
                                            .Item(, "FSrcField") = "FBillID"
                                            .Item(, "FDisplayField") = "FBillNo"
                                            .Item(, "FColumnInfo") = Row1("FColumnInfo")
                                        Else
                                            ' The fallback builds the same FID/FCode/FName query
                                            ' as the Basic case, not a bill-number query.
                                            .Item(, "FSourceString") = "Select FID,FCode,FName from " & Row("FSrcTable") & " Order by FCode"
                                            .Item(, "FFilterField") = "FCode"
                                            .Item(, "FSrcField") = Row("FSrcField")
                                            .Item(, "FDisplayField") = "FName"
                                            .Item(, "FColumnInfo") = "Name:FID;Visible:False" & vbTab & "Name:FCode;Visible:True" & vbTab & "Name:FName;Visible:True"
                                        End If
                                End Select
                            End If
                            ' Detail columns keep their type in FFieldType, which is copied
                            ' unconverted.
                            .Item(, "FDataType") = Row("FFieldType")
                        Case Win.EasyWhere.QueryTypeEnum.Basic
                            ' Without an item class key there is nothing to look up, so the row is
                            ' left as it is.
                            If sTempID = "" Then Exit Sub
                            Dim Row As System.Data.DataRow
                            ' Basic fields are described by item property rows, keyed by item
                            ' class and SQL column name.
                            Row = ModMain.Cnn.GetSingleRow("Select * from t_itempropdesc Where FItemClassID='" & SQLEncode(sTempID) & "' And FSQLColumnName='" & SQLEncode(e.NewValue) & "'")
                            If Not Row Is Nothing Then
                                .Item(, "FCaption") = Row("FName")
                                .Item(, "FEditMask") = Row("FEditMask")
                                ' A property without a source table has all of its lookup columns
                                ' blanked.
                                If IsNull(Row("FSrcTable"), "", "") = "" Then
                                    .Item(, "FSrcTable") = ""
                                    .Item(, "FFilterField") = ""
                                    .Item(, "FSrcField") = ""
                                    .Item(, "FDisplayField") = ""
                                    .Item(, "FSourceString") = ""
                                    .Item(, "FColumnInfo") = ""
                                Else
                                    .Item(, "FSrcTable") = Row("FSrcTable")
                                    .Item(, "FFilterField") = Row("FFilterField")
                                    .Item(, "FSrcField") = Row("FSrcField")
                                    .Item(, "FDisplayField") = Row("FDisplayField")
                                    ' With no source filter, t_item gets a query limited to detail
                                    ' items (FDetail=1), ordered by item class index and then by
                                    ' code. Any other table gets a plain code/name query.
                                    If Trim(Row("FSrcFilter")) = "" Then
                                        If LCase(Trim(Row("FSrcTable"))) = "t_item" Then
                                            .Item(, "FSourceString") = "Select t_Item.FID,t_Item.FCode,t_Item.FName From t_Item left outer join t_ItemClass on t_Item.FItemClassID=t_ItemClass.FItemClassID Where t_Item.FDetail=1 Order by t_ItemClass.FIndex,t_Item.FCode"
                                        Else
                                            .Item(, "FSourceString") = "Select FID,FCode,FName From " & Row("FSrcTable") & " Order by FCode"
                                        End If
                                    Else
                                        ' With a filter, its meaning depends on the table: an item
                                        ' class for t_ItemGroup, a type id for t_SubMessage and a
                                        ' bill type for any other table. For t_Item it is a list
                                        ' placed raw inside In (...); for example, FSrcFilter
                                        ' '3,5' gives 't_Item.FItemClassID In (3,5)'.
                                        Select Case LCase(Trim(Row("FSrcTable")))
                                            Case LCase("t_itemgroup")
                                                .Item(, "FSourceString") = "Select FID,FCode,FName From t_ItemGroup Where FItemClassID='" & Row("FSrcFilter") & "' Order by FCode"
                                            Case LCase("t_item")
                                                .Item(, "FSourceString") = "Select t_Item.FID,t_Item.FCode,t_Item.FName From t_Item left outer join t_ItemClass on t_Item.FItemClassID=t_ItemClass.FItemClassID Where t_Item.FItemClassID In (" & Row("FSrcFilter") & ") And t_Item.FDetail=1 Order by t_ItemClass.FIndex,t_Item.FCode"
                                            Case LCase("t_submessage")
                                                .Item(, "FSourceString") = "Select FID,FCode,FName From t_SubMessage Where FTypeID='" & Row("FSrcFilter") & "' Order by FCode"
                                            Case Else
                                                .Item(, "FSourceString") = "Select FID,FCode,FName From " & Row("FSrcTable") & " Where FBillType='" & Row("FSrcFilter") & "' Order by FCode"
                                        End Select
                                    End If
                                    ' Every Basic source with a table shows code and name, with a
                                    ' hidden FID.
                                    .Item(, "FColumnInfo") = "Name:FID;Visible:False" & vbTab & "Name:FCode;Visible:True" & vbTab & "Name:FName;Visible:True"
                                End If
                                ' The stored SQL type is passed through ConvertSQLDataType before
                                ' it is written, unlike the two Bill branches above.
                                .Item(, "FDataType") = ConvertSQLDataType(Row("FDataType"))
                            End If
                        Case Else
                            Dim Row As System.Data.DataRow
                            ' Other sources are resolved through the table catalog: first the
                            ' table's FTableID from t_m_DBTable, then the field by that id and its
                            ' column name.
                            Row = ModMain.Cnn.GetSingleRow("Select FTableID from t_m_DBTable Where FSQLTableName='" & SQLEncode(sTableName) & "'")
                            If Not Row Is Nothing Then
                                Row = ModMain.Cnn.GetSingleRow("Select * from t_m_DBField Where FTableID=" & Row("FTableID") & " And FSQLColumnName='" & SQLEncode(e.NewValue) & "'")
                                If Not Row Is Nothing Then
                                    .Item(, "FCaption") = Row("FName")
                                    If IsNull(Row("FSrcTable"), "", "") = "" Then
                                        .Item(, "FSrcTable") = ""
                                        .Item(, "FFilterField") = ""
                                        .Item(, "FSrcField") = ""
                                        .Item(, "FDisplayField") = ""
                                        .Item(, "FSourceString") = ""
                                        .Item(, "FColumnInfo") = ""
                                    Else
                                        ' A field with a source table is treated as a bill
                                        ' reference. It is filtered and shown by FBillNo, stored
                                        ' as FBillID, and narrowed to FSrcFilter as a bill type
                                        ' when one is set.
                                        .Item(, "FSrcTable") = Row("FSrcTable")
                                        .Item(, "FFilterField") = "FBillNo"
                                        .Item(, "FSrcField") = "FBillID"
                                        .Item(, "FDisplayField") = "FBillNo"
                                        If IsNull(Row("FSrcFilter"), "", "") <> "" Then
                                            .Item(, "FSourceString") = "Select FBillID,FBillNo From " & Row("FSrcTable") & " Where FBillType='" & Row("FSrcFilter") & "' Order by FBillNo"
                                        Else
                                            .Item(, "FSourceString") = "Select FBillID,FBillNo From " & Row("FSrcTable") & " Order by FBillNo"
                                        End If
                                        .Item(, "FColumnInfo") = "Name:FBillID;Visible:False" & vbTab & "Name:FBillNo;Visible:True"
                                    End If
                                    .Item(, "FDataType") = ConvertSQLDataType(Row("FDataType"))
                                End If
                            Else
                                ' Only a table missing from t_m_DBTable falls back to the custom
                                ' table catalog. A table found there whose field is missing leaves
                                ' the row unchanged.
                                Row = ModMain.Cnn.GetSingleRow("Select FTableID from t_CustomTable Where FSQLTableName='" & SQLEncode(sTableName) & "'")
                                If Not Row Is Nothing Then
                                    Row = ModMain.Cnn.GetSingleRow("Select * from t_CustomTableField Where FTableID=" & Row("FTableID") & " And FSQLColumnName='" & SQLEncode(e.NewValue) & "'")
                                    If Not Row Is Nothing Then
                                        ' The mapping mirrors the catalog branch above.
                                        .Item(, "FCaption") = Row("FName")
                                        If IsNull(Row("FSrcTable"), "", "") = "" Then
                                            .Item(, "FSrcTable") = ""
                                            .Item(, "FFilterField") = ""
                                            .Item(, "FSrcField") = ""
                                            .Item(, "FDisplayField") = ""
                                            .Item(, "FSourceString") = ""
                                            .Item(, "FColumnInfo") = ""
                                        Else
                                            .Item(, "FSrcTable") = Row("FSrcTable")
                                            .Item(, "FFilterField") = "FBillNo"
                                            .Item(, "FSrcField") = "FBillID"
                                            .Item(, "FDisplayField") = "FBillNo"
                                            If IsNull(Row("FSrcFilter"), "", "") <> "" Then
                                                .Item(, "FSourceString") = "Select FBillID,FBillNo From " & Row("FSrcTable") & " Where FBillType='" & Row("FSrcFilter") & "' Order by FBillNo"
                                            Else
                                                .Item(, "FSourceString") = "Select FBillID,FBillNo From " & Row("FSrcTable") & " Order by FBillNo"
                                            End If
                                            .Item(, "FColumnInfo") = "Name:FBillID;Visible:False" & vbTab & "Name:FBillNo;Visible:True"
                                        End If
                                        .Item(, "FDataType") = ConvertSQLDataType(Row("FDataType"))
                                    End If
                                End If
                            End If
                    End Select
                Case .Cols.IndexOf("FDataType", True)
                    ' Data types 6, 7 and 8 switch filtering off for the row.
                    If e.NewValue = 6 OrElse e.NewValue = 7 OrElse e.NewValue = 8 Then .Item(e.Row, "FFilter") = 0
                    ' Types 6 and 7 open frmDocStoreSet modally, handing it this grid, and the
                    ' dialog is disposed once it closes.
                    If e.NewValue = 6 OrElse e.NewValue = 7 Then
                        Dim pStore As New frmDocStoreSet
                        pStore.pGrid = GridField
                        pStore.ShowDialog()
                        pStore.Dispose()
                        pStore = Nothing
                    ElseIf e.OldValue = 6 OrElse e.OldValue = 7 OrElse e.OldValue = 8 Then
                        .Item(e.Row, "FSrcEditorType") = 0
                        .Item(e.Row, "FSrcTable") = ""
                        .Item(e.Row, "FFilter") = 1
                    End If
                Case .Cols.IndexOf("FOutPut", True)
                    ' Clearing FOutPut also hides the field.
                    If e.NewValue = 0 Then .Item(e.Row, "FVisible") = 0
                Case .Cols.IndexOf("FVisible", True)
                    ' Hiding the field also clears FProtect.
                    If e.NewValue = 0 Then .Item(e.Row, "FProtect") = 0
                ' Typing a source table directly regenerates the other lookup columns.
                Case .Cols.IndexOf("FSrcTable", True)
                    ' An empty value clears them. Unlike the FFieldName path, this edit does not
                    ' touch FCaption or FDataType.
                    If IsNull(e.NewValue, "", "") = "" Then
                        .Item(, "FFilterField") = ""
                        .Item(, "FSrcField") = ""
                        .Item(, "FDisplayField") = ""
                        .Item(, "FColumnInfo") = ""
                        .Item(, "FSourceString") = ""
                    ElseIf UCase(Microsoft.VisualBasic.Left(Trim(e.NewValue), 5)) = "LIST:" Then
                        Dim strLists As String
                        strLists = Mid(Trim(e.NewValue), 6)
                        Select Case GetSubStringN(GetSubString(strLists, "|", 1), ";")
                            Case 1
                                .Item(, "FFilterField") = "FName"
                                .Item(, "FSrcField") = "FName"
                                .Item(, "FDisplayField") = "FName"
                                .Item(, "FColumnInfo") = "Name:FName;Visible:True"
                            Case 2
                                .Item(, "FFilterField") = "FName"
                                .Item(, "FSrcField") = "FID"
                                .Item(, "FDisplayField") = "FName"
                                .Item(, "FColumnInfo") = "Name:FID;Visible:False" & vbTab & "Name:FName;Visible:True"
                            Case Else
                                MsgBox("过多或过少的列，请按F2进行详细设置！", MsgBoxStyle.Information, "提示")
                        End Select
                        .Item(, "FSourceString") = e.NewValue
                    Else
                        ' Otherwise the table type comes from the selected entry of CmbSrcTable.
                        ' Types 1 and 4 give a plain code/name query, 1.5 the detail-item query
                        ' over t_Item, 2 a query filtered by FTypeID from the entry's FSrcFilter,
                        ' and 3 a bill-number query that is filtered by bill type when one is set.
                        ' Any other type leaves the lookup columns as they were.
                        Select Case CmbSrcTable.Field("FType")
                            Case 1, 4
                                .Item(, "FFilterField") = "FCode"
                                .Item(, "FSrcField") = "FID"
                                .Item(, "FDisplayField") = "FName"
                                .Item(, "FSourceString") = "Select FID,FCode,FName From " & e.NewValue & " Order by FCode"
                                .Item(, "FColumnInfo") = "Name:FID;Visible:False" & vbTab & "Name:FCode;Visible:True" & vbTab & "Name:FName;Visible:True"
                            Case 1.5
                                .Item(, "FFilterField") = "FCode"
                                .Item(, "FSrcField") = "FID"
                                .Item(, "FDisplayField") = "FName"
                                .Item(, "FSourceString") = "Select t_Item.FID,t_Item.FCode,t_Item.FName From t_Item left outer join t_ItemClass on t_Item.FItemClassID=t_ItemClass.FItemClassID Where t_Item.FDetail=1 Order by t_ItemClass.FIndex,t_Item.FCode"
                                .Item(, "FColumnInfo") = "Name:FID;Visible:False" & vbTab & "Name:FCode;Visible:True" & vbTab & "Name:FName;Visible:True"
                            Case 2
                                .Item(, "FFilterField") = "FCode"
                                .Item(, "FSrcField") = "FID"
                                .Item(, "FDisplayField") = "FName"
                                .Item(, "FSourceString") = "Select FID,FCode,FName From " & e.NewValue & " Where FTypeID='" & CmbSrcTable.Field("FSrcFilter") & "' Order by FCode"
                                .Item(, "FColumnInfo") = "Name:FID;Visible:False" & vbTab & "Name:FCode;Visible:True" & vbTab & "Name:FName;Visible:True"
                            Case 3
                                .Item(, "FFilterField") = "FBillNo"
                                .Item(, "FSrcField") = "FBillID"
                                .Item(, "FDisplayField") = "FBillNo"
                                If CmbSrcTable.Field("FSrcFilter") <> "" Then
                                    .Item(, "FSourceString") = "Select FBillID,FBillNo From " & e.NewValue & " Where FBillType='" & CmbSrcTable.Field("FSrcFilter") & "' Order by FBillNo"
                                Else
                                    .Item(, "FSourceString") = "Select FBillID,FBillNo From " & e.NewValue & " Order by FBillNo"
                                End If
                                .Item(, "FColumnInfo") = "Name:FBillID;Visible:False" & vbTab & "Name:FBillNo;Visible:True"
                        End Select
                    End If
            End Select
        End With
    End Sub
End Class
