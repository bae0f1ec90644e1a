''' <summary>
''' The permission checks. A permission list ("F…ableUsers") holds user IDs, comma-separated, before its ';' and
''' group IDs after it. A user may do a thing when he is an administrator (a member of group 2), when his ID or one
''' of his groups (or their parent groups) is in the list, or when a user who entrusted his rights to him for the
''' present time (t_UserEntrust) may.
''' </summary>
Module ModSys

    ''' <summary>
    ''' CheckIsAdministrator looks for this group in t_UserGroupRelation. A member passes every
    ''' CheckEnabled test. So does a user for whom a member has entrusted rights for the present
    ''' time.
    ''' </summary>
    Private Const AdministratorGroupID As Integer = 2

#Region " 列表 "
    '列表中是否有指定的用户(Type=1)或用户组(Type=2)
    Public Function IDIsInList(ByVal List As Object, ByVal ID As Integer, ByVal Type As Integer) As Boolean
        ' A Nothing or DBNull list grants nothing. Otherwise only one part of the list is scanned:
        ' the part before ';' for Type 1, and the part after it for any other Type. Example: with
        ' "3,7;5" and ID 7, Type 1 scans "3" and "7" and returns True, while Type 2 scans only
        ' "5".
        If List Is Nothing OrElse IsDBNull(List) Then Return False
        For Each s As String In Split(EasyFC.GetSubString(CStr(List), ";", IIf(Type = 1, 1, 2)), ",")
            ' Blank entries, as from "3,,7" or a trailing comma, are skipped. Val ignores the
            ' spaces around a number, so " 7" still matches 7.
            If Trim(s) <> "" AndAlso Val(s) = ID Then Return True
        Next
        Return False
    End Function

    '列表中是否有指定用户所属的用户组(含上级组)
    Public Function GroupIdIsInList(ByVal List As Object, ByVal UserID As Integer, ByVal Cnn As EasyDBConnection) As Boolean
        If List Is Nothing OrElse IsDBNull(List) Then Return False
        ' Each group the user is in, and each of its ancestors, is tested against the group part
        ' of the list. The first match ends the search.
        For Each GroupID As Integer In GetUserGroups(Cnn, UserID)
            If IDIsInList(List, GroupID, 2) Then Return True
        Next
        Return False
    End Function

    '用户所属的用户组及其上级组
    Private Function GetUserGroups(ByVal Cnn As EasyDBConnection, ByVal UserID As Integer) As List(Of Integer)
        ' A Nothing connection falls back to the shared m_Cnn, as in the other checks of this
        ' module.
        If Cnn Is Nothing Then Cnn = m_Cnn
        Dim Groups As New List(Of Integer)
        ' The left join keeps a relation whose group row is missing. Its parent then reads as 0,
        ' so no climb follows.
        Dim Table As DataTable = GetTable(Cnn, "Select a.FUserGroupID,IsNull(g.FParentID,0) as FParentID from t_UserGroupRelation a left outer join t_UserGroup g on a.FUserGroupID=g.FID Where a.FUserID=@p0", UserID)
        For Each Row As DataRow In Table.Rows
            Dim GroupID As Integer = Row(0)
            Dim ParentID As Integer = Row(1)
            ' Groups is both the result and the record of groups already visited.
            If Not Groups.Contains(GroupID) Then Groups.Add(GroupID)
            ' The loop climbs one parent per query and stops at parent 0 or at a group already
            ' collected. That stops a cycle in FParentID and skips an ancestor shared by two
            ' groups. Example: the user is in group 5, 5's parent is 3, and 3's parent is null,
            ' which reads as 0; the result is [5, 3].
            While ParentID > 0 AndAlso Not Groups.Contains(ParentID)
                Groups.Add(ParentID)
                ParentID = Val(IsNullValue(GetValue(Cnn, "Select IsNull(FParentID,0) from t_UserGroup Where FID=@p0", ParentID)))
            End While
        Next
        Return Groups
    End Function

    Private Function GetTable(ByVal Cnn As EasyDBConnection, ByVal SQL As String, ByVal ParamArray Values() As Object) As DataTable
        Dim Command As Object = Cnn.NewCommand(SQL)
        Command.Connection = Cnn.Connection
        Command.Transaction = Cnn.Transaction
        For i As Integer = 0 To Values.Length - 1
            Command.Parameters.AddWithValue("@p" & i, Values(i))
        Next
        Dim Table As New DataTable
        Try
            Table.Load(Command.ExecuteReader())
        Finally
            ' This runs even when the query throws. The connection is closed only under
            ' AlwaysClose and only outside a transaction, so an open transaction is never cut off
            ' by a permission check.
            If Cnn.ConnectionKeepType = EasyDBConnection.ConnectionKeepTypeEnum.AlwaysClose AndAlso Not Cnn.TransBegined Then Cnn.Close()
        End Try
        Return Table
    End Function
#End Region

#Region " 权限检查 "
    Public Function CheckIsAdministrator(ByVal Cnn As EasyDBConnection, ByVal UserID As Integer, ByVal Prompt As Boolean) As Boolean
        If Cnn Is Nothing Then Cnn = m_Cnn
        ' UserID 0 stands for the logged-in user, here and in CheckEnabled.
        If UserID = 0 Then UserID = m_LoginUserID
        ' count(*) always yields one row, so any count above 0 means the user is in the
        ' administrator group.
        If Val(IsNullValue(GetValue(Cnn, "Select count(*) from t_UserGroupRelation Where FUserGroupID=@p0 And FUserID=@p1", AdministratorGroupID, UserID))) > 0 Then Return True
        If Prompt Then MsgBox(GetLanguageText("User.StringFolder.NotAdministrator", "只有系统管理员才能执行此操作！"), MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
        Return False
    End Function

    Public Function CheckEnabled(ByVal PowerString As Object, ByVal UserID As Integer) As Boolean
        Return CheckEnabled(m_Cnn, PowerString, UserID)
    End Function
    Public Function CheckEnabled(ByVal Cnn As EasyDBConnection, ByVal PowerString As Object, ByVal UserID As Integer) As Boolean
        If Cnn Is Nothing Then Cnn = m_Cnn
        If UserID = 0 Then UserID = m_LoginUserID
        ' Administrators pass before any list is read. The remaining tests run for the user
        ' himself and for each user who currently entrusts rights to him.
        If CheckIsAdministrator(Cnn, UserID, False) Then Return True
        For Each ID As Integer In EntrustingUsers(Cnn, UserID)
            ' Any one test passing is enough. The ID <> UserID test skips the user's own
            ' administrator status, which was already checked. Example: B entrusts rights to A for
            ' this week and the list is "5;" with B = 5. Then A is allowed, although A is in
            ' neither the user nor the group part.
            If IDIsInList(PowerString, ID, 1) OrElse GroupIdIsInList(PowerString, ID, Cnn) OrElse (ID <> UserID AndAlso CheckIsAdministrator(Cnn, ID, False)) Then Return True
        Next
        Return False
    End Function

    '用户本人和当前委托给他的用户
    Private Function EntrustingUsers(ByVal Cnn As EasyDBConnection, ByVal UserID As Integer) As List(Of Integer)
        Dim Users As New List(Of Integer)
        Users.Add(UserID)
        ' Without the t_UserEntrust table, only the user's own ID is checked.
        If Cnn.TableExists("t_UserEntrust") Then
            ' BETWEEN includes both ends, and getdate() is the database server's clock. An entrust
            ' counts only from FStartDate through FEndDate by that clock.
            For Each Row As DataRow In GetTable(Cnn, "Select FUserID from t_UserEntrust Where FEntrustUserID=@p0 And getdate() between FStartDate and FEndDate", UserID).Rows
                ' A user who entrusts rights to the same person in several overlapping periods is
                ' checked once.
                If Not Users.Contains(Row(0)) Then Users.Add(Row(0))
            Next
        End If
        Return Users
    End Function

    ''' <summary>
    ''' Checks the list found by the query (values @p0…); no row means nothing is protected. Prompt shows the refusal.
    ''' </summary>
    Private Function CheckRow(ByVal Cnn As EasyDBConnection, ByVal UserID As Integer, ByVal Prompt As Boolean, ByVal PromptText As String, ByVal SQL As String, ByVal ParamArray Values() As Object) As Boolean
        If Cnn Is Nothing Then Cnn = m_Cnn
        Dim Table As DataTable = GetTable(Cnn, SQL, Values)
        ' Only the first column of the first row is read. No row means the object is not
        ' protected, so the check passes. A protected row whose list is empty (IsNull gives '')
        ' passes only administrators and users entrusted by one.
        If Table.Rows.Count = 0 OrElse CheckEnabled(Cnn, Table.Rows(0)(0), UserID) Then Return True
        ' PromptText is shown only on refusal. CheckEnabled itself never prompts.
        If Prompt Then MsgBox(PromptText, MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
        Return False
    End Function

    Private Function NoRight() As String
        ' Localized refusal text, with a built-in default when no translation is found.
        Return GetLanguageText("User.StringFolder.NoRight", "对不起，您没有此操作的权限！")
    End Function

    '基础资料
    Public Function CheckEnabledBasicClass(ByVal Cnn As EasyDBConnection, ByVal ItemClassID As String, ByVal Operate As Operate1Enum, ByVal GroupNode As Boolean, ByVal Prompt As Boolean, ByVal UserID As Integer) As Boolean
        Dim Field As String
        ' Group nodes have their own add, edit and delete lists. LogicDelete, Check and UnCheck
        ' use one column whatever GroupNode is. Any other operation is checked against the view
        ' list. Field is always one of these fixed names before it enters the SQL.
        Select Case Operate
            Case Operate1Enum.Add : Field = IIf(GroupNode, "FGroupAddableUsers", "FAddableUsers")
            Case Operate1Enum.Edit : Field = IIf(GroupNode, "FGroupEditableUsers", "FEditableUsers")
            Case Operate1Enum.Delete : Field = IIf(GroupNode, "FGroupDelableUsers", "FDelableUsers")
            Case Operate1Enum.LogicDelete : Field = "FLogicDelableUsers"
            Case Operate1Enum.Check : Field = "FCheckableUsers"
            Case Operate1Enum.UnCheck : Field = "FUnCheckableUsers"
            Case Else : Field = "FViewableUsers"
        End Select
        Return CheckRow(Cnn, UserID, Prompt, NoRight, "Select IsNull(" & Field & ",'') from t_ItemClass Where FItemClassID=@p0 And FProtect=1", ItemClassID)
    End Function

    Public Function CheckEnabledBasicField(ByVal Cnn As EasyDBConnection, ByVal ItemClassID As String, ByVal FieldName As String, ByVal Operate As Operate2Enum, ByVal Prompt As Boolean, ByVal UserID As Integer) As Boolean
        Return CheckRow(Cnn, UserID, Prompt, NoRight, "Select IsNull(" & Operate2Field(Operate) & ",'') from t_ItemPropDesc Where FItemClassID=@p0 And FSQLColumnName=@p1 And FProtect=1", ItemClassID, FieldName)
    End Function

    Public Function CheckEnabledBasicCommand(ByVal Cnn As EasyDBConnection, ByVal ItemClassID As String, ByVal Form As Short, ByVal CommandName As String, ByVal Prompt As Boolean, ByVal UserID As Integer) As Boolean
        Return CheckRow(Cnn, UserID, Prompt, NoRight, "Select IsNull(FDoableUsers,'') from t_ItemCommand Where FItemClassID=@p0 And FForm=@p1 And FCommandName=@p2 And FProtect=1", ItemClassID, Form, CommandName)
    End Function

    Public Function CheckEnabledBasicNodeView(ByVal Cnn As EasyDBConnection, ByVal ItemClassID As String, ByVal GroupID As Integer, ByVal Prompt As Boolean, ByVal UserID As Integer) As Boolean
        If Cnn Is Nothing Then Cnn = m_Cnn
        Dim Row As DataTable = GetTable(Cnn, "Select IsNull(FGroupTableName,''),IsNull(FRecordViewProtect,0) from t_ItemClass Where FItemClassID=@p0", ItemClassID)
        ' The check applies only when the class has a group table and FRecordViewProtect is
        ' nonzero. OrElse short-circuits, so the cells of an empty table are never read.
        If Row.Rows.Count = 0 OrElse Row.Rows(0)(0) = "" OrElse Val(Row.Rows(0)(1)) = 0 Then Return True
        ' The group's own row in its group table holds the list. A GroupID with no row there is
        ' allowed.
        Return CheckRow(Cnn, UserID, Prompt, NoRight, "Select IsNull(FViewableUsers,'') from " & Row.Rows(0)(0) & " Where FID=@p0", GroupID)
    End Function

    '辅助资料
    Public Function CheckEnabledAssistantClass(ByVal Cnn As EasyDBConnection, ByVal TypeID As String, ByVal Operate As Operate1Enum, ByVal Prompt As Boolean, ByVal UserID As Integer) As Boolean
        Dim Field As String
        Select Case Operate
            Case Operate1Enum.Add : Field = "FAddableUsers"
            Case Operate1Enum.Edit : Field = "FEditableUsers"
            Case Operate1Enum.Delete : Field = "FDelableUsers"
            Case Operate1Enum.LogicDelete : Field = "FLogicDelableUsers"
            Case Else : Field = "FViewableUsers"
        End Select
        Return CheckRow(Cnn, UserID, Prompt, NoRight, "Select IsNull(" & Field & ",'') from t_SubMesType Where FTypeID=@p0 And FProtect=1", TypeID)
    End Function

    '单据
    Public Function CheckEnabledBillView(ByVal Cnn As EasyDBConnection, ByVal TemplateID As String, ByVal Prompt As Boolean, ByVal UserID As Integer) As Boolean
        Return CheckRow(Cnn, UserID, Prompt, NoRight, "Select IsNull(FViewableUsers,'') from t_m_form Where FTemplateID=@p0 And FProtect=1", TemplateID)
    End Function

    Public Function CheckEnabledBillCommand(ByVal Cnn As EasyDBConnection, ByVal TemplateID As String, ByVal CommandName As String, ByVal Prompt As Boolean, ByRef ReturnPromptMessage As String, ByVal UserID As Integer) As Boolean
        ' The command row and the button row must both allow. A missing row on either side counts
        ' as allowed. Prompts are off inside CheckRow, so the refusal is shown once, below.
        Dim Enabled As Boolean = CheckRow(Cnn, UserID, False, "", "Select IsNull(FDoableUsers,'') from t_m_Command Where FTemplateID=@p0 And FCommandName=@p1 And FProtect=1", TemplateID, CommandName) _
            AndAlso CheckRow(Cnn, UserID, False, "", "Select IsNull(FDoableUsers,'') from t_m_ctl_button Where FTemplateID=@p0 And FCommandName=@p1 And FProtect=1", TemplateID, CommandName)
        ' ReturnPromptMessage is set only on refusal; on success the caller's value is left as it
        ' was.
        If Not Enabled Then
            ReturnPromptMessage = NoRight()
            If Prompt Then MsgBox(ReturnPromptMessage, MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
        End If
        Return Enabled
    End Function

    Public Function CheckEnabledBillBaseField(ByVal Cnn As EasyDBConnection, ByVal TemplateID As String, ByVal FieldName As String, ByVal Operate As Operate2Enum, ByVal Prompt As Boolean, ByVal UserID As Integer) As Boolean
        ' The field is checked both as a base control and as an image control. When the first
        ' refuses, AndAlso skips the second, so Prompt shows at most one message.
        Return CheckRow(Cnn, UserID, Prompt, NoRight, "Select IsNull(" & Operate2Field(Operate) & ",'') from t_m_ctl_base Where FTemplateID=@p0 And FFieldName=@p1 And FProtect=1", TemplateID, FieldName) _
            AndAlso CheckRow(Cnn, UserID, Prompt, NoRight, "Select IsNull(" & Operate2Field(Operate) & ",'') from t_m_ctl_image Where FTemplateID=@p0 And FFieldName=@p1 And FProtect=1", TemplateID, FieldName)
    End Function

    Public Function CheckEnabledBillDetail(ByVal Cnn As EasyDBConnection, ByVal TemplateID As String, ByVal GridID As Integer, ByVal Operate As Operate2Enum, ByVal Prompt As Boolean, ByVal UserID As Integer) As Boolean
        ' These overloads find the grid either by its GridID or by the detail table it updates
        ' (FUpdateTableName).
        Return CheckRow(Cnn, UserID, Prompt, NoRight, "Select IsNull(" & Operate2Field(Operate) & ",'') from t_m_ctl_grid Where FTemplateID=@p0 And FGridID=@p1 And FProtect=1", TemplateID, GridID)
    End Function
    Public Function CheckEnabledBillDetail(ByVal Cnn As EasyDBConnection, ByVal TemplateID As String, ByVal DetailTableName As String, ByVal Operate As Operate2Enum, ByVal Prompt As Boolean, ByVal UserID As Integer) As Boolean
        Return CheckRow(Cnn, UserID, Prompt, NoRight, "Select IsNull(" & Operate2Field(Operate) & ",'') from t_m_ctl_grid Where FTemplateID=@p0 And FUpdateTableName=@p1 And FProtect=1", TemplateID, DetailTableName)
    End Function

    Public Function CheckEnabledBillDetailField(ByVal Cnn As EasyDBConnection, ByVal TemplateID As String, ByVal GridID As Integer, ByVal FieldName As String, ByVal Operate As Operate2Enum, ByVal Prompt As Boolean, ByVal UserID As Integer) As Boolean
        Return CheckRow(Cnn, UserID, Prompt, NoRight, "Select IsNull(" & Operate2Field(Operate) & ",'') from t_m_ctl_gridcol Where FTemplateID=@p0 And FGridID=@p1 And FFieldName=@p2 And FProtect=1", TemplateID, GridID, FieldName)
    End Function
    Public Function CheckEnabledBillDetailField(ByVal Cnn As EasyDBConnection, ByVal TemplateID As String, ByVal DetailTableName As String, ByVal FieldName As String, ByVal Operate As Operate2Enum, ByVal Prompt As Boolean, ByVal UserID As Integer) As Boolean
        ' The join finds the grid by its update table. The protection flag is the column's own,
        ' c.FProtect.
        Return CheckRow(Cnn, UserID, Prompt, NoRight, "Select IsNull(c." & Operate2Field(Operate) & ",'') from t_m_ctl_gridcol c inner join t_m_ctl_grid g on c.FTemplateID=g.FTemplateID And c.FGridID=g.FGridID Where c.FTemplateID=@p0 And g.FUpdateTableName=@p1 And c.FFieldName=@p2 And c.FProtect=1", TemplateID, DetailTableName, FieldName)
    End Function

    Private Function Operate2Field(ByVal Operate As Operate2Enum) As String
        ' Only Edit uses the edit list; every other Operate2Enum value is checked against the view
        ' list.
        Return IIf(Operate = Operate2Enum.Edit, "FEditableUsers", "FViewableUsers")
    End Function

    '报表
    Public Function CheckEnabledReport(ByVal Cnn As EasyDBConnection, ByVal ReportID As String, ByVal Prompt As Boolean, ByVal UserID As Integer) As Boolean
        Return CheckRow(Cnn, UserID, Prompt, NoRight, "Select IsNull(FViewableUsers,'') from t_r_main Where FReportID=@p0 And FProtect=1", ReportID)
    End Function

    '自定义的独立功能
    Public Function CheckEnabledExtend(ByVal Cnn As EasyDBConnection, ByVal FunctionID As String, ByVal Prompt As Boolean, ByVal UserID As Integer) As Boolean
        ' This check is keyed on FIsFunction = 1 rather than FProtect. A code with no such row is
        ' allowed.
        Return CheckRow(Cnn, UserID, Prompt, NoRight, "Select IsNull(FAbleUsers,'') from t_CustomFunctions Where FCode=@p0 And FIsFunction=1", FunctionID)
    End Function
#End Region

#Region " 用户选择、权限委托、帮助 "
    '选择用户，返回选中用户的 ID
    Public Function SelUser(ByVal MultiSelect As Boolean, ByVal SelUserID As Integer) As ArrayList
        Dim Result As New ArrayList
        Using frm As New Form, lst As New CheckedListBox, btnOK As New Button, btnCancel As New Button
            frm.Text = GetLanguageText("User.SelUser", "选择用户")
            frm.StartPosition = FormStartPosition.CenterParent
            frm.ClientSize = New Size(300, 360)
            lst.SetBounds(8, 8, 284, 310)
            lst.CheckOnClick = True
            btnOK.SetBounds(126, 326, 80, 25) : btnOK.Text = "确定(&O)" : btnOK.DialogResult = DialogResult.OK
            btnCancel.SetBounds(212, 326, 80, 25) : btnCancel.Text = "取消(&C)" : btnCancel.DialogResult = DialogResult.Cancel
            frm.Controls.AddRange(New Control() {lst, btnOK, btnCancel})
            frm.AcceptButton = btnOK : frm.CancelButton = btnCancel
            ' IDs runs parallel to the list items, so a checked index maps straight back to its
            ' user ID.
            Dim IDs As New List(Of Integer)
            For Each Row As DataRow In m_Cnn.GetDataTable("Select a.FID,a.FUserName,IsNull(e.FName,'') as FEmpName from t_User a left outer join t_Employee e on a.FEmpID=e.FID Where a.FDisabled=0 Order by a.FID").Rows
                IDs.Add(Row("FID"))
                ' The item text is "user name [employee name]", with the bracket left out when no
                ' employee is linked. The item whose FID equals SelUserID starts checked.
                lst.Items.Add(Row("FUserName") & IIf(Row("FEmpName") <> "", " [" & Row("FEmpName") & "]", ""), Row("FID") = SelUserID)
            Next
            If Not MultiSelect Then
                ' In single-select mode, checking an item unchecks all others. Each SetItemChecked
                ' raises ItemCheck again with Unchecked, and the handler ignores that.
                AddHandler lst.ItemCheck, Sub(s As Object, e As ItemCheckEventArgs)
                                              If e.NewValue = CheckState.Checked Then
                                                  For i As Integer = 0 To lst.Items.Count - 1
                                                      If i <> e.Index Then lst.SetItemChecked(i, False)
                                                  Next
                                              End If
                                          End Sub
            End If
            ' Cancel, or closing the dialog, returns an empty list.
            If frm.ShowDialog() = DialogResult.OK Then
                For Each i As Integer In lst.CheckedIndices
                    Result.Add(IDs(i))
                Next
            End If
        End Using
        Return Result
    End Function

    '权限委托管理
    Public Sub UserEntrustMgr()
        Dim frm As New frmUserEntrustMgr
        frm.ShowDialog()
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' Opens the help page of a system, form and topic: the file "系统-窗体-主题.htm" (the parts that are given) in the
    ''' Help folder beside the program, else the first page found for the system. The forms' help commands raise
    ''' OnHelpClick before they call it; a handler of OnHelpClick may call it in turn.
    ''' </summary>
    Public Sub Help(ByVal Owner As Form, ByVal SystemName As String, ByVal FormName As String, ByVal TopicName As String, ByVal TopicText As String)
        Dim Dir As String = m_AppPath & "\Help\"
        Dim Names As New List(Of String)
        For Each s As String In New String() {SystemName, FormName, TopicName}
            If s <> "" Then Names.Add(s)
        Next
        ' Only the names that are given are joined with "-". Example: system "Acct", form "Bill"
        ' and no topic give Help\Acct-Bill.htm.
        Dim FileName As String = Dir & Join(Names.ToArray(), "-") & ".htm"
        ' The folder test keeps GetFiles from throwing on a missing Help folder. The fallback
        ' takes the first file GetFiles returns whose name starts with the system name.
        If Not IO.File.Exists(FileName) AndAlso IO.Directory.Exists(Dir) Then
            Dim Found() As String = IO.Directory.GetFiles(Dir, SystemName & "*.htm")
            If Found.Length > 0 Then FileName = Found(0)
        End If
        If IO.File.Exists(FileName) Then
            Try
                ' The page opens in whatever program the shell associates with .htm files. A
                ' failure to start is reported, not thrown.
                Process.Start(FileName)
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
            End Try
        Else
            ' The message names the path last tried and adds TopicText on a new line when it is
            ' given.
            MsgBox(GetLanguageText("User.StringFolder.NoHelp", "没有找到帮助文件：") & FileName & IIf(TopicText <> "", vbCrLf & TopicText, ""), MsgBoxStyle.Information, GetLanguageText("MsgBoxTitle", "提示"))
        End If
    End Sub
#End Region

End Module
