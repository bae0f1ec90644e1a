' Finds the top-level WHERE keyword in SQL text and runs SQL in a query form. FindSQLWhere
' lowercases the text and asks LocateSqlWord for each "where" bounded by spaces or line feeds. It
' accepts the first one where the text before it and the text after it each have equal counts of
' "(" and ")", which skips a WHERE inside a subquery. ViewData reuses an open matching
' FrmReportSQLQuery or creates one, then executes the SQL there.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Imports Easy.Win.FC

Partial Module ModBillDesign
    Private Structure RelationStru
        Dim TableName As String
        Dim FieldName As String
        Dim RelationTableName As String
        Dim RelationField As String
        Dim ActFieldName As String
        Dim TableAlias As String

    End Structure

    ''' <summary>
    ''' Returns the position of the delimiter before the keyword, or 0; e.g. "select a from t where
    ''' (x)" returns 16 because both sides balance.
    ''' </summary>
    Public Function FindSQLWhere(ByVal strSQL As String) As Integer
        strSQL = LCase(strSQL)
        Dim sIndex As Integer = LocateSqlWord(strSQL, 1, "where")
        Do Until sIndex = 0
            If BracketRight(strSQL, 1, sIndex - 1) AndAlso BracketRight(strSQL, sIndex + 1, Len(strSQL)) = True Then
                Return sIndex
            End If
            sIndex = LocateSqlWord(strSQL, sIndex + 1, "where")
        Loop
        Return sIndex
    End Function

    '在strSQL中找word的第一个位置。第二个参数指明了搜索的起始位置
    Private Function LocateSqlWord(ByVal strSQL As String, ByVal start As Integer, ByVal word As String) As Integer
        '第一种情况正常
        Dim loc As Integer = InStr(start, strSQL, " " & word & " ")
        ' The earliest of all four patterns wins, so the keyword may also start or end a line.
        For Each pattern As String In New String() {vbLf & word & " ", " " & word & vbLf, vbLf & word & vbLf}
            Dim other As Integer = InStr(start, strSQL, pattern)
            If other > 0 AndAlso (loc = 0 OrElse other < loc) Then
                loc = other
            End If
        Next
        Return loc
    End Function

    ''' <summary>
    ''' Only counts are compared; an empty range (start past end) returns True.
    ''' </summary>
    Private Function BracketRight(ByVal strSQL As String, ByVal startIndex As Integer, ByVal endIndex As Integer) As Boolean
        Dim leftCount As Integer
        Dim rightCount As Integer
        Dim ch As String
        For i As Integer = startIndex To endIndex
            '取得单字符
            ch = Mid(strSQL, i, 1)
            If ch = "(" Then
                leftCount += 1
            ElseIf ch = ")" Then
                rightCount += 1
            End If
        Next
        Return leftCount = rightCount
    End Function

    Public Sub ViewData(ByVal owner As Form, ByVal SystemID As Integer, ByVal strSQL As String)
        Dim TempForm As FrmReportSQLQuery
        For Each tfrom As Form In Application.OpenForms
            ' A form is reused only if it has the same owner, selected system and account
            ' database.
            If TypeOf tfrom Is FrmReportSQLQuery AndAlso tfrom.Owner Is owner AndAlso CType(tfrom, FrmReportSQLQuery).cmbSystem.SelectedValue = SystemID AndAlso CType(tfrom, FrmReportSQLQuery).cmbDataBase.Text = EasyUser.AccountDBName Then
                TempForm = tfrom
                Exit For
            End If
        Next
        If TempForm Is Nothing Then
            TempForm = New FrmReportSQLQuery
            TempForm.Show(owner)
            ' The system is set only on a new form, because a reused form already matched
            ' SystemID.
            If SystemID > 0 Then
                TempForm.cmbSystem.SelectedValue = SystemID
            End If
        Else
            TempForm.Activate()
        End If
        TempForm.ExeSQL(strSQL)

    End Sub

End Module
