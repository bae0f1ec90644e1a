' Starts a new record on the data window, either blank or as a copy of the record being shown.
' AddNew checks the account set and browse mode, and lets BeforeAddNew handlers cancel the add or
' switch copy mode. It then fills default values, resets or copies each EasyGrid, reapplies field
' expressions, and finally moves focus and raises BeginAddNew. The grid pass must finish before
' the editor pass, because editor expressions recalculate grid columns. QuoteFilterValue quotes
' the values used in the detail-grid filters that are built while grid sources are reloaded.
Imports System.ComponentModel
Imports Easy.Win.Input
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyUser
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid
Imports AForge.Video

Partial Public Class DataWindow
Inherits UserControl

' BeforeDataID is declared in DataWindow.vb; this repeat stays out of the build.
'<EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), Browsable(False)> Public BeforeDataID As Object
'*******************************************************
'-----插入数据
'*******************************************************
Public Function AddNew(Optional ByVal Copy As Boolean = False) As Boolean
Dim v As Object
' Only the current account set may be edited; a historical connection is refused with a message
' and False.
If Not CnnMain Is CnnAccount Then
MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
Return False
End If
' Outside browse mode the function leaves without changes and returns False, so a record already
' being added or edited is not reset.
If m_OperateMode <> OperateModeEnum.Brow Then Exit Function
#Region "*****BeforeAddNew******"
Dim ArgsBefore As New BeforeAddNewEventArgs
'????????????
ArgsBefore.Copy = Copy
RaiseEvent BeforeAddNew(Me, ArgsBefore)
If ArgsBefore.Cancel Then Return False
' A handler may turn copy mode on or off, and the rest of the method follows the handler's choice.
Copy = ArgsBefore.Copy
ArgsBefore = Nothing
#End Region

'????????
BeforeDataID = m_CurDataID
' The shown record's ID is kept in BeforeDataID, and zero marks the current record as not yet
' saved.
m_CurDataID = 0
''????????????
ModDW.SetReadOnly(Me, False)
SetDefaultValue(Me, Copy)
'????????
v = Me(UserPrimaryKey)
' A blank or automatic default means the key is generated later, so the localized auto-code text
' is shown; any other default leaves the key empty for entry.
If Not (v.DB_DefaultValue = "" OrElse v.DB_DefaultValue = "自动" OrElse v.DB_DefaultValue = "自动生成") Then
v.Value = ""
Else
v.Value = EasyUser.GetLanguageText("Bill.Component.DataWindow.AutoCode", "自动生成")
End If
'??????'
v = BaseItemCheckBox("FIsCopy")
If Not v Is Nothing Then v.Value = Copy
''????????
m_OperateMode = OperateModeEnum.Add
''??????????
SetStateWithExpress(Me)
''?????
Dim G As EasyGrid, i, j As Integer
For Each v In ControlsX
If TypeOf v Is EasyGrid Then
	G = v
	''???????????EasyGrid.Expression??????
	ModDW.ExplanGridColExpressionForExpand(Me, v)
	v.Redraw = False
	If G.AllowEditing Then
		' Grids are cleared unless this is a copy and the grid itself allows copying its rows.
		If Not Copy Or Not G.DB_IsCopy Then
			'?????????
			G.Rows.Count = 0
			G.ResetDataStatus()
			G.ReSetFooter()
			If G.DB_SelSourceString <> "" Then
				If LCase(Strings.Left(G.DB_SelSourceString, 7)) = "select " Then
					Dim strSQL As String
					Dim strSort As String
					Dim i1 As Integer
					Dim DBString As String
					strSQL = SetDynFormat(Me, G.DB_SelSourceString)
					strSort = ""
					' The ORDER BY part is cut off so the filter can be joined to the WHERE part,
					' and it is appended back after the filter.
					i1 = EasyWhere.FindSQLWord(strSQL, "order")
					If i1 > 0 Then
						strSort = Mid(strSQL, i1)
						strSQL = Strings.Left(strSQL, i1 - 1)
					End If
					DBString = G.DB_SelSrcAttachFilter
					If G.DB_SelActiveBy <> "" Then
						Dim v1 As Object
						' The value of the header field named by DB_SelActiveBy limits the loaded
						' rows to those whose DB_FilterField equals it.
						v1 = Me(G.DB_SelActiveBy)
						If Not (v1 Is Nothing) Then
							DBString = DBString & IIf(DBString = "", "", " And ") & G.DB_FilterField & "=" & QuoteFilterValue(v1.DataType, v1.Value)
						End If
					End If
					i1 = EasyWhere.FindSQLWhere(strSQL)
					If DBString <> "" Then
						strSQL = strSQL & IIf(i1 > 0, " And ", " Where ") & DBString
					End If
					strSQL = strSQL & strSort
					FillGrid(v, strSQL, Nothing, True, False, False, True)
					G.Redraw = True
					G.ScrollToRow(0)
					G.Redraw = False
				End If
			End If
			'???????????????
			'????????
			Dim str1 As String
			' The second tab-separated part of DB_EditableExpress decides whether the grid is
			' editable now; an empty part counts as editable.
			str1 = Trim(EasyFC.GetSubString(v.DB_EditableExpress, "" & vbTab & "", 2))
			If str1 = "" OrElse (str1 <> "" AndAlso GetBaseItemExpressionValue(Me, v, v.Row, str1)) Then
				' With no default row count, one row is added only if the source query returned
				' none; otherwise the given number is added after any loaded rows.
				If G.DB_EditDefaultRows = 0 Then
					If G.Rows.Count = 0 Then
						G.Rows.Insert()
					End If
				Else
					For i = 1 To G.DB_EditDefaultRows
						G.Rows.Insert()
					Next
					G.Redraw = True
					G.ScrollToRow(0)
					G.Redraw = False
				End If
			End If
		Else
			G.ResetDataStatus()
			For j = 0 To G.Cols.Count - 1
				If G.Cols(j).DB_IsCopy Then
					'Copyʱ????ͼ???ֶ?????????,?????????????????Guid?????????Ϣ
					If (G.Cols(j).FieldType = EasyGrid.Column.FieldTypeEnum.Document OrElse G.Cols(j).FieldType = EasyGrid.Column.FieldTypeEnum.Image) AndAlso G.Cols(j).DB_EditorType = 1 AndAlso G.Cols(j).Update Then
						For i = 0 To G.Rows.Count - 1
							If G.Item(i, j, , True) <> "" Then
								If G.Cell(i, j).UserData Is Nothing Then
									G.Cell(i, j).UserData = EasyFC.GetServerFileBytes(CnnMain, G.Cols(j).DB_TempAttachFilter & "/" & G.Item(i, j, , True))
								End If
								G.ItemState(i, j) = EasyGrid.ModifiedStateEnum.DataModified
								G.ItemOriginal(i, j) = ""
							End If
						Next
					Else
						' Copied columns defaulting to @SUID or @GUID get a fresh value for each
						' row, so the copy does not reuse the source's identifiers.
						If G.Cols(j).DefaultValue = "@SUID" OrElse G.Cols(j).DefaultValue = "@GUID" Then
							For i = 0 To G.Rows.Count - 1
								G.Item(i, j, , True) = EasyBase.GetDefaultValue(G.Cols(j).DefaultValue)
							Next
						End If
					End If
				Else
					'???fBillID??????????????
					If LCase(G.Cols(j).FieldName) <> "fbillid" AndAlso LCase(G.Cols(j).FieldName) <> "forder" Then
						If G.Cols(j).Expression <> "" Then
							'?????????
							G.ReCalculate(j)
						ElseIf G.Cols(j).DB_SelActiveByField = "" OrElse (G.Cols(j).DB_SelActiveByField <> "" AndAlso G.Cols(j).Update) Then 'ch2006.8.8
							'???¼????ͬʱ???????????ֶ?????????????
							If Trim(G.Cols(j).DefaultValue) = "" OrElse G.Cols(j).DefaultValue = "@PreviousRow" Then
								For i = 0 To G.Rows.Count - 1
									G.Item(i, j, , True) = ""
								Next
							Else
								For i = 0 To G.Rows.Count - 1
									G.Item(i, j, , True) = G.GetExpressionValue(EasyBase.GetDefaultValue(G.Cols(j).DefaultValue), i)
								Next
							End If
						End If
					End If
				End If
			Next
			''?????δ?
			For i = 0 To G.Rows.Count - 1
				' Every copied row is marked modified so that it is saved as new data.
				G.ItemState(i) = EasyGrid.ModifiedStateEnum.DataModified
			Next
			If G.DB_EditDefaultRows > 0 Then
				'?????????????????????????ʾ
				i = G.Rows.Count
				' A copy shorter than the default row count is padded, so 2 copied rows with
				' DB_EditDefaultRows of 5 get 3 empty rows.
				If i < G.DB_EditDefaultRows Then
					Dim strEditableExpress As String = Trim(EasyFC.GetSubString(v.DB_EditableExpress, "" & vbTab & "", 2))
					If strEditableExpress = "" OrElse (strEditableExpress <> "" AndAlso GetBaseItemExpressionValue(Me, v, v.Row, strEditableExpress)) Then
						For j = G.Rows.Count + 1 To G.DB_EditDefaultRows
							G.Rows.Insert()
						Next
						G.Redraw = True
						G.ScrollToRow(0)
						G.Redraw = False
					End If
				End If
			End If
		End If
		''?????????
		If G.DB_ActiveColBeginNew <> "" Then G.Col = G.Cols.IndexOf(G.DB_ActiveColBeginNew, True)
	Else
		' Grids that do not allow editing are left with no rows in a new record.
		G.Rows.Count = 0
		G.ResetDataStatus()
		G.ReSetFooter()
	End If
	v.Redraw = True
	'????????????
	ExeExpressionForGridFooter(Me, IIf(v.Name = "", v.UpdateTableName, v.Name), -1)
	G = Nothing
End If
Next
''????????????
For Each v In ControlsX
If TypeOf v Is EasyTextBox OrElse TypeOf v Is EasyComboBox OrElse TypeOf v Is EasyDatePicker OrElse TypeOf v Is EasyCheckBox OrElse TypeOf v Is EasyRadioButton Then
	' In copy mode only non-copied editors with an expression are recomputed, while copied values
	' stay.
	If Copy Then
		If Not v.DB_IsCopy Then
			If v.DB_Expression <> "" Then
				v.Value = GetBaseItemExpressionValue(Me, v.DB_Expression)
			End If
		End If
	Else
		' In a blank record, an editor whose default gave a non-empty text or a non-zero number
		' pulls its linked selection data and reruns the expressions and grid columns that depend
		' on it.
		If (TypeOf v Is EasyTextBox OrElse TypeOf v Is EasyComboBox OrElse TypeOf v Is EasyDatePicker) AndAlso (((v.DataType = EasyFC.FieldType.String Or v.DataType = EasyFC.FieldType.String) AndAlso v.Text <> "") OrElse (v.DataType = EasyFC.FieldType.Numeric AndAlso v.Value <> 0)) Then
			''??ǹؼ?????ͬʱ?????Ĭ????
			If Trim(v.DB_FieldName) <> "" Then
				SelDataInfoToBaseItem(Me, v, True)
			End If
			ExeBaseItemExpression(Me, v.DB_FieldName)
			ReCalGridColExpressionForBaseItemValueChanged(Me, IIf(v.DB_FieldName <> "", v.DB_FieldName, v.Name))
		End If
	End If
End If
Next
SetVisible(Me, OperateModeEnum.Add)
'?ý?????????
If m_ActiveEditorBeginNew <> "" Then
v = ModDW.BaseItemEditor(Me, m_ActiveEditorBeginNew)
If Not v Is Nothing Then
	' _BeginAddNew is true only while focus moves to the start editor.
	_BeginAddNew = True
	v.Focus()
	Me.ActiveControl = v
	_BeginAddNew = False
Else
	' If no editor has that name, a grid with that name gets the focus instead.
	v = ModDW.Grid(Me, m_ActiveEditorBeginNew)
	If Not v Is Nothing Then
		v.Focus()
	End If
End If
End If
''????EasyComboBox????????
v = GetActiveControl(Me.ActiveControl)
If TypeOf v Is EasyTextBox OrElse TypeOf v Is EasyComboBox OrElse TypeOf v Is EasyDatePicker Then
' Editing starts at once on the focused control, and a combo box also loads its item source.
v.StartEditing()
If TypeOf v Is EasyComboBox Then
	GetBaseItemSourceString(v)
End If
ElseIf TypeOf v Is EasyGrid Then
' A grid starts editing only if it has a row to edit.
If v.Rows.Count > 0 Then v.StartEditing()
End If
''????ί?
Dim Args As New BeginAddNewEventArgs
' Handlers learn whether the record began as a copy.
Args.IsCopy = Copy
RaiseEvent BeginAddNew(Me, Args)
Args = Nothing
Return True
End Function

''' <summary>
''' Wraps Value in the quote mark that GetMark gives for DataType, doubling inner apostrophes when
''' that mark is one, so it's becomes 'it''s'; a null Value gives an empty quoted text.
''' </summary>
Private Function QuoteFilterValue(ByVal DataType As Object, ByVal Value As Object) As String
Dim Mark As String = EasyFC.GetMark(DataType)
Dim Text As String = "" & Value
If Mark = "'" Then Text = Replace(Text, "'", "''")
Return Mark & Text & Mark
End Function
End Class
