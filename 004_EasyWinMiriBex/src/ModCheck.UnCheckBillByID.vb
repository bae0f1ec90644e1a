' Reverses the approval of bills: one bill chosen by ID, the rows of a grid, or the rows of a
' DataTable. Each overload first refuses to run when CnnAccount is not CnnMain, and then checks
' that the user may use the "cmdUnCheck" command for the given level. It then shows a splash form
' and builds a hidden BillManagerForm for the template. For each bill it moves that form's
' DataWindow to the bill and hands the work to the UnCheckBill overload that takes the bill form.
' The batch overloads raise the shared BatchProcessing flag for the loop, count the bills that
' succeed and update the splash text with progress.
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyWhere
Imports Easy.Win.DB
Imports System.Data.SqlClient

Partial Friend Module ModCheck

    ''' <summary>
    ''' 反审核当前单据。
    ''' </summary>
    ''' <param name="TemplateID">单据模板ID。</param>
    ''' <param name="Level">反审核级别，从1到4。</param>
    ''' <param name="Prompt">指示验证没有通过的时候是否弹出消息。</param>
    ''' <param name="AutoCommitTrans">指示操作成功是否在完成后提交事务。</param>
    ''' <revisionHistory>
    ''' <revision date="2005-9" version="1.9"></revision>
    ''' <revision date="2006-11-10" version="2.0.0603">为所有引用现有单据的方法增加 DataWindow 参数，业务代码开发中不得直接调用不带 DataWindow 参数的方法，以避免产生在其他用法下的兼容性错误。</revision>
    ''' </revisionHistory>
    Public Function UnCheckBill(ByVal TemplateID As String, _
        ByVal Level As Integer, _
        ByVal BillID As Integer, _
        Optional ByVal Prompt As Boolean = True, _
        Optional ByVal AutoCommitTrans As Boolean = True, _
        Optional ByVal chkSyn As Boolean = True, _
        Optional ByRef PromptMsg As String = Nothing _
        ) As Boolean

        ' When the account connection is not the main one, the data is treated as read-only and
        ' False is returned; the message is shown only when Prompt is True.
        If CnnAccount IsNot CnnMain Then
            If Prompt Then
                MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            End If
            Return False
        End If

        ' The command name is built from the level, so Level 2 checks "cmdUnCheck2". If the check
        ' fails, Exit Function returns the default value False, and PromptMsg is passed ByRef so
        ' the caller can receive the message.
        If Not EasyUser.CheckEnabledBillCommand(TemplateID, "cmdUnCheck" & Level, Prompt, PromptMsg, 0) Then Exit Function


        Dim SplashForm As New frmSplash
        SplashForm.Label1.Text = EasyUser.GetLanguageText("Bill.Module.ModCheck.String1", "正在准备数据及环境") & "..."
        SplashForm.Show()
        SplashForm.Refresh()

        ' Builds the same setup as an interactive bill form without showing it: the template is
        ' loaded and made read-only, its commands are loaded, and the Load handler runs last so it
        ' receives a DataWindow that is already set up.
        Dim ObjBill As New BillManagerForm()
        ObjBill.TemplateID = TemplateID
        ObjBill.DataWindow1.LoadTemplate(TemplateID)
        SetReadOnly(ObjBill.DataWindow1, True)
        LoadCommand(ObjBill, TemplateID)
        Dim e As New EventHandler.LoadEventArgs
        e._DataWindow = ObjBill.DataWindow1
        e._TemplateID = TemplateID
        IEventHandler._Load(ObjBill, e)
        e = Nothing

        ' Positions the DataWindow on the requested bill, because the form-based overload works on
        ' the current record.
        ObjBill.DataWindow1.MoveToRecord(BillID)
        ' The fourth argument is False here but True in both batch overloads. The form-based
        ' call's result becomes this function's return value.
        UnCheckBill = UnCheckBill(ObjBill, Level, Prompt, False, AutoCommitTrans, chkSyn, PromptMsg)

        ObjBill.Dispose()
        ObjBill = Nothing
        SplashForm.Dispose()
        SplashForm = Nothing
    End Function

    ''' <summary>
    ''' 反审核多个单据。
    ''' </summary>
    ''' <param name="TemplateID">单据模板ID。</param>
    ''' <param name="Level">反审核级别，从1到4。</param>
    ''' <param name="Grid">包含待验证和处理数据的Grid控件。</param>
    ''' <param name="OnlySelectedRow">可选参数，指示是否仅处理选定行，默认值为TRUE，仅处理选定行。</param>
    ''' <returns>实际进行处理并且处理成功的单据数。</returns>
    ''' <revisionHistory>
    ''' <revision date="2005-9" version="1.9"></revision>
    ''' <revision date="2006-11-10" version="2.0.0603">为所有引用现有单据的方法增加 DataWindow 参数，业务代码开发中不得直接调用不带 DataWindow 参数的方法，以避免产生在其他用法下的兼容性错误。</revision>
    ''' </revisionHistory>
    Public Function UnCheckBill(ByVal TemplateID As String, ByVal Level As Integer, ByVal Grid As EasyGrid, Optional ByVal OnlySelectedRow As Boolean = True) As Integer
        Dim i As Integer
        Dim k As Integer
        Dim m As Integer
        Dim n As Integer
        ' This overload always shows the message, and Exit Function returns 0 bills processed.
        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If

        If Not EasyUser.CheckEnabledBillCommand(TemplateID, "cmdUnCheck" & Level, True, , 0) Then Exit Function

        Dim SplashForm As New frmSplash
        SplashForm.Label1.Text = EasyUser.GetLanguageText("Bill.Module.ModCheck.String1", "正在准备数据及环境") & "..."
        SplashForm.Show()
        SplashForm.Refresh()

        ' The module-level flag stays True while the loop runs and is reset at the end of the
        ' function.
        BatchProcessing = True

        Dim ObjBill As New BillManagerForm()
        ObjBill.TemplateID = TemplateID
        ObjBill.DataWindow1.LoadTemplate(TemplateID)
        SetReadOnly(ObjBill.DataWindow1, True)
        LoadCommand(ObjBill, TemplateID)
        Dim e As New EventHandler.LoadEventArgs
        e._DataWindow = ObjBill.DataWindow1
        e._TemplateID = TemplateID
        IEventHandler._Load(ObjBill, e)
        e = Nothing

        ' k is only the progress denominator. With 5 rows of which 3 are selected, k is 3 and the
        ' splash shows 1/3, 2/3 and 3/3.
        If OnlySelectedRow Then
            For i = 0 To Grid.Rows.Count - 1
                If Grid.Rows(i).Selected Then
                    k = k + 1
                End If
            Next
        Else
            k = Grid.Rows.Count
        End If

        For i = 0 To Grid.Rows.Count - 1
            ' Every row is processed when OnlySelectedRow is False; otherwise only the selected
            ' rows are processed. The row's FBillID identifies the bill.
            If OnlySelectedRow = False Or (OnlySelectedRow = True And Grid.Rows(i).Selected) Then
                ObjBill.DataWindow1.MoveToRecord(Grid.Item(i, "FBillID"))
                ' Prompt is False, so a failing bill raises no message of its own. m counts the
                ' successes, and n counts the attempts shown in the progress text.
                If UnCheckBill(ObjBill, Level, False, True, True, True, Nothing) Then m = m + 1
                n = n + 1
                SplashForm.Label1.Text = EasyUser.GetLanguageText("Bill.Module.ModCheck.String2", "正在") & _
                    C1Command(ObjBill, "cmdUnCheck" & Level).Text & "，" & _
                    EasyUser.GetLanguageText("Bill.Module.ModCheck.String3", "已完成") & "(" & _
                    n & "/" & k & ")..."
                SplashForm.Refresh()
            End If
        Next

        ObjBill.Dispose()
        ObjBill = Nothing
        SplashForm.Dispose()
        SplashForm = Nothing

        BatchProcessing = False
        ' Returns only the bills that succeeded, not the number attempted.
        UnCheckBill = m
    End Function

    ''' <summary>
    ''' Processes every row of dt, with no selection filter; each row must have an FBillID column.
    ''' </summary>
    Public Function UnCheckBill(ByVal TemplateID As String, ByVal Level As Integer, ByVal dt As DataTable) As Integer
        Dim i As Integer

        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If

        If Not EasyUser.CheckEnabledBillCommand(TemplateID, "cmdUnCheck" & Level, True, , 0) Then Exit Function

        Dim SplashForm As New frmSplash
        SplashForm.Label1.Text = EasyUser.GetLanguageText("Bill.Module.ModCheck.String1", "正在准备数据及环境") & "..."
        SplashForm.Show()
        SplashForm.Refresh()

        BatchProcessing = True

        Dim ObjBill As New BillManagerForm()
        ObjBill.TemplateID = TemplateID
        ObjBill.DataWindow1.LoadTemplate(TemplateID)
        SetReadOnly(ObjBill.DataWindow1, True)
        LoadCommand(ObjBill, TemplateID)
        Dim e As New EventHandler.LoadEventArgs
        e._DataWindow = ObjBill.DataWindow1
        e._TemplateID = TemplateID
        IEventHandler._Load(ObjBill, e)
        e = Nothing

        For i = 0 To dt.Rows.Count - 1
            ObjBill.DataWindow1.MoveToRecord(dt.Rows(i).Item("FBillID"))
            ' Unlike the grid overload, this call passes Prompt as True. Each success adds to the
            ' function's return value, which starts at 0.
            If UnCheckBill(ObjBill, Level, True, True, True, True, Nothing) Then UnCheckBill = UnCheckBill + 1
            ' Progress uses i + 1 out of the total row count, so the second of four rows shows
            ' (2/4).
            SplashForm.Label1.Text = EasyUser.GetLanguageText("Bill.Module.ModCheck.String2", "正在") & _
                C1Command(ObjBill, "cmdUnCheck" & Level).Text & "，" & _
                EasyUser.GetLanguageText("Bill.Module.ModCheck.String3", "已完成") & "(" & _
                (i + 1) & "/" & dt.Rows.Count & ")..."
            SplashForm.Refresh()
        Next

        ObjBill.Dispose()
        ObjBill = Nothing
        SplashForm.Dispose()
        SplashForm = Nothing

        ' Clears the batch flag; the count built up in the loop is returned as the function value.
        BatchProcessing = False
    End Function

End Module
