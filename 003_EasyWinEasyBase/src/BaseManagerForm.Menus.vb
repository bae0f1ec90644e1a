' Sets up the base-data manager form's edit menu, its toolbar tooltips and the tree's context menu
' from the selected tree node and grid row. SetEditMenu and SetTreeViewContextMenu decode the
' node's Tag: a kind letter "B", "A" or "G", and for "B" nodes also a type digit, a class ID and
' an optional "|"-separated group ID. They query t_ItemClass, t_SubMesType and t_LanguageData
' through CnnMain and store the results in the shared fields ClassID, ClassName, DataID and
' DataName. They then call SetEditMenuCaption or SetContextMenuCaption, which build item texts
' from ClassName, so ClassName has to be assigned before those calls. Any text set after a caption
' call overrides what that call wrote.
Imports Easy.Win.DB
Imports Easy.Win.FC

Partial Public Class BaseManagerForm
    Inherits System.Windows.Forms.Form

    '设置编辑菜单显示的控件Caption
    Private Sub SetEditMenuCaption(ByVal FunctionName As String)
        ' UserData always gets fixed Chinese action text plus FunctionName, whatever the user's
        ' language. For example, FunctionName "基础资料" gives cmdNew.UserData "新增基础资料". The visible
        ' Text below is localized instead.
        cmdManager.UserData = FunctionName & "管理"
        cmdNew.UserData = "新增" & FunctionName
        cmdEdit.UserData = "修改" & FunctionName
        cmdDelete.UserData = "删除" & FunctionName
        cmdDisable.UserData = "禁用" & FunctionName
        cmdUnDisable.UserData = "启用" & FunctionName
        cmdCheck.UserData = "审批" & FunctionName
        cmdUnCheck.UserData = "反审批" & FunctionName

        ' Captions are built from the shared ClassName field, not from FunctionName.
        ' GetLanguageText supplies the action word, with the Chinese wording as its second
        ' argument, and "(&X)" sets the access key. The manager item puts the class name first, so
        ' ClassName "物料" gives "物料管理(&O)..." with the Chinese wording.
        cmdManager.Text = ClassName & EasyUser.GetLanguageText("Basic.frmBase.Menu.cmdManager", "管理") & "(&O)..."
        cmdNew.Text = EasyUser.GetLanguageText("Basic.frmBase.Menu.cmdNew", "新增") & ClassName & "(&N)..."
        cmdEdit.Text = EasyUser.GetLanguageText("Basic.frmBase.Menu.cmdEdit", "修改") & ClassName & "(&E)..."
        cmdDelete.Text = EasyUser.GetLanguageText("Basic.frmBase.Menu.cmdDelete", "删除") & ClassName & "(&R)"
        cmdDisable.Text = EasyUser.GetLanguageText("Basic.frmBase.Menu.cmdDisable", "禁用") & ClassName & "(&D)"
        cmdUnDisable.Text = EasyUser.GetLanguageText("Basic.frmBase.Menu.cmdUnDisable", "启用") & ClassName & "(&U)"
        cmdCheck.Text = EasyUser.GetLanguageText("Basic.frmBase.Menu.cmdCheck", "审批") & ClassName & "(&C)"
        cmdUnCheck.Text = EasyUser.GetLanguageText("Basic.frmBase.Menu.cmdUnCheck", "反审批") & ClassName

        ' Only the manager, new, delete and edit toolbar buttons get tooltips here. Each tooltip
        ' repeats its caption without the access key or ellipsis.
        tlbManager.ToolTipText = ClassName & EasyUser.GetLanguageText("Basic.frmBase.Menu.cmdManager", "管理")
        tlbNew.ToolTipText = EasyUser.GetLanguageText("Basic.frmBase.Menu.cmdNew", "新增") & ClassName
        tlbDelete.ToolTipText = EasyUser.GetLanguageText("Basic.frmBase.Menu.cmdDelete", "删除") & ClassName
        tlbEdit.ToolTipText = EasyUser.GetLanguageText("Basic.frmBase.Menu.cmdEdit", "修改") & ClassName
    End Sub

    '设置右键菜单显示的控件Caption
    Private Sub SetContextMenuCaption(ByVal FunctionName As String)
        ' Mirrors SetEditMenuCaption for the context-menu copies (the items ending in "2"). It
        ' uses the same UserData and caption rules but sets no toolbar tooltips.
        cmdManager2.UserData = FunctionName & "管理"
        cmdNew2.UserData = "新增" & FunctionName
        cmdEdit2.UserData = "修改" & FunctionName
        cmdDelete2.UserData = "删除" & FunctionName
        cmdDisable2.UserData = "禁用" & FunctionName
        cmdUnDisable2.UserData = "启用" & FunctionName
        cmdCheck2.UserData = "审批" & FunctionName
        cmdUnCheck2.UserData = "反审批" & FunctionName

        cmdManager2.Text = ClassName & EasyUser.GetLanguageText("Basic.frmBase.Menu.cmdManager", "管理") & "(&O)..."
        cmdNew2.Text = EasyUser.GetLanguageText("Basic.frmBase.Menu.cmdNew", "新增") & ClassName & "(&N)..."
        cmdEdit2.Text = EasyUser.GetLanguageText("Basic.frmBase.Menu.cmdEdit", "修改") & ClassName & "(&E)..."
        cmdDelete2.Text = EasyUser.GetLanguageText("Basic.frmBase.Menu.cmdDelete", "删除") & ClassName & "(&R)"
        cmdDisable2.Text = EasyUser.GetLanguageText("Basic.frmBase.Menu.cmdDisable", "禁用") & ClassName & "(&D)"
        cmdUnDisable2.Text = EasyUser.GetLanguageText("Basic.frmBase.Menu.cmdUnDisable", "启用") & ClassName & "(&U)"
        cmdCheck2.Text = EasyUser.GetLanguageText("Basic.frmBase.Menu.cmdCheck", "审批") & ClassName & "(&C)"
        cmdUnCheck2.Text = EasyUser.GetLanguageText("Basic.frmBase.Menu.cmdUnCheck", "反审批") & ClassName
    End Sub

    '显示和设置编辑菜单上的控件
    Private Sub SetEditMenu()
        cmdNew.Enabled = True
        ' No selection, the root node and group ("G") nodes get a fully disabled menu. ClassName
        ' is cleared before the caption call so no stale class name stays in the captions.
        If TreeView1.SelectedNode Is Nothing OrElse TreeView1.SelectedNode.Parent Is Nothing Or Strings.Left(TreeView1.SelectedNode.Tag, 1) = "G" Then
            ClassName = ""
            SetEditMenuCaption("")
            ' Disable and approval items are hidden rather than disabled here. The other branch
            ' makes the disable pair visible again.
            cmdEditMenu.Enabled = False
            cmdNew.Enabled = False
            cmdEdit.Enabled = False
            cmdDelete.Enabled = False
            cmdManager.Enabled = False
            cmdFind.Enabled = False
            cmdLocate.Enabled = False
            cmdDisable.Visible = False
            cmdUnDisable.Visible = False
            cmdCheck.Visible = False
            cmdUnCheck.Visible = False
        Else
            ' Reached for "B" (basic) and "A" (auxiliary) nodes. Edit and Delete start enabled and
            ' are narrowed to the grid selection at the end. A tag starting with any other letter
            ' matches no case below, so ClassName and the captions keep their previous values.
            cmdEditMenu.Enabled = True
            cmdNew.Enabled = True
            cmdEdit.Enabled = True
            cmdDelete.Enabled = True
            cmdManager.Enabled = True
            Select Case Strings.Left(TreeView1.SelectedNode.Tag, 1)
                Case "B"
                    cmdFind.Enabled = True
                    cmdLocate.Enabled = True
                    ' The first "|" segment holds "B", one type digit and the class ID, so Mid
                    ' from position 3 drops the first two. If Tag is "B0123|45" and its first
                    ' segment is "B0123", ClassID becomes "123".
                    ClassID = Mid(EasyFC.GetSubString(TreeView1.SelectedNode.Tag, "|", 1), 3)
                    ' FCheckActive decides whether approval applies to this class, and its value
                    ' is used directly as a Boolean. Single quotes in ClassID are doubled so the
                    ' value stays inside the SQL string literal.
                    If CnnMain.GetSingleValue("Select FCheckActive from t_ItemClass Where FItemClassID='" & Replace(ClassID, "'", "''") & "'") Then
                        cmdCheck.Visible = True
                        cmdUnCheck.Visible = True
                        ' A Grid.Row below 0 means there is no current row. Check is offered only
                        ' for FCheck 0 and UnCheck only for FCheck 1, so any other value leaves
                        ' both disabled.
                        If Grid.Row >= 0 Then
                            cmdCheck.Enabled = IIf(Grid.Item(Grid.Row, "FCheck") = 0, True, False)
                            cmdUnCheck.Enabled = IIf(Grid.Item(Grid.Row, "FCheck") = 1, True, False)
                        Else
                            cmdCheck.Enabled = False
                            cmdUnCheck.Enabled = False
                        End If
                    Else
                        cmdCheck.Visible = False
                        cmdUnCheck.Visible = False
                    End If
                    ' With the default language, FName is read directly. Otherwise a left join to
                    ' t_LanguageData, keyed 't_ItemClass.' plus FSQLTableName with FClass 1,
                    ' supplies the translation. IsNull falls back to FName when no translation row
                    ' exists.
                    If EasyUser.IsDefaultLanguage Then
                        ClassName = CnnMain.GetSingleValue("Select FName from t_ItemClass Where FItemClassID='" & Replace(ClassID, "'", "''") & "'")
                    Else
                        ClassName = CnnMain.GetSingleValue("Select IsNull(l.FText,a.FName) from t_ItemClass a left outer join t_LanguageData l on l.FKey='t_ItemClass.'+a.FSQLTableName And l.FLanguageName='" & Replace(EasyUser.Language, "'", "''") & "' And l.FClass=1 Where a.FItemClassID='" & Replace(ClassID, "'", "''") & "'")
                    End If
                    If Grid.Row >= 0 Then
                        ' DataID and DataName follow the current grid row. They reset to 0 and an
                        ' empty string when there is no row.
                        DataID = Grid.Item(, "FID")
                    Else
                        DataID = 0
                    End If
                    ' Called only after ClassName is set, so the captions carry this class's name.
                    SetEditMenuCaption("基础资料")
                    If Grid.Row >= 0 Then
                        DataName = Grid.Item(, "FName")
                    Else
                        DataName = ""
                    End If
                Case "A"
                    cmdFind.Enabled = False
                    cmdLocate.Enabled = False
                    cmdCheck.Visible = False
                    cmdUnCheck.Visible = False
                    ' Auxiliary tags are "A" followed directly by the type ID, so "A15" gives
                    ' ClassID "15".
                    ClassID = Mid(TreeView1.SelectedNode.Tag, 2)
                    If EasyUser.IsDefaultLanguage Then
                        ClassName = CnnMain.GetSingleValue("Select FName from t_SubMesType Where FTypeID='" & Replace(ClassID, "'", "''") & "'")
                    Else
                        ' Translations for auxiliary types are keyed 't_SubMesType.' plus FTypeID,
                        ' not by table name.
                        ClassName = CnnMain.GetSingleValue("Select IsNull(l.FText,a.FName) from t_SubMesType a left outer join t_LanguageData l on l.FKey='t_SubMesType.'+a.FTypeID And l.FLanguageName='" & Replace(EasyUser.Language, "'", "''") & "' And l.FClass=1 Where a.FTypeID='" & Replace(ClassID, "'", "''") & "'")
                    End If
                    SetEditMenuCaption("辅助资料")
                    If Grid.Row >= 0 Then
                        DataID = Grid.Item(, "FID")
                        DataName = Grid.Item(, "FName")
                    Else
                        DataID = 0
                        DataName = ""
                    End If
            End Select
            ' Both node kinds show the disable pair. Disable is enabled for FDisabled 0 and
            ' UnDisable for FDisabled 1, and both are disabled without a current row.
            cmdDisable.Visible = True
            cmdUnDisable.Visible = True
            If Grid.Row >= 0 Then
                cmdDisable.Enabled = IIf(Grid.Item(Grid.Row, "FDisabled") = 0, True, False)
                cmdUnDisable.Enabled = IIf(Grid.Item(Grid.Row, "FDisabled") = 1, True, False)
            Else
                cmdDisable.Enabled = False
                cmdUnDisable.Enabled = False
            End If

            Dim tmpSta As Boolean
            ' Edit and Delete need a current grid row. This overrides the True values set at the
            ' start of the branch.
            tmpSta = IIf(Grid.Row >= 0, True, False)
            cmdEdit.Enabled = tmpSta
            cmdDelete.Enabled = tmpSta
        End If
    End Sub

    '设置Node的右键菜单
    Private Sub SetTreeViewContextMenu()
        Dim ClassType As Double, GroupTableName As String
        cmdNew2.Enabled = True
        cmdNew2.Visible = True
        ' cmdNew2 is reset to enabled and visible and DefaultItem is cleared on every call,
        ' because the branches below may hide cmdNew2 or rewrite its text.
        mniEdit2.DefaultItem = False
        ' With no selection, or on the root node per the next check, the method ends after that
        ' reset. All other context items keep whatever state the previous call left.
        If TreeView1.SelectedNode Is Nothing Then Exit Sub
        If Not TreeView1.SelectedNode.Parent Is Nothing Then
            ' Below the root, the disable and approval context items are always hidden.
            cmdDisable2.Visible = False
            cmdUnDisable2.Visible = False
            cmdCheck2.Visible = False
            cmdUnCheck2.Visible = False
            ' DataName takes the node text. Class-level nodes also copy it into ClassName.
            DataName = TreeView1.SelectedNode.Text
            Select Case Strings.Left(TreeView1.SelectedNode.Tag, 1)
                Case "B"
                    ClassID = Mid(EasyFC.GetSubString(TreeView1.SelectedNode.Tag, "|", 1), 3)
                    ' The digit after "B" is the class type. Types 0 and 2, type 1, and type 3
                    ' each follow their own rules for naming groups and for the New item. Any
                    ' other digit matches no case, so the captions keep their previous texts.
                    ClassType = Val(Mid(TreeView1.SelectedNode.Tag, 2, 1))
                    Select Case ClassType
                        Case 0, 2
                            ' An empty second "|" segment marks the class node itself. A value
                            ' there is the ID of a group under that class.
                            If Trim(EasyFC.GetSubString(TreeView1.SelectedNode.Tag, "|", 2)) = "" Then
                                ClassName = DataName
                                SetContextMenuCaption("基础资料")
                                ' On a class node, only classes with FAllowGroup get a New item.
                                ' Its text names the group kind: the generic sub-group text when
                                ' the group table is t_itemgroup, otherwise "新增" plus the name of
                                ' the item class whose FSQLTableName equals the group table.
                                If CnnMain.GetSingleValue("Select FAllowGroup from t_ItemClass Where FItemClassID='" & Replace(ClassID, "'", "''") & "'") Then
                                    GroupTableName = CnnMain.GetSingleValue("Select FGroupTableName from t_ItemClass Where FItemClassID='" & Replace(ClassID, "'", "''") & "'")
                                    If LCase(Trim(GroupTableName)) = "t_itemgroup" Then
                                        ' Because this runs after SetContextMenuCaption, it
                                        ' replaces the New caption that call built.
                                        cmdNew2.Text = EasyUser.GetLanguageText("Basic.frmBase.Menu.cmdNewGroup", "新增下级组(&N)...")
                                    Else
                                        If EasyUser.IsDefaultLanguage Then
                                            cmdNew2.Text = "新增" & CnnMain.GetSingleValue("Select FName from t_ItemClass Where FSQLTableName='" & Replace(GroupTableName, "'", "''") & "'") & "(&N)..."
                                        Else
                                            cmdNew2.Text = EasyUser.GetLanguageText("Basic.frmBase.Menu.cmdNew", "新增") & CnnMain.GetSingleValue("Select IsNull(l.FText,a.FName) from t_ItemClass a left outer join t_LanguageData l on l.FKey='t_ItemClass.'+a.FSQLTableName And l.FLanguageName='" & Replace(EasyUser.Language, "'", "''") & "' And l.FClass=1 Where a.FSQLTableName='" & Replace(GroupTableName, "'", "''") & "'") & "(&N)..."
                                        End If
                                    End If
                                    cmdNew2.UserData = "新增下级组"
                                Else
                                    cmdNew2.Visible = False
                                End If
                                ' Val reads digits from position 2 up to the "|". For example,
                                ' "B0123|" gives Val("0123|") = 123.
                                DataID = Val(Mid(TreeView1.SelectedNode.Tag, 2))
                                cmdEdit2.Enabled = False
                                cmdDelete2.Enabled = False
                                cmdEdit2.Visible = False
                                cmdDelete2.Visible = False
                            Else
                                ' On a group node, the caption names the group kind: the localized
                                ' "组" for t_itemgroup, otherwise the item class whose
                                ' FSQLTableName is the group table. In that second case, cmdNew2
                                ' keeps the text SetContextMenuCaption built from that name.
                                GroupTableName = CnnMain.GetSingleValue("Select FGroupTableName from t_ItemClass Where FItemClassID='" & Replace(ClassID, "'", "''") & "'")
                                If LCase(Trim(GroupTableName)) = "t_itemgroup" Then
                                    ClassName = EasyUser.GetLanguageText("Basic.FrmBasicClassNodeEdit.String1", "组")
                                    SetContextMenuCaption("组")
                                    cmdNew2.Text = EasyUser.GetLanguageText("Basic.frmBase.Menu.cmdNewGroup", "新增下级组(&N)...")
                                    cmdNew2.UserData = "新增下级组"
                                Else
                                    If EasyUser.IsDefaultLanguage Then
                                        ClassName = CnnMain.GetSingleValue("Select FName from t_ItemClass Where FSQLTableName='" & Replace(GroupTableName, "'", "''") & "'")
                                    Else
                                        ClassName = CnnMain.GetSingleValue("Select IsNull(l.FText,a.FName) from t_ItemClass a left outer join t_LanguageData l on l.FKey='t_ItemClass.'+a.FSQLTableName And l.FLanguageName='" & Replace(EasyUser.Language, "'", "''") & "' And l.FClass=1 Where a.FSQLTableName='" & Replace(GroupTableName, "'", "''") & "'")
                                    End If
                                    SetContextMenuCaption("组")
                                    cmdNew2.UserData = "新增下级组"
                                End If
                                ' The group ID is the second segment, so "B0123|45" gives DataID
                                ' 45. Edit and Delete are shown for the group.
                                DataID = Val(EasyFC.GetSubString(TreeView1.SelectedNode.Tag, "|", 2))
                                cmdEdit2.Enabled = True
                                cmdDelete2.Enabled = True
                                cmdEdit2.Visible = True
                                cmdDelete2.Visible = True
                            End If
                        Case 1
                            ' Type 1 names both the New item and its groups after the class
                            ' itself, not after a group table. On the class node, New reads "新增"
                            ' plus the class's own name.
                            If Trim(EasyFC.GetSubString(TreeView1.SelectedNode.Tag, "|", 2)) = "" Then
                                ClassName = DataName
                                SetContextMenuCaption("基础资料")
                                If EasyUser.IsDefaultLanguage Then
                                    cmdNew2.Text = "新增" & CnnMain.GetSingleValue("Select FName from t_ItemClass Where FItemClassID='" & Replace(ClassID, "'", "''") & "'") & "(&N)..."
                                Else
                                    cmdNew2.Text = EasyUser.GetLanguageText("Basic.frmBase.Menu.cmdNew", "新增") & CnnMain.GetSingleValue("Select IsNull(l.FText,a.FName) from t_ItemClass a left outer join t_LanguageData l on l.FKey='t_ItemClass.'+a.FSQLTableName And l.FLanguageName='" & Replace(EasyUser.Language, "'", "''") & "' And l.FClass=1 Where a.FItemClassID='" & Replace(ClassID, "'", "''") & "'") & "(&N)..."
                                End If
                                cmdNew2.UserData = "新增下级组"
                                DataID = Val(Mid(TreeView1.SelectedNode.Tag, 2))
                                cmdEdit2.Enabled = False
                                cmdDelete2.Enabled = False
                                cmdEdit2.Visible = False
                                cmdDelete2.Visible = False
                            Else
                                If EasyUser.IsDefaultLanguage Then
                                    ClassName = CnnMain.GetSingleValue("Select FName from t_ItemClass Where FItemClassID='" & Replace(ClassID, "'", "''") & "'")
                                Else
                                    ClassName = CnnMain.GetSingleValue("Select IsNull(l.FText,a.FName) from t_ItemClass a left outer join t_LanguageData l on l.FKey='t_ItemClass.'+a.FSQLTableName And l.FLanguageName='" & Replace(EasyUser.Language, "'", "''") & "' And l.FClass=1 Where a.FItemClassID='" & Replace(ClassID, "'", "''") & "'")
                                End If
                                SetContextMenuCaption("组")
                                cmdNew2.UserData = "新增下级组"
                                DataID = Val(EasyFC.GetSubString(TreeView1.SelectedNode.Tag, "|", 2))
                                cmdEdit2.Enabled = True
                                cmdDelete2.Enabled = True
                                cmdEdit2.Visible = True
                                cmdDelete2.Visible = True
                            End If
                        Case 3
                            ' Type 3 nodes are always treated as groups, whatever the second
                            ' segment holds. They are named after the group table's item class and
                            ' get no New item. DataID comes from the second segment and is 0 when
                            ' that segment is empty.
                            GroupTableName = CnnMain.GetSingleValue("Select FGroupTableName from t_ItemClass Where FItemClassID='" & Replace(ClassID, "'", "''") & "'")
                            If EasyUser.IsDefaultLanguage Then
                                ClassName = CnnMain.GetSingleValue("Select FName from t_ItemClass Where FSQLTableName='" & Replace(GroupTableName, "'", "''") & "'")
                            Else
                                ClassName = CnnMain.GetSingleValue("Select IsNull(l.FText,a.FName) from t_ItemClass a left outer join t_LanguageData l on l.FKey='t_ItemClass.'+a.FSQLTableName And l.FLanguageName='" & Replace(EasyUser.Language, "'", "''") & "' And l.FClass=1 Where a.FSQLTableName='" & Replace(GroupTableName, "'", "''") & "'")
                            End If
                            SetContextMenuCaption("组")
                            cmdNew2.Visible = False
                            cmdEdit2.Enabled = True
                            cmdDelete2.Enabled = True
                            cmdEdit2.Visible = True
                            cmdDelete2.Visible = True
                            DataID = Val(EasyFC.GetSubString(TreeView1.SelectedNode.Tag, "|", 2))
                    End Select
                Case "A"
                    ' An auxiliary type node offers only New, captioned with the node text. DataID
                    ' is the numeric type ID, so "A15" gives 15.
                    ClassName = DataName
                    SetContextMenuCaption("辅助资料")
                    cmdNew2.Text = EasyUser.GetLanguageText("Basic.frmBase.Menu.cmdNew", "新增") & DataName & "(&N)..."
                    cmdEdit2.Enabled = False
                    cmdDelete2.Enabled = False
                    cmdEdit2.Visible = False
                    cmdDelete2.Visible = False
                    DataID = Val(Mid(TreeView1.SelectedNode.Tag, 2))
            End Select
        End If
    End Sub

End Class
