' Produces the next free code or node key for basic-data items and item groups. It reads each item
' class's coding rules from t_ItemClass and passes the chosen format, prefix and filter to
' EasyUser.GetDBKey, which returns the value. For grouped classes, the format is the segment of
' the '>'-separated group rule that matches the parent's depth, worked out from the length of the
' parent's node key. The module also reads the selected group ID from either of two manager form
' types, and expands bracketed field references in dynamic filter text using a data editor's
' values.
Imports System.Data.SqlTypes
Imports System.Data.OleDb
Imports System.Drawing.Printing

Imports C1.C1Excel
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid


Imports Easy.Win.DB
Imports Easy.Win.DB.Profile
Imports Easy.Win.DB.SQLDMO
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyReport
Imports Easy.Win.MiriBex
Imports Easy.Win.EasyUser
Imports Easy.Win.Input
Imports Easy.Win.FC


Partial Module ModBase
    ''' <summary>
    ''' TableName may be either the SQL table name or the item class ID, so it is looked up both
    ''' ways. If neither matches, a message is shown and the function returns Nothing.
    ''' </summary>
    Public Function GetBasicDataCode(ByVal TableName As String, ByVal ParentID As Integer) As String
        Dim r As DataRow, Code As String
        Dim Dv As DataView = Nothing, Filter As String, tblName As String
        Dim tblF As DataTable, tblNm As String, fmt As String, PrefixCode As String, Prefix As String
        r = CnnMain.GetSingleRow("Select FItemClassID,FDataStyle,FCodeType,FGroupCodeRule,FNodeKeyLength,FSQLTableName from t_ItemClass Where FSQLTableName='" + Replace(TableName, "'", "''") + "'")
        If r Is Nothing Then
            r = CnnMain.GetSingleRow("Select FItemClassID,FDataStyle,FCodeType,FGroupCodeRule,FNodeKeyLength,FSQLTableName from t_ItemClass Where FItemClassID='" + Replace(TableName, "'", "''") + "'")
            If r Is Nothing Then
                MsgBox("无效的基础资料表名称或代码！", MsgBoxStyle.Exclamation)
                Exit Function
            Else
                tblName = TableName
                tblNm = r("FSQLTableName")
            End If
        Else
            tblName = r("FItemClassID")
            tblNm = TableName
        End If
        ' Finds the view mappings whose filter contains the quoted class ID. With one mapping, the
        ' table has its own FCode entry in t_DBKey, created if missing. With several, codes are
        ' counted in the shared t_Item table, limited by FItemClassID In (...) built from every
        ' mapping's filter.
        tblF = CnnMain.GetDataTable("SELECT * FROM t_view_mapping Where FTableName='t_Item' And FFilter like '%''" + Replace(tblName, "'", "''") + "''%'")
        If tblF.Rows.Count > 0 Then
            If tblF.Rows.Count = 1 Then      '所有表结构都一样时
                If CnnMain.GetSingleValue("Select count(*) from t_DBKey Where FTableName='" + Replace(tblNm, "'", "''") + "' And FFieldName='FCode'") = 0 Then      '未设置
                    CnnMain.Execute("Insert Into t_DBKey(FTableName,FFieldName,FFieldType,FMaxKey)Values('" + Replace(tblNm, "'", "''") + "','FCode',1,'')")
                End If
            Else                                '具有多个表结构时
                tblNm = "t_Item"
                For Each dr As DataRow In tblF.Rows
                    Filter = Filter & IIf(Filter <> "", ",", "") & dr("FFilter")
                Next dr
                Filter = "FItemClassID In (" + Filter + ")"
            End If
        End If
        tblF.Dispose()
        tblF = Nothing
        ' Data style 0 means flat codes. The format comes from t_DBKey, or "#####" when none is
        ' set.
        If r("FDataStyle") = 0 Then
            fmt = CnnMain.GetSingleValue("Select isnull(FFormat,'') From t_DBKey Where FTableName='" + Replace(tblNm, "'", "''") + "' And FFieldName='FCode'")
            If fmt = "" Then
                fmt = "#####"
            End If
            If r("FCodeType") = 0 Then
                Code = EasyUser.GetDBKey(tblNm, "FCode", DBKeyDataType.Numeric, "自动", fmt, "", False, True, DBKeyAddOrEdit.Add, "", Filter, "", "此代码已使用！")
            Else
                ' Here the parent's code becomes part of the format string itself rather than
                ' being passed as the prefix argument.
                If ParentID > 0 Then
                    PrefixCode = CnnMain.GetSingleValue("Select FCode from t_Item Where FID=" + CStr(ParentID))
                End If
                Code = EasyUser.GetDBKey(tblNm, "FCode", DBKeyDataType.Numeric, "自动", PrefixCode + fmt, "", False, False, DBKeyAddOrEdit.Add, "", Filter, "", "此代码已使用！")
            End If
        Else
            ' Other data styles use the class's group code rule, which holds one format segment
            ' per tree level.
            fmt = r("FGroupCodeRule")
            If ParentID > 0 Then
                PrefixCode = CnnMain.GetSingleValue("Select FCode from " + tblNm + " Where FID=" + CStr(ParentID))
                Prefix = CnnMain.GetSingleValue("Select FNodeKey from " + tblNm + " Where FID=" + CStr(ParentID))
            End If
            Dim tmpStr As String = ""
            ' The level is the parent's node-key length divided by the per-level length, plus one.
            ' For example, parent key "001002" with length 3 selects the third segment. With no
            ' parent, Prefix is empty and the first segment is used.
            tmpStr = EasyFC.GetSubString(fmt, ">", Len(Prefix) / r("FNodeKeyLength") + 1)
            ' Falls back to a two-digit format when the rule has no segment for this depth.
            If Trim(tmpStr) = "" Then tmpStr = "##"
            Code = EasyUser.GetDBKey(tblNm, "FCode", DBKeyDataType.Numeric, _
                                      "自动", tmpStr, PrefixCode, False, False, DBKeyAddOrEdit.Add, "", Filter, "", "此代码已使用！")
        End If
        Return Code
    End Function

    ''' <summary>
    ''' Same depth-based segment choice as above, but against t_ItemGroup. The code is kept unique
    ''' only among groups of the same item class.
    ''' </summary>
    Public Function GetGroupCode(ByVal ItemClassID As String, ByVal ParentID As Integer) As String
        Dim FmtStr As String, NodeKeyLen As Integer
        Dim PrefixCode As String, Prefix As String

        FmtStr = CnnMain.GetSingleValue("Select FGroupCodeRule From t_itemclass Where FItemClassID='" + Replace(ItemClassID, "'", "''") + "'")
        NodeKeyLen = CnnMain.GetSingleValue("Select FNodeKeyLength From t_itemclass Where FItemClassID='" + Replace(ItemClassID, "'", "''") + "'")
        PrefixCode = CnnMain.GetSingleValue("Select FCode from t_ItemGroup Where FID=" + CStr(ParentID))
        Prefix = CnnMain.GetSingleValue("Select FNodeKey from t_ItemGroup Where FID=" + CStr(ParentID))

        Dim tmpStr As String
        tmpStr = EasyFC.GetSubString(FmtStr, ">", Len(Prefix) / NodeKeyLen + 1)
        If Trim(tmpStr) = "" Then tmpStr = "##"
        GetGroupCode = EasyUser.GetDBKey("t_ItemGroup", "FCode", DBKeyDataType.Numeric, _
                                      "自动", tmpStr, PrefixCode, False, True, DBKeyAddOrEdit.Add, "", _
                                      "FItemClassID='" + Replace(ItemClassID, "'", "''") + "'", "", "此代码已使用！")
    End Function

    ''' <summary>
    ''' The new node key is the parent's node key followed by NodeKeyLen digits. For example, length
    ''' 3 under parent "001" uses format "###" with prefix "001". Uniqueness is checked within the
    ''' item class.
    ''' </summary>
    Public Function GetGroupNodeKey(ByVal ItemClassID As String, ByVal ParentID As Integer) As String
        Dim NodeKeyLen As Integer, Prefix As String

        NodeKeyLen = CnnMain.GetSingleValue("Select FNodeKeyLength From t_itemclass Where FItemClassID='" + Replace(ItemClassID, "'", "''") + "'")
        Prefix = CnnMain.GetSingleValue("Select FNodeKey from t_ItemGroup Where FID=" + CStr(ParentID))

        GetGroupNodeKey = EasyUser.GetDBKey("t_ItemGroup", "FNodeKey", DBKeyDataType.Numeric, _
                                      "自动", StrDup(NodeKeyLen, "#"), Prefix, False, True, DBKeyAddOrEdit.Add, "", _
                                      "FItemClassID='" + Replace(ItemClassID, "'", "''") + "'", StrDup(NodeKeyLen, "0"), "此代码已使用！")
    End Function

    ''' <summary>
    ''' Returns 0 when the form is neither type, or when the parsed value is not numeric.
    ''' </summary>
    Public Function GetManagerFormSelGroupID(ByVal ManagerForm As Object) As Integer
        If TypeOf (ManagerForm) Is BaseManagerForm Then
            With CType(ManagerForm, BaseManagerForm)
                ' The selected tree node's Tag holds '|'-separated values, and the second one is
                ' read as the group ID.
                GetManagerFormSelGroupID = Val(EasyFC.GetSubString(.TreeView1.SelectedNode.Tag, "|", 2))
            End With
        ElseIf TypeOf (ManagerForm) Is BasicItemManagerForm Then
            With CType(ManagerForm, BasicItemManagerForm)
                ' Prefers the selected group ID, then the NID, then the item ID, taking the first
                ' that is positive.
                GetManagerFormSelGroupID = IIf(.TreeView1.SelectedGroupID > 0, .TreeView1.SelectedGroupID, IIf(.TreeView1.SelectedNID > 0, .TreeView1.SelectedNID, .TreeView1.SelectedItemID))
            End With
        End If
    End Function

    ''' <summary>
    ''' After system parameters are substituted, each [FieldName] is replaced with that field's
    ''' current value from the editor, with single quotes doubled. For example, "FDept='[FDeptID]'"
    ''' with FDeptID 12 becomes "FDept='12'".
    ''' </summary>
    Public Function SetDynFilter(ByVal DataEditor As BasicDataEditor, ByVal DynFilter As String) As String
        DynFilter = EasyWhere.SetSysPara(DynFilter)
        Try
            Dim Pos1 As Integer = InStr(DynFilter, "["), Pos2 As Integer
            Dim FieldName As String, ReplaceStr As String = ""
            Do While Pos1 > 0
                ' If no closing bracket follows, Pos2 is 0 and Mid gets a negative length and
                ' throws. The catch then shows the message and returns the text expanded so far.
                Pos2 = InStr(Pos1 + 1, DynFilter, "]")
                FieldName = Mid(DynFilter, Pos1 + 1, Pos2 - Pos1 - 1)
                ReplaceStr = ""
                If FieldName <> "" Then
                    ReplaceStr = Replace(DataEditor(FieldName), "'", "''")
                    DynFilter = Strings.Left(DynFilter, Pos1 - 1) + ReplaceStr + Mid(DynFilter, Pos2 + 1)
                End If
                ' The search resumes after the inserted value, so brackets inside a value are
                ' never expanded. An empty "[]" is left in place and skipped one character ahead.
                Pos1 = InStr(Pos1 + Len(ReplaceStr) + IIf(FieldName = "", 1, 0), DynFilter, "[")
            Loop
        Catch ex As Exception
            MsgBox("动态过滤条件定义错误，信息：" + ex.Message)
        End Try
        SetDynFilter = DynFilter
    End Function

End Module
