''' <summary>
''' Changes one property of several items of a class at once: the property is picked from the
''' class's properties, the new value entered, and OK writes it to the items of the rows selected
''' in Grid (the current row when none is selected). For each item the BasicItemPropChanged event
''' is raised with this window as the editor (ModBase.GetItemValue and SetItemValue read and write
''' the item in the database through SQLTableName and ItemID).
''' </summary>
Friend Class frmBasicItemBatchModi
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both must be set before the form is shown. Load reads the class from ItemClassID, and OK
    ''' reads its rows from Grid.
    ''' </summary>
    Friend ItemClassID As String
    Friend Grid As EasyGrid
    ''' <summary>
    ''' The class's table, and the item being written while OK runs.
    ''' </summary>
    Friend SQLTableName As String
    Friend ItemID As Integer

    ''' <summary>
    ''' Rows are in the same order as the cmbProp items, so cmbProp.SelectedIndex indexes this table
    ''' directly.
    ''' </summary>
    Private Props As DataTable

    Friend WithEvents lblProp As System.Windows.Forms.Label
    Friend WithEvents cmbProp As System.Windows.Forms.ComboBox
    Friend WithEvents lblValue As System.Windows.Forms.Label
    Friend WithEvents txtValue As System.Windows.Forms.TextBox
    Friend WithEvents chkValue As System.Windows.Forms.CheckBox
    Friend WithEvents cmbValue As BasicDataComboBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.lblProp = New System.Windows.Forms.Label
        Me.cmbProp = New System.Windows.Forms.ComboBox
        Me.lblValue = New System.Windows.Forms.Label
        Me.txtValue = New System.Windows.Forms.TextBox
        Me.chkValue = New System.Windows.Forms.CheckBox
        Me.cmbValue = New BasicDataComboBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.lblProp.AutoSize = True
        Me.lblProp.Location = New System.Drawing.Point(12, 16)
        Me.lblProp.Name = "lblProp"
        Me.lblProp.Text = "属性："
        Me.cmbProp.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cmbProp.Location = New System.Drawing.Point(72, 12)
        Me.cmbProp.Name = "cmbProp"
        Me.cmbProp.Size = New System.Drawing.Size(220, 20)
        Me.cmbProp.TabIndex = 0
        Me.lblValue.AutoSize = True
        Me.lblValue.Location = New System.Drawing.Point(12, 48)
        Me.lblValue.Name = "lblValue"
        Me.lblValue.Text = "新值："
        Me.txtValue.Location = New System.Drawing.Point(72, 44)
        Me.txtValue.Name = "txtValue"
        Me.txtValue.Size = New System.Drawing.Size(220, 21)
        Me.txtValue.TabIndex = 1
        Me.chkValue.Location = New System.Drawing.Point(72, 44)
        Me.chkValue.Name = "chkValue"
        Me.chkValue.Size = New System.Drawing.Size(220, 21)
        Me.chkValue.Visible = False
        Me.cmbValue.Location = New System.Drawing.Point(72, 44)
        Me.cmbValue.Name = "cmbValue"
        Me.cmbValue.ShowLabel = False
        Me.cmbValue.Size = New System.Drawing.Size(220, 21)
        Me.cmbValue.Visible = False
        Me.btnOK.Location = New System.Drawing.Point(136, 80)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "确定(&O)"
        Me.btnCancel.DialogResult = DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(217, 80)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "取消(&C)"
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(306, 115)
        Me.Controls.AddRange(New Control() {Me.lblProp, Me.cmbProp, Me.lblValue, Me.txtValue, Me.chkValue, Me.cmbValue, Me.btnOK, Me.btnCancel})
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Name = "frmBasicItemBatchModi"
        Me.Text = "批量修改"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Private Sub frmBasicItemBatchModi_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        EasyUser.SetFormLanguage("Basic.frmBasicItemBatchModi", Me)
        ' Appending "" turns a missing or DBNull table name into an empty string.
        SQLTableName = CStr(CnnMain.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & EasyFC.SQLEncode(ItemClassID) & "'") & "")
        ' Keys, the tree columns and pictures or documents are not changed in a batch.
        Props = CnnMain.GetDataTable("Select FSQLColumnName,FName,FDataType,FSrcTable,FSrcField from t_ItemPropDesc Where FItemClassID='" & EasyFC.SQLEncode(ItemClassID) & "'" _
            & " And FSQLColumnName Not In ('FID','FCode','FNodeKey','FFullName','FParentID') And FDataType<>'图像' And FDataType<>'文档' Order by FIndex")
        cmbProp.Items.Clear()
        For Each dr As DataRow In Props.Rows
            cmbProp.Items.Add(dr("FName"))
        Next
        ' Setting SelectedIndex raises SelectedIndexChanged, which picks the value editor. With no
        ' properties nothing is selected, and OK does nothing.
        If cmbProp.Items.Count > 0 Then cmbProp.SelectedIndex = 0
    End Sub

    Private Sub cmbProp_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbProp.SelectedIndexChanged
        Dim dr As DataRow = Props.Rows(cmbProp.SelectedIndex)
        Dim SrcTable As String = Trim(dr("FSrcTable") & "")
        ' Exactly one editor is visible. The checkbox is used for the "逻辑" type, the combo when
        ' the property has a source table, and the textbox otherwise.
        chkValue.Visible = (dr("FDataType") & "" = "逻辑")
        cmbValue.Visible = Not chkValue.Visible AndAlso SrcTable <> ""
        txtValue.Visible = Not chkValue.Visible AndAlso Not cmbValue.Visible
        If cmbValue.Visible Then
            ' A property with no source field is matched on the source table's FID.
            cmbValue.ValueField = IIf(Trim(dr("FSrcField") & "") = "", "FID", Trim(dr("FSrcField") & ""))
            cmbValue.TextField = "FName"
            cmbValue.TableName = SrcTable
            ' The combo's value is cleared, so a value picked for an earlier property is not
            ' carried over.
            cmbValue.Value = Nothing
        End If
    End Sub

    Private Function NewValue(ByVal DataType As String) As Object
        ' The value is read from whichever editor is visible, so this depends on
        ' cmbProp_SelectedIndexChanged having run. A check gives 1 and an uncheck gives 0.
        If chkValue.Visible Then Return IIf(chkValue.Checked, 1, 0)
        If cmbValue.Visible Then Return cmbValue.Value
        Select Case DataType
            Case "整数", "实数", "货币"
                ' Val keeps the leading number, so "12abc" gives 12 and empty text gives 0.
                Return Val(txtValue.Text)
            Case "日期"
                ' Text that is not a date is written as NULL.
                If Not IsDate(txtValue.Text) Then Return DBNull.Value
                Return CDate(txtValue.Text)
        End Select
        Return txtValue.Text
    End Function

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If cmbProp.SelectedIndex < 0 OrElse Grid Is Nothing OrElse Grid.Rows.Count = 0 Then Exit Sub
        Dim dr As DataRow = Props.Rows(cmbProp.SelectedIndex)
        Dim FieldName As String = CStr(dr("FSQLColumnName"))
        ' The value is worked out once and the same value is written to every row.
        Dim Value As Object = NewValue(dr("FDataType") & "")
        Dim Rows As New List(Of Integer)
        For i As Integer = 0 To Grid.Rows.Count - 1
            If Grid.Rows(i).Selected Then Rows.Add(i)
        Next
        ' The cursor row is used only when no row is selected.
        If Rows.Count = 0 AndAlso Grid.Row >= 0 Then Rows.Add(Grid.Row)
        If MsgBox(EasyUser.GetLanguageText("Basic.frmBasicItemBatchModi.Prompt1", "确定修改选中的") & Rows.Count & EasyUser.GetLanguageText("Basic.frmBasicItemBatchModi.Prompt2", "条资料？"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) <> MsgBoxResult.Yes Then Exit Sub
        Dim DataEditor As New BasicDataEditor(Me)
        Try
            For Each r As Integer In Rows
                ' An FID that is 0 or not a number is skipped and writes nothing.
                ItemID = CInt(Val(Grid.Item(r, "FID") & ""))
                If ItemID = 0 Then Continue For
                CnnAccount.Execute("Update " & SQLTableName & " set " & FieldName & "=@Value Where FID=" & ItemID, New SqlClient.SqlParameter() {New SqlClient.SqlParameter("@Value", Value)})
                ' t_Item keeps the name of every item as well.
                If LCase(FieldName) = "fname" Then
                    ' The class table is written through CnnAccount, but t_Item is written through
                    ' CnnMain.
                    CnnMain.Execute("Update t_Item set FName=@Value Where FID=" & ItemID, New SqlClient.SqlParameter() {New SqlClient.SqlParameter("@Value", Value)})
                End If
                Dim Args As New EventHandler.BasicItemPropChangedEventArgs
                Args._DataEditor = DataEditor
                Args._ItemClassID = ItemClassID
                Args._ItemID = ItemID
                Args._FieldName = FieldName
                Args._EditMode = Easy.Win.MiriBex.OperateModeEnum.Edit
                Args._NewValue = Value
                ' The event is raised after each row is updated, before the next row is processed.
                IEventHandler._BasicItemPropChanged(Me, Args)
            Next
        Catch ex As Exception
            ' An exception ends the loop. Rows already written stay written, and the dialog stays
            ' open with no log entry.
            MsgBox("批量修改数据错误，信息：" & ex.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End Try
        ' Only a run that finished without an exception is logged and closes with OK.
        EasyUser.WriteOperateLog("批量修改" & SQLTableName & "." & FieldName & "，共" & Rows.Count & "条", 0)
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
