<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReportParameter
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents GridField As Easy.Win.EasyGrid
    Friend WithEvents btnFieldDel As System.Windows.Forms.Button
    Friend WithEvents btnFieldInsert As System.Windows.Forms.Button
    Friend WithEvents btnFieldAdd As System.Windows.Forms.Button
    Friend WithEvents CmbSrcTable As Easy.Win.Input.EasyComboBox
    Friend WithEvents C1MainMenu1 As C1.Win.C1Command.C1MainMenu
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdDesignMenu As C1.Win.C1Command.C1CommandMenu
    Friend WithEvents C1CommandLink2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdEditName As C1.Win.C1Command.C1Command
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents C1CommandLink3 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtParaDescFormat As System.Windows.Forms.TextBox
    Friend WithEvents cmdSave As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandDock1 As C1.Win.C1Command.C1CommandDock
    Friend WithEvents C1ToolBar1 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents C1CommandLink4 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink5 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdClose As C1.Win.C1Command.C1Command
    Friend WithEvents cmdCopyID As C1.Win.C1Command.C1Command
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReportParameter))
        Me.GridField = New Easy.Win.EasyGrid
        Me.btnFieldDel = New System.Windows.Forms.Button
        Me.btnFieldInsert = New System.Windows.Forms.Button
        Me.btnFieldAdd = New System.Windows.Forms.Button
        Me.CmbSrcTable = New Easy.Win.Input.EasyComboBox
        Me.C1MainMenu1 = New C1.Win.C1Command.C1MainMenu
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.cmdDesignMenu = New C1.Win.C1Command.C1CommandMenu
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink
        Me.cmdEditName = New C1.Win.C1Command.C1Command
        Me.C1CommandLink3 = New C1.Win.C1Command.C1CommandLink
        Me.cmdCopyID = New C1.Win.C1Command.C1Command
        Me.cmdSave = New C1.Win.C1Command.C1Command
        Me.cmdClose = New C1.Win.C1Command.C1Command
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.txtParaDescFormat = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.C1CommandDock1 = New C1.Win.C1Command.C1CommandDock
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar
        Me.C1CommandLink4 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink5 = New C1.Win.C1Command.C1CommandLink
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1CommandDock1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GridField
        '
        Me.GridField.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.Rows
        Me.GridField.AllowEditing = True
        Me.GridField.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GridField.ColumnInfo = resources.GetString("GridField.ColumnInfo")
        Me.GridField.DataOrderColumn = "FIndex"
        Me.GridField.FocusAutoEdit = True
        Me.GridField.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GridField.FootStyleInfo = resources.GetString("GridField.FootStyleInfo")
        Me.GridField.Location = New System.Drawing.Point(0, 0)
        Me.GridField.Name = "GridField"
        Me.GridField.RowNumberCaption = "序号|"
        Me.GridField.RowNumberWidth = 32
        Me.GridField.ShowRowNumber = True
        Me.GridField.Size = New System.Drawing.Size(891, 491)
        Me.GridField.SourceString = "SELECT * FROM t_r_sql_para_field Where FQueryType=@ And FQueryID='@' Order by FIn" & _
            "dex"
        Me.GridField.StyleInfo = resources.GetString("GridField.StyleInfo")
        Me.GridField.TabIndex = 11
        Me.GridField.UpdateTableName = "t_r_sql_para_field"
        '
        'btnFieldDel
        '
        Me.btnFieldDel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFieldDel.Location = New System.Drawing.Point(897, 76)
        Me.btnFieldDel.Name = "btnFieldDel"
        Me.btnFieldDel.Size = New System.Drawing.Size(63, 23)
        Me.btnFieldDel.TabIndex = 16
        Me.btnFieldDel.Text = "删除参数"
        '
        'btnFieldInsert
        '
        Me.btnFieldInsert.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFieldInsert.Location = New System.Drawing.Point(897, 42)
        Me.btnFieldInsert.Name = "btnFieldInsert"
        Me.btnFieldInsert.Size = New System.Drawing.Size(63, 23)
        Me.btnFieldInsert.TabIndex = 15
        Me.btnFieldInsert.Text = "插入参数"
        '
        'btnFieldAdd
        '
        Me.btnFieldAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFieldAdd.Location = New System.Drawing.Point(897, 6)
        Me.btnFieldAdd.Name = "btnFieldAdd"
        Me.btnFieldAdd.Size = New System.Drawing.Size(63, 23)
        Me.btnFieldAdd.TabIndex = 14
        Me.btnFieldAdd.Text = "添加参数"
        '
        'CmbSrcTable
        '
        Me.CmbSrcTable.ColumnInfo = resources.GetString("CmbSrcTable.ColumnInfo")
        Me.CmbSrcTable.DataType = Easy.Win.Input.EasyComboBox.FieldTypeEnum.String
        Me.CmbSrcTable.DB_AutoPostBack = False
        Me.CmbSrcTable.LabelBackColor = System.Drawing.Color.Empty
        Me.CmbSrcTable.LabelFont = Nothing
        Me.CmbSrcTable.LabelForeColor = System.Drawing.Color.Empty
        Me.CmbSrcTable.LabelText = Nothing
        Me.CmbSrcTable.Location = New System.Drawing.Point(440, 64)
        Me.CmbSrcTable.Name = "CmbSrcTable"
        Me.CmbSrcTable.OpenDropDownStyle = Easy.Win.Input.EasyComboBox.OpenDropDownStyleEnum.Default
        Me.CmbSrcTable.OriginalValue = Nothing
        Me.CmbSrcTable.Size = New System.Drawing.Size(132, 21)
        Me.CmbSrcTable.SourceString = resources.GetString("CmbSrcTable.SourceString")
        Me.CmbSrcTable.TabIndex = 17
        Me.CmbSrcTable.TextField = "FSQLTableName"
        Me.CmbSrcTable.Validation = False
        Me.CmbSrcTable.ValueField = "FSQLTableName"
        '
        'C1MainMenu1
        '
        Me.C1MainMenu1.AccessibleName = "Menu Bar"
        Me.C1MainMenu1.CommandHolder = Me.C1CommandHolder1
        Me.C1MainMenu1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink1})
        Me.C1MainMenu1.Dock = System.Windows.Forms.DockStyle.Top
        Me.C1MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.C1MainMenu1.Name = "C1MainMenu1"
        Me.C1MainMenu1.Size = New System.Drawing.Size(967, 19)
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.cmdDesignMenu)
        Me.C1CommandHolder1.Commands.Add(Me.cmdEditName)
        Me.C1CommandHolder1.Commands.Add(Me.cmdCopyID)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSave)
        Me.C1CommandHolder1.Commands.Add(Me.cmdClose)
        Me.C1CommandHolder1.Owner = Me
        '
        'cmdDesignMenu
        '
        Me.cmdDesignMenu.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink2, Me.C1CommandLink3})
        Me.cmdDesignMenu.HideNonRecentLinks = False
        Me.cmdDesignMenu.Name = "cmdDesignMenu"
        Me.cmdDesignMenu.Text = "设计(&D)"
        '
        'C1CommandLink2
        '
        Me.C1CommandLink2.Command = Me.cmdEditName
        '
        'cmdEditName
        '
        Me.cmdEditName.Name = "cmdEditName"
        Me.cmdEditName.Text = "修改查询描述(&M)..."
        '
        'C1CommandLink3
        '
        Me.C1CommandLink3.Command = Me.cmdCopyID
        Me.C1CommandLink3.Delimiter = True
        Me.C1CommandLink3.SortOrder = 1
        '
        'cmdCopyID
        '
        Me.cmdCopyID.Name = "cmdCopyID"
        Me.cmdCopyID.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftC
        Me.cmdCopyID.Text = "复制查询参数表代码(&C)"
        '
        'cmdSave
        '
        Me.cmdSave.Enabled = False
        Me.cmdSave.Icon = CType(resources.GetObject("cmdSave.Icon"), System.Drawing.Icon)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Text = "保存"
        Me.cmdSave.Visible = False
        '
        'cmdClose
        '
        Me.cmdClose.Icon = CType(resources.GetObject("cmdClose.Icon"), System.Drawing.Icon)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Text = "关闭"
        Me.cmdClose.Visible = False
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.cmdDesignMenu
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.GridField)
        Me.Panel1.Controls.Add(Me.txtParaDescFormat)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.btnFieldDel)
        Me.Panel1.Controls.Add(Me.btnFieldInsert)
        Me.Panel1.Controls.Add(Me.btnFieldAdd)
        Me.Panel1.Controls.Add(Me.CmbSrcTable)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 51)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(967, 522)
        Me.Panel1.TabIndex = 19
        '
        'txtParaDescFormat
        '
        Me.txtParaDescFormat.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtParaDescFormat.Location = New System.Drawing.Point(242, 497)
        Me.txtParaDescFormat.Name = "txtParaDescFormat"
        Me.txtParaDescFormat.Size = New System.Drawing.Size(649, 21)
        Me.txtParaDescFormat.TabIndex = 21
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 501)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(233, 12)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "参数筛选条件描述格式(包含筛选参数名)："
        '
        'C1CommandDock1
        '
        Me.C1CommandDock1.Controls.Add(Me.C1ToolBar1)
        Me.C1CommandDock1.Id = 2
        Me.C1CommandDock1.Location = New System.Drawing.Point(0, 19)
        Me.C1CommandDock1.Name = "C1CommandDock1"
        Me.C1CommandDock1.Size = New System.Drawing.Size(967, 32)
        Me.C1CommandDock1.Visible = False
        '
        'C1ToolBar1
        '
        Me.C1ToolBar1.ButtonLookHorz = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink4, Me.C1CommandLink5})
        Me.C1ToolBar1.Location = New System.Drawing.Point(13, 0)
        Me.C1ToolBar1.Name = "C1ToolBar1"
        Me.C1ToolBar1.Size = New System.Drawing.Size(123, 24)
        Me.C1ToolBar1.Text = "C1ToolBar1"
        '
        'C1CommandLink4
        '
        Me.C1CommandLink4.Command = Me.cmdSave
        '
        'C1CommandLink5
        '
        Me.C1CommandLink5.Command = Me.cmdClose
        Me.C1CommandLink5.SortOrder = 1
        '
        'frmReportParameter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(967, 573)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.C1CommandDock1)
        Me.Controls.Add(Me.C1MainMenu1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmReportParameter"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "查询参数"
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1CommandDock1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
