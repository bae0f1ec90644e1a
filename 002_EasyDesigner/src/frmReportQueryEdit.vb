''' <summary>
''' Dialog that creates or edits one row of t_r_sql_query, which holds either a query (QueryType 1)
''' or a filter condition (any other type). The caller sets ParentID, QueryID, QueryType, AddOrEdit
''' and, optionally, frmDesigner before showing it. Load fills the parent picker and, when editing,
''' the text boxes. OK validates the code and name, then either inserts the row and opens a new
''' designer, or updates it inside a transaction. On edit, a renamed code is carried into the
''' dependent tables, the open designer's grids and its lock, and the other selected rows of the
''' main tree grid are moved to the chosen parent.
''' </summary>
Public Class frmReportQueryEdit
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Parent group preselected in the picker; read only when adding.
    ''' </summary>
    Friend ParentID As Integer
    ''' <summary>
    ''' Code of the row being edited: it is the update's key and is excluded from the uniqueness
    ''' check; not read when adding.
    ''' </summary>
    Friend QueryID As String
    ''' <summary>
    ''' 1 selects query tables, titles and the query designer; any other value selects the filter
    ''' designer and the "Where" groups.
    ''' </summary>
    Friend QueryType As Integer
    Friend AddOrEdit As Easy.Win.EasyUser.DBKeyAddOrEdit
    ''' <summary>
    ''' Optional open designer window, typed Object so its members are late-bound; when Nothing, the
    ''' designer refresh after an edit is skipped.
    ''' </summary>
    Friend frmDesigner As Object
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Each failed check focuses the offending box and exits, leaving DialogResult unset.
        If Trim(txtQueryID.Text) = "" Then
            MsgBox("代码不能空！", MsgBoxStyle.Information, "提示")
            txtQueryID.Focus()
            Exit Sub
        End If
        ' The space test runs on the trimmed text, so " abc " passes as abc but "a b" is rejected;
        ' quotes are rejected anywhere.
        If InStr(txtQueryID.Text, "'") > 0 Or _
            InStr(txtQueryID.Text, """") Or _
            InStr(Trim(txtQueryID.Text), " ") > 0 Then
            MsgBox("代码中不能有空格、引号之类字符！", MsgBoxStyle.Exclamation, "提示")
            txtQueryID.Focus()
            Exit Sub
        End If
        If Trim(txtQueryName.Text) = "" Then
            MsgBox("名称不能空！", MsgBoxStyle.Information, "提示")
            txtQueryName.Focus()
            Exit Sub
        End If
        ' Uniqueness is scoped to the same FQueryType, so a query and a filter may share a code.
        If AddOrEdit = Easy.Win.EasyUser.DBKeyAddOrEdit.Add Then
            If (Not EasyUser.IsUnique(Cnn, "t_r_sql_query", "FQueryID", Trim(txtQueryID.Text), , , _
                                "FQueryType=" & QueryType, "代码已经存在，请改用其他代码！")) Then
                txtQueryID.Focus()
                Return
            End If
            Dim SQL As String
            ' FIndex puts the new row last among its siblings: siblings with FIndex 1, 2 and 5
            ' give 6, and an empty parent gives IsNull's 0 plus 1, so 1.
            SQL = "Insert into t_r_sql_query(FParentID,FQueryID,FQueryName,FComment,FQueryType,FIndex)" & _
                    "values(" & txtParentCode.Value & ",'" & Easy.Win.EasyFC.SQLEncode(Trim(txtQueryID.Text)) & "','" & Easy.Win.EasyFC.SQLEncode(Trim(txtQueryName.Text)) & "','" & _
                        Easy.Win.EasyFC.SQLEncode(Trim(txtComment.Text)) & "'," & _
                            QueryType & "," & _
                        Cnn.GetSingleValue("Select IsNull(Max(FIndex),0)+1 from t_r_sql_query Where FParentID=" & txtParentCode.Value) & ")"
            Cnn.Execute(SQL)

            Dim frmPopup As Object
            ' The new row opens straight in its designer, chosen by type; the dialog closes before
            ' the designer is shown.
            If QueryType = 1 Then
                frmPopup = New frmReportQuery
            Else
                frmPopup = New frmReportQueryFilter
            End If
            Me.Close()
            frmPopup.QueryID = Trim(txtQueryID.Text)
            frmPopup.MdiParent = MainWin
            frmPopup.Show()
        Else
            ' Passing QueryID lets the row keep its own code without failing the uniqueness check.
            If (Not EasyUser.IsUnique(Cnn, "t_r_sql_query", "FQueryID", Trim(txtQueryID.Text), , QueryID, _
                                "FQueryType=" & QueryType, "代码已经存在，请改用其他代码！")) Then
                txtQueryID.Focus()
                Return
            End If
            ' The main row and all key renames commit or roll back together, so dependent tables
            ' cannot end up pointing at an old code.
            Cnn.BeginTrans()
            Try
                Dim SQL As String
                SQL = "Update t_r_sql_query set FParentID=" & txtParentCode.Value & ",FQueryID='" & Easy.Win.EasyFC.SQLEncode(Trim(txtQueryID.Text)) & "',FQueryName='" & _
                        Easy.Win.EasyFC.SQLEncode(Trim(txtQueryName.Text)) & "',FComment='" & _
                        Easy.Win.EasyFC.SQLEncode(Trim(txtComment.Text)) & "',FModiDate=getdate() Where FQueryID='" & Easy.Win.EasyFC.SQLEncode(QueryID) & "' And FQueryType=" & QueryType
                Cnn.Execute(SQL)
                ' Codes are compared without case, so changing only case (ABC to abc) rewrites the
                ' main row but skips every rename below.
                If LCase(Trim(txtQueryID.Text)) <> LCase(Trim(QueryID)) Then
                    Cnn.Execute("Update t_r_sql_query_table set FQueryID='" & Easy.Win.EasyFC.SQLEncode(Trim(txtQueryID.Text)) & "' Where FQueryID='" & Easy.Win.EasyFC.SQLEncode(QueryID) & "' And FQueryType=" & QueryType)
                    Cnn.Execute("Update t_r_sql_query_relation set FQueryID='" & Easy.Win.EasyFC.SQLEncode(Trim(txtQueryID.Text)) & "' Where FQueryID='" & Easy.Win.EasyFC.SQLEncode(QueryID) & "' And FQueryType=" & QueryType)
                    Cnn.Execute("Update t_r_sql_query_field set FQueryID='" & Easy.Win.EasyFC.SQLEncode(Trim(txtQueryID.Text)) & "' Where FQueryID='" & Easy.Win.EasyFC.SQLEncode(QueryID) & "' And FQueryType=" & QueryType)

                    ' Commands, parameter fields and grid styles belong to queries (type 1) only,
                    ' and their tables do not hold the query type.
                    If QueryType = 1 Then
                        Cnn.Execute("Update t_query_command set FQueryID='" & Easy.Win.EasyFC.SQLEncode(Trim(txtQueryID.Text)) & "' Where FFormClass=1 And FQueryID='" & Easy.Win.EasyFC.SQLEncode(QueryID) & "'")
                        ' Parameter fields are matched on FQueryType=11.
                        Cnn.Execute("Update t_r_sql_para_field set FQueryID='" & Easy.Win.EasyFC.SQLEncode(Trim(txtQueryID.Text)) & "' Where FQueryID='" & Easy.Win.EasyFC.SQLEncode(QueryID) & "' And FQueryType=11")

                        ' Grid style keys are "MiriBex-1-" plus the code. For example, code abc
                        ' gives "MiriBex-1-abc".
                        Cnn.Execute("Update t_gridstyleproj set FGridID='MiriBex-1-" & Easy.Win.EasyFC.SQLEncode(Trim(txtQueryID.Text)) & "' Where FGridID='MiriBex-1-" & Easy.Win.EasyFC.SQLEncode(QueryID) & "'")
                        Cnn.Execute("Update t_gridstyleproj_col set FGridID='MiriBex-1-" & Easy.Win.EasyFC.SQLEncode(Trim(txtQueryID.Text)) & "' Where FGridID='MiriBex-1-" & Easy.Win.EasyFC.SQLEncode(QueryID) & "'")
                    End If
                    ' Filter keys are "w-", the type, "-", then the code, so type 2 code abc gives
                    ' "w-2-abc"; unlike the block above, this runs for both types.
                    Cnn.Execute("Update t_filterproj set FFilterID='w-" & QueryType & "-" & Easy.Win.EasyFC.SQLEncode(Trim(txtQueryID.Text)) & "' Where FFilterID='w-" & QueryType & "-" & Easy.Win.EasyFC.SQLEncode(QueryID) & "'")
                    Cnn.Execute("Update t_filterprojDetail set FFilterID='w-" & QueryType & "-" & Easy.Win.EasyFC.SQLEncode(Trim(txtQueryID.Text)) & "' Where FFilterID='w-" & QueryType & "-" & Easy.Win.EasyFC.SQLEncode(QueryID) & "'")
                    Cnn.Execute("Update t_filterprojSortFields set FFilterID='w-" & QueryType & "-" & Easy.Win.EasyFC.SQLEncode(Trim(txtQueryID.Text)) & "' Where FFilterID='w-" & QueryType & "-" & Easy.Win.EasyFC.SQLEncode(QueryID) & "'")
                End If
                Cnn.CommitTrans()
            Catch err As Exception
                ' The error exits with the dialog still open, so the designer, its lock and the
                ' tree grid are left untouched.
                Cnn.RollbackTrans()
                MsgBox("更新出错，错误信息：" & err.Message, MsgBoxStyle.Exclamation)
                Exit Sub
            End Try

            If Not frmDesigner Is Nothing Then
                frmDesigner.QueryID = Trim(txtQueryID.Text)
                frmDesigner.QueryName = Trim(txtQueryName.Text)
                If QueryType = 1 Then
                    ' A trailing "*" is kept in the title when the designer reports unsaved edits.
                    frmDesigner.Text = "查询-" & Trim(txtQueryID.Text) & "-" & Trim(txtQueryName.Text) & IIf(frmDesigner.Edited, "*", "")
                    If LCase(Trim(txtQueryID.Text)) <> LCase(Trim(QueryID)) Then
                        ' Lock keys are the type, "-", then the code (type 1 code abc gives
                        ' "1-abc"); the old key is released before the new one is taken.
                        EasyUser.UnLockData("t_r_sql_query", QueryType & "-" & QueryID)
                        EasyUser.LockData("t_r_sql_query", QueryType & "-" & Trim(txtQueryID.Text))
                        With CType(frmDesigner, Easy.Designer.frmReportQuery)
                            With .GridTable
                                ' The new default makes rows added later carry the new code.
                                .Cols("FQueryID").DefaultValue = Trim(txtQueryID.Text)
                                For I As Integer = 0 To .Rows.Count - 1
                                    ' Row and cell state are saved before the assignment and
                                    ' restored after it, so rewriting the key does not change
                                    ' either state in the grid.
                                    Dim eState = .ItemState(I, "FQueryID")
                                    Dim rState = .ItemState(I)
                                    .Item(I, "FQueryID") = Trim(txtQueryID.Text)
                                    .ItemState(I, "FQueryID") = eState
                                    .ItemState(I) = rState
                                Next
                            End With
                            With .GridRelation
                                .Cols("FQueryID").DefaultValue = Trim(txtQueryID.Text)
                                For I As Integer = 0 To .Rows.Count - 1
                                    Dim eState = .ItemState(I, "FQueryID")
                                    Dim rState = .ItemState(I)
                                    .Item(I, "FQueryID") = Trim(txtQueryID.Text)
                                    .ItemState(I, "FQueryID") = eState
                                    .ItemState(I) = rState
                                Next
                            End With
                            With .GridField
                                .Cols("FQueryID").DefaultValue = Trim(txtQueryID.Text)
                                For I As Integer = 0 To .Rows.Count - 1
                                    Dim eState = .ItemState(I, "FQueryID")
                                    Dim rState = .ItemState(I)
                                    .Item(I, "FQueryID") = Trim(txtQueryID.Text)
                                    .ItemState(I, "FQueryID") = eState
                                    .ItemState(I) = rState
                                Next
                            End With
                            With .GridParas
                                .Cols("FQueryID").DefaultValue = Trim(txtQueryID.Text)
                                For I As Integer = 0 To .Rows.Count - 1
                                    Dim eState = .ItemState(I, "FQueryID")
                                    Dim rState = .ItemState(I)
                                    .Item(I, "FQueryID") = Trim(txtQueryID.Text)
                                    .ItemState(I, "FQueryID") = eState
                                    .ItemState(I) = rState
                                Next
                            End With
                            ' The command manager is a separate window that may not be open; when
                            ' it is, its grid gets the same rewrite.
                            If Not .frmCommandMgr Is Nothing Then
                                With .frmCommandMgr.Grid
                                    .Cols("FQueryID").DefaultValue = Trim(txtQueryID.Text)
                                    For I As Integer = 0 To .Rows.Count - 1
                                        Dim eState = .ItemState(I, "FQueryID")
                                        Dim rState = .ItemState(I)
                                        .Item(I, "FQueryID") = Trim(txtQueryID.Text)
                                        .ItemState(I, "FQueryID") = eState
                                        .ItemState(I) = rState
                                    Next
                                End With
                            End If
                        End With
                    End If
                Else
                    frmDesigner.Text = "查询条件-" & Trim(txtQueryID.Text) & "-" & Trim(txtQueryName.Text) & IIf(frmDesigner.Edited, "*", "")
                    If LCase(Trim(txtQueryID.Text)) <> LCase(Trim(QueryID)) Then
                        EasyUser.UnLockData("t_r_sql_query", QueryType & "-" & QueryID)
                        EasyUser.LockData("t_r_sql_query", QueryType & "-" & Trim(txtQueryID.Text))

                        ' Filter designers hold only a field grid, so only that grid is rewritten.
                        With CType(frmDesigner, Easy.Designer.frmReportQueryFilter).GridField
                            .Cols("FQueryID").DefaultValue = Trim(txtQueryID.Text)
                            For I As Integer = 0 To .Rows.Count - 1
                                Dim eState = .ItemState(I, "FQueryID")
                                Dim rState = .ItemState(I)
                                .Item(I, "FQueryID") = Trim(txtQueryID.Text)
                                .ItemState(I, "FQueryID") = eState
                                .ItemState(I) = rState
                            Next
                        End With
                    End If
                End If
            End If

            Me.Close()

            ' Runs after Close and outside the transaction: each selected row other than the
            ' current row moves to the chosen parent, e.g. with rows 0, 2 and 3 selected and row 2
            ' current, rows 0 and 3 are updated.
            For I As Integer = 0 To MainWin.frmRoot.Grid.Rows.Count - 1
                If MainWin.frmRoot.Grid.Rows(I).Selected Then
                    If I <> MainWin.frmRoot.Grid.Row Then
                        Cnn.Execute("Update t_r_sql_query set FParentID=" & txtParentCode.Value & " Where FQueryID='" & Easy.Win.EasyFC.SQLEncode(Convert.ToString(MainWin.frmRoot.Grid.Item(I, "FQueryID"))) & "' And FQueryType=" & QueryType)
                    End If
                End If
            Next
            ' Reloads the tree so the new parents and names show.
            MainWin.frmRoot.Grid.RefreshData()
        End If

        ' Reached only on success; each validation or update failure exits earlier.
        Me.DialogResult = DialogResult.OK
    End Sub
    Private Sub frmReportQueryEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtParentCode.Connection = Cnn
        ' The picker lists groups whose FClass is "Query" for type 1 and "Where" otherwise,
        ' ordered by FCode.
        txtParentCode.SourceString = "Select * from t_menu_tvw_group Where FClass='" & IIf(QueryType = 1, "Query", "Where") & "' Order by FCode"
        If AddOrEdit = Easy.Win.EasyUser.DBKeyAddOrEdit.Add Then
            txtParentCode.Value = ParentID
            If QueryType = 1 Then
                Me.Text = "新建查询"
            Else
                Me.Text = "新建查询条件"
            End If
        Else
            If QueryType = 1 Then
                Me.Text = "修改查询描述"
            Else
                Me.Text = "修改查询条件描述"
            End If
            Dim dr As System.Data.DataRow
            ' IsNull turns a missing parent into 0; if no row matches, the boxes stay empty.
            dr = Cnn.GetSingleRow("Select IsNull(FParentID,0) as FParentID,FQueryID,FQueryName,FComment from t_r_sql_query Where FQueryID='" & Easy.Win.EasyFC.SQLEncode(QueryID) & "' And FQueryType=" & QueryType)
            If Not dr Is Nothing Then
                txtParentCode.Value = dr("FParentID")
                txtQueryID.Text = dr("FQueryID")
                txtQueryName.Text = dr("FQueryName")
                ' A null comment becomes an empty string so the text box can take it.
                txtComment.Text = Easy.Win.EasyFC.IsNull(dr("FComment"), "", "")
            End If
        End If
    End Sub
End Class
