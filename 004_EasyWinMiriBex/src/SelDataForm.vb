Imports C1.Win.C1Command

''' <summary>
''' What the selection dialogs of bills (frmSelBill), bill lines (frmSelBillDetail) and custom data
''' (frmSelCustomData) share: the data name, the quick filter, the grid of rows to pick from, and
''' the commands to select (ReturnDt gets the picked rows; several with MultiSel), select all, show
''' also the rows the temporary filter hides (cmdMore), search, refresh, locate, grid settings and
''' close. The bill dialogs add opening and adding bills.
''' </summary>
Public Class SelDataForm
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Friend WithEvents C1CommandHolder1 As C1CommandHolder
    Friend WithEvents C1MainMenu1 As C1MainMenu
    Friend WithEvents C1ToolBar1 As C1ToolBar
    Friend WithEvents lblDataName As System.Windows.Forms.Label
    Friend WithEvents FastFilter1 As Easy.Win.EasyWhere.FastFilter
    Friend WithEvents Grid As EasyGrid
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents stbState As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents cmdFileMenu As C1CommandMenu
    Friend WithEvents cmdViewMenu As C1CommandMenu
    ''' <summary>
    ''' Commands are told apart by Name in C1CommandHolder1_CommandClick, so the name given to
    ''' NewCommand must match its Case there; a renamed command would do nothing.
    ''' </summary>
    Friend WithEvents cmdSelect As C1Command
    Friend WithEvents cmdSelAll As C1Command
    Friend WithEvents cmdMore As C1Command
    Friend WithEvents cmdNew As C1Command
    Friend WithEvents cmdOpenBill As C1Command
    Friend WithEvents cmdRelationBill As C1CommandMenu
    Friend WithEvents cmdClose As C1Command
    Friend WithEvents cmdSearch As C1Command
    Friend WithEvents cmdRefresh As C1Command
    Friend WithEvents cmdLocate As C1Command
    Friend WithEvents cmdGridSet As C1Command
    Friend WithEvents tlbSelect As C1CommandLink
    Friend WithEvents mniNew As C1CommandLink
    Friend WithEvents mniOpenBill As C1CommandLink

    ''' <summary>
    ''' Template of the bills opened by cmdNew and cmdOpenBill; it is also the locate dialog's query
    ''' ID when QueryID is empty.
    ''' </summary>
    Public TemplateID As String
    Public DetailID As Integer
    Public QueryID As String
    Public QueryType As Integer
    ''' <summary>
    ''' The query of the rows without the temporary filter and without Group By, Having and Order
    ''' By; WithSQLWhere tells whether it has a Where.
    ''' </summary>
    Public SourceString As String
    ''' <summary>
    ''' Appended as they stand after the Where part, so each must bring its own keyword and leading
    ''' space, e.g. " Group By FItemID"; Requery joins extra Having conditions to a non-blank
    ''' HavingString with " And ".
    ''' </summary>
    Public GroupByString As String
    Public HavingString As String
    Public OrderByString As String
    Public WithSQLWhere As Boolean
    ''' <summary>
    ''' Applied only while cmdMore is visible: cmdMore requeries without it and then hides itself,
    ''' and cmdSearch passes cmdMore.Visible on as WithTemp, so the temporary filters stay dropped.
    ''' </summary>
    Public tempAttachFilter As String
    Public tempHavingString As String
    ''' <summary>
    ''' With it SelectRows returns every selected row; without it the selection made by cmdSelAll is
    ''' ignored and only the current row is returned.
    ''' </summary>
    Public MultiSel As Boolean
    ''' <summary>
    ''' The rows picked, with a column per grid column; Nothing when the dialog was closed without
    ''' picking.
    ''' </summary>
    Public ReturnDt As DataTable

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Registering the command with C1CommandHolder1 is what routes its clicks to
    ''' C1CommandHolder1_CommandClick; a shortcut is set only when one is given.
    ''' </summary>
    Private Function NewCommand(ByVal Name As String, ByVal Text As String, Optional ByVal Shortcut As Shortcut = Shortcut.None) As C1Command
        Dim c As New C1Command
        c.Name = Name
        c.Text = Text
        If Shortcut <> Shortcut.None Then c.Shortcut = Shortcut
        C1CommandHolder1.Commands.Add(c)
        Return c
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.C1CommandHolder1 = New C1CommandHolder
        Me.C1MainMenu1 = New C1MainMenu
        Me.C1ToolBar1 = New C1ToolBar
        Me.lblDataName = New System.Windows.Forms.Label
        Me.FastFilter1 = New Easy.Win.EasyWhere.FastFilter
        Me.Grid = New EasyGrid
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.stbState = New System.Windows.Forms.ToolStripStatusLabel
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()

        Me.cmdSelect = NewCommand("cmdSelect", "选择(&S)")
        Me.cmdSelAll = NewCommand("cmdSelAll", "全选(&A)", Shortcut.CtrlA)
        Me.cmdMore = NewCommand("cmdMore", "显示全部(&M)")
        Me.cmdNew = NewCommand("cmdNew", "新增(&N)", Shortcut.CtrlN)
        Me.cmdOpenBill = NewCommand("cmdOpenBill", "打开单据(&O)", Shortcut.CtrlO)
        Me.cmdRelationBill = New C1CommandMenu
        Me.cmdRelationBill.Name = "cmdRelationBill"
        Me.cmdRelationBill.Text = "关联单据"
        Me.cmdRelationBill.Visible = False
        Me.C1CommandHolder1.Commands.Add(Me.cmdRelationBill)
        Me.cmdClose = NewCommand("cmdClose", "关闭(&C)")
        Me.cmdSearch = NewCommand("cmdSearch", "查询(&F)", Shortcut.F3)
        Me.cmdRefresh = NewCommand("cmdRefresh", "刷新(&R)", Shortcut.F5)
        Me.cmdLocate = NewCommand("cmdLocate", "定位(&L)...", Shortcut.CtrlF)
        Me.cmdGridSet = NewCommand("cmdGridSet", "表格设置(&G)...")

        Me.mniNew = New C1CommandLink(cmdNew)
        Me.mniNew.Delimiter = True
        Me.mniOpenBill = New C1CommandLink(cmdOpenBill)
        Me.cmdFileMenu = New C1CommandMenu
        Me.cmdFileMenu.Name = "cmdFileMenu"
        Me.cmdFileMenu.Text = "文件(&F)"
        Me.C1CommandHolder1.Commands.Add(Me.cmdFileMenu)
        Me.cmdFileMenu.CommandLinks.AddRange(New C1CommandLink() {New C1CommandLink(cmdSelect), New C1CommandLink(cmdSelAll), New C1CommandLink(cmdMore), Me.mniNew, Me.mniOpenBill, New C1CommandLink(cmdRelationBill), New C1CommandLink(cmdClose)})
        Me.cmdFileMenu.CommandLinks(6).Delimiter = True
        Me.cmdViewMenu = New C1CommandMenu
        Me.cmdViewMenu.Name = "cmdViewMenu"
        Me.cmdViewMenu.Text = "查看(&V)"
        Me.C1CommandHolder1.Commands.Add(Me.cmdViewMenu)
        Me.cmdViewMenu.CommandLinks.AddRange(New C1CommandLink() {New C1CommandLink(cmdSearch), New C1CommandLink(cmdRefresh), New C1CommandLink(cmdLocate), New C1CommandLink(cmdGridSet)})

        Me.C1MainMenu1.CommandHolder = Me.C1CommandHolder1
        Me.C1MainMenu1.CommandLinks.AddRange(New C1CommandLink() {New C1CommandLink(cmdFileMenu), New C1CommandLink(cmdViewMenu)})
        Me.C1MainMenu1.Dock = DockStyle.Top
        Me.C1MainMenu1.Name = "C1MainMenu1"
        Me.tlbSelect = New C1CommandLink(cmdSelect)
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        For Each l As C1CommandLink In New C1CommandLink() {Me.tlbSelect, New C1CommandLink(cmdSelAll), New C1CommandLink(cmdMore), New C1CommandLink(cmdSearch), New C1CommandLink(cmdRefresh), New C1CommandLink(cmdNew), New C1CommandLink(cmdOpenBill), New C1CommandLink(cmdClose)}
            l.ButtonLook = ButtonLookFlags.Text
            Me.C1ToolBar1.CommandLinks.Add(l)
        Next
        Me.C1ToolBar1.Dock = DockStyle.Top
        Me.C1ToolBar1.Movable = False
        Me.C1ToolBar1.Name = "C1ToolBar1"
        Me.C1CommandHolder1.Owner = Me

        Me.lblDataName.Dock = DockStyle.Top
        Me.lblDataName.Height = 26
        Me.lblDataName.Font = New Font(SystemFonts.DefaultFont.FontFamily, 11.0!, FontStyle.Bold)
        Me.lblDataName.TextAlign = ContentAlignment.MiddleCenter
        Me.lblDataName.Name = "lblDataName"
        Me.FastFilter1.Dock = DockStyle.Top
        Me.FastFilter1.Name = "FastFilter1"
        Me.Grid.Dock = DockStyle.Fill
        Me.Grid.Name = "Grid"
        Me.Grid.AllowEditing = False
        Me.Grid.TabIndex = 0
        Me.stbState.Name = "stbState"
        Me.stbState.Spring = True
        Me.stbState.TextAlign = ContentAlignment.MiddleLeft
        Me.StatusStrip1.Items.Add(Me.stbState)
        Me.StatusStrip1.Name = "StatusStrip1"

        Me.AutoScaleMode = AutoScaleMode.None
        Me.ClientSize = New Size(720, 460)
        Me.Controls.Add(Me.Grid)
        Me.Controls.Add(Me.FastFilter1)
        Me.Controls.Add(Me.lblDataName)
        Me.Controls.Add(Me.C1ToolBar1)
        Me.Controls.Add(Me.C1MainMenu1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.C1MainMenu1
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterScreen
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

#Region "由派生对话框决定"
    ''' <summary>
    ''' The key the grid's settings and the dialog's size are kept under.
    ''' </summary>
    Protected Overridable ReadOnly Property SettingKey() As String
        Get
            ' E.g. QueryType 2 and QueryID "Q7" give "MiriBex-2-Q7-SelDataList"; FormClosing
            ' stores the size under this key and the window state under it plus "WindowState".
            Return "MiriBex-" & QueryType & "-" & QueryID & "-SelDataList"
        End Get
    End Property

    ''' <summary>
    ''' Asks for conditions when the dialog has no quick filter; False keeps the rows shown.
    ''' </summary>
    Protected Overridable Function GetConditions(ByRef Where As String, ByRef Having As String) As Boolean
        ' The base gives False, so with the quick filter hidden cmdSearch does nothing unless a
        ' derived dialog overrides this and fills Where and Having.
        Return False
    End Function
#End Region

    Private Sub SelDataForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The skin is applied before its command look is copied to the holder; without a skin both
        ' keep their defaults.
        If EasyUser.Skin IsNot Nothing Then
            EasyUser.SetSkin(Me)
            C1CommandHolder1.LookAndFeel = EasyUser.Skin.CommandLookAndFeel
        End If
        ' FastFilter1.Visible decides what follows: cmdSearch falls back to GetConditions, and
        ' CurrentWhere and CurrentHaving return empty strings.
        If FastFilter1.Parameters Is Nothing Then FastFilter1.Visible = False
        EasyUser.LoadGridSettingMenu(cmdGridSet, Grid, SettingKey)
        Grid.Focus()
    End Sub

    Private Sub SelDataForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The size is kept only in the Normal state, so closing while maximised keeps the last
        ' normal size; a minimised close is stored as Normal.
        If Me.WindowState = FormWindowState.Normal Then EasyUser.SaveLocalValue(SettingKey, Me.Width & "," & Me.Height)
        EasyUser.SaveLocalValue(SettingKey & "WindowState", CInt(IIf(Me.WindowState = FormWindowState.Minimized, FormWindowState.Normal, Me.WindowState)))
    End Sub

    Private Sub Grid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid.DoubleClick
        If Grid.Row >= 0 Then SelectRows()
    End Sub

    Private Sub Grid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Grid.KeyDown
        If e.KeyCode = Keys.Enter AndAlso Grid.Row >= 0 Then
            ' Marking the key handled keeps the grid from acting on Enter itself; Escape closes
            ' without setting ReturnDt or an OK result.
            e.Handled = True
            SelectRows()
        ElseIf e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' The picked rows (the selected ones with MultiSel, else the current one) go to ReturnDt and
    ''' the dialog closes.
    ''' </summary>
    Private Sub SelectRows()
        ' One Object column per grid column in the same order, so dr(c) below lines up with grid
        ' column c.
        Dim dt As New DataTable
        Dim c As Integer
        For c = 0 To Grid.Cols.Count - 1
            Dim Name As String = Grid.Cols(c).FieldName
            ' Blank or repeated field names become "Column" plus the index: a second FQty at
            ' column 5 becomes "Column5".
            If Name = "" OrElse dt.Columns.Contains(Name) Then Name = "Column" & c
            dt.Columns.Add(Name, GetType(Object))
        Next
        For r As Integer = 0 To Grid.Rows.Count - 1
            ' With MultiSel every selected row is taken, and the current row only when no row is
            ' selected; e.g. rows 2 and 4 selected with current row 7 gives rows 2 and 4.
            If (MultiSel AndAlso Grid.Rows(r).Selected) OrElse r = Grid.Row AndAlso (Not MultiSel OrElse NoneSelected()) Then
                Dim dr As DataRow = dt.NewRow
                For c = 0 To Grid.Cols.Count - 1
                    Dim v As Object = Grid.Item(r, c, EasyGrid.BufferNameEnum.PrimaryBuffer, True)
                    dr(c) = IIf(v Is Nothing, DBNull.Value, v)
                Next
                dt.Rows.Add(dr)
            End If
        Next
        ' Nothing picked: the dialog stays open and ReturnDt keeps its value.
        If dt.Rows.Count = 0 Then Exit Sub
        ReturnDt = dt
        ' DialogResult is set before Close so the caller's ShowDialog reports OK.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Function NoneSelected() As Boolean
        For r As Integer = 0 To Grid.Rows.Count - 1
            If Grid.Rows(r).Selected Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Reads the rows again: the dialog's query with the conditions given, the temporary filter
    ''' unless all rows are asked for, then Group By, Having and Order By.
    ''' </summary>
    Friend Sub Requery(ByVal Where As String, ByVal Having As String, ByVal WithTemp As Boolean)
        ' E.g. WithSQLWhere False, Where "A=1", tempAttachFilter "B=2" and WithTemp True give
        ' SourceString & " Where (A=1) And (B=2)", followed by GroupByString, HavingString, the
        ' Having conditions and OrderByString.
        Dim Sql As String = SourceString
        Dim HasWhere As Boolean = WithSQLWhere
        If Trim(Where & "") <> "" Then
            Sql &= IIf(HasWhere, " And ", " Where ") & "(" & Where & ")"
            HasWhere = True
        End If
        If WithTemp AndAlso tempAttachFilter <> "" Then Sql &= IIf(HasWhere, " And ", " Where ") & "(" & tempAttachFilter & ")"
        Sql &= GroupByString & HavingString
        ' A Having condition opens its own " Having " only when HavingString is blank; otherwise
        ' it is joined with " And ".
        Dim HasHaving As Boolean = Trim(HavingString & "") <> ""
        If Trim(Having & "") <> "" Then
            Sql &= IIf(HasHaving, " And ", " Having ") & "(" & Having & ")"
            HasHaving = True
        End If
        If WithTemp AndAlso tempHavingString <> "" Then Sql &= IIf(HasHaving, " And ", " Having ") & "(" & tempHavingString & ")"
        Sql &= OrderByString
        ' cmdRefresh and cmdNew refresh only once this SourceString is set, i.e. after the first
        ' Requery.
        Grid.SourceString = Sql
        Grid.Connection = CnnAccount
        Grid.Retrieve()
        stbState.Text = EasyUser.GetLanguageText("Bill.frmBillBaseList.StringFolder.String3", "返回") & Grid.Rows.Count & EasyUser.GetLanguageText("Bill.frmBillBaseList.StringFolder.String4", "条记录")
    End Sub

    Private Sub C1CommandHolder1_CommandClick(ByVal sender As Object, ByVal e As C1.Win.C1Command.CommandClickEventArgs) Handles C1CommandHolder1.CommandClick
        If TypeOf e.Command Is C1CommandMenu Then Exit Sub
        Select Case e.Command.Name
            Case "cmdSelect"
                SelectRows()
            Case "cmdSelAll"
                For r As Integer = 0 To Grid.Rows.Count - 1
                    Grid.Rows(r).Selected = True
                Next
            Case "cmdMore"
                ' Arguments run left to right, so CurrentWhere calls GetValues before
                ' CurrentHaving reads EasyWhere.HavingString; the quick-filter conditions stay and
                ' only the temporary filters go.
                Requery(CurrentWhere(), CurrentHaving(), False)
                cmdMore.Visible = False
            Case "cmdSearch"
                Dim Where As String = "", Having As String = ""
                If FastFilter1.Visible Then
                    FastFilter1.GetValues()
                    Requery(EasyWhere.WhereString, EasyWhere.HavingString, cmdMore.Visible)
                ElseIf GetConditions(Where, Having) Then
                    Requery(Where, Having, cmdMore.Visible)
                End If
            Case "cmdRefresh"
                If Grid.SourceString <> "" Then Grid.RefreshData()
            Case "cmdLocate"
                Dim f As New frmPointFind
                f.QueryType = QueryType
                f.QueryID = IIf(QueryID <> "", QueryID, TemplateID)
                f.DetailID = DetailID
                f.Grid = Grid
                f.ShowDialog()
                f.Dispose()
            Case "cmdGridSet"
                EasyUser.GridSet(Grid, SettingKey, True, True, True, True)
            Case "cmdNew"
                ' Shown modally, so the refresh that follows runs after the bill window closes.
                ModFunctionLibs.ShowBill(TemplateID, FormShowConstants.vbModal, OperateModeEnum.Add)
                If Grid.SourceString <> "" Then Grid.RefreshData()
            Case "cmdOpenBill"
                ' FBillID of the current row; 0 when there is none, so nothing opens.
                Dim ID As Integer = CurrentBillID("FBillID")
                If ID > 0 Then ModFunctionLibs.ShowBill(TemplateID, FormShowConstants.vbModal, OperateModeEnum.Brow, ID)
            Case "cmdClose"
                Me.Close()
            Case Else
                ' A related bill: Category "Bill:" and the template, UserData the field holding
                ' its ID.
                If Strings.Left(e.Command.Category & "", 5) = "Bill:" Then
                    ' E.g. Category "Bill:T5" opens template "T5" at the ID held in the column
                    ' named by UserData.
                    Dim ID As Integer = CurrentBillID(e.Command.UserData & "")
                    If ID > 0 Then ModFunctionLibs.ShowBill(Mid(e.Command.Category, 6), FormShowConstants.vbModal, OperateModeEnum.Brow, ID)
                End If
        End Select
    End Sub

    Private Function CurrentBillID(ByVal FieldName As String) As Integer
        ' 0 when there is no current row, no field name or no such column; Val takes the leading
        ' number, so "12a" gives 12 and "abc" gives 0, and callers open only IDs above 0.
        If Grid.Row < 0 OrElse FieldName = "" OrElse Grid.Cols.IndexOf(FieldName, False) < 0 Then Return 0
        Return CInt(Val(Grid.Item(Grid.Row, FieldName) & ""))
    End Function

    Private Function CurrentWhere() As String
        If Not FastFilter1.Visible Then Return ""
        FastFilter1.GetValues()
        Return EasyWhere.WhereString
    End Function

    Private Function CurrentHaving() As String
        If Not FastFilter1.Visible Then Return ""
        Return EasyWhere.HavingString
    End Function

End Class
