' Creates or edits one report group in t_menu_tvw_group, a tree whose rows carry FParentID, a
' user-visible FCode and a hierarchical FNodeKey. The caller sets EditMode, FItemID and possibly
' FParentID before showing the form. Load then fills the text boxes and remembers the parent's
' code and node key. The OK handler resolves any newly typed parent code and rejects the group
' itself or one of its descendants as parent. It obtains codes through EasyUser.GetDBKey and
' writes inside one transaction, renumbering the subtree's node keys through UpdateNodeKey when
' the parent changed.
Imports Easy.Win.EasyDB
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyFC
Imports System.Data.OleDb

Public Class frmReportGroup
    ''' <summary>
    ''' In Add mode the caller supplies the parent; in Edit mode Load overwrites it from the stored
    ''' row.
    ''' </summary>
    Public FParentID As Integer
    ''' <summary>
    ''' FID of the row being edited; in Add mode it is replaced by a newly generated FID just before
    ''' the insert.
    ''' </summary>
    Public FItemID As Integer
    Public EditMode As DBKeyAddOrEdit
    Private FParentNodeKey As String
    Private FParentCode As String
    ''' <summary>
    ''' Parent code as loaded, compared case-insensitively with the text box to decide whether the
    ''' parent changed.
    ''' </summary>
    Private FOldParentCode As String
    ' The edited group's own node key; its descendants' keys start with it.
    Private FNodeKey As String
    ''' <summary>
    ''' Gives row ItemID a fresh node key generated under FNewParentNodeKey, then recurses into each
    ''' child with the new key as its parent key, renumbering the whole subtree depth-first. Returns
    ''' True only when every level succeeded; an empty generated key leaves via Exit Function, which
    ''' returns the default False.
    ''' </summary>
    Private Function UpdateNodeKey(ByVal ItemID As Long, ByVal FNewParentNodeKey As String) As Boolean
        Dim iRow As Integer
        Dim aTable As DataTable
        Dim FNewNodeKey As String
        Dim FSQL As String

        aTable = New DataTable
        FNewNodeKey = EasyUser.GetDBKey("t_menu_tvw_group", "FNodeKey", DBKeyDataType.String, "自动", "###", FNewParentNodeKey, False, True, DBKeyAddOrEdit.Add, _
                                        "", "FClass='Report'", "000", "此代码已使用！")
        If FNewNodeKey = "" Then
            Exit Function
        End If
        FSQL = "Update t_menu_tvw_group Set FNodeKey='" & FNewNodeKey & "' Where FClass='Report' And FID=" & ItemID
        Cnn.Execute(FSQL)

        ' Children are found by FParentID, which this method leaves unchanged, so the query still
        ' matches after the update above.
        FSQL = "Select FID,FNodeKey from t_menu_tvw_group where FClass='Report' And FParentID=" & ItemID
        aTable = Cnn.GetDataTable(FSQL)
        For iRow = 0 To aTable.Rows.Count - 1
            If UpdateNodeKey(CType(aTable.Rows(iRow)("FID"), Long), FNewNodeKey) = False Then
                aTable.Dispose()
                aTable = Nothing
                Exit Function
            End If
        Next
        aTable.Dispose()
        aTable = Nothing
    
        Return True
    End Function

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub txtCode_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCode.LostFocus
        If Trim(txtCode.Text) = "" Then
            txtCode.Text = "自动"
        End If
    End Sub

    Private Sub FrmBasicClassNodeEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim aDataRow As DataRow
        Dim Str As String

        ' In Add mode FItemID is not read here and FParentID stays as the caller set it.
        If EditMode = DBKeyAddOrEdit.Add Then
            Me.Text = Str & "报表组--新增"
            txtCode.Text = "自动"
        Else
            aDataRow = Cnn.GetSingleRow("Select FParentID,FID,FCode,FName,FNodeKey From t_menu_tvw_group Where FClass='Report' And FID=" & FItemID)
            If Not (aDataRow Is Nothing) Then
                FParentID = CType(aDataRow("Fparentid"), Integer)
                txtCode.Text = CType(aDataRow("FCode"), String)
                txtName.Text = CType(aDataRow("FName"), String)
                ' Concatenating with "" turns a DBNull node key into an empty string.
                FNodeKey = Trim(aDataRow("FNodeKey") & "")
            End If
            Me.Text = "报表组--修改"
   
        End If

        ' A FParentID of 0 or less means a top-level group, with empty parent code and node key.
        If FParentID > 0 Then
            aDataRow = Cnn.GetSingleRow("Select FCode,FNodeKey From t_menu_tvw_group Where FClass='Report' And FID=" & FParentID)
            If Not (aDataRow Is Nothing) Then
                FParentCode = Trim(CType(aDataRow("FCode"), String))
                FParentNodeKey = Trim(CType(aDataRow("FNodeKey"), String))
            End If
        Else
            FParentCode = ""
            FParentNodeKey = ""
        End If
        txtParentCode.Text = FParentCode
        FOldParentCode = FParentCode

        txtCode.SelectAll()
        ' Lets the form's KeyUp handler see Enter before the focused control does.
        Me.KeyPreview = True

    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim FNewCode As String
        Dim FNewNodeKey As String
        Dim aDataRow As DataRow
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

        ' The parent is re-resolved only when the typed parent code differs from the loaded one;
        ' otherwise the values from Load are reused.
        If LCase(FOldParentCode) <> LCase(Trim(txtParentCode.Text)) Then

            If Trim(txtParentCode.Text) <> "" Then
                aDataRow = Cnn.GetSingleRow("Select FID,FNodeKey From t_menu_tvw_group Where FClass='Report' And FCode='" & EasyFc.SQLEncode(Trim(txtParentCode.Text)) & "'")
                If aDataRow Is Nothing Then
                    MsgBox("指定上级组不存在，请仔细检查！", MsgBoxStyle.Exclamation, "提示")
                    txtParentCode.Focus()
                    Exit Sub
                End If

                If LCase(Trim(txtParentCode.Text)) = LCase(Trim(txtCode.Text)) Then
                    MsgBox("不能将自身设为上级组！", MsgBoxStyle.Exclamation, "提示")
                    Exit Sub
                End If

                ' Node keys extend the parent's key, so a candidate whose key starts with this
                ' group's key is this group or one below it; e.g. group key 001002 with candidate
                ' key 001002003 is rejected. New groups have an empty FNodeKey and skip the check.
                If FNodeKey <> "" AndAlso Trim(CType(aDataRow("FNodeKey"), String)).StartsWith(FNodeKey) Then
                    MsgBox("不能将下级组设为上级组！", MsgBoxStyle.Exclamation, "提示")
                    txtParentCode.Focus()
                    Exit Sub
                End If

                FParentID = CType(aDataRow("FID"), Integer)
                FParentCode = Trim(txtParentCode.Text)

                FParentNodeKey = Trim(CType(aDataRow("FNodeKey"), String))
            Else
                FParentID = 0
                FParentCode = ""
                FParentNodeKey = ""
            End If
        End If

        ' Add mode generates both code and node key; Edit mode only checks the code, with a filter
        ' excluding the group's own row so its current code does not count as taken.
        If EditMode = DBKeyAddOrEdit.Add Then
            FNewCode = EasyUser.GetDBKey("t_menu_tvw_group", "FCode", DBKeyDataType.String, txtCode.Text, "##", FParentCode, False, True, DBKeyAddOrEdit.Add, _
                                        "", "FClass='Report'", "00", "此代码已使用！")
            FNewNodeKey = EasyUser.GetDBKey("t_menu_tvw_group", "FNodeKey", DBKeyDataType.String, "自动", "###", FParentNodeKey, False, True, DBKeyAddOrEdit.Add, _
                                      "", "FClass='Report'", "000", "此代码已使用！")
        Else
            FNewCode = EasyUser.GetDBKey("t_menu_tvw_group", "FCode", DBKeyDataType.String, txtCode.Text, "##", FParentCode, False, True, DBKeyAddOrEdit.Edit, _
                                        "", "FClass='Report' And FID<>" & FItemID, "00", "此代码已使用！")
        End If

        ' An empty result from GetDBKey is treated as failure and cancels saving.
        If FNewCode = "" Then
            txtCode.Focus()
            Exit Sub
        End If
        If EditMode = DBKeyAddOrEdit.Add AndAlso FNewNodeKey = "" Then
            Exit Sub
        End If

       '-----------
        If EditMode = DBKeyAddOrEdit.Add Then
            ' The new FID is obtained before the transaction starts; a result of 0 aborts without
            ' writing anything.
            FItemID = CInt(Val(EasyUser.GetDBKey("t_menu_tvw_group", "FID", DBKeyDataType.Numeric, "自动", "", "", False, True, DBKeyAddOrEdit.Add, _
                                        "", "FClass='Report'", "", "此代码已使用！")))

            If FItemID = 0 Then Exit Sub
        End If
        '-----------
        
        Cnn.BeginTrans()
        Try

            If EditMode = DBKeyAddOrEdit.Add Then
                Cnn.Execute("INSERT INTO t_menu_tvw_group (FClass,FID,FCode,FName,FParentID,FNodeKey) " & _
                           " VALUES ('Report'," & FItemID & ", '" & EasyFc.SQLEncode(FNewCode) & "', '" & EasyFc.SQLEncode(txtName.Text) & "', " & FParentID & ",'" & FNewNodeKey & "')")
            Else
                Cnn.Execute("Update t_menu_tvw_group set FParentID=" & FParentID & _
                            ",FCode='" & EasyFc.SQLEncode(FNewCode) & "',FName='" & EasyFc.SQLEncode(txtName.Text) & _
                            "' where FClass='Report' And FID=" & FItemID)
                ' Same change test as before; node keys are rebuilt inside the transaction, so a
                ' failure anywhere in the subtree also undoes the update above.
                If LCase(FOldParentCode) <> LCase(Trim(txtParentCode.Text)) Then
                    If UpdateNodeKey(FItemID, FParentNodeKey) = False Then
                        Cnn.RollbackTrans()
                        Exit Sub
                    End If
                End If
            End If
            Cnn.CommitTrans()

            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()

        Catch ex As Exception

            ' Any exception undoes all writes; the message shown comes from the VB Err object.
            Cnn.RollbackTrans()
            MsgBox(Err.Description, MsgBoxStyle.Exclamation)

        End Try

    End Sub

    ''' <summary>
    ''' Because Load sets KeyPreview, pressing Enter in any control moves focus to the next tab
    ''' stop, wrapping around at the end.
    ''' </summary>
    Private Sub FrmTemplateType_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        If e.KeyCode = Keys.Enter Then
            Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
        End If
    End Sub
End Class
