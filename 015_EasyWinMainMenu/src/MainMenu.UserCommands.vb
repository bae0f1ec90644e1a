' Fills a menu tree node with the current user's customised entries for one menu class and parent:
' first the user's own groups, then the individual commands. Each command row is turned into a
' localised caption and an image index by kind, such as a built-in command, a data table, a
' template, a report, a user-defined entry or a filter project. Names come from single-value
' queries whose text is assembled with QuoteSqlText. Rows whose caption ends up empty are skipped.
' Each added node's Tag encodes its class, its kind and its id.
Imports Easy.Runtime

Partial Public Class MainMenu
    Inherits System.Windows.Forms.UserControl

#Region "加载菜单用户定制项"
    ''' <summary>
    ''' 加载菜单用户定制项
    ''' </summary>
    ''' <param name="FClass">菜单类型</param>
    ''' <param name="FParentID">菜单父ID</param>
    ''' <param name="Node">菜单切点</param>
    ''' <remarks></remarks>
    Public Sub LoadUserCommand(ByVal FClass As Short, ByVal FParentID As Integer, ByVal Node As TreeNode)
        Dim conn As EasyDBConnection = Cnn
        Dim dr As DataRow
        Dim dt As DataTable
        Dim nd As TreeNode
        Dim Name As String
        Dim FImageIndex As Integer
        Dim obj As Object
        Dim buf As Byte()
        Dim ms As IO.MemoryStream

        '装入群定制项
        dt = conn.GetDataTable("Select FID,FName from t_menu_tvw_user_group Where FUserID=" & Me.UserID & " And FClass=" & FClass & " And FParentID=" & FParentID & " Order by FCode")
        For Each dr In dt.Rows
            ' The node text is the group name as stored.
            nd = Node.Nodes.Add(dr("FName"))
            ' The group Tag has the form User{class}-Group{id}, so class 1 with FID 7 gives
            ' "User1-Group7".
            nd.Tag = "User" & FClass & "-Group" & dr("FID")
            nd.ImageIndex = 2
            nd.SelectedImageIndex = 2
            ' The empty child gives the group node an expand marker before its own children have
            ' been added.
            nd.Nodes.Add("")
        Next

        '装入命令定制项
        dt = Cnn.GetDataTable("Select FCommandID,FCommandType from t_menu_tvw_user_command Where FUserID=" & Me.UserID & " And FClass=" & FClass & " And FParentID=" & FParentID & " Order by FIndex")
        For Each dr In dt.Rows
            ' Name is reset for every row so a caption from the previous row can never leak into
            ' one that matches no case. FImageIndex is not reset, but it is only read when Name is
            ' non-empty.
            Name = ""
            Select Case dr("FCommandType")
                Case "" '特殊命令
                    Select Case dr("FCommandID")
                        Case "UserMgr"
                            ' With HiddenNotAbleData off, the entry is always shown; with it on,
                            ' it is shown only when CheckIsAdministrator succeeds. The same gate
                            ' is used for AccountMgr and CodeFormatSet.
                            If Not EasyUser.HiddenNotAbleData OrElse (EasyUser.HiddenNotAbleData AndAlso EasyUser.CheckIsAdministrator(0, False)) Then
                                Name = EasyUser.GetLanguageText("MainWin.EasyMenu.BasicSet.UserMgr", "操作用户及权限设置")
                                FImageIndex = 5
                            End If
                        Case "UserEntrustMgr" '用户委托管理
                            Name = EasyUser.GetLanguageText("MainWin.EasyMenu.BasicSet.UserEntrustMgr", "用户委托管理")
                            FImageIndex = 25
                        Case "AccountMgr"
                            If Not EasyUser.HiddenNotAbleData OrElse (EasyUser.HiddenNotAbleData AndAlso EasyUser.CheckIsAdministrator(0, False)) Then
                                ' Account management also needs AccountAction, even when the
                                ' administrator gate passes.
                                If EasyUser.AccountAction Then
                                    Name = EasyUser.GetLanguageText("MainWin.EasyMenu.BasicSet.AccountMgr", "帐套管理")
                                    FImageIndex = 23
                                End If
                            End If
                        Case "CodeFormatSet"
                            If Not EasyUser.HiddenNotAbleData OrElse (EasyUser.HiddenNotAbleData AndAlso EasyUser.CheckIsAdministrator(0, False)) Then
                                Name = EasyUser.GetLanguageText("MainWin.EasyMenu.BasicSet.CodeFormatSet", "编码格式管理")
                                FImageIndex = 24
                            End If
                        Case "BasicSet"
                            Name = EasyUser.GetLanguageText("MainWin.EasyMenu.BasicSet.BasicMgr", "基础资料管理中心")
                            FImageIndex = 6
                    End Select
                Case "Basic" '基础资料
                    ' In the default language the base name column is read directly. Otherwise a
                    ' left join to t_LanguageData keyed "table.id" with FClass=1 and the user's
                    ' language supplies a translation, and IsNull falls back to the base name when
                    ' none exists.
                    If EasyUser.IsDefaultLanguage Then
                        ' When HiddenNotAbleData is set, the query also requires dbo.OperateAllow
                        ' on FViewableUsers for this user, so an unpermitted item yields no name
                        ' and no node.
                        Name = Cnn.GetSingleValue("Select FName from t_ItemClass Where FSQLTableName='" & QuoteSqlText(dr("FCommandID")) & "' And FVisible=1" & IIf(EasyUser.HiddenNotAbleData, " And dbo.OperateAllow(FViewableUsers," & UserID & ")=1", ""))
                    Else
                        Name = Cnn.GetSingleValue("Select IsNull(l.FText,a.FName) from t_ItemClass a left outer join t_LanguageData l on l.FKey='t_ItemClass." & QuoteSqlText(dr("FCommandID")) & "' And l.FClass=1 And l.FLanguageName='" & QuoteSqlText(EasyUser.Language) & "' Where a.FSQLTableName='" & QuoteSqlText(dr("FCommandID")) & "' And a.FVisible=1" & IIf(EasyUser.HiddenNotAbleData, " And dbo.OperateAllow(a.FViewableUsers," & UserID & ")=1", ""))
                    End If
                    FImageIndex = 9
                Case "Ass" '辅助资料
                    If EasyUser.IsDefaultLanguage Then
                        Name = Cnn.GetSingleValue("Select FName from t_SubMesType Where FTypeID='" & QuoteSqlText(dr("FCommandID")) & "' And FVisible=1" & IIf(EasyUser.HiddenNotAbleData, " And dbo.OperateAllow(FViewableUsers," & UserID & ")=1", ""))
                    Else
                        Name = Cnn.GetSingleValue("Select IsNull(l.FText,a.FName) from t_SubMesType a left outer join t_LanguageData l on l.FKey='t_SubMesType." & QuoteSqlText(dr("FCommandID")) & "' And l.FClass=1 And l.FLanguageName='" & QuoteSqlText(EasyUser.Language) & "' Where a.FTypeID='" & QuoteSqlText(dr("FCommandID")) & "' And a.FVisible=1" & IIf(EasyUser.HiddenNotAbleData, " And dbo.OperateAllow(a.FViewableUsers," & UserID & ")=1", ""))
                    End If
                    FImageIndex = 9
                Case "Template" '表单模版
                    If EasyUser.IsDefaultLanguage Then
                        ' Only FClass=0 templates are matched here. The permission filter is
                        ' appended only when HiddenNotAbleData is set.
                        Name = Cnn.GetSingleValue("Select FTemplateName from t_m_form Where FTemplateID='" & QuoteSqlText(dr("FCommandID")) & "' And FClass=0 And FVisible=1" & IIf(EasyUser.HiddenNotAbleData, " And (dbo.OperateAllow(FViewableUsers," & UserID & ")=1 or FClass=1 or FClass=-1)", ""))
                    Else
                        Name = Cnn.GetSingleValue("Select IsNull(l.FText,a.FTemplateName) from t_m_form a left outer join t_LanguageData l on l.FKey='t_m_form." & QuoteSqlText(dr("FCommandID")) & "' And l.FClass=1 And l.FLanguageName='" & QuoteSqlText(EasyUser.Language) & "' Where a.FTemplateID='" & QuoteSqlText(dr("FCommandID")) & "' And a.FClass=0 And a.FVisible=1" & IIf(EasyUser.HiddenNotAbleData, " And (dbo.OperateAllow(a.FViewableUsers," & UserID & ")=1 or a.FClass=1 or a.FClass=-1)", ""))
                    End If
                    FImageIndex = 12
                Case "Template-List" '列表单模版
                    If EasyUser.IsDefaultLanguage Then
                        ' List templates use the same lookup as plain templates and differ only in
                        ' image index 15.
                        Name = Cnn.GetSingleValue("Select FTemplateName from t_m_form Where FTemplateID='" & QuoteSqlText(dr("FCommandID")) & "' And FClass=0 And FVisible=1" & IIf(EasyUser.HiddenNotAbleData, " And (dbo.OperateAllow(FViewableUsers," & UserID & ")=1 or FClass=1 or FClass=-1)", ""))
                    Else
                        Name = Cnn.GetSingleValue("Select IsNull(l.FText,a.FTemplateName) from t_m_form a left outer join t_LanguageData l on l.FKey='t_m_form." & QuoteSqlText(dr("FCommandID")) & "' And l.FClass=1 And l.FLanguageName='" & QuoteSqlText(EasyUser.Language) & "' Where a.FTemplateID='" & QuoteSqlText(dr("FCommandID")) & "' And a.FClass=0 And a.FVisible=1" & IIf(EasyUser.HiddenNotAbleData, " And (dbo.OperateAllow(a.FViewableUsers," & UserID & ")=1 or a.FClass=1 or a.FClass=-1)", ""))
                    End If
                    FImageIndex = 15
                Case "Report" '交互式报表
                    If EasyUser.IsDefaultLanguage Then
                        ' Reports with FReportStyle=-1 pass the hidden-data filter regardless of
                        ' OperateAllow.
                        Name = Cnn.GetSingleValue("Select FReportName from t_r_main Where FReportID='" & QuoteSqlText(dr("FCommandID")) & "' And FVisible=1" & IIf(EasyUser.HiddenNotAbleData, " And (dbo.OperateAllow(FViewableUsers," & UserID & ")=1 or FReportStyle=-1)", ""))
                    Else
                        Name = Cnn.GetSingleValue("Select IsNull(l.FText,a.FReportName) from t_r_main a left outer join t_LanguageData l on l.FKey='t_r_main." & QuoteSqlText(dr("FCommandID")) & "' And l.FClass=1 And l.FLanguageName='" & QuoteSqlText(EasyUser.Language) & "' Where a.FReportID='" & QuoteSqlText(dr("FCommandID")) & "' And a.FVisible=1" & IIf(EasyUser.HiddenNotAbleData, " And (dbo.OperateAllow(a.FViewableUsers," & UserID & ")=1 or a.FReportStyle=-1)", ""))
                    End If
                    FImageIndex = 14
                Case "UDFBill" '用户自定义单据
                    ' The event lets a host handler inspect the command id and set Cancel to leave
                    ' the caption empty, which suppresses the node.
                    Dim evt As New EventHandler.OnLoadUDFCommandEventArgs
                    evt.m_CommandName = dr("FCommandID")
                    IEventHandler._OnLoadUDFCommand(Me, evt)
                    If Not evt.Cancel Then
                        If EasyUser.IsDefaultLanguage Then
                            ' UDF bills are FClass=-1 templates and are looked up without any
                            ' permission filter.
                            Name = Cnn.GetSingleValue("Select FTemplateName from t_m_form Where FTemplateID='" & QuoteSqlText(dr("FCommandID")) & "' And FClass=-1 And FVisible=1")
                        Else
                            Name = Cnn.GetSingleValue("Select IsNull(l.FText,a.FTemplateName) from t_m_form a left outer join t_LanguageData l on l.FKey='t_m_form." & QuoteSqlText(dr("FCommandID")) & "' And l.FClass=1 And l.FLanguageName='" & QuoteSqlText(EasyUser.Language) & "' Where a.FTemplateID='" & QuoteSqlText(dr("FCommandID")) & "' And a.FClass=-1 And a.FVisible=1")
                        End If
                        FImageIndex = 12
                    End If
                    evt = Nothing
                Case "UDFReport" '用户自定义报表
                    Dim evt As New EventHandler.OnLoadUDFCommandEventArgs
                    evt.m_CommandName = dr("FCommandID")
                    IEventHandler._OnLoadUDFCommand(Me, evt)
                    If Not evt.Cancel Then
                        If EasyUser.IsDefaultLanguage Then
                            ' UDF reports read t_r_main like ordinary reports, but without the
                            ' visibility-by-user filter.
                            Name = Cnn.GetSingleValue("Select FReportName from t_r_main Where FReportID='" & QuoteSqlText(dr("FCommandID")) & "' And FVisible=1")
                        Else
                            Name = Cnn.GetSingleValue("Select IsNull(l.FText,a.FReportName) from t_r_main a left outer join t_LanguageData l on l.FKey='t_r_main." & QuoteSqlText(dr("FCommandID")) & "' And l.FClass=1 And l.FLanguageName='" & QuoteSqlText(EasyUser.Language) & "' Where a.FReportID='" & QuoteSqlText(dr("FCommandID")) & "' And a.FVisible=1")
                        End If
                        FImageIndex = 14
                    End If
                    evt = Nothing
                Case "UDF" '用户自定义项
                    Dim evt As New EventHandler.OnLoadUDFCommandEventArgs
                    evt.m_CommandName = dr("FCommandID")
                    IEventHandler._OnLoadUDFCommand(Me, evt)
                    If Not evt.Cancel Then
                        If EasyUser.IsDefaultLanguage Then
                            ' A user-defined entry qualifies when it is marked used or when its
                            ' FParentID is negative.
                            Name = Cnn.GetSingleValue("Select FCommandText from t_menu_tvw_udf_command Where FCommandName='" & QuoteSqlText(dr("FCommandID")) & "' And (FUsed=1 Or FParentID<0)")
                        Else
                            Name = Cnn.GetSingleValue("Select IsNull(l.FText,a.FCommandText) from t_menu_tvw_udf_command a left outer join t_LanguageData l on l.FKey='t_menu_tvw_udf_command." & QuoteSqlText(dr("FCommandID")) & "' And l.FClass=1 And l.FLanguageName='" & QuoteSqlText(EasyUser.Language) & "' Where a.FCommandName='" & QuoteSqlText(dr("FCommandID")) & "' And (a.FUsed=1 Or a.FParentID<0)")
                        End If
                    End If
                    evt = Nothing

                    ' The icon lookup runs whenever Name is not Nothing. A query that found no row
                    ' leaves Name as Nothing and skips it.
                    If Not Name Is Nothing Then
                        ' The stored icon is read as raw bytes from the same command table, keyed
                        ' by command name.
                        obj = Cnn.GetSingleValue("Select FIcon from t_menu_tvw_udf_command Where FCommandName='" & QuoteSqlText(dr("FCommandID")) & "'")
                        If Not obj Is Nothing AndAlso Not IsDBNull(obj) Then
                            buf = CType(obj, Byte())
                            ms = New IO.MemoryStream(buf)
                            ' The icon is decoded at 16×16 from the byte stream. Add copies it
                            ' into the image list, so disposing the Icon afterwards does not
                            ' remove the entry.
                            Using ico As New Icon(ms, 16, 16)
                                Me.ImageList1.Images.Add(ico)
                            End Using
                            buf = Nothing
                            ms = Nothing
                            ' The new image is the last one in the list. With 30 images already
                            ' present it lands at index 30, and the node points there.
                            FImageIndex = Me.ImageList1.Images.Count() - 1
                        Else
                            ' Without a stored icon the index is set to -2.
                            FImageIndex = -2
                        End If
                    End If
                Case "FilterExpand"
                    Name = Cnn.GetSingleValue("Select FProjName from t_filterexpand Where FProjID='" & QuoteSqlText(dr("FCommandID")) & "'")
                    ' The image is chosen from the numeric value of the id from its third
                    ' character on. For example, "FE3" gives Mid "3", then Val 3, then image 9. A
                    ' non-numeric tail makes Val return 0, which gives image 14.
                    Select Case Val(Mid(CType(dr("FCommandID"), String), 3))
                        Case 0  '清单
                            FImageIndex = 14
                        Case 3  '流程实例
                            FImageIndex = 9
                        Case 4  '单据设置
                            FImageIndex = 15
                        ' Any other number gets 14, the same image as case 0.
                        Case Else
                            FImageIndex = 14
                    End Select
            End Select
            ' A Nothing caption compares equal to "" in VB, so missing, cancelled and unmatched
            ' rows all fall through without a node.
            If Name <> "" Then
                nd = Node.Nodes.Add(Name)
                nd.ImageIndex = FImageIndex
                nd.SelectedImageIndex = FImageIndex
                ' The command Tag has the form User{class}-Item:{type}:{id}, so class 1, type
                ' Report and id R001 give "User1-Item:Report:R001". Built-in commands have an
                ' empty type, which gives "User1-Item::UserMgr".
                nd.Tag = "User" & FClass & "-Item:" & dr("FCommandType") & ":" & dr("FCommandID")
            End If
        Next
    End Sub

    ''' <summary>
    ''' 转义SQL字符串常量中的单引号
    ''' </summary>
    Private Shared Function QuoteSqlText(ByVal value As Object) As String
        ' Concatenating with "" turns Nothing into an empty string before every single quote is
        ' doubled. For example, O'Neil becomes O''Neil, so the value can sit inside a quoted SQL
        ' literal.
        Return Replace(value & "", "'", "''")
    End Function
#End Region
End Class
