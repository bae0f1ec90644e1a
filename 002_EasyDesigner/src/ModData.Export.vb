' Exports the definition behind one open designer form to a file the user picks. The single Sub
' checks the run-time type of the form and picks the matching branch. Each branch suggests a file
' name from a kind prefix plus the form's ID and name, then shows a save dialog with that kind's
' extension. It then deletes any file already at the chosen path, sets the status bar, and passes
' the path and form to that kind's export function. Afterwards the status bar is reset, and a
' success box appears only when the export function returned True.
Imports System.IO
Imports Easy.Win.DB
Imports Easy.Win.DB.UFFunction3
Imports Easy.Win.Input
Imports Easy.Win.MainMenu
Imports Easy.Win.EasyGrid.GridDesign

Partial Module ModData

    ''' <summary>
    ''' DesignerForm is typed Object, so members such as TemplateID or QueryName are bound late and
    ''' resolved at run time; each branch reads only the members of the form type it has just
    ''' checked.
    ''' </summary>
    Public Sub Export(ByVal DesignerForm As Object)
        ' Starts as False, so if the form matches none of the branches no export runs and no
        ' success box is shown, though the status bar is still set back to ready at the end.
        Dim m_Result As Boolean
        If TypeOf DesignerForm Is frmBillDesigner Then
            Dim myDialog As SaveFileDialog
            Dim FileName As String
            ' Example: TemplateID "A01" and TemplateName "入库单" give the suggestion "单据-A01 入库单".
            FileName = "单据-" & DesignerForm.TemplateID & " " & DesignerForm.TemplateName
            Dim s() As Char
            ' Any character in this set would make the suggested name unusable in the dialog, so
            ' the name is reduced in two steps.
            s = Path.GetInvalidFileNameChars
            Dim intIndex As Integer
            intIndex = FileName.IndexOfAny(s)
            ' First fallback drops the template name, e.g. a name containing "/" leaves "单据-A01";
            ' if the ID itself still holds an invalid character, the dialog opens with no
            ' suggestion.
            If intIndex >= 0 Then
                FileName = "单据-" & DesignerForm.TemplateID
                intIndex = FileName.IndexOfAny(s)
                If intIndex >= 0 Then
                    FileName = ""
                End If
            End If

            myDialog = New SaveFileDialog
            ' The default extension is added when the user types a name without one, so "abc" is
            ' saved as "abc.btm".
            myDialog.DefaultExt = "btm"
            myDialog.FileName = FileName
            myDialog.Filter = "单据模板文件(*.btm)|*.btm|所有文件(*.*)|*.*"
            ' On Cancel the dialog is disposed and the Sub returns before any file is touched or
            ' the status bar changes.
            If myDialog.ShowDialog = DialogResult.OK Then
                FileName = myDialog.FileName
                myDialog.Dispose()
                myDialog = Nothing
            Else
                myDialog.Dispose()
                myDialog = Nothing
                Exit Sub
            End If

            Try
                ' An existing file at the chosen path is removed before exporting, so the export
                ' function writes to a path that no longer holds an older file.
                Dim myFile As New System.IO.FileInfo(FileName)
                If myFile.Exists = True Then
                    myFile.Delete()
                End If
                myFile = Nothing
            Catch ex As Exception
                MsgBox("删除文件：" & FileName & "出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                Exit Sub
            End Try

            ModMain.MainWin.stbState.Text = "正在导出模板..."

            m_Result = ExportBillTemplate(FileName, Nothing, DesignerForm, False)
        ElseIf TypeOf DesignerForm Is FrmReportStyle1 Or TypeOf DesignerForm Is FrmReportStyle2 Or TypeOf DesignerForm Is FrmReportStyle3 Then
            Dim myDialog As SaveFileDialog
            Dim FileName As String
            ' Report branch mirrors the bill branch but uses ReportID and ReportName with the .rpt
            ' extension.
            FileName = "报表-" & DesignerForm.ReportID & " " & DesignerForm.ReportName
            Dim s() As Char
            s = Path.GetInvalidFileNameChars
            Dim intIndex As Integer
            intIndex = FileName.IndexOfAny(s)
            If intIndex >= 0 Then
                FileName = "报表-" & DesignerForm.ReportID
                intIndex = FileName.IndexOfAny(s)
                If intIndex >= 0 Then
                    FileName = ""
                End If
            End If

            myDialog = New SaveFileDialog
            myDialog.DefaultExt = "rpt"
            myDialog.FileName = FileName
            myDialog.Filter = "报表定义文件(*.rpt)|*.rpt|所有文件(*.*)|*.*"
            If myDialog.ShowDialog = DialogResult.OK Then
                FileName = myDialog.FileName
                myDialog.Dispose()
                myDialog = Nothing
            Else
                myDialog.Dispose()
                myDialog = Nothing
                Exit Sub
            End If

            Try
                Dim myFile As New System.IO.FileInfo(FileName)
                If myFile.Exists = True Then
                    myFile.Delete()
                End If
                myFile = Nothing
            Catch ex As Exception
                MsgBox("删除文件：" & FileName & "出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                Exit Sub
            End Try

            Dim m_ExportStyle As Boolean
            ' Asks whether the grid column settings should go into the file; the Yes or No answer
            ' goes to ExportReport as its last argument.
            If MsgBox("是否导出表格列设置信息？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "提示") = MsgBoxResult.Yes Then
                m_ExportStyle = True
            Else
                m_ExportStyle = False
            End If

            ModMain.MainWin.stbState.Text = "正在导出报表定义..."

            m_Result = ExportReport(FileName, Nothing, DesignerForm, m_ExportStyle)
        ElseIf TypeOf DesignerForm Is frmReportQuery Then
            Dim myDialog As SaveFileDialog
            Dim FileName As String
            FileName = "查询-" & DesignerForm.QueryID & " " & DesignerForm.QueryName
            Dim s() As Char
            s = Path.GetInvalidFileNameChars
            Dim intIndex As Integer
            intIndex = FileName.IndexOfAny(s)
            If intIndex >= 0 Then
                FileName = "查询-" & DesignerForm.QueryID
                intIndex = FileName.IndexOfAny(s)
                If intIndex >= 0 Then
                    FileName = ""
                End If
            End If

            myDialog = New SaveFileDialog
            myDialog.DefaultExt = "qry"
            myDialog.FileName = FileName
            myDialog.Filter = "查询定义文件(*.qry)|*.qry|所有文件(*.*)|*.*"
            If myDialog.ShowDialog = DialogResult.OK Then
                FileName = myDialog.FileName
                myDialog.Dispose()
                myDialog = Nothing
            Else
                myDialog.Dispose()
                myDialog = Nothing
                Exit Sub
            End If

            Try
                Dim myFile As New System.IO.FileInfo(FileName)
                If myFile.Exists = True Then
                    myFile.Delete()
                End If
                myFile = Nothing
            Catch ex As Exception
                MsgBox("删除文件：" & FileName & "出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                Exit Sub
            End Try

            Dim m_ExportStyle As Boolean
            ' As in the report branch, the answer decides whether column settings are passed as
            ' True to the export function.
            If MsgBox("是否导出表格列设置信息？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "提示") = MsgBoxResult.Yes Then
                m_ExportStyle = True
            Else
                m_ExportStyle = False
            End If

            ModMain.MainWin.stbState.Text = "正在导出查询定义..."

            m_Result = ExportQuery(FileName, Nothing, DesignerForm, m_ExportStyle)
        ElseIf TypeOf DesignerForm Is frmReportQueryFilter Then
            Dim myDialog As SaveFileDialog
            Dim FileName As String
            FileName = "查询条件-" & DesignerForm.QueryID & " " & DesignerForm.QueryName
            Dim s() As Char
            s = Path.GetInvalidFileNameChars
            Dim intIndex As Integer
            intIndex = FileName.IndexOfAny(s)
            If intIndex >= 0 Then
                FileName = "查询条件-" & DesignerForm.QueryID
                intIndex = FileName.IndexOfAny(s)
                If intIndex >= 0 Then
                    FileName = ""
                End If
            End If

            myDialog = New SaveFileDialog
            ' Because the extension matches the query branch, the file name prefix is what tells
            ' the two kinds apart.
            myDialog.DefaultExt = "qry"
            myDialog.FileName = FileName
            myDialog.Filter = "查询条件定义文件(*.qry)|*.qry|所有文件(*.*)|*.*"
            If myDialog.ShowDialog = DialogResult.OK Then
                FileName = myDialog.FileName
                myDialog.Dispose()
                myDialog = Nothing
            Else
                myDialog.Dispose()
                myDialog = Nothing
                Exit Sub
            End If

            Try
                Dim myFile As New System.IO.FileInfo(FileName)
                If myFile.Exists = True Then
                    myFile.Delete()
                End If
                myFile = Nothing
            Catch ex As Exception
                MsgBox("删除文件：" & FileName & "出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                Exit Sub
            End Try

            ModMain.MainWin.stbState.Text = "正在导出查询条件定义..."

            m_Result = ExportQueryFilter(FileName, Nothing, DesignerForm)
        ElseIf TypeOf DesignerForm Is frmReportParameter Then
            Dim myDialog As SaveFileDialog
            Dim FileName As String
            FileName = "查询参数-" & DesignerForm.QueryID & " " & DesignerForm.QueryName
            Dim s() As Char
            s = Path.GetInvalidFileNameChars
            Dim intIndex As Integer
            intIndex = FileName.IndexOfAny(s)
            If intIndex >= 0 Then
                FileName = "查询参数-" & DesignerForm.QueryID
                intIndex = FileName.IndexOfAny(s)
                If intIndex >= 0 Then
                    FileName = ""
                End If
            End If

            myDialog = New SaveFileDialog
            myDialog.DefaultExt = "para"
            myDialog.FileName = FileName
            myDialog.Filter = "查询参数定义文件(*.para)|*.para|所有文件(*.*)|*.*"
            If myDialog.ShowDialog = DialogResult.OK Then
                FileName = myDialog.FileName
                myDialog.Dispose()
                myDialog = Nothing
            Else
                myDialog.Dispose()
                myDialog = Nothing
                Exit Sub
            End If

            Try
                Dim myFile As New System.IO.FileInfo(FileName)
                If myFile.Exists = True Then
                    myFile.Delete()
                End If
                myFile = Nothing
            Catch ex As Exception
                MsgBox("删除文件：" & FileName & "出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                Exit Sub
            End Try

            ModMain.MainWin.stbState.Text = "正在导出查询参数定义..."

            ' ExportPara takes an extra numeric argument, passed as 0 here, ahead of the Nothing
            ' and the form.
            m_Result = ExportPara(FileName, 0, Nothing, DesignerForm)
        ElseIf TypeOf DesignerForm Is frmPrintDesigner Then
            Dim myDialog As SaveFileDialog
            Dim FileName As String
            ' ParentID is added with a trailing hyphen only when it is non-empty: ParentID "P1",
            ' FormatID "F2", FormatName "发票" give "打印模板-P1-F2 发票", while an empty ParentID gives
            ' "打印模板-F2 发票".
            FileName = "打印模板-" & IIf(DesignerForm.ParentID <> "", DesignerForm.ParentID & "-", "") & DesignerForm.FormatID & " " & DesignerForm.FormatName
            Dim s() As Char
            s = Path.GetInvalidFileNameChars
            Dim intIndex As Integer
            intIndex = FileName.IndexOfAny(s)
            If intIndex >= 0 Then
                ' The fallback keeps the same ParentID rule and drops only FormatName.
                FileName = "打印模板-" & IIf(DesignerForm.ParentID <> "", DesignerForm.ParentID & "-", "") & DesignerForm.FormatID
                intIndex = FileName.IndexOfAny(s)
                If intIndex >= 0 Then
                    FileName = ""
                End If
            End If

            myDialog = New SaveFileDialog
            myDialog.DefaultExt = "ptm"
            myDialog.FileName = FileName
            myDialog.Filter = "打印模板文件(*.ptm)|*.ptm|所有文件(*.*)|*.*"
            If myDialog.ShowDialog = DialogResult.OK Then
                FileName = myDialog.FileName
                myDialog.Dispose()
                myDialog = Nothing
            Else
                myDialog.Dispose()
                myDialog = Nothing
                Exit Sub
            End If

            Try
                Dim myFile As New System.IO.FileInfo(FileName)
                If myFile.Exists = True Then
                    myFile.Delete()
                End If
                myFile = Nothing
            Catch ex As Exception
                MsgBox("删除文件：" & FileName & "出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                Exit Sub
            End Try

            ModMain.MainWin.stbState.Text = "正在导出打印模板..."

            ' ExportPrintFormat takes two placeholder arguments after the numeric 0, both passed
            ' as Nothing from this entry point.
            m_Result = ExportPrintFormat(FileName, 0, Nothing, Nothing, DesignerForm)
        ElseIf TypeOf DesignerForm Is frmNvgLayerDesigner Then
            Dim myDialog As SaveFileDialog
            Dim FileName As String
            FileName = "导航层-" & DesignerForm.LayerID & " " & DesignerForm.LayerName
            Dim s() As Char
            s = Path.GetInvalidFileNameChars
            Dim intIndex As Integer
            intIndex = FileName.IndexOfAny(s)
            If intIndex >= 0 Then
                FileName = "导航层-" & DesignerForm.LayerID
                intIndex = FileName.IndexOfAny(s)
                If intIndex >= 0 Then
                    FileName = ""
                End If
            End If

            myDialog = New SaveFileDialog
            myDialog.DefaultExt = "nvg"
            myDialog.FileName = FileName
            myDialog.Filter = "导航层(*.nvg)|*.nvg|所有文件(*.*)|*.*"
            If myDialog.ShowDialog = DialogResult.OK Then
                FileName = myDialog.FileName
                myDialog.Dispose()
                myDialog = Nothing
            Else
                myDialog.Dispose()
                myDialog = Nothing
                Exit Sub
            End If

            Try
                Dim myFile As New System.IO.FileInfo(FileName)
                If myFile.Exists = True Then
                    myFile.Delete()
                End If
                myFile = Nothing
            Catch ex As Exception
                MsgBox("删除文件：" & FileName & "出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
                Exit Sub
            End Try

            ModMain.MainWin.stbState.Text = "正在导出图形导航层..."

            ' Like the query filter branch, this export takes no column-settings flag.
            m_Result = ExportNvgLayer(FileName, Nothing, DesignerForm)
        End If

        ' Reached after every branch that did not return early, including the case where no branch
        ' matched, so the status bar does not keep a stale exporting message.
        ModMain.MainWin.stbState.Text = "就绪"

        ' Only success is reported here; a False result ends the Sub with no message from this
        ' method.
        If m_Result Then
            MsgBox("导出成功！", MsgBoxStyle.Information, "提示")
        End If
    End Sub

End Module
