' Print-preview form that shows the document built by the shared ModPrint module, either
' ModPrint.doc or ModPrint.C1Report, in a C1PrintPreview control. Load applies the skin and the
' localized tooltips and then raises a preview-load event. One ButtonClick handler dispatches
' every toolbar command, and most commands end by rebuilding the document through
' ModPrint.GenerateDocument. Four margin splitters and one column splitter are placed over the
' visible page using its rectangle, scroll offset, zoom factor and margins. The drag handlers
' share StartV, StartValue and two flags, and on drop they turn the pixel movement back into
' margin hundredths of an inch or a column width.
Imports C1.C1PrintDocument
Imports C1.Win.C1PrintPreview
Imports System.ComponentModel
Imports Easy
Imports Easy.Win.MiriBex
Imports System.Drawing.Printing

''' <summary>
''' Every piece of print state it reads or changes (document, report, grid and column info, printer
''' list, IDs) lives in ModPrint, not in this form.
''' </summary>
Friend Class frmPreview
    Inherits System.Windows.Forms.Form

#Region " Windows 窗体设计器生成的代码 "

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

    End Sub

#End Region
#Region "初始化及窗体事件"
    ''' <summary>
    ''' Custom toolbar images are appended to the preview's CustomImageList. Each button's
    ''' ImageIndex is read as Count - 1 right after an Add, so it points at the image just appended.
    ''' </summary>
    Private Sub frmPreview_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '工具栏图片列表，用自已定义的图片，转为相同大小
        C1PrintPreview1.ToolBar.CustomImageList.Images.Add(ImageList1.Images(0))
        ' Example: if the list held 10 images, the Add makes the count 11, so c1pBtnClose gets
        ' index 10.
        c1pBtnClose.ImageIndex = C1PrintPreview1.ToolBar.CustomImageList.Images.Count - 1
        C1PrintPreview1.ToolBar.CustomImageList.Images.Add(ImageList1.Images(1))
        c1pBtnFileSave1.ImageIndex = C1PrintPreview1.ToolBar.CustomImageList.Images.Count - 1
        C1PrintPreview1.ToolBar.CustomImageList.Images.Add(ImageList1.Images(2))
        c1pBtnProjMgr.ImageIndex = C1PrintPreview1.ToolBar.CustomImageList.Images.Count - 1
        C1PrintPreview1.ToolBar.CustomImageList.Images.Add(ImageList1.Images(3))
        ' ImageList1.Images(3) is appended with no button taking its index, so c1pBtnSetMargin
        ' gets the image that came from Images(4).
        C1PrintPreview1.ToolBar.CustomImageList.Images.Add(ImageList1.Images(4))
        c1pBtnSetMargin.ImageIndex = C1PrintPreview1.ToolBar.CustomImageList.Images.Count - 1

        ' The print button's tooltip shows the current printer name. In the non-default-language
        ' branch below it is replaced by localized text, and print, page setup and list print
        ' later set it back to a printer name.
        c1pBtnFilePrint1.ToolTipText = C1PrintPreview1.PageSettings.PrinterSettings.PrinterName
        If Not EasyUser.Skin Is Nothing Then
            Me.C1PrintPreview1.BackColor = EasyUser.Skin.CommandBackColor
            Me.C1PrintPreview1.StatusBar.BackColor = EasyUser.Skin.CommandBackColor
        End If
        ' Each call passes a language key and the Chinese text used in the designer. This runs
        ' only when the user's language is not the default one.
        If EasyUser.IsDefaultLanguage = False Then
            Me.Text = EasyUser.GetLanguageText("Print.frmPrint", "打印预览")
            Me.c1pBtnFileOpen1.ToolTipText = EasyUser.GetLanguageText("Print.frmPrint.ToolBar.c1pBtnFileOpen1", "打开")
            Me.c1pBtnFileSave1.ToolTipText = EasyUser.GetLanguageText("Print.frmPrint.ToolBar.c1pBtnFileSave1", "导出")
            Me.c1pBtnFilePrint1.ToolTipText = EasyUser.GetLanguageText("Print.frmPrint.ToolBar.c1pBtnFilePrint1", "打印")
            Me.c1pBtnPageSetup1.ToolTipText = EasyUser.GetLanguageText("Print.frmPrint.ToolBar.c1pBtnPageSetup1", "页面设置")
            Me.c1pBtnReflow1.ToolTipText = EasyUser.GetLanguageText("Print.frmPrint.ToolBar.c1pBtnReflow1", "重新预览")
            Me.c1pBtnSetMargin.ToolTipText = EasyUser.GetLanguageText("Print.frmPrint.ToolBar.c1pBtnPrinterList", "打印机队列")
            Me.c1pBtnShowNavigationBar1.ToolTipText = EasyUser.GetLanguageText("Print.frmPrint.ToolBar.c1pBtnShowNavigationBar1", "显示导航栏")
            Me.c1pBtnMouseHand1.ToolTipText = EasyUser.GetLanguageText("Print.frmPrint.ToolBar.c1pBtnMouseHand1", "移动")
            Me.c1pBtnMouseZoom1.ToolTipText = EasyUser.GetLanguageText("Print.frmPrint.ToolBar.c1pBtnMouseZoom1", "缩小")
            Me.c1pBtnMouseZoomOut1.ToolTipText = EasyUser.GetLanguageText("Print.frmPrint.ToolBar.c1pBtnMouseZoomOut1", "放大")
            Me.c1pBtnMouseSelect1.ToolTipText = EasyUser.GetLanguageText("Print.frmPrint.ToolBar.c1pBtnMouseSelect1", "选择文本")
            Me.c1pBtnFindText1.ToolTipText = EasyUser.GetLanguageText("Print.frmPrint.ToolBar.c1pBtnFindText1", "查找文本")
            Me.c1pBtnGoFirst1.ToolTipText = EasyUser.GetLanguageText("Print.frmPrint.ToolBar.c1pBtnGoFirst1", "第一页")
            Me.c1pBtnGoPrev1.ToolTipText = EasyUser.GetLanguageText("Print.frmPrint.ToolBar.c1pBtnGoPrev1", "上一页")
            Me.c1pBtnGoNext1.ToolTipText = EasyUser.GetLanguageText("Print.frmPrint.ToolBar.c1pBtnGoNext1", "下一页")
            Me.c1pBtnGoLast1.ToolTipText = EasyUser.GetLanguageText("Print.frmPrint.ToolBar.c1pBtnGoLast1", "最后一页")
            Me.c1pBtnViewActualSize1.ToolTipText = EasyUser.GetLanguageText("Print.frmPrint.ToolBar.c1pBtnViewActualSize1", "实际大小")
            Me.c1pBtnViewFullPage1.ToolTipText = EasyUser.GetLanguageText("Print.frmPrint.ToolBar.c1pBtnViewFullPage1", "整页")
            Me.c1pBtnViewPageWidth1.ToolTipText = EasyUser.GetLanguageText("Print.frmPrint.ToolBar.c1pBtnViewPageWidth1", "页宽")
            Me.c1pBtnViewTwoPages1.ToolTipText = EasyUser.GetLanguageText("Print.frmPrint.ToolBar.c1pBtnViewTwoPages1", "两页")
            Me.c1pBtnViewFourPages1.ToolTipText = EasyUser.GetLanguageText("Print.frmPrint.ToolBar.c1pBtnViewFourPages1", "四页")
            Me.c1pBtnSaveProj.ToolTipText = EasyUser.GetLanguageText("Print.frmPrint.ToolBar.c1pBtnSaveProj", "保存当前配置方案至默认方案")
            Me.c1pBtnProjMgr.ToolTipText = EasyUser.GetLanguageText("Print.frmPrint.ToolBar.c1pBtnProjMgr", "打印配置方案管理")
            Me.c1pBtnClose.ToolTipText = EasyUser.GetLanguageText("Print.frmPrint.ToolBar.c1pBtnClose", "关闭")
        End If


        ' Raised after the skin and tooltips are set, so handlers get this form in that state
        ' together with the current print IDs and print object.
        Dim InfoPreview As New EventHandler.PreviewFormLoadEventArgs
        InfoPreview.m_PrintID = ModPrint.PrintID
        InfoPreview.m_PrintTypeID = ModPrint.PrintTypeID
        InfoPreview.m_PrintObject = ModPrint.PrintObject
        IEventHandler._PreviewFormLoad(Me, InfoPreview)
        InfoPreview = Nothing

        ' Hooked here rather than through Handles. Every mouse move over the page drives both the
        ' margin splitters and the column-width splitter.
        AddHandler C1PrintPreview1.PreviewPane.DrawelMouseMove, AddressOf C1PrintPreviewPane_DrawelMouseMove
    End Sub

#End Region

#Region "按钮事件"
    ''' <summary>
    ''' Buttons are matched by reference against the form's toolbar buttons. Any other button whose
    ''' Tag is "User" is passed on as a user command through IEventHandler.
    ''' </summary>
    Private Sub C1PrintPreview1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles C1PrintPreview1.ButtonClick
        If e.Button Is c1pBtnClose Then
            Me.Close()
        ElseIf e.Button Is c1pBtnFilePrint1 Then
            ' Printing is ignored while the preview reports Busy.
            If C1PrintPreview1.Busy Then Exit Sub
            C1PrintPreview1.C1DocEngine.DisplayName = C1PrintPreview1.DocumentName
            ' PrintInfo.Redirect picks the parameterless Print overload. Otherwise Print(False, 0,
            ' 0) is used, the same overload that the list print uses with an explicit page range.
            If ModPrint.PrintInfo.Redirect Then
                C1PrintPreview1.Print()
            Else
                C1PrintPreview1.Print(False, 0, 0)
            End If
            ' After printing, the current settings are stored as the default scheme.
            ModPrint.SaveDefaultProj()

            ' Refreshed from PrinterSettings so the tooltip names whichever printer the settings
            ' hold after the print call.
            Me.c1pBtnFilePrint1.ToolTipText = C1PrintPreview1.PrinterSettings.PrinterName
            Dim InfoAfterPrint As New EventHandler.AfterPrintEventArgs
            InfoAfterPrint.m_PrintID = ModPrint.PrintID
            InfoAfterPrint.m_PrintTypeID = ModPrint.PrintTypeID
            InfoAfterPrint.ParentID = ModPrint.ParentID
            InfoAfterPrint.FormatID = ModPrint.FormatID
            InfoAfterPrint.AttachPrintID = ModPrint.AttachPrintID
            ' Only an MiriBex DataWindow is passed on; otherwise _FormatedDataWindow is left
            ' unset.
            If TypeOf (ModPrint.FormatedDataWindow) Is Easy.Win.MiriBex.DataWindow Then
                InfoAfterPrint._FormatedDataWindow = CType(ModPrint.FormatedDataWindow, Easy.Win.MiriBex.DataWindow)
            End If
            IEventHandler._AfterPrint(InfoAfterPrint)
            ' This only clears the local parameter; nothing later in this branch reads e.
            e = Nothing

            ModPrint.Print = True
        ElseIf e.Button Is c1pBtnPageSetup1 Then
            If C1PrintPreview1.Busy Then Exit Sub
            ' The dialog edits the generated document's settings when there is no C1Report.
            ' Otherwise it edits the report document's printer settings and their default page
            ' settings.
            Dim frm As New frmPageSetting
            If IsNothing(ModPrint.C1Report) Then
                frm.PrintSettings = ModPrint.doc.PageSettings.PrinterSettings
                frm.PageSettings = ModPrint.doc.PageSettings
            Else
                frm.PrintSettings = ModPrint.C1Report.Document.PrinterSettings
                frm.PageSettings = ModPrint.C1Report.Document.PrinterSettings.DefaultPageSettings
            End If

            ' On OK, a generated document is rebuilt, while a report only gets the dialog's
            ' printer settings assigned back. In both cases the preview then takes the dialog's
            ' printer and page settings.
            If frm.ShowDialog = DialogResult.OK Then
                If IsNothing(ModPrint.C1Report) Then
                    ModPrint.GenerateDocument(ModPrint.PrintObject, 0, 0, 0, 0)

                Else
                    ModPrint.C1Report.Document.PrinterSettings = frm.PrintSettings
                End If
                C1PrintPreview1.PrinterSettings = frm.PrintSettings
                C1PrintPreview1.PageSettings = frm.PageSettings
                c1pBtnFilePrint1.ToolTipText = C1PrintPreview1.PrinterSettings.PrinterName
            End If
            frm.Dispose()
            frm = Nothing
        ElseIf e.Button Is c1pBtnSaveProj Then
            ModPrint.SaveDefaultProj()
        ElseIf e.Button Is c1pBtnProjMgr Then
            If C1PrintPreview1.Busy Then Exit Sub
            Dim frm As New frmProjMgr
            frm.C1Prev = C1PrintPreview1
            ' The chosen scheme is taken while the dialog closes: once closed, its tree has no selection.
            Dim Chosen As TreeNode = Nothing
            AddHandler frm.FormClosing, Sub(s, a) Chosen = frm.TreeView1.SelectedNode
            If frm.ShowDialog = DialogResult.OK Then
                ' The selected node's text is used as the scheme name.
                Dim strProjName As String = Chosen.Text
                ' Children of the first root node are read through the local SQLite config
                ' connection, and children of the second root through ModMain.CnnMain. A node at
                ' any other place matches neither branch and loads nothing.
                If Chosen.Parent Is frm.TreeView1.Nodes(0) Then
                    ' If GetLocalConfigConnection returns False, nothing is read and the document
                    ' is not regenerated.
                    Dim cnn As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
                    If EasyUser.GetLocalConfigConnection(cnn) = True Then
                        ' Settings go into ModPrint.doc first, then options, items, grids, grid
                        ' columns and printers. GenerateDocument runs last so the rebuild uses all
                        ' of them.
                        ModPrint.ReadProjSetting(ModPrint.doc, cnn, strProjName, "", "")
                        ModPrint.ReadPrintOption(cnn, strProjName)
                        ModPrint.ReadItemInfo(cnn, strProjName)
                        ModPrint.ReadGridInfo(cnn, strProjName)
                        ModPrint.ReadGridColInfo(cnn, strProjName)
                        ModPrint.ReadPrinterList(cnn, strProjName)
                        ModPrint.GenerateDocument(ModPrint.PrintObject, 0, 0, 0, 0)
                    End If

                ElseIf Chosen.Parent Is frm.TreeView1.Nodes(1) Then
                    ModPrint.ReadProjSetting(ModPrint.doc, ModMain.CnnMain, strProjName, "", "")
                    ModPrint.ReadPrintOption(ModMain.CnnMain, strProjName)
                    ModPrint.ReadItemInfo(ModMain.CnnMain, strProjName)
                    ModPrint.ReadGridInfo(ModMain.CnnMain, strProjName)
                    ModPrint.ReadGridColInfo(ModMain.CnnMain, strProjName)
                    ModPrint.ReadPrinterList(ModMain.CnnMain, strProjName)
                    ModPrint.GenerateDocument(ModPrint.PrintObject, 0, 0, 0, 0)
                End If
            End If
            frm.Dispose()
            frm = Nothing
        ElseIf e.Button Is c1pBtnSetMargin Then
            ' The button acts as a toggle. On press, the splitters are placed over the
            ' lowest-index visible page; on release they are only hidden.
            e.Button.Pushed = Not e.Button.Pushed
            If e.Button.Pushed Then
                Dim Idx As Integer
                ' If no page is visible, the splitters keep their previous positions but are still
                ' shown.
                For Idx = 0 To C1PrintPreview1.C1PreviewPane.Pages.Count - 1
                    If C1PrintPreview1.C1PreviewPane.IsPageVisible(Idx) Then
                        ShowMarginSplitter(Idx)
                        Exit For
                    End If
                Next
            End If
            SplitterMarginLeft.Visible = e.Button.Pushed
            SplitterMarginTop.Visible = e.Button.Pushed
            SplitterMarginRight.Visible = e.Button.Pushed
            SplitterMarginBottom.Visible = e.Button.Pushed
        ElseIf e.Button Is c1pBtnReflow1 Then
            ' A generated document is rebuilt from the print object, while a report is only
            ' rendered again.
            If IsNothing(ModPrint.C1Report) Then
                ModPrint.GenerateDocument(ModPrint.PrintObject, 0, 0, 0, 0)
            Else
                ModPrint.C1Report.Render()
            End If
        ElseIf e.Button Is c1pBtnShowNavigationBar1 Then
            ' ShowMarginSplitter adds the pane's Left and Top, so in margin mode the splitters are
            ' placed again after the navigation bar is toggled.
            If c1pBtnSetMargin.Pushed Then
                Dim Idx As Integer
                For Idx = 0 To C1PrintPreview1.C1PreviewPane.Pages.Count - 1
                    If C1PrintPreview1.C1PreviewPane.IsPageVisible(Idx) Then
                        ShowMarginSplitter(Idx)
                        Exit For
                    End If
                Next
            End If
        ElseIf e.Button Is c1pBtnHelp1 Then
            EasyUser.Help(Me, "EasyPrint", Me.Name, ModPrint.PrintID, Me.Text)
        ElseIf e.Button.Tag = "User" Then
            If C1PrintPreview1.Busy Then Exit Sub
            Dim InfoPreviewCmdClick As New EventHandler.PreviewCommandClickEventArgs
            InfoPreviewCmdClick.m_PrintID = ModPrint.PrintID
            InfoPreviewCmdClick.m_PrintTypeID = ModPrint.PrintTypeID
            InfoPreviewCmdClick.m_CommandName = e.Button.Name
            InfoPreviewCmdClick.m_PrintObject = ModPrint.PrintObject
            IEventHandler._PreviewCommandClick(Me, InfoPreviewCmdClick)
            If InfoPreviewCmdClick.ReGenerateDocument Then
                ModPrint.GenerateDocument(ModPrint.PrintObject, 0, 0, 0, 0)
            End If
            InfoPreviewCmdClick = Nothing
        End If
    End Sub
    ''' <summary>
    ''' The save dialog starts with the document name. The splash is shown and refreshed so its text
    ''' is painted before ExportToPDF blocks the UI thread.
    ''' </summary>
    Private Sub mnuSaveAsPdf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveAsPdf.Click
        Dim frm As New System.Windows.Forms.SaveFileDialog
        frm.Filter = "pdf文件(*.pdf)|*.pdf"
        frm.FileName = ModPrint.doc.DocumentName
        If frm.ShowDialog = DialogResult.OK Then
            Dim Splash As New Easy.Win.EasyPrint.frmSplash
            Splash.Show()
            Splash.Label1.Text = "正在生成pdf文件..."
            Splash.Refresh()
            ModPrint.doc.ExportToPDF(frm.FileName, True)
            Splash.Close()
            Splash.Dispose()
            Splash = Nothing
        End If
        frm.Dispose()
        frm = Nothing
    End Sub
    ''' <summary>
    ''' Only page 1 is rendered, through PageAsMetafile, and saved as PNG. A multi-page document
    ''' exports just its first page.
    ''' </summary>
    Private Sub mnuSaveAsPng_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveAsPng.Click
        Dim frm As New System.Windows.Forms.SaveFileDialog
        frm.Filter = "png文件(*.png)|*.png"
        frm.FileName = ModPrint.doc.DocumentName
        If frm.ShowDialog = DialogResult.OK Then
            Dim Splash As New Easy.Win.EasyPrint.frmSplash
            Splash.Show()
            Splash.Label1.Text = "正在生成png图片文件..."
            Splash.Refresh()
            ' Using disposes the metafile image once it has been saved.
            Using Mf As System.Drawing.Image = ModPrint.doc.PageAsMetafile(1, True)
                Mf.Save(frm.FileName, System.Drawing.Imaging.ImageFormat.Png)
            End Using
            Splash.Close()
            Splash.Dispose()
            Splash = Nothing
        End If
        frm.Dispose()
        frm = Nothing
    End Sub
    ''' <summary>
    ''' Lays the four margin splitters over page PageIdx in form coordinates: the page rectangle,
    ''' plus AutoScrollPosition (zero or negative when scrolled), plus the margin, plus the pane's
    ''' offset in the form. Margins are in hundredths of an inch: they are divided by 100, converted
    ''' from inches to twips, then multiplied by ZoomFactor. Example: Margins.Left = 100 gives 1
    ''' inch = 1440 twips, and at a ZoomFactor of 0.05 that is 72 pixels from the page edge.
    ''' </summary>
    Private Sub ShowMarginSplitter(ByVal PageIdx As Integer)
        Dim Rec As Rectangle = C1PrintPreview1.C1PreviewPane.PageRectangle(PageIdx)
        Dim U As New Unit
        SplitterMarginLeft.Left = Rec.X + C1PrintPreview1.C1PreviewPane.AutoScrollPosition.X + U.ConvertUnit(C1PrintPreview1.PageSettings.Margins.Left / 100, UnitTypeEnum.Inch, UnitTypeEnum.Twip) * C1PrintPreview1.PreviewPane.ZoomFactor + C1PrintPreview1.C1PreviewPane.Left
        SplitterMarginLeft.Top = Rec.Y + C1PrintPreview1.C1PreviewPane.AutoScrollPosition.Y + C1PrintPreview1.C1PreviewPane.Top
        SplitterMarginLeft.Height = Rec.Height

        SplitterMarginTop.Left = Rec.X + C1PrintPreview1.C1PreviewPane.AutoScrollPosition.X + C1PrintPreview1.C1PreviewPane.Left
        SplitterMarginTop.Top = Rec.Y + C1PrintPreview1.C1PreviewPane.AutoScrollPosition.Y + U.ConvertUnit(C1PrintPreview1.PageSettings.Margins.Top / 100, UnitTypeEnum.Inch, UnitTypeEnum.Twip) * C1PrintPreview1.PreviewPane.ZoomFactor + C1PrintPreview1.C1PreviewPane.Top
        SplitterMarginTop.Width = Rec.Width

        ' The right and bottom splitters are measured inward from Rec.Right and Rec.Bottom, so
        ' their margins are subtracted.
        SplitterMarginRight.Left = Rec.Right + C1PrintPreview1.C1PreviewPane.AutoScrollPosition.X - U.ConvertUnit(C1PrintPreview1.PageSettings.Margins.Right / 100, UnitTypeEnum.Inch, UnitTypeEnum.Twip) * C1PrintPreview1.PreviewPane.ZoomFactor + C1PrintPreview1.C1PreviewPane.Left
        ' Copies the left splitter's Top, so the left splitter must be placed first. The bottom
        ' splitter likewise copies the top splitter's Left.
        SplitterMarginRight.Top = SplitterMarginLeft.Top
        SplitterMarginRight.Height = Rec.Height

        SplitterMarginBottom.Left = SplitterMarginTop.Left
        SplitterMarginBottom.Top = Rec.Bottom + C1PrintPreview1.C1PreviewPane.AutoScrollPosition.Y - U.ConvertUnit(C1PrintPreview1.PageSettings.Margins.Bottom / 100, UnitTypeEnum.Inch, UnitTypeEnum.Twip) * C1PrintPreview1.PreviewPane.ZoomFactor + C1PrintPreview1.C1PreviewPane.Top
        SplitterMarginBottom.Width = Rec.Width

        U = Nothing
        Rec = Nothing
    End Sub
    ''' <summary>
    ''' When the preview status changes while margin mode is on, the splitters move to the first
    ''' visible page.
    ''' </summary>
    Private Sub C1PrintPreview1_PreviewStatusChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles C1PrintPreview1.PreviewStatusChanged
        If Me.c1pBtnSetMargin.Pushed Then
            Dim Idx As Integer
            For Idx = 0 To C1PrintPreview1.C1PreviewPane.Pages.Count - 1
                If C1PrintPreview1.C1PreviewPane.IsPageVisible(Idx) Then
                    ShowMarginSplitter(Idx)
                    Exit For
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Stores the printer each page query reports into ModPrint.PrinterNameSendTo.
    ''' </summary>
    Private Sub C1PrintPreview1_PrintQueryPageSettings(ByVal sender As Object, ByVal e As System.Drawing.Printing.QueryPageSettingsEventArgs) Handles C1PrintPreview1.PrintQueryPageSettings
        ModPrint.PrinterNameSendTo = e.PageSettings.PrinterSettings.PrinterName
    End Sub


    ''' <summary>
    ''' Prints the whole document once for each printer in ModPrint.PrinterList. That is a VB
    ''' Collection, so it is 1-based and the loop runs 1 To Count.
    ''' </summary>
    Private Sub mnuListPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuListPrint.Click
        Dim i As Integer
        Dim PaperName As String = C1PrintPreview1.PageSettings.PaperSize.PaperName
        ' Saved first because each printer below reloads the default scheme for its own printer
        ' name, so the current edits are written before they are read back.
        ModPrint.SaveDefaultProj()
        With C1PrintPreview1
            For i = 1 To ModPrint.PrinterList.Count
                Try
                    .PrinterSettings.PrinterName = CType(ModPrint.PrinterList(i), String)
                    ' XML templates load the scheme into the preview's PrintDocument and reflow
                    ' it. Every other type sets the printer on ModPrint.doc, loads the scheme and
                    ' regenerates the document.
                    Select Case ModPrint.PrintTypeID
                        Case PrintTemplateTypeEnum.XML, PrintTemplateTypeEnum.XMLFormat
                            ModPrint.ReadProjSetting(C1PrintPreview1.PrintDocument, Nothing, "默认方案", "", CType(ModPrint.PrinterList(i), String))
                            C1PrintPreview1.Reflow()
                        Case Else
                            ModPrint.doc.PageSettings.PrinterSettings.PrinterName = CType(ModPrint.PrinterList(i), String)
                            ModPrint.ReadProjSetting(ModPrint.doc, Nothing, "默认方案", "", CType(ModPrint.PrinterList(i), String))
                            ModPrint.GenerateDocument(ModPrint.PrintObject, 0, 0, 0, 0)
                    End Select
                    ' Prints pages 1 to PageCount. Any exception for one printer is swallowed, and
                    ' the loop goes on with the next printer.
                    .Print(False, 1, C1PrintPreview1.PageCount)
                Catch Ex As Exception
                End Try
            Next
            ' After the loop the preview keeps the last printer's settings. For example, with two
            ' printers the tooltip ends up showing the second printer's name.
            c1pBtnFilePrint1.ToolTipText = C1PrintPreview1.PageSettings.PrinterSettings.PrinterName
        End With
    End Sub

    ''' <summary>
    ''' On OK, the printer list is replaced by the checked items of the dialog's list view; on
    ''' Cancel, the old list stays as it is.
    ''' </summary>
    Private Sub mniPrintListSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniPrintListSet.Click
        Dim frm As New frmPrinterList
        If frm.ShowDialog = DialogResult.OK Then
            ModPrint.PrinterList = Nothing
            ModPrint.PrinterList = New Collection
            With frm.Lv
                Dim i As Integer
                For i = 0 To .Items.Count - 1
                    If .Items(i).Checked = True Then
                        ' The item text is both the value and the key. A second item with the same
                        ' text would make Collection.Add raise an error for the duplicate key.
                        ModPrint.PrinterList.Add(.Items(i).Text, .Items(i).Text)
                    End If
                Next
            End With
        End If

        frm.Dispose()
        frm = Nothing
    End Sub
#End Region

#Region "多行表内调整列宽"
    ''' <summary>
    ''' In margin mode the splitters follow the page under the mouse and are forced visible. The
    ''' column-edge hit test runs on every move, whether or not margin mode is on.
    ''' </summary>
    Private Sub C1PrintPreviewPane_DrawelMouseMove(ByVal sender As Object, ByVal e As C1.Win.C1PrintPreview.DrawelMouseEventArgs)
        If Me.c1pBtnSetMargin.Pushed Then
            ShowMarginSplitter(e.Drawel.Page.PageIdx)
            SplitterMarginLeft.Visible = True
            SplitterMarginTop.Visible = True
            SplitterMarginRight.Visible = True
            SplitterMarginBottom.Visible = True
        End If
        ShowSetGridColWidthSplitter(e.Location, e.Drawel.Page.PageSettings.Margins, e.Drawel.Page.PageIdx)
    End Sub
    ''' <summary>
    ''' Shows the column splitter when the mouse is within 5 pixels of a grid column's right edge
    ''' inside a printed header. Otherwise it hides the splitter. First the mouse point is turned
    ''' into pixels relative to the page's margin corner, removing the page origin, the scroll
    ''' offset and the zoomed left or top margin.
    ''' </summary>
    Private Sub ShowSetGridColWidthSplitter(ByVal MousePoint As Point, ByVal Margins As Printing.Margins, ByVal PageIdx As Integer)
        Dim Rec As Rectangle = C1PrintPreview1.C1PreviewPane.PageRectangle(PageIdx)
        Dim U As New Unit

        Dim xPageMousePos As Integer = MousePoint.X - Rec.X - C1PrintPreview1.C1PreviewPane.AutoScrollPosition.X - U.ConvertUnit(Margins.Left / 100, UnitTypeEnum.Inch, UnitTypeEnum.Twip) * C1PrintPreview1.PreviewPane.ZoomFactor
        Dim yPageMousePos As Integer = MousePoint.Y - Rec.Y - C1PrintPreview1.C1PreviewPane.AutoScrollPosition.Y - U.ConvertUnit(Margins.Top / 100, UnitTypeEnum.Inch, UnitTypeEnum.Twip) * C1PrintPreview1.PreviewPane.ZoomFactor

        Dim i, j, k, m As Integer
        Dim strGridName As String
        Dim GI As GridInfo
        Dim HB() As HeaderBoundStru
        Dim ColInfo As GridColInfo
        ' A report preview (XML format) has no grid settings.
        If ModPrint.GridInfoList Is Nothing Then Exit Sub
        For i = 0 To ModPrint.GridInfoList.Count - 1
            GI = CType(ModPrint.GridInfoList.Item(i).tag, GridInfo)
            HB = GI.HeaderBound
            If Not GI.Grd Is Nothing Then
                If HB Is Nothing Then Continue For
                strGridName = GI.Grd.Name
                If strGridName = "" Then strGridName = GI.Grd.UpdateTableName
                For j = 0 To HB.Length - 1
                    ' HeaderBound.PageIndex is 1-based, while the pane's PageIdx is 0-based.
                    If HB(j).PageIndex <> PageIdx + 1 Then Continue For
                    ' Header bounds are scaled by ZoomFactor and ModMain.rt into the same pixel
                    ' space as xPageMousePos and yPageMousePos.
                    If xPageMousePos >= HB(j).Bound.Left * C1PrintPreview1.PreviewPane.ZoomFactor * ModMain.rt AndAlso xPageMousePos <= HB(j).Bound.Right * C1PrintPreview1.PreviewPane.ZoomFactor * ModMain.rt AndAlso yPageMousePos >= HB(j).Bound.Top * C1PrintPreview1.PreviewPane.ZoomFactor * ModMain.rt AndAlso yPageMousePos <= HB(j).Bound.Bottom * C1PrintPreview1.PreviewPane.ZoomFactor * ModMain.rt Then
                        k = 0
                        For m = 0 To GI.Grd.FlexGrid.Cols.Count - 1
                            ' Column 0 counts when it is visible in the FlexGrid. Column m > 0
                            ' also needs Grd.Cols(m - 1).DB_Visible > 0, so Grd.Cols is offset by
                            ' one from FlexGrid.Cols.
                            If (m = 0 AndAlso GI.Grd.FlexGrid.Cols(m).Visible) OrElse (m > 0 AndAlso GI.Grd.Cols(m - 1).DB_Visible > 0 AndAlso GI.Grd.FlexGrid.Cols(m).Visible) Then
                                ' Column info is looked up under the key "gridname-index". The
                                ' grid name falls back to UpdateTableName when Name is empty.
                                ColInfo = CType(ModPrint.ColInfoList.Item(strGridName & "-" & m.ToString.Trim).tag, GridColInfo)
                                If ColInfo.ColVisible Then
                                    ' k is the running right edge of the visible columns,
                                    ' truncated by Int. Example: widths 800.6 and 1200.2 give k =
                                    ' 800, then 2000.
                                    k += Int(ColInfo.ColActualContentWidth)
                                    ' Example: with Bound.Left*rt = 500 and a ZoomFactor of 0.05,
                                    ' the first edge is at (500+800)*0.05 = 65 pixels, so it is
                                    ' hit when xPageMousePos is between 60 and 70.
                                    If xPageMousePos >= (HB(j).Bound.Left * ModMain.rt + k) * C1PrintPreview1.PreviewPane.ZoomFactor - 5 AndAlso xPageMousePos <= (HB(j).Bound.Left * ModMain.rt + k) * C1PrintPreview1.PreviewPane.ZoomFactor + 5 Then
                                        ' The splitter is placed in form coordinates, with the
                                        ' margin added back and 2 and 1 pixel offsets added to the
                                        ' top and left.
                                        Splitter.Top = Rec.Top + Math.Round((HB(j).Bound.Top * ModMain.rt + U.ConvertUnit(Margins.Top / 100, UnitTypeEnum.Inch, UnitTypeEnum.Twip)) * C1PrintPreview1.PreviewPane.ZoomFactor, 0) + C1PrintPreview1.C1PreviewPane.AutoScrollPosition.Y + C1PrintPreview1.C1PreviewPane.Top + 2
                                        Splitter.Height = HB(j).Bound.Height * C1PrintPreview1.PreviewPane.ZoomFactor * ModMain.rt
                                        Splitter.Left = Rec.Left + Math.Round((HB(j).Bound.Left * ModMain.rt + k + U.ConvertUnit(Margins.Left / 100, UnitTypeEnum.Inch, UnitTypeEnum.Twip)) * C1PrintPreview1.PreviewPane.ZoomFactor, 0) + C1PrintPreview1.C1PreviewPane.AutoScrollPosition.X + C1PrintPreview1.C1PreviewPane.Left + 1
                                        Splitter.Visible = True
                                        ' Remembered so the mouse-up can change this column's
                                        ' width. The first matching edge wins.
                                        Resizing_ColInfo = ColInfo
                                        Exit Sub
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        Next
        Splitter.Visible = False
        U = Nothing
        Rec = Nothing
    End Sub
    ''' <summary>
    ''' The column found by the last hit test, written by ShowSetGridColWidthSplitter and read by
    ''' Splitter_MouseUp.
    ''' </summary>
    Dim Resizing_ColInfo As GridColInfo
    ''' <summary>
    ''' Set on mouse down by any of the five splitters. While it is set, mouse moves drag the
    ''' sender. Because all splitters share this state, only one drag runs at a time.
    ''' </summary>
    Dim Splitter_StartMove As Boolean
    ''' <summary>
    ''' Set only when a drag actually moves a splitter, so a plain click changes no width or margin.
    ''' </summary>
    Dim Splitter_Moved As Boolean
    ''' <summary>
    ''' StartV is where the mouse pressed inside the splitter (X for vertical splitters, Y for
    ''' horizontal ones). StartValue is the splitter's Left or Top at that moment.
    ''' </summary>
    Dim StartV, StartValue As Integer

    ''' <summary>
    ''' The column splitter and the left and right margin splitters move horizontally, so X and Left
    ''' are recorded.
    ''' </summary>
    Private Sub Splitter_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Splitter.MouseDown, SplitterMarginLeft.MouseDown, SplitterMarginRight.MouseDown
        Splitter_StartMove = True
        StartV = e.X
        StartValue = sender.Left
    End Sub
    Private Sub Splitter_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Splitter.MouseMove, SplitterMarginLeft.MouseMove, SplitterMarginRight.MouseMove
        If Splitter_StartMove Then
            Splitter_Moved = True
            ' Shifting by e.X - StartV keeps the grabbed point under the cursor. Left is set
            ' late-bound on sender.
            sender.Left = sender.Left + e.X - StartV
        End If
    End Sub
    Private Sub Splitter_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Splitter.MouseUp
        Splitter_StartMove = False
        If Splitter_Moved = True Then
            Splitter_Moved = False
            sender.Visible = False
            ' The pixel movement divided by ZoomFactor is added to ColWidth. Example: a 20-pixel
            ' drag at a ZoomFactor of 0.05 adds 400.
            Resizing_ColInfo.ColWidth += (sender.Left - StartValue) / C1PrintPreview1.C1PreviewPane.ZoomFactor
            ModPrint.GenerateDocument(ModPrint.PrintObject, 0, 0, 0, 0)
            ' After the rebuild the hit test runs again at the current mouse position, so the
            ' splitter can reappear on the column's new edge.
            ShowSetGridColWidthSplitter(C1PrintPreview1.C1PreviewPane.PointToClient(MousePosition), C1PrintPreview1.PageSettings.Margins, C1PrintPreview1.C1PreviewPane.PageIdxAtPoint(C1PrintPreview1.C1PreviewPane.PointToClient(MousePosition)))
        End If
    End Sub

    ''' <summary>
    ''' The new margin in hundredths of an inch is the old margin plus the pixel movement treated as
    ''' twips, converted to inches, times 100 and divided by zoom. Example: a 36-pixel move at a
    ''' ZoomFactor of 0.05 is 720 twips, which is 0.5 inch, so 50 is added. A negative result is
    ''' clamped to 0.
    ''' </summary>
    Private Sub SplitterMarginLeft_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SplitterMarginLeft.MouseUp
        Splitter_StartMove = False
        If Splitter_Moved = True Then
            Splitter_Moved = False
            Dim U As New Unit
            Dim NewValue As Integer
            ' A generated document gets the margin on ModPrint.doc and on the preview, then is
            ' regenerated. A report only has its document's printer default page settings and the
            ' preview's page settings updated.
            If Not ModPrint.doc Is Nothing Then
                NewValue = ModPrint.doc.PageSettings.Margins.Left + U.ConvertUnit(sender.Left - StartValue, UnitTypeEnum.Twip, UnitTypeEnum.Inch) * 100 / C1PrintPreview1.C1PreviewPane.ZoomFactor
                If NewValue < 0 Then NewValue = 0
                ModPrint.doc.PageSettings.Margins.Left = NewValue
                C1PrintPreview1.PageSettings.Margins.Left = NewValue
                ModPrint.GenerateDocument(ModPrint.PrintObject, 0, 0, 0, 0)
            Else
                NewValue = ModPrint.C1Report.Document.DefaultPageSettings.Margins.Left + U.ConvertUnit(sender.Left - StartValue, UnitTypeEnum.Twip, UnitTypeEnum.Inch) * 100 / C1PrintPreview1.C1PreviewPane.ZoomFactor
                If NewValue < 0 Then NewValue = 0
                ModPrint.C1Report.Document.PrinterSettings.DefaultPageSettings.Margins.Left = NewValue
                C1PrintPreview1.PageSettings.Margins.Left = NewValue
                ' Sends the edited PageSettings object through the preview's setter again; no
                ' document is regenerated in this branch.
                C1PrintPreview1.PageSettings = C1PrintPreview1.PageSettings
            End If
            U = Nothing
        End If
    End Sub
    ''' <summary>
    ''' The top and bottom margin splitters move vertically, so Y and Top are recorded instead of X
    ''' and Left.
    ''' </summary>
    Private Sub SplitterMarginTop_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SplitterMarginBottom.MouseDown, SplitterMarginTop.MouseDown
        Splitter_StartMove = True
        StartV = e.Y
        StartValue = sender.Top
    End Sub
    Private Sub SplitterMarginTop_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SplitterMarginBottom.MouseMove, SplitterMarginTop.MouseMove
        If Splitter_StartMove Then
            Splitter_Moved = True
            sender.Top = sender.Top + e.Y - StartV
        End If
    End Sub
    Private Sub SplitterMarginTop_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SplitterMarginTop.MouseUp
        Splitter_StartMove = False
        If Splitter_Moved = True Then
            Splitter_Moved = False
            Dim U As New Unit
            Dim NewValue As Integer
            If Not ModPrint.doc Is Nothing Then
                ' A downward move (sender.Top greater than StartValue) makes the top margin
                ' larger. The conversion and the clamp to 0 are the same as for the left margin.
                NewValue = ModPrint.doc.PageSettings.Margins.Top + U.ConvertUnit(sender.Top - StartValue, UnitTypeEnum.Twip, UnitTypeEnum.Inch) * 100 / C1PrintPreview1.C1PreviewPane.ZoomFactor
                If NewValue < 0 Then NewValue = 0
                ModPrint.doc.PageSettings.Margins.Top = NewValue
                C1PrintPreview1.PageSettings.Margins.Top = NewValue
                ModPrint.GenerateDocument(ModPrint.PrintObject, 0, 0, 0, 0)
            Else
                NewValue = ModPrint.C1Report.Document.DefaultPageSettings.Margins.Top + U.ConvertUnit(sender.Top - StartValue, UnitTypeEnum.Twip, UnitTypeEnum.Inch) * 100 / C1PrintPreview1.C1PreviewPane.ZoomFactor
                If NewValue < 0 Then NewValue = 0
                ModPrint.C1Report.Document.PrinterSettings.DefaultPageSettings.Margins.Top = NewValue
                C1PrintPreview1.PageSettings.Margins.Top = NewValue
                C1PrintPreview1.PageSettings = C1PrintPreview1.PageSettings
            End If
            U = Nothing
        End If
    End Sub

    Private Sub SplitterMarginRight_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SplitterMarginRight.MouseUp
        Splitter_StartMove = False
        If Splitter_Moved = True Then
            Splitter_Moved = False
            Dim U As New Unit
            Dim NewValue As Integer
            If Not ModPrint.doc Is Nothing Then
                ' The delta is reversed (StartValue - sender.Left) because moving the right
                ' splitter left widens the right margin. Example: a move 36 pixels left at a
                ' ZoomFactor of 0.05 adds 50.
                NewValue = ModPrint.doc.PageSettings.Margins.Right + U.ConvertUnit(StartValue - sender.Left, UnitTypeEnum.Twip, UnitTypeEnum.Inch) * 100 / C1PrintPreview1.C1PreviewPane.ZoomFactor
                If NewValue < 0 Then NewValue = 0
                ModPrint.doc.PageSettings.Margins.Right = NewValue
                C1PrintPreview1.PageSettings.Margins.Right = NewValue
                ModPrint.GenerateDocument(ModPrint.PrintObject, 0, 0, 0, 0)
            Else
                NewValue = ModPrint.C1Report.Document.DefaultPageSettings.Margins.Right + U.ConvertUnit(StartValue - sender.Left, UnitTypeEnum.Twip, UnitTypeEnum.Inch) * 100 / C1PrintPreview1.C1PreviewPane.ZoomFactor
                If NewValue < 0 Then NewValue = 0
                ModPrint.C1Report.Document.PrinterSettings.DefaultPageSettings.Margins.Right = NewValue
                C1PrintPreview1.PageSettings.Margins.Right = NewValue
                C1PrintPreview1.PageSettings = C1PrintPreview1.PageSettings
            End If
            U = Nothing
        End If
    End Sub

    Private Sub SplitterMarginBottom_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SplitterMarginBottom.MouseUp
        Splitter_StartMove = False
        If Splitter_Moved = True Then
            Splitter_Moved = False
            Dim U As New Unit
            Dim NewValue As Integer
            If Not ModPrint.doc Is Nothing Then
                ' Reversed for the same reason as the right margin: moving the bottom splitter up
                ' makes the bottom margin larger.
                NewValue = ModPrint.doc.PageSettings.Margins.Bottom + U.ConvertUnit(StartValue - sender.Top, UnitTypeEnum.Twip, UnitTypeEnum.Inch) * 100 / C1PrintPreview1.C1PreviewPane.ZoomFactor
                If NewValue < 0 Then NewValue = 0
                ModPrint.doc.PageSettings.Margins.Bottom = NewValue
                C1PrintPreview1.PageSettings.Margins.Bottom = NewValue
                ModPrint.GenerateDocument(ModPrint.PrintObject, 0, 0, 0, 0)
            Else
                NewValue = ModPrint.C1Report.Document.DefaultPageSettings.Margins.Bottom + U.ConvertUnit(StartValue - sender.Top, UnitTypeEnum.Twip, UnitTypeEnum.Inch) * 100 / C1PrintPreview1.C1PreviewPane.ZoomFactor
                If NewValue < 0 Then NewValue = 0
                ModPrint.C1Report.Document.PrinterSettings.DefaultPageSettings.Margins.Bottom = NewValue
                C1PrintPreview1.PageSettings.Margins.Bottom = NewValue
                C1PrintPreview1.PageSettings = C1PrintPreview1.PageSettings
            End If
            U = Nothing
        End If
    End Sub

#End Region

End Class
