' Starts the warehouse program and holds the application-level logic that the shared library
' objects call back into. Main sets the login options and signs the user in. It then hands the
' main connection, the account connection and the user ID to each library object, runs the start
' script, shows the main form modally and runs the exit script once that form closes. Everything
' else is an event handler attached through the WithEvents fields. Most of that logic centres on
' CheckBill: checking one writes a linked LossBill, the After handlers keep that loss bill in
' step, and the LossBill Before handlers refuse direct changes to it.
Imports Easy.Win.MainMenu
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyUser
Imports Easy.Win.MiriBex
Imports Easy.Win.EasyReport
Imports Easy.Win.EasyPrint
Imports Easy.Win
Imports Easy.Win.EasyWhere

''' <summary>
''' Members here are shared across the process. Main fills Cnn, CnnAccount and UserID before the
''' main form opens, so every handler below assumes a successful login.
''' </summary>
Module ModMain

    ''' <summary>
    ''' Main database connection taken from the login. Handlers query through its GetSingleValue,
    ''' GetDataTable and Execute, and CreateCommand builds parameterised commands on it and its
    ''' current transaction.
    ''' </summary>
    Public Cnn As EasyDBConnection
    ''' <summary>
    ''' Account connection from the login, handed to the library objects alongside Cnn.
    ''' </summary>
    Public CnnAccount As EasyDBConnection
    ''' <summary>
    ''' These library instances are created when the module loads, so their EventHandler objects
    ''' already exist when the WithEvents fields below are initialised.
    ''' </summary>
    Public EasyUser As New Easy.Win.EasyUser.EasyUser
    Public EasyBase As New Easy.Win.EasyBase.EasyBase
    Public MiriBex As New Easy.Win.MiriBex.MiriBex
    Public EasyWhere As New Easy.Win.EasyWhere.EasyWhere
    Public EasyReport As New Easy.Win.EasyReport.EasyReport
    Public EasyPrint As New Easy.Win.EasyPrint.EasyPrint
    ''' <summary>
    ''' Each WithEvents field is initialised from the matching instance's EventHandler. Module field
    ''' initialisers run in textual order, so the instance fields above must stay above these. The
    ''' Handles clauses on the methods below attach to these fields.
    ''' </summary>
    Public WithEvents BillEvent As Easy.Win.MiriBex.EventHandler = MiriBex.EventHandler
    Public WithEvents ReportEvent As Easy.Win.EasyReport.EventHandler = EasyReport.EventHandler
    Public WithEvents UserEvent As Easy.Win.EasyUser.EventHandler = EasyUser.EventHandler
    Public WithEvents BaseEvent As Easy.Win.EasyBase.EventHandler = EasyBase.EventHandler
    ''' <summary>
    ''' Login user ID, copied into every library object in Main.
    ''' </summary>
    Public UserID As Integer
    ''' <summary>
    ''' Supplies GetChineseSpell for the FName_Spell handlers and is exposed to scripts as "EasyFc".
    ''' </summary>
    Public EasyFc As Easy.Win.EasyFC = New Easy.Win.EasyFC
    Public EasyMenu As New Easy.Win.MainMenu.EasyMenu
    ''' <summary>
    ''' Private, so menu commands are handled only by MenuEvent_CommandClick in this module.
    ''' </summary>
    Private WithEvents MenuEvent As Easy.Win.MainMenu.EventHandler = EasyMenu.EventHandler
    ''' <summary>
    ''' Kept at module level so OpenHelp can pass the running main form to EasyUser.Help.
    ''' </summary>
    Public frmMain As frmMain

    ''' <summary>
    ''' Entry point. The EasyUser options must be set before Login(True). If Login returns False,
    ''' Main ends without opening any form and the program exits.
    ''' </summary>
    Sub Main()
        EasyUser.LoginFormText = "仓库管理系统"
        EasyUser.ProgramName = "中易通用仓库管理系统"
        EasyUser.SoftKey = "通用仓库管理"
        EasyUser.UKey = "UKEY_PLACEHOLDER"
        EasyUser.TryDays = 60
        EasyUser.TryAdvancePromptDays = 10
        EasyUser.ProgramVersion = "2018.3.5"
        EasyUser.AccountAction = True
        ' This database name must match the one UserEvent_ConnectDBError passes to InstallDB.
        EasyUser.DBName = "EasyStockMgr"
        EasyUser.StandAloneBySN = True
        EasyUser.ClientNameShow = False
        EasyUser.RegisterDateShow = True
        EasyUser.ScriptEnable = True
        ' After a successful login, every connection and user ID is pushed into the library
        ' objects before any form exists, so no library event can fire on an unconfigured object.
        If EasyUser.Login(True) Then
            Cnn = EasyUser.Connection
            CnnAccount = EasyUser.ConnectionAccount
            UserID = EasyUser.LoginUserID
            EasyBase.ConnectionMain = Cnn
            EasyBase.ConnectionAccount = CnnAccount
            EasyBase.UserID = UserID
            MiriBex.ConnectionMain = Cnn
            MiriBex.ConnectionAccount = CnnAccount
            MiriBex.UserID = UserID
            EasyWhere.ConnectionMain = Cnn
            EasyWhere.ConnectionAccount = CnnAccount
            EasyWhere.UserID = UserID
            EasyReport.ConnectionMain = Cnn
            EasyReport.ConnectionAccount = CnnAccount
            EasyReport.UserID = UserID
            ' EasyPrint and EasyMenu receive only the main connection, not the account connection.
            EasyPrint.Connection = Cnn
            EasyPrint.UserID = UserID
            EasyMenu.UserID = UserID
            EasyMenu.Connection = Cnn
            ' The start script runs after all wiring, so scripts see configured objects. The exit
            ' script runs only after ShowDialog returns, when the main form closes.
            EasyUser.RunApplicationStartScript()
            frmMain = New frmMain
            frmMain.Text = EasyUser.ProgramName
            frmMain.ShowDialog()
            EasyUser.RunApplicationExitScript()
        End If
    End Sub

    ''' <summary>
    ''' Keeps FName_Spell in step while a base item is edited. For item classes "02" and "04" the
    ''' trigger is FName; for "05" and "06" it is FShortName. The new text goes through
    ''' EasyFC.GetChineseSpell and the result is written to the editor. Any other class or field
    ''' leaves FName_Spell untouched.
    ''' </summary>
    Private Sub BaseEvent_BasicItemPropChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyBase.EventHandler.BasicItemPropChangedEventArgs) Handles BaseEvent.BasicItemPropChanged
        Dim strItemClassID As String = e.ItemClassID
        Select Case strItemClassID
            Case "02"
                Select Case e.FieldName
                    Case "FName"
                        e.DataEditor.ItemValue("FName_Spell") = EasyFC.GetChineseSpell(e.NewValue)
                End Select
            Case "04"
                Select Case e.FieldName
                    Case "FName"
                        e.DataEditor.ItemValue("FName_Spell") = EasyFC.GetChineseSpell(e.NewValue)
                End Select
            Case "05"
                Select Case e.FieldName
                    Case "FShortName"
                        e.DataEditor.ItemValue("FName_Spell") = EasyFC.GetChineseSpell(e.NewValue)
                End Select
            Case "06"
                Select Case e.FieldName
                    Case "FShortName"
                        e.DataEditor.ItemValue("FName_Spell") = EasyFC.GetChineseSpell(e.NewValue)
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Runs after each imported base item and fills FName_Spell only where it is still blank. The
    ''' tables are t_Employee for "02", Base_Materiel for "04", Base_Provider for "05" and
    ''' Base_Client for "06". The spelling comes from the same fields the edit handler uses.
    ''' </summary>
    Private Sub BaseEvent_OnImportBasicDataItemComplete(ByVal sender As Object, ByVal e As Easy.Win.EasyBase.EventHandler.OnImportBasicDataItemCompleteEventArgs) Handles BaseEvent.OnImportBasicDataItemComplete
        Dim strItemClassID As String = e.ItemClassID
        Select Case strItemClassID
            Case "02"
                ' isnull maps a NULL spelling to '', so NULL and empty both count as missing, and
                ' an imported non-empty spelling is never overwritten.
                If Cnn.GetSingleValue("Select isnull(FName_Spell,'') from t_Employee Where FID=" & e.ItemID) = "" Then
                    ' The spelling travels as @p0 through CreateCommand, so it runs on Cnn's
                    ' current transaction. The item ID is joined into the SQL text.
                    Using comm As SqlClient.SqlCommand = CreateCommand("Update t_Employee set FName_Spell=@p0 Where FID=" & e.ItemID, EasyFC.GetChineseSpell(Cnn.GetSingleValue("Select FName from t_Employee Where FID=" & e.ItemID)))
                        comm.ExecuteNonQuery()
                    End Using
                End If
            Case "04"
                If Cnn.GetSingleValue("Select isnull(FName_Spell,'') from Base_Materiel Where FID=" & e.ItemID) = "" Then
                    Using comm As SqlClient.SqlCommand = CreateCommand("Update Base_Materiel set FName_Spell=@p0 Where FID=" & e.ItemID, EasyFC.GetChineseSpell(Cnn.GetSingleValue("Select FName from Base_Materiel Where FID=" & e.ItemID)))
                        comm.ExecuteNonQuery()
                    End Using
                End If
            Case "05"
                If Cnn.GetSingleValue("Select isnull(FName_Spell,'') from Base_Provider Where FID=" & e.ItemID) = "" Then
                    ' For providers and clients, a blank short name is first copied from FName,
                    ' because the spelling below is read from FShortName. If the two steps were
                    ' swapped, the spelling would be computed from an empty short name.
                    If Cnn.GetSingleValue("Select isnull(FShortName,'') from Base_Provider Where FID=" & e.ItemID) = "" Then
                        Cnn.Execute("Update Base_Provider set FShortName=FName Where FID=" & e.ItemID)
                    End If
                    Using comm As SqlClient.SqlCommand = CreateCommand("Update Base_Provider set FName_Spell=@p0 Where FID=" & e.ItemID, EasyFC.GetChineseSpell(Cnn.GetSingleValue("Select FShortName from Base_Provider Where FID=" & e.ItemID)))
                        comm.ExecuteNonQuery()
                    End Using
                End If
            Case "06"
                If Cnn.GetSingleValue("Select isnull(FName_Spell,'') from Base_Client Where FID=" & e.ItemID) = "" Then
                    If Cnn.GetSingleValue("Select isnull(FShortName,'') from Base_Client Where FID=" & e.ItemID) = "" Then
                        Cnn.Execute("Update Base_Client set FShortName=FName Where FID=" & e.ItemID)
                    End If
                    Using comm As SqlClient.SqlCommand = CreateCommand("Update Base_Client set FName_Spell=@p0 Where FID=" & e.ItemID, EasyFC.GetChineseSpell(Cnn.GetSingleValue("Select FShortName from Base_Client Where FID=" & e.ItemID)))
                        comm.ExecuteNonQuery()
                    End Using
                End If
        End Select
    End Sub

    Friend Function CreateCommand(ByVal strSql As String, ByVal ParamArray values() As Object) As SqlClient.SqlCommand
        Cnn.Open()
        Dim comm As New SqlClient.SqlCommand(strSql, Cnn.Connection)
        comm.Transaction = Cnn.Transaction
        For intIndex As Integer = 0 To values.Length - 1
            ' A Nothing argument is replaced by DBNull.Value so the parameter is sent as SQL NULL.
            comm.Parameters.AddWithValue("@p" & intIndex, If(values(intIndex), DBNull.Value))
        Next
        Return comm
    End Function

    ''' <summary>
    ''' Dir returns an empty string when the help file is missing beside the executable. In that
    ''' case help falls back to EasyUser.Help, owned by frmMain. Every help-click handler in this
    ''' module routes here.
    ''' </summary>
    Public Sub OpenHelp()
        If Dir(Application.StartupPath & "\通用仓库管理系统帮助.chm") <> "" Then
            System.Diagnostics.Process.Start(Application.StartupPath & "\通用仓库管理系统帮助.chm")
        Else
            EasyUser.Help(frmMain, EasyUser.ProgramName)
        End If
    End Sub

    ''' <summary>
    ''' UnDoDefault = True suppresses the library's own help action, so only OpenHelp runs. The
    ''' bill, report and user help handlers below do the same.
    ''' </summary>
    Private Sub BaseEvent_OnHelpClick(ByVal sender As Object, ByVal e As Easy.Win.EasyBase.EventHandler.CommandClickEventArgs) Handles BaseEvent.OnHelpClick
        e.UnDoDefault = True
        OpenHelp()
    End Sub

    ''' <summary>
    ''' Handles CheckBill's custom toolbar commands. Other templates and commands fall through
    ''' untouched.
    ''' </summary>
    Private Sub BillEvent_CommandClick(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.EventHandler.CommandClickEventArgs) Handles BillEvent.CommandClick
        Select Case e.TemplateID
            Case "CheckBill"
                Select Case e.CommandName
                    ' SelCustomData is filtered to the bill's storage. A Nothing result leaves the
                    ' grid as it was. Otherwise the rows are filled into the grid with a status
                    ' message shown during the fill.
                    Case "cmdGetPointStock"
                        Dim dtData As DataTable
                        dtData = MiriBex.SelCustomData("PointStock", "a.FStorageID=" & e.DataWindow.BaseItemValue("FStorageID"))
                        If Not dtData Is Nothing Then
                            MiriBex.StatusBarStatusText(sender) = "正在读取需盘点的商品数据..."
                            MiriBex.FillGrid(e.DataWindow.Grid, dtData)
                            MiriBex.StatusBarStatusText(sender) = "就绪"
                        End If
                    ' For every grid row, reads the stored quantity and money from
                    ' Materiel_Stock_Check for the bill's storage, that row's material and the
                    ' bill's FDate. These go into FAccountNumber and FAccountMoney, using two
                    ' queries per row. When no snapshot matches, ExecuteScalar yields Nothing and
                    ' that is what the cell receives.
                    Case "cmdReadAccount"
                        Dim intStorageID As Integer
                        Dim strChecDate As String
                        Dim intRow As Integer
                        intStorageID = e.DataWindow.BaseItemValue("FStorageID")
                        strChecDate = e.DataWindow.BaseItemValue("FDate")
                        With e.DataWindow.Grid
                            For intRow = 0 To .Rows.Count - 1
                                Using comm As SqlClient.SqlCommand = CreateCommand("Select FStockNumber from Materiel_Stock_Check Where FStorageID=@p0 And FMaterielID=@p1 And FDate=@p2", intStorageID, .Item(intRow, "FMaterielID"), strChecDate)
                                    .Item(intRow, "FAccountNumber") = comm.ExecuteScalar()
                                End Using
                                Using comm As SqlClient.SqlCommand = CreateCommand("Select FStockMoney from Materiel_Stock_Check Where FStorageID=@p0 And FMaterielID=@p1 And FDate=@p2", intStorageID, .Item(intRow, "FMaterielID"), strChecDate)
                                    .Item(intRow, "FAccountMoney") = comm.ExecuteScalar()
                                End Using
                            Next
                        End With
                    ' Totals quantity and money from checked (FCheck1=1) count-input bills of the
                    ' same storage and date, grouped by material, with NULLs counted as 0. The
                    ' totals are then merged into the grid. For example, two checked input bills
                    ' each with 3 of material 7 give FStockNumber 6 on material 7's row.
                    Case "cmdReadInput"
                        Dim dtSource As DataTable
                        Dim drSource As DataRow
                        Dim intRow As Integer
                        With e.DataWindow.Grid
                            ' Grid editing is switched off while rows are written and switched
                            ' back on once the merge finishes.
                            .AllowEditing = False
                            dtSource = New DataTable
                            Using comm As SqlClient.SqlCommand = CreateCommand("Select b.FMaterielID,sum(IsNull(b.FNumber,0)) as FStockNumber,sum(isnull(b.FMoney,0)) as FStockMoney from Bill_StorageCheckInput_Base a inner join Bill_StorageCheckInput_Detail b on a.FBillID=b.FBillID Where a.FStorageID=@p0 And a.FDate=@p1 And a.FCheck1=1" & " Group By b.FMaterielID", e.DataWindow.BaseItemValue("FStorageID"), CStr(e.DataWindow.BaseItemValue("FDate")))
                                Using daSource As New SqlClient.SqlDataAdapter(comm)
                                    daSource.Fill(dtSource)
                                End Using
                            End Using
                            For Each drSource In dtSource.Rows
                                ' FindRow searches FMaterielID from row 0 and returns one row
                                ' index, or a negative value when the material is absent. Only
                                ' that one row is updated, and a missing material gets a new row
                                ' carrying just the three summed columns.
                                intRow = .FindRow(drSource("FMaterielID"), 0, "FMaterielID", False, True)
                                If intRow >= 0 Then
                                    .Item(intRow, "FStockNumber") = drSource("FStockNumber")
                                    .Item(intRow, "FStockMoney") = drSource("FStockMoney")
                                Else
                                    With .Rows.Add
                                        .Item("FMaterielID") = drSource("FMaterielID")
                                        .Item("FStockNumber") = drSource("FStockNumber")
                                        .Item("FStockMoney") = drSource("FStockMoney")
                                    End With
                                End If
                            Next
                            dtSource.Dispose()
                            dtSource = Nothing
                            .AllowEditing = True
                        End With
                End Select
        End Select
    End Sub

    Private Sub BillEvent_OnHelpClick(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.EventHandler.CommandClickEventArgs) Handles BillEvent.OnHelpClick
        OpenHelp()
        e.UnDoDefault = True
    End Sub

    Private Sub ReportEvent_OnHelpClick(ByVal sender As Object, ByVal e As Easy.Win.EasyReport.EventHandler.CommandClickEventArgs) Handles ReportEvent.OnHelpClick
        OpenHelp()
        e.UnDoDefault = True
    End Sub

    ''' <summary>
    ''' After a new account database is created, rebuilds stock balances storage by storage with
    ''' GET_Materiel_InOut run from e.StartDate onward. In the history account, stock is set to the
    ''' Before_* balance. In the main database, that balance becomes the opening FInit* values and
    ''' Less_* becomes the current stock.
    ''' </summary>
    Private Sub UserEvent_OnAfterCreateAccountDB(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.AfterCreateAccountDBEventArgs) Handles UserEvent.OnAfterCreateAccountDB
        '更新库存相关余额数据
        Dim dtStorage As DataTable
        Dim drStorage As DataRow
        Dim drInOut As DataRow
        Dim dtInOut As DataTable

        dtStorage = Cnn.GetDataTable("Select FID,FName from Base_Storage")
        ' Both Materiel_Stock triggers are disabled before the loop and re-enabled after it, so
        ' the balance rewrites below do not fire them.
        Cnn.Execute("ALTER TABLE Materiel_Stock Disable TRIGGER t_I_SynAddOnMaterielStock")      '关闭商品库存更新触发器
        Cnn.Execute("ALTER TABLE Materiel_Stock Disable TRIGGER t_I_SynEditOnMaterielStock")     '关闭商品库存更新触发器
        For Each drStorage In dtStorage.Rows
            e.ProgressText = "正在统计【" & drStorage("FName") & "】的库存数据..."
            ' DeriveParameters reads the procedure's parameter list from the server on Cnn's
            ' connection and transaction, so the names set below must exist on the procedure.
            ' CommandTimeout 0 removes the time limit for long storages.
            Dim comm As New SqlClient.SqlCommand("GET_Materiel_InOut")
            comm.Connection = Cnn.Connection
            comm.Transaction = Cnn.Transaction
            comm.CommandType = CommandType.StoredProcedure
            comm.CommandTimeout = 0
            SqlClient.SqlCommandBuilder.DeriveParameters(comm)    '以上四行是获取存储过程的参数信息
            comm.Parameters("@ID").Value = 0
            comm.Parameters("@NodeKey").Value = ""
            ' Only @StockID changes per storage. @endDate is a far-future constant, so the range
            ' runs from StartDate with no upper bound.
            comm.Parameters("@StockID").Value = drStorage("FID")
            comm.Parameters("@startDate").Value = e.StartDate
            comm.Parameters("@endDate").Value = "2999-12-31"
            dtInOut = New DataTable
            Dim da As New SqlClient.SqlDataAdapter(comm)
            da.Fill(dtInOut)
            ' One-based progress counter. The third of 40 result rows shows 3/40.
            Dim intIndex As Integer = 1
            For Each drInOut In dtInOut.Rows
                e.ProgressText = "正在更新【" & drStorage("FName") & "】的库存结转数据" & intIndex & "/" & dtInOut.Rows.Count & "..."
                intIndex = intIndex + 1
                ' These are UPDATEs only, so a material and storage pair without a Materiel_Stock
                ' row gets no new row in either database.
                e.ConnectionHistoryAccount.Execute("Update Materiel_Stock set FStockNumber=" & drInOut("Before_Number") & ",FStockMoney=" & drInOut("Before_Money") & " Where FMaterielID=" & drInOut("FMaterielID") & " And FStorageID=" & drStorage("FID"))
                Cnn.Execute("Update Materiel_Stock set FInitNumber=" & drInOut("Before_Number") & ",FInitMoney=" & drInOut("Before_Money") & ",FStockNumber=" & drInOut("Less_Number") & ",FStockMoney=" & drInOut("Less_Money") & " Where FMaterielID=" & drInOut("FMaterielID") & " And FStorageID=" & drStorage("FID"))
            Next
            dtInOut.Dispose()
            dtInOut = Nothing
            comm.Dispose()
            comm = Nothing
            da.Dispose()
            da = Nothing
        Next
        Cnn.Execute("ALTER TABLE Materiel_Stock Enable TRIGGER t_I_SynAddOnMaterielStock")      '开启商品库存更新触发器
        Cnn.Execute("ALTER TABLE Materiel_Stock Enable TRIGGER t_I_SynEditOnMaterielStock")     '开启商品库存更新触发器
        dtStorage.Dispose()
        dtStorage = Nothing
    End Sub

    ''' <summary>
    ''' Gates account creation twice and sets e.Cancel on the first failure. AddDays(-1) finds the
    ''' month before StartDate. A start on the first of January therefore checks December of the
    ''' previous year in Period, and a count of 0 means that month has not been closed.
    ''' </summary>
    Private Sub UserEvent_BeforeCreateAccountDB(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.BeforeCreateAccountDBEventArgs) Handles UserEvent.BeforeCreateAccountDB
        Dim dtBillControl As DataTable
        Dim drBillControl As DataRow
        If Cnn.GetSingleValue("Select count(*) from Period Where FYear=" & (e.StartDate.AddDays(-1).Year) & " And FMonth=" & e.StartDate.AddDays(-1).Month) = 0 Then
            MsgBox((e.StartDate.AddDays(-1).Year) & "年度" & (e.StartDate.AddDays(-1).Month) & "月份还没有月结！", MsgBoxStyle.Exclamation, "提示")
            e.Cancel = True
            Exit Sub
        End If
        ' Walks visible bill templates that have an update table, in FIndex order. Only templates
        ' with an FPeriod field are tested. Any unchecked, non-disabled bill of that type dated
        ' before StartDate stops the creation at the first such template.
        dtBillControl = Cnn.GetDataTable("Select FTemplateID,FTemplateName,FUpdateTableName from t_m_form Where FClass=0 And FVisible=1 And FUpdateTableName<>'' Order by FIndex")
        For Each drBillControl In dtBillControl.Rows
            If Cnn.GetSingleValue("Select count(*) from t_m_ctl_base Where FTemplateID='" & drBillControl("FTemplateID") & "' And FFieldName='FPeriod'") > 0 Then
                If Cnn.GetSingleValue("Select count(*) from " & drBillControl("FUpdateTableName") & " Where FBillType='" & drBillControl("FTemplateID") & "' And FDate<'" & Format(e.StartDate, "yyyy-MM-dd") & "' And FCheck1=0 And FDisabled=0") > 0 Then
                    MsgBox("结转日期前还有未审核的" & drBillControl("FTemplateName") & "，请检查！", MsgBoxStyle.Exclamation, "提示")
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        Next
    End Sub

    Private Sub UserEvent_OnHelpClick(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.CommandClickEventArgs) Handles UserEvent.OnHelpClick
        OpenHelp()
        e.UnDoDefault = True
    End Sub

    ''' <summary>
    ''' Each About handler shows frmAbout modally and sets UnDoDefault so the library's own About
    ''' action is skipped.
    ''' </summary>
    Private Sub BaseEvent_OnAboutClick(ByVal sender As Object, ByVal e As Easy.Win.EasyBase.EventHandler.CommandClickEventArgs) Handles BaseEvent.OnAboutClick
        Dim fmAbout As New frmAbout
        fmAbout.ShowDialog()
        fmAbout = Nothing
        e.UnDoDefault = True
    End Sub

    Private Sub BillEvent_OnAboutClick(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.EventHandler.CommandClickEventArgs) Handles BillEvent.OnAboutClick
        Dim fmAbout As New frmAbout
        fmAbout.ShowDialog()
        fmAbout = Nothing
        e.UnDoDefault = True
    End Sub

    Private Sub ReportEvent_OnAboutClick(ByVal sender As Object, ByVal e As Easy.Win.EasyReport.EventHandler.CommandClickEventArgs) Handles ReportEvent.OnAboutClick
        Dim fmAbout As New frmAbout
        fmAbout.ShowDialog()
        fmAbout = Nothing
        e.UnDoDefault = True
    End Sub

    Private Sub UserEvent_OnAboutClick(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.CommandClickEventArgs) Handles UserEvent.OnAboutClick
        Dim fmAbout As New frmAbout
        fmAbout.ShowDialog()
        fmAbout = Nothing
        e.UnDoDefault = True
    End Sub

    ''' <summary>
    ''' Runs before a bill is checked. A bill dated before the FStartDate of the Period row with
    ''' FYear=0 is refused for every template. Output templates then get a stock check, and loss
    ''' bills linked to a check bill are refused.
    ''' </summary>
    Private Sub BillEvent_BeforeCheck1(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.EventHandler.CancelEventArgs) Handles BillEvent.BeforeCheck1
        If e.DataWindow.BaseItemValue("FDate") < Cnn.GetSingleValue("Select FStartDate from Period Where FYear=0") Then
            MsgBox("业务日期不能小于本月起始日期【" & Cnn.GetSingleValue("Select FStartDate from Period Where FYear=0") & "】！", MsgBoxStyle.Exclamation, "提示")
            e.Cancel = True
            Exit Sub
        End If
        Select Case e.TemplateID
            Case "SaleOutput", "YieldOutput", "OtherOutput"
                '负库存提示
                Dim blnAllowNegative As Boolean
                Dim blnPrompt As Boolean
                Dim intStorageID As Integer
                Dim intRow As Integer
                ' "Allow负库存" defaults to "1" when unset, so negative stock is allowed unless the
                ' setting says otherwise. If it is allowed and no prompt is wanted, nothing is
                ' checked.
                blnAllowNegative = EasyUser.ReadPublicValue("Allow负库存", "1") = "1"
                blnPrompt = EasyUser.ReadPublicValue("PromptFor负库存") = "1"
                If blnAllowNegative AndAlso Not blnPrompt Then Exit Sub
                intStorageID = e.DataWindow.BaseItemValue("FStorageID")
                With e.DataWindow.Grid
                    ' When negative stock is allowed with prompting, each row's FNumber is
                    ' compared on its own against current stock. Answering No cancels the check at
                    ' that row.
                    If blnAllowNegative Then
                        '可以采用负库存，需要提示
                        For intRow = 0 To .Rows.Count - 1
                            If Cnn.GetSingleValue("Select FStockNumber from Materiel_Stock Where FMaterielID=" & .Item(intRow, "FMaterielID") & " And FStorageID=" & intStorageID) < .Item(intRow, "FNumber") Then
                                .ScrollToRow(intRow)
                                If MsgBox("对不起，第" & (intRow + 1) & "行商品代码[" & .Item(intRow, "FMaterielCode") & "]的指定仓库的库存量不够，是否忽略？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.No Then
                                    e.Cancel = True
                                    Exit Sub
                                End If
                            End If
                        Next
                    Else
                        '不可以采用负库存，只提示不能输出，但可以保存
                        Dim dblNumber As Double
                        Dim intPrev As Integer
                        ' When negative stock is not allowed, each row is compared against the
                        ' running total for its material up to and including that row. For
                        ' example, material 9 on rows 0 and 2 with 4 and 5, against a stock of 8,
                        ' passes row 0 at 4 and fails row 2 at 9.
                        For intRow = 0 To .Rows.Count - 1
                            dblNumber = 0
                            For intPrev = 0 To intRow
                                If .Item(intPrev, "FMaterielID") = .Item(intRow, "FMaterielID") Then dblNumber = dblNumber + .Item(intPrev, "FNumber")
                            Next
                            If Cnn.GetSingleValue("Select FStockNumber from Materiel_Stock Where FMaterielID=" & .Item(intRow, "FMaterielID") & " And FStorageID=" & intStorageID) < dblNumber Then
                                .ScrollToRow(intRow)
                                MsgBox("对不起，第" & (intRow + 1) & "行商品代码[" & .Item(intRow, "FMaterielCode") & "]的指定仓库的库存量不够！", MsgBoxStyle.Exclamation, "提示")
                                e.Cancel = True
                                Exit Sub
                            End If
                        Next
                    End If
                End With
            ' A loss bill referenced by Bill_StorageCheck_Base.FLossBillID cannot be checked by
            ' hand. In batch mode the message is skipped but the cancel still applies. AfterCheck1
            ' sets FCheck1 on such bills with direct SQL instead.
            Case "LossBill"
                If Cnn.GetSingleValue("Select count(*) from Bill_StorageCheck_Base Where FLossBillID=" & e.BillID) > 0 Then
                    If Not MiriBex.BatchProcessing Then MsgBox("当前损溢单是由盘点单自动生成的，不能审核！", MsgBoxStyle.Exclamation)
                    e.Cancel = True
                End If
        End Select
    End Sub

    ''' <summary>
    ''' A bill with an FPeriod editor whose value is not "000000" belongs to a closed month and
    ''' cannot be unchecked. Templates without that field skip this test.
    ''' </summary>
    Private Sub BillEvent_BeforeUnCheck1(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.EventHandler.BeforeUnCheckEventArgs) Handles BillEvent.BeforeUnCheck1
        If Not e.DataWindow.BaseItemEditor("FPeriod") Is Nothing AndAlso e.DataWindow.BaseItemValue("FPeriod") <> "000000" Then
            MsgBox("当前数据已经月结，不能反审核！", MsgBoxStyle.Exclamation, "提示")
            e.Cancel = True
            Exit Sub
        End If
        Select Case e.TemplateID
            Case "LossBill"
                If Cnn.GetSingleValue("Select count(*) from Bill_StorageCheck_Base Where FLossBillID=" & e.BillID) > 0 Then
                    If Not MiriBex.BatchProcessing Then MsgBox("当前损溢单是由盘点单自动生成的，不能反审核！", MsgBoxStyle.Exclamation)
                    e.Cancel = True
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Dates before the start date of the Period row '000000' are refused outright. A date after
    ''' the server date prompts with No as the default. Choosing No sets Cancel but still continues
    ''' to the template check below.
    ''' </summary>
    Private Sub BillEvent_BeforeSave(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.EventHandler.BeforeSaveEventArgs) Handles BillEvent.BeforeSave
        Dim dtmPeriodStartDate As Date = Cnn.GetSingleValue("Select FStartDate from Period Where FPeriod='000000'")
        If e.DataWindow.BaseItemValue("FDate") < dtmPeriodStartDate Then
            MsgBox("日期不能小于本月起始日期{" & dtmPeriodStartDate & "}！", MsgBoxStyle.Exclamation, "提示")
            e.Cancel = True
            Exit Sub
        ElseIf e.DataWindow.BaseItemValue("FDate") > EasyUser.GetServerDate Then
            If MsgBox("日期大于当前日期，是否忽略？", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "提示") = MsgBoxResult.No Then
                e.Cancel = True
            End If
        End If
        Select Case e.TemplateID
            Case "MoveBill" '调拨单不允许调入调出仓库相同
                If e.DataWindow.BaseItemValue("FStorageOutID") = e.DataWindow.BaseItemValue("FStorageInID") Then
                    MsgBox("调入调出仓库不能相同！", MsgBoxStyle.Exclamation)
                    e.Cancel = True
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Changing CheckBill's storage when the grid holds data asks before clearing all rows. "Holds
    ''' data" means more than one row, or exactly one row with FMaterielID above 0, so a single
    ''' blank row changes without a prompt. Answering No cancels the change.
    ''' </summary>
    Private Sub BillEvent_BaseItemBeforeValueChanged(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.EventHandler.BaseItemBeforeValueChangedEventArgs) Handles BillEvent.BaseItemBeforeValueChanged
        Select Case e.TemplateID
            Case "CheckBill"
                If e.Name = "FStorageID" Then
                    If (e.DataWindow.Grid.Rows.Count = 1 AndAlso e.DataWindow.Grid.Item(0, "FMaterielID") > 0) Or (e.DataWindow.Grid.Rows.Count > 1) Then
                        If MsgBox("更改盘点仓库将清除表格内所有已输入的盘点数据，是否更改？", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                            e.DataWindow.Grid.Rows.DeleteAll()
                        Else
                            e.Cancel = True
                        End If
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Fires after a grid cell changes. Only a change in the FMaterielID column acts.
    ''' </summary>
    Private Sub BillEvent_GridItemChanged(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.EventHandler.GridItemChangedEventArgs) Handles BillEvent.GridItemChanged
        Dim drStock As DataRow
        Select Case e.TemplateID
            Case "CheckBill"
                If e.Col = e.Grid.Cols.IndexOf("FMaterielID") Then
                    ' This lookup matches the bill's FDate, like cmdReadAccount. If no row is
                    ' found, the account columns keep whatever they held.
                    Dim dtStock As New DataTable
                    Using comm As SqlClient.SqlCommand = CreateCommand("Select FStockNumber,FStockMoney from Materiel_Stock_Check Where FMaterielID=" & e.NewValue & " And FStorageID=" & e.DataWindow.BaseItemValue("FStorageID") & " And FDate=@p0", CStr(e.DataWindow.BaseItemValue("FDate")))
                        Using daStock As New SqlClient.SqlDataAdapter(comm)
                            daStock.Fill(dtStock)
                        End Using
                    End Using
                    If dtStock.Rows.Count > 0 Then drStock = dtStock.Rows(0)
                    If Not drStock Is Nothing Then
                        e.Grid.Item(e.Row, "FAccountNumber") = drStock("FStockNumber")
                        e.Grid.Item(e.Row, "FAccountMoney") = drStock("FStockMoney")
                    End If
                End If
            ' For TJD, picking a material fills FNumber with that material's current stock in the
            ' bill's storage.
            Case "TJD"
                Select Case e.Col
                    Case e.Grid.Cols.IndexOf("FMaterielID")
                        e.Grid.Item(e.Row, "FNumber") = Cnn.GetSingleValue("Select FStockNumber from Materiel_Stock Where FMaterielID=" & e.NewValue & " And FStorageID=" & e.DataWindow.BaseItemValue("FStorageID"))
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Checking a CheckBill writes a loss bill numbered as the check bill's number plus "-Loss". If
    ''' FLossBillID is 0, a new key comes from GetDBKey. Otherwise the old base and detail rows are
    ''' deleted and rebuilt under the same ID, so re-checking replaces rather than duplicates. On
    ''' any error the check is cancelled and Cnn's transaction is rolled back.
    ''' </summary>
    Private Sub BillEvent_AfterCheck1(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.EventHandler.CancelEventArgs) Handles BillEvent.AfterCheck1
        '自动生成损溢单
        Select Case e.TemplateID
            Case "CheckBill"
                Dim intLossBillID As Integer
                Dim strLossBillNo As String
                Dim intRow As Integer
                Dim strSql As String
                Dim exror As Exception
                intLossBillID = e.DataWindow.BaseItemValue("FLossBillID")
                strLossBillNo = e.DataWindow.BaseItemValue("FBillNo") & "-Loss"
                Try
                    If intLossBillID = 0 Then
                        '需要重新获取登记代码
                        intLossBillID = EasyUser.GetDBKey("Bill_Loss_Base", "FBillID", Easy.Win.EasyUser.DBKeyDataType.Numeric, "自动", , , False, True, Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "", "", "此代码已使用！")
                    Else
                        Cnn.Execute("Delete from Bill_Loss_Base Where FBillID=" & intLossBillID)
                        Cnn.Execute("Delete from Bill_Loss_Detail Where FBillID=" & intLossBillID)
                    End If
                    strSql = "Insert into Bill_Loss_Base(FBillID,FBillNo,FBillType,FDate,FStorageID,FMaker,FMakeDate,FDisabled,FCheck1,FChecker1,FCheckDate1,FRemark)" & _
                             "Values(@p0,@p1,'LossBill',@p2,@p3,@p4,@p5,0,0,@p6,@p7,@p8)"
                    ' The login user's real name fills both the maker (@p4) and the checker (@p6).
                    ' The check date is the server date, and the remark records the source check
                    ' bill.
                    Using comm As SqlClient.SqlCommand = CreateCommand(strSql, intLossBillID, strLossBillNo, CStr(e.DataWindow.BaseItemValue("FDate")), e.DataWindow.BaseItemValue("FStorageID"), CStr(EasyUser.GetLoginUserRealName), CStr(e.DataWindow.BaseItemValue("FMakeDate")), CStr(EasyUser.GetLoginUserRealName), Format(EasyUser.GetServerDate, "yyyy-MM-dd"), "由盘点单" & e.DataWindow.BaseItemValue("FBillNo") & "自动生成的损溢单，不能对它修改或删除！")
                        comm.ExecuteNonQuery()
                    End Using
                    With e.DataWindow.Grid
                        For intRow = 0 To .Rows.Count - 1
                            ' Only rows with a non-zero margin number or margin money become
                            ' detail lines. FOrder is the grid row plus one, so gaps stay: margins
                            ' on rows 0 and 2 give FOrder 1 and 3.
                            If .Item(intRow, "FMarginNumber") <> 0 Or .Item(intRow, "FMarginMoney") <> 0 Then
                                strSql = "Insert into Bill_Loss_Detail(FBillID,FOrder,FMaterielID,FNumber,FPrice,FMoney)" & _
                                         "values(" & intLossBillID & "," & (intRow + 1) & "," & .Item(intRow, "FMaterielID") & "," & .Item(intRow, "FMarginNumber") & "," & .Item(intRow, "FPrice") & "," & .Item(intRow, "FMarginMoney") & ")"
                                Cnn.Execute(strSql)
                            End If
                        Next
                    End With
                    ' The loss bill is marked checked only after all its details are written. Its
                    ' FCheck1 is set here rather than through the LossBill check events, which
                    ' would refuse it.
                    Cnn.Execute("Update Bill_Loss_Base Set FCheck1=1 Where FBillID=" & intLossBillID)
                    ' Writing the ID back links the two bills. The LossBill Before handlers and
                    ' the later After handlers rely on this column.
                    Cnn.Execute("Update Bill_StorageCheck_Base set FLossBillID=" & intLossBillID & " Where FBillID=" & e.BillID)
                Catch exror
                    e.Cancel = True
                    Cnn.RollbackTrans()
                    If Not MiriBex.BatchProcessing Then
                        MsgBox("自动生成损溢单时出错，信息：" & exror.Message, MsgBoxStyle.Exclamation)
                    End If
                End Try
        End Select
    End Sub

    ''' <summary>
    ''' Deleting a check bill also deletes its linked loss bill's base and detail rows. A failure
    ''' cancels and rolls back Cnn's transaction.
    ''' </summary>
    Private Sub BillEvent_AfterDelete(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.EventHandler.CancelEventArgs) Handles BillEvent.AfterDelete
        '删除自动生成的损溢单
        Select Case e.TemplateID
            Case "CheckBill"
                Dim intLossBillID As Integer
                Dim exror As Exception

                intLossBillID = e.DataWindow.BaseItemValue("FLossBillID")
                If intLossBillID > 0 Then
                    Try
                        Cnn.Execute("Delete from Bill_Loss_Base Where FBillID=" & intLossBillID)
                        Cnn.Execute("Delete from Bill_Loss_Detail Where FBillID=" & intLossBillID)
                    Catch exror
                        e.Cancel = True
                        Cnn.RollbackTrans()
                        If Not MiriBex.BatchProcessing Then
                            MsgBox("删除自动生成的损溢单时出错，信息：" & exror.Message, MsgBoxStyle.Exclamation)
                        End If
                    End Try
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Disabling a check bill disables its linked loss bill through FDisabled.
    ''' </summary>
    Private Sub BillEvent_AfterDisable(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.EventHandler.CancelEventArgs) Handles BillEvent.AfterDisable
        '作废自动生成的损溢单
        Select Case e.TemplateID
            Case "CheckBill"
                Dim intLossBillID As Integer
                Dim exror As Exception

                intLossBillID = e.DataWindow.BaseItemValue("FLossBillID")
                If intLossBillID > 0 Then
                    Try
                        Cnn.Execute("Update Bill_Loss_Base set FDisabled=1 Where FBillID=" & intLossBillID)
                    Catch exror
                        e.Cancel = True
                        Cnn.RollbackTrans()
                        If Not MiriBex.BatchProcessing Then
                            MsgBox("作废自动生成的损溢单时出错，信息：" & exror.Message, MsgBoxStyle.Exclamation)
                        End If
                    End Try
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Unchecking a check bill unchecks its loss bill and leaves its rows in place. A later
    ''' re-check deletes and rebuilds them in AfterCheck1.
    ''' </summary>
    Private Sub BillEvent_AfterUnCheck1(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.EventHandler.CancelEventArgs) Handles BillEvent.AfterUnCheck1
        '反审核自动生成的损溢单
        Select Case e.TemplateID
            Case "CheckBill"
                Dim intLossBillID As Integer
                Dim exror As Exception

                intLossBillID = e.DataWindow.BaseItemValue("FLossBillID")
                Try
                    Cnn.Execute("Update Bill_Loss_Base set FCheck1=0 Where FBillID=" & intLossBillID)
                Catch exror
                    e.Cancel = True
                    Cnn.RollbackTrans()
                    If Not MiriBex.BatchProcessing Then
                        MsgBox("反审核自动生成的损溢单时出错，信息：" & exror.Message, MsgBoxStyle.Exclamation)
                    End If
                End Try
        End Select
    End Sub

    ''' <summary>
    ''' Re-enabling a check bill re-enables its linked loss bill.
    ''' </summary>
    Private Sub BillEvent_AfterUnDisable(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.EventHandler.CancelEventArgs) Handles BillEvent.AfterUnDisable
        '反作废自动生成的损溢单
        Select Case e.TemplateID
            Case "CheckBill"
                Dim intLossBillID As Integer
                Dim exror As Exception

                intLossBillID = e.DataWindow.BaseItemValue("FLossBillID")
                If intLossBillID > 0 Then
                    Try
                        Cnn.Execute("Update Bill_Loss_Base set FDisabled=0 Where FBillID=" & intLossBillID)
                    Catch exror
                        e.Cancel = True
                        Cnn.RollbackTrans()
                        If Not MiriBex.BatchProcessing Then
                            MsgBox("反作废自动生成的损溢单时出错，信息：" & exror.Message, MsgBoxStyle.Exclamation)
                        End If
                    End Try
                End If
        End Select
    End Sub

    ''' <summary>
    ''' For CheckBill only the ManualCheckRelationData flag is set, and the linked loss bill is
    ''' removed later in AfterDelete. A loss bill linked to a check bill cannot be deleted directly.
    ''' </summary>
    Private Sub BillEvent_BeforeDelete(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.EventHandler.BeforeDeleteEventArgs) Handles BillEvent.BeforeDelete
        Select Case e.TemplateID
            Case "CheckBill"
                e.ManualCheckRelationData = True
            Case "LossBill"
                If Cnn.GetSingleValue("Select count(*) from Bill_StorageCheck_Base Where FLossBillID=" & e.BillID) > 0 Then
                    If Not MiriBex.BatchProcessing Then MsgBox("当前损溢单是由盘点单自动生成的，不能删除！", MsgBoxStyle.Exclamation)
                    e.Cancel = True
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Same guard as BeforeDelete: a linked loss bill cannot be disabled on its own.
    ''' </summary>
    Private Sub BillEvent_BeforeDisable(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.EventHandler.CancelEventArgs) Handles BillEvent.BeforeDisable
        Select Case e.TemplateID
            Case "LossBill"
                If Cnn.GetSingleValue("Select count(*) from Bill_StorageCheck_Base Where FLossBillID=" & e.BillID) > 0 Then
                    If Not MiriBex.BatchProcessing Then MsgBox("当前损溢单是由盘点单自动生成的，不能作废！", MsgBoxStyle.Exclamation)
                    e.Cancel = True
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Same guard: a linked loss bill cannot be edited. Its rows change only when AfterCheck1
    ''' rebuilds them.
    ''' </summary>
    Private Sub BillEvent_BeforeEdit(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.EventHandler.CancelEventArgs) Handles BillEvent.BeforeEdit
        Select Case e.TemplateID
            Case "LossBill"
                If Cnn.GetSingleValue("Select count(*) from Bill_StorageCheck_Base Where FLossBillID=" & e.BillID) > 0 Then
                    If Not MiriBex.BatchProcessing Then MsgBox("当前损溢单是由盘点单自动生成的，不能修改！", MsgBoxStyle.Exclamation)
                    e.Cancel = True
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Same guard: a linked loss bill cannot be re-enabled on its own. AfterUnDisable does that
    ''' when its check bill is re-enabled.
    ''' </summary>
    Private Sub BillEvent_BeforeUnDisable(ByVal sender As Object, ByVal e As Easy.Win.MiriBex.EventHandler.CancelEventArgs) Handles BillEvent.BeforeUnDisable
        Select Case e.TemplateID
            Case "LossBill"
                If Cnn.GetSingleValue("Select count(*) from Bill_StorageCheck_Base Where FLossBillID=" & e.BillID) > 0 Then
                    If Not MiriBex.BatchProcessing Then MsgBox("当前损溢单是由盘点单自动生成的，不能反作废！", MsgBoxStyle.Exclamation)
                    e.Cancel = True
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Routes main-menu commands. Each opens its form modally and disposes it afterwards.
    ''' SysInitialize and SetPeriod require an administrator. MatInitMgr calls CheckIsAdministrator
    ''' with False and shows its own message on failure. MonthEnd is gated by extension "01".
    ''' cmdSavePointStock requires the user's right to create a CheckBill.
    ''' </summary>
    Private Sub MenuEvent_CommandClick(ByVal sender As Object, ByVal e As Easy.Win.MainMenu.EventHandler.CommandClickEventArgs) Handles MenuEvent.CommandClick
        Select Case e.CommandName
            Case "SysInitialize"
                If EasyUser.CheckIsAdministrator Then
                    Dim fmP As New frmSysInitialize
                    fmP.ShowDialog()
                    fmP.Dispose()
                    fmP = Nothing
                End If
            Case "MatInitMgr"
                If EasyUser.CheckIsAdministrator(, False) Then
                    Dim fmL As New frmMaterielInitInput
                    fmL.ShowDialog()
                    fmL.Dispose()
                    fmL = Nothing
                Else
                    MsgBox("请以超级用户登录才能管理期初数！", MsgBoxStyle.Exclamation, "提示")
                End If
            Case "SetPeriod"
                If EasyUser.CheckIsAdministrator Then
                    Dim fmS As New frmSetPara
                    fmS.ShowDialog()
                    fmS.Dispose()
                    fmS = Nothing
                End If
            Case "MonthEnd"
                If EasyUser.CheckEnabledExtend("01", True) Then
                    Dim fm As New frmSetMonthEnd
                    fm.ShowDialog()
                    fm.Dispose()
                    fm = Nothing
                End If
            Case "CreateAccountDB"
                EasyUser.CreateAccountDB()
            Case "cmdSavePointStock"
                Dim strReason As String
                If EasyUser.CheckEnabledBillCommand("CheckBill", "cmdNew", False, strReason) Then
                    Dim fmPoint As New frmSavePointStock
                    fmPoint.ShowDialog()
                    fmPoint.Dispose()
                    fmPoint = Nothing
                Else
                    MsgBox("对不起，您没有盘点单的录入权限，所以不能下发库存数据！", MsgBoxStyle.Exclamation, "提示")
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Registers nine globals for the script engine. "Cnn" and "CnnAccount" are read from
    ''' EasyUser's connection properties, the same source Main copied into the module fields.
    ''' EasyMenu is not registered.
    ''' </summary>
    Private Sub UserEvent_OnBeforeVBAEngineCompile(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.OnBeforeVBAEngineCompileEventArgs) Handles UserEvent.OnBeforeVBAEngineCompile
        e.Engine.AppName = Application.ProductName
        ' Scripts see the same names as this module (Cnn, MiriBex, …), so script code can use
        ' them unchanged.
        e.Engine.AddGlobalObject("Cnn", EasyUser.Connection)
        e.Engine.AddGlobalObject("CnnAccount", EasyUser.ConnectionAccount)
        e.Engine.AddGlobalObject("EasyBase", EasyBase)
        e.Engine.AddGlobalObject("EasyUser", EasyUser)
        e.Engine.AddGlobalObject("EasyFc", EasyFc)
        e.Engine.AddGlobalObject("MiriBex", MiriBex)
        e.Engine.AddGlobalObject("EasyReport", EasyReport)
        e.Engine.AddGlobalObject("EasyWhere", EasyWhere)
        e.Engine.AddGlobalObject("EasyPrint", EasyPrint)
    End Sub

    ''' <summary>
    ''' When the server that failed to connect passes IsDBServer, installs EasyStockMgr from the
    ''' Data folder beside the executable. e.Handled takes InstallDB's result, so a failed install
    ''' leaves the error unhandled. Other servers are left alone.
    ''' </summary>
    Private Sub UserEvent_ConnectDBError(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.ConnectDBErrorEventArgs) Handles UserEvent.ConnectDBError
        If EasyUser.IsDBServer(e.DBServerName) Then
            '连接的是本地数据库，而且可能是第一次运行本软件
            e.Handled = EasyUser.InstallDB("EasyStockMgr", Application.StartupPath & "\Data\EasyStockMgr", Application.StartupPath & "\Data\")
        End If
    End Sub

End Module
