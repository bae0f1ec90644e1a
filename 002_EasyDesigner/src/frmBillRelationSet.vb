' Maintains relation settings for one template at a time. RadioButton1 selects type 0 (forms from
' t_m_form) and RadioButton2 selects type 1 (item classes from t_ItemClass). Choosing a template
' reloads Grid through Grid.Retrieve(type, template ID). Edit, Save and Cancel switch between
' browse and edit mode through SetCmdState. Save writes the grid inside a transaction, while
' Cancel reloads the grid and so drops unsaved changes.
Imports Easy.Win
Imports Easy.Win.EasyGrid

Public Class frmBillRelationSet

    Private Sub frmBillRelationSet_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Any answer other than Yes keeps the form open. cmdClose also comes through here, so it
        ' asks for the same confirmation.
        If MsgBox("确定要退出关联项设置程序吗？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "提示") <> MsgBoxResult.Yes Then
            e.Cancel = True
            Return
        End If

    End Sub

    Private Sub frmRelationSet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both controls need the shared connection before they can load data, and the form opens
        ' in browse mode.
        cmbTemplate.Connection = Cnn
        Grid.Connection = Cnn

        SetCmdState(False)
    End Sub

    Private Sub cmbTemplate_ValueChanged(ByVal sender As Object, ByVal e As Win.Input.ValueChangedEventArgs) Handles cmbTemplate.ValueChanged
        ' The type is 0 when RadioButton1 is checked, otherwise 1. Cancel and Add compute it the
        ' same way, so all three must stay in step.
        Grid.Retrieve(IIf(RadioButton1.Checked, 0, 1), cmbTemplate.Value)
    End Sub

    '根据是否正在编辑设置工具栏按钮状态
    Private Sub SetCmdState(ByVal isEdit As Boolean)
        cmdCancel.Enabled = isEdit
        cmdSave.Enabled = isEdit
        cmdAddRel.Enabled = isEdit
        cmdDeleteRel.Enabled = isEdit

        cmdExport.Enabled = Not isEdit
        cmdEdit.Enabled = Not isEdit

        ' Grid edits, deletions and additions are possible only in edit mode. Template and type
        ' are locked then, so the loaded rows cannot change under the edit.
        Grid.AllowEditing = isEdit
        cmbTemplate.Enabled = Not isEdit
        RadioButton1.Enabled = Not isEdit
        RadioButton2.Enabled = Not isEdit

        If isEdit Then
            Grid.AllowDragging = 3
        Else
            Grid.AllowDragging = 1
        End If
    End Sub

    Private Sub Grid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid.DoubleClick
        If Not Grid.AllowEditing Then
            Return
        End If

        ' Only a double-click in the FDispGridName column acts, and only on rows whose FGridID is
        ' -1 and whose FClass equals the literal checked here.
        If Grid.Col = Grid.Cols.IndexOf("FDispGridName") Then
            If Grid.Item(Grid.Row, "FGridID") = -1 And Grid.Item(Grid.Row, "FClass") = "单据" Then
                Dim dlg As New frmSelectGrid
                With dlg
                    ' Quotes in FRelTemplateID are doubled before it is placed in the SQL. Only
                    ' grids with a non-empty FUpdateTableName and FAllowUpdate of at least 1 are
                    ' listed. isnull turns a null FDescript into '', so the comparison below
                    ' works.
                    Dim dtbl As DataTable = Cnn.GetDataTable("Select FGridID,FUpdateTableName,FDescript=isnull(FDescript,'')  " + _
                                                             " from t_m_ctl_grid where FTemplateID='" + Convert.ToString(Grid.Item(Grid.Row, "FRelTemplateID")).Replace("'", "''") + _
                                                             "' And FUpdateTableName<>'' And FAllowUpdate>=1")
                    Dim dr As DataRow
                    For Each dr In dtbl.Rows
                        ' An item is labelled with its description, or with its update table name
                        ' when the description is empty.
                        .ComboBox1.AddItem(IIf(dr("FDescript") <> "", dr("FDescript"), dr("FUpdateTableName")), dr("FGridID"))
                    Next

                    If .ShowDialog = Windows.Forms.DialogResult.OK Then
                        ' OK with nothing selected resets the display grid to -1 and an empty
                        ' name. Closing the dialog any other way leaves the row unchanged.
                        If Not .ComboBox1.SelectedValue Is Nothing Then
                            Grid.Item(Grid.Row, "FDispGridID") = .ComboBox1.SelectedValue
                            Grid.Item(Grid.Row, "FDispGridName") = .ComboBox1.SelectedText
                        Else
                            Grid.Item(Grid.Row, "FDispGridID") = -1
                            Grid.Item(Grid.Row, "FDispGridName") = ""
                        End If
                    End If
                    .Dispose()
                End With
            End If
        End If
    End Sub

    Private Sub cmdExport_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdExport.Click
        Dim dlg As New frmBillRelationExport
        dlg.ShowDialog()
        dlg.Dispose()
    End Sub

    Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdEdit.Click
        ' Editing needs a chosen template.
        If cmbTemplate.Value = "" Then
            Return
        End If

        SetCmdState(True)
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSave.Click
        ' If Grid.Update throws, the rollback undoes partial writes and the form stays in edit
        ' mode, so the user can retry or cancel.
        Cnn.BeginTrans()
        Try
            Grid.Update()
            Cnn.CommitTrans()

            SetCmdState(False)
        Catch ex As Exception
            Cnn.RollbackTrans()
            MsgBox("数据保存时出错：" + ex.Message(), MsgBoxStyle.Critical, "提示")
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCancel.Click
        ' Reloading from the database discards all unsaved edits.
        Grid.Retrieve(IIf(RadioButton1.Checked, 0, 1), cmbTemplate.Value)
        SetCmdState(False)
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdAddRel_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAddRel.Click
        ' The dialog receives the live grid along with the current template and type.
        Dim AddReport As New frmAddReport
        With AddReport
            .RelDataGrid = Grid
            .TemplateID = cmbTemplate.Value
            .Type = IIf(RadioButton1.Checked, 0, 1)
            .ShowDialog()
            .Dispose()
        End With
    End Sub

    Private Sub cmdDeleteRel_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDeleteRel.Click
        ' Only the current row is removed. The removal reaches the database only when Save runs.
        If Grid.Rows.Count = 0 Then
            Return
        End If

        If MsgBox("确定要删除选中的关联吗？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "提示") = MsgBoxResult.Yes Then
            Grid.Rows.Delete(Grid.Row)
        End If
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdHelp.Click
        EasyUser.Help(Me, "Designer")
    End Sub

    Private Sub SetItemSrc()
        If RadioButton1.Checked = True Then
            ' When chkShowHavRel is checked, only templates that already have t_m_Rel_BillSet rows
            ' of the matching FType are listed.
            cmbTemplate.SourceString = "Select FTemplateID,FTemplateName from t_m_form where FVisible=1 And FClass=0" + IIf(chkShowHavRel.Checked, " and exists(select FTemplateID from t_m_Rel_BillSet Where FTemplateID=t_m_form.FTemplateID and FType=0)", "") + " Order By FIndex"
        Else
            cmbTemplate.SourceString = "Select FItemClassID as FTemplateID,FName as FTemplateName from t_ItemClass where FVisible=1" + IIf(chkShowHavRel.Checked, " and exists(select FTemplateID from t_m_Rel_BillSet Where FTemplateID=t_ItemClass.FItemClassID and FType=1)", "") + " Order By FIndex"
        End If
    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        ' CheckedChanged fires whether RadioButton1 becomes checked or unchecked. Clearing the
        ' value makes the user pick a template from the new list.
        SetItemSrc()
        cmbTemplate.Value = ""
    End Sub

    Private Sub chkShowHavRel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowHavRel.CheckedChanged
        SetItemSrc()
    End Sub
End Class
