' Builds a DataWindow's container controls from template rows and nests them by recursion.
' LoadContainer reads the rows whose FParent equals the given container name. For each row it
' creates a tab control, group box, panel or split container and sets its layout and visibility.
' It adds the control to the parent's Controls and to dw's ControlsX and ControlsContainer
' collections. It then calls itself with the new control's (or page's) name, which loads that
' control's children. Several columns mean different things per class, above all FTabPages, and
' FForeColor for split containers.
Imports Easy.Win.Input

Partial Module ModDW

    '加载容器
    Private Sub LoadContainer(ByVal TemplateID As String, ByVal dw As DataWindow, ByVal ParentObj As Object, _
        ByVal ContainerName As String)
        Dim fc As New System.Drawing.FontConverter         '字体转换器
        ' Single quotes in the template ID and parent name are doubled so they stay inside the SQL
        ' string literals; each recursive call runs its own query for one parent name.
        Dim tb As DataTable = CnnMain.GetDataTable("Select * from t_m_ctl_TabControl Where FTemplateID='" & Replace(TemplateID, "'", "''") & "' And FParent='" & Replace(ContainerName, "'", "''") & "'")
        For Each dr As DataRow In tb.Rows
            ' FCtlClass picks the control type; a row with any value other than 0 to 3 is skipped
            ' and no control is created for it.
            Select Case dr("FCtlClass")
                Case 0  'C1DockingTab
                    Dim TabControl As TabControl = New TabControl
                    ParentObj.Controls.Add(TabControl)
                    dw.ControlsX.Add(TabControl)
                    With TabControl
                        .Name = dr("FName")
                        .Top = dr("FTop")
                        .Left = dr("FLeft")
                        .Width = dr("FWidth")
                        .Height = dr("FHeight")
                        ' FAnchor below 16 is an anchor value, applied only when the DataWindow's
                        ' scale style is Scale; 16 or above is a Dock value plus 16, so 21 gives
                        ' Dock 5.
                        If dr("FAnchor") < 16 Then
                            If dw.ScaleControlStyle = enumScaleControlStyle.Scale Then
                                .Anchor = dr("FAnchor")
                            End If
                        Else
                            .Dock = dr("FAnchor") - 16
                        End If
                        Dim C, P As Integer, f As String
                        ' FTabPages holds tab-separated "name;text" entries, e.g.
                        ' "P1;Main<TAB>P2;Detail" yields pages P1 and P2 captioned Main and
                        ' Detail.
                        For C = 1 To EasyFC.GetSubStringN(dr("FTabPages"), vbTab)
                            Dim TabPage As C1.Win.C1Command.C1DockingTabPage = New C1.Win.C1Command.C1DockingTabPage
                            f = EasyFC.GetSubString(dr("FTabPages"), vbTab, C)
                            P = InStr(f, ";")
                            TabPage.Name = Left(f, P - 1)
                            TabPage.Text = Mid(f, P + 1)
                            TabControl.TabPages.Add(TabPage)
                            ' Child controls target a tab page through their FParent, which must
                            ' equal the page name given in FTabPages.
                            LoadContainer(TemplateID, dw, TabPage, TabPage.Name)
                        Next
                        .ForeColor = Color.FromArgb(dr("FForeColor"))
                        .Font = fc.ConvertFromString(dr("FFont"))
                        .DB_Visible = dr("FVisible")
                        ' DB_Visible keeps the raw FVisible value and DB_VisibleExpress its
                        ' expression, while Visible is true only for values above zero.
                        .Visible = IIf(dr("FVisible") > 0, True, False)
                        .DB_VisibleExpress = dr("FVisibleExpress")
                        .TabIndex = dr("FTabIndex")
                    End With
                    ' The skin is applied only when the current user has one.
                    If ModFunctionLibs.EasyUser.Skin IsNot Nothing Then
                        ModFunctionLibs.EasyUser.Skin.TabControlStyle.SetSkin(TabControl)
                    End If
                    dw.ControlsContainer.Add(TabControl.Name, TabControl)   'ControlsContainer仅包含容器控件，主要用于定制布局及皮肤
                Case 1  'GroupBox
                    Dim GroupBox As New GroupBox
                    With GroupBox
                        ' For a group box, FTabPages is the caption, optionally followed by a tab
                        ' and a number read with Val as the back color.
                        Dim VP As Integer = InStr(dr("FTabPages"), vbTab)
                        If VP > 0 Then
                            .Text = Left(dr("FTabPages"), VP - 1)
                            .BackColor = Color.FromArgb(Val(Mid(dr("FTabPages"), VP + 1)))
                        Else
                            .Text = dr("FTabPages")
                        End If
                        .Name = dr("FName")
                        .Top = dr("FTop")
                        .Left = dr("FLeft")
                        .Width = dr("FWidth")
                        .Height = dr("FHeight")
                        If dr("FAnchor") < 16 Then
                            If dw.ScaleControlStyle = enumScaleControlStyle.Scale Then
                                .Anchor = dr("FAnchor")
                            End If
                        Else
                            .Dock = dr("FAnchor") - 16
                        End If
                        .ScaleControlStyle = dr("FScaleControlStyle")
                        .ForeColor = Color.FromArgb(dr("FForeColor"))
                        ' FBackColor of -1 leaves the back color alone; otherwise it replaces any
                        ' color taken from FTabPages above, since it is set later.
                        If dr("FBackColor") <> -1 Then .BackColor = Color.FromArgb(dr("FBackColor"))
                        .Font = fc.ConvertFromString(dr("FFont"))
                        .DB_Visible = dr("FVisible")
                        .DB_VisibleExpress = dr("FVisibleExpress")
                        .Visible = (.DB_Visible > 0)
                        .TabIndex = dr("FTabIndex")
                    End With
                    ' The group box joins its parent and the collections before the recursive
                    ' call, so its children load into a control that is already placed.
                    ParentObj.Controls.Add(GroupBox)
                    dw.ControlsX.Add(GroupBox)
                    dw.ControlsContainer.Add(GroupBox.Name, GroupBox)   'ControlsContainer仅包含容器控件，主要用于定制布局及皮肤
                    LoadContainer(TemplateID, dw, GroupBox, GroupBox.Name)
                Case 2  'Panel
                    Dim Panel As New Panel
                    With Panel
                        .Name = dr("FName")
                        .Top = dr("FTop")
                        .Left = dr("FLeft")
                        .Width = dr("FWidth")
                        .Height = dr("FHeight")
                        ' The initial size is taken from the template width and height just set.
                        .InitWidth = .Width
                        .InitHeight = .Height
                        .ScaleControlStyle = dr("FScaleControlStyle")
                        If dr("FAnchor") < 16 Then
                            If dw.ScaleControlStyle = enumScaleControlStyle.Scale Then
                                .Anchor = dr("FAnchor")
                            End If
                        Else
                            .Dock = dr("FAnchor") - 16
                        End If
                        .ForeColor = Color.FromArgb(dr("FForeColor"))
                        If dr("FBackColor") <> -1 Then .BackColor = Color.FromArgb(dr("FBackColor"))
                        .Font = fc.ConvertFromString(dr("FFont"))
                        ' For a panel, FTabPages holds the border style number instead of page
                        ' names.
                        .BorderStyle = dr("FTabPages")
                        .DB_Visible = dr("FVisible")
                        .DB_VisibleExpress = dr("FVisibleExpress")
                        .Visible = (.DB_Visible > 0)
                        .TabIndex = dr("FTabIndex")
                    End With
                    ParentObj.Controls.Add(Panel)
                    dw.ControlsX.Add(Panel)
                    dw.ControlsContainer.Add(Panel.Name, Panel)   'ControlsContainer仅包含容器控件，主要用于定制布局及皮肤
                    LoadContainer(TemplateID, dw, Panel, Panel.Name)
                Case 3  'SplitContainer
                    Dim SplitContainer As New SplitContainer
                    With SplitContainer
                        .Name = dr("FName")
                        ' The two halves are named after the container with ".1" and ".2", so
                        ' template rows reach them through FParent, e.g. "spl.1".
                        .Panel1.Name = .Name & ".1"
                        .Panel2.Name = .Name & ".2"
                        .Top = dr("FTop")
                        .Left = dr("FLeft")
                        .Width = dr("FWidth")
                        .Height = dr("FHeight")
                        ' For a split container, the FForeColor column holds the splitter
                        ' distance; it is set after Width and Height.
                        .SplitterDistance = dr("FForeColor")
                        If dr("FAnchor") < 16 Then
                            If dw.ScaleControlStyle = enumScaleControlStyle.Scale Then
                                .Anchor = dr("FAnchor")
                            End If
                        Else
                            .Dock = dr("FAnchor") - 16
                        End If
                        ' FTabPages is a comma list "border,orientation,fixed panel"; Val of the
                        ' whole string reads only the leading number, so "1,0,2" gives BorderStyle
                        ' 1, Orientation 0 and FixedPanel 2.
                        .BorderStyle = Val(dr("FTabPages"))
                        .Orientation = Val(EasyFC.GetSubString(dr("FTabPages"), ",", 2))
                        .FixedPanel = Val(EasyFC.GetSubString(dr("FTabPages"), ",", 3))
                        .DB_Visible = dr("FVisible")
                        .Visible = IIf(dr("FVisible") > 0, True, False)
                        '动态表达式
                        .DB_VisibleExpress = dr("FVisibleExpress")
                        .TabIndex = dr("FTabIndex")
                    End With
                    ParentObj.Controls.Add(SplitContainer)
                    dw.ControlsX.Add(SplitContainer)             'ControlsX包含绑定控件与布局用于控件
                    dw.ControlsContainer.Add(SplitContainer.Name, SplitContainer)   'ControlsContainer仅包含容器控件，主要用于定制布局及皮肤
                    '但加载时各个容器中的子控件则加入父容器
                    LoadContainer(TemplateID, dw, SplitContainer.Panel1, SplitContainer.Panel1.Name)
                    LoadContainer(TemplateID, dw, SplitContainer.Panel2, SplitContainer.Panel2.Name)
            End Select
        Next
        ' The table is released only after every row and its recursive children are loaded.
        tb.Dispose()
        tb = Nothing
        fc = Nothing
    End Sub

End Module
