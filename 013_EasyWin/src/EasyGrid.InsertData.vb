Option Explicit On 
Imports System.ComponentModel
Imports C1.Win.C1FlexGrid
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Data.SqlClient
Imports System.Linq

Partial Public Class EasyGrid
    Inherits System.Windows.Forms.UserControl

#Region "Data Source"
    '定义Where子句的内容
    '0: 只包括主键列
    '1: 包括主键列及Update属性为True的列
    '2：包括主键列及修改过的列
    '组合Where语句
    Private Function BuildWhere(ByVal Row As Integer, ByVal Buffer As BufferNameEnum) As String
        ' Builds the WHERE text from ItemOriginal values, so the stored row is matched as it was
        ' read, not as it was edited. Key columns come first, in column order, and any extra
        ' columns chosen by m_WhereClause follow. Every condition is the field name, "=", and the
        ' SQLEncode'd value wrapped in the delimiter that GetMark gives for the field type.
        Dim strMark As String
        Dim I As Integer
        Dim j As Integer = 1
        Dim Where, Mark As String
        For I = 0 To m_Cols.Count - 1
            If m_Cols(I).DBKey Then
                Mark = EasyFC.GetMark(m_Cols(I).FieldType)
                Where = Where & m_Cols(I).FieldName & "=" & Mark & EasyFC.SQLEncode(Me.ItemOriginal(Row, I, Buffer)) & Mark
                Exit For
            End If
        Next

        For I = I + 1 To m_Cols.Count - 1
            If m_Cols(I).DBKey Then
                j += 1
                Mark = EasyFC.GetMark(m_Cols(I).FieldType)
                Where = Where & " And " & m_Cols(I).FieldName & "=" & Mark & EasyFC.SQLEncode(Me.ItemOriginal(Row, I, Buffer)) & Mark
            End If
        Next

        ' The extra conditions only look at non-key columns, so a key column is never written
        ' twice.
        If m_WhereClause <> WhereClauseEnum.KeyColumns Then
            For I = 0 To m_Cols.Count - 1
                If m_Cols(I).DBKey = False Then
                    Select Case m_WhereClause
                        Case WhereClauseEnum.KeyAndUpdateableColumns
                            If m_Cols(I).Update Then
                                Mark = EasyFC.GetMark(m_Cols(I).FieldType)
                                Where = Where & " And " & m_Cols(I).FieldName & "=" _
                                        & Mark & EasyFC.SQLEncode(Me.ItemOriginal(Row, I, Buffer)) & Mark
                            End If
                        ' Only primary-buffer rows can add modified columns here, because the
                        ' modified flag is read from nRowState. Deleted-buffer rows get their key
                        ' columns only.
                        Case WhereClauseEnum.KeyAndModifiedColumns
                            If Buffer = BufferNameEnum.PrimaryBuffer Then
                                If m_Rows.nRowState(Row).CellState(I).ModifiedState = ModifiedStateEnum.DataModified Then
                                    Mark = EasyFC.GetMark(m_Cols(I).FieldType)
                                    Where = Where & " And " & m_Cols(I).FieldName & "=" _
                                            & Mark & EasyFC.SQLEncode(Me.ItemOriginal(Row, I, Buffer)) & Mark
                                End If
                            End If
                    End Select
                End If
            Next
        End If
        BuildWhere = " Where " & Where
    End Function

    ''' <summary>
    ''' Deletes one stored row, matched by the WHERE text from BuildWhere. For the deleted buffer,
    ''' Row is the row's place in the deleted list. The statement runs at once on m_Connection.
    ''' </summary>
    Private Sub DeleteData(ByVal Row As Integer, ByVal Buffer As BufferNameEnum)
        ' BuildWhere's result starts with a space, so it can be appended straight after the table
        ' name.
        Dim Sql As String = "Delete from " & m_UpdateTableName & BuildWhere(Row, Buffer)
        m_Connection.Execute(Sql)
    End Sub

    ''' <summary>
    ''' Builds and runs one INSERT from the primary-buffer values of every column whose Update flag
    ''' is set. Binary values and non-numeric numbers go as parameters on m_Connection.Command, and
    ''' those parameters are used by the single Execute.
    ''' </summary>
    Private Sub InsertData(ByVal Row As Integer)
        Dim I As Integer
        Dim strMark As String
        Dim FieldList, ValuesList As String
        For I = 0 To m_Cols.Count - 1
            If m_Cols(I).Update Then
                Select Case m_Cols(I).FieldType
                    ' The text is tested as an invariant-culture Float, which allows a sign, a "."
                    ' decimal point and an exponent but no thousands separator. A value that
                    ' passes, such as "12.5" or "1", is written inline with no quotes. A value
                    ' such as "12,5" or "" is bound as an NVarChar parameter instead.
                    Case Column.FieldTypeEnum.Numeric, Column.FieldTypeEnum.Boolean
                        FieldList = FieldList & m_Cols(I).FieldName & ","
                        Dim sValue As String = CStr(Me.Item(Row, I, BufferNameEnum.PrimaryBuffer, True))
                        Dim dValue As Decimal
                        If Decimal.TryParse(sValue, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, dValue) Then
                            ValuesList = ValuesList & sValue & ","
                        Else
                            ValuesList = ValuesList & AddTextParameter(m_Cols(I).FieldName, sValue) & ","
                        End If
                    ' An empty date leaves the column out of both lists, so the database fills it
                    ' with the column default or NULL.
                    Case Column.FieldTypeEnum.Date
                        If CStr(Me.Item(Row, I, BufferNameEnum.PrimaryBuffer, True)) <> "" Then
                            FieldList = FieldList & m_Cols(I).FieldName & ","
                            ValuesList = ValuesList & "'" & EasyFC.SQLEncode(CStr(Me.Item(Row, I, BufferNameEnum.PrimaryBuffer, True))) & "',"
                        End If
                    ' With the Standard editor, the cell's user data is bound as an Image
                    ' parameter. Any other editor stores a file name in the column.
                    Case Column.FieldTypeEnum.Document
                        Dim sFileName As String
                        FieldList = FieldList & m_Cols(I).FieldName & ","
                        If m_Cols(I).DB_EditorType = Column.EditorTypeEnum.Standard Then
                            ValuesList = ValuesList & "@" & m_Cols(I).FieldName & ","
                            Dim parImage As Object = m_Connection.NewParameter("@" & m_Cols(I).FieldName, SqlDbType.Image)
                            parImage.Value = Me.Item(Row, I, BufferNameEnum.PrimaryBuffer, True)
                            If parImage.Value Is Nothing Then parImage.Value = DBNull.Value
                            m_Connection.Command.Parameters.Add(parImage)
                            parImage = Nothing
                        Else
                            ' A new GUID name keeps only the extension of the current value, so
                            ' "a.pdf" becomes "<guid>.pdf". The other branch keeps the existing
                            ' base name and takes only the extension from the current value. An
                            ' empty value stores an empty name.
                            If Me.Item(Row, I, BufferNameEnum.PrimaryBuffer, True) <> "" Then
                                If Me.Item(Row, I, BufferNameEnum.PrimaryBuffer) = "" Then '只有在刚刚插入的时候,与后台缓冲不一样,该列为空(因为只能插入一行)
                                    Dim myGUID As Guid = Guid.NewGuid
                                    sFileName = myGUID.ToString & System.IO.Path.GetExtension(CStr(Me.Item(Row, I, BufferNameEnum.PrimaryBuffer, True)))
                                Else
                                    sFileName = System.IO.Path.GetFileNameWithoutExtension(CStr(Me.Item(Row, I, BufferNameEnum.PrimaryBuffer))) & System.IO.Path.GetExtension(CStr(Me.Item(Row, I, BufferNameEnum.PrimaryBuffer, True)))
                                End If
                            Else
                                sFileName = ""
                            End If
                            ValuesList = ValuesList & "'" & EasyFC.SQLEncode(sFileName) & "',"
                            ' The chosen name goes back into the cell through the Item setter, so
                            ' the grid shows the name that was stored in the database.
                            Me.Item(Row, I, BufferNameEnum.PrimaryBuffer, True) = sFileName
                        End If
                    Case Column.FieldTypeEnum.Image
                        Dim buffer() As Byte
                        Dim sFileName As String
                        FieldList = FieldList & m_Cols(I).FieldName & ","
                        If m_Cols(I).DB_EditorType = Column.EditorTypeEnum.Standard Then
                            ValuesList = ValuesList & "@" & m_Cols(I).FieldName & ","
                            Dim parImage As Object = m_Connection.NewParameter("@" & m_Cols(I).FieldName, SqlDbType.Image)
                            ' The bytes come straight from the grid's user data at the same
                            ' offsets Item uses: the row plus the fixed rows, and the column plus
                            ' 1. Item is not used here, because for Standard image columns it
                            ' returns the cell image.
                            buffer = CType(Me.FlexGrid.GetUserData(Row + Me.FlexGrid.Rows.Fixed, I + 1), Byte())
                            If Not buffer Is Nothing Then
                                parImage.Value = buffer
                            Else
                                parImage.Value = DBNull.Value
                            End If
                            m_Connection.Command.Parameters.Add(parImage)
                            parImage = Nothing
                        Else
                            ' The same file-name rule as for Document columns applies here.
                            If Me.Item(Row, I, BufferNameEnum.PrimaryBuffer, True) <> "" Then
                                If Me.Item(Row, I, BufferNameEnum.PrimaryBuffer) = "" Then '只有在刚刚插入的时候,与后台缓冲不一样,该列为空(因为只能插入一行)
                                    Dim myGUID As Guid = Guid.NewGuid
                                    sFileName = myGUID.ToString & System.IO.Path.GetExtension(CStr(Me.Item(Row, I, BufferNameEnum.PrimaryBuffer, True)))
                                Else
                                    sFileName = System.IO.Path.GetFileNameWithoutExtension(CStr(Me.Item(Row, I, BufferNameEnum.PrimaryBuffer))) & System.IO.Path.GetExtension(CStr(Me.Item(Row, I, BufferNameEnum.PrimaryBuffer, True)))
                                End If
                            Else
                                sFileName = ""
                            End If
                            ValuesList = ValuesList & "'" & EasyFC.SQLEncode(sFileName) & "',"
                            Me.Item(Row, I, BufferNameEnum.PrimaryBuffer, True) = sFileName
                        End If
                    ' Any other type is written inline, with its GetMark delimiter around the
                    ' SQLEncode'd value.
                    Case Else
                        FieldList = FieldList & m_Cols(I).FieldName & ","
                        strMark = EasyFC.GetMark(m_Cols(I).FieldType)
                        ValuesList = ValuesList & strMark & EasyFC.SQLEncode(Me.Item(Row, I, BufferNameEnum.PrimaryBuffer, True)) & strMark & ","
                End Select
            End If
        Next
        ' Each branch leaves a trailing comma, which Left removes from both lists. For example,
        ' the columns Name and Qty give "Insert Into T(Name,Qty)Values('x',3)". When no column was
        ' added, nothing is run and no parameter is cleared.
        If FieldList <> "" Then
            FieldList = "Insert Into " & m_UpdateTableName & "(" & Microsoft.VisualBasic.Left(FieldList, Len(FieldList) - 1)
            ValuesList = Microsoft.VisualBasic.Left(ValuesList, Len(ValuesList) - 1)
            FieldList = FieldList & ")Values(" & ValuesList & ")"
            m_Connection.Execute(FieldList)
            ' The parameters are cleared after running, so the next statement on the shared
            ' command does not carry this row's values.
            m_Connection.Command.Parameters.Clear()
        End If
    End Sub

    ''' <summary>
    ''' The parameter name is "@" plus the field name, so each field can give at most one parameter
    ''' per statement. The returned placeholder is what goes into the VALUES list.
    ''' </summary>
    Private Function AddTextParameter(ByVal FieldName As String, ByVal Value As String) As String
        Dim parText As Object = m_Connection.NewParameter("@" & FieldName, SqlDbType.NVarChar)
        parText.Value = Value
        m_Connection.Command.Parameters.Add(parText)
        Return "@" & FieldName
    End Function
#End Region

#Region "Flexgrid Event"
    Private Sub C1FlexGrid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles C1FlexGrid.MouseDown
        ' While _C1Processing is True, mouse events are not forwarded. Both Before-freeze handlers
        ' set it.
        If _C1Processing = False Then
            ' Only clicks below the bottom edge of the last fixed row are forwarded, so a header
            ' click raises nothing. With no fixed rows, the bottom of row 0 is used.
            If e.Y > C1FlexGrid.Rows(CType(IIf(C1FlexGrid.Rows.Fixed > 0, C1FlexGrid.Rows.Fixed - 1, 0), Integer)).Bottom Then   '点击列头不触发任何事件
                RaiseEvent MouseDown(Me, e)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Forwarded under the same _C1Processing rule as MouseDown, but with no check on the header
    ''' area.
    ''' </summary>
    Private Sub C1FlexGrid_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles C1FlexGrid.MouseMove
        If _C1Processing = False Then
            RaiseEvent MouseMove(Me, e)
        End If
    End Sub

    Private Sub C1FlexGrid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles C1FlexGrid.MouseUp
        If _C1Processing = False Then
            RaiseEvent MouseUp(Me, e)
        End If
    End Sub
#End Region

#Region "Design Time"
    <Browsable(False)> _
    Public ReadOnly Property MouseRow() As Integer
        Get
            ' Converts to a data row index. For example, with one fixed row, grid row 3 gives 2. A
            ' pointer over the header gives a negative value.
            With C1FlexGrid
                Return .MouseRow - .Rows.Fixed
            End With
        End Get
    End Property
    <Browsable(False)> _
    Public ReadOnly Property MouseCol() As Integer
        Get
            ' Grid column 0 holds no data, so grid column 1 is data column 0.
            With C1FlexGrid
                Return .MouseCol - 1
            End With
        End Get
    End Property

    ''' <summary>
    ''' Shadows hides the UserControl BorderStyle, so the setting goes to the inner grid instead.
    ''' </summary>
    <Description("边框类型。"), DefaultValue(GetType(C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum), "Fixed3D"), Category("外观")> _
    Public Shadows Property BorderStyle() As C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum
        Get
            Return C1FlexGrid.BorderStyle
        End Get
        Set(ByVal Value As C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum)
            C1FlexGrid.BorderStyle = Value
        End Set
    End Property
    <DefaultValue(GetType(FocusRectEnum), "Light"), Category("外观")> _
    Public Shadows Property FocusRect() As FocusRectEnum
        Get
            Return C1FlexGrid.FocusRect
        End Get
        Set(ByVal Value As FocusRectEnum)
            C1FlexGrid.FocusRect = Value
        End Set
    End Property

    <Category("外观"), DefaultValue(GetType(HighLightEnum), "Always")> _
    Public Shadows Property HighLight() As HighLightEnum
        Get
            Return m_HighLight
        End Get
        Set(ByVal Value As HighLightEnum)
            ' Transparent is sent to the inner grid as the value 0, while m_HighLight keeps the
            ' value as set, so the getter returns Transparent.
            If Value = HighLightEnum.Transparent Then '透明色
                C1FlexGrid.HighLight = CType(0, C1.Win.C1FlexGrid.HighLightEnum)
            Else
                ' Other values are converted to the inner grid's enum by their numeric value.
                C1FlexGrid.HighLight = Value
            End If
            m_HighLight = Value
        End Set
    End Property

    ''' <summary>
    ''' The highlight colours live only in the inner grid's Highlight style; there is no field for
    ''' them here.
    ''' </summary>
    <Category("外观"), Description("高亮显示背景色。"), DefaultValue(GetType(Color), "LightBlue")> _
    Public Property HighlightBackColor() As Color
        Get
            Return C1FlexGrid.Styles.Highlight.BackColor
        End Get
        Set(ByVal Value As Color)
            C1FlexGrid.Styles.Highlight.BackColor = Value
        End Set
    End Property

    <Category("外观"), Description("高亮显示前景色。"), DefaultValue(GetType(Color), "WindowText")> _
    Public Property HighlightForeColor() As Color
        Get
            Return C1FlexGrid.Styles.Highlight.ForeColor
        End Get
        Set(ByVal Value As Color)
            C1FlexGrid.Styles.Highlight.ForeColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Alternate-row colours are held by the inner grid's Alternate style.
    ''' </summary>
    <Category("外观"), Description("交替显示背景色。"), DefaultValue(GetType(Color), "Window")> _
    Public Property AlternateBackColor() As Color
        Get
            Return C1FlexGrid.Styles.Alternate.BackColor
        End Get
        Set(ByVal Value As Color)
            C1FlexGrid.Styles.Alternate.BackColor = Value
        End Set
    End Property

    <Category("外观"), Description("交替显示前景色。"), DefaultValue(GetType(Color), "WindowText")> _
    Public Property AlternateForeColor() As Color
        Get
            Return C1FlexGrid.Styles.Alternate.ForeColor
        End Get
        Set(ByVal Value As Color)
            C1FlexGrid.Styles.Alternate.ForeColor = Value
        End Set
    End Property

    <Category("外观"), Description("空白区背景色。"), DefaultValue(GetType(Color), "Window")> _
    Public Property EmptyAreaBackColor() As Color
        Get
            Return C1FlexGrid.Styles.EmptyArea.BackColor
        End Get
        Set(ByVal Value As Color)
            C1FlexGrid.Styles.EmptyArea.BackColor = Value
        End Set
    End Property

    <Category("外观")> _
    Public ReadOnly Property Styles() As CellStyleCollection
        Get
            Return C1FlexGrid.Styles
        End Get
    End Property

    ''' <summary>
    ''' This is the string form of the inner grid's styles. It is hidden from the property grid and
    ''' from IntelliSense, but it stays public.
    ''' </summary>
    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
    Public Property StyleInfo() As String
        Get
            Return C1FlexGrid.StyleInfo
        End Get
        Set(ByVal Value As String)
            C1FlexGrid.StyleInfo = Value
        End Set
    End Property
    ''' <summary>
    ''' Footer styles belong to the separate footer grid, not to the main grid.
    ''' </summary>
    <Category("外观")> _
    Public ReadOnly Property FootStyles() As CellStyleCollection
        Get
            Return C1FooterGrid.Styles
        End Get
    End Property

    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
    Public Property FootStyleInfo() As String
        Get
            Return C1FooterGrid.StyleInfo
        End Get
        Set(ByVal Value As String)
            C1FooterGrid.StyleInfo = Value
        End Set
    End Property

#End Region

#Region "Events"

    '当Rows AfterDeleteRow时触发该事件
    Private Sub m_Rows_AfterDeleteRow(ByVal Row As Integer) Handles m_Rows.AfterDeleteRow
        ' After the delete is reported, an empty grid (current row -1) also raises
        ' AfterRowColChange. That event gives new row -1 and old row 0, with the column unchanged.
        Dim e As New AfterDeleteRowEventArgs
        e.m_DeletedRow = Row
        RaiseEvent AfterDeleteRow(Me, e)
        e = Nothing
        If Me.Row = -1 Then
            Dim ec As New AfterRowColChangeEventArgs
            ec.m_NewRow = -1
            ec.m_NewCol = Col
            ec.m_OldRow = 0
            ec.m_OldCol = Col
            RaiseEvent AfterRowColChange(Me, ec)
            ec = Nothing
        End If
    End Sub

    '当Rows BeforeDeleteRow时触发该事件
    Private Sub m_Rows_BeforeDeleteRow(ByVal Row As Integer, ByRef Cancel As Boolean) Handles m_Rows.BeforeDeleteRow
        Dim e As New BeforeDeleteRowEventArgs
        e.m_Row = Row
        RaiseEvent BeforeDeleteRow(Me, e)
        ' Cancel is ByRef, so the handler's choice goes back to m_Rows and can stop the delete.
        Cancel = e.Cancel
        e = Nothing
    End Sub

    '当Rows AfterInsertRow时触发该事件
    Private Sub m_Rows_AfterInsertRow(ByVal Row As Integer) Handles m_Rows.AfterInsertRow
        Dim e As New AfterInsertRowEventArgs
        e.m_NewRow = Row
        RaiseEvent AfterInsertRow(Me, e)
        e = Nothing
    End Sub

    '当Rows BeforeInsertRow时触发该事件
    Private Sub m_Rows_BeforeInsertRow(ByRef Cancel As Boolean) Handles m_Rows.BeforeInsertRow
        ' No row index exists yet before an insert, so plain CancelEventArgs is enough.
        Dim e As New ComponentModel.CancelEventArgs
        RaiseEvent BeforeInsertRow(Me, e)
        Cancel = e.Cancel
        e = Nothing
    End Sub

    '当FlexGrid BeforeDragColumn时触发该事件
    Private Sub C1FlexGrid_BeforeDragColumn(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.DragRowColEventArgs) Handles C1FlexGrid.BeforeDragColumn
        ' Grid coordinates become data coordinates: the row minus the fixed rows, and the column
        ' and target position minus 1. The handler's Cancel is then copied back to the grid.
        Dim ec As New C1.Win.C1FlexGrid.DragRowColEventArgs(e.Row - C1FlexGrid.Rows.Fixed, _
                                                            e.Col - 1, e.Position - 1)
        RaiseEvent BeforeDragColumn(Me, ec)
        e.Cancel = ec.Cancel
        ec = Nothing
    End Sub

    '当FlexGrid BeforeDragRow时触发该事件
    Private Sub C1FlexGrid_BeforeDragRow(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.DragRowColEventArgs) Handles C1FlexGrid.BeforeDragRow
        ' A row may only be dropped among the data rows, between the fixed rows and the last
        ' TailRow rows. For example, with 1 fixed row, 10 rows and a TailRow of 1, positions 1 to
        ' 8 are allowed. Any other position is cancelled without raising the event.
        If e.Position >= C1FlexGrid.Rows.Fixed And e.Position < C1FlexGrid.Rows.Count - m_Rows.TailRow Then
            Dim er As New C1.Win.C1FlexGrid.DragRowColEventArgs(e.Row - C1FlexGrid.Rows.Fixed, _
                                        e.Col - 1, e.Position - C1FlexGrid.Rows.Fixed)
            RaiseEvent BeforeDragRow(Me, er)
            e.Cancel = er.Cancel
            er = Nothing
        Else
            e.Cancel = True
        End If
    End Sub

    '当FlexGrid BeforeFreezeColumn时触发该事件
    Private Sub C1FlexGrid_BeforeFreezeColumn(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles C1FlexGrid.BeforeFreezeColumn
        Dim ec As New RowColEventArgs
        ec.m_Row = e.Row - C1FlexGrid.Rows.Fixed
        ec.m_Col = e.Col - 1
        RaiseEvent BeforeFreezeColumn(Me, ec)
        e.Cancel = ec.Cancel
        ec = Nothing
        ' This is set after the event even when it is cancelled. From then on, mouse events stop
        ' being forwarded.
        _C1Processing = True
    End Sub

    '当FlexGrid BeforeFreezeRow时触发该事件
    Private Sub C1FlexGrid_BeforeFreezeRow(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles C1FlexGrid.BeforeFreezeRow
        Dim er As New RowColEventArgs
        er.m_Row = e.Row - C1FlexGrid.Rows.Fixed
        er.m_Col = e.Col - 1
        RaiseEvent BeforeFreezeRow(Me, er)
        e.Cancel = er.Cancel
        er = Nothing
        ' The same _C1Processing rule applies as for freezing a column.
        _C1Processing = True
    End Sub

    '当FlexGrid ChangeEdit时触发该事件
    Private Sub C1FlexGrid_ChangeEdit(ByVal sender As Object, ByVal e As System.EventArgs) Handles C1FlexGrid.ChangeEdit
        RaiseEvent ChangeEdit(Me, e)
    End Sub

    Private Sub EasyGrid_CursorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.CursorChanged
        ' Both inner grids take the control's cursor, so it looks the same over the data area and
        ' the footer.
        Me.C1FlexGrid.Cursor = Me.Cursor
        Me.C1FooterGrid.Cursor = Me.Cursor
    End Sub
    '当C1FlexGrid的任何按钮单击时，抛出
    Private Sub C1FlexGrid_CellButtonClick(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles C1FlexGrid.CellButtonClick
        Dim CellButtonClickEventArgs As New RowColEventArgs
        ' Button clicks are reported in data coordinates, and the handler's Cancel goes back to
        ' the grid.
        CellButtonClickEventArgs.m_Row = e.Row - Me.C1FlexGrid.Rows.Fixed
        CellButtonClickEventArgs.m_Col = e.Col - 1
        RaiseEvent CellButtonClick(Me, CellButtonClickEventArgs)
        e.Cancel = CellButtonClickEventArgs.Cancel
        CellButtonClickEventArgs = Nothing
    End Sub
#End Region
End Class
