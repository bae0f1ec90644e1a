' Designer form whose constructor only runs InitializeComponent; hidden from editors.
<System.ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
Partial Public Class FrmStringEditor

	Public Sub New()
		MyBase.New()

		'该调用是 Windows 窗体设计器所必需的。
		InitializeComponent()

	End Sub

End Class
