' Edits one row of t_bill_relsyn, a link between a source bill type and field and a target bill
' type and field, plus the target's check, disable, delete and edit options. The caller sets
' AddOrEdit and, for an edit, the four original key values before showing the form. Load fills the
' controls from the stored row. Choosing a bill type reloads that side's field list. OK validates
' the input, checks for a duplicate key, then inserts or updates and returns DialogResult.OK.
Imports Easy.Win.Input
Imports Easy.Win

Public Class frmRelSynBillSet
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Chooses the insert or update path in both Load and btnOK_Click, so it must be set before the
    ''' form loads.
    ''' </summary>
    Friend AddOrEdit As Easy.Win.EasyUser.DBKeyAddOrEdit
    ''' <summary>
    ''' These four fields are the original key of the row being edited. The Update's Where clause
    ''' uses them, so changing any key in the combos rewrites that same row rather than adding one.
    ''' </summary>
    Friend SrcBillType As String
    Friend SrcRelField As String
    Friend TagBillType As String
    Friend TagRelField As String

    Private Sub frmAutoGenerateBillSet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.cmbSrcBillType.Connection = Cnn : Me.cmdTrgBillType.Connection = Cnn
        Me.cmbSrcRelField.Connection = Cnn : Me.cmbTagRelField.Connection = Cnn
        ' In add mode only the two check-level combos get a default (their first item); every
        ' other control keeps its designer state.
        If AddOrEdit = Win.EasyUser.DBKeyAddOrEdit.Add Then
            Me.cmbSrcCheckLevel.SelectedIndex = 0
            Me.cmbTagCheckLevel.SelectedIndex = 0
            Exit Sub
        End If

        ' The row is looked up by all four original key values, which matches the key the OK
        ' handler writes.
        Dim row As DataRow = Cnn.GetSingleRow("Select * from t_bill_relsyn Where FSrcBillType='" & SqlText(SrcBillType) & "' And FSrcRelField='" & SqlText(SrcRelField) & "' And FTagBillType='" & SqlText(TagBillType) & "' And FTagRelField='" & SqlText(TagRelField) & "'")
        ' Bill types are assigned before their related fields; a ValueChanged on either bill-type
        ' combo points the matching field combo at that template's fields.
        cmbSrcBillType.Value(True) = SrcBillType
        cmbSrcRelField.Value(True) = SrcRelField
        cmdTrgBillType.Value(True) = TagBillType
        cmbTagRelField.Value(True) = TagRelField

        ' Stored check levels are 1-based and combo indexes 0-based, so level 1 shows as index 0;
        ' btnOK_Click adds the 1 back.
        Me.cmbSrcCheckLevel.SelectedIndex = row("FSrcCheckLevel") - 1
        Me.cmbTagCheckLevel.SelectedIndex = row("FTagCheckLevel") - 1
        Me.chkTagAutoCheck.Checked = row("FTagAutoCheck")
        Me.chkTagAutoDisable.Checked = row("FTagAutoDisable")
        Me.chkTagAutoDele.Checked = row("FTagAutoDele")
        Me.chkTagNoFreeCheck.Checked = row("FTagNoFreeCheck")
        Me.chkTagNoFreeEdit.Checked = row("FTagNoFreeEdit")
        Me.chkTagNoFreeDisable.Checked = row("FTagNoFreeDisable")
        Me.chkTagNoFreeDele.Checked = row("FTagNoFreeDele")
        Me.chkActive.Checked = row("FActive")
        Me.txtComment.Text = row("FComment")
    End Sub

    ''' <summary>
    ''' Converts any value to a string, with Nothing giving an empty string, and passes it through
    ''' EasyFC.SQLEncode. Every quoted key in this form goes through here.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As Object) As String
        Return EasyFC.SQLEncode(Convert.ToString(value))
    End Function

    Private Sub cmbSrcBillType_ValueChanged(ByVal sender As Object, ByVal e As Easy.Win.Input.ValueChangedEventArgs) Handles cmbSrcBillType.ValueChanged
        ' Offers only fields of the chosen source template whose FDataType is 2, using FLabelText
        ' as the description column.
        Me.cmbSrcRelField.SourceString = "Select FFieldName,FFieldDesc=FLabelText from t_m_ctl_base Where FTemplateID='" & SqlText(e.NewValue) & "' And FDataType=2"
    End Sub

    Private Sub cmdTrgBillType_ValueChanged(ByVal sender As Object, ByVal e As Easy.Win.Input.ValueChangedEventArgs) Handles cmdTrgBillType.ValueChanged
        Me.cmbTagRelField.SourceString = "Select FFieldName,FFieldDesc=FLabelText from t_m_ctl_base Where FTemplateID='" & SqlText(e.NewValue) & "' And FDataType=2"
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Each check shows a message and returns, leaving the form open and nothing written.
        If Me.cmbSrcBillType.Value(True) = "" OrElse Me.cmdTrgBillType.Value(True) = "" Then MsgBox("请指定源单据代码和生成单据的代码！", MsgBoxStyle.Information, "提示") : Exit Sub
        If Me.cmbSrcRelField.Value(True) = "" OrElse Me.cmbTagRelField.Value(True) = "" Then MsgBox("请指定源单据关联字段和生成单据的关联字段！", MsgBoxStyle.Information, "提示") : Exit Sub

        Dim sSQL As String
        If AddOrEdit = Win.EasyUser.DBKeyAddOrEdit.Add Then
            ' An added link must not repeat an existing four-part key.
            If Cnn.GetSingleValue("Select count(*) from t_bill_relsyn Where FSrcBillType='" & SqlText(Me.cmbSrcBillType.Value(True)) & "' And FSrcRelField='" & SqlText(Me.cmbSrcRelField.Value(True)) & "' And FTagBillType='" & SqlText(Me.cmdTrgBillType.Value(True)) & "' And FTagRelField='" & SqlText(Me.cmbTagRelField.Value(True)) & "'") > 0 Then
                MsgBox("该关联同步已经存在！", MsgBoxStyle.Exclamation, "提示") : Exit Sub
            End If
            ' Checkboxes are written as 1 or 0 and check levels as index + 1. FIndex is the
            ' current row count plus one, so with 5 rows the new row gets 6.
            sSQL = "Insert Into t_bill_relsyn(FSrcBillType,FSrcRelField,FTagBillType,FTagRelField,FSrcCheckLevel,FTagAutoCheck,FTagCheckLevel,FTagAutoDisable,FTagAutoDele,FTagNoFreeEdit,FTagNoFreeCheck,FTagNoFreeDisable,FTagNoFreeDele,FActive,FComment,FIndex)" & _
                   "Values('" & SqlText(Me.cmbSrcBillType.Value(True)) & "','" & SqlText(Me.cmbSrcRelField.Value(True)) & "','" & SqlText(Me.cmdTrgBillType.Value(True)) & "','" & SqlText(Me.cmbTagRelField.Value(True)) & "'," & Me.cmbSrcCheckLevel.SelectedIndex + 1 & "," & IIf(Me.chkTagAutoCheck.Checked, 1, 0) & "," & Me.cmbTagCheckLevel.SelectedIndex + 1 & "," & IIf(Me.chkTagAutoDisable.Checked, 1, 0) & "," & IIf(Me.chkTagAutoDele.Checked, 1, 0) & "," & IIf(Me.chkTagNoFreeEdit.Checked, 1, 0) & "," & IIf(Me.chkTagNoFreeCheck.Checked, 1, 0) & "," & IIf(Me.chkTagNoFreeDisable.Checked, 1, 0) & "," & IIf(Me.chkTagNoFreeDele.Checked, 1, 0) & "," & IIf(Me.chkActive.Checked, 1, 0) & ",'" & EasyFC.SQLEncode(Me.txtComment.Text) & "'," & Cnn.GetSingleValue("Select isnull(count(*),0)+1 from t_bill_relsyn") & ")"
            Cnn.Execute(sSQL)
        Else
            ' The edited row itself is excluded by its original key, so saving without changing
            ' the key does not count as a duplicate.
            If Cnn.GetSingleValue("Select count(*) from t_bill_relsyn Where FSrcBillType='" & SqlText(Me.cmbSrcBillType.Value(True)) & "' And FSrcRelField='" & SqlText(Me.cmbSrcRelField.Value(True)) & "' And FTagBillType='" & SqlText(Me.cmdTrgBillType.Value(True)) & "' And FTagRelField='" & SqlText(Me.cmbTagRelField.Value(True)) & "' And Not (FSrcBillType='" & SqlText(SrcBillType) & "' And FSrcRelField='" & SqlText(SrcRelField) & "' And FTagBillType='" & SqlText(TagBillType) & "' And FTagRelField='" & SqlText(TagRelField) & "')") > 0 Then
                MsgBox("该关联同步已经存在！", MsgBoxStyle.Exclamation, "提示") : Exit Sub
            End If
            ' FIndex is left unchanged on update; only the key, the options, the comment and
            ' FActive are rewritten.
            sSQL = "Update t_bill_relsyn set FSrcBillType='" & SqlText(Me.cmbSrcBillType.Value(True)) & "',FSrcRelField='" & SqlText(Me.cmbSrcRelField.Value(True)) & "',FTagBillType='" & SqlText(Me.cmdTrgBillType.Value(True)) & "',FTagRelField='" & SqlText(Me.cmbTagRelField.Value(True)) & "',FSrcCheckLevel=" & Me.cmbSrcCheckLevel.SelectedIndex + 1 & ",FTagCheckLevel=" & Me.cmbTagCheckLevel.SelectedIndex + 1 & ",FTagAutoCheck=" & IIf(Me.chkTagAutoCheck.Checked, 1, 0) & ",FTagAutoDisable=" & IIf(Me.chkTagAutoDisable.Checked, 1, 0) & ",FTagAutoDele=" & IIf(Me.chkTagAutoDele.Checked, 1, 0) & _
                                            ",FTagNoFreeCheck=" & IIf(Me.chkTagNoFreeCheck.Checked, 1, 0) & ",FTagNoFreeEdit=" & IIf(Me.chkTagNoFreeEdit.Checked, 1, 0) & ",FTagNoFreeDisable=" & IIf(Me.chkTagNoFreeDisable.Checked, 1, 0) & ",FTagNoFreeDele=" & IIf(Me.chkTagNoFreeDele.Checked, 1, 0) & ",FComment='" & EasyFC.SQLEncode(Me.txtComment.Text) & "',FActive=" & IIf(Me.chkActive.Checked, 1, 0) & _
                                            " Where FSrcBillType='" & SqlText(SrcBillType) & "' And FSrcRelField='" & SqlText(SrcRelField) & "' And FTagBillType='" & SqlText(TagBillType) & "' And FTagRelField='" & SqlText(TagRelField) & "'"
            Cnn.Execute(sSQL)
        End If
        ' DialogResult becomes OK only after a successful Execute, which lets the caller tell a
        ' save from a cancel.
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub
End Class
