<System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImageMgr
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImageMgr))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Panel1 = New Easy.Win.Input.Panel()
        Me.txtBox = New System.Windows.Forms.TextBox()
        Me.pnlFont = New System.Windows.Forms.Panel()
        Me.lblFont = New System.Windows.Forms.Label()
        Me.pnlPenWidth = New System.Windows.Forms.Panel()
        Me.C1ToolBar2 = New C1.Win.C1Command.C1ToolBar()
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder()
        Me.cmdRotateLeft = New C1.Win.C1Command.C1Command()
        Me.cmdRotateRight = New C1.Win.C1Command.C1Command()
        Me.cmdAutoSize = New C1.Win.C1Command.C1Command()
        Me.cmdZoomIn = New C1.Win.C1Command.C1Command()
        Me.cmdZoomOut = New C1.Win.C1Command.C1Command()
        Me.cmdProperty = New C1.Win.C1Command.C1Command()
        Me.cmdExtOpen = New C1.Win.C1Command.C1Command()
        Me.cmdGetImageFile = New C1.Win.C1Command.C1Command()
        Me.cmdClearImage = New C1.Win.C1Command.C1Command()
        Me.cmdSaveAs = New C1.Win.C1Command.C1Command()
        Me.cmdOK = New C1.Win.C1Command.C1Command()
        Me.cmdClose = New C1.Win.C1Command.C1Command()
        Me.cmdZoom = New C1.Win.C1Command.C1ContextMenu()
        Me.C1CommandLink16 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdNormal = New C1.Win.C1Command.C1Command()
        Me.C1CommandLink7 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdCenter = New C1.Win.C1Command.C1Command()
        Me.C1CommandLink17 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdStretch = New C1.Win.C1Command.C1Command()
        Me.cmdPrint = New C1.Win.C1Command.C1Command()
        Me.cmdBackColor = New C1.Win.C1Command.C1ContextMenu()
        Me.C1CommandLink20 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdSetDefBackColor = New C1.Win.C1Command.C1Command()
        Me.C1CommandLink14 = New C1.Win.C1Command.C1CommandLink()
        Me.cmdSetUDFBackColor = New C1.Win.C1Command.C1Command()
        Me.cmdHelp = New C1.Win.C1Command.C1Command()
        Me.cmdCopy = New C1.Win.C1Command.C1Command()
        Me.cmdPaste = New C1.Win.C1Command.C1Command()
        Me.cmdCam = New C1.Win.C1Command.C1Command()
        Me.cmdPenWidth1 = New C1.Win.C1Command.C1Command()
        Me.cmdPenWidth2 = New C1.Win.C1Command.C1Command()
        Me.cmdPenWidth3 = New C1.Win.C1Command.C1Command()
        Me.cmdDrawRect = New C1.Win.C1Command.C1Command()
        Me.cmdDrawEllipse = New C1.Win.C1Command.C1Command()
        Me.cmdDrawText = New C1.Win.C1Command.C1Command()
        Me.cmdDrawArrow = New C1.Win.C1Command.C1Command()
        Me.cmdDrawLine = New C1.Win.C1Command.C1Command()
        Me.cmdUnDo = New C1.Win.C1Command.C1Command()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.C1CommandLink29 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink30 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink31 = New C1.Win.C1Command.C1CommandLink()
        Me.pnlColor = New System.Windows.Forms.Panel()
        Me.label10 = New System.Windows.Forms.Label()
        Me.label11 = New System.Windows.Forms.Label()
        Me.label12 = New System.Windows.Forms.Label()
        Me.label13 = New System.Windows.Forms.Label()
        Me.label14 = New System.Windows.Forms.Label()
        Me.label15 = New System.Windows.Forms.Label()
        Me.label16 = New System.Windows.Forms.Label()
        Me.label17 = New System.Windows.Forms.Label()
        Me.lblColor = New System.Windows.Forms.Label()
        Me.label8 = New System.Windows.Forms.Label()
        Me.label7 = New System.Windows.Forms.Label()
        Me.label6 = New System.Windows.Forms.Label()
        Me.label5 = New System.Windows.Forms.Label()
        Me.label4 = New System.Windows.Forms.Label()
        Me.label3 = New System.Windows.Forms.Label()
        Me.label2 = New System.Windows.Forms.Label()
        Me.label1 = New System.Windows.Forms.Label()
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar()
        Me.C1CommandLink9 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink23 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink10 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink21 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink22 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink24 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink25 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink26 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink27 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink28 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink32 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink3 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink15 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink4 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink5 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink6 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink19 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink8 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink11 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink18 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink12 = New C1.Win.C1Command.C1CommandLink()
        Me.C1CommandLink13 = New C1.Win.C1Command.C1CommandLink()
        Me.lnkClose = New C1.Win.C1Command.C1CommandLink()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.PropGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.pnlFont.SuspendLayout()
        Me.pnlPenWidth.SuspendLayout()
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlColor.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.PropGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(766, 496)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.txtBox)
        Me.Panel1.Controls.Add(Me.pnlFont)
        Me.Panel1.Controls.Add(Me.pnlPenWidth)
        Me.Panel1.Controls.Add(Me.pnlColor)
        Me.Panel1.Controls.Add(Me.PictureBox1)
        Me.Panel1.DB_Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(768, 498)
        Me.Panel1.TabIndex = 7
        '
        'txtBox
        '
        Me.txtBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBox.Location = New System.Drawing.Point(407, 322)
        Me.txtBox.Multiline = True
        Me.txtBox.Name = "txtBox"
        Me.txtBox.Size = New System.Drawing.Size(105, 64)
        Me.txtBox.TabIndex = 29
        Me.txtBox.Visible = False
        '
        'pnlFont
        '
        Me.pnlFont.AutoSize = True
        Me.pnlFont.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlFont.Controls.Add(Me.lblFont)
        Me.pnlFont.Location = New System.Drawing.Point(305, 2)
        Me.pnlFont.Name = "pnlFont"
        Me.pnlFont.Size = New System.Drawing.Size(41, 36)
        Me.pnlFont.TabIndex = 28
        Me.pnlFont.Visible = False
        '
        'lblFont
        '
        Me.lblFont.Font = New System.Drawing.Font("宋体", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblFont.Location = New System.Drawing.Point(1, 2)
        Me.lblFont.Name = "lblFont"
        Me.lblFont.Size = New System.Drawing.Size(37, 31)
        Me.lblFont.TabIndex = 23
        Me.lblFont.Text = "A"
        Me.lblFont.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlPenWidth
        '
        Me.pnlPenWidth.AutoSize = True
        Me.pnlPenWidth.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlPenWidth.Controls.Add(Me.C1ToolBar2)
        Me.pnlPenWidth.Location = New System.Drawing.Point(209, 2)
        Me.pnlPenWidth.Name = "pnlPenWidth"
        Me.pnlPenWidth.Size = New System.Drawing.Size(96, 36)
        Me.pnlPenWidth.TabIndex = 27
        Me.pnlPenWidth.Visible = False
        '
        'C1ToolBar2
        '
        Me.C1ToolBar2.BackColor = System.Drawing.Color.Transparent
        Me.C1ToolBar2.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar2.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink29, Me.C1CommandLink30, Me.C1CommandLink31})
        Me.C1ToolBar2.Location = New System.Drawing.Point(3, 3)
        Me.C1ToolBar2.MinButtonSize = 30
        Me.C1ToolBar2.Movable = False
        Me.C1ToolBar2.Name = "C1ToolBar2"
        Me.C1ToolBar2.ShowToolTips = False
        Me.C1ToolBar2.Size = New System.Drawing.Size(90, 30)
        Me.C1ToolBar2.Text = "C1ToolBar2"
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.cmdRotateLeft)
        Me.C1CommandHolder1.Commands.Add(Me.cmdRotateRight)
        Me.C1CommandHolder1.Commands.Add(Me.cmdAutoSize)
        Me.C1CommandHolder1.Commands.Add(Me.cmdZoomIn)
        Me.C1CommandHolder1.Commands.Add(Me.cmdZoomOut)
        Me.C1CommandHolder1.Commands.Add(Me.cmdProperty)
        Me.C1CommandHolder1.Commands.Add(Me.cmdExtOpen)
        Me.C1CommandHolder1.Commands.Add(Me.cmdGetImageFile)
        Me.C1CommandHolder1.Commands.Add(Me.cmdClearImage)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSaveAs)
        Me.C1CommandHolder1.Commands.Add(Me.cmdOK)
        Me.C1CommandHolder1.Commands.Add(Me.cmdClose)
        Me.C1CommandHolder1.Commands.Add(Me.cmdZoom)
        Me.C1CommandHolder1.Commands.Add(Me.cmdNormal)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCenter)
        Me.C1CommandHolder1.Commands.Add(Me.cmdStretch)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPrint)
        Me.C1CommandHolder1.Commands.Add(Me.cmdBackColor)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSetDefBackColor)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSetUDFBackColor)
        Me.C1CommandHolder1.Commands.Add(Me.cmdHelp)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCopy)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPaste)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCam)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPenWidth1)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPenWidth2)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPenWidth3)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDrawRect)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDrawEllipse)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDrawText)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDrawArrow)
        Me.C1CommandHolder1.Commands.Add(Me.cmdDrawLine)
        Me.C1CommandHolder1.Commands.Add(Me.cmdUnDo)
        Me.C1CommandHolder1.ImageList = Me.ImageList1
        Me.C1CommandHolder1.Owner = Me
        '
        'cmdRotateLeft
        '
        Me.cmdRotateLeft.ImageIndex = 0
        Me.cmdRotateLeft.Name = "cmdRotateLeft"
        Me.cmdRotateLeft.Text = "向左旋转"
        '
        'cmdRotateRight
        '
        Me.cmdRotateRight.ImageIndex = 1
        Me.cmdRotateRight.Name = "cmdRotateRight"
        Me.cmdRotateRight.Text = "向右旋转"
        '
        'cmdAutoSize
        '
        Me.cmdAutoSize.ImageIndex = 4
        Me.cmdAutoSize.Name = "cmdAutoSize"
        Me.cmdAutoSize.Text = "实际大小"
        '
        'cmdZoomIn
        '
        Me.cmdZoomIn.ImageIndex = 2
        Me.cmdZoomIn.Name = "cmdZoomIn"
        Me.cmdZoomIn.Text = "放大"
        '
        'cmdZoomOut
        '
        Me.cmdZoomOut.ImageIndex = 3
        Me.cmdZoomOut.Name = "cmdZoomOut"
        Me.cmdZoomOut.Text = "缩小"
        '
        'cmdProperty
        '
        Me.cmdProperty.ImageIndex = 6
        Me.cmdProperty.Name = "cmdProperty"
        Me.cmdProperty.Text = "EXIF信息"
        '
        'cmdExtOpen
        '
        Me.cmdExtOpen.ImageIndex = 7
        Me.cmdExtOpen.Name = "cmdExtOpen"
        Me.cmdExtOpen.Text = "外部程序打开"
        '
        'cmdGetImageFile
        '
        Me.cmdGetImageFile.ImageIndex = 8
        Me.cmdGetImageFile.Name = "cmdGetImageFile"
        Me.cmdGetImageFile.Text = "更改..."
        '
        'cmdClearImage
        '
        Me.cmdClearImage.ImageIndex = 9
        Me.cmdClearImage.Name = "cmdClearImage"
        Me.cmdClearImage.Text = "清除"
        '
        'cmdSaveAs
        '
        Me.cmdSaveAs.ImageIndex = 10
        Me.cmdSaveAs.Name = "cmdSaveAs"
        Me.cmdSaveAs.Text = "保存为..."
        '
        'cmdOK
        '
        Me.cmdOK.ImageIndex = 11
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Text = "确定"
        '
        'cmdClose
        '
        Me.cmdClose.ImageIndex = 12
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Text = "关闭"
        '
        'cmdZoom
        '
        Me.cmdZoom.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink16, Me.C1CommandLink7, Me.C1CommandLink17})
        Me.cmdZoom.HideNonRecentLinks = False
        Me.cmdZoom.ImageIndex = 5
        Me.cmdZoom.Name = "cmdZoom"
        Me.cmdZoom.ShowToolTips = True
        Me.cmdZoom.Text = "适合大小"
        '
        'C1CommandLink16
        '
        Me.C1CommandLink16.Command = Me.cmdNormal
        '
        'cmdNormal
        '
        Me.cmdNormal.Name = "cmdNormal"
        Me.cmdNormal.Text = "普通"
        '
        'C1CommandLink7
        '
        Me.C1CommandLink7.Command = Me.cmdCenter
        Me.C1CommandLink7.SortOrder = 1
        '
        'cmdCenter
        '
        Me.cmdCenter.Name = "cmdCenter"
        Me.cmdCenter.Text = "居中"
        '
        'C1CommandLink17
        '
        Me.C1CommandLink17.Command = Me.cmdStretch
        Me.C1CommandLink17.SortOrder = 2
        '
        'cmdStretch
        '
        Me.cmdStretch.Name = "cmdStretch"
        Me.cmdStretch.Text = "填充"
        '
        'cmdPrint
        '
        Me.cmdPrint.ImageIndex = 13
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Text = "打印"
        '
        'cmdBackColor
        '
        Me.cmdBackColor.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink20, Me.C1CommandLink14})
        Me.cmdBackColor.HideNonRecentLinks = False
        Me.cmdBackColor.ImageIndex = 14
        Me.cmdBackColor.Name = "cmdBackColor"
        Me.cmdBackColor.ShowToolTips = True
        Me.cmdBackColor.Text = "背景颜色"
        '
        'C1CommandLink20
        '
        Me.C1CommandLink20.Command = Me.cmdSetDefBackColor
        '
        'cmdSetDefBackColor
        '
        Me.cmdSetDefBackColor.Name = "cmdSetDefBackColor"
        Me.cmdSetDefBackColor.Text = "默认背景颜色"
        '
        'C1CommandLink14
        '
        Me.C1CommandLink14.Command = Me.cmdSetUDFBackColor
        Me.C1CommandLink14.SortOrder = 1
        '
        'cmdSetUDFBackColor
        '
        Me.cmdSetUDFBackColor.Name = "cmdSetUDFBackColor"
        Me.cmdSetUDFBackColor.Text = "自定义背景颜色"
        '
        'cmdHelp
        '
        Me.cmdHelp.ImageIndex = 15
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Shortcut = System.Windows.Forms.Shortcut.F1
        Me.cmdHelp.Text = "帮助"
        '
        'cmdCopy
        '
        Me.cmdCopy.ImageIndex = 16
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.Shortcut = System.Windows.Forms.Shortcut.CtrlC
        Me.cmdCopy.Text = "复制"
        '
        'cmdPaste
        '
        Me.cmdPaste.ImageIndex = 17
        Me.cmdPaste.Name = "cmdPaste"
        Me.cmdPaste.Shortcut = System.Windows.Forms.Shortcut.CtrlV
        Me.cmdPaste.Text = "粘贴"
        '
        'cmdCam
        '
        Me.cmdCam.ImageIndex = 18
        Me.cmdCam.Name = "cmdCam"
        Me.cmdCam.Text = "获取摄像头图像"
        '
        'cmdPenWidth1
        '
        Me.cmdPenWidth1.Checked = True
        Me.cmdPenWidth1.ImageIndex = 20
        Me.cmdPenWidth1.Name = "cmdPenWidth1"
        Me.cmdPenWidth1.Text = "New Command"
        '
        'cmdPenWidth2
        '
        Me.cmdPenWidth2.ImageIndex = 21
        Me.cmdPenWidth2.Name = "cmdPenWidth2"
        Me.cmdPenWidth2.Text = "New Command"
        '
        'cmdPenWidth3
        '
        Me.cmdPenWidth3.ImageIndex = 22
        Me.cmdPenWidth3.Name = "cmdPenWidth3"
        Me.cmdPenWidth3.Text = "New Command"
        '
        'cmdDrawRect
        '
        Me.cmdDrawRect.ImageIndex = 24
        Me.cmdDrawRect.Name = "cmdDrawRect"
        Me.cmdDrawRect.Text = "添加矩形"
        '
        'cmdDrawEllipse
        '
        Me.cmdDrawEllipse.ImageIndex = 23
        Me.cmdDrawEllipse.Name = "cmdDrawEllipse"
        Me.cmdDrawEllipse.Text = "添加圆形"
        '
        'cmdDrawText
        '
        Me.cmdDrawText.ImageIndex = 25
        Me.cmdDrawText.Name = "cmdDrawText"
        Me.cmdDrawText.Text = "添加文字"
        '
        'cmdDrawArrow
        '
        Me.cmdDrawArrow.ImageIndex = 26
        Me.cmdDrawArrow.Name = "cmdDrawArrow"
        Me.cmdDrawArrow.Text = "添加箭头"
        '
        'cmdDrawLine
        '
        Me.cmdDrawLine.ImageIndex = 27
        Me.cmdDrawLine.Name = "cmdDrawLine"
        Me.cmdDrawLine.Text = "添加线条"
        '
        'cmdUnDo
        '
        Me.cmdUnDo.ImageIndex = 19
        Me.cmdUnDo.Name = "cmdUnDo"
        Me.cmdUnDo.Text = "撤销"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "left.ico")
        Me.ImageList1.Images.SetKeyName(1, "right.ico")
        Me.ImageList1.Images.SetKeyName(2, "tvuZoomIn.ico")
        Me.ImageList1.Images.SetKeyName(3, "tvuZoomOut.ico")
        Me.ImageList1.Images.SetKeyName(4, "AutoSize")
        Me.ImageList1.Images.SetKeyName(5, "Zoom")
        Me.ImageList1.Images.SetKeyName(6, "PROPS.ICO")
        Me.ImageList1.Images.SetKeyName(7, "EYE2.ICO")
        Me.ImageList1.Images.SetKeyName(8, "OPENFOLD.ICO")
        Me.ImageList1.Images.SetKeyName(9, "tEDelete.ico")
        Me.ImageList1.Images.SetKeyName(10, "saveas.ico")
        Me.ImageList1.Images.SetKeyName(11, "Select.ico")
        Me.ImageList1.Images.SetKeyName(12, "CLOSE.ICO")
        Me.ImageList1.Images.SetKeyName(13, "tFPrint.ico")
        Me.ImageList1.Images.SetKeyName(14, "BackColor")
        Me.ImageList1.Images.SetKeyName(15, "HELP.ICO")
        Me.ImageList1.Images.SetKeyName(16, "tECopy.ico")
        Me.ImageList1.Images.SetKeyName(17, "tEPaste.ico")
        Me.ImageList1.Images.SetKeyName(18, "")
        Me.ImageList1.Images.SetKeyName(19, "26.ICO")
        Me.ImageList1.Images.SetKeyName(20, "p1.ico")
        Me.ImageList1.Images.SetKeyName(21, "p2.ico")
        Me.ImageList1.Images.SetKeyName(22, "p3.ico")
        Me.ImageList1.Images.SetKeyName(23, "CameraDll_dll_11014.ico")
        Me.ImageList1.Images.SetKeyName(24, "CameraDll_dll_11015.ico")
        Me.ImageList1.Images.SetKeyName(25, "CameraDll_dll_11017.ico")
        Me.ImageList1.Images.SetKeyName(26, "CameraDll_dll_11018.ico")
        Me.ImageList1.Images.SetKeyName(27, "input_203.ico")
        '
        'C1CommandLink29
        '
        Me.C1CommandLink29.Command = Me.cmdPenWidth1
        '
        'C1CommandLink30
        '
        Me.C1CommandLink30.Command = Me.cmdPenWidth2
        Me.C1CommandLink30.SortOrder = 1
        '
        'C1CommandLink31
        '
        Me.C1CommandLink31.Command = Me.cmdPenWidth3
        Me.C1CommandLink31.SortOrder = 2
        '
        'pnlColor
        '
        Me.pnlColor.AutoSize = True
        Me.pnlColor.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlColor.Controls.Add(Me.label10)
        Me.pnlColor.Controls.Add(Me.label11)
        Me.pnlColor.Controls.Add(Me.label12)
        Me.pnlColor.Controls.Add(Me.label13)
        Me.pnlColor.Controls.Add(Me.label14)
        Me.pnlColor.Controls.Add(Me.label15)
        Me.pnlColor.Controls.Add(Me.label16)
        Me.pnlColor.Controls.Add(Me.label17)
        Me.pnlColor.Controls.Add(Me.lblColor)
        Me.pnlColor.Controls.Add(Me.label8)
        Me.pnlColor.Controls.Add(Me.label7)
        Me.pnlColor.Controls.Add(Me.label6)
        Me.pnlColor.Controls.Add(Me.label5)
        Me.pnlColor.Controls.Add(Me.label4)
        Me.pnlColor.Controls.Add(Me.label3)
        Me.pnlColor.Controls.Add(Me.label2)
        Me.pnlColor.Controls.Add(Me.label1)
        Me.pnlColor.Location = New System.Drawing.Point(346, 2)
        Me.pnlColor.Name = "pnlColor"
        Me.pnlColor.Size = New System.Drawing.Size(128, 36)
        Me.pnlColor.TabIndex = 26
        Me.pnlColor.Visible = False
        '
        'label10
        '
        Me.label10.AutoSize = True
        Me.label10.BackColor = System.Drawing.Color.FromArgb(CType(CType(2, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.label10.Location = New System.Drawing.Point(115, 20)
        Me.label10.Margin = New System.Windows.Forms.Padding(0)
        Me.label10.MaximumSize = New System.Drawing.Size(8, 8)
        Me.label10.MinimumSize = New System.Drawing.Size(8, 8)
        Me.label10.Name = "label10"
        Me.label10.Size = New System.Drawing.Size(8, 8)
        Me.label10.TabIndex = 16
        '
        'label11
        '
        Me.label11.AutoSize = True
        Me.label11.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(2, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.label11.Location = New System.Drawing.Point(103, 20)
        Me.label11.Margin = New System.Windows.Forms.Padding(0)
        Me.label11.MaximumSize = New System.Drawing.Size(8, 8)
        Me.label11.MinimumSize = New System.Drawing.Size(8, 8)
        Me.label11.Name = "label11"
        Me.label11.Size = New System.Drawing.Size(8, 8)
        Me.label11.TabIndex = 15
        '
        'label12
        '
        Me.label12.AutoSize = True
        Me.label12.BackColor = System.Drawing.Color.FromArgb(CType(CType(2, Byte), Integer), CType(CType(2, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.label12.Location = New System.Drawing.Point(91, 20)
        Me.label12.Margin = New System.Windows.Forms.Padding(0)
        Me.label12.MaximumSize = New System.Drawing.Size(8, 8)
        Me.label12.MinimumSize = New System.Drawing.Size(8, 8)
        Me.label12.Name = "label12"
        Me.label12.Size = New System.Drawing.Size(8, 8)
        Me.label12.TabIndex = 14
        '
        'label13
        '
        Me.label13.AutoSize = True
        Me.label13.BackColor = System.Drawing.Color.FromArgb(CType(CType(2, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(2, Byte), Integer))
        Me.label13.Location = New System.Drawing.Point(79, 20)
        Me.label13.Margin = New System.Windows.Forms.Padding(0)
        Me.label13.MaximumSize = New System.Drawing.Size(8, 8)
        Me.label13.MinimumSize = New System.Drawing.Size(8, 8)
        Me.label13.Name = "label13"
        Me.label13.Size = New System.Drawing.Size(8, 8)
        Me.label13.TabIndex = 13
        '
        'label14
        '
        Me.label14.AutoSize = True
        Me.label14.BackColor = System.Drawing.Color.Yellow
        Me.label14.Location = New System.Drawing.Point(67, 20)
        Me.label14.Margin = New System.Windows.Forms.Padding(0)
        Me.label14.MaximumSize = New System.Drawing.Size(8, 8)
        Me.label14.MinimumSize = New System.Drawing.Size(8, 8)
        Me.label14.Name = "label14"
        Me.label14.Size = New System.Drawing.Size(8, 8)
        Me.label14.TabIndex = 12
        '
        'label15
        '
        Me.label15.AutoSize = True
        Me.label15.BackColor = System.Drawing.Color.Red
        Me.label15.Location = New System.Drawing.Point(55, 20)
        Me.label15.Margin = New System.Windows.Forms.Padding(0)
        Me.label15.MaximumSize = New System.Drawing.Size(8, 8)
        Me.label15.MinimumSize = New System.Drawing.Size(8, 8)
        Me.label15.Name = "label15"
        Me.label15.Size = New System.Drawing.Size(8, 8)
        Me.label15.TabIndex = 11
        '
        'label16
        '
        Me.label16.AutoSize = True
        Me.label16.BackColor = System.Drawing.Color.Silver
        Me.label16.Location = New System.Drawing.Point(42, 20)
        Me.label16.Margin = New System.Windows.Forms.Padding(0)
        Me.label16.MaximumSize = New System.Drawing.Size(8, 8)
        Me.label16.MinimumSize = New System.Drawing.Size(8, 8)
        Me.label16.Name = "label16"
        Me.label16.Size = New System.Drawing.Size(8, 8)
        Me.label16.TabIndex = 10
        '
        'label17
        '
        Me.label17.AutoSize = True
        Me.label17.BackColor = System.Drawing.Color.White
        Me.label17.Location = New System.Drawing.Point(30, 20)
        Me.label17.Margin = New System.Windows.Forms.Padding(0)
        Me.label17.MaximumSize = New System.Drawing.Size(8, 8)
        Me.label17.MinimumSize = New System.Drawing.Size(8, 8)
        Me.label17.Name = "label17"
        Me.label17.Size = New System.Drawing.Size(8, 8)
        Me.label17.TabIndex = 9
        '
        'lblColor
        '
        Me.lblColor.AutoSize = True
        Me.lblColor.BackColor = System.Drawing.Color.Black
        Me.lblColor.Location = New System.Drawing.Point(4, 8)
        Me.lblColor.Margin = New System.Windows.Forms.Padding(0)
        Me.lblColor.MaximumSize = New System.Drawing.Size(20, 20)
        Me.lblColor.MinimumSize = New System.Drawing.Size(20, 20)
        Me.lblColor.Name = "lblColor"
        Me.lblColor.Size = New System.Drawing.Size(20, 20)
        Me.lblColor.TabIndex = 8
        '
        'label8
        '
        Me.label8.AutoSize = True
        Me.label8.BackColor = System.Drawing.Color.FromArgb(CType(CType(2, Byte), Integer), CType(CType(129, Byte), Integer), CType(CType(129, Byte), Integer))
        Me.label8.Location = New System.Drawing.Point(115, 8)
        Me.label8.Margin = New System.Windows.Forms.Padding(0)
        Me.label8.MaximumSize = New System.Drawing.Size(8, 8)
        Me.label8.MinimumSize = New System.Drawing.Size(8, 8)
        Me.label8.Name = "label8"
        Me.label8.Size = New System.Drawing.Size(8, 8)
        Me.label8.TabIndex = 7
        '
        'label7
        '
        Me.label7.AutoSize = True
        Me.label7.BackColor = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(2, Byte), Integer), CType(CType(129, Byte), Integer))
        Me.label7.Location = New System.Drawing.Point(103, 8)
        Me.label7.Margin = New System.Windows.Forms.Padding(0)
        Me.label7.MaximumSize = New System.Drawing.Size(8, 8)
        Me.label7.MinimumSize = New System.Drawing.Size(8, 8)
        Me.label7.Name = "label7"
        Me.label7.Size = New System.Drawing.Size(8, 8)
        Me.label7.TabIndex = 6
        '
        'label6
        '
        Me.label6.AutoSize = True
        Me.label6.BackColor = System.Drawing.Color.FromArgb(CType(CType(2, Byte), Integer), CType(CType(2, Byte), Integer), CType(CType(129, Byte), Integer))
        Me.label6.Location = New System.Drawing.Point(91, 8)
        Me.label6.Margin = New System.Windows.Forms.Padding(0)
        Me.label6.MaximumSize = New System.Drawing.Size(8, 8)
        Me.label6.MinimumSize = New System.Drawing.Size(8, 8)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(8, 8)
        Me.label6.TabIndex = 5
        '
        'label5
        '
        Me.label5.AutoSize = True
        Me.label5.BackColor = System.Drawing.Color.FromArgb(CType(CType(2, Byte), Integer), CType(CType(129, Byte), Integer), CType(CType(2, Byte), Integer))
        Me.label5.Location = New System.Drawing.Point(79, 8)
        Me.label5.Margin = New System.Windows.Forms.Padding(0)
        Me.label5.MaximumSize = New System.Drawing.Size(8, 8)
        Me.label5.MinimumSize = New System.Drawing.Size(8, 8)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(8, 8)
        Me.label5.TabIndex = 4
        '
        'label4
        '
        Me.label4.AutoSize = True
        Me.label4.BackColor = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(129, Byte), Integer), CType(CType(2, Byte), Integer))
        Me.label4.Location = New System.Drawing.Point(67, 8)
        Me.label4.Margin = New System.Windows.Forms.Padding(0)
        Me.label4.MaximumSize = New System.Drawing.Size(8, 8)
        Me.label4.MinimumSize = New System.Drawing.Size(8, 8)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(8, 8)
        Me.label4.TabIndex = 3
        '
        'label3
        '
        Me.label3.AutoSize = True
        Me.label3.BackColor = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(2, Byte), Integer), CType(CType(2, Byte), Integer))
        Me.label3.Location = New System.Drawing.Point(55, 8)
        Me.label3.Margin = New System.Windows.Forms.Padding(0)
        Me.label3.MaximumSize = New System.Drawing.Size(8, 8)
        Me.label3.MinimumSize = New System.Drawing.Size(8, 8)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(8, 8)
        Me.label3.TabIndex = 2
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(129, Byte), Integer), CType(CType(129, Byte), Integer))
        Me.label2.Location = New System.Drawing.Point(42, 8)
        Me.label2.Margin = New System.Windows.Forms.Padding(0)
        Me.label2.MaximumSize = New System.Drawing.Size(8, 8)
        Me.label2.MinimumSize = New System.Drawing.Size(8, 8)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(8, 8)
        Me.label2.TabIndex = 1
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.BackColor = System.Drawing.Color.Black
        Me.label1.Location = New System.Drawing.Point(30, 8)
        Me.label1.Margin = New System.Windows.Forms.Padding(0)
        Me.label1.MaximumSize = New System.Drawing.Size(8, 8)
        Me.label1.MinimumSize = New System.Drawing.Size(8, 8)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(8, 8)
        Me.label1.TabIndex = 0
        '
        'C1ToolBar1
        '
        Me.C1ToolBar1.AccessibleName = "Tool Bar"
        Me.C1ToolBar1.ButtonLookHorz = C1.Win.C1Command.ButtonLookFlags.Image
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink9, Me.C1CommandLink23, Me.C1CommandLink10, Me.C1CommandLink21, Me.C1CommandLink22, Me.C1CommandLink24, Me.C1CommandLink25, Me.C1CommandLink26, Me.C1CommandLink27, Me.C1CommandLink28, Me.C1CommandLink32, Me.C1CommandLink1, Me.C1CommandLink2, Me.C1CommandLink3, Me.C1CommandLink15, Me.C1CommandLink4, Me.C1CommandLink5, Me.C1CommandLink6, Me.C1CommandLink19, Me.C1CommandLink8, Me.C1CommandLink11, Me.C1CommandLink18, Me.C1CommandLink12, Me.C1CommandLink13, Me.lnkClose})
        Me.C1ToolBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.C1ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.C1ToolBar1.Movable = False
        Me.C1ToolBar1.Name = "C1ToolBar1"
        Me.C1ToolBar1.Size = New System.Drawing.Size(768, 24)
        Me.C1ToolBar1.Text = "C1ToolBar1"
        '
        'C1CommandLink9
        '
        Me.C1CommandLink9.Command = Me.cmdGetImageFile
        '
        'C1CommandLink23
        '
        Me.C1CommandLink23.Command = Me.cmdCam
        Me.C1CommandLink23.SortOrder = 1
        '
        'C1CommandLink10
        '
        Me.C1CommandLink10.Command = Me.cmdClearImage
        Me.C1CommandLink10.SortOrder = 2
        '
        'C1CommandLink21
        '
        Me.C1CommandLink21.Command = Me.cmdCopy
        Me.C1CommandLink21.SortOrder = 3
        '
        'C1CommandLink22
        '
        Me.C1CommandLink22.Command = Me.cmdPaste
        Me.C1CommandLink22.SortOrder = 4
        '
        'C1CommandLink24
        '
        Me.C1CommandLink24.Command = Me.cmdDrawRect
        Me.C1CommandLink24.Delimiter = True
        Me.C1CommandLink24.SortOrder = 5
        '
        'C1CommandLink25
        '
        Me.C1CommandLink25.Command = Me.cmdDrawEllipse
        Me.C1CommandLink25.SortOrder = 6
        '
        'C1CommandLink26
        '
        Me.C1CommandLink26.Command = Me.cmdDrawText
        Me.C1CommandLink26.SortOrder = 7
        '
        'C1CommandLink27
        '
        Me.C1CommandLink27.Command = Me.cmdDrawArrow
        Me.C1CommandLink27.SortOrder = 8
        '
        'C1CommandLink28
        '
        Me.C1CommandLink28.Command = Me.cmdDrawLine
        Me.C1CommandLink28.SortOrder = 9
        '
        'C1CommandLink32
        '
        Me.C1CommandLink32.Command = Me.cmdUnDo
        Me.C1CommandLink32.SortOrder = 10
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.cmdRotateLeft
        Me.C1CommandLink1.Delimiter = True
        Me.C1CommandLink1.SortOrder = 11
        '
        'C1CommandLink2
        '
        Me.C1CommandLink2.Command = Me.cmdRotateRight
        Me.C1CommandLink2.SortOrder = 12
        '
        'C1CommandLink3
        '
        Me.C1CommandLink3.Command = Me.cmdAutoSize
        Me.C1CommandLink3.SortOrder = 13
        '
        'C1CommandLink15
        '
        Me.C1CommandLink15.Command = Me.cmdZoom
        Me.C1CommandLink15.SortOrder = 14
        '
        'C1CommandLink4
        '
        Me.C1CommandLink4.Command = Me.cmdZoomIn
        Me.C1CommandLink4.SortOrder = 15
        '
        'C1CommandLink5
        '
        Me.C1CommandLink5.Command = Me.cmdZoomOut
        Me.C1CommandLink5.SortOrder = 16
        '
        'C1CommandLink6
        '
        Me.C1CommandLink6.Command = Me.cmdProperty
        Me.C1CommandLink6.SortOrder = 17
        '
        'C1CommandLink19
        '
        Me.C1CommandLink19.Command = Me.cmdBackColor
        Me.C1CommandLink19.SortOrder = 18
        '
        'C1CommandLink8
        '
        Me.C1CommandLink8.Command = Me.cmdExtOpen
        Me.C1CommandLink8.Delimiter = True
        Me.C1CommandLink8.SortOrder = 19
        '
        'C1CommandLink11
        '
        Me.C1CommandLink11.Command = Me.cmdSaveAs
        Me.C1CommandLink11.SortOrder = 20
        '
        'C1CommandLink18
        '
        Me.C1CommandLink18.Command = Me.cmdPrint
        Me.C1CommandLink18.SortOrder = 21
        '
        'C1CommandLink12
        '
        Me.C1CommandLink12.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.C1CommandLink12.Command = Me.cmdOK
        Me.C1CommandLink12.Delimiter = True
        Me.C1CommandLink12.SortOrder = 22
        '
        'C1CommandLink13
        '
        Me.C1CommandLink13.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.C1CommandLink13.Command = Me.cmdHelp
        Me.C1CommandLink13.Delimiter = True
        Me.C1CommandLink13.SortOrder = 23
        '
        'lnkClose
        '
        Me.lnkClose.ButtonLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.lnkClose.Command = Me.cmdClose
        Me.lnkClose.SortOrder = 24
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 24)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PropGrid)
        Me.SplitContainer1.Panel2Collapsed = True
        Me.SplitContainer1.Size = New System.Drawing.Size(768, 498)
        Me.SplitContainer1.SplitterDistance = 313
        Me.SplitContainer1.TabIndex = 12
        '
        'PropGrid
        '
        Me.PropGrid.AllowEditing = False
        Me.PropGrid.ColumnInfo = "5,2,0,0,0,0,Columns:0{Visible:False;}" & Global.Microsoft.VisualBasic.ChrW(9) & "1{Width:100;Style:""TextAlign:LeftCenter;"";}" & Global.Microsoft.VisualBasic.ChrW(9) & "2{Width:100;Style:""TextAlign:LeftCenter;"";}" & Global.Microsoft.VisualBasic.ChrW(9) & "3{Visible:Fa" & _
            "lse;}" & Global.Microsoft.VisualBasic.ChrW(9) & "4{Visible:False;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.PropGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropGrid.ExtendLastCol = True
        Me.PropGrid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
        Me.PropGrid.Location = New System.Drawing.Point(0, 0)
        Me.PropGrid.Name = "PropGrid"
        Me.PropGrid.Rows.Count = 12
        Me.PropGrid.Rows.DefaultSize = 18
        Me.PropGrid.Rows.Fixed = 0
        Me.PropGrid.Size = New System.Drawing.Size(96, 100)
        Me.PropGrid.StyleInfo = resources.GetString("PropGrid.StyleInfo")
        Me.PropGrid.TabIndex = 1
        Me.PropGrid.Tree.Column = 1
        '
        'frmImageMgr
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(768, 522)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.C1ToolBar1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmImageMgr"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "图像"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.pnlFont.ResumeLayout(False)
        Me.pnlPenWidth.ResumeLayout(False)
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlColor.ResumeLayout(False)
        Me.pnlColor.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.PropGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel1 As Easy.Win.Input.Panel
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents cmdRotateLeft As C1.Win.C1Command.C1Command
    Friend WithEvents cmdRotateRight As C1.Win.C1Command.C1Command
    Friend WithEvents cmdAutoSize As C1.Win.C1Command.C1Command
    Friend WithEvents cmdZoomIn As C1.Win.C1Command.C1Command
    Friend WithEvents cmdZoomOut As C1.Win.C1Command.C1Command
    Friend WithEvents cmdProperty As C1.Win.C1Command.C1Command
    Friend WithEvents cmdExtOpen As C1.Win.C1Command.C1Command
    Friend WithEvents cmdGetImageFile As C1.Win.C1Command.C1Command
    Friend WithEvents cmdClearImage As C1.Win.C1Command.C1Command
    Friend WithEvents cmdSaveAs As C1.Win.C1Command.C1Command
    Friend WithEvents cmdOK As C1.Win.C1Command.C1Command
    Friend WithEvents cmdClose As C1.Win.C1Command.C1Command
    Friend WithEvents cmdZoom As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents C1CommandLink16 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdNormal As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink7 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdCenter As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink17 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdStretch As C1.Win.C1Command.C1Command
    Friend WithEvents cmdPrint As C1.Win.C1Command.C1Command
    Friend WithEvents cmdBackColor As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents C1CommandLink20 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdSetDefBackColor As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink14 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdSetUDFBackColor As C1.Win.C1Command.C1Command
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents C1ToolBar1 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents C1CommandLink9 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink10 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink3 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink15 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink4 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink5 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink6 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink19 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink8 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink11 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink18 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink12 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents lnkClose As C1.Win.C1Command.C1CommandLink
    Friend WithEvents PropGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents cmdHelp As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink13 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdCopy As C1.Win.C1Command.C1Command
    Friend WithEvents cmdPaste As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink21 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink22 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdCam As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink23 As C1.Win.C1Command.C1CommandLink
    Private WithEvents txtBox As System.Windows.Forms.TextBox
    Private WithEvents pnlFont As System.Windows.Forms.Panel
    Friend WithEvents lblFont As System.Windows.Forms.Label
    Private WithEvents pnlPenWidth As System.Windows.Forms.Panel
    Friend WithEvents C1ToolBar2 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents cmdPenWidth1 As C1.Win.C1Command.C1Command
    Friend WithEvents cmdPenWidth2 As C1.Win.C1Command.C1Command
    Friend WithEvents cmdPenWidth3 As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink29 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink30 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink31 As C1.Win.C1Command.C1CommandLink
    Private WithEvents pnlColor As System.Windows.Forms.Panel
    Private WithEvents label10 As System.Windows.Forms.Label
    Private WithEvents label11 As System.Windows.Forms.Label
    Private WithEvents label12 As System.Windows.Forms.Label
    Private WithEvents label13 As System.Windows.Forms.Label
    Private WithEvents label14 As System.Windows.Forms.Label
    Private WithEvents label15 As System.Windows.Forms.Label
    Private WithEvents label16 As System.Windows.Forms.Label
    Private WithEvents label17 As System.Windows.Forms.Label
    Private WithEvents lblColor As System.Windows.Forms.Label
    Private WithEvents label8 As System.Windows.Forms.Label
    Private WithEvents label7 As System.Windows.Forms.Label
    Private WithEvents label6 As System.Windows.Forms.Label
    Private WithEvents label5 As System.Windows.Forms.Label
    Private WithEvents label4 As System.Windows.Forms.Label
    Private WithEvents label3 As System.Windows.Forms.Label
    Private WithEvents label2 As System.Windows.Forms.Label
    Private WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents cmdDrawRect As C1.Win.C1Command.C1Command
    Friend WithEvents cmdDrawEllipse As C1.Win.C1Command.C1Command
    Friend WithEvents cmdDrawText As C1.Win.C1Command.C1Command
    Friend WithEvents cmdDrawArrow As C1.Win.C1Command.C1Command
    Friend WithEvents cmdDrawLine As C1.Win.C1Command.C1Command
    Friend WithEvents cmdUnDo As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink24 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink25 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink26 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink27 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink28 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink32 As C1.Win.C1Command.C1CommandLink
End Class
