Partial Module ModRefreshData
    ''' <summary>
    ''' Replaces each bracketed reference in strSQL with a grid cell value. [Name] reads column Name
    ''' at Row. [r,Name] reads row Val(r), and an empty r keeps Row. An empty [] becomes the
    ''' DB_AttachFilter of column Col. A column missing from the grid shows a message and returns
    ''' Nothing.
    ''' </summary>
    Public Function SetColPara(ByVal strSQL As String, ByVal Grid As EasyGrid, ByVal Row As Integer, ByVal Col As Integer) As String
        Dim n, i, j As Integer
        Dim ch As Char

        n = InStr(strSQL, "[")
        While n > 0
            i = n
            j = Len(strSQL)
            ' After this scan, i points at the "]", or one past the end when no "]" follows.
            For i = n To j
                ch = Mid(strSQL, i, 1)
                If ch = "]" Then Exit For
            Next
            i = i - 1
            ' Only content of at least two characters between the brackets is read as a reference.
            ' One-character content falls to the else branch and stays in place.
            If i > n + 1 Then
                Dim ColName As String = Mid(strSQL, n + 1, i - n)
                If InStr(ColName, ",") = 0 Then
                    Row = Row
                Else
                    Dim TmpRow As Object = Trim(GetSubString(ColName, ",", 1))
                    If TmpRow = "" Then
                        Row = Row
                    Else
                        Row = Val(TmpRow)
                    End If
                    ColName = Trim(GetSubString(ColName, ",", 2))
                End If
                If Grid.Cols.IndexOf(ColName) >= 0 Then
                    ' Mid from i + 2 drops the closing "]". For "id=[2,Code]" with Code holding
                    ' "A1" in row 2, the result is "id=A1".
                    strSQL = Left(strSQL, n - 1) & Grid.Item(Row, ColName, EasyGrid.BufferNameEnum.PrimaryBuffer, True) & Mid(strSQL, i + 2)
                Else
                    MsgBox("报表数据源语句需要表格列" & ColName & ",而报表中没有提供！", vbExclamation, "提示")
                    Exit Function
                End If
                ' The next search starts after the inserted value, so brackets inside that value
                ' are not expanded.
                n = InStr(n + Len(Grid.Item(Row, ColName, EasyGrid.BufferNameEnum.PrimaryBuffer, True)), strSQL, "[")
            Else
                If i = n Then
                    strSQL = Left(strSQL, n - 1) & Grid.Cols(Col).DB_AttachFilter & Mid(strSQL, i + 2)
                    n = InStr(n + Len(Grid.Cols(Col).DB_AttachFilter), strSQL, "[")

                Else
                    ' Other short bracket content is stepped over unchanged.
                    n = InStr(n + 1, strSQL, "[")
                End If
            End If
        End While
        Return strSQL
    End Function
    ''' <summary>
    ''' Replaces every empty "[]" with "_" &amp; n, or removes it when n is 0. With n = 2, "Qty[]"
    ''' becomes "Qty_2". Brackets with content are left as they are.
    ''' </summary>
    Private Function SetDymExpress(ByVal Express As String, ByVal n As Integer) As String
        Dim i, j, k As Integer
        Dim ch As Char
        Dim strTmp As String

        i = InStr(Express, "[")
        While i > 0
            j = i
            k = Len(Express)
            For j = i To k
                ch = Mid(Express, j, 1)
                If ch = "]" Then Exit For
            Next
            j = j - 1
            If j = i Then
                strTmp = IIf(n = 0, "", "_" & n)
                Express = Left(Express, i - 1) & strTmp & Mid(Express, j + 2)
                i = InStr(i + Len(strTmp), Express, "[")
            Else
                i = InStr(i + 1, Express, "[")
            End If
        End While
        Return Express
    End Function
    ''' <summary>
    ''' Expands sum(name) into the sum of every grid column whose DB_FilterAttachFilter equals name,
    ''' ignoring case. It expands avg(name) into that sum divided by the number of matches. A
    ''' missing ")" shows a message and returns Nothing, and a name with no matching column returns
    ''' Nothing with no message.
    ''' </summary>
    Private Function SetSumExpress(ByVal Express As String, ByVal Grid As EasyGrid)
        Dim i, j, k As Integer
        Dim ColName As String
        Dim strExpress As String
        i = InStr(Express, "sum(")
        While i > 0
            j = InStr(i + 4, Express, ")")
            If j > 0 Then
                ColName = Mid(Express, i + 4, j - i - 4)
            Else
                MsgBox("无效表达式 " & Express & "！", vbExclamation, "提示")
                Exit Function
            End If
            strExpress = ""
            For k = 0 To Grid.Cols.Count - 1
                ' Matching columns are joined by "+" in grid order, so two matches give
                ' "(ColA+ColB)".
                If LCase(Grid.Cols(k).DB_FilterAttachFilter) = LCase(ColName) Then
                    strExpress = strExpress & IIf(strExpress <> "", "+", "") & Grid.Cols(k).Name
                End If
            Next
            If strExpress = "" Then
                Exit Function
            End If
            Express = Left(Express, i - 1) & "(" & strExpress & ")" & Mid(Express, j + 1)
            i = InStr(i + 4, Express, "sum(")
        End While
        i = InStr(Express, "avg(")
        While i > 0
            j = InStr(i + 4, Express, ")")
            If j > 0 Then
                ColName = Mid(Express, i + 4, j - i - 4)
            Else
                MsgBox("无效表达式 " & Express & "！", vbExclamation, "提示")
                Exit Function
            End If
            strExpress = ""
            Dim Number As Integer = 0
            For k = 0 To Grid.Cols.Count - 1
                If LCase(Grid.Cols(k).DB_FilterAttachFilter) = LCase(ColName) Then
                    strExpress = strExpress & IIf(strExpress <> "", "+", "") & Grid.Cols(k).Name
                    Number = Number + 1
                End If
            Next
            If strExpress = "" Then
                Exit Function
            End If
            ' With columns Q_1 and Q_2 matching "q", "avg(q)" becomes "((Q_1+Q_2)/2)".
            Express = Left(Express, i - 1) & "((" & strExpress & ")/" & Number & ")" & Mid(Express, j + 1)
            i = InStr(i + 4, Express, "avg(")
        End While
        Return Express
    End Function
End Module
