' Shows a dialog that adds or edits one group node in the tree of groups for an item class. On
' load it reads the class settings from t_itemclass and, when editing, the group row from
' t_ItemGroup. It also snapshots the parent code and name. On OK it checks the parent choice,
' nesting depth and leaf rule, then gets the code, node key and ID through EasyUser.GetDBKey. It
' writes t_Item and t_ItemGroup inside one transaction, between the before-save and after-save
' event hooks, and either hook can cancel. The caller must set EditMode, plus FClassID for Add or
' FItemID for Edit, before the form loads.
<System.ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
Partial Public Class FrmBasicClassNodeEdit
    ''' <summary>
    ''' Item class the group belongs to; in Edit mode the load handler replaces it with the value
    ''' stored on the group row.
    ''' </summary>
    Public FClassID As String
    Private FClassName As String
    ''' <summary>
    ''' ID of the parent group; 0 means the group sits at the root.
    ''' </summary>
    Public FParentID As Integer
    ''' <summary>
    ''' In Edit mode this selects the group to load; in Add mode OK fills it with the newly
    ''' allocated ID.
    ''' </summary>
    Public FItemID As Integer
    Public EditMode As Easy.Win.EasyUser.DBKeyAddOrEdit

    Public CodeWithParent As Boolean
    ''' <summary>
    ''' Number of characters that one tree level adds to FNodeKey, so a node key's length divided by
    ''' this gives its depth.
    ''' </summary>
    Public NodeKeyLength As Short
    Public RecordViewProtect As Integer
    Private FParentNodeKey As String
    Private FParentCode As String
    Private FFormat As String
    ''' <summary>
    ''' Parent code and name as loaded, compared in OK to decide whether the parent must be resolved
    ''' again and whether node keys and full names must be rebuilt.
    ''' </summary>
    Private FOldParentCode As String
    Private FOldName As String

    ''' <summary>
    ''' Class settings read from t_itemclass: the per-level code format rule, the maximum depth (0
    ''' means no limit), whether data may only hang on leaf groups, and the data table checked by
    ''' that rule and by the F2 picker.
    ''' </summary>
    Private GroupCodeRule As String
    Private GroupLevels As Integer
    Private DataMustAtLeaf As Boolean
    Private SQLTableName As String

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub txtCode_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCode.LostFocus
        ' Refills a blank code with the localized "auto" text, so the field is never left empty
        ' when focus leaves it.
        If Trim(txtCode.Text) = "" Then
            txtCode.Text = ModMain.EasyUser.GetLanguageText("Bill.Component.DataWindow.AutoCode", "自动")
        End If
    End Sub

    Private Sub FrmBasicClassNodeEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dr As DataRow
        ModMain.EasyUser.SetFormLanguage("Basic.FrmBasicClassNodeEdit", Me)
        ModMain.EasyUser.SetSkin(Me)
        ' Non-administrators, and every Add, lose the ID and node-key fields, and the buttons and
        ' form shrink to close the gap.
        If Not ModMain.EasyUser.CheckIsAdministrator(ModMain.UserID, False) Or Me.EditMode = Easy.Win.EasyUser.DBKeyAddOrEdit.Add Then
            Me.lblID.Visible = False
            Me.txtID.Visible = False
            Me.lblNodeKey.Visible = False
            Me.txtNodeKey.Visible = False
            Me.btnOk.Top = 108
            Me.btnCancel.Top = 108
            Me.Height = 168
        End If
        ' In Add mode the class settings come straight from the caller-supplied FClassID; in Edit
        ' mode the group row is read first and its FItemClassID selects the class.
        If Me.EditMode = Easy.Win.EasyUser.DBKeyAddOrEdit.Add Then
            dr = ModMain.CnnMain.GetSingleRow("Select FName,FGroupLevels,FGroupCodeRule,FNodeKeyLength,FDataMustAtLeaf,FSQLTableName From t_itemclass Where FItemClassID='" + EasyFC.SQLEncode(Me.FClassID) + "'")
            Me.FClassName = Trim(CStr(dr.Item("FName")))
            Me.GroupLevels = CInt(dr.Item("FGroupLevels"))
            Me.GroupCodeRule = CStr(dr.Item("FGroupCodeRule"))
            Me.NodeKeyLength = CShort(dr.Item("FNodeKeyLength"))
            Me.DataMustAtLeaf = CBool(dr.Item("FDataMustAtLeaf"))
            Me.SQLTableName = CStr(dr.Item("FSQLTableName"))
            Me.Text = Me.FClassName + ModMain.EasyUser.GetLanguageText("Basic.FrmBasicClassNodeEdit.String1", "组") + "--" + ModMain.EasyUser.GetLanguageText("Basic.FrmBasicClassNodeEdit.String2", "新增")
            Me.txtCode.Text = ModMain.EasyUser.GetLanguageText("Bill.Component.DataWindow.AutoCode", "自动")

        Else
            dr = ModMain.CnnMain.GetSingleRow("Select FItemClassID,FParentID,FID,FCode,FName,FNodeKey From t_ItemGroup Where FID=" & Me.FItemID)
            If Not dr Is Nothing Then
                Me.FClassID = CStr(dr.Item("FItemClassID"))
                Me.FParentID = CInt(dr.Item("Fparentid"))
                Me.txtCode.Text = CStr(dr.Item("FCode"))
                Me.txtName.Text = CStr(dr.Item("FName"))
                Me.txtID.Text = CStr(dr.Item("FID"))
                Me.txtNodeKey.Text = CStr(dr.Item("FNodeKey"))
            Else
                ' A missing group row ends loading here, before any class or parent lookup runs.
                MsgBox("指定数据不存在！", MsgBoxStyle.Exclamation, ModMain.EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                Me.Close() : Exit Sub
            End If
            dr = ModMain.CnnMain.GetSingleRow("Select FName,FGroupLevels,FGroupCodeRule,FNodeKeyLength,FDataMustAtLeaf,FSQLTableName From t_itemclass Where FItemClassID='" + EasyFC.SQLEncode(Me.FClassID) + "'")
            If Not dr Is Nothing Then
                Me.FClassName = Trim(CStr(dr.Item("FName")))
                Me.GroupLevels = CInt(dr.Item("FGroupLevels"))
                Me.GroupCodeRule = CStr(dr.Item("FGroupCodeRule"))
                Me.NodeKeyLength = CShort(dr.Item("FNodeKeyLength"))
                Me.DataMustAtLeaf = CBool(dr.Item("FDataMustAtLeaf"))
                Me.SQLTableName = CStr(dr.Item("FSQLTableName"))
            End If
            Me.Text = Me.FClassName + ModMain.EasyUser.GetLanguageText("Basic.FrmBasicClassNodeEdit.String1", "组") + "--" + ModMain.EasyUser.GetLanguageText("Basic.FrmBasicClassNodeEdit.String3", "修改")
        End If
        ' Caches the parent's code and node key; OK builds the child's code prefix and node-key
        ' prefix from them.
        If Me.FParentID > 0 Then
            dr = ModMain.CnnMain.GetSingleRow("Select FCode,FNodeKey From t_ItemGroup Where FID=" & Me.FParentID)
            If Not dr Is Nothing Then
                Me.FParentCode = Trim(CStr(dr.Item("FCode")))
                Me.FParentNodeKey = Trim(CStr(dr.Item("FNodeKey")))
            End If
        Else
            Me.FParentCode = "" : Me.FParentNodeKey = ""
        End If
        ' The parent picker lists only groups of the same class, ordered by code.
        Me.txtParentCode.Connection = ModMain.CnnAccount
        Me.txtParentCode.SourceString = "Select * from t_ItemGroup Where FItemClassID='" + EasyFC.SQLEncode(Me.FClassID) + "' Order by FCode"
        Me.txtParentCode.Text = FParentCode
        Me.txtCode.SelectAll()
        ' Snapshot taken after all fields are filled, so OK can detect edits to the parent or the
        ' name.
        Me.FOldParentCode = Me.FParentCode
        Me.FOldName = Me.txtName.Text
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim args As EventHandler.BasicSaveGroupNodeEventArgs
        Dim dbkey As String
        Dim nodekey As String = Nothing
        Dim nodekey_lvl As String

        If Trim(Me.txtCode.Text) = "" Then
            MsgBox(ModMain.EasyUser.GetLanguageText("Basic.FrmBasicClassNodeEdit.Prompt1", "请输入组代码！"), MsgBoxStyle.Exclamation, ModMain.EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Me.txtCode.Focus() : Exit Sub
        End If
        If Trim(Me.txtName.Text) = "" Then
            MsgBox(ModMain.EasyUser.GetLanguageText("Basic.FrmBasicClassNodeEdit.Prompt2", "请输入组名称！"), MsgBoxStyle.Exclamation, ModMain.EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Me.txtName.Focus() : Exit Sub
        End If
        Dim dr As DataRow
        ' The parent is looked up again only when its code text differs, ignoring case, from the
        ' loaded one; otherwise the cached parent ID and node key are kept.
        If LCase(Me.FOldParentCode) <> LCase(Trim(Me.txtParentCode.Text)) Then
            If Trim(Me.txtParentCode.Text) <> "" Then
                dr = ModMain.CnnMain.GetSingleRow("Select FID,FNodeKey From t_ItemGroup Where FItemClassID='" + EasyFC.SQLEncode(Me.FClassID) + "' And FCode='" + EasyFC.SQLEncode(Trim(Me.txtParentCode.Text)) + "'")
                If dr Is Nothing Then
                    MsgBox(ModMain.EasyUser.GetLanguageText("Basic.FrmBasicClassNodeEdit.Prompt3", "指定上级组不存在，请仔细检查！"), MsgBoxStyle.Exclamation, ModMain.EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                    Me.txtParentCode.Focus()
                    Exit Sub
                Else
                    If Me.EditMode = Easy.Win.EasyUser.DBKeyAddOrEdit.Edit Then
                        ' Counts rows whose key equals the chosen parent's key and also starts
                        ' with this group's key. That is true exactly when the new parent is this
                        ' group or one of its descendants, which would form a cycle.
                        If ModMain.CnnMain.GetSingleValue("select count(*) from t_ItemGroup Where FNodeKey like '" + EasyFC.SQLEncode(Me.txtNodeKey.Text) + "%' And FNodeKey='" & EasyFC.SQLEncode(CStr(dr.Item("FNodeKey"))) & "'") > 0 Then
                            MsgBox(ModMain.EasyUser.GetLanguageText("Basic.FrmBasicClassNodeEdit.Prompt4", "不能将自身或下级组设为上级组！"), MsgBoxStyle.Exclamation, ModMain.EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                            Exit Sub
                        End If
                    End If
                    If Me.GroupLevels > 0 Then
                        ' Parent depth is its node-key length divided by NodeKeyLength. With
                        ' NodeKeyLength 4 and an 8-character parent key the depth is 2, so with
                        ' GroupLevels 2 the child would be level 3 and is refused.
                        If Len(Trim(CStr(dr.Item("FNodeKey")))) / Me.NodeKeyLength >= Me.GroupLevels Then
                            MsgBox(ModMain.EasyUser.GetLanguageText("Basic.FrmBasicClassNodeEdit.Prompt5", "本基础资料数据组别设置级数不能超过 ") + CStr(Me.GroupLevels) + ModMain.EasyUser.GetLanguageText("Basic.FrmBasicClassNodeEdit.Prompt6", " 级！"), MsgBoxStyle.Exclamation, ModMain.EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                            Exit Sub
                        End If
                    End If
                    Me.FParentID = CInt(dr.Item("FID"))
                    Me.FParentCode = Trim(Me.txtParentCode.Text)
                    Me.FParentNodeKey = Trim(CStr(dr.Item("FNodeKey")))
                End If
            Else
                ' An emptied parent code turns the group into a root group.
                Me.FParentID = 0 : Me.FParentCode = "" : Me.FParentNodeKey = ""
            End If
        End If

        ' Chooses the code format for the new level by passing GroupCodeRule, the ">" separator
        ' and the level number to GetSubString. For a 6-character parent key with NodeKeyLength 3
        ' the level is 6/3+1 = 3; a blank result falls back to "##".
        nodekey_lvl = EasyFC.GetSubString(Me.GroupCodeRule, ">", CShort((Len(Me.FParentNodeKey) / Me.NodeKeyLength) + 1))
        If Trim(nodekey_lvl) = "" Then nodekey_lvl = "##"
        If Me.DataMustAtLeaf Then
            ' Under the leaf rule, a parent that already owns records in the class's data table
            ' may not receive child groups.
            If ModMain.CnnMain.GetSingleValue("Select count(*) from " + Me.SQLTableName + " Where FParentID=" & Me.FParentID) > 0 Then
                MsgBox(ModMain.EasyUser.GetLanguageText("Basic.FrmBasicClassNodeEdit.Prompt7", "指定上级组中已存在数据，不能在此组中再添加下级组！"), MsgBoxStyle.Exclamation, ModMain.EasyUser.GetLanguageText("MsgBoxTitle", "提示")) : Exit Sub
            End If
        End If
        If Me.EditMode = Easy.Win.EasyUser.DBKeyAddOrEdit.Add Then
            ' The code is validated or generated within this class, using the level format and the
            ' parent code as prefix when CodeWithParent is set; Edit excludes this group's own row
            ' from the uniqueness check.
            dbkey = ModMain.EasyUser.GetDBKey("t_itemgroup", "FCode", Easy.Win.EasyUser.DBKeyDataType.[String], Me.txtCode.Text, nodekey_lvl, CStr(IIf(Me.CodeWithParent, Me.FParentCode, "")), False, True, Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "FItemClassID='" + EasyFC.SQLEncode(FClassID) + "'", "", "此代码已使用！")
            ' The node key is only generated for a new group: one NodeKeyLength-wide segment
            ' appended to the parent's node key.
            nodekey = ModMain.EasyUser.GetDBKey("t_itemgroup", "FNodeKey", Easy.Win.EasyUser.DBKeyDataType.[String], "自动", StrDup(CInt(Me.NodeKeyLength), "#"), Me.FParentNodeKey, False, True, Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "FItemClassID='" + EasyFC.SQLEncode(FClassID) + "'", StrDup(CInt(Me.NodeKeyLength), "0"), "此代码已使用！")
        Else
            dbkey = ModMain.EasyUser.GetDBKey("t_itemgroup", "FCode", Easy.Win.EasyUser.DBKeyDataType.[String], Me.txtCode.Text, nodekey_lvl, CStr(IIf(Me.CodeWithParent, Me.FParentCode, "")), False, True, Easy.Win.EasyUser.DBKeyAddOrEdit.Edit, "", "FID<>" & Me.FItemID & " And FItemClassID='" + EasyFC.SQLEncode(FClassID) + "'", "", "此代码已使用！")
        End If
        ' An empty result from GetDBKey means the code was rejected, so the save stops before any
        ' write.
        If dbkey = "" Then Me.txtCode.Focus() : Exit Sub
        If Me.EditMode = Easy.Win.EasyUser.DBKeyAddOrEdit.Add Then
            ' The new ID is allocated from t_item and shared by both inserted rows; 0 signals
            ' failure and aborts.
            Me.FItemID = CInt(Val(ModMain.EasyUser.GetDBKey("t_item", "FID", Easy.Win.EasyUser.DBKeyDataType.Numeric, "自动", "", "", False, True, Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "", "", "此代码已使用！")))
            If Me.FItemID = 0 Then Exit Sub
        End If
        args = New EventHandler.BasicSaveGroupNodeEventArgs
        args.ItemClassID = Me.FClassID : args.ID = Me.FItemID : args.ParentID = Me.FParentID : args.EditMode = Me.EditMode
        ' The before-save hook runs before any transaction or write, so a cancel here needs no
        ' rollback.
        ModMain.IEventHandler._BasicBeforeSaveGoupNode(args)
        If args.Cancel Then args = Nothing : Exit Sub
        args = Nothing
        ' Joins a transaction that is already open instead of starting a nested one.
        If Not ModMain.CnnMain.TransBegined Then ModMain.CnnMain.BeginTrans()
        Try
            Dim str_parent_fullname As String, str_viewableusers As String
            Dim str_sql As String
            ' The parent's full name is used as the path prefix; the backslash is added only under
            ' a real parent, so a root group's full name is just its own name and "A\B" plus "C"
            ' becomes "A\B\C".
            str_parent_fullname = CStr(ModMain.CnnMain.GetSingleValue("Select FFullName from t_ItemGroup Where FID=" & Me.FParentID))
            If Me.EditMode = Easy.Win.EasyUser.DBKeyAddOrEdit.Add Then
                If Me.FParentID > 0 Then
                    ' A new group inherits its parent's viewable-users list; a root group gets
                    ' only the current user's ID.
                    str_viewableusers = CStr(ModMain.CnnMain.GetSingleValue("Select IsNull(FViewableUsers,'') from t_ItemGroup Where FID=" & Me.FParentID))
                Else
                    str_viewableusers = CStr(ModMain.UserID)
                End If
                ' The group is written to both t_Item and t_ItemGroup under the same ID, code,
                ' full name and node key; the t_Item row gets FDetail 0.
                str_sql = "INSERT INTO t_Item(" & _
                    "FID,FCode,FName,FFullName,FParentID,FNodeKey,FDetail,FItemClassID,FViewableUsers" & _
              ")  VALUES (" & _
                   Me.FItemID & ", '" & EasyFC.SQLEncode(dbkey) & "', '" & EasyFC.SQLEncode(Me.txtName.Text) & "','" & EasyFC.SQLEncode(str_parent_fullname) & IIf(Me.FParentID > 0, "\", "") & EasyFC.SQLEncode(Me.txtName.Text) & "'," & Me.FParentID & ",'" & nodekey & "',0,'" & EasyFC.SQLEncode(Me.FClassID) & "','" & EasyFC.SQLEncode(str_viewableusers) & "')"
                ModMain.CnnMain.Execute(str_sql)
                str_sql = "INSERT INTO t_ItemGroup(" & _
                    "FID,FCode,FName,FFullName,FParentID,FNodeKey,FItemClassID,FViewableUsers" & _
              ")  VALUES (" & _
                   Me.FItemID & ", '" & EasyFC.SQLEncode(dbkey) & "', '" & EasyFC.SQLEncode(Me.txtName.Text) & "','" & EasyFC.SQLEncode(str_parent_fullname) & IIf(Me.FParentID > 0, "\", "") & EasyFC.SQLEncode(Me.txtName.Text) & "'," & Me.FParentID & ",'" & nodekey & "','" & EasyFC.SQLEncode(Me.FClassID) & "','" & EasyFC.SQLEncode(str_viewableusers) & "')"
                ModMain.CnnMain.Execute(str_sql)
            Else
                ' Both tables get the same parent, code and name so they stay in step.
                ModMain.CnnMain.Execute("Update t_Item set FParentID=" & Me.FParentID & ",FCode='" & EasyFC.SQLEncode(dbkey) & "',FName='" & EasyFC.SQLEncode(Me.txtName.Text) & "' where FID=" & Me.FItemID)
                ModMain.CnnMain.Execute("Update t_ItemGroup set FParentID=" & Me.FParentID & ",FCode='" & EasyFC.SQLEncode(dbkey) & "',FName='" & EasyFC.SQLEncode(Me.txtName.Text) & "' where FID=" & Me.FItemID)
                If Me.FOldParentCode <> Trim(Me.txtParentCode.Text) Then
                    ' After a move, UpdateNodeKey rebuilds the node key under the new parent's
                    ' key; a failure rolls back both updates.
                    If Not ModBase.UpdateNodeKey("t_ItemGroup", Me.FItemID, Me.FParentNodeKey, Me.NodeKeyLength) Then
                        ModMain.CnnMain.RollbackTrans()
                        Exit Sub
                    End If
                End If
                If Me.FOldParentCode <> Trim(Me.txtParentCode.Text) Or Me.FOldName <> Trim(Me.txtName.Text) Then
                    ' Full names are refreshed when the parent or name changed; a failure rolls
                    ' back the whole save.
                    If Not ModBase.UpdateFullName("t_ItemGroup", Me.FItemID, str_parent_fullname & IIf(Me.FParentID > 0, "\", "") & Me.txtName.Text) Then
                        ModMain.CnnMain.RollbackTrans()
                        Exit Sub
                    End If
                End If
            End If
            args = New EventHandler.BasicSaveGroupNodeEventArgs
            args.ItemClassID = Me.FClassID : args.ID = Me.FItemID : args.ParentID = Me.FParentID : args.EditMode = Me.EditMode
            ' The after-save hook runs inside the open transaction, so its cancel still undoes
            ' every write.
            ModMain.IEventHandler._BasicAfterSaveGoupNode(args)
            If args.Cancel Then
                If ModMain.CnnMain.TransBegined Then
                    ModMain.CnnMain.RollbackTrans()
                End If : Exit Sub
            Else
                If ModMain.CnnMain.TransBegined Then ModMain.CnnMain.CommitTrans()
            End If
            ' Exposes the saved group's ID to code that runs after the dialog closes.
            ModMain.EditItemID = Me.FItemID
            If Me.EditMode = Easy.Win.EasyUser.DBKeyAddOrEdit.Add Then
                ModMain.EasyUser.WriteOperateLog("新增" & Me.FClassName & "组：" & Me.txtName.Text & "，内码：" & Me.FItemID, 0)
            Else
                ModMain.EasyUser.WriteOperateLog("修改" & Me.FClassName & "组：" & Me.txtName.Text & "，内码：" & Me.FItemID, 0)
            End If
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
            args = Nothing
        Catch err As Exception
            ' Any failure in the writes or hooks rolls back an open transaction, and the dialog
            ' stays open.
            If ModMain.CnnMain.TransBegined Then
                ModMain.CnnMain.RollbackTrans()
            End If
            MsgBox("保存组别数据错误，信息：" + err.Message, MsgBoxStyle.Exclamation, ModMain.EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
        End Try
    End Sub

    Private Sub FrmBasicClassNodeEdit_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        ' Enter moves focus to the next control in tab order instead of submitting the form.
        If e.KeyCode = Keys.Enter Then
            Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
        End If
    End Sub

    Private Sub txtParentCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtParentCode.KeyDown
        If e.KeyCode = Keys.F2 Then
            ' F2 opens a node-key picker over the class's data table; the FID of its first row
            ' becomes the parent field's value.
            Dim dt As DataTable = ModBase.NodeKeySelect(Me.SQLTableName, False, True, False)
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                Me.txtParentCode.Value(True) = dt.Rows(0).Item("FID")
            End If
            dt = Nothing
        End If
    End Sub
End Class
