Option Explicit On 

Imports Easy.Win
Imports Easy.Win.EasyFC

''' <summary>
''' Edits the code, name, comment and parent of one t_r_sql_para row, identified by QueryID and
''' QueryType, which the caller sets before showing the form; if frmDesigner is set, it is handled
''' as a frmReportParameter and updated to match the saved values.
''' </summary>
Public Class frmReportParameterEdit
    Friend QueryID As String
    Friend QueryType As Integer
    Friend frmDesigner
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim SQL As String
        Dim X As Integer
        Dim XRowState, XColState As EasyGrid.ModifiedStateEnum
        ' Checks run in this order: empty code, forbidden characters, empty name, uniqueness. Each
        ' failure focuses the offending box and returns before any database write.
        If Trim(txtQueryID.Text) = "" Then
            MsgBox("代码不能空！", MsgBoxStyle.Information, "提示")
            txtQueryID.Focus()
            Exit Sub
        End If
        ' Spaces are searched after Trim, so only inner spaces are rejected; leading or trailing
        ' blanks pass and are trimmed on save.
        If InStr(txtQueryID.Text, "'") > 0 Or InStr(txtQueryID.Text, """") > 0 Or InStr(Trim(txtQueryID.Text), " ") > 0 Then
            MsgBox("代码中不能有空格、引号之类字符！", MsgBoxStyle.Exclamation, "提示")
            txtQueryID.Focus()
            Exit Sub
        End If
        If Trim(txtQueryName.Text) = "" Then
            MsgBox("名称不能空！", MsgBoxStyle.Information, "提示")
            txtQueryName.Focus()
            Exit Sub
        End If
        ' The check runs in Edit mode and excludes the row's old QueryID within the same
        ' QueryType, so saving with an unchanged code is not reported as a duplicate.
        If Not EasyUser.IsUnique(Cnn, "t_r_sql_para", "FQueryID", Trim(txtQueryID.Text), Easy.Win.EasyUser.DBKeyAddOrEdit.Edit, "", "FQueryType=" & QueryType & " And FQueryID<>'" & SQLEncode(QueryID) & "'", "代码已经存在，请改用其他代码！", Easy.Win.EasyUser.DBKeyDataType.String) Then
            txtQueryID.Focus()
            Exit Sub
        End If
        ' Both updates share one transaction, so the parameter row and its field rows are
        ' committed or rolled back together.
        Cnn.BeginTrans()
        Try '更新相应数据
            SQL = "Update t_r_sql_para set FParentID=" & txtParentCode.Value(True) & ",FQueryID='" & Trim(txtQueryID.Text) & "',FQueryName='" & SQLEncode(Trim(txtQueryName.Text)) & "',FComment='" & SQLEncode(Trim(txtComment.Text)) & "',FModiDate=getdate() " & _
                "Where FQueryID='" & SQLEncode(QueryID) & "' And FQueryType=" & QueryType
            Cnn.Execute(SQL)
            ' The comparison ignores case, so changing only the letter case of the code does not
            ' rewrite the child rows.
            If LCase(Trim(txtQueryID.Text)) <> LCase(Trim(QueryID)) Then '代码改变，更新子表
                Cnn.Execute("Update t_r_sql_para_field set FQueryID='" & Trim(txtQueryID.Text) & "' Where FQueryID='" & SQLEncode(QueryID) & "' And FQueryType=" & QueryType)
            End If
            Cnn.CommitTrans() '有错误会抛出异常
        Catch ex As Exception
            Cnn.RollbackTrans()
            MsgBox("更新出错，错误信息：" & ex.Message, MsgBoxStyle.Exclamation)
            Exit Sub
        End Try
        If Not (frmDesigner Is Nothing) Then
            frmDesigner.QueryID = Trim(txtQueryID.Text)
            frmDesigner.QueryName = Trim(txtQueryName.Text)
            Select Case QueryType
                Case 1
                    ' A trailing "*" is added while the designer has unsaved edits; for types 3
                    ' and 4 the bracketed name is looked up by the old QueryID.
                    frmDesigner.Text = "查询参数表-" & Trim(txtQueryID.Text) & "-" & Trim(txtQueryName.Text) & "(自定义)" & IIf(frmDesigner.Edited, "*", "")
                Case 3
                    frmDesigner.Text = "查询参数表-" & Trim(txtQueryID.Text) & "-" & Trim(txtQueryName.Text) & "(基础资料-" & Cnn.GetSingleValue("Select FName from t_ItemClass Where FItemClassID='" & SQLEncode(QueryID) & "'") & ")" & IIf(frmDesigner.Edited, "*", "")
                Case 4
                    frmDesigner.Text = "查询参数表-" & Trim(txtQueryID.Text) & "-" & Trim(txtQueryName.Text) & "(单据主表-" & Cnn.GetSingleValue("Select FTemplateName from t_m_form Where FTemplateID='" & SQLEncode(QueryID) & "'") & ")" & IIf(frmDesigner.Edited, "*", "")

            End Select
            ' The lock key has the form type-hyphen-code, for example "1-ABC", so a new code means
            ' releasing the old key and taking the new one.
            If LCase(Trim(txtQueryID.Text)) <> LCase(Trim(QueryID)) Then
                EasyUser.UnLockData("t_r_sql_para", QueryType & "-" & QueryID)
                EasyUser.LockData("t_r_sql_para", QueryType & "-" & Trim(txtQueryID.Text), Nothing)
                ' New grid rows default to the new code. Existing rows get it written with both
                ' states saved before and restored after, so the grid does not see them as
                ' modified; the database was already updated above.
                With CType(frmDesigner, frmReportParameter).GridField
                    .Cols("FQueryID").DefaultValue = Trim(txtQueryID.Text)
                    For X = 0 To .Rows.Count - 1
                        XRowState = .ItemState(X, "FQueryID", EasyGrid.BufferNameEnum.PrimaryBuffer)
                        XColState = .ItemState(X, EasyGrid.BufferNameEnum.PrimaryBuffer)
                        .Item(X, "FQueryID", EasyGrid.BufferNameEnum.PrimaryBuffer, False) = Trim(txtQueryID.Text)
                        .ItemState(X, "FQueryID", EasyGrid.BufferNameEnum.PrimaryBuffer) = XRowState
                        .ItemState(X, EasyGrid.BufferNameEnum.PrimaryBuffer) = XColState
                    Next X
                End With
            End If
        End If
        ' After closing, every other row selected in the main grid, except the current one, gets
        ' the same parent through separate updates outside the transaction.
        Me.Close()
        Dim I As Integer
        For I = 0 To MainWin.frmRoot.Grid.Rows.Count - 1
            If MainWin.frmRoot.Grid.Rows(I).Selected And I <> MainWin.frmRoot.Grid.Row Then
                Cnn.Execute("Update t_r_sql_para set FParentID=" & txtParentCode.Value(True) & " Where FQueryID='" & SQLEncode(MainWin.frmRoot.Grid.Item(I, "FQueryID", EasyGrid.BufferNameEnum.PrimaryBuffer, True) & "") & "' And FQueryType=" & QueryType)
            End If
        Next
        MainWin.frmRoot.Grid.RefreshData() '刷新数据
    End Sub
    ''' <summary>
    ''' IsNull turns a missing parent into 0. If no row matches, the boxes keep their designer
    ''' values.
    ''' </summary>
    Private Sub frmReportParameterEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtParentCode.Connection = Cnn
        Dim rowA As DataRow
        rowA = Cnn.GetSingleRow("Select IsNull(FParentID,0) as FParentID,FQueryID,FQueryName,FComment from t_r_sql_para Where FQueryID='" & SQLEncode(QueryID) & "' And FQueryType=" & QueryType)
        If Not (rowA Is Nothing) Then
            txtParentCode.Value(True) = rowA("FParentID")
            txtQueryID.Text = rowA("FQueryID")
            txtQueryName.Text = rowA("FQueryName")
            txtComment.Text = rowA("FComment")
        End If
    End Sub
End Class
