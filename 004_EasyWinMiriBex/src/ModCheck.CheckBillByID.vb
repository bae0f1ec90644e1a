' Runs the level-specific check command on bills without showing the bill editor, either for one
' bill ID or for many bills taken from a grid or a DataTable. Each overload builds a hidden
' BillManagerForm, loads the template, makes its data window read-only, loads commands and runs
' the template's load handling. It then moves to each bill's record and hands the form to the
' form-based CheckBill overload. The interactive overloads first refuse when CnnAccount is not
' CnnMain or the user may not use the cmdCheck command for that level, and they show a splash form
' while working. The batch overloads keep the shared BatchProcessing flag set while they run and
' return how many bills were checked.
Partial Friend Module ModCheck

    ''' <summary>
    ''' Single-bill check with guards. It returns False without checking when the account is
    ''' historical or the command is not enabled, and Prompt decides whether a message box appears.
    ''' </summary>
    Public Function CheckBill(ByVal TemplateID As String, ByVal Level As Integer, ByVal BillID As Integer, Optional ByVal Prompt As Boolean = True, Optional ByRef PromptMsg As String = Nothing, Optional ByVal AutoCommitTrans As Boolean = True, Optional ByVal chkSyn As Boolean = True) As Boolean
        If CnnAccount IsNot CnnMain Then
            If Prompt = True Then MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Return False
        End If
        ' The command name is built from Level, so level 2 checks rights on cmdCheck2.
        If EasyUser.CheckEnabledBillCommand(TemplateID, "cmdCheck" & Level, Prompt, PromptMsg, 0) = False Then Return False
        Dim Sp As New frmSplash
        Sp.Label1.Text = EasyUser.GetLanguageText("Bill.Module.ModCheck.String1", "正在准备数据及环境") & "..."
        Sp.Show()
        Sp.Refresh()
        Dim BillForm As New BillManagerForm
        BillForm.TemplateID = TemplateID
        BillForm.DataWindow1.LoadTemplate(TemplateID)
        SetReadOnly(BillForm.DataWindow1, True)
        LoadCommand(BillForm, TemplateID)
        Dim le As New EventHandler.LoadEventArgs
        le._DataWindow = BillForm.DataWindow1
        le._TemplateID = TemplateID
        ' The template's load handling runs on the hidden form before any record is selected, in
        ' the same order in every overload here.
        IEventHandler._Load(BillForm, le)
        le = Nothing
        ' Positions the data window on BillID so the form-based overload acts on that bill.
        BillForm.DataWindow1.MoveToRecord(BillID)
        ' An empty comment and False in the IsReturn position are passed, and that overload's
        ' result becomes this function's result.
        CheckBill = CheckBill(BillForm, Level, "", Prompt, PromptMsg, False, AutoCommitTrans, True, chkSyn)
        ' The form and splash are disposed only after the result has been taken.
        BillForm.Dispose()
        BillForm = Nothing
        Sp.Dispose()
        Sp = Nothing
    End Function

    ''' <summary>
    ''' Variant for callers that already have the comment and return choice. It has no
    ''' historical-account or permission guard, shows no splash, passes False in the Prompt position
    ''' and forwards PromptMsg by reference.
    ''' </summary>
    Public Function CheckBill(ByVal TemplateID As String, ByVal Level As Integer, ByVal BillID As Integer, ByVal CheckComment As String, ByVal IsReturn As Boolean, ByRef PromptMsg As String) As Boolean
        Dim BillForm As New BillManagerForm
        BillForm.TemplateID = TemplateID
        BillForm.DataWindow1.LoadTemplate(TemplateID)
        SetReadOnly(BillForm.DataWindow1, True)
        LoadCommand(BillForm, TemplateID)
        Dim le As New EventHandler.LoadEventArgs
        le._DataWindow = BillForm.DataWindow1
        le._TemplateID = TemplateID
        IEventHandler._Load(BillForm, le)
        le = Nothing
        BillForm.DataWindow1.MoveToRecord(BillID)
        CheckBill = CheckBill(BillForm, Level, CheckComment, False, PromptMsg, IsReturn, True, True, True)
        BillForm.Dispose()
        BillForm = Nothing
    End Function

    ''' <summary>
    ''' Checks the bills listed in Grid, by default only its selected rows, and returns how many
    ''' succeeded. An early exit returns 0 because the result is never assigned.
    ''' </summary>
    Public Function CheckBill(ByVal TemplateID As String, ByVal Level As Integer, ByVal Grid As EasyGrid, Optional ByVal OnlySelectedRow As Boolean = True) As Integer
        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If
        If EasyUser.CheckEnabledBillCommand(TemplateID, "cmdCheck" & Level, True, Nothing, 0) = False Then Exit Function
        Dim Sp As New frmSplash
        Sp.Label1.Text = EasyUser.GetLanguageText("Bill.Module.ModCheck.String1", "正在准备数据及环境") & "..."
        Sp.Show()
        Sp.Refresh()
        ' BatchProcessing stays True until it is reset on each exit path below.
        BatchProcessing = True
        Dim BillForm As New BillManagerForm
        BillForm.TemplateID = TemplateID
        BillForm.DataWindow1.LoadTemplate(TemplateID)
        SetReadOnly(BillForm.DataWindow1, True)
        LoadCommand(BillForm, TemplateID)
        Dim le As New EventHandler.LoadEventArgs
        le._DataWindow = BillForm.DataWindow1
        le._TemplateID = TemplateID
        IEventHandler._Load(BillForm, le)
        le = Nothing
        Dim CheckComment As String, IsReturn As Boolean
        ' Comment support is read per template and level from t_m_chkexpand, with single quotes in
        ' the template ID doubled for the SQL literal.
        If CBool(CnnMain.GetSingleValue("Select FCheckCommentSupport from t_m_chkexpand Where FTemplateID='" & Replace(TemplateID, "'", "''") & "' And FLevel=" & Level)) Then
            ' When supported, the comment and return choice are asked for once and applied to
            ' every bill. Cancelling disposes both forms, clears BatchProcessing and returns 0.
            If GetCheckComment(BillForm, Level, IsReturn, CheckComment) = False Then
                BillForm.Dispose()
                Sp.Dispose()
                BatchProcessing = False
                Exit Function
            End If
        End If
        Dim i As Integer, SelectedCount As Integer
        ' SelectedCount is only the progress denominator. With 10 rows of which 3 are selected,
        ' the label runs from (1/3) to (3/3).
        If OnlySelectedRow = True Then
            For i = 0 To Grid.Rows.Count - 1
                If Grid.Rows(i).Selected = True Then
                    SelectedCount += 1
                End If
            Next
        Else
            SelectedCount = Grid.Rows.Count
        End If
        Dim Count As Integer
        For i = 0 To Grid.Rows.Count - 1
            If OnlySelectedRow = True And Grid.Rows(i).Selected = False Then Continue For
            ' The row's FBillID from the primary buffer selects the record to check.
            BillForm.DataWindow1.MoveToRecord(Grid.Item(i, "FBillID", EasyGrid.BufferNameEnum.PrimaryBuffer, True))
            ' False goes in the Prompt position for each bill, and only a True result adds to the
            ' returned count.
            If CheckBill(BillForm, Level, CheckComment, False, Nothing, IsReturn, True, True, True) Then CheckBill += 1
            Count += 1
            ' The progress text uses the caption of the form's cmdCheck command for this level.
            Sp.Label1.Text = EasyUser.GetLanguageText("Bill.Module.ModCheck.String2", "正在") & C1Command(BillForm, "cmdCheck" & Level).Text & "，" & EasyUser.GetLanguageText("Bill.Module.ModCheck.String3", "已完成") & "(" & Count & "/" & SelectedCount & ")..."
            Sp.Refresh()
        Next
        BillForm.Dispose()
        BillForm = Nothing
        Sp.Dispose()
        Sp = Nothing
        BatchProcessing = False
    End Function

    ''' <summary>
    ''' Same flow as the grid overload, but every row of dt is checked. True is passed in the Prompt
    ''' position, so messages may appear for each bill.
    ''' </summary>
    Public Function CheckBill(ByVal TemplateID As String, ByVal Level As Integer, ByVal dt As DataTable) As Integer
        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If
        If EasyUser.CheckEnabledBillCommand(TemplateID, "cmdCheck" & Level, True, Nothing, 0) = False Then Exit Function
        Dim Sp As New frmSplash
        Sp.Label1.Text = EasyUser.GetLanguageText("Bill.Module.ModCheck.String1", "正在准备数据及环境") & "..."
        Sp.Show()
        Sp.Refresh()
        BatchProcessing = True
        Dim BillForm As New BillManagerForm
        BillForm.TemplateID = TemplateID
        BillForm.DataWindow1.LoadTemplate(TemplateID)
        SetReadOnly(BillForm.DataWindow1, True)
        LoadCommand(BillForm, TemplateID)
        Dim le As New EventHandler.LoadEventArgs
        le._DataWindow = BillForm.DataWindow1
        le._TemplateID = TemplateID
        IEventHandler._Load(BillForm, le)
        le = Nothing
        Dim CheckComment As String, IsReturn As Boolean
        If CBool(CnnMain.GetSingleValue("Select FCheckCommentSupport from t_m_chkexpand Where FTemplateID='" & Replace(TemplateID, "'", "''") & "' And FLevel=" & Level)) Then
            If GetCheckComment(BillForm, Level, IsReturn, CheckComment) = False Then
                BillForm.Dispose()
                Sp.Dispose()
                BatchProcessing = False
                Exit Function
            End If
        End If
        Dim i As Integer
        For i = 0 To dt.Rows.Count - 1
            BillForm.DataWindow1.MoveToRecord(dt.Rows(i).Item("FBillID"))
            If CheckBill(BillForm, Level, CheckComment, True, Nothing, IsReturn, True, True, True) Then CheckBill += 1
            ' Progress shows i + 1 against dt.Rows.Count because every row is processed.
            Sp.Label1.Text = EasyUser.GetLanguageText("Bill.Module.ModCheck.String2", "正在") & C1Command(BillForm, "cmdCheck" & Level).Text & "，" & EasyUser.GetLanguageText("Bill.Module.ModCheck.String3", "已完成") & "(" & i + 1 & "/" & dt.Rows.Count & ")..."
            Sp.Refresh()
        Next
        BillForm.Dispose()
        BillForm = Nothing
        Sp.Dispose()
        Sp = Nothing
        BatchProcessing = False
    End Function

End Module
