Imports C1.Win.C1Command

''' <summary>
''' The window of a bill (ShowBill): the template's DataWindow1 with the bill commands in the menu
''' and toolbar (LoadCommand adds the template's own). Every command click is first raised on the
''' bills' event hub (CommandClick, OnHelpClick, OnAboutClick) with this form as sender; unless a
''' handler sets UnDoDefault the form then does the command: add, edit, save, cancel, delete,
''' void, check and uncheck (ModCheck, ModFunctionLibs), print, move through the bills, grid rows,
''' or the command class the template defines (DoCommandClass).
''' </summary>
Public Class BillManagerForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Keys the window's saved size and window state, and is passed with every event raised on the
    ''' hub and to the help call.
    ''' </summary>
    Public TemplateID As String
    ''' <summary>
    ''' The list the bill was opened from; a saved bill's row in it is read again.
    ''' </summary>
    Public RecLocateGrid As EasyGrid
    ''' <summary>
    ''' Read only by the Load handler, so it must be set before the form is shown: Add starts a new
    ''' bill, Edit opens OpenShowBillID for editing, and any other value browses.
    ''' </summary>
    Public OpenOperateMode As OperateModeEnum = OperateModeEnum.Brow
    ''' <summary>
    ''' In browse mode a value of zero or less makes Load show the last bill the DataWindow's
    ''' filters allow instead of a given one.
    ''' </summary>
    Public OpenShowBillID As Integer
    ''' <summary>
    ''' The filter parameters of the last search in the bill's search list.
    ''' </summary>
    Public FilterParameters As Easy.Win.EasyWhere.ParameterCollection
    ''' <summary>
    ''' True asks for confirmation before voiding, checking and unchecking.
    ''' </summary>
    Public CommandPrompt As Boolean = True
    ''' <summary>
    ''' Built by the first batch edit command; later batch edit commands only bring it to the front,
    ''' so the form has one batch editor at a time.
    ''' </summary>
    Friend frmBatchModi As frmBatchEditGridItem
    ''' <summary>
    ''' Built by the first list command, then hidden and shown again by later ones, and disposed
    ''' when this form closes.
    ''' </summary>
    Private frmList As frmRetrieveList

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region "状态栏"
    ''' <summary>
    ''' The help text of the status bar (and of the program's, when it hands one in).
    ''' </summary>
    Public Property StatusBarHelpText() As String
        Get
            Return stbHelp.Text
        End Get
        Set(ByVal Value As String)
            stbHelp.Text = Value
            ' The outer panel gets the same text, and Activated copies it back when this window
            ' returns to the front.
            If StatusBarHelpPanel IsNot Nothing Then StatusBarHelpPanel.Text = Value
        End Set
    End Property

    Public Property StatusBarStateText() As String
        Get
            Return stbState.Text
        End Get
        Set(ByVal Value As String)
            stbState.Text = Value
            If StatusBarStatePanel IsNot Nothing Then StatusBarStatePanel.Text = Value
            ' Repaints the strip at once, so a text set just before a long call, such as the
            ' saving text before Save, shows while that call runs.
            StatusStrip1.Refresh()
        End Set
    End Property
#End Region

#Region "窗体事件"
    ''' <summary>
    ''' Handlers on the hub get Load after the check levels are trimmed but before any bill is
    ''' shown, so they can change the DataWindow before the first record loads.
    ''' </summary>
    Private Sub BillManagerForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If EasyUser.Skin IsNot Nothing Then
            EasyUser.SetSkin(Me)
            C1CommandHolder1.LookAndFeel = EasyUser.Skin.CommandLookAndFeel
        End If
        stbLoginUser.Text = EasyUser.GetLanguageText("Basic.frmBase.StatusBar.stbUserName", "操作员:") & EasyUser.GetLoginUserRealName()
        stbClientName.Text = EasyUser.GetLanguageText("Basic.frmBase.StatusBar.stbClient", "使用单位:") & EasyUser.ClientName
        stbAccountName.Text = EasyUser.GetLanguageText("Basic.frmBase.StatusBar.stbAccount", "帐套:") & EasyUser.AccountName
        ' Check levels past the template's last one are not offered.
        For Level As Integer = 2 To 4
            ' Level 1 is never hidden here; with FinalCheckLevel 2, cmdCheck3, cmdCheck4 and their
            ' uncheck commands are hidden.
            If Level > DataWindow1.FinalCheckLevel Then
                ModCommand.C1Command(Me, "cmdCheck" & Level).Visible = False
                ModCommand.C1Command(Me, "cmdUnCheck" & Level).Visible = False
            End If
        Next

        Dim le As New EventHandler.LoadEventArgs
        le._DataWindow = DataWindow1
        le._TemplateID = TemplateID
        IEventHandler._Load(Me, le)

        Select Case OpenOperateMode
            Case OperateModeEnum.Add
                ' The handed-in values are applied only when AddNew succeeds, and the next line
                ' clears them either way so a later add does not reuse them.
                If DataWindow1.AddNew(False) Then ApplyInitParas()
                ModFunctionLibs.InitParas = Nothing
            Case OperateModeEnum.Edit
                DataWindow1.MoveToRecord(OpenShowBillID)
                DataWindow1.Edit(False)
            Case Else
                If OpenShowBillID > 0 Then
                    DataWindow1.MoveToRecord(OpenShowBillID)
                Else
                    ' A new window shows the last bill its filters allow.
                    Dim TempFilter As String = DataWindow1.TempAttachFilter
                    ' With TempAttachFilter "A=1" and DBTempAttachFilter "B=2" the filter is
                    ' "(A=1) And (B=2)"; with an empty TempAttachFilter it is "(B=2)".
                    If DataWindow1.DBTempAttachFilter <> "" Then TempFilter = IIf(TempFilter <> "", "(" & TempFilter & ") And ", "") & "(" & DataWindow1.DBTempAttachFilter & ")"
                    ' GetDataID with the End direction gives the ID of the last bill the filter
                    ' allows, and MoveToRecord shows it.
                    DataWindow1.MoveToRecord(DataWindow1.GetDataID(DataWindow.DirectionEnum.End, TempFilter, False))
                End If
        End Select
        ' Runs after the record is chosen, because the enabled commands depend on the mode and on
        ' whether a bill is shown.
        RefreshCommandState()
        StatusBarStateText = EasyUser.GetLanguageText("Bill.frmBill.StatusBar.stbState1", "就绪")
    End Sub

    ''' <summary>
    ''' The values a command that opened this bill to be added hands in (ModFunctionLibs.InitParas):
    ''' field values, and tables of rows for the grid they name.
    ''' </summary>
    Private Sub ApplyInitParas()
        Dim Paras As Easy.Win.EasyWhere.InitParas = ModFunctionLibs.InitParas
        ' With no handed-in values the new bill keeps its defaults.
        If Paras Is Nothing Then Exit Sub
        For i As Integer = 0 To Paras.Count - 1
            Dim p As Easy.Win.EasyWhere.InitPara = Paras(i)
            If TypeOf p.Value Is DataTable Then
                Dim G As EasyGrid = DataWindow1.Grid(p.FieldName)
                ' A table whose name matches no grid goes to the DataWindow's default grid; if
                ' there is none the table is dropped.
                If G Is Nothing Then G = DataWindow1.Grid
                If G IsNot Nothing Then ModFunctionLibs.FillGrid(DataWindow1, G, CType(p.Value, DataTable), Nothing, True, False, False, False, True)
            Else
                Dim Editor As Object = DataWindow1(p.FieldName)
                ' A field name with no editor is skipped; Editor is late-bound, so Value is
                ' resolved at run time.
                If Editor IsNot Nothing Then Editor.Value = p.Value
            End If
        Next
    End Sub

    Private Sub BillManagerForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Yes saves and keeps the window open if the save fails; No discards the changes; Cancel
        ' or the dialog's close box keeps the window open.
        If DataWindow1.OperateMode <> OperateModeEnum.Brow Then
            Select Case MsgBox(EasyUser.GetLanguageText("Bill.frmBill.SavePrompt", "当前数据已修改，是否保存？"), MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                Case MsgBoxResult.Yes
                    If Not DataWindow1.Save() Then
                        e.Cancel = True
                        Exit Sub
                    End If
                Case MsgBoxResult.No
                    DataWindow1.Cancel()
                Case Else
                    e.Cancel = True
                    Exit Sub
            End Select
        End If
        ' The size is stored only for a normal, sizable, top-level window, so a maximized or
        ' embedded window does not overwrite the remembered size.
        If Me.WindowState = FormWindowState.Normal AndAlso Me.FormBorderStyle = FormBorderStyle.Sizable AndAlso Me.TopLevel Then
            EasyUser.SaveLocalValue("MiriBex-" & TemplateID & "-Form", Me.Width & "," & Me.Height)
        End If
        ' A minimized window is stored as Normal, so the next window does not open minimized.
        If Me.TopLevel Then EasyUser.SaveLocalValue("MiriBex-" & TemplateID & "-WindowState", CInt(IIf(Me.WindowState = FormWindowState.Minimized, FormWindowState.Normal, Me.WindowState)))
    End Sub

    Private Sub BillManagerForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim ce As New EventHandler.ClosedEventArgs
        ce._DataWindow = DataWindow1
        ce._TemplateID = TemplateID
        ce._BillID = DataWindow1.CurBillID
        ' Handlers get the bill shown at close time, which is 0 when none is shown.
        IEventHandler._Closed(Me, ce)
        If frmList IsNot Nothing Then
            frmList.Dispose()
            frmList = Nothing
        End If
    End Sub

    Private Sub BillManagerForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Puts this window's texts back on the outer panels after another window has written its
        ' own there.
        If StatusBarStatePanel IsNot Nothing Then StatusBarStatePanel.Text = stbState.Text
        If StatusBarHelpPanel IsNot Nothing Then StatusBarHelpPanel.Text = stbHelp.Text
    End Sub

    ''' <summary>
    ''' One handler serves three events, since each can change the mode or the bill shown.
    ''' </summary>
    Private Sub DataWindow1_StateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataWindow1.RecordChanged, DataWindow1.BeginEdit, DataWindow1.AfterCancel
        RefreshCommandState()
    End Sub

    Private Sub DataWindow1_BeginAddNew(ByVal sender As Object, ByVal e As DataWindow.BeginAddNewEventArgs) Handles DataWindow1.BeginAddNew
        RefreshCommandState()
    End Sub

    Private Sub DataWindow1_GridColEditorEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataWindow1.GridColEditorEnter
        Dim G As EasyGrid = DataWindow1.Grid
        ' G.Col is below zero when the grid has no current column; appending "" turns a missing
        ' description into an empty text.
        If G IsNot Nothing AndAlso G.Col >= 0 Then StatusBarHelpText = G.Cols(G.Col).DB_Descript & ""
    End Sub

    Private Sub DataWindow1_BaseItemEnter(ByVal sender As Object, ByVal e As DataWindow.BaseItemEventArgs) Handles DataWindow1.BaseItemEnter
        StatusBarHelpText = e.Editor.DB_Descript & ""
    End Sub
#End Region

#Region "命令"
    ''' <summary>
    ''' Enables the commands the bill's mode and state allow: in browse mode those that act on the
    ''' bill shown (void or restore, check or uncheck by the bill's flags), while adding or editing
    ''' only saving, cancelling and the grid rows. A template's own command follows the standard
    ''' command its definition names (its state command).
    ''' </summary>
    Friend Sub RefreshCommandState()
        ' Browse is true only in Brow mode, and HasBill only when a saved bill is shown; nearly
        ' every command below is enabled from these two values.
        Dim Browse As Boolean = (DataWindow1.OperateMode = OperateModeEnum.Brow)
        Dim HasBill As Boolean = DataWindow1.CurBillID > 0
        cmdNew.Enabled = Browse
        cmdNewCopy.Enabled = Browse AndAlso HasBill
        cmdEdit.Enabled = Browse AndAlso HasBill
        cmdSave.Enabled = Not Browse
        cmdCancel.Enabled = Not Browse
        cmdDelete.Enabled = Browse AndAlso HasBill
        cmdPreview.Enabled = Browse AndAlso HasBill
        cmdPrint.Enabled = Browse AndAlso HasBill
        cmdRefresh.Enabled = Browse AndAlso HasBill
        cmdTop.Enabled = Browse
        cmdPrior.Enabled = Browse
        cmdNext.Enabled = Browse
        cmdEnd.Enabled = Browse
        cmdList.Enabled = Browse
        ' A voided bill offers only restore and unchecking: the check commands below also require
        ' Not Disabled.
        Dim Disabled As Boolean = FlagSet("FDisabled")
        cmdDisable.Enabled = Browse AndAlso HasBill AndAlso Not Disabled
        cmdUnDisable.Enabled = Browse AndAlso HasBill AndAlso Disabled
        For Level As Integer = 1 To 4
            Dim Checked As Boolean = FlagSet("FCheck" & Level)
            ' A level can be checked only while its flag is unset, and unchecked only while it is
            ' set, whether or not the bill is voided.
            ModCommand.C1Command(Me, "cmdCheck" & Level).Enabled = Browse AndAlso HasBill AndAlso Not Checked AndAlso Not Disabled
            ModCommand.C1Command(Me, "cmdUnCheck" & Level).Enabled = Browse AndAlso HasBill AndAlso Checked
        Next
        For Each c As C1Command In New C1Command() {cmdAddRow, cmdInsertRow, cmdDeleteRow, cmdPasteRow, cmdMoveRowUp, cmdMoveRowDown, cmdBatchEdit}
            c.Enabled = Not Browse
        Next
        ' Copying rows only reads the grid, so it stays enabled in every mode.
        cmdCopyRow.Enabled = True
        For Each c As C1Command In C1CommandHolder1.Commands
            If TypeOf c Is C1CommandMenu Then Continue For
            ' The part of Category at tab index 1 names the state command; a "User:" prefix is
            ' stripped, so "User:cmdSave" makes the command follow cmdSave and be enabled only
            ' while adding or editing.
            Dim StateName As String = EasyFC.GetSubString(c.Category & "", vbTab, 1)
            If Strings.Left(StateName, 5) = "User:" Then StateName = Mid(StateName, 6)
            ' A command that names itself or an unknown command keeps the enabled state it already
            ' has.
            If StateName <> "" AndAlso LCase(StateName) <> LCase(c.Name) Then
                Dim StateCommand As C1Command = ModCommand.C1Command(Me, StateName)
                If StateCommand IsNot Nothing Then c.Enabled = StateCommand.Enabled
            End If
            Dim VisibleExpress As String = EasyFC.GetSubString(c.Category & "", vbTab, 5)
            ' The visibility expression in the part at tab index 5 is evaluated only when a bill
            ' is shown and the command's UserData is True; an expression that fails leaves Visible
            ' as it was.
            If VisibleExpress <> "" AndAlso HasBill AndAlso Not c.UserData Is Nothing AndAlso CBool(c.UserData) Then
                Try
                    c.Visible = CBool(GetBaseItemExpressionValue(DataWindow1, VisibleExpress))
                Catch
                End Try
            End If
        Next
        ' The title is the template name, plus the add or edit text while not browsing.
        Me.Text = DataWindow1.TemplateName & IIf(Browse, "", IIf(DataWindow1.OperateMode = OperateModeEnum.Add, " - " & EasyUser.GetLanguageText("Bill.frmBill.Add", "新增"), " - " & EasyUser.GetLanguageText("Bill.frmBill.Edit", "修改")))
    End Sub

    Private Function FlagSet(ByVal FieldName As String) As Boolean
        Dim Editor As Object = DataWindow1.Item(FieldName)
        ' A flag counts as set only when its value is numerically 1; a missing field, or an empty
        ' or Nothing value, gives 0 and so False.
        Return Editor IsNot Nothing AndAlso Val(Editor.Value & "") = 1
    End Function

    Private Sub C1CommandHolder1_CommandClick(ByVal sender As Object, ByVal e As C1.Win.C1Command.CommandClickEventArgs) Handles C1CommandHolder1.CommandClick
        ' Menus only open their links and run no command.
        If TypeOf e.Command Is C1CommandMenu Then Exit Sub
        DoCommand(e.Command.Name)
    End Sub

    ''' <summary>
    ''' Runs a command of the bill: the hub's handlers first, then, unless one of them set
    ''' UnDoDefault, the form's own handling of it.
    ''' </summary>
    Public Sub DoCommand(ByVal CommandName As String)
        ' A disabled command is refused before the hub sees it; a name with no command in the
        ' holder still goes to the hub and the default handling.
        Dim Cmd As C1Command = ModCommand.C1Command(Me, CommandName)
        If Cmd IsNot Nothing AndAlso Not Cmd.Enabled Then Exit Sub
        Dim ce As New EventHandler.CommandClickEventArgs
        ce._DataWindow = DataWindow1
        ce._TemplateID = TemplateID
        ce._BillID = DataWindow1.CurBillID
        ce._CommandName = CommandName
        ' Help and about are raised on their own hub events, and every other command is raised on
        ' CommandClick.
        Select Case LCase(CommandName)
            Case "cmdhelp"
                IEventHandler._OnHelpClick(Me, ce)
            Case "cmdabout"
                IEventHandler._OnAboutClick(Me, ce)
            Case Else
                IEventHandler._CommandClick(Me, ce)
        End Select
        ' A handler that sets UnDoDefault replaces the form's own handling, and ExecuteSucceed is
        ' then left unchanged.
        If ce.UnDoDefault Then Exit Sub
        Try
            ExecuteSucceed = DoDefaultCommand(CommandName, Cmd)
        Catch ex As Exception
            ExecuteSucceed = False
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
        End Try
        ' The exit command closes the form; once the form is disposed its commands are no longer
        ' refreshed.
        If Not Me.IsDisposed Then RefreshCommandState()
    End Sub

    Private Function Confirm(ByVal Cmd As C1Command) As Boolean
        ' With prompts off, or while BatchProcessing is set, void, restore, check and uncheck run
        ' without asking.
        If Not CommandPrompt OrElse BatchProcessing Then Return True
        Return MsgBox(EasyUser.GetLanguageText("Bill.frmBill.CommandPrompt", "确定") & Cmd.Text & EasyUser.GetLanguageText("Bill.frmBill.CommandPrompt2", "当前") & DataWindow1.TemplateName & "？", _
            MsgBoxStyle.Question Or MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) = MsgBoxResult.Yes
    End Function

    ''' <summary>
    ''' Returns whether the command succeeded; a case with no Return of its own reaches the final
    ''' Return True.
    ''' </summary>
    Private Function DoDefaultCommand(ByVal CommandName As String, ByVal Cmd As C1Command) As Boolean
        Dim Grid As EasyGrid
        Select Case LCase(CommandName)
            Case "cmdnew"
                Return DataWindow1.AddNew(False)
            Case "cmdnewcopy"
                Return DataWindow1.AddNew(True)
            Case "cmdedit"
                Return DataWindow1.Edit()
            Case "cmdsave"
                ' Taken before Save, because LocateInList may add a row to the list only when the
                ' saved bill is a new one.
                Dim WasAdd As Boolean = (DataWindow1.OperateMode = OperateModeEnum.Add)
                StatusBarStateText = EasyUser.GetLanguageText("Bill.frmBill.StatusBar.stbState2", "正在保存数据...")
                Dim Saved As Boolean = DataWindow1.Save()
                StatusBarStateText = EasyUser.GetLanguageText("Bill.frmBill.StatusBar.stbState1", "就绪")
                ' The list is updated only after a successful save.
                If Saved Then LocateInList(WasAdd)
                Return Saved
            Case "cmdcancel"
                Return DataWindow1.Cancel()
            Case "cmddelete"
                ' Deleting always asks, whatever CommandPrompt is.
                If MsgBox(EasyUser.GetLanguageText("Bill.Component.DataWindow.StringFolder.Prompt1", "确定删除当前") & DataWindow1.TemplateName & "？", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) <> MsgBoxResult.Yes Then Return False
                ' The old ID is kept so its row can be found and removed from the list after
                ' DeleteBill.
                Dim OldID As Integer = DataWindow1.CurBillID
                If Not ModFunctionLibs.DeleteBill(Me) Then Return False
                If RecLocateGrid IsNot Nothing Then
                    Dim r As Integer = RecLocateGrid.FindRow(OldID, 0, "FBillID", False, True)
                    If r >= 0 Then RecLocateGrid.Rows.Delete(r)
                End If
                ' After a deletion the next bill is shown, else the prior one; deleting the only
                ' bill sets the ID to 0 and clears the editors, so HasBill becomes False.
                Dim NextID As Integer = DataWindow1.GetDataID(DataWindow.DirectionEnum.Next, Nothing, False)
                If NextID = 0 Then NextID = DataWindow1.GetDataID(DataWindow.DirectionEnum.Prior, Nothing, False)
                If NextID > 0 Then
                    DataWindow1.MoveToRecord(NextID)
                Else
                    DataWindow1.m_CurDataID = 0
                    ModDW.ClearData(DataWindow1)
                End If
                Return True
            Case "cmddisable"
                If Not Confirm(Cmd) Then Return False
                ' AndAlso runs the refresh only when the state change succeeded.
                Return ModFunctionLibs.DisableBill(Me) AndAlso AfterStateCommand()
            Case "cmdundisable"
                If Not Confirm(Cmd) Then Return False
                Return ModFunctionLibs.UnDisableBill(Me) AndAlso AfterStateCommand()
            Case "cmdcheck1", "cmdcheck2", "cmdcheck3", "cmdcheck4"
                If Not Confirm(Cmd) Then Return False
                ' The level is the command name's last character: "cmdCheck3" checks level 3.
                Return ModCheck.CheckBill(Me, CInt(Strings.Right(CommandName, 1)), "") AndAlso AfterStateCommand()
            Case "cmduncheck1", "cmduncheck2", "cmduncheck3", "cmduncheck4"
                If Not Confirm(Cmd) Then Return False
                Return ModCheck.UnCheckBill(Me, CInt(Strings.Right(CommandName, 1))) AndAlso AfterStateCommand()
            Case "cmdpreview"
                ModFunctionLibs.PrintBill(Me, True, Nothing, True, True)
            Case "cmdprint"
                ModFunctionLibs.PrintBill(Me, False, Nothing, True, True)
            Case "cmduseformatprint"
                ' Only the checked mark is flipped here.
                cmdUseFormatPrint.Checked = Not cmdUseFormatPrint.Checked
            Case "cmdtop"
                DataWindow1.MoveDataTop()
            Case "cmdprior"
                DataWindow1.MoveDataPrior()
            Case "cmdnext"
                DataWindow1.MoveDataNext()
            Case "cmdend"
                DataWindow1.MoveDataEnd()
            Case "cmdrefresh"
                DataWindow1.RefreshData()
            Case "cmdlist"
                ShowList()
            Case "cmdaddrow"
                Return DataWindow1.GridAddRow()
            Case "cmdinsertrow"
                Return DataWindow1.GridInsertRow()
            Case "cmddeleterow"
                Return DataWindow1.GridDeleteRow()
            Case "cmdmoverowup"
                Return DataWindow1.GridMoveRowUp()
            Case "cmdmoverowdown"
                Return DataWindow1.GridMoveRowDown()
            Case "cmdcopyrow"
                Grid = ModDW.GetActiveGrid(DataWindow1, DataWindow1, False)
                If Grid IsNot Nothing Then DataWindow1.GridCopyRow(Grid)
            Case "cmdpasterow"
                Grid = ModDW.GetActiveGrid(DataWindow1, DataWindow1, True)
                If Grid IsNot Nothing Then DataWindow1.GridPasteRow(Grid)
            Case "cmdbatchedit"
                Grid = ModDW.GetActiveGrid(DataWindow1, DataWindow1, True)
                If Grid Is Nothing Then Return False
                ' A second batch edit command while the editor exists only activates it, even if
                ' another grid is now active.
                If frmBatchModi Is Nothing Then
                    frmBatchModi = New frmBatchEditGridItem
                    frmBatchModi.DataWindow = DataWindow1
                    frmBatchModi.Grid = Grid
                    frmBatchModi.pForm = Me
                    frmBatchModi.Show(Me)
                Else
                    frmBatchModi.Activate()
                End If
            Case "cmdhelp"
                EasyUser.Help(Me, "MiriBex", TemplateID, DataWindow1.TemplateName)
            Case "cmdabout"
                Dim f As New FrmAbout
                f.ShowDialog()
                f.Dispose()
            Case "cmdexit"
                Me.Close()
            Case Else
                ' A command the template defines does what its class says; the template's own
                ' commands of no class only raise CommandClick.
                If Cmd IsNot Nothing Then
                    ' The command class is the number at tab index 2 of Category, and Val gives 0
                    ' for a missing or non-numeric part; class 0 or a "User:" category leaves the
                    ' command to the hub's handlers.
                    Dim CommandClass As Short = CShort(Val(EasyFC.GetSubString(Cmd.Category & "", vbTab, 2)))
                    If CommandClass > 0 AndAlso Strings.Left(Cmd.Category & "", 5) <> "User:" Then
                        ModFunctionLibs.DoCommandClass(DataWindow1, Cmd, CommandName, CommandClass)
                    End If
                End If
        End Select
        Return True
    End Function

    ''' <summary>
    ''' After a void, check or the like the bill is read again, and its row in the list too.
    ''' </summary>
    Private Function AfterStateCommand() As Boolean
        ' Reads the bill again so the editors show the flags just changed; the result is always
        ' True, so a state command's result is that of its own call.
        DataWindow1.RefreshData()
        LocateInList(False)
        Return True
    End Function

    Private Sub LocateInList(ByVal Added As Boolean)
        ' With no usable list or no bill shown there is nothing to locate.
        If RecLocateGrid Is Nothing OrElse RecLocateGrid.IsDisposed OrElse DataWindow1.CurBillID = 0 Then Exit Sub
        Try
            Dim r As Integer = RecLocateGrid.FindRow(DataWindow1.CurBillID, 0, "FBillID", False, True)
            ' A bill missing from the list gets a new row only when it was just added; an edited
            ' bill outside the list's filter is not added.
            If r < 0 Then
                If Not Added Then Exit Sub
                r = RecLocateGrid.Rows.Insert()
            End If
            ' The row is read again by the bill's ID column of the update table: with
            ' UpdateTableName "T" the column is "T.FBillID".
            RecLocateGrid.RetrieveRow(r, DataWindow1.UpdateTableName & ".FBillID", DataWindow1.CurBillID)
            RecLocateGrid.ScrollToRow(r)
        Catch ex As Exception
            Debug.WriteLine(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows or hides the search list of the template's bills beside the bill.
    ''' </summary>
    Private Sub ShowList()
        ' The list command toggles: a visible list is hidden, not closed, and keeps its search.
        If frmList IsNot Nothing AndAlso frmList.Visible Then
            frmList.Hide()
            Exit Sub
        End If
        ' A list closed from its own window is disposed, so a new one is built, given its grid and
        ' connected to the account database.
        If frmList Is Nothing OrElse frmList.IsDisposed Then
            frmList = New frmRetrieveList
            frmList.pForm = Me
            frmList.BuildGrid()
            frmList.Grid1.Connection = CnnAccount
        End If
        frmList.Show(Me)
    End Sub
#End Region

End Class
