' Opens selection and management dialogs for basic-data tables described by rows in t_ItemClass.
' Display names come from t_LanguageData when the user is not on the default language.
' BaseSelectSingle returns one chosen integer ID. NodeKeySelect checks view permission, then hands
' off to BaseSelect, a multi-select list form or a node tree form, and returns that form's
' DataTable. NodeKeyManager sets the shared Manager flag around NodeKeySelect so the forms open in
' manager mode. Option Compare Text makes this file's string comparisons case-insensitive.
Option Compare Text

Imports Easy.Win.EasyBase.FrmBasicForm
Imports Easy.Win.EasyBase.Win1070FormManager
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyUser

Partial Module ModBase

    ''' <summary>
    ''' Returns the chosen ID, or 0 when the dialog is not confirmed or the table has no t_ItemClass
    ''' row, since Exit Function leaves the Integer result at its default.
    ''' </summary>
    Function BaseSelectSingle(ByVal TableName As String, Optional ByVal FixedAttachFilter As String = "", _
                              Optional ByVal TempAttachFilter As String = "", _
                              Optional ByVal DefaultValue As Integer = 0, Optional ByVal DataName As String = Nothing, Optional ByVal ManageEnable As Boolean = True, Optional ByVal ColumnInfo As String = "") As Integer
        Dim FormPC As frmBasicSelectSingle
        Dim Dr As DataRow, SQL As String
        Dim ReturnValue As Integer = 0

        ' t_Item skips the metadata lookup, so it never reports a missing table and takes its
        ' caption from a language resource.
        If LCase(TableName) = "t_item" Then
            If DataName = "" Then
                DataName = EasyUser.GetLanguageText("Basic.frmBasicItemManager.String1", "基础资料")
            End If
        Else
            If EasyUser.IsDefaultLanguage Then
                ' Doubling single quotes keeps the table name inside the SQL string literal.
                SQL = "Select FItemClassID, FDataStyle,FName,FAllowGroup,FGroupTableName,FCheckActive,FRecordViewProtect From t_ItemClass Where FSQLTableName = '" & Replace(TableName, "'", "''") & "'"
            Else
                ' The left outer join keeps the class row when no translation exists, and IsNull
                ' then falls back to the stored FName.
                SQL = "Select a.FItemClassID, a.FDataStyle,IsNull(l.FText,a.FName) as FName,a.FAllowGroup,a.FGroupTableName,a.FCheckActive,a.FRecordViewProtect From t_ItemClass a" _
                    & " left outer join t_LanguageData l on l.FKey='t_ItemClass.'+a.FSQLTableName And l.FLanguageName='" & Replace(EasyUser.Language, "'", "''") & "' And l.FClass=1" _
                    & " Where a.FSQLTableName = '" & Replace(TableName, "'", "''") & "'"
            End If
            Dr = CnnMain.GetSingleRow(SQL)
            If Dr IsNot Nothing Then
                If DataName = "" Then
                    DataName = CStr(Dr("FName"))
                End If
            Else
                MsgBox("指定的对象表不存在，请检查！", MsgBoxStyle.Critical)
                Exit Function
            End If
        End If



        FormPC = New frmBasicSelectSingle
        FormPC.Text = EasyUser.GetLanguageText("Basic.ModBase.String2", "选择") & DataName
        ' This parses as (ColumnInfo = "") = False, so column layout is applied only for non-empty
        ' text. A Nothing value counts as empty here.
        If ColumnInfo = "" = False Then FormPC.BasicDataComboBox1.Cols.FromString(ColumnInfo)
        FormPC.BasicDataComboBox1.FixedAttachFilter = FixedAttachFilter
        FormPC.BasicDataComboBox1.TempAttachFilter = TempAttachFilter
        FormPC.BasicDataComboBox1.TableName = TableName
        ' The default selection travels to the form through Tag rather than through Value.
        FormPC.BasicDataComboBox1.Tag = DefaultValue
        FormPC.BasicDataComboBox1.ManageEnable = ManageEnable
        FormPC.BasicDataComboBox1.LabelText = DataName & "："
        If FormPC.ShowDialog() = DialogResult.OK Then
            ' Value is read only after OK, so Cancel or closing the form yields 0.
            ReturnValue = CInt(FormPC.BasicDataComboBox1.Value)
        End If
        FormPC.Dispose()
        FormPC = Nothing

        Return ReturnValue
    End Function

    ''' <summary>
    ''' The flag is reset afterwards so later plain selections do not inherit manager mode.
    ''' </summary>
    Sub NodeKeyManager(ByVal TableName As String, Optional ByVal Multi As Boolean = False)
        Manager = True
        NodeKeySelect(TableName, , , Multi)
        Manager = False
    End Sub
    ''' <summary>
    ''' 建立具有 Node 特性的数据表的管理窗口
    ''' </summary>
    ''' <param name="TableName">基础资料表名称</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function NodeKeySelect(ByVal TableName As String, Optional ByVal MustSelLeaf As Boolean = False, Optional ByVal ManageEnable As Boolean = True, Optional ByVal MultiSelect As Boolean = False) As DataTable
        Dim DT As DataTable
        Dim SQL As String, dr As DataRow
        Dim NodeFullTree As FrmBasicNodeManager
        Dim NodeDataListSel As frmNodeDataListSel

        ' The column list must include FGroupTableName, FNodeKeyLength and FGroupNodeFormat, which
        ' the tree form setup below reads.
        If EasyUser.IsDefaultLanguage Then
            SQL = "Select FItemClassID,FDataStyle,FGroupTableName,FNodeKeyLength,FGroupNodeFormat,FName,FRecordViewProtect From t_ItemClass Where  " _
                    & "FSQLTableName = '" & Replace(TableName, "'", "''") & "'"
        Else
            SQL = "Select a.FItemClassID,a.FDataStyle,a.FGroupTableName,a.FNodeKeyLength,a.FGroupNodeFormat,IsNull(l.FText,a.FName) as FName,a.FRecordViewProtect From t_ItemClass a" _
                & " left outer join t_LanguageData l on l.FKey='t_ItemClass.'+a.FSQLTableName And l.FLanguageName='" & Replace(EasyUser.Language, "'", "''") & "' And l.FClass=1" _
                & " Where a.FSQLTableName = '" & Replace(TableName, "'", "''") & "'"
        End If
        dr = CnnMain.GetSingleRow(SQL)
        ' Returns Nothing after the message, so callers must handle a null DataTable.
        If dr Is Nothing Then
            MsgBox("指定的对象表不存在，请检查！", MsgBoxStyle.Critical)
            Exit Function
        End If

        ' With FDataStyle 0, the permission check targets the grouping. For t_ItemGroup it checks
        ' the class's own ID with an extra True argument. Otherwise it checks the class registered
        ' for the group table. Other styles check the class of TableName itself.
        If dr("FDataStyle") = 0 Then
            If LCase(Trim(CStr(dr("FGroupTableName")))) = "t_itemgroup" Then
                If EasyUser.CheckEnabledBasicClass(CStr(dr("FItemClassID")), Operate1Enum.View, True) = False Then
                    Exit Function
                End If
            Else
                If EasyUser.CheckEnabledBasicClass(CStr(CnnMain.GetSingleValue("Select FItemClassID From t_ItemClass Where FSQLTableName = '" & Replace(Trim(CStr(dr("FGroupTableName"))), "'", "''") & "'")), Operate1Enum.View) = False Then
                    Exit Function
                End If
            End If
        Else
            If EasyUser.CheckEnabledBasicClass(CStr(CnnMain.GetSingleValue("Select FItemClassID From t_ItemClass Where FSQLTableName = '" & Replace(TableName, "'", "''") & "'")), Operate1Enum.View) = False Then
                Exit Function
            End If
        End If



        ' The tree form is created before the branches that return early, so each of those
        ' branches disposes it before returning.
        NodeFullTree = New FrmBasicNodeManager
        With NodeFullTree
            .Manager = Manager
            If dr("FDataStyle") = 0 Then
                .GroupTableName = Trim(dr("FGroupTableName"))
                If LCase(Trim(CStr(dr("FGroupTableName")))) <> "t_itemgroup" Then
                    ' If the group table's own class has FDataStyle 1, dr is replaced with that
                    ' class's row. The tree then shows the group class's ID, name, key length and
                    ' format. Any other style delegates to BaseSelect on the group table.
                    If CnnMain.GetSingleValue("Select FDataStyle from t_ItemClass Where FSQLTableName='" & Replace(CStr(dr("FGroupTableName")), "'", "''") & "'") = 1 Then
                        If EasyUser.IsDefaultLanguage Then
                            ' The right-hand side reads the old dr before the assignment replaces
                            ' it, so the group table name is taken from the original row.
                            dr = CnnMain.GetSingleRow("Select FItemClassID,FNodeKeyLength,FName,FGroupNodeFormat,FRecordViewProtect From t_ItemClass Where  " _
                                                      & "FSQLTableName = '" & Replace(Trim(CStr(dr("FGroupTableName"))), "'", "''") & "'")
                        Else
                            dr = CnnMain.GetSingleRow("Select a.FItemClassID,a.FNodeKeyLength,IsNull(l.FText,a.FName) as FName,a.FGroupNodeFormat,a.FRecordViewProtect From t_ItemClass a" _
                                & " left outer join t_LanguageData l on l.FKey='t_ItemClass.'+a.FSQLTableName And l.FLanguageName='" & Replace(EasyUser.Language, "'", "''") & "' And l.FClass=1" _
                                & " Where  a.FSQLTableName = '" & Replace(Trim(CStr(dr("FGroupTableName"))), "'", "''") & "'")
                        End If
                    Else
                        DT = BaseSelect(CStr(dr("FGroupTableName")), , , MultiSelect)
                        NodeFullTree.Dispose()
                        NodeFullTree = Nothing
                        Return DT
                    End If
                Else
                    ' Multi-selection over t_ItemGroup uses the list form instead of the tree. Its
                    ' caption is the class name plus a localized group suffix.
                    If MultiSelect Then
                        NodeDataListSel = New frmNodeDataListSel
                        With NodeDataListSel
                            .TableName = "t_ItemGroup"
                            .ItemClassID = CStr(dr("FItemClassID"))
                            .ItemClassName = dr("FName") & EasyUser.GetLanguageText("Basic.Component.BasicNodeTreeView.StrinFolder.String2", "组")
                            .RecordViewProtect = dr("FRecordViewProtect")
                            .ManageEnable = ManageEnable
                            .Manager = Manager
                            .GroupNodeFormat = CStr(dr("FGroupNodeFormat"))
                            ' ShowDialog blocks until the form closes, so ReturnDt is read only
                            ' afterwards.
                            .ShowDialog()
                            DT = .ReturnDt
                        End With
                        NodeDataListSel.Dispose()
                        NodeDataListSel = Nothing
                        NodeFullTree.Dispose()
                        NodeFullTree = Nothing
                        Return DT
                    End If
                End If
            Else
                ' For non-zero data styles the table is its own grouping source.
                .GroupTableName = Trim(TableName)
            End If

            ' dr is either the original class row or the group class row swapped in above, and
            ' both queries select these columns.
            .ItemClassID = dr("FItemClassID")
            .ItemClassName = dr("FName")
            .NodeKeyLength = dr("FNodeKeyLength")
            .GroupNodeFormat = CStr(dr("FGroupNodeFormat"))
            .ManageEnable = ManageEnable
            .MustSelLeaf = MustSelLeaf
            .RecordViewProtect = dr("FRecordViewProtect")
            .ShowDialog()
            ' ReturnDT is whatever the tree form left after closing, so it may be Nothing if
            ' nothing was chosen.
            DT = .ReturnDT
        End With
        NodeFullTree.Dispose()
        NodeFullTree = Nothing
        ' Manager is cleared only on this path; early returns above leave it as set, and
        ' NodeKeyManager resets it itself.
        Manager = False

        Return DT
    End Function

    ''' <summary>
    ''' Convenience overload that runs GetBasicSQL against the main connection CnnMain.
    ''' </summary>
    Function GetBasicSQL(ByVal ItemClassID As String, Optional ByVal ExceptImageColumn As Boolean = True, Optional ByVal ShowNodeDataFullPath As Boolean = False, Optional ByVal JoinPublicTable As Boolean = False) As String
        Return GetBasicSQL(CnnMain, ItemClassID, ExceptImageColumn, ShowNodeDataFullPath, JoinPublicTable)
    End Function

End Module
