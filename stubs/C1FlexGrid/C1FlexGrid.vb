' Stand-in for the ComponentOne grid C1.Win.C1FlexGrid (not available here): a small working replacement on WinForms with only the members this project calls.
' This file: the control's settings, cell data, the cursor and selection, layout and scrolling.
' Rows and columns are addressed by grid index: the fixed rows/columns come first (top/left), as the callers index them.

Imports System.ComponentModel

Namespace C1.Win.C1FlexGrid

    <ToolboxItem(True)> _
    Partial Public Class C1FlexGrid
        Inherits Control
        Implements ISupportInitialize

        Private m_Rows As RowCollection
        Private m_Cols As ColumnCollection
        Private m_Styles As CellStyleCollection
        Private m_Tree As GridTree

        Private m_Row As Integer = -1
        Private m_Col As Integer = -1
        Private m_RowSel As Integer = -1
        Private m_ColSel As Integer = -1

        Private m_AllowEditing As Boolean = True
        Private m_AllowMerging As AllowMergingEnum = AllowMergingEnum.None
        Private m_AllowSorting As AllowSortingEnum = AllowSortingEnum.SingleColumn
        Private m_AllowResizing As AllowResizingEnum = AllowResizingEnum.Columns
        Private m_AllowDragging As AllowDraggingEnum = AllowDraggingEnum.Columns
        Private m_AllowFreezing As AllowFreezingEnum = AllowFreezingEnum.None
        Private m_SelectionMode As SelectionModeEnum = SelectionModeEnum.Default
        Private m_FocusRect As FocusRectEnum = FocusRectEnum.Light
        Private m_HighLight As HighLightEnum = HighLightEnum.Always
        Private m_KeyActionEnter As KeyActionEnum = KeyActionEnum.MoveDown
        Private m_ExtendLastCol As Boolean
        Private m_BorderStyle As Util.BaseControls.BorderStyleEnum = Util.BaseControls.BorderStyleEnum.Fixed3D
        Private m_ScrollBars As ScrollBars = ScrollBars.Both
        Private m_DrawMode As DrawModeEnum = DrawModeEnum.Normal
        Private m_SubtotalPosition As SubtotalPositionEnum = SubtotalPositionEnum.AboveData
        Private m_AutoClipboard As Boolean
        Private m_StyleInfo As String = ""
        Private m_Redraw As Boolean = True
        Private m_Initializing As Boolean

        Private m_HScroll As HScrollBar
        Private m_VScroll As VScrollBar
        Private m_ScrollX As Integer
        Private m_ScrollY As Integer
        Private m_InScrollUpdate As Boolean

        Private m_LayoutValid As Boolean
        Private m_TotalHeight As Integer
        Private m_TotalWidth As Integer
        Private m_FixedHeight As Integer
        Private m_FixedWidth As Integer

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer Or _
                     ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            m_Styles = New CellStyleCollection(Me)
            m_Rows = New RowCollection(Me)
            m_Cols = New ColumnCollection(Me)
            m_Tree = New GridTree(Me)
            m_HScroll = New HScrollBar()
            m_VScroll = New VScrollBar()
            m_HScroll.Visible = False
            m_VScroll.Visible = False
            m_HScroll.TabStop = False
            m_VScroll.TabStop = False
            AddHandler m_HScroll.ValueChanged, AddressOf ScrollBar_ValueChanged
            AddHandler m_VScroll.ValueChanged, AddressOf ScrollBar_ValueChanged
            Controls.Add(m_HScroll)
            Controls.Add(m_VScroll)
            BackColor = SystemColors.Window
            m_Cols.Count = 10
            m_Rows.Count = 50
            m_Row = m_Rows.Fixed
            m_Col = m_Cols.Fixed
            m_RowSel = m_Row
            m_ColSel = m_Col
        End Sub

#Region "ISupportInitialize"

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            m_Initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            m_Initializing = False
            LayoutChanged()
        End Sub

#End Region

#Region "Events"

        Public Event BeforeEdit As RowColEventHandler
        Public Event StartEdit As RowColEventHandler
        Public Event SetupEditor As RowColEventHandler
        Public Event ValidateEdit As ValidateEditEventHandler
        Public Event AfterEdit As RowColEventHandler
        Public Event LeaveEdit As RowColEventHandler
        Public Event ChangeEdit As EventHandler
        Public Event KeyDownEdit As KeyEditEventHandler
        Public Event KeyPressEdit As KeyPressEditEventHandler
        Public Event KeyUpEdit As KeyEditEventHandler
        Public Event CellButtonClick As RowColEventHandler
        Public Event BeforeRowColChange As RangeEventHandler
        Public Event AfterRowColChange As RangeEventHandler
        Public Event BeforeSelChange As RangeEventHandler
        Public Event AfterSelChange As RangeEventHandler
        Public Event EnterCell As EventHandler
        Public Event LeaveCell As EventHandler
        Public Event BeforeScroll As RangeEventHandler
        Public Event AfterScroll As RangeEventHandler
        Public Event BeforeSort As SortColEventHandler
        Public Event AfterSort As SortColEventHandler
        Public Event BeforeDragColumn As DragRowColEventHandler
        Public Event AfterDragColumn As DragRowColEventHandler
        Public Event BeforeDragRow As DragRowColEventHandler
        Public Event AfterDragRow As DragRowColEventHandler
        Public Event BeforeFreezeColumn As RowColEventHandler
        Public Event AfterFreezeColumn As RowColEventHandler
        Public Event BeforeFreezeRow As RowColEventHandler
        Public Event AfterFreezeRow As RowColEventHandler
        Public Event BeforeResizeColumn As RowColEventHandler
        Public Event AfterResizeColumn As RowColEventHandler
        Public Event BeforeResizeRow As RowColEventHandler
        Public Event AfterResizeRow As RowColEventHandler
        Public Event BeforeAutosizeColumn As RowColEventHandler
        Public Event OwnerDrawCell As OwnerDrawCellEventHandler
        Public Event BeforeMouseDown As BeforeMouseDownEventHandler

#End Region

#Region "Settings"

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
        Public ReadOnly Property Rows() As RowCollection
            Get
                Return m_Rows
            End Get
        End Property

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
        Public ReadOnly Property Cols() As ColumnCollection
            Get
                Return m_Cols
            End Get
        End Property

        Public ReadOnly Property Styles() As CellStyleCollection
            Get
                Return m_Styles
            End Get
        End Property

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
        Public ReadOnly Property Tree() As GridTree
            Get
                Return m_Tree
            End Get
        End Property

        Public Property AllowEditing() As Boolean
            Get
                Return m_AllowEditing
            End Get
            Set(ByVal value As Boolean)
                m_AllowEditing = value
            End Set
        End Property

        Public Property AllowMerging() As AllowMergingEnum
            Get
                Return m_AllowMerging
            End Get
            Set(ByVal value As AllowMergingEnum)
                m_AllowMerging = value
                Invalidate()
            End Set
        End Property

        Public Property AllowSorting() As AllowSortingEnum
            Get
                Return m_AllowSorting
            End Get
            Set(ByVal value As AllowSortingEnum)
                m_AllowSorting = value
            End Set
        End Property

        Public Property AllowResizing() As AllowResizingEnum
            Get
                Return m_AllowResizing
            End Get
            Set(ByVal value As AllowResizingEnum)
                m_AllowResizing = value
            End Set
        End Property

        Public Property AllowDragging() As AllowDraggingEnum
            Get
                Return m_AllowDragging
            End Get
            Set(ByVal value As AllowDraggingEnum)
                m_AllowDragging = value
            End Set
        End Property

        Public Property AllowFreezing() As AllowFreezingEnum
            Get
                Return m_AllowFreezing
            End Get
            Set(ByVal value As AllowFreezingEnum)
                m_AllowFreezing = value
            End Set
        End Property

        Public Property SelectionMode() As SelectionModeEnum
            Get
                Return m_SelectionMode
            End Get
            Set(ByVal value As SelectionModeEnum)
                m_SelectionMode = value
                Invalidate()
            End Set
        End Property

        Public Property FocusRect() As FocusRectEnum
            Get
                Return m_FocusRect
            End Get
            Set(ByVal value As FocusRectEnum)
                m_FocusRect = value
                Invalidate()
            End Set
        End Property

        Public Property HighLight() As HighLightEnum
            Get
                Return m_HighLight
            End Get
            Set(ByVal value As HighLightEnum)
                m_HighLight = value
                Invalidate()
            End Set
        End Property

        ''' <summary>What Enter does: move down, across, or nothing.</summary>
        Public Property KeyActionEnter() As KeyActionEnum
            Get
                Return m_KeyActionEnter
            End Get
            Set(ByVal value As KeyActionEnum)
                m_KeyActionEnter = value
            End Set
        End Property

        ''' <summary>The last visible column fills the rest of the width.</summary>
        Public Property ExtendLastCol() As Boolean
            Get
                Return m_ExtendLastCol
            End Get
            Set(ByVal value As Boolean)
                m_ExtendLastCol = value
                LayoutChanged()
            End Set
        End Property

        Public Shadows Property BorderStyle() As Util.BaseControls.BorderStyleEnum
            Get
                Return m_BorderStyle
            End Get
            Set(ByVal value As Util.BaseControls.BorderStyleEnum)
                m_BorderStyle = value
                LayoutChanged()
            End Set
        End Property

        Public Property ScrollBars() As ScrollBars
            Get
                Return m_ScrollBars
            End Get
            Set(ByVal value As ScrollBars)
                m_ScrollBars = value
                LayoutChanged()
            End Set
        End Property

        Public Property DrawMode() As DrawModeEnum
            Get
                Return m_DrawMode
            End Get
            Set(ByVal value As DrawModeEnum)
                m_DrawMode = value
                Invalidate()
            End Set
        End Property

        Public Property SubtotalPosition() As SubtotalPositionEnum
            Get
                Return m_SubtotalPosition
            End Get
            Set(ByVal value As SubtotalPositionEnum)
                m_SubtotalPosition = value
            End Set
        End Property

        ''' <summary>Ctrl+C / Ctrl+V / Ctrl+X / Delete work on the selection.</summary>
        Public Property AutoClipboard() As Boolean
            Get
                Return m_AutoClipboard
            End Get
            Set(ByVal value As Boolean)
                m_AutoClipboard = value
            End Set
        End Property

        ''' <summary>The styles' settings as text: kept and handed back as given.</summary>
        Public Property StyleInfo() As String
            Get
                Return m_StyleInfo
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then value = ""
                ' The text is only stored and handed back, and nothing here applies it to Styles,
                ' unlike ComponentOne, where setting StyleInfo rebuilds the grid's cell styles
                ' from the string.
                m_StyleInfo = value
            End Set
        End Property

        ''' <summary>While False the grid does not repaint.</summary>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Property Redraw() As Boolean
            Get
                Return m_Redraw
            End Get
            Set(ByVal value As Boolean)
                m_Redraw = value
                If value Then
                    LayoutChanged()
                End If
            End Set
        End Property

#End Region

#Region "Column settings string"

        ''' <summary>
        ''' The columns' settings as the forms write them:
        ''' "count,fixed,_,_,_,defaultWidth,Columns:0{Key:Value;...}" followed by "index{...}" entries separated by tabs.
        ''' Keys: Name, Caption, Width, Visible, AllowMerging, AllowEditing, AllowSorting, AllowResizing, AllowDragging,
        ''' DataType, Format, ComboList, EditMask, TextAlign, ImageAlign, Style and StyleFixed ("Key:Value;" inside quotes).
        ''' </summary>
        <Browsable(False)> _
        Public Property ColumnInfo() As String
            Get
                Dim sb As New System.Text.StringBuilder
                sb.Append(m_Cols.Count & "," & m_Cols.Fixed & ",0,0,0," & m_Cols.DefaultSize & ",Columns:")
                For Each c As Column In m_Cols
                    sb.Append(c.Index & "{")
                    If c.Name <> "" Then sb.Append("Name:""" & c.Name.Replace("""", """""") & """;")
                    If c.StoredCaption IsNot Nothing Then sb.Append("Caption:""" & c.Caption.Replace("""", """""") & """;")
                    If c.m_Width >= 0 Then sb.Append("Width:" & c.m_Width & ";")
                    If Not c.Visible Then sb.Append("Visible:False;")
                    If c.AllowMerging Then sb.Append("AllowMerging:True;")
                    If Not c.AllowEditing Then sb.Append("AllowEditing:False;")
                    If c.DataType IsNot Nothing Then sb.Append("DataType:" & c.DataType.FullName & ";")
                    If c.Format <> "" Then sb.Append("Format:""" & c.Format & """;")
                    If c.m_Style IsNot Nothing Then sb.Append("Style:""" & c.m_Style.BuildString().Replace("""", """""") & """;")
                    If c.m_StyleFixed IsNot Nothing Then sb.Append("StyleFixed:""" & c.m_StyleFixed.BuildString().Replace("""", """""") & """;")
                    sb.Append("}" & vbTab)
                Next
                Return sb.ToString()
            End Get
            Set(ByVal value As String)
                If value Is Nothing OrElse value = "" Then Return
                Dim p As Integer = value.IndexOf("Columns:", StringComparison.Ordinal)
                Dim head As String = If(p >= 0, value.Substring(0, Math.Max(0, p)), value)
                Dim nums() As String = head.Split(","c)
                If nums.Length > 0 AndAlso IsNumeric(nums(0)) Then m_Cols.Count = CInt(nums(0))
                If nums.Length > 1 AndAlso IsNumeric(nums(1)) Then m_Cols.Fixed = CInt(nums(1))
                If nums.Length > 5 AndAlso IsNumeric(nums(5)) AndAlso CInt(nums(5)) > 0 Then m_Cols.DefaultSize = CInt(nums(5))
                If p < 0 Then Return
                Dim rest As String = value.Substring(p + "Columns:".Length)
                For Each entry As String In SplitColumnEntries(rest)
                    Dim brace As Integer = entry.IndexOf("{"c)
                    If brace <= 0 Then Continue For
                    Dim idx As Integer
                    If Not Integer.TryParse(entry.Substring(0, brace).Trim(), idx) Then Continue For
                    If idx < 0 OrElse idx >= m_Cols.Count Then Continue For
                    Dim body As String = entry.Substring(brace + 1)
                    If body.EndsWith("}") Then body = body.Substring(0, body.Length - 1)
                    ApplyColumnSettings(m_Cols(idx), body)
                Next
                LayoutChanged()
            End Set
        End Property

        ''' <summary>Splits "0{...}\t1{...}\t" at the tabs that are outside quotes and braces.</summary>
        Private Shared Function SplitColumnEntries(ByVal s As String) As List(Of String)
            Dim list As New List(Of String)
            Dim sb As New System.Text.StringBuilder
            Dim inQuote As Boolean
            Dim depth As Integer
            For Each ch As Char In s
                If ch = """"c Then inQuote = Not inQuote
                If Not inQuote Then
                    If ch = "{"c Then depth += 1
                    If ch = "}"c Then depth -= 1
                    If ch = ControlChars.Tab AndAlso depth = 0 Then
                        If sb.ToString().Trim() <> "" Then list.Add(sb.ToString().Trim())
                        sb.Length = 0
                        Continue For
                    End If
                End If
                sb.Append(ch)
            Next
            If sb.ToString().Trim() <> "" Then list.Add(sb.ToString().Trim())
            Return list
        End Function

        Private Sub ApplyColumnSettings(ByVal c As Column, ByVal body As String)
            For Each pair As KeyValuePair(Of String, String) In CellStyle.SplitPairs(body)
                Dim v As String = pair.Value
                Try
                    Select Case pair.Key.ToLowerInvariant()
                        Case "name" : c.Name = v
                        Case "caption" : c.Caption = v
                        Case "width" : c.Width = CInt(v)
                        Case "visible" : c.Visible = CBool(v)
                        Case "allowmerging" : c.AllowMerging = CBool(v)
                        Case "allowediting" : c.AllowEditing = CBool(v)
                        Case "allowsorting" : c.AllowSorting = CBool(v)
                        Case "allowresizing" : c.AllowResizing = CBool(v)
                        Case "allowdragging" : c.AllowDragging = CBool(v)
                        Case "datatype" : c.DataType = Type.GetType(v, False, True)
                        Case "format" : c.Format = v
                        Case "combolist" : c.ComboList = v
                        Case "editmask" : c.EditMask = v
                        Case "textalign" : c.TextAlign = [Enum].Parse(GetType(TextAlignEnum), v, True)
                        Case "imagealign" : c.ImageAlign = [Enum].Parse(GetType(ImageAlignEnum), v, True)
                        Case "style" : c.StyleNew.ParseString(v)
                        Case "stylefixed" : c.StyleFixedNew.ParseString(v)
                    End Select
                Catch
                End Try
            Next
        End Sub

#End Region

#Region "Cell data"

        Default Public Property Item(ByVal row As Integer, ByVal col As Integer) As Object
            Get
                Return GetData(row, col)
            End Get
            Set(ByVal value As Object)
                SetData(row, col, value)
            End Set
        End Property

        Default Public Property Item(ByVal row As Integer, ByVal colName As String) As Object
            Get
                Return GetData(row, ColIndex(colName))
            End Get
            Set(ByVal value As Object)
                SetData(row, ColIndex(colName), value)
            End Set
        End Property

        Private Function ColIndex(ByVal colName As String) As Integer
            Dim c As Integer = m_Cols.IndexOf(colName)
            If c < 0 Then Throw New ArgumentException("No column named " & colName)
            Return c
        End Function

        Private Function CellOf(ByVal row As Integer, ByVal col As Integer, ByVal create As Boolean) As CellInfo
            If row < 0 OrElse row >= m_Rows.Count OrElse col < 0 OrElse col >= m_Cols.Count Then
                If create Then Throw New ArgumentOutOfRangeException("row/col", "Cell (" & row & "," & col & ") is outside the grid.")
                Return Nothing
            End If
            Return m_Rows(row).Cell(m_Cols(col), create)
        End Function

        Public Function GetData(ByVal row As Integer, ByVal col As Integer) As Object
            If row < 0 OrElse row >= m_Rows.Count OrElse col < 0 OrElse col >= m_Cols.Count Then
                Throw New ArgumentOutOfRangeException("row/col", "Cell (" & row & "," & col & ") is outside the grid.")
            End If
            Dim ci As CellInfo = CellOf(row, col, False)
            If ci Is Nothing Then Return Nothing
            Return ci.Data
        End Function

        Public Function GetData(ByVal row As Integer, ByVal colName As String) As Object
            Return GetData(row, ColIndex(colName))
        End Function

        Public Function SetData(ByVal row As Integer, ByVal col As Integer, ByVal value As Object) As Boolean
            Return SetData(row, col, value, True)
        End Function

        Public Function SetData(ByVal row As Integer, ByVal colName As String, ByVal value As Object) As Boolean
            Return SetData(row, ColIndex(colName), value, True)
        End Function

        ''' <summary>Stores a value; with coerce, converts it to the column's DataType first (False when it can't).</summary>
        Public Function SetData(ByVal row As Integer, ByVal col As Integer, ByVal value As Object, ByVal coerce As Boolean) As Boolean
            Dim ci As CellInfo = CellOf(row, col, True)
            If coerce AndAlso value IsNot Nothing AndAlso row >= m_Rows.Fixed Then
                Dim t As Type = m_Cols(col).DataType
                If t IsNot Nothing AndAlso Not t.IsInstanceOfType(value) Then
                    If TypeOf value Is DBNull OrElse (TypeOf value Is String AndAlso CStr(value) = "" AndAlso t IsNot GetType(String)) Then
                        value = Nothing
                    Else
                        Try
                            value = Convert.ChangeType(value, t)
                        Catch
                            Return False
                        End Try
                    End If
                End If
            End If
            ci.Data = value
            InvalidateCell(row, col)
            Return True
        End Function

        ''' <summary>The text a cell shows: mapped through DataMap, formatted with the column's Format.</summary>
        Public Function GetDataDisplay(ByVal row As Integer, ByVal col As Integer) As String
            Dim v As Object = GetData(row, col)
            Return FormatValue(v, row, col)
        End Function

        Public Function GetDataDisplay(ByVal row As Integer, ByVal colName As String) As String
            Return GetDataDisplay(row, ColIndex(colName))
        End Function

        Friend Function FormatValue(ByVal v As Object, ByVal row As Integer, ByVal col As Integer) As String
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return ""
            Dim fixedCell As Boolean = row < m_Rows.Fixed OrElse col < m_Cols.Fixed
            If Not fixedCell Then
                Dim map As IDictionary = DataMapOf(row, col)
                If map IsNot Nothing Then
                    If map.Contains(v) Then
                        Dim m As Object = map(v)
                        If m Is Nothing Then Return ""
                        Return m.ToString()
                    End If
                    For Each k As Object In map.Keys
                        If k IsNot Nothing AndAlso k.ToString() = v.ToString() Then
                            Dim m As Object = map(k)
                            If m Is Nothing Then Return ""
                            Return m.ToString()
                        End If
                    Next
                End If
                Dim fmt As String = FormatOf(row, col)
                If fmt <> "" AndAlso TypeOf v Is IFormattable Then
                    Try
                        Return CType(v, IFormattable).ToString(fmt, Nothing)
                    Catch
                    End Try
                End If
            End If
            If TypeOf v Is Image Then Return ""
            Return v.ToString()
        End Function

        Private Function DataMapOf(ByVal row As Integer, ByVal col As Integer) As IDictionary
            Dim ci As CellInfo = CellOf(row, col, False)
            If ci IsNot Nothing AndAlso ci.Style IsNot Nothing AndAlso ci.Style.DataMap IsNot Nothing Then Return ci.Style.DataMap
            If m_Rows(row).DataMap IsNot Nothing Then Return m_Rows(row).DataMap
            If m_Cols(col).DataMap IsNot Nothing Then Return m_Cols(col).DataMap
            If m_Cols(col).m_Style IsNot Nothing AndAlso m_Cols(col).m_Style.DataMap IsNot Nothing Then Return m_Cols(col).m_Style.DataMap
            Return Nothing
        End Function

        Private Function FormatOf(ByVal row As Integer, ByVal col As Integer) As String
            Dim ci As CellInfo = CellOf(row, col, False)
            If ci IsNot Nothing AndAlso ci.Style IsNot Nothing AndAlso ci.Style.Format <> "" Then Return ci.Style.Format
            If m_Cols(col).Format <> "" Then Return m_Cols(col).Format
            If m_Cols(col).m_Style IsNot Nothing Then Return m_Cols(col).m_Style.Format
            Return ""
        End Function

        ''' <summary>The drop-down list for a cell: the cell's style's ComboList, else the row's, else the column's.</summary>
        Friend Function ComboListOf(ByVal row As Integer, ByVal col As Integer) As String
            Dim ci As CellInfo = CellOf(row, col, False)
            If ci IsNot Nothing AndAlso ci.Style IsNot Nothing AndAlso ci.Style.ComboList <> "" Then Return ci.Style.ComboList
            If m_Rows(row).ComboList <> "" Then Return m_Rows(row).ComboList
            If m_Rows(row).m_Style IsNot Nothing AndAlso m_Rows(row).m_Style.ComboList <> "" Then Return m_Rows(row).m_Style.ComboList
            If m_Cols(col).ComboList <> "" Then Return m_Cols(col).ComboList
            If m_Cols(col).m_Style IsNot Nothing Then Return m_Cols(col).m_Style.ComboList
            Return ""
        End Function

        Public Function GetUserData(ByVal row As Integer, ByVal col As Integer) As Object
            Dim ci As CellInfo = CellOf(row, col, False)
            If ci Is Nothing Then Return Nothing
            Return ci.UserData
        End Function

        Public Sub SetUserData(ByVal row As Integer, ByVal col As Integer, ByVal value As Object)
            CellOf(row, col, True).UserData = value
        End Sub

        ''' <summary>The style given to one cell, or Nothing.</summary>
        Public Function GetCellStyle(ByVal row As Integer, ByVal col As Integer) As CellStyle
            Dim ci As CellInfo = CellOf(row, col, False)
            If ci Is Nothing Then Return Nothing
            Return ci.Style
        End Function

        Public Sub SetCellStyle(ByVal row As Integer, ByVal col As Integer, ByVal style As CellStyle)
            CellOf(row, col, True).Style = style
            InvalidateCell(row, col)
        End Sub

        Public Function GetCellImage(ByVal row As Integer, ByVal col As Integer) As Image
            Dim ci As CellInfo = CellOf(row, col, False)
            If ci Is Nothing Then Return Nothing
            Return ci.Image
        End Function

        Public Sub SetCellImage(ByVal row As Integer, ByVal col As Integer, ByVal image As Image)
            CellOf(row, col, True).Image = image
            InvalidateCell(row, col)
        End Sub

        ''' <summary>The check box shown in a cell (None when it has none); a Boolean column's cells show their value.</summary>
        Public Function GetCellCheck(ByVal row As Integer, ByVal col As Integer) As CheckEnum
            Dim ci As CellInfo = CellOf(row, col, False)
            If ci IsNot Nothing AndAlso ci.Check <> CheckEnum.None Then Return ci.Check
            If IsBoolCell(row, col) Then
                Dim v As Object = Nothing
                If ci IsNot Nothing Then v = ci.Data
                Dim b As Boolean
                Try
                    b = v IsNot Nothing AndAlso Not TypeOf v Is DBNull AndAlso CBool(v)
                Catch
                    b = False
                End Try
                Return If(b, CheckEnum.Checked, CheckEnum.Unchecked)
            End If
            Return CheckEnum.None
        End Function

        ''' <summary>Sets the check box of a cell; in a Boolean column it sets the value.</summary>
        Public Sub SetCellCheck(ByVal row As Integer, ByVal col As Integer, ByVal check As CheckEnum)
            If IsBoolCell(row, col) Then
                Dim ci As CellInfo = CellOf(row, col, True)
                ci.Check = CheckEnum.None
                ci.Data = (check = CheckEnum.Checked)
            Else
                CellOf(row, col, True).Check = check
            End If
            InvalidateCell(row, col)
        End Sub

        ''' <summary>A scrollable cell of a column whose DataType is Boolean: drawn as a check box.</summary>
        Friend Function IsBoolCell(ByVal row As Integer, ByVal col As Integer) As Boolean
            If row < m_Rows.Fixed OrElse col < m_Cols.Fixed OrElse row >= m_Rows.Count OrElse col >= m_Cols.Count Then Return False
            If m_Rows(row).IsNode Then Return False
            Return m_Cols(col).DataType Is GetType(Boolean)
        End Function

        Public Function GetCellRange(ByVal row As Integer, ByVal col As Integer) As CellRange
            Return New CellRange(Me, row, col, row, col)
        End Function

        Public Function GetCellRange(ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer) As CellRange
            Return New CellRange(Me, row1, col1, row2, col2)
        End Function

        ''' <summary>Adds a row at the end; the text's tab-separated parts fill the cells from column 0.</summary>
        Public Function AddItem(ByVal item As String) As Row
            Return AddItem(item, m_Rows.Count)
        End Function

        Public Function AddItem(ByVal item As String, ByVal index As Integer) As Row
            Dim r As Row
            If index >= m_Rows.Count Then
                r = m_Rows.Add()
            Else
                r = m_Rows.Insert(index)
            End If
            If item IsNot Nothing Then
                Dim parts() As String = item.Split(ControlChars.Tab)
                For c As Integer = 0 To Math.Min(parts.Length, m_Cols.Count) - 1
                    SetData(r.Index, c, parts(c))
                Next
            End If
            Return r
        End Function

        Public Sub RemoveItem()
            If m_Rows.Count > m_Rows.Fixed Then m_Rows.Remove(m_Rows.Count - 1)
        End Sub

        Public Sub RemoveItem(ByVal index As Integer)
            m_Rows.Remove(index)
        End Sub

        ''' <summary>First row from rowStart whose cell in col equals the text (or starts with it); -1 when none.</summary>
        Public Function FindRow(ByVal value As Object, ByVal rowStart As Integer, ByVal col As Integer, ByVal caseSensitive As Boolean, ByVal fullMatch As Boolean, ByVal wrap As Boolean) As Integer
            If col < 0 OrElse col >= m_Cols.Count OrElse m_Rows.Count = 0 Then Return -1
            Dim s As String = If(value Is Nothing, "", CStr(If(TypeOf value Is String, value, Convert.ToString(value))))
            Dim cmp As StringComparison = If(caseSensitive, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
            If rowStart < 0 Then rowStart = 0
            Dim order As New List(Of Integer)
            For r As Integer = rowStart To m_Rows.Count - 1
                order.Add(r)
            Next
            If wrap Then
                ' wraps round to the first scrollable row
                For r As Integer = m_Rows.Fixed To Math.Min(rowStart, m_Rows.Count) - 1
                    order.Add(r)
                Next
            End If
            For Each r As Integer In order
                Dim v As Object = GetData(r, col)
                Dim t As String = If(v Is Nothing, "", Convert.ToString(v))
                If fullMatch Then
                    If String.Equals(t, s, cmp) Then Return r
                Else
                    If t.StartsWith(s, cmp) Then Return r
                End If
            Next
            Return -1
        End Function

        Public Function FindRow(ByVal value As String, ByVal rowStart As Integer, ByVal col As Integer, ByVal wrap As Boolean) As Integer
            Return FindRow(value, rowStart, col, False, True, wrap)
        End Function

        ''' <summary>Empties the cells (values, styles, images, checks) and the row/column styles.</summary>
        Public Sub Clear()
            For Each r As Row In m_Rows
                r.m_Cells.Clear()
            Next
            Invalidate()
        End Sub

        ''' <summary>Called when row 0 is made: the columns' captions go into it.</summary>
        Friend Sub InitCaptionRow()
            If m_Rows.Fixed <= 0 Then Return
            For Each c As Column In m_Cols
                If c.StoredCaption IsNot Nothing Then m_Rows(0).Cell(c, True).Data = c.StoredCaption
            Next
        End Sub

#End Region

#Region "Cursor and selection"

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Property Row() As Integer
            Get
                Return m_Row
            End Get
            Set(ByVal value As Integer)
                MoveCursor(value, m_Col, value, m_Col, False)
            End Set
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Property Col() As Integer
            Get
                Return m_Col
            End Get
            Set(ByVal value As Integer)
                MoveCursor(m_Row, value, m_Row, value, False)
            End Set
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Property RowSel() As Integer
            Get
                Return m_RowSel
            End Get
            Set(ByVal value As Integer)
                MoveCursor(m_Row, m_Col, value, m_ColSel, False)
            End Set
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Property ColSel() As Integer
            Get
                Return m_ColSel
            End Get
            Set(ByVal value As Integer)
                MoveCursor(m_Row, m_Col, m_RowSel, value, False)
            End Set
        End Property

        ''' <summary>The selected block; in the row modes it spans all columns.</summary>
        <Browsable(False)> _
        Public ReadOnly Property Selection() As CellRange
            Get
                Return SelectionOf(m_Row, m_Col, m_RowSel, m_ColSel)
            End Get
        End Property

        Private Function SelectionOf(ByVal row As Integer, ByVal col As Integer, ByVal rowSel As Integer, ByVal colSel As Integer) As CellRange
            Dim cr As New CellRange(Me, row, col, rowSel, colSel)
            Select Case m_SelectionMode
                Case SelectionModeEnum.Row, SelectionModeEnum.ListBox
                    If m_SelectionMode = SelectionModeEnum.Row Then cr.r2 = row
                    If row >= 0 Then
                        cr.c1 = m_Cols.Fixed
                        cr.c2 = m_Cols.Count - 1
                    End If
                Case SelectionModeEnum.Column
                    cr.c2 = col
                    If col >= 0 Then
                        cr.r1 = m_Rows.Fixed
                        cr.r2 = m_Rows.Count - 1
                    End If
            End Select
            Return cr
        End Function

        Public Sub [Select](ByVal row As Integer, ByVal col As Integer)
            MoveCursor(row, col, row, col, False)
        End Sub

        Public Sub [Select](ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer)
            MoveCursor(row1, col1, row2, col2, False)
        End Sub

        ''' <summary>
        ''' Moves the cursor/selection, raising BeforeRowColChange and BeforeSelChange (either may cancel),
        ''' then LeaveCell, AfterRowColChange, AfterSelChange and EnterCell. An open editor is finished first.
        ''' </summary>
        Friend Function MoveCursor(ByVal row As Integer, ByVal col As Integer, ByVal rowSel As Integer, ByVal colSel As Integer, ByVal show As Boolean) As Boolean
            row = Math.Min(row, m_Rows.Count - 1) : rowSel = Math.Min(rowSel, m_Rows.Count - 1)
            col = Math.Min(col, m_Cols.Count - 1) : colSel = Math.Min(colSel, m_Cols.Count - 1)
            If row < 0 Then row = -1
            If col < 0 Then col = -1
            If rowSel < 0 Then rowSel = row
            If colSel < 0 Then colSel = col
            Dim cursorMoves As Boolean = (row <> m_Row OrElse col <> m_Col)
            Dim oldSel As CellRange = Selection
            Dim newSel As CellRange = SelectionOf(row, col, rowSel, colSel)
            Dim selMoves As Boolean = cursorMoves OrElse Not SameRange(oldSel, newSel)
            If Not selMoves Then
                If show Then ShowCell(row, col)
                Return True
            End If
            If m_Editing IsNot Nothing Then
                If Not FinishEditing(False) Then Return False
            End If
            If cursorMoves Then
                Dim e As New RangeEventArgs(New CellRange(Me, m_Row, m_Col, m_Row, m_Col), New CellRange(Me, row, col, row, col))
                RaiseEvent BeforeRowColChange(Me, e)
                If e.Cancel Then Return False
            End If
            Dim es As New RangeEventArgs(oldSel, newSel)
            RaiseEvent BeforeSelChange(Me, es)
            If es.Cancel Then Return False
            Dim oldRow As Integer = m_Row, oldCol As Integer = m_Col
            If cursorMoves Then RaiseEvent LeaveCell(Me, EventArgs.Empty)
            m_Row = row : m_Col = col : m_RowSel = rowSel : m_ColSel = colSel
            If show Then ShowCell(row, col)
            Invalidate()
            If cursorMoves Then
                RaiseEvent AfterRowColChange(Me, New RangeEventArgs(New CellRange(Me, oldRow, oldCol, oldRow, oldCol), New CellRange(Me, m_Row, m_Col, m_Row, m_Col)))
            End If
            RaiseEvent AfterSelChange(Me, New RangeEventArgs(oldSel, Selection))
            If cursorMoves Then RaiseEvent EnterCell(Me, EventArgs.Empty)
            Return True
        End Function

        Private Shared Function SameRange(ByVal a As CellRange, ByVal b As CellRange) As Boolean
            Return a.r1 = b.r1 AndAlso a.r2 = b.r2 AndAlso a.c1 = b.c1 AndAlso a.c2 = b.c2
        End Function

        ''' <summary>Keeps the cursor inside the grid after rows/columns were removed (none when only fixed ones are left).</summary>
        Friend Sub ClampCursor()
            If m_Row >= m_Rows.Count Then m_Row = If(m_Rows.Count - 1 < m_Rows.Fixed, -1, m_Rows.Count - 1)
            If m_RowSel >= m_Rows.Count OrElse m_Row < 0 Then m_RowSel = m_Row
            If m_Col >= m_Cols.Count Then m_Col = If(m_Cols.Count - 1 < m_Cols.Fixed, -1, m_Cols.Count - 1)
            If m_ColSel >= m_Cols.Count OrElse m_Col < 0 Then m_ColSel = m_Col
        End Sub

        ''' <summary>Row under the mouse (-1 outside the cells).</summary>
        <Browsable(False)> _
        Public ReadOnly Property MouseRow() As Integer
            Get
                Dim p As Point = PointToClient(Control.MousePosition)
                Return RowAt(p.Y)
            End Get
        End Property

        <Browsable(False)> _
        Public ReadOnly Property MouseCol() As Integer
            Get
                Dim p As Point = PointToClient(Control.MousePosition)
                Return ColAt(p.X)
            End Get
        End Property

#End Region

#Region "Layout"

        ''' <summary>Sizes or counts changed: the layout and the scroll bars are worked out again when next needed.</summary>
        Friend Sub LayoutChanged()
            m_LayoutValid = False
            m_ScrollDirty = True
            If m_Initializing OrElse Not m_Redraw Then Return
            If m_Editing IsNot Nothing Then PositionEditor()
            Invalidate()
        End Sub

        Private m_ScrollDirty As Boolean = True

        Friend Sub RowsChanged()
            ClampCursor()
            If m_Row < 0 AndAlso m_Rows.Count > m_Rows.Fixed AndAlso m_Cols.Count > 0 Then
                m_Row = m_Rows.Fixed : m_RowSel = m_Row
                ' The first data row brings the cursor to the first data column, also from the row-number column.
                If m_Col < m_Cols.Fixed Then m_Col = Math.Min(m_Cols.Fixed, m_Cols.Count - 1) : m_ColSel = m_Col
            End If
            LayoutChanged()
        End Sub

        Friend Sub RowsInserted(ByVal index As Integer, ByVal count As Integer)
            If m_Row >= index Then m_Row += count
            If m_RowSel >= index Then m_RowSel += count
            RowsChanged()
        End Sub

        Friend Sub RowsRemoved(ByVal index As Integer, ByVal count As Integer)
            If m_Row >= index + count Then
                m_Row -= count
            ElseIf m_Row >= index Then
                m_Row = Math.Min(index, m_Rows.Count - 1)
            End If
            If m_RowSel >= index + count Then
                m_RowSel -= count
            ElseIf m_RowSel >= index Then
                m_RowSel = m_Row
            End If
            RowsChanged()
        End Sub

        Friend Sub ColsChanged()
            ClampCursor()
            If m_Col < 0 AndAlso m_Cols.Count > m_Cols.Fixed AndAlso m_Row >= 0 Then
                m_Col = m_Cols.Fixed : m_ColSel = m_Col
            End If
            LayoutChanged()
        End Sub

        ''' <summary>Works out each shown row's top and each column's left (in unscrolled pixels).</summary>
        Friend Sub EnsureLayout()
            If m_LayoutValid Then Return
            Dim y As Integer = 0
            Dim nFixedRows As Integer = Math.Min(m_Rows.Count, m_Rows.Fixed + m_Rows.Frozen)
            m_FixedHeight = 0
            For i As Integer = 0 To m_Rows.Count - 1
                Dim r As Row = m_Rows(i)
                r.m_Top = y
                y += r.HeightDisplay
                If i = nFixedRows - 1 Then m_FixedHeight = y
            Next
            m_TotalHeight = y
            Dim x As Integer = 0
            Dim nFixedCols As Integer = Math.Min(m_Cols.Count, m_Cols.Fixed + m_Cols.Frozen)
            m_FixedWidth = 0
            For i As Integer = 0 To m_Cols.Count - 1
                Dim c As Column = m_Cols(i)
                c.m_Left = x
                x += c.WidthDisplay
                If i = nFixedCols - 1 Then m_FixedWidth = x
            Next
            m_TotalWidth = x
            m_LayoutValid = True
        End Sub

        ''' <summary>The drawn width of a column: with ExtendLastCol the last visible one fills the width left.</summary>
        Friend Function ColDrawWidth(ByVal col As Integer) As Integer
            Dim c As Column = m_Cols(col)
            Dim w As Integer = c.WidthDisplay
            If m_ExtendLastCol AndAlso w > 0 AndAlso col = LastVisibleCol() Then
                EnsureLayout()
                Dim room As Integer = CellArea.Width - (m_TotalWidth - w)
                If room > w Then w = room
            End If
            Return w
        End Function

        Private Function LastVisibleCol() As Integer
            For i As Integer = m_Cols.Count - 1 To 0 Step -1
                If m_Cols(i).Visible Then Return i
            Next
            Return -1
        End Function

        Friend ReadOnly Property BorderWidth() As Integer
            Get
                Select Case m_BorderStyle
                    Case Util.BaseControls.BorderStyleEnum.None : Return 0
                    Case Util.BaseControls.BorderStyleEnum.Fixed3D : Return 2
                    Case Else : Return 1
                End Select
            End Get
        End Property

        ''' <summary>The part of the control that shows cells (inside the border, beside the scroll bars).</summary>
        Friend ReadOnly Property CellArea() As Rectangle
            Get
                If m_ScrollDirty AndAlso Not m_InScrollUpdate Then UpdateScrollBars()
                Dim r As Rectangle = DisplayRectangle
                Dim top As Integer, bottom As Integer
                DockedHeights(top, bottom)
                Return New Rectangle(r.X, r.Y + top, r.Width, Math.Max(0, r.Height - top - bottom))
            End Get
        End Property

        ''' <summary>Inside the border, beside the scroll bars: where docked child controls (a footer grid) go.</summary>
        Public Overrides ReadOnly Property DisplayRectangle() As Rectangle
            Get
                Dim b As Integer = BorderWidth
                Dim r As New Rectangle(b, b, Math.Max(0, ClientSize.Width - 2 * b), Math.Max(0, ClientSize.Height - 2 * b))
                If m_VScroll IsNot Nothing AndAlso m_VScroll.Visible Then r.Width = Math.Max(0, r.Width - m_VScroll.Width)
                If m_HScroll IsNot Nothing AndAlso m_HScroll.Visible Then r.Height = Math.Max(0, r.Height - m_HScroll.Height)
                Return r
            End Get
        End Property

        ''' <summary>Heights taken by child controls docked at the top and at the bottom.</summary>
        Private Sub DockedHeights(ByRef top As Integer, ByRef bottom As Integer)
            top = 0 : bottom = 0
            For Each c As Control In Controls
                If Not c.Visible OrElse c Is m_HScroll OrElse c Is m_VScroll OrElse c Is m_Editing Then Continue For
                If c.Dock = DockStyle.Top Then top += c.Height
                If c.Dock = DockStyle.Bottom Then bottom += c.Height
            Next
        End Sub

        Protected Overrides Sub OnLayout(ByVal levent As LayoutEventArgs)
            MyBase.OnLayout(levent)
            If Not m_InScrollUpdate Then
                m_ScrollDirty = True
                Invalidate()
            End If
        End Sub

        ''' <summary>Left of a column on screen (client pixels).</summary>
        Friend Function ColX(ByVal col As Integer) As Integer
            EnsureLayout()
            Dim x As Integer = CellArea.Left + m_Cols(col).m_Left
            If col >= m_Cols.Fixed + m_Cols.Frozen Then x -= m_ScrollX
            Return x
        End Function

        ''' <summary>Top of a row on screen (client pixels).</summary>
        Friend Function RowY(ByVal row As Integer) As Integer
            EnsureLayout()
            Dim y As Integer = CellArea.Top + m_Rows(row).m_Top
            If row >= m_Rows.Fixed + m_Rows.Frozen Then y -= m_ScrollY
            Return y
        End Function

        ''' <summary>A cell's rectangle on screen (client pixels).</summary>
        Friend Function CellRect(ByVal row As Integer, ByVal col As Integer) As Rectangle
            Return New Rectangle(ColX(col), RowY(row), ColDrawWidth(col), m_Rows(row).HeightDisplay)
        End Function

        ''' <summary>The row at a client y, or -1.</summary>
        Friend Function RowAt(ByVal y As Integer) As Integer
            EnsureLayout()
            Dim area As Rectangle = CellArea
            If y < area.Top OrElse y >= area.Bottom Then Return -1
            Dim py As Integer = y - area.Top
            Dim nFixed As Integer = Math.Min(m_Rows.Count, m_Rows.Fixed + m_Rows.Frozen)
            If py < m_FixedHeight Then
                For i As Integer = 0 To nFixed - 1
                    Dim r As Row = m_Rows(i)
                    If r.HeightDisplay > 0 AndAlso py >= r.m_Top AndAlso py < r.m_Top + r.HeightDisplay Then Return i
                Next
                Return -1
            End If
            Return FindRowAtContent(py + m_ScrollY, nFixed)
        End Function

        ''' <summary>Binary search for the shown row covering an unscrolled y.</summary>
        Private Function FindRowAtContent(ByVal cy As Integer, ByVal first As Integer) As Integer
            Dim lo As Integer = first, hi As Integer = m_Rows.Count - 1
            Do While lo <= hi
                Dim m As Integer = (lo + hi) \ 2
                If m_Rows(m).m_Top > cy Then
                    hi = m - 1
                Else
                    lo = m + 1
                End If
            Loop
            ' hi is the last row with top <= cy; step back over hidden rows of the same top
            Dim i As Integer = hi
            Do While i >= first
                Dim r As Row = m_Rows(i)
                If r.HeightDisplay > 0 Then
                    If cy < r.m_Top + r.HeightDisplay Then Return i
                    Return -1
                End If
                i -= 1
            Loop
            Return -1
        End Function

        ''' <summary>The column at a client x, or -1.</summary>
        Friend Function ColAt(ByVal x As Integer) As Integer
            EnsureLayout()
            Dim area As Rectangle = CellArea
            If x < area.Left OrElse x >= area.Right Then Return -1
            Dim px As Integer = x - area.Left
            Dim nFixed As Integer = Math.Min(m_Cols.Count, m_Cols.Fixed + m_Cols.Frozen)
            If px < m_FixedWidth Then
                For i As Integer = 0 To nFixed - 1
                    Dim c As Column = m_Cols(i)
                    If c.WidthDisplay > 0 AndAlso px >= c.m_Left AndAlso px < c.m_Left + ColDrawWidth(i) Then Return i
                Next
                Return -1
            End If
            Dim cx As Integer = px + m_ScrollX
            For i As Integer = nFixed To m_Cols.Count - 1
                Dim c As Column = m_Cols(i)
                Dim w As Integer = ColDrawWidth(i)
                If w > 0 AndAlso cx >= c.m_Left AndAlso cx < c.m_Left + w Then Return i
            Next
            Return -1
        End Function

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            m_ScrollDirty = True
            UpdateScrollBars()
            PositionEditor()
            MyBase.OnResize(e)
            Invalidate()
        End Sub

        ''' <summary>The control's colours are the cells' colours (the Normal style's).</summary>
        Protected Overrides Sub OnBackColorChanged(ByVal e As EventArgs)
            MyBase.OnBackColorChanged(e)
            If m_Styles IsNot Nothing Then m_Styles.Normal.BackColor = BackColor
        End Sub

        Protected Overrides Sub OnForeColorChanged(ByVal e As EventArgs)
            MyBase.OnForeColorChanged(e)
            If m_Styles IsNot Nothing Then m_Styles.Normal.ForeColor = ForeColor
        End Sub

        Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
            MyBase.OnFontChanged(e)
            LayoutChanged()
        End Sub

#End Region

#Region "Scrolling"

        ''' <summary>Scroll offset as a negative point (like AutoScrollPosition).</summary>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Property ScrollPosition() As Point
            Get
                Return New Point(-m_ScrollX, -m_ScrollY)
            End Get
            Set(ByVal value As Point)
                ScrollTo(-value.X, -value.Y)
            End Set
        End Property

        ''' <summary>The size of all cells (the area that scrolls through the view).</summary>
        <Browsable(False)> _
        Public ReadOnly Property ScrollableRectangle() As Rectangle
            Get
                EnsureLayout()
                Dim area As Rectangle = CellArea
                Return New Rectangle(area.Left + m_FixedWidth, area.Top + m_FixedHeight, Math.Max(0, area.Width - m_FixedWidth), Math.Max(0, area.Height - m_FixedHeight))
            End Get
        End Property

        Private Function MaxScrollX() As Integer
            EnsureLayout()
            Return Math.Max(0, m_TotalWidth - CellArea.Width)
        End Function

        Private Function MaxScrollY() As Integer
            EnsureLayout()
            Return Math.Max(0, m_TotalHeight - CellArea.Height)
        End Function

        ''' <summary>Scrolls to pixel offsets, raising BeforeScroll (may cancel) and AfterScroll.</summary>
        Friend Sub ScrollTo(ByVal x As Integer, ByVal y As Integer)
            x = Math.Max(0, Math.Min(x, MaxScrollX()))
            y = Math.Max(0, Math.Min(y, MaxScrollY()))
            If x = m_ScrollX AndAlso y = m_ScrollY Then Return
            Dim oldRange As CellRange = VisibleRange()
            Dim ox As Integer = m_ScrollX, oy As Integer = m_ScrollY
            m_ScrollX = x : m_ScrollY = y
            Dim newRange As CellRange = VisibleRange()
            m_ScrollX = ox : m_ScrollY = oy
            Dim e As New RangeEventArgs(oldRange, newRange)
            RaiseEvent BeforeScroll(Me, e)
            If e.Cancel Then Return
            m_ScrollX = x : m_ScrollY = y
            SyncScrollBars()
            PositionEditor()
            Invalidate()
            RaiseEvent AfterScroll(Me, New RangeEventArgs(oldRange, VisibleRange()))
        End Sub

        Private Function VisibleRange() As CellRange
            Return New CellRange(Me, TopRow, LeftCol, BottomRow, RightCol)
        End Function

        ''' <summary>First scrollable row in view; setting it scrolls that row to the top.</summary>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Property TopRow() As Integer
            Get
                EnsureLayout()
                Dim nFixed As Integer = Math.Min(m_Rows.Count, m_Rows.Fixed + m_Rows.Frozen)
                For i As Integer = nFixed To m_Rows.Count - 1
                    Dim r As Row = m_Rows(i)
                    If r.HeightDisplay > 0 AndAlso r.m_Top + r.HeightDisplay > m_FixedHeight + m_ScrollY Then Return i
                Next
                Return -1
            End Get
            Set(ByVal value As Integer)
                If value < 0 OrElse value >= m_Rows.Count Then Return
                EnsureLayout()
                ScrollTo(m_ScrollX, m_Rows(value).m_Top - m_FixedHeight)
            End Set
        End Property

        Friend ReadOnly Property BottomRow() As Integer
            Get
                EnsureLayout()
                Dim limit As Integer = m_ScrollY + CellArea.Height
                Dim last As Integer = -1
                For i As Integer = Math.Max(0, TopRow) To m_Rows.Count - 1
                    Dim r As Row = m_Rows(i)
                    If r.m_Top >= limit Then Exit For
                    If r.HeightDisplay > 0 Then last = i
                Next
                Return last
            End Get
        End Property

        Friend ReadOnly Property LeftCol() As Integer
            Get
                EnsureLayout()
                Dim nFixed As Integer = Math.Min(m_Cols.Count, m_Cols.Fixed + m_Cols.Frozen)
                For i As Integer = nFixed To m_Cols.Count - 1
                    Dim c As Column = m_Cols(i)
                    If c.WidthDisplay > 0 AndAlso c.m_Left + c.WidthDisplay > m_FixedWidth + m_ScrollX Then Return i
                Next
                Return -1
            End Get
        End Property

        Friend ReadOnly Property RightCol() As Integer
            Get
                EnsureLayout()
                Dim limit As Integer = m_ScrollX + CellArea.Width
                Dim last As Integer = -1
                For i As Integer = Math.Max(0, LeftCol) To m_Cols.Count - 1
                    Dim c As Column = m_Cols(i)
                    If c.m_Left >= limit Then Exit For
                    If c.WidthDisplay > 0 Then last = i
                Next
                Return last
            End Get
        End Property

        ''' <summary>Scrolls so that the cell is in view.</summary>
        Public Sub ShowCell(ByVal row As Integer, ByVal col As Integer)
            EnsureLayout()
            Dim area As Rectangle = CellArea
            Dim x As Integer = m_ScrollX, y As Integer = m_ScrollY
            If row >= m_Rows.Fixed + m_Rows.Frozen AndAlso row < m_Rows.Count Then
                Dim r As Row = m_Rows(row)
                Dim viewH As Integer = area.Height - m_FixedHeight
                If r.m_Top - m_FixedHeight < y Then
                    y = r.m_Top - m_FixedHeight
                ElseIf r.m_Top + r.HeightDisplay - m_FixedHeight > y + viewH Then
                    y = r.m_Top + r.HeightDisplay - m_FixedHeight - viewH
                End If
            End If
            If col >= m_Cols.Fixed + m_Cols.Frozen AndAlso col < m_Cols.Count Then
                Dim c As Column = m_Cols(col)
                Dim viewW As Integer = area.Width - m_FixedWidth
                If c.m_Left - m_FixedWidth < x Then
                    x = c.m_Left - m_FixedWidth
                ElseIf c.m_Left + c.WidthDisplay - m_FixedWidth > x + viewW Then
                    x = Math.Min(c.m_Left - m_FixedWidth, c.m_Left + c.WidthDisplay - m_FixedWidth - viewW)
                End If
            End If
            ScrollTo(x, y)
        End Sub

        Private Sub UpdateScrollBars()
            If m_InScrollUpdate Then Return
            m_InScrollUpdate = True
            m_ScrollDirty = False
            Try
                EnsureLayout()
                Dim b As Integer = BorderWidth
                Dim w As Integer = Math.Max(0, ClientSize.Width - 2 * b)
                Dim h As Integer = Math.Max(0, ClientSize.Height - 2 * b)
                Dim dTop As Integer, dBottom As Integer
                DockedHeights(dTop, dBottom)
                Dim ch As Integer = h - dTop - dBottom
                Dim allowH As Boolean = (m_ScrollBars And ScrollBars.Horizontal) <> 0
                Dim allowV As Boolean = (m_ScrollBars And ScrollBars.Vertical) <> 0
                Dim needV As Boolean = allowV AndAlso m_TotalHeight > ch
                Dim needH As Boolean = allowH AndAlso m_TotalWidth > w - If(needV, m_VScroll.Width, 0)
                If needH AndAlso Not needV Then needV = allowV AndAlso m_TotalHeight > ch - m_HScroll.Height
                Dim changed As Boolean = (m_VScroll.Visible <> needV OrElse m_HScroll.Visible <> needH)
                m_VScroll.Visible = needV
                m_HScroll.Visible = needH
                If needV Then m_VScroll.SetBounds(b + w - m_VScroll.Width, b, m_VScroll.Width, h - If(needH, m_HScroll.Height, 0))
                If needH Then m_HScroll.SetBounds(b, b + h - m_HScroll.Height, w - If(needV, m_VScroll.Width, 0), m_HScroll.Height)
                If changed Then PerformLayout()
                m_ScrollX = Math.Max(0, Math.Min(m_ScrollX, MaxScrollX()))
                m_ScrollY = Math.Max(0, Math.Min(m_ScrollY, MaxScrollY()))
                SyncScrollBars()
            Finally
                m_InScrollUpdate = False
            End Try
        End Sub

        Private Sub SyncScrollBars()
            Dim area As Rectangle = CellArea
            Dim wasIn As Boolean = m_InScrollUpdate
            m_InScrollUpdate = True
            Try
                If m_VScroll.Visible Then
                    Dim view As Integer = Math.Max(1, area.Height - m_FixedHeight)
                    m_VScroll.Minimum = 0
                    m_VScroll.Maximum = Math.Max(0, m_TotalHeight - m_FixedHeight - 1)
                    m_VScroll.LargeChange = view
                    m_VScroll.SmallChange = Math.Max(1, m_Rows.DefaultSize)
                    m_VScroll.Value = Math.Min(m_ScrollY, Math.Max(0, m_VScroll.Maximum))
                End If
                If m_HScroll.Visible Then
                    Dim view As Integer = Math.Max(1, area.Width - m_FixedWidth)
                    m_HScroll.Minimum = 0
                    m_HScroll.Maximum = Math.Max(0, m_TotalWidth - m_FixedWidth - 1)
                    m_HScroll.LargeChange = view
                    m_HScroll.SmallChange = 20
                    m_HScroll.Value = Math.Min(m_ScrollX, Math.Max(0, m_HScroll.Maximum))
                End If
            Finally
                m_InScrollUpdate = wasIn
            End Try
        End Sub

        Private Sub ScrollBar_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
            If m_InScrollUpdate Then Return
            If sender Is m_VScroll Then
                ScrollTo(m_ScrollX, m_VScroll.Value)
            Else
                ScrollTo(m_HScroll.Value, m_ScrollY)
            End If
        End Sub

        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            ScrollTo(m_ScrollX, m_ScrollY - CInt(e.Delta / 120 * 3 * m_Rows.DefaultSize))
        End Sub

#End Region

    End Class

End Namespace
