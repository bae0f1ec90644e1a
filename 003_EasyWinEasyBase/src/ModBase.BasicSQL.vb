' Builds the SELECT statement for an item class from the metadata in t_ItemClass and
' t_ItemPropDesc, and turns default-value strings into values. GetBasicSQL reads the class's
' table, group table, data style and ordered property list. It then builds three strings in step:
' a select list, a chain of joins to each referenced table, and a Where clause of row-visibility
' checks. Each visibility check calls dbo.OperateAllow with ModMain.UserID. GetDefaultValue runs
' "@sql:" defaults as queries, resolves other "@" values as system variables, and returns plain
' text unchanged.
Imports System.Data.SqlClient
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyWhere
Imports Easy.Win.FC
Imports Easy.Win.EasyUser
Imports System.Runtime.InteropServices.Marshal
Imports Easy.Win.DB
Imports C1.Win.C1FlexGrid
Imports Easy.Win.MiriBex
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices
Imports AForge.Video.DirectShow
Imports AForge.Video
Imports Easy.Win.EasyReport
Imports System.Math

Partial Module ModBase

    ''' <summary>
    ''' ItemClassID may be either a class ID or the class's SQL table name; the result is Select,
    ''' then the joins, then the optional Where clause.
    ''' </summary>
    Public Function GetBasicSQL(ByVal CnnMain As EasyDBConnection, ByVal ItemClassID As String, Optional ByVal ExceptImageColumn As Boolean = True, Optional ByVal ShowNodeDataFullPath As Boolean = False, Optional ByVal JoinPublicTable As Boolean = False) As String
        Dim RecordProtectJoinPart As String
        Dim DataStyle As Int16
        Dim ItemPropList As DataTable
        Dim SelPart As String
        Dim JoinPart As String
        Dim GroupTableName As String
        Dim i As Int32
        Dim OrgTableName As String
        Dim NewColumnName As String
        Dim RecordProtect As Int16
        Dim SQLTableName As String
        Dim JoinTable As String
        Dim SQLPos As Int32
        Dim LocalPos As Int32
        SelPart = "Select "
        OrgTableName = CnnMain.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & Replace(ItemClassID, "'", "''") & "'")
        ' No table was found for the given ID, so the argument is taken as the table name and the
        ' real class ID is looked up from it. For example, passing "t_Customer" sets OrgTableName
        ' to "t_Customer" and sets ItemClassID to that table's FItemClassID.
        If OrgTableName = "" Then
            OrgTableName = ItemClassID
            ItemClassID = CnnMain.GetSingleValue("Select FItemClassID from t_ItemClass Where FSQLTableName='" & Replace(ItemClassID, "'", "''") & "'")
        End If
        GroupTableName = CnnMain.GetSingleValue("Select FGroupTableName from t_ItemClass Where FItemClassID='" & Replace(ItemClassID, "'", "''") & "'")
        DataStyle = CnnMain.GetSingleValue("Select FDataStyle from t_ItemClass Where FItemClassID='" & Replace(ItemClassID, "'", "''") & "'")
        JoinPart = "From " & OrgTableName
        If JoinPublicTable Then
            JoinPart = JoinPart & " Inner Join t_Item on " & OrgTableName & ".FID=t_Item.FID"
        End If
        ' Image and document columns are left out when ExceptImageColumn is set; ordering by
        ' FIndex fixes the column order of the result.
        ItemPropList = CnnMain.GetDataTable("Select * from t_ItemPropDesc Where FItemClassID='" & Replace(ItemClassID, "'", "''") & "'" & IIf(ExceptImageColumn, " And FDataType<>'图像' And FDataType<>'文档'", "") & " Order by FIndex")
        For i = 0 To ItemPropList.Rows.Count - 1
            ' If FExpress contains "sql:" anywhere, in any case, the column is an SQL expression
            ' rather than a stored column.
            SQLPos = InStr(LCase(ItemPropList.Rows(i)("FExpress")), "sql:")
            If SQLPos = 0 Then
                ' A column with no source table, or one whose source field is FName, is read
                ' straight from the base table.
                If Trim(EasyFC.IsNull(ItemPropList.Rows(i)("FSrcTable"), "", "", False)) = "" OrElse LCase(Trim(ItemPropList.Rows(i)("FSrcField"))) = "fname" Then ''FSrcTable基表字段
                    If DataStyle = 1 Then ''列表
                        ' In list-style classes (DataStyle 1), FName is replaced by FFullName
                        ' aliased as FName, so callers still find a column called FName.
                        If ShowNodeDataFullPath Then
                            If LCase(ItemPropList.Rows(i)("FSQLColumnName")) = "fname" Then
                                SelPart = SelPart & OrgTableName & ".FFullName as FName,"
                                GoTo EndOfLoop
                            End If
                        End If
                    End If
                    SelPart = SelPart & OrgTableName & "." & ItemPropList.Rows(i)("FSQLColumnName") & ","
                Else
                    SelPart = SelPart & OrgTableName & "." & ItemPropList.Rows(i)("FSQLColumnName") & ","
                    ' The join alias is built from the column name and the source field, so the
                    ' same source table can be joined once per column. For example, FDeptID with
                    ' FSrcField FID and FDisplayField FName gives alias FDeptID_FID and output
                    ' column FDeptID_FName.
                    SQLTableName = Trim(ItemPropList.Rows(i)("FSQLColumnName")) & "_" & Trim(ItemPropList.Rows(i)("FSrcField"))
                    NewColumnName = Trim(ItemPropList.Rows(i)("FSQLColumnName")) & "_" & Trim(ItemPropList.Rows(i)("FDisplayField"))
                    If ShowNodeDataFullPath Then
                        ' The full path is shown only for the parent column: when it points at
                        ' t_ItemGroup, at the same list-style table, or at a group table that is
                        ' itself list-style.
                        If LCase(ItemPropList.Rows(i)("FSQLColumnName")) = "fparentid" AndAlso ((LCase(Trim(ItemPropList.Rows(i)("FSrcTable"))) = "t_itemgroup" Or (DataStyle = 1 AndAlso LCase(Trim(ItemPropList.Rows(i)("FSrcTable"))) = LCase(OrgTableName))) Or (Not (LCase(Trim(ItemPropList.Rows(i)("FSrcTable"))) = "t_itemgroup")) AndAlso CnnMain.GetSingleValue("Select FDataStyle from t_ItemClass Where FSQLTableName='" & GroupTableName & "'") = 1) Then ''生成字段的全路径
                            SelPart = SelPart & SQLTableName & ".FFullName As " & NewColumnName & ","
                        Else
                            SelPart = SelPart & SQLTableName & "." & ItemPropList.Rows(i)("FDisplayField") & " As " & NewColumnName & ","
                        End If
                    Else
                        SelPart = SelPart & SQLTableName & "." & ItemPropList.Rows(i)("FDisplayField") & " As " & NewColumnName & ","
                    End If
                    ' A parent column that points at the class's own group table gets its own join
                    ' and visibility rules.
                    If LCase(ItemPropList.Rows(i)("FSQLColumnName")) = "fparentid" AndAlso LCase(Trim(ItemPropList.Rows(i)("FSrcTable"))) = LCase(GroupTableName) Then
                        JoinPart = JoinPart & " Left Outer Join " & ItemPropList.Rows(i)("FSrcTable") & " " & SQLTableName & " On " & OrgTableName & "." & ItemPropList.Rows(i)("FSQLColumnName") & "=" & SQLTableName & "." & ItemPropList.Rows(i)("FSrcField")
                        ' For a tree-shaped group table, FNodeKey is also selected. When
                        ' FRecordViewProtect is 1, a row is kept if it is top-level (FParentID=0)
                        ' or if the user may view its group.
                        If LCase(GroupTableName) = "t_itemgroup" Or CnnMain.GetSingleValue("Select FDataStyle from t_ItemClass Where FSQLTableName='" & GroupTableName & "'") = 1 Then
                            SelPart = SelPart & SQLTableName & ".FNodeKey,"
                            RecordProtect = CnnMain.GetSingleValue("select FRecordViewProtect from t_ItemClass Where FItemClassID='" & Replace(ItemClassID, "'", "''") & "'")
                            If RecordProtect = 1 Then
                                RecordProtectJoinPart = RecordProtectJoinPart & IIf(RecordProtectJoinPart = "", " Where ", " And ") & "(" & OrgTableName & ".FParentID=0 Or dbo.OperateAllow(" & SQLTableName & ".FViewableUsers," & ModMain.UserID & ")=1)"
                            End If
                            GoTo EndOfLoop
                        Else
                            ' Otherwise a second join reaches t_ItemGroup through the group row's
                            ' parent. Mode 1 checks the users of t_ItemGroup, and mode 2 checks
                            ' the users of the group row; top-level rows pass in both modes.
                            JoinPart = JoinPart & " Left Outer Join t_ItemGroup" & " On " & SQLTableName & "." & ItemPropList.Rows(i)("FSQLColumnName") & "=t_ItemGroup.FID"
                            RecordProtect = CnnMain.GetSingleValue("select FRecordViewProtect from t_ItemClass Where FSQLTableName='" & GroupTableName & "'")
                            If RecordProtect = 1 Then
                                RecordProtectJoinPart = RecordProtectJoinPart & IIf(RecordProtectJoinPart = "", " Where ", " And ") & "(" & OrgTableName & ".FParentID=0 Or " & SQLTableName & ".FParentID=0 Or dbo.OperateAllow(t_ItemGroup.FViewableUsers," & ModMain.UserID & ")=1)"
                            ElseIf RecordProtect = 2 Then
                                RecordProtectJoinPart = RecordProtectJoinPart & IIf(RecordProtectJoinPart = "", " Where ", " And ") & "(" & OrgTableName & ".FParentID=0 Or " & SQLTableName & ".FParentID=0 Or dbo.OperateAllow(" & SQLTableName & ".FViewableUsers," & ModMain.UserID & ")=1)"
                            End If
                        End If
                    Else
                        ' A left join keeps base rows whose reference is empty or has no match;
                        ' their display columns come back null.
                        JoinPart = JoinPart & " Left Outer Join " & ItemPropList.Rows(i)("FSrcTable") & " " & SQLTableName & " On " & OrgTableName & "." & ItemPropList.Rows(i)("FSQLColumnName") & "=" & SQLTableName & "." & ItemPropList.Rows(i)("FSrcField")
                        ''如果要参照的关联表相对于基础表有数据权限表控制，则加相对于要参照的关联表的实体和分类表是否有权限控制
                        If LCase(ItemPropList.Rows(i)("FSrcTable")) = LCase(OrgTableName) AndAlso ItemPropList.Rows(i)("FRelDataProtectMap") Then
                            If CnnMain.GetSingleValue("Select FRecordViewProtect from t_ItemClass Where FSQLTableName='" & ItemPropList.Rows(i)("FSrcTable") & "'") = 2 Then
                                RecordProtectJoinPart = RecordProtectJoinPart & IIf(RecordProtectJoinPart = "", " Where ", " And ") & "(" & SQLTableName & ".FID Is Null Or dbo.OperateAllow(" & SQLTableName & ".FViewableUsers," & ModMain.UserID & ")=1)"
                            End If
                        End If
                    End If
                End If
            Else
                LocalPos = InStr(LCase(ItemPropList.Rows(i)("FExpress")), "local:")
                ' The expression is the text after "sql:", cut at "local:" when that comes later.
                ' For example, "sql:a+b local:x" gives SQLPos 1 and LocalPos 9, so Mid takes 4
                ' characters from position 5, which is "a+b ".
                If SQLPos > LocalPos Or LocalPos = 0 Then
                    JoinTable = Mid(ItemPropList.Rows(i)("FExpress"), SQLPos + 4)
                Else
                    JoinTable = Mid(ItemPropList.Rows(i)("FExpress"), SQLPos + 4, LocalPos - SQLPos - 4)
                End If
                SelPart = SelPart & JoinTable & " As " & ItemPropList.Rows(i)("FSQLColumnName") & ","
            End If
EndOfLoop:
        Next
        ' Class-wide mode 2 requires each base row itself to be viewable by the current user.
        If CnnMain.GetSingleValue("select FRecordViewProtect from t_ItemClass Where FItemClassID='" & Replace(ItemClassID, "'", "''") & "'") = 2 Then
            RecordProtectJoinPart = RecordProtectJoinPart & IIf(RecordProtectJoinPart = "", " Where ", " And ") & "dbo.OperateAllow(" & OrgTableName & ".FViewableUsers," & ModMain.UserID & ")=1"
        End If
        ' Drops the trailing comma of the select list. RecordProtectJoinPart is Nothing when no
        ' rule applied, so no Where clause is appended.
        GetBasicSQL = Strings.Left(SelPart, Len(SelPart) - 1) & " " & JoinPart & RecordProtectJoinPart
    End Function

    ''' <summary>
    ''' 输入的默认值字符串
    ''' </summary>
    ''' <param name="DefaultValue">字符串</param>
    ''' <remarks></remarks>
    Public Function GetDefaultValue(ByVal [DefaultValue] As String) As Object
        ' The "@" prefix marks a value to compute; any other text is used literally.
        If Strings.Left([DefaultValue], 1) = "@" Then 'sql语句或直接放值
            If LCase(Strings.Left([DefaultValue], 5)) = "@sql:" Then 'sql语句处理
                Dim tmpSQL As String
                ' The "@sql:" prefix is checked on the raw string, but the query is taken from the
                ' trimmed string starting at position 6.
                tmpSQL = Mid(Trim([DefaultValue]), 6)
                ' Query text shorter than 15 characters is not run, and the function falls through
                ' to return Nothing.
                If Len(tmpSQL) >= 15 Then
                    Try
                        ' System parameters are substituted into the query before it runs. A
                        ' failing query shows a message box and also ends with Nothing.
                        Return CnnMain.GetSingleValue(EasyWhere.SetSysPara(tmpSQL))
                    Catch ex As Exception
                        MsgBox("默认值中的无效SQL语句，信息：" & ex.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                    End Try
                End If
            Else '界面上选择的值处理，直接返回
                ' Any other "@" value is resolved as a system variable and returned as a
                ' string-typed value.
                Return EasyWhere.GetSysVariableValue([DefaultValue], True, EasyFC.FieldType.[String])
            End If
        Else
            Return [DefaultValue]
        End If
        ' Reached only when an "@sql:" default is too short or its query failed.
        Return Nothing
    End Function

End Module
