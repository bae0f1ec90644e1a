' Builds and checks the SQL that a bill designer grid uses, both for each column's drop-down list
' and for the grid's own rows, before the template is accepted. When the grid has an update table,
' BuildGridSQL first walks every column. It turns the prefix of each column's DB_AttachFilter into
' a source string and a ValidationExpression, and checks referenced queries, forms and basic data
' through Cnn. It then either assembles a select over the update table, with joins from
' GetRelation and aliases from GetAlias, or checks the grid's own custom select. Each statement is
' test-run through Cnn.ValiditySQL with its parameters replaced by 0. Every problem is reported in
' a Yes/No box: Yes makes the function return True at once, and No makes it return False.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms

Imports Easy.Win.EasyGrid
Imports C1.Win.C1Input

Partial Module ModBillDesign

    ''' <summary>
    ''' Returns True when the grid's SourceString has been set or when the user chose to ignore a
    ''' problem. Ignoring returns immediately, so later columns are not processed and
    ''' Obj.SourceString is not assigned. Returns False, the Boolean default left by Exit Function,
    ''' when the user declines to ignore or when GetValidationSQL returns an empty string. For
    ''' column-level problems, LocateObject is called with the offending column before returning.
    ''' </summary>
    Function BuildGridSQL(ByVal Form As Easy.Designer.frmBillDesigner, ByVal Obj As Easy.Win.EasyGrid) As Boolean
        Dim SQL2 As String
        Dim j As Integer
        Dim SQL As String
        Dim i As Integer
        Dim SQLWhere, strField, strFieldArr() As String
        Dim blnWhere As Boolean
        Dim RelAlias, ValiSQL, QueueID, sFqueryID, strTemp As String, nOrder As Short, nPos, nPos1 As Integer, iPos As Integer
        Dim strExecStr, strMainTable, strSubTable As String, strChar As Char, i1, i2 As Integer

        Try
            ' The per-column pass and the generated grid select only apply to grids bound to an
            ' update table; otherwise only the custom-select checks further down run.
            If Obj.UpdateTableName <> "" Then
                ' Each column gets a DB_SourceString. The branch is chosen by the prefix of
                ' DB_AttachFilter, compared without regard to case, and the first matching prefix
                ' wins; 'billdetail:' and 'billdetail.' differ only in their eleventh character.
                For i = 0 To Obj.Cols.Count - 1
                    ' A full select typed by the designer is kept as the list source, and its
                    ' ValidationExpression wraps that select as a derived table filtered on
                    ' DB_SrcField='@'.
                    If UCase$(Strings.Left(Obj.Cols(i).DB_AttachFilter, 7)) = "SELECT " Then
                        'Select Item'
                        SQL = Obj.Cols(i).DB_AttachFilter
                        ' Selects that already contain an '@' parameter are left exactly as
                        ' written: no ValidationExpression is set here and no temporary filter is
                        ' merged in.
                        If InStrRev(SQL, "@") = 0 Then
                            ' nPos marks the space before the last ' ORDER ' in the text, so
                            ' conditions can be placed ahead of the sort clause.
                            nPos = InStrRev(UCase$(SQL), " ORDER ")
                            If Trim(Obj.Cols(i).DB_ValidationString) = "" Or Obj.Cols(i).DB_ValidationString = "@MustExists" Then
                                ' Example: 'Select FNumber From t Order by FNumber' with
                                ' DB_SrcField FNumber gives "Select a.* from (Select FNumber From
                                ' t ) a Where FNumber='@'". Left keeps the space before ORDER and
                                ' drops the sort clause.
                                Obj.Cols(i).ValidationExpression = "Select a.* from (" & IIf(nPos = 0, SQL, Strings.Left(SQL, nPos)) & ") a Where " & Obj.Cols(i).DB_SrcField & "='@'"
                            Else
                                Obj.Cols(i).ValidationExpression = Obj.Cols(i).DB_ValidationString
                            End If
                            ' DB_TempAttachFilter is ANDed onto a WHERE if ' WHERE ' appears
                            ' anywhere in the text; otherwise it opens a new WHERE.
                            If Trim(Obj.Cols(i).DB_TempAttachFilter) <> "" Then
                                If nPos > 0 Then
                                    ' Example: 'Select a From t Order by a' with temporary filter
                                    ' 'b=1' becomes 'Select a From t Where b=1 Order by a',
                                    ' because Mid from nPos restores ' Order by a' after the
                                    ' inserted condition.
                                    SQL = Strings.Left(SQL, nPos - 1) & IIf(InStrRev(UCase$(SQL), " WHERE ") > 0, " And ", " Where ") & Trim(Obj.Cols(i).DB_TempAttachFilter) & Mid$(SQL, nPos)
                                Else
                                    SQL = SQL & IIf(InStrRev(UCase$(SQL), " WHERE ") > 0, " And ", " Where ") & Trim(Obj.Cols(i).DB_TempAttachFilter)
                                End If
                            End If
                        End If

                    ElseIf UCase$(Strings.Left(Obj.Cols(i).DB_AttachFilter, 5)) = "LIST:" Then
                        'List Item'
                        SQL = Obj.Cols(i).DB_AttachFilter
                        ' For LIST: sources, the value '@MustExists' yields no
                        ' ValidationExpression, and any other DB_ValidationString, including an
                        ' empty one, is copied as is. The source string stays the raw 'LIST:'
                        ' text.
                        If Obj.Cols(i).DB_ValidationString = "@MustExists" Then
                            Obj.Cols(i).ValidationExpression = ""
                        Else
                            Obj.Cols(i).ValidationExpression = Obj.Cols(i).DB_ValidationString
                        End If

                    ElseIf UCase$(Strings.Left(Obj.Cols(i).DB_AttachFilter, 6)) = "QUERY:" Then
                        'Query Define
                        SQL = Obj.Cols(i).DB_AttachFilter
                        ' The query code runs from after 'QUERY:' up to the first space. For
                        ' example, in 'QUERY:Q01 x' nPos is 10, so Mid(SQL, 7, 3) gives 'Q01'.
                        ' Without a space, the rest of the string is taken.
                        nPos = InStr(SQL, " ")
                        If nPos = 0 Then
                            sFqueryID = Mid$(SQL, 7)
                        Else
                            sFqueryID = Mid$(SQL, 7, nPos - 7)
                        End If
                        ' Only custom queries with FQueryType 1 count. Single quotes in the code
                        ' are doubled before it is placed inside the SQL literal.
                        If Cnn.GetSingleValue("Select count(*) from t_r_sql_query Where FQueryID='" & Replace(sFqueryID, "'", "''") & "' And FQueryType=1") = 0 Then
                            ' DefaultButton2 makes No the default answer. Yes abandons the whole
                            ' build with True, while No falls through to LocateObject and returns
                            ' False.
                            If MsgBox("表格列[" & Obj.Cols(i).Caption & "]下拉列表指定的自定义查询代码：" & sFqueryID & "不存在，是否忽略？", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "提示") = vbYes Then Return True
                            LocateObject(Form.Page, Obj.Cols(i))
                            Exit Function
                        End If
                        If Obj.Cols(i).DB_ValidationString = "@MustExists" Then
                            Obj.Cols(i).ValidationExpression = ""
                        Else
                            Obj.Cols(i).ValidationExpression = Obj.Cols(i).DB_ValidationString
                        End If

                    ElseIf UCase$(Strings.Left(Obj.Cols(i).DB_AttachFilter, 5)) = "BILL:" Then
                        'Bill Define
                        SQL = Obj.Cols(i).DB_AttachFilter
                        ' Parsed like QUERY:, but the code starts at character 6, after the
                        ' five-character 'BILL:' prefix, and must exist as an FTemplateID in
                        ' t_m_form.
                        nPos = InStr(SQL, " ")
                        If nPos = 0 Then
                            QueueID = Mid$(SQL, 6)
                        Else
                            QueueID = Mid$(SQL, 6, nPos - 6)
                        End If
                        If Cnn.GetSingleValue("Select count(*) from t_m_form Where FTemplateID='" & Replace(QueueID, "'", "''") & "'") = 0 Then
                            If MsgBox("表格列[" & Obj.Cols(i).Caption & "]下拉列表指定的单据代码：" & QueueID & "不存在，是否忽略？", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "提示") = vbYes Then Return True
                            LocateObject(Form.Page, Obj.Cols(i))
                            Exit Function
                        End If
                        If Obj.Cols(i).DB_ValidationString = "@MustExists" Then
                            Obj.Cols(i).ValidationExpression = ""
                        Else
                            Obj.Cols(i).ValidationExpression = Obj.Cols(i).DB_ValidationString
                        End If
                    ElseIf LCase$(Strings.Left(Obj.Cols(i).DB_AttachFilter, 11)) = "billdetail:" Then
                        'BillDetail Define'
                        SQL = Obj.Cols(i).DB_AttachFilter
                        ' 'billdetail:' is eleven characters long, so the template code starts at
                        ' character 12; it is checked against t_m_form like BILL: codes.
                        nPos = InStr(SQL, " ")
                        If nPos = 0 Then
                            QueueID = Mid$(SQL, 12)
                        Else
                            QueueID = Mid$(SQL, 12, nPos - 12)
                        End If
                        If Cnn.GetSingleValue("Select count(*) from t_m_form Where FTemplateID='" & Replace(QueueID, "'", "''") & "'") = 0 Then
                            If MsgBox("表格列[" & Obj.Cols(i).Caption & "]下拉列表指定的单据代码：" & QueueID & "不存在，是否忽略？", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "提示") = vbYes Then Return True
                            LocateObject(Form.Page, Obj.Cols(i))
                            Exit Function
                        End If
                        If Obj.Cols(i).DB_ValidationString = "@MustExists" Then
                            Obj.Cols(i).ValidationExpression = ""
                        Else
                            Obj.Cols(i).ValidationExpression = Obj.Cols(i).DB_ValidationString
                        End If
                    ElseIf LCase$(Strings.Left(Obj.Cols(i).DB_AttachFilter, 11)) = "billdetail." Then
                        'BillDetail Define'
                        SQL = Obj.Cols(i).DB_AttachFilter
                        ' The expected form is 'billdetail.<table>:<template>'. For
                        ' 'billdetail.t_detail:T001 x' the colon is at 20, so strMainTable =
                        ' Mid(SQL, 12, 8) = 't_detail', and strSubTable becomes 'T001' after
                        ' cutting at the space.
                        nPos = InStr(SQL, ":")
                        If nPos > 11 Then
                            strMainTable = Mid$(SQL, 12, nPos - 12)
                        End If
                        strSubTable = Mid$(SQL, nPos + 1)
                        nPos = InStr(strSubTable, " ")
                        If nPos > 0 Then
                            strSubTable = Strings.Left(strSubTable, nPos - 1)
                        End If
                        ' Two checks are made: the template must exist in t_m_form, and
                        ' t_m_ctl_grid must hold a grid of that template whose FUpdateTableName is
                        ' the named table.
                        If Cnn.GetSingleValue("Select count(*) from t_m_form Where FTemplateID='" & Replace(strSubTable, "'", "''") & "'") = 0 Then
                            If MsgBox("表格列[" & Obj.Cols(i).Caption & "]下拉列表指定的单据代码：" & strSubTable & "不存在，是否忽略？", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "提示") = vbYes Then Return True
                            LocateObject(Form.Page, Obj.Cols(i))
                            Exit Function
                        End If
                        If Cnn.GetSingleValue("select count(*) from t_m_ctl_grid Where FTemplateID='" & Replace(strSubTable, "'", "''") & "' And FUpdateTableName='" & Replace(strMainTable, "'", "''") & "'") = 0 Then
                            If MsgBox("表格列[" & Obj.Cols(i).Caption & "]下拉列表指定的单据子表：" & strMainTable & "不存在，是否忽略？", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "提示") = vbYes Then Return True
                            LocateObject(Form.Page, Obj.Cols(i))
                            Exit Function
                        End If
                        If Obj.Cols(i).DB_ValidationString = "@MustExists" Then
                            Obj.Cols(i).ValidationExpression = ""
                        Else
                            Obj.Cols(i).ValidationExpression = Obj.Cols(i).DB_ValidationString
                        End If

                    ElseIf UCase$(Strings.Left(Obj.Cols(i).DB_AttachFilter, 6)) = "BASIC:" Then
                        'BasicSet Define'
                        SQL = Obj.Cols(i).DB_AttachFilter
                        ' 'BASIC:' is six characters long. The code after it passes if it matches
                        ' either an FItemClassID or an FSQLTableName in t_ItemClass.
                        nPos = InStr(SQL, " ")
                        If nPos = 0 Then
                            QueueID = Mid$(SQL, 7)
                        Else
                            QueueID = Mid$(SQL, 7, nPos - 7)
                        End If
                        If Cnn.GetSingleValue("Select count(*) from t_ItemClass Where FItemClassID='" & Replace(QueueID, "'", "''") & "' Or FSQLTableName='" & Replace(QueueID, "'", "''") & "'") = 0 Then
                            If MsgBox("表格列[" & Obj.Cols(i).Caption & "]下拉列表指定的基础资料：" & QueueID & "不存在，是否忽略？", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "提示") = vbYes Then Return True
                            LocateObject(Form.Page, Obj.Cols(i))
                            Exit Function
                        End If
                        If Obj.Cols(i).DB_ValidationString = "@MustExists" Then
                            Obj.Cols(i).ValidationExpression = ""
                        Else
                            Obj.Cols(i).ValidationExpression = Obj.Cols(i).DB_ValidationString
                        End If
                    Else
                        'Other SrcTable Define'
                        strField = Trim(Obj.Cols(i).DB_ColumnInfo)
                        ' With no DB_ColumnInfo the source string stays empty and the user's
                        ' validation string is copied unchanged.
                        SQL = ""
                        If strField <> "" Then
                            SQL = "Select "
                            ' Entries of DB_ColumnInfo are taken with a tab separator through
                            ' GetSubStringN and GetSubString. Each entry is split on ';', and the
                            ' value GetKeyValue returns for 'Name' becomes one select column
                            ' followed by a comma.
                            For j = 1 To Easy.Win.EasyFC.GetSubStringN(strField, vbTab)
                                strFieldArr = Split(Easy.Win.EasyFC.GetSubString(strField, vbTab, j), ";")
                                strTemp = GetKeyValue(strFieldArr, "Name")
                                SQL = SQL & strTemp & ","
                            Next
                            blnWhere = False
                            ' Left drops the last comma. For example, names FNumber and FName over
                            ' t_Item give 'Select FNumber,FName From t_Item'.
                            SQL = Strings.Left(SQL, Len(SQL) - 1) & " From " & Obj.Cols(i).DB_SrcTable
                            ' An attach filter starting with 'ORDER ' is a sort clause and is
                            ' appended bare. Anything else becomes the WHERE, and blnWhere records
                            ' that later conditions must join with And.
                            If Obj.Cols(i).DB_AttachFilter <> "" Then
                                If UCase$(Strings.Left(Obj.Cols(i).DB_AttachFilter, 6)) = "ORDER " Then
                                    SQL = SQL & " " & Obj.Cols(i).DB_AttachFilter
                                Else
                                    SQL = SQL & " Where " & Obj.Cols(i).DB_AttachFilter
                                    blnWhere = True
                                End If
                            End If
                            ' The trailing ORDER clause is held in SQLWhere so the validation
                            ' condition and the temporary filter can go before it. Example: '...
                            ' Where FDeleted=0 Order by FName' splits into '... Where FDeleted=0'
                            ' and ' Order by FName'.
                            nPos = InStrRev(UCase$(SQL), " ORDER ")
                            If nPos > 0 Then
                                SQLWhere = Mid$(SQL, nPos)
                                SQL = Strings.Left(SQL, nPos - 1)
                            Else
                                SQLWhere = ""
                            End If
                            ' Continuing the example with DB_SrcField FNumber, the
                            ' ValidationExpression becomes "... Where FDeleted=0 And FNumber='@'".
                            ' A non-empty validation string other than '@MustExists' replaces it.
                            If Trim(Obj.Cols(i).DB_ValidationString) = "" Or Obj.Cols(i).DB_ValidationString = "@MustExists" Then
                                Obj.Cols(i).ValidationExpression = SQL & IIf(blnWhere, " And ", " Where ") & Obj.Cols(i).DB_SrcField & "='@'"
                            Else
                                Obj.Cols(i).ValidationExpression = Obj.Cols(i).DB_ValidationString
                            End If
                            If Trim(Obj.Cols(i).DB_TempAttachFilter) <> "" Then
                                SQL = SQL & IIf(blnWhere, " And ", " Where ") & Trim(Obj.Cols(i).DB_TempAttachFilter)
                            End If
                            ' Without an ORDER clause of its own, the list is sorted by
                            ' DB_SrcField; otherwise the split-off clause is restored after the
                            ' temporary filter.
                            If SQLWhere = "" Then
                                SQL = SQL & " Order by " & Obj.Cols(i).DB_SrcField
                            Else
                                SQL = SQL & SQLWhere
                            End If
                        Else
                            Obj.Cols(i).ValidationExpression = Obj.Cols(i).DB_ValidationString
                        End If
                    End If
                    ' Only select statements are test-run. LIST:, QUERY:, BILL:, billdetail and
                    ' BASIC: sources, and empty ones, skip this check because their text does not
                    ' start with 'select '.
                    If LCase$(Strings.Left(SQL, 7)) = "select " Then
                        ValiSQL = SQL
                        ' Only the last '@' is overwritten with '0' through the Mid statement, so
                        ' a one-parameter select can be test-run. For example, "... FNumber='@'"
                        ' becomes "... FNumber='0'".
                        If InStrRev(ValiSQL, "@") > 0 Then
                            Mid$(ValiSQL, InStrRev(ValiSQL, "@"), 1) = "0"
                        End If
                        ' The message includes Cnn.ErrDescription, which is read right after the
                        ' failed ValiditySQL.
                        If Not Cnn.ValiditySQL(ValiSQL) Then
                            If MsgBox("表格列[" & Obj.Cols(i).Caption & "]下拉列表数据源定义错误：" & Cnn.ErrDescription & "是否忽略？", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "提示") = vbYes Then Return True
                            LocateObject(Form.Page, Obj.Cols(i))
                            Exit Function
                        End If
                        ' A user-written validation statement is converted by GetValidationSQL,
                        ' labelled with the column caption. An empty result ends the build with
                        ' False and no further prompt here.
                        If Obj.Cols(i).DB_ValidationString <> "" AndAlso Obj.Cols(i).DB_ValidationString <> "@MustExists" Then
                            ValiSQL = GetValidationSQL(Obj.Cols(i).DB_ValidationString, "表格列" & Obj.Cols(i).Caption)
                            If ValiSQL = "" Then Exit Function
                            If Not Cnn.ValiditySQL(ValiSQL) Then
                                If MsgBox("表格列[" & Obj.Cols(i).Caption & "]下拉列表数据校验语句错误：" & Cnn.ErrDescription & "是否忽略？", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "提示") = vbYes Then Return True
                                LocateObject(Form.Page, Obj.Cols(i))
                                Exit Function
                            End If
                        End If
                    End If
                    ' Every column's DB_SourceString is overwritten here. Prefix-style columns get
                    ' their raw prefix text, and default-branch columns without DB_ColumnInfo get
                    ' an empty string.
                    Obj.Cols(i).DB_SourceString = SQL
                Next i
                ' A grid whose DB_SourceString is itself a select is handled by the custom-source
                ' checks further down. Otherwise the grid select is generated from the columns,
                ' and DB_SourceString may still hold an ORDER clause used below.
                If LCase$(Strings.Left(Trim$(Obj.DB_SourceString), 7)) <> "select " Then
                    ' The module-level Relations is set back to 0 before any GetRelation call for
                    ' this grid.
                    Relations = 0
                    SQL = "Select "
                    ' SQL collects the select list and SQL2 the FROM clause with the joins
                    ' appended by GetRelation. The two are combined only after all three column
                    ' loops.
                    SQL2 = " From " & Obj.UpdateTableName
                    ' First loop: it validates every named column and lists stored columns and
                    ' 'sql:' expression columns. Lookup columns that are not stored wait for the
                    ' later loops.
                    For i = 0 To Obj.Cols.Count - 1
                        If Trim(Obj.Cols(i).FieldName) <> "" Then
                            ' DB_SelActiveByField is a comma-separated list of column names; if
                            ' IndexOf returns -1 for any of them, the build stops.
                            If Trim(Obj.Cols(i).DB_SelActiveByField) <> "" Then
                                For nOrder = 1 To Easy.Win.EasyFC.GetSubStringN(Obj.Cols(i).DB_SelActiveByField, ",")
                                    If Obj.Cols.IndexOf(Easy.Win.EasyFC.GetSubString(Obj.Cols(i).DB_SelActiveByField, ",", nOrder), True) = -1 Then
                                        If MsgBox("无效的关联对象：" & Obj.Cols(i).Caption & "[" & Easy.Win.EasyFC.GetSubString(Obj.Cols(i).DB_SelActiveByField, ",", nOrder) & "]。是否忽略？", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "提示") = vbYes Then Return True
                                        LocateObject(Form.Page, Obj.Cols(i))
                                        Exit Function
                                    End If
                                Next nOrder
                            End If
                            ' An Image column with DB_EditorType 0 and no DB_DynFixedAttachFilter
                            ' is rejected. The message says binary storage needs a field that
                            ' stores the file name.
                            If Obj.Cols(i).FieldType = Column.FieldTypeEnum.Image AndAlso Obj.Cols(i).DB_EditorType = 0 AndAlso Obj.Cols(i).DB_DynFixedAttachFilter = "" Then
                                If MsgBox("文档类型列：" & Obj.Cols(i).Caption & " 的存储方式为二进制，但没有指定文件名称存储字段。是否忽略？", MsgBoxStyle.YesNo + MsgBoxStyle.Critical _
                                    + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "提示") = vbYes Then Return True
                                LocateObject(Form.Page, Obj.Cols(i))
                                Exit Function
                            End If
                            ' Stored columns are selected with the update table name as qualifier.
                            If Obj.Cols(i).Update Then
                                SQL = SQL & Obj.UpdateTableName & "." & Trim(Obj.Cols(i).FieldName) & ","

                                If Trim(Obj.Cols(i).DB_SrcTable) <> "" Then
                                    ' A join is added only when Grid_MustJoin returns true. When
                                    ' IsByRel holds, the join is on the column's own field.
                                    ' Otherwise it uses DB_RelationField, or the field name when
                                    ' that is empty. A relation field naming a different column
                                    ' adds no join here.
                                    If Grid_MustJoin(Obj, i) Then
                                        If IsByRel(Obj, Obj.Cols(i).FieldName, Obj.Cols(i).DB_SrcTable) Then
                                            SQL2 = SQL2 & GetRelation(Obj.UpdateTableName, Obj.Cols(i).FieldName, Obj.Cols(i).DB_SrcTable, Obj.Cols(i).DB_SrcField, "", "", "", "", -1)
                                        ElseIf Trim(Obj.Cols(i).DB_RelationField) = "" Or UCase$(Trim(Obj.Cols(i).DB_RelationField)) = UCase$(Trim(Obj.Cols(i).FieldName)) Then
                                            SQL2 = SQL2 & GetRelation(Obj.UpdateTableName, IIf(Trim(Obj.Cols(i).DB_RelationField) = "", Obj.Cols(i).FieldName, Trim(Obj.Cols(i).DB_RelationField)), Obj.Cols(i).DB_SrcTable, Obj.Cols(i).DB_SrcField, "", "", "", "", -1)
                                        End If
                                    End If
                                End If
                            Else
                                ' Unstored columns whose Expression contains 'sql:' contribute
                                ' that SQL expression under the column's field name.
                                nPos = InStr(LCase(Obj.Cols(i).Expression), "sql:")
                                If nPos > 0 Then
                                    nPos1 = InStr(LCase(Obj.Cols(i).Expression), "local:")
                                    ' The expression runs to the end of the text unless 'local:'
                                    ' follows 'sql:'. Example: 'sql:(a+b) local:x' gives nPos 1
                                    ' and nPos1 11, so Mid(Expression, 5, 6) takes '(a+b) '.
                                    If nPos > nPos1 Or nPos1 = 0 Then
                                        SQL = SQL & Mid$(Obj.Cols(i).Expression, nPos + 4) & " As " & Trim(Obj.Cols(i).FieldName) & ","
                                    Else
                                        SQL = SQL & Mid$(Obj.Cols(i).Expression, nPos + 4, nPos1 - nPos - 4) & " As " & Trim(Obj.Cols(i).FieldName) & ","
                                    End If
                                End If
                            End If
                        End If
                    Next i
                    ' Second loop: unstored lookup columns without an 'sql:' expression must name
                    ' a DB_RelationField. Their display value is read through the join belonging
                    ' to that related column.
                    For i = 0 To Obj.Cols.Count - 1
                        With Obj.Cols(i)
                            If Not .Update Then
                                If Trim(.FieldName) <> "" Then
                                    If Trim(.DB_SrcTable) <> "" Then
                                        If InStr(LCase(.Expression), "sql:") = 0 Then
                                            If Trim(.DB_RelationField) <> "" Then
                                                ' This is the same binary Image check as in the
                                                ' first loop, applied here to unstored columns.
                                                If .FieldType = Column.FieldTypeEnum.Image AndAlso .DB_EditorType = 0 AndAlso .DB_DynFixedAttachFilter = "" Then
                                                    If MsgBox("文档类型列：" & .Caption & " 的存储方式为二进制，但没有指定文件名称存储字段。是否忽略？", MsgBoxStyle.YesNo + MsgBoxStyle.Critical _
                                                        + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "提示") = vbYes Then Return True
                                                    LocateObject(Form.Page, Obj.Cols(i))
                                                    Exit Function
                                                End If
                                                ' Obj.Cols is indexed by the column name held in
                                                ' DB_RelationField. When the related column looks up
                                                ' the same table and is stored, the alias of its
                                                ' first-loop join is reused. When the related column
                                                ' is not stored, RelAlias stays empty and the third
                                                ' loop adds the field.
                                                If UCase$(Obj.Cols(.DB_RelationField).DB_SrcTable) = UCase$(.DB_SrcTable) Then
                                                    If Obj.Cols(.DB_RelationField).Update Then
                                                        RelAlias = GetAlias(Obj.UpdateTableName, .DB_RelationField, .DB_SrcTable, Obj.Cols(.DB_RelationField).DB_SrcField, "")
                                                    Else
                                                        RelAlias = ""
                                                    End If
                                                Else
                                                    ' For a different table, the chain starts at the
                                                    ' alias of the join reached through this column's
                                                    ' DB_SelActiveByField column. A join is then added
                                                    ' from there to this column's DB_SrcTable on the
                                                    ' related column's DB_SrcField.
                                                    RelAlias = GetAlias(Obj.UpdateTableName, Obj.Cols(.DB_SelActiveByField).DB_RelationField, Obj.Cols(.DB_SelActiveByField).DB_SrcTable, Obj.Cols(Obj.Cols(.DB_SelActiveByField).DB_RelationField).DB_SrcField, "")
                                                    SQL2 = SQL2 & GetRelation(RelAlias, Obj.Cols(.DB_RelationField).DB_SrcField, .DB_SrcTable, .DB_SrcField, "", "", "", "", -1)
                                                    ' GetAlias is called with the same arguments as the
                                                    ' GetRelation just above, so the column is selected
                                                    ' through the join that was appended to SQL2.
                                                    RelAlias = GetAlias(RelAlias, Obj.Cols(.DB_RelationField).DB_SrcField, .DB_SrcTable, .DB_SrcField, "")
                                                End If
                                                ' An empty alias leaves the column out of the select
                                                ' list here.
                                                If RelAlias <> "" Then
                                                    SQL = SQL & RelAlias & "." & .DB_SrcField & " As " & .FieldName & ","
                                                End If
                                            Else
                                                If MsgBox("请指明关联字段！对象[" & .Caption & "]。是否忽略？", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "提示") = vbYes Then Return True
                                                LocateObject(Form.Page, Obj.Cols(i))
                                                Exit Function
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End With
                    Next i
                    ' Third loop, run after the second loop has appended its joins. Columns whose
                    ' related column shares their source table but is not stored are read one join
                    ' further out.
                    For i = 0 To Obj.Cols.Count - 1
                        With Obj.Cols(i)
                            If Not .Update Then
                                If Trim(.FieldName) <> "" Then
                                    If Trim(.DB_SrcTable) <> "" Then
                                        If InStr(LCase(.Expression), "sql:") = 0 Then
                                            ' Only the pairing of the same source table with an
                                            ' unstored related column leads into the alias chain;
                                            ' all other columns pass through unchanged.
                                            If UCase$(Obj.Cols(.DB_RelationField).DB_SrcTable) = UCase$(.DB_SrcTable) Then
                                                If Not Obj.Cols(.DB_RelationField).Update Then
                                                    ' The related column's own DB_SelActiveByField must
                                                    ' name an existing column. That column's relation
                                                    ' field and source table start the chain.
                                                    If Obj.Cols.IndexOf(Obj.Cols(.DB_RelationField).DB_SelActiveByField, False) = -1 Then
                                                        If MsgBox("列 " & .Caption & " 中设置了无效的关联列(" & .DB_RelationField & ")。是否忽略？", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "提示") = vbYes Then Return True
                                                        LocateObject(Form.Page, Obj.Cols(i))
                                                        Exit Function
                                                    End If
                                                    ' There are two GetAlias steps. The first goes from
                                                    ' the update table to the table of the related
                                                    ' column's activating column. The second goes from
                                                    ' there to the related column's source table, on the
                                                    ' DB_SrcField of the column named by the related
                                                    ' column's DB_RelationField.
                                                    RelAlias = GetAlias(Obj.UpdateTableName, Obj.Cols(Obj.Cols(.DB_RelationField).DB_SelActiveByField).DB_RelationField, Obj.Cols(Obj.Cols(.DB_RelationField).DB_SelActiveByField).DB_SrcTable, Obj.Cols(Obj.Cols(Obj.Cols(.DB_RelationField).DB_SelActiveByField).DB_RelationField).DB_SrcField, "")
                                                    RelAlias = GetAlias(RelAlias, Obj.Cols(Obj.Cols(.DB_RelationField).DB_RelationField).DB_SrcField, Obj.Cols(.DB_RelationField).DB_SrcTable, Obj.Cols(.DB_RelationField).DB_SrcField, "")
                                                    SQL = SQL & RelAlias & "." & .DB_SrcField & " As " & .FieldName & ","
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End With
                    Next i
                    ' Left drops the trailing comma of the select list before the FROM clause and
                    ' joins are appended.
                    SQL = Strings.Left(SQL, Len(SQL) - 1) & SQL2
                    ' Without a custom filter, the grid is keyed on FBillID when
                    ' Form.TemplateClass is 0 and on FID otherwise. The statement is test-run with
                    ' the key set to 0 before '=@' is added.
                    If Obj.DB_SourceFilter = "" Then
                        If Not Cnn.ValiditySQL(SQL & " Where " & Obj.UpdateTableName & "." & IIf(Form.TemplateClass = 0, "FBillID", "FID") & "=0") Then
                            If MsgBox("表格数据源定义错误：" & Cnn.ErrDescription & "是否忽略？", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "提示") = vbYes Then Return True
                            Exit Function
                        End If
                        SQL = SQL & " Where " & Obj.UpdateTableName & "." & IIf(Form.TemplateClass = 0, "FBillID", "FID") & "=@"
                        ' Here DB_SourceString is not a select, so an ORDER clause in it becomes
                        ' the sort. Otherwise rows are sorted by the table's FOrder.
                        If LCase$(Strings.Left(Trim$(Obj.DB_SourceString), 6)) <> "order " Then
                            SQL = SQL & " Order by " & Obj.UpdateTableName & ".FOrder"
                        Else
                            SQL = SQL & " " & Obj.DB_SourceString
                        End If
                    Else
                        ' A custom filter replaces the key condition. DB_SourceString's ORDER
                        ' clause is added only when the text has no ' order by ' yet.
                        SQL = SQL & " Where " & Obj.DB_SourceFilter
                        If InStrRev(LCase(SQL), " order by ") = 0 Then
                            If LCase$(Strings.Left(Trim$(Obj.DB_SourceString), 6)) = "order " Then
                                SQL = SQL & " " & Obj.DB_SourceString
                            End If
                        End If
                        ' strExecStr is the test copy in which each '@' parameter is replaced by
                        ' 0; SQL itself keeps the parameters.
                        strExecStr = SQL
                        iPos = InStr(strExecStr, "@")
                        Do While iPos > 0
                            ' The name after '@' ends at the first quote, space, %, comma, closing
                            ' parenthesis, =, carriage return or arithmetic sign, or at the end of
                            ' the text. Scanning starts on the '@' itself, which is not a
                            ' delimiter.
                            For i1 = iPos To Len(strExecStr)
                                strChar = CType(Mid$(strExecStr, i1, 1), Char)
                                If strChar = "'" Then
                                    Exit For
                                ElseIf strChar = " " Then
                                    Exit For
                                ElseIf strChar = "%" Then
                                    Exit For
                                ElseIf strChar = "," Then
                                    Exit For
                                ElseIf strChar = ")" Then
                                    Exit For
                                ElseIf strChar = "=" Then
                                    Exit For
                                ElseIf strChar = vbCr Then
                                    Exit For
                                ElseIf strChar = "+" Then
                                    Exit For
                                ElseIf strChar = "-" Then
                                    Exit For
                                ElseIf strChar = "*" Then
                                    Exit For
                                ElseIf strChar = "/" Then
                                    Exit For
                                End If
                            Next i1
                            ' After the decrement, i1 is the last character of the name. For
                            ' 'FID=@FCustID and x' the scan stops at the space, giving 'FCustID'.
                            ' A bare '@' followed by a delimiter or at the end gives i1 = iPos and
                            ' means the key field.
                            i1 = i1 - 1
                            If i1 = iPos Then
                                strField = IIf(Form.TemplateClass = 0, "FBillID", "FID")
                            Else
                                strField = Mid$(strExecStr, iPos + 1, i1 - iPos)
                            End If
                            ' Every parameter must name an object that GetBaseObj finds on the
                            ' form page; the message calls these objects the ones outside the
                            ' grid.
                            If GetBaseObj(Form.Page, strField) Is Nothing Then
                                If MsgBox("表格数自定义过滤中的参数字段" & strField & "不在表外项中！是否忽略？", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "提示") = vbYes Then
                                    Return True
                                End If
                                Exit Function
                            Else
                                ' For example, 'FID=@FCustID and x' becomes 'FID=0 and x'. The
                                ' next search starts just after the inserted 0.
                                strExecStr = Strings.Left(strExecStr, iPos - 1) & "0" & Mid$(strExecStr, i1 + 1)
                            End If
                            iPos = InStr(iPos + 1, strExecStr, "@")
                        Loop
                        ' The statement with all parameters replaced is test-run once.
                        If Not Cnn.ValiditySQL(strExecStr) Then
                            If MsgBox("表格自定义数据源错误：" & Cnn.ErrDescription & "是否忽略？", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "提示") = vbYes Then
                                Return True
                            End If
                            Exit Function
                        End If
                    End If
                    ' Editable grids that allow updates must also pass ValidityGridInsertSQL.
                    If Obj.DB_AllowEditing Then
                        If Obj.AllowUpdate Then
                            If Not ValidityGridInsertSQL(Form, Obj) Then
                                If MsgBox("表格数据列错误：" & Cnn.ErrDescription & "是否忽略？", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "提示") = vbYes Then Return True
                                Exit Function
                            End If
                        End If
                    End If
                End If
            End If
            ' This handles grids whose DB_SourceString is their own select. Its parameters are
            ' checked against form objects and the statement is test-run with them replaced.
            If LCase$(Strings.Left(Trim$(Obj.DB_SourceString), 7)) = "select " Then 'Self-Defined Source Grid
                ' With no DB_SourceFilter, the select itself must contain an '@'.
                If Obj.DB_SourceFilter = "" Then
                    If InStrRev(Obj.DB_SourceString, "@") = 0 Then
                        If MsgBox("表格自定义数据源中缺少参数定义'@'！是否忽略？", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "提示") = vbYes Then Return True
                        Exit Function
                    End If
                    SQL = Obj.DB_SourceString
                ElseIf LCase$(Strings.Left(Obj.DB_SourceFilter, 6)) = "order " Then
                    ' A filter starting with 'order ' is a sort clause; any other filter is
                    ' appended after ' Where '.
                    SQL = Obj.DB_SourceString & " " & Obj.DB_SourceFilter
                Else
                    SQL = Obj.DB_SourceString & " Where " & Obj.DB_SourceFilter
                End If
                'Validate headKey
                'Query object if it is a parameter in the sql string
                strExecStr = SQL
                iPos = InStr(strExecStr, "@")
                Do While iPos > 0
                    For i2 = iPos To Len(strExecStr)
                        strChar = CType(Mid$(strExecStr, i2, 1), Char)
                        If strChar = "'" Then
                            Exit For
                        ElseIf strChar = " " Then
                            Exit For
                        ElseIf strChar = "%" Then
                            Exit For
                        ElseIf strChar = "," Then
                            Exit For
                        ElseIf strChar = ")" Then
                            Exit For
                        ElseIf strChar = "=" Then
                            Exit For
                        ElseIf strChar = vbCr Then
                            Exit For
                        ElseIf strChar = "+" Then
                            Exit For
                        ElseIf strChar = "-" Then
                            Exit For
                        ElseIf strChar = "*" Then
                            Exit For
                        ElseIf strChar = "/" Then
                            Exit For
                        End If
                    Next i2
                    i2 = i2 - 1
                    ' A bare '@' stands for the key field. A named parameter is only accepted when
                    ' DB_SourceFilter is not empty.
                    If i2 = iPos Then
                        strField = IIf(Form.TemplateClass = 0, "FBillID", "FID")
                    Else
                        strField = Mid(strExecStr, iPos + 1, i2 - iPos)
                        If Obj.DB_SourceFilter = "" Then
                            If MsgBox("表格数自定义数据源中有参数字段，应将其设置于自定义过滤中或自定义过滤不可空！是否忽略？", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "提示") = vbYes Then
                                Return True
                            End If
                            Exit Function
                        End If
                    End If
                    If GetBaseObj(Form.Page, strField) Is Nothing Then
                        If MsgBox("表格数自定义数据源中的参数字段" & strField & "不在表外项中！是否忽略？", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "提示") = vbYes Then
                            Return True
                        End If
                        Exit Function
                    Else
                        ' The parameter is replaced by 0 in the test copy only, as in the
                        ' generated-grid case above.
                        strExecStr = Strings.Left(strExecStr, iPos - 1) & "0" & Mid$(strExecStr, i2 + 1)
                    End If

                    iPos = InStr(iPos + 1, strExecStr, "@")
                Loop
                If Not Cnn.ValiditySQL(strExecStr) Then
                    If MsgBox("表格自定义数据源错误：" & Cnn.ErrDescription & "是否忽略？", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "提示") = vbYes Then
                        Return True
                    End If
                    Exit Function
                End If
            Else 'Self-Defined Update Grid
                ' A grid with an update table that does not use its own select gets the insert
                ' check when AllowUpdate is set.
                If Obj.UpdateTableName <> "" Then
                    If Obj.AllowUpdate Then
                        If Not ValidityGridInsertSQL(Form, Obj) Then
                            If MsgBox("表格自定义数据列错误：" & Cnn.ErrDescription & "是否忽略？", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "提示") = vbYes Then Return True
                            Exit Function
                        End If
                    End If
                End If
            End If
            ' SQL keeps its '@' parameters, since only strExecStr had them replaced before the
            ' test run.
            Obj.SourceString = SQL
            Return True
        Catch exp As Exception
            ' Any exception raised during the build is shown with its message; Yes still returns
            ' True, and No returns False.
            If MsgBox("生成表格数据源时出错，请检查模板设置，错误信息：" & exp.Message & "是否忽略？", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "提示") = vbYes Then Return True
            Exit Function
        End Try

    End Function

End Module
