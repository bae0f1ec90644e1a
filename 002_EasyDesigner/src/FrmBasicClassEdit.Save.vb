Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyUser

''' <summary>
''' Saving of the basic-data class editor (btnOk): the class row (t_ItemClass), the data table of
''' the class, created for a new table and brought in line with the properties for an existing one,
''' the code rule of its FCode (t_DBKey), its properties (t_ItemPropDesc) and its commands
''' (t_ItemCommand). All of it is written in one transaction.
''' </summary>
Partial Public Class FrmBasicClassEdit

    ''' <summary>
    ''' Checks the input first, then writes everything inside one transaction. Any exception rolls
    ''' back all table and row changes, shows the message and leaves the dialog open.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' FinishEditing runs on all three grids before anything is read, so the values saved below
        ' include a cell that is still being edited.
        Me.GridFields.FinishEditing()
        Me.GridCommand.FinishEditing()
        Me.GridCommand2.FinishEditing()
        Dim TableName As String = Trim(txtTableName.Text)
        If Trim(txtName.Text) = "" Then
            MsgBox("名称不能为空！", MsgBoxStyle.Information, "提示")
            txtName.Focus()
            Exit Sub
        End If
        ' The table name is later put inside [ ] brackets and quoted SQL text, so an empty name,
        ' or one containing a quote, a space or ], is refused.
        If TableName = "" OrElse InStr(TableName, "'") > 0 OrElse InStr(TableName, " ") > 0 OrElse InStr(TableName, "]") > 0 Then
            MsgBox("数据表名不能为空，也不能带空格、引号之类字符！", MsgBoxStyle.Information, "提示")
            txtTableName.Focus()
            Exit Sub
        End If
        Dim ClassID As String = Trim(txtCode.Text)
        ' An empty code passes this check. In add mode it is replaced with a generated code below.
        If InStr(ClassID, "'") > 0 OrElse InStr(ClassID, " ") > 0 Then
            MsgBox("代码中不能有空格、引号之类字符！", MsgBoxStyle.Exclamation, "提示")
            txtCode.Focus()
            Exit Sub
        End If
        If EditMode = DBKeyAddOrEdit.Add Then
            ' "自动" is the default text that load puts in txtCode, so keeping it, or clearing the
            ' box, asks NextClassID for a numeric code.
            If ClassID = "" OrElse ClassID = "自动" Then ClassID = NextClassID()
            If Not EasyUser.IsUnique(Cnn, "t_ItemClass", "FItemClassID", ClassID, Win.EasyUser.DBKeyAddOrEdit.Add, , , "代码已经存在，请改用其他代码！") Then
                txtCode.Focus()
                Exit Sub
            End If
        ElseIf LCase(ClassID) <> LCase(OldItemClassID) Then
            If Not EasyUser.IsUnique(Cnn, "t_ItemClass", "FItemClassID", ClassID, Win.EasyUser.DBKeyAddOrEdit.Edit, OldItemClassID, , "代码已经存在，请改用其他代码！") Then
                txtCode.Focus()
                Exit Sub
            End If
        End If

        Cnn.BeginTrans()
        Try
            If EditMode = DBKeyAddOrEdit.Add Then
                ' Adding a class over a table that already exists reuses that table and aligns its
                ' columns instead of creating a new one.
                If Cnn.TableExists(TableName) Then AlterClassTable(TableName) Else CreateClassTable(TableName)
            Else
                ' This runs before the rename below because AlterClassTable reads the stored
                ' property rows by OldItemClassID.
                AlterClassTable(TableName)
                If ClassID <> OldItemClassID Then
                    ' A changed code is moved in each of the three tables keyed by FItemClassID,
                    ' using parameters for both the old and new values.
                    For Each Table As String In New String() {"t_ItemClass", "t_ItemPropDesc", "t_ItemCommand"}
                        Dim Keys As New Easy.Win.EasyDBConnection.ParameterCollection
                        Keys.Add("@New", ClassID, SqlDbType.NVarChar)
                        Keys.Add("@Old", OldItemClassID, SqlDbType.NVarChar)
                        Cnn.Execute("Update " & Table & " Set FItemClassID=@New Where FItemClassID=@Old", Keys)
                    Next
                End If
            End If
            ' In edit mode this runs after the rename, so its Update by @ID finds the row under
            ' the new code. In add mode it inserts the row first.
            SaveClassRow(ClassID, TableName)
            For Each Grid As Easy.Win.EasyGrid In New Easy.Win.EasyGrid() {GridFields, GridCommand, GridCommand2}
                For i As Integer = 0 To Grid.Rows.Count - 1
                    ' Rows that carry another code, or none, are stamped with ClassID so that
                    ' Grid.Update writes them under the saved code. Example: after renaming "12"
                    ' to "A12", every loaded row still reads "12" and is changed here.
                    If ModReportData.CellText(Grid.Item(i, "FItemClassID")) <> ClassID Then
                        ' The rows already carry the new code in the database, so only the cell
                        ' changes, not the row state.
                        Dim RowState = Grid.ItemState(i)
                        Grid.Item(i, "FItemClassID") = ClassID
                        ' A row the user never touched goes back to NotModified, so it is not
                        ' rewritten just because its code cell changed. New and edited rows keep
                        ' their state.
                        If RowState = ModifiedStateEnum.NotModified Then Grid.ItemState(i) = RowState
                    End If
                Next
                Grid.Connection = Cnn
                ' A grid with no rows but some deleted rows still updates, so the deletions reach
                ' the database. A grid with neither is skipped.
                If Grid.Rows.Count > 0 OrElse Grid.Rows.DeletedRows > 0 Then Grid.Update(True)
            Next
            Cnn.CommitTrans()
        Catch ex As Exception
            Cnn.RollbackTrans()
            MsgBox("保存基础资料类别出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End Try
        ItemClassID = ClassID
        ' Load locked the record under its old code, and only when it was not DataLocked. When the
        ' code changed, that lock is moved to the new code.
        If EditMode = DBKeyAddOrEdit.Edit AndAlso ClassID <> OldItemClassID AndAlso Not DataLocked Then
            EasyUser.UnLockData("t_ItemClass", OldItemClassID)
            EasyUser.LockData("t_ItemClass", ClassID)
            OldItemClassID = ClassID
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>The next free numeric class code.</summary>
    Private Function NextClassID() As String
        Dim MaxID As Integer = 0
        ' Codes that are not numeric are ignored. Example: the codes "3", "10" and "AB" give MaxID
        ' 10 and return "11". With no numeric codes the result is "1".
        For Each Row As DataRow In Cnn.GetDataTable("Select FItemClassID from t_ItemClass").Rows
            Dim ID As String = ModReportData.CellText(Row(0))
            If IsNumeric(ID) AndAlso Val(ID) > MaxID Then MaxID = CInt(Val(ID))
        Next
        Return CStr(MaxID + 1)
    End Function

    ''' <summary>0 tree-shaped data (rdoDataStyle1), 1 list-shaped.</summary>
    Private ReadOnly Property DataStyle() As Integer
        Get
            ' Any state other than style 1 checked gives 1, matching load, which maps every
            ' nonzero FDataStyle to rdoDataStyle2.
            Return IIf(rdoDataStyle1.Checked, 0, 1)
        End Get
    End Property

    ''' <summary>1 team view protection, 2 record view protection, 0 none.</summary>
    Private ReadOnly Property RecordViewProtect() As Integer
        Get
            ' The team box wins if both boxes are checked, so the stored value is always one of 0,
            ' 1 or 2.
            Return IIf(chkRecordViewProtect_Team.Checked, 1, IIf(chkRecordViewProtect.Checked, 2, 0))
        End Get
    End Property

    ''' <summary>Writes the class row (t_ItemClass) from the editor's controls.</summary>
    Private Sub SaveClassRow(ByVal ClassID As String, ByVal TableName As String)
        Dim Paras As New Easy.Win.EasyDBConnection.ParameterCollection
        ' A parent value that Val cannot read as a number is stored as 0, the same value load uses
        ' for a null FParentID.
        Paras.Add("@ParentID", CInt(Val(ModReportData.CellText(txtParentCode.Value(True)))), SqlDbType.Int)
        Paras.Add("@Name", Trim(txtName.Text), SqlDbType.NVarChar)
        Paras.Add("@Comment", txtComment.Text, SqlDbType.NVarChar)
        Paras.Add("@Visible", chkVisible.Checked, SqlDbType.Bit)
        Paras.Add("@Protect", chkProtect.Checked, SqlDbType.Bit)
        Paras.Add("@CodeType", IIf(chkNumFormatWithNodeCode.Checked, 1, 0), SqlDbType.Int)
        Paras.Add("@UseFreeEditForm", chkUseFreeEditForm.Checked, SqlDbType.Bit)
        Paras.Add("@RetrieveAtOpen", chkRetrieveAtOpen.Checked, SqlDbType.Bit)
        Paras.Add("@AllowGroup", chkAllowGroup.Checked, SqlDbType.Bit)
        Paras.Add("@GroupTableName", cmbGroupTableName.Text, SqlDbType.NVarChar)
        Paras.Add("@DataMustAtLeaf", chkDataMustAtLeaf.Checked, SqlDbType.Bit)
        Paras.Add("@RecordViewProtect", RecordViewProtect, SqlDbType.Int)
        Paras.Add("@GroupLevels", CInt(NumNodeLevels.Value), SqlDbType.Int)
        Paras.Add("@GroupCodeRule", txtGroupCodeRule.Text, SqlDbType.NVarChar)
        Paras.Add("@GroupNodeFormat", cmbGroupNodeFormat.Text, SqlDbType.NVarChar)
        Paras.Add("@GroupAloneProtect", chkaloneProtect.Checked, SqlDbType.Bit)
        Paras.Add("@CheckActive", chkCheckActive.Checked, SqlDbType.Bit)
        Paras.Add("@EditableAfterCheck", chkEditableAfterCheck.Checked, SqlDbType.Bit)
        Paras.Add("@DelableAfterCheck", chkDelableAfterCheck.Checked, SqlDbType.Bit)
        Paras.Add("@CodeFormat", txtNumFormat.Text, SqlDbType.NVarChar)
        Paras.Add("@ID", ClassID, SqlDbType.NVarChar)
        ' This shared SET list serves the final Update in both modes. FModiDate takes the server
        ' time.
        Const Columns As String = "FParentID=@ParentID,FName=@Name,FComment=@Comment,FVisible=@Visible,FProtect=@Protect,FCodeType=@CodeType," & _
            "FUseFreeEditForm=@UseFreeEditForm,FRetrieveAtOpen=@RetrieveAtOpen,FAllowGroup=@AllowGroup,FGroupTableName=@GroupTableName," & _
            "FDataMustAtLeaf=@DataMustAtLeaf,FRecordViewProtect=@RecordViewProtect,FGroupLevels=@GroupLevels,FGroupCodeRule=@GroupCodeRule," & _
            "FGroupNodeFormat=@GroupNodeFormat,FGroupAloneProtect=@GroupAloneProtect,FCheckActive=@CheckActive," & _
            "FEditableAfterCheck=@EditableAfterCheck,FDelableAfterCheck=@DelableAfterCheck,FCodeFormat=@CodeFormat,FModiDate=getdate()"
        ' Add mode inserts a minimal row holding only the values fixed at creation: table, data
        ' style, update type, index, node key length and FType 2. The common Update then fills in
        ' the rest. In edit mode those creation values stay as stored.
        If EditMode = DBKeyAddOrEdit.Add Then
            Paras.Add("@Table", TableName, SqlDbType.NVarChar)
            Paras.Add("@DataStyle", DataStyle, SqlDbType.Int)
            Paras.Add("@UpdateType", UpdateType, SqlDbType.Int)
            ' The new class is placed after the highest FIndex. On an empty t_ItemClass it gets 1.
            Paras.Add("@Index", CInt(Cnn.GetSingleValue("Select isnull(max(FIndex),0)+1 from t_ItemClass")), SqlDbType.Int)
            ' Each level's node key is as wide as the widest level of the group code rule (2, its default, at least).
            Paras.Add("@NodeKeyLength", Math.Max(2, Split(txtGroupCodeRule.Text, ">").Max(Function(x) Len(Trim(x)))), SqlDbType.Int)
            Cnn.Execute("Insert into t_ItemClass(FItemClassID,FSQLTableName,FDataStyle,FUpdateType,FIndex,FType,FNodeKeyLength) Values(@ID,@Table,@DataStyle,@UpdateType,@Index,2,@NodeKeyLength)", Paras)
            Dim Keys As New Easy.Win.EasyDBConnection.ParameterCollection
            Keys.Add("@Table", TableName, SqlDbType.NVarChar)
            Keys.Add("@Format", txtNumFormat.Text, SqlDbType.NVarChar)
            ' Where Not Exists leaves an existing t_DBKey row for this table untouched, including
            ' its format and counter. A new row starts with FMaxKey '0'.
            Cnn.Execute("Insert into t_DBKey(FTableName,FFieldName,FFieldType,FFormat,FMaxKey) Select @Table,'FCode',1,@Format,'0' Where Not Exists(Select * from t_DBKey Where FTableName=@Table And FFieldName='FCode')", Keys)
        Else
            Dim Keys As New Easy.Win.EasyDBConnection.ParameterCollection
            Keys.Add("@Format", txtNumFormat.Text, SqlDbType.NVarChar)
            Keys.Add("@Table", TableName, SqlDbType.NVarChar)
            ' In edit mode only the format changes. If the table has no FCode row, nothing is
            ' written.
            Cnn.Execute("Update t_DBKey Set FFormat=@Format Where FTableName=@Table And FFieldName='FCode'", Keys)
        End If
        Cnn.Execute("Update t_ItemClass Set " & Columns & " Where FItemClassID=@ID", Paras)
    End Sub

    ''' <summary>The SQL Server column definition of a property row of GridFields.</summary>
    Private Function ColumnSQL(ByVal Row As Integer) As String
        With GridFields
            ' FDefault is placed after DEFAULT exactly as typed, so it must already be a valid SQL
            ' expression such as 0 or 'abc'. An empty value omits the clause.
            Dim DefaultValue As String = Trim(ModReportData.CellText(.Item(Row, "FDefault")))
            Return "[" & Trim(ModReportData.CellText(.Item(Row, "FSQLColumnName"))) & "]" & _
                Win.EasyUser.ModUpdate.GetSQLDataType(Trim(ModReportData.CellText(.Item(Row, "FDataType"))), ModReportData.CellText(.Item(Row, "FSize"))) & _
                IIf(ModReportData.CellBool(.Item(Row, "FAllowNull")), " Null", " Not Null") & _
                IIf(DefaultValue <> "", " DEFAULT " & DefaultValue, "")
        End With
    End Function

    ''' <summary>Creates the data table of a new class from its properties; FID is its key.</summary>
    Private Sub CreateClassTable(ByVal TableName As String)
        Dim SQL As String = ""
        For i As Integer = 0 To GridFields.Rows.Count - 1
            ' Rows without a column name are skipped, and commas go only between the definitions
            ' that are included.
            If Trim(ModReportData.CellText(GridFields.Item(i, "FSQLColumnName"))) = "" Then Continue For
            SQL &= IIf(SQL = "", "", ",") & ColumnSQL(i)
        Next
        ' The same rule decides FViewableUsers in AlterClassTable, so created and altered tables
        ' agree.
        If DataStyle = 1 OrElse RecordViewProtect = 2 Then SQL &= ",FViewableUsers varchar(255) null"
        ' The key is FID, so the property rows must define an FID column, as the rows seeded in
        ' add mode do.
        Cnn.Execute("Create Table [" & TableName & "](" & SQL & ",CONSTRAINT [PK_" & TableName & "] PRIMARY KEY (FID))")
    End Sub

    ''' <summary>
    ''' Brings the data table of an existing class in line with the properties: columns of removed
    ''' properties are dropped, new ones added and those whose type, size or null rule changed
    ''' altered.
    ''' </summary>
    Private Sub AlterClassTable(ByVal TableName As String)
        ' Stored holds the previously saved property set. It is used to detect changed types,
        ' sizes and null rules, and properties that were removed.
        Dim Stored As DataTable = Cnn.GetDataTable("Select FSQLColumnName,FDataType,FSize,FAllowNull from t_ItemPropDesc Where FItemClassID='" & Easy.Win.EasyFC.SQLEncode(OldItemClassID) & "'")
        ' The table's present columns, read from its schema.
        Dim Existing As DataColumnCollection = Cnn.GetDataTable("Select * from [" & TableName & "] Where 1<>1").Columns
        Dim Kept As New List(Of String)
        For i As Integer = 0 To GridFields.Rows.Count - 1
            Dim Column As String = Trim(ModReportData.CellText(GridFields.Item(i, "FSQLColumnName")))
            If Column = "" Then Continue For
            ' Kept stores lowercase names so the drop step below matches stored names without
            ' regard to case.
            Kept.Add(LCase(Column))
            Dim Old() As DataRow = Stored.Select("FSQLColumnName='" & Replace(Column, "'", "''") & "'")
            If Old.Length = 0 Then
                ' A new property adds a column only if the table lacks one of that name. An
                ' existing column is kept as it is.
                If Not Existing.Contains(Column) Then Cnn.Execute("Alter Table [" & TableName & "] Add " & ColumnSQL(i))
            ElseIf ModReportData.CellText(Old(0)("FDataType")) <> ModReportData.CellText(GridFields.Item(i, "FDataType")) _
                OrElse ModReportData.CellText(Old(0)("FSize")) <> ModReportData.CellText(GridFields.Item(i, "FSize")) _
                OrElse ModReportData.CellBool(Old(0)("FAllowNull")) <> ModReportData.CellBool(GridFields.Item(i, "FAllowNull")) Then
                ' Only the data type, size and null rule are compared. A change to the default
                ' alone alters nothing, and Alter Column does not reapply DEFAULT.
                Cnn.Execute("Alter Table [" & TableName & "] Alter Column [" & Column & "]" & _
                    Win.EasyUser.ModUpdate.GetSQLDataType(Trim(ModReportData.CellText(GridFields.Item(i, "FDataType"))), ModReportData.CellText(GridFields.Item(i, "FSize"))) & _
                    IIf(ModReportData.CellBool(GridFields.Item(i, "FAllowNull")), " Null", " Not Null"))
            End If
        Next
        For Each Row As DataRow In Stored.Rows
            Dim Column As String = Trim(ModReportData.CellText(Row("FSQLColumnName")))
            ' A column is dropped only if it was a stored property, is no longer in the grid and
            ' still exists. Columns never recorded in t_ItemPropDesc are left alone.
            If Not Kept.Contains(LCase(Column)) AndAlso Existing.Contains(Column) Then
                Cnn.Execute("Alter Table [" & TableName & "] Drop Column [" & Column & "]")
            End If
        Next
        Dim NeedViewers As Boolean = (DataStyle = 1 OrElse RecordViewProtect = 2)
        ' FViewableUsers is added or dropped so that its presence follows the current data style
        ' and view protection.
        If NeedViewers And Not Existing.Contains("FViewableUsers") Then
            Cnn.Execute("Alter Table [" & TableName & "] Add FViewableUsers varchar(255) Null")
        ElseIf Not NeedViewers And Existing.Contains("FViewableUsers") Then
            Cnn.Execute("Alter Table [" & TableName & "] Drop Column FViewableUsers")
        End If
    End Sub

End Class
