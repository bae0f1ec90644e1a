' Sets up the check grids of the function-set form the first time each tab page is shown. On the
' bill tab it reads protected templates from t_m_form. For each one it adds a node row and then
' child rows for its commands, toolbar buttons, base fields, images, grids and grid columns to
' flxgrdBill. Templates of class 1 that have protected grids or columns go into the same grid
' under a separate tree node. The report tab does the same for protected reports and their visible
' columns in flxgrdReport. Each check cell is grayed, checked or unchecked from Type and ID
' through GroupIdIsInList, ParentGroupIDsInList and IDIsInList, and each node row's Allable cell
' summarizes the cells of that template.
Option Strict Off
Option Explicit On 
Imports Easy.Win.FC
Imports C1.Win.C1FlexGrid
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports Easy.Win.Input


Partial Friend Class FrmFunctionSet
	Inherits System.Windows.Forms.Form
	
	#Region "窗体事件"
	''' <summary>
	''' Dispatches on the selected page's Name, so a page whose Name is not one of the three cases
	''' only gets its Tag set and loads nothing.
	''' </summary>
	Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles TabControl1.SelectedIndexChanged
		Dim nodTemp As TreeNode
		Dim i As Integer
		Dim bAllable As Boolean
		Dim rsTemp As DataTable
		Dim rsTemp1 As DataTable
		Dim rsTemp2 As DataTable
		Dim drTemp As DataRow
		Dim drTemp1 As DataRow
		Dim drTemp2 As DataRow
		
		If TabControl1.SelectedTab.Tag = "" Then
			' The tag is set before any query runs, so reselecting the tab never reloads it; if an
			' exception is thrown partway, the tab stays marked and the partly filled grid is not
			' rebuilt.
			TabControl1.SelectedTab.Tag = "Loaded"
			Select Case TabControl1.SelectedTab.Name
				Case "tbpBill"
					' Root of the bill group tree with Tag "All"; the empty child gives it a child
					' node so Expand has something to open.
					nodTemp = tvwBillGroup.Nodes.Add("全部")
					nodTemp.Tag = "All"
					nodTemp.ImageIndex = 0
					nodTemp.SelectedImageIndex = 0
					nodTemp.Nodes.Add("")
					nodTemp.Expand()

					' The left join keeps templates that have no matching bill group, and ordering
					' by group code then FIndex places each group's templates next to each other
					' in the grid.
					rsTemp = m_Cnn.GetDataTable("Select b.FNodeKey" & _
						",a.FTemplateID,a.FTemplateName,a.FViewableUsers " & _
						"from t_m_form a left outer join t_menu_tvw_group b on a.FParentID=b.FID And b.FClass='Bill' Where (a.FClass=0 or a.FClass=100) and a.FProtect=1 order by b.FCode,a.FIndex")
					
					With flxgrdBill.FlexGrid
						' Redraw stays off for the whole bulk load, including the class 1 section
						' below, and is turned back on only at the end of the With block.
						.Redraw = False
						' The tree outline is drawn in column 3, which holds the template name on
						' node rows.
						.Tree.Column = 3
						
						For Each drTemp In rsTemp.Rows
							' bAllable starts true for each template and is cleared by any
							' Unchecked cell on the template row or any of its child rows.
							bAllable = True
							' Tab-delimited row: column 0 empty, column 1 node key, column 2
							' template ID, column 3 template name.
							.AddItem(ControlChars.Tab & drTemp.Item("FNodeKey") & ControlChars.Tab & drTemp.Item("FTemplateID") & ControlChars.Tab & drTemp.Item("FTemplateName"))
							' When the group check for Type 1, or the parent-group check for Type
							' 2, matches the viewable list, the cell is grayed; only otherwise is
							' it checked or unchecked by IDIsInList.
							If (Type = 1 AndAlso GroupIdIsInList(drTemp.Item("FViewableUsers"), ID, Nothing)) OrElse (Type = 2 AndAlso ParentGroupIDsInList(drTemp.Item("FViewableUsers"), ID)) Then
								.SetCellCheck(.Rows.Count - 1, .Cols("Viewable").Index, CheckEnum.TSGrayed)
							Else
								.SetCellCheck(.Rows.Count - 1, .Cols("Viewable").Index, IIf(IDIsInList(drTemp.Item("FViewableUsers"), ID, Type), CheckEnum.Checked, CheckEnum.Unchecked))
							End If
							' Grayed cells do not clear bAllable. For example, a template whose
							' Viewable is grayed and whose two commands are Checked and Grayed
							' keeps Allable checked, while a single Unchecked child makes it
							' unchecked.
							If .GetCellCheck(.Rows.Count - 1, .Cols("Viewable").Index) = CheckEnum.Unchecked Then bAllable = False
							
							' The node row's index is saved because the child AddItem calls below
							' move Rows.Count, and the Allable cell is written to this row only
							' after all children are scanned.
							i = .Rows.Count - 1
							.Rows(i).IsNode = True
							
							'1.按钮控件
							rsTemp1 = m_Cnn.GetDataTable("Select FCommandName,FCommandText=case when FCommandText<>'' then FCommandText else case when FButtonText<>'' then FButtonText else FMenuText end end,FDoableUsers from t_m_Command Where FTemplateID='" & Replace(drTemp.Item("FTemplateID").ToString(), "'", "''") & "' And FUsed=1 And FProtect=1 And FCommandName<>'cmdNewCopy' Order by FIndex")
							
							For Each drTemp1 In rsTemp1.Rows
								' Command rows leave columns 3 to 5 empty and put "1-" plus the
								' command name in column 6 and the caption in column 7. The
								' caption falls back from FCommandText to FButtonText to
								' FMenuText, and cmdNewCopy is excluded by the query.
								.AddItem(ControlChars.Tab & drTemp.Item("FNodeKey") & ControlChars.Tab & drTemp.Item("FTemplateID") & ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & "1-" & drTemp1.Item("FCommandName") & ControlChars.Tab & drTemp1.Item("FCommandText"))
								If (Type = 1 AndAlso GroupIdIsInList(drTemp1.Item("FDoableUsers"), ID, Nothing)) OrElse (Type = 2 AndAlso ParentGroupIDsInList(drTemp1.Item("FDoableUsers"), ID)) Then
									.SetCellCheck(.Rows.Count - 1, .Cols("Doable").Index, CheckEnum.TSGrayed)
								Else
									.SetCellCheck(.Rows.Count - 1, .Cols("Doable").Index, IIf(IDIsInList(drTemp1.Item("FDoableUsers"), ID, Type), CheckEnum.Checked, CheckEnum.Unchecked))
								End If
								If .GetCellCheck(.Rows.Count - 1, .Cols("Doable").Index) = CheckEnum.Unchecked Then bAllable = False
							Next 
							' Resetting rsTemp1 to Nothing after each block matters in the report
							' branch below, where an unmatched report style must leave it Nothing.
							rsTemp1.Dispose()
							rsTemp1 = Nothing
							
							'2.按钮工具条
							rsTemp1 = m_Cnn.GetDataTable("Select FCommandName,FText,FDoableUsers from t_m_ctl_button Where FTemplateID='" & Replace(drTemp.Item("FTemplateID").ToString(), "'", "''") & "' And FProtect=1 Order by FTop,FLeft")
							
							' Toolbar buttons, taken in FTop then FLeft order, share column 6 with
							' commands and are told apart by the "2-" prefix instead of "1-".
							For Each drTemp1 In rsTemp1.Rows
								.AddItem(ControlChars.Tab & drTemp.Item("FNodeKey") & ControlChars.Tab & drTemp.Item("FTemplateID") & ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & "2-" & drTemp1.Item("FCommandName") & ControlChars.Tab & drTemp1.Item("FText"))
								If (Type = 1 AndAlso GroupIdIsInList(drTemp1.Item("FDoableUsers"), ID, Nothing)) OrElse (Type = 2 AndAlso ParentGroupIDsInList(drTemp1.Item("FDoableUsers"), ID)) Then
									.SetCellCheck(.Rows.Count - 1, .Cols("Doable").Index, CheckEnum.TSGrayed)
								Else
									.SetCellCheck(.Rows.Count - 1, .Cols("Doable").Index, IIf(IDIsInList(drTemp1.Item("FDoableUsers"), ID, Type), CheckEnum.Checked, CheckEnum.Unchecked))
								End If
								If .GetCellCheck(.Rows.Count - 1, .Cols("Doable").Index) = CheckEnum.Unchecked Then bAllable = False
							Next 
							rsTemp1.Dispose()
							rsTemp1 = Nothing
							
							'3.表内栏位
							rsTemp1 = m_Cnn.GetDataTable("Select FFieldName,case FDescript When '' Then case FLabelText When '' Then FFieldName Else FLabelText End Else FDescript End as FFieldDesc,FViewableUsers,FEditableUsers from t_m_ctl_base Where FTemplateID='" & Replace(drTemp.Item("FTemplateID").ToString(), "'", "''") & "' And FProtect=1 And FFieldName<>'' Order By FTabIndex")
							
							For Each drTemp1 In rsTemp1.Rows
								' Field rows leave columns 3 to 8 empty and put the field name in
								' column 9 and a prefixed description in column 10. Each field has
								' both a FieldViewable and a FieldEditable cell, and either one
								' being Unchecked clears bAllable.
								.AddItem(ControlChars.Tab & drTemp.Item("FNodeKey") & ControlChars.Tab & drTemp.Item("FTemplateID") & ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & drTemp1.Item("FFieldName") & ControlChars.Tab & "表外-" & drTemp1.Item("FFieldDesc"))
								If (Type = 1 AndAlso GroupIdIsInList(drTemp1.Item("FViewableUsers"), ID, Nothing)) OrElse (Type = 2 AndAlso ParentGroupIDsInList(drTemp1.Item("FViewableUsers"), ID)) Then
									.SetCellCheck(.Rows.Count - 1, .Cols("FieldViewable").Index, CheckEnum.TSGrayed)
								Else
									.SetCellCheck(.Rows.Count - 1, .Cols("FieldViewable").Index, IIf(IDIsInList(drTemp1.Item("FViewableUsers"), ID, Type), CheckEnum.Checked, CheckEnum.Unchecked))
								End If
								If .GetCellCheck(.Rows.Count - 1, .Cols("FieldViewable").Index) = CheckEnum.Unchecked Then bAllable = False
								
								If (Type = 1 AndAlso GroupIdIsInList(drTemp1.Item("FEditableUsers"), ID, Nothing)) OrElse (Type = 2 AndAlso ParentGroupIDsInList(drTemp1.Item("FEditableUsers"), ID)) Then
									.SetCellCheck(.Rows.Count - 1, .Cols("FieldEditable").Index, CheckEnum.TSGrayed)
								Else
									.SetCellCheck(.Rows.Count - 1, .Cols("FieldEditable").Index, IIf(IDIsInList(drTemp1.Item("FEditableUsers"), ID, Type), CheckEnum.Checked, CheckEnum.Unchecked))
								End If
								If .GetCellCheck(.Rows.Count - 1, .Cols("FieldEditable").Index) = CheckEnum.Unchecked Then bAllable = False
							Next 
							rsTemp1.Dispose()
							rsTemp1 = Nothing
							
							'4.图像控件
							rsTemp1 = m_Cnn.GetDataTable("Select FFieldName,case FDescript When '' then FFieldName else FDescript end as FFieldDesc,FViewableUsers,FEditableUsers from t_m_ctl_image Where FTemplateID='" & Replace(drTemp.Item("FTemplateID").ToString(), "'", "''") & "' And FProtect=1 And FFieldName<>'' Order By FTop,FLeft")
							
							' Image controls use the same columns as base fields. Their
							' description falls back only to the field name, since the query has
							' no label fallback.
							For Each drTemp1 In rsTemp1.Rows
								.AddItem(ControlChars.Tab & drTemp.Item("FNodeKey") & ControlChars.Tab & drTemp.Item("FTemplateID") & ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & drTemp1.Item("FFieldName") & ControlChars.Tab & "图像-" & drTemp1.Item("FFieldDesc"))
								If (Type = 1 AndAlso GroupIdIsInList(drTemp1.Item("FViewableUsers"), ID, Nothing)) OrElse (Type = 2 AndAlso ParentGroupIDsInList(drTemp1.Item("FViewableUsers"), ID)) Then
									.SetCellCheck(.Rows.Count - 1, .Cols("FieldViewable").Index, CheckEnum.TSGrayed)
								Else
									.SetCellCheck(.Rows.Count - 1, .Cols("FieldViewable").Index, IIf(IDIsInList(drTemp1.Item("FViewableUsers"), ID, Type), CheckEnum.Checked, CheckEnum.Unchecked))
								End If
								If .GetCellCheck(.Rows.Count - 1, .Cols("FieldViewable").Index) = CheckEnum.Unchecked Then bAllable = False
								
								If (Type = 1 AndAlso GroupIdIsInList(drTemp1.Item("FEditableUsers"), ID, Nothing)) OrElse (Type = 2 AndAlso ParentGroupIDsInList(drTemp1.Item("FEditableUsers"), ID)) Then
									.SetCellCheck(.Rows.Count - 1, .Cols("FieldEditable").Index, CheckEnum.TSGrayed)
								Else
									.SetCellCheck(.Rows.Count - 1, .Cols("FieldEditable").Index, IIf(IDIsInList(drTemp1.Item("FEditableUsers"), ID, Type), CheckEnum.Checked, CheckEnum.Unchecked))
								End If
								If .GetCellCheck(.Rows.Count - 1, .Cols("FieldEditable").Index) = CheckEnum.Unchecked Then bAllable = False
							Next 
							rsTemp1.Dispose()
							rsTemp1 = Nothing
							
							'5.表格控件
							rsTemp1 = m_Cnn.GetDataTable("Select FGridID,FUpdateTableName,FDescript=case FDescript when '' then FUpdateTableName else FDescript end,FProtect,FViewableUsers,FEditableUsers from t_m_ctl_grid Where FTemplateID='" & Replace(drTemp.Item("FTemplateID").ToString(), "'", "''") & "' And FUpdateTableName<>'' And (FProtect=1 Or exists (select * from t_m_ctl_gridcol Where FTemplateID=t_m_ctl_grid.FTemplateID And FGridID=t_m_ctl_grid.FGridID And FProtect=1 And FFieldName<>'')) order by FGridID")
							
							For Each drTemp1 In rsTemp1.Rows
								' The grid key in column 9 is FGridID itself, and the displayed
								' number is FGridID plus one, so grid 0 shows as 表格1.
								.AddItem(ControlChars.Tab & drTemp.Item("FNodeKey") & ControlChars.Tab & drTemp.Item("FTemplateID") & ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & drTemp1.Item("FGridID") & ControlChars.Tab & "表格" & (drTemp1.Item("FGridID") + 1) & "-" & drTemp1.Item("FDescript"))
								
								'5.1 表格
								If drTemp1.Item("FProtect") Then
									' The query also returns unprotected grids that own at least
									' one protected named column. Such a grid row gets no check
									' cells, so it cannot clear bAllable and only serves as a
									' parent for its column rows.
									If (Type = 1 AndAlso GroupIdIsInList(drTemp1.Item("FViewableUsers"), ID, Nothing)) OrElse (Type = 2 AndAlso ParentGroupIDsInList(drTemp1.Item("FViewableUsers"), ID)) Then
										.SetCellCheck(.Rows.Count - 1, .Cols("FieldViewable").Index, CheckEnum.TSGrayed)
									Else
										.SetCellCheck(.Rows.Count - 1, .Cols("FieldViewable").Index, IIf(IDIsInList(drTemp1.Item("FViewableUsers"), ID, Type), CheckEnum.Checked, CheckEnum.Unchecked))
									End If
									If .GetCellCheck(.Rows.Count - 1, .Cols("FieldViewable").Index) = CheckEnum.Unchecked Then bAllable = False
									
									If (Type = 1 AndAlso GroupIdIsInList(drTemp1.Item("FEditableUsers"), ID, Nothing)) OrElse (Type = 2 AndAlso ParentGroupIDsInList(drTemp1.Item("FEditableUsers"), ID)) Then
										.SetCellCheck(.Rows.Count - 1, .Cols("FieldEditable").Index, CheckEnum.TSGrayed)
									Else
										.SetCellCheck(.Rows.Count - 1, .Cols("FieldEditable").Index, IIf(IDIsInList(drTemp1.Item("FEditableUsers"), ID, Type), CheckEnum.Checked, CheckEnum.Unchecked))
									End If
									If .GetCellCheck(.Rows.Count - 1, .Cols("FieldEditable").Index) = CheckEnum.Unchecked Then bAllable = False
								End If
								
								' FGridID is numeric and is concatenated without quotes. Columns
								' are read per grid and kept in FIndex order.
								rsTemp2 = m_Cnn.GetDataTable("Select FGridID,FFieldName,case FDescript When '' Then case FCaption When '' Then FFieldName Else FCaption End Else FDescript End as FFieldDesc,FViewableUsers,FEditableUsers from t_m_ctl_gridcol Where FTemplateID='" & Replace(drTemp.Item("FTemplateID").ToString(), "'", "''") & "' And FGridID=" & drTemp1.Item("FGridID") & " And FProtect=1 And FFieldName<>'' Order By FIndex")
								
								'5.2 表列
								For Each drTemp2 In rsTemp2.Rows
									' A grid column's key in column 9 joins grid ID and field name
									' with a space, for example grid 0 and field Qty give "0 Qty".
									' This keeps same-named columns in different grids distinct,
									' and the two leading spaces in the description indent it
									' under its grid row.
									.AddItem(ControlChars.Tab & drTemp.Item("FNodeKey") & ControlChars.Tab & drTemp.Item("FTemplateID") & ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & drTemp1.Item("FGridID") & " " & drTemp2.Item("FFieldName") & ControlChars.Tab & "  表列-" & drTemp2.Item("FFieldDesc"))
									If (Type = 1 AndAlso GroupIdIsInList(drTemp2.Item("FViewableUsers"), ID, Nothing)) OrElse (Type = 2 AndAlso ParentGroupIDsInList(drTemp2.Item("FViewableUsers"), ID)) Then
										.SetCellCheck(.Rows.Count - 1, .Cols("FieldViewable").Index, CheckEnum.TSGrayed)
									Else
										.SetCellCheck(.Rows.Count - 1, .Cols("FieldViewable").Index, IIf(IDIsInList(drTemp2.Item("FViewableUsers"), ID, Type), CheckEnum.Checked, CheckEnum.Unchecked))
									End If
									If .GetCellCheck(.Rows.Count - 1, .Cols("FieldViewable").Index) = CheckEnum.Unchecked Then bAllable = False
									
									If (Type = 1 AndAlso GroupIdIsInList(drTemp2.Item("FEditableUsers"), ID, Nothing)) OrElse (Type = 2 AndAlso ParentGroupIDsInList(drTemp2.Item("FEditableUsers"), ID)) Then
										.SetCellCheck(.Rows.Count - 1, .Cols("FieldEditable").Index, CheckEnum.TSGrayed)
									Else
										.SetCellCheck(.Rows.Count - 1, .Cols("FieldEditable").Index, IIf(IDIsInList(drTemp2.Item("FEditableUsers"), ID, Type), CheckEnum.Checked, CheckEnum.Unchecked))
									End If
									If .GetCellCheck(.Rows.Count - 1, .Cols("FieldEditable").Index) = CheckEnum.Unchecked Then bAllable = False
								Next 
								rsTemp2.Dispose()
								rsTemp2 = Nothing
							Next 
							rsTemp1.Dispose()
							rsTemp1 = Nothing
							
							' Written after all child sections so that any Unchecked cell in the
							' template's rows, at any depth, leaves Allable unchecked.
							.SetCellCheck(i, .Cols("Allable").Index, IIf(bAllable, CheckEnum.Checked, CheckEnum.Unchecked))
						Next 
						rsTemp.Dispose()
						rsTemp = Nothing
						
						'基础资料扩展子表
						rsTemp = m_Cnn.GetDataTable("Select a.FTemplateID,a.FTemplateName from t_m_form a Where a.FClass=1 and (exists (Select * from t_m_ctl_grid Where FTemplateID=a.FTemplateID And FProtect=1) or exists (select * from t_m_ctl_gridcol Where FTemplateID=a.FTemplateID And FProtect=1 And FFieldName<>'')) order by a.FIndex")
						
						' Class 1 templates qualify only when they have a protected grid or a
						' protected named grid column. When none qualify, no tree node is added
						' and no rows are added.
						If rsTemp.Rows.Count > 0 Then
							' Added as a child of the first root node, with Tag "|BasicExpand".
							nodTemp = tvwBillGroup.Nodes(0).Nodes.Add("基础资料扩展子表权限")
							nodTemp.Tag = "|BasicExpand"
							nodTemp.ImageIndex = 3
							nodTemp.SelectedImageIndex = 3
							
							For Each drTemp In rsTemp.Rows
								bAllable = True
								
								' These rows carry the literal "BasicExpand" in column 1 instead
								' of a group node key. Otherwise their layout and check rules
								' match the bill grid and column rows above.
								.AddItem(ControlChars.Tab & "BasicExpand" & ControlChars.Tab & drTemp.Item("FTemplateID") & ControlChars.Tab & drTemp.Item("FTemplateName"))
								i = .Rows.Count - 1
								.Rows(i).IsNode = True
								
								'表格
								rsTemp1 = m_Cnn.GetDataTable("Select FGridID,FUpdateTableName,FDescript=case FDescript when '' then FUpdateTableName else FDescript end,FProtect,FViewableUsers,FEditableUsers from t_m_ctl_grid Where FTemplateID='" & Replace(drTemp.Item("FTemplateID").ToString(), "'", "''") & "' And FUpdateTableName<>'' And (FProtect=1 Or exists (select * from t_m_ctl_gridcol Where FTemplateID=t_m_ctl_grid.FTemplateID And FGridID=t_m_ctl_grid.FGridID And FProtect=1 And FFieldName<>'')) order by FGridID")
								
								For Each drTemp1 In rsTemp1.Rows
									.AddItem(ControlChars.Tab & "BasicExpand" & ControlChars.Tab & drTemp.Item("FTemplateID") & ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & drTemp1.Item("FGridID") & ControlChars.Tab & "表格" & (drTemp1.Item("FGridID") + 1) & "-" & drTemp1.Item("FDescript"))
									
									'表格
									If drTemp1.Item("FProtect") Then
										If (Type = 1 AndAlso GroupIdIsInList(drTemp1.Item("FViewableUsers"), ID, Nothing)) OrElse (Type = 2 AndAlso ParentGroupIDsInList(drTemp1.Item("FViewableUsers"), ID)) Then
											.SetCellCheck(.Rows.Count - 1, .Cols("FieldViewable").Index, CheckEnum.TSGrayed)
										Else
											.SetCellCheck(.Rows.Count - 1, .Cols("FieldViewable").Index, IIf(IDIsInList(drTemp1.Item("FViewableUsers"), ID, Type), CheckEnum.Checked, CheckEnum.Unchecked))
										End If
										If .GetCellCheck(.Rows.Count - 1, .Cols("FieldViewable").Index) = CheckEnum.Unchecked Then bAllable = False
										
										If (Type = 1 AndAlso GroupIdIsInList(drTemp1.Item("FEditableUsers"), ID, Nothing)) OrElse (Type = 2 AndAlso ParentGroupIDsInList(drTemp1.Item("FEditableUsers"), ID)) Then
											.SetCellCheck(.Rows.Count - 1, .Cols("FieldEditable").Index, CheckEnum.TSGrayed)
										Else
											.SetCellCheck(.Rows.Count - 1, .Cols("FieldEditable").Index, IIf(IDIsInList(drTemp1.Item("FEditableUsers"), ID, Type), CheckEnum.Checked, CheckEnum.Unchecked))
										End If
										If .GetCellCheck(.Rows.Count - 1, .Cols("FieldEditable").Index) = CheckEnum.Unchecked Then bAllable = False
									End If
									
									rsTemp2 = m_Cnn.GetDataTable("Select FGridID,FFieldName,case FDescript When '' Then case FCaption When '' Then FFieldName Else FCaption End Else FDescript End as FFieldDesc,FViewableUsers,FEditableUsers from t_m_ctl_gridcol Where FTemplateID='" & Replace(drTemp.Item("FTemplateID").ToString(), "'", "''") & "' And FGridID=" & drTemp1.Item("FGridID") & " And FProtect=1 And FFieldName<>'' Order By FIndex")
									
									'表列
									For Each drTemp2 In rsTemp2.Rows
										.AddItem(ControlChars.Tab & "BasicExpand" & ControlChars.Tab & drTemp.Item("FTemplateID") & ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & drTemp1.Item("FGridID") & " " & drTemp2.Item("FFieldName") & ControlChars.Tab & "  表列-" & drTemp2.Item("FFieldDesc"))
										If (Type = 1 AndAlso GroupIdIsInList(drTemp2.Item("FViewableUsers"), ID, Nothing)) OrElse (Type = 2 AndAlso ParentGroupIDsInList(drTemp2.Item("FViewableUsers"), ID)) Then
											.SetCellCheck(.Rows.Count - 1, .Cols("FieldViewable").Index, CheckEnum.TSGrayed)
										Else
											.SetCellCheck(.Rows.Count - 1, .Cols("FieldViewable").Index, IIf(IDIsInList(drTemp2.Item("FViewableUsers"), ID, Type), CheckEnum.Checked, CheckEnum.Unchecked))
										End If
										If .GetCellCheck(.Rows.Count - 1, .Cols("FieldViewable").Index) = CheckEnum.Unchecked Then bAllable = False
										
										If (Type = 1 AndAlso GroupIdIsInList(drTemp2.Item("FEditableUsers"), ID, Nothing)) OrElse (Type = 2 AndAlso ParentGroupIDsInList(drTemp2.Item("FEditableUsers"), ID)) Then
											.SetCellCheck(.Rows.Count - 1, .Cols("FieldEditable").Index, CheckEnum.TSGrayed)
										Else
											.SetCellCheck(.Rows.Count - 1, .Cols("FieldEditable").Index, IIf(IDIsInList(drTemp2.Item("FEditableUsers"), ID, Type), CheckEnum.Checked, CheckEnum.Unchecked))
										End If
										If .GetCellCheck(.Rows.Count - 1, .Cols("FieldEditable").Index) = CheckEnum.Unchecked Then bAllable = False
									Next 
									rsTemp2.Dispose()
									rsTemp2 = Nothing
								Next 
								rsTemp1.Dispose()
								rsTemp1 = Nothing
								
								' Same Allable rule as for bill templates: checked only when no
								' cell of this template or its grids and columns came out
								' Unchecked.
								.SetCellCheck(i, .Cols("Allable").Index, IIf(bAllable, CheckEnum.Checked, CheckEnum.Unchecked))
							Next 
						End If
						rsTemp.Dispose()
						rsTemp = Nothing
						
						' Re-enabled only here, so the grid stays un-redrawn if an exception is
						' thrown during the load.
						.Redraw = True
					End With
				Case "tbpReport"
					nodTemp = tvwReportGroup.Nodes.Add("全部")
					nodTemp.Tag = "All"
					nodTemp.ImageIndex = 0
					nodTemp.SelectedImageIndex = 0
					nodTemp.Nodes.Add("")
					nodTemp.Expand()

					' Style -1 reports are included only when FSourceString matches an empty
					' pattern, which LIKE '' does only for an empty string. All other styles pass
					' when protected.
					rsTemp = m_Cnn.GetDataTable("Select b.FNodeKey" & _
						",a.FReportID,a.FReportStyle,a.FReportName,a.FViewableUsers " & _
						"from t_r_main a left outer join t_menu_tvw_group b on a.FParentID=b.FID And b.FClass='Report' Where (a.FReportStyle<>-1 Or a.FReportStyle=-1 And a.FSourceString like '') And a.FProtect=1 order by b.FCode,a.FIndex")
					
					With flxgrdReport.FlexGrid
						.Redraw = False
						' As on the bill grid, column 3 carries both the report name and the tree
						' outline.
						.Tree.Column = 3
						
						For Each drTemp In rsTemp.Rows
							bAllable = True
							.AddItem(ControlChars.Tab & drTemp.Item("FNodeKey") & ControlChars.Tab & drTemp.Item("FReportID") & ControlChars.Tab & drTemp.Item("FReportName"))
							If (Type = 1 AndAlso GroupIdIsInList(drTemp.Item("FViewableUsers"), ID, Nothing)) OrElse (Type = 2 AndAlso ParentGroupIDsInList(drTemp.Item("FViewableUsers"), ID)) Then
								.SetCellCheck(.Rows.Count - 1, .Cols("Viewable").Index, CheckEnum.TSGrayed)
							Else
								.SetCellCheck(.Rows.Count - 1, .Cols("Viewable").Index, IIf(IDIsInList(drTemp.Item("FViewableUsers"), ID, Type), CheckEnum.Checked, CheckEnum.Unchecked))
							End If
							If .GetCellCheck(.Rows.Count - 1, .Cols("Viewable").Index) = CheckEnum.Unchecked Then bAllable = False
							
							i = .Rows.Count - 1
							.Rows(i).IsNode = True
							
							' Child columns come from a different table per report style. Style 0
							' returns FIndex as the key, so its column 6 holds a position number
							' rather than a field name.
							Select Case drTemp.Item("FReportStyle")
								Case 0
									rsTemp1 = m_Cnn.GetDataTable("Select FIndex as FFieldName,case when FCaption<>'' then FCaption else FFieldName end as FText,FViewableUsers from t_r_sql_query_field Where FQueryID='" & Replace(drTemp.Item("FReportID").ToString(), "'", "''") & "' And FQueryType=0 And FVisible=1 And FProtect=1 Order by FIndex")
								Case 1
									rsTemp1 = m_Cnn.GetDataTable("Select FFieldName,case when FText<>'' then FText else FFieldName end as FText,FViewableUsers from t_r_sp_colset Where FReportID='" & Replace(drTemp.Item("FReportID").ToString(), "'", "''") & "' And FVisible=1 And FProtect=1 Order by FIndex")
								Case 2
									rsTemp1 = m_Cnn.GetDataTable("Select FFieldName,FCaption as FText,FViewableUsers from t_r_ud_grid_col Where FReportID='" & Replace(drTemp.Item("FReportID").ToString(), "'", "''") & "' And FVisible=1 And FProtect=1 Order by FIndex")
							End Select
							
							' For a style other than 0, 1 or 2, rsTemp1 is still Nothing from the
							' previous reset, so the report gets no child rows and its Allable
							' depends only on its Viewable cell.
							If Not rsTemp1 Is Nothing Then
								For Each drTemp1 In rsTemp1.Rows
									' Report column rows put the key in column 6 and the caption
									' in column 7 and set only FieldViewable. Reports have no
									' doable or editable cells.
									.AddItem(ControlChars.Tab & drTemp.Item("FNodeKey") & ControlChars.Tab & drTemp.Item("FReportID") & ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & ControlChars.Tab & drTemp1.Item("FFieldName") & ControlChars.Tab & drTemp1.Item("FText"))
									If (Type = 1 AndAlso GroupIdIsInList(drTemp1.Item("FViewableUsers"), ID, Nothing)) OrElse (Type = 2 AndAlso ParentGroupIDsInList(drTemp1.Item("FViewableUsers"), ID)) Then
										.SetCellCheck(.Rows.Count - 1, .Cols("FieldViewable").Index, CheckEnum.TSGrayed)
									Else
										.SetCellCheck(.Rows.Count - 1, .Cols("FieldViewable").Index, IIf(IDIsInList(drTemp1.Item("FViewableUsers"), ID, Type), CheckEnum.Checked, CheckEnum.Unchecked))
									End If
									If .GetCellCheck(.Rows.Count - 1, .Cols("FieldViewable").Index) = CheckEnum.Unchecked Then bAllable = False
								Next 
								rsTemp1.Dispose()
								rsTemp1 = Nothing
							End If
							
							' Allable for a report is checked unless its Viewable cell or any
							' column's FieldViewable cell came out Unchecked.
							.SetCellCheck(i, .Cols("Allable").Index, IIf(bAllable, CheckEnum.Checked, CheckEnum.Unchecked))
						Next 
						.Redraw = True
					End With
					rsTemp.Dispose()
					rsTemp = Nothing
					
				Case "tbpCustom"
					' Expects tvwExtendPower to already have a root node; it passes that root and
					' 0 to LoadCustomFunctionTree, then selects and expands it.
					LoadCustomFunctionTree(tvwExtendPower.Nodes(0), 0)
					tvwExtendPower.SelectedNode = tvwExtendPower.Nodes(0)
					tvwExtendPower.Nodes(0).Expand()
			End Select
		End If
		
	End Sub

	#End Region
End Class
