' Wraps a grid control and a footer grid so that each logical Column maps to one column in each,
' at grid index column index + 1. Column reads and writes style, selection, sort and position
' through its m_Grid and m_Index fields. ColumnCollection fills these fields in its insert hook,
' then adds the matching grid and footer columns and resizes the per-row CellState arrays. On
' remove or clear it shrinks the grids and those arrays in step, so column counts stay equal
' across the list, both grids and every row state.
Option Explicit On

Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports Easy
Imports Easy.Win.FC

Partial Public Class EasyGrid
	Inherits System.Windows.Forms.UserControl

    Partial Public Class Column

        ''' <summary>
        ''' Each member takes its value from the grid library's TextAlignEnum, so a value can be
        ''' cast straight to the grid's alignment type.
        ''' </summary>
        Enum AlignEnum
            Left = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            Center = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            Right = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
        End Enum

        ''' <summary>
        ''' Get reads only the main grid column's style. Set writes the main, fixed and footer
        ''' styles together so the header, cells and footer match. Passing the default font clears
        ''' the font element instead of storing it, so these columns fall back to the inherited
        ''' font.
        ''' </summary>
        <System.ComponentModel.DefaultValue(GetType(System.Drawing.Font), "宋体, 9pt")> Public Property Font As System.Drawing.Font
            Get
                Return m_Grid.C1FlexGrid.Cols(m_Index + 1).StyleNew.Font
            End Get
            Set(ByVal Value As System.Drawing.Font)
                Dim fFont As System.Drawing.FontConverter = New System.Drawing.FontConverter()
                ' The font is compared as its converted string, so any Font instance equal to the
                ' DefaultValue text counts as the default.
                If fFont.ConvertToString(Value) = "宋体, 9pt" Then
                    m_Grid.C1FlexGrid.Cols(m_Index + 1).StyleNew.Clear(C1.Win.C1FlexGrid.StyleElementFlags.Font)
                    m_Grid.C1FlexGrid.Cols(m_Index + 1).StyleFixedNew.Clear(C1.Win.C1FlexGrid.StyleElementFlags.Font)
                    m_Grid.C1FooterGrid.Cols(m_Index + 1).StyleNew.Clear(C1.Win.C1FlexGrid.StyleElementFlags.Font)
                Else
                    m_Grid.C1FlexGrid.Cols(m_Index + 1).StyleNew.Font = Value
                    m_Grid.C1FlexGrid.Cols(m_Index + 1).StyleFixedNew.Font = Value
                    m_Grid.C1FooterGrid.Cols(m_Index + 1).StyleNew.Font = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Image is set to 6, so the numbering skips 5, and Document and Color follow as 7 and 8.
        ''' </summary>
        Enum FieldTypeEnum
            [Object]
            [String]
            Numeric
            [Date]
            [Boolean]
            Image = 6
            Document
            Color
        End Enum
        ''' <summary>
        ''' Values of DB_EditorType. Standard (0) keeps an image or document in the database field
        ''' itself; any other value keeps only a file name there and the content on the file server.
        ''' </summary>
        Enum EditorTypeEnum
            Standard = 0
        End Enum

        ''' <summary>
        ''' Selected and Sort act only on the main grid, never on the footer grid.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> Public Property Selected() As Boolean
            Get
                Return m_Grid.C1FlexGrid.Cols(m_Index + 1).Selected
            End Get
            Set(ByVal Value As Boolean)
                m_Grid.C1FlexGrid.Cols(m_Index + 1).Selected = Value
            End Set
        End Property
        <System.ComponentModel.Browsable(False)> Public Property Sort As C1.Win.C1FlexGrid.SortFlags
            Get
                Return m_Grid.C1FlexGrid.Cols(m_Index + 1).Sort
            End Get
            Set(ByVal Value As C1.Win.C1FlexGrid.SortFlags)
                m_Grid.C1FlexGrid.Cols(m_Index + 1).Sort = Value
            End Set
        End Property
        ''' <summary>
        ''' Both grid columns move first, then MoveColsState reorders the stored cell state. For
        ''' example, Move(0) on column index 2 moves grid column 3 to grid column 1 in both grids.
        ''' </summary>
        Public Sub Move(indexNew As Integer)
            m_Grid.C1FlexGrid.Cols(m_Index + 1).Move(indexNew + 1)
            m_Grid.C1FooterGrid.Cols(m_Index + 1).Move(indexNew + 1)
            With m_Grid.m_Cols
                .MoveColsState(m_Index, indexNew)
            End With
        End Sub
    End Class
    Partial Public Class ColumnCollection
        Inherits System.Collections.CollectionBase
        Private m_Grid As EasyGrid

        ''' <summary>
        ''' The owning grid is stored here and passed to each column when it is inserted.
        ''' </summary>
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> Public Sub New(EasyGrid As EasyGrid)
            m_Grid = EasyGrid
        End Sub

        ''' <summary>
        ''' List.Add fires OnInsertComplete, which sets the column's grid and index and creates its
        ''' grid columns.
        ''' </summary>
        Public Function Add() As Column
            Dim objNewColumn As New Column
            List.Add(objNewColumn)
            Return objNewColumn
        End Function
        Public Sub Remove(ByVal index As Integer)
            List.RemoveAt(index)
        End Sub
        ''' <summary>
        ''' The column is appended and then moved, because the insert hook only adds grid columns at
        ''' the end. A negative index becomes 0. With 3 columns, Insert(1) appends at index 3 and
        ''' then moves it to index 1.
        ''' </summary>
        Public Function Insert(ByVal index As Integer) As Column
            Dim objNewColumn As New Column
            Me.List.Add(objNewColumn)
            Move(List.Count - 1, CInt(IIf(index < 0, 0, index)))
            Return objNewColumn
        End Function
        Default Public ReadOnly Property Item(ByVal index As Integer) As Column
            Get
                Return DirectCast(Me.List(index), Column)
            End Get
        End Property
        ''' <summary>
        ''' An unknown name makes IndexOf prompt and return -1, which is then used as the list
        ''' index.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal name As String) As Column
            Get
                Dim i As Integer = IndexOf(name)
                Return DirectCast(Me.List(i), Column)
            End Get
        End Property

        ''' <summary>
        ''' The grid's own column-name lookup is tried first. A result of 0 is skipped because that
        ''' grid column has no Column, and other results drop by 1. Otherwise FieldName is matched
        ''' case-insensitively. IndexOfType records which path matched, 0 or 1.
        ''' </summary>
        Public Function IndexOf(ByVal Name As String, Optional ByVal Prompt As Boolean = True) As Integer
            Dim iCol As Integer = m_Grid.FlexGrid.Cols.IndexOf(Name)
            If iCol > 0 Then
                IndexOfType = 0
                Return iCol - 1
            End If
            For i As Integer = 0 To List.Count - 1
                If LCase(Name) = LCase(List(i).FieldName) Then
                    IndexOfType = 1
                    Return i
                End If
            Next
            If Prompt Then MsgBox("无效的列：" & Name, MsgBoxStyle.Exclamation)
            Return -1
        End Function

        ''' <summary>
        ''' The new column gets its grid reference and index before anything reads its Caption or
        ''' Footer values. Grid columns are appended, so this assumes the column was added last.
        ''' </summary>
        Protected Overrides Sub OnInsertComplete(ByVal index As Integer, ByVal value As Object)
            With value
                .m_Grid = m_Grid
                .m_Index = index
            End With
            With m_Grid.C1FlexGrid.Cols.Add
                .TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                .AllowMerging = True
            End With
            With m_Grid.C1FooterGrid
                With .Cols.Add
                    .TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
                End With
                ' Docking is toggled through None so the footer grid is laid out again at the
                ' bottom after its column count changes.
                .Dock = DockStyle.None : .Dock = DockStyle.Bottom
            End With
            SetCaption(m_Grid, index, value.Caption)
            SetColFooter(m_Grid, index, 0, value.Footer1, True, False)
            SetColFooter(m_Grid, index, 1, value.Footer2, True, False)
            SetFooter2Visible(m_Grid)

            SetGrid(m_Grid, index)
            ' ReDim Preserve keeps each row's existing cell states and extends the array to
            ' List.Count entries.
            For i As Integer = 0 To m_Grid.Rows.Count - 1
                ReDim Preserve m_Grid.m_Rows.nRowState(i).CellState(List.Count - 1)
            Next
            For i As Integer = 0 To m_Grid.Rows.DeletedRows - 1
                ReDim Preserve m_Grid.m_Rows.nDeletedRowState(i).CellState(List.Count - 1)
            Next
        End Sub
        ''' <summary>
        ''' List.Count already excludes the removed column. Later columns are renumbered, and each
        ''' row's CellState is shifted left and then truncated. With 4 columns, removing index 1
        ''' copies entries 2→1 and 3→2, then shrinks the array to 0..2.
        ''' </summary>
        Protected Overrides Sub OnRemoveComplete(ByVal index As Integer, ByVal value As Object)
            For i As Integer = index To List.Count - 1
                List(i).m_index = i
            Next
            m_Grid.C1FlexGrid.Cols.Remove(index + 1)
            With m_Grid.C1FooterGrid
                .Cols.Remove(index + 1)
                .Dock = DockStyle.None : .Dock = DockStyle.Bottom
            End With

            With m_Grid.m_Rows
                For i As Integer = 0 To .Count - 1
                    For j As Integer = index To List.Count - 1
                        .nRowState(i).CellState(j) = .nRowState(i).CellState(j + 1)
                    Next
                    ReDim Preserve .nRowState(i).CellState(List.Count - 1)
                Next
                For i As Integer = 0 To m_Grid.Rows.DeletedRows - 1
                    For j As Integer = index To List.Count - 1
                        .nDeletedRowState(i).CellState(j) = .nDeletedRowState(i).CellState(j + 1)
                    Next
                    ReDim Preserve .nDeletedRowState(i).CellState(List.Count - 1)
                Next
            End With
        End Sub
        ''' <summary>
        ''' Only grid column 0 remains. Each row's CellState is re-created with a single entry
        ''' without Preserve, so all stored cell states are discarded.
        ''' </summary>
        Protected Overrides Sub OnClearComplete()
            m_Grid.C1FlexGrid.Cols.Count = 1
            With m_Grid.C1FooterGrid
                .Cols.Count = 1
                .Dock = DockStyle.None : .Dock = DockStyle.Bottom
            End With
            For i As Integer = 0 To m_Grid.Rows.Count - 1
                ReDim m_Grid.m_Rows.nRowState(i).CellState(0)
            Next
            For i As Integer = 0 To m_Grid.Rows.DeletedRows - 1
                ReDim m_Grid.m_Rows.nDeletedRowState(i).CellState(0)
            Next
        End Sub

        ''' <summary>
        ''' The same value is written to both grids so the footer's frozen columns line up with the
        ''' main grid's.
        ''' </summary>
        Public Property Frozen As Integer
            Get
                Return m_Grid.C1FlexGrid.Cols.Frozen
            End Get
            Set(ByVal value As Integer)
                m_Grid.C1FlexGrid.Cols.Frozen = value
                m_Grid.C1FooterGrid.Cols.Frozen = value
            End Set
        End Property
    End Class
End Class
