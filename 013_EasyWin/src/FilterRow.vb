' Adds a filter row to an EasyGrid's C1FlexGrid. The row is an extra fixed row, inserted right
' below the existing fixed rows, where the user picks or types a condition for each column.
' Clicking a filter cell fills its drop-down with that column's distinct values, first building a
' DataTable from the grid rows if the grid has no data source. Ending an edit turns the filter
' cells into a DataView RowFilter and refills the grid from that view. The constructor wires
' KeyDown, BeforeMouseDown and AfterEdit, and these handlers share _row, FilterCol and the
' "Filter" style.
Imports C1.Win.C1FlexGrid

Friend Class FilterRow
	Private Grid As EasyGrid
	Private _flex As C1FlexGrid
	Private _style As CellStyle
	''' <summary>
	''' Flex index of the filter row. It stays -1 until SetFilterRow runs, and UpdateFilter does
	''' nothing while it is negative.
	''' </summary>
	Private _row As Integer = -1
	Private _col As Integer = -1
	''' <summary>
	''' Zero-based grid column (flex column minus one) whose combo list was built last, so SetCombo
	''' can skip rebuilding it.
	''' </summary>
	Private FilterCol As Integer = -1
#Region "初始化"
	Public Sub New(ByVal Grid As EasyGrid)
		Me.Grid = Grid
		_flex = Grid.FlexGrid
		Me.SetFilterRow()
		AddHandler _flex.KeyDown, New KeyEventHandler(AddressOf Me._flex_KeyDown)
		AddHandler _flex.BeforeMouseDown, New BeforeMouseDownEventHandler(AddressOf Me._flex_BeforeMouseDown)
		AddHandler _flex.AfterEdit, New RowColEventHandler(AddressOf Me._flex_AfterEdit)
		_flex.Select(_row, _flex.Cols.Fixed)

	End Sub

	Public Sub SetFilterRow()
		' The row is inserted at the old Fixed count and Fixed is then raised by one, so the
		' filter row becomes the last fixed row and stays above the scrolling data.
		_row = _flex.Rows.Fixed
		_flex.Rows.Insert(_row)
		_flex.Rows.Fixed += 1
		_style = _flex.Styles.Add("Filter", _flex.Styles.Frozen)
		_style.BackColor = System.Drawing.SystemColors.Info
		_style.ForeColor = System.Drawing.SystemColors.InfoText
		_style.Border.Direction = BorderDirEnum.Horizontal
		_flex.Rows(_row).Style = _style
		_flex.Rows(_row).Visible = m_Visible
		FilterCol = -1
	End Sub

#End Region

	Private Sub _flex_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
		' F3, or Up from the first data row, moves the cursor into the filter row in the current
		' column.
		If e.KeyCode = Keys.F3 OrElse (e.KeyCode = Keys.Up AndAlso _flex.Row = _row + 1) Then
			_flex.Select(_row, _flex.Col)
			e.Handled = True
		End If
		' Delete in the filter row empties every non-fixed filter cell and reapplies, which
		' removes all filtering.
		If e.KeyCode = Keys.Delete AndAlso _flex.Row = _row Then
			For i As Integer = _flex.Cols.Fixed To _flex.Cols.Count - 1
				_flex(_row, i) = Nothing
			Next
			Me.UpdateFilter()
			e.Handled = True
		End If
	End Sub

	Private Sub SetCombo(ByVal col As Integer)
		Dim i As Integer
		' Without a data source, a DataTable is built from the primary buffer, skipping node rows.
		' Empty dates become DBNull so the typed column accepts them.
		If Grid.DataSource Is Nothing Then
			Dim Row0 = _flex.Rows.Fixed
			Grid.DataSource = New DataTable
			For i = 0 To Grid.Cols.Count - 1
				Grid.DataSource.Columns.Add(Grid.Cols(i).FieldName, ModGrid.GetDataType(Grid.Cols(i).FieldType))
			Next
			For r As Integer = 0 To Grid.Rows.Count - 1
				If Not Grid.FlexGrid.Rows(r + Row0).IsNode Then
					Dim dr As DataRow = Grid.DataSource.NewRow
					For i = 0 To Grid.Cols.Count - 1
						If Grid.Cols(i).FieldType = EasyGrid.Column.FieldTypeEnum.Date Then
							If Grid.Item(r, i, EasyGrid.BufferNameEnum.PrimaryBuffer, True) = Nothing Then
								dr(i) = System.DBNull.Value
							Else
								dr(i) = Grid.Item(r, i, EasyGrid.BufferNameEnum.PrimaryBuffer, True)
							End If
						Else
							dr(i) = Grid.Item(r, i, EasyGrid.BufferNameEnum.PrimaryBuffer, True)
						End If
					Next i
					Grid.DataSource.Rows().Add(dr)
				End If
			Next
		End If
		' The same column clicked again keeps its existing list.
		If FilterCol = col Then Exit Sub
		FilterCol = col
		Dim ColIndex As Integer = Grid.DataSource.Columns.IndexOf(Grid.Cols(col).FieldName)
		If ColIndex = -1 Then Exit Sub
		Dim list As New ArrayList
		Dim view As Data.DataView = Grid.DataSource.DefaultView
		Dim S As String
		' Values come from DefaultView, so only rows passing the current filter are listed. The
		' extra "更多选项..." entry later lets the user load values from all rows.
		For i = 0 To view.Count - 1
			S = EasyFC.IsNull(view(i)(ColIndex), "", "", False)
			If Not list.Contains(S) Then
				list.Add(S)
			End If
		Next
		list.Sort()
		If view.RowFilter <> "" Then
			list.Add("更多选项...")
		End If
		view = Nothing
		' The list starts with a blank entry, then operator shortcuts by type. For example, a
		' numeric column holding 1 and 2 gives "| |>0|<>0|<0|1|2".
		Dim ComboList As String = "| "
		If Grid.Cols(col).FieldType = EasyGrid.Column.FieldTypeEnum.Numeric Then
			ComboList &= "|>0|<>0|<0"
		ElseIf Grid.Cols(col).FieldType = EasyGrid.Column.FieldTypeEnum.String OrElse Grid.Cols(col).FieldType = EasyGrid.Column.FieldTypeEnum.Date Then
			ComboList &= "|<>''|=''"
		End If
		For i = 0 To list.Count - 1
			ComboList &= "|" & list(i)
		Next
		list = Nothing
		' Each column's style is created once from the filter style and reused for later list
		' updates.
		Dim S1 As CellStyle = _flex.GetCellStyle(_row, col + 1)
		If S1 Is Nothing Then
			S1 = _flex.Styles.Add("CellStyle" & col, _style)
			S1.TextAlign = Grid.Cols(col).TextAlign
			_flex.SetCellStyle(_row, col + 1, S1)
		End If
		S1.ComboList = ComboList
	End Sub

	Private Sub _flex_BeforeMouseDown(ByVal sender As Object, ByVal e As BeforeMouseDownEventArgs)
		' Left clicks on the filter row are handled here, and e.Cancel suppresses the default
		' handling. A click on a fixed column only commits the current edit.
		If e.Button = MouseButtons.Left AndAlso _row > 0 Then
			If _flex.MouseRow = _row Then
				Grid._C1Processing = True
				Dim Col As Integer = _flex.MouseCol
				If Col < _flex.Cols.Fixed Then
					_flex.FinishEditing(True)
				Else
					_flex.FinishEditing()
					_col = Col
					_flex.Row = _row
					_flex.Col = Col
					Me.SetCombo(Col - 1)
					_flex.StartEditing(_row, Col)
				End If
				e.Cancel = True
				Grid._C1Processing = False
			End If
		End If
	End Sub

	Private Sub _flex_AfterEdit(ByVal sender As Object, ByVal e As RowColEventArgs)
		If e.Row = _row Then
			If Trim(_flex(e.Row, e.Col)) = "" Then
				_flex(e.Row, e.Col) = ""
			End If
			' Choosing "更多选项..." keeps the current entries but drops the last one (cut at the
			' final "|"). It then appends every DataTable value not yet listed, clears the cell
			' and reopens the editor.
			If _flex(e.Row, e.Col) = "更多选项..." Then
				Dim ColIndex As Integer = Grid.DataSource.Columns.IndexOf(Grid.Cols(Me.FilterCol).FieldName)
				If ColIndex = -1 Then Exit Sub
				Dim S1 As CellStyle = _flex.GetCellStyle(_row, e.Col)
				Dim ComboList As String = Left(S1.ComboList, InStrRev(S1.ComboList, "|") - 1)
				Dim list() As String = Split(ComboList, "|")
				Dim Vals As New ArrayList
				Dim i As Integer
				For i = 0 To list.Length - 1
					Vals.Add(list(i))
				Next

				Dim table As Data.DataTable = Grid.DataSource
				For i = 0 To table.Rows.Count - 1
					If Not Vals.Contains(CStr(EasyFC.IsNull(table.Rows(i)(ColIndex), "", "", False))) Then Vals.Add(CStr(EasyFC.IsNull(table.Rows(i)(ColIndex), "", "", False)))
				Next
				table = Nothing
				ComboList = ""
				For i = 0 To Vals.Count - 1
					ComboList &= "|" & Vals(i)
				Next
				Vals = Nothing
				S1.ComboList = ComboList
				_flex(e.Row, e.Col) = ""
				_flex.StartEditing()
			Else
				UpdateFilter()
			End If
		End If
	End Sub

	Private m_Visible As Boolean = True
	Public Property Visible() As Boolean
		Get
			Return m_Visible
		End Get
		Set(ByVal Value As Boolean)
			_flex.Rows(_row).Visible = Value
			m_Visible = Value
		End Set
	End Property

	''' <summary>
	''' Clears every column of the filter row, the fixed ones included, and reapplies the filter
	''' only when Update is true.
	''' </summary>
	Public Sub Clear(ByVal Update As Boolean)
		If _row < _flex.Rows.Count Then
			For i As Integer = 0 To _flex.Cols.Count - 1
				_flex(_row, i) = Nothing
			Next
		End If
		If Update Then
			Me.UpdateFilter()
		End If
	End Sub

	Private Sub UpdateFilter()
		If _row < 0 Then Exit Sub
		If Grid.DataSource Is Nothing Then Exit Sub
		Me.SetFilter()
		' The _FilterRowFill flag is raised only for the duration of the Fill. Afterwards the
		' cursor returns to the filter row.
		Grid._FilterRowFill = True
		Grid.Fill(Grid.DataSource, False, False, True)
		Grid._FilterRowFill = False
		_flex.Row = _row
	End Sub
	''' <summary>
	''' A leading run of "&lt;&gt;=" is split from its operand by a space, so "&gt;=5" becomes
	''' "&gt;= 5". Text made only of operators returns "", and that cell is ignored. String and
	''' Object columns get a contains match with wildcards escaped: "a*b" becomes " like '*a[*]b*'".
	''' Other column types get an equality with quotes doubled.
	''' </summary>
	Private Function BuildFilterExpression(ByVal col As Integer, ByVal expr As String) As String
		Const ops As String = "<>="
		Dim i As Integer
		If ops.IndexOf(Left(expr, 1)) > -1 Then
			For i = 0 To expr.Length - 1
				If ops.IndexOf(Mid(expr, i + 1, 1)) < 0 Then
					Dim Rtn As String = expr.Substring(0, i) & " "
					Rtn &= String.Format("{0}", expr.Substring(i).Trim())
					Return Rtn
				End If
			Next
			Return ""
		End If
		If (Grid.Cols(col - 1).FieldType = EasyGrid.Column.FieldTypeEnum.String) Or Grid.Cols(col - 1).FieldType = EasyGrid.Column.FieldTypeEnum.Object Then
			Dim s1 As String, S2 As String
			For i = 1 To Len(expr)
				s1 = Mid(expr, i, 1)
				If s1 = "%" OrElse s1 = "*" OrElse s1 = "[" OrElse s1 = "]" Then
					S2 = S2 & "[" & s1 & "]"
				ElseIf s1 = "'" Then
					S2 = S2 & "''"
				Else
					S2 = S2 & s1
				End If
			Next
			Return String.Format(" like '*{0}*'", S2)
		Else
			Return String.Format(" = '{0}'", expr.Replace("'", "''"))
		End If
	End Function

	Friend Sub SetFilter()
		Try
			' The cell text is saved here and written back after RowFilter changes.
			Dim cr As CellRange = _flex.GetCellRange(_row, 0, _row, _flex.Cols.Count - 1)
			Dim clip As String = cr.Clip
			Dim filter As New System.Text.StringBuilder
			For i As Integer = _flex.Cols.Fixed To _flex.Cols.Count - 1
				Dim expr As String = _flex.GetDataDisplay(_row, i).TrimEnd()
				If expr.Length > 0 Then
					expr = BuildFilterExpression(i, expr)
					If expr.Length > 0 Then
						If filter.Length > 0 Then filter.Append(" And ")
						' Numeric and Boolean columns treat null as 0. Date columns map "= ''" and
						' "<> ''" to Is Null and Is Not Null. Other columns treat null as ''.
						If Grid.Cols(i - 1).FieldType = EasyGrid.Column.FieldTypeEnum.Numeric OrElse Grid.Cols(i - 1).FieldType = EasyGrid.Column.FieldTypeEnum.Boolean Then
							filter.AppendFormat("IsNull([{0}],0){1}", Grid.Cols(i - 1).FieldName, expr)
						ElseIf Grid.Cols(i - 1).FieldType = EasyGrid.Column.FieldTypeEnum.Date Then
							Select Case expr
								Case "= ''"
									filter.AppendFormat("[{0}]{1}", Grid.Cols(i - 1).FieldName, " Is Null")
								Case "<> ''"
									filter.AppendFormat("[{0}]{1}", Grid.Cols(i - 1).FieldName, " Is Not Null")
								Case Else
									filter.AppendFormat("[{0}]{1}", Grid.Cols(i - 1).FieldName, expr)
							End Select
						Else
							filter.AppendFormat("IsNull([{0}],''){1}", Grid.Cols(i - 1).FieldName, expr)
						End If
					End If
				End If
			Next i
			Dim filterString As String = filter.ToString()
			' If the filter is unchanged, the method exits without touching the view.
			If filterString = Grid.DataSource.DefaultView.RowFilter Then Exit Sub
			_flex(_row, 0) = Nothing
			Grid.DataSource.DefaultView.RowFilter = filterString
			cr.Clip = clip
		Catch ex As Exception
			MsgBox(ex.Message, MsgBoxStyle.Exclamation)
		End Try
	End Sub


End Class
