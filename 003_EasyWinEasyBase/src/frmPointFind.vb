' A find dialog that searches one column, or every column, of a grid's displayed text and scrolls
' to the first matching row. On load it fills the field list either from the property descriptions
' of ItemClassID or with fixed code and name fields. Grid and ItemClassID must be set before the
' form loads. CurRow carries across clicks, so pressing Find again continues below the last hit. A
' whole-text match is delegated to Grid.FindRow; otherwise the local FindRow does a wildcard match
' that wraps to the top of the grid.
Imports Easy.Win.EasyGrid
Imports Easy.Win.FC

Friend Class frmPointFind
    Friend ItemClassID As String
    Friend Grid As Easy.Win.EasyGrid
    ''' <summary>
    ''' Row where the next search starts. It is set from Grid.Row on load and moved to the row after
    ''' each hit.
    ''' </summary>
    Private CurRow As Integer

    ''' <summary>
    ''' Matches the displayed text of column Col with Like, first from rowStart to the last row,
    ''' then from row 0. It returns the first matching row index, or -1. For example, "ab" becomes
    ''' "*ab*" and matches "xabc", while "a*" is kept as typed and only matches text starting with
    ''' "a".
    ''' </summary>
    Private Function FindRow(ByVal SearchKey As String, ByVal rowStart As Integer, ByVal Col As Integer, _
            ByVal caseSensitive As Boolean) As Integer
        '先检查字符串中是否含有通配符，如果没有，则自动在开头和结尾加上*
        If InStr(1, SearchKey, "?") + InStr(1, SearchKey, "*") = 0 Then
            ' Without a wildcard the search is a substring match: "abc" becomes "*abc*". [ and #
            ' are taken literally.
            SearchKey = "*" & Replace(Replace(SearchKey, "[", "[[]"), "#", "[#]") & "*"
        End If
        ' Lowercasing both the pattern and each cell makes the Like comparison ignore case.
        If Not caseSensitive Then SearchKey = LCase(SearchKey)

        '先比较开始行到最后一行
        With Grid
            ' If rowStart is past the last row, for example after a hit on the last row, this loop
            ' does not run and the wrap-around loop does all the work.
            For i As Integer = rowStart To .Rows.Count - 1
                Dim sLine As String
                If caseSensitive Then
                    sLine = .ItemDisplay(i, Col)
                Else
                    sLine = LCase(.ItemDisplay(i, Col))
                End If
                If sLine Like SearchKey Then Return i
            Next i

            '如果未找到，则从第一行开始查找
            For i As Integer = 0 To .Rows.Count - 1
                Dim sLine As String
                If caseSensitive Then
                    sLine = .ItemDisplay(i, Col)
                Else
                    sLine = LCase(.ItemDisplay(i, Col))
                End If
                If sLine Like SearchKey Then Return i
            Next i
        End With

        '还是没找到，返回-1
        Return -1
    End Function

    Private Sub btnFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFind.Click
        Dim i As Integer
        ' An empty value is the "any" entry added on load. Columns are tried left to right and the
        ' first column with a hit wins, so a later row in an earlier column beats an earlier row
        ' in a later column.
        If cmbField.SelectedValue = "" Then   '搜索所有列
            For c As Integer = 0 To Grid.Cols.Count - 1
                ' Columns with Visible2 off are never searched. Columns with only Visible off are
                ' searched when chkFindHidden is checked.
                If Not Grid.Cols(c).Visible2 Then Continue For

                If Grid.Cols(c).Visible Or chkFindHidden.Checked Then
                    If chkFullMatch.Checked Then
                        i = Grid.FindRow(txtValue.Text, CurRow, c, chkCaseSensitive.Checked, chkFullMatch.Checked, True)
                    Else
                        i = FindRow(txtValue.Text, CurRow, c, chkCaseSensitive.Checked)
                    End If
                    If i >= 0 Then Exit For
                End If
            Next
        Else
            If chkFullMatch.Checked Then
                ' Grid.FindRow takes the column by its key, while the local FindRow needs its
                ' index from Cols.IndexOf.
                i = Grid.FindRow(txtValue.Text, CurRow, _
                        cmbField.SelectedValue, chkCaseSensitive.Checked, chkFullMatch.Checked)
            Else
                i = FindRow(txtValue.Text, CurRow, _
                        Grid.Cols.IndexOf(cmbField.SelectedValue, True), chkCaseSensitive.Checked)
            End If
        End If

        ' When nothing matches, CurRow is left unchanged, so the next search starts from the same
        ' place.
        If i >= 0 Then
            Grid.ScrollToRow(i)
            CurRow = i + 1
        Else
            MsgBox(EasyUser.GetLanguageText("Basic.frmPointFind.Prompt1", "没有找到匹配的信息行！"), MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
        End If

    End Sub

    Private Sub frmPointFind_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)

        EasyUser.SetFormLanguage("Basic.frmPointFind", Me)

        ' The search starts at the current row, so the first Find can match the row already
        ' selected.
        CurRow = Grid.Row

        cmbField.AddItem(EasyUser.GetLanguageText("Basic.frmPointFind.String1", "任意"), "")

        ' Property names come from t_ItemPropDesc in FIndex order, leaving out image and document
        ' types. Quotes are doubled inside the SQL literals.
        If ItemClassID <> "" Then
            Dim sql As String
            If EasyUser.IsDefaultLanguage Then
                sql = "Select FName,FSQLColumnName,FSrcTable,FSrcField,FDisplayField,FProtect,FViewableUsers,FExpress" & _
                    " from t_ItemPropDesc Where FItemClassID='" & Replace(ItemClassID, "'", "''") & _
                    "' and FDataType<>'图像' and FDataType<>'文档'" & _
                    " Order by FIndex"
            Else
                ' In a non-default language, the caption is looked up in t_LanguageData under the
                ' key "<UpdateTableName>.<column>", falling back to FName.
                sql = "Select IsNull(l.FText,a.FName) as FName,FSQLColumnName,FSrcTable,FSrcField,FDisplayField," & _
                    "FProtect,FViewableUsers,FExpress" & _
                    " from t_ItemPropDesc a left outer join " & _
                    "t_LanguageData l on l.FKey='" & Replace(Grid.UpdateTableName, "'", "''") & ".'" & _
                    "+a.FSQLColumnName And l.FLanguageName='" & Replace(EasyUser.Language, "'", "''") & _
                    "' And l.FClass=1 Where a.FItemClassID='" & Replace(ItemClassID, "'", "''") & _
                    "' and a.FDataType<>'图像' and a.FDataType<>'文档'" & _
                    " Order by a.FIndex"
            End If
            Dim dt As DataTable = CnnMain.GetDataTable(sql)
            Dim p As Integer
            For i As Integer = 0 To dt.Rows.Count - 1
                '检查权限
                If CBool(dt.Rows(i).Item("FProtect")) Then
                    With EasyUser
                        If Not .CheckEnabled(dt.Rows(i).Item("FViewableUsers"), 0) Then
                            Continue For
                        End If
                    End With
                End If
                p = InStr(LCase(dt.Rows(i).Item("FExpress")), "sql:")
                If p = 0 Then
                    ' Plain columns, and references whose source field is fname, keep their column
                    ' name. Other references use column_displayfield, for example FUnit with
                    ' FDisplayField FName gives "FUnit_FName".
                    If Trim(EasyFC.IsNull(dt.Rows(i).Item("FSrcTable"), "", "", False)) = "" OrElse LCase(Trim(dt.Rows(i).Item("FSrcField"))) = "fname" Then
                        cmbField.AddItem(dt.Rows(i).Item("FName"), dt.Rows(i).Item("FSQLColumnName"))
                    Else
                        cmbField.AddItem(dt.Rows(i).Item("FName"), _
                                Trim(dt.Rows(i).Item("FSQLColumnName")) & "_" & Trim(dt.Rows(i).Item("FDisplayField")))
                    End If
                Else
                    cmbField.AddItem(dt.Rows(i).Item("FName"), dt.Rows(i).Item("FSQLColumnName"))
                End If
            Next
        Else
            ' Without an item class, only the code and name columns are offered.
            cmbField.AddItem(EasyUser.GetLanguageText("Basic.frmBasicItemPublicSel.Grid.FCode", "代码"), "FCode")
            cmbField.AddItem(EasyUser.GetLanguageText("Basic.frmBasicItemPublicSel.Grid.FName", "名称"), "FName")
        End If

        cmbField.SelectedIndex = 0
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub cmbField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbField.SelectedIndexChanged
        ' The hidden-column option only applies when all columns are searched.
        chkFindHidden.Enabled = (cmbField.SelectedValue = "")
    End Sub
End Class
