' Edits one record of a basic item table: it checks fields marked unique against the table, moves
' between records, and handles the new, copy-new and closing actions. Property grids are found as
' EasyGrid objects stored in each tab page's Tag. Unique and the closing handler walk the grids on
' every tab, while the new commands finish editing only on the selected tab. cmdAdd repeats
' whichever of new or copy-new was last used, which it remembers in its UserData. Moving between
' records either queries FID order in SQLTableName or steps through the rows of RecLocateGrid when
' that grid is set.
Imports Easy.Win.MiriBex
Imports Easy.Win.EasyReport
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyPrint
Imports C1.Win.C1Command
Imports Easy.Win.EasyUser
Imports Easy.Win.FC

Partial Public Class BasicItemEditorForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns a single quote for text, date and memo types and an empty string for the numeric and
    ''' logical types; any other type string reaches End Function and yields Nothing.
    ''' </summary>
    Private Function GetDataMark(ByVal DataType As String) As String
        Select Case DataType
            Case "整数", "实数", "货币", "逻辑"
                Return ""
            Case "文本", "日期", "备注"
                Return "'" '字符类型标记
        End Select
    End Function

    ''' <summary>
    ''' Builds one WHERE clause from every grid row flagged Unique and counts the matching rows in
    ''' SQLTableName. Rows with a blank SrcTable compare their Value cell, and their conditions
    ''' collect in strSource. The other rows compare their SrcField cell, and their conditions
    ''' collect in strSQL. Returns True when no condition was built or no other row matches. On a
    ''' match it rolls back any open transaction on CnnMain, shows a message and returns False.
    ''' </summary>
    Private Function Unique() As Boolean
        Dim MyGrid As EasyGrid
        Dim i, j As Integer
        Dim ColumnName As String
        Dim strSource, strSQL As String

        For i = 0 To PropPage.TabPages.Count - 1
            If TypeOf PropPage.TabPages.Item(i).Tag Is EasyGrid Then
                MyGrid = PropPage.TabPages.Item(i).Tag
                For j = 0 To MyGrid.Rows.Count - 1
                    ColumnName = Strings.LCase(Strings.Trim(MyGrid.Item(j, "SQLColumnName")))

                    ' The check is made after trimming and lowercasing, so " FCode " is also
                    ' skipped.
                    If ColumnName <> "fid" And ColumnName <> "fdisabled" And ColumnName <> "fcode" Then
                        If MyGrid.Item(j, "Unique") = 1 Then
                            If Strings.Trim(MyGrid.Item(j, "SrcTable")) = "" Then
                                If strSource <> "" Then strSource = strSource & " And "

                                Select Case MyGrid.Item(j, "DataType")
                                    Case "整数", "实数", "货币"
                                        ' Val keeps only the leading number, so a Value of "12abc"
                                        ' gives isnull(FQty,0)=12. A NULL in the column then
                                        ' matches 0.
                                        strSource = strSource & "isnull(" & MyGrid.Item(j, "SQLColumnName") & ",0)=" & Val(MyGrid.Item(j, "Value"))
                                    Case "文本", "备注"
                                        ' The trimmed text is passed through SQLEncode before
                                        ' quoting, and NULL columns compare as an empty string.
                                        strSource = strSource & "isnull(" & MyGrid.Item(j, "SQLColumnName") & ",'')='" & EasyFC.SQLEncode(Strings.Trim(MyGrid.Item(j, "Value"))) & "'"
                                    Case "逻辑"
                                        strSource = strSource & "isnull(" & MyGrid.Item(j, "SQLColumnName") & ",0)=" & Val(MyGrid.Item(j, "Value"))
                                    Case "日期"
                                        If IsDate(Strings.Trim(MyGrid.Item(j, "Value"))) Then
                                            ' Dates are compared without isnull. A Value that is
                                            ' not a valid date, including a blank one, matches
                                            ' only rows where the column is NULL.
                                            strSource = strSource & MyGrid.Item(j, "SQLColumnName") & "='" & Strings.Format(CDate(MyGrid.Item(j, "Value")), "yyyy-MM-dd HH:mm:ss") & "'"
                                        Else
                                            strSource = strSource & MyGrid.Item(j, "SQLColumnName") & " Is Null"
                                        End If
                                End Select
                            Else
                                If strSQL <> "" Then strSQL = strSQL & " And "

                                Select Case MyGrid.Item(j, "DataType")
                                    Case "整数", "实数", "货币"
                                        ' Same per-type rules as above, but the compared value
                                        ' comes from the SrcField cell rather than Value.
                                        strSQL = strSQL & "isnull(" & MyGrid.Item(j, "SQLColumnName") & ",0)=" & Val(MyGrid.Item(j, "SrcField"))
                                    Case "文本", "备注"
                                        strSQL = strSQL & "isnull(" & MyGrid.Item(j, "SQLColumnName") & ",'')='" & EasyFC.SQLEncode(Strings.Trim(MyGrid.Item(j, "SrcField"))) & "'"
                                    Case "逻辑"
                                        strSQL = strSQL & "isnull(" & MyGrid.Item(j, "SQLColumnName") & ",0)=" & Val(MyGrid.Item(j, "SrcField"))
                                    Case "日期"
                                        If IsDate(Strings.Trim(MyGrid.Item(j, "SrcField"))) Then
                                            strSQL = strSQL & MyGrid.Item(j, "SQLColumnName") & "='" & Strings.Format(CDate(MyGrid.Item(j, "SrcField")), "yyyy-MM-dd HH:mm:ss") & "'"
                                        Else
                                            strSQL = strSQL & MyGrid.Item(j, "SQLColumnName") & " Is Null"
                                        End If
                                End Select

                            End If
                        End If
                    End If
                Next
            End If
        Next

        ' Source-table conditions are appended after the plain ones, so the final clause reads
        ' plain conditions And source conditions.
        If strSQL <> "" Then strSource = strSource & IIf(strSource <> "", " And ", "") & strSQL

        Unique = True
        ' No unique column produced a condition, so no query is run and the result stays True.
        If strSource = "" Then Exit Function

        If EditMode = OperateModeEnum.Add Then
            strSource = "select Count(*) As Exist from " & SQLTableName & " Where " & strSource
        Else
            ' When editing, the record's own FID is excluded; otherwise saving an unchanged record
            ' would count itself as a duplicate.
            strSource = "select Count(*) As Exist from " & SQLTableName & " Where " & strSource & " And FID<> " & ItemID
        End If

        If CnnMain.GetSingleValue(strSource) > 0 Then
            ' Unique can be called with a transaction already open, so it is rolled back before
            ' the failure is reported.
            If CnnMain.TransBegined Then CnnMain.RollbackTrans()
            Unique = False
            MsgBox(EasyUser.GetLanguageText("Basic.BasicItemEditorForm.Prompt9", "存在数据相同的记录，请检查！"), MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
        End If
    End Function

    ''' <summary>
    ''' Commits pending cell edits in every grid first, so that cmdSave.Enabled reflects them. The
    ''' close is cancelled when AskSaveData returns False.
    ''' </summary>
    Private Sub BasicItemEditorForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim i As Integer

        For i = 0 To PropPage.TabPages.Count - 1
            If TypeOf PropPage.TabPages.Item(i).Tag Is EasyGrid Then CType(PropPage.TabPages.Item(i).Tag, EasyGrid).FinishEditing()
        Next

        If cmdSave.Enabled Then e.Cancel = Not AskSaveData()
    End Sub

    ''' <summary>
    ''' Returns the FID of the record in the given direction, or 0 when none is found. Without
    ''' RecLocateGrid it queries the minimum or maximum FID in the table. With the grid it moves
    ''' _NewRow and reads FID from that row.
    ''' </summary>
    Private Function GetItemID(ByVal Direction As String) As Integer
        Dim strSQL, strSource As String

        If RecLocateGrid Is Nothing Then
            strSource = ""
            Select Case Direction
                Case "Top"
                    ' strSource is always empty here, so the query has no filter and the later IIf
                    ' always chooses " Where ".
                    GetItemID = IsNull(CnnMain.GetSingleValue("Select Min(FID) as FID From " & SQLTableName & strSource), 0, "", False)
                    If GetItemID = 0 Then MsgBox(EasyUser.GetLanguageText("Basic.BasicItemEditorForm.strAtTop", "已到第一条记录！"), MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                Case "Prior"
                    ' With ItemID 15 this becomes "Select Max(FID) as FID From <table> Where
                    ' FID<15". A result of 0 is treated as being at the first record.
                    strSQL = "Select Max(FID) as FID From " & SQLTableName & strSource & IIf(strSource <> "", " And ", " Where ") & "FID<" & ItemID
                    GetItemID = IsNull(CnnMain.GetSingleValue(strSQL), 0, "", False)
                    If GetItemID = 0 Then MsgBox(EasyUser.GetLanguageText("Basic.BasicItemEditorForm.strAtTop", "已到第一条记录！"), MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                Case "Next"
                    strSQL = "Select Min(FID) as FID From " & SQLTableName & strSource & IIf(strSource <> "", " And ", " Where ") & "FID>" & ItemID
                    GetItemID = IsNull(CnnMain.GetSingleValue(strSQL), 0, "", False)
                    If GetItemID = 0 Then MsgBox(EasyUser.GetLanguageText("Basic.BasicItemEditorForm.strAtEnd", "已到最后一条记录！"), MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                Case "End"
                    GetItemID = IsNull(CnnMain.GetSingleValue("Select Max(FID) as FID From " & SQLTableName & strSource), 0, "", False)
                    If GetItemID = 0 Then MsgBox(EasyUser.GetLanguageText("Basic.BasicItemEditorForm.strAtEnd", "已到最后一条记录！"), MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            End Select

            GetItemID = IIf(IsDBNull(GetItemID), 0, GetItemID)
        Else
            Select Case Direction
                Case "Top"
                    _NewRow = 0
                Case "Prior"
                    ' At the first row it warns and exits, returning 0 and leaving _NewRow
                    ' unchanged.
                    If RecLocateGrid.Row <= 0 Then MsgBox(EasyUser.GetLanguageText("Basic.BasicItemEditorForm.strAtTop", "已到第一条记录！"), MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) : Exit Function
                    _NewRow = RecLocateGrid.Row - 1
                Case "Next"
                    ' At the last grid row it warns and exits, returning 0.
                    If RecLocateGrid.Row = (RecLocateGrid.Rows.Count - 1) Then MsgBox(EasyUser.GetLanguageText("Basic.BasicItemEditorForm.strAtEnd", "已到最后一条记录！"), MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) : Exit Function
                    _NewRow = RecLocateGrid.Row + 1
                Case "End"
                    _NewRow = RecLocateGrid.Rows.Count - 1
            End Select

            GetItemID = RecLocateGrid.Item(_NewRow, "FID")
        End If
    End Function

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAdd.Click
        ' UserData is set to "New" or "NewCopy" by the handlers below, so cmdAdd repeats the most
        ' recent add mode.
        If cmdAdd.UserData = "NewCopy" Then
            cmdNewCopy_Click(cmdNewCopy, Nothing)
        Else
            cmdNew_Click(cmdNew, Nothing)
        End If
    End Sub

    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdNew.Click
        ' Data can be changed only when the account connection is the same object as CnnMain;
        ' otherwise the user is warned and nothing happens.
        If CnnAccount IsNot CnnMain Then MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) : Exit Sub

        If Not EasyUser.CheckEnabledBasicClass(ItemClassID, Operate1Enum.Add, False, True, 0) Then Exit Sub
        If TypeOf PropPage.SelectedTab.Tag Is EasyGrid Then CType(PropPage.SelectedTab.Tag, EasyGrid).FinishEditing()
        ' Unsaved changes are offered for saving first; if AskSaveData returns False, no new
        ' record is started.
        If cmdSave.Enabled Then If Not AskSaveData() Then Exit Sub

        With cmdAdd
            .ImageIndex = 0
            .UserData = "New"
            .ToolTipText = EasyUser.GetLanguageText("Basic.BasicItemEditorForm.ToolBar.cmdNew.ToolTipText", "新增(Ctrl+A)")
        End With

        Me.Text = ClassName & "—" & EasyUser.GetLanguageText("Basic.BasicItemEditorForm.strAdd", "新增")

        ' The first AddNew argument is False here and True in the copy-new handler; that is the
        ' only difference between the two calls.
        AddNew(False, True)
    End Sub

    Private Sub cmdNewCopy_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdNewCopy.Click
        If CnnAccount IsNot CnnMain Then MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示")) : Exit Sub

        If Not EasyUser.CheckEnabledBasicClass(ItemClassID, Operate1Enum.Add, False, True, 0) Then Exit Sub
        If TypeOf PropPage.SelectedTab.Tag Is EasyGrid Then CType(PropPage.SelectedTab.Tag, EasyGrid).FinishEditing()
        If cmdSave.Enabled Then If Not AskSaveData() Then Exit Sub

        With cmdAdd
            .ImageIndex = 1
            .UserData = "NewCopy"
            .ToolTipText = EasyUser.GetLanguageText("Basic.BasicItemEditorForm.ToolBar.cmdNewCopy.ToolTipText", "复制新增(Ctrl+A)")
        End With

        Me.Text = ClassName & "—" & EasyUser.GetLanguageText("Basic.BasicItemEditorForm.strAdd", "新增")

        AddNew(True, True)
    End Sub

    ''' <summary>
    ''' Splits Expression into words at operators, quotes, commas, dots, spaces and brackets, and
    ''' returns True when a trimmed word equals Name, ignoring case. It returns False when no word
    ''' matches. Example: for "[Qty]*Price" the words are Qty and then Price, so a Name of "price"
    ''' returns True.
    ''' </summary>
    Private Function FieldInExpress(ByVal Expression As String, ByVal Name As String) As Boolean
        '取出Expression中的所有字段，并判断是否有Name字段
        Dim KeyWord As String
        Dim i, j, k As Integer

        For i = 1 To Strings.Len(Expression)
            ' Skips delimiters, including "[", to find the start of the next word. The i bound
            ' keeps the loop from running past the end of the string.
            Do While (InStr(1, "+&-*/()=<>^',."" [", Strings.Mid(Expression, i, 1), CompareMethod.Binary) And i <= Strings.Len(Expression))
                i = i + 1
            Loop
            k = i
            i = i + 1
            ' Scans to the next delimiter, where "]" replaces "[" so that a bracketed name ends at
            ' its closing bracket.
            Do While InStr(1, "+&-*/()=<>^',."" ]", Strings.Mid(Expression, i, 1), CompareMethod.Binary) = 0 And i <= Strings.Len(Expression)
                i = i + 1
            Loop
            j = i - 1
            ' The word runs from k to the character before the delimiter. The For loop's Next then
            ' steps i past that delimiter.
            KeyWord = Strings.Mid(Expression, k, j - k + 1)
            If Strings.LCase(Strings.Trim(KeyWord)) = Strings.LCase(Name) Then Return True
        Next
    End Function
End Class
