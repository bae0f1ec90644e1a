Imports Easy.Win.DB
Imports Easy.Win.FC
Imports C1.Win.C1FlexGrid
Partial Friend Module ModBase
#Region "表格列过滤条件设定和上期末单据提取函数"
  ''' <summary>
  ''' Two helpers for building report filter SQL. GetOperater turns a Chinese comparison name into
  ''' SQL operator text; a name it does not list returns Nothing. SetRelReportInitFilter fills
  ''' "[row,field]" placeholders in a SQL string with grid cell values, scanning left to right.
  ''' </summary>
  Private Function GetOperater(ByVal Name As String) As String
    Select Case Trim(Name)
      Case "大于" : GetOperater = ">"
      Case "小于" : GetOperater = "<"
      Case "大于等于" : GetOperater = ">="
      Case "小于等于" : GetOperater = "<="
      Case "等于" : GetOperater = "="
      Case "不等于" : GetOperater = "<>"
      Case "相似" : GetOperater = " Like "
      Case "不相似" : GetOperater = " Not Like "
      Case "包括" : GetOperater = " In "
      Case "不包括" : GetOperater = " Not In "
    End Select
  End Function
  Private Function SetRelReportInitFilter(ByVal strSQL As String, ByVal Grid As EasyGrid) As String
    Dim StartPos As Integer
    Dim EndPos As Integer
    Dim CharTmp As Char
    Dim I As Integer
    Dim SubString As String
    Dim FieldName As String
    Dim RowText As String
    ' Each pass takes the text between a "[" and the next "]" as GetSubString parts: part 1 is the
    ' row and part 2 the column name. For example, "FCode='[2,FCode]'" with row 2 holding O'K
    ' becomes "FCode='O''K'".
    I = InStr(strSQL, "[")
    Do While I > 0
      '取出[]间的字符
      StartPos = I
      For EndPos = StartPos To Len(strSQL)
        CharTmp = Mid(strSQL, EndPos, 1)
        If CharTmp = "]" Then Exit For
      Next EndPos
      EndPos = EndPos - 1
      '判断如果不是[]则重新替代
      If EndPos > StartPos + 1 Then
        '取出[]中的可能包含的行号和列号
        SubString = Mid(strSQL, StartPos + 1, EndPos - StartPos)
        '取原字符
        FieldName = Trim(EasyFC.GetSubString(SubString, ",", 2))
        RowText = Trim$(EasyFC.GetSubString(SubString, ",", 1))
        ' An empty row part means the grid's cursor row. Otherwise Val is used, so text that is
        ' not a number gives row 0.
        If RowText = "" Then
          RowText = Grid.Row
        Else
          RowText = Val(RowText)
        End If
        ' A row outside the grid leaves the placeholder in place.
        If RowText >= 0 And RowText < Grid.Rows.Count Then
          If Grid.Cols.IndexOf(FieldName, True) >= 0 Then
            ' Doubling single quotes lets the value sit inside a quoted SQL literal.
            SubString = Replace(Grid.Item(RowText, FieldName), "'", "''")
            strSQL = Strings.Left(strSQL, StartPos - 1) & SubString & Mid(strSQL, EndPos + 2)
          Else
            MsgBox("没有定义的表格列：" & FieldName & "，请修改关联设置！", MsgBoxStyle.Exclamation, "提示")
            ' With SubString set to "[", the next search starts one character past the unresolved
            ' bracket.
            SubString = "["
          End If
        End If
        ' The search restarts after the inserted value, so a "[" inside a cell value is never
        ' treated as a placeholder.
        I = InStr(StartPos + Len(SubString), strSQL, "[")
      Else
        I = InStr(StartPos + 1, strSQL, "[")
      End If
    Loop
    SetRelReportInitFilter = strSQL
  End Function
#End Region
End Module
