' Loads a DataTable into the C1FlexGrid and keeps the grid's row and column bookkeeping (m_Rows,
' m_Cols) in step with it. Fill rebuilds the rows from the table's DefaultView, converting each
' value by the column's field type. It then restores the grid settings, refreshes the footer and
' raises the row/column-change and RetrieveEnd events. ResetDataStatus and GetNextModified read
' and write the per-row and per-cell modification state that Fill can clear. The Update overloads
' pass straight through to UpdateData.
Imports System.ComponentModel
Imports C1.Win.C1FlexGrid
Imports Easy.Win.DB
Imports Easy.Win.FC
Imports Easy.Win.Input

Partial Public Class EasyGrid
	Inherits System.Windows.Forms.UserControl

#Region "Add 26/01/2007"

#End Region

    'Add sự kiện SelectionChanged

    'Kiem tra Rowheight tu dong

#Region "Fill data"

    Public Sub Fill(ByVal [DataTable] As DataTable, Optional ByVal CreateGrid As Boolean = False, Optional ByVal SetColDataType As Boolean = False, Optional ByVal ResetDeletedDataStatus As Boolean = True)
        m_DataSource = DataTable
        If _filterRow IsNot Nothing AndAlso _FilterRowFill = False Then
            _filterRow.SetFilter()
        End If
        DisposeSynPic()
        With Me.C1FlexGrid
            Dim i As Integer
            Dim j As Integer
            Dim k As Object
            Dim Redraw As Boolean
            Dim AllowEditing As Boolean
            Dim oRow As C1.Win.C1FlexGrid.Row
            Dim fs As IO.MemoryStream
            Dim b() As Byte
            Dim st As IO.MemoryStream
            Const EditorTypeType As String = "0"
            ' Redraw is saved and switched off so the grid is not repainted for every added row;
            ' it is restored only after the footer is recomputed.
            Redraw = .Redraw
            .Redraw = False
            'Bo chon phien image
            If Me.Col >= 0 Then
                ' The current column's document editor is hidden before its rows are cleared, so
                ' it does not stay on screen over a row that is gone.
                If m_Cols(Col).FieldType = Column.FieldTypeEnum.Document Then
                    If m_Cols(Col).Editor IsNot Nothing Then m_Cols(Col).Editor.Visible = False
                End If
            End If
            ' Removes every data row but keeps the fixed rows, so the headers survive a refill.
            .Rows.Count = .Rows.Fixed
            m_Rows.TailRow = 0

            ' With CreateGrid, the column list is rebuilt from the table schema, and a caption
            ' falls back to the column name when it is empty. With SetColDataType, only the field
            ' types of existing columns whose names match are updated; unmatched table columns are
            ' ignored.
            If CreateGrid Then
                Dim o As Column
                m_Cols.Clear()
                For i = 0 To [DataTable].Columns.Count - 1
                    o = m_Cols.Add
                    o.FieldName = [DataTable].Columns(i).ColumnName
                    o.FieldType = ModGrid.GetFieldType([DataTable].Columns(i).DataType)
                    o.Caption = IIf([DataTable].Columns(i).Caption <> "", [DataTable].Columns(i).Caption, [DataTable].Columns(i).ColumnName)
                    o = Nothing
                Next
            ElseIf SetColDataType Then
                For i = 0 To [DataTable].Columns.Count - 1
                    j = m_Cols.IndexOf([DataTable].Columns(i).ColumnName, True)
                    If j >= 0 Then
                        m_Cols(j).FieldType = ModGrid.GetFieldType([DataTable].Columns(i).DataType)
                    End If
                Next
            End If

            ' Clears the deleted-row count and shrinks both state arrays to one element;
            ' ResetDataStatus later sizes them to the real row and column counts.
            If ResetDeletedDataStatus Then
                m_Rows.m_DeletedRows = 0
                ReDim m_Rows.nDeletedRowState(0)
                ReDim m_Rows.nRowState(0)
            End If
            ' Editing is turned off while the cells are written and set back afterward to whatever
            ' it was before the call.
            AllowEditing = .AllowEditing
            .AllowEditing = False
            For i = 0 To [DataTable].DefaultView.Count - 1
                oRow = .Rows.Add
                ' m_Cols(j) is shown in grid column j+1, so grid column 0 takes no data; a column
                ' missing from the table gets a blank cell.
                For j = 0 To .Cols.Count - 2
                    If [DataTable].Columns.IndexOf(m_Cols(j).FieldName) >= 0 Then
                        If m_Cols(j).FieldType = Column.FieldTypeEnum.Numeric Then
                            ' For numeric columns with HideZero on, both null and 0 display blank.
                            ' Otherwise null displays 0, so with HideZero off a null shows 0 and
                            ' with it on it shows "".
                            If (m_HideZero Or m_Cols(j).HideZero) And (IIf(IsDBNull([DataTable].DefaultView.Item(i).Item(m_Cols(j).FieldName)), 0, [DataTable].DefaultView.Item(i).Item(m_Cols(j).FieldName)) = 0) Then
                                k = ""
                            Else
                                If IsDBNull([DataTable].DefaultView.Item(i).Item(m_Cols(j).FieldName)) Then
                                    k = 0
                                Else
                                    k = [DataTable].DefaultView.Item(i).Item(m_Cols(j).FieldName)
                                End If
                            End If
                        ElseIf m_Cols(j).FieldType = Column.FieldTypeEnum.Document Then
                            ' Standard document columns: format "0" shows the value of the
                            ' DB_DynFixedAttachFilter column. Format "1" shows that column's file
                            ' extension without the dot plus MessageText1, so "report.pdf" becomes
                            ' "pdf" followed by MessageText1. The raw field value is kept as user
                            ' data.
                            If m_Cols(j).DB_EditorType = Column.EditorTypeEnum.Standard Then
                                If IsDBNull([DataTable].DefaultView.Item(i).Item(m_Cols(j).FieldName)) Then
                                    k = ""
                                Else
                                    If m_Cols(j).Format = EditorTypeType Then
                                        k = [DataTable].DefaultView.Item(i).Item(m_Cols(j).DB_DynFixedAttachFilter)
                                    ElseIf m_Cols(j).Format = "1" Then
                                        k = Mid(IO.Path.GetExtension([DataTable].DefaultView.Item(i).Item(m_Cols(j).DB_DynFixedAttachFilter)), 2)
                                        If k <> "" Then
                                            k = k & EasyDocument.MessageText1
                                        End If
                                    Else
                                        k = ""
                                    End If
                                    .SetUserData(oRow.Index, j + 1, [DataTable].DefaultView.Item(i).Item(m_Cols(j).FieldName))
                                End If
                            Else
                                ' Here the field itself holds a file name. Format "0" shows the
                                ' DB_DynFixedAttachFilter column's value, falling back to the
                                ' field's own extension plus MessageText1 when that column is not
                                ' set or its value is empty.
                                If EasyFC.IsNull([DataTable].DefaultView.Item(i).Item(m_Cols(j).FieldName), "", "", False) = "" Then
                                    k = ""
                                Else
                                    If m_Cols(j).Format = EditorTypeType Then
                                        If m_Cols(j).DB_DynFixedAttachFilter = "" Then
                                            k = Mid(IO.Path.GetExtension([DataTable].DefaultView.Item(i).Item(m_Cols(j).FieldName)), 2)
                                            k = k & EasyDocument.MessageText1
                                        Else
                                            k = EasyFC.IsNull([DataTable].DefaultView.Item(i).Item(m_Cols(j).DB_DynFixedAttachFilter), "", "", False)
                                            If k = "" Then
                                                k = Mid(IO.Path.GetExtension([DataTable].DefaultView.Item(i).Item(m_Cols(j).FieldName)), 2)
                                                k = k & EasyDocument.MessageText1
                                            End If
                                        End If
                                    ElseIf m_Cols(j).Format = "1" Then
                                        k = Mid(IO.Path.GetExtension([DataTable].DefaultView.Item(i).Item(m_Cols(j).FieldName)), 2)
                                        k = k & EasyDocument.MessageText1
                                    Else
                                        k = ""
                                    End If
                                    .SetUserData(oRow.Index, j + 1, [DataTable].DefaultView.Item(i).Item(m_Cols(j).FieldName))
                                End If
                            End If
                        ElseIf m_Cols(j).FieldType = Column.FieldTypeEnum.Image Then
                            k = [DataTable].DefaultView.Item(i).Item(m_Cols(j).FieldName)
                            ' Database images are decoded from the stored bytes. The bytes are
                            ' kept as user data only when the column's Update flag is set.
                            If m_Cols(j).DB_EditorType = Column.EditorTypeEnum.Standard Then 'Neu luu trong database
                                If Not IsDBNull(k) Then
                                    If k.Length > 0 Then
                                        fs = New IO.MemoryStream(CType(k, Byte()))
                                        .SetCellImage(oRow.Index, j + 1, Image.FromStream(fs))
                                        fs = Nothing
                                        If m_Cols(j).Update Then
                                            .SetUserData(oRow.Index, j + 1, k)
                                        End If
                                    End If
                                End If
                            Else 'Neu luu trong server
                                ' Server images are fetched only when SynLoadImage is off. The
                                ' path joins the piece of DB_TempAttachFilter that GetSubString
                                ' returns for "|" and 1, a "/", and the stored file name. Any
                                ' failure is swallowed and leaves the cell without a picture, but
                                ' the file name is still kept as user data.
                                If Not IsDBNull(k) AndAlso k <> "" Then
                                    If Not SynLoadImage Then
                                        Try
                                            b = EasyFC.GetServerFileBytes(m_Connection, EasyFC.GetSubString(m_Cols(j).DB_TempAttachFilter, "|", 1) & "/" & k)
                                            If b IsNot Nothing Then
                                                st = New IO.MemoryStream(b)
                                                .SetCellImage(oRow.Index, j + 1, Image.FromStream(st))
                                                st = Nothing
                                                b = Nothing
                                            End If
                                        Catch ex As Exception
                                        End Try
                                    End If
                                    .SetUserData(oRow.Index, j + 1, k)
                                End If
                            End If
                            ' Image cells hold a single space as text; the picture itself is
                            ' carried by the cell image.
                            k = " "
                        ElseIf m_Cols(j).FieldType = Column.FieldTypeEnum.Color Then
                            k = [DataTable].DefaultView.Item(i).Item(m_Cols(j).FieldName)
                            If Not IsDBNull(k) Then
                                ' Each colored cell gets its own style named by row and column,
                                ' for example "Color3_2", and an existing one is reused. The value
                                ' is read as an ARGB integer, so -65536 gives opaque red.
                                Dim [Style] As CellStyle = .Styles("Color" & oRow.Index & "_" & (j + 1))
                                If [Style] Is Nothing Then [Style] = .Styles.Add("Color" & oRow.Index & "_" & (j + 1))
                                [Style].BackColor = System.Drawing.Color.FromArgb(CInt(Val(k)))
                                .SetCellStyle(oRow.Index, j + 1, [Style])
                            End If
                            k = ""
                        Else
                            If IsDBNull([DataTable].DefaultView.Item(i).Item(m_Cols(j).FieldName)) Then
                                k = ""
                            Else
                                k = [DataTable].DefaultView.Item(i).Item(m_Cols(j).FieldName)
                            End If
                        End If
                    Else
                        k = ""
                    End If
                    oRow.Item(j + 1) = k
                Next
            Next
            .AllowEditing = AllowEditing
            If m_AutoSizeRowsHeight Then AutoSizeRows()
            ' m_Rows.Count counts data rows only, leaving out the fixed rows.
            m_Rows.Count = .Rows.Count - .Rows.Fixed

            ' Re-entering the current cell refreshes the image or document editor for the newly
            ' loaded row.
            If Me.Col >= 0 Then
                If m_Cols(Col).FieldType = Column.FieldTypeEnum.Image OrElse m_Cols(Col).FieldType = Column.FieldTypeEnum.Document Then
                    C1FlexGrid_EnterCell(Me.C1FlexGrid, Nothing)
                End If
            End If

            ModGrid.SetFooter(Me, -1)
            FooterGrid.ScrollPosition = .ScrollPosition
            .Redraw = Redraw
            ' The row/column-change events are raised only when rows were loaded, with old row and
            ' column -1 to mean there was no previous position. AfterRowColChange is skipped when
            ' a handler cancels BeforeRowColChange.
            If .Rows.Count - .Rows.Fixed > 0 Then
                Dim e1 As New BeforeRowColChangeEventArgs
                e1.m_OldRow = -1
                e1.m_OldCol = -1
                RaiseEvent BeforeRowColChange(Me, e1)
                If Not (e1.Cancel) Then
                    Dim e2 As New AfterRowColChangeEventArgs
                    e2.m_OldRow = -1
                    e2.m_OldCol = -1
                    'Send SelectionChanged event to user
                    RaiseEvent AfterRowColChange(Me, e2)
                    e2 = Nothing
                End If
                e1 = Nothing
            End If
        End With
        m_ItemError = False
        ' Raise event RetrieveEnd
        RaiseEvent RetrieveEnd(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' Must run after m_Rows.Count is final. For 3 rows and 4 columns it sizes nRowState to indexes
    ''' 0 to 2, each CellState to 0 to 3, and marks every cell and row NotModified. nDeletedRowState
    ''' is kept at a single element.
    ''' </summary>
    Public Sub ResetDataStatus()
        With m_Rows
            .m_DeletedRows = 0
            ReDim Preserve .nDeletedRowState(.m_DeletedRows)
            ReDim Preserve .nRowState(.Count - 1)
            Dim i As Integer
            For i = 0 To .Count - 1
                ReDim Preserve .nRowState(i).CellState(m_Cols.Count - 1)
                Dim j As Integer
                For j = 0 To m_Cols.Count - 1
                    ItemState(i, j, BufferNameEnum.PrimaryBuffer) = ModifiedStateEnum.NotModified
                Next
                ItemState(i, BufferNameEnum.PrimaryBuffer) = ModifiedStateEnum.NotModified
            Next
        End With
    End Sub

    ''' <summary>
    ''' Empties the grid's rows and recomputes the footer; any error is only shown in a message box.
    ''' </summary>
    Public Sub Reset()
        Try
            m_Rows.Count = 0
            ModGrid.SetFooter(Me, -1)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' With the primary buffer, it scans forward from Row+1 and returns the first row that is
    ''' DataModified, NewModified or NewNotModified; with the default Row of -1 the scan starts at
    ''' 0. With the deleted buffer, it just steps through the indexes: for DeletedRows = 2, Row -1
    ''' gives 0, Row 0 gives 1, and Row 1 gives -1.
    ''' </summary>
    Public Function GetNextModified(Optional ByVal Row As Integer = -1, Optional ByVal Buffer As BufferNameEnum = BufferNameEnum.PrimaryBuffer) As Integer
        Dim Index As Integer
        Select Case Buffer
            Case BufferNameEnum.PrimaryBuffer
                For Index = Row + 1 To m_Rows.Count - 1
                    If ItemState(Index, BufferNameEnum.PrimaryBuffer) = ModifiedStateEnum.DataModified Or _
                        ItemState(Index, BufferNameEnum.PrimaryBuffer) = ModifiedStateEnum.NewModified Or _
                        ItemState(Index, BufferNameEnum.PrimaryBuffer) = ModifiedStateEnum.NewNotModified Then
                        Return Index
                    End If
                Next
            Case BufferNameEnum.DeletedBuffer
                If m_Rows.DeletedRows > 0 AndAlso (Row + 1) < m_Rows.DeletedRows Then
                    Return Row + 1
                End If
        End Select
        Return -1
    End Function

#End Region

#Region "Update data"

    Public Function Update() As Boolean
        Return UpdateData(True)
    End Function

    ''' <summary>
    ''' Hidden from IntelliSense; it passes its flag through to UpdateData, while the parameterless
    ''' overload always passes True.
    ''' </summary>
    <EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
    Public Function Update(ByVal o As Boolean) As Boolean
        Return UpdateData(o)
    End Function

#End Region

End Class
