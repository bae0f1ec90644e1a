' Prints or exports one basic item in a chosen print format, maintains the node keys and full
' names of an item subtree, pulls a filter value out of a SQL Where clause, and checks whether an
' item class exposes document or image fields to the current user. ExportToPDF resolves a format
' if none was given, then hands off to PrintBasicItem. PrintBasicItem picks one of three print
' paths from what the format row in t_pnt_form holds. Class metadata is read through CnnMain and
' item records through CnnAccount. UpdateNodeKey and UpdateFullName recurse through FParentID
' links, rewriting each item before its children.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports Easy.Win.EasyPrint
Imports Easy.Win.EasyReport
Imports Easy.Win.EasyGrid
Imports System.Data.SqlClient
Partial Module ModBase

#Region " Print Base Items "
    ''' <summary>
    ''' The path depends on the format row. If FXmlDocument is empty and the source-string flag
    ''' starts with "1", the row is printed with PrintFormatedRow. If FXmlDocument is empty
    ''' otherwise, the item goes through a data window. If FXmlDocument is filled, the item is
    ''' printed from a DataTable.
    ''' </summary>
    Public Sub PrintBasicItem(ByVal ItemClassID As String, ByVal ItemID As Integer, ByVal FormatID As String, ByVal ExportType As Easy.Win.EasyPrint.ExportTypeEnum, Optional ByVal ShowSaveAsDialog As Boolean = True, Optional ByVal FileName As String = "")
        Dim SQLStr As String
        Dim RecData As DataRow
        Dim UseSourceString As String
        Dim PrintDataWindow As MiriBex.DataWindow
        Dim TblData As DataTable

        With CnnMain
            If .GetSingleValue("Select FXmlDocument from t_pnt_form Where FClass=2 And FParentID='" & EasyFC.SQLEncode(ItemClassID) & "' And FFormatID='" & EasyFC.SQLEncode(FormatID) & "'") = "" Then
                ' IsNull maps a missing flag to "0", and only the first character counts, so "10"
                ' takes this path too.
                If Strings.Left(CType(CnnMain.GetSingleValue("Select IsNull(FUserSourceString,'0') from t_pnt_form Where FClass=2 And FParentID='" & EasyFC.SQLEncode(ItemClassID) & "' And FFormatID='" & EasyFC.SQLEncode(FormatID) & "'"), String), 1) = "1" Then
                    'Old Version,Use SourceString
                    UseSourceString = GetBasicSQL(ItemClassID, True, False, False) & " Where " & CnnMain.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & EasyFC.SQLEncode(ItemClassID) & "'") & ".FID=" & ItemID
                    ' If no row matches ItemID, nothing is printed and no error is raised;
                    ' ExportType is not consulted on this path.
                    RecData = CnnAccount.GetSingleRow(UseSourceString)
                    If RecData IsNot Nothing Then
                        PrintFormatedRow(RecData, ItemClassID, FormatID, True)
                    End If
                Else
                    PrintDataWindow = MiriBex.GetPrintDataWindow(PrintTemplateClassEnum.ExportFormat, ItemClassID, FormatID)

                    ' The format's window reads the item's record from the class's table.
                    PrintDataWindow.m_SourceString = GetBasicSQL(ItemClassID, False, False, False)
                    Dim TableCmd = CnnMain.NewCommand("Select FSQLTableName from t_ItemClass Where FItemClassID=@ItemClassID")
                    TableCmd.Connection = CnnMain.Connection
                    TableCmd.Parameters.Add(CnnMain.NewParameter("@ItemClassID", ItemClassID, SqlDbType.NVarChar))
                    ' Under Option Strict Off, the Object from ExecuteScalar is assigned to the
                    ' table name without a cast.
                    PrintDataWindow.m_UpdateTableName = TableCmd.ExecuteScalar()
                    ' The key column is set before MoveToRecord, which positions the window on the
                    ' item.
                    PrintDataWindow.DBPrimaryKey = "FID"
                    PrintDataWindow.MoveToRecord(ItemID)
                    MiriBex.SetFormatPrintData(PrintDataWindow)

                    Dim e As New EventHandler.OnFormatPrintEventArgs
                    e._ItemClassID = ItemClassID
                    ' The ID comes from the window after the move, so handlers see the record the
                    ' window actually holds.
                    e._ItemID = CInt(PrintDataWindow.CurDataID)
                    e._PrintDataWindow = PrintDataWindow
                    e._PrintFormatID = FormatID
                    IEventHandler._OnFormatPrint(e)
                    e = Nothing

                    Select Case ExportType
                        Case Easy.Win.EasyPrint.ExportTypeEnum.Preview
                            EasyPrint.Preview(PrintTemplateClassEnum.ExportFormat, ItemClassID, FormatID, "", PrintDataWindow)
                        Case Easy.Win.EasyPrint.ExportTypeEnum.Print
                            EasyPrint.Print(PrintTemplateClassEnum.ExportFormat, ItemClassID, FormatID, "", PrintDataWindow, ShowSaveAsDialog)
                        Case Easy.Win.EasyPrint.ExportTypeEnum.PDF
                            EasyPrint.ExportToPDF(PrintTemplateClassEnum.ExportFormat, ItemClassID, FormatID, PrintDataWindow, ShowSaveAsDialog, FileName)
                    End Select

                    ' The window's parent form is disposed once output is done, so each call
                    ' builds and releases its own window.
                    PrintDataWindow.ParentForm.Dispose()
                    PrintDataWindow = Nothing
                End If
            Else
                'New Version,Use Dataset or DataTable
                If CBool(CnnMain.GetSingleValue("Select FUseFreeEditForm from t_ItemClass Where FItemClassID='" & EasyFC.SQLEncode(ItemClassID) & "'")) Then
                    ' Free-edit-form classes take their base query from the t_m_form row for that
                    ' class, not from GetBasicSQL.
                    SQLStr = CType(CnnMain.GetSingleValue("Select FSourceString from t_m_form Where FTemplateID='" & EasyFC.SQLEncode(ItemClassID) & "' And FClass=1"), String)
                Else
                    SQLStr = GetBasicSQL(ItemClassID, False, False, False)
                End If
                ' A Where clause on the class table's FID is appended, so the base query must not
                ' already contain one.
                SQLStr = SQLStr & " Where " & CnnMain.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemCLassID='" & EasyFC.SQLEncode(ItemClassID) & "'") & ".FID=" & ItemID
                TblData = CnnAccount.GetDataTable(SQLStr)
                ' Only Preview and Print are handled here; for other export types this path
                ' produces no output.
                Select Case ExportType
                    Case Easy.Win.EasyPrint.ExportTypeEnum.Preview
                        EasyPrint.Preview(PrintTemplateClassEnum.ExportFormat, ItemClassID, FormatID, TblData, "", "")
                    Case Easy.Win.EasyPrint.ExportTypeEnum.Print
                        ' ShowSaveAsDialog is passed as its string form, "True" or "False".
                        EasyPrint.Print(PrintTemplateClassEnum.ExportFormat, ItemClassID, FormatID, TblData, CStr(ShowSaveAsDialog), "", True, True)
                End Select
                TblData.Dispose()
                TblData = Nothing
            End If
        End With
    End Sub

    ''' <summary>
    ''' When FormatID is blank, the user is asked to pick a format, and a blank selection ends the
    ''' call without exporting.
    ''' </summary>
    Public Sub ExportToPDF(ByVal ItemClassID As String, ByVal ItemID As Integer, Optional ByVal FormatID As String = "", Optional ByVal ShowSaveAsDialog As Boolean = True, Optional ByVal FileName As String = "")
        If FormatID = "" Then
            FormatID = EasyPrint.PrintFormatSel(0, ItemClassID, Nothing, Nothing, True)
            If FormatID = "" Then
                Exit Sub
            End If
        End If

        PrintBasicItem(ItemClassID, ItemID, FormatID, Easy.Win.EasyPrint.ExportTypeEnum.PDF, ShowSaveAsDialog, FileName)
    End Sub
#End Region

    ''' <summary>
    ''' Returns False, the default, when GetDBKey yields an empty key at any level. Updates already
    ''' written stay in place. The mask and default are built from NodeKeyLength; for 3 they are
    ''' "###" and "000".
    ''' </summary>
    Public Function UpdateNodeKey(ByVal SQLTableName As String, ByVal ItemID As Long, ByVal NewParentNodeKey As String, ByVal NodeKeyLength As Integer) As Boolean
        Dim NewNodeKey As String
        Dim UpdateStr As String
        Dim TblData As New DataTable
        Dim RecNo As Integer

        NewNodeKey = CType(EasyUser.GetDBKey(SQLTableName, "FNodeKey", Easy.Win.EasyUser.DBKeyDataType.[String], "自动", StrDup(NodeKeyLength, "#"), NewParentNodeKey, False, False, Easy.Win.EasyUser.DBKeyAddOrEdit.Add, "", "", StrDup(NodeKeyLength, "0"), "此代码已使用！"), String)
        If NewNodeKey = "" Then
            Exit Function
        End If

        'Update Current Item NodeKey
        UpdateStr = "Update t_Item Set FNodeKey='" & EasyFC.SQLEncode(NewNodeKey) & "' Where FID=" & ItemID
        ' t_Item and the class table receive the same key, so the two stay in step.
        CnnMain.Execute(UpdateStr)
        UpdateStr = "Update " & SQLTableName & " Set FNodeKey='" & EasyFC.SQLEncode(NewNodeKey) & "' Where FID=" & ItemID
        CnnMain.Execute(UpdateStr)

        'Update Sub Items NodeKey
        UpdateStr = "Select FID,FNodeKey from " & SQLTableName & " where FParentID=" & ItemID
        ' Each direct child gets a fresh key under the new parent key, and its own children are
        ' then handled by the same recursion.
        TblData = CnnMain.GetDataTable(UpdateStr)

        ' A failure in any descendant stops the loop and returns False up through every level.
        For RecNo = 0 To TblData.Rows.Count - 1
            If Not UpdateNodeKey(SQLTableName, CType(TblData.Rows(RecNo)("FID"), Long), NewNodeKey, NodeKeyLength) Then
                TblData.Dispose()
                TblData = Nothing
                Exit Function
            End If
        Next
        TblData.Dispose()
        TblData = Nothing

        Return True
    End Function

    ''' <summary>
    ''' A child's full name is its parent's full name, a backslash and the child's FName. For
    ''' "Assets" with child "Cash" and grandchild "Petty", these give "Assets\Cash" and
    ''' "Assets\Cash\Petty".
    ''' </summary>
    Public Function UpdateFullName(ByVal SQLTableName As String, ByVal ItemID As Integer, ByVal NewFullName As String) As Boolean
        Dim UpdateStr As String
        Dim TblData As New DataTable
        Dim RecNo As Integer

        UpdateStr = "Update t_Item Set FFullName='" & EasyFC.SQLEncode(NewFullName) & "' Where FID=" & ItemID
        CnnMain.Execute(UpdateStr)
        UpdateStr = "Update " & SQLTableName & " Set FFullName='" & EasyFC.SQLEncode(NewFullName) & "' Where FID=" & ItemID
        CnnMain.Execute(UpdateStr)

        'Update Sub Items FullName
        UpdateStr = "Select FID,FName from " & SQLTableName & " where FParentID=" & ItemID
        TblData = CnnMain.GetDataTable(UpdateStr)

        For RecNo = 0 To TblData.Rows.Count - 1
            ' The result of the recursive call decides whether the loop goes on. A subtree that is
            ' fully updated returns True.
            If Not UpdateFullName(SQLTableName, CInt(TblData.Rows(RecNo)("FID")), NewFullName & "\" & TblData.Rows(RecNo)("FName")) Then
                TblData.Dispose()
                TblData = Nothing
                Exit Function
            End If
        Next
        TblData.Dispose()
        TblData = Nothing

        Return True
    End Function

    ''' <summary>
    ''' Only the first case-sensitive occurrence of FieldName is examined. It must follow a space,
    ''' '.', '(' or the string start, and be followed by a space or '='. If that occurrence fails
    ''' these checks, later ones are not tried and the result is Nothing.
    ''' </summary>
    Public Function GetItemFilterValueFromSQLWhere(ByVal SQLWhere As String, ByVal FieldName As String) As String
        Dim StartPos As Integer
        Dim i As Integer
        StartPos = InStr(SQLWhere, FieldName, CompareMethod.Binary)
        If StartPos <> 0 Then
            'Check Start Letter
            If StartPos > 1 AndAlso Mid(SQLWhere, StartPos - 1, 1) <> " " AndAlso Mid(SQLWhere, StartPos - 1, 1) <> "." AndAlso Mid(SQLWhere, StartPos - 1, 1) <> "(" Then
                'Error
            Else
                'Check End Letter
                If Mid(SQLWhere, StartPos + Len(FieldName), 1) <> " " AndAlso Mid(SQLWhere, StartPos + Len(FieldName), 1) <> "=" Then
                    'Error
                Else
                    'Get ParamValue
                    For i = StartPos + Len(FieldName) To Len(SQLWhere)
                        ' The value is the text inside the first '(' after the field name, unless
                        ' an '=' comes before it. For
                        ' "t.FID IN (12,15)" with FieldName "FID" it returns "12,15". For "FID
                        ' = 5" there is no '(', so it returns Nothing. With no closing ')',
                        ' the value runs to the end of the string.
                        If Mid(SQLWhere, i, 1) = "=" Then Exit For
                        If Mid(SQLWhere, i, 1) = "(" Then
                            ' StartPos is reused as the scan index, since its original value is no
                            ' longer needed.
                            For StartPos = i + 1 To Len(SQLWhere)
                                ' A ')' ends the value only once something has been collected. So
                                ' for "FID IN ()", the ')' itself is kept and scanning runs on.
                                If Mid(SQLWhere, StartPos, 1) = ")" And GetItemFilterValueFromSQLWhere <> "" Then Exit For
                                GetItemFilterValueFromSQLWhere = GetItemFilterValueFromSQLWhere & Mid(SQLWhere, StartPos, 1)
                            Next
                            Exit For
                        End If
                    Next
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Counts visible properties whose FDataType is one of the two listed values and that are
    ''' either unprotected or allowed for UserID by dbo.OperateAllow. Any match returns True.
    ''' </summary>
    Public Function HaveDownloadableDoc(ByVal ItemClassID As String) As Boolean
        Dim sqlstr As String
        sqlstr = "Select count(*) from t_ItemPropDesc Where FItemClassID='" & EasyFC.SQLEncode(ItemClassID) & "'" & _
            " And (FDataType='文档' Or FDataType='图像') And FVisible=1" & _
            " And (FProtect=0 Or FProtect=1 And dbo.OperateAllow(FViewableUsers," & UserID & ")=1)"
        If CnnMain.GetSingleValue(sqlstr) > 0 Then
            Return True
        Else
            ' Only free-edit-form classes get the second check, over grid columns. Otherwise the
            ' result is the default False.
            If CBool(CnnMain.GetSingleValue("Select FUseFreeEditForm from t_ItemClass Where FItemClassID='" & EasyFC.SQLEncode(ItemClassID) & "'")) Then
                ' Both the grid and the column must be visible, updatable and viewable by UserID,
                ' and the column's FFieldType must be 6 or 7.
                sqlstr = "Select count(*) from t_m_ctl_grid a inner join t_m_ctl_gridcol b on a.FTemplateID=b.FTemplateID And a.FGridID=b.FGridID" & _
                    " Where a.FTemplateID='" & EasyFC.SQLEncode(ItemClassID) & "' And a.FVisible>0 And a.FAllowUpdate>0 And (a.FProtect=0 Or a.FProtect=1 And dbo.OperateAllow(a.FViewableUsers," & UserID & ")=1)" & _
                    " And (b.FFieldType=6 Or b.FFieldType=7) And b.FVisible>0 And b.FUpdate=1 And (b.FProtect=0 Or b.FProtect=1 And dbo.OperateAllow(b.FViewableUsers," & UserID & ")=1)"
                ' A count of zero falls through to the default False.
                If CnnMain.GetSingleValue(sqlstr) > 0 Then
                    Return True
                End If
            End If
        End If
    End Function
End Module
