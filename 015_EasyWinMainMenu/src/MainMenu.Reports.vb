' Builds the report branch of the main menu tree and handles mouse input on that tree. LoadReport
' reads the child groups and entries of one group node from the database, optionally using
' translated names and hiding entries the current user may not use. It adds nodes whose Tag is a
' type prefix plus a key, and each new group gets an empty child so the TreeView shows it as
' expandable. The mouse handlers select the node under the pointer on press. On release they
' either enable Timer1 for single-click actions or show a context menu chosen by the selected
' node's Tag, while a double-click calls Action directly when the action style is DblClick.
Imports Easy.Win.EasyUser
Imports Easy.Win.FC
Imports Easy.Win.DB

Partial Public Class MainMenu
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Expects Node.Tag to be "R-Group:" followed by a group ID. Mid(Tag, 9) skips those 8
    ''' characters, so "R-Group:37" queries FParentID=37. Val returns 0 for non-numeric text, which
    ''' queries the groups whose FParentID is 0.
    ''' </summary>
    Private Sub LoadReport(ByVal Node As System.Windows.Forms.TreeNode)
		Dim Row As DataRow
		Dim Table As DataTable
		Dim SQL As String
		Dim NodeChild As Windows.Forms.TreeNode

		If EasyUser.IsDefaultLanguage = True Then
            SQL = "Select FID,FName,FNodeKey from t_menu_tvw_group Where FClass='Report' And FParentID=" & Val(Mid(Node.Tag, 9)) & " Order by FCode"
        Else
            ' The left join looks up a translation keyed by table name plus FID, and IsNull falls
            ' back to FName when no translation exists. Apostrophes in the language name are
            ' doubled so they stay inside the SQL literal.
            SQL = "Select a.FID,IsNull(l.FText,a.FName) as FName,a.FNodeKey from t_menu_tvw_group a " & _
                "left outer join t_LanguageData l on l.FKey='t_menu_tvw_group.Report.'+cast(a.FID as varchar(10)) And l.FClass=1 And l.FLanguageName='" & Replace(EasyUser.Language, "'", "''") & "' " & _
                "Where a.FClass='Report' And a.FParentID=" & Val(Mid(Node.Tag, 9)) & " Order by a.FCode"
        End If
        Table = Cnn.GetDataTable(SQL)
        For Each Row In Table.Rows
			' When hiding is on, a group is kept only if at least one visible report is viewable
			' or has FReportStyle -1. The LIKE prefix on FNodeKey covers the group itself and
			' every group whose key starts with it. This runs one extra query per group row.
			If EasyUser.HiddenNotAbleData = True Then
                If Cnn.GetSingleValue("Select count(FReportID) from t_r_main a left outer join t_menu_tvw_group b on a.FParentID=b.FID Where b.FClass='Report' And b.FNodeKey like '" & Replace(Row("FNodeKey").ToString(), "'", "''") & "%' And a.FVisible=1 And " & _
                    "(dbo.OperateAllow(a.FViewableUsers," & UserID & ")=1 Or a.FReportStyle=-1)") = 0 Then
                    Continue For
                End If
            End If
            NodeChild = Node.Nodes.Add(Row("FName"))
            NodeChild.ImageIndex = 2
            NodeChild.SelectedImageIndex = 2
            ' Uses the same "R-Group:" plus ID format that this method parses from Node.Tag, so a
            ' child group node can be fed back into LoadReport.
            NodeChild.Tag = "R-Group:" & Row("FID")
            ' The empty child makes the TreeView draw an expand sign for the group.
            NodeChild.Nodes.Add("")
        Next

        '如果不是缺省语言,则尝试获取翻译后的语言文本
        If EasyUser.IsDefaultLanguage = True Then
            ' The permission filter is appended only when hiding is on. Both IIf branches are
            ' plain strings, so evaluating both is harmless.
            SQL = "Select FReportID,FReportName,FReportStyle,FSourceString from t_r_main Where FParentID=" & Val(Mid(Node.Tag, 9)) & " And FVisible=1" & _
                            IIf(EasyUser.HiddenNotAbleData, " And (dbo.OperateAllow(FViewableUsers," & UserID & ")=1 Or FReportStyle=-1)", "") & " Order by FIndex"
        Else
            SQL = "Select a.FReportID,IsNull(l.FText,a.FReportName) as FReportName,a.FReportStyle,a.FSourceString from t_r_main a " & _
                "left outer join t_LanguageData l on l.FKey='t_r_main.'+a.FReportID And l.FClass=1 And l.FLanguageName='" & Replace(EasyUser.Language, "'", "''") & "' " & _
                "Where a.FParentID=" & Val(Mid(Node.Tag, 9)) & " And a.FVisible=1" & _
                        IIf(EasyUser.HiddenNotAbleData, " And (dbo.OperateAllow(a.FViewableUsers," & UserID & ")=1 Or a.FReportStyle=-1)", "") & " Order by a.FIndex"

        End If
        Table = Cnn.GetDataTable(SQL)
		For Each Row In Table.Rows
			' Rows split three ways. A style other than -1 is an ordinary report. Style -1 with an
			' empty FSourceString is offered to the UDF handler. Style -1 with a source string is
			' a link dispatched by its prefix.
			If Row("FReportStyle") <> -1 Then
                NodeChild = Node.Nodes.Add(Row("FReportName"))
                NodeChild.ImageIndex = 14
                NodeChild.SelectedImageIndex = 14
                NodeChild.Tag = "Report:" & Row("FReportID")
            ElseIf Row("FSourceString") = "" Then
				'如果既不是报表组,也不是报表,那么就调用UDF检查一下,允许用户定制报表
				Dim EventArgs As New EventHandler.OnLoadUDFCommandEventArgs
				EventArgs.m_CommandName = Row("FReportID")
				' The handler can set Cancel to suppress the node. Otherwise the row appears as a
				' "UDFReport:" node keyed by its own FReportID.
				IEventHandler._OnLoadUDFCommand(Me, EventArgs)
				If EventArgs.Cancel = False Then
                    NodeChild = Node.Nodes.Add(Row("FReportName"))
                    NodeChild.ImageIndex = 14
                    NodeChild.SelectedImageIndex = 14
                    NodeChild.Tag = "UDFReport:" & Row("FReportID")
                End If
                EventArgs = Nothing
			Else
				' Takes the text up to and including the first colon. For example, with
				' "Basic:12", InStr gives 6, so the case is "Basic:" and Mid(...,7) yields "12".
				' With no colon, InStr gives 0, Left gives "", no case matches, and the row adds
				' no node.
				Select Case Strings.Left(Row("FSourceString"), InStr(Row("FSourceString"), ":"))
				Case "Report:"
					If EasyUser.HiddenNotAbleData = True Then
						'检查是否允许此用户做这个报表
                        If EasyUser.CheckEnabledReport(Mid(Row("FSourceString"), 8), False, 0) = False Then Continue For
                    End If
                    NodeChild = Node.Nodes.Add(Row("FReportName"))
                    NodeChild.ImageIndex = 14
                    NodeChild.SelectedImageIndex = 14
                    ' The Tag carries the linked report's ID from FSourceString, not this row's
                    ' FReportID, so the node behaves like the target report.
                    NodeChild.Tag = "Report:" & Mid(Row("FSourceString"), 8)
                Case "Basic:"
					If EasyUser.HiddenNotAbleData = True Then
						'检查是否允许此用户做这个报表
                        If EasyUser.CheckEnabledBasicClass(Mid(Row("FSourceString"), 7), Operate1Enum.View, False, False, 0) = False Then Continue For
                    End If
                    NodeChild = Node.Nodes.Add(Row("FReportName"))
                    NodeChild.ImageIndex = 9
                    NodeChild.SelectedImageIndex = 9
                    NodeChild.Tag = "Basic:" & Mid(Row("FSourceString"), 7)
                Case "Ass:"
					If EasyUser.HiddenNotAbleData = True Then
						'检查是否允许此用户做这个辅助资料
                        If EasyUser.CheckEnabledAssistantClass(Mid(Row("FSourceString"), 5), Operate1Enum.View, False, 0) = False Then Continue For
                    End If
                    NodeChild = Node.Nodes.Add(Row("FReportName"))
                    NodeChild.ImageIndex = 9
                    NodeChild.SelectedImageIndex = 9
                    NodeChild.Tag = "Ass:" & Mid(Row("FSourceString"), 5)
                Case "Template:"
					If EasyUser.HiddenNotAbleData = True Then
						'检查是否允许此用户做这个报表
                        If EasyUser.CheckEnabledBillView(Mid(Row("FSourceString"), 10), False, 0) = False Then Continue For
                    End If
                    NodeChild = Node.Nodes.Add(Row("FReportName"))
                    NodeChild.ImageIndex = 12
                    NodeChild.SelectedImageIndex = 12
                    NodeChild.Tag = "Template:" & Mid(Row("FSourceString"), 10)
                Case "Template-List:"
					If EasyUser.HiddenNotAbleData = True Then
						'检查是否允许此用户做这个报表
                        If EasyUser.CheckEnabledBillView(Mid(Row("FSourceString"), 15), False, 0) = False Then Continue For
                    End If
				NodeChild = Node.Nodes.Add(Row("FReportName"))
					NodeChild.ImageIndex = 15
					NodeChild.SelectedImageIndex = 15
					NodeChild.Tag = "Template-List:" & Mid(Row("FSourceString"), 15)
				Case "UDF:"
					Dim UDFCommandName As String
                    UDFCommandName = Mid(Row("FSourceString"), 5)
					'如果缺省UDF未处理,那么就调用UDF命令
					Dim EventArgs As New EventHandler.OnLoadUDFCommandEventArgs
					EventArgs.m_CommandName = UDFCommandName
					' The handler gets the command name first. Only when it leaves Cancel false is
					' the command looked up in t_menu_tvw_udf_command.
					IEventHandler._OnLoadUDFCommand(Me, EventArgs)
					If EventArgs.Cancel = False Then
                        Dim Row1 As DataRow

                        If EasyUser.IsDefaultLanguage = True Then
                            SQL = "Select FCommandName,FCommandText,FIcon from t_menu_tvw_udf_command Where FCommandName='" & Replace(UDFCommandName, "'", "''") & "'"
                        Else
                            SQL = "Select a.FCommandName,IsNull(l.FText,a.FCommandText) as FCommandText,a.FIcon from t_menu_tvw_udf_command a " & _
                                "left outer join t_LanguageData l on l.FKey='t_menu_tvw_udf_command.'+a.FCommandName And l.FClass=1 And l.FLanguageName='" & Replace(EasyUser.Language, "'", "''") & "' " & _
                                "Where a.FCommandName='" & Replace(UDFCommandName, "'", "''") & "'"
                        End If
                        Row1 = Cnn.GetSingleRow(SQL)
						' When the command is not found, no node is added, even though the handler
						' did not cancel.
						If Row1 Is Nothing = False Then
							NodeChild = Node.Nodes.Add(Row("FReportName"))
							' The caption from the command table, translated when available,
							' replaces the report name used to create the node.
							NodeChild.Text = Row1("FCommandText")
                            NodeChild.Tag = "UDF:" & UDFCommandName
							If IsDBNull(Row1("FIcon")) = False Then
                                Dim Value() As Byte
                                Dim ms As System.IO.MemoryStream
                                Value = Row1("FIcon")
                                ms = New System.IO.MemoryStream(Value)
                                ' The stored FIcon bytes are read as a 16x16 icon and appended to
                                ' ImageList1.
                                Dim ico As New System.Drawing.Icon(ms, 16, 16)
                                ImageList1.Images.Add(ico)
                                ico.Dispose()
                                Value = Nothing
                                ms = Nothing
                                ' Add appends, so the new image sits at index Count - 1. Each node
                                ' loaded this way adds one more image to the list.
                                NodeChild.ImageIndex = ImageList1.Images.Count - 1
                                NodeChild.SelectedImageIndex = ImageList1.Images.Count - 1
                            Else
                                ' Without a stored icon, the UDF node uses the template image 12.
                                NodeChild.ImageIndex = 12
                                NodeChild.SelectedImageIndex = 12
                            End If
                        End If
                    End If
                    EventArgs = Nothing
			End Select
		End If
        Next
        Table.Dispose()
		Table = Nothing
	End Sub


    ''' <summary>
    ''' A double-click acts only in DblClick mode. In Click mode the action comes from Timer1
    ''' instead, armed on mouse up.
    ''' </summary>
    Private Sub TreeView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.DoubleClick
        If m_ActionStyle = EasyMenu.ActionStyleEnum.DblClick Then
            Action(TreeView1.SelectedNode)
        End If
    End Sub

    ''' <summary>
    ''' Selecting on press means that both the context menu and Action on release work on the node
    ''' actually clicked, not the earlier selection. Clicking empty space leaves the selection
    ''' unchanged.
    ''' </summary>
    Private Sub TreeView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseDown
        '选择当前结点
        Dim Node As System.Windows.Forms.TreeNode
        Node = TreeView1.GetNodeAt(e.X, e.Y)
        If Node Is Nothing = False Then TreeView1.SelectedNode = Node
	End Sub

''' <summary>
''' A left button in Click mode enables Timer1 rather than acting at once. Any other button,
''' including the middle one, goes to the context-menu logic.
''' </summary>
Private Sub TreeView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If m_ActionStyle = EasyMenu.ActionStyleEnum.Click Then
                '单击时,用定时器来执行响应,可以准确地拦截双击事件
                Timer1.Enabled = True
            End If
        Else
			If TreeView1.SelectedNode Is Nothing Then Exit Sub
			' Root nodes tagged "User1" hold work groups and "User2" holds report groups. Other
			' roots show no menu.
			If TreeView1.SelectedNode.Parent Is Nothing Then
				Select Case TreeView1.SelectedNode.Tag
				Case "User1"
                    ' The same menu items serve both trees, so their captions are set again on
                    ' every open. The second GetLanguageText argument is the default caption used
                    ' when no translation exists.
                    cmdAddWorkGroup.Text = EasyUser.GetLanguageText("MainWin.EasyMenu.Folder.cmdAddWorkGroup", "添加工作组(&G)")
                    cmdAddWorkGroup.Visible = True
                    cmdEditWorkGroup.Visible = False
                    cmdDelWorkGroup.Visible = False
                    cmdAddWorkItem.Text = EasyUser.GetLanguageText("MainWin.EasyMenu.Folder.cmdAddWorkItem", "添加工作任务(&A)")
                    cmdAddWorkItem.Visible = True
                    cmdDelWorkItem.Visible = False
                    cmdWorkItemMgr.Text = EasyUser.GetLanguageText("MainWin.EasyMenu.Folder.cmdWorkItemMgr", "管理工作任务(&M)")
                    cmdWorkItemMgr.Visible = True
                    C1ContextMenu1.ShowContextMenu(TreeView1, New System.Drawing.Point(e.X, e.Y))
                Case "User2"
                    cmdAddWorkGroup.Text = EasyUser.GetLanguageText("MainWin.EasyMenu.Folder.cmdAddWorkGroup2", "添加报表组(&G)")
                    cmdAddWorkGroup.Visible = True
                    cmdEditWorkGroup.Visible = False
                    cmdDelWorkGroup.Visible = False
                    cmdAddWorkItem.Text = EasyUser.GetLanguageText("MainWin.EasyMenu.Folder.cmdAddWorkItem2", "添加报表(&A)")
                    cmdAddWorkItem.Visible = True
                    cmdDelWorkItem.Visible = False
                    cmdWorkItemMgr.Text = EasyUser.GetLanguageText("MainWin.EasyMenu.Folder.cmdWorkItemMgr2", "管理报表(&M)")
                    cmdWorkItemMgr.Visible = True
                    C1ContextMenu1.ShowContextMenu(TreeView1, New System.Drawing.Point(e.X, e.Y))
                End Select
            Else
				' Select Case True takes the first Tag prefix that matches. Group tags are
				' compared on 11 characters and item tags on 10. Nodes with other tags, such as
				' "Report:" or "R-Group:", show no menu.
				Select Case True
				Case Strings.Left(TreeView1.SelectedNode.Tag, 11) = "User1-Group"
                    ' Group nodes offer add, edit and delete group, plus add item and manage
                    ' items.
                    cmdAddWorkGroup.Text = EasyUser.GetLanguageText("MainWin.EasyMenu.Folder.cmdAddWorkGroup", "添加工作组(&G)")
                    cmdAddWorkGroup.Visible = True
                    cmdEditWorkGroup.Text = EasyUser.GetLanguageText("MainWin.EasyMenu.Folder.cmdEditWorkGroup", "修改工作组(&E)")
                    cmdEditWorkGroup.Visible = True
                    cmdDelWorkGroup.Text = EasyUser.GetLanguageText("MainWin.EasyMenu.Folder.cmdDelWorkGroup", "删除工作组(&D)")
                    cmdDelWorkGroup.Visible = True
                    cmdAddWorkItem.Text = EasyUser.GetLanguageText("MainWin.EasyMenu.Folder.cmdAddWorkItem", "添加工作任务(&A)")
                    cmdAddWorkItem.Visible = True
                    cmdDelWorkItem.Visible = False
                    cmdWorkItemMgr.Text = EasyUser.GetLanguageText("MainWin.EasyMenu.Folder.cmdWorkItemMgr", "管理工作任务(&M)")
                    cmdWorkItemMgr.Visible = True
                    C1ContextMenu1.ShowContextMenu(TreeView1, New System.Drawing.Point(e.X, e.Y))
                Case Strings.Left(TreeView1.SelectedNode.Tag, 11) = "User2-Group"
                    cmdAddWorkGroup.Text = EasyUser.GetLanguageText("MainWin.EasyMenu.Folder.cmdAddWorkGroup2", "添加报表组(&G)")
                    cmdAddWorkGroup.Visible = True
                    cmdEditWorkGroup.Text = EasyUser.GetLanguageText("MainWin.EasyMenu.Folder.cmdEditWorkGroup2", "修改报表组(&E)")
                    cmdEditWorkGroup.Visible = True
                    cmdDelWorkGroup.Text = EasyUser.GetLanguageText("MainWin.EasyMenu.Folder.cmdDelWorkGroup2", "删除报表组(&D)")
                    cmdDelWorkGroup.Visible = True
                    cmdAddWorkItem.Text = EasyUser.GetLanguageText("MainWin.EasyMenu.Folder.cmdAddWorkItem2", "添加报表(&A)")
                    cmdAddWorkItem.Visible = True
                    cmdDelWorkItem.Visible = False
                    cmdWorkItemMgr.Text = EasyUser.GetLanguageText("MainWin.EasyMenu.Folder.cmdWorkItemMgr2", "管理报表(&M)")
                    cmdWorkItemMgr.Visible = True
                    C1ContextMenu1.ShowContextMenu(TreeView1, New System.Drawing.Point(e.X, e.Y))
                Case Strings.Left(TreeView1.SelectedNode.Tag, 10) = "User1-Item"
                    ' Item nodes hide every command except delete item.
                    cmdAddWorkGroup.Visible = False
                    cmdEditWorkGroup.Visible = False
                    cmdDelWorkGroup.Visible = False
                    cmdAddWorkItem.Visible = False
                    cmdDelWorkItem.Text = EasyUser.GetLanguageText("MainWin.EasyMenu.Folder.cmdDelWorkItem", "删除工作任务(&D)")
                    cmdDelWorkItem.Visible = True
                    cmdWorkItemMgr.Visible = False
                    C1ContextMenu1.ShowContextMenu(TreeView1, New System.Drawing.Point(e.X, e.Y))
                ' Same as the User1 item case, but with the report captions.
                Case Strings.Left(TreeView1.SelectedNode.Tag, 10) = "User2-Item"
                    cmdAddWorkGroup.Visible = False
                    cmdEditWorkGroup.Visible = False
                    cmdDelWorkGroup.Visible = False
                    cmdAddWorkItem.Visible = False
                    cmdDelWorkItem.Text = EasyUser.GetLanguageText("MainWin.EasyMenu.Folder.cmdDelWorkItem2", "删除报表(&D)")
                    cmdDelWorkItem.Visible = True
                    cmdWorkItemMgr.Visible = False
                    C1ContextMenu1.ShowContextMenu(TreeView1, New System.Drawing.Point(e.X, e.Y))
                End Select
            End If
        End If
    End Sub

End Class
