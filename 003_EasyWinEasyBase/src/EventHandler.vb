''' <summary>
''' Event hub of the basic data library. Each Friend method raises one event synchronously on the caller's thread
''' and passes the same args object to every handler, so the flags a handler sets (Cancel, Handled, UnDoDefault,
''' AttachFilter, the dynamic filters) are visible to the raising code once the method returns. Methods that take a
''' Form pass it on as the sender; the others send this object. Inside this namespace the unqualified name
''' EventHandler means this class, not System.EventHandler.
''' </summary>
Public Class EventHandler
    ''' <summary>
    ''' Args for AssistantBeforeAdd. Every member is a public field, so the raising code fills
    ''' TypeID before the event and a handler may write any of them; whatever the fields hold when
    ''' the raise method returns is what the caller sees. Cancel starts False, so with no handler
    ''' attached, or with handlers that leave it alone, the caller reads False.
    ''' </summary>
    Public Class AssistantBeforeAddEventArgs
        Public TypeID As String
        Public Cancel As Boolean
    End Class

    ''' <summary>
    ''' Args for AssistantBeforeEdit, shaped like the add args plus the ItemID of the record about
    ''' to be edited. ItemID is an Integer field, so if the caller never sets it a handler reads 0
    ''' rather than Nothing. Cancel is the field meant as the answer, but TypeID and ItemID are
    ''' writable too.
    ''' </summary>
    Public Class AssistantBeforeEditEventArgs
        Public TypeID As String
        Public ItemID As Integer
        Public Cancel As Boolean
    End Class

    ''' <summary>
    ''' One class serves both AssistantBeforeDelete and AssistantAfterDelete, so Cancel and
    ''' LogicDelete exist on the after event as well; whether either is read there is decided by the
    ''' raising code, not by this class. LogicDelete is a plain public Boolean, so a before-delete
    ''' handler can change it and the value it leaves is what the caller reads back.
    ''' </summary>
    Public Class AssistantDeleteEventArgs
        Public TypeID As String
        Public ItemID As Integer
        Public LogicDelete As Boolean
        Public Cancel As Boolean
    End Class

    ''' <summary>
    ''' Shared by AssistantBeforeSave and AssistantAfterSave. EditMode carries the DBKeyAddOrEdit
    ''' value the caller supplies for this save; like the other fields it is public and writable, so
    ''' a handler that changes it changes what the caller sees afterwards.
    ''' </summary>
    Public Class AssistantSaveEventArgs
        Public TypeID As String
        Public ItemID As Integer
        Public EditMode As Easy.Win.EasyUser.DBKeyAddOrEdit
        Public Cancel As Boolean
    End Class

    ''' <summary>
    ''' Args for both AssistantBeforeUnDelete and AssistantAfterUnDelete, the delete shape without
    ''' LogicDelete. With several handlers each reads the Cancel value the previous one left and the
    ''' last write wins: if the first sets True and the second sets False, the caller sees False.
    ''' </summary>
    Public Class AssistantUnDeleteEventArgs
        Public TypeID As String
        Public ItemID As Integer
        Public Cancel As Boolean
    End Class

    ''' <summary>
    ''' Notification args for BasicAfterRetrieveData; no flag comes back. The data sits in Friend
    ''' fields behind read-only properties, so handlers outside this assembly can read ItemClassID
    ''' and Grid but cannot reassign them.
    ''' </summary>
    Public Class BasicAfterRetrieveDataEventArgs
        ''' <summary>
        ''' Friend rather than Private so that code elsewhere in the assembly, such as
        ''' _BasicManagerFormCommandClick at the end of this class for its own args type, can assign
        ''' these fields after creating the object; there is no constructor, so each field keeps its
        ''' type default until assigned.
        ''' </summary>
        Friend _ItemClassID As String
        Friend m_Grid As EasyGrid
        Public ReadOnly Property ItemClassID() As String
            Get
                Return _ItemClassID
            End Get
        End Property
        Public ReadOnly Property Grid() As EasyGrid
            Get
                Return m_Grid
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Args for BasicAfterRetrieveRow; adds Row, the grid row the caller reports, so a handler can
    ''' work on that one row of Grid. Like the retrieve-data args it is read-only from outside the
    ''' assembly.
    ''' </summary>
    Public Class BasicAfterRetrieveRowEventArgs
        Friend _ItemClassID As String
        Friend m_Grid As EasyGrid
        Friend m_Row As Integer
        Public ReadOnly Property ItemClassID() As String
            Get
                Return _ItemClassID
            End Get
        End Property
        Public ReadOnly Property Grid() As EasyGrid
            Get
                Return m_Grid
            End Get
        End Property
        Public ReadOnly Property Row() As Integer
            Get
                Return m_Row
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Args for BasicBaseImagePaint: the data window, the item, a Name and the Graphics supplied by
    ''' the raising code. Nothing here returns a value, so a handler's only effect is what it does
    ''' with those objects, such as drawing through Graphics.
    ''' </summary>
    Public Class BasicBaseImagePaintEventArgs
        Friend _DataWindow As BasicDataWindow
        Friend _ItemClassID As String
        Friend _ItemID As Integer
        Friend _Name As String
        Friend _Graphics As System.Drawing.Graphics
        Public ReadOnly Property DataWindow() As BasicDataWindow
            Get
                Return _DataWindow
            End Get
        End Property
        Public ReadOnly Property ItemClassID() As String
            Get
                Return _ItemClassID
            End Get
        End Property
        Public ReadOnly Property ItemID() As Integer
            Get
                Return _ItemID
            End Get
        End Property
        Public ReadOnly Property Name() As String
            Get
                Return _Name
            End Get
        End Property
        Public ReadOnly Property Graphics() As System.Drawing.Graphics
            Get
                Return _Graphics
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Args for BasicBeforeAdd, made only of public fields, so the caller fills ItemClassID and
    ''' ParentID and a handler answers through Cancel. ParentID is an Integer: if the caller does
    ''' not set it a handler sees 0.
    ''' </summary>
    Public Class BasicBeforeAddEventArgs
        Public ItemClassID As String
        Public ParentID As Integer
        Public Cancel As Boolean
    End Class

    ''' <summary>
    ''' Args for BasicBeforeEdit. Unlike BasicBeforeAddEventArgs, the identity fields are Friend
    ''' with read-only properties and only Cancel is public, so a handler outside the assembly can
    ''' veto the edit but cannot point it at another item or editor.
    ''' </summary>
    Public Class BasicBeforeEditEventArgs
        Friend _DataEditor As BasicDataEditor
        Friend _ItemClassID As String
        Friend _ItemID As Integer
        Public Cancel As Boolean
        Public ReadOnly Property DataEditor() As BasicDataEditor
            Get
                Return _DataEditor
            End Get
        End Property
        Public ReadOnly Property ItemClassID() As String
            Get
                Return _ItemClassID
            End Get
        End Property
        Public ReadOnly Property ItemID() As Integer
            Get
                Return _ItemID
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Args for BasicBeginAdd. There is no Cancel field, so a handler cannot stop the add here;
    ''' only BasicBeforeAdd offers a veto. IsCopy is read-only and reports what the caller stored,
    ''' False when the caller does not set it.
    ''' </summary>
    Public Class BasicBeginAddEventArgs
        Friend _DataEditor As BasicDataEditor
        Friend _ItemClassID As String
        Friend _IsCopy As Boolean
        Public ReadOnly Property DataEditor() As BasicDataEditor
            Get
                Return _DataEditor
            End Get
        End Property
        Public ReadOnly Property ItemClassID() As String
            Get
                Return _ItemClassID
            End Get
        End Property
        Public ReadOnly Property IsCopy() As Boolean
            Get
                Return _IsCopy
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Args for BasicBeginEdit, the counterpart of BasicBeginAddEventArgs for an existing item; it
    ''' too has no Cancel, so it only informs handlers and hands them the data editor.
    ''' </summary>
    Public Class BasicBeginEditEventArgs
        Friend _DataEditor As BasicDataEditor
        Friend _ItemClassID As String
        Friend _ItemID As Integer
        Public ReadOnly Property DataEditor() As BasicDataEditor
            Get
                Return _DataEditor
            End Get
        End Property
        Public ReadOnly Property ItemClassID() As String
            Get
                Return _ItemClassID
            End Get
        End Property
        Public ReadOnly Property ItemID() As Integer
            Get
                Return _ItemID
            End Get
        End Property
    End Class

    ''' <summary>
    ''' One class serves four events: BasicBeforeCheck, BasicAfterCheck, BasicBeforeUnCheck and
    ''' BasicAfterUnCheck. Cancel is therefore present on the after events too; whether it is read
    ''' there is up to the raising code.
    ''' </summary>
    Public Class BasicCheckEventArgs
        Friend _ItemClassID As String
        Friend _ItemID As Integer
        Public Cancel As Boolean
        Public ReadOnly Property ItemClassID() As String
            Get
                Return _ItemClassID
            End Get
        End Property
        Public ReadOnly Property ItemID() As Integer
            Get
                Return _ItemID
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Args for BasicDataEditorCommandClick. CommandName names the command and Handled, starting
    ''' False, is the one writable field; a handler that performs the command itself sets it, and
    ''' the raising code can see that once the raise method returns.
    ''' </summary>
    Public Class BasicDataEditorCommandClickEventArgs
        Friend _DataEditor As BasicDataEditor
        Friend _ItemClassID As String
        Friend _ItemID As Integer
        Friend _CommandName As String
        Public Handled As Boolean
        Public ReadOnly Property DataEditor() As BasicDataEditor
            Get
                Return _DataEditor
            End Get
        End Property
        Public ReadOnly Property ItemClassID() As String
            Get
                Return _ItemClassID
            End Get
        End Property
        Public ReadOnly Property ItemID() As Integer
            Get
                Return _ItemID
            End Get
        End Property
        Public ReadOnly Property CommandName() As String
            Get
                Return _CommandName
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Args for BasicDataEditorFormLoad: the data editor and item class, both read-only, with no
    ''' return field, so handlers can act on the editor but report nothing back through this object.
    ''' </summary>
    Public Class BasicDataEditorFormLoadEventArgs
        Friend _DataEditor As BasicDataEditor
        Friend _ItemClassID As String
        Public ReadOnly Property DataEditor() As BasicDataEditor
            Get
                Return _DataEditor
            End Get
        End Property
        Public ReadOnly Property ItemClassID() As String
            Get
                Return _ItemClassID
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Args for BasicBeforeDelete and BasicAfterDelete. All fields are public, unlike the editor
    ''' args, so a handler can alter ItemClassID, ItemID or LogicDelete as well as Cancel, and the
    ''' caller sees whatever was left when the event returns.
    ''' </summary>
    Public Class BasicDeleteEventArgs
        Public ItemClassID As String
        Public ItemID As Integer
        Public LogicDelete As Boolean
        Public Cancel As Boolean
    End Class

    ''' <summary>
    ''' Shared by BasicBeforeUnDelete and BasicAfterUnDelete; the same public-field shape as the
    ''' delete args without LogicDelete.
    ''' </summary>
    Public Class BasicUnDeleteEventArgs
        Public ItemClassID As String
        Public ItemID As Integer
        Public Cancel As Boolean
    End Class

    ''' <summary>
    ''' CustomGroupTableName stays Nothing unless a handler sets it; an empty string means no grouping tree.
    ''' </summary>
    Public Class BasicItemManagerFormLoadEventArgs
        Friend _ItemClassID As String
        Public CustomGroupTableName As String
        Public ReadOnly Property ItemClassID() As String
            Get
                Return _ItemClassID
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Args for BasicItemPropChanged with the field name, edit mode and new value. NewValue is
    ''' typed Object, so a handler must test for Nothing and convert it itself; there is no old
    ''' value and no Cancel, so handlers can only react to the change.
    ''' </summary>
    Public Class BasicItemPropChangedEventArgs
        Friend _DataEditor As BasicDataEditor
        Friend _ItemClassID As String
        Friend _ItemID As Integer
        Friend _FieldName As String
        Friend _EditMode As Easy.Win.MiriBex.OperateModeEnum
        Friend _NewValue As Object
        Public ReadOnly Property DataEditor() As BasicDataEditor
            Get
                Return _DataEditor
            End Get
        End Property
        Public ReadOnly Property ItemClassID() As String
            Get
                Return _ItemClassID
            End Get
        End Property
        Public ReadOnly Property ItemID() As Integer
            Get
                Return _ItemID
            End Get
        End Property
        Public ReadOnly Property FieldName() As String
            Get
                Return _FieldName
            End Get
        End Property
        Public ReadOnly Property EditMode() As Easy.Win.MiriBex.OperateModeEnum
            Get
                Return _EditMode
            End Get
        End Property
        Public ReadOnly Property NewValue() As Object
            Get
                Return _NewValue
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Args for BasicItemSetDynamicFilter. Everything describing the field, its source table and
    ''' its combo box is read-only; a handler answers only through the two public filter strings.
    ''' </summary>
    Public Class BasicItemSetDynamicFilterEventArgs
        Friend _DataEditor As BasicDataEditor
        Friend _ItemClassID As String
        Friend _ItemID As Integer
        Friend _FieldName As String
        Friend _SrcTable As String
        Friend _ComboBox As Easy.Win.Input.EasyComboBox
        ''' <summary>
        ''' Both filters start as Nothing and stay so if no handler writes them. Each is a single
        ''' string, so two handlers writing the same field do not combine: the later write replaces
        ''' the earlier.
        ''' </summary>
        Public DynamicFixedFilter As String
        Public DynamicTempFilter As String
        Public ReadOnly Property DataEditor() As BasicDataEditor
            Get
                Return _DataEditor
            End Get
        End Property
        Public ReadOnly Property ItemClassID() As String
            Get
                Return _ItemClassID
            End Get
        End Property
        Public ReadOnly Property ItemID() As Integer
            Get
                Return _ItemID
            End Get
        End Property
        Public ReadOnly Property FieldName() As String
            Get
                Return _FieldName
            End Get
        End Property
        Public ReadOnly Property SrcTable() As String
            Get
                Return _SrcTable
            End Get
        End Property
        Public ReadOnly Property ComboBox() As Easy.Win.Input.EasyComboBox
            Get
                Return _ComboBox
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Args for BasicManagerFormCommandClick, filled by _BasicManagerFormCommandClick at the end of
    ''' this class or by a caller that builds it and uses the Sub overload; Handled starts False and
    ''' is the only value that flows back.
    ''' </summary>
    Public Class BasicManagerFormCommandClickEventArgs
        Friend _ItemClassID As String
        Friend _CommandName As String
        Friend _Grid As EasyGrid
        Public Handled As Boolean
        Public ReadOnly Property ItemClassID() As String
            Get
                Return _ItemClassID
            End Get
        End Property
        Public ReadOnly Property CommandName() As String
            Get
                Return _CommandName
            End Get
        End Property
        Public ReadOnly Property Grid() As EasyGrid
            Get
                Return _Grid
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Args for BasicManagerFormInsertCommand: only the item class and no flag, so handlers cannot
    ''' veto or redirect anything through this object.
    ''' </summary>
    Public Class BasicManagerFormInsertCommandEventArgs
        Friend _ItemClassID As String
        Public ReadOnly Property ItemClassID() As String
            Get
                Return _ItemClassID
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A handler returns an extra filter in AttachFilter; the caller adds it to the list's query.
    ''' </summary>
    Public Class BasicOnRetrieveDataEventArgs
        Friend _ItemClassID As String
        Friend _TableName As String
        ''' <summary>
        ''' AttachFilter is one string and starts as Nothing; with several handlers the last
        ''' assignment wins, so a handler that wants to keep an earlier handler's condition must
        ''' combine it with the current value instead of overwriting it.
        ''' </summary>
        Public AttachFilter As String
        Public ReadOnly Property ItemClassID() As String
            Get
                Return _ItemClassID
            End Get
        End Property
        Public ReadOnly Property TableName() As String
            Get
                Return _TableName
            End Get
        End Property
    End Class

    ''' <summary>
    ''' One class for both BasicItemPropBeforeEdit and BasicItemPropValidate. The editor, item,
    ''' field name and edit mode are read-only; Cancel is the single answer a handler gives, and
    ''' each handler sees the value the one before it left.
    ''' </summary>
    Public Class BasicPropEditEventArgs
        Friend _DataEditor As BasicDataEditor
        Friend _ItemClassID As String
        Friend _ItemID As Integer
        Friend _FieldName As String
        Friend _EditMode As Easy.Win.MiriBex.OperateModeEnum
        Public Cancel As Boolean
        Public ReadOnly Property DataEditor() As BasicDataEditor
            Get
                Return _DataEditor
            End Get
        End Property
        Public ReadOnly Property ItemClassID() As String
            Get
                Return _ItemClassID
            End Get
        End Property
        Public ReadOnly Property ItemID() As Integer
            Get
                Return _ItemID
            End Get
        End Property
        Public ReadOnly Property FieldName() As String
            Get
                Return _FieldName
            End Get
        End Property
        Public ReadOnly Property EditMode() As Easy.Win.MiriBex.OperateModeEnum
            Get
                Return _EditMode
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Args for BasicRecordChanged: the editor and the item ID the caller reports, all read-only
    ''' and without a flag, so the event is a notification only.
    ''' </summary>
    Public Class BasicRecordChangedEventArgs
        Friend _DataEditor As BasicDataEditor
        Friend _ItemClassID As String
        Friend _ItemID As Integer
        Public ReadOnly Property DataEditor() As BasicDataEditor
            Get
                Return _DataEditor
            End Get
        End Property
        Public ReadOnly Property ItemClassID() As String
            Get
                Return _ItemClassID
            End Get
        End Property
        Public ReadOnly Property ItemID() As Integer
            Get
                Return _ItemID
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Shared by BasicBeforeSave and BasicAfterSave, both raised with the calling form as sender.
    ''' Everything but Cancel is read-only here, unlike the public-field save args of the assistant
    ''' and group-node events, so a handler can veto a save but not change its item, parent or edit
    ''' mode.
    ''' </summary>
    Public Class BasicSaveEventArgs
        Friend _DataEditor As BasicDataEditor
        Friend _ItemClassID As String
        Friend _ItemID As Integer
        Friend _ParentID As Integer
        Friend _EditMode As Easy.Win.MiriBex.OperateModeEnum
        Public Cancel As Boolean
        Public ReadOnly Property DataEditor() As BasicDataEditor
            Get
                Return _DataEditor
            End Get
        End Property
        Public ReadOnly Property ItemClassID() As String
            Get
                Return _ItemClassID
            End Get
        End Property
        Public ReadOnly Property ItemID() As Integer
            Get
                Return _ItemID
            End Get
        End Property
        Public ReadOnly Property ParentID() As Integer
            Get
                Return _ParentID
            End Get
        End Property
        Public ReadOnly Property EditMode() As Easy.Win.MiriBex.OperateModeEnum
            Get
                Return _EditMode
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Args for BasicBeforeSaveGoupNode and BasicAfterSaveGoupNode. All fields are public,
    ''' including ID, ParentID and EditMode, so a before handler can rewrite them and the caller
    ''' reads the rewritten values once the event returns.
    ''' </summary>
    Public Class BasicSaveGroupNodeEventArgs
        Public ItemClassID As String
        Public ID As Integer
        Public ParentID As Integer
        Public EditMode As Easy.Win.EasyUser.DBKeyAddOrEdit
        Public Cancel As Boolean
    End Class

    ''' <summary>
    ''' Shared by OnAboutClick and OnHelpClick. Both fields are public; UnDoDefault starts False and
    ''' a handler sets it to True for the raising code to read after the raise returns. CommandName
    ''' is writable too, so a handler can change what the caller reads back.
    ''' </summary>
    Public Class CommandClickEventArgs
        Public CommandName As String
        Public UnDoDefault As Boolean
    End Class

    ''' <summary>
    ''' Args for GridAfterDeleteRow. Like every Grid args class it pairs the data window and item
    ''' with the grid and its Name, so one handler attached to the event can branch on Name;
    ''' DeletedRow is the row index the caller reports and is read-only.
    ''' </summary>
    Public Class GridAfterDeleteRowEventArgs
        Friend _DataWindow As BasicDataWindow
        Friend _ItemClassID As String
        Friend _ItemID As Integer
        Friend _Grid As EasyGrid
        Friend _Name As String
        Friend _DeletedRow As Integer
        Public ReadOnly Property DataWindow() As BasicDataWindow
            Get
                Return _DataWindow
            End Get
        End Property
        Public ReadOnly Property ItemClassID() As String
            Get
                Return _ItemClassID
            End Get
        End Property
        Public ReadOnly Property ItemID() As Integer
            Get
                Return _ItemID
            End Get
        End Property
        Public ReadOnly Property Grid() As EasyGrid
            Get
                Return _Grid
            End Get
        End Property
        Public ReadOnly Property Name() As String
            Get
                Return _Name
            End Get
        End Property
        Public ReadOnly Property DeletedRow() As Integer
            Get
                Return _DeletedRow
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Args for GridAfterInsertRow; NewRow carries the index of the inserted row as the caller
    ''' reports it, and as with the delete args there is no flag to send back.
    ''' </summary>
    Public Class GridAfterInsertRowEventArgs
        Friend _DataWindow As BasicDataWindow
        Friend _ItemClassID As String
        Friend _ItemID As Integer
        Friend _Grid As EasyGrid
        Friend _Name As String
        Friend _NewRow As Integer
        Public ReadOnly Property DataWindow() As BasicDataWindow
            Get
                Return _DataWindow
            End Get
        End Property
        Public ReadOnly Property ItemClassID() As String
            Get
                Return _ItemClassID
            End Get
        End Property
        Public ReadOnly Property ItemID() As Integer
            Get
                Return _ItemID
            End Get
        End Property
        Public ReadOnly Property Grid() As EasyGrid
            Get
                Return _Grid
            End Get
        End Property
        Public ReadOnly Property Name() As String
            Get
                Return _Name
            End Get
        End Property
        Public ReadOnly Property NewRow() As Integer
            Get
                Return _NewRow
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Args for GridAfterRowColChange, carrying both positions. Example: a caller moving from row
    ''' 2, column 3 to row 5, column 1 would set OldRow 2, OldCol 3, NewRow 5, NewCol 1; all four
    ''' are read-only, so a handler cannot redirect the move here.
    ''' </summary>
    Public Class GridAfterRowColChangeEventArgs
        Friend _DataWindow As BasicDataWindow
        Friend _ItemClassID As String
        Friend _ItemID As Integer
        Friend _Grid As EasyGrid
        Friend _Name As String
        Friend _NewRow As Integer
        Friend _NewCol As Integer
        Friend _OldRow As Integer
        Friend _OldCol As Integer
        Public ReadOnly Property DataWindow() As BasicDataWindow
            Get
                Return _DataWindow
            End Get
        End Property
        Public ReadOnly Property ItemClassID() As String
            Get
                Return _ItemClassID
            End Get
        End Property
        Public ReadOnly Property ItemID() As Integer
            Get
                Return _ItemID
            End Get
        End Property
        Public ReadOnly Property Grid() As EasyGrid
            Get
                Return _Grid
            End Get
        End Property
        Public ReadOnly Property Name() As String
            Get
                Return _Name
            End Get
        End Property
        Public ReadOnly Property NewRow() As Integer
            Get
                Return _NewRow
            End Get
        End Property
        Public ReadOnly Property NewCol() As Integer
            Get
                Return _NewCol
            End Get
        End Property
        Public ReadOnly Property OldRow() As Integer
            Get
                Return _OldRow
            End Get
        End Property
        Public ReadOnly Property OldCol() As Integer
            Get
                Return _OldCol
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Args for GridBeforeDeleteRow: Row is the row the caller reports for the deletion and Cancel
    ''' is the public veto, starting False.
    ''' </summary>
    Public Class GridBeforeDeleteRowEventArgs
        Friend _DataWindow As BasicDataWindow
        Friend _ItemClassID As String
        Friend _ItemID As Integer
        Friend _Grid As EasyGrid
        Friend _Name As String
        Friend _Row As Integer
        Public Cancel As Boolean
        Public ReadOnly Property DataWindow() As BasicDataWindow
            Get
                Return _DataWindow
            End Get
        End Property
        Public ReadOnly Property ItemClassID() As String
            Get
                Return _ItemClassID
            End Get
        End Property
        Public ReadOnly Property ItemID() As Integer
            Get
                Return _ItemID
            End Get
        End Property
        Public ReadOnly Property Grid() As EasyGrid
            Get
                Return _Grid
            End Get
        End Property
        Public ReadOnly Property Name() As String
            Get
                Return _Name
            End Get
        End Property
        Public ReadOnly Property Row() As Integer
            Get
                Return _Row
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Args for GridBeforeInsertRow. There is no row field, so a handler learns which grid is about
    ''' to get a row but not where; it can only refuse through Cancel.
    ''' </summary>
    Public Class GridBeforeInsertRowEventArgs
        Friend _DataWindow As BasicDataWindow
        Friend _ItemClassID As String
        Friend _ItemID As Integer
        Friend _Grid As EasyGrid
        Friend _Name As String
        Public Cancel As Boolean
        Public ReadOnly Property DataWindow() As BasicDataWindow
            Get
                Return _DataWindow
            End Get
        End Property
        Public ReadOnly Property ItemClassID() As String
            Get
                Return _ItemClassID
            End Get
        End Property
        Public ReadOnly Property ItemID() As Integer
            Get
                Return _ItemID
            End Get
        End Property
        Public ReadOnly Property Grid() As EasyGrid
            Get
                Return _Grid
            End Get
        End Property
        Public ReadOnly Property Name() As String
            Get
                Return _Name
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Args for GridBeforeRowColChange: the same four positions as the after args plus Cancel. With
    ''' two handlers the last write wins: if the first sets Cancel True and the second sets it
    ''' False, the raising code reads False.
    ''' </summary>
    Public Class GridBeforeRowColChangeEventArgs
        Friend _DataWindow As BasicDataWindow
        Friend _ItemClassID As String
        Friend _ItemID As Integer
        Friend _Grid As EasyGrid
        Friend _Name As String
        Friend _NewRow As Integer
        Friend _NewCol As Integer
        Friend _OldRow As Integer
        Friend _OldCol As Integer
        Public Cancel As Boolean
        Public ReadOnly Property DataWindow() As BasicDataWindow
            Get
                Return _DataWindow
            End Get
        End Property
        Public ReadOnly Property ItemClassID() As String
            Get
                Return _ItemClassID
            End Get
        End Property
        Public ReadOnly Property ItemID() As Integer
            Get
                Return _ItemID
            End Get
        End Property
        Public ReadOnly Property Grid() As EasyGrid
            Get
                Return _Grid
            End Get
        End Property
        Public ReadOnly Property Name() As String
            Get
                Return _Name
            End Get
        End Property
        Public ReadOnly Property NewRow() As Integer
            Get
                Return _NewRow
            End Get
        End Property
        Public ReadOnly Property NewCol() As Integer
            Get
                Return _NewCol
            End Get
        End Property
        Public ReadOnly Property OldRow() As Integer
            Get
                Return _OldRow
            End Get
        End Property
        Public ReadOnly Property OldCol() As Integer
            Get
                Return _OldCol
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Args for GridItemBeforeEdit, naming the cell by Row and Col; Cancel is the only writable
    ''' member and starts False.
    ''' </summary>
    Public Class GridItemBeforeEditEventArgs
        Friend _DataWindow As BasicDataWindow
        Friend _ItemClassID As String
        Friend _ItemID As Integer
        Friend _Grid As EasyGrid
        Friend _Name As String
        Friend _Row As Integer
        Friend _Col As Integer
        Public Cancel As Boolean
        Public ReadOnly Property DataWindow() As BasicDataWindow
            Get
                Return _DataWindow
            End Get
        End Property
        Public ReadOnly Property ItemClassID() As String
            Get
                Return _ItemClassID
            End Get
        End Property
        Public ReadOnly Property ItemID() As Integer
            Get
                Return _ItemID
            End Get
        End Property
        Public ReadOnly Property Grid() As EasyGrid
            Get
                Return _Grid
            End Get
        End Property
        Public ReadOnly Property Name() As String
            Get
                Return _Name
            End Get
        End Property
        Public ReadOnly Property Row() As Integer
            Get
                Return _Row
            End Get
        End Property
        Public ReadOnly Property Col() As Integer
            Get
                Return _Col
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Args for GridItemChanged with three values for one cell, NewValue, OldValue and
    ''' OriginalValue, all Object and read-only. Any the caller left unset is Nothing, so a handler
    ''' should check before converting; no flag comes back.
    ''' </summary>
    Public Class GridItemChangedEventArgs
        Friend _DataWindow As BasicDataWindow
        Friend _ItemClassID As String
        Friend _ItemID As Integer
        Friend _Grid As EasyGrid
        Friend _Name As String
        Friend _Row As Integer
        Friend _Col As Integer
        Friend _NewValue As Object
        Friend _OldValue As Object
        Friend _OriginalValue As Object
        Public ReadOnly Property DataWindow() As BasicDataWindow
            Get
                Return _DataWindow
            End Get
        End Property
        Public ReadOnly Property ItemClassID() As String
            Get
                Return _ItemClassID
            End Get
        End Property
        Public ReadOnly Property ItemID() As Integer
            Get
                Return _ItemID
            End Get
        End Property
        Public ReadOnly Property Grid() As EasyGrid
            Get
                Return _Grid
            End Get
        End Property
        Public ReadOnly Property Name() As String
            Get
                Return _Name
            End Get
        End Property
        Public ReadOnly Property Row() As Integer
            Get
                Return _Row
            End Get
        End Property
        Public ReadOnly Property Col() As Integer
            Get
                Return _Col
            End Get
        End Property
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
        Public ReadOnly Property OriginalValue() As Object
            Get
                Return _OriginalValue
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Args for GridItemDoubeClick. Unlike the other grid args, Row and Col are public fields
    ''' rather than read-only properties, so a handler can change the cell the caller reads back;
    ''' Handled starts False. The item class is kept in m_ItemClassID, not _ItemClassID, which
    ''' matters only to assembly code that fills it.
    ''' </summary>
    Public Class GridItemDoubleClickEventArgs
        Friend _DataWindow As BasicDataWindow
        Friend m_ItemClassID As String
        Friend _ItemID As Integer
        Friend _Grid As EasyGrid
        Friend _Name As String
        ''' <summary>
        ''' Because Row and Col are writable, the values here after the raise method returns are the
        ''' last ones any handler assigned, which may differ from what the caller put in.
        ''' </summary>
        Public Row As Integer
        Public Col As Integer
        Public Handled As Boolean
        Public ReadOnly Property DataWindow() As BasicDataWindow
            Get
                Return _DataWindow
            End Get
        End Property
        Public ReadOnly Property ItemClassID() As String
            Get
                Return m_ItemClassID
            End Get
        End Property
        Public ReadOnly Property ItemID() As Integer
            Get
                Return _ItemID
            End Get
        End Property
        Public ReadOnly Property Grid() As EasyGrid
            Get
                Return _Grid
            End Get
        End Property
        Public ReadOnly Property Name() As String
            Get
                Return _Name
            End Get
        End Property
    End Class

    ''' <summary>
    ''' One class for GridItemKeyDownEdit and GridItemKeyUpEdit. Alt, Control, Shift and KeyCode are
    ''' read-only values the caller stored; KeyCode uses the Windows Forms Keys enumeration, so
    ''' modifier checks can use the three Booleans instead of masking KeyCode.
    ''' </summary>
    Public Class GridItemKeyEventArgs
        Friend _DataWindow As BasicDataWindow
        Friend _ItemClassID As String
        Friend _ItemID As Integer
        Friend _Grid As EasyGrid
        Friend _Name As String
        Friend _Row As Integer
        Friend _Col As Integer
        Friend _Alt As Boolean
        Friend _Control As Boolean
        Friend _Shift As Boolean
        Friend _KeyCode As System.Windows.Forms.Keys
        Friend _Handled As Boolean
        Public ReadOnly Property DataWindow() As BasicDataWindow
            Get
                Return _DataWindow
            End Get
        End Property
        Public ReadOnly Property ItemClassID() As String
            Get
                Return _ItemClassID
            End Get
        End Property
        Public ReadOnly Property ItemID() As Integer
            Get
                Return _ItemID
            End Get
        End Property
        Public ReadOnly Property Grid() As EasyGrid
            Get
                Return _Grid
            End Get
        End Property
        Public ReadOnly Property Name() As String
            Get
                Return _Name
            End Get
        End Property
        Public ReadOnly Property Row() As Integer
            Get
                Return _Row
            End Get
        End Property
        Public ReadOnly Property Col() As Integer
            Get
                Return _Col
            End Get
        End Property
        Public ReadOnly Property Alt() As Boolean
            Get
                Return _Alt
            End Get
        End Property
        Public ReadOnly Property Control() As Boolean
            Get
                Return _Control
            End Get
        End Property
        Public ReadOnly Property Shift() As Boolean
            Get
                Return _Shift
            End Get
        End Property
        Public ReadOnly Property KeyCode() As System.Windows.Forms.Keys
            Get
                Return _KeyCode
            End Get
        End Property
        ''' <summary>
        ''' Handled is the only property with a setter among these classes; it is backed by the
        ''' Friend field _Handled, so assembly code can preset the field and a handler changes it
        ''' through the property, both touching the same value.
        ''' </summary>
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
    ''' Args for GridItemKeyPressEdit. KeyChar is read-only and there is no Handled, unlike the
    ''' key-down and key-up args, so a handler can neither report back nor replace the typed
    ''' character through this object.
    ''' </summary>
    Public Class GridItemKeyPressEventArgs
        Friend _DataWindow As BasicDataWindow
        Friend _ItemClassID As String
        Friend _ItemID As Integer
        Friend _Grid As EasyGrid
        Friend _Name As String
        Friend _Row As Integer
        Friend _Col As Integer
        Friend _KeyChar As Char
        Public ReadOnly Property DataWindow() As BasicDataWindow
            Get
                Return _DataWindow
            End Get
        End Property
        Public ReadOnly Property ItemClassID() As String
            Get
                Return _ItemClassID
            End Get
        End Property
        Public ReadOnly Property ItemID() As Integer
            Get
                Return _ItemID
            End Get
        End Property
        Public ReadOnly Property Grid() As EasyGrid
            Get
                Return _Grid
            End Get
        End Property
        Public ReadOnly Property Name() As String
            Get
                Return _Name
            End Get
        End Property
        Public ReadOnly Property Row() As Integer
            Get
                Return _Row
            End Get
        End Property
        Public ReadOnly Property Col() As Integer
            Get
                Return _Col
            End Get
        End Property
        Public ReadOnly Property KeyChar() As Char
            Get
                Return _KeyChar
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Args for GridItemSetDynamicFilter, the grid-cell counterpart of
    ''' BasicItemSetDynamicFilterEventArgs: Row, Col and SrcTable are read-only and the two filter
    ''' strings are public. Both filters start as Nothing, and a later handler's assignment replaces
    ''' an earlier one.
    ''' </summary>
    Public Class GridItemSetDynamicFilterEventArgs
        Friend _DataWindow As BasicDataWindow
        Friend _ItemClassID As String
        Friend _ItemID As Integer
        Friend _Grid As EasyGrid
        Friend _Name As String
        Friend _Row As Integer
        Friend _Col As Integer
        Friend _SrcTable As String
        Public DynamicFixedFilter As String
        Public DynamicTempFilter As String
        Public ReadOnly Property DataWindow() As BasicDataWindow
            Get
                Return _DataWindow
            End Get
        End Property
        Public ReadOnly Property ItemClassID() As String
            Get
                Return _ItemClassID
            End Get
        End Property
        Public ReadOnly Property ItemID() As Integer
            Get
                Return _ItemID
            End Get
        End Property
        Public ReadOnly Property Grid() As EasyGrid
            Get
                Return _Grid
            End Get
        End Property
        Public ReadOnly Property Name() As String
            Get
                Return _Name
            End Get
        End Property
        Public ReadOnly Property Row() As Integer
            Get
                Return _Row
            End Get
        End Property
        Public ReadOnly Property Col() As Integer
            Get
                Return _Col
            End Get
        End Property
        Public ReadOnly Property SrcTable() As String
            Get
                Return _SrcTable
            End Get
        End Property
    End Class

    Public Class GridItemValidateEventArgs
        Friend _DataWindow As BasicDataWindow
        Friend _ItemClassID As String
        Friend _ItemID As Integer
        Friend _Grid As EasyGrid
        Friend _Name As String
        Friend _Row As Integer
        Friend _Col As Integer
        Friend _NewValue As Object
        Friend _OldValue As Object
        Public Cancel As Boolean
        Public ReadOnly Property DataWindow() As BasicDataWindow
            Get
                Return _DataWindow
            End Get
        End Property
        Public ReadOnly Property ItemClassID() As String
            Get
                Return _ItemClassID
            End Get
        End Property
        Public ReadOnly Property ItemID() As Integer
            Get
                Return _ItemID
            End Get
        End Property
        Public ReadOnly Property Grid() As EasyGrid
            Get
                Return _Grid
            End Get
        End Property
        Public ReadOnly Property Name() As String
            Get
                Return _Name
            End Get
        End Property
        Public ReadOnly Property Row() As Integer
            Get
                Return _Row
            End Get
        End Property
        Public ReadOnly Property Col() As Integer
            Get
                Return _Col
            End Get
        End Property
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
    ''' A handler that fills the grid itself sets UserRetrieve, so the data window skips its own retrieve.
    ''' </summary>
    Public Class GridRetrieveEventArgs
        Friend _DataWindow As BasicDataWindow
        Friend _ItemClassID As String
        Friend _ItemID As Integer
        Friend _Grid As EasyGrid
        Friend _Name As String
        ''' <summary>
        ''' Starts False, so when no handler is attached, or none sets it, the data window's own
        ''' retrieve is not skipped.
        ''' </summary>
        Public UserRetrieve As Boolean
        Public ReadOnly Property DataWindow() As BasicDataWindow
            Get
                Return _DataWindow
            End Get
        End Property
        Public ReadOnly Property ItemClassID() As String
            Get
                Return _ItemClassID
            End Get
        End Property
        Public ReadOnly Property ItemID() As Integer
            Get
                Return _ItemID
            End Get
        End Property
        Public ReadOnly Property Grid() As EasyGrid
            Get
                Return _Grid
            End Get
        End Property
        Public ReadOnly Property Name() As String
            Get
                Return _Name
            End Get
        End Property
    End Class

    ''' <summary>
    ''' One class for six events: GridClick, GridDoubleClick, GridEnterCell, GridLeaveCell,
    ''' GridCellButtonClick and GridItemChangeEdit. It has no writable member, so none of them can
    ''' return a veto or a Handled flag.
    ''' </summary>
    Public Class GridRowColEventArgs
        Friend _DataWindow As BasicDataWindow
        Friend _ItemClassID As String
        Friend _ItemID As Integer
        Friend _Grid As EasyGrid
        Friend _Name As String
        Friend _Row As Integer
        Friend _Col As Integer
        Public ReadOnly Property DataWindow() As BasicDataWindow
            Get
                Return _DataWindow
            End Get
        End Property
        Public ReadOnly Property ItemClassID() As String
            Get
                Return _ItemClassID
            End Get
        End Property
        Public ReadOnly Property ItemID() As Integer
            Get
                Return _ItemID
            End Get
        End Property
        Public ReadOnly Property Grid() As EasyGrid
            Get
                Return _Grid
            End Get
        End Property
        Public ReadOnly Property Name() As String
            Get
                Return _Name
            End Get
        End Property
        Public ReadOnly Property Row() As Integer
            Get
                Return _Row
            End Get
        End Property
        Public ReadOnly Property Col() As Integer
            Get
                Return _Col
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Args for OnFormatPrint, giving a handler the item, the print format ID and the data window
    ''' used for printing; all are read-only, so a handler works on that data window object itself
    ''' rather than returning anything here.
    ''' </summary>
    Public Class OnFormatPrintEventArgs
        Friend _ItemClassID As String
        Friend _ItemID As Integer
        Friend _PrintDataWindow As MiriBex.DataWindow
        Friend _PrintFormatID As String
        Public ReadOnly Property ItemClassID() As String
            Get
                Return _ItemClassID
            End Get
        End Property
        Public ReadOnly Property ItemID() As Integer
            Get
                Return _ItemID
            End Get
        End Property
        Public ReadOnly Property PrintDataWindow() As MiriBex.DataWindow
            Get
                Return _PrintDataWindow
            End Get
        End Property
        Public ReadOnly Property PrintFormatID() As String
            Get
                Return _PrintFormatID
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Args for OnImportBasicDataItemComplete: the item class and ID the caller reports for an
    ''' imported item, read-only, notification only.
    ''' </summary>
    Public Class OnImportBasicDataItemCompleteEventArgs
        Friend _ItemClassID As String
        Friend _ItemID As Integer
        Public ReadOnly Property ItemClassID() As String
            Get
                Return _ItemClassID
            End Get
        End Property
        Public ReadOnly Property ItemID() As Integer
            Get
                Return _ItemID
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Declaring each event with a parameter list makes Visual Basic generate a matching nested
    ''' delegate type, such as AssistantBeforeAddEventHandler. Subscribers attach with AddHandler or
    ''' WithEvents and Handles; only code in this class can raise the events, which is why the
    ''' Friend methods below exist.
    ''' </summary>
    Public Event AssistantBeforeAdd(ByVal sender As Object, ByVal e As AssistantBeforeAddEventArgs)
    Public Event AssistantBeforeEdit(ByVal sender As Object, ByVal e As AssistantBeforeEditEventArgs)
    Public Event AssistantBeforeSave(ByVal sender As Object, ByVal e As AssistantSaveEventArgs)
    Public Event AssistantAfterSave(ByVal sender As Object, ByVal e As AssistantSaveEventArgs)
    Public Event AssistantBeforeDelete(ByVal sender As Object, ByVal e As AssistantDeleteEventArgs)
    Public Event AssistantAfterDelete(ByVal sender As Object, ByVal e As AssistantDeleteEventArgs)
    Public Event AssistantBeforeUnDelete(ByVal sender As Object, ByVal e As AssistantUnDeleteEventArgs)
    Public Event AssistantAfterUnDelete(ByVal sender As Object, ByVal e As AssistantUnDeleteEventArgs)
    ''' <summary>
    ''' The Basic events come in Before and After pairs for save, delete, undelete, check, uncheck
    ''' and group-node save; each pair shares one args class, so raising code may pass the same
    ''' object to both.
    ''' </summary>
    Public Event BasicBeforeAdd(ByVal sender As Object, ByVal e As BasicBeforeAddEventArgs)
    Public Event BasicBeginAdd(ByVal sender As Object, ByVal e As BasicBeginAddEventArgs)
    Public Event BasicBeforeEdit(ByVal sender As Object, ByVal e As BasicBeforeEditEventArgs)
    Public Event BasicBeginEdit(ByVal sender As Object, ByVal e As BasicBeginEditEventArgs)
    Public Event BasicBeforeSave(ByVal sender As Object, ByVal e As BasicSaveEventArgs)
    Public Event BasicAfterSave(ByVal sender As Object, ByVal e As BasicSaveEventArgs)
    Public Event BasicBeforeDelete(ByVal sender As Object, ByVal e As BasicDeleteEventArgs)
    Public Event BasicAfterDelete(ByVal sender As Object, ByVal e As BasicDeleteEventArgs)
    Public Event BasicBeforeUnDelete(ByVal sender As Object, ByVal e As BasicUnDeleteEventArgs)
    Public Event BasicAfterUnDelete(ByVal sender As Object, ByVal e As BasicUnDeleteEventArgs)
    Public Event BasicBeforeCheck(ByVal sender As Object, ByVal e As BasicCheckEventArgs)
    Public Event BasicAfterCheck(ByVal sender As Object, ByVal e As BasicCheckEventArgs)
    Public Event BasicBeforeUnCheck(ByVal sender As Object, ByVal e As BasicCheckEventArgs)
    Public Event BasicAfterUnCheck(ByVal sender As Object, ByVal e As BasicCheckEventArgs)
    Public Event BasicBeforeSaveGoupNode(ByVal sender As Object, ByVal e As BasicSaveGroupNodeEventArgs)
    Public Event BasicAfterSaveGoupNode(ByVal sender As Object, ByVal e As BasicSaveGroupNodeEventArgs)
    ''' <summary>
    ''' BasicItemPropBeforeEdit and BasicItemPropValidate share one args type, so a single handler
    ''' method can be attached to both.
    ''' </summary>
    Public Event BasicItemPropBeforeEdit(ByVal sender As Object, ByVal e As BasicPropEditEventArgs)
    Public Event BasicItemPropValidate(ByVal sender As Object, ByVal e As BasicPropEditEventArgs)
    Public Event BasicItemPropChanged(ByVal sender As Object, ByVal e As BasicItemPropChangedEventArgs)
    Public Event BasicItemSetDynamicFilter(ByVal sender As Object, ByVal e As BasicItemSetDynamicFilterEventArgs)
    Public Event BasicRecordChanged(ByVal sender As Object, ByVal e As BasicRecordChangedEventArgs)
    Public Event BasicBaseImagePaint(ByVal sender As Object, ByVal e As BasicBaseImagePaintEventArgs)
    Public Event BasicDataEditorFormLoad(ByVal sender As Object, ByVal e As BasicDataEditorFormLoadEventArgs)
    Public Event BasicDataEditorCommandClick(ByVal sender As Object, ByVal e As BasicDataEditorCommandClickEventArgs)
    Public Event BasicItemManagerFormLoad(ByVal sender As Object, ByVal e As BasicItemManagerFormLoadEventArgs)
    Public Event BasicManagerFormInsertCommand(ByVal sender As Object, ByVal e As BasicManagerFormInsertCommandEventArgs)
    Public Event BasicManagerFormCommandClick(ByVal sender As Object, ByVal e As BasicManagerFormCommandClickEventArgs)
    Public Event BasicOnRetrieveData(ByVal sender As Object, ByVal e As BasicOnRetrieveDataEventArgs)
    Public Event BasicAfterRetrieveData(ByVal sender As Object, ByVal e As BasicAfterRetrieveDataEventArgs)
    Public Event BasicAfterRetrieveRow(ByVal sender As Object, ByVal e As BasicAfterRetrieveRowEventArgs)
    ''' <summary>
    ''' Among the grid events, the before events carry Cancel and the after ones only report.
    ''' GridClick through GridItemChangeEdit all use GridRowColEventArgs, so one handler method with
    ''' that signature can be attached to any of the six.
    ''' </summary>
    Public Event GridAfterDeleteRow(ByVal sender As Object, ByVal e As GridAfterDeleteRowEventArgs)
    Public Event GridAfterInsertRow(ByVal sender As Object, ByVal e As GridAfterInsertRowEventArgs)
    Public Event GridAfterRowColChange(ByVal sender As Object, ByVal e As GridAfterRowColChangeEventArgs)
    Public Event GridBeforeDeleteRow(ByVal sender As Object, ByVal e As GridBeforeDeleteRowEventArgs)
    Public Event GridBeforeInsertRow(ByVal sender As Object, ByVal e As GridBeforeInsertRowEventArgs)
    Public Event GridBeforeRowColChange(ByVal sender As Object, ByVal e As GridBeforeRowColChangeEventArgs)
    Public Event GridClick(ByVal sender As Object, ByVal e As GridRowColEventArgs)
    Public Event GridDoubleClick(ByVal sender As Object, ByVal e As GridRowColEventArgs)
    Public Event GridEnterCell(ByVal sender As Object, ByVal e As GridRowColEventArgs)
    Public Event GridLeaveCell(ByVal sender As Object, ByVal e As GridRowColEventArgs)
    Public Event GridCellButtonClick(ByVal sender As Object, ByVal e As GridRowColEventArgs)
    Public Event GridItemChangeEdit(ByVal sender As Object, ByVal e As GridRowColEventArgs)
    Public Event GridItemBeforeEdit(ByVal sender As Object, ByVal e As GridItemBeforeEditEventArgs)
    Public Event GridItemChanged(ByVal sender As Object, ByVal e As GridItemChangedEventArgs)
    Public Event GridItemDoubeClick(ByVal sender As Object, ByVal e As GridItemDoubleClickEventArgs)
    Public Event GridItemKeyDownEdit(ByVal sender As Object, ByVal e As GridItemKeyEventArgs)
    Public Event GridItemKeyUpEdit(ByVal sender As Object, ByVal e As GridItemKeyEventArgs)
    Public Event GridItemKeyPressEdit(ByVal sender As Object, ByVal e As GridItemKeyPressEventArgs)
    Public Event GridItemSetDynamicFilter(ByVal sender As Object, ByVal e As GridItemSetDynamicFilterEventArgs)
    Public Event GridItemValidate(ByVal sender As Object, ByVal e As GridItemValidateEventArgs)
    Public Event GridRetrieve(ByVal sender As Object, ByVal e As GridRetrieveEventArgs)
    ''' <summary>
    ''' OnAboutClick and OnHelpClick share CommandClickEventArgs; the print and import events each
    ''' have their own read-only args.
    ''' </summary>
    Public Event OnFormatPrint(ByVal sender As Object, ByVal e As OnFormatPrintEventArgs)
    Public Event OnImportBasicDataItemComplete(ByVal sender As Object, ByVal e As OnImportBasicDataItemCompleteEventArgs)
    Public Event OnAboutClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
    Public Event OnHelpClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)

    ''' <summary>
    ''' Raise helpers. Being Friend, they let only this assembly fire the events while any assembly
    ''' can subscribe. RaiseEvent does nothing when no handler is attached, so callers need no null
    ''' check; handlers run one after another in subscription order, and an exception in one
    ''' propagates to the caller and stops the rest.
    ''' </summary>
    Friend Sub _AssistantBeforeAdd(ByVal e As AssistantBeforeAddEventArgs)
        RaiseEvent AssistantBeforeAdd(Me, e)
    End Sub
    Friend Sub _AssistantBeforeEdit(ByVal e As AssistantBeforeEditEventArgs)
        RaiseEvent AssistantBeforeEdit(Me, e)
    End Sub
    Friend Sub _AssistantBeforeSave(ByVal e As AssistantSaveEventArgs)
        RaiseEvent AssistantBeforeSave(Me, e)
    End Sub
    Friend Sub _AssistantAfterSave(ByVal e As AssistantSaveEventArgs)
        RaiseEvent AssistantAfterSave(Me, e)
    End Sub
    Friend Sub _AssistantBeforeDelete(ByVal e As AssistantDeleteEventArgs)
        RaiseEvent AssistantBeforeDelete(Me, e)
    End Sub
    Friend Sub _AssistantAfterDelete(ByVal e As AssistantDeleteEventArgs)
        RaiseEvent AssistantAfterDelete(Me, e)
    End Sub
    Friend Sub _AssistantBeforeUnDelete(ByVal e As AssistantUnDeleteEventArgs)
        RaiseEvent AssistantBeforeUnDelete(Me, e)
    End Sub
    Friend Sub _AssistantAfterUnDelete(ByVal e As AssistantUnDeleteEventArgs)
        RaiseEvent AssistantAfterUnDelete(Me, e)
    End Sub
    ''' <summary>
    ''' Methods without a Form parameter send this EventHandler instance as sender, so handlers of
    ''' these events cannot get the originating window from sender.
    ''' </summary>
    Friend Sub _BasicBeforeAdd(ByVal e As BasicBeforeAddEventArgs)
        RaiseEvent BasicBeforeAdd(Me, e)
    End Sub
    Friend Sub _BasicBeginAdd(ByVal e As BasicBeginAddEventArgs)
        RaiseEvent BasicBeginAdd(Me, e)
    End Sub
    Friend Sub _BasicBeforeEdit(ByVal e As BasicBeforeEditEventArgs)
        RaiseEvent BasicBeforeEdit(Me, e)
    End Sub
    ''' <summary>
    ''' From here on some methods take the sender as Form, typed Object: any object, or Nothing,
    ''' passes straight through unchecked as the sender handlers receive.
    ''' </summary>
    Friend Sub _BasicBeginEdit(ByVal Form As Object, ByVal e As BasicBeginEditEventArgs)
        RaiseEvent BasicBeginEdit(Form, e)
    End Sub
    ''' <summary>
    ''' BasicBeforeSave and BasicAfterSave get the form, while the delete, undelete and check
    ''' methods below send Me; handlers for the two families must not assume the same kind of
    ''' sender.
    ''' </summary>
    Friend Sub _BasicBeforeSave(ByVal Form As Object, ByVal e As BasicSaveEventArgs)
        RaiseEvent BasicBeforeSave(Form, e)
    End Sub
    Friend Sub _BasicAfterSave(ByVal Form As Object, ByVal e As BasicSaveEventArgs)
        RaiseEvent BasicAfterSave(Form, e)
    End Sub
    Friend Sub _BasicBeforeDelete(ByVal e As BasicDeleteEventArgs)
        RaiseEvent BasicBeforeDelete(Me, e)
    End Sub
    Friend Sub _BasicAfterDelete(ByVal e As BasicDeleteEventArgs)
        RaiseEvent BasicAfterDelete(Me, e)
    End Sub
    Friend Sub _BasicBeforeUnDelete(ByVal e As BasicUnDeleteEventArgs)
        RaiseEvent BasicBeforeUnDelete(Me, e)
    End Sub
    Friend Sub _BasicAfterUnDelete(ByVal e As BasicUnDeleteEventArgs)
        RaiseEvent BasicAfterUnDelete(Me, e)
    End Sub
    Friend Sub _BasicBeforeCheck(ByVal e As BasicCheckEventArgs)
        RaiseEvent BasicBeforeCheck(Me, e)
    End Sub
    Friend Sub _BasicAfterCheck(ByVal e As BasicCheckEventArgs)
        RaiseEvent BasicAfterCheck(Me, e)
    End Sub
    Friend Sub _BasicBeforeUnCheck(ByVal e As BasicCheckEventArgs)
        RaiseEvent BasicBeforeUnCheck(Me, e)
    End Sub
    Friend Sub _BasicAfterUnCheck(ByVal e As BasicCheckEventArgs)
        RaiseEvent BasicAfterUnCheck(Me, e)
    End Sub
    Friend Sub _BasicBeforeSaveGoupNode(ByVal e As BasicSaveGroupNodeEventArgs)
        RaiseEvent BasicBeforeSaveGoupNode(Me, e)
    End Sub
    Friend Sub _BasicAfterSaveGoupNode(ByVal e As BasicSaveGroupNodeEventArgs)
        RaiseEvent BasicAfterSaveGoupNode(Me, e)
    End Sub
    Friend Sub _BasicItemPropBeforeEdit(ByVal Form As Object, ByVal e As BasicPropEditEventArgs)
        RaiseEvent BasicItemPropBeforeEdit(Form, e)
    End Sub
    Friend Sub _BasicItemPropValidate(ByVal Form As Object, ByVal e As BasicPropEditEventArgs)
        RaiseEvent BasicItemPropValidate(Form, e)
    End Sub
    Friend Sub _BasicItemPropChanged(ByVal Form As Object, ByVal e As BasicItemPropChangedEventArgs)
        RaiseEvent BasicItemPropChanged(Form, e)
    End Sub
    Friend Sub _BasicItemSetDynamicFilter(ByVal Form As Object, ByVal e As BasicItemSetDynamicFilterEventArgs)
        RaiseEvent BasicItemSetDynamicFilter(Form, e)
    End Sub
    Friend Sub _BasicRecordChanged(ByVal Form As Object, ByVal e As BasicRecordChangedEventArgs)
        RaiseEvent BasicRecordChanged(Form, e)
    End Sub
    Friend Sub _BasicBaseImagePaint(ByVal Form As Object, ByVal e As BasicBaseImagePaintEventArgs)
        RaiseEvent BasicBaseImagePaint(Form, e)
    End Sub
    Friend Sub _BasicDataEditorFormLoad(ByVal Form As Object, ByVal e As BasicDataEditorFormLoadEventArgs)
        RaiseEvent BasicDataEditorFormLoad(Form, e)
    End Sub
    Friend Sub _BasicDataEditorCommandClick(ByVal Form As Object, ByVal e As BasicDataEditorCommandClickEventArgs)
        RaiseEvent BasicDataEditorCommandClick(Form, e)
    End Sub
    Friend Sub _BasicItemManagerFormLoad(ByVal Form As Object, ByVal e As BasicItemManagerFormLoadEventArgs)
        RaiseEvent BasicItemManagerFormLoad(Form, e)
    End Sub
    Friend Sub _BasicManagerFormInsertCommand(ByVal Form As Object, ByVal e As BasicManagerFormInsertCommandEventArgs)
        RaiseEvent BasicManagerFormInsertCommand(Form, e)
    End Sub
    Friend Sub _BasicManagerFormCommandClick(ByVal Form As Object, ByVal e As BasicManagerFormCommandClickEventArgs)
        RaiseEvent BasicManagerFormCommandClick(Form, e)
    End Sub
    ''' <summary>
    ''' The three retrieve events send Me, not a form, even though the after-retrieve args carry the
    ''' grid.
    ''' </summary>
    Friend Sub _BasicOnRetrieveData(ByVal e As BasicOnRetrieveDataEventArgs)
        RaiseEvent BasicOnRetrieveData(Me, e)
    End Sub
    Friend Sub _BasicAfterRetrieveData(ByVal e As BasicAfterRetrieveDataEventArgs)
        RaiseEvent BasicAfterRetrieveData(Me, e)
    End Sub
    Friend Sub _BasicAfterRetrieveRow(ByVal e As BasicAfterRetrieveRowEventArgs)
        RaiseEvent BasicAfterRetrieveRow(Me, e)
    End Sub
    ''' <summary>
    ''' Every grid raise method takes the form, and the args also hold the data window and grid, so
    ''' handlers have two routes back to the window.
    ''' </summary>
    Friend Sub _GridAfterDeleteRow(ByVal Form As Object, ByVal e As GridAfterDeleteRowEventArgs)
        RaiseEvent GridAfterDeleteRow(Form, e)
    End Sub
    Friend Sub _GridAfterInsertRow(ByVal Form As Object, ByVal e As GridAfterInsertRowEventArgs)
        RaiseEvent GridAfterInsertRow(Form, e)
    End Sub
    Friend Sub _GridAfterRowColChange(ByVal Form As Object, ByVal e As GridAfterRowColChangeEventArgs)
        RaiseEvent GridAfterRowColChange(Form, e)
    End Sub
    Friend Sub _GridBeforeDeleteRow(ByVal Form As Object, ByVal e As GridBeforeDeleteRowEventArgs)
        RaiseEvent GridBeforeDeleteRow(Form, e)
    End Sub
    Friend Sub _GridBeforeInsertRow(ByVal Form As Object, ByVal e As GridBeforeInsertRowEventArgs)
        RaiseEvent GridBeforeInsertRow(Form, e)
    End Sub
    Friend Sub _GridBeforeRowColChange(ByVal Form As Object, ByVal e As GridBeforeRowColChangeEventArgs)
        RaiseEvent GridBeforeRowColChange(Form, e)
    End Sub
    Friend Sub _GridClick(ByVal Form As Object, ByVal e As GridRowColEventArgs)
        RaiseEvent GridClick(Form, e)
    End Sub
    Friend Sub _GridDoubleClick(ByVal Form As Object, ByVal e As GridRowColEventArgs)
        RaiseEvent GridDoubleClick(Form, e)
    End Sub
    Friend Sub _GridEnterCell(ByVal Form As Object, ByVal e As GridRowColEventArgs)
        RaiseEvent GridEnterCell(Form, e)
    End Sub
    Friend Sub _GridLeaveCell(ByVal Form As Object, ByVal e As GridRowColEventArgs)
        RaiseEvent GridLeaveCell(Form, e)
    End Sub
    Friend Sub _GridCellButtonClick(ByVal Form As Object, ByVal e As GridRowColEventArgs)
        RaiseEvent GridCellButtonClick(Form, e)
    End Sub
    Friend Sub _GridItemChangeEdit(ByVal Form As Object, ByVal e As GridRowColEventArgs)
        RaiseEvent GridItemChangeEdit(Form, e)
    End Sub
    Friend Sub _GridItemBeforeEdit(ByVal Form As Object, ByVal e As GridItemBeforeEditEventArgs)
        RaiseEvent GridItemBeforeEdit(Form, e)
    End Sub
    Friend Sub _GridItemChanged(ByVal Form As Object, ByVal e As GridItemChangedEventArgs)
        RaiseEvent GridItemChanged(Form, e)
    End Sub
    Friend Sub _GridItemDoubeClick(ByVal Form As Object, ByVal e As GridItemDoubleClickEventArgs)
        RaiseEvent GridItemDoubeClick(Form, e)
    End Sub
    Friend Sub _GridItemKeyDownEdit(ByVal Form As Object, ByVal e As GridItemKeyEventArgs)
        RaiseEvent GridItemKeyDownEdit(Form, e)
    End Sub
    Friend Sub _GridItemKeyUpEdit(ByVal Form As Object, ByVal e As GridItemKeyEventArgs)
        RaiseEvent GridItemKeyUpEdit(Form, e)
    End Sub
    Friend Sub _GridItemKeyPressEdit(ByVal Form As Object, ByVal e As GridItemKeyPressEventArgs)
        RaiseEvent GridItemKeyPressEdit(Form, e)
    End Sub
    Friend Sub _GridItemSetDynamicFilter(ByVal Form As Object, ByVal e As GridItemSetDynamicFilterEventArgs)
        RaiseEvent GridItemSetDynamicFilter(Form, e)
    End Sub
    Friend Sub _GridItemValidate(ByVal Form As Object, ByVal e As GridItemValidateEventArgs)
        RaiseEvent GridItemValidate(Form, e)
    End Sub
    Friend Sub _GridRetrieve(ByVal Form As Object, ByVal e As GridRetrieveEventArgs)
        RaiseEvent GridRetrieve(Form, e)
    End Sub
    ''' <summary>
    ''' These last four raise methods send Me; none takes a form.
    ''' </summary>
    Friend Sub _OnFormatPrint(ByVal e As OnFormatPrintEventArgs)
        RaiseEvent OnFormatPrint(Me, e)
    End Sub
    Friend Sub _OnImportBasicDataItemComplete(ByVal e As OnImportBasicDataItemCompleteEventArgs)
        RaiseEvent OnImportBasicDataItemComplete(Me, e)
    End Sub
    ''' <summary>
    ''' After _OnAboutClick or _OnHelpClick returns, the caller can read e.UnDoDefault and
    ''' e.CommandName as the handlers left them.
    ''' </summary>
    Friend Sub _OnAboutClick(ByVal e As CommandClickEventArgs)
        RaiseEvent OnAboutClick(Me, e)
    End Sub
    Friend Sub _OnHelpClick(ByVal e As CommandClickEventArgs)
        RaiseEvent OnHelpClick(Me, e)
    End Sub
    ''' <summary>
    ''' Asks the handlers of BasicManagerFormCommandClick whether they take over a built-in command of a manager
    ''' window (for example "cmdPrint"); returns True when one set Handled, so the caller skips its own action.
    ''' The sender is the form that holds the grid.
    ''' </summary>
    Friend Function _BasicManagerFormCommandClick(ByVal ItemClassID As String, ByVal Grid As EasyGrid, ByVal CommandName As String) As Boolean
        ' A fresh args object is built on every call, so Handled always starts False and no answer
        ' from an earlier command carries into this one.
        Dim e As New BasicManagerFormCommandClickEventArgs
        e._ItemClassID = ItemClassID
        e._CommandName = CommandName
        e._Grid = Grid
        ' The If operator evaluates only the chosen branch, so Grid.FindForm is never called when
        ' Grid is Nothing and cannot throw here; CObj makes the branch type Object so this
        ' instance and the form can share one expression. If Grid is set but FindForm returns
        ' Nothing, the sender is Nothing, not Me.
        RaiseEvent BasicManagerFormCommandClick(If(Grid Is Nothing, CObj(Me), Grid.FindForm), e)
        ' Example: with no handler attached this returns False; if one handler sets Handled True
        ' it returns True; if a later handler then sets it back to False it returns False.
        Return e.Handled
    End Function
End Class
