''' <summary>
''' Edits the description of a report (t_r_main): its group, code, name and comment. A new code is
''' carried to every definition table of the report and to an open designer (frmDesigner), whose
''' grids then keep their edit state. Opened from the root tree (kind "R").
''' </summary>
Public Class frmReportEdit
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Code of the report being edited. It must be set before the form loads. It is the key for
    ''' reading t_r_main, the old code in every update and the value passed with the new code to the
    ''' uniqueness check.
    ''' </summary>
    Friend ReportID As String
    ''' <summary>The open designer of the report (FrmReportStyle1/2/3), or Nothing.</summary>
    Friend frmDesigner As Object

    Friend WithEvents txtParentCode As Easy.Win.Input.EasyComboBox
    Friend WithEvents txtReportID As System.Windows.Forms.TextBox
    Friend WithEvents txtReportName As System.Windows.Forms.TextBox
    Friend WithEvents txtComment As System.Windows.Forms.TextBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    ''' <summary>Tables holding rows of a report, and the column holding its code.</summary>
    Private Shared ReadOnly KeyTables(,) As String = { _
        {"t_r_sql_query", "FQueryID"}, {"t_r_sql_query_table", "FQueryID"}, {"t_r_sql_query_relation", "FQueryID"}, _
        {"t_r_sql_query_field", "FQueryID"}, {"t_r_sql_para", "FQueryID"}, {"t_r_sql_para_field", "FQueryID"}, _
        {"t_r_relreports", "FReportID"}, {"t_r_command", "FReportID"}, {"t_r_sp_colset", "FReportID"}, _
        {"t_r_ud_grid_col", "FReportID"}, {"t_r_ud_grid_row", "FReportID"}, {"t_r_ud_grid_cell", "FReportID"}, _
        {"t_r_ud_grid_cellstyle", "FReportID"}}

    Public Sub New()
        Dim Top As Integer = 12
        ' The combo box gets its text and value fields before AddLine, and the field is then
        ' reassigned to whatever AddLine returns.
        Me.txtParentCode = New Easy.Win.Input.EasyComboBox
        Me.txtParentCode.TextField = "FName"
        Me.txtParentCode.ValueField = "FID"
        Me.txtParentCode = ModReportData.AddLine(Me, "所属组：", Me.txtParentCode, Top)
        Me.txtReportID = ModReportData.AddLine(Me, "代码：", New System.Windows.Forms.TextBox, Top)
        Me.txtReportName = ModReportData.AddLine(Me, "名称：", New System.Windows.Forms.TextBox, Top)
        Me.txtComment = ModReportData.AddLine(Me, "说明：", ModReportData.NewMemo(60), Top)
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        ModReportData.AddOkCancel(Me, Me.btnOk, Me.btnCancel, Top)
        Me.Text = "修改报表描述"
    End Sub

    Private Sub frmReportEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.txtParentCode.Connection = Cnn
        ' The group list holds only groups of class 'Report', ordered by their code.
        Me.txtParentCode.SourceString = "Select FID,FName from t_menu_tvw_group Where FClass='Report' Order by FCode"
        ' This query is built by concatenation, so the code goes through SQLEncode. A report
        ' without a group reads as parent 0.
        Dim Row As DataRow = Cnn.GetSingleRow("Select IsNull(FParentID,0) as FParentID,FReportID,FReportName,FComment from t_r_main Where FReportID='" & Easy.Win.EasyFC.SQLEncode(ReportID) & "'")
        ' When no row matches, the inputs stay blank and a later OK updates no row of t_r_main.
        If Row Is Nothing Then Exit Sub
        Me.txtParentCode.Value(True) = Row("FParentID")
        Me.txtReportID.Text = ModReportData.CellText(Row("FReportID"))
        Me.txtReportName.Text = ModReportData.CellText(Row("FReportName"))
        Me.txtComment.Text = ModReportData.CellText(Row("FComment"))
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim NewID As String = Trim(txtReportID.Text)
        ' The code is trimmed first, so outer spaces pass. An inner space or either quote fails,
        ' for example "R 01" or "R'01", and so does an empty code.
        If NewID = "" OrElse InStr(NewID, "'") > 0 OrElse InStr(NewID, """") > 0 OrElse InStr(NewID, " ") > 0 Then
            MsgBox("代码不能为空，也不能带空格、引号之类字符！", MsgBoxStyle.Exclamation, "提示")
            txtReportID.Focus()
            Exit Sub
        End If
        If Trim(txtReportName.Text) = "" Then
            MsgBox("名称不能空！", MsgBoxStyle.Information, "提示")
            txtReportName.Focus()
            Exit Sub
        End If
        ' The current ReportID is passed along with the new code. A False result has already shown
        ' the given message, so only the focus is moved here.
        If Not EasyUser.IsUnique(Cnn, "t_r_main", "FReportID", NewID, , ReportID, , "代码已经存在，请改用其他代码！") Then
            txtReportID.Focus()
            Exit Sub
        End If
        ' The comparison ignores case: changing "r01" to "R01" is not a rename, so only t_r_main
        ' gets the new spelling and the other tables keep the old one.
        Dim Renamed As Boolean = LCase(NewID) <> LCase(ReportID)
        ' Every update runs in one transaction. A failure rolls all of them back and leaves the
        ' form open with the designer untouched.
        Cnn.BeginTrans()
        Try
            Dim Paras As New Easy.Win.EasyDBConnection.ParameterCollection
            ' An empty or non-numeric selection becomes 0 through Val, for example "" gives 0.
            Paras.Add("@ParentID", CInt(Val(ModReportData.CellText(txtParentCode.Value(True)))), SqlDbType.Int)
            Paras.Add("@NewID", NewID, SqlDbType.NVarChar)
            Paras.Add("@Name", Trim(txtReportName.Text), SqlDbType.NVarChar)
            Paras.Add("@Comment", txtComment.Text, SqlDbType.NVarChar)
            Paras.Add("@OldID", ReportID, SqlDbType.NVarChar)
            ' The row is found by @OldID, so this must run while ReportID still holds the old
            ' code. The form never changes ReportID itself.
            Cnn.Execute("Update t_r_main Set FParentID=@ParentID,FReportID=@NewID,FReportName=@Name,FComment=@Comment Where FReportID=@OldID", Paras)
            If Renamed Then
                For i As Integer = 0 To KeyTables.GetUpperBound(0)
                    ' A new parameter collection is built for each table.
                    Dim Keys As New Easy.Win.EasyDBConnection.ParameterCollection
                    Keys.Add("@NewID", NewID, SqlDbType.NVarChar)
                    Keys.Add("@OldID", ReportID, SqlDbType.NVarChar)
                    ' Query and parameter rows of a report are those of FQueryType 0.
                    Cnn.Execute("Update " & KeyTables(i, 0) & " Set " & KeyTables(i, 1) & "=@NewID Where " & KeyTables(i, 1) & "=@OldID" & _
                                IIf(KeyTables(i, 1) = "FQueryID", " And FQueryType=0", ""), Keys)
                Next
                ' Grid layouts of the report are kept under "EasyReport-" and its code.
                Dim Styles As New Easy.Win.EasyDBConnection.ParameterCollection
                ' For example, renaming R01 to R02 moves layouts from "EasyReport-R01" to
                ' "EasyReport-R02" in both layout tables.
                Styles.Add("@New", "EasyReport-" & NewID, SqlDbType.NVarChar)
                Styles.Add("@Old", "EasyReport-" & ReportID, SqlDbType.NVarChar)
                Cnn.Execute("Update t_gridstyleproj Set FGridID=@New Where FGridID=@Old", Styles)
                Cnn.Execute("Update t_gridstyleproj_col Set FGridID=@New Where FGridID=@Old", Styles)
            End If
            Cnn.CommitTrans()
        Catch ex As Exception
            Cnn.RollbackTrans()
            MsgBox("更新出错，错误信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End Try

        ' The designer is touched only after a successful commit, because a failed save exits
        ' above.
        If frmDesigner IsNot Nothing Then
            If Renamed Then
                ' The data lock moves from the old code to the new one, so the open designer keeps
                ' holding the report.
                EasyUser.UnLockData("t_r_main", ReportID)
                EasyUser.LockData("t_r_main", NewID)
                For Each Grid As Easy.Win.EasyGrid In DesignerGrids()
                    ' A grid with an FQueryID column is renamed on that column, and any other grid
                    ' on FReportID.
                    RenameKey(Grid, IIf(Grid.Cols.IndexOf("FQueryID", True) >= 0, "FQueryID", "FReportID"), NewID)
                Next
                ' frmDesigner is late bound, so these manager members are resolved at run time.
                If frmDesigner.frmRelReportsMgr IsNot Nothing Then frmDesigner.frmRelReportsMgr.ReportID = NewID
                If frmDesigner.frmCommandMgr IsNot Nothing Then frmDesigner.frmCommandMgr.ReportID = NewID
            End If
            frmDesigner.ReportID = NewID
            frmDesigner.ReportName = Trim(txtReportName.Text)
            ' For example, code R02, name Sales and unsaved edits give the title "报表-R02-Sales*".
            frmDesigner.Text = "报表-" & NewID & "-" & Trim(txtReportName.Text) & IIf(frmDesigner.Edited, "*", "")
        End If
        ' The root grid is refreshed only when it has a source query.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
        If MainWin.frmRoot.Grid.SourceString <> "" Then MainWin.frmRoot.Grid.RefreshData()
    End Sub

    ''' <summary>The grids of the open designer and of its open windows that carry the report's code.</summary>
    Private Function DesignerGrids() As List(Of Easy.Win.EasyGrid)
        Dim Grids As New List(Of Easy.Win.EasyGrid)
        ' Friend controls are out of reach of late binding, so each style is read through its type.
        Select Case True
            Case TypeOf frmDesigner Is FrmReportStyle1
                With DirectCast(frmDesigner, FrmReportStyle1)
                    Grids.AddRange(New Easy.Win.EasyGrid() {.GridTable, .GridRelation, .GridField, .GridParas})
                End With
            Case TypeOf frmDesigner Is FrmReportStyle2
                With DirectCast(frmDesigner, FrmReportStyle2)
                    Grids.Add(.GridField)
                    ' The column-set window may not exist, and then its grid is skipped.
                    If .DataColumnSet IsNot Nothing Then Grids.Add(.DataColumnSet.EasyGrid1)
                End With
            Case TypeOf frmDesigner Is FrmReportStyle3
                With DirectCast(frmDesigner, FrmReportStyle3)
                    Grids.AddRange(New Easy.Win.EasyGrid() {.GridField, .GridCol, .GridRow, .GridCell})
                End With
        End Select
        ' The late-bound manager is cast to its form type to reach its grid.
        If frmDesigner.frmRelReportsMgr IsNot Nothing Then Grids.Add(DirectCast(frmDesigner.frmRelReportsMgr, frmRelationReportsMgr).EasyGrid1)
        If frmDesigner.frmCommandMgr IsNot Nothing Then Grids.Add(DirectCast(frmDesigner.frmCommandMgr, frmReportCommandMgr).Grid)
        Return Grids
    End Function

    ''' <summary>
    ''' Puts the new code into every row and into the default of new rows, keeping the row and cell
    ''' states: the database already holds the new code, so this is no edit of the rows.
    ''' </summary>
    Private Sub RenameKey(ByVal Grid As Easy.Win.EasyGrid, ByVal Field As String, ByVal NewID As String)
        ' Setting the default makes rows added later in the designer carry the new code too.
        Grid.Cols(Field).DefaultValue = NewID
        For i As Integer = 0 To Grid.Rows.Count - 1
            ' Both states are read before the write and restored after it. The cell state goes
            ' back first, then the row state, so the row is not left marked by the assignment.
            Dim CellState = Grid.ItemState(i, Field)
            Dim RowState = Grid.ItemState(i)
            Grid.Item(i, Field) = NewID
            Grid.ItemState(i, Field) = CellState
            Grid.ItemState(i) = RowState
        Next
    End Sub

End Class
