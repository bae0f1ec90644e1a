Imports C1.Win.C1Command

''' <summary>
''' The list of a template's bills (BillList): the bill header fields as columns, the template's
''' filter dialog as search, and the bill commands on the selected rows: open (also a double
''' click), add, check and uncheck, void and restore, delete and print. Every command is first
''' raised on the bills' event hub (BillListCommandClick); a handler that does it sets Handled.
''' </summary>
Public Class BillListForm
    Inherits DataListForm

    ''' <summary>
    ''' Set by the caller. SettingKey, DoSearch, the hub event and each bill command all use it.
    ''' </summary>
    Public TemplateID As String
    Friend WithEvents cmdOpen As C1Command
    Friend WithEvents cmdNew As C1Command
    Friend WithEvents cmdCheck1 As C1Command
    Friend WithEvents cmdUnCheck1 As C1Command
    Friend WithEvents cmdDisable As C1Command
    Friend WithEvents cmdUnDisable As C1Command
    Friend WithEvents cmdDelete As C1Command
    Friend WithEvents cmdPrintBill As C1Command

    Public Sub New()
        MyBase.New()
        Me.Name = "BillListForm"
        cmdOpen = NewCommand("cmdOpen", "打开单据(&O)", Shortcut.CtrlO)
        cmdNew = NewCommand("cmdNew", "新增(&N)", Shortcut.CtrlN)
        cmdCheck1 = NewCommand("cmdCheck1", "审核")
        cmdUnCheck1 = NewCommand("cmdUnCheck1", "反审核")
        cmdDisable = NewCommand("cmdDisable", "作废")
        cmdUnDisable = NewCommand("cmdUnDisable", "恢复")
        cmdDelete = NewCommand("cmdDelete", "删除(&D)")
        cmdPrintBill = NewCommand("cmdPrintBill", "打印单据")
        ' The Delimiter indexes below assume these eight links stand at 0 to 7 in this order.
        ' Index 2 is cmdCheck1 and index 6 is cmdDelete, which splits the menu into open/new,
        ' check/void and delete/print.
        AddLinks(cmdEditMenu, 0, cmdOpen, cmdNew, cmdCheck1, cmdUnCheck1, cmdDisable, cmdUnDisable, cmdDelete, cmdPrintBill)
        cmdEditMenu.CommandLinks(2).Delimiter = True
        cmdEditMenu.CommandLinks(6).Delimiter = True
        AddButtons(0, cmdOpen, cmdNew, cmdCheck1, cmdUnCheck1)
        ' ListBox mode lets the user select several rows. The check, void, delete and print
        ' commands receive the whole Grid.
        Grid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
    End Sub

    Protected Overrides ReadOnly Property SettingKey() As String
        Get
            ' Settings are kept per template. For example, TemplateID "SO01" gives
            ' "MiriBex-SO01-BillListForm".
            Return "MiriBex-" & TemplateID & "-BillListForm"
        End Get
    End Property

    Protected Overrides Sub DoSearch()
        ' When GetWhere returns False, the list keeps its current rows.
        If EasyWhere.GetWhere(TemplateID, Win.EasyWhere.QueryTypeEnum.BillBase, Nothing, False, Nothing) Then
            ShowData(EasyWhere.WhereString, "", EasyWhere.OrderByString & "", EasyWhere.WhereDepiction)
        End If
    End Sub

    Private Function SelectedBillID() As Integer
        ' Returns 0 when there is no current row or no FBillID column. cmdOpen treats 0 as nothing
        ' to open.
        If Grid.Row < 0 OrElse Grid.Cols.IndexOf("FBillID", False) < 0 Then Return 0
        Return CInt(Val(Grid.Item(Grid.Row, "FBillID") & ""))
    End Function

    Private Sub Grid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid.DoubleClick
        ' A double-click takes the same path as the Open command, including the hub event, and
        ' only when a row is current.
        If Grid.Row >= 0 Then CommandHandled(cmdOpen)
    End Sub

    Protected Overrides Function CommandHandled(ByVal Command As C1Command) As Boolean
        Dim e As New EventHandler.DataListCommandClickEventArgs
        e._QueryID = TemplateID
        e._CommandName = Command.Name
        e._Grid = Grid
        ' The list itself is the sender here, unlike BillDataWindow, which sends its form.
        IEventHandler._BillListCommandClick(Me, e)
        If e.Handled Then Return True
        ' Done stays 0 for open, new, print and a declined delete, so those never refresh the
        ' grid.
        Dim Done As Integer
        Select Case Command.Name
            Case "cmdOpen"
                If SelectedBillID() > 0 Then ModFunctionLibs.ShowBill(TemplateID, FormShowConstants.vbModeless, OperateModeEnum.Brow, SelectedBillID(), Grid)
            Case "cmdNew"
                ModFunctionLibs.ShowBill(TemplateID, FormShowConstants.vbModeless, OperateModeEnum.Add, 0, Grid)
            Case "cmdCheck1"
                Done = ModCheck.CheckBill(TemplateID, 1, Grid, True)
            Case "cmdUnCheck1"
                Done = ModCheck.UnCheckBill(TemplateID, 1, Grid, True)
            Case "cmdDisable"
                Done = ModFunctionLibs.DisableBill(TemplateID, Grid, True)
            Case "cmdUnDisable"
                Done = ModFunctionLibs.UnDisableBill(TemplateID, Grid, True)
            Case "cmdDelete"
                If MsgBox(EasyUser.GetLanguageText("Bill.frmBillBaseList.DeletePrompt", "确定删除选定的单据？"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes Then
                    Done = ModFunctionLibs.DeleteBill(TemplateID, Grid, True)
                End If
            Case "cmdPrintBill"
                ModFunctionLibs.PrintBill(TemplateID, Grid, True)
            ' For example, Category "User:Export" gives True, while an empty Category gives False.
            Case Else
                ' The list's own commands (search, print ...) are done by the list; commands a
                ' program added only raise the event above.
                Return Strings.Left(Command.Category & "", 5) = "User:"
        End Select
        ' The grid reloads only when the module call reports a positive count and the grid has a
        ' source to reload from.
        If Done > 0 AndAlso Grid.SourceString <> "" Then
            Grid.RefreshData()
            ShowRowCount()
        End If
        ' Every bill command reports itself as handled here, whatever its outcome.
        Return True
    End Function

End Class
