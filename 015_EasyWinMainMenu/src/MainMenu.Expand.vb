' Builds the main-menu tree on demand. An expandable node is created with one blank child so the
' tree shows it as expandable. The first time it opens, the AfterExpand handler removes that
' placeholder and adds the real children. Root nodes are routed by their fixed Tag, and deeper
' nodes by a Tag prefix such as "B-Group:" or "User1-Group". LoadBasic and LoadAss read groups and
' items from the database through Cnn and replace names with t_LanguageData text when the user's
' language is not the default. LoadLinkUDFCommand adds custom commands under a numeric parent id
' and lets IEventHandler cancel any of them. When HiddenNotAbleData is set, groups and items the
' user may not view are left out.
Imports Easy.Win.Comm
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyWhere
Imports Easy.Win.DB
Imports System.IO
Imports C1.Win.C1Command
Partial Public Class MainMenu
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

#End Region

#Region " 载入对象_基础资料项 "
    ''' <summary>
    ''' A first child with empty text is the placeholder that marks an unloaded node. Once it is
    ''' removed and real children are added, later expansions fail this test and nothing loads
    ''' twice.
    ''' </summary>
    Private Sub TreeView1_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterExpand
        If e.Node.FirstNode.Text = "" Then
            ' The placeholder is removed before loading so it never stays in the list as a blank
            ' entry.
            e.Node.Nodes(0).Remove()
            If e.Node.Parent Is Nothing Then
                Dim trvNode As TreeNode
                Select Case e.Node.Tag
                    Case "User1"
                        Call LoadUserCommand(1, 0, e.Node)
                    Case "User2"
                        Call LoadUserCommand(2, 0, e.Node)
                    Case "基础设置"
                        ' The administrative entries appear when hiding is off, or when
                        ' CheckIsAdministrator(0, False) passes. Other users get only entrust
                        ' management in the Else branch.
                        If Not EasyUser.HiddenNotAbleData OrElse (EasyUser.HiddenNotAbleData AndAlso EasyUser.CheckIsAdministrator(0, False)) Then
                            '操作用户
                            trvNode = e.Node.Nodes.Add(EasyUser.GetLanguageText("MainWin.EasyMenu.BasicSet.UserMgr", "操作用户及权限设置"))
                            trvNode.Tag = "UserMgr"
                            trvNode.ImageIndex = 5
                            trvNode.SelectedImageIndex = 5
                            '用户委托管理
                            trvNode = e.Node.Nodes.Add(EasyUser.GetLanguageText("MainWin.EasyMenu.BasicSet.UserEntrustMgr", "用户委托管理"))
                            trvNode.Tag = "UserEntrustMgr"
                            trvNode.ImageIndex = 25
                            trvNode.SelectedImageIndex = 25
                            '帐套管理
                            If EasyUser.AccountAction Then
                                trvNode = e.Node.Nodes.Add(EasyUser.GetLanguageText("MainWin.EasyMenu.BasicSet.AccountMgr", "帐套管理"))
                                trvNode.Tag = "AccountMgr"
                                trvNode.ImageIndex = 23
                                trvNode.SelectedImageIndex = 23
                            End If
                            '编码格式管理
                            trvNode = e.Node.Nodes.Add(EasyUser.GetLanguageText("MainWin.EasyMenu.BasicSet.CodeFormatSet", "编码格式管理"))
                            trvNode.Tag = "CodeFormatSet"
                            trvNode.ImageIndex = 24
                            trvNode.SelectedImageIndex = 24
                        Else
                            '用户委托管理
                            trvNode = e.Node.Nodes.Add(EasyUser.GetLanguageText("MainWin.EasyMenu.BasicSet.UserEntrustMgr", "用户委托管理"))
                            trvNode.Tag = "UserEntrustMgr"
                            trvNode.ImageIndex = 25
                            trvNode.SelectedImageIndex = 25
                        End If
                        '基础资料管理中心
                        trvNode = e.Node.Nodes.Add(EasyUser.GetLanguageText("MainWin.EasyMenu.BasicSet.BasicMgr", "基础资料管理中心"))
                        trvNode.Tag = "BasicSet"
                        trvNode.ImageIndex = 6
                        trvNode.SelectedImageIndex = 6
                        '基础资料
                        trvNode = e.Node.Nodes.Add(EasyUser.GetLanguageText("MainWin.EasyMenu.BasicSet.Basic", "基础资料"))
                        trvNode.Tag = "Bas"
                        ' This placeholder makes "Bas" expandable. Its expansion takes the
                        ' non-root "Bas" case below. In LoadBasic, Mid$("Bas", 9) is empty and Val
                        ' gives 0, so the top-level groups with FParentID=0 are loaded.
                        trvNode.Nodes.Add("")
                        trvNode.ImageIndex = 7
                        trvNode.SelectedImageIndex = 7
                        '辅助资料
                        If Not EasyUser.HiddenNotAbleData OrElse (EasyUser.HiddenNotAbleData AndAlso Cnn.GetSingleValue("Select count(FTypeID) from t_submestype Where FVisible=1 And dbo.OperateAllow(FViewableUsers," & Me.UserID & ")=1") > 0) Then
                            trvNode = e.Node.Nodes.Add(EasyUser.GetLanguageText("MainWin.EasyMenu.BasicSet.Ass", "辅助资料"))
                            trvNode.Tag = "Ass"
                            trvNode.Nodes.Add("")
                            trvNode.ImageIndex = 8
                            trvNode.SelectedImageIndex = 8
                        End If
                        ' The negative parent ids pick custom commands for fixed menus: -1 for
                        ' this settings root, -2 under "Bas" and -3 under "Ass".
                        Call Me.LoadLinkUDFCommand(e.Node, -1)
                    Case "管理模块"
                        Call LoadBillTemplate(e.Node)
                    Case "辅助模块"
                        Call LoadUDFCommand(e.Node)
                    Case "批量处理"
                        Call LoadBillTemplate_List(e.Node)
                    Case "报表查询"
                        Call LoadReport(e.Node)
                End Select
            Else
                ' Select Case True tests the cases in order, and the first true one wins.
                ' "T-Group-List:" does not collide with "T-Group:" because its first eight
                ' characters are "T-Group-".
                Select Case True
                    Case Strings.Left(e.Node.Tag, 11) = "User1-Group"
                        ' The group id starts at character 12. For example, "User1-Group7" gives
                        ' Mid$ = "7", which becomes 7. Val stops at the first non-numeric
                        ' character, and an empty rest gives 0.
                        Call LoadUserCommand(1, CInt(Val(Mid$(e.Node.Tag, 12))), e.Node)
                    Case Strings.Left(e.Node.Tag, 11) = "User2-Group"
                        Call LoadUserCommand(2, CInt(Val(Mid$(e.Node.Tag, 12))), e.Node)
                    Case e.Node.Tag = "Bas"
                        Call LoadBasic(e.Node)
                        Call Me.LoadLinkUDFCommand(e.Node, -2)
                    Case e.Node.Tag = "Ass"
                        Call LoadAss(e.Node)
                        Call Me.LoadLinkUDFCommand(e.Node, -3)
                    ' Sub-groups reuse the same loaders. For "B-Group:15", LoadBasic reads "15"
                    ' from character 9 as the parent id.
                    Case Strings.Left(e.Node.Tag, 8) = "B-Group:"
                        Call LoadBasic(e.Node)
                    Case Strings.Left(e.Node.Tag, 8) = "A-Group:"
                        Call LoadAss(e.Node)
                    Case Strings.Left(e.Node.Tag, 8) = "T-Group:"
                        Call LoadBillTemplate(e.Node)
                    Case Strings.Left(e.Node.Tag, 13) = "T-Group-List:"
                        Call LoadBillTemplate_List(e.Node)
                    Case Strings.Left(e.Node.Tag, 8) = "R-Group:"
                        Call LoadReport(e.Node)
                    Case Strings.Left(e.Node.Tag, 10) = "UDF-Group:"
                        Call LoadUDFCommand(e.Node)
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills a basic-data node in two passes, groups first and then items, so groups are listed
    ''' above items. The parent id comes from the Tag starting at character 9, which gives 15 for
    ''' "B-Group:15" and 0 for "Bas".
    ''' </summary>
    Private Sub LoadBasic(ByVal node As TreeNode)
        Dim dr As DataRow
        Dim dt As DataTable
        Dim strSql As String
        Dim Node0, Node1 As TreeNode
        '一、载入基础资料分类
        If EasyUser.IsDefaultLanguage Then
            ' Groups are ordered by FCode, and FNodeKey is read for the visibility check below.
            strSql = "Select FID,FName,FNodeKey from t_menu_tvw_group Where FClass='Basic' And FParentID=" & Val(Mid$(node.Tag, 9)) & " Order by FCode"
        Else
            ' The translation key is 't_menu_tvw_group.Basic.' plus the group id. When no
            ' translation row matches, IsNull falls back to FName. Single quotes in the language
            ' name are doubled to keep the literal intact.
            strSql = "Select a.FID,IsNull(l.FText,a.FName) as FName,a.FNodeKey from t_menu_tvw_group a left outer join t_LanguageData l on l.FKey='t_menu_tvw_group.Basic.'+cast(a.FID as varchar(10)) And l.FClass=1 And l.FLanguageName='" & Replace(EasyUser.Language, "'", "''") & "' Where a.FClass='Basic' And a.FParentID=" & Val(Mid$(node.Tag, 9)) & " Order by a.FCode"
        End If
        dt = Cnn.GetDataTable(strSql)
        For Each dr In dt.Rows
            ' With hiding on, a group is skipped when no visible, user-viewable item class sits
            ' under any group whose FNodeKey starts with this group's key. The empty Then branch
            ' is the skip. Otherwise the group is added.
            If EasyUser.HiddenNotAbleData AndAlso Cnn.GetSingleValue("Select count(FItemClassID) from t_ItemClass a left outer join t_menu_tvw_group b on a.FParentID=b.FID Where b.FClass='Basic' And b.FNodeKey like '" & Replace(dr("FNodeKey").ToString(), "'", "''") & "%' And a.FVisible=1 And dbo.OperateAllow(a.FViewableUsers," & UserID & ")=1") = 0 Then
            Else
                Node0 = node.Nodes.Add(dr("FName"))
                Node0.ImageIndex = 2
                Node0.SelectedImageIndex = 2
                Node0.Tag = "B-Group:" & dr("FID")
                ' The placeholder lets the group load its own contents later through the
                ' "B-Group:" case.
                Node0.Nodes.Add("")
            End If
        Next
        dt.Dispose()
        '二、载入基础资料项
        If EasyUser.IsDefaultLanguage Then
            ' Items are always limited to FVisible=1. The per-user OperateAllow filter is added
            ' only when HiddenNotAbleData is set.
            strSql = "Select FName,FSQLTableName from t_ItemClass " & _
                "Where FParentID=" & Val(Mid$(node.Tag, 9)) & " And FVisible=1" & _
                IIf(EasyUser.HiddenNotAbleData, " And dbo.OperateAllow(FViewableUsers," & UserID & ")=1", "") & _
                " Order by FIndex"
        Else
            strSql = "Select IsNull(l.FText,a.FName) as FName,a.FSQLTableName from t_ItemClass a left outer join t_LanguageData l on l.FKey='t_ItemClass.'+a.FSQLTableName And l.FClass=1 And l.FLanguageName='" & Replace(EasyUser.Language, "'", "''") & "' " & _
                "Where a.FParentID=" & Val(Mid$(node.Tag, 9)) & " And a.FVisible=1" & _
                IIf(EasyUser.HiddenNotAbleData, " And dbo.OperateAllow(a.FViewableUsers," & UserID & ")=1", "") & _
                " Order by a.FIndex"
        End If
        dt = Cnn.GetDataTable(strSql)
        For Each dr In dt.Rows
            Node1 = node.Nodes.Add(dr("FName"))
            ' Leaf items get no placeholder, so they are not expandable. Their "Basic:" tag
            ' carries the SQL table name.
            Node1.Tag = "Basic:" & dr("FSQLTableName")
            Node1.ImageIndex = 9
            Node1.SelectedImageIndex = 9
        Next
        dt.Dispose()
        dt = Nothing
    End Sub

    ''' <summary>
    ''' Mirrors LoadBasic for auxiliary data. Groups come from t_menu_tvw_group with FClass 'Ass',
    ''' items come from t_SubMesType, and leaves are tagged "Ass:" plus FTypeID.
    ''' </summary>
    Private Sub LoadAss(ByVal node As TreeNode)
        Dim dr As DataRow
        Dim dt As DataTable
        Dim strSql As String
        Dim Node0, Node1 As TreeNode
        '一、载入辅助资料分类
        If EasyUser.IsDefaultLanguage Then
            strSql = "Select FID,FName,FNodeKey from t_menu_tvw_group Where FClass='Ass' And FParentID=" & Val(Mid$(node.Tag, 9)) & " Order by FCode"
        Else
            strSql = "Select a.FID,IsNull(l.FText,a.FName) as FName,a.FNodeKey from t_menu_tvw_group a left outer join t_LanguageData l on l.FKey='t_menu_tvw_group.Ass.'+cast(a.FID as varchar(10)) And l.FClass=1 And l.FLanguageName='" & Replace(EasyUser.Language, "'", "''") & "' Where a.FClass='Ass' And a.FParentID=" & Val(Mid$(node.Tag, 9)) & " Order by a.FCode"
        End If

        dt = Cnn.GetDataTable(strSql)
        For Each dr In dt.Rows
            ' Same visibility rule as for basic groups, counted over t_submestype under matching
            ' node keys.
            If EasyUser.HiddenNotAbleData AndAlso Cnn.GetSingleValue("Select count(FTypeID) from t_submestype a left outer join t_menu_tvw_group b on a.FParentID=b.FID Where b.FClass='Ass' And b.FNodeKey like '" & Replace(dr("FNodeKey").ToString(), "'", "''") & "%' And a.FVisible=1 And dbo.OperateAllow(a.FViewableUsers," & UserID & ")=1") = 0 Then
            Else
                Node0 = node.Nodes.Add(dr("FName"))
                Node0.ImageIndex = 2
                Node0.SelectedImageIndex = 2
                Node0.Tag = "A-Group:" & dr("FID")
                Node0.Nodes.Add("")
            End If
        Next
        dt.Dispose()
        '二、载入辅助资料项
        If EasyUser.IsDefaultLanguage Then
            strSql = "Select FTypeID,FName from t_SubMesType " & _
                "Where FParentID=" & Val(Mid$(node.Tag, 9)) & " And FVisible=1" & _
                IIf(EasyUser.HiddenNotAbleData, " And dbo.OperateAllow(FViewableUsers," & UserID & ")=1", "") & _
                " Order by FIndex"
        Else
            ' The translation key appends FTypeID directly to 't_SubMesType.'.
            strSql = "Select a.FTypeID,IsNull(l.FText,a.FName) as FName from t_SubMesType a left outer join t_LanguageData l on l.FKey='t_SubMesType.'+a.FTypeID And l.FClass=1 And l.FLanguageName='" & Replace(EasyUser.Language, "'", "''") & "' " & _
                "Where a.FParentID=" & Val(Mid$(node.Tag, 9)) & " And a.FVisible=1" & _
                IIf(EasyUser.HiddenNotAbleData, " And dbo.OperateAllow(a.FViewableUsers," & UserID & ")=1", "") & _
                " Order by a.FIndex"
        End If
        dt = Cnn.GetDataTable(strSql)
        For Each dr In dt.Rows
            Node1 = node.Nodes.Add(dr("FName"))
            Node1.Tag = "Ass:" & dr("FTypeID")
            Node1.ImageIndex = 9
            Node1.SelectedImageIndex = 9
        Next
        dt.Dispose()
        dt = Nothing
    End Sub
    '载入自定义命令
    Private Sub LoadLinkUDFCommand(ByVal Node As TreeNode, ByVal Parent As Integer)
        Dim dt As DataTable
        Dim Member As TreeNode
        Dim strSql As String
        If EasyUser.IsDefaultLanguage Then
            strSql = "Select FCommandName,FCommandText,FIcon from t_menu_tvw_udf_command " & _
                     "Where FParentID=" & Parent & " " & _
                     "Order by FIndex"
        Else
            strSql = "Select a.FCommandName,IsNull(l.FText,a.FCommandText) as FCommandText,a.FIcon from t_menu_tvw_udf_command a left outer join t_LanguageData l on l.FKey='t_menu_tvw_udf_command.'+a.FCommandName And l.FClass=1 And l.FLanguageName='" & Replace(EasyUser.Language, "'", "''") & "' " & _
                     "Where a.FParentID=" & Parent & " " & _
                     "Order by a.FIndex"
        End If
        dt = Cnn.GetDataTable(strSql)
        Dim arg As EventHandler.OnLoadUDFCommandEventArgs
        For Each dr As DataRow In dt.Rows
            arg = New EventHandler.OnLoadUDFCommandEventArgs
            arg.m_CommandName = dr("FCommandName")
            ' Each command name is offered to the _OnLoadUDFCommand handler first. If the handler
            ' sets Cancel, the row is skipped and no node is added.
            IEventHandler._OnLoadUDFCommand(Me, arg)
            If Not arg.Cancel Then
                Member = Node.Nodes.Add(dr("FCommandText"))
                Member.Tag = "UDF:" & dr("FCommandName")
                If Not IsDBNull(dr("FIcon")) Then
                    ' The stored icon bytes are read as a 16x16 icon and appended to ImageList1.
                    Dim byt() As Byte = dr("FIcon")
                    Dim mstream As MemoryStream = New MemoryStream(byt)
                    Dim ico As New Icon(mstream, 16, 16)
                    ImageList1.Images.Add(ico)
                    ico.Dispose()
                    byt = Nothing
                    mstream = Nothing
                    ' The new image is the last one in the list, so Count - 1 right after the Add
                    ' is its index.
                    Member.ImageIndex = ImageList1.Images.Count - 1
                    Member.SelectedImageIndex = ImageList1.Images.Count - 1
                Else
                    ' -2 leaves the node without an image instead of falling back to the tree's
                    ' default image index.
                    Member.ImageIndex = -2
                    Member.SelectedImageIndex = -2
                End If
            End If
            arg = Nothing
        Next
        dt.Dispose()
        dt = Nothing
    End Sub
#End Region

End Class
