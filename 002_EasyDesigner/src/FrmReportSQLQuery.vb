''' <summary>
''' The SQL query window: an MDI container whose query windows (frmSQLQueryFrame) hold a SQL text
''' and, below it, its result. The statements run on the database of the chosen system (cmbSystem:
''' 0 this system, else a source of t_DBSource) and account (cmbDataBase). A query returning rows
''' fills the result grid; other statements report the rows they changed. ViewData of the bill
''' designer opens it with ExeSQL.
''' </summary>
Public Class FrmReportSQLQuery
    Inherits System.Windows.Forms.Form

    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents C1ToolBar1 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents C1CommandDock1 As C1.Win.C1Command.C1CommandDock
    Friend WithEvents cmdNew As C1.Win.C1Command.C1Command
    Friend WithEvents cmdOpenFile As C1.Win.C1Command.C1Command
    Friend WithEvents cmdSave As C1.Win.C1Command.C1Command
    Friend WithEvents cmdSaveAs As C1.Win.C1Command.C1Command
    Friend WithEvents cmdSelAll As C1.Win.C1Command.C1Command
    Friend WithEvents cmdExecute As C1.Win.C1Command.C1Command
    Friend WithEvents cmdExportResult As C1.Win.C1Command.C1Command
    Friend WithEvents cmdClear As C1.Win.C1Command.C1Command
    Friend WithEvents cmdHideResultWindow As C1.Win.C1Command.C1Command
    Friend WithEvents cmbSystem As System.Windows.Forms.ComboBox
    Friend WithEvents cmbDataBase As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' QueryCount only ever grows. Numbers are not reused after a window closes, so each window's
    ''' title prefix stays distinct.
    ''' </summary>
    Private QueryCount As Integer

    Public Sub New()
        ' The form must be an MDI container before NewQuery sets MdiParent on any child.
        Me.IsMdiContainer = True
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.C1CommandHolder1.Owner = Me
        Me.cmdNew = ModReportData.NewCommand(C1CommandHolder1, "cmdNew", "新建(&N)", Nothing)
        Me.cmdOpenFile = ModReportData.NewCommand(C1CommandHolder1, "cmdOpenFile", "打开(&O)...", Nothing)
        Me.cmdSave = ModReportData.NewCommand(C1CommandHolder1, "cmdSave", "保存(&S)", Nothing)
        Me.cmdSaveAs = ModReportData.NewCommand(C1CommandHolder1, "cmdSaveAs", "另存为(&A)...", Nothing)
        Me.cmdSelAll = ModReportData.NewCommand(C1CommandHolder1, "cmdSelAll", "全选(&L)", Nothing)
        Me.cmdExecute = ModReportData.NewCommand(C1CommandHolder1, "cmdExecute", "执行(&E)", Nothing)
        ' F5 runs the active window's statements through cmdExecute_Click.
        Me.cmdExecute.Shortcut = System.Windows.Forms.Shortcut.F5
        Me.cmdExportResult = ModReportData.NewCommand(C1CommandHolder1, "cmdExportResult", "导出结果(&X)...", Nothing)
        Me.cmdClear = ModReportData.NewCommand(C1CommandHolder1, "cmdClear", "清除(&C)", Nothing)
        Me.cmdHideResultWindow = ModReportData.NewCommand(C1CommandHolder1, "cmdHideResultWindow", "隐藏结果窗口(&R)", Nothing)
        ' Every command except cmdNew starts disabled here.
        For Each Command As C1.Win.C1Command.C1Command In New C1.Win.C1Command.C1Command() {cmdOpenFile, cmdSave, cmdSaveAs, cmdSelAll, cmdExecute, cmdExportResult, cmdClear, cmdHideResultWindow}
            Command.Enabled = False
        Next
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.ButtonLookHorz = C1.Win.C1Command.ButtonLookFlags.Text
        Me.C1ToolBar1.CommandLinks.AddRange(ModReportData.Links(cmdNew, cmdOpenFile, cmdSave, cmdSaveAs, cmdSelAll, cmdExecute, cmdExportResult, cmdClear, cmdHideResultWindow))
        Me.C1CommandDock1 = New C1.Win.C1Command.C1CommandDock
        Me.C1CommandDock1.Controls.Add(Me.C1ToolBar1)

        Dim Bar As New System.Windows.Forms.Panel
        Bar.Dock = System.Windows.Forms.DockStyle.Top
        Bar.Height = 30
        Dim Left As Integer = 0
        Me.cmbSystem = New System.Windows.Forms.ComboBox
        Me.cmbSystem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDataBase = New System.Windows.Forms.ComboBox
        Me.cmbDataBase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        ' Each label and combo pair is placed 250 pixels to the right of the previous one. The
        ' label sits at Left+6 and the combo at Left+60.
        For Each Pair As Object() In New Object()() {New Object() {"系统：", Me.cmbSystem}, New Object() {"数据库：", Me.cmbDataBase}}
            Dim Label As New System.Windows.Forms.Label
            Label.Text = Pair(0)
            Label.AutoSize = True
            Label.Location = New System.Drawing.Point(Left + 6, 8)
            Dim Combo As System.Windows.Forms.ComboBox = Pair(1)
            Combo.Location = New System.Drawing.Point(Left + 60, 4)
            Combo.Width = 180
            Bar.Controls.Add(Label)
            Bar.Controls.Add(Combo)
            Left += 250
        Next

        Me.Controls.Add(Bar)
        Me.Controls.Add(Me.C1CommandDock1)
        Me.ClientSize = New System.Drawing.Size(900, 600)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SQL查询分析器"
    End Sub

    Private Sub FrmReportSQLQuery_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Systems As DataTable = Cnn.GetDataTable("Select FSystemID,FSystemName from t_DBSource Order by FSystemID")
        ' A row with FSystemID 0 is inserted at position 0, so the first entry always stands for
        ' this system. SelectedIndex 0 then picks it.
        Dim Own As DataRow = Systems.NewRow
        Own("FSystemID") = 0
        Own("FSystemName") = "本系统"
        Systems.Rows.InsertAt(Own, 0)
        ' DisplayMember and ValueMember are set before DataSource, so the combo binds to these
        ' columns at once. Execute reads FSystemID back through SelectedValue.
        Me.cmbSystem.DisplayMember = "FSystemName"
        Me.cmbSystem.ValueMember = "FSystemID"
        Me.cmbSystem.DataSource = Systems
        Me.cmbSystem.SelectedIndex = 0
        ' The database list holds only the current account's database name.
        Me.cmbDataBase.Items.Add(EasyUser.AccountDBName)
        Me.cmbDataBase.SelectedIndex = 0
        NewQuery()
    End Sub

    ''' <summary>A new, empty query window.</summary>
    Private Function NewQuery() As frmSQLQueryFrame
        QueryCount += 1
        Dim Frame As New frmSQLQueryFrame
        ' Tag keeps the numbered prefix so titles can be rebuilt after open or save. For example,
        ' QueryCount 3 gives "查询3－" followed by "无标题" until a file name replaces it.
        Frame.Tag = "查询" & QueryCount & "－"
        Frame.Text = Frame.Tag & "无标题"
        Frame.MdiParent = Me
        Frame.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Frame.Show()
        Return Frame
    End Function

    Private ReadOnly Property ActiveQuery() As frmSQLQueryFrame
        Get
            ' This returns Nothing when no child is active or the active child is not a query
            ' window. Every command handler checks for that.
            Return TryCast(Me.ActiveMdiChild, frmSQLQueryFrame)
        End Get
    End Property

    ''' <summary>Shows the SQL text in a query window and runs it.</summary>
    Friend Sub ExeSQL(ByVal strSQL As String)
        Dim Frame As frmSQLQueryFrame = ActiveQuery
        ' ExeSQL reuses the active window and overwrites its text. A new window is opened only
        ' when none is active.
        If Frame Is Nothing Then Frame = NewQuery()
        Frame.txtSQL.Text = strSQL
        Execute(Frame)
    End Sub

    ''' <summary>
    ''' Runs the selected text of the window, or all of it, on the chosen database. The connection
    ''' of another system is made for the run and closed afterwards.
    ''' </summary>
    Private Sub Execute(ByVal Frame As frmSQLQueryFrame)
        ' If any text is selected, only the selection runs; otherwise the whole text runs.
        Dim SQL As String = IIf(Frame.txtSQL.SelectionLength > 0, Frame.txtSQL.SelectedText, Frame.txtSQL.Text)
        ' Blank or whitespace-only input returns before the result panel or cursor changes.
        If Trim(SQL) = "" Then Exit Sub
        ' The bound FSystemID is read as text and converted with Val, so 0 means this system.
        ' ModReportData.SystemConnection supplies the connection for that ID.
        Dim SystemID As Integer = CInt(Val(ModReportData.CellText(Me.cmbSystem.SelectedValue)))
        Dim RunCnn As Easy.Win.EasyDBConnection = ModReportData.SystemConnection(SystemID)
        Frame.PanelResult.Visible = True
        Frame.txtMessage.Text = ""
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Try
            ' Line breaks become spaces, leading spaces are trimmed, and the first six characters
            ' are compared lower-cased. For example, "  SELECT * from t" goes to the grid branch.
            ' A statement starting with a tab, a comment or WITH goes to the other branch.
            If LCase(Microsoft.VisualBasic.Left(LTrim(Replace(SQL, vbCrLf, " ")), 6)) = "select" Then
                Dim Result As DataTable = RunCnn.GetDataTable(SQL)
                Frame.Grid.Fill(Result, True)
                Frame.Grid.BringToFront()
                Frame.StatusBar1.Text = "共 " & Result.Rows.Count & " 行"
            Else
                Dim Count As Integer = RunCnn.Execute(SQL)
                ' The grid is emptied so an earlier result is not shown beside the affected-row
                ' count.
                Frame.Grid.Fill(New DataTable, True)
                Frame.txtMessage.Text = "(" & Count & " 行受影响)"
                Frame.txtMessage.BringToFront()
                Frame.StatusBar1.Text = "执行完成"
            End If
        Catch ex As Exception
            ' Errors are shown in the window and not rethrown. The Finally block still restores
            ' the cursor and releases the connection.
            Frame.txtMessage.Text = ex.Message
            Frame.txtMessage.BringToFront()
            Frame.StatusBar1.Text = "执行出错"
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
            ' A connection made for another system is disposed after every run. The shared
            ' ModMain.Cnn is kept open.
            If RunCnn IsNot ModMain.Cnn Then RunCnn.Dispose()
        End Try
        ' After any run, including a failed one, the result panel is visible. The toggle command
        ' is set to match so its next click hides the panel.
        Me.cmdHideResultWindow.Pressed = True
        Me.cmdHideResultWindow.Text = "隐藏结果窗口(&R)"
    End Sub

    Private Sub cmdNew_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdNew.Click
        NewQuery()
    End Sub

    Private Sub cmdOpenFile_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdOpenFile.Click
        Dim ofd As New System.Windows.Forms.OpenFileDialog
        ofd.Filter = "SQL文件(*.sql)|*.sql|所有文件(*.*)|*.*"
        If ofd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim Frame As frmSQLQueryFrame = ActiveQuery
            ' The active window is reused only when its text is empty; otherwise the file opens in
            ' a new window.
            If Frame Is Nothing OrElse Frame.txtSQL.Text <> "" Then Frame = NewQuery()
            ' Open and save both use Encoding.Default, so a file read here is written back in the
            ' same code page.
            Frame.txtSQL.Text = IO.File.ReadAllText(ofd.FileName, System.Text.Encoding.Default)
            Frame.FileName = ofd.FileName
            Frame.Text = Frame.Tag & ofd.FileName
        End If
        ofd.Dispose()
    End Sub

    Private Sub SaveQuery(ByVal Frame As frmSQLQueryFrame, ByVal AskName As Boolean)
        If Frame Is Nothing Then Exit Sub
        ' A name is asked for on Save As or when the window has no file yet. Cancelling returns
        ' before anything is written, leaving FileName and the title unchanged.
        If AskName OrElse Frame.FileName = "" Then
            Dim sfd As New System.Windows.Forms.SaveFileDialog
            sfd.Filter = "SQL文件(*.sql)|*.sql|所有文件(*.*)|*.*"
            sfd.FileName = Frame.FileName
            If sfd.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
            Frame.FileName = sfd.FileName
            sfd.Dispose()
        End If
        ' An existing file is overwritten without asking.
        IO.File.WriteAllText(Frame.FileName, Frame.txtSQL.Text, System.Text.Encoding.Default)
        Frame.Text = Frame.Tag & Frame.FileName
    End Sub

    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSave.Click
        SaveQuery(ActiveQuery, False)
    End Sub

    Private Sub cmdSaveAs_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSaveAs.Click
        SaveQuery(ActiveQuery, True)
    End Sub

    Private Sub cmdSelAll_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSelAll.Click
        If ActiveQuery IsNot Nothing Then ActiveQuery.txtSQL.SelectAll()
    End Sub

    Private Sub cmdExecute_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdExecute.Click
        If ActiveQuery IsNot Nothing Then Execute(ActiveQuery)
    End Sub

    Private Sub cmdExportResult_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdExportResult.Click
        If ActiveQuery Is Nothing OrElse ActiveQuery.Grid.Rows.Count = 0 Then Exit Sub
        ModMain.EasyPrint.ExportData("查询结果", "", ActiveQuery.Grid)
    End Sub

    Private Sub cmdClear_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdClear.Click
        If ActiveQuery Is Nothing Then Exit Sub
        ' Clear keeps FileName, so a later Save writes the now empty text to the same file.
        ActiveQuery.txtSQL.Text = ""
        ActiveQuery.txtMessage.Text = ""
        ActiveQuery.Grid.Fill(New DataTable, True)
    End Sub

    Private Sub cmdHideResultWindow_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdHideResultWindow.Click
        If ActiveQuery Is Nothing Then Exit Sub
        ' Visibility is kept per window. The command's pressed state and caption follow whichever
        ' window was active at the last toggle or run.
        ActiveQuery.PanelResult.Visible = Not ActiveQuery.PanelResult.Visible
        Me.cmdHideResultWindow.Pressed = ActiveQuery.PanelResult.Visible
        Me.cmdHideResultWindow.Text = IIf(ActiveQuery.PanelResult.Visible, "隐藏结果窗口(&R)", "显示结果窗口(&R)")
    End Sub

End Class
