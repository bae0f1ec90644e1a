' Manages the field grid of the basic-class editor: adding and editing fields through a modal
' property dialog, deleting them, and keeping each row's flag columns consistent. BeforeEdit
' refuses edits that the row's column name, property type, data type or other flags rule out,
' while ItemChanged clears dependent flags when a prerequisite is cleared, so FEditable, FProtect
' and FAllowBatchModi never stay set without their prerequisites. The data-style radio buttons and
' the grouping checkbox add or remove the FNodeKey and FFullName rows, adjust the FParentID row
' and show or enable the matching grouping controls.
Imports Microsoft.Win32
Imports Easy.Win.MiriBex
Imports Easy.Win.FC
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyUser
Imports Easy.Win.DB
Imports Easy.Win.MainMenu
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyGrid
Imports Easy.Win.Input
Imports System.Runtime.Serialization.Formatters.Binary
Imports C1.Win.C1BarCode
Imports Easy.Win.EasyReport
Imports System.Drawing.Drawing2D
Imports C1.Win.C1Input
Imports C1.C1Excel

Partial Public Class FrmBasicClassEdit
    Inherits System.Windows.Forms.Form

#Region " 用户字段相关处理 "

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ' Opens the property dialog modally in Add mode; pForm hands it this form so it can reach
        ' the grid. A form shown with ShowDialog is not disposed when closed, hence the explicit
        ' Dispose.
        With New FrmBasicClassUserPropEdit
            .EditMode = DBKeyAddOrEdit.Add
            .pForm = Me
            .ShowDialog()
            .Dispose()
        End With
    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        ' Same dialog as btnAdd, but in Edit mode, so the dialog works on the current grid row
        ' instead of a new one.
        With New FrmBasicClassUserPropEdit
            .EditMode = DBKeyAddOrEdit.Edit
            .pForm = Me
            .ShowDialog()
            .Dispose()
        End With
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        ' DefaultButton2 makes No the default, so pressing Enter does not delete; only an explicit
        ' Yes removes the current row.
        If MsgBox("确定删除属性""" & GridFields.Item(, "FName") & """？", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "提示") <> MsgBoxResult.Yes Then Exit Sub
        GridFields.Rows.Delete(GridFields.Row)
    End Sub

    Private Sub Grid_AfterRowColChange(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.AfterRowColChangeEventArgs) Handles GridFields.AfterRowColChange
        ' Deletion is offered only for rows whose FPropType is 2, and never while DataLocked is
        ' set; the check runs on every row change so the button follows the selection.
        btnDelete.Enabled = IIf(GridFields.Item(e.NewRow, "FPropType") = 2, True, False) And Not DataLocked
    End Sub

    Private Sub Grid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridFields.DoubleClick
        ' Double-clicking reuses the Edit handler; it ignores its arguments, so passing Nothing is
        ' harmless.
        btnEdit_Click(btnEdit, Nothing)
    End Sub

    Private Sub Grid_ItemChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.ItemChangedEventArgs) Handles GridFields.ItemChanged
        ' Clearing a prerequisite flag clears the flags that depend on it, matching the edit locks
        ' in Grid_BeforeEdit: e.g. unticking FVisible on a row with FEditable=1 and
        ' FAllowBatchModi=1 sets both to 0.
        Select Case GridFields.Cols(e.Col).FieldName
            Case "FVisible"
                If e.NewValue = 0 Then
                    GridFields.Item(e.Row, "FAllowBatchModi") = 0 '取消允许批量修改
                    GridFields.Item(e.Row, "FEditable") = 0 '取消修改
                End If
            Case "FEditable"
                If e.NewValue = 0 Then
                    GridFields.Item(e.Row, "FAllowBatchModi") = 0 '取消允许批量修改
                    GridFields.Item(e.Row, "FProtect") = 0 '取消修改保护
                End If
            Case "FUnique"
                ' A unique field cannot be batch-modified, since one value written to many rows
                ' would repeat it.
                If e.NewValue = 1 Then
                    GridFields.Item(e.Row, "FAllowBatchModi") = 0 '取消允许批量修改
                End If
        End Select
    End Sub

    Private Sub Grid_BeforeEdit(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.RowColEventArgs) Handles GridFields.BeforeEdit
        ' Setting e.Cancel refuses the edit of the clicked cell; every check below only locks,
        ' none unlocks, so a later rule cannot undo an earlier refusal.
        Select Case GridFields.Cols(e.Col).FieldName
            Case "FAllowNull" '允许为空
                '自由属性不可更改其"允许为空"属性
                '检查是否为自由属性
                If GridFields.Item(e.Row, "FPropType") = 0 Then
                    e.Cancel = True
                ElseIf GridFields.ItemState(e.Row, BufferNameEnum.PrimaryBuffer) = ModifiedStateEnum.NewModified AndAlso GridFields.Item(e.Row, "FAllowNull") = 1 And Trim(GridFields.Item(e.Row, "FDefault")) = "" Then
                    '只有新增行不允许编辑
                    '增加"缺省值"后，"允许为空"必须勾选
                    e.Cancel = True
                End If
                ' Runs after the If block, so image-typed fields lock FAllowNull whatever their
                ' property type.
                If GridFields.Item(e.Row, "FDataType") = "图像" Then e.Cancel = True
            Case "FMustInput"
                ' Property type 0 locks FMustInput except on the FParentID column; the next check
                ' then locks FParentID as well in list style.
                If GridFields.Item(e.Row, "FPropType") = 0 And LCase(GridFields.Item(e.Row, "FSQLColumnName")) <> "fparentid" Then
                    e.Cancel = True
                End If
                If rdoDataStyle2.CHECKED And LCase(GridFields.Item(e.Row, "FSQLColumnName")) = "fparentid" Then
                    e.Cancel = True
                End If
                If GridFields.Item(e.Row, "FDataType") = "图像" Then e.Cancel = True
            Case "FUnique"
                ' Key and system columns never take FUnique; FNodeKey and FFullName are locked
                ' only in list style.
                Select Case LCase(GridFields.Item(e.Row, "FSQLColumnName"))
                    Case "fid", "fdisabled", "fcode", "fcheck"
                        e.Cancel = True
                    Case "fnodekey", "ffullname"
                        If rdoDataStyle2.CHECKED Then e.Cancel = True
                End Select
                If GridFields.Item(e.Row, "FDataType") = "图像" Then e.Cancel = True
            Case "FVisible"
                Select Case LCase(GridFields.Item(e.Row, "FSQLColumnName"))
                    Case "fid", "fdisabled", "fcheck"
                        e.Cancel = True
                    Case "fnodekey", "ffullname"
                        If rdoDataStyle2.CHECKED Then e.Cancel = True
                End Select
            Case "FEditable"
                Select Case LCase(GridFields.Item(e.Row, "FSQLColumnName"))
                    Case "fid", "fdisabled", "fcheck"
                        e.Cancel = True
                    Case "fnodekey", "ffullname"
                        If rdoDataStyle2.CHECKED Then e.Cancel = True
                    Case Else
                        ' FEditable depends on FVisible, mirroring Grid_ItemChanged where clearing
                        ' FVisible clears FEditable.
                        If GridFields.Item(e.Row, "FVisible") = 0 Then
                            e.Cancel = True
                        End If
                End Select
            Case "FIsCopy"
                Select Case LCase(GridFields.Item(e.Row, "FSQLColumnName"))
                    Case "fid", "fdisabled", "fcheck"
                        e.Cancel = True
                    Case "fnodekey", "ffullname"
                        If rdoDataStyle2.CHECKED Then e.Cancel = True
                End Select
            Case "FProtect"
                If GridFields.Item(e.Row, "FEditable") = 0 Then e.Cancel = True
            Case "FFilter"
                '位图系统字段FFilter无意义
                If GridFields.Item(e.Row, "FDataType") = "图像" Then e.Cancel = True
            Case "FAllowBatchModi"
                Select Case LCase(GridFields.Item(e.Row, "FSQLColumnName"))
                    Case "fid", "fcode", "fdisabled", "fcheck"
                        e.Cancel = True
                    Case "fparentid"
                        ' FParentID: when FUnique is 1 it is always locked; otherwise only in list
                        ' style.
                        If GridFields.Item(e.Row, "FUnique") = 0 Then
                            If rdoDataStyle2.CHECKED Then e.Cancel = True
                        Else
                            e.Cancel = True
                        End If
                    Case "fnodekey", "ffullname"
                        If rdoDataStyle2.CHECKED Then e.Cancel = True
                    Case Else
                        ' Exit Sub only skips the image check, which could add nothing once the
                        ' edit is already cancelled.
                        If GridFields.Item(e.Row, "FEditable") = 0 Or GridFields.Item(e.Row, "FUnique") = 1 Then
                            e.Cancel = True
                            Exit Sub
                        End If
                        If GridFields.Item(e.Row, "FDataType") = "图像" Then e.Cancel = True
                End Select
        End Select
    End Sub

    Private Sub rdoDataStyle1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoDataStyle1.CheckedChanged
        With GridFields
            Dim R As Integer '行号

            ' CheckedChanged fires both when the button is ticked and when it is cleared, so the
            ' Else branch runs whenever tree style is left for list style.
            If rdoDataStyle1.CHECKED Then
                '树型数据结构

                '删除隐藏的字段
                '组查询码
                R = .FindRow("FNodeKey", 0, "FSQLColumnName")
                ' A negative FindRow result means no row has that column name, so deleting is
                ' skipped.
                If R >= 0 Then .Rows.Delete(R)
                '全路径名称
                R = .FindRow("FFullName", 0, "FSQLColumnName")
                If R >= 0 Then .Rows.Delete(R)

                chkAllowGroup.Visible = True
                ' Re-runs the grouping handler so the grouping controls and the FParentID row
                ' follow chkAllowGroup again after list style enabled them unconditionally.
                Call chkAllowGroup_CheckedChanged(chkAllowGroup, e)
            Else
                '列表数据结构

                With .Rows.Add(2)
                    .Item("FIndex") = 3
                    .Item("FName") = "组查询码"
                    .Item("FSQLColumnName") = "FNodeKey"
                    .Item("FDataType") = "文本"
                    .Item("FSize") = 500
                    .Item("FPageName") = "1.基本资料"
                    .Item("FSrcTable") = ""
                    .Item("FSrcField") = "FID"
                    .Item("FDisplayField") = "FName"
                    .Item("FFilterField") = "FCode"
                    .Style.BackColor = Color.LightGray
                End With
                With .Rows.Add(5)
                    .Item("FIndex") = 6
                    .Item("FName") = "全路径名称"
                    .Item("FSQLColumnName") = "FFullName"
                    .Item("FDataType") = "文本"
                    .Item("FSize") = 500
                    .Item("FPageName") = "1.基本资料"
                    .Style.BackColor = Color.LightGray
                End With

                ' List style hides the grouping checkbox and enables the node-level and code-rule
                ' controls directly, without depending on chkAllowGroup.
                chkAllowGroup.Visible = False
                lblNodeLevels.Enabled = True
                NumNodeLevels.Enabled = True
                chkaloneProtect.Enabled = True
                lblGroupCodeRule.Enabled = True
                txtGroupCodeRule.Enabled = True
                chkNumFormatWithNodeCode.Enabled = True
                chkNumFormatWithNodeCode.CHECKED = True
            End If
        End With

        ' These controls are shown only in tree style, whichever branch ran above.
        lblGroupTableName.Visible = rdoDataStyle1.CHECKED
        cmbGroupTableName.Visible = rdoDataStyle1.CHECKED
        chkRecordViewProtect_Team.Visible = rdoDataStyle1.CHECKED

        lblCodeRule.Visible = rdoDataStyle1.CHECKED
        chkNumFormatWithNodeCode.Visible = rdoDataStyle1.CHECKED
        txtNumFormat.Visible = rdoDataStyle1.CHECKED
        chkDataMustAtLeaf.Visible = rdoDataStyle1.CHECKED
        chkaloneProtect.Visible = rdoDataStyle1.CHECKED
    End Sub

    Private Sub rdoDataStyle2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoDataStyle2.CheckedChanged
        ' sender is this radio button, so the team view-protect box is hidden while list style is
        ' selected.
        chkRecordViewProtect_Team.Visible = Not sender.Checked

        Dim R As Integer '行号

        '父节点字段
        R = GridFields.FindRow("FParentID", 0, "FSQLColumnName")
        ' Runs on both check and uncheck, clearing batch modification of FParentID on every style
        ' change.
        If R >= 0 Then GridFields.Item(R, "FAllowBatchModi") = 0 '取消允许批量修改
    End Sub

    Private Sub chkAllowGroup_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAllowGroup.CheckedChanged
        lblGroupTableName.Enabled = chkAllowGroup.Checked
        If EditMode = DBKeyAddOrEdit.Add Then
            lblGroupTableName.Enabled = chkAllowGroup.Checked
            cmbGroupTableName.Enabled = chkAllowGroup.Checked
        Else
            ' In Edit mode the group-table combo is enabled only when the table holds no rows;
            ' doubling any ] keeps the table name inside the bracket quoting of the count query.
            If txtTableName.Text <> "" Then
                '有记录不可编辑"文件夹专用数据表"
                cmbGroupTableName.Enabled = chkAllowGroup.Checked And IIf(Cnn.GetSingleValue("Select count(*) from [" & Replace(txtTableName.Text, "]", "]]") & "]") = 0, True, False)
            End If
        End If

        ' Every grouping setting below follows the checkbox, so unticking it greys all of them out
        ' together.
        lblNodeLevels.Enabled = chkAllowGroup.Checked
        NumNodeLevels.Enabled = chkAllowGroup.Checked
        chkDataMustAtLeaf.Enabled = chkAllowGroup.Checked
        chkaloneProtect.Enabled = chkAllowGroup.Checked
        lblGroupCodeRule.Enabled = chkAllowGroup.Checked
        txtGroupCodeRule.Enabled = chkAllowGroup.Checked
        chkNumFormatWithNodeCode.Enabled = chkAllowGroup.Checked
        chkRecordViewProtect_Team.Enabled = chkAllowGroup.Checked
        lblGroupNodeFormat.Enabled = chkAllowGroup.Checked
        cmbGroupNodeFormat.Enabled = chkAllowGroup.Checked

        Dim R As Integer '行号

        '父节点字段
        R = GridFields.FindRow("FParentID", 0, "FSQLColumnName")
        ' The FParentID row becomes visible and editable only while grouping is allowed.
        If R >= 0 Then
            GridFields.Item(R, "FVisible") = chkAllowGroup.Checked  '更改可见
            GridFields.Item(R, "FEditable") = chkAllowGroup.Checked '可编辑
        End If

        ' The combo handler is called directly so its work runs again after the enable states
        ' change, even though the selection is unchanged.
        cmbGroupTableName_SelectedIndexChanged(cmbGroupTableName, e)
    End Sub

#End Region

End Class
