''' <summary>
''' Property window of a custom grid report's current cell (FrmReportStyle3.GridCell): its text,
''' expression, source query and style, one per line of PropGrid. An edited value goes straight
''' into the cell row (PropGrid_AfterEdit); the expression builder writes through the same path.
''' The open window is ModReportDesign.PropForm.
''' </summary>
Public Class frmReportStyle3_Property
    Inherits System.Windows.Forms.Form

    Friend ReportForm As FrmReportStyle3
    Public WithEvents PropGrid As C1.Win.C1FlexGrid.C1FlexGrid

    ''' <summary>The cell fields shown, with their captions.</summary>
    Private Shared ReadOnly Props(,) As String = {{"FText", "文字"}, {"FExpress", "表达式"}, {"FSourceString", "来源语句"}, {"FStyle", "风格"}}

    Public Sub New()
        Me.PropGrid = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.PropGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropGrid.Cols.Count = 3
        Me.PropGrid.Cols.Fixed = 0
        Me.PropGrid.Rows.Count = 1
        Me.PropGrid.Rows.Fixed = 1
        Me.PropGrid.Cols(0).Name = "PropKey"
        Me.PropGrid.Cols(0).Visible = False
        Me.PropGrid.Cols(1).Name = "PropName"
        Me.PropGrid.Cols(1).Caption = "属性"
        Me.PropGrid.Cols(1).AllowEditing = False
        Me.PropGrid.Cols(1).Width = 90
        Me.PropGrid.Cols(2).Name = "PropValue"
        Me.PropGrid.Cols(2).Caption = "值"
        Me.PropGrid.Cols(2).Width = 200
        Me.Controls.Add(Me.PropGrid)
        Me.ClientSize = New System.Drawing.Size(320, 200)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.ShowInTaskbar = False
        Me.Text = "单元格属性"
    End Sub

    ''' <summary>Shows the properties of the report's current cell row.</summary>
    Friend Sub ShowCell()
        Me.PropGrid.Rows.Count = 1
        If ReportForm Is Nothing OrElse ReportForm.GridCell.Rows.Count = 0 Then Exit Sub
        For i As Integer = 0 To Props.GetUpperBound(0)
            Dim Row As Integer = Me.PropGrid.Rows.Count
            Me.PropGrid.Rows.Count = Row + 1
            Me.PropGrid(Row, "PropKey") = Props(i, 0)
            Me.PropGrid(Row, "PropName") = Props(i, 1)
            Me.PropGrid(Row, "PropValue") = ModReportData.CellText(ReportForm.GridCell.Item(, Props(i, 0)))
        Next
    End Sub

    Private Sub frmReportStyle3_Property_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ModReportDesign.PropForm = Me
        ShowCell()
    End Sub

    Private Sub frmReportStyle3_Property_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If ModReportDesign.PropForm Is Me Then ModReportDesign.PropForm = Nothing
    End Sub

    ''' <summary>Writes an edited value into the cell row of the report.</summary>
    Public Sub PropGrid_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles PropGrid.AfterEdit
        If ReportForm Is Nothing OrElse ReportForm.GridCell.Rows.Count = 0 OrElse e.Row < Me.PropGrid.Rows.Fixed Then Exit Sub
        Dim Field As String = CStr(Me.PropGrid(e.Row, "PropKey"))
        Dim Value As Object = Me.PropGrid(e.Row, "PropValue")
        ReportForm.GridCell.Item(, Field) = Value
        ReportForm.Edited = True
    End Sub

End Class
