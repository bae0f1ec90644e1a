Imports System.ComponentModel

Partial Public Class BasicDataWindow
    Inherits MiriBex.DataWindow

    ''' <summary>
    ''' Blank until the AfterLoadTemplate handler fills it (unless another class in the assembly
    ''' sets it first). It is the key in every t_ItemClass and t_ItemPropDesc query here, and every
    ''' handler argument object receives it.
    ''' </summary>
    Friend m_ItemClassID As String
    ''' <summary>
    ''' Passed to the BasicBeforeAdd handler and overwritten with whatever ParentID the handler
    ''' hands back. AfterSave declares a local of the same name, so the save path reads the
    ''' FParentID editor and not this field.
    ''' </summary>
    Friend ParentID As Integer

    ''' <summary>
    ''' Read from FDataStyle. BuildPrimaryKey treats 0 as flat and any other value as tree.
    ''' AfterSave and BeforeSave run their tree logic only when it equals 1.
    ''' </summary>
    Private DataStyle As Integer
    ''' <summary>
    ''' Depth is measured by dividing a key's length by this value. For example, with 3 the key
    ''' "001002" is 2 levels deep.
    ''' </summary>
    Private NodeKeyLength As Integer '组别代码长度
    ''' <summary>
    ''' Refreshed by BeforeSave only for tree data (DataStyle 1). BuildPrimaryKey and AfterSave read
    ''' whatever value the latest BeforeSave left here.
    ''' </summary>
    Private ParentNodeKey As String '编辑时父组NodeKey
    ''' <summary>
    ''' The value 2 makes AfterSave carry FViewableUsers into both t_Item and the update table.
    ''' Other values skip that column entirely.
    ''' </summary>
    Private RecordViewProtect As Short '是否要保护浏览权限

    ''' <summary>
    ''' Loaded from FCheckActive. When True, AfterLoadTemplate looks up the FCheck editor and stores
    ''' it in Check_Editor.
    ''' </summary>
    Public CheckActive As Boolean
    ''' <summary>
    ''' Stays Nothing when approval is off or the template has no FCheck editor. BeforeEdit then
    ''' never applies the approved-record lock.
    ''' </summary>
    Public Check_Editor As Object
    ''' <summary>
    ''' When False, BeforeEdit refuses edits on a record whose FCheck editor holds 1.
    ''' </summary>
    Public EditableAfterCheck As Boolean
    ''' <summary>
    ''' Result of checking the class's FEditableUsers for the current user. It stays False if the
    ''' class row is missing, which makes BeforeEdit cancel every edit.
    ''' </summary>
    Public Editable As Boolean

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Hidden from the property grid and IntelliSense while still forwarding straight to the base
    ''' property, so the key is effectively fixed by the base window.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> _
    Public Overloads Property DBPrimaryKey() As String
        Get
            Return MyBase.DBPrimaryKey
        End Get
        Set(ByVal Value As String)
            MyBase.DBPrimaryKey = Value
        End Set
    End Property

    ''' <summary>
    ''' Same pass-through and hiding as DBPrimaryKey, applied to the user-facing key.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> _
    Public Overloads Property UserPrimaryKey() As String
        Get
            Return MyBase.UserPrimaryKey
        End Get
        Set(ByVal Value As String)
            MyBase.UserPrimaryKey = Value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the resolved item class ID read-only. It is blank until a template has loaded.
    ''' </summary>
    Public ReadOnly Property ItemClassID() As String
        Get
            Return m_ItemClassID
        End Get
    End Property

    ''' <summary>
    ''' Runs after a template loads. It resolves the item class, loads its settings into the fields
    ''' above, and then limits visibility and editability of protected columns per user. Everything
    ''' else in the class reads the fields set here.
    ''' </summary>
    Private Sub BasicDataWindow_AfterLoadTemplate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.AfterLoadTemplate
        Dim Row As DataRow

        ' A class ID set beforehand is kept as is. Otherwise TemplateID is tried first, and if
        ' t_ItemClass has no row with that ID, the class whose FSQLTableName equals
        ' UpdateTableName is used instead.
        If m_ItemClassID = "" Then
            m_ItemClassID = TemplateID
            If CnnMain.GetSingleValue("Select count(*) from t_ItemClass Where FItemClassID='" + m_ItemClassID + "'") = 0 Then
                m_ItemClassID = CType(CnnMain.GetSingleValue("Select FItemClassID from t_ItemClass Where FSQLTableName='" + UpdateTableName + "'"), String)
            End If
        End If

        ' FUpdateType is cast to ModificationEnum and stored in Modification. AfterSave uses that
        ' to choose between delete-then-insert and update for t_Item.
        Row = CnnMain.GetSingleRow("Select FDataStyle,FCodeType,FNodeKeyLength,FGroupCodeRule,FRecordViewProtect,FCheckActive,FEditableAfterCheck,FEditableUsers,FUpdateType from t_ItemClass Where FItemClassID='" + m_ItemClassID + "'")
        If Not Row Is Nothing Then
            Modification = CType(Row.Item("FUpdateType"), Easy.Win.EasyGrid.ModificationEnum)
            DataStyle = CType(Row.Item("FDataStyle"), Integer)
            NodeKeyLength = CType(Row.Item("FNodeKeyLength"), Integer)
            RecordViewProtect = CType(Row.Item("FRecordViewProtect"), Short)
            CheckActive = CType(Row.Item("FCheckActive"), Boolean)
            ' Approval needs a bound FCheck checkbox. Without one the user is warned once at load
            ' and editing carries on with no approval lock.
            If CheckActive Then
                Check_Editor = BaseItemEditor("FCheck")
                If Check_Editor Is Nothing Then
                    MsgBox("请在模板上添加FCheck绑定复选框对象才能启用审批功能！", MsgBoxStyle.Exclamation, "提示")
                End If
            End If
            EditableAfterCheck = CType(Row.Item("FEditableAfterCheck"), Boolean)
            ' Argument 0 is passed to CheckEnabled with the class's editable-users value. The
            ' Boolean result drives the whole-record edit gate in BeforeEdit.
            Editable = EasyUser.CheckEnabled(Row.Item("FEditableUsers"), 0)
        Else
            ' With no class row, every settings field keeps its default (DataStyle 0,
            ' NodeKeyLength 0, Editable False). Loading still continues to the column protection
            ' below.
            MsgBox("无效基础数据表！")
        End If

        Dim Table As DataTable, ItemEditor As Object
        ' Only columns marked FProtect=1 in t_ItemPropDesc are processed. Columns with no matching
        ' editor on the template are skipped.
        Table = CnnMain.GetDataTable("Select FSQLColumnName,FViewableUsers,FEditableUsers from t_ItemPropDesc Where FItemClassID='" + m_ItemClassID + "' And FProtect=1")
        For Each Row In Table.Rows
            ItemEditor = BaseItemEditor(CType(Row.Item("FSQLColumnName"), String))
            If Not ItemEditor Is Nothing Then
                ' Visibility can only be taken away here: an editor already hidden is never shown.
                ' Editability, however, is overwritten for every protected column, whatever value
                ' the template gave it.
                If ItemEditor.DB_Visible > 0 Then
                    If Not EasyUser.CheckEnabled(Row.Item("FViewableUsers"), 0) Then
                        ItemEditor.DB_Visible = 0
                    End If
                End If
                ItemEditor.DB_Editable = EasyUser.CheckEnabled(Row.Item("FEditableUsers"), 0)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Cancels editing when the user may not edit this class. Example: Editable True,
    ''' EditableAfterCheck False, and the FCheck editor showing 1, so the edit is cancelled because
    ''' the record is approved. With EditableAfterCheck True, the checkbox is ignored.
    ''' </summary>
    Private Sub BasicDataWindow_BeforeEdit(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.BeforeEdit
        e.Cancel = Not Editable
        If Not e.Cancel AndAlso Not EditableAfterCheck AndAlso Not Check_Editor Is Nothing Then
            If Check_Editor.Value = 1 Then
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Supplies the new FID (add only) and the validated FCode for the record being saved. The
    ''' class row is re-read on every call, and it sets e.Build to True even when that row is
    ''' missing.
    ''' </summary>
    Private Sub BasicDataWindow_BuildPrimaryKey(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.BuildPrimaryKeyEventArgs) Handles Me.BuildPrimaryKey
        Dim Editor As Easy.Win.Input.EasyComboBox, ParentNodeCode As String
        Dim Row As DataRow, GroupCodeRule As String

        Row = CnnMain.GetSingleRow("Select FDataStyle,FCodeType,FNodeKeyLength,FGroupCodeRule from t_ItemClass Where FItemClassID='" + m_ItemClassID + "'")

        If Not Row Is Nothing Then
            Editor = BaseItemComboBox("FParentID")
            ' ParentNodeCode comes from the FCode column of the row selected in the FParentID
            ' combo. It stays Nothing if the template lacks that combo.
            If Not Editor Is Nothing Then ParentNodeCode = CType(Editor.Field("FCode"), String)

            If DataStyle = 0 Then '扁平
                ' For flat data with FCodeType 0, the parent's code is dropped, so the code passed
                ' to GetDBKey has no parent prefix.
                If Row("FCodeType") = 0 Then ParentNodeCode = ""
                If OperateMode = Easy.Win.MiriBex.OperateModeEnum.Add Then
                    ' A new FID is taken from t_Item's FID sequence only when adding. When
                    ' editing, the FID is kept and the code check excludes the record's own row
                    ' through the "FID<>id" condition.
                    e.NewID = CType(EasyUser.GetDBKey("t_Item", "FID", Easy.Win.EasyUser.DBKeyDataType.Numeric, "自动", "", "", False, True, Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "", "", "此代码已使用！"), Integer)
                    e.Code = EasyUser.GetDBKey(UpdateTableName, "FCode", Easy.Win.EasyUser.DBKeyDataType.[String], e.Code, "", ParentNodeCode, False, False, Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "", "", "此代码已使用！")
                Else
                    e.Code = EasyUser.GetDBKey(UpdateTableName, "FCode", Easy.Win.EasyUser.DBKeyDataType.[String], e.Code, "", ParentNodeCode, False, False, Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "FID<>" + CType(BaseItemValue("FID"), String), "", "此代码已使用！")
                End If
            Else '树形
                ' Picks one ">"-separated segment of FGroupCodeRule by the new item's level, which
                ' is the parent depth plus 1. Example: NodeKeyLength 3 and ParentNodeKey "001002"
                ' give 6/3+1 = 3, so the third segment is used. A root item (empty key) uses the
                ' first.
                GroupCodeRule = GetSubString(CType(Row("FGroupCodeRule"), String), ">", CType(Len(ParentNodeKey) / NodeKeyLength + 1, Short))
                ' A missing or blank segment falls back to a two-character "##" pattern.
                If Trim(GroupCodeRule) = "" Then GroupCodeRule = "##"

                If OperateMode = Easy.Win.MiriBex.OperateModeEnum.Add Then
                    e.NewID = CType(EasyUser.GetDBKey("t_Item", "FID", Easy.Win.EasyUser.DBKeyDataType.Numeric, "自动", "", "", False, True, Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "", "", "此代码已使用！"), Integer)
                    ' Same calls as the flat branch, except the level's code pattern is passed so
                    ' the code is checked against that level's rule.
                    e.Code = EasyUser.GetDBKey(UpdateTableName, "FCode", Easy.Win.EasyUser.DBKeyDataType.[String], e.Code, GroupCodeRule, ParentNodeCode, False, False, Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "", "", "此代码已使用！")
                Else
                    e.Code = EasyUser.GetDBKey(UpdateTableName, "FCode", Easy.Win.EasyUser.DBKeyDataType.[String], e.Code, GroupCodeRule, ParentNodeCode, False, False, Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "FID<>" + CType(BaseItemValue("FID"), String), "", "此代码已使用！")
                End If
            End If
        End If
        ' Set on every path, including when the class row was not found and e.NewID and e.Code
        ' were left untouched.
        e.Build = True
    End Sub

    ''' <summary>
    ''' For a copied record, FDisabled and FCheck are reset to each editor's template default
    ''' instead of keeping the source values. Then the BasicBeginAdd handler is told about the new
    ''' record through a fresh BasicDataEditor on the parent form.
    ''' </summary>
    Private Sub BasicDataWindow_BeginAddNew(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.BeginAddNewEventArgs) Handles Me.BeginAddNew
        Dim Parm As EventHandler.BasicBeginAddEventArgs
        Dim DE As BasicDataEditor
        Dim Editor As Object

        If e.IsCopy Then
            Editor = Me.BaseItemEditor("FDisabled")
            If Not Editor Is Nothing Then
                ' The editor becomes 1 when its default text equals the fixed word compared here,
                ' and 0 otherwise.
                Editor.Value = IIf(Editor.DB_DefaultValue = "是", 1, 0)
            End If

            Editor = Me.BaseItemEditor("FCheck")
            If Not Editor Is Nothing Then
                Editor.Value = IIf(Editor.DB_DefaultValue = "是", 1, 0)
            End If
        End If

        Parm = New EventHandler.BasicBeginAddEventArgs
        DE = New BasicDataEditor(Me.ParentForm)
        Parm._DataEditor = DE
        Parm._ItemClassID = m_ItemClassID
        Parm._IsCopy = e.IsCopy
        ' Notification only: nothing is read back from Parm, so the handler cannot cancel the add
        ' here. Use BeforeAddNew for that.
        IEventHandler._BasicBeginAdd(Parm)
        Parm = Nothing
        DE = Nothing
    End Sub

    ''' <summary>
    ''' Forwards a field's new value to the BasicItemPropChanged handler together with the class,
    ''' record ID and operate mode. CurDataID must convert to Integer or the conversion throws.
    ''' </summary>
    Private Sub BasicDataWindow_BaseItemValueChanged(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.BaseItemValueChangedEventArgs) Handles Me.BaseItemValueChanged
        Dim Parm As New EventHandler.BasicItemPropChangedEventArgs
        Parm._ItemClassID = m_ItemClassID
        Parm._ItemID = CType(CurDataID, Integer)
        Parm._FieldName = e.Name
        Parm._EditMode = OperateMode
        Parm._NewValue = e.NewValue
        Dim DE As BasicDataEditor = New BasicDataEditor(ParentForm)
        Parm._DataEditor = DE
        IEventHandler._BasicItemPropChanged(ParentForm, Parm)
        DE = Nothing
        Parm = Nothing
    End Sub

    ''' <summary>
    ''' Lets the BasicItemPropValidate handler reject a field value. Its Cancel flag is copied back,
    ''' which keeps the focus or value in the editor as the base window decides.
    ''' </summary>
    Private Sub BasicDataWindow_BaseItemValidating(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.BaseItemValidatingEventArgs) Handles Me.BaseItemValidating
        Dim Parm As New EventHandler.BasicPropEditEventArgs
        Dim DE As BasicDataEditor = New BasicDataEditor(ParentForm)
        Parm._DataEditor = DE
        Parm._ItemClassID = m_ItemClassID
        Parm._ItemID = CType(CurDataID, Integer)
        Parm._FieldName = e.Name
        Parm._EditMode = OperateMode
        IEventHandler._BasicItemPropValidate(ParentForm, Parm)
        e.Cancel = Parm.Cancel
        DE = Nothing
        Parm = Nothing
    End Sub

    Private Sub BasicDataWindow_BeforeAddNew(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.BeforeAddNewEventArgs) Handles Me.BeforeAddNew
        Dim Parm As EventHandler.BasicBeforeAddEventArgs
        ' The class permission check for Add comes first. A refusal cancels immediately and the
        ' handler is never called.
        If Not EasyUser.CheckEnabledBasicClass(m_ItemClassID, Easy.Win.EasyUser.Operate1Enum.Add, False, True, 0) Then e.Cancel = True : Exit Sub
        Parm = New EventHandler.BasicBeforeAddEventArgs
        Parm.ItemClassID = m_ItemClassID
        Parm.ParentID = ParentID
        ' The handler may cancel the add and may replace ParentID. The replacement is written back
        ' to the field on the next line even when the add is cancelled.
        IEventHandler._BasicBeforeAdd(Parm)
        e.Cancel = Parm.Cancel
        ParentID = Parm.ParentID
        Parm = Nothing
    End Sub

    Private Sub BasicDataWindow_BaseItemBeforeValueChanged(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.BaseItemBeforeValueChangedEventArgs) Handles Me.BaseItemBeforeValueChanged
        Dim Parm As EventHandler.BasicPropEditEventArgs
        Dim DE As BasicDataEditor

        ' An earlier subscriber that already cancelled the change stops the
        ' BasicItemPropBeforeEdit handler from being consulted.
        If e.Cancel Then Exit Sub
        Parm = New EventHandler.BasicPropEditEventArgs
        DE = New BasicDataEditor(ParentForm)
        Parm._DataEditor = DE
        Parm._ItemClassID = m_ItemClassID
        Parm._ItemID = CInt(CurDataID)
        Parm._FieldName = e.Name
        Parm._EditMode = OperateMode
        IEventHandler._BasicItemPropBeforeEdit(ParentForm, Parm)
        e.Cancel = Parm.Cancel
        DE = Nothing
        Parm = Nothing
    End Sub

    ''' <summary>
    ''' Runs inside the save. It mirrors the record into t_Item, then for tree data assigns FNodeKey
    ''' and FFullName and propagates changes to descendants. Any failure rolls back an open
    ''' transaction and sets e.Cancel. Only a fully successful pass reaches the BasicAfterSave
    ''' handler.
    ''' </summary>
    Private Sub BasicDataWindow_AfterSave(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.AfterSaveEventArgs) Handles Me.AfterSave
        Dim Parm As EventHandler.BasicSaveEventArgs
        Dim DE As BasicDataEditor
        Dim ParentIDEditor, Editor2, Editor3 As Object
        Dim ParentID As Integer, UserIDs As String, CheckStatus As Short

        ParentIDEditor = BaseItemEditor("FParentID")
        Editor2 = BaseItemEditor("FName")
        ' This local ParentID hides the field of the same name. It is taken from the FParentID
        ' editor's current value.
        ParentID = CType(ParentIDEditor.Value, Integer)
        Try
            ' In delete-then-insert mode an edited item's t_Item row is deleted here and then
            ' rebuilt by the insert below. With RecordViewProtect 2, the row's existing
            ' FViewableUsers is read first so the rebuilt row keeps it.
            If e.AddOrEdit = Easy.Win.MiriBex.AddOrEditEnum.Edit AndAlso Modification = EasyGrid.ModificationEnum.DeleteThenInsert Then '先删除数据库中的记录，再尝试新增（解决可能密钥队列中已删除记录想恢复问题）
                If RecordViewProtect = 2 Then
                    UserIDs = CType(CnnMain.GetSingleValue("Select isnull(FViewableUsers,'') from t_Item Where FID=" + CStr(e.DataID)), String)
                End If
                CnnMain.Execute("Delete from t_Item Where FID=" + CStr(e.DataID))
            Else
                ' For adds and plain edits, the visible-users list starts as just the current
                ' user's ID.
                UserIDs = CStr(UserID)
            End If

            ' True for every add and for every save in delete-then-insert mode. In that mode an
            ' edit's old row was deleted above, so an insert is always needed.
            If (e.AddOrEdit = Easy.Win.MiriBex.AddOrEditEnum.Add) Or (Modification = EasyGrid.ModificationEnum.DeleteThenInsert) Then
                Editor3 = BaseItemEditor("FCheck")
                If Not Editor3 Is Nothing Then
                    CheckStatus = CType(Editor3.Value, Short)
                End If

                If DataStyle = 1 Then '树形
                    If e.AddOrEdit = Easy.Win.MiriBex.AddOrEditEnum.Add Then
                        If RecordViewProtect = 2 Then
                            ' New tree items under a parent inherit the parent's FViewableUsers
                            ' from the update table instead of the current user's ID. Root items
                            ' (ParentID 0) keep the user's ID.
                            If ParentID > 0 Then
                                UserIDs = CType(CnnMain.GetSingleValue("Select IsNull(FViewableUsers,'') from " + UpdateTableName + " Where FID=" + CStr(ParentID)), String)
                            End If
                        End If
                    End If
                End If
                ' FFullName starts equal to FName and FDetail is fixed at 1. FCheck is included
                ' only when the template has that editor, and FViewableUsers only when
                ' RecordViewProtect is 2. With neither, exactly eight columns are inserted.
                CnnMain.Execute("Insert into t_Item(FItemClassID,FParentID,FID,FCode,FName,FFullName,FDetail,FDisabled" + IIf(Editor3 Is Nothing, "", ",FCheck") + IIf(RecordViewProtect = 2, ",FViewableUsers", "") + ")Values('" + m_ItemClassID + "'," + CStr(ParentID) + "," + CStr(e.DataID) + ",'" + SQLEncode(CType(BaseItemValue("FCode"), String)) + "','" + SQLEncode(CType(BaseItemValue("FName"), String)) + "','" + SQLEncode(CType(BaseItemValue("FName"), String)) + "',1," + CStr(BaseItemValue("FDisabled")) + IIf(Editor3 Is Nothing, "", "," + CStr(CheckStatus)) + IIf(RecordViewProtect = 2, ",'" + UserIDs + "'", "") + ")")
                ' Keeps the update table's own FViewableUsers identical to the value just stored
                ' in t_Item.
                If RecordViewProtect = 2 Then CnnMain.Execute("Update " + UpdateTableName + " Set FViewableUsers='" + UserIDs + "' Where FID=" + CStr(e.DataID))
            Else '编辑模式时，修改字段
                ' Plain edit: only code, name, full name and parent are refreshed in t_Item.
                ' FDisabled and FCheck are not updated on this path.
                CnnMain.Execute("Update t_Item Set FCode='" + SQLEncode(CType(BaseItemValue("FCode"), String)) + "',FName='" + SQLEncode(CType(BaseItemValue("FName"), String)) + "',FFullName='" + SQLEncode(CType(BaseItemValue("FName"), String)) + "',FParentID=" + CStr(ParentID) + " Where FID=" + CStr(e.DataID))
            End If

            Dim NodeKey As String, FullName As String
            If DataStyle = 1 Then
                ' Reads the parent's full path, which is prefixed to this item's name. Example:
                ' parent "Raw\Steel", ParentID 12 and name "Plate" give "Raw\Steel\Plate". With
                ' ParentID 0 no backslash is inserted.
                FullName = CType(CnnMain.GetSingleValue("Select FFullName from " + UpdateTableName + " Where FID=" + CStr(ParentID)), String)
                ' Requests a NodeKey under ParentNodeKey using a pattern of NodeKeyLength "#"
                ' characters and a run of the same number of "0" characters; for example, 3 gives
                ' "###" and "000". This runs on adds and edits alike, so an edited tree item also
                ' receives a key from this call.
                NodeKey = EasyUser.GetDBKey(UpdateTableName, "FNodeKey", Easy.Win.EasyUser.DBKeyDataType.[String], "自动", StrDup(NodeKeyLength, "#"), ParentNodeKey, False, False, Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "", StrDup(NodeKeyLength, "0"), "此代码已使用！")
                ' An empty key means the level is full, which GetDBKey has told the user.
                If NodeKey = "" Then
                    If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                    e.Cancel = True
                    Exit Sub
                End If
                ' The same full name and node key are written to t_Item and then to the update
                ' table, so both copies agree.
                CnnMain.Execute("Update t_Item Set FFullName='" + SQLEncode(CType(FullName & IIf(ParentID > 0, "\", "") & BaseItemValue("FName"), String)) + "',FNodeKey='" + NodeKey + "' Where FID=" + CStr(e.DataID))
                CnnMain.Execute("Update " + UpdateTableName + " Set FFullName='" + SQLEncode(CType(FullName & IIf(ParentID > 0, "\", "") & BaseItemValue("FName"), String)) + "',FNodeKey='" + NodeKey + "' Where FID=" + CStr(e.DataID))
                If Me.OperateMode = Easy.Win.MiriBex.OperateModeEnum.Edit Then
                    ' Descendant keys are handed to UpdateNodeKey only when the parent actually
                    ' changed. A False result rolls back and cancels the save.
                    If Not ParentIDEditor Is Nothing AndAlso ParentID <> ParentIDEditor.OriginalValue Then
                        If Not UpdateNodeKey(UpdateTableName, CType(e.DataID, Long), ParentNodeKey, NodeKeyLength) Then
                            If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                            e.Cancel = True
                            Exit Sub
                        End If
                    End If
                    ' Full names below this item are rebuilt when either the parent or the name
                    ' changed. The new full name is passed in and a False result aborts like the
                    ' node-key step.
                    If (Not ParentIDEditor Is Nothing AndAlso ParentID <> ParentIDEditor.OriginalValue) Or Editor2.Value <> Editor2.OriginalValue Then
                        If Not UpdateFullName(UpdateTableName, CType(e.DataID, Integer), CType(FullName & IIf(ParentID > 0, "\", "") & Editor2.Value, String)) Then
                            If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                            e.Cancel = True
                            Exit Sub
                        End If
                    End If
                End If
            End If
            ' Reached only when every database step succeeded.
            EditItemID = CInt(e.DataID)

        Catch ex As Exception
            ' Any exception in the mirror steps rolls back an open transaction, cancels the save
            ' and shows the exception text. The BasicAfterSave handler is not called.
            If CnnMain.TransBegined Then CnnMain.RollbackTrans()
            e.Cancel = True
            MsgBox("保存数据错误，信息：" + ex.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End Try

        ' The handler runs after the database work. Setting Cancel there still cancels the save
        ' through e.Cancel.
        Parm = New EventHandler.BasicSaveEventArgs
        DE = New BasicDataEditor(ParentForm)
        Parm._DataEditor = DE
        Parm._ItemClassID = m_ItemClassID
        Parm._ItemID = CType(CurDataID, Integer)
        Parm._ParentID = ParentID
        Parm._EditMode = OperateMode
        IEventHandler._BasicAfterSave(ParentForm, Parm)
        DE = Nothing
        e.Cancel = Parm.Cancel
        Parm = Nothing
    End Sub

    ''' <summary>
    ''' Checks that run before writing: the template must have FParentID; for tree data, a changed
    ''' parent must not be the item itself or a descendant, and must not exceed the class's level
    ''' limit. Then field uniqueness is checked, and finally the BasicBeforeSave handler may veto.
    ''' </summary>
    Private Sub BasicDataWindow_BeforeSave(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.BeforeSaveEventArgs) Handles Me.BeforeSave
        Dim ParentEditor As Object, NodeKey As String, GroupLevels As Integer, Parm As EventHandler.BasicSaveEventArgs, DE As BasicDataEditor


        ParentEditor = BaseItemEditor("FParentID")
        If ParentEditor Is Nothing Then
            MsgBox("模板缺少[FParentID]对象！", MsgBoxStyle.Exclamation)
            e.Cancel = True
            Exit Sub
        End If

        If DataStyle = 1 Then
            ' Refreshed on every tree save, even when the parent is unchanged, because
            ' BuildPrimaryKey and AfterSave read it. For a root item (FID 0) the value is whatever
            ' the lookup of FID 0 returns.
            ParentNodeKey = CType(CnnMain.GetSingleValue("Select FNodeKey From " + UpdateTableName + " Where FID=" + CStr(ParentEditor.Value)), String)
            ' The cycle and depth checks run only when the parent changed to a real group (value
            ' above 0). Moving to the root skips both.
            If ParentEditor.Value <> ParentEditor.OriginalValue AndAlso ParentEditor.Value > 0 Then
                Try
                    ' BaseItemValue throws when the template has no FNodeKey editor. That is
                    ' reported and the save is cancelled.
                    NodeKey = CType(BaseItemValue("FNodeKey"), String)
                Catch ex As Exception
                    MsgBox("组别数据模板缺少[FNodeKey]对象！", MsgBoxStyle.Exclamation)
                    e.Cancel = True
                    Exit Sub
                End Try

                If e.AddOrEdit = Easy.Win.MiriBex.AddOrEditEnum.Edit Then
                    ' Counts a row whose key equals the new parent's key and also starts with this
                    ' item's key, meaning the new parent is this item or below it. Example: item
                    ' "001" and new parent "001002" match, so the move is refused.
                    If CnnMain.GetSingleValue("select count(*) from " + UpdateTableName + " Where FNodeKey like '" + NodeKey + "%' And FNodeKey='" + ParentNodeKey + "'") > 0 Then
                        MsgBox(EasyUser.GetLanguageText("Basic.FrmBasicClassNodeEdit.Prompt4", "不能将自身或下级组设为上级组！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                        e.Cancel = True
                        Exit Sub
                    End If
                End If

                GroupLevels = CType(CnnMain.GetSingleValue("Select FGroupLevels from t_ItemClass Where FItemClassID='" + m_ItemClassID + "'"), Integer)
                ' GroupLevels 0 means no limit. Example: GroupLevels 3, NodeKeyLength 3 and parent
                ' key "001002003" give 9/3 = 3, which is at least 3, so the save is blocked
                ' because the item would sit at level 4.
                If GroupLevels > 0 AndAlso Len(Trim(ParentNodeKey)) / NodeKeyLength >= GroupLevels Then
                    MsgBox(EasyUser.GetLanguageText("Basic.FrmBasicClassNodeEdit.Prompt5", "本基础资料数据组别设置级数不能超过 ") + CType(GroupLevels, String) + EasyUser.GetLanguageText("Basic.FrmBasicClassNodeEdit.Prompt6", " 级！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        End If

        '运行数据唯一性检查
        e.Cancel = Not Unique()

        ' The BasicBeforeSave handler is consulted only when uniqueness passed, and its Cancel
        ' flag then decides the result.
        If Not e.Cancel Then
            Parm = New EventHandler.BasicSaveEventArgs
            DE = New BasicDataEditor(ParentForm)
            Parm._DataEditor = DE
            Parm._ItemClassID = m_ItemClassID
            Parm._ItemID = CType(CurDataID, Integer)
            If Not ParentEditor Is Nothing Then Parm._ParentID = CType(ParentEditor.Value, Integer)
            Parm._EditMode = OperateMode
            IEventHandler._BasicBeforeSave(ParentForm, Parm)
            DE = Nothing
            e.Cancel = Parm.Cancel
            Parm = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Formats a number with the invariant culture so the SQL always uses "." as decimal separator.
    ''' For example, 1234.5 is written as "1234.5" even under a locale using commas. A value CDec
    ''' cannot convert throws, and Unique catches that.
    ''' </summary>
    Private Function SQLNumber(ByVal Value As Object) As String
        Return CDec(Value).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Returns False when another row in the update table has the same values in every column
    ''' flagged FUnique. FID, FDisabled and FCode are excluded because code uniqueness is enforced
    ''' through GetDBKey. With no flagged columns it returns True without querying.
    ''' </summary>
    Private Function Unique() As Boolean
        Dim SubSql, CheckSql As String, Row As DataRow
        Dim Table As DataTable

        Table = CnnMain.GetDataTable("Select FSQLColumnName,FDataType from t_ItemPropDesc Where FItemClassID='" + m_ItemClassID + "' And FUnique=1 And FSQLColumnName <> 'fid' And FSQLColumnName <> 'fdisabled' And FSQLColumnName <> 'fcode' Order by FIndex")
        For Each Row In Table.Rows
            ' Joins the conditions with " And ". For example, text FName "A" and integer FQty 5
            ' give "isnull(FName,'')='A' And isnull(FQty,0)=5".
            If SubSql <> "" Then SubSql = SubSql + " And "
            Try
                Select Case Row("FDataType")
                    Case "整数", "实数", "货币", "逻辑"
                        ' Numeric and logical columns treat NULL as 0, so a stored NULL matches an
                        ' entered 0. Text columns treat NULL as empty, while date columns are
                        ' compared directly.
                        SubSql = SubSql & "isnull(" & Row("FSQLColumnName") & ",0)=" & SQLNumber(BaseItemValue(CType(Row("FSQLColumnName"), String)))
                    Case "文本"
                        SubSql = SubSql & "isnull(" & Row("FSQLColumnName") & ",'')='" & SQLEncode(CType(BaseItemValue(CType(Row("FSQLColumnName"), String)), String)) & "'"
                    Case "日期"
                        SubSql = SubSql & Row("FSQLColumnName") & "='" & SQLEncode(CStr(BaseItemValue(CType(Row("FSQLColumnName"), String)))) & "'"
                End Select
            Catch ex As Exception
                ' Any failure while reading or formatting a value, including a missing editor or a
                ' non-numeric entry, is reported as a missing object and fails the check, which
                ' cancels the save.
                MsgBox("检测唯一性时缺少[" + CType(Row("FSQLColumnName"), String) + "]对象！", MsgBoxStyle.Exclamation)
                Return False
            End Try
        Next

        Unique = True
        If SubSql = "" Then Exit Function
        ' When adding, any matching row is a duplicate. When editing, the record's own FID is
        ' excluded so saving unchanged values passes.
        If OperateMode = Easy.Win.MiriBex.OperateModeEnum.Add Then
            CheckSql = "select Count(*) As Exist from " + UpdateTableName + " Where " + SubSql
        Else
            CheckSql = "select count(*) As Exist from " + UpdateTableName + " Where " + SubSql + " And FID<> " + CType(CurDataID, String)
        End If
        If CnnMain.GetSingleValue(CheckSql) > 0 Then
            Unique = False
            MsgBox(EasyUser.GetLanguageText("Basic.Component.BasicDataWindow.String1", "存在数据相同的记录，请检查！"), MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If

    End Function

    ''' <summary>
    ''' Grid events are forwarded to the matching handler with this window, the class, the record ID
    ''' as Integer, the grid and its name. This one carries the deleted row and reads nothing back.
    ''' </summary>
    Private Sub BasicDataWindow_GridAfterDeleteRow(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.GridAfterDeleteRowEventArgs) Handles Me.GridAfterDeleteRow
        Dim Parm As New EventHandler.GridAfterDeleteRowEventArgs
        Parm._DataWindow = Me
        Parm._ItemClassID = m_ItemClassID
        Parm._ItemID = CType(CurDataID, Integer)
        Parm._Grid = e.Grid
        Parm._Name = e.Name
        Parm._DeletedRow = e.DeletedRow
        IEventHandler._GridAfterDeleteRow(ParentForm, Parm)
        Parm = Nothing
    End Sub

    ''' <summary>
    ''' Passes the newly inserted grid row. Nothing is read back.
    ''' </summary>
    Private Sub BasicDataWindow_GridAfterInsertRow(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.GridAfterInsertRowEventArgs) Handles Me.GridAfterInsertRow
        Dim Parm As New EventHandler.GridAfterInsertRowEventArgs
        Parm._DataWindow = Me
        Parm._ItemClassID = m_ItemClassID
        Parm._ItemID = CType(CurDataID, Integer)
        Parm._Grid = e.Grid
        Parm._Name = e.Name
        Parm._NewRow = e.NewRow
        IEventHandler._GridAfterInsertRow(ParentForm, Parm)
        Parm = Nothing
    End Sub

    ''' <summary>
    ''' Passes both the old and new row and column after the move. It is notification only.
    ''' </summary>
    Private Sub BasicDataWindow_GridAfterRowColChange(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.GridAfterRowColChangeEventArgs) Handles Me.GridAfterRowColChange
        Dim Parm As New EventHandler.GridAfterRowColChangeEventArgs
        Parm._DataWindow = Me
        Parm._ItemClassID = m_ItemClassID
        Parm._ItemID = CType(CurDataID, Integer)
        Parm._Grid = e.Grid
        Parm._Name = e.Name
        Parm._NewRow = e.NewRow
        Parm._NewCol = e.NewCol
        Parm._OldRow = e.OldRow
        Parm._OldCol = e.OldCol
        IEventHandler._GridAfterRowColChange(ParentForm, Parm)
        Parm = Nothing
    End Sub

    ''' <summary>
    ''' The handler's Cancel flag is copied back, so it can keep the row from being deleted.
    ''' </summary>
    Private Sub BasicDataWindow_GridBeforeDeleteRow(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.GridBeforeDeleteRowEventArgs) Handles Me.GridBeforeDeleteRow
        Dim Parm As New EventHandler.GridBeforeDeleteRowEventArgs
        Parm._DataWindow = Me
        Parm._ItemClassID = m_ItemClassID
        Parm._ItemID = CType(CurDataID, Integer)
        Parm._Grid = e.Grid
        Parm._Name = e.Name
        Parm._Row = e.Row
        IEventHandler._GridBeforeDeleteRow(ParentForm, Parm)
        e.Cancel = Parm.Cancel
        Parm = Nothing
    End Sub

    ''' <summary>
    ''' The handler can veto the insert through Cancel. No row exists yet, so none is passed.
    ''' </summary>
    Private Sub BasicDataWindow_GridBeforeInsertRow(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.GridBeforeInsertRowEventArgs) Handles Me.GridBeforeInsertRow
        Dim Parm As New EventHandler.GridBeforeInsertRowEventArgs
        Parm._DataWindow = Me
        Parm._ItemID = CType(CurDataID, Integer)
        Parm._Grid = e.Grid
        Parm._Name = e.Name
        Parm._ItemClassID = m_ItemClassID
        IEventHandler._GridBeforeInsertRow(ParentForm, Parm)
        e.Cancel = Parm.Cancel
        Parm = Nothing
    End Sub

    ''' <summary>
    ''' The handler sees the intended old and new cell and can refuse the move through Cancel.
    ''' </summary>
    Private Sub BasicDataWindow_GridBeforeRowColChange(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.GridBeforeRowColChangeEventArgs) Handles Me.GridBeforeRowColChange
        Dim Parm As New EventHandler.GridBeforeRowColChangeEventArgs
        Parm._DataWindow = Me
        Parm._ItemClassID = m_ItemClassID
        Parm._ItemID = CType(CurDataID, Integer)
        Parm._Grid = e.Grid
        Parm._Name = e.Name
        Parm._NewRow = e.NewRow
        Parm._NewCol = e.NewCol
        Parm._OldRow = e.OldRow
        Parm._OldCol = e.OldCol
        IEventHandler._GridBeforeRowColChange(ParentForm, Parm)
        e.Cancel = Parm.Cancel
        Parm = Nothing
    End Sub

    ''' <summary>
    ''' Click, double-click, enter-cell, change-edit, leave-cell and cell-button events share the
    ''' row and column argument type. Each is forwarded without reading a result back.
    ''' </summary>
    Private Sub BasicDataWindow_GridClick(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.GridRowColEventArgs) Handles Me.GridClick
        Dim Parm As New EventHandler.GridRowColEventArgs
        Parm._DataWindow = Me
        Parm._ItemClassID = m_ItemClassID
        Parm._ItemID = CType(CurDataID, Integer)
        Parm._Grid = e.Grid
        Parm._Name = e.Name
        Parm._Row = e.Row
        Parm._Col = e.Col
        IEventHandler._GridClick(ParentForm, Parm)
        Parm = Nothing
    End Sub

    Private Sub BasicDataWindow_GridDoubleClick(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.GridRowColEventArgs) Handles Me.GridDoubleClick
        Dim Parm As New EventHandler.GridRowColEventArgs
        Parm._DataWindow = Me
        Parm._ItemClassID = m_ItemClassID
        Parm._ItemID = CType(CurDataID, Integer)
        Parm._Grid = e.Grid
        Parm._Name = e.Name
        Parm._Row = e.Row
        Parm._Col = e.Col
        IEventHandler._GridDoubleClick(ParentForm, Parm)
        Parm = Nothing
    End Sub

    Private Sub BasicDataWindow_GridEnterCell(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.GridRowColEventArgs) Handles Me.GridEnterCell
        Dim Parm As New EventHandler.GridRowColEventArgs
        Parm._DataWindow = Me
        Parm._ItemClassID = m_ItemClassID
        Parm._ItemID = CType(CurDataID, Integer)
        Parm._Grid = e.Grid
        Parm._Name = e.Name
        Parm._Row = e.Row
        Parm._Col = e.Col
        IEventHandler._GridEnterCell(ParentForm, Parm)
        Parm = Nothing
    End Sub

    ''' <summary>
    ''' The handler can stop the grid cell from entering edit mode through Cancel.
    ''' </summary>
    Private Sub BasicDataWindow_GridItemBeforeEdit(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.GridItemBeforeEditEventArgs) Handles Me.GridItemBeforeEdit
        Dim Parm As New EventHandler.GridItemBeforeEditEventArgs
        Parm._DataWindow = Me
        Parm._ItemClassID = m_ItemClassID
        Parm._ItemID = CType(CurDataID, Integer)
        Parm._Grid = e.Grid
        Parm._Name = e.Name
        Parm._Row = e.Row
        Parm._Col = e.Col
        IEventHandler._GridItemBeforeEdit(ParentForm, Parm)
        e.Cancel = Parm.Cancel
        Parm = Nothing
    End Sub

    ''' <summary>
    ''' Passes the new value, the previous value and the value originally loaded, so a handler can
    ''' tell a revert from a fresh change.
    ''' </summary>
    Private Sub BasicDataWindow_GridItemChanged(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.GridItemChangedEventArgs) Handles Me.GridItemChanged
        Dim Parm As New EventHandler.GridItemChangedEventArgs
        Parm._DataWindow = Me
        Parm._ItemClassID = m_ItemClassID
        Parm._ItemID = CType(CurDataID, Integer)
        Parm._Grid = e.Grid
        Parm._Name = e.Name
        Parm._NewValue = e.NewValue
        Parm._OldValue = e.OldValue
        Parm._OriginalValue = e.OriginalValue
        Parm._Row = e.Row
        Parm._Col = e.Col
        IEventHandler._GridItemChanged(ParentForm, Parm)
        Parm = Nothing
    End Sub

    Private Sub BasicDataWindow_GridItemChangeEdit(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.GridRowColEventArgs) Handles Me.GridItemChangeEdit
        Dim Parm As New EventHandler.GridRowColEventArgs
        Parm._DataWindow = Me
        Parm._ItemClassID = m_ItemClassID
        Parm._ItemID = CType(CurDataID, Integer)
        Parm._Grid = e.Grid
        Parm._Name = e.Name
        Parm._Row = e.Row
        Parm._Col = e.Col
        IEventHandler._GridItemChangeEdit(ParentForm, Parm)
        Parm = Nothing
    End Sub

    ''' <summary>
    ''' The incoming Handled state is passed in and the handler's result copied back, so it can
    ''' consume the key before the grid acts on it.
    ''' </summary>
    Private Sub BasicDataWindow_GridItemKeyDownEdit(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.GridItemKeyEventArgs) Handles Me.GridItemKeyDownEdit
        Dim Parm As New EventHandler.GridItemKeyEventArgs
        Parm._DataWindow = Me
        Parm._ItemClassID = m_ItemClassID
        Parm._ItemID = CType(CurDataID, Integer)
        Parm._Grid = e.Grid
        Parm._Name = e.Name
        Parm._Row = e.Row
        Parm._Col = e.Col
        Parm._Alt = e.Alt
        Parm._Control = e.Control
        Parm._Shift = e.Shift
        Parm._KeyCode = e.KeyCode
        Parm._Handled = e.Handled
        IEventHandler._GridItemKeyDownEdit(ParentForm, Parm)
        e.Handled = Parm.Handled
        Parm = Nothing
    End Sub

    ''' <summary>
    ''' Only the key character is forwarded. No result is copied back, so the handler cannot
    ''' suppress the keypress here.
    ''' </summary>
    Private Sub BasicDataWindow_GridItemKeyPressEdit(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.GridItemKeyPressEventArgs) Handles Me.GridItemKeyPressEdit
        Dim Parm As New EventHandler.GridItemKeyPressEventArgs
        Parm._DataWindow = Me
        Parm._ItemClassID = m_ItemClassID
        Parm._ItemID = CType(CurDataID, Integer)
        Parm._Grid = e.Grid
        Parm._Name = e.Name
        Parm._Row = e.Row
        Parm._Col = e.Col
        Parm._KeyChar = e.KeyChar
        IEventHandler._GridItemKeyPressEdit(ParentForm, Parm)
        Parm = Nothing
    End Sub

    ''' <summary>
    ''' Mirrors KeyDown but carries no Handled state in either direction.
    ''' </summary>
    Private Sub BasicDataWindow_GridItemKeyUpEdit(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.GridItemKeyEventArgs) Handles Me.GridItemKeyUpEdit
        Dim Parm As New EventHandler.GridItemKeyEventArgs
        Parm._DataWindow = Me
        Parm._ItemClassID = m_ItemClassID
        Parm._ItemID = CType(CurDataID, Integer)
        Parm._Grid = e.Grid
        Parm._Name = e.Name
        Parm._Row = e.Row
        Parm._Col = e.Col
        Parm._Alt = e.Alt
        Parm._Control = e.Control
        Parm._Shift = e.Shift
        Parm._KeyCode = e.KeyCode
        IEventHandler._GridItemKeyUpEdit(ParentForm, Parm)
        Parm = Nothing
    End Sub

    ''' <summary>
    ''' The handler may set a fixed filter and a temporary filter for the cell's lookup source. Both
    ''' are copied back, even when left unchanged.
    ''' </summary>
    Private Sub BasicDataWindow_GridItemSetDynamicFilter(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.GridItemSetDynamicFilterEventArgs) Handles Me.GridItemSetDynamicFilter
        Dim Parm As New EventHandler.GridItemSetDynamicFilterEventArgs
        Parm._DataWindow = Me
        Parm._ItemClassID = m_ItemClassID
        Parm._ItemID = CType(CurDataID, Integer)
        Parm._Grid = e.Grid
        Parm._Name = e.Name
        Parm._Row = e.Row
        Parm._Col = e.Col
        Parm._SrcTable = e.SrcTable
        IEventHandler._GridItemSetDynamicFilter(ParentForm, Parm)
        e.DynamicFixedFilter = Parm.DynamicFixedFilter
        e.DynamicTempFilter = Parm.DynamicTempFilter
        Parm = Nothing
    End Sub

    ''' <summary>
    ''' The handler sees both the old and new value and can reject the new one through Cancel.
    ''' </summary>
    Private Sub BasicDataWindow_GridItemValidate(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.GridItemValidateEventArgs) Handles Me.GridItemValidate
        Dim Parm As New EventHandler.GridItemValidateEventArgs
        Parm._DataWindow = Me
        Parm._ItemClassID = m_ItemClassID
        Parm._ItemID = CType(CurDataID, Integer)
        Parm._Row = e.Row
        Parm._Col = e.Col
        Parm._NewValue = e.NewValue
        Parm._OldValue = e.OldValue
        Parm._Grid = e.Grid
        Parm._Name = e.Name
        IEventHandler._GridItemValidate(ParentForm, Parm)
        e.Cancel = Parm.Cancel
        Parm = Nothing
    End Sub

    Private Sub BasicDataWindow_GridLeaveCell(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.GridRowColEventArgs) Handles Me.GridLeaveCell
        Dim Parm As New EventHandler.GridRowColEventArgs
        Parm._DataWindow = Me
        Parm._ItemClassID = m_ItemClassID
        Parm._ItemID = CType(CurDataID, Integer)
        Parm._Row = e.Row
        Parm._Col = e.Col
        Parm._Grid = e.Grid
        Parm._Name = e.Name
        IEventHandler._GridLeaveCell(ParentForm, Parm)
        Parm = Nothing
    End Sub

    ''' <summary>
    ''' The handler's UserRetrieve result is copied back, letting it signal that it loaded the grid
    ''' itself.
    ''' </summary>
    Private Sub BasicDataWindow_GridRetrieve(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.GridRetrieveEventArgs) Handles Me.GridRetrieve
        Dim Parm As New EventHandler.GridRetrieveEventArgs
        Parm._DataWindow = Me
        Parm._ItemClassID = m_ItemClassID
        Parm._ItemID = CType(CurDataID, Integer)
        Parm._Grid = e.Grid
        Parm._Name = e.Name
        IEventHandler._GridRetrieve(ParentForm, Parm)
        e.UserRetrieve = Parm.UserRetrieve
        Parm = Nothing
    End Sub

    Private Sub BasicDataWindow_GridCellButtonClick(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.GridRowColEventArgs) Handles Me.GridCellButtonClick
        Dim Parm As New EventHandler.GridRowColEventArgs
        Parm._DataWindow = Me
        Parm._ItemClassID = m_ItemClassID
        Parm._ItemID = CType(CurDataID, Integer)
        Parm._Row = e.Row
        Parm._Col = e.Col
        Parm._Grid = e.Grid
        Parm._Name = e.Name
        IEventHandler._GridCellButtonClick(ParentForm, Parm)
        Parm = Nothing
    End Sub

    ''' <summary>
    ''' This argument type uses m_ItemClassID, Row and Col members instead of the underscore names
    ''' used elsewhere. Handled is copied back.
    ''' </summary>
    Private Sub BasicDataWindow_GridItemDoubeClick(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.GridItemDoubleClickEventArgs) Handles Me.GridItemDoubeClick
        Dim Parm As New EventHandler.GridItemDoubleClickEventArgs
        Parm._DataWindow = Me
        Parm.m_ItemClassID = m_ItemClassID
        Parm._ItemID = CInt(CurDataID)
        Parm.Row = e.Row
        Parm.Col = e.Col
        Parm._Grid = e.Grid
        Parm._Name = e.Name
        IEventHandler._GridItemDoubeClick(ParentForm, Parm)
        e.Handled = Parm.Handled
        Parm = Nothing
    End Sub

    ''' <summary>
    ''' Toolbar or command button clicks reach the BasicDataEditorCommandClick handler by command
    ''' name. Handled is copied back so the base window can skip its own action.
    ''' </summary>
    Private Sub BasicDataWindow_ButtonClick(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.ButtonClickEventArges) Handles Me.ButtonClick
        Dim Parm As New EventHandler.BasicDataEditorCommandClickEventArgs
        Dim DE As BasicDataEditor = New BasicDataEditor(ParentForm)
        Parm._DataEditor = DE
        Parm._ItemClassID = m_ItemClassID
        Parm._ItemID = CType(CurDataID, Integer)
        Parm._CommandName = e.Button.CommandName
        IEventHandler._BasicDataEditorCommandClick(ParentForm, Parm)
        e.Handled = Parm.Handled
        Parm = Nothing
        DE = Nothing
    End Sub

    ''' <summary>
    ''' Tells the BasicRecordChanged handler that the window moved to a different record. It is
    ''' notification only.
    ''' </summary>
    Private Sub BasicDataWindow_RecordChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.RecordChanged
        Dim Parm As New EventHandler.BasicRecordChangedEventArgs
        Dim DE As BasicDataEditor = New BasicDataEditor(ParentForm)
        Parm._DataEditor = DE
        Parm._ItemClassID = m_ItemClassID
        Parm._ItemID = CType(CurDataID, Integer)
        IEventHandler._BasicRecordChanged(ParentForm, Parm)
        Parm = Nothing
        DE = Nothing
    End Sub

    ''' <summary>
    ''' Same two-filter exchange as the grid version, but for a combo on the main form, identified
    ''' by field name.
    ''' </summary>
    Private Sub BasicDataWindow_BaseItemSetDynamicFilter(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.BaseItemSetDynamicFilterEventArgs) Handles Me.BaseItemSetDynamicFilter
        Dim Parm As New EventHandler.BasicItemSetDynamicFilterEventArgs
        Dim DE As BasicDataEditor = New BasicDataEditor(ParentForm)
        Parm._DataEditor = DE
        Parm._ItemClassID = m_ItemClassID
        Parm._ItemID = CInt(CurDataID)
        Parm._SrcTable = e.SrcTable
        Parm._ComboBox = e.ComboBox
        Parm._FieldName = e.Name
        IEventHandler._BasicItemSetDynamicFilter(ParentForm, Parm)
        e.DynamicFixedFilter = Parm.DynamicFixedFilter
        e.DynamicTempFilter = Parm.DynamicTempFilter
        Parm = Nothing
        DE = Nothing
    End Sub

    ''' <summary>
    ''' An image change is reported as an ordinary property change, with the editor's stored file
    ''' data as the new value. Handlers receive it through BasicItemPropChanged.
    ''' </summary>
    Private Sub BasicDataWindow_ImageDataChanged(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.BaseItemEventArgs) Handles Me.ImageDataChanged
        Dim Parm As New EventHandler.BasicItemPropChangedEventArgs
        Parm._ItemClassID = m_ItemClassID
        Parm._ItemID = CType(CurDataID, Integer)
        Parm._FieldName = e.Name
        Parm._EditMode = OperateMode
        Parm._NewValue = e.Editor.StoreFileData
        Dim DE As BasicDataEditor = New BasicDataEditor(ParentForm)
        Parm._DataEditor = DE
        IEventHandler._BasicItemPropChanged(ParentForm, Parm)
        DE = Nothing
        Parm = Nothing
    End Sub

    ''' <summary>
    ''' The handler draws on the supplied Graphics for the named image item. Nothing is read back.
    ''' </summary>
    Private Sub BasicDataWindow_BaseImagePaint(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.DataWindow.BaseImagePaintEventArgs) Handles Me.BaseImagePaint
        Dim Parm As New EventHandler.BasicBaseImagePaintEventArgs
        Parm._DataWindow = Me
        Parm._ItemClassID = m_ItemClassID
        Parm._ItemID = CType(CurDataID, Integer)
        Parm._Name = e.Name
        Parm._Graphics = e.Graphics
        IEventHandler._BasicBaseImagePaint(ParentForm, Parm)
        Parm = Nothing
    End Sub
End Class
