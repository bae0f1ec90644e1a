Imports EasyFC
Imports C1.Win.C1FlexGrid
Imports System.IO.Path
Imports Easy.Win.EasyReport

Partial Module ModDW

    ''' <summary>
    ''' 仅适用于DataWindow中
    ''' </summary>
    Public Function FieldInFields(ByVal FieldName As String, ByVal FieldNames As String) As Int16
        ' Splits the comma-separated list and returns the zero-based position of the first entry
        ' equal to FieldName, or -1 if none matches. Entries are compared as they stand, without
        ' trimming, so "B" is found at 1 in "A,B,C" but not in "A, B".
        Dim StrSplit() As String = Split(FieldNames, ",")
        Dim J As Integer
        For J = 0 To StrSplit.Length - 1
            If FieldName = StrSplit(J) Then
                Return CShort(J)
            End If
        Next
        Return -1
    End Function

#Region "读取数据"

    ''' <summary>
    ''' 此函数用于调用数据据源
    ''' 根据SourceString源，从数据集中读取数据到Grid中,
    ''' 并能根据DW中的字段自动填充单头、合计数据,前提要求SourceString与DBSql中的字段(除合计数据列外)必须完全一致。
    ''' </summary>
    Public Sub ReadGridDataBySourceFilter(ByVal dw As DataWindow, ByVal obj As EasyGrid)
        ' The DataWindow's grid-retrieve event is raised first. If a handler sets UserRetrieve,
        ' the handler has supplied the data and the placeholder substitution and Fill below are
        ' skipped. The event name is the grid's Name, or UpdateTableName when Name is empty.
        If obj.SourceString = "" Then Exit Sub
        Dim ea As New DataWindow.GridRetrieveEventArgs()
        ea._Grid = obj
        ea._Name = CStr(IIf(obj.Name = "", obj.UpdateTableName, obj.Name))
        dw._GridRetrieve(ea)
        If ea.UserRetrieve Then
            ea = Nothing
            Exit Sub
        End If
        ea = Nothing
        Dim Letter As Char
        Dim i2, AtPos As Integer
        Dim FieldName, value, SourceString As String
        SourceString = obj.SourceString

        ' Each "@" starts a parameter whose name runs up to the first quote, space, %, comma, ),
        ' =, CR, +, -, * or /, or to the end of the string.
        AtPos = InStr(SourceString, "@")
        While AtPos > 0
            For i2 = AtPos To Len(SourceString)
                Letter = CChar(Mid(SourceString, i2, 1))
                If Letter = "'" Then Exit For  ' 如果是单引号，强制退出
                If Letter = " " Then Exit For
                If Letter = "%" Then Exit For
                If Letter = "," Then Exit For
                If Letter = ")" Then Exit For
                If Letter = "=" Then Exit For
                If Letter = vbCr Then Exit For
                If Letter = "+" Then Exit For
                If Letter = "-" Then Exit For
                If Letter = "*" Then Exit For
                If Letter = "/" Then Exit For
            Next i2
            ' After the loop, i2 points at the delimiter, or one past the end. Stepping back gives
            ' the last name character. For "id=@ID and", with "@" at 4, the loop stops at the
            ' space at 7, so i2 becomes 6 and the name is "ID".
            i2 = i2 - 1

            ' A bare "@" directly followed by a delimiter stands for the header record and is
            ' replaced by dw.CurDataID.
            If i2 = AtPos Then  '单头主键变量
                FieldName = dw.DBPrimaryKey
                value = CStr(dw.CurDataID)

                SourceString = Left(SourceString, AtPos - 1) & value & Mid(SourceString, i2 + 1)
            Else
                FieldName = Mid(SourceString, AtPos + 1, i2 - AtPos)
                Dim Item As Object = dw(FieldName)
                If Not Item Is Nothing Then
                    ' Single quotes are doubled so the value can sit inside a quoted SQL literal.
                    value = Replace(CStr(Item.Value), "'", "''")
                    SourceString = Left(SourceString, AtPos - 1) & value & Mid(SourceString, i2 + 1)
                Else
                    ' A name with no matching item stops the whole method with a message, and the
                    ' grid is not filled.
                    MsgBox("表格数据源语句需要的参数不在表外项集合中！", MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                    Exit Sub
                End If
            End If
            ' The search resumes after the inserted value, so an "@" inside substituted text is
            ' never treated as a new parameter.
            AtPos = InStr(AtPos + Len(value), SourceString, "@")
        End While
        obj.Fill(SourceString, False, False, True)
    End Sub
#End Region

    Public Function SetDynFormat(ByVal dw As DataWindow, ByVal Format As String) As String
        Try
            Dim nLeft, nRight As Integer
            Dim BaseItemNames, tValue As String
            ' Each non-empty "[name]" is replaced by that base item's value. A name starting with
            ' "@" is resolved to a system variable, whose text is expanded again recursively. For
            ' "A[X]B" with X = "12", the brackets at 2 and 4 give "A12B", and the next search
            ' starts at 4.
            nLeft = InStr(Format, "[")
            While nLeft > 0
                nRight = InStr(nLeft + 1, Format, "]")
                BaseItemNames = Mid(Format, nLeft + 1, (nRight - nLeft) - 1)
                tValue = ""
                If BaseItemNames <> "" Then
                    If Left(BaseItemNames, 1) <> "@" Then
                        tValue = CType(BaseItemValue(dw, BaseItemNames), System.String)
                    Else
                        tValue = SetDynFormat(dw, CType(EasyWhere.GetSysVariableValue(BaseItemNames, True, EasyFC.FieldType.String), System.String))
                    End If
                    Format = Left(Format, nLeft - 1) & tValue & Mid(Format, nRight + 1)
                Else
                    ' Empty brackets "[]" are left in place; moving nLeft past the "[" lets the
                    ' search continue beyond them.
                    nLeft = nLeft + 1
                End If
                nLeft = InStr(nLeft + Len(tValue), Format, "[")
            End While
        Catch ex As Exception
            MsgBox("动态单据号码格式定义错误，信息：" & ex.Message)
        End Try
        Return Format
    End Function

    Private Function SetDynFormat(ByVal dw As DataWindow, ByVal Grid As EasyGrid, ByVal Row As Integer, ByVal Format As String) As String
        Try
            Dim nLeft, nRight As Integer
            Dim BaseItemNames, tValue As String
            nLeft = InStr(Format, "[")
            While nLeft > 0
                nRight = InStr(nLeft + 1, Format, "]")
                BaseItemNames = Mid(Format, nLeft + 1, (nRight - nLeft) - 1)
                tValue = ""
                If BaseItemNames <> "" Then
                    ' This grid-aware overload also accepts "row.column", read from the primary
                    ' buffer of Grid at Row. The recursion passes the same grid and row so nested
                    ' formats can use them too.
                    If LCase(Left(BaseItemNames, 4)) = "row." Then
                        tValue = CType(Grid.Item(Row, Mid(BaseItemNames, 5), EasyGrid.BufferNameEnum.PrimaryBuffer, True), System.String)
                    ElseIf Left(BaseItemNames, 1) <> "@" Then
                        tValue = CType(BaseItemValue(dw, BaseItemNames), System.String)
                    Else
                        tValue = SetDynFormat(dw, Grid, Row, CType(EasyWhere.GetSysVariableValue(BaseItemNames, True, EasyFC.FieldType.String), System.String))
                    End If
                    Format = Left(Format, nLeft - 1) & tValue & Mid(Format, nRight + 1)
                Else
                    nLeft = nLeft + 1
                End If
                nLeft = InStr(nLeft + Len(tValue), Format, "[")
            End While
        Catch ex As Exception
            MsgBox("动态编码格式定义错误，信息：" & ex.Message)
        End Try
        Return Format
    End Function



#Region "其它工具函数"

    Private Function GetImageRawFormat(ByVal Image As System.Drawing.Image) As System.Drawing.Imaging.ImageFormat
        Dim szGuid As String
        szGuid = Image.RawFormat.Guid.ToString()
        ' The raw-format GUID string is matched against three fixed values mapped to Jpeg, Gif and
        ' Icon. Any other format falls back to Jpeg.
        If szGuid = "b96b3cae-0728-11d3-9d7b-0000f81ef32e" Then
            Return System.Drawing.Imaging.ImageFormat.Jpeg
        ElseIf szGuid = "b96b3cb0-0728-11d3-9d7b-0000f81ef32e" Then
            Return System.Drawing.Imaging.ImageFormat.Gif
        ElseIf szGuid = "b96b3cb5-0728-11d3-9d7b-0000f81ef32e" Then
            Return System.Drawing.Imaging.ImageFormat.Icon
        End If
        Return System.Drawing.Imaging.ImageFormat.Jpeg
    End Function

    Public Function GetActiveControl(ByVal obj As Object) As Object
        ' Descends through nested SplitContainers by their ActiveControl, late-bound, and returns
        ' the first object that is not a SplitContainer. If a container has no active control, the
        ' result is Nothing.
        If TypeOf obj Is SplitContainer Then
            Return GetActiveControl(obj.ActiveControl)
        Else
            Return obj
        End If
    End Function
#End Region

End Module
