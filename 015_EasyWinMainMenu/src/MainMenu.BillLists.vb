' Fills one folder node of the menu tree with that folder's contents, reading them from the
' database through Cnn. Subfolders are read from t_menu_tvw_group and added first. Entries from
' t_m_form come after them, each turned into a child whose Tag prefix ("Template-List:", "Basic:",
' "Ass:", "Report:", "UDFBill:", "UDF:") tells later code what kind of item it is. When the user
' is not in the default language, each name is looked up in t_LanguageData and falls back to the
' stored name. When EasyUser.HiddenNotAbleData is set, the user's rights are checked and anything
' the user may not view is left out. UDF items are first offered to ModMainMenu.IEventHandler,
' which can cancel them.
Option Strict Off
Option Explicit On

Imports Easy.Win.DB
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyBase
Imports System.Windows.Forms
Imports System.Data

Partial Public Class MainMenu

    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Node.Tag must hold "T-Group-List:" followed by the folder ID; that prefix is 13 characters,
    ''' so Mid(Node.Tag, 14) yields the ID. Val turns a non-numeric remainder into 0.
    ''' </summary>
    Private Sub LoadBillTemplate_List(ByVal Node As TreeNode)
        Dim Row As DataRow
        Dim Sql As String
        Dim Table As DataTable
        Dim TNode As TreeNode
        Dim TNodeGroup As TreeNode, TNodeBasic As TreeNode
        Dim TNodeFrom As TreeNode
        Dim TNodeUDFBill As TreeNode
        Dim TNodeAss As TreeNode
        Dim TNodeUDF As TreeNode
        Dim TNodeReport As TreeNode
        Dim EventArgs As EventHandler.OnLoadUDFCommandEventArgs
        Dim UDFCode As String, EventArgs2 As EventHandler.OnLoadUDFCommandEventArgs
        Dim rowUDF As DataRow

        If ModMainMenu.EasyUser.IsDefaultLanguage Then
            Sql = "Select FID,FName,FNodeKey from t_menu_tvw_group Where FClass='Bill' And FParentID=" & Val(Mid(Node.Tag, 14)) & " Order by FCode"
        Else
            ' The language join key is 't_menu_tvw_group.Bill.' plus the folder ID. IsNull falls
            ' back to FName when no translation row exists. Quotes in the language name are
            ' doubled so they stay inside the SQL literal.
            Sql = "Select a.FID,IsNull(l.FText,a.FName) as FName,a.FNodeKey from t_menu_tvw_group a left outer join t_LanguageData l on l.FKey='t_menu_tvw_group.Bill.'+cast(a.FID as varchar(10)) And l.FClass=1 And l.FLanguageName='" & Replace(ModMainMenu.EasyUser.Language, "'", "''") & "' Where a.FClass='Bill' And a.FParentID=" & Val(Mid(Node.Tag, 14)) & " Order by a.FCode"
        End If
        Table = Cnn.GetDataTable(Sql)
        For Each Row In Table.Rows
            If ModMainMenu.EasyUser.HiddenNotAbleData Then
                ' The LIKE on FNodeKey followed by '%' matches this subfolder and every folder
                ' below it. A subfolder is therefore hidden only when no visible form anywhere in
                ' its subtree passes the same filter the entry query below uses.
                If Cnn.GetSingleValue("Select count(FTemplateID) from t_m_form a left outer join t_menu_tvw_group b on a.FParentID=b.FID Where b.FClass='Bill' And b.FNodeKey like '" & Replace(CStr(Row("FNodeKey")), "'", "''") & "%' And a.FVisible=1 And (a.FClass=0 And dbo.OperateAllow(a.FViewableUsers," & UserID & ")=1 Or ((a.FClass=1 or a.FClass=-1) And FMultiData=1))") = 0 Then
                    GoTo NextRow
                End If
            End If
            TNodeGroup = Node.Nodes.Add(Row("FName"))
            With TNodeGroup
                .ImageIndex = 2
                .SelectedImageIndex = 2
                ' This tag uses the same "T-Group-List:" prefix this method parses, so the
                ' subfolder can later be filled by calling this method on it.
                .Tag = "T-Group-List:" & Row("FID")
                ' The empty placeholder child gives the folder a child node, so the tree shows it
                ' as expandable before its real contents are added.
                .Nodes.Add("")
            End With
NextRow:
        Next
        If ModMainMenu.EasyUser.IsDefaultLanguage Then
            ' The OperateAllow rights filter on FClass=0 forms is appended only when
            ' HiddenNotAbleData is set. FClass 1 and -1 entries always require FMultiData=1. The
            ' FIndex ordering decides the order of the children.
            Sql = "Select FTemplateID,FTemplateName,FClass,FSourceString from t_m_form Where FParentID=" & Val(Mid(Node.Tag, 14)) & " And FVisible=1 And (FClass=0" & IIf(ModMainMenu.EasyUser.HiddenNotAbleData, " And dbo.OperateAllow(FViewableUsers," & UserID & ")=1", "") & " or ((FClass=1 or FClass=-1) And FMultiData=1)) Order by FIndex"
        Else
            Sql = "Select a.FTemplateID,IsNull(l.FText,a.FTemplateName) as FTemplateName,a.FClass,a.FSourceString from t_m_form a left outer join t_LanguageData l on l.FKey='t_m_form.'+a.FTemplateID And l.FClass=1 And l.FLanguageName='" & Replace(ModMainMenu.EasyUser.Language, "'", "''") & "' Where a.FParentID=" & Val(Mid(Node.Tag, 14)) & " And a.FVisible=1 And (a.FClass=0" & IIf(ModMainMenu.EasyUser.HiddenNotAbleData, " And dbo.OperateAllow(a.FViewableUsers," & UserID & ")=1", "") & " or ((a.FClass=1 or a.FClass=-1) And a.FMultiData=1)) Order by a.FIndex"
        End If
        Table = Cnn.GetDataTable(Sql)
        For Each Row In Table.Rows
            ' The entry kind comes from FClass and, for other classes, from FSourceString. FClass
            ' 0 is a bill template and FClass 1 is a basic class. Any other entry is either a UDF
            ' bill when FSourceString is empty, or is dispatched on the FSourceString prefix.
            If Row("FClass") = 0 Then
                TNodeFrom = Node.Nodes.Add(Row("FTemplateName"))
                With TNodeFrom
                    .ImageIndex = 15
                    .SelectedImageIndex = 15
                    .Tag = "Template-List:" & Row("FTemplateID")
                End With
            ElseIf Row("FClass") = 1 Then
                If ModMainMenu.EasyUser.HiddenNotAbleData = True Then
                    If ModMainMenu.EasyUser.CheckEnabledBasicClass(Row("FTemplateID"), Operate1Enum.View, False, False, 0) = False Then
                        GoTo NextRow2
                    End If
                End If
                TNodeBasic = Node.Nodes.Add(Row("FTemplateName"))
                With TNodeBasic
                    .ImageIndex = 9
                    .SelectedImageIndex = 9
                    ' For a basic class, FTemplateID holds the item class ID, and the tag carries
                    ' that class's FSQLTableName from t_ItemClass rather than the ID itself.
                    .Tag = "Basic:" & Cnn.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & Replace(CStr(Row("FTemplateID")), "'", "''") & "'")
                End With
            ElseIf Row("FSourceString") = "" Then 'UDF Bill
                EventArgs = New EventHandler.OnLoadUDFCommandEventArgs
                EventArgs.m_CommandName = Row("FTemplateID")
                ' The handler may set Cancel to suppress this item; a cancelled UDF bill gets no
                ' node.
                ModMainMenu.IEventHandler._OnLoadUDFCommand(Me, EventArgs)
                If EventArgs.Cancel Then 'Pass
                Else
                    TNodeUDFBill = Node.Nodes.Add(Row("FTemplateName"))
                    With TNodeUDFBill
                        .ImageIndex = 12
                        .SelectedImageIndex = 12
                        .Tag = "UDFBill:" & Row("FTemplateID")
                    End With
                End If
                EventArgs = Nothing
            Else
                ' This takes the text up to and including the first colon. For example,
                ' "Report:ABC" gives InStr = 7, so the prefix is "Report:", and Mid(..., 8) below
                ' yields "ABC". A string with no colon gives InStr = 0 and an empty prefix, which
                ' matches no case, so no node is added for it.
                Select Case Strings.Left(Row("FSourceString"), InStr(Row("FSourceString"), ":"))
                    Case "Basic:"
                        If ModMainMenu.EasyUser.HiddenNotAbleData = True Then
                            ' The Mid start positions are one past each prefix length: "Basic:" is
                            ' 6 characters, so 7; "Ass:" 4, so 5; "Template:" 9, so 10; "Report:"
                            ' 7, so 8; "UDF:" 4, so 5.
                            If ModMainMenu.EasyUser.CheckEnabledBasicClass(Mid(Row("FSourceString"), 7), Operate1Enum.View, False, False, 0) = False Then
                                GoTo NextRow2
                            End If
                        End If
                        TNodeBasic = Node.Nodes.Add(Row("FTemplateName"))
                        With TNodeBasic
                            .ImageIndex = 9
                            .SelectedImageIndex = 9
                            .Tag = "Basic:" & Mid(Row("FSourceString"), 7)
                        End With
                    Case "Ass:"
                        If ModMainMenu.EasyUser.HiddenNotAbleData = True Then
                            If ModMainMenu.EasyUser.CheckEnabledAssistantClass(Mid(Row("FSourceString"), 5), Operate1Enum.View, False, 0) = False Then
                                GoTo NextRow2
                            End If
                        End If
                        TNodeAss = Node.Nodes.Add(Row("FTemplateName"))
                        With TNodeAss
                            .ImageIndex = 9
                            .SelectedImageIndex = 9
                            .Tag = "Ass:" & Mid(Row("FSourceString"), 5)
                        End With
                    Case "Template:"
                        If ModMainMenu.EasyUser.HiddenNotAbleData = True Then
                            If ModMainMenu.EasyUser.CheckEnabledBillView(Mid(Row("FSourceString"), 10), False, 0) = False Then
                                GoTo NextRow2
                            End If
                        End If
                        TNode = Node.Nodes.Add(Row("FTemplateName"))
                        With TNode
                            .ImageIndex = 15
                            .SelectedImageIndex = 15
                            .Tag = "Template-List:" & Mid(Row("FSourceString"), 10)
                        End With
                    Case "Report:"
                        If ModMainMenu.EasyUser.HiddenNotAbleData = True Then
                            If ModMainMenu.EasyUser.CheckEnabledReport(Mid(Row("FSourceString"), 8), False, 0) = False Then
                                GoTo NextRow2
                            End If
                        End If
                        TNodeReport = Node.Nodes.Add(Row("FTemplateName"))
                        With TNodeReport
                            .ImageIndex = 14
                            .SelectedImageIndex = 14
                            .Tag = "Report:" & Mid(Row("FSourceString"), 8)
                        End With
                    Case "UDF:"
                        UDFCode = Mid(Row("FSourceString"), 5)
                        EventArgs2 = New EventHandler.OnLoadUDFCommandEventArgs
                        EventArgs2.m_CommandName = UDFCode
                        ' The handler sees the command code taken from FSourceString, not the
                        ' form's FTemplateID, and can cancel it exactly as for UDF bills.
                        ModMainMenu.IEventHandler._OnLoadUDFCommand(Me, EventArgs2)
                        If EventArgs2.Cancel Then 'Pass
                        Else
                            If ModMainMenu.EasyUser.IsDefaultLanguage Then
                                Sql = "Select FCommandName,FCommandText,FIcon from t_menu_tvw_udf_command Where FCommandName='" & Replace(UDFCode, "'", "''") & "'"
                            Else
                                Sql = "Select a.FCommandName,IsNull(l.FText,a.FCommandText) as FCommandText,a.FIcon from t_menu_tvw_udf_command a left outer join t_LanguageData l on l.FKey='t_menu_tvw_udf_command.'+a.FCommandName And l.FClass=1 And l.FLanguageName='" & Replace(ModMainMenu.EasyUser.Language, "'", "''") & "' Where a.FCommandName='" & Replace(UDFCode, "'", "''") & "'"
                            End If
                            ' When no t_menu_tvw_udf_command row matches the code, rowUDF is
                            ' Nothing and the entry is silently skipped.
                            rowUDF = Cnn.GetSingleRow(Sql)
                            If Not rowUDF Is Nothing Then
                                TNodeUDF = Node.Nodes.Add(Row("FTemplateName"))
                                With TNodeUDF
                                    ' The node is created with the form's name, but its displayed
                                    ' text is then replaced by the command's (possibly translated)
                                    ' FCommandText.
                                    .Text = rowUDF("FCommandText")
                                    .Tag = "UDF:" & UDFCode
                                    If IsDBNull(rowUDF("FIcon")) Then
                                        .ImageIndex = 12
                                        .SelectedImageIndex = 12
                                    Else
                                        ' FIcon holds icon bytes, read here as a 16x16 icon.
                                        ' ImageList1 keeps its own image after Images.Add, so
                                        ' disposing the Icon afterwards does not remove the
                                        ' picture from the list.
                                        Dim bytes() As Byte = rowUDF("FIcon")
                                        Dim ms As New System.IO.MemoryStream(bytes)
                                        Dim ico As New System.Drawing.Icon(ms, 16, 16)
                                        ImageList1.Images.Add(ico)
                                        ico.Dispose()
                                        bytes = Nothing
                                        ms = Nothing
                                        ' The icon just added is the last entry in ImageList1, so
                                        ' Count - 1 is its index. For example, with 20 images
                                        ' before the add, the new one is at index 20.
                                        .ImageIndex = ImageList1.Images.Count - 1
                                        .SelectedImageIndex = ImageList1.Images.Count - 1
                                    End If
                                End With
                            End If
                        End If
                        EventArgs2 = Nothing
                End Select
            End If
NextRow2:
        Next
        ' Only the entry table is disposed here; the subfolder table was replaced when Table was
        ' reassigned for the second query.
        Table.Dispose()
        Table = Nothing
    End Sub

End Class
