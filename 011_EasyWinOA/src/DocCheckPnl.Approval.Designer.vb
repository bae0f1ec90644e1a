<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DocCheckPnl
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DocCheckPnl))
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnOKAndFinish = New System.Windows.Forms.Button
        Me.btnReturn = New System.Windows.Forms.Button
        Me.btnReferToLeader = New System.Windows.Forms.Button
        Me.deDate = New C1.Win.C1Input.C1DateEdit
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnSaveComment = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmbCommonChkCmt = New System.Windows.Forms.ComboBox
        Me.btnAddCommonChkCmt = New System.Windows.Forms.Button
        Me.btnRemoveCommonChkCmt = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtComment = New System.Windows.Forms.TextBox
        Me.GridExamines = New Easy.Win.EasyGrid
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        CType(Me.deDate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(2, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "审批日期："
        '
        'btnOKAndFinish
        '
        Me.btnOKAndFinish.Location = New System.Drawing.Point(250, 1)
        Me.btnOKAndFinish.Name = "btnOKAndFinish"
        Me.btnOKAndFinish.Size = New System.Drawing.Size(109, 23)
        Me.btnOKAndFinish.TabIndex = 1
        Me.btnOKAndFinish.Text = "通过并返回(&Y)"
        Me.btnOKAndFinish.UseVisualStyleBackColor = True
        '
        'btnReturn
        '
        Me.btnReturn.Location = New System.Drawing.Point(365, 1)
        Me.btnReturn.Name = "btnReturn"
        Me.btnReturn.Size = New System.Drawing.Size(109, 23)
        Me.btnReturn.TabIndex = 2
        Me.btnReturn.Text = "要求修改重审(&N)"
        Me.btnReturn.UseVisualStyleBackColor = True
        '
        'btnReferToLeader
        '
        Me.btnReferToLeader.Location = New System.Drawing.Point(489, 1)
        Me.btnReferToLeader.Name = "btnReferToLeader"
        Me.btnReferToLeader.Size = New System.Drawing.Size(109, 23)
        Me.btnReferToLeader.TabIndex = 3
        Me.btnReferToLeader.Text = "提交上级审批"
        Me.btnReferToLeader.UseVisualStyleBackColor = True
        '
        'deDate
        '
        Me.deDate.Location = New System.Drawing.Point(73, 3)
        Me.deDate.Name = "deDate"
        Me.deDate.Size = New System.Drawing.Size(155, 21)
        Me.deDate.TabIndex = 4
        Me.deDate.Tag = Nothing
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(2, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 12)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "批注："
        '
        'btnSaveComment
        '
        Me.btnSaveComment.Location = New System.Drawing.Point(73, 35)
        Me.btnSaveComment.Name = "btnSaveComment"
        Me.btnSaveComment.Size = New System.Drawing.Size(68, 23)
        Me.btnSaveComment.TabIndex = 3
        Me.btnSaveComment.Text = "保存"
        Me.btnSaveComment.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(179, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 12)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "常用批注："
        '
        'cmbCommonChkCmt
        '
        Me.cmbCommonChkCmt.FormattingEnabled = True
        Me.cmbCommonChkCmt.Location = New System.Drawing.Point(250, 36)
        Me.cmbCommonChkCmt.Name = "cmbCommonChkCmt"
        Me.cmbCommonChkCmt.Size = New System.Drawing.Size(224, 20)
        Me.cmbCommonChkCmt.TabIndex = 5
        '
        'btnAddCommonChkCmt
        '
        Me.btnAddCommonChkCmt.Location = New System.Drawing.Point(489, 35)
        Me.btnAddCommonChkCmt.Name = "btnAddCommonChkCmt"
        Me.btnAddCommonChkCmt.Size = New System.Drawing.Size(39, 23)
        Me.btnAddCommonChkCmt.TabIndex = 6
        Me.btnAddCommonChkCmt.Text = "添加"
        Me.ToolTip1.SetToolTip(Me.btnAddCommonChkCmt, "添加选中的审批常用词")
        Me.btnAddCommonChkCmt.UseVisualStyleBackColor = True
        '
        'btnRemoveCommonChkCmt
        '
        Me.btnRemoveCommonChkCmt.Location = New System.Drawing.Point(534, 35)
        Me.btnRemoveCommonChkCmt.Name = "btnRemoveCommonChkCmt"
        Me.btnRemoveCommonChkCmt.Size = New System.Drawing.Size(43, 23)
        Me.btnRemoveCommonChkCmt.TabIndex = 6
        Me.btnRemoveCommonChkCmt.Text = "删除"
        Me.ToolTip1.SetToolTip(Me.btnRemoveCommonChkCmt, "删除审批常用词")
        Me.btnRemoveCommonChkCmt.UseVisualStyleBackColor = True
        '
        'txtComment
        '
        Me.txtComment.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtComment.Location = New System.Drawing.Point(0, 64)
        Me.txtComment.Multiline = True
        Me.txtComment.Name = "txtComment"
        Me.txtComment.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtComment.Size = New System.Drawing.Size(754, 64)
        Me.txtComment.TabIndex = 7
        '
        'GridExamines
        '
        Me.GridExamines.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
        Me.GridExamines.ColumnInfo = resources.GetString("GridExamines.ColumnInfo")
        Me.GridExamines.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridExamines.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GridExamines.FootStyleInfo = resources.GetString("GridExamines.FootStyleInfo")
        Me.GridExamines.Location = New System.Drawing.Point(0, 0)
        Me.GridExamines.Name = "GridExamines"
        Me.GridExamines.RowNumberWidth = 32
        Me.GridExamines.ShowRowNumber = True
        Me.GridExamines.Size = New System.Drawing.Size(754, 139)
        Me.GridExamines.SourceString = "Select *,case FCheckResult when 0 then '退回重审' else '通过' end as FCheckResultDesc" & _
            " from t_OA_FileExamines Where FFileID='@' Order By FCheckTime"
        Me.GridExamines.StyleInfo = resources.GetString("GridExamines.StyleInfo")
        Me.GridExamines.TabIndex = 8
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtComment)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnRemoveCommonChkCmt)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnAddCommonChkCmt)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.cmbCommonChkCmt)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label3)
        Me.SplitContainer1.Panel1.Controls.Add(Me.deDate)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnOKAndFinish)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnSaveComment)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnReturn)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnReferToLeader)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.GridExamines)
        Me.SplitContainer1.Size = New System.Drawing.Size(754, 273)
        Me.SplitContainer1.SplitterDistance = 130
        Me.SplitContainer1.TabIndex = 9
        '
        'DocCheckPnl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "DocCheckPnl"
        Me.Size = New System.Drawing.Size(754, 273)
        CType(Me.deDate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
