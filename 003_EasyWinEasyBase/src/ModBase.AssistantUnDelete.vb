' Clears the deletion mark on auxiliary-data items in t_SubMessage, either one at a time or in
' batches, and reads property values from the item editor forms. The single-item function first
' checks the account and the edit permission for the item's type. It then raises a before event,
' updates the row inside a transaction on CnnMain, raises an after event, commits, and writes an
' operation log. Either event can cancel the call and roll back. The batch overloads call the
' single-item function with prompts off, using the shared BatchProcessing and BatchProcessFirst
' flags. GetItemValue picks its lookup by the editor form's type, and SetItemValue forwards to a
' four-argument overload.
Imports System.Windows.Forms
Imports Easy.Win.Input
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Data
Imports System.Data.SqlClient
Imports Easy.Win.MiriBex
Imports Easy.Win.EasyGrid
Imports Easy.Win.DB
Imports Easy.Win.EasyPrint
Imports Easy.Win.FC
Imports Microsoft.VisualBasic
Partial Module ModBase

#Region "通用方法函数"

#Region "批量处理数据属性"
#End Region


#Region "取消一行辅助资料的删除标记"
    ''' <summary>
    ''' 取消一行辅助资料的删除标记
    ''' </summary>
    Public Function AssistantItemUnDelete(ByVal ItemID As Integer, Optional ByVal Prompt As Boolean = True) As Boolean
        ' Changes are allowed only when CnnAccount is the same object as CnnMain; otherwise the
        ' message is shown and Exit Function returns the Boolean default, False.
        If Not CnnAccount Is CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If

        ' The type is read from the item's own row, so the permission check and the events apply
        ' to that item's class.
        Dim TypeID As String = CnnMain.GetSingleValue("Select FTypeID from t_submessage Where FID=" & ItemID)

        If Not EasyUser.CheckEnabledAssistantClass(TypeID, Easy.Win.EasyUser.Operate1Enum.Edit, True) Then Exit Function

        Dim EventArgs As New EventHandler.AssistantUnDeleteEventArgs
        EventArgs.TypeID = TypeID
        EventArgs.ItemID = ItemID
        ' A handler can set Cancel before any update runs; any transaction already open on CnnMain
        ' is then rolled back and the result is False.
        IEventHandler._AssistantBeforeUnDelete(EventArgs)
        If EventArgs.Cancel Then '判断中途是否取消操作
            If CnnMain.TransBegined Then CnnMain.RollbackTrans()
            EventArgs = Nothing
            Exit Function
        End If

        ' A transaction is begun only when none is open, so a call made inside an open transaction
        ' joins it.
        If Not CnnMain.TransBegined Then '开始执行，开始更新完整性
            CnnMain.BeginTrans()
        End If

        Try
            ' Setting FDisabled to 0 is what removes the deletion mark.
            CnnMain.Execute("Update t_SubMessage Set FDisabled=0 Where FID=" & ItemID)
        Catch ex As Exception
            If CnnMain.TransBegined Then CnnMain.RollbackTrans()
            EventArgs = Nothing
            ' The batch overloads pass Prompt as False, so there a failure is silent and only the
            ' False result reports it.
            If Prompt Then MsgBox("启用数据失败，信息：" & ex.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Return False
        End Try

        EventArgs.TypeID = TypeID
        EventArgs.ItemID = ItemID
        ' After-handlers see the same arguments and can still cancel, which rolls back the update.
        IEventHandler._AssistantAfterUnDelete(EventArgs)
        If EventArgs.Cancel Then '判断中途是否取消操作
            If CnnMain.TransBegined Then CnnMain.RollbackTrans()
            EventArgs = Nothing
            Exit Function
        End If

        If CnnMain.TransBegined Then CnnMain.CommitTrans()


        EventArgs = Nothing

        ' The log is written only after the commit and names the type from t_SubMesType and the
        ' item; single quotes in TypeID are doubled to fit the SQL literal.
        EasyUser.WriteOperateLog("启用辅助资料" _
                                 & CnnMain.GetSingleValue("Select FName from t_SubMesType Where FTypeID='" & Replace(TypeID, "'", "''") & "'") _
                                 & "：" _
                                 & CnnMain.GetSingleValue("Select FName from t_submessage Where FID=" & ItemID) _
                                 & "，内码：" & ItemID)

        Return True
    End Function
#End Region

#Region "取消多行辅助资料的删除标记"
    Public Function AssistantItemUnDelete(ByVal TypeID As String, ByVal Grid As EasyGrid, _
            Optional ByVal OnlySelectedRow As Boolean = True) As Integer
        If Not CnnAccount Is CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If

        If Not EasyUser.CheckEnabledAssistantClass(TypeID, Easy.Win.EasyUser.Operate1Enum.Edit, True) Then Exit Function

        Dim iReturn As Integer
        ' _bFirst marks that a qualifying row was already handled, so BatchProcessFirst is True
        ' only for the first processed row; with rows 2 and 5 selected, row 2 gets True and row 5
        ' gets False.
        Dim _bFirst As Boolean
        Dim i As Integer
        BatchProcessing = True
        For i = 0 To Grid.Rows.Count - 1
            If (Not OnlySelectedRow) Or (OnlySelectedRow And Grid.Rows(i).Selected) Then
                If _bFirst Then
                    BatchProcessFirst = False
                Else
                    _bFirst = True
                    BatchProcessFirst = True
                End If
                If AssistantItemUnDelete(Grid.Item(i, "FID"), False) Then
                    iReturn = iReturn + 1
                ElseIf CancelBatchProcess Then
                    Exit For
                End If
            End If
        Next
        ' The flag is reset here, and the count of items that succeeded is returned.
        BatchProcessing = False

        Return iReturn
    End Function
#End Region

#Region "取消在表中指定的辅助资料的删除标记"
    Public Function AssistantItemUnDelete(ByVal TypeID As String, ByVal dt As DataTable) As Integer

        If Not CnnAccount Is CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If

        If Not EasyUser.CheckEnabledAssistantClass(TypeID, Easy.Win.EasyUser.Operate1Enum.Edit, True) Then Exit Function

        Dim iReturn As Integer
        Dim i As Integer
        BatchProcessing = True
        ' Every row is processed, and BatchProcessFirst is True only for index 0.
        For i = 0 To dt.Rows.Count - 1
            If i = 0 Then
                BatchProcessFirst = True
            Else
                BatchProcessFirst = False
            End If
            If AssistantItemUnDelete(dt.Rows(i)("FID"), False) Then
                iReturn = iReturn + 1
            ElseIf CancelBatchProcess Then
                Exit For
            End If
        Next
        BatchProcessing = False

        Return iReturn
    End Function
#End Region


#Region "获取属性窗体中的一个属性的值"
    ''' <summary>
    ''' 获取属性窗体中的一个属性的值
    ''' </summary>
    Public Function GetItemValue(ByVal EditorForm As Object, ByVal FieldName As String)
        If TypeOf EditorForm Is BasicItemEditorForm Then
            Dim EditForm As BasicItemEditorForm = EditorForm
            Dim iPage As Integer
            Dim i As Integer
            Dim _Grid As EasyGrid

            For iPage = 0 To EditForm.PropPage.TabPages.Count - 1
                ' Each property page keeps its grid in Tag, and each grid row describes one
                ' property, matched by SQLColumnName with trimming and case ignored.
                If TypeOf EditForm.PropPage.TabPages(iPage).Tag Is EasyGrid Then
                    _Grid = EditForm.PropPage.TabPages(iPage).Tag
                    For i = 0 To _Grid.Rows.Count - 1
                        If LCase(Trim(_Grid.Item(i, "SQLColumnName"))) = LCase(Trim(FieldName)) Then
                            Dim TmpValue
                            ' With no source table the shown Value is used; otherwise the stored
                            ' SrcField value is used.
                            If Trim(_Grid.Item(i, "SrcTable")) = "" Then
                                TmpValue = _Grid.Item(i, "Value")
                            Else
                                TmpValue = _Grid.Item(i, "SrcField")
                            End If
                            Select Case _Grid.Item(i, "DataType")
                                Case "整数", "实数", "货币"
                                    ' Val reads the leading number, so "12.5abc" gives 12.5.
                                    Return Val(TmpValue)
                                Case "日期"
                                    ' "-  -" is the empty date mask and becomes "".
                                    Return IIf(Trim(TmpValue) <> "-  -", Trim(TmpValue), "")
                                Case "逻辑"
                                    Return IIf(TmpValue = 1, 1, 0)
                                Case "文本", "备注"
                                    Return TmpValue
                                Case "文档"
                                    Dim _Doc As EasyDocument
                                    ' The document object is kept in the Tag of the Value cell.
                                    _Doc = _Grid.Cell(i, "Value").Tag
                                    Return _Doc.Value
                                Case Else
                                    Return TmpValue
                            End Select
                        End If
                    Next
                End If
            Next
            EditForm = Nothing
            ' When no page holds the name, a message is shown and the function returns Nothing.
            MsgBox("无效属性名！[" & FieldName & "]")
        ElseIf TypeOf EditorForm Is BasicItemEditorFreeForm Then
            Return CType(EditorForm, BasicItemEditorFreeForm).DataWindow1.BaseItemValue(FieldName)
        ElseIf TypeOf EditorForm Is frmBasicItemShow Then
            Return CType(EditorForm, frmBasicItemShow).DataWindow1.BaseItemValue(FieldName)
        ElseIf TypeOf EditorForm Is frmBasicItemBatchModi Then
            ' The batch-modify form has no property grid, so the stored value is read from its
            ' table by ItemID through late binding.
            Return CnnAccount.GetSingleValue("Select " & FieldName & " from " & EditorForm.SQLTableName & " Where FID=" & EditorForm.ItemID)
        End If
    End Function
#End Region

#Region "设置属性窗体中属性的值"
    Public Sub SetItemValue(ByVal EditorForm As Object, ByVal FieldName As String, ByVal New_Value As Object)
        ' The value is written into the SrcField column.
        SetItemValue(EditorForm, FieldName, New_Value, "SrcField")
    End Sub
#End Region

#End Region

End Module
