''' <summary>
''' 基础项目显示窗口：用于显示基础档案项目信息
''' </summary>
''' <remarks>
''' 包括物料信息、部门信息、职员信息、客户信息......
''' </remarks>
Public Class frmBasicItemShow
    ''' <summary>
    ''' Item ID supplied by the caller before the form loads; Load moves the data window to it, and
    ''' the Detail button reopens this same item.
    ''' </summary>
    Friend ShowItemID As Integer
    ''' <summary>
    ''' Filled in Load by looking up the item class whose SQL table matches the data window's update
    ''' table; printing, the detail window and help all use it.
    ''' </summary>
    Friend ItemClassID As String

#Region "Comman"

    Private Sub frmBasicItemShow_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

#End Region

    Private Sub frmBasicItemShow_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Single quotes in the table name are doubled so the name stays inside the SQL string
        ' literal.
        ItemClassID = CnnMain.GetSingleValue("Select FItemClassID from t_ItemClass Where FSQLTableName='" & Replace(DataWindow1.UpdateTableName, "'", "''") & "'")
        '物料属性只有详细窗口，没有打开窗口，物料模板调用，会显示打开按钮
        If LCase(DataWindow1.TemplateID) = LCase(ItemClassID) Then
            cmdDetail.Visible = False
        End If

        If Not EasyUser.IsDefaultLanguage Then EasyUser.SetCommandLanguage("Basic.frmBasicItemShow.Menu", C1CommandHolder1)

        If Not EasyUser.Skin Is Nothing Then
            Me.C1CommandDock1.BackColor = EasyUser.Skin.CommandBackColor
            Me.C1ToolBar1.BackColor = EasyUser.Skin.CommandBackColor

            Me.C1CommandHolder1.LookAndFeel = EasyUser.Skin.CommandLookAndFeel
            ' The skin colour replaces the background only while it is still opaque white (ARGB
            ' -1), so a colour set elsewhere is kept.
            If DataWindow1.BackColor.ToArgb = -1 Then
                DataWindow1.BackColor = EasyUser.Skin.ContainerBackColor
            End If
        End If

        '是否使用套打
        cmdUseFormatPrint.Checked = IIf(EasyUser.ReadLocalValue("EasyBase-" & DataWindow1.TemplateID & "-UseFormatPrint", "1") = "1", True, False) '数据窗口模板ID-UseFormatPrint
        ' Shows the requested item once the language, skin and print settings are in place.
        DataWindow1.MoveToRecord(ShowItemID)
    End Sub

#Region "Command"

    Private Sub cmdPreview_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPreview.Click
        ' With format printing checked, the user picks a print format for this item class;
        ' otherwise the data window is previewed directly under the per-template key.
        If cmdUseFormatPrint.Checked Then
            Dim FormatFile As String = EasyPrint.PrintFormatSel(Easy.Win.EasyPrint.PrintTemplateClassEnum.BasicItemBill, ItemClassID, Nothing, Nothing, True)
            ' An empty result means no format was chosen, so nothing is previewed.
            If FormatFile <> "" Then
                Call PrintBasicItem(ItemClassID, DataWindow1.CurDataID, FormatFile, Win.EasyPrint.ExportTypeEnum.Preview, True, "")
            End If
        Else
            EasyPrint.Preview("EasyBase-" & DataWindow1.TemplateID, DataWindow1, DataWindow1.TemplateName) '数据窗口模板ID
        End If
    End Sub

    Private Sub cmdPrint_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPrint.Click
        If cmdUseFormatPrint.Checked Then
            Dim FormatFile As String = EasyPrint.PrintFormatSel(Easy.Win.EasyPrint.PrintTemplateClassEnum.BasicItemBill, ItemClassID, Nothing, Nothing, True)
            If FormatFile <> "" Then
                Call PrintBasicItem(ItemClassID, DataWindow1.CurDataID, FormatFile, Win.EasyPrint.ExportTypeEnum.Print, True, "")
            End If
        Else
            EasyPrint.Print("EasyBase-" & DataWindow1.TemplateID, DataWindow1, DataWindow1.TemplateName, True) '数据窗口模板ID
        End If

    End Sub

    Private Sub cmdUseFormatPrint_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdUseFormatPrint.Click
        cmdUseFormatPrint.Checked = Not cmdUseFormatPrint.Checked
        ' Saves 1 or 0 under the key Load reads; that read defaults to "1", so format printing
        ' stays on until the user turns it off.
        EasyUser.SaveLocalValue("EasyBase-" & DataWindow1.TemplateID & "-UseFormatPrint", IIf(cmdUseFormatPrint.Checked, 1, 0)) '数据窗口模板ID-UseFormatPrint
    End Sub

    Private Sub cmdPrintMenu_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPrintMenu.Click
        ' Runs the same print path as the Print button.
        cmdPrint_Click(cmdPrint, e)
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdDetail_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdDetail.Click
        ' Opens the detail window modally for the same class and item.
        Call BasicItemShow(ItemClassID, ShowItemID, Nothing, True, FormShowConstants.vbModal, Nothing, Nothing, System.Windows.Forms.FormBorderStyle.Sizable)
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdHelp.Click
        Dim Cancel As New EventHandler.CommandClickEventArgs
        Cancel.CommandName = sender.Name
        ' A help handler can set UnDoDefault to skip the built-in help below.
        Call IEventHandler._OnHelpClick(Cancel)
        If Cancel.UnDoDefault Then GoTo ExitProc
        Call EasyUser.Help(Me, "EasyBase", Me.Name, ItemClassID, Me.Text)

ExitProc:
        Cancel = Nothing

    End Sub

#End Region

End Class
