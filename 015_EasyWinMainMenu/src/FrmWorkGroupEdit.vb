' Adds or edits one row of t_menu_tvw_user_group for the current user and the class in FClass,
' keeping a tree through FParentID and a prefix-based FNodeKey. The caller sets FClass, EditMode
' and either FItemID (edit) or FParentID (add) before the form loads. Load reads the record and
' its parent's code and key into the private fields. btnOk_Click validates any newly chosen
' parent, gets codes from EasyUser.GetDBKey and writes inside one transaction. When an edited
' group's parent changes, UpdateNodeKey re-keys that group and its whole subtree so each key still
' starts with its parent's key.
Imports VB = Microsoft.VisualBasic

Friend Class frmWorkGroupEdit
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' FID of the parent group, 0 for top level; in edit mode Load overwrites it with the stored
    ''' value.
    ''' </summary>
    Public FParentID As Integer
    ''' <summary>
    ''' FID of the group being edited; in add mode btnOk_Click fills it with a freshly generated
    ''' FID.
    ''' </summary>
    Public FItemID As Integer
    Public EditMode As EasyUser.DBKeyAddOrEdit

    Private FParentNodeKey As String    '上级组节点代码
    Private FParentCode As String       '上级组代码
    ''' <summary>
    ''' Snapshot taken at the end of Load so btnOk_Click can tell whether the user picked a
    ''' different parent.
    ''' </summary>
    Private FOldParentCode As String    '原上级组代码
    Private FNodeKey As String          '本组节点代码
    Friend FClass As Integer    '分类 1，工作组 2，报表组
    Private mEasyFc As New EasyFC
    ''' <summary>
    ''' Every query and insert on this form filters or stamps rows with this user.
    ''' </summary>
    Friend UserID As Integer = ModMainMenu.UserID

    '更新指定ID的组及其下级组的节点代码
    Private Function UpdateNodeKey(ByVal ItemID As Long, ByVal FNewParentNodeKey As String) As Boolean

        Dim FTempSQL As String
        Dim FNewParentKey As String
        Dim DT As New DataTable
        Dim RowIndex As Integer

        FNewParentKey = EasyUser.GetDBKey("t_menu_tvw_user_group", "FNodeKey", Win.EasyUser.DBKeyDataType.String, _
            "自动", "###", FNewParentNodeKey, False, True, _
            Win.EasyUser.DBKeyAddOrEdit.Add, _
            , "FClass=" & FClass, "000", "此代码已使用！")

        If FNewParentKey = "" Then Exit Function

        ' Children are queried after this update, and the new key is passed down to them as their
        ' parent key, so the prefix chain stays intact at every depth.
        FTempSQL = "Update t_menu_tvw_user_group Set FNodeKey='" & FNewParentKey & "' Where FID=" & ItemID
        Cnn.Execute(FTempSQL)

        FTempSQL = "Select FID,FNodeKey from t_menu_tvw_user_group where FParentID=" & ItemID
        DT = Cnn.GetDataTable(FTempSQL)

        For RowIndex = 0 To DT.Rows.Count - 1
            ' A failure at any depth propagates up as False and stops the remaining siblings.
            If UpdateNodeKey(CLng(DT.Rows.Item(RowIndex).Item("FID")), FNewParentKey) = False Then
                DT.Dispose()
                DT = Nothing
                Exit Function
            End If
        Next

        DT.Dispose()
        DT = Nothing

        UpdateNodeKey = True

    End Function

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Me.Close()

    End Sub

    Private Sub txtCode_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCode.LostFocus

        ' An emptied code field falls back to the same placeholder Load uses for new groups, so
        ' the empty-code check in btnOk_Click is not hit after focus leaves.
        If Trim(txtCode.Text) = "" Then txtCode.Text = "自动"

    End Sub

    Private Sub frmWorkGroupEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim DR As DataRow

        EasyUser.SetFormLanguage("MainWin.EasyMenu.frmWorkGroupEdit", Me)
        EasyUser.SetSkin(Me)

        txtParentCode.Connection = Cnn
        ' The parent lookup offers only groups of this user and class, ordered by code.
        txtParentCode.SourceString = "Select FID,FCode,FName from t_menu_tvw_user_group" & _
                " Where FUserID=" & UserID & _
                " And FClass=" & FClass & _
                " Order by FCode"

        If EditMode = Win.EasyUser.DBKeyAddOrEdit.Add Then

            Me.Text = IIf(FClass = 1, _
            EasyUser.GetLanguageText("MainWin.EasyMenu.frmWorkGroupEdit.Text1", "工作组--新增"), _
            EasyUser.GetLanguageText("MainWin.EasyMenu.frmWorkGroupEdit.Text2", "报表组--新增"))
            txtCode.Text = "自动"

        Else

            ' If no row matches, the fields stay blank and FNodeKey stays Nothing.
            DR = Cnn.GetSingleRow("Select FParentID,FID,FCode,FName,FNodeKey From t_menu_tvw_user_group Where FID=" & FItemID)

            If Not DR Is Nothing Then

                FParentID = DR.Item("Fparentid")
                txtCode.Text = DR.Item("FCode")
                txtName.Text = DR.Item("FName")
                ' Concatenating with "" turns a database null into an empty string before Trim.
                FNodeKey = Trim(DR.Item("FNodeKey") & "")

            End If

            Me.Text = IIf(FClass = 1, _
            EasyUser.GetLanguageText("MainWin.EasyMenu.frmWorkGroupEdit.Text3", "工作组--修改"), _
            EasyUser.GetLanguageText("MainWin.EasyMenu.frmWorkGroupEdit.Text4", "报表组--修改"))

        End If

        ' Runs in both modes: the parent's key becomes the prefix for keys generated in
        ' btnOk_Click.
        If FParentID > 0 Then
            DR = Cnn.GetSingleRow("Select FCode,FNodeKey From t_menu_tvw_user_group Where FID=" & FParentID)
            If Not DR Is Nothing Then

                FParentCode = Trim(DR.Item("FCode"))
                FParentNodeKey = Trim(DR.Item("FNodeKey"))

            End If
        Else

            FParentCode = ""
            FParentNodeKey = ""

        End If

        txtParentCode.Text = FParentCode
        FOldParentCode = FParentCode

        txtCode.SelectAll()

    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim TempNewCode As String
        Dim TempNewNodeKey As String
        Dim DR As DataRow

        If VB.Trim(txtCode.Text) = "" Then
            VB.MsgBox(EasyUser.GetLanguageText("MainWin.EasyMenu.frmWorkGroupEdit.Prompt1", "请输入组代码！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            txtCode.Focus()
            Exit Sub
        End If

        If VB.Trim(txtName.Text) = "" Then
            VB.MsgBox(EasyUser.GetLanguageText("MainWin.EasyMenu.frmWorkGroupEdit.Prompt2", "请输入组名称！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            txtName.Focus()
            Exit Sub
        End If


        '检查上级组代码
        If VB.LCase(FOldParentCode) <> VB.LCase(Trim(txtParentCode.Text)) Then

            If Trim(txtParentCode.Text) <> "" Then

                DR = Cnn.GetSingleRow("Select FID,FNodeKey From t_menu_tvw_user_group" & _
                " Where FCode='" & EasyFC.SQLEncode(Trim(txtParentCode.Field("FCode"))) & _
                "' And FClass=" & FClass & _
                " And FUserID=" & UserID)
                If DR Is Nothing Then
                    VB.MsgBox(EasyUser.GetLanguageText("MainWin.EasyMenu.frmWorkGroupEdit.Prompt3", "指定上级组不存在，请仔细检查！"), MsgBoxStyle.Exclamation _
                        , EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                    txtParentCode.Focus()
                    Exit Sub
                End If

                ' A descendant's node key starts with this group's key, so it cannot be the parent either.
                If VB.LCase(Trim(txtParentCode.Field("FCode"))) = VB.LCase(Trim(txtCode.Text)) OrElse _
                    (FNodeKey <> "" AndAlso Trim(DR.Item("FNodeKey")).StartsWith(FNodeKey)) Then
                    VB.MsgBox(EasyUser.GetLanguageText("MainWin.EasyMenu.frmWorkGroupEdit.Prompt4", "不能将自身设为上级组！"), MsgBoxStyle.Exclamation _
                        , EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                    Exit Sub
                End If

                FParentID = DR.Item("FID")
                FParentCode = Trim(txtParentCode.Text)
                FParentNodeKey = Trim(DR.Item("FNodeKey"))

            Else

                ' Clearing the parent text makes the group top level.
                FParentID = 0
                FParentCode = ""
                FParentNodeKey = ""

            End If

        End If

        If EditMode = Win.EasyUser.DBKeyAddOrEdit.Add Then

            ' In add mode both the code and the node key are generated relative to the parent,
            ' with uniqueness limited to this class and user.
            TempNewCode = EasyUser.GetDBKey("t_menu_tvw_user_group", "FCode", Win.EasyUser.DBKeyDataType.String, _
                txtCode.Text, "##", FParentCode, , , Win.EasyUser.DBKeyAddOrEdit.Add, , "FClass=" & FClass & _
                " And FUserID=" & Me.UserID, _
                "00", "此代码已使用！")

            TempNewNodeKey = EasyUser.GetDBKey("t_menu_tvw_user_group", "FNodeKey", Win.EasyUser.DBKeyDataType.String, _
                "自动", "###", FParentNodeKey, , , Win.EasyUser.DBKeyAddOrEdit.Add, , "FClass=" & FClass & _
                " And FUserID=" & Me.UserID, _
                "000", "此代码已使用！")

        Else

            ' In edit mode only the code is regenerated, and the own row is excluded so an
            ' unchanged code does not collide with itself; node keys are left to UpdateNodeKey.
            TempNewCode = EasyUser.GetDBKey("t_menu_tvw_user_group", "FCode", Win.EasyUser.DBKeyDataType.String, _
                Me.txtCode.Text, "##", FParentCode, , , Win.EasyUser.DBKeyAddOrEdit.Edit, , _
                "FClass=" & FClass & _
                " And FUserID=" & Me.UserID & " And FID<>" & FItemID, _
                "00", "此代码已使用！")

        End If

        ' An empty result is treated as failure and nothing is written.
        If TempNewCode = "" Then
            txtCode.Focus()
            Exit Sub
        End If

        If Me.EditMode = Win.EasyUser.DBKeyAddOrEdit.Add Then

            ' The new FID is obtained before the transaction starts; a zero value aborts the save.
            FItemID = VB.Val(EasyUser.GetDBKey("t_menu_tvw_user_group", "FID", Win.EasyUser.DBKeyDataType.Numeric, "自动", _
            "", "", False, True, Win.EasyUser.DBKeyAddOrEdit.Add, "", "", "", "此代码已使用！"))
            If FItemID = 0 Then Exit Sub

        End If

        ' The transaction covers the insert or update plus any subtree re-keying, so a partial
        ' re-key is undone.
        Cnn.BeginTrans()
        Try

            If Me.EditMode = Win.EasyUser.DBKeyAddOrEdit.Add Then
                Cnn.Execute("INSERT INTO t_menu_tvw_user_group (FID,FUserID,FClass,FCode,FName,FParentID,FNodeKey) " & _
                " VALUES (" & Me.FItemID & "," & Me.UserID & "," & FClass & "," & _
                " '" & EasyFC.SQLEncode(TempNewCode) & "'," & _
                " '" & EasyFC.SQLEncode(txtName.Text) & "', " & Me.FParentID & ",'" & TempNewNodeKey & "')")

            Else

                Cnn.Execute("Update t_menu_tvw_user_group set" & _
                " FParentID=" & Me.FParentID & _
                ",FCode='" & EasyFC.SQLEncode(TempNewCode) & "'" & _
                ",FName='" & EasyFC.SQLEncode(txtName.Text) & "'" & _
                " where FID=" & Me.FItemID)

                ' Node keys are rewritten only when the parent text differs from the snapshot
                ' taken in Load.
                If FOldParentCode <> Trim(txtParentCode.Text) Then

                    ' The transaction is rolled back and the form stays open for another attempt.
                    If UpdateNodeKey(FItemID, FParentNodeKey) = False Then
                        Cnn.RollbackTrans()
                        Exit Sub
                    End If

                End If

            End If

            Cnn.CommitTrans()
            ' The caller sees OK only after a successful commit.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()

        Catch ex As Exception
            ' Any exception rolls back all changes and the form stays open.
            Cnn.RollbackTrans()
            VB.MsgBox(Err.Description, MsgBoxStyle.Exclamation)
        End Try

    End Sub

    Private Sub frmWorkGroupEdit_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        ' Enter moves focus to the next tab stop, wrapping around at the end.
        If e.KeyCode = Keys.Enter Then
            Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
        End If
    End Sub

End Class
