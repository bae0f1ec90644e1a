Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid
Imports Easy.Win.Input
Imports Easy.Win.DB
Imports System.ComponentModel
Imports System.Drawing.Design


Partial Public Class EasyGrid
    Inherits UserControl

    '------------------------------属性定义开始------------------------------
    '是否隐藏值为0的单元格
    '数据源语句
    '数据库连接
    '列
    '行

    Public Function RetrieveRow(ByVal Row As Integer, ByVal SrcString As String, ByVal DBKeyName As String, Optional ByVal DBKeyValue As Object = Nothing) As Easy.Win.EasyGrid.RowCollection.Row
        '检查无效数据源
        If SrcString = "" Then
            ' An empty source statement returns Nothing without touching the grid or raising any
            ' event.
            Exit Function
        End If
        Dim SpaceString As String = ""
        Dim ColIndex As Integer
        Dim KeyValueStr, TabKeyName As String
        Dim Pos As Integer
        Dim dr As DataRow
        Dim objValue As Object
        Dim DbKeyCount As Integer
        Dim ResultString As String
        Dim args As RetrieveRowEventArgs
        Dim i As Integer
        Dim DestRow As DataRow
        ' Without a key value, the Where clause is built from the row's current grid values.
        ' Example: DBKeyName "t.id,t.code" with id 5 and code A gives "t.id=5 And t.code='A'".
        If DBKeyValue Is Nothing Then
            '组成新的 Where 子句，因为原来的 Where 子句已经失去意义
            '例如:select * From Test Where a="XYZ",只选择单行时,Where 子句已经失去意义
            For DbKeyCount = 1 To EasyFC.GetSubStringN(DBKeyName, ",")
                TabKeyName = EasyFC.GetSubString(DBKeyName, ",", DbKeyCount)
                ' Only the text after the last dot names the grid column, while the full qualified
                ' name goes into the clause.
                Pos = InStrRev(TabKeyName, ".")
                If Pos > 0 Then
                    KeyValueStr = Mid(TabKeyName, Pos + 1)
                Else
                    KeyValueStr = TabKeyName
                End If
                ColIndex = m_Cols.IndexOf(KeyValueStr, True)
                ' If any key column is missing from the grid, no query runs and Nothing is
                ' returned.
                If ColIndex = -1 Then
                    Exit Function
                End If
                DBKeyValue = Me.Item(Row, ColIndex, BufferNameEnum.PrimaryBuffer, True)
                ' String and Date columns are quoted and their embedded quotes doubled. Other
                ' types go in as bare text.
                If m_Cols.Item(ColIndex).FieldType = Column.FieldTypeEnum.String Or m_Cols.Item(ColIndex).FieldType = Column.FieldTypeEnum.Date Then
                    SpaceString = "'"
                    DBKeyValue = Replace(DBKeyValue & "", "'", "''")
                Else
                    SpaceString = ""
                End If
                ' ResultString starts as Nothing, which concatenates as empty text, and " And " is
                ' added from the second key on.
                ResultString = ResultString & IIf(DbKeyCount > 1, " And ", "") & TabKeyName & "=" & SpaceString & DBKeyValue & SpaceString
            Next DbKeyCount
            ' The clause is appended directly, so SrcString must end where a Where clause can
            ' follow.
            SrcString = SrcString & " Where " & ResultString
        Else
            ' An explicit value is quoted only when its runtime type is String or DateTime.
            ' DBKeyName is then used as a single key name, commas and all.
            If (DBKeyValue.GetType.Name = "String") OrElse (DBKeyValue.GetType.Name = "DateTime") Then
                SpaceString = "'"
                DBKeyValue = Replace(DBKeyValue & "", "'", "''")
            End If
            SrcString = SrcString & " Where " & DBKeyName & "=" & SpaceString & DBKeyValue & SpaceString
        End If
        ' If no row comes back, the function falls through and returns Nothing, and RetrieveRowEnd
        ' is not raised.
        dr = m_Connection.GetSingleRow(SrcString)
        If Not dr Is Nothing Then
            If Not (DataSource Is Nothing) Then
                ' Grid row and table row share an index. Example: with 10 table rows, Row 3
                ' overwrites row 3, while Row 10 builds a new row that is added only after it is
                ' filled.
                If Row < DataSource.Rows.Count Then
                    DestRow = DataSource.Rows.Item(Row)
                Else
                    DestRow = DataSource.NewRow()
                End If
                For i = 0 To DataSource.Columns.Count - 1
                    ' Only columns present in both the result and the bound table are copied.
                    If dr.Table.Columns.IndexOf(DataSource.Columns(i).ColumnName) >= 0 Then
                        DestRow.Item(i) = dr.Item(DataSource.Columns(i).ColumnName)
                    End If
                Next i
                If Row >= DataSource.Rows.Count Then DataSource.Rows.Add(DestRow)
            End If
            With Me.C1FlexGrid
                Dim objStyle As CellStyle
                For i = 0 To dr.Table.Columns.Count - 1
                    ' Result columns with no grid column are skipped. Cells are addressed at Row +
                    ' Rows.Fixed and ColIndex + 1.
                    ColIndex = m_Cols.IndexOf(dr.Table.Columns(i).ColumnName, False)
                    If ColIndex >= 0 Then
                        If m_Cols(ColIndex).FieldType = Column.FieldTypeEnum.Numeric Then
                            ' Null counts as zero here, so with HideZero set on the grid or the
                            ' column, both null and 0 show as blank. Without it, null shows 0.
                            If (m_HideZero Or m_Cols(ColIndex).HideZero) And IIf(IsDBNull(dr.Item(i)), 0, dr.Item(i)) = 0 Then
                                objValue = ""
                            ElseIf IsDBNull(dr.Item(i)) Then
                                objValue = 0
                            Else
                                objValue = dr.Item(i)
                            End If
                        ElseIf m_Cols(ColIndex).FieldType = Column.FieldTypeEnum.Document Then
                            ' Standard document cells show a label but keep the stored value as
                            ' user data. Example: "docs/report.pdf" gives extension ".pdf", and
                            ' Mid from 2 gives "pdf" plus MessageText1.
                            If m_Cols(ColIndex).DB_EditorType = Column.EditorTypeEnum.Standard Then
                                If IsDBNull(dr.Item(i)) Then
                                    objValue = ""
                                Else
                                    ' Format "0" shows the value of the column named by
                                    ' DB_DynFixedAttachFilter instead of the extension label.
                                    If m_Cols.Item(ColIndex).Format = "0" Then
                                        objValue = dr.Item(m_Cols.Item(ColIndex).DB_DynFixedAttachFilter)
                                    Else
                                        objValue = Mid(System.IO.Path.GetExtension(dr.Item(m_Cols.Item(ColIndex).DB_DynFixedAttachFilter)), 2)
                                        If objValue <> "" Then objValue = objValue & EasyDocument.MessageText1
                                    End If
                                    .SetUserData(Row + .Rows.Fixed, ColIndex + 1, dr.Item(i))
                                End If
                            ElseIf EasyFC.IsNull(dr.Item(i), "", "", False) = "" Then
                                objValue = ""
                            Else
                                If m_Cols.Item(ColIndex).Format = "0" Then
                                    ' With no filter column, or an empty value in it, the label
                                    ' falls back to the file extension.
                                    If m_Cols.Item(ColIndex).DB_DynFixedAttachFilter = "" Then
                                        objValue = Mid(System.IO.Path.GetExtension(dr.Item(i)), 2)
                                        objValue = objValue & EasyDocument.MessageText1
                                    Else
                                        '对动态的附件,相对文件名发生改变
                                        objValue = EasyFC.IsNull(dr.Item(m_Cols.Item(ColIndex).DB_DynFixedAttachFilter), "", "", False)
                                        If objValue = "" Then
                                            objValue = Mid(System.IO.Path.GetExtension(dr.Item(i)), 2)
                                            objValue = objValue & EasyDocument.MessageText1
                                        End If
                                    End If
                                Else
                                    '对固定的附件,相对文件名决不会改变
                                    objValue = Mid(System.IO.Path.GetExtension(dr.Item(i)), 2)
                                    objValue = objValue & EasyDocument.MessageText1
                                End If
                                .SetUserData(Row + .Rows.Fixed, ColIndex + 1, dr.Item(i))
                            End If
                        ElseIf m_Cols(ColIndex).FieldType = Column.FieldTypeEnum.Image Then
                            objValue = dr.Item(i)
                            ' Standard image cells hold the bytes themselves. They are decoded
                            ' into the cell image, and the bytes are kept as user data only for
                            ' updatable columns.
                            If m_Cols(ColIndex).DB_EditorType = Column.EditorTypeEnum.Standard Then
                                If Not IsDBNull(objValue) Then
                                    If objValue.Length > 0 Then
                                        Dim ms As New System.IO.MemoryStream(CType(objValue, Byte()))
                                        .SetCellImage(Row + .Rows.Fixed, ColIndex + 1, System.Drawing.Image.FromStream(ms))
                                        ms = Nothing
                                        If m_Cols(ColIndex).Update Then
                                            .SetUserData(Row + .Rows.Fixed, ColIndex + 1, objValue)
                                        End If
                                    End If
                                End If

                            Else
                                ' Otherwise the value is a file name. Unless SynLoadImage is set,
                                ' the bytes are fetched at once from the first "|" part of
                                ' DB_TempAttachFilter joined with "/" and the name.
                                If Not IsDBNull(objValue) AndAlso objValue <> "" Then
                                    If Not Me.SynLoadImage Then
                                        ' Any failure while fetching or decoding leaves the cell
                                        ' without an image and the retrieve continues.
                                        Try
                                            Dim byteArray As Byte()
                                            byteArray = EasyFC.GetServerFileBytes(m_Connection, EasyFC.GetSubString(m_Cols(ColIndex).DB_TempAttachFilter, "|", 1) & "/" & objValue)
                                            If Not byteArray Is Nothing Then
                                                Dim ms As New System.IO.MemoryStream(byteArray)
                                                .SetCellImage(Row + .Rows.Fixed, ColIndex + 1, System.Drawing.Image.FromStream(ms))
                                                ms = Nothing
                                                byteArray = Nothing
                                            End If
                                        Catch ex As Exception
                                        End Try
                                    End If
                                    ' The file name is stored as user data whether or not the
                                    ' image was loaded here.
                                    .SetUserData(Row + .Rows.Fixed, ColIndex + 1, dr.Item(i))
                                End If
                                ' The cell text is cleared so that only the image shows.
                                objValue = ""
                            End If
                        ElseIf m_Cols(ColIndex).FieldType = Column.FieldTypeEnum.Color Then
                            objValue = dr.Item(i)
                            If Not IsDBNull(objValue) Then
                                ' One style per cell is named from grid coordinates and reused on
                                ' later retrieves. Example: Row 2, one fixed row, ColIndex 3 gives
                                ' "Color3_4".
                                objStyle = .Styles("Color" & Row + .Rows.Fixed & "_" & ColIndex + 1)
                                If objStyle Is Nothing Then
                                    objStyle = .Styles.Add("Color" & Row + .Rows.Fixed & "_" & ColIndex + 1)
                                End If
                                ' Val reads the leading number of the stored text as an ARGB
                                ' integer.
                                objStyle.BackColor = System.Drawing.Color.FromArgb(CInt(Val(objValue)))
                                .SetCellStyle(Row + .Rows.Fixed, ColIndex + 1, objStyle)
                            End If
                            objValue = ""
                        Else
                            If IsDBNull(dr.Item(i)) Then
                                objValue = ""
                            Else
                                objValue = dr.Item(i)
                            End If
                        End If
                        .Item(Row + .Rows.Fixed, ColIndex + 1) = objValue
                    End If
                Next i
                ' Every column's footer is recomputed, since any retrieved value may feed a total.
                For i = 0 To Me.Cols.Count - 1
                    SetFooter(Me, i)
                Next i
            End With
            If m_AutoSizeRowsHeight Then
                AutoSizeRow(Row)
            End If
            ' RetrieveRowEnd fires only after a row was found and written, and a wrapper for that
            ' row is returned.
            args = New RetrieveRowEventArgs
            args.m_Row = Row
            RaiseEvent RetrieveRowEnd(Me, args)
            args = Nothing
            Return New RowCollection.Row(Me, Row)
        End If
    End Function

    ''' <summary>
    ''' Each "@" in the source template is replaced in order by the next argument. Extra arguments
    ''' are ignored.
    ''' </summary>
    Public Function Retrieve(ByVal ParamArray arglist() As Object) As Integer
        'arglist的个数必须和Where子句中的参数个数相同
        '在EasyClass中即要返回设置数据窗口属性又要返回检索的行数
        Dim UpperLimit, j As Integer
        Dim pos As Integer
        Dim RetrieveRowCount As Integer = -1
        ' Work starts from the m_SourceString template each time, so earlier substitutions never
        ' carry over.
        GridSourceString = m_SourceString
        ' With no arguments UBound is -1, so the first "@" already triggers the too-few message
        ' and -1 is returned.
        UpperLimit = UBound(arglist)
        j = 0
        pos = InStr(1, GridSourceString, "@")
        Do While pos > 0
            If UpperLimit < j Then
                MsgBox("检索参数太少！", MsgBoxStyle.Exclamation)
                Return RetrieveRowCount
            End If
            ' An "@" after an odd number of quotes stands inside a quoted literal, so the argument's
            ' quotes are doubled (O'Brien gives O''Brien); a bare "@" takes the argument as SQL text.
            GridSourceString = Strings.Left(GridSourceString, pos - 1) & IIf(UBound(Split(Strings.Left(GridSourceString, pos - 1), "'")) Mod 2 = 1, Replace(arglist(j) & "", "'", "''"), arglist(j)) & Mid(GridSourceString, pos + 1)
            ' The scan restarts at the beginning, so an "@" inside an inserted argument is taken
            ' as the next placeholder.
            pos = InStr(1, GridSourceString, "@")
            j = j + 1
        Loop
        ' Fill stores the substituted statement in GridSourceString, which RefreshData reuses.
        RetrieveRowCount = Fill(GridSourceString, False, False)
        Return RetrieveRowCount
    End Function

    Public Function RefreshData() As Integer
        ' Without an earlier retrieve, nothing runs and 0 is returned.
        If GridSourceString <> "" Then
            ' The current row is remembered and scrolled back to after reloading.
            Dim CurRow As Integer = Row
            RefreshData = Fill(GridSourceString, False, False)
            ScrollToRow(CurRow)
        End If
    End Function

    <DefaultValue(GetType(System.Data.DataTable), Nothing)> _
    Public Property DataSource() As DataTable
        Get
            Return m_DataSource
        End Get
        Set(ByVal Value As DataTable)
            ' Assigning the table does not reload or redraw the grid; Fill does that.
            m_DataSource = Value
        End Set
    End Property

    Public Function Fill(ByVal SourceString As String, Optional ByVal CreateGrid As Boolean = False, Optional ByVal SetColDataType As Boolean = False, Optional ByVal ResetDeletedDataStatus As Boolean = True) As Integer
        'SetColDateType： 用于设置列数据类型，是数值型还是字符型，也用于表示整个网格是否已有数据,用于检索函数以及数据源赋值属性,如果 SetColDataType=False,将读取数据库的类型赋值给列
        'ResetDeletedDataStatus： 设置DataTable的 DeletedDataStatus 属性
        Dim Args As RetrieveStartEventArgs
        ' RetrieveStart receives the statement before the query runs. The query uses SourceString
        ' itself, so m_strSQL is not read back.
        Args = New RetrieveStartEventArgs
        Args.m_strSQL = SourceString
        RaiseEvent RetrieveStart(Me, Args)
        Args = Nothing
        m_DataSource = m_Connection.GetDataTable(SourceString)
        ' The DataTable overload always gets CreateGrid and SetColDataType as False, whatever was
        ' passed here. Only ResetDeletedDataStatus is forwarded.
        Me.Fill(Me.DataSource, False, False, ResetDeletedDataStatus)
        ' The count comes from DefaultView, so any filter on the view reduces it.
        Fill = DataSource.DefaultView.Count
        GridSourceString = SourceString
    End Function

    '释放同步Picture控件
    Private Sub DisposeSynPic()
        Dim j As Integer
        Dim i As Integer
        Dim objImgLoader As PictureBox
        ' Synchronous picture loaders are released only in owner-draw mode, for image columns
        ' whose editor type is 1.
        If Me.FlexGrid.DrawMode = DrawModeEnum.OwnerDraw Then
            ' Errors on any cell skip to the next statement, so one failing loader does not stop
            ' the rest.
            On Error Resume Next
            For j = 0 To m_Cols.Count - 1
                If Me.m_Cols(j).FieldType = Column.FieldTypeEnum.Image AndAlso Me.m_Cols(j).DB_EditorType = 1 Then
                    For i = 0 To m_Rows.Count - 1
                        If Not Cell(i, j).SynImageLoader Is Nothing Then
                            objImgLoader = Cell(i, j).SynImageLoader
                            ' The LoadCompleted handler is detached before disposal so the
                            ' disposed box no longer calls back into the grid.
                            RemoveHandler objImgLoader.LoadCompleted, AddressOf PictureBox_LoadCompleted
                            objImgLoader.Dispose()
                            objImgLoader = Nothing
                        End If
                    Next i
                End If
            Next j
        End If
    End Sub

End Class
