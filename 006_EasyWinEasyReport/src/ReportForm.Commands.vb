Imports C1.Win.C1Command
Imports Easy.Win.EasyWhere

''' <summary>
''' The report window's own commands (menu, toolbar and grid) and the helpers the other parts of
''' the form call.
''' </summary>
Partial Public Class ReportForm
    Inherits System.Windows.Forms.Form

#Region "数据"

    ''' <summary>Reads the report's data again, the way its style (query, procedure, user table) is read.</summary>
    Friend Sub RefreshData()
        Select Case ReportStyle
            Case 1
                RefreshData1(Me)
            Case 2
                RefreshData2(Me)
            Case Else
                RefreshData0(Me)
        End Select
    End Sub

    Private Sub cmdRefresh_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdRefresh.Click
        If UnDoDefault("cmdRefresh") Then Exit Sub
        ' The quick filter bar's values are read first, as the basic-data list reads them; the fixed
        ' initial filter stays, as in CmdSearch.
        If FastFilter1.Visible Then
            If Not FastFilter1.GetValues() Then Exit Sub
            AttachFilterSQL = EasyWhere.WhereString
            AttachFilterSQLHaving = EasyWhere.HavingString
            AttachFilterDescribe = EasyWhere.WhereDepiction
            If FilterSQLInitFixed <> "" Then
                AttachFilterSQL = AttachFilterSQL & IIf(AttachFilterSQL <> "", " And ", "") & FilterSQLInitFixed
                AttachFilterDescribe = AttachFilterDescribe & IIf(AttachFilterDescribe <> "" And FilterDescInitFixed <> "", " 并且 ", "") & FilterDescInitFixed
            End If
        End If
        RefreshData()
    End Sub

    ''' <summary>
    ''' The filter dialog of the report (its parameters and the free conditions); on OK the
    ''' report is read again with the chosen filter and order.
    ''' </summary>
    Friend Sub CmdSearch_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles CmdSearch.Click
        If UnDoDefault("CmdSearch") Then Exit Sub
        Dim QueryID As String = ReportID
        Dim QueryType As Easy.Win.EasyWhere.QueryTypeEnum = Easy.Win.EasyWhere.QueryTypeEnum.Report
        If FilterQueryID <> "" AndAlso Not FilterQueryIDAsAppendFilter Then
            QueryID = FilterQueryID
            QueryType = CType(QueryTypeEnum.FilterQuery, Easy.Win.EasyWhere.QueryTypeEnum)
        End If
        EasyWhere.FilterProjName = FilterProjID
        Dim Ok As Boolean
        If Parameters Is Nothing Then
            Ok = EasyWhere.GetWhere(QueryID, QueryType, FilterParaDescFormat)
        Else
            Ok = EasyWhere.GetWhere(QueryID, QueryType, Parameters, FilterParaDescFormat)
        End If
        If Not Ok Then Exit Sub

        If Not Parameters Is Nothing Then Parameters = EasyWhere.Parameters
        AttachFilterSQL = EasyWhere.WhereString
        AttachFilterSQLHaving = EasyWhere.HavingString
        AttachFilterDescribe = EasyWhere.WhereDepiction
        AttachOrderBySQL = EasyWhere.OrderByString
        AttachOrderByDescribe = EasyWhere.OrderByDepiction
        ' The fixed initial filter always stays.
        If FilterSQLInitFixed <> "" Then
            AttachFilterSQL = AttachFilterSQL & IIf(AttachFilterSQL <> "", " And ", "") & FilterSQLInitFixed
            AttachFilterDescribe = AttachFilterDescribe & IIf(AttachFilterDescribe <> "" And FilterDescInitFixed <> "", " 并且 ", "") & FilterDescInitFixed
        End If
        If FastFilter1.Visible Then FastFilter1.SetValues()
        RefreshData()
    End Sub

    Private Sub cmdLevelGroup_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdLevelGroup.Click
        cmdLevelGroup.Pressed = Not cmdLevelGroup.Pressed
        RefreshData()
    End Sub

    ''' <summary>
    ''' Brings a related report opened from this one up to the current row: the window is closed
    ''' and opened again with the filters and parameters of the row (OpenRelReport).
    ''' </summary>
    Private Sub RefreshSynForm(ByVal Form As ReportForm, ByVal RelForm As Object)
        For Each c As C1Command In Form.C1CommandHolder1.Commands
            If c.UserData Is RelForm Then
                CType(RelForm, Form).Close()
                c.UserData = Nothing
                Form.OpenRelReport(c)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>A related report window was closed: its command forgets it.</summary>
    Private Sub RelFormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        For Each c As C1Command In C1CommandHolder1.Commands
            If c.UserData Is sender Then c.UserData = Nothing
        Next
    End Sub

    Friend Sub OpenRelReport(ByVal RelReportCommand As C1.Win.C1Command.C1Command)
        ' The category is "RelReport:<report ID><tab><condition>"; the condition is checked on
        ' the current row.
        Dim Define As String = Mid(RelReportCommand.Category, 11)
        Dim Condition As String = EasyFC.GetSubString(Define, vbTab, 2)
        If Condition <> "" AndAlso Grid.Rows.Count > 0 Then
            If Not Grid.GetExpressionValue(EasyWhere.SetSysPara(Condition), Grid.Row) Then Exit Sub
        End If
        OpenRelReport(RelReportCommand, EasyFC.GetSubString(Define, vbTab, 1))
    End Sub

#End Region

    ''' <summary>The SQL operator for a parameter's operator name (大于, 包括, ...); a symbol is kept as it is.</summary>
    Private Function GetOperater(ByVal Name As String) As String
        Select Case Trim(Name)
            Case "大于" : Return ">"
            Case "小于" : Return "<"
            Case "大于等于" : Return ">="
            Case "小于等于" : Return "<="
            Case "等于", "" : Return "="
            Case "不等于" : Return "<>"
            Case "相似" : Return " Like "
            Case "不相似" : Return " Not Like "
            Case "包括" : Return " In "
            Case "不包括" : Return " Not In "
            Case Else : Return " " & Trim(Name) & " "
        End Select
    End Function

#Region "打印"

    ''' <summary>
    ''' The print and export permission of the report: cmdPrint's category holds an expression on
    ''' the current row and the message shown when it is false.
    ''' </summary>
    Private Function CheckPrintEnabled() As Boolean
        Dim Expression As String = EasyFC.GetSubString(cmdPrint.Category, vbTab, 1)
        If Expression <> "" Then
            If Not Grid.GetExpressionValue(EasyWhere.SetSysPara(Expression), Grid.Row) Then
                Dim Prompt As String = EasyFC.GetSubString(cmdPrint.Category, vbTab, 2)
                If Prompt <> "" Then MsgBox(Prompt, MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>The grid printed under the report title, with the filter as the subtitle.</summary>
    Private Sub cmdPreview_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPreview.Click
        If CheckPrintEnabled() = False Then Exit Sub
        If UnDoDefault("cmdPreview") Then Exit Sub
        EasyPrint.Preview("EasyReport-" & ReportID, Grid, lblReportTitle.Text, lblFilterDesc.Text, Nothing, Nothing, Nothing, Nothing, Nothing)
    End Sub

    Private Sub cmdPrint_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdPrint.Click
        If CheckPrintEnabled() = False Then Exit Sub
        If UnDoDefault("cmdPrint") Then Exit Sub
        EasyPrint.Print("EasyReport-" & ReportID, Grid, lblReportTitle.Text, lblFilterDesc.Text, Nothing, Nothing, Nothing, Nothing, Nothing, True)
    End Sub

#End Region

#Region "视图"

    Private Sub cmdShowTree_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdShowTree.Click
        cmdShowTree.Pressed = Not cmdShowTree.Pressed
        PanelBasic.Visible = cmdShowTree.Pressed
        Splitter1.Visible = PanelBasic.Visible
        EasyUser.SaveLocalValue("EasyReport-" & ReportID & "-ShowTree", IIf(cmdShowTree.Pressed, "1", "0"))
    End Sub

    Private Sub cmdShowToolbar_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdShowToolbar.Click
        cmdShowToolbar.Checked = Not cmdShowToolbar.Checked
        C1CommandDock1.Visible = cmdShowToolbar.Checked
        EasyUser.SaveLocalValue("EasyReport-" & ReportID & "-ShowToolbar", IIf(cmdShowToolbar.Checked, "1", "0"))
    End Sub

    Private Sub cmdShowStatusBar_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdShowStatusBar.Click
        cmdShowStatusBar.Checked = Not cmdShowStatusBar.Checked
        StatusStrip1.Visible = cmdShowStatusBar.Checked
        EasyUser.SaveLocalValue("EasyReport-" & ReportID & "-ShowStatusBar", IIf(cmdShowStatusBar.Checked, "1", "0"))
    End Sub

    ''' <summary>The grid's columns (captions, widths, footers, formats) set by the user and saved for the report.</summary>
    Private Sub cmdGridSet_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdGridSet.Click
        If Not AllowSetGrid Then Exit Sub
        EasyUser.GridSet(Grid, "EasyReport-" & ReportID & IIf(AttachDynID <> "", "-", "") & AttachDynID, AllowSetGridColFooter, AllowSetGridColCaption, True, AllowSetGridColFormat)
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdHelp.Click
        Dim Args As New EventHandler.CommandClickEventArgs
        Args._ReportID = ReportID
        Args._CommandName = "cmdHelp"
        IEventHandler._OnHelpClick(Me, Args)
        If Not Args.UnDoDefault Then EasyUser.Help(Me, "EasyReport", Me.Name, ReportID, Me.Text)
    End Sub

    Private Sub cmdAbout_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdAbout.Click
        Dim Args As New EventHandler.CommandClickEventArgs
        Args._ReportID = ReportID
        Args._CommandName = "cmdAbout"
        IEventHandler._OnAboutClick(Me, Args)
        If Not Args.UnDoDefault Then
            Dim dlg As New FrmAbout
            dlg.ShowDialog()
            dlg.Dispose()
        End If
    End Sub

#End Region

#Region "表格"

    ''' <summary>
    ''' With 选择行合计 on, the status bar shows the sums of the selected rows: of the column set
    ''' in frmSumSelectionNumSet (the command's UserData), else of every visible numeric column.
    ''' </summary>
    Private Sub Grid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid.Click
        If Not (cmdSumSelectionNum.Visible AndAlso cmdSumSelectionNum.Checked) Then Exit Sub
        Dim Text As String = ""
        For c As Integer = 0 To Grid.Cols.Count - 1
            Dim Col As EasyGrid.Column = Grid.Cols(c)
            If Not TypeOf cmdSumSelectionNum.UserData Is String OrElse cmdSumSelectionNum.UserData = "" Then
                If Not Col.Visible OrElse Col.FieldType <> EasyGrid.Column.FieldTypeEnum.Numeric Then Continue For
            ElseIf String.Compare(Col.Name, cmdSumSelectionNum.UserData, True) <> 0 Then
                Continue For
            End If
            Dim Sum As Double = 0, n As Integer = 0
            For r As Integer = 0 To Grid.Rows.Count - 1
                If Grid.Rows(r).Selected Then
                    Sum += Val(Grid.Item(r, c) & "")
                    n += 1
                End If
            Next
            If n = 0 Then Exit Sub
            Text = Text & IIf(Text = "", "", "  ") & Col.Caption & ":" & Sum
        Next
        tsSum.Text = IIf(Text = "", "", EasyUser.GetLanguageText("Report.frmReport.StatusBar.tsSum", "选择行合计 ") & Text)
    End Sub

    Private Sub Grid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid.DoubleClick
        If Grid.Row < 0 Then Exit Sub
        Dim Args As New EventHandler.GridDoubleClickEventArgs
        Args._ReportID = ReportID
        Args._ReportGrid = Grid
        IEventHandler._GridDoubleClick(Me, Args)
        If Args.UnDoDefault Then Exit Sub
        If DblClickRelReport IsNot Nothing Then
            OpenRelReport(DblClickRelReport)
            Exit Sub
        End If
        cmdOpenData_Click(cmdOpenData, Nothing)
    End Sub

    ''' <summary>The related report a double-click on a row opens (t_r_relreports.FDblClickActive).</summary>
    Private DblClickRelReport As C1Command

    ''' <summary>
    ''' 查看单据: the bill (FBillType, FBillID) or basic item (FItemClassID, FID) of the current row,
    ''' when the report's query returns those columns.
    ''' </summary>
    Private Sub cmdOpenData_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdOpenData.Click
        If Grid.Row < 0 Then Exit Sub
        If UnDoDefault("cmdOpenData") Then Exit Sub
        If Grid.Cols.IndexOf("FBillType", False) >= 0 AndAlso Grid.Item(Nothing, "FBillType") & "" <> "" AndAlso _
            Grid.Cols.IndexOf("FBillID", False) >= 0 AndAlso Val(Grid.Item(Nothing, "FBillID") & "") > 0 Then
            MiriBex.ShowBill(Grid.Item(Nothing, "FBillType"), Easy.Win.MiriBex.FormShowConstants.vbModeless, Easy.Win.MiriBex.OperateModeEnum.Brow, CInt(Val(Grid.Item(Nothing, "FBillID"))))
        ElseIf Grid.Cols.IndexOf("FItemClassID", False) >= 0 AndAlso Grid.Item(Nothing, "FItemClassID") & "" <> "" AndAlso _
            Grid.Cols.IndexOf("FID", False) >= 0 AndAlso Val(Grid.Item(Nothing, "FID") & "") > 0 Then
            EasyBase.BasicItemEdit(Grid.Item(Nothing, "FItemClassID"), CInt(Val(Grid.Item(Nothing, "FID"))), , False)
        End If
    End Sub

    ''' <summary>
    ''' A command designed for the report (t_r_command.FCommandDefined, tab-separated as for
    ''' bills): 1 opens a bill of the row, 8 another report, 11 a bill list, 12 a custom data
    ''' list; texts in the definition may use the row's fields ([Field]) and the parameters.
    ''' </summary>
    Private Sub DoCommandClass(ByVal ReportID As String, ByVal Form As ReportForm, ByVal Grid As EasyGrid, ByVal Command As C1Command, ByVal CommandName As String, ByVal CommandClass As Integer)
        Dim Define As String = EasyFC.IsNull(CnnMain.GetSingleValue("Select FCommandDefined from t_r_command Where FReportID='" & Replace(ReportID, "'", "''") & "' And FCommandName='" & Replace(CommandName, "'", "''") & "'"), "", "", False)
        Dim Filter As String
        Select Case CommandClass
            Case 1 '打开设定的单据
                Dim KeyField As String = EasyFC.GetSubString(Define, vbTab, 2)
                If KeyField = "" Then KeyField = "FBillID"
                If Grid.Row < 0 OrElse Grid.Cols.IndexOf(KeyField) < 0 Then Exit Sub
                MiriBex.ShowBill(EasyFC.GetSubString(Define, vbTab, 1), Easy.Win.MiriBex.FormShowConstants.vbModeless, Easy.Win.MiriBex.OperateModeEnum.Brow, CInt(Val(Grid.Item(Nothing, KeyField) & "")))
            Case 8 '打开设定的报表
                Filter = EasyFC.GetSubString(Define, vbTab, 3)
                If Filter <> "" Then Filter = EasyWhere.SetSysPara(SetRelReportInitFilter(Filter, Parameters, Grid, AttachFilterSQL))
                ShowReport(EasyFC.GetSubString(Define, vbTab, 1), FormShowConstants.vbModeless, IIf(Filter = "", RetrieveAfterOpenEnum.None, RetrieveAfterOpenEnum.NotShowFilterDialog), , , Filter, , , , , , , , Me)
            Case 11 '打开设定模板的单据列表
                Filter = EasyFC.GetSubString(Define, vbTab, 3)
                If Filter <> "" Then Filter = EasyWhere.SetSysPara(SetRelReportInitFilter(Filter, Parameters, Grid, AttachFilterSQL))
                MiriBex.BillList(Easy.Win.MiriBex.FormShowConstants.vbModal, EasyFC.GetSubString(Define, vbTab, 1), Filter, IIf(EasyFC.GetSubString(Define, vbTab, 2) = "", "列表", EasyFC.GetSubString(Define, vbTab, 2)), Easy.Win.MiriBex.RetrieveAfterOpenEnum.NotShowFilterDialog)
                If EasyFC.GetSubString(Define, vbTab, 4) = "1" Then RefreshData()
            Case 12 '打开设定模板的自定义数据列表
                Filter = EasyFC.GetSubString(Define, vbTab, 3)
                If Filter <> "" Then Filter = EasyWhere.SetSysPara(SetRelReportInitFilter(Filter, Parameters, Grid, AttachFilterSQL))
                MiriBex.CustomDataList(Easy.Win.MiriBex.FormShowConstants.vbModal, EasyFC.GetSubString(Define, vbTab, 1), Filter)
                If EasyFC.GetSubString(Define, vbTab, 5) = "1" Then RefreshData()
        End Select
    End Sub

#End Region

End Class
