''' <summary>
''' Saving of the parameter-table designer from the main window (its Save and Save All commands
''' call Save on the active designer).
''' </summary>
Partial Class frmReportParameter

    ''' <summary>Saves the parameter table in one transaction; False with a message when it fails.</summary>
    Public Function Save() As Boolean
        ModMain.MainWin.stbState.Text = "正在保存查询参数..."
        ModMain.Cnn.BeginTrans()
        Try
            ModReportData.SavePara(Me, ModMain.Cnn)
            ModMain.Cnn.CommitTrans()
            Save = True
        Catch ex As Exception
            ModMain.Cnn.RollbackTrans()
            MsgBox("保存查询参数出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
        End Try
        ModMain.MainWin.stbState.Text = "就绪"
    End Function

End Class
