''' <summary>
''' The extra commands of a query designer (t_query_command, FFormClass 1): buttons and menu
''' items the query form shows and what they run (FCommandClass, FCommandDefined). The rows stay
''' in the grid until the designer saves them (ModReportData.SaveQuery).
''' </summary>
Public Class frmQueryCommandMgr
    Inherits System.Windows.Forms.Form

    Public WithEvents Grid As Easy.Win.EasyGrid
    ''' <summary>The query whose commands are edited; save-as switches it.</summary>
    Public QueryID As String
    ''' <summary>The query designer, marked edited when a row changes.</summary>
    Public pForm As Object
    Private Loaded As Boolean

    Public Sub New()
        Me.Grid = New Easy.Win.EasyGrid
        Me.Grid.Name = "Grid"
        ModReportData.BuildCommandGrid(Me.Grid, True)
        Me.Controls.Add(ModReportData.GridWithButtons(Me.Grid, _
            ModReportData.NewButton("btnAdd", "添加", AddressOf btnAdd_Click), _
            ModReportData.NewButton("btnDelete", "删除", AddressOf btnDelete_Click), _
            ModReportData.NewButton("btnClose", "关闭", AddressOf btnClose_Click)))
        Me.Controls(0).Dock = System.Windows.Forms.DockStyle.Fill
        Me.ClientSize = New System.Drawing.Size(760, 360)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ShowInTaskbar = False
        Me.Text = "查询附加命令"
    End Sub

    Private Sub frmQueryCommandMgr_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Grid.Cols("FQueryID").DefaultValue = QueryID
        If Loaded Then Exit Sub
        ' Read once; later openings show the rows as edited so far.
        Me.Grid.Connection = Cnn
        Me.Grid.Retrieve(QueryID)
        Loaded = True
    End Sub

    Private Sub Grid_ItemChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.ItemChangedEventArgs) Handles Grid.ItemChanged
        If pForm IsNot Nothing Then pForm.Edited = True
    End Sub

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Grid.Rows.Insert()
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.Grid.Rows.Count > 0 Then
            Me.Grid.Rows.Delete()
            If pForm IsNot Nothing Then pForm.Edited = True
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Grid.FinishEditing()
        Me.Close()
    End Sub

End Class
