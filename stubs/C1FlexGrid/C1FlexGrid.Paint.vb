' Stand-in for the ComponentOne grid C1.Win.C1FlexGrid (not available here): a small working replacement on WinForms with only the members this project calls.
' This file: painting with GDI+. Fixed rows/columns stay put, the frozen ones after them too, the rest scrolls.
' A cell's look is the grid style (Normal, or Fixed for fixed cells; Alternate/Frozen where they are set) overlaid
' by the column's, the row's and the cell's own style, then Highlight for selected cells.

Namespace C1.Win.C1FlexGrid

    Partial Public Class C1FlexGrid

        ''' <summary>
        ''' Paints the grid as four clipped regions: scrolling rows by scrolling columns, scrolling
        ''' rows by fixed-and-frozen columns, fixed rows by scrolling columns, then the fixed
        ''' corner. Each region's rows and columns are first gathered as Band entries, each holding
        ''' an index with its on-screen position and size. Bands of size 0 are skipped, and
        ''' scrolling bands stop at the cell area's far edge and leave out those hidden under the
        ''' fixed area. A merged range is drawn once, from its top-left cell, over the union of its
        ''' corner cells' rectangles. Text that spills into empty neighbours is drawn after every
        ''' cell of its region, so later backgrounds cannot cover it. A request to repaint one cell
        ''' repaints the whole control, and is ignored while painting or with redraw off.
        ''' </summary>
        Private Structure Band
            Public Index As Integer
            Public Pos As Integer
            Public Size As Integer
        End Structure

        Friend Sub InvalidateCell(ByVal row As Integer, ByVal col As Integer)
            If m_Painting OrElse Not m_Redraw OrElse Not IsHandleCreated Then Return
            Invalidate()
        End Sub

        Private m_Painting As Boolean
        Private m_PaintMaxLevel As Integer = -1

        ''' <summary>A cell's rectangle in client coordinates (where it is drawn now).</summary>
        Public Function GetCellRect(ByVal row As Integer, ByVal col As Integer) As Rectangle
            Return CellRect(row, col)
        End Function

        ''' <summary>The style a cell is drawn with (without the selection highlight).</summary>
        Friend Function CellStyleDisplay(ByVal row As Integer, ByVal col As Integer) As CellStyle
            Dim result As New CellStyle("", Nothing, Nothing)
            Dim isFixed As Boolean = row < m_Rows.Fixed OrElse col < m_Cols.Fixed
            If isFixed Then
                result.CopyAllFrom(m_Styles.Fixed)
                If col >= 0 AndAlso col < m_Cols.Count AndAlso m_Cols(col).m_StyleFixed IsNot Nothing Then
                    result.CopySetFrom(m_Cols(col).m_StyleFixed)
                End If
            Else
                result.CopyAllFrom(m_Styles.Normal)
                If (row - m_Rows.Fixed) Mod 2 = 1 AndAlso m_Styles.Alternate.HasOwnElements() Then result.CopySetFrom(m_Styles.Alternate)
                If (row < m_Rows.Fixed + m_Rows.Frozen OrElse col < m_Cols.Fixed + m_Cols.Frozen) AndAlso m_Styles.Frozen.HasOwnElements() Then result.CopySetFrom(m_Styles.Frozen)
                If col >= 0 AndAlso col < m_Cols.Count AndAlso m_Cols(col).m_Style IsNot Nothing Then result.CopySetFrom(m_Cols(col).m_Style)
            End If
            If row >= 0 AndAlso row < m_Rows.Count AndAlso m_Rows(row).m_Style IsNot Nothing Then result.CopySetFrom(m_Rows(row).m_Style)
            Dim ci As CellInfo = CellOf(row, col, False)
            If ci IsNot Nothing AndAlso ci.Style IsNot Nothing Then result.CopySetFrom(ci.Style)
            Return result
        End Function

        Private Function IsHighlighted(ByVal row As Integer, ByVal col As Integer) As Boolean
            If m_HighLight = HighLightEnum.Never Then Return False
            If m_HighLight = HighLightEnum.WithFocus AndAlso Not ContainsFocus Then Return False
            If row < m_Rows.Fixed OrElse col < m_Cols.Fixed OrElse m_Row < 0 Then Return False
            If m_SelectionMode = SelectionModeEnum.ListBox Then
                Return m_Rows(row).Selected
            End If
            If Not Selection.Contains(row, col) Then Return False
            ' In the default mode the cursor cell itself is not highlighted.
            If row = m_Row AndAlso col = m_Col AndAlso m_SelectionMode = SelectionModeEnum.Default Then Return False
            Return True
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            If Not m_Redraw Then Return
            m_Painting = True
            Try
                PaintGrid(e.Graphics)
            Finally
                m_Painting = False
            End Try
            MyBase.OnPaint(e)
        End Sub

        Private Sub PaintGrid(ByVal g As Graphics)
            EnsureLayout()
            m_PaintMaxLevel = If(m_Tree.Column >= 0, MaxNodeLevel(), -1)
            Dim area As Rectangle = CellArea
            Using b As New SolidBrush(m_Styles.EmptyArea.BackColor)
                g.FillRectangle(b, ClientRectangle)
            End Using
            If m_VScroll.Visible AndAlso m_HScroll.Visible Then
                g.FillRectangle(SystemBrushes.Control, m_VScroll.Left, m_HScroll.Top, m_VScroll.Width, m_HScroll.Height)
            End If
            Dim nFR As Integer = Math.Min(m_Rows.Count, m_Rows.Fixed + m_Rows.Frozen)
            Dim nFC As Integer = Math.Min(m_Cols.Count, m_Cols.Fixed + m_Cols.Frozen)
            Dim fixedRows As New List(Of Band), scrollRows As New List(Of Band)
            Dim fixedCols As New List(Of Band), scrollCols As New List(Of Band)
            For i As Integer = 0 To nFR - 1
                Dim h As Integer = m_Rows(i).HeightDisplay
                If h > 0 Then fixedRows.Add(New Band With {.Index = i, .Pos = area.Top + m_Rows(i).m_Top, .Size = h})
            Next
            Dim firstRow As Integer = FindRowAtContent(m_FixedHeight + m_ScrollY, nFR)
            If firstRow < 0 Then firstRow = nFR
            For i As Integer = firstRow To m_Rows.Count - 1
                Dim h As Integer = m_Rows(i).HeightDisplay
                If h = 0 Then Continue For
                Dim y As Integer = area.Top + m_Rows(i).m_Top - m_ScrollY
                If y >= area.Bottom Then Exit For
                If y + h <= area.Top + m_FixedHeight Then Continue For
                scrollRows.Add(New Band With {.Index = i, .Pos = y, .Size = h})
            Next
            For i As Integer = 0 To nFC - 1
                Dim w As Integer = ColDrawWidth(i)
                If w > 0 Then fixedCols.Add(New Band With {.Index = i, .Pos = area.Left + m_Cols(i).m_Left, .Size = w})
            Next
            For i As Integer = nFC To m_Cols.Count - 1
                Dim w As Integer = ColDrawWidth(i)
                If w = 0 Then Continue For
                Dim x As Integer = area.Left + m_Cols(i).m_Left - m_ScrollX
                If x >= area.Right Then Exit For
                If x + w <= area.Left + m_FixedWidth Then Continue For
                scrollCols.Add(New Band With {.Index = i, .Pos = x, .Size = w})
            Next
            Dim fixedBottom As Integer = area.Top + m_FixedHeight
            Dim fixedRight As Integer = area.Left + m_FixedWidth
            Dim state As Drawing2D.GraphicsState = g.Save()
            PaintRegion(g, scrollRows, scrollCols, Rectangle.FromLTRB(fixedRight, fixedBottom, area.Right, area.Bottom))
            PaintRegion(g, scrollRows, fixedCols, Rectangle.FromLTRB(area.Left, fixedBottom, fixedRight, area.Bottom))
            PaintRegion(g, fixedRows, scrollCols, Rectangle.FromLTRB(fixedRight, area.Top, area.Right, fixedBottom))
            PaintRegion(g, fixedRows, fixedCols, Rectangle.FromLTRB(area.Left, area.Top, fixedRight, fixedBottom))
            g.Restore(state)
            ' Where a dragged row/column would go.
            If m_DropIndex >= 0 Then
                Using p As New Pen(Color.Red, 2)
                    If m_Action = MouseAction.DragCol AndAlso m_DropIndex < m_Cols.Count Then
                        Dim x As Integer = ColX(m_DropIndex)
                        g.DrawLine(p, x, area.Top, x, area.Bottom)
                    ElseIf m_Action = MouseAction.DragRow AndAlso m_DropIndex < m_Rows.Count Then
                        Dim y As Integer = RowY(m_DropIndex)
                        g.DrawLine(p, area.Left, y, area.Right, y)
                    End If
                End Using
            End If
            PaintBorder(g)
        End Sub

        Private Sub PaintBorder(ByVal g As Graphics)
            Dim r As Rectangle = ClientRectangle
            Select Case m_BorderStyle
                Case Util.BaseControls.BorderStyleEnum.FixedSingle, Util.BaseControls.BorderStyleEnum.[Single]
                    ControlPaint.DrawBorder(g, r, SystemColors.WindowFrame, ButtonBorderStyle.Solid)
                Case Util.BaseControls.BorderStyleEnum.Fixed3D
                    ControlPaint.DrawBorder3D(g, r, Border3DStyle.Sunken)
                Case Util.BaseControls.BorderStyleEnum.Light3D
                    ControlPaint.DrawBorder3D(g, r, Border3DStyle.SunkenOuter)
            End Select
        End Sub

        Private Sub PaintRegion(ByVal g As Graphics, ByVal rows As List(Of Band), ByVal cols As List(Of Band), ByVal clip As Rectangle)
            If clip.Width <= 0 OrElse clip.Height <= 0 OrElse rows.Count = 0 OrElse cols.Count = 0 Then Return
            g.SetClip(clip)
            Dim drawn As New HashSet(Of Long)
            Dim spills As New List(Of Action)
            For Each rb As Band In rows
                For Each cb As Band In cols
                    Dim row As Integer = rb.Index, col As Integer = cb.Index
                    Dim rect As New Rectangle(cb.Pos, rb.Pos, cb.Size, rb.Size)
                    Dim mr As CellRange = GetMergedRange(row, col)
                    If Not mr.IsSingleCell Then
                        Dim key As Long = CLng(mr.r1) * 100000L + mr.c1
                        If drawn.Contains(key) Then Continue For
                        drawn.Add(key)
                        Dim tl As Rectangle = CellRect(mr.r1, mr.c1)
                        Dim br As Rectangle = CellRect(mr.r2, mr.c2)
                        rect = Rectangle.FromLTRB(tl.Left, tl.Top, br.Right, br.Bottom)
                        row = mr.r1 : col = mr.c1
                    End If
                    PaintCell(g, row, col, rect, spills)
                Next
            Next
            For Each a As Action In spills
                a()
            Next
        End Sub

        Private Sub PaintCell(ByVal g As Graphics, ByVal row As Integer, ByVal col As Integer, ByVal rect As Rectangle, ByVal spills As List(Of Action))
            Dim st As CellStyle = CellStyleDisplay(row, col)
            Dim text As String = GetDataDisplay(row, col)
            Dim img As Image = GetCellImage(row, col)
            Dim isFixed As Boolean = row < m_Rows.Fixed OrElse col < m_Cols.Fixed
            If m_DrawMode = DrawModeEnum.OwnerDraw Then
                Dim oe As New OwnerDrawCellEventArgs(row, col, g, rect, st, text, img)
                RaiseEvent OwnerDrawCell(Me, oe)
                If oe.Handled Then Return
                st = oe.Style
                text = oe.Text
                img = If(oe.Image, GetCellImage(row, col))
            End If
            Dim back As Color = st.BackColor
            Dim fore As Color = st.ForeColor
            If IsHighlighted(row, col) Then
                back = m_Styles.Highlight.BackColor
                fore = m_Styles.Highlight.ForeColor
            ElseIf row = m_Row AndAlso col = m_Col AndAlso m_Styles.Focus.HasOwnElements() AndAlso ContainsFocus Then
                If m_Styles.Focus.IsSet(StyleElementFlags.BackColor) Then back = m_Styles.Focus.BackColor
                If m_Styles.Focus.IsSet(StyleElementFlags.ForeColor) Then fore = m_Styles.Focus.ForeColor
            End If
            Using b As New SolidBrush(back)
                g.FillRectangle(b, rect)
            End Using
            ' Grid lines: right and bottom edges.
            Dim bd As CellBorder = st.Border
            If bd.Style <> BorderStyleEnum.None AndAlso bd.Width > 0 Then
                Dim bc As Color = If(isFixed AndAlso Not st.IsSet(StyleElementFlags.Border), SystemColors.ControlDark, bd.Color)
                Using p As New Pen(bc, bd.Width)
                    g.DrawLine(p, rect.Left, rect.Bottom - 1, rect.Right - 1, rect.Bottom - 1)
                    If bd.Direction <> BorderDirEnum.Horizontal Then g.DrawLine(p, rect.Right - 1, rect.Top, rect.Right - 1, rect.Bottom - 1)
                    If bd.Style = BorderStyleEnum.Double Then
                        g.DrawRectangle(p, rect.Left, rect.Top, rect.Width - 1, rect.Height - 1)
                        g.DrawRectangle(p, rect.Left + 2, rect.Top + 2, rect.Width - 5, rect.Height - 5)
                    End If
                End Using
            End If
            Dim inner As Rectangle = Rectangle.FromLTRB(rect.Left + 2, rect.Top + 1, rect.Right - 3, rect.Bottom - 2)
            ' Outline: indent and +/- box in the tree column.
            If col = m_Tree.Column AndAlso row >= m_Rows.Fixed AndAlso m_Tree.Style <> TreeStyleFlags.None Then
                Dim level As Integer = If(m_Rows(row).IsNode, m_Rows(row).Node.Level, m_PaintMaxLevel + 1)
                Dim x As Integer = rect.Left + level * m_Tree.Indent
                If m_Rows(row).IsNode AndAlso (m_Tree.Style And TreeStyleFlags.Symbols) <> 0 Then
                    Dim box As New Rectangle(x + (m_Tree.Indent - 9) \ 2, rect.Top + (rect.Height - 9) \ 2, 8, 8)
                    g.FillRectangle(Brushes.White, box)
                    g.DrawRectangle(Pens.Gray, box)
                    g.DrawLine(Pens.Black, box.Left + 2, box.Top + 4, box.Right - 2, box.Top + 4)
                    If m_Rows(row).Node.Collapsed Then g.DrawLine(Pens.Black, box.Left + 4, box.Top + 2, box.Left + 4, box.Bottom - 2)
                End If
                Dim indent As Integer = If(m_Rows(row).IsNode, x + m_Tree.Indent, x)
                inner = Rectangle.FromLTRB(Math.Min(inner.Right, Math.Max(inner.Left, indent)), inner.Top, inner.Right, inner.Bottom)
            End If
            ' Cell button of "..." lists, in the cursor cell.
            Dim list As String = If(isFixed, "", ComboListOf(row, col))
            If (list = "..." OrElse list = "|...") AndAlso row = m_Row AndAlso col = m_Col Then
                Dim br As New Rectangle(rect.Right - ButtonWidth - 1, rect.Top, ButtonWidth, rect.Height - 1)
                ControlPaint.DrawButton(g, br, ButtonState.Normal)
                TextRenderer.DrawText(g, "...", Font, br, SystemColors.ControlText, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
                inner.Width = Math.Max(0, inner.Width - ButtonWidth)
            End If
            ' Check box.
            Dim chk As CheckEnum = If(isFixed, CheckEnum.None, GetCellCheck(row, col))
            If chk <> CheckEnum.None Then
                Dim sz As Integer = 13
                Dim cx As Integer
                Select Case st.TextAlign
                    Case TextAlignEnum.CenterTop, TextAlignEnum.CenterCenter, TextAlignEnum.CenterBottom
                        cx = inner.Left + (inner.Width - sz) \ 2
                    Case TextAlignEnum.RightTop, TextAlignEnum.RightCenter, TextAlignEnum.RightBottom
                        cx = inner.Right - sz
                    Case Else
                        cx = inner.Left
                End Select
                If IsBoolCell(row, col) AndAlso (st.TextAlign = TextAlignEnum.GeneralCenter OrElse st.TextAlign = TextAlignEnum.GeneralTop) Then cx = inner.Left + (inner.Width - sz) \ 2
                Dim cbr As New Rectangle(cx, rect.Top + (rect.Height - sz) \ 2, sz, sz)
                Dim bs As ButtonState = ButtonState.Flat
                If chk = CheckEnum.Checked Then bs = bs Or ButtonState.Checked
                If chk = CheckEnum.TSGrayed Then bs = bs Or ButtonState.Inactive Or ButtonState.Checked
                ControlPaint.DrawCheckBox(g, cbr, bs)
                If IsBoolCell(row, col) Then text = ""
                If cx = inner.Left Then inner = Rectangle.FromLTRB(Math.Min(inner.Right, inner.Left + sz + 3), inner.Top, inner.Right, inner.Bottom)
            End If
            ' Image.
            If img IsNot Nothing Then
                Dim ia As ImageAlignEnum = st.ImageAlign
                Dim ir As Rectangle = ImageRect(img, inner, ia)
                Try
                    g.DrawImage(img, ir)
                Catch
                End Try
                If ia <> ImageAlignEnum.Scale AndAlso ia <> ImageAlignEnum.Stretch Then
                    If ir.Left <= inner.Left + 1 AndAlso ir.Right < inner.Right Then inner = Rectangle.FromLTRB(ir.Right + 2, inner.Top, inner.Right, inner.Bottom)
                End If
            End If
            ' Text.
            If text <> "" AndAlso inner.Width > 0 Then
                Dim align As TextAlignEnum = st.TextAlign
                Dim value As Object = GetData(row, col)
                Dim fnt As Font = st.Font
                Dim wrap As Boolean = st.WordWrap
                Dim flags As TextFormatFlags = TextFlags(align, value, wrap, isFixed)
                Dim spill As Boolean = m_AllowMerging = AllowMergingEnum.Spill AndAlso Not isFixed AndAlso Not wrap AndAlso (flags And (TextFormatFlags.Right Or TextFormatFlags.HorizontalCenter)) = 0
                If spill Then
                    Dim need As Integer = TextRenderer.MeasureText(g, text, fnt).Width
                    If need > inner.Width Then
                        Dim right As Integer = inner.Right
                        Dim c As Integer = col + 1
                        Do While right - inner.Left < need AndAlso c < m_Cols.Count
                            If m_Cols(c).Visible Then
                                Dim v As Object = GetData(row, c)
                                If v IsNot Nothing AndAlso Convert.ToString(v) <> "" Then Exit Do
                                If GetCellImage(row, c) IsNot Nothing OrElse GetCellCheck(row, c) <> CheckEnum.None Then Exit Do
                                right += ColDrawWidth(c)
                            End If
                            c += 1
                        Loop
                        If right > inner.Right Then
                            Dim sr As Rectangle = Rectangle.FromLTRB(inner.Left, inner.Top, right, inner.Bottom)
                            Dim t As String = text, f As Font = fnt, fc As Color = fore
                            spills.Add(Sub() TextRenderer.DrawText(g, t, f, sr, fc, flags))
                            Return
                        End If
                    End If
                End If
                TextRenderer.DrawText(g, text, fnt, inner, fore, flags)
            End If
            ' Focus rectangle on the cursor cell.
            If row = m_Row AndAlso col = m_Col AndAlso m_FocusRect <> FocusRectEnum.None AndAlso ContainsFocus AndAlso m_Editing Is Nothing Then
                If m_SelectionMode <> SelectionModeEnum.Row AndAlso m_SelectionMode <> SelectionModeEnum.ListBox Then
                    Dim fr As Rectangle = Rectangle.FromLTRB(rect.Left + 1, rect.Top + 1, rect.Right - 2, rect.Bottom - 2)
                    ControlPaint.DrawFocusRectangle(g, fr)
                End If
            End If
        End Sub

        Private Function MaxNodeLevel() As Integer
            Dim m As Integer = -1
            For i As Integer = m_Rows.Fixed To m_Rows.Count - 1
                Dim n As Node = m_Rows(i).m_Node
                If n IsNot Nothing AndAlso n.Level > m Then m = n.Level
            Next
            Return m
        End Function

        Private Shared Function TextFlags(ByVal align As TextAlignEnum, ByVal value As Object, ByVal wrap As Boolean, ByVal isFixed As Boolean) As TextFormatFlags
            Dim f As TextFormatFlags = TextFormatFlags.NoPrefix Or TextFormatFlags.NoPadding
            If wrap Then f = f Or TextFormatFlags.WordBreak Else f = f Or TextFormatFlags.SingleLine Or TextFormatFlags.EndEllipsis
            Select Case align
                Case TextAlignEnum.LeftTop, TextAlignEnum.LeftCenter, TextAlignEnum.LeftBottom
                    f = f Or TextFormatFlags.Left
                Case TextAlignEnum.CenterTop, TextAlignEnum.CenterCenter, TextAlignEnum.CenterBottom
                    f = f Or TextFormatFlags.HorizontalCenter
                Case TextAlignEnum.RightTop, TextAlignEnum.RightCenter, TextAlignEnum.RightBottom
                    f = f Or TextFormatFlags.Right
                Case Else
                    ' General: numbers to the right, the rest to the left.
                    Dim isNum As Boolean = Not isFixed AndAlso value IsNot Nothing AndAlso (TypeOf value Is Decimal OrElse TypeOf value Is Double OrElse TypeOf value Is Single OrElse TypeOf value Is Integer OrElse TypeOf value Is Long OrElse TypeOf value Is Short OrElse TypeOf value Is Byte)
                    f = f Or If(isNum, TextFormatFlags.Right, TextFormatFlags.Left)
            End Select
            Select Case align
                Case TextAlignEnum.LeftTop, TextAlignEnum.CenterTop, TextAlignEnum.RightTop, TextAlignEnum.GeneralTop
                    f = f Or TextFormatFlags.Top
                Case TextAlignEnum.LeftBottom, TextAlignEnum.CenterBottom, TextAlignEnum.RightBottom, TextAlignEnum.GeneralBottom
                    f = f Or TextFormatFlags.Bottom
                Case Else
                    f = f Or TextFormatFlags.VerticalCenter
            End Select
            Return f
        End Function

        Private Shared Function ImageRect(ByVal img As Image, ByVal r As Rectangle, ByVal align As ImageAlignEnum) As Rectangle
            Dim w As Integer = img.Width, h As Integer = img.Height
            Select Case align
                Case ImageAlignEnum.Stretch
                    Return r
                Case ImageAlignEnum.Scale
                    If w = 0 OrElse h = 0 Then Return r
                    Dim k As Double = Math.Min(r.Width / w, r.Height / h)
                    Dim sw As Integer = CInt(w * k), sh As Integer = CInt(h * k)
                    Return New Rectangle(r.Left + (r.Width - sw) \ 2, r.Top + (r.Height - sh) \ 2, sw, sh)
            End Select
            Dim x As Integer, y As Integer
            Select Case align
                Case ImageAlignEnum.LeftTop, ImageAlignEnum.LeftCenter, ImageAlignEnum.LeftBottom : x = r.Left
                Case ImageAlignEnum.CenterTop, ImageAlignEnum.CenterCenter, ImageAlignEnum.CenterBottom : x = r.Left + (r.Width - w) \ 2
                Case Else : x = r.Right - w
            End Select
            Select Case align
                Case ImageAlignEnum.LeftTop, ImageAlignEnum.CenterTop, ImageAlignEnum.RightTop : y = r.Top
                Case ImageAlignEnum.LeftBottom, ImageAlignEnum.CenterBottom, ImageAlignEnum.RightBottom : y = r.Bottom - h
                Case Else : y = r.Top + (r.Height - h) \ 2
            End Select
            Return New Rectangle(x, y, w, h)
        End Function

    End Class

End Namespace
