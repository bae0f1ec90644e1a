Imports C1.Win.C1Chart

''' <summary>
''' The chart of a report window: its type (lines, pie, bars, areas) and the 3D view. OK applies
''' them to the report's chart and keeps them for the report (local values).
''' </summary>
Friend Class frmChartSet

    ''' <summary>
    ''' Set by the caller before the dialog is shown. When it or its chart is Nothing, Load selects
    ''' only the first chart type and OK changes nothing but the dialog result.
    ''' </summary>
    Friend ReportForm As ReportForm

    Private Sub frmChartSet_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        EasyUser.SetFormLanguage("Report.frmChartSet", Me)
        cmbChartType.Items.AddRange(New Object() {"折线图", "饼图", "柱形图", "面积图"})
        If ReportForm Is Nothing OrElse ReportForm.Chart Is Nothing Then
            cmbChartType.SelectedIndex = 0
            Exit Sub
        End If
        ' The chart type number is clamped to the four list entries. OK casts the index straight
        ' back to Chart2DTypeEnum, so the list order stands for enum values 0 to 3.
        cmbChartType.SelectedIndex = Math.Max(0, Math.Min(3, CInt(ReportForm.Chart.ChartGroups(0).ChartType)))
        chk3D.Checked = ReportForm.Chart.ChartArea.PlotArea.View3D.Depth > 0
        ' Clamped because a NumericUpDown throws when Value is set outside Minimum to Maximum.
        numHeight.Value = Math.Max(numHeight.Minimum, Math.Min(numHeight.Maximum, ReportForm.Chart.Height))
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If ReportForm IsNot Nothing AndAlso ReportForm.Chart IsNot Nothing Then
            With ReportForm.Chart
                .ChartGroups(0).ChartType = CType(cmbChartType.SelectedIndex, Chart2DTypeEnum)
                ' 3D on means depth 5 and elevation 30; off sets both to 0, which Load reads back
                ' as unchecked.
                .ChartArea.PlotArea.View3D.Depth = IIf(chk3D.Checked, 5, 0)
                .ChartArea.PlotArea.View3D.Elevation = IIf(chk3D.Checked, 30, 0)
                .Height = numHeight.Value
                .Invalidate()
            End With
            ' Only the height is written, under EasyReport-<ReportID>-ChartHeight.
            EasyUser.SaveLocalValue("EasyReport-" & ReportForm.ReportID & "-ChartHeight", CStr(numHeight.Value))
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
