' Extends the grid control with its editing, recalculation, sorting, footer, filter-row and
' image-loading behaviour, and declares the event-argument classes it raises. The control's column
' and row indexes are zero-based data positions. Before touching the inner C1FlexGrid they are
' shifted past its fixed rows and its first column, and handlers shift them back. Recalculation
' writes expression results through Item with BatchEditItemValue raised, then refreshes the
' footers through ModGrid. Image cells load asynchronously: drawing starts a PictureBox download
' and its completion handler puts the picture into the cell.
Imports System.ComponentModel
Imports C1.Win.C1FlexGrid

Partial Public Class EasyGrid
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Records the cell's pre-edit value in BeforeEditCellValue and preloads the column editor,
    ''' then raises SetupEditor with data indexes. For example, with one fixed row, flex cell (3, 2)
    ''' is reported as row 2, column 1.
    ''' </summary>
    Private Sub C1FlexGrid_SetupEditor(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles C1FlexGrid.SetupEditor
        Dim args As RowColEventArgs
        Dim docEditor, cellEditor As Object
        ' While _C1Processing is set, no editor is prepared, but the SetupEditor event below is
        ' still raised.
        If Not _C1Processing Then
            ' Flex column 0 has no entry in m_Cols, so every lookup subtracts one from e.Col.
            If m_Cols(e.Col - 1).FieldType = Column.FieldTypeEnum.Document Then
                BeforeEditCellValue = ItemDisplay(e.Row - C1FlexGrid.Rows.Fixed, e.Col - 1)
                docEditor = C1FlexGrid.Cols(e.Col).Editor
                If docEditor IsNot Nothing Then
                    ' The editor is held as Object, so Value(False), DB_UserFileNameStoreField and
                    ' UserFileName are resolved at run time on whatever editor the column carries.
                    docEditor.Value(False) = C1FlexGrid.GetUserData(e.Row, e.Col)
                    ' The file name comes from the field the editor names; with no such field it
                    ' is reset, so a name from an earlier row does not carry over.
                    If docEditor.DB_UserFileNameStoreField <> "" Then
                        docEditor.UserFileName = Item(e.Row - C1FlexGrid.Rows.Fixed, docEditor.DB_UserFileNameStoreField, BufferNameEnum.PrimaryBuffer, True)
                    Else
                        docEditor.UserFileName = ""
                    End If
                End If
            ElseIf m_Cols(e.Col - 1).FieldType <> Column.FieldTypeEnum.Image Then
                If m_Cols(e.Col - 1).FieldType = Column.FieldTypeEnum.Numeric Then
                    ' Percent columns are edited as whole percentages. A stored 0.25 becomes 25,
                    ' and that value is written to both the cell and the active editor's text
                    ' before editing starts.
                    If m_Cols(e.Col - 1).EditMask = "%" Then
                        BeforeEditCellValue = Item(e.Row - C1FlexGrid.Rows.Fixed, e.Col - 1, BufferNameEnum.PrimaryBuffer, True) * 100
                        C1FlexGrid(e.Row, e.Col) = BeforeEditCellValue
                        C1FlexGrid.Editor.Text = CStr(BeforeEditCellValue)
                    Else
                        BeforeEditCellValue = Item(e.Row - C1FlexGrid.Rows.Fixed, e.Col - 1, BufferNameEnum.PrimaryBuffer, True)
                    End If
                Else
                    BeforeEditCellValue = Item(e.Row - C1FlexGrid.Rows.Fixed, e.Col - 1, BufferNameEnum.PrimaryBuffer, True)
                End If
                ' Image columns skip this block, so they get no before-edit value and no editor
                ' text.
                cellEditor = C1FlexGrid.Cols(e.Col).Editor
                If cellEditor IsNot Nothing Then
                    cellEditor.Text = BeforeEditCellValue
                End If
            End If
        End If
        ' Event arguments use data indexes: the row without the fixed rows and the column without
        ' the leading flex column.
        args = New RowColEventArgs
        args.m_Row = e.Row - C1FlexGrid.Rows.Fixed
        args.m_Col = e.Col - 1
        RaiseEvent SetupEditor(Me, args)
        args = Nothing
    End Sub

    ''' <summary>
    ''' Calls FinishEditing whenever focus leaves the control, so an open cell editor does not stay
    ''' open.
    ''' </summary>
    Private Sub EasyGrid_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        FinishEditing()
    End Sub

    Protected Overrides Sub OnBackColorChanged(ByVal e As System.EventArgs)
        MyBase.OnBackColorChanged(e)
        ' The inner grid and its empty area take the parent's colour, not the colour just set, so
        ' the grid blends with its container.
        If Me.Parent IsNot Nothing Then
            C1FlexGrid.Styles.EmptyArea.BackColor = Me.Parent.BackColor
            C1FlexGrid.BackColor = Me.Parent.BackColor
        End If
    End Sub

    ''' <summary>
    ''' Works like ReCalculate() but goes row by row and scrolls to each row before evaluating it.
    ''' Within a row, columns are computed left to right, so later expressions see this pass's
    ''' values for earlier columns of the same row.
    ''' </summary>
    Public Sub ReCalculateScrollRow()
        ' BatchEditItemValue stays true for every write in the pass and is cleared before the
        ' footers are rebuilt once at the end.
        BatchEditItemValue = True
        Dim iCol As Integer
        Dim expr As String
        Dim iRow As Integer
        ' Works row by row, scrolling to each row before evaluating its columns. The "<...>"
        ' prefix is stripped as in the other recalculations.
        For iRow = 0 To Rows.Count - 1
            For iCol = 0 To Cols.Count - 1
                expr = Cols(iCol).Expression
                If expr <> "" Then
                    ' A prefix such as "<x>a+b" is cut at the first ">", leaving "a+b". With no
                    ' ">" present, InStr returns 0 and Mid starts at 1, so the whole string is
                    ' kept.
                    If Strings.Left(expr, 1) = "<" Then
                        expr = Mid(expr, InStr(expr, ">") + 1)
                    End If
                    ScrollToRow(iRow)
                    Item(iRow, iCol, BufferNameEnum.PrimaryBuffer, True) = ModGrid.GetExpressionValue(Me, expr, iRow)
                End If
            Next
        Next
        BatchEditItemValue = False
        ModGrid.SetFooter(Me, -1)
    End Sub

    ''' <summary>
    ''' Goes column by column, evaluating each expression column for all rows before the next
    ''' column. A column's expression therefore sees the new values of columns to its left in every
    ''' row.
    ''' </summary>
    Public Sub ReCalculate()
        BatchEditItemValue = True
        Dim iCol As Integer
        Dim expr As String
        Dim iRow As Integer
        For iCol = 0 To Cols.Count - 1
            expr = Cols(iCol).Expression
            If expr <> "" Then
                If Strings.Left(expr, 1) = "<" Then
                    expr = Mid(expr, InStr(expr, ">") + 1)
                End If
                For iRow = 0 To Rows.Count - 1
                    Item(iRow, iCol, BufferNameEnum.PrimaryBuffer, True) = ModGrid.GetExpressionValue(Me, expr, iRow)
                Next
            End If
        Next
        BatchEditItemValue = False
        ' Footers are refreshed once, after all columns are written.
        ModGrid.SetFooter(Me, -1)
    End Sub

    ''' <summary>
    ''' Unlike the full pass, this overload neither sets BatchEditItemValue nor refreshes footers.
    ''' Callers who need fresh footers follow it with ReSetFooter.
    ''' </summary>
    Public Sub ReCalculate(ByVal Col As Integer)
        Dim expr As String = Cols(Col).Expression
        If Strings.Left(expr, 1) = "<" Then
            expr = Mid(expr, InStr(expr, ">") + 1)
        End If
        Dim iRow As Integer
        For iRow = 0 To Rows.Count - 1
            Item(iRow, Col, BufferNameEnum.PrimaryBuffer, True) = ModGrid.GetExpressionValue(Me, expr, iRow)
        Next
    End Sub

    Public Sub ReCalculate(ByVal Row As Integer, ByVal ByCol As Integer)
        ModGrid.FieldSum(Me, Row, ByCol)
    End Sub

    ''' <summary>
    ''' Passes -1, the same argument the full recalculations pass; the overload below passes one
    ''' column index instead.
    ''' </summary>
    Public Sub ReSetFooter()
        ModGrid.SetFooter(Me, -1)
    End Sub

    Public Sub ReSetFooter(ByVal Col As Integer)
        ModGrid.SetFooter(Me, Col)
    End Sub

    ''' <summary>
    ''' Same call as GetExpressionValue: evaluates an expression against one data row without
    ''' writing it anywhere.
    ''' </summary>
    Public Function Evaluate(ByVal Expression As String, ByVal Row As Integer) As Object
        Return ModGrid.GetExpressionValue(Me, Expression, Row)
    End Function

    <Browsable(False)> _
    Public Property FooterMerging() As FooterMergingCls
        Get
            Return m_FooterMerging
        End Get
        Set(ByVal value As FooterMergingCls)
            ' The setter copies the incoming object's state through its string form into the
            ' existing instance, so references to m_FooterMerging stay valid. A Nothing value
            ' fails at value.ToString().
            m_FooterMerging.FromString(value.ToString())
        End Set
    End Property

    ''' <summary>
    ''' The tail rows are removed before sorting so that they are not sorted among the data, then
    ''' added back at the bottom. For example, 12 rows with TailRow 2 sort as 10 and return to 12.
    ''' The row numbers are then rewritten by ModGrid.SetRowNumber.
    ''' </summary>
    Public Sub Sort(ByVal order As SortFlags, ByVal col As Integer)
        C1FlexGrid.Rows.Count -= m_Rows.TailRow
        C1FlexGrid.Sort(order, col + 1)
        C1FlexGrid.Rows.Count += m_Rows.TailRow
        ModGrid.SetRowNumber(C1FlexGrid, m_Rows.TailRow, 0, -1)
    End Sub

    Public Sub Sort(ByVal order As SortFlags, ByVal colname As String)
        C1FlexGrid.Rows.Count -= m_Rows.TailRow
        ' Column names are resolved to m_Cols indexes and shifted by one into flex columns, as in
        ' the integer overloads.
        C1FlexGrid.Sort(order, m_Cols.IndexOf(colname, True) + 1)
        C1FlexGrid.Rows.Count += m_Rows.TailRow
        ModGrid.SetRowNumber(C1FlexGrid, m_Rows.TailRow, 0, -1)
    End Sub

    Public Sub Sort(ByVal order As SortFlags, ByVal col1 As Integer, ByVal col2 As Integer)
        C1FlexGrid.Rows.Count -= m_Rows.TailRow
        C1FlexGrid.Sort(order, col1 + 1, col2 + 1)
        C1FlexGrid.Rows.Count += m_Rows.TailRow
        ModGrid.SetRowNumber(C1FlexGrid, m_Rows.TailRow, 0, -1)
    End Sub

    Public Sub Sort(ByVal order As SortFlags, ByVal colname1 As String, ByVal colname2 As String)
        C1FlexGrid.Rows.Count -= m_Rows.TailRow
        C1FlexGrid.Sort(order, m_Cols.IndexOf(colname1, True) + 1, m_Cols.IndexOf(colname2, True) + 1)
        C1FlexGrid.Rows.Count += m_Rows.TailRow
        ModGrid.SetRowNumber(C1FlexGrid, m_Rows.TailRow, 0, -1)
    End Sub

    ''' <summary>
    ''' The colour lives only on the inner grid; the getter and setter both delegate to it.
    ''' </summary>
    <DefaultValue(GetType(Color), "Window")> _
    Public Overrides Property BackColor() As Color
        Get
            Return C1FlexGrid.BackColor
        End Get
        Set(ByVal value As Color)
            C1FlexGrid.BackColor = value
        End Set
    End Property

    <DefaultValue(False)> _
    Public Property AutoClipboard() As Boolean
        Get
            Return C1FlexGrid.AutoClipboard
        End Get
        Set(ByVal value As Boolean)
            C1FlexGrid.AutoClipboard = value
        End Set
    End Property

    Private Sub C1FooterGrid_BeforeSelChange(ByVal sender As Object, ByVal e As RangeEventArgs) Handles C1FooterGrid.BeforeSelChange
        ' Cancelling every selection change keeps the footer grid from showing a selection.
        e.Cancel = True
    End Sub

    Private Sub C1FooterGrid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles C1FooterGrid.Click
        Dim args As FooterClickEventArgs = New FooterClickEventArgs
        ' The footer row is the footer grid's own row index, while the column is shifted down by
        ' one to match data columns.
        args.m_Footer = C1FooterGrid.MouseRow
        args.m_Col = C1FooterGrid.MouseCol - 1
        RaiseEvent FooterClick(Me, args)
        args = Nothing
    End Sub

    Public Function GetExpressionValue(ByVal Expression As String, ByVal Row As Integer) As Object
        Return ModGrid.GetExpressionValue(Me, Expression, Row)
    End Function

    <Description(""), DefaultValue(False)> _
    Public Property ShowFilterRow() As Boolean
        Get
            Return m_ShowFilterRow
        End Get
        Set(ByVal value As Boolean)
            ' The filter row is created only when first shown. Later it is only shown or hidden,
            ' and hiding first clears it with Clear(True).
            If value Then
                If _filterRow Is Nothing Then
                    _filterRow = New FilterRow(Me)
                Else
                    _filterRow.Visible = True
                End If
            ElseIf _filterRow IsNot Nothing Then
                _filterRow.Clear(True)
                _filterRow.Visible = False
            End If
            m_ShowFilterRow = value
        End Set
    End Property

    ''' <summary>
    ''' Does nothing until ShowFilterRow has created the filter row.
    ''' </summary>
    Public Sub SetFilterRow()
        If _filterRow IsNot Nothing Then
            _filterRow.SetFilterRow()
        End If
    End Sub

    ''' <summary>
    ''' Starts an asynchronous image download the first time a visible image cell is drawn.
    ''' </summary>
    Private Sub C1FlexGrid_OwnerDrawCell(ByVal sender As Object, ByVal e As OwnerDrawCellEventArgs) Handles C1FlexGrid.OwnerDrawCell
        ' Applies only with SynLoadImage on, outside flex column 0, and to visible Image columns
        ' whose DB_EditorType is 1.
        If SynLoadImage AndAlso e.Col > 0 AndAlso m_Cols(e.Col - 1).FieldType = Column.FieldTypeEnum.Image AndAlso m_Cols(e.Col - 1).DB_EditorType = 1 AndAlso m_Cols(e.Col - 1).Visible Then
            Dim url As String = CStr(EasyFC.IsNull(C1FlexGrid.GetUserData(e.Row, e.Col), "", "", False))
            If url <> "" Then
                Dim range As CellRange = C1FlexGrid.GetMergedRange(e.Row, e.Col)
                If range.Image Is Nothing Then
                    ' The URL is the server from ImageLoadServer, then the part of
                    ' DB_TempAttachFilter that GetSubString returns for "|" and 1, then "/" and
                    ' the stored value.
                    url = EasyFC.ImageLoadServer(m_Connection) & EasyFC.GetSubString(m_Cols(e.Col - 1).DB_TempAttachFilter, "|", 1) & "/" & url
                    Dim gridCell As EasyGridCell
                    Dim loader As PictureBox = New PictureBox
                    gridCell = Cell(e.Row - C1FlexGrid.Rows.Fixed, e.Col - 1)
                    gridCell.SynImageLoader = loader
                    ' Placing the loader's initial image in the range at once makes range.Image
                    ' non-empty, so later repaints of the cell skip this block while the download
                    ' runs.
                    range.Image = loader.InitialImage
                    loader.Tag = gridCell
                    ' The cell is kept in the loader's Tag and in SynImageLoader, so the
                    ' completion handler can find where the picture goes.
                    AddHandler loader.LoadCompleted, AddressOf PictureBox_LoadCompleted
                    loader.ImageLocation = url
                    loader.LoadAsync()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves a finished download into its cell and releases the loader.
    ''' </summary>
    Private Sub PictureBox_LoadCompleted(ByVal sender As Object, ByVal e As AsyncCompletedEventArgs)
        ' With On Error Resume Next, a failing step is skipped and the remaining steps, including
        ' disposal and clearing SynImageLoader, still run.
        On Error Resume Next
        RemoveHandler CType(sender, PictureBox).LoadCompleted, AddressOf PictureBox_LoadCompleted
        Dim range As CellRange
        Dim gridCell As EasyGridCell = sender.Tag
        ' The target cell is looked up when loading completes, from the cell's row and column
        ' objects, not from the indexes used when the download started.
        range = C1FlexGrid.GetMergedRange(gridCell.rowobj.Index, gridCell.colobj.Index)
        range.Image = sender.Image
        sender.Dispose()
        sender = Nothing
        gridCell.SynImageLoader = Nothing
    End Sub

    ''' <summary>
    ''' When the inner grid is disposed, DisposeSynPic is called.
    ''' </summary>
    Private Sub C1FlexGrid_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles C1FlexGrid.Disposed
        DisposeSynPic()
    End Sub

    Private Sub EasyGrid_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both grids are raised to the same minimum height of 22, so footer rows line up with data
        ' rows.
        If C1FlexGrid.Rows.DefaultSize < 22 Then
            C1FlexGrid.Rows.DefaultSize = 22
            C1FooterGrid.Rows.DefaultSize = 22
        End If
    End Sub

#Region "Events"

    ''' <summary>
    ''' In the argument classes below, Friend fields are filled by the grid before raising an event,
    ''' and handlers read them through read-only properties. Only Cancel, AllowLostFocuse and
    ''' DefaultValue can be written back by handlers.
    ''' </summary>
    Public Class RetrieveStartEventArgs
        Friend m_strSQL As String
        Public ReadOnly Property strSQL() As String
            Get
                Return m_strSQL
            End Get
        End Property
    End Class

    Public Class AfterInsertRowEventArgs
        Friend m_NewRow As Integer
        Public ReadOnly Property NewRow() As Integer
            Get
                Return m_NewRow
            End Get
        End Property
    End Class

    Public Class BeforeDeleteRowEventArgs
        Friend m_Row As Integer
        Private m_Cancel As Boolean
        Public ReadOnly Property Row() As Integer
            Get
                Return m_Row
            End Get
        End Property
        Public Property Cancel() As Boolean
            Get
                Return m_Cancel
            End Get
            Set(ByVal Value As Boolean)
                m_Cancel = Value
            End Set
        End Property
    End Class

    Public Class AfterDeleteRowEventArgs
        Friend m_DeletedRow As Integer
        Public ReadOnly Property DeletedRow() As Integer
            Get
                Return m_DeletedRow
            End Get
        End Property
    End Class

    Public Class ItemChangedEventArgs
        Friend m_NewValue As Object, _
        m_OldValue As Object, _
        m_OriginalValue As Object, _
        m_Row As Integer, _
        m_Col As Integer


        ''' <summary>
        ''' With the parameterless constructor, values stay Nothing and row and column stay 0 until
        ''' the Friend fields are set.
        ''' </summary>
        Public Sub New()   ' Dummy
        End Sub

        Public Sub New(ByVal Row As Integer, _
                       ByVal Col As Integer, _
                       ByVal NewValue As Object, _
                       ByVal OldValue As Object, _
                       ByVal OriginalValue As Object)
            m_Row = Row
            m_Col = Col
            m_NewValue = NewValue
            m_OldValue = OldValue
            m_OriginalValue = OriginalValue
        End Sub

        Public ReadOnly Property NewValue() As Object
            Get
                Return m_NewValue
            End Get
        End Property

        Public ReadOnly Property OldValue() As Object
            Get
                Return m_OldValue
            End Get
        End Property

        Public ReadOnly Property OriginalValue() As Object
            Get
                Return m_OriginalValue
            End Get
        End Property

        Public ReadOnly Property Row() As Integer
            Get
                Return m_Row
            End Get
        End Property

        Public ReadOnly Property Col() As Integer
            Get
                Return m_Col
            End Get
        End Property

    End Class

    Public Class BeforeRowColChangeEventArgs
        Friend m_OldRow As Integer
        Friend m_OldCol As Integer
        Friend m_NewRow As Integer
        Friend m_NewCol As Integer
        Private m_Cancel As Boolean

        Public ReadOnly Property OldRow() As Integer
            Get
                Return m_OldRow
            End Get
        End Property

        Public ReadOnly Property OldCol() As Integer
            Get
                Return m_OldCol
            End Get
        End Property

        Public ReadOnly Property NewRow() As Integer
            Get
                Return m_NewRow
            End Get
        End Property

        Public ReadOnly Property NewCol() As Integer
            Get
                Return m_NewCol
            End Get
        End Property

        Public Property Cancel() As Boolean
            Get
                Return m_Cancel
            End Get
            Set(ByVal Value As Boolean)
                m_Cancel = Value
            End Set
        End Property
    End Class

    Public Class AfterRowColChangeEventArgs
        Friend m_OldRow As Integer
        Friend m_OldCol As Integer
        Friend m_NewRow As Integer
        Friend m_NewCol As Integer
        Private m_Cancel As Boolean

        Public ReadOnly Property OldRow() As Integer
            Get
                Return m_OldRow
            End Get
        End Property

        Public ReadOnly Property OldCol() As Integer
            Get
                Return m_OldCol
            End Get
        End Property

        Public ReadOnly Property NewRow() As Integer
            Get
                Return m_NewRow
            End Get
        End Property

        Public ReadOnly Property NewCol() As Integer
            Get
                Return m_NewCol
            End Get
        End Property

        Public Property Cancel() As Boolean
            Get
                Return m_Cancel
            End Get
            Set(ByVal Value As Boolean)
                m_Cancel = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Besides Cancel, a handler can set AllowLostFocuse to report whether focus may leave while
    ''' the edit is being validated.
    ''' </summary>
    Public Class ValidateEditEventArgs
        Friend m_Row As Integer
        Friend m_Col As Integer
        Friend m_OldValue As Object
        Friend m_NewValue As Object
        Private m_Cancel As Boolean
        Private m_AllowLostFocuse As Boolean

        Public ReadOnly Property Row() As Integer
            Get
                Return m_Row
            End Get
        End Property

        Public ReadOnly Property Col() As Integer
            Get
                Return m_Col
            End Get
        End Property

        Public ReadOnly Property OldValue() As Object
            Get
                Return m_OldValue
            End Get
        End Property

        Public ReadOnly Property NewValue() As Object
            Get
                Return m_NewValue
            End Get
        End Property

        Public Property Cancel() As Boolean
            Get
                Return m_Cancel
            End Get
            Set(ByVal Value As Boolean)
                m_Cancel = Value
            End Set
        End Property

        Public Property AllowLostFocuse() As Boolean
            Get
                Return m_AllowLostFocuse
            End Get
            Set(ByVal Value As Boolean)
                m_AllowLostFocuse = Value
            End Set
        End Property


    End Class

    Public Class RowColEventArgs
        Friend m_Row As Integer
        Friend m_Col As Integer
        Private m_Cancel As Boolean

        Public ReadOnly Property Row() As Integer
            Get
                Return m_Row
            End Get
        End Property

        Public ReadOnly Property Col() As Integer
            Get
                Return m_Col
            End Get
        End Property

        Public Property Cancel() As Boolean
            Get
                Return m_Cancel
            End Get
            Set(ByVal Value As Boolean)
                m_Cancel = Value
            End Set
        End Property
    End Class

    Public Class RetrieveRowEventArgs
        Friend m_Row As String

        Public ReadOnly Property Row() As Integer
            Get
                Return m_row
            End Get
        End Property
    End Class

    Public Class FooterClickEventArgs
        Friend m_Footer As Integer
        Friend m_Col As Integer

        Public ReadOnly Property Footer() As Integer
            Get
                Return m_Footer
            End Get
        End Property

        Public ReadOnly Property Col() As Integer
            Get
                Return m_Col
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A handler supplies the default by assigning this public field.
    ''' </summary>
    Public Class GetDefaultValueEventArgs
        Public DefaultValue As String
    End Class

#End Region

#Region "RowCollection"

    Partial Public Class RowCollection

        Friend m_Grid As EasyGrid
        Friend nRowState As RowState()
        Friend nDeletedRowState As RowState()

        <EditorBrowsable(EditorBrowsableState.Never)> _
        Public TailRow As Integer
        ''' <summary>
        ''' Starts at 0; it is exposed read-only through DeletedRows.
        ''' </summary>
        Friend m_DeletedRows As Integer = 0
        Dim ErrRow As Long
        Friend Event BeforeInsertRow As BeforeInsertRowEventHandler
        Friend Event AfterInsertRow As AfterInsertRowEventHandler
        Friend Event BeforeDeleteRow As BeforeDeleteRowEventHandler
        Friend Event AfterDeleteRow As AfterDeleteRowEventHandler
        Private m_BeginDelete As Boolean
        Private minDelRow As Integer

        Public Sub New(ByVal Container As EasyGrid)
            m_Grid = Container
        End Sub

        Public ReadOnly Property DeletedRows() As Integer
            Get
                Return m_DeletedRows
            End Get
        End Property

        ''' <summary>
        ''' Rebuilds the tail rows from scratch: the old ones are removed, then zero, one or two are
        ''' added depending on the footer.
        ''' </summary>
        Friend Sub SetTailRow()
            Dim i As Integer
            With m_Grid.C1FlexGrid
                .Rows.Count -= TailRow

                ' Tail rows are added only with the footer shown and the last row's bottom below
                ' the grid height, less the footer height, less 20. For example, with height 300
                ' and footer 40 the limit is 240, so a bottom of 250 adds them. The IIf inside
                ' always yields the footer height here, because m_ShowFooter is already true.
                If m_Grid.m_ShowFooter AndAlso .Rows(.Rows.Count - 1).Bottom > .Height - IIf(m_Grid.m_ShowFooter, m_Grid.C1FooterGrid.Height, 0) - 20 Then
                    ' Two tail rows when the footer's second row is visible, otherwise one.
                    TailRow = IIf(m_Grid.C1FooterGrid.Rows(1).Visible, 2, 1)
                    .Rows.Count += TailRow
                    ' The added tail rows cannot be edited.
                    For i = 1 To TailRow
                        .Rows(.Rows.Count - i).AllowEditing = False
                    Next
                Else
                    TailRow = 0
                End If
            End With
        End Sub

    End Class

#End Region

End Class
