''' <summary>
''' Publishes the conditions just taken by the filter or parameter dialog as a scheme expansion of
''' the query: a row of t_filterexpand (FFilterID "e-QueryType-QueryID") that holds the built
''' clauses and descriptions, and a copy of the local default scheme's rows under FProjName =
''' FProjID, which the dialogs and SetParametersForProj read back. The caller saves the local
''' default scheme and fills the clauses of ModMain before opening this form.
''' </summary>
Friend Class frmFilterProjExpToMenu
    Inherits System.Windows.Forms.Form

    '"w" 为过滤对话框，"p" 为参数对话框
    Friend Type As String
    ''' <summary>
    ''' QueryType and QueryID build both the expansion key "e-QueryType-QueryID" and the local
    ''' scheme key "w-QueryType-QueryID", so the caller must set them before OK is pressed.
    ''' </summary>
    Friend QueryID As String
    Friend QueryType As Integer
    Friend FilterParaDescFormat As String
    Friend FilterExpandToMyReportsAllow As Boolean

    Friend WithEvents txtProjName As System.Windows.Forms.TextBox
    Friend WithEvents txtButtonText As System.Windows.Forms.TextBox
    Friend WithEvents chkExpandToForm As System.Windows.Forms.CheckBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Private Label1 As System.Windows.Forms.Label
    Private Label2 As System.Windows.Forms.Label

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtProjName = New System.Windows.Forms.TextBox
        Me.txtButtonText = New System.Windows.Forms.TextBox
        Me.chkExpandToForm = New System.Windows.Forms.CheckBox
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "方案名称："
        Me.txtProjName.Location = New System.Drawing.Point(96, 12)
        Me.txtProjName.Name = "txtProjName"
        Me.txtProjName.Size = New System.Drawing.Size(220, 21)
        Me.txtProjName.TabIndex = 0
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "按钮文字："
        Me.txtButtonText.Location = New System.Drawing.Point(96, 42)
        Me.txtButtonText.Name = "txtButtonText"
        Me.txtButtonText.Size = New System.Drawing.Size(220, 21)
        Me.txtButtonText.TabIndex = 1
        Me.chkExpandToForm.AutoSize = True
        Me.chkExpandToForm.Checked = True
        Me.chkExpandToForm.Location = New System.Drawing.Point(96, 72)
        Me.chkExpandToForm.Name = "chkExpandToForm"
        Me.chkExpandToForm.TabIndex = 2
        Me.chkExpandToForm.Text = "显示到窗体的查询方案菜单"
        Me.btnOk.Location = New System.Drawing.Point(160, 104)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 3
        Me.btnOk.Text = "确定(&O)"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(241, 104)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "取消(&C)"
        Me.AcceptButton = Me.btnOk
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(330, 139)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.txtProjName, Me.Label2, Me.txtButtonText, Me.chkExpandToForm, Me.btnOk, Me.btnCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFilterProjExpToMenu"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "发布查询方案"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Private Sub frmFilterProjExpToMenu_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not EasyUser.Skin Is Nothing Then EasyUser.SetSkin(Me)
        If Not EasyUser.IsDefaultLanguage Then EasyUser.SetFormLanguage("Report.FilterDialog.FilterProjExpToMenu", Me)
        ' This runs at load, so a scheme name preset by the caller is copied into an empty button
        ' text, while a preset button text is kept.
        If txtButtonText.Text = "" Then txtButtonText.Text = txtProjName.Text
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Blanks around the name are trimmed first, so " A " and "A" count as the same name in the
        ' duplicate check.
        Dim ProjName As String = Trim(txtProjName.Text)
        If ProjName = "" Then
            MsgBox(EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt18", "请输入方案名称！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            txtProjName.Focus()
            Exit Sub
        End If
        Dim ExpandID As String = "e-" & QueryType & "-" & QueryID
        ' Names only need to be unique under one expansion key, so the same name can be used for
        ' another query.
        If Val(QueryValue(CnnMain, "Select count(*) from t_filterexpand Where FFilterID=@p0 And FProjName=@p1", ExpandID, ProjName) & "") > 0 Then
            MsgBox(EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt16", "该方案名称已存在！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            txtProjName.Focus()
            Exit Sub
        End If
        ' The scheme ID is sixteen digits, from the year down to hundredths of a second. Two
        ' publishes within the same hundredth would get the same ID.
        Dim ProjID As String = Format(Now, "yyyyMMddHHmmssff")
        ' With no rows for this key, max(FIndex) is Null, so Val("") gives 0 and the first scheme
        ' gets index 1. Later schemes take the maximum plus one, so 3 becomes 4.
        Dim Index As Integer = Val(QueryValue(CnnMain, "Select max(FIndex) from t_filterexpand Where FFilterID=@p0", ExpandID) & "") + 1
        ' Appending "" turns a Nothing clause or description into an empty string, so these
        ' columns get empty text rather than a null.
        ExecuteSQL(CnnMain, "Insert Into t_filterexpand(FFilterID,FProjID,FProjName,FFormButtonText,FExpandToForm,FIndex,FFilterSQL,FHavingSQL,FFilterDesc,FOrderBySQL,FOrderByDesc) Values(@p0,@p1,@p2,@p3,@p4,@p5,@p6,@p7,@p8,@p9,@p10)", _
            ExpandID, ProjID, ProjName, Trim(txtButtonText.Text), IIf(chkExpandToForm.Checked, 1, 0), Index, _
            WhereString & "", HavingString & "", WhereDepiction & "", OrderByString & "", OrderByDepiction & "")

        '本地默认方案的各行复制为扩展方案的内容
        Dim CnnLocal As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
        ' Without a local config connection, the expansion row stays saved but gets no detail or
        ' sort rows.
        If EasyUser.GetLocalConfigConnection(CnnLocal) Then
            Dim LocalID As String = "w-" & QueryType & "-" & QueryID
            ' Each copied row keeps its grid and index values. FProjName becomes ProjID, not the
            ' typed name.
            For Each Row As DataRow In QueryTable(CnnLocal, "Select * from t_filterprojDetail Where FFilterID=@p0 And FProjName=@p1 Order by FGridID,FIndex", LocalID, "默认方案").Rows
                ExecuteSQL(CnnMain, "Insert Into t_filterprojDetail(FFilterID,FProjName,FGridID,FIndex,FJoin,FFieldAlias,FOperater,FInputValue,FReturnValue,FDescriptValue) Values(@p0,@p1,@p2,@p3,@p4,@p5,@p6,@p7,@p8,@p9)", _
                    ExpandID, ProjID, Row("FGridID"), Row("FIndex"), Row("FJoin"), Row("FFieldAlias"), Row("FOperater"), Row("FInputValue"), Row("FReturnValue"), Row("FDescriptValue"))
            Next
            For Each Row As DataRow In QueryTable(CnnLocal, "Select * from t_filterprojSortFields Where FFilterID=@p0 And FProjName=@p1 Order by FIndex", LocalID, "默认方案").Rows
                ExecuteSQL(CnnMain, "Insert Into t_filterprojSortFields(FFilterID,FProjName,FIndex,FTableAlias,FFieldAlias,FSortType) Values(@p0,@p1,@p2,@p3,@p4,@p5)", _
                    ExpandID, ProjID, Row("FIndex"), Row("FTableAlias"), Row("FFieldAlias"), Row("FSortType"))
            Next
        End If
        ' Dispose runs whether or not the local connection was obtained.
        CnnLocal.Dispose()

        Dim e2 As New EventHandler.FilterExpandSetChangedEventArgs
        e2.m_QueryType = QueryType
        e2.m_QueryID = QueryID
        ' The event carries only QueryType and QueryID, which identify the query whose expansion
        ' set changed.
        IEventHandler._FilterExpandSetChanged(e2)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
