' Defines the argument classes, the grid collection, the navigation enum and the delegate
' signatures used by the DataWindow control's events. Most argument classes pair read-only
' properties with Friend fields, so only code in the same assembly can fill in the context (grid,
' name, row, column). Handlers read that context and answer through writable members such as
' Handled or the dynamic filter strings. GridCollection keeps a list of EasyGrid instances and,
' through CollectionBase's completion hooks, adds or removes them as child controls of the
' DataWindow assigned to it. Lookup by name matches UpdateTableName first and Name second,
' ignoring case.
Imports Easy


Imports System.Drawing.Printing
Imports System.Data.SqlTypes

Imports System.ComponentModel


Imports Easy.Win.Input

Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyReport

Partial Public Class DataWindow
    Inherits System.Windows.Forms.UserControl

    Partial Public Class GridItemSetDynamicFilterEventArgs
        ''' <summary>
        ''' Each read-only property here returns a Friend backing field, so a handler sees the
        ''' source table, row, column, grid and name but cannot change them.
        ''' </summary>
        Public ReadOnly Property SrcTable() As String
            Get
                Return Me._SrcTable
            End Get
        End Property
        Friend _SrcTable As String
        Public ReadOnly Property Row() As Integer
            Get
                Return Me._Row
            End Get
        End Property
        Friend _Row As Integer
        Public ReadOnly Property Col() As Integer
            Get
                Return Me._Col
            End Get
        End Property
        Friend _Col As Integer
        ''' <summary>
        ''' Unlike the context above, both filter strings are read-write, so an event handler can
        ''' supply filter text on the same argument object.
        ''' </summary>
        Public Property DynamicFixedFilter() As String
            Get
                Return Me._DynamicFixedFilter
            End Get
            Set(ByVal Value As String)
                Me._DynamicFixedFilter = Value
            End Set
        End Property
        Private _DynamicFixedFilter As String
        Public Property DynamicTempFilter() As String
            Get
                Return Me._DynamicTempFilter
            End Get
            Set(ByVal Value As String)
                Me._DynamicTempFilter = Value
            End Set
        End Property
        Private _DynamicTempFilter As String
        Public ReadOnly Property Grid() As EasyGrid
            Get
                Return Me._Grid
            End Get
        End Property
        Friend _Grid As EasyGrid
        Public ReadOnly Property Name() As String
            Get
                Return Me._Name
            End Get
        End Property
        Friend _Name As String
    End Class
    ''' <summary>
    ''' Key data is held in public fields, so both the raiser and any handler can read or overwrite
    ''' them; only Grid and Name are read-only.
    ''' </summary>
    Public Class GridItemKeyEventArgs
        Public Row As Integer
        Public Col As Integer
        Public Alt As Boolean
        Public Control As Boolean
        Public Shift As Boolean
        Public KeyCode As System.Windows.Forms.Keys
        ''' <summary>
        ''' Handled is a plain field that a handler sets to True; it starts False, as for any
        ''' Boolean field.
        ''' </summary>
        Public Handled As Boolean
        Public ReadOnly Property Grid() As EasyGrid
            Get
                Return Me._Grid
            End Get
        End Property
        Friend _Grid As EasyGrid
        Public ReadOnly Property Name() As String
            Get
                Return Me._Name
            End Get
        End Property
        Friend _Name As String
    End Class
    Public Class GridItemKeyPressEventArgs
        Public Row As Integer
        Public Col As Integer
        Public KeyChar As Char
        Public ReadOnly Property Grid() As EasyGrid
            Get
                Return Me._Grid
            End Get
        End Property
        Friend _Grid As EasyGrid
        Public ReadOnly Property Name() As String
            Get
                Return Me._Name
            End Get
        End Property
        Friend _Name As String
    End Class
    Public Class GridRowColEventArgs
        Public Row As Integer
        Public Col As Integer
        Public ReadOnly Property Grid() As EasyGrid
            Get
                Return Me._Grid
            End Get
        End Property
        Friend _Grid As EasyGrid
        Public ReadOnly Property Name() As String
            Get
                Return Me._Name
            End Get
        End Property
        Friend _Name As String
    End Class

    ''' <summary>
    ''' Editor is typed Object rather than a specific editor class, so a handler must cast it before
    ''' using editor-specific members.
    ''' </summary>
    Public Class BaseItemDoubleClickEventArgs

        Public Property Handled() As Boolean
            Get
                Return Me._Handled
            End Get
            Set(ByVal Value As Boolean)
                Me._Handled = Value
            End Set
        End Property
        Private _Handled As Boolean
        Public ReadOnly Property Editor() As Object
            Get
                Return Me._Editor
            End Get
        End Property
        Friend _Editor As Object
        Public ReadOnly Property Name() As String
            Get
                Return Me._Name
            End Get
        End Property
        Friend _Name As String
    End Class

    ''' <summary>
    ''' Carries the grid cell that was double-clicked; Handled is a writable field, while Grid and
    ''' Name come from Friend fields.
    ''' </summary>
    Public Class GridItemDoubleClickEventArgs
        Public Row As Integer
        Public Col As Integer
        Public ReadOnly Property Grid() As EasyGrid
            Get
                Return Me._Grid
            End Get
        End Property
        Friend _Grid As EasyGrid
        Public ReadOnly Property Name() As String
            Get
                Return Me._Name
            End Get
        End Property
        Friend _Name As String
        Public Handled As Boolean
    End Class

    ''' <summary>
    ''' Every member is a plain public field, so any handler can read or overwrite the mode, new ID,
    ''' format, code and Build flag.
    ''' </summary>
    Public Class BuildPrimaryKeyEventArgs
        Public AddOrEdit As AddOrEditEnum
        Public NewID As Integer
        Public Format As String
        Public Code As String
        Public Build As Boolean
    End Class
    ''' <summary>
    ''' Gives a paint handler the EasyImage editor, its name and the Graphics object to draw with,
    ''' all read-only.
    ''' </summary>
    Public Class BaseImagePaintEventArgs

        Public ReadOnly Property Editor() As EasyImage
            Get
                Return Me._Editor
            End Get
        End Property
        Friend _Editor As EasyImage

        Public ReadOnly Property Name() As String
            Get
                Return Me._Name
            End Get
        End Property
        Friend _Name As String
        Public ReadOnly Property Graphics() As System.Drawing.Graphics
            Get
                Return Me._Graphics
            End Get
        End Property
        Friend _Graphics As System.Drawing.Graphics
    End Class

    ''' <summary>
    ''' Ties the list of grids to the DataWindow's Controls collection: inserting adds the grid as a
    ''' child control, removing takes it off, and clearing strips every EasyGrid child.
    ''' </summary>
    Public Class GridCollection
        Inherits System.Collections.CollectionBase


        ''' <summary>
        ''' While build is True, inserted grids are not added to the DataWindow's controls; removal
        ''' and clear still touch the controls whatever this flag holds.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
        Public build As Boolean
        ''' <summary>
        ''' Must be assigned before any Add while build is False, and before any Remove or Clear,
        ''' because the completion hooks below call members on it.
        ''' </summary>
        Public DataWindow As DataWindow
        ''' <summary>
        ''' Creates a blank EasyGrid and inserts it, which runs OnInsertComplete, then returns it so
        ''' the caller can configure it.
        ''' </summary>
        Public Function Add() As EasyGrid
            Dim G As New EasyGrid
            List.Add(G)
            Return G
        End Function
        ''' <summary>
        ''' Returns the same grid it was given, typed as Object.
        ''' </summary>
        Public Function Add(ByVal Grid As EasyGrid) As Object
            List.Add(Grid)
            Return Grid
        End Function

        ''' <summary>
        ''' An out-of-range index shows a message box and removes nothing, with no exception; for
        ''' example, with three grids, index 3 or -1 only shows the message.
        ''' </summary>
        Public Sub Remove(ByVal index As Integer)
            ' Check to see if there is a gird at the supplied index.
            If index > Count - 1 Or index < 0 Then
                System.Windows.Forms.MessageBox.Show("Index not valid!")
            Else
                List.RemoveAt(index)
            End If
        End Sub
        ''' <summary>
        ''' No range check here: an invalid index fails inside the underlying list rather than
        ''' showing the message box that Remove uses.
        ''' </summary>
        Default Public Overloads ReadOnly Property Item(ByVal index As Integer) As EasyGrid
            Get
                Return CType(List(index), EasyGrid)
            End Get
        End Property
        ''' <summary>
        ''' Resolves the name through IndexOf; when nothing matches, IndexOf returns -1 and indexing
        ''' the list with it throws.
        ''' </summary>
        Default Public Overloads ReadOnly Property Item(ByVal name As String) As EasyGrid
            Get
                Return CType(List(Me.IndexOf(name)), EasyGrid)
            End Get
        End Property
        ''' <summary>
        ''' Makes two separate passes: every grid's UpdateTableName is checked before any Name,
        ''' comparing upper-cased strings. If grid 0 is named "ORDERS" and grid 1 has
        ''' UpdateTableName "orders", IndexOf("Orders") returns 1, because the first pass wins. List
        ''' items are Object, so these member accesses are late-bound.
        ''' </summary>
        Public Function IndexOf(ByVal Name As String) As Integer
            Dim I As Integer
            For I = 0 To List.Count - 1
                If UCase(Name) = UCase(List(I).UpdateTableName) Then
                    Return I
                End If
            Next
            For I = 0 To List.Count - 1
                If UCase(Name) = UCase(List(I).Name) Then
                    Return I
                End If
            Next
            ' -1 signals no match in either pass.
            Return -1
        End Function

        ''' <summary>
        ''' CollectionBase calls this after an item is stored, so a grid added during a build is
        ''' kept in the list but is not shown as a child control.
        ''' </summary>
        Protected Overrides Sub OnInsertComplete(ByVal index As Integer, ByVal value As Object)
            If build = False Then
                DataWindow.Controls.Add(value)
            End If
        End Sub
        ''' <summary>
        ''' Runs after each successful Remove, whether or not build is set, so the grid also leaves
        ''' the DataWindow's controls.
        ''' </summary>
        Protected Overrides Sub OnRemoveComplete(ByVal index As Integer, ByVal value As Object)
            DataWindow.Controls.Remove(value)
        End Sub
        ''' <summary>
        ''' Clear does not pass the removed items to this hook, so the loop scans the DataWindow's
        ''' controls and removes every EasyGrid it finds, including any not held in this collection.
        ''' It walks backward because removing a control shifts the later indexes down. With grids
        ''' at indexes 1 and 2, a forward loop would remove 1, move the other grid to index 1 and
        ''' then skip it.
        ''' </summary>
        Protected Overrides Sub OnClearComplete()
            Dim c
            For I As Integer = DataWindow.Controls.Count - 1 To 0 Step -1
                c = DataWindow.Controls(I)
                If TypeOf c Is EasyGrid Then
                    DataWindow.Controls.Remove(c)
                End If
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Exposes the clicked input Button read-only, with a writable Handled field for the handler.
    ''' </summary>
    Public Class ButtonClickEventArges

        Public ReadOnly Property Button() As Easy.Win.Input.Button
            Get
                Return Me._Button
            End Get
        End Property
        Friend _Button As Easy.Win.Input.Button
        Public Handled As Boolean
    End Class
    ''' <summary>
    ''' Uses m_-prefixed Friend fields for the grid and range; the handler reads them through
    ''' read-only properties, together with the name.
    ''' </summary>
    Public Class GridAfterSelChangeEventArgs
        Friend m_Grid As EasyGrid
        Friend _Name As String
        Friend m_NewRange As C1.Win.C1FlexGrid.CellRange

        Public ReadOnly Property Grid() As EasyGrid
            Get
                Return Me.m_Grid
            End Get
        End Property

        Public ReadOnly Property Name() As String
            Get
                Return Me._Name
            End Get
        End Property

        ''' <summary>
        ''' The cell range the selection has moved to, as the C1FlexGrid CellRange type.
        ''' </summary>
        Public ReadOnly Property NewRange() As C1.Win.C1FlexGrid.CellRange
            Get
                Return Me.m_NewRange
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Values 0 to 3 name the four moves: first, previous, next and last. Next and End are
    ''' bracketed because both are Visual Basic keywords.
    ''' </summary>
    Public Enum DirectionEnum
        Top = 0
        Prior = 1
        [Next] = 2
        [End] = 3
    End Enum

    ''' <summary>
    ''' Signatures for the DataWindow's events. Several reuse System.EventArgs when no data is
    ''' passed, or CancelEventArgs so a handler can set Cancel.
    ''' </summary>
    Public Delegate Sub AfterCancelEventHandler(ByVal sender As System.Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Takes CancelEventArgs, as the before-events do, so a handler receives a Cancel flag here
    ''' too.
    ''' </summary>
    Public Delegate Sub AfterDeleteEventHandler(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs)
    Public Delegate Sub AfterLoadTemplateEventHandler(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Public Delegate Sub AfterSaveEventHandler(ByVal sender As System.Object, ByVal e As AfterSaveEventArgs)
    Public Delegate Sub BaseImagePaintEventHandler(ByVal sender As System.Object, ByVal e As BaseImagePaintEventArgs)
    Public Delegate Sub BaseItemBeforeValueChangedEventHandler(ByVal sender As Object, ByVal e As BaseItemBeforeValueChangedEventArgs)
    Public Delegate Sub BaseItemDoubleClickEventHandler(ByVal sender As Object, ByVal e As BaseItemDoubleClickEventArgs)
    Public Delegate Sub BaseItemEnterEventHandler(ByVal sender As Object, ByVal e As BaseItemEventArgs)
    Public Delegate Sub BaseItemKeyDownEventHandler(ByVal sender As System.Object, ByVal e As BaseItemKeyEventArgs)
    Public Delegate Sub BaseItemKeyPressEventHandler(ByVal sender As System.Object, ByVal e As BaseItemKeyPressEventArgs)
    Public Delegate Sub BaseItemKeyUpEventHandler(ByVal sender As System.Object, ByVal e As BaseItemKeyEventArgs)
    Public Delegate Sub BaseItemLeaveEventHandler(ByVal sender As Object, ByVal e As BaseItemEventArgs)
    Public Delegate Sub BaseItemSetDynamicFilterEventHandler(ByVal sender As Object, ByVal e As BaseItemSetDynamicFilterEventArgs)
    Public Delegate Sub BaseItemTextChangedEventHandler(ByVal sender As Object, ByVal e As BaseItemEventArgs)
    Public Delegate Sub BaseItemValidatingEventHandler(ByVal sender As Object, ByVal e As BaseItemValidatingEventArgs)
    Public Delegate Sub BaseItemValueChangedEventHandler(ByVal sender As Object, ByVal e As BaseItemValueChangedEventArgs)
    Public Delegate Sub BeforeAddNewEventHandler(ByVal sender As System.Object, ByVal e As BeforeAddNewEventArgs)
    ''' <summary>
    ''' BeforeCancel and BeforeEdit both take CancelEventArgs, so a handler can set Cancel on the
    ''' argument.
    ''' </summary>
    Public Delegate Sub BeforeCancelEventHandler(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs)
    Public Delegate Sub BeforeDeleteEventHandler(ByVal sender As System.Object, ByVal e As BeforeDeleteEventArgs)
    Public Delegate Sub BeforeEditEventHandler(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs)
    Public Delegate Sub BeforeSaveEventHandler(ByVal sender As System.Object, ByVal e As BeforeSaveEventArgs)
    Public Delegate Sub BeginAddNewEventHandler(ByVal sender As Object, ByVal e As BeginAddNewEventArgs)
    Public Delegate Sub BeginEditEventHandler(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Public Delegate Sub BuildPrimaryKeyEventHandler(ByVal sender As Object, ByVal e As BuildPrimaryKeyEventArgs)
    Public Delegate Sub ButtonClickEventHandler(ByVal sender As System.Object, ByVal e As ButtonClickEventArges)
    Public Delegate Sub GridAfterDeleteRowEventHandler(ByVal sender As System.Object, ByVal e As GridAfterDeleteRowEventArgs)
    Public Delegate Sub GridAfterInsertRowEventHandler(ByVal sender As System.Object, ByVal e As GridAfterInsertRowEventArgs)
    Public Delegate Sub GridAfterRowColChangeEventHandler(ByVal sender As Object, ByVal e As GridAfterRowColChangeEventArgs)

    Public Delegate Sub GridAfterSelChangeEventHandler(ByVal sender As Object, ByVal e As GridAfterSelChangeEventArgs)
    Public Delegate Sub GridBeforeDeleteRowEventHandler(ByVal sender As System.Object, ByVal e As GridBeforeDeleteRowEventArgs)
    Public Delegate Sub GridBeforeInsertRowEventHandler(ByVal sender As System.Object, ByVal e As GridBeforeInsertRowEventArgs)
    Public Delegate Sub GridBeforeRowColChangeEventHandler(ByVal sender As Object, ByVal e As GridBeforeRowColChangeEventArgs)

    ''' <summary>
    ''' Cell button click, click, double-click, enter cell, leave cell and change-edit all share
    ''' GridRowColEventArgs, which carries only row, column, grid and name.
    ''' </summary>
    Public Delegate Sub GridCellButtonClickEventHandler(ByVal sender As System.Object, ByVal e As GridRowColEventArgs)
    Public Delegate Sub GridClickEventHandler(ByVal sender As System.Object, ByVal e As GridRowColEventArgs)

    ''' <summary>
    ''' The column editor enter and leave events pass plain EventArgs, so handlers get no row or
    ''' column through the argument.
    ''' </summary>
    Public Delegate Sub GridColEditorEnterEventHandler(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Public Delegate Sub GridColEditorLeaveEventHandler(ByVal sender As System.Object, ByVal e As System.EventArgs)

    Public Delegate Sub GridDoubleClickEventHandler(ByVal sender As System.Object, ByVal e As GridRowColEventArgs)

    Public Delegate Sub GridEnterCellEventHandler(ByVal sender As Object, ByVal e As GridRowColEventArgs)

    Public Delegate Sub GridFillEndEventHandler(ByVal sender As System.Object, ByVal e As GridEventArgs)
    Public Delegate Sub GridFillRowEndEventHandler(ByVal sender As System.Object, ByVal e As GridEventArgs)
    Public Delegate Sub GridFillingEventHandler(ByVal sender As System.Object, ByVal e As GridFillingEventArgs)
    Public Delegate Sub GridItemBeforeEditEventHandler(ByVal sender As Object, ByVal e As GridItemBeforeEditEventArgs)
    Public Delegate Sub GridItemChangeEditEventHandler(ByVal sender As System.Object, ByVal e As GridRowColEventArgs)
    Public Delegate Sub GridItemChangedEventHandler(ByVal sender As System.Object, ByVal e As GridItemChangedEventArgs)
    ''' <summary>
    ''' Uses GridItemDoubleClickEventArgs, which adds a writable Handled field to the row and
    ''' column.
    ''' </summary>
    Public Delegate Sub GridItemDoubeClickEventHandler(ByVal sender As Object, ByVal e As GridItemDoubleClickEventArgs)
    ''' <summary>
    ''' Key down and key up share GridItemKeyEventArgs, with modifier flags and Handled; key press
    ''' uses the separate class carrying KeyChar.
    ''' </summary>
    Public Delegate Sub GridItemKeyDownEditEventHandler(ByVal sender As Object, ByVal e As GridItemKeyEventArgs)
    Public Delegate Sub GridItemKeyPressEditEventHandler(ByVal sender As Object, ByVal e As GridItemKeyPressEventArgs)
    Public Delegate Sub GridItemKeyUpEditEventHandler(ByVal sender As Object, ByVal e As GridItemKeyEventArgs)
    Public Delegate Sub GridItemSetDynamicFilterEventHandler(ByVal sender As Object, ByVal e As GridItemSetDynamicFilterEventArgs)
    Public Delegate Sub GridItemValidateEventHandler(ByVal sender As Object, ByVal e As GridItemValidateEventArgs)
    Public Delegate Sub GridLeaveCellEventHandler(ByVal sender As Object, ByVal e As GridRowColEventArgs)
    ''' <summary>
    ''' Passes the standard Windows Forms mouse arguments: buttons, position, clicks and wheel
    ''' delta.
    ''' </summary>
    Public Delegate Sub GridMouseUpEventHandler(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Delegate Sub GridRetrieveEventHandler(ByVal sender As System.Object, ByVal e As GridRetrieveEventArgs)
    Public Delegate Sub ImageDataChangedEventHandler(ByVal sender As System.Object, ByVal e As BaseItemEventArgs)

    Public Delegate Sub RecordChangedEventHandler(ByVal sender As System.Object, ByVal e As System.EventArgs)



End Class
