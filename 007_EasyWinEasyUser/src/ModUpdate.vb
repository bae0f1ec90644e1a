Imports Easy.Win.EasyBase
Imports Easy.Win.FC
Imports Easy.Win.DB
Imports System.IO

''' <summary>
''' Module of shared routines. Every import function follows one pattern. It opens the export file
''' named by FileName as a second connection c, using the Jet OLE DB provider. It saves any
''' permission columns the target rows already hold, deletes the target rows for the imported key
''' from m_Cnn, and copies the file's rows in with CopyData. It then writes the saved permissions
''' back. Metadata is replaced only after any schema changes, because those changes compare the
''' target's old metadata with the file's.
''' </summary>
Public Module ModUpdate

    ''' <summary>
    ''' Opens the update-mode dialog. When a database connection exists, it first requires the
    ''' administrator check to pass.
    ''' </summary>
    Sub UpdateModeSet()
        ' With m_Cnn still Nothing the administrator check is skipped, so the dialog opens even
        ' when no database connection has been made.
        If Not ModMain.m_Cnn Is Nothing Then
            If Not ModSys.CheckIsAdministrator(Nothing, 0, True) Then
                Exit Sub
            End If
        End If

        ' The dialog is modal. A form shown with ShowDialog is not disposed when it closes, so it
        ' is disposed explicitly after ShowDialog returns.
        Dim fUpdateModeSet As New frmUpdateModeSet
        fUpdateModeSet.ShowDialog()

        fUpdateModeSet.Dispose()
        fUpdateModeSet = Nothing
    End Sub

    ''' <summary>
    ''' Start.ini must say updatemode=local and Start.exe must exist. Upgrade.ini then supplies the
    ''' server, directory, user and an encrypted password. Start.exe is launched with those values
    ''' as arguments. If Start.ini does not exist, nothing happens and no message is shown.
    ''' </summary>
    Sub UpdateOnLine()
        Dim FileName As String = Application.StartupPath & "\Start.ini"
        Dim f As New FileInfo(FileName)
        If f.Exists = True Then
            Dim StrRead As String, SR As StreamReader
            Dim CharPos As Integer, Keyword As String, ProxyServer As String
            Dim User As String, Pwd As String, UpdateDir As String, UpdateMode As String
            Try
                ' Resets the file's attributes to Normal, which clears flags such as read-only or
                ' hidden, before the reader opens it.
                f.Attributes = FileAttributes.Normal
                SR = New StreamReader(FileName, System.Text.Encoding.Default)
                StrRead = SR.ReadLine()
                Do Until StrRead Is Nothing
                    ' InStr is 1-based, so CharPos is the position of the first "=". Left(StrRead,
                    ' CharPos - 1) is the key and Mid(StrRead, CharPos + 1) is the value. Only the
                    ' key's case is normalised, not its spaces. For example, "UpdateMode = Local"
                    ' yields the key "updatemode " with a trailing space, which does not match.
                    CharPos = InStr(StrRead, "=")
                    ' A line with no "=" (a blank line or a [section] header) gets an empty keyword and is skipped.
                    If CharPos > 0 Then Keyword = LCase(Left(StrRead, CharPos - 1)) Else Keyword = ""
                    If Keyword = "updatemode" Then
                        ' The value is trimmed and lower-cased, so "updatemode= LOCAL " yields
                        ' "local".
                        UpdateMode = LCase(Trim(Mid(StrRead, CharPos + 1)))
                        ' Only the first updatemode line counts; any later one in the file is
                        ' never read.
                        Exit Do
                    End If
                    StrRead = SR.ReadLine()
                Loop
                SR.Close()
                SR = Nothing
            Catch ex As Exception
                ' Any error while reading Start.ini ends the routine silently, with no message and
                ' no launch.
                Exit Sub
            End Try
Cnt0:
            f = Nothing

            ' If Start.ini had no updatemode line, UpdateMode is still Nothing. VB compares
            ' Nothing as an empty string, so the test is true and the warning is shown.
            If UpdateMode <> "local" Then
                MsgBox(GetLanguageText("User.frmUpdateModeSet.Prompt1", "当前更新模式不是本地更新，请修改更新模式！"), MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
                Exit Sub
            End If
            If File.Exists(Application.StartupPath & "\Start.exe") = False Then
                ' This message text is fixed in the code rather than looked up through
                ' GetLanguageText like the message above it.
                MsgBox("缺少更新组件，请咨询软件提供商！", MsgBoxStyle.Exclamation, "提示")
                Exit Sub
            End If

            ' Upgrade.ini is optional. Without it, ProxyServer, User, Pwd and UpdateDir stay
            ' Nothing and concatenate as empty strings, so Start.exe receives "Server" followed
            ' only by spaces.
            f = New FileInfo(Application.StartupPath & "\Upgrade.ini")
            If f.Exists Then
                f.Attributes = FileAttributes.Normal
                SR = New StreamReader(Application.StartupPath & "\Upgrade.ini", System.Text.Encoding.Default)
                StrRead = SR.ReadLine()
                Do Until StrRead Is Nothing
                    CharPos = InStr(StrRead, "=")
                    ' A line with no "=" (a blank line or a [section] header) gets an empty keyword and is skipped.
                    If CharPos > 0 Then Keyword = LCase(Left(StrRead, CharPos - 1)) Else Keyword = ""
                    ' Unlike updatemode, these values are not trimmed, and the loop does not stop
                    ' early. If a key appears twice, the later line overwrites the earlier one.
                    If Keyword = "server" Then
                        ProxyServer = Mid(StrRead, CharPos + 1)
                    ElseIf Keyword = "dir" Then
                        UpdateDir = Mid(StrRead, CharPos + 1)
                    ElseIf Keyword = "user" Then
                        User = Mid(StrRead, CharPos + 1)
                    ElseIf Keyword = "pwd" Then
                        Try
                            ' The password is stored Base64-encoded and DES-encrypted, and is
                            ' decrypted with the same key and IV strings Encrypt would need.
                            ' Decrypt already returns an empty string on failure, so a bad value
                            ' leaves Pwd empty rather than ending the routine.
                            Pwd = Decrypt(Mid(StrRead, CharPos + 1), "sdfxcvdg", "9tgcv8wf")
                        Catch ex As Exception

                        End Try
                    End If
                    StrRead = SR.ReadLine()
                Loop
                SR.Close()
                SR = Nothing
            End If
            f = Nothing

            ' The values are joined with single spaces and no quoting, so Start.exe gets them by
            ' position: server, user, password, directory. A value that contains a space becomes
            ' more than one argument.
            Call Process.Start(Application.StartupPath & "\Start.exe", "Server " & ProxyServer & " " & User & " " & Pwd & " " & UpdateDir)

        End If
    End Sub

#Region "导入基础表"
    ''' <summary>
    ''' Runs a SQL script file against m_Cnn. Scripts that define a procedure, trigger, function or
    ''' view run as one batch. Any other script is wrapped as the body of a temporary procedure
    ''' dbo.sysdbupdate, which is executed and then dropped. If the file does not exist, nothing is
    ''' run.
    ''' </summary>
    Sub ExecDBSQL(ByVal FileName As String)
        Dim f As New FileInfo(FileName)
        If f.Exists Then
            f.Attributes = FileAttributes.Normal
            Dim SR As New StreamReader(FileName, System.Text.Encoding.Default)
            Dim StrRead As String, StrText As String
            StrRead = SR.ReadLine()
            Do Until StrRead Is Nothing
                ' StrText starts as Nothing, and &= treats it as empty. Lines are rejoined with
                ' vbLf, so the original line breaks become bare line feeds.
                StrText &= StrRead & vbLf
                StrRead = SR.ReadLine()
            Loop

            ' An empty file leaves StrText as Nothing, which VB compares equal to "", so nothing
            ' is executed.
            If StrText <> "" Then
                ' The match is a case-insensitive substring search that includes the trailing
                ' space. For example, "create view v_a as" matches, but "CREATE VIEW" followed
                ' directly by a line break does not. The words also match when they appear inside
                ' a comment or a string in the script.
                If (InStr(UCase(StrText), "CREATE PROCEDURE ") > 0 Or InStr(UCase(StrText), "CREATE TRIGGER ") > 0 Or InStr(UCase(StrText), "CREATE FUNCTION ") > 0 Or InStr(UCase(StrText), "CREATE VIEW ") > 0) = True Then
                    m_Cnn.Execute(StrText)
                Else
                    ' The script text becomes the body of dbo.sysdbupdate, so it must be valid as
                    ' a procedure body. If the CREATE or the call throws, the exception propagates
                    ' and the DROP below is not reached.
                    m_Cnn.Execute("CREATE PROCEDURE dbo.sysdbupdate As " & vbLf & StrText)
                    m_Cnn.Execute("dbo.sysdbupdate")
                    m_Cnn.Execute("DROP PROCEDURE dbo.sysdbupdate")
                End If
            End If

            SR.Close()
            SR = Nothing
        End If
        f = Nothing
    End Sub

    ''' <summary>
    ''' Converts a field type name stored in the metadata tables into a SQL Server column type. The
    ''' result has a leading space so callers can append it straight after the column name. Size is
    ''' inserted as it stands. For example, text (文本) with "50" gives " varchar(50)", and real (实数)
    ''' with "18,2" gives " numeric(18,2)" but " float" when Size is empty. Image (图像) and document
    ''' (文档) both map to image. An unlisted name returns Nothing, which concatenates as an empty
    ''' string, so the column is emitted with no type.
    ''' </summary>
    Function GetSQLDataType(ByVal DataType As String, ByVal Size As String) As String
        Select Case DataType
            Case "文本"
                GetSQLDataType = " varchar(" & Size & ")"
            Case "整数"
                GetSQLDataType = " int"
            Case "实数"
                If Size = "" Then
                    GetSQLDataType = " float"
                Else
                    GetSQLDataType = " numeric(" & Size & ")"
                End If
            Case "货币"
                GetSQLDataType = " money"
            Case "日期"
                GetSQLDataType = " datetime"
            Case "逻辑"
                GetSQLDataType = " bit"
            Case "备注"
                GetSQLDataType = " text"
            Case "图像"
                GetSQLDataType = " image"
            Case "文档"
                GetSQLDataType = " image"
        End Select
    End Function

    ''' <summary>
    ''' Imports one item class and its property definitions. The physical table named in the file is
    ''' created, or brought into line with the file's column list, before the metadata rows are
    ''' replaced. The target's permission lists for the class and its protected columns are
    ''' preserved.
    ''' </summary>
    Function ImportBasic(ByVal FileName As String) As Boolean
        Dim c As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.OleDB, EasyDBConnection.ConnectionKeepTypeEnum.AlwaysOpen)
        c.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & FileName
        c.Open()
        Dim FItemClassID As String, FName As String

        Dim ds As DataTable, dr As DataRow, drOld As DataRow, dt As DataTable, dtNew As DataTable, TSQL As String
        Dim FTableName As String, dsDAL As DataTable, drItemDAL As DataRow
        Dim CmdText As String

        ' Each lookup runs without a WHERE clause, so the export file is read as holding a single
        ' t_ItemClass row. Later queries against the file's t_ItemPropDesc likewise do not filter
        ' by class.
        FItemClassID = c.GetSingleValue("Select FItemClassID from t_ItemClass") : FName = c.GetSingleValue("Select FName from t_ItemClass")

        '之前是否已经导入过
        If m_Cnn.GetSingleValue("Select count(*) from t_ItemClass Where FItemClassID='" & FItemClassID & "'") > 0 Then
            ' These permission columns are captured before the delete-and-copy further down
            ' replaces the t_ItemClass and t_ItemPropDesc rows. They are written back afterwards,
            ' so the file's values do not overwrite the target's user lists. Only column rows
            ' marked FProtect=1 are kept.
            dsDAL = m_Cnn.GetDataTable("Select FViewableUsers,FAddableUsers,FEditableUsers,FLogicDelableUsers,FDelableUsers,FCheckableUsers,FUnCheckableUsers from t_ItemClass Where FItemClassID='" & FItemClassID & "'")
            ds = m_Cnn.GetDataTable("Select FSQLColumnName,FViewableUsers,FEditableUsers from t_ItemPropDesc Where FItemClassID='" & FItemClassID & "' And FProtect=1")
        End If

        FTableName = c.GetSingleValue("Select FSQLTableName from t_ItemClass")
        ' For a new table, every property row in the file becomes a column definition. For
        ' example, the rows FID (整数, no nulls) and FName (文本, size 50, nulls allowed) produce
        ' "Create Table T(FID int Not Null,FName varchar(50) Null". The primary key is fixed to
        ' FID, so the file must define an FID column.
        If Not m_Cnn.TableExists(FTableName) Then
            dt = c.GetDataTable("Select * from t_ItemPropDesc")
            TSQL = ""
            For Each dr In dt.Rows
                If TSQL = "" Then
                    TSQL = "Create Table " & FTableName & "(" & Trim(dr("FSQLColumnName")) & GetSQLDataType(Trim(dr("FDataType")), dr("FSize")) & IIf(CBool(dr("FAllowNull")), " Null", " Not Null") _
                    & IIf(Trim(dr("FDefault")) <> "", " DEFAULT " & Trim(dr("FDefault")), "")
                Else
                    TSQL = TSQL & "," & Trim(dr("FSQLColumnName")) & GetSQLDataType(Trim(dr("FDataType")), dr("FSize")) & IIf(CBool(dr("FAllowNull")), " Null", " Not Null") _
                    & IIf(Trim(dr("FDefault")) <> "", " DEFAULT " & Trim(dr("FDefault")), "")
                End If
            Next
            dt.Dispose() : dt = Nothing

            ' The extra FViewableUsers column is added when the file's class has FDataStyle=1 or
            ' FRecordViewProtect=2.
            If (c.GetSingleValue("Select FDataStyle from t_ItemClass") = 1) Or (c.GetSingleValue("Select FRecordViewProtect from t_ItemClass") = 2) Then
                TSQL = TSQL & ",FViewableUsers varchar(255) null"
            End If

            TSQL = TSQL & ",CONSTRAINT PK_" & FTableName & " PRIMARY KEY (FID))"
            m_Cnn.Execute(TSQL)

            ' Registers the FCode key of the new table in t_DBKey, with the file's code format and
            ' FMaxKey starting at 0. On reimport only FFormat is updated, so the existing counter
            ' is kept.
            m_Cnn.Execute("Insert into t_DBKey(FTableName,FFieldName,FFieldType,FFormat,FMaxKey)values('" & FTableName & "','FCode',1,'" & c.GetSingleValue("Select FCodeFormat from t_ItemClass") & "',0)")
        Else
            ' For an existing table, there are three passes over two row sets. The first drops
            ' columns the file no longer defines. The second adds columns the target metadata
            ' lacks. The third alters columns whose definition changed. dt holds the target's
            ' current, not yet replaced, property rows for this class.
            dt = m_Cnn.GetDataTable("Select * from t_ItemPropDesc Where FItemClassID='" & FItemClassID & "'")
            For Each drOld In dt.Rows
                TSQL = "Select count(*) from t_ItemPropDesc Where FSQLColumnName='" & drOld("FSQLColumnName") & "'"
                If c.GetSingleValue(TSQL) = 0 Then
                    ' Finds the name of the default constraint bound to the column, from
                    ' sysobjects rows of xtype 'D' matched through syscolumns.cdefault. SQL Server
                    ' refuses to drop a column while a default constraint still references it, so
                    ' the constraint is dropped first. A column without a default yields no name,
                    ' and nothing is dropped.
                    TSQL = "select sysobjects.name from sysobjects, syscolumns where parent_obj=object_id('" & FTableName & "') " _
                        & "and sysobjects.xtype='D' and object_id(sysobjects.name)=cdefault and syscolumns.name='" & drOld("FSQLColumnName") & "'"
                    CmdText = m_Cnn.GetSingleValue(TSQL)
                    If Not CmdText Is Nothing Then
                        TSQL = "alter table " & FTableName & " drop constraint " & CmdText
                        m_Cnn.Execute(TSQL)
                    End If
                    m_Cnn.Execute("Alter Table " & FTableName & " Drop Column " & drOld("FSQLColumnName"))
                End If
            Next

            ' Adds the file's columns that the target metadata does not list for this class. On
            ' SQL Server, adding a Not Null column without a DEFAULT fails when the table already
            ' holds rows.
            dtNew = c.GetDataTable("Select * from t_ItemPropDesc")
            For Each dr In dtNew.Rows
                TSQL = "Select count(*) from t_ItemPropDesc Where FItemClassID='" & FItemClassID & "' And FSQLColumnName='" & dr("FSQLColumnName") & "'"
                If m_Cnn.GetSingleValue(TSQL) = 0 Then
                    TSQL = "Alter Table " & FTableName & " Add " & dr("FSQLColumnName") & GetSQLDataType(Trim(dr("FDataType")), dr("FSize")) & IIf(CBool(dr("FAllowNull")), " Null", " Not Null") _
                    & IIf(Trim(dr("FDefault")) <> "", " DEFAULT " & Trim(dr("FDefault")), "")
                    m_Cnn.Execute(TSQL)
                End If
            Next

            '更新已有字段
            For Each drOld In dt.Rows
                ' Looks up each existing column in the file by name alone. Columns the file lacks
                ' were already dropped above, so they return no row and are skipped.
                dr = c.GetSingleRow("Select * from t_ItemPropDesc Where FSQLColumnName='" & drOld("FSQLColumnName") & "'")
                If Not dr Is Nothing Then
                    ' A change in type, size or nullability triggers ALTER COLUMN. The ALTER
                    ' statement does not carry the default, which is handled separately below.
                    If (drOld("FDataType") <> dr("FDataType") Or drOld("FSize") <> dr("FSize")) Or (drOld("FAllowNull") <> dr("FAllowNull")) Then
                        TSQL = "Alter Table " & FTableName & " Alter Column " & drOld("FSQLColumnName") & GetSQLDataType(CStr(dr("FDataType")), CStr(dr("FSize"))) & IIf(CBool(dr("FAllowNull")), " Null", " Not Null")
                        m_Cnn.Execute(TSQL)
                    End If

                    ' When the default changes, the old constraint is dropped and a new one is
                    ' added. It reuses the old constraint's name, or uses DF_<table>_<column> when
                    ' there was none. For example, for table t_Emp and column FAge the name is
                    ' DF_t_Emp_FAge. A default cleared in the file only drops the constraint.
                    If drOld("FDefault") <> dr("FDefault") Then
                        TSQL = "select sysobjects.name from sysobjects, syscolumns where parent_obj=object_id('" & FTableName & "') " _
                            & "and sysobjects.xtype='D' and object_id(sysobjects.name)=cdefault and syscolumns.name='" & drOld("FSQLColumnName") & "'"
                        CmdText = m_Cnn.GetSingleValue(TSQL)
                        If Not CmdText Is Nothing Then
                            TSQL = "alter table " & FTableName & " drop constraint " & CmdText
                            m_Cnn.Execute(TSQL)
                        End If
                        If Trim(dr("FDefault")) <> "" Then
                            ' CmdText is Nothing when the column had no constraint, and VB
                            ' compares Nothing equal to "", so the generated name is used.
                            If CmdText = "" Then
                                CmdText = "DF_" & FTableName & "_" & drOld("FSQLColumnName")
                            End If
                            TSQL = "alter table " & FTableName & " add constraint " & CmdText & " default " & dr("FDefault") & " for " & drOld("FSQLColumnName")
                            m_Cnn.Execute(TSQL)
                        End If
                    End If
                End If
            Next

            ' The FViewableUsers column is kept in step with the file. It is dropped when the
            ' file's FRecordViewProtect is not 2. It is added when FDataStyle=1 or
            ' FRecordViewProtect=2. The drop test looks only at FRecordViewProtect.
            If m_Cnn.FieldExists(FTableName, "FViewableUsers") Then
                If c.GetSingleValue("Select FRecordViewProtect from t_ItemClass") <> 2 Then
                    TSQL = "Alter Table " & FTableName & " Drop Column FViewableUsers"
                    m_Cnn.Execute(TSQL)
                End If
            Else
                If (c.GetSingleValue("Select FDataStyle from t_ItemClass") = 1) Or (c.GetSingleValue("Select FRecordViewProtect from t_ItemClass") = 2) Then
                    TSQL = "Alter Table " & FTableName & " Add FViewableUsers VarChar(255) Null"
                    m_Cnn.Execute(TSQL)
                End If
            End If

            m_Cnn.Execute("Update t_DBKey set FFormat='" & c.GetSingleValue("Select FCodeFormat from t_ItemClass") & "' Where FTableName='" & FTableName & "' And FFieldName='FCode'")
        End If

        ' The metadata is replaced only here, after all schema comparisons. Doing it earlier would
        ' make the target and file rows identical and hide every change.
        m_Cnn.Execute("Delete from t_ItemClass Where FItemClassID='" & FItemClassID & "'")
        c.CopyData("t_ItemClass", m_Cnn, "")
        m_Cnn.Execute("Delete from t_ItemPropDesc Where FItemClassID='" & FItemClassID & "'")
        c.CopyData("t_ItemPropDesc", m_Cnn, "")

        ' dsDAL is set only when the class existed before. Its single row came from the count
        ' check above, so Rows(0) is present.
        If Not dsDAL Is Nothing Then
            m_Cnn.Execute("Update t_ItemClass set FViewableUsers='" & dsDAL.Rows(0)("FViewableUsers") & "'," _
                & "FAddableUsers='" & dsDAL.Rows(0)("FAddableUsers") & "'," _
                & "FEditableUsers='" & dsDAL.Rows(0)("FEditableUsers") & "'," _
                & "FLogicDelableUsers='" & dsDAL.Rows(0)("FLogicDelableUsers") & "'," _
                & "FDelableUsers='" & dsDAL.Rows(0)("FDelableUsers") & "'," _
                & "FCheckableUsers='" & dsDAL.Rows(0)("FCheckableUsers") & "'," _
                & "FUnCheckableUsers='" & dsDAL.Rows(0)("FUnCheckableUsers") & "' Where FItemClassID='" & FItemClassID & "'")
            dsDAL.Dispose() : dsDAL = Nothing

            ' Restores user lists per protected column by name. A protected column that the file
            ' no longer defines matches no row and is left out.
            For Each drItemDAL In ds.Rows
                m_Cnn.Execute("Update t_ItemPropDesc set FViewableUsers='" & drItemDAL("FViewableUsers") & "',FEditableUsers='" & drItemDAL("FEditableUsers") & "' Where FItemClassID='" & FItemClassID & "' And FSQLColumnName='" & drItemDAL("FSQLColumnName") & "'")
            Next
            ds.Dispose() : ds = Nothing
        End If

        c.Dispose()
        c = Nothing
    End Function

#End Region

#Region "导入助理"
    ''' <summary>
    ''' Imports one assistant type keyed by FTypeID. It replaces the t_SubMesType row and keeps the
    ''' target's five permission columns when the type already existed.
    ''' </summary>
    Function ImportAssistant(ByVal FileName As String) As Boolean
        Dim c As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.OleDB, EasyDBConnection.ConnectionKeepTypeEnum.AlwaysOpen)
        c.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & FileName
        c.Open()
        Dim FTypeID As String, FName As String

        Dim dsDAL As DataTable

        FTypeID = c.GetSingleValue("Select FTypeID from t_SubMesType") : FName = c.GetSingleValue("Select FName from t_SubMesType")

        '之前是否已经导入过
        If m_Cnn.GetSingleValue("Select count(*) from t_SubMesType Where FTypeID='" & FTypeID & "'") > 0 Then
            ' The permissions are saved before the delete below removes the row they live in.
            dsDAL = m_Cnn.GetDataTable("Select FViewableUsers,FAddableUsers,FEditableUsers,FLogicDelableUsers,FDelableUsers from t_SubMesType Where FTypeID='" & FTypeID & "'")
        End If

        m_Cnn.Execute("Delete from t_SubMesType Where FTypeID='" & FTypeID & "'")
        c.CopyData("t_SubMesType", m_Cnn, "")

        If Not dsDAL Is Nothing Then
            m_Cnn.Execute("Update t_SubMesType set FViewableUsers='" & dsDAL.Rows(0)("FViewableUsers") & "'," _
                & "FAddableUsers='" & dsDAL.Rows(0)("FAddableUsers") & "'," _
                & "FEditableUsers='" & dsDAL.Rows(0)("FEditableUsers") & "'," _
                & "FLogicDelableUsers='" & dsDAL.Rows(0)("FLogicDelableUsers") & "'," _
                & "FDelableUsers='" & dsDAL.Rows(0)("FDelableUsers") & "' Where FTypeID='" & FTypeID & "'")

            dsDAL.Dispose() : dsDAL = Nothing
        End If

        c.Dispose()
        c = Nothing
    End Function
#End Region

#Region "导入分组信息"
    ''' <summary>
    ''' Imports menu groups. The file's group class decides which target groups are deleted, then
    ''' all of the file's group rows are copied in. The copy is unfiltered, so the file is expected
    ''' to hold groups of that one class.
    ''' </summary>
    Function ImportGroup(ByVal FileName As String) As Boolean
        Dim c As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.OleDB, EasyDBConnection.ConnectionKeepTypeEnum.AlwaysOpen)
        c.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & FileName
        c.Open()
        Dim FClass As String
        FClass = c.GetSingleValue("Select FClass from t_menu_tvw_group_class")
        m_Cnn.Execute("Delete from t_menu_tvw_group Where FClass='" & FClass & "'")
        c.CopyData("t_menu_tvw_group", m_Cnn, "")

        c.Dispose()
        c = Nothing
    End Function
#End Region

#Region "导入单据自定义模板"

    ''' <summary>
    ''' Imports one bill template. The data tables in the template's table group are first
    ''' reconciled. Tables the file no longer has are dropped unless another template still uses
    ''' them, and columns it no longer has are dropped. Then the file's tables are created or
    ''' altered. Then the template's form, control and command rows are replaced. In class mode the
    ''' table metadata is re-registered under new keys. Finally the target's saved permissions are
    ''' written back.
    ''' </summary>
    Function ImportBill(ByVal FileName As String) As Boolean
        Dim c As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.OleDB, EasyDBConnection.ConnectionKeepTypeEnum.AlwaysOpen)
        c.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & FileName
        c.Open()
        Dim FTemplateID As String, sql As String, FStr As String, Child_FTemplateID As String
        Dim ds As DataTable, dsDDL As DataTable, dsButton As DataTable
        Dim dsD1 As DataTable, drD1 As DataRow, dsD2 As DataTable, drD2 As DataRow
        Dim dtImport As DataTable, drImport As DataRow, drOld As DataRow, drMain As DataRow, dtMain As DataTable
        Dim dtDataTable As DataTable, dsDBField As DataTable, dsOldField As DataTable, drDBField As DataRow
        Dim CmdText As String, iTableID As Integer, Parent_FID As Integer, FMode As Integer

        FTemplateID = c.GetSingleValue("Select FTemplateID from t_m_form")
        FMode = c.GetSingleValue("Select FClass from t_m_form")
        '之前是否已经导入过
        If m_Cnn.GetSingleValue("Select count(*) from t_m_form Where FTemplateID='" & FTemplateID & "'") > 0 Then
            ' isnull makes FStr an empty string rather than Nothing when the template exists. FStr
            ' being non-Nothing is what later triggers the restoring of every saved permission
            ' table, not just this one.
            FStr = m_Cnn.GetSingleValue("Select isnull(FViewableUsers,'') from t_m_form Where FTemplateID='" & FTemplateID & "'")

            dsD2 = m_Cnn.GetDataTable("Select FCommandName,FDoableUsers from t_m_command Where FTemplateID='" & FTemplateID & "' And FProtect=1")

            '2006-2-6新增代码
            '需保留的命令按钮
            ds = m_Cnn.GetDataTable("Select FFieldName,FViewableUsers,FEditableUsers from t_m_ctl_base Where FTemplateID='" & FTemplateID & "' And FProtect=1")
            ' Image controls with an empty FFieldName are excluded, because the restore below
            ' matches image rows by field name.
            dsD1 = m_Cnn.GetDataTable("Select FFieldName,FViewableUsers,FEditableUsers from t_m_ctl_image Where FTemplateID='" & FTemplateID & "' And FFieldName<>'' And FProtect=1")
            dsDDL = m_Cnn.GetDataTable("Select FGridID,FFieldName,FViewableUsers,FEditableUsers from t_m_ctl_gridcol Where FTemplateID='" & FTemplateID & "' And FProtect=1")
            dsButton = m_Cnn.GetDataTable("Select FCommandName,FDoableUsers from t_m_ctl_button Where FTemplateID='" & FTemplateID & "' And FProtect=1")
        End If

        ' CmdText is the file form's update table. Its group id in the target selects the target
        ' tables that belonged to this template at the last import.
        CmdText = EasyFC.IsNull(c.GetSingleValue("Select FUpdateTableName from t_m_form Where FTemplateID='" & FTemplateID & "'"), "", "", False)
        sql = "Select * from t_m_DBTable Where FGroupID=" & Val(m_Cnn.GetSingleValue("Select FGroupID from t_m_DBTable Where FSQLTableName='" & CmdText & "'"))
        dtImport = m_Cnn.GetDataTable(sql)
        For Each drImport In dtImport.Rows
            ' drOld is the file's row for the same table name. When the file no longer has the
            ' table, it is dropped only if no other template's form or grid uses it as its update
            ' table.
            drOld = c.GetSingleRow("Select * from t_m_DBTable Where FSQLTableName='" & drImport("FSQLTableName") & "'")
            If drOld Is Nothing Then
                If m_Cnn.GetSingleValue("Select count(*) from t_m_form Where FUpdateTableName='" & drImport("FSQLTableName") & "' And FTemplateID<>'" & FTemplateID & "'") = 0 _
                AndAlso m_Cnn.GetSingleValue("Select count(*) from t_m_ctl_grid Where FUpdateTableName='" & drImport("FSQLTableName") & "' And FTemplateID<>'" & FTemplateID & "'") = 0 Then
                    If m_Cnn.TableExists(drImport("FSQLTableName")) Then
                        m_Cnn.Execute("DROP TABLE " & drImport("FSQLTableName"))
                    End If
                End If
            Else
                ' When the table is still in the file, target metadata columns that the file no
                ' longer lists are dropped. Each default constraint is removed first, because SQL
                ' Server will not drop a column that a default still references.
                dsDBField = m_Cnn.GetDataTable("Select * from t_m_DBField Where FTableID=" & drImport("FTableID"))
                For Each drDBField In dsDBField.Rows
                    sql = "Select count(*) from t_m_DBField Where FTableID=" & drOld("FTableID") & " And FSQLColumnName='" & drDBField("FSQLColumnName") & "'"
                    If c.GetSingleValue(sql) = 0 Then
                        sql = "select sysobjects.name from sysobjects, syscolumns where parent_obj=object_id('" & drImport("FSQLTableName") & "') " _
& "and sysobjects.xtype='D' and object_id(sysobjects.name)=cdefault and syscolumns.name='" & drDBField("FSQLColumnName") & "'"
                        Child_FTemplateID = m_Cnn.GetSingleValue(sql)
                        If Not Child_FTemplateID Is Nothing Then
                            sql = "alter table " & drImport("FSQLTableName") & " drop constraint " & Child_FTemplateID
                            m_Cnn.Execute(sql)
                        End If

                        m_Cnn.Execute("Alter Table " & drImport("FSQLTableName") & " Drop Column " & drDBField("FSQLColumnName"))
                    End If
                Next
            End If
        Next
        dtImport.Dispose() : dtImport = Nothing

        dtDataTable = c.GetDataTable("Select * from t_m_DBTable")
        For Each drImport In dtDataTable.Rows
            ' Tables in the file that do not exist in the target are created from the file's field
            ' list, in the same column format as ImportBasic.
            If Not m_Cnn.TableExists(drImport("FSQLTableName")) Then
                dsDBField = c.GetDataTable("Select * from t_m_DBField Where FTableID=" & drImport("FTableID"))
                sql = ""
                For Each drDBField In dsDBField.Rows
                    If sql = "" Then
                        sql = "Create Table " & drImport("FSQLTableName") & "(" & Trim(drDBField("FSQLColumnName")) & GetSQLDataType(Trim(drDBField("FDataType")), drDBField("FSize")) & IIf(CBool(drDBField("FAllowNull")), " Null", " Not Null") _
                        & IIf(Trim(drDBField("FDefault")) <> "", " DEFAULT " & Trim(drDBField("FDefault")), "")
                    Else
                        sql = sql & "," & Trim(drDBField("FSQLColumnName")) & GetSQLDataType(Trim(drDBField("FDataType")), drDBField("FSize")) & IIf(CBool(drDBField("FAllowNull")), " Null", " Not Null") _
                        & IIf(Trim(drDBField("FDefault")) <> "", " DEFAULT " & Trim(drDBField("FDefault")), "")
                    End If
                Next
                dsDBField.Dispose() : dsDBField = Nothing
                ' When the file's table has FOrder=1, the primary key is FBillID alone. Otherwise
                ' the key is the pair FBillID, FOrder, so those columns must be among the file's
                ' fields.
                If drImport("FOrder") = 1 Then
                    sql = sql & ",CONSTRAINT PK_" & drImport("FSQLTableName") & " PRIMARY KEY (FBillID))"
                Else
                    sql = sql & ",CONSTRAINT PK_" & drImport("FSQLTableName") & " PRIMARY KEY (FBillID,FOrder))"
                End If
                m_Cnn.Execute(sql)
            Else
                '添加字段
                dsDBField = c.GetDataTable("Select * from t_m_DBField Where FTableID=" & drImport("FTableID"))
                ' iTableID is the target's id for this table name. New and changed columns are
                ' found by comparing the file's field rows with the target's rows under that id,
                ' before the metadata is replaced further down.
                iTableID = m_Cnn.GetSingleValue("Select FTableID from t_m_DBTable Where FSQLTableName='" & drImport("FSQLTableName") & "'")
                For Each drDBField In dsDBField.Rows
                    sql = "Select count(*) from t_m_DBField Where FTableID=" & iTableID & " And FSQLColumnName='" & drDBField("FSQLColumnName") & "'"
                    If m_Cnn.GetSingleValue(sql) = 0 Then
                        sql = "Alter Table " & drImport("FSQLTableName") & " Add " & drDBField("FSQLColumnName") & GetSQLDataType(Trim(drDBField("FDataType")), drDBField("FSize")) & IIf(CBool(drDBField("FAllowNull")), " Null", " Not Null") _
                        & IIf(Trim(drDBField("FDefault")) <> "", " DEFAULT " & Trim(drDBField("FDefault")), "")
                        m_Cnn.Execute(sql)
                    End If
                Next

                '更新已有字段
                dsOldField = m_Cnn.GetDataTable("Select * from t_m_DBField Where FTableID=" & iTableID)
                For Each drDBField In dsOldField.Rows
                    drD1 = c.GetSingleRow("Select * from t_m_DBField Where FTableID=" & drImport("FTableID") & " And FSQLColumnName='" & drDBField("FSQLColumnName") & "'")
                    If Not drD1 Is Nothing Then
                        ' A change in type, size or nullability triggers ALTER COLUMN with the
                        ' file's definition. The default is handled separately below.
                        If (drDBField("FDataType") <> drD1("FDataType") Or drDBField("FSize") <> drD1("FSize")) Or (drDBField("FAllowNull") <> drD1("FAllowNull")) Then
                            sql = "Alter Table " & drImport("FSQLTableName") & " Alter Column " & drDBField("FSQLColumnName") & GetSQLDataType(CStr(drD1("FDataType")), CStr(drD1("FSize"))) & IIf(CBool(drD1("FAllowNull")), " Null", " Not Null")
                            m_Cnn.Execute(sql)
                        End If

                        '更新默认值
                        If drDBField("FDefault") <> drD1("FDefault") Then
                            sql = "select sysobjects.name from sysobjects, syscolumns where parent_obj=object_id('" & drImport("FSQLTableName") & "') " _
                                & "and sysobjects.xtype='D' and object_id(sysobjects.name)=cdefault and syscolumns.name='" & drDBField("FSQLColumnName") & "'"
                            Child_FTemplateID = m_Cnn.GetSingleValue(sql)
                            If Not Child_FTemplateID Is Nothing Then
                                sql = "alter table " & drImport("FSQLTableName") & " drop constraint " & Child_FTemplateID
                                m_Cnn.Execute(sql)
                            End If
                            If Trim(drD1("FDefault")) <> "" Then
                                ' Child_FTemplateID is Nothing when no default constraint existed,
                                ' which VB treats as "". The new constraint is then named
                                ' DF_<table>_<column>.
                                If Child_FTemplateID = "" Then
                                    Child_FTemplateID = "DF_" & drImport("FSQLTableName") & "_" & drDBField("FSQLColumnName")
                                End If
                                sql = "alter table " & drImport("FSQLTableName") & " add constraint " & Child_FTemplateID & " default " & drD1("FDefault") & " for " & drDBField("FSQLColumnName")
                                m_Cnn.Execute(sql)
                            End If
                        End If

                    End If

                Next

            End If
        Next

        ' The template's form, control and command rows are deleted across all eleven tables and
        ' then copied from the file. The target therefore holds exactly the file's rows for this
        ' FTemplateID.
        m_Cnn.Execute("Delete from t_m_form Where FTemplateID='" & FTemplateID & "'")
        m_Cnn.Execute("Delete From t_m_ctl_label Where FTemplateID='" & FTemplateID & "'")
        m_Cnn.Execute("Delete From t_m_ctl_base Where FTemplateID='" & FTemplateID & "'")
        m_Cnn.Execute("Delete From t_m_ctl_grid Where FTemplateID='" & FTemplateID & "'")
        m_Cnn.Execute("Delete From t_m_ctl_gridcol Where FTemplateID='" & FTemplateID & "'")
        m_Cnn.Execute("Delete From t_m_ctl_line Where FTemplateID='" & FTemplateID & "'")
        m_Cnn.Execute("Delete From t_m_ctl_image Where FTemplateID='" & FTemplateID & "'")
        m_Cnn.Execute("Delete From t_m_ctl_button Where FTemplateID='" & FTemplateID & "'")
        m_Cnn.Execute("Delete From t_m_ctl_tabcontrol Where FTemplateID='" & FTemplateID & "'")
        m_Cnn.Execute("Delete from t_m_Command Where FTemplateID='" & FTemplateID & "'")
        m_Cnn.Execute("Delete from t_m_chkexpand Where FTemplateID='" & FTemplateID & "'")
        c.CopyData("t_m_form", m_Cnn, "")
        c.CopyData("t_m_ctl_label", m_Cnn, "")
        c.CopyData("t_m_ctl_base", m_Cnn, "")
        c.CopyData("t_m_ctl_grid", m_Cnn, "")
        c.CopyData("t_m_ctl_gridcol", m_Cnn, "")
        c.CopyData("t_m_ctl_image", m_Cnn, "")
        c.CopyData("t_m_ctl_line", m_Cnn, "")
        c.CopyData("t_m_ctl_button", m_Cnn, "")
        c.CopyData("t_m_ctl_tabcontrol", m_Cnn, "")
        c.CopyData("t_m_Command", m_Cnn, "")
        c.CopyData("t_m_chkexpand", m_Cnn, "")

        If FMode = M_Form.FModeEnum.FMode_Class Then
            ' The target's t_m_DBTable still holds the old rows here, so the group id is the one
            ' found before the import. A positive id means that group's metadata is deleted and
            ' reused. Otherwise a new group id is allocated, and an FBillID key entry is
            ' registered for the update table.
            Parent_FID = m_Cnn.GetSingleValue("Select FGroupID from t_m_DBTable Where FSQLTableName='" & CmdText & "'")
            If Parent_FID > 0 Then
                m_Cnn.Execute("Delete from t_m_DBField Where FTableID in (Select FTableID from t_m_DBTable Where FGroupID=" & Parent_FID & ")")
                m_Cnn.Execute("Delete from t_m_DBTable Where FGroupID='" & Parent_FID & "'")
            Else
                Parent_FID = GetDBKey("t_m_DBTable", "FGroupID", DBKeyDataType.Numeric, "自动", "", "", False, True, DBKeyAddOrEdit.recAdd, "", "", "", "此代码已使用！")
                If CmdText <> "" Then
                    m_Cnn.Execute("Insert into t_DBKey(FTableName,FFieldName,FFieldType,FMaxKey)values('" & CmdText & "','FBillID',2,'')")
                End If
            End If
            ' This update is executed on c, so it rewrites the group id inside the export file
            ' itself. The copy below then carries the target's group id.
            c.Execute("Update t_m_DBTable set FGroupID=" & Parent_FID)

            dtMain = c.GetDataTable("Select * from t_m_DBTable")
            For Each drMain In dtMain.Rows
                ' Each file table gets a newly allocated FTableID. CopyData is given the column
                ' name and the new key for both the table row and its field rows, so they are
                ' copied out of the file under matching ids.
                Parent_FID = GetDBKey("t_m_DBTable", "FTableID", DBKeyDataType.Numeric, "自动", "", "", False, True, DBKeyAddOrEdit.recAdd, "", "", "", "此代码已使用！")
                c.CopyData("t_m_DBTable", m_Cnn, "FTableID=" & drMain("FTableID"), "FTableID", Parent_FID)
                c.CopyData("t_m_DBField", m_Cnn, "FTableID=" & drMain("FTableID"), "FTableID", Parent_FID)
            Next
        End If

        Parent_FID = c.GetSingleValue("Select FParentID from t_m_form")
        ' If the file's parent group does not exist among the target's Bill groups, the template
        ' is moved to the top level (FParentID 0).
        If m_Cnn.GetSingleValue("Select count(*) from t_menu_tvw_group Where FClass='Bill' And FID=" & Parent_FID) = 0 Then
            m_Cnn.Execute("Update t_m_form set FParentID=0 Where FTemplateID='" & FTemplateID & "'")
        End If


        c.Dispose()
        c = Nothing

        ' FStr is non-Nothing only when the template existed before, which is also the only case
        ' in which dsD2, ds, dsD1, dsDDL and dsButton were filled.
        If Not FStr Is Nothing Then
            '恢复单据FViewableUsers权限
            m_Cnn.Execute("Update t_m_form set FViewableUsers='" & FStr & "' Where FTemplateID='" & FTemplateID & "'")

            For Each drD2 In dsD2.Rows
                m_Cnn.Execute("Update t_m_command set FDoableUsers='" & drD2("FDoableUsers") & "' Where FTemplateID='" & FTemplateID & "' And FCommandName='" & drD2("FCommandName") & "'")
            Next

            For Each drD1 In ds.Rows
                m_Cnn.Execute("Update t_m_ctl_base set FViewableUsers='" & drD1("FViewableUsers") & "',FEditableUsers='" & drD1("FEditableUsers") & "' Where FTemplateID='" & FTemplateID & "' And FFieldName='" & drD1("FFieldName") & "'")
            Next

            For Each drD1 In dsD1.Rows
                m_Cnn.Execute("Update t_m_ctl_image set FViewableUsers='" & drD1("FViewableUsers") & "',FEditableUsers='" & drD1("FEditableUsers") & "' Where FTemplateID='" & FTemplateID & "' And FFieldName='" & drD1("FFieldName") & "'")
            Next

            For Each drD1 In dsDDL.Rows
                ' Grid columns are matched by both FGridID and FFieldName, because the same field
                ' name can appear in more than one grid.
                m_Cnn.Execute("Update t_m_ctl_gridcol set FViewableUsers='" & drD1("FViewableUsers") & "',FEditableUsers='" & drD1("FEditableUsers") & "' Where FTemplateID='" & FTemplateID & "' And FGridID=" & drD1("FGridID") & " And FFieldName='" & drD1("FFieldName") & "'")
            Next

            For Each drD2 In dsButton.Rows
                m_Cnn.Execute("Update t_m_ctl_button set FDoableUsers='" & drD2("FDoableUsers") & "' Where FTemplateID='" & FTemplateID & "' And FCommandName='" & drD2("FCommandName") & "'")
            Next

            dsD2.Dispose() : dsD2 = Nothing
            ds.Dispose() : ds = Nothing
            dsD1.Dispose() : dsD1 = Nothing
            dsDDL.Dispose() : dsDDL = Nothing
            dsButton.Dispose() : dsButton = Nothing
        End If
    End Function
#End Region

#Region "导入查询模板"
    ''' <summary>
    ''' Imports one query definition. It is identified by the FQueryID and FQueryType of the file's
    ''' single t_r_sql_query row, and those same two values filter both the deletes and the copies.
    ''' File rows for any other query are therefore not copied.
    ''' </summary>
    Function ImportQuery(ByVal FileName As String) As Boolean
        Dim c As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.OleDB)
        c.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & FileName
        c.Open()
        Dim dr As DataRow, FQueryID As String, FQueryType As Integer

        dr = c.GetSingleRow("Select * from t_r_sql_query")
        FQueryID = dr("FQueryID") : FQueryType = dr("FQueryType")

        m_Cnn.Execute("Delete t_r_sql_query Where FQueryID='" & FQueryID & "' And FQueryType=" & FQueryType)
        m_Cnn.Execute("Delete t_r_sql_query_table Where FQueryID='" & FQueryID & "' And FQueryType=" & FQueryType)
        m_Cnn.Execute("Delete t_r_sql_query_relation Where FQueryID='" & FQueryID & "' And FQueryType=" & FQueryType)
        m_Cnn.Execute("Delete t_r_sql_query_field Where FQueryID='" & FQueryID & "' And FQueryType=" & FQueryType)

        c.CopyData("t_r_sql_query", m_Cnn, "FQueryID='" & FQueryID & "' And FQueryType=" & FQueryType)
        c.CopyData("t_r_sql_query_table", m_Cnn, "FQueryID='" & FQueryID & "' And FQueryType=" & FQueryType)
        c.CopyData("t_r_sql_query_relation", m_Cnn, "FQueryID='" & FQueryID & "' And FQueryType=" & FQueryType)
        c.CopyData("t_r_sql_query_field", m_Cnn, "FQueryID='" & FQueryID & "' And FQueryType=" & FQueryType)

        c.Dispose()
        c = Nothing
    End Function

#End Region

#Region "导入参数模板"
    ''' <summary>
    ''' Imports one parameter template. The FQueryType&gt;0 test skips type-0 parameter rows, which
    ''' ImportReport deletes and copies as part of a report.
    ''' </summary>
    Function ImportPara(ByVal FileName As String) As Boolean
        Dim c As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.OleDB)
        c.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & FileName
        c.Open()
        Dim dr As DataRow, FQueryID As String, FQueryType As Integer

        dr = c.GetSingleRow("Select * from t_r_sql_para Where FQueryType>0")
        FQueryID = dr("FQueryID") : FQueryType = dr("FQueryType")

        m_Cnn.Execute("Delete t_r_sql_para Where FQueryID='" & FQueryID & "' And FQueryType=" & FQueryType)
        m_Cnn.Execute("Delete t_r_sql_para_field Where FQueryID='" & FQueryID & "' And FQueryType=" & FQueryType)

        c.CopyData("t_r_sql_para", m_Cnn, "FQueryID='" & FQueryID & "' And FQueryType=" & FQueryType)
        c.CopyData("t_r_sql_para_field", m_Cnn, "FQueryID='" & FQueryID & "' And FQueryType=" & FQueryType)

        c.Dispose()
        c = Nothing
    End Function

#End Region

#Region "导入打印格式"
    ''' <summary>
    ''' Imports one print format, identified by FClass, FParentID and FFormatID. For the Other class
    ''' FParentID stays "", and the t_pnt_form delete ignores it. The control-table deletes always
    ''' include FParentID, so for Other they match rows whose FParentID is the empty string.
    ''' </summary>
    Function ImportPrintFormat(ByVal FileName As String) As Boolean
        Dim c As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.OleDB)
        c.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & FileName
        c.Open()
        Dim FFormatID As String, FParentID As String, FClass As Short

        FClass = c.GetSingleValue("Select FClass from t_pnt_form")
        FParentID = ""
        If FClass <> Global.Easy.Win.EasyPrint.PrintTemplateClassEnum.Other Then
            FParentID = c.GetSingleValue("Select FParentID from t_pnt_form")
        End If
        FFormatID = c.GetSingleValue("Select FFormatID from t_pnt_form")

        ' For example, with FClass not Other, FParentID "B01" and FFormatID "F1", the delete
        ' matches FClass, FParentID='B01' and FFormatID='F1'. For Other, the FParentID condition
        ' is left out.
        m_Cnn.Execute("Delete from t_pnt_form Where FClass=" & FClass & IIf(FClass <> Global.Easy.Win.EasyPrint.PrintTemplateClassEnum.Other, " And FParentID='" & FParentID & "'", "") _
        & " And FFormatID='" & FFormatID & "'")
        m_Cnn.Execute("Delete from t_pnt_ctl_label Where FClass=" & FClass & " And FParentID='" & FParentID & "' And FFormatID='" & FFormatID & "'")
        m_Cnn.Execute("Delete from t_pnt_ctl_base Where FClass=" & FClass & " And FParentID='" & FParentID & "' And FFormatID='" & FFormatID & "'")
        m_Cnn.Execute("Delete from t_pnt_ctl_grid Where FClass=" & FClass & " And FParentID='" & FParentID & "' And FFormatID='" & FFormatID & "'")
        m_Cnn.Execute("Delete from t_pnt_ctl_gridcol Where FClass=" & FClass & " And FParentID='" & FParentID & "' And FFormatID='" & FFormatID & "'")
        m_Cnn.Execute("Delete from t_pnt_ctl_image Where FClass=" & FClass & " And FParentID='" & FParentID & "' And FFormatID='" & FFormatID & "'")
        m_Cnn.Execute("Delete from t_pnt_ctl_line Where FClass=" & FClass & " And FParentID='" & FParentID & "' And FFormatID='" & FFormatID & "'")

        ' These copies are unfiltered, so every row in the file's print tables is copied, not only
        ' those of this format.
        c.CopyData("t_pnt_form", m_Cnn, "")
        c.CopyData("t_pnt_ctl_label", m_Cnn, "")
        c.CopyData("t_pnt_ctl_base", m_Cnn, "")
        c.CopyData("t_pnt_ctl_grid", m_Cnn, "")
        c.CopyData("t_pnt_ctl_gridcol", m_Cnn, "")
        c.CopyData("t_pnt_ctl_image", m_Cnn, "")
        c.CopyData("t_pnt_ctl_line", m_Cnn, "")

        c.Dispose()
        c = Nothing
    End Function

#End Region

#Region "导入报表格式"
    ''' <summary>
    ''' Imports one report. The report's FReportStyle (0, 1 or 2) selects which column table carries
    ''' per-column user lists. The query, parameter and grid pieces use FQueryType 0 and the report
    ''' id as FQueryID.
    ''' </summary>
    Function ImportReport(ByVal FileName As String) As Boolean
        Dim c As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.OleDB)
        c.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & FileName
        c.Open()
        Dim dr As DataRow, FReportID As String, FStr As String, ds As DataTable
        Dim FReportStyle As Short, drD1 As DataRow

        dr = c.GetSingleRow("Select * from t_r_main")
        FReportID = dr("FReportID") : FReportStyle = dr("FReportStyle")
        ' When the report already exists, its FViewableUsers and the protected column rows for its
        ' style are saved. ds stays Nothing for a style other than 0, 1 or 2, and the restore
        ' below has no branch for such a style either.
        If m_Cnn.GetSingleValue("Select count(*) from t_r_main Where FReportID='" & FReportID & "'") > 0 Then    '已有
            FStr = m_Cnn.GetSingleValue("Select FViewableUsers from t_r_main Where FReportID='" & FReportID & "'")

            '2006-2-6新增代码
            Select Case FReportStyle
                Case 0
                    ds = m_Cnn.GetDataTable("Select FFieldName,FFieldAlias,FViewableUsers from t_r_sql_query_field Where FQueryID='" & FReportID & "' And FQueryType=0 And FProtect=1")
                Case 1
                    ds = m_Cnn.GetDataTable("Select FFieldName,FViewableUsers from t_r_sp_colset Where FReportID='" & FReportID & "' And FProtect=1")
                Case 2
                    ds = m_Cnn.GetDataTable("Select FFieldName,FViewableUsers from t_r_ud_grid_col Where FReportID='" & FReportID & "' And FProtect=1")
            End Select
        End If

        m_Cnn.Execute("Delete from t_r_sql_query Where FQueryID='" & FReportID & "' And FQueryType=0")
        m_Cnn.Execute("Delete from t_r_sql_query_table Where FQueryID='" & FReportID & "' And FQueryType=0")
        m_Cnn.Execute("Delete from t_r_sql_query_relation Where FQueryID='" & FReportID & "' And FQueryType=0")
        m_Cnn.Execute("Delete from t_r_sql_query_field Where FQueryID='" & FReportID & "' And FQueryType=0")
        m_Cnn.Execute("Delete from t_r_sql_para Where FQueryID='" & FReportID & "' And FQueryType=0")
        m_Cnn.Execute("Delete from t_r_sql_para_field Where FQueryID='" & FReportID & "' And FQueryType=0")

        m_Cnn.Execute("Delete from t_r_ud_grid_row Where FReportID='" & FReportID & "'")
        m_Cnn.Execute("Delete from t_r_ud_grid_col Where FReportID='" & FReportID & "'")
        m_Cnn.Execute("Delete from t_r_ud_grid_cell Where FReportID='" & FReportID & "'")
        m_Cnn.Execute("Delete from t_r_ud_grid_cellstyle Where FReportID='" & FReportID & "'")
        m_Cnn.Execute("Delete from t_r_sp_colset Where FReportID='" & FReportID & "'")
        ' t_r_sp_colset rows are deleted for every style, but copied back only for style 1.
        m_Cnn.Execute("Delete from t_r_relreports Where FReportID='" & FReportID & "'")
        m_Cnn.Execute("Delete from t_r_main Where FReportID='" & FReportID & "'")

        c.CopyData("t_r_main", m_Cnn, "")
        c.CopyData("t_r_sql_query", m_Cnn, "")
        c.CopyData("t_r_sql_query_table", m_Cnn, "")
        c.CopyData("t_r_sql_query_relation", m_Cnn, "")
        c.CopyData("t_r_sql_query_field", m_Cnn, "")
        c.CopyData("t_r_sql_para", m_Cnn, "")
        c.CopyData("t_r_sql_para_field", m_Cnn, "")
        c.CopyData("t_r_ud_grid_row", m_Cnn, "")
        c.CopyData("t_r_ud_grid_col", m_Cnn, "")
        c.CopyData("t_r_ud_grid_cell", m_Cnn, "")
        c.CopyData("t_r_ud_grid_cellstyle", m_Cnn, "")
        c.CopyData("t_r_relreports", m_Cnn, "")

        ' The grid style project keyed 'EasyReport-' plus the report id is replaced only when the
        ' file contains one. Otherwise the target's style is kept.
        If c.GetSingleValue("Select count(*) from t_gridstyleproj Where FGridID='EasyReport-" & FReportID & "'") > 0 Then
            m_Cnn.Execute("Delete from t_gridstyleproj Where FGridID='EasyReport-" & FReportID & "'")
            m_Cnn.Execute("Delete from t_gridstyleproj_col Where FGridID='EasyReport-" & FReportID & "'")
            c.CopyData("t_gridstyleproj", m_Cnn, "")
            c.CopyData("t_gridstyleproj_col", m_Cnn, "")
        End If

        ' For a stored-procedure report, FSourceString is the procedure name. Any existing
        ' procedure of that name is dropped before FSPScript runs, so the CREATE in the script
        ' does not fail because the procedure already exists. An empty FSourceString skips both
        ' steps.
        If FReportStyle = 1 Then  '存储过程
            If Trim(dr("FSourceString")) <> "" Then
                If m_Cnn.GetSingleValue("Select count(*) from sysobjects Where name='" & dr("FSourceString") & "' And xtype='P'") > 0 Then
                    m_Cnn.Execute("drop procedure " & dr("FSourceString"))      '更名前的
                End If
                m_Cnn.Execute(dr("FSPScript"))
            End If
            c.CopyData("t_r_sp_colset", m_Cnn, "")
        End If

        If Not FStr Is Nothing Then
            m_Cnn.Execute("Update t_r_main set FViewableUsers='" & FStr & "' Where FReportID='" & FReportID & "'")
            Select Case FReportStyle
                Case 0
                    ' Query fields are matched on both name and alias, since one field can appear
                    ' under several aliases.
                    For Each drD1 In ds.Rows
                        m_Cnn.Execute("Update t_r_sql_query_field set FViewableUsers='" & drD1("FViewableUsers") & "' Where FQueryID='" & FReportID & "' And FQueryType=0 And FFieldName='" & drD1("FFieldName") & "' And FFieldAlias='" & drD1("FFieldAlias") & "'")
                    Next
                Case 1
                    For Each drD1 In ds.Rows
                        m_Cnn.Execute("Update t_r_sp_colset set FViewableUsers='" & drD1("FViewableUsers") & "' Where FReportID='" & FReportID & "' And FFieldName='" & drD1("FFieldName") & "'")
                    Next
                Case 2
                    For Each drD1 In ds.Rows
                        m_Cnn.Execute("Update t_r_ud_grid_col set FViewableUsers='" & drD1("FViewableUsers") & "' Where FReportID='" & FReportID & "' And FFieldName='" & drD1("FFieldName") & "'")
                    Next
            End Select
        End If

        c.Dispose()
        c = Nothing
    End Function
#End Region

#Region "导入事件"
    ''' <summary>
    ''' Imports one navigation layer. The FLayerID of the file's single layer row filters the
    ''' deletes and the copies of all three layer tables.
    ''' </summary>
    Function ImportNvgLayer(ByVal FileName As String) As Boolean
        Dim c As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.OleDB)
        c.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & FileName
        c.Open()
        Dim dr As DataRow, FLayerID As String

        dr = c.GetSingleRow("Select * from t_menu_nvg_layer")
        FLayerID = dr("FLayerID")

        m_Cnn.Execute("Delete t_menu_nvg_layer Where FLayerID='" & FLayerID & "'")
        m_Cnn.Execute("Delete t_menu_nvg_layer_ctl Where FLayerID='" & FLayerID & "'")
        m_Cnn.Execute("Delete t_menu_nvg_layer_correlative Where FLayerID='" & FLayerID & "'")

        c.CopyData("t_menu_nvg_layer", m_Cnn, "FLayerID='" & FLayerID & "'")
        c.CopyData("t_menu_nvg_layer_ctl", m_Cnn, "FLayerID='" & FLayerID & "'")
        c.CopyData("t_menu_nvg_layer_correlative", m_Cnn, "FLayerID='" & FLayerID & "'")

        c.Dispose()
        c = Nothing
    End Function
#End Region

#Region "导入自定义函数"
    ''' <summary>
    ''' Replaces all user-defined commands. The whole target command table is emptied, not just
    ''' matching rows. Menu groups of class 'UDFCmd' are replaced with the file's group rows, which
    ''' are copied unfiltered.
    ''' </summary>
    Function ImportUDFCmd(ByVal FileName As String) As Boolean
        Dim c As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.OleDB, EasyDBConnection.ConnectionKeepTypeEnum.AlwaysOpen)
        c.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & FileName
        c.Open()

        m_Cnn.Execute("Delete from t_menu_tvw_udf_command")
        c.CopyData("t_menu_tvw_udf_command", m_Cnn, "")

        m_Cnn.Execute("Delete from t_menu_tvw_group Where FClass='UDFCmd'")
        c.CopyData("t_menu_tvw_group", m_Cnn, "")

        c.Dispose()
        c = Nothing
    End Function
#End Region

#Region "导入专家函数"
    ''' <summary>
    ''' Imports expert functions in one of two modes. If the file has an ExportChildOnly table with
    ''' a true value, only functions whose FCode is new are added, under fresh ids. Otherwise the
    ''' target table is replaced and each FID's FAbleUsers is carried over.
    ''' </summary>
    Function ImportCustomPower(ByVal FileName As String) As Boolean
        Dim c As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.OleDB, EasyDBConnection.ConnectionKeepTypeEnum.AlwaysOpen)
        c.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & FileName
        c.Open()

        Dim FExportChildOnly As Boolean = False
        Try
            ' A file without the ExportChildOnly table makes this query throw. The error is
            ' ignored, and the flag stays False, which selects the full replacement path.
            FExportChildOnly = c.GetSingleValue("Select ExportChildOnly from ExportChildOnly")
        Catch ex As Exception

        End Try

        If FExportChildOnly Then
            ' The self-join gives each row its parent's FCode, so the parent can be found in the
            ' target by code, because FIDs are reassigned.
            Dim ds As DataTable = c.GetDataTable("Select a.*,b.FCode as FParentCode from t_CustomFunctions a left outer join t_CustomFunctions b on a.FParentID=b.FID order by a.FParentID,a.FIndex")
            For Each dr As DataRow In ds.Rows
                If m_Cnn.GetSingleValue("Select count(*) from t_CustomFunctions Where FCode='" & EasyFC.SQLEncode(dr("FCode")) & "'") = 0 Then
                    Dim FID As Integer = CInt(Val(GetDBKey("t_CustomFunctions", "FID", DBKeyDataType.Numeric, "自动", "", "", False, True, DBKeyAddOrEdit.recAdd, "", "", "", "此代码已使用！")))
                    ' If no key can be allocated (FID 0), the jump leaves the function at once and
                    ' rows not yet processed are not added.
                    If FID = 0 Then GoTo Cnt_0
                    ' A root row has a null parent code, which becomes "" and matches nothing. The
                    ' empty result converts to FParentID 0. An unmatched parent code also gives 0,
                    ' so the row becomes a root.
                    Dim FParentID As Integer = m_Cnn.GetSingleValue("Select FID from t_CustomFunctions Where FCode='" & EasyFC.SQLEncode(EasyFC.IsNull(dr("FParentCode"), "", "", False)) & "'")
                    m_Cnn.Execute("Insert Into t_CustomFunctions(FID,FCode,FName,FParentID,FIsFunction,FIndex)Values(" & FID & ",'" & EasyFC.SQLEncode(dr("FCode")) & "','" & EasyFC.SQLEncode(dr("FName")) & "'," & FParentID & "," & IIf(CBool(dr("FIsFunction")), 1, 0) & "," & dr("FIndex") & ")")
                End If
            Next
            ds.Dispose() : ds = Nothing
        Else
            ' The FAbleUsers lists are captured by FID before the delete. After the copy, they are
            ' written back to rows with the same FID. Saved FIDs missing from the file update
            ' nothing.
            Dim ds As DataTable = m_Cnn.GetDataTable("Select FID,IsNull(FAbleUsers,'') as FAbleUsers from t_CustomFunctions")
            m_Cnn.Execute("Delete from t_CustomFunctions")
            c.CopyData("t_CustomFunctions", m_Cnn, "")
            For Each dr As DataRow In ds.Rows
                m_Cnn.Execute("Update t_CustomFunctions set FAbleUsers='" & dr("FAbleUsers") & "' Where FID=" & dr("FID"))
            Next
            ds = Nothing
        End If

        c.Dispose()
        c = Nothing
Cnt_0:
    End Function

#End Region

#Region "导入自定义表"
    ''' <summary>
    ''' Imports one custom table definition. The primary key is built from the fields flagged FDBKey
    ''' rather than a fixed column. For an existing table, the key is dropped first and re-created
    ''' from the file's flags after the columns are reconciled.
    ''' </summary>
    Function ImportCustomTable(ByVal FileName As String) As Boolean
        Dim c As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.OleDB, EasyDBConnection.ConnectionKeepTypeEnum.AlwaysOpen)
        c.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & FileName
        c.Open()

        Dim FTableID As Integer, FTableName As String, TSQL As String, FPK As String

        FTableID = c.GetSingleValue("Select FTableID from t_CustomTable")
        FTableName = c.GetSingleValue("Select FSQLTableName from t_CustomTable")
        If Not m_Cnn.TableExists(FTableName) Then
            Dim dt As DataTable, dr As DataRow

            dt = c.GetDataTable("Select * from t_CustomTableField")
            TSQL = ""
            For Each dr In dt.Rows
                If TSQL = "" Then
                    TSQL = "Create Table " & FTableName & "(" & Trim(dr("FSQLColumnName")) & GetSQLDataType _
                    (Trim(dr("FDataType")), dr("FSize")) & IIf(CBool(dr("FAllowNull")), " Null", " Not Null") _
                    & IIf(Trim(dr("FDefault")) <> "", " DEFAULT " & Trim(dr("FDefault")), "")
                Else
                    TSQL = TSQL & "," & Trim(dr("FSQLColumnName")) & GetSQLDataType _
                    (Trim(dr("FDataType")), dr("FSize")) & IIf(CBool(dr("FAllowNull")), " Null", " Not Null") _
                    & IIf(Trim(dr("FDefault")) <> "", " DEFAULT " & Trim(dr("FDefault")), "")
                End If

                ' FPK collects key columns in file order. For example, FYear then FNo flagged
                ' gives "FYear,FNo". With no flagged field, the table is created without a primary
                ' key.
                If CBool(dr("FDBKey")) Then
                    FPK &= IIf(FPK <> "", ",", "") & dr("FSQLColumnName")
                End If
            Next
            dt.Dispose() : dt = Nothing

            If FPK <> "" Then
                TSQL = TSQL & ",CONSTRAINT PK_" & FTableName & " PRIMARY KEY (" & FPK & ")"
            End If

            TSQL = TSQL & ")"
            m_Cnn.Execute(TSQL)
        Else
            ' Looks up the table's PK constraint through sysobjects. It is dropped first because
            ' SQL Server will not drop or alter a column that belongs to a primary key. When no PK
            ' exists, PKName is Nothing, which compares equal to "", so no drop runs.
            Dim PKName As String = m_Cnn.GetSingleValue("Select name from sysobjects where parent_obj=" & m_Cnn.GetSingleValue("select id from sysobjects where name='" & FTableName & "'") & " And XType='PK'")
            '默认转换成主键为索引
            If PKName <> "" Then
                TSQL = "ALTER TABLE " & FTableName & " DROP CONSTRAINT " & PKName
                m_Cnn.Execute(TSQL)
            End If

            Dim ds As DataTable, dsNew As DataTable, dr As DataRow, drD1 As DataRow
            ds = m_Cnn.GetDataTable("Select * from t_CustomTableField Where FTableID=" & FTableID)
            For Each drD1 In ds.Rows
                TSQL = "Select count(*) from t_CustomTableField Where FSQLColumnName='" & drD1("FSQLColumnName") & "'"
                ' The file lookup is by column name only, so the file is read as holding the
                ' fields of one custom table.
                If c.GetSingleValue(TSQL) = 0 Then
                    TSQL = "select sysobjects.name from sysobjects, syscolumns where parent_obj=object_id('" & FTableName & "') " _
                        & "and sysobjects.xtype='D' and object_id(sysobjects.name)=cdefault and syscolumns.name='" & drD1("FSQLColumnName") & "'"
                    PKName = m_Cnn.GetSingleValue(TSQL)
                    If Not PKName Is Nothing Then
                        TSQL = "alter table " & FTableName & " drop constraint " & PKName
                        m_Cnn.Execute(TSQL)
                    End If

                    m_Cnn.Execute("Alter Table " & FTableName & " Drop Column " & drD1("FSQLColumnName"))
                End If
            Next

            dsNew = c.GetDataTable("Select * from t_CustomTableField")
            For Each dr In dsNew.Rows
                TSQL = "Select count(*) from t_CustomTableField Where FTableID=" & FTableID & " And FSQLColumnName='" & dr("FSQLColumnName") & "'"
                If m_Cnn.GetSingleValue(TSQL) = 0 Then
                    TSQL = "Alter Table " & FTableName & " Add " & dr("FSQLColumnName") & GetSQLDataType(Trim(dr("FDataType")), dr("FSize")) & IIf(CBool(dr("FAllowNull")), " Null", " Not Null") _
                    & IIf(Trim(dr("FDefault")) <> "", " DEFAULT " & Trim(dr("FDefault")), "")
                    m_Cnn.Execute(TSQL)
                End If

                ' FPK is rebuilt from the file's flags across all of its fields, including columns
                ' that already existed.
                If CBool(dr("FDBKey")) Then
                    FPK &= IIf(FPK <> "", ",", "") & dr("FSQLColumnName")
                End If
            Next

            For Each drD1 In ds.Rows
                dr = c.GetSingleRow("Select * from t_CustomTableField Where FSQLColumnName='" & drD1("FSQLColumnName") & "'")
                If Not dr Is Nothing Then
                    If (drD1("FDataType") <> dr("FDataType") Or drD1("FSize") <> dr("FSize")) Or (drD1("FAllowNull") <> dr("FAllowNull")) Then
                        TSQL = "Alter Table " & FTableName & " Alter Column " & drD1("FSQLColumnName") & GetSQLDataType(CStr(dr("FDataType")), CStr(dr("FSize"))) & IIf(CBool(dr("FAllowNull")), " Null", " Not Null")
                        m_Cnn.Execute(TSQL)
                    End If
                    If drD1("FDefault") <> dr("FDefault") Then
                        TSQL = "select sysobjects.name from sysobjects, syscolumns where parent_obj=object_id('" & FTableName & "') " _
                            & "and sysobjects.xtype='D' and object_id(sysobjects.name)=cdefault and syscolumns.name='" & drD1("FSQLColumnName") & "'"
                        PKName = m_Cnn.GetSingleValue(TSQL)
                        If Not PKName Is Nothing Then
                            TSQL = "alter table " & FTableName & " drop constraint " & PKName
                            m_Cnn.Execute(TSQL)
                        End If
                        If Trim(dr("FDefault")) <> "" Then
                            ' PKName is Nothing when the column had no default constraint, so the
                            ' new constraint is named DF_<table>_<column>.
                            If PKName = "" Then
                                PKName = "DF_" & FTableName & "_" & drD1("FSQLColumnName")
                            End If
                            TSQL = "alter table " & FTableName & " add constraint " & PKName & " default " & dr("FDefault") & " for " & drD1("FSQLColumnName")
                            m_Cnn.Execute(TSQL)
                        End If
                    End If
                End If
            Next

            ' The key is re-created as a clustered PK named PK_<table> on the flagged columns.
            ' Without flagged fields, the table stays without a primary key after the reimport.
            If FPK <> "" Then
                TSQL = "ALTER TABLE " & FTableName & " ADD CONSTRAINT PK_" & FTableName & " PRIMARY KEY CLUSTERED (" & FPK & ") ON [PRIMARY]"
                m_Cnn.Execute(TSQL)
            End If
        End If

        m_Cnn.Execute("Delete from t_CustomTable Where FTableID=" & FTableID)
        c.CopyData("t_CustomTable", m_Cnn, "")
        m_Cnn.Execute("Delete from t_CustomTableField Where FTableID=" & FTableID)
        c.CopyData("t_CustomTableField", m_Cnn, "")

        c.Dispose()
        c = Nothing
    End Function

#End Region

#Region "导入皮肤"
    ''' <summary>
    ''' Imports one skin project. Target rows of the file's FProjName are deleted from both skin
    ''' tables, and then the file's rows are copied unfiltered.
    ''' </summary>
    Function ImportSkin(ByVal FileName As String) As Boolean
        Dim c As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.OleDB, EasyDBConnection.ConnectionKeepTypeEnum.AlwaysOpen)
        c.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & FileName
        c.Open()
        Dim FProjName As String = c.GetSingleValue("Select FProjName from t_skinproj")
        m_Cnn.Execute("Delete from t_skinproj Where FProjName='" & FProjName & "'")
        m_Cnn.Execute("Delete from t_skindetail Where FProjName='" & FProjName & "'")

        c.CopyData("t_skinproj", m_Cnn, "")
        c.CopyData("t_skindetail", m_Cnn, "")

        c.Dispose()
        c = Nothing
    End Function
#End Region

#Region "导入语言包管理项"
    ''' <summary>
    ''' Imports one language. The language row is always replaced. The file's t_ImportType.FAdd
    ''' chooses between two paths. The merge path inserts or updates each object by FKey and each
    ''' text by FKey and language with FClass 0. The replace path empties all of t_LanguageObject,
    ''' which holds no language column, but deletes only this language's texts.
    ''' </summary>
    Function ImportLanguage(ByVal FileName As String) As Boolean
        Dim c As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.OleDB, EasyDBConnection.ConnectionKeepTypeEnum.AlwaysOpen)
        c.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & FileName
        c.Open()

        Dim FLanguageName As String = c.GetSingleValue("Select FLanguageName from t_LanguageType")
        Dim FAdd As Boolean = c.GetSingleValue("Select FAdd from t_ImportType")
        m_Cnn.Execute("Delete from t_LanguageType Where FLanguageName='" & FLanguageName & "'")
        c.CopyData("t_LanguageType", m_Cnn, "")

        If FAdd Then
            Dim ds As DataTable
            Dim dr As DataRow
            '先对象后数据
            ds = c.GetDataTable("Select * from t_LanguageObject")
            For Each dr In ds.Rows
                ' For example, a key already in the target has its name, type, index, parent and
                ' detail flag overwritten. A key not in the target is inserted, and target objects
                ' the file lacks are kept.
                If m_Cnn.GetSingleValue("Select count(*) from t_LanguageObject Where FKey='" & dr("FKey") & "'") > 0 Then
                    m_Cnn.Execute("Update t_LanguageObject set FName='" & EasyFC.SQLEncode(dr("FName")) & "',FObjectType='" & dr("FObjectType") & "',FObjectName='" & EasyFC.SQLEncode(dr("FObjectName")) & "'," _
                    & "FIndex=" & dr("FIndex") & ",FParent='" & dr("FParent") & "',FDetail=" & IIf(CBool(dr("FDetail")), 1, 0) & " Where FKey='" & dr("FKey") & "'")
                Else
                    m_Cnn.Execute("Insert Into t_LanguageObject(FKey,FName,FObjectType,FObjectName,FIndex,FParent,FDetail)" _
                    & "Values('" & dr("FKey") & "','" & EasyFC.SQLEncode(dr("FName")) & "','" & dr("FObjectType") & "','" & EasyFC.SQLEncode(dr("FObjectName")) & "'," & dr("FIndex") & ",'" & dr("FParent") & "'," & IIf(CBool(dr("FDetail")), 1, 0) & ")")
                End If
            Next

            ds = c.GetDataTable("Select * from t_LanguageData")
            For Each dr In ds.Rows
                If m_Cnn.GetSingleValue("Select count(*) from t_LanguageData Where FKey='" & dr("FKey") & "' And FLanguageName='" & FLanguageName & "' And FClass=0") > 0 Then
                    m_Cnn.Execute("Update t_LanguageData set FText='" & EasyFC.SQLEncode(dr("FText")) & "' Where FKey='" & dr("FKey") & "' And FLanguageName='" & FLanguageName & "' And FClass=0")
                Else
                    m_Cnn.Execute("Insert Into t_LanguageData(FKey,FLanguageName,FClass,FText)" _
                    & "Values('" & dr("FKey") & "','" & FLanguageName & "',0,'" & EasyFC.SQLEncode(dr("FText")) & "')")
                End If
            Next
        Else
            '替换
            m_Cnn.Execute("Delete from t_LanguageObject")
            c.CopyData("t_LanguageObject", m_Cnn, "")
            m_Cnn.Execute("Delete from t_LanguageData Where FLanguageName='" & FLanguageName & "'")
            c.CopyData("t_LanguageData", m_Cnn, "")
        End If

        c.Dispose()
        c = Nothing

        Return True
    End Function
#End Region

#Region "导入外部函数定义"
    ''' <summary>
    ''' Imports one external function definition. Its registration row is rewritten, any existing
    ''' scalar (FN) or table-valued (TF) function of that SQL name is dropped, and the file's
    ''' FFNScript is executed to create it again.
    ''' </summary>
    Function ImportOFC(ByVal FileName As String) As Boolean
        Dim c As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.OleDB, EasyDBConnection.ConnectionKeepTypeEnum.AlwaysOpen)
        c.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & FileName
        c.Open()

        Dim dr As DataRow
        dr = c.GetSingleRow("Select * from t_r_ud_fc")
        m_Cnn.Execute("Delete from t_r_ud_fc Where FFunctionName='" & dr("FFunctionName") & "'")
        ' Values are written directly rather than through CopyData. Only FParas goes through
        ' SQLEncode.
        m_Cnn.Execute("Insert Into t_r_ud_fc(FFunctionName,FParas,FSQLFNName,FIndex)Values('" & dr("FFunctionName") & "','" & EasyFC.SQLEncode(dr("FParas")) _
        & "','" & dr("FSQLFNName") & "'," & dr("FIndex") & ")")

        If m_Cnn.GetSingleValue("Select count(*) from sysobjects Where name='" & dr("FSQLFNName") & "' And (xtype='FN' or xtype='TF')") > 0 Then
            m_Cnn.Execute("drop function " & dr("FSQLFNName"))      '更名前的
        End If
        m_Cnn.Execute(dr("FFNScript"))

        c.Dispose()
        c = Nothing

        Return True
    End Function
#End Region

#Region "导入核心视图"
    ''' <summary>
    ''' Imports one core view mapping. The mapping row is rewritten, any view of that name with
    ''' category 0 is dropped, and the file's FViewScript is executed to create it again.
    ''' </summary>
    Function ImportVMP(ByVal FileName As String) As Boolean
        Dim c As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.OleDB, EasyDBConnection.ConnectionKeepTypeEnum.AlwaysOpen)
        c.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & FileName
        c.Open()

        Dim dr As DataRow
        dr = c.GetSingleRow("Select * from t_view_mapping")
        m_Cnn.Execute("Delete from t_view_mapping Where FViewName='" & dr("FViewName") & "'")
        m_Cnn.Execute("Insert Into t_view_mapping(FViewName,FTableName,FFilter,FIndex)Values('" & dr("FViewName") & "','" & dr("FTableName") _
        & "','" & EasyFC.SQLEncode(dr("FFilter")) & "'," & dr("FIndex") & ")")

        If m_Cnn.GetSingleValue("Select count(*) from sysobjects Where name='" & dr("FViewName") & "' And xtype='V' and category=0") > 0 Then
            m_Cnn.Execute("drop view " & dr("FViewName"))      '更名前的
        End If
        m_Cnn.Execute(dr("FViewScript"))

        c.Dispose()
        c = Nothing

        Return True
    End Function
#End Region

#Region "导入预警定义"
    ''' <summary>
    ''' An empty FName in the file's ExportAlarm table means the file carries all alarms, so the
    ''' whole target table is replaced. Otherwise only the alarm of that name is deleted and copied,
    ''' using the filter.
    ''' </summary>
    Function ImportAlarmSet(ByVal FileName As String) As Boolean
        Dim c As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.OleDB, EasyDBConnection.ConnectionKeepTypeEnum.AlwaysOpen)
        c.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & FileName
        c.Open()

        Dim FName As String = c.GetSingleValue("Select FName from ExportAlarm")
        If FName = "" Then
            m_Cnn.Execute("Delete from t_r_alarm")
            c.CopyData("t_r_alarm", m_Cnn, "")
        Else
            m_Cnn.Execute("Delete from t_r_alarm Where FName='" & EasyFC.SQLEncode(FName) & "'")
            c.CopyData("t_r_alarm", m_Cnn, "FName='" & EasyFC.SQLEncode(FName) & "'")
        End If

        c.Dispose()
        c = Nothing
        Return True
    End Function
#End Region

#Region "导入系统参数"
    ''' <summary>
    ''' Adds only the system parameter keys the target lacks. Existing keys keep their current names
    ''' and values, and every inserted key is marked visible (FVisible 1).
    ''' </summary>
    Function ImportVar(ByVal FileName As String) As Boolean
        Dim c As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.OleDB, EasyDBConnection.ConnectionKeepTypeEnum.AlwaysOpen)
        c.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & FileName
        c.Open()

        Dim ds As DataTable = c.GetDataTable("Select * from t_r_syspara")
        For Each dr As DataRow In ds.Rows
            If m_Cnn.GetSingleValue("Select count(*) from t_r_syspara Where FKey='" & EasyFC.SQLEncode(dr("FKey")) & "'") = 0 Then
                m_Cnn.Execute("Insert Into t_r_syspara(FKey,FName,FValue,FVisible)Values('" & EasyFC.SQLEncode(dr("FKey")) & "','" & EasyFC.SQLEncode(dr("FName")) & "','" & EasyFC.SQLEncode(dr("FValue")) & "',1)")
            End If
        Next
        ds.Dispose() : ds = Nothing

        c.Dispose()
        c = Nothing
        Return True
    End Function
#End Region

#Region "更新皮肤"
    ''' <summary>
    ''' Clears t_skindetail in the local SQLite configuration database, if the connection can be set
    ''' up and the table exists. Otherwise nothing happens.
    ''' </summary>
    Sub UpdateSkin()
        Dim c As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
        If GetLocalConfigConnection(c) Then
            If c.TableExists("t_skindetail") Then
                c.Execute("Delete from t_skindetail")
            End If
        End If
        c.Dispose()
        c = Nothing
    End Sub
#End Region

    '升级设置中 FTP 密码的加密和解密(DES，Base64)，Key 和 IV 为 8 个字符
    Public Function Encrypt(ByVal StrInput As String, ByVal Key As String, ByVal IV As String) As String
        ' The key and IV are turned into bytes with Encoding.Default. DES needs 8-byte values, so
        ' eight single-byte characters fit, while any other byte count makes CreateEncryptor
        ' throw. Encrypt has no Try, so that error reaches the caller.
        Dim des As New System.Security.Cryptography.DESCryptoServiceProvider
        Dim ms As New System.IO.MemoryStream
        Dim cs As New System.Security.Cryptography.CryptoStream(ms, des.CreateEncryptor(System.Text.Encoding.Default.GetBytes(Key), System.Text.Encoding.Default.GetBytes(IV)), System.Security.Cryptography.CryptoStreamMode.Write)
        ' Appending "" turns a Nothing input into an empty string. An empty input still produces
        ' one padded 8-byte block, which encodes as 12 Base64 characters.
        Dim bytes() As Byte = System.Text.Encoding.Default.GetBytes(StrInput & "")
        cs.Write(bytes, 0, bytes.Length)
        ' FlushFinalBlock writes the padded last block. Without it, the final partial block would
        ' be missing from ms.
        cs.FlushFinalBlock()
        Return Convert.ToBase64String(ms.ToArray())
    End Function

    ''' <summary>
    ''' Reverses Encrypt with the same key and IV. Any failure, such as invalid Base64, a wrong key
    ''' or bad padding, returns an empty string instead of throwing.
    ''' </summary>
    Public Function Decrypt(ByVal StrInput As String, ByVal Key As String, ByVal IV As String) As String
        Try
            Dim des As New System.Security.Cryptography.DESCryptoServiceProvider
            Dim ms As New System.IO.MemoryStream
            Dim cs As New System.Security.Cryptography.CryptoStream(ms, des.CreateDecryptor(System.Text.Encoding.Default.GetBytes(Key), System.Text.Encoding.Default.GetBytes(IV)), System.Security.Cryptography.CryptoStreamMode.Write)
            Dim bytes() As Byte = Convert.FromBase64String(StrInput & "")
            cs.Write(bytes, 0, bytes.Length)
            cs.FlushFinalBlock()
            ' The bytes are decoded with Encoding.Default, the same encoding Encrypt used. A value
            ' encrypted under one ANSI code page can come back altered when it is decrypted under
            ' another.
            Return System.Text.Encoding.Default.GetString(ms.ToArray())
        Catch ex As Exception
            Return ""
        End Try
    End Function

End Module
