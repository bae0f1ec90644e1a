' Sets up the class editor window when it loads, in one of two modes. In add mode it offers the
' t_ItemGroup-based classes as grouping tables and seeds the field grid with five default field
' definitions. In edit mode it reads the t_ItemClass row for ItemClassID into the controls, makes
' the form read-only if DataLocked is set or locks the record otherwise, and loads field
' definitions. It then rebuilds the command grids, toolbars and context menu from t_ItemCommand.
' Both modes end by shading some field rows grey.
#Region " Imports "

Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Input
Imports System.Data.SqlClient
Imports System.IO
Imports System.Drawing.Printing

#End Region

Partial Public Class FrmBasicClassEdit
    Inherits System.Windows.Forms.Form

#Region " Declare "

#End Region

#Region " Functions "


#End Region

#Region " Command "


    ''' <summary>
    ''' Only closes the form; the edit-mode lock taken in the Load handler is not released here.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

#End Region

    Private Sub FrmBasicClassEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' t_ItemGroup is always the first entry, so SelectedIndex = 0 in add mode selects it by
        ' default; the loops below append other class tables after it.
        Me.cmbGroupTableName.Items.Add("t_ItemGroup")
        ' The shared connection is assigned before txtParentCode.Value and GridFields.Retrieve are
        ' called further down.
        Me.txtParentCode.Connection = Cnn
        Me.GridFields.Connection = Cnn

        Dim Row As DataRow

        ' Add mode: nothing is read from t_ItemClass, and the parent comes from ParentID instead.
        If EditMode = Easy.Win.EasyUser.DBKeyAddOrEdit.Add Then
            txtParentCode.Value(True) = ParentID
            Dim Table As DataTable
            ' Lists every class whose own group table is t_ItemGroup, in FIndex order, as
            ' candidate grouping tables for the new class.
            Table = Cnn.GetDataTable("Select FSQLTableName from t_ItemClass Where FGroupTableName='t_ItemGroup' Order by FIndex")
            For Each Row In Table.Rows
                Me.cmbGroupTableName.Items.Add(Row("FSQLTableName"))
            Next

            Me.Text = "基础资料类别--新增"
            ' The code box starts with the placeholder text and is fully selected, so the first
            ' keystroke replaces it.
            Me.txtCode.Text = "自动"
            Me.txtCode.SelectAll()
            Me.cmbGroupTableName.SelectedIndex = 0

            ' Export is unavailable until the class exists.
            Me.btnExport.Enabled = False

            ' Seeds five field rows with FIndex 1 to 5: FID, FParentID, FCode, FName and
            ' FDisabled. Flags are stored as Convert.ToInt32 of a Boolean, giving 1 or 0.
            With Me.GridFields
                Dim GridRow As Easy.Win.EasyGrid.RowCollection.Row

                '添加ID字段
                GridRow = .Rows.Add
                GridRow.Item("FIndex", True) = 1
                GridRow.Item("FName", True) = "内码"
                GridRow.Item("FSQLColumnName", True) = "FID"
                GridRow.Item("FDataType", True) = "整数"
                GridRow.Item("FPageName", True) = "1.基本资料"
                GridRow.Item("FUnique", True) = Convert.ToInt32(True)
                GridRow.Item("FFilter", True) = Convert.ToInt32(False)
                GridRow.Item("FMustInput", True) = Convert.ToInt32(True)
                GridRow = Nothing

                ' FParentID is defined as a lookup into t_ItemGroup: it stores FID, shows FName
                ' and filters by FCode.
                GridRow = .Rows.Add
                GridRow.Item("FIndex", True) = 2
                GridRow.Item("FName", True) = "上级组"
                GridRow.Item("FSQLColumnName", True) = "FParentID"
                GridRow.Item("FDataType", True) = "整数"
                GridRow.Item("FPageName", True) = "1.基本资料"
                GridRow.Item("FSrcTable", True) = "t_ItemGroup"
                GridRow.Item("FSrcField", True) = "FID"
                GridRow.Item("FDisplayField", True) = "FName"
                GridRow.Item("FFilterField", True) = "FCode"
                GridRow.Item("FVisible", True) = Convert.ToInt32(True)
                GridRow.Item("FEditable", True) = Convert.ToInt32(True)
                GridRow.Item("FIsCopy", True) = Convert.ToInt32(True)
                GridRow.Item("FFilter", True) = Convert.ToInt32(True)
                GridRow.Item("FDefault", True) = Convert.ToInt32(False)
                GridRow = Nothing

                ' FCode is text of size 50 with default value "自动", matching the placeholder shown
                ' in txtCode.
                GridRow = .Rows.Add
                GridRow.Item("FIndex", True) = 3
                GridRow.Item("FName", True) = "代码"
                GridRow.Item("FSQLColumnName", True) = "FCode"
                GridRow.Item("FDataType", True) = "文本"
                GridRow.Item("FSize", True) = 50
                GridRow.Item("FPageName", True) = "1.基本资料"
                GridRow.Item("FUnique", True) = Convert.ToInt32(True)
                GridRow.Item("FVisible", True) = Convert.ToInt32(True)
                GridRow.Item("FEditable", True) = Convert.ToInt32(True)
                GridRow.Item("FFilter", True) = Convert.ToInt32(True)
                GridRow.Item("FDefaultValue", True) = "自动"
                GridRow.Item("FMustInput", True) = Convert.ToInt32(True)
                GridRow = Nothing

                GridRow = .Rows.Add
                GridRow.Item("FIndex", True) = 4
                GridRow.Item("FName", True) = "名称"
                GridRow.Item("FSQLColumnName", True) = "FName"
                GridRow.Item("FDataType", True) = "文本"
                GridRow.Item("FSize", True) = 255
                GridRow.Item("FPageName", True) = "1.基本资料"
                GridRow.Item("FUnique", True) = Convert.ToInt32(True)
                GridRow.Item("FVisible", True) = Convert.ToInt32(True)
                GridRow.Item("FEditable", True) = Convert.ToInt32(True)
                GridRow.Item("FIsCopy", True) = Convert.ToInt32(True)
                GridRow.Item("FFilter", True) = Convert.ToInt32(True)
                GridRow.Item("FMustInput", True) = Convert.ToInt32(True)
                GridRow = Nothing

                ' FDisabled is a logical field whose default value is 0.
                GridRow = .Rows.Add
                GridRow.Item("FIndex", True) = 5
                GridRow.Item("FName", True) = "禁用"
                GridRow.Item("FSQLColumnName", True) = "FDisabled"
                GridRow.Item("FDataType", True) = "逻辑"
                GridRow.Item("FPageName", True) = "1.基本资料"
                GridRow.Item("FFilter", True) = Convert.ToInt32(True)
                GridRow.Item("FDefault", True) = Convert.ToInt32(False)
                GridRow.Item("FDefaultValue", True) = Convert.ToInt32(0)
                GridRow.Item("FMustInput", True) = Convert.ToInt32(True)
                GridRow = Nothing

            End With

        Else
            ' Edit mode: everything is driven by ItemClassID.
            Dim Sql As String
            Dim Table As DataTable

            '获取基本信息
            Row = Cnn.GetSingleRow("select * from t_itemclass where FItemClassID='" & Replace(Me.ItemClassID, "'", "''") & "'")
            ' If no t_ItemClass row matches, all control loading is skipped, but the row-count
            ' query, locking and command loading below still run.
            If Not Row Is Nothing Then
                '编辑时，获取所有取自t_ItmeGroup的类别
                Table = Cnn.GetDataTable("Select FSQLTableName from t_ItemClass Where FGroupTableName='t_ItemGroup' And FSQLTableName<>'" & Replace(Row("FSQLTableName").ToString(), "'", "''") & "' Order by FIndex")
                For Each Row1 As DataRow In Table.Rows
                    Me.cmbGroupTableName.Items.Add(Row1("FSQLTableName"))
                Next
                Table.Dispose()
                Table = Nothing

                ' A null FParentID is passed through EasyFC.IsNull with 0 as the fallback
                ' argument.
                Me.txtParentCode.Value(True) = Easy.Win.EasyFC.IsNull(Row("FParentID"), 0, "", False)
                ' The data style can only be chosen when the class is created.
                rdoDataStyle1.Enabled = False
                rdoDataStyle2.Enabled = False

                Me.txtCode.Text = Row("FItemClassID")
                Me.txtName.Text = Row("FName")
                Me.chkVisible.Checked = Row("FVisible")
                Me.chkProtect.Checked = Row("FProtect")
                Me.chkUseFreeEditForm.Checked = Row("FUseFreeEditForm")
                Me.txtComment.Text = Row("FComment")
                Me.txtTableName.Text = Row("FSQLTableName")
                ' The SQL table name is fixed once the class exists.
                Me.txtTableName.ReadOnly = True
                Me.chkNumFormatWithNodeCode.Checked = Row("FCodeType")
                Me.NumNodeLevels.Value = Row("FGroupLevels")
                Me.txtGroupCodeRule.Text = Row("FGroupCodeRule")
                Me.cmbGroupNodeFormat.Text = Row("FGroupNodeFormat")
                Me.chkaloneProtect.Checked = Row("FGroupAloneProtect")

                ' FRecordViewProtect 1 checks the team box and 2 checks the other box. Any other
                ' value, for example 0, sets neither box here.
                If Row("FRecordViewProtect") = 1 Then
                    Me.chkRecordViewProtect_Team.Checked = True
                End If
                If Row("FRecordViewProtect") = 2 Then
                    Me.chkRecordViewProtect.Checked = True
                End If

                Me.cmbGroupTableName.Text = Row("FGroupTableName")
                ' Grouping shows as allowed if FAllowGroup is set or the data style is not 0. For
                ' example, FAllowGroup = False with FDataStyle = 1 still checks the box.
                Me.chkAllowGroup.Checked = Row("FAllowGroup") Or (Easy.Win.EasyFC.IsNull(Row("FDataStyle"), 0, "", False) <> 0)
                Me.chkDataMustAtLeaf.Checked = Row("FDataMustAtLeaf")

                Me.chkCheckActive.Checked = Row("FCheckActive")
                Me.chkEditableAfterCheck.Checked = Row("FEditableAfterCheck")
                Me.chkDelableAfterCheck.Checked = Row("FDelableAfterCheck")
                Me.chkRetrieveAtOpen.Checked = Row("FRetrieveAtOpen")
                Me.UpdateType = Row("FUpdateType")

                ' The two radio buttons are always set as opposites: style 0 selects
                ' rdoDataStyle1, and any other value selects rdoDataStyle2.
                Me.rdoDataStyle1.Checked = IIf(Easy.Win.EasyFC.IsNull(Row("FDataStyle"), 0, "", False) = 0, True, False)
                Me.rdoDataStyle2.Checked = Not rdoDataStyle1.Checked
            End If

            ' The grouping table can only be changed while the class's table has no rows. For
            ' example, a count of 0 enables the combo and a count of 5 disables it.
            Me.cmbGroupTableName.Enabled = IIf(Cnn.GetSingleValue("Select count(*) from " & Me.txtTableName.Text) = 0, True, False)

            Me.Text = "基础资料类别--修改"
            ' Read-only mode disables every save and edit command and input control. It also sets
            ' the combo enabled state from the previous line back to False.
            If Me.DataLocked Then
                Me.Text = Me.Text & "(只读)"
                Me.btnOk.Enabled = False
                Me.btnAdd.Enabled = False
                Me.btnEdit.Enabled = False
                Me.btnDelete.Enabled = False

                Me.txtCode.ReadOnly = True
                Me.txtName.ReadOnly = True
                Me.txtComment.ReadOnly = True
                Me.txtGroupCodeRule.ReadOnly = True
                Me.txtNumFormat.ReadOnly = True
                Me.chkAllowGroup.Enabled = False
                Me.chkaloneProtect.Enabled = False
                Me.chkCheckActive.Enabled = False
                Me.chkDataMustAtLeaf.Enabled = False
                Me.chkDelableAfterCheck.Enabled = False
                Me.chkEditableAfterCheck.Enabled = False
                Me.chkRetrieveAtOpen.Enabled = False
                Me.chkNumFormatWithNodeCode.Enabled = False
                Me.chkRecordViewProtect.Enabled = False
                Me.chkRecordViewProtect_Team.Enabled = False
                Me.chkUseFreeEditForm.Enabled = False
                Me.chkVisible.Enabled = False
                Me.chkProtect.Enabled = False
                Me.cmbGroupTableName.Enabled = False
                Me.NumNodeLevels.Enabled = False
                Me.cmbGroupNodeFormat.Enabled = False
                Me.GridFields.AllowEditing = False

            Else

                ' When the record is editable, the t_ItemClass record for ItemClassID is locked
                ' through EasyUser.
                EasyUser.LockData("t_ItemClass", ItemClassID, Nothing)

            End If

            '获取代码长度和格式
            Me.txtNumFormat.Text = Cnn.GetSingleValue("Select FFormat from t_DBKey Where FTableName='" & Replace(Me.txtTableName.Text, "'", "''") & "' And FFieldName='FCode'")

            '装入资料项目定义

            Me.GridFields.Retrieve(Me.ItemClassID)
            ' Keeps the ID the form was opened with apart from txtCode, which the user can change.
            Me.OldItemClassID = ItemClassID

            '装入命令设置
            Dim Grid As Easy.Win.EasyGrid = Me.GridCommand

            ' FForm = 0 commands feed GridCommand, C1ToolBar1 and C1ContextMenu1. The FForm = 1
            ' pass further down feeds GridCommand2 and C1ToolBar2 only.
            Sql = "Select * from t_ItemCommand Where FItemClassID='" & Replace(ItemClassID, "'", "''") & "' And FForm=0 Order by FIndex"
            Table = Cnn.GetDataTable(Sql)
            Grid.Fill(Table, False, False, True)
            For Each Row In Table.Rows
                Dim Command As C1.Win.C1Command.C1Command
                Command = New C1.Win.C1Command.C1Command
                ' The "_1" suffix, "_2" in the second pass, keeps holder names distinct when the
                ' same FCommandName exists for both forms. UserData keeps the bare name.
                Command.Name = Row("FCommandName") & "_1"
                Command.UserData = Row("FCommandName")
                Command.Text = Row("FCommandText")
                Command.Visible = Row("FUsed")

                ' A null FIcon leaves the command without an icon; otherwise the stored bytes are
                ' read as a 16×16 icon.
                If Not IsDBNull(Row("FIcon")) Then
                    Dim Buffer() As Byte
                    Dim Stream As MemoryStream

                    Buffer = CType(Row("FIcon"), Byte())

                    Stream = New MemoryStream(Buffer)
                    Command.Icon = New Icon(Stream, 16, 16)

                    Buffer = Nothing
                    Stream = Nothing
                End If

                ' Every command is registered in the holder, even when it gets no toolbar button
                ' or menu entry.
                Me.C1CommandHolder1.Commands.Add(Command)
                '装入工具栏
                If Trim(Row("FButtonText")) <> "" Then
                    Dim Link As C1.Win.C1Command.C1CommandLink
                    Link = New C1.Win.C1Command.C1CommandLink(Command)
                    Link.Text = Row("FButtonText")
                    Link.Delimiter = Row("FButtonDelimiter")
                    Link.ToolTipText = Row("FToolTipText")

                    ' The stored position is used only if it lies from 0 to the current link
                    ' count; otherwise the link is appended. For example, with 3 links, index 2
                    ' inserts at 2, while 7 or -1 inserts at 3.
                    Me.C1ToolBar1.CommandLinks.Insert(IIf(Row("FButtonIndex") >= 0 AndAlso Row("FButtonIndex") <= Me.C1ToolBar1.CommandLinks.Count, Row("FButtonIndex"), Me.C1ToolBar1.CommandLinks.Count), Link)
                End If
                '装入右键菜单
                If Trim(Row("FContextMenuText")) <> "" Then
                    Dim Link As C1.Win.C1Command.C1CommandLink
                    Link = New C1.Win.C1Command.C1CommandLink(Command)
                    Link.Text = Row("FContextMenuText")
                    Link.Delimiter = Row("FContextMenuDelimiter")

                    ' Uses the same clamping rule as the toolbar, applied to the context menu's
                    ' link count.
                    Me.C1ContextMenu1.CommandLinks.Insert(IIf(Row("FContextMenuIndex") >= 0 AndAlso Row("FContextMenuIndex") <= Me.C1ContextMenu1.CommandLinks.Count, Row("FContextMenuIndex"), Me.C1ContextMenu1.CommandLinks.Count), Link)
                End If
            Next

            Table.Dispose()
            Table = Nothing
            ' The tag is set only after the grid has been filled and its commands built.
            Me.GridCommand.Tag = "Load"

            ' Same steps as the FForm = 0 pass, but for the second form, with no context-menu
            ' entries.
            Sql = "Select * from t_ItemCommand Where FItemClassID='" & Replace(ItemClassID, "'", "''") & "' And FForm=1 Order by FIndex"
            Table = Cnn.GetDataTable(Sql)
            GridCommand2.Fill(Table, False, False, True)
            For Each Row In Table.Rows
                Dim Command As C1.Win.C1Command.C1Command
                Command = New C1.Win.C1Command.C1Command
                Command.Name = Row("FCommandName") & "_2"
                Command.UserData = Row("FCommandName")
                Command.Text = Row("FCommandText")
                Command.Visible = Row("FUsed")

                If Not IsDBNull(Row("FIcon")) Then
                    Dim Buffer() As Byte
                    Dim Stream As MemoryStream

                    Buffer = CType(Row("FIcon"), Byte())

                    Stream = New MemoryStream(Buffer)
                    Command.Icon = New Icon(Stream, 16, 16)

                    Buffer = Nothing
                    Stream = Nothing
                End If

                Me.C1CommandHolder1.Commands.Add(Command)
                '装入工具栏
                If Trim(Row("FButtonText")) <> "" Then
                    Dim Link As C1.Win.C1Command.C1CommandLink
                    Link = New C1.Win.C1Command.C1CommandLink(Command)
                    Link.Text = Row("FButtonText")
                    Link.Delimiter = Row("FButtonDelimiter")
                    Link.ToolTipText = Row("FToolTipText")

                    Me.C1ToolBar2.CommandLinks.Insert(IIf(Row("FButtonIndex") >= 0 AndAlso Row("FButtonIndex") <= Me.C1ToolBar2.CommandLinks.Count, Row("FButtonIndex"), Me.C1ToolBar2.CommandLinks.Count), Link)
                End If
            Next

            Table.Dispose()
            Table = Nothing
            ' Like GridCommand, this grid is tagged "Load" only after it has been filled.
            Me.GridCommand2.Tag = "Load"

        End If

        ' Runs in both modes, shading light grey every field row whose FPropType reads as 0.
        For i As Integer = 0 To Me.GridFields.Rows.Count - 1
            If GridFields.Item(i, "FPropType", Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer, True) = 0 Then
                Me.GridFields.Rows(i).Style.BackColor = Color.LightGray
            End If
        Next
    End Sub

End Class
