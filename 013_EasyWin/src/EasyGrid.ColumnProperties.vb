' Wraps a ComponentOne C1FlexGrid, plus a second grid whose rows 0 and 1 hold footer values, with
' per-cell and per-column objects. EasyGridCell turns zero-based data coordinates into grid
' coordinates by adding the fixed-row count and one column. It reads text, values and styles from
' the grid, and keeps modification state, tags and user data in a parallel RowState/CellState
' array held by the row collection. Column keeps its own copy of each setting in m_ fields, and
' most setters also push the value into the matching column of the main grid and often the footer
' grid, so getters return the stored copy rather than reading the grid back. Most Column setters
' need m_Grid and m_Index set first, and FieldType should be set before Format or ComboList
' because both read it.
Partial Public Class EasyGrid
    Inherits System.Windows.Forms.UserControl

    Partial Public Class RowCollection
        ''' <summary>
        ''' One entry per cell, holding the modification flag, data, user data and tag beside the
        ''' grid rather than inside it.
        ''' </summary>
        Friend Structure CellState
            Public ModifiedState As ModifiedStateEnum
            Public Data As Object
            Public UserData As Object '? 2001/1/7
            Public Tag As Object
        End Structure
        ''' <summary>
        ''' Row-level modification flag plus one CellState per column. Because CellState() is an
        ''' array, a write through nRowState(r).CellState(c) reaches the shared storage even when
        ''' the RowState structure itself is handed out as a copy.
        ''' </summary>
        Friend Structure RowState
            Public ModifiedState As ModifiedStateEnum
            Public CellState() As CellState
        End Structure
    End Class
    ''' <summary>
    ''' Lightweight view over one cell, addressed by zero-based data row and column; it holds no
    ''' cell data of its own.
    ''' </summary>
    Public Class EasyGridCell
        Private m_Grid As EasyGrid
        Private m_row As Integer
        Private m_col As Integer
        ''' <summary>
        ''' Resolved once in the constructor and never refreshed afterwards.
        ''' </summary>
        Friend rowobj As C1.Win.C1FlexGrid.Row
        Friend colobj As C1.Win.C1FlexGrid.Column
        Friend SynImageLoader As System.Windows.Forms.PictureBox

        ''' <summary>
        ''' Example: with one fixed header row, New(grid, 0, 0) binds grid row 1 and grid column 1.
        ''' Data column 0 therefore always lives at grid column 1, and grid column 0 is never
        ''' reached through these offsets.
        ''' </summary>
        Public Sub New(ByVal EasyGrid As EasyGrid, ByVal row As Integer, ByVal col As Integer)
            m_Grid = EasyGrid
            m_row = row
            m_col = col
            rowobj = EasyGrid.C1FlexGrid.Rows(row + EasyGrid.C1FlexGrid.Rows.Fixed)
            colobj = EasyGrid.C1FlexGrid.Cols(col + 1)
        End Sub
        Public ReadOnly Property Row() As Integer
            Get
                Return m_row
            End Get
        End Property
        Public ReadOnly Property Col() As Integer
            Get
                Return m_col
            End Get
        End Property
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
        Public Property UserData() As Object
            Get
                ' UserData, Tag and State skip the grid and index the row collection's state array
                ' with the raw data coordinates, applying no fixed-row or +1 offset, unlike the
                ' grid calls further down.
                Return m_Grid.m_Rows.nRowState(m_row).CellState(m_col).UserData
            End Get
            Set(ByVal Value As Object)
                m_Grid.m_Rows.nRowState(m_row).CellState(m_col).UserData = Value
            End Set
        End Property
        Public Property Tag() As Object
            Get
                Return m_Grid.m_Rows.nRowState(m_row).CellState(m_col).Tag
            End Get
            Set(ByVal Value As Object)
                m_Grid.m_Rows.nRowState(m_row).CellState(m_col).Tag = Value
            End Set
        End Property
        Public Property State() As ModifiedStateEnum
            Get
                ' This is the cell's own flag; the row-level ModifiedState in RowState is separate
                ' and is not changed here.
                Return m_Grid.m_Rows.nRowState(m_row).CellState(m_col).ModifiedState
            End Get
            Set(ByVal Value As ModifiedStateEnum)
                m_Grid.m_Rows.nRowState(m_row).CellState(m_col).ModifiedState = Value
            End Set
        End Property
        Public ReadOnly Property Text() As String
            Get
                With m_Grid.C1FlexGrid
                    ' GetDataDisplay returns the text as the grid would show it, so Format and the
                    ' ComboList data map set through Column affect it. Value below returns the raw
                    ' stored object instead.
                    Return .GetDataDisplay(.Rows.Fixed + m_row, m_col + 1)
                End With
            End Get
        End Property
        Public ReadOnly Property Value() As Object
            Get
                With m_Grid.C1FlexGrid
                    Return .GetData(.Rows.Fixed + m_row, m_col + 1)
                End With
            End Get
        End Property
        Public Property Style() As C1.Win.C1FlexGrid.CellStyle
            Get
                With m_Grid.C1FlexGrid
                    ' Reads and writes the per-cell style at the same offset coordinates as Text
                    ' and Value.
                    Return .GetCellStyle(.Rows.Fixed + m_row, m_col + 1)
                End With
            End Get
            Set(ByVal Value As C1.Win.C1FlexGrid.CellStyle)
                With m_Grid.C1FlexGrid
                    .SetCellStyle(.Rows.Fixed + m_row, m_col + 1, Value)
                End With
            End Set
        End Property
    End Class
    Partial Public Class Column
        ''' <summary>
        ''' Back-reference and zero-based position; every grid call in Column uses m_Index + 1 as
        ''' the grid column. They are public but hidden from IntelliSense so the owning grid can
        ''' assign them.
        ''' </summary>
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> Public m_Grid As EasyGrid
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> Public m_Index As Integer
        ''' <summary>
        ''' Each m_ field is the copy its getter returns; setters update it and, where applicable,
        ''' the grid columns.
        ''' </summary>
        Friend m_Name As String
        Friend m_FieldName As String
        Friend m_Caption As String
        ''' <summary>
        ''' Kept apart from m_Visible: Visible2 only stores its value and touches no grid column.
        ''' </summary>
        Private m_Visible2 As Boolean = True
        Friend m_FieldType As FieldTypeEnum = FieldTypeEnum.String
        Friend m_Update As Boolean
        Friend m_DBKey As Boolean
        Friend m_Unique As Boolean
        Friend m_MustInput As Boolean
        Friend m_Expression As String
        Friend m_ValidationExpression As String
        Friend m_ValidationMessage As String
        Friend m_Footer1 As String
        Friend m_Footer2 As String
        Friend m_DefaultValue As Object
        ''' <summary>
        ''' These initial colours are the same values the BackColor and ForeColor setters treat as
        ''' "no override".
        ''' </summary>
        Friend m_BackColor As Color = Color.White
        Friend m_ForeColor As System.Drawing.Color = Color.Black
        Friend m_Visible As Boolean = True
        Friend m_Width As Integer = 75
        Friend m_Format As String
        Friend m_EditMask As String
        Friend m_HeaderAlign As AlignEnum = AlignEnum.Center
        Friend m_TextAlign As AlignEnum = AlignEnum.Left
        Friend m_AllowEditing As Boolean = True
        Friend m_AllowDragging As Boolean = True
        Friend m_AllowMerging As Boolean = True
        Friend m_AllowResizing As Boolean = True
        Friend m_AllowSorting As Boolean = True
        Friend m_ComboList As String
        Friend m_HideZero As Boolean
        ''' <summary>
        ''' The DB_ fields are plain public settings with no setter logic. Their DefaultValue
        ''' attributes let the designer skip serializing them when they are unchanged.
        ''' </summary>
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> <System.ComponentModel.DefaultValue(True)> Public DB_Print As Boolean = True
        <System.ComponentModel.DefaultValue("")> Public DB_SelActiveByField As String
        <System.ComponentModel.DefaultValue("")> Public DB_SrcTable As String
        <System.ComponentModel.DefaultValue("")> Public DB_SrcField As String
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> <System.ComponentModel.DefaultValue("")> Public DB_RelationField As String
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> <System.ComponentModel.DefaultValue("")> Public DB_AttachFilter As String
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> <System.ComponentModel.DefaultValue("")> Public DB_TempAttachFilter As String
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> <System.ComponentModel.DefaultValue("")> Public DB_DynFixedAttachFilter As String
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> <System.ComponentModel.DefaultValue("")> Public DB_DynTempAttachFilter As String
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> <System.ComponentModel.DefaultValue(True)> Public DB_Filter As Boolean = True
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> <System.ComponentModel.DefaultValue(0)> Public DB_FilterIndex As Integer
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> <System.ComponentModel.DefaultValue("")> Public DB_FilterAttachFilter As String
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> <System.ComponentModel.DefaultValue("")> Public DB_FilterTempAttachFilter As String
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> <System.ComponentModel.DefaultValue(False)> Public DB_Protect As Boolean
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> <System.ComponentModel.DefaultValue("")> Public DB_Descript As String
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> <System.ComponentModel.DefaultValue("")> Public DB_SourceString As String
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> <System.ComponentModel.DefaultValue("")> Public DB_ValidationString As String
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> <System.ComponentModel.DefaultValue("")> Public DB_ColumnInfo As String
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> <System.ComponentModel.DefaultValue("")> Public DB_AbleUsers As String
        <System.ComponentModel.DefaultValue(False)> Public DB_AllowEditing As Boolean
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> <System.ComponentModel.DefaultValue("")> Public DB_MustInputExpress As String
        <System.ComponentModel.DefaultValue(1)> Public DB_Visible As Short = 1
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> <System.ComponentModel.DefaultValue("")> Public DB_VisibleExpress As String
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> <System.ComponentModel.DefaultValue("")> Public DB_EditableExpress As String
        <System.ComponentModel.DefaultValue(False)> Public DB_IsCopy As Boolean
        <System.ComponentModel.DefaultValue(False)> Public DB_AutoReloadData As Boolean
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> <System.ComponentModel.DefaultValue(False)> Public DB_ComboAutoRowsHeight As Boolean
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> <System.ComponentModel.DefaultValue(0)> Public DB_ComboStyle As Short
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> <System.ComponentModel.DefaultValue(1)> Public DB_OpenDropDownStyle As Short = 1
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> <System.ComponentModel.DefaultValue(False)> Public DB_AutoPostBack As Boolean
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> <System.ComponentModel.DefaultValue(0)> Public DB_EditorType As Short
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> <System.ComponentModel.DefaultValue("")> Public DB_Tag As String

        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> Public Script As Object
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> Public DynamicStyles As String

        <System.ComponentModel.DefaultValue(True)> Public Property Visible2() As Boolean
            Get
                Return m_Visible2
            End Get
            Set(ByVal value As Boolean)
                m_Visible2 = value
            End Set
        End Property
        Public Property Name() As String
            Get
                Return m_Name
            End Get
            Set(ByVal Value As String)
                m_Name = Value
                ' This is the only setter that tolerates a column not yet attached to a grid; the
                ' other setters use m_Grid directly.
                If m_Grid IsNot Nothing Then m_Grid.C1FlexGrid.Cols(m_Index + 1).Name = Value
            End Set
        End Property

        Public Property FieldName() As String
            Get
                Return m_FieldName
            End Get
            Set(ByVal Value As String)
                m_FieldName = Value
                ' Assigning FieldName also renames the grid column through Name, so the two stay
                ' equal unless Name is set again afterwards.
                Name = Value
            End Set
        End Property
        Public Property Caption() As String
            Get
                Return m_Caption
            End Get
            Set(ByVal Value As String)
                m_Caption = Value
                ' Passes the zero-based index, not the +1 grid column, and leaves the conversion
                ' to ModGrid.
                ModGrid.SetCaption(Me.m_Grid, m_Index, Value)
            End Set
        End Property
        <System.ComponentModel.DefaultValue(GetType(Column.FieldTypeEnum), "String")> Public Property FieldType() As FieldTypeEnum
            Get
                Return m_FieldType
            End Get
            Set(ByVal Value As FieldTypeEnum)
                m_FieldType = Value
                ' Format and ComboList read the field type when they are assigned. Set this first,
                ' because changing it later does not redo an earlier Format or ComboList.
                ModGrid.SetGridColFieldType(m_Grid, m_Index, m_FieldType)
            End Set
        End Property

        Public ReadOnly Property Parent() As EasyGrid
            Get
                Return m_Grid
            End Get
        End Property
        Public ReadOnly Property Index() As Integer
            Get
                Return m_Index
            End Get
        End Property
        '2009/6/25
        <System.ComponentModel.DefaultValue(False)> Public Property Update() As Boolean
            Get
                Return m_Update
            End Get
            Set(ByVal Value As Boolean)
                m_Update = Value
            End Set
        End Property
        '2011/7/2
        <System.ComponentModel.DefaultValue(False)> Public Property DBKey() As Boolean
            Get
                Return m_DBKey
            End Get
            Set(ByVal Value As Boolean)
                m_DBKey = Value
            End Set
        End Property
        ''' <summary>
        ''' Unique, MustInput, Expression, the validation settings, DefaultValue and HideZero only
        ''' store their value. Setting them changes no grid state in this class.
        ''' </summary>
        <System.ComponentModel.DefaultValue(False)> Public Property Unique() As Boolean
            Get
                Return m_Unique
            End Get
            Set(ByVal Value As Boolean)
                m_Unique = Value
            End Set
        End Property
        <System.ComponentModel.DefaultValue(False)> Public Property MustInput() As Boolean
            Get
                Return m_MustInput
            End Get
            Set(ByVal Value As Boolean)
                m_MustInput = Value
            End Set
        End Property
        <System.ComponentModel.Browsable(False)> Property Editor() As Object
            Get
                ' There is no stored copy; the editor lives only on the grid column.
                Return m_Grid.C1FlexGrid.Cols(m_Index + 1).Editor
            End Get
            Set(ByVal Value As Object)
                ' The grid listens to the editor it is given: keys move between cells, text and value
                ' changes mark the cell as edited (documents and colours are written at once).
                Dim Old As Object = m_Grid.C1FlexGrid.Cols(m_Index + 1).Editor
                ' Assigning the same editor again would otherwise add every handler a second time,
                ' and each event would then reach the grid twice.
                If Old Is Value Then Exit Property
                If TypeOf Old Is Control Then
                    ' RemoveHandler for a handler that was never added does nothing. That lets all
                    ' three ValueChanged handlers be removed without knowing which one was
                    ' attached.
                    RemoveHandler CType(Old, Control).KeyDown, AddressOf m_Grid.UserEditor_KeyDown
                    RemoveHandler CType(Old, Control).TextChanged, AddressOf m_Grid.UserEditor_TextChanged
                End If
                If TypeOf Old Is Input.EasyInputBase Then
                    RemoveHandler CType(Old, Input.EasyInputBase).ValueChanged, AddressOf m_Grid.UserEditor_ValueChanged
                    RemoveHandler CType(Old, Input.EasyInputBase).ValueChanged, AddressOf m_Grid.EasyDocument_ValueChanged
                    RemoveHandler CType(Old, Input.EasyInputBase).ValueChanged, AddressOf m_Grid.EasyColor_ValueChanged
                End If
                m_Grid.C1FlexGrid.Cols(m_Index + 1).Editor = Value
                ' KeyDown is wired only for these four editor types; any other Control still gets
                ' TextChanged below.
                If TypeOf Value Is Input.EasyComboBox OrElse TypeOf Value Is Input.EasyTextBox OrElse TypeOf Value Is Input.EasyNumericBox OrElse TypeOf Value Is Input.EasyDatePicker Then
                    AddHandler CType(Value, Control).KeyDown, AddressOf m_Grid.UserEditor_KeyDown
                End If
                If TypeOf Value Is Control Then AddHandler CType(Value, Control).TextChanged, AddressOf m_Grid.UserEditor_TextChanged
                ' EasyDocument and EasyColor are tested before the general EasyInputBase branch,
                ' so each editor gets exactly one ValueChanged handler.
                If TypeOf Value Is Input.EasyDocument Then
                    AddHandler CType(Value, Input.EasyInputBase).ValueChanged, AddressOf m_Grid.EasyDocument_ValueChanged
                ElseIf TypeOf Value Is Input.EasyColor Then
                    AddHandler CType(Value, Input.EasyInputBase).ValueChanged, AddressOf m_Grid.EasyColor_ValueChanged
                ElseIf TypeOf Value Is Input.EasyInputBase Then
                    AddHandler CType(Value, Input.EasyInputBase).ValueChanged, AddressOf m_Grid.UserEditor_ValueChanged
                End If
            End Set
        End Property
        Public Property Expression() As String
            Get
                Return m_Expression
            End Get
            Set(ByVal Value As String)
                m_Expression = Value
            End Set
        End Property
        Public Property ValidationExpression() As String
            Get
                Return m_ValidationExpression
            End Get
            Set(ByVal Value As String)
                m_ValidationExpression = Value
            End Set
        End Property
        Public Property ValidationMessage() As String
            Get
                Return m_ValidationMessage
            End Get
            Set(ByVal Value As String)
                m_ValidationMessage = Value
            End Set
        End Property

        Public Property Footer1() As String
            Get
                Return m_Footer1
            End Get
            Set(ByVal Value As String)
                m_Footer1 = Value
                ' Footer1 writes footer row 0 and Footer2 writes row 1, both through ModGrid with
                ' the zero-based index.
                ModGrid.SetColFooter(Me.m_Grid, m_Index, 0, m_Footer1, True, False)
            End Set
        End Property
        '2007.09.16
        Public Property Footer2() As String
            Get
                Return m_Footer2
            End Get
            Set(ByVal Value As String)
                m_Footer2 = Value
                ModGrid.SetColFooter(Me.m_Grid, m_Index, 1, m_Footer2, True, False)
                ' Runs after row 1 is written, so the visibility check sees the new Footer2 text.
                ModGrid.SetFooter2Visible(Me.m_Grid)
            End Set
        End Property
        '2006/02/18
        <System.ComponentModel.Browsable(False)> Property Footer1Value() As Object
            Get
                ' For the footer-merging column the value comes from FooterMerging.Value1, not
                ' from the cell. Otherwise an unformatted column returns the raw cell object, and
                ' a formatted one returns its display text passed through GetDigit. A numeric
                ' column with Format "" takes the raw path, because m_Format stays empty even
                ' though the grid uses a default format.
                If m_Index <> Me.m_Grid.FooterMerging.Col Then
                    If m_Format = "" Then
                        Return m_Grid.C1FooterGrid.Item(0, m_Index + 1)
                    Else
                        Return GetDigit(m_Grid.C1FooterGrid.GetDataDisplay(0, m_Index + 1))
                    End If
                Else
                    Return m_Grid.FooterMerging.Value1
                End If
            End Get
            Set(ByVal Value As Object)
                ' Writes the cell even for the merging column, whose getter ignores that cell.
                m_Grid.C1FooterGrid.Item(0, m_Index + 1) = Value
            End Set
        End Property
        '2007.09.16
        <System.ComponentModel.Browsable(False)> Property Footer2Value() As Object
            Get
                ' Same rules as Footer1Value, applied to footer row 1 and FooterMerging.Value2.
                If m_Index <> Me.m_Grid.FooterMerging.Col Then
                    If m_Format = "" Then
                        Return m_Grid.C1FooterGrid.Item(1, m_Index + 1)
                    Else
                        Return GetDigit(m_Grid.C1FooterGrid.GetDataDisplay(1, m_Index + 1))
                    End If
                Else
                    Return m_Grid.FooterMerging.Value2
                End If
            End Get
            Set(ByVal Value As Object)
                m_Grid.C1FooterGrid.Item(1, m_Index + 1) = Value
            End Set
        End Property

        '2008/05/04
        <System.ComponentModel.Browsable(False)> Public ReadOnly Property Footer1DisplayValue() As String
            Get
                ' Formatted footer text, read without the footer-merging check that the value
                ' getters apply.
                Return m_Grid.C1FooterGrid.GetDataDisplay(0, Me.m_Index + 1)
            End Get
        End Property
        '2008/05/04
        <System.ComponentModel.Browsable(False)> Public ReadOnly Property Footer2DisplayValue() As String
            Get
                Return m_Grid.C1FooterGrid.GetDataDisplay(1, Me.m_Index + 1)
            End Get
        End Property


        Public Property DefaultValue() As String
            Get
                Return m_DefaultValue
            End Get
            Set(ByVal Value As String)
                m_DefaultValue = Value
            End Set
        End Property
        <System.ComponentModel.DefaultValue(True)> Public Property AllowEditing() As Boolean
            Get
                Return m_AllowEditing
            End Get
            Set(ByVal Value As Boolean)
                ' Applied to the main grid only; the footer grid keeps its own editing setting.
                m_Grid.C1FlexGrid.Cols(m_Index + 1).AllowEditing = Value
                m_AllowEditing = Value
            End Set
        End Property
        <System.ComponentModel.DefaultValue(-1)> Property BackColor() As Color
            Get
                ' BackColor and ForeColor apply to both grids, so footer cells match their column.
                Return m_BackColor
            End Get
            Set(ByVal Value As Color)
                m_BackColor = Value
                ' -1 is Color.White.ToArgb(), the field's initial value. White clears the column's
                ' back-colour override rather than storing white, so the column falls back to the
                ' grid's style. The test compares ARGB values, so any fully opaque white clears
                ' it.
                If Value.ToArgb = -1 Then '2011/10/8
                    m_Grid.C1FlexGrid.Cols(m_Index + 1).StyleNew.Clear(C1.Win.C1FlexGrid.StyleElementFlags.BackColor)
                    m_Grid.C1FooterGrid.Cols(m_Index + 1).StyleNew.Clear(C1.Win.C1FlexGrid.StyleElementFlags.BackColor)
                Else
                    m_Grid.C1FlexGrid.Cols(m_Index + 1).StyleNew.BackColor = Value
                    m_Grid.C1FooterGrid.Cols(m_Index + 1).StyleNew.BackColor = Value
                End If
            End Set
        End Property
        <System.ComponentModel.DefaultValue(-16777216)> Property ForeColor() As System.Drawing.Color
            Get
                Return m_ForeColor
            End Get
            Set(ByVal Value As System.Drawing.Color)
                m_ForeColor = Value
                ' -16777216 is Color.Black.ToArgb(), the initial fore colour. Black clears the
                ' fore-colour override in both grids, the same way white does for BackColor.
                If Value.ToArgb = -16777216 Then '2011/10/8
                    m_Grid.C1FlexGrid.Cols(m_Index + 1).StyleNew.Clear(C1.Win.C1FlexGrid.StyleElementFlags.ForeColor)
                    m_Grid.C1FooterGrid.Cols(m_Index + 1).StyleNew.Clear(C1.Win.C1FlexGrid.StyleElementFlags.ForeColor)
                Else
                    m_Grid.C1FlexGrid.Cols(m_Index + 1).StyleNew.ForeColor = Value
                    m_Grid.C1FooterGrid.Cols(m_Index + 1).StyleNew.ForeColor = Value
                End If
            End Set
        End Property
        <System.ComponentModel.DefaultValue(True)> Public Property Visible() As Boolean
            Get
                Return m_Visible
            End Get
            Set(ByVal Value As Boolean)
                m_Visible = Value
                'added 2009.7.24
                m_Grid.C1FlexGrid.Cols(m_Index + 1).Visible = Value
                ' The footer column is hidden together with the main column, so footer cells stay
                ' under the column they belong to.
                m_Grid.C1FooterGrid.Cols(m_Index + 1).Visible = Value
            End Set
        End Property
        <System.ComponentModel.DefaultValue(75)> Public Property Width() As Integer
            Get
                Return m_Width
            End Get
            Set(ByVal Value As Integer)
                m_Width = Value
                ' Both grids get the same width for the same reason.
                m_Grid.C1FlexGrid.Cols(m_Index + 1).Width = Value
                m_Grid.C1FooterGrid.Cols(m_Index + 1).Width = Value
            End Set
        End Property
        Public Property Format() As String
            Get
                Return m_Format
            End Get
            Set(ByVal Value As String)
                m_Format = Value
                ' Example: Format = "" on a numeric column stores "" but sends "0.########" to
                ' both grids, so 3.50 displays as 3.5 and 2 as 2. The field type is read through
                ' the grid's Cols collection rather than m_FieldType.
                If m_Grid.Cols(m_Index).FieldType = FieldTypeEnum.Numeric AndAlso Value = "" Then Value = "0.########"
                m_Grid.C1FlexGrid.Cols(m_Index + 1).Format = Value
                m_Grid.C1FooterGrid.Cols(m_Index + 1).Format = Value
            End Set
        End Property
        Public Property EditMask() As String
            Get
                Return m_EditMask
            End Get
            Set(ByVal Value As String)
                m_EditMask = Value
                ' "%" is kept in m_EditMask and returned by the getter, but the grid gets no mask
                ' at all.
                If Value = "%" Then
                    m_Grid.C1FlexGrid.Cols(m_Index + 1).EditMask = ""
                Else
                    m_Grid.C1FlexGrid.Cols(m_Index + 1).EditMask = Value
                End If
            End Set
        End Property
        <System.ComponentModel.Browsable(False)> Property Tag() As Object
            Get
                ' Column-level tag stored as the grid column's UserData; it is separate from the
                ' per-cell Tag of EasyGridCell.
                Return m_Grid.C1FlexGrid.Cols(m_Index + 1).UserData
            End Get
            Set(ByVal Value As Object)
                m_Grid.C1FlexGrid.Cols(m_Index + 1).UserData = Value
            End Set
        End Property
        <System.ComponentModel.DefaultValue(GetType(Column.AlignEnum), "Center")> Public Property HeaderAlign() As AlignEnum
            Get
                Return m_HeaderAlign
            End Get
            Set(ByVal Value As AlignEnum)
                m_HeaderAlign = Value
                ' TextAlignFixed aligns the fixed (header) rows of the main grid only. AlignEnum
                ' is passed through by value, so its members must match the grid's alignment
                ' values.
                m_Grid.C1FlexGrid.Cols(m_Index + 1).TextAlignFixed = Value
            End Set
        End Property
        <System.ComponentModel.DefaultValue(GetType(Column.AlignEnum), "Left")> Public Property TextAlign() As AlignEnum
            Get
                Return m_TextAlign
            End Get
            Set(ByVal Value As AlignEnum)
                m_TextAlign = Value
                ' Cell images get the same alignment as text. The footer gets the text alignment
                ' but no image alignment.
                m_Grid.C1FlexGrid.Cols(m_Index + 1).TextAlign = Value
                m_Grid.C1FlexGrid.Cols(m_Index + 1).ImageAlign = Value
                m_Grid.C1FooterGrid.Cols(m_Index + 1).TextAlign = Value
            End Set
        End Property

        <System.ComponentModel.DefaultValue(True)> Public Property AllowDragging() As Boolean
            Get
                Return m_AllowDragging
            End Get
            Set(ByVal Value As Boolean)
                m_AllowDragging = Value
                ' Dragging, merging, resizing and sorting are applied to the main grid only.
                m_Grid.C1FlexGrid.Cols(m_Index + 1).AllowDragging = Value
            End Set
        End Property
        <System.ComponentModel.DefaultValue(True)> Public Property AllowMerging() As Boolean
            Get
                Return m_AllowMerging
            End Get
            Set(ByVal Value As Boolean)
                m_AllowMerging = Value
                m_Grid.C1FlexGrid.Cols(m_Index + 1).AllowMerging = Value
            End Set
        End Property
        <System.ComponentModel.DefaultValue(True)> Public Property AllowResizing() As Boolean
            Get
                Return m_AllowResizing
            End Get
            Set(ByVal Value As Boolean)
                m_AllowResizing = Value
                m_Grid.C1FlexGrid.Cols(m_Index + 1).AllowResizing = Value
            End Set
        End Property
        <System.ComponentModel.DefaultValue(True)> Public Property AllowSorting() As Boolean
            Get
                Return m_AllowSorting
            End Get
            Set(ByVal Value As Boolean)
                m_AllowSorting = Value
                m_Grid.C1FlexGrid.Cols(m_Index + 1).AllowSorting = Value
            End Set
        End Property
        Public Property ComboList() As String
            Get
                Return m_ComboList
            End Get
            Set(ByVal Value As String)
                'Combo List之Map設計原則~
                'Value;Text|Value;Text|Value;Text|Value;Text
                m_ComboList = Value
                ' Takes the map branch when the first or second "|" piece splits into two ";"
                ' parts, following the Value;Text format above. Any other non-empty string is
                ' treated as a plain list.
                If Value <> "" AndAlso (EasyFC.GetSubStringN(EasyFC.GetSubString(Value, "|", 1), ";") = 2 Or EasyFC.GetSubStringN(EasyFC.GetSubString(Value, "|", 2), ";") = 2) Then
                    Dim l%, s$()
                    Dim Map As New SortedList
                    s = Split(Value, "|")
                    For l = 0 To s.Length - 1
                        ' Example: "1;Yes|2;No" on a numeric column gives Integer keys 1 and 2
                        ' (through Val and CInt) mapping to "Yes" and "No"; on a string column the
                        ' keys are "1" and "2". Keys that collide after conversion, such as "01"
                        ' and "1", make SortedList.Add throw. m_ComboList is already assigned by
                        ' then, so the getter returns the new string while the grid keeps its
                        ' previous settings.
                        Map.Add(If(m_FieldType = FieldTypeEnum.Numeric, CObj(CInt(Val(EasyFC.GetSubString(s(l), ";", 1)))), CObj(EasyFC.GetSubString(s(l), ";", 1))), EasyFC.GetSubString(s(l), ";", 2))
                    Next l
                    m_Grid.C1FlexGrid.Cols(m_Index + 1).DataMap = Map
                Else
                    ' The data map is cleared first so an earlier map stops translating values,
                    ' and then the raw string becomes the grid's own combo list. The map branch
                    ' above never writes the grid's ComboList.
                    m_Grid.C1FlexGrid.Cols(m_Index + 1).DataMap = Nothing
                    m_Grid.C1FlexGrid.Cols(m_Index + 1).ComboList = Value
                End If
            End Set
        End Property
        <System.ComponentModel.DefaultValue(False)> Public Property HideZero() As Boolean
            Get
                Return m_HideZero
            End Get
            Set(ByVal Value As Boolean)
                ' Stored only; nothing in this class applies it to the grid.
                m_HideZero = Value
            End Set
        End Property
    End Class
End Class
