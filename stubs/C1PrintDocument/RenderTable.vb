' Stand-in for the ComponentOne print document library C1.C1PrintDocument (not available here): the table
' (RenderTable with header, body and footer rows, columns, cells with text, pictures, spans and styles)
' and the RenderText the project calls. A table lays itself out in hundredths of an inch: column widths as
' set, row heights as set or measured from the cells' text.
Imports System.Drawing

Namespace C1.C1PrintDocument

    ''' <summary>A text with its style (a table cell's content, a page header's text).</summary>
    Public Class RenderText
        Private m_Text As String = ""
        Private ReadOnly m_Style As New C1DocStyle()

        Public Sub New()
        End Sub

        Public Sub New(ByVal doc As C1PrintDocument)
        End Sub

        Public Property Text As String
            Get
                Return m_Text
            End Get
            Set(ByVal v As String)
                m_Text = If(v, "")
            End Set
        End Property

        ''' <summary>The text's own style; assigning a style copies its settings.</summary>
        Public Property Style As C1DocStyle
            Get
                Return m_Style
            End Get
            Set(ByVal v As C1DocStyle)
                m_Style.CopyFrom(v)
            End Set
        End Property
    End Class

    Public Class RenderTableCell
        Private ReadOnly m_Text As New RenderText()
        Private ReadOnly m_Style As New C1DocStyle()
        Private ReadOnly m_CellStyle As New C1DocStyle()
        Private m_SpanCols As Integer = 1
        Private m_SpanRows As Integer = 1

        Public ReadOnly Property RenderText As RenderText
            Get
                Return m_Text
            End Get
        End Property

        ''' <summary>The cell's own style (background picture, borders).</summary>
        Public ReadOnly Property Style As C1DocStyle
            Get
                Return m_Style
            End Get
        End Property

        Public Property StyleTableCell As C1DocStyle
            Get
                Return m_CellStyle
            End Get
            Set(ByVal v As C1DocStyle)
                m_CellStyle.CopyFrom(v)
            End Set
        End Property

        Public Property SpanColumns As Integer
            Get
                Return m_SpanCols
            End Get
            Set(ByVal v As Integer)
                m_SpanCols = Math.Max(1, v)
            End Set
        End Property

        Public Property SpanRows As Integer
            Get
                Return m_SpanRows
            End Get
            Set(ByVal v As Integer)
                m_SpanRows = Math.Max(1, v)
            End Set
        End Property

        ''' <summary>Kept for the caller; the cell takes its row's height and its columns' width.</summary>
        Public Property Height As Double
        Public Property Width As Double
        Public Property HeightManagement As LengthManagementRuleEnum
        Public Property WidthManagement As LengthManagementRuleEnum
    End Class

    Public Class RenderTableRow
        Friend ReadOnly Cells As New Dictionary(Of Integer, RenderTableCell)
        Friend Area As RenderTableArea
        Private m_Height As Double
        Private m_Auto As Boolean = True

        ''' <summary>The fixed height, or with AutoHeight the height the cells' text needs. Setting it fixes it.</summary>
        Public Property Height As Double
            Get
                If m_Auto Then Return Area.MeasureRow(Me)
                Return m_Height
            End Get
            Set(ByVal v As Double)
                m_Height = v
                m_Auto = False
            End Set
        End Property

        Public Property AutoHeight As Boolean
            Get
                Return m_Auto
            End Get
            Set(ByVal v As Boolean)
                m_Auto = v
            End Set
        End Property

        ''' <summary>The row's width: the table's.</summary>
        Public ReadOnly Property Width As Double
            Get
                Return Area.Table.TableWidth()
            End Get
        End Property
    End Class

    Public Class RenderTableRowCollection
        Private ReadOnly m_Area As RenderTableArea
        Friend ReadOnly List As New List(Of RenderTableRow)

        Friend Sub New(ByVal area As RenderTableArea)
            m_Area = area
        End Sub

        ''' <summary>Adds a row at the end and returns its index.</summary>
        Public Function Add() As Integer
            List.Add(New RenderTableRow With {.Area = m_Area})
            Return List.Count - 1
        End Function

        Public Sub AddSome(ByVal count As Integer)
            For i As Integer = 1 To count
                Add()
            Next
        End Sub

        Public Sub RemoveAt(ByVal index As Integer)
            List.RemoveAt(index)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As RenderTableRow
            Get
                Return List(index)
            End Get
        End Property
    End Class

    ''' <summary>The header, body or footer of a table.</summary>
    Public Class RenderTableArea
        Friend ReadOnly Table As RenderTable
        Private ReadOnly m_Rows As RenderTableRowCollection
        Private ReadOnly m_Style As New C1DocStyle()

        Friend Sub New(ByVal table As RenderTable)
            Me.Table = table
            m_Rows = New RenderTableRowCollection(Me)
        End Sub

        Public ReadOnly Property Rows As RenderTableRowCollection
            Get
                Return m_Rows
            End Get
        End Property

        Public Property StyleTableCell As C1DocStyle
            Get
                Return m_Style
            End Get
            Set(ByVal v As C1DocStyle)
                m_Style.CopyFrom(v)
            End Set
        End Property

        ''' <summary>For the header: repeat it on each page the table continues on.</summary>
        Public Property Reprint As Boolean

        ''' <summary>The cell at a row and column; a row not (yet) added gives a cell that is not kept.</summary>
        Public ReadOnly Property Cell(ByVal row As Integer, ByVal col As Integer) As RenderTableCell
            Get
                If row < 0 OrElse row >= m_Rows.Count Then Return New RenderTableCell()
                Dim r As RenderTableRow = m_Rows(row)
                Dim c As RenderTableCell = Nothing
                If Not r.Cells.TryGetValue(col, c) Then
                    c = New RenderTableCell()
                    r.Cells(col) = c
                End If
                Return c
            End Get
        End Property

        Friend Function Resolve(ByVal c As RenderTableCell, ByVal col As Integer) As ResolvedStyle
            Dim colStyle As C1DocStyle = Nothing
            If col < Table.Columns.Count Then colStyle = Table.Columns(col).StyleTableCell
            Return ResolvedStyle.Resolve(c.RenderText.Style, c.StyleTableCell, c.Style, colStyle, m_Style, Table.StyleTableCell)
        End Function

        ''' <summary>The height the row's single-row cells need; at least one line.</summary>
        Friend Function MeasureRow(ByVal r As RenderTableRow) As Double
            Dim widths As Single() = Table.ColumnWidths()
            Dim h As Single = 0
            For c As Integer = 0 To widths.Length - 1
                Dim cell As RenderTableCell = Nothing
                r.Cells.TryGetValue(c, cell)
                If cell IsNot Nothing AndAlso cell.SpanRows > 1 Then Continue For
                Dim w As Single = widths(c)
                If cell IsNot Nothing Then
                    For k As Integer = c + 1 To Math.Min(widths.Length - 1, c + cell.SpanColumns - 1)
                        w += widths(k)
                    Next
                End If
                Dim st As ResolvedStyle = Resolve(If(cell, New RenderTableCell()), c)
                h = Math.Max(h, TextLayout.Measure(If(cell Is Nothing, "", cell.RenderText.Text), st, w))
            Next
            If widths.Length = 0 Then h = TextLayout.Measure("", ResolvedStyle.Resolve(m_Style, Table.StyleTableCell), 100)
            Return h
        End Function

        Friend Function Height() As Double
            Dim h As Double = 0
            For Each r As RenderTableRow In m_Rows.List
                h += r.Height
            Next
            Return h
        End Function
    End Class

    Public Class RenderTableColumn
        Private ReadOnly m_Style As New C1DocStyle()

        ''' <summary>Width in hundredths of an inch (0 = share what the table leaves).</summary>
        Public Property Width As Double

        Public Property StyleTableCell As C1DocStyle
            Get
                Return m_Style
            End Get
            Set(ByVal v As C1DocStyle)
                m_Style.CopyFrom(v)
            End Set
        End Property
    End Class

    Public Class RenderTableColumnCollection
        Friend ReadOnly List As New List(Of RenderTableColumn)

        Public Function Add() As Integer
            List.Add(New RenderTableColumn())
            Return List.Count - 1
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As RenderTableColumn
            Get
                Return List(index)
            End Get
        End Property
    End Class

    ''' <summary>A table of header, body and footer rows drawn into a document.</summary>
    Public Class RenderTable
        Implements IDisposable

        Private ReadOnly m_Doc As C1PrintDocument
        Private ReadOnly m_Header As RenderTableArea
        Private ReadOnly m_Body As RenderTableArea
        Private ReadOnly m_Footer As RenderTableArea
        Private ReadOnly m_Columns As New RenderTableColumnCollection()
        Private ReadOnly m_Style As New C1DocStyle()
        Private ReadOnly m_CellStyle As New C1DocStyle()

        Public Sub New(ByVal doc As C1PrintDocument)
            m_Doc = doc
            m_Header = New RenderTableArea(Me)
            m_Body = New RenderTableArea(Me)
            m_Footer = New RenderTableArea(Me)
        End Sub

        Public ReadOnly Property Header As RenderTableArea
            Get
                Return m_Header
            End Get
        End Property

        Public ReadOnly Property Body As RenderTableArea
            Get
                Return m_Body
            End Get
        End Property

        Public ReadOnly Property Footer As RenderTableArea
            Get
                Return m_Footer
            End Get
        End Property

        Public ReadOnly Property Columns As RenderTableColumnCollection
            Get
                Return m_Columns
            End Get
        End Property

        ''' <summary>The table's own style: its outer border and background.</summary>
        Public ReadOnly Property Style As C1DocStyle
            Get
                Return m_Style
            End Get
        End Property

        ''' <summary>The style every cell starts from; assigning a style copies its settings.</summary>
        Public Property StyleTableCell As C1DocStyle
            Get
                Return m_CellStyle
            End Get
            Set(ByVal v As C1DocStyle)
                m_CellStyle.CopyFrom(v)
            End Set
        End Property

        ''' <summary>Height of all header, body and footer rows.</summary>
        Public ReadOnly Property ActualContentHeight As Double
            Get
                Return m_Header.Height() + m_Body.Height() + m_Footer.Height()
            End Get
        End Property

        Friend Function ColumnWidths() As Single()
            Dim n As Integer = m_Columns.Count
            Dim w(n - 1) As Single
            Dim fixedSum As Single = 0, unset As Integer = 0
            For i As Integer = 0 To n - 1
                w(i) = CSng(Math.Max(0, m_Columns(i).Width))
                If w(i) > 0 Then fixedSum += w(i) Else unset += 1
            Next
            If unset > 0 Then
                Dim avail As Single = If(m_Doc Is Nothing, 650, m_Doc.PrintableAreaSize.Width)
                Dim share As Single = Math.Max(50, (avail - fixedSum) / unset)
                For i As Integer = 0 To n - 1
                    If w(i) <= 0 Then w(i) = share
                Next
            End If
            Return w
        End Function

        Friend Function TableWidth() As Double
            Dim s As Double = 0
            For Each x As Single In ColumnWidths()
                s += x
            Next
            Return s
        End Function

        ''' <summary>Draws rows of the table at a position: the header rows, body rows [first, last] and, with the last body row, the footer.</summary>
        Friend Function Layout(ByVal x As Single, ByVal y As Single, ByVal withHeader As Boolean, ByVal first As Integer, ByVal last As Integer, ByVal withFooter As Boolean, ByVal items As List(Of DrawItem)) As Single
            Dim widths As Single() = ColumnWidths()
            Dim y0 As Single = y
            If withHeader Then y = LayoutArea(m_Header, 0, m_Header.Rows.Count - 1, widths, x, y, items)
            y = LayoutArea(m_Body, first, last, widths, x, y, items)
            If withFooter Then y = LayoutArea(m_Footer, 0, m_Footer.Rows.Count - 1, widths, x, y, items)
            Dim frame As ResolvedStyle = ResolvedStyle.Resolve(m_Style)
            frame.PadTop = 0 : frame.PadBottom = 0 : frame.PadLeft = 0 : frame.PadRight = 0
            frame.BackColor = Color.Transparent
            If y > y0 Then items.Add(New BoxItem With {.Rect = New RectangleF(x, y0, CSng(TableWidth()), y - y0), .Content = "", .Style = frame})
            Return y - y0
        End Function

        Private Function LayoutArea(ByVal area As RenderTableArea, ByVal first As Integer, ByVal last As Integer, ByVal widths As Single(), ByVal x As Single, ByVal y As Single, ByVal items As List(Of DrawItem)) As Single
            Dim n As Integer = widths.Length
            If n = 0 Then Return y
            first = Math.Max(0, first)
            last = Math.Min(area.Rows.Count - 1, last)
            If last < first Then Return y
            Dim heights(last - first) As Single
            Dim tops(last - first) As Single
            Dim yy As Single = y
            For r As Integer = first To last
                heights(r - first) = CSng(area.Rows(r).Height)
                tops(r - first) = yy
                yy += heights(r - first)
            Next
            Dim lefts(n) As Single
            lefts(0) = x
            For c As Integer = 0 To n - 1
                lefts(c + 1) = lefts(c) + widths(c)
            Next
            Dim covered As New HashSet(Of Long)
            For r As Integer = first To last
                For c As Integer = 0 To n - 1
                    If covered.Contains(CLng(r) * 100000 + c) Then Continue For
                    Dim cell As RenderTableCell = Nothing
                    area.Rows(r).Cells.TryGetValue(c, cell)
                    Dim sc As Integer = 1, sr As Integer = 1
                    If cell IsNot Nothing Then
                        sc = Math.Min(cell.SpanColumns, n - c)
                        sr = Math.Min(cell.SpanRows, last - r + 1)
                    End If
                    For rr As Integer = r To r + sr - 1
                        For cc As Integer = c To c + sc - 1
                            covered.Add(CLng(rr) * 100000 + cc)
                        Next
                    Next
                    Dim h As Single = 0
                    For rr As Integer = r To r + sr - 1
                        h += heights(rr - first)
                    Next
                    Dim rect As New RectangleF(lefts(c), tops(r - first), lefts(c + sc) - lefts(c), h)
                    Dim st As ResolvedStyle = area.Resolve(If(cell, New RenderTableCell()), c)
                    items.Add(New BoxItem With {.Rect = rect, .Content = If(cell Is Nothing, "", cell.RenderText.Text), .Style = st, .Picture = st.BackImage, .PictureAlign = st.BackImageAlign})
                    If c + sc < n Then items.Add(New LineItem With {.X1 = rect.Right, .Y1 = rect.Top, .X2 = rect.Right, .Y2 = rect.Bottom, .Line = st.GridVert})
                    If c > 0 Then items.Add(New LineItem With {.X1 = rect.Left, .Y1 = rect.Top, .X2 = rect.Left, .Y2 = rect.Bottom, .Line = st.GridVert})
                    items.Add(New LineItem With {.X1 = rect.Left, .Y1 = rect.Bottom, .X2 = rect.Right, .Y2 = rect.Bottom, .Line = st.GridHorz})
                    items.Add(New LineItem With {.X1 = rect.Left, .Y1 = rect.Top, .X2 = rect.Right, .Y2 = rect.Top, .Line = st.GridHorz})
                Next
            Next
            Return yy
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
