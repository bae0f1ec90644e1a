' Fills the main menu tree from database tables, one level at a time. Each method takes a group
' node whose Tag holds a numeric group ID after a fixed prefix, queries that group's child groups
' and entries, and appends them as TreeNodes. LoadUDFCommand handles user-defined command groups.
' LoadBillTemplate handles bill-template groups, whose entries open templates, basic classes,
' assistant classes, lists, reports or user-defined commands. Every user-defined candidate first
' goes through ModMainMenu.IEventHandler._OnLoadUDFCommand, which can drop it by setting Cancel,
' and icons stored as bytes are appended to ImageList1.
Imports Easy.Win.EasyUser

Imports System.IO

Imports Easy.Win.DB                 'Data
Imports Easy.Win.EasyReport         'Data
Imports Easy.Win.FC                 'View
Imports Easy.Win.EasyGrid
Imports Easy.Win.MiriBex
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyBase

Partial Public Class MainMenu
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Node.Tag must start with a 10-character prefix such as "UDF-Group:", because Mid from
    ''' position 11 plus Val reads the trailing ID: "UDF-Group:5" gives 5, and a tag with no digits
    ''' there gives 0. Child UDFCmd groups are added before the commands, each set in its stored
    ''' order.
    ''' </summary>
    Private Sub LoadUDFCommand(ByVal Node As TreeNode)  '个人程序组只能在第一层
        '容器类，目前有"","Form","Bill","Report"，其中Form,Bill,Report要特殊处理
        Dim SQLString As String
        Dim rsUDFDef As DataTable
        Dim n As TreeNode
        Dim cmd As Easy.Win.MainMenu.EventHandler.OnLoadUDFCommandEventArgs
        Dim N1 As TreeNode

        If ModMainMenu.EasyUser.IsDefaultLanguage() Then
            SQLString = "Select FID,FName from t_menu_tvw_group Where FClass='UDFCmd' And FParentID=" & Val(Mid(Node.Tag, 11)) & " Order by FCode"
        Else
            ' Translations are keyed as 't_menu_tvw_group.UDFCmd.' plus the group ID, and IsNull
            ' keeps the base FName when the user's language has no row; single quotes in the
            ' language name are doubled inside the SQL literal.
            SQLString = "Select a.FID,IsNull(l.FText,a.FName) as FName from t_menu_tvw_group a " & _
            "left outer join t_LanguageData l on l.FKey='t_menu_tvw_group.UDFCmd.'+cast(a.FID as varchar(10)) And l.FClass=1 And l.FLanguageName='" & Replace(ModMainMenu.EasyUser.Language, "'", "''") & "' " & _
            "Where a.FClass='UDFCmd' And a.FParentID=" & Val(Mid(Node.Tag, 11)) & " Order by a.FCode"
        End If
        rsUDFDef = ModMainMenu.Cnn.GetDataTable(SQLString)
        Dim dr As DataRow
        For Each dr In rsUDFDef.Rows
            n = Node.Nodes.Add(dr("FName"))
            n.ImageIndex = 2
            n.SelectedImageIndex = 2
            ' The Tag uses the same "UDF-Group:" prefix this method reads, so the child carries
            ' its FID after position 10 in the format expected here.
            n.Tag = "UDF-Group:" & dr("FID")
            ' The empty placeholder child makes the group show as expandable; its real children
            ' are not added here.
            n.Nodes.Add("")
        Next
        If ModMainMenu.EasyUser.IsDefaultLanguage() Then
            ' Only commands with FUsed=1 are listed, ordered by FIndex; the join key for
            ' translated text is 't_menu_tvw_udf_command.' plus the command name.
            SQLString = "Select FCommandName,FCommandText,FIcon from t_menu_tvw_udf_command Where FParentID=" & Val(Mid(Node.Tag, 11)) & " And FUsed=1 Order by FIndex"
        Else
            SQLString = "Select a.FCommandName,IsNull(l.FText,a.FCommandText) as FCommandText,a.FIcon from t_menu_tvw_udf_command a " & _
            "left outer join t_LanguageData l on l.FKey='t_menu_tvw_udf_command.'+a.FCommandName And l.FClass=1 And l.FLanguageName='" & Replace(ModMainMenu.EasyUser.Language, "'", "''") & "' " & _
            "Where a.FParentID=" & Val(Mid(Node.Tag, 11)) & " And a.FUsed=1 Order by a.FIndex"
        End If
        rsUDFDef = ModMainMenu.Cnn.GetDataTable(SQLString)

        For Each dr In rsUDFDef.Rows
            ' A new args object is made for each row, so a Cancel set for one command cannot carry
            ' over to the next.
            cmd = New EventHandler.OnLoadUDFCommandEventArgs
            cmd.m_CommandName = dr("FCommandName")
            ' The handler receives the command name and may set Cancel to keep the command out of
            ' the menu.
            ModMainMenu.IEventHandler._OnLoadUDFCommand(Me, cmd)
            If Not cmd.Cancel Then  '处理成员冲突后的
                N1 = Node.Nodes.Add(dr("FCommandText"))
                N1.Tag = "UDF:" & dr("FCommandName")
                If Not IsDBNull(dr("FIcon")) Then
                    Dim b() As Byte
                    b = dr("FIcon")
                    Dim ms As New MemoryStream(b)
                    ' The stored bytes are read as a 16x16 icon and appended to the end of
                    ' ImageList1, so the node's index is Count - 1 after the Add.
                    Dim ico As New Icon(ms, 16, 16)
                    ImageList1.Images.Add(ico)
                    ico.Dispose()
                    ms.Dispose()
                    b = Nothing
                    ms = Nothing

                    N1.ImageIndex = ImageList1.Images.Count - 1
                    N1.SelectedImageIndex = ImageList1.Images.Count - 1
                Else
                    ' Commands without an icon get ImageIndex -2 rather than the group image 2 or
                    ' the template image 12.
                    N1.ImageIndex = -2
                    N1.SelectedImageIndex = -2
                End If
            End If
            cmd = Nothing
        Next
    End Sub

    ''' <summary>
    ''' Node.Tag must start with an 8-character prefix such as "T-Group:", so "T-Group:7" reads ID 7
    ''' from position 9. Child Bill groups are added first, then this group's t_m_form entries, each
    ''' becoming a node whose Tag prefix tells what it opens.
    ''' </summary>
    Private Sub LoadBillTemplate(ByVal Node As TreeNode)     '可以是子目分类
        '容器类，目前有"","Form","Bill","Report"，其中Form,Bill,Report要特殊处理
        Dim SQLString As String
        Dim rsUDFDef As DataTable
        Dim n As TreeNode
        Dim N8 As TreeNode    '单据报表
        Dim cmd As Easy.Win.MainMenu.EventHandler.OnLoadUDFCommandEventArgs
        Dim Key As String
        Dim cmd2 As Easy.Win.MainMenu.EventHandler.OnLoadUDFCommandEventArgs
        Dim dr As DataRow
        Dim b() As Byte


        If ModMainMenu.EasyUser.IsDefaultLanguage() Then
            SQLString = "Select FID,FName,FNodeKey from t_menu_tvw_group Where FClass='Bill' And FParentID=" & Val(Mid(Node.Tag, 9)) & " Order by FCode"
        Else
            SQLString = "Select a.FID,IsNull(l.FText,a.FName) as FName,a.FNodeKey from t_menu_tvw_group a " & _
            "left outer join t_LanguageData l on l.FKey='t_menu_tvw_group.Bill.'+cast(a.FID as varchar(10)) And l.FClass=1 And l.FLanguageName='" & Replace(ModMainMenu.EasyUser.Language, "'", "''") & "' " & _
            "Where a.FClass='Bill' And a.FParentID=" & Val(Mid(Node.Tag, 9)) & " Order by a.FCode"
        End If

        rsUDFDef = ModMainMenu.Cnn.GetDataTable(SQLString)

        For Each dr In rsUDFDef.Rows
            '探测一下是否有效
            If ModMainMenu.EasyUser.HiddenNotAbleData Then
                If ModMainMenu.Cnn.GetSingleValue("Select count(FTemplateID) from t_m_form a left outer join t_menu_tvw_group b on a.FParentID=b.FID Where b.FClass='Bill' And b.FNodeKey like '" & Replace(dr("FNodeKey").ToString(), "'", "''") & "%' And a.FVisible=1 And (a.FClass=0 And dbo.OperateAllow(a.FViewableUsers," & UserID & ")=1 Or a.FClass=1 or a.FClass=-1)") = 0 Then
                    Continue For
                End If
            End If
            n = Node.Nodes.Add(dr("FName"))

            n.ImageIndex = 2
            n.SelectedImageIndex = 2
            ' The "T-Group:" prefix matches the 8-character skip this method applies to its own
            ' Tag.
            n.Tag = "T-Group:" & dr("FID")
            n.Nodes.Add("")
        Next

        '单据模版全部是单据，也可以包含已有的功能效用的
        If ModMainMenu.EasyUser.IsDefaultLanguage() Then
            ' Only visible rows are returned. The dbo.OperateAllow filter is added only when
            ' HiddenNotAbleData is set, and because SQL binds AND tighter than OR, it restricts
            ' FClass=0 rows alone while FClass 1 and -1 rows pass.
            SQLString = "Select FTemplateID,FTemplateName,FClass,FSourceString from t_m_form Where FParentID=" & Val(Mid(Node.Tag, 9)) & " And FVisible=1 And (FClass=0" & IIf(ModMainMenu.EasyUser.HiddenNotAbleData = True, " And dbo.OperateAllow(FViewableUsers," & Me.UserID & ")=1", "") & " or FClass=1 or FClass=-1) Order by FIndex"
        Else
            ' The translation key is 't_m_form.' joined to FTemplateID as text, with the base
            ' FTemplateName kept when no translation exists.
            SQLString = "Select a.FTemplateID,IsNull(l.FText,a.FTemplateName) as FTemplateName,a.FClass,a.FSourceString from t_m_form a " & _
            "left outer join t_LanguageData l on l.FKey='t_m_form.'+a.FTemplateID And l.FClass=1 And l.FLanguageName='" & Replace(ModMainMenu.EasyUser.Language, "'", "''") & "' " & _
            "Where a.FParentID=" & Val(Mid(Node.Tag, 9)) & " And a.FVisible=1 And (a.FClass=0" & IIf(ModMainMenu.EasyUser.HiddenNotAbleData = True, " And dbo.OperateAllow(a.FViewableUsers," & Me.UserID & ")=1", "") & " or a.FClass=1 or a.FClass=-1) Order by a.FIndex"
        End If
        rsUDFDef = ModMainMenu.Cnn.GetDataTable(SQLString)

        For Each dr In rsUDFDef.Rows
            ' FClass 0 is a bill template and FClass 1 a basic class; the remaining rows, FClass
            ' -1 under this query, are routed by FSourceString.
            If dr("FClass") = 0 Then                    '单据模版
                n = Node.Nodes.Add(dr("FTemplateName"))
                n.ImageIndex = 12
                n.SelectedImageIndex = 12
                n.Tag = "Template:" & dr("FTemplateID")
            ElseIf dr("FClass") = 1 Then   '基础档案 添加时检测 是否有添加的权限
                ' A basic class is skipped only when hiding is on and the user lacks View rights
                ' on it.
                If ModMainMenu.EasyUser.HiddenNotAbleData AndAlso Not ModMainMenu.EasyUser.CheckEnabledBasicClass(dr("FTemplateID"), Operate1Enum.View, False, False, 0) Then
                    Continue For
                End If
                n = Node.Nodes.Add(dr("FTemplateName"))
                n.ImageIndex = 9
                n.SelectedImageIndex = 9
                ' The Tag carries the class's FSQLTableName looked up in t_ItemClass, not the
                ' template ID stored in the form row.
                n.Tag = "Basic:" & ModMainMenu.Cnn.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID='" & Replace(dr("FTemplateID").ToString(), "'", "''") & "'")
            ElseIf dr("FSourceString") = "" Then                        '自定义单据
                cmd = New EventHandler.OnLoadUDFCommandEventArgs
                cmd.m_CommandName = dr("FTemplateID")
                ModMainMenu.IEventHandler._OnLoadUDFCommand(Me, cmd)
                If Not cmd.Cancel Then  '处理成员冲突后的
                    n = Node.Nodes.Add(dr("FTemplateName"))
                    n.ImageIndex = 12
                    n.SelectedImageIndex = 12
                    n.Tag = "UDFBill:" & dr("FTemplateID")
                End If
                cmd = Nothing
            Else
                ' The key is the text up to and including the first colon. For
                ' "Template-List:ABC", InStr gives 14, so the key is "Template-List:" and Mid from
                ' 15 gives "ABC"; each Mid start below is the prefix length plus one. A source
                ' with no colon gives an empty key and, like an unknown prefix, adds no node.
                Select Case Strings.Left(dr("FSourceString"), InStr(dr("FSourceString"), ":"))
                    Case "Basic:"           '基础档案
                        '添加时检测 是否有添加的权限
                        If ModMainMenu.EasyUser.HiddenNotAbleData AndAlso Not ModMainMenu.EasyUser.CheckEnabledBasicClass(Mid(dr("FSourceString"), 7), Operate1Enum.View, False, False, 0) Then
                            ' Continue For leaves the Select and moves on to the next form row, so
                            ' no node is created for the denied entry.
                            Continue For
                        End If
                        n = Node.Nodes.Add(dr("FTemplateName"))
                        n.ImageIndex = 9
                        n.SelectedImageIndex = 9
                        n.Tag = "Basic:" & Mid(dr("FSourceString"), 7)
                    Case "Ass:"             '辅助工具
                        '添加时检测 是否有添加的权限
                        If ModMainMenu.EasyUser.HiddenNotAbleData AndAlso Not ModMainMenu.EasyUser.CheckEnabledAssistantClass(Mid(dr("FSourceString"), 5), Operate1Enum.View, False, 0) Then
                            Continue For
                        End If
                        n = Node.Nodes.Add(dr("FTemplateName"))
                        n.ImageIndex = 9
                        n.SelectedImageIndex = 9
                        n.Tag = "Ass:" & Mid(dr("FSourceString"), 5)
                    ' Template and Template-List entries both check bill view rights on the ID
                    ' after the prefix, but they get different images, 12 and 15.
                    Case "Template:"        '单据模版
                        If ModMainMenu.EasyUser.HiddenNotAbleData AndAlso Not ModMainMenu.EasyUser.CheckEnabledBillView(Mid(dr("FSourceString"), 10), False, 0) Then
                            Continue For
                        End If
                        n = Node.Nodes.Add(dr("FTemplateName"))
                        n.ImageIndex = 12
                        n.SelectedImageIndex = 12
                        n.Tag = "Template:" & Mid(dr("FSourceString"), 10)
                    Case "Template-List:"   '单据列表模板
                        If ModMainMenu.EasyUser.HiddenNotAbleData AndAlso Not ModMainMenu.EasyUser.CheckEnabledBillView(Mid(dr("FSourceString"), 15), False, 0) Then
                            Continue For
                        End If
                        n = Node.Nodes.Add(dr("FTemplateName"))
                        n.ImageIndex = 15
                        n.SelectedImageIndex = 15
                        n.Tag = "Template-List:" & Mid(dr("FSourceString"), 15)
                    Case "Report:"          '报表数据
                        If ModMainMenu.EasyUser.HiddenNotAbleData AndAlso Not ModMainMenu.EasyUser.CheckEnabledReport(Mid(dr("FSourceString"), 8), False, 0) Then
                            Continue For
                        End If
                        n = Node.Nodes.Add(dr("FTemplateName"))
                        n.ImageIndex = 14
                        n.SelectedImageIndex = 14
                        n.Tag = "Report:" & Mid(dr("FSourceString"), 8)
                    Case "UDF:"             '自定义单据
                        Key = Mid(dr("FSourceString"), 5)
                        cmd2 = New EventHandler.OnLoadUDFCommandEventArgs
                        cmd2.m_CommandName = Key
                        ' The command is offered to the event handler first and then looked up by
                        ' exact name. Unlike LoadUDFCommand, this lookup does not filter on FUsed,
                        ' and a name with no row adds no node.
                        ModMainMenu.IEventHandler._OnLoadUDFCommand(Me, cmd2)
                        If Not cmd2.Cancel Then
                            If ModMainMenu.EasyUser.IsDefaultLanguage() Then
                                SQLString = "Select FCommandName,FCommandText,FIcon from t_menu_tvw_udf_command Where FCommandName='" & Replace(Key, "'", "''") & "'"
                            Else
                                SQLString = "Select a.FCommandName,IsNull(l.FText,a.FCommandText) as FCommandText,a.FIcon from t_menu_tvw_udf_command a " & _
                                "left outer join t_LanguageData l on l.FKey='t_menu_tvw_udf_command.'+a.FCommandName And l.FClass=1 And l.FLanguageName='" & Replace(ModMainMenu.EasyUser.Language, "'", "''") & "' " & _
                                "Where a.FCommandName='" & Replace(Key, "'", "''") & "'"
                            End If
                            Dim dr1 As DataRow
                            dr1 = ModMainMenu.Cnn.GetSingleRow(SQLString)
                            If Not dr1 Is Nothing Then
                                ' The node is created with the template name and then renamed, so
                                ' the command's text, translated when available, is what shows.
                                N8 = Node.Nodes.Add(dr("FTemplateName"))  '改变文本
                                N8.Text = dr1("FCommandText")
                                N8.Tag = "UDF:" & Key
                                If Not IsDBNull(dr1("FIcon")) Then
                                    b = dr1("FIcon")
                                    Dim ms As New MemoryStream(b)
                                    Dim ico As New Icon(ms, 16, 16)
                                    ImageList1.Images.Add(ico)
                                    ico.Dispose()
                                    ms.Dispose()
                                    b = Nothing
                                    ms = Nothing

                                    N8.ImageIndex = ImageList1.Images.Count - 1
                                    N8.SelectedImageIndex = ImageList1.Images.Count - 1
                                Else
                                    ' Without a stored icon the node falls back to the template
                                    ' image 12, not the -2 that LoadUDFCommand uses.
                                    N8.ImageIndex = 12
                                    N8.SelectedImageIndex = 12
                                End If
                            End If
                        End If
                        cmd2 = Nothing
                End Select

            End If
        Next
        rsUDFDef.Dispose()
        rsUDFDef = Nothing
    End Sub

End Class
