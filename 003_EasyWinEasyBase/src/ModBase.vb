' Opens the add, edit and view dialogs for basic data items, choosing between a fixed editor form
' and a template-driven free form from each item class's row in t_itemclass. Each entry point
' checks the user's class permission first, then reads the class settings and, for free forms, the
' template size from t_m_form. BasicItemAdd and BasicItemEdit reset the shared EditItemID, show a
' modal dialog and read EditItemID back afterwards to produce their result. BasicItemShow can
' instead leave its form open modeless or attached to an owner and return it to the caller.
Imports Easy.Win.MiriBex, Easy.Win.EasyGrid

Partial Module ModBase
    ''' <summary>
    ''' Set by every BasicItemAdd call before its editor opens, including to Nothing when the caller
    ''' passes none, so a value from an earlier call does not carry over.
    ''' </summary>
    Public InitParas As Easy.Win.EasyWhere.InitParas

    ''' <summary>
    ''' Returns the EditItemID value left after the dialog closes, or 0 when any check, the
    ''' before-add event or the template lookup stops the call, since the Integer result keeps its
    ''' default in those exits.
    ''' </summary>
    Public Function BasicItemAdd(ByVal ItemClassID As String, ByVal ParentID As Integer, Optional ByVal RecLocateGrid As Easy.Win.EasyGrid = Nothing, _
    Optional ByVal CheckPower As Boolean = True, Optional ByVal InitParas As Easy.Win.EasyWhere.InitParas = Nothing) As Integer
        ' Cleared first so that a dialog which never sets EditItemID yields 0 rather than an
        ' earlier item's ID.
        EditItemID = 0

        ' Compares connection object references, not database names: any account connection object
        ' other than the main one is treated as a historical, read-only account.
        If CnnAccount IsNot CnnMain Then
            MsgBox(EasyUser.GetLanguageText("HisAccountPrompt", "当前帐套是历史帐套，不能修改数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            Exit Function
        End If

        '检查是否有权限增加基础资料
        If CheckPower Then
            ' A failed permission check returns 0 with no extra message from this method.
            If Not EasyUser.CheckEnabledBasicClass(ItemClassID, Win.EasyUser.Operate1Enum.Add, False, True, 0) Then Exit Function
        End If

        ' The fields are read by position below, so this column order matters: 0 data table, 1
        ' group table, 2 group levels, 3 node-key segment length, 4 data style, 5 must-be-at-leaf
        ' flag.
        Dim drItemClass As DataRow = CnnMain.GetSingleRow("Select FSQLTableName,FGroupTableName,FGroupLevels,FNodeKeyLength,FDataStyle,FDataMustAtLeaf,FUseFreeEditForm from t_itemclass Where FItemClassID='" & Replace(ItemClassID, "'", "''") & "'")
        ' Style 0 keeps groups in a separate table (column 1); any other style keeps groups and
        ' data in the data table itself (column 0), so the two branches check depth against
        ' different tables.
        If drItemClass(4) = 0 Then
            If CBool(drItemClass(5)) Then
                ' The leaf and depth rules apply only when the group table is t_itemgroup or is
                ' itself registered as an item class with data style 1.
                If LCase(drItemClass(1)) = "t_itemgroup" Or _
                CnnMain.GetSingleValue("Select FDataStyle from t_ItemClass Where FSQLTableName='" & drItemClass(1) & "'") = 1 Then
                    '检查是否是数据的最末节点
                    If CnnMain.GetSingleValue("Select count(*) from " & drItemClass(1) & " Where FParentID=" & ParentID) > 0 Then
                        ' A parent that still has child groups is not a leaf, so adding data under
                        ' it is refused.
                        MsgBox(EasyUser.GetLanguageText("Basic.ModBase.Prompt11", "指定组不是最末子节点，不能在此组中添加数据！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                        Exit Function
                    End If
                    If drItemClass(2) > 0 Then
                        ' Depth is node-key length divided by segment length; with segment length
                        ' 3 and 2 required levels, parent key "001002" gives 6/3 = 2 and passes,
                        ' while "001" gives 1 and is refused.
                        If CnnMain.GetSingleValue("Select len(FNodeKey)/" & drItemClass(3) & " from " & drItemClass(1) & " Where FID=" & ParentID) <> drItemClass(2) Then
                            MsgBox(EasyUser.GetLanguageText("Basic.ModBase.Prompt12", "数据必须属于第") & drItemClass(2) & EasyUser.GetLanguageText("Basic.ModBase.Prompt13", "级组别上！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                            Exit Function
                        End If
                    End If
                End If
            End If
        Else
            ' A group-level count of 0 or less turns the depth limit off.
            If drItemClass(2) > 0 Then
                '检查数据分组级数是否合法
                If Len(CnnMain.GetSingleValue("Select FNodeKey from " & drItemClass(0) & " Where FID=" & ParentID)) / drItemClass(3) >= drItemClass(2) Then
                    MsgBox(EasyUser.GetLanguageText("Basic.ModBase.Prompt2", "本基础资料数据组别设置级数不能超过") & " " & drItemClass(2) & " " & EasyUser.GetLanguageText("Basic.ModBase.Prompt3", "级！"), MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                    Exit Function
                End If
            End If
        End If

        ' Lets registered handlers veto the add after the built-in checks; a cancel returns 0
        ' before any window is created.
        Dim e As New EventHandler.BasicBeforeAddEventArgs
        e.ItemClassID = ItemClassID
        e.ParentID = ParentID
        IEventHandler._BasicBeforeAdd(e)
        If e.Cancel Then
            e = Nothing
            Exit Function
        End If
        e = Nothing

        ' Qualified with the module name because the parameter of the same name hides the module
        ' field inside this method.
        ModBase.InitParas = InitParas

        '自定义编辑窗口
        If Not drItemClass("FUseFreeEditForm") Then
            ' Standard editor path, used when the class does not turn on the free-form editor.
            Dim dlgEdit As New BasicItemEditorForm
            With dlgEdit
                .ItemClassID = ItemClassID
                .ParentID = ParentID
                .EditMode = OperateModeEnum.Add
                .RecLocateGrid = RecLocateGrid
                ' For data style 1 with no grid to navigate, the record-navigation buttons are
                ' hidden; unlike edit mode, the locate button stays visible here.
                If drItemClass(4) = 1 And RecLocateGrid Is Nothing Then
                    .cmdMoveTop.Visible = False
                    .cmdMovePrior.Visible = False
                    .cmdMoveNext.Visible = False
                    .cmdEnd.Visible = False
                End If
                .ShowDialog()
            End With
            ' Read after ShowDialog returns and before Dispose, so the value reflects what
            ' happened inside the dialog.
            BasicItemAdd = EditItemID
            dlgEdit.Dispose()
            dlgEdit = Nothing
        Else
            ' The class row is replaced by the free-form template row for this class; only FClass
            ' = 1 templates are considered.
            drItemClass = CnnMain.GetSingleRow("Select FTemplateName,FWidth,FHeight,FFixedWindow from t_m_form Where FTemplateID='" & Replace(ItemClassID, "'", "''") & "' And FClass=1")
            If Not drItemClass Is Nothing Then
                ' The splash is shown and refreshed at once so it paints before template loading
                ' keeps the UI thread busy.
                Dim dlgSplash As New MiriBex.frmSplash
                dlgSplash.Label1.Text = EasyUser.GetLanguageText("Bill.frmBill.String1", "正在加载界面及数据，请稍等...")
                dlgSplash.Show()
                dlgSplash.Refresh()

                Dim dlgEdit As New BasicItemEditorFreeForm
                dlgEdit.DataWindow1.ParentID = ParentID
                dlgEdit.RecLocateGrid = RecLocateGrid
                dlgEdit.Width = drItemClass("FWidth")
                ' The window is 70 pixels taller than the stored template height.
                dlgEdit.Height = drItemClass("FHeight") + 70
                dlgEdit.DataWindow1.LoadTemplate(ItemClassID)
                ' Resizable templates restore the user's last size from a local "width,height"
                ' value, e.g. "800,600" sets Width 800 and Height 600, and the last window state,
                ' defaulting to 0 (normal); fixed templates get a single fixed border and no
                ' maximize box.
                If Not drItemClass("FFixedWindow") Then
                    Dim str As String = EasyUser.ReadLocalValue("BasicFreeForm-Form-" & ItemClassID, "")
                    If str <> "" Then
                        dlgEdit.Width = Val(EasyFC.GetSubString(str, ",", 1))
                        dlgEdit.Height = Val(EasyFC.GetSubString(str, ",", 2))
                    End If
                    dlgEdit.WindowState = CInt(EasyUser.ReadLocalValue("BasicFreeForm-WindowState-" & ItemClassID, 0))
                Else
                    dlgEdit.FormBorderStyle = FormBorderStyle.FixedSingle
                    dlgEdit.MaximizeBox = False
                End If

                ' The splash must close before the modal dialog, since ShowDialog blocks until the
                ' editor is closed.
                dlgSplash.Close()
                dlgSplash.Dispose()
                dlgSplash = Nothing

                dlgEdit.ShowDialog()
                dlgEdit.Dispose()
                dlgEdit = Nothing
                BasicItemAdd = EditItemID
            Else
                ' Without a template row no dialog opens and the result stays 0.
                MsgBox("找不到对应的录入模板数据，请使用模板设计器设置！", MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns True only when EditItemID is above 0 after the dialog closes; a permission failure,
    ''' a missing template or a dialog that leaves EditItemID at 0 yields False.
    ''' </summary>
    Public Function BasicItemEdit(ByVal ItemClassID As String, ByVal ItemID As Integer, Optional ByVal RecLocateGrid As Easy.Win.EasyGrid = Nothing, _
    Optional ByVal SingleRecord As Boolean = False, Optional ByVal CheckPower As Boolean = True) As Boolean
        ' Reset so that only this dialog can make the result True.
        EditItemID = 0

        '检查是否有权限修改基础资料
        If CheckPower Then
            If Not EasyUser.CheckEnabledBasicClass(ItemClassID, Win.EasyUser.Operate1Enum.Edit, False, True, 0) Then Exit Function
        End If

        ' Fields 0 and 1 are data style and the free-form flag, read below by position and by
        ' name.
        Dim drItemClass As DataRow = CnnMain.GetSingleRow("Select FDataStyle,FUseFreeEditForm from t_itemclass Where FItemClassID='" & Replace(ItemClassID, "'", "''") & "'")
        '自定义编辑窗口
        If Not drItemClass("FUseFreeEditForm") Then
            Dim dlgEdit As New BasicItemEditorForm
            With dlgEdit
                .ItemClassID = ItemClassID
                .ItemID = ItemID
                .EditMode = OperateModeEnum.Edit
                .RecLocateGrid = RecLocateGrid
                ' SingleRecord hides navigation and locate regardless of data style or grid, for
                ' callers that edit exactly one item.
                If (drItemClass(0) = 1 And RecLocateGrid Is Nothing) Or SingleRecord Then
                    .cmdMoveTop.Visible = False
                    .cmdMovePrior.Visible = False
                    .cmdMoveNext.Visible = False
                    .cmdEnd.Visible = False
                    .cmdLocate.Visible = False
                End If
                .ShowDialog()
            End With
            If EditItemID > 0 Then BasicItemEdit = True
            dlgEdit.Dispose()
            dlgEdit = Nothing
        Else
            ' After this line drItemClass holds the template row, so the class's data style is no
            ' longer available from it.
            drItemClass = CnnMain.GetSingleRow("Select FTemplateName,FWidth,FHeight,FFixedWindow from t_m_form Where FTemplateID='" & Replace(ItemClassID, "'", "''") & "' And FClass=1")
            If Not drItemClass Is Nothing Then
                Dim dlgSplash As New MiriBex.frmSplash
                dlgSplash.Label1.Text = EasyUser.GetLanguageText("Bill.frmBill.String1", "正在加载界面及数据，请稍等...")
                dlgSplash.Show()
                dlgSplash.Refresh()

                Dim dlgEdit As New BasicItemEditorFreeForm
                dlgEdit.OpenShowItemID = ItemID
                dlgEdit.RecLocateGrid = RecLocateGrid
                ' The data style is queried again because drItemClass was just replaced by the
                ' template row.
                If (CnnMain.GetSingleValue("Select FDataStyle from t_ItemClass Where FItemClassID='" & Replace(ItemClassID, "'", "''") & "'") = 1 And RecLocateGrid Is Nothing) Or _
                SingleRecord Then
                    dlgEdit.cmdMoveTop.Visible = False
                    dlgEdit.cmdMovePrior.Visible = False
                    dlgEdit.cmdMoveNext.Visible = False
                    dlgEdit.cmdMoveEnd.Visible = False
                    dlgEdit.cmdLocate.Visible = False
                End If
                ' Sizing, saved-size restore and border handling follow the same rules as in
                ' BasicItemAdd.
                dlgEdit.Width = drItemClass("FWidth")
                dlgEdit.Height = drItemClass("FHeight") + 70
                dlgEdit.DataWindow1.LoadTemplate(ItemClassID)
                If Not drItemClass("FFixedWindow") Then
                    Dim str As String = EasyUser.ReadLocalValue("BasicFreeForm-Form-" & ItemClassID, "")
                    If str <> "" Then
                        dlgEdit.Width = Val(EasyFC.GetSubString(str, ",", 1))
                        dlgEdit.Height = Val(EasyFC.GetSubString(str, ",", 2))
                    End If
                    dlgEdit.WindowState = CInt(EasyUser.ReadLocalValue("BasicFreeForm-WindowState-" & ItemClassID, 0))
                Else
                    dlgEdit.FormBorderStyle = FormBorderStyle.FixedSingle
                    dlgEdit.MaximizeBox = False
                End If

                dlgSplash.Close()
                dlgSplash.Dispose()
                dlgSplash = Nothing

                ' The free-form editor is told which item to open through OpenShowItemID, not an
                ' ItemID property as on the standard form.
                dlgEdit.ShowDialog()
                dlgEdit.Dispose()
                dlgEdit = Nothing
                If EditItemID > 0 Then BasicItemEdit = True
            Else
                MsgBox("找不到对应的录入模板数据，请使用模板设计器设置！", MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            End If
        End If
    End Function

    ''' <summary>
    ''' An empty or Nothing TemplateID opens the class's own editor in browse mode; any other value
    ''' opens the viewer form with that display template.
    ''' </summary>
    Public Function BasicItemShow(ByVal ItemClassID As String, ByVal ItemID As Integer, Optional ByVal TemplateID As String = Nothing, Optional ByVal AllowShowDetail As Boolean = True, _
    Optional ByVal FormModal As FormShowConstants = FormShowConstants.vbModal, Optional ByVal Owner As Form = Nothing, Optional ByVal FormBound As Object = Nothing, Optional ByVal FormBorderStyle As FormBorderStyle = FormBorderStyle.Sizable) As Form
        '检查是否有权限查看基础资料
        If Not EasyUser.CheckEnabledBasicClass(ItemClassID, Win.EasyUser.Operate1Enum.View, False, True, 0) Then Exit Function

        ' A Nothing TemplateID compares equal to "" in Visual Basic, so the default argument takes
        ' this branch.
        If TemplateID = "" Then
            Dim drItemClass As DataRow = CnnMain.GetSingleRow("Select FDataStyle,FUseFreeEditForm from t_itemclass Where FItemClassID='" & Replace(ItemClassID, "'", "''") & "'")
            '自定义编辑窗口
            If Not drItemClass("FUseFreeEditForm") Then
                ' Browse mode with add, save, navigation and locate hidden, so the editor only
                ' displays the item.
                Dim dlgEdit As New BasicItemEditorForm
                With dlgEdit
                    .ItemClassID = ItemClassID
                    .ItemID = ItemID
                    .EditMode = OperateModeEnum.Brow
                    .cmdAdd.Visible = False
                    .cmdSave.Visible = False
                    .cmdMoveTop.Visible = False
                    .cmdMovePrior.Visible = False
                    .cmdMoveNext.Visible = False
                    .cmdEnd.Visible = False
                    .cmdLocate.Visible = False
                    ' With no owner the form is either modal, and disposed when it closes, or
                    ' modeless with a taskbar button; with an owner it is always shown modeless
                    ' and FormModal is ignored.
                    If Owner Is Nothing Then
                        If FormModal = FormShowConstants.vbModal Then
                            .ShowDialog()
                            .Dispose()
                            ' Clearing the variable makes the method return Nothing after a modal
                            ' display, so callers get a form back only when it is still open.
                            dlgEdit = Nothing
                        Else
                            .ShowInTaskbar = True
                            .Show()
                        End If
                    Else
                        ' FormBound is untyped, so its Top, Left, Width and Height are read
                        ' late-bound; the border style argument is applied only together with
                        ' bounds, and a fixed single border also drops the minimize and maximize
                        ' boxes.
                        If Not FormBound Is Nothing Then
                            .FormBorderStyle = FormBorderStyle
                            If FormBorderStyle = FormBorderStyle.FixedSingle Then
                                .MaximizeBox = False
                                .MinimizeBox = False
                            End If
                            .StartPosition = FormStartPosition.Manual
                            .Top = FormBound.Top
                            .Left = FormBound.Left
                            .Width = FormBound.Width
                            .Height = FormBound.Height
                        End If
                        .Owner = Owner
                        .Show()
                    End If
                End With
                ' A modeless or owned form is returned still open, and the caller is responsible
                ' for it from then on.
                BasicItemShow = dlgEdit
            Else
                ' The free-form path looks up the template by item class ID, as the add and edit
                ' paths do.
                drItemClass = CnnMain.GetSingleRow("Select FTemplateName,FWidth,FHeight,FFixedWindow from t_m_form Where FTemplateID='" & Replace(ItemClassID, "'", "''") & "' And FClass=1")
                If Not drItemClass Is Nothing Then
                    Dim dlgSplash As New MiriBex.frmSplash
                    dlgSplash.Label1.Text = EasyUser.GetLanguageText("Bill.frmBill.String1", "正在加载界面及数据，请稍等...")
                    dlgSplash.Show()
                    dlgSplash.Refresh()

                    Dim dlgEdit As New BasicItemEditorFreeForm
                    With dlgEdit
                        .OpenShowItemID = ItemID
                        .Width = drItemClass("FWidth")
                        .Height = drItemClass("FHeight") + 70
                        .DataWindow1.LoadTemplate(ItemClassID)
                        .cmdAdd.Visible = False
                        .cmdSave.Visible = False
                        .cmdMoveTop.Visible = False
                        .cmdMovePrior.Visible = False
                        .cmdMoveNext.Visible = False
                        .cmdMoveEnd.Visible = False
                        .cmdLocate.Visible = False
                        ' ShowOnly marks the free form as a viewer, alongside the hidden add, save
                        ' and navigation buttons.
                        .ShowOnly = True

                        ' The saved size and window state are applied before the bounds-based
                        ' placement below, so FormBound overrides them for owned forms.
                        If Not drItemClass("FFixedWindow") Then
                            Dim str As String = EasyUser.ReadLocalValue("BasicFreeForm-Form-" & ItemClassID, "")
                            If str <> "" Then
                                dlgEdit.Width = Val(EasyFC.GetSubString(str, ",", 1))
                                dlgEdit.Height = Val(EasyFC.GetSubString(str, ",", 2))
                            End If
                            dlgEdit.WindowState = CInt(EasyUser.ReadLocalValue("BasicFreeForm-WindowState-" & ItemClassID, 0))
                        Else
                            dlgEdit.FormBorderStyle = FormBorderStyle.FixedSingle
                            dlgEdit.MaximizeBox = False
                        End If

                        dlgSplash.Close()
                        dlgSplash.Dispose()
                        dlgSplash = Nothing

                        ' The same modal, modeless and owned display rules apply as for the
                        ' standard editor above.
                        If Owner Is Nothing Then
                            If FormModal = FormShowConstants.vbModal Then
                                .ShowDialog()
                                .Dispose()
                                dlgEdit = Nothing
                            Else
                                .ShowInTaskbar = True
                                .Show()
                            End If
                        Else
                            If Not FormBound Is Nothing Then
                                .FormBorderStyle = FormBorderStyle
                                If FormBorderStyle = FormBorderStyle.FixedSingle Then
                                    .MaximizeBox = False
                                    .MinimizeBox = False
                                End If
                                .StartPosition = FormStartPosition.Manual
                                .Top = FormBound.Top
                                .Left = FormBound.Left
                                .Width = FormBound.Width
                                .Height = FormBound.Height
                            End If
                            .Owner = Owner
                            .Show()
                        End If

                        BasicItemShow = dlgEdit
                    End With
                Else
                    MsgBox("找不到对应的录入模板数据，请使用模板设计器设置！", MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                End If
            End If
        Else
            ' The explicit template is looked up by the given TemplateID, not by the item class.
            Dim drForm As DataRow = CnnMain.GetSingleRow("Select FTemplateName,FWidth,FHeight,FFixedWindow from t_m_form Where FTemplateID='" & Replace(TemplateID, "'", "''") & "' And FClass=1")
            If Not drForm Is Nothing Then
                ' The viewer form takes its caption from the template name and loads the template
                ' under the given item class.
                Dim dlgEdit As New frmBasicItemShow
                With dlgEdit
                    .Width = drForm("FWidth")
                    .Height = drForm("FHeight") + 70
                    .Text = drForm("FTemplateName")
                    .DataWindow1.m_ItemClassID = ItemClassID
                    .DataWindow1.LoadTemplate(TemplateID)
                    .ShowItemID = ItemID
                    ' AllowShowDetail is honoured only in this explicit-template branch; the
                    ' class-editor branches never read it.
                    .cmdDetail.Visible = AllowShowDetail
                    ' Only the fixed-window flag is applied here; unlike the other free forms, no
                    ' saved size or window state is restored.
                    If drForm("FFixedWindow") Then
                        .FormBorderStyle = FormBorderStyle.FixedSingle
                        .MaximizeBox = False
                    End If
                    If Owner Is Nothing Then
                        If FormModal = FormShowConstants.vbModal Then
                            .ShowDialog()
                            .Dispose()
                            dlgEdit = Nothing
                        Else
                            ' A modeless viewer without an owner keeps the form's default taskbar
                            ' setting, while an owned viewer is taken off the taskbar below.
                            .Show()
                        End If
                    Else
                        If Not FormBound Is Nothing Then
                            .FormBorderStyle = FormBorderStyle
                            If FormBorderStyle = FormBorderStyle.FixedSingle Then
                                .MaximizeBox = False
                                .MinimizeBox = False
                            End If
                            .StartPosition = FormStartPosition.Manual
                            .Top = FormBound.Top
                            .Left = FormBound.Left
                            .Width = FormBound.Width
                            .Height = FormBound.Height
                        End If
                        .ShowInTaskbar = False
                        .Owner = Owner
                        .Show()
                    End If

                    ' As above, the return value is Nothing after a modal display and the open
                    ' form otherwise.
                    BasicItemShow = dlgEdit
                End With
            Else
                ' With no matching display template no form is created and the method returns
                ' Nothing.
                MsgBox("找不到指定的显示模板数据，请使用模板设计器设置！", MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
            End If
        End If
    End Function
End Module
