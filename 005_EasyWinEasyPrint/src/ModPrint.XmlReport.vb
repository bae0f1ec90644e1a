' Renders XML-defined C1 reports from a DataTable and either previews or prints them. RenderReport
' gets the report definition from the t_pnt_form table, looked up by class, parent and format IDs,
' or from a file on disk. It pads the data with blank rows up to the configured print row count,
' turns fields with a Chinese amount format into amount text, and renders into the module-level
' C1Report object. PreviewXML and PrintXML check registration and installed printers, store the
' print IDs in module state, and call RenderReport with class -1 and a file name while a splash
' form shows. They then reload the default scheme from the local config, render again, and show or
' print the document.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Math
Imports System.IO
Imports Microsoft.Office.Interop
Imports C1.Win.C1Command
Imports C1.C1Excel
Imports C1.Win.C1FlexGrid
Imports C1.C1PrintDocument
Imports C1.Win.C1PrintPreview
Imports C1.Win.C1Report
Imports Easy
Imports Easy.Win
Imports Easy.Win.MiriBex
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyWhere

Partial Module ModPrint

    ''' <summary>
    ''' Returns True only when Render completes; every earlier exit shows a message box and returns
    ''' False. ReportName is ByRef, so on the database path an empty name comes back filled with the
    ''' stored FXmlReportName.
    ''' </summary>
    Private Function RenderReport(ByVal ClassID As PrintTemplateClassEnum, ByVal ParentID As String, ByVal FormatID As String, ByVal RecordSource As DataTable, Optional ByVal ReportDefinitionXmlFileName As String = "", Optional ByRef ReportName As String = "") As Boolean
        '2012年4月21日 修改，增加从单据定义文件中调用报表定义的功能
        Dim SQL As String
        Dim doc1 As Xml.XmlDocument
        Dim rowSource As DataRow
        Dim PrintRows As Integer
        Dim iRow As Integer
        Dim iCol As Integer
        Dim vstrFormat As String
        Dim varValue As Object
        RenderReport = False
        ' An empty file name selects the database path; the Other class matches on FClass and
        ' FFormatID only and ignores ParentID.
        If ReportDefinitionXmlFileName = "" Then '非使用打印定义文件
            If ClassID = PrintTemplateClassEnum.Other Then
                SQL = "Select FXmlDocument,FXmlReportName from t_pnt_form Where FClass=" & CStr(ClassID) & " And FFormatID='" & Replace(FormatID, "'", "''") & "'"
            Else
                SQL = "Select FXmlDocument,FXmlReportName from t_pnt_form Where FClass=" & CStr(ClassID) & " And FParentID='" & Replace(ParentID, "'", "''") & "' And FFormatID='" & Replace(FormatID, "'", "''") & "'"
            End If
            ' No matching row gives the missing print definition message and a False result.
            rowSource = CnnMain.GetSingleRow(SQL)
            If Not rowSource Is Nothing Then
                ' A name passed in by the caller takes precedence over the stored one.
                If ReportName = "" Then ReportName = CStr(rowSource.Item("FXmlReportName"))    '若没有传入报表名则使用默认的，若传入报表名则不使用默认的
                '调用该方法时检查报表名字
                If Trim(ReportName) = "" Then
                    MsgBox("请指定报表名称！", MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                    Exit Function
                End If

                doc1 = New Xml.XmlDocument
                ' With no resolver the document does not fetch external resources, such as DTDs,
                ' while parsing.
                doc1.XmlResolver = Nothing
                doc1.LoadXml(CStr(rowSource.Item("FXmlDocument")))
                ' The row's table is disposed once its XML string has been loaded, because nothing
                ' else reads it.
                rowSource.Table.Dispose()
                rowSource = Nothing
            Else
                MsgBox("缺少打印定义信息！", MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                Exit Function
            End If
        ElseIf File.Exists(ReportDefinitionXmlFileName) Then '2012年6月9日 生成到内存中的Xml数据库过大会影响性能，暂且直接从文件中加载
            doc1 = New Xml.XmlDocument
            doc1.XmlResolver = Nothing
            doc1.Load(ReportDefinitionXmlFileName)
        Else '2012年6月9日 提示文件不存在
            MsgBox("报表定义文件：" & ReportDefinitionXmlFileName & "不存在，请检查！", MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If

        ' This lookup always uses the IDs passed in; PreviewXML and PrintXML pass -1 and empty
        ' strings.
        PrintRows = CInt(CnnMain.GetSingleValue("Select FPrintRows from t_pnt_ctl_grid Where FClass=" & CStr(ClassID) & " And FParentID='" & Replace(ParentID, "'", "''") & "' And FFormatID='" & Replace(FormatID, "'", "''") & "' And FGridID=0"))        'GridID对应于单据打印界面中的第几个GRID，主表为0
        If PrintRows > 0 Then
            ' Blank rows are added to the caller's own DataTable, for example PrintRows 10 with 3
            ' data rows adds 7. If the table already holds 10 or more rows, the loop runs zero
            ' times.
            For iRow = 1 To PrintRows - RecordSource.Rows.Count
                RecordSource.Rows.Add(RecordSource.NewRow)
            Next iRow
        End If

        Try
            ' Load picks the named report out of the definition, which may hold several reports.
            C1Report.Load(doc1, ReportName) '保存报表定义到C1Report对象中
            C1Report.DataSource.Recordset = RecordSource  '将记录集传入对象中


            '打印中文大小写金额 2010年3月1日
            For iCol = 0 To C1Report.Fields.Count - 1
                ' A field whose Format starts with the four characters 中文金额 becomes an
                ' amount-in-words field. The rest of the Format, minus its first and last
                ' characters, is an optional format string. For example, 中文金额(0.00) leaves (0.00),
                ' then 0.00, so 1234.5 formats as 1234.50 before Val and ToRMB.
                vstrFormat = Strings.Left(C1Report.Fields(iCol).Format, 4)
                If vstrFormat = "中文金额" Then
                    vstrFormat = Mid(C1Report.Fields(iCol).Format, 5)
                    If vstrFormat <> "" Then vstrFormat = Mid(vstrFormat, 2, Len(vstrFormat) - 2)
                    If vstrFormat <> "" Then
                        varValue = Format(C1Report.Fields(iCol).Value, vstrFormat)
                    Else
                        varValue = C1Report.Fields(iCol).Value
                    End If
                    ' Format is cleared so the report does not apply the amount pattern again to
                    ' the converted text.
                    C1Report.Fields(iCol).Format = ""
                    C1Report.Fields(iCol).Value = EasyFC.ToRMB(Val(varValue), False) '转大写金额 2010年3月1日
                End If
            Next

            doc1 = Nothing
            ' Rendering comes after the field values are rewritten so that the output shows the
            ' converted amounts.
            C1Report.Render()
            RenderReport = True
        Catch ex As Exception
            doc1 = Nothing
            ' Errors from loading the definition, binding the data or rendering are shown here and
            ' leave the result False.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
        End Try
    End Function

    Public Sub PreviewXML(ByVal PrintID As String, ByVal RecordSource As DataTable, ByVal ReportDefinitionXmlFileName As String, ByVal ReportName As String) '2012年3月25日
        Dim frmNew As frmSplash
        Dim PrintForm As frmPreview
        Dim Cnn As EasyDBConnection
        Dim intRetVal As Integer    '2013年8月6日 过期提示再次显示

        ' An unregistered client whose CheckEnabled result is zero or more sees the About dialog,
        ' then the preview continues.
        If EasyUser.ClientSN = "" Then    '用户不合法，未注册 '2012年2月8日 封装到EasyUser.CheckEnabled中
            intRetVal = EasyUser.CheckEnabled()
            If intRetVal >= 0 Then
                Dim dlg As New FrmAbout
                dlg.ShowDialog()
                dlg.Dispose()
                dlg = Nothing
            End If
        End If

        PrinterNameSendTo = ""

        If System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count = 0 Then
            MsgBox(EasyUser.GetLanguageText("Print.frmPrint.StrFolder.Prompt3", "没有安装打印机！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If

        If ReportDefinitionXmlFileName = "" Then
            MsgBox("缺少报表定义文件！", MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If

        frmNew = New frmSplash
        frmNew.Show()
        frmNew.Refresh()

        ' These module fields record what is being previewed so that later error handling can find
        ' the print job.
        ModPrint.PrintID = PrintID   '2012年5月7日 预览也保存PrintID，用于发生错误时查找
        ModPrint.PrintTypeID = PrintTemplateTypeEnum.XML
        ModPrint.ParentID = ""
        ModPrint.FormatID = ""
        ModPrint.AttachPrintID = ""
        Dim blnRendered As Boolean = False
        Try
            ' Because the file name is non-empty here, RenderReport loads the definition from the
            ' file rather than from t_pnt_form.
            blnRendered = ModPrint.RenderReport(CType(-1, PrintTemplateClassEnum), "", "", RecordSource, ReportDefinitionXmlFileName, ReportName) '2012年3月25日
        Finally
            ' The Finally block closes the splash even when RenderReport throws outside its own
            ' Try, for example while loading the XML file.
            frmNew.Close()
            frmNew.Dispose()
            frmNew = Nothing
        End Try

        If blnRendered AndAlso Not C1Report Is Nothing Then
            PrintForm = New frmPreview
            ' The preview control is bound to C1Report's document, which is rendered again below
            ' after the scheme settings are read.
            PrintForm.C1PrintPreview1.Document = C1Report.Document
            Cnn = New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
            If EasyUser.GetLocalConfigConnection(Cnn) = True Then
                ' ReadProjSetting loads the 默认方案 scheme into ModPrint.doc only when the local
                ' SQLite config connection is available.
                ModPrint.ReadProjSetting(ModPrint.doc, Cnn, "默认方案", "", "")
            End If
            Cnn.Dispose()
            Cnn = Nothing
            C1Report.Render()
            PrintForm.ShowDialog()
            PrintForm.Dispose()
            PrintForm = Nothing
        End If
        ' ResouceDispose runs whether or not rendering succeeded.
        ResouceDispose()
    End Sub
    ''' <summary>
    ''' Same flow as PreviewXML, but it prints directly. When ShowPrinterSettingsDialog is False, no
    ''' dialog is shown and only PrintCopies is applied to the document.
    ''' </summary>
    Public Sub PrintXML(ByVal PrintID As String, ByVal RecordSource As DataTable, ByVal ReportDefinitionXmlFileName As String, ByVal ReportName As String, Optional ByVal ShowPrinterSettingsDialog As Boolean = True) '2012年3月25日
        '打印XML格式
        '2013年7月1日 不显示打印机设置对话框
        Dim frmNew As frmSplash
        Dim dlgPrint As PrintDialog
        Dim Cnn As EasyDBConnection
        Dim intRetVal As Integer

        If EasyUser.ClientSN = "" Then    '用户不合法，未注册
            intRetVal = EasyUser.CheckEnabled()
            If intRetVal >= 0 Then
                Dim dlg As New FrmAbout
                dlg.ShowDialog()
                dlg.Dispose()
                dlg = Nothing
            End If
        End If


        ModPrint.PrinterNameSendTo = ""

        If System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count = 0 Then
            MsgBox(EasyUser.GetLanguageText("Print.frmPrint.StrFolder.Prompt3", "没有安装打印机！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If

        If ReportDefinitionXmlFileName = "" Then
            MsgBox("缺少报表定义文件！", MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If

        dlgPrint = New PrintDialog
        dlgPrint.AllowSomePages = True   '可以修改打印的页数
        dlgPrint.AllowSelection = True   '允许修改打印选择
        If ShowPrinterSettingsDialog = True Then '若未指定不显示对话框
            ' PrinterSettings is a reference type, so the dialog edits the same settings object
            ' held by ModPrint.doc, including the copy count set next.
            dlgPrint.PrinterSettings = ModPrint.doc.PageSettings.PrinterSettings '将ModPrint读取的打印参数给打印对话框，并可在其基础上修改
            dlgPrint.PrinterSettings.Copies = CShort(PrintCopies)    '设置打印份数
            ' Cancelling releases resources and returns before anything is rendered or printed.
            If dlgPrint.ShowDialog() = DialogResult.Cancel Then
                ResouceDispose()
                Exit Sub
            End If
        End If
        frmNew = New frmSplash
        frmNew.Show()
        frmNew.Refresh()    '完成启动窗体内容显示，窗体可能通过修改标题实现内容显示，因此本语句不可少
        ModPrint.PrintID = PrintID   '2012年5月7日 保存PrintID，用于发生错误时查找
        ModPrint.PrintTypeID = PrintTemplateTypeEnum.XML
        Dim blnRendered As Boolean = False
        Try
            blnRendered = RenderReport(CType(-1, PrintTemplateClassEnum), "", "", RecordSource, ReportDefinitionXmlFileName, ReportName)
        Finally
            frmNew.Close()
            frmNew.Dispose()
            frmNew = Nothing
        End Try
        If blnRendered AndAlso Not C1Report Is Nothing Then
            '打印时需要通过C1Report.Document来设置打印份数和打印机，因此对C1Report.Document进行设置
            If ShowPrinterSettingsDialog = True Then
                ' The printer, copies and page range chosen in the dialog are carried over to the
                ' document.
                C1Report.Document.PrinterSettings = dlgPrint.PrinterSettings
            Else
                ' Without the dialog, only the copy count changes on the document's existing
                ' printer settings.
                C1Report.Document.PrinterSettings.Copies = CShort(PrintCopies)
            End If
            Cnn = New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
            If EasyUser.GetLocalConfigConnection(Cnn) = True Then
                ModPrint.ReadProjSetting(ModPrint.doc, Cnn, "默认方案", "", "")
            End If
            Cnn.Dispose()
            Cnn = Nothing
            C1Report.Render()
            ' The document goes straight to the printer, without a preview.
            C1Report.Document.Print()
        End If
        ResouceDispose()
        ' The dialog object is created even when it was not shown, so it is disposed on this path
        ' as well.
        dlgPrint.Dispose()
        dlgPrint = Nothing
    End Sub

End Module
