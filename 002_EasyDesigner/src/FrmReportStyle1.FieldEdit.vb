' Supports field editing on the report style form. Before each cell edit in GridField, it fills
' drop-down lists from GridTable and from the row's data type, and it blocks edits that other
' flags in the same row forbid. F2 in the source-table editor opens a dialog on the current field
' row, and the dialog is chosen by data type. Edits to the relation grid set SQLDefineEdited. When
' the second tab is next shown with auto-build checked, the query text is rebuilt from the unsaved
' grids and placed in txtSQL.
Option Strict Off
Option Explicit On

Imports Easy.DB
Imports Easy.Win
Imports Easy.Win.Input
Imports System.Data.SqlClient
Imports C1.Win.C1Command

Partial Public Class FrmReportStyle1
    Inherits System.Windows.Forms.Form

#Region "Windows 窗体设计器生成的代码"
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
#End Region

    ''' <summary>
    ''' Runs before the editor opens, so each list reflects GridTable and the row as they are at
    ''' that moment; which case applies depends only on the column being edited.
    ''' </summary>
    Private Sub GridField_BeforeEdit(ByVal sender As Object, ByVal e As EasyGrid.RowColEventArgs)
        Dim TableNames As String
        Dim i, TableRow As Integer
        Dim TableName As String
        With GridField
            Select Case e.Col
                Case .Cols.IndexOf("FTableAlias")
                    With GridTable
                        For i = 0 To .Rows.Count - 1
                            If .Item(i, "FTableAlias") <> "" Then
                                ' Each table is offered by its alias, or by its name when the
                                ' alias is empty, and rows with neither are skipped; every entry
                                ' is preceded by "|", so with no usable rows the list stays empty.
                                TableNames &= "|" & .Item(i, "FTableAlias")
                            ElseIf .Item(i, "FTableName") <> "" Then
                                TableNames &= "|" & .Item(i, "FTableName")
                            End If
                        Next
                    End With
                    .Cols.Item(e.Col).ComboList = TableNames
                Case .Cols.IndexOf("FFieldName")
                    ' The FTableAlias cell may hold an alias or a bare table name, so the lookup
                    ' tries aliases first and then names; if neither matches, TableName stays
                    ' Nothing and is passed to GetFields as is.
                    TableRow = GridTable.FindRow(.Item(e.Row, "FTableAlias"), 0, "FTableAlias", False, True, True)
                    If TableRow >= 0 Then
                        TableName = GridTable.Item(TableRow, "FTableName")
                    Else
                        TableRow = GridTable.FindRow(.Item(e.Row, "FTableAlias"), 0, "FTableName", False, True, True)
                        If TableRow >= 0 Then
                            TableName = GridTable.Item(TableRow, "FTableName")
                        End If
                    End If
                    CType(GridField.Cols.Item(e.Col).Editor, EasyComboBox).Fill(GetFields(TableName, SystemID))
                Case .Cols.IndexOf("FEditMask")
                    ' For example, FDataType 1 or 2 offers numeric masks, 3 offers date format
                    ' names, and any other type gets an empty list.
                    Select Case .Item(e.Row, "FDataType")
                        Case 1, 2
                            .Cols.Item(e.Col).ComboList = "|#.##|###"
                        Case 3
                            .Cols.Item(e.Col).ComboList = "|ShortDate|LongDate|ShortDateShortTime|ShortDateLongTime|LongDateShortTime|LongDateLongTime|MediumDate|ShortTime|MediumTime|LongTime|DateAndTimeGMT|LongDateTimeGMT|DateTimeSortable|GMTSortable|YearAndMonth|MonthAndDay"
                        Case Else
                            .Cols.Item(e.Col).ComboList = ""
                    End Select
                Case .Cols.IndexOf("FVisible")
                    ' Edits are chained: FVisible opens only when FOutPut is nonzero, FProtect
                    ' only when FVisible is nonzero, and FFilter stays closed for data types 6 and
                    ' above.
                    If .Item(e.Row, "FOutPut") = 0 Then
                        e.Cancel = True
                    End If
                Case .Cols.IndexOf("FProtect")
                    If .Item(e.Row, "FVisible") = 0 Then
                        e.Cancel = True
                    End If
                Case .Cols.IndexOf("FFilter")
                    If .Item(e.Row, "FDataType") >= 6 Then
                        e.Cancel = True
                    End If
            End Select
        End With
    End Sub

    Private Sub CmbSrcTable_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.F2 Then
            ' Data types 6 and 7 open the document storage dialog; every other type opens the
            ' source edit dialog.
            If GridField.Item(GridField.Row, "FDataType") = 6 OrElse GridField.Item(GridField.Row, "FDataType") = 7 Then
                Dim frm As New frmDocStoreSet
                frm.pGrid = GridField
                frm.ShowDialog()
                frm.Dispose()
                frm = Nothing
            Else
                ' Ending the edit and writing the editor's value into FSrcTable lets the dialog
                ' see the text typed so far; editing resumes on the same cell once the dialog
                ' closes.
                GridField.FinishEditing()
                GridField.Item(Col:="FSrcTable") = sender.Value
                Dim frm As New frmReportQueryFieldSrcEdit
                frm.pGrid = GridField
                frm.ShowDialog()
                frm.Dispose()
                frm = Nothing
                GridField.StartEditing(GridField.Row, GridField.Col)
            End If
        End If
    End Sub

    ''' <summary>
    ''' When the second tab opens with auto-build on and the definition edited, the grids are saved
    ''' inside a transaction so GetQuerySQL reads the edited definition. The rollback afterwards
    ''' keeps any of it from being stored; the grids keep their rows' states (Update(False)) for the save.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim SQL As String
        If TabControl1.SelectedIndex = 1 And cmdAutoBuildSQL.Checked = True And SQLDefineEdited Then
            ' The flag is cleared before saving, so a failed save is not retried on the next tab
            ' switch until another edit sets it again.
            SQLDefineEdited = False
            Cnn.BeginTrans()
            Try
                GridTable.Connection = Cnn
                GridRelation.Connection = Cnn
                GridField.Connection = Cnn
                GridTable.Update(False)
                GridRelation.Update(False)
                GridField.Update(False)
            Catch ex As Exception
                Cnn.RollbackTrans()
                MsgBox("保存查询定义失败，错误信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                Exit Sub
            End Try
            Try
                SQL = MiriBex.GetQuerySQL(ReportID, 0)
            Finally
                Cnn.RollbackTrans()
            End Try
            ' When SQL has no " @" marker, an "@" is inserted at the group keyword, or else at the
            ' order keyword, or else appended; for example, "select a from t" becomes "select a
            ' from t @".
            If InStrRev(SQL, " @") = 0 And InStrRev(SQL, " @ ") = 0 Then
                Dim pos As Integer
                pos = EasyWhere.FindSQLWord(LCase(SQL), "group")
                If pos > 0 Then
                    SQL = Microsoft.VisualBasic.Left(SQL, pos) & "@" & Mid(SQL, pos)
                Else
                    pos = EasyWhere.FindSQLWord(LCase(SQL), "order")
                    If pos > 0 Then
                        SQL = Microsoft.VisualBasic.Left(SQL, pos) & "@" & Mid(SQL, pos)
                    Else
                        SQL = SQL & " @"
                    End If
                End If
            End If
            ' txtSQL is overwritten with the built SQL whenever it differs from the trimmed box
            ' text, and this includes text typed there by hand.
            If Trim(txtSQL.Text) <> SQL Then
                If Trim(txtSQL.Text) <> "" Then
                    txtSQL.Text = SQL
                Else
                    txtSQL.Text = SQL
                End If
            End If
        End If
    End Sub

    Private Sub GridRelation_ItemChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.ItemChangedEventArgs)
        ' Edited marks the form as changed, and SQLDefineEdited makes the next entry to the second
        ' tab rebuild the query.
        Edited = True
        SQLDefineEdited = True
    End Sub


End Class
