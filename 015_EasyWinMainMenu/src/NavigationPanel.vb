' Builds a navigation page inside this user control from layout rows in t_menu_nvg_layer_ctl, with
' a list beside it of related commands from t_menu_nvg_layer_correlative. ShowLayer is the entry
' point. It first offers the layer to the _OnLoadNavigation event, which may hand back a ready
' form to embed. Otherwise it reads the layer from the shared Cnn, or from a local SQLite copy
' that UpdateNavigationMenu fills once per layer. LoadContainer then builds nested containers, and
' each leaf control is placed in the container GetContainer finds by name. Clicking a related item
' runs Action and then Open, and selecting a node in the linked MainMenu tree picks the layer to
' show.
Imports Easy.Win.EasyUser

<System.Drawing.ToolboxBitmap(GetType(Global.Easy.Win.MainMenu.MainMenu), "Easy.Win.MainMenu.EasyMenuNvg.bmp")> Public Class NavigationPanel
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' ID of the last layer ShowLayer finished building. It is not changed when a handler supplies
    ''' its own form or when loading fails. AfterSelect compares against it to skip needless
    ''' reloads, Load reuses it if the row still exists, and LanguageChanged redraws it.
    ''' </summary>
    Dim m_ActiveLayerID As String
    ''' <summary>
    ''' Taken from the layer row's FShowCorrelative on each ShowLayer. It controls whether the
    ''' related-command list and its splitter are visible and whether the list is filled at all.
    ''' </summary>
    Dim m_ShowCorrelativeList As Boolean

    ''' <summary>
    ''' Setting this only records the ID and draws nothing. Load shows it later when no personal
    ''' work layer is stored and the layer still exists in t_menu_nvg_layer.
    ''' </summary>
    Property ActiveLayerID() As String
        Get
            Return m_ActiveLayerID
        End Get
        Set(ByVal Value As String)
            m_ActiveLayerID = Value
        End Set
    End Property

    ''' <summary>
    ''' Resolves the display name for a command that callers split from a "Type:ID" string. Built-in
    ''' commands (empty type) take their text from the language table, using the literal as
    ''' fallback. Database-backed types read the object's name column. Outside the default language
    ''' they left-join t_LanguageData on FKey "table.ID" with FClass=1 and the user's language, and
    ''' IsNull falls back to the base name when no translation exists. An unknown type or built-in
    ''' ID leaves the result Nothing.
    ''' </summary>
    Private Function GetCommandText(ByVal CommandType As String, ByVal CommandID As String) As String
        Select Case CommandType
            ' The built-in commands arrive with an empty type because their command strings look
            ' like ":UserMgr", which leaves nothing before the colon.
            Case ""
                Select Case CommandID
                    Case "UserMgr"
                        GetCommandText = EasyUser.GetLanguageText("MainWin.EasyMenu.BasicSet.UserMgr", "操作用户及权限设置")
                    Case "UserEntrustMgr"
                        GetCommandText = EasyUser.GetLanguageText("MainWin.EasyMenu.BasicSet.UserEntrustMgr", "用户委托管理")
                    Case "AccountMgr"
                        GetCommandText = EasyUser.GetLanguageText("MainWin.EasyMenu.BasicSet.AccountMgr", "帐套管理")
                    Case "CodeFormatSet"
                        GetCommandText = EasyUser.GetLanguageText("MainWin.EasyMenu.BasicSet.CodeFormatSet", "编码格式管理")
                    Case "BasicSet"
                        GetCommandText = EasyUser.GetLanguageText("MainWin.EasyMenu.BasicSet.BasicMgr", "基础资料管理中心")
                End Select
            Case "Basic"
                If EasyUser.IsDefaultLanguage Then
                    ' For "Basic" the ID is the item class's table name (FSQLTableName). Only rows
                    ' with FVisible=1 yield a name.
                    GetCommandText = Cnn.GetSingleValue("Select FName from t_ItemClass Where FSQLTableName='" & SQLEncode(CommandID) & "' And FVisible=1")
                Else
                    ' For example, CommandID "t_Item" looks up FKey 't_ItemClass.t_Item' for the
                    ' current language. When no translation row matches, the left join leaves
                    ' l.FText null and a.FName is returned.
                    GetCommandText = Cnn.GetSingleValue("Select IsNull(l.FText,a.FName) from t_ItemClass a left outer join t_LanguageData l on l.FKey='t_ItemClass." & SQLEncode(CommandID) & "' And l.FClass=1 And l.FLanguageName='" & SQLEncode(EasyUser.Language) & "' Where a.FSQLTableName='" & SQLEncode(CommandID) & "' And a.FVisible=1")
                End If
            Case "Ass"
                If EasyUser.IsDefaultLanguage Then
                    GetCommandText = Cnn.GetSingleValue("Select FName from t_SubMesType Where FTypeID='" & SQLEncode(CommandID) & "' And FVisible=1")
                Else
                    GetCommandText = Cnn.GetSingleValue("Select IsNull(l.FText,a.FName) from t_SubMesType a left outer join t_LanguageData l on l.FKey='t_SubMesType." & SQLEncode(CommandID) & "' And l.FClass=1 And l.FLanguageName='" & SQLEncode(EasyUser.Language) & "' Where a.FTypeID='" & SQLEncode(CommandID) & "' And a.FVisible=1")
                End If
            ' "Template" and "Template-List" read the same t_m_form row with FClass=0. They differ
            ' only in how Open shows the template.
            Case "Template"
                If EasyUser.IsDefaultLanguage Then
                    GetCommandText = Cnn.GetSingleValue("Select FTemplateName from t_m_form Where FTemplateID='" & SQLEncode(CommandID) & "' And FClass=0 And FVisible=1")
                Else
                    GetCommandText = Cnn.GetSingleValue("Select IsNull(l.FText,a.FTemplateName) from t_m_form a left outer join t_LanguageData l on l.FKey='t_m_form." & SQLEncode(CommandID) & "' And l.FClass=1 And l.FLanguageName='" & SQLEncode(EasyUser.Language) & "' Where a.FTemplateID='" & SQLEncode(CommandID) & "' And a.FClass=0 And a.FVisible=1")
                End If
            Case "Template-List"
                If EasyUser.IsDefaultLanguage Then
                    GetCommandText = Cnn.GetSingleValue("Select FTemplateName from t_m_form Where FTemplateID='" & SQLEncode(CommandID) & "' And FClass=0 And FVisible=1")
                Else
                    GetCommandText = Cnn.GetSingleValue("Select IsNull(l.FText,a.FTemplateName) from t_m_form a left outer join t_LanguageData l on l.FKey='t_m_form." & SQLEncode(CommandID) & "' And l.FClass=1 And l.FLanguageName='" & SQLEncode(EasyUser.Language) & "' Where a.FTemplateID='" & SQLEncode(CommandID) & "' And a.FClass=0 And a.FVisible=1")
                End If
            ' Ordinary and user-defined reports share t_r_main for their names.
            Case "Report", "UDFReport"
                If EasyUser.IsDefaultLanguage Then
                    GetCommandText = Cnn.GetSingleValue("Select FReportName from t_r_main Where FReportID='" & SQLEncode(CommandID) & "' And FVisible=1")
                Else
                    GetCommandText = Cnn.GetSingleValue("Select IsNull(l.FText,a.FReportName) from t_r_main a left outer join t_LanguageData l on l.FKey='t_r_main." & SQLEncode(CommandID) & "' And l.FClass=1 And l.FLanguageName='" & SQLEncode(EasyUser.Language) & "' Where a.FReportID='" & SQLEncode(CommandID) & "' And a.FVisible=1")
                End If
            ' User-defined bills live in t_m_form as well, but are told apart by FClass=-1.
            Case "UDFBill"
                If EasyUser.IsDefaultLanguage Then
                    GetCommandText = Cnn.GetSingleValue("Select FTemplateName from t_m_form Where FTemplateID='" & SQLEncode(CommandID) & "' And FClass=-1 And FVisible=1")
                Else
                    GetCommandText = Cnn.GetSingleValue("Select IsNull(l.FText,a.FTemplateName) from t_m_form a left outer join t_LanguageData l on l.FKey='t_m_form." & SQLEncode(CommandID) & "' And l.FClass=1 And l.FLanguageName='" & SQLEncode(EasyUser.Language) & "' Where a.FTemplateID='" & SQLEncode(CommandID) & "' And a.FClass=-1 And a.FVisible=1")
                End If
            Case "UDF"
                If EasyUser.IsDefaultLanguage Then
                    GetCommandText = Cnn.GetSingleValue("Select FCommandText from t_menu_tvw_udf_command Where FCommandName='" & SQLEncode(CommandID) & "'")
                Else
                    GetCommandText = Cnn.GetSingleValue("Select IsNull(l.FText,a.FCommandText) from t_menu_tvw_udf_command a left outer join t_LanguageData l on l.FKey='t_menu_tvw_udf_command." & SQLEncode(CommandID) & "' And l.FClass=1 And l.FLanguageName='" & SQLEncode(EasyUser.Language) & "' Where a.FCommandName='" & SQLEncode(CommandID) & "'")
                End If
            ' FilterExpand and Layer names are read as stored, with no translation lookup, so they
            ' show the same text in every language.
            Case "FilterExpand"
                GetCommandText = Cnn.GetSingleValue("Select FProjName from t_filterexpand Where FProjID='" & SQLEncode(CommandID) & "'")
            Case "Layer"
                GetCommandText = Cnn.GetSingleValue("Select FLayerName from t_menu_nvg_layer Where FLayerID='" & SQLEncode(CommandID) & "'")
        End Select
    End Function

    ''' <summary>
    ''' Copies one layer from the shared database into the local SQLite configuration database so
    ''' that later ShowLayer calls can read it locally. Control texts and related-command texts are
    ''' resolved here in the current language and stored, so the local copy keeps that language
    ''' until LanguageChanged empties the tables. Only FLayerID goes into the local layer row,
    ''' because ShowLayer reads FShowCorrelative from the shared Cnn.
    ''' </summary>
    Private Sub UpdateNavigationMenu(ByVal LayerID As String)
        ' This local Cnn hides the shared connection of the same name inside this method, which is
        ' why the reads below name Easy.Win.MainMenu.Cnn explicitly. GetCommandText still uses the
        ' shared one.
        Dim Cnn As New Easy.Win.EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
        Dim SQL As String
        If EasyUser.GetLocalConfigConnection(Cnn) Then
            ' One transaction, so a failed copy leaves no layer row and is copied again next time.
            Cnn.BeginTrans()
            Try
            ' The inserted layer row is the marker that ShowLayer's count query checks before
            ' deciding whether to copy the layer.
            SQL = "Insert Into t_menu_nvg_layer(FLayerID)" & _
                  "Values('" & SQLEncode(LayerID) & "')"
            Cnn.Execute(SQL)

            Dim dr As DataRow, dt As DataTable
            Dim Text As String, CommandText As String
            dt = Easy.Win.MainMenu.Cnn.GetDataTable("Select * from t_menu_nvg_layer_ctl Where FLayerID='" & SQLEncode(LayerID) & "'")
            For Each dr In dt.Rows
                Text = IsNull(dr("FText"), "", "", False)
                If Text = "" Then
                    If IsNull(dr("FActiveCommandID"), "", "", False) <> "" Then
                        ' Splits at the first colon: "Basic:t_Item" gives type "Basic" and ID
                        ' "t_Item", and ":UserMgr" gives type "" and ID "UserMgr". Only controls
                        ' with no fixed text but with a command get a resolved name.
                        Text = GetCommandText(Microsoft.VisualBasic.Left(dr("FActiveCommandID"), InStr(dr("FActiveCommandID"), ":") - 1), Microsoft.VisualBasic.Mid(dr("FActiveCommandID"), InStr(dr("FActiveCommandID"), ":") + 1))
                    End If
                End If
                ' Numeric columns are concatenated unquoted, while text columns go through
                ' SQLEncode inside quotes. The image columns are bound by the @Image and @ActImage
                ' parameters.
                SQL = "Insert Into t_menu_nvg_layer_ctl(FLayerID,FCtlClass,FTop,FLeft,FWidth,FHeight,FText,FImage,FActiveImage,FActiveCommandID,FFont,FForeColor,FTextAlign,FBorderStyle,FSizeMode,FLineStyle,FDashStyle,FBorderColor,FBorderWidth,FName,FAnchor,FImageUrl,FNavigateUrl,FTag,FParent)" & _
                      "Values('" & SQLEncode(dr("FLayerID")) & "','" & SQLEncode(dr("FCtlClass")) & "'," & dr("FTop") & "," & dr("FLeft") & "," & dr("FWidth") & "," & dr("FHeight") & ",'" & SQLEncode(Text) & "'," & _
                                "@Image,@ActImage,'" & SQLEncode(IsNull(dr("FActiveCommandID"), "", "", False)) & "','" & SQLEncode(IsNull(dr("FFont"), "", "", False)) & "'," & IsNull(dr("FForeColor"), "Null", "", False) & "," & IsNull(dr("FTextAlign"), "Null", "", False) & "," & IsNull(dr("FBorderStyle"), "Null", "", False) & "," & IsNull(dr("FSizeMode"), "0", "", False) & "," & IsNull(dr("FLineStyle"), "Null", "", False) & "," & IsNull(dr("FDashStyle"), "Null", "", False) & "," & IsNull(dr("FBorderColor"), "Null", "", False) & "," & IsNull(dr("FBorderWidth"), "Null", "", False) & ",'" & SQLEncode(IsNull(dr("FName"), "", "", False)) & "'," & dr("FAnchor") & ",'" & SQLEncode(IsNull(dr("FImageUrl"), "", "", False)) & "','" & SQLEncode(IsNull(dr("FNavigateUrl"), "", "", False)) & "','" & SQLEncode(IsNull(dr("FTag"), "", "", False)) & "','" & SQLEncode(IsNull(dr("FParent"), "", "", False)) & "')"
                Dim Parameter As Object
                ' Image bytes are passed as parameters rather than as text in the SQL, with values
                ' taken straight from the source row.
                Parameter = Cnn.NewParameter("@Image", SqlDbType.Image)
                Parameter.Value = dr("FImage")
                Cnn.Command.Parameters.Add(Parameter)
                Parameter = Cnn.NewParameter("@ActImage", SqlDbType.Image)
                Parameter.Value = dr("FActiveImage")
                Cnn.Command.Parameters.Add(Parameter)
                Cnn.Execute(SQL)
                ' The parameters are added to the connection's single Command object, so they must
                ' be cleared after each row. Without this, the next row would add a second @Image
                ' and @ActImage.
                Cnn.Command.Parameters.Clear()
            Next
            dt.Dispose()
            dt = Nothing


            ' Related commands are copied in FIndex order with their display text already
            ' resolved. A local ShowLayer then reads FCommandText instead of querying names.
            dt = Easy.Win.MainMenu.Cnn.GetDataTable("Select * from t_menu_nvg_layer_correlative Where FLayerID='" & SQLEncode(LayerID) & "' Order by FIndex")
            For Each dr In dt.Rows
                CommandText = GetCommandText(Microsoft.VisualBasic.Left(dr("FActiveCommandID"), InStr(dr("FActiveCommandID"), ":") - 1), Microsoft.VisualBasic.Mid(dr("FActiveCommandID"), InStr(dr("FActiveCommandID"), ":") + 1))
                SQL = "Insert Into t_menu_nvg_layer_correlative(FLayerID,FIndex,FActiveCommandID,FCommandText)" & _
                      "Values('" & SQLEncode(LayerID) & "'," & dr("FIndex") & ",'" & SQLEncode(dr("FActiveCommandID")) & "','" & SQLEncode(CommandText) & "')"
                Cnn.Execute(SQL)
            Next
            dt.Dispose()
            dt = Nothing
            Cnn.CommitTrans()
            Catch ex As Exception
                Cnn.RollbackTrans()
                ' The rethrown exception reaches ShowLayer's handler, which shows it in a message
                ' box.
                Throw
            End Try
        End If
        Cnn.Dispose()
        Cnn = Nothing
    End Sub

    ''' <summary>
    ''' Used for labels and images whose row has a non-empty FNavigateUrl. The late-bound sender
    ''' exposes DB_NavigateUrl, and Process.Start hands that string to the shell.
    ''' </summary>
    Private Sub NavigateUrl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Process.Start(sender.DB_NavigateUrl)
    End Sub

    ''' <summary>
    ''' Builds container controls recursively: rows with FSizeMode=-1 whose FParent equals
    ''' ContainerName. The top-level call passes "" for the page itself. Nested rows refer to a tab
    ''' page by its name and to a split panel as "Name.1" or "Name.2", so these names must match the
    ''' FParent values. Container rows of any other FCtlClass are ignored.
    ''' </summary>
    Private Sub LoadContainer(ByVal Cnn As EasyDBConnection, ByVal LayerID As String, ByVal ParentObj As Object, ByVal ContainerName As String)
        Dim dr As DataRow, dt As DataTable
        Dim FontConverter As New System.Drawing.FontConverter
        dt = Cnn.GetDataTable("Select * from t_menu_nvg_layer_ctl Where FLayerID='" & SQLEncode(LayerID) & "' And FSizeMode=-1 And FParent='" & SQLEncode(ContainerName) & "'")
        For Each dr In dt.Rows
            Select Case dr("FCtlClass")
                Case "TabControl"
                    Dim TabControl As New C1.Win.C1Command.C1DockingTab
                    ParentObj.Controls.Add(TabControl)
                    With TabControl
                        .Name = dr("FName")
                        ' Stored positions and sizes are all scaled by rt the same way as the leaf
                        ' controls, and the parent's AutoScrollPosition is subtracted from the
                        ' position.
                        .Top = dr("FTop") * rt - ParentObj.AutoScrollPosition.Y
                        .Left = dr("FLeft") * rt - ParentObj.AutoScrollPosition.X
                        .Width = dr("FWidth") * rt
                        .Height = dr("FHeight") * rt
                        ' FAnchor packs two settings. Values 0–15 are AnchorStyles bits (Top=1,
                        ' Bottom=2, Left=4, Right=8). Values 16 and up are a DockStyle plus 16, so
                        ' 21 gives Dock = 5 (Fill) and 17 gives Dock = Top.
                        If dr("FAnchor") < 16 Then
                            .Anchor = dr("FAnchor")
                        Else
                            .Dock = dr("FAnchor") - 16
                        End If
                        Dim ContainerCount As Integer, PageString As String, IndexOfSplit As Integer
                        ' A tab control's FText lists its pages separated by tab characters, each
                        ' written as "Name;Caption". For example, "p1;General<Tab>p2;Details"
                        ' gives two pages named p1 and p2.
                        For ContainerCount = 1 To GetSubStringN(dr("FText"), vbTab)
                            Dim ChildPage As New C1.Win.C1Command.C1DockingTabPage
                            PageString = GetSubString(dr("FText"), vbTab, ContainerCount)
                            IndexOfSplit = InStr(PageString, ";")
                            ChildPage.Name = Microsoft.VisualBasic.Left(PageString, IndexOfSplit - 1)
                            ChildPage.Text = Microsoft.VisualBasic.Mid(PageString, IndexOfSplit + 1)
                            TabControl.TabPages.Add(ChildPage)
                            ' Each page is filled before the next one is created, with the
                            ' containers whose FParent is that page's name.
                            LoadContainer(Cnn, LayerID, ChildPage, ChildPage.Name)
                        Next
                        ' FForeColor holds an ARGB integer, and FFont holds a string in the format
                        ' FontConverter reads.
                        .ForeColor = System.Drawing.Color.FromArgb(dr("FForeColor"))
                        .Font = FontConverter.ConvertFromString(dr("FFont"))
                    End With
                    If EasyUser.Skin IsNot Nothing Then EasyUser.Skin.TabControlStyle.SetSkin(TabControl)
                Case "SplitContainer"
                    Dim SplitContainer As New Easy.Win.Input.SplitContainer
                    With SplitContainer
                        .Name = dr("FName")
                        ' These panel names are the FParent values that child rows and
                        ' GetContainer use to find each half of the split.
                        .Panel1.Name = .Name & ".1"
                        .Panel2.Name = .Name & ".2"
                        .Top = dr("FTop") * rt - ParentObj.AutoScrollPosition.Y
                        .Left = dr("FLeft") * rt - ParentObj.AutoScrollPosition.X
                        .Width = dr("FWidth") * rt
                        .Height = dr("FHeight") * rt
                        ' Split containers reuse general-purpose columns: FLineStyle is the
                        ' splitter distance, FBorderStyle the border, FTextAlign the orientation
                        ' and FDashStyle the fixed panel. An active skin overrides the stored
                        ' border.
                        .SplitterDistance = dr("FLineStyle")
                        If dr("FAnchor") < 16 Then
                            .Anchor = dr("FAnchor")
                        Else
                            .Dock = dr("FAnchor") - 16
                        End If
                        .BorderStyle = dr("FBorderStyle")
                        .Orientation = dr("FTextAlign")
                        .FixedPanel = dr("FDashStyle")
                        If EasyUser.Skin IsNot Nothing Then .BorderStyle = EasyUser.Skin.ControlBorderStyle
                    End With
                    ParentObj.Controls.Add(SplitContainer)
                    ' Both panels are filled after the split container joins its parent, and
                    ' Panel1's containers are built before Panel2's.
                    LoadContainer(Cnn, LayerID, SplitContainer.Panel1, SplitContainer.Panel1.Name)
                    LoadContainer(Cnn, LayerID, SplitContainer.Panel2, SplitContainer.Panel2.Name)
            End Select
        Next
        dt.Dispose()
        dt = Nothing
        FontConverter = Nothing
    End Sub

    ''' <summary>
    ''' Depth-first search under Container for the control named Name, looking through docking tabs,
    ''' Easy group boxes and panels, and both halves of split containers. A docking tab whose own
    ''' name matches (compared without case) returns its first page. If it has no pages, the result
    ''' is the Page member of the owning form. Tab page and panel names are compared exactly. The
    ''' result is Nothing when nothing matches.
    ''' </summary>
    Private Function GetContainer(ByVal Container As Object, ByVal Name As String) As Object
        Dim ControlObj As Object, TabPageObj As Object, i As Integer
        For Each ControlObj In Container.Controls
            If TypeOf ControlObj Is C1.Win.C1Command.C1DockingTab Then
                If LCase(ControlObj.Name) = LCase(Name) Then
                    If ControlObj.TabPages.Count > 0 Then
                        Return ControlObj.TabPages(0)
                    Else
                        Return Container.FindForm.Page
                    End If
                Else
                    For i = 0 To ControlObj.TabPages.Count - 1
                        TabPageObj = ControlObj.TabPages(i)
                        If TabPageObj.Name = Name Then
                            Return TabPageObj
                        Else
                            TabPageObj = GetContainer(TabPageObj, Name)
                            If TabPageObj IsNot Nothing Then Return TabPageObj
                        End If
                    Next
                End If
            ElseIf TypeOf ControlObj Is Easy.Win.Input.GroupBox OrElse TypeOf ControlObj Is Easy.Win.Input.Panel Then
                If ControlObj.Name = Name Then
                    Return ControlObj
                Else
                    TabPageObj = GetContainer(ControlObj, Name)
                    If TabPageObj IsNot Nothing Then Return TabPageObj
                End If
            ElseIf TypeOf ControlObj Is System.Windows.Forms.SplitContainer Then
                If ControlObj.Panel1.Name = Name Then
                    Return ControlObj.Panel1
                Else
                    TabPageObj = GetContainer(ControlObj.Panel1, Name)
                    If TabPageObj IsNot Nothing Then Return TabPageObj
                End If
                If ControlObj.Panel2.Name = Name Then
                    Return ControlObj.Panel2
                Else
                    TabPageObj = GetContainer(ControlObj.Panel2, Name)
                    If TabPageObj IsNot Nothing Then Return TabPageObj
                End If
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Walks the same kinds of nested containers and calls DisposeDataForm on every
    ''' DataFormContainer it finds. It runs before the page is emptied and when the panel itself is
    ''' disposed. Other controls are left alone.
    ''' </summary>
    Private Sub DisposeDataFormContainer(ByVal ParentObj As Object)
        Dim ControlObj As Object, i As Integer
        For Each ControlObj In ParentObj.Controls
            If TypeOf ControlObj Is Easy.Win.EasyReport.DataFormContainer Then
                CType(ControlObj, Easy.Win.EasyReport.DataFormContainer).DisposeDataForm()
            ElseIf TypeOf ControlObj Is System.Windows.Forms.SplitContainer Then
                DisposeDataFormContainer(ControlObj.Panel1)
                DisposeDataFormContainer(ControlObj.Panel2)
            ElseIf TypeOf ControlObj Is C1.Win.C1Command.C1DockingTab Then
                For i = 0 To ControlObj.TabCount - 1
                    DisposeDataFormContainer(ControlObj.TabPages(i))
                Next
            ElseIf TypeOf ControlObj Is System.Windows.Forms.GroupBox OrElse TypeOf ControlObj Is System.Windows.Forms.Panel Then
                DisposeDataFormContainer(ControlObj)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Empties the page: its data forms are released and its controls disposed, except a form
    ''' handed in through ShowForm, which belongs to the caller and is only removed.
    ''' </summary>
    Private Sub ClearPage()
        DisposeDataFormContainer(Page)
        ' Disposing a child control removes it from Page.Controls, and RemoveAt does so for an
        ' embedded form, so index 0 is always the next control until the collection is empty.
        Do While Page.Controls.Count > 0
            If TypeOf Page.Controls(0) Is Form Then Page.Controls.RemoveAt(0) Else Page.Controls(0).Dispose()
        Loop
    End Sub

    ''' <summary>
    ''' Releases data forms still on the page when the panel goes away. The controls themselves are
    ''' disposed with the panel.
    ''' </summary>
    Private Sub NavigationPanel_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        DisposeDataFormContainer(Page)
    End Sub

    ''' <summary>
    ''' Shows a layer: it asks event handlers first, then clears the page, builds containers and
    ''' leaf controls, and fills the related-command list. Errors are shown to the user rather than
    ''' thrown. Layout stays suspended throughout and is resumed even after a failure.
    ''' </summary>
    Public Sub ShowLayer(ByVal LayerID As String)
        Dim e As New EventHandler.OnLoadNavigationEventArgs
        e.LayerID = LayerID
        ' A handler may set e.ShowForm. That form then replaces the layout entirely and
        ' m_ActiveLayerID is left unchanged.
        IEventHandler._OnLoadNavigation(Me, e)
        If e.ShowForm IsNot Nothing Then
            ClearPage()
            lvwCorrelative.Items.Clear()
            e.ShowForm.FormBorderStyle = Windows.Forms.FormBorderStyle.None
            e.ShowForm.ShowInTaskbar = False
            ' A form must stop being top-level before it can be added to another control's
            ' Controls collection. WinForms raises an error otherwise.
            e.ShowForm.TopLevel = False
            e.ShowForm.MdiParent = Nothing
            e.ShowForm.Dock = DockStyle.Fill
            e.ShowForm.Show()
            Page.Controls.Add(e.ShowForm)
            Exit Sub
        End If

        Page.SuspendLayout()
        Dim LocalCnn As EasyDBConnection
        Dim LayerCnn As EasyDBConnection
        Dim dr As DataRow, dt As DataTable

        Try
            ' FShowCorrelative always comes from the shared Cnn, even when the layout is later
            ' read from the local copy.
            m_ShowCorrelativeList = Cnn.GetSingleValue("Select FShowCorrelative from t_menu_nvg_layer Where FLayerID='" & SQLEncode(LayerID) & "'")
            lvwCorrelative.Visible = m_ShowCorrelativeList
            Splitter1.Visible = m_ShowCorrelativeList
            ClearPage()
            lvwCorrelative.Items.Clear()
            Dim FontConverter As New System.Drawing.FontConverter
            ' A stored value of 1 for this per-user key selects the local SQLite copy. The same
            ' variable later decides whether texts are looked up live (0) or taken as stored. It
            ' is keyed on this setting, not on which connection LayerCnn ends up being.
            Dim Skin As Short = Val(EasyUser.ReadLocalValue("EasyMainMenu-Nvg-Save-" & UserID, 0))
            If Skin = 1 Then
                LocalCnn = New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
                If EasyUser.GetLocalConfigConnection(LocalCnn) Then
                    ' Only t_menu_nvg_layer is checked. If it is missing, all three local tables
                    ' are created together.
                    If Not LocalCnn.TableExists("t_menu_nvg_layer") Then
                        LocalCnn.Execute("CREATE TABLE `t_menu_nvg_layer` (`FLayerID` VarChar (50) NOT NULL, `FLayerName` VarChar (255) NULL, `FIndex` Long NULL, `FActiveNodeID` VarChar (255) NULL, `FShowCorrelative` Bit NULL, `FComment` LongText NULL )")
                        LocalCnn.Execute("CREATE TABLE `t_menu_nvg_layer_ctl` (`FLayerID` VarChar (50) NOT NULL, `FCtlClass` VarChar (50) NOT NULL, `FTop` Long NULL, `FLeft` Long NULL, `FWidth` Long NULL, `FHeight` Long NULL, `FText` LongText NULL, `FImage` LongBinary NULL, `FActiveImage` LongBinary NULL, `FActiveCommandID` Varchar(255) NULL, `FFont` Varchar(50) NULL, `FForeColor` Long NULL, `FBackColor` Long NULL, `FTextAlign` Long NULL, `FBorderStyle` Long NULL, `FSizeMode` Long NULL, `FLineStyle` Long NULL, `FDashStyle` Long NULL, `FBorderColor` Long NULL, `FBorderWidth` Long NULL, `FAnchor` Long NULL, `FImageUrl` Varchar(255) NULL, `FNavigateUrl` Varchar(255) NULL, `FTag` Varchar(255) NULL, `FName` VarChar(50) NULL, `FParent` VarChar(255) NULL )")
                        LocalCnn.Execute("CREATE TABLE `t_menu_nvg_layer_correlative` (`FLayerID` VarChar (50) NOT NULL, `FIndex` Long NULL, `FActiveCommandID` VarChar (255) NOT NULL, `FCommandText` VarChar(255) NULL)")
                    End If
                    ' The copy is made only the first time a layer is needed locally. Later
                    ' changes on the server are not seen until the local tables are emptied.
                    If LocalCnn.GetSingleValue("select count(*) from t_menu_nvg_layer Where FLayerID='" & SQLEncode(LayerID) & "'") = 0 Then
                        UpdateNavigationMenu(LayerID)
                    End If
                    LayerCnn = LocalCnn
                Else
                    LayerCnn = Cnn
                End If
            Else
                LayerCnn = Cnn
            End If
            Dim ParentName As String
            Dim ParentObj As Object
            ParentName = ""
            ParentObj = Page
            ' Containers are built before any leaf control so that GetContainer can find every
            ' parent by name.
            LoadContainer(LayerCnn, LayerID, Page, "")
            ' The two filters treat a null FSizeMode differently. IsNull makes it a leaf on SQL
            ' Server, while in SQLite a null fails <>-1. The copy step passes FSizeMode through
            ' IsNull with a "0" fallback.
            If LayerCnn.ConnectionType = EasyDBConnection.ConnectionTypeEnum.SqlClient Then
                ' Ordering by FParent groups the rows so the container lookup below runs once per
                ' parent rather than once per row.
                dt = LayerCnn.GetDataTable("Select * from t_menu_nvg_layer_ctl Where FLayerID='" & SQLEncode(LayerID) & "' And IsNull(FSizeMode,0)<>-1 Order by FParent")
            Else
                dt = LayerCnn.GetDataTable("Select * from t_menu_nvg_layer_ctl Where FLayerID='" & SQLEncode(LayerID) & "' And FSizeMode<>-1 Order by FParent")
            End If
            For Each dr In dt.Rows
                If ParentName <> dr("FParent") Then
                    ParentName = dr("FParent")
                    If dr("FParent") = "" Then
                        ParentObj = Page
                    Else
                        ParentObj = GetContainer(Page, dr("FParent"))
                    End If
                End If

                Dim Left As Integer = 0, Top As Integer = 0
                ' Tab pages are not given a scroll offset, and every other parent's
                ' AutoScrollPosition is subtracted from the position.
                If Not TypeOf ParentObj Is C1.Win.C1Command.C1DockingTabPage Then
                    Left = ParentObj.AutoScrollPosition.X
                    Top = ParentObj.AutoScrollPosition.Y
                End If
                ' Rows whose FCtlClass matches none of these cases create no control.
                Select Case dr("FCtlClass")
                    Case "MenuCommandAction"
                        Dim MenuCommandAction As New MenuCommandAction
                        With MenuCommandAction
                            .Top = dr("FTop") * rt - Top
                            .Left = dr("FLeft") * rt - Left
                            .Width = dr("FWidth") * rt
                            .Height = dr("FHeight") * rt
                            ' Text is assigned only when the new control reports ShowLabel, so an
                            ' unlabeled command keeps its default text.
                            If .ShowLabel Then
                                If Skin = 0 Then
                                    ' Empty fixed text with a command means the name is resolved
                                    ' live in the current language. Any non-empty FText is shown
                                    ' as is.
                                    If dr("FText") = "" And dr("FActiveCommandID") <> "" Then
                                        .Text = GetCommandText(Microsoft.VisualBasic.Left(dr("FActiveCommandID"), InStr(dr("FActiveCommandID"), ":") - 1), Microsoft.VisualBasic.Mid(dr("FActiveCommandID"), InStr(dr("FActiveCommandID"), ":") + 1))
                                    Else
                                        .Text = dr("FText")
                                    End If
                                Else
                                    .Text = dr("FText")
                                End If
                            End If
                            ' Menu commands reuse other columns for their active state.
                            ' FNavigateUrl holds the active font, and FDashStyle holds the active
                            ' fore color. Each falls back to the fixed value when null.
                            .FixedFont = FontConverter.ConvertFromString(dr("FFont"))
                            .ActiveFont = FontConverter.ConvertFromString(IsNull(dr("FNavigateUrl"), dr("FFont"), "", False))
                            .FixedForeColor = System.Drawing.Color.FromArgb(dr("FForeColor"))
                            .ActiveForeColor = System.Drawing.Color.FromArgb(IsNull(dr("FDashStyle"), dr("FForeColor"), "", False))
                            ' Back colors and active style apply only when FBorderColor is set.
                            ' FBorderColor = -1 keeps the control's own fixed back color,
                            ' FBorderWidth is the active back color and FSizeMode the active
                            ' style.
                            If Not IsDBNull(dr("FBorderColor")) Then
                                If dr("FBorderColor") <> -1 Then .FixedBackColor = System.Drawing.Color.FromArgb(dr("FBorderColor"))
                                .ActiveBackColor = System.Drawing.Color.FromArgb(dr("FBorderWidth"))
                                .ActiveStyle = dr("FSizeMode")
                            End If

                            If Not IsDBNull(dr("FImage")) Then
                                Dim DataBuffer() As Byte = dr("FImage")
                                If DataBuffer.Length > 0 Then
                                    Try
                                        Dim byteStream As New System.IO.MemoryStream(DataBuffer)
                                        ' Image.FromStream needs its stream to stay open for the
                                        ' life of the image, so the MemoryStream is dropped here
                                        ' but not closed. Bytes that do not form a valid image are
                                        ' ignored.
                                        .FixedImage = System.Drawing.Image.FromStream(byteStream)
                                        byteStream = Nothing
                                    Catch ex As Exception

                                    End Try
                                End If
                                DataBuffer = Nothing
                            End If
                            Try
                                If Not IsDBNull(dr("FActiveImage")) Then
                                    Dim DataBuffer() As Byte = dr("FActiveImage")
                                    If DataBuffer.Length > 0 Then
                                        Try
                                            Dim byteStream As New System.IO.MemoryStream(DataBuffer)
                                            .ActiveImage = System.Drawing.Image.FromStream(byteStream)
                                            byteStream = Nothing
                                        Catch ex As Exception

                                        End Try
                                    End If
                                    DataBuffer = Nothing
                                End If
                            Catch ex As Exception
                            End Try
                            .TextAlign = dr("FTextAlign")
                            ' FLineStyle holds the image alignment, with 2 used when it is null.
                            .ImageAlign = IsNull(dr("FLineStyle"), 2, "", False)
                            .ActiveCommandID = dr("FActiveCommandID")
                            .Name = dr("FName")
                            If dr("FAnchor") < 16 Then
                                .Anchor = dr("FAnchor")
                            Else
                                .Dock = dr("FAnchor") - 16
                            End If
                        End With
                        ParentObj.Controls.Add(MenuCommandAction)
                    Case "Label"
                        Dim EasyLabel As New Easy.Win.Input.EasyLabel
                        With EasyLabel
                            .Top = dr("FTop") * rt - Top
                            .Left = dr("FLeft") * rt - Left
                            .Width = dr("FWidth") * rt
                            .Height = dr("FHeight") * rt
                            .Text = dr("FText")
                            .Font = FontConverter.ConvertFromString(dr("FFont"))
                            .ForeColor = System.Drawing.Color.FromArgb(dr("FForeColor"))
                            .TextAlign = dr("FTextAlign")
                            If dr("FAnchor") < 16 Then
                                .Anchor = dr("FAnchor")
                            Else
                                .Dock = dr("FAnchor") - 16
                            End If
                            ' Only a non-empty FNavigateUrl makes the label clickable, giving it a
                            ' hand cursor and the shared click handler.
                            If dr("FNavigateUrl") <> "" Then
                                .DB_NavigateUrl = dr("FNavigateUrl")
                                .Cursor = System.Windows.Forms.Cursors.Hand
                                AddHandler EasyLabel.Click, AddressOf NavigateUrl_Click
                            End If
                        End With
                        ParentObj.Controls.Add(EasyLabel)
                    Case "Image"
                        Dim EasyImage As New Easy.Win.Input.EasyImage
                        With EasyImage
                            .Top = dr("FTop") * rt - Top
                            .Left = dr("FLeft") * rt - Left
                            .Width = dr("FWidth") * rt
                            .Height = dr("FHeight") * rt
                            .BorderStyle = dr("FBorderStyle")
                            .SizeMode = dr("FSizeMode")
                            ' An image URL takes precedence over stored image bytes. The bytes are
                            ' used only when FImageUrl is empty.
                            If dr("FImageUrl") <> "" Then
                                .ImageLocation = dr("FImageUrl")
                            ElseIf Not IsDBNull(dr("FImage")) Then
                                Dim DataBuffer() As Byte = dr("FImage")
                                If DataBuffer.Length > 0 Then
                                    Try
                                        Dim byteStream As New System.IO.MemoryStream(DataBuffer)
                                        .Image = System.Drawing.Image.FromStream(byteStream)
                                        byteStream = Nothing
                                    Catch ex As Exception

                                    End Try
                                End If
                                DataBuffer = Nothing
                            End If
                            If dr("FAnchor") < 16 Then
                                .Anchor = dr("FAnchor")
                            Else
                                .Dock = dr("FAnchor") - 16
                            End If
                            If dr("FNavigateUrl") <> "" Then
                                .DB_NavigateUrl = dr("FNavigateUrl")
                                .Cursor = System.Windows.Forms.Cursors.Hand
                                AddHandler EasyImage.Click, AddressOf NavigateUrl_Click
                            End If
                        End With
                        ParentObj.Controls.Add(EasyImage)
                    Case "Line"
                        Dim Line As New Easy.Win.Input.Line
                        With Line
                            .LineStyle = dr("FLineStyle")
                            .DashStyle = dr("FDashStyle")
                            .BorderColor = System.Drawing.Color.FromArgb(dr("FBorderColor"))
                            .BorderStyle = dr("FBorderStyle")
                            .BorderWidth = dr("FBorderWidth")
                            .Top = dr("FTop") * rt - Top
                            .Left = dr("FLeft") * rt - Left
                            .Width = dr("FWidth") * rt
                            .Height = dr("FHeight") * rt
                            If dr("FAnchor") < 16 Then
                                .Anchor = dr("FAnchor")
                            Else
                                .Dock = dr("FAnchor") - 16
                            End If
                        End With
                        ParentObj.Controls.Add(Line)
                    Case "DataFormContainer"
                        Dim DataFormContainer As New Easy.Win.EasyReport.DataFormContainer
                        With DataFormContainer
                            ' Data form containers reuse general-purpose columns for their
                            ' settings. FBorderStyle is the query type, FActiveCommandID the query
                            ' ID and FText the extra filter. The display flags come from
                            ' FTextAlign, FLineStyle, FDashStyle and FBorderColor, and FForeColor
                            ' is the auto-refresh interval.
                            .QueryType = dr("FBorderStyle")
                            .QueryID = dr("FActiveCommandID")
                            .AttachFilter = IsNull(dr("FText"), "", "", False)
                            .ShowMenu = dr("FTextAlign")
                            .ShowToolBar = dr("FLineStyle")
                            .ShowStatusBar = dr("FDashStyle")
                            .ShowReportTitle = dr("FBorderColor")
                            .AutoRefreshInterval = dr("FForeColor")
                            .Top = dr("FTop") * rt - Top
                            .Left = dr("FLeft") * rt - Left
                            .Width = dr("FWidth") * rt
                            .Height = dr("FHeight") * rt
                            If dr("FAnchor") < 16 Then
                                .Anchor = dr("FAnchor")
                            Else
                                .Dock = dr("FAnchor") - 16
                            End If
                            ' ParentContainer is always the page itself, however deeply the
                            ' control is nested.
                            .ParentContainer = Page
                        End With
                        ParentObj.Controls.Add(DataFormContainer)
                    Case "TaskMsgGrid"
                        Dim TaskMsgGrid As New Easy.Win.OA.TaskMsgGrid
                        With TaskMsgGrid
                            .Top = dr("FTop") * rt - Top
                            .Left = dr("FLeft") * rt - Left
                            .Width = dr("FWidth") * rt
                            .Height = dr("FHeight") * rt
                            If dr("FAnchor") < 16 Then
                                .Anchor = dr("FAnchor")
                            Else
                                .Dock = dr("FAnchor") - 16
                            End If
                        End With
                        ParentObj.Controls.Add(TaskMsgGrid)
                        ' FForeColor is the refresh interval here. The grid joins its parent first
                        ' and loads data at once only when the interval is positive.
                        TaskMsgGrid.RefreshInterval = dr("FForeColor")
                        If TaskMsgGrid.RefreshInterval > 0 Then TaskMsgGrid.RefreshData(Easy.Win.MainMenu.Cnn, True)
                End Select
            Next
            FontConverter = Nothing
            dt.Dispose()
            dt = Nothing
            Dim LoopI As Integer, ImageIndex As Integer, MenuText As String, CommandText As String
            If m_ShowCorrelativeList Then
                ' Indexes 0–10 are fixed icons for the built-in command types. Index 11 is removed
                ' repeatedly to drop custom-command icons added by earlier calls. With 14 images,
                ' LoopI runs 0–2 and three removals leave 11, while with 11 images the loop does
                ' not run.
                For LoopI = 0 To ImageList_lvw.Images.Count - 12
                    ImageList_lvw.Images.RemoveAt(11)
                Next


                dt = LayerCnn.GetDataTable("Select * from t_menu_nvg_layer_correlative Where FLayerID='" & SQLEncode(LayerID) & "' Order by FIndex")
                For Each dr In dt.Rows
                    Dim SkipItem As Boolean = False
                    ImageIndex = -1
                    ' CommandText here holds the ID part after the colon, not a display name. The
                    ' display name is set later in MenuText.
                    CommandText = Mid(dr("FActiveCommandID"), InStr(dr("FActiveCommandID"), ":") + 1)
                    Select Case Microsoft.VisualBasic.Left(dr("FActiveCommandID"), InStr(dr("FActiveCommandID"), ":") - 1)
                        Case ""
                            Select Case CommandText
                                Case "UserMgr"
                                    ImageIndex = 0
                                Case "UserEntrustMgr"
                                    ImageIndex = 10
                                Case "AccountMgr"
                                    ' Account management is listed only when
                                    ' EasyUser.AccountAction allows it. Otherwise the item is
                                    ' skipped.
                                    If EasyUser.AccountAction Then
                                        ImageIndex = 7
                                    Else
                                        MenuText = ""
                                        SkipItem = True
                                    End If
                                Case "CodeFormatSet"
                                    ImageIndex = 8
                                Case "BasicSet"
                                    ImageIndex = 1
                            End Select
                        Case "Basic"
                            ImageIndex = 2
                        Case "Ass"
                            ImageIndex = 3
                        Case "Template", "UDFBill"
                            ImageIndex = 4
                        Case "Template-List"
                            ImageIndex = 5
                        Case "Report", "UDFReport"
                            ImageIndex = 6
                        Case "UDF"
                            ' A custom command brings its own icon from FIcon. It is loaded at
                            ' 16×16 and appended, and its index is the last one in the list.
                            Dim Tmp As Object = Easy.Win.MainMenu.Cnn.GetSingleValue("Select FIcon from t_menu_tvw_udf_command Where FCommandName='" & SQLEncode(CommandText) & "'")
                            If Not IsDBNull(Tmp) Then
                                Dim Bytes() As Byte = Tmp
                                Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream(Bytes)
                                Dim ico As New System.Drawing.Icon(ms, 16, 16)
                                ImageList_lvw.Images.Add(ico)
                                ico.Dispose()
                                Bytes = Nothing
                                ms = Nothing
                                ImageIndex = ImageList_lvw.Images.Count - 1
                            End If
                        Case "FilterExpand"
                            ' The third character of a FilterExpand ID picks the icon. For
                            ' example, "AB3X" gives 3 and then index 2. Values other than 0, 3 and
                            ' 4 leave ImageIndex at -1, meaning no image.
                            Select Case Val(Mid(CommandText, 3, 1))
                                Case 0
                                    ImageIndex = 6
                                Case 3
                                    ImageIndex = 2
                                Case 4
                                    ImageIndex = 5
                            End Select
                        Case "Layer"
                            ImageIndex = 9
                    End Select

                    If Skin = 0 Then
                        MenuText = GetCommandText(Microsoft.VisualBasic.Left(dr("FActiveCommandID"), InStr(dr("FActiveCommandID"), ":") - 1), Microsoft.VisualBasic.Mid(dr("FActiveCommandID"), InStr(dr("FActiveCommandID"), ":") + 1))
                    Else
                        MenuText = dr("FCommandText")
                    End If
                    ' Rows whose text comes back empty are not listed, for example when the name
                    ' query finds no visible object.
                    If MenuText <> "" AndAlso Not SkipItem Then
                        Dim item As ListViewItem = lvwCorrelative.Items.Add(MenuText)
                        ' The full "Type:ID" string is kept in the item's Tag for Action to
                        ' dispatch when the item is clicked.
                        item.Tag = dr("FActiveCommandID")
                        item.ImageIndex = ImageIndex
                    End If
                Next
                dt.Dispose()
                dt = Nothing
            End If
            ' The ID is recorded only after a complete build, so a failed load keeps the previous
            ' active layer.
            m_ActiveLayerID = LayerID
            If LocalCnn IsNot Nothing Then
                LocalCnn.Dispose()
                LocalCnn = Nothing
            End If
        Catch ex As Exception
            ' Any failure during the build ends here with a message box. The part of the page
            ' already built stays visible.
            MsgBox("装载导航图时出错，错误信息：" & ex.Message, MsgBoxStyle.Exclamation, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
        End Try
        If LocalCnn IsNot Nothing Then
            LocalCnn.Dispose()
            LocalCnn = Nothing
        End If
        Page.ResumeLayout()
    End Sub

    ''' <summary>
    ''' The page and list follow the panel's back color so that the control appears as one surface.
    ''' </summary>
    Private Sub NavigationPanel_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.BackColorChanged
        Page.BackColor = Me.BackColor
        lvwCorrelative.BackColor = Me.BackColor
    End Sub

    ''' <summary>
    ''' The background image belongs to the inner page, not to the user control itself.
    ''' </summary>
    Public Overrides Property BackgroundImage() As System.Drawing.Image
        Get
            Return Page.BackgroundImage
        End Get
        Set(ByVal Value As System.Drawing.Image)
            Page.BackgroundImage = Value
        End Set
    End Property

    ''' <summary>
    ''' A single click acts only in Click mode, on the first selected item.
    ''' </summary>
    Private Sub lvwCorrelative_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwCorrelative.Click
        If m_ActionStyle = EasyMenu.ActionStyleEnum.Click Then
            If lvwCorrelative.SelectedItems.Count > 0 Then
                Action(lvwCorrelative.SelectedItems(0).Tag)
            End If
        End If
    End Sub

    Private Sub lvwCorrelative_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwCorrelative.DoubleClick
        If lvwCorrelative.SelectedItems Is Nothing Then Exit Sub
        ' A double click acts only in DblClick mode, so the two handlers never both fire an
        ' action.
        If m_ActionStyle = EasyMenu.ActionStyleEnum.DblClick Then
            If lvwCorrelative.SelectedItems.Count > 0 Then
                Action(lvwCorrelative.SelectedItems(0).Tag)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps a command string to an Open call by its prefix. "User1"- and "User2"-prefixed strings
    ''' carry the type and ID in their second and third colon-separated fields, so
    ''' "User1:Report:R01" opens ("Report", "R01"). Other strings drop their prefix, so
    ''' "Template-List:T01" gives ID "T01" via Mid from position 15. An unmatched string does
    ''' nothing.
    ''' </summary>
    Private Sub Action(ByVal CommandString As String)
        Select Case True
            Case Microsoft.VisualBasic.Left(CommandString, 5) = "User1" Or Microsoft.VisualBasic.Left(CommandString, 5) = "User2"
                Open(GetSubString(CommandString, ":", 2), GetSubString(CommandString, ":", 3))
            Case CommandString = ":UserMgr"
                Open("", "UserMgr")
            Case CommandString = ":UserEntrustMgr"
                Open("", "UserEntrustMgr")
            Case CommandString = ":AccountMgr"
                Open("", "AccountMgr")
            Case CommandString = ":CodeFormatSet"
                Open("", "CodeFormatSet")
            Case CommandString = ":BasicSet"
                Open("", "BasicSet")
            Case Microsoft.VisualBasic.Left(CommandString, 6) = "Basic:"
                Open("Basic", Mid(CommandString, 7))
            Case Microsoft.VisualBasic.Left(CommandString, 4) = "Ass:"
                Open("Ass", Mid(CommandString, 5))
            Case Microsoft.VisualBasic.Left(CommandString, 9) = "Template:"
                Open("Template", Mid(CommandString, 10))
            Case Microsoft.VisualBasic.Left(CommandString, 14) = "Template-List:"
                Open("Template-List", Mid(CommandString, 15))
            Case Microsoft.VisualBasic.Left(CommandString, 7) = "Report:"
                Open("Report", Mid(CommandString, 8))
            Case Microsoft.VisualBasic.Left(CommandString, 8) = "UDFBill:"
                Open("UDFBill", Mid(CommandString, 9))
            Case Microsoft.VisualBasic.Left(CommandString, 10) = "UDFReport:"
                Open("UDFReport", Mid(CommandString, 11))
            Case Microsoft.VisualBasic.Left(CommandString, 4) = "UDF:"
                Open("UDF", Mid(CommandString, 5))
            Case Microsoft.VisualBasic.Left(CommandString, 13) = "FilterExpand:"
                Open("FilterExpand", Mid(CommandString, 14))
            Case Microsoft.VisualBasic.Left(CommandString, 6) = "Layer:"
                Open("Layer", Mid(CommandString, 7))
        End Select
    End Sub

    ''' <summary>
    ''' Performs the command. In WindowsTask layout, or when there is no MdiTabControl, windows open
    ''' against the parent form; otherwise they open in the tab control. Templates and reports open
    ''' modally. "Layer" changes the page inside this same panel.
    ''' </summary>
    Private Sub Open(ByVal CommandType As String, ByVal CommandID As String)
        Select Case CommandType
            Case ""
                Select Case CommandID
                    Case "UserMgr"
                        EasyUser.ShowUser(Me.ParentForm)
                    Case "UserEntrustMgr"
                        EasyUser.UserEntrustMgr()
                    Case "AccountMgr"
                        EasyUser.AccountMgr(Me.ParentForm)
                    Case "CodeFormatSet"
                        EasyUser.DataCodeFormatSet(Me.ParentForm)
                    Case "BasicSet"
                        If WindowsLayoutStyle = EasyMenu.WindowsLayoutStyleEnum.WindowsTask OrElse MdiTabControl Is Nothing Then
                            EasyBase.Show(Me.ParentForm)
                        Else
                            EasyBase.Show(MdiTabControl)
                        End If
                End Select
            Case "Basic"
                If WindowsLayoutStyle = EasyMenu.WindowsLayoutStyleEnum.WindowsTask OrElse MdiTabControl Is Nothing Then
                    EasyBase.BaseManager(Me.ParentForm, CommandID, "", "", "", Easy.Win.EasyBase.RetrieveAtOpenEnum.None)
                Else
                    EasyBase.BaseManager(MdiTabControl, CommandID, "", "", "", Easy.Win.EasyBase.RetrieveAtOpenEnum.None)
                End If
            Case "Ass"
                EasyBase.BaseManager(Me.ParentForm, "t_SubMessage", "FTypeID='" & SQLEncode(CommandID) & "'", "", "", Easy.Win.EasyBase.RetrieveAtOpenEnum.None)
            Case "Template"
                MiriBex.ShowBill(CommandID, Easy.Win.MiriBex.FormShowConstants.vbModal, , 0, Nothing, Nothing, Nothing, Nothing)
            Case "Template-List"
                ' The template's FListRetrieveAfterOpen setting decides whether the list loads its
                ' data as soon as it opens.
                Dim RetrieveAtOpen As Easy.Win.MiriBex.RetrieveAfterOpenEnum = Easy.Win.MainMenu.Cnn.GetSingleValue("Select FListRetrieveAfterOpen from t_m_form Where FTemplateID='" & SQLEncode(CommandID) & "'")
                If WindowsLayoutStyle = EasyMenu.WindowsLayoutStyleEnum.WindowsTask OrElse MdiTabControl Is Nothing Then
                    MiriBex.BillList(Me.ParentForm, CommandID, Nothing, "列表", RetrieveAtOpen)
                Else
                    MiriBex.BillList(MdiTabControl, CommandID, Nothing, "列表", RetrieveAtOpen)
                End If
            Case "Report"
                EasyReport.ShowReport(CommandID, Easy.Win.EasyReport.FormShowConstants.Modal)
            Case "UDFBill"
                ' A user-defined bill with an empty FUserSourceString raises CommandClick so the
                ' host can handle it. Otherwise the string is started through the shell, and any
                ' failure is ignored.
                Dim UDFProg As String = Easy.Win.MainMenu.Cnn.GetSingleValue("Select IsNull(FUserSourceString,'') from t_m_form Where FTemplateID='" & SQLEncode(CommandID) & "'")
                If UDFProg = "" Then
                    Dim e As New EventHandler.CommandClickEventArgs
                    e._CommandName = CommandID
                    IEventHandler._CommandClick(Me, e)
                    e = Nothing
                Else
                    Try
                        Process.Start(UDFProg)
                    Catch ex As Exception

                    End Try
                End If
            Case "UDFReport"
                ' For user-defined reports, FFilterSQLDefault serves as the program to start. When
                ' it is empty, the command goes to the host through CommandClick.
                Dim UDFProg As String = Easy.Win.MainMenu.Cnn.GetSingleValue("Select isnull(FFilterSQLDefault,'') from t_r_main Where FReportID='" & SQLEncode(CommandID) & "'")
                If UDFProg = "" Then
                    Dim e As New EventHandler.CommandClickEventArgs
                    e._CommandName = CommandID
                    IEventHandler._CommandClick(Me, e)
                    e = Nothing
                Else
                    Try
                        Process.Start(UDFProg)
                    Catch ex As Exception

                    End Try
                End If
            Case "UDF"
                ' A custom command with an empty FNavigateUrl goes to the host through
                ' CommandClick. Otherwise the URL or program is started, and start failures are
                ' ignored.
                Dim UDFString As String = Easy.Win.MainMenu.Cnn.GetSingleValue("Select FNavigateUrl from t_menu_tvw_udf_command Where FCommandName='" & SQLEncode(CommandID) & "'")
                If UDFString = "" Then
                    Dim e As New EventHandler.CommandClickEventArgs
                    e._CommandName = CommandID
                    IEventHandler._CommandClick(Me, e)
                    e = Nothing
                Else
                    Try
                        Process.Start(UDFString)
                    Catch ex As Exception

                    End Try
                End If
            Case "FilterExpand"
                If WindowsLayoutStyle = EasyMenu.WindowsLayoutStyleEnum.WindowsTask OrElse MdiTabControl Is Nothing Then
                    OpenFilterExpand(Me.ParentForm, CommandID)
                Else
                    OpenFilterExpand(MdiTabControl, CommandID)
                End If
            Case "Layer"
                ShowLayer(CommandID)
        End Select
    End Sub

    ''' <summary>
    ''' WithEvents lets this panel follow the tree's AfterSelect and OptionChanged events. Assigning
    ''' a new MainMenu moves both handlers to it.
    ''' </summary>
    Private WithEvents m_MainMenu As MainMenu
    Property MainMenu() As MainMenu
        Get
            Return m_MainMenu
        End Get
        Set(ByVal Value As MainMenu)
            m_MainMenu = Value
        End Set
    End Property

    ''' <summary>
    ''' ActionStyle defaults to 1 when nothing is stored. The layout style is read only when an
    ''' MdiTabControl exists. In tab page style, forms from EasyBase, MiriBex and EasyReport
    ''' open inside it.
    ''' </summary>
    Friend Sub ReadSetting()
        ' The value goes through the ActionStyle property, so the list's hot tracking and cursor
        ' are updated as well.
        ActionStyle = EasyUser.ReadLocalValue("EasyMainMenu-Tvw-Action-" & UserID, 1)

        If MdiTabControl IsNot Nothing Then
            WindowsLayoutStyle = EasyUser.ReadLocalValue("EasyMainMenu-WinLayoutStyle-" & UserID, 1)
            If WindowsLayoutStyle = EasyMenu.WindowsLayoutStyleEnum.OptionTabPage Then
                EasyBase.MdiParent = MdiTabControl
                MiriBex.MdiParent = MdiTabControl
                EasyReport.MdiParent = MdiTabControl
                ' MdiTabControl is typed as Object, so HideTabWhenSDI and TabVisible are reached
                ' by late binding on whatever control was supplied.
                If CType(MdiTabControl, Object).HideTabWhenSDI Then CType(MdiTabControl, Object).TabVisible = True
            Else
                EasyBase.MdiParent = Nothing
                MiriBex.MdiParent = Nothing
                EasyReport.MdiParent = Nothing
                If CType(MdiTabControl, Object).HideTabWhenSDI Then CType(MdiTabControl, Object).TabVisible = False
            End If
        End If

        Dim FontString As String = EasyUser.ReadLocalValue("EasyMainMenu-Tvw-Font-" & UserID, "")
        If FontString <> "" Then
            Dim FontConverter As New System.Drawing.FontConverter
            lvwCorrelative.Font = FontConverter.ConvertFromString(FontString)
            FontConverter = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Set by Load when it shows the user's stored work layer. The first AfterSelect afterwards is
    ''' swallowed and the flag cleared, so the tree's initial selection does not replace that layer.
    ''' </summary>
    Dim MyWorkLayerID_Init As String
    Private Sub m_MainMenu_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles m_MainMenu.AfterSelect
        Dim AcctiveLayerID As String
        If MyWorkLayerID_Init <> "" Then
            MyWorkLayerID_Init = ""
            Exit Sub
        End If
        ' Root nodes map directly. The "User1" and "User2" roots use layers stored per user, and
        ' any other root uses the layer listed for its tag.
        If e.Node.Parent Is Nothing Then
            Select Case e.Node.Tag
                Case "User1"
                    AcctiveLayerID = EasyUser.ReadUserPrivateValue("EasyMenu.MyWorkActLayerID", "")
                Case "User2"
                    AcctiveLayerID = EasyUser.ReadUserPrivateValue("EasyMenu.MyReportActLayerID", "")
                Case Else
                    AcctiveLayerID = GetNodeLayerID(e.Node.Tag)
            End Select
        Else
            Select Case True
                ' Basic-settings nodes with fixed tags use their own layer. "Basic:" and "Ass:"
                ' items use the nearest ancestor that has one. If neither gives a layer, the layer
                ' with a fixed FActiveNodeID value is used.
                Case e.Node.Tag = "UserMgr" Or e.Node.Tag = "UserEntrustMgr" Or e.Node.Tag = "AccountMgr" Or e.Node.Tag = "CodeFormatSet" Or e.Node.Tag = "BasicSet" Or e.Node.Tag = "Bas" Or e.Node.Tag = "Ass" Or Microsoft.VisualBasic.Left(e.Node.Tag, 6) = "Basic:" Or Microsoft.VisualBasic.Left(e.Node.Tag, 4) = "Ass:"
                    Select Case True
                        Case e.Node.Tag = "UserMgr" Or e.Node.Tag = "UserEntrustMgr" Or e.Node.Tag = "AccountMgr" Or e.Node.Tag = "CodeFormatSet" Or e.Node.Tag = "BasicSet" Or e.Node.Tag = "Bas" Or e.Node.Tag = "Ass"
                            AcctiveLayerID = GetNodeLayerID(e.Node.Tag)
                        Case Microsoft.VisualBasic.Left(e.Node.Tag, 6) = "Basic:" Or Microsoft.VisualBasic.Left(e.Node.Tag, 4) = "Ass:"
                            AcctiveLayerID = GetGroupActiveLayerID(e.Node.Parent)
                    End Select
                    If AcctiveLayerID = "" Then AcctiveLayerID = Cnn.GetSingleValue("Select FLayerID from t_menu_nvg_layer Where FActiveNodeID='基础设置'")
                ' Group nodes search from themselves upward, while the item nodes in the next case
                ' start from their parent.
                Case Microsoft.VisualBasic.Left(e.Node.Tag, 8) = "B-Group:" Or Microsoft.VisualBasic.Left(e.Node.Tag, 8) = "A-Group:" Or Microsoft.VisualBasic.Left(e.Node.Tag, 8) = "T-Group:" Or Microsoft.VisualBasic.Left(e.Node.Tag, 13) = "T-Group-List:" Or Microsoft.VisualBasic.Left(e.Node.Tag, 8) = "R-Group:" Or Microsoft.VisualBasic.Left(e.Node.Tag, 10) = "UDF-Group:"
                    AcctiveLayerID = GetGroupActiveLayerID(e.Node)
                Case Microsoft.VisualBasic.Left(e.Node.Tag, 9) = "Template:" Or Microsoft.VisualBasic.Left(e.Node.Tag, 14) = "Template-List:" Or Microsoft.VisualBasic.Left(e.Node.Tag, 7) = "Report:" Or Microsoft.VisualBasic.Left(e.Node.Tag, 4) = "UDF:"
                    AcctiveLayerID = GetGroupActiveLayerID(e.Node.Parent)
                Case Microsoft.VisualBasic.Left(e.Node.Tag, 11) = "User1-Item:"
                    AcctiveLayerID = EasyUser.ReadUserPrivateValue("EasyMenu.MyWorkActLayerID", "")
                Case Microsoft.VisualBasic.Left(e.Node.Tag, 11) = "User2-Item:"
                    AcctiveLayerID = EasyUser.ReadUserPrivateValue("EasyMenu.MyReportActLayerID", "")
            End Select
        End If
        ' The last fallback is the first layer with an empty FActiveNodeID, which is the same
        ' default that Load uses.
        If AcctiveLayerID = "" Then AcctiveLayerID = Cnn.GetSingleValue("Select top 1 FLayerID from t_menu_nvg_layer Where FActiveNodeID=''")
        ' Selecting a node that maps to the layer already shown reloads it only when IsRefreshMenu
        ' is set.
        If AcctiveLayerID = "" OrElse AcctiveLayerID = m_ActiveLayerID Then
            If IsRefreshMenu Then
                ShowLayer(AcctiveLayerID)
            End If
        Else
            ShowLayer(AcctiveLayerID)
        End If
    End Sub

    ''' <summary>
    ''' FActiveNodeID holds a comma-separated list of node tags. The patterns match the tag as
    ''' a whole entry: alone, first, in the middle or last. For example, "A,B" matches tag "A"
    ''' through the second pattern and "B" through the fourth.
    ''' </summary>
    Private Function GetNodeLayerID(ByVal Tag As String) As String
        Return Cnn.GetSingleValue("Select FLayerID from t_menu_nvg_layer Where FActiveNodeID='" & SQLEncode(Tag) & "' Or FActiveNodeID like '" & SQLEncode(Tag) & ",%' Or FActiveNodeID like '%," & SQLEncode(Tag) & ",%' Or FActiveNodeID like '%," & SQLEncode(Tag) & "'")
    End Function

    ''' <summary>
    ''' Walks up the tree until some node's tag is listed on a layer. Past the root it returns
    ''' Nothing, which the callers' = "" tests treat as empty.
    ''' </summary>
    Private Function GetGroupActiveLayerID(ByVal Node As TreeNode) As String
        Dim LayerID As String
        If Node IsNot Nothing Then
            LayerID = GetNodeLayerID(Node.Tag)
            If LayerID <> "" Then
                Return LayerID
            Else
                Return GetGroupActiveLayerID(Node.Parent)
            End If
        End If
    End Function

    ''' <summary>
    ''' One border style is applied to both the page and the related-command list.
    ''' </summary>
    Public Property BorderStyle() As System.Windows.Forms.BorderStyle
        Get
            Return Page.BorderStyle
        End Get
        Set(ByVal Value As System.Windows.Forms.BorderStyle)
            Page.BorderStyle = Value
            lvwCorrelative.BorderStyle = Value
        End Set
    End Property

    ''' <summary>
    ''' Applies the skin and restores the list size that Splitter1_SplitterMoved saved. It then
    ''' reads the settings and shows the first layer, trying in turn the user's work layer, a preset
    ''' ActiveLayerID that still exists, and the default layer.
    ''' </summary>
    Private Sub NavigationPanel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If EasyUser.Skin IsNot Nothing Then
            Me.BackColor = EasyUser.Skin.ContainerBackColor
            Page.BorderStyle = EasyUser.Skin.ControlBorderStyle
            lvwCorrelative.BorderStyle = EasyUser.Skin.ControlBorderStyle
            Splitter1.BackColor = EasyUser.Skin.CommandBackColor
            ' UserEvent is connected only when a skin is present, so language and skin change
            ' events are received only in that case.
            UserEvent = EasyUser.EventHandler
        End If
        lvwCorrelative.Height = EasyUser.ReadLocalValue("EasyMenu.Navigation.lvwCorrelative.Height", lvwCorrelative.Height)
        ' A saved size must leave at least 50 pixels of page. With a panel height of 400, a stored
        ' 380 is not below 350, so the list is reset to 150.
        If lvwCorrelative.Height >= Me.Height - 50 Then lvwCorrelative.Height = 150
        lvwCorrelative.Width = EasyUser.ReadLocalValue("EasyMenu.Navigation.lvwCorrelative.Width", lvwCorrelative.Width)
        If lvwCorrelative.Width >= Me.Width - 50 Then lvwCorrelative.Width = 150

        ReadSetting()

        If Cnn IsNot Nothing Then
            Dim LayerID As String
            ' Keeping the ID in MyWorkLayerID_Init also arms the one-time skip in
            ' m_MainMenu_AfterSelect.
            MyWorkLayerID_Init = EasyUser.ReadUserPrivateValue("EasyMenu.MyWorkActLayerID", "")
            If MyWorkLayerID_Init <> "" Then
                LayerID = MyWorkLayerID_Init
            ElseIf m_ActiveLayerID <> "" AndAlso Cnn.GetSingleValue("Select count(*) from t_menu_nvg_layer where FLayerID='" & SQLEncode(m_ActiveLayerID) & "'") > 0 Then
                LayerID = m_ActiveLayerID
            Else
                LayerID = Cnn.GetSingleValue("Select top 1 FLayerID from t_menu_nvg_layer Where FActiveNodeID=''")
            End If
            If LayerID <> "" Then ShowLayer(LayerID)
        End If
    End Sub

    Dim WithEvents UserEvent As Easy.Win.EasyUser.EventHandler
    ''' <summary>
    ''' Local copies hold texts resolved in the old language. Emptying all three tables makes
    ''' ShowLayer copy the layer again in the new language before the current layer is redrawn.
    ''' </summary>
    Private Sub UserEvent_LanguageChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.LanguageChangedEventArgs) Handles UserEvent.LanguageChanged
        Dim Cnn As New Easy.Win.EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
        If EasyUser.GetLocalConfigConnection(Cnn) Then
            If Cnn.TableExists("t_menu_nvg_layer") Then
                Cnn.Execute("Delete from t_menu_nvg_layer")
                Cnn.Execute("Delete from t_menu_nvg_layer_ctl")
                Cnn.Execute("Delete from t_menu_nvg_layer_correlative")
            End If
            Cnn.Dispose()
            Cnn = Nothing
        End If
        ShowLayer(m_ActiveLayerID)
    End Sub

    ''' <summary>
    ''' Applies the new skin's colors to the same parts Load styles, then skins the whole page tree.
    ''' </summary>
    Private Sub UserEvent_SkinChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.SkinChangedEventArgs) Handles UserEvent.SkinChanged
        Me.BackColor = e.NewSkin.ContainerBackColor
        Page.BorderStyle = e.NewSkin.ControlBorderStyle
        lvwCorrelative.BorderStyle = e.NewSkin.ControlBorderStyle
        Splitter1.BackColor = e.NewSkin.CommandBackColor
        EasyUser.SetSkin(Page)
    End Sub

    ''' <summary>
    ''' The splitter and the list dock to the same side, so the list can be moved to any edge with
    ''' the splitter staying beside it.
    ''' </summary>
    <System.ComponentModel.DefaultValue(GetType(System.Windows.Forms.DockStyle), "Bottom")> _
   Public Property CorrelativeAlign() As System.Windows.Forms.DockStyle
        Get
            Return Splitter1.Dock
        End Get
        Set(ByVal Value As System.Windows.Forms.DockStyle)
            Splitter1.Dock = Value
            lvwCorrelative.Dock = Value
        End Set
    End Property

    ''' <summary>
    ''' Click mode turns on hot tracking and a hand cursor for single-click use. Any other mode
    ''' turns both off, along with hover selection.
    ''' </summary>
    <System.ComponentModel.DefaultValue(GetType(EasyMenu.ActionStyleEnum), "DblClick")> _
   Public Property ActionStyle() As EasyMenu.ActionStyleEnum
        Get
            Return m_ActionStyle
        End Get
        Set(ByVal Value As EasyMenu.ActionStyleEnum)
            m_ActionStyle = Value
            If Value = EasyMenu.ActionStyleEnum.Click Then
                lvwCorrelative.HotTracking = True
                lvwCorrelative.Cursor = System.Windows.Forms.Cursors.Hand
            Else
                lvwCorrelative.HotTracking = False
                lvwCorrelative.HoverSelection = False
                lvwCorrelative.Cursor = System.Windows.Forms.Cursors.Default
            End If
        End Set
    End Property
    ''' <summary>
    ''' The initial value matches the DefaultValue attribute above, so the designer does not
    ''' serialize it.
    ''' </summary>
    Dim m_ActionStyle As EasyMenu.ActionStyleEnum = EasyMenu.ActionStyleEnum.DblClick


    Private Sub Splitter1_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles Splitter1.SplitterMoved
        ' Both dimensions are saved whichever way the splitter is docked. Load reads them back and
        ' checks them against the panel size.
        EasyUser.SaveLocalValue("EasyMenu.Navigation.lvwCorrelative.Height", lvwCorrelative.Height)
        EasyUser.SaveLocalValue("EasyMenu.Navigation.lvwCorrelative.Width", lvwCorrelative.Width)
    End Sub

    ''' <summary>
    ''' Re-reads the action style, layout style and list font whenever the main menu's options
    ''' change.
    ''' </summary>
    Private Sub m_MainMenu_OptionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_MainMenu.OptionChanged
        ReadSetting()
    End Sub

    ''' <summary>
    ''' The value lives in Easy.Win.MainMenu.MdiTabControl rather than in the instance, so every
    ''' code path reading that member sees the same tab control.
    ''' </summary>
    Property MdiTabControl() As Object
        Get
            Return Easy.Win.MainMenu.MdiTabControl
        End Get
        Set(ByVal Value As Object)
            Easy.Win.MainMenu.MdiTabControl = Value
        End Set
    End Property
End Class
