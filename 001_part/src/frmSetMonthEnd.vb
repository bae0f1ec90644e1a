''' <summary>
''' Month-end (menu command MonthEnd): closes the open month, the month of the start date in the Period row with
''' FYear=0. The month's bills get its period "yyyyMM" in FPeriod (BillEvent_BeforeUnCheck1 then refuses to
''' uncheck them), the month is written into Period with its year and month (UserEvent_BeforeCreateAccountDB looks
''' for it) and the open period starts on the first day of the next month (BillEvent_BeforeSave and BeforeCheck1
''' refuse earlier bills). The bill types scanned are those UserEvent_BeforeCreateAccountDB scans.
''' </summary>
Public Class frmSetMonthEnd

    Private m_StartDate As Date
    ''' <summary>The first day after the month being closed.</summary>
    Private m_EndDate As Date

    Private Sub frmSetMonthEnd_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim objStartDate As Object = Cnn.GetSingleValue("Select FStartDate from Period Where FYear=0")
        If Not IsDate(objStartDate) Then
            Me.lblPeriod.Text = "还没有设置本月起始日期，请先进行期间设置！"
            Me.btnOk.Enabled = False
            Exit Sub
        End If
        m_StartDate = CDate(objStartDate).Date
        m_EndDate = DateSerial(m_StartDate.Year, m_StartDate.Month + 1, 1)
        Me.lblPeriod.Text = "当前期间：" & m_StartDate.Year & "年" & m_StartDate.Month & "月（" & Format(m_StartDate, "yyyy-MM-dd") & " 至 " & Format(m_EndDate.AddDays(-1), "yyyy-MM-dd") & "）"
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim dtBillControl As DataTable
        Dim drBillControl As DataRow
        Dim lstBillControl As New List(Of DataRow)
        Dim strPeriod As String = Format(m_StartDate, "yyyyMM")
        Dim exror As Exception

        If EasyUser.GetServerDate < m_EndDate Then
            If MsgBox(m_StartDate.Year & "年" & m_StartDate.Month & "月还没有结束，是否结账？", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "提示") = MsgBoxResult.No Then Exit Sub
        End If
        ' Bill types with an FPeriod field; any unchecked, not disabled bill of the month stops the close.
        dtBillControl = Cnn.GetDataTable("Select FTemplateID,FTemplateName,FUpdateTableName from t_m_form Where FClass=0 And FVisible=1 And FUpdateTableName<>'' Order by FIndex")
        For Each drBillControl In dtBillControl.Rows
            Using comm As SqlClient.SqlCommand = CreateCommand("Select count(*) from t_m_ctl_base Where FTemplateID=@p0 And FFieldName='FPeriod'", drBillControl("FTemplateID"))
                If comm.ExecuteScalar() > 0 Then lstBillControl.Add(drBillControl)
            End Using
        Next
        For Each drBillControl In lstBillControl
            Using comm As SqlClient.SqlCommand = CreateCommand("Select count(*) from " & drBillControl("FUpdateTableName") & " Where FBillType=@p0 And FDate<@p1 And FCheck1=0 And FDisabled=0", drBillControl("FTemplateID"), m_EndDate)
                If comm.ExecuteScalar() > 0 Then
                    MsgBox("本月还有未审核的" & drBillControl("FTemplateName") & "，请检查！", MsgBoxStyle.Exclamation, "提示")
                    Exit Sub
                End If
            End Using
        Next
        Cnn.BeginTrans()
        Try
            For Each drBillControl In lstBillControl
                Using comm As SqlClient.SqlCommand = CreateCommand("Update " & drBillControl("FUpdateTableName") & " set FPeriod=@p0 Where FBillType=@p1 And FDate<@p2 And IsNull(FPeriod,'000000')='000000'", strPeriod, drBillControl("FTemplateID"), m_EndDate)
                    comm.ExecuteNonQuery()
                End Using
            Next
            Using comm As SqlClient.SqlCommand = CreateCommand("Insert into Period(FYear,FMonth,FPeriod,FStartDate) Values(@p0,@p1,@p2,@p3)", m_StartDate.Year, m_StartDate.Month, strPeriod, m_StartDate)
                comm.ExecuteNonQuery()
            End Using
            Using comm As SqlClient.SqlCommand = CreateCommand("Update Period set FStartDate=@p0 Where FYear=0", m_EndDate)
                comm.ExecuteNonQuery()
            End Using
            Cnn.CommitTrans()
        Catch exror
            Cnn.RollbackTrans()
            MsgBox("月末结账时出错，信息：" & exror.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End Try
        MsgBox(m_StartDate.Year & "年" & m_StartDate.Month & "月结账完成！", MsgBoxStyle.Information, "提示")
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
