Imports Easy.Win.EasyDB
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyFC
Imports System.Windows.Forms

Partial Module ModMain

    ''' <summary>
    ''' Replaces system variables first through SetSysPara, then each [name] placeholder with the
    ''' value of that parameter on the form. The value is wrapped in the mark GetMark gives for the
    ''' parameter's type, and it is SQL-encoded only when that mark is not empty. Example: with an
    ''' empty mark and a value of 5, "FQty&gt;[Qty]" becomes "FQty&gt;5".
    ''' </summary>
    Public Function SetDynFilter(ByVal Form As Object, ByVal DynFilter As String) As String
        '--设置系统参数,变量
        DynFilter = SetSysPara(CnnMain, DynFilter)

        Try
            Dim st As Integer
            Dim stp As Integer
            Dim fd As String
            Dim vl As String
            Dim mk As String

            ' InStr is 1-based, so st is the position of the '[' and 0 means no placeholder is
            ' left.
            st = InStr(DynFilter, "[")
            While st > 0
                ' If no ']' follows, stp is 0 and Mid$ gets a negative length, which throws. The
                ' Catch reports it, and the filter is returned with the replacements made so far.
                stp = InStr(st + 1, DynFilter, "]")
                fd = Mid$(DynFilter, st + 1, stp - st - 1)
                vl = ""
                ' Empty brackets "[]" are left in the text as they are.
                If fd <> "" Then
                    vl = GetParameterValue(Form, fd)
                    mk = GetMark(GetParameterDataType(Form, fd))
                    If mk <> "" Then
                        vl = SQLEncode(vl)
                    End If

                    ' The whole "[name]", brackets included, is replaced by mark + value + mark.
                    DynFilter = Left$(DynFilter, st - 1) + mk + vl + mk + Mid$(DynFilter, stp + 1)
                End If

                ' The next search starts after the inserted text, so a '[' inside a substituted
                ' value is never read as a placeholder. For example, "a=[x] and b=[y]" with x = 5
                ' and mark "'" becomes "a='5' and b=[y]", and the search resumes at 3+2+1 = 6,
                ' just after the closing quote. For "[]" it resumes after the ']'.
                If fd <> "" Then st = InStr(st + Len(mk) * 2 + Len(vl), DynFilter, "[") Else st = InStr(stp + 1, DynFilter, "[")
            End While
        Catch e As Exception
            ' Errors are shown to the user, not raised, so the caller always gets a string back.
            MsgBox("动态过滤条件定义错误，信息：" & e.Message, MsgBoxStyle.OkOnly)
        End Try

        Return DynFilter
    End Function


    '过滤方案明细表 t_filterprojDetail

    '    FProjName,  - 过滤方案名称
    '    FGridID,      - 按照表格的ID版本
    '    FIndex,        - 过滤过序号
    '    FJoin,          - 过滤项的关系   Or / And
    '    FFieldAlias,   - 过滤的字段别名
    '    FOperater,     - 操作符
    '    FInputValue,   - 输入值
    '    FReturnValue,   - 返回值
    '    FDescriptValue,  - 描述值

    Public Sub SaveLocalProjToMainDefault(ByVal QueryID As String, ByVal QueryType As QueryTypeEnum, Optional ByVal AttachFilterID As String = Nothing) '保存本地默认方案到总库的默认方案
        ' All reads and writes here go through the local SQLite connection. The default scheme
        ' stored under the attach-specific ID is copied to the plain ID "w-<type>-<QueryID>".
        Dim CnnLocal As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)

        ' When the local config cannot be opened nothing is copied, but the connection is still
        ' closed and disposed below.
        If EasyUser.GetLocalConfigConnection(CnnLocal) Then '获取本地配置文件
            Dim TmpTB As DataTable
            ' With an empty or missing AttachFilterID, LocalID equals MainID, so the copy rewrites
            ' the same rows in place.
            Dim LocalID As String = "w-" & CType(QueryType, String) & "-" & QueryID & IIf(AttachFilterID <> "", "-" & AttachFilterID, "")
            Dim MainID As String = "w-" & CType(QueryType, String) & "-" & QueryID

            ' The rows are read before the delete. When the two IDs are equal, deleting first
            ' would remove the source rows before they could be copied.
            TmpTB = CnnLocal.GetDataTable("Select * from t_filterprojDetail where FFilterID='" & SQLEncode(LocalID) & "' And FProjName='默认方案'") '查找指定的方案
            CnnLocal.Execute("Delete from t_filterprojDetail where FFilterID='" & SQLEncode(MainID) & "' And FProjName='默认方案'") '删除已有方案
            Dim dr As DataRow
            For Each dr In TmpTB.Rows
                ' Each row is rebuilt field by field. FGridID and FIndex go in unquoted as
                ' numbers, and the text fields are encoded; & "" turns DBNull into an empty
                ' string.
                CnnLocal.Execute("Insert Into t_filterprojDetail(FFilterID,FProjName,FGridID,FIndex,FJoin,FFieldAlias,FOperater,FInputValue,FReturnValue,FDescriptValue)values('" & _
                SQLEncode(MainID) & "','默认方案'," & _
                dr("FGridID") & "," & _
                dr("FIndex") & ",'" & _
                SQLEncode(dr("FJoin") & "") & "','" & _
                SQLEncode(dr("FFieldAlias") & "") & "','" & _
                SQLEncode(dr("FOperater") & "") & "','" & _
                SQLEncode(dr("FInputValue") & "") & "','" & _
                SQLEncode(dr("FReturnValue") & "") & "','" & _
                SQLEncode(dr("FDescriptValue") & "") & "')")
            Next
            TmpTB.Dispose()
        End If
        CnnLocal.Close()
        CnnLocal.Dispose()
        CnnLocal = Nothing
    End Sub

    ''' <summary>
    ''' This is the reverse of SaveLocalProjToMainDefault, also entirely within the local store. The
    ''' default scheme under the plain ID replaces the default under the attach-specific ID.
    ''' </summary>
    Public Sub LoadLocalProjFromMainDefault(ByVal QueryID As String, ByVal QueryType As QueryTypeEnum, Optional ByVal AttachFilterID As String = Nothing) '将主库默认方案加载到本地
        Dim CnnLocal As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
        If EasyUser.GetLocalConfigConnection(CnnLocal) Then '获取本地配置文件
            Dim TmpTB As DataTable
            Dim MainID As String = "w-" & CType(QueryType, String) & "-" & QueryID
            Dim LocalID As String = "w-" & CType(QueryType, String) & "-" & QueryID & IIf(AttachFilterID <> "", "-" & AttachFilterID, "")

            ' As in the save direction, the source is read before the target is deleted, so equal
            ' IDs are still copied correctly.
            TmpTB = CnnLocal.GetDataTable("Select * from t_filterprojDetail where FFilterID='" & SQLEncode(MainID) & "' And FProjName='默认方案'") '查找指定的方案
            CnnLocal.Execute("Delete from t_filterprojDetail where FFilterID='" & SQLEncode(LocalID) & "' And FProjName='默认方案'") '删除已有方案
            Dim dr As DataRow
            For Each dr In TmpTB.Rows
                CnnLocal.Execute("Insert Into t_filterprojDetail(FFilterID,FProjName,FGridID,FIndex,FJoin,FFieldAlias,FOperater,FInputValue,FReturnValue,FDescriptValue)values('" & _
                SQLEncode(LocalID) & "','默认方案'," & _
                dr("FGridID") & "," & _
                dr("FIndex") & ",'" & _
                SQLEncode(dr("FJoin") & "") & "','" & _
                SQLEncode(dr("FFieldAlias") & "") & "','" & _
                SQLEncode(dr("FOperater") & "") & "','" & _
                SQLEncode(dr("FInputValue") & "") & "','" & _
                SQLEncode(dr("FReturnValue") & "") & "','" & _
                SQLEncode(dr("FDescriptValue") & "") & "')")
            Next
            TmpTB.Dispose()
        End If
        CnnLocal.Close()
        CnnLocal.Dispose()
        CnnLocal = Nothing
    End Sub

    ''' <summary>
    ''' Reads the local default scheme and stores it in the main database as the scheme named
    ''' ProjName, under the same attach-specific ID. A Nothing ProjName becomes an empty name
    ''' through &amp; "".
    ''' </summary>
    Public Sub SaveLocalProjToPublic(ByVal QueryID As String, ByVal QueryType As QueryTypeEnum, Optional ByVal AttachFilterID As String = Nothing, Optional ByVal ProjName As String = Nothing) '保存本地方案到总库公共方案
        Dim CnnLocal As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
        If EasyUser.GetLocalConfigConnection(CnnLocal) Then '获取本地配置文件
            Dim TmpTB As DataTable
            Dim LocalID As String = "w-" & CType(QueryType, String) & "-" & QueryID & IIf(AttachFilterID <> "", "-" & AttachFilterID, "")

            TmpTB = CnnLocal.GetDataTable("Select * from t_filterprojDetail where FFilterID='" & SQLEncode(LocalID) & "' And FProjName='默认方案'") '查找指定的方案
            ' This delete runs even when the local default has no rows, so saving an empty default
            ' removes the named scheme from the main database.
            CnnMain.Execute("Delete from t_filterprojDetail where FFilterID='" & SQLEncode(LocalID) & "' And FProjName='" & SQLEncode(ProjName & "") & "'") '删除已有方案
            Dim dr As DataRow
            For Each dr In TmpTB.Rows
                CnnMain.Execute("Insert Into t_filterprojDetail(FFilterID,FProjName,FGridID,FIndex,FJoin,FFieldAlias,FOperater,FInputValue,FReturnValue,FDescriptValue)values('" & _
                SQLEncode(LocalID) & "','" & SQLEncode(ProjName & "") & "'," & _
                dr("FGridID") & "," & _
                dr("FIndex") & ",'" & _
                SQLEncode(dr("FJoin") & "") & "','" & _
                SQLEncode(dr("FFieldAlias") & "") & "','" & _
                SQLEncode(dr("FOperater") & "") & "','" & _
                SQLEncode(dr("FInputValue") & "") & "','" & _
                SQLEncode(dr("FReturnValue") & "") & "','" & _
                SQLEncode(dr("FDescriptValue") & "") & "')")
            Next
            TmpTB.Dispose()
        End If
        CnnLocal.Close()
        CnnLocal.Dispose()
        CnnLocal = Nothing
    End Sub

    ''' <summary>
    ''' Reads the scheme named ProjName from the main database and makes it the local default under
    ''' the same attach-specific ID.
    ''' </summary>
    Public Sub LoadPublicProjToLocal(ByVal QueryID As String, ByVal QueryType As QueryTypeEnum, Optional ByVal AttachFilterID As String = Nothing, Optional ByVal ProjName As String = Nothing) '将主库方案加载为默认方案
        Dim CnnLocal As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
        If EasyUser.GetLocalConfigConnection(CnnLocal) Then '获取本地配置文件
            Dim TmpTB As DataTable
            Dim LocalID As String = "w-" & CType(QueryType, String) & "-" & QueryID & IIf(AttachFilterID <> "", "-" & AttachFilterID, "")

            TmpTB = CnnMain.GetDataTable("Select * from t_filterprojDetail where FFilterID='" & SQLEncode(LocalID) & "' And FProjName='" & SQLEncode(ProjName & "") & "'") '查找指定的方案
            ' If the named scheme has no rows, the local default is left untouched rather than
            ' emptied.
            If TmpTB.Rows.Count > 0 Then
                CnnLocal.Execute("Delete from t_filterprojDetail where FFilterID='" & SQLEncode(LocalID) & "' And FProjName='默认方案'") '删除已有方案
                Dim dr As DataRow
                For Each dr In TmpTB.Rows
                    CnnLocal.Execute("Insert Into t_filterprojDetail(FFilterID,FProjName,FGridID,FIndex,FJoin,FFieldAlias,FOperater,FInputValue,FReturnValue,FDescriptValue)values('" & _
                    SQLEncode(LocalID) & "','默认方案'," & _
                    dr("FGridID") & "," & _
                    dr("FIndex") & ",'" & _
                    SQLEncode(dr("FJoin") & "") & "','" & _
                    SQLEncode(dr("FFieldAlias") & "") & "','" & _
                    SQLEncode(dr("FOperater") & "") & "','" & _
                    SQLEncode(dr("FInputValue") & "") & "','" & _
                    SQLEncode(dr("FReturnValue") & "") & "','" & _
                    SQLEncode(dr("FDescriptValue") & "") & "')")
                Next
            End If
            TmpTB.Dispose()
        End If
        CnnLocal.Close()
        CnnLocal.Dispose()
        CnnLocal = Nothing
    End Sub

    ''' <summary>
    ''' Like LoadPublicProjToLocal, the scheme is read from the main database under the
    ''' attach-specific ID. It is written into the local default under the plain ID, without the
    ''' attach suffix.
    ''' </summary>
    Public Sub LoadPublicProjToToMainDefault(ByVal QueryID As String, ByVal QueryType As QueryTypeEnum, Optional ByVal AttachFilterID As String = Nothing, Optional ByVal ProjName As String = Nothing) '将公共方案加载为默认方案
        Dim CnnLocal As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
        If EasyUser.GetLocalConfigConnection(CnnLocal) Then '获取本地配置文件
            Dim TmpTB As DataTable
            Dim LocalID As String = "w-" & CType(QueryType, String) & "-" & QueryID & IIf(AttachFilterID <> "", "-" & AttachFilterID, "")
            Dim MainID As String = "w-" & CType(QueryType, String) & "-" & QueryID

            TmpTB = CnnMain.GetDataTable("Select * from t_filterprojDetail where FFilterID='" & SQLEncode(LocalID) & "' And FProjName='" & SQLEncode(ProjName & "") & "'") '查找指定的方案
            ' The current local default is replaced only when the named scheme exists.
            If TmpTB.Rows.Count > 0 Then
                CnnLocal.Execute("Delete from t_filterprojDetail where FFilterID='" & SQLEncode(MainID) & "' And FProjName='默认方案'") '删除已有方案
                Dim dr As DataRow
                For Each dr In TmpTB.Rows
                    CnnLocal.Execute("Insert Into t_filterprojDetail(FFilterID,FProjName,FGridID,FIndex,FJoin,FFieldAlias,FOperater,FInputValue,FReturnValue,FDescriptValue)values('" & _
                    SQLEncode(MainID) & "','默认方案'," & _
                    dr("FGridID") & "," & _
                    dr("FIndex") & ",'" & _
                    SQLEncode(dr("FJoin") & "") & "','" & _
                    SQLEncode(dr("FFieldAlias") & "") & "','" & _
                    SQLEncode(dr("FOperater") & "") & "','" & _
                    SQLEncode(dr("FInputValue") & "") & "','" & _
                    SQLEncode(dr("FReturnValue") & "") & "','" & _
                    SQLEncode(dr("FDescriptValue") & "") & "')")
                Next
            End If
            TmpTB.Dispose()
        End If
        CnnLocal.Close()
        CnnLocal.Dispose()
        CnnLocal = Nothing
    End Sub
End Module
