' Lets the user add or edit one custom database field, reading and writing the values of a single
' row in the Grid of the parent frmReportCustomDBInfoEdit given in pForm. The caller must set
' EditMode and pForm before the form loads, because Load reads both. Load fills the source list,
' then copies the row into the controls when editing. The two combo handlers reshape which data
' types and size inputs are offered. btnOk_Click checks the input, finds or generates a unique
' column name, and writes every value back into the grid row, encoding size and default as text.
Imports Easy.Win
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyGrid
Public Class frmCustomDBFieldEdit

    ''' <summary>
    ''' Chooses between inserting a new grid row and rewriting the existing one, and whether Load
    ''' fills the controls from the grid.
    ''' </summary>
    Public EditMode As DBKeyAddOrEdit
    Public pForm As frmReportCustomDBInfoEdit

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Any failed check exits before the grid is touched, so an invalid entry leaves the row
    ''' unchanged and the form open.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        '检查相关值
        If Trim(txtName.Text) = "" Then
            MsgBox("属性名称不能为空，请填写！", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If

        ' A real field with precision 0 skips the scale check and is later saved with an empty
        ' size.
        If CmbDataType.SelectedItem = "文本" Then
            If txtSize.Value = 0 Then
                MsgBox("请输入长度！", MsgBoxStyle.Information, "提示")
                Exit Sub
            End If
        ElseIf CmbDataType.SelectedItem = "实数" Then
            If txtSize.Value > 0 Then
                If txtPointN.Value > txtSize.Value Then
                    MsgBox("小数位数必须小于数值长度！", MsgBoxStyle.Exclamation, "提示")
                    Exit Sub
                End If
            End If
        End If

        ' nKey does two jobs: it holds the row index FindRow returns for a typed name, or it is
        ' the counter for a generated name.
        Dim nKey As Integer
        nKey = 1
        Dim Grid As EasyGrid
        Grid = pForm.Grid
        If Trim(txtSQLColumnName.Text) <> "" Then
            If InStr(txtSQLColumnName.Text, "'") > 0 Then
                MsgBox("存储字段名称中带有非法字符！", MsgBoxStyle.Exclamation, "提示")
                Exit Sub
            End If
            ' FindRow returns -1 when no row has this name, so any other result is an existing
            ' row.
            nKey = Grid.FindRow(Trim(txtSQLColumnName.Text), 0, "FSQLColumnName", False, True, True)
            If EditMode = DBKeyAddOrEdit.Add Then
                If nKey <> -1 Then
                    MsgBox("字段" & Trim(txtSQLColumnName.Text) & "已存在！", MsgBoxStyle.Exclamation, "提示")
                    Exit Sub
                End If
            ElseIf nKey <> -1 And nKey <> Grid.Row Then
                MsgBox("字段" & Trim(txtSQLColumnName.Text) & "已存在！", MsgBoxStyle.Exclamation, "提示")
                Exit Sub
            End If
        Else
            ' Generates the first free name of the form F1, F2, and so on; if F1 and F2 already
            ' exist, the loop stops at F3.
            Dim newKey As String
            newKey = "F" & nKey
            While Grid.FindRow(newKey, 0, "FSQLColumnName", False, True, True) >= 0
                nKey += 1
                newKey = "F" & nKey
            End While
            txtSQLColumnName.Text = newKey
        End If

        ' The size warning only applies when editing: OldSize was read at Load. For example,
        ' shrinking a stored text length from 100 to 50 asks for confirmation, but a row still in
        ' the NewModified state is not warned.
        If EditMode = DBKeyAddOrEdit.Add Then
            Grid.Rows.Insert()
        Else
            If CmbDataType.SelectedItem = "文本" Then
                If Val(txtSize.Text) < OldSize And Grid.ItemState(Grid.Row, BufferNameEnum.PrimaryBuffer) <> ModifiedStateEnum.NewModified Then
                    If MsgBox("警告，存储字段长度变小可能会截断数据，造成数据丢失，确定修改？", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkCancel, "提示") = MsgBoxResult.Cancel Then
                        Exit Sub
                    End If
                End If
            End If
        End If

        ' Every write below passes Nothing as the row, addressing the same row for all columns.
        Grid.Item(Nothing, "FName", BufferNameEnum.PrimaryBuffer, True) = Trim(txtName.Text)
        Grid.Item(Nothing, "FComment", BufferNameEnum.PrimaryBuffer, True) = Trim(txtComment.Text)
        If CmbRelData.SelectedIndex > 0 Then
            ' Values are "table" or "table|id". Item class tables hold one part, sub-message types
            ' start with t_SubMessage and t_Item may carry its filter, so all three link by FID or
            ' FName. Templates hold "update table|template id" and link by FBillID or FBillNo. An
            ' integer field stores the ID, other types the name or number.
            If GetSubStringN(CmbRelData.SelectedValue, "|") = 1 Or LCase(GetSubString(CmbRelData.SelectedValue, "|", 1)) = "t_submessage" Or LCase(GetSubString(CmbRelData.SelectedValue, "|", 1)) = "t_item" Then
                Grid.Item(Nothing, "FSrcTable", BufferNameEnum.PrimaryBuffer, True) = GetSubString(CmbRelData.SelectedValue, "|", 1)
                If CmbDataType.SelectedItem = "整数" Then
                    Grid.Item(Nothing, "FSrcField", BufferNameEnum.PrimaryBuffer, True) = "FID"
                Else
                    Grid.Item(Nothing, "FSrcField", BufferNameEnum.PrimaryBuffer, True) = "FName"
                End If
            Else
                Grid.Item(Nothing, "FSrcTable", BufferNameEnum.PrimaryBuffer, True) = GetSubString(CmbRelData.SelectedValue, "|", 1)
                If CmbDataType.SelectedItem = "整数" Then
                    Grid.Item(Nothing, "FSrcField", BufferNameEnum.PrimaryBuffer, True) = "FBillID"
                Else
                    Grid.Item(Nothing, "FSrcField", BufferNameEnum.PrimaryBuffer, True) = "FBillNo"
                End If
            End If
            ' The part after "|" is stored as the filter, such as the sub-message type ID or a
            ' template ID.
            Grid.Item(Nothing, "FSrcFilter", BufferNameEnum.PrimaryBuffer, True) = GetSubString(CmbRelData.SelectedValue, "|", 2)
        Else
            ' A field without a source keeps an empty one, which the object builder reads.
            Grid.Item(Nothing, "FSrcTable", BufferNameEnum.PrimaryBuffer, True) = ""
            Grid.Item(Nothing, "FSrcField", BufferNameEnum.PrimaryBuffer, True) = ""
            Grid.Item(Nothing, "FSrcFilter", BufferNameEnum.PrimaryBuffer, True) = ""
        End If

        ' FSize is the text Load splits on ",": text stores its length, real stores "18" or "18,2"
        ' for precision 18 with scale 0 or 2, image and document store a size only for the second
        ' storage option, and every other case stores an empty string.
        If CmbDataType.SelectedItem = "文本" Then
            Grid.Item(Nothing, "FSize", BufferNameEnum.PrimaryBuffer, True) = txtSize.Value
        ElseIf CmbDataType.SelectedItem = "实数" Then
            If txtSize.Value > 0 Then
                If txtPointN.Value = 0 Then
                    Grid.Item(Nothing, "FSize", BufferNameEnum.PrimaryBuffer, True) = txtSize.Value
                Else
                    Grid.Item(Nothing, "FSize", BufferNameEnum.PrimaryBuffer, True) = CStr(txtSize.Value) & "," & CStr(txtPointN.Value)
                End If
            Else
                Grid.Item(Nothing, "FSize", BufferNameEnum.PrimaryBuffer, True) = ""
            End If
        ElseIf CmbDataType.SelectedItem = "图像" Or CmbDataType.SelectedItem = "文档" Then
            If txtSize.Value > 0 Then
                Grid.Item(Nothing, "FSize", BufferNameEnum.PrimaryBuffer, True) = txtSize.Value
            Else
                Grid.Item(Nothing, "FSize", BufferNameEnum.PrimaryBuffer, True) = ""
            End If
        Else
            Grid.Item(Nothing, "FSize", BufferNameEnum.PrimaryBuffer, True) = ""
        End If
        Grid.Item(Nothing, "FDataType", BufferNameEnum.PrimaryBuffer, True) = CmbDataType.SelectedItem

        ' Text and memo defaults are wrapped in single quotes only when neither end already has
        ' one, so abc becomes 'abc'. Numeric types go through Val, so "12abc" stores 12. Logic
        ' stores 0 for zero and 1 for anything else. Types not listed write nothing, but image and
        ' document leave the box cleared and disabled.
        If Trim(txtDefault.Text) <> "" Then
            Select Case CmbDataType.SelectedItem
                Case "文本", "备注"
                    If Strings.Left(Trim(txtDefault.Text), 1) <> "'" And Strings.Right(Trim(txtDefault.Text), 1) <> "'" Then
                        Grid.Item(Nothing, "FDefault", BufferNameEnum.PrimaryBuffer, True) = "'" & Trim(txtDefault.Text) & "'"
                    Else
                        Grid.Item(Nothing, "FDefault", BufferNameEnum.PrimaryBuffer, True) = Trim(txtDefault.Text)
                    End If
                Case "整数", "实数", "货币"
                    Grid.Item(Nothing, "FDefault", BufferNameEnum.PrimaryBuffer, True) = Val(txtDefault.Text)
                Case "逻辑"
                    Grid.Item(Nothing, "FDefault", BufferNameEnum.PrimaryBuffer, True) = IIf(Val(txtDefault.Text) = 0, 0, 1)
                Case "日期"
                    Grid.Item(Nothing, "FDefault", BufferNameEnum.PrimaryBuffer, True) = Trim(txtDefault.Text)
            End Select
        Else
            Grid.Item(Nothing, "FDefault", BufferNameEnum.PrimaryBuffer, True) = ""
        End If
        ' When the column name was left blank, the generated name is stored, because it was put
        ' into txtSQLColumnName above.
        Grid.Item(Nothing, "FSQLColumnName", BufferNameEnum.PrimaryBuffer, True) = Trim(txtSQLColumnName.Text)
        Grid.Item(Nothing, "FDBKey", BufferNameEnum.PrimaryBuffer, True) = chkDBKey.Checked
        Grid.Item(Nothing, "FAllowNull", BufferNameEnum.PrimaryBuffer, True) = chkAllowNull.Checked
        Grid = Nothing
        Me.Close()
    End Sub

    ''' <summary>
    ''' Builds the source list whose item values btnOk_Click splits on "|". Index 0 is the no-source
    ''' entry and index 1 is t_Item, and Load relies on both positions. Item class tables are added
    ''' next with the bare table name, then sub-message types as "t_SubMessage|type id", then
    ''' templates of FClass 0 as "update table|template id".
    ''' </summary>
    Private Sub GetPropertyData()
        Dim Dtb As DataTable
        Dim i As Integer

        CmbRelData.AddItem("----无----", "")
        CmbRelData.SelectedIndex = 0
        CmbRelData.AddItem("基础资料公共表", "t_Item")

        Dtb = Cnn.GetDataTable("SELECT FSQLTableName,FName FROM t_itemclass ORDER BY FName")
        For i = 0 To Dtb.Rows.Count - 1
            CmbRelData.AddItem(Dtb.Rows(i)("FName"), Dtb.Rows(i)("FSQLTableName"))
        Next

        Dtb = Cnn.GetDataTable("SELECT FTypeID,FName FROM t_SubMesType ORDER BY FName")
        For i = 0 To Dtb.Rows.Count - 1
            CmbRelData.AddItem(Dtb.Rows(i)("FName"), "t_SubMessage|" & Dtb.Rows(i)("FTypeID"))
        Next

        Dtb = Cnn.GetDataTable("Select FTemplateID,FTemplateName,FUpdateTableName from t_m_form Where FClass=0 order by FTemplateName")
        For i = 0 To Dtb.Rows.Count - 1
            CmbRelData.AddItem(Dtb.Rows(i)("FTemplateName"), Dtb.Rows(i)("FUpdateTableName") & "|" & Dtb.Rows(i)("FTemplateID"))
        Next
    End Sub

    ''' <summary>
    ''' Looks for the item whose value equals the table, plus "|filter" when a filter exists,
    ''' comparing without case and spaces at the ends. For example, t_SubMessage with filter 3
    ''' matches "t_SubMessage|3". With no match the function keeps its default 0, which selects the
    ''' no-source entry.
    ''' </summary>
    Private Function SearchPropertyId(ByVal CmbRake As Win.Input.ComboBox, ByVal ListItem As String, ByVal ItemData As String) As Integer
        Dim i As Integer
        For i = 0 To CmbRake.Items.Count - 1
            If UCase(Trim(CmbRake.ItemValue(i))) = UCase(Trim(ListItem) & IIf(ItemData = "", "", "|" & ItemData)) Then
                SearchPropertyId = i
                Exit For
            End If
        Next i
    End Function

    ''' <summary>
    ''' The text length stored in the row when editing began. It is set only in edit mode and read
    ''' only by the warning in btnOk_Click.
    ''' </summary>
    Dim OldSize As Integer
    Private Sub frmBillTableFieldEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '初始化为新增加属性
        GetPropertyData()
        ' A new field starts with no source and the first data type, which is text, so the data
        ' type handler sets its length to 50.
        If EditMode = DBKeyAddOrEdit.Add Then
            CmbRelData.SelectedIndex = 0
            CmbDataType.SelectedIndex = 0
            Me.Text = "字段--新增"
        Else
            Me.Text = "字段--修改"
            Dim Grid As EasyGrid
            Grid = pForm.Grid
            txtName.Text = Grid.Item(Nothing, "FName", BufferNameEnum.PrimaryBuffer, True)
            txtComment.Text = Grid.Item(Nothing, "FComment", BufferNameEnum.PrimaryBuffer, True)
            ' A t_Item source is matched by position, not by search, and the saved filter is put
            ' back into that item's value, so saving again keeps it.
            If LCase(Grid.Item(Nothing, "FSrcTable", BufferNameEnum.PrimaryBuffer, True)) = "t_item" Then
                CmbRelData.SelectedIndex = 1 '基础资料
                CmbRelData.ItemValue(1) = "t_Item|" & Grid.Item(Nothing, "FSrcFilter", BufferNameEnum.PrimaryBuffer, True)
            Else
                CmbRelData.SelectedIndex = SearchPropertyId(CmbRelData, Grid.Item(Nothing, "FSrcTable", BufferNameEnum.PrimaryBuffer, True), Grid.Item(Nothing, "FSrcFilter", BufferNameEnum.PrimaryBuffer, True))
            End If

            ' This must come after the source is chosen, since changing the source rebuilds the
            ' data type list. The size must be loaded after this, since the data type handler
            ' resets txtSize.
            CmbDataType.Text = Grid.Item(Nothing, "FDataType", BufferNameEnum.PrimaryBuffer, True)
            ' Splits the stored size on ",": "18,2" gives precision 18 and scale 2, and an empty
            ' size gives 0 for both.
            txtSize.Text = Val(GetSubString(Grid.Item(Nothing, "FSize", BufferNameEnum.PrimaryBuffer, True), ",", 1))
            OldSize = CInt(txtSize.Text)

            txtPointN.Text = Val(GetSubString(Grid.Item(Nothing, "FSize", BufferNameEnum.PrimaryBuffer, True), ",", 2))

            ' For image and document, a stored size above zero selects the second storage option.
            If CmbDataType.Text = "图像" Or CmbDataType.Text = "文档" Then
                If txtSize.Value > 0 Then
                    rdoImgStoreType2.Checked = True
                End If
            End If

            txtDefault.Text = Grid.Item(Nothing, "FDefault", BufferNameEnum.PrimaryBuffer, True)
            txtSQLColumnName.Text = Grid.Item(Nothing, "FSQLColumnName", BufferNameEnum.PrimaryBuffer, True)
            chkDBKey.Checked = Grid.Item(Nothing, "FDBKey", BufferNameEnum.PrimaryBuffer, True)
            chkAllowNull.Checked = Grid.Item(Nothing, "FAllowNull", BufferNameEnum.PrimaryBuffer, True)

            ' For a field no longer in the NewModified state, the data type, column name and
            ' storage type are locked. The source can still change only for an integer field.
            If Grid.ItemState(Grid.Row, BufferNameEnum.PrimaryBuffer) <> ModifiedStateEnum.NewModified Then
                If CmbDataType.Text <> "整数" Then
                    CmbRelData.Enabled = False
                End If
                CmbDataType.Enabled = False
                txtSQLColumnName.ReadOnly = True
                rdoImgStoreType1.Enabled = False
                rdoImgStoreType2.Enabled = False
            End If
            Grid = Nothing
        End If
    End Sub

    Private Sub frmBillTableFieldEdit_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' Enter moves focus to the next control in tab order, wrapping at the end.
        If e.KeyCode = Keys.Enter Then
            SelectNextControl(ActiveControl, True, True, True, True)
        End If
    End Sub

    ''' <summary>
    ''' Text allows a length from 1 to 8000, with 50 preset. Real uses txtSize as precision, from 0
    ''' to 38, with 0 meaning no size, and shows the scale box. Other types hide both boxes.
    ''' </summary>
    Private Sub CmbDataType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbDataType.SelectedIndexChanged
        If CmbDataType.SelectedItem = "文本" Then
            txtSize.Minimum = 1
            txtSize.Maximum = 8000
            txtSize.Value = 50
            lblLength.Text = "长度："
            lblLength.Visible = True
            txtSize.Visible = True
            lblPointN.Visible = False
            txtPointN.Visible = False
        ElseIf CmbDataType.SelectedItem = "实数" Then
            txtSize.Minimum = 0
            txtSize.Maximum = 38
            txtSize.Value = 0
            txtPointN.Value = 0
            lblLength.Text = "精度："
            lblLength.Visible = True
            txtSize.Visible = True
            lblPointN.Visible = True
            txtPointN.Visible = True
        Else
            txtSize.Minimum = 0
            txtSize.Maximum = 8000
            lblLength.Visible = False
            txtSize.Visible = False
            lblPointN.Visible = False
            txtPointN.Visible = False
        End If
        ' Image and document start with the first storage option and size 0. They also clear and
        ' disable the default and force allow-null on.
        If CmbDataType.SelectedItem = "图像" Or CmbDataType.SelectedItem = "文档" Then
            pnlImgStoreType.Visible = True
            rdoImgStoreType1.Checked = True
            txtSize.Value = 0
            txtPointN.Value = 0
            txtDefault.Text = ""
            txtDefault.Enabled = False
            chkAllowNull.Checked = True
            chkAllowNull.Enabled = False
        Else
            pnlImgStoreType.Visible = False
            txtDefault.Enabled = True
            chkAllowNull.Enabled = True
        End If
    End Sub

    Private Sub CmbRelData_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbRelData.SelectedIndexChanged
        ' The width is reset before the t_Item case narrows it, so repeated changes don't keep
        ' shrinking the combo.
        CmbRelData.Width = txtName.Width
        btnSetItemSrcFilter.Visible = False

        ' Without a source, all nine types are offered. A source limits the choice to text or
        ' integer, with integer preset, which btnOk_Click links by ID.
        If CmbRelData.SelectedIndex = 0 Then
            CmbDataType.Items.Clear()
            CmbDataType.Items.Add("文本")
            CmbDataType.Items.Add("整数")
            CmbDataType.Items.Add("实数")
            CmbDataType.Items.Add("货币")
            CmbDataType.Items.Add("日期")
            CmbDataType.Items.Add("逻辑")
            CmbDataType.Items.Add("备注")
            CmbDataType.Items.Add("图像")
            CmbDataType.Items.Add("文档")
            CmbDataType.Text = "文本"
        Else
            If GetSubString(CmbRelData.SelectedValue, "|", 1) = "t_Item" Then
                CmbRelData.Width = CmbRelData.Width - btnSetItemSrcFilter.Width
                btnSetItemSrcFilter.Visible = True
            End If
            lblLength.Visible = False
            txtSize.Visible = False
            CmbDataType.Items.Clear()
            CmbDataType.Items.Add("文本")
            CmbDataType.Items.Add("整数")
            CmbDataType.Text = "整数"
        End If
    End Sub

    ''' <summary>
    ''' Opens the filter dialog with the current filter. On OK, it rewrites the selected item's
    ''' value as "t_Item|filter", so btnOk_Click saves the filter.
    ''' </summary>
    Private Sub btnSetItemSrcFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetItemSrcFilter.Click
        Dim frm As New frmBasicClassSrcFilter
        frm.SrcFilter = GetSubString(CmbRelData.SelectedValue, "|", 2)
        If frm.ShowDialog() = DialogResult.OK Then
            CmbRelData.ItemValue(CmbRelData.SelectedIndex) = "t_Item|" & frm.SrcFilter
        End If
        frm.Dispose()
        frm = Nothing
    End Sub

    Private Sub txtSize_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSize.ValueChanged
        ' Keeps the scale spinner from going above the precision, which is the same rule
        ' btnOk_Click checks.
        txtPointN.Maximum = txtSize.Value
    End Sub

    Private Sub chkDBKey_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDBKey.CheckedChanged
        ' A key field cannot allow null, so the box is cleared and locked. Unchecking the key only
        ' unlocks the box and does not set it again.
        If chkDBKey.Checked Then
            chkAllowNull.Checked = False
            chkAllowNull.Enabled = False
        Else
            chkAllowNull.Enabled = True
        End If
    End Sub

    Private Sub rdoImgStoreType1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoImgStoreType1.CheckedChanged
        ' The first storage option keeps size 0, which btnOk_Click saves as an empty FSize.
        If rdoImgStoreType1.Checked Then
            txtSize.Value = 0
            txtPointN.Value = 0
        End If
    End Sub

    Private Sub rdoImgStoreType2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoImgStoreType2.CheckedChanged
        ' The second storage option presets size 50, which btnOk_Click saves as the FSize of an
        ' image or document.
        If rdoImgStoreType2.Checked Then
            txtSize.Value = 50
            txtPointN.Value = 0
        End If
    End Sub
End Class
