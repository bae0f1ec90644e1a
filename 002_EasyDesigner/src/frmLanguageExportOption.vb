''' <summary>
''' Lets the user pick a language from a grid filled from the shared connection on load, then export
''' it to a .lan file chosen in a save dialog. The caller sets SelectedName and SelectedText before
''' showing the form; SelectedText labels the branch option and file name.
''' </summary>
Public Class frmLanguageExportOption
    Friend SelectedName As String
    Friend SelectedText As String
    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        ' There is nothing to export when the grid retrieved no languages.
        If EasyGrid1.Rows.Count = 0 Then
            MsgBox("请选择要导出的语种！", MsgBoxStyle.Exclamation, "提示")
            Return
        End If
        Dim sfd As New SaveFileDialog
        sfd.Filter = "语言包（*.lan）|*.lan|所有文件（*.*）|*.*"
        ' With incremental set and a checked branch option, SelectedText Main and language English
        ' give 增量语言包(Main)-English; otherwise the name is just English.
        sfd.FileName = IIf(Me.CheckBox1.Checked, "增量语言包" & IIf(Me.CheckBox2.Visible And Me.CheckBox2.Checked, "(" & Me.SelectedText & ")", "") & "-", "") & Me.EasyGrid1.Item(Nothing, "FLanguageName", Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer, True)
        If sfd.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim fl As IO.FileInfo
            Try
                fl = New IO.FileInfo(sfd.FileName)
                ' Any existing target is deleted first; if deletion fails, the export is
                ' abandoned.
                If fl.Exists Then
                    fl.Delete()
                End If
                fl = Nothing
            Catch ex As Exception
                MsgBox("删除文件：" & sfd.FileName & "出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                Return
            End Try
            MainWin.stbState.Text = "正在导出语言包..."
            ExportLanguage(sfd.FileName, CStr(Me.EasyGrid1.Item(Nothing, "FLanguageName", Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer, True)), Me.CheckBox1.Checked, Me.SelectedName)
            MainWin.stbState.Text = "就绪"
        End If
        sfd.Dispose()
        sfd = Nothing
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub frmLanguageExportOption_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.CheckBox2.Text = "只导出当前选中分支(" & Me.SelectedText & ")"
        Me.EasyGrid1.Connection = Cnn
        Me.EasyGrid1.Retrieve()
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' The branch option is offered only for incremental exports with a selected branch name.
        Me.CheckBox2.Visible = Me.CheckBox1.Checked And Me.SelectedName <> ""
    End Sub
End Class
