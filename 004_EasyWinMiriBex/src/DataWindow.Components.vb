Option Strict On

Imports System.Drawing.Drawing2D
Imports Easy.Win.Input

Imports C1.Win.C1Command

Imports Easy
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyGrid
Imports AForge
Imports AForge.Video
Imports AForge.Video.DirectShow
Imports C1.Win.C1FlexGrid
Imports Easy.Win.DB
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyBase

Partial Public Class DataWindow
    Inherits System.Windows.Forms.UserControl

#Region " 组件设计器生成的代码 "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DataWindow))
        Me.Page = New Easy.Win.Input.Panel
        Me.C1ContextMenuImage = New C1.Win.C1Command.C1ContextMenu
        Me.C1CommandLink9 = New C1.Win.C1Command.C1CommandLink
        Me.cmdImageSizeMode_Normal = New C1.Win.C1Command.C1Command
        Me.C1CommandLink10 = New C1.Win.C1Command.C1CommandLink
        Me.cmdImageSizeMode_Center = New C1.Win.C1Command.C1Command
        Me.C1CommandLink11 = New C1.Win.C1Command.C1CommandLink
        Me.cmdImageSizeMode_Stretch = New C1.Win.C1Command.C1Command
        Me.C1CommandLink12 = New C1.Win.C1Command.C1CommandLink
        Me.cmdImageSizeMode_Zoom = New C1.Win.C1Command.C1Command
        Me.C1CommandLink13 = New C1.Win.C1Command.C1CommandLink
        Me.cmdImageSizeMode_AutoSize = New C1.Win.C1Command.C1Command
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.cmdImageGetFile = New C1.Win.C1Command.C1Command
        Me.cmdImageClear = New C1.Win.C1Command.C1Command
        Me.cmdImageSizeMode = New C1.Win.C1Command.C1Command
        Me.cmdImageMgr = New C1.Win.C1Command.C1Command
        Me.cmdImageGetFile2 = New C1.Win.C1Command.C1Command
        Me.cmdImageClear2 = New C1.Win.C1Command.C1Command
        Me.cmdImageMgr2 = New C1.Win.C1Command.C1Command
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.C1ToolBarImage = New C1.Win.C1Command.C1ToolBar
        Me.C1CommandLink5 = New C1.Win.C1Command.C1CommandLink
        Me.clImageClear = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink8 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink7 = New C1.Win.C1Command.C1CommandLink
        Me.clGetImageMenu = New C1.Win.C1Command.C1CommandLink
        Me.cmdGetImageMenu = New C1.Win.C1Command.C1CommandMenu
        Me.clGetImageFile = New C1.Win.C1Command.C1CommandLink
        Me.clPaste = New C1.Win.C1Command.C1CommandLink
        Me.cmdPaste = New C1.Win.C1Command.C1Command
        Me.clCamera = New C1.Win.C1Command.C1CommandLink
        Me.cmdCamera = New C1.Win.C1Command.C1Command
        Me.cmdGetImageMenu2 = New C1.Win.C1Command.C1CommandMenu
        Me.clGetImageFile2 = New C1.Win.C1Command.C1CommandLink
        Me.clPaste2 = New C1.Win.C1Command.C1CommandLink
        Me.cmdPaste2 = New C1.Win.C1Command.C1Command
        Me.clCamera2 = New C1.Win.C1Command.C1CommandLink
        Me.cmdCamera2 = New C1.Win.C1Command.C1Command
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Page
        '
        Me.Page.BackColor = System.Drawing.SystemColors.Window
        Me.Page.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Page.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Page.Location = New System.Drawing.Point(0, 0)
        Me.Page.Name = "Page"
        Me.Page.Size = New System.Drawing.Size(456, 330)
        Me.Page.TabIndex = 4
        '
        'C1ContextMenuImage
        '
        Me.C1ContextMenuImage.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink9, Me.C1CommandLink10, Me.C1CommandLink12, Me.C1CommandLink11, Me.C1CommandLink13})
        Me.C1ContextMenuImage.Name = "C1ContextMenuImage"
        '
        'C1CommandLink9
        '
        Me.C1CommandLink9.Command = Me.cmdImageSizeMode_Normal
        '
        'cmdImageSizeMode_Normal
        '
        Me.cmdImageSizeMode_Normal.Name = "cmdImageSizeMode_Normal"
        Me.cmdImageSizeMode_Normal.Text = "普通"
        '
        'C1CommandLink10
        '
        Me.C1CommandLink10.Command = Me.cmdImageSizeMode_Center
        '
        'cmdImageSizeMode_Center
        '
        Me.cmdImageSizeMode_Center.Name = "cmdImageSizeMode_Center"
        Me.cmdImageSizeMode_Center.Text = "居中"
        '
        'C1CommandLink11
        '
        Me.C1CommandLink11.Command = Me.cmdImageSizeMode_Stretch
        '
        'cmdImageSizeMode_Stretch
        '
        Me.cmdImageSizeMode_Stretch.Name = "cmdImageSizeMode_Stretch"
        Me.cmdImageSizeMode_Stretch.Text = "填充"
        '
        'C1CommandLink12
        '
        Me.C1CommandLink12.Command = Me.cmdImageSizeMode_Zoom
        '
        'cmdImageSizeMode_Zoom
        '
        Me.cmdImageSizeMode_Zoom.Name = "cmdImageSizeMode_Zoom"
        Me.cmdImageSizeMode_Zoom.Text = "缩放"
        '
        'C1CommandLink13
        '
        Me.C1CommandLink13.Command = Me.cmdImageSizeMode_AutoSize
        '
        'cmdImageSizeMode_AutoSize
        '
        Me.cmdImageSizeMode_AutoSize.Name = "cmdImageSizeMode_AutoSize"
        Me.cmdImageSizeMode_AutoSize.Text = "自动"
        '
        'cmdGetImageMenu
        '
        Me.cmdGetImageMenu.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.clGetImageFile, Me.clPaste, Me.clCamera})
        Me.cmdGetImageMenu.HideNonRecentLinks = False
        Me.cmdGetImageMenu.ImageIndex = 0
        Me.cmdGetImageMenu.Name = "cmdGetImageMenu"
        Me.cmdGetImageMenu.ShowToolTips = True
        Me.cmdGetImageMenu.Text = "更改图像..."
        '
        'cmdGetImageMenu2
        '
        Me.cmdGetImageMenu2.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.clGetImageFile2, Me.clPaste2, Me.clCamera2})
        Me.cmdGetImageMenu2.HideNonRecentLinks = False
        Me.cmdGetImageMenu2.ImageIndex = 0
        Me.cmdGetImageMenu2.Name = "cmdGetImageMenu2"
        Me.cmdGetImageMenu2.ShowToolTips = True
        Me.cmdGetImageMenu2.Text = "更改图像..."
        '
        'clGetImageMenu
        '
        Me.clGetImageMenu.Command = Me.cmdGetImageMenu
        '
        'clGetImageFile
        '
        Me.clGetImageFile.Command = Me.cmdImageGetFile
        '
        'clPaste
        '
        Me.clPaste.Command = Me.cmdPaste
        Me.clPaste.SortOrder = 1
        '
        'cmdPaste
        '
        Me.cmdPaste.ImageIndex = 3
        Me.cmdPaste.Name = "cmdPaste"
        Me.cmdPaste.Text = "粘贴"
        '
        'clCamera
        '
        Me.clCamera.Command = Me.cmdCamera
        Me.clCamera.SortOrder = 2
        '
        'cmdCamera
        '
        Me.cmdCamera.ImageIndex = 4
        Me.cmdCamera.Name = "cmdCamera"
        Me.cmdCamera.Text = "拍照"
        '
        'clGetImageFile2
        '
        Me.clGetImageFile2.Command = Me.cmdImageGetFile2
        '
        'clPaste2
        '
        Me.clPaste2.Command = Me.cmdPaste2
        Me.clPaste2.SortOrder = 1
        '
        'cmdPaste2
        '
        Me.cmdPaste2.ImageIndex = 3
        Me.cmdPaste2.Name = "cmdPaste2"
        Me.cmdPaste2.Text = "粘贴"
        '
        'clCamera2
        '
        Me.clCamera2.Command = Me.cmdCamera2
        Me.clCamera2.SortOrder = 2
        '
        'cmdCamera2
        '
        Me.cmdCamera2.ImageIndex = 4
        Me.cmdCamera2.Name = "cmdCamera2"
        Me.cmdCamera2.Text = "拍照"
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.C1ContextMenuImage)
        Me.C1CommandHolder1.Commands.Add(Me.cmdImageSizeMode_Normal)
        Me.C1CommandHolder1.Commands.Add(Me.cmdImageSizeMode_Center)
        Me.C1CommandHolder1.Commands.Add(Me.cmdImageSizeMode_Zoom)
        Me.C1CommandHolder1.Commands.Add(Me.cmdImageSizeMode_Stretch)
        Me.C1CommandHolder1.Commands.Add(Me.cmdImageSizeMode_AutoSize)
        Me.C1CommandHolder1.Commands.Add(Me.cmdImageGetFile)
        Me.C1CommandHolder1.Commands.Add(Me.cmdImageClear)
        Me.C1CommandHolder1.Commands.Add(Me.cmdImageSizeMode)
        Me.C1CommandHolder1.Commands.Add(Me.cmdImageMgr)
        Me.C1CommandHolder1.Commands.Add(Me.cmdImageGetFile2)
        Me.C1CommandHolder1.Commands.Add(Me.cmdImageClear2)
        Me.C1CommandHolder1.Commands.Add(Me.cmdImageMgr2)
        Me.C1CommandHolder1.Commands.Add(Me.cmdGetImageMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPaste)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCamera)
        Me.C1CommandHolder1.Commands.Add(Me.cmdGetImageMenu2)
        Me.C1CommandHolder1.Commands.Add(Me.cmdPaste2)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCamera2)
        Me.C1CommandHolder1.ImageList = Me.ImageList1
        Me.C1CommandHolder1.Owner = Me
        '
        'cmdImageGetFile
        '
        Me.cmdImageGetFile.ImageIndex = 0
        Me.cmdImageGetFile.Name = "cmdImageGetFile"
        Me.cmdImageGetFile.Text = "更改图像..."
        '
        'cmdImageClear
        '
        Me.cmdImageClear.ImageIndex = 1
        Me.cmdImageClear.Name = "cmdImageClear"
        Me.cmdImageClear.Text = "清除图像"
        '
        'cmdImageSizeMode
        '
        Me.cmdImageSizeMode.DropDown = True
        Me.cmdImageSizeMode.Name = "cmdImageSizeMode"
        Me.cmdImageSizeMode.Text = "显示模式"
        '
        'cmdImageMgr
        '
        Me.cmdImageMgr.ImageIndex = 2
        Me.cmdImageMgr.Name = "cmdImageMgr"
        Me.cmdImageMgr.Text = "图像管理器"
        '
        'cmdImageGetFile2
        '
        Me.cmdImageGetFile2.ImageIndex = 0
        Me.cmdImageGetFile2.Name = "cmdImageGetFile2"
        Me.cmdImageGetFile2.Text = "更改图像..."
        '
        'cmdImageClear2
        '
        Me.cmdImageClear2.ImageIndex = 1
        Me.cmdImageClear2.Name = "cmdImageClear2"
        Me.cmdImageClear2.Text = "清除图像"
        '
        'cmdImageMgr2
        '
        Me.cmdImageMgr2.ImageIndex = 2
        Me.cmdImageMgr2.Name = "cmdImageMgr2"
        Me.cmdImageMgr2.Text = "图像管理器"
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'C1ToolBarImage
        '
        Me.C1ToolBarImage.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBarImage.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.clGetImageMenu, Me.clImageClear, Me.C1CommandLink8, Me.C1CommandLink7})
        Me.C1ToolBarImage.Location = New System.Drawing.Point(170, 144)
        Me.C1ToolBarImage.Movable = False
        Me.C1ToolBarImage.Name = "C1ToolBarImage"
        Me.C1ToolBarImage.Size = New System.Drawing.Size(143, 24)
        Me.C1ToolBarImage.AutoSize = True
        Me.C1ToolBarImage.Text = "C1ToolBar2"
        Me.C1ToolBarImage.Visible = False
        '
        'C1CommandLink5
        '
        Me.C1CommandLink5.Command = Me.cmdImageGetFile
        '
        'clImageClear
        '
        Me.clImageClear.Command = Me.cmdImageClear
        '
        'C1CommandLink8
        '
        Me.C1CommandLink8.ButtonLook = C1.Win.C1Command.ButtonLookFlags.Text
        Me.C1CommandLink8.Command = Me.cmdImageSizeMode
        '
        'C1CommandLink7
        '
        Me.C1CommandLink7.Command = Me.cmdImageMgr
        '
        'DataWindow
        '
        Me.Controls.Add(Me.C1ToolBarImage)
        Me.Controls.Add(Me.Page)
        Me.Name = "DataWindow"
        Me.Size = New System.Drawing.Size(456, 330)
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region
    ''' <summary>
    ''' Read-only here; the flag lives in ModMain and is the same for every DataWindow in the
    ''' process.
    ''' </summary>
    Public Shared ReadOnly Property BatchProcessing() As Boolean
        Get
            ' Nothing is cached here: each read goes straight to ModMain, so a change there is
            ' seen at once.
            Return ModMain.BatchProcessing
        End Get
    End Property

    ''' <summary>
    ''' Shared and stored in ModMain, so a value set through one DataWindow is seen by every other
    ''' instance and by ModMain itself.
    ''' </summary>
    Public Shared Property ExecuteSucceed() As Boolean
        Get
            Return ModMain.ExecuteSucceed
        End Get
        Set(ByVal Value As Boolean)
            ' No check or event goes with the write, so the new value simply replaces whatever any
            ' other instance stored.
            ModMain.ExecuteSucceed = Value
        End Set
    End Property

    ''' <summary>
    ''' Each event is typed by its own named delegate rather than EventHandler, so a handler must be
    ''' compatible with that delegate's signature.
    ''' </summary>
    Public Event BeforeAddNew As BeforeAddNewEventHandler
    Public Event BeginAddNew As BeginAddNewEventHandler
    Public Event BeforeEdit As BeforeEditEventHandler
    Public Event BeginEdit As BeginEditEventHandler

    ''' <summary>
    ''' RaiseEvent on an event with no subscribers does nothing, so none of these needs a null check
    ''' before raising.
    ''' </summary>
    Public Event RecordChanged As RecordChangedEventHandler

    ''' <summary>
    ''' As VB events, these can be raised only by RaiseEvent inside DataWindow; outside code can
    ''' only subscribe through AddHandler or WithEvents.
    ''' </summary>
    Public Event BeforeSave As BeforeSaveEventHandler
    Public Event AfterSave As AfterSaveEventHandler

    Public Event BeforeDelete As BeforeDeleteEventHandler
    Public Event AfterDelete As AfterDeleteEventHandler

    Public Event BaseItemBeforeValueChanged As BaseItemBeforeValueChangedEventHandler
    Public Event BaseItemValueChanged As BaseItemValueChangedEventHandler
    Public Event BaseItemTextChanged As BaseItemTextChangedEventHandler

    Public Event BaseItemValidating As BaseItemValidatingEventHandler

    Public Event BaseItemDoubleClick As BaseItemDoubleClickEventHandler


End Class
