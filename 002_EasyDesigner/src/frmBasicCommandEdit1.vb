Imports Easy.Win.EasyUser

''' <summary>
''' Adds or edits one command of the basic-data class's list window (t_ItemCommand FForm 0) in
''' pForm.GridCommand, and shows it in the editor's preview toolbar and context menu (commands
''' named FCommandName & "_1"). frmBasicCommandEdit2 does the same for the data editor window.
''' </summary>
Public Class frmBasicCommandEdit1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set by the caller before the dialog is shown. Add starts from default field values; any
    ''' other value loads the current row of Grid into the fields.
    ''' </summary>
    Public AddOrEdit As DBKeyAddOrEdit
    ''' <summary>
    ''' Must be set before Load. Grid, the preview command, the toolbars, the context menu and
    ''' DataLocked are all read from it.
    ''' </summary>
    Public pForm As FrmBasicClassEdit
    ''' <summary>FForm of the commands edited: 0 list window, 1 data editor.</summary>
    Protected FormIndex As Integer = 0

    Friend WithEvents txtCommandName As System.Windows.Forms.TextBox
    Friend WithEvents txtCommandText As System.Windows.Forms.TextBox
    Friend WithEvents txtCommandClass As System.Windows.Forms.TextBox
    Friend WithEvents txtCommandDefined As System.Windows.Forms.TextBox
    Friend WithEvents txtButtonText As System.Windows.Forms.TextBox
    Friend WithEvents txtToolTipText As System.Windows.Forms.TextBox
    Friend WithEvents txtContextMenuText As System.Windows.Forms.TextBox
    Friend WithEvents txtEnabledExpress As System.Windows.Forms.TextBox
    Friend WithEvents txtDisabledPrompt As System.Windows.Forms.TextBox
    Friend WithEvents chkUsed As System.Windows.Forms.CheckBox
    Friend WithEvents chkButtonDelimiter As System.Windows.Forms.CheckBox
    Friend WithEvents chkContextMenuDelimiter As System.Windows.Forms.CheckBox
    Friend WithEvents chkBatchProcessable As System.Windows.Forms.CheckBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New()
        ' Top starts at 12 and is passed to every row helper below, so the order of these calls is
        ' the order in which the fields are added to the form.
        Dim Top As Integer = 12
        Me.txtCommandName = ModReportData.AddLine(Me, "命令名：", New System.Windows.Forms.TextBox, Top)
        Me.txtCommandText = ModReportData.AddLine(Me, "命令文字：", New System.Windows.Forms.TextBox, Top)
        Me.txtCommandClass = ModReportData.AddLine(Me, "命令类：", New System.Windows.Forms.TextBox, Top, 80)
        Me.txtCommandDefined = ModReportData.AddLine(Me, "命令定义：", ModReportData.NewMemo(60), Top)
        Me.txtButtonText = ModReportData.AddLine(Me, "按钮文字：", New System.Windows.Forms.TextBox, Top)
        Me.txtToolTipText = ModReportData.AddLine(Me, "按钮提示：", New System.Windows.Forms.TextBox, Top)
        Me.txtContextMenuText = ModReportData.AddLine(Me, "右键菜单文字：", New System.Windows.Forms.TextBox, Top)
        Me.txtEnabledExpress = ModReportData.AddLine(Me, "可用条件：", New System.Windows.Forms.TextBox, Top)
        Me.txtDisabledPrompt = ModReportData.AddLine(Me, "不可用提示：", New System.Windows.Forms.TextBox, Top)
        Me.chkUsed = ModReportData.AddCheck(Me, "使用", Top)
        Me.chkButtonDelimiter = ModReportData.AddCheck(Me, "按钮前加分隔线", Top)
        Me.chkContextMenuDelimiter = ModReportData.AddCheck(Me, "右键菜单前加分隔线", Top)
        Me.chkBatchProcessable = ModReportData.AddCheck(Me, "可批量处理", Top)
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        ModReportData.AddOkCancel(Me, Me.btnOk, Me.btnCancel, Top)
    End Sub

    ''' <summary>The command grid of pForm this dialog edits.</summary>
    Protected ReadOnly Property Grid() As Easy.Win.EasyGrid
        Get
            ' Evaluated on every access, so it always follows FormIndex and the pForm currently
            ' set.
            Return IIf(FormIndex = 0, pForm.GridCommand, pForm.GridCommand2)
        End Get
    End Property

    ''' <summary>
    ''' Fills the fields either with defaults for a new command or from the grid row being edited.
    ''' </summary>
    Private Sub frmBasicCommandEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Editor commands have no context menu.
        Me.txtContextMenuText.Enabled = FormIndex = 0
        Me.chkContextMenuDelimiter.Enabled = FormIndex = 0
        ' A new command defaults to command class 0 and is used.
        If AddOrEdit = DBKeyAddOrEdit.Add Then
            Me.Text = "新增命令"
            Me.txtCommandClass.Text = "0"
            Me.chkUsed.Checked = True
        Else
            Me.Text = "修改命令"
            With Grid
                Me.txtCommandName.Text = ModReportData.CellText(.Item(, "FCommandName"))
                ' The name cannot change on edit because the preview command and its toolbar and
                ' menu links are looked up by name plus suffix.
                Me.txtCommandName.ReadOnly = True
                Me.txtCommandText.Text = ModReportData.CellText(.Item(, "FCommandText"))
                Me.txtCommandClass.Text = ModReportData.CellText(.Item(, "FCommandClass"))
                Me.txtCommandDefined.Text = ModReportData.CellText(.Item(, "FCommandDefined"))
                Me.txtButtonText.Text = ModReportData.CellText(.Item(, "FButtonText"))
                Me.txtToolTipText.Text = ModReportData.CellText(.Item(, "FToolTipText"))
                Me.txtEnabledExpress.Text = ModReportData.CellText(.Item(, "FEnabledExpress"))
                Me.txtDisabledPrompt.Text = ModReportData.CellText(.Item(, "FDisabledPrompt"))
                Me.chkUsed.Checked = ModReportData.CellBool(.Item(, "FUsed"))
                Me.chkButtonDelimiter.Checked = ModReportData.CellBool(.Item(, "FButtonDelimiter"))
                Me.chkBatchProcessable.Checked = ModReportData.CellBool(.Item(, "FBatchProcessable"))
                ' Only list-window commands carry the context-menu columns.
                If FormIndex = 0 Then
                    Me.txtContextMenuText.Text = ModReportData.CellText(.Item(, "FContextMenuText"))
                    Me.chkContextMenuDelimiter.Checked = ModReportData.CellBool(.Item(, "FContextMenuDelimiter"))
                End If
            End With
        End If
        ' A read-only template can still be viewed here, but OK is disabled, so nothing is written
        ' back.
        If pForm.DataLocked Then Me.btnOk.Enabled = False
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' The name is trimmed, and must be non-empty with no single quote or inner space. For
        ' example, "SaveBill" passes, while "Save Bill" and "Bill's" are rejected.
        Dim Name As String = Trim(txtCommandName.Text)
        If Name = "" OrElse InStr(Name, "'") > 0 OrElse InStr(Name, " ") > 0 Then
            MsgBox("命令名不能为空，也不能带空格、引号之类字符！", MsgBoxStyle.Information, "提示")
            txtCommandName.Focus()
            Exit Sub
        End If
        If Trim(txtCommandText.Text) = "" Then
            MsgBox("请输入命令文字！", MsgBoxStyle.Information, "提示")
            txtCommandText.Focus()
            Exit Sub
        End If
        ' The suffix separates the preview commands of the two windows. For example, command
        ' "Audit" becomes "Audit_1" for the list window and "Audit_2" for the data editor.
        Dim Suffix As String = IIf(FormIndex = 0, "_1", "_2")
        Dim Row As Integer
        If AddOrEdit = DBKeyAddOrEdit.Add Then
            ' A name already present in the FCommandName column rejects the add, since it would
            ' create a second preview command with the same name.
            If Grid.FindRow(Name, 0, "FCommandName", False, True, True) >= 0 Then
                MsgBox("命令" & Name & "已存在！", MsgBoxStyle.Exclamation, "提示")
                Exit Sub
            End If
            ' A new row receives its class ID, FForm and name here only once. All other columns go
            ' through SetItem below, the same as on edit.
            Row = Grid.Rows.Add().Index
            Grid.Item(Row, "FItemClassID") = pForm.ItemClassID
            Grid.Item(Row, "FForm") = FormIndex
            Grid.Item(Row, "FCommandName") = Name
            ' The preview command the editor's grids and toolbars refer to by name.
            Dim Command As New C1.Win.C1Command.C1Command
            Command.Name = Name & Suffix
            Command.UserData = Name
            pForm.C1CommandHolder1.Commands.Add(Command)
        Else
            ' Edit writes back into the grid's current row, the row whose values Load showed.
            Row = Grid.Row
        End If
        ' Most text fields are trimmed, but FCommandDefined and FDisabledPrompt are stored exactly
        ' as typed.
        SetItem(Row, "FCommandText", Trim(txtCommandText.Text))
        ' Val reads the leading number of the text. "12abc" gives 12, and empty or non-numeric
        ' text gives 0.
        SetItem(Row, "FCommandClass", CInt(Val(txtCommandClass.Text)))
        SetItem(Row, "FCommandDefined", txtCommandDefined.Text)
        SetItem(Row, "FButtonText", Trim(txtButtonText.Text))
        SetItem(Row, "FToolTipText", Trim(txtToolTipText.Text))
        SetItem(Row, "FEnabledExpress", Trim(txtEnabledExpress.Text))
        SetItem(Row, "FDisabledPrompt", txtDisabledPrompt.Text)
        ' Check boxes are stored as 1 or 0 rather than as Boolean.
        SetItem(Row, "FUsed", IIf(chkUsed.Checked, 1, 0))
        SetItem(Row, "FButtonDelimiter", IIf(chkButtonDelimiter.Checked, 1, 0))
        SetItem(Row, "FBatchProcessable", IIf(chkBatchProcessable.Checked, 1, 0))
        If FormIndex = 0 Then
            SetItem(Row, "FContextMenuText", Trim(txtContextMenuText.Text))
            SetItem(Row, "FContextMenuDelimiter", IIf(chkContextMenuDelimiter.Checked, 1, 0))
        End If
        ' The preview is updated only after the grid row is written, and on both add and edit, so
        ' the editor shows the values just saved.
        UpdatePreview(Name & Suffix)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shows the command in the editor's preview: text and visibility of the command, and its link
    ''' on the toolbar (and, for the list window, the context menu) while it has a text there.
    ''' </summary>
    Private Sub UpdatePreview(ByVal CommandName As String)
        ' The command is found by its suffixed name. If none exists, the preview is left as it is.
        Dim Command As C1.Win.C1Command.C1Command = pForm.C1Command(CommandName)
        If Command Is Nothing Then Exit Sub
        Command.Text = Trim(txtCommandText.Text)
        Command.Visible = chkUsed.Checked
        Dim Bar As C1.Win.C1Command.C1ToolBar = IIf(FormIndex = 0, pForm.C1ToolBar1, pForm.C1ToolBar2)
        ' The existing toolbar link, if any, is passed in. An empty button text removes it, and
        ' any other text creates or updates it.
        SetLink(Bar.CommandLinks, pForm.C1ToolBar(Bar, CommandName), Command, Trim(txtButtonText.Text), chkButtonDelimiter.Checked)
        ' The link is looked up again because SetLink may just have created or removed it. With no
        ' button text there is no link, so the tooltip is skipped.
        If pForm.C1ToolBar(Bar, CommandName) IsNot Nothing Then pForm.C1ToolBar(Bar, CommandName).ToolTipText = Trim(txtToolTipText.Text)
        If FormIndex = 0 Then
            SetLink(pForm.C1ContextMenu1.CommandLinks, pForm.C1ContextMenu(CommandName), Command, Trim(txtContextMenuText.Text), chkContextMenuDelimiter.Checked)
        End If
    End Sub

    ''' <summary>
    ''' Removes, creates or updates one link in Links. The text arrives already trimmed, so a blank
    ''' entry counts as empty and removes the link.
    ''' </summary>
    Private Sub SetLink(ByVal Links As C1.Win.C1Command.C1CommandLinks, ByVal Link As C1.Win.C1Command.C1CommandLink, ByVal Command As C1.Win.C1Command.C1Command, ByVal Text As String, ByVal Delimiter As Boolean)
        If Text = "" Then
            If Link IsNot Nothing Then Links.Remove(Link)
            Exit Sub
        End If
        If Link Is Nothing Then
            Link = New C1.Win.C1Command.C1CommandLink(Command)
            Links.Add(Link)
        End If
        Link.Text = Text
        Link.Delimiter = Delimiter
    End Sub

    ''' <summary>Sets a cell only when its value changes, so an unchanged row stays unmodified.</summary>
    Private Sub SetItem(ByVal Row As Integer, ByVal Field As String, ByVal Value As Object)
        ' Columns the grid does not have are skipped silently, so one field list serves both
        ' grids.
        If Grid.Cols.IndexOf(Field, True) < 0 Then Exit Sub
        ' Values are compared as text. For example, a stored 1 and a new 1 give "1" = "1", so the
        ' cell is not written.
        If ModReportData.CellText(Grid.Item(Row, Field)) <> CStr(Value) Then Grid.Item(Row, Field) = Value
    End Sub

End Class
