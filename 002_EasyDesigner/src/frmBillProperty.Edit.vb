Imports Easy.Win
Imports Easy.Win.Input

Partial Public Class frmBillProperty
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The template's own settings (objs(0), the designer): "@" names are designer fields or
    ''' t_m_form columns (FormRow).
    ''' </summary>
    Private Const PageDefs As String = _
        "基本|代码|@TemplateID|ReadOnly|模板代码，在资源树中修改。" & vbLf & _
        "基本|名称|@TemplateName||模板名称。" & vbLf & _
        "基本|类别|@FClass|ReadOnly|0 单据，1 基础资料。" & vbLf & _
        "基本|说明|@FComment|Button:Text|" & vbLf & _
        "数据|更新表|@UpdateTableName|Table|表外项保存的数据表。" & vbLf & _
        "数据|编码格式|@FCodeFormat||单据编号的格式。" & vbLf & _
        "数据|修改方式|@FModification|LIST:0|1|数据保存的方式。" & vbLf & _
        "数据|多单据共表|@FMultiData|LIST:0|1|1 时按 FBillType 区分单据类型。" & vbLf & _
        "数据|固定过滤|@FFixedAttachFilter|Button:Text|" & vbLf & _
        "数据|临时过滤|@FTempAttachFilter|Button:Text|" & vbLf & _
        "数据|列表排序|@FListDefOrderBy||" & vbLf & _
        "数据|新建时编辑|@FActiveEditorBeginNew|LIST:是|否|" & vbLf & _
        "审核|禁用后可编辑|@FEditableAfterDisabled|LIST:是|否|" & vbLf & _
        "审核|一审后可编辑|@FEditableAfterCheck1|LIST:是|否|" & vbLf & _
        "审核|二审后可编辑|@FEditableAfterCheck2|LIST:是|否|" & vbLf & _
        "审核|三审后可编辑|@FEditableAfterCheck3|LIST:是|否|" & vbLf & _
        "审核|四审后可编辑|@FEditableAfterCheck4|LIST:是|否|" & vbLf & _
        "审核|审核级次|@FFinalCheckLevel||" & vbLf & _
        "审核|关闭审核级次|@FClosedChkLevel||" & vbLf & _
        "页面|页面宽度|@FPageWidth||设计页面的宽度。" & vbLf & _
        "页面|页面高度|@FPageHeight||设计页面的高度。" & vbLf & _
        "页面|窗口宽度|@FWidth||" & vbLf & _
        "页面|窗口高度|@FHeight||" & vbLf & _
        "页面|缩放方式|@FScaleControlStyle|LIST:0|1|1 时控件按锚定随窗口缩放。" & vbLf & _
        "页面|背景色|@BackColor|Button:Color|"

    ''' <summary>
    ''' The rows an object of the page shows; a row appears only when the object has the property.
    ''' </summary>
    Private Const ObjectDefs As String = _
        "布局|名称|Name||对象名称，须唯一。" & vbLf & _
        "布局|左|Left||" & vbLf & "布局|上|Top||" & vbLf & "布局|宽|Width||" & vbLf & "布局|高|Height||" & vbLf & _
        "布局|锚定|DB_Anchor|Anchor|运行时随窗口改变位置或大小的方式。" & vbLf & _
        "布局|Tab顺序|TabIndex||" & vbLf & _
        "外观|标题|Caption||" & vbLf & _
        "外观|标签|LabelText||" & vbLf & _
        "外观|显示标签|ShowLabel||" & vbLf & _
        "外观|标签对齐|LabelAlign||" & vbLf & _
        "外观|字体|Font||" & vbLf & _
        "外观|标签字体|LabelFont||" & vbLf & _
        "外观|前景色|ForeColor||" & vbLf & _
        "外观|标签颜色|LabelForeColor||" & vbLf & _
        "外观|背景色|BackColor||" & vbLf & _
        "外观|边框|BorderStyle||" & vbLf & _
        "外观|对齐|TextAlign||" & vbLf & _
        "外观|多行|MultiLine||" & vbLf & _
        "外观|格式|Format||" & vbLf & _
        "外观|输入掩码|EditMask||" & vbLf & _
        "外观|线型|LineStyle||" & vbLf & "外观|虚线|DashStyle||" & vbLf & "外观|线条颜色|BorderColor||" & vbLf & "外观|线宽|BorderWidth||" & vbLf & _
        "外观|样式|FlatStyle||" & vbLf & "外观|图文关系|TextImageRelation||" & vbLf & _
        "外观|图片显示|DB_SizeMode||" & vbLf & _
        "外观|图片|Image||" & vbLf & _
        "数据|字段|DB_FieldName|FieldName:0|绑定的数据字段。" & vbLf & _
        "数据|字段|FieldName|FieldName:0|绑定的数据字段。" & vbLf & _
        "数据|数据类型|DataType||" & vbLf & _
        "数据|数据类型|FieldType||" & vbLf & _
        "数据|关键字|DB_DBKey||" & vbLf & "数据|关键字|DBKey||" & vbLf & "数据|唯一|Unique||" & vbLf & _
        "数据|更新|DB_Update||是否保存到数据表。" & vbLf & "数据|更新|Update||是否保存到数据表。" & vbLf & _
        "数据|缺省值|DB_DefaultValue||" & vbLf & "数据|缺省值|DefaultValue||" & vbLf & _
        "数据|来源表|DB_SrcTable|Table|数据来源表。" & vbLf & _
        "数据|来源字段|DB_SrcField|SrcField:0|" & vbLf & _
        "数据|输入字段|TextField|ComboBoxColumnName|" & vbLf & _
        "数据|列表显示字段|DB_DisplayField|ComboBoxColumnAlias|" & vbLf & _
        "数据|关联字段|DB_RelationField|TemplateBaseField:0|取显示值时关联的表外项字段。" & vbLf & _
        "数据|激活字段|DB_SelActiveByField|TemplateBaseField:0|" & vbLf & _
        "数据|下拉数据源|DB_AttachFilter|Button:Text|SELECT语句、LIST:、QUERY:、BILL:、BASIC: 或过滤条件。" & vbLf & _
        "数据|临时过滤|DB_TempAttachFilter|Button:Text|" & vbLf & _
        "数据|下拉列|ColumnInfo|Button:Text|" & vbLf & _
        "数据|下拉列|DB_ColumnInfo|Button:Text|" & vbLf & _
        "数据|选项|RadioButtonInfo|Button-ReadOnly:RadioButtons|" & vbLf & _
        "数据|复选框文本|@CheckText|Button:Text|" & vbLf & _
        "数据|表达式|DB_Expression|Button:Text|local:本地表达式 sql:数据源表达式。" & vbLf & _
        "数据|表达式|Expression|Button:Text|local:本地表达式 sql:数据源表达式。" & vbLf & _
        "数据|校验语句|DB_ValidationString|Button:Text|" & vbLf & _
        "数据|校验提示|DB_ValidationMessage||" & vbLf & _
        "数据|必填|DB_MustInput||" & vbLf & "数据|必填|MustInput||" & vbLf & _
        "数据|必填条件|DB_MustInputExpress|Button:Text|" & vbLf & _
        "数据|可见|DB_Visible|LIST:0|1|0 不可见，1 可见。" & vbLf & _
        "数据|可见条件|DB_VisibleExpress|Button:Text|" & vbLf & _
        "数据|可编辑|DB_Editable||" & vbLf & "数据|可编辑|DB_AllowEditing||" & vbLf & _
        "数据|可编辑条件|DB_EditableExpress|Button:Text|" & vbLf & _
        "数据|复制|DB_IsCopy||" & vbLf & "数据|打印|DB_Print||" & vbLf & _
        "数据|描述|DB_Descript||" & vbLf & "数据|权限保护|DB_Protect||" & vbLf & _
        "数据|脚注1|Footer1||" & vbLf & "数据|脚注2|Footer2||" & vbLf & "数据|隐藏零|HideZero||" & vbLf & _
        "按钮|文本|@ButtonText|Button:Text|" & vbLf & _
        "按钮|命令|CommandName|ActionCmd|" & vbLf & _
        "按钮|启用条件|DB_EnabledExpress|Button:Text|" & vbLf & _
        "按钮|提示|DB_ToolTipText||" & vbLf & _
        "表格|更新表|UpdateTableName|Table|" & vbLf & _
        "表格|表格号|DB_GridID||" & vbLf & _
        "表格|可更新|AllowUpdate||" & vbLf & _
        "表格|更新方式|Modification||" & vbLf & _
        "表格|允许空|DB_AllowEmpty||" & vbLf & _
        "表格|自定义数据源|DB_SourceString|Button:Text|SELECT语句或 order by 子句。" & vbLf & _
        "表格|自定义过滤|DB_SourceFilter|Button:Text|" & vbLf & _
        "表格|显示行号|ShowRowNumber||" & vbLf & "表格|显示脚注|ShowFooter||" & vbLf & _
        "表格|关联字段|DB_RelField|TemplateBaseField:0|" & vbLf & _
        "容器|标题|@GroupText||" & vbLf & _
        "容器|页框|@TabPages|Button-ReadOnly:TabPages|" & vbLf & _
        "标签|文本|@LabelText|Button:Text|"

    ''' <summary>
    ''' Shows the properties of obj: the template settings for the designer itself, else the rows of
    ''' ObjectDefs that obj has.
    ''' </summary>
    Public Sub ReadProperty(ByVal obj As Object)
        ' With no object nothing is called, so the grid keeps whatever the previous call put in
        ' it.
        If obj Is Nothing Then Exit Sub
        ' The designer form is matched by reference. Its rows come from PageDefs and their values
        ' from GetPageValue. Every other object shares ObjectDefs and resolves its "@" rows per
        ' object.
        If obj Is DesignerForm Then
            ModDesign.FillPropertyGrid(PropGrid, obj, PageDefs, AddressOf GetPageValue)
        Else
            ' "@" rows the object does not stand for (GetSpecialValue gives Nothing) are left out.
            ' A grid's ColumnInfo is its column list in text form, written by the columns, not a value to edit.
            Dim Defs As String = IIf(TypeOf obj Is Easy.Win.EasyGrid, Replace(ObjectDefs, "数据|下拉列|ColumnInfo|Button:Text|" & vbLf, ""), ObjectDefs)
            ' The lambda captures obj, so the one-argument callback that FillPropertyGrid receives
            ' still answers "@" names for this particular object.
            ModDesign.FillPropertyGrid(PropGrid, obj, Defs, Function(Name As String) GetSpecialValue(obj, Name))
        End If
    End Sub

    ''' <summary>
    ''' Answers page rows by name without the "@" prefix. The six names in the Select come from
    ''' designer properties and the page. Any other name is read from FormRow when its table has
    ''' that column. A name with neither source gives the empty string.
    ''' </summary>
    Private Function GetPageValue(ByVal Name As String) As Object
        With DesignerForm
            Select Case Name
                Case "TemplateID" : Return .TemplateID
                Case "TemplateName" : Return .TemplateName
                Case "UpdateTableName" : Return .UpdateTableName
                Case "BackColor" : Return .Page.BackColor
                ' Page width and height are the page's AutoScrollMinSize, the same size
                ' SetPageValue writes back to.
                Case "FPageWidth" : Return .Page.AutoScrollMinSize.Width
                Case "FPageHeight" : Return .Page.AutoScrollMinSize.Height
            End Select
            ' The column check lets PageDefs list names that the loaded row's table lacks. Such
            ' rows then show as empty.
            If .FormRow IsNot Nothing AndAlso .FormRow.Table.Columns.Contains(Name) Then Return .FormRow(Name)
        End With
        Return ""
    End Function

    ''' <summary>
    ''' Values shown under another name than their property: the text of labels, buttons, check
    ''' boxes and group boxes, and a tab control's pages. Nothing when obj has none of them.
    ''' </summary>
    Private Function GetSpecialValue(ByVal obj As Object, ByVal Name As String) As Object
        ' A case returns Text only when the object's type matches. Nothing therefore means the
        ' object does not carry that "@" row: ReadProperty hides the row and PropGrid_AfterEdit
        ' skips the object.
        Select Case Name
            Case "LabelText" : If TypeOf obj Is EasyLabel Then Return obj.Text
            Case "ButtonText" : If TypeOf obj Is Easy.Win.Input.Button Then Return obj.Text
            Case "CheckText" : If TypeOf obj Is EasyCheckBox Then Return obj.Text
            Case "GroupText" : If TypeOf obj Is Easy.Win.Input.GroupBox Then Return obj.Text
            ' Appending "" turns a Nothing from GetTabPagesStr into the empty string. A tab
            ' control therefore never answers Nothing here and keeps its row.
            Case "TabPages" : If TypeOf obj Is System.Windows.Forms.TabControl Then Return ModDesign.GetTabPagesStr(obj) & ""
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Applies an edited value to the shown object (and the other selected objects of its type) as
    ''' one undo step.
    ''' </summary>
    Private Sub PropGrid_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles PropGrid.AfterEdit
        ' Negative rows and category node rows carry no property value.
        If e.Row < 0 OrElse PropGrid.Rows(e.Row).IsNode Then Exit Sub
        Dim Value As String = PropGrid.Item(e.Row, "PropValue") & ""
        ' The unchanged-value shortcut applies only when the sender is PropGrid. A call with any
        ' other sender applies the value even when it equals _BeforeEditValue.
        If Value = _BeforeEditValue AndAlso sender Is PropGrid Then Exit Sub
        Dim PropName As String = PropGrid.Item(e.Row, "PropName") & ""
        ' A ReadOnly row gets its text from before the edit back, and nothing is applied to any
        ' object.
        If PropGrid.Item(e.Row, "PropEnum") & "" = "ReadOnly" Then
            PropGrid.Item(e.Row, "PropValue") = _BeforeEditValue
            Exit Sub
        End If
        ' The edited object is the entry of objs at the combo's selected index.
        Dim Shown As Object = objs(Combo_Obj.SelectedIndex)
        ' For the designer, Mid(PropName, 2) drops the "@" (for example "@FPageWidth" becomes
        ' "FPageWidth"). The value goes straight to SetPageValue with no undo step.
        If Shown Is DesignerForm Then
            SetPageValue(Mid(PropName, 2), Value)
            DesignerForm.Edited = True
            Exit Sub
        End If
        ' The new name is compared case-insensitively with every control GetControls returns from
        ' the page, skipping the shown object. If "Save1" exists, typing "save1" for another
        ' control restores the old text and reports it. An empty name skips the check.
        If PropName = "Name" AndAlso Value <> "" AndAlso TypeOf Shown Is System.Windows.Forms.Control Then
            For Each o As Object In ModDesign.GetControls(DesignerForm.Page)
                If o IsNot Shown AndAlso LCase(o.Name & "") = LCase(Value) Then
                    PropGrid.Item(e.Row, "PropValue") = _BeforeEditValue
                    LblComment.Text = "[" & Value & "]已存在!"
                    Exit Sub
                End If
            Next
        End If
        ' The undo step is recorded from the targets as they are before the loop changes any of
        ' them.
        Dim Targets() As Object = ModDesign.PropertyTargets(DesignerForm.Page, Shown)
        ModDesign.AddUnDoProcess(DesignerForm, "EditProperty", ModDesign.GetProcessObjInfos(Targets))
        For Each o As Object In Targets
            ' "@" rows set Text only on targets for which GetSpecialValue reports that row. With a
            ' label and a button among the targets, "@LabelText" changes only the label.
            If Strings.Left(PropName, 1) = "@" Then
                If GetSpecialValue(o, Mid(PropName, 2)) IsNot Nothing Then o.Text = Value
            ElseIf Not ModDesign.SetPropertyFromText(o, PropName, Value) Then
                PropGrid.Item(e.Row, "PropValue") = _BeforeEditValue
                LblComment.Text = "无效的值：" & Value
                Exit Sub
            End If
            ' After each change, the Selector held in a control's Tag is bound to that control
            ' again.
            If TypeOf o Is System.Windows.Forms.Control AndAlso TypeOf o.Tag Is Selector Then o.Tag.BindingObject = o
        Next
        DesignerForm.Edited = True
        ' Only these property names refresh the object list through ReadObjectList. Other edits
        ' leave the list as it is.
        Select Case PropName
            Case "Name", "DB_FieldName", "FieldName", "LabelText", "@LabelText", "@ButtonText", "UpdateTableName", "CommandName", "Caption"
                ReadObjectList(Shown)
        End Select
    End Sub

    ''' <summary>
    ''' Takes a page row name without "@". Six names have their own case; all others go to the
    ''' FormRow column of that name.
    ''' </summary>
    Private Sub SetPageValue(ByVal Name As String, ByVal Value As String)
        With DesignerForm
            Select Case Name
                Case "TemplateName"
                    .TemplateName = Value
                    ' The window caption is rebuilt from TemplateID and the new name. ID "A1" with
                    ' name "Order" gives "单据-A1-Order".
                    .Text = "单据-" & .TemplateID & "-" & .TemplateName
                Case "UpdateTableName"
                    .UpdateTableName = Value
                Case "BackColor"
                    ' ParsePropText turns the text, as typed or as returned by the colour dialog,
                    ' into a Color.
                    .Page.BackColor = ModDesign.ParsePropText(Value, GetType(Color))
                Case "FPageWidth"
                    ' Val reads the leading number of the text, so "800px" gives 800 and text with
                    ' no number gives 0. Only the width changes; the height is kept.
                    .Page.AutoScrollMinSize = New Size(Val(Value), .Page.AutoScrollMinSize.Height)
                Case "FPageHeight"
                    .Page.AutoScrollMinSize = New Size(.Page.AutoScrollMinSize.Width, Val(Value))
                Case Else
                    If .FormRow IsNot Nothing AndAlso .FormRow.Table.Columns.Contains(Name) Then
                        Dim t As Type = .FormRow.Table.Columns(Name).DataType
                        ' A Boolean column becomes True for "是", "1" or "true" in any case. Any
                        ' other text, such as "否" or "0", gives False.
                        If t Is GetType(Boolean) Then
                            .FormRow(Name) = (Value = "是" OrElse Value = "1" OrElse LCase(Value) = "true")
                        ElseIf t Is GetType(String) Then
                            .FormRow(Name) = Value
                        Else
                            ' Other column types take Val of the text converted by ChangeType. "3"
                            ' gives 3 for an Int32 column, and text with no leading number gives
                            ' 0.
                            .FormRow(Name) = Convert.ChangeType(Val(Value), t)
                        End If
                    End If
            End Select
        End With
    End Sub

    ''' <summary>
    ''' The dialogs of the "Button:" rows: texts, fonts and colours, the option buttons of a radio
    ''' group, the pages of a tab control and pictures.
    ''' </summary>
    Private Sub PropGrid_CellButtonClick(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles PropGrid.CellButtonClick
        ' The grid's current row is used rather than the row carried in e.
        Dim Row As Integer = PropGrid.Row
        If Row < 0 Then Exit Sub
        Dim PropEnum As String = PropGrid.Item(Row, "PropEnum") & ""
        Dim Current As String = PropGrid.Item(Row, "PropValue") & ""
        Dim Shown As Object = objs(Combo_Obj.SelectedIndex)
        Dim NewValue As String = Nothing
        ' The dialog is chosen by the text after the first ":" of PropEnum, so "Button:Text" gives
        ' "Text" and "Button-ReadOnly:TabPages" gives "TabPages". With no ":" InStr gives 0 and
        ' the whole PropEnum is used.
        Select Case Mid(PropEnum, InStr(PropEnum, ":") + 1)
            Case "Text"
                Dim frm As New frmTextEditor(Current)
                ' Only OK takes the edited text. Cancel leaves NewValue as Nothing, so nothing is
                ' applied.
                If frm.ShowDialog(Me) = DialogResult.OK Then NewValue = frm.TextBox1.Text
                frm.Dispose()
            Case "Font", "Color"
                ' The chooser gets "Font" or "Color" and the current text. Its result goes through
                ' the shared apply step at the end of this method.
                NewValue = ModDesign.ChooseFontOrColor(Mid(PropEnum, InStr(PropEnum, ":") + 1), Current)
            Case "RadioButtons"
                Dim frm As New frmRadioButtonEdit
                frm.obj = Shown
                frm.ShowDialog(Me)
                ' Each dialog row becomes "Name:..;Text:..;Value:..", with rows joined by tabs.
                ' Two rows give "Name:r1;Text:Yes;Value:1", a tab, then "Name:r2;Text:No;Value:0".
                ' Only Text is trimmed.
                If frm.Changed Then
                    Dim Info As String = ""
                    For i As Integer = 0 To frm.Grid1.Rows.Count - 1
                        Info = Info & IIf(i > 0, vbTab, "") & "Name:" & frm.Grid1.Item(i, "Name") & ";Text:" & Trim(frm.Grid1.Item(i, "Text") & "") & ";Value:" & frm.Grid1.Item(i, "Value")
                    Next
                    Dim objs1() As Object = {Shown}
                    ' This undo step covers the shown object alone and is recorded before
                    ' RadioButtonInfo is assigned.
                    ModDesign.AddUnDoProcess(DesignerForm, "EditProperty", ModDesign.GetProcessObjInfos(objs1))
                    Shown.RadioButtonInfo = Info
                    DesignerForm.Edited = True
                    ' The cell shows the value read back from the object after the assignment.
                    PropGrid.Item(Row, "PropValue") = Shown.RadioButtonInfo
                End If
                frm.Dispose()
            Case "TabPages"
                Dim frm As New frmTabPagesEdit
                frm.obj = Shown
                ' The tab pages are changed by the dialog itself. On OK this only marks the
                ' template edited, refreshes the cell and rebuilds the object list.
                If frm.ShowDialog(Me) = DialogResult.OK Then
                    DesignerForm.Edited = True
                    PropGrid.Item(Row, "PropValue") = ModDesign.GetTabPagesStr(Shown) & ""
                    ReadObjectList(Shown)
                End If
                frm.Dispose()
            Case "Image"
                Using dlg As New OpenFileDialog
                    dlg.Filter = "图片文件|*.bmp;*.jpg;*.jpeg;*.gif;*.png|所有文件|*.*"
                    If dlg.ShowDialog(Me) = DialogResult.OK Then
                        ' Read and decoded before anything changes: a file that is no picture only
                        ' gives a message and leaves the element and the undo list as they were.
                        Dim b() As Byte, Img As Image
                        Try
                            b = IO.File.ReadAllBytes(dlg.FileName)
                            Img = Image.FromStream(New IO.MemoryStream(b))
                        Catch ex As Exception
                            MsgBox("读取图片" & dlg.FileName & "出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                            Exit Sub
                        End Try
                        ' The undo step is recorded only after the picture has decoded.
                        Dim objs1() As Object = {Shown}
                        ModDesign.AddUnDoProcess(DesignerForm, "EditProperty", ModDesign.GetProcessObjInfos(objs1))
                        ' An object that fails on StoreFileData has the error swallowed, and the
                        ' picture is still set through Image.
                        Try
                            Shown.StoreFileData = b
                        Catch ex As Exception
                        End Try
                        Shown.Image = Img
                        DesignerForm.Edited = True
                        ' The cell shows a fixed placeholder instead of the picture data.
                        PropGrid.Item(Row, "PropValue") = "(图像)"
                    End If
                End Using
        End Select
        ' Results of the Text, Font and Color cases apply only when they differ from the cell.
        ' _BeforeEditValue is set to the old text so that PropGrid_AfterEdit can restore it on a
        ' failure. PropGrid_AfterEdit then runs as if the user had typed NewValue.
        If NewValue IsNot Nothing AndAlso NewValue <> Current Then
            _BeforeEditValue = Current
            PropGrid.Item(Row, "PropValue") = NewValue
            PropGrid_AfterEdit(PropGrid, New C1.Win.C1FlexGrid.RowColEventArgs(Row, PropGrid.Cols("PropValue").Index))
        End If
    End Sub

    ''' <summary>
    ''' Clears the picture of the shown object only, as one undo step. A failing StoreFileData reset
    ''' is ignored as in the Image case, then ReadProperty refills every row.
    ''' </summary>
    Private Sub cmdClearImage_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdClearImage.Click
        Dim Shown As Object = objs(Combo_Obj.SelectedIndex)
        Dim objs1() As Object = {Shown}
        ModDesign.AddUnDoProcess(DesignerForm, "EditProperty", ModDesign.GetProcessObjInfos(objs1))
        Try
            Shown.StoreFileData = Nothing
        Catch ex As Exception
        End Try
        Shown.Image = Nothing
        DesignerForm.Edited = True
        ReadProperty(Shown)
    End Sub

    ''' <summary>
    ''' The anchor chosen in the drop-down goes to every selected object (DB_Anchor; 16 and up dock
    ''' the object).
    ''' </summary>
    Private Sub C1DropDownControl1_DropDownClosed(ByVal sender As Object, ByVal e As C1.Win.C1Input.DropDownClosedEventArgs) Handles C1DropDownControl1.DropDownClosed
        ' GetValue returns False when the drop-down closed without a choice, and then nothing
        ' changes.
        With CType(C1DropDownControl1.DropDownForm, BillDropDownFormAnchor)
            If Not .GetValue Then Exit Sub
            ' The targets are every selected object from GetSelObjs, not the PropertyTargets list
            ' used by PropGrid_AfterEdit.
            Dim Targets() As Object = ModDesign.GetSelObjs(DesignerForm.Page)
            ModDesign.AddUnDoProcess(DesignerForm, "EditProperty", ModDesign.GetProcessObjInfos(Targets))
            For Each o As Object In Targets
                ' Each object's errors are ignored, so an object without DB_Anchor or Dock does
                ' not stop the rest.
                Try
                    o.DB_Anchor = .AnchorValue
                    ' Values below 16 clear docking. From 16 up, the Dock value is AnchorValue -
                    ' 16, so 17 gives 1, which is DockStyle.Top.
                    If .AnchorValue < 16 Then
                        o.Dock = DockStyle.None
                    Else
                        o.Dock = .AnchorValue - 16
                    End If
                    If TypeOf o.Tag Is Selector Then o.Tag.BindingObject = o
                Catch ex As Exception
                End Try
            Next
            ' The current row's cell shows the numeric anchor value.
            PropGrid.Item(PropGrid.Row, "PropValue") = .AnchorValue
            DesignerForm.Edited = True
        End With
    End Sub

    ''' <summary>
    ''' The command names a button of the template may run: the template's own commands
    ''' (t_m_Command) and the standard bill commands.
    ''' </summary>
    Private Function GetCmdComboList(ByVal Form As frmBillDesigner) As String
        ' The eight standard commands come first, and the template's own commands are appended
        ' after them.
        Dim List As String = "|cmdNew|cmdEdit|cmdSave|cmdDelete|cmdPrint|cmdPreview|cmdRefresh|cmdClose"
        ' Any failure while reading t_m_Command returns the standard list plus any names added
        ' before the error.
        Try
            ' The template's ID is passed as the query parameter @p0.
            For Each dr As DataRow In ModDesign.GetTable(Cnn, "Select FCommandName from t_m_Command Where FTemplateID=@p0", Form.TemplateID).Rows
                ' Searching List & "|" for "|name|" matches whole entries only. A table row
                ' "cmdSave" is skipped as a duplicate, while "cmdSaveAll" is added.
                If InStr(List & "|", "|" & dr("FCommandName") & "|") = 0 Then List = List & "|" & dr("FCommandName")
            Next
        Catch ex As Exception
        End Try
        Return List
    End Function

End Class
