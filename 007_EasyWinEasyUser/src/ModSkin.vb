Imports C1.Win.C1Command

''' <summary>
''' The current skin and how it is applied to screens (skins are defined in the designer: t_skinproj, t_skindetail),
''' and the column schemes of the grids (t_gridstyleproj, t_gridstyleproj_col, edited in frmGridSet): which scheme
''' a grid uses is kept in the local settings store under "GridID[-Language]-ProjName".
''' </summary>
Module ModSkin

    Public Skin As Skin.Skin = NewSkin("Default")
    Public GridSetAutoPrivate As Boolean

    Private Class GridSetting
        Public GridID As String
        Public ProjName As String
        Public Menu As C1Command
        Public Flags() As Boolean
    End Class
    Private ReadOnly GridSettings As New Dictionary(Of EasyGrid, GridSetting)

    Private Function NewSkin(ByVal Name As String) As Skin.Skin
        Dim s As New Skin.Skin
        s.m_Name = Name
        Return s
    End Function

#Region " 皮肤 "
    '把皮肤用到窗体或容器及其中的控件
    Public Sub SetSkin(ByVal Container As Object, ByVal Skin As Skin.Skin)
        ' Returns at once when either argument is Nothing. A Form gets its back colour and then
        ' falls through to have its child controls visited. An EasyGrid, Button or C1CommandHolder
        ' is styled and the walk stops there, so controls inside it are not visited. A
        ' C1DockingTab is styled and its children are still walked.
        If Skin Is Nothing OrElse Container Is Nothing Then Exit Sub
        If TypeOf Container Is Form Then
            CType(Container, Form).BackColor = Skin.m_FormBackColor
        End If
        If TypeOf Container Is EasyGrid Then
            Skin.GridStyle.SetSkin(Container)
            Exit Sub
        End If
        If TypeOf Container Is C1DockingTab Then Skin.TabControlStyle.SetSkin(Container)
        If TypeOf Container Is Button Then
            Skin.ButtonStyle.SetSkin(Container)
            Exit Sub
        End If
        If TypeOf Container Is C1CommandHolder Then
            CType(Container, C1CommandHolder).LookAndFeel = Skin.m_CommandLookAndFeel
            Exit Sub
        End If
        If TypeOf Container Is Control Then
            ' Visits each direct child and then recurses into it. Tool and menu strips get the
            ' command back colour, and text boxes get the border style. The child itself then
            ' passes through the type checks above.
            For Each c As Control In CType(Container, Control).Controls
                If TypeOf c Is ToolStrip OrElse TypeOf c Is MenuStrip Then
                    c.BackColor = Skin.m_CommandBackColor
                ElseIf TypeOf c Is TextBox Then
                    CType(c, TextBox).BorderStyle = Skin.ControlBorderStyle
                End If
                SetSkin(c, Skin)
            Next
        End If
    End Sub

    '载入皮肤到菜单(t_skinproj 中可见的皮肤)
    Public Sub LoadSkinsMenu(ByVal Menu As C1CommandMenu)
        ' An empty stored value means the user never picked a skin, so the check marks below
        ' follow the FIsDefault column instead.
        Dim Current As String = ModDB.ReadLocalValue("Skin", "")
        For Each Row As DataRow In m_Cnn.GetDataTable("Select FProjName,FIsDefault from t_skinproj Where FVisible=1 Order by FIndex").Rows
            Dim cmd As New C1Command
            cmd.Text = Row("FProjName")
            ' The owning menu is kept on each command so that the click handler can reach the
            ' sibling skin items and uncheck them.
            cmd.UserData = Menu
            ' The 9-character "SkinMenu:" prefix marks skin items among the menu's other links.
            ' The click handler strips it with Mid(…, 10) to get the skin name back.
            cmd.Category = "SkinMenu:" & Row("FProjName")
            ' With a saved choice of "Blue", only the "Blue" row is checked. With no saved choice,
            ' every row whose FIsDefault is true is checked.
            cmd.Checked = IIf(Current <> "", Current = Row("FProjName"), CBool(Row("FIsDefault")))
            Menu.CommandLinks.Add(New C1CommandLink(cmd))
            AddHandler cmd.Click, AddressOf cmdSkin_Click
        Next
    End Sub

    Private Sub cmdSkin_Click(ByVal sender As Object, ByVal e As ClickEventArgs)
        ' sender is late-bound here; UserData holds the menu that LoadSkinsMenu stored on the
        ' command.
        Dim Menu As C1CommandMenu = sender.UserData
        For Each Link As C1CommandLink In Menu.CommandLinks
            ' Only links whose category starts with "SkinMenu:" are unchecked, so other commands
            ' in the same menu keep their state.
            If Link.Command IsNot Nothing AndAlso Microsoft.VisualBasic.Left(Link.Command.Category, 9) = "SkinMenu:" Then Link.Command.Checked = False
        Next
        sender.Checked = True
        ' "SkinMenu:Blue" yields "Blue". Save is True so the choice is written to the local
        ' settings store.
        LoadSkin(Mid(sender.Category, 10), True)
    End Sub

    ''' <summary>
    ''' Loads the named skin (empty: the default one, FIsDefault) from the database and makes it the current one;
    ''' Save keeps the choice in the local settings store. Without a database or skin the current skin stays.
    ''' </summary>
    Public Sub LoadSkin(ByVal SkinName As String, ByVal Save As Boolean)
        If m_Cnn Is Nothing Then Exit Sub
        Try
            ' An empty name resolves to the skin flagged FIsDefault=1. If none is flagged, the
            ' next line leaves the current skin as it is.
            If SkinName = "" Then SkinName = IsNullValue(m_Cnn.GetSingleValue("Select FProjName from t_skinproj Where FIsDefault=1"))
            If SkinName = "" Then Exit Sub
            Dim s As Skin.Skin = NewSkin(SkinName)
            ' The flag is cleared before reading rows, so a skin that has no IrisSkin row turns it
            ' off. A row with FTopic "IrisSkin" turns it on when its FKey is non-empty, and that
            ' row is not matched against the keys below.
            Global.Easy.Win.EasyUser.Skin.Skin.IrisSkinActive = False
            For Each Row As DataRow In GetRows("Select * from t_skindetail Where FProjName=@p0", SkinName)
                If Row("FTopic") = "IrisSkin" Then
                    Global.Easy.Win.EasyUser.Skin.Skin.IrisSkinActive = IsNullValue(Row("FKey")) <> ""
                    Continue For
                End If
                ' FKey picks which group of settings a row fills. Rows with other keys are
                ' ignored, and fields that no row sets keep NewSkin's values.
                Select Case Row("FKey")
                    Case "MainForm"
                        ' Columns guarded by IsDBNull are optional. Unguarded colour columns, such
                        ' as the first seven Grid values, raise an error when null. The Catch then
                        ' reports it and the previous skin stays current.
                        s.m_CommandLookAndFeel = Val(IsNullValue(Row("FIntValue1")))
                        If Not IsDBNull(Row("FIntValue2")) Then s.m_CommandBackColor = Color.FromArgb(Row("FIntValue2"))
                        If Not IsDBNull(Row("FIntValue3")) Then s.m_ContainerBackColor = Color.FromArgb(Row("FIntValue3"))
                        s.m_MainForm_TopBarImage = ImageOf(Row("FImageValue1"))
                        s.MainForm_MenuButtonImage = ImageOf(Row("FImageValue2"))
                        s.MainForm_MenuLeftBar = ImageOf(Row("FImageValue3"))
                    Case "Grid"
                        With s.GridStyle
                            .FixedBackColor = Color.FromArgb(Row("FIntValue1"))
                            .FixedForeColor = Color.FromArgb(Row("FIntValue2"))
                            .FooterBackColor = Color.FromArgb(Row("FIntValue3"))
                            .FooterForeColor = Color.FromArgb(Row("FIntValue4"))
                            .HighlightBackColor = Color.FromArgb(Row("FIntValue5"))
                            .EmptyAreaBackColor = Color.FromArgb(Row("FIntValue6"))
                            .AlternateBackColor = Color.FromArgb(Row("FIntValue7"))
                            If Not IsDBNull(Row("FIntValue8")) Then .HighlightForeColor = Color.FromArgb(Row("FIntValue8"))
                            If Not IsDBNull(Row("FIntValue9")) Then .AlternateForeColor = Color.FromArgb(Row("FIntValue9"))
                        End With
                    Case "Form"
                        s.m_FormBackColor = Color.FromArgb(Row("FIntValue1"))
                    Case "Button"
                        s.ButtonStyle.FlatStyle = Row("FIntValue1")
                        s.ButtonStyle.FlatAppearance_BorderColor = Color.FromArgb(Row("FIntValue2"))
                        s.ButtonStyle.FlatAppearance_MouseDownBackColor = Color.FromArgb(Row("FIntValue3"))
                        s.ButtonStyle.FlatAppearance_MouseOverBackColor = Color.FromArgb(Row("FIntValue4"))
                    Case "TabControl"
                        s.TabControlStyle.TabStyle = Row("FIntValue1")
                        s.TabControlStyle.HotTrack = Val(IsNullValue(Row("FIntValue2"))) = 1
                        s.TabControlStyle.SelectedTabBold = Val(IsNullValue(Row("FIntValue3"))) = 1
                    Case "ControlStyle"
                        s.ControlBorderStyle = Row("FIntValue1")
                        s.EditorFocusBackColor = Color.FromArgb(Row("FIntValue2"))
                    Case "LoginForm"
                        ' FIntValue1 = 1 sets m_FixedLogo and leaves the image unused. Otherwise
                        ' LogoImage is replaced only when FImageValue1 decodes to an image.
                        If Not IsDBNull(Row("FIntValue2")) Then ProgramNameForeColor = Color.FromArgb(Row("FIntValue2"))
                        If Val(IsNullValue(Row("FIntValue1"))) = 1 Then
                            m_FixedLogo = True
                        ElseIf ImageOf(Row("FImageValue1")) IsNot Nothing Then
                            LogoImage = ImageOf(Row("FImageValue1"))
                        End If
                End Select
            Next
            ' The new skin becomes current only after every row has been read, so an exception
            ' part-way leaves the old Skin object in place.
            Skin = s
            ' The choice is saved only after a successful load.
            If Save Then ModDB.SaveLocalValue("Skin", SkinName)
            ' Listeners receive the new skin so that open screens can reapply it, for example
            ' through SetSkin.
            m_EventHandler.RaiseEventSkinChanged(s)
        Catch ex As Exception
            MsgBox("读取皮肤出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
        End Try
    End Sub

    Private Function ImageOf(ByVal Value As Object) As Image
        ' Nothing, DBNull and a zero-length byte array all give Nothing.
        If Value Is Nothing OrElse IsDBNull(Value) OrElse CType(Value, Byte()).Length = 0 Then Return Nothing
        Try
            ' The MemoryStream is left open because Image.FromStream needs its stream for as long
            ' as the image lives. Bytes that are not an image give Nothing instead of an error.
            Return Image.FromStream(New IO.MemoryStream(CType(Value, Byte())))
        Catch
            Return Nothing
        End Try
    End Function

    Private Function GetRows(ByVal SQL As String, ByVal ParamArray Values() As Object) As DataRowCollection
        ' The command joins the connection's current connection and transaction, so reads made
        ' inside BeginTrans see uncommitted changes.
        Dim Command As Object = m_Cnn.NewCommand(SQL)
        Command.Connection = m_Cnn.Connection
        Command.Transaction = m_Cnn.Transaction
        For i As Integer = 0 To Values.Length - 1
            ' Values bind by position: the first becomes @p0, the second @p1, matching the
            ' placeholders in the SQL text.
            Command.Parameters.AddWithValue("@p" & i, Values(i))
        Next
        Dim Table As New DataTable
        Try
            Table.Load(Command.ExecuteReader())
        Finally
            ' Runs even when the reader fails. The connection is closed only in AlwaysClose mode
            ' and only when no transaction is open, since closing would end that transaction.
            If m_Cnn.ConnectionKeepType = EasyDBConnection.ConnectionKeepTypeEnum.AlwaysClose AndAlso Not m_Cnn.TransBegined Then m_Cnn.Close()
        End Try
        Return Table.Rows
    End Function
#End Region

#Region " 网格的列方案 "
    Private Function ProjKey(ByVal GridID As String) As String
        ' GridID "Orders" with LanguageName "EN" gives "Orders-EN-ProjName". With an empty
        ' language it gives "Orders-ProjName", so each language keeps its own choice.
        Return GridID & IIf(LanguageName <> "", "-" & LanguageName, "") & "-ProjName"
    End Function

    '网格当前使用的方案: "共享-名称" 或 "私有-名称"
    Private Function CurrentProj(ByVal GridID As String) As String
        Dim ProjName As String = ModDB.ReadLocalValue(ProjKey(GridID), "")
        ' With nothing stored, the grid uses the shared scheme whose name is the localized
        ' default-scheme text.
        If ProjName = "" Then ProjName = "共享-" & GetLanguageText("User.FrmGridSet.String3", "默认方案")
        ' Only applies to non-Admin users whose resolved scheme is shared ("共享" is the 2-character
        ' shared prefix). In that case a private scheme of this user for the same grid and
        ' language takes its place.
        If GridSetAutoPrivate AndAlso m_LoginUserName <> "Admin" AndAlso Microsoft.VisualBasic.Left(ProjName, 2) = "共享" Then
            Dim PrivateName As String = IsNullValue(GetValue(m_Cnn, "Select FProjName from t_gridstyleproj Where FGridID=@p0 And FUserID=@p1 And FLanguageName=@p2", GridID, m_LoginUserID, LanguageName & ""))
            If PrivateName <> "" Then ProjName = "私有-" & PrivateName
        End If
        Return ProjName
    End Function

    ''' <summary>
    ''' Applies the grid's scheme: the grid's own settings, then per column (found by field name) caption, visibility,
    ''' width, alignment, footers, format, colours and position, each as the Allow flags permit. CreateGridCols adds
    ''' the scheme's columns the grid lacks.
    ''' </summary>
    Public Sub ReadGridSetting(ByVal Grid As EasyGrid, ByVal GridID As String, ByVal CreateGridCols As Boolean, ByVal AllowSetColFooter As Boolean, ByVal AllowSetColCaption As Boolean, ByVal AllowSetColVisible As Boolean, ByVal AllowSetColFormat As Boolean, ByVal AllowSetColumnColor As Boolean, ByVal AllowMoveCol As Boolean)
        ' Each grid instance keeps one GridSetting, whichever of ReadGridSetting and
        ' LoadGridSettingMenu reaches it first.
        Dim Setting As GridSetting = Nothing
        If Not GridSettings.TryGetValue(Grid, Setting) Then
            Setting = New GridSetting
            GridSettings(Grid) = Setting
        End If
        Setting.GridID = GridID
        ' The flags are recorded before the database check so that choosing a scheme from the menu
        ' later re-runs this method with the same permissions. Their order is fixed, and
        ' cmdGridProj_Click reads them back by index 0 to 6.
        Setting.Flags = New Boolean() {CreateGridCols, AllowSetColFooter, AllowSetColCaption, AllowSetColVisible, AllowSetColFormat, AllowSetColumnColor, AllowMoveCol}
        If m_Cnn Is Nothing Then Exit Sub
        Dim ProjName As String = CurrentProj(GridID)
        Setting.ProjName = ProjName
        ' Shared schemes are stored under FUserID 0 and private ones under the logged-in user's
        ' ID.
        Dim UserID As Integer = IIf(Microsoft.VisualBasic.Left(ProjName, 2) = "共享", 0, m_LoginUserID)
        Try
            ' Mid(ProjName, 4) drops the 2-character prefix and the dash, so "共享-Default" looks up
            ' FProjName "Default".
            Dim Proj As DataRowCollection = GetRows("Select * from t_gridstyleproj Where FGridID=@p0 And FProjName=@p1 And FUserID=@p2 And FLanguageName=@p3", GridID, Mid(ProjName, 4), UserID, LanguageName & "")
            ' An unknown scheme leaves the grid exactly as it was.
            If Proj.Count = 0 Then Exit Sub
            Dim p As DataRow = Proj(0)
            If Not IsDBNull(p("FRowNumberWidth")) Then Grid.RowNumberWidth = p("FRowNumberWidth")
            If Not IsDBNull(p("FFooterText")) Then Grid.FooterText = p("FFooterText")
            If Not IsDBNull(p("FAlternateBackColor")) Then Grid.AlternateBackColor = Color.FromArgb(p("FAlternateBackColor"))
            If Not IsDBNull(p("FAlternateForeColor")) Then Grid.AlternateForeColor = Color.FromArgb(p("FAlternateForeColor"))
            If Not IsDBNull(p("FFixedBackColor")) Then Grid.FixedBackColor = Color.FromArgb(p("FFixedBackColor"))
            If Not IsDBNull(p("FFixedForeColor")) Then Grid.FixedForeColor = Color.FromArgb(p("FFixedForeColor"))
            If Not IsDBNull(p("FFooterBackColor")) Then Grid.FooterBackColor = Color.FromArgb(p("FFooterBackColor"))
            If Not IsDBNull(p("FFooterForeColor")) Then Grid.FooterForeColor = Color.FromArgb(p("FFooterForeColor"))
            If Not IsDBNull(p("FHighLightBackColor")) Then Grid.HighlightBackColor = Color.FromArgb(p("FHighLightBackColor"))
            If Not IsDBNull(p("FHighLightForeColor")) Then Grid.HighlightForeColor = Color.FromArgb(p("FHighLightForeColor"))
            If Not IsDBNull(p("FEmptyAreaBackColor")) Then Grid.Styles.EmptyArea.BackColor = Color.FromArgb(p("FEmptyAreaBackColor"))
            If Not IsDBNull(p("FFrozenCols")) Then Grid.Cols.Frozen = p("FFrozenCols")
            If IsNullValue(p("FFont")) <> "" Then Grid.Font = New FontConverter().ConvertFromString(p("FFont"))
            If Not IsDBNull(p("FAutoSizeRows")) Then Grid.AutoSizeRowsHeight = CBool(p("FAutoSizeRows"))
            If Val(IsNullValue(p("FRowHeight"))) > 0 Then Grid.FlexGrid.Rows.MinSize = p("FRowHeight")
            If Not IsDBNull(p("FSubtotalPosition")) Then Grid.FlexGrid.SubtotalPosition = p("FSubtotalPosition")
            Dim SubtotalStyles() As String = Split(IsNullValue(p("FSubtotalStyles")), vbTab)
            ' Up to six tab-separated style strings fill FlexGrid styles 13 to 18; empty pieces
            ' are skipped. "A<tab><tab>B" sets style 13 from A and style 15 from B and leaves
            ' style 14 alone.
            For i As Integer = 0 To Math.Min(SubtotalStyles.Length, 6) - 1
                If SubtotalStyles(i) <> "" Then Grid.FlexGrid.Styles(13 + i).ParseString(SubtotalStyles(i))
            Next
            ' Always overwritten, so a scheme without a row expression clears any earlier one.
            Grid.DynamicStyles = IsNullValue(p("FDynamicRowStyleExpress"))
            ' 1 extends the last column, 2 extends columns generally, and 3 extends the column
            ' named in FExtendColName. Any other value changes nothing.
            Select Case Val(IsNullValue(p("FExtendCols")))
                Case 1 : Grid.ExtendLastCol = True
                Case 2 : Grid.ExtendCols(False) = True
                Case 3 : Grid.ExtendColName(False) = IsNullValue(p("FExtendColName"))
            End Select

            ' Position is the slot the next listed column should take. Columns are placed in
            ' FIndex order at the front, and grid columns the scheme does not list end up after
            ' them.
            Dim Position As Integer = 0
            For Each c As DataRow In GetRows("Select * from t_gridstyleproj_col Where FGridID=@p0 And FProjName=@p1 And FUserID=@p2 And FLanguageName=@p3 Order by FIndex", GridID, Mid(ProjName, 4), UserID, LanguageName & "")
                Dim Index As Integer = Grid.Cols.IndexOf(c("FFieldName"), False)
                ' A field the grid lacks is added only when CreateGridCols is true, using the
                ' field name as both Name and FieldName.
                If Index < 0 AndAlso CreateGridCols Then
                    Dim NewCol As EasyGrid.Column = Grid.Cols.Add()
                    NewCol.Name = c("FFieldName")
                    NewCol.FieldName = c("FFieldName")
                    Index = NewCol.Index
                End If
                ' Skipped columns do not advance Position, so they leave no gap in the ordering.
                If Index < 0 Then Continue For
                Dim Col As EasyGrid.Column = Grid.Cols.Item(Index)
                If AllowSetColCaption AndAlso IsNullValue(c("FCaption")) <> "" Then Col.Caption = c("FCaption")
                If AllowSetColVisible AndAlso Not IsDBNull(c("FVisible")) Then Col.Visible = CBool(c("FVisible"))
                ' Zero, negative or null widths keep the grid's current width.
                If Val(IsNullValue(c("FWidth"))) > 0 Then Col.Width = c("FWidth")
                If Not IsDBNull(c("FAlign")) Then Col.TextAlign = c("FAlign")
                If AllowSetColFooter Then
                    ' When footers are allowed, both are overwritten, so a null in the scheme
                    ' clears an existing footer.
                    Col.Footer1 = IsNullValue(c("FFooter1"))
                    Col.Footer2 = IsNullValue(c("FFooter2"))
                End If
                If AllowSetColFormat AndAlso IsNullValue(c("FFormat")) <> "" Then Col.Format = c("FFormat")
                If AllowSetColumnColor Then
                    ' EasyGrid column i is FlexGrid column i+1, the same mapping
                    ' SetGridDynamicStyle uses.
                    If Not IsDBNull(c("FBackColor")) Then Grid.FlexGrid.Cols(Index + 1).StyleNew.BackColor = Color.FromArgb(c("FBackColor"))
                    If Not IsDBNull(c("FForeColor")) Then Grid.FlexGrid.Cols(Index + 1).StyleNew.ForeColor = Color.FromArgb(c("FForeColor"))
                End If
                ' The column-level expression is read only when the table has that column, so
                ' tables without it still load.
                If c.Table.Columns.Contains("FDynamicCellStyleExpress") Then Col.DynamicStyles = IsNullValue(c("FDynamicCellStyleExpress"))
                ' Example: the grid holds A,B and the scheme lists B then A. B is found at 1 and
                ' moved to 0, then A is found at 1, which equals Position 1, so it stays.
                If AllowMoveCol AndAlso Index <> Position Then Grid.Cols.Move(Index, Position)
                Position += 1
            Next
            ' Row and cell expressions may have just changed, so every row is re-evaluated.
            SetGridDynamicStyle(Grid, -1)
            ' The viewer is refreshed with the scheme's descriptions when one is attached (see
            ' SetGridDynStyleDescViewer).
            If Grid.DynStyleDescViewer IsNot Nothing Then CType(Grid.DynStyleDescViewer, GridDynStyleDescViewer).ShowGridDynStyleDesc(GridID, ProjName)
        Catch ex As Exception
            MsgBox("读取网格方案出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
        End Try
    End Sub

    '保存网格的当前列宽、标题、显示和位置到当前方案
    Public Sub SaveGridSetting(ByVal Grid As EasyGrid, ByVal GridID As String)
        ' Saves into the same scheme ReadGridSetting would load, including a private scheme
        ' substituted by GridSetAutoPrivate.
        Dim ProjName As String = CurrentProj(GridID)
        Dim UserID As Integer = IIf(Microsoft.VisualBasic.Left(ProjName, 2) = "共享", 0, m_LoginUserID)
        Try
            ' The header insert, the delete and the column inserts commit together. Any error
            ' rolls all of them back.
            m_Cnn.BeginTrans()
            ' The header row is created only when missing, with FIndex 1 and the current frozen
            ' count. An existing header row is left unchanged.
            If Val(IsNullValue(GetValue(m_Cnn, "Select count(*) from t_gridstyleproj Where FGridID=@p0 And FProjName=@p1 And FUserID=@p2 And FLanguageName=@p3", GridID, Mid(ProjName, 4), UserID, LanguageName & ""))) = 0 Then
                Execute("Insert Into t_gridstyleproj(FUserID,FGridID,FProjName,FLanguageName,FIndex,FFrozenCols)Values(@p0,@p1,@p2,@p3,1,@p4)", UserID, GridID, Mid(ProjName, 4), LanguageName & "", Grid.Cols.Frozen)
            End If
            ' All of the scheme's column rows are replaced. Each current column is written with
            ' FIndex equal to its position, which is the order ReadGridSetting reads them in.
            Execute("Delete from t_gridstyleproj_col Where FGridID=@p0 And FProjName=@p1 And FUserID=@p2 And FLanguageName=@p3", GridID, Mid(ProjName, 4), UserID, LanguageName & "")
            For i As Integer = 0 To Grid.Cols.Count - 1
                Dim Col As EasyGrid.Column = Grid.Cols.Item(i)
                ' & "" turns Nothing into an empty string, and Visible is stored as 1 or 0. Column
                ' colours and cell expressions are not written here.
                Execute("Insert Into t_gridstyleproj_col(FUserID,FGridID,FProjName,FLanguageName,FIndex,FFieldName,FCaption,FVisible,FWidth,FAlign,FFooter1,FFooter2,FFormat)Values(@p0,@p1,@p2,@p3,@p4,@p5,@p6,@p7,@p8,@p9,@p10,@p11,@p12)", _
                        UserID, GridID, Mid(ProjName, 4), LanguageName & "", i, Col.Name, Col.Caption & "", IIf(Col.Visible, 1, 0), Col.Width, CInt(Col.TextAlign), Col.Footer1 & "", Col.Footer2 & "", Col.Format & "")
            Next
            m_Cnn.CommitTrans()
        Catch ex As Exception
            If m_Cnn.TransBegined Then m_Cnn.RollbackTrans()
            MsgBox("保存网格方案出错，信息：" & ex.Message, MsgBoxStyle.Exclamation, GetLanguageText("MsgBoxTitle", "提示"))
        End Try
    End Sub

    Private Sub Execute(ByVal SQL As String, ByVal ParamArray Values() As Object)
        Dim Paras As New EasyDBConnection.ParameterCollection
        For i As Integer = 0 To Values.Length - 1
            ' String values are sent as NVarChar and every other value as Int.
            Paras.Add("@p" & i, Values(i), IIf(TypeOf Values(i) Is String, System.Data.SqlDbType.NVarChar, System.Data.SqlDbType.Int))
        Next
        m_Cnn.Execute(SQL, Paras)
    End Sub

    '打开网格的列方案设置
    Public Sub GridSet(ByVal Grid As EasyGrid, ByVal GridID As String, ByVal AllowSetColFooter As Boolean, ByVal AllowSetColCaption As Boolean, ByVal AllowSetColVisible As Boolean, ByVal AllowSetColFormat As Boolean, ByVal AllowSetColumnColor As Boolean)
        Dim frm As New frmGridSet
        frm.SetGrid = Grid
        frm.GridID = GridID
        ' The form gets the raw stored scheme name, which may be empty, rather than the name
        ' CurrentProj resolves.
        frm.ProjName = ModDB.ReadLocalValue(ProjKey(GridID), "")
        frm.AllowSetColFooter = AllowSetColFooter
        frm.AllowSetColCaption = AllowSetColCaption
        frm.AllowSetColVisible = AllowSetColVisible
        frm.AllowSetColFormat = AllowSetColFormat
        frm.AllowSetColumnColor = AllowSetColumnColor
        ' Modal; the form is disposed as soon as it closes.
        frm.ShowDialog()
        frm.Dispose()
    End Sub

    '在命令菜单中列出网格的方案和设置命令
    Public Sub LoadGridSettingMenu(ByVal cmdGridSet As C1Command, ByVal Grid As EasyGrid, ByVal GridID As String, ByVal ClearMenu As Boolean)
        Dim Setting As GridSetting = Nothing
        If Not GridSettings.TryGetValue(Grid, Setting) Then
            Setting = New GridSetting
            ' A grid that ReadGridSetting has not seen yet gets default flags: no column creation,
            ' and every other setting allowed.
            Setting.Flags = New Boolean() {False, True, True, True, True, True, True}
            GridSettings(Grid) = Setting
        End If
        Setting.GridID = GridID
        ' The command is remembered so that ReloadGridSettingMenu can rebuild this menu. A command
        ' that is not a menu is still recorded, but no items are listed for it.
        Setting.Menu = cmdGridSet
        If Not TypeOf cmdGridSet Is C1CommandMenu Then Exit Sub
        Dim Menu As C1CommandMenu = cmdGridSet
        If ClearMenu Then Menu.CommandLinks.Clear()
        ' Walks backwards so that RemoveAt does not shift links not yet visited. Only scheme items
        ' (prefix "GridProj:") are removed.
        For i As Integer = Menu.CommandLinks.Count - 1 To 0 Step -1
            If Menu.CommandLinks(i).Command IsNot Nothing AndAlso Microsoft.VisualBasic.Left(Menu.CommandLinks(i).Command.Category, 9) = "GridProj:" Then Menu.CommandLinks.RemoveAt(i)
        Next
        If m_Cnn Is Nothing Then Exit Sub
        Dim Current As String = CurrentProj(GridID)
        ' Lists the shared schemes (FUserID 0) and this user's private ones for the grid and
        ' language, shared first, each group in FIndex order.
        For Each Row As DataRow In GetRows("Select FUserID,FProjName from t_gridstyleproj Where FGridID=@p0 And (FUserID=0 Or FUserID=@p1) And FLanguageName=@p2 Order by FUserID,FIndex", GridID, m_LoginUserID, LanguageName & "")
            ' Built in the same "共享-/私有-name" form that CurrentProj returns, so the comparison
            ' below checks the scheme in use.
            Dim Value As String = IIf(Row("FUserID") = 0, "共享-", "私有-") & Row("FProjName")
            Dim cmd As New C1Command
            ' The visible text uses localized prefixes, while Category keeps the fixed prefix that
            ' gets stored and compared.
            cmd.Text = IIf(Row("FUserID") = 0, GetLanguageText("User.FrmGridSet.Public", "共享"), GetLanguageText("User.FrmGridSet.Private", "私有")) & "-" & Row("FProjName")
            cmd.Category = "GridProj:" & Value
            cmd.Checked = Value = Current
            cmd.UserData = Grid
            Menu.CommandLinks.Add(New C1CommandLink(cmd))
            AddHandler cmd.Click, AddressOf cmdGridProj_Click
        Next
    End Sub

    Private Sub cmdGridProj_Click(ByVal sender As Object, ByVal e As ClickEventArgs)
        Dim Grid As EasyGrid = sender.UserData
        Dim Setting As GridSetting = GridSettings(Grid)
        ' "GridProj:共享-Default" stores "共享-Default" as the grid's chosen scheme.
        ModDB.SaveLocalValue(ProjKey(Setting.GridID), Mid(sender.Category, 10))
        ' The menu is rebuilt first so that the check mark moves to the new scheme. The scheme is
        ' then applied with the flags saved by the last ReadGridSetting or LoadGridSettingMenu.
        ReloadGridSettingMenu(Grid, Setting.GridID)
        ReadGridSetting(Grid, Setting.GridID, Setting.Flags(0), Setting.Flags(1), Setting.Flags(2), Setting.Flags(3), Setting.Flags(4), Setting.Flags(5), Setting.Flags(6))
    End Sub

    '方案改变后重新载入网格的方案菜单
    Public Sub ReloadGridSettingMenu(ByVal Grid As EasyGrid, ByVal GridID As String)
        Dim Setting As GridSetting = Nothing
        ' Does nothing for grids whose menu was never registered through LoadGridSettingMenu.
        If GridSettings.TryGetValue(Grid, Setting) AndAlso Setting.Menu IsNot Nothing Then LoadGridSettingMenu(Setting.Menu, Grid, GridID, False)
    End Sub

    ''' <summary>
    ''' Applies the dynamic styles to one row (or, with -1, every row): the grid's and each column's expression is
    ''' tab-separated triples (condition, description, style string); where the condition holds for the row, the
    ''' style is given to the row, or to the column's cell.
    ''' </summary>
    Public Sub SetGridDynamicStyle(ByVal Grid As EasyGrid, ByVal Row As Integer)
        ' Row -1 covers rows 0 to Rows.Count-1; Row 5 covers only row 5.
        Dim FirstRow As Integer = IIf(Row < 0, 0, Row)
        Dim LastRow As Integer = IIf(Row < 0, Grid.Rows.Count - 1, Row)
        For r As Integer = FirstRow To LastRow
            ' The row expression is evaluated once per row and serves as the fallback for every
            ' cell in it.
            Dim RowStyle As C1.Win.C1FlexGrid.CellStyle = MatchStyle(Grid, Grid.DynamicStyles, r, "Row")
            For c As Integer = 0 To Grid.Cols.Count - 1
                Dim CellStyle As C1.Win.C1FlexGrid.CellStyle = MatchStyle(Grid, Grid.Cols.Item(c).DynamicStyles, r, "Col" & c)
                ' A matching cell expression wins over the row style for that cell.
                If CellStyle Is Nothing Then CellStyle = RowStyle
                ' Row r sits below the fixed header rows, and EasyGrid column c is FlexGrid column
                ' c+1.
                Grid.FlexGrid.SetCellStyle(Grid.FlexGrid.Rows.Fixed + r, c + 1, CellStyle)
            Next
        Next
    End Sub

    Private Function MatchStyle(ByVal Grid As EasyGrid, ByVal Express As String, ByVal Row As Integer, ByVal Key As String) As C1.Win.C1FlexGrid.CellStyle
        If Express = "" Then Return Nothing
        ' Band steps over triples. With "A<tab>B<tab>C<tab>D<tab>E<tab>F", Band 1 tests A and uses
        ' C, and Band 4 tests D and uses F. The first condition that is true wins, and later
        ' triples are not tested.
        For Band As Integer = 1 To EasyFC.GetSubStringN(Express, vbTab) Step 3
            Dim Condition As String = EasyFC.GetSubString(Express, vbTab, Band)
            If Condition = "" Then Continue For
            Dim Value As Object = Nothing
            Try
                ' A condition that fails to evaluate counts as not matching.
                Value = Grid.Evaluate(Condition, Row)
            Catch
            End Try
            If Value IsNot Nothing AndAlso Not IsDBNull(Value) AndAlso CBool(Value) Then
                ' The name is unique per key and triple, e.g. "DynStyle_Col2_4", so repeated calls
                ' reuse one named style instead of adding a new one each time.
                Dim Name As String = "DynStyle_" & Key & "_" & Band
                Dim S As C1.Win.C1FlexGrid.CellStyle = Grid.FlexGrid.Styles(Name)
                If S Is Nothing Then S = Grid.FlexGrid.Styles.Add(Name)
                ' The style string is parsed again on every match, so a changed expression takes
                ' effect on the next evaluation.
                S.ParseString(EasyFC.GetSubString(Express, vbTab, Band + 2))
                Return S
            End If
        Next
        Return Nothing
    End Function

    Public Sub SetGridDynStyleDescViewer(ByVal GridDynStyleDescViewer As GridDynStyleDescViewer, ByVal Grid As EasyGrid)
        Grid.DynStyleDescViewer = GridDynStyleDescViewer
        Dim Setting As GridSetting = Nothing
        ' If a scheme was already read for this grid, its descriptions show at once; otherwise
        ' ReadGridSetting shows them after loading.
        If GridSettings.TryGetValue(Grid, Setting) AndAlso Setting.ProjName <> "" Then GridDynStyleDescViewer.ShowGridDynStyleDesc(Setting.GridID, Setting.ProjName)
    End Sub

    '合计行样式(样式 13 至 18)，Tab 分隔，可直接放入 SQL 字符串
    Public Function GetSubtotalsStyle(ByVal Grid As EasyGrid, ByVal PreviewGridSubtotal As C1.Win.C1FlexGrid.C1FlexGrid) As String
        Dim Styles As New List(Of String)
        For i As Integer = 0 To 5
            ' Reads styles 13 to 18 from the preview grid, the same slots ReadGridSetting fills
            ' from FSubtotalStyles.
            Styles.Add(PreviewGridSubtotal.Styles(13 + i).BuildString())
        Next
        ' Tab-joined like the form ReadGridSetting splits. Single quotes are doubled so the text
        ' can sit inside a SQL string literal: a ' in a style becomes ''.
        Return Replace(Join(Styles.ToArray(), vbTab), "'", "''")
    End Function
#End Region

End Module
