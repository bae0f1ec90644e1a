' Stores and loads named print projects, each keyed by the module-level PrintID plus a project
' name, in a local database. Page layout lives in t_print_proj and options in t_print_option,
' alongside grid, grid-column, item and printer-list tables. ReadProjSetting copies a project's
' printer, paper, margins and orientation onto a C1PrintDocument or a plain PrintDocument,
' creating the tables on demand. ReadPrintOption fills the shared PrintInfo, and DeleteProj clears
' a project from all six tables. Every query is built by concatenation with single quotes doubled
' in both keys.
Imports C1.C1PrintDocument
Imports C1.Win.C1PrintPreview

Partial Module ModPrint

    ''' <summary>
    ''' Removes every row for the current PrintID and the given project name from the six print
    ''' tables, returning True only when all six deletes run without error. No transaction wraps
    ''' them, so if the third delete fails, the first two stay deleted and the method returns False.
    ''' Single quotes are doubled so a name like O'Neil stays inside its literal.
    ''' </summary>
    Public Function DeleteProj(ByVal Cnn As EasyDBConnection, ByVal ProjName As String) As Boolean
        On Error GoTo L0
        Cnn.Execute("Delete from t_print_proj Where FPrintID='" & Replace(PrintID, "'", "''") & "' And FProjName='" & Replace(ProjName, "'", "''") & "'")
        Dim SQL As String
        SQL = "Delete From t_print_printerlist Where FPrintID='" & Replace(PrintID, "'", "''") & "' And FProjName='" & Replace(ProjName, "'", "''") & "'"
        Cnn.Execute(SQL)
        SQL = "Delete From t_print_option Where FPrintID='" & Replace(PrintID, "'", "''") & "' And FProjName='" & Replace(ProjName, "'", "''") & "'"
        Cnn.Execute(SQL)
        SQL = "Delete From t_print_item Where FPrintID='" & Replace(PrintID, "'", "''") & "' And FProjName='" & Replace(ProjName, "'", "''") & "'"
        Cnn.Execute(SQL)
        SQL = "Delete From t_print_grid Where FPrintID='" & Replace(PrintID, "'", "''") & "' And FProjName='" & Replace(ProjName, "'", "''") & "'"
        Cnn.Execute(SQL)
        SQL = "Delete From t_print_gridcolInfo Where FPrintID='" & Replace(PrintID, "'", "''") & "' And FProjName='" & Replace(ProjName, "'", "''") & "'"
        Cnn.Execute(SQL)
        Return True
L0:
        Return False
    End Function

    ''' <summary>
    ''' Creates the five print tables with backtick-quoted names. For all but t_print_printerlist it
    ''' adds a unique index, so a project has at most one layout row and one option row, and one row
    ''' per grid, per grid column and per item key. Nothing checks whether a table already exists
    ''' and nothing here catches errors, so an exception from any statement stops the rest and
    ''' reaches the caller. ReadProjSetting calls this only after its first query fails.
    ''' </summary>
    Private Sub CreatSysTable(ByVal Cnn As EasyDBConnection)
        Dim SQL As String
        SQL = "CREATE TABLE `t_print_proj` (`FPrintID` VarChar (255) NOT NULL, `FProjName` VarChar (255) NOT NULL, `FIndex` Long NULL,`FPrinterName` VarChar(255) NULL,`FPaperName` VarChar(255) NULL,`FPaperWidth` Long NULL,`FPaperHeight` Long NULL,`FMarginLeft` Long NULL,`FMarginTop` Long NULL,`FMarginRight` Long NULL,`FMarginBottom` Long NULL,`FLandscape` Bit NULL,`FField1` VarChar(250) NULL,`FField2` VarChar(250) NULL,`FField3` VarChar(250) NULL,`FField4` VarChar(250) NULL,`FField5` VarChar(250) NULL)"
        Cnn.Execute(SQL)
        SQL = "Create Unique Index IDX_t_print_proj On t_print_proj(FPrintID,FProjName)"
        Cnn.Execute(SQL)
        SQL = "CREATE TABLE `t_print_option` (`FPrintID` VarChar (255) NOT NULL, `FProjName` VarChar (255) NOT NULL, `FCoverPrint` Bit NULL,`FOrderColPrint` Bit NULL,`FColorPrint` Bit NULL,`FExportDateShow` Bit NULL,`FExportDateFormat` VarChar(255) NULL,`FPageNumberShow` Bit NULL,`FPageNumberFormat` VarChar(250) NULL,`FExporterShow` Bit NULL,`FisListPrint` Bit NULL,`FHeaderSpace` Long NULL,`FBodySpace` Long NULL,`FRedirect` Bit NULL,`FField1` VarChar(250) NULL,`FField2` VarChar(250) NULL,`FField3` VarChar(250) NULL,`FField4` VarChar(250) NULL,`FField5` VarChar(250) NULL)"
        Cnn.Execute(SQL)
        SQL = "Create Unique Index IDX_t_print_option On t_print_option(FPrintID,FProjName)"
        Cnn.Execute(SQL)

        SQL = "CREATE TABLE `t_print_grid` (" & vbCrLf
        SQL = SQL & "`FPrintID` VarChar (255) NOT NULL, " & vbCrLf
        SQL = SQL & "`FProjName` VarChar (255) NOT NULL, " & vbCrLf
        SQL = SQL & "`FGridID` VarChar (255) NOT NULL, " & vbCrLf
        SQL = SQL & "`FSpecifyHeaderFont`  Bit NULL, " & vbCrLf
        ' Unlike the other font columns, FHeaderFont is NOT NULL, so every insert into
        ' t_print_grid must supply it.
        SQL = SQL & "`FHeaderFont` VarChar (255) NOT NULL, " & vbCrLf
        SQL = SQL & "`FHeaderRowHeight` Long NULL, " & vbCrLf
        SQL = SQL & "`FSpecifyBodyFont`  Bit NULL, " & vbCrLf
        SQL = SQL & "`FBodyFont` VarChar (255) NULL, " & vbCrLf
        SQL = SQL & "`FBodyRowHeight` Long NULL, " & vbCrLf
        SQL = SQL & "`FSpecifyBodyLines` Bit NULL, " & vbCrLf
        SQL = SQL & "`FBodyLines` Long NULL, " & vbCrLf
        SQL = SQL & "`FBodyWrap` Bit NULL, " & vbCrLf
        SQL = SQL & "`FPageSummary` Bit NULL, " & vbCrLf
        SQL = SQL & "`FFullWidth` Bit NULL, " & vbCrLf
        SQL = SQL & "`FSeperateHeight` Long NULL, " & vbCrLf
        SQL = SQL & "`FSeperateLine` Bit NULL, " & vbCrLf
        SQL = SQL & "`FRepeatHeaderDoc` Bit NULL, " & vbCrLf
        SQL = SQL & "`FRepeatFooterDoc` Bit NULL," & vbCrLf
        SQL = SQL & "`FField1` VarChar(250) NULL," & vbCrLf
        SQL = SQL & "`FField2` VarChar(250) NULL," & vbCrLf
        SQL = SQL & "`FField3` VarChar(250) NULL," & vbCrLf
        SQL = SQL & "`FField4` VarChar(250) NULL," & vbCrLf
        SQL = SQL & "`FField5` VarChar(250) NULL"
        SQL = SQL & ")"
        Cnn.Execute(SQL)
        SQL = "Create Unique Index IDX_t_print_grid On t_print_grid(FPrintID,FProjName,FGridID)"
        Cnn.Execute(SQL)

        SQL = "CREATE TABLE `t_print_gridcolInfo` (" & vbCrLf
        SQL = SQL & "`FPrintID` VarChar (255) NOT NULL, " & vbCrLf
        SQL = SQL & "`FProjName` VarChar (255) NOT NULL, " & vbCrLf
        SQL = SQL & "`FGridID` VarChar (255) NOT NULL, " & vbCrLf
        ' Column settings are keyed by FColIndex within a grid, so columns 0 and 1 of the same
        ' grid are separate rows under the unique index below.
        SQL = SQL & "`FColIndex` Long NOT NULL, " & vbCrLf
        SQL = SQL & "`FColWidth` Long NULL, " & vbCrLf
        SQL = SQL & "`FColVisible` Bit NULL, " & vbCrLf
        SQL = SQL & "`FColFormat` VarChar (255) NULL, " & vbCrLf
        SQL = SQL & "`FColFont` VarChar (255) NULL, " & vbCrLf
        SQL = SQL & "`FColAlign` Long NULL, " & vbCrLf
        SQL = SQL & "`FColFixedAlign` Long NULL, " & vbCrLf
        SQL = SQL & "`FColBackColor` VarChar (100) NULL, " & vbCrLf
        SQL = SQL & "`FColForeColor` VarChar (100) NULL," & vbCrLf
        SQL = SQL & "`FColTag` VarChar (255) NULL, " & vbCrLf
        SQL = SQL & "`FField1` VarChar(250) NULL," & vbCrLf
        SQL = SQL & "`FField2` VarChar(250) NULL," & vbCrLf
        SQL = SQL & "`FField3` VarChar(250) NULL," & vbCrLf
        SQL = SQL & "`FField4` VarChar(250) NULL," & vbCrLf
        SQL = SQL & "`FField5` VarChar(250) NULL"
        SQL = SQL & ")"
        Cnn.Execute(SQL)
        SQL = "Create Unique Index IDX_t_print_gridcolInfo On t_print_gridcolInfo(FPrintID,FProjName,FGridID,FColIndex)"
        Cnn.Execute(SQL)

        SQL = "CREATE TABLE `t_print_item` (" & vbCrLf
        SQL = SQL & "`FPrintID` VarChar (255) NOT NULL, " & vbCrLf
        SQL = SQL & "`FProjName` VarChar (255) NOT NULL, " & vbCrLf
        SQL = SQL & "`FItemKey` VarChar (255) NOT NULL, " & vbCrLf
        SQL = SQL & "`FItemDesc` VarChar (100) NULL, " & vbCrLf
        SQL = SQL & "`FPropType` Long NULL, " & vbCrLf
        SQL = SQL & "`FText` LongText NULL, " & vbCrLf
        SQL = SQL & "`FFont` VarChar (100) NULL, " & vbCrLf
        SQL = SQL & "`FColor` VarChar (100) NULL, " & vbCrLf
        SQL = SQL & "`FAlign` Long NULL, " & vbCrLf
        SQL = SQL & "`FFixed` Bit NULL, " & vbCrLf
        SQL = SQL & "`FVisible` Bit NULL," & vbCrLf
        SQL = SQL & "`FField1` VarChar(250) NULL," & vbCrLf
        SQL = SQL & "`FField2` VarChar(250) NULL," & vbCrLf
        SQL = SQL & "`FField3` VarChar(250) NULL," & vbCrLf
        SQL = SQL & "`FField4` VarChar(250) NULL," & vbCrLf
        SQL = SQL & "`FField5` VarChar(250) NULL"
        SQL = SQL & ")"
        Cnn.Execute(SQL)
        SQL = "Create Unique Index IDX_t_print_item On t_print_item(FPrintID,FProjName,FItemKey)"
        Cnn.Execute(SQL)

        ' This table gets no unique index, so duplicate printer rows for one project are not
        ' rejected by the database.
        SQL = "CREATE TABLE `t_print_printerlist`(" & vbCrLf
        SQL = SQL & "`FPrintID` VarChar (255) NOT NULL, " & vbCrLf
        SQL = SQL & "`FProjName` VarChar (255) NOT NULL, " & vbCrLf
        SQL = SQL & "`FIndex` Long NULL, " & vbCrLf
        SQL = SQL & "`FPrinterName` VarChar (200) NULL," & vbCrLf
        SQL = SQL & "`FField1` VarChar(250) NULL," & vbCrLf
        SQL = SQL & "`FField2` VarChar(250) NULL," & vbCrLf
        SQL = SQL & "`FField3` VarChar(250) NULL," & vbCrLf
        SQL = SQL & "`FField4` VarChar(250) NULL," & vbCrLf
        SQL = SQL & "`FField5` VarChar(250) NULL"
        SQL = SQL & ")"
        Cnn.Execute(SQL)
    End Sub

    ''' <summary>
    ''' Applies a saved project's printer, paper, margins and orientation to a C1 document. When Cnn
    ''' is Nothing it opens the local config connection itself and sets ret, which marks that
    ''' connection as owned here; every later close depends on ret, so a caller-supplied connection
    ''' is never closed. If the local connection can't be opened, it returns with doc unchanged.
    ''' PrintName acts only as a switch: a non-empty value keeps the document's current printer.
    ''' This overload does not write PaperName.
    ''' </summary>
    Public Sub ReadProjSetting(ByVal doc As C1PrintDocument, ByVal Cnn As EasyDBConnection, _
    Optional ByVal ProjName As String = "默认方案", Optional ByRef PaperName As String = "", Optional ByRef PrintName As String = "")
        Dim ret As Boolean
        Dim Dr As DataRow
        If IsNothing(Cnn) Then
            Dim Cnn1 As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
            ret = EasyUser.GetLocalConfigConnection(Cnn1)
            If Not ret Then
                Cnn1 = Nothing
                Exit Sub
            Else
                Cnn = Cnn1
            End If
        End If

        Try
            ' A failed query is taken to mean the tables don't exist yet: they are created and the
            ' same query is retried once.
            Dr = Cnn.GetSingleRow("select * from t_print_proj Where FPrintID='" & Replace(PrintID, "'", "''") & "' And FProjName='" & Replace(ProjName, "'", "''") & "'")
        Catch ex As Exception
            Try
                CreatSysTable(Cnn)
                Dr = Cnn.GetSingleRow("select * from t_print_proj Where FPrintID='" & Replace(PrintID, "'", "''") & "' And FProjName='" & Replace(ProjName, "'", "''") & "'")
            Catch When ret
                Cnn.Close()
                Cnn.Dispose()
                Throw
            End Try

        End Try
        Try
            If Dr IsNot Nothing Then
                If PrintName = "" Then
                    ' GetDefaultPrinter keeps the stored name only if that printer is installed
                    ' here, so a project saved on another machine falls back to the system default
                    ' printer.
                    doc.PageSettings.PrinterSettings.PrinterName = GetDefaultPrinter(Dr("FPrinterName"))
                End If
                ' The printer must be chosen first, because the paper size is looked up in that
                ' printer's own PaperSizes list.
                doc.PageSettings.PrinterSettings.DefaultPageSettings.PaperSize = doc.PageSettings.PrinterSettings.PaperSizes(GetPaperSizeIndex(doc.PageSettings.PrinterSettings.PaperSizes, Dr("FPaperName"), ""))
                ' The margin and landscape columns are converted implicitly. A NULL in any of them
                ' raises an exception that the empty Catch below absorbs, so the values assigned
                ' before it stay in place.
                doc.PageSettings.PrinterSettings.DefaultPageSettings.Margins.Left = Dr("FMarginLeft")
                doc.PageSettings.PrinterSettings.DefaultPageSettings.Margins.Top = Dr("FMarginTop")
                doc.PageSettings.PrinterSettings.DefaultPageSettings.Margins.Right = Dr("FMarginRight")
                doc.PageSettings.PrinterSettings.DefaultPageSettings.Margins.Bottom = Dr("FMarginBottom")
                doc.PageSettings.PrinterSettings.DefaultPageSettings.Landscape = Dr("FLandscape")


                ' The document's own page settings take the paper size just chosen from the
                ' printer list, not the stored FPaperWidth and FPaperHeight.
                doc.PageSettings.PaperSize = doc.PageSettings.PrinterSettings.DefaultPageSettings.PaperSize
                doc.PageSettings.Margins.Left = Dr("FMarginLeft")
                doc.PageSettings.Margins.Top = Dr("FMarginTop")
                doc.PageSettings.Margins.Right = Dr("FMarginRight")
                doc.PageSettings.Margins.Bottom = Dr("FMarginBottom")
                doc.PageSettings.Landscape = Dr("FLandscape")

            End If
            '使用后进行关闭，在Grid打印以后，数据要打印，然后才关闭连接
            If ret Then
                Cnn.Close()
                Cnn.Dispose()
                ' Clearing Cnn keeps the Finally block from closing the same connection again. If
                ' anything above threw, Cnn is still set and Finally does the close instead.
                Cnn = Nothing
            End If
            Dr = Nothing
        Catch ex As Exception
        Finally
            If ret AndAlso Cnn IsNot Nothing Then
                Cnn.Close()
                Cnn.Dispose()
            End If
        End Try
    End Sub
    '为了直接使用Document而做
    Public Sub ReadProjSetting(ByVal doc As System.Drawing.Printing.PrintDocument, ByVal Cnn As EasyDBConnection, _
Optional ByVal ProjName As String = "默认方案", Optional ByRef PaperName As String = "", Optional ByRef PrintName As String = "")
        ' Same flow as the C1 overload but for a plain PrintDocument. It sets both
        ' PrinterSettings.DefaultPageSettings and the document's DefaultPageSettings, and also
        ' returns the stored paper name through PaperName. Margins here are System.Drawing values
        ' in hundredths of an inch, so a stored 50 gives half an inch.
        Dim ret As Boolean
        Dim Dr As DataRow
        If IsNothing(Cnn) Then
            Dim Cnn1 As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
            ret = EasyUser.GetLocalConfigConnection(Cnn1)
            If Not ret Then
                Cnn1 = Nothing
                Exit Sub
            Else
                Cnn = Cnn1
            End If
        End If
        Try
            Dr = Cnn.GetSingleRow("select * from t_print_proj Where FPrintID='" & Replace(PrintID, "'", "''") & "' And FProjName='" & Replace(ProjName, "'", "''") & "'")
        Catch ex As Exception
            Try
                CreatSysTable(Cnn)
                Dr = Cnn.GetSingleRow("select * from t_print_proj Where FPrintID='" & Replace(PrintID, "'", "''") & "' And FProjName='" & Replace(ProjName, "'", "''") & "'")
            Catch When ret
                Cnn.Close()
                Cnn.Dispose()
                Throw
            End Try
        End Try
        Try
            If Dr IsNot Nothing Then
                If PrintName = "" Then
                    doc.PrinterSettings.PrinterName = GetDefaultPrinter(Dr("FPrinterName"))
                End If
                doc.PrinterSettings.DefaultPageSettings.PaperSize = doc.PrinterSettings.PaperSizes(GetPaperSizeIndex(doc.PrinterSettings.PaperSizes, Dr("FPaperName"), ""))
                doc.PrinterSettings.DefaultPageSettings.Margins.Left = Dr("FMarginLeft")
                doc.PrinterSettings.DefaultPageSettings.Margins.Top = Dr("FMarginTop")
                doc.PrinterSettings.DefaultPageSettings.Margins.Right = Dr("FMarginRight")
                doc.PrinterSettings.DefaultPageSettings.Margins.Bottom = Dr("FMarginBottom")
                doc.PrinterSettings.DefaultPageSettings.Landscape = Dr("FLandscape")
                doc.DefaultPageSettings.PaperSize = doc.PrinterSettings.DefaultPageSettings.PaperSize
                doc.DefaultPageSettings.Margins.Left = Dr("FMarginLeft")
                doc.DefaultPageSettings.Margins.Top = Dr("FMarginTop")
                doc.DefaultPageSettings.Margins.Right = Dr("FMarginRight")
                doc.DefaultPageSettings.Margins.Bottom = Dr("FMarginBottom")
                doc.DefaultPageSettings.Landscape = Dr("FLandscape")
                ' A NULL FPaperName fails this conversion after all layout values are already
                ' applied, and the empty Catch absorbs it.
                PaperName = Dr("FPaperName")
            End If
            '使用后进行关闭，在Grid打印以后，数据要打印，然后才关闭连接
            If ret Then
                Cnn.Close()
                Cnn.Dispose()
                ' Setting Cnn to Nothing stops Finally from closing it a second time.
                Cnn = Nothing
            End If
            Dr.Table.Dispose()
            Dr = Nothing
        Catch ex As Exception
        Finally
            If ret AndAlso Cnn IsNot Nothing Then
                Cnn.Close()
                Cnn.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns PrinterName when it equals the name of an installed printer, and otherwise the
    ''' default printer; an empty name skips the search. The default comes from a fresh
    ''' PrinterSettings, whose PrinterName starts as the system default. Example: asking for
    ''' "Office" when it isn't installed returns the default printer's name.
    ''' </summary>
    Public Function GetDefaultPrinter(Optional ByVal PrinterName As String = "") As String
        '默认打印机
        Dim i As Integer
        Dim p As New System.Drawing.Printing.PrinterSettings
        If PrinterName = "" Then
            Return p.PrinterName
        End If
        ' A linear scan over installed printer names, stopping at the first exact match.
        For i = 0 To Drawing.Printing.PrinterSettings.InstalledPrinters.Count - 1
            If PrinterName = Drawing.Printing.PrinterSettings.InstalledPrinters(i) Then
                Return PrinterName
            End If
        Next
        Return p.PrinterName
    End Function
    ''' <summary>
    ''' Loads the project's print options into the module-level PrintInfo, first creating it with
    ''' NotSelectPrinters so it is never Nothing afterwards. Unlike ReadProjSetting, this needs Cnn
    ''' from the caller. Because of On Error Resume Next, a Nothing connection, a missing
    ''' t_print_option table or a bad column only skips that statement, and PrintInfo keeps its
    ''' previous value for anything not read. With no matching row, every option is left as it was.
    ''' </summary>
    Public Sub ReadPrintOption(ByVal Cnn As EasyDBConnection, Optional ByVal ProjName As String = "默认方案")
        If IsNothing(PrintInfo) Then
            PrintInfo = New PrintInfo(NotSelectPrinters)
        End If
        On Error Resume Next
        Dim Dr As DataRow = Cnn.GetSingleRow("select * from t_print_option Where FPrintID='" & Replace(PrintID, "'", "''") & "' And FProjName='" & Replace(ProjName, "'", "''") & "'")
        If Dr IsNot Nothing Then
            ' The second argument of each EasyFC.IsNull call is the value this method pairs with
            ' that column. Cover, order-column and colour printing get False. The date,
            ' page-number, exporter, list-print and redirect flags get True, both spacings get 3,
            ' and the date format gets "d".
            PrintInfo.CoverPrint = EasyFC.IsNull(Dr("FCoverPrint"), False, "", False)
            PrintInfo.OrderColPrint = EasyFC.IsNull(Dr("FOrderColPrint"), False, "", False)
            PrintInfo.ColorPrint = EasyFC.IsNull(Dr("FColorPrint"), False, "", False)
            PrintInfo.ExportDateShow = EasyFC.IsNull(Dr("FExportDateShow"), True, "", False)
            PrintInfo.ExportDateFormat = EasyFC.IsNull(Dr("FExportDateFormat"), "d", "", False)
            PrintInfo.PageNumberShow = EasyFC.IsNull(Dr("FPageNumberShow"), True, "", False)
            PrintInfo.PageNumberFormat = EasyFC.IsNull(Dr("FPageNumberFormat"), "第[页号]页 共[页数]页", "", False)
            PrintInfo.ExporterShow = EasyFC.IsNull(Dr("FExporterShow"), True, "", False)
            PrintInfo.isListPrint = EasyFC.IsNull(Dr("FisListPrint"), True, "", False)
            PrintInfo.BodySpace = EasyFC.IsNull(Dr("FBodySpace"), 3, "", False)
            PrintInfo.HeaderSpace = EasyFC.IsNull(Dr("FHeaderSpace"), 3, "", False)
            PrintInfo.Redirect = EasyFC.IsNull(Dr("FRedirect"), True, "", False)
        End If
        ' When no row was found, Dr is Nothing and this call raises an error, but Resume Next
        ' carries on to the end of the method.
        Dr.Table.Dispose()
        Dr = Nothing
    End Sub
End Module
