' Copies rows of a DataTable into an EasyGrid, matching each grid column to a table column by
' field name or by source field. The string overloads build or take a SQL text, load it through
' CnnAccount.GetDataTable and hand the table to the DataTable overload, which does all the
' writing. An optional unique-column check finds grid rows that already hold a table row, and then
' either skips them or overwrites them. Image and Document columns get extra handling: decoded
' blobs, files fetched from the server, and display text. The two event handlers climb the control
' parents to the enclosing DataWindow and rerun its expressions.
#Region " --- Imports --- "
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Input
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyPrint
Imports Easy.Win.EasyReport
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyWhere
Imports Easy.Win.DB
Imports Easy.Win.FC.EasyFC
Imports Easy.Win.Input
Imports System.drawing.Printing
Imports System.Data.OleDb
Imports System.IO
#End Region '/ Imports

Partial Module ModFunctionLibs

	''' <summary>
	''' For each table row this picks a target grid row (a matched existing row, the current row, or
	''' the next row, inserting one when needed). It then writes every fillable column to the
	''' primary buffer, with RaiseItemChanged passed on each write.
	''' </summary>
	Public Sub FillGrid(ByVal Grid As EasyGrid, _
	ByVal dt As DataTable, _
	Optional ByVal NotFillCols As String = Nothing, _
	Optional ByVal FillByRelSrcField As Boolean = True, _
	Optional ByVal CheckExistsByUnique As Boolean = False, _
	Optional ByVal OverWriterExists As Boolean = False, _
	Optional ByVal OverWriterCurRow As Boolean = False, _
	Optional ByVal RaiseItemChanged As Boolean = True)

		' An empty table returns before editing state is touched or any row is inserted.
		If dt.Rows.Count = 0 Then Return

		Dim sNotFillCols As String()

		'»ñÈ¡²»ÖÃÖµµÄÁÐÃû
		If NotFillCols <> "" Then
			' When NotFillCols is empty, sNotFillCols stays Nothing and InNotFillCols returns
			' False for every column. Entries are later trimmed and compared case-insensitively,
			' so "fA, fb" excludes fA and fB.
			sNotFillCols = Split(NotFillCols, ",")
		End If

		' sSrcFields and sUniqueNames are parallel: the table column to read and the grid column
		' to search, index by index.
		Dim sSrcFields() As String
		Dim iUnique As Integer

		Dim sUniqueNames() As String

		Dim ir As Integer, ic As Integer

		Dim vUnique() As Object

		'Èç¹û¾ö¶¨¼ì²é×¼ÐÎµÄÖØ¸´, ÔòÉèÖÃ¼ì²é¶ÔÏóµÄ×ÊÁÏ
		If CheckExistsByUnique Then

			' Only Unique columns whose value can be read from dt join the key. Example: a Unique
			' column with FieldName "fCode", DB_SrcTable "t" and DB_SrcField "code" gives the pair
			' ("fCode","fCode") if dt has fCode, else ("fCode","code") if dt has code, else
			' nothing.
			For ic = 0 To Grid.Cols.Count - 1
				If (Grid.Cols(ic).Unique) Then
					If Grid.Cols(ic).DB_SrcTable = "" And Grid.Cols(ic).DB_SrcField <> "" Then
						If dt.Columns.IndexOf(Grid.Cols(ic).DB_SrcField) >= 0 Then
							ReDim Preserve sUniqueNames(iUnique)

							sUniqueNames(iUnique) = Grid.Cols(ic).FieldName
							ReDim Preserve sSrcFields(iUnique)
							sSrcFields(iUnique) = Grid.Cols(ic).DB_SrcField
							iUnique += 1
						End If
					Else
						If dt.Columns.IndexOf(Grid.Cols(ic).FieldName) >= 0 Then
							ReDim Preserve sUniqueNames(iUnique)

							sUniqueNames(iUnique) = Grid.Cols(ic).FieldName
							ReDim Preserve sSrcFields(iUnique)
							sSrcFields(iUnique) = Grid.Cols(ic).FieldName
							iUnique += 1
						ElseIf dt.Columns.IndexOf(Grid.Cols(ic).DB_SrcField) >= 0 Then

							ReDim Preserve sUniqueNames(iUnique)

							sUniqueNames(iUnique) = Grid.Cols(ic).FieldName
							ReDim Preserve sSrcFields(iUnique)
							sSrcFields(iUnique) = Grid.Cols(ic).DB_SrcField
							iUnique += 1
						End If
					End If

				End If
			Next

			' If no column qualified, sUniqueNames stays Nothing and the duplicate check is
			' skipped for every row.
			If iUnique > 0 Then ReDim vUnique(iUnique - 1)
		End If

		' AllowEditing is saved, turned off for the fill and restored after the loop.
		Dim bAllowEditing As Boolean = Grid.AllowEditing
		Grid.AllowEditing = False

		' Guarantees at least one row, so iRow and Grid.Row point at a real row.
		If Grid.Rows.Count = 0 Then Grid.Rows.Insert()
		Dim iExistRow As Integer = -1

		' iRow starts at the current row; each unmatched table row is placed after the previous
		' one.
		Dim iRow As Integer = Grid.Row

		For ir = 0 To dt.Rows.Count - 1

			If CheckExistsByUnique Then
				If Not sUniqueNames Is Nothing Then

					For iUnique = 0 To sUniqueNames.Length - 1

						vUnique(iUnique) = _
						dt.Rows(ir).Item(sSrcFields(iUnique))

					Next

					' Searches from grid row 0 for a row whose unique columns equal this table
					' row's key values.
					iExistRow = Grid.FindRow(vUnique, 0, sUniqueNames, False, False)

					If iExistRow >= 0 Then
						' Without OverWriterExists a match leaves iExistRow >= 0, so the If below
						' skips this table row entirely.
						If OverWriterExists Then iRow = iExistRow
					End If
				End If
			End If

			If iExistRow = -1 Or OverWriterExists Then
				If iExistRow = -1 Then
					' Example: the grid has 3 rows and the current row is 0. iRow becomes 1, and
					' unless row 1 is NewModified, Insert(1) adds a row there and pushes the old
					' rows down. Successive table rows therefore land consecutively below the
					' current row.
					If OverWriterCurRow AndAlso ir = 0 AndAlso Grid.Row >= 0 Then
						iRow = Grid.Row
					ElseIf iRow = Grid.Rows.Count - 1 Then
						If Grid.ItemState(iRow, EasyGrid.BufferNameEnum.PrimaryBuffer) <> EasyGrid.ModifiedStateEnum.NewModified Then
							iRow = Grid.Rows.Insert()
							Grid.Row = iRow
						End If
					Else
						iRow += 1
						If Grid.ItemState(iRow, EasyGrid.BufferNameEnum.PrimaryBuffer) <> EasyGrid.ModifiedStateEnum.NewModified Then
							iRow = Grid.Rows.Insert(iRow)

							Grid.Row = iRow
						Else
							Grid.Row = iRow
						End If
					End If
				Else
					If OverWriterExists = False Then Continue For
				End If

				For ic = 0 To Grid.Cols.Count - 1
					If Not InNotFillCols(sNotFillCols, Grid.Cols(ic).FieldName) Then

						' fBillID, fOrder and blank-named columns are never filled, whatever
						' NotFillCols says.
						If LCase(Trim(Grid.Cols(ic).FieldName)) _
						= "fbillid" _
						Or LCase(Trim(Grid.Cols(ic).FieldName)) _
						= "forder" _
						Or Trim(Grid.Cols(ic).FieldName) = "" Then

							Continue For
						End If

						' vd stays Nothing when no table column matches, and the cell is left
						' untouched. DBNull is not Nothing, so it is still written.
						Dim vd = Nothing
						' The same lookup rule as for the unique key. FillByRelSrcField gates only
						' the fallback to DB_SrcField.
						If Grid.Cols(ic).DB_SrcTable = "" AndAlso Grid.Cols(ic).DB_SrcField <> "" Then
							If dt.Columns.IndexOf(Grid.Cols(ic).DB_SrcField) >= 0 Then
								vd = dt.Rows(ir).Item(Grid.Cols(ic).DB_SrcField)

							End If
						Else
							If dt.Columns.IndexOf(Grid.Cols(ic).FieldName) >= 0 Then
								vd = dt.Rows(ir).Item(Grid.Cols(ic).FieldName)
							ElseIf FillByRelSrcField Then
								If dt.Columns.IndexOf(Grid.Cols(ic).DB_SrcField) >= 0 Then
									vd = dt.Rows(ir).Item(Grid.Cols(ic).DB_SrcField)
								End If
							End If
						End If

						'ÉÁË¸
						If Not IsNothing(vd) Then
							Select Case Grid.Cols(ic).FieldType

								Case EasyGrid.Column.FieldTypeEnum.Image

									' With editor type 0 the table holds the image bytes. They are
									' decoded into the cell, and the raw bytes are kept as
									' FlexGrid user data only for updatable columns. FlexGrid
									' positions are offset by the fixed rows and one leading
									' column.
									If Grid.Cols(ic).DB_EditorType = 0 Then
										If IsDBNull(vd) Then
											Grid.Item(iRow, ic, EasyGrid.BufferNameEnum.PrimaryBuffer, RaiseItemChanged) = Nothing
											Grid.FlexGrid.SetUserData(iRow + Grid.FlexGrid.Rows.Fixed, ic + 1, Nothing)

											Continue For
										End If

										Dim blob As Byte() = vd

										Dim ms As New MemoryStream(blob)

										Grid.Item(iRow, ic, EasyGrid.BufferNameEnum.PrimaryBuffer, RaiseItemChanged) = System.Drawing.Image.FromStream(ms)
										ms = Nothing

										If Grid.Cols(ic).Update Then
											Grid.FlexGrid.SetUserData(iRow + Grid.FlexGrid.Rows.Fixed, ic + 1, blob)
										End If
										blob = Nothing
									Else
										If IsNull(vd, "", "", False) = "" Then
											Grid.Item(iRow, ic, EasyGrid.BufferNameEnum.PrimaryBuffer, RaiseItemChanged) = ""
											Grid.FlexGrid.SetCellImage(iRow + Grid.FlexGrid.Rows.Fixed, ic + 1, Nothing)

											Grid.Cell(iRow, ic).UserData = Nothing
										Else
											' Here vd is a file name. The server path is the
											' attach filter (its second "|" piece when
											' GetSubStringN reports 2), then "/", then the name.
											If Grid.Cols(ic).Update Then
												Dim sAttachFilter As String
												If GetSubStringN(Grid.Cols(ic).DB_TempAttachFilter, "|") = 2 Then
													sAttachFilter = GetSubString(Grid.Cols(ic).DB_TempAttachFilter, "|", 2)
												Else
													sAttachFilter = Grid.Cols(ic).DB_TempAttachFilter
												End If
												Dim blob As Byte() = GetServerFileBytes(CnnMain, sAttachFilter & "/" & vd)

												' Missing or empty bytes clear the value, the
												' picture and the user data, so no stale image stays
												' in a reused row.
												If Not blob Is Nothing AndAlso blob.Length > 0 Then
													Grid.Item(iRow, ic, EasyGrid.BufferNameEnum.PrimaryBuffer, RaiseItemChanged) = vd

													Dim ms As New IO.MemoryStream(blob)

													Grid.FlexGrid.SetCellImage(iRow + Grid.FlexGrid.Rows.Fixed, ic + 1, Image.FromStream(ms))
													ms = Nothing
													Grid.Cell(iRow, ic).UserData = blob
													blob = Nothing
												Else
													Grid.Item(iRow, ic, EasyGrid.BufferNameEnum.PrimaryBuffer, RaiseItemChanged) = ""
													Grid.FlexGrid.SetCellImage(iRow + Grid.FlexGrid.Rows.Fixed, ic + 1, Nothing)
													Grid.Cell(iRow, ic).UserData = Nothing
												End If
											Else
												' Non-updatable columns store only the name and
												' download nothing.
												Grid.Item(iRow, ic, EasyGrid.BufferNameEnum.PrimaryBuffer, RaiseItemChanged) = vd
											End If
										End If
									End If
								Case EasyGrid.Column.FieldTypeEnum.Document
									If Grid.Cols(ic).DB_EditorType = 0 Then
										If IsDBNull(vd) Then
											Grid.FlexGrid(iRow + Grid.FlexGrid.Rows.Fixed, ic + 1) = ""

											Grid.Item(iRow, ic, EasyGrid.BufferNameEnum.PrimaryBuffer, RaiseItemChanged) = Nothing
											Continue For
										End If

										Dim sd = ""
										' DB_DynFixedAttachFilter names another grid column. Its
										' value in the same table row, found by the same lookup
										' rule, becomes the display text sd.
										Dim lCol As Integer = Grid.Cols.IndexOf(Grid.Cols(ic).DB_DynFixedAttachFilter, True)
										If lCol >= 0 Then

											If Grid.Cols(lCol).DB_SrcTable = "" And Grid.Cols(lCol).DB_SrcField <> "" Then

												If dt.Columns.IndexOf(Grid.Cols(lCol).DB_SrcField) >= 0 Then
													sd = IsNull(dt.Rows(ir).Item(Grid.Cols(lCol).DB_SrcField), "", "", False)
												End If
											Else
												If dt.Columns.IndexOf(Grid.Cols(lCol).FieldName) >= 0 Then
													sd = IsNull(dt.Rows(ir).Item(Grid.Cols(lCol).FieldName), "", "", False)
												ElseIf FillByRelSrcField Then
													If dt.Columns.IndexOf(Grid.Cols(lCol).DB_SrcField) >= 0 Then
														sd = IsNull(dt.Rows(ir).Item(Grid.Cols(lCol).DB_SrcField), "", "", False)
													End If
												End If
											End If

										End If
										If Grid.Cols(ic).Format = "0" Then
											Grid.FlexGrid(iRow + Grid.FlexGrid.Rows.Fixed, ic + 1) = _
											sd
										Else
											' Mid drops the first character: sd ".pdf" displays as
											' "pdf" followed by EasyDocument.MessageText1.
											Grid.FlexGrid(iRow + Grid.FlexGrid.Rows.Fixed, ic + 1) _
											= Mid(sd, 2) & EasyDocument.MessageText1
										End If

										Grid.Item(iRow, ic, EasyGrid.BufferNameEnum.PrimaryBuffer, RaiseItemChanged) = vd
									Else
										If IsNull(vd, "", "", False) = "" Then
											Grid.FlexGrid(iRow + Grid.FlexGrid.Rows.Fixed, ic + 1) = ""
											Grid.Item(iRow, ic, EasyGrid.BufferNameEnum.PrimaryBuffer, RaiseItemChanged) = ""

											Grid.Cell(iRow, ic).UserData = Nothing
										Else
											If Grid.Cols(ic).Format = "0" Then
												If Grid.Cols(ic).DB_DynFixedAttachFilter <> "" Then
													Dim sd = ""
													Dim lCol As Integer = Grid.Cols.IndexOf(Grid.Cols(ic).DB_DynFixedAttachFilter, True)
													If lCol >= 0 Then

														If Grid.Cols(lCol).DB_SrcTable = "" And Grid.Cols(lCol).DB_SrcField <> "" Then

															If dt.Columns.IndexOf(Grid.Cols(lCol).DB_SrcField) >= 0 Then
																sd = IsNull(dt.Rows(ir).Item(Grid.Cols(lCol).DB_SrcField), "", "", False)
															End If
														Else
															If dt.Columns.IndexOf(Grid.Cols(lCol).FieldName) >= 0 Then
																sd = IsNull(dt.Rows(ir).Item(Grid.Cols(lCol).FieldName), "", "", False)
															ElseIf FillByRelSrcField Then
																If dt.Columns.IndexOf(Grid.Cols(lCol).DB_SrcField) >= 0 Then
																	sd = IsNull(dt.Rows(ir).Item(Grid.Cols(lCol).DB_SrcField), "", "", False)
																End If
															End If
														End If
													End If
													Grid.FlexGrid(iRow + Grid.FlexGrid.Rows.Fixed, ic + 1) = sd
												Else
													' Example: vd "report.docx" gives ".docx", shown as
													' "docx" plus MessageText1.
													Grid.FlexGrid(iRow + Grid.FlexGrid.Rows.Fixed, ic + 1) = _
													Mid(Path.GetExtension(vd), 2) & EasyDocument.MessageText1
												End If
											Else
												Grid.FlexGrid(iRow + Grid.FlexGrid.Rows.Fixed, ic + 1) = _
												Mid(Path.GetExtension(vd), 2) & EasyDocument.MessageText1
											End If

											Grid.Item(iRow, ic, EasyGrid.BufferNameEnum.PrimaryBuffer, RaiseItemChanged) = vd
											If Grid.Cols(ic).Update Then
												Dim sAttachFilter As String
												If GetSubStringN(Grid.Cols(ic).DB_TempAttachFilter, "|") = 2 Then
													sAttachFilter = GetSubString(Grid.Cols(ic).DB_TempAttachFilter, "|", 2)
												Else
													sAttachFilter = Grid.Cols(ic).DB_TempAttachFilter
												End If

												' For updatable columns the cell user data holds the
												' file bytes, while the FlexGrid user data below
												' holds the file name.
												Grid.Cell(iRow, ic).UserData = GetServerFileBytes(CnnMain, sAttachFilter & "/" & vd)
											End If

											Grid.FlexGrid.SetUserData(iRow + Grid.FlexGrid.Rows.Fixed, ic + 1, vd)
										End If
									End If

								' All other field types take the table value as is.
								Case Else
									Grid.Item(iRow, ic, EasyGrid.BufferNameEnum.PrimaryBuffer, RaiseItemChanged) = vd

							End Select
						End If
					End If
				Next
			End If

			' With OverWriterCurRow, once the last row is filled and is not NewModified, a blank
			' row is appended and made current for the next table row.
			If iExistRow = -1 Then
				If OverWriterCurRow _
				AndAlso iRow = Grid.Rows.Count - 1 _
				AndAlso Grid.ItemState(iRow, EasyGrid.BufferNameEnum.PrimaryBuffer) <> EasyGrid.ModifiedStateEnum.NewModified Then
					iRow = Grid.Rows.Insert()
					Grid.Row = iRow
				End If
			End If
		Next

		Grid.AllowEditing = bAllowEditing

		' When per-item events were suppressed, footers are recomputed once here instead.
		If RaiseItemChanged = False Then Grid.ReSetFooter()
	End Sub
	''' <summary>
	''' Returns True on the first trimmed, case-insensitive match. A Nothing list or no match falls
	''' through to the default False.
	''' </summary>
	Private Function InNotFillCols(ByVal NotFillCols As String(), ByVal ColName As String) As Boolean
		If Not NotFillCols Is Nothing Then
			For i As Integer = 0 To NotFillCols.Length - 1
				If LCase(Trim(ColName)) = LCase(Trim(NotFillCols(i))) Then Return True
			Next
		End If
	End Function
	'´Ó¸ö´¿Êý¾Ý»ñÈ¡Êý¾Ý
	Public Sub FillGrid(ByVal Grid As EasyGrid, _
	ByVal SourceString As String, _
	Optional ByVal NotFillCols As String = Nothing, _
	Optional ByVal FillByRelSrcField As Boolean = True, _
	Optional ByVal CheckExistsByUnique As Boolean = False, _
	Optional ByVal OverWriterExists As Boolean = False, _
	Optional ByVal RaiseItemChanged As Boolean = True)

		' The SQL runs on CnnAccount. OverWriterCurRow is always False on this route, and the
		' table is disposed after filling.
		Dim dt As DataTable = CnnAccount.GetDataTable(SourceString)

		FillGrid(Grid, dt, _
		NotFillCols, _
		FillByRelSrcField, _
		CheckExistsByUnique, _
		OverWriterExists, _
		False, _
		RaiseItemChanged)

		dt.Dispose()
		dt = Nothing
	End Sub
	''' <summary>
	''' Builds SQL from a query ID according to SourceStyle, optionally narrows it with
	''' AttachFilter, then fills through the string overload.
	''' </summary>
	Public Sub FillGrid(ByVal Grid As EasyGrid, _
	ByVal QueryID As String, _
	ByVal SourceStyle As Win.EasyWhere.QueryTypeEnum, _
	Optional ByVal GridID As Integer = 0, _
	Optional ByVal AttachFilter As String = Nothing, _
	Optional ByVal NotFillCols As String = Nothing, _
	Optional ByVal FillByRelSrcField As Boolean = True, _
	Optional ByVal CheckExistsByUnique As Boolean = False, _
	Optional ByVal OverWriterExists As Boolean = False, _
	Optional ByVal RaiseItemChanged As Boolean = True)

		Dim qSql As String

		Select Case SourceStyle
			Case Win.EasyWhere.QueryTypeEnum.BillBase
				qSql = GetBillBaseSQL(QueryID, True, Nothing)
			Case Win.EasyWhere.QueryTypeEnum.BillDetail
				qSql = GetBillDetailSQL(QueryID, GridID, False)
				' Keeps only the text before the WHERE clause located by FindSQLWhere.
				qSql = Strings.Left(qSql, EasyWhere.FindSQLWhere(qSql) - 1)

			Case Win.EasyWhere.QueryTypeEnum.CustomQuery
				qSql = GetQuerySQL(CnnMain, QueryID, 1, True)
		End Select

		If AttachFilter <> "" Then
			' Uses " Where " when FindSQLWhere returns 0 (no clause), otherwise " And ".
			qSql = qSql & IIf(EasyWhere.FindSQLWhere(qSql) = 0, " Where ", " And ") & AttachFilter
		End If

		FillGrid(Grid, _
		qSql, _
		NotFillCols, _
		FillByRelSrcField, _
		CheckExistsByUnique, _
		OverWriterExists, _
		RaiseItemChanged)
	End Sub

	''' <summary>
	''' Climbs parents from the sender's grandparent to the first DataWindow. It runs that window's
	''' base item expressions, keyed by Name or by DB_FieldName when Name is blank, then reapplies
	''' expression-driven states.
	''' </summary>
	Friend Sub EasyBaseItem_ValueChanged(ByVal sender As System.Object, ByVal e As ValueChangedEventArgs)
		Dim oP = sender.Parent.Parent
		While Not TypeOf oP Is DataWindow
			oP = oP.Parent
		End While

		ModDW.ExeBaseItemExpression(CType(oP, DataWindow), _
		IIf(sender.Name = "", sender.DB_FieldName, sender.Name))

		ModDW.SetStateWithExpress(CType(oP, DataWindow))
	End Sub


	''' <summary>
	''' The same climb, then reruns footer expressions for the changed column, keyed by Name or
	''' UpdateTableName.
	''' </summary>
	Friend Sub EasyGrid_ItemChanged(ByVal sender As System.Object, ByVal e As EasyGrid.ItemChangedEventArgs)
		Dim oP = sender.Parent.Parent
		While Not TypeOf oP Is DataWindow
			oP = oP.Parent
		End While

		ModDW.ExeExpressionForGridFooter(CType(oP, DataWindow), _
			IIf(sender.Name = "", sender.UpdateTableName, sender.Name), e.Col)
	End Sub
End Module
