' Runs the main designer window's create, edit-description and grid double-click actions. The
' choice of action rests on the first character of the selected tree node's Tag, a letter naming
' the kind of design object, and for most kinds the rest of the Tag is read as a parent id.
' Creating opens a modal dialog for that kind and refreshes the grid only when the dialog returns
' OK. Editing a description takes its keys from the grid's current row and looks for an open MDI
' designer already showing the same object. If there is none, it takes and later releases a record
' lock itself; if there is one, it goes by that designer's lock state instead. Double-clicking the
' grid goes through the open-button handler.
Imports Easy.Win
Imports Easy.Win.EasyUser
Imports Easy.Win.DB
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyPrint
Imports C1.Win.C1Command
Imports C1.C1Excel
Imports Microsoft.VisualBasic
Imports System.Drawing.Printing


Partial Public Class frmRoot
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so it can handle its own Click, and Grid_DoubleClick passes it as the
    ''' sender when it forwards to btnOpen_Click.
    ''' </summary>
    Friend WithEvents btnOpen As System.Windows.Forms.Button


#Region "菜单新建单击"
    ''' <summary>
    ''' The Tag holds a kind letter followed by an id, so a Tag of "B12" selects the "B" branch and
    ''' Val(Mid("B12", 2)) gives a ParentID of 12. A Tag with nothing after the letter gives Val("")
    ''' = 0, and a letter with no matching Case does nothing. Each branch disposes its dialog
    ''' itself, because a form shown with ShowDialog is hidden, not disposed, when it closes.
    ''' </summary>
    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        Select Case Microsoft.VisualBasic.Left(TreeView1.SelectedNode.Tag, 1)
            Case "B"                  '基本分类
                Dim frm As New FrmBasicClassEdit
                frm.ParentID = Val(Microsoft.VisualBasic.Mid(TreeView1.SelectedNode.Tag, 2))
                ' An item class id of 0 goes with Add mode, since no existing class is being
                ' edited.
                frm.ItemClassID = 0
                frm.EditMode = Easy.Win.EasyUser.DBKeyAddOrEdit.Add
                ' Only an OK result reloads the grid; a cancelled dialog leaves the grid as it
                ' was.
                If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Me.Grid.RefreshData()
                End If
                frm.Dispose()
                frm = Nothing
            Case "A"              '助记分类
                Dim frm As New FrmAssistantClassEdit
                frm.ParentID = Val(Microsoft.VisualBasic.Mid(TreeView1.SelectedNode.Tag, 2))
                frm.EditMode = Easy.Win.EasyUser.DBKeyAddOrEdit.Add
                If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Me.Grid.RefreshData()
                End If
                frm.Dispose()
                frm = Nothing
            ' The template dialog takes only the parent id; no edit mode is set for it.
            Case "T" '票据模板
                Dim frm As New frmBillTemplateNew
                frm.ParentID = Val(Microsoft.VisualBasic.Mid(TreeView1.SelectedNode.Tag, 2))
                If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Me.Grid.RefreshData()
                End If
                frm.Dispose()
                frm = Nothing
            Case "Q"                     '数据查询
                Dim frm As New frmReportQueryEdit
                frm.ParentID = Val(Microsoft.VisualBasic.Mid(TreeView1.SelectedNode.Tag, 2))
                frm.AddOrEdit = Win.EasyUser.DBKeyAddOrEdit.Add
                ' The "Q" and "W" branches open the same query dialog, and only QueryType (1 here,
                ' 2 in "W") tells them apart.
                frm.QueryType = 1
                If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Me.Grid.RefreshData()
                End If
                frm.Dispose()
                frm = Nothing
            Case "W"
                Dim frm As New frmReportQueryEdit
                frm.ParentID = Val(Microsoft.VisualBasic.Mid(TreeView1.SelectedNode.Tag, 2))
                frm.AddOrEdit = Win.EasyUser.DBKeyAddOrEdit.Add
                frm.QueryType = 2
                If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Me.Grid.RefreshData()
                End If
                frm.Dispose()
                frm = Nothing
            Case "P"
                Dim frm As New frmReportParameterNew
                frm.ParentID = Val(Microsoft.VisualBasic.Mid(TreeView1.SelectedNode.Tag, 2))
                If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Me.Grid.RefreshData()
                End If
                frm.Dispose()
                frm = Nothing
            Case "R"
                Dim frm As New FrmReportNew
                frm.ParentID = Val(Microsoft.VisualBasic.Mid(TreeView1.SelectedNode.Tag, 2))
                If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Me.Grid.RefreshData()
                End If
                frm.Dispose()
                frm = Nothing
            Case "M"
                Dim frm As New frmPrintFormatNew
                ' Here only the single character after the letter is read, so a Tag of "M3..."
                ' gives FormatClass 3, while ParentID receives the whole Tag string rather than a
                ' number.
                frm.FormatClass = Val(Microsoft.VisualBasic.Mid(TreeView1.SelectedNode.Tag, 2, 1))
                frm.ParentID = TreeView1.SelectedNode.Tag
                If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Me.Grid.RefreshData()
                    ' After a confirmed print format, the refresh button's handler runs in
                    ' addition to the grid reload.
                    btnRefresh_Click(btnRefresh, Nothing)
                End If
                frm.Dispose()
                frm = Nothing
            Case "N"
                ' The "N" branch does not read the Tag; the new layer dialog gets only the Add
                ' mode.
                Dim frm As New frmNvgLayerEdit
                frm.EditMode = Win.EasyUser.DBKeyAddOrEdit.Add
                If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Me.Grid.RefreshData()
                End If
                frm.Dispose()
                frm = Nothing
        End Select
    End Sub
#End Region

#Region "菜单编辑描述单击"
    ''' <summary>
    ''' Each branch first finds a designer form that already has the object open. If none exists,
    ''' the branch checks the record lock, exits when it is held, locks the record, and unlocks it
    ''' after the dialog closes. When a designer is open, the branch refuses if that designer's
    ''' DataLocked is set and otherwise opens the dialog without taking a lock of its own. The
    ''' variable i is an Object, so members such as TemplateID are resolved at run time.
    ''' </summary>
    Private Sub btnEditName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditName.Click
        Dim i As Object
        Select Case Microsoft.VisualBasic.Left(TreeView1.SelectedNode.Tag, 1)
            Case "B"
                ' For a basic class the dialog only shows the generated SQL: OK is hidden and
                ' Cancel is relabelled as a close button.
                Dim frm As New frmReportTextEditor
                frm.Text = Grid.Item("", "FName") & "的SQL语句"
                frm.btnOk.Visible = False
                frm.btnCancel.Text = "关闭(&C)"
                frm.TextBox1.Text = EasyBase.GetBasicSQL(Grid.Item("", "FItemClassID"), False)
                frm.ShowDialog()
                frm.Dispose()
                frm = Nothing
            Case "A"
            Case "T" '票据模板
                Dim templateId As String = Grid.Item("", "FTemplateID")
                Dim designerForm As frmBillDesigner = Nothing
                ' The loop has no Exit For, so when several designers match, the last one in
                ' MdiChildren is used.
                For Each i In MainWin.MdiChildren
                    If TypeOf i Is frmBillDesigner Then
                        If i.TemplateID = templateId Then
                            designerForm = i
                        End If
                    End If
                Next
                If designerForm Is Nothing Then
                    ' Locking happens only when no designer is open. Because the unlock after the
                    ' dialog is guarded by the same Is Nothing test, a lock held by an open
                    ' designer is never released here.
                    If EasyUser.IsDataLocked("t_m_form", templateId, True) Then
                        Exit Sub
                    End If
                    EasyUser.LockData("t_m_form", templateId)
                Else
                    If designerForm.DataLocked Then
                        MsgBox("指定模板被其它用户锁定，不能修改描述！", MsgBoxStyle.Exclamation, "提示")
                        Exit Sub
                    End If
                End If
                Dim frm As New frmBillTemplateEdit
                frm.TemplateID = templateId
                ' The open designer, or Nothing, is handed to the edit dialog along with the
                ' template id.
                frm.DesignerForm = designerForm
                frm.ShowDialog()
                frm.Dispose()
                frm = Nothing
                If designerForm Is Nothing Then
                    EasyUser.UnLockData("t_m_form", templateId)
                End If
            Case "Q"                     '数据查询
                Dim queryID As String = Grid.Item("", "FQueryID")
                Dim designerForm As frmReportQuery = Nothing
                For Each i In MainWin.MdiChildren
                    If TypeOf i Is frmReportQuery Then
                        If i.QueryID = queryID Then
                            designerForm = i
                        End If
                    End If
                Next
                If designerForm Is Nothing Then
                    ' The lock key is prefixed "1-" because "W" locks rows of the same
                    ' t_r_sql_query table with "2-". Query id "15" therefore locks as "1-15" here
                    ' and as "2-15" for its filter.
                    If EasyUser.IsDataLocked("t_r_sql_query", "1-" & queryID, True) Then Exit Sub
                    EasyUser.LockData("t_r_sql_query", "1-" & queryID)
                Else
                    If designerForm.DataLocked Then
                        MsgBox("指定查询被其它用户锁定，不能修改描述！", MsgBoxStyle.Exclamation, "提示")
                        Exit Sub
                    End If
                End If
                Dim frm As New frmReportQueryEdit
                frm.QueryID = queryID
                frm.QueryType = 1
                frm.frmDesigner = designerForm
                frm.ShowDialog()
                frm.Dispose()
                frm = Nothing
                If designerForm Is Nothing Then
                    EasyUser.UnLockData("t_r_sql_query", "1-" & queryID)
                End If
            Case "W"
                Dim queryID As String = Grid.Item("", "FQueryID")
                Dim designerForm As frmReportQueryFilter = Nothing
                For Each i In MainWin.MdiChildren
                    If TypeOf i Is frmReportQueryFilter Then
                        If i.QueryID = queryID Then
                            designerForm = i
                        End If
                    End If
                Next
                If designerForm Is Nothing Then
                    ' The "2-" prefix matches the QueryType 2 passed to the dialog below.
                    If EasyUser.IsDataLocked("t_r_sql_query", "2-" & queryID, True) Then Exit Sub
                    EasyUser.LockData("t_r_sql_query", "2-" & queryID)
                Else
                    If designerForm.DataLocked Then
                        MsgBox("指定查询条件被其它用户锁定，不能修改描述！", MsgBoxStyle.Exclamation, "提示")
                        Exit Sub
                    End If
                End If
                Dim frm As New frmReportQueryEdit
                frm.QueryID = queryID
                frm.QueryType = 2
                frm.frmDesigner = designerForm
                frm.ShowDialog()
                frm.Dispose()
                frm = Nothing
                If designerForm Is Nothing Then
                    EasyUser.UnLockData("t_r_sql_query", "2-" & queryID)
                End If
            Case "P"
                Dim queryID As String = Grid.Item("", "FQueryID")
                ' A parameter table is identified by both id and type. A designer matches only
                ' when both agree, and the first match ends the search.
                Dim queryType As Integer = Grid.Item("", "FQueryType")
                Dim designerForm As frmReportParameter = Nothing
                For Each i In MainWin.MdiChildren
                    If TypeOf i Is frmReportParameter AndAlso i.QueryID = queryID AndAlso i.QueryType = queryType Then
                        designerForm = i
                        Exit For
                    End If
                Next
                If designerForm Is Nothing Then
                    ' The key joins the type and the id with a dash, so type 2 and id "7" lock as
                    ' "2-7".
                    If EasyUser.IsDataLocked("t_r_sql_para", queryType & "-" & queryID, True) Then Exit Sub
                    EasyUser.LockData("t_r_sql_para", queryType & "-" & queryID)
                Else
                    If designerForm.DataLocked Then
                        MsgBox("指定查询参数表被其它用户锁定，不能修改描述！", MsgBoxStyle.Exclamation, "提示")
                        Exit Sub
                    End If
                End If
                Dim frm As New frmReportParameterEdit
                frm.QueryID = queryID
                frm.QueryType = queryType
                frm.frmDesigner = designerForm
                frm.ShowDialog()
                frm.Dispose()
                frm = Nothing
                If designerForm Is Nothing Then
                    EasyUser.UnLockData("t_r_sql_para", queryType & "-" & queryID)
                End If
            Case "R"
                Dim reportID As String = Grid.Item("", "FReportID")
                ' Reports can be open in any of three designer form types, so designerForm is an
                ' Object and DataLocked is resolved at run time.
                Dim designerForm As Object = Nothing
                For Each i In MainWin.MdiChildren
                    If TypeOf i Is FrmReportStyle1 Or TypeOf i Is FrmReportStyle2 Or TypeOf i Is FrmReportStyle3 Then
                        If i.ReportID = reportID Then
                            designerForm = i
                        End If
                    End If
                Next
                If designerForm Is Nothing Then
                    If EasyUser.IsDataLocked("t_r_main", reportID, True) Then Exit Sub
                    EasyUser.LockData("t_r_main", reportID)
                Else
                    If designerForm.DataLocked Then
                        MsgBox("指定报表被其它用户锁定，不能修改描述！", MsgBoxStyle.Exclamation, "提示")
                        Exit Sub
                    End If
                End If
                Dim frm As New frmReportEdit
                frm.ReportID = reportID
                frm.frmDesigner = designerForm
                frm.ShowDialog()
                frm.Dispose()
                frm = Nothing
                If designerForm Is Nothing Then
                    EasyUser.UnLockData("t_r_main", reportID)
                End If
            Case "M"
                ' A print format is identified by class, parent id and format id together, and all
                ' three must match an open designer.
                Dim formatClass As Integer = Grid.Item("", "FClass")
                Dim parentID As String = Grid.Item("", "FParentID")
                Dim formatID As String = Grid.Item("", "FFormatID")
                Dim designerForm As Object = Nothing
                For Each i In MainWin.MdiChildren
                    If TypeOf i Is frmPrintDesigner AndAlso i.FormatClass = formatClass AndAlso i.ParentID = parentID AndAlso i.FormatID = formatID Then
                        designerForm = i
                        Exit For
                    End If
                Next
                If designerForm Is Nothing Then
                    ' The three parts are joined with no separator, so class 1, parent "A" and
                    ' format "23" give the key "1A23". The same expression is used for the lock
                    ' and the unlock.
                    If EasyUser.IsDataLocked("t_pnt_form", formatClass & parentID & formatID, True) Then Exit Sub
                    EasyUser.LockData("t_pnt_form", formatClass & parentID & formatID)
                Else
                    If designerForm.DataLocked Then
                        MsgBox("指定打印模板被其它用户锁定，不能修改描述！", MsgBoxStyle.Exclamation, "提示")
                        Exit Sub
                    End If
                End If
                Dim frm As New frmPrintFormatEdit
                frm.FormatClass = formatClass
                frm.ParentID = parentID
                frm.FormatID = formatID
                frm.DesignerForm = designerForm
                frm.ShowDialog()
                frm.Dispose()
                frm = Nothing
                If designerForm Is Nothing Then
                    EasyUser.UnLockData("t_pnt_form", formatClass & parentID & formatID)
                End If
            Case "N"
                ' Layers are keyed by FLayerID alone. As in the template branch, the last matching
                ' designer wins.
                Dim layerID As String = Grid.Item("", "FLayerID")
                Dim designerForm As frmNvgLayerDesigner = Nothing
                For Each i In MainWin.MdiChildren
                    If TypeOf i Is frmNvgLayerDesigner Then
                        If i.LayerID = layerID Then
                            designerForm = i
                        End If
                    End If
                Next
                If designerForm Is Nothing Then
                    If EasyUser.IsDataLocked("t_menu_nvg_layer", layerID, True) Then Exit Sub
                    EasyUser.LockData("t_menu_nvg_layer", layerID)
                Else
                    If designerForm.DataLocked Then
                        MsgBox("指定图形导航层被其它用户锁定，不能修改描述！", MsgBoxStyle.Exclamation, "提示")
                        Exit Sub
                    End If
                End If
                Dim frm As New frmNvgLayerEdit
                frm.LayerID = layerID
                frm.DesignerForm = designerForm
                frm.ShowDialog()
                frm.Dispose()
                frm = Nothing
                If designerForm Is Nothing Then
                    EasyUser.UnLockData("t_menu_nvg_layer", layerID)
                End If
        End Select
    End Sub
#End Region

#Region "双击表格"
    ''' <summary>
    ''' Double-clicking a row performs the same action as the open button, with btnOpen passed as
    ''' the sender.
    ''' </summary>
    Private Sub Grid_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Grid.DoubleClick
        btnOpen_Click(btnOpen, e)
    End Sub
#End Region


End Class
