Partial Class frmPageSetting
    Inherits System.Windows.Forms.Form

    Friend WithEvents ckSingleRow As System.Windows.Forms.CheckBox
    Friend WithEvents txtGrdBodyLines As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtGrdBodyRowHeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtSeperate As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ckSeperateLine As System.Windows.Forms.CheckBox
    Friend WithEvents txtFontDemo As System.Windows.Forms.TextBox
    Friend WithEvents lblHeaderFont As System.Windows.Forms.Label
    Friend WithEvents lblBodyFont As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents ckRedirect As System.Windows.Forms.CheckBox
    Friend WithEvents txtHeaderSpace As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtBodySpace As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label13 As System.Windows.Forms.Label
End Class
