''' <summary>
''' A navigation panel's view of a report: the report (QueryID) shown inside this control, with
''' its extra filter (AttachFilter), its menu, toolbar, status bar and title shown or hidden as
''' set, and read again every AutoRefreshInterval seconds (0: never).
''' </summary>
Public Class DataFormContainer
    Inherits System.Windows.Forms.UserControl

    Public QueryType As Integer
    Public QueryID As String = ""
    Public AttachFilter As String = ""
    Public ShowMenu As Boolean = True
    Public ShowToolBar As Boolean = True
    Public ShowStatusBar As Boolean = True
    Public ShowReportTitle As Boolean = True
    Public AutoRefreshInterval As Integer
    ''' <summary>The page of the navigation panel the control is on.</summary>
    Public ParentContainer As Object

    Private DataForm As ReportForm
    Private WithEvents RefreshTimer As Timer

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        If DesignMode OrElse DataForm IsNot Nothing OrElse QueryID = "" OrElse CnnMain Is Nothing Then Exit Sub
        DataForm = CType(ShowReport(QueryID, FormShowConstants.vbModeless, RetrieveAfterOpenEnum.NotShowFilterDialog, AttachFilter, , , , , , , , , , Me), ReportForm)
        If DataForm Is Nothing Then Exit Sub
        DataForm.C1MainMenu1.Visible = ShowMenu
        DataForm.C1CommandDock1.Visible = ShowToolBar
        DataForm.StatusStrip1.Visible = ShowStatusBar
        DataForm.PanelHeader.Visible = ShowReportTitle
        If AutoRefreshInterval > 0 Then
            RefreshTimer = New Timer
            RefreshTimer.Interval = AutoRefreshInterval * 1000
            RefreshTimer.Enabled = True
        End If
    End Sub

    Private Sub RefreshTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles RefreshTimer.Tick
        If DataForm IsNot Nothing AndAlso Not DataForm.IsDisposed AndAlso Me.Visible Then DataForm.RefreshData()
    End Sub

    ''' <summary>Closes the report shown here (before the page is cleared).</summary>
    Public Sub DisposeDataForm()
        If RefreshTimer IsNot Nothing Then
            RefreshTimer.Enabled = False
            RefreshTimer.Dispose()
            RefreshTimer = Nothing
        End If
        If DataForm IsNot Nothing Then
            If Not DataForm.IsDisposed Then
                DataForm.Close()
                DataForm.Dispose()
            End If
            DataForm = Nothing
        End If
    End Sub
End Class
