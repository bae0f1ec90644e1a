' Shows a selection or management window for a named table and returns the rows the user picked as
' a DataTable, or Nothing when a check fails or no window is shown. BaseSelect dispatches on the
' lower-cased, trimmed table name: auxiliary items, item groups, the public item list, and item
' classes looked up in t_ItemClass. Names found in neither place are resolved through
' t_view_mapping and handled by a recursive call. Each branch that passes the module-level Manager
' flag on to a form resets it to False right away, so that flag applies to only one window.
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports Easy.Win.EasyBase.ModMain
Imports Easy.Win.DB.basAdoConnection
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyUser.ModPassword
Imports Easy.Win.EasyUser
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop

Partial Module ModBase
    ''' <summary>
    ''' 选择对象的数据
    ''' </summary>
    ''' <param name="TableName">表名称</param>
    ''' <param name="FixedAttachFilter">固定附加条件</param>
    ''' <param name="TempAttachFilter">临时附加条件</param>
    ''' <param name="MultiSelect">是否多选</param>
    ''' <returns>选择的结果</returns>
    Public Function BaseSelect(ByVal TableName As String, Optional ByVal FixedAttachFilter As String = "", _
                       Optional ByVal TempAttachFilter As String = "", Optional ByVal MultiSelect As Boolean = False, _
                       Optional ByVal LocationCode As String = "", Optional ByVal ManageEnable As Boolean = True, _
                       Optional ByVal FormModal As FormShowConstants = FormShowConstants.vbModal, Optional ByVal Owner As Object = Nothing, _
                       Optional ByVal RetrieveAtOpen As RetrieveAtOpenEnum = RetrieveAtOpenEnum.None, Optional ByVal FilterProjID As String = Nothing, _
                      Optional ByVal FormBound As Object = Nothing _
                      , Optional ByVal FormBorderStyle As FormBorderStyle = FormBorderStyle.Sizable, Optional ByVal ShowToolBar As Boolean = True _
                      , Optional ByVal ShowStatusBar As Boolean = True, Optional ByRef ManagerForm As Form = Nothing, Optional CheckVisible As Boolean = True) As DataTable
        ' Holds the class key taken from FixedAttachFilter; the t_submessage and t_itemgroup
        ' branches cannot run without it.
        Dim TypeID As String
        Dim FrmAssistantManager As FrmAssistantItemManager
        Dim Dr As DataRow
        Dim SQLString As String
        ' Any path that leaves through Exit Select never assigns BaseSelect, so the caller gets
        ' Nothing and must handle that.
        Select Case LCase(Trim(TableName))
            Case "t_submessage"
                ' The type ID must appear as an FTypeID condition inside FixedAttachFilter; if it
                ' is missing, the empty result leads to the error message in the Else branch
                ' below.
                TypeID = GetFilterValueFromSQLWhere(FixedAttachFilter, "FTypeID")
                If TypeID <> "" Then
                    ' Hidden types are refused unless Manager is set or the caller passes
                    ' CheckVisible = False; the FVisible value from the query is used directly as
                    ' the condition.
                    If Not Manager AndAlso CheckVisible AndAlso Not CnnMain.GetSingleValue("Select FVisible from t_SubMesType Where FTypeID='" & Replace(TypeID, "'", "''") & "'") Then Exit Select
                    If Not EasyUser.CheckEnabledAssistantClass(TypeID, Easy.Win.EasyUser.Operate1Enum.View) Then Exit Select
                    FrmAssistantManager = New FrmAssistantItemManager
                    With FrmAssistantManager
                        .Manager = Manager
                        ' Manager mode always turns on multi-select, and Manager is then cleared
                        ' at once so later calls start in plain select mode.
                        .MultiSelect = MultiSelect Or Manager
                        Manager = False
                        .LocationCode = Trim(LocationCode)
                        ' The local setting defaults to 1, so disabled items are shown unless the
                        ' user saved a different value.
                        .ShowDisabled = IIf(Val(EasyUser.ReadLocalValue("EasyBase-ShowDisabledAss", 1)) = 1, True, False)
                        .ManageEnable = ManageEnable
                        ' When disabled rows are hidden, the query already has a Where clause, so
                        ' the fixed filter is joined with And; otherwise the filter starts the
                        ' Where clause itself.
                        .Grid.SourceString = "SELECT FID, FCode, FName, FTypeID,FDisabled FROM t_SubMessage " & _
                            IIf(.ShowDisabled = False, " Where FDisabled=0", "") & _
                              IIf(Trim(FixedAttachFilter) = "", "", IIf(.ShowDisabled = False, "And ", " Where ") & FixedAttachFilter) & _
                              "Order by FCode"
                        .TypeID = TypeID
                        Dim SqlStr As String
                        If EasyUser.IsDefaultLanguage Then
                            ' Each value placed in the SQL has single quotes doubled, so a type ID
                            ' such as O'B stays inside its literal.
                            SqlStr = "Select FName,FInput From t_SubMesType Where FTypeId='" & Replace(TypeID, "'", "''") & "'"
                        Else
                            ' For other languages the type name comes from t_LanguageData under
                            ' the key t_SubMesType.<TypeID>, and IsNull falls back to the base
                            ' FName when no translation row exists.
                            SqlStr = "Select IsNull(l.FText,a.FName) as FName,a.FInput From t_SubMesType a left outer join t_LanguageData l on l.FKey='t_SubMesType." & Replace(TypeID, "'", "''") & "' And l.FLanguageName='" & Replace(EasyUser.Language, "'", "''") & "' And l.FClass=1 Where a.FTypeId='" & Replace(TypeID, "'", "''") & "'"
                        End If
                        ' A missing t_SubMesType row means the type ID in the filter is invalid;
                        ' after the message the result stays Nothing.
                        Dr = CnnMain.GetSingleRow(SqlStr)
                        If Dr Is Nothing Then
                            MsgBox("指定辅助资料的分类项不存在，请检查！", MsgBoxStyle.Critical)
                            Exit Select
                        End If
                        ' FInput is converted to Short; a null value in that column would make
                        ' CShort throw.
                        .Input = CShort(Dr("FInput"))
                        .Text = EasyUser.GetLanguageText("Basic.ModBase.String1", "辅助资料管理") & "—" & Dr("FName")
                        ' When an owner is given it takes priority over FormModal and the form is
                        ' always shown modeless. Any FormModal value other than modal or modeless
                        ' gives a modal dialog that also appears in the taskbar.
                        If Owner Is Nothing Then
                            If FormModal = FormShowConstants.vbModal Then
                                .ShowDialog()
                            ElseIf FormModal = FormShowConstants.vbModeless Then
                                .Show()
                            Else
                                .ShowInTaskbar = True
                                .ShowDialog()
                            End If
                        Else
                            .Owner = Owner
                            .Show()
                        End If
                        ' ReturnDt is read right after Show or ShowDialog returns. For a modal
                        ' dialog this happens after the user closes it; for a modeless window it
                        ' happens at once, before any selection is made.
                        BaseSelect = .ReturnDt
                    End With
                    ' Only dialogs shown without an owner are disposed here. Windows that
                    ' are still open must stay alive after returning.
                    If Owner Is Nothing And FormModal <> FormShowConstants.vbModeless Then
                        ' Only the modal paths without an owner end here, so a form that is still
                        ' on screen is never disposed.
                        FrmAssistantManager.Dispose()
                        FrmAssistantManager = Nothing
                    End If
                Else
                    MsgBox("参数条件中没有指定辅助资料的分类项关键值，请检查！", MsgBoxStyle.Critical)
                    Exit Select
                End If
            Case "t_itemgroup"
                ' Item groups are keyed by an FItemClassID condition in the filter rather than by
                ' FTypeID.
                TypeID = GetFilterValueFromSQLWhere(FixedAttachFilter, "FItemClassID")
                If TypeID <> "" Then
                    If Not Manager AndAlso CheckVisible AndAlso Not CnnMain.GetSingleValue("Select FVisible from t_ItemClass Where FItemClassID='" & Replace(TypeID, "'", "''") & "'") Then Exit Select
                    If Not EasyUser.CheckEnabledBasicClass(TypeID, Easy.Win.EasyUser.Operate1Enum.View) Then Exit Select

                    Dim SqlStr As String
                    If EasyUser.IsDefaultLanguage Then
                        SqlStr = "Select FSQLTableName,FName,FRecordViewProtect,FGroupNodeFormat From t_ItemClass Where FItemClassID='" & Replace(TypeID, "'", "''") & "'"
                    Else
                        ' The translation key is t_ItemClass. followed by the class's SQL table
                        ' name, so translations are stored by table name and not by class ID.
                        SqlStr = "Select a.FSQLTableName,IsNull(l.FText,a.FName) as FName,a.FRecordViewProtect,a.FGroupNodeFormat From t_ItemClass a left outer join t_LanguageData l on l.FKey='t_ItemClass.'+a.FSQLTableName And l.FLanguageName='" & Replace(EasyUser.Language, "'", "''") & "' And l.FClass=1 Where a.FItemClassID='" & Replace(TypeID, "'", "''") & "'"
                    End If
                    Dr = CnnMain.GetSingleRow(SqlStr)
                    If Not Dr Is Nothing Then
                        ' Multi-select opens a node list dialog; single select goes through
                        ' NodeKeySelect on the class's own data table. Manager is not passed on or
                        ' reset on that second path.
                        If MultiSelect Then
                            Dim NodeListSelForm As frmNodeDataListSel = New frmNodeDataListSel
                            With NodeListSelForm
                                .TableName = TableName
                                .ItemClassID = TypeID
                                .ItemClassName = Dr("FName") & EasyUser.GetLanguageText("Basic.Component.BasicNodeTreeView.StrinFolder.String2", "组")
                                ' CInt fails if FRecordViewProtect is null, so item classes are
                                ' expected to fill that column.
                                .RecordViewProtect = CInt(Dr("FRecordViewProtect"))
                                .LocationCode = Trim(LocationCode)
                                .FixedAttachFilter = Trim(FixedAttachFilter)
                                .TempAttachFilter = TempAttachFilter
                                .ManageEnable = ManageEnable
                                .Manager = Manager
                                Manager = False
                                .GroupNodeFormat = Dr("FGroupNodeFormat")
                                .ShowDialog()
                                BaseSelect = .ReturnDt
                            End With
                            NodeListSelForm.Dispose()
                            NodeListSelForm = Nothing
                        Else
                            ' NodeKeySelect receives the table name from FSQLTableName, not the
                            ' t_itemgroup name that was passed in.
                            BaseSelect = NodeKeySelect(Dr("FSQLTableName"), False, ManageEnable, False)
                        End If
                    End If
                End If
            Case "t_item"
                ' Unlike the other branches, this one makes no visibility or permission check and
                ' always shows a modal dialog that it disposes itself.
                Dim FrmBasicItemSel As New frmBasicItemPublicSel
                With FrmBasicItemSel
                    .ManageEnable = ManageEnable
                    .FixedAttachFilter = FixedAttachFilter
                    .TempAttachFilter = TempAttachFilter
                    .LocationCode = LocationCode
                    .RetrieveAtOpenType = RetrieveAtOpen
                    .MultiSelect = MultiSelect
                    .ShowDialog()
                    BaseSelect = .ReturnDt
                    .Dispose()
                End With
                FrmBasicItemSel = Nothing
            Case Else
                Dim ItemClassID As String
                ' TableName is first matched as an SQL table name, for example t_Emp; if that
                ' gives an empty result it is tried again as a class ID.
                ItemClassID = CnnMain.GetSingleValue("Select FItemClassID from t_ItemClass Where FSQLTableName='" & Replace(TableName, "'", "''") & "'")
                ' Only if neither lookup finds a class does the code fall through to the view
                ' mapping in the Else branch.
                If ItemClassID = "" Then ItemClassID = CnnMain.GetSingleValue("Select FItemClassID from t_ItemClass Where FItemClassID='" & Replace(TableName, "'", "''") & "'")
                If ItemClassID <> "" Then
                    If Not Manager AndAlso CheckVisible AndAlso Not CnnMain.GetSingleValue("Select FVisible from t_ItemClass Where FItemClassID='" & Replace(ItemClassID, "'", "''") & "'") Then Exit Select
                    If EasyUser.IsDefaultLanguage Then
                        SQLString = "Select FItemClassID,FDataStyle,FName,FAllowGroup,FGroupTableName,FGroupNodeFormat,FCheckActive,FRecordViewProtect,FRetrieveAtOpen From t_ItemClass Where  FItemClassID = '" & Replace(ItemClassID, "'", "''") & "'"
                    Else
                        SQLString = "Select a.FItemClassID,a.FDataStyle,IsNull(l.FText,a.FName) as FName,a.FAllowGroup,a.FGroupTableName,a.FGroupNodeFormat,a.FCheckActive,a.FRecordViewProtect,a.FRetrieveAtOpen From t_ItemClass a left outer join t_LanguageData l on l.FKey='t_ItemClass.'+a.FSQLTableName And l.FLanguageName='" & Replace(EasyUser.Language, "'", "''") & "' And l.FClass=1 Where a.FItemClassID = '" & Replace(ItemClassID, "'", "''") & "'"
                    End If
                    Dr = CnnMain.GetSingleRow(SQLString)
                    If Not Dr Is Nothing Then
                        ' Permission is checked on the class ID read from the row, so a call made
                        ' by table name and one made by class ID get the same check.
                        If Not EasyUser.CheckEnabledBasicClass(Dr("FItemClassID"), Easy.Win.EasyUser.Operate1Enum.View) Then Exit Select
                        ' FDataStyle 0 selects the flat grid manager; any other value selects the
                        ' tree-node style handled in the Else branch.
                        If Dr("FDataStyle") = 0 Then
                            Dim FrmBasicManager As New BasicItemManagerForm
                            ' ManagerForm is ByRef, so the caller gets the form reference before
                            ' it is shown, which is the only way to reach a modeless or embedded
                            ' instance later.
                            ManagerForm = FrmBasicManager

                            With FrmBasicManager
                                .Manager = Manager
                                .MultiSelect = MultiSelect Or Manager
                                Manager = False
                                .TableName = Trim(TableName)
                                .AllowGroup = Dr("FAllowGroup")
                                .GroupTableName = Trim(Dr("FGroupTableName"))
                                .RecordViewProtect = CInt(Dr("FRecordViewProtect"))
                                .LocationCode = Trim(LocationCode)
                                .RetrieveAtOpenType = RetrieveAtOpen
                                .RetrieveAtOpen = Dr("FRetrieveAtOpen")
                                .FixedAttachFilter = Trim(FixedAttachFilter)
                                .TempAttachFilter = TempAttachFilter
                                .ManageEnable = ManageEnable
                                .ItemClassID = Dr("FItemClassID")
                                .ItemClassName = Dr("FName")
                                .CheckActive = Dr("FCheckActive")
                                .FilterProjID = FilterProjID
                                ' In a modeless call, a Form-typed MdiParent makes the window an
                                ' MDI child. Any other non-Nothing MdiParent is used as the owner
                                ' only when the caller gave none, which moves the call into the
                                ' owner path below.
                                If FormModal = FormShowConstants.vbModeless AndAlso Not MdiParent Is Nothing Then
                                    If TypeOf MdiParent Is Form Then
                                        .MdiParent = MdiParent
                                    Else
                                        If Owner Is Nothing Then Owner = MdiParent
                                    End If
                                End If
                                If Owner Is Nothing Then

                                    ' The saved size keys add -Sel in select mode, so manager and
                                    ' selector windows keep separate sizes. For example, t_Emp in
                                    ' select mode reads EasyBase-t_Emp-FormWidth-Sel, and the
                                    ' current width is used when nothing is stored.
                                    .Width = Val(EasyUser.ReadLocalValue("EasyBase-" & TableName & "-FormWidth" & IIf(.Manager, "", "-Sel"), .Width))
                                    .Height = Val(EasyUser.ReadLocalValue("EasyBase-" & TableName & "-FormHeight" & IIf(.Manager, "", "-Sel"), .Height))
                                    ' The window state defaults to 0, which is
                                    ' FormWindowState.Normal.
                                    .WindowState = CInt(Val(EasyUser.ReadLocalValue("EasyBase-" & TableName & "-FormWindowState" & IIf(.Manager, "", "-Sel"), 0)))

                                    If FormModal = FormShowConstants.vbModal Then
                                        .ShowDialog()
                                    ElseIf FormModal = FormShowConstants.vbModeless Then
                                        .Show()
                                    Else
                                        .ShowInTaskbar = True
                                        .ShowDialog()
                                    End If
                                Else
                                    ' FormBound is late-bound; it only needs Top, Left, Width and
                                    ' Height members. When it is given, those bounds replace the
                                    ' saved size and the border and toolbar options take effect.
                                    If FormBound Is Nothing Then
                                        .Width = Val(EasyUser.ReadLocalValue("EasyBase-" & TableName & "-FormWidth", .Width))
                                        .Height = Val(EasyUser.ReadLocalValue("EasyBase-" & TableName & "-FormHeight", .Height))
                                        .WindowState = CInt(Val(EasyUser.ReadLocalValue("EasyBase-" & TableName & "-FormWindowState", 0)))
                                    Else
                                        .FormBorderStyle = FormBorderStyle
                                        ' A fixed single border also removes the maximize and
                                        ' minimize buttons; a borderless form loses its own close
                                        ' button, so the host must close it.
                                        If FormBorderStyle = FormBorderStyle.FixedSingle Then
                                            .MaximizeBox = False
                                            .MinimizeBox = False
                                        ElseIf FormBorderStyle = FormBorderStyle.None Then
                                            .cmdClose.Visible = False
                                        End If
                                        .C1CommandDock1.Visible = ShowToolBar
                                        .StatusStrip1.Visible = ShowStatusBar
                                        ' Manual start position is required, otherwise WinForms
                                        ' would ignore the Top and Left set next.
                                        .StartPosition = FormStartPosition.Manual
                                        .Top = FormBound.Top
                                        .Left = FormBound.Left
                                        .Width = FormBound.Width
                                        .Height = FormBound.Height
                                        .ShowInTaskbar = False
                                    End If
                                    If Owner Is Nothing Then
                                        .Show()
                                    Else
                                        .ShowInTaskbar = False
                                        ' The owner decides how the form is hosted: a Form owns a
                                        ' floating window; a Panel gets the form as a
                                        ' non-top-level child that fills it; anything else is
                                        ' treated late-bound as an object with a TabPages
                                        ' collection.
                                        If TypeOf (Owner) Is Form Then
                                            .Show(Owner)
                                        ElseIf TypeOf (Owner) Is Panel Then
                                            ' TopLevel must be False before the form can be added
                                            ' to a panel's Controls, because WinForms refuses to
                                            ' add a top-level control as a child.
                                            .TopLevel = False
                                            .Dock = System.Windows.Forms.DockStyle.Fill
                                            .Show()
                                            Owner.Controls.Add(FrmBasicManager)
                                        Else
                                            ' In a tab host, the whole status strip is hidden when
                                            ' the module-level StatusBarStatePanel is set;
                                            ' otherwise only the client, account and user labels
                                            ' are hidden.
                                            If Not StatusBarStatePanel Is Nothing Then
                                                .StatusStrip1.Visible = False
                                            Else
                                                .stbClientName.Visible = False
                                                .stbAccountName.Visible = False
                                                .stbUserName.Visible = False
                                            End If
                                            Owner.TabPages.Add(FrmBasicManager)
                                        End If
                                    End If
                                End If
                                BaseSelect = .ReturnDt
                            End With
                            ' The form is disposed only after a modal display with no owner;
                            ' windows that are modeless, embedded or owned stay alive and are
                            ' still referenced through ManagerForm.
                            If Owner Is Nothing And FormModal <> FormShowConstants.vbModeless Then
                                FrmBasicManager.Dispose()
                                FrmBasicManager = Nothing
                            End If
                        Else
                            ' Tree-style classes match the t_itemgroup handling, except that the
                            ' node list gets the class's active check and open-time retrieval
                            ' settings, and NodeKeySelect gets the name the caller passed in.
                            If MultiSelect Then
                                Dim NodeListSelForm As New frmNodeDataListSel
                                With NodeListSelForm
                                    .TableName = TableName
                                    .ItemClassID = Dr("FItemClassID")
                                    .ItemClassName = Dr("FName")
                                    .CheckActive = Dr("FCheckActive")
                                    .RecordViewProtect = CInt(Dr("FRecordViewProtect"))
                                    .LocationCode = Trim(LocationCode)
                                    .RetrieveAtOpenType = RetrieveAtOpen
                                    .RetrieveAtOpen = Dr("FRetrieveAtOpen")
                                    .FixedAttachFilter = Trim(FixedAttachFilter)
                                    .TempAttachFilter = TempAttachFilter
                                    .ManageEnable = ManageEnable
                                    .Manager = Manager
                                    Manager = False
                                    .GroupNodeFormat = Dr("FGroupNodeFormat")
                                    .ShowDialog()
                                    BaseSelect = .ReturnDt
                                End With
                                NodeListSelForm.Dispose()
                                NodeListSelForm = Nothing
                            Else
                                BaseSelect = NodeKeySelect(TableName, False, ManageEnable, False)
                            End If
                        End If
                    End If
                Else
                    Dim TableDr As DataRow
                    ' Names that are not item classes may be views mapped to a real table, with an
                    ' optional FFilter list of class IDs.
                    TableDr = CnnMain.GetSingleRow("Select FTableName,FFilter from t_view_mapping Where FViewName='" & Replace(TableName, "'", "''") & "'")
                    If Not TableDr Is Nothing Then
                        If FixedAttachFilter <> "" Then
                            ' Filters written against the view are rewritten as FID subqueries on
                            ' the mapped table. For example, view v_Cust mapped to t_Item with
                            ' filter FCode='A' becomes t_Item.FID In (Select FID from v_Cust Where
                            ' FCode='A').
                            FixedAttachFilter = TableDr("FTableName") & ".FID In (Select FID from " & TableName & " Where " & FixedAttachFilter & ")"
                        End If
                        If TempAttachFilter <> "" Then
                            TempAttachFilter = TableDr("FTableName") & ".FID In (Select FID from " & TableName & " Where " & TempAttachFilter & ")"
                        End If
                        If TableDr("FFilter") = "" Then
                            ' This recursive call drops RetrieveAtOpen, FilterProjID, FormBound,
                            ' the border and bar options, and CheckVisible, so they take their
                            ' defaults; only ManagerForm is passed through.
                            BaseSelect = BaseSelect(TableDr("FTableName"), FixedAttachFilter, TempAttachFilter, MultiSelect, _
                                                   LocationCode, ManageEnable, FormModal, Owner, ManagerForm:=ManagerForm)
                        Else
                            Select Case LCase(TableDr("FTableName"))
                                Case "t_item"
                                    ' For t_Item, FFilter is treated as a class ID list and placed
                                    ' first. For example, FFilter 1,2 with the rewritten filter F
                                    ' gives t_Item.FItemClassID In (1,2) And F. ManagerForm is not
                                    ' passed on this path.
                                    BaseSelect = BaseSelect(TableDr("FTableName"), "t_Item.FItemClassID In (" & TableDr("FFilter") & ")" & IIf(FixedAttachFilter = "", "", " And " & FixedAttachFilter), TempAttachFilter, _
                                                        MultiSelect, LocationCode, ManageEnable, FormModal, Owner)
                                Case Else
                                    ' For other mapped tables FFilter is not applied; the call
                                    ' only forwards the rewritten filters and ManagerForm.
                                    BaseSelect = BaseSelect(TableDr("FTableName"), FixedAttachFilter, TempAttachFilter, _
                                                        MultiSelect, LocationCode, ManageEnable, FormModal, Owner, ManagerForm:=ManagerForm)
                            End Select
                        End If
                    Else
                        ' The name matched no item class and no view mapping, so only a message is
                        ' shown and Nothing is returned.
                        MsgBox("指定的对象表不存在，请检查！", MsgBoxStyle.Critical)
                    End If
                End If
        End Select
    End Function
End Module
