Imports System.Windows.Forms
Imports Easy.Win.EasyPrint
Imports C1.Win.C1Command

''' <summary>
''' What the bills share: the connections, user and shell panels the program hands in through
''' MiriBex (ConnectionMain, ConnectionAccount, UserID, MdiParent, the status panels), the event
''' hub, and the helpers the MiriBex class and the bill windows call.
''' </summary>
Module ModMain

    '主库数据库连接
    Public CnnMain As EasyDBConnection
    '帐套数据库连接；与CnnMain不是同一连接时为历史帐套，不能修改数据
    Public CnnAccount As EasyDBConnection
    Public UserID As Integer
    ''' <summary>
    ''' The folder of the running program, without a trailing separator.
    ''' </summary>
    Public AppPath As String = Application.StartupPath
    'EventHandler
    Public IEventHandler As New EventHandler
    '主窗体：为Form时单据窗体作为其MDI子窗体，否则作为单据窗体的Owner
    Public MdiParent As Object
    '主程序状态栏
    Public StatusBarStatePanel As ToolStripStatusLabel
    Public StatusBarHelpPanel As ToolStripStatusLabel
    ''' <summary>
    ''' True while a batch (check, print, void ... of many bills) runs, so handlers can keep quiet.
    ''' </summary>
    Public BatchProcessing As Boolean
    ''' <summary>
    ''' Set by the bill commands to tell the caller whether the last one succeeded.
    ''' </summary>
    Public ExecuteSucceed As Boolean

#Region "单据命令"
    ''' <summary>
    ''' Applies the commands defined for the template (t_m_Command) to the bill form: the standard
    ''' commands get their text, shortcut, use and rule (Category: state command, class, enabled
    ''' expression, disabled prompt, visible expression, tab separated), and the template's own
    ''' commands are added to the menu and toolbar. Commands the user may not run are hidden.
    ''' </summary>
    Public Sub LoadCommand(ByVal Form As BillManagerForm, ByVal TemplateID As String)
        Dim dt As DataTable = CnnMain.GetDataTable("Select * from t_m_Command Where FTemplateID='" & Replace(TemplateID, "'", "''") & "' Order By FIndex")
        Dim dr As DataRow
        Dim Cmd As C1Command
        Dim Commands As New Commands
        Commands.Form = Form
        Dim Added As New List(Of C1Command)
        For Each dr In dt.Rows
            Dim CommandName As String = EasyFC.IsNull(dr("FCommandName"), "", "")
            If CommandName = "" Then Continue For
            Cmd = ModCommand.C1Command(Form, CommandName)
            Dim MenuText As String = EasyFC.IsNull(dr("FMenuText"), "", "")
            Dim CommandText As String = EasyFC.IsNull(dr("FCommandText"), "", "")
            Dim ButtonText As String = EasyFC.IsNull(dr("FButtonText"), "", "")
            If CommandText = "" Then CommandText = IIf(MenuText <> "", MenuText, ButtonText)
            If Cmd Is Nothing Then
                ' The template's own command: it goes into the menu it names (FInMenuBar is the
                ' index of a main menu) and, when it has button text, onto the toolbar.
                If Not CBool(EasyFC.IsNull(dr("FUsed"), False, "")) Then Continue For
                Dim MenuIndex As Integer = CInt(EasyFC.IsNull(dr("FInMenuBar"), 0, ""))
                If MenuIndex < 0 OrElse MenuIndex >= Form.C1MainMenu1.CommandLinks.Count OrElse Not TypeOf Form.C1MainMenu1.CommandLinks(MenuIndex).Command Is C1CommandMenu Then MenuIndex = 0
                Dim InMenu As C1CommandMenu = CType(Form.C1MainMenu1.CommandLinks(MenuIndex).Command, C1CommandMenu)
                Dim MenuPos As Integer = Math.Max(0, Math.Min(CInt(EasyFC.IsNull(dr("FMenuIndex"), 0, "")), InMenu.CommandLinks.Count))
                Dim ButtonPos As Integer = Math.Max(0, Math.Min(CInt(EasyFC.IsNull(dr("FButtonIndex"), 0, "")), Form.C1ToolBar1.CommandLinks.Count))
                ' Commands given the same place keep their order (FIndex): each goes after those put there before it.
                Do While MenuPos < InMenu.CommandLinks.Count AndAlso Added.Contains(InMenu.CommandLinks(MenuPos).Command)
                    MenuPos += 1
                Loop
                Do While ButtonPos < Form.C1ToolBar1.CommandLinks.Count AndAlso Added.Contains(Form.C1ToolBar1.CommandLinks(ButtonPos).Command)
                    ButtonPos += 1
                Loop
                Commands.AddCommand(InMenu, CommandName, IIf(MenuText <> "", MenuText, CommandText), MenuPos, CBool(EasyFC.IsNull(dr("FMenuDelimiter"), False, "")), _
                    IIf(ButtonText <> "", ButtonText, Nothing), EasyFC.IsNull(dr("FToolTipText"), "", ""), ButtonPos, CBool(EasyFC.IsNull(dr("FButtonDelimiter"), False, "")), _
                    Nothing, CInt(EasyFC.IsNull(dr("FShortCut"), 0, "")), Nothing, EasyFC.IsNull(dr("FStateCommandName"), "", ""))
                Cmd = ModCommand.C1Command(Form, CommandName)
                Added.Add(Cmd)
            Else
                If CommandText <> "" Then Cmd.Text = CommandText
                If CInt(EasyFC.IsNull(dr("FShortCut"), 0, "")) <> 0 Then Cmd.Shortcut = CInt(dr("FShortCut"))
                Cmd.UserData = CBool(EasyFC.IsNull(dr("FUsed"), False, ""))
                Cmd.Visible = CBool(Cmd.UserData)
            End If
            If Cmd Is Nothing Then Continue For
            Dim tip As String = EasyFC.IsNull(dr("FToolTipText"), "", "")
            If tip <> "" Then Cmd.ToolTipText = tip
            ' Fields 3 and 4 are what the check, void and delete rules read.
            Cmd.Category = EasyFC.IsNull(dr("FStateCommandName"), "", "") & vbTab & EasyFC.IsNull(dr("FCommandClass"), 0, "") & vbTab & _
                EasyFC.IsNull(dr("FEnabledExpress"), "", "") & vbTab & EasyFC.IsNull(dr("FDisabledPrompt"), "", "") & vbTab & EasyFC.IsNull(dr("FVisibleExpress"), "", "")
            If CBool(EasyFC.IsNull(dr("FProtect"), False, "")) AndAlso Not EasyUser.CheckEnabled(EasyFC.IsNull(dr("FDoableUsers"), "", ""), 0) Then
                Cmd.Visible = False
                Cmd.Enabled = False
            End If
        Next
        dt.Dispose()
    End Sub
#End Region

#Region "关联单据"
    ''' <summary>
    ''' Whether a bill of another template was made from (refers to) bill BillID of TemplateID. The
    ''' first such template and its name come back in RelationTemplateID and RelationDataName.
    ''' Bills of the templates in ExcludeBillType, and voided bills unless IncludeDisabled, do not
    ''' count.
    ''' </summary>
    Public Function IsHaveRelationBill(ByVal TemplateID As String, ByVal BillID As Integer, _
        Optional ByRef RelationTemplateID As String = "", _
        Optional ByRef RelationDataName As String = "", _
        Optional ByVal IncludeDisabled As Boolean = False, _
        Optional ByVal ExcludeBillType() As String = Nothing) As Boolean
        Dim TableName As String = CnnMain.GetSingleValue("Select FUpdateTableName from t_m_form Where FTemplateID='" & Replace(TemplateID, "'", "''") & "'") & ""
        Dim Exclude As String = ""
        If ExcludeBillType IsNot Nothing Then
            For Each s As String In ExcludeBillType
                If s <> "" Then Exclude &= IIf(Exclude <> "", ",", "") & "'" & Replace(s, "'", "''") & "'"
            Next
        End If
        Return ModFunctionLibs.IsHaveRelationBillInTable(TemplateID, TableName, BillID, RelationTemplateID, RelationDataName, IncludeDisabled, Exclude)
    End Function
#End Region

#Region "导入"
    ''' <summary>
    ''' Imports bills of TemplateID from an Excel sheet into the grid named DefaultGridName (the
    ''' bill's main grid when empty) of a new bill window.
    ''' </summary>
    Public Sub ImportData(ByVal TemplateID As String, Optional ByVal DefaultGridName As String = "")
        Dim Form As Windows.Forms.Form = ModFunctionLibs.ShowBill(TemplateID, FormShowConstants.vbModeless, OperateModeEnum.Add)
        If Not TypeOf Form Is BillManagerForm Then Exit Sub
        Dim dw As BillDataWindow = CType(Form, BillManagerForm).DataWindow1
        If dw.OperateMode = OperateModeEnum.Brow Then
            If Not dw.AddNew() Then Exit Sub
        End If
        Dim Dlg As New frmImportGridData
        Dlg.dw = dw
        Dlg.GridName = DefaultGridName
        Dlg.ShowDialog()
        Dlg.Dispose()
    End Sub

    ''' <summary>
    ''' Imports rows of an Excel sheet into Grid. TargetColCaptions lists the target columns'
    ''' captions ("|" separated); TargetColNames, when given, the same columns' names.
    ''' </summary>
    Public Sub ImportGridData(ByVal Grid As EasyGrid, ByVal TargetColCaptions As String, ByVal TargetColNames As String)
        Dim Dlg As New frmImportGridData2
        Dlg.Grid = Grid
        Dlg.ColCaptionList = TargetColCaptions
        Dlg.ColNameList = TargetColNames
        Dlg.DataName = IIf(Grid.Name = "", Grid.UpdateTableName, Grid.Name)
        Dlg.ShowDialog()
        Dlg.Dispose()
    End Sub
#End Region

#Region "打印"
    ''' <summary>
    ''' The data window of print format FormatID of class Class for ParentID (the template), laid
    ''' out as designed, on a hidden form. The caller fills it (SetPrintData) and hands it to
    ''' EasyPrint; it disposes it through dw.ParentForm.
    ''' </summary>
    Public Function GetPrintDataWindow(ByVal [Class] As PrintTemplateClassEnum, ByVal ParentID As String, ByVal FormatID As String) As DataWindow
        Dim f As New Win.EasyReport.FormatPrintForm
        ModDW.LoadPrintTemplate(f.DataWindow1, [Class], ParentID, FormatID)
        Return f.DataWindow1
    End Function

    ''' <summary>
    ''' The data window of a print format that belongs to no template (class Other).
    ''' </summary>
    Public Function GetCustomPrintDataWindow(ByVal FormatID As String) As DataWindow
        Return GetPrintDataWindow(PrintTemplateClassEnum.Other, "", FormatID)
    End Function

    ''' <summary>
    ''' Writes the bill on Form to a PDF file through print format FormatID.
    ''' </summary>
    Public Function ExportToPDF(ByVal Form As BillManagerForm, ByVal FormatID As String, ByVal ShowSaveAsDialog As Boolean, ByVal FileName As String) As Boolean
        If FormatID = "" Then
            FormatID = EasyPrint.PrintFormatSel(PrintTemplateClassEnum.Bill, Form.TemplateID, True, Nothing, Nothing, False)
        End If
        If FormatID = "" Then Return False
        ModFunctionLibs.PrintBill(Form, FormatID, ExportTypeEnum.PDF, ShowSaveAsDialog, FileName)
        Return True
    End Function

    ''' <summary>
    ''' Copies grid row r into label slot l of a print row: column F goes to "F.l" where the print
    ''' table has such a column.
    ''' </summary>
    Public Sub SetLabelPrintData(ByVal row As DataRow, ByVal Grid As EasyGrid, ByVal r As Integer, ByVal l As Integer)
        Dim i As Integer
        For i = 0 To Grid.Cols.Count - 1
            If row.Table.Columns.IndexOf(Grid.Cols(i).FieldName & "." & l) >= 0 Then
                row(Grid.Cols(i).FieldName & "." & l) = Grid.Item(r, i)
            ElseIf l = 1 AndAlso row.Table.Columns.IndexOf(Grid.Cols(i).FieldName) >= 0 Then
                row(Grid.Cols(i).FieldName) = Grid.Item(r, i)
            End If
        Next
    End Sub
#End Region

End Module
