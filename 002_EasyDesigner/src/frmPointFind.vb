' Gives a grid a find dialog that searches the visible columns for a typed value, either by a
' wildcard pattern or as a full match through the grid's own FindRow. CurRow is shared state: Load
' seeds it from the grid's current row, and each hit moves it one past the found row so the next
' click continues from there.
Imports Easy.ModMain

Friend Class frmPointFind
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Must be assigned before the form loads, since Load reads Grid.Row.
    ''' </summary>
    Friend Grid As Easy.Win.EasyGrid
    Private CurRow As Integer

    ''' <summary>
    ''' Scans rows rowStart to the last, then every row from 0, so a match before rowStart is still
    ''' found. Returns -1 only when no row in the column matches.
    ''' </summary>
    Private Function FindRow(ByVal SearchKey As String, ByVal rowStart As Integer, ByVal Col As Integer, ByVal caseSensitive As Boolean) As Integer

        Dim row As Integer
        Dim i1, i2, i3 As Integer

        Dim Temp1, Temp2 As String


        With Grid
            i1 = InStr(1, SearchKey, "?")
            i2 = InStr(1, SearchKey, "*")
            i3 = i1 + i2

            ' With no ? or * the key matches anywhere in the cell: "abc" becomes "*abc*", and [ and
            ' # are taken literally.
            If i3 = 0 Then
                ' For "a#1" the pattern becomes "*a[#]1*", so # no longer matches any digit.
                SearchKey = "*" & Replace(Replace(SearchKey, "[", "[[]"), "#", "[#]") & "*"
            End If

            For row = rowStart To Grid.Rows.Count - 1
                ' Without case sensitivity both the cell text and the pattern are lowercased, so
                ' "ABC" matches "*abc*".
                If caseSensitive Then
                    Temp1 = .ItemDisplay(row, Col)
                Else
                    Temp1 = LCase(.ItemDisplay(row, Col))
                End If

                If Temp1 Like If(caseSensitive, SearchKey, LCase(SearchKey)) Then
                    Return row
                End If
            Next row

            For row = 0 To Grid.Rows.Count - 1
                If caseSensitive Then
                    Temp2 = .ItemDisplay(row, Col)
                Else
                    Temp2 = LCase(.ItemDisplay(row, Col))
                End If

                If Temp2 Like If(caseSensitive, SearchKey, LCase(SearchKey)) Then
                    Return row
                End If
            Next row

        End With

        Return -1

    End Function

    Private Sub frmPointFind_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        EasyUser.SetFormLanguage("Basic.frmPointFind", Me)

        CurRow = Grid.Row
    End Sub

    Private Sub btnFind_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFind.Click
        Dim Col, found As Integer

        With Grid
            ' Columns are tried in order, and the first column with any hit wins, even if a later
            ' column matches a row nearer CurRow.
            For Col = 0 To .Cols.Count - 1
                If .Cols(Col).Visible Then
                    If chkFullMatch.Checked Then
                        found = .FindRow(txtValue.Text, CurRow, Col, chkCaseSensitive.Checked, chkFullMatch.Checked, True)
                    Else
                        found = FindRow(txtValue.Text, CurRow, Col, chkCaseSensitive.Checked)
                    End If
                    If found >= 0 Then
                        Exit For
                    End If
                End If
            Next Col
        End With

        If found >= 0 Then
            Grid.ScrollToRow(found)

            ' If the hit is the last row, CurRow equals Rows.Count, the first scan is empty, and
            ' the search wraps to row 0.
            CurRow = found + 1
        Else
            MsgBox(EasyUser.GetLanguageText("Basic.frmPointFind.Prompt1", "没有找到匹配的信息行！"), vbInformation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
