' Dialog that shows report groups and reports in a tree and either opens the chosen report or
' returns it to the caller. Load builds the root from the optional GroupCode and adds an empty
' placeholder child; expanding a node replaces that placeholder with subgroups and visible reports
' read from the database. Group nodes carry their FID as Tag, and report nodes carry "R|" plus the
' report ID, which the open action reads. The UserEvent hook re-applies language and skin while
' the dialog is open.
Imports Easy.Win.EasyPrint
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyBase
Imports Easy.Win.FC
Imports Easy.Win.EasyWhere
Imports Easy.Win.MiriBex
Imports Easy.Win.DB
Imports C1.Win.C1Command
Imports C1.Win.C1Chart
Imports Easy.Win.Input
Imports Easy.Win.EasyGrid


#Region "报表列表"
Partial Friend Class frmReportList

    Public Sub New()
        MyBase.New()

        'Windows 窗体设计器要求此项调用。
        InitializeComponent()

    End Sub

#Region "自定义变量"
    ''' <summary>
    ''' When empty or not found, the root shows only the form title and has no Tag.
    ''' </summary>
    Friend GroupCode As String
    ''' <summary>
    ''' When True, opening a report closes the dialog with OK instead of showing the report.
    ''' </summary>
    Friend ReturnReportID As Boolean
    ''' <summary>
    ''' Declared WithEvents so the LanguageChanged and SkinChanged handlers fire; it is set in Load
    ''' and cleared on close.
    ''' </summary>
    Private WithEvents UserEvent As Easy.Win.EasyUser.EventHandler
#End Region

    Private Sub frmReportList_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Clearing the WithEvents field detaches this form's handlers from the shared event
        ' source.
        Me.UserEvent = Nothing
    End Sub

    Private Sub frmReportList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        EasyUser.SetFormLanguage("Report.frmReportList", Me)
        Dim nodReport As TreeNode
        If GroupCode = "" Then
            nodReport = Me.TreeView1.Nodes.Add(Me.Text)
        Else

            Dim rowTree As DataRow
            Dim FSql As String
            If EasyUser.IsDefaultLanguage = True Then
                ' Single quotes in GroupCode are doubled so that the value stays inside the SQL
                ' string literal.
                FSql = "Select FID,FName from t_menu_tvw_group Where FClass='Report' And FCode='" & Replace(Me.GroupCode, "'", "''") & "'"
            Else
                ' For a non-default language, the translated text from t_LanguageData is used,
                ' falling back to FName when no translation row exists.
                FSql = "Select a.FID,IsNull(l.FText,a.FName) as FName from t_menu_tvw_group a left outer join t_LanguageData l on l.FKey='t_menu_tvw_group.Report.'+cast(a.FID as varchar(10)) And l.FClass=1 And l.FLanguageName='" & Replace(EasyUser.Language, "'", "''") & "' Where a.FClass='Report' And a.FCode='" & Replace(Me.GroupCode, "'", "''") & "'"
            End If
            rowTree = cnnMain.GetSingleRow(FSql)
            If Not rowTree Is Nothing Then
                nodReport = TreeView1.Nodes.Add(Me.Text & "－" & rowTree("FName"))
                nodReport.Tag = rowTree("FID")
                ' Keeps the group name so LanguageChanged can rebuild the root caption after the
                ' title is re-translated.
                TreeView1.Tag = rowTree("FName")
            Else
                nodReport = Me.TreeView1.Nodes.Add(Me.Text)
            End If
        End If

        nodReport.ImageIndex = 0
        nodReport.SelectedImageIndex = 0
        ' The empty child makes the node expandable; AfterExpand later replaces it with the real
        ' children.
        nodReport.Nodes.Add("")
        ' Expanding here fires AfterExpand, which loads the first level immediately.
        nodReport.Expand()
        Me.UserEvent = EasyUser.EventHandler
    End Sub
    Private Sub TreeView1_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterExpand
        ' An empty first child marks a node that has not been loaded yet; once loaded, the first
        ' child has real text, so later expands do nothing.
        If e.Node.FirstNode.Text <> "" Then Exit Sub
        e.Node.Nodes.Remove(e.Node.FirstNode)
        ' Image 0 marks a closed group, 1 an expanded group and 2 a report.
        e.Node.ImageIndex = 1
        e.Node.SelectedImageIndex = 1
        Dim nod As TreeNode
        Dim rowTree As DataRow
        Dim DTTree As DataTable
        Dim FSql As String
        If EasyUser.IsDefaultLanguage = True Then

            FSql = "Select FID,FCode,FName from t_menu_tvw_group Where FClass='Report' And FParentID=" & Val(e.Node.Tag) & " Order by FCode"
        Else
            FSql = "Select a.FID,IsNull(l.FText,a.FName) as FName from t_menu_tvw_group a left outer join t_LanguageData l on l.FKey='t_menu_tvw_group.Report.'+cast(a.FID as varchar(10)) And l.FClass=1 And l.FLanguageName='" & Replace(EasyUser.Language, "'", "''") & "' Where a.FClass='Report' And a.FParentID=" & Val(e.Node.Tag) & " Order by a.FCode"
        End If
        DTTree = cnnMain.GetDataTable(FSql)
        ' Subgroups come first, ordered by FCode, and each gets its own placeholder so that it
        ' also loads on demand.
        For Each rowTree In DTTree.Rows
            nod = e.Node.Nodes.Add(rowTree("FName"))
            nod.Tag = rowTree("FID")
            nod.ImageIndex = 0
            nod.SelectedImageIndex = 0
            nod.Nodes.Add("")
        Next

        If EasyUser.IsDefaultLanguage = True Then
            ' Only reports with FVisible=1 are listed, ordered by FIndex and placed after the
            ' subgroups.
            FSql = "Select FReportID,FReportName from t_r_main Where FParentID=" & Val(e.Node.Tag) & " And FVisible=1 Order by FIndex"
        Else
            FSql = "Select a.FReportID,IsNull(l.FText,a.FReportName) as FReportName from t_r_main a left outer join t_LanguageData l on l.FKey='t_r_main.'+a.FReportID And l.FClass=1 And l.FLanguageName='" & Replace(EasyUser.Language, "'", "''") & "' Where a.FParentID=" & Val(e.Node.Tag) & " And a.FVisible=1 Order by a.FIndex"
        End If
        DTTree = cnnMain.GetDataTable(FSql)
        For Each rowTree In DTTree.Rows
            nod = e.Node.Nodes.Add(rowTree("FReportName"))
            nod.ImageIndex = 2
            nod.SelectedImageIndex = 2
            ' The "R|" prefix separates report nodes from group nodes, whose Tag is a bare FID.
            nod.Tag = "R|" & rowTree("FReportID")
        Next
        DTTree.Dispose()
        DTTree = Nothing
    End Sub

    Private Sub TreeView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.DoubleClick
        btnOpen_Click(btnOpen, e)
    End Sub
    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        ' Only report nodes are acted on; double-clicking or opening a group node does nothing.
        If GetSubString(CStr(TreeView1.SelectedNode.Tag), "|", 1) = "R" Then
            If Me.ReturnReportID = False Then
                ' When ModMain.MdiParent is set, the list closes before the report opens;
                ' otherwise it stays open.
                If Not ModMain.MdiParent Is Nothing Then Me.Close()
                ShowReport(GetSubString(CStr(TreeView1.SelectedNode.Tag), "|", 2), FormShowConstants.vbModeless, RetrieveAfterOpenEnum.None, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, System.Windows.Forms.FormBorderStyle.Sizable, True, True, True)
            Else
                ' The caller sees OK and reads the selected node itself; no report is shown.
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        End If
    End Sub

    Private Sub TreeView1_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterCollapse
        e.Node.ImageIndex = 0
        e.Node.SelectedImageIndex = 0
    End Sub
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
    Private Sub UserEvent_LanguageChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.LanguageChangedEventArgs) Handles UserEvent.LanguageChanged
        EasyUser.SetFormLanguage("Report.frmReportList", Me)
        ' An empty Tag means no group row was found, so the root shows the title alone, matching
        ' what Load did.
        If TreeView1.Tag = "" Then
            TreeView1.Nodes(0).Text = Me.Text
        Else
            TreeView1.Nodes(0).Text = Me.Text & "－" & TreeView1.Tag
        End If
    End Sub
    Private Sub UserEvent_SkinChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.SkinChangedEventArgs) Handles UserEvent.SkinChanged
        EasyUser.SetSkin(Me)
    End Sub
End Class
#End Region
