Imports Easy.Win

''' <summary>
''' The import routines of ModData.Import that have no counterpart in EasyUser's update module
''' (event scripts, help, relation synchronisation) and the language-pack export. The files are
''' the Jet databases the Export routines write.
''' </summary>
Partial Module ModData

    ''' <summary>Opens an import or export file.</summary>
    Private Function OpenFile(ByVal FileName As String) As EasyDBConnection
        Dim FileCnn As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.OleDB, EasyDBConnection.ConnectionKeepTypeEnum.AlwaysOpen)
        FileCnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & FileName
        FileCnn.Open()
        Return FileCnn
    End Function

    ''' <summary>
    ''' Replaces the event scripts of each script class in the file (.eve, t_script) by the file's
    ''' rows. True when done; a failure shows a message and changes nothing.
    ''' </summary>
    Public Function ImportEventScripts(ByVal FileName As String) As Boolean
        Dim FileCnn As EasyDBConnection = Nothing
        Try
            FileCnn = OpenFile(FileName)
            Cnn.BeginTrans()
            Try
                For Each Row As DataRow In FileCnn.GetDataTable("Select distinct FClass from t_script").Rows
                    Dim Paras As New EasyDBConnection.ParameterCollection
                    Paras.Add("@Class", Row("FClass"), SqlDbType.Int)
                    Cnn.Execute("Delete from t_script Where FClass=@Class", Paras)
                Next
                FileCnn.CopyData("t_script", Cnn, "")
                Cnn.CommitTrans()
            Catch
                Cnn.RollbackTrans()
                Throw
            End Try
            Return True
        Catch ex As Exception
            MsgBox("导入事件定义及脚本出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            Return False
        Finally
            If FileCnn IsNot Nothing Then FileCnn.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Replaces the help of the class the file holds (.hlp; t_ExportType.HelpClass): the
    ''' designer's help in the center database, the system's help in the account database.
    ''' </summary>
    Public Function ImportHlp(ByVal FileName As String) As Boolean
        Dim FileCnn As EasyDBConnection = Nothing
        Try
            FileCnn = OpenFile(FileName)
            Dim HelpClass As String = CStr(EasyFC.IsNull(FileCnn.GetSingleValue("Select HelpClass from t_ExportType"), "", "", False))
            Dim ToCnn As EasyDBConnection = IIf(HelpClass = "Designer", CnnDBCenter, ModMain.Cnn)
            Dim Where As String = IIf(HelpClass = "Designer", "FSystem='Designer'", "FSystem<>'Designer'")
            ToCnn.BeginTrans()
            Try
                ToCnn.Execute("Delete from t_help Where " & Where)
                ToCnn.Execute("Delete from t_help_dir Where " & Where)
                FileCnn.CopyData("t_help", ToCnn, "")
                FileCnn.CopyData("t_help_dir", ToCnn, "")
                ToCnn.CommitTrans()
            Catch
                ToCnn.RollbackTrans()
                Throw
            End Try
            Return True
        Catch ex As Exception
            MsgBox("导入帮助信息出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            Return False
        Finally
            If FileCnn IsNot Nothing Then FileCnn.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Replaces the relation synchronisation and exclusion settings (.relsyn, t_bill_relsyn) by
    ''' the file's rows, as frmRelMgr exports them all together.
    ''' </summary>
    Public Function ImportRelSynSet(ByVal FileName As String) As Boolean
        Dim FileCnn As EasyDBConnection = Nothing
        Try
            FileCnn = OpenFile(FileName)
            Cnn.BeginTrans()
            Try
                Cnn.Execute("Delete from t_bill_relsyn")
                FileCnn.CopyData("t_bill_relsyn", Cnn, "")
                Cnn.CommitTrans()
            Catch
                Cnn.RollbackTrans()
                Throw
            End Try
            Return True
        Catch ex As Exception
            MsgBox("导入关联同步设置出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            Return False
        Finally
            If FileCnn IsNot Nothing Then FileCnn.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Writes a language pack (.lan) as EasyUser's ImportLanguage reads it: the language
    ''' (t_LanguageType), whether it is an incremental pack (t_ImportType.FAdd), the language
    ''' objects and the language's texts. With ParentKey only that branch of the object tree
    ''' (the object and everything below it) goes into the pack.
    ''' </summary>
    Public Function ExportLanguage(ByVal FileName As String, ByVal LanguageName As String, ByVal Add As Boolean, ByVal ParentKey As String) As Boolean
        Try
            Dim Catalog As New ADOX.CatalogClass
            Catalog.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FileName & ";")
            Catalog.ActiveConnection.Close()
            Catalog = Nothing
        Catch ex As Exception
            MsgBox("生成文件" & FileName & "出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            Return False
        End Try
        Dim FileCnn As EasyDBConnection = Nothing
        Try
            FileCnn = OpenFile(FileName)
            ModReportData.CreateTableLike(FileCnn, "t_LanguageType")
            ModReportData.CreateTableLike(FileCnn, "t_LanguageObject")
            ModReportData.CreateTableLike(FileCnn, "t_LanguageData")
            FileCnn.Execute("CREATE TABLE `t_ImportType` (`FAdd` Bit NULL)")
            Dim Paras As New EasyDBConnection.ParameterCollection
            Paras.Add("@Add", Add, SqlDbType.Bit)
            FileCnn.Execute("Insert Into t_ImportType(FAdd) Values(@Add)", Paras)
            Dim Language As String = EasyFC.SQLEncode(LanguageName)
            Cnn.CopyData("t_LanguageType", FileCnn, "FLanguageName='" & Language & "'")
            If ParentKey = "" Then
                Cnn.CopyData("t_LanguageObject", FileCnn, "")
                Cnn.CopyData("t_LanguageData", FileCnn, "FLanguageName='" & Language & "'")
            Else
                For Each Key As String In BranchKeys(ParentKey)
                    Cnn.CopyData("t_LanguageObject", FileCnn, "FKey='" & EasyFC.SQLEncode(Key) & "'")
                    Cnn.CopyData("t_LanguageData", FileCnn, "FLanguageName='" & Language & "' And FKey='" & EasyFC.SQLEncode(Key) & "'")
                Next
            End If
            Return True
        Catch ex As Exception
            MsgBox("导出语言包出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, "提示")
            Return False
        Finally
            If FileCnn IsNot Nothing Then FileCnn.Dispose()
        End Try
    End Function

    ''' <summary>The key of a language object and the keys of all objects below it.</summary>
    Private Function BranchKeys(ByVal ParentKey As String) As List(Of String)
        Dim Children As New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)
        For Each Row As DataRow In Cnn.GetDataTable("Select FKey,FParent from t_LanguageObject").Rows
            Dim Parent As String = CStr(EasyFC.IsNull(Row("FParent"), "", "", False))
            If Not Children.ContainsKey(Parent) Then Children(Parent) = New List(Of String)
            Children(Parent).Add(CStr(Row("FKey")))
        Next
        Dim Keys As New List(Of String)
        Dim Pending As New Queue(Of String)
        Pending.Enqueue(ParentKey)
        While Pending.Count > 0
            Dim Key As String = Pending.Dequeue()
            If Keys.Contains(Key) Then Continue While
            Keys.Add(Key)
            If Children.ContainsKey(Key) Then
                For Each Child As String In Children(Key)
                    Pending.Enqueue(Child)
                Next
            End If
        End While
        Return Keys
    End Function

End Module
