Partial Public Class EasyComboBoxDropDownForm
	Inherits C1.Win.C1Input.DropDownForm

	'Required by the Windows Form Designer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.

	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

#Region " Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EasyComboBoxDropDownForm))
		Me.FlexGrid1 = New C1.Win.C1FlexGrid.C1FlexGrid
		CType(Me.FlexGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'FlexGrid1
		'
		Me.FlexGrid1.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
		Me.FlexGrid1.ColumnInfo = "1,0,0,0,0,75,Columns:0{Width:35;}" & Global.Microsoft.VisualBasic.ChrW(9)
		Me.FlexGrid1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.FlexGrid1.ExtendLastCol = True
		Me.FlexGrid1.Location = New System.Drawing.Point(0, 0)
		Me.FlexGrid1.Name = "FlexGrid1"
		Me.FlexGrid1.Rows.Count = 1
		Me.FlexGrid1.Rows.DefaultSize = 18
		Me.FlexGrid1.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
		Me.FlexGrid1.Size = New System.Drawing.Size(192, 96)
		Me.FlexGrid1.StyleInfo = resources.GetString("FlexGrid1.StyleInfo")
		Me.FlexGrid1.TabIndex = 0
		'
		'EasyComboBoxDropDownForm
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(192, 96)
		Me.Controls.Add(Me.FlexGrid1)
		Me.Name = "EasyComboBoxDropDownForm"
		Me.Options = CType(6, C1.Win.C1Input.DropDownFormOptionsFlags)
		CType(Me.FlexGrid1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
#End Region

End Class
