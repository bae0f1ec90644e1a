''' <summary>
''' Dialog that adds or edits one row of t_UserEntrust, where the logged-in user entrusts another
''' active user for a date range. Edit mode is on when Grid is set before the form loads. Load then
''' fills the controls from Grid's current row, and OK uses that row's old FEntrustUserID,
''' FStartDate and FEndDate to find the record to change. On OK the form checks the input, rejects
''' duplicates, writes an operation log, runs the insert or update, and closes with DialogResult.OK.
''' Cancel closes without saving.
''' </summary>
Friend Class frmUserEntrustEdit
    Friend Grid As EasyGrid

    Private Sub frmUserEntrustEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If LanguageName <> DefaultLanguageName Then
            SetFormLanguage("User.frmUserEntrustMgr", LanguageName, Me)
        End If
        SetSkin(Me, ModSkin.Skin)

        cmbUser.Connection = m_Cnn
        ' The pick list leaves out the logged-in user and disabled users, so a user cannot entrust
        ' to themselves here.
        cmbUser.SourceString = "Select a.FID,a.FUserName,e.FName as FEmpName from t_User a left outer join t_Employee e on a.FEmpID=e.FID Where a.FID<>" & m_LoginUserID & " And a.FDisabled=0 Order by a.FID"

        If Grid Is Nothing Then
            MyBase.Text &= "—" & GetLanguageText("User.frmUserProperty.New", "新增")
            C1DateEdit1.Value = GetServerDate()
            ' A new record defaults to a one-month range from the server date, for example a start
            ' of 15 March gives an end of 15 April.
            C1DateEdit2.Value = CDate(C1DateEdit1.Value).AddMonths(1)
        Else
            MyBase.Text &= "—" & GetLanguageText("User.frmUserProperty.Edit", "修改")
            cmbUser.Value(True) = Grid.Item(, "FEntrustUserID", , True)
            C1DateEdit1.Value = Grid.Item(, "FStartDate", , True)
            C1DateEdit2.Value = Grid.Item(, "FEndDate", , True)
            txtComment.Text = Grid.Item(, "FComment", , True)
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' A value of 0 means no user has been chosen.
        If cmbUser.Value(True) = 0 Then
            MsgBox("请指定用户！", MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
            cmbUser.Focus()
            Exit Sub
        End If
        ' The range check runs only when both values are dates, and equal start and end dates
        ' pass.
        If IsDate(C1DateEdit1.Value) AndAlso IsDate(C1DateEdit2.Value) AndAlso CDate(C1DateEdit2.Value) < CDate(C1DateEdit1.Value) Then
            MsgBox("结束日期不能早于开始日期！", MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
            C1DateEdit2.Focus()
            Exit Sub
        End If

        Dim strUserName As String
        Dim strSQL As String
        If Grid Is Nothing Then
            ' A duplicate is a row with the same owner, delegate and exact start and end
            ' timestamps. Overlapping ranges are not checked.
            strSQL = "Select count(*) from t_UserEntrust Where FUserID=" & m_LoginUserID & " And FEntrustUserID=" & cmbUser.Value(True) _
            & " And FStartDate='" & Format(C1DateEdit1.Value, "yyyy-MM-dd HH:mm:ss") & "' And FEndDate='" & Format(C1DateEdit2.Value, "yyyy-MM-dd HH:mm:ss") & "'"
        Else
            ' The Not (...) clause excludes the row being edited, matched by its old key, so
            ' saving unchanged values is not counted as a duplicate.
            strSQL = "Select count(*) from t_UserEntrust Where FUserID=" & m_LoginUserID & " And FEntrustUserID=" & cmbUser.Value(True) _
            & " And FStartDate='" & Format(C1DateEdit1.Value, "yyyy-MM-dd HH:mm:ss") & "' And FEndDate='" & Format(C1DateEdit2.Value, "yyyy-MM-dd HH:mm:ss") _
            & "' And Not (FEntrustUserID=" & Grid.Item(, "FEntrustUserID", , True) _
            & " And FStartDate='" & Format(Grid.Item(, "FStartDate", , True), "yyyy-MM-dd HH:mm:ss") _
            & "' And FEndDate='" & Format(Grid.Item(, "FEndDate", , True), "yyyy-MM-dd HH:mm:ss") & "')"
        End If
        If m_Cnn.GetSingleValue(strSQL) > 0 Then
            MsgBox("该委托记录已经存在！", MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        Else
            ' The display name used in the log is the user name, followed by the employee name in
            ' brackets when one is linked, for example "u1 [Emp1]".
            strUserName = cmbUser.Field("FUserName") & _
            IIf(IsNullValue(cmbUser.Field("FEmpName")) <> "", " [" & cmbUser.Field("FEmpName") & "]", "")
        End If

        If Grid Is Nothing Then
            strSQL = "Insert Into t_UserEntrust(FUserID,FEntrustUserID,FSetDate,FStartDate,FEndDate,FComment)Values(" & m_LoginUserID & ","
            strSQL &= cmbUser.Value(True) & ",getdate(),'" & Format(C1DateEdit1.Value, "yyyy-MM-dd HH:mm:ss") _
                & "','" & Format(C1DateEdit2.Value, "yyyy-MM-dd HH:mm:ss") & "','" & EasyFC.SQLEncode(txtComment.Text) & "')"
            WriteOperateLog("新增委托记录，委托给用户：" & strUserName & "，设置日期：" & GetServerDate() & "，委托时间从" & C1DateEdit1.Value & "到" & C1DateEdit2.Value & "。", 0, Nothing)
        Else
            ' The key fields may themselves change, so the WHERE clause finds the row by the login
            ' user plus the old delegate and dates taken from Grid.
            strSQL = "Update t_UserEntrust set FSetDate=getdate(),FEntrustUserID=" & cmbUser.Value(True) & ",FStartDate='" & Format(C1DateEdit1.Value, "yyyy-MM-dd HH:mm:ss") _
            & "',FEndDate='" & Format(C1DateEdit2.Value, "yyyy-MM-dd HH:mm:ss") & "',FComment='" & EasyFC.SQLEncode(txtComment.Text) & "' Where FUserID=" & m_LoginUserID _
                & " And FEntrustUserID=" & Grid.Item(, "FEntrustUserID", , True) _
                & " And FStartDate='" & Format(Grid.Item(, "FStartDate", , True), "yyyy-MM-dd HH:mm:ss") _
                & "' And FEndDate='" & Format(Grid.Item(, "FEndDate", , True), "yyyy-MM-dd HH:mm:ss") & "'"
            WriteOperateLog("修改委托记录，委托给用户：" & strUserName & "，设置日期：" & GetServerDate() & "，委托时间从" & C1DateEdit1.Value & "到" & C1DateEdit2.Value _
                            & "。原委托用户：" & Grid.Item(, "FEntrustUserName", , True) & "，原设置时间：" & Grid.Item(, "FSetDate", , True) _
                            & "，原委托时间从" & Grid.Item(, "FStartDate", , True) & "到" & Grid.Item(, "FEndDate", , True), 0, Nothing)
        End If
        ' Only one statement runs here: the insert or the update built above.
        m_Cnn.Execute(strSQL)

        ' Setting DialogResult.OK lets the caller tell a save apart from Cancel, which closes
        ' without setting it.
        MyBase.DialogResult = DialogResult.OK
        MyBase.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        MyBase.Close()
    End Sub
End Class
