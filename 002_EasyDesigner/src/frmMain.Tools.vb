''' <summary>
''' The Tools menu of the main window: the design tools that are not objects of the root browser
''' (event scripts, OA document types and functions, bill relations, skins, system parameters, the
''' authentication mode, the development log, SQL Server objects, view mappings and custom tables).
''' </summary>
Partial Public Class frmMain

    ''' <summary>
    ''' Each command is registered in C1CommandHolder1 before it is linked into a menu, and the
    ''' tools appear in the order of the AddTool calls.
    ''' </summary>
    Private Sub AddToolsMenu()
        Dim mnuTools As New C1.Win.C1Command.C1CommandMenu
        mnuTools.Text = "工具(&T)"
        mnuTools.Name = "mnuTools"
        C1CommandHolder1.Commands.Add(mnuTools)
        AddTool(mnuTools, "重建事件脚本(&B)", AddressOf ToolBuildScript)
        AddTool(mnuTools, "OA文档类型及审批流程(&D)...", Sub() ShowTool(New frmDocInfo))
        AddTool(mnuTools, "OA功能(&F)...", Sub() ShowTool(New frmFunction))
        AddTool(mnuTools, "单据关联及数据同步(&R)...", Sub() ShowTool(New frmRelMgr))
        AddTool(mnuTools, "项目关联项设置(&P)...", Sub() ShowTool(New frmBillRelationSet))
        AddTool(mnuTools, "皮肤管理(&K)...", Sub() ShowTool(New frmSkinsMgr))
        AddTool(mnuTools, "添加语言对象(&G)...", Sub() ShowTool(New frmLanguageObjectEdit With {.EditMode = Easy.Win.EasyUser.DBKeyAddOrEdit.Add}))
        AddTool(mnuTools, "语言对象排序(&O)...", Sub() ShowTool(New frmLanguageObjectSort))
        AddTool(mnuTools, "导出语言包(&N)...", Sub() ShowTool(New frmLanguageExportOption))
        AddTool(mnuTools, "系统参数(&S)...", Sub() ShowTool(New frmSysParaMgr))
        AddTool(mnuTools, "系统认证方式(&A)...", Sub() ShowTool(New frmRegisterTypeSet))
        AddTool(mnuTools, "开发日志(&L)...", Sub() ShowTool(New frmDevelopLog))
        AddTool(mnuTools, "存储过程、函数、触发器及视图管理(&Q)...", Sub() ShowTool(New frmSQLSPMgr))
        AddTool(mnuTools, "视图映射(&V)...", Sub() ShowTool(New frmViewMappingMgr))
        AddTool(mnuTools, "自定义表(&U)...", AddressOf ToolCustomTable)
        ' Before the Help menu.
        C1MainMenu1.CommandLinks.Insert(C1MainMenu1.CommandLinks.Count - 1, New C1.Win.C1Command.C1CommandLink(mnuTools))
    End Sub

    ''' <summary>
    ''' Every tool runs through this wrapper, so an exception thrown by any tool is shown as a
    ''' message box instead of escaping the click event.
    ''' </summary>
    Private Sub AddTool(ByVal Menu As C1.Win.C1Command.C1CommandMenu, ByVal Text As String, ByVal Action As Action)
        Dim cmd As New C1.Win.C1Command.C1Command
        cmd.Text = Text
        C1CommandHolder1.Commands.Add(cmd)
        AddHandler cmd.Click, Sub(sender As Object, e As C1.Win.C1Command.ClickEventArgs)
                                  Try
                                      Action()
                                  Catch ex As Exception
                                      MsgBox(ex.Message, MsgBoxStyle.Exclamation, "提示")
                                  End Try
                              End Sub
        Menu.CommandLinks.Add(New C1.Win.C1Command.C1CommandLink(cmd))
    End Sub

    ''' <summary>
    ''' The tool opens modally with the main window as owner and is disposed after it closes, so
    ''' each menu click needs a new form instance.
    ''' </summary>
    Private Sub ShowTool(ByVal frm As Form)
        frm.StartPosition = FormStartPosition.CenterParent
        frm.ShowDialog(Me)
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' Registers a table of the program's database as a custom table (t_CustomTable) and opens its
    ''' fields, which the bill designer's object builder reads.
    ''' </summary>
    Private Sub ToolCustomTable()
        Dim frm As New frmDBTableGet
        frm.StartPosition = FormStartPosition.CenterParent
        If frm.ShowDialog(Me) = DialogResult.OK Then
            ' The new ID is max+1, or 1 when the table is empty. FIndex takes the same value, so a
            ' new table gets the highest index.
            Dim TableID As Integer = Cnn.GetSingleValue("Select isnull(max(FTableID),0)+1 from t_CustomTable")
            Dim Paras As New Easy.Win.EasyDBConnection.ParameterCollection
            Paras.Add("@ID", TableID, SqlDbType.Int)
            Paras.Add("@Name", frm.cmbTable.Text, SqlDbType.NVarChar)
            ' The table is registered with system 0, parent 0 and an empty comment.
            Cnn.Execute("Insert into t_CustomTable(FTableID,FSystemID,FParentID,FSQLTableName,FIndex,FComment) values(@ID,0,0,@Name,@ID,'')", Paras)
            Dim Fields As New frmReportCustomDBInfoEdit
            Fields.TableID = TableID
            ' The field editor opens only after the insert, for the new TableID.
            ShowTool(Fields)
        End If
        ' The picker is disposed whether or not a table was chosen.
        frm.Dispose()
    End Sub

    Private Sub ToolBuildScript()
        ' The rebuild runs only after the user answers Yes.
        If MsgBox("重新生成并保存所有事件脚本？", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "提示") <> MsgBoxResult.Yes Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        ' Finally restores the cursor even when the build fails. The exception then reaches
        ' AddTool's handler, and the success message is skipped.
        Try
            ModData.BuildAndSaveScript()
        Finally
            Me.Cursor = Cursors.Default
        End Try
        MsgBox("事件脚本已生成！", MsgBoxStyle.Information, "提示")
    End Sub

End Class
