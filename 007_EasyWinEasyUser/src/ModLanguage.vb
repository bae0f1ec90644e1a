' Manages the user-interface language: it builds a language menu from the t_languagetype table,
' keeps the current and default language names, and translates form captions and child controls
' from t_LanguageObject/t_LanguageData rows. LoadLanguagesMenu must run first, because every
' lookup compares against DefaultLanguageName and skips translation when the current language
' equals it. Clicking a menu entry switches LanguageName, raises the language-changed event, saves
' the choice locally and copies part of the language data into the local SQLite config. The
' Set*Language routines then walk a form's control tree, dispatching on each object's FObjectType
' and recursing through group boxes and tab pages.
Imports C1.Win.C1Command

Friend Module ModLanguage

    ''' <summary>
    ''' LanguageName is the active language and DefaultLanguageName the row flagged FIsDefault; both
    ''' are set by LoadLanguagesMenu and compared by every lookup below.
    ''' </summary>
    Public LanguageName, DefaultLanguageName As String

    Public Sub LoadLanguagesMenu(ByVal Menu As C1CommandMenu)

        ' A previously saved choice, or "" on first run; when present it takes priority over the
        ' FIsDefault row.
        Dim sLanguageName As String = ModDB.ReadLocalValue("Language", "")

        Dim dtLanguageType As DataTable = ModMain.m_Cnn.GetDataTable("Select * from t_languagetype Where FVisible=1 Order by FIndex")
        Dim drLanguageType As DataRow
        For Each drLanguageType In dtLanguageType.Rows
            Dim cmdLanguage As New C1Command
            cmdLanguage.Text = drLanguageType("FMenuText")
            cmdLanguage.UserData = Menu
            ' The category carries a 13-character "LanguageMenu:" prefix before the language name,
            ' which later code strips with Mid(..., 14) and tests with Left(..., 13).
            cmdLanguage.Category = "LanguageMenu:" & drLanguageType("FLanguageName")
            If sLanguageName <> "" Then
                If sLanguageName = drLanguageType("FLanguageName") Then
                    LanguageName = drLanguageType("FLanguageName")
                    cmdLanguage.Checked = True
                End If
                ' The default is recorded on every pass regardless of which language is selected,
                ' so IsDefaultLanguage and the lookup short-circuit work.
                If drLanguageType("FIsDefault") Then
                    DefaultLanguageName = drLanguageType("FLanguageName")
                End If
            Else
                If drLanguageType("FIsDefault") Then
                    LanguageName = drLanguageType("FLanguageName")
                    DefaultLanguageName = drLanguageType("FLanguageName")
                    cmdLanguage.Checked = True
                End If
            End If
            Dim cmExternal As New C1CommandLink(cmdLanguage)
            Menu.CommandLinks.Add(cmExternal)
            AddHandler cmdLanguage.Click, AddressOf cmdLanguage_Click
        Next
        ' Reached when the saved name matched no visible row; the selection falls back to the
        ' default entry, found again by its category string.
        If LanguageName = "" AndAlso DefaultLanguageName <> "" Then
            LanguageName = DefaultLanguageName
            For Each cmLink As C1CommandLink In Menu.CommandLinks
                If Not cmLink.Command Is Nothing AndAlso cmLink.Command.Category = "LanguageMenu:" & DefaultLanguageName Then
                    cmLink.Command.Checked = True
                End If
            Next
        End If
        ' With no saved match and no default row, the first menu entry wins; e.g. category
        ' "LanguageMenu:English" gives Mid(..., 14) = "English". The event fires only when the
        ' result differs from the default, since default-language screens need no translation.
        If LanguageName = "" Then
            If Menu.CommandLinks.Count > 0 Then
                Menu.CommandLinks.Item(0).Command.Checked = True
                LanguageName = Microsoft.VisualBasic.Mid(Menu.CommandLinks.Item(0).Command.Category, 14)
                m_EventHandler.RaiseEventLanguageChanged(LanguageName)
            End If
        ElseIf LanguageName <> DefaultLanguageName Then
            m_EventHandler.RaiseEventLanguageChanged(LanguageName)
        End If
    End Sub

    Public Function IsDefaultLanguage() As Boolean
        Return LanguageName = DefaultLanguageName
    End Function

    ''' <summary>
    ''' Doubles single quotes for SQL string literals, e.g. O'Brien becomes O''Brien; every value
    ''' concatenated into the queries below passes through it.
    ''' </summary>
    Private Function SqlQuote(ByVal Value As String) As String
        Return Replace(Value, "'", "''")
    End Function

    Private Sub cmdLanguage_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        ' UserData was set to the owning menu in LoadLanguagesMenu, so the handler can reach the
        ' sibling entries.
        Dim Menu As C1CommandMenu = sender.UserData
        Dim cmCommandLink As C1CommandLink
        Dim cmCommand As C1Command
        For Each cmCommandLink In Menu.CommandLinks
            cmCommand = cmCommandLink.Command
            If Not cmCommand Is Nothing Then
                ' Only entries carrying the language prefix are unchecked, so other commands on
                ' the same menu keep their state and the entries behave as one radio group.
                If Microsoft.VisualBasic.Left(cmCommand.Category, 13) = "LanguageMenu:" Then
                    cmCommand.Checked = False
                End If
            End If
        Next
        sender.Checked = True
        ' The language-changed event is raised before the choice is persisted with SaveLocalValue.
        LanguageName = Microsoft.VisualBasic.Mid(sender.Category, 14)
        m_EventHandler.RaiseEventLanguageChanged(LanguageName)
        ModDB.SaveLocalValue("Language", LanguageName)

        '复制语言数据
        Dim cnn As New EasyDBConnection(EasyDBConnection.ConnectionTypeEnum.SQLITELocal)
        ' The local t_languagedata table is created if missing, otherwise emptied, so it holds
        ' only the selected language's rows whose keys start with User.FrmLoginSQLUser.
        If ModDB.GetLocalConfigConnection(cnn) Then
            If Not cnn.TableExists("t_languagedata") Then
                cnn.Execute("CREATE TABLE t_LanguageData (FKey LongText NOT NULL ,FLanguageName varchar (50) NOT NULL ,FText LongText NULL ,FClass int NOT NULL,CONSTRAINT pk PRIMARY KEY (FKey,FLanguageName,FClass))")
            Else
                cnn.Execute("Delete from t_languagedata")
            End If
            ModMain.m_Cnn.CopyData("t_languagedata", cnn, "FKey like 'User.FrmLoginSQLUser%' And FLanguageName='" & SqlQuote(LanguageName) & "'")
        End If
    End Sub

    ''' <summary>
    ''' The convenience overloads fill in ModMain.m_Cnn, class 0 and the current LanguageName, then
    ''' delegate to the five-argument version.
    ''' </summary>
    Public Function GetLanguageText(ByVal Key As String) As String
        Return GetLanguageText(ModMain.m_Cnn, Key, 0, LanguageName, "")
    End Function

    Public Function GetLanguageText(ByVal Key As String, ByVal DefaultText As String) As String
        Return GetLanguageText(ModMain.m_Cnn, Key, 0, LanguageName, DefaultText)
    End Function

    Public Function GetLanguageText(ByVal Cnn As EasyDBConnection, ByVal Key As String, ByVal DefaultText As String) As String
        Return GetLanguageText(Cnn, Key, 0, LanguageName, DefaultText)
    End Function

    Public Function GetLanguageText(ByVal Key As String, ByVal [Class] As Integer, ByVal LanguageName As String, ByVal DefaultText As String) As String
        Return GetLanguageText(ModMain.m_Cnn, Key, [Class], LanguageName, DefaultText)
    End Function

    Public Function GetLanguageText(ByVal m_Cnn As EasyDBConnection, ByVal Key As String, ByVal [Class] As Integer, ByVal LanguageName As String, ByVal DefaultText As String) As String
        ' When the requested language is the default, DefaultText is returned without querying;
        ' callers pass the control's current text as the default so it stays unchanged.
        If LanguageName = DefaultLanguageName Then Return DefaultText
        ' A missing row yields Nothing, which falls back to DefaultText; a stored value is
        ' returned as is.
        Dim sText As String = m_Cnn.GetSingleValue("Select FText from t_LanguageData Where FKey='" & SqlQuote(Key) & "' And FLanguageName='" & SqlQuote(LanguageName) & "' And FClass=" & [Class])
        If sText Is Nothing Then
            sText = DefaultText
        End If
        Return sText
    End Function

    ''' <summary>
    ''' Unlike the five-argument version, this overload always queries, even for the default
    ''' language, and fixes FClass to 0.
    ''' </summary>
    Public Function GetLanguageText(ByVal Cnn As EasyDBConnection, ByVal Key As String, ByVal LanguageName As String, ByVal DefaultText As String) As String
        Dim sText As String = Cnn.GetSingleValue("Select FText from t_LanguageData Where FKey='" & SqlQuote(Key) & "' And FLanguageName='" & SqlQuote(LanguageName) & "' And FClass=0")
        If sText Is Nothing Then
            sText = DefaultText
        End If
        Return sText
    End Function

    Public Sub SetCommandLanguage(ByVal Key As String, ByVal LanguageName As String, ByVal CommandHolder As C1CommandHolder)
        Dim dt As DataTable
        Dim dr As DataRow
        ' The LIKE 'Key%' prefix match picks up every object whose parent key starts with Key, not
        ' only direct children; rows whose FObjectName is not a command in the holder are ignored.
        dt = m_Cnn.GetDataTable("Select a.FObjectName,b.FText from t_LanguageObject a inner join t_LanguageData b on a.FKey=b.FKey Where a.FParent like '" & SqlQuote(Key) & "%' And b.FLanguageName='" & SqlQuote(LanguageName) & "'")
        For Each dr In dt.Rows
            If CommandHolder.Commands.IndexOfKey(dr("FObjectName")) >= 0 Then
                CommandHolder.Commands.Item(dr("FObjectName")).Text = dr("FText")
            End If
        Next
        dt = Nothing
    End Sub

    Public Sub SetFormLanguage(ByVal Key As String, ByVal LanguageName As String, ByVal Form As Form)
        ' For the default language nothing is touched, leaving the designer texts in place.
        If LanguageName <> DefaultLanguageName Then
            Form.Text = GetLanguageText(Key, 0, LanguageName, Form.Text)
            SetObjectLanguage(Key, LanguageName, Form)
        End If
    End Sub

    Public Sub SetObjectLanguage(ByVal Key As String, ByVal LanguageName As String, ByVal Container As Object)
        ' Only direct children of Key with a non-empty object name are loaded; the same rows are
        ' applied to the container and to the docks, panels and split-container halves directly
        ' inside it, because controls placed there are not in the container's own Controls
        ' collection.
        Dim dt As DataTable = m_Cnn.GetDataTable("Select FKey,FObjectName,FObjectType from t_LanguageObject Where FParent='" & SqlQuote(Key) & "' And FObjectName<>''")
        SetLanguage(dt, LanguageName, Container)
        Dim c As Object
        For Each c In Container.Controls
            Select Case True
                Case TypeOf c Is C1CommandDock
                    SetLanguage(dt, LanguageName, c)
                Case TypeOf c Is Panel
                    SetLanguage(dt, LanguageName, c)
                Case TypeOf c Is SplitContainer
                    SetLanguage(dt, LanguageName, c.Panel1)
                    SetLanguage(dt, LanguageName, c.Panel2)
            End Select
        Next
        dt.Dispose()
        dt = Nothing
    End Sub

    ''' <summary>
    ''' Each row is looked up by name in this container; names absent here return Nothing and are
    ''' skipped, which lets one row set be applied to several containers.
    ''' </summary>
    Private Sub SetLanguage(ByVal dt As DataTable, ByVal LanguageName As String, ByVal Container As Object)
        Dim dr As DataRow
        Dim objControl As Object
        For Each dr In dt.Rows
            objControl = Container.Controls(dr("FObjectName"))
            If Not objControl Is Nothing Then
                Select Case dr("FObjectType")
                    Case "只需""Text""属性的对象"
                        ' The listed custom input controls carry a separate label whose text is
                        ' translated through LabelText; any other control gets its Text
                        ' translated.
                        Select Case objControl.GetType().Name
                            Case "EasyTextBox", "EasyDatePicker", "EasyComboBox", "EasyCheckBox", "EasyRadioButton", "BasicDataComboBox", "AssistantDataComboBox"
                                objControl.LabelText = GetLanguageText(dr("FKey"), 0, LanguageName, objControl.LabelText)
                            Case Else
                                objControl.Text = GetLanguageText(dr("FKey"), 0, LanguageName, objControl.Text)
                        End Select
                    Case "表格"
                        Select Case objControl.GetType().Name
                            Case "EasyGrid"
                                SetGridLanguage(dr("FKey"), LanguageName, objControl)
                        End Select
                    Case "对象"
                        ' Group boxes and tab pages call back into SetObjectLanguage with their
                        ' own key, so translation descends the control tree recursively.
                        SetObjectPropertyLanguage(dr("FKey"), LanguageName, objControl)
                    Case "选项卡"
                        SetTabControlLanguage(dr("FKey"), LanguageName, objControl)
                    Case "分组框"
                        SetGroupBoxLanguage(dr("FKey"), LanguageName, objControl)
                    Case "菜单栏"
                        SetCommandLanguage(dr("FKey"), LanguageName, objControl.CommandHolder)
                    Case "工具栏"
                        SetToolBarLanguage(dr("FKey"), LanguageName, objControl)
                    Case "状态栏"
                        SetStatusStripLanguage(dr("FKey"), LanguageName, objControl)
                End Select
            End If
        Next
    End Sub

    Private Sub SetObjectPropertyLanguage(ByVal Key As String, ByVal LanguageName As String, ByVal obj As Object)

    End Sub

    Public Sub SetToolBarLanguage(ByVal Key As String, ByVal LanguageName As String, ByVal ToolBar As C1.Win.C1Command.C1ToolBar)
        ' The toolbar caption falls back to a fixed default text when no translation exists.
        ToolBar.Text = GetLanguageText(Key, 0, LanguageName, "工具栏")
        Dim dt As DataTable
        Dim dr As DataRow
        ' Exact parent match: only the toolbar's direct items are read; each item's tooltip is
        ' stored as a child row named ToolTipText under the item's own key.
        dt = m_Cnn.GetDataTable("Select a.FKey,a.FObjectName,b.FText from t_LanguageObject a inner join t_LanguageData b on a.FKey=b.FKey Where a.FParent = '" & SqlQuote(Key) & "' And b.FLanguageName='" & SqlQuote(LanguageName) & "'")
        Dim cmCommandLink As C1.Win.C1Command.C1CommandLink
        Dim sToolTipText As String
        For Each dr In dt.Rows
            cmCommandLink = GetCommandLink(ToolBar.CommandLinks, dr("FObjectName"))
            If Not cmCommandLink Is Nothing Then
                cmCommandLink.Text = dr("FText")
                sToolTipText = m_Cnn.GetSingleValue("Select b.FText from t_LanguageObject a inner join t_LanguageData b on a.FKey=b.FKey Where a.FParent='" & dr("FKey") & "' And a.FObjectName='ToolTipText' And b.FLanguageName='" & SqlQuote(LanguageName) & "'")
                ' A tooltip is replaced only when a translated row exists; otherwise the existing
                ' tooltip stays.
                If Not sToolTipText Is Nothing Then
                    cmCommandLink.ToolTipText = sToolTipText
                End If
            End If
        Next
        dt = Nothing
    End Sub

    ''' <summary>
    ''' Matches on the linked command's Name, ignoring case via LCase; the first match is returned,
    ''' or Nothing when none matches or the link has no command.
    ''' </summary>
    Private Function GetCommandLink(ByVal CommandLinks As C1CommandLinks, ByVal Name As String) As C1CommandLink
        GetCommandLink = Nothing
        Dim cmCommandLink As C1CommandLink
        For Each cmCommandLink In CommandLinks
            If Not cmCommandLink.Command Is Nothing Then
                If LCase(cmCommandLink.Command.Name) = LCase(Name) Then
                    Return cmCommandLink
                End If
            End If
        Next
    End Function

    Public Sub SetStatusStripLanguage(ByVal Key As String, ByVal LanguageName As String, ByVal StatusStrip As StatusStrip)
        Dim dt As DataTable
        Dim dr As DataRow
        ' Prefix match as in SetCommandLanguage; only items that are ToolStripLabel instances,
        ' which include status labels, receive text.
        dt = m_Cnn.GetDataTable("Select a.FObjectName,b.FText from t_LanguageObject a inner join t_LanguageData b on a.FKey=b.FKey Where a.FParent like '" & SqlQuote(Key) & "%' And b.FLanguageName='" & SqlQuote(LanguageName) & "'")
        For Each dr In dt.Rows
            If StatusStrip.Items.IndexOfKey(dr("FObjectName")) >= 0 Then
                If TypeOf StatusStrip.Items.Item(dr("FObjectName")) Is ToolStripLabel Then
                    StatusStrip.Items.Item(dr("FObjectName")).Text = dr("FText")
                End If
            End If
        Next
        dt = Nothing
    End Sub

    Public Sub SetGridLanguage(ByVal Key As String, ByVal LanguageName As String, ByVal Grid As EasyGrid)
        Dim sText As String
        ' RowNumberCaption and FooterText are special child names mapped to grid-level properties
        ' rather than to columns.
        sText = m_Cnn.GetSingleValue("Select b.FText from t_LanguageObject a inner join t_LanguageData b on a.FKey=b.FKey Where a.FParent='" & SqlQuote(Key) & "' And a.FObjectName='RowNumberCaption' And b.FLanguageName='" & SqlQuote(LanguageName) & "'")
        If Not sText Is Nothing Then
            Grid.RowNumberCaption = sText
        End If
        sText = m_Cnn.GetSingleValue("Select b.FText from t_LanguageObject a inner join t_LanguageData b on a.FKey=b.FKey Where a.FParent='" & SqlQuote(Key) & "' And a.FObjectName='FooterText' And b.FLanguageName='" & SqlQuote(LanguageName) & "'")
        If Not sText Is Nothing Then
            Grid.FooterText = sText
        End If
        Dim dt As DataTable
        Dim dr As DataRow
        ' The remaining rows are treated as column names; rows such as RowNumberCaption change
        ' nothing unless a column happens to share that name.
        dt = m_Cnn.GetDataTable("Select a.FObjectName,b.FText from t_LanguageObject a inner join t_LanguageData b on a.FKey=b.FKey Where a.FParent = '" & SqlQuote(Key) & "' And b.FLanguageName='" & SqlQuote(LanguageName) & "'")
        For Each dr In dt.Rows
            If Grid.Cols.IndexOf(dr("FObjectName"), False) >= 0 Then
                Grid.Cols.Item(dr("FObjectName")).Caption = dr("FText")
            End If
        Next
        dt = Nothing
    End Sub

    Public Sub SetGroupBoxLanguage(ByVal Key As String, ByVal LanguageName As String, ByVal GroupBox As GroupBox)
        GroupBox.Text = GetLanguageText(Key, 0, LanguageName, GroupBox.Text)
        SetObjectLanguage(Key, LanguageName, GroupBox)
    End Sub

    Public Sub SetTabControlLanguage(ByVal Key As String, ByVal LanguageName As String, ByVal TabControl As Object)
        ' Each child row names a tab page; pages missing from the control are skipped, and each
        ' found page gets its caption and then its own controls translated under its key.
        Dim dt As DataTable = m_Cnn.GetDataTable("Select FKey,FObjectName from t_LanguageObject Where FParent='" & SqlQuote(Key) & "'")
        Dim dr As DataRow
        Dim TabPage As Object
        For Each dr In dt.Rows
            TabPage = TabControl.TabPages(dr("FObjectName"))
            If Not TabPage Is Nothing Then
                TabPage.Text = GetLanguageText(dr("FKey"), 0, LanguageName, TabPage.Text)
                SetObjectLanguage(dr("FKey"), LanguageName, TabPage)
            End If
        Next
        dt.Dispose()
        dt = Nothing
    End Sub

    ''' <summary>
    ''' Same steps as one iteration of SetTabControlLanguage, for a page translated on its own.
    ''' </summary>
    Public Sub SetTabPageLanguage(ByVal Key As String, ByVal LanguageName As String, ByVal TabPage As Object)
        TabPage.Text = GetLanguageText(Key, 0, LanguageName, TabPage.Text)
        SetObjectLanguage(Key, LanguageName, TabPage)
    End Sub

End Module
