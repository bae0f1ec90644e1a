' Stand-in for the ComponentOne grid C1.Win.C1FlexGrid (not available here): a small working replacement on WinForms with only the members this project calls.
' This file: sorting, subtotals and the outline (node rows that collapse), merged cells, and sizing rows/columns to their contents.

Namespace C1.Win.C1FlexGrid

    Partial Public Class C1FlexGrid

#Region "Sorting"

        ''' <summary>Header click: BeforeSort (may cancel or sort itself), the sort, AfterSort.</summary>
        Private Sub SortByHeader(ByVal col As Integer)
            Dim order As SortFlags = If(m_Cols(col).Sort = SortFlags.Ascending, SortFlags.Descending, SortFlags.Ascending)
            Dim e As New SortColEventArgs(col, order)
            RaiseEvent BeforeSort(Me, e)
            If e.Cancel Then Return
            If Not e.Handled Then Sort(e.Order, col)
            RaiseEvent AfterSort(Me, New SortColEventArgs(col, e.Order))
        End Sub

        Public Sub Sort(ByVal order As SortFlags, ByVal col As Integer)
            Sort(order, col, col)
        End Sub

        ''' <summary>Sorts the scrollable rows by columns col1..col2 (a stable sort).</summary>
        Public Sub Sort(ByVal order As SortFlags, ByVal col1 As Integer, ByVal col2 As Integer)
            Sort(order, m_Rows.Fixed, m_Rows.Count - 1, col1, col2)
        End Sub

        Private Sub Sort(ByVal order As SortFlags, ByVal row1 As Integer, ByVal row2 As Integer, ByVal col1 As Integer, ByVal col2 As Integer)
            If row2 <= row1 Then Return
            FinishEditing(True)
            ' Only the Descending bit of the order is read, so other SortFlags such as IgnoreCase
            ' or AsDisplayed change nothing in this stub, whereas C1FlexGrid honours them when it
            ' compares cells.
            Dim desc As Boolean = (order And SortFlags.Descending) <> 0
            Dim cols As New List(Of Column)
            For c As Integer = Math.Min(col1, col2) To Math.Max(col1, col2)
                If c >= 0 AndAlso c < m_Cols.Count Then
                    cols.Add(m_Cols(c))
                    m_Cols(c).Sort = If(desc, SortFlags.Descending, SortFlags.Ascending)
                End If
            Next
            Dim cursorRow As Row = If(m_Row >= 0 AndAlso m_Row < m_Rows.Count, m_Rows(m_Row), Nothing)
            Dim part As List(Of Row) = m_Rows.m_List.GetRange(row1, row2 - row1 + 1)
            Dim keyed As New List(Of KeyValuePair(Of Integer, Row))
            For i As Integer = 0 To part.Count - 1
                keyed.Add(New KeyValuePair(Of Integer, Row)(i, part(i)))
            Next
            keyed.Sort(Function(a As KeyValuePair(Of Integer, Row), b As KeyValuePair(Of Integer, Row)) As Integer
                           For Each c As Column In cols
                               Dim ca As CellInfo = a.Value.Cell(c, False)
                               Dim cb As CellInfo = b.Value.Cell(c, False)
                               Dim r As Integer = CompareValues(If(ca Is Nothing, Nothing, ca.Data), If(cb Is Nothing, Nothing, cb.Data))
                               If r <> 0 Then Return If(desc, -r, r)
                           Next
                           Return a.Key.CompareTo(b.Key)
                       End Function)
            For i As Integer = 0 To keyed.Count - 1
                m_Rows.m_List(row1 + i) = keyed(i).Value
            Next
            m_Rows.Renumber(row1)
            If cursorRow IsNot Nothing Then
                m_Row = cursorRow.Index
                m_RowSel = m_Row
            End If
            LayoutChanged()
        End Sub

        ''' <summary>Empty values first; numbers and dates by value; the rest as text.</summary>
        Friend Shared Function CompareValues(ByVal a As Object, ByVal b As Object) As Integer
            Dim ea As Boolean = a Is Nothing OrElse TypeOf a Is DBNull OrElse (TypeOf a Is String AndAlso CStr(a) = "")
            Dim eb As Boolean = b Is Nothing OrElse TypeOf b Is DBNull OrElse (TypeOf b Is String AndAlso CStr(b) = "")
            If ea OrElse eb Then Return If(ea, 0, 1) - If(eb, 0, 1)
            If TypeOf a Is Date AndAlso TypeOf b Is Date Then Return CDate(a).CompareTo(CDate(b))
            Dim da As Double, db As Double
            If IsNumber(a, da) AndAlso IsNumber(b, db) Then Return da.CompareTo(db)
            Return String.Compare(Convert.ToString(a), Convert.ToString(b), StringComparison.CurrentCulture)
        End Function

        Private Shared Function IsNumber(ByVal v As Object, ByRef d As Double) As Boolean
            If TypeOf v Is String Then Return Double.TryParse(CStr(v), d)
            If TypeOf v Is Boolean Then d = If(CBool(v), 1, 0) : Return True
            If TypeOf v Is IConvertible AndAlso Not TypeOf v Is Date AndAlso Not TypeOf v Is Char Then
                Try
                    d = Convert.ToDouble(v)
                    Return True
                Catch
                End Try
            End If
            Return False
        End Function

#End Region

#Region "Subtotals and outline"

        ''' <summary>The column that shows node captions: the tree column, else the first scrollable one.</summary>
        Friend Function TreeCaptionCol() As Integer
            If m_Tree.Column >= 0 AndAlso m_Tree.Column < m_Cols.Count Then Return m_Tree.Column
            Return Math.Min(m_Cols.Fixed, m_Cols.Count - 1)
        End Function

        ''' <summary>With AggregateEnum.Clear: removes all subtotal rows.</summary>
        Public Sub Subtotal(ByVal aggregate As AggregateEnum)
            If aggregate = AggregateEnum.Clear Then
                FinishEditing(True)
                For i As Integer = m_Rows.Count - 1 To m_Rows.Fixed Step -1
                    If m_Rows(i).IsNode Then m_Rows.m_List.RemoveAt(i)
                Next
                For Each r As Row In m_Rows.m_List
                    r.m_Collapsed = False
                Next
                m_Rows.Renumber(0)
                RowsChanged()
            End If
        End Sub

        ''' <summary>
        ''' Adds a node row (of the given outline level) for each run of data rows that agree in the columns
        ''' Cols.Fixed..groupOn (groupOn -1: one run of all rows), above or below the run (SubtotalPosition).
        ''' The row shows caption ({0} = the run's value in groupOn) and the aggregate of column totalOn.
        ''' A second call for the same level and run reuses its node row, so several columns can be totalled.
        ''' </summary>
        Public Sub Subtotal(ByVal aggregate As AggregateEnum, ByVal level As Integer, ByVal groupOn As Integer, ByVal totalOn As Integer, ByVal caption As String)
            If aggregate = AggregateEnum.Clear Then
                Subtotal(aggregate)
                Return
            End If
            FinishEditing(True)
            If caption Is Nothing Then caption = "{0}"
            Dim below As Boolean = (m_SubtotalPosition = SubtotalPositionEnum.BelowData)
            Dim captionCol As Integer = TreeCaptionCol()
            ' The runs of data rows (rows that are not nodes).
            Dim runs As New List(Of List(Of Row))
            Dim current As List(Of Row) = Nothing
            Dim prev As Row = Nothing
            For i As Integer = m_Rows.Fixed To m_Rows.Count - 1
                Dim r As Row = m_Rows(i)
                If r.IsNode Then
                    ' a node of a higher (smaller) level closes the run
                    If r.Node.Level < level AndAlso current IsNot Nothing Then
                        current = Nothing
                        prev = Nothing
                    End If
                    Continue For
                End If
                If current Is Nothing OrElse (prev IsNot Nothing AndAlso Not SameGroup(prev, r, groupOn)) Then
                    current = New List(Of Row)
                    runs.Add(current)
                End If
                current.Add(r)
                prev = r
            Next
            If groupOn < 0 AndAlso runs.Count > 1 Then
                ' one run of all data rows
                Dim all As New List(Of Row)
                For Each run As List(Of Row) In runs
                    all.AddRange(run)
                Next
                runs.Clear()
                runs.Add(all)
            End If
            For Each run As List(Of Row) In runs
                If run.Count = 0 Then Continue For
                Dim node As Row = FindNodeFor(run, level, below)
                If node Is Nothing Then
                    Dim at As Integer
                    If below Then
                        at = run(run.Count - 1).Index + 1
                        ' after the deeper nodes that close this run
                        Do While at < m_Rows.Count AndAlso m_Rows(at).IsNode AndAlso m_Rows(at).Node.Level > level
                            at += 1
                        Loop
                    Else
                        at = run(0).Index
                        Do While at - 1 >= m_Rows.Fixed AndAlso m_Rows(at - 1).IsNode AndAlso m_Rows(at - 1).Node.Level > level
                            at -= 1
                        Loop
                    End If
                    node = New Row(Me)
                    node.m_Node = New Node(node, level)
                    m_Rows.m_List.Insert(at, node)
                    m_Rows.Renumber(at)
                    node.m_Style = m_Styles(CellStyleEnum.Subtotal0 + Math.Max(0, Math.Min(5, level)))
                    Dim groupValue As Object = Nothing
                    If groupOn >= 0 AndAlso groupOn < m_Cols.Count Then
                        Dim gi As CellInfo = run(0).Cell(m_Cols(groupOn), False)
                        If gi IsNot Nothing Then groupValue = gi.Data
                    End If
                    Dim text As String = caption
                    Try
                        text = String.Format(caption, FormatValue(groupValue, run(0).Index, Math.Max(0, groupOn)))
                    Catch
                    End Try
                    If captionCol >= 0 Then node.Cell(m_Cols(captionCol), True).Data = text
                    If groupOn >= 0 AndAlso groupOn <> captionCol AndAlso groupOn < m_Cols.Count Then node.Cell(m_Cols(groupOn), True).Data = groupValue
                End If
                If aggregate <> AggregateEnum.None AndAlso totalOn >= 0 AndAlso totalOn < m_Cols.Count AndAlso totalOn <> captionCol Then
                    node.Cell(m_Cols(totalOn), True).Data = AggregateRun(aggregate, run, m_Cols(totalOn))
                End If
            Next
            RowsChanged()
        End Sub

        Private Function SameGroup(ByVal a As Row, ByVal b As Row, ByVal groupOn As Integer) As Boolean
            If groupOn < 0 Then Return True
            For c As Integer = Math.Min(m_Cols.Fixed, groupOn) To Math.Min(groupOn, m_Cols.Count - 1)
                Dim ca As CellInfo = a.Cell(m_Cols(c), False)
                Dim cb As CellInfo = b.Cell(m_Cols(c), False)
                If CompareValues(If(ca Is Nothing, Nothing, ca.Data), If(cb Is Nothing, Nothing, cb.Data)) <> 0 Then Return False
            Next
            Return True
        End Function

        ''' <summary>The node row of this level that already stands next to the run (between it and other data).</summary>
        Private Function FindNodeFor(ByVal run As List(Of Row), ByVal level As Integer, ByVal below As Boolean) As Row
            Dim i As Integer
            If below Then
                i = run(run.Count - 1).Index + 1
                Do While i < m_Rows.Count AndAlso m_Rows(i).IsNode
                    If m_Rows(i).Node.Level = level Then Return m_Rows(i)
                    If m_Rows(i).Node.Level < level Then Exit Do
                    i += 1
                Loop
            Else
                i = run(0).Index - 1
                Do While i >= m_Rows.Fixed AndAlso m_Rows(i).IsNode
                    If m_Rows(i).Node.Level = level Then Return m_Rows(i)
                    If m_Rows(i).Node.Level < level Then Exit Do
                    i -= 1
                Loop
            End If
            Return Nothing
        End Function

        Private Function AggregateRun(ByVal fn As AggregateEnum, ByVal run As List(Of Row), ByVal col As Column) As Object
            Dim sum As Double, n As Integer, cnt As Integer
            For Each r As Row In run
                Dim ci As CellInfo = r.Cell(col, False)
                Dim v As Object = If(ci Is Nothing, Nothing, ci.Data)
                If v IsNot Nothing AndAlso Not TypeOf v Is DBNull AndAlso Convert.ToString(v) <> "" Then cnt += 1
                Dim d As Double
                If v IsNot Nothing AndAlso IsNumber(v, d) Then
                    sum += d
                    n += 1
                End If
            Next
            ' Only Sum, Count and Average are computed here; any other aggregate, such as Max or
            ' Min, gives Nothing in this stub, unlike C1FlexGrid, which computes those values for
            ' the subtotal row.
            Select Case fn
                Case AggregateEnum.Sum : Return sum
                Case AggregateEnum.Count : Return cnt
                Case AggregateEnum.Average : Return If(n = 0, 0.0, sum / n)
            End Select
            Return Nothing
        End Function

        ''' <summary>Hides the rows inside collapsed nodes (and shows the others).</summary>
        Friend Sub ApplyOutline()
            Dim below As Boolean = (m_SubtotalPosition = SubtotalPositionEnum.BelowData)
            For Each r As Row In m_Rows.m_List
                r.m_Collapsed = False
            Next
            Dim n As Integer = m_Rows.Count
            For i As Integer = m_Rows.Fixed To n - 1
                Dim r As Row = m_Rows(i)
                If r.m_Node Is Nothing OrElse Not r.m_Node.Collapsed Then Continue For
                Dim lvl As Integer = r.m_Node.Level
                If below Then
                    Dim j As Integer = i - 1
                    Do While j >= m_Rows.Fixed
                        Dim o As Row = m_Rows(j)
                        If o.m_Node IsNot Nothing AndAlso o.m_Node.Level <= lvl Then Exit Do
                        o.m_Collapsed = True
                        j -= 1
                    Loop
                Else
                    Dim j As Integer = i + 1
                    Do While j < n
                        Dim o As Row = m_Rows(j)
                        If o.m_Node IsNot Nothing AndAlso o.m_Node.Level <= lvl Then Exit Do
                        o.m_Collapsed = True
                        j += 1
                    Loop
                End If
            Next
            If m_Row >= 0 AndAlso m_Row < n AndAlso m_Rows(m_Row).m_Collapsed Then
                Dim i As Integer = m_Row
                Do While i > m_Rows.Fixed AndAlso m_Rows(i).m_Collapsed
                    i -= 1
                Loop
                m_Row = i : m_RowSel = i
            End If
            LayoutChanged()
        End Sub

#End Region

#Region "Merging"

        ''' <summary>
        ''' The block of cells merged with this one (the cell itself when it is not merged). Equal neighbouring texts merge
        ''' down a column whose AllowMerging is set and across a row whose AllowMerging is set (the callers set it on
        ''' header rows for captions split with "|"). FixedOnly and Spill merge only fixed cells; Spill also lets long text
        ''' of scrollable cells run on into empty neighbours (the callers' data columns allow merging by default, and
        ''' switch to RestrictRows/Free when they want data merged).
        ''' </summary>
        Public Function GetMergedRange(ByVal row As Integer, ByVal col As Integer) As CellRange
            Return GetMergedRange(row, col, True)
        End Function

        Public Function GetMergedRange(ByVal row As Integer, ByVal col As Integer, ByVal clip As Boolean) As CellRange
            Dim cr As New CellRange(Me, row, col, row, col)
            If row < 0 OrElse col < 0 OrElse row >= m_Rows.Count OrElse col >= m_Cols.Count Then Return cr
            Select Case m_AllowMerging
                ' Custom gives only the cell itself in this stub, while C1FlexGrid, with
                ' AllowMergingEnum.Custom, merges the ranges held in its MergedRanges collection.
                Case AllowMergingEnum.None, AllowMergingEnum.Custom
                    Return cr
                Case AllowMergingEnum.FixedOnly, AllowMergingEnum.Spill
                    If row >= m_Rows.Fixed AndAlso col >= m_Cols.Fixed Then Return cr
            End Select
            Dim text As String = MergeText(row, col)
            If text = "" Then Return cr
            If m_Cols(col).AllowMerging Then
                Do While cr.r1 - 1 >= 0 AndAlso SameArea(cr.r1 - 1, row, True) AndAlso CanMergeV(cr.r1 - 1, cr.r1, col, text)
                    cr.r1 -= 1
                Loop
                Do While cr.r2 + 1 < m_Rows.Count AndAlso SameArea(cr.r2 + 1, row, True) AndAlso CanMergeV(cr.r2 + 1, cr.r2, col, text)
                    cr.r2 += 1
                Loop
            End If
            If cr.r1 = cr.r2 AndAlso m_Rows(row).AllowMerging Then
                Do While cr.c1 - 1 >= 0 AndAlso SameArea(cr.c1 - 1, col, False) AndAlso CanMergeH(row, cr.c1 - 1, text)
                    cr.c1 -= 1
                Loop
                Do While cr.c2 + 1 < m_Cols.Count AndAlso SameArea(cr.c2 + 1, col, False) AndAlso CanMergeH(row, cr.c2 + 1, text)
                    cr.c2 += 1
                Loop
            End If
            Return cr
        End Function

        Private Function MergeText(ByVal row As Integer, ByVal col As Integer) As String
            Dim ci As CellInfo = m_Rows(row).Cell(m_Cols(col), False)
            If ci Is Nothing OrElse ci.Data Is Nothing Then Return ""
            Return FormatValue(ci.Data, row, col)
        End Function

        ''' <summary>Fixed and scrollable cells never merge with each other.</summary>
        Private Function SameArea(ByVal a As Integer, ByVal b As Integer, ByVal rows As Boolean) As Boolean
            Dim f As Integer = If(rows, m_Rows.Fixed, m_Cols.Fixed)
            Return (a < f) = (b < f)
        End Function

        Private Function CanMergeV(ByVal other As Integer, ByVal neighbour As Integer, ByVal col As Integer, ByVal text As String) As Boolean
            If Not m_Rows(other).IsShown Then Return False
            If MergeText(other, col) <> text Then Return False
            If m_AllowMerging = AllowMergingEnum.RestrictRows Then
                ' the merging columns to the left must agree on these rows too
                For c As Integer = col - 1 To 0 Step -1
                    If Not m_Cols(c).AllowMerging OrElse Not SameArea(c, col, False) Then Continue For
                    If MergeText(other, c) <> MergeText(neighbour, c) Then Return False
                Next
            End If
            Return True
        End Function

        Private Function CanMergeH(ByVal row As Integer, ByVal other As Integer, ByVal text As String) As Boolean
            If Not m_Cols(other).Visible Then Return False
            If MergeText(row, other) <> text Then Return False
            Return True
        End Function

#End Region

#Region "Sizing to contents"

        Public Sub AutoSizeCol(ByVal col As Integer)
            AutoSizeCols(0, col, m_Rows.Count - 1, col, 0, AutoSizeFlags.None)
        End Sub

        Public Sub AutoSizeCols()
            AutoSizeCols(0, 0, m_Rows.Count - 1, m_Cols.Count - 1, 0, AutoSizeFlags.None)
        End Sub

        ''' <summary>Sets the columns' widths to their widest text in the rows given.</summary>
        Public Sub AutoSizeCols(ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer, ByVal extraSpace As Integer, ByVal flags As AutoSizeFlags)
            Using g As Graphics = CreateGraphics()
                For c As Integer = Math.Max(0, col1) To Math.Min(col2, m_Cols.Count - 1)
                    If (flags And AutoSizeFlags.IgnoreHidden) <> 0 AndAlso Not m_Cols(c).Visible Then Continue For
                    Dim w As Integer = 0
                    For r As Integer = Math.Max(0, row1) To Math.Min(row2, m_Rows.Count - 1)
                        If (flags And AutoSizeFlags.IgnoreHidden) <> 0 AndAlso Not m_Rows(r).IsShown Then Continue For
                        Dim s As String = GetDataDisplay(r, c)
                        Dim extra As Integer = 0
                        If GetCellCheck(r, c) <> CheckEnum.None Then extra += 16
                        If GetCellImage(r, c) IsNot Nothing Then extra += GetCellImage(r, c).Width
                        If s = "" AndAlso extra = 0 Then Continue For
                        Dim sz As SizeF = g.MeasureString(s, CellStyleDisplay(r, c).Font)
                        w = Math.Max(w, CInt(Math.Ceiling(sz.Width)) + extra + 6)
                    Next
                    If w > 0 Then m_Cols(c).Width = w + extraSpace
                Next
            End Using
        End Sub

        Public Sub AutoSizeRow(ByVal row As Integer)
            AutoSizeRows(row, 0, row, m_Cols.Count - 1, 0, AutoSizeFlags.None)
        End Sub

        Public Sub AutoSizeRows()
            AutoSizeRows(0, 0, m_Rows.Count - 1, m_Cols.Count - 1, 0, AutoSizeFlags.None)
        End Sub

        ''' <summary>Sets the rows' heights to their tallest (wrapped) text, within Rows.MinSize/MaxSize.</summary>
        Public Sub AutoSizeRows(ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer, ByVal extraSpace As Integer, ByVal flags As AutoSizeFlags)
            Using g As Graphics = CreateGraphics()
                For r As Integer = Math.Max(0, row1) To Math.Min(row2, m_Rows.Count - 1)
                    Dim h As Integer = 0
                    For c As Integer = Math.Max(0, col1) To Math.Min(col2, m_Cols.Count - 1)
                        ' The flags argument goes unread in this method, so hidden columns are
                        ' always skipped and hidden rows are still sized, whereas in C1FlexGrid
                        ' AutoSizeFlags such as IgnoreHidden decide which rows and columns are
                        ' measured.
                        If Not m_Cols(c).Visible Then Continue For
                        Dim s As String = GetDataDisplay(r, c)
                        Dim st As CellStyle = CellStyleDisplay(r, c)
                        Dim sz As SizeF
                        If st.WordWrap Then
                            sz = g.MeasureString(If(s = "", "X", s), st.Font, Math.Max(1, ColDrawWidth(c) - 4))
                        Else
                            sz = g.MeasureString(If(s = "", "X", s), st.Font)
                        End If
                        h = Math.Max(h, CInt(Math.Ceiling(sz.Height)) + 4)
                        If GetCellImage(r, c) IsNot Nothing Then h = Math.Max(h, GetCellImage(r, c).Height + 2)
                    Next
                    h += extraSpace
                    If m_Rows.MinSize > 0 Then h = Math.Max(h, m_Rows.MinSize)
                    If m_Rows.MaxSize > 0 Then h = Math.Min(h, m_Rows.MaxSize)
                    If h > 0 Then m_Rows(r).m_Height = h
                Next
            End Using
            LayoutChanged()
        End Sub

#End Region

    End Class

End Namespace
