' Stand-in for the grid library C1.Win.C1FlexGrid (not available here): the event arguments and delegates of the grid's events.
' Written from the callers: row and column are grid indexes (fixed rows/columns included).

Namespace C1.Win.C1FlexGrid

    Public Class RowColEventArgs
        Inherits EventArgs
        Private m_Row As Integer
        Private m_Col As Integer
        Public Cancel As Boolean

        Public Sub New(ByVal row As Integer, ByVal col As Integer)
            m_Row = row
            m_Col = col
        End Sub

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

    Public Class ValidateEditEventArgs
        Inherits RowColEventArgs
        Public Sub New(ByVal row As Integer, ByVal col As Integer)
            MyBase.New(row, col)
        End Sub
    End Class

    Public Class RangeEventArgs
        Inherits EventArgs
        Private m_Old As CellRange
        Private m_New As CellRange
        Public Cancel As Boolean

        Public Sub New(ByVal oldRange As CellRange, ByVal newRange As CellRange)
            m_Old = oldRange
            m_New = newRange
        End Sub

        Public ReadOnly Property OldRange() As CellRange
            Get
                Return m_Old
            End Get
        End Property

        Public ReadOnly Property NewRange() As CellRange
            Get
                Return m_New
            End Get
        End Property
    End Class

    Public Class DragRowColEventArgs
        Inherits RowColEventArgs
        Private m_Position As Integer

        Public Sub New(ByVal row As Integer, ByVal col As Integer, ByVal position As Integer)
            MyBase.New(row, col)
            m_Position = position
        End Sub

        ''' <summary>Where the dragged row or column is dropped.</summary>
        Public ReadOnly Property Position() As Integer
            Get
                Return m_Position
            End Get
        End Property
    End Class

    Public Class SortColEventArgs
        Inherits EventArgs
        Private m_Col As Integer
        Public Order As SortFlags
        Public Cancel As Boolean
        ''' <summary>Set by a handler that sorted the rows itself.</summary>
        Public Handled As Boolean

        Public Sub New(ByVal col As Integer, ByVal order As SortFlags)
            m_Col = col
            Me.Order = order
        End Sub

        Public ReadOnly Property Col() As Integer
            Get
                Return m_Col
            End Get
        End Property
    End Class

    Public Class KeyEditEventArgs
        Inherits KeyEventArgs
        Private m_Row As Integer
        Private m_Col As Integer

        Public Sub New(ByVal row As Integer, ByVal col As Integer, ByVal e As KeyEventArgs)
            MyBase.New(e.KeyData)
            m_Row = row
            m_Col = col
        End Sub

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

    Public Class KeyPressEditEventArgs
        Inherits KeyPressEventArgs
        Private m_Row As Integer
        Private m_Col As Integer

        Public Sub New(ByVal row As Integer, ByVal col As Integer, ByVal keyChar As Char)
            MyBase.New(keyChar)
            m_Row = row
            m_Col = col
        End Sub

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

    ''' <summary>
    ''' Unlike C1FlexGrid's OwnerDrawCellEventArgs, this stub has no DrawCell method, so a handler
    ''' cannot have the grid paint parts of the cell for it; it can only change Style, Text and
    ''' Image, or paint the cell itself and set Handled.
    ''' </summary>
    Public Class OwnerDrawCellEventArgs
        Inherits EventArgs
        Private m_Row As Integer
        Private m_Col As Integer
        Private m_Graphics As Graphics
        Private m_Bounds As Rectangle
        Public Style As CellStyle
        Public Text As String
        Public Image As Image
        ''' <summary>Set by a handler that painted the cell itself.</summary>
        Public Handled As Boolean

        Public Sub New(ByVal row As Integer, ByVal col As Integer, ByVal g As Graphics, ByVal bounds As Rectangle, ByVal style As CellStyle, ByVal text As String, ByVal image As Image)
            m_Row = row
            m_Col = col
            m_Graphics = g
            m_Bounds = bounds
            Me.Style = style
            Me.Text = text
            Me.Image = image
        End Sub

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

        Public ReadOnly Property Graphics() As Graphics
            Get
                Return m_Graphics
            End Get
        End Property

        Public ReadOnly Property Bounds() As Rectangle
            Get
                Return m_Bounds
            End Get
        End Property
    End Class

    Public Class BeforeMouseDownEventArgs
        Inherits EventArgs
        Private m_Button As MouseButtons
        Private m_Clicks As Integer
        Private m_X As Integer
        Private m_Y As Integer
        Public Cancel As Boolean

        Public Sub New(ByVal button As MouseButtons, ByVal clicks As Integer, ByVal x As Integer, ByVal y As Integer)
            m_Button = button
            m_Clicks = clicks
            m_X = x
            m_Y = y
        End Sub

        Public ReadOnly Property Button() As MouseButtons
            Get
                Return m_Button
            End Get
        End Property

        Public ReadOnly Property Clicks() As Integer
            Get
                Return m_Clicks
            End Get
        End Property

        Public ReadOnly Property X() As Integer
            Get
                Return m_X
            End Get
        End Property

        Public ReadOnly Property Y() As Integer
            Get
                Return m_Y
            End Get
        End Property
    End Class

    Public Delegate Sub RowColEventHandler(ByVal sender As Object, ByVal e As RowColEventArgs)
    Public Delegate Sub ValidateEditEventHandler(ByVal sender As Object, ByVal e As ValidateEditEventArgs)
    Public Delegate Sub RangeEventHandler(ByVal sender As Object, ByVal e As RangeEventArgs)
    Public Delegate Sub DragRowColEventHandler(ByVal sender As Object, ByVal e As DragRowColEventArgs)
    Public Delegate Sub SortColEventHandler(ByVal sender As Object, ByVal e As SortColEventArgs)
    Public Delegate Sub KeyEditEventHandler(ByVal sender As Object, ByVal e As KeyEditEventArgs)
    Public Delegate Sub KeyPressEditEventHandler(ByVal sender As Object, ByVal e As KeyPressEditEventArgs)
    Public Delegate Sub OwnerDrawCellEventHandler(ByVal sender As Object, ByVal e As OwnerDrawCellEventArgs)
    Public Delegate Sub BeforeMouseDownEventHandler(ByVal sender As Object, ByVal e As BeforeMouseDownEventArgs)

End Namespace
