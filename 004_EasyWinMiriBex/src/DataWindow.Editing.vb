' Runs the edit cycle of a data window. Edit moves a browsed record into edit mode after checking
' the account and the record lock. Save writes the changes and returns to browse mode, and Cancel
' drops them and restores or clears the record. The three methods share m_OperateMode,
' BeforeDataID and the lock on UpdateTableName and CurDataID. Edit stores the record id and takes
' the lock, and Save or Cancel release it when they leave Edit mode.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports Easy.Win.Base
Imports Easy.Win.EasyUser
Imports Easy.Win.Input
Imports Easy.Win.Utility
Imports C1.Win.C1FlexGrid
Imports Easy.Win.Component
Partial Public Class DataWindow
    Inherits System.Windows.Forms.UserControl
#Region "变量"
#End Region

#Region "事件"
    ''' <summary>
    ''' A BeforeCancel handler can set Cancel to stop the cancel before any state changes.
    ''' AfterCancel fires after the record has been restored or cleared.
    ''' </summary>
    Public Event BeforeCancel As BeforeCancelEventHandler
    Public Event AfterCancel As AfterCancelEventHandler
#End Region


#Region "属性"
    '模板帐户
    '主表名称
    '操作模式
    '主记录编号
    '用户主键

    '无属性说明
#End Region

    ' <summary>
    ' 编辑
    ' </summary>
    ' <returns></returns>
    ' <remarks></remarks>
    Public Function Edit(Optional ByVal RefreshData As Boolean = True) As Boolean

        ' This is a reference comparison, so editing is allowed only when the account connection
        ' is the main connection object itself. If the window is not in browse mode, the function
        ' ends without a Return and yields False.
        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Return False
        ElseIf m_OperateMode = OperateModeEnum.Brow Then
            Dim MachineName As String
            Dim UserName As String
            Dim LockedMsg As String

            ' Without an FModifyDate editor, IsDataLocked is called with True and handles the lock
            ' by itself. Otherwise it is called with False and returns the lock holder's machine,
            ' user and message, so this code can decide what to do.
            Dim ctl As Object = ModDW.BaseItemEditor(Me, "FModifyDate")
            If ctl Is Nothing Then
                If EasyUser.IsDataLocked(m_UpdateTableName, CurDataID, True) Then
                    Return False
                End If
            ElseIf EasyUser.IsDataLocked(m_UpdateTableName, CurDataID, False, MachineName, UserName, LockedMsg) Then
                ' A lock held by this machine and login user may come from another instance of the
                ' application, so the user may force entry. Any other holder blocks the edit.
                If MachineName = System.Environment.MachineName AndAlso UserName = EasyUser.GetLoginUserRealName Then
                    If MsgBox(EasyUser.GetLanguageText("Basic.ModBase.ModiLocked", "当前数据被本机本用户锁定，请判断本机是否有其它应用实例正在修改，是否强制进入修改！"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.No Then Return False
                Else
                    MsgBox(LockedMsg, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                    Return False
                End If
            End If

            If RefreshData Then
                '刷新一下数据，方式修改时本区域其它终端已更新数据，而不是操作员在“查询”时刷新
                Me.RefreshData()
            End If
            ' If BeforeEdit vetoes, the window is still in browse mode and no lock has been taken.
            Dim e As New System.ComponentModel.CancelEventArgs
            RaiseEvent BeforeEdit(Me, e)
            If e.Cancel = True Then
                e = Nothing
                Return False
            End If
            e = Nothing

            ' Cancel moves back to this id to discard unsaved edits.
            BeforeDataID = m_CurDataID

            m_OperateMode = OperateModeEnum.Edit

            Dim Expression As String
            For Each ctl In ControlsX
                If TypeOf ctl Is EasyGrid Then
                    '检查是否存在序号列，只调整物理顺序，不修改序号
                    If ctl.DB_AllowEditing AndAlso ctl.Cols.IndexOf("FOrder", False) >= 0 AndAlso InStrRev(LCase(ctl.SourceString), " order by " & LCase(ctl.UpdateTableName) & ".forder") = 0 Then
                        ' Sorting is skipped when the source string already contains " order by
                        ' <table>.forder" (case-insensitive), because rows then already arrive in
                        ' that order.
                        ctl.Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, "FOrder")
                    End If

                    ' 展开表格、隐藏非必须列
                    ModDW.ExplanGridColExpressionForExpand(Me, ctl)

                    If ctl.DB_AllowEditing AndAlso ctl.DB_EditDefaultRows > 0 Then
                        ' The second tab-separated part of DB_EditableExpress is a condition, and
                        ' a blank condition always allows padding. For example, with 2 rows and
                        ' DB_EditDefaultRows of 5, the loop runs for i = 3, 4 and 5 and inserts
                        ' three rows with redraw off.
                        Expression = Trim(EasyFC.GetSubString(ctl.DB_EditableExpress, Chr(9), 2))
                        If (Expression = "" OrElse (Not Expression = "" AndAlso GetBaseItemExpressionValue(Me, ctl, ctl.Row, Expression))) AndAlso ctl.Rows.Count < ctl.DB_EditDefaultRows Then
                            ctl.Redraw = False
                            Dim i As Integer
                            For i = ctl.Rows.Count + 1 To ctl.DB_EditDefaultRows
                                ctl.Rows.Insert()
                            Next
                            ctl.ScrollToRow(0)
                            ctl.Redraw = True
                        End If
                    End If
                End If
            Next

            ModDW.SetReadOnly(Me, False)
            ' The lock is taken only after every check and the BeforeEdit veto have passed.
            EasyUser.LockData(UpdateTableName, CurDataID, Nothing)

            ' Editing starts in the focused control so the user can type at once. Combo boxes also
            ' reload their item source.
            ctl = GetActiveControl(Me.ActiveControl)
            If TypeOf ctl Is EasyTextBox OrElse TypeOf ctl Is EasyComboBox OrElse TypeOf ctl Is EasyDatePicker Then
                ctl.StartEditing()
                If TypeOf ctl Is EasyComboBox Then GetBaseItemSourceString(ctl)
            ElseIf TypeOf ctl Is EasyGrid AndAlso ctl.Rows.Count > 0 Then
                ctl.StartEditing()
            End If

            ModDW.SetVisible(Me, OperateModeEnum.Edit)
            RaiseEvent BeginEdit(Me, New System.EventArgs)
            Return True
        End If
    End Function

    ' <summary>
    ' 保存
    ' </summary>
    ' <returns></returns>
    ' <remarks></remarks>
    Public Function Save() As Boolean

        ' In browse mode Save does nothing and returns False.
        If Not m_OperateMode = OperateModeEnum.Brow Then
            If ModDW.SaveData(Me) Then
                ' A save in Add mode is only logged. Only an edited record is unlocked, because
                ' Edit took that lock.
                If m_OperateMode = OperateModeEnum.Add Then
                    EasyUser.WriteOperateLog("新增" & m_TemplateName & "：" & BaseItemValue(m_UserPrimaryKey) & "，内码：" & CurDataID, 0)
                Else
                    EasyUser.WriteOperateLog("修改" & m_TemplateName & "：" & BaseItemValue(m_UserPrimaryKey) & "，内码：" & CurDataID, 0)
                    EasyUser.UnLockData(UpdateTableName, CurDataID)
                End If

                m_OperateMode = OperateModeEnum.Brow
                ModDW.SetReadOnly(Me, True)
                ModDW.SetVisible(Me, OperateModeEnum.Brow)

                Dim e As New System.EventArgs
                RaiseEvent RecordChanged(Me, e)
                e = Nothing

                Return True
            Else
                ' When the save fails, editing restarts in the focused control so the user can
                ' correct the input. The function then returns False.
                Dim ctl As Object = GetActiveControl(Me.ActiveControl)
                If TypeOf ctl Is EasyTextBox OrElse TypeOf ctl Is EasyComboBox OrElse TypeOf ctl Is EasyDatePicker OrElse TypeOf ctl Is EasyNumericBox Then
                    ctl.StartEditing()
                ElseIf TypeOf ctl Is EasyGrid AndAlso ctl.Row >= 0 AndAlso ctl.Col >= 0 Then
                    ctl.StartEditing()
                End If
            End If
        End If

    End Function


    ' <summary>
    ' 设置操作模式
    ' </summary>
    ' <param name="OperateMode"></param>
    ' <remarks></remarks>
    Public Sub SetOperateMode(ByVal OperateMode As OperateModeEnum)
        ' SetVisible runs only when the mode actually changes. Read-only state and locks are not
        ' touched here.
        If Not m_OperateMode = OperateMode Then
            m_OperateMode = OperateMode

            ModDW.SetVisible(Me, m_OperateMode)
        End If
    End Sub

    ' <summary>
    ' 放弃
    ' </summary>
    ' <returns></returns>
    ' <remarks></remarks>
    Public Function Cancel() As Boolean
        ' A veto exits with False before the mode changes.
        Dim e As New System.ComponentModel.CancelEventArgs
        RaiseEvent BeforeCancel(Me, e)
        If e.Cancel = True Then
            e = Nothing
            Exit Function
        End If
        e = Nothing

        ' The old mode decides whether a lock must be released.
        Dim OldOperateMode As OperateModeEnum = m_OperateMode
        m_OperateMode = OperateModeEnum.Brow

        Dim ctl As Object = GetActiveControl(Me.ActiveControl)
        ' Editor controls commit their pending input, while a grid's pending edit is discarded.
        If TypeOf ctl Is EasyTextBox OrElse TypeOf ctl Is EasyComboBox OrElse TypeOf ctl Is EasyDatePicker OrElse TypeOf ctl Is EasyNumericBox Then
            ctl.FinishEditing()
        ElseIf TypeOf ctl Is EasyGrid Then
            ctl.CancelEdit = True
        End If

        ModDW.SetReadOnly(Me, True)

        ' A positive BeforeDataID means a record was shown before. Otherwise the window is
        ' cleared. The unlock uses CurDataID after the move back.
        If BeforeDataID > 0 Then
            '还原缓存的数据
            MoveToRecord(BeforeDataID)

            If OldOperateMode = OperateModeEnum.Edit Then
                EasyUser.UnLockData(UpdateTableName, CurDataID)
            End If
        Else
            '清空数据
            ModDW.ClearData(Me)
        End If

        Dim ea As New System.EventArgs
        RaiseEvent AfterCancel(Me, ea)
        ea = Nothing

        Return True
    End Function

End Class
