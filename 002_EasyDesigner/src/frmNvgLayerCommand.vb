Imports System.Windows.Forms

''' <summary>
''' Picks the command a navigation tile, a menu template or a menu report runs. On OK CommandType and
''' CommandID hold the choice ("Basic", "Ass", "Template", "Template-List", "UDFBill", "Report",
''' "UDF", "Layer", or "" for a built-in command such as UserMgr); an empty CommandID clears the
''' link. SelType "MainMenu" leaves out the navigation layers.
''' </summary>
Public Class frmNvgLayerCommand
    Inherits Form

    ''' <summary>
    ''' Read only in Load, so it must be set before showing.
    ''' </summary>
    Public SelType As String = ""
    ''' <summary>
    ''' CommandType and CommandID are only meaningful after an OK result. Clear leaves both empty.
    ''' </summary>
    Public CommandType As String = ""
    Public CommandID As String = ""

    Friend WithEvents TreeView1 As TreeView
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New()
        Me.Text = "选择命令"
        Me.ClientSize = New Size(360, 440)
        Me.FormBorderStyle = FormBorderStyle.SizableToolWindow
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ShowInTaskbar = False
        TreeView1 = New TreeView With {.Location = New Point(8, 8), .Size = New Size(344, 384), .HideSelection = False, _
            .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right}
        ' Unlike Cancel, OK has no DialogResult of its own, so an invalid pick keeps the dialog
        ' open. Choose closes it only once a tagged node is selected, and pressing Enter goes the
        ' same way.
        btnOK = New System.Windows.Forms.Button With {.Text = "确定", .Location = New Point(116, 404), .Size = New Size(75, 25), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
        btnClear = New System.Windows.Forms.Button With {.Text = "清除", .Location = New Point(196, 404), .Size = New Size(75, 25), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
        btnCancel = New System.Windows.Forms.Button With {.Text = "取消", .Location = New Point(276, 404), .Size = New Size(75, 25), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right, .DialogResult = DialogResult.Cancel}
        Me.Controls.AddRange(New Control() {TreeView1, btnOK, btnClear, btnCancel})
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
    End Sub

    Private Sub frmNvgLayerCommand_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim Sys As TreeNode = TreeView1.Nodes.Add("系统命令")
        For Each s As String In New String() {"UserMgr|操作用户及权限设置", "UserEntrustMgr|用户委托管理", "AccountMgr|帐套管理", "CodeFormatSet|编码格式管理", "BasicSet|所有基础资料"}
            ' Built-in commands get a Tag starting with a colon, so Choose yields CommandType ""
            ' and CommandID such as "UserMgr".
            Sys.Nodes.Add(New TreeNode(Split(s, "|")(1)) With {.Tag = ":" & Split(s, "|")(0)})
        Next
        ' Every query aliases its key and caption to FID and FName so that AddKind can read all
        ' kinds alike.
        AddKind("基础资料", "Basic", "Select FSQLTableName as FID,FName from t_ItemClass Order by FItemClassID")
        AddKind("辅助资料", "Ass", "Select FTypeID as FID,FName from t_SubMesType Order by FTypeID")
        AddKind("单据", "Template", "Select FTemplateID as FID,FTemplateName as FName from t_m_form Where FClass=0 Order by FTemplateID")
        ' This uses the same query as the bill kind; the two differ only in the Tag prefix they
        ' give.
        AddKind("单据列表", "Template-List", "Select FTemplateID as FID,FTemplateName as FName from t_m_form Where FClass=0 Order by FTemplateID")
        AddKind("自定义单据", "UDFBill", "Select FTemplateID as FID,FTemplateName as FName from t_m_form Where FClass=-1 Order by FTemplateID")
        AddKind("报表", "Report", "Select FReportID as FID,FReportName as FName from t_r_main Order by FReportID")
        AddKind("自定义命令", "UDF", "Select FCommandName as FID,FCommandText as FName from t_menu_tvw_udf_command Order by FCommandName")
        If SelType <> "MainMenu" Then AddKind("图形导航层", "Layer", "Select FLayerID as FID,FLayerName as FName from t_menu_nvg_layer Order by FLayerID")
    End Sub

    Private Sub AddKind(ByVal Caption As String, ByVal Kind As String, ByVal SQL As String)
        ' The kind's header node has no Tag. Choosing it with OK shows a prompt, and
        ' double-clicking it does nothing.
        Dim n As TreeNode = TreeView1.Nodes.Add(Caption)
        Try
            For Each dr As DataRow In ModMain.Cnn.GetDataTable(SQL).Rows
                ' The node shows the key and then the name. Its Tag is Kind:FID, for example
                ' "Report:7".
                n.Nodes.Add(New TreeNode(dr("FID") & " " & dr("FName")) With {.Tag = Kind & ":" & dr("FID")})
            Next
        Catch ex As Exception
            ' A table this database lacks leaves its kind empty.
        End Try
    End Sub

    Private Sub Choose()
        Dim n As TreeNode = TreeView1.SelectedNode
        If n Is Nothing OrElse n.Tag Is Nothing Then
            MsgBox("请选择一个命令。", MsgBoxStyle.Information)
            Exit Sub
        End If
        Dim t As String = n.Tag
        ' The Tag is split at the first colon only, so "Template-List:3" gives "Template-List" and
        ' "3", and ":UserMgr" gives "" and "UserMgr".
        CommandType = Strings.Left(t, InStr(t, ":") - 1)
        CommandID = Mid(t, InStr(t, ":") + 1)
        ' Setting DialogResult on the modal dialog closes it.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Choose()
    End Sub

    Private Sub TreeView1_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseDoubleClick
        If e.Node.Tag IsNot Nothing Then Choose()
    End Sub

    Private Sub btnClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClear.Click
        ' Clear returns OK with both values empty; callers take an empty CommandID as removing the
        ' link.
        CommandType = ""
        CommandID = ""
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
