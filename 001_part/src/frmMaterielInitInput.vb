''' <summary>
''' Opening stock (menu command MatInitMgr): per storage and goods, the opening quantity and money in
''' Materiel_Stock.FInitNumber/FInitMoney. The current stock (FStockNumber/FStockMoney, which the negative-stock
''' check in BillEvent_BeforeCheck1 reads) moves by the same difference. Once a month is closed the opening
''' figures belong to the closed months and are only shown.
''' </summary>
Public Class frmMaterielInitInput

    ''' <summary>
    ''' The grid's rows for the storage in m_StorageID: one row per goods in Base_Materiel, with 0
    ''' for goods that have no Materiel_Stock row in that storage yet. SaveData writes back only the
    ''' rows the user changed.
    ''' </summary>
    Private m_Data As DataTable
    ''' <summary>The storage whose rows the grid shows (0: none yet).</summary>
    Private m_StorageID As Integer
    ''' <summary>
    ''' Set while the storage list is being bound in Load, so that
    ''' cmbStorage_SelectionChangeCommitted does nothing during that time.
    ''' </summary>
    Private m_Loading As Boolean

    Private Sub frmMaterielInitInput_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        m_Loading = True
        Me.cmbStorage.DisplayMember = "FName"
        Me.cmbStorage.ValueMember = "FID"
        ' Binding the list selects its first storage, and the LoadData call at the end of Load
        ' shows that storage. If the list is empty, SelectedValue stays Nothing and m_StorageID
        ' stays 0.
        Me.cmbStorage.DataSource = Cnn.GetDataTable("Select FID,FName from Base_Storage Where IsNull(FDisabled,0)=0 Order by FCode")
        m_Loading = False
        ' A Period row with a non-zero year means a month has been closed. The grid and Save are
        ' then locked, but LoadData still runs, so the figures are still shown.
        If Cnn.GetSingleValue("Select count(*) from Period Where FYear<>0") > 0 Then
            Me.grdData.ReadOnly = True
            Me.btnSave.Enabled = False
            Me.lblPrompt.Text = "已经月结，期初数据不能再修改！"
        End If
        LoadData()
    End Sub

    Private Sub LoadData()
        ' With no storage selected, the query runs with storage 0, and every goods shows 0 and 0.
        m_StorageID = 0
        If Me.cmbStorage.SelectedValue IsNot Nothing Then m_StorageID = Me.cmbStorage.SelectedValue
        m_Data = New DataTable
        ' The storage filter sits in the join's ON clause, not in WHERE. In WHERE it would drop
        ' the goods that have no stock row in this storage, and their opening figures could then
        ' never be entered.
        Using comm As SqlClient.SqlCommand = CreateCommand("Select a.FID as FMaterielID,a.FCode,a.FName,IsNull(b.FInitNumber,0) as FInitNumber,IsNull(b.FInitMoney,0) as FInitMoney from Base_Materiel a left outer join Materiel_Stock b on b.FMaterielID=a.FID And b.FStorageID=@p0 Order by a.FCode", m_StorageID)
            Using da As New SqlClient.SqlDataAdapter(comm)
                da.Fill(m_Data)
            End Using
        End Using
        ' Each load builds a new table, so edits not yet saved are lost. This is why callers ask
        ' ConfirmSave first.
        Me.grdData.DataSource = m_Data
        With Me.grdData
            ' Hidden from the user but still bound, because SaveData uses it as the goods key.
            .Columns("FMaterielID").Visible = False
            .Columns("FCode").HeaderText = "商品代码"
            .Columns("FCode").ReadOnly = True
            .Columns("FName").HeaderText = "商品名称"
            .Columns("FName").ReadOnly = True
            .Columns("FName").Width = 200
            .Columns("FInitNumber").HeaderText = "期初数量"
            .Columns("FInitMoney").HeaderText = "期初金额"
        End With
    End Sub

    ''' <summary>Saves the changed rows; False when saving failed.</summary>
    Private Function SaveData() As Boolean
        Dim dtChanged As DataTable
        Dim drChanged As DataRow
        Dim exror As Exception

        ' Commits the text in the active cell editor to its row.
        Me.grdData.EndEdit()
        ' The row being edited keeps its values pending (RowState unchanged) until its edit ends too.
        Me.BindingContext(m_Data).EndCurrentEdit()
        ' Only rows in the Modified state are saved. If nothing changed, the method returns True
        ' without checking the storage.
        dtChanged = m_Data.GetChanges(DataRowState.Modified)
        If dtChanged Is Nothing Then Return True
        If m_StorageID = 0 Then
            MsgBox("请选择仓库！", MsgBoxStyle.Exclamation, "提示")
            Return False
        End If
        Cnn.BeginTrans()
        Try
            For Each drChanged In dtChanged.Rows
                ' An empty cell counts as 0.
                Dim decNumber As Decimal = IIf(IsDBNull(drChanged("FInitNumber")), 0, drChanged("FInitNumber"))
                Dim decMoney As Decimal = IIf(IsDBNull(drChanged("FInitMoney")), 0, drChanged("FInitMoney"))
                ' Current stock moves by the change in the opening figure. For example,
                ' FStockNumber 50 with FInitNumber 10, saved as 15, gives 50 - 10 + 15 = 55.
                Using comm As SqlClient.SqlCommand = CreateCommand("Update Materiel_Stock set FStockNumber=IsNull(FStockNumber,0)-IsNull(FInitNumber,0)+@p2,FStockMoney=IsNull(FStockMoney,0)-IsNull(FInitMoney,0)+@p3,FInitNumber=@p2,FInitMoney=@p3 Where FStorageID=@p0 And FMaterielID=@p1", m_StorageID, drChanged("FMaterielID"), decNumber, decMoney)
                    ' Zero rows updated means there is no stock row yet for this storage and
                    ' goods. The new row starts its current stock equal to the opening figures.
                    If comm.ExecuteNonQuery() = 0 Then
                        Using commAdd As SqlClient.SqlCommand = CreateCommand("Insert into Materiel_Stock(FStorageID,FMaterielID,FInitNumber,FInitMoney,FStockNumber,FStockMoney) Values(@p0,@p1,@p2,@p3,@p2,@p3)", m_StorageID, drChanged("FMaterielID"), decNumber, decMoney)
                            commAdd.ExecuteNonQuery()
                        End Using
                    End If
                End Using
            Next
            Cnn.CommitTrans()
            ' Runs only after the commit, so after a failed save the rows stay Modified and
            ' ConfirmSave will still ask about them.
            m_Data.AcceptChanges()
            Return True
        Catch exror
            ' Undoes every row of this save, including rows written before the failing one.
            Cnn.RollbackTrans()
            MsgBox("保存期初数据时出错，信息：" & exror.Message, MsgBoxStyle.Exclamation, "提示")
            Return False
        End Try
    End Function

    ''' <summary>Asks to save unsaved rows; False when the user cancels or saving failed.</summary>
    Private Function ConfirmSave() As Boolean
        Me.grdData.EndEdit()
        ' m_Data is Nothing only before the first LoadData.
        If m_Data IsNot Nothing Then Me.BindingContext(m_Data).EndCurrentEdit()
        If m_Data Is Nothing OrElse m_Data.GetChanges(DataRowState.Modified) Is Nothing Then Return True
        ' Yes saves, and the result depends on whether saving succeeded. No discards the edits and
        ' lets the caller go on. Cancel stops the caller.
        Select Case MsgBox("期初数据已经修改，是否保存？", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, "提示")
            Case MsgBoxResult.Yes
                Return SaveData()
            Case MsgBoxResult.No
                Return True
            Case Else
                Return False
        End Select
    End Function

    Private Sub cmbStorage_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbStorage.SelectionChangeCommitted
        If m_Loading Then Exit Sub
        ' Picking the storage that is already shown does nothing.
        If Me.cmbStorage.SelectedValue = m_StorageID Then Exit Sub
        If ConfirmSave() Then
            LoadData()
        Else
            ' After a cancel or a failed save, the list goes back to the storage whose rows are
            ' still in the grid, so m_StorageID and m_Data stay matched.
            Me.cmbStorage.SelectedValue = m_StorageID
        End If
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        If SaveData() Then MsgBox("期初数据已保存！", MsgBoxStyle.Information, "提示")
    End Sub

    Private Sub frmMaterielInitInput_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The form stays open after a cancel or a failed save.
        If Not ConfirmSave() Then e.Cancel = True
    End Sub

    ''' <summary>
    ''' Raised when a cell's text cannot be converted to its column's type, such as letters typed
    ''' into a quantity.
    ''' </summary>
    Private Sub grdData_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles grdData.DataError
        MsgBox("请输入数字！", MsgBoxStyle.Exclamation, "提示")
    End Sub
End Class
