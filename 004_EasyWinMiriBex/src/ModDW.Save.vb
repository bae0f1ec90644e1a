Imports System.IO
Imports Easy.Win.Input
Imports Easy.Win.EasyPrint

Partial Module ModDW

#Region "保存"
    ''' <summary>
    ''' Writes the record on dw and its grids in one transaction on CnnAccount: BeforeSave may
    ''' refuse, a new record gets its key (BuildPrimaryKey may give it) and number, the record's
    ''' fields go to the main table and every updatable grid writes its rows, linked by the key;
    ''' AfterSave is raised before the commit and may roll everything back. Returns True when the
    ''' record is written; the record is then read again.
    ''' </summary>
    Public Function SaveData(ByVal dw As DataWindow) As Boolean
        ' The focused control's pending edit is committed first, so a value typed but not yet
        ' accepted counts in the checks and in the save. Only grids and the text, combo, date and
        ' numeric editors get FinishEditing here.
        Dim ctl As Object = GetActiveControl(dw.ActiveControl)
        If TypeOf ctl Is EasyGrid Then
            ctl.FinishEditing()
        ElseIf TypeOf ctl Is EasyTextBox OrElse TypeOf ctl Is EasyComboBox OrElse TypeOf ctl Is EasyDatePicker OrElse TypeOf ctl Is EasyNumericBox Then
            ctl.FinishEditing()
        End If

        ' Any mode other than Add counts as Edit, so the save updates the existing record.
        Dim AddOrEdit As AddOrEditEnum = IIf(dw.OperateMode = OperateModeEnum.Add, AddOrEditEnum.Add, AddOrEditEnum.Edit)

        ' Fields that must be filled in.
        For Each c As Object In dw.ControlsX
            ' Only the plain field editors with a field name are checked. Images, documents and
            ' grids have no required-field test here.
            If IsFieldEditor(c) AndAlso Trim(c.DB_FieldName & "") <> "" Then
                Dim Must As Boolean = c.DB_MustInput
                Dim MustExpress As String = ""
                ' If reading the late-bound property fails, the expression stays empty and
                ' DB_MustInput alone decides.
                Try
                    MustExpress = c.DB_MustInputExpress & ""
                Catch
                End Try
                ' The expression is evaluated only when DB_MustInput is off, so it can make a
                ' field required but never optional.
                If Not Must AndAlso MustExpress <> "" Then Must = CBool(GetBaseItemExpressionValue(dw, MustExpress))
                ' Hidden editors and the editor of UserPrimaryKey are exempt, because the number
                ' may be generated below. For example, a visible required numeric combo holding 0
                ' counts as empty through IsEmptyValue.
                If Must AndAlso c.Visible AndAlso IsEmptyValue(c) AndAlso LCase(c.DB_FieldName) <> LCase(dw.UserPrimaryKey) Then
                    MsgBox("[" & IIf(c.DB_Descript & "" <> "", c.DB_Descript, c.DB_FieldName) & "]" & EasyUser.GetLanguageText("Bill.Component.DataWindow.MustInput", "不可空！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                    Try
                        c.Focus()
                    Catch
                    End Try
                    ' Only the first missing field is reported. The save stops before BeforeSave
                    ' and before any transaction is opened.
                    Return False
                End If
            End If
        Next

        Dim be As New DataWindow.BeforeSaveEventArgs
        be._AddOrEdit = AddOrEdit
        ' BeforeSave runs after the required-field check and before the transaction, so a cancel
        ' here writes nothing.
        dw._BeforeSave(be)
        If be.Cancel Then Return False

        ' KeyEditor is the editor found for UserPrimaryKey, the user-visible number, which is
        ' separate from the DBPrimaryKey id.
        Dim KeyEditor As Object = BaseItemEditor(dw, dw.UserPrimaryKey)
        Dim Code As String = ""
        If KeyEditor IsNot Nothing Then Code = Trim(KeyEditor.Value & "")
        Dim AutoText As String = EasyUser.GetLanguageText("Bill.Component.DataWindow.AutoCode", "自动生成")
        ' Both the translated and the fixed auto text become the short marker. Below, an empty
        ' code is also sent to GetBillNo as that same marker.
        If Code = AutoText OrElse Code = "自动生成" Then Code = "自动"

        ' A transaction is opened only if none is running, and only the opener commits. Rollbacks
        ' below happen whenever any transaction is open.
        Dim BeganTrans As Boolean = Not CnnAccount.TransBegined
        If BeganTrans Then CnnAccount.BeginTrans()
        Dim DataID As Object = dw.m_CurDataID
        Try
            ' The key and the number of the record.
            Dim pk As New DataWindow.BuildPrimaryKeyEventArgs
            pk.AddOrEdit = AddOrEdit
            pk.Code = Code
            pk.Format = dw.CodeFormat
            ' On Edit the handler gets the existing id. Val on its text turns a non-numeric id
            ' into 0.
            pk.NewID = IIf(AddOrEdit = AddOrEditEnum.Add, 0, Val(DataID & ""))
            dw._BuildPrimaryKey(pk)
            If AddOrEdit = AddOrEditEnum.Add Then
                ' A handler's NewID is used only on Add and only when it is positive. For example,
                ' Build True with NewID 0 still falls back to GetDBKey.
                If pk.Build AndAlso pk.NewID > 0 Then
                    DataID = pk.NewID
                Else
                    ' The new id is taken as an integer, so the key column must be numeric.
                    DataID = CInt(EasyUser.GetDBKey(dw.UpdateTableName, dw.DBPrimaryKey, Win.EasyUser.DBKeyDataType.Numeric, "自动", "", "", False, True, Win.EasyUser.DBKeyAddOrEdit.Add))
                End If
            End If
            If KeyEditor IsNot Nothing Then
                ' When the handler built the key, its Code is taken as is, even on Edit.
                If pk.Build Then
                    Code = pk.Code
                ElseIf AddOrEdit = AddOrEditEnum.Add OrElse Code <> Trim(KeyEditor.OriginalValue & "") Then
                    Code = EasyUser.GetBillNo(dw.TemplateID, IIf(Code = "", "自动", Code), dw.CodeFormat, False, True, _
                        IIf(AddOrEdit = AddOrEditEnum.Add, Win.EasyUser.DBKeyAddOrEdit.Add, Win.EasyUser.DBKeyAddOrEdit.Edit), Trim(KeyEditor.OriginalValue & ""), "")
                End If
                ' Throwing here lands in the Catch below, which rolls back and shows the message.
                If Code = "" Then Throw New Exception(EasyUser.GetLanguageText("Bill.Component.DataWindow.NoBillNo", "单据编号无效！"))
                ' The number is placed in the editor before SaveBaseItems runs. SaveBaseItems
                ' always sends the UserPrimaryKey field, so the number is written with the record.
                KeyEditor.Value(False) = Code
            End If

            ' The main row is written before the grids, so the record exists when the rows
            ' carrying its key are written.
            SaveBaseItems(dw, AddOrEdit, DataID)

            ' The rows of the grids, linked to the record by its key.
            For Each c As Object In dw.ControlsX
                If TypeOf c Is EasyGrid Then
                    Dim G As EasyGrid = CType(c, EasyGrid)
                    If G.AllowUpdate AndAlso G.UpdateTableName <> "" Then
                        ' KeyCol is the grid column named like the main key, and OrderCol is
                        ' FOrder. A value of -1 means the grid lacks that column and the step is
                        ' skipped.
                        Dim KeyCol As Integer = G.Cols.IndexOf(dw.DBPrimaryKey, False)
                        Dim OrderCol As Integer = G.Cols.IndexOf("FOrder", False)
                        For r As Integer = 0 To G.Rows.Count - 1
                            ' A new row nothing was entered in is no line of the record.
                            If G.ItemState(r, EasyGrid.BufferNameEnum.PrimaryBuffer) = EasyGrid.ModifiedStateEnum.NewNotModified Then Continue For
                            ' Values are compared through Val, so "57" and 57 match and no change
                            ' mark is added. On a new record with DataID 57, a row holding 0 gets
                            ' 57.
                            If KeyCol >= 0 AndAlso Val(G.Item(r, KeyCol, EasyGrid.BufferNameEnum.PrimaryBuffer, True) & "") <> Val(DataID & "") Then
                                G.Item(r, KeyCol, EasyGrid.BufferNameEnum.PrimaryBuffer, True) = DataID
                            End If
                            ' FOrder is renumbered from 1 in display order. After the second of
                            ' three rows is deleted, the former third row gets 2.
                            If OrderCol >= 0 AndAlso Val(G.Item(r, OrderCol, EasyGrid.BufferNameEnum.PrimaryBuffer, True) & "") <> r + 1 Then
                                G.Item(r, OrderCol, EasyGrid.BufferNameEnum.PrimaryBuffer, True) = r + 1
                            End If
                        Next
                        ' The grid writes through CnnAccount, the connection that holds the
                        ' transaction.
                        G.Connection = CnnAccount
                        ' A failed grid update throws. The main row and earlier grids are rolled
                        ' back with it, and the message names the grid when it has a DB_Descript.
                        If Not G.Update() Then Throw New Exception(IIf(G.DB_Descript <> "", "[" & G.DB_Descript & "]", "") & EasyUser.GetLanguageText("Bill.Component.DataWindow.GridSaveFail", "表格数据保存失败！"))
                    End If
                End If
            Next

            Dim ae As New DataWindow.AfterSaveEventArgs
            ae._AddOrEdit = AddOrEdit
            ae._DataID = DataID
            ' AfterSave sees the final DataID while the transaction is still open. Any writes its
            ' handler makes on CnnAccount commit or roll back together with the record.
            dw._AfterSave(ae)
            If ae.Cancel Then
                ' On cancel no message is shown, m_CurDataID keeps its old value and the window is
                ' not read again.
                If CnnAccount.TransBegined Then CnnAccount.RollbackTrans()
                Return False
            End If
            If BeganTrans AndAlso CnnAccount.TransBegined Then CnnAccount.CommitTrans()
        Catch ex As Exception
            ' After a failure m_CurDataID is untouched, so a failed Add leaves the unsaved entries
            ' on screen.
            If CnnAccount.TransBegined Then CnnAccount.RollbackTrans()
            MsgBox(dw.TemplateName & EasyUser.GetLanguageText("Bill.Component.DataWindow.SaveFail", "保存失败，错误信息：") & ex.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Return False
        End Try

        ' The id is set before ReadData, which looks the record up by m_CurDataID. With isRefresh
        ' True, grids return to their current rows.
        dw.m_CurDataID = DataID
        ' Reading the record again shows what the database holds and resets the change marks.
        ReadData(dw, True, True)
        Return True
    End Function

    ''' <summary>
    ''' Writes the record's own fields: an Insert for a new record (with its key, and its bill type
    ''' where the table keeps several), otherwise an Update of the changed fields. Values go as
    ''' parameters.
    ''' </summary>
    Private Sub SaveBaseItems(ByVal dw As DataWindow, ByVal AddOrEdit As AddOrEditEnum, ByVal DataID As Object)
        ' Fields holds lowercased names in the same order as Paras, so Fields(i) pairs with
        ' parameter @p i.
        Dim Fields As New List(Of String)
        Dim Paras As New List(Of System.Data.SqlClient.SqlParameter)
        For Each c As Object In dw.ControlsX
            ' Images and documents are written here even though they had no required-field check.
            If Not (IsFieldEditor(c) OrElse TypeOf c Is EasyImage OrElse TypeOf c Is EasyDocument) Then Continue For
            Dim FieldName As String = Trim(c.DB_FieldName & "")
            ' A name containing a dot is skipped, and so is any editor with DB_Update off.
            If FieldName = "" OrElse InStr(FieldName, ".") > 0 OrElse Not c.DB_Update Then Continue For
            ' The DB key goes in separately as @key. When two editors share a field, the first one
            ' in ControlsX wins.
            If LCase(FieldName) = LCase(dw.DBPrimaryKey) OrElse Fields.Contains(LCase(FieldName)) Then Continue For
            ' In Edit with Modification Update only changed fields are sent, but the user number
            ' is always sent. With other Modification values every field is sent.
            If AddOrEdit = AddOrEditEnum.Edit AndAlso dw.Modification = EasyGrid.ModificationEnum.Update AndAlso Not FieldChanged(c) AndAlso LCase(FieldName) <> LCase(dw.UserPrimaryKey) Then Continue For
            Fields.Add(LCase(FieldName))
            ' The name comes from the current count: the first field is @p0, the next @p1,
            ' matching its index in Fields.
            Paras.Add(FieldParameter(c, "@p" & Paras.Count))
        Next
        If AddOrEdit = AddOrEditEnum.Add Then
            ' With key FID and fields fname and fdate, the statement becomes Insert Into
            ' T(FID,fname,fdate) Values(@key,@p0,@p1).
            Dim FieldList As String = dw.DBPrimaryKey
            Dim ValueList As String = "@key"
            For i As Integer = 0 To Fields.Count - 1
                FieldList &= "," & Fields(i)
                ValueList &= ",@p" & i
            Next
            ' FBillType is added only when no editor supplies it and the table has that column. It
            ' receives the template id.
            If Not Fields.Contains("fbilltype") AndAlso CnnAccount.FieldExists(dw.UpdateTableName, "FBillType") Then
                FieldList &= ",FBillType"
                ValueList &= ",@billtype"
                Paras.Add(New System.Data.SqlClient.SqlParameter("@billtype", dw.TemplateID))
            End If
            ' @key is added last. Parameters bind by name, so their order in the list does not
            ' matter.
            Paras.Add(New System.Data.SqlClient.SqlParameter("@key", DataID))
            CnnAccount.Execute("Insert Into " & dw.UpdateTableName & "(" & FieldList & ") Values(" & ValueList & ")", Paras.ToArray)
        ElseIf Fields.Count > 0 Then
            Dim SetList As String = ""
            For i As Integer = 0 To Fields.Count - 1
                ' For two fields this builds "fname=@p0,fdate=@p1".
                SetList &= IIf(i > 0, ",", "") & Fields(i) & "=@p" & i
            Next
            Paras.Add(New System.Data.SqlClient.SqlParameter("@key", DataID))
            CnnAccount.Execute("Update " & dw.UpdateTableName & " Set " & SetList & " Where " & dw.DBPrimaryKey & "=@key", Paras.ToArray)
        End If
    End Sub

    Private Function IsFieldEditor(ByVal c As Object) As Boolean
        ' These are the single-value editor kinds. Grids, images, documents, labels and bar codes
        ' are excluded.
        Return TypeOf c Is EasyTextBox OrElse TypeOf c Is EasyComboBox OrElse TypeOf c Is EasyDatePicker OrElse TypeOf c Is EasyCheckBox _
            OrElse TypeOf c Is EasyRadioButton OrElse TypeOf c Is EasyNumericBox OrElse TypeOf c Is EasyColor
    End Function

    Private Function IsEmptyValue(ByVal c As Object) As Boolean
        Dim v As Object = c.Value
        ' Nothing and DBNull count as empty.
        If v Is Nothing OrElse IsDBNull(v) Then Return True
        ' A numeric combo box is empty when Val gives 0, so both "0" and "" count as empty.
        If TypeOf c Is EasyComboBox AndAlso c.DataType = EasyComboBox.FieldTypeEnum.Numeric Then Return Val(v & "") = 0
        Return Trim(v & "") = ""
    End Function

    Private Function FieldChanged(ByVal c As Object) As Boolean
        ' An image counts as changed when it holds new bytes or its location differs from the
        ' OriginalFileName set by SetReadOnly.
        If TypeOf c Is EasyImage Then Return c.StoreFileData IsNot Nothing OrElse c.ImageLocation & "" <> c.OriginalFileName & ""
        ' A document always counts as changed, so it is written on every Edit.
        If TypeOf c Is EasyDocument Then Return True
        ' Values are compared as text, so 1 and "1" are equal.
        Return c.Value & "" <> c.OriginalValue & ""
    End Function

    ''' <summary>
    ''' The parameter holding an editor's value: text, number, date (an empty one is Null), 1/0 of
    ''' a check box, the bytes of a picture or document kept in the database, or the name of the
    ''' file a picture or document is kept in on the file server (a new one is uploaded there).
    ''' </summary>
    Private Function FieldParameter(ByVal c As Object, ByVal Name As String) As System.Data.SqlClient.SqlParameter
        Dim v As Object
        If TypeOf c Is EasyImage Then
            ' In this branch the picture's bytes live in the database field itself.
            If c.DB_StoreType = EasyImage.StoreTypeEnum.SingleField Then
                Dim p As New System.Data.SqlClient.SqlParameter(Name, System.Data.SqlDbType.Image)
                ' Without loaded bytes, a picture that is shown is encoded as JPEG, and no picture
                ' at all writes Null.
                If c.StoreFileData Is Nothing Then
                    If c.Image IsNot Nothing Then
                        Dim ms As New MemoryStream
                        CType(c.Image, Image).Save(ms, System.Drawing.Imaging.ImageFormat.Jpeg)
                        p.Value = ms.ToArray
                    Else
                        p.Value = DBNull.Value
                    End If
                Else
                    p.Value = c.StoreFileData
                End If
                Return p
            End If
            ' For file-server storage, StoreServerFile gives either the current file name or the
            ' name of a fresh upload.
            v = StoreServerFile(c.StoreFileData, c.DB_ImageUrl & "", c.ImageLocation & "", c.DB_ServerStorePath & "")
            ' With neither a picture nor bytes, the field is written as an empty name, whatever
            ' StoreServerFile returned.
            If c.Image Is Nothing AndAlso c.StoreFileData Is Nothing Then v = ""
            Return New System.Data.SqlClient.SqlParameter(Name, v)
        ElseIf TypeOf c Is EasyDocument Then
            v = c.Value
            If c.DB_StoreType = EasyDocument.StoreTypeEnum.SingleField Then
                Dim p As New System.Data.SqlClient.SqlParameter(Name, System.Data.SqlDbType.Image)
                ' Only a byte array is written. Any other document value, such as a path, becomes
                ' Null.
                p.Value = IIf(TypeOf v Is Byte(), v, DBNull.Value)
                Return p
            End If
            ' A string naming an existing local file is uploaded and replaced by its server name.
            ' Any other value is written unchanged.
            If TypeOf v Is String AndAlso File.Exists(CStr(v)) Then v = StoreServerFile(File.ReadAllBytes(CStr(v)), CStr(v), "", c.DB_ServerStorePath & "")
            Return New System.Data.SqlClient.SqlParameter(Name, v & "")
        End If
        v = c.Value
        If TypeOf c Is EasyCheckBox Then
            ' A check box gives 1 for any non-zero number or "true" in any case. For example,
            ' "True" gives 1, while "0" and "" give 0.
            Return New System.Data.SqlClient.SqlParameter(Name, IIf(CBool(Val(v & "") <> 0 OrElse LCase(v & "") = "true"), 1, 0))
        End If
        Select Case CInt(c.DataType)
            Case EasyFC.FieldType.Numeric
                ' A blank numeric value is written as Null, not 0. Val reads the leading number,
                ' so "12abc" becomes 12.
                If v Is Nothing OrElse IsDBNull(v) OrElse Trim(v & "") = "" Then Return New System.Data.SqlClient.SqlParameter(Name, DBNull.Value)
                Return New System.Data.SqlClient.SqlParameter(Name, CDec(Val(v & "")))
            Case EasyFC.FieldType.Date
                ' Text that is not a date is written as Null.
                If v Is Nothing OrElse IsDBNull(v) OrElse Not IsDate(v) Then Return New System.Data.SqlClient.SqlParameter(Name, DBNull.Value)
                Return New System.Data.SqlClient.SqlParameter(Name, CDate(v))
            Case EasyFC.FieldType.Boolean
                Return New System.Data.SqlClient.SqlParameter(Name, IIf(CBool(Val(v & "") <> 0 OrElse LCase(v & "") = "true"), 1, 0))
            Case Else
                ' Other types are sent as text, with Null turned into an empty string.
                If v Is Nothing OrElse IsDBNull(v) Then v = ""
                Return New System.Data.SqlClient.SqlParameter(Name, v & "")
        End Select
    End Function

    ''' <summary>
    ''' The file name a picture or document is kept under on the file server: new bytes are
    ''' uploaded under a new name (keeping the chosen file's extension) into the first folder of
    ''' StorePath; otherwise the name it was read with stays.
    ''' </summary>
    Private Function StoreServerFile(ByVal Data() As Byte, ByVal SourceName As String, ByVal Location As String, ByVal StorePath As String) As String
        ' With no new bytes, the name is the part of Location after its last slash, with
        ' backslashes treated as slashes. "x/img/a1.jpg" gives "a1.jpg", and an empty Location
        ' gives "".
        If Data Is Nothing Then
            Dim Parts() As String = Replace(Location, "\", "/").Split("/"c)
            Return Parts(Parts.Length - 1)
        End If
        Dim Ext As String = Path.GetExtension(SourceName)
        ' A source without an extension falls back to ".jpg".
        If Ext = "" Then Ext = ".jpg"
        ' Each upload gets a fresh GUID name, so every new file saved has its own name.
        Dim FileName As String = System.Guid.NewGuid.ToString & Ext
        ' This is the same first "|" segment that ReadData joins to the server address when it
        ' loads the picture.
        Dim Folder As String = EasyFC.GetSubString(StorePath, "|", 1)
        ' With no folder, the file goes straight under the upload root.
        EasyFC.UploadServerFile(CnnMain, Data, IIf(Folder <> "", Folder & "/", "") & FileName)
        Return FileName
    End Function
#End Region

#Region "默认值与带出数据"
    ''' <summary>
    ''' Gives the editors of a new record their default values. When the new record is a copy, the
    ''' fields marked to be copied keep the values shown.
    ''' </summary>
    Public Sub SetDefaultValue(ByVal dw As DataWindow, ByVal Copy As Boolean)
        For Each c As Object In dw.ControlsX
            If IsFieldEditor(c) Then
                If Copy AndAlso c.DB_IsCopy Then Continue For
                ' The DB key editor is set to 0, the id of a record not yet saved.
                If LCase(c.DB_FieldName & "") = LCase(dw.DBPrimaryKey) Then
                    c.Value(False) = 0
                    Continue For
                End If
                Dim d As String = c.DB_DefaultValue & ""
                Dim v As Object = Nothing
                ' An empty default and either auto marker give no value. Any other default goes
                ' through GetDefaultValue.
                If d <> "" AndAlso d <> "自动" AndAlso d <> "自动生成" Then v = EasyBase.GetDefaultValue(d)
                If TypeOf c Is EasyCheckBox Then
                    ' A check box gets 1 for "是", "1" or "true" in any case, and 0 otherwise or
                    ' with no default.
                    c.Value(False) = IIf(v Is Nothing, 0, IIf(v & "" = "是" OrElse v & "" = "1" OrElse LCase(v & "") = "true", 1, 0))
                ElseIf TypeOf c Is EasyNumericBox Then
                    ' A numeric box never gets blank text: a missing default becomes 0.
                    c.Value(False) = IIf(v Is Nothing OrElse Trim(v & "") = "", 0, v)
                Else
                    c.Value(False) = IIf(v Is Nothing, "", v)
                End If
            ElseIf TypeOf c Is EasyImage Then
                If Copy AndAlso c.DB_IsCopy Then
                    ' The copy keeps the picture; it is written with the new record.
                    If c.DB_StoreType = EasyImage.StoreTypeEnum.SingleField AndAlso c.StoreFileData Is Nothing AndAlso c.Image IsNot Nothing Then
                        Dim ms As New MemoryStream
                        CType(c.Image, Image).Save(ms, System.Drawing.Imaging.ImageFormat.Jpeg)
                        c.StoreFileData = ms.ToArray
                    End If
                ElseIf c.DB_FieldName & "" <> "" Then
                    ' Images with a field name are emptied. Images without one keep what they
                    ' show.
                    c.Image = Nothing
                    c.ImageLocation = ""
                    c.DB_ImageUrl = ""
                    c.StoreFileData = Nothing
                End If
            ElseIf TypeOf c Is EasyDocument Then
                ' A document is cleared unless it is copied or has no field name.
                If Not (Copy AndAlso c.DB_IsCopy) AndAlso c.DB_FieldName & "" <> "" Then c.Value(False) = Nothing
            End If
        Next
    End Sub

    ''' <summary>
    ''' Fills the editors whose selection is activated by Editor (DB_SelActiveByField) with the
    ''' fields of the source row Editor's value picks (the first row of its source table where its
    ''' source field equals the value). With OnlyEmpty, editors that already hold a value keep it.
    ''' </summary>
    Public Sub SelDataInfoToBaseItem(ByVal dw As DataWindow, ByVal Editor As Object, ByVal OnlyEmpty As Boolean)
        Try
            ' Without a source table and source field nothing is filled.
            If Trim(Editor.DB_SrcTable & "") = "" OrElse Trim(Editor.DB_SrcField & "") = "" Then Exit Sub
            ' Targets match Editor by either its field name or its control name, compared in
            ' lowercase.
            Dim FieldName As String = LCase(Trim(Editor.DB_FieldName & ""))
            Dim Name As String = LCase(Trim(Editor.Name & ""))
            Dim RS As DataRow = Nothing
            Dim Read As Boolean
            For Each c As Object In dw.ControlsX
                If c Is Editor OrElse Not IsFieldEditor(c) Then Continue For
                Dim ActiveBy As String = LCase(Trim(c.DB_SelActiveByField & ""))
                If ActiveBy = "" OrElse (ActiveBy <> FieldName AndAlso ActiveBy <> Name) Then Continue For
                ' With OnlyEmpty, a target that already holds a value keeps it.
                If OnlyEmpty AndAlso Not IsEmptyValue(c) Then Continue For
                ' The source row is fetched only once, when the first matching target appears. If
                ' no editor is activated by Editor, no query runs.
                If Not Read Then
                    Read = True
                    Dim v As Object = Editor.Value
                    ' Read is already True, so an empty Editor value ends the loop and leaves
                    ' every target unchanged.
                    If v Is Nothing OrElse Trim(v & "") = "" Then Exit For
                    Dim Mark As String = EasyFC.GetMark(Editor.DataType)
                    Dim AddWhere As String = Trim(Editor.DB_AttachFilter & "")
                    Select Case True
                        ' Filters with these prefixes are not plain conditions, so they are
                        ' dropped and only the source field test remains.
                        Case LCase(Strings.Left(AddWhere, 7)) = "select ", LCase(Strings.Left(AddWhere, 6)) = "order ", LCase(Strings.Left(AddWhere, 6)) = "query:", _
                             LCase(Strings.Left(AddWhere, 5)) = "bill:", LCase(Strings.Left(AddWhere, 11)) = "billdetail:", LCase(Strings.Left(AddWhere, 11)) = "billdetail.", _
                             LCase(Strings.Left(AddWhere, 6)) = "basic:", LCase(Strings.Left(AddWhere, 5)) = "list:"
                            AddWhere = ""
                    End Select
                    ' With a quote mark, table T_Cust, field FCode, value A01 and filter
                    ' FStatus=1, this reads Select Top 1 * from T_Cust Where FCode='A01' And
                    ' (FStatus=1).
                    RS = CnnAccount.GetSingleRow("Select Top 1 * from " & Editor.DB_SrcTable & " Where " & Editor.DB_SrcField & "=" & Mark & EasyFC.SQLEncode(v & "") & Mark & IIf(AddWhere <> "", " And (" & AddWhere & ")", ""))
                End If
                ' When no source row is found, no target changes.
                If RS Is Nothing Then Exit For
                Dim SrcField As String = Trim(c.DB_SrcField & "")
                ' The target's own DB_SrcField names its column, or else its field name. A column
                ' missing from the row leaves the target as it is, and Null becomes "".
                If SrcField = "" Then SrcField = c.DB_FieldName
                If RS.Table.Columns.IndexOf(SrcField) >= 0 Then
                    c.Value = EasyFC.IsNull(RS(SrcField), "", "")
                End If
            Next
        Catch ex As Exception
            MsgBox("程序错误来自过程SelDataInfoToBaseItem，错误信息：" & ex.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
        End Try
    End Sub

    ''' <summary>
    ''' Replaces every [Name] in a condition with the marked value of the field Name: a cell of the
    ''' current row when Grid has such a column, otherwise the record's editor. System values
    ''' (EasyWhere.SetSysPara) are replaced first.
    ''' </summary>
    Public Function SetDynFilter(ByVal dw As DataWindow, ByVal Grid As EasyGrid, ByVal DynFilter As String) As String
        ' System values are replaced before the bracket scan begins.
        DynFilter = EasyWhere.SetSysPara(DynFilter & "")
        Try
            Dim st As Integer = InStr(DynFilter, "[")
            While st > 0
                Dim stp As Integer = InStr(st + 1, DynFilter, "]")
                ' An unmatched "[" stops processing and leaves the rest of the text as written.
                If stp = 0 Then Exit While
                Dim fd As String = Mid(DynFilter, st + 1, stp - st - 1)
                Dim vl As String = ""
                Dim mk As String = "'"
                Dim col As Integer = -1
                ' A grid column wins over an editor of the same name. With no current row (Row <
                ' 0), the editor is used instead.
                If Grid IsNot Nothing Then col = Grid.Cols.IndexOf(fd, False)
                If col >= 0 AndAlso Grid.Row >= 0 Then
                    vl = Grid.Item(Grid.Row, col, EasyGrid.BufferNameEnum.PrimaryBuffer, True) & ""
                    mk = EasyFC.GetMark(Grid.Cols(col).FieldType)
                Else
                    Dim ed As Object = BaseItemEditor(dw, fd)
                    If ed IsNot Nothing Then
                        vl = ed.Value & ""
                        mk = EasyFC.GetMark(ed.DataType)
                    End If
                End If
                ' Marked values are SQL-encoded. An empty unmarked value becomes 0, so
                ' "FQty>[Qty]" turns into FQty>0.
                If mk <> "" Then
                    vl = EasyFC.SQLEncode(vl)
                ElseIf vl = "" Then
                    vl = "0"
                End If
                ' A mark already written around the brackets in the condition is not doubled.
                If st > 1 AndAlso Mid(DynFilter, st - 1, 1) = "'" Then mk = ""
                DynFilter = Strings.Left(DynFilter, st - 1) & mk & vl & mk & Mid(DynFilter, stp + 1)
                ' The search resumes after the inserted text, so a value that itself contains
                ' "[x]" is not replaced.
                st = InStr(st + Len(mk & vl & mk), DynFilter, "[")
            End While
        Catch ex As Exception
            MsgBox("动态过滤条件定义错误，信息：" & ex.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
        End Try
        Return DynFilter
    End Function
#End Region

#Region "打印格式"
    ''' <summary>
    ''' Lays out the print format FormatID of class Class (for template ParentID) on dw, as the
    ''' designer stored it in t_pnt_form and t_pnt_ctl_label, _base, _image, _line, _grid and
    ''' _gridcol: the page size, the fixed texts, the fields (by DB_FieldName, filled later by
    ''' SetPrintData), pictures, lines and the grids with their columns.
    ''' </summary>
    Public Sub LoadPrintTemplate(ByVal dw As DataWindow, ByVal [Class] As PrintTemplateClassEnum, ByVal ParentID As String, ByVal FormatID As String)
        ' Every control and lookup map is cleared, so the window holds only this format's items.
        dw.Page.Controls.Clear()
        dw.ControlsX.Clear()
        dw.ControlsBaseByFieldName.Clear()
        dw.ControlsBaseByName.Clear()
        dw.ControlsGridByName.Clear()
        dw.ControlsGridByUpdateTableName.Clear()
        ' One Where clause serves every table, with the FormatID quotes doubled. Class Other is
        ' not restricted by ParentID.
        Dim Where As String = " Where FClass=" & CInt([Class]) & " And FFormatID='" & Replace(FormatID, "'", "''") & "'"
        If [Class] <> PrintTemplateClassEnum.Other Then Where &= " And FParentID='" & Replace(ParentID, "'", "''") & "'"
        dw.m_TemplateID = FormatID
        ' Id 0 means no record is loaded yet.
        dw.m_CurDataID = 0
        Dim FontConverter As New System.Drawing.FontConverter
        Dim row As DataRow = CnnMain.GetSingleRow("Select * from t_pnt_form" & Where)
        If row IsNot Nothing Then
            dw.m_TemplateName = PntValue(row, "FFormatName", "")
            Dim w As Integer = PntValue(row, "FPageWidth", 0), h As Integer = PntValue(row, "FPageHeight", 0)
            ' The page size is applied only when both width and height are positive.
            If w > 0 AndAlso h > 0 Then dw.Page.AutoScrollMinSize = New Size(w, h)
        End If

        Dim dt As DataTable
        dt = PntTable("t_pnt_ctl_label", Where)
        For Each row In dt.Rows
            Dim item As New EasyLabel
            PntPlace(item, row, FontConverter)
            ' A label's text is FText, falling back to FCaption and then to "".
            item.Text = PntValue(row, "FText", PntValue(row, "FCaption", ""))
            item.AutoSize = False
            PntAdd(dw, item, "")
        Next
        dt = PntTable("t_pnt_ctl_base", Where)
        For Each row In dt.Rows
            Dim item As Object
            ' A missing or unknown FCtlClass gives a text box.
            Select Case PntValue(row, "FCtlClass", "TextBox")
                Case "CheckBox" : item = New EasyCheckBox
                Case "RadioButton" : item = New EasyRadioButton
                Case "BarCode" : item = New BarCode
                Case "BarCode2" : item = New BarCode2
                Case Else : item = New EasyTextBox
            End Select
            PntPlace(item, row, FontConverter)
            If TypeOf item Is EasyTextBox Then
                item.MultiLine = CBool(PntValue(row, "FMultiLine", False))
                item.LabelText = PntValue(row, "FLabelText", "")
                item.ShowLabel = CBool(PntValue(row, "FShowLabel", False))
                item.Format = PntValue(row, "FFormat", "")
                ' Text boxes of a print format are always read-only.
                item.ReadOnly = True
            End If
            ' Bar codes get no DataType or expression.
            If Not TypeOf item Is BarCode AndAlso Not TypeOf item Is BarCode2 Then
                item.DataType = CInt(PntValue(row, "FDataType", 1))
                item.DB_Expression = PntValue(row, "FExpression", "")
            End If
            item.DB_FieldName = PntValue(row, "FFieldName", "")
            item.DB_VisibleExpress = PntValue(row, "FVisibleExpress", "")
            ' Fields are registered under their field name for later filling.
            PntAdd(dw, item, item.DB_FieldName)
        Next
        dt = PntTable("t_pnt_ctl_image", Where)
        For Each row In dt.Rows
            Dim item As New EasyImage
            PntPlace(item, row, FontConverter)
            item.DB_FieldName = PntValue(row, "FFieldName", "")
            item.DB_StoreType = CShort(PntValue(row, "FStoreType", 0))
            item.DB_ServerStorePath = PntValue(row, "FServerStorePath", "")
            item.SizeMode = CInt(PntValue(row, "FSizeMode", PictureBoxSizeMode.Zoom))
            Dim b As Object = PntValue(row, "FImage", Nothing)
            ' An embedded picture is loaded only from non-empty bytes. The stream stays open, as
            ' Image.FromStream needs it for as long as the image is used.
            If TypeOf b Is Byte() AndAlso CType(b, Byte()).Length > 0 Then item.Image = Image.FromStream(New MemoryStream(CType(b, Byte())))
            PntAdd(dw, item, item.DB_FieldName)
        Next
        dt = PntTable("t_pnt_ctl_line", Where)
        For Each row In dt.Rows
            Dim item As New Line
            PntPlace(item, row, FontConverter)
            item.LineStyle = CInt(PntValue(row, "FLineStyle", 0))
            ' A line is at least 1 pixel wide.
            item.BorderWidth = Math.Max(1, CInt(PntValue(row, "FBorderWidth", 1)))
            ' The color is stored as an ARGB integer, black by default.
            item.BorderColor = Color.FromArgb(CInt(PntValue(row, "FBorderColor", Color.Black.ToArgb)))
            PntAdd(dw, item, "")
        Next
        dt = PntTable("t_pnt_ctl_grid", Where)
        For Each row In dt.Rows
            Dim item As New EasyGrid
            PntPlace(item, row, FontConverter)
            ' The grid gets CnnAccount but no data here, and it is neither editable nor updatable.
            item.Connection = CnnAccount
            item.UpdateTableName = PntValue(row, "FUpdateTableName", "")
            item.SourceString = PntValue(row, "FSourceString", "")
            item.AllowEditing = False
            item.AllowUpdate = False
            ' Columns are chosen by FGridID under the same Where as the grid.
            Dim cols As DataTable = PntTable("t_pnt_ctl_gridcol", Where & " And FGridID=" & CInt(PntValue(row, "FGridID", 0)))
            ' Columns are ordered by FIndex when that column exists, otherwise in table order.
            For Each cr As DataRow In cols.Select("", IIf(cols.Columns.IndexOf("FIndex") >= 0, "FIndex", ""))
                Dim col As EasyGrid.Column = item.Cols.Add
                col.FieldName = PntValue(cr, "FFieldName", "")
                col.Caption = PntValue(cr, "FCaption", col.FieldName)
                col.Width = CInt(PntValue(cr, "FWidth", 80))
                col.Visible = CBool(PntValue(cr, "FVisible", True))
                col.FieldType = CInt(PntValue(cr, "FDataType", 1))
                col.Format = PntValue(cr, "FFormat", "")
                col.Expression = PntValue(cr, "FExpression", "")
            Next
            cols.Dispose()
            PntAdd(dw, item, "")
            ' When two grids share a name or update table, the first one wins in the maps.
            If item.Name <> "" AndAlso Not dw.ControlsGridByName.ContainsKey(item.Name) Then dw.ControlsGridByName.Add(item.Name, item)
            If item.UpdateTableName <> "" AndAlso Not dw.ControlsGridByUpdateTableName.ContainsKey(item.UpdateTableName) Then dw.ControlsGridByUpdateTableName.Add(item.UpdateTableName, item)
        Next
        ' Only the last table in dt is disposed here.
        dt.Dispose()
    End Sub

    Private Function PntTable(ByVal Table As String, ByVal Where As String) As DataTable
        Try
            ' A failed query, such as a table this database lacks, gives an empty table, so that
            ' control kind is simply skipped.
            Return CnnMain.GetDataTable("Select * from " & Table & Where)
        Catch
            Return New DataTable
        End Try
    End Function

    ''' <summary>
    ''' A column of a print-format row, or Default where the row has no such column or it is Null.
    ''' </summary>
    Private Function PntValue(ByVal Row As DataRow, ByVal Column As String, ByVal [Default] As Object) As Object
        If Row.Table.Columns.IndexOf(Column) < 0 OrElse IsDBNull(Row(Column)) Then Return [Default]
        Return Row(Column)
    End Function

    ''' <summary>
    ''' The defaults are position 0,0 and size 100 by 20.
    ''' </summary>
    Private Sub PntPlace(ByVal Item As Object, ByVal Row As DataRow, ByVal FontConverter As System.Drawing.FontConverter)
        Item.Name = PntValue(Row, "FName", "")
        Item.Top = CInt(PntValue(Row, "FTop", 0))
        Item.Left = CInt(PntValue(Row, "FLeft", 0))
        Item.Width = CInt(PntValue(Row, "FWidth", 100))
        Item.Height = CInt(PntValue(Row, "FHeight", 20))
        Dim f As String = PntValue(Row, "FFont", "")
        ' The font comes from its text form, for example "Arial, 9pt".
        If f <> "" Then Item.Font = CType(FontConverter.ConvertFromString(f), Font)
        ' ForeColor is set only when the row has a non-null value for it.
        If Row.Table.Columns.IndexOf("FForeColor") >= 0 AndAlso Not IsDBNull(Row("FForeColor")) Then Item.ForeColor = Color.FromArgb(CInt(Row("FForeColor")))
        ' A missing FVisible means visible, and any non-zero value means visible.
        Item.Visible = CInt(PntValue(Row, "FVisible", 1)) <> 0
    End Sub

    Private Sub PntAdd(ByVal dw As DataWindow, ByVal Item As Object, ByVal FieldName As String)
        ' Controls enter ControlsX in the order loaded, which is the order ReadData fills them.
        ' The first control with a given name or field wins in the maps.
        dw.Page.Controls.Add(Item)
        dw.ControlsX.Add(Item)
        If FieldName <> "" AndAlso Not dw.ControlsBaseByFieldName.ContainsKey(FieldName) Then dw.ControlsBaseByFieldName.Add(FieldName, Item)
        If Item.Name <> "" AndAlso Not dw.ControlsBaseByName.ContainsKey(Item.Name) Then dw.ControlsBaseByName.Add(Item.Name, Item)
    End Sub
#End Region

End Module
