Imports Easy.Win.EasyUser

''' <summary>
''' Imports the items of a basic data class (ItemClassID) from a sheet of an Excel file, as
''' frmDataImportAss does for auxiliary data: each sheet column is mapped to a property of the class
''' (the header names the property, or the user picks it), rows are appended (or replace the class's
''' data), an existing code is updated when overwriting is chosen, and after every imported item
''' the OnImportBasicDataItemComplete event is raised. frmDataImportModelBuilder makes an empty
''' sheet with the chosen properties as headers.
''' </summary>
Friend Class frmDataImport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set by the caller before the form is shown. Load finds the class by it, the group lookup
    ''' filters by it, and the model builder and the completion events receive it. If no t_ItemClass
    ''' row matches, Load returns before any other field is set.
    ''' </summary>
    Friend ItemClassID As String

    ''' <summary>
    ''' The class's own data table, read from t_ItemClass. Rows are inserted, updated, matched by
    ''' code and, when clearing, deleted here, in step with t_Item.
    ''' </summary>
    Private SQLTableName As String
    Private ClassName As String
    ''' <summary>
    ''' Chooses where CodeFormat comes from: 0 reads the FCode format of the class table from
    ''' t_DBKey, and any other value reads FGroupCodeRule.
    ''' </summary>
    Private DataStyle As Integer
    ''' <summary>
    ''' Passed to GetDBKey only when a new row brings no code of its own.
    ''' </summary>
    Private CodeFormat As String
    ''' <summary>
    ''' One row per importable property, in FIndex order. Its FName captions fill the mapping combo,
    ''' and a grid row's choice is matched back to its row by that caption.
    ''' </summary>
    Private Props As DataTable

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtImportFile As System.Windows.Forms.TextBox
    Friend WithEvents btnGetExcelFile As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbSheet As System.Windows.Forms.ComboBox
    Friend WithEvents rdoAppend As System.Windows.Forms.RadioButton
    Friend WithEvents rdoClear As System.Windows.Forms.RadioButton
    Friend WithEvents chkOverWrite As System.Windows.Forms.CheckBox
    Friend WithEvents EasyGrid1 As Easy.Win.EasyGrid
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents btnModel As System.Windows.Forms.Button
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtImportFile = New System.Windows.Forms.TextBox
        Me.btnGetExcelFile = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmbSheet = New System.Windows.Forms.ComboBox
        Me.rdoAppend = New System.Windows.Forms.RadioButton
        Me.rdoClear = New System.Windows.Forms.RadioButton
        Me.chkOverWrite = New System.Windows.Forms.CheckBox
        Me.EasyGrid1 = New Easy.Win.EasyGrid
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.btnModel = New System.Windows.Forms.Button
        Me.btnImport = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "导入文件:"
        Me.txtImportFile.Location = New System.Drawing.Point(83, 6)
        Me.txtImportFile.Name = "txtImportFile"
        Me.txtImportFile.ReadOnly = True
        Me.txtImportFile.Size = New System.Drawing.Size(422, 21)
        Me.btnGetExcelFile.Location = New System.Drawing.Point(511, 4)
        Me.btnGetExcelFile.Name = "btnGetExcelFile"
        Me.btnGetExcelFile.Size = New System.Drawing.Size(32, 23)
        Me.btnGetExcelFile.Text = "..."
        Me.rdoAppend.AutoSize = True
        Me.rdoAppend.Checked = True
        Me.rdoAppend.Location = New System.Drawing.Point(83, 37)
        Me.rdoAppend.Name = "rdoAppend"
        Me.rdoAppend.Text = "追加"
        Me.rdoClear.AutoSize = True
        Me.rdoClear.Location = New System.Drawing.Point(140, 37)
        Me.rdoClear.Name = "rdoClear"
        Me.rdoClear.Text = "清除已有数据"
        Me.chkOverWrite.AutoSize = True
        Me.chkOverWrite.Location = New System.Drawing.Point(240, 37)
        Me.chkOverWrite.Name = "chkOverWrite"
        Me.chkOverWrite.Text = "覆盖相同代码"
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(343, 37)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "工作表："
        Me.cmbSheet.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cmbSheet.Enabled = False
        Me.cmbSheet.Location = New System.Drawing.Point(402, 33)
        Me.cmbSheet.Name = "cmbSheet"
        Me.cmbSheet.Size = New System.Drawing.Size(103, 20)
        Me.EasyGrid1.AllowEditing = True
        Me.EasyGrid1.Location = New System.Drawing.Point(12, 66)
        Me.EasyGrid1.Name = "EasyGrid1"
        Me.EasyGrid1.Size = New System.Drawing.Size(531, 257)
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 329)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(531, 16)
        Me.btnModel.Location = New System.Drawing.Point(549, 37)
        Me.btnModel.Name = "btnModel"
        Me.btnModel.Size = New System.Drawing.Size(75, 23)
        Me.btnModel.Text = "导入模板"
        Me.btnImport.Location = New System.Drawing.Point(549, 66)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(75, 23)
        Me.btnImport.Text = "导入"
        Me.btnClose.DialogResult = DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(549, 114)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.Text = "关闭"
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(637, 353)
        Me.Controls.AddRange(New Control() {Me.Label1, Me.txtImportFile, Me.btnGetExcelFile, Me.rdoAppend, Me.rdoClear, Me.chkOverWrite, Me.Label3, Me.cmbSheet, Me.EasyGrid1, Me.ProgressBar1, Me.btnModel, Me.btnImport, Me.btnClose})
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Name = "frmDataImport"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    ''' <summary>
    ''' Props must be loaded before the combo list is built and before any sheet is chosen, because
    ''' the sheet handler matches headers against it.
    ''' </summary>
    Private Sub frmDataImport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        EasyUser.SetFormLanguage("Basic.frmDataImport", Me)
        Dim dr As DataRow = CnnMain.GetSingleRow("Select FName,FSQLTableName,FDataStyle,FGroupCodeRule from t_ItemClass Where FItemClassID='" & EasyFC.SQLEncode(ItemClassID) & "'")
        If dr Is Nothing Then Exit Sub
        ClassName = CStr(dr("FName"))
        SQLTableName = Trim(CStr(dr("FSQLTableName")))
        ' Appending "" before Val turns a null FDataStyle into 0, which selects the t_DBKey path.
        DataStyle = CInt(Val(dr("FDataStyle") & ""))
        ' Codes are made by the rule the item editor uses.
        If DataStyle = 0 Then
            CodeFormat = CnnMain.GetSingleValue("Select isnull(FFormat,'') From t_DBKey Where FTableName='" & EasyFC.SQLEncode(SQLTableName) & "' And FFieldName='FCode'") & ""
        Else
            ' Uses a segment of the group code rule as split at '>'.
            CodeFormat = EasyFC.GetSubString(dr("FGroupCodeRule") & "", ">", 1)
        End If
        ' Falls back to a two-place format when neither source gives one.
        If Trim(CodeFormat) = "" Then CodeFormat = "##"
        ' Keys and tree columns are made here; pictures and documents are not imported.
        Props = CnnMain.GetDataTable("Select FSQLColumnName,FName,FDataType,FSrcTable,FSrcField,FMustInput from t_ItemPropDesc Where FItemClassID='" & EasyFC.SQLEncode(ItemClassID) & "'" _
            & " And FSQLColumnName Not In ('FID','FNodeKey','FFullName','FCheck') And FDataType<>'图像' And FDataType<>'文档' Order by FIndex")
        ' Overwriting needs the right to change items, clearing the right to delete them.
        chkOverWrite.Enabled = EasyUser.CheckEnabledBasicClass(ItemClassID, Operate1Enum.Edit, False, False, 0)
        rdoClear.Enabled = EasyUser.CheckEnabledBasicClass(ItemClassID, Operate1Enum.Delete, False, False, 0)
        Me.Text = EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.String1", "数据导入") & "-[" & ClassName & "]"

        ' Each caption is prefixed with a bar, so properties A and B give "|A|B".
        Dim List As String = ""
        For Each p As DataRow In Props.Rows
            List = List & "|" & p("FName")
        Next
        ' The grid gets one row per sheet column, and the row index equals the sheet column index;
        ' MappedProp and btnImport_Click both rely on that.
        With EasyGrid1
            .Cols.Clear()
            With .Cols.Add()
                .Caption = "Excel列"
                .FieldName = "FSourceColumn"
                ' Only the target property is chosen by the user; the source header stays as read.
                .AllowEditing = False
            End With
            With .Cols.Add()
                .Caption = "对应属性"
                .FieldName = "FTargetColumn"
                .ComboList = List
            End With
        End With
    End Sub

    ''' <summary>
    ''' The book is opened here only to list sheet names and is disposed at once. Later handlers
    ''' reopen it by the path held in txtImportFile.
    ''' </summary>
    Private Sub btnGetExcelFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetExcelFile.Click
        Dim objFile As New OpenFileDialog
        objFile.Filter = "Excel文档(*.xls;*.xlsx)|*.xls;*.xlsx"
        If objFile.ShowDialog = DialogResult.OK Then
            txtImportFile.Text = objFile.FileName
            Dim book As New XlsBook(objFile.FileName)
            cmbSheet.Items.Clear()
            For i As Integer = 0 To book.SheetsCount - 1
                cmbSheet.Items.Add(book.SheetName(i))
            Next
            book.Dispose()
            ' Selecting the sheet builds the column mapping.
            cmbSheet.Enabled = True
            ' Setting SelectedIndex raises SelectedIndexChanged, which builds the mapping grid for
            ' the first sheet.
            If cmbSheet.Items.Count > 0 Then cmbSheet.SelectedIndex = 0
        End If
        objFile.Dispose()
    End Sub

    ''' <summary>
    ''' Rebuilds the mapping for the chosen sheet and discards any earlier choices, since the row
    ''' count is reset to 0. Sheet row 0 is read as the header row.
    ''' </summary>
    Private Sub cmbSheet_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSheet.SelectedIndexChanged
        Dim xlsBook As New XlsBook(txtImportFile.Text)
        With EasyGrid1
            ' Painting is suspended while rows are added and resumed after the loop.
            .Redraw = False
            .Rows.Count = 0
            For i As Integer = 0 To xlsBook.ColumnsCount(cmbSheet.SelectedIndex) - 1
                Dim Header As String = Trim(xlsBook.CellText(cmbSheet.SelectedIndex, 0, i) & "")
                Dim r As EasyGrid.RowCollection.Row = .Rows.Add()
                r("FSourceColumn", True) = Header
                ' A header that names a property (by its caption or its column) is mapped to it.
                For Each p As DataRow In Props.Rows
                    ' The caption comparison is case-sensitive and the column comparison is not,
                    ' so a header "fcode" maps to the property stored in FCode. The first matching
                    ' property in FIndex order wins.
                    If Header = CStr(p("FName")) OrElse LCase(Header) = LCase(CStr(p("FSQLColumnName"))) Then
                        r("FTargetColumn", True) = p("FName")
                        Exit For
                    End If
                Next
            Next
            .Redraw = True
        End With
        xlsBook.Dispose()
    End Sub

    ''' <summary>
    ''' The builder receives the same class and runs modally; nothing it does feeds back into this
    ''' form.
    ''' </summary>
    Private Sub btnModel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnModel.Click
        Dim frm As New frmDataImportModelBuilder
        frm.ItemClassID = ItemClassID
        frm.ShowDialog()
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' The property row a sheet column is mapped to, or Nothing.
    ''' </summary>
    Private Function MappedProp(ByVal Col As Integer) As DataRow
        ' Col is a grid row, which is the same as a sheet column. Because the match is by caption,
        ' two properties sharing a caption resolve to the first one in FIndex order.
        Dim Target As String = Trim(EasyGrid1.Item(Col, "FTargetColumn") & "")
        If Target = "" Then Return Nothing
        For Each p As DataRow In Props.Rows
            If CStr(p("FName")) = Target Then Return p
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the first sheet column mapped to the property stored in ColumnName, compared
    ''' case-insensitively, or -1 if none is mapped. For example, if the third sheet column maps to
    ''' the FCode property, the result is 2.
    ''' </summary>
    Private Function SheetColumnOf(ByVal ColumnName As String) As Integer
        For i As Integer = 0 To EasyGrid1.Rows.Count - 1
            Dim p As DataRow = MappedProp(i)
            If Not p Is Nothing AndAlso LCase(CStr(p("FSQLColumnName"))) = LCase(ColumnName) Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' The value a cell's text stands for, as the property's type needs it: a number, a date, 1 or
    ''' 0 for a flag, the key of a looked-up item (found by its code or its name), or the text.
    ''' </summary>
    Private Function CellValue(ByVal p As DataRow, ByVal Text As String) As Object
        ' The lookup branch is tried first and applies whatever the data type. FParentID is left
        ' out here because GroupID resolves it against groups.
        Dim SrcTable As String = Trim(p("FSrcTable") & "")
        If SrcTable <> "" AndAlso LCase(CStr(p("FSQLColumnName"))) <> "fparentid" Then
            ' An empty cell stores 0 without any lookup.
            If Text = "" Then Return 0
            ' When no source field is given, the looked-up item's FID is returned. The cell text
            ' is matched against both code and name.
            Dim SrcField As String = IIf(Trim(p("FSrcField") & "") = "", "FID", Trim(p("FSrcField") & ""))
            Return CnnMain.GetSingleValue("Select " & SrcField & " from " & SrcTable & " Where FCode='" & EasyFC.SQLEncode(Text) & "' Or FName='" & EasyFC.SQLEncode(Text) & "'")
        End If
        Select Case CStr(p("FDataType") & "")
            Case "整数", "实数", "货币"
                ' Val reads only the leading number, so "12.5kg" gives 12.5 and "abc" gives 0.
                Return Val(Text)
            Case "日期"
                ' Text that does not parse as a date is stored as NULL instead of failing the row.
                If IsDate(Text) Then Return CDate(Text)
                Return DBNull.Value
            Case "逻辑"
                ' Only these four spellings count as true; any other text, empty included, gives
                ' 0.
                Return IIf(Text = "1" OrElse Text = "是" OrElse LCase(Text) = "true" OrElse Text = "√", 1, 0)
        End Select
        ' Other types keep the cell text, which the caller has already trimmed.
        Return Text
    End Function

    ''' <summary>
    ''' The group a cell names (by code or name) for FParentID; 0 when none.
    ''' </summary>
    Private Function GroupID(ByVal p As DataRow, ByVal Text As String) As Integer
        If Text = "" Then Return 0
        Dim Table As String = Trim(p("FSrcTable") & "")
        Dim Filter As String = ""
        ' With no source table, or with t_ItemGroup, the search is limited to this class's groups.
        ' Any other source table is searched without a class filter.
        If Table = "" OrElse LCase(Table) = "t_itemgroup" Then
            Table = "t_ItemGroup"
            Filter = " And FItemClassID='" & EasyFC.SQLEncode(ItemClassID) & "'"
        End If
        ' A group that is not found yields "" and therefore 0, so the item is placed under no
        ' group.
        Return CInt(Val(CnnMain.GetSingleValue("Select FID from " & Table & " Where (FCode='" & EasyFC.SQLEncode(Text) & "' Or FName='" & EasyFC.SQLEncode(Text) & "')" & Filter) & ""))
    End Function

    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        If txtImportFile.Text = "" OrElse cmbSheet.SelectedIndex < 0 Then
            MsgBox(EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.Prompt1", "请先指定导入文件！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If
        ' Key column positions are resolved once, before the row loop, with -1 meaning unmapped.
        ' Only the name column is required; code and parent columns are optional.
        Dim iColName As Integer = SheetColumnOf("FName")
        Dim iColCode As Integer = SheetColumnOf("FCode")
        Dim iColParent As Integer = SheetColumnOf("FParentID")
        If iColName = -1 Then
            MsgBox(EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.Prompt4", "导入数据中缺少关键数据") & "[名称]！", MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If
        If rdoAppend.Checked Then
            If MsgBox(EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.Prompt2", "确定导入并追加数据？"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.No Then Exit Sub
        Else
            ' Every existing item must be deletable before anything is removed.
            For Each r As DataRow In CnnMain.GetDataTable("Select FID from " & SQLTableName).Rows
                ' Every existing item is checked before the confirmation and before the
                ' transaction opens. The first item that may not be deleted ends the import with
                ' nothing changed.
                If Not AllowDelete(SQLTableName, CInt(r("FID")), True) Then Exit Sub
            Next
            If MsgBox(EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.Prompt3", "确定导入并清除已有数据？"), MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.No Then Exit Sub
        End If

        Dim xlsBook As New XlsBook(txtImportFile.Text)
        Dim Sheet As Integer = cmbSheet.SelectedIndex
        Dim RowsCount As Integer = xlsBook.RowsCount(Sheet)
        Dim InsertedIDs As String = "", UpdatedIDs As String = "", FailRows As String = ""
        Dim iInsert, iUpdate, iFail As Integer
        Dim Completed As New List(Of Integer)
        ' A sheet holding only headers, or nothing at all, ends the import silently.
        If RowsCount <= 1 Then
            xlsBook.Dispose()
            Exit Sub
        End If
        ' The maximum equals the last data-row index, which the loop writes into Value.
        ProgressBar1.Maximum = RowsCount - 1
        ' Clearing and every row's insert or update share one transaction, so any exception also
        ' undoes the deletions.
        CnnMain.BeginTrans()
        Try
            If rdoClear.Checked Then
                CnnMain.Execute("Delete from " & SQLTableName)
                ' Only detail entries of this class are removed from t_Item. Group rows stay, so
                ' GroupID can still find parents.
                CnnMain.Execute("Delete from t_Item Where FItemClassID='" & EasyFC.SQLEncode(ItemClassID) & "' And FDetail=1")
            End If
            ' Row 0 holds the headers.
            For i As Integer = 1 To RowsCount - 1
                Dim Name As String = Trim(xlsBook.CellText(Sheet, i, iColName) & "")
                Dim Code As String = If(iColCode >= 0, Trim(xlsBook.CellText(Sheet, i, iColCode) & ""), "")
                ' The parent is resolved for every row, including rows that later fail.
                Dim ParentID As Integer = If(iColParent >= 0, GroupID(MappedProp(iColParent), Trim(xlsBook.CellText(Sheet, i, iColParent) & "")), 0)
                Dim ItemID As Integer = 0
                Dim Valid As Boolean = (Name <> "")
                If Valid AndAlso Code <> "" Then
                    ' Val of "" gives 0 when no row in the class table has this code.
                    ItemID = CInt(Val(CnnMain.GetSingleValue("Select FID from " & SQLTableName & " Where FCode='" & EasyFC.SQLEncode(Code) & "'") & ""))
                    ' An existing code is updated only when overwriting was chosen.
                    If ItemID > 0 AndAlso Not chkOverWrite.Checked Then Valid = False
                End If
                If Valid Then
                    Dim Names As New List(Of String), Paras As New List(Of SqlClient.SqlParameter)
                    ' Adds one parameter per mapped column except FCode and FParentID, which are
                    ' written separately. Parameters are named in the order added, so Names(n)
                    ' pairs with @pn. For example, mapping FName and FPrice gives @p0 and @p1.
                    For c As Integer = 0 To EasyGrid1.Rows.Count - 1
                        Dim p As DataRow = MappedProp(c)
                        If p Is Nothing Then Continue For
                        Dim Col As String = CStr(p("FSQLColumnName"))
                        If LCase(Col) = "fcode" OrElse LCase(Col) = "fparentid" Then Continue For
                        Names.Add(Col)
                        Paras.Add(New SqlClient.SqlParameter("@p" & Paras.Count, CellValue(p, Trim(xlsBook.CellText(Sheet, i, c) & ""))))
                    Next
                    If ItemID > 0 Then
                        Dim SetList As String = ""
                        For n As Integer = 0 To Names.Count - 1
                            SetList = SetList & "," & Names(n) & "=@p" & n
                        Next
                        ' FParentID is always written; when no parent column is mapped it is 0.
                        CnnMain.Execute("Update " & SQLTableName & " set FParentID=" & ParentID & SetList & " Where FID=" & ItemID, Paras.ToArray)
                        ' t_Item keeps the name, full name and parent in step with the class
                        ' table. The code is unchanged because it is what matched the row.
                        CnnMain.Execute("Update t_Item set FName=@Name,FFullName=@Name,FParentID=" & ParentID & " Where FID=" & ItemID, New SqlClient.SqlParameter() {New SqlClient.SqlParameter("@Name", Name)})
                        iUpdate += 1
                        UpdatedIDs = UpdatedIDs & IIf(UpdatedIDs = "", "", ",") & ItemID
                    Else
                        ' A new FID is drawn from t_Item's key and used for both inserts.
                        ItemID = CInt(Val(EasyUser.GetDBKey("t_Item", "FID", Easy.Win.EasyUser.DBKeyDataType.Numeric, "自动", "", "", False, True, Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "", "", "此代码已使用！")))
                        ' A code is generated by CodeFormat only when the row brings none.
                        If Code = "" Then Code = EasyUser.GetDBKey(SQLTableName, "FCode", Easy.Win.EasyUser.DBKeyDataType.[String], "自动", CodeFormat, "", False, True, Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "", "", "此代码已使用！")
                        ' Throwing rolls back the whole import, not just this row. The message
                        ' gives the 1-based sheet row.
                        If ItemID = 0 OrElse Code = "" Then Throw New Exception("无法生成内码或代码（第" & i + 1 & "行）")
                        Dim ValueList As String = ""
                        For n As Integer = 0 To Names.Count - 1
                            ValueList = ValueList & ",@p" & n
                        Next
                        Paras.Add(New SqlClient.SqlParameter("@Code", Code))
                        ' @Code is added after the @p parameters so their indexes do not shift.
                        ' With FName and FPrice mapped, FID 57 and no parent, the statement is
                        ' "Insert into T(FID,FCode,FParentID,FName,FPrice)
                        ' Values(57,@Code,0,@p0,@p1)".
                        CnnMain.Execute("Insert into " & SQLTableName & "(FID,FCode,FParentID" & IIf(Names.Count > 0, "," & String.Join(",", Names.ToArray), "") & ") Values(" & ItemID & ",@Code," & ParentID & ValueList & ")", Paras.ToArray)
                        CnnMain.Execute("Insert into t_Item(FItemClassID,FParentID,FID,FCode,FName,FFullName,FDetail,FDisabled) Values(@Class," & ParentID & "," & ItemID & ",@Code,@Name,@Name,1,0)", _
                            New SqlClient.SqlParameter() {New SqlClient.SqlParameter("@Class", ItemClassID), New SqlClient.SqlParameter("@Code", Code), New SqlClient.SqlParameter("@Name", Name)})
                        iInsert += 1
                        InsertedIDs = InsertedIDs & IIf(InsertedIDs = "", "", ",") & ItemID
                    End If
                    ' IDs are collected so the completion events can be raised only after a
                    ' successful commit.
                    Completed.Add(ItemID)
                Else
                    iFail += 1
                    ' Failed rows are reported as 1-based sheet rows: data index 3 is listed as
                    ' row 4.
                    FailRows = FailRows & IIf(FailRows = "", "", ",") & i + 1
                End If
                ProgressBar1.Value = i
                ProgressBar1.Refresh()
            Next
            CnnMain.CommitTrans()
        Catch ex As Exception
            ' Rolls back only if the transaction is still open. The book is closed before the
            ' message, and no event or log entry follows.
            If CnnMain.TransBegined Then CnnMain.RollbackTrans()
            xlsBook.Dispose()
            MsgBox("数据导入失败，信息：" & ex.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End Try
        xlsBook.Dispose()

        ' The host completes each imported item (for example fields made from the name).
        For Each ID As Integer In Completed
            ' One event per imported item, inserted and updated alike, in sheet order and outside
            ' the transaction.
            Dim Args As New EventHandler.OnImportBasicDataItemCompleteEventArgs
            Args._ItemClassID = ItemClassID
            Args._ItemID = ID
            IEventHandler._OnImportBasicDataItemComplete(Args)
        Next
        ' The log records inserted and updated counts only.
        EasyUser.WriteOperateLog("导入" & ClassName & "：新增" & iInsert & "，更新" & iUpdate, 0)

        ' The success count is inserted plus updated; the failure part appears only when some rows
        ' failed.
        If MsgBox(EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.Prompt5", "成功导入") & (iInsert + iUpdate) & EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.Prompt6", "条记录！") & IIf(iFail > 0, EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.Prompt10", "失败") & iFail & "！", "") & EasyUser.GetLanguageText("Basic.frmDataImport.StringFolder.Prompt9", "是否查看导入报告？"), MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
            Dim frm As New frmDataImportReport
            frm.InsertedCount = iInsert
            frm.UpdatedCount = iUpdate
            frm.FailCount = iFail
            ' The lists are comma-joined: sheet row numbers for failures, item IDs for inserts and
            ' updates.
            frm.FailExcelRows = FailRows
            frm.InsertedIDs = InsertedIDs
            frm.UpdatedIDs = UpdatedIDs
            frm.SQLTableName = SQLTableName
            frm.Overwrite = chkOverWrite.Checked
            frm.ShowDialog()
            frm.Dispose()
        End If
        ' The form closes with OK whether or not the report was viewed.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' btnClose also carries DialogResult Cancel and is the form's CancelButton.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
