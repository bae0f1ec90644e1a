Imports Easy.Win.DB
Imports Easy.Win.MiriBex
Imports System.IO

Friend Module ModDB

    ''' <summary>
    ''' Date that GetNextFormatCode uses for the "y", "m" and "d" format characters. It starts as
    ''' the local date when the module loads. GetDBKey and GetBillNo overwrite it with the server's
    ''' GetDate() before they generate a code, so generated codes carry the server's date rather
    ''' than the workstation's.
    ''' </summary>
    Private Today As Date = Now.Date

#Region " 锁定数据 "

    ''' <summary>
    ''' Looks up the lock row for this table and key in t_LockData and returns True if one exists,
    ''' otherwise False (the implicit default). A row written by this same computer still counts as
    ''' locked; only the prompt text differs. The ByRef parameters receive the holder's computer,
    ''' user and description, so a caller can pass Prompt False and show its own message.
    ''' </summary>
    Public Function IsDataLocked(ByVal TableName As String, ByVal DataKey As String, Optional ByVal Prompt As Boolean = True, Optional ByRef ComputerName As String = Nothing, Optional ByRef UserName As String = Nothing, Optional ByRef Descript As String = Nothing) As Boolean

        Dim strSql As String
        Dim row As DataRow

        ' IsNull turns a null FDescript into an empty string, so the blank-description checks
        ' below can compare with "".
        strSql = "Select FComputerName,IsNull(FDescript,'') as FDescript,FUserName from t_LockData Where FTableName='" & SQLEncode(TableName) & "' And FDataKey='" & SQLEncode(DataKey) & "'"

        row = m_Cnn.GetSingleRow(strSql)

        If Not row Is Nothing Then

            ComputerName = row("FComputerName")
            UserName = row("FUserName")
            Descript = row("FDescript")

            IsDataLocked = True
            ' A blank description gets a default text. For another machine it names that computer
            ' and user. For this machine it warns that another window here may be editing the
            ' record.
            If ComputerName <> Environment.MachineName Then
                If Descript = "" Then
                    Descript = ComputerName & " " & row("FUserName") & " " & GetLanguageText("User.StringFolder.Prompt1", "正在修改当前记录，请稍后重试！")
                End If
            Else
                If Descript = "" Then
                    Descript = GetLanguageText("User.StringFolder.Prompt1_2", "当前记录已被本机锁定，请检查其它窗口是否正在编辑该记录，或者与系统管理员联系！")
                End If
            End If

            If Prompt Then
                MsgBox(Descript, MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, GetLanguageText("MsgBoxTitle", "提示"))
            End If
        End If

    End Function

    ''' <summary>
    ''' Takes a lock for this computer. Any older row from this machine for the same table and key
    ''' is deleted first, so locking a record twice from one computer leaves one row. It does not
    ''' look for rows from other computers; IsDataLocked is the check for that.
    ''' </summary>
    Public Sub LockData(ByVal TableName As String, ByVal DataKey As String, Optional ByVal Descript As String = Nothing)

        m_Cnn.Execute("Delete from t_LockData Where FTableName='" & SQLEncode(TableName) & "' And FComputerName='" & Environment.MachineName & "' And FDataKey='" & SQLEncode(DataKey) & "'")
        ' Stores the login user's real name and the server time with the lock; these are what
        ' IsDataLocked later reports on other machines.
        m_Cnn.Execute("Insert into t_LockData(FTableName,FComputerName,FDataKey,FDescript,FUserName,FLockTime)Values('" & SQLEncode(TableName) & "','" & Environment.MachineName & "','" & SQLEncode(DataKey) & "','" & SQLEncode(Descript) & "','" & SQLEncode(GetLoginUserRealName(m_LoginUserID)) & "',getdate())")

    End Sub

    ''' <summary>
    ''' Removes only this computer's lock on one record; locks that other machines hold on the same
    ''' record remain.
    ''' </summary>
    Public Sub UnLockData(ByVal TableName As String, ByVal DataKey As String)

        m_Cnn.Execute("Delete From t_LockData Where FComputerName='" & Environment.MachineName & "' And FTableName='" & SQLEncode(TableName) & "' And FDataKey='" & SQLEncode(DataKey) & "'")

    End Sub

    ''' <summary>
    ''' Removes every lock this computer holds in one table.
    ''' </summary>
    Public Sub UnLockData(ByVal TableName As String)

        m_Cnn.Execute("Delete From t_LockData Where FComputerName='" & Environment.MachineName & "' And FTableName='" & SQLEncode(TableName) & "'")

    End Sub

    ''' <summary>
    ''' Removes all locks this computer holds, across all tables.
    ''' </summary>
    Public Sub UnLockData()

        m_Cnn.Execute("Delete From t_LockData Where FComputerName='" & Environment.MachineName & "'")

    End Sub

#End Region

#Region " 校验唯一性 "

    ''' <summary>
    ''' Counts rows whose FieldName equals Value and returns True only when the count is zero. In
    ''' edit mode OldValue is excluded, so saving a record with its key unchanged is not reported as
    ''' a duplicate. AttachFilter is appended as raw SQL joined with " And ". On a duplicate or an
    ''' error it rolls back any transaction open on Cnn, so after a False result the caller's
    ''' transaction is already gone.
    ''' </summary>
    Public Function IsUnique(ByVal Cnn As EasyDBConnection, ByVal TableName As String, ByVal FieldName As String, ByVal Value As String, Optional ByVal AddOrEdit As DBKeyAddOrEdit = DBKeyAddOrEdit.recAdd, Optional ByVal OldValue As String = "", Optional ByVal AttachFilter As String = "", Optional ByVal ExistPromptMsg As String = "该数据信息已存在！", Optional ByVal FieldType As DBKeyDataType = DBKeyDataType.String) As Boolean

        Dim DQM As String
        Dim Cnt As Integer

        ' String fields get single quotes around the value; other field types are compared as bare
        ' literals, so Value must already be a valid SQL literal for that type.
        DQM = IIf(FieldType = DBKeyDataType.String, "'", "")

        Try
            If AddOrEdit = DBKeyAddOrEdit.recAdd Then
                Cnt = Cnn.GetSingleValue("select Count(*) As Exist from " & TableName & " where " & FieldName & "=" & DQM & SQLEncode(Value) & DQM & IIf(Trim(AttachFilter) <> "", " And ", "") & AttachFilter)
            Else
                ' Example: editing code "A01" to "A02" produces FieldName='A02' And
                ' FieldName<>'A01'. A blank OldValue adds no exclusion.
                Cnt = Cnn.GetSingleValue("select count(*) As Exist from " & TableName & " where " & FieldName & "=" & DQM & SQLEncode(Value) & DQM & IIf(Trim(OldValue) <> "", " And " & FieldName & "<>" & DQM & SQLEncode(OldValue) & DQM, "") & IIf(Trim(AttachFilter) <> "", " And ", "") & AttachFilter)
            End If

            If Cnt > 0 Then
                If Cnn.TransBegined Then Cnn.RollbackTrans()
                ' A blank ExistPromptMsg suppresses the message, but the function still returns
                ' False.
                If Trim(ExistPromptMsg) <> "" Then
                    MsgBox(ExistPromptMsg, MsgBoxStyle.OKOnly + MsgBoxStyle.Information, GetLanguageText("MsgBoxTitle", "提示"))
                End If
            Else
                Return True
            End If
        Catch ex As Exception
            If Cnn.TransBegined Then Cnn.RollbackTrans()
            MsgBox("校验唯一性时出错，信息：" & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "系统错误")
        End Try

    End Function

#End Region

#Region " 读写本机配置文件 "

    ''' <summary>
    ''' Set after the first failure to open the local config file, so later failures in the same run
    ''' return False silently instead of showing the message again.
    ''' </summary>
    Private LocalConfigErr_Prompt As Boolean

    ''' <summary>
    ''' The local settings store EasyConfig.Inf beside the program, kept in SQLite here (the connection is made with
    ''' ConnectionTypeEnum.SQLITELocal): a new file gets the sysinfo table.
    ''' </summary>
    Public Function GetLocalConfigConnection(ByVal AccessCnn As EasyDBConnection) As Boolean

        Dim strFileName As String = Path.Combine(m_AppPath, "EasyConfig.Inf")
        ' Existence is checked before Open because opening the connection creates the file. blnNew
        ' then decides whether the sysinfo table is created and which error text is shown.
        Dim blnNew As Boolean = Not File.Exists(strFileName)
        AccessCnn.ConnectionString = "Data Source=" & strFileName
        Try
            AccessCnn.Open()
            If blnNew Then CreateSysTable(AccessCnn)
            Return True
        Catch ex As Exception
            If Not LocalConfigErr_Prompt Then
                MsgBox(IIf(blnNew, "创建配置文件" & strFileName & "出错，信息：", "连接本地配置文件失败！原因：") & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, GetLanguageText("MsgBoxTitle", "提示"))
                LocalConfigErr_Prompt = True
            End If
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Creates the single key/value table. FKey is the primary key, so each key holds one value and
    ''' SaveLocalValue has to choose between insert and update.
    ''' </summary>
    Private Function CreateSysTable(ByVal AccessCnn As EasyDBConnection) As Boolean

        Dim strSql As String

        strSql = "CREATE TABLE `sysinfo` (`FKey` VarChar (255) NOT NULL PRIMARY KEY, `FValue` VarChar (255) NOT NULL) "

        AccessCnn.Execute(strSql)

    End Function

    ''' <summary>
    ''' Overload that opens its own connection to the local file, writes one value and closes it; it
    ''' returns False without writing when the file cannot be opened. For many values in a row, the
    ''' connection overload avoids reopening the file each time.
    ''' </summary>
    Public Function SaveLocalValue(ByVal Key As String, ByVal Value As String) As Boolean

        Dim Cnn As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal, EasyDBConnection.ConnectionKeepTypeEnum.AlwaysClose)

        If GetLocalConfigConnection(Cnn) Then
            SaveLocalValue = SaveLocalValue(Cnn, Key, Value)
            ' Close runs only after a successful open; Dispose runs in both cases.
            Cnn.Close()
        End If
        Cnn.Dispose() : Cnn = Nothing

    End Function

    ''' <summary>
    ''' Upsert on a connection the caller has already opened: it checks whether the key exists, then
    ''' updates or inserts. It returns True on success; on error it shows a message and returns
    ''' False.
    ''' </summary>
    Public Function SaveLocalValue(ByVal LocalConfigConnection As EasyDBConnection, ByVal Key As String, ByVal Value As String) As Boolean
        Dim strSql As String

        Try
            strSql = "Select count(*) from sysinfo Where FKey='" & SQLEncode(Key) & "'"
            If LocalConfigConnection.GetSingleValue(strSql) = 0 Then
                strSql = "Insert Into sysinfo(FKey,FValue)values('" & SQLEncode(Key) & "','" & SQLEncode(Value) & "')"
            Else
                strSql = "Update sysinfo set FValue='" & SQLEncode(Value) & "' Where FKey='" & SQLEncode(Key) & "'"
            End If
            LocalConfigConnection.Execute(strSql)
            Return True
        Catch ex As Exception
            MsgBox("写配置文件出错，信息：" & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly)
        End Try

    End Function

    ''' <summary>
    ''' Opens its own connection, reads one value and returns it as a string. DefaultValue is
    ''' returned when the key is missing, when the file cannot be opened and when the read fails.
    ''' </summary>
    Public Function ReadLocalValue(ByVal Key As String, Optional ByVal DefaultValue As Object = "") As String

        Dim Cnn As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal, EasyDBConnection.ConnectionKeepTypeEnum.AlwaysClose)
        Dim result As Object

        If GetLocalConfigConnection(Cnn) Then
            Try
                result = Cnn.GetSingleValue("Select FValue from sysinfo Where FKey='" & SQLEncode(Key) & "'")
                ' A Nothing result is treated as a missing key and mapped to DefaultValue.
                If result Is Nothing Then
                    Return DefaultValue
                End If
                Return result
            Catch ex As Exception
                MsgBox("读配置文件出错，信息：" & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly)
            Finally
                ' The Finally block disposes the connection and clears Cnn, so the check below
                ' only disposes when the connection never opened.
                Cnn.Close()
                Cnn.Dispose() : Cnn = Nothing
            End Try
        End If
        If Cnn IsNot Nothing Then Cnn.Dispose() : Cnn = Nothing

        Return DefaultValue

    End Function

    ''' <summary>
    ''' Same read on a connection the caller owns, which is left open for further calls.
    ''' </summary>
    Public Function ReadLocalValue(ByVal LocalConfigConnection As EasyDBConnection, ByVal Key As String, Optional ByVal DefaultValue As Object = "") As String

        Dim result As Object

        Try
            result = LocalConfigConnection.GetSingleValue("Select FValue from sysinfo Where FKey='" & SQLEncode(Key) & "'")
            If result Is Nothing Then
                Return DefaultValue
            End If
            Return result
        Catch ex As Exception
            MsgBox("读配置文件出错，信息：" & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly)
        End Try

        Return DefaultValue

    End Function


    ''' <summary>
    ''' Deletes one key from the local file on a connection opened here; a missing key simply
    ''' deletes nothing.
    ''' </summary>
    Public Sub DeleteLocalValue(ByVal Key As String)

        Dim Cnn As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)

        If GetLocalConfigConnection(Cnn) Then
            Try
                Cnn.Execute("Delete from sysinfo Where FKey='" & SQLEncode(Key) & "'")
            Catch ex As Exception
                MsgBox("写配置文件出错，信息：" & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly)
            End Try
        End If
        Cnn.Dispose() : Cnn = Nothing

    End Sub

    Public Sub DeleteLocalValue(ByVal LocalConfigConnection As EasyDBConnection, ByVal Key As String)

        Try
            LocalConfigConnection.Execute("Delete from sysinfo Where FKey='" & SQLEncode(Key) & "'")
        Catch ex As Exception
            MsgBox("写配置文件出错，信息：" & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly)
        End Try

    End Sub


    ''' <summary>
    ''' Deletes every key that starts with KeyLike, because the pattern is KeyLike followed by %.
    ''' For example, "Grid." removes both "Grid.Width" and "Grid.Height".
    ''' </summary>
    Public Sub DeleteLocalValues(ByVal KeyLike As String)

        Dim Cnn As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)

        If GetLocalConfigConnection(Cnn) Then
            Try
                Cnn.Execute("Delete from sysinfo Where FKey like '" & SQLEncode(KeyLike) & "%'")
            Catch ex As Exception
                MsgBox("写配置文件出错，信息：" & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly)
            End Try
        End If
        Cnn.Dispose() : Cnn = Nothing

    End Sub

    ''' <summary>
    ''' Prefix delete on a connection the caller owns.
    ''' </summary>
    Public Sub DeleteLocalValues(ByVal LocalConfigConnection As EasyDBConnection, ByVal KeyLike As String)

        Try
            LocalConfigConnection.Execute("Delete from sysinfo Where FKey like '" & SQLEncode(KeyLike) & "%'")
        Catch ex As Exception
            MsgBox("写配置文件出错，信息：" & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly)
        End Try

    End Sub


#End Region

#Region " 操作 t_r_syspara 和 t_private_syspara 数据表 "

    ''' <summary>
    ''' Writes a shared setting to t_r_syspara on the main connection: it deletes any row for the
    ''' key, then inserts a new one with FVisible 0. There is no Try here, so errors reach the
    ''' caller.
    ''' </summary>
    Public Sub SavePublicValue(ByVal Key As String, ByVal Value As Object)
        m_Cnn.Execute("Delete from t_r_syspara Where FKey='" & SQLEncode(Key) & "'")
        m_Cnn.Execute("Insert Into t_r_syspara(FKey,FValue,FVisible)Values('" & SQLEncode(Key) & "','" & SQLEncode(Value) & "',0)")
    End Sub

    ''' <summary>
    ''' Reads a shared setting on the given connection. A Nothing result returns DefaultValue, which
    ''' itself defaults to Nothing. Unlike the local readers it has no Try, so query errors reach
    ''' the caller.
    ''' </summary>
    Public Function ReadPublicValue(ByVal Cnn As EasyDBConnection, ByVal Key As String, Optional ByVal DefaultValue As Object = Nothing) As String
        ReadPublicValue = Cnn.GetSingleValue("Select FValue from t_r_syspara Where FKey='" & SQLEncode(Key) & "'")
        If ReadPublicValue Is Nothing Then
            Return DefaultValue
        End If
    End Function


    ''' <summary>
    ''' Reads a setting from t_private_para for the current login user (m_LoginUserID), so each user
    ''' keeps a separate value under the same key. A missing key returns DefaultValue; an error
    ''' shows a message and then returns DefaultValue.
    ''' </summary>
    Public Function ReadUserPrivateValue(ByVal Key As String, Optional ByVal DefaultValue As Object = "") As String
        Dim result As Object
        Try
            result = m_Cnn.GetSingleValue("Select FValue from t_private_para Where FUserID=" & m_LoginUserID & " And FKey='" & SQLEncode(Key) & "'")
            If result Is Nothing Then
                Return DefaultValue
            End If
            Return result
        Catch ex As Exception
            MsgBox("读配置文件出错，信息：" & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly)
        End Try
        Return DefaultValue
    End Function

    ''' <summary>
    ''' Per-user upsert done as a delete then an insert on m_Cnn, scoped to m_LoginUserID; errors
    ''' reach the caller.
    ''' </summary>
    Public Sub SaveUserPrivateValue(ByVal Key As String, ByVal Value As Object)
        m_Cnn.Execute("Delete from t_private_para Where FUserID=" & m_LoginUserID & " And FKey='" & SQLEncode(Key) & "'")
        m_Cnn.Execute("Insert Into t_private_para(FUserID,FKey,FValue)Values(" & m_LoginUserID & ",'" & SQLEncode(Key) & "','" & SQLEncode(Value) & "')")
    End Sub

    ''' <summary>
    ''' Removes one key for the current user only.
    ''' </summary>
    Public Sub DeleteUserPrivateValue(ByVal Key As String)

        Try
            m_Cnn.Execute("Delete from t_private_para Where FUserID=" & m_LoginUserID & " And FKey='" & SQLEncode(Key) & "'")
        Catch ex As Exception
            MsgBox("写配置文件出错，信息：" & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly)
        End Try

    End Sub

    ''' <summary>
    ''' Removes all of the current user's keys that start with KeyLike.
    ''' </summary>
    Public Sub DeleteUserPrivateValues(ByVal KeyLike As String)

        Try
            m_Cnn.Execute("Delete from t_private_para Where FUserID=" & m_LoginUserID & " And FKey like '" & SQLEncode(KeyLike) & "%'")
        Catch ex As Exception
            MsgBox("写配置文件出错，信息：" & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly)
        End Try

    End Sub

#End Region

#Region " 产生关键字 "

    ''' <summary>
    ''' Returns the code after CodeStr under FormatStr (or before it when Desc is True), working
    ''' from the rightmost position leftward like an odometer. "#" is a digit 0-9, "@" an upper-case
    ''' letter A-Z and "*" a lower-case letter a-z. "y", "m" and "d" are filled from the digits of
    ''' Today, and any other character is copied from FormatStr. The carry passes left through
    ''' literal and date positions; if it leaves the leftmost position the code is full and "" is
    ''' returned. An empty FormatStr returns Nothing.
    ''' </summary>
    Public Function GetNextFormatCode(ByVal CodeStr As String, ByVal FormatStr As String, Optional ByVal Desc As Boolean = False) As String
        Dim I As Short
        Dim OneChar, OneCode As String
        ' DChar, MChar and YChar count how many "d", "m" and "y" positions have been filled so far
        ' from the right; the count picks which digit of DateStr goes next.
        Dim DChar As Single = 0
        Dim MChar As Single = 0
        Dim YChar As Single = 0
        Dim DateStr As String
        Dim FirstCode As Boolean

        If FormatStr = "" Then Exit Function

        ' FirstCode stays True while the carry (or borrow) is pending. The first position that can
        ' absorb it sets it False, and every position to its left is then copied.
        FirstCode = True
        ' DateStr is yyyyMMdd, so the day digits sit at positions 7-8, the month at 5-6 and the
        ' year at 1-4.
        DateStr = Format(Today, "yyyyMMdd")
        I = Len(FormatStr)

749:
        ' Positions past the end of CodeStr give OneCode = "", which falls outside every character
        ' range below.
        OneChar = Mid(FormatStr, I, 1)
        OneCode = Mid(CodeStr, I, 1)
        Select Case OneChar
            Case "#"
                If Desc Then
                    If FirstCode Then
                        ' Descending digit: a non-zero digit is decremented and ends the borrow,
                        ' while "0" becomes "9" and passes the borrow left. Under "##", "10" gives
                        ' "09" and "00" gives "", because the borrow leaves the leftmost position.
                        If OneCode <> "0" Then
                            FirstCode = False
                            ' A non-digit here, including the "" past the end, becomes "9". This
                            ' is why the descending code of "" under "###" is "999".
                            If OneCode < "0" Or OneCode > "9" Then
                                GetNextFormatCode = "9" & GetNextFormatCode
                            Else
                                GetNextFormatCode = Trim(Str(Val(OneCode) - 1)) & GetNextFormatCode
                            End If
                        Else
                            GetNextFormatCode = "9" & GetNextFormatCode
                        End If
                    Else
                        GetNextFormatCode = IIf(OneCode >= "0" And OneCode <= "9", OneCode, "9") & GetNextFormatCode
                    End If
                Else
                    If FirstCode Then
                        ' Ascending digit: anything but "9" ends the carry. Under "###", "" gives
                        ' "000", "009" gives "010" and "999" gives "" (the code is full).
                        If OneCode <> "9" Then
                            FirstCode = False
                            ' An empty position becomes "0", not "1", so GetNextFormatCode("",
                            ' Format) yields the all-zero first code that GetDBKey and GetBillNo
                            ' compare against. A non-digit is read by Val as 0 and becomes "1".
                            GetNextFormatCode = IIf(OneCode = "", "0", Trim(Str(Val(OneCode) + 1))) & GetNextFormatCode
                        Else
                            GetNextFormatCode = "0" & GetNextFormatCode
                        End If
                    Else
                        ' Left of the carry, digits are kept and any non-digit becomes "0". That
                        ' replacement is what lets CodeIsFormated detect a wrong character,
                        ' because the round trip no longer matches.
                        GetNextFormatCode = IIf(OneCode >= "0" And OneCode <= "9", OneCode, "0") & GetNextFormatCode
                    End If
                End If
            ' The same rules over A-Z. Ascending, "Z" wraps to "A" with a carry; descending, "A"
            ' wraps to "Z" with a borrow. A character outside A-Z becomes "A" when ascending and
            ' "Z" when descending.
            Case "@"
                If Desc Then
                    If FirstCode Then
                        If OneCode <> "A" Then
                            FirstCode = False
                            If OneCode < "A" Or OneCode > "Z" Then
                                GetNextFormatCode = "Z" & GetNextFormatCode
                            Else
                                ' Asc and Chr step to the adjacent letter, e.g. "C" becomes "B".
                                GetNextFormatCode = Trim(Chr(Asc(OneCode) - 1)) & GetNextFormatCode
                            End If
                        Else
                            GetNextFormatCode = "Z" & GetNextFormatCode
                        End If
                    Else
                        GetNextFormatCode = IIf(OneCode >= "A" And OneCode <= "Z", OneCode, "Z") & GetNextFormatCode
                    End If
                Else
                    If FirstCode Then
                        If OneCode <> "Z" Then
                            FirstCode = False
                            If OneCode < "A" Or OneCode > "Z" Then
                                GetNextFormatCode = "A" & GetNextFormatCode
                            Else
                                ' For example, "B" becomes "C".
                                GetNextFormatCode = Trim(Chr(Asc(OneCode) + 1)) & GetNextFormatCode
                            End If
                        Else
                            GetNextFormatCode = "A" & GetNextFormatCode
                        End If
                    Else
                        GetNextFormatCode = IIf(OneCode >= "A" And OneCode <= "Z", OneCode, "A") & GetNextFormatCode
                    End If
                End If
            ' The same rules over a-z for the "*" character.
            Case "*"
                If Desc Then
                    If FirstCode Then
                        If OneCode <> "a" Then
                            FirstCode = False
                            If OneCode < "a" Or OneCode > "z" Then
                                GetNextFormatCode = "z" & GetNextFormatCode
                            Else
                                GetNextFormatCode = Trim(Chr(Asc(OneCode) - 1)) & GetNextFormatCode
                            End If
                        Else
                            GetNextFormatCode = "z" & GetNextFormatCode
                        End If
                    Else
                        GetNextFormatCode = IIf(OneCode >= "a" And OneCode <= "z", OneCode, "z") & GetNextFormatCode
                    End If
                Else
                    If FirstCode Then
                        If OneCode <> "z" Then
                            FirstCode = False
                            If OneCode < "a" Or OneCode > "z" Then
                                GetNextFormatCode = "a" & GetNextFormatCode
                            Else
                                GetNextFormatCode = Trim(Chr(Asc(OneCode) + 1)) & GetNextFormatCode
                            End If
                        Else
                            GetNextFormatCode = "a" & GetNextFormatCode
                        End If
                    Else
                        GetNextFormatCode = IIf(OneCode >= "a" And OneCode <= "z", OneCode, "a") & GetNextFormatCode
                    End If
                End If
            Case "d"
                ' The first "d" from the right takes the units digit of the day and the second
                ' takes the tens digit. DChar then resets, so "dddd" repeats the day twice.
                GetNextFormatCode = Mid(DateStr, 8 - DChar, 1) & GetNextFormatCode
                DChar = IIf(DChar = 1, 0, DChar + 1)

            Case "m"
                ' The same for the month: position 6, then 5, resetting after two.
                GetNextFormatCode = Mid(DateStr, 6 - MChar, 1) & GetNextFormatCode
                MChar = IIf(MChar = 1, 0, MChar + 1)

            Case "y"
                ' Year digits are taken from the right, at positions 4, 3, 2 and 1. "yy" gives the
                ' last two digits of the year and "yyyy" the full year.
                GetNextFormatCode = Mid(DateStr, 4 - YChar, 1) & GetNextFormatCode
                YChar = IIf(YChar = 3, 0, YChar + 1)

            Case Else
                ' Literal characters come from FormatStr, not CodeStr, so fixed prefixes and
                ' separators are forced into the result.
                GetNextFormatCode = OneChar & GetNextFormatCode

        End Select

        ' At the leftmost position the loop ends. A carry still pending means every counting
        ' position overflowed, so "" signals that the format has no room for another code.
        If I = 1 Then
            If Not FirstCode Then
                Exit Function
            Else
                GetNextFormatCode = ""
                Exit Function
            End If
        End If
        I = I - 1
        ' Jumps back to the label above to process the next position to the left.
        GoTo 749
    End Function

    ''' <summary>
    ''' True when CodeStr is exactly what the format can produce: stepping forward and then back
    ''' must rebuild the same string. With "####", "0005" goes to "0006" and back to "0005", so
    ''' True; "12A4" goes to "1205" and back to "1204", so False. A code longer than the format also
    ''' fails, as does one whose date digits come from a day other than Today; that is how
    ''' date-based counters restart.
    ''' </summary>
    Public Function CodeIsFormated(ByVal CodeStr As String, ByVal FormatStr As String) As Boolean
        CodeIsFormated = CodeStr = GetNextFormatCode(GetNextFormatCode(CodeStr, FormatStr), FormatStr, True)
    End Function


    ''' <summary>
    ''' Returns a new or validated key for FieldName in TableName, or "" on any failure. When DBKey
    ''' is an auto-code marker, it generates the next key from t_DBKey (format FFormat, last value
    ''' FMaxKey) and probes the table until it finds an unused value. With IsRegister it then stores
    ''' that value back as FMaxKey. Any other DBKey is taken as typed, optionally checked against
    ''' the format, and rejected if already used. Every failure rolls back a transaction open on
    ''' m_Cnn, shows a message and returns "".
    ''' </summary>
    Public Function GetDBKey(ByVal TableName As String, ByVal FieldName As String, Optional ByVal FieldType As DBKeyDataType = DBKeyDataType.String, Optional ByVal DBKey As String = "自动", Optional ByVal Format As String = "", Optional ByVal hStr As String = "", Optional ByVal CheckFormat As Boolean = False, Optional ByVal IsRegister As Boolean = True, Optional ByVal AddOrEdit As DBKeyAddOrEdit = DBKeyAddOrEdit.recAdd, Optional ByVal OldDBKey As String = "", Optional ByVal AttachFilter As String = "", Optional ByVal StartKey As String = "", Optional ByVal ExistPromptMsg As String = "此代码已使用！") As String

        Dim DQM As String
        Dim tb As DataTable
        Dim Key As String

        Try

            '*** 获取服务器的时间，赋值给 Today 变量
            Today = m_Cnn.GetSingleValue("Select GetDate()") '要求服务器的操作系统一定要是英文的

            ' Quote placed around key values in the probing SQL; numeric keys are compared
            ' unquoted.
            DQM = IIf(FieldType = DBKeyDataType.String, "'", "")

            DBKey = Trim(DBKey)
            ' OldDBKey is encoded once here and then placed into the SQL below as it is.
            OldDBKey = SQLEncode(OldDBKey)

            ' Any of the three marker texts, including the localized one, selects generation; any
            ' other text is treated as a key typed by the user.
            If DBKey = "自动" OrElse DBKey = "自动生成" OrElse DBKey = GetLanguageText("Bill.Component.DataWindow.AutoCode", "自动") Then
                Dim pN As Integer
                tb = New DataTable
                If m_Cnn.GetDataTable(tb, "Select FFormat,FMaxKey from t_DBKey where FTableName='" & SQLEncode(TableName) & "' And FFieldName='" & SQLEncode(FieldName) & "'") > 0 Then
                    If IsRegister Then
                        ' Writes FMaxKey onto itself. Nothing changes, but inside a transaction on
                        ' m_Cnn the t_DBKey row stays locked by this update until the caller
                        ' commits or rolls back.
                        m_Cnn.Execute("Update t_DBKey Set FMaxKey=FMaxKey where FTableName='" & SQLEncode(TableName) & "' And FFieldName='" & SQLEncode(FieldName) & "'")
                    End If
                    If FieldType = DBKeyDataType.String Then

                        If Format = "" Then
                            ' A Format passed by the caller wins; otherwise the stored FFormat is
                            ' used, or "#####" when that is blank.
                            Format = IIf(Trim(tb.Rows(0)("FFormat")) <> "", Trim(tb.Rows(0)("FFormat")), "#####")
                        End If
                        ' The stored maximum is continued only when registering and only if it
                        ' still fits the format; otherwise numbering starts from StartKey or from
                        ' the first code. Example: format "#####" with FMaxKey "00041" gives
                        ' "00042".
                        If IsRegister AndAlso CodeIsFormated(Trim(tb.Rows(0)("FMaxKey")), Format) Then

                            DBKey = GetNextFormatCode(Trim(tb.Rows(0)("FMaxKey")), Format)
                        Else
                            ' An empty StartKey yields the all-zero first code (for "#####",
                            ' "00000"). A non-empty StartKey is used unchanged, without a format
                            ' check.
                            If StartKey = "" Then
                                DBKey = GetNextFormatCode(StartKey, Format)
                            Else
                                DBKey = StartKey
                            End If
                        End If
                        ' If the candidate is the all-zero first code and its last "#" holds "0",
                        ' it is advanced once, so numbering begins at "00001" rather than "00000".
                        If DBKey = GetNextFormatCode("", Format) Then

                            pN = InStrRev(Format, "#")
                            If pN > 0 AndAlso Mid(DBKey, pN, 1) = "0" Then
                                DBKey = GetNextFormatCode(DBKey, Format)
                            End If
                        End If

                    Else
                        ' Numeric keys ignore the format and continue from FMaxKey plus one; a
                        ' blank or non-numeric FMaxKey reads as 0 through Val and gives 1.
                        DBKey = Val(tb.Rows(0)("FMaxKey")) + 1
                    End If
                Else
                    ' No t_DBKey row exists, so the key comes from Format (default "#####") and
                    ' StartKey. The FMaxKey update at the end matches no row in this case.
                    If FieldType = DBKeyDataType.String Then
                        Format = IIf(Trim(Format) <> "", Trim(Format), "#####")
                        If StartKey = "" Then
                            DBKey = GetNextFormatCode(StartKey, Format)
                        Else
                            DBKey = StartKey
                        End If
                        If DBKey = GetNextFormatCode("", Format) Then

                            pN = InStrRev(Format, "#")
                            If pN > 0 AndAlso Mid(DBKey, pN, 1) = "0" Then
                                DBKey = GetNextFormatCode(DBKey, Format)
                            End If
                        End If
                    Else
                        ' A numeric key with no registered maximum starts at 1.
                        DBKey = 1
                    End If
                End If

                tb.Dispose() : tb = Nothing

                ' An empty result here means the format had no room left after the stored maximum.
                If DBKey = "" Then
                    If m_Cnn.TransBegined Then m_Cnn.RollbackTrans()
                    MsgBox(GetLanguageText("Bill.Component.DataWindow.Prompt", "编码已满，请拓展编码格式！"), MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, GetLanguageText("MsgBoxTitle", "提示"))
                    GetDBKey = ""
                    Exit Function
                Else
                    Do While True
                        ' Checks whether hStr plus the candidate is already in the table,
                        ' excluding the record's old key when editing and limited by AttachFilter.
                        ' A hit advances the candidate and tries again, so keys entered by hand
                        ' are skipped rather than reused.
                        If m_Cnn.GetSingleValue("Select Count(" & FieldName & ") from " & TableName & " Where " & FieldName & "=" & DQM & SQLEncode(hStr & "" & DBKey) & DQM & IIf(AddOrEdit = DBKeyAddOrEdit.recEdit, IIf(Trim(OldDBKey) <> "", " And " & FieldName & "<>" & DQM & OldDBKey & DQM, ""), "") & IIf(Trim(AttachFilter) <> "", " And ", "") & AttachFilter) = 0 Then
                            Exit Do
                        Else
                            If FieldType = DBKeyDataType.String Then
                                ' Running off the end of the format while probing also ends with
                                ' the code-full message.
                                DBKey = GetNextFormatCode(Trim(DBKey), Format)
                                If DBKey = "" Then
                                    If m_Cnn.TransBegined Then m_Cnn.RollbackTrans()
                                    MsgBox(GetLanguageText("Bill.Component.DataWindow.Prompt", "编码已满，请拓展编码格式！"), MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, GetLanguageText("MsgBoxTitle", "提示"))
                                    GetDBKey = ""
                                    Exit Function
                                End If
                            Else
                                DBKey = DBKey + 1
                            End If
                        End If
                    Loop
                    If IsRegister Then
                        ' FMaxKey stores the candidate without the hStr prefix, which matches how
                        ' it is read and continued above.
                        m_Cnn.Execute("Update t_DBKey Set FMaxKey='" & SQLEncode(DBKey) & "' where FTableName='" & SQLEncode(TableName) & "' And FFieldName='" & SQLEncode(FieldName) & "'")
                    End If
                    ' The key returned is hStr followed by the generated part.
                    GetDBKey = hStr & "" & DBKey
                    Exit Function
                End If
            Else
                ' For a key typed by the user, CheckFormat takes the format from the argument,
                ' else from t_DBKey, else "#####".
                If CheckFormat Then
                    If Format = "" Then
                        Dim FormatStr As String
                        FormatStr = m_Cnn.GetSingleValue("Select FFormat from t_DBKey where FTableName='" & SQLEncode(TableName) & "' And FFieldName='" & SQLEncode(FieldName) & "'")
                        Format = IIf(Trim(FormatStr) <> "", Trim(FormatStr), "#####")
                    End If

                    If hStr = "" Then
                        If Not CodeIsFormated(DBKey, Format) Then
                            '提示编码不符合格式
                            If m_Cnn.TransBegined Then m_Cnn.RollbackTrans()
                            MsgBox(GetLanguageText("Bill.Component.DataWindow.Prompt2", "编码不符合格式") & "[" & Format & "]！", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, GetLanguageText("MsgBoxTitle", "提示"))
                            GetDBKey = ""
                            Exit Function
                        End If
                    Else
                        ' With a prefix, the key must start with hStr and the rest must fit the
                        ' format. For example, hStr "P" with format "###" accepts "P012" and
                        ' rejects "Q012" and "P12".
                        If Left(DBKey, Len(hStr)) <> hStr Or Not CodeIsFormated(Mid(DBKey, Len(hStr) + 1), Format) Then
                            '提示编码不符合格式
                            If m_Cnn.TransBegined Then m_Cnn.RollbackTrans()
                            MsgBox(GetLanguageText("Bill.Component.DataWindow.Prompt2", "编码不符合格式") & "[" & Format & "]！", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, GetLanguageText("MsgBoxTitle", "提示"))
                            GetDBKey = ""
                            Exit Function
                        End If
                    End If
                End If

                Key = DBKey
                ' The typed key is rejected if another row already has it. In edit mode the
                ' record's old key is excluded, so keeping the same key is allowed.
                If m_Cnn.GetSingleValue("Select Count(" & FieldName & ") from " & TableName & " Where " & FieldName & "=" & DQM & SQLEncode(Key) & DQM & IIf(AddOrEdit = DBKeyAddOrEdit.recEdit, IIf(Trim(OldDBKey) <> "", " And " & FieldName & "<>" & DQM & OldDBKey & DQM, ""), "") & IIf(Trim(AttachFilter) <> "", " And ", "") & AttachFilter) > 0 Then
                    If m_Cnn.TransBegined Then m_Cnn.RollbackTrans()
                    If ExistPromptMsg <> "" Then
                        ' Only the default message is replaced by its localized text. A custom
                        ' message is shown as given, and an empty one shows nothing.
                        If ExistPromptMsg = "此代码已使用！" Then
                            ExistPromptMsg = GetLanguageText("Bill.Component.DataWindow.CodeExists1", ExistPromptMsg)
                        End If
                        MsgBox(ExistPromptMsg, MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
                    End If
                    GetDBKey = ""
                Else
                    GetDBKey = Key
                End If

            End If
        Catch ex As Exception
            ' Any exception, including a failed GetDate query, rolls back the caller's transaction
            ' and returns "".
            If m_Cnn.TransBegined Then m_Cnn.RollbackTrans()
            MsgBox("生成关键字时出错，信息：" & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, GetLanguageText("MsgBoxTitle", "提示"))
            GetDBKey = ""
        End Try

    End Function

#End Region

#Region " 产生单号 "

    ''' <summary>
    ''' Bill-number counterpart of GetDBKey. Its settings come from the t_m_form row of TemplateID:
    ''' target table FUpdateTableName, format FCodeFormat, last number FMaxKey and FMultiData.
    ''' Uniqueness is checked on FBillNo in that table. It returns the number, or "" on failure with
    ''' the caller's transaction on m_Cnn rolled back.
    ''' </summary>
    Public Function GetBillNo(ByVal TemplateID As String, Optional ByVal DBKey As String = "自动", Optional ByVal Format As String = "", Optional ByVal CheckFormat As Boolean = False, Optional ByVal IsRegister As Boolean = True, Optional ByVal AddOrEdit As DBKeyAddOrEdit = DBKeyAddOrEdit.recAdd, Optional ByVal OldDBKey As String = "", Optional ByVal AttachFilter As String = "", Optional ByVal ExistPromptMsg As String = "此单号已使用！") As String

        Dim tb As DataTable
        Dim UpdateTableName As String
        Dim Key As String

        Try

            tb = New DataTable

            '*** 获取服务器的时间，赋值给 Today 变量
            Today = m_Cnn.GetSingleValue("Select GetDate()") '要求服务器的操作系统一定要是英文的

            DBKey = Trim(DBKey)

            If m_Cnn.GetDataTable(tb, "Select FUpdateTableName,isnull(FCodeFormat,'') as FCodeFormat,isnull(FMaxKey,'') as FMaxKey,FMultiData from t_m_form where FTemplateID='" & SQLEncode(TemplateID) & "'") > 0 Then

                UpdateTableName = tb.Rows(0)("FUpdateTableName")

                If Format = "" Then
                    ' The default bill format is six digits, "######".
                    Format = IIf(Trim(tb.Rows(0)("FCodeFormat")) <> "", Trim(tb.Rows(0)("FCodeFormat")), "######")
                End If
                ' With FMultiData set, several bill types share one table. The duplicate check is
                ' then limited to rows whose FBillType equals TemplateID, so each type numbers
                ' independently.
                If tb.Rows(0)("FMultiData") Then
                    AttachFilter = "FBillType='" & SQLEncode(TemplateID) & "'" & IIf(Trim(AttachFilter) <> "", " And ", "") & AttachFilter
                End If

            Else
                ' For an unknown template it rolls back, reports the problem and exits without
                ' setting a result, so the function returns Nothing rather than "".
                If m_Cnn.TransBegined Then m_Cnn.RollbackTrans()
                MsgBox("无效的单据编码，请先注册单据编码！", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, GetLanguageText("MsgBoxTitle", "提示"))
                tb.Dispose() : tb = Nothing
                Exit Function
            End If

            OldDBKey = SQLEncode(OldDBKey)

            If DBKey = "自动" OrElse DBKey = "自动生成" OrElse DBKey = GetLanguageText("Bill.Component.DataWindow.AutoCode", "自动") Then

                If IsRegister Then
                    ' The same no-op update as in GetDBKey, holding the t_m_form row for the rest
                    ' of the caller's transaction.
                    m_Cnn.Execute("Update t_m_form Set FMaxKey=FMaxKey where FTemplateID='" & SQLEncode(TemplateID) & "'")
                End If

                ' Unlike GetDBKey, the stored FMaxKey is continued even when IsRegister is False.
                ' If FMaxKey does not fit the format (blank, or with date digits from another
                ' day), numbering restarts at the second code: "######" gives "000001".
                If CodeIsFormated(Trim(tb.Rows(0)("FMaxKey")), Format) Then
                    DBKey = GetNextFormatCode(Trim(tb.Rows(0)("FMaxKey")), Format)
                Else
                    DBKey = GetNextFormatCode(GetNextFormatCode("", Format), Format)
                End If

                ' Guards against issuing the all-zero code, as GetDBKey does.
                If DBKey = GetNextFormatCode("", Format) Then
                    Dim pN As Integer
                    pN = InStrRev(Format, "#")
                    If pN > 0 AndAlso Mid(DBKey, pN, 1) = "0" Then
                        DBKey = GetNextFormatCode(DBKey, Format)
                    End If
                End If

                tb.Dispose() : tb = Nothing

                If DBKey = "" Then
                    If m_Cnn.TransBegined Then m_Cnn.RollbackTrans()
                    MsgBox(GetLanguageText("Bill.Component.DataWindow.Prompt", "编码已满，请拓展编码格式！"), MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, GetLanguageText("MsgBoxTitle", "提示"))
                    GetBillNo = ""
                    Exit Function
                Else
                    Do While True
                        ' Probes the bill table until the candidate number is unused, skipping
                        ' numbers already taken.
                        If m_Cnn.GetSingleValue("Select Count(*) from " & UpdateTableName & " Where FBillNo='" & SQLEncode(DBKey) & "'" & _
                                                IIf(AddOrEdit = DBKeyAddOrEdit.recEdit, IIf(Trim(OldDBKey) <> "", " And FBillNo<>'" & OldDBKey & "'", ""), "") & _
                                                IIf(Trim(AttachFilter) <> "", " And ", "") & AttachFilter) = 0 Then
                            Exit Do
                        Else

                            DBKey = GetNextFormatCode(Trim(DBKey), Format)
                            If DBKey = "" Then
                                If m_Cnn.TransBegined Then m_Cnn.RollbackTrans()
                                MsgBox(GetLanguageText("Bill.Component.DataWindow.Prompt", "编码已满，请拓展编码格式！"), MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, GetLanguageText("MsgBoxTitle", "提示"))
                                GetBillNo = ""
                                Exit Function
                            End If
                        End If
                    Loop
                    If IsRegister Then
                        ' When registering, the number found becomes the template's new FMaxKey.
                        m_Cnn.Execute("Update t_m_form Set FMaxKey='" & SQLEncode(DBKey) & "' where FTemplateID='" & SQLEncode(TemplateID) & "'")
                    End If
                    GetBillNo = DBKey
                    Exit Function

                End If
            Else
                ' For a bill number typed by the user, the format is checked only when CheckFormat
                ' is set; the duplicate check then follows, as in GetDBKey.
                tb.Dispose() : tb = Nothing
                If CheckFormat Then
                    If Not CodeIsFormated(DBKey, Format) Then
                        '提示编码不符合格式
                        If m_Cnn.TransBegined Then m_Cnn.RollbackTrans()
                        MsgBox(GetLanguageText("Bill.Component.DataWindow.Prompt2", "编码不符合格式") & "[" & Format & "]！", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, GetLanguageText("MsgBoxTitle", "提示"))
                        GetBillNo = ""
                        Exit Function
                    End If
                End If

                Key = DBKey
                If m_Cnn.GetSingleValue("Select Count(*) from " & UpdateTableName & " Where FBillNo='" & SQLEncode(Key) & "'" & _
                                        IIf(AddOrEdit = DBKeyAddOrEdit.recEdit, IIf(Trim(OldDBKey) <> "", " And FBillNo<>'" & OldDBKey & "'", ""), "") & _
                                        IIf(Trim(AttachFilter) <> "", " And ", "") & AttachFilter) > 0 Then
                    If m_Cnn.TransBegined Then m_Cnn.RollbackTrans()
                    If ExistPromptMsg <> "" Then
                        If ExistPromptMsg = "此单号已使用！" Then
                            ExistPromptMsg = GetLanguageText("Bill.Component.DataWindow.CodeExists2", ExistPromptMsg)
                        End If
                        MsgBox(ExistPromptMsg, MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
                    End If
                    GetBillNo = ""
                Else
                    GetBillNo = Key
                End If
            End If

        Catch ex As Exception
            If m_Cnn.TransBegined Then m_Cnn.RollbackTrans()
            MsgBox("生成单号时出错，信息：" & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, GetLanguageText("MsgBoxTitle", "提示"))
            GetBillNo = ""
        End Try

    End Function

#End Region

    ''' <summary>
    ''' Opens the account-creation dialog only when m_Cnn is the same object as m_CnnAccount. With
    ''' any other connection the current account is treated as a history account, and creation is
    ''' refused with a message.
    ''' </summary>
    Public Sub CreateAccountDB()
        If m_Cnn Is m_CnnAccount Then
            Dim frm As New frmActCreate
            frm.ShowDialog()
            frm.Dispose() : frm = Nothing
        Else
            MsgBox(GetLanguageText("User.frmActMgr.StringFolder.Prompt1", "当前帐套是历史帐套，不能从历史帐套中再建立新帐套，请切换到工作帐套！"), MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, GetLanguageText("MsgBoxTitle", "提示"))
        End If
    End Sub

    ''' <summary>
    ''' Opens account management for administrators only. The modal path disposes the form after
    ''' ShowDialog returns; the modeless form is left to close on its own.
    ''' </summary>
    Public Sub AccountMgr(Optional ByVal Modal As FormShowConstants = FormShowConstants.vbModeless)

        If ModSys.CheckIsAdministrator(Nothing, 0, True) Then
            Dim frm As New frmActMgr
            If Modal = FormShowConstants.vbModeless Then
                frm.Show()
            Else
                frm.ShowDialog()
                frm.Dispose() : frm = Nothing
            End If
        End If

    End Sub

    ''' <summary>
    ''' Always modeless here, with the form owned by Owner so that it stays above that window and
    ''' closes with it.
    ''' </summary>
    Public Sub AccountMgr(ByVal Owner As System.Windows.Forms.Form)

        If ModSys.CheckIsAdministrator(Nothing, 0, True) Then
            Dim frm As New frmActMgr

            frm.Owner = Owner
            frm.Show()
        End If

    End Sub

    ''' <summary>
    ''' Backs up the current account database through a separate connection to master, after the
    ''' user confirms the path and file name in frmActBackFile.
    ''' </summary>
    Public Sub DBBackup()
        Dim CnnBack As New EasyDBConnection
        If OpenCnn(CnnBack, m_AccountDBServer, m_AccountDBUser, m_AccountDBPWD, m_AccountDBSQLConnectType, "master", True) Then
            ' The command timeout is set to 0 before the long BACKUP statement runs on this
            ' connection.
            CnnBack.CommandTimeout = 0
            Dim frmBack As New frmActBackFile

            frmBack.CnnMaster = CnnBack
            ' A server name of "." is replaced by the server's actual name for display.
            frmBack.ServerName = UCase(IIf(m_AccountDBServer = ".", GetDBServerName(True), m_AccountDBServer))
            ' The default file name is the account database name, then the server's date and time
            ' to the second, then ".BAK", so repeated backups get distinct names.
            frmBack.txtFile.Text = m_AccountDBName & Format(GetServerDate(), "yyyyMMddHHmmss") & ".BAK"

            If frmBack.ShowDialog = System.Windows.Forms.DialogResult.OK Then

                Dim frm As New frmStatus
                frm.Label1.Text = GetLanguageText("User.frmActMgr.StringFolder.Prompt14", "正在备份数据库") & "【" & m_AccountDBName & "】..."
                frm.Show()
                frm.Refresh()

                Try
                    ' BACKUP TO DISK writes the file on the database server's machine, so the path
                    ' is a path on the server. WITH INIT overwrites any backup sets already in
                    ' that file.
                    CnnBack.Execute("BACKUP DATABASE [" & m_AccountDBName & "] TO DISK ='" & SQLEncode(frmBack.txtPath.Text & frmBack.txtFile.Text) & "' WITH INIT")
                    ' The status form is closed on both the success and the failure path.
                    frm.Close() : frm = Nothing

                    ' Only a successful backup is written to the operation log.
                    WriteOperateLog("备份数据库到" & frmBack.txtPath.Text & frmBack.txtFile.Text & "。", 0, Nothing)

                    MsgBox(GetLanguageText("User.frmActMgr.StringFolder.Prompt9", "备份成功！"), MsgBoxStyle.OKOnly + MsgBoxStyle.Information, GetLanguageText("MsgBoxTitle", "提示"))
                Catch ex As Exception
                    frm.Close() : frm = Nothing
                    MsgBox(GetLanguageText("User.frmActMgr.StringFolder.Prompt10", "数据备份失败！") & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, GetLanguageText("MsgBoxTitle", "提示"))
                End Try

            End If

            frmBack.Dispose() : frmBack = Nothing

        End If

        ' The master connection is disposed whether or not it opened.
        CnnBack.Dispose() : CnnBack = Nothing

    End Sub

    ''' <summary>
    ''' Opens the code-format settings form for administrators. When Owner is given the form is
    ''' always modeless and owned, and Modal is ignored.
    ''' </summary>
    Public Sub DataCodeFormatSet(Optional ByVal Owner As System.Windows.Forms.Form = Nothing, Optional ByVal Modal As FormShowConstants = FormShowConstants.vbModeless)

        If ModSys.CheckIsAdministrator(Nothing, 0, True) Then
            Dim resFrm As New frmCodeFormatSet
            If Owner Is Nothing Then
                If Modal = FormShowConstants.vbModal Then
                    resFrm.ShowDialog()
                    resFrm.Dispose() : resFrm = Nothing
                Else
                    resFrm.Show()
                End If
            Else
                resFrm.Owner = Owner
                resFrm.Show()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds a connection for source SystemID from its t_DBSource row but does not open it.
    ''' SystemID 0 returns the given Cnn itself, so the result must not be disposed in that case. A
    ''' missing row or an unrecognized FDBType returns Nothing.
    ''' </summary>
    Public Function BuildSrcConnection(ByVal Cnn As EasyDBConnection, ByVal SystemID As Integer) As EasyDBConnection

        If SystemID = 0 Then
            Return Cnn
        End If

        Dim r As DataRow

        r = Cnn.GetSingleRow("Select * from t_DBSource Where FSystemID=" & SystemID)

        If r Is Nothing Then
            Return Nothing
        End If

        BuildSrcConnection = Nothing

        Select Case r("FDBType")
            Case "SQL Server"
                BuildSrcConnection = New EasyDBConnection
                ' FSQLConnectType 0 uses Windows integrated security. Any other value uses the
                ' stored user and the password passed through Cryptogram.
                If r("FSQLConnectType") = 0 Then
                    BuildSrcConnection.ConnectionString = "workstation id=" & r("FServerName") & ";packet size=4096;integrated security=SSPI;data source=" & r("FServerName") & ";persist security info=False;initial catalog=" & r("FDBName")
                Else
                    BuildSrcConnection.ConnectionString = "workstation id=" & r("FServerName") & ";packet size=4096;user id=" & r("FDBUser") & ";data source=" & r("FServerName") & ";persist security info=True;initial catalog=" & r("FDBName") & ";password=" & Cryptogram(r("FDBPWD"))
                End If

            Case "Oracle"
                BuildSrcConnection = New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.OracleClient)
                BuildSrcConnection.ConnectionString = "Data Source=" & r("FServerName") & ";User ID=" & r("FDBUser") & ";password=" & Cryptogram(r("FDBPwd")) & ";Unicode=True"

            Case "Access"
                ' This source type is created with the AlwaysClose keep mode, unlike the other
                ' types.
                BuildSrcConnection = New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.OleDB, EasyDBConnection.ConnectionKeepTypeEnum.AlwaysClose)
                BuildSrcConnection.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=" & r("FDBUser") & ";Jet OLEDB:Database Password=" & Cryptogram(r("FDBPwd")) & ";Data Source=" & r("FServerName")

            Case "Odbc"
                BuildSrcConnection = New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.Odbc)
                BuildSrcConnection.ConnectionString = "Dsn=" & r("FServerName") & ";uid=" & r("FDBUser") & ";pwd=" & Cryptogram(r("FDBPwd"))

            Case "WebService"
                BuildSrcConnection = New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.WebService)
                ' For this type FServerName leads the string, ahead of the database and password
                ' fields.
                BuildSrcConnection.ConnectionString = r("FServerName") & ";database=" & r("FDBName") & ";pwd=" & Cryptogram(r("FDBPwd"))

        End Select

    End Function

    ''' <summary>
    ''' Closes every open BillManagerForm and returns True if all of them went away. It stops at the
    ''' first form still undisposed after Close, such as one whose closing was cancelled; it then
    ''' returns False and leaves the remaining forms open.
    ''' </summary>
    Public Function CloseEditorForms() As Boolean
        Dim i As Integer
        ' Walks OpenForms backwards because closing a form removes it from the collection, which
        ' would shift the indexes in a forward loop.
        For i = System.Windows.Forms.Application.OpenForms.Count - 1 To 0 Step -1
            ' Closing one form can close others as well, so the index is checked against the
            ' current count before it is used.
            If i < System.Windows.Forms.Application.OpenForms.Count Then
                Dim frm As Form = System.Windows.Forms.Application.OpenForms.Item(i)

                If Not (TypeOf frm Is BillManagerForm) Then
                    Continue For
                End If
                frm.Close()
                If Not frm.IsDisposed Then
                    Return False
                End If
            End If
        Next
        Return True
    End Function

End Module
