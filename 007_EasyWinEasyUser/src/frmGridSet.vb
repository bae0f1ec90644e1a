' Partial form class that declares the controls of a grid settings dialog, along with fields for
' the grid, grid ID, project name and permission flags that other code in the assembly fills in.
' It also keeps two localized strings and an unset string for a dynamic row style. The constructor
' runs InitializeComponent. Dispose releases the components container and then the base form.
Partial Friend Class frmGridSet
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses in this class bind to these control fields, and assigning a
    ''' different control to a field moves those bindings to the new control.
    ''' </summary>
    Friend WithEvents TabControl1 As C1.Win.C1Command.C1DockingTab
    Friend WithEvents TabPage1 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents TabPage2 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents btnApp As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnDeleteStyle As System.Windows.Forms.Button
    Friend WithEvents grid As EasyGrid
    Friend WithEvents cmbGridStyleProj As Easy.Win.Input.ComboBox
    Friend WithEvents btnShowAll As System.Windows.Forms.Button
    Friend WithEvents btnSaveAsStyle As System.Windows.Forms.Button
    ''' <summary>
    ''' PreviewGrid has the same EasyGrid type as grid. PreviewGridSubtotal, declared further down,
    ''' is a plain C1FlexGrid instead.
    ''' </summary>
    Friend WithEvents PreviewGrid As EasyGrid
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtFooter1Text As System.Windows.Forms.TextBox
    Friend WithEvents txtFooter2Text As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents btnResetFixedBackColor As System.Windows.Forms.Button
    Friend WithEvents btnResetFixedForeColor As System.Windows.Forms.Button
    Friend WithEvents btnResetFooterBackColor As System.Windows.Forms.Button
    Friend WithEvents btnResetFooterForeColor As System.Windows.Forms.Button
    Friend WithEvents lblAlternateBackColor As System.Windows.Forms.Label
    Friend WithEvents btnResetAlternateBackColor As System.Windows.Forms.Button
    Friend WithEvents lblFixedBackColor As System.Windows.Forms.Label
    Friend WithEvents lblFixedForeColor As System.Windows.Forms.Label
    Friend WithEvents lblFooterBackColor As System.Windows.Forms.Label
    Friend WithEvents lblFooterForeColor As System.Windows.Forms.Label
    Friend WithEvents lblHighLightBackColor As System.Windows.Forms.Label
    Friend WithEvents btnResetHighLightBackColor As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents btnRemoveCol As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents btnResetEmpyAreaBackColor As System.Windows.Forms.Button
    Friend WithEvents lblEmpyAreaBackColor As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents rdoSubtotalPosition As Easy.Win.Input.EasyRadioButton
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents lblGridFont As System.Windows.Forms.Label
    Friend WithEvents btnResetGridFont As System.Windows.Forms.Button
    Friend WithEvents grpSubTotal As System.Windows.Forms.GroupBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents chkHighLightTransparent As System.Windows.Forms.CheckBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents btnResetHighLightForeColor As System.Windows.Forms.Button
    Friend WithEvents lblHighLightForeColor As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents lblAlternateForeColor As System.Windows.Forms.Label
    Friend WithEvents btnResetAlternateForeColor As System.Windows.Forms.Button
    Friend WithEvents chkAutoSizeRows As System.Windows.Forms.CheckBox
    Friend WithEvents btnHideAll As System.Windows.Forms.Button
    Friend WithEvents btnDynStyleMgr As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents rdoExtendCol3 As System.Windows.Forms.RadioButton
    Friend WithEvents rdoExtendCol2 As System.Windows.Forms.RadioButton
    Friend WithEvents rdoExtendCol1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents numRowHeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents grpExtendCol As System.Windows.Forms.GroupBox
    Friend WithEvents rdoExtendCol0 As System.Windows.Forms.RadioButton
    Friend WithEvents cmbExtendCol As Easy.Win.Input.ComboBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents numHeaderRowHeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents PreviewGridSubtotal As C1.Win.C1FlexGrid.C1FlexGrid

    ''' <summary>
    ''' These fields are declared without WithEvents, so no Handles clause can attach to SetGrid.
    ''' Being Friend, they can be assigned by any code in the same assembly.
    ''' </summary>
    Friend SetGrid As EasyGrid
    Friend GridID As String
    Friend ProjName As String
    ''' <summary>
    ''' One statement declares five separate Boolean fields. Each one starts as False until
    ''' something assigns it.
    ''' </summary>
    Friend AllowSetColFooter, AllowSetColCaption, AllowSetColVisible, AllowSetColFormat, AllowSetColumnColor As Boolean
    ''' <summary>
    ''' A bare Dim at class level is Private. These initializers run on every construction, after
    ''' the base constructor and before InitializeComponent, so both texts already exist when the
    ''' controls are set up.
    ''' </summary>
    Dim strPublic As String = ModLanguage.GetLanguageText("User.FrmGridSet.Public", "共享")
    Dim strPrivate As String = ModLanguage.GetLanguageText("User.FrmGridSet.Private", "私有")
    ''' <summary>
    ''' This field has no initializer, so it stays Nothing until code assigns it. Callers should
    ''' allow for that before using string members on it.
    ''' </summary>
    Dim DynamicRowStyleExpress As String

    ''' <summary>
    ''' InitializeComponent must run in the constructor because the WithEvents control fields are
    ''' Nothing until it assigns them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' disposing is True for an explicit Dispose call and False for a finalizer call. Managed
    ''' members like components are touched only in the True case.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components may be Nothing when no designer component needed a container, and the AndAlso
        ' short-circuit avoids calling Dispose on Nothing.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs in both the True and False cases, so the form's own resources are
        ' released even when components was skipped.
        MyBase.Dispose(disposing)
    End Sub
End Class
