''' <summary>
''' 另存网格方案：以新名称(txtProjName)把 pForm 的当前设置存为私有(RadioButton1)或共享(RadioButton2)方案。
''' </summary>
Friend Class frmGridStyleProjNew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Must be set by the caller before OK is pressed. btnOK_Click reads pForm.GridID for every
    ''' query and hands the new scheme to pForm.UpdateGridStyle.
    ''' </summary>
    Friend pForm As frmGridSet
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtProjName As System.Windows.Forms.TextBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label : Me.txtProjName = New System.Windows.Forms.TextBox
        Me.RadioButton1 = New System.Windows.Forms.RadioButton : Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.btnOK = New System.Windows.Forms.Button : Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.Label1.SetBounds(12, 15, 70, 20) : Me.Label1.Text = "方案名称："
        Me.txtProjName.SetBounds(85, 12, 200, 21) : Me.txtProjName.Name = "txtProjName"
        Me.RadioButton1.SetBounds(85, 42, 80, 20) : Me.RadioButton1.Text = "私有" : Me.RadioButton1.Checked = True : Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton2.SetBounds(170, 42, 80, 20) : Me.RadioButton2.Text = "共享" : Me.RadioButton2.Name = "RadioButton2"
        Me.btnOK.SetBounds(129, 75, 75, 25) : Me.btnOK.Text = "确定(&O)" : Me.btnOK.Name = "btnOK"
        Me.btnCancel.SetBounds(210, 75, 75, 25) : Me.btnCancel.Text = "取消(&C)" : Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ClientSize = New System.Drawing.Size(300, 112)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.txtProjName, Me.RadioButton1, Me.RadioButton2, Me.btnOK, Me.btnCancel})
        Me.AcceptButton = Me.btnOK : Me.CancelButton = Me.btnCancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False : Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "frmGridStyleProjNew"
        Me.Text = "另存方案"
        Me.ResumeLayout(False)
    End Sub

    Private Sub frmGridStyleProjNew_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetFormLanguage("User.frmGridStyleProjNew", LanguageName, Me)
        '共享方案只有管理员可以建立
        RadioButton2.Enabled = ModSys.CheckIsAdministrator(Nothing, 0, False)
    End Sub

    ''' <summary>
    ''' The OK dialog result is set only on the last line, so each early Exit Sub (an empty name or
    ''' a duplicate name) leaves the dialog open for another try.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim Name As String = Trim(txtProjName.Text)
        If Name = "" Then
            MsgBox(GetLanguageText("User.frmGridStyleProjNew.Prompt1", "请输入方案名称！"), MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If
        ' A private scheme is stored under the login user's ID and a shared one under 0. For
        ' example, user 7 choosing 私有 gives FUserID=7, and choosing 共享 gives 0.
        Dim UserID As Integer = IIf(RadioButton1.Checked, m_LoginUserID, 0)
        ' The duplicate check is limited to the chosen owner, so user 7's private "A" and a shared
        ' "A" can both exist. Appending "" turns a Nothing LanguageName into an empty string for
        ' the parameter.
        If Val(IsNullValue(GetValue(m_Cnn, "Select count(*) from t_gridstyleproj Where FGridID=@p0 And FProjName=@p1 And FUserID=@p2 And FLanguageName=@p3", pForm.GridID, Name, UserID, LanguageName & ""))) > 0 Then
            MsgBox(GetLanguageText("User.frmGridStyleProjNew.Prompt2", "该方案名称已存在！"), MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If
        ' The index is taken over shared rows plus the login user's own rows, even when saving a
        ' shared scheme, so the new scheme follows everything this user sees. With shared max 3
        ' and private max 5 it gets 6; with no rows, IsNull gives 0+1=1.
        Dim Index As Integer = Val(IsNullValue(GetValue(m_Cnn, "Select IsNull(max(FIndex),0)+1 from t_gridstyleproj Where FGridID=@p0 And (FUserID=0 Or FUserID=@p1) And FLanguageName=@p2", pForm.GridID, m_LoginUserID, LanguageName & "")))
        Dim Paras As New EasyDBConnection.ParameterCollection
        Paras.Add("@UserID", UserID, System.Data.SqlDbType.Int)
        Paras.Add("@GridID", pForm.GridID, System.Data.SqlDbType.NVarChar)
        Paras.Add("@ProjName", Name, System.Data.SqlDbType.NVarChar)
        Paras.Add("@Language", LanguageName & "", System.Data.SqlDbType.NVarChar)
        Paras.Add("@Index", Index, System.Data.SqlDbType.Int)
        m_Cnn.Execute("Insert into t_gridstyleproj(FUserID,FGridID,FProjName,FLanguageName,FIndex)values(@UserID,@GridID,@ProjName,@Language,@Index)", Paras)
        ' The insert runs first, so the scheme row already exists when pForm stores its settings
        ' under (Name, UserID).
        pForm.UpdateGridStyle(Name, UserID)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
End Class
