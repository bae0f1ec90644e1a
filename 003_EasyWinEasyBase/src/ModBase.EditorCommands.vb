Imports Easy.Win.DB
Imports Easy.Win.MiriBex
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyReport
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyWhere
Imports System.IO
Imports Easy.Win.Input
Partial Friend Module ModBase
    ''' <summary>
    ''' Runs one configured custom command from a basic-data editor form. CommandClass picks the
    ''' action: open a bill, open or add a basic item, set or clear flag columns, open a report,
    ''' list or custom list, relation data, or an external program. Its settings come from one
    ''' tab-delimited definition read for this item class and command name. The meaning of each
    ''' field position depends on the class, and many branches resolve values from the editor's own
    ''' fields or from grid columns named "Grid.Column".
    ''' </summary>
    Public Sub DoEditorFormCommandClass(ByVal ItemClassID As String, ByVal BasicDataEditor As BasicDataEditor, ByVal Command As C1.Win.C1Command.C1Command, ByVal CommandName As String, ByVal CommandClass As Short)
        ' Class 0 means no custom behaviour, so the method returns before any database lookup.
        If CommandClass = 0 Then Exit Sub
        Dim sSQL, St, TableName, KeyValue As String
        Dim sFieldName As String
        Dim i, n As Integer
        Dim Grid As EasyGrid, ItemTablename As String
        Dim sKey As String
        Dim KeyField As Integer
        Dim Grid1 As EasyGrid
        Dim RelRepID As String
        Dim PN, PK As Integer
        Dim UsePara As Boolean = False
        Dim DefinedText As String
        Dim FormID As String
        Dim InitParas As Easy.Win.EasyWhere.InitParas
        Dim InitPara As Easy.Win.EasyWhere.InitPara
        Dim InitParaStr As String
        Dim UpdateTableName As String = Nothing
        Dim ParaType As Easy.Win.EasyWhere.InitParaType, PZ As Object = Nothing
        Dim PF As String
        Dim TableName1 As String
        Dim iParaField As Integer
        Dim ConstValue As String
        Dim BillID As Integer
        Dim InitParaStr2 As String
        Dim FieldName As String, FieldType As String
        Dim sFieldListName As String = Nothing
        Dim SQLTableName As String
        Dim GridTableName As String = Nothing
        Dim frmFlag As frmSetFlag = Nothing
        Dim frmComment As frmGetComment
        Dim sCommentText As String
        Dim RelParas As Easy.Win.EasyWhere.ParameterCollection = Nothing
        Dim sParaName, sParaValue, sValue As String
        Dim PS As Easy.Win.EasyWhere.Parameter
        Dim sInitParaStr As String = Nothing, sInitParaStr2 As String = Nothing
        Dim r As DataRow
        Dim str() As String
        Dim st1 As String
        Dim QueryType As Easy.Win.EasyWhere.QueryTypeEnum
        Dim RelItemClassID As String
        Dim Frm As Windows.Forms.Form
        Dim TEEPPath, TEEPFunctionName As String

        '检查自定义操作命令
        DefinedText = CnnMain.GetSingleValue("Select FCommandDefined from t_itemcommand Where FItemClassID='" & EasyFC.SQLEncode(ItemClassID & "") & "' And FCommandName='" & EasyFC.SQLEncode(CommandName & "") & "' And FForm=1")
        ' DefinedText is read from t_itemcommand, limited to the form variant (FForm=1), just
        ' above. Each Case reads it by field position, so the same position means different things
        ' in different classes. An unknown CommandClass matches no Case and does nothing.
        Select Case CommandClass
            ' Opens a linked bill. Field 1 is a literal bill template ID, field 3 names where the
            ' key comes from, fields 5 and 6 are filter strings, field 7 is the refresh flag and
            ' field 8 is the browse flag.
            Case 1
                '单据窗口关联
                St = EasyFC.GetSubString(DefinedText, vbTab, 1)
                ' Field 2 names either a plain editor field ("FBillType") or a grid column
                ' ("Grid.Column"). The dot decides which way the value is read.
                If St = "" Then
                    sFieldName = EasyFC.GetSubString(DefinedText, vbTab, 2)
                    If sFieldName <> "" Then
                        ' InStr returns 0 when there is no dot. Otherwise it is the dot's 1-based
                        ' position, so Left(i - 1) is the grid name and Mid(i + 1) is the column.
                        ' For "Detail.FType", i = 7, which gives "Detail" and "FType".
                        i = InStr(sFieldName, ".")
                        If i = 0 Then
                            If BasicDataEditor.ItemExist(sFieldName) Then
                                St = BasicDataEditor.Item(sFieldName)
                            End If
                        Else
                            If BasicDataEditor.BasicDataWindow Is Nothing Then
                                MsgBox("要支持表格则必须使用自定义界面！标准界面无法解释[" & sFieldName & "]！", MsgBoxStyle.Exclamation, "提示")
                                Exit Sub
                            End If
                            ' Grids exist only on a custom window (BasicDataWindow), which is why
                            ' the Nothing check above must come first. Otherwise this line would
                            ' throw instead of showing the prompt.
                            Grid = BasicDataEditor.BasicDataWindow.Grid(Strings.Left(sFieldName, i - 1))
                            If Grid Is Nothing Then
                                MsgBox("无效的表格[" & Strings.Left(sFieldName, i - 1) & "]！", MsgBoxStyle.Exclamation, "提示")
                                Exit Sub
                            Else
                                ' The column value is read with Nothing as the row argument,
                                ' leaving row selection to the grid's Item implementation.
                                St = Grid.Item(Nothing, Mid(sFieldName, i + 1))
                            End If
                        End If
                    End If
                End If
                ' When neither field 1 nor field 2 yields a template ID, the command silently does
                ' nothing.
                If St <> "" Then
                    ' Field 3 names the field or grid column that holds the bill's numeric key. If
                    ' it is empty, nothing opens and no message appears.
                    KeyValue = EasyFC.GetSubString(DefinedText, vbTab, 3)
                    If KeyValue <> "" Then
                        i = InStr(KeyValue, ".")
                        If i = 0 Then
                            ' CInt forces the editor value to an integer key. Only positive keys
                            ' go on to open the bill.
                            KeyField = CInt(BasicDataEditor.Item(KeyValue))
                        Else
                            If BasicDataEditor.BasicDataWindow Is Nothing Then
                                MsgBox("要支持表格则必须使用自定义界面！标准界面无法解释[" & KeyValue & "]！", MsgBoxStyle.Exclamation, "提示")
                                Exit Sub
                            End If
                            Grid = BasicDataEditor.BasicDataWindow.Grid(Strings.Left(KeyValue, i - 1))
                            If Grid Is Nothing Then
                                MsgBox("无效的表格[" & Strings.Left(KeyValue, i - 1) & "]！", MsgBoxStyle.Exclamation, "提示")
                                Exit Sub
                            Else
                                KeyField = Grid.Item(Nothing, Mid(KeyValue, i + 1))
                            End If
                        End If
                        ' A zero or negative key means the current record has nothing linked, so
                        ' the user is told instead of being shown an empty bill.
                        If KeyField > 0 Then
                            ' Both filter strings are first expanded against the editor's current
                            ' values by SetRelReportInitFilter, then system parameters are
                            ' substituted by SetSysPara. The order is the same in every branch
                            ' that uses them.
                            InitParaStr = EasyFC.GetSubString(DefinedText, vbTab, 5)
                            If InitParaStr <> "" Then
                                InitParaStr = EasyWhere.SetSysPara(SetRelReportInitFilter(InitParaStr, BasicDataEditor))
                            End If
                            InitParaStr2 = EasyFC.GetSubString(DefinedText, vbTab, 6)
                            If InitParaStr2 <> "" Then
                                InitParaStr2 = EasyWhere.SetSysPara(SetRelReportInitFilter(InitParaStr2, BasicDataEditor))
                            End If
                            ' Field 8 = "1" opens the bill read-only (Brow); any other value opens
                            ' it in Edit mode. The call is modal, so the code below runs only
                            ' after the bill window closes.
                            MiriBex.ShowBill(St, Easy.Win.MiriBex.FormShowConstants.vbModal, IIf(EasyFC.GetSubString(DefinedText, vbTab, 8) = "1", Easy.Win.MiriBex.OperateModeEnum.Brow, Easy.Win.MiriBex.OperateModeEnum.Edit), KeyField, Nothing, InitParaStr, InitParaStr2, Nothing)

                            ' Field 7 = "1" saves the editor and reloads it once the bill is
                            ' closed, so changes made in the bill show up in this form.
                            If EasyFC.GetSubString(DefinedText, vbTab, 7) = "1" Then
                                BasicDataEditor.Save()
                                BasicDataEditor.RefreshData()
                            End If
                        Else
                            MsgBox("没有关联信息！", MsgBoxStyle.Information, "提示")
                        End If
                    End If
                End If
            ' Opens a bill form, or finds and edits an existing one, with initial values passed
            ' in. Field 1 is the form ID and field 2 is the count of parameter pairs. Each pair
            ' follows from field 3 as target name then source. The settings that follow the pairs
            ' sit at positions offset by twice that count.
            Case 2
                FormID = EasyFC.GetSubString(DefinedText, vbTab, 1)
                If FormID <> "" Then
                    ' iParaField is the number of target/source pairs. For a count of 2, the pairs
                    ' sit in fields 3/4 and 5/6. The use-existing flag is then field 7, the
                    ' refresh flag field 8, the table filter field 9 and the second filter field
                    ' 10.
                    iParaField = EasyFC.GetSubString(DefinedText, vbTab, 2)
                    InitParas = New Easy.Win.EasyWhere.InitParas
                    ' UsePara = "1" means: look for an existing bill matching the passed values
                    ' before deciding to add a new one.
                    UsePara = EasyFC.GetSubString(DefinedText, vbTab, iParaField * 2 + 3) = "1"
                    If UsePara Then
                        ' The form's update table is needed only to build the lookup query for an
                        ' existing bill.
                        UpdateTableName = CnnMain.GetSingleValue("Select FUpdateTableName from t_m_form Where FTemplateID='" & EasyFC.SQLEncode(FormID & "") & "'")
                    End If
                    ' N steps over odd numbers (1, 3, ...) so that N + 2 is each pair's target
                    ' name and N + 3 its source.
                    For N = 1 To iParaField * 2 Step 2
                        sKey = EasyFC.GetSubString(DefinedText, vbTab, N + 3)
                        ' A source starting with "select " is run as a query after variable
                        ' expansion. The whole result table is passed as a grid-type initial value
                        ' instead of a single field value.
                        If LCase(Strings.Left(sKey, 7)) = "select " Then
                            PZ = CnnAccount.GetDataTable(SetRelReportInitFilter(EasyWhere.SetSysPara(sKey), BasicDataEditor))
                            ParaType = Easy.Win.EasyWhere.InitParaType.Grid
                        Else
                            ' Otherwise the source is an editor field, or a "Grid.Column"
                            ' reference whose grid must have at least one row. An empty grid
                            ' aborts the whole command with a message.
                            PK = InStr(sKey, ".")
                            If PK = 0 Then
                                PZ = BasicDataEditor.Item(sKey)
                            Else
                                ' This grid lookup does not check BasicDataWindow for Nothing
                                ' first, so a dotted source here requires a custom window.
                                Grid1 = BasicDataEditor.BasicDataWindow.Grid(Strings.Left(sKey, PK - 1))
                                If Not Grid1 Is Nothing Then
                                    If Grid1.Rows.Count > 0 Then
                                        PZ = Grid1.Item(Nothing, Mid(sKey, PK + 1))
                                    Else
                                        MsgBox("没有关联信息！", MsgBoxStyle.Information, "提示")
                                        Exit Sub
                                    End If
                                Else
                                    MsgBox("无效的表格名称！", MsgBoxStyle.Exclamation, "提示")
                                End If
                            End If
                            ParaType = Easy.Win.EasyWhere.InitParaType.BaseField
                        End If

                        ' Every pair becomes one InitPara named by its target field, carrying the
                        ' resolved value and its type. These values are used only when the bill is
                        ' opened in Add mode.
                        InitPara = New Easy.Win.EasyWhere.InitPara(EasyFC.GetSubString(DefinedText, vbTab, N + 2), PZ, ParaType)
                        InitParas.Add(InitPara)
                        ' For the existing-bill lookup, only target names without a dot add a
                        ' condition. Dotted targets still feed InitParas but do not filter the
                        ' search.
                        If UsePara Then
                            PF = EasyFC.GetSubString(DefinedText, vbTab, N + 2)
                            PK = InStr(PF, ".")
                            If PK = 0 Then
                                ' The data type of the target control in t_m_ctl_base decides the
                                ' mark that GetMark puts on both sides of the value in the
                                ' condition.
                                FieldType = EasyFC.GetMark(CnnMain.GetSingleValue("Select FDataType from t_m_ctl_base Where FTemplateID='" & EasyFC.SQLEncode(FormID & "") & "' And FFieldName='" & EasyFC.SQLEncode(PF & "") & "'"))
                                ' Conditions are joined with " And " and qualified with the update
                                ' table name, for example
                                ' UpdateTableName.FCustID=<mark>value<mark>.
                                sFieldListName = sFieldListName & IIf(N > 1, " And ", "") & UpdateTableName & "." & PF & "=" & FieldType & EasyFC.SQLEncode(PZ & "") & FieldType
                            End If
                        End If
                    Next

                    ' The table filter string (position count*2 + 5) goes through the same
                    ' two-step expansion as the other filters before it is passed to ShowBill.
                    TableName = EasyFC.GetSubString(DefinedText, vbTab, iParaField * 2 + 5)
                    If TableName <> "" Then
                        TableName = EasyWhere.SetSysPara(SetRelReportInitFilter(TableName, BasicDataEditor))
                    End If
                    InitParaStr2 = EasyFC.GetSubString(DefinedText, vbTab, iParaField * 2 + 6)
                    If InitParaStr2 <> "" Then
                        InitParaStr2 = EasyWhere.SetSysPara(SetRelReportInitFilter(InitParaStr2, BasicDataEditor))
                    End If

                    ' With UsePara, the first matching FBillID decides the mode. A positive ID
                    ' opens that bill in Edit mode without InitParas. No match opens a new bill
                    ' with the initial values.
                    If UsePara Then
                        ' With no usable conditions, the query drops its Where clause and takes
                        ' the first row of the whole table.
                        BillID = CnnAccount.GetSingleValue("Select top 1 FBillID from " & UpdateTableName & IIf(sFieldListName <> "", " Where " & sFieldListName, ""))
                        If BillID > 0 Then
                            MiriBex.ShowBill(FormID, Easy.Win.MiriBex.FormShowConstants.vbModal, Easy.Win.MiriBex.OperateModeEnum.Edit, BillID, Nothing, TableName, InitParaStr2, Nothing)
                        Else
                            ' Add mode passes key 0 and the collected InitParas so the new bill
                            ' starts pre-filled.
                            MiriBex.ShowBill(FormID, Easy.Win.MiriBex.FormShowConstants.vbModal, Easy.Win.MiriBex.OperateModeEnum.Add, 0, Nothing, TableName, InitParaStr2, InitParas)
                        End If
                    Else
                        MiriBex.ShowBill(FormID, Easy.Win.MiriBex.FormShowConstants.vbModal, Easy.Win.MiriBex.OperateModeEnum.Add, 0, Nothing, TableName, InitParaStr2, InitParas)
                    End If

                    ' The refresh flag sits right after the use-existing flag, at position count*2
                    ' + 4.
                    If EasyFC.GetSubString(DefinedText, vbTab, iParaField * 2 + 4) = "1" Then
                        BasicDataEditor.Save()
                        BasicDataEditor.RefreshData()
                    End If
                End If
            ' Opens a basic item for viewing or editing. Field 1 is the item class, or field 2
            ' names where to read it from, and field 3 names the key source. The passed
            ' ItemClassID is overwritten here; DefinedText was already read with the original
            ' value.
            Case 3
                ' Field 1 holds a literal item class ID. When it is empty, field 2 is resolved
                ' like the bill template in class 1.
                ItemClassID = EasyFC.GetSubString(DefinedText, vbTab, 1)
                If ItemClassID = "" Then
                    St = EasyFC.GetSubString(DefinedText, vbTab, 2)
                    If St <> "" Then
                        i = InStr(St, ".")
                        If i = 0 Then
                            If BasicDataEditor.ItemExist(St) Then
                                ItemClassID = BasicDataEditor.Item(St)
                            End If
                        Else
                            If BasicDataEditor.BasicDataWindow Is Nothing Then
                                MsgBox("要支持表格则必须使用自定义界面！标准界面无法解释[" & St & "]！", MsgBoxStyle.Exclamation, "提示")
                                Exit Sub
                            End If
                            Grid = BasicDataEditor.BasicDataWindow.Grid(Strings.Left(St, i - 1))
                            If Grid Is Nothing Then
                                MsgBox("无效的表格[" & Strings.Left(St, i - 1) & "]！", MsgBoxStyle.Exclamation, "提示")
                                Exit Sub
                            Else
                                ItemClassID = Grid.Item(Nothing, Mid(St, i + 1))
                            End If
                        End If
                    End If
                End If
                ' If no item class could be resolved, nothing happens and no message is shown.
                If ItemClassID <> "" Then
                    KeyValue = EasyFC.GetSubString(DefinedText, vbTab, 3)
                    If KeyValue <> "" Then
                        i = InStr(KeyValue, ".")
                        If i = 0 Then
                            ' This assignment relies on implicit conversion of the editor value to
                            ' Integer.
                            KeyField = BasicDataEditor.Item(KeyValue)
                        Else
                            If BasicDataEditor.BasicDataWindow Is Nothing Then
                                MsgBox("要支持表格则必须使用自定义界面！标准界面无法解释[" & KeyValue & "]！", MsgBoxStyle.Exclamation, "提示")
                                Exit Sub
                            End If
                            Grid = BasicDataEditor.BasicDataWindow.Grid(Strings.Left(KeyValue, i - 1))
                            If Grid Is Nothing Then
                                MsgBox("无效的表格[" & Strings.Left(KeyValue, i - 1) & "]！", MsgBoxStyle.Exclamation, "提示")
                                Exit Sub
                            Else
                                KeyField = Grid.Item(Nothing, Mid(KeyValue, i + 1))
                            End If
                        End If
                        If KeyField > 0 Then
                            ' A non-empty field 4, or field 5 = "1", selects the BasicItemShow
                            ' path; otherwise the item opens through BasicItemEdit. Field 6 = "1"
                            ' is passed to BasicItemShow as its Boolean option.
                            If EasyFC.GetSubString(DefinedText, vbTab, 4) <> "" OrElse EasyFC.GetSubString(DefinedText, vbTab, 5) = "1" Then
                                BasicItemShow(ItemClassID, KeyField, EasyFC.GetSubString(DefinedText, vbTab, 4), Val(EasyFC.GetSubString(DefinedText, vbTab, 6)) = 1, FormShowConstants.vbModal, Nothing, Nothing, Windows.Forms.FormBorderStyle.Sizable)
                            Else
                                ' BasicItemEdit is called with its own defaults and ignores fields
                                ' 4 to 6.
                                BasicItemEdit(ItemClassID, KeyField, Nothing, True, True)
                            End If
                            ' Field 8 is this class's refresh flag; fields 4 to 6 belong to the
                            ' show options above.
                            If EasyFC.GetSubString(DefinedText, vbTab, 8) = "1" Then
                                BasicDataEditor.Save()
                                BasicDataEditor.RefreshData()
                            End If
                        Else
                            MsgBox("没有关联信息！", MsgBoxStyle.Information, "提示")
                        End If
                    End If
                End If
            ' Finds or adds a basic item with initial values. The layout matches class 2, except
            ' that sources are always plain editor fields and the lookup key is FID.
            Case 4
                ItemClassID = EasyFC.GetSubString(DefinedText, vbTab, 1)
                If ItemClassID <> "" Then
                    ' Pair count: the use-existing flag sits at count*2 + 3, exactly as in class
                    ' 2.
                    iParaField = EasyFC.GetSubString(DefinedText, vbTab, 2)
                    InitParas = New Easy.Win.EasyWhere.InitParas
                    ' The flag must be read before the loop below reuses iParaField as its
                    ' counter.
                    UsePara = EasyFC.GetSubString(DefinedText, vbTab, iParaField * 2 + 3) = "1"
                    If UsePara Then
                        ' Here the class's SQL table is looked up by FTemplateID. Classes 6 and 7
                        ' look it up by FItemClassID instead.
                        UpdateTableName = CnnMain.GetSingleValue("Select FSQLTableName from t_ItemClass Where FTemplateID='" & EasyFC.SQLEncode(ItemClassID & "") & "'")
                    End If
                    ' VB evaluates the loop limit once at entry. Reusing iParaField as the counter
                    ' still walks 1, 3, ... up to the original count*2, for example 1 and 3 when
                    ' the count is 2.
                    For iParaField = 1 To iParaField * 2 Step 2
                        sKey = EasyFC.GetSubString(DefinedText, vbTab, iParaField + 3)
                        ' Sources in this class are only editor fields. A "Grid.Column" or
                        ' "select" source is not interpreted here.
                        PZ = BasicDataEditor.Item(sKey)
                        InitPara = New Easy.Win.EasyWhere.InitPara(EasyFC.GetSubString(DefinedText, vbTab, iParaField + 2), PZ)
                        InitParas.Add(InitPara)
                        If UsePara Then
                            TableName1 = EasyFC.GetSubString(DefinedText, vbTab, iParaField + 2)
                            PK = InStr(TableName1, ".")
                            If PK = 0 Then
                                ' InitParaStr2 is borrowed as a single-quote delimiter, so every
                                ' lookup value is compared as a quoted string whatever its type.
                                InitParaStr2 = "'"
                                sFieldListName = sFieldListName & IIf(iParaField > 1, " And ", "") & UpdateTableName & "." & TableName1 & "=" & InitParaStr2 & EasyFC.SQLEncode(PZ & "") & InitParaStr2
                            End If
                        End If
                    Next
                    If UsePara Then
                        ' The first FID matching all non-dotted target conditions decides between
                        ' editing that item and adding a new one.
                        BillID = CnnAccount.GetSingleValue("Select top 1 FID from " & UpdateTableName & IIf(sFieldListName <> "", " Where " & sFieldListName, ""))
                        If BillID > 0 Then
                            ' An existing item opens for editing; the initial values are not
                            ' applied to it.
                            BasicItemEdit(ItemClassID, BillID, Nothing, False, True)
                        Else
                            ' No match, or UsePara off, adds a new item of the class with the
                            ' collected InitParas.
                            BasicItemAdd(ItemClassID, 0, Nothing, True, InitParas)
                        End If
                    Else
                        BasicItemAdd(ItemClassID, 0, Nothing, True, InitParas)
                    End If
                End If
            ' Sets flag columns on the saved record, or on the current grid row. The four
            ' configured names (fields 2 to 5) receive, in order: 1, the login user's real name,
            ' getdate() and a comment text. Field 7 optionally names a custom flag form template.
            Case 6
                ' The record must already be saved, because the update targets it by FID in the
                ' database. Unsaved edits would otherwise be lost or overwritten.
                If BasicDataEditor.DataIsSaved = False Then MsgBox(EasyUser.GetLanguageText("Basic.BasicItemEditorForm.Prompt17", "请先保存数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) : Exit Sub
                ' The command's display text becomes the confirmation wording and the dialog
                ' titles.
                St = CnnMain.GetSingleValue("Select FCommandText from t_itemcommand Where FItemClassID='" & EasyFC.SQLEncode(ItemClassID & "") & "' And FCommandName='" & EasyFC.SQLEncode(CommandName & "") & "'")
                ' Field 1 = "1" asks for confirmation first; answering No cancels before anything
                ' is written.
                If EasyFC.GetSubString(DefinedText, vbTab, 1) = "1" Then
                    If MsgBox("确定进行【" & St & "】操作？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "提示") = MsgBoxResult.No Then
                        Exit Sub
                    End If
                End If
                ' Fields 2 to 5 are column names that each get a fixed kind of value below; an
                ' empty name skips that column.
                ItemTablename = EasyFC.GetSubString(DefinedText, vbTab, 2)
                UpdateTableName = EasyFC.GetSubString(DefinedText, vbTab, 3)
                TableName = EasyFC.GetSubString(DefinedText, vbTab, 4)
                FieldName = EasyFC.GetSubString(DefinedText, vbTab, 5)
                ConstValue = EasyFC.GetSubString(DefinedText, vbTab, 7)
                sFieldListName = ""
                ' The first non-empty of the four names decides whether they are record columns or
                ' "Grid.Column" names. Its dot position PK is then used to cut every name. So all
                ' names must share the same grid prefix, and an all-empty set leaves PK at 0.
                If ItemTablename <> "" Then
                    PK = InStr(ItemTablename, ".")
                ElseIf UpdateTableName <> "" Then
                    PK = InStr(UpdateTableName, ".")
                ElseIf TableName <> "" Then
                    PK = InStr(TableName, ".")
                ElseIf FieldName <> "" Then
                    PK = InStr(FieldName, ".")
                End If
                ' PK = 0: the names are columns of the item's own table, updated for the record's
                ' FID.
                If PK = 0 Then
                    ' Saving first lets the update apply to the stored row, and the refresh below
                    ' then reloads the editor.
                    BasicDataEditor.Save()
                    ' A flag form template in field 7 replaces the plain comment prompt.
                    ' Cancelling it aborts with nothing written.
                    If ConstValue <> "" Then
                        frmFlag = New frmSetFlag
                        ' The flag form is sized from the template's stored FWidth/FHeight in
                        ' t_m_form.
                        With CnnMain.GetSingleRow("Select FWidth,FHeight from t_m_form Where FTemplateID='" & EasyFC.SQLEncode(ConstValue & "") & "'")
                            frmFlag.Width = .Item("FWidth")
                            frmFlag.Height = .Item("FHeight")
                        End With
                        frmFlag.Text = St
                        frmFlag.TemplateID = ConstValue
                        frmFlag.KeyFieldName = "FID"
                        ' The flag form is keyed by the record's FID here and by FRowKey in the
                        ' grid branch.
                        frmFlag.KeyValue = BasicDataEditor.Item("FID")
                        frmFlag.FlagCommentSaveField = FieldName
                        If frmFlag.ShowDialog <> Windows.Forms.DialogResult.OK Then
                            frmFlag.Dispose()
                            frmFlag = Nothing
                            Exit Sub
                        End If
                    End If

                    ' The item class's SQL table is the target of the update.
                    SQLTableName = CnnMain.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & EasyFC.SQLEncode(ItemClassID & "") & "'")
                    ' Each configured column adds one "col=value" assignment, comma-joined. For
                    ' example, flag and date names give "FChecked=1,FCheckDate=getdate()".
                    If ItemTablename <> "" Then
                        sFieldListName = ItemTablename & "=1"
                    End If
                    If UpdateTableName <> "" Then
                        ' The user name is quoted and SQLEncoded; getdate() below is left to the
                        ' database to evaluate.
                        sFieldListName = sFieldListName & IIf(sFieldListName <> "", ",", "") & UpdateTableName & "='" & EasyFC.SQLEncode(EasyUser.GetLoginUserRealName) & "'"
                    End If
                    If TableName <> "" Then
                        sFieldListName = sFieldListName & IIf(sFieldListName <> "", ",", "") & TableName & "=getdate()"
                    End If
                    ' The comment comes from a prompt dialog captioned with the field's
                    ' description from t_ItemPropDesc. If the flag form was used, it comes from
                    ' that form's comment box instead. Cancelling the prompt writes nothing.
                    If FieldName <> "" Then
                        If ConstValue = "" Then
                            frmComment = New frmGetComment
                            frmComment.Text = St
                            frmComment.Label1.Text = CnnMain.GetSingleValue("Select FName from t_ItemPropDesc Where FItemClassID='" & EasyFC.SQLEncode(ItemClassID & "") & "' And FFieldName='" & EasyFC.SQLEncode(FieldName & "") & "'")
                            If frmComment.ShowDialog = Windows.Forms.DialogResult.OK Then
                                sCommentText = frmComment.TextBox1.Text
                                frmComment.Dispose()
                                frmComment = Nothing
                            Else
                                frmComment.Dispose()
                                frmComment = Nothing
                                Exit Sub
                            End If
                        Else
                            ' frmFlag can be relied on here because a non-empty ConstValue means
                            ' it was shown and returned OK above.
                            sCommentText = frmFlag.txtComment.Text
                        End If
                        sFieldListName = sFieldListName & IIf(sFieldListName <> "", ",", "") & FieldName & "='" & EasyFC.SQLEncode(sCommentText) & "'"
                    End If
                    If sFieldListName <> "" Then
                        ' A single UPDATE is built for the row whose FID matches the editor's FID.
                        sFieldListName = "Update " & SQLTableName & " set " & sFieldListName & " Where FID='" & EasyFC.SQLEncode(BasicDataEditor.Item("FID") & "") & "'"
                        ' The update runs in a transaction. On failure it is rolled back and the
                        ' error shown; on success the editor is reloaded from the database.
                        CnnMain.BeginTrans()
                        Try
                            CnnMain.Execute(sFieldListName)
                            CnnMain.CommitTrans()
                            BasicDataEditor.RefreshData()
                        Catch ex As Exception
                            CnnMain.RollbackTrans()
                            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "提示")
                        End Try
                    End If
                Else
                    ' Grid columns need the custom window; without it the command quietly returns.
                    If BasicDataEditor.BasicDataWindow Is Nothing Then
                        Exit Sub
                    End If
                    ' The grid, and the table it updates, is the text before the dot of the first
                    ' non-empty name.
                    If ItemTablename <> "" Then
                        GridTableName = Strings.Left(ItemTablename, PK - 1)
                    ElseIf UpdateTableName <> "" Then
                        GridTableName = Strings.Left(UpdateTableName, PK - 1)
                    ElseIf TableName <> "" Then
                        GridTableName = Strings.Left(TableName, PK - 1)
                    ElseIf FieldName <> "" Then
                        GridTableName = Strings.Left(FieldName, PK - 1)
                    End If
                    ' The grid is looked up by that prefix and used without a Nothing check.
                    Grid = BasicDataEditor.BasicDataWindow.Grid(GridTableName)
                    ' With a flag form template, rows must carry an FRowKey column so the form can
                    ' identify the current row.
                    If ConstValue <> "" Then
                        ' Cols.IndexOf returns -1 when the column is missing, which stops the
                        ' command with a message.
                        i = Grid.Cols.IndexOf("FRowKey", False)
                        If i = -1 Then
                            MsgBox("启用表格置标记自定义界面模板，表格必须拥有字段名为FRowKey的关键字段！")
                            Exit Sub
                        End If
                        frmFlag = New frmSetFlag
                        With CnnMain.GetSingleRow("Select FWidth,FHeight from t_m_form Where FTemplateID='" & EasyFC.SQLEncode(ConstValue & "") & "'")
                            frmFlag.Width = .Item("FWidth")
                            frmFlag.Height = .Item("FHeight")
                        End With
                        frmFlag.Text = St
                        frmFlag.TemplateID = ConstValue
                        frmFlag.KeyFieldName = "FRowKey"
                        ' The key passed to the flag form is FRowKey from the grid's current row.
                        frmFlag.KeyValue = Grid.Item(Grid.Row, "FRowKey")
                        frmFlag.FlagCommentSaveField = FieldName
                        If frmFlag.ShowDialog <> Windows.Forms.DialogResult.OK Then
                            frmFlag.Dispose()
                            frmFlag = Nothing
                            Exit Sub
                        End If
                    End If

                    ' Mid(name, PK + 1) keeps only the column part after the shared grid prefix.
                    If ItemTablename <> "" Then
                        sFieldListName = Mid(ItemTablename, PK + 1) & "=1"
                    End If
                    If UpdateTableName <> "" Then
                        sFieldListName = sFieldListName & IIf(sFieldListName <> "", ",", "") & Mid(UpdateTableName, PK + 1) & "='" & EasyFC.SQLEncode(EasyUser.GetLoginUserRealName) & "'"
                    End If
                    If TableName <> "" Then
                        sFieldListName = sFieldListName & IIf(sFieldListName <> "", ",", "") & Mid(TableName, PK + 1) & "=getdate()"
                    End If
                    If FieldName <> "" Then
                        If ConstValue = "" Then
                            frmComment = New frmGetComment
                            frmComment.Text = St
                            ' The prompt caption is the grid column's description, falling back to
                            ' its caption, found in t_m_ctl_grid/t_m_ctl_gridcol by template,
                            ' update table and field name. A colon is appended.
                            frmComment.Label1.Text = CnnMain.GetSingleValue("Select case when b.FDescript<>'' then b.FDescript else b.FCaption end from t_m_ctl_grid a inner join t_m_ctl_gridcol b on a.FTemplateID=b.FTemplateID and a.FGridID=b.FGridID Where a.FTemplateID='" & EasyFC.SQLEncode(ItemClassID & "") & "' And a.FUpdateTableName='" & EasyFC.SQLEncode(GridTableName & "") & "' And b.FFieldName='" & EasyFC.SQLEncode(Mid(FieldName, PK + 1) & "") & "'") & ":"
                            If frmComment.ShowDialog = Windows.Forms.DialogResult.OK Then
                                sCommentText = frmComment.TextBox1.Text
                                frmComment.Dispose()
                                frmComment = Nothing
                            Else
                                frmComment.Dispose()
                                frmComment = Nothing
                                Exit Sub
                            End If
                        Else
                            sCommentText = frmFlag.txtComment.Text
                        End If
                        sFieldListName = sFieldListName & IIf(sFieldListName <> "", ",", "") & Mid(FieldName, PK + 1) & "='" & EasyFC.SQLEncode(sCommentText) & "'"
                    End If
                    If sFieldListName <> "" Then
                        With Grid
                            ' The grid prefix doubles as the table name. The row is matched by the
                            ' window's current data ID and the current row's FOrder.
                            sFieldListName = "Update " & GridTableName & " set " & sFieldListName & " Where FID=" & BasicDataEditor.BasicDataWindow.CurDataID & " And FOrder='" & EasyFC.SQLEncode(.Item(.Row, "FOrder") & "") & "'"
                            CnnMain.BeginTrans()
                            Try
                                CnnMain.Execute(sFieldListName)
                                CnnMain.CommitTrans()
                                ' After commit, only the current grid row is re-read, keyed on FID
                                ' and FOrder, rather than reloading the whole editor.
                                .RetrieveRow(.Row, "FID,FOrder")
                            Catch ex As Exception
                                CnnMain.RollbackTrans()
                                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "提示")
                                Exit Sub
                            End Try
                        End With
                    End If
                End If
            ' Clears the flags that class 6 sets, using the same four field positions. Values are
            ' reset to 0, '', null and '' respectively, with no confirmation form or comment
            ' prompt.
            Case 7
                If BasicDataEditor.DataIsSaved = False Then MsgBox(EasyUser.GetLanguageText("Basic.BasicItemEditorForm.Prompt17", "请先保存数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) : Exit Sub
                St = CnnMain.GetSingleValue("Select FCommandText from t_ItemCommand Where FItemClassID='" & EasyFC.SQLEncode(ItemClassID & "") & "' And FCommandName='" & EasyFC.SQLEncode(CommandName & "") & "'")
                If EasyFC.GetSubString(DefinedText, vbTab, 1) = "1" Then
                    If MsgBox("确定进行【" & St & "】操作？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "提示") = MsgBoxResult.No Then
                        Exit Sub
                    End If
                End If
                ItemTablename = EasyFC.GetSubString(DefinedText, vbTab, 2)
                UpdateTableName = EasyFC.GetSubString(DefinedText, vbTab, 3)
                TableName = EasyFC.GetSubString(DefinedText, vbTab, 4)
                FieldName = EasyFC.GetSubString(DefinedText, vbTab, 5)
                ' As in class 6, the first non-empty name alone sets PK, the dot position shared
                ' by all four names.
                If ItemTablename <> "" Then
                    PK = InStr(ItemTablename, ".")
                ElseIf UpdateTableName <> "" Then
                    PK = InStr(UpdateTableName, ".")
                ElseIf TableName <> "" Then
                    PK = InStr(TableName, ".")
                ElseIf FieldName <> "" Then
                    PK = InStr(FieldName, ".")
                End If
                ' PK = 0 resets columns on the record itself after saving; otherwise the columns
                ' belong to the grid named before the dot.
                If PK = 0 Then
                    BasicDataEditor.Save()
                    SQLTableName = CnnMain.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & EasyFC.SQLEncode(ItemClassID & "") & "'")
                    ' For example, all four names set give "A=0,B='',C=null,D=''" for this
                    ' record's FID.
                    If ItemTablename <> "" Then
                        sFieldListName = ItemTablename & "=0"
                    End If
                    If UpdateTableName <> "" Then
                        sFieldListName = sFieldListName & IIf(sFieldListName <> "", ",", "") & UpdateTableName & "=''"
                    End If
                    If TableName <> "" Then
                        sFieldListName = sFieldListName & IIf(sFieldListName <> "", ",", "") & TableName & "=null"
                    End If
                    If FieldName <> "" Then
                        sFieldListName = sFieldListName & IIf(sFieldListName <> "", ",", "") & FieldName & "=''"
                    End If
                    If sFieldListName <> "" Then
                        sFieldListName = "Update " & SQLTableName & " set " & sFieldListName & " Where FID='" & EasyFC.SQLEncode(BasicDataEditor.Item("FID") & "") & "'"
                        CnnMain.BeginTrans()
                        Try
                            CnnMain.Execute(sFieldListName)
                            CnnMain.CommitTrans()
                            BasicDataEditor.RefreshData()
                        Catch ex As Exception
                            CnnMain.RollbackTrans()
                            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "提示")
                        End Try
                    End If
                Else
                    ' Without a custom window there are no grids, so the command does nothing.
                    If BasicDataEditor.BasicDataWindow Is Nothing Then
                        Exit Sub
                    End If
                    ' St, which held the command text above, is reused here as the grid and table
                    ' name prefix.
                    If ItemTablename <> "" Then
                        St = Strings.Left(ItemTablename, PK - 1)
                    ElseIf UpdateTableName <> "" Then
                        St = Strings.Left(UpdateTableName, PK - 1)
                    ElseIf TableName <> "" Then
                        St = Strings.Left(TableName, PK - 1)
                    ElseIf FieldName <> "" Then
                        St = Strings.Left(FieldName, PK - 1)
                    End If
                    If ItemTablename <> "" Then
                        sFieldListName = Mid(ItemTablename, PK + 1) & "=0"
                    End If
                    If UpdateTableName <> "" Then
                        sFieldListName = sFieldListName & IIf(sFieldListName <> "", ",", "") & Mid(UpdateTableName, PK + 1) & "=''"
                    End If
                    If TableName <> "" Then
                        sFieldListName = sFieldListName & IIf(sFieldListName <> "", ",", "") & Mid(TableName, PK + 1) & "=null"
                    End If
                    If FieldName <> "" Then
                        sFieldListName = sFieldListName & IIf(sFieldListName <> "", ",", "") & Mid(FieldName, PK + 1) & "=''"
                    End If

                    If sFieldListName <> "" Then
                        ' The grid is used without a Nothing check; an unknown prefix raises an
                        ' error here.
                        With BasicDataEditor.BasicDataWindow.Grid(St)
                            ' The current grid row is matched by the window's data ID and its
                            ' FOrder value, the same as in class 6.
                            sFieldListName = "Update " & St & " set " & sFieldListName & " Where FID=" & BasicDataEditor.BasicDataWindow.CurDataID & " And FOrder='" & EasyFC.SQLEncode(.Item(.Row, "FOrder") & "") & "'"
                            CnnMain.BeginTrans()
                            Try
                                CnnMain.Execute(sFieldListName)
                                CnnMain.CommitTrans()
                                .RetrieveRow(.Row, "FID,FOrder")
                            Catch ex As Exception
                                CnnMain.RollbackTrans()
                                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "提示")
                                Exit Sub
                            End Try
                        End With
                    End If
                End If
            ' Opens a related report with parameters taken from this record. Field 1 is the report
            ' ID and field 2 the pair count. Name/value pairs start at field 3, followed by two
            ' filter strings.
            Case 8
                RelRepID = EasyFC.GetSubString(DefinedText, vbTab, 1)
                ' Val returns 0 for an empty or non-numeric count. With 0 pairs, the parameter set
                ' is skipped and only the trailing filter strings apply.
                PN = Val(EasyFC.GetSubString(DefinedText, vbTab, 2))
                ' For PN = 2 the pairs are fields 3/4 and 5/6, and the two filter strings are
                ' fields 7 and 8.
                InitParaStr = EasyFC.GetSubString(DefinedText, vbTab, PN * 2 + 3)
                InitParaStr2 = EasyFC.GetSubString(DefinedText, vbTab, PN * 2 + 4)
                ' The report's parameter collection is built only when there are pairs to fill.
                If PN > 0 Then
                    Dim RepType As Short
                    Dim FromID As String
                    ' Report style 0 may take its parameters either from the report's own query or
                    ' from a separate filter query. Other styles always use the report's own.
                    If CnnMain.GetSingleValue("Select FReportStyle from t_r_main Where FReportID='" & EasyFC.SQLEncode(RelRepID & "") & "'") = 0 Then
                        ' Query-type-0 parameters registered under the report ID mean the report
                        ' supplies its own parameters.
                        If CnnMain.GetSingleValue("Select count(*) from t_r_sql_para_field where FQueryID='" & EasyFC.SQLEncode(RelRepID & "") & "' And FQueryType=0") > 0 Then
                            FromID = RelRepID
                            RepType = 0
                        Else
                            ' Otherwise the filter query ID supplies them with query type 1. An
                            ' empty ID leaves RelParas unset, and the pair loop is skipped.
                            FromID = Trim(CnnMain.GetSingleValue("Select FFilterQueryID from t_r_main Where FReportID='" & EasyFC.SQLEncode(RelRepID & "") & "'"))
                            RepType = 1
                        End If
                        If FromID <> "" Then
                            RelParas = New Easy.Win.EasyWhere.ParameterCollection
                            EasyWhere.SetInitParameter(FromID, RepType, RelParas, Nothing, Nothing, Nothing)
                        End If
                    Else
                        ' Non-zero report styles load their parameters from the report ID with
                        ' query type 0.
                        RelParas = New Easy.Win.EasyWhere.ParameterCollection
                        EasyWhere.SetInitParameter(RelRepID, 0, RelParas, Nothing, Nothing, Nothing)
                        FromID = RelRepID
                        RepType = 0
                    End If
                    ' RelParas stays Nothing only when a style-0 report has neither its own
                    ' parameters nor a filter query.
                    If Not RelParas Is Nothing Then
                        ' PK steps 1, 3, ..., so PK + 2 is a parameter name and PK + 3 its value
                        ' source.
                        For PK = 1 To PN * 2 Step 2
                            sParaName = Trim(EasyFC.GetSubString(DefinedText, vbTab, PK + 2))
                            sParaValue = Trim(EasyFC.GetSubString(DefinedText, vbTab, PK + 3))
                            ' Empty value sources are skipped, leaving that parameter's default.
                            If sParaValue <> "" Then
                                ' Names that the report does not define are ignored.
                                If RelParas.IndexOf(sParaName) >= 0 Then
                                    PS = RelParas(sParaName)
                                    ' The value is first expanded against the editor's fields,
                                    ' then resolved as a system variable for the parameter's data
                                    ' type.
                                    sParaValue = EasyWhere.GetSysVariableValue(SetRelReportInitFilter(sParaValue, BasicDataEditor), True, PS.DataType)
                                    ' sInitParaStr only collects resolved values. A non-empty
                                    ' result later chooses the parameterised ShowReport call.
                                    sInitParaStr = sInitParaStr & sParaValue
                                    ' Only parameters with a definition row in t_r_sql_para_field
                                    ' get their value and description set below.
                                    Dim dr As DataRow = CnnMain.GetSingleRow("Select FOperator,FSourceString,FFilterField,FSrcField,FDisplayField from t_r_sql_para_field Where FQueryID='" & EasyFC.SQLEncode(FromID & "") & "' And FQueryType=" & RepType & " And FParaName='" & EasyFC.SQLEncode(sParaName & "") & "'")
                                    If Not dr Is Nothing Then
                                        Select Case PS.DataType
                                            Case EasyFC.FieldType.[Date]
                                                ' Date values containing a space or comma are
                                                ' normalised to "yyyy-MM-dd HH:mm:ss"; other date
                                                ' strings pass through unchanged.
                                                If InStr(sParaValue, " ") > 0 OrElse InStr(sParaValue, ",") > 0 Then
                                                    sParaValue = Format(CDate(sParaValue), "yyyy-MM-dd HH:mm:ss")
                                                    ' A midnight time part is dropped, keeping only the
                                                    ' first 10 characters (the date).
                                                    If Strings.Right(sParaValue, 8) = "00:00:00" Then
                                                        sParaValue = Strings.Left(sParaValue, 10)
                                                    End If
                                                End If
                                        End Select
                                        ' With no source string, the value is used directly as
                                        ' input, value and description.
                                        If Trim(dr("FSourceString")) = "" Then
                                            PS.InputValue = sParaValue
                                            PS.Value = sParaValue
                                            PS.Descript = sParaValue
                                        ElseIf UCase(Strings.Left(Trim(dr("FSourceString")), 5)) = "LIST:" Then
                                            ' For "LIST:1;Yes|0;No" with input "No", the scan
                                            ' below sets Value to "0" while the description stays
                                            ' "No". Without a match, Value stays the input.
                                            If EasyFC.GetSubStringN(EasyFC.GetSubString(Mid(Trim(dr("FSourceString")), 6), "|", 1), ";") = 2 Then
                                                PS.InputValue = sParaValue
                                                PS.Value = PS.InputValue
                                                PS.Descript = PS.InputValue
                                                Dim SL As String = Mid(Trim(dr("FSourceString")), 6)
                                                ' The first item whose second part equals the input
                                                ' wins, and Exit For stops the scan.
                                                For i = 1 To EasyFC.GetSubStringN(SL, "|")
                                                    sValue = EasyFC.GetSubString(SL, "|", i)
                                                    If EasyFC.GetSubString(sValue, ";", 2) = PS.InputValue Then
                                                        PS.Value = EasyFC.GetSubString(sValue, ";", 1)
                                                        Exit For
                                                    End If
                                                Next
                                            Else
                                                PS.InputValue = sParaValue
                                                PS.Value = PS.InputValue
                                                PS.Descript = PS.InputValue
                                            End If
                                        Else
                                            ' Any other source is SQL. A trailing ORDER clause is
                                            ' cut at its last occurrence so the query can be
                                            ' wrapped as a subquery.
                                            If InStrRev(UCase(dr("FSourceString")), " ORDER ") <> 0 Then
                                                sSQL = Strings.Left(dr("FSourceString"), InStrRev(UCase(dr("FSourceString")), " ORDER "))
                                            Else
                                                sSQL = dr("FSourceString")
                                            End If
                                            PS.InputValue = sParaValue
                                            ' Operators containing "包括" take a comma-separated
                                            ' list of inputs; any other operator looks up a single
                                            ' value.
                                            If InStr(dr("FOperator"), "包括") = 0 Then
                                                ' The input is matched against FFilterField.
                                                ' FSrcField supplies the stored value, and the
                                                ' description is built from FDisplayField.
                                                sSQL = "select a.* from (" & sSQL & ") a Where " & dr("FFilterField") & "='" & EasyFC.SQLEncode(PS.InputValue & "") & "'"
                                                r = CnnMain.GetSingleRow(sSQL)
                                                If Not r Is Nothing Then
                                                    PS.Value = r.Item(dr("FSrcField"))
                                                    ' FDisplayField is split on "+". Parts that name a
                                                    ' result column are replaced by that column's value
                                                    ' and other parts are copied as text. For "FNumber+
                                                    ' - +FName", that gives number, " - ", name.
                                                    str = Split(dr("FDisplayField"), "+")
                                                    st1 = ""
                                                    For i = 0 To str.Length - 1
                                                        If Trim(str(i)) <> "" AndAlso r.Table.Columns.IndexOf(str(i)) >= 0 Then
                                                            st1 = st1 & r(str(i))
                                                        Else
                                                            st1 = st1 & str(i)
                                                        End If
                                                    Next
                                                    PS.Descript = st1
                                                End If
                                            Else
                                                ' Each comma-separated input is looked up
                                                ' separately. Found values and descriptions are
                                                ' appended with commas onto whatever PS.Value and
                                                ' PS.Descript already hold.
                                                For N = 1 To EasyFC.GetSubStringN(PS.InputValue, ",")
                                                    Dim sSQL1 As Object = "select a.* from (" & sSQL & ") a Where " & dr("FFilterField") & "='" & EasyFC.SQLEncode(EasyFC.GetSubString(PS.InputValue, ",", N)) & "'"
                                                    r = CnnMain.GetSingleRow(sSQL1)
                                                    If Not r Is Nothing Then
                                                        ' Inputs that find no row are left out of both
                                                        ' lists.
                                                        PS.Value = PS.Value & IIf(PS.Value <> "", ",", "") & r.Item(dr("FSrcField"))
                                                        str = Split(dr("FDisplayField"), "+")
                                                        st1 = ""
                                                        For i = 0 To str.Length - 1
                                                            If Trim(str(i)) <> "" AndAlso r.Table.Columns.IndexOf(str(i)) >= 0 Then
                                                                st1 = st1 & r(str(i))
                                                            Else
                                                                st1 = st1 & str(i)
                                                            End If
                                                        Next
                                                        PS.Descript = PS.Descript & IIf(PS.Descript <> "", ",", "") & st1
                                                    End If
                                                Next
                                            End If
                                        End If

                                        ' Parameters whose names do not start with "@" are also
                                        ' turned into a "name operator value" condition. "@" names
                                        ' are passed only as parameters.
                                        If Strings.Left(sParaName, 1) <> "@" Then
                                            If CStr(PS.Value) <> "" Then
                                                Dim sType As String = EasyFC.GetMark(PS.DataType)
                                                ' The operator text comes from GetOperater, and the
                                                ' value is wrapped in the mark for its data type.
                                                ' Conditions are joined with " And ".
                                                sInitParaStr2 = sInitParaStr2 & IIf(sInitParaStr2 <> "", " And ", "") & sParaName & GetOperater(PS.Operator) & sType & PS.Value & sType
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        ' The combined conditions reach the report only if it defines an
                        ' @CustomFilter parameter.
                        If RelParas.IndexOf("@CustomFilter") >= 0 Then
                            RelParas("@CustomFilter").Value = sInitParaStr2
                        End If
                    End If
                End If
                ' The first trailing filter string is expanded against the editor and also counts
                ' towards choosing the parameterised call.
                If InitParaStr <> "" Then
                    InitParaStr = SetRelReportInitFilter(InitParaStr, BasicDataEditor)
                    sInitParaStr = sInitParaStr & InitParaStr
                End If

                If InitParaStr2 <> "" Then
                    InitParaStr2 = SetRelReportInitFilter(InitParaStr2, BasicDataEditor)
                End If
                ' If no parameter value or filter was produced, the report opens with its default
                ' behaviour instead of pre-filled parameters.
                If sInitParaStr <> "" Then
                    EasyReport.ShowReport(RelRepID, Easy.Win.EasyReport.FormShowConstants.vbModal, Easy.Win.EasyReport.RetrieveAfterOpenEnum.roMainDetail, Nothing, Nothing, InitParaStr, InitParaStr2, RelParas)
                Else
                    ' This call passes neither RelParas nor the filter strings.
                    EasyReport.ShowReport(RelRepID, Easy.Win.EasyReport.FormShowConstants.vbModal)
                End If
            ' Opens a bill list. Field 1 is the list, field 2 the title, field 3 the filter and
            ' field 4 the refresh flag.
            Case 11
                St = EasyFC.GetSubString(DefinedText, vbTab, 2)
                ' An empty title defaults to "列表"; any other title is expanded like the filters.
                If St = "" Then St = "列表" Else St = EasyWhere.SetSysPara(SetRelReportInitFilter(St, BasicDataEditor))
                InitParaStr = EasyFC.GetSubString(DefinedText, vbTab, 3)
                If InitParaStr <> "" Then
                    InitParaStr = EasyWhere.SetSysPara(SetRelReportInitFilter(InitParaStr, BasicDataEditor))
                End If
                ' The list opens directly with its filter applied, skipping the filter dialog.
                MiriBex.BillList(EasyFC.GetSubString(DefinedText, vbTab, 1), InitParaStr, St, Easy.Win.MiriBex.RetrieveAfterOpenEnum.NotShowFilterDialog)
                If EasyFC.GetSubString(DefinedText, vbTab, 4) = "1" Then
                    BasicDataEditor.Save()
                    BasicDataEditor.RefreshData()
                End If
            ' Opens a custom data list. Field 1 is the list, field 2 the title, fields 3 and 4 are
            ' filters and field 5 is the refresh flag.
            Case 12
                St = EasyFC.GetSubString(DefinedText, vbTab, 2)
                ' Unlike class 11, an empty title becomes Nothing here, leaving the default to
                ' CustomDataList.
                If St = "" Then St = Nothing Else St = EasyWhere.SetSysPara(SetRelReportInitFilter(St, BasicDataEditor))
                InitParaStr2 = EasyFC.GetSubString(DefinedText, vbTab, 3)
                If InitParaStr2 <> "" Then
                    InitParaStr2 = EasyWhere.SetSysPara(SetRelReportInitFilter(InitParaStr2, BasicDataEditor))
                End If
                InitParaStr = EasyFC.GetSubString(DefinedText, vbTab, 4)
                If InitParaStr <> "" Then
                    InitParaStr = EasyWhere.SetSysPara(SetRelReportInitFilter(InitParaStr, BasicDataEditor))
                End If
                ' The filter from field 3 is passed before the one from field 4, the reverse of
                ' the order they were read.
                MiriBex.CustomDataList(EasyFC.GetSubString(DefinedText, vbTab, 1), InitParaStr2, InitParaStr, St, Easy.Win.MiriBex.RetrieveAfterOpenEnum.NotShowFilterDialog)
                If EasyFC.GetSubString(DefinedText, vbTab, 5) = "1" Then
                    BasicDataEditor.Save()
                    BasicDataEditor.RefreshData()
                End If
            ' Shows related data for the current record in a separate form, reusing a window that
            ' is still open.
            Case 16
                ' Command.UserData caches the form opened last time. A new one is opened only when
                ' there is no command, no cached form, or the cached form is disposed.
                If Command Is Nothing OrElse Command.UserData Is Nothing OrElse Command.UserData.IsDisposed Then
                    ' Field 1 = "0" queries bill-type relations; any other value, including empty,
                    ' queries basic-data relations.
                    QueryType = IIf(EasyFC.GetSubString(DefinedText, vbTab, 1) = "0", Easy.Win.EasyWhere.QueryTypeEnum.BillBase, Easy.Win.EasyWhere.QueryTypeEnum.Basic)
                    RelItemClassID = EasyFC.GetSubString(DefinedText, vbTab, 2)
                    If RelItemClassID = "" Then RelItemClassID = ItemClassID
                    FieldName = EasyFC.GetSubString(DefinedText, vbTab, 3)
                    If FieldName = "" Then FieldName = "FID"
                    ' The value of the key field (FID by default) identifies the record. The
                    ' editor itself is passed only when the key is FID.
                    Frm = EasyReport.ShowRelationData(QueryType, RelItemClassID, BasicDataEditor(FieldName), BasicDataEditor.Form, IIf(FieldName = "FID", BasicDataEditor, Nothing), FieldName)
                    ' Caching the form on the command lets the next click skip reopening while it
                    ' is still open.
                    If Not Command Is Nothing Then Command.UserData = Frm
                End If
            ' Starts an external program: field 1 is its path and field 2 its arguments.
            Case 13
                TEEPPath = EasyFC.GetSubString(DefinedText, vbTab, 1)
                ' A missing file makes the command do nothing, with no message.
                If File.Exists(TEEPPath) Then
                    TEEPFunctionName = EasyFC.GetSubString(DefinedText, vbTab, 2)
                    ' Process.Start launches the program with the arguments after system parameter
                    ' substitution. The program runs independently and is not waited for.
                    System.Diagnostics.Process.Start(TEEPPath, EasyWhere.SetSysPara(TEEPFunctionName))
                End If
        End Select
    End Sub
End Module
