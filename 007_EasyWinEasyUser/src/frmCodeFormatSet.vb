''' <summary>
''' 数据编码设置：t_DBKey 中各表关键字段的编码格式(FFormat，# 数字 @ 大写字母 * 小写字母 y m d 日期)和当前最大编码(FMaxKey)。
''' </summary>
Friend Class frmCodeFormatSet
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the t_DBKey rows that the grid edits: the code format and current maximum code for
    ''' each table field. The table and field columns are read-only and act as the update key. On
    ''' save, pending edits are pushed into the DataTable, each modified row is validated and
    ''' written, and then all changes are accepted.
    ''' </summary>
    Private Table As DataTable
    Friend WithEvents Grid As System.Windows.Forms.DataGridView
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.Grid = New System.Windows.Forms.DataGridView : Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnSave = New System.Windows.Forms.Button : Me.btnClose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom : Me.Panel1.Height = 38
        Me.btnSave.SetBounds(8, 6, 75, 25) : Me.btnSave.Text = "保存(&S)" : Me.btnSave.Name = "btnSave"
        Me.btnClose.SetBounds(89, 6, 75, 25) : Me.btnClose.Text = "关闭(&X)" : Me.btnClose.Name = "btnClose"
        Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnSave, Me.btnClose})
        Me.Grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grid.AllowUserToAddRows = False : Me.Grid.AllowUserToDeleteRows = False
        Me.Grid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.Grid.Name = "Grid"
        Me.ClientSize = New System.Drawing.Size(520, 360)
        Me.Controls.Add(Me.Grid) : Me.Controls.Add(Me.Panel1)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "frmCodeFormatSet"
        Me.Text = "数据编码设置"
        Me.ResumeLayout(False)
    End Sub

    Private Sub frmCodeFormatSet_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetFormLanguage("User.frmCodeFormatSet", LanguageName, Me)
        SetSkin(Me, ModSkin.Skin)
        Table = m_Cnn.GetDataTable("Select FTableName,FFieldName,FFormat,FMaxKey from t_DBKey Order by FTableName,FFieldName")
        Grid.DataSource = Table
        Grid.Columns("FTableName").ReadOnly = True
        Grid.Columns("FFieldName").ReadOnly = True
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' Commits the cell being edited and the current bound row. Without this, the last typed
        ' value would not yet be in Table and its row would not be marked Modified.
        Grid.EndEdit() : Me.BindingContext(Table).EndCurrentEdit()
        For Each Row As DataRow In Table.Rows
            ' Unchanged rows are skipped. Added or deleted states do not arise, because the grid
            ' forbids adding and deleting rows.
            If Row.RowState <> DataRowState.Modified Then Continue For
            ' A blank maximum code is saved with any format; a non-blank one must fit the row's
            ' format.
            If IsNullValue(Row("FMaxKey")) <> "" AndAlso Not ModDB.CodeIsFormated(IsNullValue(Row("FMaxKey")), IsNullValue(Row("FFormat"))) Then
                MsgBox(Row("FTableName") & "." & Row("FFieldName") & "：" & GetLanguageText("Bill.Component.DataWindow.Prompt2", "编码不符合格式") & "[" & IsNullValue(Row("FFormat")) & "]！", MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
                ' Stops at the first invalid row. Rows earlier in the loop have already been
                ' written, and AcceptChanges is not reached, so those rows stay Modified and are
                ' written again on the next save.
                Exit Sub
            End If
            Dim Paras As New EasyDBConnection.ParameterCollection
            Paras.Add("@Format", IsNullValue(Row("FFormat")), System.Data.SqlDbType.NVarChar)
            Paras.Add("@MaxKey", IsNullValue(Row("FMaxKey")), System.Data.SqlDbType.NVarChar)
            Paras.Add("@Table", Row("FTableName"), System.Data.SqlDbType.NVarChar)
            Paras.Add("@Field", Row("FFieldName"), System.Data.SqlDbType.NVarChar)
            m_Cnn.Execute("Update t_DBKey Set FFormat=@Format,FMaxKey=@MaxKey Where FTableName=@Table And FFieldName=@Field", Paras)
        Next
        ' Resets every row to Unchanged, so a later save sends only new edits.
        Table.AcceptChanges()
        WriteOperateLog("数据编码设置", 0, Nothing)
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
