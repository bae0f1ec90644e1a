' Browses and edits development log records in EasyGrid1, which Load binds to the shared
' connection Cnn. The caller sets Default_Module and Default_Template before the form loads. Load
' copies them into the filter boxes, and btnAdd stamps them on new rows. btnLoad turns the date
' range and the optional filters into a WHERE clause for Retrieve. Cell changes and confirmed
' deletes are written back at once through Update, so there is no separate save step.
Imports Easy
Imports Easy.Win

Public Class frmDevelopLog
    ''' <summary>
    ''' Read in Load and btnAdd, so it must be set before the form is shown; an empty value leaves
    ''' the module filter off.
    ''' </summary>
    Friend Default_Module As String
    Friend Default_Template As String

    Private Sub frmDevelopLog_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Commits any cell still being edited so its change is not lost on close.
        EasyGrid1.FinishEditing()
    End Sub

    Private Sub frmDevelopLog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Defaults the range to the whole current year.
        C1DateEdit1.Value = CDate(Now.Year & "-01-01")
        C1DateEdit2.Value = CDate(Now.Year & "-12-31")
        cmbModule.Text = Default_Module
        txtTemplate.Text = Default_Template
        EasyGrid1.Connection = Cnn
    End Sub

    Private Sub btnLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoad.Click
        Dim sWhere As String
        ' The end date is padded to 23:59:59 so records from the last day are included.
        sWhere = "FDate between '" & Format(C1DateEdit1.Value, "yyyy-MM-dd") & " 00:00:00' And '" & Format(C1DateEdit2.Value, "yyyy-MM-dd") & " 23:59:59'"
        If cmbModule.Text <> "" Then
            sWhere &= " And FModule='" & EasyFC.SQLEncode(cmbModule.Text) & "'"
        End If
        If txtTemplate.Text <> "" Then
            ' Template and log text match anywhere in the field, while the module must match
            ' exactly.
            sWhere &= " And FTemplate like '%" & EasyFC.SQLEncode(txtTemplate.Text) & "%'"
        End If
        If txtLog.Text <> "" Then
            sWhere &= " And FDevelopLog like '%" & EasyFC.SQLEncode(txtLog.Text) & "%'"
        End If

        EasyGrid1.Retrieve(sWhere)
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        With EasyGrid1.Rows.Add
            .Item("FID") = System.Guid.NewGuid.ToString
            .Item("FDate") = Now
            .Item("FModule") = Default_Module
            .Item("FTemplate") = Default_Template
            ' A fixed user name is stored on every new row.
            .Item("FUserName") = "Admin"
        End With
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        ' With no current row there is nothing to delete.
        If EasyGrid1.Row < 0 Then Exit Sub
        If MsgBox("确定删除选定的开发日志信息？", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
            EasyGrid1.Rows.Delete()
            EasyGrid1.Update()
        End If
    End Sub

    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        EasyPrint.ExportData("开发日志", "", EasyGrid1, True, True, Nothing)
    End Sub

    Private Sub EasyGrid1_ItemChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.ItemChangedEventArgs) Handles EasyGrid1.ItemChanged
        ' Saves each edited cell as soon as it changes.
        EasyGrid1.Update()
    End Sub
End Class
