Imports System.Drawing
Imports System.Reflection

''' <summary>
''' The property windows of the designers (frmBillProperty, frmPrintProperty,
''' frmNvgLayerProperty) list an object's properties in a grid with the columns group, PropText,
''' PropName, PropValue, PropEnum and PropDesc. A list of rows is given as lines
''' "group|caption|property|PropEnum|description"; a row is shown only when the object has the
''' property. PropEnum says how the value is edited ("LIST:a|b" a choice, "Button:Kind" a dialog,
''' "ReadOnly" not at all); when it is empty it follows the property's type.
''' </summary>
Partial Module ModDesign

    ''' <summary>
    ''' Fills Grid with the rows of Defs that Obj has; Getter reads a value when given (for values
    ''' that are not properties of Obj), else the property is read. Keeps the scroll position and
    ''' the selected property.
    ''' </summary>
    Public Sub FillPropertyGrid(ByVal Grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal Obj As Object, ByVal Defs As String, Optional ByVal Getter As Func(Of String, Object) = Nothing)
        Dim SelPropName As String = ""
        If Grid.Row >= 0 AndAlso Grid.Row < Grid.Rows.Count Then SelPropName = Grid.Item(Grid.Row, "PropName") & ""
        Dim TopRow As Integer = Grid.TopRow
        Grid.Redraw = False
        Grid.Rows.Count = 0
        If Obj IsNot Nothing Then
            For Each Line As String In Split(Defs, vbLf)
                Dim p() As String = Split(Trim(Line), "|")
                If p.Length < 3 Then Continue For
                Dim Group As String = p(0), Caption As String = p(1), Prop As String = p(2)
                Dim PropEnum As String = IIf(p.Length > 3, p(3), ""), Desc As String = IIf(p.Length > 4, p(4), "")
                Dim Found As Boolean, Value As Object, PropType As Type = Nothing
                If Getter IsNot Nothing AndAlso Strings.Left(Prop, 1) = "@" Then
                    Value = Getter(Mid(Prop, 2))
                    If Value Is Nothing Then Continue For
                Else
                    Value = GetPropertyValue(Obj, Prop, Found)
                    If Not Found Then Continue For
                    ' Only plain values are edited in a cell, not objects such as a grid's columns.
                    If Value IsNot Nothing AndAlso Not IsCellValue(Value) Then Continue For
                    PropType = PropertyTypeOf(Obj, Prop)
                End If
                If PropEnum = "" AndAlso PropType IsNot Nothing Then PropEnum = EnumForType(PropType)
                ' The value is set apart: it may hold tabs (a combo's 下拉列), which AddItem takes as cell breaks.
                Grid.AddItem(Group & vbTab & Caption & vbTab & Prop & vbTab & vbTab & PropEnum & vbTab & Desc).Item("PropValue") = PropValueText(Value)
            Next
            If Grid.Rows.Count > 0 Then
                Grid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Clear)
                Grid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.None, 0, 0, 0, "{0}")
            End If
        End If
        If TopRow >= 0 AndAlso TopRow < Grid.Rows.Count Then Grid.TopRow = TopRow
        If SelPropName <> "" Then
            Dim r As Integer = Grid.FindRow(SelPropName, 0, Grid.Cols("PropName").Index, True, True, False)
            If r >= 0 Then Grid.Row = r
        End If
        Grid.Redraw = True
    End Sub

    Private Function IsCellValue(ByVal Value As Object) As Boolean
        Dim t As Type = Value.GetType
        Return t.IsPrimitive OrElse t.IsEnum OrElse TypeOf Value Is String OrElse TypeOf Value Is Decimal OrElse TypeOf Value Is Date OrElse _
            TypeOf Value Is Color OrElse TypeOf Value Is Font OrElse TypeOf Value Is Image OrElse TypeOf Value Is Byte()
    End Function

    Public Function PropertyTypeOf(ByVal Obj As Object, ByVal PropPath As String) As Type
        Dim Parts() As String = Split(PropPath, ".")
        For i As Integer = 0 To Parts.Length - 2
            Obj = CallByName(Obj, Parts(i), CallType.Get)
            If Obj Is Nothing Then Return Nothing
        Next
        Dim m As MemberInfo = FindMember(Obj, Parts(Parts.Length - 1))
        If TypeOf m Is PropertyInfo Then Return CType(m, PropertyInfo).PropertyType
        If TypeOf m Is FieldInfo Then Return CType(m, FieldInfo).FieldType
        Return Nothing
    End Function

    Private Function EnumForType(ByVal t As Type) As String
        If t Is GetType(Boolean) Then Return "LIST:是|否"
        If t.IsEnum Then Return "LIST:" & Join([Enum].GetNames(t), "|")
        If t Is GetType(Font) Then Return "Button:Font"
        If t Is GetType(Color) Then Return "Button:Color"
        If t Is GetType(Image) Then Return "Button-ReadOnly:Image"
        Return ""
    End Function

    ''' <summary>
    ''' A value as the text the property grid shows.
    ''' </summary>
    Public Function PropValueText(ByVal Value As Object) As String
        If Value Is Nothing OrElse IsDBNull(Value) Then Return ""
        If TypeOf Value Is Boolean Then Return IIf(Value, "是", "否")
        If TypeOf Value Is [Enum] Then Return Value.ToString
        If TypeOf Value Is Font Then Return FontConv.ConvertToString(Value)
        If TypeOf Value Is Color Then Return ColorText(Value)
        If TypeOf Value Is Image Then Return "(图像)"
        If TypeOf Value Is Byte() Then Return "(数据)"
        Return CStr(Value)
    End Function

    Public Function ColorText(ByVal c As Color) As String
        If c.IsEmpty Then Return ""
        If c.IsNamedColor Then Return c.Name
        Return c.R & "," & c.G & "," & c.B & IIf(c.A < 255, "," & c.A, "")
    End Function

    ''' <summary>
    ''' The text of the property grid as a value of the given type.
    ''' </summary>
    Public Function ParsePropText(ByVal Text As String, ByVal t As Type) As Object
        If t Is Nothing OrElse t Is GetType(String) OrElse t Is GetType(Object) Then Return Text
        If t Is GetType(Boolean) Then Return Text = "是" OrElse LCase(Text) = "true" OrElse Text = "1"
        If t.IsEnum Then
            If IsNumeric(Text) Then Return [Enum].ToObject(t, CInt(Text))
            Return [Enum].Parse(t, Text, True)
        End If
        If t Is GetType(Font) Then Return FontConv.ConvertFromString(Text)
        If t Is GetType(Color) Then
            If Trim(Text) = "" Then Return Color.Empty
            Dim p() As String = Split(Text, ",")
            If p.Length >= 3 AndAlso IsNumeric(p(0)) Then
                Return Color.FromArgb(IIf(p.Length > 3, Val(p(3)), 255), Val(p(0)), Val(p(1)), Val(p(2)))
            End If
            Return Color.FromName(Text)
        End If
        Return Convert.ChangeType(Val(Text), t)
    End Function

    ''' <summary>
    ''' Sets property Prop of Obj from the grid's text; returns False when the text does not fit.
    ''' </summary>
    Public Function SetPropertyFromText(ByVal Obj As Object, ByVal Prop As String, ByVal Text As String) As Boolean
        Try
            Dim t As Type = PropertyTypeOf(Obj, Prop)
            SetPropertyValue(Obj, Prop, ParsePropText(Text, t))
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The objects an edit in the property window applies to: the selected objects of the same type
    ''' as the one shown, or just that one (a grid column, the page).
    ''' </summary>
    Public Function PropertyTargets(ByVal Page As Object, ByVal Shown As Object) As Object()
        If Shown Is Nothing OrElse Not TypeOf Shown Is System.Windows.Forms.Control OrElse Shown.Tag Is Nothing Then Return New Object() {Shown}
        Dim l As New List(Of Object)
        For Each o As Object In GetSelObjs(Page)
            If o.GetType Is Shown.GetType Then l.Add(o)
        Next
        If Not l.Contains(Shown) Then l.Add(Shown)
        Return l.ToArray
    End Function

    ''' <summary>
    ''' Lets the user pick a font or colour for a "Button:Font" or "Button:Color" row; returns the
    ''' new text, or Nothing when the dialog was cancelled.
    ''' </summary>
    Public Function ChooseFontOrColor(ByVal Kind As String, ByVal Current As String) As String
        Select Case Kind
            Case "Font"
                Using dlg As New System.Windows.Forms.FontDialog
                    Try
                        If Current <> "" Then dlg.Font = FontConv.ConvertFromString(Current)
                    Catch ex As Exception
                    End Try
                    If dlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then Return FontConv.ConvertToString(dlg.Font)
                End Using
            Case "Color"
                Using dlg As New System.Windows.Forms.ColorDialog
                    Try
                        If Current <> "" Then dlg.Color = ParsePropText(Current, GetType(Color))
                    Catch ex As Exception
                    End Try
                    If dlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then Return ColorText(dlg.Color)
                End Using
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Shows the description of the current row and sets how its value cell is edited: a list
    ''' ("LIST:"), a dialog button ("Button:" keeps the text editable, "Button-ReadOnly:" does not),
    ''' or plain text.
    ''' </summary>
    Public Sub PropertyEnterCell(ByVal Grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal Comment As System.Windows.Forms.Label)
        If Grid.Row < 0 OrElse Grid.Row >= Grid.Rows.Count Then Exit Sub
        If Grid.Rows(Grid.Row).IsNode Then Exit Sub
        Dim Desc As String = Grid.Item(Grid.Row, "PropDesc") & ""
        If Comment IsNot Nothing Then Comment.Text = IIf(Trim(Desc) = "", Grid.Item(Grid.Row, "PropText") & "。", Desc)
        Dim PropEnum As String = Grid.Item(Grid.Row, "PropEnum") & ""
        Dim Col As C1.Win.C1FlexGrid.Column = Grid.Cols("PropValue")
        Select Case True
            Case Strings.Left(PropEnum, 5) = "LIST:"
                Col.ComboList = Mid(PropEnum, 6)
            Case Strings.Left(PropEnum, 7) = "Button:"
                Col.ComboList = "|..."
            Case Strings.Left(PropEnum, 16) = "Button-ReadOnly:"
                Col.ComboList = "..."
            Case Else
                Col.ComboList = ""
        End Select
    End Sub

End Module
