Partial Class frmPageSetting
    Inherits System.Windows.Forms.Form

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPageSetting))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Tab = New C1.Win.C1Command.C1DockingTab
        Me.tabPage = New C1.Win.C1Command.C1DockingTabPage
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.txtmarginsBottom = New System.Windows.Forms.TextBox
        Me.txtmarginsTop = New System.Windows.Forms.TextBox
        Me.txtmarginsRight = New System.Windows.Forms.TextBox
        Me.txtmarginsLeft = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.cmbPaperSrc = New System.Windows.Forms.ComboBox
        Me.cmbPapers = New System.Windows.Forms.ComboBox
        Me.cmbPrinter = New System.Windows.Forms.ComboBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.TabOption = New C1.Win.C1Command.C1DockingTabPage
        Me.grdItem = New Easy.Win.EasyGrid
        Me.btnDefault = New System.Windows.Forms.Button
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.ckRedirect = New System.Windows.Forms.CheckBox
        Me.ckFixedPrint = New System.Windows.Forms.CheckBox
        Me.ckOrderColPrint = New System.Windows.Forms.CheckBox
        Me.cmbExportDateFormat = New Easy.Win.Input.ComboBox
        Me.txtPageNumberFormat = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.ckPageNumberShow = New System.Windows.Forms.CheckBox
        Me.ckColorPrint = New System.Windows.Forms.CheckBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.ckExportDateShow = New System.Windows.Forms.CheckBox
        Me.ckExporterShow = New System.Windows.Forms.CheckBox
        Me.ckCoverPrint = New System.Windows.Forms.CheckBox
        Me.gb2 = New System.Windows.Forms.GroupBox
        Me.ckTextVisible = New System.Windows.Forms.CheckBox
        Me.cmbTextAlign = New Easy.Win.Input.ComboBox
        Me.lblTextColorDesc = New System.Windows.Forms.Label
        Me.btnTextColor = New System.Windows.Forms.Button
        Me.lblTextFontDesc = New System.Windows.Forms.Label
        Me.btnTextFont = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.ckTextFixed = New System.Windows.Forms.CheckBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtText = New System.Windows.Forms.TextBox
        Me.TabGrid = New C1.Win.C1Command.C1DockingTabPage
        Me.grdList = New Easy.Win.EasyGrid
        Me.GBItem = New System.Windows.Forms.GroupBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.numGridLineWidth = New System.Windows.Forms.NumericUpDown
        Me.txtBodySpace = New System.Windows.Forms.NumericUpDown
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtHeaderSpace = New System.Windows.Forms.NumericUpDown
        Me.Label15 = New System.Windows.Forms.Label
        Me.txtFontDemo = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.ckSeperateLine = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtSeperate = New System.Windows.Forms.NumericUpDown
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtGrdBodyLines = New System.Windows.Forms.NumericUpDown
        Me.ckSingleRow = New System.Windows.Forms.CheckBox
        Me.txtGrdBodyRowHeight = New System.Windows.Forms.NumericUpDown
        Me.txtGrdHeaderRowHeight = New System.Windows.Forms.NumericUpDown
        Me.ckGrdAutoWidth = New System.Windows.Forms.CheckBox
        Me.btnShowAllCol = New System.Windows.Forms.CheckBox
        Me.ckGrdRepeatFooterDoc = New System.Windows.Forms.CheckBox
        Me.ckPageSummary = New System.Windows.Forms.CheckBox
        Me.ckGrdBodyLines = New System.Windows.Forms.CheckBox
        Me.ckGrdBodyWrap = New System.Windows.Forms.CheckBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.btnGrdBodyFont = New System.Windows.Forms.Button
        Me.ckGrdBodyFont = New System.Windows.Forms.CheckBox
        Me.btnGrdDefault = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnGrdHeaderFont = New System.Windows.Forms.Button
        Me.ckGrdHeaderFont = New System.Windows.Forms.CheckBox
        Me.btnGrdExport = New System.Windows.Forms.Button
        Me.ckGrdRepeatHeaderDoc = New System.Windows.Forms.CheckBox
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.grdSimulation = New Easy.Win.EasyGrid
        Me.PropGrid = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.TabHelp = New C1.Win.C1Command.C1DockingTabPage
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.lblBodyFont = New System.Windows.Forms.Label
        Me.lblHeaderFont = New System.Windows.Forms.Label
        Me.EasyGrid1 = New Easy.Win.EasyGrid
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblCurLeft = New System.Windows.Forms.Label
        Me.lblCurRight = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnHelp = New System.Windows.Forms.Button
        CType(Me.Tab, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Tab.SuspendLayout()
        Me.tabPage.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.TabOption.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.gb2.SuspendLayout()
        Me.TabGrid.SuspendLayout()
        Me.GBItem.SuspendLayout()
        CType(Me.numGridLineWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBodySpace, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtHeaderSpace, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSeperate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtGrdBodyLines, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtGrdBodyRowHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtGrdHeaderRowHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.PropGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabHelp.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        '
        'Tab
        '
        Me.Tab.Controls.Add(Me.tabPage)
        Me.Tab.Controls.Add(Me.TabOption)
        Me.Tab.Controls.Add(Me.TabGrid)
        Me.Tab.Controls.Add(Me.TabHelp)
        Me.Tab.Location = New System.Drawing.Point(4, 6)
        Me.Tab.Name = "Tab"
        Me.Tab.Size = New System.Drawing.Size(704, 394)
        Me.Tab.TabIndex = 1
        Me.Tab.TabsSpacing = 0
        '
        'tabPage
        '
        Me.tabPage.Controls.Add(Me.GroupBox1)
        Me.tabPage.Controls.Add(Me.GroupBox2)
        Me.tabPage.Controls.Add(Me.GroupBox4)
        Me.tabPage.Controls.Add(Me.cmbPrinter)
        Me.tabPage.Controls.Add(Me.Label22)
        Me.tabPage.Location = New System.Drawing.Point(1, 25)
        Me.tabPage.Name = "tabPage"
        Me.tabPage.Size = New System.Drawing.Size(702, 368)
        Me.tabPage.TabIndex = 3
        Me.tabPage.Text = "打印纸张"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtmarginsBottom)
        Me.GroupBox1.Controls.Add(Me.txtmarginsTop)
        Me.GroupBox1.Controls.Add(Me.txtmarginsRight)
        Me.GroupBox1.Controls.Add(Me.txtmarginsLeft)
        Me.GroupBox1.Controls.Add(Me.Label16)
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.Label18)
        Me.GroupBox1.Controls.Add(Me.Label19)
        Me.GroupBox1.Location = New System.Drawing.Point(115, 119)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(228, 79)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "页边距(毫米)"
        '
        'txtmarginsBottom
        '
        Me.txtmarginsBottom.Location = New System.Drawing.Point(161, 47)
        Me.txtmarginsBottom.Name = "txtmarginsBottom"
        Me.txtmarginsBottom.Size = New System.Drawing.Size(48, 21)
        Me.txtmarginsBottom.TabIndex = 7
        '
        'txtmarginsTop
        '
        Me.txtmarginsTop.Location = New System.Drawing.Point(56, 46)
        Me.txtmarginsTop.Name = "txtmarginsTop"
        Me.txtmarginsTop.Size = New System.Drawing.Size(48, 21)
        Me.txtmarginsTop.TabIndex = 6
        '
        'txtmarginsRight
        '
        Me.txtmarginsRight.Location = New System.Drawing.Point(161, 20)
        Me.txtmarginsRight.Name = "txtmarginsRight"
        Me.txtmarginsRight.Size = New System.Drawing.Size(48, 21)
        Me.txtmarginsRight.TabIndex = 5
        '
        'txtmarginsLeft
        '
        Me.txtmarginsLeft.Location = New System.Drawing.Point(56, 19)
        Me.txtmarginsLeft.Name = "txtmarginsLeft"
        Me.txtmarginsLeft.Size = New System.Drawing.Size(48, 21)
        Me.txtmarginsLeft.TabIndex = 4
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(114, 49)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(41, 12)
        Me.Label16.TabIndex = 3
        Me.Label16.Text = "下(&B):"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(9, 50)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(41, 12)
        Me.Label17.TabIndex = 2
        Me.Label17.Text = "上(&T):"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(114, 22)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(41, 12)
        Me.Label18.TabIndex = 1
        Me.Label18.Text = "右(&R):"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(9, 23)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(41, 12)
        Me.Label19.TabIndex = 0
        Me.Label19.Text = "左(&L):"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.RadioButton2)
        Me.GroupBox2.Controls.Add(Me.RadioButton1)
        Me.GroupBox2.Location = New System.Drawing.Point(7, 119)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(102, 79)
        Me.GroupBox2.TabIndex = 8
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "方向"
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(6, 48)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(65, 16)
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "横向(&A)"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(7, 20)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(65, 16)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "纵向(&O)"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label20)
        Me.GroupBox4.Controls.Add(Me.Label21)
        Me.GroupBox4.Controls.Add(Me.cmbPaperSrc)
        Me.GroupBox4.Controls.Add(Me.cmbPapers)
        Me.GroupBox4.Location = New System.Drawing.Point(9, 37)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(334, 76)
        Me.GroupBox4.TabIndex = 7
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "纸张"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(6, 49)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(53, 12)
        Me.Label20.TabIndex = 3
        Me.Label20.Text = "来源(&S):"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(6, 23)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(53, 12)
        Me.Label21.TabIndex = 2
        Me.Label21.Text = "大小(&Z):"
        '
        'cmbPaperSrc
        '
        Me.cmbPaperSrc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPaperSrc.FormattingEnabled = True
        Me.cmbPaperSrc.Location = New System.Drawing.Point(87, 46)
        Me.cmbPaperSrc.Name = "cmbPaperSrc"
        Me.cmbPaperSrc.Size = New System.Drawing.Size(236, 20)
        Me.cmbPaperSrc.TabIndex = 1
        '
        'cmbPapers
        '
        Me.cmbPapers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPapers.FormattingEnabled = True
        Me.cmbPapers.Location = New System.Drawing.Point(87, 20)
        Me.cmbPapers.Name = "cmbPapers"
        Me.cmbPapers.Size = New System.Drawing.Size(236, 20)
        Me.cmbPapers.TabIndex = 1
        '
        'cmbPrinter
        '
        Me.cmbPrinter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPrinter.FormattingEnabled = True
        Me.cmbPrinter.Location = New System.Drawing.Point(96, 10)
        Me.cmbPrinter.Name = "cmbPrinter"
        Me.cmbPrinter.Size = New System.Drawing.Size(247, 20)
        Me.cmbPrinter.TabIndex = 6
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(7, 13)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(65, 12)
        Me.Label22.TabIndex = 5
        Me.Label22.Text = "打印机(&P):"
        '
        'TabOption
        '
        Me.TabOption.Controls.Add(Me.grdItem)
        Me.TabOption.Controls.Add(Me.btnDefault)
        Me.TabOption.Controls.Add(Me.GroupBox3)
        Me.TabOption.Controls.Add(Me.gb2)
        Me.TabOption.ImageIndex = 0
        Me.TabOption.Location = New System.Drawing.Point(1, 25)
        Me.TabOption.Name = "TabOption"
        Me.TabOption.Size = New System.Drawing.Size(702, 368)
        Me.TabOption.TabIndex = 0
        Me.TabOption.Text = "打印项"
        '
        'grdItem
        '
        Me.grdItem.ColumnInfo = resources.GetString("grdItem.ColumnInfo")
        Me.grdItem.ExtendLastCol = True
        Me.grdItem.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.grdItem.FootStyleInfo = resources.GetString("grdItem.FootStyleInfo")
        Me.grdItem.Location = New System.Drawing.Point(10, 8)
        Me.grdItem.Name = "grdItem"
        Me.grdItem.RowNumberWidth = 75
        Me.grdItem.Size = New System.Drawing.Size(326, 145)
        Me.grdItem.SourceString = ""
        Me.grdItem.StyleInfo = resources.GetString("grdItem.StyleInfo")
        Me.grdItem.TabIndex = 4
        '
        'btnDefault
        '
        Me.btnDefault.Location = New System.Drawing.Point(11, 332)
        Me.btnDefault.Name = "btnDefault"
        Me.btnDefault.Size = New System.Drawing.Size(101, 23)
        Me.btnDefault.TabIndex = 3
        Me.btnDefault.Text = "恢复默认值"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.ckRedirect)
        Me.GroupBox3.Controls.Add(Me.ckFixedPrint)
        Me.GroupBox3.Controls.Add(Me.ckOrderColPrint)
        Me.GroupBox3.Controls.Add(Me.cmbExportDateFormat)
        Me.GroupBox3.Controls.Add(Me.txtPageNumberFormat)
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.ckPageNumberShow)
        Me.GroupBox3.Controls.Add(Me.ckColorPrint)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.ckExportDateShow)
        Me.GroupBox3.Controls.Add(Me.ckExporterShow)
        Me.GroupBox3.Controls.Add(Me.ckCoverPrint)
        Me.GroupBox3.Location = New System.Drawing.Point(10, 160)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(658, 163)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "其它项"
        '
        'ckRedirect
        '
        Me.ckRedirect.AutoSize = True
        Me.ckRedirect.Location = New System.Drawing.Point(14, 135)
        Me.ckRedirect.Name = "ckRedirect"
        Me.ckRedirect.Size = New System.Drawing.Size(132, 16)
        Me.ckRedirect.TabIndex = 18
        Me.ckRedirect.Text = "打印时重定向打印机"
        '
        'ckFixedPrint
        '
        Me.ckFixedPrint.AutoSize = True
        Me.ckFixedPrint.Enabled = False
        Me.ckFixedPrint.Location = New System.Drawing.Point(14, 18)
        Me.ckFixedPrint.Name = "ckFixedPrint"
        Me.ckFixedPrint.Size = New System.Drawing.Size(96, 16)
        Me.ckFixedPrint.TabIndex = 17
        Me.ckFixedPrint.Text = "固定格式打印"
        '
        'ckOrderColPrint
        '
        Me.ckOrderColPrint.AutoSize = True
        Me.ckOrderColPrint.Location = New System.Drawing.Point(32, 67)
        Me.ckOrderColPrint.Name = "ckOrderColPrint"
        Me.ckOrderColPrint.Size = New System.Drawing.Size(168, 16)
        Me.ckOrderColPrint.TabIndex = 16
        Me.ckOrderColPrint.Text = "套打方式时打印表格序号列"
        '
        'cmbExportDateFormat
        '
        Me.cmbExportDateFormat.Connection = Nothing
        Me.cmbExportDateFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbExportDateFormat.Items.AddRange(New Object() {"仅日期", "日期时间"})
        Me.cmbExportDateFormat.Location = New System.Drawing.Point(126, 105)
        Me.cmbExportDateFormat.Name = "cmbExportDateFormat"
        Me.cmbExportDateFormat.Size = New System.Drawing.Size(108, 20)
        Me.cmbExportDateFormat.SourceString = "LIST:d;仅日期|G;日期时间"
        Me.cmbExportDateFormat.TabIndex = 15
        '
        'txtPageNumberFormat
        '
        Me.txtPageNumberFormat.Location = New System.Drawing.Point(443, 105)
        Me.txtPageNumberFormat.Name = "txtPageNumberFormat"
        Me.txtPageNumberFormat.Size = New System.Drawing.Size(199, 21)
        Me.txtPageNumberFormat.TabIndex = 11
        Me.txtPageNumberFormat.Text = "第[页号]页 共[页数]页"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(348, 108)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(65, 12)
        Me.Label11.TabIndex = 10
        Me.Label11.Text = "显示格式："
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ckPageNumberShow
        '
        Me.ckPageNumberShow.AutoSize = True
        Me.ckPageNumberShow.Location = New System.Drawing.Point(350, 67)
        Me.ckPageNumberShow.Name = "ckPageNumberShow"
        Me.ckPageNumberShow.Size = New System.Drawing.Size(252, 16)
        Me.ckPageNumberShow.TabIndex = 9
        Me.ckPageNumberShow.Text = "打印页号（注：[页号]和[页数]为替换项）"
        '
        'ckColorPrint
        '
        Me.ckColorPrint.AutoSize = True
        Me.ckColorPrint.Location = New System.Drawing.Point(350, 18)
        Me.ckColorPrint.Name = "ckColorPrint"
        Me.ckColorPrint.Size = New System.Drawing.Size(72, 16)
        Me.ckColorPrint.TabIndex = 8
        Me.ckColorPrint.Text = "彩色打印"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label9.Location = New System.Drawing.Point(30, 108)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(65, 12)
        Me.Label9.TabIndex = 7
        Me.Label9.Text = "显示格式："
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ckExportDateShow
        '
        Me.ckExportDateShow.AutoSize = True
        Me.ckExportDateShow.Location = New System.Drawing.Point(14, 88)
        Me.ckExportDateShow.Name = "ckExportDateShow"
        Me.ckExportDateShow.Size = New System.Drawing.Size(180, 16)
        Me.ckExportDateShow.TabIndex = 5
        Me.ckExportDateShow.Text = "文档末尾输出打印日期和时间"
        '
        'ckExporterShow
        '
        Me.ckExporterShow.AutoSize = True
        Me.ckExporterShow.Location = New System.Drawing.Point(350, 42)
        Me.ckExporterShow.Name = "ckExporterShow"
        Me.ckExporterShow.Size = New System.Drawing.Size(132, 16)
        Me.ckExporterShow.TabIndex = 4
        Me.ckExporterShow.Text = "文档末尾输出打印人"
        '
        'ckCoverPrint
        '
        Me.ckCoverPrint.AutoSize = True
        Me.ckCoverPrint.Location = New System.Drawing.Point(14, 42)
        Me.ckCoverPrint.Name = "ckCoverPrint"
        Me.ckCoverPrint.Size = New System.Drawing.Size(276, 16)
        Me.ckCoverPrint.TabIndex = 3
        Me.ckCoverPrint.Text = "按套打方式输出（注：表格将以固定长宽输出）"
        '
        'gb2
        '
        Me.gb2.Controls.Add(Me.ckTextVisible)
        Me.gb2.Controls.Add(Me.cmbTextAlign)
        Me.gb2.Controls.Add(Me.lblTextColorDesc)
        Me.gb2.Controls.Add(Me.btnTextColor)
        Me.gb2.Controls.Add(Me.lblTextFontDesc)
        Me.gb2.Controls.Add(Me.btnTextFont)
        Me.gb2.Controls.Add(Me.Label7)
        Me.gb2.Controls.Add(Me.ckTextFixed)
        Me.gb2.Controls.Add(Me.Label8)
        Me.gb2.Controls.Add(Me.txtText)
        Me.gb2.Location = New System.Drawing.Point(344, 3)
        Me.gb2.Name = "gb2"
        Me.gb2.Size = New System.Drawing.Size(323, 151)
        Me.gb2.TabIndex = 1
        Me.gb2.TabStop = False
        Me.gb2.Text = "设置项"
        '
        'ckTextVisible
        '
        Me.ckTextVisible.AutoSize = True
        Me.ckTextVisible.Location = New System.Drawing.Point(12, 124)
        Me.ckTextVisible.Name = "ckTextVisible"
        Me.ckTextVisible.Size = New System.Drawing.Size(72, 16)
        Me.ckTextVisible.TabIndex = 15
        Me.ckTextVisible.Text = "执行打印"
        '
        'cmbTextAlign
        '
        Me.cmbTextAlign.Connection = Nothing
        Me.cmbTextAlign.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTextAlign.Items.AddRange(New Object() {"靠左", "居中", "靠右"})
        Me.cmbTextAlign.Location = New System.Drawing.Point(244, 120)
        Me.cmbTextAlign.Name = "cmbTextAlign"
        Me.cmbTextAlign.Size = New System.Drawing.Size(67, 20)
        Me.cmbTextAlign.SourceString = "LIST:0;靠左|2;居中|1;靠右"
        Me.cmbTextAlign.TabIndex = 14
        '
        'lblTextColorDesc
        '
        Me.lblTextColorDesc.AutoSize = True
        Me.lblTextColorDesc.Location = New System.Drawing.Point(216, 94)
        Me.lblTextColorDesc.Name = "lblTextColorDesc"
        Me.lblTextColorDesc.Size = New System.Drawing.Size(53, 12)
        Me.lblTextColorDesc.TabIndex = 9
        Me.lblTextColorDesc.Text = "颜色描述"
        Me.lblTextColorDesc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnTextColor
        '
        Me.btnTextColor.Location = New System.Drawing.Point(170, 90)
        Me.btnTextColor.Name = "btnTextColor"
        Me.btnTextColor.Size = New System.Drawing.Size(40, 23)
        Me.btnTextColor.TabIndex = 8
        Me.btnTextColor.Text = "颜色"
        '
        'lblTextFontDesc
        '
        Me.lblTextFontDesc.AutoSize = True
        Me.lblTextFontDesc.Location = New System.Drawing.Point(56, 94)
        Me.lblTextFontDesc.Name = "lblTextFontDesc"
        Me.lblTextFontDesc.Size = New System.Drawing.Size(53, 12)
        Me.lblTextFontDesc.TabIndex = 7
        Me.lblTextFontDesc.Text = "字体描述"
        Me.lblTextFontDesc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnTextFont
        '
        Me.btnTextFont.Location = New System.Drawing.Point(12, 90)
        Me.btnTextFont.Name = "btnTextFont"
        Me.btnTextFont.Size = New System.Drawing.Size(40, 23)
        Me.btnTextFont.TabIndex = 6
        Me.btnTextFont.Text = "字体"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(181, 124)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(41, 12)
        Me.Label7.TabIndex = 5
        Me.Label7.Text = "位置："
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ckTextFixed
        '
        Me.ckTextFixed.AutoSize = True
        Me.ckTextFixed.Location = New System.Drawing.Point(96, 124)
        Me.ckTextFixed.Name = "ckTextFixed"
        Me.ckTextFixed.Size = New System.Drawing.Size(72, 16)
        Me.ckTextFixed.TabIndex = 3
        Me.ckTextFixed.Text = "固定内容"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(5, 23)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(41, 12)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "内容："
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtText
        '
        Me.txtText.AcceptsTab = True
        Me.txtText.Location = New System.Drawing.Point(58, 23)
        Me.txtText.Multiline = True
        Me.txtText.Name = "txtText"
        Me.txtText.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtText.Size = New System.Drawing.Size(254, 58)
        Me.txtText.TabIndex = 1
        Me.txtText.WordWrap = False
        '
        'TabGrid
        '
        Me.TabGrid.Controls.Add(Me.grdList)
        Me.TabGrid.Controls.Add(Me.GBItem)
        Me.TabGrid.Controls.Add(Me.SplitContainer1)
        Me.TabGrid.ImageIndex = 1
        Me.TabGrid.Location = New System.Drawing.Point(1, 25)
        Me.TabGrid.Name = "TabGrid"
        Me.TabGrid.Size = New System.Drawing.Size(702, 368)
        Me.TabGrid.TabIndex = 1
        Me.TabGrid.Text = "表格设置"
        '
        'grdList
        '
        Me.grdList.ColumnInfo = resources.GetString("grdList.ColumnInfo")
        Me.grdList.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.grdList.FootStyleInfo = resources.GetString("grdList.FootStyleInfo")
        Me.grdList.Location = New System.Drawing.Point(2, 4)
        Me.grdList.Name = "grdList"
        Me.grdList.RowNumberWidth = 40
        Me.grdList.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.grdList.ShowRowNumber = True
        Me.grdList.Size = New System.Drawing.Size(176, 162)
        Me.grdList.SourceString = ""
        Me.grdList.StyleInfo = resources.GetString("grdList.StyleInfo")
        Me.grdList.TabIndex = 1
        '
        'GBItem
        '
        Me.GBItem.Controls.Add(Me.Label13)
        Me.GBItem.Controls.Add(Me.numGridLineWidth)
        Me.GBItem.Controls.Add(Me.txtBodySpace)
        Me.GBItem.Controls.Add(Me.Label12)
        Me.GBItem.Controls.Add(Me.txtHeaderSpace)
        Me.GBItem.Controls.Add(Me.Label15)
        Me.GBItem.Controls.Add(Me.txtFontDemo)
        Me.GBItem.Controls.Add(Me.Label10)
        Me.GBItem.Controls.Add(Me.ckSeperateLine)
        Me.GBItem.Controls.Add(Me.Label1)
        Me.GBItem.Controls.Add(Me.Label14)
        Me.GBItem.Controls.Add(Me.Label5)
        Me.GBItem.Controls.Add(Me.Label6)
        Me.GBItem.Controls.Add(Me.txtSeperate)
        Me.GBItem.Controls.Add(Me.Label2)
        Me.GBItem.Controls.Add(Me.txtGrdBodyLines)
        Me.GBItem.Controls.Add(Me.ckSingleRow)
        Me.GBItem.Controls.Add(Me.txtGrdBodyRowHeight)
        Me.GBItem.Controls.Add(Me.txtGrdHeaderRowHeight)
        Me.GBItem.Controls.Add(Me.ckGrdAutoWidth)
        Me.GBItem.Controls.Add(Me.btnShowAllCol)
        Me.GBItem.Controls.Add(Me.ckGrdRepeatFooterDoc)
        Me.GBItem.Controls.Add(Me.ckPageSummary)
        Me.GBItem.Controls.Add(Me.ckGrdBodyLines)
        Me.GBItem.Controls.Add(Me.ckGrdBodyWrap)
        Me.GBItem.Controls.Add(Me.Label4)
        Me.GBItem.Controls.Add(Me.btnGrdBodyFont)
        Me.GBItem.Controls.Add(Me.ckGrdBodyFont)
        Me.GBItem.Controls.Add(Me.btnGrdDefault)
        Me.GBItem.Controls.Add(Me.Label3)
        Me.GBItem.Controls.Add(Me.btnGrdHeaderFont)
        Me.GBItem.Controls.Add(Me.ckGrdHeaderFont)
        Me.GBItem.Controls.Add(Me.btnGrdExport)
        Me.GBItem.Controls.Add(Me.ckGrdRepeatHeaderDoc)
        Me.GBItem.Enabled = False
        Me.GBItem.Location = New System.Drawing.Point(178, 0)
        Me.GBItem.Name = "GBItem"
        Me.GBItem.Size = New System.Drawing.Size(523, 166)
        Me.GBItem.TabIndex = 2
        Me.GBItem.TabStop = False
        Me.GBItem.Text = "设置项"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(408, 68)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(29, 12)
        Me.Label13.TabIndex = 43
        Me.Label13.Text = "表体"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'numGridLineWidth
        '
        Me.numGridLineWidth.DecimalPlaces = 1
        Me.numGridLineWidth.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.numGridLineWidth.Location = New System.Drawing.Point(285, 138)
        Me.numGridLineWidth.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.numGridLineWidth.Name = "numGridLineWidth"
        Me.numGridLineWidth.Size = New System.Drawing.Size(42, 21)
        Me.numGridLineWidth.TabIndex = 43
        Me.numGridLineWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.numGridLineWidth.Value = New Decimal(New Integer() {5, 0, 0, 65536})
        '
        'txtBodySpace
        '
        Me.txtBodySpace.Location = New System.Drawing.Point(438, 64)
        Me.txtBodySpace.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.txtBodySpace.Name = "txtBodySpace"
        Me.txtBodySpace.Size = New System.Drawing.Size(42, 21)
        Me.txtBodySpace.TabIndex = 42
        Me.txtBodySpace.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtBodySpace.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(385, 68)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(17, 12)
        Me.Label12.TabIndex = 41
        Me.Label12.Text = "pt"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtHeaderSpace
        '
        Me.txtHeaderSpace.Location = New System.Drawing.Point(340, 64)
        Me.txtHeaderSpace.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.txtHeaderSpace.Name = "txtHeaderSpace"
        Me.txtHeaderSpace.Size = New System.Drawing.Size(42, 21)
        Me.txtHeaderSpace.TabIndex = 39
        Me.txtHeaderSpace.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtHeaderSpace.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(333, 141)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(17, 12)
        Me.Label15.TabIndex = 42
        Me.Label15.Text = "pt"
        '
        'txtFontDemo
        '
        Me.txtFontDemo.Location = New System.Drawing.Point(273, 14)
        Me.txtFontDemo.Multiline = True
        Me.txtFontDemo.Name = "txtFontDemo"
        Me.txtFontDemo.ReadOnly = True
        Me.txtFontDemo.Size = New System.Drawing.Size(232, 49)
        Me.txtFontDemo.TabIndex = 39
        Me.txtFontDemo.Text = "字体演示"
        Me.txtFontDemo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(480, 68)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(17, 12)
        Me.Label10.TabIndex = 38
        Me.Label10.Text = "pt"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ckSeperateLine
        '
        Me.ckSeperateLine.Location = New System.Drawing.Point(204, 85)
        Me.ckSeperateLine.Name = "ckSeperateLine"
        Me.ckSeperateLine.Size = New System.Drawing.Size(130, 24)
        Me.ckSeperateLine.TabIndex = 38
        Me.ckSeperateLine.Text = "打印间隔线"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(202, 141)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 12)
        Me.Label1.TabIndex = 42
        Me.Label1.Text = "表格线宽度："
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(308, 68)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(29, 12)
        Me.Label14.TabIndex = 40
        Me.Label14.Text = "表头"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(86, 90)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(41, 12)
        Me.Label5.TabIndex = 37
        Me.Label5.Text = "间隔："
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(212, 68)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(101, 12)
        Me.Label6.TabIndex = 40
        Me.Label6.Text = "表格上下空间距："
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtSeperate
        '
        Me.txtSeperate.Location = New System.Drawing.Point(128, 87)
        Me.txtSeperate.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.txtSeperate.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.txtSeperate.Name = "txtSeperate"
        Me.txtSeperate.Size = New System.Drawing.Size(42, 21)
        Me.txtSeperate.TabIndex = 36
        Me.txtSeperate.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtSeperate.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(170, 89)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(17, 12)
        Me.Label2.TabIndex = 35
        Me.Label2.Text = "mm"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtGrdBodyLines
        '
        Me.txtGrdBodyLines.Location = New System.Drawing.Point(128, 112)
        Me.txtGrdBodyLines.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtGrdBodyLines.Name = "txtGrdBodyLines"
        Me.txtGrdBodyLines.Size = New System.Drawing.Size(42, 21)
        Me.txtGrdBodyLines.TabIndex = 33
        Me.txtGrdBodyLines.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtGrdBodyLines.Value = New Decimal(New Integer() {6, 0, 0, 0})
        '
        'ckSingleRow
        '
        Me.ckSingleRow.Enabled = False
        Me.ckSingleRow.Location = New System.Drawing.Point(10, 85)
        Me.ckSingleRow.Name = "ckSingleRow"
        Me.ckSingleRow.Size = New System.Drawing.Size(74, 24)
        Me.ckSingleRow.TabIndex = 32
        Me.ckSingleRow.Text = "单行打印"
        '
        'txtGrdBodyRowHeight
        '
        Me.txtGrdBodyRowHeight.Location = New System.Drawing.Point(128, 40)
        Me.txtGrdBodyRowHeight.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.txtGrdBodyRowHeight.Minimum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.txtGrdBodyRowHeight.Name = "txtGrdBodyRowHeight"
        Me.txtGrdBodyRowHeight.Size = New System.Drawing.Size(42, 21)
        Me.txtGrdBodyRowHeight.TabIndex = 31
        Me.txtGrdBodyRowHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtGrdBodyRowHeight.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'txtGrdHeaderRowHeight
        '
        Me.txtGrdHeaderRowHeight.Location = New System.Drawing.Point(128, 16)
        Me.txtGrdHeaderRowHeight.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.txtGrdHeaderRowHeight.Minimum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.txtGrdHeaderRowHeight.Name = "txtGrdHeaderRowHeight"
        Me.txtGrdHeaderRowHeight.Size = New System.Drawing.Size(42, 21)
        Me.txtGrdHeaderRowHeight.TabIndex = 30
        Me.txtGrdHeaderRowHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtGrdHeaderRowHeight.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'ckGrdAutoWidth
        '
        Me.ckGrdAutoWidth.AutoSize = True
        Me.ckGrdAutoWidth.Location = New System.Drawing.Point(128, 66)
        Me.ckGrdAutoWidth.Name = "ckGrdAutoWidth"
        Me.ckGrdAutoWidth.Size = New System.Drawing.Size(84, 16)
        Me.ckGrdAutoWidth.TabIndex = 29
        Me.ckGrdAutoWidth.Text = "分布至页宽"
        '
        'btnShowAllCol
        '
        Me.btnShowAllCol.Appearance = System.Windows.Forms.Appearance.Button
        Me.btnShowAllCol.Location = New System.Drawing.Point(10, 138)
        Me.btnShowAllCol.Name = "btnShowAllCol"
        Me.btnShowAllCol.Size = New System.Drawing.Size(78, 23)
        Me.btnShowAllCol.TabIndex = 28
        Me.btnShowAllCol.Text = "显示隐藏列"
        Me.btnShowAllCol.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ckGrdRepeatFooterDoc
        '
        Me.ckGrdRepeatFooterDoc.Location = New System.Drawing.Point(204, 110)
        Me.ckGrdRepeatFooterDoc.Name = "ckGrdRepeatFooterDoc"
        Me.ckGrdRepeatFooterDoc.Size = New System.Drawing.Size(136, 24)
        Me.ckGrdRepeatFooterDoc.TabIndex = 27
        Me.ckGrdRepeatFooterDoc.Text = "重复打印表后项内容"
        '
        'ckPageSummary
        '
        Me.ckPageSummary.Location = New System.Drawing.Point(340, 110)
        Me.ckPageSummary.Name = "ckPageSummary"
        Me.ckPageSummary.Size = New System.Drawing.Size(158, 24)
        Me.ckPageSummary.TabIndex = 26
        Me.ckPageSummary.Text = "打印页小计"
        '
        'ckGrdBodyLines
        '
        Me.ckGrdBodyLines.Location = New System.Drawing.Point(10, 110)
        Me.ckGrdBodyLines.Name = "ckGrdBodyLines"
        Me.ckGrdBodyLines.Size = New System.Drawing.Size(128, 24)
        Me.ckGrdBodyLines.TabIndex = 23
        Me.ckGrdBodyLines.Text = "每页输出数据行："
        '
        'ckGrdBodyWrap
        '
        Me.ckGrdBodyWrap.Location = New System.Drawing.Point(10, 62)
        Me.ckGrdBodyWrap.Name = "ckGrdBodyWrap"
        Me.ckGrdBodyWrap.Size = New System.Drawing.Size(117, 24)
        Me.ckGrdBodyWrap.TabIndex = 22
        Me.ckGrdBodyWrap.Text = "表体自动换行"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(170, 42)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(17, 12)
        Me.Label4.TabIndex = 20
        Me.Label4.Text = "mm"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnGrdBodyFont
        '
        Me.btnGrdBodyFont.Location = New System.Drawing.Point(203, 39)
        Me.btnGrdBodyFont.Name = "btnGrdBodyFont"
        Me.btnGrdBodyFont.Size = New System.Drawing.Size(66, 23)
        Me.btnGrdBodyFont.TabIndex = 16
        Me.btnGrdBodyFont.Text = "表体字体"
        '
        'ckGrdBodyFont
        '
        Me.ckGrdBodyFont.Location = New System.Drawing.Point(10, 38)
        Me.ckGrdBodyFont.Name = "ckGrdBodyFont"
        Me.ckGrdBodyFont.Size = New System.Drawing.Size(128, 24)
        Me.ckGrdBodyFont.TabIndex = 15
        Me.ckGrdBodyFont.Text = "指定表体行高度："
        '
        'btnGrdDefault
        '
        Me.btnGrdDefault.Location = New System.Drawing.Point(97, 138)
        Me.btnGrdDefault.Name = "btnGrdDefault"
        Me.btnGrdDefault.Size = New System.Drawing.Size(78, 23)
        Me.btnGrdDefault.TabIndex = 14
        Me.btnGrdDefault.Text = "恢复默认值"
        Me.ToolTip1.SetToolTip(Me.btnGrdDefault, "恢复表格各列默认值")
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(170, 18)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(17, 12)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "mm"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnGrdHeaderFont
        '
        Me.btnGrdHeaderFont.Location = New System.Drawing.Point(203, 15)
        Me.btnGrdHeaderFont.Name = "btnGrdHeaderFont"
        Me.btnGrdHeaderFont.Size = New System.Drawing.Size(66, 23)
        Me.btnGrdHeaderFont.TabIndex = 8
        Me.btnGrdHeaderFont.Text = "表头字体"
        '
        'ckGrdHeaderFont
        '
        Me.ckGrdHeaderFont.Location = New System.Drawing.Point(10, 14)
        Me.ckGrdHeaderFont.Name = "ckGrdHeaderFont"
        Me.ckGrdHeaderFont.Size = New System.Drawing.Size(128, 24)
        Me.ckGrdHeaderFont.TabIndex = 3
        Me.ckGrdHeaderFont.Text = "指定表头行高度："
        '
        'btnGrdExport
        '
        Me.btnGrdExport.Location = New System.Drawing.Point(406, 138)
        Me.btnGrdExport.Name = "btnGrdExport"
        Me.btnGrdExport.Size = New System.Drawing.Size(111, 23)
        Me.btnGrdExport.TabIndex = 2
        Me.btnGrdExport.Text = "表格内容导出"
        '
        'ckGrdRepeatHeaderDoc
        '
        Me.ckGrdRepeatHeaderDoc.Location = New System.Drawing.Point(340, 85)
        Me.ckGrdRepeatHeaderDoc.Name = "ckGrdRepeatHeaderDoc"
        Me.ckGrdRepeatHeaderDoc.Size = New System.Drawing.Size(165, 24)
        Me.ckGrdRepeatHeaderDoc.TabIndex = 1
        Me.ckGrdRepeatHeaderDoc.Text = "换页时重打印表前项"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Location = New System.Drawing.Point(2, 171)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(2)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.grdSimulation)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PropGrid)
        Me.SplitContainer1.Size = New System.Drawing.Size(698, 196)
        Me.SplitContainer1.SplitterDistance = 532
        Me.SplitContainer1.SplitterWidth = 3
        Me.SplitContainer1.TabIndex = 27
        '
        'grdSimulation
        '
        Me.grdSimulation.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.grdSimulation.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.grdSimulation.Col = -1
        Me.grdSimulation.ColumnInfo = Nothing
        Me.grdSimulation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdSimulation.FixedBackColor = System.Drawing.SystemColors.Window
        Me.grdSimulation.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.grdSimulation.FootStyleInfo = resources.GetString("grdSimulation.FootStyleInfo")
        Me.grdSimulation.Location = New System.Drawing.Point(0, 0)
        Me.grdSimulation.Name = "grdSimulation"
        Me.grdSimulation.RowNumberWidth = 75
        Me.grdSimulation.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Column
        Me.grdSimulation.Size = New System.Drawing.Size(532, 196)
        Me.grdSimulation.SourceString = ""
        Me.grdSimulation.StyleInfo = resources.GetString("grdSimulation.StyleInfo")
        Me.grdSimulation.TabIndex = 1
        '
        'PropGrid
        '
        Me.PropGrid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.PropGrid.ColumnInfo = resources.GetString("PropGrid.ColumnInfo")
        Me.PropGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropGrid.ExtendLastCol = True
        Me.PropGrid.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.PropGrid.Location = New System.Drawing.Point(0, 0)
        Me.PropGrid.Name = "PropGrid"
        Me.PropGrid.Rows.Count = 5
        Me.PropGrid.Rows.DefaultSize = 18
        Me.PropGrid.Rows.Fixed = 0
        Me.PropGrid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.PropGrid.Size = New System.Drawing.Size(163, 196)
        Me.PropGrid.StyleInfo = resources.GetString("PropGrid.StyleInfo")
        Me.PropGrid.TabIndex = 26
        Me.PropGrid.Tree.Column = 1
        Me.PropGrid.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.SimpleLeaf
        '
        'TabHelp
        '
        Me.TabHelp.Controls.Add(Me.TextBox1)
        Me.TabHelp.Location = New System.Drawing.Point(1, 25)
        Me.TabHelp.Name = "TabHelp"
        Me.TabHelp.Size = New System.Drawing.Size(702, 368)
        Me.TabHelp.TabIndex = 2
        Me.TabHelp.Text = "所有替换项"
        '
        'TextBox1
        '
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox1.Location = New System.Drawing.Point(14, 15)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(420, 218)
        Me.TextBox1.TabIndex = 0
        Me.TextBox1.Text = resources.GetString("TextBox1.Text")
        '
        'lblBodyFont
        '
        Me.lblBodyFont.Location = New System.Drawing.Point(191, 411)
        Me.lblBodyFont.Name = "lblBodyFont"
        Me.lblBodyFont.Size = New System.Drawing.Size(100, 23)
        Me.lblBodyFont.TabIndex = 41
        Me.lblBodyFont.Text = "lblBodyFont"
        Me.lblBodyFont.Visible = False
        '
        'lblHeaderFont
        '
        Me.lblHeaderFont.Location = New System.Drawing.Point(99, 411)
        Me.lblHeaderFont.Name = "lblHeaderFont"
        Me.lblHeaderFont.Size = New System.Drawing.Size(99, 15)
        Me.lblHeaderFont.TabIndex = 40
        Me.lblHeaderFont.Text = "lblHeaderFont"
        Me.lblHeaderFont.Visible = False
        '
        'EasyGrid1
        '
        Me.EasyGrid1.Col = -1
        Me.EasyGrid1.ColumnInfo = Nothing
        Me.EasyGrid1.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.EasyGrid1.FootStyleInfo = resources.GetString("EasyGrid1.FootStyleInfo")
        Me.EasyGrid1.Location = New System.Drawing.Point(18, 12)
        Me.EasyGrid1.Name = "EasyGrid1"
        Me.EasyGrid1.RowNumberWidth = 75
        Me.EasyGrid1.Size = New System.Drawing.Size(327, 194)
        Me.EasyGrid1.SourceString = ""
        Me.EasyGrid1.StyleInfo = resources.GetString("EasyGrid1.StyleInfo")
        Me.EasyGrid1.TabIndex = 1
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(496, 407)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 2
        Me.btnOk.Text = "确定(&S)"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(582, 407)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "取消(&E)"
        '
        'lblCurLeft
        '
        Me.lblCurLeft.Cursor = System.Windows.Forms.Cursors.PanWest
        Me.lblCurLeft.Location = New System.Drawing.Point(347, 414)
        Me.lblCurLeft.Name = "lblCurLeft"
        Me.lblCurLeft.Size = New System.Drawing.Size(72, 12)
        Me.lblCurLeft.TabIndex = 4
        Me.lblCurLeft.Text = "lblCurLeft"
        Me.lblCurLeft.Visible = False
        '
        'lblCurRight
        '
        Me.lblCurRight.Cursor = System.Windows.Forms.Cursors.PanEast
        Me.lblCurRight.Location = New System.Drawing.Point(432, 414)
        Me.lblCurRight.Name = "lblCurRight"
        Me.lblCurRight.Size = New System.Drawing.Size(19, 15)
        Me.lblCurRight.TabIndex = 5
        Me.lblCurRight.Text = "lblCurRight"
        Me.lblCurRight.Visible = False
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.Location = New System.Drawing.Point(9, 409)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(75, 23)
        Me.btnHelp.TabIndex = 6
        Me.btnHelp.Text = "帮助(&H)"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'frmPageSetting
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(710, 439)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.lblCurRight)
        Me.Controls.Add(Me.lblCurLeft)
        Me.Controls.Add(Me.lblBodyFont)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblHeaderFont)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.Tab)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPageSetting"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "打印选项设置"
        CType(Me.Tab, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Tab.ResumeLayout(False)
        Me.tabPage.ResumeLayout(False)
        Me.tabPage.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.TabOption.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.gb2.ResumeLayout(False)
        Me.gb2.PerformLayout()
        Me.TabGrid.ResumeLayout(False)
        Me.GBItem.ResumeLayout(False)
        Me.GBItem.PerformLayout()
        CType(Me.numGridLineWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBodySpace, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtHeaderSpace, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSeperate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtGrdBodyLines, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtGrdBodyRowHeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtGrdHeaderRowHeight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.PropGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabHelp.ResumeLayout(False)
        Me.TabHelp.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
