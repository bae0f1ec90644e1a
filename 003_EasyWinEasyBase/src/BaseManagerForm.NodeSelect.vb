' Rebuilds the data grid, its SQL source and its commands whenever a node in the tree is selected.
' Top-level and group nodes hand off to FillGridBasic or FillGridAss, while leaf nodes of kind "B"
' or "A" are handled here. For "B", a change of table (tracked by CurGridID) triggers a full
' rebuild from metadata. The columns, joins and view-protection filters come from t_ItemPropDesc
' and are kept in SourceString, and the toolbar and context-menu commands come from t_itemcommand.
' Every selection then adds node, disabled, plugin and attached filters to SourceString before
' retrieving. For "A", a fixed four-column grid over t_SubMessage is filtered by type.
Imports System.IO


Partial Public Class BaseManagerForm
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' The first "|" piece of the node tag holds the kind letter, then a mode digit, then the item
	''' class ID from the third character on. The second piece is a numeric parent ID and the third
	''' is a node-key prefix. For example, "B1100|7|001." gives kind B, mode 1, EID "100", parent 7
	''' and prefix "001.".
	''' </summary>
	Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
		Dim i As Integer
		Dim EID As String
		Dim ssql As String
		Dim sFilter As String
		Dim sWhere As String
		Dim sQuery As String
		Dim curTableName As String '当前表名
		Dim GroupTableName As String '分组表名
		Dim TempFrom As String
		Dim sOrderBy As String
		Dim dt As DataTable
		Dim L_FDataStyle As Short
		Dim CurFilter As String
		Dim ahd As EventHandler.BasicOnRetrieveDataEventArgs
		Dim FCmdName As String
		Dim iSqlPos As Integer
		Dim iLocalPos As Integer
		Dim sExpress As String

		' The status strip is refreshed right away so the message shows before the blocking
		' queries run; it is reset to the ready text at the end.
		stbState.Text = EasyUser.GetLanguageText("Basic.frmBase.StatusBar.stbState2", "正在查询数据...")
		StatusStrip1.Refresh()

		Grid.Styles.Highlight.ForeColor = System.Drawing.Color.Black

		' A top-level node has no class of its own, so import, export and option are disabled and
		' the whole basic or assistant list is filled with an empty group argument.
		If e.Node.Parent Is Nothing Then
			cmdImport.Enabled = False
			cmdExport.Enabled = False
			cmdOption.Enabled = False
			Select Case e.Node.Tag
				Case "B"
					FillGridBasic("")
				Case "A"
					FillGridAss("")
			End Select
		Else
			' Group nodes tagged "GB"/"GA" pass the second tag piece to the fill routines as the
			' group key.
			If Strings.Left(e.Node.Tag, 2) = "GB" Then
				FillGridBasic(EasyFC.GetSubString(e.Node.Tag, "|", 2))
			ElseIf Strings.Left(e.Node.Tag, 2) = "GA" Then
				FillGridAss(EasyFC.GetSubString(e.Node.Tag, "|", 2))
			Else
				' Drops the kind letter and mode digit; "B1100" yields EID "100".
				EID = Mid(EasyFC.GetSubString(e.Node.Tag, "|", 1), 3)

				Select Case Strings.Left(e.Node.Tag, 1)
					Case "B"

						lblLeft.Text = EasyUser.GetLanguageText("Basic.Basic", "基础资料")

						lblRight.Text = EasyUser.GetLanguageText("Basic.frmBase.StatusBar.stbState2", "正在查询数据...")
						lblRight.Refresh()
						' Both table names are read again on every selection because the
						' column-rebuild check below compares the current table with CurGridID.
						curTableName = CnnMain.GetSingleValue("Select FSQLTableName from t_itemclass where FItemClassID='" & EID & "'")
						GroupTableName = CnnMain.GetSingleValue("Select FGroupTableName from t_itemclass where FItemClassID='" & EID & "'")

						Grid.Redraw = False
						' The layout, SourceString and commands are rebuilt only when moving to a
						' different table. Selecting another node of the same class reuses them
						' and only changes the node filter further down.
						If CurGridID <> "EasyBase-" & curTableName Then
							'清除附加过滤条件
							AttachFilterSQL = ""
							' Attached filter, description and order come from earlier selections
							' and belong to the previous table, so they are cleared here.
							AttachFilterDesc = ""
							AttachOrderBy = ""
							'删除原来的显示构成查询语句的查询参数窗体上的参数控件(将所有的参数变成null)
							Me.FilterParameters = Nothing

							'读取是否显示全部级次
							ShowAllLever = IIf(Val(EasyUser.ReadLocalValue("EasyBase-ShowAllLever-" & EID, 1)) = 1, True, False)
							'读取是否显示所有数据
							ShowDisabled = IIf(Val(EasyUser.ReadLocalValue("EasyBase-ShowDisabled-" & EID, 1)) = 1, True, False)
							'是否显示所有级次的全名称
							ShowNodeDataFullPath = IIf(Val(EasyUser.ReadLocalValue("EasyBase-ShowNodeDataFullPath-" & EID, 1)) = 1, True, False)

							' ssql gathers the SELECT list, TempFrom the FROM plus joins and
							' sWhere the protection conditions. sWhere starts as Nothing, which VB
							' treats as equal to "", so the first condition added begins with "
							' Where ".
							ssql = "Select "
							TempFrom = "From " & curTableName
							'出现以下语句的时候，说明当前用户使用的语言不是默认的语言
							If EasyUser.IsDefaultLanguage Then
								' Image and document properties are skipped unless FImageStoreType
								' is 1. For a non-default language, FName is replaced by
								' t_LanguageData text keyed "table.column" with class 1.
								sQuery = "Select * from t_ItemPropDesc Where FItemClassID='" & EID & "' and (FDataType<>'图像' and FDataType<>'文档' or FImageStoreType=1) Order by FIndex"
							Else
								sQuery = "Select IsNull(l.FText,a.FName) as FName,a.* from t_ItemPropDesc a left outer join t_LanguageData l on l.FKey='" & curTableName & ".'+a.FSQLColumnName And l.FLanguageName='" & EasyUser.Language & "' And l.FClass=1 Where a.FItemClassID='" & EID & "' and (a.FDataType<>'图像' and a.FDataType<>'文档' or a.FImageStoreType=1) Order by a.FIndex"
							End If
							dt = CnnMain.GetDataTable(sQuery)

							Grid.Cols.Clear()

							Grid.ShowFooter = False

							' Grid column i is tied to metadata row i, so captions, field names
							' and the SELECT list stay in the same FIndex order.
							For i = 0 To dt.Rows.Count - 1
								Grid.Cols.Add()
								' An FExpress containing "sql:" marks a computed column; otherwise
								' the column is either plain or a lookup.
								iSqlPos = InStr(LCase(dt.Rows(i)("FExpress")), "sql:")
								If iSqlPos = 0 Then
									' A property with no source table, or whose source field is
									' fname, is read directly from the main table.
									If Trim(EasyFC.IsNull(dt.Rows(i)("FSrcTable"), "", "", False)) = "" OrElse LCase(Trim(dt.Rows(i)("FSrcField"))) = "fname" Then
										' In mode 1 with full-path display on, the FName column is
										' taken from FFullName but still aliased FName. The GoTo
										' skips the plain append so the column is not listed
										' twice.
										If Val(Mid(EasyFC.GetSubString(e.Node.Tag, "|", 1), 2, 1)) = 1 AndAlso ShowNodeDataFullPath Then '是全路径ID
											If LCase(dt.Rows(i)("FSQLColumnName")) = "fname" Then
												ssql = ssql & curTableName & ".FFullName as FName,"
												GoTo EX:
											End If
										End If
										ssql = ssql & curTableName & "." & dt.Rows(i)("FSQLColumnName") & ","
EX:
										Grid.Cols(i).FieldName = dt.Rows(i)("FSQLColumnName")
										Select Case dt.Rows(i)("FDataType")
											Case "整数", "实数", "货币"
												Grid.Cols(i).FieldType = EasyGrid.Column.FieldTypeEnum.Numeric '2 : 数值型数据
												Grid.Cols(i).TextAlign = EasyGrid.Column.AlignEnum.Right
											Case "日期"
												Grid.Cols(i).FieldType = EasyGrid.Column.FieldTypeEnum.[Date]
											Case "逻辑"
												Grid.Cols(i).FieldType = EasyGrid.Column.FieldTypeEnum.[Boolean]
												Grid.Cols(i).TextAlign = EasyGrid.Column.AlignEnum.Center
											Case "颜色"
												Grid.Cols(i).FieldType = EasyGrid.Column.FieldTypeEnum.Color
											Case "图像"
												Grid.Cols(i).DB_EditorType = 1
												Grid.Cols(i).DB_TempAttachFilter = dt.Rows(i)("FImageServerStorePath")
												Grid.Cols(i).FieldType = EasyGrid.Column.FieldTypeEnum.Image
												Grid.Cols(i).TextAlign = EasyGrid.Column.AlignEnum.Left
											Case "文档"
												Grid.Cols(i).DB_EditorType = 1
												Grid.Cols(i).DB_TempAttachFilter = dt.Rows(i)("FImageServerStorePath")
												Grid.Cols(i).FieldType = EasyGrid.Column.FieldTypeEnum.Document
										End Select
									Else
										' CurFilter serves as the join alias and FCmdName as the
										' output alias. FParentID with source field FID and
										' display field FName gives "FParentID_FID.FName As
										' FParentID_FName".
										CurFilter = Trim(dt.Rows(i)("FSQLColumnName")) & "_" & Trim(dt.Rows(i)("FSrcField"))
										FCmdName = Trim(dt.Rows(i)("FSQLColumnName")) & "_" & Trim(dt.Rows(i)("FDisplayField"))
										If ShowNodeDataFullPath Then '是全路径ID
											' For the parent column, FFullName is shown when the
											' source is t_itemgroup, or in mode 1 when the source
											' is the class's own table, or when the source is not
											' t_itemgroup and the group table's class has
											' FDataStyle 1.
											If LCase(dt.Rows(i)("FSQLColumnName")) = "fparentid" AndAlso (LCase(Trim(dt.Rows(i)("FSrcTable"))) = "t_itemgroup" Or (Val(Mid(EasyFC.GetSubString(e.Node.Tag, "|", 1), 2, 1)) = 1 AndAlso LCase(Trim(dt.Rows(i)("FSrcTable"))) = LCase(curTableName)) Or Not (LCase(Trim(dt.Rows(i)("FSrcTable"))) = "t_itemgroup") AndAlso CnnMain.GetSingleValue("Select FDataStyle from t_ItemClass Where FSQLTableName='" & GroupTableName & "'") = 1) Then
												ssql = ssql & CurFilter & ".FFullName As " & FCmdName & ","
											Else
												ssql = ssql & CurFilter & "." & dt.Rows(i)("FDisplayField") & " As " & FCmdName & ","
											End If
										Else
											ssql = ssql & CurFilter & "." & dt.Rows(i)("FDisplayField") & " As " & FCmdName & ","
										End If
										' A parent column pointing at the group table joins it. A
										' group table that is t_itemgroup or has FDataStyle 1 also
										' supplies FNodeKey, and its alias is saved in
										' grouptablename_alias for the node-key filter below.
										If LCase(dt.Rows(i)("FSQLColumnName")) = "fparentid" AndAlso LCase(Trim(dt.Rows(i)("FSrcTable"))) = LCase(GroupTableName) Then
											TempFrom = TempFrom & " Left Outer Join " & dt.Rows(i)("FSrcTable") & " " & CurFilter & " On " & curTableName & "." & dt.Rows(i)("FSQLColumnName") & "=" & CurFilter & "." & dt.Rows(i)("FSrcField")
											If LCase(GroupTableName) = "t_itemgroup" Or (CnnMain.GetSingleValue("Select FDataStyle from t_ItemClass Where FSQLTableName='" & GroupTableName & "'") = 1) Then
												ssql = ssql & CurFilter & ".FNodeKey,"
												grouptablename_alias = CurFilter
												L_FDataStyle = CnnMain.GetSingleValue("select FRecordViewProtect from t_ItemClass Where FItemClassID='" & EID & "'")
												' With the class's FRecordViewProtect at 1, rows at
												' the root (FParentID=0) or in a group the user may
												' view pass.
												If L_FDataStyle = 1 Then
													sWhere = sWhere & IIf(sWhere = "", " Where ", " And ") & "(" & curTableName & ".FParentID=0 Or dbo.OperateAllow(" & grouptablename_alias & ".FViewableUsers," & UserID & ")=1)"
												End If
											Else
												' Any other group table is chained to t_ItemGroup
												' through its own FParentID, and t_ItemGroup becomes
												' the alias. Protection level 1 checks t_ItemGroup's
												' viewers and level 2 checks the group record's
												' viewers.
												TempFrom = TempFrom & " Left Outer Join t_ItemGroup " & " On " & CurFilter & "." & dt.Rows(i)("FSQLColumnName") & "=t_ItemGroup.FID"
												grouptablename_alias = "t_ItemGroup"
												L_FDataStyle = CnnMain.GetSingleValue("select FRecordViewProtect from t_ItemClass Where FSQLTableName='" & GroupTableName & "'")
												If L_FDataStyle = 1 Then
													sWhere = sWhere & IIf(sWhere = "", " Where ", " And ") & "(" & curTableName & ".FParentID=0 Or " & CurFilter & ".FParentID=0 Or dbo.OperateAllow(" & grouptablename_alias & ".FViewableUsers," & UserID & ")=1)"
												ElseIf L_FDataStyle = 2 Then
													sWhere = sWhere & IIf(sWhere = "", " Where ", " And ") & "(" & curTableName & ".FParentID=0 Or " & CurFilter & ".FParentID=0 Or dbo.OperateAllow(" & CurFilter & ".FViewableUsers," & UserID & ")=1)"
												End If
											End If
										Else
											' An ordinary lookup column becomes a left join on the
											' source field.
											TempFrom = TempFrom & " Left Outer Join " & dt.Rows(i)("FSrcTable") & " " & CurFilter & " On " & curTableName & "." & dt.Rows(i)("FSQLColumnName") & "=" & CurFilter & "." & dt.Rows(i)("FSrcField")
											' The join is filtered only when the target is another
											' table flagged with FRelDataProtectMap and that
											' table's class protection is 2. Rows with no linked
											' record (FID Is Null) still pass.
											If LCase(dt.Rows(i)("FSrcTable")) <> LCase(curTableName) AndAlso dt.Rows(i)("FRelDataProtectMap") Then
												If CnnMain.GetSingleValue("Select FRecordViewProtect from t_ItemClass Where FSQLTableName='" & dt.Rows(i)("FSrcTable") & "'") = 2 Then
													sWhere = sWhere & IIf(sWhere = "", " Where ", " And ") & "(" & CurFilter & ".FID Is Null Or dbo.OperateAllow(" & CurFilter & ".FViewableUsers," & UserID & ")=1)"
												End If
											End If
										End If
										Grid.Cols(i).FieldName = FCmdName
									End If
								Else
									' The expression runs from just after "sql:" to the end, or up
									' to "local:" when that comes later. For "sql:a+b local:x",
									' iSqlPos=1 and iLocalPos=9, which gives Mid(...,5,4) = "a+b
									' ".
									iLocalPos = InStr(LCase(dt.Rows(i)("FExpress")), "local:")
									If iSqlPos > iLocalPos Or iLocalPos = 0 Then
										sExpress = Mid(dt.Rows(i)("FExpress"), iSqlPos + 4)
									Else
										sExpress = Mid(dt.Rows(i)("FExpress"), iSqlPos + 4, iLocalPos - iSqlPos - 4)
									End If

									ssql = ssql & sExpress & " As " & dt.Rows(i)("FSQLColumnName") & ","
									Grid.Cols(i).FieldName = dt.Rows(i)("FSQLColumnName")

									Select Case dt.Rows(i)("FDataType")
										Case "整数", "实数", "货币"
											Grid.Cols(i).FieldType = EasyGrid.Column.FieldTypeEnum.Numeric '2 : 数值型数据
											Grid.Cols(i).TextAlign = EasyGrid.Column.AlignEnum.Right
										Case "日期"
											Grid.Cols(i).FieldType = EasyGrid.Column.FieldTypeEnum.[Date]
										Case "逻辑"
											Grid.Cols(i).FieldType = EasyGrid.Column.FieldTypeEnum.[Boolean]
											Grid.Cols(i).TextAlign = EasyGrid.Column.AlignEnum.Center
										Case "颜色"
											Grid.Cols(i).FieldType = EasyGrid.Column.FieldTypeEnum.Color
									End Select
								End If
								Grid.Cols(i).Caption = dt.Rows(i)("FName")
								' A protected property is visible only if it is marked visible and
								' the user passes CheckEnabled on its viewer list; unprotected
								' ones follow FVisible alone.
								If dt.Rows(i)("FProtect") Then
									If Not dt.Rows(i)("FVisible") OrElse Not EasyUser.CheckEnabled(dt.Rows(i)("FViewableUsers"), 0) Then
										Grid.Cols(i).Visible = False
									Else
										Grid.Cols(i).Visible = True
									End If
								Else
									Grid.Cols(i).Visible = dt.Rows(i)("FVisible")
								End If
								' Visible2 copies Visible except for FID and FDisabled, and for
								' FCheck when FPropType is 0; those keep whatever Visible2 they
								' had.
								Select Case dt.Rows(i)("FSQLColumnName")
									Case "FID", "FDisabled" '将内码、禁用置为隐含，2为隐含列
									Case "FCheck"
										If dt.Rows(i)("FPropType") > 0 Then
											Grid.Cols(i).Visible2 = Grid.Cols(i).Visible
										End If
									Case Else
										Grid.Cols(i).Visible2 = Grid.Cols(i).Visible
								End Select
								' This runs after Visible2 is copied, so image and document
								' columns are hidden while their Visible2 can remain true.
								Select Case dt.Rows(i)("FDataType")
									Case "图像", "文档" '图像字段隐含
										Grid.Cols(i).Visible = False
								End Select
							Next i

							dt.Dispose()
							dt = Nothing

							' Protection level 2 on the class itself restricts each main-table row
							' to users OperateAllow accepts.
							If CnnMain.GetSingleValue("select FRecordViewProtect from t_ItemClass Where FItemClassID='" & EID & "'") = 2 Then '检查该类资料本身的数据是否受保护
								sWhere = sWhere & IIf(sWhere = "", " Where ", " And ") & "dbo.OperateAllow(" & curTableName & ".FViewableUsers," & UserID & ")=1"
							End If
							' The first two metadata columns by FIndex are always hidden.
							Grid.Cols(0).Visible = False
							Grid.Cols(1).Visible = False

							' The trailing comma is cut from the select list. SourceString keeps
							' the query without node filters or ordering so later selections in
							' the same class can reuse it.
							SourceString = Strings.Left(ssql, Len(ssql) - 1) & " " & TempFrom & sWhere
							Grid.UpdateTableName = curTableName

							Grid.Connection = CnnAccount
							' Commands added for the previous class are removed before this
							' class's commands are loaded.
							RemoveUDFCommand()

							If EasyUser.IsDefaultLanguage Then
								sQuery = "Select * from t_itemcommand Where FItemClassID='" & EID & "'" & " And FForm=0 And FUsed=1 Order by FMenuIndex,FContextMenuIndex,FButtonIndex,FIndex"
							Else
								sQuery = "Select a.*,isnull(l.FText,a.FCommandText) as FCommandText_l,isnull(l2.FText,a.FButtonText) as FButtonText_l,isnull(l3.FText,a.FToolTipText) as FToolTipText_l,isnull(l4.FText,a.FContextMenuText) as FContextMenuText_l,isnull(l5.FText,a.FDisabledPrompt) as FDisabledPrompt_l from t_itemcommand a left outer join t_LanguageData l on 't_itemcommand." & EID & ".'+FCommandName+'.FCommandText'=l.FKey And l.FLanguageName='" & EasyUser.Language & "' " & "left outer join t_LanguageData l2 on 't_itemcommand." & EID & ".'+FCommandName+'.FButtonText'=l2.FKey And l2.FLanguageName='" & EasyUser.Language & "' " & "left outer join t_LanguageData l3 on 't_itemcommand." & EID & ".'+FCommandName+'.FToolTipText'=l3.FKey And l3.FLanguageName='" & EasyUser.Language & "' " & "left outer join t_LanguageData l4 on 't_itemcommand." & EID & ".'+FCommandName+'.FContextMenuText'=l4.FKey And l4.FLanguageName='" & EasyUser.Language & "' " & "left outer join t_LanguageData l5 on 't_itemcommand." & EID & ".'+FCommandName+'.FDisabledPrompt'=l5.FKey And l5.FLanguageName='" & EasyUser.Language & "' " & "Where a.FItemClassID='" & EID & "'" & " And a.FForm=0 And a.FUsed=1 Order by a.FMenuIndex,a.FContextMenuIndex,a.FButtonIndex,a.FIndex"
							End If

							'设置工具栏按钮
							dt = CnnMain.GetDataTable(sQuery)
							For Each rs As DataRow In dt.Rows
								' A non-negative FCommandClass creates a new command. A negative
								' one looks up an existing command by name and only replaces its
								' Category with the enabled expression and the disabled prompt.
								If rs("FCommandClass") >= 0 Then
									Dim objCmd As New C1.Win.C1Command.C1Command
									objCmd.Name = rs("FCommandName")
									If EasyUser.IsDefaultLanguage Then
										objCmd.Text = rs("FCommandText")
									Else
										If rs.Item("FCommandText_l") <> "" Then
											objCmd.Text = rs.Item("FCommandText_l")
										End If
									End If
									' Category packs tab-separated fields in this order: "Design:"
									' plus the class, the visible expression, the enabled
									' expression, the disabled prompt (translated when available)
									' and FProtect.
									objCmd.Category = "Design:" & rs("FCommandClass") & vbTab & rs("FVisibleExpress") & vbTab & rs("FEnabledExpress") & vbTab
									If EasyUser.IsDefaultLanguage Then
										objCmd.Category = objCmd.Category & rs("FDisabledPrompt")
									Else
										If rs.Item("FDisabledPrompt_l") <> "" Then
											objCmd.Category = objCmd.Category & rs.Item("FDisabledPrompt_l")
										Else
											objCmd.Category = objCmd.Category & rs("FDisabledPrompt")
										End If
									End If
									objCmd.Category = objCmd.Category & vbTab & rs("FProtect")
									Dim byteArray As Byte()
									Dim stream As MemoryStream
									If Not IsDBNull(rs("FIcon")) Then
										byteArray = rs("FIcon")
										stream = New MemoryStream(byteArray)
										' Icon bytes from the database are loaded as a 16x16 icon.
										objCmd.Icon = New System.Drawing.Icon(stream, 16, 16)
										byteArray = Nothing
										stream = Nothing
									End If
									C1CommandHolder1.Commands.Add(objCmd)

									' A toolbar button is made only when button text is set. With
									' FButtonIndexName, ModCommand.C1ToolBar locates that button
									' and sets ModCommand.Index, and the new link goes right after
									' it. Otherwise it goes to position 0, and any position past
									' the end is clamped to Count.
									If Trim(rs("FButtonText")) <> "" Then
										Dim iPos As Integer
										Dim IconLink As New C1.Win.C1Command.C1CommandLink(objCmd)
										If EasyUser.IsDefaultLanguage Then
											IconLink.Text = rs("FButtonText")
											IconLink.ToolTipText = rs("FToolTipText")
										Else
											If rs.Item("FButtonText_l") <> "" Then
												IconLink.Text = rs.Item("FButtonText_l")
											End If
											If rs.Item("FToolTipText_l") <> "" Then
												IconLink.ToolTipText = rs.Item("FToolTipText_l")
											End If
										End If
										IconLink.Delimiter = rs("FButtonDelimiter")
										iPos = 0
										If rs.Item("FButtonIndexName") <> "" Then
											ModCommand.C1ToolBar(Me, rs.Item("FButtonIndexName"))
											iPos = ModCommand.Index + 1
										End If
										Me.C1ToolBar1.CommandLinks.Insert(IIf(iPos <= Me.C1ToolBar1.CommandLinks.Count, iPos, Me.C1ToolBar1.CommandLinks.Count), IconLink)
									End If
									If Trim(rs("FContextMenuText")) <> "" Then
										Dim ContextLink As New C1.Win.C1Command.C1CommandLink(objCmd)
										If EasyUser.IsDefaultLanguage Then
											ContextLink.Text = rs("FContextMenuText")
										Else
											If rs.Item("FContextMenuText_l") <> "" Then
												ContextLink.Text = rs.Item("FContextMenuText_l")
											End If
										End If
										ContextLink.Delimiter = rs("FContextMenuDelimiter")
										' The context-menu position is FContextMenuIndex, clamped
										' to the current link count.
										Me.C1ContextMenu1.CommandLinks.Insert(IIf(rs("FContextMenuIndex") <= Me.C1ContextMenu1.CommandLinks.Count, rs("FContextMenuIndex"), Me.C1ContextMenu1.CommandLinks.Count), ContextLink)
									End If
								Else
									Dim objCmd As C1.Win.C1Command.C1Command = Me.C1CommandHolder1.Commands.Item(rs("FCommandName"))
									objCmd.Category = rs("FEnabledExpress") & vbTab
									If EasyUser.IsDefaultLanguage Then
										objCmd.Category = objCmd.Category & rs("FDisabledPrompt")
									Else
										If rs.Item("FDisabledPrompt_l") <> "" Then
											objCmd.Category = objCmd.Category & rs.Item("FDisabledPrompt_l")
										Else
											objCmd.Category = objCmd.Category & rs("FDisabledPrompt")
										End If
									End If
								End If
							Next rs
							dt.Dispose()
							dt = Nothing

							'将原来的BaseManagerForm_Load事件向所有插件发送事件
							Dim ieh As New EventHandler.BasicManagerFormInsertCommandEventArgs
							ieh._ItemClassID = EID
							IEventHandler._BasicManagerFormInsertCommand(Me, ieh)
							ieh = Nothing
						End If

						' Plugins may return an extra filter on every selection. If none is
						' returned, sFilter stays Nothing and Trim gives "", so no clause is
						' added.
						ahd = New EventHandler.BasicOnRetrieveDataEventArgs
						ahd._ItemClassID = EID
						ahd._TableName = curTableName
						IEventHandler._BasicOnRetrieveData(ahd)
						If ahd.AttachFilter <> "" Then
							sFilter = ahd.AttachFilter
						End If
						ahd = Nothing

						' sOrderBy holds the connector: " Where " when SourceString has no WHERE
						' yet, " And " otherwise.
						i = EasyWhere.FindSQLWhere(SourceString)
						If i = 0 Then
							sOrderBy = " Where "
						Else
							sOrderBy = " And "
						End If

						' Showing all levels filters by node-key prefix or parent ID depending on
						' the mode digit. Showing one level always filters by FParentID.
						If ShowAllLever Then '显示全部级次
							' When EasyFC.GetSubStringN gives 1 for the tag, no node restriction
							' is added, only the disabled and attached conditions. "1=1" keeps the
							' connector valid when disabled rows are shown.
							If EasyFC.GetSubStringN(e.Node.Tag, "|") = 1 Then
								If Not ShowDisabled Then '不显示已禁用数据
									Grid.SourceString = SourceString & sOrderBy & curTableName & ".FDisabled=0"
									Grid.SourceString = Grid.SourceString & IIf(Not Trim(sFilter) = "", " And (" & sFilter & ")", "") & IIf(Not AttachFilterSQL = "", " And " & AttachFilterSQL, "") & " Order by " & IIf(AttachOrderBy = "", curTableName & ".FCode", AttachOrderBy)
								Else
									Grid.SourceString = SourceString & sOrderBy & "1=1"
									Grid.SourceString = Grid.SourceString & IIf(Not Trim(sFilter) = "", " And (" & sFilter & ")", "") & IIf(Not AttachFilterSQL = "", " And " & AttachFilterSQL, "") & " Order by " & IIf(AttachOrderBy = "", curTableName & ".FCode", AttachOrderBy)
								End If
							Else
								Select Case Val(Mid(EasyFC.GetSubString(e.Node.Tag, "|", 1), 2, 1))
									Case 0, 2
										' Modes 0 and 2 match the prefix on the joined group
										' table's key. With "B0100|7|001." this gives
										' "grouptablename_alias.FNodeKey Like '001.%'".
										Grid.SourceString = SourceString & sOrderBy & grouptablename_alias & ".FNodeKey Like '" & EasyFC.GetSubString(e.Node.Tag, "|", 3) & "%'" & IIf(ShowDisabled, "", " And " & curTableName & ".FDisabled=0") & IIf(Trim(sFilter) = "", "", " And (" & sFilter & ")") & IIf(AttachFilterSQL = "", "", " And " & AttachFilterSQL) & " Order by " & IIf(AttachOrderBy = "", curTableName & ".FCode", AttachOrderBy)
									Case 1
										Grid.SourceString = SourceString & sOrderBy & curTableName & ".FNodeKey Like '" & EasyFC.GetSubString(e.Node.Tag, "|", 3) & "%'" & IIf(ShowDisabled, "", " And " & curTableName & ".FDisabled=0") & IIf(Not Trim(sFilter) = "", " And (" & sFilter & ")", "") & IIf(Not AttachFilterSQL = "", " And " & AttachFilterSQL, "") & " Order by " & IIf(AttachOrderBy = "", curTableName & ".FCode", AttachOrderBy)
									Case 3
										' Mode 3 lists the direct children of the parent ID in the
										' second piece.
										Grid.SourceString = SourceString & sOrderBy & curTableName & ".FParentID=" & Val(EasyFC.GetSubString(e.Node.Tag, "|", 2)) & IIf(ShowDisabled, "", " And " & curTableName & ".FDisabled=0") & IIf(Not Trim(sFilter) = "", " And (" & sFilter & ")", "") & IIf(Not AttachFilterSQL = "", " And " & AttachFilterSQL, "") & " Order by " & IIf(AttachOrderBy = "", curTableName & ".FCode", AttachOrderBy)
								End Select
							End If
						Else '只显示lowlever级次
							' Mode 2 uses FParentID=-1 in single-level view; the other modes use
							' the tag's parent ID. Every branch orders by FCode unless
							' AttachOrderBy is set.
							If Val(Mid(EasyFC.GetSubString(e.Node.Tag, "|", 1), 2, 1)) <> 2 Then
								Grid.SourceString = SourceString & sOrderBy & curTableName & ".FParentID=" & Val(EasyFC.GetSubString(e.Node.Tag, "|", 2)) & IIf(ShowDisabled, "", " And " & curTableName & ".FDisabled=0") & IIf(Not Trim(sFilter) = "", " And (" & sFilter & ")", "") & IIf(Not AttachFilterSQL = "", " And " & AttachFilterSQL, "") & " Order by " & IIf(AttachOrderBy = "", curTableName & ".FCode", AttachOrderBy)
							Else
								Grid.SourceString = SourceString & sOrderBy & curTableName & ".FParentID=-1" & IIf(ShowDisabled, "", " And " & curTableName & ".FDisabled=0") & IIf(Not Trim(sFilter) = "", " And (" & sFilter & ")", "") & IIf(Not AttachFilterSQL = "", " And " & AttachFilterSQL, "") & " Order by " & IIf(AttachOrderBy = "", curTableName & ".FCode", AttachOrderBy)
							End If
						End If
						' Within this branch the node always has a parent, so the label shows the
						' node text, followed by " 并且 " and AttachFilterDesc when that is set.
						Me.lblRight.Tag = "[" & IIf(AttachFilterDesc = "" OrElse Not (e.Node.Parent Is Nothing), e.Node.Text & IIf(Not AttachFilterDesc = "", " 并且 " & AttachFilterDesc, ""), AttachFilterDesc) & "]" & EasyUser.GetLanguageText("Basic.frmBase.String1", "的内容——共计： ")
						' Without view rights the grid is emptied and the label shows a count of
						' 0.
						If EasyUser.CheckEnabledBasicClass(EID, Easy.Win.EasyUser.Operate1Enum.View, False, True, 0) Then
							Grid.Retrieve()
						Else
							Grid.Rows.Count = 0
							SetEditMenu()
							lblRight.Text = "[" & IIf(AttachFilterDesc = "" OrElse Not (e.Node.Parent Is Nothing), e.Node.Text & IIf(Not AttachFilterDesc = "", " 并且 " & AttachFilterDesc, ""), AttachFilterDesc) & "]" & EasyUser.GetLanguageText("Basic.frmBase.String1", "的内容——共计： ") & Grid.Rows.Count & EasyUser.GetLanguageText("Basic.frmBase.String2", " 条记录")
						End If
						' CurGridID changes only after retrieval, so the check at the start of the
						' rebuild saw the old table. Hiding FID, auto-sizing, saved settings and
						' the filter row are applied once per table switch.
						If CurGridID <> "EasyBase-" & curTableName Then
							CurGridID = "EasyBase-" & curTableName
							Grid.Cols("FID").Visible = False
							Grid.AutoSizeCols(False)
							EasyUser.ReadGridSetting(Grid, CurGridID)
							Grid.SetFilterRow()
						End If
						Grid.Redraw = True

						cmdImport.Enabled = True
						cmdExport.Enabled = True
						cmdOption.Enabled = True

					Case "A"

						cmdImport.Enabled = True
						cmdExport.Enabled = True
						cmdOption.Enabled = True

						lblLeft.Text = EasyUser.GetLanguageText("Basic.Ass", "辅助资料")

						' Assistant items use fixed FID/FCode/FName/FDisabled columns, so the
						' rebuild happens only when coming from another grid.
						With Grid
							.Redraw = False
							If CurGridID <> "EasyBase-t_SubMessage" Then
								RemoveUDFCommand()

								ShowDisabled = IIf(Val(EasyUser.ReadLocalValue("EasyBase-ShowDisabledAss", 1)) = 1, True, False)

								.Cols.Clear()
								.ShowFooter = False

								With .Cols.Add()
									.Caption = EasyUser.GetLanguageText("t_SubMessage.FID", "内码")
									.FieldName = "FID"
									.Visible = False
								End With

								With .Cols.Add()
									.Caption = EasyUser.GetLanguageText("t_SubMessage.FCode", "代码")
									.FieldName = "FCode"
								End With

								With .Cols.Add()
									.Caption = EasyUser.GetLanguageText("t_SubMessage.FName", "名称")
									.FieldName = "FName"
								End With

								With .Cols.Add()
									.Caption = EasyUser.GetLanguageText("t_SubMessage.FDisabled", "禁用")
									.FieldName = "FDisabled"
									.FieldType = EasyGrid.Column.FieldTypeEnum.[Boolean]
									.TextAlign = EasyGrid.Column.AlignEnum.Center
									.Visible = False
								End With

								.UpdateTableName = "t_SubMessage"
								.Connection = CnnAccount
							End If

							' The type ID is the tag after its first character and is concatenated
							' into the SQL.
							.SourceString = "SELECT * FROM t_SubMessage Where FTypeID='" & Mid(e.Node.Tag, 2) & "'" & If(ShowDisabled, "", " And FDisabled=0") & " ORDER BY FCode"

							Me.lblRight.Tag = "[" & e.Node.Text & "]" & EasyUser.GetLanguageText("Basic.frmBase.String1", "的内容——共计： ")

							If EasyUser.CheckEnabledAssistantClass(Mid(e.Node.Tag, 2), Easy.Win.EasyUser.Operate1Enum.View, True, 0) Then
								.Retrieve()
								' Types whose FInput is 2 or more get their row heights auto-sized
								' to fit their content.
								If CnnMain.GetSingleValue("Select FInput from t_SubMesType Where FTypeID='" & Mid(e.Node.Tag, 2) & "'") >= 2 Then '是多行输入的内码照顾列宽
									.FlexGrid.AutoSizeRows(.FlexGrid.Rows.Fixed, 1, .FlexGrid.Rows.Count, .FlexGrid.Cols.Count, 0, C1.Win.C1FlexGrid.AutoSizeFlags.IgnoreHidden)
								End If
							Else
								.Rows.Count = 0
								SetEditMenu()
								lblRight.Text = "[" & e.Node.Text & "]" & EasyUser.GetLanguageText("Basic.frmBase.String1", "的内容——共计： ") & .Rows.Count & EasyUser.GetLanguageText("Basic.frmBase.String2", " 条记录")
							End If
						End With

						' Unlike basic items, columns are auto-sized on every assistant selection.
						Grid.AutoSizeCols(False)
						If CurGridID <> "EasyBase-t_SubMessage" Then
							CurGridID = "EasyBase-t_SubMessage"
							EasyUser.ReadGridSetting(Grid, CurGridID)
							Grid.SetFilterRow()
						End If
						Grid.Redraw = True
				End Select
			End If
		End If

		' Restores the ready text that replaced the querying message shown at the start.
		stbState.Text = EasyUser.GetLanguageText("Basic.frmBase.StatusBar.stbState1", "就绪")
	End Sub

End Class
