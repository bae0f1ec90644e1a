''' <summary>
''' 用户属性：新增用户(放入用户组 ParentID)或修改用户 UserID：名称、密码(以 Cryptogram 存放)、对应员工、说明、禁用。
''' 保存前后发出 BeforeSaveUser 和 AfterSaveUser。
''' </summary>
Friend Class frmUserProperty
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When above zero, a new user is also linked to this group in the same transaction. It is
    ''' ignored when editing.
    ''' </summary>
    Friend ParentID As Integer
    ''' <summary>
    ''' Zero selects add mode in both Load and btnOK_Click. After a successful insert, btnOK_Click
    ''' overwrites it with the generated id.
    ''' </summary>
    Friend UserID As Integer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents txtPWD As System.Windows.Forms.TextBox
    Friend WithEvents txtPWD2 As System.Windows.Forms.TextBox
    Friend WithEvents cmbEmployee As System.Windows.Forms.ComboBox
    Friend WithEvents txtComment As System.Windows.Forms.TextBox
    Friend WithEvents chkDisabled As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    ''' <summary>
    ''' Runs parallel to cmbEmployee.Items, so a combo index is also an index here. Entry 0 is the
    ''' blank choice and maps to employee id 0.
    ''' </summary>
    Private EmployeeIDs As New List(Of Integer)
    Private OldPwd As String = ""

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label : Me.Label2 = New System.Windows.Forms.Label : Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label : Me.Label5 = New System.Windows.Forms.Label
        Me.txtUserName = New System.Windows.Forms.TextBox : Me.txtPWD = New System.Windows.Forms.TextBox : Me.txtPWD2 = New System.Windows.Forms.TextBox
        Me.cmbEmployee = New System.Windows.Forms.ComboBox : Me.txtComment = New System.Windows.Forms.TextBox : Me.chkDisabled = New System.Windows.Forms.CheckBox
        Me.btnOK = New System.Windows.Forms.Button : Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.Label1.SetBounds(12, 15, 80, 20) : Me.Label1.Text = "用户名称："
        Me.txtUserName.SetBounds(95, 12, 220, 21) : Me.txtUserName.Name = "txtUserName"
        Me.Label2.SetBounds(12, 45, 80, 20) : Me.Label2.Text = "密码："
        Me.txtPWD.SetBounds(95, 42, 220, 21) : Me.txtPWD.UseSystemPasswordChar = True : Me.txtPWD.Name = "txtPWD"
        Me.Label3.SetBounds(12, 75, 80, 20) : Me.Label3.Text = "确认密码："
        Me.txtPWD2.SetBounds(95, 72, 220, 21) : Me.txtPWD2.UseSystemPasswordChar = True : Me.txtPWD2.Name = "txtPWD2"
        Me.Label4.SetBounds(12, 105, 80, 20) : Me.Label4.Text = "员工："
        Me.cmbEmployee.SetBounds(95, 102, 220, 21) : Me.cmbEmployee.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList : Me.cmbEmployee.Name = "cmbEmployee"
        Me.Label5.SetBounds(12, 135, 80, 20) : Me.Label5.Text = "说明："
        Me.txtComment.SetBounds(95, 132, 220, 21) : Me.txtComment.Name = "txtComment"
        Me.chkDisabled.SetBounds(95, 160, 120, 20) : Me.chkDisabled.Text = "禁用" : Me.chkDisabled.Name = "chkDisabled"
        Me.btnOK.SetBounds(159, 192, 75, 25) : Me.btnOK.Text = "确定(&O)" : Me.btnOK.Name = "btnOK"
        Me.btnCancel.SetBounds(240, 192, 75, 25) : Me.btnCancel.Text = "取消(&C)" : Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ClientSize = New System.Drawing.Size(330, 228)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.txtUserName, Me.Label2, Me.txtPWD, Me.Label3, Me.txtPWD2, Me.Label4, Me.cmbEmployee, Me.Label5, Me.txtComment, Me.chkDisabled, Me.btnOK, Me.btnCancel})
        Me.AcceptButton = Me.btnOK : Me.CancelButton = Me.btnCancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False : Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "frmUserProperty"
        Me.Text = "用户属性"
        Me.ResumeLayout(False)
    End Sub

    Private Sub frmUserProperty_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetFormLanguage("User.frmUserProperty", LanguageName, Me)
        SetSkin(Me, ModSkin.Skin)
        ' The blank placeholder is added first so both lists stay aligned even when the employee
        ' query fails.
        EmployeeIDs.Add(0) : cmbEmployee.Items.Add("")
        Try
            ' If the query throws, the error is ignored and only the blank entry remains
            ' selectable.
            For Each Row As DataRow In m_Cnn.GetDataTable("Select FID,FName from t_Employee Order by FName").Rows
                EmployeeIDs.Add(Row("FID")) : cmbEmployee.Items.Add(Row("FName"))
            Next
        Catch
        End Try
        If UserID = 0 Then
            Me.Text &= "—" & GetLanguageText("User.frmUserProperty.New", "新增")
            cmbEmployee.SelectedIndex = 0
        Else
            Me.Text &= "—" & GetLanguageText("User.frmUserProperty.Edit", "修改")
            ' The IsNull defaults keep DBNull out of the text and combo assignments below. If no
            ' row is found, the form stays open with empty fields.
            Dim Row As DataRow = m_Cnn.GetSingleRow("Select FUserName,IsNull(FPwd,'') as FPwd,IsNull(FEmpID,0) as FEmpID,IsNull(FComment,'') as FComment,FDisabled from t_User Where FID=" & UserID)
            If Row Is Nothing Then Exit Sub
            txtUserName.Text = Row("FUserName")
            OldPwd = Row("FPwd")
            ' The same Cryptogram call is used when saving. Both boxes get the same text, so an
            ' unchanged password passes the match check.
            txtPWD.Text = Cryptogram(OldPwd) : txtPWD2.Text = txtPWD.Text
            ' IndexOf gives -1 for an employee id not in the list, and Max turns that into the
            ' blank entry.
            cmbEmployee.SelectedIndex = Math.Max(EmployeeIDs.IndexOf(Row("FEmpID")), 0)
            txtComment.Text = Row("FComment")
            chkDisabled.Checked = CBool(Row("FDisabled"))
            '系统预设用户不能改名
            txtUserName.ReadOnly = UserID <= 2
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If Trim(txtUserName.Text) = "" Then
            MsgBox(GetLanguageText("User.frmUserProperty.Prompt1", "请输入用户名称！"), MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If
        If txtPWD.Text <> txtPWD2.Text Then
            MsgBox(GetLanguageText("User.frmUserProperty.Prompt2", "两次输入的密码不一致！"), MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If
        ' FID<>UserID excludes the edited record itself. For a new user, UserID is 0, so every row
        ' is compared.
        If Val(IsNullValue(GetValue(m_Cnn, "Select count(*) from t_User Where FUserName=@p0 And FID<>@p1", Trim(txtUserName.Text), UserID))) > 0 Then
            MsgBox(GetLanguageText("User.frmUserProperty.Prompt3", "该用户名称已存在！"), MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If
        Dim ee As New EventHandler.SaveUserEventArgs
        ee.EditMode = IIf(UserID = 0, EventHandler.EditModeEnum.Add, EventHandler.EditModeEnum.Edit)
        ee.UserID = UserID
        ' Max guards against SelectedIndex -1 when nothing is selected.
        ee.EmployeeID = EmployeeIDs(Math.Max(cmbEmployee.SelectedIndex, 0))
        ee.Disable = chkDisabled.Checked
        ' The @EmpID parameter is read back from ee.EmployeeID below, so a BeforeSaveUser handler
        ' can change the employee that is saved.
        m_EventHandler._BeforeSaveUser(ee)
        ' A cancelled save stops before any database work.
        If ee.Cancel Then Exit Sub
        Try
            m_Cnn.BeginTrans()
            Dim IsNew As Boolean = UserID = 0
            ' The id is max(FID)+1, read inside the transaction. An empty table gives 1.
            If IsNew Then UserID = Val(IsNullValue(m_Cnn.GetSingleValue("Select IsNull(max(FID),0)+1 from t_User")))
            Dim Paras As New EasyDBConnection.ParameterCollection
            Paras.Add("@ID", UserID, System.Data.SqlDbType.Int)
            Paras.Add("@Name", Trim(txtUserName.Text), System.Data.SqlDbType.NVarChar)
            Paras.Add("@Pwd", Cryptogram(txtPWD.Text), System.Data.SqlDbType.NVarChar)
            Paras.Add("@EmpID", ee.EmployeeID, System.Data.SqlDbType.Int)
            Paras.Add("@Comment", txtComment.Text, System.Data.SqlDbType.NVarChar)
            Paras.Add("@Disabled", IIf(chkDisabled.Checked, 1, 0), System.Data.SqlDbType.Int)
            If IsNew Then
                m_Cnn.Execute("Insert Into t_User(FID,FUserName,FPwd,FEmpID,FComment,FDisabled)Values(@ID,@Name,@Pwd,@EmpID,@Comment,@Disabled)", Paras)
                If ParentID > 0 Then
                    Dim Paras2 As New EasyDBConnection.ParameterCollection
                    Paras2.Add("@GroupID", ParentID, System.Data.SqlDbType.Int)
                    Paras2.Add("@UserID", UserID, System.Data.SqlDbType.Int)
                    m_Cnn.Execute("Insert Into t_UserGroupRelation(FUserGroupID,FUserID)Values(@GroupID,@UserID)", Paras2)
                End If
            Else
                m_Cnn.Execute("Update t_User Set FUserName=@Name,FPwd=@Pwd,FEmpID=@EmpID,FComment=@Comment,FDisabled=@Disabled Where FID=@ID", Paras)
            End If
            m_Cnn.CommitTrans()
            ' The log is written only after the commit succeeds.
            WriteOperateLog(IIf(IsNew, "新增用户：", "修改用户：") & Trim(txtUserName.Text), 0, Nothing)
        Catch ex As Exception
            ' The dialog stays open after a rollback, so the user can retry or cancel.
            If m_Cnn.TransBegined Then m_Cnn.RollbackTrans()
            MsgBox("保存用户出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End Try
        ' After an insert this carries the new id, so AfterSaveUser sees the saved record's key.
        ee.UserID = UserID
        m_EventHandler._AfterSaveUser(ee)
        ' Setting DialogResult closes the modal dialog with OK.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
End Class
