Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports Easy.Win.FC

Partial Public Class EasyGrid
    Inherits System.Windows.Forms.UserControl

#Region "控件方法"

    '更新数据
    Private Function UpdateData(ByVal o As Boolean) As Boolean
        Dim blnDataOrd As Boolean = False
        ' blnErr is True when the caller has no transaction open. In that case problems are shown
        ' in message boxes and this method opens, commits or rolls back its own transaction.
        ' Otherwise every problem is thrown, so the caller that owns the transaction can handle
        ' it.
        Dim blnErr As Boolean = Not m_Connection.TransBegined
        Dim i As Integer


        '表格不可更新
        If m_AllowUpdate = False Then
            ' The throw happens only inside a caller's transaction. Without one, the method ends
            ' silently and returns the default False.
            If Not blnErr Then
                Throw New Exception("没有将表格设置成可更新，AllowUpdate=False！")
            End If
            Exit Function
        End If
        '没有设置更新表
        If m_UpdateTableName = "" Then
            ' The same two-way rule applies to every later check: a message box without an outer
            ' transaction, an exception with one. Either way the result is False.
            If blnErr Then
                MsgBox("请指明更新对象名！")
            Else
                Throw New Exception("没有指定要更新的表名称，UpdateTableName属性无效！")
            End If
            Exit Function
        End If

        '有错误的数据项
        If m_ItemError = True Then
            ' A pending cell validation error stops the update before anything is edited or
            ' written.
            Exit Function
        End If

        '结束最后的编辑
        FinishEditing()

        '检查是否有标识更新的字段
        For i = 0 To m_Cols.Count - 1
            ' The loop stops at the first DBKey column. For example, with 3 columns and none
            ' marked, i ends at 3 = Count, which the next test treats as "no key defined".
            If m_Cols(i).DBKey = True Then
                Exit For
            End If
        Next
        ' UPDATE and DELETE statements need key columns for their WHERE clause, so saving without
        ' one is refused.
        If i = m_Cols.Count Then
            If blnErr Then
                MsgBox("请指明更新关键字！")
            Else
                Throw New Exception("没有指明更新关键字！")
            End If
            Exit Function
        End If

        '开始检查是否有错误的数据
        Dim j As Integer
        Dim k As Integer
        Dim strDBKey As String
        Dim bUK As Boolean = False    '复合关键字
        Dim strUK As String
        Dim bUNI As Boolean             '复合唯一

        '处理已经存在于数据库中的数据
        i = GetNextModified(-1, BufferNameEnum.PrimaryBuffer)
        ' Rows in state NewNotModified were added but never filled in. They are removed before
        ' validation so they are not checked or inserted.
        While i >= 0
            If ItemState(i, BufferNameEnum.PrimaryBuffer) = ModifiedStateEnum.NewNotModified Then '空行
                ' If Delete returns False with no outer transaction, control jumps to ErrFlag and
                ' the method returns False with no message.
                If m_Rows.Delete(i) = False Then
                    If blnErr Then
                        GoTo ErrFlag
                    Else
                        Throw New Exception("删除表格第" & i + 1 & "行失败！")
                    End If
                End If
                ' The search restarts from i - 1, so index i is examined again after the delete
                ' instead of being skipped.
                i = GetNextModified(i - 1, BufferNameEnum.PrimaryBuffer)
            Else
                i = GetNextModified(i, BufferNameEnum.PrimaryBuffer)
            End If
        End While


' The duplicate check is restarted from here once, after SetDataOrd has been applied.
FirstFlag:
        i = GetNextModified(-1, BufferNameEnum.PrimaryBuffer)
        While i >= 0
            bUK = False
            strUK = ""
            '检测关键字是否重复
            For j = 0 To m_Cols.Count - 1
                If m_Cols(j).DBKey = True Then
                    ' Each key value is followed by vbNullChar, so the composite keys ("A","BC")
                    ' and ("AB","C") give "A␀BC␀" and "AB␀C␀" and do not collide.
                    strUK &= Item(i, j, BufferNameEnum.PrimaryBuffer, True) & vbNullChar
                    If ItemState(i, j, BufferNameEnum.PrimaryBuffer) = ModifiedStateEnum.DataModified Or ItemState(i, j, BufferNameEnum.PrimaryBuffer) = ModifiedStateEnum.NewModified Then   '有变化
                        bUK = True
                    End If
                End If
            Next j

            ' Only rows whose key cells changed are compared. Each such row is checked against
            ' every other row in the primary buffer, changed or not, so the cost grows with rows ×
            ' rows.
            If bUK = True Then 'PK字段是否有修改，检查PK是否重复
                For j = 0 To m_Rows.Count - 1
                    If j <> i Then
                        strDBKey = ""   '构造关键字
                        For k = 0 To m_Cols.Count - 1
                            If m_Cols(k).DBKey Then
                                strDBKey &= Item(j, k, BufferNameEnum.PrimaryBuffer, True) & vbNullChar
                            End If
                        Next
                        ' LCase on both sides makes the key comparison case-insensitive: "ab" and
                        ' "AB" count as duplicates.
                        If LCase(strUK) = LCase(strDBKey) Then
                            ' On the first duplicate, when a data order column is configured,
                            ' SetDataOrd(Me, 0, -1) is run once and the whole check starts over.
                            ' blnDataOrd prevents a loop, so a duplicate that remains is reported.
                            If m_DataOrderColumn <> "" AndAlso blnDataOrd = False Then
                                SetDataOrd(Me, 0, -1)
                                blnDataOrd = True
                                GoTo FirstFlag
                            Else
                                If blnErr Then
                                    MsgBox(IIf(m_DB_Descript <> "", "[" & m_DB_Descript & "]", "") & "存在重复的关键字数据！第" & i + 1 & "行与第" & j + 1 & "行重复。", _
                                            MsgBoxStyle.Information, "数据关键字校验")
                                Else
                                    Throw New Exception(IIf(m_DB_Descript <> "", "[" & m_DB_Descript & "]", "") & "存在重复的关键字数据！第" & i + 1 & "行与第" & j + 1 & "行重复。")
                                End If
                                ' Nothing has been written yet, so returning here needs no
                                ' rollback.
                                Return False
                            End If
                        End If
                    End If
                Next j
            End If

            '检测唯一性字段是否重复
            bUNI = False
            ' Unique columns are checked the same way, with the same separator and the same
            ' case-insensitive comparison. Unlike the key check, there is no SetDataOrd retry.
            strUK = ""
            For j = 0 To m_Cols.Count - 1
                If m_Cols(j).Unique Then '检查是否有修改
                    strUK &= Item(i, j, BufferNameEnum.PrimaryBuffer, True) & vbNullChar
                    If ItemState(i, j, BufferNameEnum.PrimaryBuffer) = ModifiedStateEnum.DataModified Or ItemState(i, j, BufferNameEnum.PrimaryBuffer) = ModifiedStateEnum.NewModified Then   '有变化
                        bUNI = True
                    End If
                End If
            Next j
            If bUNI = True Then
                For j = 0 To m_Rows.Count - 1
                    If j <> i Then
                        strDBKey = ""   '构造关键字
                        For k = 0 To m_Cols.Count - 1
                            If m_Cols(k).Unique Then
                                strDBKey &= Item(j, k, BufferNameEnum.PrimaryBuffer, True) & vbNullChar
                            End If
                        Next
                        If LCase(strUK) = LCase(strDBKey) Then
                            If blnErr Then
                                MsgBox(IIf(m_DB_Descript <> "", "[" & m_DB_Descript & "]", "") & "表格数据不唯一，存在重复的数据！第" & i + 1 & "行与第" & j + 1 & "行重复。", _
                                       MsgBoxStyle.Information, "数据唯一性校验")
                            Else
                                Throw New Exception(IIf(m_DB_Descript <> "", "[" & m_DB_Descript & "]", "") & "表格数据不唯一，存在重复的数据！第" & i + 1 & "行与第" & j + 1 & "行重复。")
                            End If
                            Return False
                        End If
                    End If
                Next j
            End If

            '获取需要修改的数据
            i = GetNextModified(i, BufferNameEnum.PrimaryBuffer)
        End While

        '处理非空
        For i = 0 To m_Rows.Count - 1
            ' Required-field check. New rows test every column. Changed rows are tested only in
            ' DeleteThenInsert mode and only on their changed cells, because in that mode they are
            ' reinserted whole.
            Select Case ItemState(i, BufferNameEnum.PrimaryBuffer)
                Case ModifiedStateEnum.DataModified  '更新
                    If m_Modification = ModificationEnum.DeleteThenInsert Then
                        For j = 0 To m_Cols.Count - 1
                            If ItemState(i, j, BufferNameEnum.PrimaryBuffer) = ModifiedStateEnum.DataModified Then
                                ' A MustInput cell fails when its value is DBNull, or its
                                ' displayed text trims to "", or (for FieldType 6 and above) its
                                ' value is Nothing. The grid cell is at row i + Rows.Fixed and
                                ' column j + 1. For example, with one fixed row, data row 0 is
                                ' grid row 1.
                                If (m_Cols(j).MustInput = True And ((IsDBNull(Item(i, j, BufferNameEnum.PrimaryBuffer, True)) = True OrElse (Trim(Me.C1FlexGrid.GetDataDisplay(i + Me.C1FlexGrid.Rows.Fixed, j + 1)) = "")) OrElse (m_Cols(j).FieldType >= 6 AndAlso Me.Item(i, j, BufferNameEnum.PrimaryBuffer, True) Is Nothing))) Then
                                    If blnErr Then
                                        MsgBox(IIf(m_DB_Descript <> "", "[" & m_DB_Descript & "]", "") & "第" & i + 1 & "行[" & IIf(m_Cols(j).DB_Descript = "", m_Cols(j).Caption, m_Cols(j).DB_Descript) & "]不可空！", MsgBoxStyle.Exclamation)
                                        GoTo ErrFlag
                                    Else
                                        Throw New Exception(IIf(m_DB_Descript <> "", "[" & m_DB_Descript & "]", "") & "第" & i + 1 & "行[" & IIf(m_Cols(j).DB_Descript = "", m_Cols(j).Caption, m_Cols(j).DB_Descript) & "]不可空！")
                                    End If
                                End If
                            End If
                        Next
                    End If

                Case ModifiedStateEnum.NewModified '插入
                    For j = 0 To m_Cols.Count - 1
                        ' Same required-field test as above, applied to every column of an
                        ' inserted row.
                        If (m_Cols(j).MustInput = True And ((IsDBNull(Item(i, j, BufferNameEnum.PrimaryBuffer, True)) = True OrElse (Trim(Me.C1FlexGrid.GetDataDisplay(i + Me.C1FlexGrid.Rows.Fixed, j + 1)) = "")) OrElse (m_Cols(j).FieldType >= 6 AndAlso Me.Item(i, j, BufferNameEnum.PrimaryBuffer, True) Is Nothing))) Then
                            If blnErr Then
                                MsgBox(IIf(m_DB_Descript <> "", "[" & m_DB_Descript & "]", "") & "第" & i + 1 & "行[" & IIf(m_Cols(j).DB_Descript = "", m_Cols(j).Caption, m_Cols(j).DB_Descript) & "]不可空！", MsgBoxStyle.Exclamation)
                                GoTo ErrFlag
                            Else
                                Throw New Exception(IIf(m_DB_Descript <> "", "[" & m_DB_Descript & "]", "") & "第" & i + 1 & "行[" & IIf(m_Cols(j).DB_Descript = "", m_Cols(j).Caption, m_Cols(j).DB_Descript) & "]不可空！")
                            End If
                        End If
                    Next
            End Select
        Next

        '开始更新数据
        RaiseEvent UpdateStart(Me, New EventArgs())

        Dim sqlStr As String, fldStr As String
        Dim objImg As Object
        Dim strFileName As String
        Dim bytImg() As Byte
        Dim prmImg As Object
        Dim strDocFileName As String
        ' A transaction is opened here only when none was already open, matching the commit and
        ' rollback below.
        If blnErr Then
            m_Connection.BeginTrans()
        End If
        Try
            '处理删除的记录
            For i = 0 To m_Rows.DeletedRows - 1
                If ItemState(i, BufferNameEnum.DeletedBuffer) = ModifiedStateEnum.DataDeleted Then '删除数据
                    DeleteData(i, BufferNameEnum.DeletedBuffer)
                End If
            Next
            If m_Modification = ModificationEnum.DeleteThenInsert Then  '先删除再插入方式
                For i = 0 To m_Rows.Count - 1
                    If ItemState(i, BufferNameEnum.PrimaryBuffer) = ModifiedStateEnum.DataModified Then '更新数据
                        DeleteData(i, BufferNameEnum.PrimaryBuffer)
                    End If
                Next
            End If

            For i = 0 To m_Rows.Count - 1
                Select Case ItemState(i, BufferNameEnum.PrimaryBuffer)
                    Case ModifiedStateEnum.DataModified '更新数据
                        If m_Modification = ModificationEnum.DeleteThenInsert Then  '先删除再插入方式
                            InsertData(i)
                        Else
                            ' The SET list collects only updatable columns whose cell changed. If
                            ' none qualify, no statement is run for the row.
                            sqlStr = ""
                            For j = 0 To m_Cols.Count - 1
                                If m_Cols(j).Update AndAlso ItemState(i, j, BufferNameEnum.PrimaryBuffer) = ModifiedStateEnum.DataModified Then '有变化,并且可更新
                                    If m_Cols(j).FieldType = Column.FieldTypeEnum.Numeric Then  '数值型
                                        sqlStr &= m_Cols(j).FieldName & "=@" & m_Cols(j).FieldName & ","
                                        ' Numeric values go through a Decimal parameter. Nothing
                                        ' or blank text becomes DBNull instead of an empty string.
                                        objImg = m_Connection.NewParameter("@" & m_Cols(j).FieldName, SqlDbType.Decimal)
                                        objImg.Value = Item(i, j, BufferNameEnum.PrimaryBuffer, True)
                                        If objImg.Value Is Nothing OrElse Convert.ToString(objImg.Value).Trim() = "" Then
                                            objImg.Value = System.DBNull.Value
                                        End If
                                        m_Connection.Command.Parameters.Add(objImg)
                                        objImg = Nothing
                                    ElseIf m_Cols(j).FieldType = Column.FieldTypeEnum.Date And IsDate(Item(i, j, BufferNameEnum.PrimaryBuffer, True)) = False Then  '空的日期格式
                                        ' Only a date that is not valid is written as the Null
                                        ' literal. A valid date falls through to the general
                                        ' branch at the end.
                                        sqlStr &= m_Cols(j).FieldName & "=Null,"
                                    ElseIf m_Cols(j).FieldType = Column.FieldTypeEnum.Document Then   '文件输出
                                        If Me.m_Cols(j).DB_EditorType = Column.EditorTypeEnum.Standard Then '保存于数据库
                                            sqlStr &= m_Cols(j).FieldName & "=@" & m_Cols(j).FieldName & ","
                                            objImg = m_Connection.NewParameter("@" & m_Cols(j).FieldName, SqlDbType.Image)
                                            objImg.Value = Item(i, j, BufferNameEnum.PrimaryBuffer, True)
                                            If objImg.Value Is Nothing Then
                                                objImg.Value = System.DBNull.Value
                                            End If
                                            m_Connection.Command.Parameters.Add(objImg)
                                            objImg = Nothing
                                        Else   '保存于文件
                                            ' For file-stored documents: if the value read without
                                            ' the flag is empty, the file gets a new GUID name.
                                            ' Otherwise that value's base name is kept. Either
                                            ' way, the extension comes from the flagged value. For
                                            ' example, "abc.doc" with "new.pdf" gives "abc.pdf".
                                            ' An empty flagged value clears the field.
                                            If Item(i, j, BufferNameEnum.PrimaryBuffer, True) <> "" Then
                                                If Me.Item(i, j, BufferNameEnum.PrimaryBuffer) = "" Then  '新建文件名
                                                    strDocFileName = System.Guid.NewGuid.ToString & System.IO.Path.GetExtension(Me.Item(i, j, BufferNameEnum.PrimaryBuffer, True))
                                                Else  '重新使用原始文件名
                                                    strDocFileName = System.IO.Path.GetFileNameWithoutExtension(Me.Item(i, j, BufferNameEnum.PrimaryBuffer)) & System.IO.Path.GetExtension(Me.Item(i, j, BufferNameEnum.PrimaryBuffer, True))
                                                End If
                                            Else  '清空文件
                                                strDocFileName = ""
                                            End If
                                            ' Single quotes are doubled so the file name stays a
                                            ' valid quoted literal, and the cell is then set to
                                            ' the stored name.
                                            sqlStr &= m_Cols(j).FieldName & "='" & Replace(strDocFileName, "'", "''") & "',"
                                            '修改原来数据值
                                            Me.Item(i, j, BufferNameEnum.PrimaryBuffer, True) = strDocFileName
                                        End If
                                    ElseIf m_Cols(j).FieldType = Column.FieldTypeEnum.Image Then
                                        If Me.m_Cols(j).DB_EditorType = Column.EditorTypeEnum.Standard Then  '直接保存于数据库
                                            sqlStr &= m_Cols(j).FieldName & "=@" & m_Cols(j).FieldName & ","
                                            prmImg = m_Connection.NewParameter("@" & m_Cols(j).FieldName, SqlDbType.Image)
                                            ' Images stored in the database are read as bytes from
                                            ' the grid cell's UserData, using the same row and
                                            ' column offsets as above. No bytes means DBNull.
                                            bytImg = Me.FlexGrid.GetUserData(i + Me.FlexGrid.Rows.Fixed, j + 1)
                                            If bytImg IsNot Nothing Then
                                                prmImg.Value = bytImg
                                            Else
                                                prmImg.Value = System.DBNull.Value
                                            End If
                                            m_Connection.Command.Parameters.Add(prmImg)
                                            prmImg = Nothing
                                        Else '保存文件
                                            ' Images stored as files are named with the same rule
                                            ' as documents above.
                                            If Item(i, j, BufferNameEnum.PrimaryBuffer, True) <> "" Then
                                                If Me.Item(i, j, BufferNameEnum.PrimaryBuffer) = "" Then  '新建文件名
                                                    strFileName = System.Guid.NewGuid.ToString & System.IO.Path.GetExtension(Me.Item(i, j, BufferNameEnum.PrimaryBuffer, True))
                                                Else  '重新使用原始文件名
                                                    strFileName = System.IO.Path.GetFileNameWithoutExtension(Me.Item(i, j, BufferNameEnum.PrimaryBuffer)) & System.IO.Path.GetExtension(Me.Item(i, j, BufferNameEnum.PrimaryBuffer, True))
                                                End If
                                            Else  '清空文件
                                                strFileName = ""
                                            End If
                                            sqlStr &= m_Cols(j).FieldName & "='" & Replace(strFileName, "'", "''") & "',"
                                            '修改原来数据值
                                            Me.Item(i, j, BufferNameEnum.PrimaryBuffer, True) = strFileName
                                        End If
                                    Else '一般的数据类型
                                        ' Other types are written inline: the value is SQLEncode'd
                                        ' and wrapped in the delimiter that GetMark returns for
                                        ' the field type.
                                        fldStr = EasyFC.GetMark(m_Cols(j).FieldType)
                                        sqlStr &= m_Cols(j).FieldName & "=" & fldStr & EasyFC.SQLEncode(Item(i, j, BufferNameEnum.PrimaryBuffer, True)) & fldStr & ","
                                    End If
                                End If
                            Next
                            If sqlStr <> "" Then   '有更新数据
                                ' Left(…, Len - 1) removes the trailing comma. For example,
                                ' "A=1,B=@B," becomes "A=1,B=@B". The WHERE clause comes from
                                ' BuildWhere for this row.
                                sqlStr = "Update " & m_UpdateTableName & " Set " & Strings.Left(sqlStr, Len(sqlStr) - 1) & " " & BuildWhere(i, BufferNameEnum.PrimaryBuffer)
                                m_Connection.Execute(sqlStr)
                                ' Parameters are cleared after each statement, so the @names of
                                ' one row do not build up on the shared Command for the next row.
                                m_Connection.Command.Parameters.Clear()
                            End If
                        End If
                    Case ModifiedStateEnum.NewModified  '插入新数据
                        InsertData(i)
                End Select
            Next

            ' Only a transaction this method opened is committed here. A caller's transaction is
            ' left for the caller to commit.
            If blnErr Then
                m_Connection.CommitTrans()
            End If
            '重置数据处理列表
            If o Then
                ' When o is False, the rows keep their modified states after a successful save.
                ResetDataStatus()
            End If

            RaiseEvent UpdateEnd(Me, New EventArgs())   '结束事件
            ' The function returns True only when every statement ran. Any other path returns
            ' False or throws.
            UpdateData = True
        Catch exp As Exception
            ' Parameters are cleared first so a failed statement does not leave them on the shared
            ' Command.
            m_Connection.Command.Parameters.Clear()
            If blnErr = True Then
                ' With its own transaction, the method rolls back, shows the message and returns
                ' False. Otherwise it throws a new Exception that carries only the message.
                m_Connection.RollbackTrans()
                MsgBox("更新错误，信息：" & exp.Message, MsgBoxStyle.Exclamation, "提示")
            Else
                Throw New Exception(exp.Message)
            End If
        End Try   '错误预处理

        Exit Function
' ErrFlag is reached by GoTo after a failed delete or a required-field message, and returns False.
ErrFlag:
    End Function

#End Region


End Class
