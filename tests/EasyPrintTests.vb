Imports System.IO
Imports System.Windows.Forms
Imports Easy.Win
Imports Xunit

' EasyPrint (part 005): a grid previewed on pages with its page settings and print schemes, a designed print
' format chosen and printed, and a grid exported to Excel.
Public Class EasyPrintTests
    Implements IClassFixture(Of StockDatabaseFixture)

    ''' <summary>
    ''' The admin session's connection, used to seed and count rows of the print tables around the
    ''' previews.
    ''' </summary>
    Private ReadOnly m_Cnn As EasyDBConnection
    Private ReadOnly m_Print As New Easy.Win.EasyPrint.EasyPrint

    ''' <summary>
    ''' The fixture is shared by every fact in the class, so rows one fact inserts stay for the
    ''' others. Each fact therefore uses its own print ID (P01, P01B, P01C, and so on) or parent ID
    ''' (StockIn, StockOut), which keeps its counts and chosen schemes apart.
    ''' </summary>
    Public Sub New(ByVal Db As StockDatabaseFixture)
        Dim eu = Db.LoginAsAdmin()
        ReportDefinitions.Wire(eu)
        m_Cnn = eu.Connection
    End Sub

    ''' <summary>
    ''' Builds a 70-row grid docked in Host. Codes run A001 to A070, names are numbered 1 to 70, and
    ''' quantities are i*3, so row 70 holds 210. The captions are set after Fill has built the
    ''' columns.
    ''' </summary>
    Private Shared Function StockGrid(ByVal Host As Form) As EasyGrid
        Dim t As New DataTable
        t.Columns.Add("FCode", GetType(String))
        t.Columns.Add("FName", GetType(String))
        t.Columns.Add("FQty", GetType(Double))
        For i As Integer = 1 To 70
            ' ToString("000") pads the number to three digits, so 1 becomes A001 and 70 becomes
            ' A070.
            t.Rows.Add("A" & i.ToString("000"), "物料 " & i, i * 3)
        Next
        Dim g As New EasyGrid With {.Dock = DockStyle.Fill, .Name = "GridStock"}
        Host.Controls.Add(g)
        g.Fill(t, True)
        g.Cols(0).Caption = "编码"
        g.Cols(1).Caption = "名称"
        g.Cols(2).Caption = "数量"
        Return g
    End Function

    ''' <summary>
    ''' Each call makes a new folder named by a fresh GUID under the temp path. A fixed file name
    ''' can therefore repeat between runs without meeting an earlier file.
    ''' </summary>
    Private Shared Function TempFile(ByVal Name As String) As String
        Dim dir = Path.Combine(Path.GetTempPath(), "easy-print-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return Path.Combine(dir, Name)
    End Function

    <Fact>
    Public Sub AGridExportedToExcelIsWrittenWithItsTitleCaptionsAndRows()
        Dim FileName = TempFile("库存.xls")
        Using Host As New Form
            Dim g = StockGrid(Host)
            Host.Show()
            Using d As New FormDriver
                ' The file dialog is answered with FileName, so the export writes the file that is
                ' opened below.
                d.On("DialogForm", Sub(f, n) Ui.AnswerFileDialog(f, FileName))
                m_Print.ExportData("库存表", "范围：全部", g, True, False, "库存")
                ' The only message shown is the success question that names the written file.
                Assert.Equal(New String() {"已成功导出到文档" & FileName & "，是否打开该文档？"}, d.Messages.ToArray())
            End Using
        End Using
        ' The sheet layout checked here: row 0 holds the title, row 1 the subtitle, row 2 the
        ' captions, then one row per grid row. Item 70 therefore lands on row 72, with quantity
        ' 70*3 = 210 in column 2.
        Using s = File.OpenRead(FileName)
            Dim Sheet = New NPOI.HSSF.UserModel.HSSFWorkbook(s).GetSheetAt(0)
            Assert.Equal("库存表", Sheet.GetRow(0).GetCell(0).StringCellValue)
            Assert.Equal("范围：全部", Sheet.GetRow(1).GetCell(0).StringCellValue)
            Assert.Equal(New String() {"编码", "名称", "数量"}, Enumerable.Range(0, 3).Select(Function(c) Sheet.GetRow(2).GetCell(c).StringCellValue).ToArray())
            Assert.Equal("A001", Sheet.GetRow(3).GetCell(0).StringCellValue)
            Assert.Equal(210.0, Sheet.GetRow(72).GetCell(2).NumericCellValue)
        End Using
    End Sub

    <Fact>
    Public Sub APreviewedGridIsLaidOutOnPagesUnderItsTitle()
        Dim Pages As Integer, Title As String = Nothing
        Using Host As New Form
            Dim g = StockGrid(Host)
            Host.Show()
            Using d As New FormDriver
                ' Any FrmAbout form that shows is closed at once, so it does not hold up the
                ' preview.
                d.On("FrmAbout", Sub(f, n) f.Close())
                d.On("frmPreview", Sub(f, n)
                                       ' The preview control is held as Object and read
                                       ' late-bound, so PageCount and DocumentName are taken
                                       ' without naming its type.
                                       Dim p As Object = f.Controls.Find("C1PrintPreview1", True)(0)
                                       Pages = p.PageCount
                                       Title = p.DocumentName
                                       Ui.ClickPreviewButton(f, "c1pBtnClose")
                                   End Sub)
                m_Print.Preview("P01", g, "物料清单", "全部物料")
            End Using
        End Using
        Assert.Equal("物料清单", Title)
        ' The 70 rows are expected to need more than one page.
        Assert.True(Pages >= 2, "pages: " & Pages)
    End Sub

    <Fact>
    Public Sub PageSettingsSavedAsTheDefaultSchemeAreUsedByTheNextPreview()
        Dim Portrait, Landscape, Again As Integer
        Dim LandscapeAgain As Boolean
        Using Host As New Form
            Dim g = StockGrid(Host)
            Host.Show()
            Using d As New FormDriver
                d.On("FrmAbout", Sub(f, n) f.Close())
                ' RadioButton2 is the page setup choice that the later check of
                ' PageSettings.Landscape reads back as True.
                d.On("frmPageSetting", Sub(f, n)
                                           Ui.Find(Of RadioButton)(f, "RadioButton2").Checked = True
                                           FormDriver.Click(f, "btnOk")
                                       End Sub)
                d.On("frmPreview", Sub(f, n)
                                       Dim p As Object = f.Controls.Find("C1PrintPreview1", True)(0)
                                       ' The handler branches on n, the showing of the preview. On
                                       ' the first showing it records the portrait page count and
                                       ' opens page setup, after which the handler runs again. On
                                       ' the second showing it records the landscape count, saves
                                       ' the settings as the scheme and closes.
                                       Select Case n
                                           Case 0
                                               Portrait = p.PageCount
                                               Ui.ClickPreviewButton(f, "c1pBtnPageSetup1")
                                           Case 1
                                               Landscape = p.PageCount
                                               Ui.ClickPreviewButton(f, "c1pBtnSaveProj")
                                               Ui.ClickPreviewButton(f, "c1pBtnClose")
                                       End Select
                                   End Sub)
                m_Print.Preview("P01B", g, "物料清单")
                ' The handler is replaced before the second Preview of the same print ID. That
                ' preview must come up landscape, with the page count recorded after page setup.
                d.On("frmPreview", Sub(f, n)
                                       Dim p As Object = f.Controls.Find("C1PrintPreview1", True)(0)
                                       Again = p.PageCount
                                       LandscapeAgain = m_Print.PrintDocument.PageSettings.Landscape
                                       Ui.ClickPreviewButton(f, "c1pBtnClose")
                                   End Sub)
                m_Print.Preview("P01B", g, "物料清单")
            End Using
        End Using
        ' Portrait and landscape must lay the 70 rows on different numbers of pages. Otherwise the
        ' equality below could not show that the saved settings were used.
        Assert.NotEqual(Portrait, Landscape)
        Assert.True(LandscapeAgain)
        Assert.Equal(Landscape, Again)
    End Sub
    ' The text of the PDF the PDF printer (cups-pdf) writes for a job, once a file holding Marker shows up.
    Private Shared Function PrintedText(ByVal Marker As String, ByVal Since As Date) As String
        ' Polls up to 60 rounds, one second apart, so for about a minute. Each round scans both
        ' folders, subfolders included, for PDFs last written no earlier than one second before
        ' Since.
        For i As Integer = 1 To 60
            For Each Folder In {Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF"), "/var/spool/cups-pdf"}
                If Not Directory.Exists(Folder) Then Continue For
                For Each f In Directory.GetFiles(Folder, "*.pdf", SearchOption.AllDirectories).Where(Function(x) File.GetLastWriteTime(x) >= Since.AddSeconds(-1))
                    ' Each candidate is turned into text by pdftotext, which writes to standard
                    ' output ("-"). The output is read to its end before waiting for the process
                    ' to exit.
                    Dim p = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("pdftotext", """" & f & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
                    Dim Text = p.StandardOutput.ReadToEnd()
                    p.WaitForExit()
                    If Text.Contains(Marker) Then Return Text
                Next
            Next
            Threading.Thread.Sleep(1000)
        Next
        ' Returns Nothing when no PDF holding Marker shows up in time. The caller's NotNull check
        ' then fails.
        Return Nothing
    End Function

    ' A grid printed on the (PDF) printer comes out with its title and cells as text, not only its lines.
    <Fact>
    Public Sub APrintedGridHasItsTextOnThePage()
        ' Ticks modulo 100000000 keeps at most eight digits. This gives a title that picks this
        ' job's PDF out of files left by earlier jobs.
        Dim Marker = "Stock" & (Now.Ticks Mod 100000000).ToString()
        ' Taken before printing, so PrintedText only looks at PDFs written from one second before
        ' this moment.
        Dim Since = Now
        Using Host As New Form
            Dim g = StockGrid(Host)
            Host.Show()
            Using d As New FormDriver
                d.On("FrmAbout", Sub(f, n) f.Close())
                ' The printer settings dialog is skipped, so the job is sent without any user
                ' step.
                m_Print.Print("P01D", g, Marker, ShowPrinterSettingsDialog:=False)
                Assert.Empty(d.Messages)
            End Using
        End Using
        Dim Text = PrintedText(Marker, Since)
        Assert.NotNull(Text)
        ' A grid cell value, not only the title used as the marker, must appear in the extracted
        ' text.
        Assert.Contains("A001", Text)
    End Sub

    ' A print scheme saved as shared (in the server's database) is chosen with 选定 in the next preview, whose
    ' page then takes its settings; page setup works on a grid whose filter row was shown and hidden.
    <Fact>
    Public Sub ASharedPrintSchemeIsSavedAndChosenInTheNextPreview()
        Dim Landscape As Boolean
        Using Host As New Form
            Dim g = StockGrid(Host)
            Host.Show()
            ' The filter row is shown and then hidden before any preview, leaving the grid in the
            ' state that page setup has to cope with.
            g.ShowFilterRow = True
            g.ShowFilterRow = False
            Using d As New FormDriver
                d.On("FrmAbout", Sub(f, n) f.Close())
                ' Page setup switches the page to landscape by choosing RadioButton2 and
                ' confirming.
                d.On("frmPageSetting", Sub(f, n)
                                           Ui.Find(Of RadioButton)(f, "RadioButton2").Checked = True
                                           FormDriver.Click(f, "btnOk")
                                       End Sub)
                ' The save-as box names the scheme 共享横向 and picks RadioButton2, the option for the
                ' shared kind of scheme.
                d.On("frmSaveAsProj", Sub(f, n)
                                          FormDriver.SetText(f, "txtProjName", "共享横向")
                                          Ui.Find(Of RadioButton)(f, "RadioButton2").Checked = True
                                          FormDriver.Click(f, "btnOK")
                                      End Sub)
                ' On its first showing the manager opens save-as. On any later showing it is
                ' cancelled.
                d.On("frmProjMgr", Sub(f, n) If n = 0 Then Ui.ClickCommand(f, "cmdSaveAsProj") Else FormDriver.Click(f, "btnCancel"))
                ' First pass: showing 0 opens page setup, showing 1 opens the scheme manager, and
                ' any later showing closes the preview.
                d.On("frmPreview", Sub(f, n)
                                       Select Case n
                                           Case 0 : Ui.ClickPreviewButton(f, "c1pBtnPageSetup1")
                                           Case 1 : Ui.ClickPreviewButton(f, "c1pBtnProjMgr")
                                           Case Else : Ui.ClickPreviewButton(f, "c1pBtnClose")
                                       End Select
                                   End Sub)
                m_Print.Preview("P01C", g, "物料清单")
                ' Second pass: the second root node's children are the scheme names. The scheme
                ' saved above is selected among them and confirmed.
                d.On("frmProjMgr", Sub(f, n)
                                       Dim Tree = Ui.Find(Of TreeView)(f, "TreeView1")
                                       Tree.Nodes(1).Expand()
                                       Tree.SelectedNode = Tree.Nodes(1).Nodes.Cast(Of TreeNode)().Single(Function(x) x.Text = "共享横向")
                                       FormDriver.Click(f, "btnOk")
                                   End Sub)
                d.On("frmPreview", Sub(f, n)
                                       ' The new preview first opens in portrait. The landscape
                                       ' read on the next showing therefore comes from choosing
                                       ' the scheme, not from leftover settings.
                                       If n = 0 Then
                                           Assert.False(m_Print.PrintDocument.PageSettings.Landscape)
                                           Ui.ClickPreviewButton(f, "c1pBtnProjMgr")
                                       Else
                                           Landscape = m_Print.PrintDocument.PageSettings.Landscape
                                           Ui.ClickPreviewButton(f, "c1pBtnClose")
                                       End If
                                   End Sub)
                m_Print.Preview("P01C", g, "物料清单")
                Assert.Empty(d.Messages)
            End Using
        End Using
        Assert.True(Landscape)
        ' Exactly one row must hold the scheme name under this print ID.
        Assert.Equal(1, CInt(m_Cnn.GetSingleValue("Select count(*) from t_print_proj Where FPrintID='P01C' And FProjName=N'共享横向'")))
    End Sub

    ' A shared scheme renamed to the name of another one is refused, and its node keeps the name the database keeps.
    <Fact>
    Public Sub ASharedSchemeRenamedToATakenNameKeepsItsName()
        ' Two schemes are seeded for P01E, so renaming 方案B to 方案A collides with an existing name.
        m_Cnn.Execute("Insert into t_print_proj(FPrintID,FProjName,FIndex) Values('P01E',N'方案A',1)")
        m_Cnn.Execute("Insert into t_print_proj(FPrintID,FProjName,FIndex) Values('P01E',N'方案B',2)")
        Dim Names As String() = Nothing
        Using Host As New Form
            Dim g = StockGrid(Host)
            Host.Show()
            Using d As New FormDriver
                d.On("FrmAbout", Sub(f, n) f.Close())
                ' the input box of the new name
                d.On("Form", Sub(f, n)
                                 ' The "Form" handler also fires for the host form, so the host is
                                 ' skipped. The single text box gets the taken name, and the
                                 ' accept button is clicked through BeginInvoke so the click runs
                                 ' from the message loop after the handler returns.
                                 If f Is Host Then Exit Sub
                                 f.Controls.OfType(Of TextBox)().Single().Text = "方案A"
                                 f.BeginInvoke(New MethodInvoker(Sub() f.AcceptButton.PerformClick()))
                             End Sub)
                d.On("frmProjMgr", Sub(f, n)
                                       Dim Tree = Ui.Find(Of TreeView)(f, "TreeView1")
                                       If n = 0 Then
                                           Tree.Nodes(1).Expand()
                                           Tree.SelectedNode = Tree.Nodes(1).Nodes.Cast(Of TreeNode)().Single(Function(x) x.Text = "方案B")
                                           ' The rename command is read by reflection from the
                                           ' manager, and its non-public Invoke is called with a
                                           ' mouse source, as a click would. It is posted with
                                           ' BeginInvoke so the rename box opens after this
                                           ' handler has returned.
                                           Dim c = CType(f.GetType().GetProperty("cmdEditProjName", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).GetValue(f, Nothing), C1.Win.C1Command.C1Command)
                                           f.BeginInvoke(New MethodInvoker(Sub() GetType(C1.Win.C1Command.C1Command).GetMethod("Invoke", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(c, New Object() {C1.Win.C1Command.ClickSourceEnum.Mouse, Nothing})))
                                       Else
                                           ' On the manager's next showing the scheme names are
                                           ' read and sorted ordinally, so the comparison does not
                                           ' depend on the order of the tree.
                                           Names = Tree.Nodes(1).Nodes.Cast(Of TreeNode)().Select(Function(x) x.Text).OrderBy(Function(x) x, StringComparer.Ordinal).ToArray()
                                           FormDriver.Click(f, "btnCancel")
                                       End If
                                   End Sub)
                d.On("frmPreview", Sub(f, n) Ui.ClickPreviewButton(f, If(n = 0, "c1pBtnProjMgr", "c1pBtnClose")))
                m_Print.Preview("P01E", g, "物料清单")
                ' The only message is the name-taken notice; no other error surfaces.
                Assert.Equal(New String() {"该方案名称已存在！"}, d.Messages.ToArray())
            End Using
        End Using
        Assert.Equal(New String() {"方案A", "方案B"}, Names)
    End Sub

    ' A right-click on the blank part of the scheme tree, below its last scheme, keeps the chosen scheme, so 删除
    ' from the context menu then deletes it.
    <Fact>
    Public Sub ARightClickBelowTheSchemesKeepsTheChosenOneForDelete()
        m_Cnn.Execute("Insert into t_print_proj(FPrintID,FProjName,FIndex) Values('P01F',N'旧方案',1)")
        Dim Failure As String = Nothing, Messages As String() = Nothing
        Using Host As New Form
            Dim g = StockGrid(Host)
            Host.Show()
            Using d As New FormDriver
                ' Every question box is answered Yes, which confirms the delete.
                d.Answer = Function(t) DialogResult.Yes
                d.On("FrmAbout", Sub(f, n) f.Close())
                d.On("frmProjMgr", Sub(f, n)
                                       Dim Tree = Ui.Find(Of TreeView)(f, "TreeView1")
                                       If n = 0 Then
                                           Tree.Nodes(1).Expand()
                                           Tree.SelectedNode = Tree.Nodes(1).Nodes.Cast(Of TreeNode)().Single(Function(x) x.Text = "旧方案")
                                           ' OnMouseDown is invoked by reflection with a
                                           ' right-button press 5 pixels in from the left and 5
                                           ' above the bottom of the tree's client area. With one
                                           ' scheme in the tree, that point lies below its node.
                                           GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Tree, New Object() {New MouseEventArgs(MouseButtons.Right, 1, 5, Tree.ClientSize.Height - 5, 0)})
                                           Dim c = f.GetType().GetProperty("cmdDeleteProj", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).GetValue(f, Nothing)
                                           ' The delete command runs posted. A
                                           ' TargetInvocationException from the reflected call is
                                           ' unwrapped, and its inner type name is kept in
                                           ' Failure, so the assertion below reports the failure
                                           ' instead of it escaping in the message loop.
                                           f.BeginInvoke(New MethodInvoker(Sub()
                                                                               Try
                                                                                   GetType(C1.Win.C1Command.C1Command).GetMethod("Invoke", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(c, New Object() {C1.Win.C1Command.ClickSourceEnum.Mouse, Nothing})
                                                                               Catch ex As Reflection.TargetInvocationException
                                                                                   Failure = ex.InnerException.GetType().Name
                                                                               End Try
                                                                           End Sub))
                                       Else
                                           FormDriver.Click(f, "btnCancel")
                                       End If
                                   End Sub)
                d.On("frmPreview", Sub(f, n) Ui.ClickPreviewButton(f, If(n = 0, "c1pBtnProjMgr", "c1pBtnClose")))
                m_Print.Preview("P01F", g, "物料清单")
                Messages = d.Messages.ToArray()
            End Using
        End Using
        Assert.Null(Failure)
        ' One question that names 旧方案 shows the delete was asked for the scheme selected before
        ' the right-click.
        Assert.Equal(New String() {"确定删除选定方案：旧方案"}, Messages)
        Assert.Equal(0, CInt(m_Cnn.GetSingleValue("Select count(*) from t_print_proj Where FPrintID='P01F'")))
    End Sub

    ' The last scheme of the tree, a shared one, deleted from the context menu: OK then closes the manager without a
    ' scheme chosen.
    <Fact>
    Public Sub OKAfterTheLastSchemeOfTheTreeIsDeletedClosesTheManager()
        m_Cnn.Execute("Insert into t_print_proj(FPrintID,FProjName,FIndex) Values('P01G',N'末方案',1)")
        Dim Failure As String = Nothing, Messages As String() = Nothing, Opened As Integer
        Using Host As New Form
            Dim g = StockGrid(Host)
            Host.Show()
            Using d As New FormDriver
                d.Answer = Function(t) DialogResult.Yes
                d.On("FrmAbout", Sub(f, n) f.Close())
                d.On("frmProjMgr", Sub(f, n)
                                       Dim Tree = Ui.Find(Of TreeView)(f, "TreeView1")
                                       ' Opened ends as the number of times the manager showed.
                                       Opened = n + 1
                                       If n = 0 Then
                                           Tree.Nodes(1).Expand()
                                           Tree.SelectedNode = Tree.Nodes(1).Nodes.Cast(Of TreeNode)().Single(Function(x) x.Text = "末方案")
                                           Dim c = f.GetType().GetProperty("cmdDeleteProj", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).GetValue(f, Nothing)
                                           f.BeginInvoke(New MethodInvoker(Sub() GetType(C1.Win.C1Command.C1Command).GetMethod("Invoke", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(c, New Object() {C1.Win.C1Command.ClickSourceEnum.Mouse, Nothing})))
                                       ElseIf n = 1 Then
                                           ' On the second showing OK is clicked with the deleted
                                           ' scheme gone. The click is posted and wrapped, so any
                                           ' exception is kept in Failure.
                                           Dim b = Ui.Find(Of Button)(f, "btnOk")
                                           f.BeginInvoke(New MethodInvoker(Sub()
                                                                               Try
                                                                                   b.PerformClick()
                                                                               Catch ex As Exception
                                                                                   Failure = ex.GetType().Name
                                                                               End Try
                                                                           End Sub))
                                       Else
                                           FormDriver.Click(f, "btnCancel")
                                       End If
                                   End Sub)
                d.On("frmPreview", Sub(f, n) Ui.ClickPreviewButton(f, If(n = 0, "c1pBtnProjMgr", "c1pBtnClose")))
                m_Print.Preview("P01G", g, "物料清单")
                Messages = d.Messages.ToArray()
            End Using
        End Using
        Assert.Null(Failure)
        ' Exactly two showings are expected; a third would reach the Cancel branch and set Opened
        ' to 3.
        Assert.Equal(2, Opened)
        Assert.Equal(New String() {"确定删除选定方案：末方案"}, Messages)
        Assert.Equal(0, CInt(m_Cnn.GetSingleValue("Select count(*) from t_print_proj Where FPrintID='P01G'")))
    End Sub

    <Fact>
    Public Sub AChosenPrintFormatIsRememberedAsDefaultAndRendersTheRecordsPaddedToItsRows()
        ' A minimal report named 入库单, with a header field of fixed text and a detail field bound
        ' to FCode.
        Dim Xml = "<Reports><Report><Name>入库单</Name><Section><Name>Header</Name><Field><Name>T</Name><Text>入库单</Text><Left>0</Left><Top>0</Top><Width>2880</Width><Height>400</Height></Field></Section>" &
                  "<Section><Name>Detail</Name><Field><Name>C</Name><Text>=FCode</Text><Left>0</Left><Top>0</Top><Width>1440</Width><Height>300</Height></Field></Section></Report></Reports>"
        ' Formats F1 and F2 are stored under StockIn with the same layout, neither flagged as
        ' default. Their display names are 入库单 followed by the ID.
        For Each f In New String() {"F1", "F2"}
            Dim p As New EasyDBConnection.ParameterCollection
            p.Add("@F", f, SqlDbType.NVarChar)
            p.Add("@X", Xml, SqlDbType.NVarChar)
            m_Cnn.Execute("Insert into t_pnt_form(FClass,FParentID,FFormatID,FFormatName,FIndex,FDefault,FVisible,FXMLDocument,FXmlReportName) Values(0,'StockIn',@F,N'入库单'+@F,1,0,1,@X,N'入库单')", p)
        Next
        ' Only F2 gets a print-row setting of 5 for grid 0, so a bill printed with it is padded to
        ' five rows.
        m_Cnn.Execute("Insert into t_pnt_ctl_grid(FClass,FParentID,FFormatID,FGridID,FPrintRows) Values(0,'StockIn','F2',0,5)")
        Dim Bill As New DataTable
        Bill.Columns.Add("FCode", GetType(String))
        Bill.Rows.Add("M01")
        Bill.Rows.Add("M02")
        Dim Chosen, Again As String, Pages As Integer, DocName As String = Nothing
        Using d As New FormDriver
            d.On("FrmAbout", Sub(f, n) f.Close())
            ' The first selection picks 入库单F2, sets it as the default and confirms.
            d.On("frmPrintFormatSel", Sub(f, n)
                                          Dim l = Ui.Find(Of ListView)(f, "ListView1")
                                          l.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = "入库单F2").Selected = True
                                          FormDriver.Click(f, "btnSetAsDefault")
                                          FormDriver.Click(f, "btnOk")
                                      End Sub)
            Chosen = m_Print.PrintFormatSel(Easy.Win.EasyPrint.PrintTemplateClassEnum.Bill, "StockIn")
            ' The second dialog is confirmed without touching the list. It must still return F2,
            ' from the default set above.
            d.On("frmPrintFormatSel", Sub(f, n) FormDriver.Click(f, "btnOk"))
            Again = m_Print.PrintFormatSel(Easy.Win.EasyPrint.PrintTemplateClassEnum.Bill, "StockIn")
            d.On("frmPreview", Sub(f, n)
                                   Dim p As Object = f.Controls.Find("C1PrintPreview1", True)(0)
                                   Pages = p.PageCount
                                   DocName = p.Document.DocumentName
                                   Ui.ClickPreviewButton(f, "c1pBtnClose")
                               End Sub)
            ' Preview with the returned format. Bill is changed in place: its 2 records gain 3
            ' rows to reach the 5 set for F2.
            m_Print.Preview(Easy.Win.EasyPrint.PrintTemplateClassEnum.Bill, "StockIn", Again, Bill)
            Assert.Empty(d.Messages)
        End Using
        Assert.Equal("F2", Chosen)
        Assert.Equal("F2", Again)
        ' The document name is the report name from the stored XML.
        Assert.Equal("入库单", DocName)
        Assert.True(Pages >= 1)
        Assert.Equal(5, Bill.Rows.Count)
    End Sub

    ' The built-in template set as the default is preselected when the dialog opens again, though a format of the
    ' table is flagged as its default.
    <Fact>
    Public Sub TheBuiltInTemplateSetAsDefaultIsPreselectedOverAFlaggedFormat()
        ' A StockOut format flagged FDefault = 1 competes with the built-in template for the
        ' preselection.
        m_Cnn.Execute("Insert into t_pnt_form(FClass,FParentID,FFormatID,FFormatName,FIndex,FDefault,FVisible) Values(0,'StockOut','F9',N'出库单F9',1,1,1)")
        Dim Chosen, Again As String
        Using d As New FormDriver
            d.On("frmPrintFormatSel", Sub(f, n)
                                          Ui.Find(Of ListView)(f, "ListView1").Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = "缺省模板").Selected = True
                                          FormDriver.Click(f, "btnSetAsDefault")
                                          FormDriver.Click(f, "btnOk")
                                      End Sub)
            Chosen = m_Print.PrintFormatSel(Easy.Win.EasyPrint.PrintTemplateClassEnum.Bill, "StockOut")
            d.On("frmPrintFormatSel", Sub(f, n) FormDriver.Click(f, "btnOk"))
            Again = m_Print.PrintFormatSel(Easy.Win.EasyPrint.PrintTemplateClassEnum.Bill, "StockOut")
            Assert.Empty(d.Messages)
        End Using
        ' The built-in template is returned as an empty format ID, both when chosen and when
        ' preselected again.
        Assert.Equal("", Chosen)
        Assert.Equal("", Again)
    End Sub

    ' A form printed on the default template (its controls where they stand) puts a field's label on the line of
    ' its value: on the page the label (same text and font as the value) has its ink as high as the value's.
    <Fact>
    Public Sub AFieldsLabelIsPrintedOnTheLineOfItsValue()
        Dim Page As Drawing.Bitmap = Nothing
        Using Host As New Form
            Dim f As New Drawing.Font("宋体", 9)
            ' Label and value share the same text and font, so their ink should have the same
            ' shape and only its height on the page can differ.
            Host.Controls.Add(New Input.EasyTextBox With {.LabelText = "单号", .LabelFont = f, .Font = f, .Text = "单号", .Bounds = New Drawing.Rectangle(10, 10, 215, 21)})
            Host.Show()
            Using d As New FormDriver
                d.On("FrmAbout", Sub(x, n) x.Close())
                d.On("frmPreview", Sub(x, n)
                                       ' Page 1 is captured as an image while the preview is still
                                       ' open, before the handler closes it.
                                       Page = m_Print.PrintDocument.PageAsMetafile(1, True)
                                       Ui.ClickPreviewButton(x, "c1pBtnClose")
                                   End Sub)
                m_Print.Preview("X06", Host)
            End Using
        End Using
        ' A pixel counts as ink when its brightness is below one half.
        Dim Ink = Function(x As Integer, y As Integer) Page.GetPixel(x, y).GetBrightness() < 0.5
        ' Left is the first column holding any ink, which is where the label starts.
        Dim Left = Enumerable.Range(0, Page.Width).First(Function(x) Enumerable.Range(0, Page.Height).Any(Function(y) Ink(x, y)))
        ' the label takes the first 35 pixels of the screen (52 at the page's 150 dpi), the value the rest
        Dim Top = Function(x0 As Integer, x1 As Integer) Enumerable.Range(0, Page.Height).First(Function(y) Enumerable.Range(x0, x1 - x0).Any(Function(x) Ink(x, y)))
        ' The top of the label band (Left to Left+45) minus the top of the value band (Left+55 to
        ' Left+120) must be within 3 pixels either way. The ten-pixel gap between the bands keeps
        ' them from sharing ink.
        Assert.InRange(Top(Left, Left + 45) - Top(Left + 55, Left + 120), -3, 3)
    End Sub

    ' A form whose multi-line memo field (no grid on the form) runs past the page bottom goes on with the memo's
    ' remaining lines on the next page.
    <Fact>
    Public Sub AMemoFieldRunningPastThePageBottomGoesOnOnTheNextPage()
        Dim Pages As Integer
        Using Host As New Form
            ' Forty lines of text start 600 pixels down in a 60-pixel box. They run past the first
            ' page, and the check below expects exactly one more page.
            Host.Controls.Add(New Input.EasyTextBox With {.MultiLine = True, .Font = New Drawing.Font("宋体", 9), .Bounds = New Drawing.Rectangle(10, 600, 215, 60),
                                                          .Text = String.Join(vbCrLf, Enumerable.Range(1, 40).Select(Function(i) "备注 " & i))})
            Host.Show()
            Using d As New FormDriver
                d.On("FrmAbout", Sub(x, n) x.Close())
                d.On("frmPreview", Sub(x, n)
                                       Pages = m_Print.PrintDocument.PageCount
                                       Ui.ClickPreviewButton(x, "c1pBtnClose")
                                   End Sub)
                m_Print.Preview("X06B", Host)
            End Using
        End Using
        Assert.Equal(2, Pages)
    End Sub
End Class
