''' <summary>
''' Lets the user set one column of a bill grid to a single value across either the rows they pick
''' or every row. On load, the field list is filled from the grid's columns and the grid is switched
''' to list-box selection. Picking a field reads its column definition from t_m_ctl_gridcol and
''' shows the matching editor. OK reads the value from that editor, checks it, asks for confirmation
''' and writes it row by row inside an account transaction, and the before-edit handler can skip a
''' row. Closing restores the grid's selection mode and clears the owner's reference to this dialog.
''' </summary>
Friend Class frmBatchEditGridItem
    Friend DataWindow As BillDataWindow
    Friend Grid As EasyGrid
    Friend pForm As BillManagerForm

    ''' <summary>
    ''' Holds the grid's selection mode from before load, so FormClosed can put it back.
    ''' </summary>
    Private SelectionMode As Short
    ''' <summary>
    ''' Any basic or assistant save, delete or undelete event sets this flag. F2 clears it before
    ''' opening the picker, so only changes made while the picker was open make the combo reload.
    ''' </summary>
    Private ComboDataChanged As Boolean

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
        ' Load is wired here instead of through Handles, and the handler name differs from the
        ' form's.
        AddHandler Me.Load, AddressOf frmBasicItemBatchModi_Load
    End Sub

    ''' <summary>
    ''' Lists the grid's visible, editable columns, lets rows be picked one by one for the
    ''' "selected rows" choice, and listens to the basic-data events so a lookup list changed
    ''' meanwhile is reloaded. The grid's selection mode is put back when the dialog closes.
    ''' </summary>
    Private Sub frmBasicItemBatchModi_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dt As New DataTable
        ' The field name is the value and the caption is the display text, so SelectedValue is the
        ' field name used by the query and the cell write in OK.
        dt.Columns.Add("FFieldName", GetType(String))
        dt.Columns.Add("FCaption", GetType(String))
        For c As Integer = 0 To Grid.Cols.Count - 1
            With Grid.Cols(c)
                If .Visible AndAlso .AllowEditing AndAlso .FieldName <> "" Then
                    ' A column with no FieldName is left out because cells are written by field
                    ' name. An empty caption falls back to the field name.
                    dt.Rows.Add(.FieldName, IIf(.Caption <> "", .Caption, .FieldName))
                End If
            End With
        Next
        cmbField.DisplayMember = "FCaption"
        cmbField.ValueMember = "FFieldName"
        ' DataSource is assigned after DisplayMember and ValueMember, so the list binds with both
        ' already set.
        cmbField.DataSource = dt

        ' Tag keeps the template name for the operation log written after a successful batch.
        Me.Tag = DataWindow.TemplateName
        SelectionMode = Grid.SelectionMode
        ' List-box mode lets rows be toggled one at a time for the selected-rows option.
        Grid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
        ' Assigning the WithEvents field hooks the BaseEvent handlers in the region below.
        BaseEvent = Easy.Win.EasyBase.ModMain.IEventHandler
    End Sub

    Private Sub frmBatchEditGridItem_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Grid.SelectionMode = SelectionMode
        ' Setting the field to Nothing unhooks those handlers, so a closed dialog stops receiving
        ' data-change events.
        BaseEvent = Nothing

        pForm.frmBatchModi = Nothing
    End Sub

    Private Sub cmbField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbField.SelectedIndexChanged
        Dim drTemp As DataRow

        ' Reads the column definition for this template and field, doubling single quotes in both
        ' values. If no row comes back, the editors stay as they were.
        drTemp = CnnMain.GetSingleRow("Select * from t_m_ctl_gridcol Where FTemplateID='" & Replace(Convert.ToString(Me.DataWindow.TemplateID), "'", "''") & "' And FFieldName='" & Replace(Convert.ToString(cmbField.SelectedValue), "'", "''") & "'")
        If (drTemp IsNot Nothing) Then
            ' All editors are hidden first so that exactly one is visible for the new field.
            EasyComboBox1.Visible = False
            EasyDatePicker1.Visible = False
            TextBox1.Visible = False
            CheckBox1.Visible = False

            ' An empty FSrcTable means a plain column: type 3 gets the date picker, type 4 the
            ' check box, and anything else the text box.
            If Trim(drTemp("FSrcTable")) = "" Then
                Select Case drTemp("FFieldType")
                    Case 3
                        EasyDatePicker1.Visible = True
                    Case 4
                        CheckBox1.Visible = True
                    Case Else
                        TextBox1.Visible = True
                End Select
            Else
                ' A lookup column gets the combo, set up from the definition, with FSrcField used
                ' for both the value and the text.
                EasyComboBox1.Visible = True
                EasyComboBox1.Cols.FromString(drTemp("FColumnInfo"))
                EasyComboBox1.ValueField = drTemp("FSrcField")
                EasyComboBox1.TextField = drTemp("FSrcField")
                EasyComboBox1.DB_SrcTable = Trim(drTemp("FSrcTable"))
                EasyComboBox1.DataType = drTemp("FFieldType")
                EasyComboBox1.SourceString = drTemp("FSourceString")
                EasyComboBox1.DB_SrcTable = drTemp("FSrcTable")
                EasyComboBox1.DB_AttachFilter = drTemp("FAttachFilter")
            End If
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim strTemp As String
        Dim drTemp As DataRow
        Dim strField As String

        Dim i As Integer, j As Integer
        Dim m As Integer

        Dim Args As EventHandler.GridItemBeforeEditEventArgs
        Dim Cancel As Boolean

        strField = cmbField.SelectedValue
        ' The definition is read again here so that the protection, type and mandatory checks use
        ' what is stored now.
        drTemp = CnnMain.GetSingleRow("Select * from t_m_ctl_gridcol Where FTemplateID='" & Replace(Convert.ToString(Me.DataWindow.TemplateID), "'", "''") & "' And FFieldName='" & Replace(strField, "'", "''") & "'")
        If (drTemp IsNot Nothing) Then
            ' A protected field needs edit permission on this template and table, and without it
            ' the click returns silently.
            If drTemp("FProtect") AndAlso (Not EasyUser.CheckEnabledBillDetailField(DataWindow.TemplateID, Grid.UpdateTableName, strField, Win.EasyUser.Operate2Enum.Edit)) Then Return

            ' The value comes from the same editor the field selection showed. Type 4 gives 1 or
            ' 0. Type 2 goes through Val, so "12abc" becomes 12 and "abc" becomes 0.
            If Trim(drTemp("FSrcTable")) = "" Then
                Select Case drTemp("FFieldType")
                    Case 3
                        strTemp = EasyDatePicker1.Value
                    Case 4
                        strTemp = IIf(CheckBox1.Checked, 1, 0)
                    Case 2
                        strTemp = Val(TextBox1.Text)
                    Case Else
                        strTemp = TextBox1.Text
                End Select
            Else
                strTemp = EasyComboBox1.Value
            End If
            ' A mandatory field refuses a blank value, and the dialog stays open.
            If (drTemp("FMustInput")) AndAlso (Trim(strTemp) = "") Then
                MsgBox(cmbField.Text & EasyUser.GetLanguageText("Basic.BasicItemEditorForm.Prompt4", "不可空！"), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                Exit Sub
            End If

            ' The prompt names the chosen scope from the radio button's text. Answering No leaves
            ' everything unchanged.
            If MsgBox(EasyUser.GetLanguageText("Basic.frmBasicItemBatchModi.Prompt1", "确定成批修改") & IIf(Me.RadioButton1.Checked, Me.RadioButton1.Text, Me.RadioButton2.Text) & EasyUser.GetLanguageText("Basic.frmBasicItemBatchModi.Prompt2", "的") & cmbField.Text & "？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.No Then Exit Sub

            Me.lblState.Visible = True

            ' Values of types 1 and 5 pass through EasyFC.SQLEncode before being written into the
            ' cells.
            If drTemp("FFieldType") = 1 OrElse drTemp("FFieldType") = 5 Then strTemp = EasyFC.SQLEncode(strTemp)

            '计算总行数
            m = 0
            ' m is the number of target rows: the Selected rows when RadioButton1 is checked, or
            ' every grid row when RadioButton2 is. It is the progress denominator and the base for
            ' the failure count.
            For j = 0 To Grid.Rows.Count - 1
                If (Me.RadioButton1.Checked AndAlso Grid.Rows(j).Selected) Or Me.RadioButton2.Checked Then m += 1
            Next

            BatchProcessing = True
            ' Editing is turned off and BatchProcessing is set for the duration of the loop, and
            ' Finally restores both on success and on error.
            Grid.AllowEditing = False
            Try
                CnnAccount.BeginTrans()
                For j = 0 To Grid.Rows.Count - 1
                    If (Me.RadioButton1.Checked AndAlso Grid.Rows(j).Selected) Or Me.RadioButton2.Checked Then
                        ' i counts only rows that were written. With m=5 and the second row
                        ' cancelled, the label shows 2/5 twice.
                        Me.lblState.Text = EasyUser.GetLanguageText("Basic.frmBasicItemBatchModi.lblState", "正在修改") & i + 1 & "/" & m & "..."
                        Me.lblState.Refresh()

                        ' Each row goes through _GridItemBeforeEdit first. _Col is the grid's
                        ' current column, not the column of strField.
                        Args = New EventHandler.GridItemBeforeEditEventArgs
                        Args._DataWindow = Me.DataWindow
                        Args._Grid = Grid
                        Args._Name = IIf(Grid.Name = "", Grid.UpdateTableName, Grid.Name)
                        Args._Row = j
                        Args._Col = Grid.Col
                        Args._TemplateID = Me.DataWindow.TemplateID
                        Args._BillID = Me.DataWindow.CurBillID

                        IEventHandler._GridItemBeforeEdit(Me.DataWindow, Args)
                        Cancel = Args.Cancel
                        Args = Nothing
                        ' A cancelled row is skipped and ends up in the failure count m - i.
                        If Cancel Then Continue For

                        Grid.Item(j, strField) = strTemp
                        i += 1
                    End If
                Next
                ' The commit happens only after every row is done. On an exception, the
                ' transaction is rolled back if it was begun, an error message is shown, and the
                ' dialog stays open.
                CnnAccount.CommitTrans()
            Catch ex As Exception
                If CnnAccount.TransBegined Then CnnAccount.RollbackTrans()
                MsgBox("成批更改出错，信息：" & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                Exit Sub
            Finally
                BatchProcessing = False
                Grid.AllowEditing = True
                Me.lblState.Visible = False
            End Try

            ' The log and the summary are reached only on success. For example, with m=10 and i=8
            ' the summary reports 8 succeeded and 2 failed.
            EasyUser.WriteOperateLog("成批修改" & Me.Tag & "属性：" & cmbField.Text & "。")
            MsgBox(EasyUser.GetLanguageText("Basic.frmBasicItemBatchModi.Prompt3", "成功修改记录数：") & i & "，" & EasyUser.GetLanguageText("Basic.frmBasicItemBatchModi.Prompt4", "失败：") & m - i & "！", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))

            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            ' Closing runs FormClosed, which restores the grid's selection mode.
            Me.Close()
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

#Region "基本事件"
    ''' <summary>
    ''' A WithEvents field, so assigning it subscribes the handlers below and clearing it
    ''' unsubscribes them.
    ''' </summary>
    Private WithEvents BaseEvent As Easy.Win.EasyBase.EventHandler

    ''' <summary>
    ''' These handlers only raise the flag, and the combo reload happens after the next F2 lookup.
    ''' </summary>
    Private Sub BaseEvent_AssistantAfterDelete(ByVal sender As Object, ByVal e As Easy.Win.EasyBase.EventHandler.AssistantDeleteEventArgs) Handles BaseEvent.AssistantAfterDelete
        ComboDataChanged = True
    End Sub

    Private Sub BaseEvent_AssistantAfterSave(ByVal sender As Object, ByVal e As Easy.Win.EasyBase.EventHandler.AssistantSaveEventArgs) Handles BaseEvent.AssistantAfterSave
        ComboDataChanged = True
    End Sub

    Private Sub BaseEvent_AssistantAfterUnDelete(ByVal sender As Object, ByVal e As Easy.Win.EasyBase.EventHandler.AssistantUnDeleteEventArgs) Handles BaseEvent.AssistantAfterUnDelete
        ComboDataChanged = True
    End Sub

    Private Sub BaseEvent_BasicAfterDelete(ByVal sender As Object, ByVal e As Easy.Win.EasyBase.EventHandler.BasicDeleteEventArgs) Handles BaseEvent.BasicAfterDelete
        ComboDataChanged = True
    End Sub

    Private Sub BaseEvent_BasicAfterSave(ByVal sender As Object, ByVal e As Easy.Win.EasyBase.EventHandler.BasicSaveEventArgs) Handles BaseEvent.BasicAfterSave
        ComboDataChanged = True
    End Sub

    Private Sub BaseEvent_BasicAfterUnDelete(ByVal sender As Object, ByVal e As Easy.Win.EasyBase.EventHandler.BasicUnDeleteEventArgs) Handles BaseEvent.BasicAfterUnDelete
        ComboDataChanged = True
    End Sub

    Private Sub EasyComboBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles EasyComboBox1.KeyDown
        Dim dtbTemp As DataTable

        Select Case e.KeyCode
            Case Keys.F2
                ' Only F2 does anything here. It opens EasyBase.BaseSelect with the combo's source
                ' table, attach filter and current text, and every other key returns at once.
                ComboDataChanged = False

                dtbTemp = EasyBase.BaseSelect(EasyComboBox1.DB_SrcTable, sender.DB_AttachFilter, , , sender.Text)
            Case Else
                Exit Sub
        End Select

        If (dtbTemp IsNot Nothing) AndAlso (dtbTemp.Rows.Count > 0) Then
            ' The first row returned supplies the combo's new value through its ValueField column.
            ' A null or empty result leaves the value unchanged.
            sender.Value = dtbTemp.Rows(0).Item(sender.ValueField)
            dtbTemp = Nothing
        End If

        If ComboDataChanged Then
            ' Clearing DataLoaded makes the combo reload its list, so items changed in the picker
            ' show up.
            sender.DataLoaded = False
        End If
    End Sub
#End Region

End Class
