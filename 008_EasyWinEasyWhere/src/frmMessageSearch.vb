''' <summary>
''' The search conditions of the message list (EasyReport's frmMessageMgr builds the WHERE from
''' them): the sender (index 0 is all senders, the value is the user's FID), a send-time range
''' that applies when RadioButton2 is checked, and a word of the message text.
''' </summary>
Friend Class frmMessageSearch
    Inherits System.Windows.Forms.Form

    Friend WithEvents cmbUserName As System.Windows.Forms.ComboBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' While RadioButton2 is checked the send-time range applies. RadioButton1, checked at start,
    ''' means any time.
    ''' </summary>
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents DateTimePicker2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtTopic As System.Windows.Forms.TextBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Private Label1 As System.Windows.Forms.Label
    Private Label2 As System.Windows.Forms.Label
    Private Label3 As System.Windows.Forms.Label

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmbUserName = New System.Windows.Forms.ComboBox
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker
        Me.DateTimePicker2 = New System.Windows.Forms.DateTimePicker
        Me.txtTopic = New System.Windows.Forms.TextBox
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "发送人："
        Me.cmbUserName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbUserName.Location = New System.Drawing.Point(84, 12)
        Me.cmbUserName.Name = "cmbUserName"
        Me.cmbUserName.Size = New System.Drawing.Size(220, 20)
        Me.cmbUserName.TabIndex = 0
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(84, 44)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.TabIndex = 1
        Me.RadioButton1.Text = "所有时间"
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(184, 44)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.TabIndex = 2
        Me.RadioButton2.Text = "发送时间"
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 75)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "时间从："
        Me.DateTimePicker1.Enabled = False
        Me.DateTimePicker1.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.DateTimePicker1.Location = New System.Drawing.Point(84, 72)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(105, 21)
        Me.DateTimePicker1.TabIndex = 3
        Me.DateTimePicker2.Enabled = False
        Me.DateTimePicker2.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.DateTimePicker2.Location = New System.Drawing.Point(199, 72)
        Me.DateTimePicker2.Name = "DateTimePicker2"
        Me.DateTimePicker2.Size = New System.Drawing.Size(105, 21)
        Me.DateTimePicker2.TabIndex = 4
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 105)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "消息内容："
        Me.txtTopic.Location = New System.Drawing.Point(84, 102)
        Me.txtTopic.Name = "txtTopic"
        Me.txtTopic.Size = New System.Drawing.Size(220, 21)
        Me.txtTopic.TabIndex = 5
        Me.btnOk.Location = New System.Drawing.Point(148, 138)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 6
        Me.btnOk.Text = "确定(&O)"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(229, 138)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "取消(&C)"
        Me.AcceptButton = Me.btnOk
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(318, 173)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.cmbUserName, Me.RadioButton1, Me.RadioButton2, Me.Label2, Me.DateTimePicker1, Me.DateTimePicker2, Me.Label3, Me.txtTopic, Me.btnOk, Me.btnCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMessageSearch"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "消息查询"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Private Sub frmMessageSearch_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not EasyUser.Skin Is Nothing Then EasyUser.SetSkin(Me)
        If Not EasyUser.IsDefaultLanguage Then EasyUser.SetFormLanguage("Report.frmMessageSearch", Me)
        '第一项为全部发送人
        Dim Users As DataTable = QueryTable(CnnMain, "Select FID,FUserName from t_User Order by FUserName")
        ' An extra first row with FID 0 stands for all senders, so a SelectedValue of 0 means no
        ' sender condition.
        Dim AllRow As DataRow = Users.NewRow
        AllRow("FID") = 0
        AllRow("FUserName") = "(" & EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.All", "全部") & ")"
        Users.Rows.InsertAt(AllRow, 0)
        cmbUserName.DisplayMember = "FUserName"
        cmbUserName.ValueMember = "FID"
        cmbUserName.DataSource = Users
        cmbUserName.SelectedIndex = 0
        ' This is the first day of the current month. For example, on the 15th it is AddDays(1 -
        ' 15), or 14 days back. The default range therefore runs from the 1st to today.
        DateTimePicker1.Value = Today.AddDays(1 - Today.Day)
        DateTimePicker2.Value = Today
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        ' The pickers follow RadioButton2. RadioButton1 starts checked, so they start disabled,
        ' which matches the designer setting.
        DateTimePicker1.Enabled = RadioButton2.Checked
        DateTimePicker2.Enabled = RadioButton2.Checked
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' OK is set here because btnOk has no DialogResult of its own; Cancel comes from
        ' btnCancel's DialogResult.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
