Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyReport
Imports System.IO
Imports System.Windows.Forms
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid

Partial Module ModBase

    ''' <summary>
    ''' Runs a configurable command for a manager grid. The command's Tab-separated definition is
    ''' loaded from t_ItemCommand by class and command name, and CommandClass decides how its fields
    ''' are read. GetSubString numbers the fields from 1. Most values come from the grid's current
    ''' row, and several kinds refresh the grid afterwards when a flag field is "1".
    ''' </summary>
    Public Sub DoManagerFormCommandClass(ByVal ClassID As String, ByVal Grid As EasyGrid, ByVal Command As C1Command, ByVal CommandName As String, ByVal CommandClass As System.Int16)
        ' CommandClass 0 means no action; the method returns before any database read.
        If CommandClass = 0 Then
            Exit Sub
        End If

        ' Only definitions with FForm 0 are read. Every field used below comes from this one
        ' string.
        Dim strCommand As String = CnnMain.GetSingleValue("Select FCommandDefined from t_ItemCommand Where FItemClassID='" & Replace(ClassID, "'", "''") & "' And FCommandName='" & Replace(CommandName, "'", "''") & "' And FForm=0") '取得定义

        ' This column counter is shared by the grid-to-DataTable copy in kind 2.
        Dim intControlIndex As Integer

        ' The kinds handled are 1, 2, 3, 4, 6, 7, 8, 11, 12, 13 and 16; any other value does
        ' nothing.
        Select Case CommandClass
                Case 1
                    '单据
                    Dim strTemplateID As String
                    ' Kind 1 opens an existing bill. Field 1 is the template ID; field 2 is a grid
                    ' column holding the template ID when field 1 is empty; field 3 is the grid
                    ' column with the bill ID. Field 5 is a filter, field 6 holds initial field
                    ' values, and field 8 set to "1" selects edit mode instead of browse.
                    strTemplateID = GetSubString(strCommand, Chr(9), 1) '单据模板ID
                    If strTemplateID = "" Then
                        '从表取得
                        Dim strControlName As String
                        strControlName = GetSubString(strCommand, Chr(9), 2)
                        If strControlName <> "" Then
                            If Grid.Cols.IndexOf(strControlName) >= 0 Then
                                ' Grid.Item with the row omitted reads the current row.
                                strTemplateID = Grid.Item(, strControlName)
                            End If
                        End If
                    End If
                    ' If neither source gives a template ID, or the bill-ID column does not exist,
                    ' the command ends silently.
                    If strTemplateID <> "" Then
                        Dim lngInstanceID As Integer
                        Dim strControlName As String
                        strControlName = GetSubString(strCommand, Chr(9), 3)
                        If strControlName <> "" Then
                            If Grid.Cols.IndexOf(strControlName) >= 0 Then
                                lngInstanceID = Grid.Item(, strControlName)
                                ' A bill ID of 0 or less means the current row has no linked bill.
                                If lngInstanceID > 0 Then
                                    Dim strWhere As String = GetSubString(strCommand, Chr(9), 5)

                                    If strWhere <> "" Then
                                        ' The text is resolved first against the grid by
                                        ' SetRelReportInitFilter and then by EasyWhere.SetSysPara.
                                        ' Most configurable texts below go through the same two
                                        ' steps in this order.
                                        strWhere = EasyWhere.SetSysPara(SetRelReportInitFilter(strWhere, Grid))
                                    End If
                                    Dim strInitFieldValues As String = GetSubString(strCommand, Chr(9), 6)

                                    If strInitFieldValues <> "" Then
                                        strInitFieldValues = EasyWhere.SetSysPara(SetRelReportInitFilter(strInitFieldValues, Grid))
                                    End If
                                    ' The bill opens modally, so the method waits here until it
                                    ' closes.
                                    MiriBex.ShowBill(strTemplateID, Easy.Win.MiriBex.FormShowConstants.vbModal, IIf(GetSubString(strCommand, Chr(9), 8) = "1", Easy.Win.MiriBex.OperateModeEnum.Edit, Easy.Win.MiriBex.OperateModeEnum.Brow), lngInstanceID, , strWhere, strInitFieldValues)
                                Else
                                    MsgBox("没有关联信息！", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "提示")
                                End If
                            End If
                        End If
                    End If
                Case 2
                    '单据模板新增
                    Dim strTemplateID As String
                    ' Kind 2 adds a bill from a template, pre-filled from the grid. Field 1 is the
                    ' template ID and field 2 the pair count N. N pairs of target field and grid
                    ' column follow at fields 3 and 4, 5 and 6, and so on. After them come field
                    ' 2N+3 (check flag), 2N+4 (refresh flag), 2N+5 (initial values) and 2N+6
                    ' (value list); with N=2 these are fields 7, 8, 9 and 10.
                    strTemplateID = GetSubString(strCommand, Chr(9), 1) '单据模板ID
                    If strTemplateID <> "" Then
                        Dim intCheckFieldPairCount As Short
                        intCheckFieldPairCount = GetSubString(strCommand, Chr(9), 2)

                        Dim objInitParas As New InitParas
                        Dim isCheckFieldPairExist As Boolean
                        Dim strTableName As String
                    Dim strCheckField As String
                    Dim strWhere As String
                    Dim strInitFieldValues As String
                    Dim strValueList As String

                    ' When the check flag is "1", an existing bill that matches the single-value
                    ' pairs is opened instead of adding a new one.
                    isCheckFieldPairExist = (GetSubString(strCommand, Chr(9), intCheckFieldPairCount * 2 + 3) = "1")

                    If isCheckFieldPairExist Then
                        ' The table searched for such a bill is the template's FUpdateTableName.
                        strTableName = CnnMain.GetSingleValue("Select FUpdateTableName from t_m_form Where FTemplateID='" & Replace(strTemplateID, "'", "''") & "'")
                    End If

                    Dim intCheckFieldIndex As Integer

                    ' intCheckFieldIndex runs 1, 3, 5 and so on, so field index+2 is the target
                    ' field name and field index+3 is the grid column.
                    For intCheckFieldIndex = 1 To intCheckFieldPairCount * 2 Step 2
                            Dim strControlName As String
                            Dim vntControlValue As Object
                            strControlName = GetSubString(strCommand, Chr(9), intCheckFieldIndex + 3)
                            Dim t As InitParaType
                            ' An empty column name, or "grid" in any case, passes rows rather than
                            ' one value: a DataTable with one column per grid column, each named
                            ' by the grid column's FieldName.
                            If strControlName = "" OrElse LCase(strControlName) = "grid" Then
                                '多行情况
                                vntControlValue = New DataTable
                                For intControlIndex = 0 To Grid.Cols.Count - 1
                                    CType(vntControlValue, DataTable).Columns.Add(Grid.Cols(intControlIndex).FieldName)
                                Next

                                Dim intRowIndex As Integer
                                ' In ListBox selection mode every selected row is copied; in other
                                ' modes only the current row is copied.
                                If Grid.SelectionMode = SelectionModeEnum.ListBox Then
                                    For intRowIndex = 0 To Grid.Rows.Count - 1
                                        If Grid.Rows(intRowIndex).Selected Then
                                            Dim vntNewRow As DataRow
                                            vntNewRow = CType(vntControlValue, DataTable).NewRow
                                            For intControlIndex = 0 To Grid.Cols.Count - 1
                                                vntNewRow(intControlIndex) = Grid.Item(intRowIndex, intControlIndex)
                                            Next
                                            CType(vntControlValue, DataTable).Rows.Add(vntNewRow)
                                        End If
                                    Next
                                Else
                                    '定点选择时，只选择当前行
                                    Dim vntNewRow As DataRow
                                    vntNewRow = CType(vntControlValue, DataTable).NewRow
                                    For intControlIndex = 0 To Grid.Cols.Count - 1
                                        vntNewRow(intControlIndex) = Grid.Item(, intControlIndex)
                                    Next
                                    CType(vntControlValue, DataTable).Rows.Add(vntNewRow)
                                End If
                                t = InitParaType.Grid
                            Else
                                '单行情况
                                If Grid.Rows.Count > 0 Then
                                    ' A single value comes from the current row. An empty grid
                                    ' ends the command with a message before anything opens.
                                    vntControlValue = Grid.Item(, strControlName)
                                Else
                                    MsgBox("没有关联信息！", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "提示")
                                    Exit Sub
                                End If

                                t = InitParaType.BaseField
                            End If
                            ' Each pair becomes an InitPara holding the target field name, the
                            ' value and the kind, collected for the new bill.
                            Dim objInitPara As New InitPara(GetSubString(strCommand, Chr(9), intCheckFieldIndex + 2), vntControlValue, t)

                            objInitParas.Add(objInitPara)

                            ' Only single-value pairs build the existence check; grid-valued pairs
                            ' are left out of it.
                            If isCheckFieldPairExist AndAlso t = InitParaType.BaseField Then
                                '判断要检查的字段
                                '只支持单行检查
                                Dim strCheckFieldName As String
                                strCheckFieldName = GetSubString(strCommand, Chr(9), intCheckFieldIndex + 2)
                                ' The field's FDataType from t_m_ctl_base is passed to GetMark,
                                ' and the result is placed on both sides of the value.
                                strCheckField = CnnMain.GetSingleValue("Select FDataType from t_m_ctl_base Where FTemplateID='" & Replace(strTemplateID, "'", "''") & "' And FFieldName='" & Replace(strCheckFieldName, "'", "''") & "'")

                                strCheckField = GetMark(strCheckField)
                                ' For table T, field FCode, mark ' and value A'1, the term is
                                ' T.FCode='A''1'. It is joined to earlier terms with And.
                                strWhere &= IIf(strWhere <> "", " And ", "") & strTableName & "." & strCheckFieldName & "=" & strCheckField & Replace(vntControlValue & "", "'", "''") & strCheckField
                            End If
                        Next intCheckFieldIndex

                        ' The initial values and the value list are resolved against the grid and
                        ' the system parameters, just as the texts of kind 1 are.
                        strInitFieldValues = GetSubString(strCommand, Chr(9), intCheckFieldPairCount * 2 + 5)
                        If strInitFieldValues <> "" Then
                            strInitFieldValues = EasyWhere.SetSysPara(SetRelReportInitFilter(strInitFieldValues, Grid))
                        End If
                        strValueList = GetSubString(strCommand, Chr(9), intCheckFieldPairCount * 2 + 6)

                        If strValueList <> "" Then
                            strValueList = EasyWhere.SetSysPara(SetRelReportInitFilter(strValueList, Grid))
                        End If

                        If isCheckFieldPairExist AndAlso strWhere <> "" Then
                            '检查是否已经有新增的单据
                            '首先查单据表
                            Dim lngInstanceID As Integer
                            ' The first FBillID that matches every check term is taken; a result
                            ' above 0 means the bill already exists.
                            lngInstanceID = CnnAccount.GetSingleValue("Select top 1 FBillID from " & strTableName & IIf(strWhere <> "", " Where " & strWhere, ""))
                            ' An existing bill opens in browse mode without the InitParas;
                            ' otherwise a new bill opens in add mode with them.
                            If lngInstanceID > 0 Then
                                '如果单据已经存在则以浏览方式打开
                                MiriBex.ShowBill(strTemplateID, Easy.Win.MiriBex.FormShowConstants.vbModal, Easy.Win.MiriBex.OperateModeEnum.Brow, lngInstanceID, , strInitFieldValues, strValueList)
                            Else
                                MiriBex.ShowBill(strTemplateID, Easy.Win.MiriBex.FormShowConstants.vbModal, Easy.Win.MiriBex.OperateModeEnum.Add, 0, , strInitFieldValues, strValueList, objInitParas)
                            End If
                        Else
                            ' Without the check flag, or when no single-value pair produced a
                            ' term, this branch adds a new bill.
                            MiriBex.ShowBill(strTemplateID, Easy.Win.MiriBex.FormShowConstants.vbModal, Easy.Win.MiriBex.OperateModeEnum.Add, 0, , strInitFieldValues, strValueList, objInitParas)
                        End If

                        ' The refresh runs after the modal bill closes, when field 2N+4 is "1".
                        If GetSubString(strCommand, Chr(9), intCheckFieldPairCount * 2 + 4) = "1" Then
                            '刷新
                            Grid.RefreshData()
                        End If
                    End If
                Case 3
                    Dim strClassID As String
                    ' Kind 3 shows or edits a record of a basic-data class. Field 1 is the class
                    ' ID; field 2 is a grid column holding the class ID when field 1 is empty;
                    ' field 3 is the grid column with the record ID. Field 4 is a form name, field
                    ' 5 set to "1" asks for the show path, field 6 is a numeric flag passed to
                    ' BasicItemShow, and field 8 is the refresh flag.
                    strClassID = GetSubString(strCommand, Chr(9), 1) '基础资料ID
                    If strClassID = "" Then
                        '从表取得
                        Dim strControlName As String
                        strControlName = GetSubString(strCommand, Chr(9), 2)
                        If strControlName <> "" Then
                            If Grid.Cols.IndexOf(strControlName) >= 0 Then
                                strClassID = Grid.Item(, strControlName)
                            End If
                        End If
                    End If
                    If strClassID <> "" Then
                        Dim lngInstanceID As Integer
                        Dim strControlName As String
                        strControlName = GetSubString(strCommand, Chr(9), 3)
                        If strControlName <> "" Then
                            If Grid.Cols.IndexOf(strControlName) >= 0 Then
                                lngInstanceID = Grid.Item(, strControlName)
                                If lngInstanceID > 0 Then
                                    Dim strForm As String = GetSubString(strCommand, Chr(9), 4)
                                    ' A form name, or field 5 set to "1", opens BasicItemShow;
                                    ' otherwise the record opens in BasicItemEdit.
                                    If strForm <> "" OrElse GetSubString(strCommand, Chr(9), 5) = "1" Then
                                        ' Val of field 6 is compared with 1, so only a numeric 1
                                        ' passes True; an empty field gives 0 and therefore False.
                                        BasicItemShow(strClassID, lngInstanceID, strForm, CDbl(Val(GetSubString(strCommand, Chr(9), 6))) = 1, FormShowConstants.vbModal, Nothing, Nothing, FormBorderStyle.Sizable)
                                    Else
                                        BasicItemEdit(strClassID, lngInstanceID, Nothing, True, True)
                                    End If
                                    ' The refresh runs whichever of the two paths was taken.
                                    If GetSubString(strCommand, Chr(9), 8) = "1" Then
                                        Grid.RefreshData()
                                    End If
                                Else
                                    MsgBox("没有关联信息！", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "提示")
                                End If
                            End If
                        End If
                    End If
                Case 4
                    '基础信息模板新增
                    Dim strTemplateID As String
                    ' Kind 4 is the basic-data counterpart of kind 2 and uses the same field
                    ' layout. Field 1 is used as the item class ID for BasicItemAdd and
                    ' BasicItemEdit, and every pair reads a single value from the current row.
                    strTemplateID = GetSubString(strCommand, Chr(9), 1) '单据模板ID
                    If strTemplateID <> "" Then
                        Dim intCheckFieldPairCount As Short
                        intCheckFieldPairCount = GetSubString(strCommand, Chr(9), 2)

                        Dim objInitParas As New InitParas
                        Dim vntValue As Object
                        Dim isCheckFieldPairExist As Boolean
                        Dim strTableName As String
                        Dim strWhere As String
                        Dim strCheckField As String
                        Dim strControlName As String
                        Dim intCheckFieldIndex As Integer
                        isCheckFieldPairExist = (GetSubString(strCommand, Chr(9), intCheckFieldPairCount * 2 + 3) = "1")
                        If isCheckFieldPairExist Then
                            ' The table checked is the class table of the t_ItemClass row whose
                            ' FTemplateID matches.
                            strTableName = CnnMain.GetSingleValue("Select FSQLTableName from t_ItemClass Where FTemplateID='" & Replace(strTemplateID, "'", "''") & "'")
                        End If
                        For intCheckFieldIndex = 1 To intCheckFieldPairCount * 2 Step 2
                            strControlName = GetSubString(strCommand, Chr(9), intCheckFieldIndex + 3)
                            ' An empty grid ends the command with a message before any form opens.
                            If Grid.Rows.Count > 0 Then
                                vntValue = Grid.Item(, strControlName)
                            Else
                                MsgBox("没有关联信息！", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "提示")
                                Exit Sub
                            End If
                            Dim objInitPara As New InitPara(GetSubString(strCommand, Chr(9), intCheckFieldIndex + 2), vntValue)

                            objInitParas.Add(objInitPara)
                            If isCheckFieldPairExist Then
                                strControlName = GetSubString(strCommand, Chr(9), intCheckFieldIndex + 2)
                                ' Values are quoted as text here, whatever the column's type.
                                strCheckField = "'"
                                ' Terms after the first pair are joined with And, for example
                                ' T.FCode='A' And T.FType='B'.
                                strWhere &= IIf(intCheckFieldIndex > 1, " And ", "") & strTableName & "." & strControlName & "=" & strCheckField & Replace(vntValue & "", "'", "''") & strCheckField
                            End If
                        Next intCheckFieldIndex
                        If isCheckFieldPairExist Then
                            '检查是否已经有新增的单据
                            '首先查单据表
                            Dim lngInstanceID As Integer
                            ' The first FID matching every term is taken. Above 0 the record
                            ' exists and opens for editing; otherwise a new record is added with
                            ' the InitParas.
                            lngInstanceID = CnnAccount.GetSingleValue("Select top 1 FID from " & strTableName & IIf(strWhere <> "", " Where " & strWhere, ""))
                            If lngInstanceID > 0 Then
                                '如果存在则以编辑方式打开，编辑数据时自动查看是否有流程在进行
                                BasicItemEdit(strTemplateID, lngInstanceID, Nothing, False, True)
                            Else
                                BasicItemAdd(strTemplateID, 0, Nothing, True, objInitParas)
                            End If
                        Else
                            BasicItemAdd(strTemplateID, 0, Nothing, True, objInitParas)
                        End If

                        ' The refresh flag sits at field 2N+4, as in kind 2.
                        If GetSubString(strCommand, Chr(9), intCheckFieldPairCount * 2 + 4) = "1" Then
                            '刷新
                            Grid.RefreshData()
                        End If
                    End If

                Case 6
                    '单据标志管理
                    Dim strFlagMessage As String

                    ' Kind 6 sets a management flag, with the caption taken from the command's
                    ' FCommandText. Field 1 is a confirm flag; fields 2 to 5 are the flag, user,
                    ' date and comment columns; field 6 is the batch flag; field 7 is a template
                    ' ID for a comment form. Any column left empty is omitted from the update.
                    strFlagMessage = CnnMain.GetSingleValue("Select FCommandText from t_ItemCommand Where FItemClassID='" & Replace(ClassID, "'", "''") & "' And FCommandName='" & Replace(CommandName, "'", "''") & "'")

                    If GetSubString(strCommand, Chr(9), 1) = "1" Then
                        ' Confirmation is asked only when field 1 is "1"; answering No ends the
                        ' command.
                        If MsgBox("确定进行【" & strFlagMessage & "】操作？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "提示") = MsgBoxResult.No Then Exit Sub
                    End If
                    Dim strFlagField As String
                    Dim strFlagUserField As String
                    Dim strFlagDateField As String
                    Dim strFlagCommentField As String
                    Dim strUpdateTemplateID As String = GetSubString(strCommand, Chr(9), 7)
                    Dim strUpdateTableName As String
                    Dim strCondition As String
                    Dim frmFlagSet As frmSetFlag '用于标记时是否自动添加修改备注标记信息

                    strFlagField = GetSubString(strCommand, Chr(9), 2)
                    strFlagUserField = GetSubString(strCommand, Chr(9), 3)
                    strFlagDateField = GetSubString(strCommand, Chr(9), 4)
                    strFlagCommentField = GetSubString(strCommand, Chr(9), 5)

                    strCondition = ""

                    ' With a template, the frmSetFlag form is sized from the template's t_m_form
                    ' row and bound to the current row's FID. Any close other than OK ends the
                    ' command before anything is written.
                    If strUpdateTemplateID <> "" Then
                        frmFlagSet = New frmSetFlag
                        Dim drForm As DataRow = CnnMain.GetSingleRow("Select FWidth,FHeight from t_m_form Where FTemplateID='" & Replace(strUpdateTemplateID, "'", "''") & "'")

                        frmFlagSet.Width = drForm.Item("FWidth")
                        frmFlagSet.Height = drForm.Item("FHeight")
                        frmFlagSet.Text = strFlagMessage '修改窗体标题
                        frmFlagSet.TemplateID = strUpdateTemplateID '设置模板ID
                        frmFlagSet.KeyFieldName = "FID" '设置单据ID所在field
                        frmFlagSet.KeyValue = Grid.Item(Grid.Row, "FID") '设置单据实例ID
                        frmFlagSet.FlagCommentSaveField = strFlagCommentField

                        If frmFlagSet.ShowDialog() <> DialogResult.OK Then
                            frmFlagSet.Dispose()
                            frmFlagSet = Nothing
                            Exit Sub
                        End If
                    End If

                    ' The update targets the class table of ClassID.
                    strUpdateTableName = CnnMain.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & Replace(ClassID, "'", "''") & "'")

                    ' The SET list is built piece by piece. With flag column FFlag, user column
                    ' FUser and no date or comment column, it becomes FFlag=1,FUser='<login real
                    ' name>'.
                    If strFlagField <> "" Then strCondition = strFlagField & "=1"

                    If strFlagUserField <> "" Then strCondition &= IIf(strCondition <> "", ",", "") & strFlagUserField & "='" & SQLEncode(EasyUser.GetLoginUserRealName) & "'"

                    ' The date is the database server's getdate().
                    If strFlagDateField <> "" Then strCondition &= IIf(strCondition <> "", ",", "") & strFlagDateField & "=getdate()"

                    If strFlagCommentField <> "" Then
                        Dim strTmp As String
                        ' Without a template, a small frmGetComment dialog asks for the comment,
                        ' labelled with the column's property name from t_ItemPropDesc; cancelling
                        ' it ends the command.
                        If strUpdateTemplateID = "" Then
                            '仅添加管理标记的备注信息
                            '显示一个备注输入
                            Dim frm As New frmGetComment

                            frm.Text = strFlagMessage
                            frm.Label1.Text = CnnMain.GetSingleValue("Select FName from t_ItemPropDesc Where FItemClassID='" & Replace(ClassID, "'", "''") & "' And FSQLColumnName='" & Replace(strFlagCommentField, "'", "''") & "'")

                            If frm.ShowDialog() = DialogResult.OK Then
                                strTmp = frm.TextBox1.Text
                                frm.Dispose()
                                frm = Nothing
                            Else
                                frm.Dispose()
                                frm = Nothing
                                Exit Sub
                            End If
                        Else
                            ' With a template, the comment is read from frmSetFlag, which is why
                            ' that form is disposed only after this point.
                            strTmp = frmFlagSet.txtComment.Text
                        End If
                        strCondition &= IIf(strCondition <> "", ",", "") & strFlagCommentField & "='" & SQLEncode(strTmp) & "'"
                    End If

                    If strUpdateTemplateID <> "" Then
                        frmFlagSet.Dispose()
                        frmFlagSet = Nothing
                    End If

                    ' Nothing is written when no column is configured.
                    If strCondition <> "" Then
                        strCondition = "Update " & strUpdateTableName & " set " & strCondition
                        ' Batch mode needs field 6 set to "1" and ListBox selection. Every
                        ' selected row is updated in its own transaction, so an error stops the
                        ' loop with the earlier rows already committed.
                        If GetSubString(strCommand, Chr(9), 6) = "1" AndAlso Grid.SelectionMode = SelectionModeEnum.ListBox Then
                            '批量处理
                            Dim intRowIndex As Integer
                            For intRowIndex = 0 To Grid.Rows.Count - 1
                                If Grid.Rows(intRowIndex).Selected Then
                                    CnnMain.BeginTrans()
                                    Try
                                        CnnMain.Execute(strCondition & " Where FID=" & Grid.Item(intRowIndex, "FID"))
                                        CnnMain.CommitTrans()
                                        ' After the commit, the row is reloaded from the database
                                        ' by table.FID so the grid shows the new flag values.
                                        Grid.RetrieveRow(intRowIndex, strUpdateTableName & ".FID", Grid.Item(intRowIndex, "FID"))
                                    Catch ex As Exception
                                        CnnMain.RollbackTrans()
                                        MsgBox(ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
                                        Exit For
                                    End Try
                                End If
                            Next intRowIndex
                        Else
                            ' Otherwise only the current row is updated.
                            strCondition &= " Where FID=" & Grid.Item(Grid.Row, "FID")
                            CnnMain.BeginTrans()
                            Try
                                CnnMain.Execute(strCondition)
                                CnnMain.CommitTrans()
                                Grid.RetrieveRow(Grid.Row, strUpdateTableName & ".FID", Grid.Item(Grid.Row, "FID"))
                            Catch ex As Exception
                                CnnMain.RollbackTrans()
                                MsgBox(ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
                            End Try
                        End If
                    End If
                Case 7
                    '单据标志取消管理
                    Dim strFlagMessage As String

                    ' Kind 7 undoes kind 6 using the same fields 1 to 6. The flag becomes 0, the
                    ' user and comment become empty strings, and the date becomes null; no comment
                    ' form is involved.
                    strFlagMessage = CnnMain.GetSingleValue("Select FCommandText from t_ItemCommand Where FItemClassID='" & Replace(ClassID, "'", "''") & "' And FCommandName='" & Replace(CommandName, "'", "''") & "'")

                    If GetSubString(strCommand, Chr(9), 1) = "1" Then
                        If MsgBox("确定进行【" & strFlagMessage & "】操作？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "提示") = MsgBoxResult.No Then Exit Sub
                    End If
                    Dim strFlagField As String
                    Dim strFlagUserField As String
                    Dim strFlagDateField As String
                    Dim strFlagCommentField As String
                    Dim strUpdateTableName As String
                    Dim strCondition As String

                    strFlagField = GetSubString(strCommand, Chr(9), 2)
                    strFlagUserField = GetSubString(strCommand, Chr(9), 3)
                    strFlagDateField = GetSubString(strCommand, Chr(9), 4)
                    strFlagCommentField = GetSubString(strCommand, Chr(9), 5)

                    strUpdateTableName = CnnMain.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & Replace(ClassID, "'", "''") & "'")

                    If strFlagField <> "" Then strCondition = strFlagField & "=0"

                    If strFlagUserField <> "" Then strCondition &= IIf(strCondition <> "", ",", "") & strFlagUserField & "=''"

                    If strFlagDateField <> "" Then strCondition &= IIf(strCondition <> "", ",", "") & strFlagDateField & "=null"

                    If strFlagCommentField <> "" Then strCondition &= IIf(strCondition <> "", ",", "") & strFlagCommentField & "=''"

                    If strCondition <> "" Then
                        strCondition = "Update " & strUpdateTableName & " set " & strCondition
                        ' Batch and single-row handling work as in kind 6, each row in its own
                        ' transaction.
                        If GetSubString(strCommand, Chr(9), 6) = "1" AndAlso Grid.SelectionMode = SelectionModeEnum.ListBox Then
                            '批量处理
                            Dim intRowIndex As Integer
                            For intRowIndex = 0 To Grid.Rows.Count - 1
                                If Grid.Rows(intRowIndex).Selected Then
                                    CnnMain.BeginTrans()
                                    Try
                                        CnnMain.Execute(strCondition & " Where FID=" & Grid.Item(intRowIndex, "FID"))
                                        CnnMain.CommitTrans()
                                        Grid.RetrieveRow(intRowIndex, strUpdateTableName & ".FID", Grid.Item(intRowIndex, "FID"))
                                    Catch ex As Exception
                                        CnnMain.RollbackTrans()
                                        MsgBox(ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
                                        Exit For
                                    End Try
                                End If
                            Next intRowIndex
                        Else
                            strCondition &= " Where FID=" & Grid.Item(Grid.Row, "FID")
                            CnnMain.BeginTrans()
                            Try
                                CnnMain.Execute(strCondition)
                                CnnMain.CommitTrans()
                                Grid.RetrieveRow(Grid.Row, strUpdateTableName & ".FID", Grid.Item(Grid.Row, "FID"))
                            Catch ex As Exception
                                CnnMain.RollbackTrans()
                                MsgBox(ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "提示")
                            End Try
                        End If
                    End If
                Case 8
                    '报表
                    Dim strReportID As String
                    Dim intQueryParaCount As Short
                    Dim vntValue As String
                    Dim strFilter As String
                    Dim strParaValues As String
                    Dim objParameters As ParameterCollection
                    ' Kind 8 opens a report. Field 1 is the report ID and field 2 the parameter
                    ' pair count N. N pairs of parameter name and value follow at fields 3 and 4,
                    ' 5 and 6, and so on. Field 2N+3 is a fixed filter and field 2N+4 the report
                    ' SQL; with N=1 the filter is field 5 and the SQL field 6.
                    strReportID = GetSubString(strCommand, Chr(9), 1) '实例ID
                    ' Val turns an empty count into 0, and with 0 the parameter block is skipped.
                    intQueryParaCount = Val(GetSubString(strCommand, Chr(9), 2)) '查询参数对数
                    strFilter = GetSubString(strCommand, Chr(9), intQueryParaCount * 2 + 3) '查询中固定的条件串
                    Dim strReportSQL As String = GetSubString(strCommand, Chr(9), intQueryParaCount * 2 + 4)
                    If intQueryParaCount > 0 Then
                        Dim intQueryParaIndex As Integer
                        Dim strQueryID As String
                        Dim strQueryParaName As String
                        Dim drPara As DataRow
                        Dim objPara As Parameter
                        Dim intType As Short
                        Dim strValueList As String
                        Dim intValueIndex As Integer
                        ' FReportStyle 0 is an ordinary report. Its own parameter definitions are
                        ' used when t_r_sql_para_field has rows for it with FQueryType 0;
                        ' otherwise those of its FFilterQueryID are used, with type 1. Any other
                        ' style takes the report's own parameters.
                        If CnnMain.GetSingleValue("Select FReportStyle from t_r_main Where FReportID='" & Replace(strReportID, "'", "''") & "'") = 0 Then
                            '普通报表
                            '查看定制的查询参数
                            If CnnMain.GetSingleValue("Select count(*) from t_r_sql_para_field where FQueryID='" & Replace(strReportID, "'", "''") & "' And FQueryType=0") > 0 Then
                                '使用设置的查询
                                strQueryID = strReportID
                                intType = 0
                            Else
                                '使用关联查询
                                strQueryID = Trim(CnnMain.GetSingleValue("Select FFilterQueryID from t_r_main Where FReportID='" & Replace(strReportID, "'", "''") & "'"))
                                intType = 1
                            End If

                            ' An empty filter query ID leaves objParameters as Nothing, and the
                            ' parameter loop is then skipped.
                            If strQueryID <> "" Then
                                objParameters = New ParameterCollection
                                EasyWhere.SetInitParameter(strQueryID, intType, objParameters)
                            End If
                        Else
                            '操作窗体
                            objParameters = New ParameterCollection
                            EasyWhere.SetInitParameter(strReportID, ParameterTypeEnum.Report, objParameters)

                            strQueryID = strReportID
                            intType = 0
                        End If
                        '设置查询
                        If Not objParameters Is Nothing Then
                            For intQueryParaIndex = 1 To intQueryParaCount * 2 Step 2
                                strQueryParaName = Trim(GetSubString(strCommand, Chr(9), intQueryParaIndex + 2)) '查询参数名
                                vntValue = Trim(GetSubString(strCommand, Chr(9), intQueryParaIndex + 3)) '查询参数值
                                ' Empty values, and names that are not in the collection, are
                                ' skipped.
                                If vntValue <> "" Then
                                    If objParameters.IndexOf(strQueryParaName) >= 0 Then
                                        objPara = objParameters.Item(strQueryParaName)

                                        ' The value text is resolved against the grid, then as a
                                        ' system variable for the parameter's data type.
                                        vntValue = EasyWhere.GetSysVariableValue(SetRelReportInitFilter(vntValue, Grid), , objPara.DataType)

                                        ' strParaValues only collects text. Whether it ends up
                                        ' empty decides below how the report opens.
                                        strParaValues &= vntValue

                                        ' If the parameter has no definition row, nothing further
                                        ' is set for it.
                                        drPara = CnnMain.GetSingleRow("Select FOperator,FSourceString,FFilterField,FSrcField,FDisplayField from t_r_sql_para_field Where FQueryID='" & Replace(strQueryID, "'", "''") & "' And FQueryType=" & intType & " And FParaName='" & Replace(strQueryParaName, "'", "''") & "'")

                                        If Not drPara Is Nothing Then
                                        Select Case objPara.DataType
                                            ' Data type 3 values that contain a space or a comma
                                            ' are read with CDate and reformatted. A midnight time
                                            ' is cut back to the 10-character yyyy-MM-dd date.
                                            Case 3
                                                If InStr(vntValue, " ") > 0 OrElse InStr(vntValue, ",") > 0 Then
                                                    '有时间部分
                                                    vntValue = Format(CDate(vntValue), "yyyy-MM-dd HH:mm:ss")
                                                    If Strings.Right(vntValue, 8) = "00:00:00" Then
                                                        vntValue = Strings.Left(vntValue, 10)
                                                    End If
                                                End If
                                        End Select
                                        ' With no source string, the text is used as the input,
                                        ' the value and the description alike.
                                        If Trim(drPara.Item("FSourceString")) = "" Then
                                            objPara.InputValue = vntValue
                                            objPara.Value = vntValue
                                            objPara.Descript = vntValue
                                        Else
                                            If UCase(Strings.Left(Trim(drPara.Item("FSourceString")), 5)) = "LIST:" Then
                                                ' A LIST: source whose first "|" item has two ";"
                                                ' parts is a static code list. The input is matched
                                                ' against each item's second part, and that item's
                                                ' first part becomes Value. For LIST:A;Alpha|B;Beta
                                                ' and input Beta, Value is B and the description
                                                ' stays Beta.
                                                If GetSubStringN(GetSubString(Mid(Trim(drPara.Item("FSourceString")), 6), "|", 1), ";") = 2 Then
                                                    '静态数据
                                                    objPara.InputValue = vntValue
                                                    objPara.Value = objPara.InputValue
                                                    objPara.Descript = objPara.InputValue
                                                    Dim strValueList1 As String = Mid(Trim(drPara.Item("FSourceString")), 6)
                                                    Dim intValueIndex1 As Integer
                                                    For intValueIndex1 = 1 To GetSubStringN(strValueList1, "|")
                                                        Dim strValue As String = GetSubString(strValueList1, "|", intValueIndex1)
                                                        If GetSubString(strValue, ";", 2) = objPara.InputValue Then
                                                            objPara.Value = GetSubString(strValue, ";", 1)
                                                            Exit For
                                                        End If
                                                    Next intValueIndex1
                                                Else
                                                    '枚举
                                                    '仅取值为字符串
                                                    objPara.InputValue = vntValue
                                                    objPara.Value = objPara.InputValue
                                                    objPara.Descript = objPara.InputValue
                                                End If
                                            Else
                                                Dim strSQL As String

                                                strSQL = drPara.Item("FSourceString")
                                                ' A query source is cut at its last " ORDER " so
                                                ' that it can be wrapped as a subquery; the text
                                                ' before that position is kept.
                                                If InStrRev(UCase(drPara.Item("FSourceString")), " ORDER ") <> 0 Then
                                                    strSQL = Strings.Left(drPara.Item("FSourceString"), InStrRev(UCase(drPara.Item("FSourceString")), " ORDER "))
                                                End If

                                                objPara.InputValue = vntValue
                                                ' An operator without 包括 means a single value. The
                                                ' wrapped query is filtered on FFilterField, Value
                                                ' is taken from FSrcField of the first row found,
                                                ' and the description is built from FDisplayField.
                                                If InStr(drPara.Item("FOperator"), "包括") = 0 Then
                                                    strSQL = "select a.* from (" & strSQL & ") a Where " & drPara.Item("FFilterField") & "='" & Replace(objPara.InputValue, "'", "''") & "'"

                                                    Dim drValue As DataRow = CnnMain.GetSingleRow(strSQL)
                                                    If Not drValue Is Nothing Then
                                                        objPara.Value = drValue.Item(drPara.Item("FSrcField"))
                                                        '根据字段列表取得显示值
                                                        Dim strDisplayFields() As String
                                                        ' FDisplayField is split on "+". Parts that name a
                                                        ' column are replaced by that column's value, and
                                                        ' other parts are kept as literal text. For
                                                        ' FNumber+/+FName with 001 and Box, the result is
                                                        ' 001/Box.
                                                        strDisplayFields = Split(drPara.Item("FDisplayField"), "+")

                                                        Dim strDescript As String
                                                        strDescript = ""
                                                        For intValueIndex = 0 To strDisplayFields.Length - 1
                                                            If Trim(strDisplayFields(intValueIndex)) <> "" AndAlso drValue.Table.Columns.IndexOf(strDisplayFields(intValueIndex)) >= 0 Then
                                                                strDescript &= drValue.Item(strDisplayFields(intValueIndex))
                                                            Else
                                                                strDescript &= strDisplayFields(intValueIndex)
                                                            End If
                                                        Next intValueIndex
                                                        objPara.Descript = strDescript
                                                    End If
                                                Else
                                                    '批量多值
                                                    For intValueIndex = 1 To GetSubStringN(objPara.InputValue, ",")
                                                        Dim strItemSQL As String = "select a.* from (" & strSQL & ") a Where " & drPara.Item("FFilterField") & "='" & Replace(GetSubString(objPara.InputValue, ",", intValueIndex), "'", "''") & "'"

                                                        Dim drValue As DataRow = CnnMain.GetSingleRow(strItemSQL)
                                                        If Not drValue Is Nothing Then
                                                            objPara.Value = objPara.Value & IIf(objPara.Value <> "", ",", "") & drValue.Item(drPara.Item("FSrcField"))
                                                            '根据字段列表取得显示值
                                                            Dim strDisplayFields() As String
                                                            strDisplayFields = Split(drPara.Item("FDisplayField"), "+")

                                                            Dim strDescript As String
                                                            strDescript = ""
                                                            For intValueIndex2 As Integer = 0 To strDisplayFields.Length - 1
                                                                If Trim(strDisplayFields(intValueIndex2)) <> "" AndAlso drValue.Table.Columns.IndexOf(strDisplayFields(intValueIndex2)) >= 0 Then
                                                                    strDescript &= drValue.Item(strDisplayFields(intValueIndex2))
                                                                Else
                                                                    strDescript &= strDisplayFields(intValueIndex2)
                                                                End If
                                                            Next intValueIndex2
                                                            objPara.Descript = objPara.Descript & IIf(objPara.Descript <> "", ",", "") & strDescript
                                                        End If
                                                    Next intValueIndex
                                                End If
                                            End If
                                        End If
                                        ' Parameters whose names do not start with @ and whose
                                        ' Value is not empty are also added to a condition list.
                                        ' Each entry is the name, the operator text from
                                        ' GetOperater, and the value wrapped in GetMark's mark,
                                        ' joined with And. With name FCode, operator = and mark ',
                                        ' value A gives FCode='A'.
                                        If Strings.Left(strQueryParaName, 1) <> "@" AndAlso objPara.Value <> "" Then
                                            '取得查询
                                            Dim strMark As String

                                            strMark = GetMark(objPara.DataType)
                                            strValueList &= IIf(strValueList <> "", " And ", "") & strQueryParaName & GetOperater(objPara.Operator) & strMark & Replace(objPara.Value & "", "'", "''") & strMark
                                        End If
                                        End If
                                    End If
                                End If
                            Next intQueryParaIndex
                            ' The collected conditions go to the @CustomFilter parameter when the
                            ' report has one.
                            If objParameters.IndexOf("@CustomFilter") >= 0 Then
                                objParameters("@CustomFilter").Value = strValueList
                            End If
                        End If
                    End If

                    '查询条件中可能需要增加文件路径的，所以需要替换
                    If strFilter <> "" Then
                        ' The fixed filter is resolved against the grid only, without SetSysPara,
                        ' and it also counts as a parameter value.
                        strFilter = SetRelReportInitFilter(strFilter, Grid)
                        strParaValues &= strFilter
                    End If

                    ' The report SQL is resolved against the grid only.
                    If strReportSQL <> "" Then strReportSQL = SetRelReportInitFilter(strReportSQL, Grid)

                    ' With any parameter value or fixed filter, the report opens with RetrieveBill
                    ' and receives the filter, the SQL and the parameters. Otherwise it opens
                    ' plainly; report SQL on its own does not change that.
                    If strParaValues <> "" Then
                        EasyReport.ShowReport(strReportID, Easy.Win.EasyReport.FormShowConstants.vbModal, Easy.Win.EasyReport.RetrieveAfterOpenEnum.RetrieveBill, , , strFilter, strReportSQL, objParameters)
                    Else
                        EasyReport.ShowReport(strReportID, Easy.Win.EasyReport.FormShowConstants.vbModal)
                    End If
                Case 11
                    '单据列表和流水
                    Dim strWhere As String
                    Dim strItemTypeWhere As String
                    ' Kind 11 opens a bill list. Field 1 is the list ID, field 2 a filter, field 3
                    ' an item-type filter and field 4 the refresh flag. An empty filter is
                    ' replaced by the literal 列表 before being passed on.
                    strWhere = GetSubString(strCommand, Chr(9), 2)
                    If strWhere = "" Then
                        strWhere = "列表"
                    Else
                        strWhere = EasyWhere.SetSysPara(SetRelReportInitFilter(strWhere, Grid))
                    End If

                    strItemTypeWhere = GetSubString(strCommand, Chr(9), 3)
                    If strItemTypeWhere <> "" Then
                        strItemTypeWhere = EasyWhere.SetSysPara(SetRelReportInitFilter(strItemTypeWhere, Grid))
                    End If
                    ' The list opens without its filter dialog.
                    MiriBex.BillList(GetSubString(strCommand, Chr(9), 1), strItemTypeWhere, strWhere, Easy.Win.MiriBex.RetrieveAfterOpenEnum.NotShowFilterDialog)

                    If GetSubString(strCommand, Chr(9), 4) = "1" Then
                        '刷新
                        Grid.RefreshData()
                    End If
                Case 12
                    '自定义
                    Dim strWhere As String
                    Dim strItemTypeWhere As String
                    Dim strBillTypeWhere As String

                    ' Kind 12 opens a custom data list. Field 1 is the list ID; field 2 is a
                    ' bill-type filter, passed as Nothing when empty; field 3 is an item-type
                    ' filter, field 4 a filter and field 5 the refresh flag.
                    strBillTypeWhere = GetSubString(strCommand, Chr(9), 2)
                    If strBillTypeWhere = "" Then
                        strBillTypeWhere = Nothing
                    Else
                        strBillTypeWhere = EasyWhere.SetSysPara(SetRelReportInitFilter(strBillTypeWhere, Grid))
                    End If

                    strItemTypeWhere = GetSubString(strCommand, Chr(9), 3)
                    If strItemTypeWhere <> "" Then
                        strItemTypeWhere = EasyWhere.SetSysPara(SetRelReportInitFilter(strItemTypeWhere, Grid))
                    End If

                    strWhere = GetSubString(strCommand, Chr(9), 4)
                    If strWhere <> "" Then
                        strWhere = EasyWhere.SetSysPara(SetRelReportInitFilter(strWhere, Grid))
                    End If

                    ' The call takes the item-type filter, then the filter, then the bill-type
                    ' filter, which differs from the field order.
                    MiriBex.CustomDataList(GetSubString(strCommand, Chr(9), 1), strItemTypeWhere, strWhere, strBillTypeWhere, Easy.Win.MiriBex.RetrieveAfterOpenEnum.NotShowFilterDialog)

                    If GetSubString(strCommand, Chr(9), 5) = "1" Then
                        '刷新
                        Grid.RefreshData()
                    End If
                Case 16
                    '管理关联数据
                    Dim intRelationType As Integer
                    Dim strClassID As String
                    Dim strKeyFieldName As String
                    ' Kind 16 shows related data. Field 1 set to "0" selects relation type 4, and
                    ' any other value selects 3. Field 2 is the class ID and defaults to ClassID.
                    ' Field 3 is the key column and defaults to FID; its current-row value is
                    ' passed.
                    intRelationType = IIf(GetSubString(strCommand, Chr(9), 1) = "0", 4, 3)

                    strClassID = GetSubString(strCommand, Chr(9), 2) '取得基础信息ID
                    If strClassID = "" Then
                        '取得组件的BaseClass
                        strClassID = ClassID
                    End If

                    strKeyFieldName = GetSubString(strCommand, Chr(9), 3)
                    If strKeyFieldName = "" Then
                        strKeyFieldName = "FID"
                    End If

                    ' The opened form is kept in the command's UserData. A new form is shown only
                    ' when none exists or the old one was disposed; otherwise the open form is
                    ' activated, so a second click brings it forward instead of opening another.
                    If CType(Command.UserData, Form) Is Nothing OrElse CType(Command.UserData, Form).IsDisposed Then
                        Command.UserData = EasyReport.ShowRelationData(intRelationType, strClassID, Grid.Item(, strKeyFieldName), Grid.ParentForm, Grid, strKeyFieldName)
                    Else
                        CType(Command.UserData, Form).Activate()
                    End If
                Case 13
                    '启动程序
                    Dim strApplicationFileName As String
                    Dim strArguments As String
                    ' Kind 13 starts a program, with field 1 as its path and field 2 as its
                    ' arguments; a path that is not an existing file does nothing.
                    strApplicationFileName = GetSubString(strCommand, Chr(9), 1)
                    If IO.File.Exists(strApplicationFileName) Then
                        strArguments = GetSubString(strCommand, Chr(9), 2)
                        ' The arguments pass through EasyWhere.SetSysPara but not through the grid
                        ' step used by the other kinds.
                        Diagnostics.Process.Start(strApplicationFileName, EasyWhere.SetSysPara(strArguments))
                    End If
            End Select

    End Sub

End Module
