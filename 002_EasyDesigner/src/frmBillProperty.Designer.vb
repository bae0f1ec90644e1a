<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBillProperty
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.LblComment = New System.Windows.Forms.Label
        Me.Combo_Obj = New System.Windows.Forms.ComboBox
        Me.PropGrid = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.btnExpandedAndCollapsedAll = New System.Windows.Forms.Button
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.C1DropDownControl1 = New C1.Win.C1Input.C1DropDownControl
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.C1ContextMenu1 = New C1.Win.C1Command.C1ContextMenu
        Me.cmdClearImage = New C1.Win.C1Command.C1Command
        CType(Me.PropGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1DropDownControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LblComment
        '
        Me.LblComment.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblComment.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.LblComment.Name = "LblComment"
        Me.LblComment.Size = New System.Drawing.Size(300, 56)
        '
        'Combo_Obj
        '
        Me.Combo_Obj.Dock = System.Windows.Forms.DockStyle.Top
        Me.Combo_Obj.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo_Obj.Name = "Combo_Obj"
        Me.Combo_Obj.TabIndex = 0
        '
        'btnExpandedAndCollapsedAll
        '
        Me.btnExpandedAndCollapsedAll.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnExpandedAndCollapsedAll.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnExpandedAndCollapsedAll.Name = "btnExpandedAndCollapsedAll"
        Me.btnExpandedAndCollapsedAll.Size = New System.Drawing.Size(300, 22)
        Me.btnExpandedAndCollapsedAll.Text = "全部折叠/展开"
        '
        'PropGrid
        '
        Me.PropGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropGrid.ExtendLastCol = True
        Me.PropGrid.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.PropGrid.Name = "PropGrid"
        Me.PropGrid.Rows.Count = 0
        Me.PropGrid.Rows.Fixed = 0
        Me.PropGrid.Cols.Count = 6
        Me.PropGrid.Cols.Fixed = 0
        Me.PropGrid.Rows.DefaultSize = 18
        Me.PropGrid.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.PropGrid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.PropGrid.Tree.Column = 1
        Me.PropGrid.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.SimpleLeaf
        Me.PropGrid.TabIndex = 1
        SetPropGridColumns(Me.PropGrid)
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(300, 4)
        Me.Splitter1.TabStop = False
        '
        'C1DropDownControl1
        '
        Me.C1DropDownControl1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.C1DropDownControl1.DropDownForm = New BillDropDownFormAnchor
        Me.C1DropDownControl1.Name = "C1DropDownControl1"
        Me.C1DropDownControl1.Visible = False
        Me.C1DropDownControl1.VisibleButtons = C1.Win.C1Input.DropDownControlButtonFlags.DropDown
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.C1ContextMenu1)
        Me.C1CommandHolder1.Commands.Add(Me.cmdClearImage)
        Me.C1CommandHolder1.Owner = Me
        '
        'C1ContextMenu1
        '
        Me.C1ContextMenu1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {New C1.Win.C1Command.C1CommandLink(Me.cmdClearImage)})
        Me.C1ContextMenu1.Name = "C1ContextMenu1"
        '
        'cmdClearImage
        '
        Me.cmdClearImage.Name = "cmdClearImage"
        Me.cmdClearImage.Text = "清除图像(&C)"
        '
        'frmBillProperty
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(300, 520)
        Me.Controls.Add(Me.C1DropDownControl1)
        Me.Controls.Add(Me.PropGrid)
        Me.Controls.Add(Me.btnExpandedAndCollapsedAll)
        Me.Controls.Add(Me.Combo_Obj)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.LblComment)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBillProperty"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Location = New System.Drawing.Point(Screen.PrimaryScreen.WorkingArea.Right - 310, 120)
        Me.Text = "属性"
        CType(Me.PropGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1DropDownControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' The columns of a property grid: group (hidden, for the outline), caption, property name
    ''' (hidden), value, PropEnum and description (hidden).
    ''' </summary>
    Friend Shared Sub SetPropGridColumns(ByVal Grid As C1.Win.C1FlexGrid.C1FlexGrid)
        Dim Names() As String = {"PropGroup", "PropText", "PropName", "PropValue", "PropEnum", "PropDesc"}
        For i As Integer = 0 To Names.Length - 1
            Grid.Cols(i).Name = Names(i)
        Next
        Grid.Cols(0).Visible = False
        Grid.Cols(1).Width = 110
        Grid.Cols(1).AllowEditing = False
        Grid.Cols(2).Visible = False
        Grid.Cols(3).Width = 160
        Grid.Cols(4).Visible = False
        Grid.Cols(5).Visible = False
    End Sub

    Friend WithEvents btnExpandedAndCollapsedAll As System.Windows.Forms.Button
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents cmdClearImage As C1.Win.C1Command.C1Command
End Class
