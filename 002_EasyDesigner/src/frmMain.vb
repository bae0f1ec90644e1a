''' <summary>
''' The designer's main window: an MDI container whose first child is the root browser (frmRoot,
''' which cannot be closed by the user) and whose other children are the designers it opens. The
''' file commands act on the active child; designers that bring their own commands put their links
''' into C1ToolBar1 after the first three links while they are active.
''' </summary>
Public Class frmMain

    Public frmRoot As frmRoot

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = EasyUser.ProgramName & " - " & EasyUser.AccountDBName
        Me.stbUser.Text = EasyUser.LoginUserName
        AddToolsMenu()
        frmRoot = New frmRoot
        frmRoot.MdiParent = Me
        frmRoot.WindowState = FormWindowState.Maximized
        frmRoot.Show()
        Me.stbState.Text = "就绪"
    End Sub

    ''' <summary>
    ''' frmRoot refuses to close while its Tag is empty, so the Tag is set before the children are
    ''' asked (they are asked before this form's own closing events) and cleared again when a
    ''' designer cancelled the close.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Const WM_CLOSE As Integer = &H10
        If m.Msg = WM_CLOSE AndAlso frmRoot IsNot Nothing Then frmRoot.Tag = "Close"
        MyBase.WndProc(m)
    End Sub

    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.Cancel AndAlso frmRoot IsNot Nothing Then frmRoot.Tag = ""
    End Sub

    Private Sub frmMain_MdiChildActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MdiChildActivate
        SetCommands()
    End Sub

    ''' <summary>
    ''' The file commands follow the active child; Save follows the designer's Edited state.
    ''' </summary>
    Friend Sub SetCommands()
        Dim f As Form = Me.ActiveMdiChild
        Dim IsDesigner As Boolean = IsOwnDesigner(f)
        If IsDesigner Then
            cmdSave.Enabled = CObj(f).Edited
        ElseIf f Is Nothing OrElse f Is frmRoot Then
            cmdSave.Enabled = False
        End If
        cmdClose.Enabled = f IsNot Nothing AndAlso f IsNot frmRoot
        cmdSaveAs.Enabled = cmdClose.Enabled
        cmdExport.Enabled = cmdClose.Enabled
        Dim HasChild As Boolean = Me.MdiChildren.Length > 1
        cmdSaveAll.Enabled = HasChild
        cmdCloseAll.Enabled = HasChild
    End Sub

    Private Function IsOwnDesigner(ByVal f As Object) As Boolean
        Return TypeOf f Is frmBillDesigner OrElse TypeOf f Is frmPrintDesigner OrElse TypeOf f Is frmNvgLayerDesigner OrElse TypeOf f Is FrmReportStyle1 OrElse TypeOf f Is FrmReportStyle2 OrElse TypeOf f Is FrmReportStyle3 OrElse TypeOf f Is frmReportQuery OrElse TypeOf f Is frmReportQueryFilter OrElse TypeOf f Is frmReportParameter
    End Function

    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSave.Click
        Dim f As Object = Me.ActiveMdiChild
        If IsOwnDesigner(f) Then f.Save()
    End Sub

    Private Sub cmdSaveAs_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSaveAs.Click
        If Me.ActiveMdiChild IsNot Nothing AndAlso Me.ActiveMdiChild IsNot frmRoot Then ModData.SaveAs(Me.ActiveMdiChild)
    End Sub

    Private Sub cmdExport_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdExport.Click
        If Me.ActiveMdiChild IsNot Nothing AndAlso Me.ActiveMdiChild IsNot frmRoot Then ModData.Export(Me.ActiveMdiChild)
    End Sub

    Private Sub cmdSaveAll_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSaveAll.Click
        For Each f As Object In Me.MdiChildren
            If IsOwnDesigner(f) AndAlso f.Edited Then
                If Not f.Save() Then Exit For
            End If
        Next
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdClose.Click
        If Me.ActiveMdiChild IsNot Nothing AndAlso Me.ActiveMdiChild IsNot frmRoot Then Me.ActiveMdiChild.Close()
    End Sub

    Private Sub cmdCloseAll_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCloseAll.Click
        For Each f As Form In Me.MdiChildren
            If f IsNot frmRoot Then f.Close()
        Next
        SetCommands()
    End Sub

    Private Sub cmdImport_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdImport.Click
        ModData.Import()
    End Sub

    Private Sub cmdExportAll_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdExportAll.Click
        ModData.ExportAll()
    End Sub

    Private Sub cmdExit_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub

    Private Sub cmdShowRoot_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdShowRoot.Click
        If frmRoot IsNot Nothing Then frmRoot.Activate()
    End Sub

    Private Sub cmdCascade_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdCascade.Click
        Me.LayoutMdi(MdiLayout.Cascade)
    End Sub

    Private Sub cmdTileHorizontal_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdTileHorizontal.Click
        Me.LayoutMdi(MdiLayout.TileHorizontal)
    End Sub

    Private Sub cmdAbout_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAbout.Click
        Dim frm As New FrmAbout
        frm.ShowDialog(Me)
        frm.Dispose()
    End Sub

End Class
