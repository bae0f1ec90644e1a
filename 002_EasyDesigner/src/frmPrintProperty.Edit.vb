Partial Public Class frmPrintProperty
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each entry is separated by vbLf, and each entry's fields are separated by "|": group,
    ''' caption, property name, an edit flag and a note. The flag field uses the ReadOnly, Button:,
    ''' Button-ReadOnly: and LIST: forms that the grid's edit and double-click handlers test.
    ''' </summary>
    Private Const PageDefs As String = _
        "页面|模板代码|FormatID|ReadOnly|模板代码，在资源树中修改。" & vbLf & _
        "页面|模板名称|FormatName||" & vbLf & _
        "页面|纸张|PageName|Button-ReadOnly:PageSet|纸张大小、方向、页数和页边距。" & vbLf & _
        "页面|宽度(毫米)|PageWidth|ReadOnly|" & vbLf & _
        "页面|高度(毫米)|PageHeight|ReadOnly|" & vbLf & _
        "页面|方向|PageDirection|ReadOnly|" & vbLf & _
        "页面|页数|PageCount|ReadOnly|" & vbLf & _
        "页边距|左|MarginLeft|ReadOnly|" & vbLf & _
        "页边距|右|MarginRight|ReadOnly|" & vbLf & _
        "页边距|上|MarginTop|ReadOnly|" & vbLf & _
        "页边距|下|MarginBottom|ReadOnly|"

    Private Const ObjectDefs As String = _
        "布局|名称|Name||" & vbLf & _
        "布局|左|Left||" & vbLf & "布局|上|Top||" & vbLf & "布局|宽|Width||" & vbLf & "布局|高|Height||" & vbLf & _
        "外观|文本|@Text|Button:Text|" & vbLf & _
        "外观|标题|Caption||" & vbLf & _
        "外观|标签|LabelText||" & vbLf & _
        "外观|显示标签|ShowLabel||" & vbLf & _
        "外观|字体|Font||" & vbLf & _
        "外观|标签字体|LabelFont||" & vbLf & _
        "外观|前景色|ForeColor||" & vbLf & _
        "外观|标签颜色|LabelForeColor||" & vbLf & _
        "外观|背景色|BackColor||" & vbLf & _
        "外观|边框|BorderStyle||" & vbLf & _
        "外观|对齐|TextAlign||" & vbLf & _
        "外观|多行|MultiLine||" & vbLf & _
        "外观|格式|Format||" & vbLf & _
        "外观|线型|LineStyle||" & vbLf & "外观|虚线|DashStyle||" & vbLf & "外观|线条颜色|BorderColor||" & vbLf & "外观|线宽|BorderWidth||" & vbLf & _
        "外观|图片显示|SizeMode||" & vbLf & _
        "外观|图片|Image||" & vbLf & _
        "数据|字段|DB_FieldName||" & vbLf & _
        "数据|字段|FieldName||" & vbLf & _
        "数据|数据类型|DataType||" & vbLf & "数据|数据类型|FieldType||" & vbLf & _
        "数据|表达式|DB_Expression|Button:ExpressionBuilder|字段值的表达式。" & vbLf & _
        "数据|表达式|Expression|Button:ExpressionBuilder|" & vbLf & _
        "数据|选项|RadioButtonInfo|Button-ReadOnly:EasyRadioButtons|" & vbLf & _
        "数据|表名|UpdateTableName||" & vbLf & _
        "数据|数据源|SourceString|Button:Text|" & vbLf & _
        "数据|表格号|DB_GridID||" & vbLf & _
        "数据|脚注1|Footer1||" & vbLf & "数据|脚注2|Footer2||" & vbLf & "数据|隐藏零|HideZero||" & vbLf & _
        "打印|可见|DB_Visible|LIST:0|1|" & vbLf & _
        "打印|可见条件|DB_VisibleExpress|Button:VisibleExpressionBuilder|" & vbLf & _
        "打印|打印|DB_Print||"

    ''' <summary>
    ''' The designer form itself is shown with the page rows, and any other object with the element
    ''' rows. For the element rows, the callback returns obj.Text only for EasyLabel and
    ''' EasyCheckBox and Nothing otherwise, and it ignores its Name argument.
    ''' </summary>
    Public Sub ReadProperty(ByVal obj As Object)
        If obj Is Nothing Then Exit Sub
        If obj Is DesignerForm Then
            ModDesign.FillPropertyGrid(PropGrid, obj, PageDefs)
        Else
            ModDesign.FillPropertyGrid(PropGrid, obj, ObjectDefs, Function(Name As String) If(TypeOf obj Is Easy.Win.Input.EasyLabel OrElse TypeOf obj Is Easy.Win.Input.EasyCheckBox, obj.Text, Nothing))
        End If
    End Sub

    Private Sub PropGrid_EnterCell(ByVal sender As Object, ByVal e As System.EventArgs) Handles PropGrid.EnterCell
        ' LblComment is the same label that AfterEdit later uses for the invalid-value message.
        ModDesign.PropertyEnterCell(PropGrid, LblComment)
    End Sub

    ''' <summary>
    ''' An unchanged value is skipped only when sender is PropGrid, so a call with another sender
    ''' goes on even with the same value. The double-click list cycling and SetPropertyToPropGrid
    ''' also end here, with _BeforeEditValue holding the old value.
    ''' </summary>
    Private Sub PropGrid_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles PropGrid.AfterEdit
        If e.Row < 0 OrElse PropGrid.Rows(e.Row).IsNode Then Exit Sub
        ' Appending "" turns an empty (Nothing) cell into an empty string, so the comparisons
        ' below never see Nothing.
        Dim Value As String = PropGrid.Item(e.Row, "PropValue") & ""
        Dim PropName As String = PropGrid.Item(e.Row, "PropName") & ""
        If Value = _BeforeEditValue AndAlso sender Is PropGrid Then Exit Sub
        If PropGrid.Item(e.Row, "PropEnum") & "" = "ReadOnly" Then
            PropGrid.Item(e.Row, "PropValue") = _BeforeEditValue
            Exit Sub
        End If
        ' The edited object is the one picked in Combo_Obj, looked up in objs by the same index.
        Dim Shown As Object = objs(Combo_Obj.SelectedIndex)
        ' Page edits skip the undo record and the object-list refresh, but they apply the new page
        ' size at once.
        If Shown Is DesignerForm Then
            ModDesign.SetPropertyFromText(DesignerForm, PropName, Value)
            DesignerForm.ApplyPageSize()
            DesignerForm.Edited = True
            Exit Sub
        End If
        ' The undo entry is recorded once for all targets, before any of them changes. The loop
        ' stops at the first value a target refuses: earlier targets keep the new value, the cell
        ' gets the old one back, and Edited is not set.
        Dim Targets() As Object = ModDesign.PropertyTargets(DesignerForm.Page, Shown)
        ModDesign.AddUnDoProcess(DesignerForm, "EditProperty", ModDesign.GetProcessObjInfos(Targets))
        For Each o As Object In Targets
            If PropName = "@Text" Then
                o.Text = Value
            ElseIf Not ModDesign.SetPropertyFromText(o, PropName, Value) Then
                PropGrid.Item(e.Row, "PropValue") = _BeforeEditValue
                LblComment.Text = "无效的值：" & Value
                Exit Sub
            End If
            ' After the change, the Selector in the control's Tag is pointed at the control again.
            If TypeOf o Is System.Windows.Forms.Control AndAlso TypeOf o.Tag Is Selector Then o.Tag.BindingObject = o
        Next
        DesignerForm.Edited = True
        ' Only changes to these properties rebuild the object list, with the shown object passed
        ' in.
        Select Case PropName
            Case "Name", "DB_FieldName", "FieldName", "LabelText", "@Text", "UpdateTableName"
                ReadObjectList(Shown)
        End Select
    End Sub

End Class
