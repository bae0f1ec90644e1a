' Dialog for adding or editing a group row in t_menu_tvw_group with FClass 'Bill', which stores
' code, name, parent ID and a hierarchical node key. The caller sets EditMode, FItemID and, for a
' new group, FParentID before showing the form. Load reads the row and its parent's code and node
' key. On OK, a changed parent code is looked up, codes come from EasyUser.GetDBKey, and the
' insert or update runs in one transaction on Cnn. When an edited group moves to another parent,
' UpdateNodeKey rewrites its node key and its descendants' keys recursively.
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyBase

Public Class frmBillTemplateGroup
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Inputs from the caller, read by Load; FParentID is replaced in btnOk when the parent code
	''' changes, and FItemID is assigned there for a new group.
	''' </summary>
	Public FParentID As Integer
	Public FItemID As Integer
	Public EditMode As DBKeyAddOrEdit

	Private FParentNodeKey As String
	Private FParentCode As String
	''' <summary>
	''' Parent code as loaded; btnOk compares against it to decide whether the parent was changed.
	''' </summary>
	Private FOldParentCode As String
	' The edited group's own node key; its descendants' keys start with it.
	Private FItemNodeKey As String

	'更新节点下所有子节点的NodeKey Return:True 更新成功 False 更新失败
	Private Function UpdateNodeKey(ByVal ItemID As Long, ByVal FNewParentNodeKey As String) As Boolean
		Dim FDT As New DataTable
		Dim FNodeKey As String
		Dim i As Integer
		Dim FSql As String

		FNodeKey = EasyUser.GetDBKey("t_menu_tvw_group", "FNodeKey", DBKeyDataType.[String], "自动", "###", FNewParentNodeKey, False, True, DBKeyAddOrEdit.Add, "", "FClass='Bill'", "000", "此代码已使用！")
		' Exit Function here returns the default False, which makes btnOk roll back the whole
		' transaction.
		If FNodeKey = "" Then Exit Function
		FSql = "Update t_menu_tvw_group Set FNodeKey='" & FNodeKey & "' Where FClass='Bill' And FID=" & ItemID
		Cnn.Execute(FSql)
		' Children are read only after this row's key is written, and each gets the new key as its
		' prefix argument, so the rewrite goes depth-first down the tree; any failing child aborts
		' with False.
		FSql = "Select FID,FNodeKey from t_menu_tvw_group where FClass='Bill' And FParentID=" & ItemID
		FDT = Cnn.GetDataTable(FSql)
		For i = 0 To FDT.Rows.Count - 1
			If UpdateNodeKey(FDT.Rows(i)("FID"), FNodeKey) = False Then
				FDT.Dispose()
				FDT = Nothing
				Exit Function
			End If
		Next
		FDT.Dispose()
		FDT = Nothing
		Return True
	End Function

	Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
		Close()
	End Sub

	Private Sub txtCode_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCode.LostFocus
		' A blank code is reset to the same placeholder Load puts in for new groups.
		If Trim(txtCode.Text) = "" Then
			txtCode.Text = "自动"
		End If
	End Sub

	Private Sub FrmBasicClassNodeEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Dim FDR As DataRow

		If EditMode = DBKeyAddOrEdit.Add Then
			Me.Text = "单据模板组" & "--新增"
			txtCode.Text = "自动"
		Else
			FDR = Cnn.GetSingleRow("Select FParentID,FID,FCode,FName,FNodeKey From t_menu_tvw_group Where FClass='Bill' And FID=" & FItemID)
			If Not FDR Is Nothing Then
				FParentID = FDR("Fparentid")
				txtCode.Text = FDR("FCode")
				txtName.Text = FDR("FName")
				' Appending "" turns a DBNull node key into an empty string before Trim.
				FItemNodeKey = Trim(FDR("FNodeKey") & "")
			End If
			Me.Text = "单据模板组" & "--修改"
		End If

		If FParentID > 0 Then
			FDR = Cnn.GetSingleRow("Select FCode,FNodeKey From t_menu_tvw_group Where FClass='Bill' And FID=" & FParentID)
			If Not FDR Is Nothing Then
				FParentCode = Trim(FDR("FCode"))
				FParentNodeKey = Trim(FDR("FNodeKey"))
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
		Dim FCode As String
		Dim FNodeKey As String
		Dim FDR As DataRow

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

		' An unchanged parent code (compared case-insensitively) skips the lookup and keeps the
		' parent values from Load.
		If LCase(FOldParentCode) = LCase(Trim(txtParentCode.Text)) Then
		Else
			If Trim(txtParentCode.Text) <> "" Then
				'加层次
				FDR = Cnn.GetSingleRow("Select FID,FNodeKey From t_menu_tvw_group Where FClass='Bill' And FCode='" & EasyFc.SQLEncode(Trim(txtParentCode.Text)) & "'")
				If FDR Is Nothing Then
					MsgBox("指定上级组不存在，请仔细检查！", MsgBoxStyle.Exclamation, "提示")
					txtParentCode.Focus()
					Exit Sub
				End If
				' Rejects the group itself or any descendant as parent: with this group's key
				' "001", a candidate keyed "001002" starts with it and is refused, which prevents
				' a cycle.
				If LCase(Trim(txtParentCode.Text)) = LCase(Trim(txtCode.Text)) OrElse (FItemNodeKey <> "" AndAlso Trim(FDR("FNodeKey")).StartsWith(FItemNodeKey)) Then
					MsgBox("不能将自身设为上级组！", MsgBoxStyle.Exclamation, "提示")
					Exit Sub
				End If
				FParentID = FDR("FID")
				FParentCode = Trim(txtParentCode.Text)
				FParentNodeKey = Trim(FDR("FNodeKey"))
			Else
				'加到最高层
				FParentID = 0
				FParentCode = ""
				FParentNodeKey = ""
			End If
		End If

		If EditMode = DBKeyAddOrEdit.Add Then
			' In Add mode both code and node key are generated; in Edit mode the filter excludes
			' this FID so its current code is not counted as a duplicate.
			FCode = EasyUser.GetDBKey("t_menu_tvw_group", "FCode", DBKeyDataType.[String], txtCode.Text, "##", FParentCode, False, True, DBKeyAddOrEdit.Add, "", "FClass='Bill'", "00", "此代码已使用！")
			FNodeKey = EasyUser.GetDBKey("t_menu_tvw_group", "FNodeKey", DBKeyDataType.[String], "自动", "###", FParentNodeKey, False, True, DBKeyAddOrEdit.Add, "", "FClass='Bill'", "000", "此代码已使用！")
		Else
			FCode = EasyUser.GetDBKey("t_menu_tvw_group", "FCode", DBKeyDataType.[String], txtCode.Text, "##", FParentCode, False, True, DBKeyAddOrEdit.Edit, "", "FClass='Bill' And FID<>" & FItemID, "00", "此代码已使用！")
		End If
		If FCode = "" Then
			txtCode.Focus()
			Exit Sub
		End If

		If EditMode = DBKeyAddOrEdit.Add Then
			' Val of an empty result gives 0, which aborts before any transaction starts.
			FItemID = Val(EasyUser.GetDBKey("t_menu_tvw_group", "FID", DBKeyDataType.Numeric, "自动", "", "", False, True, DBKeyAddOrEdit.Add, "", "FClass='Bill'", "", "此代码已使用！"))
			If FItemID = 0 Then Exit Sub
		End If

		Cnn.BeginTrans()
		Try
			If EditMode = DBKeyAddOrEdit.Add Then
				Cnn.Execute("INSERT INTO t_menu_tvw_group (FClass,FID,FCode,FName,FParentID,FNodeKey)  VALUES ('Bill'," & FItemID & ", '" & EasyFc.SQLEncode(FCode) & "', '" & EasyFc.SQLEncode(txtName.Text) & "', " & FParentID & ",'" & FNodeKey & "')")
			Else
				Cnn.Execute("Update t_menu_tvw_group set FParentID=" & FParentID & ",FCode='" & EasyFc.SQLEncode(FCode) & "',FName='" & EasyFc.SQLEncode(txtName.Text) & "' where FClass='Bill' And FID=" & FItemID)
				' The node-key rewrite runs inside the same transaction, so a failure leaves the
				' row's parent and code unchanged too.
				If FOldParentCode <> Trim(txtParentCode.Text) Then
					If UpdateNodeKey(FItemID, FParentNodeKey) = False Then
						Cnn.RollbackTrans()
						Exit Sub
					End If
				End If
			End If
			Cnn.CommitTrans()

			Me.DialogResult = Windows.Forms.DialogResult.OK
			Close()
		Catch ex As Exception
			' Any exception rolls back the transaction and shows the error, leaving the dialog
			' open.
			Cnn.RollbackTrans()
			MsgBox(Err.Description, MsgBoxStyle.Exclamation)
		End Try
	End Sub

	Private Sub FrmTemplateType_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
		' Enter moves focus to the next control in tab order.
		If e.KeyCode = Keys.Enter Then
			Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
		End If
	End Sub
End Class
