' Dialog that collects a code and a name for a new navigation layer and returns OK only once both
' pass validation. The checks run in order: code present, code free of spaces and single quotes,
' name present, then code and name each unused in t_menu_nvg_layer. The first failure puts focus
' on the offending box and ends the click. ParentID must be set before the form loads, since Load
' copies it into the parent-code box.
Imports Easy.Win.EasyBase
Public Class frmNvgLayerSaveAs

    Friend ParentID As Integer

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        If Trim(txtID.Text) = "" Then
            MsgBox("请输入层代码！", MsgBoxStyle.Exclamation Or MsgBoxStyle.OKOnly, "提示")
            txtID.Focus()
            Exit Sub
        ElseIf InStr(Trim(txtID.Text), "'") > 0 Or InStr(Trim(txtID.Text), " ") > 0 Then
            MsgBox("代码中不能有空格、单引号之类的字符！", MsgBoxStyle.Exclamation Or MsgBoxStyle.OKOnly, "提示")
            txtID.Focus()
            Exit Sub
        End If

        If Trim(txtName.Text) = "" Then
            MsgBox("请输入层名称！", MsgBoxStyle.Exclamation Or MsgBoxStyle.OKOnly, "提示")
            txtName.Focus()
            Exit Sub
        End If


        ' Checked in Add mode against existing rows; the message passed in is the text for a
        ' duplicate code.
        If EasyUser.IsUnique(Cnn, "t_menu_nvg_layer", "FLayerID", Trim(txtID.Text), Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "", "指定的层代码已存在！", Easy.Win.EasyUser.DBKeyDataType.[String]) = False Then
            txtID.Focus()
            Exit Sub
        End If

        If EasyUser.IsUnique(Cnn, "t_menu_nvg_layer", "FLayerName", Trim(txtName.Text), Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "", "指定的层名称已存在！", Easy.Win.EasyUser.DBKeyDataType.[String]) = False Then
            txtName.Focus()
            Exit Sub
        End If

        ' Reached only when every check has passed; setting DialogResult to OK is what tells the
        ' caller to go ahead.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub frmSaveAs_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.Enter Then
            ' Enter moves focus forward through tab-stop controls, including nested ones, and
            ' wraps from the last control to the first.
            Me.SelectNextControl(Me.ActiveControl, True, False, True, True)
        End If
    End Sub

    Private Sub frmNvgLayerSaveAs_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' KeyPreview lets the form's KeyUp handler see Enter before the focused control does.
        Me.KeyPreview = True
        txtParentCode.Connection = Cnn
        txtParentCode.Value = ParentID

    End Sub
End Class
