Partial Class frmPreview
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPreview))
        Dim C1DocEngine1 As C1.C1PrintDocument.C1DocEngine = New C1.C1PrintDocument.C1DocEngine
        Dim Root1 As C1.C1PrintDocument.DocEngine.Render.Root = New C1.C1PrintDocument.DocEngine.Render.Root
        Dim DrawelRoot1 As C1.C1PrintDocument.DocEngine.Src.DrawelRoot = New C1.C1PrintDocument.DocEngine.Src.DrawelRoot
        Dim DrawelText1 As C1.C1PrintDocument.DocEngine.Src.DrawelText = New C1.C1PrintDocument.DocEngine.Src.DrawelText
        Dim doc1 As C1.C1PrintDocument.DocEngine.Src.C1DColors = New C1.C1PrintDocument.DocEngine.Src.C1DColors
        Dim widths1 As C1.C1PrintDocument.DocEngine.Src.Widths = New C1.C1PrintDocument.DocEngine.Src.Widths
        Dim widths2 As C1.C1PrintDocument.DocEngine.Src.Widths = New C1.C1PrintDocument.DocEngine.Src.Widths
        Dim DrawelText2 As C1.C1PrintDocument.DocEngine.Src.DrawelText = New C1.C1PrintDocument.DocEngine.Src.DrawelText
        Dim doc4 As C1.C1PrintDocument.DocEngine.Src.C1DColors = New C1.C1PrintDocument.DocEngine.Src.C1DColors
        Dim widths3 As C1.C1PrintDocument.DocEngine.Src.Widths = New C1.C1PrintDocument.DocEngine.Src.Widths
        Dim widths4 As C1.C1PrintDocument.DocEngine.Src.Widths = New C1.C1PrintDocument.DocEngine.Src.Widths
        Dim uistr1 As C1.C1PrintDocument.UIStrings = New C1.C1PrintDocument.UIStrings
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.C1PrintPreview1 = New C1.Win.C1PrintPreview.C1PrintPreview
        Me.c1pBtnFileOpen1 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.c1pBtnFileSave1 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.mnuSaveAs = New System.Windows.Forms.ContextMenu
        Me.mnuSaveAsPdf = New System.Windows.Forms.MenuItem
        Me.mnuSaveAsPng = New System.Windows.Forms.MenuItem
        Me.c1pBtnFilePrint1 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.mnuPrint = New System.Windows.Forms.ContextMenu
        Me.mnuListPrint = New System.Windows.Forms.MenuItem
        Me.mniPrintListSet = New System.Windows.Forms.MenuItem
        Me.c1pBtnPageSetup1 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.c1pBtnSetMargin = New System.Windows.Forms.ToolBarButton
        Me.c1pBtnReflow1 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.c1pBtnStop1 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.c1pBtnDocInfo1 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.c1pBtnSeparator1 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.c1pBtnShowNavigationBar1 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.c1pBtnSeparator2 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.c1pBtnMouseHand1 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.c1pBtnMouseZoom1 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.c1pBtnMouseZoomOut1 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.c1pBtnMouseSelect1 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.c1pBtnFindText1 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.c1pBtnSeparator3 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.c1pBtnGoFirst1 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.c1pBtnGoPrev1 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.c1pBtnGoNext1 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.c1pBtnGoLast1 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.c1pBtnSeparator4 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.c1pBtnHistoryPrev1 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.c1pBtnHistoryNext1 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.c1pBtnSeparator5 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.c1pBtnZoomOut1 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.c1pBtnZoomIn1 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.c1pBtnSeparator6 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.c1pBtnViewActualSize1 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.c1pBtnViewFullPage1 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.c1pBtnViewPageWidth1 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.c1pBtnViewTwoPages1 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.c1pBtnViewFourPages1 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.c1pBtnSeparator7 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.c1pBtnSaveProj = New System.Windows.Forms.ToolBarButton
        Me.c1pBtnProjMgr = New System.Windows.Forms.ToolBarButton
        Me.c1pBtnSeparator8 = New System.Windows.Forms.ToolBarButton
        Me.c1pBtnHelp1 = New C1.Win.C1PrintPreview.PreviewToolBarButton
        Me.c1pBtnClose = New System.Windows.Forms.ToolBarButton
        Me.Splitter = New Easy.Win.Input.Line
        Me.SplitterMarginLeft = New Easy.Win.Input.Line
        Me.SplitterMarginRight = New Easy.Win.Input.Line
        Me.SplitterMarginBottom = New Easy.Win.Input.Line
        Me.SplitterMarginTop = New Easy.Win.Input.Line
        CType(Me.C1PrintPreview1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        Me.ImageList1.Images.SetKeyName(5, "")
        Me.ImageList1.Images.SetKeyName(6, "")
        '
        'C1PrintPreview1
        '
        Me.C1PrintPreview1.C1DPageSettings = "color:False;landscape:False;margins:100,100,100,100;papersize:827,551,7VHBiw=="
        Me.C1PrintPreview1.Dock = System.Windows.Forms.DockStyle.Fill
        C1DocEngine1.DisplayName = ""
        C1DocEngine1.Name = ""
        C1DocEngine1.rnd = Root1
        DrawelRoot1.bc = Nothing
        DrawelRoot1.bo = Nothing
        DrawelRoot1.dct = Nothing
        DrawelRoot1.f = New System.Drawing.Font("Arial", 20.0!)
        DrawelRoot1.hh = Nothing
        DrawelRoot1.i = CType(1, Long)
        DrawelRoot1.ib = Nothing
        DrawelRoot1.iba = Nothing
        DrawelRoot1.mi = Nothing
        DrawelRoot1.n = "root"
        DrawelRoot1.oi = Nothing
        DrawelRoot1.pa = Nothing
        doc1.Bottom = System.Drawing.Color.LightGreen
        doc1.Left = System.Drawing.Color.LightGreen
        doc1.Right = System.Drawing.Color.LightGreen
        doc1.Top = System.Drawing.Color.Gray
        DrawelText1.bc = doc1
        DrawelText1.bl = 1
        DrawelText1.bo = widths1
        DrawelText1.cb = System.Drawing.Color.GhostWhite
        DrawelText1.cf = System.Drawing.Color.Blue
        DrawelText1.f = New System.Drawing.Font("Arial", 18.0!)
        DrawelText1.hh = Nothing
        DrawelText1.i = CType(3, Long)
        DrawelText1.ib = Nothing
        DrawelText1.iba = Nothing
        DrawelText1.mi = Nothing
        DrawelText1.n = "text"
        DrawelText1.oi = Nothing
        DrawelText1.pa = widths2
        DrawelText1.s = Nothing
        DrawelText1.sp = Nothing
        DrawelText1.t = "Generated on 2007年12月28日."
        DrawelText1.th = CType(2, C1.C1PrintDocument.DocEngine.Src.Names.HorzTextAlignment)
        DrawelText1.ud = Nothing
        DrawelText1.ww = Nothing
        DrawelText1.xx = Nothing
        DrawelText1.yy = Nothing
        DrawelRoot1.pf = DrawelText1
        doc4.Bottom = System.Drawing.Color.Gray
        doc4.Left = System.Drawing.Color.LightGreen
        doc4.Right = System.Drawing.Color.LightGreen
        doc4.Top = System.Drawing.Color.LightGreen
        DrawelText2.bc = doc4
        DrawelText2.bl = 1
        DrawelText2.bo = widths3
        DrawelText2.cb = System.Drawing.Color.GhostWhite
        DrawelText2.cf = System.Drawing.Color.Blue
        DrawelText2.f = New System.Drawing.Font("Arial", 18.0!)
        DrawelText2.gn = "#p"
        DrawelText2.gt = "#P"
        DrawelText2.hh = Nothing
        DrawelText2.i = CType(2, Long)
        DrawelText2.ib = Nothing
        DrawelText2.iba = Nothing
        DrawelText2.mi = Nothing
        DrawelText2.n = "text"
        DrawelText2.oi = Nothing
        DrawelText2.pa = widths4
        DrawelText2.s = Nothing
        DrawelText2.sp = Nothing
        DrawelText2.t = "Page #p of #P"
        DrawelText2.th = CType(2, C1.C1PrintDocument.DocEngine.Src.Names.HorzTextAlignment)
        DrawelText2.ud = Nothing
        DrawelText2.ww = Nothing
        DrawelText2.xx = Nothing
        DrawelText2.yy = Nothing
        DrawelRoot1.ph = DrawelText2
        DrawelRoot1.ps = Nothing
        DrawelRoot1.rf = True
        DrawelRoot1.s = "block,ttb"
        DrawelRoot1.sp = Nothing
        DrawelRoot1.ud = resources.GetObject("DrawelRoot1.ud")
        DrawelRoot1.ww = Nothing
        DrawelRoot1.xx = Nothing
        DrawelRoot1.yy = Nothing
        C1DocEngine1.src = DrawelRoot1
        uistr1.Content = New String(-1) {}
        C1DocEngine1.UIStrings = uistr1
        Me.C1PrintPreview1.Document = C1DocEngine1
        Me.C1PrintPreview1.ExportOptions.Content = New C1.Win.C1PrintPreview.ExporterOptions() {New C1.Win.C1PrintPreview.ExporterOptions("C1dExportProvider", Nothing, False, True)}
        Me.C1PrintPreview1.FindTextFormClassName = "Easy.Win.EasyPrint.frmFindText"
        Me.C1PrintPreview1.HistoryOptions.SavedActions = C1.Win.C1PrintPreview.HistorySavedActionsEnum.DoNotUseWrapper
        Me.C1PrintPreview1.Location = New System.Drawing.Point(0, 0)
        Me.C1PrintPreview1.Name = "C1PrintPreview1"
        Me.C1PrintPreview1.NavigationBar.Cursor = System.Windows.Forms.Cursors.Default
        Me.C1PrintPreview1.NavigationBar.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.C1PrintPreview1.NavigationBar.OutlineView.Cursor = System.Windows.Forms.Cursors.Default
        Me.C1PrintPreview1.NavigationBar.OutlineView.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.C1PrintPreview1.NavigationBar.OutlineView.Indent = 19
        Me.C1PrintPreview1.NavigationBar.OutlineView.ItemHeight = 17
        Me.C1PrintPreview1.NavigationBar.OutlineView.TabIndex = 0
        Me.C1PrintPreview1.NavigationBar.OutlineView.Text = "大纲"
        Me.C1PrintPreview1.NavigationBar.OutlineView.Visible = False
        Me.C1PrintPreview1.NavigationBar.Padding = New System.Drawing.Point(6, 3)
        Me.C1PrintPreview1.NavigationBar.TabIndex = 2
        Me.C1PrintPreview1.NavigationBar.ThumbnailsView.AutoArrange = True
        Me.C1PrintPreview1.NavigationBar.ThumbnailsView.Cursor = System.Windows.Forms.Cursors.Default
        Me.C1PrintPreview1.NavigationBar.ThumbnailsView.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.C1PrintPreview1.NavigationBar.ThumbnailsView.TabIndex = 0
        Me.C1PrintPreview1.NavigationBar.ThumbnailsView.Text = "缩略图"
        Me.C1PrintPreview1.NavigationBar.ThumbnailsView.Visible = False
        Me.C1PrintPreview1.NavigationBar.Visible = False
        Me.C1PrintPreview1.NavigationBar.Width = 160
        Me.C1PrintPreview1.PreviewPane.FireMouseEvents = True
        Me.C1PrintPreview1.ReflowOnPageSetup = C1.Win.C1PrintPreview.ReflowOnPageSetupEnum.NoPromptConditional
        Me.C1PrintPreview1.Size = New System.Drawing.Size(692, 467)
        Me.C1PrintPreview1.Splitter.Cursor = System.Windows.Forms.Cursors.VSplit
        Me.C1PrintPreview1.Splitter.Width = 3
        Me.C1PrintPreview1.StatusBar.Cursor = System.Windows.Forms.Cursors.Default
        Me.C1PrintPreview1.StatusBar.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.C1PrintPreview1.StatusBar.TabIndex = 4
        Me.C1PrintPreview1.TabIndex = 5
        Me.C1PrintPreview1.ToolBar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.c1pBtnFileOpen1, Me.c1pBtnFileSave1, Me.c1pBtnFilePrint1, Me.c1pBtnPageSetup1, Me.c1pBtnSetMargin, Me.c1pBtnReflow1, Me.c1pBtnStop1, Me.c1pBtnDocInfo1, Me.c1pBtnSeparator1, Me.c1pBtnShowNavigationBar1, Me.c1pBtnSeparator2, Me.c1pBtnMouseHand1, Me.c1pBtnMouseZoom1, Me.c1pBtnMouseZoomOut1, Me.c1pBtnMouseSelect1, Me.c1pBtnFindText1, Me.c1pBtnSeparator3, Me.c1pBtnGoFirst1, Me.c1pBtnGoPrev1, Me.c1pBtnGoNext1, Me.c1pBtnGoLast1, Me.c1pBtnSeparator4, Me.c1pBtnHistoryPrev1, Me.c1pBtnHistoryNext1, Me.c1pBtnSeparator5, Me.c1pBtnZoomOut1, Me.c1pBtnZoomIn1, Me.c1pBtnSeparator6, Me.c1pBtnViewActualSize1, Me.c1pBtnViewFullPage1, Me.c1pBtnViewPageWidth1, Me.c1pBtnViewTwoPages1, Me.c1pBtnViewFourPages1, Me.c1pBtnSeparator7, Me.c1pBtnSaveProj, Me.c1pBtnProjMgr, Me.c1pBtnSeparator8, Me.c1pBtnHelp1, Me.c1pBtnClose})
        Me.C1PrintPreview1.ToolBar.Cursor = System.Windows.Forms.Cursors.Default
        Me.C1PrintPreview1.ToolBar.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.C1PrintPreview1.ToolBar.ImageSet = C1.Win.C1PrintPreview.ToolBarImageSetEnum.Tango1616
        Me.C1PrintPreview1.ToolBar.MergeZoomButtons = False
        '
        'c1pBtnFileOpen1
        '
        Me.c1pBtnFileOpen1.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.FileOpen
        Me.c1pBtnFileOpen1.ImageIndex = 0
        Me.c1pBtnFileOpen1.Name = "c1pBtnFileOpen1"
        Me.c1pBtnFileOpen1.ToolTipText = "打开文件"
        '
        'c1pBtnFileSave1
        '
        Me.c1pBtnFileSave1.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.FileSave
        Me.c1pBtnFileSave1.DropDownMenu = Me.mnuSaveAs
        Me.c1pBtnFileSave1.Name = "c1pBtnFileSave1"
        Me.c1pBtnFileSave1.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.c1pBtnFileSave1.ToolTipText = "导出"
        '
        'mnuSaveAs
        '
        Me.mnuSaveAs.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuSaveAsPdf, Me.mnuSaveAsPng})
        '
        'mnuSaveAsPdf
        '
        Me.mnuSaveAsPdf.Index = 0
        Me.mnuSaveAsPdf.Text = "导出到Pdf文档"
        '
        'mnuSaveAsPng
        '
        Me.mnuSaveAsPng.Index = 1
        Me.mnuSaveAsPng.Text = "导出到Png图片"
        '
        'c1pBtnFilePrint1
        '
        Me.c1pBtnFilePrint1.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.None
        Me.c1pBtnFilePrint1.DropDownMenu = Me.mnuPrint
        Me.c1pBtnFilePrint1.ImageIndex = 2
        Me.c1pBtnFilePrint1.Name = "c1pBtnFilePrint1"
        Me.c1pBtnFilePrint1.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.c1pBtnFilePrint1.ToolTipText = "预览"
        '
        'mnuPrint
        '
        Me.mnuPrint.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuListPrint, Me.mniPrintListSet})
        '
        'mnuListPrint
        '
        Me.mnuListPrint.Index = 0
        Me.mnuListPrint.Text = "队列打印"
        '
        'mniPrintListSet
        '
        Me.mniPrintListSet.Index = 1
        Me.mniPrintListSet.Text = "打印机队列设置"
        '
        'c1pBtnPageSetup1
        '
        Me.c1pBtnPageSetup1.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.PageSetup
        Me.c1pBtnPageSetup1.ImageIndex = 3
        Me.c1pBtnPageSetup1.Name = "c1pBtnPageSetup1"
        Me.c1pBtnPageSetup1.ToolTipText = "页面设置及打印选项"
        '
        'c1pBtnSetMargin
        '
        Me.c1pBtnSetMargin.Name = "c1pBtnSetMargin"
        Me.c1pBtnSetMargin.ToolTipText = "页边距设置"
        '
        'c1pBtnReflow1
        '
        Me.c1pBtnReflow1.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.Reflow
        Me.c1pBtnReflow1.Enabled = False
        Me.c1pBtnReflow1.ImageIndex = 4
        Me.c1pBtnReflow1.Name = "c1pBtnReflow1"
        Me.c1pBtnReflow1.ToolTipText = "重新预览"
        '
        'c1pBtnStop1
        '
        Me.c1pBtnStop1.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.Stop
        Me.c1pBtnStop1.ImageIndex = 5
        Me.c1pBtnStop1.Name = "c1pBtnStop1"
        Me.c1pBtnStop1.ToolTipText = "停止"
        Me.c1pBtnStop1.Visible = False
        '
        'c1pBtnDocInfo1
        '
        Me.c1pBtnDocInfo1.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.DocInfo
        Me.c1pBtnDocInfo1.Enabled = False
        Me.c1pBtnDocInfo1.ImageIndex = 26
        Me.c1pBtnDocInfo1.Name = "c1pBtnDocInfo1"
        Me.c1pBtnDocInfo1.ToolTipText = "文档信息"
        Me.c1pBtnDocInfo1.Visible = False
        '
        'c1pBtnSeparator1
        '
        Me.c1pBtnSeparator1.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.None
        Me.c1pBtnSeparator1.Name = "c1pBtnSeparator1"
        Me.c1pBtnSeparator1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.c1pBtnSeparator1.ToolTipText = "预览"
        '
        'c1pBtnShowNavigationBar1
        '
        Me.c1pBtnShowNavigationBar1.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.ShowNavigationBar
        Me.c1pBtnShowNavigationBar1.ImageIndex = 6
        Me.c1pBtnShowNavigationBar1.Name = "c1pBtnShowNavigationBar1"
        Me.c1pBtnShowNavigationBar1.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.c1pBtnShowNavigationBar1.ToolTipText = "显示导航栏"
        '
        'c1pBtnSeparator2
        '
        Me.c1pBtnSeparator2.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.None
        Me.c1pBtnSeparator2.Name = "c1pBtnSeparator2"
        Me.c1pBtnSeparator2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'c1pBtnMouseHand1
        '
        Me.c1pBtnMouseHand1.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.MouseHand
        Me.c1pBtnMouseHand1.Enabled = False
        Me.c1pBtnMouseHand1.ImageIndex = 7
        Me.c1pBtnMouseHand1.Name = "c1pBtnMouseHand1"
        Me.c1pBtnMouseHand1.Pushed = True
        Me.c1pBtnMouseHand1.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.c1pBtnMouseHand1.ToolTipText = "移动"
        '
        'c1pBtnMouseZoom1
        '
        Me.c1pBtnMouseZoom1.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.MouseZoom
        Me.c1pBtnMouseZoom1.Enabled = False
        Me.c1pBtnMouseZoom1.ImageIndex = 8
        Me.c1pBtnMouseZoom1.Name = "c1pBtnMouseZoom1"
        Me.c1pBtnMouseZoom1.ToolTipText = "放大"
        '
        'c1pBtnMouseZoomOut1
        '
        Me.c1pBtnMouseZoomOut1.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.MouseZoomOut
        Me.c1pBtnMouseZoomOut1.Enabled = False
        Me.c1pBtnMouseZoomOut1.ImageIndex = 25
        Me.c1pBtnMouseZoomOut1.Name = "c1pBtnMouseZoomOut1"
        Me.c1pBtnMouseZoomOut1.ToolTipText = "缩小"
        '
        'c1pBtnMouseSelect1
        '
        Me.c1pBtnMouseSelect1.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.MouseSelect
        Me.c1pBtnMouseSelect1.Enabled = False
        Me.c1pBtnMouseSelect1.ImageIndex = 9
        Me.c1pBtnMouseSelect1.Name = "c1pBtnMouseSelect1"
        Me.c1pBtnMouseSelect1.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.c1pBtnMouseSelect1.ToolTipText = "选择文本"
        '
        'c1pBtnFindText1
        '
        Me.c1pBtnFindText1.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.FindText
        Me.c1pBtnFindText1.Enabled = False
        Me.c1pBtnFindText1.ImageIndex = 10
        Me.c1pBtnFindText1.Name = "c1pBtnFindText1"
        Me.c1pBtnFindText1.ToolTipText = "查找文本"
        '
        'c1pBtnSeparator3
        '
        Me.c1pBtnSeparator3.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.None
        Me.c1pBtnSeparator3.Name = "c1pBtnSeparator3"
        Me.c1pBtnSeparator3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'c1pBtnGoFirst1
        '
        Me.c1pBtnGoFirst1.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.GoFirst
        Me.c1pBtnGoFirst1.Enabled = False
        Me.c1pBtnGoFirst1.ImageIndex = 11
        Me.c1pBtnGoFirst1.Name = "c1pBtnGoFirst1"
        Me.c1pBtnGoFirst1.ToolTipText = "第一页"
        '
        'c1pBtnGoPrev1
        '
        Me.c1pBtnGoPrev1.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.GoPrev
        Me.c1pBtnGoPrev1.Enabled = False
        Me.c1pBtnGoPrev1.ImageIndex = 12
        Me.c1pBtnGoPrev1.Name = "c1pBtnGoPrev1"
        Me.c1pBtnGoPrev1.ToolTipText = "上一页"
        '
        'c1pBtnGoNext1
        '
        Me.c1pBtnGoNext1.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.GoNext
        Me.c1pBtnGoNext1.Enabled = False
        Me.c1pBtnGoNext1.ImageIndex = 13
        Me.c1pBtnGoNext1.Name = "c1pBtnGoNext1"
        Me.c1pBtnGoNext1.ToolTipText = "下一页"
        '
        'c1pBtnGoLast1
        '
        Me.c1pBtnGoLast1.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.GoLast
        Me.c1pBtnGoLast1.Enabled = False
        Me.c1pBtnGoLast1.ImageIndex = 14
        Me.c1pBtnGoLast1.Name = "c1pBtnGoLast1"
        Me.c1pBtnGoLast1.ToolTipText = "最后一页"
        '
        'c1pBtnSeparator4
        '
        Me.c1pBtnSeparator4.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.None
        Me.c1pBtnSeparator4.Name = "c1pBtnSeparator4"
        Me.c1pBtnSeparator4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'c1pBtnHistoryPrev1
        '
        Me.c1pBtnHistoryPrev1.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.HistoryPrev
        Me.c1pBtnHistoryPrev1.Enabled = False
        Me.c1pBtnHistoryPrev1.ImageIndex = 15
        Me.c1pBtnHistoryPrev1.Name = "c1pBtnHistoryPrev1"
        Me.c1pBtnHistoryPrev1.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.c1pBtnHistoryPrev1.ToolTipText = "上一视图"
        Me.c1pBtnHistoryPrev1.Visible = False
        '
        'c1pBtnHistoryNext1
        '
        Me.c1pBtnHistoryNext1.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.HistoryNext
        Me.c1pBtnHistoryNext1.Enabled = False
        Me.c1pBtnHistoryNext1.ImageIndex = 16
        Me.c1pBtnHistoryNext1.Name = "c1pBtnHistoryNext1"
        Me.c1pBtnHistoryNext1.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.c1pBtnHistoryNext1.ToolTipText = "下一视图"
        Me.c1pBtnHistoryNext1.Visible = False
        '
        'c1pBtnSeparator5
        '
        Me.c1pBtnSeparator5.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.None
        Me.c1pBtnSeparator5.Name = "c1pBtnSeparator5"
        Me.c1pBtnSeparator5.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.c1pBtnSeparator5.Visible = False
        '
        'c1pBtnZoomOut1
        '
        Me.c1pBtnZoomOut1.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.ZoomOut
        Me.c1pBtnZoomOut1.Enabled = False
        Me.c1pBtnZoomOut1.ImageIndex = 17
        Me.c1pBtnZoomOut1.Name = "c1pBtnZoomOut1"
        Me.c1pBtnZoomOut1.ToolTipText = "放大"
        Me.c1pBtnZoomOut1.Visible = False
        '
        'c1pBtnZoomIn1
        '
        Me.c1pBtnZoomIn1.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.ZoomIn
        Me.c1pBtnZoomIn1.Enabled = False
        Me.c1pBtnZoomIn1.ImageIndex = 18
        Me.c1pBtnZoomIn1.Name = "c1pBtnZoomIn1"
        Me.c1pBtnZoomIn1.ToolTipText = "缩小"
        Me.c1pBtnZoomIn1.Visible = False
        '
        'c1pBtnSeparator6
        '
        Me.c1pBtnSeparator6.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.None
        Me.c1pBtnSeparator6.Name = "c1pBtnSeparator6"
        Me.c1pBtnSeparator6.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.c1pBtnSeparator6.Visible = False
        '
        'c1pBtnViewActualSize1
        '
        Me.c1pBtnViewActualSize1.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.ViewActualSize
        Me.c1pBtnViewActualSize1.Enabled = False
        Me.c1pBtnViewActualSize1.ImageIndex = 19
        Me.c1pBtnViewActualSize1.Name = "c1pBtnViewActualSize1"
        Me.c1pBtnViewActualSize1.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.c1pBtnViewActualSize1.ToolTipText = "实际大小"
        '
        'c1pBtnViewFullPage1
        '
        Me.c1pBtnViewFullPage1.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.ViewFullPage
        Me.c1pBtnViewFullPage1.Enabled = False
        Me.c1pBtnViewFullPage1.ImageIndex = 20
        Me.c1pBtnViewFullPage1.Name = "c1pBtnViewFullPage1"
        Me.c1pBtnViewFullPage1.Pushed = True
        Me.c1pBtnViewFullPage1.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.c1pBtnViewFullPage1.ToolTipText = "整页"
        '
        'c1pBtnViewPageWidth1
        '
        Me.c1pBtnViewPageWidth1.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.ViewPageWidth
        Me.c1pBtnViewPageWidth1.Enabled = False
        Me.c1pBtnViewPageWidth1.ImageIndex = 21
        Me.c1pBtnViewPageWidth1.Name = "c1pBtnViewPageWidth1"
        Me.c1pBtnViewPageWidth1.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.c1pBtnViewPageWidth1.ToolTipText = "页宽"
        '
        'c1pBtnViewTwoPages1
        '
        Me.c1pBtnViewTwoPages1.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.ViewTwoPages
        Me.c1pBtnViewTwoPages1.Enabled = False
        Me.c1pBtnViewTwoPages1.ImageIndex = 22
        Me.c1pBtnViewTwoPages1.Name = "c1pBtnViewTwoPages1"
        Me.c1pBtnViewTwoPages1.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.c1pBtnViewTwoPages1.ToolTipText = "两页"
        '
        'c1pBtnViewFourPages1
        '
        Me.c1pBtnViewFourPages1.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.ViewFourPages
        Me.c1pBtnViewFourPages1.Enabled = False
        Me.c1pBtnViewFourPages1.ImageIndex = 23
        Me.c1pBtnViewFourPages1.Name = "c1pBtnViewFourPages1"
        Me.c1pBtnViewFourPages1.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.c1pBtnViewFourPages1.ToolTipText = "四页"
        '
        'c1pBtnSeparator7
        '
        Me.c1pBtnSeparator7.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.None
        Me.c1pBtnSeparator7.Name = "c1pBtnSeparator7"
        Me.c1pBtnSeparator7.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.c1pBtnSeparator7.Visible = False
        '
        'c1pBtnSaveProj
        '
        Me.c1pBtnSaveProj.ImageIndex = 1
        Me.c1pBtnSaveProj.Name = "c1pBtnSaveProj"
        Me.c1pBtnSaveProj.ToolTipText = "保存当前配置方案至默认方案"
        '
        'c1pBtnProjMgr
        '
        Me.c1pBtnProjMgr.Name = "c1pBtnProjMgr"
        Me.c1pBtnProjMgr.ToolTipText = "打印配置方案管理"
        '
        'c1pBtnSeparator8
        '
        Me.c1pBtnSeparator8.Name = "c1pBtnSeparator8"
        Me.c1pBtnSeparator8.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'c1pBtnHelp1
        '
        Me.c1pBtnHelp1.Action = C1.Win.C1PrintPreview.ToolBarButtonActionEnum.Help
        Me.c1pBtnHelp1.ImageIndex = 24
        Me.c1pBtnHelp1.Name = "c1pBtnHelp1"
        Me.c1pBtnHelp1.ToolTipText = "帮助"
        '
        'c1pBtnClose
        '
        Me.c1pBtnClose.Name = "c1pBtnClose"
        Me.c1pBtnClose.ToolTipText = "关闭"
        '
        'Splitter
        '
        Me.Splitter.BorderColor = System.Drawing.Color.Gray
        Me.Splitter.BorderStyle = Easy.Win.Input.Line.BorderStyleEnum.Solid
        Me.Splitter.BorderWidth = 6
        Me.Splitter.Cursor = System.Windows.Forms.Cursors.SizeWE
        Me.Splitter.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.Splitter.DB_Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Splitter.DB_Print = True
        Me.Splitter.DB_Tag = Nothing
        Me.Splitter.DB_Visible = CType(1, Short)
        Me.Splitter.DB_VisibleExpress = Nothing
        Me.Splitter.LineStyle = Easy.Win.Input.Line.LineStyleEnum.Vertical
        Me.Splitter.Location = New System.Drawing.Point(289, 171)
        Me.Splitter.Name = "Splitter"
        Me.Splitter.Size = New System.Drawing.Size(3, 62)
        Me.Splitter.TabIndex = 6
        Me.Splitter.Visible = False
        '
        'SplitterMarginLeft
        '
        Me.SplitterMarginLeft.BorderColor = System.Drawing.Color.Gray
        Me.SplitterMarginLeft.BorderStyle = Easy.Win.Input.Line.BorderStyleEnum.Solid
        Me.SplitterMarginLeft.BorderWidth = 6
        Me.SplitterMarginLeft.Cursor = System.Windows.Forms.Cursors.SizeWE
        Me.SplitterMarginLeft.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.SplitterMarginLeft.DB_Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SplitterMarginLeft.DB_Print = True
        Me.SplitterMarginLeft.DB_Tag = Nothing
        Me.SplitterMarginLeft.DB_Visible = CType(1, Short)
        Me.SplitterMarginLeft.DB_VisibleExpress = Nothing
        Me.SplitterMarginLeft.LineStyle = Easy.Win.Input.Line.LineStyleEnum.Vertical
        Me.SplitterMarginLeft.Location = New System.Drawing.Point(76, 273)
        Me.SplitterMarginLeft.Name = "SplitterMarginLeft"
        Me.SplitterMarginLeft.Size = New System.Drawing.Size(3, 62)
        Me.SplitterMarginLeft.TabIndex = 7
        Me.SplitterMarginLeft.Visible = False
        '
        'SplitterMarginRight
        '
        Me.SplitterMarginRight.BorderColor = System.Drawing.Color.Gray
        Me.SplitterMarginRight.BorderStyle = Easy.Win.Input.Line.BorderStyleEnum.Solid
        Me.SplitterMarginRight.BorderWidth = 6
        Me.SplitterMarginRight.Cursor = System.Windows.Forms.Cursors.SizeWE
        Me.SplitterMarginRight.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.SplitterMarginRight.DB_Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SplitterMarginRight.DB_Print = True
        Me.SplitterMarginRight.DB_Tag = Nothing
        Me.SplitterMarginRight.DB_Visible = CType(1, Short)
        Me.SplitterMarginRight.DB_VisibleExpress = Nothing
        Me.SplitterMarginRight.LineStyle = Easy.Win.Input.Line.LineStyleEnum.Vertical
        Me.SplitterMarginRight.Location = New System.Drawing.Point(119, 273)
        Me.SplitterMarginRight.Name = "SplitterMarginRight"
        Me.SplitterMarginRight.Size = New System.Drawing.Size(3, 62)
        Me.SplitterMarginRight.TabIndex = 8
        Me.SplitterMarginRight.Visible = False
        '
        'SplitterMarginBottom
        '
        Me.SplitterMarginBottom.BorderColor = System.Drawing.Color.Gray
        Me.SplitterMarginBottom.BorderStyle = Easy.Win.Input.Line.BorderStyleEnum.Solid
        Me.SplitterMarginBottom.BorderWidth = 6
        Me.SplitterMarginBottom.Cursor = System.Windows.Forms.Cursors.SizeNS
        Me.SplitterMarginBottom.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.SplitterMarginBottom.DB_Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SplitterMarginBottom.DB_Print = True
        Me.SplitterMarginBottom.DB_Tag = Nothing
        Me.SplitterMarginBottom.DB_Visible = CType(1, Short)
        Me.SplitterMarginBottom.DB_VisibleExpress = Nothing
        Me.SplitterMarginBottom.LineStyle = Easy.Win.Input.Line.LineStyleEnum.Horizontal
        Me.SplitterMarginBottom.Location = New System.Drawing.Point(322, 315)
        Me.SplitterMarginBottom.Name = "SplitterMarginBottom"
        Me.SplitterMarginBottom.Size = New System.Drawing.Size(105, 3)
        Me.SplitterMarginBottom.TabIndex = 10
        Me.SplitterMarginBottom.Visible = False
        '
        'SplitterMarginTop
        '
        Me.SplitterMarginTop.BorderColor = System.Drawing.Color.Gray
        Me.SplitterMarginTop.BorderStyle = Easy.Win.Input.Line.BorderStyleEnum.Solid
        Me.SplitterMarginTop.BorderWidth = 6
        Me.SplitterMarginTop.Cursor = System.Windows.Forms.Cursors.SizeNS
        Me.SplitterMarginTop.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.SplitterMarginTop.DB_Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SplitterMarginTop.DB_Print = True
        Me.SplitterMarginTop.DB_Tag = Nothing
        Me.SplitterMarginTop.DB_Visible = CType(1, Short)
        Me.SplitterMarginTop.DB_VisibleExpress = Nothing
        Me.SplitterMarginTop.LineStyle = Easy.Win.Input.Line.LineStyleEnum.Horizontal
        Me.SplitterMarginTop.Location = New System.Drawing.Point(322, 273)
        Me.SplitterMarginTop.Name = "SplitterMarginTop"
        Me.SplitterMarginTop.Size = New System.Drawing.Size(105, 3)
        Me.SplitterMarginTop.TabIndex = 9
        Me.SplitterMarginTop.Visible = False
        '
        'frmPreview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(692, 467)
        Me.Controls.Add(Me.SplitterMarginBottom)
        Me.Controls.Add(Me.SplitterMarginTop)
        Me.Controls.Add(Me.SplitterMarginRight)
        Me.Controls.Add(Me.SplitterMarginLeft)
        Me.Controls.Add(Me.Splitter)
        Me.Controls.Add(Me.C1PrintPreview1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmPreview"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "打印预览"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.C1PrintPreview1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents C1PrintPreview1 As C1.Win.C1PrintPreview.C1PrintPreview
    Friend WithEvents c1pBtnFileSave1 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents c1pBtnFilePrint1 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents c1pBtnPageSetup1 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents c1pBtnReflow1 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents c1pBtnStop1 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents c1pBtnDocInfo1 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents c1pBtnSeparator1 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents c1pBtnShowNavigationBar1 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents c1pBtnSeparator2 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents c1pBtnMouseHand1 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents c1pBtnMouseZoom1 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents c1pBtnMouseZoomOut1 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents c1pBtnMouseSelect1 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents c1pBtnFindText1 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents c1pBtnSeparator3 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents c1pBtnGoFirst1 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents c1pBtnGoPrev1 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents c1pBtnGoNext1 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents c1pBtnGoLast1 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents c1pBtnSeparator4 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents c1pBtnHistoryPrev1 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents c1pBtnHistoryNext1 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents c1pBtnSeparator5 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents c1pBtnZoomOut1 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents c1pBtnZoomIn1 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents c1pBtnSeparator6 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents c1pBtnViewActualSize1 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents c1pBtnViewFullPage1 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents c1pBtnViewPageWidth1 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents c1pBtnViewTwoPages1 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents c1pBtnViewFourPages1 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents c1pBtnSeparator7 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents c1pBtnHelp1 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents c1pBtnClose As System.Windows.Forms.ToolBarButton
    Friend WithEvents c1pBtnSeparator8 As System.Windows.Forms.ToolBarButton
    Friend WithEvents c1pBtnSaveProj As System.Windows.Forms.ToolBarButton
    Friend WithEvents c1pBtnProjMgr As System.Windows.Forms.ToolBarButton
    Friend WithEvents c1pBtnFileOpen1 As C1.Win.C1PrintPreview.PreviewToolBarButton
    Friend WithEvents c1pBtnSetMargin As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuPrint As System.Windows.Forms.ContextMenu
    Friend WithEvents Splitter As Easy.Win.Input.Line
    Friend WithEvents mniPrintListSet As System.Windows.Forms.MenuItem
    Friend WithEvents SplitterMarginLeft As Easy.Win.Input.Line
    Friend WithEvents SplitterMarginRight As Easy.Win.Input.Line
    Friend WithEvents SplitterMarginBottom As Easy.Win.Input.Line
    Friend WithEvents SplitterMarginTop As Easy.Win.Input.Line
    Friend WithEvents mnuSaveAs As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuSaveAsPdf As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSaveAsPng As System.Windows.Forms.MenuItem
    Friend WithEvents mnuListPrint As System.Windows.Forms.MenuItem

End Class
