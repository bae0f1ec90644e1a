' The part of frmPageSetting's designer code that declares the controls InitializeComponent
' (frmPageSetting.Layout.Designer.vb) creates and the other parts do not declare, with the
' constructor and Dispose of a designer-made form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPageSetting
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Joined after InitializeComponent: the designer's own Value setting needs no grid row.
        AddHandler numGridLineWidth.ValueChanged, AddressOf numGridLineWidth_ValueChanged
        ' The dialog's copies of the column entries; SaveSet swaps them into ModPrint.ColInfoList.
        tmpColList = New InfoList
    End Sub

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

    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Tab As C1.Win.C1Command.C1DockingTab
    Friend WithEvents tabPage As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents TabOption As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents TabGrid As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents EasyGrid1 As Easy.Win.EasyGrid
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label

    ''' <summary>The print settings the dialog shows and edits: those of the current print job.</summary>
    Private ReadOnly Property PrintInfo() As PrintInfo
        Get
            Return ModPrint.PrintInfo
        End Get
    End Property
End Class
