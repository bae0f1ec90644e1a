' Lets the command designer form fill grid column drop-downs with updatable field names for a
' chosen bill template or item class, and open or create the query and report definitions a
' command refers to. Opening an existing query or report first reuses a matching MDI child window;
' otherwise it checks the definition's edit lock and opens a fresh dialog, read-only if the user
' accepts the lock. The signature tab pages fill their template lists the first time they are
' shown. The other handlers keep paired radio buttons, combos and check boxes consistent.
Imports System.Data.Common
Imports System.Security.Cryptography
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command
Imports Easy.Win.Input
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyUser
Imports Easy.Win.Print
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports C1.Win.C1Chart
Imports Easy.Win.MainMenu

Partial Public Class frmCommandDefined
    Inherits System.Windows.Forms.Form

    Friend WithEvents C1DockingTab1 As C1.Win.C1Command.C1DockingTab
    Friend WithEvents GridAddBillPara As Easy.Win.EasyGrid
    Friend WithEvents GridAddBasicPara As Easy.Win.EasyGrid
    Friend WithEvents cmbSelQueryID As Easy.Win.Input.EasyComboBox
    Friend WithEvents cmbSelReportID As Easy.Win.Input.EasyComboBox

    ''' <summary>
    ''' Builds a pipe-joined list of the template's updatable header fields (FUpdate=1), followed by
    ''' its updatable grid tables prefixed with "Grid.". Single quotes in the value are doubled so
    ''' it fits inside the quoted SQL literal. nStr starts as Nothing, so rows A and B give "|A|B".
    ''' The leading pipe lets the C1FlexGrid editor accept typed values that are not in the list. No
    ''' rows leaves the ComboList empty.
    ''' </summary>
    Private Sub cmbBillTypeAdd_ValueChanged(ByVal sender As Object, ByVal e As Easy.Win.Input.ValueChangedEventArgs)
        Dim dt As DataTable
        Dim nTemplateID As String = Replace(sender.Value & "", "'", "''")
        dt = Cnn.GetDataTable("Select FFieldName from t_m_ctl_base Where FTemplateID='" & nTemplateID & "' And FUpdate=1 Union All Select 'Grid.'+FUpdateTableName as FFieldName from t_m_ctl_grid Where FTemplateID='" & nTemplateID & "' And FAllowUpdate>0")
        Dim nDr As DataRow
        Dim nStr As String
        For Each nDr In dt.Rows
            nStr = nStr & "|" & nDr("FFieldName")
        Next
        GridAddBillPara.Cols(0).ComboList = nStr
    End Sub

    ''' <summary>
    ''' Same pipe-list pattern as the bill case, taking each property column name of the chosen item
    ''' class for the basic-data parameter grid.
    ''' </summary>
    Private Sub cmbItemClassAdd_ValueChanged(ByVal sender As Object, ByVal e As Easy.Win.Input.ValueChangedEventArgs)
        Dim dt As DataTable
        Dim nItemClassID As String = Replace(sender.Value & "", "'", "''")
        dt = Cnn.GetDataTable("Select FSQLColumnName from t_ItemPropDesc Where FItemClassID='" & nItemClassID & "'")
        Dim nDr As DataRow
        Dim nStr As String
        For Each nDr In dt.Rows
            nStr = nStr & "|" & nDr("FSQLColumnName")
        Next
        GridAddBasicPara.Cols(0).ComboList = nStr
    End Sub

    Private Sub btnSelectFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectFile.Click
        Dim nDialogOpen As New OpenFileDialog
        ' No FilterIndex is set, so the dialog opens on the first entry, which covers exe, bat and
        ' cmd files together.
        nDialogOpen.Filter = "所有可执行文件(*.exe;*.bat;*.cmd)|*.exe;*.bat;*.cmd|可以执行文件(*.exe)|*.exe|批处理文件(*.bat;*.cmd)|*.bat;*.cmd|所有文件(*.*)|*.*"
        If nDialogOpen.ShowDialog = DialogResult.OK Then
            txtFile.Text = nDialogOpen.FileName
        End If
        nDialogOpen.Dispose()
        nDialogOpen = Nothing
    End Sub

    ''' <summary>
    ''' The fixed bill type combo and the dynamic bill-type field combo are mutually exclusive, so
    ''' each change enables exactly one of them.
    ''' </summary>
    Private Sub rdoCheckBill_DynBillTypeField_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoCheckBill_DynBillTypeField.CheckedChanged
        Me.cmbCheckBill_BillType.Enabled = Not Me.rdoCheckBill_DynBillTypeField.Checked
        Me.cmbCheckBill_DynBillTypeField.Enabled = Me.rdoCheckBill_DynBillTypeField.Checked
    End Sub

    ''' <summary>
    ''' Same exclusive enabling as the check-bill pair, applied to the uncheck-bill controls.
    ''' </summary>
    Private Sub rdoUnCheckBill_DynBillTypeField_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoUnCheckBill_DynBillTypeField.CheckedChanged
        Me.cmbUnCheckBill_BillType.Enabled = Not Me.rdoUnCheckBill_DynBillTypeField.Checked
        Me.cmbUnCheckBill_DynBillTypeField.Enabled = Me.rdoUnCheckBill_DynBillTypeField.Checked
    End Sub

    ''' <summary>
    ''' Both radio buttons share this handler. Each query aliases its columns to FQueryID and
    ''' FQueryName so cmbRelDataClassID reads either source the same way: bill templates of FClass
    ''' 0, or item classes.
    ''' </summary>
    Private Sub rdoBill_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoBasic.CheckedChanged, rdoBill.CheckedChanged
        Dim nStr As String
        If Me.rdoBill.Checked Then
            nStr = "Select FTemplateID as FQueryID,FTemplateName as FQueryName from t_m_form Where FClass=0 Order By FIndex"
        Else
            nStr = "Select FItemClassID as FQueryID,FName as FQueryName from t_ItemClass Order By FIndex"
        End If
        Me.cmbRelDataClassID.SourceString = nStr
    End Sub

    Private Sub btnModiSelQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnModiSelQuery.Click
        Dim nQueryID As String
        nQueryID = Me.cmbSelQueryID.Value
        ' An empty selection means there is nothing to open.
        If nQueryID = "" Then
            Exit Sub
        End If
        ' If this query is already open as an MDI child, that instance is detached from the MDI
        ' parent, has its menu shown, and is run modally. It is disposed when closed, so the open
        ' window does not survive the edit.
        For Each frm As Object In MainWin.MdiChildren
            If TypeOf frm Is frmReportQuery AndAlso frm.QueryID = nQueryID Then
                frm.Visible = False
                frm.MdiParent = Nothing
                CType(frm, frmReportQuery).C1MainMenu1.Visible = True
                frm.StartPosition = FormStartPosition.CenterScreen
                frm.ShowDialog()  '以Dialog方式打开，关闭窗体时窄体不消失
                frm.Dispose()
                frm = Nothing
                Exit Sub
            End If
        Next

        Dim nLocked As Boolean
        Dim nLocker As String
        ' The lock key is "1-" plus the query ID in t_r_sql_query. A reported lock gives the user
        ' a choice between cancelling and opening read-only, and that choice becomes the form's
        ' DataLocked.
        If EasyUser.IsDataLocked("t_r_sql_query", "1-" & nQueryID, False, nLocker) Then
            If MsgBox("指定查询定义信息已被" & nLocker & "锁定，是否以只读方式打开？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "提示") = MsgBoxResult.No Then
                Exit Sub
            Else
                nLocked = True
            End If
        End If
        Dim nFrm As Object
        nFrm = New frmReportQuery
        nFrm.DataLocked = nLocked
        nFrm.QueryID = nQueryID  '一定要在StartPosition操作前进行，StartPosition=Manual + CL，否则改变启动位置会改变窗体大小
        nFrm.StartPosition = FormStartPosition.CenterScreen    '启动位置会导致窗体大小改变
        nFrm.ShowDialog()  ' Dialog显示的才是真正的ShowDialog，否则成了show了
        nFrm.Dispose()
        nFrm = Nothing
    End Sub

    Private Sub btnNewSelQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewSelQuery.Click
        Dim nFrm As New frmReportQueryEdit
        ' QueryType 1 matches the "1-" prefix used for the lock key when the query is later
        ' opened.
        nFrm.AddOrEdit = DBKeyAddOrEdit.Add
        nFrm.QueryType = 1
        Dim nRet As Integer
        nRet = nFrm.ShowDialog()
        ' Only a confirmed new query is selected and then opened at once through the modify
        ' handler, using the ID typed in the edit dialog.
        If nRet = DialogResult.OK Then
            Me.cmbSelQueryID.Value = nFrm.txtQueryID.Text.Trim
            Me.btnModiSelQuery_Click(btnModiSelQuery, e)
        End If
        nFrm.Dispose()
        nFrm = Nothing
    End Sub

    Private Sub btnModiSelReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnModiSelReport.Click
        Dim nReportID As String
        nReportID = Me.cmbSelReportID.Value
        If nReportID = "" Then
            Exit Sub
        End If
        For Each frm As Object In MainWin.MdiChildren
            ' Reuses an open report window of any of the three report styles whose ReportID
            ' matches, shown modally and disposed as for queries.
            If (TypeOf frm Is FrmReportStyle1 Or TypeOf frm Is FrmReportStyle2 Or TypeOf frm Is FrmReportStyle3) AndAlso frm.ReportID = nReportID Then
                frm.Visible = False
                frm.MdiParent = Nothing
                CType(frm, FrmReportStyle1).C1MainMenu1.Visible = True
                frm.StartPosition = FormStartPosition.CenterScreen
                frm.ShowDialog()  '以Dialog方式打开，关闭窗体时窗体不消失
                frm.Dispose()
                frm = Nothing
                Exit Sub
            End If
        Next
        Dim nLocked As Boolean
        Dim nLocker As String
        ' Report locks are keyed by the bare report ID in t_r_main, unlike the prefixed query key.
        If EasyUser.IsDataLocked("t_r_main", nReportID, False, nLocker) Then
            If MsgBox("指定报表定义信息已被" & nLocker & "锁定，是否以只读方式打开？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "提示") = MsgBoxResult.No Then
                Exit Sub
            Else
                nLocked = True
            End If
        End If
        Dim nFrm As Object
        ' LoadReport receives the lock flag and returns the report form. The lines below detach it
        ' from the MDI parent so it can run as a modal dialog.
        nFrm = ModReportData.LoadReport(Cnn, nReportID, nLocked)
        nFrm.Visible = False '无此必要，用Dialog打开
        nFrm.MdiParent = Nothing
        CType(nFrm, FrmReportStyle1).C1MainMenu1.Visible = True
        nFrm.StartPosition = FormStartPosition.CenterScreen    '启动位置会导致窗体大小改变
        nFrm.ShowDialog()  ' Dialog显示的才是真正的ShowDialog，否则成了show了
        nFrm.Dispose()
        nFrm = Nothing
    End Sub

    Private Sub btnNewSelReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewSelReport.Click
        Dim nFrm As New FrmReportNew
        Dim nRet As Integer
        nRet = nFrm.ShowDialog
        If nRet = DialogResult.OK Then
            ' The new report is opened for editing only when EasyRadioButton1 on the new-report
            ' dialog is 0. Other values close without changing the selection.
            If nFrm.EasyRadioButton1.Value = 0 Then
                Me.cmbSelReportID.Value = nFrm.txtReportID.Text.Trim
                Me.btnModiSelReport_Click(btnModiSelReport, e)
            End If
        End If
        nFrm.Dispose()
        nFrm = Nothing
    End Sub

    Private Sub C1DockingTab1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Me.C1DockingTab1.SelectedIndex = 5 Then '签字页，插入字段图标时用
            '加载表单列表
            If Me.cmbSetFlagTemplateID.Items.Count = 0 Then
                Dim nDt As DataTable
                nDt = Cnn.GetDataTable("Select FTemplateID,FTemplateName from t_m_form Where FClass=0 order by FTemplateID")
                For Each Dr As DataRow In nDt.Rows
                    Me.cmbSetFlagTemplateID.AddItem(Dr("FTemplateID") & " " & Dr("FTemplateName"), Dr("FTemplateID"))
                Next
                nDt.Dispose()
                nDt = Nothing
            End If
        ElseIf Me.C1DockingTab1.SelectedIndex = 8 Then '报表签字页
            '加载表单列表
            If Me.cmbRptSetFlagTemplateID.Items.Count = 0 Then
                Dim nDt As DataTable
                nDt = Cnn.GetDataTable("Select FTemplateID,FTemplateName from t_m_form Where FClass=0 order by FTemplateID")
                For Each Dr As DataRow In nDt.Rows
                    Me.cmbRptSetFlagTemplateID.AddItem(Dr("FTemplateID") & " " & Dr("FTemplateName"), Dr("FTemplateID"))
                Next
                nDt.Dispose()
                nDt = Nothing
            End If

        End If
    End Sub

    Private Sub chkImportGridDataUpdate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkImportGridDataUpdate.CheckedChanged
        ' Updating existing rows on import and clearing the grid first cannot both be on. Checking
        ' update forces clear off and locks it, and unchecking only unlocks clear without
        ' restoring its earlier state.
        If Me.chkImportGridDataUpdate.Checked Then
            Me.chkImportGridDataClear.Enabled = False
            Me.chkImportGridDataClear.Checked = False
        Else
            Me.chkImportGridDataClear.Enabled = True
        End If
    End Sub
End Class
