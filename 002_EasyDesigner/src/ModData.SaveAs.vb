Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports Easy.Win
Imports Easy.Win.EasyFC
Imports Easy.Win.EasyGrid
Imports C1.Win.C1FlexGrid
Imports C1.C1Excel
Imports Microsoft.Office.Interop.Word

Partial Module ModData

    ''' <summary>
    ''' Copies the record open in DesignerForm under a code and name chosen in a save-as dialog. The
    ''' form type decides which tables are copied, the lock key, and which open editor grids are
    ''' switched to the new code. Members are called late-bound on Object, so each form type must
    ''' expose the names used in its branch.
    ''' </summary>
    Public Sub SaveAs(ByVal DesignerForm As Object)
        ' Select Case True runs the first Case whose TypeOf test holds, so each designer type gets
        ' exactly one branch. A DesignerForm that matches none of the listed types falls through:
        ' no dialog is shown and no database work is done.
        Select Case True
            Case TypeOf DesignerForm Is frmBillDesigner
#Region "单据..."
                ' Each branch builds its own save-as dialog. The bill branch relies on
                ' frmBillSaveAs exposing ParentID, txtTemplateID, txtTemplateName, txtParentCode
                ' and txtComment, as used below.
                Dim frmAs As frmBillSaveAs
                frmAs = New frmBillSaveAs
                ' The parent is read before the dialog opens so the dialog starts on the record's
                ' current parent.
                frmAs.ParentID = Cnn.GetSingleValue("Select FParentID from t_m_form Where FTemplateID='" & EasyFC.SQLEncode(DesignerForm.TemplateID) & "'")
                ' Any result other than OK skips all the work and goes straight to disposing the
                ' dialog. Cancelling leaves the designer, the grids, the locks and the database
                ' untouched, and in this branch the status bar is not touched either.
                If frmAs.ShowDialog() = DialogResult.OK Then
                    Dim oldID As String, oldName As String, I As Integer
                    ' The old code and name are kept for three later uses: the filter that picks
                    ' the rows to copy, the key released from the lock, and the values put back on
                    ' failure.
                    oldID = DesignerForm.TemplateID : oldName = DesignerForm.TemplateName
                    ' The new code is written into the designer before BuildSQL and the save run,
                    ' so every call from here on sees the designer under its new code. Trim keeps
                    ' blanks typed around the code in the dialog out of the database.
                    DesignerForm.TemplateID = Trim(frmAs.txtTemplateID.Text)
                    DesignerForm.TemplateName = Trim(frmAs.txtTemplateName.Text)
                    ' The status text is set before BuildSQL and reset only at the end of the OK
                    ' path.
                    MainWin.stbState.Text = "正在另存为单据模板..."
                    ' If BuildSQL returns False, no transaction starts and nothing is copied.
                    If ModBillDesign.BuildSQL(DesignerForm) Then
                        ' Cnn is the module-wide target connection. Every copy, save and update
                        ' below shares this one transaction, so they commit or roll back together.
                        Cnn.BeginTrans()
                        Try
                            ' The header row is copied first so the Update below finds a row under
                            ' the new code. The copy runs inside the transaction and is undone by
                            ' the rollback.
                            Cnn.CopyData("t_m_form", "FTemplateID='" & EasyFC.SQLEncode(oldID) & "'", "FTemplateID", DesignerForm.TemplateID)
                            '命令表
                            If DesignerForm.frmCmdMgr Is Nothing Then
                                ' With no command manager open, the template's command rows exist
                                ' only in the database, so they are duplicated there. Rows
                                ' matching the old code are copied with FTemplateID set to the new
                                ' code.
                                Cnn.CopyData("t_m_Command", "FTemplateID='" & EasyFC.SQLEncode(oldID) & "'", "FTemplateID", DesignerForm.TemplateID)
                            Else
                                ' The cast to frmBillDesigner is needed because DesignerForm is
                                ' typed Object. The Is Nothing test above was late-bound, and this
                                ' cast gives typed access to the manager's grid.
                                With DirectCast(DesignerForm, frmBillDesigner).frmCmdMgr.Grid
                                    ' Setting the column default means any row added to the open
                                    ' grid after this point also carries the new code.
                                    .Cols("FTemplateID").DefaultValue = DesignerForm.TemplateID
                                    ' The loop runs from index 0 through Count - 1, so every row
                                    ' index in the grid is retargeted. The Catch loop walks the
                                    ' same range to undo it.
                                    For I = 0 To .Rows.Count - 1
                                        .Item(I, "FTemplateID") = DesignerForm.TemplateID
                                        ' Each row's current state is parked in its Tag so the
                                        ' Catch block can put it back. Marking every row Added
                                        ' makes the save treat the rows as new under the new
                                        ' template code, not as edits of the old ones. Whatever
                                        ' else a row's Tag held is overwritten here.
                                        .Rows(I).Tag = .ItemState(I)
                                        .ItemState(I) = ModifiedStateEnum.NewModified
                                    Next
                                End With
                            End If
                            '收缩/扩展值设置表
                            If DesignerForm.frmChkExpandSet Is Nothing Then
                                ' As with commands, when the expand-value editor is not open, its
                                ' rows are copied table to table under the new code.
                                Cnn.CopyData("t_m_chkexpand", "FTemplateID='" & EasyFC.SQLEncode(oldID) & "'", "FTemplateID", DesignerForm.TemplateID)
                            Else
                                ' Here only the existing rows get the new code. The column default
                                ' is left as it was, and the Catch block likewise resets only the
                                ' rows.
                                With DirectCast(DesignerForm, frmBillDesigner).frmChkExpandSet.Grid
                                    For I = 0 To .Rows.Count - 1
                                        .Item(I, "FTemplateID") = DesignerForm.TemplateID
                                        .Rows(I).Tag = .ItemState(I)
                                        .ItemState(I) = ModifiedStateEnum.NewModified
                                    Next
                                End With
                            End If
                            '保存设计
                            ModBillDesign.SaveTemplate(DesignerForm, Cnn)
                            ' FIndex puts the copy last among the rows of the chosen parent. With
                            ' FIndex values 1, 2 and 5 under that parent it becomes 6; under a
                            ' parent with no rows, IsNull gives 0 + 1 = 1. Name, parent and
                            ' comment come from the dialog and replace the copied values.
                            Cnn.Execute("Update t_m_form set FTemplateName='" & EasyFC.SQLEncode(DesignerForm.TemplateName) & "',FParentID=" & frmAs.txtParentCode.Value(True) & _
                                ",FComment='" & EasyFC.SQLEncode(frmAs.txtComment.Text) & "',FIndex=" & Cnn.GetSingleValue("Select IsNull(Max(FIndex),0)+1 from t_m_form where FParentID=" & frmAs.txtParentCode.Value(True)) & _
                                " Where FTemplateID='" & EasyFC.SQLEncode(DesignerForm.TemplateID) & "'")
                            ' The commit follows the header copy, the command and expand rows, the
                            ' design save and the header update, so all of these become visible
                            ' together.
                            Cnn.CommitTrans()
                            ' DataLocked is cleared only on this success path. The failure path
                            ' leaves the flag as it was.
                            DesignerForm.DataLocked = False
                            ' The caption is rebuilt from the new code and name. For example, code
                            ' B02 named Orders gives "单据-B02-Orders".
                            DesignerForm.Text = "单据-" & DesignerForm.TemplateID & "-" & DesignerForm.TemplateName
                            ' The lock moves from the old code to the new one only after the
                            ' commit. A failed copy leaves the old record locked and the new one
                            ' unlocked.
                            EasyUser.UnLockData("t_m_form", oldID)
                            ' The new code is locked right after the old one is released, so the
                            ' open designer still holds a lock, now on the copy.
                            EasyUser.LockData("t_m_form", DesignerForm.TemplateID, Nothing)
                            MsgBox("另存为成功！", MsgBoxStyle.Information, "提示")
                            ' Refreshing the main tree grid makes the new record appear under its
                            ' chosen parent without reopening anything.
                            MainWin.frmRoot.Grid.RefreshData()
                        Catch ex As System.Exception
                            ' The rollback undoes every database write. The grids have to be reset
                            ' by hand because their codes and states were changed in memory.
                            Cnn.RollbackTrans()
                            '回滚原数据
                            If DesignerForm.frmCmdMgr Is Nothing = False Then
                                ' The reset mirrors the switch above. The command grid gets the
                                ' old code back in its column default and in every row, and each
                                ' row gets back the state parked in its Tag.
                                With DirectCast(DesignerForm, frmBillDesigner).frmCmdMgr.Grid
                                    .Cols("FTemplateID").DefaultValue = oldID
                                    For I = 0 To .Rows.Count - 1
                                        .Item(I, "FTemplateID") = oldID
                                        ' This puts back the state parked in Tag before the copy,
                                        ' so Tag must still hold it. Nothing between the two loops
                                        ' may reuse the rows' Tag.
                                        .ItemState(I) = .Rows(I).Tag
                                    Next
                                End With
                            End If
                            ' The expand grid's rows get the old code and their parked states
                            ' back. This matches the switch above, which left that grid's column
                            ' default alone.
                            If DesignerForm.frmChkExpandSet Is Nothing = False Then
                                With DirectCast(DesignerForm, frmBillDesigner).frmChkExpandSet.Grid
                                    For I = 0 To .Rows.Count - 1
                                        .Item(I, "FTemplateID") = oldID
                                        .ItemState(I) = .Rows(I).Tag
                                    Next
                                End With
                            End If
                            ' The Exclamation style sets this failure message apart from the
                            ' Information style used on success.
                            MsgBox("另存为出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                            ' The designer's code and name are restored last, so the form again
                            ' points at the record it was opened on.
                            DesignerForm.TemplateID = oldID : DesignerForm.TemplateName = oldName
                        End Try
                    Else
                        ' BuildSQL declined before any grid or table was touched, so only the
                        ' designer's code and name need restoring. No message is shown on this
                        ' path.
                        DesignerForm.TemplateID = oldID : DesignerForm.TemplateName = oldName
                    End If
                    ' This line is reached after success, after failure and after a declined
                    ' BuildSQL, but only once the dialog has returned OK.
                    MainWin.stbState.Text = "就绪"
                End If
                ' The dialog is disposed whether it ended with OK or Cancel.
                frmAs.Dispose() : frmAs = Nothing
#End Region
            ' The three report styles share the dialog, the t_r_main copy, the grid-style copy and
            ' the lock handling. Only the set of grids differs, and the inner Select Case chooses
            ' it.
            Case TypeOf DesignerForm Is FrmReportStyle1, TypeOf DesignerForm Is FrmReportStyle2, TypeOf DesignerForm Is FrmReportStyle3
#Region "报表..."
                Dim frmAs As frmReportSaveAs
                frmAs = New frmReportSaveAs
                ' The report's current parent is read from t_r_main under the old code. Unlike the
                ' query branches, no IsNull is applied to it.
                frmAs.ParentID = Cnn.GetSingleValue("Select FParentID from t_r_main Where FReportID='" & EasyFC.SQLEncode(DesignerForm.ReportID) & "'")
                If frmAs.ShowDialog() = DialogResult.OK Then
                    Dim oldReportID As String, oldReportName As String, I As Integer
                    ' The old report code and name are kept for the copy filter, the lock release
                    ' and the rollback.
                    oldReportID = DesignerForm.ReportID : oldReportName = DesignerForm.ReportName
                    ' The report designer takes the new code at once, so the grid rewrites below
                    ' and SaveReport both see it.
                    DesignerForm.ReportID = Trim(frmAs.txtReportID.Text)
                    DesignerForm.ReportName = Trim(frmAs.txtReportName.Text)
                    MainWin.stbState.Text = "正在另存为报表..."
                    ' Report grids are switched to the new code before the transaction opens. The
                    ' Catch block undoes exactly these changes, so any grid added to this list
                    ' must also be added to the one there.
                    Select Case True
                        ' Style 1 carries four grids: record set, relations, fields and
                        ' parameters. All are keyed by FQueryID, which holds the report code here.
                        Case TypeOf DesignerForm Is FrmReportStyle1
                            '记录集
                            With DirectCast(DesignerForm, FrmReportStyle1).GridTable
                                ' The column default and every row get the new code. Each row's
                                ' state is parked in its Tag before the row is marked new.
                                .Cols("FQueryID").DefaultValue = DesignerForm.ReportID
                                For I = 0 To .Rows.Count - 1
                                    .Item(I, "FQueryID") = DesignerForm.ReportID
                                    .Rows(I).Tag = .ItemState(I)
                                    .ItemState(I) = ModifiedStateEnum.NewModified
                                Next
                            End With
                            '关联表
                            With DirectCast(DesignerForm, FrmReportStyle1).GridRelation
                                .Cols("FQueryID").DefaultValue = DesignerForm.ReportID
                                For I = 0 To .Rows.Count - 1
                                    .Item(I, "FQueryID") = DesignerForm.ReportID
                                    .Rows(I).Tag = .ItemState(I)
                                    .ItemState(I) = ModifiedStateEnum.NewModified
                                Next
                            End With
                            '字段表
                            With DirectCast(DesignerForm, FrmReportStyle1).GridField
                                .Cols("FQueryID").DefaultValue = DesignerForm.ReportID
                                For I = 0 To .Rows.Count - 1
                                    .Item(I, "FQueryID") = DesignerForm.ReportID
                                    .Rows(I).Tag = .ItemState(I)
                                    .ItemState(I) = ModifiedStateEnum.NewModified
                                Next
                            End With
                            '参数表
                            With DirectCast(DesignerForm, FrmReportStyle1).GridParas
                                .Cols("FQueryID").DefaultValue = DesignerForm.ReportID
                                For I = 0 To .Rows.Count - 1
                                    .Item(I, "FQueryID") = DesignerForm.ReportID
                                    .Rows(I).Tag = .ItemState(I)
                                    .ItemState(I) = ModifiedStateEnum.NewModified
                                Next
                            End With
                        ' Style 2 has one field grid plus an optional column-set editor.
                        Case TypeOf DesignerForm Is FrmReportStyle2
                            '字段表
                            With DirectCast(DesignerForm, FrmReportStyle2).GridField
                                .Cols("FQueryID").DefaultValue = DesignerForm.ReportID
                                For I = 0 To .Rows.Count - 1
                                    .Item(I, "FQueryID") = DesignerForm.ReportID
                                    .Rows(I).Tag = .ItemState(I)
                                    .ItemState(I) = ModifiedStateEnum.NewModified
                                Next
                            End With
                            '列集设置
                            If DesignerForm.DataColumnSet Is Nothing = False Then
                                ' The column-set editor may never have been opened. In that case
                                ' its rows are copied in the database inside the transaction
                                ' instead.
                                With DirectCast(DesignerForm, FrmReportStyle2).DataColumnSet.EasyGrid1
                                    ' The column-set grid keys its rows by FReportID, not
                                    ' FQueryID, so the column name differs from the field grid
                                    ' above.
                                    .Cols("FReportID").DefaultValue = DesignerForm.ReportID
                                    For I = 0 To .Rows.Count - 1
                                        .Item(I, "FReportID") = DesignerForm.ReportID
                                        .Rows(I).Tag = .ItemState(I)
                                        .ItemState(I) = ModifiedStateEnum.NewModified
                                    Next
                                End With
                            End If
                        ' Style 3 has only the field grid, handled in the same way as the other
                        ' styles.
                        Case TypeOf DesignerForm Is FrmReportStyle3
                            '字段表
                            With DirectCast(DesignerForm, FrmReportStyle3).GridField
                                .Cols("FQueryID").DefaultValue = DesignerForm.ReportID
                                For I = 0 To .Rows.Count - 1
                                    .Item(I, "FQueryID") = DesignerForm.ReportID
                                    .Rows(I).Tag = .ItemState(I)
                                    .ItemState(I) = ModifiedStateEnum.NewModified
                                Next
                            End With
                    End Select
                    '关联报表表
                    If DesignerForm.frmRelReportsMgr Is Nothing = False Then
                        ' The manager's own ReportID is switched as well, not only its grid rows.
                        With DirectCast(DesignerForm.frmRelReportsMgr, frmRelationReportsMgr)
                            .ReportID = DesignerForm.ReportID
                            With .EasyGrid1
                                ' Relation rows are keyed by FReportID. This grid's column default
                                ' is not set here, and the rollback resets only its rows.
                                For I = 0 To .Rows.Count - 1
                                    .Item(I, "FReportID") = DesignerForm.ReportID
                                    .Rows(I).Tag = .ItemState(I)
                                    .ItemState(I) = ModifiedStateEnum.NewModified
                                Next
                            End With
                        End With
                    End If
                    '附加命令表
                    If DesignerForm.frmCommandMgr Is Nothing = False Then
                        ' The command manager is reached through the designer's property and cast
                        ' to frmReportCommandMgr. As with the relation manager, its ReportID is
                        ' switched along with its rows.
                        With DirectCast(DesignerForm.frmCommandMgr, frmReportCommandMgr)
                            .ReportID = DesignerForm.ReportID
                            With .Grid
                                For I = 0 To .Rows.Count - 1
                                    .Item(I, "FReportID") = DesignerForm.ReportID
                                    .Rows(I).Tag = .ItemState(I)
                                    .ItemState(I) = ModifiedStateEnum.NewModified
                                Next
                            End With
                        End With
                    End If
                    ' The transaction opens only after every open grid has been switched, so the
                    ' database work below runs while the grids already carry the new code.
                    Cnn.BeginTrans()
                    Try
                        '报表主表
                        Cnn.CopyData("t_r_main", "FReportID='" & EasyFC.SQLEncode(oldReportID) & "'", "FReportID", DesignerForm.ReportID)
                        ' SaveReport runs before the related reports, commands and column sets are
                        ' copied, and before the name, parent and FIndex update.
                        ModReportData.SaveReport(DesignerForm, Cnn)
                        ' Related reports are copied table to table only when their manager is
                        ' closed. When the manager is open, its grid rows were retargeted above
                        ' instead.
                        If DesignerForm.frmRelReportsMgr Is Nothing Then Cnn.CopyData("t_r_relreports", "FReportID='" & EasyFC.SQLEncode(oldReportID) & "'", "FReportID", DesignerForm.ReportID)
                        ' The same rule applies to the additional commands in t_r_command: a table
                        ' copy only when their manager is closed.
                        If DesignerForm.frmCommandMgr Is Nothing Then Cnn.CopyData("t_r_command", "FReportID='" & EasyFC.SQLEncode(oldReportID) & "'", "FReportID", DesignerForm.ReportID)
                        ' The column-set table is copied only for style 2 reports, and only when
                        ' its editor is not open.
                        If TypeOf DesignerForm Is FrmReportStyle2 Then
                            ' The TypeOf guard matters because DataColumnSet is read late-bound,
                            ' and this code uses that member only for style 2 designers.
                            If DesignerForm.DataColumnSet Is Nothing Then Cnn.CopyData("t_r_sp_colset", "FReportID='" & EasyFC.SQLEncode(oldReportID) & "'", "FReportID", DesignerForm.ReportID)
                        End If
                        ' FIndex puts the report last under the chosen parent. Existing values 1
                        ' and 3 give 4, and IsNull turns a parent with no rows into 1. Name,
                        ' parent and comment come from the dialog.
                        Cnn.Execute("Update t_r_main set FReportName='" & EasyFC.SQLEncode(DesignerForm.ReportName) & "',FParentID=" & frmAs.txtParentCode.Value(True) & _
                            ",FComment='" & EasyFC.SQLEncode(frmAs.txtComment.Text) & "',FIndex=" & Cnn.GetSingleValue("Select IsNull(Max(FIndex),0)+1 from t_r_main where FParentID=" & frmAs.txtParentCode.Value(True)) & _
                            " Where FReportID='" & EasyFC.SQLEncode(DesignerForm.ReportID) & "'")
                        '表格风格方案
                        Cnn.CopyData("t_gridstyleproj_col", "FUserID=0 And FGridID='EasyReport-" & EasyFC.SQLEncode(oldReportID) & "' And FProjName='默认方案'", "FGridID", "EasyReport-" & DesignerForm.ReportID)
                        ' Only user 0's scheme named 默认方案 is copied, in both the column table and
                        ' the scheme table. FGridID changes from "EasyReport-" plus the old code
                        ' to the same prefix plus the new one, so R01 saved as R02 goes from
                        ' "EasyReport-R01" to "EasyReport-R02". Schemes of other users are not
                        ' copied.
                        Cnn.CopyData("t_gridstyleproj", "FUserID=0 And FGridID='EasyReport-" & EasyFC.SQLEncode(oldReportID) & "' And FProjName='默认方案'", "FGridID", "EasyReport-" & DesignerForm.ReportID)
                        ' The commit makes the header, the saved report, the copied side tables
                        ' and the grid-style scheme visible together.
                        Cnn.CommitTrans()
                        DesignerForm.DataLocked = False
                        DesignerForm.Text = "报表-" & DesignerForm.ReportID & "-" & DesignerForm.ReportName
                        ' Report lock keys are the bare report code, with no type prefix, unlike
                        ' the query and parameter branches.
                        EasyUser.UnLockData("t_r_main", oldReportID)
                        EasyUser.LockData("t_r_main", DesignerForm.ReportID, Nothing)
                        MsgBox("另存为成功！", MsgBoxStyle.Information, "提示")
                        MainWin.frmRoot.Grid.RefreshData()
                    Catch ex As System.Exception
                        ' The rollback undoes every database write. The grids below are reset by
                        ' hand, in the same grouping by style that the switch used.
                        Cnn.RollbackTrans()
                        '回滚原数据
                        Select Case True
                            ' Each grid gets the old code back in its column default and its rows,
                            ' and each row gets back the state parked in its Tag.
                            Case TypeOf DesignerForm Is FrmReportStyle1
                                '记录集
                                With DirectCast(DesignerForm, FrmReportStyle1).GridTable
                                    .Cols("FQueryID").DefaultValue = oldReportID
                                    For I = 0 To .Rows.Count - 1
                                        .Item(I, "FQueryID") = oldReportID
                                        .ItemState(I) = .Rows(I).Tag
                                    Next
                                End With
                                '关联表
                                With DirectCast(DesignerForm, FrmReportStyle1).GridRelation
                                    .Cols("FQueryID").DefaultValue = oldReportID
                                    For I = 0 To .Rows.Count - 1
                                        .Item(I, "FQueryID") = oldReportID
                                        .ItemState(I) = .Rows(I).Tag
                                    Next
                                End With
                                '字段表
                                With DirectCast(DesignerForm, FrmReportStyle1).GridField
                                    .Cols("FQueryID").DefaultValue = oldReportID
                                    For I = 0 To .Rows.Count - 1
                                        .Item(I, "FQueryID") = oldReportID
                                        .ItemState(I) = .Rows(I).Tag
                                    Next
                                End With
                                '参数表
                                With DirectCast(DesignerForm, FrmReportStyle1).GridParas
                                    .Cols("FQueryID").DefaultValue = oldReportID
                                    For I = 0 To .Rows.Count - 1
                                        .Item(I, "FQueryID") = oldReportID
                                        .ItemState(I) = .Rows(I).Tag
                                    Next
                                End With
                            Case TypeOf DesignerForm Is FrmReportStyle2
                                '字段表
                                With DirectCast(DesignerForm, FrmReportStyle2).GridField
                                    .Cols("FQueryID").DefaultValue = oldReportID
                                    For I = 0 To .Rows.Count - 1
                                        .Item(I, "FQueryID") = oldReportID
                                        .ItemState(I) = .Rows(I).Tag
                                    Next
                                End With
                                '列集设置
                                If DesignerForm.DataColumnSet Is Nothing = False Then
                                    ' Column-set rows get the old FReportID back only when the
                                    ' editor exists, matching the earlier switch.
                                    With DirectCast(DesignerForm, FrmReportStyle2).DataColumnSet.EasyGrid1
                                        .Cols("FReportID").DefaultValue = oldReportID
                                        For I = 0 To .Rows.Count - 1
                                            .Item(I, "FReportID") = oldReportID
                                            .ItemState(I) = .Rows(I).Tag
                                        Next
                                    End With
                                End If
                            Case TypeOf DesignerForm Is FrmReportStyle3
                                '字段表
                                With DirectCast(DesignerForm, FrmReportStyle3).GridField
                                    .Cols("FQueryID").DefaultValue = oldReportID
                                    For I = 0 To .Rows.Count - 1
                                        .Item(I, "FQueryID") = oldReportID
                                        .ItemState(I) = .Rows(I).Tag
                                    Next
                                End With
                        End Select
                        '关联报表表
                        If DesignerForm.frmRelReportsMgr Is Nothing = False Then
                            With DirectCast(DesignerForm.frmRelReportsMgr, frmRelationReportsMgr)
                                ' The relation manager's own ReportID is reset before its rows, in
                                ' the same order as the switch.
                                .ReportID = oldReportID
                                With .EasyGrid1
                                    For I = 0 To .Rows.Count - 1
                                        .Item(I, "FReportID") = oldReportID
                                        .ItemState(I) = .Rows(I).Tag
                                    Next
                                End With
                            End With
                        End If
                        '附加命令表
                        If DesignerForm.frmCommandMgr Is Nothing = False Then
                            With DirectCast(DesignerForm.frmCommandMgr, frmReportCommandMgr)
                                ' The command manager's ReportID and rows are restored the same
                                ' way as the relation manager's.
                                .ReportID = oldReportID
                                With .Grid
                                    For I = 0 To .Rows.Count - 1
                                        .Item(I, "FReportID") = oldReportID
                                        .ItemState(I) = .Rows(I).Tag
                                    Next
                                End With
                            End With
                        End If
                        MsgBox("另存为出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                        ' The code and name are restored last, so the designer again points at the
                        ' report it was opened on.
                        DesignerForm.ReportID = oldReportID : DesignerForm.ReportName = oldReportName
                    End Try
                    ' The status is reset inside the OK path only, so a cancelled report dialog
                    ' leaves the status bar as it was.
                    MainWin.stbState.Text = "就绪"
                End If
                frmAs.Dispose() : frmAs = Nothing
#End Region
            ' Queries are stored with FQueryType 1. Filters, handled in the next branch, use 2 in
            ' the same table, so every filter in this branch carries the type.
            Case TypeOf DesignerForm Is frmReportQuery
#Region "查询表..."
                Dim frmAs As frmReportQuerySaveAs
                frmAs = New frmReportQuerySaveAs
                ' The dialog is given type 1 before it opens. The filter branch passes 2 to the
                ' same dialog class.
                frmAs.QueryType = 1
                ' Queries and query filters share t_r_sql_query and are told apart by FQueryType:
                ' 1 here, 2 for filters. IsNull makes a missing parent read as 0.
                frmAs.ParentID = Cnn.GetSingleValue("Select IsNull(FParentID,0) from t_r_sql_query Where FQueryID='" & EasyFC.SQLEncode(DesignerForm.QueryID) & "' And FQueryType=1")
                If frmAs.ShowDialog() = DialogResult.OK Then
                    Dim oldID As String, oldName As String, I As Integer
                    oldID = DesignerForm.QueryID : oldName = DesignerForm.QueryName
                    DesignerForm.QueryID = Trim(frmAs.txtQueryID.Text)
                    DesignerForm.QueryName = Trim(frmAs.txtQueryName.Text)
                    MainWin.stbState.Text = "正在另存为查询..."
                    '记录集
                    With DirectCast(DesignerForm, frmReportQuery).GridTable
                        ' The query designer's four grids are handled as in report style 1, keyed
                        ' by FQueryID.
                        .Cols("FQueryID").DefaultValue = DesignerForm.QueryID
                        For I = 0 To .Rows.Count - 1
                            .Item(I, "FQueryID") = DesignerForm.QueryID
                            .Rows(I).Tag = .ItemState(I)
                            .ItemState(I) = ModifiedStateEnum.NewModified
                        Next
                    End With
                    '关联表
                    With DirectCast(DesignerForm, frmReportQuery).GridRelation
                        .Cols("FQueryID").DefaultValue = DesignerForm.QueryID
                        For I = 0 To .Rows.Count - 1
                            .Item(I, "FQueryID") = DesignerForm.QueryID
                            .Rows(I).Tag = .ItemState(I)
                            .ItemState(I) = ModifiedStateEnum.NewModified
                        Next
                    End With
                    '字段表
                    With DirectCast(DesignerForm, frmReportQuery).GridField
                        .Cols("FQueryID").DefaultValue = DesignerForm.QueryID
                        For I = 0 To .Rows.Count - 1
                            .Item(I, "FQueryID") = DesignerForm.QueryID
                            .Rows(I).Tag = .ItemState(I)
                            .ItemState(I) = ModifiedStateEnum.NewModified
                        Next
                    End With
                    '参数表
                    With DirectCast(DesignerForm, frmReportQuery).GridParas
                        .Cols("FQueryID").DefaultValue = DesignerForm.QueryID
                        For I = 0 To .Rows.Count - 1
                            .Item(I, "FQueryID") = DesignerForm.QueryID
                            .Rows(I).Tag = .ItemState(I)
                            .ItemState(I) = ModifiedStateEnum.NewModified
                        Next
                    End With
                    '附加命令表
                    If DirectCast(DesignerForm, frmReportQuery).frmCommandMgr Is Nothing = False Then
                        ' Here frmCommandMgr is read through a typed cast, not late-bound, and the
                        ' manager carries a QueryID rather than a ReportID.
                        With DirectCast(DesignerForm, frmReportQuery).frmCommandMgr
                            .QueryID = DesignerForm.QueryID
                            With .Grid
                                For I = 0 To .Rows.Count - 1
                                    .Item(I, "FQueryID") = DesignerForm.QueryID
                                    .Rows(I).Tag = .ItemState(I)
                                    .ItemState(I) = ModifiedStateEnum.NewModified
                                Next
                            End With
                        End With
                    End If
                    ' As in the report branch, the transaction opens only after all grids have
                    ' been switched.
                    Cnn.BeginTrans()
                    Try
                        '报表主表
                        Cnn.CopyData("t_r_sql_query", "FQueryID='" & EasyFC.SQLEncode(oldID) & "' And FQueryType=1", "FQueryID", DesignerForm.QueryID)
                        ' In this branch the name update runs before SaveQuery. The FIndex maximum
                        ' is taken over every row with that parent, whatever its FQueryType.
                        Cnn.Execute("Update t_r_sql_query set FQueryName='" & EasyFC.SQLEncode(DesignerForm.QueryName) & "',FParentID=" & frmAs.txtParentCode.Value(True) & _
                            ",FComment='" & EasyFC.SQLEncode(frmAs.txtComment.Text) & "',FIndex=" & Cnn.GetSingleValue("Select IsNull(Max(FIndex),0)+1 from t_r_sql_query where FParentID=" & frmAs.txtParentCode.Value(True)) & _
                            " Where FQueryID='" & EasyFC.SQLEncode(DesignerForm.QueryID) & "' And FQueryType=1")
                        ' SaveQuery is called only after the header row has its new name, parent
                        ' and FIndex. This order differs from the bill and report branches.
                        ModReportData.SaveQuery(DesignerForm, Cnn)
                        ' Only command rows with FFormClass 1 are copied from the old query.
                        If DirectCast(DesignerForm, frmReportQuery).frmCommandMgr Is Nothing Then Cnn.CopyData("t_query_command", "FQueryID='" & EasyFC.SQLEncode(oldID) & "' And FFormClass=1", "FQueryID", DesignerForm.QueryID)
                        ' The commit covers the header copy, the update, SaveQuery and the
                        ' optional command copy as one unit.
                        Cnn.CommitTrans()
                        DesignerForm.DataLocked = False
                        DesignerForm.Text = "查询-" & DesignerForm.QueryID & "-" & DesignerForm.QueryName
                        ' Lock keys carry the query type, so query Q01 is locked as "1-Q01" and a
                        ' filter with the same code as "2-Q01".
                        EasyUser.UnLockData("t_r_sql_query", "1-" & oldID)
                        EasyUser.LockData("t_r_sql_query", "1-" & DesignerForm.QueryID, Nothing)
                        MsgBox("另存为成功！", MsgBoxStyle.Information, "提示")
                        MainWin.frmRoot.Grid.RefreshData()
                    Catch ex As System.Exception
                        ' The rollback undoes every database write. The five possible grids are
                        ' then reset in the same order in which they were switched.
                        Cnn.RollbackTrans()
                        '回滚原数据
                        '记录集
                        With DirectCast(DesignerForm, frmReportQuery).GridTable
                            .Cols("FQueryID").DefaultValue = oldID
                            For I = 0 To .Rows.Count - 1
                                .Item(I, "FQueryID") = oldID
                                .ItemState(I) = .Rows(I).Tag
                            Next
                        End With
                        '关联表
                        With DirectCast(DesignerForm, frmReportQuery).GridRelation
                            .Cols("FQueryID").DefaultValue = oldID
                            For I = 0 To .Rows.Count - 1
                                .Item(I, "FQueryID") = oldID
                                .ItemState(I) = .Rows(I).Tag
                            Next
                        End With
                        '字段表
                        With DirectCast(DesignerForm, frmReportQuery).GridField
                            .Cols("FQueryID").DefaultValue = oldID
                            For I = 0 To .Rows.Count - 1
                                .Item(I, "FQueryID") = oldID
                                .ItemState(I) = .Rows(I).Tag
                            Next
                        End With
                        '参数表
                        With DirectCast(DesignerForm, frmReportQuery).GridParas
                            .Cols("FQueryID").DefaultValue = oldID
                            For I = 0 To .Rows.Count - 1
                                .Item(I, "FQueryID") = oldID
                                .ItemState(I) = .Rows(I).Tag
                            Next
                        End With
                        '附加命令表
                        If DirectCast(DesignerForm, frmReportQuery).frmCommandMgr Is Nothing = False Then
                            With DirectCast(DesignerForm, frmReportQuery).frmCommandMgr
                                .QueryID = oldID
                                With .Grid
                                    For I = 0 To .Rows.Count - 1
                                        .Item(I, "FQueryID") = oldID
                                        .ItemState(I) = .Rows(I).Tag
                                    Next
                                End With
                            End With
                        End If
                        MsgBox("另存为出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                        ' Restoring the code and name last puts the designer back on the query it
                        ' was opened on.
                        DesignerForm.QueryID = oldID : DesignerForm.QueryName = oldName
                    End Try
                    MainWin.stbState.Text = "就绪"
                End If
                frmAs.Dispose() : frmAs = Nothing
#End Region
            ' Filters have only a field grid and no command manager, so both the switch and the
            ' rollback touch that one grid.
            Case TypeOf DesignerForm Is frmReportQueryFilter
#Region "查询条件..."
                Dim frmAs As frmReportQuerySaveAs
                frmAs = New frmReportQuerySaveAs
                ' Type 2 marks a filter in t_r_sql_query. It appears in the parent lookup, in the
                ' copy and update filters, and in the lock key.
                frmAs.QueryType = 2
                frmAs.ParentID = Cnn.GetSingleValue("Select IsNull(FParentID,0) from t_r_sql_query Where FQueryID='" & EasyFC.SQLEncode(DesignerForm.QueryID) & "' And FQueryType=2")
                If frmAs.ShowDialog() = DialogResult.OK Then
                    Dim oldID As String, oldName As String, I As Integer
                    oldID = DesignerForm.QueryID : oldName = DesignerForm.QueryName
                    DesignerForm.QueryID = Trim(frmAs.txtQueryID.Text)
                    DesignerForm.QueryName = Trim(frmAs.txtQueryName.Text)
                    MainWin.stbState.Text = "正在另存为查询条件..."
                    '字段表
                    With DirectCast(DesignerForm, frmReportQueryFilter).GridField
                        .Cols("FQueryID").DefaultValue = DesignerForm.QueryID
                        For I = 0 To .Rows.Count - 1
                            .Item(I, "FQueryID") = DesignerForm.QueryID
                            .Rows(I).Tag = .ItemState(I)
                            .ItemState(I) = ModifiedStateEnum.NewModified
                        Next
                    End With
                    Cnn.BeginTrans()
                    Try
                        '报表主表
                        Cnn.CopyData("t_r_sql_query", "FQueryID='" & EasyFC.SQLEncode(oldID) & "' And FQueryType=2", "FQueryID", DesignerForm.QueryID)
                        ' As for queries, the update runs before the save. The FIndex maximum
                        ' covers every row under the parent, whatever its type.
                        Cnn.Execute("Update t_r_sql_query set FQueryName='" & EasyFC.SQLEncode(DesignerForm.QueryName) & "',FParentID=" & frmAs.txtParentCode.Value(True) & _
                            ",FComment='" & EasyFC.SQLEncode(frmAs.txtComment.Text) & "',FIndex=" & Cnn.GetSingleValue("Select IsNull(Max(FIndex),0)+1 from t_r_sql_query where FParentID=" & frmAs.txtParentCode.Value(True)) & _
                            " Where FQueryID='" & EasyFC.SQLEncode(DesignerForm.QueryID) & "' And FQueryType=2")
                        ' SaveQueryFilter runs after the header row already has its new name and
                        ' place.
                        ModReportData.SaveQueryFilter(DesignerForm, Cnn)
                        Cnn.CommitTrans()
                        DesignerForm.DataLocked = False
                        DesignerForm.Text = "查询条件-" & DesignerForm.QueryID & "-" & DesignerForm.QueryName
                        ' Filter locks use the "2-" prefix, so a filter with code Q01 is locked as
                        ' "2-Q01" and never clashes with query "1-Q01".
                        EasyUser.UnLockData("t_r_sql_query", "2-" & oldID)
                        EasyUser.LockData("t_r_sql_query", "2-" & DesignerForm.QueryID, Nothing)
                        MsgBox("另存为成功！", MsgBoxStyle.Information, "提示")
                        MainWin.frmRoot.Grid.RefreshData()
                    Catch ex As System.Exception
                        Cnn.RollbackTrans()
                        '回滚原数据
                        '字段表
                        With DirectCast(DesignerForm, frmReportQueryFilter).GridField
                            .Cols("FQueryID").DefaultValue = oldID
                            For I = 0 To .Rows.Count - 1
                                .Item(I, "FQueryID") = oldID
                                .ItemState(I) = .Rows(I).Tag
                            Next
                        End With
                        MsgBox("另存为出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                        DesignerForm.QueryID = oldID : DesignerForm.QueryName = oldName
                    End Try
                    MainWin.stbState.Text = "就绪"
                End If
                frmAs.Dispose() : frmAs = Nothing
#End Region
            Case TypeOf DesignerForm Is frmReportParameter
#Region "查询参数表..."
                Dim frmAs As frmReportParameterSaveAs
                frmAs = New frmReportParameterSaveAs
                ' The parameter set keeps the designer's query type. It is part of every row
                ' filter and of the lock key; type 2 with code P01 gives "2-P01".
                frmAs.QueryType = DesignerForm.QueryType
                ' Parameter sets live in t_r_sql_para. The query type is appended unquoted, so the
                ' filter compares it as a number.
                frmAs.ParentID = Cnn.GetSingleValue("Select IsNull(FParentID,0) from t_r_sql_para Where FQueryID='" & EasyFC.SQLEncode(DesignerForm.QueryID) & "' And FQueryType=" & DesignerForm.QueryType)
                If frmAs.ShowDialog() = DialogResult.OK Then
                    Dim oldID As String, oldName As String, I As Integer
                    oldID = DesignerForm.QueryID : oldName = DesignerForm.QueryName
                    DesignerForm.QueryID = Trim(frmAs.txtQueryID.Text)
                    ' Only the code and name change. QueryType stays as it was, so the copy keeps
                    ' the same type.
                    DesignerForm.QueryName = Trim(frmAs.txtQueryName.Text)
                    MainWin.stbState.Text = "正在另存为查询参数表..."
                    '字段表
                    With DirectCast(DesignerForm, frmReportParameter).GridField
                        ' The single field grid is retargeted by FQueryID and its rows are marked
                        ' new, with their states parked in Tag for the rollback.
                        .Cols("FQueryID").DefaultValue = DesignerForm.QueryID
                        For I = 0 To .Rows.Count - 1
                            .Item(I, "FQueryID") = DesignerForm.QueryID
                            .Rows(I).Tag = .ItemState(I)
                            .ItemState(I) = ModifiedStateEnum.NewModified
                        Next
                    End With
                    Cnn.BeginTrans()
                    Try
                        ' Only rows of this query type are copied. A parameter set with the same
                        ' code but a different type is left alone.
                        Cnn.CopyData("t_r_sql_para", "FQueryID='" & EasyFC.SQLEncode(oldID) & "' And FQueryType=" & DesignerForm.QueryType, "FQueryID", DesignerForm.QueryID)
                        ' The FIndex maximum here covers t_r_sql_para rows under the chosen parent
                        ' with no type filter, while the Where clause targets only the copy of
                        ' this type.
                        Cnn.Execute("Update t_r_sql_para set FQueryName='" & EasyFC.SQLEncode(DesignerForm.QueryName) & "',FParentID=" & frmAs.txtParentCode.Value(True) & _
                            ",FComment='" & EasyFC.SQLEncode(frmAs.txtComment.Text) & "',FIndex=" & Cnn.GetSingleValue("Select IsNull(Max(FIndex),0)+1 from t_r_sql_para where FParentID=" & frmAs.txtParentCode.Value(True)) & _
                            " Where FQueryID='" & EasyFC.SQLEncode(DesignerForm.QueryID) & "' And FQueryType=" & DesignerForm.QueryType)
                        ' SavePara writes the parameter design after the header row has its new
                        ' name and place.
                        ModReportData.SavePara(DesignerForm, Cnn)
                        Cnn.CommitTrans()
                        DesignerForm.DataLocked = False
                        DesignerForm.Text = "查询参数表-" & DesignerForm.QueryID & "-" & DesignerForm.QueryName
                        EasyUser.UnLockData("t_r_sql_para", DesignerForm.QueryType & "-" & oldID)
                        EasyUser.LockData("t_r_sql_para", DesignerForm.QueryType & "-" & DesignerForm.QueryID, Nothing)
                        MsgBox("另存为成功！", MsgBoxStyle.Information, "提示")
                        MainWin.frmRoot.Grid.RefreshData()
                    Catch ex As System.Exception
                        Cnn.RollbackTrans()
                        '回滚原数据
                        '字段表
                        With DirectCast(DesignerForm, frmReportParameter).GridField
                            ' On failure the field grid gets the old code back in its default and
                            ' its rows, and each row gets back its parked state.
                            .Cols("FQueryID").DefaultValue = oldID
                            For I = 0 To .Rows.Count - 1
                                .Item(I, "FQueryID") = oldID
                                .ItemState(I) = .Rows(I).Tag
                            Next
                        End With
                        MsgBox("另存为出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                        DesignerForm.QueryID = oldID : DesignerForm.QueryName = oldName
                    End Try
                    MainWin.stbState.Text = "就绪"
                End If
                frmAs.Dispose() : frmAs = Nothing
#End Region
            Case TypeOf DesignerForm Is frmPrintDesigner
#Region "打印模板..."
                Dim frmAs As frmPrintSaveAs
                frmAs = New frmPrintSaveAs
                ' FormatClass goes to the dialog and, below, decides whether the parent takes part
                ' in the row filter and the lock key.
                frmAs.FormatClass = DesignerForm.FormatClass
                ' The parent is taken from the designer rather than asked of the database, so the
                ' copy stays under the same parent.
                frmAs.ParentID = DesignerForm.ParentID
                If frmAs.ShowDialog() = DialogResult.OK Then
                    Dim oldFormatID As String, oldFormatName As String
                    oldFormatID = DesignerForm.FormatID : oldFormatName = DesignerForm.FormatName
                    ' Only the code and name change. FormatClass and ParentID stay, so the copy
                    ' keeps its class and parent.
                    DesignerForm.FormatID = Trim(frmAs.txtFormatID.Text)
                    DesignerForm.FormatName = Trim(frmAs.txtFormatName.Text)
                    MainWin.stbState.Text = "正在另存为打印模板..."
                    ' No grid state is changed in this branch, so the transaction opens right
                    ' after the code and name are switched.
                    Cnn.BeginTrans()
                    Try
                        ' Class 3 templates are keyed without FParentID; every other class is
                        ' limited to the parent. The Update below uses the same condition so it
                        ' hits the copied row.
                        Cnn.CopyData("t_pnt_form", "FClass=" & DesignerForm.FormatClass & IIf(DesignerForm.FormatClass = 3, "", " And FParentID='" & EasyFC.SQLEncode(DesignerForm.ParentID) & "'") & " And FFormatID='" & EasyFC.SQLEncode(oldFormatID) & "'", "FFormatID", DesignerForm.FormatID)
                        ' The design is saved under the new code between the row copy and the
                        ' update.
                        ModPrintDesign.SaveTemplate(DesignerForm, Cnn)
                        ' The copy is always saved as not default and visible, whatever the source
                        ' had. Print templates get no FIndex.
                        Cnn.Execute("Update t_pnt_form set FFormatName='" & EasyFC.SQLEncode(DesignerForm.FormatName) & "',FDefault=0,FVisible=1,FComment='" & EasyFC.SQLEncode(frmAs.txtComment.Text) & "' Where FClass=" & DesignerForm.FormatClass & IIf(DesignerForm.FormatClass = 3, "", " And FParentID='" & EasyFC.SQLEncode(DesignerForm.ParentID) & "'") & " And FFormatID='" & EasyFC.SQLEncode(DesignerForm.FormatID) & "'")
                        Cnn.CommitTrans()
                        DesignerForm.DataLocked = False
                        ' IIf adds the parent name and a dash only when the name is non-empty.
                        ' Parent name Sales, code F1 and name A give "打印模板-Sales-F1-A"; an empty
                        ' parent name gives "打印模板-F1-A".
                        DesignerForm.Text = "打印模板-" & IIf(DesignerForm.ParentName <> "", DesignerForm.ParentName & "-", "") & DesignerForm.FormatID & "-" & DesignerForm.FormatName
                        ' The lock key joins class, parent and code with no separator. Class 1,
                        ' parent B01 and code F1 give "1B01F1"; class 3 skips the parent, giving
                        ' "3F1".
                        EasyUser.UnLockData("t_pnt_form", DesignerForm.FormatClass & IIf(DesignerForm.FormatClass = 3, "", DesignerForm.ParentID) & oldFormatID)
                        EasyUser.LockData("t_pnt_form", DesignerForm.FormatClass & IIf(DesignerForm.FormatClass = 3, "", DesignerForm.ParentID) & DesignerForm.FormatID, Nothing)
                        MsgBox("另存为成功！", MsgBoxStyle.Information, "提示")
                        MainWin.frmRoot.Grid.RefreshData()
                    Catch ex As System.Exception
                        Cnn.RollbackTrans()
                        MsgBox("另存为出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                        ' Only the code and name need restoring, because FormatClass and ParentID
                        ' were never changed.
                        DesignerForm.FormatID = oldFormatID : DesignerForm.FormatName = oldFormatName
                    End Try
                End If
                ' This runs outside the If, so the status bar is also reset when the dialog is
                ' cancelled.
                MainWin.stbState.Text = "就绪"
                frmAs.Dispose() : frmAs = Nothing
#End Region
            ' Navigation layers copy one header row in t_menu_nvg_layer, and SaveLayer writes the
            ' layer design under the new code.
            Case TypeOf DesignerForm Is frmNvgLayerDesigner
#Region "导航图例..."
                Dim frmAs As frmNvgLayerSaveAs
                frmAs = New frmNvgLayerSaveAs
                ' IsNull makes a missing parent reach the dialog as 0.
                frmAs.ParentID = Cnn.GetSingleValue("Select IsNull(FParentID,0) from t_menu_nvg_layer Where FLayerID='" & EasyFC.SQLEncode(DesignerForm.LayerID) & "'")
                If frmAs.ShowDialog() = DialogResult.OK Then
                    Dim oldID As String, oldName As String
                    oldID = DesignerForm.LayerID : oldName = DesignerForm.LayerName
                    DesignerForm.LayerID = Trim(frmAs.txtID.Text)
                    DesignerForm.LayerName = Trim(frmAs.txtName.Text)
                    MainWin.stbState.Text = "正在另存为图形导航层..."
                    Cnn.BeginTrans()
                    Try
                        ' The order is: header copy, then SaveLayer, then the name and parent
                        ' update. No grids were changed, so a failure only needs the code and name
                        ' restored.
                        Cnn.CopyData("t_menu_nvg_layer", "FLayerID='" & EasyFC.SQLEncode(oldID) & "'", "FLayerID", DesignerForm.LayerID)
                        ModNvgLayerDesign.SaveLayer(DesignerForm, Cnn)
                        Cnn.Execute("Update t_menu_nvg_layer set FLayerName='" & EasyFC.SQLEncode(DesignerForm.LayerName) & "',FParentID=" & frmAs.txtParentCode.Value(True) & _
                           ",FComment='" & EasyFC.SQLEncode(frmAs.txtComment.Text) & "',FIndex=" & Cnn.GetSingleValue("Select IsNull(Max(FIndex),0)+1 from t_menu_nvg_layer where FParentID=" & frmAs.txtParentCode.Value(True)) & _
                           " Where FLayerID='" & EasyFC.SQLEncode(DesignerForm.LayerID) & "'")
                        Cnn.CommitTrans()
                        DesignerForm.DataLocked = False
                        ' The caption follows the pattern of the other branches, for example
                        ' "图形导航层-L02-Floor" for code L02 named Floor.
                        DesignerForm.Text = "图形导航层-" & DesignerForm.LayerID & "-" & DesignerForm.LayerName
                        ' Layer lock keys are the bare layer code, released for the old code and
                        ' taken for the new one only after the commit.
                        EasyUser.UnLockData("t_menu_nvg_layer", oldID)
                        EasyUser.LockData("t_menu_nvg_layer", DesignerForm.LayerID, Nothing)
                        MsgBox("另存为成功！", MsgBoxStyle.Information, "提示")
                        MainWin.frmRoot.Grid.RefreshData()
                    Catch ex As System.Exception
                        Cnn.RollbackTrans()
                        MsgBox("另存为出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                        DesignerForm.LayerID = oldID : DesignerForm.LayerName = oldName
                    End Try
                End If
                ' As in the print branch, the status reset sits outside the If, so it also runs
                ' when the dialog is cancelled.
                MainWin.stbState.Text = "就绪"
                ' The dialog is disposed after both OK and Cancel, closing the last branch in the
                ' same way as the others.
                frmAs.Dispose() : frmAs = Nothing
#End Region
        End Select
    End Sub

End Module
