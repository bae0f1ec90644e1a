''' <summary>
''' Detailed lookup settings (F2) of the current row of a field or parameter grid: the source
''' table, the stored, shown and filtered fields, the query that lists the values and its columns.
''' OK writes them back into the row of pGrid.
''' </summary>
Public Class frmReportQueryFieldSrcEdit
    Inherits System.Windows.Forms.Form

    ''' <summary>The field or parameter grid; its current row is edited.</summary>
    Friend pGrid As Easy.Win.EasyGrid

    Friend WithEvents txtSrcTable As System.Windows.Forms.TextBox
    Friend WithEvents txtSrcField As System.Windows.Forms.TextBox
    Friend WithEvents txtDisplayField As System.Windows.Forms.TextBox
    Friend WithEvents txtFilterField As System.Windows.Forms.TextBox
    Friend WithEvents txtSourceString As System.Windows.Forms.TextBox
    Friend WithEvents txtColumnInfo As System.Windows.Forms.TextBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    ''' <summary>The lookup columns, in the order of the text boxes.</summary>
    Private ReadOnly Fields() As String = {"FSrcTable", "FSrcField", "FDisplayField", "FFilterField", "FSourceString", "FColumnInfo"}

    Public Sub New()
        Dim Top As Integer = 12
        Me.txtSrcTable = ModReportData.AddLine(Me, "来源表：", New System.Windows.Forms.TextBox, Top, 360)
        Me.txtSrcField = ModReportData.AddLine(Me, "存储字段：", New System.Windows.Forms.TextBox, Top, 360)
        Me.txtDisplayField = ModReportData.AddLine(Me, "显示字段：", New System.Windows.Forms.TextBox, Top, 360)
        Me.txtFilterField = ModReportData.AddLine(Me, "过滤字段：", New System.Windows.Forms.TextBox, Top, 360)
        Me.txtSourceString = ModReportData.AddLine(Me, "来源语句：", ModReportData.NewMemo(90), Top, 360)
        Me.txtColumnInfo = ModReportData.AddLine(Me, "列信息：", ModReportData.NewMemo(60), Top, 360)
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        ModReportData.AddOkCancel(Me, Me.btnOk, Me.btnCancel, Top, 500)
        Me.Text = "数据来源设置"
    End Sub

    Private Function Boxes() As System.Windows.Forms.TextBox()
        Return New System.Windows.Forms.TextBox() {txtSrcTable, txtSrcField, txtDisplayField, txtFilterField, txtSourceString, txtColumnInfo}
    End Function

    Private Sub frmReportQueryFieldSrcEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        For i As Integer = 0 To Fields.Length - 1
            ' Column separators of FColumnInfo are tabs; one column a line reads better.
            Boxes(i).Text = Replace(ModReportData.CellText(pGrid.Item(, Fields(i))), vbTab, vbCrLf)
        Next
        Me.txtSrcTable.ReadOnly = Not pGrid.AllowEditing
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        If pGrid.AllowEditing Then
            For i As Integer = 0 To Fields.Length - 1
                Dim Value As String = Boxes(i).Text
                If Fields(i) = "FColumnInfo" Then Value = Replace(Trim(Value), vbCrLf, vbTab)
                If ModReportData.CellText(pGrid.Item(, Fields(i))) <> Value Then pGrid.Item(, Fields(i)) = Value
            Next
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
