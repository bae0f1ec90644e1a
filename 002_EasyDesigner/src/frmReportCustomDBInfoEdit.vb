Imports Easy.Win.EasyUser

''' <summary>
''' The fields of a custom table (t_CustomTable, t_CustomTableField): name, stored column, type,
''' size, key, default and lookup source. Fields are added and edited with frmCustomDBFieldEdit,
''' which works on Grid; Save writes the table's comment and the field list.
''' </summary>
Public Class frmReportCustomDBInfoEdit
    Inherits System.Windows.Forms.Form

    ''' <summary>The custom table edited (t_CustomTable.FTableID).</summary>
    Friend TableID As Integer

    ''' <summary>
    ''' AllowEditing is False, so rows are not edited in the cells; frmCustomDBFieldEdit adds and
    ''' changes them through this Grid, which it reaches via pForm.
    ''' </summary>
    Friend WithEvents Grid As Easy.Win.EasyGrid
    Friend WithEvents txtTableName As System.Windows.Forms.TextBox
    Friend WithEvents txtComment As System.Windows.Forms.TextBox

    Public Sub New()
        ' Top starts at 8 and is handed to each AddLine call; the head panel's height is taken
        ' from it after both lines are added.
        Dim Top As Integer = 8
        Dim Head As New System.Windows.Forms.Panel
        Head.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtTableName = ModReportData.AddLine(Head, "数据表：", New System.Windows.Forms.TextBox, Top)
        Me.txtTableName.ReadOnly = True
        Me.txtComment = ModReportData.AddLine(Head, "说明：", New System.Windows.Forms.TextBox, Top, 400)
        Head.Height = Top
        Me.Grid = New Easy.Win.EasyGrid
        Me.Grid.Name = "Grid"
        ' The FTableID=@ filter in this query goes with Retrieve(TableID) in Load, so only the
        ' fields of the edited table are listed, ordered by FIndex.
        ModReportData.SetupGrid(Me.Grid, "t_CustomTableField", "Select * from t_CustomTableField Where FTableID=@ Order by FIndex")
        Me.Grid.AllowEditing = False
        ModReportData.AddCol(Me.Grid, "FTableID", "表号", Easy.Win.EasyGrid.Column.FieldTypeEnum.Numeric, 40, True, False)
        ModReportData.AddCol(Me.Grid, "FIndex", "顺序", Easy.Win.EasyGrid.Column.FieldTypeEnum.Numeric, 40, True, False)
        ModReportData.AddCol(Me.Grid, "FName", "名称", , 110)
        ModReportData.AddCol(Me.Grid, "FSQLColumnName", "存储字段", , 100)
        ModReportData.AddCol(Me.Grid, "FDataType", "类型", , 60)
        ModReportData.AddCol(Me.Grid, "FSize", "长度", , 50)
        ModReportData.AddCol(Me.Grid, "FDBKey", "关键字", Easy.Win.EasyGrid.Column.FieldTypeEnum.Boolean, 50)
        ModReportData.AddCol(Me.Grid, "FAllowNull", "允许空", Easy.Win.EasyGrid.Column.FieldTypeEnum.Boolean, 50)
        ModReportData.AddCol(Me.Grid, "FDefault", "缺省值", , 80)
        ModReportData.AddCol(Me.Grid, "FSrcTable", "来源表", , 90)
        ModReportData.AddCol(Me.Grid, "FSrcField", "来源字段", , 70)
        ModReportData.AddCol(Me.Grid, "FSrcFilter", "来源过滤", , 70)
        ModReportData.AddCol(Me.Grid, "FComment", "说明", , 100)
        Dim Body As System.Windows.Forms.Panel = ModReportData.GridWithButtons(Me.Grid, _
            ModReportData.NewButton("btnAdd", "添加", AddressOf btnAdd_Click), _
            ModReportData.NewButton("btnEdit", "修改", AddressOf btnEdit_Click), _
            ModReportData.NewButton("btnDelete", "删除", AddressOf btnDelete_Click), _
            ModReportData.NewButton("btnSave", "保存", AddressOf btnSave_Click), _
            ModReportData.NewButton("btnClose", "关闭", AddressOf btnClose_Click))
        Body.Dock = System.Windows.Forms.DockStyle.Fill
        ' Docking follows the reverse of the add order, so Head, added last, takes the top strip
        ' first and Body fills what is left.
        Me.Controls.Add(Body)
        Me.Controls.Add(Head)
        Me.ClientSize = New System.Drawing.Size(800, 420)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ShowInTaskbar = False
        Me.Text = "自定义表"
    End Sub

    Private Sub frmReportCustomDBInfoEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' TableID is an Integer, so only digits are joined into the SQL. When no row is found,
        ' both text boxes stay empty, but the field grid is still read.
        Dim Row As DataRow = Cnn.GetSingleRow("Select FSQLTableName,FComment from t_CustomTable Where FTableID=" & TableID)
        If Row IsNot Nothing Then
            Me.txtTableName.Text = ModReportData.CellText(Row("FSQLTableName"))
            Me.txtComment.Text = ModReportData.CellText(Row("FComment"))
        End If
        Me.Grid.Connection = Cnn
        ' New rows get this table's number from the DefaultValue, so fields added through
        ' frmCustomDBFieldEdit belong to the table being edited.
        Me.Grid.Cols("FTableID").DefaultValue = CStr(TableID)
        Me.Grid.Retrieve(TableID)
    End Sub

    ''' <summary>
    ''' The field editor is modal, so this form waits until it closes. The field editor is then
    ''' disposed here, and any change it made stays only in Grid until Save.
    ''' </summary>
    Private Sub OpenField(ByVal Mode As DBKeyAddOrEdit)
        Dim frm As New frmCustomDBFieldEdit
        frm.EditMode = Mode
        frm.pForm = Me
        frm.ShowDialog()
        frm.Dispose()
    End Sub

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        OpenField(DBKeyAddOrEdit.Add)
    End Sub

    Private Sub btnEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Double-click goes through here too, so an empty grid never opens the editor in Edit
        ' mode.
        If Me.Grid.Rows.Count > 0 Then OpenField(DBKeyAddOrEdit.Edit)
    End Sub

    Private Sub Grid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid.DoubleClick
        btnEdit_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Deleting asks first, showing the current row's FName. The row leaves only the grid, and the
    ''' table is changed only when Save runs.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.Grid.Rows.Count = 0 Then Exit Sub
        If MsgBox("确定删除字段""" & ModReportData.CellText(Me.Grid.Item(, "FName")) & """？", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
            Me.Grid.Rows.Delete()
        End If
    End Sub

    ''' <summary>
    ''' The comment update and the grid's changes are written in one transaction. Any exception from
    ''' either one rolls both back and shows the message, and success is reported only after the
    ''' commit.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Paras As New Easy.Win.EasyDBConnection.ParameterCollection
        Paras.Add("@Comment", Me.txtComment.Text, SqlDbType.NVarChar)
        Paras.Add("@TableID", TableID, SqlDbType.Int)
        Cnn.BeginTrans()
        Try
            Cnn.Execute("Update t_CustomTable Set FComment=@Comment Where FTableID=@TableID", Paras)
            Me.Grid.Update(True)
            Cnn.CommitTrans()
            MsgBox("保存成功！", MsgBoxStyle.Information, "提示")
        Catch ex As Exception
            Cnn.RollbackTrans()
            MsgBox("保存自定义表出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
        End Try
    End Sub

    ''' <summary>
    ''' Closing does not save: edits not yet saved with Save are not written.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

End Class
