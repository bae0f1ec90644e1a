' Copies values from a looked-up database row into the grid cells that depend on a selected key
' cell, and resets the data controls of a data window. SelDataInfoToGridItem reads the key cell at
' (Row, Col) and runs at most one Top 1 query against Col's source table on CnnAccount. It writes
' the result into each column whose DB_SelActiveByField names Col's field, and fetches images and
' attachments stored on the file server through CnnMain. Grid.Item holds each cell's stored value.
' The FlexGrid underneath holds the shown text, images and cached bytes at coordinates shifted by
' its fixed rows and one column. ClearData empties a DataWindow's controls by type and then calls
' SetVisible with the Brow mode.
Imports System.IO
Imports Easy
Imports Easy.Win
Imports Easy.Win.Input
Imports Easy.Win.Input.EasyInputX
Imports Easy.Win.Input.EasyInputExtender
Imports Easy.Win.Input.EasyBasicInputExtender
Imports Easy.Win.DB
Imports Easy.Win.EasyGrid


Partial Module ModDW

    '将选择的单据数据信息体平到当前表格框体中的对应行对应列，Row为行Index,Col为列Index
    Public Sub SelDataInfoToGridItem(ByVal Grid As EasyGrid, ByVal Row As Integer, ByVal Col As Integer)
        ' Every failure inside is caught and shown in a message box, including a bad SQL
        ' statement, an undecodable image or an invalid column expression. Columns handled before
        ' the error keep their new values and later ones keep their old ones.
        Try
            '如果所选的列数据关系表为空表示改列是普通数据类型，不是数据关系类型
            If Trim(Grid.Cols(Col).DB_SrcTable) <> "" Then
                Dim ColIndex As Integer
                Dim SQL As String
                Dim AddWhere As String
                Dim RS As DataRow
                Dim Mark As String
                ' blnExecSQL and RS together make the lookup lazy and shared. The query runs the
                ' first time a dependent column needs it, and later columns in the same loop reuse
                ' that row, even when it came back as Nothing.
                Dim blnExecSQL As Boolean = False
                AddWhere = "" '附加的WHERE条件
                ' Each column is tested against Col. Only columns whose DB_SelActiveByField equals
                ' Col's FieldName, trimmed and ignoring case, are filled, so with no such column
                ' nothing changes and no query runs.
                For ColIndex = 0 To Grid.Cols.Count - 1
                    If LCase(Trim(Grid.Cols(Col).FieldName)) = LCase(Trim(Grid.Cols(ColIndex).DB_SelActiveByField)) Then
                        ' When the source tables match, the dependent value comes straight from
                        ' the looked-up row by the column's DB_SrcField. Otherwise the column is
                        ' filled through its DB_RelationField in the Else branch below.
                        If LCase(Trim(Grid.Cols(ColIndex).DB_SrcTable)) = LCase(Trim(Grid.Cols(Col).DB_SrcTable)) Then
                            If Not blnExecSQL Then
                                ' The quote mark is chosen from the key column's field type. The
                                ' key value itself is passed through SQLEncode before being placed
                                ' between the marks.
                                Mark = EasyFC.GetMark(Grid.Cols(Col).FieldType)
                                '如果附加条件是Select开始的语句，则不是附加条件
                                '如果附加条件是Order开始的语句，则不是附加条件
                                Select Case 1 = 1
                                    ' Select Case 1 = 1 runs the first Case whose test is True.
                                    ' The seven prefixes below do nothing and leave AddWhere
                                    ' empty, because such a filter is a full statement, an
                                    ' ordering or a tagged reference rather than a WHERE fragment.
                                    ' Only the first three prefixes are compared after Trim.
                                    Case LCase(Strings.Left(Trim(Grid.Cols(Col).DB_AttachFilter), 7)) = "select "
                                    Case LCase(Strings.Left(Trim(Grid.Cols(Col).DB_AttachFilter), 6)) = "order "
                                    Case LCase(Strings.Left(Trim(Grid.Cols(Col).DB_AttachFilter), 6)) = "query:"
                                    Case LCase(Strings.Left(Grid.Cols(Col).DB_AttachFilter, 5)) = "bill:"
                                    Case LCase(Strings.Left(Grid.Cols(Col).DB_AttachFilter, 11)) = "billdetail:"
                                    Case LCase(Strings.Left(Grid.Cols(Col).DB_AttachFilter, 6)) = "basic:"
                                    Case LCase(Strings.Left(Grid.Cols(Col).DB_AttachFilter, 11)) = "billdetail."
                                    Case Else
                                        ' Any other non-empty filter, for example Status=1, is
                                        ' kept and later appended in parentheses, so an OR inside
                                        ' it stays grouped apart from the key condition.
                                        AddWhere = Trim(Grid.Cols(Col).DB_AttachFilter)
                                End Select
                                ' If Mark is a single quote, table Customer, field Code, cell C01
                                ' and filter Status=1 give: Select Top 1 * from Customer Where
                                ' Code='C01' And (Status=1). Top 1 means only the first match is
                                ' used when the key is not unique.
                                SQL = "Select Top 1 * from " & Grid.Cols(Col).DB_SrcTable & " Where " & Grid.Cols(Col).DB_SrcField & "=" & Mark & EasyFC.SQLEncode(Grid.Item(Row, Col)) & Mark & IIf(AddWhere <> "", " And (" & AddWhere & ")", "")
                                ' A Nothing result is treated as no match, and the dependent
                                ' columns are then cleared in the Else branch further down instead
                                ' of keeping stale values.
                                RS = CnnAccount.GetSingleRow(SQL)
                                blnExecSQL = True
                            End If
                            If Not RS Is Nothing Then
                                ' The value is written according to the dependent column's own
                                ' type. Images and documents also update the FlexGrid's pictures
                                ' and user data, addressed at Row plus the fixed row count and
                                ' ColIndex plus one.
                                Select Case Grid.Cols(ColIndex).FieldType
                                    Case EasyGrid.Column.FieldTypeEnum.Image
                                        ' Any editor type other than 0 treats the field as a file
                                        ' name on the file server instead of the image bytes
                                        ' themselves.
                                        If Grid.Cols(ColIndex).DB_EditorType = 0 Then '本地图片，不用提供文件夹
                                            If IsDBNull(RS.Item(Grid.Cols(ColIndex).DB_SrcField)) Then
                                                '如果是空值，则清空原数据
                                                Grid.Item(Row, ColIndex) = Nothing
                                                '清空图片列表中的图片
                                                Grid.FlexGrid.SetUserData(Row + Grid.FlexGrid.Rows.Fixed, ColIndex + 1, Nothing)
                                            Else
                                                '直接在服务器上取出的数据只能处理长度小于Image数据库字段最大长度的数据，Image数据库字段目前的最大长度是2G
                                                Dim b() As Byte
                                                ' The field value is used as a byte array and
                                                ' decoded by Bitmap.FromStream, so a field that is
                                                ' not a valid image raises an exception and ends the
                                                ' method through the Catch.
                                                b = RS.Item(Grid.Cols(ColIndex).DB_SrcField)
                                                Dim m As New IO.MemoryStream(b)
                                                '调用SetCellValue赋值时，如果该列类型为图片类型，自动将值转换为图片格式，逻辑代码在该函数的地方参见
                                                Grid.Item(Row, ColIndex) = Bitmap.FromStream(m)
                                                m = Nothing
                                                If Grid.Cols(ColIndex).Update Then '只有需要更新的图片才将二进制流一起存储到图片列表中，以便节省资源
                                                    Grid.FlexGrid.SetUserData(Row + Grid.FlexGrid.Rows.Fixed, ColIndex + 1, b)
                                                End If
                                                b = Nothing
                                            End If
                                        Else '文件系统图片
                                            ' Here the field holds a relative file name.
                                            ' EasyFC.IsNull maps DBNull to an empty string, so
                                            ' both a null and an empty name clear the cell, its
                                            ' picture and the cached bytes.
                                            If EasyFC.IsNull(RS.Item(Grid.Cols(ColIndex).DB_SrcField), "", "") = "" Then
                                                Grid.Item(Row, ColIndex) = ""
                                                '清空图片列表中的图片
                                                Grid.FlexGrid.SetCellImage(Row + Grid.FlexGrid.Rows.Fixed, ColIndex + 1, Nothing)
                                                '清空图片列表中的路径
                                                Grid.Cell(Row, ColIndex).UserData = Nothing
                                            Else
                                                ' Only updatable columns download the file. A
                                                ' read-only column gets the name in the cell, but no
                                                ' picture is loaded into the FlexGrid.
                                                If Grid.Cols(ColIndex).Update Then
                                                    Dim DirPath As String
                                                    ' The folder comes from DB_TempAttachFilter. If
                                                    ' GetSubStringN counts two |-separated pieces, piece
                                                    ' 2 is used, so Temp|Photos gives Photos; otherwise
                                                    ' the whole setting is the folder. The file path is
                                                    ' that folder, then /, then the field value.
                                                    If EasyFC.GetSubStringN(Grid.Cols(ColIndex).DB_TempAttachFilter, "|") = 2 Then
                                                        DirPath = EasyFC.GetSubString(Grid.Cols(ColIndex).DB_TempAttachFilter, "|", 2)
                                                    Else
                                                        DirPath = Grid.Cols(ColIndex).DB_TempAttachFilter
                                                    End If
                                                    '在表格中记录最后存储的二进制流数据
                                                    Dim b() As Byte
                                                    b = EasyFC.GetServerFileBytes(CnnMain, DirPath & "/" & RS.Item(Grid.Cols(ColIndex).DB_SrcField))
                                                    ' A missing or empty file is handled like an empty
                                                    ' name, so the cell never shows a name whose picture
                                                    ' could not be loaded.
                                                    If Not b Is Nothing AndAlso b.Length > 0 Then
                                                        '能根据实际文件路径从文件服务器上成功取出Image数据，则对值附值
                                                        Grid.Item(Row, ColIndex) = RS.Item(Grid.Cols(ColIndex).DB_SrcField)
                                                        Dim m As New IO.MemoryStream(b)
                                                        Grid.FlexGrid.SetCellImage(Row + Grid.FlexGrid.Rows.Fixed, ColIndex + 1, Bitmap.FromStream(m))
                                                        m = Nothing
                                                        ' The downloaded bytes are kept in the cell's
                                                        ' UserData, which every branch that empties the
                                                        ' image also clears.
                                                        Grid.Cell(Row, ColIndex).UserData = b
                                                        b = Nothing
                                                    Else
                                                        Grid.Item(Row, ColIndex) = ""
                                                        '清空图片列表中的图片
                                                        Grid.FlexGrid.SetCellImage(Row + Grid.FlexGrid.Rows.Fixed, ColIndex + 1, Nothing)
                                                        '清空图片列表中的路径
                                                        Grid.Cell(Row, ColIndex).UserData = Nothing
                                                    End If
                                                Else
                                                    Grid.Item(Row, ColIndex) = RS.Item(Grid.Cols(ColIndex).DB_SrcField)
                                                End If
                                            End If
                                        End If
                                    Case EasyGrid.Column.FieldTypeEnum.Document
                                        ' Attachment columns keep two values: the FlexGrid text is
                                        ' what the user sees, while Grid.Item keeps the stored
                                        ' field value.
                                        If Grid.Cols(ColIndex).DB_EditorType = 0 Then '本地附件，不用提供文件夹
                                            If IsDBNull(RS.Item(Grid.Cols(ColIndex).DB_SrcField)) Then
                                                Grid.FlexGrid.Item(Row + Grid.FlexGrid.Rows.Fixed, ColIndex + 1) = ""
                                                Grid.Item(Row, ColIndex) = Nothing
                                            Else
                                                ' With Format 0 and a DB_DynFixedAttachFilter set,
                                                ' that setting names another grid column, and that
                                                ' column's DB_SrcField is read from the same row as
                                                ' the shown text. Otherwise the text is the file
                                                ' extension without its dot followed by
                                                ' EasyDocument.MessageText1, so report.pdf shows pdf
                                                ' and then that text.
                                                If Grid.Cols(ColIndex).Format = "0" Then '只记录附件名
                                                    If Grid.Cols(ColIndex).DB_DynFixedAttachFilter <> "" Then
                                                        Grid.FlexGrid.Item(Row + Grid.FlexGrid.Rows.Fixed, ColIndex + 1) = EasyFC.IsNull(RS.Item(Grid.Cols(Grid.Cols(ColIndex).DB_DynFixedAttachFilter).DB_SrcField), "", "")
                                                    Else
                                                        Grid.FlexGrid.Item(Row + Grid.FlexGrid.Rows.Fixed, ColIndex + 1) = Mid(Path.GetExtension(RS.Item(Grid.Cols(ColIndex).DB_SrcField)), 2) & EasyDocument.MessageText1
                                                    End If
                                                Else '记录附件全路径名
                                                    Grid.FlexGrid.Item(Row + Grid.FlexGrid.Rows.Fixed, ColIndex + 1) = Mid(Path.GetExtension(RS.Item(Grid.Cols(ColIndex).DB_SrcField)), 2) & EasyDocument.MessageText1
                                                End If
                                                Grid.Item(Row, ColIndex) = RS.Item(Grid.Cols(ColIndex).DB_SrcField)
                                            End If
                                        Else '文件系统附件
                                            ' For server-stored attachments, an empty or null name
                                            ' clears the shown text, the stored name and any
                                            ' cached bytes together.
                                            If EasyFC.IsNull(RS.Item(Grid.Cols(ColIndex).DB_SrcField), "", "") = "" Then
                                                Grid.FlexGrid.Item(Row + Grid.FlexGrid.Rows.Fixed, ColIndex + 1) = ""
                                                Grid.Item(Row, ColIndex) = ""
                                                Grid.Cell(Row, ColIndex).UserData = Nothing
                                            Else
                                                If Grid.Cols(ColIndex).Format = "0" Then '只记录附件名
                                                    If Grid.Cols(ColIndex).DB_DynFixedAttachFilter <> "" Then
                                                        Grid.FlexGrid.Item(Row + Grid.FlexGrid.Rows.Fixed, ColIndex + 1) = EasyFC.IsNull(RS.Item(Grid.Cols(Grid.Cols(ColIndex).DB_DynFixedAttachFilter).DB_SrcField), "", "")
                                                    Else
                                                        Grid.FlexGrid.Item(Row + Grid.FlexGrid.Rows.Fixed, ColIndex + 1) = Mid(Path.GetExtension(RS.Item(Grid.Cols(ColIndex).DB_SrcField)), 2) & EasyDocument.MessageText1
                                                    End If
                                                Else '记录附件全路径名
                                                    Grid.FlexGrid.Item(Row + Grid.FlexGrid.Rows.Fixed, ColIndex + 1) = Mid(Path.GetExtension(RS.Item(Grid.Cols(ColIndex).DB_SrcField)), 2) & EasyDocument.MessageText1
                                                End If
                                                '记录文件相对路径
                                                Grid.Item(Row, ColIndex) = RS.Item(Grid.Cols(ColIndex).DB_SrcField)
                                                ' The folder is derived from DB_TempAttachFilter
                                                ' exactly as for file-system images. The downloaded
                                                ' bytes go into the cell's UserData.
                                                If Grid.Cols(ColIndex).Update Then '需要更新的附件二进制流保存到表格以减小服务器相应压力
                                                    Dim DirPath As String
                                                    If EasyFC.GetSubStringN(Grid.Cols(ColIndex).DB_TempAttachFilter, "|") = 2 Then
                                                        DirPath = EasyFC.GetSubString(Grid.Cols(ColIndex).DB_TempAttachFilter, "|", 2)
                                                    Else
                                                        DirPath = Grid.Cols(ColIndex).DB_TempAttachFilter
                                                    End If
                                                    '在表格中记录最后存储的二进制流数据
                                                    Grid.Cell(Row, ColIndex).UserData = EasyFC.GetServerFileBytes(CnnMain, DirPath & "/" & RS.Item(Grid.Cols(ColIndex).DB_SrcField))
                                                End If
                                                ' The relative path is also stored as FlexGrid user
                                                ' data for every server attachment, whether or not
                                                ' the column is updatable.
                                                Grid.FlexGrid.SetUserData(Row + Grid.FlexGrid.Rows.Fixed, ColIndex + 1, RS.Item(Grid.Cols(ColIndex).DB_SrcField))
                                            End If
                                        End If
                                    ' DBNull dates become Nothing, so the grid never receives a
                                    ' DBNull value for a date column.
                                    Case EasyGrid.Column.FieldTypeEnum.Date
                                        If IsDBNull(RS.Item(Grid.Cols(ColIndex).DB_SrcField)) Then
                                            Grid.Item(Row, ColIndex) = Nothing
                                        Else
                                            Grid.Item(Row, ColIndex) = RS.Item(Grid.Cols(ColIndex).DB_SrcField)
                                        End If
                                    Case Else
                                        '考虑到SQL Table的字段名与数据库表的最新字段名可能不同一，必须做容错处理
                                        Dim F As Integer = RS.Table.Columns.IndexOf(Grid.Cols(ColIndex).DB_SrcField)
                                        ' When DB_SrcField is a real column of the returned row,
                                        ' it is read directly by its index.
                                        If F >= 0 Then
                                            Grid.Item(Row, ColIndex) = RS.Item(F)
                                        Else
                                            ' Otherwise DB_SrcField is treated as a DataColumn
                                            ' expression on the row's table, such as Price*Qty,
                                            ' and the computed value is read back. An expression
                                            ' naming unknown columns throws and is reported by the
                                            ' Catch. The added column stays on RS.Table, so each
                                            ' such dependent column in this call adds one more.
                                            Dim NewDataColumn As DataColumn = RS.Table.Columns.Add
                                            NewDataColumn.Expression = Grid.Cols(ColIndex).DB_SrcField
                                            Grid.Item(Row, ColIndex) = RS.Item(NewDataColumn.Ordinal)
                                            NewDataColumn = Nothing
                                        End If
                                End Select
                            Else
                                ' With no matching row, every dependent column is reset by type.
                                ' Images lose their picture and both kinds of user data, documents
                                ' lose their shown text and cached bytes, and other columns get an
                                ' empty string.
                                Select Case Grid.Cols(ColIndex).FieldType
                                    Case EasyGrid.Column.FieldTypeEnum.Image
                                        Grid.Item(Row, ColIndex) = Nothing '清空图片列表中的图片
                                        Grid.FlexGrid.SetCellImage(Row + Grid.FlexGrid.Rows.Fixed, ColIndex + 1, Nothing)
                                        Grid.FlexGrid.SetUserData(Row + Grid.FlexGrid.Rows.Fixed, ColIndex + 1, Nothing)
                                        Grid.Cell(Row, ColIndex).UserData = Nothing
                                    Case EasyGrid.Column.FieldTypeEnum.Document
                                        Grid.FlexGrid.Item(Row + Grid.FlexGrid.Rows.Fixed, ColIndex + 1) = ""
                                        Grid.Item(Row, ColIndex) = Nothing
                                        '清空图片列表中的路径
                                        Grid.Cell(Row, ColIndex).UserData = Nothing
                                    Case Else
                                        Grid.Item(Row, ColIndex) = ""
                                End Select
                            End If
                        Else
                            If Trim(Grid.Cols(ColIndex).DB_RelationField) = "" Then '据外键为空
                                Grid.Item(Row, ColIndex) = "" '地址类数据有可能设置了关系键
                            Else
                                ' If DB_RelationField names the key column's own field, the key
                                ' value is copied without any query. For example, a column related
                                ' by CustCode receives the same value as the selected CustCode
                                ' cell.
                                Select Case LCase(Trim(Grid.Cols(ColIndex).DB_RelationField)) = LCase(Trim(Grid.Cols(Col).FieldName))
                                    Case True '如果与所选的主键字段相等
                                        Grid.Item(Row, ColIndex) = Grid.Item(Row, Col)
                                    Case Else
                                        ' Otherwise the same lazy Top 1 lookup as above is used,
                                        ' so at most one query runs per call, whichever branch
                                        ' needs it first.
                                        If Not blnExecSQL Then
                                            Mark = EasyFC.GetMark(Grid.Cols(Col).FieldType)
                                            Select Case 1 = 1
                                                Case LCase(Strings.Left(Trim(Grid.Cols(Col).DB_AttachFilter), 7)) = "select "
                                                Case LCase(Strings.Left(Trim(Grid.Cols(Col).DB_AttachFilter), 6)) = "order "
                                                Case LCase(Strings.Left(Trim(Grid.Cols(Col).DB_AttachFilter), 6)) = "query:"
                                                Case LCase(Strings.Left(Grid.Cols(Col).DB_AttachFilter, 5)) = "bill:"
                                                Case LCase(Strings.Left(Grid.Cols(Col).DB_AttachFilter, 11)) = "billdetail:"
                                                Case LCase(Strings.Left(Grid.Cols(Col).DB_AttachFilter, 6)) = "basic:"
                                                Case LCase(Strings.Left(Grid.Cols(Col).DB_AttachFilter, 11)) = "billdetail."
                                                Case Else
                                                    AddWhere = Trim(Grid.Cols(Col).DB_AttachFilter)
                                            End Select
                                            SQL = "Select Top 1 * from " & Grid.Cols(Col).DB_SrcTable & " Where " & Grid.Cols(Col).DB_SrcField & "=" & Mark & EasyFC.SQLEncode(Grid.Item(Row, Col)) & Mark & IIf(AddWhere <> "", " And (" & AddWhere & ")", "")
                                            RS = CnnAccount.GetSingleRow(SQL)
                                            blnExecSQL = True
                                        End If
                                        If Not RS Is Nothing Then
                                            ' DB_RelationField is looked up as a column name of
                                            ' the returned row. If the row lacks it, or no row was
                                            ' found, the cell becomes an empty string rather than
                                            ' keeping its old value.
                                            Dim F As Integer = RS.Table.Columns.IndexOf(Grid.Cols(ColIndex).DB_RelationField)
                                            If F >= 0 Then
                                                Grid.Item(Row, ColIndex) = RS.Item(F)
                                            Else
                                                Grid.Item(Row, ColIndex) = ""
                                            End If
                                        Else
                                            Grid.Item(Row, ColIndex) = ""
                                        End If
                                End Select
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ' The title comes from EasyUser.GetLanguageText with a default text, and the error is
            ' not passed on to the caller.
            MsgBox("程序错误来自函数SelDataInfoToGridItem，错误信息：" & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
        End Try
    End Sub

    ''' <summary>
    ''' C is declared As Object, so Value, Rows, Image and the other members below are resolved at
    ''' run time. Controls of any type not listed here are left as they are.
    ''' </summary>
    Public Sub ClearData(ByVal dw As DataWindow)
        Dim C As Object
        For Each C In dw.ControlsX
            If TypeOf C Is EasyTextBox OrElse TypeOf C Is EasyComboBox OrElse TypeOf C Is EasyDatePicker Then
                ' Value(False) receives a blank string for text, combo and date controls alike, so
                ' a date picker is emptied with the same call as a text box.
                C.Value(False) = ""
            ElseIf TypeOf C Is EasyCheckBox Then
                C.Value(False) = False
            ElseIf TypeOf C Is EasyGrid Then
                ' Grid controls lose all their rows rather than having their cell values blanked.
                C.Rows.DeleteAll()
            ElseIf TypeOf C Is EasyImage Then
                ' Only images bound to a database field are cleared, so an image without a
                ' DB_FieldName keeps its picture.
                If C.DB_FieldName <> "" Then
                    C.Image = Nothing
                End If
            ElseIf TypeOf C Is EasyDocument Then
                ' A document control loses both its value and its file name.
                C.Value(False) = Nothing
                C.UserFileName = ""
            ElseIf TypeOf C Is EasyColor Then
                ' Color controls are reset to their own EmptyColorRGB value rather than to a fixed
                ' color.
                C.Value(False) = C.EmptyColorRGB
            End If
        Next
        ' SetVisible is called with Brow after every clear, whatever mode the window was in
        ' before.
        SetVisible(dw, OperateModeEnum.Brow)
    End Sub
End Module
