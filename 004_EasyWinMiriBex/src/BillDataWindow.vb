''' <summary>
''' The DataWindow of a bill (key FBillID, number FBillNo). It tells the programs what happens to
''' the bill: its events are raised on the bills' event hub (MiriBex.EventHandler) with the window's
''' form as sender, and before an edit it keeps voided and checked bills from being changed where
''' the template says so.
''' </summary>
Public Class BillDataWindow
    Inherits DataWindow

    Public Sub New()
        MyBase.New()
        Me.Name = "BillDataWindow"
    End Sub

    ''' <summary>
    ''' The internal ID of the bill shown; 0 when none is.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> Public ReadOnly Property CurBillID() As Integer
        Get
            ' CurDataID & "" turns Nothing into "", and Val then gives 0 for empty or non-numeric
            ' text. For example, "" gives 0, "125" gives 125 and "12abc" gives 12.
            Return CInt(Val(CurDataID & ""))
        End Get
    End Property

    ''' <summary>
    ''' The sender of the hub's events: the form the bill is on, else the window itself.
    ''' </summary>
    Private Function EventSender() As Object
        ' ParentForm is Nothing while the window is not on a form, so handlers then receive the
        ' window itself.
        If ParentForm IsNot Nothing Then Return ParentForm
        Return Me
    End Function

    ''' <summary>
    ''' Sets the fields every forwarded event carries. Each forwarder calls it before adding its own
    ''' fields, and AfterSave afterwards replaces _BillID.
    ''' </summary>
    Private Sub Fill(ByVal e As EventHandler.BillEventArgs)
        e._DataWindow = Me
        e._TemplateID = TemplateID
        e._BillID = CurBillID
    End Sub

#Region "单据状态"
    ''' <summary>
    ''' A voided bill, or one checked at a level, may be edited only where the template allows it
    ''' (EditableAfterDisabled, EditableAfterCheck1 to 4) or a handler of ConfirmEditableForState
    ''' does.
    ''' </summary>
    Private Function ConfirmEditable() As Boolean
        Dim e As New EventHandler.ConfirmEditableForStateEventArgs
        Fill(e)
        ' Handlers are asked first. Their answer is ORed with the template's settings, so either
        ' one can allow an edit, but neither can withdraw what the other allows.
        IEventHandler._ConfirmEditableForState(EventSender(), e)
        ' The void state is tested before any check level, so a bill that is both voided and
        ' checked is refused with the void command's text.
        If Not (e.EditableAfterDisabled OrElse EditableAfterDisabled) AndAlso StateSet("FDisabled") Then
            Return Refuse("cmdDisable")
        End If
        ' Allowed(0) to Allowed(3) belong to levels 1 to 4. The loop refuses at the first level
        ' that is set and not allowed. For example, with FCheck1=1 allowed and FCheck2=1 not
        ' allowed, the result is Refuse("cmdCheck2").
        Dim Allowed() As Boolean = {e.EditableAfterCheck1 OrElse EditableAfterCheck1, e.EditableAfterCheck2 OrElse EditableAfterCheck2, _
                                    e.EditableAfterCheck3 OrElse EditableAfterCheck3, e.EditableAfterCheck4 OrElse EditableAfterCheck4}
        For Level As Integer = 1 To 4
            If Not Allowed(Level - 1) AndAlso StateSet("FCheck" & Level) Then Return Refuse("cmdCheck" & Level)
        Next
        Return True
    End Function

    Private Function StateSet(ByVal FieldName As String) As Boolean
        Dim Editor As Object = Item(FieldName)
        ' A field the template lacks counts as not set, and only a value reading numerically as 1
        ' counts as set. Nothing or "" gives 0.
        Return Editor IsNot Nothing AndAlso Val(Editor.Value & "") = 1
    End Function

    Private Function Refuse(ByVal CommandName As String) As Boolean
        ' Looks up the caption of the command for this template. Quotes in TemplateID are doubled,
        ' and CommandName comes only from ConfirmEditable's fixed names. & "" makes a missing
        ' value an empty string.
        Dim CommandText As String = CnnMain.GetSingleValue("Select FCommandText from t_m_command Where FTemplateID='" & Replace(TemplateID, "'", "''") & "' And FCommandName='" & CommandName & "'") & ""
        ' In batch processing the refusal is silent but still returned.
        If Not BatchProcessing Then
            MsgBox(EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt1", "对不起，当前") & TemplateName & _
                EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt2", "已") & CommandText & _
                EasyUser.GetLanguageText("Bill.Component.BillDataWindow.Prompt3", "不能修改！"), MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
        End If
        ' Always False, so ConfirmEditable can return Refuse(...) directly.
        Return False
    End Function
#End Region

#Region "转发到单据事件中心"
    ''' <summary>
    ''' The state check runs before the hub's BeforeEdit, so handlers are never asked about a bill
    ''' the state already refuses.
    ''' </summary>
    Private Sub BillDataWindow_BeforeEdit(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.BeforeEdit
        If Not ConfirmEditable() Then
            e.Cancel = True
            Exit Sub
        End If
        Dim args As New EventHandler.CancelEventArgs
        Fill(args)
        IEventHandler._BeforeEdit(EventSender(), args)
        ' The handler's Cancel replaces e.Cancel, because the state check has passed at this
        ' point.
        e.Cancel = args.Cancel
    End Sub

    Private Sub BillDataWindow_BeforeAddNew(ByVal sender As Object, ByVal e As DataWindow.BeforeAddNewEventArgs) Handles Me.BeforeAddNew
        Dim args As New EventHandler.BeforeAddNewEventArgs
        Fill(args)
        args.Copy = e.Copy
        IEventHandler._BeforeAddNew(EventSender(), args)
        ' Copy goes to the hub and back, so a handler can turn a copy into a plain add or the
        ' reverse.
        e.Copy = args.Copy
        e.Cancel = args.Cancel
    End Sub

    Private Sub BillDataWindow_BeginAddNew(ByVal sender As Object, ByVal e As DataWindow.BeginAddNewEventArgs) Handles Me.BeginAddNew
        Dim args As New EventHandler.BeginAddNewEventArgs
        Fill(args)
        ' Nothing is copied back, so handlers can only react to the add and cannot cancel it here.
        args._IsCopy = e.IsCopy
        IEventHandler._BeginAddNew(EventSender(), args)
    End Sub

    Private Sub BillDataWindow_BeforeSave(ByVal sender As Object, ByVal e As DataWindow.BeforeSaveEventArgs) Handles Me.BeforeSave
        Dim args As New EventHandler.BeforeSaveEventArgs
        Fill(args)
        args._AddOrEdit = e.AddOrEdit
        IEventHandler._BeforeSave(EventSender(), args)
        e.Cancel = args.Cancel
    End Sub

    Private Sub BillDataWindow_AfterSave(ByVal sender As Object, ByVal e As DataWindow.AfterSaveEventArgs) Handles Me.AfterSave
        Dim args As New EventHandler.AfterSaveEventArgs
        Fill(args)
        ' The ID that the save reports in e.DataID replaces the one Fill took from CurBillID.
        args._BillID = CInt(Val(e.DataID & ""))
        args._AddOrEdit = e.AddOrEdit
        IEventHandler._AfterSave(EventSender(), args)
        e.Cancel = args.Cancel
    End Sub

    Private Sub BillDataWindow_RecordChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.RecordChanged
        Dim args As New EventHandler.RecordChangedEventArgs
        Fill(args)
        IEventHandler._RecordChanged(EventSender(), args)
    End Sub

    Private Sub BillDataWindow_GridItemChanged(ByVal sender As Object, ByVal e As DataWindow.GridItemChangedEventArgs) Handles Me.GridItemChanged
        Dim args As New EventHandler.GridItemChangedEventArgs
        Fill(args)
        args._Grid = e.Grid
        args._Name = e.Name
        args._Row = e.Row
        args._Col = e.Col
        args._NewValue = e.NewValue
        args._OldValue = e.OldValue
        args._OriginalValue = e.OriginalValue
        IEventHandler._GridItemChanged(EventSender(), args)
    End Sub

    Private Sub BillDataWindow_GridItemBeforeEdit(ByVal sender As Object, ByVal e As DataWindow.GridItemBeforeEditEventArgs) Handles Me.GridItemBeforeEdit
        Dim args As New EventHandler.GridItemBeforeEditEventArgs
        Fill(args)
        args._Grid = e.Grid
        args._Name = e.Name
        args._Row = e.Row
        args._Col = e.Col
        IEventHandler._GridItemBeforeEdit(EventSender(), args)
        e.Cancel = args.Cancel
    End Sub

    Private Sub BillDataWindow_BaseItemBeforeValueChanged(ByVal sender As Object, ByVal e As DataWindow.BaseItemBeforeValueChangedEventArgs) Handles Me.BaseItemBeforeValueChanged
        ' If the edit is already cancelled, the hub is not raised and the cancel stands.
        If e.Cancel Then Exit Sub
        Dim args As New EventHandler.BaseItemBeforeValueChangedEventArgs
        Fill(args)
        args._Name = e.Name
        args._Editor = e.Editor
        args._NewValue = e.NewValue
        IEventHandler._BaseItemBeforeValueChanged(EventSender(), args)
        e.Cancel = args.Cancel
    End Sub
#End Region

End Class
