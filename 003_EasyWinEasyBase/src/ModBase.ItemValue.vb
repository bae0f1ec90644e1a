Option Strict Off
Option Explicit On

Imports C1.C1Excel
Imports Microsoft.Office.Interop
Imports Easy.Win.FC.Src.SrcAny
Imports Easy.Win.FC.Option_
Imports Easy.Win.EasyWhere.Item

Partial Module ModBase

    ''' <summary>
    ''' 设置单据字段的值。
    ''' </summary>
    ''' <param name="EditorForm">编辑窗体对象。</param>
    ''' <param name="FieldName">字段名称。</param>
    ''' <param name="New_Value">新的值。</param>
    ''' <param name="KeyField">新的值对应的键字段（该键字段要在当前单据中存在）。</param>
    ''' <remarks>只要在数据改变时被调用，则所有的原来的数据都将丢失。所以在调用完该方法之后，要把原来的属性值再重新设置下。注意：对换行格式的字符串是不起作用的。</remarks>
    Public Sub SetItemValue(ByVal EditorForm As Object, ByVal FieldName As String, ByVal New_Value As Object, ByVal KeyField As String)
        Dim i, j As Integer
        Dim objControl As Object
        Dim objRow As DataRow
        ' For the grid-based editor, every tab page is scanned for EasyGrid controls. The first
        ' grid row whose SQLColumnName equals FieldName, ignoring case and surrounding spaces, is
        ' the target.
        If TypeOf EditorForm Is BasicItemEditorForm Then
            For i = 0 To CType(EditorForm, BasicItemEditorForm).PropPage.TabPages.Count - 1
                For Each objControl In CType(EditorForm, BasicItemEditorForm).PropPage.TabPages(i).Controls
                    If TypeOf objControl Is EasyGrid Then
                        '只对表格进行操作
                        For j = 0 To objControl.Rows.Count - 1
                            If UCase(Trim(CType(objControl.Item(j, "SQLColumnName"), String))) = UCase(Trim(FieldName)) Then  '基本信息表属性表格，判断属性名相等时。
                                '把正在编辑单元格设置为空
                                If objControl.Row <> j Then
                                    ' When the target row is not the grid's current row, the Value
                                    ' column's editor is detached while the cell is written. It is
                                    ' put back afterwards from the Tag of the current row's Value
                                    ' cell.
                                    objControl.Cols("Value").Editor = Nothing
                                End If
                                If Trim(CType(objControl.Item(j, "SrcTable"), String)) = "" Then  '没有字典数据源时
                                    ' Without a dictionary source, the new value is stored as it
                                    ' is.
                                    objControl.Item(j, "Value") = New_Value
                                Else  '有字典数据源时。当前行的字典数据源在对应的字典表中进行查找，找到在设置其属性值。
                                    ' The query is the Tag of the SrcTable cell with " And
                                    ' table.key='value'" appended, so that Tag must already end in
                                    ' a Where clause. The key column is the second "|" part of the
                                    ' KeyField cell's Tag, and the value is compared as quoted
                                    ' text.
                                    objRow = CnnMain.GetSingleRow(objControl.Cell(j, "SrcTable").Tag & " And " & objControl.Item(j, "SrcTable") & "." & GetSubString(objControl.Cell(j, KeyField).Tag, "|", 2) & "='" & SQLEncode(New_Value) & "'")
                                    ' If no dictionary row matches, the grid row is left
                                    ' unchanged.
                                    If Not objRow Is Nothing Then
                                        ' The display, filter and source columns are each read
                                        ' from the column named by the second "|" part of their
                                        ' own cell's Tag; a null becomes an empty string.
                                        objControl.Item(j, "DisplayField", , False) = IsNull(objRow.Item(GetSubString(objControl.Cell(j, "DisplayField").Tag, "|", 2)), "", "", False)
                                        objControl.Item(j, "FilterField", , False) = IsNull(objRow.Item(GetSubString(objControl.Cell(j, "FilterField").Tag, "|", 2)), "", "", False)
                                        objControl.Item(j, "SrcField", , False) = IsNull(objRow.Item(GetSubString(objControl.Cell(j, "SrcField").Tag, "|", 2)), "", "", False)
                                        ' Value ends up showing the display text, not the key.
                                        objControl.Item(j, "Value", , False) = objControl.Item(j, "DisplayField")
                                    End If
                                End If
                                If objControl.Row <> j Then
                                    objControl.Cols("Value").Editor = objControl.Cell(objControl.Row, "Value").Tag
                                End If
                                ' Only the first matching row is updated.
                                Exit Sub
                            End If
                        Next
                    End If
                Next
            Next
            ' This line is reached only when no grid row matched.
            MsgBox("无效属性名！[" & FieldName & "]")
        ElseIf TypeOf EditorForm Is BasicItemEditorFreeForm Then
            ' Free-form editors take the value through the DataWindow, by field name.
            CType(EditorForm, BasicItemEditorFreeForm).DataWindow1.BaseItemValue(FieldName) = New_Value
        ElseIf TypeOf EditorForm Is frmBasicItemShow Then
            CType(EditorForm, frmBasicItemShow).DataWindow1.BaseItemValue(FieldName) = New_Value
        ElseIf TypeOf EditorForm Is frmBasicItemBatchModi Then
            ' The batch-modify form writes directly to the database on CnnAccount, for the one
            ' record ItemID, with the value quoted as text. SQLTableName and ItemID are reached by
            ' late binding.
            CnnAccount.Execute("Update " & EditorForm.SQLTableName & " set " & FieldName & "='" & SQLEncode(New_Value) & "' Where FID=" & EditorForm.ItemID)
        End If
    End Sub

End Module
