' Edits exclusion rules in t_bill_relsyn, meaning rows whose FSrcRelField is empty, for one source
' bill type and check level. The caller sets AddOrEdit, SrcBillType and SrcCheckLevel before
' showing the form. In Edit mode, Load reads the stored rule and fills the grid of target bill
' types. The add and remove buttons change only the grid. btnOK checks for clashes, rewrites all
' rows of the rule inside one transaction, and closes with OK.
Imports Easy.Win
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyReport
Imports Easy.Win.EasyUser
Imports Easy.Win.Input
Imports Easy.Win.EasyFC

Public Class frmRelExcludeSet
    ''' <summary>
    ''' Decides whether Load reads an existing rule, and whether btnOK deletes the old rows and
    ''' keeps their FIndex.
    ''' </summary>
    Friend AddOrEdit As Win.EasyUser.DBKeyAddOrEdit
    ''' <summary>
    ''' Key of the rule being edited. SrcCheckLevel is text and is turned into a number with Val in
    ''' every query, matching the combo index stored in FSrcCheckLevel.
    ''' </summary>
    Friend SrcBillType As String
    Friend SrcCheckLevel As String

    Private Sub frmRelExcludeSet_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cmbSrcBillType.Connection = Cnn

        If AddOrEdit = Win.EasyUser.DBKeyAddOrEdit.Add Then
            ' New rules start at the third check level.
            cmbSrcCheckLevel.SelectedIndex = 2
        Else
            Dim DR As DataRow

            ' One row is enough for the header values, since btnOK writes the same check level,
            ' active flag and comment on every row of a rule.
            DR = Cnn.GetSingleRow("Select top 1 * from t_bill_relsyn Where FSrcBillType='" & SQLEncode(SrcBillType) & "' And FSrcRelField='' And FTagRelField='' And FSrcCheckLevel=" & Val(SrcCheckLevel))

            cmbSrcBillType.Value(True) = SrcBillType
            cmbSrcCheckLevel.SelectedIndex = DR("FSrcCheckLevel")
            chkActive.Checked = DR("FActive")
            txtComment.Text = DR("FComment")
            
            'BillType
            EasyGrid1.Connection = Cnn
            ' The grid query takes the original bill type and check level as its parameters.
            EasyGrid1.Retrieve(New Object() {SrcBillType, SrcCheckLevel})
        End If
    End Sub

    Private Sub btnAddBillType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddBillType.Click
        Dim vFrm As New frmSelBillType, vRow As EasyGrid.RowCollection.Row
        vFrm.Grid = EasyGrid1
        If vFrm.ShowDialog = DialogResult.OK Then
            vRow = EasyGrid1.Rows.Add
            ' The template ID becomes the FTagBillType written by btnOK.
            vRow("FTemplateID") = vFrm.EasyComboBox1.Value(True)
            vRow("FTemplateName") = vFrm.EasyComboBox1.Field("FTemplateName")
            vRow = Nothing
        End If
        vFrm.Dispose()
        vFrm = Nothing
    End Sub

    Private Sub btnRemoveBillType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveBillType.Click
        ' Row is negative when no grid row is current, so nothing is deleted then.
        If EasyGrid1.Row >= 0 Then
            EasyGrid1.Rows.Delete()
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If cmbSrcBillType.Value(True) = "" Then
            MsgBox("请指定单据代码！", vbInformation, "提示")
            Exit Sub
        End If
        Dim vIndex As Integer

        If AddOrEdit = DBKeyAddOrEdit.Add Then
            If Cnn.GetSingleValue("Select count(*) from t_bill_relsyn Where FSrcBillType='" & SQLEncode(cmbSrcBillType.Value(True)) & "' And FSrcRelField='' And FSrcCheckLevel=" & cmbSrcCheckLevel.SelectedIndex) > 0 Then
                MsgBox("指定排除设置已经存在！", vbExclamation, "提示")
                Exit Sub
            End If

            ' The next FIndex after the highest exclusion index, or 1 when none exist, because
            ' IsNull turns the empty max into 0.
            vIndex = Cnn.GetSingleValue("Select IsNull(max(FIndex),0)+1 from t_bill_relsyn Where FSrcRelField=''")
        Else
            ' Only clashes with a key other than the original count. For example, saving A/1
            ' unchanged finds nothing, while changing A/1 to B/2 is refused if B/2 is already
            ' stored.
            If Cnn.GetSingleValue("Select count(*) from t_bill_relsyn Where FSrcBillType='" & SQLEncode(cmbSrcBillType.Value(True)) & "' And FSrcRelField='' And FSrcCheckLevel=" & cmbSrcCheckLevel.SelectedIndex & " And (FSrcBillType<>'" & SQLEncode(SrcBillType) & "' Or FSrcCheckLevel<>" & Val(SrcCheckLevel) & ")") > 0 Then
                MsgBox("指定排除设置已经存在！", vbExclamation, "提示")
                Exit Sub
            End If

            ' Edits keep the rule's existing FIndex.
            vIndex = Cnn.GetSingleValue("Select top 1 FIndex from t_bill_relsyn Where FSrcBillType='" & SQLEncode(SrcBillType) & "' And FSrcRelField='' And FSrcCheckLevel=" & Val(SrcCheckLevel))
        End If

        Dim vSQL As String

        Cnn.BeginTrans()
        If AddOrEdit = DBKeyAddOrEdit.Edit Then
            ' Old rows go first so the rule is rewritten whole, even when its key changed.
            Cnn.Execute("Delete from t_bill_relsyn Where FSrcBillType='" & SQLEncode(SrcBillType) & "' And FSrcRelField='' And FSrcCheckLevel=" & Val(SrcCheckLevel))
        End If

        If EasyGrid1.Rows.Count > 0 Then
            For i As Integer = 0 To EasyGrid1.Rows.Count - 1
                ' This runs after earlier inserts in the same transaction, so a bill type listed
                ' twice in the grid also fails here and rolls the whole save back.
                vSQL = "Select count(*) from t_bill_relsyn Where FSrcBillType='" & SQLEncode(cmbSrcBillType.Value(True)) & "' And FSrcRelField='' And FSrcCheckLevel=" & cmbSrcCheckLevel.SelectedIndex & " And FTagBillType='" & SQLEncode(EasyGrid1.Item(i, "FTemplateID") & "") & "'"
                If Cnn.GetSingleValue(vSQL) > 0 Then
                    Cnn.RollbackTrans()
                    MsgBox("排除单据[" & EasyGrid1.Item(i, "FTemplateID") & "]的设置已经存在，请仔细检查！", MsgBoxStyle.Exclamation, "提示")
                    Exit Sub
                End If

                vSQL = "Insert Into t_bill_relsyn(FSrcBillType,FSrcRelField,FSrcCheckLevel,FTagBillType,FTagRelField,FTagAutoDele,FActive,FComment,FIndex)" & _
                       "Values('" & SQLEncode(cmbSrcBillType.Value(True)) & "','',"
                vSQL &= cmbSrcCheckLevel.SelectedIndex & ",'" & SQLEncode(EasyGrid1.Item(i, "FTemplateID") & "") & "','',"
                ' FTagAutoDele is 1 only for check level index 0.
                vSQL &= IIf(cmbSrcCheckLevel.SelectedIndex = 0, 1, 0) & ","
                vSQL &= IIf(chkActive.Checked, 1, 0) & ",'" & SQLEncode(txtComment.Text) & "'," & vIndex & ")"
                Cnn.Execute(vSQL)
            Next
        Else 'FTagBillType为空表示设置全部
            vSQL = "Insert Into t_bill_relsyn(FSrcBillType,FSrcRelField,FSrcCheckLevel,FTagBillType,FTagRelField,FTagAutoDele,FActive,FComment,FIndex)" & _
                   "Values('" & SQLEncode(cmbSrcBillType.Value(True)) & "','',"
            vSQL &= cmbSrcCheckLevel.SelectedIndex & ",'','',"
            vSQL &= IIf(cmbSrcCheckLevel.SelectedIndex = 0, 1, 0) & ","
            vSQL &= IIf(chkActive.Checked, 1, 0) & ",'" & SQLEncode(txtComment.Text) & "'," & vIndex & ")"
            Cnn.Execute(vSQL)
        End If
        ' Reached only when no clash was found. The one exit inside the transaction rolls back
        ' first.
        Cnn.CommitTrans()

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
