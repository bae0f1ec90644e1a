' Prepares the SQL that the bill designer stores for its controls and checks it against the
' database before saving. BuildSQL runs the base-form step first and then one step per grid on the
' page, and stops at the first failure. BuildComboSQL turns a combo box's DB_AttachFilter into
' SourceString and ValidationString, checking that any referenced query, bill, sub-table or item
' class exists. It then test-runs the resulting SQL through Cnn. Each check can end with a Yes/No
' prompt, so the outcome depends on the user's answer as well as on the data.
Imports C1.Win.C1Command
Imports C1.Win.C1Input
Imports Easy
Imports Easy.Win
Imports Easy.Win.Input
Imports Easy.Win.EasyUser

Partial Module ModBillDesign


    Dim Relation() As RelationStru
    Dim Relations As Integer
#Region "DES_Form"
    ''' <summary>
    ''' Module-level initializers run once, on the module's first use, so changing the local value
    ''' affects later sessions rather than designers that are already open.
    ''' </summary>
    Public BillDesigner_BaseLabelAppend As String = ModMain.EasyUser.ReadLocalValue("BillDesigner-BaseLabelAppend", "：")
    Public BillDesigner_BaseControlBorderStyle As Short = ModMain.EasyUser.ReadLocalValue("BillDesigner-BaseControlBorderStyle", 2)
    Public PropForm As frmBillProperty
    ''' <summary>
    ''' Returns True only when BuildBaseSQL and every BuildGridSQL call succeed; any failure leaves
    ''' the function through Exit Function with the default False, and later grids are not
    ''' processed.
    ''' </summary>
    Public Function BuildSQL(ByVal Form As frmBillDesigner) As Boolean
        If BuildBaseSQL(Form) = False Then Exit Function
        ' Grids are matched by runtime type name, so only controls whose class is named exactly
        ' EasyGrid get grid SQL.
        For Each Obj In GetControls(Form.Page)
            If Obj.GetType.Name = "EasyGrid" Then
                If BuildGridSQL(Form, Obj) = False Then Exit Function
            End If
        Next
        Return True
    End Function
#End Region

#Region "DES_ComboBox"
    ''' <summary>
    ''' Fills SourceString and ValidationString from DB_AttachFilter, choosing the case by a
    ''' case-insensitive prefix: SELECT, LIST:, QUERY:, BILL:, billdetail:, billdetail., BASIC:, or
    ''' otherwise the column list. Exit Function paths return the Integer default 0.
    ''' </summary>
    Public Function BuildComboSQL(ByVal Obj As Easy.Win.Input.EasyComboBox, Optional ByVal PromptType As Integer = 0) As Integer
        'BuildComboSQL 返回:-1:取消;0:出错;1:正确
        Dim Errs As String

        ' Only 0 and -1 stop here; any other ChkPropOk result continues to the SQL build.
        Select Case ChkPropOk(Obj)
            Case 0
                Return 0
            Case -1
                Return -1
        End Select

        Dim i As Integer
        Dim x As Integer
        Dim Bool As Boolean
        If UCase(Strings.Left(Obj.DB_AttachFilter, 6)) = "SELECT" Then
            Obj.SourceString = Obj.DB_AttachFilter
            ' x is the start of the last " ORDER " (the leading space), so Left(s, x) keeps
            ' everything before the ordering and Left(s, x - 1) drops that space as well.
            x = InStrRev(UCase(Obj.SourceString), " ORDER ")
            If Obj.DB_ValidationString = "" Or Obj.DB_ValidationString = "@MustExists" Then
                ' For "Select a from t order by a" the check becomes "Select a.* from (Select a
                ' from t ) a Where <TextField>='@'", because ORDER BY is cut out of the subquery.
                Obj.ValidationString = "Select a.* from (" & IIf(x = 0, Obj.SourceString, Left(Obj.SourceString, x)) & ") a Where " & Obj.TextField & "='@'"
            Else
                Obj.ValidationString = Obj.DB_ValidationString
            End If
            If Trim(Obj.DB_TempAttachFilter) <> "" Then
                If x > 0 Then
                    ' The temporary filter goes in front of the ordering. For "Select a from t
                    ' where b=1 order by a" and filter "c=2" the result is "Select a from t where
                    ' b=1 And c=2 order by a". And is chosen if " WHERE " appears anywhere in the
                    ' text.
                    Obj.SourceString = Left(Obj.SourceString, x - 1) & IIf(InStrRev(UCase(Obj.SourceString), " WHERE ") > 0, " And ", " Where ") & Trim(Obj.DB_TempAttachFilter) & Mid(Obj.SourceString, x)
                Else
                    Obj.SourceString = Obj.SourceString & IIf(InStrRev(UCase(Obj.SourceString), " WHERE ") > 0, " And ", " Where ") & Trim(Obj.DB_TempAttachFilter)
                End If
            End If
        ElseIf UCase(Left(Obj.DB_AttachFilter, 5)) = "LIST:" Then
            ' Prefixed forms such as LIST: are stored unchanged; they never start with "select ",
            ' so the SourceString test at the end skips them.
            Obj.SourceString = Obj.DB_AttachFilter
            '判断有效性,UI只做一些简单判断
            If Obj.DB_ValidationString = "@MustExists" Then
                ' In the prefixed branches @MustExists clears ValidationString, so
                ' GetValidationSQL later receives an empty string.
                Obj.ValidationString = ""
            Else
                Obj.ValidationString = Obj.DB_ValidationString
            End If
        ElseIf UCase(Strings.Left(Obj.DB_AttachFilter, 6)) = "QUERY:" Then
            Obj.SourceString = Obj.DB_AttachFilter
            '判断有效性,UI只做一些简单判断

            x = InStr(Obj.SourceString, " ")
            Dim QueryID As String
            ' The id runs from after "QUERY:" to the first space. For example, "QUERY:Q01 x" gives
            ' x = 10 and Mid(s, 7, 3) = "Q01"; with no space the rest of the string is used.
            If x = 0 Then
                QueryID = Mid(Obj.SourceString, 7)
            Else
                QueryID = Mid(Obj.SourceString, 7, x - 7)
            End If
            ' Only queries with FQueryType=1 count; quotes in the id are doubled before it is put
            ' into the SQL text.
            If Cnn.GetSingleValue("Select count(*) from t_r_sql_query Where FQueryID='" & Replace(QueryID, "'", "''") & "' And FQueryType=1") = 0 Then
                ' Answering Yes returns -1 (cancel); No falls to Exit Function and returns 0
                ' (error). The BILL:, billdetail: and BASIC: checks behave the same way.
                If MsgBox("下拉列表[" & IIf(Trim(Obj.LabelText) <> "", Obj.LabelText, IIf(Obj.DB_Descript <> "", Obj.DB_Descript, Obj.DB_FieldName)) & "]指定的自定义查询代码：" & QueryID & "不存在，是否忽略？", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "提示") = MsgBoxResult.Yes Then
                    Return -1
                Else
                    Exit Function
                End If
            End If
            If Obj.DB_ValidationString = "@MustExists" Then
                Obj.ValidationString = ""
            Else
                Obj.ValidationString = Obj.DB_ValidationString
            End If
        ElseIf UCase(Strings.Left(Obj.DB_AttachFilter, 5)) = "BILL:" Then
            Obj.SourceString = Obj.DB_AttachFilter
            '判断单据是否存在

            x = InStr(Obj.SourceString, " ")
            Dim FTemplateID As String
            If x = 0 Then
                ' "BILL:" is five characters long, so the template id starts at position 6.
                FTemplateID = Mid(Obj.SourceString, 6)
            Else
                FTemplateID = Mid(Obj.SourceString, 6, x - 6)
            End If
            If Cnn.GetSingleValue("Select count(*) from t_m_form Where FTemplateID='" & Replace(FTemplateID, "'", "''") & "'") = 0 Then
                If MsgBox("下拉列表[" & IIf(Trim(Obj.LabelText) <> "", Obj.LabelText, IIf(Obj.DB_Descript <> "", Obj.DB_Descript, Obj.DB_FieldName)) & "]指定的单据代码：" & FTemplateID & "不存在，是否忽略？", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "提示") = MsgBoxResult.Yes Then
                    Return -1
                Else
                    Exit Function
                End If
            End If

            If Obj.DB_ValidationString = "@MustExists" Then
                Obj.ValidationString = ""
            Else
                Obj.ValidationString = Obj.DB_ValidationString
            End If
        ElseIf LCase(Strings.Left(Obj.DB_AttachFilter, 11)) = "billdetail:" Then
            Obj.SourceString = Obj.DB_AttachFilter
            '判断单据是否存在

            x = InStr(Obj.SourceString, " ")
            Dim FTemplateID As String
            If x = 0 Then
                ' "billdetail:" is eleven characters, so the template id starts at position 12.
                FTemplateID = Mid(Obj.SourceString, 12)
            Else
                FTemplateID = Mid(Obj.SourceString, 12, x - 12)
            End If
            If Cnn.GetSingleValue("Select count(*) from t_m_form Where FTemplateID='" & Replace(FTemplateID, "'", "''") & "'") = 0 Then
                If MsgBox("下拉列表[" & IIf(Trim(Obj.LabelText) <> "", Obj.LabelText, IIf(Obj.DB_Descript <> "", Obj.DB_Descript, Obj.DB_FieldName)) & "]指定的单据代码：" & FTemplateID & "不存在，是否忽略？", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "提示") = MsgBoxResult.Yes Then
                    Return -1
                Else
                    Exit Function
                End If
            End If

            If Obj.DB_ValidationString = "@MustExists" Then
                Obj.ValidationString = ""
            Else
                Obj.ValidationString = Obj.DB_ValidationString
            End If
        ElseIf LCase(Strings.Left(Obj.DB_AttachFilter, 11)) = "billdetail." Then
            'billdetail.xxx:sdfdfasdfasdfasdfasdf
            Obj.SourceString = Obj.DB_AttachFilter

            ' Expected form is billdetail.<grid table>:<template>. For "billdetail.t_entry:B001 x"
            ' the colon is at 19, so GridTabName is "t_entry", and FTemplateID is "B001" once it
            ' is cut at the space.
            x = InStr(Obj.SourceString, ":")
            Dim GridTabName As String
            ' Without a colon x is 0, GridTabName is left unassigned and FTemplateID becomes the
            ' whole string.
            If x > 11 Then
                GridTabName = Mid(Obj.SourceString, 12, x - 12)
            End If
            Dim FTemplateID As String
            FTemplateID = Mid(Obj.SourceString, x + 1)


            x = InStr(FTemplateID, " ")
            If x > 0 Then
                FTemplateID = Left(FTemplateID, x - 1)
            End If
            If Cnn.GetSingleValue("Select count(*) from t_m_form Where FTemplateID='" & Replace(FTemplateID, "'", "''") & "'") = 0 Then
                If MsgBox("下拉列表[" & IIf(Trim(Obj.LabelText) <> "", Obj.LabelText, IIf(Obj.DB_Descript <> "", Obj.DB_Descript, Obj.DB_FieldName)) & "]指定的单据代码：" & FTemplateID & "不存在，是否忽略？", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "提示") = MsgBoxResult.Yes Then
                    Return -1
                Else
                    Exit Function
                End If
            End If
            ' ValidationString is set before the sub-table check, so it is already assigned even
            ' when that check returns -1 or 0.
            If Obj.DB_ValidationString = "@MustExists" Then
                Obj.ValidationString = ""
            Else
                Obj.ValidationString = Obj.DB_ValidationString
            End If

            '判断字表FUpdateTableName是否存在
            If Cnn.GetSingleValue("select count(*) from t_m_ctl_grid Where FTemplateID='" & Replace(FTemplateID, "'", "''") & "' And FUpdateTableName='" & Replace(GridTabName, "'", "''") & "'") = 0 Then
                If MsgBox("下拉列表[" & IIf(Trim(Obj.LabelText) <> "", Obj.LabelText, IIf(Obj.DB_Descript <> "", Obj.DB_Descript, Obj.DB_FieldName)) & "]指定的单据子表：" & GridTabName & "不存在，是否忽略？", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "提示") = MsgBoxResult.Yes Then
                    Return -1
                Else
                    Exit Function
                End If
            End If
        ElseIf UCase(Strings.Left(Obj.DB_AttachFilter, 6)) = "BASIC:" Then
            Obj.SourceString = Obj.DB_AttachFilter

            '判断资料分类是否存在

            x = InStr(Obj.SourceString, " ")
            Dim FItemClassID As String
            If x = 0 Then
                FItemClassID = Mid(Obj.SourceString, 7)
            Else
                FItemClassID = Mid(Obj.SourceString, 7, x - 7)
            End If
            ' The class is found if the text matches either FItemClassID or FSQLTableName.
            If Cnn.GetSingleValue("Select count(*) from t_ItemClass Where FItemClassID='" & Replace(FItemClassID, "'", "''") & "' Or FSQLTableName='" & Replace(FItemClassID, "'", "''") & "'") = 0 Then
                If MsgBox("下拉列表[" & IIf(Trim(Obj.LabelText) <> "", Obj.LabelText, IIf(Obj.DB_Descript <> "", Obj.DB_Descript, Obj.DB_FieldName)) & "]指定的基础资料：" & FItemClassID & "不存在，是否忽略？", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "提示") = MsgBoxResult.Yes Then
                    Return -1
                Else
                    Exit Function
                End If
            End If

            If Obj.DB_ValidationString = "@MustExists" Then
                Obj.ValidationString = ""
            Else
                Obj.ValidationString = Obj.DB_ValidationString
            End If
        ElseIf Obj.Cols.Count >= 0 Then
            ' Columns are qualified with DB_SrcTable. For columns a, b on table t this gives
            ' "Select t.a,t.b From t"; the trailing comma is removed with Left.
            Obj.SourceString = "Select "
            For i = 0 To Obj.Cols.Count - 1
                Obj.SourceString = Obj.SourceString & Obj.DB_SrcTable & "." & Obj.Cols(i).Name & ","
            Next
            Obj.SourceString = Left(Obj.SourceString, Strings.Len(Obj.SourceString) - 1) & " From " & Obj.DB_SrcTable
            ' The item-class join is added for t_item so the default ordering below can sort by
            ' t_ItemClass.FIndex.
            If LCase(Obj.DB_SrcTable) = "t_item" Then
                Obj.SourceString = Obj.SourceString & " left outer join t_ItemClass on t_Item.FItemClassID=t_ItemClass.FItemClassID"
            End If
            If Obj.DB_AttachFilter <> "" Then
                ' A filter that starts with "ORDER " is only an ordering, so no Where is added and
                ' Bool stays False.
                If UCase(Strings.Left(Obj.DB_AttachFilter, 6)) = "ORDER " Then
                    Obj.SourceString = Obj.SourceString & " " & Trim(Obj.DB_AttachFilter)
                Else
                    Obj.SourceString = Obj.SourceString & " Where " & Trim(Obj.DB_AttachFilter)
                    ' Bool records that a Where clause exists, so later conditions are joined with
                    ' And.
                    Bool = True
                End If
            End If
            Dim OrderStr As String
            ' The ordering is set aside so the validation SQL and the temporary filter can be
            ' added before it. For "... Where x=1 order by b", OrderStr becomes " order by b".
            x = InStrRev(UCase(Obj.SourceString), " ORDER ")
            If x > 0 Then
                OrderStr = Mid(Obj.SourceString, x)
                Obj.SourceString = Left(Obj.SourceString, x - 1)
            End If
            ' The generated check adds "<table>.<TextField>='@'" to the source without its
            ' ordering, for example "Select t.a,t.b From t Where x=1 And t.a='@'" when TextField
            ' is a.
            If Trim(Obj.DB_ValidationString) = "" Or Obj.DB_ValidationString = "@MustExists" Then '自动生成校验语录
                Obj.ValidationString = Obj.SourceString & IIf(Bool, " And ", " Where ") & Obj.DB_SrcTable & "." & Obj.TextField & "='@'"
            Else
                Obj.ValidationString = Obj.DB_ValidationString
            End If
            If Trim(Obj.DB_TempAttachFilter) <> "" Then
                ' The temporary filter affects only SourceString and is added after the validation
                ' SQL is built, so validation ignores it.
                Obj.SourceString = Obj.SourceString & IIf(Bool, " And ", " Where ") & Trim(Obj.DB_TempAttachFilter)
            End If
            ' With no ordering given, rows sort by TextField (for t_item, by item-class index
            ' first); otherwise the saved ordering is put back at the end.
            If OrderStr = "" Then
                If LCase(Obj.DB_SrcTable) = "t_item" Then
                    Obj.SourceString = Obj.SourceString & " Order by t_ItemClass.FIndex,t_Item." & Obj.TextField
                Else
                    Obj.SourceString = Obj.SourceString & " Order by " & Obj.DB_SrcTable & "." & Obj.TextField  '修改字段名必须加表名，因通过单据编辑子表定义或设置下拉框内容时修改了字段名
                End If
            Else
                Obj.SourceString = Obj.SourceString & OrderStr
            End If
        End If
        ' Only SQL that begins with "select " (any case, with a space) is test-run here.
        If Left(LCase(Obj.SourceString), 7) = "select " Then
            ' PromptType 0 asks whether to ignore the error (Yes returns -1); any other PromptType
            ' shows an OK-only message. Every path except Yes returns 0.
            If Not Cnn.ValiditySQL(Obj.SourceString) Then
                If PromptType = 0 Then
                    If MsgBox("下拉列表 " & IIf(Trim(Obj.LabelText) <> "", Obj.LabelText, IIf(Obj.DB_Descript <> "", Obj.DB_Descript, Obj.DB_FieldName)) & " 数据源错误:" & Cnn.ErrDescription & "是否忽略？", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "提示") = MsgBoxResult.Yes Then
                        Return -1
                    End If
                Else
                    MsgBox("数据源定义错误:" & Cnn.ErrDescription, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "提示")
                End If
                Return 0
            End If
        End If
        ' GetValidationSQL builds the statement to test from ValidationString; an empty result
        ' means there is nothing to check, and the control counts as valid.
        Errs = GetValidationSQL(Obj.ValidationString, Obj.LabelText)
        If Errs = "" Then Return 1
        ' Prompting follows the same rules as the source check above: Yes returns -1, otherwise 0.
        If Not Cnn.ValiditySQL(Errs) Then
            If PromptType = 0 Then
                If MsgBox("下拉列表 " & IIf(Trim(Obj.LabelText) <> "", Obj.LabelText, IIf(Obj.DB_Descript <> "", Obj.DB_Descript, Obj.DB_FieldName)) & " 数据校验语句错误:" & Cnn.ErrDescription & "是否忽略？", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "提示") = MsgBoxResult.Yes Then
                    Return -1
                End If
            Else
                MsgBox("数据校验语句错误:" & Cnn.ErrDescription, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "提示")
            End If
            Return 0
        End If
        Return 1
    End Function
#End Region



End Module
