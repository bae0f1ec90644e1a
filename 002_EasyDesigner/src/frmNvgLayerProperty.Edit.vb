Imports Easy.Win.Input

Partial Public Class frmNvgLayerProperty
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The layer's own settings (objs(0), the designer).
    ''' </summary>
    Private Const PageDefs As String = _
        "层|代码|@LayerID|ReadOnly|导航层代码，在资源树中修改。" & vbLf & _
        "层|名称|@LayerName||导航层名称。" & vbLf & _
        "层|激活节点|@ActiveNodeID|Button-ReadOnly:ActiveNode|主菜单中显示本层的节点。" & vbLf & _
        "层|背景色|@BackColor|ReadOnly|"

    ''' <summary>
    ''' The rows an object of the layer shows; a row appears only when the object has the property.
    ''' The PropEnum after "Button:" names the dialog PropGrid_CellButtonClick opens.
    ''' </summary>
    Private Const ObjectDefs As String = _
        "布局|名称|Name||对象名称。" & vbLf & _
        "布局|左|Left||" & vbLf & "布局|上|Top||" & vbLf & "布局|宽|Width||" & vbLf & "布局|高|Height||" & vbLf & _
        "布局|锚定|DB_Anchor|Anchor|随窗口改变位置或大小的方式。" & vbLf & _
        "命令|命令|@ActiveCommandID|Button-ReadOnly:ActiveCommandID|单击时执行的命令。" & vbLf & _
        "命令|标签|UserText|Button:Text|为空时显示命令的名称。" & vbLf & _
        "命令|显示标签|ShowLabel||" & vbLf & _
        "命令|激活效果|ActiveStyle||" & vbLf & _
        "外观|文本|@Text|Button:Text|" & vbLf & _
        "外观|字体|Font|Button:Font|" & vbLf & _
        "外观|激活字体|ActiveFont|Button:ActiveFont|" & vbLf & _
        "外观|前景色|ForeColor|Button:Color|" & vbLf & _
        "外观|激活前景色|ActiveForeColor|Button:ActiveColor|" & vbLf & _
        "外观|背景色|@BackColor|Button:BackColor|" & vbLf & _
        "外观|激活背景色|ActiveBackColor|Button:ActiveBackColor|" & vbLf & _
        "外观|文本对齐|TextAlign||" & vbLf & _
        "外观|图片对齐|ImageAlign||" & vbLf & _
        "外观|边框|BorderStyle||" & vbLf & _
        "外观|图片显示|SizeMode||" & vbLf & _
        "外观|图片|Image|Button-ReadOnly:Image|右键可清除图像。" & vbLf & _
        "外观|激活图片|@ActiveImage|Button-ReadOnly:ActiveImage|右键可清除图像。" & vbLf & _
        "外观|线型|LineStyle||" & vbLf & "外观|虚线|DashStyle||" & vbLf & _
        "外观|线条颜色|BorderColor|Button:Color|" & vbLf & "外观|线宽|BorderWidth||" & vbLf & _
        "容器|页框|@TabPages|Button-ReadOnly:TabPages|" & vbLf & _
        "容器|分割位置|SplitterDistance||" & vbLf & "容器|方向|Orientation||" & vbLf & "容器|固定面板|FixedPanel||" & vbLf & _
        "数据|链接|DB_NavigateUrl||" & vbLf & _
        "数据|刷新间隔|RefreshInterval||" & vbLf & _
        "数据|标记|DB_Tag||"

    ''' <summary>
    ''' Shows the properties of obj: the layer settings for the designer itself, else the rows of
    ''' ObjectDefs that obj has.
    ''' </summary>
    Public Sub ReadProperty(ByVal obj As Object)
        ' A missing object leaves the grid showing whatever it held before.
        If obj Is Nothing Then Exit Sub
        If obj Is DesignerForm Then
            ' The designer itself shows the layer rows of PageDefs, with GetPageValue passed to
            ' FillPropertyGrid as the source of their values.
            ModDesign.FillPropertyGrid(PropGrid, obj, PageDefs, AddressOf GetPageValue)
        Else
            ' The lambda captures obj, so GetSpecialValue can check the type of the object being
            ' shown.
            ModDesign.FillPropertyGrid(PropGrid, obj, ObjectDefs, Function(Name As String) GetSpecialValue(obj, Name))
        End If
    End Sub

    ''' <summary>
    ''' Gives the designer's own layer values by name, and Nothing for any other name.
    ''' </summary>
    Private Function GetPageValue(ByVal Name As String) As Object
        With DesignerForm
            Select Case Name
                Case "LayerID" : Return .LayerID
                Case "LayerName" : Return .LayerName
                ' Appending "" turns a missing node id into an empty string before the lookup, and
                ' does the same to the name that comes back.
                Case "ActiveNodeID" : Return GetActiveNodeName(.ActiveNodeID & "") & ""
                Case "BackColor" : Return .Page.BackColor
            End Select
        End With
        Return Nothing
    End Function

    ''' <summary>
    ''' Values shown under another name than their property; Nothing when obj has none of them.
    ''' </summary>
    Private Function GetSpecialValue(ByVal obj As Object, ByVal Name As String) As Object
        ' Each case returns only when obj is of the listed type; otherwise control falls through
        ' to the Nothing at the end.
        Select Case Name
            Case "ActiveCommandID" : If TypeOf obj Is MenuCommandAction Then Return obj.ActiveCommandText & ""
            Case "ActiveImage"
                ' An asterisk marks stored data for the active image: it shows "激活图像*" when
                ' ActiveStoreFileData is set, and "激活图像" when it is not.
                If TypeOf obj Is MenuCommandAction Then Return IIf(obj.ActiveStoreFileData Is Nothing, "激活图像", "激活图像*")
            Case "Text" : If TypeOf obj Is EasyLabel Then Return obj.Text
            Case "BackColor" : If TypeOf obj Is MenuCommandAction OrElse TypeOf obj Is EasyLabel Then Return obj.BackColor
            ' A tab control with three pages shows "页框（3）".
            Case "TabPages" : If TypeOf obj Is System.Windows.Forms.TabControl Then Return "页框（" & obj.TabPages.Count & "）"
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Applies a typed value to the shown object (and the other selected objects of its type) as
    ''' one undo step; the layer name goes to the designer.
    ''' </summary>
    Private Sub PropGrid_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles PropGrid.AfterEdit
        ' Category node rows and negative rows carry no value to apply.
        If e.Row < 0 OrElse PropGrid.Rows(e.Row).IsNode Then Exit Sub
        Dim Value As String = PropGrid.Item(e.Row, "PropValue") & ""
        ' An edit that leaves the value equal to the one saved in BeforeEdit is skipped when it
        ' comes from the grid.
        If Value = _BeforeEditValue AndAlso sender Is PropGrid Then Exit Sub
        Dim PropName As String = PropGrid.Item(e.Row, "PropName") & ""
        ' ReadOnly rows are put back to the saved value rather than applied.
        If PropGrid.Item(e.Row, "PropEnum") & "" = "ReadOnly" Then
            PropGrid.Item(e.Row, "PropValue") = _BeforeEditValue
            Exit Sub
        End If
        ' The combo index picks the shown object from objs, so the combo and objs must stay in
        ' step.
        Dim Shown As Object = objs(Combo_Obj.SelectedIndex)
        ' On the designer only the layer name is applied. For example, LayerID "N1" and value
        ' "Main" give the title "图形导航层-N1-Main"; any other layer row exits with no change.
        If Shown Is DesignerForm Then
            If PropName = "@LayerName" Then
                DesignerForm.LayerName = Value
                DesignerForm.Text = "图形导航层-" & DesignerForm.LayerID & "-" & Value
                DesignerForm.Edited = True
            End If
            Exit Sub
        End If
        Dim Targets() As Object = ModDesign.PropertyTargets(DesignerForm.Page, Shown)
        ' The undo step is recorded for every target before the loop changes any of them.
        ModDesign.AddUnDoProcess(DesignerForm, "EditProperty", ModDesign.GetProcessObjInfos(Targets))
        For Each o As Object In Targets
            ' @Text is set directly. Other names go through SetPropertyFromText, whose False
            ' result marks a value it could not apply.
            If PropName = "@Text" Then
                o.Text = Value
            ElseIf Not ModDesign.SetPropertyFromText(o, PropName, Value) Then
                ' A rejected value restores the cell, shows the text in the comment label and ends
                ' the loop. Targets handled earlier keep the new value, and Edited is not set.
                PropGrid.Item(e.Row, "PropValue") = _BeforeEditValue
                LblComment.Text = "无效的值：" & Value
                Exit Sub
            End If
            ' Controls tagged with a Selector have its BindingObject pointed back at the control
            ' after each change.
            If TypeOf o Is System.Windows.Forms.Control AndAlso TypeOf o.Tag Is Selector Then o.Tag.BindingObject = o
        Next
        DesignerForm.Edited = True
        Select Case PropName
            ' These properties change the captions in the object combo, so the list is rebuilt
            ' around the shown object.
            Case "Name", "UserText", "@Text"
                ReadObjectList(Shown)
        End Select
    End Sub

End Class
