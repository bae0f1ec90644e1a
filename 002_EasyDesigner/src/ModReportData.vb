Imports Easy.Win
Imports Easy.Win.EasyGrid

''' <summary>
''' Loading and saving of the report, query, query-filter and parameter-table designers, the
''' definition tables of the export files, and the column set-up the designer grids share.
''' A designer keeps one definition in grids whose rows carry FQueryID/FQueryType (or
''' FReportID); saving replaces the stored rows of that definition with the grid rows, so the
''' same routine writes the main database, a save-as copy and an export file.
''' </summary>
Module ModReportData

#Region "设计表格的列"

    ''' <summary>
    ''' Adds one column bound to a field of the grid's update table. Key columns identify the row
    ''' in Update; hidden columns carry the definition's code and type.
    ''' </summary>
    Friend Function AddCol(ByVal Grid As EasyGrid, ByVal FieldName As String, ByVal Caption As String, _
            Optional ByVal FieldType As Column.FieldTypeEnum = Column.FieldTypeEnum.String, Optional ByVal Width As Integer = 80, _
            Optional ByVal DBKey As Boolean = False, Optional ByVal Visible As Boolean = True, Optional ByVal ComboList As String = Nothing) As Column
        Dim Col As Column = Grid.Cols.Add()
        Col.FieldName = FieldName
        Col.Caption = Caption
        Col.FieldType = FieldType
        Col.Width = Width
        Col.Update = True
        Col.DBKey = DBKey
        Col.Visible = Visible
        If ComboList IsNot Nothing Then Col.ComboList = ComboList
        Return Col
    End Function

    ''' <summary>
    ''' Common set-up of a designer grid: the table it updates, the query Retrieve fills it from and
    ''' FIndex as the order column.
    ''' </summary>
    Friend Sub SetupGrid(ByVal Grid As EasyGrid, ByVal UpdateTableName As String, ByVal SourceString As String)
        Grid.AllowUpdate = True
        Grid.AllowEditing = True
        Grid.ShowRowNumber = True
        Grid.UpdateTableName = UpdateTableName
        Grid.SourceString = SourceString
        Grid.Modification = ModificationEnum.Update
        Grid.DataOrderColumn = "FIndex"
    End Sub

    ''' <summary>
    ''' The key and order columns every query-definition grid starts with (FQueryID, FQueryType,
    ''' FIndex), hidden; QueryType becomes the default of new rows.
    ''' </summary>
    Friend Sub AddQueryKeyCols(ByVal Grid As EasyGrid, ByVal QueryType As Integer)
        AddCol(Grid, "FQueryID", "代码", Column.FieldTypeEnum.String, 60, True, False)
        AddCol(Grid, "FQueryType", "类型", Column.FieldTypeEnum.Numeric, 40, True, False).DefaultValue = CStr(QueryType)
        AddCol(Grid, "FIndex", "顺序", Column.FieldTypeEnum.Numeric, 40, True, False)
    End Sub

    ''' <summary>Output fields of a query, report or query filter (t_r_sql_query_field).</summary>
    Friend Sub BuildFieldGrid(ByVal Grid As EasyGrid, ByVal QueryType As Integer)
        SetupGrid(Grid, "t_r_sql_query_field", "Select * from t_r_sql_query_field Where FQueryType=" & QueryType & " And FQueryID='@' Order by FIndex")
        AddQueryKeyCols(Grid, QueryType)
        AddCol(Grid, "FTableAlias", "数据表", , 90)
        AddCol(Grid, "FFieldName", "字段", , 110)
        AddCol(Grid, "FFieldAlias", "字段别名", , 90)
        AddCol(Grid, "FCaption", "标题", , 100)
        AddCol(Grid, "FDataType", "数据类型", Column.FieldTypeEnum.Numeric, 60, , , "1|2|3|4|5|6|7|8").DefaultValue = "1"
        AddCol(Grid, "FOutPut", "输出", Column.FieldTypeEnum.Boolean, 40).DefaultValue = "1"
        AddCol(Grid, "FVisible", "显示", Column.FieldTypeEnum.Boolean, 40).DefaultValue = "1"
        AddCol(Grid, "FProtect", "保护", Column.FieldTypeEnum.Boolean, 40)
        AddCol(Grid, "FFilter", "过滤", Column.FieldTypeEnum.Boolean, 40).DefaultValue = "1"
        AddCol(Grid, "FGroup", "分组", , 40, , , "|1")
        AddCol(Grid, "FSort", "排序", , 50, , , "|asc|desc")
        AddCol(Grid, "FWhereRule", "条件", , 100)
        AddCol(Grid, "FEditMask", "格式", , 70)
        AddCol(Grid, "FSrcTable", "来源表", , 90)
        AddCol(Grid, "FSrcField", "来源字段", , 70)
        AddCol(Grid, "FDisplayField", "显示字段", , 70)
        AddCol(Grid, "FFilterField", "过滤字段", , 70)
        AddCol(Grid, "FSourceString", "来源语句", , 120)
        AddCol(Grid, "FColumnInfo", "列信息", , 100)
        AddCol(Grid, "FSrcEditorType", "编辑方式", Column.FieldTypeEnum.Numeric, 50)
        AddCol(Grid, "FVisibleExpress", "显示条件", , 90)
        AddCol(Grid, "FViewableUsers", "可见用户", , 90)
    End Sub

    ''' <summary>Parameters of a query, report or parameter table (t_r_sql_para_field).</summary>
    Friend Sub BuildParaGrid(ByVal Grid As EasyGrid, ByVal QueryType As Integer)
        SetupGrid(Grid, "t_r_sql_para_field", "Select * from t_r_sql_para_field Where FQueryType=" & QueryType & " And FQueryID='@' Order by FIndex")
        AddQueryKeyCols(Grid, QueryType)
        AddCol(Grid, "FParaName", "参数名", , 110)
        AddCol(Grid, "FCaption", "标题", , 100)
        AddCol(Grid, "FDataType", "数据类型", Column.FieldTypeEnum.Numeric, 60, , , "1|2|3|4|5").DefaultValue = "1"
        AddCol(Grid, "FOperator", "运算符", , 60, , , "|等于|大于|大于等于|小于|小于等于|不等于|相似|不相似|包括|不包括")
        AddCol(Grid, "FOperatorFixed", "固定运算符", Column.FieldTypeEnum.Boolean, 70)
        AddCol(Grid, "FDefaultValue", "缺省值", , 90)
        AddCol(Grid, "FMustInput", "必输", Column.FieldTypeEnum.Boolean, 40)
        AddCol(Grid, "FVisible", "显示", Column.FieldTypeEnum.Boolean, 40).DefaultValue = "1"
        AddCol(Grid, "FStyle", "风格", , 40)
        AddCol(Grid, "FFastFilter", "快速过滤", Column.FieldTypeEnum.Boolean, 60)
        AddCol(Grid, "FFastStyle", "快速过滤样式", , 90)
        AddCol(Grid, "FEditMask", "格式", , 70)
        AddCol(Grid, "FSrcTable", "来源表", , 90)
        AddCol(Grid, "FSrcField", "来源字段", , 70)
        AddCol(Grid, "FDisplayField", "显示字段", , 70)
        AddCol(Grid, "FFilterField", "过滤字段", , 70)
        AddCol(Grid, "FSourceString", "来源语句", , 120)
        AddCol(Grid, "FColumnInfo", "列信息", , 100)
        AddCol(Grid, "FDynFixedAttachFilter", "固定附加条件", , 100)
        AddCol(Grid, "FDynTempAttachFilter", "临时附加条件", , 100)
        AddCol(Grid, "FComment", "说明", , 100)
    End Sub

    ''' <summary>Data tables of a query or report (t_r_sql_query_table).</summary>
    Friend Sub BuildTableGrid(ByVal Grid As EasyGrid, ByVal QueryType As Integer)
        SetupGrid(Grid, "t_r_sql_query_table", "Select * from t_r_sql_query_table Where FQueryType=" & QueryType & " And FQueryID='@' Order by FIndex")
        AddQueryKeyCols(Grid, QueryType)
        AddCol(Grid, "FTableName", "数据表", , 200)
        AddCol(Grid, "FTableAlias", "别名", , 120)
    End Sub

    ''' <summary>Joins of a query or report (t_r_sql_query_relation).</summary>
    Friend Sub BuildRelationGrid(ByVal Grid As EasyGrid, ByVal QueryType As Integer)
        SetupGrid(Grid, "t_r_sql_query_relation", "Select * from t_r_sql_query_relation Where FQueryType=" & QueryType & " And FQueryID='@' Order by FIndex")
        AddQueryKeyCols(Grid, QueryType)
        AddCol(Grid, "FTableAlias1", "数据表1", , 120)
        AddCol(Grid, "FFieldName1", "字段1", , 150)
        AddCol(Grid, "FRelation", "关系", , 60, , , "=|*=|=*").DefaultValue = "="
        AddCol(Grid, "FTableAlias2", "数据表2", , 120)
        AddCol(Grid, "FFieldName2", "字段2", , 150)
    End Sub

    ''' <summary>Related reports of a report (t_r_relreports).</summary>
    Friend Sub BuildRelReportGrid(ByVal Grid As EasyGrid)
        SetupGrid(Grid, "t_r_relreports", "Select * from t_r_relreports Where FReportID='@' Order by FIndex")
        AddCol(Grid, "FReportID", "报表代码", , 60, True, False)
        AddCol(Grid, "FIndex", "顺序", Column.FieldTypeEnum.Numeric, 40, True, False)
        AddCol(Grid, "FRelReportID", "关联报表", , 100)
        AddCol(Grid, "FMenuText", "菜单文字", , 100)
        AddCol(Grid, "FButtonText", "按钮文字", , 80)
        AddCol(Grid, "FDblClickActive", "双击激活", Column.FieldTypeEnum.Boolean, 60)
        AddCol(Grid, "FActiveCondition", "激活条件", , 100)
        AddCol(Grid, "FToFilterSQL", "传递条件", , 120)
        AddCol(Grid, "FToFilterDesc", "条件描述", , 100)
        AddCol(Grid, "FToParas", "传递参数", , 100)
    End Sub

    ''' <summary>Extra commands of a report (t_r_command) or a query (t_query_command).</summary>
    Friend Sub BuildCommandGrid(ByVal Grid As EasyGrid, ByVal ForQuery As Boolean)
        If ForQuery Then
            SetupGrid(Grid, "t_query_command", "Select * from t_query_command Where FFormClass=1 And FQueryID='@' Order by FIndex")
            AddCol(Grid, "FQueryID", "查询代码", , 60, True, False)
            AddCol(Grid, "FFormClass", "窗体类", Column.FieldTypeEnum.Numeric, 40, True, False).DefaultValue = "1"
        Else
            SetupGrid(Grid, "t_r_command", "Select * from t_r_command Where FReportID='@' Order by FIndex")
            AddCol(Grid, "FReportID", "报表代码", , 60, True, False)
        End If
        AddCommandCols(Grid, True)
    End Sub

    ''' <summary>
    ''' The columns every command grid shows (t_query_command, t_r_command, t_m_Command); the right-click menu's
    ''' columns only where the table has them.
    ''' </summary>
    Friend Sub AddCommandCols(ByVal Grid As EasyGrid, ByVal ContextMenu As Boolean)
        AddCol(Grid, "FIndex", "顺序", Column.FieldTypeEnum.Numeric, 40, True, False)
        AddCol(Grid, "FCommandName", "命令名", , 100)
        AddCol(Grid, "FCommandText", "命令文字", , 100)
        AddCol(Grid, "FCommandClass", "命令类", Column.FieldTypeEnum.Numeric, 50)
        AddCol(Grid, "FCommandDefined", "命令定义", , 120)
        AddCol(Grid, "FUsed", "使用", Column.FieldTypeEnum.Boolean, 40).DefaultValue = "1"
        AddCol(Grid, "FInMenuBar", "菜单栏", Column.FieldTypeEnum.Numeric, 50)
        AddCol(Grid, "FMenuText", "菜单文字", , 80)
        AddCol(Grid, "FMenuIndex", "菜单位置", Column.FieldTypeEnum.Numeric, 50)
        AddCol(Grid, "FMenuDelimiter", "菜单分隔", Column.FieldTypeEnum.Boolean, 50)
        AddCol(Grid, "FButtonText", "按钮文字", , 80)
        AddCol(Grid, "FButtonIndex", "按钮位置", Column.FieldTypeEnum.Numeric, 50)
        AddCol(Grid, "FButtonDelimiter", "按钮分隔", Column.FieldTypeEnum.Boolean, 50)
        AddCol(Grid, "FToolTipText", "提示", , 80)
        If ContextMenu Then
            AddCol(Grid, "FContextMenuText", "右键菜单文字", , 80)
            AddCol(Grid, "FContextMenuIndex", "右键菜单位置", Column.FieldTypeEnum.Numeric, 50)
            AddCol(Grid, "FContextMenuDelimiter", "右键菜单分隔", Column.FieldTypeEnum.Boolean, 50)
        End If
        AddCol(Grid, "FEnabledExpress", "可用条件", , 90)
        AddCol(Grid, "FDisabledPrompt", "不可用提示", , 90)
    End Sub


    ''' <summary>
    ''' A panel holding a grid (filling it) and a column of buttons on its right, the layout of the
    ''' designers' definition grids.
    ''' </summary>
    Friend Function GridWithButtons(ByVal Grid As EasyGrid, ByVal ParamArray Buttons() As System.Windows.Forms.Button) As System.Windows.Forms.Panel
        Dim Panel As New System.Windows.Forms.Panel
        Dim ButtonPanel As New System.Windows.Forms.FlowLayoutPanel
        ButtonPanel.Dock = System.Windows.Forms.DockStyle.Right
        ButtonPanel.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        ButtonPanel.Width = 80
        For Each Button As System.Windows.Forms.Button In Buttons
            Button.Size = New System.Drawing.Size(70, 23)
            ButtonPanel.Controls.Add(Button)
        Next
        Grid.Dock = System.Windows.Forms.DockStyle.Fill
        Panel.Controls.Add(Grid)
        Panel.Controls.Add(ButtonPanel)
        Return Panel
    End Function

    ''' <summary>A button with its text and click handler.</summary>
    Friend Function NewButton(ByVal Name As String, ByVal Text As String, ByVal Click As System.EventHandler) As System.Windows.Forms.Button
        Dim Button As New System.Windows.Forms.Button
        Button.Name = Name
        Button.Text = Text
        AddHandler Button.Click, Click
        Return Button
    End Function

    ''' <summary>A command of a designer's holder, with its click handler.</summary>
    Friend Function NewCommand(ByVal Holder As C1.Win.C1Command.C1CommandHolder, ByVal Name As String, ByVal Text As String, ByVal Click As C1.Win.C1Command.ClickEventHandler) As C1.Win.C1Command.C1Command
        Dim Command As New C1.Win.C1Command.C1Command
        Command.Name = Name
        Command.Text = Text
        If Click IsNot Nothing Then AddHandler Command.Click, Click
        Holder.Commands.Add(Command)
        Return Command
    End Function

    ''' <summary>One link for each command, in order.</summary>
    Friend Function Links(ByVal ParamArray Commands() As C1.Win.C1Command.C1Command) As C1.Win.C1Command.C1CommandLink()
        Dim Result(Commands.Length - 1) As C1.Win.C1Command.C1CommandLink
        For i As Integer = 0 To Commands.Length - 1
            Result(i) = New C1.Win.C1Command.C1CommandLink(Commands(i))
        Next
        Return Result
    End Function

#End Region

#Region "对话框布局"

    ''' <summary>
    ''' Places a caption and its input control as the next line of a plain dialog; Top is moved
    ''' below the control.
    ''' </summary>
    Friend Function AddLine(Of T As System.Windows.Forms.Control)(ByVal Owner As System.Windows.Forms.Control, ByVal Caption As String, ByVal Ctl As T, ByRef Top As Integer, Optional ByVal Width As Integer = 260) As T
        Dim Label As New System.Windows.Forms.Label
        Label.Text = Caption
        Label.AutoSize = True
        Label.Location = New System.Drawing.Point(12, Top + 4)
        Ctl.Location = New System.Drawing.Point(120, Top)
        Ctl.Width = Width
        Owner.Controls.Add(Label)
        Owner.Controls.Add(Ctl)
        Top += Ctl.Height + 8
        Return Ctl
    End Function

    ''' <summary>A check box as the next line of a plain dialog.</summary>
    Friend Function AddCheck(ByVal Owner As System.Windows.Forms.Control, ByVal Caption As String, ByRef Top As Integer) As System.Windows.Forms.CheckBox
        Dim Check As New System.Windows.Forms.CheckBox
        Check.Text = Caption
        Check.AutoSize = True
        Check.Location = New System.Drawing.Point(120, Top)
        Owner.Controls.Add(Check)
        Top += Check.Height + 4
        Return Check
    End Function

    ''' <summary>
    ''' Puts the OK and Cancel buttons of a plain dialog below Top, makes them its accept and cancel
    ''' buttons and fits the dialog around its lines.
    ''' </summary>
    Friend Sub AddOkCancel(ByVal Dialog As System.Windows.Forms.Form, ByVal btnOk As System.Windows.Forms.Button, ByVal btnCancel As System.Windows.Forms.Button, ByVal Top As Integer, Optional ByVal Width As Integer = 400)
        btnOk.Text = "确定(&O)"
        btnCancel.Text = "取消(&C)"
        btnOk.Location = New System.Drawing.Point(Width - 170, Top + 6)
        btnCancel.Location = New System.Drawing.Point(Width - 88, Top + 6)
        btnOk.Size = New System.Drawing.Size(75, 23)
        btnCancel.Size = New System.Drawing.Size(75, 23)
        btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Dialog.Controls.Add(btnOk)
        Dialog.Controls.Add(btnCancel)
        Dialog.AcceptButton = btnOk
        Dialog.CancelButton = btnCancel
        Dialog.ClientSize = New System.Drawing.Size(Width, Top + 40)
        Dialog.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Dialog.MaximizeBox = False
        Dialog.MinimizeBox = False
        Dialog.ShowInTaskbar = False
        Dialog.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    End Sub

    ''' <summary>A multi-line text box of the given height.</summary>
    Friend Function NewMemo(ByVal Height As Integer) As System.Windows.Forms.TextBox
        Dim Memo As New System.Windows.Forms.TextBox
        Memo.Multiline = True
        Memo.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Memo.Height = Height
        Return Memo
    End Function

    ''' <summary>A drop-down list of fixed entries.</summary>
    Friend Function NewList(ByVal ParamArray Items() As String) As System.Windows.Forms.ComboBox
        Dim List As New System.Windows.Forms.ComboBox
        List.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        List.Items.AddRange(Items)
        Return List
    End Function

    ''' <summary>Text of a value read from a grid or a row, "" for Nothing or DBNull.</summary>
    Friend Function CellText(ByVal Value As Object) As String
        Return CStr(EasyFC.IsNull(Value, "", "", False))
    End Function

    ''' <summary>Check state of a bit value read from a grid or a row.</summary>
    Friend Function CellBool(ByVal Value As Object) As Boolean
        Dim s As String = CellText(Value)
        Return s <> "" AndAlso s <> "0" AndAlso LCase(s) <> "false"
    End Function

#End Region

#Region "装入"

    ''' <summary>
    ''' Opens the designer that fits the report's style (0 SQL, 1 stored procedure, 2 custom grid)
    ''' as a child of the main window and returns it; Nothing for a report menu entry or an unknown
    ''' code.
    ''' </summary>
    Public Function LoadReport(ByVal Cnn As EasyDBConnection, ByVal ReportID As String, ByVal DataLocked As Boolean) As Object
        Dim Row As DataRow = Cnn.GetSingleRow("Select FReportName,FReportStyle,FSystemID,FSourceString from t_r_main Where FReportID='" & EasyFC.SQLEncode(ReportID) & "'")
        If Row Is Nothing Then
            MsgBox("报表" & ReportID & "不存在！", MsgBoxStyle.Exclamation, "提示")
            Return Nothing
        End If
        Dim frm As Object
        Select Case CInt(EasyFC.IsNull(Row("FReportStyle"), 0, "", False))
            Case 0
                frm = New FrmReportStyle1
            Case 1
                frm = New FrmReportStyle2
            Case 2
                frm = New FrmReportStyle3
            Case Else
                Return Nothing
        End Select
        frm.ReportID = ReportID
        frm.ReportName = CStr(EasyFC.IsNull(Row("FReportName"), "", "", False))
        frm.SystemID = CInt(EasyFC.IsNull(Row("FSystemID"), 0, "", False))
        frm.DataLocked = DataLocked
        Dim Source As String = CStr(EasyFC.IsNull(Row("FSourceString"), "", "", False))
        ' The controls are Friend, which late binding does not reach, so each style is set up
        ' through its own type.
        Select Case True
            Case TypeOf frm Is FrmReportStyle1
                With DirectCast(frm, FrmReportStyle1)
                    ' The designer's grids read and write through the main connection.
                    For Each Grid As EasyGrid In New EasyGrid() {.GridTable, .GridRelation, .GridField, .GridParas}
                        Grid.Connection = Cnn
                    Next
                    ' The SQL text is built from the definition unless it was written by hand.
                    Dim Built As String = BuildReportSQL(Cnn, ReportID)
                    .cmdAutoBuildSQL.Checked = (Trim(Source) = "" OrElse Trim(Source) = Built)
                    .txtSQL.Text = IIf(Trim(Source) = "", Built, Source)
                End With
            Case TypeOf frm Is FrmReportStyle2
                DirectCast(frm, FrmReportStyle2).cmbSpList.Text = Source
            Case TypeOf frm Is FrmReportStyle3
                DirectCast(frm, FrmReportStyle3).txtSourceString.Text = Source
        End Select
        frm.MdiParent = MainWin
        frm.Show()
        Return frm
    End Function

    ''' <summary>
    ''' The SQL text a SQL-style report gets from its stored definition, with the "@" marker where
    ''' the runtime inserts its filter (before GROUP, else ORDER, else at the end), as the report
    ''' designer builds it; "" when the report has no output field yet.
    ''' </summary>
    Friend Function BuildReportSQL(ByVal Cnn As EasyDBConnection, ByVal ReportID As String) As String
        If Cnn.GetSingleValue("Select count(*) from t_r_sql_query_field Where FQueryType=0 And FOutPut=1 And FQueryID='" & EasyFC.SQLEncode(ReportID) & "'") = 0 Then Return ""
        Dim SQL As String = MiriBex.GetQuerySQL(ReportID, 0)
        If InStrRev(SQL, " @") = 0 And InStrRev(SQL, " @ ") = 0 Then
            Dim pos As Integer = EasyWhere.FindSQLWord(LCase(SQL), "group")
            If pos = 0 Then pos = EasyWhere.FindSQLWord(LCase(SQL), "order")
            If pos > 0 Then
                SQL = Microsoft.VisualBasic.Left(SQL, pos) & "@" & Mid(SQL, pos)
            Else
                SQL = SQL & " @"
            End If
        End If
        Return SQL
    End Function


    ''' <summary>
    ''' The connection of a report's data: the main database for system 0, otherwise the other
    ''' system's database described in t_DBSource.
    ''' </summary>
    Friend Function SystemConnection(ByVal SystemID As Integer) As EasyDBConnection
        If SystemID = 0 Then Return ModMain.Cnn
        Return ModMain.EasyUser.BuildSrcConnection(ModMain.Cnn, SystemID)
    End Function

#End Region

#Region "保存"

    ''' <summary>
    ''' Replaces the stored rows of one definition in Table by the rows of Grid. Rows are written
    ''' through the grid on the given connection; the row states are reset only when the main
    ''' database is written, so an export or save-as caller can put them back afterwards.
    ''' </summary>
    Friend Sub SaveGrid(ByVal Grid As EasyGrid, ByVal ToCnn As EasyDBConnection, ByVal Where As String, ByVal ParamArray Values() As Object)
        Grid.FinishEditing()
        Dim Paras As New EasyDBConnection.ParameterCollection
        For i As Integer = 0 To Values.Length - 1
            Paras.Add("@P" & i, Values(i), SqlDbType.NVarChar)
        Next
        ToCnn.Execute("Delete from " & Grid.UpdateTableName & " Where " & Where, Paras)
        For i As Integer = 0 To Grid.Rows.Count - 1
            Select Case Grid.ItemState(i)
                Case ModifiedStateEnum.NotModified, ModifiedStateEnum.DataModified
                    Grid.ItemState(i) = ModifiedStateEnum.NewModified
            End Select
        Next
        Dim OldCnn As EasyDBConnection = Grid.Connection
        Grid.Connection = ToCnn
        Try
            Grid.Update(ToCnn Is ModMain.Cnn)
        Finally
            Grid.Connection = OldCnn
        End Try
    End Sub

    ''' <summary>
    ''' Writes an open report designer (FrmReportStyle1/2/3) into Cnn: the report's SQL text or
    ''' stored procedure, its tables, joins, fields and parameters, and the related-report,
    ''' command and column-set windows when they are open.
    ''' </summary>
    Public Sub SaveReport(ByVal DesignerForm As Object, ByVal Cnn As EasyDBConnection)
        Dim ReportID As String = DesignerForm.ReportID
        Dim Paras As New EasyDBConnection.ParameterCollection
        Select Case True
            Case TypeOf DesignerForm Is FrmReportStyle1
                With DirectCast(DesignerForm, FrmReportStyle1)
                    SaveGrid(.GridTable, Cnn, "FQueryType=0 And FQueryID=@P0", ReportID)
                    SaveGrid(.GridRelation, Cnn, "FQueryType=0 And FQueryID=@P0", ReportID)
                    SaveGrid(.GridField, Cnn, "FQueryType=0 And FQueryID=@P0", ReportID)
                    SaveParaHead(Cnn, ReportID, 0, DesignerForm.ReportName, .GridParas.Rows.Count > 0)
                    SaveGrid(.GridParas, Cnn, "FQueryType=0 And FQueryID=@P0", ReportID)
                    ' A SQL text built from the definition is built again from the rows just
                    ' written, so the report runs the definition as saved.
                    If Cnn Is ModMain.Cnn AndAlso .cmdAutoBuildSQL.Checked Then
                        .txtSQL.Text = BuildReportSQL(Cnn, ReportID)
                        .SQLDefineEdited = False
                    End If
                    Paras.Add("@S", .txtSQL.Text, SqlDbType.NVarChar)
                    Paras.Add("@ID", ReportID, SqlDbType.NVarChar)
                    Cnn.Execute("Update t_r_main Set FSourceString=@S Where FReportID=@ID", Paras)
                End With
            Case TypeOf DesignerForm Is FrmReportStyle2
                With DirectCast(DesignerForm, FrmReportStyle2)
                    Paras.Add("@S", .cmbSpList.Text, SqlDbType.NVarChar)
                    Paras.Add("@ID", ReportID, SqlDbType.NVarChar)
                    Cnn.Execute("Update t_r_main Set FSourceString=@S Where FReportID=@ID", Paras)
                    SaveGrid(.GridField, Cnn, "FQueryType=0 And FQueryID=@P0", ReportID)
                    If .DataColumnSet IsNot Nothing Then SaveGrid(.DataColumnSet.EasyGrid1, Cnn, "FReportID=@P0", ReportID)
                End With
            Case TypeOf DesignerForm Is FrmReportStyle3
                With DirectCast(DesignerForm, FrmReportStyle3)
                    Paras.Add("@S", .txtSourceString.Text, SqlDbType.NVarChar)
                    Paras.Add("@ID", ReportID, SqlDbType.NVarChar)
                    Cnn.Execute("Update t_r_main Set FSourceString=@S Where FReportID=@ID", Paras)
                    SaveGrid(.GridField, Cnn, "FQueryType=0 And FQueryID=@P0", ReportID)
                    SaveGrid(.GridCol, Cnn, "FReportID=@P0", ReportID)
                    For I As Integer = 0 To .GridRow.Rows.Count - 1 : .GridRow.ItemState(I) = ModifiedStateEnum.NewModified : Next
                    SaveGrid(.GridRow, Cnn, "FReportID=@P0", ReportID)
                    SaveGrid(.GridCell, Cnn, "FReportID=@P0", ReportID)
                    Cnn.Execute("Update t_r_ud_grid_cell Set FRowIndex=FRowIndex-1,FColIndex=FColIndex-1 Where FReportID=@ID", Paras)
                End With
        End Select
        If DesignerForm.frmRelReportsMgr IsNot Nothing Then
            SaveGrid(DirectCast(DesignerForm.frmRelReportsMgr, frmRelationReportsMgr).EasyGrid1, Cnn, "FReportID=@P0", ReportID)
        End If
        If DesignerForm.frmCommandMgr IsNot Nothing Then
            SaveGrid(DirectCast(DesignerForm.frmCommandMgr, frmReportCommandMgr).Grid, Cnn, "FReportID=@P0", ReportID)
        End If
        If Cnn Is ModMain.Cnn Then DesignerForm.Edited = False
    End Sub

    ''' <summary>
    ''' Makes sure the parameter-table head row (t_r_sql_para) of a definition exists when it has
    ''' parameters.
    ''' </summary>
    Private Sub SaveParaHead(ByVal Cnn As EasyDBConnection, ByVal QueryID As String, ByVal QueryType As Integer, ByVal QueryName As String, ByVal HasParas As Boolean)
        If Not HasParas Then Exit Sub
        If Cnn.GetSingleValue("Select count(*) from t_r_sql_para Where FQueryType=" & QueryType & " And FQueryID='" & EasyFC.SQLEncode(QueryID) & "'") > 0 Then Exit Sub
        Dim Paras As New EasyDBConnection.ParameterCollection
        Paras.Add("@ID", QueryID, SqlDbType.NVarChar)
        Paras.Add("@Type", QueryType, SqlDbType.Int)
        Paras.Add("@Name", QueryName, SqlDbType.NVarChar)
        ' A report's own head is in no group of the parameter tables (FParentID -1), so the root
        ' tree does not list it beside them.
        Cnn.Execute("Insert into t_r_sql_para(FQueryID,FQueryType,FQueryName,FParentID,FIndex) Values(@ID,@Type,@Name,-1,0)", Paras)
    End Sub

    ''' <summary>
    ''' Writes an open query designer (frmReportQuery, FQueryType 1): tables, joins, fields, its
    ''' parameters (kept under FQueryType 11) and, when open, its command window.
    ''' </summary>
    Public Sub SaveQuery(ByVal DesignerForm As Object, ByVal Cnn As EasyDBConnection)
        Dim QueryID As String = DesignerForm.QueryID
        With DirectCast(DesignerForm, frmReportQuery)
            SaveGrid(.GridTable, Cnn, "FQueryType=1 And FQueryID=@P0", QueryID)
            SaveGrid(.GridRelation, Cnn, "FQueryType=1 And FQueryID=@P0", QueryID)
            SaveGrid(.GridField, Cnn, "FQueryType=1 And FQueryID=@P0", QueryID)
            SaveGrid(.GridParas, Cnn, "FQueryType=11 And FQueryID=@P0", QueryID)
            If .frmCommandMgr IsNot Nothing Then SaveGrid(.frmCommandMgr.Grid, Cnn, "FFormClass=1 And FQueryID=@P0", QueryID)
        End With
        If Cnn Is ModMain.Cnn Then
            Cnn.Execute("Update t_r_sql_query Set FModiDate=getdate() Where FQueryType=1 And FQueryID='" & EasyFC.SQLEncode(QueryID) & "'")
            DesignerForm.Edited = False
        End If
    End Sub

    ''' <summary>Writes an open query-filter designer (frmReportQueryFilter, FQueryType 2).</summary>
    Public Sub SaveQueryFilter(ByVal DesignerForm As Object, ByVal Cnn As EasyDBConnection)
        Dim QueryID As String = DesignerForm.QueryID
        SaveGrid(DirectCast(DesignerForm, frmReportQueryFilter).GridField, Cnn, "FQueryType=2 And FQueryID=@P0", QueryID)
        If Cnn Is ModMain.Cnn Then
            Cnn.Execute("Update t_r_sql_query Set FModiDate=getdate() Where FQueryType=2 And FQueryID='" & EasyFC.SQLEncode(QueryID) & "'")
            DesignerForm.Edited = False
        End If
    End Sub

    ''' <summary>
    ''' Writes an open parameter-table designer (frmReportParameter): its description format and
    ''' parameter rows, under the designer's query type.
    ''' </summary>
    Public Sub SavePara(ByVal DesignerForm As Object, ByVal Cnn As EasyDBConnection)
        Dim QueryID As String = DesignerForm.QueryID
        Dim QueryType As Integer = CInt(DesignerForm.QueryType)
        With DirectCast(DesignerForm, frmReportParameter)
            Dim Paras As New EasyDBConnection.ParameterCollection
            Paras.Add("@F", .txtParaDescFormat.Text, SqlDbType.NVarChar)
            Paras.Add("@ID", QueryID, SqlDbType.NVarChar)
            Paras.Add("@Type", QueryType, SqlDbType.Int)
            Cnn.Execute("Update t_r_sql_para Set FParaDescFormat=@F Where FQueryID=@ID And FQueryType=@Type", Paras)
            .GridField.FinishEditing()
            Dim Values As New EasyDBConnection.ParameterCollection
            Values.Add("@P0", QueryID, SqlDbType.NVarChar)
            Values.Add("@P1", QueryType, SqlDbType.Int)
            Cnn.Execute("Delete from t_r_sql_para_field Where FQueryID=@P0 And FQueryType=@P1", Values)
            With .GridField
                For i As Integer = 0 To .Rows.Count - 1
                    If .ItemState(i) = ModifiedStateEnum.NotModified OrElse .ItemState(i) = ModifiedStateEnum.DataModified Then .ItemState(i) = ModifiedStateEnum.NewModified
                Next
                Dim OldCnn As EasyDBConnection = .Connection
                .Connection = Cnn
                Try
                    .Update(Cnn Is ModMain.Cnn)
                Finally
                    .Connection = OldCnn
                End Try
            End With
        End With
        If Cnn Is ModMain.Cnn Then DesignerForm.Edited = False
    End Sub

#End Region

#Region "导出文件的定义表"

    ''' <summary>
    ''' Creates in ToCnn (an export file) a table with the columns of the same table in the main
    ''' database, so CopyData and the designer grids can write into it.
    ''' </summary>
    Friend Sub CreateTableLike(ByVal ToCnn As EasyDBConnection, ByVal TableName As String)
        Dim Schema As DataTable = ModMain.Cnn.GetDataTable("Select * from " & TableName & " Where 1=0")
        Dim Sql As String = ""
        For Each Col As DataColumn In Schema.Columns
            Dim JetType As String
            Select Case Type.GetTypeCode(Col.DataType)
                Case TypeCode.Boolean
                    JetType = "Bit"
                Case TypeCode.Byte, TypeCode.Int16, TypeCode.Int32, TypeCode.Int64
                    JetType = "Long"
                Case TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                    JetType = "Double"
                Case TypeCode.DateTime
                    JetType = "DateTime"
                Case TypeCode.String
                    JetType = IIf(Col.MaxLength > 0 AndAlso Col.MaxLength <= 255, "VarChar (" & Col.MaxLength & ")", "LongText")
                Case Else
                    JetType = "LongBinary"
            End Select
            Sql &= IIf(Sql = "", "", ", ") & "`" & Col.ColumnName & "` " & JetType & " NULL"
        Next
        Schema.Dispose()
        ToCnn.Execute("CREATE TABLE `" & TableName & "` (" & Sql & ")")
    End Sub

    Private Sub CreateTables(ByVal ToCnn As EasyDBConnection, ByVal ParamArray Tables() As String)
        For Each TableName As String In Tables
            CreateTableLike(ToCnn, TableName)
        Next
    End Sub

    ''' <summary>Tables of a report export (.rpt).</summary>
    Public Sub CreateReportTable(ByVal ToCnn As EasyDBConnection)
        CreateTables(ToCnn, "t_r_main", "t_gridstyleproj", "t_gridstyleproj_col", "t_r_sql_query", "t_r_sql_query_table", _
            "t_r_sql_query_relation", "t_r_sql_query_field", "t_r_sql_para", "t_r_sql_para_field", "t_r_relreports", "t_r_command", _
            "t_r_sp_colset", "t_r_ud_grid_row", "t_r_ud_grid_col", "t_r_ud_grid_cell", "t_r_ud_grid_cellstyle")
    End Sub

    ''' <summary>
    ''' Tables of a query or query-filter export (.qry); WithGridStyle adds the grid-style tables
    ''' the column settings go to.
    ''' </summary>
    Public Sub CreateQueryTable(ByVal ToCnn As EasyDBConnection, Optional ByVal WithGridStyle As Boolean = False)
        CreateTables(ToCnn, "t_r_sql_query", "t_r_sql_query_table", "t_r_sql_query_relation", "t_r_sql_query_field", "t_r_sql_para_field")
        If WithGridStyle Then CreateTables(ToCnn, "t_gridstyleproj", "t_gridstyleproj_col")
    End Sub

    ''' <summary>Tables of a parameter-table export (.para).</summary>
    Public Sub CreateParaTable(ByVal ToCnn As EasyDBConnection)
        CreateTables(ToCnn, "t_r_sql_para", "t_r_sql_para_field")
    End Sub

#End Region

End Module
