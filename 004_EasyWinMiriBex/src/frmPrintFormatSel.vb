''' <summary>
''' Lets the user pick one print format belonging to the template in TemplateID, and can mark a
''' chosen format as that template's default. On load it reads the visible formats from t_pnt_form
''' into the list, shows the default format with icon 1 and the others with icon 0, and preselects
''' one entry. The list view style is restored from a local value keyed by TemplateID and saved
''' under the same key when the form closes. OK returns DialogResult.OK only when exactly one entry
''' is selected, and each item's Tag holds its FFormatID.
''' </summary>
Friend Class frmPrintFormatSel

    ''' <summary>
    ''' Must be set before the form loads, because Load uses it both to filter formats by FParentID
    ''' and to build the key for the stored view style.
    ''' </summary>
    Friend TemplateID As String
    ''' <summary>
    ''' When empty, preselection falls back to the FDefault flag stored in the database.
    ''' </summary>
    Friend DefaultFormatID As String

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region "事件处理"

    Private Sub frmFormatPrint_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call ModFunctionLibs.EasyUser.SetSkin(Me)
        Call ModFunctionLibs.EasyUser.SetFormLanguage("Basic.frmPrintFormatSel", Me)

        Dim dtblPrint As DataTable
        Dim drowPrint As DataRow
        Dim li As ListViewItem, lisel As ListViewItem

        ' Apostrophes in TemplateID are doubled so that the value stays inside its SQL string
        ' literal.
        dtblPrint = CnnMain.GetDataTable("Select FFormatID,FFormatName,FDefault " _
            & "from t_pnt_form Where FClass=0 And FParentID='" & Replace(TemplateID, "'", "''") & "' And FVisible=1 " _
            & "Order by FIndex")
        For Each drowPrint In dtblPrint.Rows
            li = ListView1.Items.Add(drowPrint("FFormatName"), _
                IIf(drowPrint("FDefault"), 1, 0))
            li.Tag = drowPrint("FFormatID")

            ' Matches keep overwriting lisel, so the last match wins: if formats A and B both have
            ' FDefault set, B ends up selected.
            If DefaultFormatID = "" Then
                If drowPrint("FDefault") Then
                    lisel = li
                End If
            Else
                If drowPrint("FFormatID") = DefaultFormatID Then
                    lisel = li
                End If
            End If
        Next
        ' If nothing matched, the first format is selected so that OK works without a click.
        If ListView1.Items.Count > 0 Then
            If Not lisel Is Nothing Then
                lisel.Focused = True
                lisel.Selected = True
            Else
                ListView1.Items.Item(0).Focused = True
                ListView1.Items.Item(0).Selected = True
            End If
        End If

        Dim dblPrintListStyle As Double
        ' Closed stores the numeric View value, so LargeIcon is 0 and List is 3; any other stored
        ' value leaves the view as the designer set it.
        dblPrintListStyle = Val(ModFunctionLibs.EasyUser.ReadLocalValue("MiriBex-" & TemplateID & "-PrintTemplateListStyle", 0))
        If dblPrintListStyle = 0 Then
            cmdLargeIcon.Checked = True
            ListView1.View = View.LargeIcon
        ElseIf dblPrintListStyle = 3 Then
            cmdSmallIcon.Checked = True
            ListView1.View = View.List
        End If
    End Sub

    Private Sub btnSetAsDefault_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSetAsDefault.Click
        If ListView1.SelectedItems.Count <> 1 Then
            Exit Sub
        End If

        ' All flags for the template are cleared before the chosen one is set, so a previously
        ' marked format loses its flag.
        CnnMain.Execute("Update t_pnt_form set FDefault=0 Where FClass=0 And FParentID='" & Replace(TemplateID, "'", "''") & "'")
        ' Appending "" turns a Nothing Tag into an empty string before the apostrophes are
        ' escaped.
        CnnMain.Execute("Update t_pnt_form set FDefault=1 Where FClass=0 And FParentID='" & Replace(TemplateID, "'", "''") _
            & "' And FFormatID='" & Replace(ListView1.SelectedItems(0).Tag & "", "'", "''") & "'")

        Dim li As ListViewItem
        ' The icons are updated to match the two updates without reloading the list.
        For Each li In ListView1.Items
            li.ImageIndex = 0
        Next

        ListView1.SelectedItems(0).ImageIndex = 1
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' An empty or multiple selection is ignored, so the dialog stays open.
        If ListView1.SelectedItems.Count <> 1 Then
            Exit Sub
        End If
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        Call btnOk_Click(btnOk, e)
    End Sub

    Private Sub cmdLargeIcon_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdLargeIcon.Click
        ListView1.View = View.LargeIcon
        cmdLargeIcon.Checked = True
        cmdSmallIcon.Checked = False
    End Sub

    Private Sub cmdSmallIcon_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSmallIcon.Click
        ListView1.View = View.List
        cmdLargeIcon.Checked = False
        cmdSmallIcon.Checked = True
    End Sub

    Private Sub frmPrintFormatSel_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' This runs on every close, including Cancel, so the view choice is always kept.
        ModFunctionLibs.EasyUser.SaveLocalValue("MiriBex-" & TemplateID & "-PrintTemplateListStyle", ListView1.View)
    End Sub


#End Region

End Class
