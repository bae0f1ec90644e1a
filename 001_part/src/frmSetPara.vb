''' <summary>
''' Period setting (menu command SetPeriod): the start date of the open period, the Period row with FYear=0 and
''' FPeriod '000000'. BillEvent_BeforeSave and BeforeCheck1 refuse bills dated before it; month-end moves it on.
''' Once a month is closed (a Period row with its year) the date belongs to month-end and is only shown here.
''' </summary>
Public Class frmSetPara

    Private Sub frmSetPara_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim objStartDate As Object = Cnn.GetSingleValue("Select FStartDate from Period Where FYear=0")
        If IsDate(objStartDate) Then
            Me.dtpStartDate.Value = CDate(objStartDate)
        Else
            Dim dtmToday As Date = EasyUser.GetServerDate
            Me.dtpStartDate.Value = DateSerial(dtmToday.Year, dtmToday.Month, 1)
        End If
        If Cnn.GetSingleValue("Select count(*) from Period Where FYear<>0") > 0 Then
            Me.dtpStartDate.Enabled = False
            Me.btnOk.Enabled = False
            Me.lblPrompt.Text = "已经月结，本月起始日期由月末结账确定，不能修改！"
        End If
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim exror As Exception
        Try
            If Cnn.GetSingleValue("Select count(*) from Period Where FYear=0") > 0 Then
                Using comm As SqlClient.SqlCommand = CreateCommand("Update Period set FStartDate=@p0 Where FYear=0", Me.dtpStartDate.Value.Date)
                    comm.ExecuteNonQuery()
                End Using
            Else
                Using comm As SqlClient.SqlCommand = CreateCommand("Insert into Period(FYear,FMonth,FPeriod,FStartDate) Values(0,0,'000000',@p0)", Me.dtpStartDate.Value.Date)
                    comm.ExecuteNonQuery()
                End Using
            End If
            Me.DialogResult = DialogResult.OK
        Catch exror
            MsgBox("保存期间设置时出错，信息：" & exror.Message, MsgBoxStyle.Exclamation, "提示")
        End Try
    End Sub
End Class
