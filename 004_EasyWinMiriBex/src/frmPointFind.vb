' Searches the rows of a caller-supplied grid for typed text, either in one chosen field or across
' every eligible column, scrolling to each hit. The next click resumes from the row after that
' hit. QueryType, QueryID, DetailID and Grid must be set before the form loads, because Load reads
' Grid.Row and builds the field list from template or query metadata selected by those values.
' Partial matches use the local Like-based FindRow. Full matches go through the grid's own
' FindRow. CurRow carries the search position between clicks.
Imports Easy.Win.EasyWhere
Imports System.Windows.Forms
Imports ModFunctionLibs
Friend Class frmPointFind
    Inherits System.Windows.Forms.Form

    Friend QueryType As QueryTypeEnum
    Friend QueryID As String
    Friend DetailID As Integer
    Friend Grid As EasyGrid
    ''' <summary>
    ''' Row where the next search starts; set to the row after each hit.
    ''' </summary>
    Private CurRow As Integer

    Private Function FindRow(ByVal SearchKey As String, ByVal rowStart As Integer, ByVal Col As Integer, ByVal caseSensitive As Boolean) As Integer
        ' A key without ? or * becomes a substring search: it is wrapped in * and its [ and # are
        ' escaped so Like reads them literally, e.g. A#1 becomes *A[#]1*. Keys that already
        ' contain wildcards are used as patterns unchanged.
        If InStr(1, SearchKey, "?") + InStr(1, SearchKey, "*") = 0 Then
            SearchKey = "*" & Replace(Replace(SearchKey, "[", "[[]"), "#", "[#]") & "*"
        End If
        Dim i As Integer
        Dim SearchText As String
        Dim SearchText1 As String
        With Me.Grid
            ' The first pass runs from rowStart to the end. After a hit on the last row, rowStart
            ' equals Rows.Count and this pass is skipped.
            For i = rowStart To .Rows.Count - 1
                If caseSensitive Then
                    SearchText = .ItemDisplay(i, Col)
                Else
                    SearchText = LCase(.ItemDisplay(i, Col))
                End If
                ' For a case-insensitive search, both the cell text and the pattern are
                ' lowercased.
                If SearchText Like If(caseSensitive, SearchKey, LCase$(SearchKey)) Then
                    Return i
                End If
            Next
            ' The wrap-around pass rescans from row 0. A key that matches nowhere therefore costs
            ' two scans before -1 is returned.
            For i = 0 To .Rows.Count - 1
                If caseSensitive Then
                    SearchText1 = .ItemDisplay(i, Col)
                Else
                    SearchText1 = LCase(.ItemDisplay(i, Col))
                End If
                If SearchText1 Like If(caseSensitive, SearchKey, LCase$(SearchKey)) Then
                    Return i
                End If
            Next
        End With
        Return -1
    End Function
    Private Sub btnFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFind.Click
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        ' An empty value is the "any field" entry added at load.
        If Me.cmbField.SelectedValue = "" Then
            i = -1
            ' Example: with 10 rows and CurRow 8, hits at rows 9 and 2 score (9-8+10) Mod 10 = 1
            ' and (2-8+10) Mod 10 = 4, so row 9 is chosen.
            For j = 0 To Me.Grid.Cols.Count - 1
                ' A column needs Visible2, and it must also be visible unless hidden columns were
                ' requested.
                If Me.Grid.Cols(j).Visible2 AndAlso (Me.Grid.Cols(j).Visible Or Me.chkFindHidden.Checked) Then
                    If Me.chkFullMatch.Checked Then
                        k = Me.Grid.FindRow(Me.txtValue.Text, CurRow, j, Me.chkCaseSensitive.Checked, Me.chkFullMatch.Checked, True)
                    Else
                        k = FindRow(Me.txtValue.Text, CurRow, j, Me.chkCaseSensitive.Checked)
                    End If
                    ' The match nearest to CurRow going forward, with wrap-around, wins across
                    ' all columns.
                    If k >= 0 AndAlso (i < 0 OrElse (k - CurRow + Me.Grid.Rows.Count) Mod Me.Grid.Rows.Count < (i - CurRow + Me.Grid.Rows.Count) Mod Me.Grid.Rows.Count) Then i = k
                End If
            Next
        Else
            If Me.chkFullMatch.Checked Then
                ' The grid's FindRow takes the field name here. The local FindRow below needs a
                ' column index, so the name is converted with Cols.IndexOf.
                i = Me.Grid.FindRow(Me.txtValue.Text, CurRow, Me.cmbField.SelectedValue, Me.chkCaseSensitive.Checked, Me.chkFullMatch.Checked)
            Else
                i = FindRow(Me.txtValue.Text, CurRow, Me.Grid.Cols.IndexOf(CStr(Me.cmbField.SelectedValue), True), Me.chkCaseSensitive.Checked)
            End If
        End If
        If i >= 0 Then
            Me.Grid.ScrollToRow(i)
            ' Starting after the hit lets repeated clicks step through successive matches.
            CurRow = i + 1
        Else
            ' When nothing matches, CurRow is left unchanged.
            MsgBox(EasyUser.GetLanguageText("Basic.frmPointFind.Prompt1", "没有找到匹配的信息行！"), MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
        End If
    End Sub

    Private Sub frmPointFind_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        EasyUser.SetFormLanguage("Basic.frmPointFind", Me)
        CurRow = Me.Grid.Row
        ' The empty value marks this entry as the all-columns search in btnFind_Click.
        Me.cmbField.AddItem(EasyUser.GetLanguageText("Basic.frmPointFind.String1", "任意"), "")
        Dim SqlStr As String
        Dim dtFields As DataTable
        Dim i As Integer
        Select Case QueryType
            Case QueryTypeEnum.BillBase
                ' The caption falls back from FDescript to FLabelText, with a trailing ASCII or
                ' full-width colon removed, and then to FFieldName. FDisplayField is preferred
                ' over FFieldName, and single quotes in QueryID are doubled.
                SqlStr = "Select FCaption=case FDescript when '' then case FLabelText when '' then FFieldName else case when right(FLabelText,1)='：' or right(FLabelText,1)=':' then left(FLabelText,len(FLabelText)-1) else FLabelText end end else FDescript end," & _
                        "FFieldName=case isnull(FDisplayField,'') when '' then FFieldName else FDisplayField end,FProtect,FViewableUsers" & _
                        " from t_m_ctl_base where FTemplateID='" & Replace(QueryID, "'", "''") & "' And FFieldName<>'' And FDataType<>4" & _
                        " Order by FTop,FLeft,FVisible desc"
                dtFields = CnnMain.GetDataTable(SqlStr)
                For i = 0 To dtFields.Rows.Count - 1
                    ' A protected field is listed only when CheckEnabled accepts its
                    ' FViewableUsers for the current user.
                    If CBool(dtFields.Rows(i)("FProtect")) AndAlso Not EasyUser.CheckEnabled(dtFields.Rows(i)("FViewableUsers"), 0) Then Continue For
                    Me.cmbField.AddItem(CStr(dtFields.Rows(i)("FCaption")), dtFields.Rows(i)("FFieldName"))
                Next
            Case QueryTypeEnum.BillDetail
                ' Only columns of the detail grid identified by DetailID are listed. The caption
                ' falls back from FCaption to FDescript to FFieldName.
                SqlStr = "Select FCaption=case FCaption when '' then case FDescript when '' then FFieldName else FDescript end else FCaption end,FFieldName,FProtect,FViewableUsers" & _
                        " from t_m_ctl_gridcol where FTemplateID='" & Replace(QueryID, "'", "''") & "' And FGridID=" & DetailID & " And FFieldName<>''" & _
                        " Order by FIndex"
                dtFields = CnnMain.GetDataTable(SqlStr)
                For i = 0 To dtFields.Rows.Count - 1
                    If CBool(dtFields.Rows(i)("FProtect")) AndAlso Not EasyUser.CheckEnabled(dtFields.Rows(i)("FViewableUsers"), 0) Then Continue For
                    Me.cmbField.AddItem(CStr(dtFields.Rows(i)("FCaption")), dtFields.Rows(i)("FFieldName"))
                Next
            Case QueryTypeEnum.CustomQuery
                ' Custom queries use FQueryType 1 and reports use FQueryType 0. Both list only
                ' output, visible fields, prefer the alias, and apply no protection check.
                SqlStr = "Select FCaption,FFieldName=case isnull(FFieldAlias,'') when '' then FFieldName else FFieldAlias end from t_r_sql_query_field" & _
                        " where FQueryID='" & Replace(QueryID, "'", "''") & "' And FQueryType=1 And FOutPut=1 And FVisible=1" & _
                        " Order by FIndex"
                Dim dt As DataTable = CnnMain.GetDataTable(SqlStr)
                For i = 0 To dt.Rows.Count - 1
                    Me.cmbField.AddItem(CStr(dt.Rows(i)("FCaption")), dt.Rows(i)("FFieldName"))
                Next
                dt.Dispose()
                dt = Nothing
            Case QueryTypeEnum.Report
                SqlStr = "Select FCaption,FFieldName=case isnull(FFieldAlias,'') when '' then FFieldName else FFieldAlias end from t_r_sql_query_field" & _
                       " where FQueryID='" & Replace(QueryID, "'", "''") & "' And FQueryType=0 And FOutPut=1 And FVisible=1" & _
                       " Order by FIndex"
                Dim dt As DataTable = CnnMain.GetDataTable(SqlStr)
                For i = 0 To dt.Rows.Count - 1
                    Me.cmbField.AddItem(CStr(dt.Rows(i)("FCaption")), dt.Rows(i)("FFieldName"))
                Next
                dt.Dispose()
                dt = Nothing
        End Select
        ' The form starts on the "any field" entry.
        Me.cmbField.SelectedIndex = 0
    End Sub


    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub cmbField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbField.SelectedIndexChanged
        ' The hidden-columns option applies only to the all-columns search, so it is disabled once
        ' a single field is chosen.
        Me.chkFindHidden.Enabled = (Me.cmbField.SelectedValue = "")
    End Sub
End Class
