' Handles the item manager form's menu, toolbar and status events. When the basic query for this
' item class changes, it strips the old filter-expand toolbar links and commands, then rebuilds
' them. It places drop-down menus just under their toolbar buttons and shows or hides design
' commands for the current grid row. It also runs help and, in manager mode, copies the form's
' status text to a shared status panel.
Imports System.Data.SqlClient
Imports Easy.Win.EasyWhere
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyDB
Imports AForge.Video
Imports AForge.Video.DirectShow


Partial Public Class BasicItemManagerForm
    Inherits System.Windows.Forms.Form


    Private Sub WhereEvent_FilterExpandSetChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyWhere.EventHandler.FilterExpandSetChangedEventArgs) Handles WhereEvent.FilterExpandSetChanged
        ' Only basic queries whose ID equals this form's ItemClassID trigger the rebuild.
        If e.QueryType = Easy.Win.EasyWhere.QueryTypeEnum.Basic AndAlso e.QueryID = ItemClassID Then
            Me.cmdFilterExpandMenu.CommandLinks.Clear()
            ' The upper bound is fixed when the loop starts, so the Count guard stops indexing
            ' past the shrinking list. Stepping i back rechecks the item that shifted into slot i.
            ' For links [A, F1, F2], F1 goes at i=1, i drops to 0 then returns to 1, and F2 goes
            ' next.
            For i As Integer = 0 To Me.C1ToolBar1.CommandLinks.Count - 1
                If i < Me.C1ToolBar1.CommandLinks.Count() AndAlso Not Me.C1ToolBar1.CommandLinks(i).Command Is Nothing AndAlso Strings.Left(Me.C1ToolBar1.CommandLinks(i).Command.Category, 13) = "FilterExpand:" Then
                    Me.C1ToolBar1.CommandLinks.RemoveAt(i)
                    i = i - 1
                End If
            Next
            ' The commands themselves are removed only after the toolbar links that point to them.
            For i As Integer = 0 To Me.C1CommandHolder1.Commands.Count - 1
                If i < Me.C1CommandHolder1.Commands.Count() AndAlso Strings.Left(Me.C1CommandHolder1.Commands(i).Category, 13) = "FilterExpand:" Then
                    Me.C1CommandHolder1.Commands.RemoveAt(i)
                    i = i - 1
                End If
            Next
            CreateFilterExpandMenu()
        End If
    End Sub

    Private Sub cmdFilterExpandMenu_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdFilterExpandMenu.Click
        ' The screen point puts the menu's top-left one pixel above the toolbar's bottom edge,
        ' aligned with the clicked link.
        Me.cmdFilterExpandMenu.ShowContextMenu(Nothing, Me.PointToScreen(New Point(e.CallerLink.Bounds.Left + Me.C1ToolBar1.Left, e.CallerLink.Bounds.Top + Me.C1CommandDock1.Top + Me.C1ToolBar1.Height - 1)))
    End Sub

    Private Sub cmdGridSet_DropDownClicked(ByVal sender As Object, ByVal e As C1.Win.C1Command.DropDownEventArgs) Handles cmdGridSet.DropDownClicked
        Me.cmdGridSetMenu.ShowContextMenu(Nothing, Me.PointToScreen(New Point(e.CallerLink.Bounds.Left + Me.C1ToolBar1.Left, e.CallerLink.Bounds.Top + Me.C1CommandDock1.Top + Me.C1ToolBar1.Height - 1)))
    End Sub

    Private Sub C1ContextMenu1_CommandStateQuery(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.CommandStateQueryEventArgs) Handles C1ContextMenu1.CommandStateQuery
        ' Without a selected tree node, command visibility is left as it was.
        If TreeView1.SelectedNode Is Nothing Then Exit Sub
        For Each cmd As C1.Win.C1Command.C1Command In Me.C1CommandHolder1.Commands
            If Strings.Left(cmd.Category, 7) = "Design:" Then
                ' The tab-separated part fetched with index 2 is a grid expression; an empty one
                ' leaves that command's visibility unchanged.
                Dim StrSub As String = EasyFC.GetSubString(cmd.Category, vbTab, 2)
                If StrSub <> "" Then
                    If Grid.Row >= 0 Then
                        cmd.Visible = CBool(Grid.GetExpressionValue(StrSub, Grid.Row))
                    Else
                        ' With no current grid row, every design command that has an expression is
                        ' hidden.
                        cmd.Visible = False
                    End If
                End If
            End If
        Next
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdHelp.Click
        Dim CommandClickEventArgs As New EventHandler.CommandClickEventArgs
        CommandClickEventArgs.CommandName = sender.Name
        ' A handler can set UnDoDefault to suppress the built-in help.
        IEventHandler._OnHelpClick(CommandClickEventArgs)
        ' In manager mode the help key is ItemClassID plus "-", for example "5-"; otherwise it is
        ' "5-Sel".
        If Not CommandClickEventArgs.UnDoDefault Then EasyUser.Help(Me, "EasyBase", Me.Name, ItemClassID & "-" & IIf(Manager, "", "Sel"), Me.Text)
        CommandClickEventArgs = Nothing
    End Sub

    Private Sub stbState_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles stbState.TextChanged
        If Manager AndAlso Not StatusBarStatePanel Is Nothing Then StatusBarStatePanel.Text = stbState.Text
    End Sub

    Private Sub BasicItemManagerForm_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        ' On losing focus, the shared panel goes back to the localized default ready text.
        If Manager AndAlso Not StatusBarStatePanel Is Nothing Then StatusBarStatePanel.Text = EasyUser.GetLanguageText("Basic.frmBasicItemManager.StatusBar.stbState1", "就绪")
    End Sub

    Private Sub BasicItemManagerForm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' Becoming visible runs the Activated handler, as if the form had just been activated.
        If Manager AndAlso Me.Visible Then Me.BasicItemManagerForm_Activated(sender, e)
    End Sub

End Class
