' Opens an editor or designer for the item in the current grid row, and the first character of the
' selected tree node's tag decides which kind of item it is. Most branches follow the same path:
' read the key columns from the grid, bring forward an MDI child that already shows the same key,
' check the record lock with EasyUser.IsDataLocked and offer read-only or cancel, then build the
' form with DataLocked set and show it. The basic and assistant class editors are modal and
' refresh the grid when closed with OK. The other editors become children of MainWin, with a
' loading message in its status bar while they are built.
Imports Easy.Win.EasyUser
Imports System.Windows.Forms

Partial Public Class frmRoot
    Inherits System.Windows.Forms.Form

#Region " Windows 窗体设计器生成的代码 "

    ''' <summary>
    ''' Every branch takes its keys from this grid, reading columns by name with the row argument
    ''' left out.
    ''' </summary>
    Friend WithEvents Grid As Easy.Win.EasyGrid

#End Region

    Private Sub btnOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        ' A node must be selected. A tag whose first character matches no case opens nothing and
        ' only resets the status text.
        Select Case Microsoft.VisualBasic.Left(TreeView1.SelectedNode.Tag, 1)
            Case "B"
                Dim DataLocked As Boolean
                Dim LockedBy As String
                Dim BasicClassEditForm As FrmBasicClassEdit
                ' The lock is keyed by table name plus record key. LockedBy is then shown in the
                ' prompt so the user sees who holds the record.
                If EasyUser.IsDataLocked("t_ItemClass", Grid.Item(, "FItemClassID"), , LockedBy) Then
                    ' Answering No abandons the open. Yes continues with DataLocked set, so the
                    ' editor opens read-only.
                    If MsgBox("指定基础资料定义已被" & LockedBy & "锁定，是否以只读方式打开？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.No Then Exit Sub
                    DataLocked = True
                End If
                BasicClassEditForm = New FrmBasicClassEdit
                BasicClassEditForm.DataLocked = DataLocked
                BasicClassEditForm.ItemClassID = Grid.Item(, "FItemClassID")
                BasicClassEditForm.EditMode = DBKeyAddOrEdit.Edit
                ' ShowDialog blocks until the editor closes, and the grid is reloaded only on OK
                ' so that saved changes appear.
                If (BasicClassEditForm.ShowDialog = Windows.Forms.DialogResult.OK) Then Call Grid.RefreshData()
                ' A form shown with ShowDialog is not disposed when it closes, so it is disposed
                ' here explicitly.
                BasicClassEditForm.Dispose()
                BasicClassEditForm = Nothing
            Case "A"
                Dim AssistantClassEditForm As FrmAssistantClassEdit
                ' No lock check is made in this branch. The editor opens straight away in edit
                ' mode.
                AssistantClassEditForm = New FrmAssistantClassEdit
                AssistantClassEditForm.FTypeID = Grid.Item(, "FTypeID")
                AssistantClassEditForm.EditMode = DBKeyAddOrEdit.Edit
                If (AssistantClassEditForm.ShowDialog = Windows.Forms.DialogResult.OK) Then Call Grid.RefreshData()
                AssistantClassEditForm.Dispose()
                AssistantClassEditForm = Nothing
            Case "T"
                Dim LockedBy As String
                ' An FClass value of -1 marks a menu row rather than a template, and such rows are
                ' refused.
                If Grid.Item(, "FClass") = -1 Then
                    MsgBox("不能编辑菜单！", MsgBoxStyle.Exclamation, "提示")
                    Exit Sub
                End If
                Dim TemplateID As String
                TemplateID = Grid.Item(, "FTemplateID")
                Dim frm As Object
                ' frm is declared As Object, so TemplateID and Activate are resolved late. A
                ' designer already open for the same template is brought forward instead of
                ' opening a second copy.
                For Each frm In MainWin.MdiChildren
                    If TypeOf frm Is frmBillDesigner Then
                        If frm.TemplateID = TemplateID Then
                            frm.Activate()
                            Exit Sub
                        End If
                    End If
                Next
                Dim DataLocked As Boolean
                If EasyUser.IsDataLocked("t_m_form", TemplateID, , LockedBy) Then
                    If MsgBox("指定模板已被" & LockedBy & "锁定，是否以只读方式打开？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.No Then Exit Sub
                    DataLocked = True
                End If
                ' The status message stays up while the template loads and is replaced by the
                ' ready text at the end of the method.
                MainWin.StatusBar1.Panels(0).Text = "正在装载单据模板..."
                frm = New frmBillDesigner
                frm.DataLocked = DataLocked
                frm.MdiParent = MainWin
                ' The template is loaded into the designer through the shared connection Cnn
                ' before the designer is shown.
                ModBillDesign.LoadTemplate(frm, TemplateID, Cnn)
                frm.Show()
            Case "Q"
                Dim LockedBy As String
                Dim DataLocked As Boolean
                Dim QueryID As String
                QueryID = Grid.Item(, "FQueryID")
                Dim frm As Object
                For Each frm In MainWin.MdiChildren
                    If TypeOf frm Is frmReportQuery Then
                        If frm.QueryID = QueryID Then
                            frm.Activate()
                            Exit Sub
                        End If
                    End If
                Next
                ' The prefix "1-" keeps query definition locks apart from query condition locks
                ' ("2-") in the same t_r_sql_query table. For example, QueryID 15 locks as "1-15"
                ' here and as "2-15" in the next branch.
                If EasyUser.IsDataLocked("t_r_sql_query", "1-" & QueryID, , LockedBy) Then
                    If MsgBox("指定查询定义信息已被" & LockedBy & "锁定，是否以只读方式打开？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.No Then Exit Sub
                    DataLocked = True
                End If
                MainWin.StatusBar1.Panels(0).Text = "正在装载查询定义信息..."
                frm = New frmReportQuery
                frm.DataLocked = DataLocked
                frm.QueryID = QueryID
                frm.MdiParent = MainWin
                frm.Show()
            Case "W"
                Dim LockedBy As String
                Dim DataLocked As Boolean
                Dim QueryID As String
                QueryID = Grid.Item(, "FQueryID")
                Dim frm As Object
                For Each frm In MainWin.MdiChildren
                    If TypeOf frm Is frmReportQueryFilter Then
                        If frm.QueryID = QueryID Then
                            frm.Activate()
                            Exit Sub
                        End If
                    End If
                Next
                If EasyUser.IsDataLocked("t_r_sql_query", "2-" & QueryID, , LockedBy) Then
                    If MsgBox("指定查询条件定义信息已被" & LockedBy & "锁定，是否以只读方式打开？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.No Then Exit Sub
                    DataLocked = True
                End If
                MainWin.StatusBar1.Panels(0).Text = "正在装载查询条件定义信息..."
                frm = New frmReportQueryFilter
                frm.DataLocked = DataLocked
                frm.QueryID = QueryID
                frm.MdiParent = MainWin
                frm.Show()
            Case "P"
                Dim LockedBy As String
                Dim DataLocked As Boolean
                Dim QueryID As String
                Dim QueryType As Integer
                QueryID = Grid.Item(, "FQueryID")
                QueryType = Grid.Item(, "FQueryType")
                Dim frm As Object
                For Each frm In MainWin.MdiChildren
                    ' Parameter forms are matched on both QueryID and QueryType, because the same
                    ' query ID can exist under different types.
                    If TypeOf frm Is frmReportParameter AndAlso (frm.QueryID = QueryID And frm.QueryType = QueryType) Then
                        frm.Activate()
                        Exit Sub
                    End If
                Next
                ' The key is the type, a dash, then the ID. For example, type 1 with query 15
                ' gives "1-15" in t_r_sql_para.
                If EasyUser.IsDataLocked("t_r_sql_para", QueryType & "-" & QueryID, , LockedBy) Then
                    If MsgBox("指定查询参数定义信息已被" & LockedBy & "锁定，是否以只读方式打开？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.No Then Exit Sub
                    DataLocked = True
                End If
                MainWin.StatusBar1.Panels(0).Text = "正在装载查询参数定义信息..."
                frm = New frmReportParameter
                frm.DataLocked = DataLocked
                frm.QueryID = QueryID
                frm.QueryType = QueryType
                frm.MdiParent = MainWin
                frm.Show()
            Case "R"
                ' An FReportStyle value of -1 marks a report menu row, which cannot be edited.
                If (Grid.Item(, "FReportStyle") = -1) Then
                    MsgBox("不能编辑报表菜单！", MsgBoxStyle.Exclamation, "提示")
                    Exit Sub
                End If
                Dim LockedBy As String
                Dim DataLocked As Boolean
                Dim ReportID As String
                ReportID = Grid.Item(, "FReportID")
                Dim frm As Object
                For Each frm In MainWin.MdiChildren
                    ' A form of any of the three report styles counts as already open when its
                    ' ReportID matches.
                    If (TypeOf frm Is FrmReportStyle1 Or TypeOf frm Is FrmReportStyle2 Or TypeOf frm Is FrmReportStyle3) AndAlso frm.ReportID = ReportID Then
                        frm.Activate()
                        Exit Sub
                    End If
                Next
                If EasyUser.IsDataLocked("t_r_main", ReportID, , LockedBy) Then
                    If MsgBox("指定报表定义信息已被" & LockedBy & "锁定，是否以只读方式打开？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.No Then Exit Sub
                    DataLocked = True
                End If
                MainWin.StatusBar1.Panels(0).Text = "正在装载报表定义信息..."
                ' LoadReport receives the lock state and returns the form. This branch does not
                ' call Show or set MdiParent itself.
                frm = LoadReport(Cnn, ReportID, DataLocked)
            Case "M"
                Dim LockedBy As String
                Dim DataLocked As Boolean
                Dim ParentID As String = ""
                ' Rows with class 3 keep an empty ParentID. All other classes take it from
                ' FParentID, and it then becomes part of both the match and the lock key.
                If Grid.Item(, "FClass") <> 3 Then ParentID = Grid.Item(, "FParentID")
                Dim frm As Object
                For Each frm In MainWin.MdiChildren
                    ' A print template is identified by class, parent and format ID together. All
                    ' three must match to reuse an open designer.
                    If TypeOf frm Is frmPrintDesigner AndAlso _
                    (frm.FormatClass = Grid.Item(, "FClass") And frm.ParentID = ParentID And frm.FormatID = Grid.Item(, "FFormatID")) Then
                        frm.Activate()
                        Exit Sub
                    End If
                Next
                ' The three parts are joined with no separator. For example, class 3 with an empty
                ' parent and format 7 gives the key "37".
                If EasyUser.IsDataLocked("t_pnt_form", Grid.Item(, "FClass") & ParentID & Grid.Item(, "FFormatID"), , LockedBy) Then
                    If MsgBox("指定打印模板已被" & LockedBy & "锁定，是否以只读方式打开？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.No Then Exit Sub
                    DataLocked = True
                End If
                MainWin.StatusBar1.Panels(0).Text = "正在装载打印模板..."
                frm = New frmPrintDesigner
                frm.DataLocked = DataLocked
                frm.MdiParent = MainWin
                ' The same class, parent and format values used for the lock are passed to the
                ' loader, together with the connection.
                ModPrintDesign.LoadTemplate(frm, Grid.Item(, "FClass"), ParentID, Grid.Item(, "FFormatID"), Cnn)
                frm.Show()
            Case "N"
                Dim LockedBy As String
                Dim DataLocked As Boolean
                Dim LayerID As String
                LayerID = Grid.Item(, "FLayerID")
                Dim frm As Object
                For Each frm In MainWin.MdiChildren
                    If TypeOf frm Is frmNvgLayerDesigner AndAlso frm.LayerID = LayerID Then
                        frm.Activate()
                        ' This is the only branch that also closes this form when it switches to
                        ' an open designer.
                        Me.Close()
                        Exit Sub
                    End If
                Next
                If EasyUser.IsDataLocked("t_menu_nvg_layer", LayerID, , LockedBy) Then
                    If MsgBox("指定图形导航层定义信息已被" & LockedBy & "锁定，是否以只读方式打开？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.No Then Exit Sub
                    DataLocked = True
                End If
                MainWin.StatusBar1.Panels(0).Text = "正在装载图形导航层定义信息..."
                frm = New frmNvgLayerDesigner
                frm.DataLocked = DataLocked
                frm.LayerID = LayerID
                frm.MdiParent = MainWin
                ' The layer is loaded into the designer before it is shown, after LayerID and
                ' MdiParent are set.
                LoadLayer(frm, LayerID, Cnn)
                frm.Show()
        End Select
        ' Branches that leave through Exit Sub skip this line. Those paths return before the
        ' loading message is set.
        MainWin.StatusBar1.Panels(0).Text = "就绪"
    End Sub

End Class
