' Handles sizing, scrolling, editing and fixed/footer styling for a control that pairs a main grid
' with a footer grid, keeping the footer's column widths and horizontal scroll aligned with the
' main grid. Public row and column indices are zero-based over data only: grid column = public
' column + 1, because grid column 0 is the row-number column, and grid row = public row +
' Rows.Fixed. Column resizing is a two-step exchange. BeforeResizeColumn sets _C1Processing and
' may arm AutosizeColumn, and AfterResizeColumn consumes both. BeforeEdit captures the cell value
' that AfterEdit later writes back through the Item setter.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.ComponentModel.TypeConverter

Imports C1.Win.C1FlexGrid

Partial Public Class EasyGrid
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Raised when the user asks the grid to autosize a column; the footer column is sized first
    ''' and the flag tells AfterResizeColumn to reconcile the two widths.
    ''' </summary>
    Private Sub C1FlexGrid_BeforeAutosizeColumn(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles C1FlexGrid.BeforeAutosizeColumn
        '自动列宽完成,同步因CAPTION的原因造成的变宽----------------------------------------
        C1FooterGrid.AutoSizeCol(e.Col) : AutosizeColumn = True
    End Sub
    ''' <summary>
    ''' Col is a public data index, so Col + 1 is the grid column; passing -1 sizes the row-number
    ''' column. Both grids are autosized, then the narrower one is widened to match the wider, so
    ''' footer text is never clipped.
    ''' </summary>
    Public Sub AutoSizeCol(ByVal Col As Integer)
        C1FlexGrid.AutoSizeCol(Col + 1)
        '服备同步形状----------------------------------------
        Me.C1FooterGrid.AutoSizeCol(Col + 1)
        If Me.C1FooterGrid.Cols(Col + 1).Width > C1FlexGrid.Cols(Col + 1).Width Then
            C1FlexGrid.Cols(Col + 1).Width = Me.C1FooterGrid.Cols(Col + 1).Width
        Else
            Me.C1FooterGrid.Cols(Col + 1).Width = C1FlexGrid.Cols(Col + 1).Width
        End If
    End Sub

    ''' <summary>
    ''' With IncludedRowNumber the loop starts at -1, which maps to grid column 0. Example:
    ''' Cols.Count = 5 gives x = 0..3, which sizes grid columns 1..4.
    ''' </summary>
    Public Sub AutoSizeCols(Optional ByVal IncludedRowNumber As Boolean = False)
        Dim c As Integer = IIf(IncludedRowNumber, -1, 0)
        For x As Integer = c To C1FlexGrid.Cols.Count - 2
            Call AutoSizeCol(x)
        Next
    End Sub

    ''' <summary>
    ''' Row is a public index, offset by Rows.Fixed; the column range starts at 1, so the row-number
    ''' column does not affect the height.
    ''' </summary>
    Public Sub AutoSizeRow(ByVal Row As Integer)
        C1FlexGrid.AutoSizeRows(C1FlexGrid.Rows.Fixed + Row, 1, C1FlexGrid.Rows.Fixed + Row, C1FlexGrid.Cols.Count - 1, 1, AutoSizeFlags.None)
    End Sub
    ''' <summary>
    ''' Sizes every non-fixed row, from Rows.Fixed to the last row, over the same column range as
    ''' AutoSizeRow.
    ''' </summary>
    Public Sub AutoSizeRows()
        C1FlexGrid.AutoSizeRows(C1FlexGrid.Rows.Fixed, 1, C1FlexGrid.Rows.Count - 1, C1FlexGrid.Cols.Count - 1, 1, AutoSizeFlags.None)
    End Sub
    ''' <summary>
    ''' Setting True resizes all rows immediately; setting False leaves the current heights
    ''' unchanged.
    ''' </summary>
    <DefaultValue(False)> Public Property AutoSizeRowsHeight() As Boolean
        Get
            '返回属性值
            Return Me.m_AutoSizeRowsHeight
        End Get
        Set(ByVal Value As Boolean)
            '设置属性值
            Me.m_AutoSizeRowsHeight = Value
            If Me.m_AutoSizeRowsHeight Then AutoSizeRows()
        End Set
    End Property
    ''' <summary>
    ''' Commits any pending edit first, so the resize does not happen while an editor is open.
    ''' </summary>
    Private Sub C1FlexGrid_BeforeResizeColumn(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles C1FlexGrid.BeforeResizeColumn
        '缺省控件改变----------------------------------------
        Call FinishEditing()
        ' Translates grid indices to public ones, so a handler sees data column 0 for grid column
        ' 1.
        Dim EGCE As New RowColEventArgs() With {.m_Row = e.Row - Me.C1FlexGrid.Rows.Fixed, _
                         .m_Col = e.Col - 1}
        RaiseEvent BeforeResizeColumn(Me, EGCE)
        e.Cancel = EGCE.Cancel
        '改变列宽可能是为了撑开自动-----------------------------
        If Not e.Cancel Then BeforeResizeColWidth = C1FlexGrid.Cols(e.Col).Width
        EGCE = Nothing
        ' Marks a resize in progress; AfterResizeColumn clears it, and BeforeEdit skips capturing
        ' a value while it is set.
        _C1Processing = True
    End Sub
    Private Sub FlexGrid_AfterResizeColumn(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles C1FlexGrid.AfterResizeColumn
        ' Only after an autosize: if the footer has text in row 0 or row 1 and its column is
        ' wider, the main column takes the footer's width.
        If AutosizeColumn Then '不双击ROW分割线--------------
            With Me.C1FooterGrid
                If (Not Trim(.Item(0, e.Col)) = "" Or Not Trim(.Item(1, e.Col)) = "") AndAlso .Cols(e.Col).Width > C1FlexGrid.Cols(e.Col).Width Then
                    C1FlexGrid.Cols(e.Col).Width = .Cols(e.Col).Width
                End If
            End With
            AutosizeColumn = False
        End If
        ' Stores the new width in the column definition; grid column 0 has no m_Cols entry, hence
        ' the e.Col > 0 guard.
        If (e.Col > 0) Then m_Cols(e.Col - 1).m_Width = C1FlexGrid.Cols(e.Col).Width
        Dim EGCE As New RowColEventArgs() With {.m_Row = e.Row - Me.C1FlexGrid.Rows.Fixed, _
                         .m_Col = e.Col - 1}
        RaiseEvent AfterResizeColumn(Me, EGCE)
        e.Cancel = EGCE.Cancel
        ' Copies the width to the footer; toggling Dock off and back to Bottom forces the footer
        ' to lay out again with the new width.
        If Not e.Cancel Then
            '服备同步形状----------------------------------------
            With Me.C1FooterGrid
                .Cols(e.Col).Width = C1FlexGrid.Cols(e.Col).Width
                .Dock = Windows.Forms.DockStyle.None : .Dock = Windows.Forms.DockStyle.Bottom
            End With
        ElseIf (e.Col > 0) Then
            m_Cols(e.Col - 1).m_Width = C1FlexGrid.Cols(e.Col).Width
        End If
        EGCE = Nothing
        _C1Processing = False
        ' Ends the free-stretch mode once a resize has completed.
        Call ExtendCol(False)           '取消随意拉摆属性
    End Sub
    ''' <summary>
    ''' Only forwards the event with public indices; a handler can cancel the row resize.
    ''' </summary>
    Private Sub C1FlexGrid_BeforeResizeRow(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles C1FlexGrid.BeforeResizeRow
        Dim EGCE As New RowColEventArgs() With {.m_Row = e.Row - Me.C1FlexGrid.Rows.Fixed, _
                         .m_Col = e.Col - 1}
        RaiseEvent BeforeResizeRow(Me, EGCE)
        e.Cancel = EGCE.Cancel
        EGCE = Nothing
    End Sub
    ''' <summary>
    ''' Forwards the completed row resize with public indices, the same way as the column events.
    ''' </summary>
    Private Sub C1FlexGrid_AfterResizeRow(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles C1FlexGrid.AfterResizeRow
        Dim EGCE As New RowColEventArgs() With {.m_Row = e.Row - Me.C1FlexGrid.Rows.Fixed, _
                         .m_Col = e.Col - 1}
        RaiseEvent AfterResizeRow(Me, EGCE)
        e.Cancel = EGCE.Cancel
        EGCE = Nothing
    End Sub
    ''' <summary>
    ''' Keeps the footer scrolled horizontally with the main grid.
    ''' </summary>
    Private Sub FlexGrid_AfterScroll(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles C1FlexGrid.AfterScroll
        '第一步原因是会导致FooterGrid滚动跳回FlexGrid的col=1-------
        If Me.C1FooterGrid.ScrollPosition.X <> C1FlexGrid.ScrollPosition.X Then
            ' If the footer will not take the position, toggling its Dock forces a relayout before
            ' the final assignment below.
            Me.C1FooterGrid.ScrollPosition = C1FlexGrid.ScrollPosition
            If Me.C1FooterGrid.ScrollPosition.X <> C1FlexGrid.ScrollPosition.X Then
                With Me.C1FooterGrid
                    .Dock = Windows.Forms.DockStyle.None : .Dock = Windows.Forms.DockStyle.Bottom
                End With
            End If
        End If
        '同步滚动----------------------------------------
        Me.C1FooterGrid.ScrollPosition = C1FlexGrid.ScrollPosition
        '缺省控件改变----------------------------------------
        Call FinishEditing()
    End Sub
    ''' <summary>
    ''' The fixed style covers the header rows and the row-number column; the setter applies the
    ''' value to both grids so they look the same.
    ''' </summary>
    <DefaultValue(GetType(System.Drawing.Color), "Control"), Description("标题、行号列背景色。"), Category("外观")> _
Public Property FixedBackColor() As System.Drawing.Color
        Get
            '返回属性值
            Return C1FlexGrid.Styles.Fixed.BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            '设置属性值
            C1FlexGrid.Styles.Fixed.BackColor = Value
            Me.C1FooterGrid.Styles.Fixed.BackColor = Value
        End Set
    End Property
    <Category("外观"), Description("标题、行号列前景色。"), DefaultValue(GetType(System.Drawing.Color), "ControlText")> _
    Public Property FixedForeColor() As System.Drawing.Color
        Get
            '返回属性值
            Return C1FlexGrid.Styles.Fixed.ForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            '设置属性值
            C1FlexGrid.Styles.Fixed.ForeColor = Value
            Me.C1FooterGrid.Styles.Fixed.ForeColor = Value
        End Set
    End Property
    <Category("外观"), Description("标题、行号列字体"), DefaultValue(GetType(System.Drawing.Font), "宋体, 9pt")> _
    Public Property FixedFont() As System.Drawing.Font
        Get
            '返回属性值
            Return C1FlexGrid.Styles.Fixed.Font
        End Get
        Set(ByVal Value As System.Drawing.Font)
            '设置属性值
            C1FlexGrid.Styles.Fixed.Font = Value
            Me.C1FooterGrid.Styles.Fixed.Font = Value
        End Set
    End Property

    ''' <summary>
    ''' Footer colors and font are set on the footer grid only; the main grid is not affected.
    ''' </summary>
    <Description("脚注背景色。"), Category("外观"), DefaultValue(GetType(System.Drawing.Color), "FloralWhite")> _
    Public Property FooterBackColor() As System.Drawing.Color
        Get
            '返回属性值
            Return Me.C1FooterGrid.BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            '设置属性值
            Me.C1FooterGrid.BackColor = Value
        End Set
    End Property
    <Description("脚注前景色。"), DefaultValue(GetType(System.Drawing.Color), "WindowText"), Category("外观")> _
    Public Property FooterForeColor() As System.Drawing.Color
        Get
            '返回属性值
            Return Me.C1FooterGrid.ForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            '设置属性值
            Me.C1FooterGrid.ForeColor = Value
        End Set
    End Property
    <Description("脚注字体"), Category("外观"), DefaultValue(GetType(System.Drawing.Font), "宋体, 9pt")> _
    Public Property FooterFont() As System.Drawing.Font
        Get
            '返回属性值
            Return Me.C1FooterGrid.Font
        End Get
        Set(ByVal Value As System.Drawing.Font)
            '设置属性值
            Me.C1FooterGrid.Font = Value
        End Set
    End Property
    ''' <summary>
    ''' The stored text keeps its prefix; only the displayed text has it stripped. Example:
    ''' "&gt;A|B" gives align code 7, row 0 "A", row 1 "B"; any text after a second "|" is ignored.
    ''' </summary>
    <Description("脚注描述文本。如""合计""、""平均|合计""。若文本头字符是""<""表示靠左，""^""表示居中，"">""表示靠右，默认居中。"), DefaultValue("合计"), Category("外观")> _
    Public Property FooterText() As String
        Get
            '返回属性值
            Return m_FooterText
        End Get
        Set(ByVal Value As String)
            '设置属性值
            m_FooterText = Value
            ' Align codes: 1 for "<", 4 for "^" or no prefix, 7 for ">".
            Dim Alab As Integer, Left As String = Strings.Left(Value, 1)
            Select Case Left
                Case "<" : Alab = 1 : Value = Mid(Value, 2)
                Case "^" : Alab = 4 : Value = Mid(Value, 2)
                Case ">" : Alab = 7 : Value = Mid(Value, 2)
                Case Else : Alab = 4
            End Select
            ' If the row-number column is visible, the caption goes there. Otherwise it goes in
            ' the first visible data column that has neither Footer1 nor Footer2; if there is no
            ' such column, nothing is written.
            With Me.C1FooterGrid
                '用于选择文本------------------------------------------
                If .Cols(0).Visible Then
                    .Cols(0).TextAlign = Alab
                    Dim Footer As String() = Split(Value, "|")
                    .Item(0, 0) = Footer(0)
                    If Footer.Length > 1 Then .Item(1, 0) = Footer(1)
                Else
                    For x As Integer = 0 To Me.m_Cols.Count - 1
                        If m_Cols(x).Visible And m_Cols(x).Footer1 = "" And m_Cols(x).Footer2 = "" Then
                            .Cols(x + 1).TextAlign = Alab
                            Dim Footer As String() = Split(Value, "|")
                            .Item(0, x + 1) = Footer(0)
                            If Footer.Length > 1 Then .Item(1, x + 1) = Footer(1)
                            Exit For
                        End If
                    Next
                End If
            End With
        End Set
    End Property
    ''' <summary>
    ''' The getter rebuilds the string format that the setter accepts, joining each fixed row's text
    ''' in column 0 with "|".
    ''' </summary>
    <Description("行号列标题。若标题文本头字符是""<""表示靠左，""^""表示居中，"">""表示靠右，默认居中。"), Category("外观"), DefaultValue("序号")> _
    Public Property RowNumberCaption() As String
        Get
            '返回属性值
            Dim Caption As String = Me.C1FlexGrid.Item(0, 0)
            ' The filter row, when present, is the last fixed row and is left out. Example: 3
            ' fixed rows plus a filter row gives x = 1..1, so two captions are joined.
            For x As Integer = 1 To Me.C1FlexGrid.Rows.Fixed - 1 - IIf(Me._filterRow Is Nothing, 0, 1)
                Caption &= "|" & Me.C1FlexGrid.Item(x, 0)
            Next
            ' Center alignment gets no prefix, which matches the setter's default.
            Select Case Me.C1FlexGrid.Cols(0).TextAlignFixed
                Case TextAlignEnum.CenterCenter : Caption = Caption
                Case TextAlignEnum.LeftCenter : Caption = "<" & Caption
                Case TextAlignEnum.RightCenter : Caption = ">" & Caption
            End Select
            Return Caption
        End Get
        Set(ByVal Value As String)
            Call SetRowNumberCaption(Me, Value)
        End Set
    End Property
    ''' <summary>
    ''' Applied to column 0 of both grids so the footer's data columns stay aligned under the main
    ''' grid.
    ''' </summary>
    <Description("行号列宽度。"), Category("外观"), DefaultValue(-1)> _
    Public Property RowNumberWidth() As Integer
        Get
            '返回属性值
            Return Me.C1FlexGrid.Cols(0).Width
        End Get
        Set(ByVal Value As Integer)
            '设置属性值
            Me.C1FlexGrid.Cols(0).Width = Value
            Me.C1FooterGrid.Cols(0).Width = Value
        End Set
    End Property
    ''' <summary>
    ''' Only data cells, meaning non-fixed rows and grid columns past 0, raise the public event and
    ''' capture the prior value.
    ''' </summary>
    Private Sub C1FlexGrid_BeforeEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles C1FlexGrid.BeforeEdit
        If e.Row >= Me.C1FlexGrid.Rows.Fixed And e.Col > 0 Then
            Dim EGCE As New RowColEventArgs() With {.m_Row = e.Row - Me.C1FlexGrid.Rows.Fixed, _
                                      .m_Col = e.Col - 1}
            RaiseEvent BeforeEdit(Me, EGCE)
            ' _CancelEdit keeps the handler's decision for later code.
            e.Cancel = EGCE.Cancel : _CancelEdit = EGCE.Cancel
            EGCE = Nothing

            ' No value is captured while _C1Processing is set, during a resize or right after a
            ' check toggle. Image columns capture nothing, and Document columns capture the
            ' display text instead of the raw value.
            If Not _C1Processing Then
                If m_Cols(e.Col - 1).FieldType = Column.FieldTypeEnum.Document Then
                    BeforeEditCellValue = Me.ItemDisplay(e.Row - Me.C1FlexGrid.Rows.Fixed, e.Col - 1)
                ElseIf m_Cols(e.Col - 1).FieldType = Column.FieldTypeEnum.Image Then
                Else
                    BeforeEditCellValue = Me.Item(e.Row - Me.C1FlexGrid.Rows.Fixed, e.Col - 1, BufferNameEnum.PrimaryBuffer, True)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Me.Row below 0 means there is no current data row, so nothing is processed or raised.
    ''' </summary>
    Private Sub C1FlexGrid_AfterEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles C1FlexGrid.AfterEdit
        If Me.Row >= 0 Then
            ' Runs only when row state tracking exists and the column has no custom editor.
            If Not m_Rows.nRowState Is Nothing AndAlso Me.C1FlexGrid.Cols(e.Col).Editor Is Nothing Then
                ' Numeric input is normalized through EasyFC.GetAlabNumeric before it is read
                ' back.
                If m_Cols(Me.Col).FieldType = Column.FieldTypeEnum.Numeric Then
                    Me.FlexGrid.Item(e.Row, e.Col) = EasyFC.GetAlabNumeric(Me.FlexGrid.Item(e.Row, e.Col))
                End If
                ' BV is the edited value; the grid cell is then restored to its pre-edit value so
                ' that the Item setter below applies BV as a change.
                Dim BV As Object = Me.Item(e.Row - Me.C1FlexGrid.Rows.Fixed, e.Col - 1, BufferNameEnum.PrimaryBuffer, True)
                With Me.C1FlexGrid
                    If .GetCellCheck(e.Row, e.Col) = CheckEnum.None Then
                        .Item(e.Row, e.Col) = BeforeEditCellValue
                    Else
                        ' For check cells the new state is derived from the captured one.
                        ' BeforeEditCellValue becomes the opposite of BV, the check box is set to
                        ' match it, and _C1Processing stops the next BeforeEdit from overwriting
                        ' it.
                        If _BeforeEditCellValue Then BV = IIf(_BeforeEditCellValue = CheckEnum.Unchecked, 0, 1)
                        If BV = "0" Then BeforeEditCellValue = "1" Else BeforeEditCellValue = "0"
                        .SetCellCheck(e.Row, e.Col, IIf(BeforeEditCellValue = "1", CheckEnum.Checked, CheckEnum.Unchecked))
                        _C1Processing = True
                    End If
                End With
                Item(e.Row - Me.C1FlexGrid.Rows.Fixed, e.Col - 1, BufferNameEnum.PrimaryBuffer, True) = BV
            End If

            Dim EGCE As New RowColEventArgs() With {.m_Row = e.Row - Me.C1FlexGrid.Rows.Fixed, _
                          .m_Col = e.Col - 1}
            RaiseEvent AfterEdit(Me, EGCE)
            e.Cancel = EGCE.Cancel
        End If
    End Sub
End Class
