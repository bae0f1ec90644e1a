' Handles entry into a cell of a condition grid by choosing the drop-down style or editor for that
' cell. Entering the Join or Operater column assigns a style from the GetJoin or GetOperator
' helpers. Entering InputValue picks an editor from the row's DataType and SourceString: a date
' picker, a single-value combo box, a MultiSelector, or a plain edit mask. Editing then starts at
' once. Editors are created once, cached in the Tag of columns 0, 1 and 2, and reused for later
' rows, so each row's settings are rewritten every time a cell is entered.
Imports Easy.Win.DB
Imports Easy.Win.EasyUser
Imports Easy.Win.Input
Imports Easy.Win.FC
Imports Easy.Win.MiriBex
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyGrid
Imports C1.Win.C1FlexGrid

Partial Friend Class FrmGetWhere
	Inherits System.Windows.Forms.Form

#Region "Easy自动生成事件处理代码"

	Private Sub GridWhere_EnterCell(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GridWhere.EnterCell
		' When the selected tab's Tag is a SplitContainer, that container's Tag records the grid
		' whose cell was last entered.
		If TypeOf TabControlWhere.SelectedTab.Tag Is SplitContainer Then
			TabControlWhere.SelectedTab.Tag.Tag = sender
		End If
		Select Case sender.Col
			' Join styles depend on row position: row 0, the last row and the middle rows each get
			' their own style.
			Case sender.Cols.IndexOf("Join", False)
				If sender.Row = 0 Then
					sender.Cell(sender.Row, "Join").Style = GetJoin1()
				ElseIf sender.Row = sender.Rows.Count - 1 Then
					sender.Cell(sender.Row, "Join").Style = GetJoin3()
				Else
					sender.Cell(sender.Row, "Join").Style = GetJoin2()
				End If
			Case sender.Cols.IndexOf("Operater")
				' For types 1 and 2, a non-empty ColumnInfo switches to GetOperator2. Any unlisted
				' type falls back to GetOperator1.
				Select Case Trim(sender.Item(sender.Row, "DataType"))
					Case 1
						If sender.Item(sender.Row, "ColumnInfo") = "" Then
							sender.Cell(sender.Row, "Operater").Style = GetOperator1(Me.GridWhere)
						Else
							sender.Cell(sender.Row, "Operater").Style = GetOperator2(Me.GridWhere)
						End If
					Case 2
						If sender.Item(sender.Row, "ColumnInfo") = "" Then
							sender.Cell(sender.Row, "Operater").Style = GetOperator3(Me.GridWhere)
						Else
							sender.Cell(sender.Row, "Operater").Style = GetOperator2(Me.GridWhere)
						End If
					Case 3
						sender.Cell(sender.Row, "Operater").Style = GetOperator3(Me.GridWhere)
					Case 4
						sender.Cell(sender.Row, "Operater").Style = GetOperator4(Me.GridWhere)
					Case 5
						sender.Cell(sender.Row, "Operater").Style = GetOperator5(Me.GridWhere)
					Case Else
						sender.Cell(sender.Row, "Operater").Style = GetOperator1(Me.GridWhere)
				End Select
			Case sender.Cols.IndexOf("InputValue")
				Dim DatePic As Input.EasyDatePicker
				Dim Cbo As Object
				Dim Mask As String
				Dim i As Integer
				Dim strMid As String
				Dim HaveWhere As Boolean
				Mask = Trim(sender.Item(sender.Row, "SourceString"))
				' The combo list, editor and mask from the previous row are cleared so they don't
				' carry over to this row.
				sender.Cols("InputValue").ComboList = ""
				sender.Cols("InputValue").Editor = Nothing
				sender.Cols(sender.Col).EditMask = ""
				Select Case sender.Item(sender.Row, "DataType")
					Case 3
						' Column 1's Tag caches the date picker. Column 0's Tag caches the combo
						' box and column 2's Tag the MultiSelector.
						DatePic = sender.Cols(1).Tag
						If DatePic Is Nothing Then
							DatePic = New Input.EasyDatePicker
							If ModMain.EasyUser.Skin IsNot Nothing Then
								DatePic.BorderStyle = ModMain.EasyUser.Skin.ControlBorderStyle
								DatePic.TextBox.Parent.BackColor = ModMain.EasyUser.Skin.EditorFocusBackColor
								DatePic.BackColor = ModMain.EasyUser.Skin.EditorFocusBackColor
								sender.Controls.Add(DatePic)
							End If
							sender.Cols(1).Tag = DatePic
						End If
						' The DataType cell's Tag supplies the date format here, and the edit mask
						' at the end of the Else branch.
						DatePic.Format = sender.Cell(sender.Row, "DataType").Tag
						sender.Cols("InputValue").Editor = DatePic
					Case Else
						If Mask <> "" Then
							' The operators "包括" and "不包括" use the MultiSelector, and every other
							' operator uses the EasyComboBox. Both kinds are built from the same
							' SourceString.
							If sender.Item(sender.Row, "Operater") <> "包括" And sender.Item(sender.Row, "Operater") <> "不包括" Then
								Cbo = sender.Cols(0).Tag
							Else
								Cbo = sender.Cols(2).Tag
							End If
							If Cbo Is Nothing Then
								If sender.Item(sender.Row, "Operater") <> "包括" And sender.Item(sender.Row, "Operater") <> "不包括" Then
									Cbo = New Input.EasyComboBox
									If ModMain.EasyUser.Skin IsNot Nothing Then
										Cbo.TextBox.Parent.BackColor = ModMain.EasyUser.Skin.EditorFocusBackColor
										Cbo.BackColor = ModMain.EasyUser.Skin.EditorFocusBackColor
										Cbo.BorderStyle = ModMain.EasyUser.Skin.ControlBorderStyle
									End If
									Cbo.Connection = CnnAccount
									Cbo.TextBox.ShowModalButton = True
									' The KeyDown handler is attached only when the combo is
									' created, so the cached instance never gets a duplicate
									' handler.
									AddHandler CType(Cbo, Input.EasyComboBox).KeyDown, AddressOf EasyComboBox1_KeyDown
									sender.Cols(0).Tag = Cbo
								Else
									Cbo = New MultiSelector
									If ModMain.EasyUser.Skin IsNot Nothing Then
										Cbo.BackColor = ModMain.EasyUser.Skin.EditorFocusBackColor
										Cbo.BorderStyle = ModMain.EasyUser.Skin.ControlBorderStyle
									End If
									Cbo.Tag = sender
									AddHandler CType(Cbo, MultiSelector).ValueChanged, AddressOf MultiSelector_ValueChanged
									sender.Cols(2).Tag = Cbo
								End If
								sender.Controls.Add(Cbo)
							End If
							' The "list:" prefix is matched without regard to case. If the first
							' "|" piece after it holds a single ";" item, FName serves as both
							' text and value and validation is off. Otherwise FID is a hidden
							' value column and FName is shown.
							If LCase(Microsoft.VisualBasic.Left(Mask, 5)) = "list:" Then
								With Cbo
									.SourceString = Mask
									.ValidationString = ""
									If EasyFC.GetSubStringN(EasyFC.GetSubString(Mid(Mask, 6), "|", 1), ";") = 1 Then
										sender.Cell(sender.Row, "ReturnValue").Tag = "FName"
										sender.Cell(sender.Row, "DescriptValue").Tag = "FName"
										.TextField = "FName"
										.ValueField = "FName"
										.ColumnInfo = "Name:FName"
										.Validation = False
									Else
										sender.Cell(sender.Row, "ReturnValue").Tag = "FID"
										sender.Cell(sender.Row, "DescriptValue").Tag = "FName"
										.TextField = "FName"
										.ValueField = "FID"
										.ColumnInfo = "Name:FID;Visible:False" & vbTab & "Name:FName"
									End If
									.Fill()
								End With
							Else
								With Cbo
									Dim Dynamic As New EventHandler.SetDynamicAttachFilterEventArgs
									' Dynamic filters apply only to grids with a ParaName column.
									' _SetDynamicAttachFilter may fill in fixed and temporary
									' filters, and the MustInput and Comment tags are then
									' prefixed to them.
									If sender.cols.indexof("ParaName", False) >= 0 Then
										Dynamic._QueryID = QueryID
										Dynamic._QueryType = QueryType
										Dynamic._SrcTable = sender.Cell(sender.Row, "ColumnInfo").Tag
										Dynamic._FieldName = sender.Item(sender.Row, "ParaName")
										Dim Parameters As New ParameterCollection
										BuildParametersForGrid(Parameters, sender)
										Dynamic.m_Parameters = Parameters
										IEventHandler._SetDynamicAttachFilter(Me, Dynamic)
										Parameters = Nothing
										If sender.Cell(sender.Row, "MustInput").Tag <> "" Then
											' For example, if SetDynFilter returns "X" and the
											' fixed filter is "Y", the result is "(X) And (Y)". If
											' the fixed filter was empty, the result is "(X)".
											Dynamic.DynamicFixedFilter = "(" & SetDynFilter(Me, sender.Cell(sender.Row, "MustInput").Tag) & ")" & IIf(Dynamic.DynamicFixedFilter <> "", " And (" & Dynamic.DynamicFixedFilter & ")", "")
										End If
										sender.Item(sender.Row, "DynamicFilter") = Dynamic.DynamicFixedFilter
										If sender.Cell(sender.Row, "Comment").Tag <> "" Then
											Dynamic.DynamicTempFilter = "(" & SetDynFilter(Me, sender.Cell(sender.Row, "Comment").Tag) & ")" & IIf(Dynamic.DynamicTempFilter <> "", " And (" & Dynamic.DynamicTempFilter & ")", "")
										End If
										sender.Cell(sender.Row, "DynamicFilter").Tag = Dynamic.DynamicTempFilter
									End If
									If sender.Item(sender.Row, "Operater") <> "包括" And sender.Item(sender.Row, "Operater") <> "不包括" Then
										' FindSQLWhere decides whether added filters start with "
										' And " or " Where ".
										If ModMain.FindSQLWhere(Mask) > 0 Then
											HaveWhere = True
										End If
										i = InStr(LCase(Mask), " order by ")
										If i > 0 Then
											strMid = Mid(Mask, i)
											Mask = Microsoft.VisualBasic.Left(Mask, i - 1)
										End If
										If Dynamic.DynamicFixedFilter <> "" Then
											Mask = Mask & IIf(HaveWhere, " And ", " Where ") & "(" & Dynamic.DynamicFixedFilter & ")"
											HaveWhere = True
										End If
										' The validation query is built after the fixed filter but
										' before the temporary filter. The temporary filter
										' therefore narrows only the displayed list and never the
										' validation. The query leaves out the ORDER BY tail,
										' which a derived table does not need.
										.ValidationString = "Select a.* from (" & Mask & ") a Where " & sender.Cell(sender.Row, "InputValue").Tag & "='@'"
										If Dynamic.DynamicTempFilter <> "" Then
											Mask = Mask & IIf(HaveWhere, " And ", " Where ") & "(" & Dynamic.DynamicTempFilter & ")"
										End If
										.SourceString = Mask & strMid
										.TextField = sender.Cell(sender.Row, "InputValue").Tag
										.ValueField = sender.Cell(sender.Row, "ReturnValue").Tag
										' Validation is on only when the displayed and returned
										' fields differ.
										.Validation = .TextField <> .ValueField
										.ColumnInfo = sender.Item(sender.Row, "ColumnInfo")
									Else
										.SrcField = sender.Cell(sender.Row, "ReturnValue").Tag
										.FilterField = sender.Cell(sender.Row, "InputValue").Tag
										.DisplayField = sender.Cell(sender.Row, "DescriptValue").Tag
										' The MultiSelector reads its source table from the
										' TableAlias tag when the tab holds an EasyGrid or the
										' sender is GridWhere. In every other case it reads the
										' ColumnInfo tag.
										If TypeOf TabControlWhere.SelectedTab.Tag Is EasyGrid Then
											.SrcTable = sender.Cell(sender.Row, "TableAlias").Tag
										ElseIf sender Is GridWhere Then
											.SrcTable = sender.Cell(sender.Row, "TableAlias").Tag
										Else
											.SrcTable = sender.Cell(sender.Row, "ColumnInfo").Tag
										End If
										.FixedFilter = sender.Item(sender.Row, "FixedFilter")
									End If
									Dynamic = Nothing
								End With
							End If
							' Types 2 and 4 are numeric and all other types are treated as
							' strings.
							Select Case sender.Item(sender.Row, "DataType")
								Case 2, 4
									Cbo.DataType = Input.EasyComboBox.FieldTypeEnum.Numeric
								Case Else
									Cbo.DataType = Input.EasyComboBox.FieldTypeEnum.String
							End Select
							sender.Cols("InputValue").Editor = Cbo
						Else
							sender.Cols(sender.Col).EditMask = sender.Cell(sender.Row, "DataType").Tag
						End If
				End Select
				' Editing starts on entry, so the chosen editor opens without a second click.
				sender.StartEditing()
		End Select
	End Sub

#End Region
End Class
