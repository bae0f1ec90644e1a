Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command
Imports Easy.Win.EasyGrid
Imports Easy.Win.MiriBex

Partial Public Class BasicItemEditorForm
    Inherits System.Windows.Forms.Form

    Private Function GetExpressionValue(ByVal Expression As String) As Object
        Dim xpr As String, ItemName As String, ColDef As EasyGrid
        Dim DataType As String, FieldCount As Integer
        Dim obj As Object
        If Strings.Left(Expression, 4) = "@DB:" Then
            '要到数据库计算表达式结果
            Expression = Mid(Expression, 5)
            Expression = EasyWhere.SetSysPara(Expression)

            '解析出所有的变量
            Dim pos1 As Integer, pos2 As Integer
            ' Each [name] token is replaced in place by that field's value. Text, memo and date
            ' types become quoted SQL literals via EasyFC.SQLEncode, and any other type is
            ' inserted as it is.
            pos1 = InStr(Expression, "[")
            If pos1 > 0 Then
                Do While pos1 > 0
                    ' A "[" with no closing "]" is left in the text, and the search moves on to
                    ' the next "[".
                    pos2 = InStr(pos1 + 1, Expression, "]")
                    If pos2 > 0 Then
                        ItemName = Mid(Expression, pos1 + 1, pos2 - pos1 - 1)
                        Dim fFound As Boolean
                        fFound = False
                        ' Grids are searched tab by tab, and the first matching row ends the
                        ' search, so a name present on several tabs takes the DataType from the
                        ' first of them.
                        For FieldCount = 0 To PropPage.TabPages.Count - 1
                            If TypeOf PropPage.TabPages.Item(FieldCount).Tag Is EasyGrid Then
                                ColDef = PropPage.TabPages.Item(FieldCount).Tag
                                Dim i As Integer
                                For i = 0 To ColDef.Rows.Count - 1
                                    If LCase(ColDef.Item(i, "SQLColumnName", EasyGrid.BufferNameEnum.PrimaryBuffer)) = LCase(ItemName) Then
                                        fFound = True
                                        DataType = ColDef.Item(i, "DataType", EasyGrid.BufferNameEnum.PrimaryBuffer)
                                        Exit For
                                    End If
                                Next
                                If fFound Then
                                    Exit For
                                Else
                                    ColDef = Nothing
                                End If
                            End If
                        Next
                        If fFound Then
                            obj = GetItemValue(Me, ItemName)
                            Select Case DataType
                                Case "字符", "文本", "备注"
                                    obj = "'" & EasyFC.SQLEncode(obj) & "'"
                                Case "日期"
                                    obj = "'" & EasyFC.SQLEncode(obj) & "'"
                            End Select
                            Dim sHead As String = Strings.Left(Expression, pos1 - 1) & obj
                            Expression = sHead & Mid(Expression, pos2 + 1)
                            ' The next search starts just after the inserted value, so brackets
                            ' inside a substituted value are never read as fields. Example:
                            ' "[fqty]*2" with fqty 5 becomes "5*2", sHead is "5", and searching
                            ' resumes at position 2.
                            pos1 = Len(sHead)
                        Else
                            ' An unknown field stops evaluation after the warning, and the
                            ' function returns Nothing.
                            MsgBox("计算表达式内无效的字段对象：[" & ItemName & "]！", MsgBoxStyle.Exclamation)
                            Exit Function
                        End If
                    End If
                    pos1 = InStr(pos1 + 1, Expression, "[")
                Loop
            End If

            xpr = Expression
            ' A bare function call becomes a scalar query, e.g. "fn(5)" turns into "Select
            ' dbo.fn(5)". Text already starting with "select " in any case runs as written.
            If LCase(Strings.Left(xpr, 7)) <> "select " Then
                xpr = "Select dbo." & xpr
            End If

            Return CnnMain.GetSingleValue(xpr)
        Else
            Dim I As Integer, J As Integer, K As Integer, VarLen As Integer, VarBeg As Integer, VarEnd As Integer
            Dim fIsFound As Boolean, TL As Object

            Expression = EasyWhere.SetSysPara(Expression)

            ' The scan splits the text into tokens on operators, parentheses, comma, quotes and
            ' space, and replaces each token that names a field.
            I = 1
            Do While I > 0 And I <= Len(Expression)
                Do While InStr(1, "+&-*/()=<>^',"" ", Mid(Expression, I, 1)) And (I <= Len(Expression))
                    I = I + 1
                Loop
                VarBeg = I
                I = I + 1
                Do While InStr(1, "+&-*/()=<>^',"" ", Mid(Expression, I, 1)) = 0 And I <= Len(Expression)
                    I = I + 1
                Loop
                VarEnd = I - 1
                VarLen = VarEnd - VarBeg + 1
                ItemName = Mid(Expression, VarBeg, VarLen)
                fIsFound = False
                If Not IsNumeric(ItemName) Then
                    For K = 0 To PropPage.TabPages.Count - 1
                        If TypeOf PropPage.TabPages.Item(K).Tag Is EasyGrid Then
                            ColDef = PropPage.TabPages.Item(K).Tag
                            For J = 0 To ColDef.Rows.Count - 1
                                If LCase(ColDef.Item(J, "SQLColumnName", EasyGrid.BufferNameEnum.PrimaryBuffer)) = LCase(ItemName) Then
                                    fIsFound = True
                                    DataType = ColDef.Item(J, "DataType", EasyGrid.BufferNameEnum.PrimaryBuffer)
                                    Exit For
                                End If
                            Next
                            If fIsFound Then
                                Exit For
                            Else
                                ColDef = Nothing
                            End If
                        End If
                    Next
                    If fIsFound Then
                        TL = GetItemValue(Me, ItemName)
                        ' Values are written in expression syntax. Text types become double-quoted
                        ' strings via EasyFC.ExprEncode. An empty date becomes an empty string
                        ' literal, and any other date is wrapped in DateValue("..."). Remaining
                        ' types are inserted in their string form.
                        Select Case DataType
                            Case "字符", "文本", "备注"
                                TL = """" & EasyFC.ExprEncode(TL) & """"
                            Case "日期"
                                If TL = Nothing Then
                                    TL = """"""
                                Else
                                    TL = "DateValue(""" & TL & """)"
                                End If
                            Case Else
                                TL = CStr(TL)
                        End Select
                        Expression = Strings.Left(Expression, VarBeg - 1) & TL & Mid(Expression, VarBeg + Len(ItemName))
                        I = VarBeg + Len(TL)
                    Else
                        ' An unmatched token is left as it is, and the delimiter after it is
                        ' skipped.
                        I = I + 1
                    End If
                End If
            Loop
            Return EasyFC.Evaluate(Expression)
        End If
    End Function
    ''' <summary>
    ''' Runs after a value-column edit, except while data is being read (IsReadData). It syncs
    ''' shared fields to other tabs, recomputes dependent expressions, resizes long text rows,
    ''' raises BasicItemPropChanged through IEventHandler and enables Save.
    ''' </summary>
    Private Sub EasyGrid_ItemChanged(ByVal sender As Object, ByVal e As EasyGrid.ItemChangedEventArgs)
        If Not IsReadData Then
            If e.Col = 1 Then
                Dim I As Integer, J As Integer, Expression As String
                Select Case LCase(Trim(sender.Item(e.Row, "SQLColumnName")))
                    ' FParentID, FCode and FName exist on every grid tab. The edited value is
                    ' copied to the matching row of each other tab so all tabs agree, and for
                    ' FParentID the SrcField, FilterField and DisplayField values go with it.
                    Case "fparentid", "fcode", "fname"
                        For I = 0 To PropPage.TabPages.Count - 1
                            If TypeOf PropPage.TabPages.Item(I).Tag Is EasyGrid AndAlso I <> PropPage.SelectedIndex Then
                                Dim ColDef As EasyGrid = PropPage.TabPages.Item(I).Tag
                                Dim Row As Integer
                                Row = ColDef.FindRow(LCase(Trim(sender.Item(e.Row, "SQLColumnName"))), 0, "SQLColumnName", , True, True)
                                ColDef.Item(Row, e.Col) = sender.Item(e.Row, e.Col)
                                If LCase(Trim(sender.Item(e.Row, "SQLColumnName"))) = "fparentid" Then
                                    ColDef.Item(Row, "SrcField") = sender.Item(e.Row, "SrcField")
                                    ColDef.Item(Row, "FilterField") = sender.Item(e.Row, "FilterField")
                                    ColDef.Item(Row, "DisplayField") = sender.Item(e.Row, "DisplayField")
                                End If
                                ColDef = Nothing
                            End If
                        Next
                End Select

                ' Each row whose Express mentions the changed field gets its recomputed value in
                ' the same column. The column editor is detached for the write and then set from
                ' that cell's Tag. After that, EasyGrid_EnterCell is run on that grid to reload
                ' its current cell.
                For I = 0 To PropPage.TabPages.Count - 1
                    '将所有与sender.Item(e.Row, "SQLColumnName")相关的项目计算一遍，并赋值。
                    If TypeOf PropPage.TabPages.Item(I).Tag Is EasyGrid Then
                        For J = 0 To CType(PropPage.TabPages.Item(I).Tag, EasyGrid).Rows.Count - 1
                            Expression = CType(PropPage.TabPages.Item(I).Tag, EasyGrid).Item(J, "Express")
                            If Expression <> "" Then
                                If FieldInExpress(Expression, LCase(Trim(sender.Item(e.Row, "SQLColumnName")))) Then
                                    CType(PropPage.TabPages.Item(I).Tag, EasyGrid).Cols(e.Col).Editor = Nothing
                                    CType(PropPage.TabPages.Item(I).Tag, EasyGrid).Item(J, e.Col) = GetExpressionValue(Expression)
                                    CType(PropPage.TabPages.Item(I).Tag, EasyGrid).Cols(e.Col).Editor = CType(PropPage.TabPages.Item(I).Tag, EasyGrid).Cell(J, e.Col).Tag
                                    '修改了值，需要更新所有的列
                                    EasyGrid_EnterCell(CType(PropPage.TabPages.Item(I).Tag, EasyGrid), Nothing)
                                End If
                            End If
                        Next
                    End If
                Next
                ' Memo rows, and text rows with a DataType tag of 500 or more or a styled Value
                ' cell, are auto-sized to their content, but never shorter than CommentMinHeight.
                If sender.Item(e.Row, "DataType") = "备注" Or (sender.Item(e.Row, "DataType") = "文本" AndAlso (Val(sender.Cell(e.Row, "DataType").Tag) >= 500 Or sender.Cell(e.Row, "Value").Style IsNot Nothing)) Then
                    sender.AutoSizeRow(e.Row)
                    If sender.Rows(e.Row).Height < CommentMinHeight Then sender.Rows(e.Row).Height = CommentMinHeight
                End If
                Dim EventArgs As New EventHandler.BasicItemPropChangedEventArgs
                EventArgs._ItemClassID = ItemClassID
                EventArgs._ItemID = ItemID
                EventArgs._FieldName = sender.Item(e.Row, "SQLColumnName")
                EventArgs._EditMode = EditMode
                ' For a linked field (SrcTable set), the handler receives the stored SrcField
                ' value rather than the edited text.
                If Trim(sender.item(e.Row, "SrcTable")) = "" Then
                    EventArgs._NewValue = e.NewValue
                Else
                    EventArgs._NewValue = sender.Item(e.Row, "SrcField")
                End If
                Dim frmEditor As BasicDataEditor = New BasicDataEditor(Me)
                EventArgs._DataEditor = frmEditor
                IEventHandler._BasicItemPropChanged(Me, EventArgs)
                frmEditor = Nothing
                EventArgs = Nothing
                cmdSave.Enabled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' A left press in a zone around the right edge of column 0 starts a resize drag. The zone runs
    ''' from 15 pixels left of the edge to 2 pixels right of it, e.g. 85 to 102 for a width of 100.
    ''' </summary>
    Private Sub EasyGrid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Try
                If (e.X >= sender.Cols(0).width - 15) AndAlso (e.X <= sender.Cols(0).width + 2) Then
                    MouseMoveing = True
                End If
            Catch
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Over the zone the cursor shows VSplit. The previous cursor is kept in DefCursor, which holds
    ''' Cursors.Default when nothing is saved, so it is captured only once per entry.
    ''' </summary>
    Private Sub EasyGrid_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim Col As Integer
        If (e.X >= sender.Cols(0).width - 15) And (e.X <= sender.Cols(0).width + 2) Then
            If Me.DefCursor = Cursors.Default Then
                Me.DefCursor = sender.Cursor
            End If
            sender.Cursor = Cursors.VSplit
            If e.Button = Windows.Forms.MouseButtons.Left Then
                If MouseMoveing Then
                    ' While dragging, column 0 follows the pointer with a 10-pixel margin. The
                    ' Name column of every grid tab gets the same width, so all tabs stay aligned.
                    sender.Cols(0).Width = e.X + 10
                    sender.refresh()
                    For Col = 0 To PropPage.TabPages.Count - 1
                        If TypeOf PropPage.TabPages.Item(Col).Tag Is EasyGrid Then
                            With CType(PropPage.TabPages.Item(Col).Tag, EasyGrid)
                                .Cols("Name").Width = e.X + 10
                            End With
                        End If
                    Next
                End If
            End If
        Else
            ' Leaving the zone restores the saved cursor and marks DefCursor as empty again.
            If CType(sender.Cursor, Cursor) = Windows.Forms.Cursors.VSplit Then
                sender.Cursor = DefCursor
                DefCursor = Cursors.Default
            End If
        End If
    End Sub
    ''' <summary>
    ''' Releasing the left button ends any drag started in EasyGrid_MouseDown.
    ''' </summary>
    Private Sub EasyGrid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            MouseMoveing = False
        End If
    End Sub
End Class
