Imports System.Drawing
Imports System.Windows.Forms
Imports Easy.Win
Imports Easy.Win.Input

''' <summary>
''' Loading and saving a bill template (t_m_form and its control tables t_m_ctl_*) into and out
''' of a bill designer: every control row becomes a design object on the designer's Page, inside
''' the container its FParent names, and saving writes the objects back in the same layout the
''' bill window (MiriBex) reads. The row each object was loaded from is kept in the designer's
''' CtlRows, so the columns no property stands for (rights lists, flags) are saved unchanged.
''' </summary>
Partial Module ModBillDesign

    ''' <summary>
    ''' Each entry pairs a column of a control row (left of "=") with a property of the design
    ''' object (right), separated by semicolons. LoadTemplate hands a map to SetObjectFromRow and
    ''' SaveContainer hands the same map to SetRowFromObject, so one string drives both directions.
    ''' Renaming either side changes what is read and written for every stored template. MapPlace
    ''' holds position, size, dock/anchor and name, which every other map except MapGridCol builds
    ''' on.
    ''' </summary>
    Private Const MapPlace As String = "FTop=Top;FLeft=Left;FWidth=Width;FHeight=Height;FAnchor=DB_Anchor;FName=Name"
    ''' <summary>
    ''' MapBase holds the columns that the field controls stored in t_m_ctl_base have in common.
    ''' BaseMap picks a class map that appends to it. MapBase is also the fallback for any class
    ''' without a map of its own, such as Color.
    ''' </summary>
    Private Const MapBase As String = MapPlace & ";FFont=Font;FForeColor=ForeColor;FTabIndex=TabIndex;FLabelAlign=LabelAlign;FLabelFont=LabelFont;" & _
        "FLabelForeColor=LabelForeColor;FLabelText=LabelText;FShowLabel=ShowLabel;FBorderStyle=BorderStyle;FTextAlign=TextAlign;FDataType=DataType;" & _
        "FFieldName=DB_FieldName;FDBKey=DB_DBKey;FDefaultValue=DB_DefaultValue;FIsCopy=DB_IsCopy;FDescript=DB_Descript;FExpression=DB_Expression;" & _
        "FMustInput=DB_MustInput;FMustInputExpress=DB_MustInputExpress;FPrint=DB_Print;FVisible=DB_Visible;FVisibleExpress=DB_VisibleExpress;" & _
        "FEditable=DB_Editable;FEditableExpress=DB_EditableExpress;FRelationField=DB_RelationField;FSelActiveByField=DB_SelActiveByField;" & _
        "FSrcField=DB_SrcField;FSrcTable=DB_SrcTable;FUpdate=DB_Update;FValidationMessage=DB_ValidationMessage;FValidationString=DB_ValidationString;" & _
        "FProtect=DB_Protect;FFilter=DB_Filter;FFilterIndex=DB_FilterIndex;FFilterAttachFilter=DB_FilterAttachFilter;FFilterTempAttachFilter=DB_FilterTempAttachFilter"
    ''' <summary>
    ''' The generic columns FValue1, FValue2, FMultiLine and FComboAutoRowsHeight mean different
    ''' things per class. Here FValue1 is the text box's MaxLength and FComboAutoRowsHeight its
    ''' WordWrap. In the combo map FComboAutoRowsHeight is AutoRowsHeight; in the date and numeric
    ''' maps it is ShowDropDownButton. So what a column means depends on the row's FCtlClass.
    ''' </summary>
    Private Const MapTextBox As String = MapBase & ";FMultiLine=MultiLine;FEditMask=EditMask;FFormat=Format;FValue1=TextBox.MaxLength;FComboAutoRowsHeight=TextBox.WordWrap;FValue2=DB_TextStyle"
    ''' <summary>
    ''' FValidationString and FValidationMessage already appear in MapBase, mapped to
    ''' DB_ValidationString and DB_ValidationMessage. The combo map names them again, with
    ''' ValidationString and ValidationMessage, and keeps the user-side string in
    ''' FUserValidationString.
    ''' </summary>
    Private Const MapComboBox As String = MapBase & ";FMultiLine=MultiLine;FFormat=Format;FTextField=TextField;FValue1=TextBox.MaxLength;FOpenDropDownStyle=OpenDropDownStyle;" & _
        "FColumnInfo=ColumnInfo;FAttachFilter=DB_AttachFilter;FTempAttachFilter=DB_TempAttachFilter;FDynFixedAttachFilter=DB_DynFixedAttachFilter;" & _
        "FDynTempAttachFilter=DB_DynTempAttachFilter;FSourceString=SourceString;FValue2=DB_AutoReloadData;FComboAutoRowsHeight=AutoRowsHeight;" & _
        "FComboStyle=ComboStyle;FValidationString=ValidationString;FUserValidationString=DB_ValidationString;FValidationMessage=ValidationMessage;FDisplayField=DB_DisplayField"
    ''' <summary>
    ''' For a date picker, the FMultiLine column carries ShowUpDownButtons and FComboAutoRowsHeight
    ''' carries ShowDropDownButton.
    ''' </summary>
    Private Const MapDatePicker As String = MapBase & ";FFormat=Format;FMultiLine=ShowUpDownButtons;FComboAutoRowsHeight=ShowDropDownButton"
    ''' <summary>
    ''' For a check box, the caption text is kept in FColumnInfo.
    ''' </summary>
    Private Const MapCheckBox As String = MapBase & ";FColumnInfo=Text"
    ''' <summary>
    ''' For a radio button, FValue1 is the layout direction, FValue2 the empty-start flag and
    ''' FColumnInfo the list of choices.
    ''' </summary>
    Private Const MapRadioButton As String = MapBase & ";FValue1=RepeatDirection;FValue2=AllowInitEmpty;FColumnInfo=RadioButtonInfo"
    ''' <summary>
    ''' The numeric box shares the date picker's use of FMultiLine and FComboAutoRowsHeight, and
    ''' stores its step in FValue1.
    ''' </summary>
    Private Const MapNumericBox As String = MapBase & ";FEditMask=EditMask;FFormat=Format;FValue1=Increment;FMultiLine=ShowUpDownButtons;FComboAutoRowsHeight=ShowDropDownButton"
    ''' <summary>
    ''' The document control stores its storage settings in columns named for other purposes.
    ''' FEditorType is the store type, FTempAttachFilter the server path, FEditMask the file-name
    ''' field, and FMultiLine, FComboStyle and FComboAutoRowsHeight the encrypt, compress and
    ''' embedded-editor flags.
    ''' </summary>
    Private Const MapDocument As String = MapBase & ";FEditorType=DB_StoreType;FTempAttachFilter=DB_ServerStorePath;FEditMask=DB_UserFileNameStoreField;" & _
        "FFilterAttachFilter=Filter;FMultiLine=DB_Encrypt;FComboAutoRowsHeight=DB_EmbeddedEditor;FComboStyle=DB_Compress;FFormat=Format"
    ''' <summary>
    ''' Grids build on MapPlace rather than MapBase because a grid row has no single field.
    ''' FAllowUpdate and FRowHeight are absent here because they are encoded by hand in LoadTemplate
    ''' and SaveContainer.
    ''' </summary>
    Private Const MapGrid As String = MapPlace & ";FGridID=DB_GridID;FUpdateTableName=UpdateTableName;FSourceString=SourceString;FSourceFilter=DB_SourceFilter;" & _
        "FShowCaption=ShowCaption;FShowFooter=ShowFooter;FShowRowNumber=ShowRowNumber;FRowNumberColWidth=RowNumberWidth;FAutoSizeRows=AutoSizeRowsHeight;" & _
        "FTabIndex=TabIndex;FHideZero=HideZero;FBorderStyle=BorderStyle;FFont=Font;FEditableExpress=DB_EditableExpress;FAllowEmpty=DB_AllowEmpty;" & _
        "FMustInputExpress=DB_MustInputExpress;FActiveColBeginNew=DB_ActiveColBeginNew;FDescript=DB_Descript;FFilterField=DB_FilterField;FRelField=DB_RelField;" & _
        "FSelActiveBy=DB_SelActiveBy;FSelSourceString=DB_SelSourceString;FSelSrcAttachFilter=DB_SelSrcAttachFilter;FSelSrcTempAttachFilter=DB_SelSrcTempAttachFilter;" & _
        "FIsCopy=DB_IsCopy;FEditDefaultRows=DB_EditDefaultRows;FVisible=DB_Visible;FVisibleExpress=DB_VisibleExpress;FAllowEdit=DB_AllowEditing;" & _
        "FKeyActionEnter=DB_KeyActionEnter;FSelectionMode=SelectionMode;FProtect=DB_Protect;FFilter=DB_Filter;FFilterIndex=DB_FilterIndex;" & _
        "FrozenCols=Cols.Frozen;FRowNumberCaption=RowNumberCaption;FFooterText=FooterText"
    ''' <summary>
    ''' Grid columns have no place columns apart from FWidth. Their order lives in FIndex, which
    ''' SaveContainer writes as the column's position and LoadTemplate sorts by.
    ''' </summary>
    Private Const MapGridCol As String = "FCaption=Caption;FWidth=Width;FVisible=DB_Visible;FVisibleExpress=DB_VisibleExpress;FAllowEdit=DB_AllowEditing;" & _
        "FEditableExpress=DB_EditableExpress;FFooter1=Footer1;FFooter2=Footer2;FMustInput=MustInput;FMustInputExpress=DB_MustInputExpress;FBackColor=BackColor;" & _
        "FForeColor=ForeColor;FEditMask=EditMask;FDefaultValue=DefaultValue;FIsCopy=DB_IsCopy;FExpression=Expression;FFieldName=FieldName;FName=Name;" & _
        "FUpdate=Update;FDBKey=DBKey;FUnique=Unique;FHideZero=HideZero;FPrint=DB_Print;FSelActiveByField=DB_SelActiveByField;FSrcField=DB_SrcField;" & _
        "FSrcTable=DB_SrcTable;FRelationField=DB_RelationField;FDescript=DB_Descript;FSourceString=DB_SourceString;FAttachFilter=DB_AttachFilter;" & _
        "FTempAttachFilter=DB_TempAttachFilter;FDynFixedAttachFilter=DB_DynFixedAttachFilter;FDynTempAttachFilter=DB_DynTempAttachFilter;" & _
        "FAutoReloadData=DB_AutoReloadData;FEditorType=DB_EditorType;FFilterIndex=DB_FilterIndex;FFieldType=FieldType;FFormat=Format;FTextAlign=TextAlign;" & _
        "FValidationExpression=ValidationExpression;FValidationMessage=ValidationMessage;FUserValidationString=DB_ValidationString;FColumnInfo=DB_ColumnInfo;" & _
        "FOpenDropDownStyle=DB_OpenDropDownStyle;FDisplayField=DB_DisplayField;FProtect=DB_Protect;FFilter=DB_Filter;FFilterAttachFilter=DB_FilterAttachFilter;" & _
        "FFilterTempAttachFilter=DB_FilterTempAttachFilter;FFilterField=DB_FilterField"
    ''' <summary>
    ''' A label's back colour is not in the map. LoadTemplate sets it directly, and SaveContainer
    ''' writes it through the FBackColor column.
    ''' </summary>
    Private Const MapLabel As String = MapPlace & ";FFont=Font;FForeColor=ForeColor;FBorderStyle=BorderStyle;FText=Text;FTextAlign=TextAlign;FVisible=DB_Visible;" & _
        "FVisibleExpress=DB_VisibleExpress;FPrint=DB_Print;FNavigateUrl=DB_NavigateUrl"
    Private Const MapLine As String = MapPlace & ";FLineStyle=LineStyle;FDashStyle=DashStyle;FBorderColor=BorderColor;FBorderWidth=BorderWidth;FBorderStyle=BorderStyle;" & _
        "FVisible=DB_Visible;FVisibleExpress=DB_VisibleExpress;FPrint=DB_Print"
    ''' <summary>
    ''' FImage carries the button picture as bytes in StoreFileData. LoadTemplate decodes those
    ''' bytes into the Image shown in the designer.
    ''' </summary>
    Private Const MapButton As String = MapPlace & ";FCommandName=CommandName;FText=Text;FToolTipText=DB_ToolTipText;FTextImageRelation=TextImageRelation;" & _
        "FFlatStyle=FlatStyle;FFont=Font;FForeColor=ForeColor;FEnabled=DB_Enabled;FEnabledExpress=DB_EnabledExpress;FStateCommandName=DB_StateCommandName;" & _
        "FTag=DB_Tag;FVisible=DB_Visible;FVisibleExpress=DB_VisibleExpress;FTabIndex=TabIndex;FDescript=DB_Descript;FDoableUsers=DB_DoableUsers;FProtect=DB_Protect;FImage=StoreFileData"
    ''' <summary>
    ''' As for buttons, FImage holds the picture bytes in StoreFileData, which LoadTemplate turns
    ''' into the displayed Image.
    ''' </summary>
    Private Const MapImage As String = MapPlace & ";FFieldName=DB_FieldName;FSizeMode=DB_SizeMode;FMaxSize=MaxSize;FStoreType=DB_StoreType;" & _
        "FFileNameStoreField=DB_FileNameStoreField;FFileNameStoreType=DB_FileNameStoreType;FServerStorePath=DB_ServerStorePath;FNavigateUrl=DB_NavigateUrl;" & _
        "FImageUrl=DB_ImageUrl;FImage=StoreFileData;FBorderStyle=BorderStyle;FEditable=DB_Editable;FEditableExpress=DB_EditableExpress;FIsCopy=DB_IsCopy;" & _
        "FMustInput=DB_MustInput;FMustInputExpress=DB_MustInputExpress;FPrint=DB_Print;FProtect=DB_Protect;FRelationField=DB_RelationField;" & _
        "FSelActiveByField=DB_SelActiveByField;FSrcField=DB_SrcField;FSrcTable=DB_SrcTable;FUpdate=DB_Update;FVisible=DB_Visible;FVisibleExpress=DB_VisibleExpress;FDescript=DB_Descript"
    ''' <summary>
    ''' One map serves all four container kinds. What differs between them (pages, caption, border,
    ''' splitter) travels in FCtlClass and FTabPages, handled in LoadContainers and SaveContainer.
    ''' </summary>
    Private Const MapContainer As String = MapPlace & ";FForeColor=ForeColor;FFont=Font;FVisible=DB_Visible;FVisibleExpress=DB_VisibleExpress;FTabIndex=TabIndex;FScaleControlStyle=ScaleControlStyle"

    ''' <summary>
    ''' The tables a bill template is kept in, besides t_m_form.
    ''' </summary>
    Public ReadOnly TemplateCtlTables() As String = {"t_m_ctl_base", "t_m_ctl_label", "t_m_ctl_line", "t_m_ctl_image", "t_m_ctl_button", "t_m_ctl_grid", "t_m_ctl_gridcol", "t_m_ctl_tabControl"}

    ''' <summary>
    ''' The FCtlClass of a base control (t_m_ctl_base) and the control type it stands for.
    ''' </summary>
    Public Function NewBaseControl(ByVal CtlClass As String) As Control
        ' An unknown FCtlClass yields Nothing, and LoadTemplate then skips the row. Because
        ' SaveTemplate deletes every row of the template before writing the loaded objects, such
        ' rows do not survive a load-and-save.
        Select Case CtlClass
            Case "TextBox" : Return New EasyTextBox
            Case "ComboBox" : Return New EasyComboBox
            Case "DatePicker" : Return New EasyDatePicker
            Case "CheckBox" : Return New EasyCheckBox
            Case "RadioButton" : Return New EasyRadioButton
            Case "NumericBox" : Return New EasyNumericBox
            Case "Document" : Return New EasyDocument
            Case "Color" : Return New EasyColor
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' This is the inverse of NewBaseControl. SaveContainer treats an empty result as "not a base
    ''' control". The first matching TypeOf wins.
    ''' </summary>
    Public Function GetBaseCtlClass(ByVal Obj As Object) As String
        Select Case True
            Case TypeOf Obj Is EasyTextBox : Return "TextBox"
            Case TypeOf Obj Is EasyComboBox : Return "ComboBox"
            Case TypeOf Obj Is EasyDatePicker : Return "DatePicker"
            Case TypeOf Obj Is EasyCheckBox : Return "CheckBox"
            Case TypeOf Obj Is EasyRadioButton : Return "RadioButton"
            Case TypeOf Obj Is EasyNumericBox : Return "NumericBox"
            Case TypeOf Obj Is EasyDocument : Return "Document"
            Case TypeOf Obj Is EasyColor : Return "Color"
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Color has no case here, so it gets the plain MapBase, as any unlisted class does.
    ''' </summary>
    Private Function BaseMap(ByVal CtlClass As String) As String
        Select Case CtlClass
            Case "TextBox" : Return MapTextBox
            Case "ComboBox" : Return MapComboBox
            Case "DatePicker" : Return MapDatePicker
            Case "CheckBox" : Return MapCheckBox
            Case "RadioButton" : Return MapRadioButton
            Case "NumericBox" : Return MapNumericBox
            Case "Document" : Return MapDocument
        End Select
        Return MapBase
    End Function

    ''' <summary>
    ''' Loads template TemplateID into the designer Form (a frmBillDesigner or a window with the same
    ''' members): the t_m_form settings, then the containers, base controls, grids, images, lines,
    ''' buttons and labels, each in the container its FParent names.
    ''' </summary>
    Public Sub LoadTemplate(ByVal Form As Object, ByVal TemplateID As String, ByVal DB As EasyDBConnection)
        ' Form is used late-bound. It must expose Page, CtlRows, FormRow, TemplateID,
        ' TemplateName, TemplateClass, UpdateTableName, SourceString, Text and Edited.
        Dim Page As Control = Form.Page
        ' Layout stays suspended until ResumeLayout at the end, so adding many controls does not
        ' relayout the page each time.
        Page.SuspendLayout()
        Page.Controls.Clear()
        ' CtlRows maps each design object to the row it came from. Clearing it together with the
        ' page keeps stale rows from being copied into the next save.
        Form.CtlRows.Clear()
        Dim dt As DataTable = GetTable(DB, "Select * from t_m_form Where FTemplateID=@p0", TemplateID)
        If dt.Rows.Count > 0 Then
            Dim row As DataRow = dt.Rows(0)
            ' The whole row is kept so SaveTemplate can start from it and keep t_m_form columns
            ' the designer does not edit.
            Form.FormRow = row
            Form.TemplateID = row("FTemplateID") & ""
            Form.TemplateName = row("FTemplateName") & ""
            ' Val of an empty or null column gives 0, so a missing class reads as 0.
            Form.TemplateClass = Val(row("FClass") & "")
            Form.UpdateTableName = row("FUpdateTableName") & ""
            Form.SourceString = row("FSourceString") & ""
            ' -1 and 0 both mean "no colour stored", so the page keeps its own. Any other integer
            ' is read as ARGB, for example -1 is skipped while -16776961 gives opaque blue.
            If Not IsDBNull(row("FBackColor")) AndAlso row("FBackColor") <> -1 AndAlso row("FBackColor") <> 0 Then Page.BackColor = Color.FromArgb(row("FBackColor"))
            ' Width and height must both be positive before they are applied.
            Dim w As Integer = Val(row("FPageWidth") & ""), h As Integer = Val(row("FPageHeight") & "")
            ' CObj makes the call late-bound, because AutoScrollMinSize is not a member of
            ' Control.
            If w > 0 AndAlso h > 0 Then CObj(Page).AutoScrollMinSize = New Size(w, h)
        Else
            ' When there is no t_m_form row, the requested ID is still kept. SaveTemplate then
            ' finds no row and inserts one.
            Form.TemplateID = TemplateID
        End If
        Form.Text = "单据-" & Form.TemplateID & "-" & Form.TemplateName
        ' Containers must exist before any other control, because AddLoaded looks up each FParent
        ' among the already-added containers. An empty name stands for the page itself.
        LoadContainers(Form, DB, Page, "")

        ' Every other control table is read ordered by FParent, as the bill window reads it.
        For Each row As DataRow In GetTable(DB, "Select * from t_m_ctl_base Where FTemplateID=@p0 Order by FParent", TemplateID).Rows
            Dim item As Control = NewBaseControl(row("FCtlClass") & "")
            If item Is Nothing Then Continue For
            ' The row's own FCtlClass chooses the column map, so the generic columns are read with
            ' that class's meaning.
            SetObjectFromRow(item, row, BaseMap(row("FCtlClass") & ""))
            AddLoaded(Form, row, item)
        Next
        For Each row As DataRow In GetTable(DB, "Select * from t_m_ctl_grid Where FTemplateID=@p0 Order by FParent", TemplateID).Rows
            Dim item As New Easy.Win.EasyGrid
            SetObjectFromRow(item, row, MapGrid)
            ' FAllowUpdate packs two settings: 0 means no updates, and n > 0 means updates with
            ' Modification n - 1. For example, 3 gives AllowUpdate True and Modification 2.
            ' SaveContainer writes the same encoding back.
            If Val(row("FAllowUpdate") & "") > 0 Then
                item.AllowUpdate = True
                item.Modification = Val(row("FAllowUpdate") & "") - 1
            Else
                item.AllowUpdate = False
            End If
            ' A row height of 0 is what SaveContainer writes when rows size automatically, so only
            ' a positive value sets the minimum row height.
            If Val(row("FRowHeight") & "") > 0 Then item.FlexGrid.Rows.MinSize = row("FRowHeight")
            ' This is the live grid's editing switch. The stored editing setting is
            ' DB_AllowEditing, which comes through FAllowEdit in the map.
            item.AllowEditing = False
            ' Columns are read per grid ID and in FIndex order, so their position survives the
            ' round trip through SaveContainer.
            For Each colRow As DataRow In GetTable(DB, "Select * from t_m_ctl_gridcol Where FTemplateID=@p0 And FGridID=@p1 Order by FIndex", TemplateID, row("FGridID")).Rows
                Dim col As Easy.Win.EasyGrid.Column = item.Cols.Add
                SetObjectFromRow(col, colRow, MapGridCol)
                ' Hidden columns still show in the designer, so they can be chosen and edited.
                col.Visible = True
                ' Each column gets its own entry in CtlRows, so saving copies that column's
                ' unmapped columns.
                Form.CtlRows(col) = colRow
            Next
            AddLoaded(Form, row, item)
        Next
        For Each row As DataRow In GetTable(DB, "Select * from t_m_ctl_image Where FTemplateID=@p0 Order by FParent", TemplateID).Rows
            Dim item As New EasyImage
            SetObjectFromRow(item, row, MapImage)
            ' A fixed border is set after the map is applied, overriding the loaded border style,
            ' so the picture frame is visible while designing.
            item.BorderStyle = BorderStyle.FixedSingle
            If item.StoreFileData IsNot Nothing Then
                ' If the bytes are not a readable image, no picture is shown. StoreFileData keeps
                ' the bytes, so saving writes them back through FImage.
                Try
                    item.Image = Image.FromStream(New IO.MemoryStream(item.StoreFileData))
                Catch ex As Exception
                End Try
            End If
            AddLoaded(Form, row, item)
        Next
        For Each row As DataRow In GetTable(DB, "Select * from t_m_ctl_line Where FTemplateID=@p0 Order by FParent", TemplateID).Rows
            Dim item As New Easy.Win.Input.Line
            SetObjectFromRow(item, row, MapLine)
            AddLoaded(Form, row, item)
        Next
        For Each row As DataRow In GetTable(DB, "Select * from t_m_ctl_button Where FTemplateID=@p0 Order by FParent", TemplateID).Rows
            Dim item As New Easy.Win.Input.Button
            SetObjectFromRow(item, row, MapButton)
            If item.StoreFileData IsNot Nothing Then
                Try
                    item.Image = Image.FromStream(New IO.MemoryStream(item.StoreFileData))
                Catch ex As Exception
                End Try
            End If
            AddLoaded(Form, row, item)
        Next
        For Each row As DataRow In GetTable(DB, "Select * from t_m_ctl_label Where FTemplateID=@p0 Order by FParent", TemplateID).Rows
            Dim item As New EasyLabel
            SetObjectFromRow(item, row, MapLabel)
            ' Labels set their back colour here because AddLoaded skips labels. Any value except
            ' -1 is applied.
            If Not IsDBNull(row("FBackColor")) AndAlso row("FBackColor") <> -1 Then item.BackColor = Color.FromArgb(row("FBackColor"))
            AddLoaded(Form, row, item)
        Next
        Page.ResumeLayout()
        ' The template has just been loaded, so it starts as unchanged.
        Form.Edited = False
    End Sub

    ''' <summary>
    ''' Puts a loaded object into the container its FParent names, docks it when FAnchor holds a
    ''' dock style (16 and up), and makes it a design object.
    ''' </summary>
    Private Sub AddLoaded(ByVal Form As Object, ByVal Row As DataRow, ByVal Item As Control)
        ' The row is keyed by the object itself, which lets SaveContainer copy it back for that
        ' same object.
        Form.CtlRows(Item) = Row
        ' Not every control table has an FBackColor column. -1 means the control keeps its own
        ' colour. A colour the control rejects is ignored by the empty Catch.
        If Row.Table.Columns.Contains("FBackColor") AndAlso Not TypeOf Item Is EasyLabel Then
            If Not IsDBNull(Row("FBackColor")) AndAlso Row("FBackColor") <> -1 Then
                Try
                    Item.BackColor = Color.FromArgb(Row("FBackColor"))
                Catch ex As Exception
                End Try
            End If
        End If
        Dim Anchor As Integer = Val(Row("FAnchor") & "")
        ' Values of 16 and above hold DockStyle + 16. For example, 21 gives 5, which is
        ' DockStyle.Fill. Lower values are left to the map's FAnchor=DB_Anchor entry.
        If Anchor >= 16 Then Item.Dock = Anchor - 16
        Dim Container As Object = Nothing
        ' An empty FParent, or a name the lookup does not resolve, falls back to the page at the
        ' next line.
        If (Row("FParent") & "") <> "" Then Container = ModDesign.GetContainer(Form.Page, Row("FParent") & "")
        If Container Is Nothing Then Container = Form.Page
        Container.Controls.Add(Item)
        ' The object becomes a design object only after it sits in its container.
        ModDesign.AttachDesignObject(Item)
    End Sub

    ''' <summary>
    ''' The containers of one level (t_m_ctl_tabControl rows whose FParent is ContainerName), then
    ''' the containers inside each of them: 0 tab control (FTabPages "name;text" pages separated by
    ''' tabs), 1 group box (caption, optionally a tab and the back colour), 2 panel (FTabPages is the
    ''' border style), 3 split container (FForeColor is the splitter distance, FTabPages "border
    ''' style,orientation,fixed panel").
    ''' </summary>
    Private Sub LoadContainers(ByVal Form As Object, ByVal DB As EasyDBConnection, ByVal ParentObj As Control, ByVal ContainerName As String)
        ' Only the direct children of ContainerName are read; deeper levels come from the
        ' recursion at the end of the loop. Form.TemplateID has already been set by LoadTemplate.
        For Each dr As DataRow In GetTable(DB, "Select * from t_m_ctl_tabControl Where FTemplateID=@p0 And FParent=@p1", Form.TemplateID, ContainerName).Rows
            Dim Item As Control = Nothing
            Dim TabPages As String = dr("FTabPages") & ""
            Select Case Val(dr("FCtlClass") & "")
                Case 0
                    Dim tc As New Easy.Win.Input.TabControl
                    Item = tc
                    SetObjectFromRow(tc, dr, MapContainer)
                    ' Each tab-separated part is one page, written as "name;text", or just "name"
                    ' when the text equals the name. For example, "tpA;Main" + Tab + "tpB" gives
                    ' page tpA titled Main and page tpB titled tpB.
                    For i As Integer = 1 To EasyFC.GetSubStringN(TabPages, vbTab)
                        Dim f As String = EasyFC.GetSubString(TabPages, vbTab, i)
                        Dim p As Integer = InStr(f, ";")
                        Dim tp As New C1.Win.C1Command.C1DockingTabPage
                        tp.Name = Strings.Left(f, IIf(p > 0, p - 1, Len(f)))
                        tp.Text = IIf(p > 0, Mid(f, p + 1), tp.Name)
                        tc.TabPages.Add(tp)
                    Next
                Case 1
                    Dim gb As New Easy.Win.Input.GroupBox
                    Item = gb
                    SetObjectFromRow(gb, dr, MapContainer)
                    ' FTabPages holds the caption, optionally followed by a tab and an ARGB back
                    ' colour. For example, "Header" + Tab + "-16776961" gives caption Header on
                    ' blue.
                    Dim vp As Integer = InStr(TabPages, vbTab)
                    If vp > 0 Then
                        gb.Text = Strings.Left(TabPages, vp - 1)
                        gb.BackColor = Color.FromArgb(Val(Mid(TabPages, vp + 1)))
                    Else
                        gb.Text = TabPages
                    End If
                Case 2
                    Dim pn As New Easy.Win.Input.Panel
                    Item = pn
                    SetObjectFromRow(pn, dr, MapContainer)
                    ' For a panel, the whole FTabPages value is the border style number.
                    pn.BorderStyle = Val(TabPages)
                Case 3
                    Dim sc As New Easy.Win.Input.SplitContainer
                    Item = sc
                    SetObjectFromRow(sc, dr, MapContainer)
                    ' The panels are named after the split container plus ".1" or ".2". Children
                    ' saved with those FParent names then find their panel, and SaveContainer
                    ' writes the same names.
                    sc.Panel1.Name = sc.Name & ".1"
                    sc.Panel2.Name = sc.Name & ".2"
                    ' FTabPages "1,0,2" gives border 1 from Val, which stops at the first comma,
                    ' then orientation 0 from the second part and fixed panel 2 from the third.
                    sc.BorderStyle = Val(TabPages)
                    sc.Orientation = Val(EasyFC.GetSubString(TabPages, ",", 2))
                    sc.FixedPanel = Val(EasyFC.GetSubString(TabPages, ",", 3))
                    Try
                        ' The splitter distance is kept in FForeColor. A value the control refuses
                        ' for its current size is dropped by the empty Catch.
                        sc.SplitterDistance = Val(dr("FForeColor") & "")
                    Catch ex As Exception
                    End Try
            End Select
            ' An unknown FCtlClass yields no object, so the row and anything nested under it are
            ' not loaded.
            If Item Is Nothing Then Continue For
            Form.CtlRows(Item) = dr
            ' Group boxes are excluded here because their back colour travels in FTabPages.
            If Not IsDBNull(dr("FBackColor")) AndAlso dr("FBackColor") <> -1 AndAlso Not TypeOf Item Is Easy.Win.Input.GroupBox Then
                Item.BackColor = Color.FromArgb(dr("FBackColor"))
            End If
            ' The dock rule is the same as in AddLoaded: 16 and above means DockStyle + 16.
            If Val(dr("FAnchor") & "") >= 16 Then Item.Dock = Val(dr("FAnchor") & "") - 16
            ParentObj.Controls.Add(Item)
            ModDesign.AttachDesignObject(Item)
            ' Child containers are looked up under the names SaveContainer writes for them: each
            ' tab page's own name, the ".1" and ".2" panel names, or the container's own name.
            If TypeOf Item Is System.Windows.Forms.TabControl Then
                For Each tp As Control In Item.Controls
                    LoadContainers(Form, DB, tp, tp.Name)
                Next
            ElseIf TypeOf Item Is System.Windows.Forms.SplitContainer Then
                LoadContainers(Form, DB, CType(Item, System.Windows.Forms.SplitContainer).Panel1, Item.Name & ".1")
                LoadContainers(Form, DB, CType(Item, System.Windows.Forms.SplitContainer).Panel2, Item.Name & ".2")
            Else
                LoadContainers(Form, DB, Item, Item.Name)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the designer's template into DB: the t_m_form row (updated, or inserted when DB does
    ''' not hold it yet) and, after removing the old ones, one row per design object. The caller
    ''' runs it inside a transaction.
    ''' </summary>
    Public Sub SaveTemplate(ByVal Form As Object, ByVal DB As EasyDBConnection)
        Dim TemplateID As String = Form.TemplateID
        Dim Page As Control = Form.Page
        ' The row loaded into FormRow is copied onto an empty t_m_form table from this database
        ' ("Where 1=0" returns only the column layout). The columns set below overwrite the copy,
        ' and any others keep their loaded values.
        Dim FormRow As DataRow = CopyRow(Form.FormRow, DB.GetDataTable("Select * from t_m_form Where 1=0"))
        FormRow("FTemplateID") = TemplateID
        FormRow("FTemplateName") = Form.TemplateName
        FormRow("FUpdateTableName") = Form.UpdateTableName
        FormRow("FSourceString") = Form.SourceString & ""
        FormRow("FClass") = Form.TemplateClass
        ' The colour is written as ARGB. LoadTemplate ignores -1 and 0 when reading it back.
        FormRow("FBackColor") = Page.BackColor.ToArgb
        Dim sz As Size = CObj(Page).AutoScrollMinSize
        ' A zero page size leaves whatever the copied row held.
        If sz.Width > 0 Then FormRow("FPageWidth") = sz.Width
        If sz.Height > 0 Then FormRow("FPageHeight") = sz.Height
        FormRow("FModiDate") = Now
        ' This is an update-or-insert keyed on FTemplateID.
        If GetTable(DB, "Select FTemplateID from t_m_form Where FTemplateID=@p0", TemplateID).Rows.Count > 0 Then
            UpdateRow(DB, "t_m_form", FormRow, "FTemplateID", TemplateID)
        Else
            InsertRow(DB, "t_m_form", FormRow)
        End If
        Dim Schemas As New Hashtable
        For Each t As String In TemplateCtlTables
            ' Each control table is emptied for this template before anything is written, so
            ' objects deleted in the designer disappear. The layout of each table is cached under
            ' its lower-case name for CopyRow.
            DeleteRows(DB, t, "FTemplateID", TemplateID)
            Schemas(LCase(t)) = DB.GetDataTable("Select * from " & t & " Where 1=0")
        Next
        ' Writing starts at the page with parent name "", matching the root LoadContainers reads.
        SaveContainer(Form, DB, Schemas, Page, "")
        ' The commands window, once opened, holds the template's commands (t_m_Command).
        If Form.frmCmdMgr IsNot Nothing Then ModReportData.SaveGrid(Form.frmCmdMgr.Grid, DB, "FTemplateID=@P0", TemplateID)
    End Sub

    Private Sub SaveContainer(ByVal Form As Object, ByVal DB As EasyDBConnection, ByVal Schemas As Hashtable, ByVal Container As Control, ByVal ParentName As String)
        For Each Obj As Control In Container.Controls
            ' Selector and SelLine objects on the page are not written to any table.
            If TypeOf Obj Is Selector OrElse TypeOf Obj Is SelLine Then Continue For
            Dim Table As String = "", Map As String = ""
            ' The first true case wins. Base controls are tested first, and anything matching no
            ' case is not saved.
            Select Case True
                Case GetBaseCtlClass(Obj) <> ""
                    Table = "t_m_ctl_base" : Map = BaseMap(GetBaseCtlClass(Obj))
                Case TypeOf Obj Is Easy.Win.EasyGrid
                    Table = "t_m_ctl_grid" : Map = MapGrid
                Case TypeOf Obj Is EasyImage
                    Table = "t_m_ctl_image" : Map = MapImage
                Case TypeOf Obj Is Easy.Win.Input.Line
                    Table = "t_m_ctl_line" : Map = MapLine
                Case TypeOf Obj Is Easy.Win.Input.Button
                    Table = "t_m_ctl_button" : Map = MapButton
                Case TypeOf Obj Is EasyLabel
                    Table = "t_m_ctl_label" : Map = MapLabel
                Case TypeOf Obj Is System.Windows.Forms.TabControl, TypeOf Obj Is Easy.Win.Input.GroupBox, _
                     TypeOf Obj Is Easy.Win.Input.Panel, TypeOf Obj Is System.Windows.Forms.SplitContainer
                    Table = "t_m_ctl_tabControl" : Map = MapContainer
                Case Else
                    Continue For
            End Select
            ' Starting from the row the object was loaded from keeps columns that no map entry
            ' covers, such as rights lists and flags.
            Dim Row As DataRow = CopyRow(Form.CtlRows(Obj), Schemas(LCase(Table)))
            SetRowFromObject(Row, Obj, Map)
            Row("FTemplateID") = Form.TemplateID
            ' FParent is written only when the table has such a column.
            If Row.Table.Columns.Contains("FParent") Then Row("FParent") = ParentName
            ' Docking is stored as DockStyle + 16, for example DockStyle.Top (1) becomes 17.
            ' Undocked objects keep the FAnchor value that the map wrote.
            If Obj.Dock <> DockStyle.None Then Row("FAnchor") = Obj.Dock + 16
            If Row.Table.Columns.Contains("FBackColor") AndAlso Not TypeOf Obj Is Easy.Win.EasyGrid Then
                ' A colour equal to the type's default or to the parent's colour is stored as -1.
                ' Grids do not go through this.
                Row("FBackColor") = IIf(IsDefaultBackColor(Obj), -1, Obj.BackColor.ToArgb)
            End If
            Select Case Table
                Case "t_m_ctl_base"
                    Row("FCtlClass") = GetBaseCtlClass(Obj)
                    ' The bill window enables the field as FEnabled says; the designer shows no such
                    ' property, its objects are enabled.
                    Row("FEnabled") = IIf(Obj.Enabled, 1, 0)
                Case "t_m_ctl_grid"
                    Dim Grid As Easy.Win.EasyGrid = Obj
                    ' This is the inverse of the load encoding: Modification 2 with updates
                    ' allowed becomes 3, and no updates becomes 0.
                    Row("FAllowUpdate") = IIf(Grid.AllowUpdate, CInt(Grid.Modification) + 1, 0)
                    ' Auto-sized rows are stored as 0, which LoadTemplate reads as "no minimum
                    ' height".
                    Row("FRowHeight") = IIf(Grid.AutoSizeRowsHeight, 0, Grid.FlexGrid.Rows.MinSize)
                    For i As Integer = 0 To Grid.Cols.Count - 1
                        ' Each column row is copied from its loaded row and numbered by its
                        ' position i. FIndex restores the column order on the next load.
                        Dim ColRow As DataRow = CopyRow(Form.CtlRows(Grid.Cols(i)), Schemas("t_m_ctl_gridcol"))
                        SetRowFromObject(ColRow, Grid.Cols(i), MapGridCol)
                        ColRow("FTemplateID") = Form.TemplateID
                        ColRow("FGridID") = Grid.DB_GridID
                        ColRow("FIndex") = i
                        ColRow("FParent") = ParentName
                        InsertRow(DB, "t_m_ctl_gridcol", ColRow)
                    Next
                Case "t_m_ctl_tabControl"
                    If TypeOf Obj Is System.Windows.Forms.TabControl Then
                        Row("FCtlClass") = 0
                        ' The pages string written here is the one the tab-page loop in
                        ' LoadContainers parses.
                        Row("FTabPages") = ModDesign.GetTabPagesStr(Obj) & ""
                    ElseIf TypeOf Obj Is Easy.Win.Input.GroupBox Then
                        Row("FCtlClass") = 1
                        ' The colour part is added only when the colour is not the default, so a
                        ' plain group box stores just its caption.
                        Row("FTabPages") = Obj.Text & IIf(IsDefaultBackColor(Obj), "", vbTab & Obj.BackColor.ToArgb)
                    ElseIf TypeOf Obj Is Easy.Win.Input.Panel Then
                        Row("FCtlClass") = 2
                        Row("FTabPages") = CStr(CInt(CType(Obj, Easy.Win.Input.Panel).BorderStyle))
                    Else
                        Dim sc As System.Windows.Forms.SplitContainer = Obj
                        Row("FCtlClass") = 3
                        Row("FForeColor") = sc.SplitterDistance
                        ' The numbers are written in the order LoadContainers reads them: border,
                        ' orientation, fixed panel. The splitter distance goes into FForeColor.
                        Row("FTabPages") = CInt(sc.BorderStyle) & "," & CInt(sc.Orientation) & "," & CInt(sc.FixedPanel)
                    End If
            End Select
            ' The container's row is written before its children, which the recursion below saves
            ' with this container's name as FParent.
            InsertRow(DB, Table, Row)
            ' The names passed down are the ones LoadContainers looks up on reload: page names,
            ' the ".1" and ".2" panel names, or the container's own name.
            If TypeOf Obj Is System.Windows.Forms.TabControl Then
                For Each tp As Control In Obj.Controls
                    SaveContainer(Form, DB, Schemas, tp, tp.Name)
                Next
            ElseIf TypeOf Obj Is System.Windows.Forms.SplitContainer Then
                SaveContainer(Form, DB, Schemas, CType(Obj, System.Windows.Forms.SplitContainer).Panel1, Obj.Name & ".1")
                SaveContainer(Form, DB, Schemas, CType(Obj, System.Windows.Forms.SplitContainer).Panel2, Obj.Name & ".2")
            ElseIf Table = "t_m_ctl_tabControl" Then
                SaveContainer(Form, DB, Schemas, Obj, Obj.Name)
            End If
        Next
    End Sub

    ''' <summary>
    ''' This caches, per control type, the ARGB back colour a new instance of that type has.
    ''' </summary>
    Private DefaultBackColors As New Hashtable

    ''' <summary>
    ''' True when Obj has the back colour a new control of its type has, which is saved as -1 (the
    ''' bill window then keeps its own colour).
    ''' </summary>
    Private Function IsDefaultBackColor(ByVal Obj As Control) As Boolean
        Dim t As Type = Obj.GetType
        If Not DefaultBackColors.ContainsKey(t) Then
            Try
                ' One throwaway instance per type is created to read its colour. If a type cannot
                ' be created this way, the system control colour is used instead.
                Dim c As Control = Activator.CreateInstance(t)
                DefaultBackColors(t) = c.BackColor.ToArgb
                c.Dispose()
            Catch ex As Exception
                DefaultBackColors(t) = SystemColors.Control.ToArgb
            End Try
        End If
        ' A colour matching the parent's also counts as default, so a control that just shows its
        ' parent's colour is saved as -1.
        Return Obj.BackColor.ToArgb = DefaultBackColors(t) OrElse (Obj.Parent IsNot Nothing AndAlso Obj.BackColor.ToArgb = Obj.Parent.BackColor.ToArgb)
    End Function

    ''' <summary>
    ''' Creates the tables of a bill template, as the designer saves them, in an empty database
    ''' (the export file): the column layout of each table is taken from this database.
    ''' </summary>
    Public Sub CreateBillTemplateTable(ByVal DB As EasyDBConnection)
        ' Besides t_m_form and the control tables, this list covers the commands, script, table
        ' and field definitions, and grid style tables.
        For Each t As String In New String() {"t_m_form", "t_m_ctl_base", "t_m_ctl_label", "t_m_ctl_line", "t_m_ctl_image", "t_m_ctl_button", "t_m_ctl_grid", _
                                             "t_m_ctl_gridcol", "t_m_ctl_tabControl", "t_m_Command", "t_m_chkexpand", "t_script_obj", "t_m_DBTable", _
                                             "t_m_DBField", "t_gridstyleproj", "t_gridstyleproj_col"}
            ModReportData.CreateTableLike(DB, t)
        Next
    End Sub

End Module
