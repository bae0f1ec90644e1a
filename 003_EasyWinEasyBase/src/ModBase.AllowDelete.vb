' Decides whether a master-data record can be deleted, pulls a field's filter value out of a SQL
' WHERE string, and opens the master-data form in manager mode. AllowDelete reads metadata tables
' that record which columns hold another table's FID, then counts matching rows in each
' referencing table. It checks item properties, bill header fields, bill grid columns and custom
' table fields, first for the table itself or t_Item, then again for each view mapped to it. The
' first reference found rolls back any open transaction on CnnMain, can show a localized message,
' and yields False. BaseManager sets the module-level Manager flag before delegating to
' BaseSelect.
Imports C1.C1Excel
Imports Easy.Win.Base
Imports Easy.Win.EasyGrid
Imports Easy.Win.Font
Imports Easy.Win.Input
Imports Easy.Win.DB
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports System.Drawing.Imaging
Imports Easy.Win.MiriBex
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyReport
Imports Easy.Win.Depart
Imports Easy.Win.EasyUser
Imports C1.Win.C1FlexGrid
Imports Easy.Win.FC
Imports Easy.Win.EasyPrint
Imports AForge.Video.DirectShow

Partial Module ModBase
    ''' <summary>
    ''' Module-level state shared with the rest of ModBase; BaseManager sets it to True before
    ''' calling BaseSelect, and nothing in this file sets it back to False.
    ''' </summary>
    Dim Manager As Boolean
    ' Descriptions:检查某主档案对应的数据是否可删除
    Function AllowDelete(ByVal TableName As String, ByVal ItemID As Integer, Optional ByVal Prompt As Boolean = True) As Boolean
        ' Returns True only after every check finds zero referencing rows. The Catch block never
        ' assigns the result, so any exception makes the function return the Boolean default,
        ' False.
        Try
            Dim tmpDataTable As DataTable
            Dim tmpViewTable As DataTable
            Dim i As Integer = 0
            Dim tmpDataRow As DataRow
            Dim tmpRelObjectName As String
            Dim tmpOK As Boolean
            Dim i1 As Integer, tmpStr() As String
            Dim i2 As Integer

            ' Each row is an item-property definition whose source is this table or the generic
            ' t_Item with source field FID, naming an item class and the column that stores the
            ' referenced ID. Quotes in TableName are doubled so the name stays inside the literal.
            tmpDataTable = CnnMain.GetDataTable("Select FItemClassID,FSQLColumnName from t_ItemPropDesc Where (FSrcTable='" & Replace(TableName, "'", "''") & "' Or FSrcTable='t_Item') And FSrcField='FID'")
            For i = 0 To tmpDataTable.Rows.Count - 1
                ' Resolves the class to its physical table and display name; a class with no
                ' t_itemclass row is skipped rather than treated as a reference.
                tmpDataRow = CnnMain.GetSingleRow("Select FName,FSQLTableName From t_itemclass Where FItemClassID='" & tmpDataTable.Rows(i).Item("FItemClassID") & "'")
                If Not tmpDataRow Is Nothing Then
                    ' Any nonzero count blocks deletion. Example: if the class table holds 3 rows
                    ' whose property column equals ItemID, the count is 3 and the function returns
                    ' False.
                    If CnnMain.GetSingleValue("Select Count(*) From " & tmpDataRow("FSQLTableName") & " Where " & tmpDataTable.Rows(i).Item("FSQLColumnName") & "=" & ItemID) > 0 Then
                        ' A caller that already began a transaction has it rolled back whenever
                        ' deletion is refused, so its pending work is discarded before the caller
                        ' regains control.
                        If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                        If Prompt Then
                            ' The message wraps the referencing class name between two localized
                            ' fragments, with Chinese defaults when no translation exists.
                            MsgBox(EasyUser.GetLanguageText("Basic.ModBase.Prompt20", "指定数据已被") & tmpDataRow("FName") & EasyUser.GetLanguageText("Basic.ModBase.Prompt21", "引用，不能删除！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                        End If
                        AllowDelete = False
                        Exit Function
                    End If
                End If
            Next
            ' The table is released before the variable is reused for the next metadata query.
            tmpDataTable.Dispose()
            tmpDataTable = Nothing


            '检查是否被单据引用
            tmpDataTable = CnnMain.GetDataTable("Select FTemplateID,FFieldName from t_m_ctl_base Where (FSrcTable='" & Replace(TableName, "'", "''") & "' Or FSrcTable='t_Item') And FSrcField='FID' And FUpdate=1")
            ' Rows are header fields of bill templates that point at this table's FID; only fields
            ' with FUpdate=1 are checked.
            For i = 0 To tmpDataTable.Rows.Count - 1
                ' Only templates with FClass=0 count; the template supplies the table its bills
                ' are saved to.
                tmpDataRow = CnnMain.GetSingleRow("Select FTemplateName,FUpdateTableName From t_m_form Where FTemplateID='" & tmpDataTable.Rows(i).Item("FTemplateID") & "' And FClass=0")
                If Not tmpDataRow Is Nothing Then
                    ' The extra FBillType filter counts only rows saved by this template, so other
                    ' bill types stored in the same update table do not block deletion.
                    If CnnMain.GetSingleValue("Select Count(*) From " & tmpDataRow("FUpdateTableName") & " Where " & tmpDataTable.Rows(i).Item("FFieldName") & "=" & ItemID & " And FBillType='" & tmpDataTable.Rows(i).Item("FTemplateID") & "'") > 0 Then
                        If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                        If Prompt Then
                            MsgBox(EasyUser.GetLanguageText("Basic.ModBase.Prompt20", "指定数据已被") & tmpDataRow("FTemplateName") & EasyUser.GetLanguageText("Basic.ModBase.Prompt21", "引用，不能删除！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                        End If
                        Return False
                    End If
                End If
            Next
            tmpDataTable.Dispose()
            tmpDataTable = Nothing

            '检查是否被单据的表格引用
            tmpDataTable = CnnMain.GetDataTable("Select FTemplateID,FGridID,FFieldName from t_m_ctl_gridcol Where (FSrcTable='" & Replace(TableName, "'", "''") & "' Or FSrcTable='t_Item') And FSrcField='FID' And FUpdate=1")
            ' Same check for grid columns inside bill templates; a grid is identified by template
            ' ID plus grid ID.
            For i = 0 To tmpDataTable.Rows.Count - 1
                ' The grid must have a non-empty update table and FAllowUpdate>=1. Because
                ' b.FClass=0 sits in the WHERE clause, a grid whose template has no t_m_form row
                ' yields no row and is skipped.
                tmpDataRow = CnnMain.GetSingleRow("Select B.FTemplateName,A.FUpdateTableName From t_m_ctl_grid A left outer join t_m_form B On A.FTemplateID=b.FTemplateID Where A.FTemplateID='" & tmpDataTable.Rows(i).Item("FTemplateID") & "' And A.FGridID=" & tmpDataTable.Rows(i).Item("FGridID") & " And A.FUpdateTableName<>'' And A.FAllowUpdate>=1 And b.FClass=0")
                If Not tmpDataRow Is Nothing Then
                    ' Unlike the header check, grid rows are not filtered by bill type.
                    If CnnMain.GetSingleValue("Select Count(*) From " & tmpDataRow("FUpdateTableName") & " Where " & tmpDataTable.Rows(i).Item("FFieldName") & "=" & ItemID) > 0 Then
                        If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                        If Prompt Then
                            MsgBox(EasyUser.GetLanguageText("Basic.ModBase.Prompt20", "指定数据已被") & tmpDataRow("FTemplateName") & EasyUser.GetLanguageText("Basic.ModBase.Prompt21", "引用，不能删除！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                        End If
                        Return False
                    End If
                End If
            Next
            tmpDataTable.Dispose()
            tmpDataTable = Nothing

            '检查是否被自定义表的字段引用
            tmpDataTable = CnnMain.GetDataTable("Select FTableID,FSQLColumnName from t_CustomTableField Where (FSrcTable='" & Replace(TableName, "'", "''") & "' Or FSrcTable='t_Item') And FSrcField='FID'")
            ' Fields of user-defined tables whose source is this table's FID.
            For i = 0 To tmpDataTable.Rows.Count - 1
                ' FTableID is numeric here, so it is concatenated without quotes.
                tmpDataRow = CnnMain.GetSingleRow("Select FComment,FSQLTableName From t_CustomTable Where FTableID=" & tmpDataTable.Rows(i).Item("FTableID"))
                If Not tmpDataRow Is Nothing Then
                    If CnnMain.GetSingleValue("Select Count(*) From " & tmpDataRow("FSQLTableName") & " Where " & tmpDataTable.Rows(i).Item("FSQLColumnName") & "=" & ItemID) > 0 Then
                        If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                        If Prompt Then
                            ' The custom table's comment is shown when present; otherwise the raw
                            ' SQL table name is used.
                            MsgBox(EasyUser.GetLanguageText("Basic.ModBase.Prompt20", "指定数据已被") & IIf(tmpDataRow("FComment") = "", tmpDataRow("FSQLTableName"), tmpDataRow("FComment")) & EasyUser.GetLanguageText("Basic.ModBase.Prompt21", "引用，不能删除！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                        End If
                        Return False
                    End If
                End If
            Next
            tmpDataTable.Dispose()
            tmpDataTable = Nothing


            '查看视图是否和本主档案有关
            tmpViewTable = CnnMain.GetDataTable("Select * from t_view_mapping Where FTableName='" & Replace(TableName, "'", "''") & "' Or FTableName='t_Item'")
            ' Mapped views extend the search: a reference to the view's FID counts as a reference
            ' to this record.
            If tmpViewTable.Rows.Count > 0 Then
                ' The table's own item class ID, lowercased and quoted to match quoted entries in
                ' a view's FFilter. Example: class ID 1005 becomes '1005', which matches the
                ' second entry of the filter '1002','1005'.
                tmpRelObjectName = "'" & LCase(CnnMain.GetSingleValue("Select FItemClassID from t_ItemClass Where FSQLTableName='" & Replace(TableName, "'", "''") & "'")) & "'"
                For i1 = 0 To tmpViewTable.Rows.Count - 1
                    tmpOK = False
                    ' A view mapped directly to this table, compared case-insensitively, always
                    ' applies; a view mapped to t_Item applies only when its FFilter lists this
                    ' table's class ID.
                    If LCase(tmpViewTable.Rows(i1).Item("FTableName")) = LCase(TableName) Then
                        tmpOK = True
                    Else
                        ' Entries are split on commas and compared as they stand, without
                        ' trimming.
                        tmpStr = Split(tmpViewTable.Rows(i1).Item("FFilter"), ",")
                        For i2 = 0 To tmpStr.Length - 1
                            If LCase(tmpStr(i2)) = tmpRelObjectName Then   '被检查
                                tmpOK = True
                                Exit For
                            End If
                        Next
                    End If

                    If Not tmpOK Then
                        ' Jumps to the label just before Next, so only this view is skipped and
                        ' the loop continues.
                        GoTo lbl_Next
                    End If

                    '检查主档案
                    tmpDataTable = CnnMain.GetDataTable("Select FItemClassID,FSQLColumnName from t_ItemPropDesc Where FSrcTable='" & tmpViewTable.Rows(i1).Item("FViewName") & "' And FSrcField='FID'")
                    For i = 0 To tmpDataTable.Rows.Count - 1
                        tmpDataRow = CnnMain.GetSingleRow("Select FName,FSQLTableName From t_itemclass Where FItemClassID='" & tmpDataTable.Rows(i).Item("FItemClassID") & "'")
                        If Not tmpDataRow Is Nothing Then
                            If CnnMain.GetSingleValue("Select Count(*) From " & tmpDataRow("FSQLTableName") & " Where " & tmpDataTable.Rows(i).Item("FSQLColumnName") & "=" & ItemID) > 0 Then
                                If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                                If Prompt Then
                                    MsgBox(EasyUser.GetLanguageText("Basic.ModBase.Prompt20", "指定数据已被") & tmpDataRow("FName") & EasyUser.GetLanguageText("Basic.ModBase.Prompt21", "引用，不能删除！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                End If
                                AllowDelete = False
                                Exit Function
                            End If
                        End If
                    Next
                    tmpDataTable.Dispose()
                    tmpDataTable = Nothing


                    '检查是否被单据引用
                    tmpDataTable = CnnMain.GetDataTable("Select FTemplateID,FFieldName from t_m_ctl_base Where FSrcTable='" & tmpViewTable.Rows(i1).Item("FViewName") & "' And FSrcField='FID' And FUpdate=1")
                    For i = 0 To tmpDataTable.Rows.Count - 1
                        tmpDataRow = CnnMain.GetSingleRow("Select FTemplateName,FUpdateTableName From t_m_form Where FTemplateID='" & tmpDataTable.Rows(i).Item("FTemplateID") & "' And FClass=0")
                        If Not tmpDataRow Is Nothing Then
                            If CnnMain.GetSingleValue("Select Count(*) From " & tmpDataRow("FUpdateTableName") & " Where " & tmpDataTable.Rows(i).Item("FFieldName") & "=" & ItemID & " And FBillType='" & tmpDataTable.Rows(i).Item("FTemplateID") & "'") > 0 Then
                                If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                                If Prompt Then
                                    MsgBox(EasyUser.GetLanguageText("Basic.ModBase.Prompt20", "指定数据已被") & tmpDataRow("FTemplateName") & EasyUser.GetLanguageText("Basic.ModBase.Prompt21", "引用，不能删除！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                End If
                                Return False
                            End If
                        End If
                    Next
                    tmpDataTable.Dispose()
                    tmpDataTable = Nothing

                    '检查是否被单据的表格引用
                    tmpDataTable = CnnMain.GetDataTable("Select FTemplateID,FGridID,FFieldName from t_m_ctl_gridcol Where FSrcTable='" & tmpViewTable.Rows(i1).Item("FViewName") & "' And FSrcField='FID' And FUpdate=1")
                    For i = 0 To tmpDataTable.Rows.Count - 1
                        tmpDataRow = CnnMain.GetSingleRow("Select B.FTemplateName,A.FUpdateTableName From t_m_ctl_grid A left outer join t_m_form B On A.FTemplateID=b.FTemplateID Where A.FTemplateID='" & tmpDataTable.Rows(i).Item("FTemplateID") & "' And A.FGridID=" & tmpDataTable.Rows(i).Item("FGridID") & " And A.FUpdateTableName<>'' And A.FAllowUpdate>=1 And b.FClass=0")
                        If Not tmpDataRow Is Nothing Then
                            If CnnMain.GetSingleValue("Select Count(*) From " & tmpDataRow("FUpdateTableName") & " Where " & tmpDataTable.Rows(i).Item("FFieldName") & "=" & ItemID) > 0 Then
                                If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                                If Prompt Then
                                    MsgBox(EasyUser.GetLanguageText("Basic.ModBase.Prompt20", "指定数据已被") & tmpDataRow("FTemplateName") & EasyUser.GetLanguageText("Basic.ModBase.Prompt21", "引用，不能删除！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                End If
                                Return False
                            End If
                        End If
                    Next
                    tmpDataTable.Dispose()
                    tmpDataTable = Nothing

                    '检查是否被自定义表引用
                    tmpDataTable = CnnMain.GetDataTable("Select FTableID,FSQLColumnName from t_CustomTableField Where FSrcTable='" & tmpViewTable.Rows(i1).Item("FViewName") & "' And FSrcField='FID'")
                    For i = 0 To tmpDataTable.Rows.Count - 1
                        tmpDataRow = CnnMain.GetSingleRow("Select FComment,FSQLTableName From t_CustomTable Where FTableID=" & tmpDataTable.Rows(i).Item("FTableID"))
                        If Not tmpDataRow Is Nothing Then
                            If CnnMain.GetSingleValue("Select Count(*) From " & tmpDataRow("FSQLTableName") & " Where " & tmpDataTable.Rows(i).Item("FSQLColumnName") & "=" & ItemID) > 0 Then
                                If CnnMain.TransBegined Then CnnMain.RollbackTrans()
                                If Prompt Then
                                    MsgBox(EasyUser.GetLanguageText("Basic.ModBase.Prompt20", "指定数据已被") & IIf(tmpDataRow("FComment") = "", tmpDataRow("FSQLTableName"), tmpDataRow("FComment")) & EasyUser.GetLanguageText("Basic.ModBase.Prompt21", "引用，不能删除！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                                End If
                                Return False
                            End If
                        End If
                    Next
                    tmpDataTable.Dispose()
                    tmpDataTable = Nothing
' End of one view's checks; both the skip and normal completion arrive here.
lbl_Next:
                Next
            End If
            tmpViewTable.Dispose()
            tmpViewTable = Nothing
            ' Reached only when every table and view check found no referencing rows.
            AllowDelete = True
        Catch ex As Exception
            ' Any failure, such as a metadata row naming a missing table or column, also rolls
            ' back the caller's transaction. The message text is fixed rather than localized.
            If CnnMain.TransBegined Then CnnMain.RollbackTrans()
            If Prompt Then
                MsgBox("检查可删除性时出错，错误信息：" & ex.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            End If
        End Try
    End Function

    '根据SQLWhere串获取指定字段的过滤值
    Function GetFilterValueFromSQLWhere(ByVal SQLWhere As String, ByVal FieldName As String) As String
        ' Only the first occurrence of FieldName is examined. If it fails the boundary checks or
        ' no "=" follows it, the result is empty.
        Dim i As Integer
        Dim j As Integer
        Dim tmpStr As String

        ' A zero position means the field is absent; the jump skips Trim, so tmpStr, never
        ' assigned, is returned as Nothing.
        i = InStr(SQLWhere, FieldName)
        If i = 0 Then GoTo lbl_Ex
        ' The character before the match must be a space, a dot or "(", so a field name that ends
        ' a longer name is rejected. Example: FieldName "ID" inside "FID" is preceded by "F". A
        ' match at position 1 needs no check.
        If i > 1 Then
            If Mid(SQLWhere, i - 1, 1) <> " " And Mid(SQLWhere, i - 1, 1) <> "." And Mid(SQLWhere, i - 1, 1) <> "(" Then
                GoTo lbl_Find_Next
            End If
        End If
        ' The character after the name must be a space or "="; at the end of the string Mid
        ' returns "", which fails both tests.
        If Mid(SQLWhere, i + Len(FieldName), 1) <> " " And Mid(SQLWhere, i + Len(FieldName), 1) <> "=" Then
            GoTo lbl_Find_Next
        End If

        ' Scans forward over spaces and comparison characters from the first character after the
        ' field name.
        For j = i + Len(FieldName) To Len(SQLWhere)
            ' Only an "=" reached before any other operator is used. If there is none, the result
            ' is empty.
            If Mid(SQLWhere, j, 1) <> " " And Mid(SQLWhere, j, 1) <> "=" And InStr("<>", Mid(SQLWhere, j, 1)) = 0 Then Exit For
            ' A "<>" operator ends the scan with nothing captured.
            If Mid(SQLWhere, j, 2) = "<>" Then Exit For
            If Mid(SQLWhere, j, 1) = "=" Then
                ' Characters after "=" are collected until a space or ")" appears, but only once
                ' something has been collected, so leading spaces are kept and trimmed later.
                ' Example: "A.FStatus = 'OK' And" collects " 'OK'", which trims to 'OK'.
                For i = j + 1 To Len(SQLWhere)
                    If (Mid(SQLWhere, i, 1) = " " Or Mid(SQLWhere, i, 1) = ")") And tmpStr <> "" Then Exit For
                    tmpStr = tmpStr & Mid(SQLWhere, i, 1)
                Next
                Exit For
            End If
        Next
        tmpStr = Trim(tmpStr)

        ' A value starting with a quote loses its first and last characters. Math.Max keeps the
        ' length at zero for a lone "'", so Mid returns "" instead of failing on a negative
        ' length.
        If Strings.Left(tmpStr, 1) = "'" Then
            tmpStr = Mid(tmpStr, 2, Math.Max(Len(tmpStr) - 2, 0))
        End If

' Both labels fall through to the assignment; the paths that jump here skip Trim and return tmpStr
' as it stands.
lbl_Find_Next:
lbl_Ex:
        GetFilterValueFromSQLWhere = tmpStr
    End Function

    ' Descriptions:主档案管理
    Function BaseManager(ByVal TableName As String, Optional ByVal FixedAttachFilter As String = "", Optional ByVal TempAttachFilter As String = "", Optional ByVal LocationCode As String = "", Optional ByVal FormModal As FormShowConstants = FormShowConstants.vbModal, Optional ByVal Owner As Object = Nothing, Optional ByVal RetrieveAtOpen As RetrieveAtOpenEnum = RetrieveAtOpenEnum.None, Optional ByVal FilterProjID As String = Nothing, Optional ByVal FormBound As Object = Nothing, Optional ByVal FormBorderStyle As FormBorderStyle = FormBorderStyle.Sizable, Optional ByVal ShowToolBar As Boolean = True, Optional ByVal ShowStatusBar As Boolean = True) As Form
        ' Manager is set before BaseSelect runs, so code reading the flag during that call sees
        ' manager mode.
        Manager = True
        ' The function's own return variable is passed in; the form this function returns is
        ' whatever that variable holds after BaseSelect finishes.
        BaseSelect(TableName, FixedAttachFilter, TempAttachFilter, False, LocationCode, True, FormModal, Owner, RetrieveAtOpen, FilterProjID, FormBound, FormBorderStyle, ShowToolBar, ShowStatusBar, BaseManager, True)
    End Function

End Module
