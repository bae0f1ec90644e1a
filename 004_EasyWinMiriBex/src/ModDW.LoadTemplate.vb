Option Strict Off
Option Explicit On

Imports System.IO
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyBase
Imports Easy.Win.Input
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyWhere
Imports EasyReport
Imports EasyFC.FunctionLibs
Imports ModFunctionLibs.EasyUser
Imports C1.Win.C1BarCode

Partial Module ModDW

    ''' <summary>
    ''' Rebuilds the whole screen of dw from template TemplateID. It reads the form settings, then
    ''' the containers, base controls, grids, images, lines, buttons and labels, in that order. When
    ''' no form row exists, the dw settings keep their earlier values, but the controls are still
    ''' loaded.
    ''' </summary>
    Public Sub LoadTemplate(ByVal dw As DataWindow, ByVal TemplateID As String)
        ' Both the page and ControlsX are emptied so that a reload does not keep controls from an
        ' earlier template.
        dw.Page.Controls.Clear()
        dw.ControlsX.Clear()
        ' Single quotes are doubled so the ID can sit inside the quoted SQL literals below,
        ' turning "A'B" into "A''B". Every query in this method uses this value, not TemplateID.
        Dim SafeTemplateID As String = Replace(TemplateID, "'", "''")
        Dim row As DataRow = CnnMain.GetSingleRow("Select * from t_m_form Where FTemplateID='" & SafeTemplateID & "'")
        ' The DataRow variable declared here is reused as the loop variable in every For Each
        ' below. Once the first loop starts, it no longer refers to the form row.
        If row IsNot Nothing Then
            ' The ID and name stored on dw come from the database row, not from the TemplateID
            ' argument, so dw keeps the stored spelling of the ID.
            dw.m_TemplateID = row("FTemplateID")
            dw.m_TemplateName = row("FTemplateName")
            ' AutoScrollMinSize only sets how far the page can scroll, so a template wider or
            ' taller than the window gets scroll bars instead of being clipped. The page's visible
            ' size itself is not changed here.
            dw.Page.AutoScrollMinSize = New Size(row("FPageWidth"), row("FPageHeight"))
            ' The update table name is also read again straight from the row when the bill-type
            ' filter is built below. Both places use the same column.
            dw.m_UpdateTableName = row("FUpdateTableName")
            ' The source string is copied as stored, with no system parameters replaced. The
            ' filters further down, by contrast, go through SetSysPara.
            dw.m_SourceString = row("FSourceString")
            ' FListDefOrderBy is read as two tab-separated pieces. The first goes to
            ' ListDefOrderBy and the second to LocationOrderByFieldName. A null value is read as
            ' an empty string.
            dw.ListDefOrderBy = EasyFC.GetSubString(EasyFC.IsNull(row("FListDefOrderBy"), "", "", False), vbTab, 1)
            dw.LocationOrderByFieldName = EasyFC.GetSubString(EasyFC.IsNull(row("FListDefOrderBy"), "", "", False), vbTab, 2)
            ' Modification and ActiveEditorBeginNew are only stored on dw here. Nothing else in
            ' this method reads them again.
            dw.m_Modification = row("FModification")
            dw.m_ActiveEditorBeginNew = row("FActiveEditorBeginNew")
            dw.CodeFormat = row("FCodeFormat")
            ' ScaleControlStyle must be set before any control is built, because every loop below
            ' tests it to decide whether an FAnchor bit mask is applied. When there is no form
            ' row, whatever value dw already held decides this for the whole template.
            dw.ScaleControlStyle = row("FScaleControlStyle")
            ' FBackColor is read as a signed ARGB integer, so -16777216 gives opaque black. Unlike
            ' the input fields below, this column gets no -1 or null handling.
            dw.BackColor = Color.FromArgb(row("FBackColor"))
            ' With FMultiData, rows of the update table are limited to this template's bill type.
            ' For table "t_bill" and template "SO" the filter becomes "t_bill.FBillType='SO'",
            ' with the quote-doubled ID.
            If row("FMultiData") Then
                ' When FMultiData is set, this assignment replaces whatever DBFixedAttachFilter
                ' held before rather than appending to it. The template's own fixed filter is then
                ' added after it.
                dw.DBFixedAttachFilter = row("FUpdateTableName") & ".FBillType='" & SafeTemplateID & "'"
            End If
            ' The fixed filter is wrapped in parentheses and joined with " And " only when a
            ' filter already exists. Continuing the example above, this gives
            ' "t_bill.FBillType='SO' And (...)". Without FMultiData, the value DBFixedAttachFilter
            ' already holds is the starting point.
            If row("FFixedAttachFilter") <> "" Then
                ' The template filter is wrapped in parentheses so that an Or inside it stays
                ' grouped. With "a=1 Or b=2" the result is "x And (a=1 Or b=2)", not "x And a=1 Or
                ' b=2". SetSysPara runs on the template text before the wrapping.
                dw.DBFixedAttachFilter = dw.DBFixedAttachFilter & IIf(dw.DBFixedAttachFilter <> "", " And ", "") & "(" & ModFunctionLibs.EasyWhere.SetSysPara(row("FFixedAttachFilter")) & ")"
            End If
            ' The temporary filter is replaced outright, not joined to an earlier value, so it
            ' never carries over from a previous template.
            dw.DBTempAttachFilter = ModFunctionLibs.EasyWhere.SetSysPara(row("FTempAttachFilter"))
            ' The four check-level editability flags and the disabled flag are copied one to one
            ' from columns of the same names. This method does not read them again.
            dw.EditableAfterDisabled = row("FEditableAfterDisabled")
            dw.EditableAfterCheck1 = row("FEditableAfterCheck1")
            dw.EditableAfterCheck2 = row("FEditableAfterCheck2")
            dw.EditableAfterCheck3 = row("FEditableAfterCheck3")
            dw.EditableAfterCheck4 = row("FEditableAfterCheck4")
            ' FinalCheckLevel and ClosedChkLevel are plain copies from the form row. They are set
            ' only when a form row exists.
            dw.FinalCheckLevel = row("FFinalCheckLevel")
            dw.ClosedChkLevel = row("FClosedChkLevel")
        End If

        ' ParentName and ControlsPage cache the current container across all the loops below and
        ' are never reset between them. Each query orders by FParent, so GetContainer runs once
        ' per run of equal parents. The starting value "" matches dw.Page.
        Dim ParentName As String = ""
        ' ControlsPage is declared as Object so that the late-bound Controls.Add works both for
        ' the page and for whatever container GetContainer returns. That relies on Option Strict
        ' Off at the top of the file.
        Dim ControlsPage As Object = dw.Page
        ' One FontConverter parses every font string in the template. A stored value is expected
        ' in the converter's text form, such as "Arial, 9pt", and the result is cast to Font.
        Dim FontConverter As System.Drawing.FontConverter = New System.Drawing.FontConverter
        '加载容器
        LoadContainer(TemplateID, dw, ControlsPage, "")

        ' The left join keeps every control. The user's own default, from t_m_def_base with FClass
        ' 0, wins over the template default only when such a row exists. Rows come ordered by
        ' FParent for the container cache.
        Dim dt As DataTable = CnnMain.GetDataTable("Select a.*,isnull(b.FDefaultValue,a.FDefaultValue) as FDefaultValue_u from t_m_ctl_base a left outer join t_m_def_base b on a.FTemplateID=b.FTemplateID And b.FClass=0 And a.FFieldName=b.FFieldName And b.FUserID=" & UserID & " Where a.FTemplateID='" & SafeTemplateID & "' Order by a.FParent")
        ' From here row walks the joined control rows. FDefaultValue_u already holds the per-user
        ' default when one exists, so no branch needs to repeat the join logic.
        For Each row In dt.Rows
            '=======================加载每个基本控件
            Select Case row("FCtlClass")
                ' Each Case builds one control type. A row whose FCtlClass matches none of the
                ' listed names creates nothing and is not counted anywhere.
                Case "TextBox"
                    ' Each branch declares its own item with the exact control type. That lets the
                    ' With block use that type's own enums and properties.
                    Dim item As EasyTextBox = New EasyTextBox
                    With item
                        .MultiLine = CBool(row("FMultiLine"))
                        ' Top and Left become relative to the parent container only once the
                        ' control is added to it further down. Until then they are just stored
                        ' numbers.
                        .Top = row("FTop")
                        .Left = row("FLeft")
                        .Width = row("FWidth")
                        .Height = row("FHeight")
                        ' FAnchor carries two encodings. A value below 16 is an AnchorStyles bit
                        ' mask (Top 1, Bottom 2, Left 4, Right 8), and it is applied only when
                        ' ScaleControlStyle is 1; otherwise the control keeps its default anchor.
                        ' A value of 16 or more is a DockStyle plus 16, so 21 gives 5 (Fill) and
                        ' 17 gives 1 (Top).
                        If CType(row("FAnchor"), Int32) < 16 Then
                            ' Anchor takes the bit mask through an implicit conversion. For 13
                            ' (Top 1 + Left 4 + Right 8), the box keeps its top and stretches
                            ' horizontally as its container widens.
                            If dw.ScaleControlStyle = 1 Then .Anchor = CType(row("FAnchor"), Int32)
                        Else
                            ' DockStyle values run from None 0 to Fill 5, so an FAnchor of 16
                            ' gives DockStyle.None. A docked control has its position and size set
                            ' by the container's layout, not by the values set above.
                            .Dock = CType(row("FAnchor"), Int32) - 16
                        End If
                        ' Enabled comes straight from the template and is independent of the
                        ' rights checks below. Editing is restricted separately through ReadOnly
                        ' at the end of the block.
                        .Enabled = row("FEnabled")
                        .Font = CType(FontConverter.ConvertFromString(row("FFont")), Font)
                        ' The foreground color has no -1 or null test, so a value must always be
                        ' present.
                        .ForeColor = Color.FromArgb(row("FForeColor"))
                        ' A null FBackColor is read as -1, and -1 keeps the control's default
                        ' background.
                        If Not CType(EasyFC.IsNull(row("FBackColor"), -1, "", False), Int32) = -1 Then .BackColor = Color.FromArgb(row("FBackColor"))
                        ' TabIndex orders focus among the controls of the same parent container,
                        ' because the control is added to that container below.
                        .TabIndex = row("FTabIndex")
                        ' Each control class has its own LabelAlignEnum, so the same stored number
                        ' is cast separately in every branch.
                        .LabelAlign = CType(row("FLabelAlign"), EasyTextBox.LabelAlignEnum)
                        .LabelFont = CType(FontConverter.ConvertFromString(row("FLabelFont")), Font)
                        .LabelForeColor = Color.FromArgb(row("FLabelForeColor"))
                        ' The label text and its visibility are separate settings, so a control
                        ' can carry label text while ShowLabel keeps it hidden.
                        .LabelText = row("FLabelText")
                        .ShowLabel = CBool(row("FShowLabel"))
                        ' EditMask and Format are both stored, and FValue1 below is read for
                        ' maximum length.
                        .EditMask = row("FEditMask")
                        .Format = row("FFormat")
                        ' Name is assigned before the control is registered, because it becomes
                        ' the key in ControlsBaseByName. BaseItemEditor falls back to that map
                        ' when the field-name lookup finds nothing.
                        .Name = row("FName")
                        ' FValue1 is reused as the maximum text length, and a null gives 32767.
                        ' FComboAutoRowsHeight is reused as word wrap.
                        .TextBox.MaxLength = CType(EasyFC.IsNull(row("FValue1"), 32767, "", False), Int32)
                        .TextBox.WordWrap = CBool(row("FComboAutoRowsHeight"))
                        ' An active skin forces a single border whatever FBorderStyle says.
                        If Easy.Win.EasyUser.Skin.Skin.IrisSkinActive Then
                            .BorderStyle = EasyTextBox.BorderStyleEnum.FixedSingle
                        Else
                            .BorderStyle = CType(row("FBorderStyle"), EasyTextBox.BorderStyleEnum)
                        End If
                        ' HorizontalAlignment values are Left 0, Right 1 and Center 2, so a stored
                        ' 1 right-aligns the text.
                        .TextAlign = CType(row("FTextAlign"), System.Windows.Forms.HorizontalAlignment)
                        ' The data type is cast to the text box's own FieldTypeEnum. This is
                        ' separate from the format and mask set above.
                        .DataType = CType(row("FDataType"), EasyTextBox.FieldTypeEnum)
                        ' DB_FieldName is the key used for ControlsBaseByFieldName at the end of
                        ' this branch. An empty name leaves the control out of that map, so
                        ' BaseItemEditor can then find it only by control name.
                        .DB_FieldName = row("FFieldName")
                        .DB_DBKey = row("FDBKey")
                        ' The default comes from the joined column, so the user's own default from
                        ' t_m_def_base replaces the template default when both exist.
                        .DB_DefaultValue = row("FDefaultValue_u")
                        .DB_IsCopy = row("FIsCopy")
                        .DB_Descript = row("FDescript")
                        ' FExpression can hold a "local:" part and a "sql:" part, matched without
                        ' regard to case, and only the local part is kept in DB_Expression. With
                        ' no "sql:" the whole text is used. With "sql:" but no "local:", the text
                        ' before "sql:" is used. With "local:" first, the text from character 7 up
                        ' to just before "sql:" is used, which matches a "local:" prefix at the
                        ' very start. For "local:A+B sql:x", Srcfind is 11 and localfind is 1, so
                        ' Mid(s, 7, 4) gives "A+B " with its trailing space. With "sql:" first,
                        ' everything after "local:" is used. For "sql:select 1 local:A*2",
                        ' localfind is 15, so the text taken from character 21 is "A*2".
                        Dim Srcfind As Integer
                        ' InStr returns a 1-based position, or 0 when the text is absent. The
                        ' search runs on a lower-cased copy, so "SQL:" and "Sql:" both count,
                        ' while Mid below still cuts the original text.
                        Srcfind = InStr(LCase(row("FExpression")), "sql:")
                        Dim localfind As Integer
                        If Srcfind > 0 Then
                            localfind = InStr(LCase(row("FExpression")), "local:")
                            ' localfind is 0 when "local:" is missing. The comparison is then true
                            ' for any found "sql:", which sends that case into this branch.
                            If Srcfind > localfind Then
                                If localfind = 0 Then
                                    .DB_Expression = Mid(row("FExpression"), 1, Srcfind - 1)
                                Else
                                    .DB_Expression = Mid(row("FExpression"), 7, Srcfind - 7)
                                End If
                            Else
                                ' Mid without a length takes everything to the end. Adding 6 steps
                                ' over the six characters of "local:".
                                .DB_Expression = Mid(row("FExpression"), localfind + 6)
                            End If
                        Else
                            ' Without "sql:" the text is kept whole, so an expression such as
                            ' "local:A+B" keeps its "local:" prefix here.
                            .DB_Expression = row("FExpression")
                        End If
                        .DB_MustInput = CBool(row("FMustInput"))
                        .DB_MustInputExpress = row("FMustInputExpress")
                        ' The print flag is copied as stored. The rights checks below do not
                        ' affect it.
                        .DB_Print = row("FPrint")
                        ' A protected field that the template marks visible is forced to
                        ' DB_Visible 0 when CheckEnabled rejects the current user against
                        ' FViewableUsers. In that case DB_VisibleExpress is not loaded, so no
                        ' later expression can bring the field back.
                        If row("FProtect") AndAlso row("FVisible") > 0 AndAlso Not ModFunctionLibs.EasyUser.CheckEnabled(row("FViewableUsers"), 0) Then
                            .DB_Visible = 0
                        Else
                            .DB_Visible = row("FVisible")
                            .DB_VisibleExpress = row("FVisibleExpress")
                        End If
                        ' Any positive DB_Visible shows the control, and 0 or a negative value
                        ' hides it. After a rights denial the value is 0, so the control is
                        ' hidden.
                        .Visible = .DB_Visible > 0
                        ' Rights only narrow editing. A protected field that the template already
                        ' marks non-editable stays non-editable whatever FEditableUsers holds.
                        If row("FProtect") AndAlso row("FEditable") Then
                            .DB_Editable = ModFunctionLibs.EasyUser.CheckEnabled(row("FEditableUsers"), 0)
                        Else
                            .DB_Editable = row("FEditable")
                        End If
                        ' The edit expression is loaded even when rights have already made
                        ' DB_Editable False. It is also read by the ReadOnly test at the end of
                        ' this block.
                        .DB_EditableExpress = row("FEditableExpress")
                        .DB_RelationField = row("FRelationField")
                        .DB_SelActiveByField = row("FSelActiveByField")
                        .DB_SrcField = row("FSrcField")
                        .DB_SrcTable = row("FSrcTable")
                        ' DB_Update is copied as stored. This method does not use it again.
                        .DB_Update = row("FUpdate")
                        .DB_ValidationMessage = row("FValidationMessage")
                        .DB_ValidationString = row("FValidationString")
                        ' FValue2 is reused as the text style. CType to Int16 throws
                        ' OverflowException above 32767.
                        .DB_TextStyle = CType(row("FValue2"), Int16)
                        ' ReadOnly is set to True unless the field is editable and its edit
                        ' expression mentions "@OperateMode". Only in that case does the control
                        ' keep its default ReadOnly state.
                        If Not .DB_Editable OrElse InStr(.DB_EditableExpress, "@OperateMode") = 0 Then .ReadOnly = True
                    End With
                    ' Every handler points at a method on dw, so events from this control are
                    ' routed back to the DataWindow that owns it. Text boxes get the full set of
                    ' eleven handlers.
                    AddHandler item.BeforeValueChanged, AddressOf dw.EasyBaseItem_BeforeValueChanged
                    AddHandler item.ValueChanged, AddressOf dw.EasyBaseItem_ValueChanged
                    AddHandler item.TextChanged, AddressOf dw.EasyBaseItem_TextChanged
                    AddHandler item.Validating, AddressOf dw.EasyBaseItem_Validating
                    AddHandler item.Enter, AddressOf dw.EasyBaseItem_Enter
                    AddHandler item.Leave, AddressOf dw.EasyBaseItem_Leave
                    AddHandler item.KeyDown, AddressOf dw.EasyBaseItem_KeyDown
                    AddHandler item.KeyPress, AddressOf dw.EasyBaseItem_KeyPress
                    AddHandler item.KeyUp, AddressOf dw.EasyBaseItem_KeyUp
                    AddHandler item.Click, AddressOf dw.EasyBaseItem_Click
                    AddHandler item.DoubleClick, AddressOf dw.EasyBaseItem_DoubleClick

                    ' The container is looked up again only when FParent differs from the last row
                    ' placed. An empty FParent means the page itself.
                    If ParentName <> row("FParent") Then
                        ' ParentName is updated before the lookup runs. If GetContainer finds
                        ' nothing for a name, the rows that follow with the same parent reuse that
                        ' result without asking again.
                        ParentName = row("FParent")
                        If row("FParent") = "" Then
                            ControlsPage = dw.Page
                        Else
                            ' The search starts from dw.Page. It runs after the LoadContainer
                            ' call, which comes before every control loop, so the containers
                            ' already exist at this point.
                            ControlsPage = GetContainer(dw.Page, row("FParent"))
                        End If
                    End If
                    ' Adding the control to its container is what makes Top and Left relative to
                    ' that container, and what makes a Dock value take effect there.
                    ControlsPage.Controls.Add(item)

                    ' Every control goes into ControlsX. The field-name and name lookups skip
                    ' empty keys.
                    dw.ControlsX.Add(item)
                    ' This is the map BaseItemEditor and the expression parser search first, so a
                    ' field reference in an expression finds this control by its field name.
                    If item.DB_FieldName <> "" Then dw.ControlsBaseByFieldName.Add(item.DB_FieldName, item)
                    If item.Name <> "" Then dw.ControlsBaseByName.Add(item.Name, item)
                Case "ComboBox"
                    ' Combo boxes share most settings with text boxes, but they also take source,
                    ' filter and validation settings from the template.
                    Dim item As EasyComboBox = New EasyComboBox
                    With item
                        .Top = row("FTop")
                        .Left = row("FLeft")
                        .Width = row("FWidth")
                        ' Unlike the text box, a null FMultiLine is read as False here.
                        .MultiLine = CBool(EasyFC.IsNull(row("FMultiLine"), False, "", False))
                        .Height = row("FHeight")
                        If CType(row("FAnchor"), Int32) < 16 Then
                            If dw.ScaleControlStyle = 1 Then .Anchor = CType(row("FAnchor"), Int32)
                        Else
                            .Dock = CType(row("FAnchor"), Int32) - 16
                        End If
                        .Enabled = row("FEnabled")
                        .Font = CType(FontConverter.ConvertFromString(row("FFont")), Font)
                        .ForeColor = Color.FromArgb(row("FForeColor"))
                        If Not CType(EasyFC.IsNull(row("FBackColor"), -1, "", False), Int32) = -1 Then .BackColor = Color.FromArgb(row("FBackColor"))
                        .TabIndex = row("FTabIndex")
                        .LabelAlign = CType(row("FLabelAlign"), EasyComboBox.LabelAlignEnum)
                        .LabelFont = CType(FontConverter.ConvertFromString(row("FLabelFont")), Font)
                        .LabelForeColor = Color.FromArgb(row("FLabelForeColor"))
                        .LabelText = row("FLabelText")
                        .ShowLabel = CBool(row("FShowLabel"))
                        .Format = row("FFormat")
                        ' TextField and ValueField name the shown column and the stored column of
                        ' the lookup data. ValueField is read from FSrcField, the same column that
                        ' fills DB_SrcField below.
                        .TextField = row("FTextField")
                        .ValueField = row("FSrcField")
                        .Name = row("FName")
                        ' As with text boxes, FValue1 is reused as the maximum typed length, and a
                        ' null gives 32767.
                        .TextBox.MaxLength = CType(EasyFC.IsNull(row("FValue1"), 32767, "", False), Int32)
                        If Easy.Win.EasyUser.Skin.Skin.IrisSkinActive Then
                            .BorderStyle = EasyComboBox.BorderStyleEnum.FixedSingle
                        Else
                            .BorderStyle = CType(row("FBorderStyle"), EasyComboBox.BorderStyleEnum)
                        End If
                        ' The drop-down arrow is always set to None for combos built here,
                        ' whatever the template holds.
                        .DropDownArrow = EasyComboBox.DropDownArrowEnum.None
                        ' OpenDropDownStyle is assigned without a cast, so the stored value must
                        ' convert to the property's type.
                        .OpenDropDownStyle = row("FOpenDropDownStyle")
                        .DataType = CType(row("FDataType"), EasyComboBox.FieldTypeEnum)
                        .DB_FieldName = row("FFieldName")
                        .DB_DBKey = row("FDBKey")
                        .DB_DefaultValue = row("FDefaultValue_u")
                        .DB_IsCopy = row("FIsCopy")
                        .DB_Descript = row("FDescript")
                        .TextAlign = CType(row("FTextAlign"), System.Windows.Forms.HorizontalAlignment)
                        Dim Srcfind As Integer
                        Srcfind = InStr(LCase(row("FExpression")), "sql:")
                        Dim localfind As Integer
                        If Srcfind > 0 Then
                            localfind = InStr(LCase(row("FExpression")), "local:")
                            If Srcfind > localfind Then
                                If localfind = 0 Then
                                    .DB_Expression = Mid(row("FExpression"), 1, Srcfind - 1)
                                Else
                                    .DB_Expression = Mid(row("FExpression"), 7, Srcfind - 7)
                                End If
                            Else
                                .DB_Expression = Mid(row("FExpression"), localfind + 6)
                            End If
                        Else
                            .DB_Expression = row("FExpression")
                        End If
                        .DB_Print = row("FPrint")
                        .DB_RelationField = row("FRelationField")
                        .DB_SelActiveByField = row("FSelActiveByField")
                        .DB_SrcField = row("FSrcField")
                        .DB_SrcTable = row("FSrcTable")
                        .DB_Update = row("FUpdate")
                        .DB_MustInput = CBool(row("FMustInput"))
                        .DB_MustInputExpress = row("FMustInputExpress")
                        .ValidationMessage = row("FValidationMessage")
                        If row("FProtect") AndAlso row("FVisible") > 0 AndAlso Not ModFunctionLibs.EasyUser.CheckEnabled(row("FViewableUsers"), 0) Then
                            .DB_Visible = 0
                        Else
                            .DB_Visible = row("FVisible")
                            .DB_VisibleExpress = row("FVisibleExpress")
                        End If
                        .Visible = .DB_Visible > 0
                        If row("FProtect") AndAlso row("FEditable") Then
                            .DB_Editable = ModFunctionLibs.EasyUser.CheckEnabled(row("FEditableUsers"), 0)
                        Else
                            .DB_Editable = row("FEditable")
                        End If
                        .DB_EditableExpress = row("FEditableExpress")
                        ' ColumnInfo is stored as given, while FColumnInfo means the caption for
                        ' check boxes and the options for radio buttons.
                        .ColumnInfo = row("FColumnInfo")
                        ' These four filter columns are copied unchanged. The form-level filters
                        ' go through SetSysPara, but these do not here.
                        .DB_AttachFilter = row("FAttachFilter")
                        .DB_TempAttachFilter = row("FTempAttachFilter")
                        .DB_DynFixedAttachFilter = row("FDynFixedAttachFilter")
                        .DB_DynTempAttachFilter = row("FDynTempAttachFilter")
                        ' SourceString is set first because DB_SourceString is read back from the
                        ' control property, not from the row, so the two start out equal.
                        .SourceString = row("FSourceString")
                        .DB_SourceString = .SourceString
                        ' FValue2 equal to 1 turns on automatic reloading of the combo's data.
                        .DB_AutoReloadData = row("FValue2") = 1
                        ' FComboAutoRowsHeight is used under its own meaning here, while text
                        ' boxes reuse the same column as word wrap.
                        .AutoRowsHeight = row("FComboAutoRowsHeight")
                        ' ComboStyle must be set before the validation test below, which reads it
                        ' to recognise List-style combos.
                        .ComboStyle = CType(row("FComboStyle"), EasyComboBox.ComboStyleEnum)
                        ' As with SourceString, the control property is set first and then copied
                        ' to DB_ValidationString.
                        .ValidationString = row("FValidationString")
                        .DB_ValidationString = .ValidationString
                        ' Validation is switched off only when all of these hold:
                        ' FUserValidationString is empty, the box is not a List-style combo whose
                        ' attach filter starts with "list:", and TextField equals ValueField
                        ' ignoring case. For example, TextField "FName" with ValueField "fname"
                        ' and no user validation string ends with Validation = False. In every
                        ' other case the control keeps its own default.
                        If row("FUserValidationString") <> "@MustExists" Then
                            ' The check looks at only the first five characters of the lower-cased
                            ' filter. An attach filter of "LIST:a;b" on a List-style combo counts,
                            ' and the validation setting is then left alone.
                            If Not (.ComboStyle = EasyComboBox.ComboStyleEnum.List AndAlso Strings.Left(LCase(.DB_AttachFilter), 5) = "list:") Then
                                ' A TextField of "FCode" with a ValueField of "FName" keeps
                                ' Validation at the control's default.
                                If LCase(.TextField) = LCase(.ValueField) AndAlso row("FUserValidationString") = "" Then .Validation = False
                            End If
                        End If
                        ' Lookup data for the combo comes through CnnAccount, while template rows
                        ' come through CnnMain.
                        .Connection = CnnAccount
                        ' The ReadOnly rule is the same in every input branch. A combo whose edit
                        ' expression does not mention "@OperateMode" stays read-only even when
                        ' DB_Editable is True.
                        If Not .DB_Editable OrElse InStr(.DB_EditableExpress, "@OperateMode") = 0 Then .ReadOnly = True
                    End With
                    ' Combo boxes get the same eleven dw handlers as text boxes, in the same
                    ' order.
                    AddHandler item.BeforeValueChanged, AddressOf dw.EasyBaseItem_BeforeValueChanged
                    AddHandler item.ValueChanged, AddressOf dw.EasyBaseItem_ValueChanged
                    AddHandler item.TextChanged, AddressOf dw.EasyBaseItem_TextChanged
                    AddHandler item.Validating, AddressOf dw.EasyBaseItem_Validating
                    AddHandler item.Enter, AddressOf dw.EasyBaseItem_Enter
                    AddHandler item.Leave, AddressOf dw.EasyBaseItem_Leave
                    AddHandler item.KeyDown, AddressOf dw.EasyBaseItem_KeyDown
                    AddHandler item.KeyPress, AddressOf dw.EasyBaseItem_KeyPress
                    AddHandler item.KeyUp, AddressOf dw.EasyBaseItem_KeyUp
                    AddHandler item.Click, AddressOf dw.EasyBaseItem_Click
                    AddHandler item.DoubleClick, AddressOf dw.EasyBaseItem_DoubleClick

                    If ParentName <> row("FParent") Then
                        ParentName = row("FParent")
                        If row("FParent") = "" Then
                            ControlsPage = dw.Page
                        Else
                            ControlsPage = GetContainer(dw.Page, row("FParent"))
                        End If
                    End If
                    ControlsPage.Controls.Add(item)

                    dw.ControlsX.Add(item)
                    If item.DB_FieldName <> "" Then dw.ControlsBaseByFieldName.Add(item.DB_FieldName, item)
                    If item.Name <> "" Then dw.ControlsBaseByName.Add(item.Name, item)
                Case "DatePicker"
                    ' Date pickers take no FValue1 or FValue2. Their reused columns are FMultiLine
                    ' and FComboAutoRowsHeight.
                    Dim item As EasyDatePicker = New EasyDatePicker
                    With item
                        .Top = row("FTop")
                        .Left = row("FLeft")
                        .Width = row("FWidth")
                        .Height = row("FHeight")
                        If CType(row("FAnchor"), Int32) < 16 Then
                            If dw.ScaleControlStyle = 1 Then .Anchor = CType(row("FAnchor"), Int32)
                        Else
                            .Dock = CType(row("FAnchor"), Int32) - 16
                        End If
                        .Enabled = row("FEnabled")
                        .Font = CType(FontConverter.ConvertFromString(row("FFont")), Font)
                        .ForeColor = Color.FromArgb(row("FForeColor"))
                        If Not CType(EasyFC.IsNull(row("FBackColor"), -1, "", False), Int32) = -1 Then .BackColor = Color.FromArgb(row("FBackColor"))
                        .TabIndex = row("FTabIndex")
                        .LabelAlign = CType(row("FLabelAlign"), EasyDatePicker.LabelAlignEnum)
                        .LabelFont = CType(FontConverter.ConvertFromString(row("FLabelFont")), Font)
                        .LabelForeColor = Color.FromArgb(row("FLabelForeColor"))
                        .LabelText = row("FLabelText")
                        .ShowLabel = CBool(row("FShowLabel"))
                        ' Format is the date pattern for this field, while grid date editors
                        ' further down take theirs from FEditMask.
                        .Format = row("FFormat")
                        .Name = row("FName")
                        If Easy.Win.EasyUser.Skin.Skin.IrisSkinActive Then
                            .BorderStyle = EasyDatePicker.BorderStyleEnum.FixedSingle
                        Else
                            .BorderStyle = CType(row("FBorderStyle"), EasyDatePicker.BorderStyleEnum)
                        End If
                        ' FMultiLine and FComboAutoRowsHeight are reused for the up/down and
                        ' drop-down buttons, and a null shows the button.
                        .ShowUpDownButtons = CBool(EasyFC.IsNull(row("FMultiLine"), True, "", False))
                        .ShowDropDownButton = CBool(EasyFC.IsNull(row("FComboAutoRowsHeight"), True, "", False))
                        ' The drop-down arrow is forced to None, as with combos, even when
                        ' ShowDropDownButton is True.
                        .DropDownArrow = EasyDatePicker.DropDownArrowEnum.None
                        .DB_FieldName = row("FFieldName")
                        ' Text, combo, date and numeric boxes copy FDBKey. Check boxes, radio
                        ' buttons, documents and colors do not.
                        .DB_DBKey = row("FDBKey")
                        .DB_DefaultValue = row("FDefaultValue_u")
                        .DB_IsCopy = row("FIsCopy")
                        .DB_Descript = row("FDescript")
                        .TextAlign = CType(row("FTextAlign"), System.Windows.Forms.HorizontalAlignment)
                        Dim Srcfind As Integer
                        Srcfind = InStr(LCase(row("FExpression")), "sql:")
                        Dim localfind As Integer
                        If Srcfind > 0 Then
                            localfind = InStr(LCase(row("FExpression")), "local:")
                            If Srcfind > localfind Then
                                If localfind = 0 Then
                                    .DB_Expression = Mid(row("FExpression"), 1, Srcfind - 1)
                                Else
                                    .DB_Expression = Mid(row("FExpression"), 7, Srcfind - 7)
                                End If
                            Else
                                .DB_Expression = Mid(row("FExpression"), localfind + 6)
                            End If
                        Else
                            .DB_Expression = row("FExpression")
                        End If
                        ' FMustInput gets no null handling here, while check boxes and radio
                        ' buttons replace a null with 0.
                        .DB_MustInput = CBool(row("FMustInput"))
                        .DB_MustInputExpress = row("FMustInputExpress")
                        .DB_Print = row("FPrint")
                        .DB_RelationField = row("FRelationField")
                        .DB_SelActiveByField = row("FSelActiveByField")
                        .DB_SrcField = row("FSrcField")
                        .DB_SrcTable = row("FSrcTable")
                        .DB_Update = row("FUpdate")
                        .DB_ValidationMessage = row("FValidationMessage")
                        .DB_ValidationString = row("FValidationString")
                        If row("FProtect") AndAlso row("FVisible") > 0 AndAlso Not ModFunctionLibs.EasyUser.CheckEnabled(row("FViewableUsers"), 0) Then
                            .DB_Visible = 0
                        Else
                            .DB_Visible = row("FVisible")
                            .DB_VisibleExpress = row("FVisibleExpress")
                        End If
                        .Visible = .DB_Visible > 0
                        If row("FProtect") AndAlso row("FEditable") Then
                            .DB_Editable = ModFunctionLibs.EasyUser.CheckEnabled(row("FEditableUsers"), 0)
                        Else
                            .DB_Editable = row("FEditable")
                        End If
                        .DB_EditableExpress = row("FEditableExpress")
                        ' The date picker's ReadOnly follows the same rule as the other input
                        ' fields. It therefore depends on DB_EditableExpress being loaded just
                        ' above.
                        If Not .DB_Editable OrElse InStr(.DB_EditableExpress, "@OperateMode") = 0 Then .ReadOnly = True
                    End With
                    ' Date pickers register the same handlers as text boxes, including
                    ' TextChanged.
                    AddHandler item.BeforeValueChanged, AddressOf dw.EasyBaseItem_BeforeValueChanged
                    AddHandler item.ValueChanged, AddressOf dw.EasyBaseItem_ValueChanged
                    AddHandler item.TextChanged, AddressOf dw.EasyBaseItem_TextChanged
                    AddHandler item.Validating, AddressOf dw.EasyBaseItem_Validating
                    AddHandler item.Enter, AddressOf dw.EasyBaseItem_Enter
                    AddHandler item.Leave, AddressOf dw.EasyBaseItem_Leave
                    AddHandler item.KeyDown, AddressOf dw.EasyBaseItem_KeyDown
                    AddHandler item.KeyPress, AddressOf dw.EasyBaseItem_KeyPress
                    AddHandler item.KeyUp, AddressOf dw.EasyBaseItem_KeyUp
                    AddHandler item.Click, AddressOf dw.EasyBaseItem_Click
                    AddHandler item.DoubleClick, AddressOf dw.EasyBaseItem_DoubleClick

                    If ParentName <> row("FParent") Then
                        ParentName = row("FParent")
                        If row("FParent") = "" Then
                            ControlsPage = dw.Page
                        Else
                            ControlsPage = GetContainer(dw.Page, row("FParent"))
                        End If
                    End If
                    ControlsPage.Controls.Add(item)

                    dw.ControlsX.Add(item)
                    If item.DB_FieldName <> "" Then dw.ControlsBaseByFieldName.Add(item.DB_FieldName, item)
                    If item.Name <> "" Then dw.ControlsBaseByName.Add(item.Name, item)
                Case "CheckBox"
                    ' Check boxes set no background color, DB_DBKey or Format, and read the
                    ' caption from FColumnInfo.
                    Dim item As EasyCheckBox = New EasyCheckBox
                    With item
                        .Top = row("FTop")
                        .Left = row("FLeft")
                        .Width = row("FWidth")
                        .Height = row("FHeight")
                        If CType(row("FAnchor"), Int32) < 16 Then
                            If dw.ScaleControlStyle = 1 Then .Anchor = CType(row("FAnchor"), Int32)
                        Else
                            .Dock = CType(row("FAnchor"), Int32) - 16
                        End If
                        .Enabled = row("FEnabled")
                        .Font = CType(FontConverter.ConvertFromString(row("FFont")), Font)
                        ' Check boxes and radio buttons have no FBackColor step at all, unlike
                        ' text, combo, date and numeric boxes, so they keep their default
                        ' background.
                        .ForeColor = Color.FromArgb(row("FForeColor"))
                        .TabIndex = row("FTabIndex")
                        .LabelAlign = CType(row("FLabelAlign"), EasyCheckBox.LabelAlignEnum)
                        .LabelFont = CType(FontConverter.ConvertFromString(row("FLabelFont")), Font)
                        .LabelForeColor = Color.FromArgb(row("FLabelForeColor"))
                        .LabelText = row("FLabelText")
                        .ShowLabel = CBool(row("FShowLabel"))
                        .Name = row("FName")
                        If Easy.Win.EasyUser.Skin.Skin.IrisSkinActive Then
                            .BorderStyle = EasyCheckBox.BorderStyleEnum.FixedSingle
                        Else
                            .BorderStyle = CType(row("FBorderStyle"), EasyCheckBox.BorderStyleEnum)
                        End If
                        ' The check box caption comes from FColumnInfo.
                        .Text = row("FColumnInfo")
                        .TextAlign = CType(row("FTextAlign"), System.Windows.Forms.HorizontalAlignment)
                        .DB_FieldName = row("FFieldName")
                        ' A check box's default also comes from the joined FDefaultValue_u column,
                        ' so a per-user default applies to check boxes too.
                        .DB_DefaultValue = row("FDefaultValue_u")
                        .DB_IsCopy = row("FIsCopy")
                        ' A null FMustInput is read as not required.
                        .DB_MustInput = CBool(EasyFC.IsNull(row("FMustInput"), 0, "", False))
                        .DB_MustInputExpress = row("FMustInputExpress")
                        .DB_Descript = row("FDescript")
                        .TextAlign = CType(row("FTextAlign"), System.Windows.Forms.HorizontalAlignment)
                        Dim Srcfind As Integer
                        Srcfind = InStr(LCase(row("FExpression")), "sql:")
                        Dim localfind As Integer
                        If Srcfind > 0 Then
                            localfind = InStr(LCase(row("FExpression")), "local:")
                            If Srcfind > localfind Then
                                If localfind = 0 Then
                                    .DB_Expression = Mid(row("FExpression"), 1, Srcfind - 1)
                                Else
                                    .DB_Expression = Mid(row("FExpression"), 7, Srcfind - 7)
                                End If
                            Else
                                .DB_Expression = Mid(row("FExpression"), localfind + 6)
                            End If
                        Else
                            .DB_Expression = row("FExpression")
                        End If
                        ' The expression parsing above is the same as for text boxes, and only the
                        ' local part reaches DB_Expression.
                        .DB_Print = row("FPrint")
                        .DB_RelationField = row("FRelationField")
                        .DB_SelActiveByField = row("FSelActiveByField")
                        .DB_SrcField = row("FSrcField")
                        .DB_SrcTable = row("FSrcTable")
                        .DB_Update = row("FUpdate")
                        .DB_ValidationMessage = row("FValidationMessage")
                        .DB_ValidationString = row("FValidationString")
                        If row("FProtect") AndAlso row("FVisible") > 0 AndAlso Not ModFunctionLibs.EasyUser.CheckEnabled(row("FViewableUsers"), 0) Then
                            .DB_Visible = 0
                        Else
                            .DB_Visible = row("FVisible")
                            .DB_VisibleExpress = row("FVisibleExpress")
                        End If
                        .Visible = .DB_Visible > 0
                        If row("FProtect") AndAlso row("FEditable") Then
                            .DB_Editable = ModFunctionLibs.EasyUser.CheckEnabled(row("FEditableUsers"), 0)
                        Else
                            .DB_Editable = row("FEditable")
                        End If
                        .DB_EditableExpress = row("FEditableExpress")
                        ' For a check box, ReadOnly blocks user changes while the control stays
                        ' enabled and visible.
                        If Not .DB_Editable OrElse InStr(.DB_EditableExpress, "@OperateMode") = 0 Then .ReadOnly = True
                    End With
                    ' Check boxes register ten handlers. There is no TextChanged, which text,
                    ' combo, date and numeric boxes do register.
                    AddHandler item.BeforeValueChanged, AddressOf dw.EasyBaseItem_BeforeValueChanged
                    AddHandler item.ValueChanged, AddressOf dw.EasyBaseItem_ValueChanged
                    AddHandler item.Validating, AddressOf dw.EasyBaseItem_Validating
                    AddHandler item.Enter, AddressOf dw.EasyBaseItem_Enter
                    AddHandler item.Leave, AddressOf dw.EasyBaseItem_Leave
                    AddHandler item.KeyDown, AddressOf dw.EasyBaseItem_KeyDown
                    AddHandler item.KeyPress, AddressOf dw.EasyBaseItem_KeyPress
                    AddHandler item.KeyUp, AddressOf dw.EasyBaseItem_KeyUp
                    AddHandler item.Click, AddressOf dw.EasyBaseItem_Click
                    AddHandler item.DoubleClick, AddressOf dw.EasyBaseItem_DoubleClick

                    If ParentName <> row("FParent") Then
                        ParentName = row("FParent")
                        If row("FParent") = "" Then
                            ControlsPage = dw.Page
                        Else
                            ControlsPage = GetContainer(dw.Page, row("FParent"))
                        End If
                    End If
                    ControlsPage.Controls.Add(item)

                    dw.ControlsX.Add(item)
                    If item.DB_FieldName <> "" Then dw.ControlsBaseByFieldName.Add(item.DB_FieldName, item)
                    If item.Name <> "" Then dw.ControlsBaseByName.Add(item.Name, item)
                Case "RadioButton"
                    ' Radio buttons are the only base control whose first setting is
                    ' RepeatDirection, read from FValue1.
                    Dim item As EasyRadioButton = New EasyRadioButton
                    With item
                        ' FValue1 is reused as the repeat direction.
                        .RepeatDirection = CType(row("FValue1"), EasyRadioButton.RepeatDirectionEnum)
                        .Top = row("FTop")
                        .Left = row("FLeft")
                        .Width = row("FWidth")
                        .Height = row("FHeight")
                        If CType(row("FAnchor"), Int32) < 16 Then
                            If dw.ScaleControlStyle = 1 Then .Anchor = CType(row("FAnchor"), Int32)
                        Else
                            .Dock = CType(row("FAnchor"), Int32) - 16
                        End If
                        .Enabled = row("FEnabled")
                        .Font = CType(FontConverter.ConvertFromString(row("FFont")), Font)
                        .ForeColor = Color.FromArgb(row("FForeColor"))
                        .TabIndex = row("FTabIndex")
                        .LabelAlign = CType(row("FLabelAlign"), EasyRadioButton.LabelAlignEnum)
                        .LabelFont = CType(FontConverter.ConvertFromString(row("FLabelFont")), Font)
                        .LabelForeColor = Color.FromArgb(row("FLabelForeColor"))
                        .LabelText = row("FLabelText")
                        .ShowLabel = CBool(row("FShowLabel"))
                        .Name = row("FName")
                        If Easy.Win.EasyUser.Skin.Skin.IrisSkinActive Then
                            .BorderStyle = EasyRadioButton.BorderStyleEnum.FixedSingle
                        Else
                            .BorderStyle = CType(row("FBorderStyle"), EasyRadioButton.BorderStyleEnum)
                        End If
                        ' The data type decides how the chosen option's value is typed. It is cast
                        ' to the radio button's own enum.
                        .DataType = CType(row("FDataType"), EasyRadioButton.FieldTypeEnum)
                        .DB_FieldName = row("FFieldName")
                        .DB_DefaultValue = row("FDefaultValue_u")
                        .DB_IsCopy = row("FIsCopy")
                        .DB_Descript = row("FDescript")
                        .TextAlign = CType(row("FTextAlign"), System.Windows.Forms.HorizontalAlignment)
                        Dim Srcfind As Integer
                        Srcfind = InStr(LCase(row("FExpression")), "sql:")
                        Dim localfind As Integer
                        If Srcfind > 0 Then
                            localfind = InStr(LCase(row("FExpression")), "local:")
                            If Srcfind > localfind Then
                                If localfind = 0 Then
                                    .DB_Expression = Mid(row("FExpression"), 1, Srcfind - 1)
                                Else
                                    .DB_Expression = Mid(row("FExpression"), 7, Srcfind - 7)
                                End If
                            Else
                                .DB_Expression = Mid(row("FExpression"), localfind + 6)
                            End If
                        Else
                            .DB_Expression = row("FExpression")
                        End If
                        .DB_Print = row("FPrint")
                        .DB_RelationField = row("FRelationField")
                        .DB_SelActiveByField = row("FSelActiveByField")
                        .DB_SrcField = row("FSrcField")
                        .DB_SrcTable = row("FSrcTable")
                        .DB_Update = row("FUpdate")
                        ' FValue2 equal to 1 allows an empty starting value, and a null counts as
                        ' 0.
                        .AllowInitEmpty = EasyFC.IsNull(row("FValue2"), 0, "", False) = 1
                        ' A null FMustInput counts as not required, the same as for check boxes.
                        .DB_MustInput = CBool(EasyFC.IsNull(row("FMustInput"), 0, "", False))
                        .DB_MustInputExpress = row("FMustInputExpress")
                        .DB_ValidationMessage = row("FValidationMessage")
                        .DB_ValidationString = row("FValidationString")
                        If row("FProtect") AndAlso row("FVisible") > 0 AndAlso Not ModFunctionLibs.EasyUser.CheckEnabled(row("FViewableUsers"), 0) Then
                            .DB_Visible = 0
                        Else
                            .DB_Visible = row("FVisible")
                            .DB_VisibleExpress = row("FVisibleExpress")
                        End If
                        .Visible = .DB_Visible > 0
                        If row("FProtect") AndAlso row("FEditable") Then
                            .DB_Editable = ModFunctionLibs.EasyUser.CheckEnabled(row("FEditableUsers"), 0)
                        Else
                            .DB_Editable = row("FEditable")
                        End If
                        .DB_EditableExpress = row("FEditableExpress")
                        ' The radio options come from FColumnInfo.
                        .RadioButtonInfo = row("FColumnInfo")
                        ' RadioButtonInfo is assigned before ReadOnly, so the options exist when
                        ' read-only is applied.
                        If Not .DB_Editable OrElse InStr(.DB_EditableExpress, "@OperateMode") = 0 Then .ReadOnly = True
                    End With
                    ' Radio buttons register the same ten handlers as check boxes, with no
                    ' TextChanged.
                    AddHandler item.BeforeValueChanged, AddressOf dw.EasyBaseItem_BeforeValueChanged
                    AddHandler item.ValueChanged, AddressOf dw.EasyBaseItem_ValueChanged
                    AddHandler item.Validating, AddressOf dw.EasyBaseItem_Validating
                    AddHandler item.Enter, AddressOf dw.EasyBaseItem_Enter
                    AddHandler item.Leave, AddressOf dw.EasyBaseItem_Leave
                    AddHandler item.KeyDown, AddressOf dw.EasyBaseItem_KeyDown
                    AddHandler item.KeyPress, AddressOf dw.EasyBaseItem_KeyPress
                    AddHandler item.KeyUp, AddressOf dw.EasyBaseItem_KeyUp
                    AddHandler item.Click, AddressOf dw.EasyBaseItem_Click
                    AddHandler item.DoubleClick, AddressOf dw.EasyBaseItem_DoubleClick

                    If ParentName <> row("FParent") Then
                        ParentName = row("FParent")
                        If row("FParent") = "" Then
                            ControlsPage = dw.Page
                        Else
                            ControlsPage = GetContainer(dw.Page, row("FParent"))
                        End If
                    End If
                    ControlsPage.Controls.Add(item)

                    dw.ControlsX.Add(item)
                    If item.DB_FieldName <> "" Then dw.ControlsBaseByFieldName.Add(item.DB_FieldName, item)
                    If item.Name <> "" Then dw.ControlsBaseByName.Add(item.Name, item)
                Case "NumericBox"
                    ' Numeric boxes reuse FValue1 as the step and FMultiLine and
                    ' FComboAutoRowsHeight as button flags, as the comments inside explain.
                    Dim item As EasyNumericBox = New EasyNumericBox
                    With item
                        .Top = row("FTop")
                        .Left = row("FLeft")
                        .Width = row("FWidth")
                        .Height = row("FHeight")
                        If CType(row("FAnchor"), Int32) < 16 Then
                            If dw.ScaleControlStyle = 1 Then .Anchor = CType(row("FAnchor"), Int32)
                        Else
                            .Dock = CType(row("FAnchor"), Int32) - 16
                        End If
                        .Enabled = row("FEnabled")
                        .Font = CType(FontConverter.ConvertFromString(row("FFont")), Font)
                        .ForeColor = Color.FromArgb(row("FForeColor"))
                        ' As in the text box branch, a null or -1 FBackColor keeps the default
                        ' background.
                        If Not CType(EasyFC.IsNull(row("FBackColor"), -1, "", False), Int32) = -1 Then .BackColor = Color.FromArgb(row("FBackColor"))
                        .TabIndex = row("FTabIndex")
                        .LabelAlign = CType(row("FLabelAlign"), EasyNumericBox.LabelAlignEnum)
                        .LabelFont = CType(FontConverter.ConvertFromString(row("FLabelFont")), Font)
                        .LabelForeColor = Color.FromArgb(row("FLabelForeColor"))
                        .LabelText = row("FLabelText")
                        .ShowLabel = CBool(row("FShowLabel"))
                        ' EditMask and Format are both copied for numeric boxes, as for text
                        ' boxes.
                        .EditMask = row("FEditMask")
                        .Format = row("FFormat")
                        .Name = row("FName")
                        ' FValue1 is reused as the step. CType to Int16 throws OverflowException
                        ' above 32767.
                        .Increment = CType(row("FValue1"), Int16)
                        ' FMultiLine and FComboAutoRowsHeight are reused for the up/down and
                        ' drop-down buttons. Unlike the date picker, a null is not replaced here.
                        .ShowUpDownButtons = CBool(row("FMultiLine"))
                        .ShowDropDownButton = CBool(row("FComboAutoRowsHeight"))
                        If Easy.Win.EasyUser.Skin.Skin.IrisSkinActive Then
                            .BorderStyle = EasyNumericBox.BorderStyleEnum.FixedSingle
                        Else
                            .BorderStyle = CType(row("FBorderStyle"), EasyNumericBox.BorderStyleEnum)
                        End If
                        .TextAlign = CType(row("FTextAlign"), System.Windows.Forms.HorizontalAlignment)
                        .DB_FieldName = row("FFieldName")
                        ' DB_DBKey is carried over for numeric boxes as it is for text boxes.
                        .DB_DBKey = row("FDBKey")
                        .DB_DefaultValue = row("FDefaultValue_u")
                        .DB_IsCopy = row("FIsCopy")
                        .DB_Descript = row("FDescript")
                        Dim Srcfind As Integer
                        Srcfind = InStr(LCase(row("FExpression")), "sql:")
                        Dim localfind As Integer
                        If Srcfind > 0 Then
                            localfind = InStr(LCase(row("FExpression")), "local:")
                            If Srcfind > localfind Then
                                If localfind = 0 Then
                                    .DB_Expression = Mid(row("FExpression"), 1, Srcfind - 1)
                                Else
                                    .DB_Expression = Mid(row("FExpression"), 7, Srcfind - 7)
                                End If
                            Else
                                .DB_Expression = Mid(row("FExpression"), localfind + 6)
                            End If
                        Else
                            .DB_Expression = row("FExpression")
                        End If
                        .DB_MustInput = CBool(row("FMustInput"))
                        .DB_MustInputExpress = row("FMustInputExpress")
                        .DB_Print = row("FPrint")
                        If row("FProtect") AndAlso row("FVisible") > 0 AndAlso Not ModFunctionLibs.EasyUser.CheckEnabled(row("FViewableUsers"), 0) Then
                            .DB_Visible = 0
                        Else
                            .DB_Visible = row("FVisible")
                            .DB_VisibleExpress = row("FVisibleExpress")
                        End If
                        .Visible = .DB_Visible > 0
                        If row("FProtect") AndAlso row("FEditable") Then
                            .DB_Editable = ModFunctionLibs.EasyUser.CheckEnabled(row("FEditableUsers"), 0)
                        Else
                            .DB_Editable = row("FEditable")
                        End If
                        .DB_EditableExpress = row("FEditableExpress")
                        .DB_RelationField = row("FRelationField")
                        .DB_SelActiveByField = row("FSelActiveByField")
                        .DB_SrcField = row("FSrcField")
                        .DB_SrcTable = row("FSrcTable")
                        .DB_Update = row("FUpdate")
                        .DB_ValidationMessage = row("FValidationMessage")
                        .DB_ValidationString = row("FValidationString")
                        ' The ReadOnly rule is the same as in the other input branches.
                        If Not .DB_Editable OrElse InStr(.DB_EditableExpress, "@OperateMode") = 0 Then .ReadOnly = True
                    End With
                    ' Numeric boxes get the full set of eleven dw handlers, including TextChanged.
                    AddHandler item.BeforeValueChanged, AddressOf dw.EasyBaseItem_BeforeValueChanged
                    AddHandler item.ValueChanged, AddressOf dw.EasyBaseItem_ValueChanged
                    AddHandler item.TextChanged, AddressOf dw.EasyBaseItem_TextChanged
                    AddHandler item.Validating, AddressOf dw.EasyBaseItem_Validating
                    AddHandler item.Enter, AddressOf dw.EasyBaseItem_Enter
                    AddHandler item.Leave, AddressOf dw.EasyBaseItem_Leave
                    AddHandler item.KeyDown, AddressOf dw.EasyBaseItem_KeyDown
                    AddHandler item.KeyPress, AddressOf dw.EasyBaseItem_KeyPress
                    AddHandler item.KeyUp, AddressOf dw.EasyBaseItem_KeyUp
                    AddHandler item.Click, AddressOf dw.EasyBaseItem_Click
                    AddHandler item.DoubleClick, AddressOf dw.EasyBaseItem_DoubleClick

                    If ParentName <> row("FParent") Then
                        ParentName = row("FParent")
                        If row("FParent") = "" Then
                            ControlsPage = dw.Page
                        Else
                            ControlsPage = GetContainer(dw.Page, row("FParent"))
                        End If
                    End If
                    ControlsPage.Controls.Add(item)

                    dw.ControlsX.Add(item)
                    If item.DB_FieldName <> "" Then dw.ControlsBaseByFieldName.Add(item.DB_FieldName, item)
                    If item.Name <> "" Then dw.ControlsBaseByName.Add(item.Name, item)
                Case "Document"
                    ' Documents set no Enabled, BackColor or Validation value from the template.
                    ' Their storage settings come from reused columns.
                    Dim item As EasyDocument = New EasyDocument
                    With item
                        .Top = row("FTop")
                        .Left = row("FLeft")
                        .Width = row("FWidth")
                        .Height = row("FHeight")
                        If CType(row("FAnchor"), Int32) < 16 Then
                            If dw.ScaleControlStyle = 1 Then .Anchor = CType(row("FAnchor"), Int32)
                        Else
                            .Dock = CType(row("FAnchor"), Int32) - 16
                        End If
                        ' A document's font and colors still come from FFont and FForeColor like
                        ' the other fields.
                        .Font = CType(FontConverter.ConvertFromString(row("FFont")), Font)
                        .ForeColor = Color.FromArgb(row("FForeColor"))
                        .TabIndex = row("FTabIndex")
                        .LabelAlign = CType(row("FLabelAlign"), EasyDocument.LabelAlignEnum)
                        .LabelFont = CType(FontConverter.ConvertFromString(row("FLabelFont")), Font)
                        .LabelForeColor = Color.FromArgb(row("FLabelForeColor"))
                        .LabelText = row("FLabelText")
                        .ShowLabel = CBool(row("FShowLabel"))
                        .Name = row("FName")
                        .DB_FieldName = row("FFieldName")
                        ' Document settings reuse other columns. FEditorType holds the store type,
                        ' FTempAttachFilter the server path and FEditMask the field for the user's
                        ' file name.
                        .DB_StoreType = CType(row("FEditorType"), Int16)
                        .DB_ServerStorePath = row("FTempAttachFilter")
                        .DB_UserFileNameStoreField = row("FEditMask")
                        ' Format and TextAlign are copied for documents, while grid document
                        ' editors carry over only center and right alignment.
                        .Format = row("FFormat")
                        .TextAlign = CType(row("FTextAlign"), System.Windows.Forms.HorizontalAlignment)
                        ' The file filter for document fields comes from FFilterAttachFilter,
                        ' while grid document columns read FAttachFilter instead.
                        .Filter = row("FFilterAttachFilter")
                        ' FMultiLine turns on encryption, FComboAutoRowsHeight the embedded
                        ' editor, and FComboStyle equal to 1 compression.
                        .DB_Encrypt = row("FMultiLine")
                        .DB_EmbeddedEditor = CBool(row("FComboAutoRowsHeight"))
                        ' Compression is on only when FComboStyle is exactly 1, so 0 and 2 both
                        ' leave it off.
                        .DB_Compress = row("FComboStyle") = 1
                        .DB_Descript = row("FDescript")

                        .DB_RelationField = row("FRelationField")
                        .DB_SelActiveByField = row("FSelActiveByField")
                        .DB_SrcField = row("FSrcField")
                        .DB_SrcTable = row("FSrcTable")
                        .DB_Update = row("FUpdate")
                        .DB_MustInput = CBool(row("FMustInput"))
                        .DB_MustInputExpress = row("FMustInputExpress")
                        If row("FProtect") AndAlso row("FVisible") > 0 AndAlso Not ModFunctionLibs.EasyUser.CheckEnabled(row("FViewableUsers"), 0) Then
                            .DB_Visible = 0
                        Else
                            .DB_Visible = row("FVisible")
                            .DB_VisibleExpress = row("FVisibleExpress")
                        End If
                        .Visible = .DB_Visible > 0
                        If row("FProtect") AndAlso row("FEditable") Then
                            .DB_Editable = ModFunctionLibs.EasyUser.CheckEnabled(row("FEditableUsers"), 0)
                        Else
                            .DB_Editable = row("FEditable")
                        End If
                        .DB_EditableExpress = row("FEditableExpress")
                        .DB_IsCopy = row("FIsCopy")

                        ' A read-only document follows the same rule as the other fields.
                        If Not .DB_Editable OrElse InStr(.DB_EditableExpress, "@OperateMode") = 0 Then .ReadOnly = True

                    End With
                    ' Server file bytes are served by the module handler, not by dw. Documents get
                    ' only this handler and ValueChanged.
                    AddHandler item.GetServerFileBytes, AddressOf EasyDocument_GetServerFileBytes
                    ' ValueChanged is the only dw event a document field reports.
                    AddHandler item.ValueChanged, AddressOf dw.EasyBaseItem_ValueChanged


                    If ParentName <> row("FParent") Then
                        ParentName = row("FParent")
                        If row("FParent") = "" Then
                            ControlsPage = dw.Page
                        Else
                            ControlsPage = GetContainer(dw.Page, row("FParent"))
                        End If
                    End If
                    ControlsPage.Controls.Add(item)

                    dw.ControlsX.Add(item)
                    If item.DB_FieldName <> "" Then dw.ControlsBaseByFieldName.Add(item.DB_FieldName, item)
                    If item.Name <> "" Then dw.ControlsBaseByName.Add(item.Name, item)
                Case "Color"
                    ' Color fields take no default value, format, expression or must-input
                    ' settings from the template.
                    Dim item As EasyColor = New EasyColor
                    With item
                        .Top = row("FTop")
                        .Left = row("FLeft")
                        .Width = row("FWidth")
                        .Height = row("FHeight")
                        If CType(row("FAnchor"), Int32) < 16 Then
                            If dw.ScaleControlStyle = 1 Then .Anchor = CType(row("FAnchor"), Int32)
                        Else
                            .Dock = CType(row("FAnchor"), Int32) - 16
                        End If
                        ' The font, foreground color and label settings are applied the same way
                        ' as for the other fields.
                        .Font = CType(FontConverter.ConvertFromString(row("FFont")), Font)
                        .ForeColor = Color.FromArgb(row("FForeColor"))
                        .TabIndex = row("FTabIndex")
                        .LabelAlign = CType(row("FLabelAlign"), EasyColor.LabelAlignEnum)
                        .LabelFont = CType(FontConverter.ConvertFromString(row("FLabelFont")), Font)
                        .LabelForeColor = Color.FromArgb(row("FLabelForeColor"))
                        .LabelText = row("FLabelText")
                        .ShowLabel = CBool(row("FShowLabel"))
                        .Name = row("FName")

                        .DB_FieldName = row("FFieldName")
                        .DB_Descript = row("FDescript")

                        .DB_RelationField = row("FRelationField")
                        .DB_SelActiveByField = row("FSelActiveByField")
                        .DB_SrcField = row("FSrcField")
                        .DB_SrcTable = row("FSrcTable")
                        .DB_Update = row("FUpdate")
                        If row("FProtect") AndAlso row("FVisible") > 0 AndAlso Not ModFunctionLibs.EasyUser.CheckEnabled(row("FViewableUsers"), 0) Then
                            .DB_Visible = 0
                        Else
                            .DB_Visible = row("FVisible")
                            .DB_VisibleExpress = row("FVisibleExpress")
                        End If
                        .Visible = .DB_Visible > 0
                        If row("FProtect") AndAlso row("FEditable") Then
                            .DB_Editable = ModFunctionLibs.EasyUser.CheckEnabled(row("FEditableUsers"), 0)
                        Else
                            .DB_Editable = row("FEditable")
                        End If
                        .DB_EditableExpress = row("FEditableExpress")
                        ' DB_IsCopy is copied for color fields even though they carry no default
                        ' value.
                        .DB_IsCopy = row("FIsCopy")

                        ' Color fields follow the same ReadOnly rule as the other inputs.
                        If Not .DB_Editable OrElse InStr(.DB_EditableExpress, "@OperateMode") = 0 Then .ReadOnly = True

                    End With
                    ' Color fields report only value changes to dw.
                    AddHandler item.ValueChanged, AddressOf dw.EasyBaseItem_ValueChanged


                    If ParentName <> row("FParent") Then
                        ParentName = row("FParent")
                        If row("FParent") = "" Then
                            ControlsPage = dw.Page
                        Else
                            ControlsPage = GetContainer(dw.Page, row("FParent"))
                        End If
                    End If
                    ControlsPage.Controls.Add(item)

                    dw.ControlsX.Add(item)
                    If item.DB_FieldName <> "" Then dw.ControlsBaseByFieldName.Add(item.DB_FieldName, item)
                    ' Color fields are registered under their field name and control name like the
                    ' other base controls.
                    If item.Name <> "" Then dw.ControlsBaseByName.Add(item.Name, item)
            End Select

        Next
        ' The same dt variable is reused for each following query. Each table is disposed before
        ' the next result replaces it.
        dt.Dispose()
        '=======================加载每个表格控件
        dt = CnnMain.GetDataTable("Select * from t_m_ctl_grid Where FTemplateID='" & SafeTemplateID & "' Order by FParent")
        ' Each grid row builds one EasyGrid with all its columns before the grid is placed and
        ' registered. The container cache carries over from the base control loop.
        For Each row In dt.Rows
            ' The grid is configured fully before its DataWindow is set near the end of the With
            ' block.
            Dim item As EasyGrid = New EasyGrid
            With item
                .Top = row("FTop")
                .Left = row("FLeft")
                .Width = row("FWidth")
                .Height = row("FHeight")
                If CType(row("FAnchor"), Int32) < 16 Then
                    If dw.ScaleControlStyle = 1 Then .Anchor = CType(row("FAnchor"), Int32)
                Else
                    .Dock = CType(row("FAnchor"), Int32) - 16
                End If
                ' The grid's Name is the key for ControlsGridByName, which Grid(dw, Name) searches
                ' second.
                .Name = row("FName")
                ' The update table name is the key Grid(dw, Name) searches first. It is also what
                ' an expression such as "GridItem(t_detail,Amount)" resolves against.
                .UpdateTableName = row("FUpdateTableName")
                .SourceString = row("FSourceString")
                ' DB_SourceFilter is copied as stored, without SetSysPara.
                .DB_SourceFilter = row("FSourceFilter")
                ' Grid rows are always ordered by the "FOrder" column, whatever the template says.
                .DataOrderColumn = "FOrder"
                .ShowCaption = row("FShowCaption")
                .ShowFooter = row("FShowFooter")
                .ShowRowNumber = row("FShowRowNumber")
                .RowNumberWidth = row("FRowNumberColWidth")
                ' Resizing of both rows and columns is always allowed, whatever the template says.
                .AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
                ' An FRowHeight of 0 leaves row height to FAutoSizeRows. Any other value becomes
                ' the minimum row height.
                If row("FRowHeight") = 0 Then
                    ' With a row height of 0, FAutoSizeRows alone decides whether rows grow with
                    ' their content.
                    .AutoSizeRowsHeight = row("FAutoSizeRows")
                Else
                    ' A row height of 22 makes 22 the smallest height any row may have. Rows may
                    ' still grow beyond it.
                    .FlexGrid.Rows.MinSize = row("FRowHeight")
                End If
                .TabIndex = row("FTabIndex")
                .HideZero = row("FHideZero")
                ' BorderStyle is assigned from the stored number through late binding, without a
                ' cast.
                .BorderStyle = row("FBorderStyle")
                ' The fixed-area color is set to white before the skin call below, so the skin can
                ' still change it.
                .FixedBackColor = Color.White
                .Font = CType(FontConverter.ConvertFromString(row("FFont")), Font)
                ' FAllowUpdate 0 turns updates off. Any n > 0 turns them on with Modification = n
                ' - 1, so 1 gives 0 and 3 gives 2.
                If row("FAllowUpdate") > 0 Then
                    .AllowUpdate = True
                    ' Modification is set only when updates are on, so a grid with FAllowUpdate 0
                    ' keeps its default Modification.
                    .Modification = row("FAllowUpdate") - 1
                Else
                    .AllowUpdate = False
                End If
                .DB_EditableExpress = row("FEditableExpress")
                ' DB_AllowEmpty and DB_EditDefaultRows come from the template and are not read
                ' again here.
                .DB_AllowEmpty = row("FAllowEmpty")
                .DB_MustInputExpress = row("FMustInputExpress")
                .DB_ActiveColBeginNew = row("FActiveColBeginNew")
                .DB_Descript = row("FDescript")
                .DB_FilterField = row("FFilterField")
                .DB_RelField = row("FRelField")
                .DB_SelActiveBy = row("FSelActiveBy")
                .DB_SelSourceString = row("FSelSourceString")
                .DB_SelSrcAttachFilter = row("FSelSrcAttachFilter")
                .DB_SelSrcTempAttachFilter = row("FSelSrcTempAttachFilter")
                ' Grids fetch their data through CnnAccount, like combos, while the template rows
                ' come from CnnMain.
                .Connection = CnnAccount
                .DB_IsCopy = row("FIsCopy")
                .DB_EditDefaultRows = row("FEditDefaultRows")
                If row("FProtect") AndAlso row("FVisible") > 0 AndAlso Not ModFunctionLibs.EasyUser.CheckEnabled(row("FViewableUsers"), 0) Then
                    .DB_Visible = 0
                Else
                    .DB_Visible = row("FVisible")
                    .DB_VisibleExpress = row("FVisibleExpress")
                End If
                ' Visibility is decided the same way as for base controls, with the rights check
                ' on FViewableUsers.
                .Visible = .DB_Visible > 0
                ' DB_AllowEditing holds the right itself. The grid's AllowEditing is then forced
                ' to False, so every grid starts non-editable whatever the template says.
                If row("FProtect") AndAlso row("FAllowEdit") Then
                    .DB_AllowEditing = ModFunctionLibs.EasyUser.CheckEnabled(row("FEditableUsers"), 0)
                Else
                    .DB_AllowEditing = row("FAllowEdit")
                End If
                .AllowEditing = False
                ' Freezing of rows and columns is always allowed. The number of frozen columns is
                ' set after the columns exist.
                .AllowFreezing = C1.Win.C1FlexGrid.AllowFreezingEnum.Both
                .DB_KeyActionEnter = row("FKeyActionEnter")
                ' SelectionMode is assigned from the stored number and then read back for the
                ' FocusAutoEdit test.
                .SelectionMode = row("FSelectionMode")
                ' A non-zero selection mode opens the editor as soon as a cell gets focus.
                If .SelectionMode <> 0 Then .FocusAutoEdit = True
                ' SynLoadImage is always set to True, whatever the template holds.
                .SynLoadImage = True
                ' The per-user default for a column comes from t_m_def_gridcol, matched on
                ' template, grid, field and user. Columns are added in FIndex order, which sets
                ' their order on screen. FGridID is placed without quotes.
                Dim cols As DataTable = CnnMain.GetDataTable("Select a.*,isnull(b.FDefaultValue,a.FDefaultValue) as FDefaultValue_u from t_m_ctl_gridCol a left outer join t_m_def_gridcol b on a.FTemplateID=b.FTemplateID And a.FGridID=b.FGridID And a.FFieldName=b.FFieldName And b.FUserID=" & UserID & " Where a.FTemplateID='" & SafeTemplateID & "' And a.FGridID=" & row("FGridID") & " Order by a.FIndex")
                Dim ColsRow As DataRow
                For Each ColsRow In cols.Rows
                    ' Cols.Add appends a new column and returns it, and the column is then set up
                    ' in place.
                    Dim column As EasyGrid.Column = .Cols.Add
                    column.Caption = ColsRow("FCaption")
                    ' The width is copied straight from the template, with no scaling.
                    column.Width = ColsRow("FWidth")
                    If ColsRow("FProtect") AndAlso ColsRow("FVisible") > 0 AndAlso Not ModFunctionLibs.EasyUser.CheckEnabled(ColsRow("FViewableUsers"), 0) Then
                        column.DB_Visible = 0
                    Else
                        column.DB_Visible = ColsRow("FVisible")
                        column.DB_VisibleExpress = ColsRow("FVisibleExpress")
                    End If
                    ' Column visibility follows the same rights rule as controls. A denial leaves
                    ' DB_VisibleExpress empty, and that also clears Visible2 just below.
                    column.Visible = column.DB_Visible > 0
                    ' Visible2 is cleared only for columns that are hidden and have no visibility
                    ' expression.
                    If Not column.Visible AndAlso column.DB_VisibleExpress = "" Then column.Visible2 = False
                    If ColsRow("FProtect") AndAlso ColsRow("FAllowEdit") Then
                        column.DB_AllowEditing = ModFunctionLibs.EasyUser.CheckEnabled(ColsRow("FEditableUsers"), 0)
                    Else
                        column.DB_AllowEditing = ColsRow("FAllowEdit")
                    End If
                    ' Columns differ from the grid: their AllowEditing follows the right at once.
                    column.AllowEditing = column.DB_AllowEditing
                    column.DB_EditableExpress = ColsRow("FEditableExpress")
                    column.Footer1 = ColsRow("FFooter1")
                    column.Footer2 = ColsRow("FFooter2")
                    ' MustInput is set directly on the column, without a null check.
                    column.MustInput = ColsRow("FMustInput")
                    column.DB_MustInputExpress = ColsRow("FMustInputExpress")
                    ' Column colors are always applied, with no -1 default as the input fields
                    ' have, so -1 here gives opaque white.
                    column.BackColor = Color.FromArgb(ColsRow("FBackColor"))
                    column.ForeColor = Color.FromArgb(ColsRow("FForeColor"))
                    column.EditMask = ColsRow("FEditMask")
                    ' The default comes from the join, so a row in t_m_def_gridcol for this user,
                    ' grid and field overrides the template default.
                    column.DefaultValue = ColsRow("FDefaultValue_u")
                    column.DB_IsCopy = ColsRow("FIsCopy")
                    Dim Srcfind As Integer
                    ' The local/sql split is the same as for base controls, but the result goes to
                    ' column.Expression.
                    Srcfind = InStr(LCase(ColsRow("FExpression")), "sql:")
                    Dim localfind As Integer
                    If Srcfind > 0 Then
                        localfind = InStr(LCase(ColsRow("FExpression")), "local:")
                        If Srcfind > localfind Then
                            If localfind = 0 Then
                                column.Expression = Mid(ColsRow("FExpression"), 1, Srcfind - 1)
                            Else
                                column.Expression = Mid(ColsRow("FExpression"), 7, Srcfind - 7)
                            End If
                        Else
                            column.Expression = Mid(ColsRow("FExpression"), localfind + 6)
                        End If
                    Else
                        column.Expression = ColsRow("FExpression")
                    End If
                    ' The parsed expression doubles as the column's filter.
                    column.DB_FilterAttachFilter = column.Expression
                    column.FieldName = ColsRow("FFieldName")
                    column.Name = ColsRow("FName")
                    ' Update, DBKey and Unique are copied for each column. This method does not
                    ' read them again.
                    column.Update = ColsRow("FUpdate")
                    column.DBKey = ColsRow("FDBKey")
                    column.Unique = ColsRow("FUnique")
                    column.HideZero = ColsRow("FHideZero")
                    column.DB_Print = ColsRow("FPrint")
                    column.DB_SelActiveByField = ColsRow("FSelActiveByField")
                    column.DB_SrcField = ColsRow("FSrcField")
                    column.DB_SrcTable = ColsRow("FSrcTable")
                    column.DB_RelationField = ColsRow("FRelationField")
                    column.DB_Descript = ColsRow("FDescript")
                    column.DB_SourceString = ColsRow("FSourceString")
                    column.DB_AttachFilter = ColsRow("FAttachFilter")
                    column.DB_TempAttachFilter = ColsRow("FTempAttachFilter")
                    column.DB_DynFixedAttachFilter = ColsRow("FDynFixedAttachFilter")
                    column.DB_DynTempAttachFilter = ColsRow("FDynTempAttachFilter")
                    column.DB_AutoReloadData = ColsRow("FAutoReloadData")
                    ' DB_EditorType is copied here. For document columns, the same FEditorType is
                    ' also used as the store type below.
                    column.DB_EditorType = ColsRow("FEditorType")
                    column.DB_FilterIndex = ColsRow("FFilterIndex")
                    ' FieldType must be set before the Select Case below, which branches on it.
                    column.FieldType = ColsRow("FFieldType")
                    column.Format = ColsRow("FFormat")
                    ' TextAlign is set before the Select Case so that a document editor can copy
                    ' center or right alignment from it.
                    column.TextAlign = ColsRow("FTextAlign")
                    ' Editors depend on the field type. Date and color editors are made only for
                    ' editable columns, while a document editor is made for every document column.
                    Select Case column.FieldType
                        Case EasyGrid.Column.FieldTypeEnum.Date
                            column.ValidationExpression = ColsRow("FValidationExpression")
                            column.ValidationMessage = ColsRow("FValidationMessage")
                            If column.DB_AllowEditing Then
                                Dim edit As EasyDatePicker = New EasyDatePicker
                                ' The date editor takes its format from FEditMask, not FFormat.
                                edit.Format = ColsRow("FEditMask")
                                ' Editors become children of the grid control itself, not of the
                                ' page. They are not added to ControlsX or to any lookup map.
                                item.Controls.Add(edit)
                                column.Editor = edit
                            End If
                        ' Numeric columns get validation settings but no separate editor.
                        Case EasyGrid.Column.FieldTypeEnum.Numeric
                            column.ValidationExpression = ColsRow("FValidationExpression")
                            column.ValidationMessage = ColsRow("FValidationMessage")
                        Case EasyGrid.Column.FieldTypeEnum.Document
                            ' Unlike date and color editors, a document editor is made whether the
                            ' column is editable or not.
                            Dim edit As EasyDocument = New EasyDocument
                            ' Document columns map their settings differently from document
                            ' fields. FDynFixedAttachFilter holds the file-name field,
                            ' FAttachFilter the filter, FFilterIndex the maximum size and
                            ' FAutoReloadData the encryption.
                            edit.DB_StoreType = ColsRow("FEditorType")
                            edit.DB_ServerStorePath = ColsRow("FTempAttachFilter")
                            edit.DB_UserFileNameStoreField = ColsRow("FDynFixedAttachFilter")
                            edit.Filter = ColsRow("FAttachFilter")
                            ' The maximum size comes from FFilterIndex, which also filled
                            ' DB_FilterIndex above.
                            edit.MaxSize = ColsRow("FFilterIndex")
                            edit.Format = ColsRow("FFormat")
                            edit.DB_Encrypt = ColsRow("FAutoReloadData")
                            edit.DB_EmbeddedEditor = ColsRow("FComboAutoRowsHeight")
                            ' As with document fields, compression is on only for an FComboStyle
                            ' of exactly 1.
                            edit.DB_Compress = ColsRow("FComboStyle") = 1
                            ' Only center and right alignment are carried over, and any other
                            ' alignment leaves the editor's default.
                            Select Case column.TextAlign
                                Case EasyGrid.Column.AlignEnum.Center
                                    edit.TextAlign = HorizontalAlignment.Center
                                Case EasyGrid.Column.AlignEnum.Right
                                    edit.TextAlign = HorizontalAlignment.Right
                            End Select
                            ' MultiSel is always on for grid document editors, while document
                            ' fields leave it at the control's default.
                            edit.MultiSel = True
                            ' Grid document editors use the same module handler for server file
                            ' bytes as document fields do.
                            AddHandler edit.GetServerFileBytes, AddressOf EasyDocument_GetServerFileBytes
                            item.Controls.Add(edit)
                            column.Editor = edit
                        ' A color editor exists only for editable columns. A read-only color
                        ' column has no editor at all.
                        Case EasyGrid.Column.FieldTypeEnum.Color
                            If column.DB_AllowEditing Then
                                Dim edit As EasyColor = New EasyColor
                                item.Controls.Add(edit)
                                column.Editor = edit
                            End If
                        ' Every other field type ends up here. The source string then decides
                        ' between a fixed list, a combo editor, or only validation settings.
                        Case Else
                            ' A source string starting with "list:", in any case, becomes a fixed
                            ' list without an editor, so "LIST:abc" gives "abc". Any other source
                            ' string gets a combo editor, but only for editable columns.
                            If Trim(ColsRow("FSourceString")) <> "" Then
                                If LCase(Strings.Left(ColsRow("FSourceString"), 5)) = "list:" Then
                                    column.ValidationExpression = ColsRow("FValidationExpression")
                                    column.ValidationMessage = ColsRow("FValidationMessage")
                                    ' ComboList receives the text after "list:", and the
                                    ' validation settings still apply to it.
                                    column.ComboList = Mid(ColsRow("FSourceString"), 6)
                                Else
                                    If column.DB_AllowEditing Then
                                        ' The open style is stored on both the column and its
                                        ' editor, from the same FOpenDropDownStyle value.
                                        column.DB_OpenDropDownStyle = ColsRow("FOpenDropDownStyle")
                                        Dim edit As EasyComboBox = New EasyComboBox
                                        edit.SourceString = ColsRow("FSourceString")
                                        edit.DB_SourceString = edit.SourceString
                                        edit.DB_AttachFilter = ColsRow("FAttachFilter")
                                        edit.DB_TempAttachFilter = ColsRow("FTempAttachFilter")
                                        edit.DB_DynFixedAttachFilter = ColsRow("FDynFixedAttachFilter")
                                        edit.DB_DynTempAttachFilter = ColsRow("FDynTempAttachFilter")
                                        ' TextField and ValueField are both set from FSrcField.
                                        edit.TextField = ColsRow("FSrcField")
                                        edit.ValueField = ColsRow("FSrcField")
                                        ' The editor's DataType is assigned from the raw field
                                        ' type through late binding.
                                        edit.DataType = ColsRow("FFieldType")
                                        If ColsRow("FUserValidationString") <> "@MustExists" Then
                                            ' Validation is switched off only for updated columns
                                            ' with no user validation string, and only when the
                                            ' check above matches.
                                            If LCase(edit.TextField) = LCase(edit.ValueField) AndAlso ColsRow("FUpdate") = True AndAlso ColsRow("FUserValidationString") = "" Then edit.Validation = False
                                        End If
                                        ' The combo editor's validation string comes from
                                        ' FValidationExpression, while combo fields read
                                        ' FValidationString.
                                        edit.ValidationString = ColsRow("FValidationExpression")
                                        edit.DB_ValidationString = edit.ValidationString
                                        edit.ColumnInfo = ColsRow("FColumnInfo")
                                        edit.ValidationMessage = ColsRow("FValidationMessage")
                                        ' An empty message falls back to a fixed default text.
                                        If edit.ValidationMessage = "" Then edit.ValidationMessage = "无效的数据！"
                                        ' The editor also takes FComboAutoRowsHeight and
                                        ' FComboStyle under their usual combo meanings.
                                        edit.AutoRowsHeight = ColsRow("FComboAutoRowsHeight")
                                        edit.ComboStyle = ColsRow("FComboStyle")
                                        edit.OpenDropDownStyle = ColsRow("FOpenDropDownStyle")
                                        ' Grid combo editors use CnnAccount, like combo fields.
                                        edit.Connection = CnnAccount
                                        ' Tag keeps the owning grid with the editor.
                                        edit.Tag = item
                                        ' These editors report to dw's grid-column handlers, not
                                        ' to the EasyBaseItem handlers that fields use, and only
                                        ' for four events.
                                        AddHandler edit.KeyDown, AddressOf dw.EasyGridColEditor_KeyDown
                                        AddHandler edit.DoubleClick, AddressOf dw.EasyGridColEditor_DoubleClick
                                        AddHandler edit.Enter, AddressOf dw.EasyGridColEditor_Enter
                                        AddHandler edit.Leave, AddressOf dw.EasyGridColEditor_Leave
                                        item.Controls.Add(edit)
                                        column.Editor = edit
                                    End If
                                End If
                            Else
                                column.ValidationExpression = ColsRow("FValidationExpression")
                                column.ValidationMessage = ColsRow("FValidationMessage")
                            End If
                    End Select
                Next
                ' The column table is disposed for each grid after its loop finishes.
                cols.Dispose()
                ColsRow = Nothing
                ' Frozen columns are set after the column loop, so the count applies to the
                ' columns added above.
                .Cols.Frozen = row("FrozenCols")
                .RowNumberCaption = row("FRowNumberCaption")
                .FooterText = row("FFooterText")
                ' FooterMerging parses its stored text through FromString.
                .FooterMerging.FromString(row("FFooterMerging"))
                ' The grid is tied to dw only after all its columns are built.
                .DataWindow = dw
            End With
            ' Skins are applied only when a skin object exists.
            If Not ModFunctionLibs.EasyUser.Skin Is Nothing Then ModFunctionLibs.EasyUser.Skin.GridStyle.SetSkin(item)
            ' Grid events are wired after the skin is applied, and each one goes to a matching
            ' EasyGrid_ handler on dw.
            AddHandler item.BeforeEdit, AddressOf dw.EasyGrid_BeforeEdit
            AddHandler item.BeforeRowColChange, AddressOf dw.EasyGrid_BeforeRowColChange
            AddHandler item.AfterRowColChange, AddressOf dw.EasyGrid_AfterRowColChange
            AddHandler item.ItemChanged, AddressOf dw.EasyGrid_ItemChanged
            AddHandler item.ChangeEdit, AddressOf dw.EasyGrid_ChangeEdit
            AddHandler item.ValidateEdit, AddressOf dw.EasyGrid_ValidateEdit
            AddHandler item.EnterCell, AddressOf dw.EasyGrid_EnterCell
            AddHandler item.LeaveCell, AddressOf dw.EasyGrid_LeaveCell
            AddHandler item.Click, AddressOf dw.EasyGrid_Click
            AddHandler item.DoubleClick, AddressOf dw.EasyGrid_DoubleClick
            AddHandler item.BeforeInsertRow, AddressOf dw.EasyGrid_BeforeInsertRow
            AddHandler item.BeforeDeleteRow, AddressOf dw.EasyGrid_BeforeDeleteRow
            AddHandler item.AfterInsertRow, AddressOf dw.EasyGrid_AfterInsertRow
            AddHandler item.AfterDeleteRow, AddressOf dw.EasyGrid_AfterDeleteRow
            AddHandler item.AfterSelChange, AddressOf dw.EasyGrid_AfterSelChange
            AddHandler item.KeyDown, AddressOf dw.EasyGrid_KeyDown
            AddHandler item.KeyDownEdit, AddressOf dw.EasyGrid_KeyDownEdit
            AddHandler item.KeyUpEdit, AddressOf dw.EasyGrid_KeyUpEdit
            AddHandler item.KeyPressEdit, AddressOf dw.EasyGrid_KeyPressEdit
            AddHandler item.CellButtonClick, AddressOf dw.EasyGrid_CellButtonClick
            ' The grid raises GetDefaultValue, and dw answers it through EasyGrid_GetDefaultValue.
            AddHandler item.GetDefaultValue, AddressOf dw.EasyGrid_GetDefaultValue
            AddHandler item.MouseUp, AddressOf dw.EasyGrid_MouseUp
            ' The cache still holds the last parent from the base control loop. If the first grid
            ' has the same FParent, its container is reused without a lookup.
            If ParentName <> row("FParent") Then
                ParentName = row("FParent")
                If row("FParent") = "" Then
                    ControlsPage = dw.Page
                Else
                    ControlsPage = GetContainer(dw.Page, row("FParent"))
                End If
            End If
            ControlsPage.Controls.Add(item)
            ' Grids go into ControlsX too, so Grids(dw) and the ControlsX fallback in Grid(dw) can
            ' find them.
            dw.ControlsX.Add(item)
            ' Grids are looked up by update table and by name, and empty keys are skipped.
            If item.UpdateTableName <> "" Then dw.ControlsGridByUpdateTableName.Add(item.UpdateTableName, item)
            ' A grid with no update table name can still be found through this name map.
            If item.Name <> "" Then dw.ControlsGridByName.Add(item.Name, item)
        Next
        ' The grid result table is disposed before the image query reuses dt.
        dt.Dispose()
        '=======================加载每个图像控件
        dt = CnnMain.GetDataTable("Select * from t_m_ctl_image Where FTemplateID='" & SafeTemplateID & "' Order by FParent")
        ' Images may be wrapped in a panel, which changes both where they are placed and what goes
        ' into ControlsX.
        For Each row In dt.Rows
            ' The explicit = Nothing matters here. A local declared inside a loop without an
            ' initializer keeps its value from the previous pass, so a panel made for one AutoSize
            ' image would carry over to the next image.
            Dim newpanel As Panel = Nothing
            Dim item As EasyImage = New EasyImage
            With item
                ' The image's Name becomes its key in ControlsBaseByName, like a base control's
                ' name.
                .Name = row("FName")
                .Width = row("FWidth")
                .Height = row("FHeight")
                ' FSizeMode below 10 is a PictureBoxSizeMode (Normal 0, StretchImage 1, AutoSize
                ' 2, CenterImage 3, Zoom 4). A value of 10 or more is that mode plus 10 and also
                ' hides the tools, so 14 gives Zoom with DB_HideTools set.
                If CType(row("FSizeMode"), Int32) < 10 Then
                    .SizeMode = CType(row("FSizeMode"), PictureBoxSizeMode)
                Else
                    .SizeMode = CType(row("FSizeMode"), Int32) - 10
                    .DB_HideTools = True
                End If
                ' An AutoSize image can grow past its template box, so it sits at 0,0 inside a
                ' scrolling panel. The panel takes the template position, size and border.
                If .SizeMode = PictureBoxSizeMode.AutoSize Then
                    ' DB_SizeMode is set only in the AutoSize case. Other modes leave it at the
                    ' control's default.
                    .DB_SizeMode = PictureBoxSizeMode.AutoSize
                    .Top = 0
                    .Left = 0
                    newpanel = New Panel
                    newpanel.AutoScroll = True
                    newpanel.Top = row("FTop")
                    newpanel.Left = row("FLeft")
                    newpanel.Width = row("FWidth")
                    newpanel.Height = row("FHeight")
                    ' The panel copies the template border, and the image below sets the same
                    ' border on itself.
                    newpanel.BorderStyle = row("FBorderStyle")
                Else
                    .Top = row("FTop")
                    .Left = row("FLeft")
                End If
                ' The anchor or dock applies to the image, not the panel. For an AutoSize image it
                ' therefore acts inside the panel, and the panel keeps default anchoring.
                If CType(row("FAnchor"), Int32) < 16 Then
                    If dw.ScaleControlStyle = 1 Then .Anchor = CType(row("FAnchor"), Int32)
                Else
                    .Dock = CType(row("FAnchor"), Int32) - 16
                End If
                .BorderStyle = row("FBorderStyle")

                ' An image bound to a field is registered in the field-name map, so BaseItemEditor
                ' can return it.
                .DB_FieldName = row("FFieldName")
                .DB_Print = row("FPrint")
                .DB_RelationField = row("FRelationField")
                .DB_SelActiveByField = row("FSelActiveByField")
                .DB_SrcField = row("FSrcField")
                .DB_SrcTable = row("FSrcTable")
                .DB_Update = row("FUpdate")
                .DB_IsCopy = row("FIsCopy")
                ' FMustInput is converted with CBool for images, without a null check.
                .DB_MustInput = CBool(row("FMustInput"))
                .DB_MustInputExpress = row("FMustInputExpress")
                .DB_Descript = row("FDescript")
                ' Rights are checked only for images bound to a field. An unbound image that has a
                ' visibility expression starts hidden.
                If row("FFieldName") <> "" Then
                    If row("FProtect") AndAlso row("FVisible") > 0 AndAlso Not ModFunctionLibs.EasyUser.CheckEnabled(row("FViewableUsers"), 0) Then
                        .DB_Visible = 0
                    Else
                        .DB_Visible = row("FVisible")
                        .DB_VisibleExpress = row("FVisibleExpress")
                    End If
                    .Visible = .DB_Visible > 0
                Else
                    .DB_VisibleExpress = row("FVisibleExpress")
                    .DB_Visible = row("FVisible")
                    .Visible = .DB_Visible > 0
                    If row("FVisibleExpress") <> "" Then .Visible = False
                End If

                ' DB_Editable is computed with the usual rights rule, even though ReadOnly is
                ' later forced to True.
                If row("FProtect") AndAlso row("FEditable") Then
                    .DB_Editable = ModFunctionLibs.EasyUser.CheckEnabled(row("FEditableUsers"), 0)
                Else
                    .DB_Editable = row("FEditable")
                End If
                ' MaxSize and the storage settings below come from dedicated image columns, unlike
                ' document fields, which reuse other columns.
                .MaxSize = row("FMaxSize")
                .DB_EditableExpress = row("FEditableExpress")
                .DB_StoreType = row("FStoreType")
                .DB_FileNameStoreField = row("FFileNameStoreField")
                .DB_FileNameStoreType = row("FFileNameStoreType")
                .DB_ServerStorePath = row("FServerStorePath")
                ' A navigate URL makes the image clickable and shows a hand cursor.
                If row("FNavigateUrl") <> "" Then
                    .DB_NavigateUrl = row("FNavigateUrl")
                    .Cursor = Cursors.Hand
                    ' The click goes to the module-level NavigateUrl_Click, not to a dw method,
                    ' and labels with a URL use the same handler.
                    AddHandler item.Click, AddressOf NavigateUrl_Click
                End If
                ' An image URL takes precedence over stored bytes. A null or empty FImage leaves
                ' the image unset.
                If row("FImageUrl") <> "" Then
                    ' ImageLocation is set from the URL, and the FImage bytes are then never read.
                    .ImageLocation = row("FImageUrl")
                Else
                    If Not IsDBNull(row("FImage")) Then
                        Dim b() As Byte
                        ' Through late binding the column value is assigned to a Byte array. A
                        ' non-null FImage must therefore hold binary data.
                        b = row.Item("FImage")
                        If b.Length > 0 Then
                            ' The stream is left undisposed on purpose, because GDI+ needs the
                            ' source stream of Image.FromStream to stay open for as long as the
                            ' Image lives. Setting the variable to Nothing only drops the local
                            ' reference.
                            Dim stmBLOBData As New MemoryStream(b)
                            .Image = Image.FromStream(stmBLOBData)
                            stmBLOBData = Nothing
                        End If
                        ' Clearing b drops only the local reference. The MemoryStream still holds
                        ' the array for the image.
                        b = Nothing
                    End If
                End If
                ' Images are always set read-only here, whatever DB_Editable holds.
                .ReadOnly = True
            End With
            ' Image events go to PictureBox_ handlers on dw, including Paint.
            AddHandler item.MouseHover, AddressOf dw.PictureBox_MouseHover
            AddHandler item.MouseLeave, AddressOf dw.PictureBox_MouseLeave
            AddHandler item.DoubleClick, AddressOf dw.PictureBox_DoubleClick
            AddHandler item.Paint, AddressOf dw.PictureBox_Paint
            If ParentName <> row("FParent") Then
                ParentName = row("FParent")
                If row("FParent") = "" Then
                    ControlsPage = dw.Page
                Else
                    ControlsPage = GetContainer(dw.Page, row("FParent"))
                End If
            End If

            ' When a panel exists, the panel goes into the container and into ControlsX, and the
            ' image goes inside the panel. The image is still registered below.
            If newpanel Is Nothing Then
                ' Without a panel, the image goes straight into the chosen container, like other
                ' controls.
                ControlsPage.Controls.Add(item)
            Else
                newpanel.Controls.Add(item)
                ControlsPage.Controls.Add(newpanel)
                dw.ControlsX.Add(newpanel)
            End If

            ' The image itself is always in ControlsX. With a panel, the panel comes just before
            ' it.
            dw.ControlsX.Add(item)
            If item.DB_FieldName <> "" Then dw.ControlsBaseByFieldName.Add(item.DB_FieldName, item)
            If item.Name <> "" Then dw.ControlsBaseByName.Add(item.Name, item)
        Next
        dt.Dispose()
        '=======================加载每个线框表格
        dt = CnnMain.GetDataTable("Select * from t_m_ctl_line Where FTemplateID='" & SafeTemplateID & "' Order by FParent")
        For Each row In dt.Rows

            ' Lines take no field, rights or editability settings. They carry only drawing,
            ' layout, visibility and print settings.
            Dim item As Line = New Line
            With item

                .Name = row("FName")
                ' LineStyle and DashStyle are assigned from stored numbers through late binding.
                .LineStyle = row("FLineStyle")
                .DashStyle = row("FDashStyle")
                If CType(row("FAnchor"), Int32) < 16 Then
                    If dw.ScaleControlStyle = 1 Then .Anchor = CType(row("FAnchor"), Int32)
                Else
                    .Dock = CType(row("FAnchor"), Int32) - 16
                End If
                ' The border color has no -1 handling, so a value must always be present.
                .BorderColor = Color.FromArgb(row("FBorderColor"))
                .BorderStyle = row("FBorderStyle")
                ' BorderWidth is set before the size, but that order has no effect here.
                .BorderWidth = row("FBorderWidth")
                .Top = row("FTop")
                .Left = row("FLeft")
                .Width = row("FWidth")
                .Height = row("FHeight")
                ' Lines get no rights check. Only the template's visible flag and expression
                ' apply.
                .DB_Visible = row("FVisible")
                .DB_VisibleExpress = row("FVisibleExpress")
                .Visible = .DB_Visible > 0
                ' DB_Print is stored for lines as it is for labels and images.
                .DB_Print = row("FPrint")

            End With

            If ParentName <> row("FParent") Then
                ParentName = row("FParent")
                If row("FParent") = "" Then
                    ControlsPage = dw.Page
                Else
                    ControlsPage = GetContainer(dw.Page, row("FParent"))
                End If
            End If
            ControlsPage.Controls.Add(item)
            ' Lines are registered only in ControlsX. No name or field lookup can find them.
            dw.ControlsX.Add(item)
        Next
        ' The line table is disposed before the button query reuses dt.
        dt.Dispose()
        '=======================加载每个按钮
        dt = CnnMain.GetDataTable("Select * from t_m_ctl_button Where FTemplateID='" & SafeTemplateID & "' Order by FParent")


        ' Each button row becomes one button. Its click goes to dw.Button_Click, and its enabled
        ' state may depend on rights.
        For Each row In dt.Rows
            Dim item As Easy.Win.Input.Button = New Easy.Win.Input.Button
            With item
                ' Button(dw, Name) matches either this Name or the CommandName below, ignoring
                ' case, so either one can find the button.
                .Name = row("FName")
                .CommandName = row("FCommandName")
                .Text = row("FText")
                ' A tooltip is set only when the template gives one.
                If row("FToolTipText") <> "" Then
                    ' All buttons share dw's ToolTip1, and each one is registered with its own
                    ' text.
                    dw.ToolTip1.SetToolTip(item, row("FToolTipText"))
                End If
                .ForeColor = Color.FromArgb(row("FForeColor"))
                .Font = CType(FontConverter.ConvertFromString(row("FFont")), Font)
                If Not IsDBNull(row("FImage")) Then
                    Dim b() As Byte
                    b = row.Item("FImage")
                    If b.Length > 0 Then
                        ' The stream stays open for the same reason as with images:
                        ' Image.FromStream needs it for as long as the button image lives.
                        Dim stmBLOBData As New MemoryStream(b)
                        ' The image bytes come from FImage like an image control's, but buttons
                        ' have no URL alternative.
                        .Image = Image.FromStream(stmBLOBData)
                        stmBLOBData = Nothing
                    End If
                    b = Nothing
                End If
                ' TextImageRelation and FlatStyle are cast to the standard WinForms enums.
                .TextImageRelation = CType(row("FTextImageRelation"), TextImageRelation)
                .FlatStyle = CType(row("FFlatStyle"), FlatStyle)
                If CType(row("FAnchor"), Int32) < 16 Then
                    If dw.ScaleControlStyle = 1 Then .Anchor = CType(row("FAnchor"), Int32)
                Else
                    .Dock = CType(row("FAnchor"), Int32) - 16
                End If
                ' The position is set after the anchor or dock, as with lines.
                .Top = row("FTop")
                .Left = row("FLeft")
                .Width = row("FWidth")
                .Height = row("FHeight")
                .DB_VisibleExpress = row("FVisibleExpress")
                .DB_Visible = row("FVisible")
                .Visible = .DB_Visible > 0
                ' A button that has a visibility expression starts hidden until that expression is
                ' evaluated.
                If row("FVisibleExpress") <> "" Then .Visible = False
                ' A protected button that would be enabled is disabled when FDoableUsers rejects
                ' the user. In that case FEnabledExpress is not loaded, so nothing can enable it
                ' later.
                If row("FProtect") AndAlso row("FEnabled") > 0 AndAlso Not ModFunctionLibs.EasyUser.CheckEnabled(row("FDoableUsers"), 0) Then
                    .DB_Enabled = 0
                Else
                    .DB_Enabled = row("FEnabled")
                    .DB_EnabledExpress = row("FEnabledExpress")
                End If
                ' Enabled follows DB_Enabled the same way Visible follows DB_Visible. Any positive
                ' value enables the button.
                .Enabled = .DB_Enabled > 0
                ' DB_StateCommandName, DB_Descript and DB_Tag are copied as stored and are not
                ' read again here.
                .DB_StateCommandName = row("FStateCommandName")
                .DB_Descript = row("FDescript")
                .DB_Tag = row("FTag")
                .TabIndex = row("FTabIndex")
            End With
            ' The button skin is applied only when a skin object exists, and before the click
            ' handler is attached.
            If Not ModFunctionLibs.EasyUser.Skin Is Nothing Then ModFunctionLibs.EasyUser.Skin.ButtonStyle.SetSkin(item)
            ' Every button click goes to the single dw.Button_Click handler.
            AddHandler item.Click, AddressOf dw.Button_Click
            If ParentName <> row("FParent") Then
                ParentName = row("FParent")
                If row("FParent") = "" Then
                    ControlsPage = dw.Page
                Else
                    ControlsPage = GetContainer(dw.Page, row("FParent"))
                End If
            End If
            ControlsPage.Controls.Add(item)
            ' Buttons are only in ControlsX, which is the collection Button(dw, Name) scans in
            ' load order.
            dw.ControlsX.Add(item)
        Next
        dt.Dispose()
        '=======================加载文本标签
        dt = CnnMain.GetDataTable("Select * from t_m_ctl_label Where FTemplateID='" & SafeTemplateID & "' Order by FParent")
        ' Labels come last, so they are the final entries in ControlsX.
        For Each row In dt.Rows
            ' Labels take text, font, colors, border, visibility and an optional URL, and no
            ' rights checks.
            Dim item As EasyLabel = New EasyLabel
            With item
                .Name = row("FName")
                .Top = row("FTop")
                .Left = row("FLeft")
                .Width = row("FWidth")
                .Height = row("FHeight")
                If CType(row("FAnchor"), Int32) < 16 Then
                    If dw.ScaleControlStyle = 1 Then .Anchor = CType(row("FAnchor"), Int32)
                Else
                    .Dock = CType(row("FAnchor"), Int32) - 16
                End If
                ' TextAlign is assigned from the stored number through late binding.
                .TextAlign = row("FTextAlign")
                ' Placeholders are filled from the current client, so "@@ClientName invoice" shows
                ' the client's name followed by " invoice".
                .Text = Replace(Replace(row("FText"), "@@ClientShortName", ModFunctionLibs.EasyUser.ClientShortName), "@@ClientName", ModFunctionLibs.EasyUser.ClientName)
                ' The font is parsed by the same shared FontConverter as the other controls.
                .Font = CType(FontConverter.ConvertFromString(row("FFont")), Font)
                .ForeColor = Color.FromArgb(row("FForeColor"))
                ' An FBackColor of -1 keeps the default background. Unlike the input fields, null
                ' is not handled here.
                If row("FBackColor") <> -1 Then .BackColor = Color.FromArgb(row("FBackColor"))
                ' Label visibility follows the template value alone, with no rights check.
                .DB_Visible = row("FVisible")
                .DB_VisibleExpress = row("FVisibleExpress")
                .Visible = .DB_Visible > 0
                .DB_Print = row("FPrint")

                .BorderStyle = row("FBorderStyle")

                ' The URL is stored on the label first, and the property is then tested to decide
                ' whether the label becomes clickable.
                .DB_NavigateUrl = row("FNavigateUrl")
                If .DB_NavigateUrl <> "" Then
                    .Cursor = Cursors.Hand
                    AddHandler item.Click, AddressOf NavigateUrl_Click
                End If
            End With
            If ParentName <> row("FParent") Then
                ParentName = row("FParent")
                If row("FParent") = "" Then
                    ControlsPage = dw.Page
                Else
                    ControlsPage = GetContainer(dw.Page, row("FParent"))
                End If
            End If
            ControlsPage.Controls.Add(item)
            ' Labels go into ControlsX after every other control type.
            dw.ControlsX.Add(item)
            ' Labels are looked up only by name.
            If item.Name <> "" Then dw.ControlsBaseByName.Add(item.Name, item)
        Next
        ' The label table is disposed, and the variable is cleared after it.
        dt.Dispose()


        ' Only the local reference is cleared here. The controls built above live on in dw and its
        ' containers.
        dt = Nothing
    End Sub
End Module
