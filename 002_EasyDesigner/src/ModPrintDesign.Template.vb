Imports System.Drawing
Imports System.Windows.Forms
Imports Easy.Win
Imports Easy.Win.Input

''' <summary>
''' Loading and saving a print format (t_pnt_form and t_pnt_ctl_label, _base, _image, _line,
''' _grid, _gridcol, each keyed by FClass, FParentID and FFormatID) into and out of a print
''' designer, in the layout the bill window's print preview (MiriBex LoadPrintTemplate) reads.
''' Page sizes and margins are millimetres; the objects' places are pixels of the page.
''' </summary>
Partial Module ModPrintDesign

    ''' <summary>
    ''' Placement columns shared by the field, label, picture, line and grid maps. Each pair is
    ''' column=property, and the visibility and print flags are kept in DB_ properties. The grid
    ''' column map does not build on it.
    ''' </summary>
    Private Const MapPlace As String = "FName=Name;FTop=Top;FLeft=Left;FWidth=Width;FHeight=Height;FFont=Font;FForeColor=ForeColor;FVisible=DB_Visible;FVisibleExpress=DB_VisibleExpress;FPrint=DB_Print"
    Private Const MapLabel As String = MapPlace & ";FText=Text;FTextAlign=TextAlign;FBorderStyle=BorderStyle"
    ''' <summary>
    ''' Fields also carry their caption settings, format, expression and bound field. Radio groups
    ''' keep their options in FColumnInfo.
    ''' </summary>
    Private Const MapBase As String = MapPlace & ";FMultiLine=MultiLine;FLabelText=LabelText;FShowLabel=ShowLabel;FLabelFont=LabelFont;FLabelForeColor=LabelForeColor;" & _
        "FFormat=Format;FDataType=DataType;FExpression=DB_Expression;FFieldName=DB_FieldName;FBorderStyle=BorderStyle;FTextAlign=TextAlign;FLabelAlign=LabelAlign;FColumnInfo=RadioButtonInfo"
    Private Const MapImage As String = MapPlace & ";FFieldName=DB_FieldName;FStoreType=DB_StoreType;FServerStorePath=DB_ServerStorePath;FSizeMode=SizeMode;FImage=StoreFileData;FBorderStyle=BorderStyle"
    Private Const MapLine As String = MapPlace & ";FLineStyle=LineStyle;FBorderWidth=BorderWidth;FBorderColor=BorderColor;FDashStyle=DashStyle;FBorderStyle=BorderStyle"
    ''' <summary>
    ''' FGridID, held in DB_GridID, is the key that ties a grid to its rows in t_pnt_ctl_gridcol.
    ''' </summary>
    Private Const MapGrid As String = MapPlace & ";FGridID=DB_GridID;FUpdateTableName=UpdateTableName;FSourceString=SourceString;FShowRowNumber=ShowRowNumber;FShowFooter=ShowFooter;FBorderStyle=BorderStyle"
    ''' <summary>
    ''' Grid columns have their own map without placement. FDataType goes to FieldType, and the
    ''' stored visibility goes to DB_Visible.
    ''' </summary>
    Private Const MapGridCol As String = "FFieldName=FieldName;FName=Name;FCaption=Caption;FWidth=Width;FVisible=DB_Visible;FDataType=FieldType;FFormat=Format;FExpression=Expression;" & _
        "FTextAlign=TextAlign;FFooter1=Footer1;FFooter2=Footer2;FHideZero=HideZero;FBackColor=BackColor;FForeColor=ForeColor"

    ''' <summary>
    ''' LoadTemplate reads these tables in this order, skipping t_pnt_ctl_gridcol because columns
    ''' are read per grid. SaveTemplate deletes rows from all six, and CreatePrintFormatTable
    ''' creates all six.
    ''' </summary>
    Public ReadOnly PrintCtlTables() As String = {"t_pnt_ctl_label", "t_pnt_ctl_base", "t_pnt_ctl_image", "t_pnt_ctl_line", "t_pnt_ctl_grid", "t_pnt_ctl_gridcol"}

    ''' <summary>
    ''' The key columns of a format and their values: class 3 (free templates) formats are known by
    ''' class and code, the others also by their parent (bill template, report or basic class).
    ''' </summary>
    Public Sub FormatKeys(ByVal FormatClass As Integer, ByVal ParentID As String, ByVal FormatID As String, ByRef KeyFields() As String, ByRef KeyValues() As Object)
        ' For example, class 3 with code "A01" is keyed by FClass=3 and FFormatID="A01". Class 0
        ' with parent "T1" and the same code adds FParentID="T1".
        If FormatClass = 3 Then
            KeyFields = New String() {"FClass", "FFormatID"}
            KeyValues = New Object() {FormatClass, FormatID}
        Else
            KeyFields = New String() {"FClass", "FParentID", "FFormatID"}
            ' Appending "" turns a Nothing parent into an empty string.
            KeyValues = New Object() {FormatClass, ParentID & "", FormatID}
        End If
    End Sub

    Public Function MMToPixel(ByVal mm As Double) As Integer
        ' Converts at 96 pixels per inch. For example, 210 mm gives 210 * 96 / 25.4 = 793.7, which
        ' CInt rounds to 794.
        Return CInt(mm * 96 / 25.4)
    End Function

    ''' <summary>
    ''' Loads the format into Form (a frmPrintDesigner): the page settings of t_pnt_form, then the
    ''' labels, fields, pictures, lines and grids.
    ''' </summary>
    Public Sub LoadTemplate(ByVal Form As Object, ByVal FormatClass As Integer, ByVal ParentID As String, ByVal FormatID As String, ByVal DB As EasyDBConnection)
        Dim KeyFields() As String = Nothing, KeyValues() As Object = Nothing
        FormatKeys(FormatClass, ParentID, FormatID, KeyFields, KeyValues)
        Dim Page As Control = Form.Page
        Page.Controls.Clear()
        Form.CtlRows.Clear()
        Form.FormatClass = FormatClass
        Form.ParentID = ParentID & ""
        Form.FormatID = FormatID
        ' Classes 0, 1 and 2 take the parent's name from the bill template, report or item class.
        ' Class 3 has no parent, so ParentName is left as it was.
        Select Case FormatClass
            Case 0 : Form.ParentName = GetValue(DB, "Select FTemplateName from t_m_form Where FTemplateID=@p0", ParentID & "") & ""
            Case 1 : Form.ParentName = GetValue(DB, "Select FReportName from t_r_main Where FReportID=@p0", ParentID & "") & ""
            Case 2 : Form.ParentName = GetValue(DB, "Select FName from t_ItemClass Where FItemClassID=@p0", ParentID & "") & ""
        End Select
        Dim dt As DataTable = GetTableKeys(DB, "Select * from t_pnt_form", KeyFields, KeyValues)
        ' When no t_pnt_form row exists, FormRow and the page settings keep the form's current
        ' values.
        If dt.Rows.Count > 0 Then
            Dim r As DataRow = dt.Rows(0)
            Form.FormRow = r
            Form.FormatName = r("FFormatName") & ""
            Form.PageName = r("FPageName") & ""
            Form.PageDirection = r("FPageDirection") & ""
            ' Val of an empty or null column gives 0.
            Form.PageWidth = Val(r("FPageWidth") & "")
            Form.PageHeight = Val(r("FPageHeight") & "")
            Form.PageCount = Val(r("FPageCount") & "")
            Form.MarginLeft = Val(r("FMarginLeft") & "")
            Form.MarginRight = Val(r("FMarginRight") & "")
            Form.MarginTop = Val(r("FMarginTop") & "")
            Form.MarginBottom = Val(r("FMarginBottom") & "")
        End If
        For Each t As String In PrintCtlTables
            If t = "t_pnt_ctl_gridcol" Then Continue For
            Dim rows As DataTable
            ' A table that cannot be read is skipped, so a database lacking one of the object
            ' tables still loads the rest.
            Try
                rows = GetTableKeys(DB, "Select * from " & t, KeyFields, KeyValues)
            Catch ex As Exception
                Continue For
            End Try
            For Each row As DataRow In rows.Rows
                Dim item As Control = Nothing
                Select Case t
                    Case "t_pnt_ctl_label"
                        Dim l As New EasyLabel
                        l.AutoSize = False
                        SetObjectFromRow(l, row, MapLabel)
                        item = l
                    Case "t_pnt_ctl_base"
                        ' When the FCtlClass column is absent or empty, NewPrintField's default
                        ' text box is used.
                        item = NewPrintField(IIf(row.Table.Columns.Contains("FCtlClass"), row("FCtlClass") & "", ""))
                        ' A print container takes only the placement columns. Its children are
                        ' attached later through their FParent.
                        If TypeOf item Is Easy.Win.Input.Panel Then
                            SetObjectFromRow(item, row, MapPlace)
                        Else
                            SetObjectFromRow(item, row, MapBase)
                        End If
                    Case "t_pnt_ctl_image"
                        Dim im As New EasyImage
                        SetObjectFromRow(im, row, MapImage)
                        If im.StoreFileData IsNot Nothing Then
                            Try
                                ' Picture bytes that are not a readable image leave the picture
                                ' empty while StoreFileData keeps the bytes.
                                im.Image = Image.FromStream(New IO.MemoryStream(im.StoreFileData))
                            Catch ex As Exception
                            End Try
                        End If
                        item = im
                    Case "t_pnt_ctl_line"
                        item = New Easy.Win.Input.Line
                        SetObjectFromRow(item, row, MapLine)
                    Case "t_pnt_ctl_grid"
                        Dim g As New Easy.Win.EasyGrid
                        g.AllowEditing = False
                        SetObjectFromRow(g, row, MapGrid)
                        ' Columns are matched by class, format code and grid id. The parent is
                        ' checked separately below, and only when the table has FParentID.
                        Dim cols As DataTable = GetTableKeys(DB, "Select * from t_pnt_ctl_gridcol", _
                            New String() {"FClass", "FFormatID", "FGridID"}, New Object() {FormatClass, FormatID, Val(row("FGridID") & "")})
                        ' Sorts by FIndex when that column exists. An empty sort keeps the table's
                        ' order.
                        Dim ColRows() As DataRow = cols.Select("", IIf(cols.Columns.Contains("FIndex"), "FIndex", ""))
                        For Each cr As DataRow In ColRows
                            If FormatClass <> 3 AndAlso cols.Columns.Contains("FParentID") AndAlso (cr("FParentID") & "") <> (ParentID & "") Then Continue For
                            Dim col As EasyGrid.Column = g.Cols.Add
                            SetObjectFromRow(col, cr, MapGridCol)
                            ' The column is always shown in the designer. The stored visibility
                            ' stays in DB_Visible through the map.
                            col.Visible = True
                            ' Columns are recorded in CtlRows like objects, so saving a column
                            ' starts from its loaded row.
                            Form.CtlRows(col) = cr
                        Next
                        item = g
                End Select
                If item Is Nothing Then Continue For
                ' Save writes the colour only for labels and panels; the other objects keep their own.
                If (TypeOf item Is EasyLabel OrElse TypeOf item Is Easy.Win.Input.Panel) AndAlso row.Table.Columns.Contains("FBackColor") AndAlso Not IsDBNull(row("FBackColor")) AndAlso Val(row("FBackColor") & "") <> -1 Then
                    item.BackColor = Color.FromArgb(row("FBackColor"))
                End If
                Form.CtlRows(item) = row
                Dim Container As Control = Nothing
                ' FParent names the container panel. When the column is missing, empty or matches
                ' no control, the object goes on the page.
                If row.Table.Columns.Contains("FParent") AndAlso (row("FParent") & "") <> "" Then Container = ModDesign.GetContainer(Page, row("FParent") & "")
                If Container Is Nothing Then Container = Page
                Container.Controls.Add(item)
                ModDesign.AttachDesignObject(item)
            Next
        Next
        ' Page size is applied only after all objects are placed, and Edited is cleared last so
        ' the loaded format starts unmodified.
        Form.ApplyPageSize()
        Form.Edited = False
    End Sub

    ''' <summary>
    ''' A print field of the given FCtlClass: a text box, check box, radio group, bar code, 2D code
    ''' or a print container (Panel).
    ''' </summary>
    Public Function NewPrintField(ByVal CtlClass As String) As Control
        ' Any other class, including "" and "TextBox", gives a text box.
        Select Case CtlClass
            Case "CheckBox" : Return New EasyCheckBox
            Case "RadioButton" : Return New EasyRadioButton
            Case "BarCode" : Return New BarCode
            Case "BarCode2" : Return New BarCode2
            Case "Panel" : Return New Easy.Win.Input.Panel
        End Select
        Return New EasyTextBox
    End Function

    ''' <summary>
    ''' Returns "" for controls that are not print fields, which lets SaveContainer tell base-table
    ''' fields from other objects.
    ''' </summary>
    Private Function PrintCtlClass(ByVal Obj As Object) As String
        Select Case True
            Case TypeOf Obj Is EasyCheckBox : Return "CheckBox"
            Case TypeOf Obj Is EasyRadioButton : Return "RadioButton"
            Case TypeOf Obj Is BarCode : Return "BarCode"
            Case TypeOf Obj Is BarCode2 : Return "BarCode2"
            Case TypeOf Obj Is Easy.Win.Input.Panel : Return "Panel"
            Case TypeOf Obj Is EasyTextBox : Return "TextBox"
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Writes the format into DB: the t_pnt_form row (updated or inserted), and, after removing the
    ''' old ones, one row per object. The caller runs it inside a transaction. Columns the tables do
    ''' not have are left out.
    ''' </summary>
    Public Sub SaveTemplate(ByVal Form As Object, ByVal DB As EasyDBConnection)
        Dim KeyFields() As String = Nothing, KeyValues() As Object = Nothing
        FormatKeys(Form.FormatClass, Form.ParentID, Form.FormatID, KeyFields, KeyValues)
        ' A format opened straight from 新建 has no FormRow yet: its columns (FVisible=1, FDefault)
        ' are read from the row 新建 inserted, so saving does not write them back as 0 and hide it.
        Dim Existing As DataTable = GetTableKeys(DB, "Select * from t_pnt_form", KeyFields, KeyValues)
        ' FormRow is the starting point when the designer has one. Otherwise the existing database
        ' row is used.
        Dim Source As DataRow = Form.FormRow
        If Source Is Nothing AndAlso Existing.Rows.Count > 0 Then Source = Existing.Rows(0)
        ' Copying into the empty schema keeps every stored column the designer does not set, and
        ' SetIf then writes only columns the table has.
        Dim FormRow As DataRow = CopyRow(Source, DB.GetDataTable("Select * from t_pnt_form Where 1=0"))
        SetIf(FormRow, "FClass", Form.FormatClass)
        SetIf(FormRow, "FFormatID", Form.FormatID)
        ' Class 3 formats are keyed without a parent, so FParentID is not written for them.
        If Form.FormatClass <> 3 Then SetIf(FormRow, "FParentID", Form.ParentID)
        SetIf(FormRow, "FFormatName", Form.FormatName)
        SetIf(FormRow, "FPageName", Form.PageName)
        SetIf(FormRow, "FPageDirection", Form.PageDirection)
        SetIf(FormRow, "FPageWidth", Form.PageWidth)
        SetIf(FormRow, "FPageHeight", Form.PageHeight)
        SetIf(FormRow, "FPageCount", Form.PageCount)
        SetIf(FormRow, "FMarginLeft", Form.MarginLeft)
        SetIf(FormRow, "FMarginRight", Form.MarginRight)
        SetIf(FormRow, "FMarginTop", Form.MarginTop)
        SetIf(FormRow, "FMarginBottom", Form.MarginBottom)
        ' The format row is updated when one already exists under the same keys, and inserted
        ' otherwise.
        If Existing.Rows.Count > 0 Then
            UpdateRowKeys(DB, "t_pnt_form", FormRow, KeyFields, KeyValues)
        Else
            InsertRow(DB, "t_pnt_form", FormRow)
        End If
        Dim Schemas As New Hashtable
        For Each t As String In PrintCtlTables
            ' Every object table is emptied for these keys before anything is written. Each
            ' table's empty schema is kept in Schemas for CopyRow.
            DeleteRowsKeys(DB, t, KeyFields, KeyValues)
            Schemas(t) = DB.GetDataTable("Select * from " & t & " Where 1=0")
        Next
        SaveContainer(Form, DB, Schemas, Form.Page, "")
    End Sub

    Private Sub SetIf(ByVal Row As DataRow, ByVal Col As String, ByVal Value As Object)
        ' Missing columns are skipped, and the value is converted to the column's data type by
        ' ToColumnValue.
        If Row.Table.Columns.Contains(Col) Then Row(Col) = ToColumnValue(Value, Row.Table.Columns(Col).DataType)
    End Sub

    Private Sub SaveContainer(ByVal Form As Object, ByVal DB As EasyDBConnection, ByVal Schemas As Hashtable, ByVal Container As Control, ByVal ParentName As String)
        Dim GridID As Integer = 0
        For Each Obj As Control In Container.Controls
            ' Selection handles and selection lines drawn by the designer are not saved.
            If TypeOf Obj Is Selector OrElse TypeOf Obj Is SelLine Then Continue For
            Dim Table As String, Map As String
            ' Checked in order: labels, grids, pictures and lines go to their own tables, panels
            ' and other print fields to t_pnt_ctl_base. Any other control is skipped.
            Select Case True
                Case TypeOf Obj Is EasyLabel : Table = "t_pnt_ctl_label" : Map = MapLabel
                Case TypeOf Obj Is Easy.Win.EasyGrid : Table = "t_pnt_ctl_grid" : Map = MapGrid
                Case TypeOf Obj Is EasyImage : Table = "t_pnt_ctl_image" : Map = MapImage
                Case TypeOf Obj Is Easy.Win.Input.Line : Table = "t_pnt_ctl_line" : Map = MapLine
                Case PrintCtlClass(Obj) = "Panel" : Table = "t_pnt_ctl_base" : Map = MapPlace
                Case PrintCtlClass(Obj) <> "" : Table = "t_pnt_ctl_base" : Map = MapBase
                Case Else : Continue For
            End Select
            Dim Row As DataRow = CopyRow(Form.CtlRows(Obj), Schemas(Table))
            SetRowFromObject(Row, Obj, Map)
            SetIf(Row, "FClass", Form.FormatClass)
            SetIf(Row, "FParentID", Form.ParentID)
            SetIf(Row, "FFormatID", Form.FormatID)
            SetIf(Row, "FParent", ParentName)
            SetIf(Row, "FCtlClass", PrintCtlClass(Obj))
            ' Only labels and panels store a back colour, which matches what LoadTemplate reads
            ' back.
            If TypeOf Obj Is EasyLabel OrElse TypeOf Obj Is Easy.Win.Input.Panel Then SetIf(Row, "FBackColor", Obj.BackColor.ToArgb)
            If TypeOf Obj Is Easy.Win.EasyGrid Then
                Dim Grid As Easy.Win.EasyGrid = Obj
                ' The grid's DB_GridID is written on the grid row and on each column row, so
                ' LoadTemplate can find the columns again.
                SetIf(Row, "FGridID", Grid.DB_GridID)
                For i As Integer = 0 To Grid.Cols.Count - 1
                    Dim ColRow As DataRow = CopyRow(Form.CtlRows(Grid.Cols(i)), Schemas("t_pnt_ctl_gridcol"))
                    SetRowFromObject(ColRow, Grid.Cols(i), MapGridCol)
                    SetIf(ColRow, "FClass", Form.FormatClass)
                    SetIf(ColRow, "FParentID", Form.ParentID)
                    SetIf(ColRow, "FFormatID", Form.FormatID)
                    SetIf(ColRow, "FGridID", Grid.DB_GridID)
                    ' FIndex records the column's position, and LoadTemplate sorts by it to
                    ' restore the order.
                    SetIf(ColRow, "FIndex", i)
                    InsertRow(DB, "t_pnt_ctl_gridcol", ColRow)
                Next
            End If
            InsertRow(DB, Table, Row)
            ' Objects inside a panel are saved with the panel's name as FParent, which
            ' LoadTemplate resolves through GetContainer.
            If TypeOf Obj Is Easy.Win.Input.Panel Then SaveContainer(Form, DB, Schemas, Obj, Obj.Name)
        Next
    End Sub

    ''' <summary>
    ''' Creates the tables of a print format in an empty database (the export file), with the columns
    ''' they have in this database (ModReportData.CreateTableLike).
    ''' </summary>
    Public Sub CreatePrintFormatTable(ByVal DB As EasyDBConnection)
        ' Creates the format table and then all six object tables in DB.
        ModReportData.CreateTableLike(DB, "t_pnt_form")
        For Each t As String In PrintCtlTables
            ModReportData.CreateTableLike(DB, t)
        Next
    End Sub

End Module
