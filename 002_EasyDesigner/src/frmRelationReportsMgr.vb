''' <summary>
''' The related reports of a report designer (t_r_relreports): reports opened from this one by a
''' menu, a button or a double click, with the filter and parameters passed on. The rows stay in
''' the grid until the designer saves them (ModReportData.SaveReport).
''' </summary>
Public Class frmRelationReportsMgr
    Inherits System.Windows.Forms.Form

    Public WithEvents EasyGrid1 As Easy.Win.EasyGrid
    Friend WithEvents cmbRelReport As Easy.Win.Input.EasyComboBox
    ''' <summary>The report whose related reports are edited; save-as switches it.</summary>
    Public ReportID As String
    ''' <summary>The report designer, marked edited when a row changes.</summary>
    Public pForm As Object
    Private Loaded As Boolean

    Public Sub New()
        Me.EasyGrid1 = New Easy.Win.EasyGrid
        Me.EasyGrid1.Name = "EasyGrid1"
        ModReportData.BuildRelReportGrid(Me.EasyGrid1)
        Me.cmbRelReport = New Easy.Win.Input.EasyComboBox
        Me.cmbRelReport.SourceString = "Select FReportID,FReportName from t_r_main Where FReportStyle>=0 Order by FReportID"
        Me.cmbRelReport.TextField = "FReportID"
        Me.cmbRelReport.ValueField = "FReportID"
        Me.EasyGrid1.Cols("FRelReportID").Editor = Me.cmbRelReport
        Me.Controls.Add(ModReportData.GridWithButtons(Me.EasyGrid1, _
            ModReportData.NewButton("btnAdd", "添加", AddressOf btnAdd_Click), _
            ModReportData.NewButton("btnDelete", "删除", AddressOf btnDelete_Click), _
            ModReportData.NewButton("btnClose", "关闭", AddressOf btnClose_Click)))
        Me.Controls(0).Dock = System.Windows.Forms.DockStyle.Fill
        Me.ClientSize = New System.Drawing.Size(760, 360)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ShowInTaskbar = False
        Me.Text = "关联报表"
    End Sub

    Private Sub frmRelationReportsMgr_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.EasyGrid1.Cols("FReportID").DefaultValue = ReportID
        If Loaded Then Exit Sub
        ' Read once; later openings show the rows as edited so far.
        Me.EasyGrid1.Connection = Cnn
        Me.cmbRelReport.Connection = Cnn
        Me.EasyGrid1.Retrieve(ReportID)
        Loaded = True
    End Sub

    Private Sub EasyGrid1_ItemChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.ItemChangedEventArgs) Handles EasyGrid1.ItemChanged
        If pForm IsNot Nothing Then pForm.Edited = True
    End Sub

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.EasyGrid1.Rows.Insert()
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.EasyGrid1.Rows.Count > 0 Then
            Me.EasyGrid1.Rows.Delete()
            If pForm IsNot Nothing Then pForm.Edited = True
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.EasyGrid1.FinishEditing()
        Me.Close()
    End Sub

End Class
