' Edits one menu command group row in t_menu_tvw_group, with every statement limited to
' FClass='UDFCmd'. The caller sets EditMode, FItemID and FParentID before the form loads. Load
' reads the row and its parent's code and node key into fields. OK validates the input, resolves a
' changed parent, asks EasyUser.GetDBKey for the code, node key and new ID, then writes inside one
' transaction. When an existing group gets a new parent, UpdateNodeKey rewrites the node keys of
' the group and its whole subtree under the new parent's key.
Imports C1.Win.C1FlexGrid
Imports System.Data.SqlClient
Imports Easy.Win.MiriBex
Imports Easy.Win.EasyUser
Imports Easy.FrmMain

''' <summary>
''' 菜单组编辑
''' </summary>
Public Class frmUDFMenuGroupEdit
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set by the caller before the form is shown. In add mode a positive value preselects the
    ''' parent; in edit mode Load overwrites it with the row's stored parent.
    ''' </summary>
    Public FParentID As Integer
    ''' <summary>
    ''' Row being edited. In add mode OK replaces it with a newly generated ID.
    ''' </summary>
    Public FItemID As Integer
    Public EditMode As DBKeyAddOrEdit
    Private FParentNodeKey As String
    Private FParentCode As String
    ''' <summary>
    ''' Parent code as loaded, which OK compares against to tell whether the user picked a different
    ''' parent.
    ''' </summary>
    Private FOldParentCode As String
    ' The edited group's own node key; its descendants' keys start with it.
    Private FNodeKey As String
    Private EasyFc As New Win.EasyFC


    ''' <summary>
    ''' Gives group ItemID a new node key generated under FNewParentNodeKey, then recurses into each
    ''' child with that new key as its parent key, so the subtree is rebased depth first. Returns
    ''' True only when every level succeeds. An empty key or a failing child leaves the default
    ''' False, and the caller then rolls back.
    ''' </summary>
    Private Function UpdateNodeKey(ByVal ItemID As Int64, ByVal FNewParentNodeKey As String) As Boolean
        Dim TempTable As New DataTable, TempNewNodeKey As String, TempSQL As String, i As Integer

        TempNewNodeKey = EasyUser.GetDBKey("t_menu_tvw_group", "FNodeKey", DBKeyDataType.String, _
                         "自动", "###", FNewParentNodeKey, False, True, _
                         DBKeyAddOrEdit.Add, "", "FClass='UDFCmd'", "000", "此代码已使用！")
        If TempNewNodeKey = "" Then Exit Function

        TempSQL = "Update t_menu_tvw_group Set FNodeKey='" & TempNewNodeKey & "' Where FClass='UDFCmd' And FID=" & ItemID
        Cnn.Execute(TempSQL)

        ' Children are found by FParentID, not by key prefix, so the walk still finds them after
        ' their parent's key has changed.
        TempSQL = "Select FID,FNodeKey from t_menu_tvw_group where FClass='UDFCmd' And FParentID=" & ItemID
        TempTable = Cnn.GetDataTable(TempSQL)
        For i = 0 To TempTable.Rows.Count - 1
            If Not UpdateNodeKey(TempTable.Rows(i)("FID"), TempNewNodeKey) Then
                TempTable.Dispose()
                TempTable = Nothing
                Exit Function
            End If
        Next
        TempTable.Dispose()
        TempTable = Nothing
        UpdateNodeKey = True
    End Function

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub txtCode_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCode.LostFocus
        ' A blank code falls back to the same placeholder text Load uses for new groups, and OK
        ' passes it to GetDBKey as the requested code.
        If Trim(txtCode.Text) = "" Then
            txtCode.Text = "自动"
        End If
    End Sub

    Private Sub frmUDFMenuGroupEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim TempRow As DataRow
        txtParentCode.Connection = Cnn
        txtParentCode.SourceString = "Select FID,FCode,FName from t_menu_tvw_group Where FClass='UDFCmd' Order by FCode"
        If EditMode = DBKeyAddOrEdit.Add Then
            Me.Text = "菜单命令组--新增"
            txtCode.Text = "自动"
        Else
            ' If no row is found, the text boxes stay empty and FParentID keeps the caller's
            ' value.
            TempRow = Cnn.GetSingleRow("Select FParentID,FID,FCode,FName,FNodeKey From t_menu_tvw_group Where FClass='UDFCmd' And FID=" & FItemID)
            If Not TempRow Is Nothing Then
                FParentID = TempRow("Fparentid")
                txtCode.Text = TempRow("FCode")
                txtName.Text = TempRow("FName")
                FNodeKey = Trim(TempRow("FNodeKey") & "")
            End If
            Me.Text = "菜单命令组--修改"
        End If
        ' A zero or negative parent ID means a top-level group with an empty parent code and node
        ' key.
        If FParentID > 0 Then
            TempRow = Cnn.GetSingleRow("Select FCode,FNodeKey From t_menu_tvw_group Where FClass='UDFCmd' And FID=" & FParentID)
            If Not TempRow Is Nothing Then
                FParentCode = Trim(TempRow("FCode"))
                FParentNodeKey = Trim(TempRow("FNodeKey"))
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
        Dim TempIsOK As String, TempRow As DataRow, TempParentNodeKey As String
        If Trim(txtCode.Text) = "" Then
            MsgBox("请输入组代码！", MsgBoxStyle.Exclamation, "提示")
            txtCode.Focus()
            Exit Sub
        End If
        If Trim(txtName.Text) = "" Then
            MsgBox("请输入组名称！", MsgBoxStyle.Exclamation, "提示")
            txtName.Focus()
            Exit Sub
        End If
        ' The parent is looked up again only when the entered code differs, ignoring case, from
        ' the loaded one. Otherwise FParentID and FParentNodeKey from Load are reused.
        If LCase(FOldParentCode) <> LCase(Trim(txtParentCode.Text)) Then
            If Trim(txtParentCode.Text) <> "" Then
                TempRow = Cnn.GetSingleRow("Select FID,FNodeKey From t_menu_tvw_group Where FClass='UDFCmd' And FCode='" & EasyFc.SQLEncode(Trim(txtParentCode.Field("FCode"))) & "'")
                If TempRow Is Nothing Then
                    MsgBox("指定上级组不存在，请仔细检查！", MsgBoxStyle.Exclamation, "提示")
                    txtParentCode.Focus()
                    Exit Sub
                End If
                ' Rejects the group itself or any descendant as parent. For example, with its own
                ' key 001002, a candidate keyed 001002003 starts with that key and would create a
                ' cycle. FNodeKey is empty in add mode, so only the code comparison applies there.
                If LCase(Trim(txtParentCode.Field("FCode"))) = LCase(Trim(txtCode.Text)) OrElse (FNodeKey <> "" AndAlso Trim(TempRow("FNodeKey")).StartsWith(FNodeKey)) Then
                    MsgBox("不能将自身设为上级组！", MsgBoxStyle.Exclamation, "提示")
                    Exit Sub
                End If
                FParentID = TempRow("FID")
                FParentCode = Trim(txtParentCode.Text)
                FParentNodeKey = Trim(TempRow("FNodeKey"))
            Else
                FParentID = 0
                FParentCode = ""
                FParentNodeKey = ""
            End If
        End If
        If EditMode = DBKeyAddOrEdit.Add Then
            ' Add mode requests both a code, passing the parent code, and a node key under the
            ' parent's node key. Edit mode only rechecks the code, excluding its own FID from the
            ' duplicate filter, and leaves the node key to UpdateNodeKey.
            TempIsOK = EasyUser.GetDBKey("t_menu_tvw_group", "FCode", DBKeyDataType.String, _
                                                txtCode.Text, "##", FParentCode, False, True, _
                                                DBKeyAddOrEdit.Add, "", "FClass='UDFCmd'", "00", "此代码已使用！")
            TempParentNodeKey = EasyUser.GetDBKey("t_menu_tvw_group", "FNodeKey", DBKeyDataType.String, _
                                                "自动", "###", FParentNodeKey, False, True, _
                                                DBKeyAddOrEdit.Add, "", "FClass='UDFCmd'", "000", "此代码已使用！")
        Else
            TempIsOK = EasyUser.GetDBKey("t_menu_tvw_group", "FCode", DBKeyDataType.String, _
                                                txtCode.Text, "##", FParentCode, False, True, _
                                                DBKeyAddOrEdit.Edit, "", "FClass='UDFCmd' And FID<>" & FItemID, "00", "此代码已使用！")
        End If
        ' An empty result is treated as rejection, and the form only returns focus to the code
        ' box.
        If TempIsOK = "" Then
            txtCode.Focus()
            Exit Sub
        End If
        If Me.EditMode = DBKeyAddOrEdit.Add Then
            ' The new ID is obtained before the transaction starts. Val turns an empty result into
            ' 0, which aborts the save.
            FItemID = Val(EasyUser.GetDBKey("t_menu_tvw_group", "FID", DBKeyDataType.Numeric, _
                                        "自动", "", "", False, True, _
                                        DBKeyAddOrEdit.Add, "", "FClass='UDFCmd'", "", "此代码已使用！"))
            If FItemID = 0 Then Exit Sub
        End If

        ' The insert or update and any subtree rekeying commit or roll back together. A False
        ' return from UpdateNodeKey and any exception both roll back.
        Cnn.BeginTrans()
        Try
            If Me.EditMode = DBKeyAddOrEdit.Add Then
                Cnn.Execute("INSERT INTO t_menu_tvw_group (FClass,FID,FCode,FName,FParentID,FNodeKey) " & _
                " VALUES ('UDFCmd'," & FItemID & ",'" & EasyFc.SQLEncode(TempIsOK) & "'" & _
                ", '" & EasyFc.SQLEncode(txtName.Text) & "', " & FParentID & ",'" & TempParentNodeKey & "')")
            Else
                Cnn.Execute("Update t_menu_tvw_group set FParentID=" & FParentID & ",FCode='" & EasyFc.SQLEncode(TempIsOK) & "',FName='" & EasyFc.SQLEncode(txtName.Text) & "' where FClass='UDFCmd' And FID=" & FItemID)
                ' Subtree keys are rebuilt only when the parent code text changed, using
                ' FParentNodeKey as resolved above.
                If FOldParentCode <> Trim(txtParentCode.Text) Then
                    If Not UpdateNodeKey(FItemID, FParentNodeKey) Then
                        Cnn.RollbackTrans()
                        Exit Sub
                    End If
                End If
            End If
            Cnn.CommitTrans()
            ' Set only after the commit, so the caller receives OK only for saved changes.
            DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            Cnn.RollbackTrans()
            MsgBox(Err.Description, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub FrmTemplateType_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' Enter moves focus to the next tab-stop control, wrapping from the last control to the
        ' first.
        If e.KeyCode = Keys.Enter Then
            Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
        End If
    End Sub
End Class
