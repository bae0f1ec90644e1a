''' <summary>
''' 结转新帐套：当前工作帐套在新的起始日期前的数据存入一个历史帐套数据库(整库复制)，工作帐套中删去这些单据。
''' 依次发出 BeforeCreateAccountDB(可取消)、每张单据表的 OnDeleteWorkAccountDB、AfterCreateAccountDB 和 OnAfterCreateAccountDB。
''' </summary>
Friend Class frmActCreate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rolls the working account set over into a history set. After checks and a cancellable
    ''' before-event, the whole account database is backed up and restored under the history name.
    ''' Next, dated rows older than the new start date are deleted from each bill table, and the
    ''' history set is registered in t_AccountInfo. Finally the after-events are raised. The master
    ''' connection runs backup and restore, m_CnnAccount supplies the table list, m_Cnn runs deletes
    ''' and registration, and a status window stays open throughout.
    ''' </summary>
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtCode As System.Windows.Forms.TextBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents txtDBName As System.Windows.Forms.TextBox
    Friend WithEvents dtpStartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label : Me.Label2 = New System.Windows.Forms.Label : Me.Label3 = New System.Windows.Forms.Label : Me.Label4 = New System.Windows.Forms.Label
        Me.txtCode = New System.Windows.Forms.TextBox : Me.txtName = New System.Windows.Forms.TextBox : Me.txtDBName = New System.Windows.Forms.TextBox
        Me.dtpStartDate = New System.Windows.Forms.DateTimePicker
        Me.btnOK = New System.Windows.Forms.Button : Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.Label1.SetBounds(12, 15, 110, 20) : Me.Label1.Text = "历史帐套代码："
        Me.txtCode.SetBounds(125, 12, 200, 21) : Me.txtCode.Name = "txtCode"
        Me.Label2.SetBounds(12, 45, 110, 20) : Me.Label2.Text = "历史帐套名称："
        Me.txtName.SetBounds(125, 42, 200, 21) : Me.txtName.Name = "txtName"
        Me.Label3.SetBounds(12, 75, 110, 20) : Me.Label3.Text = "历史数据库："
        Me.txtDBName.SetBounds(125, 72, 200, 21) : Me.txtDBName.Name = "txtDBName"
        Me.Label4.SetBounds(12, 105, 110, 20) : Me.Label4.Text = "新的起始日期："
        Me.dtpStartDate.SetBounds(125, 102, 200, 21) : Me.dtpStartDate.Name = "dtpStartDate"
        Me.btnOK.SetBounds(169, 138, 75, 25) : Me.btnOK.Text = "确定(&O)" : Me.btnOK.Name = "btnOK"
        Me.btnCancel.SetBounds(250, 138, 75, 25) : Me.btnCancel.Text = "取消(&C)" : Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ClientSize = New System.Drawing.Size(340, 175)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.txtCode, Me.Label2, Me.txtName, Me.Label3, Me.txtDBName, Me.Label4, Me.dtpStartDate, Me.btnOK, Me.btnCancel})
        Me.AcceptButton = Me.btnOK : Me.CancelButton = Me.btnCancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False : Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "frmActCreate"
        Me.Text = "结转新帐套"
        Me.ResumeLayout(False)
    End Sub

    Private Sub frmActCreate_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetFormLanguage("User.frmActCreate", LanguageName, Me)
        SetSkin(Me, ModSkin.Skin)
        ' The default start is 1 January of the server's current year, and the suggested history
        ' database name appends the year before. For server year Y, the name is the account
        ' database name plus '_' plus Y-1.
        dtpStartDate.Value = New Date(GetServerDate().Year, 1, 1)
        txtDBName.Text = m_AccountDBName & "_" & (dtpStartDate.Value.Year - 1)
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If Trim(txtCode.Text) = "" OrElse Trim(txtName.Text) = "" OrElse Trim(txtDBName.Text) = "" Then
            MsgBox("请输入历史帐套的代码、名称和数据库！", MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
            Exit Sub
        End If
        ' A code that IsUnique rejects ends the rollover here, before any database work starts.
        If Not ModDB.IsUnique(m_Cnn, "t_AccountInfo", "FCode", Trim(txtCode.Text), DBKeyAddOrEdit.recAdd, "", "", "该帐套代码已使用！", DBKeyDataType.String) Then Exit Sub
        Dim StartDate As Date = dtpStartDate.Value.Date
        Dim eb As New EventHandler.BeforeCreateAccountDBEventArgs
        eb.m_StartDate = StartDate
        ' Handlers can veto the rollover through eb.Cancel; nothing has been changed yet at this
        ' point.
        m_EventHandler._BeforeCreateAccountDB(eb)
        If eb.Cancel Then Exit Sub

        Dim frm As New frmStatus
        frm.Show()
        Dim CnnMaster As New EasyDBConnection
        ' Created with the AlwaysOpen keep type and later passed to the after-event handlers in
        ' ea; it is closed in Finally.
        Dim CnnHistory As New EasyDBConnection(m_DBConnectionType, EasyDBConnection.ConnectionKeepTypeEnum.AlwaysOpen)
        Try
            ' An Exit Sub inside Try still runs Finally, so the status window is closed and both
            ' connections are released.
            If Not OpenCnn(CnnMaster, m_AccountDBServer, m_AccountDBUser, m_AccountDBPWD, m_AccountDBSQLConnectType, "master", True) Then Exit Sub
            ' A timeout of 0 means no command time limit, which lets a full-database backup or
            ' restore run as long as it needs.
            CnnMaster.CommandTimeout = 0
            '整库复制为历史帐套
            frm.Label1.Text = "正在复制帐套数据库..." : frm.Refresh()
            ' The file name has no folder, so SQL Server writes it to its default backup
            ' directory. The timestamp keeps successive rollovers apart, and WITH INIT overwrites
            ' any backup sets already in that file.
            Dim BackFile As String = m_AccountDBName & "_" & Format(Now, "yyyyMMddHHmmss") & ".BAK"
            Dim Paras As New EasyDBConnection.ParameterCollection
            Paras.Add("@File", BackFile, System.Data.SqlDbType.NVarChar)
            ' Doubling ']' keeps the name a single bracketed identifier. The same @File parameter
            ' is reused by the restore that follows.
            CnnMaster.Execute("BACKUP DATABASE [" & Replace(m_AccountDBName, "]", "]]") & "] TO DISK=@File WITH INIT", Paras)
            ' No MOVE clause is given, so the restored files take the physical file names recorded
            ' in the backup.
            CnnMaster.Execute("RESTORE DATABASE [" & Replace(Trim(txtDBName.Text), "]", "]]") & "] FROM DISK=@File", Paras)
            If Not OpenCnn(CnnHistory, m_AccountDBServer, m_AccountDBUser, m_AccountDBPWD, m_AccountDBSQLConnectType, Trim(txtDBName.Text), True) Then Exit Sub

            '工作帐套中删去起始日期前的单据
            For Each Row As DataRow In m_CnnAccount.GetDataTable("Select FTemplateID,FUpdateTableName from t_m_form Where FClass=0 And FUpdateTableName<>''").Rows
                ' Each bill form (FClass=0 with an update table) raises its own event. The delete
                ' then uses ed.TableName and ed.AttachFilter as they stand after the handlers have
                ' run.
                Dim ed As New EventHandler.OnDeleteWorkAccountDBEventArgs
                ' The end date is the last day that belongs to the history set: the start date
                ' minus one day, which is also the FEndDate registered below.
                ed.m_EndDate = StartDate.AddDays(-1)
                ed.m_TableName = Row("FUpdateTableName")
                m_EventHandler._OnDeleteWorkAccountDB(ed)
                ' A handler that cancels leaves that table's rows untouched and the loop moves on
                ' to the next form.
                If ed.Cancel Then Continue For
                frm.Label1.Text = "正在删除" & ed.TableName & "中结转前的数据..." : frm.Refresh()
                ' Tables without an FDate column are skipped, since there is no date to compare.
                If m_Cnn.FieldExists(ed.TableName, "FDate") Then
                    Dim pd As New EasyDBConnection.ParameterCollection
                    pd.Add("@Date", StartDate, System.Data.SqlDbType.DateTime)
                    ' Deletes rows strictly earlier than the start date. A non-blank AttachFilter
                    ' is ANDed in parentheses; for example, 'FStatus=1' yields '... Where
                    ' FDate<@Date And (FStatus=1)'.
                    m_Cnn.Execute("Delete from " & ed.TableName & " Where FDate<@Date" & IIf(Trim(ed.AttachFilter & "") <> "", " And (" & ed.AttachFilter & ")", ""), pd)
                End If
            Next

            '登记历史帐套
            Dim pr As New EasyDBConnection.ParameterCollection
            ' The next ID is max(FID)+1, which is 1 on an empty table. The same value fills
            ' FIndex, so the new set sorts last in the manager's FIndex, FID order unless larger
            ' FIndex values exist.
            pr.Add("@ID", Val(IsNullValue(m_Cnn.GetSingleValue("Select IsNull(max(FID),0)+1 from t_AccountInfo"))), System.Data.SqlDbType.Int)
            pr.Add("@Code", Trim(txtCode.Text), System.Data.SqlDbType.NVarChar)
            pr.Add("@Name", Trim(txtName.Text), System.Data.SqlDbType.NVarChar)
            pr.Add("@Server", m_AccountDBServer, System.Data.SqlDbType.NVarChar)
            pr.Add("@ConnectType", CInt(m_AccountDBSQLConnectType), System.Data.SqlDbType.Int)
            pr.Add("@User", m_AccountDBUser, System.Data.SqlDbType.NVarChar)
            ' The stored password is the Cryptogram result of the current account password, not
            ' the typed text.
            pr.Add("@Pwd", Cryptogram(m_AccountDBPWD), System.Data.SqlDbType.NVarChar)
            pr.Add("@DBName", Trim(txtDBName.Text), System.Data.SqlDbType.NVarChar)
            pr.Add("@EndDate", StartDate.AddDays(-1), System.Data.SqlDbType.DateTime)
            ' FDisabled=0 makes the new set appear in the account manager list.
            m_Cnn.Execute("Insert Into t_AccountInfo(FID,FCode,FName,FDBServerName,FConnectType,FDBUserName,FDBPWD,FDBName,FDisabled,FIndex,FEndDate)Values(@ID,@Code,@Name,@Server,@ConnectType,@User,@Pwd,@DBName,0,@ID,@EndDate)", pr)

            Dim ea As New EventHandler.AfterCreateAccountDBEventArgs
            ea.m_AccountCode = Trim(txtCode.Text)
            ea.m_AccountName = Trim(txtName.Text)
            ea.m_StartDate = StartDate
            ea.m_CnnHistoryAccount = CnnHistory
            ea.frmProgress = frm
            ' Both after-events share one args object, so a ProcessError set in either is seen
            ' below. The handlers also receive the open history connection and the status form.
            m_EventHandler._OnAfterCreateAccountDB(ea)
            m_EventHandler._AfterCreateAccountDB(ea)
            If ea.ProcessError Then
                MsgBox("结转时出错，请检查！", MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
            Else
                WriteOperateLog("结转新帐套，历史帐套：" & Trim(txtName.Text), 0, Nothing)
                MsgBox("结转完成！", MsgBoxStyle.Information, GetLanguageText("MsgBoxTitle", "提示"))
                ' DialogResult OK is set only on success; after a reported error or an exception
                ' the dialog stays open.
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            End If
        Catch ex As Exception
            MsgBox("结转新帐套出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
        Finally
            ' Runs on every path, including the early Exit Subs. The master connection is
            ' disposed, while the history connection is closed.
            frm.Close()
            CnnMaster.Dispose()
            CnnHistory.Close()
        End Try
    End Sub
End Class
