Imports Easy.Win.EasyWhere
Imports Easy.Win.FC
Partial Module ModBillList

    ''' <summary>
    ''' Replaces each [row,col] placeholder with the cell text from the grid's primary buffer. An
    ''' empty row part means Grid.Row, and a row part that Val cannot read becomes row 0. A
    ''' placeholder whose row is out of range is left in the text. A missing column shows a warning
    ''' and also leaves the placeholder.
    ''' </summary>
    Public Function SetRelReportInitFilter(ByVal strSQL As String, ByVal Parameters As Easy.Win.EasyWhere.ParameterCollection, ByVal Grid As Easy.Win.EasyGrid) As String
        Dim strText As String, strRow As String
        Dim strCol As String
        Dim nSumStart As Integer, nSumEnd As Integer, i As Integer
        Dim strC As Char

        nSumStart = InStr(strSQL, "[", CompareMethod.Binary)
        Do While nSumStart > 0
            nSumEnd = Len(strSQL)
            ' If no "]" follows, the loop ends with i one past the end, so the placeholder runs to
            ' the end of the text.
            For i = nSumStart To nSumEnd
                strC = CChar(Mid(strSQL, i, 1))
                If strC = "]" Then
                    Exit For
                End If
            Next
            nSumEnd = i - 1
            ' Contents must be at least two characters long. For "[,FQty]" at position 1, the "]"
            ' is at 7, nSumEnd is 6 and strText is ",FQty". "[x]" is skipped.
            If nSumEnd > nSumStart + 1 Then
                strText = Mid(strSQL, nSumStart + 1, nSumEnd - nSumStart)
                strRow = Trim(EasyFC.GetSubString(strText, ",", 1))
                If strRow = "" Then
                    strRow = CStr(Grid.Row)
                Else
                    strRow = CStr(Val(strRow))
                End If
                If CDbl(strRow) >= 0 And CDbl(strRow) < Grid.Rows.Count Then
                    strCol = Trim(EasyFC.GetSubString(strText, ",", 2))
                    If Grid.Cols.IndexOf(strCol, True) >= 0 Then
                        strText = CStr(Grid.Item(strRow, strCol, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer, True))
                        strSQL = Left(strSQL, nSumStart - 1) & strText & Mid(strSQL, nSumEnd + 2)
                    Else
                        MsgBox("没有定义的表格列：" & strCol & "，请修改关联设置！", MsgBoxStyle.Exclamation, "提示")
                        strText = ""
                    End If
                End If
                ' The search resumes after the inserted value, or after the kept placeholder text.
                ' When strText was cleared for a missing column, it resumes one character later.
                nSumStart = InStr((nSumStart + Len(strText) + 1), strSQL, "[", CompareMethod.Binary)
            Else
                nSumStart = InStr((nSumStart + 1), strSQL, "[", CompareMethod.Binary)
            End If
        Loop
        Return strSQL
    End Function

End Module
