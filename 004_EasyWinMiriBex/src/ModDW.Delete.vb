' Deletes the current record of a DataWindow inside an account-database transaction, after
' checking that no other table still references it. It also expands bracketed field placeholders
' in SQL text and in grid column expressions, using the values of the window's editors. Delete
' drives the flow: the BeforeDelete hook may cancel the delete or take over the reference check,
' and AllowDelete scans four metadata sources for referencing rows. The row is then deleted, the
' AfterDelete hook may veto, attached files are removed and the transaction is committed.
' SetSqlExpress and ExplanGridColExpressionForExpand share the same [Name] placeholder syntax, and
' both first resolve system parameters through EasyWhere.SetSysPara.
Imports Easy.Win.Input

Partial Module ModDW

    ''' <summary>
    ''' Returns True only when none of the four scans finds a row whose referencing column equals
    ''' ItemID. The first hit names the item class, form or custom table that holds the reference
    ''' and returns False. An exception shows the error and falls through to the Boolean default of
    ''' False, so a failed check also blocks the delete.
    ''' </summary>
    Private Function AllowDelete(ByVal TableName As String, ByVal ItemID As Integer) As Boolean
        Try
            ' Item-class properties are read from the account connection, but class names come
            ' from the main connection. TableName has its apostrophes doubled because it is
            ' embedded in a quoted literal.
            Dim dtCtlAttachAccount As DataTable = CnnAccount.GetDataTable("Select FItemClassID,FSQLColumnName from t_ItemPropDesc Where FSrcTable='" & Replace(TableName, "'", "''") & "' And FSrcField='FID'")
            Dim i As Integer
            Dim drItemClass As DataRow
            For i = 0 To dtCtlAttachAccount.Rows.Count - 1
                drItemClass = cnnMain.GetSingleRow("Select FName,FSQLTableName From t_itemclass Where FItemClassID='" & dtCtlAttachAccount.Rows(i)("FItemClassID") & "'")
                If (Not drItemClass Is Nothing) AndAlso CnnAccount.GetSingleValue("Select Count(*) From " & drItemClass("FSQLTableName") & " Where " & dtCtlAttachAccount.Rows(i)("FSQLColumnName") & "=" & ItemID) > 0 Then
                    ' Rolls back any transaction already open on the account connection, including
                    ' one a caller began before calling Delete.
                    If CnnAccount.TransBegined Then CnnAccount.RollbackTrans()
                    MsgBox(EasyUser.GetLanguageText("Basic.ModBase.Prompt20", "指定数据已被") & drItemClass("FName") & EasyUser.GetLanguageText("Basic.ModBase.Prompt21", "引用，不能删除！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                    Return False
                End If
            Next
            ' Only header controls flagged FUpdate=1 on forms with FClass=0 count. The count is
            ' limited to rows whose FBillType equals that template's ID.
            Dim dtMain As DataTable = cnnMain.GetDataTable("Select FTemplateID,FFieldName from t_m_ctl_base Where FSrcTable='" & Replace(TableName, "'", "''") & "' And FSrcField='FID' And FUpdate=1")
            Dim drMain As DataRow
            For i = 0 To dtMain.Rows.Count - 1
                drMain = cnnMain.GetSingleRow("Select FTemplateName,FUpdateTableName From t_m_form Where FTemplateID='" & dtMain.Rows(i)("FTemplateID") & "' And FClass=0")
                If (Not drMain Is Nothing) AndAlso CnnAccount.GetSingleValue("Select Count(*) From " & drMain("FUpdateTableName") & " Where " & dtMain.Rows(i)("FFieldName") & "=" & ItemID & " And FBillType='" & dtMain.Rows(i)("FTemplateID") & "'") > 0 Then
                    If CnnAccount.TransBegined Then CnnAccount.RollbackTrans()
                    MsgBox(EasyUser.GetLanguageText("Basic.ModBase.Prompt20", "指定数据已被") & drMain("FTemplateName") & EasyUser.GetLanguageText("Basic.ModBase.Prompt21", "引用，不能删除！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                    Return False
                End If
            Next
            Dim dtSubGrid As DataTable = cnnMain.GetDataTable("Select FTemplateID,FGridID,FFieldName from t_m_ctl_gridcol Where FSrcTable='" & Replace(TableName, "'", "''") & "' And FSrcField='FID' And FUpdate=1")
            Dim drSubGrid As DataRow
            For i = 0 To dtSubGrid.Rows.Count - 1
                ' A grid is considered only when it has a non-empty update table and FAllowUpdate
                ' is at least 1. The join to t_m_form supplies the name shown in the message.
                drSubGrid = cnnMain.GetSingleRow("Select B.FTemplateName,A.FUpdateTableName From t_m_ctl_grid A left outer join t_m_form B On A.FTemplateID=b.FTemplateID Where A.FTemplateID='" & dtSubGrid.Rows(i)("FTemplateID") & "' And A.FGridID=" & dtSubGrid.Rows(i)("FGridID") & " And A.FUpdateTableName<>'' And A.FAllowUpdate>=1 And b.FClass=0")
                If (Not drSubGrid Is Nothing) AndAlso CnnAccount.GetSingleValue("Select Count(*) From " & drSubGrid("FUpdateTableName") & " Where " & dtSubGrid.Rows(i)("FFieldName") & "=" & ItemID & " And FBillType='" & dtSubGrid.Rows(i)("FTemplateID") & "'") > 0 Then
                    If CnnAccount.TransBegined Then CnnAccount.RollbackTrans()
                    MsgBox(EasyUser.GetLanguageText("Basic.ModBase.Prompt20", "指定数据已被") & drSubGrid("FTemplateName") & EasyUser.GetLanguageText("Basic.ModBase.Prompt21", "引用，不能删除！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                    Return False
                End If
            Next
            Dim dtCustomTable As DataTable = cnnMain.GetDataTable("Select FTableID,FSQLColumnName from t_CustomTableField Where FSrcTable='" & Replace(TableName, "'", "''") & "' And FSrcField='FID'")
            Dim drCustomTable As DataRow
            For i = 0 To dtCustomTable.Rows.Count - 1
                drCustomTable = cnnMain.GetSingleRow("Select FComment,FSQLTableName From t_CustomTable Where FTableID=" & dtCustomTable.Rows(i)("FTableID"))
                ' Custom tables are counted on the main connection, and unlike the other three
                ' scans, no transaction is rolled back here.
                If (Not drCustomTable Is Nothing) AndAlso cnnMain.GetSingleValue("Select Count(*) From " & drCustomTable("FSQLTableName") & " Where " & dtCustomTable.Rows(i)("FSQLColumnName") & "=" & ItemID) > 0 Then
                    ' An empty FComment falls back to the physical table name in the message.
                    MsgBox(EasyUser.GetLanguageText("Basic.ModBase.Prompt20", "指定数据已被") & IIf(drCustomTable("FComment") = "", drCustomTable("FSQLTableName"), drCustomTable("FComment")) & EasyUser.GetLanguageText("Basic.ModBase.Prompt21", "引用，不能删除！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                    Return False
                End If
            Next
            Return True
        Catch ex As Exception
            MsgBox("检查可删除时出错，错误信息：" & ex.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
        End Try
    End Function

    ''' <summary>
    ''' Returns True only after the row is deleted, the AfterDelete hook accepts it and the
    ''' transaction commits. Every other path returns False, including exceptions, which fall
    ''' through to the default value.
    ''' </summary>
    Public Function Delete(ByVal dw As DataWindow, Optional ByVal Prompt As Boolean = True) As Boolean
        Dim e As DataWindow.BeforeDeleteEventArgs = New DataWindow.BeforeDeleteEventArgs
        ' Handlers can cancel here, or set ManualCheckRelationData to skip the built-in reference
        ' check and handle it themselves.
        dw._BeforeDelete(e)
        If e.Cancel Then
            e = Nothing
            Return False
        End If
        If e.ManualCheckRelationData = False Then
            e = Nothing
            If Not AllowDelete(dw.UpdateTableName, dw.CurDataID) Then Return False
        End If
        e = Nothing
        ' Reuses a transaction that is already open instead of starting another, but the commit or
        ' rollback below ends it either way.
        If Not CnnAccount.TransBegined Then
            CnnAccount.BeginTrans()
        End If
        Try
            ' The key value is always written as a quoted string literal, whatever the key
            ' column's type, with its apostrophes doubled.
            CnnAccount.Execute("Delete from " & dw.m_UpdateTableName & " Where " & dw.DBPrimaryKey & "='" & Replace(CStr(dw.CurDataID), "'", "''") & "'")
            Dim e2 As New System.ComponentModel.CancelEventArgs
            ' The AfterDelete hook runs inside the transaction, so setting Cancel undoes the
            ' delete through the rollback below.
            dw._AfterDelete(e2)
            If e2.Cancel Then
                If CnnAccount.TransBegined Then CnnAccount.RollbackTrans()
                e2 = Nothing
                Return False
            End If
            ' Attached files are removed before the commit, so if DelFile throws, the catch also
            ' rolls back the row delete.
            DelFile(dw)
            If CnnAccount.TransBegined Then CnnAccount.CommitTrans()
            e2 = Nothing
            ' The log entry is written only after the commit and records both the user key value
            ' and the internal ID.
            EasyUser.WriteOperateLog("删除" & dw.TemplateName & "：" & BaseItemValue(dw, dw.UserPrimaryKey) & "成功，内码：" & dw.CurDataID, 0)
            If Prompt Then MsgBox(dw.TemplateName & EasyUser.GetLanguageText("Bill.Component.DataWindow.StringFolder.Prompt9", "删除成功！"), MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Return True
        Catch ex As Exception
            If CnnAccount.TransBegined Then CnnAccount.RollbackTrans()
            EasyUser.WriteOperateLog("删除" & dw.TemplateName & "：" & BaseItemValue(dw, dw.UserPrimaryKey) & "失败", 0)
            If Prompt Then MsgBox(dw.TemplateName & "删除失败，错误信息：" & ex.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
        End Try
    End Function

    ''' <summary>
    ''' Returns strSQL with each [ItemName] replaced by the current value of that editor. On any
    ''' error it shows a message and returns the text as substituted so far.
    ''' </summary>
    Public Function SetSqlExpress(ByVal dw As DataWindow, ByVal strSQL As String) As String
        Try
            strSQL = EasyWhere.SetSysPara(strSQL)
            Dim p As Integer, q As Integer
            Dim strItemName As String
            Dim strValue As String, intFieldType As Short, edtItem As Object
            Dim strMark As String
            p = InStr(strSQL, "[")
            While p > 0
                ' A missing closing bracket leaves q at 0, so Mid gets a negative length and
                ' throws into the catch.
                q = InStr(p + 1, strSQL, "]")
                strItemName = Mid(strSQL, p + 1, q - p - 1)
                strValue = ""
                If strItemName <> "" Then
                    edtItem = BaseItemEditor(dw, strItemName)
                    strValue = edtItem.Value
                    strValue = Replace(strValue, "'", "''")
                    intFieldType = edtItem.DataType
                    strMark = ""
                    ' Marks are added only when the placeholder is not already wrapped in
                    ' apostrophes. For example, FName='[Name]' with the value O'Hara becomes
                    ' FName='O''Hara', while FID=[ID] gets the mark GetMark returns for the
                    ' editor's type on both sides. A placeholder at position 1 never gets marks.
                    If p > 1 AndAlso Mid(strSQL, p - 1, 1) <> "'" AndAlso Mid(strSQL, q + 1, 1) <> "'" Then
                        strMark = EasyFC.GetMark(intFieldType)
                    End If
                    strSQL = Left(strSQL, p - 1) & strMark & strValue & strMark & Mid(strSQL, q + 1)
                End If
                ' The search resumes past the inserted value's length, so a '[' inside a
                ' substituted value is not expanded again. An empty [] is skipped by one
                ' character.
                p = InStr(p + 1 + Len(strValue), strSQL, "[")
            End While
        Catch ex As Exception
            MsgBox("sql表达式错误，信息：" & ex.Message)
        End Try
        Return strSQL
    End Function

    ''' <summary>
    ''' Builds each grid column's Expression from its DB_FilterAttachFilter by substituting editor
    ''' values and grid footer values. It also resolves system parameters in each column's
    ''' ValidationExpression. A placeholder naming a missing editor shows a message and ends the
    ''' whole sub, leaving that column and every later one unassigned.
    ''' </summary>
    Public Sub ExplanGridColExpressionForExpand(ByVal dw As DataWindow, ByVal Grid As EasyGrid)
        Dim strExpression As String, strItemName As String
        Dim p As Integer, q As Integer, col As Integer, pp As Integer
        Dim strData As String, ctl As Object, edtItem As Object, strMark As String, clipbord As String
        Dim int2 As Integer, paraint2 As Integer
        For col = 0 To Grid.Cols.Count() - 1
            strExpression = Grid.Cols(col).DB_FilterAttachFilter
            If strExpression <> "" Then
                strExpression = EasyWhere.SetSysPara(strExpression)
                p = InStr(strExpression, "[")
                If p > 0 Then
                    While p > 0
                        strData = ""
                        If p > 0 Then
                            q = InStr(p + 1, strExpression, "]")
                            If q > 0 Then
                                strItemName = Mid(strExpression, p + 1, q - p - 1)
                                ' Placeholders starting with Row. are left in the text untouched.
                                If Left(strItemName, 4) <> "Row." Then
                                    '如果用 dwBase(strItemName)获取，若FieldName是Status时，会将Status解析为Status函数的值，而不是Status字段的值
                                    edtItem = BaseItemEditor(dw, strItemName)
                                    If Not (edtItem Is Nothing) Then
                                        ' An @DB: prefix marks the text as SQL, so values get SQL
                                        ' marks and doubled apostrophes. Otherwise they are
                                        ' written as expression literals.
                                        If Left(strExpression, 4) <> "@DB:" Then
                                            Select Case edtItem.DataType
                                                ' String values go in unquoted, and dates become a
                                                ' CDate call on the quoted value, or an empty quoted
                                                ' string when unset. Other types are quoted after
                                                ' ExprEncode.
                                                Case EasyComboBox.FieldTypeEnum.String, EasyComboBox.FieldTypeEnum.String
                                                    strData = edtItem.Value
                                                Case EasyComboBox.FieldTypeEnum.Date
                                                    If edtItem.Value <> Nothing Then
                                                        strData = "CDate(""" & edtItem.Value & """)"
                                                    Else
                                                        strData = """"""
                                                    End If
                                                Case Else
                                                    strData = """" & EasyFC.ExprEncode(edtItem.Value) & """"
                                            End Select
                                            strExpression = Left(strExpression, p - 1) & strData & Mid(strExpression, q + 1)
                                        Else
                                            strMark = EasyFC.GetMark(edtItem.DataType)
                                            strData = strMark & Replace(CStr(edtItem.Value), "'", "''") & strMark
                                            strExpression = Left(strExpression, p - 1) & strData & Mid(strExpression, q + 1)
                                        End If
                                    Else
                                        MsgBox("计算表达式内无效的字段对象：[" & strItemName & "]！", MsgBoxStyle.Exclamation)
                                        Exit Sub
                                    End If
                                End If
                            End If
                        End If
                        ' Advances by the length of the inserted text, or by one when nothing was
                        ' inserted (Row. fields, unclosed brackets or empty values), so p always
                        ' moves forward.
                        p = InStr(p + IIf(strData = "", 1, Len(strData)), strExpression, "[")
                    End While
                End If
                ' The footer search is case-insensitive. After each call, clipbord, int2 and
                ' paraint2 are read as the matched text, the footer column and the footer row,
                ' where 1 selects Footer1Value and anything else selects Footer2Value.
                pp = InStr(LCase(strExpression), LCase("gridfooter"))
                If pp > 0 Then
                    While pp > 0
                        ctl = GetGridInExpression(dw, strExpression, clipbord, pp, int2, paraint2)
                        If Not (ctl Is Nothing) Then
                            If paraint2 = 1 Then
                                strData = ctl.Cols(int2).Footer1Value
                            Else
                                strData = ctl.Cols(int2).Footer2Value
                            End If
                            ' Replaces the whole matched text with the footer value and moves past
                            ' it. When no grid is found, the search simply resumes one character
                            ' later.
                            strExpression = Left(strExpression, pp - 1) & strData & Mid(strExpression, pp + Len(clipbord))
                            pp = pp + Len(strData)
                        End If
                        pp = InStr(pp + 1, LCase(strExpression), LCase("gridfooter"))
                    End While
                End If
                '将计算表达式写入表达式属性
                Grid.Cols(col).Expression = strExpression
            End If
            ' Only system parameters are resolved here; bracketed placeholders in the validation
            ' text stay as written.
            strExpression = Grid.Cols(col).ValidationExpression
            If strExpression <> "" Then
                '将输入限制内代表系统变量的符号@SQN@，@NYR@等解释为具体的值
                Grid.Cols(col).ValidationExpression = EasyWhere.SetSysPara(strExpression)
            End If
        Next
    End Sub

End Module
