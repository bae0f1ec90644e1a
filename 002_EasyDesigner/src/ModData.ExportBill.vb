' Exports one bill template into a new Jet database file: it creates the empty file with ADOX,
' opens it over OleDb, builds the template tables and then fills them. Rows come either straight
' from the main connection Cnn, selected by template ID, or, when a designer form is passed, from
' that form through ModBillDesign.SaveTemplate plus copies from Cnn. In the designer path the
' command and check-expand grids are temporarily marked as new. Their previous row states are
' parked in each row's Tag and put back afterwards, also on failure. Success returns True, and any
' error shows a message and returns False.
Imports System.IO
Imports System.Reflection
Imports System.Data.OleDb
Imports Easy.Win
Imports Easy.Win.DB
Imports Easy.Win.EasyBase
Imports Easy.Win.MiriBex
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyReport
Imports Microsoft.Office.Interop
Imports C1.Win.C1FlexGrid

Partial Module ModData

#Region "..导出模板"


    ''' <summary>
    ''' TemplateID is used only when DesignerForm is Nothing. ExportGridColSetting also copies the
    ''' grid style rows whose IDs match the template.
    ''' </summary>
    Public Function ExportBillTemplate(ByVal FileName As String, Optional ByVal TemplateID As String = Nothing, Optional ByVal DesignerForm As Object = Nothing, Optional ByVal ExportGridColSetting As Boolean = False) As Boolean
        Dim newCat As ADOX.Catalog '创建一个ADOX.Catalog
        Try
            newCat = New ADOX.Catalog
            ' Creates the empty database file. Any failure here shows a message and leaves through
            ' Exit Function, so the result is False.
            newCat.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FileName & ";")
            ' Closing the catalog's connection releases the file before MyCn opens it below.
            newCat.ActiveConnection.Close()
            newCat = Nothing
        Catch ex As Exception
            MsgBox("生成文件" & FileName & "出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            Exit Function
        End Try
        Dim MyCn As New Win.EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.OleDB)
        Dim tblID As Integer, tFormClass As Short
        Dim i As Integer, j As Integer, k As Integer
        ' Set once the open grids' row states are kept in Tag, so the Catch restores only those.
        Dim StatesSaved As Boolean
        Try
            MyCn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & FileName
            MyCn.Open()
            ' Tables are created in the new file before any copy, because every CopyData below
            ' writes into MyCn.
            CreateBillTemplateTable(MyCn)
            If DesignerForm Is Nothing Then
                ' Single quotes are doubled for the SQL literal, so A'1 becomes A''1.
                Dim sqlTemplateID As String = Replace(TemplateID, "'", "''")
                Cnn.CopyData("t_m_form", MyCn, "FTemplateID='" & sqlTemplateID & "'")
                Cnn.CopyData("t_m_ctl_label", MyCn, "FTemplateID='" & sqlTemplateID & "'")
                Cnn.CopyData("t_m_ctl_base", MyCn, "FTemplateID='" & sqlTemplateID & "'")
                Cnn.CopyData("t_m_ctl_grid", MyCn, "FTemplateID='" & sqlTemplateID & "'")
                Cnn.CopyData("t_m_ctl_gridcol", MyCn, "FTemplateID='" & sqlTemplateID & "'")
                Cnn.CopyData("t_m_ctl_image", MyCn, "FTemplateID='" & sqlTemplateID & "'")
                Cnn.CopyData("t_m_ctl_button", MyCn, "FTemplateID='" & sqlTemplateID & "'")
                Cnn.CopyData("t_m_ctl_line", MyCn, "FTemplateID='" & sqlTemplateID & "'")
                Cnn.CopyData("t_m_ctl_tabcontrol", MyCn, "FTemplateID='" & sqlTemplateID & "'")
                Cnn.CopyData("t_m_command", MyCn, "FTemplateID='" & sqlTemplateID & "'")
                Cnn.CopyData("t_m_chkexpand", MyCn, "FTemplateID='" & sqlTemplateID & "'")

                ' The form's class picks which script objects go along. For class 2, rows with
                ' FClass 3 or 13 and this template as FParentID are copied.
                tFormClass = Cnn.GetSingleValue("Select FClass from t_m_form Where FTemplateID='" & sqlTemplateID & "'")
                Cnn.CopyData("t_script_obj", MyCn, "(FClass=" & tFormClass + 1 & " Or FClass=" & tFormClass + 11 & ") And FParentID='" & sqlTemplateID & "'")
                ' The inner query gives the template's update table name, and the outer one maps
                ' that name to its table group. That group's tables and fields are copied next.
                tblID = Cnn.GetSingleValue("Select FGroupID from t_m_DBTable Where FSQLTableName='" & _
                                            Cnn.GetSingleValue("Select FUpdateTableName from t_m_form Where FTemplateID='" & sqlTemplateID & "'") & "'")
                Cnn.CopyData("t_m_DBTable", MyCn, "FGroupID=" & tblID)
                ' Fields are chosen by the same group as the tables copied just above, so the two
                ' stay consistent.
                Cnn.CopyData("t_m_DBField", MyCn, "FTableID In (Select FTableID from t_m_DBTable Where FGroupID=" & tblID & ")")

                If ExportGridColSetting Then
                    ' Grid style rows are keyed by pattern. For example, template ID A1 matches
                    ' 'MiriBex-A1-GridStyle-%'.
                    Cnn.CopyData("t_gridstyleproj", MyCn, "FGridID like 'MiriBex-" & sqlTemplateID & "-GridStyle-%'")
                    Cnn.CopyData("t_gridstyleproj_col", MyCn, "FGridID like 'MiriBex-" & sqlTemplateID & "-GridStyle-%'")
                End If
            Else
                ' Only the form row is copied from Cnn by template here. The open designer itself
                ' is handed to SaveTemplate below.
                Cnn.CopyData("t_m_form", MyCn, "FTemplateID='" & Replace(DesignerForm.TemplateID, "'", "''") & "'")
                ' With no command manager window open, commands are copied from Cnn. Otherwise
                ' every row of the open grid is marked NewModified before SaveTemplate runs, and
                ' its old state is kept in the row's Tag.
                If DesignerForm.frmCmdMgr Is Nothing Then
                    Cnn.CopyData("t_m_Command", MyCn, "FTemplateID='" & Replace(DesignerForm.TemplateID, "'", "''") & "'")
                Else
                    With CType(DesignerForm, frmBillDesigner).frmCmdMgr.Grid
                        For i = 0 To .Rows.Count - 1
                            .Rows(i).Tag = .ItemState(i, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer)
                            .ItemState(i, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer) = Easy.Win.EasyGrid.ModifiedStateEnum.NewModified
                        Next
                    End With
                    ' Tells the Catch that the Tags now hold states to restore.
                    StatesSaved = True
                End If
                If DesignerForm.frmChkExpandSet Is Nothing Then
                    Cnn.CopyData("t_m_chkexpand", MyCn, "FTemplateID='" & Replace(DesignerForm.TemplateID, "'", "''") & "'")
                Else
                    With CType(DesignerForm, frmBillDesigner).frmChkExpandSet.Grid
                        For i = 0 To .Rows.Count - 1
                            .Rows(i).Tag = .ItemState(i, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer)
                            .ItemState(i, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer) = Easy.Win.EasyGrid.ModifiedStateEnum.NewModified
                        Next
                    End With
                    StatesSaved = True
                End If

                ' SaveTemplate writes to MyCn inside a transaction that is committed only if it
                ' returns without an exception.
                MyCn.BeginTrans()
                ModBillDesign.SaveTemplate(DesignerForm, MyCn)
                MyCn.CommitTrans()

                If ExportGridColSetting Then
                    Cnn.CopyData("t_gridstyleproj", MyCn, "FGridID like 'MiriBex-" & Replace(DesignerForm.TemplateID, "'", "''") & "-GridStyle-%'")
                    Cnn.CopyData("t_gridstyleproj_col", MyCn, "FGridID like 'MiriBex-" & Replace(DesignerForm.TemplateID, "'", "''") & "-GridStyle-%'")
                End If

                ' The update table name is read from the designer form rather than from the form
                ' row copied above.
                tblID = Cnn.GetSingleValue("Select FGroupID from t_m_DBTable Where FSQLTableName='" & DesignerForm.UpdateTableName & "'")
                Cnn.CopyData("t_m_DBTable", MyCn, "FGroupID=" & tblID)
                Cnn.CopyData("t_m_DBField", MyCn, "FTableID In (Select FTableID from t_m_DBTable Where FGroupID=" & tblID & ")")
                ' Puts back the states saved in Tag, so the open grids keep the row states they
                ' had before the export.
                If DesignerForm.frmCmdMgr IsNot Nothing Then
                    With CType(DesignerForm, frmBillDesigner).frmCmdMgr.Grid
                        For j = 0 To .Rows.Count - 1
                            .ItemState(j, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer) = CType(.Rows(j).Tag, Easy.Win.EasyGrid.ModifiedStateEnum)
                        Next
                    End With
                End If
                If DesignerForm.frmChkExpandSet IsNot Nothing Then
                    With CType(DesignerForm, frmBillDesigner).frmChkExpandSet.Grid
                        For k = 0 To .Rows.Count - 1
                            .ItemState(k, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer) = CType(.Rows(k).Tag, Easy.Win.EasyGrid.ModifiedStateEnum)
                        Next
                    End With
                End If
            End If
            ' The connection is closed before returning, and the finished file stays on disk.
            MyCn.Close()
            MyCn.Dispose()
            MyCn = Nothing
            Return True
        Catch ex As Exception
            ' Same cleanup as on success. The new file is left on disk even when it was only
            ' partly filled.
            MyCn.Close()
            MyCn.Dispose()
            MyCn = Nothing
            ' Also restores the row states on failure once they were kept in Tag, so a failed export
            ' leaves the open designer grids as they were.
            If StatesSaved Then
                If DesignerForm.frmCmdMgr IsNot Nothing Then
                    With CType(DesignerForm, frmBillDesigner).frmCmdMgr.Grid
                        For k = 0 To .Rows.Count - 1
                            .ItemState(k, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer) = CType(.Rows(k).Tag, Easy.Win.EasyGrid.ModifiedStateEnum)
                        Next
                    End With
                End If
                If DesignerForm.frmChkExpandSet IsNot Nothing Then
                    With CType(DesignerForm, frmBillDesigner).frmChkExpandSet.Grid
                        For k = 0 To .Rows.Count - 1
                            .ItemState(k, Easy.Win.EasyGrid.BufferNameEnum.PrimaryBuffer) = CType(.Rows(k).Tag, Easy.Win.EasyGrid.ModifiedStateEnum)
                        Next
                    End With
                End If
            End If

            ' After the message the function ends without a Return, so it yields False.
            MsgBox("导出模板出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
        End Try
    End Function

#End Region

End Module
