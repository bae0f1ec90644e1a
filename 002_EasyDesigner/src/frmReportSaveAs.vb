' Collects a report code and a report name, rejects blank or quote-containing codes and blank
' names, and checks both against t_r_main before closing with OK. ParentID is shown through
' txtParentCode on load, using the shared Cnn connection.
Option Explicit On

Imports Easy.Win.Input

Public Class frmReportSaveAs

    ''' <summary>
    ''' Read only in Load, so it must be set before the form is shown.
    ''' </summary>
    Friend ParentID As Integer

    Private Sub frmReportSaveAs_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '读取上级组代码和名称
        txtParentCode.Connection = Cnn
        txtParentCode.Value(True) = ParentID

    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        '检查是否为无效的代码
        If Trim(txtReportID.Text) = "" Then
            MsgBox("请输入报表代码！", MsgBoxStyle.Exclamation, "提示")
            txtReportID.Focus()
            Return
        End If

        ' Both single and double quote characters are refused; Or evaluates both tests.
        If InStr(txtReportID.Text, "'") > 0 Or InStr(txtReportID.Text, Chr(34)) > 0 Then
            MsgBox("代码中不能有引号字符！", MsgBoxStyle.Exclamation, "提示")
            txtReportID.Focus()
            Return
        End If

        '检查是否输入报表名称
        If Trim(txtReportName.Text) = "" Then
            MsgBox("请输入报表名称！", MsgBoxStyle.Exclamation, "提示")
            txtReportName.Focus()
            Return
        End If

        '检查是否已存在当前代码 报表名称
        If EasyUser.IsUnique(Cnn, "t_r_main", "FReportID", Trim(txtReportID.Text), Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "", "指定报表代码已存在！", Easy.Win.EasyUser.DBKeyDataType.String) = False Then
            txtReportID.Focus()
            Return
        End If
        ' Checks use trimmed text, so " A " and "A" count as the same value; the failure message
        ' is handed to IsUnique, and this code only moves focus.
        If EasyUser.IsUnique(Cnn, "t_r_main", "FReportName", Trim(txtReportName.Text), Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "", "指定的报表名称已存在！", Easy.Win.EasyUser.DBKeyDataType.String) = False Then
            txtReportName.Focus()
            Return
        End If

        ' Reached only after every check passes; each failure returns early and leaves the form
        ' open.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub frmReportSaveAs_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        If e.KeyCode = Keys.Enter Then
            ' Enter moves focus forward, including controls without TabStop, and wraps from the
            ' last control to the first.
            Me.SelectNextControl(Me.ActiveControl, True, False, True, True)
        End If
    End Sub
End Class
