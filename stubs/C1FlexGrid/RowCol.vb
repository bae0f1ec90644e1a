' Stand-in for the grid library C1.Win.C1FlexGrid (not available here): rows, columns, their collections, tree nodes and the Tree settings.
' Cell values live on the Row objects (keyed by Column), so moving rows or columns keeps each cell with its row and column.

Imports System.ComponentModel

Namespace C1.Win.C1FlexGrid

    ''' <summary>One cell's stored things.</summary>
    Friend Class CellInfo
        Public Data As Object
        Public UserData As Object
        Public Style As CellStyle
        Public Image As Image
        Public Check As CheckEnum
        Public Function IsEmpty() As Boolean
            Return Data Is Nothing AndAlso UserData Is Nothing AndAlso Style Is Nothing AndAlso Image Is Nothing AndAlso Check = CheckEnum.None
        End Function
    End Class

    ''' <summary>What rows and columns share.</summary>
    Public MustInherit Class RowCol
        Friend m_Grid As C1FlexGrid
        Friend m_Index As Integer = -1
        Friend m_Visible As Boolean = True
        Friend m_Style As CellStyle
        Private m_AllowEditing As Boolean = True
        Private m_AllowMerging As Boolean
        Private m_Editor As Control
        Private m_UserData As Object
        Private m_Selected As Boolean
        Private m_ComboList As String
        Private m_Format As String
        Private m_DataType As Type
        Private m_DataMap As IDictionary
        Private m_EditMask As String

        Friend Sub New(ByVal grid As C1FlexGrid)
            m_Grid = grid
        End Sub

        Public ReadOnly Property Grid() As C1FlexGrid
            Get
                Return m_Grid
            End Get
        End Property

        Public ReadOnly Property Index() As Integer
            Get
                Return m_Index
            End Get
        End Property

        Public Overridable Property Visible() As Boolean
            Get
                Return m_Visible
            End Get
            Set(ByVal value As Boolean)
                If m_Visible <> value Then
                    m_Visible = value
                    m_Grid.LayoutChanged()
                End If
            End Set
        End Property

        Public Property AllowEditing() As Boolean
            Get
                Return m_AllowEditing
            End Get
            Set(ByVal value As Boolean)
                m_AllowEditing = value
            End Set
        End Property

        Public Property AllowMerging() As Boolean
            Get
                Return m_AllowMerging
            End Get
            Set(ByVal value As Boolean)
                m_AllowMerging = value
                m_Grid.Invalidate()
            End Set
        End Property

        ''' <summary>A control that edits this row's/column's cells instead of the grid's text box.</summary>
        Public Property Editor() As Control
            Get
                Return m_Editor
            End Get
            Set(ByVal value As Control)
                m_Editor = value
            End Set
        End Property

        Public Property UserData() As Object
            Get
                Return m_UserData
            End Get
            Set(ByVal value As Object)
                m_UserData = value
            End Set
        End Property

        ''' <summary>Selected rows of a ListBox-mode grid.</summary>
        Public Property Selected() As Boolean
            Get
                Return m_Selected
            End Get
            Set(ByVal value As Boolean)
                If m_Selected <> value Then
                    m_Selected = value
                    m_Grid.Invalidate()
                End If
            End Set
        End Property

        Public Property ComboList() As String
            Get
                If m_ComboList Is Nothing Then Return ""
                Return m_ComboList
            End Get
            Set(ByVal value As String)
                m_ComboList = value
                m_Grid.Invalidate()
            End Set
        End Property

        Public Property Format() As String
            Get
                If m_Format Is Nothing Then Return ""
                Return m_Format
            End Get
            Set(ByVal value As String)
                m_Format = value
                m_Grid.Invalidate()
            End Set
        End Property

        Public Property EditMask() As String
            Get
                If m_EditMask Is Nothing Then Return ""
                Return m_EditMask
            End Get
            Set(ByVal value As String)
                m_EditMask = value
            End Set
        End Property

        ''' <summary>Type the cells' values are converted to when set.</summary>
        Public Property DataType() As Type
            Get
                Return m_DataType
            End Get
            Set(ByVal value As Type)
                m_DataType = value
            End Set
        End Property

        ''' <summary>Maps stored values (keys) to the text shown (values).</summary>
        Public Property DataMap() As IDictionary
            Get
                Return m_DataMap
            End Get
            Set(ByVal value As IDictionary)
                m_DataMap = value
                m_Grid.Invalidate()
            End Set
        End Property

        ''' <summary>The style given to this row/column, or Nothing.</summary>
        Public Property Style() As CellStyle
            Get
                Return m_Style
            End Get
            Set(ByVal value As CellStyle)
                m_Style = value
                m_Grid.Invalidate()
            End Set
        End Property

        ''' <summary>This row's/column's own style, made on first use.</summary>
        Public ReadOnly Property StyleNew() As CellStyle
            Get
                If m_Style Is Nothing OrElse m_Style.Name <> "" Then
                    Dim s As CellStyle = m_Grid.Styles.CreateHidden(m_Grid.Styles.Normal)
                    If m_Style IsNot Nothing Then s.CopySetFrom(m_Style)
                    m_Style = s
                End If
                Return m_Style
            End Get
        End Property

        Public Property TextAlign() As TextAlignEnum
            Get
                If m_Style IsNot Nothing Then Return m_Style.TextAlign
                Return m_Grid.Styles.Normal.TextAlign
            End Get
            Set(ByVal value As TextAlignEnum)
                StyleNew.TextAlign = value
            End Set
        End Property

        Public Property ImageAlign() As ImageAlignEnum
            Get
                If m_Style IsNot Nothing Then Return m_Style.ImageAlign
                Return m_Grid.Styles.Normal.ImageAlign
            End Get
            Set(ByVal value As ImageAlignEnum)
                StyleNew.ImageAlign = value
            End Set
        End Property

        ''' <summary>Moves this row/column to another index.</summary>
        Public MustOverride Sub Move(ByVal indexNew As Integer)

        Public Sub Clear()
            m_Style = Nothing
            m_UserData = Nothing
            m_Grid.Invalidate()
        End Sub
    End Class

    Public Class Row
        Inherits RowCol

        Friend m_Cells As New Dictionary(Of Column, CellInfo)
        Friend m_Height As Integer = -1
        Friend m_Node As Node
        Friend m_Top As Integer
        ''' <summary>Hidden because a parent node is collapsed.</summary>
        Friend m_Collapsed As Boolean

        Friend Sub New(ByVal grid As C1FlexGrid)
            MyBase.New(grid)
        End Sub

        Friend Function Cell(ByVal col As Column, ByVal create As Boolean) As CellInfo
            Dim ci As CellInfo = Nothing
            If Not m_Cells.TryGetValue(col, ci) AndAlso create Then
                ci = New CellInfo
                m_Cells(col) = ci
            End If
            Return ci
        End Function

        ''' <summary>Visible and not inside a collapsed node.</summary>
        Friend ReadOnly Property IsShown() As Boolean
            Get
                Return m_Visible AndAlso Not m_Collapsed
            End Get
        End Property

        ''' <summary>Height set on the row, or -1 for the default height.</summary>
        Public Property Height() As Integer
            Get
                Return m_Height
            End Get
            Set(ByVal value As Integer)
                m_Height = value
                m_Grid.LayoutChanged()
            End Set
        End Property

        ''' <summary>The height the row is drawn with (0 when hidden).</summary>
        Public Property HeightDisplay() As Integer
            Get
                If Not IsShown Then Return 0
                Return RealHeight
            End Get
            Set(ByVal value As Integer)
                Height = value
            End Set
        End Property

        Friend ReadOnly Property RealHeight() As Integer
            Get
                If m_Height >= 0 Then Return m_Height
                Return m_Grid.Rows.DefaultSize
            End Get
        End Property

        Public ReadOnly Property Top() As Integer
            Get
                m_Grid.EnsureLayout()
                Return m_Top
            End Get
        End Property

        Public ReadOnly Property Bottom() As Integer
            Get
                Return Top + HeightDisplay
            End Get
        End Property

        Default Public Property Item(ByVal col As Integer) As Object
            Get
                Return m_Grid.GetData(m_Index, col)
            End Get
            Set(ByVal value As Object)
                m_Grid.SetData(m_Index, col, value)
            End Set
        End Property

        Default Public Property Item(ByVal colName As String) As Object
            Get
                Return m_Grid.GetData(m_Index, m_Grid.Cols.IndexOf(colName))
            End Get
            Set(ByVal value As Object)
                m_Grid.SetData(m_Index, m_Grid.Cols.IndexOf(colName), value)
            End Set
        End Property

        ''' <summary>True for subtotal rows and rows made into nodes.</summary>
        Public Property IsNode() As Boolean
            Get
                Return m_Node IsNot Nothing
            End Get
            Set(ByVal value As Boolean)
                If value AndAlso m_Node Is Nothing Then
                    m_Node = New Node(Me, 0)
                ElseIf Not value Then
                    m_Node = Nothing
                End If
                m_Grid.LayoutChanged()
            End Set
        End Property

        Public ReadOnly Property Node() As Node
            Get
                Return m_Node
            End Get
        End Property

        Public Overrides Sub Move(ByVal indexNew As Integer)
            m_Grid.Rows.Move(m_Index, indexNew)
        End Sub
    End Class

    Public Class Column
        Inherits RowCol

        Private m_Name As String
        Private m_Caption As String
        Friend m_Width As Integer = -1
        Friend m_Left As Integer
        Friend m_StyleFixed As CellStyle
        Private m_AllowSorting As Boolean = True
        Private m_AllowResizing As Boolean = True
        Private m_AllowDragging As Boolean = True
        Private m_Sort As SortFlags

        Friend Sub New(ByVal grid As C1FlexGrid)
            MyBase.New(grid)
        End Sub

        Public Property Name() As String
            Get
                If m_Name Is Nothing Then Return ""
                Return m_Name
            End Get
            Set(ByVal value As String)
                m_Name = value
            End Set
        End Property

        ''' <summary>The text of the first fixed row.</summary>
        Public Property Caption() As String
            Get
                If m_Grid.Rows.Fixed > 0 AndAlso m_Grid.Rows.Count > 0 Then
                    Dim v As Object = m_Grid.GetData(0, m_Index)
                    If v Is Nothing Then Return ""
                    Return CStr(v)
                End If
                If m_Caption Is Nothing Then Return ""
                Return m_Caption
            End Get
            Set(ByVal value As String)
                m_Caption = value
                If m_Grid.Rows.Fixed > 0 AndAlso m_Grid.Rows.Count > 0 Then m_Grid.SetData(0, m_Index, value, False)
            End Set
        End Property

        Friend ReadOnly Property StoredCaption() As String
            Get
                Return m_Caption
            End Get
        End Property

        ''' <summary>Width set on the column, or -1 for the default width.</summary>
        Public Property Width() As Integer
            Get
                Return m_Width
            End Get
            Set(ByVal value As Integer)
                m_Width = value
                m_Grid.LayoutChanged()
            End Set
        End Property

        ''' <summary>The width the column is drawn with (0 when hidden).</summary>
        Public Property WidthDisplay() As Integer
            Get
                If Not m_Visible Then Return 0
                Return RealWidth
            End Get
            Set(ByVal value As Integer)
                Width = value
            End Set
        End Property

        Friend ReadOnly Property RealWidth() As Integer
            Get
                If m_Width >= 0 Then Return m_Width
                Return m_Grid.Cols.DefaultSize
            End Get
        End Property

        Public ReadOnly Property Left() As Integer
            Get
                m_Grid.EnsureLayout()
                Return m_Left
            End Get
        End Property

        Public ReadOnly Property Right() As Integer
            Get
                m_Grid.EnsureLayout()
                Return m_Left + m_Grid.ColDrawWidth(m_Index)
            End Get
        End Property

        Public ReadOnly Property StyleFixedNew() As CellStyle
            Get
                If m_StyleFixed Is Nothing OrElse m_StyleFixed.Name <> "" Then
                    Dim s As CellStyle = m_Grid.Styles.CreateHidden(m_Grid.Styles.Fixed)
                    If m_StyleFixed IsNot Nothing Then s.CopySetFrom(m_StyleFixed)
                    m_StyleFixed = s
                End If
                Return m_StyleFixed
            End Get
        End Property

        ''' <summary>The style the column's scrollable cells are drawn with.</summary>
        Public ReadOnly Property StyleDisplay() As CellStyle
            Get
                If m_Style IsNot Nothing Then Return m_Style
                Return m_Grid.Styles.Normal
            End Get
        End Property

        Public Property TextAlignFixed() As TextAlignEnum
            Get
                If m_StyleFixed IsNot Nothing Then Return m_StyleFixed.TextAlign
                Return m_Grid.Styles.Fixed.TextAlign
            End Get
            Set(ByVal value As TextAlignEnum)
                StyleFixedNew.TextAlign = value
            End Set
        End Property

        Public Property AllowSorting() As Boolean
            Get
                Return m_AllowSorting
            End Get
            Set(ByVal value As Boolean)
                m_AllowSorting = value
            End Set
        End Property

        Public Property AllowResizing() As Boolean
            Get
                Return m_AllowResizing
            End Get
            Set(ByVal value As Boolean)
                m_AllowResizing = value
            End Set
        End Property

        Public Property AllowDragging() As Boolean
            Get
                Return m_AllowDragging
            End Get
            Set(ByVal value As Boolean)
                m_AllowDragging = value
            End Set
        End Property

        ''' <summary>The order of this column's last sort.</summary>
        Public Property Sort() As SortFlags
            Get
                Return m_Sort
            End Get
            Set(ByVal value As SortFlags)
                m_Sort = value
            End Set
        End Property

        Default Public Property Item(ByVal row As Integer) As Object
            Get
                Return m_Grid.GetData(row, m_Index)
            End Get
            Set(ByVal value As Object)
                m_Grid.SetData(row, m_Index, value)
            End Set
        End Property

        Public Overrides Sub Move(ByVal indexNew As Integer)
            m_Grid.Cols.Move(m_Index, indexNew)
        End Sub
    End Class

    ''' <summary>A row's place in the outline (subtotal rows and rows made into nodes).</summary>
    Public Class Node
        Private m_Row As Row
        Private m_Level As Integer
        Private m_Collapsed As Boolean

        Friend Sub New(ByVal row As Row, ByVal level As Integer)
            m_Row = row
            m_Level = level
        End Sub

        Public ReadOnly Property Row() As Row
            Get
                Return m_Row
            End Get
        End Property

        Public Property Level() As Integer
            Get
                Return m_Level
            End Get
            Set(ByVal value As Integer)
                m_Level = value
                m_Row.m_Grid.LayoutChanged()
            End Set
        End Property

        Public Property Collapsed() As Boolean
            Get
                Return m_Collapsed
            End Get
            Set(ByVal value As Boolean)
                If m_Collapsed <> value Then
                    m_Collapsed = value
                    m_Row.m_Grid.ApplyOutline()
                End If
            End Set
        End Property

        Public Property Expanded() As Boolean
            Get
                Return Not m_Collapsed
            End Get
            Set(ByVal value As Boolean)
                Collapsed = Not value
            End Set
        End Property

    End Class

    ''' <summary>Where and how the outline is drawn.</summary>
    Public Class GridTree
        Private m_Grid As C1FlexGrid
        Private m_Column As Integer = -1
        Private m_Style As TreeStyleFlags = TreeStyleFlags.CompleteLeaf
        ''' <summary>Pixels per outline level.</summary>
        Friend Const Indent As Integer = 16

        ''' <summary>
        ''' The outline indent declared just above is a fixed 16 pixels per level in this stub,
        ''' whereas the library's GridTree exposes it as an Indent property that callers can read
        ''' and set.
        ''' </summary>
        Friend Sub New(ByVal grid As C1FlexGrid)
            m_Grid = grid
        End Sub

        ''' <summary>The column the outline is drawn in, -1 for none.</summary>
        Public Property Column() As Integer
            Get
                Return m_Column
            End Get
            Set(ByVal value As Integer)
                m_Column = value
                m_Grid.Invalidate()
            End Set
        End Property

        Public Property Style() As TreeStyleFlags
            Get
                Return m_Style
            End Get
            Set(ByVal value As TreeStyleFlags)
                m_Style = value
                m_Grid.Invalidate()
            End Set
        End Property

    End Class

    Public MustInherit Class RowColCollection
        Protected m_Grid As C1FlexGrid
        Protected m_Fixed As Integer = 1
        Protected m_Frozen As Integer
        Protected m_DefaultSize As Integer

        Friend Sub New(ByVal grid As C1FlexGrid)
            m_Grid = grid
        End Sub

        Public MustOverride Property Count() As Integer

        ''' <summary>Number of fixed rows/columns (at the top/left).</summary>
        Public Property Fixed() As Integer
            Get
                Return m_Fixed
            End Get
            Set(ByVal value As Integer)
                If value < 0 Then value = 0
                m_Fixed = value
                If Count < value Then Count = value
                m_Grid.LayoutChanged()
                m_Grid.ClampCursor()
            End Set
        End Property

        ''' <summary>Number of scrollable rows/columns that stay in view after the fixed ones.</summary>
        Public Property Frozen() As Integer
            Get
                Return m_Frozen
            End Get
            Set(ByVal value As Integer)
                If value < 0 Then value = 0
                m_Frozen = value
                m_Grid.LayoutChanged()
            End Set
        End Property

        Public Property DefaultSize() As Integer
            Get
                Return m_DefaultSize
            End Get
            Set(ByVal value As Integer)
                m_DefaultSize = value
                m_Grid.LayoutChanged()
            End Set
        End Property
    End Class

    Public Class RowCollection
        Inherits RowColCollection
        Implements IEnumerable

        Friend m_List As New List(Of Row)
        Private m_MinSize As Integer
        Private m_MaxSize As Integer

        Friend Sub New(ByVal grid As C1FlexGrid)
            MyBase.New(grid)
            m_DefaultSize = 18
        End Sub

        Public Overrides Property Count() As Integer
            Get
                Return m_List.Count
            End Get
            Set(ByVal value As Integer)
                If value < 0 Then value = 0
                If value = m_List.Count Then Return
                m_Grid.FinishEditing(True)
                Do While m_List.Count > value
                    m_List.RemoveAt(m_List.Count - 1)
                Loop
                Do While m_List.Count < value
                    Dim r As New Row(m_Grid)
                    r.m_Index = m_List.Count
                    m_List.Add(r)
                    If r.m_Index = 0 Then m_Grid.InitCaptionRow()
                Loop
                m_Grid.RowsChanged()
            End Set
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Row
            Get
                Return m_List(index)
            End Get
        End Property

        Public Property MinSize() As Integer
            Get
                Return m_MinSize
            End Get
            Set(ByVal value As Integer)
                m_MinSize = value
            End Set
        End Property

        Public Property MaxSize() As Integer
            Get
                Return m_MaxSize
            End Get
            Set(ByVal value As Integer)
                m_MaxSize = value
            End Set
        End Property

        Public Function Add() As Row
            Count = m_List.Count + 1
            Return m_List(m_List.Count - 1)
        End Function

        Public Function Insert(ByVal index As Integer) As Row
            m_Grid.FinishEditing(True)
            Dim r As New Row(m_Grid)
            m_List.Insert(index, r)
            Renumber(index)
            m_Grid.RowsInserted(index, 1)
            Return r
        End Function

        Public Sub Remove(ByVal index As Integer)
            m_Grid.FinishEditing(True)
            m_List.RemoveAt(index)
            Renumber(index)
            m_Grid.RowsRemoved(index, 1)
        End Sub

        Public Sub Move(ByVal indexOld As Integer, ByVal indexNew As Integer)
            If indexOld = indexNew Then Return
            Dim r As Row = m_List(indexOld)
            m_List.RemoveAt(indexOld)
            m_List.Insert(indexNew, r)
            Renumber(Math.Min(indexOld, indexNew))
            m_Grid.LayoutChanged()
        End Sub

        Friend Sub Renumber(ByVal fromIndex As Integer)
            For i As Integer = Math.Max(0, fromIndex) To m_List.Count - 1
                m_List(i).m_Index = i
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_List.GetEnumerator()
        End Function
    End Class

    Public Class ColumnCollection
        Inherits RowColCollection
        Implements IEnumerable

        Friend m_List As New List(Of Column)

        Friend Sub New(ByVal grid As C1FlexGrid)
            MyBase.New(grid)
            m_DefaultSize = 75
        End Sub

        Public Overrides Property Count() As Integer
            Get
                Return m_List.Count
            End Get
            Set(ByVal value As Integer)
                If value < 0 Then value = 0
                If value = m_List.Count Then Return
                m_Grid.FinishEditing(True)
                Do While m_List.Count > value
                    RemoveAt(m_List.Count - 1)
                Loop
                Do While m_List.Count < value
                    Dim c As New Column(m_Grid)
                    c.m_Index = m_List.Count
                    m_List.Add(c)
                Loop
                m_Grid.ColsChanged()
            End Set
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Column
            Get
                Return m_List(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal name As String) As Column
            Get
                Dim i As Integer = IndexOf(name)
                If i < 0 Then Throw New ArgumentException("No column named " & name)
                Return m_List(i)
            End Get
        End Property

        ''' <summary>Index of the column of that name (case-insensitive), or -1.</summary>
        Public Function IndexOf(ByVal name As String) As Integer
            If name Is Nothing OrElse name = "" Then Return -1
            For i As Integer = 0 To m_List.Count - 1
                If String.Equals(m_List(i).Name, name, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function

        Public Function Add() As Column
            Count = m_List.Count + 1
            Return m_List(m_List.Count - 1)
        End Function

        Public Function Insert(ByVal index As Integer) As Column
            m_Grid.FinishEditing(True)
            Dim c As New Column(m_Grid)
            m_List.Insert(index, c)
            Renumber(index)
            m_Grid.ColsChanged()
            Return c
        End Function

        Public Sub Remove(ByVal index As Integer)
            m_Grid.FinishEditing(True)
            RemoveAt(index)
            m_Grid.ColsChanged()
        End Sub

        Private Sub RemoveAt(ByVal index As Integer)
            Dim c As Column = m_List(index)
            m_List.RemoveAt(index)
            For Each r As Row In m_Grid.Rows.m_List
                r.m_Cells.Remove(c)
            Next
            Renumber(index)
        End Sub

        Public Sub Move(ByVal indexOld As Integer, ByVal indexNew As Integer)
            If indexOld = indexNew Then Return
            Dim c As Column = m_List(indexOld)
            m_List.RemoveAt(indexOld)
            m_List.Insert(indexNew, c)
            Renumber(Math.Min(indexOld, indexNew))
            m_Grid.LayoutChanged()
        End Sub

        Friend Sub Renumber(ByVal fromIndex As Integer)
            For i As Integer = Math.Max(0, fromIndex) To m_List.Count - 1
                m_List(i).m_Index = i
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_List.GetEnumerator()
        End Function
    End Class

End Namespace
