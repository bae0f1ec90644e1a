' Builds the basic-item editor form when it loads. It restores saved size and editor preferences,
' creates toolbar commands from t_itemcommand rows, decides whether the record may be edited and
' reads the item class settings from t_ItemClass. It then builds one property grid tab per
' property page and one image tab per image property from t_ItemPropDesc, and links each grid row
' to its date, document, colour or combo editor through the Value cell's Tag. While filling the
' grids it collects the select list and left joins into SQLString. It then raises the form-load
' extension event and either starts a new record or reads ItemID, so everything before that point
' must already be in place when AddNew or ReadData run.
Imports C1.Win.C1Command
Imports Easy.Win.Input
Imports Easy.Win.MiriBex
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyWhere

Partial Public Class BasicItemEditorForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once per form instance. The steps are ordered: ItemClassID, EditMode, CnnMain and
    ''' CnnAccount must already be set, and the grids, editors and SQLString must be complete before
    ''' the extension event, AddNew and ReadData use them.
    ''' </summary>
    Private Sub BasicItemEditorForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim intFirstColWidth, intRowHeight As Integer
        Dim strLayout As String
        Dim strSrcTable, strFilterTable As String

        ' The saved local layout is a comma-separated "width,height,first column width" string
        ' kept per item class, for example "800,600,120". When nothing is saved, the designer size
        ' stays and intFirstColWidth stays 0, so the Name column keeps the grid's default width.
        strLayout = EasyUser.ReadLocalValue("Basic.BasicItemEditorForm-" & ItemClassID, "")
        If strLayout <> "" Then
            Width = Val(EasyFC.GetSubString(strLayout, ",", 1))
            Height = Val(EasyFC.GetSubString(strLayout, ",", 2))
            intFirstColWidth = Val(EasyFC.GetSubString(strLayout, ",", 3))
        End If

        ' The per-user row height defaults to 18. That value counts as "not customised": the spin
        ' box is left alone and intRowHeight becomes 0, so Rows.MinSize later sets no minimum
        ' above what the grid already uses.
        intRowHeight = Val(EasyUser.ReadUserPrivateValue("EasyBase-" & ItemClassID & "-RowHeight", 18))
        If intRowHeight <> 18 Then
            numRowHeight.Value = intRowHeight
        Else
            intRowHeight = 0
        End If

        ' The drop-down preference string is a flag in its first character followed by a number.
        ' With "10", the arrow is shown and auto drop-down at focus is switched off. With "11",
        ' the arrow is shown and the opening style stays Default. A first character other than 1
        ' leaves both enums at Default.
        strLayout = EasyUser.ReadUserPrivateValue("EasyBase-" & ItemClassID & "-DropDownStyle", "")
        Dim DropDownArrow As EasyComboBox.DropDownArrowEnum = EasyComboBox.DropDownArrowEnum.Default
        Dim OpenDropDownStyle As EasyComboBox.OpenDropDownStyleEnum = EasyComboBox.OpenDropDownStyleEnum.Default
        ' DropDownArrow and OpenDropDownStyle are kept in locals so that every combo box and date
        ' picker created further down gets the same user setting.
        If Val(Strings.Left(strLayout, 1)) = 1 Then
            chkShowDropDownArrow.Checked = True
            chkAutoDropDownAtFocus.Enabled = True
            DropDownArrow = EasyComboBox.DropDownArrowEnum.Show
            If Val(Mid(strLayout, 2)) = 0 Then
                chkAutoDropDownAtFocus.Checked = False
                OpenDropDownStyle = EasyComboBox.OpenDropDownStyleEnum.NeverAutoDropDown
            End If
        End If

        Dim strSql As String
        ' In the default language the command texts come straight from t_itemcommand. In any other
        ' language the query below adds translated columns, and the form's own menus, toolbar and
        ' tab are relabelled first.
        If EasyUser.IsDefaultLanguage Then
            strSql = "Select * from t_itemcommand" & _
                                " Where FItemClassID='" & ItemClassID & "'" & _
                                " And FForm=1 And FUsed=1" & _
                                " Order by FButtonIndex"
        Else
            EasyUser.SetCommandLanguage("Bill.Component.DataWindow.Menu", C1CommandHolder1)
            EasyUser.SetToolBarLanguage("Basic.BasicItemEditorForm.ToolBar", C1ToolBar1)

            ' The two fixed toolbar buttons are translated one by one because they are not rows in
            ' t_itemcommand.
            cmdNew.Text = EasyUser.GetLanguageText("Basic.BasicItemEditorForm.ToolBar.cmdNew", "新增")    ' 单据明细界面[新增]
            cmdNewCopy.Text = EasyUser.GetLanguageText("Basic.BasicItemEditorForm.ToolBar.cmdNewCopy", "复制新增")    ' 单据明细界面[复制新增]

            EasyUser.SetTabPageLanguage("Basic.BasicItemEditorForm.TabControl.tpgPara", tpgPara)

            ' Each of the five left joins looks up a t_LanguageData key of the form
            ' "t_itemcommand.<ItemClassID>.<FCommandName>.<field>" in the current language. isnull
            ' falls back to the base column, so each _l column holds the translation when one
            ' exists and the original text otherwise. The order by FButtonIndex makes toolbar
            ' buttons get inserted in index order.
            strSql = "Select a.*,isnull(l.FText,a.FCommandText) as FCommandText_l," & _
                                "isnull(l2.FText,a.FButtonText) as FButtonText_l," & _
                                "isnull(l3.FText,a.FToolTipText) as FToolTipText_l," & _
                                "isnull(l4.FText,a.FContextMenuText) as FContextMenuText_l," & _
                                "isnull(l5.FText,a.FDisabledPrompt) as FDisabledPrompt_l" & _
                            " from t_itemcommand a" & _
                                " left outer join t_LanguageData l" & _
                                        " on '" & "t_itemcommand." & ItemClassID & ".'+FCommandName+'.FCommandText'=l.FKey" & _
                                        " And l.FLanguageName='" & EasyUser.Language & "'" & _
                                " left outer join t_LanguageData l2" & _
                                        " on '" & "t_itemcommand." & ItemClassID & ".'+FCommandName+'.FButtonText'=l2.FKey" & _
                                        " And l2.FLanguageName='" & EasyUser.Language & "'" & _
                                " left outer join t_LanguageData l3" & _
                                        " on '" & "t_itemcommand." & ItemClassID & ".'+FCommandName+'.FToolTipText'=l3.FKey" & _
                                        " And l3.FLanguageName='" & EasyUser.Language & "'" & _
                                " left outer join t_LanguageData l4" & _
                                        " on '" & "t_itemcommand." & ItemClassID & ".'+FCommandName+'.FContextMenuText'=l4.FKey" & _
                                        " And l4.FLanguageName='" & EasyUser.Language & "'" & _
                                " left outer join t_LanguageData l5" & _
                                        " on '" & "t_itemcommand." & ItemClassID & ".'+FCommandName+'.FDisabledPrompt'=l5.FKey" & _
                                        " And l5.FLanguageName='" & EasyUser.Language & "'" & _
                            " Where a.FItemClassID='" & ItemClassID & "'" & _
                                " And a.FForm=1 And a.FUsed=1" & _
                            " Order by a.FButtonIndex"
        End If

        ' Rows with FCommandClass of 0 or more create new commands. Rows with a negative class
        ' instead change a command that already exists in C1CommandHolder1 under the same name.
        Dim oDataTable As DataTable = CnnMain.GetDataTable(strSql)
        Dim oDataRow As DataRow
        For Each oDataRow In oDataTable.Rows
            If oDataRow("FCommandClass") >= 0 Then
                Dim oC1Command As New C1Command
                oC1Command.Name = oDataRow("FCommandName")
                If EasyUser.IsDefaultLanguage Then
                    oC1Command.Text = oDataRow("FCommandText")
                Else
                    ' A command's Text is only overwritten when the localized text is non-empty,
                    ' so an empty translation leaves whatever Text the new command already has.
                    If oDataRow("FCommandText_l") <> "" Then
                        oC1Command.Text = oDataRow("FCommandText_l")
                    End If
                End If
                ' Category is packed as "Design:<class>|" followed by tab-separated visible
                ' expression, enabled expression, disabled prompt and protect flag, for example
                ' "Design:1|<tab>vis<tab>en<tab>prompt<tab>0". Code that reads the category has to
                ' split it on tabs in this same order.
                oC1Command.Category = "Design:" & oDataRow("FCommandClass") & "|" & vbTab & oDataRow("FVisibleExpress") & vbTab & oDataRow("FEnabledExpress") & vbTab
                If EasyUser.IsDefaultLanguage = True Then
                    oC1Command.Category = oC1Command.Category & oDataRow("FDisabledPrompt")
                Else
                    If oDataRow("FDisabledPrompt_l") <> "" Then
                        oC1Command.Category = oC1Command.Category & oDataRow("FDisabledPrompt_l")
                    Else
                        oC1Command.Category = oC1Command.Category & oDataRow("FDisabledPrompt")
                    End If
                End If
                oC1Command.Category = oC1Command.Category & vbTab & oDataRow("FProtect")

                ' Visibility follows FUsed. The query only returns FUsed=1 rows, so every command
                ' added here starts out visible.
                oC1Command.Visible = oDataRow("FUsed")
                ' A stored icon is read from its bytes through a MemoryStream and requested at
                ' 16×16 for the menu and toolbar. Rows with a null FIcon get no icon.
                If IsDBNull(oDataRow("FIcon")) = False Then
                    Dim intImage() As Byte
                    Dim ms As IO.MemoryStream
                    intImage = CType(oDataRow("FIcon"), Byte())
                    ms = New IO.MemoryStream(intImage)
                    oC1Command.Icon = New System.Drawing.Icon(ms, 16, 16)
                    intImage = Nothing
                    ms = Nothing
                End If

                ' The command must be in the holder before a C1CommandLink to it is placed on the
                ' toolbar.
                Me.C1CommandHolder1.Commands.Add(oC1Command)

                ' Only commands with button text get a toolbar button. The others exist only as
                ' commands, for example for menus.
                If Trim(oDataRow("FButtonText")) <> "" Then
                    Dim oLinkMenu As New C1CommandLink(oC1Command)

                    If EasyUser.IsDefaultLanguage Then
                        oLinkMenu.Text = oDataRow("FButtonText")
                        oLinkMenu.ToolTipText = oDataRow("FToolTipText")
                    Else
                        If oDataRow("FButtonText_l") <> "" Then
                            oLinkMenu.Text = oDataRow("FButtonText_l")
                        End If
                        If oDataRow("FToolTipText_l") <> "" Then
                            oLinkMenu.ToolTipText = oDataRow("FToolTipText_l")
                        End If
                    End If
                    ' FButtonDelimiter decides whether a separator is drawn before this button.
                    oLinkMenu.Delimiter = oDataRow("FButtonDelimiter")

                    ' The insert position is clamped to the current link count. With 3 links and
                    ' FButtonIndex 5 the button goes to position 3, the end, so sparse or
                    ' too-large indexes never go out of range.
                    C1ToolBar1.CommandLinks.Insert(IIf(oDataRow("FButtonIndex") <= C1ToolBar1.CommandLinks.Count,
                        oDataRow("FButtonIndex"), C1ToolBar1.CommandLinks.Count), oLinkMenu)
                End If
            Else
                ' For negative command classes the row adjusts a built-in command: its Category is
                ' replaced by just "<enabled expression><tab><disabled prompt>", without the
                ' "Design:" prefix or the visible expression.
                Dim oC1Command As C1Command = C1CommandHolder1.Commands.Item(oDataRow("FCommandName"))
                oC1Command.Category = oDataRow("FEnabledExpress") & vbTab
                If EasyUser.IsDefaultLanguage = True Then
                    oC1Command.Category = oC1Command.Category & oDataRow("FDisabledPrompt")
                Else
                    If oDataRow("FDisabledPrompt_l") <> "" Then
                        oC1Command.Category = oC1Command.Category & oDataRow("FDisabledPrompt_l")
                    Else
                        oC1Command.Category = oC1Command.Category & oDataRow("FDisabledPrompt")
                    End If
                End If
            End If
        Next
        ' The command table is no longer needed, and oDataTable is reused for later queries.
        oDataTable.Dispose()
        oDataTable = Nothing

        ' The skin is applied after the dynamic commands exist so that they are styled too. The
        ' focus colour read further down also comes from EasyUser.Skin.
        EasyUser.SetSkin(Me)

        ' Editable is decided here. Browse mode is never editable, and a connection to an account
        ' other than CnnMain is treated as a history account and made read-only. Edit mode on the
        ' main account depends on the class permission check. Add mode on the main account leaves
        ' Editable as it already was.
        If EditMode <> OperateModeEnum.Brow Then
            If CnnAccount Is CnnMain Then
                If EditMode = OperateModeEnum.Edit Then
                    Editable = EasyUser.CheckEnabledBasicClass(ItemClassID, Operate1Enum.Edit, False, False, 0)
                    If Editable = False Then
                        ' The reason text goes into stbHelp.Tag, where it can be shown as the
                        ' read-only explanation.
                        stbHelp.Tag = EasyUser.GetLanguageText("Basic.BasicItemEditorForm.Prompt2", "对不起，你没有修改") & _
                                        ClassName & EasyUser.GetLanguageText("Basic.BasicItemEditorForm.Prompt3", "的权限！")
                    End If
                End If
            Else
                stbHelp.Tag = EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！")
                Editable = False
            End If
        Else
            Editable = False
        End If
        ' Batch printing needs the grid used to locate records, so the button is hidden when none
        ' was given.
        If RecLocateGrid Is Nothing Then cmdBatchPrint.Visible = False

        ' One row from t_ItemClass carries all class-level settings used by the rest of the load:
        ' the table to query, the group table, code rules, tree shape and protection flags.
        oDataRow = CnnMain.GetSingleRow("Select FSQLTableName,FName,FUpdateType,FCodeType,FDataMustAtLeaf,FGroupLevels,FNodeKeyLength,FGroupTableName,FGroupCodeRule,FDataStyle,FCheckActive,FEditableAfterCheck,FRecordViewProtect" & _
                    " from t_ItemClass" & _
                    " where FItemClassID='" & ItemClassID & "'")
        ' Without a class row the form cannot build its property pages or SQL, so loading stops
        ' after the message and the form stays as it is.
        If Not (oDataRow Is Nothing) Then
            SQLTableName = oDataRow("FSQLTableName")
            GroupTableName = oDataRow("FGroupTableName")
            ' The class name is looked up as a translation keyed by "t_ItemClass.<table name>",
            ' with the trimmed FName as the fallback.
            ClassName = EasyUser.GetLanguageText("t_ItemClass." & SQLTableName, 1, Trim(oDataRow("FName")))
            UpdateType = oDataRow("FUpdateType")
            CodeType = oDataRow("FCodeType")

            DataMustAtLeaf = oDataRow("FDataMustAtLeaf")
            GroupLevels = oDataRow("FGroupLevels")
            NodeKeyLength = oDataRow("FNodeKeyLength")
            DataStyle = oDataRow("FDataStyle")
            CheckActive = oDataRow("FCheckActive")
            EditableAfterCheck = oDataRow("FEditableAfterCheck")
            RecordViewProtect = oDataRow("FRecordViewProtect")

            ' The caption is "<class name>—<mode>", where the mode is Add, Edit or View. Any
            ' EditMode other than Add or Edit gets the View caption.
            If EditMode = OperateModeEnum.Add Then
                Text = ClassName & "—" & EasyUser.GetLanguageText("Basic.BasicItemEditorForm.strAdd", "新增")   ' 基础资料新建窗体[新增]
            ElseIf EditMode = OperateModeEnum.Edit Then
                Text = ClassName & "—" & EasyUser.GetLanguageText("Basic.BasicItemEditorForm.strEdit", "修改")   ' 基础资料新建窗体[修改]
            Else
                Text = ClassName & "—" & EasyUser.GetLanguageText("Basic.BasicItemEditorForm.strView", "查看")    ' 基础资料新建窗体[查看]
            End If
        Else
            MsgBox("无效基础数据表！")
            Exit Sub
        End If
        ' With DataStyle 0 the code format comes from the FCode entry in t_DBKey for this table,
        ' and "#####" is used when that entry is empty. Any other DataStyle uses the group code
        ' rule from t_ItemClass.
        If DataStyle = 0 Then
            Format = CnnMain.GetSingleValue("Select isnull(FFormat,'') From t_DBKey Where FTableName='" & SQLTableName & "' And FFieldName='FCode'")
            If Format = "" Then Format = "#####"
        Else
            Format = oDataRow("FGroupCodeRule")
        End If

        ' The design-time page is removed so that PropPage only holds the pages generated below.
        ' The later loops rely on each page's Tag being either an EasyGrid or an EasyImage.
        PropPage.TabPages.Remove(PropPage1)

        Dim FocusBackColor As Color
        ' Without a skin, editors and the grid focus cell use white.
        If EasyUser.Skin Is Nothing Then
            FocusBackColor = Color.White
        Else
            FocusBackColor = EasyUser.Skin.EditorFocusBackColor
        End If

        '属性表
        oDataTable = CnnMain.GetDataTable("Select FPageName From t_ItemPropDesc Where FItemClassID='" & ItemClassID & "' and FDataType<>'图像' group by FPageName")
        Dim i, j As Integer
        Dim oDockingTabPage As C1DockingTabPage
        Dim oEasyGrid As EasyGrid
        Dim oC1Column As EasyGrid.Column
        ' Each distinct non-image FPageName becomes one tab that holds one EasyGrid. Tabs are
        ' created here with empty grids, and the rows are filled per tab further down.
        For i = 0 To oDataTable.Rows.Count - 1
            oDockingTabPage = New C1DockingTabPage

            oDockingTabPage.Text = Trim(oDataTable.Rows(i)("FPageName"))
            PropPage.TabPages.Add(oDockingTabPage)

            oEasyGrid = New EasyGrid
            With oEasyGrid
                .ShowCaption = False

                ' When intRowHeight is 0 (no custom height), MinSize adds no extra minimum.
                .FlexGrid.Rows.MinSize = intRowHeight
                .AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
                .ExtendLastCol = True
                .FocusAutoEdit = True
                .AllowEditing = True
                .SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Default
                .HighLight = EasyGrid.HighLightEnum.WithFocus   '只有焦点落在表格控件上（不包括编辑区域）时才显示焦点行（列）
                .Styles.Focus.BackColor = FocusBackColor

                ' Column order matters: Name and Value are the visible pair, and the hidden
                ' columns after them hold each property's metadata, which other code reads by
                ' field name.
                oC1Column = .Cols.Add
                oC1Column.FieldName = "Name"
                oC1Column.FieldType = EasyGrid.Column.FieldTypeEnum.[String]
                oC1Column.TextAlign = EasyGrid.Column.AlignEnum.Left
                If intFirstColWidth > 0 Then
                    oC1Column.Width = intFirstColWidth
                End If
                oC1Column.AllowEditing = False
                oC1Column = Nothing

                oC1Column = .Cols.Add
                oC1Column.FieldName = "Value"
                oC1Column.FieldType = EasyGrid.Column.FieldTypeEnum.[String]
                oC1Column.TextAlign = EasyGrid.Column.AlignEnum.Left
                ' The Value width is computed from the grid's width at creation time, before it is
                ' docked. ExtendLastCol also stretches the last column to fill.
                oC1Column.Width = oEasyGrid.Width - oEasyGrid.Cols("Name").Width
                oC1Column = Nothing

                oC1Column = .Cols.Add
                oC1Column.FieldName = "SQLColumnName"
                oC1Column.FieldType = EasyGrid.Column.FieldTypeEnum.[String]
                oC1Column.Visible = False
                oC1Column = Nothing

                oC1Column = .Cols.Add
                oC1Column.FieldName = "DataType"
                oC1Column.FieldType = EasyGrid.Column.FieldTypeEnum.[String]
                oC1Column.Visible = False
                oC1Column = Nothing

                oC1Column = .Cols.Add
                oC1Column.FieldName = "SrcTable"
                oC1Column.FieldType = EasyGrid.Column.FieldTypeEnum.[String]
                oC1Column.Visible = False
                oC1Column = Nothing

                oC1Column = .Cols.Add
                oC1Column.FieldName = "SrcField"
                oC1Column.FieldType = EasyGrid.Column.FieldTypeEnum.[String]
                oC1Column.Visible = False
                oC1Column = Nothing

                oC1Column = .Cols.Add
                oC1Column.FieldName = "FilterField"
                oC1Column.FieldType = EasyGrid.Column.FieldTypeEnum.[String]
                oC1Column.Visible = False
                oC1Column = Nothing

                oC1Column = .Cols.Add
                oC1Column.FieldName = "DisplayField"
                oC1Column.FieldType = EasyGrid.Column.FieldTypeEnum.[String]
                oC1Column.Visible = False
                oC1Column = Nothing

                oC1Column = .Cols.Add
                oC1Column.FieldName = "MustInput"
                oC1Column.FieldType = EasyGrid.Column.FieldTypeEnum.[Boolean]
                oC1Column.Visible = False
                oC1Column = Nothing

                oC1Column = .Cols.Add
                oC1Column.FieldName = "DefaultValue"
                oC1Column.FieldType = EasyGrid.Column.FieldTypeEnum.[String]
                oC1Column.Visible = False
                oC1Column = Nothing

                oC1Column = .Cols.Add
                oC1Column.FieldName = "Unique"
                oC1Column.FieldType = EasyGrid.Column.FieldTypeEnum.[Boolean]
                oC1Column.Visible = False
                oC1Column = Nothing

                oC1Column = .Cols.Add
                oC1Column.FieldName = "Editable"
                oC1Column.FieldType = EasyGrid.Column.FieldTypeEnum.[Boolean]
                oC1Column.Visible = False
                oC1Column = Nothing

                oC1Column = .Cols.Add
                oC1Column.FieldName = "Protect"
                oC1Column.FieldType = EasyGrid.Column.FieldTypeEnum.[Boolean]
                oC1Column.Visible = False
                oC1Column = Nothing

                oC1Column = .Cols.Add
                oC1Column.FieldName = "Express"
                oC1Column.FieldType = EasyGrid.Column.FieldTypeEnum.[String]
                oC1Column.Visible = False
                oC1Column = Nothing

                oC1Column = .Cols.Add
                oC1Column.FieldName = "ValidExpress"
                oC1Column.FieldType = EasyGrid.Column.FieldTypeEnum.[String]
                oC1Column.Visible = False
                oC1Column = Nothing

                ' Fill docking makes the grid take the whole tab page.
                oEasyGrid.Dock = System.Windows.Forms.DockStyle.Fill

                ' Two fixed columns keep the label side in place while scrolling. The fixed style
                ' is given the grid's own background and the normal border colour, so those cells
                ' look like ordinary cells instead of headers.
                .FlexGrid.Cols.Fixed = 2
                .FlexGrid.Styles.Fixed.BackColor = oEasyGrid.BackColor
                .FlexGrid.Styles.Fixed.Border.Color = .FlexGrid.Styles.Normal.Border.Color

                .FlexGrid.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.None
                .AllowFreezing = C1.Win.C1FlexGrid.AllowFreezingEnum.Rows
            End With

            ' The tab's Tag points to its grid. Later loops tell grid pages from image pages with
            ' TypeOf on this Tag.
            oDockingTabPage.Controls.Add(oEasyGrid)
            oDockingTabPage.Tag = oEasyGrid

            ' Every generated grid shares the same handlers, so the handlers have to find their
            ' grid through the sender, not through a fixed field.
            AddHandler oEasyGrid.MouseDown, AddressOf EasyGrid_MouseDown
            AddHandler oEasyGrid.MouseMove, AddressOf EasyGrid_MouseMove
            AddHandler oEasyGrid.MouseUp, AddressOf EasyGrid_MouseUp

            AddHandler oEasyGrid.EnterCell, AddressOf EasyGrid_EnterCell
            AddHandler oEasyGrid.LeaveCell, AddressOf EasyGrid_LeaveCell
            AddHandler oEasyGrid.ValidateEdit, AddressOf EasyGrid_ValidateEdit
            AddHandler oEasyGrid.KeyUpEdit, AddressOf EasyGrid_KeyUpEdit
            AddHandler oEasyGrid.ItemChanged, AddressOf EasyGrid_ItemChanged

            AddHandler oEasyGrid.BeforeEdit, AddressOf EasyGrid_BeforeEdit
            AddHandler oEasyGrid.ChangeEdit, AddressOf EasyGrid_ChangeEdit
        Next

        '图像信息
        If EasyUser.IsDefaultLanguage Then
            ' Each image property gets its own tab, ordered by FIndex. In a non-default language
            ' the tab title comes from t_LanguageData under the key "<SQLTableName>.<column>" with
            ' FClass=1, falling back to FName.
            strSql = "Select FName,FSQLColumnName,FSize,FEditable,FIsCopy,FVisible,FEditorType,FImageStoreType,FImageServerStorePath,FFormat,FProtect,FViewableUsers,FEditableUsers" & _
                " From t_ItemPropDesc Where FItemClassID='" & ItemClassID & "' And FDataType='图像' Order by FIndex"
        Else
            strSql = "Select IsNull(l.FText,a.FName) as FName,a.FSQLColumnName,a.FSize,a.FEditable,a.FIsCopy,a.FVisible,a.FEditorType,a.FImageStoreType,a.FImageServerStorePath,a.FFormat,a.FProtect,a.FViewableUsers,a.FEditableUsers" & _
                " from t_ItemPropDesc a" & _
                    " left outer join t_LanguageData l" & _
                        " on l.FKey='" & SQLTableName & ".'+a.FSQLColumnName And l.FLanguageName='" & EasyUser.Language & "' And l.FClass=1" & _
                " Where a.FItemClassID='" & ItemClassID & "'" & _
                    " and a.FDataType='图像' Order by a.FIndex"
        End If
        oDataTable = CnnMain.GetDataTable(strSql)
        ' Image tabs are added after all grid tabs, so grid pages come first in PropPage.
        For i = 0 To oDataTable.Rows.Count - 1
            Dim oTabPage As C1DockingTabPage = New C1DockingTabPage

            oTabPage.Text = Trim(oDataTable.Rows(i)("FName"))
            PropPage.TabPages.Add(oTabPage)

            '图像框
            Dim oPictureBox As EasyImage = New EasyImage
            oPictureBox.BorderStyle = BorderStyle.FixedSingle
            ' FFormat picks the picture sizing. Values that match none of the cases leave SizeMode
            ' as the control's default.
            Select Case (oDataTable.Rows(i)("FFormat"))
                Case "普通", ""
                    oPictureBox.SizeMode = PictureBoxSizeMode.Normal
                Case "居中"
                    oPictureBox.SizeMode = PictureBoxSizeMode.CenterImage
                Case "缩放"
                    oPictureBox.SizeMode = PictureBoxSizeMode.Zoom
                Case "填充"
                    oPictureBox.SizeMode = PictureBoxSizeMode.StretchImage
            End Select

            ' The EasyImage is bound to its column by DB_FieldName. That is also the name the SQL
            ' builder below adds to the select list for image pages.
            oPictureBox.DB_FieldName = oDataTable.Rows(i)("FSQLColumnName")
            oPictureBox.DB_Editable = oDataTable.Rows(i)("FEditable")
            oPictureBox.DB_Protect = oDataTable.Rows(i)("FProtect")
            oPictureBox.Visible = oDataTable.Rows(i)("FVisible")

            oPictureBox.MaxSize = oDataTable.Rows(i)("FEditorType")
            ' For protected images, visibility and editability are further limited by the user
            ' lists. Each flag can only be switched off here, never on.
            If oDataTable.Rows(i)("FProtect") Then
                oPictureBox.Visible = (oPictureBox.Visible AndAlso EasyUser.CheckEnabled(oDataTable.Rows(i)("FViewableUsers"), 0))
                oPictureBox.DB_Editable = (oPictureBox.DB_Editable AndAlso EasyUser.CheckEnabled(oDataTable.Rows(i)("FEditableUsers"), 0))
            End If
            oPictureBox.DB_IsCopy = oDataTable.Rows(i)("FIsCopy")
            oPictureBox.DB_StoreType = oDataTable.Rows(i)("FImageStoreType")
            oPictureBox.DB_ServerStorePath = oDataTable.Rows(i)("FImageServerStorePath")

            oPictureBox.Dock = DockStyle.Fill
            ' Double-clicking any generated image goes to the same handler.
            AddHandler oPictureBox.DoubleClick, AddressOf PictureBox1_DoubleClick

            oTabPage.Controls.Add(oPictureBox)
            ' The Tag is set after the image is placed, so the SQL loop can read DB_FieldName back
            ' from it.
            oTabPage.Tag = oPictureBox
        Next

        '读取SQL语句
        Dim oTempStringBuilder As System.Text.StringBuilder = New System.Text.StringBuilder
        ' strStringBuilder collects the select list and oTempStringBuilder collects "From <table>"
        ' plus any left joins. The two are joined into SQLString after all tabs have been
        ' processed.
        Dim strStringBuilder As System.Text.StringBuilder = New System.Text.StringBuilder
        strStringBuilder.Append("Select ")
        oTempStringBuilder.Append("From ").Append(SQLTableName)
        ' Pages are visited in tab order. Grid pages add their property columns, and image pages
        ' add their single image column.
        For i = 0 To PropPage.TabPages.Count - 1
            If TypeOf PropPage.TabPages(i).Tag Is EasyGrid Then
                If EasyUser.IsDefaultLanguage Then
                    ' Each grid gets the rows of its own page plus every FPropType=0 row.
                    ' Properties of type 0 therefore appear on every grid page, so the select list
                    ' takes them only from the first page (i = 0), which avoids selecting the same
                    ' column twice.
                    strSql = "Select * from t_ItemPropDesc Where FItemClassID='" & ItemClassID & "' And (FPageName='" & PropPage.TabPages(i).Text & "' Or FPropType=0)" & _
                            " And FDataType<>'图像' Order by FIndex,FPageName"
                Else
                    ' The localized variant puts the translated name first as FName, before a.*.
                    ' The duplicate FName from a.* comes after it.
                    strSql = "Select IsNull(l.FText,a.FName) as FName,a.*" & _
                        " from t_ItemPropDesc a" & _
                            " left outer join t_LanguageData l" & _
                                " on l.FKey='" & SQLTableName & ".'+a.FSQLColumnName And l.FLanguageName='" & EasyUser.Language & "' And l.FClass=1" & _
                        " Where a.FItemClassID='" & ItemClassID & "' And (a.FPageName='" & PropPage.TabPages(i).Text & "' Or a.FPropType=0)" & _
                            " And FDataType<>'图像' Order by a.FIndex,a.FPageName"
                End If
                oDataTable = CnnMain.GetDataTable(strSql)

                Dim oGrid As EasyGrid = PropPage.TabPages(i).Tag
                ' The grid gets exactly one row per property. Row j stays matched to oDataTable
                ' row j for the rest of the loop.
                oGrid.Rows.Count = oDataTable.Rows.Count
                For j = 0 To oDataTable.Rows.Count - 1
                    oDataRow = oDataTable.Rows(j)
                    ' FVisible sets the row's visibility, and protected rows are further limited
                    ' by the viewer list, which can only hide a row.
                    oGrid.Rows(j).Visible = oDataRow("FVisible")
                    If oDataRow("FProtect") Then
                        oGrid.Rows(j).Visible = (oGrid.Rows(j).Visible AndAlso EasyUser.CheckEnabled(oDataRow("FViewableUsers"), 0))
                    End If
                    ' Metadata that has no column of its own is kept in cell Tags: Name holds the
                    ' comment, DataType holds the size, and Editable holds the copy flag. Later,
                    ' SQLColumnName's Tag holds the edit mask.
                    oGrid.Item(j, "SQLColumnName") = oDataRow("FSQLColumnName")
                    oGrid.Cell(j, "Name").Tag = oDataRow("FComment")
                    oGrid.Item(j, "DataType") = oDataRow("FDataType")
                    oGrid.Cell(j, "DataType").Tag = oDataRow("FSize")
                    oGrid.Item(j, "DefaultValue") = oDataRow("FDefaultValue")
                    oGrid.Item(j, "MustInput") = oDataRow("FMustInput")
                    oGrid.Item(j, "Editable") = oDataRow("FEditable")
                    oGrid.Cell(j, "Editable").Tag = oDataRow("FIsCopy")
                    oGrid.Item(j, "Protect") = oDataRow("FProtect")
                    oGrid.Item(j, "Unique") = oDataRow("FUnique")

                    ' FExpress may hold a plain expression, a "sql:" part and a "local:" part.
                    ' Positions are searched in a lower-cased copy, so the prefixes match in any
                    ' case, and Mid then cuts the original text at the same positions.
                    Dim strExpress As String = LCase(oDataRow("FExpress"))
                    Dim intPos1 As Integer = InStr(strExpress, "sql:")
                    Dim intPos2 As Integer = InStr(LCase(oDataRow("FExpress")), "local:")
                    ' The Express column keeps only the part that is not "sql:". With no "sql:"
                    ' part the whole FExpress is kept.
                    If intPos1 > 0 Then
                        ' When "sql:" comes after "local:" or there is no "local:", the Express
                        ' column gets the text before "sql:" (minus a leading "local:"). When
                        ' "sql:" comes first, it gets the text after "local:".
                        If intPos1 > intPos2 Then
                            If intPos2 = 0 Then
                                oGrid.Item(j, "Express") = Mid(oDataRow("FExpress"), 1, intPos1 - 1)
                            Else
                                ' This branch expects "local:" at position 1, so the text starts
                                ' at character 7. For "local:Aabcsql:X", intPos1 is 11 and Mid(s,
                                ' 7, 4) gives "Aabc".
                                oGrid.Item(j, "Express") = Mid(oDataRow("FExpress"), 7, intPos1 - 7)
                            End If
                        Else
                            oGrid.Item(j, "Express") = Mid(oDataRow("FExpress"), intPos2 + 6)
                        End If
                    Else
                        oGrid.Item(j, "Express") = oDataRow("FExpress")
                    End If

                    ' Rows without a source table store their own value. Rows with one get a join
                    ' and a lookup combo box in the branch further down.
                    If Trim(EasyFC.IsNull(oDataRow("FSrcTable"), "", "", False)) = "" Then
                        '非数据源
                        Dim strExpress1 As String
                        ' A plain column is selected as "<table>.<column>". On pages after the
                        ' first, only FPropType>0 rows are added, because the shared type-0 rows
                        ' were already taken from page 0.
                        If intPos1 = 0 Then
                            '非SQL表达式
                            If i = 0 Then
                                strStringBuilder.Append(SQLTableName & "." & oDataRow("FSQLColumnName") & ",")
                            ElseIf oDataTable.Rows(j)("FPropType") > 0 Then
                                strStringBuilder.Append(SQLTableName & "." & oDataRow("FSQLColumnName") & ",")
                            End If
                        Else
                            '读取SQL表达式
                            If intPos1 > intPos2 Or intPos2 = 0 Then
                                ' The SQL expression is the text after "sql:", up to "local:" when
                                ' that follows. For "sql:count(*)local:X", intPos1 is 1 and
                                ' intPos2 is 13, so Mid(s, 5, 8) gives "count(*)". The expression
                                ' is then selected under the property's column name.
                                strExpress1 = Mid(oDataRow("FExpress"), intPos1 + 4)
                            Else
                                strExpress1 = Mid(oDataRow("FExpress"), intPos1 + 4, intPos2 - intPos1 - 4)
                            End If
                            If i = 0 OrElse oDataTable.Rows(j)("FPropType") > 0 Then
                                strStringBuilder.Append(strExpress1 & " As " & oDataRow("FSQLColumnName") & ",")
                            End If
                        End If

                        ' The label is the trimmed (possibly translated) FName. Rows with a source
                        ' table get "..." added instead.
                        oGrid.Item(j, "Name") = Trim(oDataRow("FName"))
                        ' The data type decides the editor for the row. The editor control is
                        ' placed on the tab page and stored in the Value cell's Tag, which links
                        ' the grid row to its editor.
                        Select Case oDataRow("FDataType")
                            Case "日期"
                                Dim oEasyDatePicker As New EasyDatePicker
                                With oEasyDatePicker
                                    .BorderStyle = EasyDatePicker.BorderStyleEnum.None
                                    .Format = oDataTable.Rows(j)("FEditMask")
                                    ' The time-only formats keep the picker's default opening
                                    ' style. The other formats get NeverAutoDropDown when the
                                    ' user's combo setting is Default, and Default otherwise.
                                    If (.Format <> "ShortTime") And (.Format <> "LongTime") Then
                                        .OpenDropDownStyle = IIf(OpenDropDownStyle = EasyComboBox.OpenDropDownStyleEnum.Default,
                                            EasyDatePicker.OpenDropDownStyleEnum.NeverAutoDropDown,
                                            EasyDatePicker.OpenDropDownStyleEnum.Default)
                                    End If
                                    .DropDownArrow = DropDownArrow
                                End With

                                AddHandler oEasyDatePicker.ValueChanged, AddressOf EasyDatePicker_ValueChanged
                                AddHandler oEasyDatePicker.TextChanged, AddressOf EasyDatePicker_TextChanged
                                AddHandler oEasyDatePicker.Click, AddressOf EasyDatePicker_Click
                                AddHandler oEasyDatePicker.Enter, AddressOf EasyGridColEditor_Enter
                                PropPage.TabPages(i).Controls.Add(oEasyDatePicker)
                                oGrid.Cell(j, "Value").Tag = oEasyDatePicker
                            Case "逻辑"
                                ' Logical properties need no separate editor: the Value cell
                                ' becomes a checkbox, starting unchecked.
                                oGrid.SetCellCheck(j, "Value", C1.Win.C1FlexGrid.CheckEnum.Unchecked)
                            Case "文档"
                                ' Several t_ItemPropDesc columns are reused for documents:
                                ' FAutoPostBack sets encryption, FEditMask "1" turns on the
                                ' embedded editor, FDynFixedAttachFilter "1" turns on compression,
                                ' and FEditorType is the size limit.
                                Dim oEasyDocument As New EasyDocument
                                oEasyDocument.DB_FieldName = oDataRow("FSQLColumnName")
                                oEasyDocument.DB_StoreType = oDataRow("FImageStoreType")
                                oEasyDocument.MaxSize = oDataRow("FEditorType")
                                oEasyDocument.DB_Encrypt = oDataRow("FAutoPostBack")
                                oEasyDocument.DB_EmbeddedEditor = (oDataRow("FEditMask") = "1")
                                oEasyDocument.DB_Compress = (oDataRow("FDynFixedAttachFilter") = "1")
                                oEasyDocument.BackColor = FocusBackColor
                                If oDataRow("FImageStoreType") = 0 Then
                                    oEasyDocument.DB_UserFileNameStoreField = oDataRow("FImageServerStorePath")
                                Else
                                    oEasyDocument.DB_ServerStorePath = EasyFC.GetSubString(oDataRow("FImageServerStorePath"), vbTab, 1)
                                    oEasyDocument.DB_UserFileNameStoreField = EasyFC.GetSubString(oDataRow("FImageServerStorePath"), vbTab, 2)
                                End If

                                AddHandler oEasyDocument.ValueChanged, AddressOf EasyDocument_ValueChanged
                                AddHandler oEasyDocument.GetServerFileBytes, AddressOf EasyDocument_GetServerFileBytes
                                PropPage.TabPages(i).Controls.Add(oEasyDocument)
                                oGrid.Cell(j, "Value").Tag = oEasyDocument
                            Case "颜色"
                                Dim oEasyColor As New EasyColor
                                AddHandler oEasyColor.ValueChanged, AddressOf EasyColor_ValueChanged
                                PropPage.TabPages(i).Controls.Add(oEasyColor)
                                oGrid.Cell(j, "Value").Tag = oEasyColor
                            Case Else
                                ' Other types keep their edit mask in the SQLColumnName cell's
                                ' Tag. FColumnInfo decides whether the row gets a fixed-list combo
                                ' box or plain text editing in the grid.
                                oGrid.Cell(j, "SQLColumnName").Tag = oDataTable.Rows(j)("FEditMask")
                                If oDataTable.Rows(j)("FColumnInfo") <> "" Then
                                    Dim oEasyComboBox As EasyComboBox = New EasyComboBox
                                    oEasyComboBox.BorderStyle = EasyComboBox.BorderStyleEnum.None
                                    oEasyComboBox.OpenDropDownStyle = OpenDropDownStyle
                                    oEasyComboBox.DropDownArrow = DropDownArrow
                                    oEasyComboBox.AutoDropListWidth = True
                                    oEasyComboBox.Connection = CnnAccount
                                    ' When GetSubStringN returns 1 for the first "|" part of
                                    ' FColumnInfo split on ";", the list is treated as
                                    ' single-column: column 0 becomes FName, both value and text,
                                    ' and validation is off, so typed text is accepted as well.
                                    If EasyFC.GetSubStringN(EasyFC.GetSubString(oDataRow("FColumnInfo"), "|", 1), ";") = 1 Then
                                        oEasyComboBox.Cols(0).Name = "FName"
                                        oEasyComboBox.Cols(0).Visible = True
                                        ' Removing index 1 twice drops the second and third
                                        ' default columns, leaving only column 0. This relies on a
                                        ' new EasyComboBox starting with at least three columns.
                                        oEasyComboBox.Cols.Remove(1)
                                        oEasyComboBox.Cols.Remove(1)
                                        oEasyComboBox.ValueField = "FName"
                                        oEasyComboBox.TextField = "FName"
                                        oEasyComboBox.Validation = False
                                    Else
                                        ' In the two-column case, the value column stays as the
                                        ' combo box's ValueField and FName is shown. The
                                        ' "|"-packed Tags copy the layout used for data-source
                                        ' rows, with an empty alias before the first bar.
                                        oEasyComboBox.Cols.Remove(1)
                                        oEasyComboBox.TextField = "FName"
                                        oGrid.Cell(j, "SrcField").Tag = oDataRow("FSQLColumnName") & "|" & oEasyComboBox.ValueField
                                        oGrid.Cell(j, "FilterField").Tag = "|" & oEasyComboBox.TextField
                                        oGrid.Cell(j, "DisplayField").Tag = "|" & oEasyComboBox.TextField & "|" & oDataRow("FFormat")
                                    End If
                                    ' The "List:" prefix makes the combo box take its items from
                                    ' FColumnInfo and not from a query.
                                    oEasyComboBox.SourceString = "List:" & oDataRow("FColumnInfo")
                                    oEasyComboBox.DataType = EasyComboBox.FieldTypeEnum.[String]
                                    PropPage.TabPages(i).Controls.Add(oEasyComboBox)

                                    AddHandler oEasyComboBox.ValueChanged, AddressOf EasyComboBox_ValueChanged
                                    AddHandler oEasyComboBox.KeyDown, AddressOf EasyComboBox_KeyDown
                                    AddHandler oEasyComboBox.DoubleClick, AddressOf EasyComboBox_DoubleClick
                                    AddHandler oEasyComboBox.TextChanged, AddressOf EasyComboBox_TextChanged
                                    AddHandler oEasyComboBox.MouseDown, AddressOf EasyComboBox_MouseDown
                                    AddHandler oEasyComboBox.Enter, AddressOf EasyGridColEditor_Enter
                                    oGrid.Cell(j, "Value").Tag = oEasyComboBox
                                Else
                                    '备注不能在这儿写
                                    If (oDataRow("FDataType") = "备注") Or ((oDataRow("FDataType") = "文本") AndAlso ((oDataRow("FSize") >= SizeAsComment) Or (oDataRow("FImageStoreType") = 1))) Then
                                        ' Memo rows, and text rows whose size reaches
                                        ' SizeAsComment or whose store type is 1, get a taller
                                        ' row. Store type 1 also gets a shared word-wrapping,
                                        ' top-left "CellStyle", created only the first time in
                                        ' each grid and reused after that.
                                        If oDataRow("FImageStoreType") = 1 Then
                                            Dim intCellType As C1.Win.C1FlexGrid.CellStyle
                                            intCellType = oGrid.Styles.Item("CellStyle")
                                            If intCellType Is Nothing Then
                                                intCellType = oGrid.Styles.Add("CellStyle", oGrid.Styles.Normal)
                                                intCellType.WordWrap = True
                                                intCellType.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftTop
                                            End If
                                            oGrid.Cell(j, "Value").Style = intCellType
                                        End If
                                        oGrid.Rows(j).Height = CommentMinHeight
                                    End If
                                End If
                        End Select
                    Else
                        '数据源
                        Dim strExpress1 As String
                        ' For a lookup column whose stored field differs from the displayed one, a
                        ' join alias "<column>_<src field>" is made. For column FDept with source
                        ' field FID, display FName and filter FCode, the select list gets FDept,
                        ' FDept_FID.FName As FDept_FID and FDept_FID.FCode As FDept_FCode, plus
                        ' "Left Outer Join <src table> FDept_FID On <table>.FDept=FDept_FID.FID".
                        If intPos1 = 0 Then
                            If LCase(Trim(oDataRow("FSrcField"))) <> LCase(Trim(oDataRow("FDisplayField"))) Then
                                strSrcTable = Trim(oDataRow("FSQLColumnName")) & "_" & Trim(oDataRow("FSrcField"))
                                strFilterTable = Trim(oDataRow("FSQLColumnName")) & "_" & Trim(oDataRow("FFilterField"))
                                ' The same first-page-or-FPropType>0 rule as for plain columns
                                ' keeps a shared row from adding its columns or its join twice.
                                If i = 0 Then
                                    strStringBuilder.Append(SQLTableName & "." & oDataRow("FSQLColumnName") & ",")
                                    strStringBuilder.Append(strSrcTable & "." & oDataRow("FDisplayField") & " As " & strSrcTable & ",")
                                    strStringBuilder.Append(strSrcTable & "." & oDataRow("FFilterField") & " As " & strFilterTable & ",")

                                    oTempStringBuilder.Append(" Left Outer Join " & oDataRow("FSrcTable") & " " & strSrcTable & " On " & SQLTableName & "." & oDataRow("FSQLColumnName") & "=" & strSrcTable & "." & oDataRow("FSrcField"))
                                ElseIf oDataTable.Rows(j)("FPropType") > 0 Then
                                    strStringBuilder.Append(SQLTableName & "." & oDataRow("FSQLColumnName") & ",")
                                    strStringBuilder.Append(strSrcTable & "." & oDataRow("FDisplayField") & " As " & strSrcTable & ",")
                                    strStringBuilder.Append(strSrcTable & "." & oDataRow("FFilterField") & " As " & strFilterTable & ",")

                                    oTempStringBuilder.Append(" Left Outer Join " & oDataRow("FSrcTable") & " " & strSrcTable & " On " & SQLTableName & "." & oDataRow("FSQLColumnName") & "=" & strSrcTable & "." & oDataRow("FSrcField"))
                                End If
                            Else
                                ' When the source field is the display field, the stored value is
                                ' already what is shown. No join is added, and both aliases are
                                ' just the column name.
                                strSrcTable = Trim(oDataRow("FSQLColumnName"))
                                strFilterTable = Trim(oDataRow("FSQLColumnName"))
                                If i = 0 Then
                                    strStringBuilder.Append(SQLTableName & "." & oDataRow("FSQLColumnName") & ",")
                                ElseIf oDataTable.Rows(j)("FPropType") > 0 Then
                                    strStringBuilder.Append(SQLTableName & "." & oDataRow("FSQLColumnName") & ",")
                                End If
                            End If
                        Else
                            '读取SQL表达式
                            If intPos1 > intPos2 Or intPos2 = 0 Then
                                ' The SQL expression is cut out the same way as for rows without a
                                ' source table. Because an expression takes the place of the
                                ' column, no join is added for this row.
                                strExpress1 = Mid(oDataRow("FExpress"), intPos1 + 4)
                            Else
                                strExpress1 = Mid(oDataRow("FExpress"), intPos1 + 4, intPos2 - intPos1 - 4)
                            End If
                            If i = 0 OrElse oDataTable.Rows(j)("FPropType") > 0 Then
                                strStringBuilder.Append(strExpress1 & " As " & oDataRow("FSQLColumnName") & ",")
                            End If
                        End If

                        ' The "..." on the label marks rows whose value is picked from a source
                        ' table.
                        oGrid.Item(j, "Name") = Trim(oDataRow("FName")) & "..."
                        oGrid.Item(j, "SrcTable") = oDataRow("FSrcTable")
                        ' These Tags use "alias|field" and "alias|field|format" forms. The alias
                        ' is the one used in SQLString, so values can be read back from the joined
                        ' result under that name.
                        oGrid.Cell(j, "SrcField").Tag = oDataRow("FSQLColumnName") & "|" & oDataRow("FSrcField")
                        oGrid.Cell(j, "FilterField").Tag = strFilterTable & "|" & oDataRow("FFilterField")
                        oGrid.Cell(j, "DisplayField").Tag = strSrcTable & "|" & oDataRow("FDisplayField") & "|" & oDataRow("FFormat")

                        ' Every data-source row gets a combo box bound to CnnAccount, so lookups
                        ' run against the account database and not the main connection.
                        Dim oEasyComboBox As New EasyComboBox
                        oEasyComboBox.BorderStyle = EasyComboBox.BorderStyleEnum.None
                        oEasyComboBox.OpenDropDownStyle = OpenDropDownStyle
                        oEasyComboBox.DropDownArrow = DropDownArrow
                        oEasyComboBox.AutoDropListWidth = True
                        oEasyComboBox.Connection = CnnAccount

                        oEasyComboBox.ValueField = oDataRow("FSrcField")
                        oEasyComboBox.TextField = oDataRow("FFilterField")
                        oEasyComboBox.DB_DynFixedAttachFilter = EasyFC.IsNull(oDataRow("FDynFixedAttachFilter"), "", "", False)
                        oEasyComboBox.DB_DynTempAttachFilter = EasyFC.IsNull(oDataRow("FDynTempAttachFilter"), "", "", False)
                        '如果是采用FColumnInfo的方式，要求列名与ValueField、TextField相同
                        If oDataRow("FColumnInfo") = "" Then
                            ' Without FColumnInfo the three default columns become source field
                            ' (hidden), filter field and display field. The filter column is also
                            ' hidden when it is the same as the display field, so one field is not
                            ' listed twice.
                            oEasyComboBox.Cols(0).Name = oDataRow("FSrcField")
                            oEasyComboBox.Cols(0).Visible = False
                            oEasyComboBox.Cols(1).Name = oDataRow("FFilterField")
                            If LCase(Trim(oDataRow("FFilterField"))) = LCase(Trim(oDataRow("FDisplayField"))) Then
                                '单列过滤字段不显示
                                oEasyComboBox.Cols(1).Visible = False
                            End If
                            oEasyComboBox.Cols(2).Name = oDataRow("FDisplayField")
                        Else
                            ' With FColumnInfo the columns come from that string, so its column
                            ' names must match ValueField and TextField as set above.
                            oEasyComboBox.Cols.FromString(oDataRow("FColumnInfo"))
                        End If

                        ' When the source field is FName, the stored value is the text itself.
                        ' Validation is off so free text is accepted, and memo rows become a
                        ' multiline box of comment height.
                        If LCase(Trim(oDataRow("FSrcField"))) = "fname" Then
                            oEasyComboBox.Validation = False
                            oEasyComboBox.DataType = EasyComboBox.FieldTypeEnum.[String]
                            If oDataRow("FDataType") = "备注" Then
                                oEasyComboBox.MultiLine = True
                                oEasyComboBox.Height = CommentMinHeight
                            End If
                        End If

                        ' The query is chosen by source table name, compared in upper case. The
                        ' Tag keeps the query without ordering, SourceString adds the order, and
                        ' DB_AttachFilter repeats the filter condition on its own.
                        Dim strSrcTableName As String = UCase(Trim(oDataRow("FSrcTable")))
                        If strSrcTableName = "T_SUBMESSAGE" Then
                            ' The select list is the source field, plus the filter and display
                            ' fields only where they differ from it (trimmed, case-insensitive).
                            ' With source FID, filter FCode and display FID, this gives "Select
                            ' FID,FCode From t_SubMessage Where FTypeID='<FSrcFilter>' And
                            ' FDisabled=0".
                            oGrid.Cell(j, "SrcTable").Tag = "Select " & oDataRow("FSrcField") & _
                                    IIf(LCase(Trim(oDataRow("FFilterField"))) <> LCase(Trim(oDataRow("FSrcField"))), "," & oDataRow("FFilterField"), "") & _
                                    IIf(LCase(Trim(oDataRow("FDisplayField"))) <> LCase(Trim(oDataRow("FSrcField"))), "," & oDataRow("FDisplayField"), "") & _
                                    " From t_SubMessage" & _
                                    " Where FTypeID='" & EasyFC.IsNull(oDataRow("FSrcFilter"), "", "", False) & "' And FDisabled=0"
                            oEasyComboBox.SourceString = oGrid.Cell(j, "SrcTable").Tag & " Order by FCode"
                            oEasyComboBox.DB_AttachFilter = "FTypeID='" & EasyFC.IsNull(oDataRow("FSrcFilter"), "", "", False) & "' And FDisabled=0"
                        ElseIf strSrcTableName = "T_ITEMGROUP" Then
                            ' Groups are limited to this item class. When RecordViewProtect is
                            ' above 0, the query also keeps only groups that dbo.OperateAllow
                            ' passes for the current UserID, but DB_AttachFilter carries only the
                            ' class condition.
                            oGrid.Cell(j, "SrcTable").Tag = "Select " & oDataRow("FSrcField") & _
                                    IIf(LCase(Trim(oDataRow("FFilterField"))) <> LCase(Trim(oDataRow("FSrcField"))), "," & oDataRow("FFilterField"), "") & _
                                    IIf(LCase(Trim(oDataRow("FDisplayField"))) <> LCase(Trim(oDataRow("FSrcField"))), "," & oDataRow("FDisplayField"), "") & _
                                    " From t_ItemGroup Where FItemClassID='" & ItemClassID & "'" & _
                                    IIf(RecordViewProtect > 0, " And dbo.OperateAllow(FViewableUsers," & UserID & ")=1", "")
                            oEasyComboBox.SourceString = oGrid.Cell(j, "SrcTable").Tag & " Order by FCode"
                            oEasyComboBox.DB_AttachFilter = "FItemClassID='" & ItemClassID & "'"
                        ElseIf strSrcTableName = "T_ITEM" Then
                            ' Items are joined to their class so they can be ordered by class
                            ' index and then code. FSrcFilter, when present, is a list of class
                            ' IDs for an IN clause.
                            oGrid.Cell(j, "SrcTable").Tag = "Select t_Item." & oDataRow("FSrcField") & _
                                    IIf(LCase(Trim(oDataRow("FFilterField"))) <> LCase(Trim(oDataRow("FSrcField"))), ",t_Item." & oDataRow("FFilterField"), "") & _
                                    IIf(LCase(Trim(oDataRow("FDisplayField"))) <> LCase(Trim(oDataRow("FSrcField"))), ",t_Item." & oDataRow("FDisplayField"), "") & _
                                    " From t_Item left outer join t_ItemClass on t_Item.FItemClassID=t_ItemClass.FItemClassID"
                            If oDataRow("FSrcFilter") <> "" Then
                                oGrid.Cell(j, "SrcTable").Tag = oGrid.Cell(j, "SrcTable").Tag & " Where t_Item.FItemClassID In (" & oDataRow("FSrcFilter") & ")"
                                oEasyComboBox.DB_AttachFilter = "t_Item.FItemClassID In (" & oDataRow("FSrcFilter") & ") And t_Item.FDisabled=0"
                            Else
                                oEasyComboBox.DB_AttachFilter = "t_Item.FDisabled=0"
                            End If
                            ' The joining word depends on whether the Tag already has a Where
                            ' clause. Here the Tag itself leaves out the FDisabled=0 condition
                            ' that SourceString and DB_AttachFilter include.
                            oEasyComboBox.SourceString = oGrid.Cell(j, "SrcTable").Tag & IIf(oDataRow("FSrcFilter") <> "", " And ", " Where ") & _
                                    "t_Item.FDisabled=0" & _
                                    " Order by t_ItemClass.FIndex,t_Item.FCode"
                        Else
                            ' Any other table uses the shared basic query from ModBase. The
                            ' disabled-row filter is joined with Where or And depending on whether
                            ' " where " already appears in that query.
                            strSql = ModBase.GetBasicSQL(oDataRow("FSrcTable"), True, False, False)
                            oGrid.Cell(j, "SrcTable").Tag = strSql & IIf(InStr(LCase(strSql), " where ") = 0, " Where ", " And ") & _
                                    oDataRow("FSrcTable") & ".FDisabled=0"
                            oEasyComboBox.SourceString = oGrid.Cell(j, "SrcTable").Tag & " Order by " & oDataRow("FSrcTable") & ".FCode"
                            oEasyComboBox.DB_AttachFilter = oDataRow("FSrcTable") & ".FDisabled=0"
                        End If
                        ' DB_SourceString keeps a copy of the full query as it was built here.
                        oEasyComboBox.DB_SourceString = oEasyComboBox.SourceString
                        PropPage.TabPages(i).Controls.Add(oEasyComboBox)

                        AddHandler oEasyComboBox.ValueChanged, AddressOf EasyComboBox_ValueChanged
                        AddHandler oEasyComboBox.KeyDown, AddressOf EasyComboBox_KeyDown
                        AddHandler oEasyComboBox.DoubleClick, AddressOf EasyComboBox_DoubleClick
                        AddHandler oEasyComboBox.TextChanged, AddressOf EasyComboBox_TextChanged
                        AddHandler oEasyComboBox.MouseDown, AddressOf EasyComboBox_MouseDown
                        AddHandler oEasyComboBox.Enter, AddressOf EasyGridColEditor_Enter
                        oGrid.Cell(j, "Value").Tag = oEasyComboBox
                        ' The edit mask is stored the same way as for rows without a source table,
                        ' so it can be read from the same cell whatever the row kind.
                        oGrid.Cell(j, "SQLColumnName").Tag = oDataTable.Rows(j)("FEditMask")
                    End If
                Next
                oGrid = Nothing
            Else
                ' Any page whose Tag is not a grid is taken to be an image page, and its single
                ' bound column is added to the select list.
                Dim intFieldEx As EasyImage = PropPage.TabPages(i).Tag
                strStringBuilder.Append(SQLTableName & "." & intFieldEx.DB_FieldName & ",")
                intFieldEx = Nothing
            End If
        Next
        ' Left drops the trailing comma from the last column. For example, "Select t.A,t.B,"
        ' becomes "Select t.A,t.B", and then a space and the From clause with its joins are added.
        SQLString = Strings.Left(strStringBuilder.ToString, Len(strStringBuilder.ToString) - 1) & " " & oTempStringBuilder.ToString

        ' The extension event runs after the editors and SQLString exist but before any data is
        ' loaded, so a handler can still change them through the BasicDataEditor wrapper.
        Dim FormLoadEventArgs As New EventHandler.BasicDataEditorFormLoadEventArgs
        Dim oBasicDataEditor As New BasicDataEditor(Me)
        FormLoadEventArgs._DataEditor = oBasicDataEditor
        FormLoadEventArgs._ItemClassID = ItemClassID
        IEventHandler._BasicDataEditorFormLoad(oBasicDataEditor, FormLoadEventArgs)
        oBasicDataEditor = Nothing
        FormLoadEventArgs = Nothing

        ' Add mode starts an empty record. Every other mode loads the record named by ItemID.
        If EditMode = OperateModeEnum.Add Then
            AddNew(False, False)

            ' Initial values are set after AddNew so that they replace the new record's defaults.
            ' The list is then cleared so it is used only once.
            If InitParas IsNot Nothing Then
                Dim oInitPara As InitPara
                For Each oInitPara In InitParas
                    Call ModBase.SetItemValue(Me, oInitPara.FieldName, oInitPara.Value)
                Next
                InitParas = Nothing
            End If
        Else
            ReadData(ItemID)
        End If

        ' The auto-add-new option is a local setting stored as 1 or 0.
        chkAutoAddNew.Checked = IIf(EasyUser.ReadLocalValue("EasyBase-AutoAddNew", 0) = 1, True, False)

        ' The must-input colour is stored per user as an ARGB integer and shown on the label. The
        ' grids below then take it from the label.
        lblMustInputColor.BackColor = Color.FromArgb(Val(EasyUser.ReadUserPrivateValue("EasyBase-MustInputColor", &HFFFFFFE1)))
        Dim intStyle As C1.Win.C1FlexGrid.CellStyle
        For i = 0 To PropPage.TabPages.Count - 1
            If TypeOf PropPage.TabPages(i).Tag Is EasyGrid Then
                Dim oGrid As EasyGrid = PropPage.TabPages(i).Tag
                ' Each grid gets its own "MustInputColor" style. Styles belong to one grid, so
                ' they cannot be shared.
                intStyle = oGrid.Styles.Add("MustInputColor")
                intStyle.BackColor = lblMustInputColor.BackColor
                For j = 0 To oGrid.Rows.Count - 1
                    ' Only rows marked must-input are coloured. The FlexGrid cell at row j+1,
                    ' column 1 is used for EasyGrid row j, one row further down in the underlying
                    ' grid's numbering.
                    If oGrid.Item(j, "MustInput") = 1 Then
                        oGrid.FlexGrid.SetCellStyle(j + 1, 1, intStyle)
                    End If
                Next
                oGrid = Nothing
            End If
        Next

        ' Load is finished, so IsReadData is cleared after AddNew or ReadData have run.
        IsReadData = False

        ' BaseEvent is assigned last, after the load-time data has been written, so it points to
        ' the same handler the load event used.
        BaseEvent = IEventHandler
    End Sub

End Class
