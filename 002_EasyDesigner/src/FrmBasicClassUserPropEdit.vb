Imports Easy.Win.EasyUser

''' <summary>
''' Adds or edits one property of a basic-data class in the field grid of its editor
''' (pForm.GridFields, t_ItemPropDesc): name, stored column, type and size, page, lookup source,
''' default and the usual flags. Properties added here are user properties (FPropType 2); the
''' class editor writes the grid when it is confirmed.
''' </summary>
Public Class FrmBasicClassUserPropEdit
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' EditMode is read in Load to choose between default values and the grid's current row. In
    ''' btnOk_Click it decides whether a new row is appended or the current row (.Row) is
    ''' overwritten. Set it before the form is shown.
    ''' </summary>
    Public EditMode As DBKeyAddOrEdit
    ''' <summary>
    ''' Load reads pForm.DataLocked in both modes, so pForm must be set before the form loads.
    ''' btnOk_Click also reads its GridFields and ItemClassID.
    ''' </summary>
    Public pForm As FrmBasicClassEdit

    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents txtSQLColumnName As System.Windows.Forms.TextBox
    Friend WithEvents cmbDataType As System.Windows.Forms.ComboBox
    Friend WithEvents txtSize As System.Windows.Forms.TextBox
    Friend WithEvents txtPageName As System.Windows.Forms.TextBox
    Friend WithEvents txtSrcTable As System.Windows.Forms.TextBox
    Friend WithEvents txtSrcField As System.Windows.Forms.TextBox
    Friend WithEvents txtDisplayField As System.Windows.Forms.TextBox
    Friend WithEvents txtFilterField As System.Windows.Forms.TextBox
    Friend WithEvents txtDefaultValue As System.Windows.Forms.TextBox
    Friend WithEvents txtEditMask As System.Windows.Forms.TextBox
    Friend WithEvents txtComment As System.Windows.Forms.TextBox
    Friend WithEvents chkVisible As System.Windows.Forms.CheckBox
    Friend WithEvents chkEditable As System.Windows.Forms.CheckBox
    Friend WithEvents chkMustInput As System.Windows.Forms.CheckBox
    Friend WithEvents chkUnique As System.Windows.Forms.CheckBox
    Friend WithEvents chkFilter As System.Windows.Forms.CheckBox
    Friend WithEvents chkIsCopy As System.Windows.Forms.CheckBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New()
        ' The one Top variable starting at 12 is handed to every AddLine, AddCheck and AddOkCancel
        ' call in the order the controls should appear.
        Dim Top As Integer = 12
        Me.txtName = ModReportData.AddLine(Me, "属性名称：", New System.Windows.Forms.TextBox, Top)
        Me.txtSQLColumnName = ModReportData.AddLine(Me, "存储字段名：", New System.Windows.Forms.TextBox, Top)
        ' FDataType stores this combo's Text. btnOk_Click compares that text with the first entry,
        ' "文本", to decide whether a length is required.
        Me.cmbDataType = ModReportData.AddLine(Me, "数据类型：", ModReportData.NewList("文本", "整数", "实数", "货币", "日期", "逻辑", "备注", "图像", "文档"), Top)
        Me.txtSize = ModReportData.AddLine(Me, "长度：", New System.Windows.Forms.TextBox, Top, 80)
        Me.txtPageName = ModReportData.AddLine(Me, "所在页：", New System.Windows.Forms.TextBox, Top)
        Me.txtSrcTable = ModReportData.AddLine(Me, "来源表：", New System.Windows.Forms.TextBox, Top)
        Me.txtSrcField = ModReportData.AddLine(Me, "来源字段：", New System.Windows.Forms.TextBox, Top)
        Me.txtDisplayField = ModReportData.AddLine(Me, "显示字段：", New System.Windows.Forms.TextBox, Top)
        Me.txtFilterField = ModReportData.AddLine(Me, "过滤字段：", New System.Windows.Forms.TextBox, Top)
        Me.txtDefaultValue = ModReportData.AddLine(Me, "缺省值：", New System.Windows.Forms.TextBox, Top)
        Me.txtEditMask = ModReportData.AddLine(Me, "格式：", New System.Windows.Forms.TextBox, Top)
        Me.txtComment = ModReportData.AddLine(Me, "说明：", New System.Windows.Forms.TextBox, Top)
        Me.chkVisible = ModReportData.AddCheck(Me, "显示", Top)
        Me.chkEditable = ModReportData.AddCheck(Me, "可修改", Top)
        Me.chkMustInput = ModReportData.AddCheck(Me, "必须录入", Top)
        Me.chkUnique = ModReportData.AddCheck(Me, "唯一", Top)
        Me.chkFilter = ModReportData.AddCheck(Me, "可作为过滤条件", Top)
        Me.chkIsCopy = ModReportData.AddCheck(Me, "复制时复制该值", Top)
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        ModReportData.AddOkCancel(Me, Me.btnOk, Me.btnCancel, Top)
    End Sub

    Private Sub FrmBasicClassUserPropEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If EditMode = DBKeyAddOrEdit.Add Then
            Me.Text = "新增属性"
            ' The add-mode defaults are the first data type with length 50, so they pass the
            ' length check in btnOk_Click unchanged.
            Me.cmbDataType.SelectedIndex = 0
            Me.txtSize.Text = "50"
            Me.txtPageName.Text = "1.基本资料"
            Me.chkVisible.Checked = True
            Me.chkEditable.Checked = True
            Me.chkFilter.Checked = True
            Me.chkIsCopy.Checked = True
        Else
            Me.Text = "修改属性"
            With pForm.GridFields
                ' Fields are read with no row argument. In edit mode btnOk_Click writes the edits
                ' back to the grid's current row (.Row).
                Me.txtName.Text = ModReportData.CellText(.Item(, "FName"))
                Me.txtSQLColumnName.Text = ModReportData.CellText(.Item(, "FSQLColumnName"))
                Me.cmbDataType.Text = ModReportData.CellText(.Item(, "FDataType"))
                Me.txtSize.Text = ModReportData.CellText(.Item(, "FSize"))
                Me.txtPageName.Text = ModReportData.CellText(.Item(, "FPageName"))
                Me.txtSrcTable.Text = ModReportData.CellText(.Item(, "FSrcTable"))
                Me.txtSrcField.Text = ModReportData.CellText(.Item(, "FSrcField"))
                Me.txtDisplayField.Text = ModReportData.CellText(.Item(, "FDisplayField"))
                Me.txtFilterField.Text = ModReportData.CellText(.Item(, "FFilterField"))
                Me.txtDefaultValue.Text = ModReportData.CellText(.Item(, "FDefaultValue"))
                Me.txtEditMask.Text = ModReportData.CellText(.Item(, "FEditMask"))
                Me.txtComment.Text = ModReportData.CellText(.Item(, "FComment"))
                Me.chkVisible.Checked = ModReportData.CellBool(.Item(, "FVisible"))
                Me.chkEditable.Checked = ModReportData.CellBool(.Item(, "FEditable"))
                Me.chkMustInput.Checked = ModReportData.CellBool(.Item(, "FMustInput"))
                Me.chkUnique.Checked = ModReportData.CellBool(.Item(, "FUnique"))
                Me.chkFilter.Checked = ModReportData.CellBool(.Item(, "FFilter"))
                Me.chkIsCopy.Checked = ModReportData.CellBool(.Item(, "FIsCopy"))
                ' Stored columns of a saved class and the system properties (FPropType 0) keep
                ' their column name and type; only user properties can change them.
                Dim UserProp As Boolean = CInt(Val(ModReportData.CellText(.Item(, "FPropType")))) = 2
                ' For non-user properties the column name is made read-only and the type combo is
                ' disabled. The values still show, and btnOk_Click writes them back as they are.
                Me.txtSQLColumnName.ReadOnly = Not UserProp
                Me.cmbDataType.Enabled = UserProp
            End With
        End If
        ' With the editor's data locked the dialog can only show values. OK is disabled, so
        ' nothing reaches the grid.
        If pForm.DataLocked Then Me.btnOk.Enabled = False
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Checks run in this order: name, column, length. Each failure shows a message, focuses
        ' the offending control and keeps the dialog open.
        If Trim(txtName.Text) = "" Then
            MsgBox("属性名称不能为空，请填写！", MsgBoxStyle.Information, "提示")
            txtName.Focus()
            Exit Sub
        End If
        Dim Column As String = Trim(txtSQLColumnName.Text)
        ' Only empty names, single quotes and spaces are rejected. For example, "F Code" fails,
        ' while other characters pass.
        If Column = "" OrElse InStr(Column, "'") > 0 OrElse InStr(Column, " ") > 0 Then
            MsgBox("存储字段名不能为空，也不能带空格、引号之类字符！", MsgBoxStyle.Information, "提示")
            txtSQLColumnName.Focus()
            Exit Sub
        End If
        ' Val reads leading digits only. "abc" gives 0 and is rejected, while "12abc" gives 12 and
        ' passes. Other data types accept any length text.
        If cmbDataType.Text = "文本" AndAlso Val(txtSize.Text) <= 0 Then
            MsgBox("请输入长度！", MsgBoxStyle.Information, "提示")
            txtSize.Focus()
            Exit Sub
        End If
        With pForm.GridFields
            ' The stored column names of one class must differ; in edit mode the edited row itself
            ' may match.
            Dim Found As Integer = .FindRow(Column, 0, "FSQLColumnName", False, True, True)
            If Found >= 0 AndAlso (EditMode = DBKeyAddOrEdit.Add OrElse Found <> .Row) Then
                MsgBox("字段" & Column & "已存在！", MsgBoxStyle.Exclamation, "提示")
                Exit Sub
            End If
            Dim Row As Integer
            If EditMode = DBKeyAddOrEdit.Add Then
                ' Only new rows get FPropType 2 and the editor's class ID. An edited row keeps its
                ' existing type and class.
                Row = .Rows.Add().Index
                .Item(Row, "FPropType") = 2
                .Item(Row, "FItemClassID") = pForm.ItemClassID
            Else
                Row = .Row
            End If
            ' Every text is trimmed except the default value and the comment, which keep their
            ' spaces.
            SetItem(Row, "FName", Trim(txtName.Text))
            SetItem(Row, "FSQLColumnName", Column)
            SetItem(Row, "FDataType", cmbDataType.Text)
            SetItem(Row, "FSize", Trim(txtSize.Text))
            SetItem(Row, "FPageName", Trim(txtPageName.Text))
            SetItem(Row, "FSrcTable", Trim(txtSrcTable.Text))
            SetItem(Row, "FSrcField", Trim(txtSrcField.Text))
            SetItem(Row, "FDisplayField", Trim(txtDisplayField.Text))
            SetItem(Row, "FFilterField", Trim(txtFilterField.Text))
            SetItem(Row, "FDefaultValue", txtDefaultValue.Text)
            SetItem(Row, "FEditMask", Trim(txtEditMask.Text))
            SetItem(Row, "FComment", txtComment.Text)
            SetItem(Row, "FVisible", IIf(chkVisible.Checked, 1, 0))
            ' A property is stored as editable only when it is also visible. Checking "可修改" on a
            ' hidden property still stores 0.
            SetItem(Row, "FEditable", IIf(chkEditable.Checked And chkVisible.Checked, 1, 0))
            SetItem(Row, "FMustInput", IIf(chkMustInput.Checked, 1, 0))
            SetItem(Row, "FUnique", IIf(chkUnique.Checked, 1, 0))
            SetItem(Row, "FFilter", IIf(chkFilter.Checked, 1, 0))
            SetItem(Row, "FIsCopy", IIf(chkIsCopy.Checked, 1, 0))
            ' FAllowNull is always the inverse of the must-input flag.
            SetItem(Row, "FAllowNull", IIf(chkMustInput.Checked, 0, 1))
            .ScrollToRow(Row)
        End With
        ' The OK result tells the caller that the grid was changed.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>Sets a cell only when its value changes, so unchanged rows stay unmodified.</summary>
    Private Sub SetItem(ByVal Row As Integer, ByVal Field As String, ByVal Value As Object)
        With pForm.GridFields
            ' A column the grid does not have is skipped without error.
            If .Cols.IndexOf(Field, True) < 0 Then Exit Sub
            ' The values are compared as text. A cell holding 1 and a new value of 1 both give
            ' "1", so nothing is written and the cell keeps its unmodified state.
            If ModReportData.CellText(.Item(Row, Field)) <> CStr(Value) Then .Item(Row, Field) = Value
        End With
    End Sub

End Class
