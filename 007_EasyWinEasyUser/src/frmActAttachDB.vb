' Attaches an existing SQL Server data file to a server as an account database and records it in
' the system's t_AccountInfo table through m_Cnn. The browse button opens a connection to master
' from the server and login fields on this form and passes it to a file-picking dialog. The OK
' handler validates the input and checks the file and database name on that server. It then runs
' sp_attach_db and reads the start and end dates from the attached database's own t_AccountInfo
' before inserting the registration row. If any step after the attach fails, DetachAttachedDB
' removes the database again, so a half-registered attach is not left behind.
Imports System.Windows.Forms

Friend Class frmActAttachDB
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Hands the master connection to frmActAttachDBFile through CnnMaster and closes it once the
    ''' dialog returns. On OK the database name defaults to the file name without its extension, so
    ''' "D:\Data\abc.mdf" gives "abc".
    ''' </summary>
    Private Sub btnGetMdfFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetMdfFile.Click
        Dim cnn As EasyDBConnection

        cnn = New EasyDBConnection
        If OpenCnn(cnn, cmbDBServerName.Text, TxtDBUser.Text, TxtDBPWD.Text, _
            IIf(rdoCnnectType1.Checked, SQLConnectType.Windows身份, SQLConnectType.SQLServer身份), _
            "master", True) = False Then
            cnn.Dispose()
            cnn = Nothing
            Exit Sub
        End If

        Dim f As frmActAttachDBFile

        f = New frmActAttachDBFile
        f.CnnMaster = cnn
        If f.ShowDialog = DialogResult.OK Then
            txtMDFFile.Text = f.txtFile.Text
            txtDBName.Text = IO.Path.GetFileNameWithoutExtension(txtMDFFile.Text)
        End If
        f.Dispose()
        f = Nothing

        cnn.Close()
        cnn.Dispose()
        cnn = Nothing
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order: fields are filled, the code has no forbidden characters, and
    ''' the code and name are unique in m_Cnn. Only after all of these does it open the server
    ''' connection.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If Trim(txtDBName.Text) = "" Then
            MsgBox("请指定帐套数据库名称！", MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
            txtDBName.Focus()
            Exit Sub
        ElseIf Trim(txtMDFFile.Text) = "" Then
            MsgBox("请指定帐套数据库文件！", MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
            txtMDFFile.Focus()
            Exit Sub
        End If

        If Trim(txtCode.Text) = "" Then
            txtCode.Focus()
            MsgBox(GetLanguageText("User.frmActRestore.StringFolder.Prompt1", "请指定注册代码！"), MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        ElseIf InStr(txtCode.Text, ".") > 0 Or InStr(txtCode.Text, ",") > 0 Or InStr(txtCode.Text, "'") > 0 Then
            MsgBox("帐套代码中不能包含"".,'""之类字符！", MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
            txtCode.Focus()
            Exit Sub
        End If
        If Trim(txtName.Text) = "" Then
            txtName.Focus()
            MsgBox(GetLanguageText("User.frmActRestore.StringFolder.Prompt2", "请指定注册名称！"), MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If

        ' Uniqueness is checked against the registration table reached through m_Cnn, not against
        ' the target server opened later as cnn.
        If Not IsUnique(m_Cnn, "t_AccountInfo", "FCode", Trim(txtCode.Text), DBKeyAddOrEdit.recAdd, "", "", GetLanguageText("User.frmActRestore.StringFolder.Prompt5", "该注册代码已使用！"), DBKeyDataType.String) Then
            txtCode.Focus()
            Exit Sub
        End If
        If Not IsUnique(m_Cnn, "t_AccountInfo", "FName", Trim(txtName.Text), DBKeyAddOrEdit.recAdd, "", "", GetLanguageText("User.frmActRestore.StringFolder.Prompt6", "该注册名称已使用！"), DBKeyDataType.String) Then
            txtName.Focus()
            Exit Sub
        End If

        Dim frmS As frmStatus

        frmS = New frmStatus
        frmS.Label1.Text = "正在附加帐套数据库..."
        frmS.Show()
        frmS.Refresh()

        Dim cnn As EasyDBConnection

        cnn = New EasyDBConnection
        If OpenCnn(cnn, cmbDBServerName.Text, TxtDBUser.Text, TxtDBPWD.Text, _
            IIf(rdoCnnectType1.Checked, SQLConnectType.Windows身份, SQLConnectType.SQLServer身份), _
            "master", True) = False Then
            cnn.Dispose()
            cnn = Nothing
            frmS.Close()
            Exit Sub
        End If
        Dim dtbTemp As DataTable

        ' xp_fileexist runs on the database server, so the path is tested as the server sees it. A
        ' 0 in the first column of the first row means the file was not found.
        dtbTemp = cnn.GetDataTable("xp_fileexist '" & Replace(txtMDFFile.Text, "'", "''") & "'")
        If dtbTemp.Rows(0).Item(0) = 0 Then
            cnn.Dispose()
            cnn = Nothing
            frmS.Close()

            MsgBox("指定帐套数据库文件不存在！", MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
            txtMDFFile.Focus()
            Exit Sub
        ElseIf cnn.GetSingleValue("Select Count(*) From sysdatabases Where name='" & Replace(txtDBName.Text, "'", "''") & "'") > 0 Then
            cnn.Dispose()
            cnn = Nothing
            frmS.Close()

            MsgBox("指定的帐套数据库名称已经存在！", MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
            txtDBName.Focus()
            Exit Sub
        End If

        Dim strSQL As String
        ' Tells the outer Catch whether the database was actually attached and must be detached
        ' during cleanup.
        Dim blnAttached As Boolean = False
        ' Only @filename1 is passed, so the attach is given just the chosen data file.
        strSQL = "sp_attach_db @dbname = '" & Replace(Trim(txtDBName.Text), "'", "''") & "', @filename1 = '" & Replace(txtMDFFile.Text, "'", "''") & "'"
        Try
            cnn.Execute(strSQL)
            blnAttached = True

            Dim dtmStartDate, dtmEndDate As String

            Dim cnnNew As EasyDBConnection
            ' These strings are pasted into the INSERT as SQL literals. Each exit path below
            ' either overwrites them with quoted values or leaves the method.
            dtmStartDate = "NULL"
            dtmEndDate = "NULL"
            cnnNew = New EasyDBConnection
            If OpenCnn(cnnNew, cmbDBServerName.Text, TxtDBUser.Text, TxtDBPWD.Text, _
                IIf(rdoCnnectType1.Checked, SQLConnectType.Windows身份, SQLConnectType.SQLServer身份), _
                Trim(txtDBName.Text), True) Then
                '读取起始日期和截止日期
                Try
                    Dim dr As DataRow
                    ' If this select fails, the attached file is not a usable account database.
                    ' The handler then detaches it and stops.
                    dr = cnnNew.GetSingleRow("Select FStartDate,FEndDate from t_AccountInfo")
                    dtmStartDate = "'" & dr("FStartDate") & "'"
                    dtmEndDate = "'" & dr("FEndDate") & "'"
                Catch ex As Exception
                    cnnNew.Dispose()
                    cnnNew = Nothing
                    DetachAttachedDB(cnn)
                    cnn.Dispose()
                    cnn = Nothing
                    frmS.Close()
                    MsgBox(GetLanguageText("User.frmActRestore.StringFolder.Prompt11", "无效的帐套数据库，请核对！"), MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
                    Exit Sub
                End Try
            Else
                cnnNew.Dispose()
                cnnNew = Nothing
                DetachAttachedDB(cnn)
                cnn.Dispose()
                cnn = Nothing
                frmS.Close()
                MsgBox(GetLanguageText("User.frmActRestore.StringFolder.Prompt12", "无法连接帐套数据库，导致系统无法读取帐套起始和截止日期！"), MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
                Exit Sub
            End If
            ' From here on the only cleanup still needed on failure is the outer Catch's detach.
            cnnNew.Dispose()
            cnnNew = Nothing

            '向系统账套信息表中增加一行
            strSQL = "Insert Into t_AccountInfo(FID,FCode,FName,FDBServerName,FConnectType," & _
                    "FDBUserName,FDBPWD,FDBName,FStartDate,FEndDate,FComment,FDisabled,FIndex)values(" & _
                    GetDBKey("t_AccountInfo", "FID", DBKeyDataType.Numeric, "自动", "", "", False, True, DBKeyAddOrEdit.recAdd, "", "", "", "此代码已使用！") & ",'" & _
                    EasyFC.SQLEncode(Trim(txtCode.Text)) & "','" & _
                    EasyFC.SQLEncode(Trim(txtName.Text)) & "','" & _
                    EasyFC.SQLEncode(Trim(cmbDBServerName.Text)) & "'," & _
                    IIf(rdoCnnectType1.Checked, 0, 1) & ",'" & _
                    EasyFC.SQLEncode(Trim(TxtDBUser.Text)) & "','" & _
                    EasyFC.SQLEncode(Cryptogram(TxtDBPWD.Text)) & "','" & _
                    Replace(Trim(txtDBName.Text), "'", "''") & "'," & dtmStartDate & "," & dtmEndDate & ",'" & EasyFC.SQLEncode(txtComment.Text) & "',0," & _
                    m_Cnn.GetSingleValue("Select max(FIndex)+1 from t_AccountInfo") & ")"
            ' The registration row goes into the system database, not the newly attached one.
            m_Cnn.Execute(strSQL)

            cnn.Dispose()
            cnn = Nothing

            frmS.Close()
            frmS = Nothing

            MsgBox("帐套数据库附加成功！", MsgBoxStyle.Information, GetLanguageText("MsgBoxTitle", "提示"))
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            If cnn IsNot Nothing Then
                If blnAttached Then DetachAttachedDB(cnn)
                cnn.Dispose()
                cnn = Nothing
            End If
            frmS.Close()
            frmS = Nothing

            MsgBox("附加帐套数据库错误，信息：" & ex.Message, MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
        End Try
    End Sub

    ''' <summary>
    ''' Uses the current database name text, which the OK handler has already used for the attach.
    ''' Errors are swallowed so the caller's own message is shown instead.
    ''' </summary>
    Private Sub DetachAttachedDB(ByVal cnn As EasyDBConnection)
        Try
            cnn.Execute("sp_detach_db @dbname = '" & Replace(Trim(txtDBName.Text), "'", "''") & "'")
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Applies language text and the skin to the form's controls before it is displayed.
    ''' </summary>
    Private Sub frmActAttachDB_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetFormLanguage("User.frmActAttachDB", LanguageName, Me)
        SetSkin(Me, ModSkin.Skin)
    End Sub
End Class
