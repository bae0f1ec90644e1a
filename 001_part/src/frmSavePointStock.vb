''' <summary>
''' Pushes stock out for counting (menu command cmdSavePointStock): the storage's current stock (Materiel_Stock) is
''' kept as its rows of Materiel_Stock_Check for the count date. The count bill (CheckBill) reads them: cmdReadAccount
''' by storage, goods and count date, GridItemChanged by storage and goods.
''' </summary>
Public Class frmSavePointStock

    Private Sub frmSavePointStock_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.cmbStorage.DisplayMember = "FName"
        Me.cmbStorage.ValueMember = "FID"
        Me.cmbStorage.DataSource = Cnn.GetDataTable("Select FID,FName from Base_Storage Where IsNull(FDisabled,0)=0 Order by FCode")
        ' The date has no time part, so it compares equal to the FDate values that btnOk_Click
        ' writes.
        Me.dtpDate.Value = EasyUser.GetServerDate.Date
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim intStorageID As Integer
        ' The time is dropped so that any push on the same day finds and replaces the same rows.
        Dim dtmDate As Date = Me.dtpDate.Value.Date
        Dim intCount As Integer
        Dim exror As Exception

        If Me.cmbStorage.SelectedValue Is Nothing Then
            MsgBox("请选择盘点仓库！", MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End If
        intStorageID = Me.cmbStorage.SelectedValue
        ' Rows already exist for this storage and date, so replacing them needs confirmation. The
        ' default answer is No.
        Using comm As SqlClient.SqlCommand = CreateCommand("Select count(*) from Materiel_Stock_Check Where FStorageID=@p0 And FDate=@p1", intStorageID, dtmDate)
            If comm.ExecuteScalar() > 0 Then
                If MsgBox("已有【" & Me.cmbStorage.Text & "】" & Format(dtmDate, "yyyy-MM-dd") & "的帐面库存数据，是否重新下发？", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "提示") = MsgBoxResult.No Then Exit Sub
            End If
        End Using
        Cnn.BeginTrans()
        Try
            ' The delete and the insert share one transaction. A re-push replaces that day's rows,
            ' and a failure keeps the old ones.
            Using comm As SqlClient.SqlCommand = CreateCommand("Delete from Materiel_Stock_Check Where FStorageID=@p0 And FDate=@p1", intStorageID, dtmDate)
                comm.ExecuteNonQuery()
            End Using
            Using comm As SqlClient.SqlCommand = CreateCommand("Insert into Materiel_Stock_Check(FStorageID,FMaterielID,FDate,FStockNumber,FStockMoney) Select FStorageID,FMaterielID,@p1,IsNull(FStockNumber,0),IsNull(FStockMoney,0) from Materiel_Stock Where FStorageID=@p0", intStorageID, dtmDate)
                ' The number of stock rows copied. A storage with no stock rows gives 0, and its
                ' old rows for the date are still removed.
                intCount = comm.ExecuteNonQuery()
            End Using
            Cnn.CommitTrans()
        Catch exror
            Cnn.RollbackTrans()
            MsgBox("下发库存数据时出错，信息：" & exror.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End Try
        ' Reached only after a commit, because the Catch leaves the method.
        MsgBox("已下发【" & Me.cmbStorage.Text & "】的库存数据" & intCount & "条。", MsgBoxStyle.Information, "提示")
    End Sub
End Class
