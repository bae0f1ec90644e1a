Imports System.Reflection
Imports Easy.Win.DB
Imports Easy.Win.Input
Imports Easy.Win.EasyUser
' Imports Easy.Win.EasyGrid: EasyGrid is the grid class now; importing it hid Strings.Left and Right behind Control.Left and Right.
Imports Easy.Win.MiriBex
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyPrint
Imports System.Windows.Forms
Partial Module ModRefreshData
#Region "变量定义"
    Dim Parameters As ParameterCollection
    Dim FilterSQL As String
    Dim BasicFilter As String
    Dim ExeCellExpress As Boolean
#End Region

    '取SQL语句中定义的参数值
    Public Function SetPara(ByVal strSQL As String, ByVal Parameters As Easy.Win.EasyWhere.ParameterCollection, ByVal CustomFilter As String, ByVal BasicFilter As String, Optional ByVal Descript As Boolean = False) As String
        Dim oneChar As Char
        ' p1 is the 1-based position of the current "@"; InStr returns 0 when none is left, which
        ' ends the loop.
        Dim p1 As Integer = InStr(strSQL, "@")
        Dim p2 As Integer
        While p1 > 0 '说明找到一个参数
            ' If no delimiter is found, the For ends with p2 = Len + 1, so after the decrement the
            ' token runs to the end of the text. In "a=@x)", p1 = 3, the scan stops at ")" (5),
            ' and p2 becomes 4, giving "@x".
            For p2 = p1 To Len(strSQL)
                oneChar = Mid(strSQL, p2, 1)
                If oneChar = "'" Or oneChar = " " Or oneChar = ")" Or oneChar = "," Or oneChar = vbCr Or _
                    oneChar = "=" Or oneChar = ">" Or oneChar = "<" Or oneChar = "+" Or oneChar = "-" Or _
                    oneChar = "*" Or oneChar = "/" Or oneChar = "%" Then Exit For
            Next p2 '说明参数结束了
            p2 -= 1
            ' A lone "@" directly before a delimiter gives p2 = p1 and is passed over.
            If p2 > p1 Then '说明是一个有意义的查询语句
                Dim sTemp As String = Mid(strSQL, p1, p2 - p1 + 1)
                ' A name defined in the collection takes precedence over the CustomFilter and
                ' BasicFilter arguments.
                If Parameters.IndexOf(sTemp) >= 0 Then
                    Select Case LCase(sTemp)
                        Case "@basicfilter", "@customfilter"
                            If Descript = False Then
                                ' An empty filter becomes "1=1", so a surrounding WHERE or AND
                                ' clause still parses.
                                If Parameters(sTemp).Value = "" Then
                                    strSQL = Left(strSQL, p1 - 1) & "1=1" & Mid(strSQL, p2 + 1)
                                Else
                                    strSQL = Left(strSQL, p1 - 1) & Parameters.Item(sTemp).Value & Mid(strSQL, p2 + 1)
                                End If
                            Else
                                ' "并且" is added only on a side where text remains, so a filter at
                                ' the very start or end gets no dangling "and".
                                strSQL = Left(strSQL, p1 - 1) & IIf(p1 > 1, "并且 ", "") & Parameters.Item(sTemp).Value & IIf(p2 < Len(strSQL), " 并且", "") & Mid(strSQL, p2 + 1)
                            End If
                        Case Else
                            ' Names starting with "@@" insert the value verbatim, with no quoting,
                            ' whatever the DataType.
                            If Left(sTemp, 2) = "@@" Then
                                strSQL = Left(strSQL, p1 - 1) & Parameters.Item(sTemp).Value & Mid(strSQL, p2 + 1)
                            Else
                                Select Case Parameters.Item(sTemp).DataType
                                    Case EasyFC.FieldType.String, EasyFC.FieldType.Date
                                        ' Text and date values are quoted, with inner quotes
                                        ' doubled: O'Neil becomes 'O''Neil'. A DataType not listed
                                        ' here leaves the token in the text.
                                        strSQL = Left(strSQL, p1 - 1) & "'" & Replace("" & Parameters.Item(sTemp).Value, "'", "''") & "'" & Mid(strSQL, p2 + 1)
                                    Case EasyFC.FieldType.Numeric
                                        strSQL = Left(strSQL, p1 - 1) & Parameters.Item(sTemp).Value & Mid(strSQL, p2 + 1)
                                    Case EasyFC.FieldType.Boolean
                                        strSQL = Left(strSQL, p1 - 1) & Parameters.Item(sTemp).Value & Mid(strSQL, p2 + 1)
                                End Select
                            End If
                    End Select
                    p1 = InStr(p1 + 1, strSQL, "@")
                Else
                    Select Case LCase(sTemp)
                        Case "@customfilter"
                            If Descript = False Then
                                strSQL = Left(strSQL, p1 - 1) & IIf(CustomFilter = "", "1=1", CustomFilter) & Mid(strSQL, p2 + 1)
                            Else
                                If CustomFilter = "" Then
                                    strSQL = Left(strSQL, p1 - 1) & "" & Mid(strSQL, p2 + 1)
                                Else
                                    strSQL = Left(strSQL, p1 - 1) & IIf(p1 > 1, "并且 ", "") & CustomFilter & IIf(p2 < Len(strSQL), " 并且", "") & Mid(strSQL, p2 + 1)
                                End If
                            End If
                            ' The search resumes by the inserted filter's length, so "@"
                            ' characters inside the filter text are not treated as tokens.
                            p1 = InStr(p1 + Len(CustomFilter), strSQL, "@")
                        Case "@basicfilter"
                            If Descript = False Then
                                strSQL = Left(strSQL, p1 - 1) & IIf(BasicFilter = "", "1=1", BasicFilter) & Mid(strSQL, p2 + 1)
                            Else
                                If BasicFilter = "" Then
                                    strSQL = Left(strSQL, p1 - 1) & "" & Mid(strSQL, p2 + 1)
                                Else
                                    strSQL = Left(strSQL, p1 - 1) & IIf(p1 > 1, "并且 ", "") & BasicFilter & IIf(p2 < Len(strSQL), " 并且", "") & Mid(strSQL, p2 + 1)
                                End If
                            End If
                            p1 = InStr(p1 + Len(BasicFilter), strSQL, "@")
                        ' Any other undefined name is left in the text.
                        Case Else
                            p1 = p1 + 2
                    End Select
                End If
            Else
                p1 = InStr(p1 + 1, strSQL, "@")
            End If
        End While
        '下面取分配的Parameters参数,格式：[0][1]或[参数名]
        Dim p As Integer = InStr(strSQL, "[")
        Dim para As String
        Do While p > 0
            ' A "[" with no closing "]" ends the second pass.
            p2 = InStr(p + 1, strSQL, "]")
            If p2 = 0 Then Exit Do
            para = Mid(strSQL, p + 1, p2 - p - 1)
            If para <> "" Then  '说明两者之间的内容是有意义的
                ' The value's quotes are doubled, as for the text values above: the SQL quotes the [..] itself.
                If Parameters.IndexOf(para) >= 0 Then  '说明已经定义
                    strSQL = Left(strSQL, p - 1) & Replace("" & Parameters.Item(para).Value, "'", "''") & Mid(strSQL, p2 + 1)
                ElseIf Trim(Str(Val(para))) = para Then '说明是一个数字
                    para = Val(para) - 1
                    ' An index outside the collection leaves the bracketed text unchanged.
                    If para >= 0 AndAlso para < Parameters.Count Then '说明这个参数是定义合理的
                        strSQL = Left(strSQL, p - 1) & Replace("" & Parameters.Item(CInt(para)).Value, "'", "''") & Mid(strSQL, p2 + 1)
                    End If
                End If
            End If
            p = InStr(p + 1, strSQL, "[")
        Loop
        Return strSQL
    End Function
End Module
