<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFieldProperty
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFieldProperty))
        Me.LblComment = New System.Windows.Forms.Label
        Me.Combo_Obj = New System.Windows.Forms.ComboBox
        Me.PropGrid = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.btnExpandedAndCollapsedAll = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.C1DropDownControl1 = New C1.Win.C1Input.C1DropDownControl
        Me.C1ContextMenu1 = New C1.Win.C1Command.C1ContextMenu
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink
        Me.cmdClearImage = New C1.Win.C1Command.C1Command
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        CType(Me.PropGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1DropDownControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LblComment
        '
        Me.LblComment.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblComment.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.LblComment.Location = New System.Drawing.Point(0, 327)
        Me.LblComment.Name = "LblComment"
        Me.LblComment.Size = New System.Drawing.Size(304, 56)
        Me.LblComment.TabIndex = 4
        Me.LblComment.Text = "Label1"
        '
        'Combo_Obj
        '
        Me.Combo_Obj.Dock = System.Windows.Forms.DockStyle.Top
        Me.Combo_Obj.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo_Obj.Location = New System.Drawing.Point(0, 0)
        Me.Combo_Obj.Name = "Combo_Obj"
        Me.Combo_Obj.Size = New System.Drawing.Size(304, 20)
        Me.Combo_Obj.TabIndex = 5
        '
        'PropGrid
        '
        Me.PropGrid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.PropGrid.AutoClipboard = True
        Me.PropGrid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.PropGrid.ColumnInfo = resources.GetString("PropGrid.ColumnInfo")
        Me.PropGrid.ExtendLastCol = True
        Me.PropGrid.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.PropGrid.Location = New System.Drawing.Point(0, 48)
        Me.PropGrid.Name = "PropGrid"
        Me.PropGrid.Rows.Count = 1
        Me.PropGrid.Rows.DefaultSize = 18
        Me.PropGrid.Rows.Fixed = 0
        Me.PropGrid.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.PropGrid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.PropGrid.Size = New System.Drawing.Size(304, 275)
        Me.PropGrid.StyleInfo = resources.GetString("PropGrid.StyleInfo")
        Me.PropGrid.TabIndex = 8
        Me.PropGrid.Tree.Column = 1
        Me.PropGrid.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.SimpleLeaf
        '
        'btnExpandedAndCollapsedAll
        '
        Me.btnExpandedAndCollapsedAll.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnExpandedAndCollapsedAll.Image = CType(resources.GetObject("btnExpandedAndCollapsedAll.Image"), System.Drawing.Image)
        Me.btnExpandedAndCollapsedAll.Location = New System.Drawing.Point(0, 22)
        Me.btnExpandedAndCollapsedAll.Name = "btnExpandedAndCollapsedAll"
        Me.btnExpandedAndCollapsedAll.Size = New System.Drawing.Size(26, 24)
        Me.btnExpandedAndCollapsedAll.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.btnExpandedAndCollapsedAll, "全部展开")
        '
        'Splitter1
        '
        Me.Splitter1.Cursor = System.Windows.Forms.Cursors.HSplit
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter1.Location = New System.Drawing.Point(0, 323)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(304, 4)
        Me.Splitter1.TabIndex = 10
        Me.Splitter1.TabStop = False
        '
        'C1DropDownControl1
        '
        Me.C1DropDownControl1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.C1DropDownControl1.Location = New System.Drawing.Point(98, 122)
        Me.C1DropDownControl1.Name = "C1DropDownControl1"
        Me.C1DropDownControl1.Size = New System.Drawing.Size(131, 16)
        Me.C1DropDownControl1.TabIndex = 11
        Me.C1DropDownControl1.Tag = Nothing
        Me.C1DropDownControl1.Visible = False
        Me.C1DropDownControl1.VisibleButtons = C1.Win.C1Input.DropDownControlButtonFlags.DropDown
        '
        'C1ContextMenu1
        '
        Me.C1ContextMenu1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink1})
        Me.C1ContextMenu1.Name = "C1ContextMenu1"
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.cmdClearImage
        '
        'cmdClearImage
        '
        Me.cmdClearImage.Name = "cmdClearImage"
        Me.cmdClearImage.Text = "清除图像(&C)"
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.C1ContextMenu1)
        Me.C1CommandHolder1.Commands.Add(Me.cmdClearImage)
        Me.C1CommandHolder1.Owner = Me
        '
        'frmFieldProperty
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(304, 383)
        Me.Controls.Add(Me.C1DropDownControl1)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.btnExpandedAndCollapsedAll)
        Me.Controls.Add(Me.PropGrid)
        Me.Controls.Add(Me.Combo_Obj)
        Me.Controls.Add(Me.LblComment)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFieldProperty"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "属性"
        CType(Me.PropGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1DropDownControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents PropGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnExpandedAndCollapsedAll As System.Windows.Forms.Button
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents LblComment As System.Windows.Forms.Label
    Friend WithEvents C1DropDownControl1 As C1.Win.C1Input.C1DropDownControl
    Friend WithEvents C1ContextMenu1 As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdClearImage As C1.Win.C1Command.C1Command
    Public WithEvents Combo_Obj As System.Windows.Forms.ComboBox
End Class
