' Lets the user pick one or more definition files and imports each one through the importer that
' matches its extension, counting those whose importer returns True. ExistDialogResult is
' module-level state that carries the user's answer to overwrite prompts from file to file. Import
' resets it before the batch, stops the loop on Cancel, and clears a No after each file. While the
' batch runs, ImportFilesCount holds the number of selected files, and it is set back to 1
' afterwards. At the end it reports successes, refreshes the main tree and grid, and resets the
' status bar.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Easy.Consts
Imports Easy.DB
Imports System.Data.SqlClient
Imports Easy.Win.Forms
Imports Easy.Win.Input
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyUser
Imports Easy.Win.RightTreeNode
Imports Easy.Win.MiriBex
Imports Easy.Win.EasyReport
Imports Easy.Win.EasyPrint
Imports Easy.Win.EasyBase
Imports Easy.Win.FC.EventScript
Partial Module ModData

    '导入设计文件
    ''' <summary>
    ''' Imports every selected definition file by its extension, counts the ones that succeed,
    ''' reports the count and then refreshes the tree and grid.
    ''' </summary>
    Public Sub Import()
        ' Clears any answer left over from an earlier import, so a stale Cancel cannot end this
        ' batch after its first file.
        ExistDialogResult = DialogResult.None
        Dim ofd As New OpenFileDialog
        ofd.Multiselect = True
        ' The first entry is the default filter and covers every extension the Select Case below
        ' handles. With "所有文件" the user can pick other files, but those match no Case and are
        ' skipped without being counted.
        ofd.Filter = "系统文件(*.btm;*.rpt;*.qry;*.para;*.ptm;*.grp;*.bas;*.ass;*.tbl;*.nvg" & _
                        ";*.cmd;*.eve;*.ofc;*.vmp;*.alm;*.pwr;*.skn;*.lan;*.hlp;*.relsyn;*.reldat" & _
                        ";*.docinfo;*.func)" & _
                    "|*.btm;*.rpt;*.qry;*.para;*.ptm;*.grp;*.bas;*.ass;*.tbl;*.nvg" & _
                        ";*.cmd;*.eve;*.ofc;*.vmp;*.alm;*.pwr;*.skn;*.lan;*.hlp;*.relsyn;*.reldat" & _
                        ";*.docinfo;*.func;*.var" & _
                    "|单据模板(*.btm)|*.btm" & _
                    "|报表定义文件(*.rpt)|*.rpt" & _
                    "|查询、查询条件、查询参数定义文件(*.qry)|*.qry" & _
                    "|查询参数表定义文件(*.para)|*.para" & _
                    "|打印模板(*.ptm)|*.ptm" & _
                    "|组设置文件(*.grp)|*.grp" & _
                    "|基础资料定义文件(*.bas)|*.bas" & _
                    "|辅助资料定义文件(*.ass)|*.ass" & _
                    "|自定义表文件(*.tbl)|*.tbl" & _
                    "|图形导航层定义文件(*.nvg)|*.nvg" & _
                    "|自定义菜单命令(*.cmd)|*.cmd" & _
                    "|事件脚本(*.eve)|*.eve" & _
                    "|业务函数定义文件(*.ofc)|*.ofc" & _
                    "|视图映射定义文件(*.vmp)|*.vmp" & _
                    "|报警(提醒)设置(*.alm)|*.alm" & _
                    "|其它权限描述文件(*.pwr)|*.pwr" & _
                    "|皮肤设置文件(*.skn)|*.skn" & _
                    "|语言包(*.lan)|*.lan" & _
                    "|帮助文件(*.hlp)|*.hlp" & _
                    "|关联同步排除设置(*.relsyn)|*.relsyn" & _
                    "|关联项查询设置(*.reldat)|*.reldat" & _
                    "|系统参数(*.var)|*.var" & _
                    "|所有文件(*.*)|*.*"
        ' If the picker is cancelled, nothing is imported, ImportFilesCount keeps its value, and
        ' no refresh is done.
        If ofd.ShowDialog = DialogResult.OK Then
            ImportFilesCount = ofd.FileNames.Length
            Dim count As Integer
            For i As Integer = 0 To ofd.FileNames.Length - 1
                Dim File As New IO.FileInfo(ofd.FileNames(i))
                ' Extension includes the leading dot and is lowercased, so "REPORT.RPT" goes to
                ' ImportReport.
                Select Case LCase(File.Extension)
                    Case ".btm"
                        If ImportBill(ofd.FileNames(i)) Then count += 1
                    Case ".rpt"
                        If ImportReport(ofd.FileNames(i)) Then count += 1
                    Case ".qry"
                        If ImportQuery(ofd.FileNames(i)) Then count += 1
                    Case ".para"
                        If ImportPara(ofd.FileNames(i)) Then count += 1
                    Case ".ptm"
                        If ImportPrintFormat(ofd.FileNames(i)) Then count += 1
                    Case ".grp"
                        If ImportGroup(ofd.FileNames(i)) Then count += 1
                    Case ".bas"
                        If ImportBasic(ofd.FileNames(i)) Then count += 1
                    Case ".ass"
                        If ImportAssistant(ofd.FileNames(i)) Then count += 1
                    Case ".tbl"
                        If ImportCustomTable(ofd.FileNames(i)) Then count += 1
                    Case ".nvg"
                        If ImportNvgLayer(ofd.FileNames(i)) Then count += 1
                    Case ".cmd"
                        If ImportUDFCmd(ofd.FileNames(i)) Then count += 1
                    Case ".eve"
                        If ImportEventScripts(ofd.FileNames(i)) Then count += 1
                    Case ".ofc"
                        If ImportOFC(ofd.FileNames(i)) Then count += 1
                    Case ".vmp"
                        If ImportVMP(ofd.FileNames(i)) Then count += 1
                    Case ".alm"
                        If ImportAlarmSet(ofd.FileNames(i)) Then count += 1
                    Case ".pwr"
                        If ImportCustomPower(ofd.FileNames(i)) Then count += 1
                    Case ".skn"
                        If ImportSkin(ofd.FileNames(i)) Then count += 1
                    Case ".lan"
                        If ImportLanguage(ofd.FileNames(i)) Then count += 1
                    Case ".hlp"
                        If ImportHlp(ofd.FileNames(i)) Then count += 1
                    Case ".relsyn"
                        If ImportRelSynSet(ofd.FileNames(i)) Then count += 1
                    Case ".reldat"
                        If ImportRelDataSet(ofd.FileNames(i)) Then count += 1
                    Case ".docinfo"
                        ' The .docinfo and .func importers take an extra argument, passed here as
                        ' False; every other importer gets only the path.
                        If ImportDocInfo(ofd.FileNames(i), False) Then count += 1
                    Case ".func"
                        If ImportFunc(ofd.FileNames(i), False) Then count += 1
                    Case ".var"
                        If ImportVar(ofd.FileNames(i)) Then count += 1
                End Select
                File = Nothing
                ' A Cancel chosen during this file's prompts ends the whole batch. Files already
                ' imported stay counted, and the summary and refresh still run.
                If ExistDialogResult = DialogResult.Cancel Then Exit For
                If ExistDialogResult = DialogResult.No Then ExistDialogResult = DialogResult.None '处理用户之前已点“不全部覆盖”
            Next i
            ofd.Dispose()
            ofd = Nothing
            ' Example: three files are selected and two importers return True, so the message
            ' reads "成功导入 2 个文件！". With one success it reads "导入成功！", and with none no message
            ' appears.
            If count > 0 Then
                If count = 1 Then
                    MsgBox("导入成功！", MsgBoxStyle.Information, "提示")
                Else
                    MsgBox("成功导入 " & count & " 个文件！", MsgBoxStyle.Information, "提示")
                End If
            End If
            GC.Collect()
            ' The tree is reloaded by calling the Refresh button's click handler directly, with
            ' the button as sender and no event args.
            MainWin.frmRoot.btnRefresh_Click(MainWin.frmRoot.btnRefresh, Nothing)
            ' The grid reloads only when it already has a data source string; an empty grid is
            ' left alone.
            If MainWin.frmRoot.Grid.SourceString <> "" Then MainWin.frmRoot.Grid.RefreshData()
            MainWin.stbState.Text = "就绪"
            ' Sets the batch size back to its single-file value once the batch is done.
            ImportFilesCount = 1
        End If
    End Sub

End Module
