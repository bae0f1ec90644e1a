' Adds or edits one group row in t_menu_tvw_group, and every query is limited to the current
' FClass. Load reads FClass, EditMode, FItemID and FParentID, so these must be set before the form
' loads. Load then fills the fields and works out the parent's code and node key. OK checks the
' input and gets the code, node key and new ID from EasyUser.GetDBKey. It then inserts or updates
' the row in one transaction. When an edit changes the parent, UpdateNodeKey rebuilds the node
' keys of the group and its whole subtree inside that same transaction.
Option Explicit On 

Imports Easy.Win.EasyBase

Public Class frmGroupEdit

    ''' <summary>
    ''' Every query filters on this value, so groups of different classes share the table without
    ''' seeing each other.
    ''' </summary>
    Friend FClass As String
    Public FParentID As Integer
    Public FItemID As Integer
    Public EditMode As Win.EasyUser.DBKeyAddOrEdit
    Private FParentNodeKey As String
    Private FParentCode As String
    ''' <summary>
    ''' Holds the parent code as it was loaded; OK compares the parent box against it to decide
    ''' whether the parent changed.
    ''' </summary>
    Private FOldParentCode As String
    ' The edited group's own node key; its descendants' keys start with it.
    Private FNodeKey As String


    ''' <summary>
    ''' Gets a fresh node key under FNewParentNodeKey, writes it to ItemID, then recurses into each
    ''' child, passing the new key as that child's parent key, so the whole subtree follows. For
    ''' example, a child and a grandchild each get a key built from the one just given to the row
    ''' above them. Returns True only when every level succeeds.
    ''' </summary>
    Private Function UpdateNodeKey(ByVal ItemID As Long, ByVal FNewParentNodeKey As String) As Boolean
        Dim DBKey As String, SQL As String
        Dim DT As New DataTable
        Dim K As Integer

        '计算键值
        DBKey = EasyUser.GetDBKey( _
            "t_menu_tvw_group", "FNodeKey", _
            Win.EasyUser.DBKeyDataType.String, _
            "自动", "###", FNewParentNodeKey, _
            False, True, Win.EasyUser.DBKeyAddOrEdit.Add, _
            "", "FClass='" & FClass & "'", "000", "此代码已使用！")
        ' The result defaults to False, so an empty key reports failure to the caller without
        ' writing anything at this level.
        If DBKey = "" Then Exit Function

        SQL = "Update t_menu_tvw_group Set FNodeKey='" & DBKey & "' Where FClass='" & FClass & "' And FID=" & ItemID
        Cnn.Execute(SQL)

        ' Children are found by FParentID, which this rekeying never changes; only their FNodeKey
        ' values are rewritten.
        SQL = "Select FID,FNodeKey from t_menu_tvw_group where FClass='" & FClass & "' And FParentID=" & ItemID
        DT = Cnn.GetDataTable(SQL)
        For K = 0 To DT.Rows.Count - 1
            If UpdateNodeKey(CLng(DT.Rows(K)("FID")), DBKey) = False Then
                DT.Dispose() : DT = Nothing
                ' Stops at the first failing descendant; rows already rewritten are left for the
                ' caller's rollback.
                Exit Function
            End If
        Next

        DT.Dispose() : DT = Nothing

        UpdateNodeKey = True

    End Function

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Puts the placeholder back when the field is left blank.
    ''' </summary>
    Private Sub txtCode_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCode.LostFocus
        If Trim(Me.txtCode.Text) = "" Then
            Me.txtCode.Text = "自动"
        End If
    End Sub

    Private Sub frmUDFMenuGroupEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim DR As DataRow
        Dim StrTempType As String

        ' The parent lookup offers only groups of the same class, sorted by code.
        Me.txtParentCode.Connection = Cnn
        Me.txtParentCode.SourceString = "Select FID,FCode,FName from t_menu_tvw_group Where FClass='" & FClass & "' Order by FCode"


        ' Picks the title prefix; an FClass not listed leaves StrTempType as Nothing, so the title
        ' shows only the suffix.
        Select Case FClass
            Case "Basic"
                StrTempType = "基础资料"
            Case "Ass"
                StrTempType = "辅助资料"
            Case "Bill"
                StrTempType = "单据模板"
            Case "Report"
                StrTempType = "报表"
            Case "UDFPrintTemplate"
                StrTempType = "打印模板"
            Case "Query"
                StrTempType = "查询"
            Case "Para"
                StrTempType = "参数"
            Case "Where"
                StrTempType = "查询条件"
            Case "UDFCmd"
                StrTempType = "菜单命令"
            Case "Nvg"
                StrTempType = "导航图"
        End Select

        If EditMode = Win.EasyUser.DBKeyAddOrEdit.Add Then
            Me.Text = StrTempType & "组--新增"
            Me.txtCode.Text = "自动"
        Else
            ' In edit mode the parent ID comes from the stored row and overrides any value the
            ' caller set. FNodeKey is kept for the descendant check in OK.
            DR = Cnn.GetSingleRow("Select FParentID,FID,FCode,FName,FNodeKey From t_menu_tvw_group Where FClass='" & FClass & "' And FID=" & FItemID)
            If Not DR Is Nothing Then
                Me.FParentID = CInt(DR("Fparentid"))
                Me.txtCode.Text = DR("FCode")
                Me.txtName.Text = DR("FName")
                Me.FNodeKey = Trim(DR("FNodeKey") & "")
            End If
            Me.Text = StrTempType & "组--修改"
        End If

        ' A parent ID of zero or less means a top-level group, with an empty parent code and an
        ' empty parent node key.
        If Me.FParentID > 0 Then
            DR = Cnn.GetSingleRow("Select FCode,FNodeKey From t_menu_tvw_group Where FClass='" & FClass & "' And FID=" & FParentID)
            If Not DR Is Nothing Then
                Me.FParentCode = Trim(DR("FCode"))
                Me.FParentNodeKey = Trim(DR("FNodeKey"))
            End If
        Else
            Me.FParentCode = ""
            Me.FParentNodeKey = ""
        End If
        Me.txtParentCode.Text = FParentCode
        Me.FOldParentCode = Me.FParentCode


        Me.txtCode.SelectAll()
        ' Lets the form's KeyUp handler see Enter from whichever control has focus.
        Me.KeyPreview = True

    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim DBKey As String
        Dim DBKeyNodeKey As String
        Dim DR As DataRow
        Const msg As String = "此代码已使用！"

        If Trim(Me.txtCode.Text) = "" Then
            MsgBox("请输入组代码！", MsgBoxStyle.Exclamation, "提示")
            Me.txtCode.Focus()
            Exit Sub
        End If

        If Trim(Me.txtName.Text) = "" Then
            MsgBox("请输入组名称！", MsgBoxStyle.Exclamation, "提示")
            Me.txtName.Focus()
            Exit Sub
        End If

        ' The parent is looked up again only when the box differs from the loaded code, ignoring
        ' case. Otherwise the loaded parent values stay.
        If LCase(Me.FOldParentCode) <> LCase(Trim(Me.txtParentCode.Text)) Then
            If Trim(Me.txtParentCode.Text) <> "" Then
                ' The lookup uses the FCode of the lookup control's chosen row, not the raw typed
                ' text.
                DR = Cnn.GetSingleRow("Select FID,FNodeKey From t_menu_tvw_group Where FClass='" & FClass & "' And FCode='" & Win.EasyFC.SQLEncode(Trim(Me.txtParentCode.Field("FCode"))) & "'")
                If DR Is Nothing Then
                    MsgBox("指定上级组不存在，请仔细检查！", MsgBoxStyle.Exclamation, "提示")
                    Me.txtParentCode.Focus()
                    Exit Sub
                Else
                    ' Rejects the group itself, matched by code, and any group whose node key
                    ' starts with this group's key, which is a descendant. For example, own key
                    ' 001 blocks candidate 001002. In add mode FNodeKey is empty, so only the code
                    ' test applies.
                    If LCase(Trim(Me.txtParentCode.Field("FCode"))) = LCase(Trim(Me.txtCode.Text)) OrElse _
                        (Me.FNodeKey <> "" AndAlso Trim(DR("FNodeKey")).StartsWith(Me.FNodeKey)) Then
                        MsgBox("不能将自身设为上级组！", MsgBoxStyle.Exclamation, "提示")
                        Exit Sub
                    End If
                    Me.FParentID = CInt(DR("FID"))
                    Me.FParentCode = Trim(Me.txtParentCode.Field("FCode"))
                    Me.FParentNodeKey = Trim(DR("FNodeKey"))
                End If
            Else
                Me.FParentID = 0
                Me.FParentCode = ""
                Me.FParentNodeKey = ""
            End If
        End If
     
        ' Add mode gets both the code under the parent code and a node key under the parent node
        ' key. Edit mode gets only the code and leaves out its own row (FID<>), so keeping the
        ' same code is not a duplicate.
        If EditMode = Win.EasyUser.DBKeyAddOrEdit.Add Then
            DBKey = EasyUser.GetDBKey( _
                "t_menu_tvw_group", "FCode", _
                Win.EasyUser.DBKeyDataType.String, _
                Me.txtCode.Text, "##", Me.FParentCode, _
                False, True, Win.EasyUser.DBKeyAddOrEdit.Add, _
                "", "FClass='" & FClass & "'", "00", msg)

            DBKeyNodeKey = EasyUser.GetDBKey( _
                "t_menu_tvw_group", "FNodeKey", _
                Win.EasyUser.DBKeyDataType.String, _
                "自动", "###", Me.FParentNodeKey, _
                False, True, Win.EasyUser.DBKeyAddOrEdit.Add, _
                "", "FClass='" & FClass & "'", "000", msg)
        Else
            DBKeyNodeKey = ""
            DBKey = EasyUser.GetDBKey( _
                "t_menu_tvw_group", "FCode", _
                Win.EasyUser.DBKeyDataType.String, _
                Me.txtCode.Text, "##", Me.FParentCode, _
                False, True, Win.EasyUser.DBKeyAddOrEdit.Edit, _
                "", "FClass='" & FClass & "' And FID<>" & Me.FItemID, "00", msg)
        End If

        If DBKey = "" Then
            Me.txtCode.Focus()
            Exit Sub
        End If

        '不可利用默认菜单项目限定的命令代码
        If FClass = "UDFCmd" And (UCase(DBKey) = "S1" Or UCase(DBKey) = "S2" Or UCase(DBKey) = "S3") Then
            MsgBox(msg, MsgBoxStyle.Exclamation, "提示") : Me.txtCode.Focus()
            Exit Sub
        End If

        If EditMode = Win.EasyUser.DBKeyAddOrEdit.Add Then
            ' The new ID is fetched before the transaction. Val of an empty result gives 0, which
            ' stops the save.
            Me.FItemID = CInt(Val(EasyUser.GetDBKey( _
                "t_menu_tvw_group", "FID", _
                Win.EasyUser.DBKeyDataType.Numeric, _
                "自动", "", "", _
                False, True, Win.EasyUser.DBKeyAddOrEdit.Add, _
                "", "FClass='" & FClass & "'", "", msg)))
            If FItemID = 0 Then Exit Sub
        End If

        '开始更新
        Cnn.BeginTrans()
        Try
            If EditMode = Win.EasyUser.DBKeyAddOrEdit.Add Then
                Cnn.Execute("INSERT INTO t_menu_tvw_group (FClass,FID,FCode,FName,FParentID,FNodeKey) " & _
                    " VALUES ('" & FClass & "'," & _
                    CStr(FItemID) & ",'" & _
                    Win.EasyFC.SQLEncode(DBKey) & "', '" & _
                    Win.EasyFC.SQLEncode(Me.txtName.Text) & "', " & _
                    CStr(FParentID) & ",'" & _
                    DBKeyNodeKey & "')")
            Else
                Cnn.Execute("Update t_menu_tvw_group set FParentID=" & CStr(FParentID) & _
                    ",FCode='" & Win.EasyFC.SQLEncode(DBKey) & _
                    "',FName='" & Win.EasyFC.SQLEncode(Me.txtName.Text) & "' where FClass='" & FClass & "' And FID=" & CStr(FItemID))
                ' Like the parent check above, this comparison ignores case.
                If LCase(Me.FOldParentCode) <> LCase(Trim(Me.txtParentCode.Text)) Then
                    ' Rebuilds this group's node key under the new parent and cascades the change
                    ' to its descendants.
                    If Not UpdateNodeKey(FItemID, FParentNodeKey) Then
                        Cnn.RollbackTrans()
                        Exit Sub
                    End If
                End If
            End If
            Cnn.CommitTrans()

            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            ' Any exception undoes the whole transaction, and the dialog stays open.
            Cnn.RollbackTrans()
            MsgBox(Err.Description, MsgBoxStyle.Exclamation)
        End Try

    End Sub
    Private Sub FrmTemplateType_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' Enter moves focus to the next control in tab order and wraps at the end.
        If e.KeyCode = Keys.Enter Then SelectNextControl(Me.ActiveControl, True, True, True, True)
    End Sub
End Class
