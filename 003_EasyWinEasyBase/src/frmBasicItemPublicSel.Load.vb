' Prepares a selection form for t_Item records. On load it localizes and skins the form, fills the
' status bar, and points the grid at the account connection. It then restricts the tree with the
' fixed filter, restores the saved window layout, and opens the tree at a node worked out from
' LocationCode. RemoveUDFCommand strips toolbar commands that carry a category, except cmdPrint.
Imports Easy.Win.MiriBex
Imports System.Data.SqlClient
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyPrint
Imports Easy.Win.EasyReport
Imports Easy.Win.EasyUser


Partial Public Class frmBasicItemPublicSel
    Inherits System.Windows.Forms.Form

    Private Sub frmBasicItemPublicSel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If ModMain.EasyUser.IsDefaultLanguage = False Then
            ModMain.EasyUser.SetCommandLanguage("Basic.frmBasicItemManager.Commands", C1CommandHolder1)
            ModMain.EasyUser.SetToolBarLanguage("Basic.frmBasicItemManager.ToolBar", C1ToolBar1)
            stbState.Text = ModMain.EasyUser.GetLanguageText("Basic.frmBasicItemManager.StatusBar.stbState1", "就绪")
        End If

        ModMain.EasyUser.SetSkin(Me)

        Grid.SynLoadImage = True
        '设置Grid对象
        stbClientName.Text = ModMain.EasyUser.GetLanguageText("Basic.frmBasicItemManager.StatusBar.stbClientName", "使用单位:") & ModMain.EasyUser.ClientName
        '在状态栏显示用户名
        stbUserName.Text = ModMain.EasyUser.GetLanguageText("Basic.frmBasicItemManager.StatusBar.stbUserName", "操作员:") & ModMain.EasyUser.GetLoginUserRealName
        ' The account label is filled only when accounts are in use, and the next line ties its
        ' visibility to the same flag.
        If ModMain.EasyUser.AccountAction = True Then
            stbAccountName.Text = ModMain.EasyUser.GetLanguageText("Basic.frmBasicItemManager.StatusBar.stbAccountName", "帐套:") & ModMain.EasyUser.AccountName
        End If
        stbAccountName.Visible = ModMain.EasyUser.AccountAction

        Grid.Connection = ModMain.CnnAccount

        '设置TreeView
        TreeView1.AttachFilter = FixedAttachFilter
        TreeView1.BasicTableName = "t_Item"

        ' The FItemClassID part of the fixed filter is kept in ItemFilter, so the code lookup
        ' below searches only the same item classes.
        ItemFilter = ModBase.GetItemFilterValueFromSQLWhere(FixedAttachFilter, "FItemClassID")

        ' ListBox mode lets the grid select several rows; single-select hides the select-all
        ' command instead.
        If MultiSelect = True Then
            Grid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
        Else
            cmdSelAll.Visible = False
            tlbSelect.Delimiter = True
        End If

        '20040611
        Me.Width = Microsoft.VisualBasic.Val(ModMain.EasyUser.ReadLocalValue("EasyBase-t_Item-FormWidth", Me.Width))
        Me.Height = Microsoft.VisualBasic.Val(ModMain.EasyUser.ReadLocalValue("EasyBase-t_Item-FormHeight", Me.Height))
        Me.WindowState = Microsoft.VisualBasic.Val(ModMain.EasyUser.ReadLocalValue("EasyBase-t_Item-FormWindowState", 0))
        PanelLeft.Width = Microsoft.VisualBasic.Val(ModMain.EasyUser.ReadLocalValue("EasyBase-t_Item-FormPanelLeftWidth", PanelLeft.Width))

        m_TempAttachFilter = TempAttachFilter
        If TempAttachFilter = "" Then
            cmdMore.Visible = False
        End If
        '20040611

        Dim iSelectValue As Integer = 0
        ' A LocationCode in the form "code<Tab>id" supplies the node id directly and leaves just
        ' the code.
        If EasyFC.GetSubStringN(LocationCode, vbTab) = 2 Then
            iSelectValue = Microsoft.VisualBasic.Val(EasyFC.GetSubString(LocationCode, vbTab, 2))
            LocationCode = EasyFC.GetSubString(LocationCode, vbTab, 1)
        End If

        ' With only a code, the tree opens at the item's parent group, found through its
        ' FParentID.
        If LocationCode <> "" AndAlso iSelectValue = 0 Then
            iSelectValue = ModMain.CnnAccount.GetSingleValue("Select FParentID from t_Item Where FCode='" & EasyFC.SQLEncode(LocationCode) & "'" & IIf(ItemFilter <> "", " And FItemClassID In (" & ItemFilter & ")", ""))
        End If

        ' Zero means there is no location to go to, so the first root node is selected.
        If iSelectValue = 0 Then
            TreeView1.SelectedNode = TreeView1.Nodes.Item(0)
        Else
            TreeView1.SelectNode(iSelectValue)
        End If

    End Sub

    Private Sub RemoveUDFCommand()
        Dim i As Integer
        ' The For bound is fixed at the start, so the Count check guards against the shrunken
        ' collection. Stepping i back re-examines the link that shifted into the removed slot.
        For i = 0 To C1ToolBar1.CommandLinks.Count - 1
            If i < C1ToolBar1.CommandLinks.Count AndAlso C1ToolBar1.CommandLinks.Item(i).Command.Category <> "" AndAlso _
            C1ToolBar1.CommandLinks.Item(i).Command.Name <> "cmdPrint" Then
                C1CommandHolder1.Commands.Remove(C1ToolBar1.CommandLinks.Item(i).Command)
                C1ToolBar1.CommandLinks.RemoveAt(i)
                i -= 1
            End If
        Next
    End Sub
#Region " Windows 窗体设计器生成的代码 "

#End Region

End Class
