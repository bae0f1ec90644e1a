Option Strict Off
Option Explicit On

Imports Easy.Win.FC

Partial Module ModBillList

    ''' <summary>
    ''' Fills the placeholders of a relation filter from a bill's data window (the grid form of
    ''' this function takes a report grid instead). [name] takes the value of the head editor
    ''' bound to that field or named so; [row,col] and [row,grid.col] take a cell of the first
    ''' grid or of the named grid, an empty row meaning the grid's current row. Single quotes
    ''' in the values are doubled so they can sit inside SQL string literals. A placeholder
    ''' that names no editor, or a row out of range, is left in the text.
    ''' </summary>
    Public Function SetRelReportInitFilter(ByVal strSQL As String, ByVal dw As DataWindow) As String
        Dim i As Integer, m As Integer, a As Integer
        Dim strCol As String, strGrid As String, strRow As String
        Dim Editor As Object
        Dim G As Easy.Win.EasyGrid

        If dw Is Nothing OrElse strSQL Is Nothing Then Return strSQL
        i = InStr(strSQL, "[")
        While i > 0
            For m = i To Len(strSQL)
                If Mid(strSQL, m, 1) = "]" Then Exit For
            Next
            m = m - 1
            If m > i + 1 Then
                strCol = Mid(strSQL, i + 1, m - i)
                a = InStr(strCol, ",")
                If a = 0 Then
                    Editor = ModDW.BaseItemEditor(dw, Trim(strCol))
                    If Editor Is Nothing Then
                        strCol = "["
                    Else
                        strCol = Replace(CStr(Editor.Value & ""), "'", "''")
                        strSQL = Strings.Left(strSQL, i - 1) & strCol & Mid(strSQL, m + 2)
                    End If
                Else
                    strGrid = Trim(EasyFC.GetSubString(strCol, ",", 2))
                    a = InStr(strGrid, ".")
                    If a = 0 Then
                        G = ModDW.Grid(dw)
                    Else
                        G = ModDW.Grid(dw, Strings.Left(strGrid, a - 1))
                        strGrid = Mid(strGrid, a + 1)
                    End If
                    strRow = Trim(EasyFC.GetSubString(strCol, ",", 1))
                    strCol = "["
                    If Not G Is Nothing Then
                        Dim r As Integer = IIf(strRow = "", G.Row, CInt(Val(strRow)))
                        If r >= 0 AndAlso r < G.Rows.Count Then
                            If G.Cols.IndexOf(strGrid, True) >= 0 Then
                                strCol = Replace(CStr(G.Item(r, strGrid) & ""), "'", "''")
                                strSQL = Strings.Left(strSQL, i - 1) & strCol & Mid(strSQL, m + 2)
                            Else
                                MsgBox("没有定义的表格列：" & strGrid & "，请修改关联设置！", MsgBoxStyle.Exclamation, "提示")
                            End If
                        End If
                    End If
                End If
                ' The search resumes after the inserted value, so brackets inside substituted
                ' data are not read as placeholders.
                i = InStr(i + Len(strCol), strSQL, "[")
            Else
                i = InStr(i + 1, strSQL, "[")
            End If
        End While
        Return strSQL
    End Function

End Module
