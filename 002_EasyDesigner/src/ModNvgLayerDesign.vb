Imports System.Drawing
Imports System.Windows.Forms
Imports Easy.Win
Imports Easy.Win.Input

''' <summary>
''' Loading and saving a graphic navigation layer (t_menu_nvg_layer and its objects in
''' t_menu_nvg_layer_ctl) into and out of a layer designer, in the layout the main menu's
''' navigation panel (MainMenu.NavigationPanel) reads: command tiles (MenuCommandAction), labels,
''' pictures, lines, OA message grids and the containers (tab and split controls, marked by
''' FSizeMode -1). Rows of kinds the designer does not place are kept and saved unchanged.
''' </summary>
Module ModNvgLayerDesign

    Public PropForm As frmNvgLayerProperty

    ''' <summary>
    ''' Placement columns shared by every map below. Each pair is column=property, separated by
    ''' semicolons, and is passed to SetObjectFromRow on load and SetRowFromObject on save. FTag is
    ''' kept in the object's DB_Tag.
    ''' </summary>
    Private Const MapPlace As String = "FName=Name;FTop=Top;FLeft=Left;FWidth=Width;FHeight=Height;FTag=DB_Tag"
    ''' <summary>
    ''' Command tiles reuse several columns for their active-state look. FNavigateUrl holds
    ''' ActiveFont, FDashStyle ActiveForeColor, FBorderWidth ActiveBackColor, FSizeMode ActiveStyle
    ''' and FLineStyle ImageAlign. The tile's back colour is not in this map; it goes through
    ''' FBorderColor in LoadLayer and SaveContainer.
    ''' </summary>
    Private Const MapCommand As String = MapPlace & ";FAnchor=DB_Anchor;FText=UserText;FFont=Font;FNavigateUrl=ActiveFont;FForeColor=ForeColor;FDashStyle=ActiveForeColor;" & _
        "FBorderWidth=ActiveBackColor;FSizeMode=ActiveStyle;FImage=StoreFileData;FActiveImage=ActiveStoreFileData;FTextAlign=TextAlign;FLineStyle=ImageAlign;FActiveCommandID=ActiveCommandID"
    Private Const MapLabel As String = MapPlace & ";FText=Text;FFont=Font;FForeColor=ForeColor;FTextAlign=TextAlign;FNavigateUrl=DB_NavigateUrl;FBorderStyle=BorderStyle"
    Private Const MapImage As String = MapPlace & ";FBorderStyle=BorderStyle;FSizeMode=SizeMode;FImageUrl=DB_ImageUrl;FImage=StoreFileData;FNavigateUrl=DB_NavigateUrl"
    Private Const MapLine As String = MapPlace & ";FAnchor=DB_Anchor;FLineStyle=LineStyle;FDashStyle=DashStyle;FBorderColor=BorderColor;FBorderStyle=BorderStyle;FBorderWidth=BorderWidth"
    Private Const MapTab As String = MapPlace & ";FForeColor=ForeColor;FFont=Font"
    ''' <summary>
    ''' Split containers keep SplitterDistance in FLineStyle, Orientation in FTextAlign and
    ''' FixedPanel in FDashStyle.
    ''' </summary>
    Private Const MapSplit As String = MapPlace & ";FAnchor=DB_Anchor;FLineStyle=SplitterDistance;FBorderStyle=BorderStyle;FTextAlign=Orientation;FDashStyle=FixedPanel"
    ''' <summary>
    ''' A message grid stores its RefreshInterval in the FForeColor column.
    ''' </summary>
    Private Const MapTaskGrid As String = MapPlace & ";FForeColor=RefreshInterval"

    ''' <summary>
    ''' Any class not listed, including "", falls back to the placement columns only.
    ''' </summary>
    Private Function MapOf(ByVal CtlClass As String) As String
        Select Case CtlClass
            Case "MenuCommandAction" : Return MapCommand
            Case "Label" : Return MapLabel
            Case "Image" : Return MapImage
            Case "Line" : Return MapLine
            Case "TabControl" : Return MapTab
            Case "SplitContainer" : Return MapSplit
            Case "TaskMsgGrid" : Return MapTaskGrid
        End Select
        Return MapPlace
    End Function

    ''' <summary>
    ''' Returns "" for any control not listed, and SaveContainer skips such controls, so only these
    ''' kinds are written back.
    ''' </summary>
    Private Function CtlClassOf(ByVal Obj As Object) As String
        Select Case True
            Case TypeOf Obj Is MenuCommandAction : Return "MenuCommandAction"
            Case TypeOf Obj Is EasyLabel : Return "Label"
            Case TypeOf Obj Is EasyImage : Return "Image"
            Case TypeOf Obj Is Easy.Win.Input.Line : Return "Line"
            Case TypeOf Obj Is System.Windows.Forms.TabControl : Return "TabControl"
            Case TypeOf Obj Is System.Windows.Forms.SplitContainer : Return "SplitContainer"
            Case TypeOf Obj Is Easy.Win.OA.TaskMsgGrid : Return "TaskMsgGrid"
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Returns Nothing for an unknown FCtlClass, and LoadLayer then keeps the row untouched in
    ''' OtherRows.
    ''' </summary>
    Public Function NewLayerObject(ByVal CtlClass As String) As Control
        Select Case CtlClass
            Case "MenuCommandAction" : Return New MenuCommandAction
            Case "Label" : Return New EasyLabel
            Case "Image" : Return New EasyImage
            Case "Line" : Return New Easy.Win.Input.Line
            Case "TabControl" : Return New Easy.Win.Input.TabControl
            Case "SplitContainer" : Return New Easy.Win.Input.SplitContainer
            Case "TaskMsgGrid" : Return New Easy.Win.OA.TaskMsgGrid
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Loads layer LayerID into Form (a frmNvgLayerDesigner): the layer's settings, its containers,
    ''' then the other objects in the container their FParent names.
    ''' </summary>
    Public Sub LoadLayer(ByVal Form As Object, ByVal LayerID As String, ByVal DB As EasyDBConnection)
        Dim Page As Control = Form.Page
        ' The page, the object-to-row map and the kept rows are all cleared first, so loading into
        ' an open designer does not mix in objects of the previous layer.
        Page.Controls.Clear()
        Form.CtlRows.Clear()
        Form.OtherRows.Clear()
        Form.LayerID = LayerID
        Dim dt As DataTable = GetTable(DB, "Select * from t_menu_nvg_layer Where FLayerID=@p0", LayerID)
        ' When the layer has no row, FormRow, LayerName and ActiveNodeID keep whatever values the
        ' form already held.
        If dt.Rows.Count > 0 Then
            Form.FormRow = dt.Rows(0)
            ' Appending "" turns a DBNull column into an empty string.
            Form.LayerName = dt.Rows(0)("FLayerName") & ""
            Form.ActiveNodeID = dt.Rows(0)("FActiveNodeID") & ""
        End If
        Dim Rows As DataTable = GetTable(DB, "Select * from t_menu_nvg_layer_ctl Where FLayerID=@p0", LayerID)
        ' Containers first (FSizeMode -1), level by level from the page, then everything else.
        LoadContainers(Form, Rows, Page, "")
        For Each dr As DataRow In Rows.Rows
            ' Container rows were already placed by LoadContainers. A row marked -1 whose class is
            ' not a tab or split control is still loaded here as an ordinary object.
            If Val(dr("FSizeMode") & "") = -1 AndAlso (dr("FCtlClass") & "" = "TabControl" OrElse dr("FCtlClass") & "" = "SplitContainer") Then Continue For
            Dim Item As Control = Nothing
            ' A constructor that throws is treated like an unknown class, so the row is kept in
            ' OtherRows instead of being lost.
            Try
                Item = NewLayerObject(dr("FCtlClass") & "")
            Catch ex As Exception
            End Try
            If Item Is Nothing Then
                Form.OtherRows.Add(dr)
                Continue For
            End If
            SetObjectFromRow(Item, dr, MapOf(dr("FCtlClass") & ""))
            If TypeOf Item Is MenuCommandAction Then
                ' For command tiles, FBorderColor carries the back colour as an ARGB integer. Null
                ' or -1 leaves the tile's default colour.
                If Not IsDBNull(dr("FBorderColor")) AndAlso Val(dr("FBorderColor") & "") <> -1 Then Item.BackColor = Color.FromArgb(dr("FBorderColor"))
                Dim m As MenuCommandAction = Item
                ' Picture bytes loaded from FImage or FActiveImage are decoded into the displayed
                ' Image here.
                If m.StoreFileData IsNot Nothing Then m.Image = Image.FromStream(New IO.MemoryStream(m.StoreFileData))
            ElseIf TypeOf Item Is EasyImage Then
                Dim im As EasyImage = Item
                If im.StoreFileData IsNot Nothing Then im.Image = Image.FromStream(New IO.MemoryStream(im.StoreFileData))
            ElseIf Not IsDBNull(dr("FBackColor")) AndAlso Val(dr("FBackColor") & "") <> -1 AndAlso TypeOf Item Is EasyLabel Then
                Item.BackColor = Color.FromArgb(dr("FBackColor"))
            End If
            ' No container is passed here, so AddLoaded looks up the parent by the row's FParent
            ' name. Loading the containers first is what lets that lookup succeed.
            AddLoaded(Form, dr, Item)
        Next
        Form.Text = "图形导航层-" & Form.LayerID & "-" & Form.LayerName
        Form.Loaded = True
        ' Edited is cleared only after every object is added, so a freshly loaded layer starts
        ' unmodified.
        Form.Edited = False
    End Sub

    ''' <summary>
    ''' Recursive: each call places the container rows whose FParent equals ContainerName, where ""
    ''' means the page itself. Each new container then recurses into its own pages or panels. For
    ''' example, a split container named sp1 has panels named "sp1.1" and "sp1.2", and a row with
    ''' FParent "sp1.2" lands in the second panel.
    ''' </summary>
    Private Sub LoadContainers(ByVal Form As Object, ByVal Rows As DataTable, ByVal ParentObj As Control, ByVal ContainerName As String)
        For Each dr As DataRow In Rows.Rows
            If Val(dr("FSizeMode") & "") <> -1 OrElse (dr("FParent") & "") <> ContainerName Then Continue For
            Select Case dr("FCtlClass") & ""
                Case "TabControl"
                    Dim tc As New Easy.Win.Input.TabControl
                    SetObjectFromRow(tc, dr, MapTab)
                    ' FText lists the tab pages, split on tab characters. Each entry is
                    ' "Name;Text" or just "Name". For example, "p1;Sales" gives a page named p1
                    ' with the caption Sales, while "p2" gives page p2 with the caption p2.
                    For i As Integer = 1 To EasyFC.GetSubStringN(dr("FText") & "", vbTab)
                        Dim f As String = EasyFC.GetSubString(dr("FText") & "", vbTab, i)
                        Dim p As Integer = InStr(f, ";")
                        Dim tp As New C1.Win.C1Command.C1DockingTabPage
                        tp.Name = Strings.Left(f, IIf(p > 0, p - 1, Len(f)))
                        tp.Text = IIf(p > 0, Mid(f, p + 1), tp.Name)
                        tc.TabPages.Add(tp)
                    Next
                    ' The container is added to its parent before its pages are searched for
                    ' children.
                    AddLoaded(Form, dr, tc, ParentObj)
                    For Each tp As Control In tc.TabPages
                        LoadContainers(Form, Rows, tp, tp.Name)
                    Next
                Case "SplitContainer"
                    Dim sc As New Easy.Win.Input.SplitContainer
                    SetObjectFromRow(sc, dr, MapSplit)
                    ' The panel names are derived from the container name in the same ".1"/".2"
                    ' form that SaveContainer writes into FParent, so children find their panel
                    ' again after a reload.
                    sc.Panel1.Name = sc.Name & ".1"
                    sc.Panel2.Name = sc.Name & ".2"
                    AddLoaded(Form, dr, sc, ParentObj)
                    LoadContainers(Form, Rows, sc.Panel1, sc.Panel1.Name)
                    LoadContainers(Form, Rows, sc.Panel2, sc.Panel2.Name)
            End Select
        Next
    End Sub

    Private Sub AddLoaded(ByVal Form As Object, ByVal Row As DataRow, ByVal Item As Control, Optional ByVal Container As Control = Nothing)
        ' CtlRows maps each object to its source row, so saving can start from that row and keep
        ' the columns no map covers.
        Form.CtlRows(Item) = Row
        Dim Anchor As Integer = Val(Row("FAnchor") & "")
        ' FAnchor of 16 or more holds a dock style plus 16. For example, 21 gives 21 - 16 = 5
        ' (Fill). Smaller values stay with the mapped DB_Anchor property.
        If Anchor >= 16 Then Item.Dock = Anchor - 16
        If Container Is Nothing AndAlso (Row("FParent") & "") <> "" Then Container = ModDesign.GetContainer(Form.Page, Row("FParent") & "")
        ' A parent name that GetContainer cannot resolve puts the object on the page.
        If Container Is Nothing Then Container = Form.Page
        Container.Controls.Add(Item)
        ModDesign.AttachDesignObject(Item)
    End Sub

    ''' <summary>
    ''' Writes the layer into DB: its t_menu_nvg_layer row (updated, or inserted when missing) and,
    ''' after removing the old ones, one t_menu_nvg_layer_ctl row per object. The caller runs it
    ''' inside a transaction.
    ''' </summary>
    Public Sub SaveLayer(ByVal Form As Object, ByVal DB As EasyDBConnection)
        ' The "Where 1=0" select returns the table's columns with no rows. Copying FormRow into it
        ' keeps the layer columns this designer does not edit.
        Dim LayerRow As DataRow = CopyRow(Form.FormRow, DB.GetDataTable("Select * from t_menu_nvg_layer Where 1=0"))
        LayerRow("FLayerID") = Form.LayerID
        LayerRow("FLayerName") = Form.LayerName
        LayerRow("FActiveNodeID") = Form.ActiveNodeID & ""
        LayerRow("FModiDate") = Now
        ' FModifier is written only when the table has that column.
        If LayerRow.Table.Columns.Contains("FModifier") Then LayerRow("FModifier") = EasyUser.LoginUserName & ""
        If GetTable(DB, "Select FLayerID from t_menu_nvg_layer Where FLayerID=@p0", Form.LayerID).Rows.Count > 0 Then
            UpdateRow(DB, "t_menu_nvg_layer", LayerRow, "FLayerID", Form.LayerID)
        Else
            InsertRow(DB, "t_menu_nvg_layer", LayerRow)
        End If
        ' All object rows of the layer are deleted and written again. Objects come first, in tree
        ' order, and the kept rows follow.
        DeleteRows(DB, "t_menu_nvg_layer_ctl", "FLayerID", Form.LayerID)
        Dim Schema As DataTable = DB.GetDataTable("Select * from t_menu_nvg_layer_ctl Where 1=0")
        SaveContainer(Form, DB, Schema, Form.Page, "")
        ' Rows of kinds the designer did not place go back unchanged except for FLayerID.
        For Each dr As DataRow In Form.OtherRows
            Dim Row As DataRow = CopyRow(dr, Schema)
            Row("FLayerID") = Form.LayerID
            InsertRow(DB, "t_menu_nvg_layer_ctl", Row)
        Next
    End Sub

    ''' <summary>
    ''' Depth-first: each object's row is inserted before its children, and ParentName is "" for
    ''' objects directly on the page.
    ''' </summary>
    Private Sub SaveContainer(ByVal Form As Object, ByVal DB As EasyDBConnection, ByVal Schema As DataTable, ByVal Container As Control, ByVal ParentName As String)
        For Each Obj As Control In Container.Controls
            Dim CtlClass As String = CtlClassOf(Obj)
            If CtlClass = "" Then Continue For
            Dim Row As DataRow = CopyRow(Form.CtlRows(Obj), Schema)
            SetRowFromObject(Row, Obj, MapOf(CtlClass))
            Row("FLayerID") = Form.LayerID
            Row("FCtlClass") = CtlClass
            Row("FParent") = ParentName
            ' A docked object overrides FAnchor with Dock + 16. An undocked one keeps the value
            ' SetRowFromObject wrote from DB_Anchor.
            If Obj.Dock <> DockStyle.None Then Row("FAnchor") = Obj.Dock + 16
            Select Case CtlClass
                Case "MenuCommandAction"
                    ' The tile's back colour is saved as an ARGB integer in FBorderColor, which
                    ' LoadLayer reads back.
                    Row("FBorderColor") = Obj.BackColor.ToArgb
                Case "Label"
                    Row("FBackColor") = Obj.BackColor.ToArgb
                Case "TabControl"
                    ' -1 in FSizeMode marks the row as a container, and LoadContainers selects
                    ' container rows by that mark.
                    Row("FSizeMode") = -1
                    ' FText receives the page list that LoadContainers rebuilds the tab pages
                    ' from.
                    Row("FText") = ModDesign.GetTabPagesStr(Obj) & ""
                Case "SplitContainer"
                    Row("FSizeMode") = -1
            End Select
            InsertRow(DB, "t_menu_nvg_layer_ctl", Row)
            If TypeOf Obj Is System.Windows.Forms.TabControl Then
                ' Each tab page's name becomes the FParent of the objects on it.
                For Each tp As Control In Obj.Controls
                    SaveContainer(Form, DB, Schema, tp, tp.Name)
                Next
            ElseIf TypeOf Obj Is System.Windows.Forms.SplitContainer Then
                ' Objects in the panels are saved with FParent set to the container name plus ".1"
                ' or ".2", matching the panel names set on load.
                SaveContainer(Form, DB, Schema, CType(Obj, System.Windows.Forms.SplitContainer).Panel1, Obj.Name & ".1")
                SaveContainer(Form, DB, Schema, CType(Obj, System.Windows.Forms.SplitContainer).Panel2, Obj.Name & ".2")
            End If
        Next
    End Sub

End Module
