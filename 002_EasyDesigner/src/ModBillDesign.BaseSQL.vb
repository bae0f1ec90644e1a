Imports Easy.Win
Imports Easy.Win.Input

Partial Module ModBillDesign

    ''' <summary>
    ''' Builds the drop-down sources of the template's combo boxes and the template's own data query
    ''' (Form.SourceString): the bound fields of its update table, the shown fields read through a
    ''' related field's source table, checked with the key (FBillID for bills, FID for basic data).
    ''' Like BuildGridSQL it returns True when everything checks out or the designer chose to
    ''' ignore a reported problem, False otherwise.
    ''' </summary>
    Public Function BuildBaseSQL(ByVal Form As frmBillDesigner) As Boolean
        Dim Obj As Object
        For Each Obj In GetControls(Form.Page)
            If TypeOf Obj Is EasyComboBox Then
                If BuildComboSQL(Obj) = 0 Then
                    LocateObject(Form.Page, Obj)
                    Exit Function
                End If
            End If
        Next
        If Trim(Form.UpdateTableName) = "" Then
            Form.SourceString = ""
            Return True
        End If
        Dim UpdateTable As String = Trim(Form.UpdateTableName)
        Dim KeyField As String = IIf(Form.TemplateClass = 0, "FBillID", "FID")
        Dim SQL As String = "Select "
        Dim SQL2 As String = " From " & UpdateTable
        Dim nPos As Integer, nPos1 As Integer, RelAlias As String
        Relations = 0
        ' First pass: the fields of the update table, and the joins the combo boxes need.
        For Each Obj In GetControls(Form.Page)
            If Not IsBaseField(Obj) Then Continue For
            If Trim(Obj.DB_FieldName) = "" Then Continue For
            If Obj.DB_Update Then
                SQL = SQL & UpdateTable & "." & Trim(Obj.DB_FieldName) & ","
                If TypeOf Obj Is EasyComboBox AndAlso Trim(Obj.DB_SrcTable) <> "" AndAlso Trim(Obj.DB_SrcField) <> "" Then
                    If Base_MustJoin(Form, Obj) Then
                        SQL2 = SQL2 & GetRelation(UpdateTable, Trim(Obj.DB_FieldName), Trim(Obj.DB_SrcTable), Trim(Obj.DB_SrcField))
                        ' The list's query columns come with the record under their aliases (the bill window reads them, ModDW ReadData).
                        For Each Col As Object In Obj.Cols
                            If Col.Query AndAlso Trim(Col.Alias) <> "" AndAlso LCase(Trim(Col.Alias)) <> LCase(Trim(Obj.DB_FieldName)) Then SQL = SQL & GetAlias(UpdateTable, Trim(Obj.DB_FieldName), Trim(Obj.DB_SrcTable), Trim(Obj.DB_SrcField), "") & "." & Trim(Col.Name) & " As " & Trim(Col.Alias) & ","
                        Next
                    End If
                End If
            ElseIf Not (TypeOf Obj Is EasyImage OrElse TypeOf Obj Is EasyDocument) Then
                ' A shown field may be an expression: the text after "sql:", up to "local:".
                nPos = InStr(LCase(Obj.DB_Expression & ""), "sql:")
                If nPos > 0 Then
                    nPos1 = InStr(LCase(Obj.DB_Expression), "local:")
                    If nPos > nPos1 Or nPos1 = 0 Then
                        SQL = SQL & Mid(Obj.DB_Expression, nPos + 4) & " As " & Trim(Obj.DB_FieldName) & ","
                    Else
                        SQL = SQL & Mid(Obj.DB_Expression, nPos + 4, nPos1 - nPos - 4) & " As " & Trim(Obj.DB_FieldName) & ","
                    End If
                ElseIf Trim(Obj.DB_SrcTable) = "" AndAlso InStr(LCase(Obj.DB_Expression & ""), "local:") = 0 Then
                    ' A field of the table that the bill shows but does not write (its period, check marks) is read as it stands.
                    SQL = SQL & UpdateTable & "." & Trim(Obj.DB_FieldName) & ","
                End If
            End If
        Next
        ' Second pass: shown fields (not updated) read from the source table of the field named by
        ' their DB_RelationField, joined on that field's source key.
        For Each Obj In GetControls(Form.Page)
            If Not IsBaseField(Obj) OrElse TypeOf Obj Is EasyImage OrElse TypeOf Obj Is EasyDocument Then Continue For
            If Obj.DB_Update OrElse Trim(Obj.DB_FieldName) = "" OrElse Trim(Obj.DB_SrcTable) = "" Then Continue For
            If InStr(LCase(Obj.DB_Expression & ""), "sql:") > 0 Then Continue For
            If Trim(Obj.DB_RelationField) = "" Then
                If MsgBox("请指明关联字段！对象[" & IIf(Trim(Obj.LabelText) <> "", Obj.LabelText, Obj.DB_FieldName) & "]。是否忽略？", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "提示") = vbYes Then Return True
                LocateObject(Form.Page, Obj)
                Exit Function
            End If
            Dim RelObj As Object = GetBaseObj(Form.Page, Trim(Obj.DB_RelationField))
            If RelObj Is Nothing OrElse Not RelObj.DB_Update Then
                If MsgBox("对象[" & IIf(Trim(Obj.LabelText) <> "", Obj.LabelText, Obj.DB_FieldName) & "]中设置了无效的关联字段(" & Obj.DB_RelationField & ")。是否忽略？", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "提示") = vbYes Then Return True
                LocateObject(Form.Page, Obj)
                Exit Function
            End If
            Dim RelKey As String = IIf(UCase(Trim(RelObj.DB_SrcTable)) = UCase(Trim(Obj.DB_SrcTable)) AndAlso Trim(RelObj.DB_SrcField) <> "", Trim(RelObj.DB_SrcField), "FID")
            RelAlias = GetAlias(UpdateTable, Trim(RelObj.DB_FieldName), Trim(Obj.DB_SrcTable), RelKey, "")
            If RelAlias = "" Then
                SQL2 = SQL2 & GetRelation(UpdateTable, Trim(RelObj.DB_FieldName), Trim(Obj.DB_SrcTable), RelKey)
                RelAlias = GetAlias(UpdateTable, Trim(RelObj.DB_FieldName), Trim(Obj.DB_SrcTable), RelKey, "")
            End If
            SQL = SQL & RelAlias & "." & Trim(Obj.DB_SrcField) & " As " & Trim(Obj.DB_FieldName) & ","
        Next
        If SQL = "Select " Then SQL = "Select " & UpdateTable & ".*,"
        ' The bill window adds its own key condition (ModDW ReadData), so the query ends with its joins.
        SQL = Strings.Left(SQL, Len(SQL) - 1) & SQL2
        If Not Cnn.ValiditySQL(SQL & " Where " & UpdateTable & "." & KeyField & "=0") Then
            If MsgBox("单据数据源定义错误：" & Cnn.ErrDescription & "是否忽略？", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "提示") = vbYes Then Return True
            Exit Function
        End If
        If Not ValidityBaseInsertSQL(Form) Then
            If MsgBox("单据表外项数据列错误：" & Cnn.ErrDescription & "是否忽略？", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "提示") = vbYes Then Return True
            Exit Function
        End If
        Form.SourceString = SQL
        Return True
    End Function

    ''' <summary>
    ''' The controls that stand for a field of the template's own table.
    ''' </summary>
    Private Function IsBaseField(ByVal Obj As Object) As Boolean
        Return TypeOf Obj Is EasyTextBox OrElse TypeOf Obj Is EasyComboBox OrElse TypeOf Obj Is EasyDatePicker OrElse _
            TypeOf Obj Is EasyCheckBox OrElse TypeOf Obj Is EasyRadioButton OrElse TypeOf Obj Is EasyNumericBox OrElse _
            TypeOf Obj Is EasyColor OrElse TypeOf Obj Is EasyImage OrElse TypeOf Obj Is EasyDocument
    End Function

End Module
