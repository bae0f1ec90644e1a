' Converts the grid's column settings to and from one delimited text string, reorders columns, and
' controls merging of a span of footer cells. ColumnCollection.ToString writes each column as
' Key:Value pairs joined by ";", with columns joined by Tab, and FromString clears the list and
' rebuilds Columns from such text. Move limits the target index, lets MoveColsState bubble the
' column into place and carry per-cell row state with it, then moves the matching column in both
' the data grid and the footer grid. FooterMergingCls keeps the merge column and range, and each
' setter restores per-column footers through ModGrid.SetColFooter and reapplies merging through
' ModGrid.SetMergingFooter.
Option Explicit On 
Imports C1.Win.C1FlexGrid
Imports C1.Win.Calendar
Imports Easy.Win.DB
Imports Easy.Win.FC
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Collections
Imports System.Collections.CollectionBase
Imports Easy.Win.EasyGrid
Imports System.Windows.Forms.UserControl
Imports System.Drawing.Printing
Imports System.Drawing.FontConverter

Partial Public Class EasyGrid
    Inherits System.Windows.Forms.UserControl

#Region "集合 : 欄位集合 已後續於附件[StringGridCollection.vb]分別說明所有集合"
    Partial Public Class ColumnCollection
        Inherits System.Collections.CollectionBase

        ''' <summary>
        ''' Replaces the whole collection with the columns described in ColumnInfo, in the order
        ''' ToString writes them, so a saved layout can be loaded back.
        ''' </summary>
        Public Sub FromString(ByVal ColumnInfo As String)
            Dim arrCol() As String
            Dim arrKey() As String
            Dim fontConv As System.Drawing.FontConverter
            Dim c As Integer
            Dim lngCols As Integer

            ' A doubled Tab or ";" is part of a value (see ToString), not a separator.
            arrCol = Split(Replace(ColumnInfo, vbTab & vbTab, ChrW(1)), vbTab)
            List.Clear() '欄位設定先清空
            ' Split of an empty string still returns one empty element, so lngCols stays 0 here
            ' and the collection is left empty instead of getting one blank column.
            If ColumnInfo <> "" Then lngCols = arrCol.Length

            fontConv = New System.Drawing.FontConverter
            ' Each Tab-separated piece becomes one column, and its ";" separated Key:Value pairs
            ' are looked up by key name, so the order of keys inside a piece does not matter.
            For c = 0 To lngCols - 1
                arrKey = Split(Replace(arrCol(c), ";;", ChrW(2)), ";")
                Dim col As New Column
                ' The column is added to the list before its properties are filled, so every
                ' assignment below acts on the instance already held by the collection.
                List.Add(col)
                With col
                    .Name = UnTranMark(GetKeyValue(arrKey, "Name"))
                    .FieldName = UnTranMark(GetKeyValue(arrKey, "FieldName"))
                    .Caption = UnTranMark(GetKeyValue(arrKey, "Caption"))
                    ' Enums are stored as their integer value (see ToString), so the number is
                    ' converted straight back to the enum. Non-numeric text makes the conversion
                    ' throw.
                    .FieldType = CType(GetKeyValue(arrKey, "FieldType"), Column.FieldTypeEnum)
                    ' Booleans count as set only for the exact text "True", which is what CStr of
                    ' a Boolean gives in ToString. Any other text, including an empty value, reads
                    ' as False.
                    .Update = IIf(GetKeyValue(arrKey, "Update") = "True", True, False)
                    .DBKey = IIf(GetKeyValue(arrKey, "DBKey") = "True", True, False)
                    .Unique = IIf(GetKeyValue(arrKey, "Unique") = "True", True, False)
                    .MustInput = IIf(GetKeyValue(arrKey, "MustInput") = "True", True, False)
                    .Footer1 = UnTranMark(GetKeyValue(arrKey, "Footer1"))
                    .Footer2 = UnTranMark(GetKeyValue(arrKey, "Footer2"))
                    .HideZero = IIf(GetKeyValue(arrKey, "HideZero") = "True", True, False)
                    .DefaultValue = UnTranMark(GetKeyValue(arrKey, "DefaultValue"))
                    .Expression = UnTranMark(GetKeyValue(arrKey, "Expression"))
                    .ValidationExpression = UnTranMark(GetKeyValue(arrKey, "ValidationExpression"))
                    .ValidationMessage = UnTranMark(GetKeyValue(arrKey, "ValidationMessage"))
                    Dim str As String = GetKeyValue(arrKey, "Font")
                    ' Font is converted only when text is present, because ToString writes an
                    ' empty value for a column with no font. In that case the new column keeps its
                    ' default font.
                    If str <> "" Then .Font = CType(fontConv.ConvertFromString(str), System.Drawing.Font)
                    str = GetKeyValue(arrKey, "BackColor")
                    ' Colors are stored as ToArgb integers. For example, opaque red is written as
                    ' -65536, and FromArgb(-65536) gives back the same color.
                    .BackColor = System.Drawing.Color.FromArgb(CType(str, Int32))
                    str = GetKeyValue(arrKey, "ForeColor")
                    .ForeColor = System.Drawing.Color.FromArgb(CType(str, Int32))
                    .AllowDragging = IIf(GetKeyValue(arrKey, "AllowDragging") = "True", True, False)
                    .AllowMerging = IIf(GetKeyValue(arrKey, "AllowMerging") = "True", True, False)
                    .AllowResizing = IIf(GetKeyValue(arrKey, "AllowResizing") = "True", True, False)
                    .AllowSorting = IIf(GetKeyValue(arrKey, "AllowSorting") = "True", True, False)
                    .AllowEditing = IIf(GetKeyValue(arrKey, "AllowEditing") = "True", True, False)
                    .ComboList = UnTranMark(GetKeyValue(arrKey, "ComboList"))
                    .Visible = IIf(GetKeyValue(arrKey, "Visible") = "True", True, False)
                    ' Unlike the other flags, Visible2 defaults to True, and only the exact text
                    ' "False" hides it.
                    .Visible2 = IIf(GetKeyValue(arrKey, "Visible2") = "False", False, True)
                    ' Width, DB_FilterIndex and the Short fields below are numeric conversions as
                    ' well, so each of these keys must hold numeric text.
                    .Width = CType(GetKeyValue(arrKey, "Width"), Int32)
                    .HeaderAlign = CType(GetKeyValue(arrKey, "HeaderAlign"), Column.AlignEnum)
                    .TextAlign = CType(GetKeyValue(arrKey, "TextAlign"), Column.AlignEnum)
                    .Format = UnTranMark(GetKeyValue(arrKey, "Format"))
                    .EditMask = UnTranMark(GetKeyValue(arrKey, "EditMask"))
                    '資料庫版欄位設定 Begin
                    .DB_Print = IIf(GetKeyValue(arrKey, "DB_Print") = "True", True, False)
                    .DB_SelActiveByField = UnTranMark(GetKeyValue(arrKey, "DB_SelActiveByField"))
                    .DB_SrcTable = UnTranMark(GetKeyValue(arrKey, "DB_SrcTable"))
                    .DB_SrcField = UnTranMark(GetKeyValue(arrKey, "DB_SrcField"))
                    .DB_RelationField = UnTranMark(GetKeyValue(arrKey, "DB_RelationField"))
                    .DB_AttachFilter = UnTranMark(GetKeyValue(arrKey, "DB_AttachFilter"))
                    .DB_TempAttachFilter = UnTranMark(GetKeyValue(arrKey, "DB_TempAttachFilter"))
                    .DB_DynFixedAttachFilter = UnTranMark(GetKeyValue(arrKey, "DB_DynFixedAttachFilter"))
                    .DB_DynTempAttachFilter = UnTranMark(GetKeyValue(arrKey, "DB_DynTempAttachFilter"))
                    .DB_Filter = IIf(GetKeyValue(arrKey, "DB_Filter") = "True", True, False)
                    .DB_FilterIndex = CInt(GetKeyValue(arrKey, "DB_FilterIndex"))
                    .DB_FilterAttachFilter = UnTranMark(GetKeyValue(arrKey, "DB_FilterAttachFilter"))
                    .DB_FilterTempAttachFilter = UnTranMark(GetKeyValue(arrKey, "DB_FilterTempAttachFilter"))
                    .DB_Protect = IIf(GetKeyValue(arrKey, "DB_Protect") = "True", True, False)
                    .DB_Descript = UnTranMark(GetKeyValue(arrKey, "DB_Descript"))
                    .DB_ColumnInfo = UnTranMark(GetKeyValue(arrKey, "DB_ColumnInfo"))
                    .DB_Visible = CType(GetKeyValue(arrKey, "DB_Visible"), Short)
                    .DB_VisibleExpress = UnTranMark(GetKeyValue(arrKey, "DB_VisibleExpress"))
                    .DB_AbleUsers = UnTranMark(GetKeyValue(arrKey, "DB_AbleUsers"))
                    .DB_EditableExpress = UnTranMark(GetKeyValue(arrKey, "DB_EditableExpress"))
                    .DB_IsCopy = IIf(GetKeyValue(arrKey, "DB_IsCopy") = "True", True, False)
                    .DB_AutoReloadData = IIf(GetKeyValue(arrKey, "DB_AutoReloadData") = "True", True, False)
                    .DB_ComboAutoRowsHeight = IIf(GetKeyValue(arrKey, "DB_ComboAutoRowsHeight") = "True", True, False)
                    .DB_ComboStyle = CType(GetKeyValue(arrKey, "DB_ComboStyle"), Short)
                    .DB_AutoPostBack = IIf(GetKeyValue(arrKey, "DB_AutoPostBack") = "True", True, False)
                    .DB_EditorType = CType(GetKeyValue(arrKey, "DB_EditorType"), Short)
                    .DB_MustInputExpress = UnTranMark(GetKeyValue(arrKey, "DB_MustInputExpress"))
                    .DB_AllowEditing = IIf(GetKeyValue(arrKey, "DB_AllowEditing") = "True", True, False)
                    .DB_SourceString = UnTranMark(GetKeyValue(arrKey, "DB_SourceString"))
                    .DB_ValidationString = UnTranMark(GetKeyValue(arrKey, "DB_ValidationString"))
                    ' This key is applied only when it has a value, so text that lacks it leaves
                    ' the column's default DB_OpenDropDownStyle in place.
                    If GetKeyValue(arrKey, "DB_OpenDropDownStyle") <> "" Then .DB_OpenDropDownStyle = CType(GetKeyValue(arrKey, "DB_OpenDropDownStyle"), Short)
                    '資料庫版欄位設定 End
                End With
            Next
            fontConv = Nothing
        End Sub

        ''' <summary>
        ''' The columns as the layout string FromString reads (ColumnInfo); a Tab or ";" inside a
        ''' value is written doubled.
        ''' </summary>
        Public Overrides Function ToString() As String
            ' A single FontConverter is reused for every column's font string.
            Dim fontConv As New System.Drawing.FontConverter
            Dim sb As New System.Text.StringBuilder
            For c As Integer = 0 To List.Count - 1
                Dim col As Column = List(c)
                ' The name/value pairs are listed in the same set of keys that FromString reads. A
                ' new Column property needs an entry here and a matching read there, or it will
                ' not survive a save and load. Enums are written as integers so FromString can
                ' convert them back.
                Dim Keys(,) As Object = { _
                    {"Name", col.Name}, {"FieldName", col.FieldName}, {"Caption", col.Caption}, {"FieldType", CInt(col.FieldType)}, _
                    {"Update", col.Update}, {"DBKey", col.DBKey}, {"Unique", col.Unique}, {"MustInput", col.MustInput}, _
                    {"Footer1", col.Footer1}, {"Footer2", col.Footer2}, {"HideZero", col.HideZero}, {"DefaultValue", col.DefaultValue}, _
                    {"Expression", col.Expression}, {"ValidationExpression", col.ValidationExpression}, {"ValidationMessage", col.ValidationMessage}, _
                    {"Font", IIf(col.Font Is Nothing, "", fontConv.ConvertToString(col.Font))}, {"BackColor", col.BackColor.ToArgb}, {"ForeColor", col.ForeColor.ToArgb}, _
                    {"AllowDragging", col.AllowDragging}, {"AllowMerging", col.AllowMerging}, {"AllowResizing", col.AllowResizing}, _
                    {"AllowSorting", col.AllowSorting}, {"AllowEditing", col.AllowEditing}, {"ComboList", col.ComboList}, {"Visible", col.Visible}, _
                    {"Visible2", col.Visible2}, {"Width", col.Width}, {"HeaderAlign", CInt(col.HeaderAlign)}, {"TextAlign", CInt(col.TextAlign)}, _
                    {"Format", col.Format}, {"EditMask", col.EditMask}, {"DB_Print", col.DB_Print}, {"DB_SelActiveByField", col.DB_SelActiveByField}, _
                    {"DB_SrcTable", col.DB_SrcTable}, {"DB_SrcField", col.DB_SrcField}, {"DB_RelationField", col.DB_RelationField}, _
                    {"DB_AttachFilter", col.DB_AttachFilter}, {"DB_TempAttachFilter", col.DB_TempAttachFilter}, {"DB_DynFixedAttachFilter", col.DB_DynFixedAttachFilter}, _
                    {"DB_DynTempAttachFilter", col.DB_DynTempAttachFilter}, {"DB_Filter", col.DB_Filter}, {"DB_FilterIndex", col.DB_FilterIndex}, _
                    {"DB_FilterAttachFilter", col.DB_FilterAttachFilter}, {"DB_FilterTempAttachFilter", col.DB_FilterTempAttachFilter}, {"DB_Protect", col.DB_Protect}, _
                    {"DB_Descript", col.DB_Descript}, {"DB_ColumnInfo", col.DB_ColumnInfo}, {"DB_Visible", col.DB_Visible}, {"DB_VisibleExpress", col.DB_VisibleExpress}, _
                    {"DB_AbleUsers", col.DB_AbleUsers}, {"DB_EditableExpress", col.DB_EditableExpress}, {"DB_IsCopy", col.DB_IsCopy}, _
                    {"DB_AutoReloadData", col.DB_AutoReloadData}, {"DB_ComboAutoRowsHeight", col.DB_ComboAutoRowsHeight}, {"DB_ComboStyle", col.DB_ComboStyle}, _
                    {"DB_AutoPostBack", col.DB_AutoPostBack}, {"DB_EditorType", col.DB_EditorType}, {"DB_MustInputExpress", col.DB_MustInputExpress}, _
                    {"DB_AllowEditing", col.DB_AllowEditing}, {"DB_SourceString", col.DB_SourceString}, {"DB_ValidationString", col.DB_ValidationString}, _
                    {"DB_OpenDropDownStyle", col.DB_OpenDropDownStyle}}
                ' Tab goes only between columns, so one column gives a string with no Tab at all.
                If c > 0 Then sb.Append(vbTab)
                For k As Integer = 0 To Keys.GetUpperBound(0)
                    If k > 0 Then sb.Append(";")
                    ' A Nothing value becomes empty text, and Tab and ";" are doubled so they
                    ' cannot be taken for separators. For example, a Caption of A;B is written as
                    ' Caption:A;;B.
                    sb.Append(Keys(k, 0) & ":" & Replace(Replace(CStr(IIf(Keys(k, 1) Is Nothing, "", Keys(k, 1))), vbTab, vbTab & vbTab), ";", ";;"))
                Next
            Next
            Return sb.ToString
        End Function

        '=========================================================================================
        Public Sub Move(ByVal indexOld As Int32, ByVal indexNew As Int32)
            ' Only the upper end of indexNew is limited. With 5 columns, indexNew 9 becomes 4,
            ' while indexOld is used as given.
            If indexNew >= List.Count Then indexNew = List.Count - 1
            ' Column objects and cell state are reordered first, and then both grids get the same
            ' move, so the collection and the grids agree on the column order.
            MoveColsState(indexOld, indexNew)

            ' Collection index c is column c + 1 in both the data grid and the footer grid, and
            ' the footer TextAlign setter uses the same offset.
            m_Grid.C1FlexGrid.Cols.Move(indexOld + 1, indexNew + 1)
            m_Grid.C1FooterGrid.Cols.Move(indexOld + 1, indexNew + 1)
        End Sub

        '移動欄位時, 暫存區的資料, 也要重新整理成新的欄位順序
        Friend Sub MoveColsState(ByVal indexOld As Int32, ByVal indexNew As Int32)
            Dim c As Int32
            Dim i As Int32
            Dim nTstate1 As RowCollection.CellState
            Dim nTstate2 As RowCollection.CellState
            Dim col As Column
            If indexOld < indexNew Then
                For c = indexOld To indexNew - 1
                    col = CType(List.Item(c), Column)
                    List.Item(c) = List.Item(c + 1)
                    List.Item(c).m_index = c
                    List.Item(c + 1) = col
                    List.Item(c + 1).m_index = c + 1

                    ' Cell state is swapped only when nRowState holds one entry per row. Otherwise
                    ' the state arrays are left as they are, and only the column objects move.
                    If Not (m_Grid.m_Rows.nRowState Is Nothing) AndAlso m_Grid.m_Rows.nRowState.Length = m_Grid.m_Rows.Count Then
                        With m_Grid.m_Rows
                            For i = 0 To .Count - 1
                                nTstate1 = .nRowState(i).CellState(c)
                                .nRowState(i).CellState(c) = .nRowState(i).CellState(c + 1)
                                .nRowState(i).CellState(c + 1) = nTstate1
                            Next i
                            ' Deleted rows keep their own cell state arrays, and they get the same
                            ' swap so their columns stay aligned with the live rows.
                            For i = 0 To .DeletedRows - 1
                                nTstate1 = .nDeletedRowState(i).CellState(c)
                                .nDeletedRowState(i).CellState(c) = .nDeletedRowState(i).CellState(c + 1)
                                .nDeletedRowState(i).CellState(c + 1) = nTstate1
                            Next i
                        End With
                    End If
                Next c
            Else
                ' Moving left walks down from indexOld - 1. Moving 3 to 1 swaps (2,3) and then
                ' (1,2). When indexOld equals indexNew, the loop start is below the end with Step
                ' -1, so nothing runs.
                For c = indexOld - 1 To indexNew Step -1
                    col = CType(List.Item(c), Column)
                    List.Item(c) = List.Item(c + 1)
                    List.Item(c).m_index = c
                    List.Item(c + 1) = col
                    List.Item(c + 1).m_index = c + 1

                    ' The row state is checked again on each swap, under the same condition as the
                    ' forward branch.
                    If Not (m_Grid.m_Rows.nRowState Is Nothing) AndAlso m_Grid.m_Rows.nRowState.Length = m_Grid.m_Rows.Count Then
                        With m_Grid.m_Rows
                            For i = 0 To .Count - 1
                                nTstate2 = .nRowState(i).CellState(c)
                                .nRowState(i).CellState(c) = .nRowState(i).CellState(c + 1)
                                .nRowState(i).CellState(c + 1) = nTstate2
                            Next i
                            For i = 0 To .DeletedRows - 1
                                nTstate2 = .nDeletedRowState(i).CellState(c)
                                .nDeletedRowState(i).CellState(c) = .nDeletedRowState(i).CellState(c + 1)
                                .nDeletedRowState(i).CellState(c + 1) = nTstate2
                            Next i
                        End With
                    End If
                Next c
            End If
        End Sub

    End Class
#End Region

    '合併儲存格 --------------------------------------------------------------------------------------------------------------
    Public Class FooterMergingCls
        ''' <summary>
        ''' The owning grid; every setter below reads or changes its footer grid and columns.
        ''' </summary>
        Private m_Grid As EasyGrid

        ''' <summary>
        ''' -1 means no merge column. Values 0 and above switch footer merging on.
        ''' </summary>
        Private m_Col As Int32 = -1
        Public Property Col() As Int32
            Get
                Return m_Col
            End Get
            Set(ByVal Value As Int32)
                ' A non-negative value allows merging on both footer rows and rebuilds the merged
                ' footer. A negative value turns merging off and rewrites Footer1 (row 0) and
                ' Footer2 (row 1) for each column in the stored range, so each of those columns
                ' shows its own footer again.
                m_Col = Value
                With m_Grid.FooterGrid
                    If Value >= 0 Then
                        .AllowMerging = AllowMergingEnum.RestrictCols
                        .Rows(0).AllowMerging = True
                        .Rows(1).AllowMerging = True
                        ModGrid.SetMergingFooter(m_Grid)
                    Else
                        .AllowMerging = AllowMergingEnum.None
                        .Rows(0).AllowMerging = False
                        .Rows(1).AllowMerging = False
                        If m_MergingStartCol >= 0 And m_MergingEndCol >= 0 Then
                            With m_Grid.FooterGrid
                                For i As Int32 = m_MergingStartCol To m_MergingEndCol
                                    ModGrid.SetColFooter(m_Grid, i, 0, m_Grid.Cols(i).Footer1, True, False)
                                    ModGrid.SetColFooter(m_Grid, i, 1, m_Grid.Cols(i).Footer2, True, False)
                                Next
                            End With
                        End If
                    End If
                End With
            End Set
        End Property
        ''' <summary>
        ''' Start of the merged footer range as a column index, or -1 when unset.
        ''' </summary>
        Private m_MergingStartCol As Int32 = -1
        Public Property MergingStartCol() As Int32
            Get
                Return m_MergingStartCol
            End Get
            Set(ByVal Value As Int32)
                ' The old start is kept so that the footers of the columns between the old and new
                ' start can be restored before merging is reapplied.
                Dim temp As Int32 = m_MergingStartCol
                m_MergingStartCol = Value
                ' When both the old and the new value are set, only that stretch is reset: old 2
                ' and new 5 restores columns 2 to 5. If either value is -1, every column's footers
                ' are restored.
                If temp >= 0 And Value >= 0 Then
                    For i As Int32 = temp To Value
                        ModGrid.SetColFooter(m_Grid, i, 0, m_Grid.Cols(i).Footer1, True, False)
                        ModGrid.SetColFooter(m_Grid, i, 1, m_Grid.Cols(i).Footer2, True, False)
                    Next
                Else
                    For i As Int32 = 0 To m_Grid.Cols.Count - 1
                        ModGrid.SetColFooter(m_Grid, i, 0, m_Grid.Cols(i).Footer1, True, False)
                        ModGrid.SetColFooter(m_Grid, i, 1, m_Grid.Cols(i).Footer2, True, False)
                    Next
                End If
                ModGrid.SetMergingFooter(m_Grid)
            End Set
        End Property
        ''' <summary>
        ''' End of the merged footer range as a column index, or -1 when unset.
        ''' </summary>
        Private m_MergingEndCol As Int32 = -1
        Public Property MergingEndCol() As Int32
            Get
                Return m_MergingEndCol
            End Get
            Set(ByVal Value As Int32)
                Dim temp As Int32 = m_MergingEndCol
                m_MergingEndCol = Value
                ' This mirrors MergingStartCol from the other end: old 8 and new 6 restores
                ' columns 6 to 8 before merging is reapplied.
                If temp >= 0 And Value >= 0 Then
                    For i As Int32 = Value To temp
                        ModGrid.SetColFooter(m_Grid, i, 0, m_Grid.Cols(i).Footer1, True, False)
                        ModGrid.SetColFooter(m_Grid, i, 1, m_Grid.Cols(i).Footer2, True, False)
                    Next
                Else
                    For i As Int32 = 0 To m_Grid.Cols.Count - 1
                        ModGrid.SetColFooter(m_Grid, i, 0, m_Grid.Cols(i).Footer1, True, False)
                        ModGrid.SetColFooter(m_Grid, i, 1, m_Grid.Cols(i).Footer2, True, False)
                    Next
                End If
                ModGrid.SetMergingFooter(m_Grid)
            End Set
        End Property
        Private m_Format As String
        Public Property Format() As String
            Get
                Return m_Format
            End Get
            Set(ByVal Value As String)
                ' Changing the format rebuilds the merged footer at once so the new format is
                ' shown.
                m_Format = Value
                ModGrid.SetMergingFooter(m_Grid)
            End Set
        End Property
        Private m_TextAlign As Column.AlignEnum
        Public Property TextAlign() As EasyGrid.Column.AlignEnum
            Get
                Return m_TextAlign
            End Get
            Set(ByVal Value As EasyGrid.Column.AlignEnum)
                m_TextAlign = Value
                ' The alignment is set on the footer grid column at MergingStartCol + 1, and the
                ' enum is converted by its number. Nothing is applied while no start column is
                ' set.
                With m_Grid.FooterGrid
                    If m_MergingStartCol >= 0 Then .Cols(m_MergingStartCol + 1).TextAlign = CType(Value, TextAlignEnum)
                End With
            End Set
        End Property
        ''' <summary>
        ''' Value1 and Value2 only hold numbers. Setting them does not refresh the footer, and
        ''' ToString does not include them.
        ''' </summary>
        Private m_Value1 As Double
        Public Property Value1() As Double
            Get
                Return m_Value1
            End Get
            Set(ByVal Value As Double)
                m_Value1 = Value
            End Set
        End Property
        Private m_Value2 As Double
        Public Property Value2() As Double
            Get
                Return m_Value2
            End Get
            Set(ByVal Value As Double)
                m_Value2 = Value
            End Set
        End Property
        ''' <summary>
        ''' The display value is held as text and converted on each read, so it makes a round trip
        ''' through the current culture's number format.
        ''' </summary>
        Private m_DisplayValue1 As String
        Public Property DisplayValue1() As Double
            Get
                Return CDbl(m_DisplayValue1)
            End Get
            Set(ByVal Value As Double)
                m_DisplayValue1 = CType(Value, String)
            End Set
        End Property
        Private m_DisplayValue2 As String
        Public Property DisplayValue2() As Double
            Get
                Return CDbl(m_DisplayValue2)
            End Get
            Set(ByVal Value As Double)
                m_DisplayValue2 = CType(Value, String)
            End Set
        End Property
        ''' <summary>
        ''' Hidden from the editor's member list; the grid must be given here because every setter
        ''' works on it.
        ''' </summary>
        <EditorBrowsable(EditorBrowsableState.Never)> _
        Public Sub New(ByVal EasyGrid As EasyGrid)
            m_Grid = EasyGrid
        End Sub
        ''' <summary>
        ''' Writes the layout text that FromString reads. Value1, Value2 and the display values are
        ''' left out.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return "Col:" & m_Col & _
                ";MergingStartCol:" & m_MergingStartCol & _
                ";MergingEndCol:" & m_MergingEndCol & _
                ";TextAlign:" & CType(m_TextAlign, Int32) & _
                ";Format:" & m_Format
        End Function
        ''' <summary>
        ''' The order matters here. Start and end are written straight to the fields, which skips
        ''' their setters' footer resets. TextAlign goes through its property so it lands on the
        ''' loaded start column. Col is set last, so its setter merges or resets over the range that
        ''' was just loaded.
        ''' </summary>
        Public Sub FromString(ByVal Value As Object)
            Dim arrKey() As String
            Dim str As String
            ' Only ";" separates the keys here, with no doubling as in ColumnCollection.
            arrKey = Split(CType(Value, String), ";")

            str = ModGrid.GetKeyValue(arrKey, "MergingStartCol")
            If str <> "" Then
                m_MergingStartCol = CType(Val(str), Int32)
            Else
                m_MergingStartCol = -1
            End If
            str = ModGrid.GetKeyValue(arrKey, "MergingEndCol")
            If str <> "" Then
                m_MergingEndCol = CType(Val(str), Int32)
            Else
                m_MergingEndCol = -1
            End If
            ' Val of empty text is 0, so a missing TextAlign key gives the enum's 0 value.
            TextAlign = CType(Val(ModGrid.GetKeyValue(arrKey, "TextAlign")), Column.AlignEnum)
            ' Format is written to the field, not through the property, because the Col assignment
            ' below already rebuilds the merged footer when Col is 0 or more.
            m_Format = ModGrid.GetKeyValue(arrKey, "Format")

            str = ModGrid.GetKeyValue(arrKey, "Col")
            If str <> "" Then
                Col = CType(Val(str), Int32)
            Else
                ' A missing Col key turns merging off, and the Col setter then restores per-column
                ' footers over the loaded range.
                Col = -1
            End If
            arrKey = Nothing
        End Sub
    End Class

    ''' <summary>
    ''' Signatures for the grid's events. Most Before/After pairs share an argument type, so a
    ''' handler can be written once for both.
    ''' </summary>
    Public Delegate Sub AfterDeleteRowEventHandler(ByVal sender As Object, ByVal e As AfterDeleteRowEventArgs)
    Public Delegate Sub AfterDragColumnEventHandler(ByVal sender As Object, ByVal e As DragRowColEventArgs)
    Public Delegate Sub AfterDragRowEventHandler(ByVal sender As Object, ByVal e As DragRowColEventArgs)
    Public Delegate Sub AfterEditEventHandler(ByVal sender As Object, ByVal e As RowColEventArgs)
    Public Delegate Sub AfterFreezeColumnEventHandler(ByVal sender As Object, ByVal e As RowColEventArgs)
    Public Delegate Sub AfterFreezeRowEventHandler(ByVal sender As Object, ByVal e As RowColEventArgs)
    Public Delegate Sub AfterInsertRowEventHandler(ByVal sender As Object, ByVal e As AfterInsertRowEventArgs)
    Public Delegate Sub AfterResizeColumnEventHandler(ByVal sender As Object, ByVal e As RowColEventArgs)
    Public Delegate Sub AfterResizeRowEventHandler(ByVal sender As Object, ByVal e As RowColEventArgs)
    Public Delegate Sub AfterRowColChangeEventHandler(ByVal sender As Object, ByVal e As AfterRowColChangeEventArgs)
    Public Delegate Sub AfterSelChangeEventHandler(ByVal sender As Object, ByVal e As RangeEventArgs)
    Public Delegate Sub AfterSortEventHandler(ByVal sender As Object, ByVal e As SortColEventArgs)
    Public Delegate Sub BeforeDeleteRowEventHandler(ByVal sender As Object, ByVal e As BeforeDeleteRowEventArgs)
    Public Delegate Sub BeforeDragColumnEventHandler(ByVal sender As Object, ByVal e As DragRowColEventArgs)
    Public Delegate Sub BeforeDragRowEventHandler(ByVal sender As Object, ByVal e As DragRowColEventArgs)
    Public Delegate Sub BeforeEditEventHandler(ByVal sender As Object, ByVal e As RowColEventArgs)
    Public Delegate Sub BeforeFreezeColumnEventHandler(ByVal sender As Object, ByVal e As RowColEventArgs)
    Public Delegate Sub BeforeFreezeRowEventHandler(ByVal sender As Object, ByVal e As RowColEventArgs)
    ''' <summary>
    ''' Inserting a row is the one Before event here that uses the standard CancelEventArgs instead
    ''' of a grid-specific argument type.
    ''' </summary>
    Public Delegate Sub BeforeInsertRowEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
    Public Delegate Sub BeforeResizeColumnEventHandler(ByVal sender As Object, ByVal e As RowColEventArgs)
    Public Delegate Sub BeforeResizeRowEventHandler(ByVal sender As Object, ByVal e As RowColEventArgs)
    Public Delegate Sub BeforeRowColChangeEventHandler(ByVal sender As Object, ByVal e As BeforeRowColChangeEventArgs)
    Public Delegate Sub BeforeSelChangeEventHandler(ByVal sender As Object, ByVal e As RangeEventArgs)
    Public Delegate Sub BeforeSortEventHandler(ByVal sender As Object, ByVal e As SortColEventArgs)

    ''' <summary>
    ''' Fixed integer values, so any stored or compared number keeps the same meaning.
    ''' </summary>
    Public Enum BufferNameEnum As Integer
        PrimaryBuffer = 0
        DeletedBuffer = 1
    End Enum

    Public Delegate Sub CellButtonClickEventHandler(ByVal sender As Object, ByVal e As RowColEventArgs)
    Public Delegate Sub ChangeEditEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Delegate Sub ClickEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Delegate Sub DoubleClickEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Delegate Sub EnterCellEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Delegate Sub FooterClickEventHandler(ByVal sender As Object, ByVal e As FooterClickEventArgs)
    Public Delegate Sub GetDefaultValueEventHandler(ByVal sender As Object, ByVal e As GetDefaultValueEventArgs)

    ''' <summary>
    ''' Enumerated with explicit integers from 0 to 3; code that stores these settings as numbers
    ''' depends on these exact values.
    ''' </summary>
    Public Enum HighLightEnum As Integer
        Never = 0
        Always = 1
        WithFocus = 2
        Transparent = 3
    End Enum

    Public Delegate Sub ItemChangedEventHandler(ByVal sender As Object, ByVal e As ItemChangedEventArgs)

    ''' <summary>
    ''' Choices for the Enter key; the AddNew variants are listed separately from plain MoveDown and
    ''' MoveAcross.
    ''' </summary>
    Public Enum KeyActionEnterEnum As Integer
        None = 0
        MoveDown = 1
        MoveDownAddNew = 2
        MoveAcross = 3
        MoveAcrossAddNew = 4
    End Enum

    Public Delegate Sub KeyDownEditEventHandler(ByVal sender As Object, ByVal e As KeyEditEventArgs)
    Public Delegate Sub KeyDownEventHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    Public Delegate Sub KeyPressEditEventHandler(ByVal sender As Object, ByVal e As KeyPressEditEventArgs)
    Public Delegate Sub KeyPressEventHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
    Public Delegate Sub KeyUpEditEventHandler(ByVal sender As Object, ByVal e As KeyEditEventArgs)
    Public Delegate Sub KeyUpEventHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    Public Delegate Sub LeaveCellEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Two values, 0 and 1, set explicitly so they stay stable when stored as integers.
    ''' </summary>
    Public Enum ModificationEnum As Integer
        DeleteThenInsert = 0
        Update = 1
    End Enum

    ''' <summary>
    ''' The values pair existing rows and new rows, each in an unmodified, modified or deleted form,
    ''' numbered 0 to 5.
    ''' </summary>
    Public Enum ModifiedStateEnum As Integer
        NotModified = 0
        DataModified = 1
        NewNotModified = 2
        NewModified = 3
        DataDeleted = 4
        NewDeleted = 5
    End Enum

    ''' <summary>
    ''' Mouse and retrieve-end handlers use the standard Windows Forms and System argument types
    ''' rather than grid-specific ones.
    ''' </summary>
    Public Delegate Sub MouseDownEventHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Delegate Sub MouseMoveEventHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Delegate Sub MouseUpEventHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Delegate Sub RetrieveEndEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
End Class
