''' <summary>
''' System initialisation (menu command SysInitialize, administrators only): starts the warehouse over. The bills of
''' every bill template (t_m_form, FClass=0) are deleted with their detail rows, the stock goes back to the opening
''' figures (or is cleared with them), the dated stock rows and the closed months are cleared, and the open period
''' starts on the given date. Basic data and the design stay.
''' </summary>
Public Class frmSysInitialize

    Private Sub frmSysInitialize_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim dtmToday As Date = EasyUser.GetServerDate
        Me.dtpStartDate.Value = DateSerial(dtmToday.Year, dtmToday.Month, 1)
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim dtBillControl As DataTable
        Dim drBillControl As DataRow
        Dim dtGrid As DataTable
        Dim drGrid As DataRow
        Dim exror As Exception

        If MsgBox("系统初始化将清除所有业务数据且不能恢复，是否继续？", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "提示") = MsgBoxResult.No Then Exit Sub
        dtBillControl = Cnn.GetDataTable("Select FTemplateID,FUpdateTableName from t_m_form Where FClass=0 And FUpdateTableName<>''")
        Cnn.BeginTrans()
        Try
            For Each drBillControl In dtBillControl.Rows
                ' Detail rows first: they are found through the bills of this type.
                dtGrid = New DataTable
                Using comm As SqlClient.SqlCommand = CreateCommand("Select FUpdateTableName from t_m_ctl_grid Where FTemplateID=@p0 And FUpdateTableName<>''", drBillControl("FTemplateID"))
                    Using da As New SqlClient.SqlDataAdapter(comm)
                        da.Fill(dtGrid)
                    End Using
                End Using
                For Each drGrid In dtGrid.Rows
                    Using comm As SqlClient.SqlCommand = CreateCommand("Delete from " & drGrid("FUpdateTableName") & " Where FBillID in (Select FBillID from " & drBillControl("FUpdateTableName") & " Where FBillType=@p0)", drBillControl("FTemplateID"))
                        comm.ExecuteNonQuery()
                    End Using
                Next
                Using comm As SqlClient.SqlCommand = CreateCommand("Delete from " & drBillControl("FUpdateTableName") & " Where FBillType=@p0", drBillControl("FTemplateID"))
                    comm.ExecuteNonQuery()
                End Using
            Next
            If Me.chkKeepInit.Checked Then
                Cnn.Execute("Update Materiel_Stock set FStockNumber=IsNull(FInitNumber,0),FStockMoney=IsNull(FInitMoney,0)")
            Else
                Cnn.Execute("Delete from Materiel_Stock")
            End If
            ' After the stock: its triggers write the day's dated rows.
            Cnn.Execute("Delete from Materiel_Stock_Check")
            Cnn.Execute("Delete from Period Where FYear<>0")
            Using comm As SqlClient.SqlCommand = CreateCommand("Update Period set FStartDate=@p0 Where FYear=0", Me.dtpStartDate.Value.Date)
                If comm.ExecuteNonQuery() = 0 Then
                    Using commAdd As SqlClient.SqlCommand = CreateCommand("Insert into Period(FYear,FMonth,FPeriod,FStartDate) Values(0,0,'000000',@p0)", Me.dtpStartDate.Value.Date)
                        commAdd.ExecuteNonQuery()
                    End Using
                End If
            End Using
            Cnn.CommitTrans()
        Catch exror
            Cnn.RollbackTrans()
            MsgBox("系统初始化时出错，信息：" & exror.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End Try
        MsgBox("系统初始化完成！", MsgBoxStyle.Information, "提示")
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
