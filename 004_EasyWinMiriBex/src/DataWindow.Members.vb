Imports System.ComponentModel
Imports System.IO
Imports Easy.Win.Input
Imports C1.Win.C1Command

''' <summary>
''' The DataWindow's properties (the template it shows, its keys, filters and mode), the raising of
''' its events for the modules that do the work (ModDW, ModFunctionLibs), record navigation, the
''' lists of its combo boxes and the handlers its loaded controls are wired to (ModDW.LoadTemplate).
''' </summary>
Partial Public Class DataWindow
    Inherits System.Windows.Forms.UserControl

#Region "属性"
    <Browsable(False)> Public ReadOnly Property TemplateID() As String
        Get
            Return m_TemplateID
        End Get
    End Property

    <Browsable(False)> Public ReadOnly Property TemplateName() As String
        Get
            Return m_TemplateName
        End Get
    End Property

    ''' <summary>
    ''' The table the record is saved to (the template's main table).
    ''' </summary>
    <Browsable(False)> Public ReadOnly Property UpdateTableName() As String
        Get
            Return m_UpdateTableName
        End Get
    End Property

    ''' <summary>
    ''' The template's query of the record, without a Where clause.
    ''' </summary>
    <Browsable(False)> Public ReadOnly Property SourceString() As String
        Get
            Return m_SourceString
        End Get
    End Property

    ''' <summary>
    ''' The key value of the record shown; 0 when none is.
    ''' </summary>
    <Browsable(False)> Public ReadOnly Property CurDataID() As Object
        Get
            Return m_CurDataID
        End Get
    End Property

    <Browsable(False)> Public ReadOnly Property OperateMode() As OperateModeEnum
        Get
            Return m_OperateMode
        End Get
    End Property

    ''' <summary>
    ''' The key field of the main table ("FBillID" for bills).
    ''' </summary>
    Public Property DBPrimaryKey() As String
        Get
            Return m_DBPrimaryKey
        End Get
        Set(ByVal Value As String)
            m_DBPrimaryKey = Value
        End Set
    End Property

    ''' <summary>
    ''' The field the user sees as the record's number ("FBillNo" for bills).
    ''' </summary>
    Public Property UserPrimaryKey() As String
        Get
            Return m_UserPrimaryKey
        End Get
        Set(ByVal Value As String)
            m_UserPrimaryKey = Value
        End Set
    End Property

    ''' <summary>
    ''' A condition the records shown must meet, on top of the template's own.
    ''' </summary>
    Public Property FixedAttachFilter() As String
        Get
            Return m_FixedAttachFilter
        End Get
        Set(ByVal Value As String)
            m_FixedAttachFilter = Value
        End Set
    End Property

    ''' <summary>
    ''' A condition for the records shown at first; unlike FixedAttachFilter it does not limit the
    ''' moving through the records.
    ''' </summary>
    Public Property TempAttachFilter() As String
        Get
            Return m_TempAttachFilter
        End Get
        Set(ByVal Value As String)
            m_TempAttachFilter = Value
        End Set
    End Property

    ''' <summary>
    ''' How a changed record is written: Update changes the row, DeleteThenInsert writes it anew.
    ''' </summary>
    Public Property Modification() As EasyGrid.ModificationEnum
        Get
            Return m_Modification
        End Get
        Set(ByVal Value As EasyGrid.ModificationEnum)
            m_Modification = Value
        End Set
    End Property

    ''' <summary>
    ''' The name of the editor (or grid) that gets the focus when a new record is begun.
    ''' </summary>
    Public Property ActiveEditorBeginNew() As String
        Get
            Return m_ActiveEditorBeginNew
        End Get
        Set(ByVal Value As String)
            m_ActiveEditorBeginNew = Value
        End Set
    End Property

    ''' <summary>
    ''' The template shown; setting another one loads it.
    ''' </summary>
    Public Property DataWindowTemplateID() As String
        Get
            Return m_TemplateID
        End Get
        Set(ByVal Value As String)
            If Value <> "" AndAlso Value <> m_TemplateID AndAlso Not DesignMode Then LoadTemplate(Value)
        End Set
    End Property

    ''' <summary>
    ''' Every control loaded from the template, in load order.
    ''' </summary>
    <Browsable(False)> Public ReadOnly Property ControlsList() As Collection
        Get
            Return ControlsX
        End Get
    End Property

    ''' <summary>
    ''' The input control of a field (or control name), as the default property but without loading
    ''' a combo box's list.
    ''' </summary>
    <Browsable(False)> Public ReadOnly Property Item(ByVal Name As String) As Object
        Get
            Return ModDW.BaseItemEditor(Me, Name)
        End Get
    End Property
#End Region

#Region "触发事件（供各模块调用）"
    Friend Sub _GridRetrieve(ByVal e As GridRetrieveEventArgs)
        RaiseEvent GridRetrieve(Me, e)
    End Sub
    Friend Sub _GridFilling(ByVal e As GridFillingEventArgs)
        RaiseEvent GridFilling(Me, e)
    End Sub
    Friend Sub _GridFillRowEnd(ByVal e As GridEventArgs)
        RaiseEvent GridFillRowEnd(Me, e)
    End Sub
    Friend Sub _GridFillEnd(ByVal e As GridEventArgs)
        RaiseEvent GridFillEnd(Me, e)
    End Sub
    Friend Sub _BeforeDelete(ByVal e As BeforeDeleteEventArgs)
        RaiseEvent BeforeDelete(Me, e)
    End Sub
    Friend Sub _AfterDelete(ByVal e As System.ComponentModel.CancelEventArgs)
        RaiseEvent AfterDelete(Me, e)
    End Sub
    Friend Sub _BeforeSave(ByVal e As BeforeSaveEventArgs)
        RaiseEvent BeforeSave(Me, e)
    End Sub
    Friend Sub _AfterSave(ByVal e As AfterSaveEventArgs)
        RaiseEvent AfterSave(Me, e)
    End Sub
    Friend Sub _BuildPrimaryKey(ByVal e As BuildPrimaryKeyEventArgs)
        RaiseEvent BuildPrimaryKey(Me, e)
    End Sub
#End Region

#Region "记录定位"
    ''' <summary>
    ''' The part of the template's query from "From" on, with the template's, the window's and
    ''' (WithTempFilter) the temporary filters and Where added; "Select *" in front when the
    ''' query has no fields part.
    ''' </summary>
    Public Function BuildSourceString(ByVal Where As String, Optional ByVal WithTempFilter As Boolean = False) As String
        Dim Filter As String = AllFilters(WithTempFilter)
        If Trim(Where) <> "" Then Filter &= IIf(Filter <> "", " And ", "") & "(" & Where & ")"
        Dim i As Integer = EasyWhere.FindSQLWhere(m_SourceString)
        If Filter = "" Then Return m_SourceString
        Return m_SourceString & IIf(i > 0, " And ", " Where ") & Filter
    End Function

    Private Function AllFilters(ByVal WithTempFilter As Boolean) As String
        Dim Filter As String = ""
        If DBFixedAttachFilter <> "" Then Filter = "(" & DBFixedAttachFilter & ")"
        If m_FixedAttachFilter <> "" Then Filter &= IIf(Filter <> "", " And ", "") & "(" & m_FixedAttachFilter & ")"
        If WithTempFilter Then
            If DBTempAttachFilter <> "" Then Filter &= IIf(Filter <> "", " And ", "") & "(" & DBTempAttachFilter & ")"
            If m_TempAttachFilter <> "" Then Filter &= IIf(Filter <> "", " And ", "") & "(" & m_TempAttachFilter & ")"
        End If
        Return Filter
    End Function

    ''' <summary>
    ''' The key of the first, previous, next or last record, in the order of the key (or of the
    ''' template's locating field, then the key), among the records the filters allow and Filter
    ''' (when given) selects. 0 when there is none; Prompt then says so.
    ''' </summary>
    Public Function GetDataID(ByVal Direction As DirectionEnum, ByVal Filter As String, ByVal Prompt As Boolean) As Integer
        Dim KeyField As String = m_UpdateTableName & "." & m_DBPrimaryKey
        Dim OrderField As String = Trim(LocationOrderByFieldName & "")
        If OrderField <> "" AndAlso InStr(OrderField, ".") = 0 Then OrderField = m_UpdateTableName & "." & OrderField
        Dim Where As String = AllFilters(False)
        If Trim(Filter & "") <> "" Then Where &= IIf(Where <> "", " And ", "") & "(" & Filter & ")"
        Dim Cur As Integer = Val(m_CurDataID & "")
        Dim CurOrder As Object = Nothing
        If OrderField <> "" AndAlso Cur > 0 AndAlso (Direction = DirectionEnum.Prior OrElse Direction = DirectionEnum.Next) Then
            CurOrder = CnnAccount.GetSingleValue("Select " & OrderField & " From " & FromPart() & " Where " & KeyField & "=" & Cur)
        End If
        Dim Cond As String = ""
        Dim Desc As Boolean
        Select Case Direction
            Case DirectionEnum.Top
                Desc = False
            Case DirectionEnum.End
                Desc = True
            Case DirectionEnum.Prior, DirectionEnum.Next
                Desc = (Direction = DirectionEnum.Prior)
                If Cur > 0 Then
                    Dim Op As String = IIf(Desc, "<", ">")
                    If OrderField <> "" AndAlso Not (CurOrder Is Nothing OrElse IsDBNull(CurOrder)) Then
                        Dim Mark As String = IIf(TypeOf CurOrder Is String OrElse TypeOf CurOrder Is Date, "'", "")
                        Dim v As String = IIf(TypeOf CurOrder Is Date, Format(CurOrder, "yyyy-MM-dd HH:mm:ss"), Replace(CurOrder & "", "'", "''"))
                        Cond = "(" & OrderField & Op & Mark & v & Mark & " Or (" & OrderField & "=" & Mark & v & Mark & " And " & KeyField & Op & Cur & "))"
                    Else
                        Cond = KeyField & Op & Cur
                    End If
                ElseIf Direction = DirectionEnum.Prior Then
                    Desc = True
                Else
                    Desc = False
                End If
        End Select
        If Cond <> "" Then Where &= IIf(Where <> "", " And ", "") & Cond
        Dim Order As String = IIf(OrderField <> "", OrderField & IIf(Desc, " Desc", "") & ",", "") & KeyField & IIf(Desc, " Desc", "")
        Dim ID As Object = CnnAccount.GetSingleValue("Select Top 1 " & KeyField & " From " & FromPart() & IIf(Where <> "", " Where " & Where, "") & " Order By " & Order)
        If ID Is Nothing OrElse IsDBNull(ID) Then
            If Prompt Then
                If Direction = DirectionEnum.Prior Then
                    MsgBox(EasyUser.GetLanguageText("Bill.Component.DataWindow.FirstRecord", "已经是第一条记录！"), MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                ElseIf Direction = DirectionEnum.Next Then
                    MsgBox(EasyUser.GetLanguageText("Bill.Component.DataWindow.LastRecord", "已经是最后一条记录！"), MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                Else
                    MsgBox(EasyUser.GetLanguageText("Bill.Component.DataWindow.NoRecord", "没有记录！"), MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                End If
            End If
            Return 0
        End If
        Return CInt(ID)
    End Function

    ''' <summary>
    ''' The template's query from after "From": the tables and joins the record is read from.
    ''' </summary>
    Private Function FromPart() As String
        Return Mid(m_SourceString, EasyWhere.FindSQLWord(m_SourceString, "from") + 5)
    End Function

    ''' <summary>
    ''' The value of an expression over the record's fields (as the templates' expressions).
    ''' </summary>
    Public Function ExecuteExpression(ByVal Expression As Object) As Object
        Return GetBaseItemExpressionValue(Me, CStr(Expression & ""))
    End Function
#End Region

#Region "下拉数据源"
    ''' <summary>
    ''' Sets a combo box's list query: its designed query with the filters the host (through
    ''' BaseItemSetDynamicFilter) and the dynamic conditions (which may refer to [fields]) add. The
    ''' list is read again when the query changed or basic data was changed meanwhile.
    ''' </summary>
    Friend Sub GetBaseItemSourceString(ByVal ComboBox As EasyComboBox)
        If ComboBox Is Nothing Then Exit Sub
        Dim Src As String = Trim(ComboBox.DB_SourceString & "")
        If Src = "" OrElse LCase(Strings.Left(Src, 5)) = "list:" Then Exit Sub
        Dim e As New BaseItemSetDynamicFilterEventArgs
        e._ComboBox = ComboBox
        e._SrcTable = ComboBox.DB_SrcTable
        e._Name = IIf(ComboBox.Name = "", ComboBox.DB_FieldName, ComboBox.Name)
        RaiseEvent BaseItemSetDynamicFilter(Me, e)
        Dim Filter As String = JoinFilters(e.DynamicFixedFilter, e.DynamicTempFilter)
        If ComboBox.DB_DynFixedAttachFilter <> "" Then Filter = JoinFilters(Filter, ModDW.SetDynFilter(Me, Nothing, ComboBox.DB_DynFixedAttachFilter))
        If ComboBox.DB_DynTempAttachFilter <> "" Then Filter = JoinFilters(Filter, ModDW.SetDynFilter(Me, Nothing, ComboBox.DB_DynTempAttachFilter))
        Dim Sql As String = AddSQLWhere(Src, Filter)
        If ComboBox.SourceString <> Sql Then ComboBox.SourceString = Sql
        If ComboDataChanged OrElse ComboBox.DB_AutoReloadData Then ComboBox.DataLoaded = False
    End Sub

    ''' <summary>
    ''' The same for the combo box a grid column edits with (sender; its Tag is the grid): the host
    ''' answers GridItemSetDynamicFilter, the column's dynamic conditions may refer to the row's
    ''' cells.
    ''' </summary>
    Friend Sub GridColEditorDynamicFilter(ByVal sender As Object)
        If Not TypeOf sender Is EasyComboBox OrElse Not TypeOf sender.Tag Is EasyGrid Then Exit Sub
        Dim Editor As EasyComboBox = CType(sender, EasyComboBox)
        Dim Grid As EasyGrid = CType(sender.Tag, EasyGrid)
        Dim Src As String = Trim(Editor.DB_SourceString & "")
        If Src = "" OrElse LCase(Strings.Left(Src, 5)) = "list:" OrElse Grid.Col < 0 Then Exit Sub
        Dim e As New GridItemSetDynamicFilterEventArgs
        e._Grid = Grid
        e._Name = IIf(Grid.Name = "", Grid.UpdateTableName, Grid.Name)
        e._Row = Grid.Row
        e._Col = Grid.Col
        e._SrcTable = Grid.Cols(Grid.Col).DB_SrcTable
        RaiseEvent GridItemSetDynamicFilter(Me, e)
        Dim Filter As String = JoinFilters(e.DynamicFixedFilter, e.DynamicTempFilter)
        If Grid.Cols(Grid.Col).DB_DynFixedAttachFilter <> "" Then Filter = JoinFilters(Filter, ModDW.SetDynFilter(Me, Grid, Grid.Cols(Grid.Col).DB_DynFixedAttachFilter))
        If Grid.Cols(Grid.Col).DB_DynTempAttachFilter <> "" Then Filter = JoinFilters(Filter, ModDW.SetDynFilter(Me, Grid, Grid.Cols(Grid.Col).DB_DynTempAttachFilter))
        Dim Sql As String = AddSQLWhere(Src, Filter)
        If Editor.SourceString <> Sql Then Editor.SourceString = Sql
        If ComboDataChanged Then Editor.DataLoaded = False
    End Sub

    Private Shared Function JoinFilters(ByVal A As String, ByVal B As String) As String
        A = Trim(A & "") : B = Trim(B & "")
        If A = "" Then Return IIf(B = "", "", "(" & B & ")")
        If B = "" Then Return IIf(Strings.Left(A, 1) = "(", A, "(" & A & ")")
        Return IIf(Strings.Left(A, 1) = "(", A, "(" & A & ")") & " And (" & B & ")"
    End Function

    ''' <summary>
    ''' Adds a condition to a query, before its Order By, joined to its Where when it has one.
    ''' </summary>
    Private Shared Function AddSQLWhere(ByVal Sql As String, ByVal Filter As String) As String
        If Filter = "" Then Return Sql
        Dim Sort As String = ""
        Dim i As Integer = EasyWhere.FindSQLWord(Sql, "order")
        If i > 0 Then
            Sort = " " & Mid(Sql, i)
            Sql = Strings.Left(Sql, i - 1)
        End If
        Return Sql & IIf(EasyWhere.FindSQLWhere(Sql) > 0, " And ", " Where ") & Filter & Sort
    End Function
#End Region

#Region "表外项控件事件"
    Friend Sub EasyBaseItem_ValueChanged(ByVal sender As Object, ByVal e As Easy.Win.Input.ValueChangedEventArgs)
        ' GetBaseItemData reads this to tell whether setting Value raised the change handling.
        _RaiseEvent = True
        If m_OperateMode <> OperateModeEnum.Brow Then
            Dim FieldName As String = sender.DB_FieldName & ""
            If TypeOf sender Is EasyComboBox AndAlso Trim(FieldName) <> "" Then
                SelDataInfoToBaseItem(Me, sender, False)
            End If
            ExeBaseItemExpression(Me, IIf(sender.Name = "", FieldName, sender.Name))
            ReCalGridColExpressionForBaseItemValueChanged(Me, IIf(FieldName <> "", FieldName, sender.Name))
            SetStateWithExpress(Me)
            ' Grids whose rows come from a query activated by this field are read again.
            For Each v As Object In ControlsX
                If TypeOf v Is EasyGrid Then
                    Dim G As EasyGrid = CType(v, EasyGrid)
                    If G.AllowEditing AndAlso G.DB_SelActiveBy <> "" AndAlso (LCase(G.DB_SelActiveBy) = LCase(FieldName) OrElse LCase(G.DB_SelActiveBy) = LCase(sender.Name)) _
                        AndAlso LCase(Strings.Left(G.DB_SelSourceString & "", 7)) = "select " Then
                        G.Rows.Count = 0
                        FillDataToGrid(G, -1, sender)
                    End If
                End If
            Next
        End If
        Dim args As New BaseItemValueChangedEventArgs
        args._Editor = sender
        args._Name = IIf(sender.Name = "", sender.DB_FieldName, sender.Name)
        args._NewValue = e.NewValue
        args._OldValue = e.BeforeEditValue
        RaiseEvent BaseItemValueChanged(Me, args)
        args = Nothing
    End Sub

    ''' <summary>
    ''' A click on an editor that is not read-only starts editing it.
    ''' </summary>
    Friend Sub EasyBaseItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If m_OperateMode = OperateModeEnum.Brow OrElse sender.ReadOnly Then Exit Sub
        If TypeOf sender Is EasyTextBox OrElse TypeOf sender Is EasyComboBox OrElse TypeOf sender Is EasyDatePicker OrElse TypeOf sender Is EasyNumericBox Then
            If TypeOf sender Is EasyComboBox Then GetBaseItemSourceString(CType(sender, EasyComboBox))
            sender.StartEditing()
        End If
    End Sub

    ''' <summary>
    ''' The host may handle a double click (BaseItemDoubleClick); otherwise, in edit mode, a combo
    ''' box looks up its text in its source, as F2 does.
    ''' </summary>
    Friend Sub EasyBaseItem_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim args As New BaseItemDoubleClickEventArgs
        args._Editor = sender
        args._Name = IIf(sender.Name = "", sender.DB_FieldName, sender.Name)
        RaiseEvent BaseItemDoubleClick(Me, args)
        If Not args.Handled AndAlso m_OperateMode <> OperateModeEnum.Brow AndAlso TypeOf sender Is EasyComboBox Then
            If Not sender.ReadOnly AndAlso Not (LCase(Strings.Left(sender.DB_AttachFilter & "", 5)) = "list:") Then
                Call GetBaseItemData(sender)
            End If
        End If
        args = Nothing
    End Sub

    ''' <summary>
    ''' A button of the template runs the bill command it names, unless a handler of ButtonClick
    ''' handled it.
    ''' </summary>
    Friend Sub Button_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim args As New ButtonClickEventArges
        args._Button = CType(sender, Easy.Win.Input.Button)
        RaiseEvent ButtonClick(Me, args)
        If Not args.Handled Then
            Dim CommandName As String = args.Button.CommandName & ""
            If CommandName <> "" AndAlso TypeOf ParentForm Is BillManagerForm Then
                CType(ParentForm, BillManagerForm).DoCommand(CommandName)
            End If
        End If
        args = Nothing
    End Sub
#End Region

#Region "表格控件事件"
    Friend Sub EasyGrid_BeforeInsertRow(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Dim Grid As EasyGrid = CType(sender, EasyGrid)
        If m_OperateMode <> OperateModeEnum.Brow AndAlso Not CanAddRow(Me, Grid) Then
            e.Cancel = True
            Exit Sub
        End If
        Dim args As New GridBeforeInsertRowEventArgs
        args._Grid = Grid
        args._Name = IIf(Grid.Name = "", Grid.UpdateTableName, Grid.Name)
        RaiseEvent GridBeforeInsertRow(Me, args)
        e.Cancel = args.Cancel
    End Sub

    Friend Sub EasyGrid_AfterInsertRow(ByVal sender As Object, ByVal e As EasyGrid.AfterInsertRowEventArgs)
        Dim Grid As EasyGrid = CType(sender, EasyGrid)
        Dim args As New GridAfterInsertRowEventArgs
        args._Grid = Grid
        args._Name = IIf(Grid.Name = "", Grid.UpdateTableName, Grid.Name)
        args._NewRow = e.NewRow
        RaiseEvent GridAfterInsertRow(Me, args)
    End Sub

    Friend Sub EasyGrid_BeforeDeleteRow(ByVal sender As Object, ByVal e As EasyGrid.BeforeDeleteRowEventArgs)
        Dim Grid As EasyGrid = CType(sender, EasyGrid)
        If m_OperateMode <> OperateModeEnum.Brow AndAlso Not CanDelRow(Me, Grid) Then
            e.Cancel = True
            Exit Sub
        End If
        Dim args As New GridBeforeDeleteRowEventArgs
        args._Grid = Grid
        args._Name = IIf(Grid.Name = "", Grid.UpdateTableName, Grid.Name)
        args._Row = e.Row
        RaiseEvent GridBeforeDeleteRow(Me, args)
        e.Cancel = args.Cancel
    End Sub

    Friend Sub EasyGrid_AfterDeleteRow(ByVal sender As Object, ByVal e As EasyGrid.AfterDeleteRowEventArgs)
        Dim Grid As EasyGrid = CType(sender, EasyGrid)
        ' The footer totals no longer count the deleted row.
        ExeExpressionForGridFooter(Me, IIf(Grid.Name = "", Grid.UpdateTableName, Grid.Name), -1)
        Dim args As New GridAfterDeleteRowEventArgs
        args._Grid = Grid
        args._Name = IIf(Grid.Name = "", Grid.UpdateTableName, Grid.Name)
        args._DeletedRow = e.DeletedRow
        RaiseEvent GridAfterDeleteRow(Me, args)
    End Sub

    Friend Sub EasyGrid_AfterSelChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs)
        Dim args As New GridAfterSelChangeEventArgs
        args.m_Grid = CType(sender, EasyGrid)
        args._Name = IIf(sender.Name = "", sender.UpdateTableName, sender.Name)
        args.m_NewRange = e.NewRange
        RaiseEvent GridAfterSelChange(Me, args)
    End Sub

    ''' <summary>
    ''' Enter on the last cell of a grid moves on to the next control of the page.
    ''' </summary>
    Friend Sub EasyGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter AndAlso Not e.Control Then
            Dim Grid As EasyGrid = CType(sender, EasyGrid)
            If Grid.Rows.Count = 0 OrElse (Grid.Row = Grid.Rows.Count - 1 AndAlso Grid.Col = Grid.Cols.Count - 1) Then
                Me.SelectNextControl(Grid, True, True, True, True)
                e.Handled = True
            End If
        End If
    End Sub

    Friend Sub EasyGrid_KeyDownEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.KeyEditEventArgs)
        Dim args As GridItemKeyEventArgs = GridKeyArgs(sender, e.Row, e.Col, e)
        RaiseEvent GridItemKeyDownEdit(Me, args)
        e.Handled = args.Handled
        ' F2 picks the cell's value from its source, as a double click on its editor does.
        If Not e.Handled AndAlso e.KeyCode = Keys.F2 AndAlso m_OperateMode <> OperateModeEnum.Brow Then
            Call FillDataToGrid(CType(sender, EasyGrid), e.Col, Nothing)
        End If
    End Sub

    Friend Sub EasyGrid_KeyUpEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.KeyEditEventArgs)
        Dim args As GridItemKeyEventArgs = GridKeyArgs(sender, e.Row, e.Col, e)
        RaiseEvent GridItemKeyUpEdit(Me, args)
        e.Handled = args.Handled
    End Sub

    Private Function GridKeyArgs(ByVal sender As Object, ByVal Row As Integer, ByVal Col As Integer, ByVal e As System.Windows.Forms.KeyEventArgs) As GridItemKeyEventArgs
        Dim args As New GridItemKeyEventArgs
        args._Grid = CType(sender, EasyGrid)
        args._Name = IIf(sender.Name = "", sender.UpdateTableName, sender.Name)
        args.Row = Row
        args.Col = Col
        args.KeyCode = e.KeyCode
        args.Alt = e.Alt
        args.Control = e.Control
        args.Shift = e.Shift
        args.Handled = e.Handled
        Return args
    End Function

    Friend Sub EasyGrid_KeyPressEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.KeyPressEditEventArgs)
        Dim args As New GridItemKeyPressEventArgs
        args._Grid = CType(sender, EasyGrid)
        args._Name = IIf(sender.Name = "", sender.UpdateTableName, sender.Name)
        args.Row = e.Row
        args.Col = e.Col
        args.KeyChar = e.KeyChar
        RaiseEvent GridItemKeyPressEdit(Me, args)
        e.KeyChar = args.KeyChar
    End Sub

    ''' <summary>
    ''' The button of a cell picks its value from the column's source, unless the host handles
    ''' GridCellButtonClick.
    ''' </summary>
    Friend Sub EasyGrid_CellButtonClick(ByVal sender As Object, ByVal e As EasyGrid.RowColEventArgs)
        Dim args As New GridRowColEventArgs
        args._Grid = CType(sender, EasyGrid)
        args._Name = IIf(sender.Name = "", sender.UpdateTableName, sender.Name)
        args.Row = e.Row
        args.Col = e.Col
        RaiseEvent GridCellButtonClick(Me, args)
        If m_OperateMode <> OperateModeEnum.Brow AndAlso e.Col >= 0 AndAlso sender.Cols(e.Col).DB_SrcTable <> "" Then
            Call FillDataToGrid(CType(sender, EasyGrid), e.Col, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' A column's default value may be "@..." (a system value or "@sql:" query) or refer to the
    ''' record's fields.
    ''' </summary>
    Friend Sub EasyGrid_GetDefaultValue(ByVal sender As Object, ByVal e As EasyGrid.GetDefaultValueEventArgs)
        If e.DefaultValue Is Nothing OrElse e.DefaultValue = "" Then Exit Sub
        If Strings.Left(e.DefaultValue, 1) = "@" AndAlso e.DefaultValue <> "@PreviousRow" AndAlso e.DefaultValue <> "@SUID" AndAlso e.DefaultValue <> "@GUID" Then
            e.DefaultValue = EasyBase.GetDefaultValue(e.DefaultValue) & ""
        ElseIf InStr(e.DefaultValue, "[") > 0 Then
            e.DefaultValue = ModDW.SetDynFilter(Me, CType(sender, EasyGrid), e.DefaultValue)
        End If
    End Sub

    Friend Sub EasyGrid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        RaiseEvent GridMouseUp(sender, e)
    End Sub

    ''' <summary>
    ''' F2 in a grid column's combo box picks the value from its source.
    ''' </summary>
    Friend Sub EasyGridColEditor_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.F2 AndAlso m_OperateMode <> OperateModeEnum.Brow AndAlso TypeOf sender.Tag Is EasyGrid Then
            e.Handled = True
            Call FillDataToGrid(CType(sender.Tag, EasyGrid), sender.Tag.Col, Nothing)
        End If
    End Sub
#End Region

#Region "图片工具条命令"
    ''' <summary>
    ''' The grid of the image toolbar last hovered, and its cell the image commands "2" act on.
    ''' </summary>
    Private Function ActiveImageGrid() As EasyGrid
        If _ActiveC1ToolBarImage2 IsNot Nothing AndAlso TypeOf _ActiveC1ToolBarImage2.Tag Is EasyGrid Then
            Return CType(_ActiveC1ToolBarImage2.Tag, EasyGrid)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Puts a picture (and its bytes) into the current cell of an image column. Columns kept in
    ''' the database hold the bytes; the others a file name, with the bytes to upload in the cell.
    ''' </summary>
    Private Sub SetGridCellImage(ByVal Grid As EasyGrid, ByVal Picture As Image, ByVal Data() As Byte, ByVal FileName As String)
        Dim r As Integer = Grid.Row, c As Integer = Grid.Col
        If r < 0 OrElse c < 0 Then Exit Sub
        If Grid.Cols(c).DB_EditorType = EasyGrid.Column.EditorTypeEnum.Standard Then
            Grid.Item(r, c) = Picture
            Grid.FlexGrid.SetUserData(r + Grid.FlexGrid.Rows.Fixed, c + 1, Data)
        Else
            Grid.Item(r, c) = IIf(Data Is Nothing, "", FileName)
            Grid.Cell(r, c).UserData = Data
        End If
        Grid.Refresh()
    End Sub

    ''' <summary>
    ''' The bytes of a picture as JPEG, or Nothing when they are more than MaxSize KB (MaxSize above
    ''' 0); the user is told so.
    ''' </summary>
    Private Function ImageBytes(ByVal Picture As Image, ByVal MaxSize As Integer) As Byte()
        Dim ms As New MemoryStream
        Picture.Save(ms, System.Drawing.Imaging.ImageFormat.Jpeg)
        If MaxSize > 0 AndAlso Int(ms.Length / 1024) > MaxSize Then
            MsgBox(EasyUser.GetLanguageText("Bill.Component.DataWindow.StringFolder.Prompt5", "选定图片文档超出限定的大小") & "（" & MaxSize & "k）！", MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Return Nothing
        End If
        Return ms.ToArray
    End Function

    ''' <summary>
    ''' Puts a picture into the active picture field, as choosing a file does.
    ''' </summary>
    Private Sub SetActivePicture(ByVal Picture As Image, ByVal Data() As Byte, ByVal Url As String)
        _ActivePictureBox.Image = Picture
        _ActivePictureBox.StoreFileData = Data
        If _ActivePictureBox.DB_StoreType <> EasyImage.StoreTypeEnum.SingleField Then _ActivePictureBox.DB_ImageUrl = Url
        Dim args As New BaseItemEventArgs
        args._Editor = _ActivePictureBox
        args._Name = IIf(_ActivePictureBox.Name = "", _ActivePictureBox.DB_FieldName, _ActivePictureBox.Name)
        RaiseEvent ImageDataChanged(Me, args)
    End Sub

    Private Function ActivePictureEditable() As Boolean
        Return _ActivePictureBox IsNot Nothing AndAlso OperateMode <> OperateModeEnum.Brow AndAlso Not _ActivePictureBox.ReadOnly
    End Function

    Private Sub cmdGetImageMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGetImageMenu.Popup
        cmdPaste.Enabled = Clipboard.ContainsImage
    End Sub

    Private Sub cmdPaste_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPaste.Click
        If Not ActivePictureEditable() OrElse Not Clipboard.ContainsImage Then Exit Sub
        Dim Picture As Image = Clipboard.GetImage
        Dim Data() As Byte = ImageBytes(Picture, _ActivePictureBox.MaxSize)
        If Data Is Nothing Then Exit Sub
        SetActivePicture(Picture, Data, "ClipBoard.jpg")
    End Sub

    Private Sub cmdCamera_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCamera.Click
        If Not ActivePictureEditable() Then Exit Sub
        Dim f As New Win.EasyBase.frmCamera
        f.MaxSize = _ActivePictureBox.MaxSize
        If f.ShowDialog = DialogResult.OK Then
            SetActivePicture(f.Image, f.ImageData, "Camera.jpg")
        End If
        f.Dispose()
    End Sub

    Private Sub cmdImageClear_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdImageClear.Click
        If Not ActivePictureEditable() Then Exit Sub
        _ActivePictureBox.Image = Nothing
        _ActivePictureBox.ImageLocation = ""
        _ActivePictureBox.DB_ImageUrl = ""
        _ActivePictureBox.StoreFileData = Nothing
        Dim args As New BaseItemEventArgs
        args._Editor = _ActivePictureBox
        args._Name = IIf(_ActivePictureBox.Name = "", _ActivePictureBox.DB_FieldName, _ActivePictureBox.Name)
        RaiseEvent ImageDataChanged(Me, args)
    End Sub

    Private Sub cmdImageMgr_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdImageMgr.Click
        If _ActivePictureBox Is Nothing Then Exit Sub
        Dim f As New Win.EasyBase.frmImageMgr
        f._ActivePictureBox = _ActivePictureBox
        ' Getting and clearing are offered only where the picture may be changed.
        f.cmdGetImageFile.Visible = ActivePictureEditable()
        f.cmdClearImage.Visible = ActivePictureEditable()
        If f.ShowDialog = DialogResult.OK Then
            _ActivePictureBox.SizeMode = f.PictureBox1.SizeMode
            If ActivePictureEditable() Then SetActivePicture(f.PictureBox1.Image, f.ImageData, f.PictureBox1.Tag & "")
        End If
        f.Dispose()
    End Sub

    Private Sub cmdImageSizeMode_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdImageSizeMode.Click
        Dim pt As Point = C1ToolBarImage.PointToScreen(New Point(0, C1ToolBarImage.Height))
        If e IsNot Nothing AndAlso e.CallerLink IsNot Nothing Then pt.X += e.CallerLink.Bounds.Left
        C1ContextMenuImage.ShowContextMenu(Nothing, pt)
    End Sub

    Private Sub cmdImageSizeMode_DropDownClicked(ByVal sender As Object, ByVal e As C1.Win.C1Command.DropDownEventArgs) Handles cmdImageSizeMode.DropDownClicked
        C1ContextMenuImage.ShowContextMenu(C1ToolBarImage, New Point(e.LinkRect.Left, e.LinkRect.Bottom))
    End Sub

    Private Sub C1ContextMenuImage_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles C1ContextMenuImage.Popup
        cmdImageSizeMode_Normal.Checked = False
        cmdImageSizeMode_Center.Checked = False
        cmdImageSizeMode_Stretch.Checked = False
        cmdImageSizeMode_Zoom.Checked = False
        cmdImageSizeMode_AutoSize.Checked = False
        If _ActivePictureBox Is Nothing Then Exit Sub
        Select Case _ActivePictureBox.SizeMode
            Case PictureBoxSizeMode.Normal : cmdImageSizeMode_Normal.Checked = True
            Case PictureBoxSizeMode.CenterImage : cmdImageSizeMode_Center.Checked = True
            Case PictureBoxSizeMode.StretchImage : cmdImageSizeMode_Stretch.Checked = True
            Case PictureBoxSizeMode.Zoom : cmdImageSizeMode_Zoom.Checked = True
            Case PictureBoxSizeMode.AutoSize : cmdImageSizeMode_AutoSize.Checked = True
        End Select
    End Sub

    Private Sub cmdImageSizeMode_Normal_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdImageSizeMode_Normal.Click
        If _ActivePictureBox IsNot Nothing Then _ActivePictureBox.SizeMode = PictureBoxSizeMode.Normal
    End Sub

    Private Sub cmdImageSizeMode_Center_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdImageSizeMode_Center.Click
        If _ActivePictureBox IsNot Nothing Then _ActivePictureBox.SizeMode = PictureBoxSizeMode.CenterImage
    End Sub

    Private Sub cmdImageSizeMode_Stretch_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdImageSizeMode_Stretch.Click
        If _ActivePictureBox IsNot Nothing Then _ActivePictureBox.SizeMode = PictureBoxSizeMode.StretchImage
    End Sub

    Private Sub cmdImageSizeMode_Zoom_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdImageSizeMode_Zoom.Click
        If _ActivePictureBox IsNot Nothing Then _ActivePictureBox.SizeMode = PictureBoxSizeMode.Zoom
    End Sub

    Private Sub cmdImageSizeMode_AutoSize_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdImageSizeMode_AutoSize.Click
        If _ActivePictureBox IsNot Nothing Then _ActivePictureBox.SizeMode = PictureBoxSizeMode.AutoSize
    End Sub

    ' The "2" commands act on the current cell of the image column whose toolbar was hovered.
    Private Function ActiveImageCellEditable(ByVal Grid As EasyGrid) As Boolean
        Return Grid IsNot Nothing AndAlso OperateMode <> OperateModeEnum.Brow AndAlso Grid.AllowEditing AndAlso Grid.Col >= 0 AndAlso Grid.Row >= 0 AndAlso Grid.Cols(Grid.Col).AllowEditing
    End Function

    Private Sub cmdGetImageMenu2_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGetImageMenu2.Popup
        cmdPaste2.Enabled = Clipboard.ContainsImage
    End Sub

    Private Sub cmdImageGetFile2_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdImageGetFile2.Click, cmdGetImageMenu2.Click
        Dim Grid As EasyGrid = ActiveImageGrid()
        If Not ActiveImageCellEditable(Grid) Then Exit Sub
        Dim Dlg As New OpenFileDialog
        Dlg.Filter = "图片文件（*.bmp;*.jpg;*.jpeg;*.png;*.gif;*.ico）|*.bmp;*.jpg;*.jpeg;*.png;*.gif;*.ico|所有文件（*.*）|*.*"
        If Dlg.ShowDialog = DialogResult.OK Then
            Dim Data() As Byte = File.ReadAllBytes(Dlg.FileName)
            Dim ms As New MemoryStream(Data)
            Try
                SetGridCellImage(Grid, Image.FromStream(ms), Data, Dlg.FileName)
            Catch ex As ArgumentException
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            End Try
        End If
        Dlg.Dispose()
    End Sub

    Private Sub cmdPaste2_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPaste2.Click
        Dim Grid As EasyGrid = ActiveImageGrid()
        If Not ActiveImageCellEditable(Grid) OrElse Not Clipboard.ContainsImage Then Exit Sub
        Dim Picture As Image = Clipboard.GetImage
        SetGridCellImage(Grid, Picture, ImageBytes(Picture, 0), "ClipBoard.jpg")
    End Sub

    Private Sub cmdCamera2_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCamera2.Click
        Dim Grid As EasyGrid = ActiveImageGrid()
        If Not ActiveImageCellEditable(Grid) Then Exit Sub
        Dim f As New Win.EasyBase.frmCamera
        If f.ShowDialog = DialogResult.OK Then
            SetGridCellImage(Grid, f.Image, f.ImageData, "Camera.jpg")
        End If
        f.Dispose()
    End Sub

    Private Sub cmdImageClear2_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdImageClear2.Click
        Dim Grid As EasyGrid = ActiveImageGrid()
        If Not ActiveImageCellEditable(Grid) Then Exit Sub
        SetGridCellImage(Grid, Nothing, Nothing, "")
    End Sub

    ''' <summary>
    ''' Shows the cell's picture in the image manager; where the cell may be changed, the picture
    ''' chosen there is taken back.
    ''' </summary>
    Private Sub cmdImageMgr2_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdImageMgr2.Click
        Dim Grid As EasyGrid = ActiveImageGrid()
        If Grid Is Nothing OrElse Grid.Row < 0 OrElse Grid.Col < 0 Then Exit Sub
        Dim Shown As New EasyImage
        Dim v As Object = Grid.Item(Grid.Row, Grid.Col)
        If TypeOf v Is Image Then Shown.Image = CType(v, Image)
        Dim f As New Win.EasyBase.frmImageMgr
        f._ActivePictureBox = Shown
        f.cmdGetImageFile.Visible = ActiveImageCellEditable(Grid)
        f.cmdClearImage.Visible = ActiveImageCellEditable(Grid)
        If f.ShowDialog = DialogResult.OK AndAlso ActiveImageCellEditable(Grid) Then
            SetGridCellImage(Grid, f.PictureBox1.Image, f.ImageData, f.PictureBox1.Tag & "")
        End If
        f.Dispose()
        Shown.Dispose()
    End Sub
#End Region

    ''' <summary>
    ''' True shows the window read-only, False lets its fields be edited (bills, and the basic
    ''' data windows built on this class).
    ''' </summary>
    Public Sub SetReadOnly(ByVal State As Boolean)
        ModDW.SetReadOnly(Me, State)
    End Sub

    ''' <summary>
    ''' The grid the row commands work on: the visible grid of the active tab page, or the first
    ''' visible grid; with MustEditable only a grid that allows editing.
    ''' </summary>
    Public Function GetActiveGrid(Optional ByVal MustEditable As Boolean = True) As EasyGrid
        Return ModDW.GetActiveGrid(Me, Me, MustEditable)
    End Function

    ''' <summary>
    ''' For each column of Grid, fills this window's field values and grid footer totals into
    ''' DB_FilterAttachFilter and stores the result in the column's Expression.
    ''' </summary>
    Public Sub ExplanGridColExpressionForExpand(ByVal Grid As EasyGrid)
        ModDW.ExplanGridColExpressionForExpand(Me, Grid)
    End Sub

End Class
