' Stand-in for the grid library C1.Win.C1FlexGrid (not available here): a block of cells (rows r1..r2, columns c1..c2) of one grid.

Namespace C1.Win.C1FlexGrid

    Public Structure CellRange
        Public r1 As Integer
        Public c1 As Integer
        Public r2 As Integer
        Public c2 As Integer
        Friend m_Grid As C1FlexGrid

        Friend Sub New(ByVal grid As C1FlexGrid, ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer)
            m_Grid = grid
            r1 = row1
            c1 = col1
            r2 = row2
            c2 = col2
        End Sub

        ''' <summary>
        ''' These four properties and Contains are Friend in this stub, so only code in this
        ''' assembly can call them, whereas C1FlexGrid exposes TopRow, BottomRow, LeftCol, RightCol
        ''' and Contains as public members of CellRange.
        ''' </summary>
        Friend ReadOnly Property TopRow() As Integer
            Get
                Return Math.Min(r1, r2)
            End Get
        End Property

        Friend ReadOnly Property BottomRow() As Integer
            Get
                Return Math.Max(r1, r2)
            End Get
        End Property

        Friend ReadOnly Property LeftCol() As Integer
            Get
                Return Math.Min(c1, c2)
            End Get
        End Property

        Friend ReadOnly Property RightCol() As Integer
            Get
                Return Math.Max(c1, c2)
            End Get
        End Property

        Public ReadOnly Property IsSingleCell() As Boolean
            Get
                Return r1 = r2 AndAlso c1 = c2
            End Get
        End Property

        ''' <summary>True when both corners are cells of the grid.</summary>
        Public ReadOnly Property IsValid() As Boolean
            Get
                If m_Grid Is Nothing Then Return False
                Return r1 >= 0 AndAlso r2 >= 0 AndAlso c1 >= 0 AndAlso c2 >= 0 AndAlso _
                    r1 < m_Grid.Rows.Count AndAlso r2 < m_Grid.Rows.Count AndAlso c1 < m_Grid.Cols.Count AndAlso c2 < m_Grid.Cols.Count
            End Get
        End Property

        Friend Function Contains(ByVal row As Integer, ByVal col As Integer) As Boolean
            Return row >= TopRow AndAlso row <= BottomRow AndAlso col >= LeftCol AndAlso col <= RightCol
        End Function

        ''' <summary>The image of the top-left cell; setting it sets every cell.</summary>
        Public Property Image() As Image
            Get
                Return m_Grid.GetCellImage(TopRow, LeftCol)
            End Get
            Set(ByVal value As Image)
                For r As Integer = TopRow To BottomRow
                    For c As Integer = LeftCol To RightCol
                        m_Grid.SetCellImage(r, c, value)
                    Next
                Next
            End Set
        End Property

        ''' <summary>The cells' display texts, columns separated by tabs and rows by new lines; setting it fills the cells from such text.</summary>
        Public Property Clip() As String
            Get
                Dim sb As New System.Text.StringBuilder
                For r As Integer = TopRow To BottomRow
                    If r > TopRow Then sb.Append(vbCr)
                    For c As Integer = LeftCol To RightCol
                        If c > LeftCol Then sb.Append(vbTab)
                        sb.Append(m_Grid.GetDataDisplay(r, c))
                    Next
                Next
                Return sb.ToString()
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then value = ""
                Dim lines() As String = value.Replace(vbCrLf, vbCr).Replace(vbLf, vbCr).Split(CChar(vbCr))
                For i As Integer = 0 To lines.Length - 1
                    Dim r As Integer = TopRow + i
                    If r > BottomRow OrElse r >= m_Grid.Rows.Count Then Exit For
                    Dim parts() As String = lines(i).Split(CChar(vbTab))
                    For j As Integer = 0 To parts.Length - 1
                        Dim c As Integer = LeftCol + j
                        If c > RightCol OrElse c >= m_Grid.Cols.Count Then Exit For
                        m_Grid.SetData(r, c, If(parts(j) = "", Nothing, parts(j)))
                    Next
                Next
            End Set
        End Property

    End Structure

End Namespace
