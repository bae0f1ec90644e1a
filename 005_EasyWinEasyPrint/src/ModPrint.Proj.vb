Imports System.Drawing.Printing
Imports C1.C1PrintDocument
Imports C1.Win.C1PrintPreview
Imports C1.Win.C1Report

Partial Module ModPrint

#Region "打印方案"

    ''' <summary>
    ''' Loads the printers of the list print saved for PrintID under ProjName into PrinterList
    ''' (in their saved order). Without saved printers the list is left as it is.
    ''' </summary>
    Public Sub ReadPrinterList(ByVal Cnn As EasyDBConnection, Optional ByVal ProjName As String = "默认方案")
        ' Without a connection nothing is read, so PrinterList keeps whatever it held before.
        If Cnn Is Nothing Then Exit Sub
        Dim dt As DataTable
        Try
            ' Quotes in PrintID and ProjName are doubled to fit inside the SQL literals. Ordering
            ' by FIndex returns the printers in the order SaveProjSettings numbered them, 1 to
            ' Count. If the query fails, for example because the table does not exist yet, the
            ' Catch returns quietly and the list stays as it was.
            dt = Cnn.GetDataTable("Select FPrinterName From t_print_printerlist Where FPrintID='" & Replace(PrintID, "'", "''") & "' And FProjName='" & Replace(ProjName, "'", "''") & "' Order By FIndex")
        Catch ex As Exception
            Exit Sub
        End Try
        If dt Is Nothing Then Exit Sub
        ' The list is replaced only when rows exist. If rows exist but none gives a usable name,
        ' PrinterList ends up as a new, empty Collection rather than the old one.
        If dt.Rows.Count > 0 Then
            PrinterList = New Collection
            For Each r As DataRow In dt.Rows
                Dim Name As String = IsNull(r("FPrinterName"), "", "", False)
                ' A printer is listed once; its name is also its key.
                If Name <> "" AndAlso Not PrinterList.Contains(Name) Then PrinterList.Add(Name, Name)
            Next
        End If
        ' The table is disposed only on this path. The early exits above leave nothing to dispose.
        dt.Dispose()
    End Sub

    ''' <summary>Saves the preview's page settings and the current print settings as scheme ProjName.</summary>
    Public Sub SaveProj(ByVal Preview As C1PrintPreview, ByVal Cnn As EasyDBConnection, ByVal ProjName As String)
        ' A preview passes its own PageSettings, so the saved printer, paper and margins are the
        ' ones the preview currently shows.
        SaveProjSettings(Preview.PageSettings, Cnn, ProjName)
    End Sub

    ''' <summary>Saves the document's page settings and the current print settings as scheme ProjName.</summary>
    Public Sub SaveProj(ByVal Document As C1PrintDocument, ByVal Cnn As EasyDBConnection, ByVal ProjName As String)
        SaveProjSettings(Document.PageSettings, Cnn, ProjName)
    End Sub

    ''' <summary>Saves the report's page settings and the current print settings as scheme ProjName.</summary>
    Public Sub SaveProj(ByVal Report As C1Report, ByVal Cnn As EasyDBConnection, ByVal ProjName As String)
        ' A report has no PageSettings of its own here, so the defaults of its document's printer
        ' settings are saved instead.
        SaveProjSettings(Report.Document.PrinterSettings.DefaultPageSettings, Cnn, ProjName)
    End Sub

    ''' <summary>
    ''' Writes a scheme for PrintID: the printer, paper, margins and orientation (t_print_proj),
    ''' the options (t_print_option), the texts (t_print_item), the printed grids and their columns
    ''' (t_print_grid, t_print_gridcolInfo) and the printers of the list print
    ''' (t_print_printerlist). The scheme's earlier rows are deleted first. The tables the
    ''' ReadXxx routines read are created when they are missing.
    ''' </summary>
    Private Sub SaveProjSettings(ByVal Page As PageSettings, ByVal Cnn As EasyDBConnection, ByVal ProjName As String)
        ' Without a connection or a PrintID there is no key to save under, so nothing is written
        ' and no message appears.
        If Cnn Is Nothing OrElse PrintID = "" Then Exit Sub
        Try
            ' This select only probes whether t_print_proj exists, and its row is discarded. If
            ' the probe throws, the tables are created. If creation also fails, that error is
            ' swallowed, and the inserts below then fail and are reported by the message at the
            ' end.
            Cnn.GetSingleRow("select * from t_print_proj Where FPrintID='" & Replace(PrintID, "'", "''") & "' And FProjName='" & Replace(ProjName, "'", "''") & "'")
        Catch ex As Exception
            Try
                CreatSysTable(Cnn)
            Catch ex2 As Exception
            End Try
        End Try
        ' The old rows are removed first because the unique indexes on t_print_proj,
        ' t_print_option, t_print_grid, t_print_gridcolInfo and t_print_item allow only one row
        ' per key. DeleteProj's True/False result is not checked. The deletes and inserts run
        ' outside any transaction, so a failure part way leaves the old rows gone and only the new
        ' rows written so far.
        DeleteProj(Cnn, ProjName)

        ' Both converters are created once and passed to SaveProjItem, so every font and color is
        ' stored in the same text form that the read routines convert back.
        Dim ic As New FontConverter
        Dim cc As New ColorConverter
        Dim P As EasyDBConnection.ParameterCollection

        ' One Try covers all the inserts. The first statement that throws stops the rest of the
        ' save and goes to the message below.
        Try
            '页面
            P = NewProjParameters(ProjName)
            ' These defaults are kept when reading PaperSize throws. In that case an empty paper
            ' name and a width and height of 0 are saved.
            Dim PaperName As String = "", PaperWidth As Integer, PaperHeight As Integer
            Try
                PaperName = Page.PaperSize.PaperName
                PaperWidth = Page.PaperSize.Width
                PaperHeight = Page.PaperSize.Height
            Catch ex As Exception
            End Try
            P.Add("@FPrinterName", Page.PrinterSettings.PrinterName, Global.System.Data.SqlDbType.VarChar)
            P.Add("@FPaperName", PaperName, Global.System.Data.SqlDbType.VarChar)
            P.Add("@FPaperWidth", PaperWidth, Global.System.Data.SqlDbType.Int)
            P.Add("@FPaperHeight", PaperHeight, Global.System.Data.SqlDbType.Int)
            P.Add("@FMarginLeft", Page.Margins.Left, Global.System.Data.SqlDbType.Int)
            P.Add("@FMarginTop", Page.Margins.Top, Global.System.Data.SqlDbType.Int)
            P.Add("@FMarginRight", Page.Margins.Right, Global.System.Data.SqlDbType.Int)
            P.Add("@FMarginBottom", Page.Margins.Bottom, Global.System.Data.SqlDbType.Int)
            P.Add("@FLandscape", Page.Landscape, Global.System.Data.SqlDbType.Bit)
            ' FIndex is always 0 here, because each scheme has only one page row.
            Cnn.Execute("Insert Into t_print_proj (FPrintID,FProjName,FIndex,FPrinterName,FPaperName,FPaperWidth,FPaperHeight,FMarginLeft,FMarginTop,FMarginRight,FMarginBottom,FLandscape) Values (@FPrintID,@FProjName,0,@FPrinterName,@FPaperName,@FPaperWidth,@FPaperHeight,@FMarginLeft,@FMarginTop,@FMarginRight,@FMarginBottom,@FLandscape)", P)

            '选项
            If Not PrintInfo Is Nothing Then
                ' Options and page texts are written only when PrintInfo exists. Otherwise the
                ' scheme has no option row, and ReadPrintOption leaves PrintInfo's current values
                ' untouched.
                P = NewProjParameters(ProjName)
                With PrintInfo
                    P.Add("@FCoverPrint", .CoverPrint, Global.System.Data.SqlDbType.Bit)
                    P.Add("@FOrderColPrint", .OrderColPrint, Global.System.Data.SqlDbType.Bit)
                    P.Add("@FColorPrint", .ColorPrint, Global.System.Data.SqlDbType.Bit)
                    P.Add("@FExportDateShow", .ExportDateShow, Global.System.Data.SqlDbType.Bit)
                    ' A null format string is saved as an empty string. The column can hold a
                    ' null, but ReadPrintOption would replace a null with its own default.
                    P.Add("@FExportDateFormat", IIf(.ExportDateFormat Is Nothing, "", .ExportDateFormat), Global.System.Data.SqlDbType.VarChar)
                    P.Add("@FPageNumberShow", .PageNumberShow, Global.System.Data.SqlDbType.Bit)
                    P.Add("@FPageNumberFormat", IIf(.PageNumberFormat Is Nothing, "", .PageNumberFormat), Global.System.Data.SqlDbType.VarChar)
                    P.Add("@FExporterShow", .ExporterShow, Global.System.Data.SqlDbType.Bit)
                    P.Add("@FisListPrint", .isListPrint, Global.System.Data.SqlDbType.Bit)
                    P.Add("@FHeaderSpace", .HeaderSpace, Global.System.Data.SqlDbType.Int)
                    P.Add("@FBodySpace", .BodySpace, Global.System.Data.SqlDbType.Int)
                    P.Add("@FRedirect", .Redirect, Global.System.Data.SqlDbType.Bit)
                End With
                Cnn.Execute("Insert Into t_print_option (FPrintID,FProjName,FCoverPrint,FOrderColPrint,FColorPrint,FExportDateShow,FExportDateFormat,FPageNumberShow,FPageNumberFormat,FExporterShow,FisListPrint,FHeaderSpace,FBodySpace,FRedirect) Values (@FPrintID,@FProjName,@FCoverPrint,@FOrderColPrint,@FColorPrint,@FExportDateShow,@FExportDateFormat,@FPageNumberShow,@FPageNumberFormat,@FExporterShow,@FisListPrint,@FHeaderSpace,@FBodySpace,@FRedirect)", P)

                '打印项
                SaveProjItem(Cnn, ProjName, "PageHeader", "页眉", PrintInfo.PageHeader, ic, cc)
                SaveProjItem(Cnn, ProjName, "PageFooter", "页脚", PrintInfo.PageFooter, ic, cc)
                SaveProjItem(Cnn, ProjName, "Title", "主标题", PrintInfo.Title, ic, cc)
                SaveProjItem(Cnn, ProjName, "SubTitle1", "副标题1", PrintInfo.SubTitle1, ic, cc)
                SaveProjItem(Cnn, ProjName, "SubTitle2", "副标题2", PrintInfo.SubTitle2, ic, cc)
                SaveProjItem(Cnn, ProjName, "SubTitle3", "副标题3", PrintInfo.SubTitle3, ic, cc)
                SaveProjItem(Cnn, ProjName, "AttachNote1", "尾标题1", PrintInfo.AttachNote1, ic, cc)
                SaveProjItem(Cnn, ProjName, "AttachNote2", "尾标题2", PrintInfo.AttachNote2, ic, cc)
                SaveProjItem(Cnn, ProjName, "AttachNote3", "尾标题3", PrintInfo.AttachNote3, ic, cc)
            End If

            '表格
            If Not GridInfoList Is Nothing Then
                ' Only entries whose tag is a GridInfo are saved, and any other entry in
                ' GridInfoList is skipped. The entry's Item value becomes the grid id that its
                ' columns refer to.
                For Each Item As InfoItem In GridInfoList.Values
                    If Not TypeOf Item.tag Is GridInfo Then Continue For
                    Dim g As GridInfo = CType(Item.tag, GridInfo)
                    P = NewProjParameters(ProjName)
                    P.Add("@FGridID", Item.Item, Global.System.Data.SqlDbType.VarChar)
                    P.Add("@FSpecifyHeaderFont", g.SpecifyHeaderFont, Global.System.Data.SqlDbType.Bit)
                    ' A grid with no header font gets a fixed bold 9pt font string, so the
                    ' non-null FHeaderFont column is never given a null.
                    P.Add("@FHeaderFont", IIf(g.HeaderFont Is Nothing, "宋体, 9pt, style=Bold", ic.ConvertToString(g.HeaderFont)), Global.System.Data.SqlDbType.VarChar)
                    P.Add("@FHeaderRowHeight", g.HeaderRowHeight, Global.System.Data.SqlDbType.Int)
                    P.Add("@FSpecifyBodyFont", g.SpecifyBodyFont, Global.System.Data.SqlDbType.Bit)
                    P.Add("@FBodyFont", IIf(g.BodyFont Is Nothing, "宋体, 9pt", ic.ConvertToString(g.BodyFont)), Global.System.Data.SqlDbType.VarChar)
                    P.Add("@FBodyRowHeight", g.BodyRowHeight, Global.System.Data.SqlDbType.Int)
                    P.Add("@FSpecifyBodyLines", g.SpecifyBodyLines, Global.System.Data.SqlDbType.Bit)
                    P.Add("@FBodyLines", g.BodyLines, Global.System.Data.SqlDbType.Int)
                    P.Add("@FBodyWrap", g.BodyWrap, Global.System.Data.SqlDbType.Bit)
                    P.Add("@FPageSummary", g.PageSummary, Global.System.Data.SqlDbType.Bit)
                    P.Add("@FFullWidth", g.FullWidth, Global.System.Data.SqlDbType.Bit)
                    P.Add("@FSeperateHeight", g.SeperateHeight, Global.System.Data.SqlDbType.Int)
                    P.Add("@FSeperateLine", g.SeperateLine, Global.System.Data.SqlDbType.Bit)
                    P.Add("@FRepeatHeaderDoc", g.RepeatHeaderDoc, Global.System.Data.SqlDbType.Bit)
                    P.Add("@FRepeatFooterDoc", g.RepeatFooterDoc, Global.System.Data.SqlDbType.Bit)
                    ' ReadGridInfo reads the grid line width from FField1.
                    P.Add("@FField1", CStr(g.GridLineWidth), Global.System.Data.SqlDbType.VarChar)
                    Cnn.Execute("Insert Into t_print_grid (FPrintID,FProjName,FGridID,FSpecifyHeaderFont,FHeaderFont,FHeaderRowHeight,FSpecifyBodyFont,FBodyFont,FBodyRowHeight,FSpecifyBodyLines,FBodyLines,FBodyWrap,FPageSummary,FFullWidth,FSeperateHeight,FSeperateLine,FRepeatHeaderDoc,FRepeatFooterDoc,FField1) Values (@FPrintID,@FProjName,@FGridID,@FSpecifyHeaderFont,@FHeaderFont,@FHeaderRowHeight,@FSpecifyBodyFont,@FBodyFont,@FBodyRowHeight,@FSpecifyBodyLines,@FBodyLines,@FBodyWrap,@FPageSummary,@FFullWidth,@FSeperateHeight,@FSeperateLine,@FRepeatHeaderDoc,@FRepeatFooterDoc,@FField1)", P)
                Next
            End If

            '表格列
            If Not ColInfoList Is Nothing Then
                ' Each column is keyed by GridID and Index. Two entries with the same pair would
                ' break the unique index on t_print_gridcolInfo, and the second insert would
                ' throw.
                For Each Item As InfoItem In ColInfoList.Values
                    If Not TypeOf Item.tag Is GridColInfo Then Continue For
                    Dim c As GridColInfo = CType(Item.tag, GridColInfo)
                    P = NewProjParameters(ProjName)
                    P.Add("@FGridID", c.GridID, Global.System.Data.SqlDbType.VarChar)
                    P.Add("@FColIndex", c.Index, Global.System.Data.SqlDbType.Int)
                    P.Add("@FColWidth", c.ColWidth, Global.System.Data.SqlDbType.Int)
                    P.Add("@FColVisible", c.ColVisible, Global.System.Data.SqlDbType.Bit)
                    P.Add("@FColFormat", IIf(c.ColFormat Is Nothing, "", c.ColFormat), Global.System.Data.SqlDbType.VarChar)
                    P.Add("@FColFont", IIf(c.ColFont Is Nothing, "宋体,9pt", ic.ConvertToString(c.ColFont)), Global.System.Data.SqlDbType.VarChar)
                    ' The alignment is stored as the enum's integer value. The fixed alignment is
                    ' passed as it is, as an Int.
                    P.Add("@FColAlign", CInt(c.ColAlign), Global.System.Data.SqlDbType.Int)
                    P.Add("@FColFixedAlign", c.ColFixedAlign, Global.System.Data.SqlDbType.Int)
                    ' Colors are saved as ColorConverter text so that they can be parsed back into
                    ' a Color.
                    P.Add("@FColBackColor", cc.ConvertToString(c.ColBackColor), Global.System.Data.SqlDbType.VarChar)
                    P.Add("@FColForeColor", cc.ConvertToString(c.ColForeColor), Global.System.Data.SqlDbType.VarChar)
                    P.Add("@FColTag", IIf(c.ColTag Is Nothing, "", c.ColTag), Global.System.Data.SqlDbType.VarChar)
                    ' ReadGridColInfo reads the column name from FField1.
                    P.Add("@FField1", IIf(c.ColName Is Nothing, "", c.ColName), Global.System.Data.SqlDbType.VarChar)
                    Cnn.Execute("Insert Into t_print_gridcolInfo (FPrintID,FProjName,FGridID,FColIndex,FColWidth,FColVisible,FColFormat,FColFont,FColAlign,FColFixedAlign,FColBackColor,FColForeColor,FColTag,FField1) Values (@FPrintID,@FProjName,@FGridID,@FColIndex,@FColWidth,@FColVisible,@FColFormat,@FColFont,@FColAlign,@FColFixedAlign,@FColBackColor,@FColForeColor,@FColTag,@FField1)", P)
                Next
            End If

            '打印机队列
            For i As Integer = 1 To PrinterList.Count
                P = NewProjParameters(ProjName)
                P.Add("@FIndex", i, Global.System.Data.SqlDbType.Int)
                P.Add("@FPrinterName", CStr(PrinterList.Item(i)), Global.System.Data.SqlDbType.VarChar)
                Cnn.Execute("Insert Into t_print_printerlist (FPrintID,FProjName,FIndex,FPrinterName) Values (@FPrintID,@FProjName,@FIndex,@FPrinterName)", P)
            Next
        Catch ex As Exception
            ' The message shows the text of the exception that stopped the save. The rows written
            ' before it stay in the database.
            MsgBox(EasyUser.GetLanguageText("Print.ModPrint.SaveProj.Prompt1", "保存打印方案失败：") & ex.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
        End Try
        ic = Nothing
        cc = Nothing
    End Sub

    ''' <summary>The two key parameters every scheme row starts with.</summary>
    Private Function NewProjParameters(ByVal ProjName As String) As EasyDBConnection.ParameterCollection
        ' Every insert gets a fresh collection, so parameters added for one table never carry over
        ' into the next statement.
        Dim P As New EasyDBConnection.ParameterCollection
        P.Add("@FPrintID", PrintID, Global.System.Data.SqlDbType.VarChar)
        P.Add("@FProjName", ProjName, Global.System.Data.SqlDbType.VarChar)
        Return P
    End Function

    ''' <summary>One text of the page (t_print_item), in the form ReadItemInfo reads back.</summary>
    Private Sub SaveProjItem(ByVal Cnn As EasyDBConnection, ByVal ProjName As String, ByVal ItemKey As String, ByVal ItemDesc As String, ByVal Item As PageItem, ByVal ic As FontConverter, ByVal cc As ColorConverter)
        ' Item itself must not be Nothing, because its properties are read directly. A missing
        ' PageItem throws, and the save ends in the caller's Catch.
        Dim P As EasyDBConnection.ParameterCollection = NewProjParameters(ProjName)
        P.Add("@FItemKey", ItemKey, Global.System.Data.SqlDbType.VarChar)
        P.Add("@FItemDesc", ItemDesc, Global.System.Data.SqlDbType.VarChar)
        ' The text is sent as NText because the column is a LongText, so long page texts are not
        ' cut to a VarChar length.
        P.Add("@FText", IIf(Item.Text Is Nothing, "", Item.Text), Global.System.Data.SqlDbType.NText)
        ' A missing font is stored as a plain 9pt font string, and a missing text is stored as an
        ' empty string.
        P.Add("@FFont", IIf(Item.Font Is Nothing, "宋体, 9pt", ic.ConvertToString(Item.Font)), Global.System.Data.SqlDbType.VarChar)
        P.Add("@FColor", cc.ConvertToString(Item.Color), Global.System.Data.SqlDbType.VarChar)
        ' The alignment enum is stored as its integer value. FPropType in the insert below is
        ' always 0 for these texts.
        P.Add("@FAlign", CInt(Item.Align), Global.System.Data.SqlDbType.Int)
        P.Add("@FFixed", Item.Fixed, Global.System.Data.SqlDbType.Bit)
        P.Add("@FVisible", Item.Visible, Global.System.Data.SqlDbType.Bit)
        Cnn.Execute("Insert Into t_print_item (FPrintID,FProjName,FItemKey,FItemDesc,FPropType,FText,FFont,FColor,FAlign,FFixed,FVisible) Values (@FPrintID,@FProjName,@FItemKey,@FItemDesc,0,@FText,@FFont,@FColor,@FAlign,@FFixed,@FVisible)", P)
    End Sub

#End Region

End Module
