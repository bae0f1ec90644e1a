Imports System.ComponentModel

''' <summary>
''' Arguments of the DataWindow's own events. As with the other arguments of this class, what the
''' window reports (editor, grid, name) is filled through Friend fields within this assembly and
''' read by handlers through read-only properties; what a handler may answer (Cancel, Handled, the
''' values it may change) is public.
''' </summary>
Partial Public Class DataWindow
    Inherits System.Windows.Forms.UserControl

#Region "表外项事件参数"
    Public Class BaseItemEventArgs
        Friend _Editor As Object
        Friend _Name As String
        ''' <summary>
        ''' The input control; typed Object because it may be any of the input controls.
        ''' </summary>
        Public ReadOnly Property Editor() As Object
            Get
                Return _Editor
            End Get
        End Property
        ''' <summary>
        ''' The control's name, or its field name when it has none.
        ''' </summary>
        Public ReadOnly Property Name() As String
            Get
                Return _Name
            End Get
        End Property
    End Class

    Public Class BaseItemValueChangedEventArgs
        Inherits BaseItemEventArgs
        Friend _NewValue As Object
        Friend _OldValue As Object
        Public ReadOnly Property NewValue() As Object
            Get
                Return _NewValue
            End Get
        End Property
        Public ReadOnly Property OldValue() As Object
            Get
                Return _OldValue
            End Get
        End Property
    End Class

    ''' <summary>
    ''' NewValue is the value about to be set; Cancel keeps the old one.
    ''' </summary>
    Public Class BaseItemBeforeValueChangedEventArgs
        Inherits BaseItemEventArgs
        Public NewValue As Object
        Public Cancel As Boolean
    End Class

    Public Class BaseItemValidatingEventArgs
        Inherits BaseItemEventArgs
        Public Cancel As Boolean
    End Class

    Public Class BaseItemKeyEventArgs
        Inherits BaseItemEventArgs
        Public KeyCode As System.Windows.Forms.Keys
        Public Alt As Boolean
        Public Control As Boolean
        Public Shift As Boolean
        Public Handled As Boolean
    End Class

    ''' <summary>
    ''' Handled starts as the key event's own flag; a handler sets it to swallow the key.
    ''' </summary>
    Public Class BaseItemKeyPressEventArgs
        Inherits BaseItemEventArgs
        Public KeyChar As Char
        Friend _Handled As Boolean
        Public Property Handled() As Boolean
            Get
                Return _Handled
            End Get
            Set(ByVal Value As Boolean)
                _Handled = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Raised before a combo box's list is read; a handler adds filters through the two filter
    ''' properties.
    ''' </summary>
    Public Class BaseItemSetDynamicFilterEventArgs
        Friend _ComboBox As Object
        Friend _SrcTable As String
        Friend _Name As String
        Public DynamicFixedFilter As String
        Public DynamicTempFilter As String
        Public ReadOnly Property ComboBox() As Object
            Get
                Return _ComboBox
            End Get
        End Property
        Public ReadOnly Property SrcTable() As String
            Get
                Return _SrcTable
            End Get
        End Property
        Public ReadOnly Property Name() As String
            Get
                Return _Name
            End Get
        End Property
    End Class
#End Region

#Region "记录事件参数"
    Public Class BeforeAddNewEventArgs
        ''' <summary>
        ''' True when the new record starts as a copy of the shown one; a handler may change it.
        ''' </summary>
        Public Copy As Boolean
        Public Cancel As Boolean
    End Class

    Public Class BeginAddNewEventArgs
        Public IsCopy As Boolean
    End Class

    Public Class BeforeSaveEventArgs
        Friend _AddOrEdit As AddOrEditEnum
        Public ReadOnly Property AddOrEdit() As AddOrEditEnum
            Get
                Return _AddOrEdit
            End Get
        End Property
        Public Cancel As Boolean
    End Class

    ''' <summary>
    ''' Raised after the record is written and before the transaction is committed: Cancel rolls
    ''' the whole save back.
    ''' </summary>
    Public Class AfterSaveEventArgs
        Friend _DataID As Object
        Friend _AddOrEdit As AddOrEditEnum
        Public ReadOnly Property DataID() As Object
            Get
                Return _DataID
            End Get
        End Property
        Public ReadOnly Property AddOrEdit() As AddOrEditEnum
            Get
                Return _AddOrEdit
            End Get
        End Property
        Public Cancel As Boolean
    End Class

    ''' <summary>
    ''' A handler that checks the references to the record itself sets ManualCheckRelationData,
    ''' and the default reference check is skipped.
    ''' </summary>
    Public Class BeforeDeleteEventArgs
        Public Cancel As Boolean
        Public ManualCheckRelationData As Boolean
    End Class
#End Region

#Region "表格事件参数"
    Public Class GridEventArgs
        Friend _Grid As EasyGrid
        Friend _Name As String
        Public ReadOnly Property Grid() As EasyGrid
            Get
                Return _Grid
            End Get
        End Property
        ''' <summary>
        ''' The grid's name, or its UpdateTableName when it has none.
        ''' </summary>
        Public ReadOnly Property Name() As String
            Get
                Return _Name
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Raised while rows are filled into a grid: FilledDataRowCount of DataRowCount rows are in.
    ''' </summary>
    Public Class GridFillingEventArgs
        Inherits GridEventArgs
        Public DataRowCount As Integer
        Public FilledDataRowCount As Integer
    End Class

    ''' <summary>
    ''' A handler that reads the grid's rows itself sets UserRetrieve, and the default read is
    ''' skipped.
    ''' </summary>
    Public Class GridRetrieveEventArgs
        Inherits GridEventArgs
        Public UserRetrieve As Boolean
    End Class

    Public Class GridBeforeInsertRowEventArgs
        Inherits GridEventArgs
        Public Cancel As Boolean
    End Class

    Public Class GridAfterInsertRowEventArgs
        Inherits GridEventArgs
        Friend _NewRow As Integer
        Public ReadOnly Property NewRow() As Integer
            Get
                Return _NewRow
            End Get
        End Property
    End Class

    Public Class GridBeforeDeleteRowEventArgs
        Inherits GridEventArgs
        Friend _Row As Integer
        Public ReadOnly Property Row() As Integer
            Get
                Return _Row
            End Get
        End Property
        Public Cancel As Boolean
    End Class

    Public Class GridAfterDeleteRowEventArgs
        Inherits GridEventArgs
        Friend _DeletedRow As Integer
        Public ReadOnly Property DeletedRow() As Integer
            Get
                Return _DeletedRow
            End Get
        End Property
    End Class

    Public Class GridAfterRowColChangeEventArgs
        Inherits GridEventArgs
        Public NewRow As Integer
        Public NewCol As Integer
        Public OldRow As Integer
        Public OldCol As Integer
    End Class

    Public Class GridBeforeRowColChangeEventArgs
        Inherits GridAfterRowColChangeEventArgs
        Public Cancel As Boolean
    End Class

    Public Class GridItemBeforeEditEventArgs
        Inherits GridEventArgs
        Public Row As Integer
        Public Col As Integer
        Public Cancel As Boolean
    End Class

    Public Class GridItemChangedEventArgs
        Inherits GridEventArgs
        Public Row As Integer
        Public Col As Integer
        Public NewValue As Object
        Public OldValue As Object
        Public OriginalValue As Object
    End Class

    Public Class GridItemValidateEventArgs
        Inherits GridEventArgs
        Public Row As Integer
        Public Col As Integer
        Public NewValue As Object
        Public OldValue As Object
        Public Cancel As Boolean
    End Class
#End Region

End Class
