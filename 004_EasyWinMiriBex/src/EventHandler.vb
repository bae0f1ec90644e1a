''' <summary>
''' Host-facing event hub of the bills. The programs hold it WithEvents (MiriBex.EventHandler) and
''' handle what the bill windows do: load, command clicks, save, checks, voids, deletes, grid and
''' field changes. Each Friend _X method raises its event synchronously with the bill form (or list
''' form) as sender and passes the same args object to every handler, so the flags a handler sets
''' (Cancel, UnDoDefault, Handled, ManualCheckRelationData, ...) are seen by the raising code once
''' the method returns.
''' </summary>
Public Class EventHandler

#Region "事件参数"
    ''' <summary>
    ''' The bill a bill event is about: its window, template and internal ID, filled within this
    ''' assembly before the event is raised.
    ''' </summary>
    Public Class BillEventArgs
        ''' <summary>
        ''' Friend fields let only code in this assembly fill the args. Handlers read them through
        ''' the read-only properties below, so a handler cannot point the event at another window,
        ''' template or bill.
        ''' </summary>
        Friend _DataWindow As DataWindow
        Friend _TemplateID As String
        ''' <summary>
        ''' Integer fields default to 0, so BillID reads 0 unless the raising code assigns it.
        ''' </summary>
        Friend _BillID As Integer
        Public ReadOnly Property DataWindow() As DataWindow
            Get
                Return _DataWindow
            End Get
        End Property
        Public ReadOnly Property TemplateID() As String
            Get
                Return _TemplateID
            End Get
        End Property
        Public ReadOnly Property BillID() As Integer
            Get
                Return _BillID
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A bill event a handler can refuse by setting Cancel.
    ''' </summary>
    Public Class CancelEventArgs
        Inherits BillEventArgs
        ''' <summary>
        ''' Cancel defaults to False. The raise methods pass this same object to every handler in
        ''' the order they were attached. A later handler can therefore clear a Cancel that an
        ''' earlier one set, and the raising code sees only the final value.
        ''' </summary>
        Public Cancel As Boolean
    End Class

    ''' <summary>
    ''' Raised for the check of any level; Level says which (1 to 4).
    ''' </summary>
    Public Class CheckEventArgs
        Inherits CancelEventArgs
        ''' <summary>
        ''' ToCheckEventArgs copies this from the raise method's Level argument without checking its
        ''' range. A level outside 1 to 4 still reaches BeforeCheck or AfterCheck with that number.
        ''' </summary>
        Friend _Level As Integer
        Public ReadOnly Property Level() As Integer
            Get
                Return _Level
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A handler that checks the related bills itself sets ManualCheckRelationData, and the
    ''' default check for bills made from this one is skipped. ExcludeBillType lists the templates
    ''' whose bills do not count as related.
    ''' </summary>
    Public Class BeforeUnCheckEventArgs
        Inherits CancelEventArgs
        ''' <summary>
        ''' _BeforeUnCheck passes one object to both stages. A value a general BeforeUnCheck handler
        ''' sets here is already there when BeforeUnCheck1 to 4 is raised.
        ''' </summary>
        Public ManualCheckRelationData As Boolean
        ''' <summary>
        ''' This array field starts as Nothing. A handler that adds entries must create the array
        ''' first. Code that reads it must allow for Nothing as well as for an empty array.
        ''' </summary>
        Public ExcludeBillType() As String
        Friend _Level As Integer
        Public ReadOnly Property Level() As Integer
            Get
                Return _Level
            End Get
        End Property
    End Class

    ''' <summary>
    ''' As BeforeUnCheckEventArgs, for deleting a bill.
    ''' </summary>
    Public Class BeforeDeleteEventArgs
        Inherits CancelEventArgs
        Public ManualCheckRelationData As Boolean
        ''' <summary>
        ''' Like the same field on BeforeUnCheckEventArgs, this starts as Nothing until a handler
        ''' assigns an array.
        ''' </summary>
        Public ExcludeBillType() As String
    End Class

    Public Class BeforeSaveEventArgs
        Inherits CancelEventArgs
        ''' <summary>
        ''' This is read-only to handlers. They can branch on Add (0) or Edit (1), but they cannot
        ''' change which kind of save takes place.
        ''' </summary>
        Friend _AddOrEdit As AddOrEditEnum
        Public ReadOnly Property AddOrEdit() As AddOrEditEnum
            Get
                Return _AddOrEdit
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Raised inside the save's transaction: Cancel rolls the save back.
    ''' </summary>
    Public Class AfterSaveEventArgs
        Inherits BeforeSaveEventArgs
    End Class

    ''' <summary>
    ''' Copy is a public field, not a Friend one. The raising code reads back whatever the last
    ''' handler left in it, together with Cancel.
    ''' </summary>
    Public Class BeforeAddNewEventArgs
        Inherits CancelEventArgs
        ''' <summary>
        ''' True when the new bill starts as a copy of the shown one; a handler may change it.
        ''' </summary>
        Public Copy As Boolean
    End Class

    ''' <summary>
    ''' This inherits BillEventArgs rather than CancelEventArgs. A BeginAddNew handler has no flag
    ''' to refuse the new bill, and IsCopy only reports the choice.
    ''' </summary>
    Public Class BeginAddNewEventArgs
        Inherits BillEventArgs
        Friend _IsCopy As Boolean
        Public ReadOnly Property IsCopy() As Boolean
            Get
                Return _IsCopy
            End Get
        End Property
    End Class

    Public Class LoadEventArgs
        Inherits BillEventArgs
    End Class

    Public Class ClosedEventArgs
        Inherits BillEventArgs
    End Class

    Public Class RecordChangedEventArgs
        Inherits BillEventArgs
    End Class

    ''' <summary>
    ''' A handler that does the command's work itself sets UnDoDefault, and the bill window's own
    ''' handling of the command is skipped.
    ''' </summary>
    Public Class CommandClickEventArgs
        Inherits BillEventArgs
        ''' <summary>
        ''' Handlers compare this name to decide which command they take over. Handlers of
        ''' OnHelpClick and OnAboutClick also receive this type, because those events reuse these
        ''' args.
        ''' </summary>
        Friend _CommandName As String
        Public ReadOnly Property CommandName() As String
            Get
                Return _CommandName
            End Get
        End Property
        Public UnDoDefault As Boolean
    End Class

    Public Class BeforePrintEventArgs
        Inherits CancelEventArgs
        ''' <summary>
        ''' The format is read-only. A handler can refuse the print through Cancel, but it cannot
        ''' pick another format.
        ''' </summary>
        Friend _PrintFormatID As String
        Public ReadOnly Property PrintFormatID() As String
            Get
                Return _PrintFormatID
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Asked before a bill opens for editing. A handler sets the flags to let a voided or checked
    ''' bill be edited although its template forbids it.
    ''' </summary>
    Public Class ConfirmEditableForStateEventArgs
        Inherits BillEventArgs
        ''' <summary>
        ''' All five flags start False. The raising code reads them from this same object once
        ''' ConfirmEditableForState returns, so each later handler can overwrite an earlier
        ''' handler's value.
        ''' </summary>
        Public EditableAfterDisabled As Boolean
        Public EditableAfterCheck1 As Boolean
        Public EditableAfterCheck2 As Boolean
        Public EditableAfterCheck3 As Boolean
        Public EditableAfterCheck4 As Boolean
    End Class

    Public Class GridItemBeforeEditEventArgs
        Inherits CancelEventArgs
        ''' <summary>
        ''' Grid, Name, Row and Col are read-only and set by the raising code. Cancel is the only
        ''' thing a handler can change on these args.
        ''' </summary>
        Friend _Grid As EasyGrid
        Friend _Name As String
        Friend _Row As Integer
        Friend _Col As Integer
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

    Public Class GridItemChangedEventArgs
        Inherits BillEventArgs
        Friend _Grid As EasyGrid
        Friend _Name As String
        Friend _Row As Integer
        Friend _Col As Integer
        ''' <summary>
        ''' The three values are typed Object, so handlers have to convert them and allow for
        ''' Nothing.
        ''' </summary>
        Friend _NewValue As Object
        Friend _OldValue As Object
        ''' <summary>
        ''' These values are read-only, and the class inherits only BillEventArgs. GridItemChanged
        ''' therefore gives a handler no way to refuse or replace the change.
        ''' </summary>
        Friend _OriginalValue As Object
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
    ''' This inherits Cancel, so a handler can refuse NewValue. NewValue itself is read-only, so a
    ''' handler cannot substitute another value.
    ''' </summary>
    Public Class BaseItemBeforeValueChangedEventArgs
        Inherits CancelEventArgs
        Friend _Name As String
        ''' <summary>
        ''' Editor is typed Object, so a handler must cast it to whatever control the raising code
        ''' passed.
        ''' </summary>
        Friend _Editor As Object
        Friend _NewValue As Object
        Public ReadOnly Property Name() As String
            Get
                Return _Name
            End Get
        End Property
        Public ReadOnly Property Editor() As Object
            Get
                Return _Editor
            End Get
        End Property
        Public ReadOnly Property NewValue() As Object
            Get
                Return _NewValue
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Raised when a custom data list opens. A handler may set AttachFilter, which is added to the
    ''' list's query.
    ''' </summary>
    Public Class DataListLoadEventArgs
        ''' <summary>
        ''' These are not bill args. They carry no window, template or bill ID, only the query, its
        ''' type and the grid.
        ''' </summary>
        Friend _QueryID As String
        Friend m_QueryType As Integer
        Friend _Grid As EasyGrid
        ''' <summary>
        ''' AttachFilter starts as Nothing, and the raiser reads what handlers leave in it. When
        ''' several handlers want a filter, each must combine its filter with any value already
        ''' there instead of overwriting it.
        ''' </summary>
        Public AttachFilter As String
        Public ReadOnly Property QueryID() As String
            Get
                Return _QueryID
            End Get
        End Property
        Public ReadOnly Property QueryType() As Integer
            Get
                Return m_QueryType
            End Get
        End Property
        Public ReadOnly Property Grid() As EasyGrid
            Get
                Return _Grid
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A command of a custom data list. A handler that does its work sets Handled, and the list's
    ''' own handling is skipped.
    ''' </summary>
    Public Class DataListCommandClickEventArgs
        Friend _QueryID As String
        Friend _CommandName As String
        Friend _Grid As EasyGrid
        ''' <summary>
        ''' Handled defaults to False. The raiser reads it from this same object after the raise
        ''' returns, so the last handler's value wins.
        ''' </summary>
        Public Handled As Boolean
        Public ReadOnly Property QueryID() As String
            Get
                Return _QueryID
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
#End Region

#Region "事件"
    Public Event Load(ByVal sender As Object, ByVal e As LoadEventArgs)
    Public Event Closed(ByVal sender As Object, ByVal e As ClosedEventArgs)
    Public Event RecordChanged(ByVal sender As Object, ByVal e As RecordChangedEventArgs)
    Public Event CommandClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
    Public Event OnHelpClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
    Public Event OnAboutClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
    Public Event BeforeAddNew(ByVal sender As Object, ByVal e As BeforeAddNewEventArgs)
    Public Event BeginAddNew(ByVal sender As Object, ByVal e As BeginAddNewEventArgs)
    ''' <summary>
    ''' BeforeEdit uses plain CancelEventArgs, so a handler can only refuse the edit. Letting a
    ''' voided or checked bill be edited goes through ConfirmEditableForState instead.
    ''' </summary>
    Public Event BeforeEdit(ByVal sender As Object, ByVal e As CancelEventArgs)
    Public Event BeforeSave(ByVal sender As Object, ByVal e As BeforeSaveEventArgs)
    ''' <summary>
    ''' AfterSaveEventArgs inherits BeforeSaveEventArgs, so AddOrEdit is available in AfterSave as
    ''' well.
    ''' </summary>
    Public Event AfterSave(ByVal sender As Object, ByVal e As AfterSaveEventArgs)
    Public Event BeforeDelete(ByVal sender As Object, ByVal e As BeforeDeleteEventArgs)
    ''' <summary>
    ''' AfterDelete and the four Disable and UnDisable events all take CancelEventArgs, so a handler
    ''' can set Cancel in each of them.
    ''' </summary>
    Public Event AfterDelete(ByVal sender As Object, ByVal e As CancelEventArgs)
    Public Event BeforeDisable(ByVal sender As Object, ByVal e As CancelEventArgs)
    Public Event AfterDisable(ByVal sender As Object, ByVal e As CancelEventArgs)
    Public Event BeforeUnDisable(ByVal sender As Object, ByVal e As CancelEventArgs)
    Public Event AfterUnDisable(ByVal sender As Object, ByVal e As CancelEventArgs)
    ''' <summary>
    ''' BeforeCheck and AfterCheck come for every level; BeforeCheck1 to AfterCheck4 only for
    ''' their own level, after the general one. A Cancel set on either stops the check.
    ''' </summary>
    Public Event BeforeCheck(ByVal sender As Object, ByVal e As CheckEventArgs)
    ''' <summary>
    ''' Handlers of AfterCheck get a CheckEventArgs copy built by ToCheckEventArgs, not the object
    ''' the raiser holds. Only Cancel is copied back.
    ''' </summary>
    Public Event AfterCheck(ByVal sender As Object, ByVal e As CheckEventArgs)
    ''' <summary>
    ''' The level events get the raiser's own CancelEventArgs, which has no Level, because each
    ''' event already stands for one level.
    ''' </summary>
    Public Event BeforeCheck1(ByVal sender As Object, ByVal e As CancelEventArgs)
    Public Event BeforeCheck2(ByVal sender As Object, ByVal e As CancelEventArgs)
    Public Event BeforeCheck3(ByVal sender As Object, ByVal e As CancelEventArgs)
    Public Event BeforeCheck4(ByVal sender As Object, ByVal e As CancelEventArgs)
    Public Event AfterCheck1(ByVal sender As Object, ByVal e As CancelEventArgs)
    Public Event AfterCheck2(ByVal sender As Object, ByVal e As CancelEventArgs)
    Public Event AfterCheck3(ByVal sender As Object, ByVal e As CancelEventArgs)
    Public Event AfterCheck4(ByVal sender As Object, ByVal e As CancelEventArgs)
    ''' <summary>
    ''' Unlike the check events, BeforeUnCheck and its level events share one BeforeUnCheckEventArgs
    ''' object. ManualCheckRelationData and ExcludeBillType set at either stage therefore reach the
    ''' raiser.
    ''' </summary>
    Public Event BeforeUnCheck(ByVal sender As Object, ByVal e As BeforeUnCheckEventArgs)
    ''' <summary>
    ''' AfterUnCheck takes CheckEventArgs, so its handlers have no ManualCheckRelationData or
    ''' ExcludeBillType.
    ''' </summary>
    Public Event AfterUnCheck(ByVal sender As Object, ByVal e As CheckEventArgs)
    Public Event BeforeUnCheck1(ByVal sender As Object, ByVal e As BeforeUnCheckEventArgs)
    Public Event BeforeUnCheck2(ByVal sender As Object, ByVal e As BeforeUnCheckEventArgs)
    Public Event BeforeUnCheck3(ByVal sender As Object, ByVal e As BeforeUnCheckEventArgs)
    Public Event BeforeUnCheck4(ByVal sender As Object, ByVal e As BeforeUnCheckEventArgs)
    Public Event AfterUnCheck1(ByVal sender As Object, ByVal e As CancelEventArgs)
    Public Event AfterUnCheck2(ByVal sender As Object, ByVal e As CancelEventArgs)
    Public Event AfterUnCheck3(ByVal sender As Object, ByVal e As CancelEventArgs)
    Public Event AfterUnCheck4(ByVal sender As Object, ByVal e As CancelEventArgs)
    Public Event BeforePrint(ByVal sender As Object, ByVal e As BeforePrintEventArgs)
    Public Event ConfirmEditableForState(ByVal sender As Object, ByVal e As ConfirmEditableForStateEventArgs)
    Public Event GridItemBeforeEdit(ByVal sender As Object, ByVal e As GridItemBeforeEditEventArgs)
    Public Event GridItemChanged(ByVal sender As Object, ByVal e As GridItemChangedEventArgs)
    Public Event BaseItemBeforeValueChanged(ByVal sender As Object, ByVal e As BaseItemBeforeValueChangedEventArgs)
    ''' <summary>
    ''' The sender here is the list form, not a bill form, and the args carry no bill.
    ''' </summary>
    Public Event CustomDataListFormLoad(ByVal sender As Object, ByVal e As DataListLoadEventArgs)
    Public Event CustomDataListCommandClick(ByVal sender As Object, ByVal e As DataListCommandClickEventArgs)
    ''' <summary>
    ''' A command of a bill list (BillListForm), its own or one a program added; QueryID is the
    ''' template.
    ''' </summary>
    Public Event BillListCommandClick(ByVal sender As Object, ByVal e As DataListCommandClickEventArgs)
#End Region

#Region "触发事件"
    ''' <summary>
    ''' These Friend methods mean only this assembly can fire the events. Each method returns once
    ''' every attached handler has run. With no handler attached, the args come back unchanged. An
    ''' exception thrown by a handler stops the remaining handlers and passes to the raiser.
    ''' </summary>
    Friend Sub _Load(ByVal sender As Object, ByVal e As LoadEventArgs)
        RaiseEvent Load(sender, e)
    End Sub
    Friend Sub _Closed(ByVal sender As Object, ByVal e As ClosedEventArgs)
        RaiseEvent Closed(sender, e)
    End Sub
    Friend Sub _RecordChanged(ByVal sender As Object, ByVal e As RecordChangedEventArgs)
        RaiseEvent RecordChanged(sender, e)
    End Sub
    Friend Sub _CommandClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
        RaiseEvent CommandClick(sender, e)
    End Sub
    Friend Sub _OnHelpClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
        RaiseEvent OnHelpClick(sender, e)
    End Sub
    Friend Sub _OnAboutClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
        RaiseEvent OnAboutClick(sender, e)
    End Sub
    Friend Sub _BeforeAddNew(ByVal sender As Object, ByVal e As BeforeAddNewEventArgs)
        RaiseEvent BeforeAddNew(sender, e)
    End Sub
    Friend Sub _BeginAddNew(ByVal sender As Object, ByVal e As BeginAddNewEventArgs)
        RaiseEvent BeginAddNew(sender, e)
    End Sub
    Friend Sub _BeforeEdit(ByVal sender As Object, ByVal e As CancelEventArgs)
        RaiseEvent BeforeEdit(sender, e)
    End Sub
    Friend Sub _BeforeSave(ByVal sender As Object, ByVal e As BeforeSaveEventArgs)
        RaiseEvent BeforeSave(sender, e)
    End Sub
    Friend Sub _AfterSave(ByVal sender As Object, ByVal e As AfterSaveEventArgs)
        RaiseEvent AfterSave(sender, e)
    End Sub
    Friend Sub _BeforeDelete(ByVal sender As Object, ByVal e As BeforeDeleteEventArgs)
        RaiseEvent BeforeDelete(sender, e)
    End Sub
    Friend Sub _AfterDelete(ByVal sender As Object, ByVal e As CancelEventArgs)
        RaiseEvent AfterDelete(sender, e)
    End Sub
    Friend Sub _BeforeDisable(ByVal sender As Object, ByVal e As CancelEventArgs)
        RaiseEvent BeforeDisable(sender, e)
    End Sub
    Friend Sub _AfterDisable(ByVal sender As Object, ByVal e As CancelEventArgs)
        RaiseEvent AfterDisable(sender, e)
    End Sub
    Friend Sub _BeforeUnDisable(ByVal sender As Object, ByVal e As CancelEventArgs)
        RaiseEvent BeforeUnDisable(sender, e)
    End Sub
    Friend Sub _AfterUnDisable(ByVal sender As Object, ByVal e As CancelEventArgs)
        RaiseEvent AfterUnDisable(sender, e)
    End Sub

    ''' <summary>
    ''' Raises BeforeCheck, then, unless it was cancelled, BeforeCheck1 to 4 for Level.
    ''' </summary>
    Friend Sub _BeforeCheck(ByVal sender As Object, ByVal Level As Integer, ByVal e As CancelEventArgs)
        ' The conversion gives the general handler a Level. It also carries in any Cancel that was
        ' already set on e.
        Dim ce As CheckEventArgs = ToCheckEventArgs(Level, e)
        RaiseEvent BeforeCheck(sender, ce)
        ' The caller holds only e, so a refusal by a general handler would be lost without this
        ' copy. A handler that clears a Cancel set beforehand clears it on e as well.
        e.Cancel = ce.Cancel
        ' Example: with Level 3, if the general handler leaves Cancel False, BeforeCheck3 is
        ' raised with e, and if its handler then sets Cancel True, the caller sees e.Cancel True.
        ' If the general handler had cancelled, BeforeCheck3 would never be raised.
        If e.Cancel Then Exit Sub
        ' A Level outside 1 to 4, such as 0 or 5, matches no Case. Only the general BeforeCheck is
        ' raised, and no error is reported.
        Select Case Level
            Case 1 : RaiseEvent BeforeCheck1(sender, e)
            Case 2 : RaiseEvent BeforeCheck2(sender, e)
            Case 3 : RaiseEvent BeforeCheck3(sender, e)
            Case 4 : RaiseEvent BeforeCheck4(sender, e)
        End Select
    End Sub
    ''' <summary>
    ''' This follows the same two-stage pattern as _BeforeCheck: Cancel is copied back, and a level
    ''' outside 1 to 4 raises only the general event.
    ''' </summary>
    Friend Sub _AfterCheck(ByVal sender As Object, ByVal Level As Integer, ByVal e As CancelEventArgs)
        Dim ce As CheckEventArgs = ToCheckEventArgs(Level, e)
        RaiseEvent AfterCheck(sender, ce)
        e.Cancel = ce.Cancel
        If e.Cancel Then Exit Sub
        Select Case Level
            Case 1 : RaiseEvent AfterCheck1(sender, e)
            Case 2 : RaiseEvent AfterCheck2(sender, e)
            Case 3 : RaiseEvent AfterCheck3(sender, e)
            Case 4 : RaiseEvent AfterCheck4(sender, e)
        End Select
    End Sub
    Friend Sub _BeforeUnCheck(ByVal sender As Object, ByVal Level As Integer, ByVal e As BeforeUnCheckEventArgs)
        ' No copy is made here. Level is written onto the caller's own args, so everything a
        ' handler sets reaches the caller directly.
        e._Level = Level
        RaiseEvent BeforeUnCheck(sender, e)
        ' Cancel is read from the shared object, so a BeforeUnCheck handler that refuses stops
        ' BeforeUnCheck1 to 4 from being raised.
        If e.Cancel Then Exit Sub
        Select Case Level
            Case 1 : RaiseEvent BeforeUnCheck1(sender, e)
            Case 2 : RaiseEvent BeforeUnCheck2(sender, e)
            Case 3 : RaiseEvent BeforeUnCheck3(sender, e)
            Case 4 : RaiseEvent BeforeUnCheck4(sender, e)
        End Select
    End Sub
    ''' <summary>
    ''' This follows the _AfterCheck pattern. AfterUnCheck is raised with a converted copy, and then
    ''' AfterUnCheck1 to 4 is raised with e itself.
    ''' </summary>
    Friend Sub _AfterUnCheck(ByVal sender As Object, ByVal Level As Integer, ByVal e As CancelEventArgs)
        Dim ce As CheckEventArgs = ToCheckEventArgs(Level, e)
        RaiseEvent AfterUnCheck(sender, ce)
        e.Cancel = ce.Cancel
        If e.Cancel Then Exit Sub
        Select Case Level
            Case 1 : RaiseEvent AfterUnCheck1(sender, e)
            Case 2 : RaiseEvent AfterUnCheck2(sender, e)
            Case 3 : RaiseEvent AfterUnCheck3(sender, e)
            Case 4 : RaiseEvent AfterUnCheck4(sender, e)
        End Select
    End Sub
    ''' <summary>
    ''' Each call builds a fresh object from e's Friend fields. A handler that keeps this object
    ''' sees no later change made to e.
    ''' </summary>
    Private Function ToCheckEventArgs(ByVal Level As Integer, ByVal e As CancelEventArgs) As CheckEventArgs
        Dim ce As New CheckEventArgs
        ce._DataWindow = e._DataWindow
        ce._TemplateID = e._TemplateID
        ce._BillID = e._BillID
        ce._Level = Level
        ' If the caller passes e with Cancel already True, ce starts with Cancel True. The general
        ' handlers still run and may clear it, and the callers then copy the result back onto e.
        ce.Cancel = e.Cancel
        Return ce
    End Function

    Friend Sub _BeforePrint(ByVal sender As Object, ByVal e As BeforePrintEventArgs)
        RaiseEvent BeforePrint(sender, e)
    End Sub
    ''' <summary>
    ''' After this returns, the raiser reads the EditableAfter flags from e.
    ''' </summary>
    Friend Sub _ConfirmEditableForState(ByVal sender As Object, ByVal e As ConfirmEditableForStateEventArgs)
        RaiseEvent ConfirmEditableForState(sender, e)
    End Sub
    Friend Sub _GridItemBeforeEdit(ByVal sender As Object, ByVal e As GridItemBeforeEditEventArgs)
        RaiseEvent GridItemBeforeEdit(sender, e)
    End Sub
    Friend Sub _GridItemChanged(ByVal sender As Object, ByVal e As GridItemChangedEventArgs)
        RaiseEvent GridItemChanged(sender, e)
    End Sub
    Friend Sub _BaseItemBeforeValueChanged(ByVal sender As Object, ByVal e As BaseItemBeforeValueChangedEventArgs)
        RaiseEvent BaseItemBeforeValueChanged(sender, e)
    End Sub
    ''' <summary>
    ''' The raiser reads AttachFilter from e after the handlers run. If no handler is attached, the
    ''' field keeps whatever value the raiser gave it.
    ''' </summary>
    Friend Sub _CustomDataListFormLoad(ByVal sender As Object, ByVal e As DataListLoadEventArgs)
        RaiseEvent CustomDataListFormLoad(sender, e)
    End Sub
    Friend Sub _CustomDataListCommandClick(ByVal sender As Object, ByVal e As DataListCommandClickEventArgs)
        RaiseEvent CustomDataListCommandClick(sender, e)
    End Sub
    ''' <summary>
    ''' Bill lists share DataListCommandClickEventArgs with custom lists, so Handled is read back
    ''' the same way for both.
    ''' </summary>
    Friend Sub _BillListCommandClick(ByVal sender As Object, ByVal e As DataListCommandClickEventArgs)
        RaiseEvent BillListCommandClick(sender, e)
    End Sub
#End Region

End Class
