' Dialog that adds or edits one print-template group in the t_menu_tvw_group tree, where rows with
' FClass 'UDFPrintTemplate' link to a parent through FParentID and carry an FCode and an FNodeKey
' built under the parent's values. The caller sets EditMode, plus FItemID for an edit or FParentID
' for a new group, before showing the form. Load fills the text boxes and remembers the starting
' parent code. OK then validates the input, resolves any new parent, gets keys from
' EasyUser.GetDBKey and writes the row inside a transaction. When an existing group moves to
' another parent, UpdateNodeKey rebuilds the node keys of that group and of all its descendants.
Imports Microsoft.VisualBasic.Compatibility
Imports System.Data.SqlClient
Imports Easy.ModMain

Public Class frmPrintGroup

    ''' <summary>
    ''' The caller supplies this for a new group; in edit mode Load replaces it with the stored
    ''' FParentID, and 0 means top level.
    ''' </summary>
    Public FParentID As Integer
    Public FItemID As Integer
    Public EditMode As Easy.Win.EasyUser.DBKeyAddOrEdit

    Private FParentNodeKey As String
    Private FParentCode As String
    ''' <summary>
    ''' The parent code as loaded. btnOk compares it case-insensitively with the parent box to tell
    ''' whether the parent changed and the node keys must be rebuilt.
    ''' </summary>
    Private FOldParentCode As String
    ' The edited group's own node key; its descendants' keys start with it.
    Private FNodeKey As String

    ''' <summary>
    ''' Gives group ItemID a new node key under FNewParentNodeKey, then recurses into each child
    ''' found through FParentID, passing the new key down as the child's parent prefix. It returns
    ''' True only if every level succeeds, so a single failed key makes the caller roll back the
    ''' whole move.
    ''' </summary>
    Private Function UpdateNodeKey(ByVal ItemID As Long, ByVal FNewParentNodeKey As String) As Boolean

        Dim FNewNodeKey As String
        Dim tb As DataTable
        Dim i As Integer
        Dim sql As String

        tb = New DataTable

        FNewNodeKey = EasyUser.GetDBKey("t_menu_tvw_group", "FNodeKey", Easy.Win.EasyUser.DBKeyDataType.Numeric, _
            "自动", "###", FNewParentNodeKey, False, True, Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "FClass='UDFPrintTemplate'", "000", "此代码已使用！")

        ' An empty key counts as failure, so the function leaves with its default value False.
        If FNewNodeKey = "" Then Exit Function

        sql = "Update t_menu_tvw_group Set FNodeKey='" & FNewNodeKey & "' Where FClass='UDFPrintTemplate' And FID=" & ItemID
        Cnn.Execute(sql)

        sql = "Select FID,FNodeKey from t_menu_tvw_group where FClass='UDFPrintTemplate' And FParentID=" & ItemID
        tb = Cnn.GetDataTable(sql)

        ' Children are looked up by FParentID rather than by key prefix, so the lookup still works
        ' after their parent's key has changed.
        For i = 0 To tb.Rows.Count - 1
            If UpdateNodeKey(tb.Rows.Item(i)("FID"), FNewNodeKey) = False Then
                tb.Dispose()
                tb = Nothing
                Exit Function
            End If
        Next

        tb.Dispose()
        tb = Nothing

        UpdateNodeKey = True

    End Function

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Puts back the same '自动' value that Load uses for new groups and that GetDBKey receives as
    ''' the code text in btnOk.
    ''' </summary>
    Private Sub txtCode_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtCode.LostFocus
        If Trim(txtCode.Text) = "" Then
            txtCode.Text = "自动"
        End If
    End Sub

    Private Sub FrmPrintGroup_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load


        Dim Caption As String
        Dim row As DataRow

        ' This lets the form's KeyUp handler see Enter before the focused control does.
        Me.KeyPreview = True

        If EditMode = Easy.Win.EasyUser.DBKeyAddOrEdit.Add Then
            Me.Text = Caption & "打印模板组--新增"
            txtCode.Text = "自动"
        Else
            row = Cnn.GetSingleRow("Select FParentID,FID,FCode,FName,FNodeKey From t_menu_tvw_group Where FClass='UDFPrintTemplate' And FID=" & FItemID)
            If row Is Nothing Then
            Else
                FParentID = row("Fparentid")
                txtCode.Text = row("FCode")
                txtName.Text = row("FName")
                FNodeKey = Trim(row("FNodeKey") & "")
            End If
            Me.Text = "打印模板组" & "--修改"
        End If


        ' A parent ID of 0 means a top-level group, which has no parent code and no node-key
        ' prefix.
        If FParentID > 0 Then
            row = Cnn.GetSingleRow("Select FCode,FNodeKey From t_menu_tvw_group Where FClass='UDFPrintTemplate' And FID=" & FParentID)
            If row Is Nothing Then
            Else
                FParentCode = Trim(row("FCode"))
                FParentNodeKey = Trim(row("FNodeKey"))
            End If
        Else
            FParentCode = ""
            FParentNodeKey = ""
        End If
        txtParentCode.Text = FParentCode
        FOldParentCode = FParentCode

        txtCode.SelectAll()

    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOk.Click

        Dim Code As String
        Dim NodeKey As String
        Dim row As DataRow

        If Trim(txtCode.Text) = "" Then
            MsgBox("请输入组代码！", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
            txtCode.Focus()
            Exit Sub
        End If

        If Trim(txtName.Text) = "" Then
            MsgBox("请输入组名称！", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
            txtName.Focus()
            Exit Sub
        End If

        ' Only a changed parent box is looked up again. Otherwise the parent values from Load are
        ' kept as they are.
        If LCase(FOldParentCode) <> LCase(Trim(txtParentCode.Text)) Then
            If Trim(txtParentCode.Text) = "" Then
                FParentID = 0
                FParentCode = ""
                FParentNodeKey = ""
            Else
                '不能是自身
                row = Cnn.GetSingleRow("Select FID,FNodeKey From t_menu_tvw_group Where FClass='UDFPrintTemplate' And FCode='" & EasyFc.SQLEncode(Trim(txtParentCode.Text)) & "'")
                If row Is Nothing Then
                    MsgBox("指定上级组不存在，请仔细检查！", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
                    txtParentCode.Focus()
                    Exit Sub
                End If
                ' This rejects the group itself and any of its descendants as a parent. For
                ' example, if this group's key is 001002 and the chosen parent's key is 001002003,
                ' the parent's key starts with this one, so the parent is inside this subtree. New
                ' groups have an empty FNodeKey, so only the code comparison applies to them.
                If LCase(Trim(txtParentCode.Text)) = LCase(Trim(txtCode.Text)) OrElse (FNodeKey <> "" AndAlso Trim(row("FNodeKey")).StartsWith(FNodeKey)) Then
                    MsgBox("不能将自身设为上级组！", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
                    Exit Sub
                End If
                FParentID = row("FID")
                FParentCode = Trim(txtParentCode.Text)
                FParentNodeKey = Trim(row("FNodeKey"))
            End If
        End If

        If EditMode = Easy.Win.EasyUser.DBKeyAddOrEdit.Add Then
            Code = EasyUser.GetDBKey("t_menu_tvw_group", "FCode", Easy.Win.EasyUser.DBKeyDataType.Numeric, _
                txtCode.Text, "##", FParentCode, False, True, Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "FClass='UDFPrintTemplate'", "00", "此代码已使用！")
            NodeKey = EasyUser.GetDBKey("t_menu_tvw_group", "FNodeKey", Easy.Win.EasyUser.DBKeyDataType.Numeric, _
                "自动", "###", FParentNodeKey, False, True, Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "FClass='UDFPrintTemplate'", "000", "此代码已使用！")
        Else
            Code = EasyUser.GetDBKey("t_menu_tvw_group", "FCode", Easy.Win.EasyUser.DBKeyDataType.Numeric, txtCode.Text, "##", FParentCode, False, True, Easy.Win.EasyUser.DBKeyAddOrEdit.Edit, "", "FClass='UDFPrintTemplate' And FID<>" & FItemID, "00", "此代码已使用！")
        End If

        ' An empty code from GetDBKey stops the save before any row is written.
        If Code = "" Then
            txtCode.Focus()
            Exit Sub
        End If

        If EditMode = Easy.Win.EasyUser.DBKeyAddOrEdit.Add Then
            ' Val turns the returned ID into a number, so an empty or non-numeric result becomes 0
            ' and the save is abandoned.
            FItemID = CInt(Val(EasyUser.GetDBKey("t_menu_tvw_group", "FID", Easy.Win.EasyUser.DBKeyDataType.Numeric, "自动", "", "", False, True, Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "FClass='UDFPrintTemplate'", "", "此代码已使用！")))
            If FItemID = 0 Then Exit Sub
        End If

        ' The row update and the recursive node-key rewrite share this transaction, so a failure
        ' leaves the whole subtree unchanged.
        Cnn.BeginTrans()
        Try

            If EditMode = Easy.Win.EasyUser.DBKeyAddOrEdit.Add Then
                Cnn.Execute("INSERT INTO t_menu_tvw_group (FClass,FID,FCode,FName,FParentID,FNodeKey) " & _
                            " VALUES ('UDFPrintTemplate'," & FItemID & ", '" & EasyFc.SQLEncode(Code) & "', '" & _
                            EasyFc.SQLEncode(txtName.Text) & "', " & FParentID & ",'" & NodeKey & "')")
            Else
                Cnn.Execute("Update t_menu_tvw_group set FParentID=" & FParentID & ",FCode='" & EasyFc.SQLEncode(Code) & "',FName='" & EasyFc.SQLEncode(txtName.Text) & "' where FClass='UDFPrintTemplate' And FID=" & FItemID)
                If LCase(FOldParentCode) <> LCase(Trim(txtParentCode.Text)) Then
                    If UpdateNodeKey(FItemID, FParentNodeKey) = False Then
                        Cnn.RollbackTrans()
                        Exit Sub
                    End If
                End If
            End If

            Cnn.CommitTrans()

            Me.DialogResult = DialogResult.OK
            Me.Close()

        Catch ex As Exception
            Cnn.RollbackTrans()
            MsgBox(Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
        End Try

    End Sub

    ''' <summary>
    ''' Pressing Enter moves focus to the next control in tab order, wrapping around at the end.
    ''' </summary>
    Private Sub FrmTemplateType_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        If e.KeyCode = Keys.Enter Then
            Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
        End If
    End Sub
End Class
