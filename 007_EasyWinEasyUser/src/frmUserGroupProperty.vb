''' <summary>
''' 用户组属性：新增用户组(在 ParentID 之下)或修改用户组 GroupID：名称和说明；全名(FFullName)为上级组全名加 \ 加名称。
''' 保存前后发出 BeforeSaveUserGroup 和 AfterSaveUserGroup。
''' </summary>
Friend Class frmUserGroupProperty
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The caller sets this for a new group. In edit mode Load overwrites it from the stored row, 0
    ''' when there is no parent.
    ''' </summary>
    Friend ParentID As Integer
    ''' <summary>
    ''' 0 means add. btnOK_Click replaces it with the allocated ID, so AfterSaveUserGroup sees the
    ''' real group.
    ''' </summary>
    Friend GroupID As Integer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtGroupName As System.Windows.Forms.TextBox
    Friend WithEvents txtComment As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label : Me.Label2 = New System.Windows.Forms.Label
        Me.txtGroupName = New System.Windows.Forms.TextBox : Me.txtComment = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button : Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.Label1.SetBounds(12, 15, 80, 20) : Me.Label1.Text = "用户组名称："
        Me.txtGroupName.SetBounds(95, 12, 220, 21) : Me.txtGroupName.Name = "txtGroupName"
        Me.Label2.SetBounds(12, 45, 80, 20) : Me.Label2.Text = "说明："
        Me.txtComment.SetBounds(95, 42, 220, 21) : Me.txtComment.Name = "txtComment"
        Me.btnOK.SetBounds(159, 78, 75, 25) : Me.btnOK.Text = "确定(&O)" : Me.btnOK.Name = "btnOK"
        Me.btnCancel.SetBounds(240, 78, 75, 25) : Me.btnCancel.Text = "取消(&C)" : Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ClientSize = New System.Drawing.Size(330, 115)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.txtGroupName, Me.Label2, Me.txtComment, Me.btnOK, Me.btnCancel})
        Me.AcceptButton = Me.btnOK : Me.CancelButton = Me.btnCancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False : Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "frmUserGroupProperty"
        Me.Text = "用户组属性"
        Me.ResumeLayout(False)
    End Sub

    Private Sub frmUserGroupProperty_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetFormLanguage("User.frmUserGroupProperty", LanguageName, Me)
        SetSkin(Me, ModSkin.Skin)
        If GroupID <> 0 Then
            Dim Row As DataRow = m_Cnn.GetSingleRow("Select FGroupName,IsNull(FComment,'') as FComment,IsNull(FParentID,0) as FParentID from t_UserGroup Where FID=" & GroupID)
            ' If the row is missing, the fields stay empty and GroupID stays nonzero, so OK still
            ' takes the edit path.
            If Row Is Nothing Then Exit Sub
            txtGroupName.Text = Row("FGroupName")
            txtComment.Text = Row("FComment")
            ParentID = Row("FParentID")
            '系统预设用户组不能改名
            txtGroupName.ReadOnly = GroupID <= 2
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim Name As String = Trim(txtGroupName.Text)
        ' The backslash is rejected because FFullName uses it to separate levels.
        If Name = "" OrElse InStr(Name, "\") > 0 Then
            MsgBox(GetLanguageText("User.frmUserGroupProperty.Prompt1", "请输入用户组名称(不能含 \)！"), MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If
        ' Falls back to FGroupName when FFullName is null. With no parent row the result is empty
        ' and the full name is just Name, e.g. "North"; under parent "Sales" it becomes
        ' "Sales\North".
        Dim ParentFullName As String = IsNullValue(GetValue(m_Cnn, "Select IsNull(FFullName,FGroupName) from t_UserGroup Where FID=@p0", ParentID))
        Dim FullName As String = IIf(ParentFullName <> "", ParentFullName & "\", "") & Name
        Dim ee As New EventHandler.SaveUserGroupEventArgs
        ee.EditMode = IIf(GroupID = 0, EventHandler.EditModeEnum.Add, EventHandler.EditModeEnum.Edit)
        ee.UserGroupID = GroupID
        ' Handlers may cancel before any database work; for a new group they still see UserGroupID
        ' 0.
        m_EventHandler._BeforeSaveUserGroup(ee)
        If ee.Cancel Then Exit Sub
        Try
            m_Cnn.BeginTrans()
            Dim IsNew As Boolean = GroupID = 0
            Dim OldFullName As String = ""
            If IsNew Then
                ' The new ID is max+1, read inside the transaction. It is also written as FIndex,
                ' so the new group sorts after existing ones.
                GroupID = Val(IsNullValue(m_Cnn.GetSingleValue("Select IsNull(max(FID),0)+1 from t_UserGroup")))
            Else
                ' The old full name is read before the update, because the descendant rename below
                ' needs it.
                OldFullName = IsNullValue(GetValue(m_Cnn, "Select IsNull(FFullName,FGroupName) from t_UserGroup Where FID=@p0", GroupID))
            End If
            Dim Paras As New EasyDBConnection.ParameterCollection
            Paras.Add("@ID", GroupID, System.Data.SqlDbType.Int)
            Paras.Add("@Name", Name, System.Data.SqlDbType.NVarChar)
            Paras.Add("@FullName", FullName, System.Data.SqlDbType.NVarChar)
            Paras.Add("@Comment", txtComment.Text, System.Data.SqlDbType.NVarChar)
            Paras.Add("@ParentID", ParentID, System.Data.SqlDbType.Int)
            If IsNew Then
                m_Cnn.Execute("Insert Into t_UserGroup(FID,FGroupName,FFullName,FComment,FParentID,FIndex)Values(@ID,@Name,@FullName,@Comment,@ParentID,@ID)", Paras)
            Else
                m_Cnn.Execute("Update t_UserGroup Set FGroupName=@Name,FFullName=@FullName,FComment=@Comment Where FID=@ID", Paras)
                '下级组的全名随之改变
                If OldFullName <> "" AndAlso OldFullName <> FullName Then
                    Dim Paras2 As New EasyDBConnection.ParameterCollection
                    Paras2.Add("@New", FullName, System.Data.SqlDbType.NVarChar)
                    Paras2.Add("@Old", OldFullName, System.Data.SqlDbType.NVarChar)
                    Paras2.Add("@OldLike", OldFullName & "\%", System.Data.SqlDbType.NVarChar)
                    ' Renaming "Sales\North" to "Sales\East" turns child "Sales\North\A" into
                    ' "Sales\East" plus the text after len("Sales\North"), which is "\A". The "\%"
                    ' pattern matches only descendants, not "Sales\Northwest".
                    m_Cnn.Execute("Update t_UserGroup Set FFullName=@New+substring(FFullName,len(@Old)+1,len(FFullName)) Where FFullName like @OldLike", Paras2)
                End If
            End If
            m_Cnn.CommitTrans()
            WriteOperateLog(IIf(IsNew, "新增用户组：", "修改用户组：") & FullName, 0, Nothing)
        Catch ex As Exception
            ' RollbackTrans is called only when a transaction was begun. The error is shown and
            ' the dialog stays open.
            If m_Cnn.TransBegined Then m_Cnn.RollbackTrans()
            MsgBox("保存用户组出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End Try
        ' Set again after commit so AfterSaveUserGroup receives the newly allocated ID for an
        ' added group.
        ee.UserGroupID = GroupID
        m_EventHandler._AfterSaveUserGroup(ee)
        ' Reached only after a successful save, so a cancelled or failed save leaves the dialog
        ' open.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
End Class
