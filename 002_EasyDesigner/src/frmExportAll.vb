''' <summary>
''' Exports every design object of the checked kinds, one file per object, into a folder (the
''' Export* routines of ModData); the file name is the kind, the code and the file type.
''' </summary>
Public Class frmExportAll
    Inherits System.Windows.Forms.Form

    Friend WithEvents lstKinds As System.Windows.Forms.CheckedListBox
    Friend WithEvents txtFolder As System.Windows.Forms.TextBox
    Friend WithEvents btnFolder As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button

    ''' <summary>
    ''' Each entry is both the caption in the list and a Select Case key in btnOk_Click, so renaming
    ''' one means renaming the other.
    ''' </summary>
    Private Shared ReadOnly Kinds() As String = {"单据模板", "报表", "数据查询", "查询条件", "查询参数", "打印模板", "基础资料", "辅助资料", "图形导航层"}

    Public Sub New()
        MyBase.New()
        Me.lstKinds = New System.Windows.Forms.CheckedListBox
        Me.txtFolder = New System.Windows.Forms.TextBox
        Me.btnFolder = New System.Windows.Forms.Button
        Me.lstKinds.CheckOnClick = True
        Me.lstKinds.Items.AddRange(Kinds)
        Me.lstKinds.Size = New System.Drawing.Size(220, 170)
        Me.txtFolder.Size = New System.Drawing.Size(190, 21)
        Me.btnFolder.SetBounds(296, 196, 30, 21)
        Me.btnFolder.Text = "..."
        ModDesign.AddDialogLine(Me, "导出内容：", Me.lstKinds, 12)
        ModDesign.AddDialogLine(Me, "导出到：", Me.txtFolder, 196)
        Me.Controls.Add(Me.btnFolder)
        Me.btnOk = ModDesign.AddDialogButtons(Me, "全部导出", 340, 262)
    End Sub

    Private Sub btnFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFolder.Click
        Using dlg As New FolderBrowserDialog
            If dlg.ShowDialog(Me) = DialogResult.OK Then txtFolder.Text = dlg.SelectedPath
        End Using
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' The folder must already exist, because it is not created here and FileName combines
        ' txtFolder.Text into every target path.
        If Trim(txtFolder.Text) = "" OrElse Not IO.Directory.Exists(txtFolder.Text) Then
            MsgBox("请指定导出的文件夹！", MsgBoxStyle.Exclamation, "提示")
            Exit Sub
        End If
        ' Only objects whose Export routine returned True are counted, so objects that fail to
        ' export are left out of the total in the final message.
        Dim Count As Integer
        For Each Kind As String In lstKinds.CheckedItems
            ' DoEvents lets the status bar repaint between kinds, because the whole export runs
            ' inside this click handler.
            MainWin.stbState.Text = "正在导出" & Kind & "..."
            Application.DoEvents()
            Select Case Kind
                Case "单据模板"
                    ' Only templates with FClass of zero or more are exported.
                    For Each dr As DataRow In Cnn.GetDataTable("Select FTemplateID from t_m_form Where FClass>=0").Rows
                        If ModData.ExportBillTemplate(FileName("单据", dr(0), "btm"), dr(0)) Then Count += 1
                    Next
                Case "报表"
                    For Each dr As DataRow In Cnn.GetDataTable("Select FReportID from t_r_main").Rows
                        If ModData.ExportReport(FileName("报表", dr(0), "rpt"), dr(0)) Then Count += 1
                    Next
                Case "数据查询"
                    For Each dr As DataRow In Cnn.GetDataTable("Select FQueryID from t_r_sql_query Where FQueryType=1").Rows
                        If ModData.ExportQuery(FileName("查询", dr(0), "qry"), dr(0)) Then Count += 1
                    Next
                Case "查询条件"
                    For Each dr As DataRow In Cnn.GetDataTable("Select FQueryID from t_r_sql_query Where FQueryType=2").Rows
                        ' Filters and queries share the qry extension, but their kind prefixes
                        ' differ, so their files do not overwrite each other.
                        If ModData.ExportQueryFilter(FileName("查询条件", dr(0), "qry"), dr(0)) Then Count += 1
                    Next
                Case "查询参数"
                    ' A parameter set is keyed by query type and query ID together, so both go
                    ' into the name: type 1 and ID 5 give a file name ending in "-1-5.para".
                    For Each dr As DataRow In Cnn.GetDataTable("Select FQueryType,FQueryID from t_r_sql_para").Rows
                        If ModData.ExportPara(FileName("参数", dr(0) & "-" & dr(1), "para"), dr(0), dr(1)) Then Count += 1
                    Next
                Case "打印模板"
                    For Each dr As DataRow In Cnn.GetDataTable("Select FClass,FParentID,FFormatID from t_pnt_form").Rows
                        ' FParentID is passed with & "" so that a NULL parent reaches
                        ' ExportPrintFormat as an empty string.
                        If ModData.ExportPrintFormat(FileName("打印", dr(0) & "-" & dr(1) & "-" & dr(2), "ptm"), dr(0), dr(1) & "", dr(2)) Then Count += 1
                    Next
                Case "基础资料"
                    For Each dr As DataRow In Cnn.GetDataTable("Select FItemClassID from t_ItemClass").Rows
                        If ModData.ExportBasic(FileName("基础资料", dr(0), "bas"), dr(0)) Then Count += 1
                    Next
                Case "辅助资料"
                    For Each dr As DataRow In Cnn.GetDataTable("Select FTypeID from t_SubMesType").Rows
                        If ModData.ExportAssistant(FileName("辅助资料", dr(0), "ass"), dr(0)) Then Count += 1
                    Next
                Case "图形导航层"
                    For Each dr As DataRow In Cnn.GetDataTable("Select FLayerID from t_menu_nvg_layer").Rows
                        If ModData.ExportNvgLayer(FileName("导航", dr(0), "nvg"), dr(0)) Then Count += 1
                    Next
            End Select
        Next
        ' This runs once all checked kinds are processed; with nothing checked, the message
        ' reports 0 files.
        MainWin.stbState.Text = "就绪"
        MsgBox("导出完毕，共导出 " & Count & " 个文件。", MsgBoxStyle.Information, "提示")
        Me.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' The file for one object; characters a file name cannot hold become "_".
    ''' </summary>
    Private Function FileName(ByVal Kind As String, ByVal ID As Object, ByVal Ext As String) As String
        ' The ID is joined as text, so kind "报表" and ID 12 give "报表-12" before invalid characters
        ' are replaced.
        Dim n As String = Kind & "-" & ID
        ' Each invalid file-name character, such as "/" or ":" inside a code, becomes "_". Two
        ' codes that differ only in such characters therefore map to the same file name.
        For Each c As Char In IO.Path.GetInvalidFileNameChars
            n = n.Replace(c, "_"c)
        Next
        Dim f As String = IO.Path.Combine(txtFolder.Text, n & "." & Ext)
        ' An existing file is deleted first, so a rerun replaces earlier exports. Within a single
        ' run, a later object with the same cleaned name replaces an earlier one.
        If IO.File.Exists(f) Then IO.File.Delete(f)
        Return f
    End Function

End Class
