' Stand-in for Excel automation, Microsoft.Office.Interop.Excel (Excel is a host program that is not
' available here), with only the members this project calls. The workbooks are real files handed on to
' NPOI: Workbooks.Open reads an .xls or .xlsx file, Add makes a new book, cells are read and written
' (values, formulas, number formats, alignment, wrapping, widths and heights, merged cells, pictures),
' rows are copied, inserted and pasted, sheets are added (also from a template file), and SaveAs writes
' the book as .xls (format 56) or .xlsx (format 51), converting between the two when asked.
' Like Excel, a string written into a cell is read as it would be typed: numbers, dates, TRUE/FALSE and
' =formulas become such, other text stays text. Rows, columns and sheets count from 1.
' There is no COM here: Application carries the ProgId "Excel.Application", so CreateObject finds it.
' Not done: printing, charts, calculation beyond NPOI's formula evaluator, and pictures are not copied
' with copied rows (whole sheets keep theirs) and do not move when rows are inserted.

Imports System.IO
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util
Imports NPOI.HSSF.UserModel
Imports NPOI.XSSF.UserModel

Namespace Microsoft.Office.Interop.Excel

    Public Enum XlCellType
        xlCellTypeLastCell
    End Enum

    Public Enum XlReferenceStyle
        xlA1
    End Enum

    Public Enum XlHAlign
        xlHAlignCenter
    End Enum

    Public Enum XlVAlign
        xlVAlignCenter
    End Enum

    ''' <summary>File formats for SaveAs; the numbers are the ones the project passes.</summary>
    Public Enum XlFileFormat
        xlOpenXMLWorkbook = 51
        xlExcel8 = 56
    End Enum

#Region "Application"
    ''' <summary>The application: its workbooks, the sheets of the active one, and the copied range.</summary>
    <System.Runtime.InteropServices.ProgId("Excel.Application")>
    Public Class Application
        Private ReadOnly m_Workbooks As Workbooks
        Private m_Visible As Boolean
        Private m_DisplayAlerts As Boolean = True
        ''' <summary>The range that Copy put on the clipboard; Insert and Paste use it.</summary>
        Friend CutCopyRange As Range

        Public Sub New()
            m_Workbooks = New Workbooks(Me)
        End Sub

        Public ReadOnly Property Workbooks() As Workbooks
            Get
                Return m_Workbooks
            End Get
        End Property

        ''' <summary>The sheets of the active (last opened or added) workbook.</summary>
        Public ReadOnly Property Sheets() As Sheets
            Get
                Return ActiveWorkbook.Sheets
            End Get
        End Property

        Friend ReadOnly Property ActiveWorkbook() As Workbook
            Get
                If m_Workbooks.Count = 0 Then Throw New InvalidOperationException("No workbook is open.")
                Return m_Workbooks.Active
            End Get
        End Property

        ''' <summary>The window of the active workbook.</summary>
        Public ReadOnly Property ActiveWindow() As Window
            Get
                Return New Window(ActiveWorkbook)
            End Get
        End Property

        ''' <summary>The version this stand-in answers for: it reads and writes both .xls and .xlsx.</summary>
        Public ReadOnly Property Version() As String
            Get
                Return "16.0"
            End Get
        End Property

        ''' <summary>Whether the application is shown; there is no window here.</summary>
        Public Property Visible() As Boolean
            Get
                Return m_Visible
            End Get
            Set(ByVal Value As Boolean)
                m_Visible = Value
            End Set
        End Property

        ''' <summary>Whether prompts are shown; this stand-in never prompts.</summary>
        Public Property DisplayAlerts() As Boolean
            Get
                Return m_DisplayAlerts
            End Get
            Set(ByVal Value As Boolean)
                m_DisplayAlerts = Value
            End Set
        End Property

        ''' <summary>Closes every workbook without saving.</summary>
        Public Sub Quit()
            m_Workbooks.Close()
        End Sub
    End Class

    ''' <summary>The class form of Application, as the interop library offers it.</summary>
    Public Class ApplicationClass
        Inherits Application
    End Class

    ''' <summary>The window of a workbook; only its zoom is kept (on the active sheet).</summary>
    Public Class Window
        Private ReadOnly m_Book As Workbook

        Friend Sub New(ByVal Book As Workbook)
            m_Book = Book
        End Sub

        Public WriteOnly Property Zoom() As Object
            Set(ByVal Value As Object)
                m_Book.ActiveSheet.SetZoom(CInt(Value))
            End Set
        End Property
    End Class
#End Region

#Region "Workbooks"
    ''' <summary>The open workbooks; the last one opened or added is the active one.</summary>
    Public Class Workbooks
        Private ReadOnly m_App As Application
        Private ReadOnly m_List As New List(Of Workbook)

        Friend Sub New(ByVal App As Application)
            m_App = App
        End Sub

        Friend ReadOnly Property Count() As Integer
            Get
                Return m_List.Count
            End Get
        End Property

        Friend ReadOnly Property Active() As Workbook
            Get
                Return m_List(m_List.Count - 1)
            End Get
        End Property

        ''' <summary>Adds a new workbook with one empty sheet, Sheet1.</summary>
        Public Function Add(Optional ByVal Template As Object = Nothing) As Workbook
            Dim Book As IWorkbook = New XSSFWorkbook()
            Book.CreateSheet("Sheet1")
            Dim w As New Workbook(m_App, Book, "")
            m_List.Add(w)
            Return w
        End Function

        ''' <summary>Opens an .xls or .xlsx file (the password is for an encrypted file). The file is read whole and not kept open.</summary>
        Public Function Open(ByVal Filename As String, Optional ByVal UpdateLinks As Object = Nothing, Optional ByVal [ReadOnly] As Object = Nothing,
                             Optional ByVal Format As Object = Nothing, Optional ByVal Password As Object = Nothing) As Workbook
            Dim Book As IWorkbook
            Using Data As New MemoryStream(File.ReadAllBytes(Filename))
                Dim Pwd As String = If(Password Is Nothing OrElse TypeOf Password Is System.Reflection.Missing, "", CStr(Password))
                If Pwd <> "" Then
                    Book = WorkbookFactory.Create(Data, Pwd, False)
                Else
                    Book = WorkbookFactory.Create(Data, False)
                End If
            End Using
            Dim w As New Workbook(m_App, Book, Filename)
            m_List.Add(w)
            Return w
        End Function

        ''' <summary>Closes every workbook without saving.</summary>
        Public Sub Close()
            For Each w As Workbook In m_List.ToArray()
                w.Close()
            Next
        End Sub

        Friend Sub Remove(ByVal Book As Workbook)
            m_List.Remove(Book)
            If m_App.CutCopyRange IsNot Nothing AndAlso m_App.CutCopyRange.Owner.Parent Is Book Then m_App.CutCopyRange = Nothing
        End Sub
    End Class

    ''' <summary>A workbook held by NPOI.</summary>
    Public Class Workbook
        Friend ReadOnly App As Application
        Friend ReadOnly Book As IWorkbook
        Friend ReadOnly FileName As String
        Private ReadOnly m_Sheets As Sheets
        Private ReadOnly m_Worksheets As New Dictionary(Of ISheet, Worksheet)
        Private ReadOnly m_StyleCache As New Dictionary(Of String, ICellStyle)
        Private m_Saved As Boolean = True
        Private m_Evaluator As IFormulaEvaluator
        ''' <summary>The active sheet: the book's own at opening, then each sheet that is added.</summary>
        Friend ActiveSheet As ISheet

        Friend Sub New(ByVal App As Application, ByVal Book As IWorkbook, ByVal FileName As String)
            Me.App = App
            Me.Book = Book
            Me.FileName = FileName
            m_Sheets = New Sheets(Me)
            Dim Active As Integer = Book.ActiveSheetIndex
            If Active < 0 OrElse Active >= Book.NumberOfSheets Then Active = 0
            If Book.NumberOfSheets > 0 Then ActiveSheet = Book.GetSheetAt(Active)
        End Sub

        Public ReadOnly Property Sheets() As Sheets
            Get
                Return m_Sheets
            End Get
        End Property

        ''' <summary>Whether there are no unsaved changes. Close never saves, so this only records the flag.</summary>
        Public Property Saved() As Boolean
            Get
                Return m_Saved
            End Get
            Set(ByVal Value As Boolean)
                m_Saved = Value
            End Set
        End Property

        ''' <summary>Closes the workbook without saving it.</summary>
        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
            App.Workbooks.Remove(Me)
        End Sub

        Friend Function GetWorksheet(ByVal Sheet As ISheet) As Worksheet
            Dim w As Worksheet = Nothing
            If Not m_Worksheets.TryGetValue(Sheet, w) Then
                w = New Worksheet(Me, Sheet)
                m_Worksheets(Sheet) = w
            End If
            Return w
        End Function

        Friend ReadOnly Property Evaluator() As IFormulaEvaluator
            Get
                If m_Evaluator Is Nothing Then m_Evaluator = Book.GetCreationHelper().CreateFormulaEvaluator()
                m_Evaluator.ClearAllCachedResultValues()
                Return m_Evaluator
            End Get
        End Property

        Friend ReadOnly Property IsXlsx() As Boolean
            Get
                Return TypeOf Book Is XSSFWorkbook
            End Get
        End Property

        Friend ReadOnly Property MaxRow() As Integer
            Get
                Return If(IsXlsx, 1048576, 65536)
            End Get
        End Property

        Friend ReadOnly Property MaxColumn() As Integer
            Get
                Return If(IsXlsx, 16384, 256)
            End Get
        End Property

        ''' <summary>A style like Base with one change (named by Key) made by Change; equal requests share one style.</summary>
        Friend Function DerivedStyle(ByVal Base As ICellStyle, ByVal Key As String, ByVal Change As Action(Of ICellStyle)) As ICellStyle
            If Base Is Nothing Then Base = Book.GetCellStyleAt(0)
            Dim CacheKey As String = Base.Index & "|" & Key
            Dim Style As ICellStyle = Nothing
            If m_StyleCache.TryGetValue(CacheKey, Style) Then Return Style
            Style = Book.CreateCellStyle()
            Style.CloneStyleFrom(Base)
            Change(Style)
            m_StyleCache(CacheKey) = Style
            Return Style
        End Function

        ''' <summary>Writes the workbook: FileFormat 51 as .xlsx, 56 as .xls, none in the book's own format.</summary>
        Friend Sub SaveAs(ByVal Filename As String, ByVal FileFormat As Object, ByVal Active As ISheet)
            Dim ToXlsx As Boolean = IsXlsx
            If FileFormat IsNot Nothing AndAlso Not TypeOf FileFormat Is System.Reflection.Missing Then
                Select Case CInt(FileFormat)
                    Case XlFileFormat.xlOpenXMLWorkbook : ToXlsx = True
                    Case XlFileFormat.xlExcel8 : ToXlsx = False
                    Case Else : Throw New NotSupportedException("File format " & CInt(FileFormat) & " cannot be written here; 51 (.xlsx) and 56 (.xls) can.")
                End Select
            End If
            Dim Target As IWorkbook = Book
            If ToXlsx <> IsXlsx Then
                Target = If(ToXlsx, CType(New XSSFWorkbook(), IWorkbook), New HSSFWorkbook())
                Dim Styles As New Dictionary(Of Short, ICellStyle)
                For i As Integer = 0 To Book.NumberOfSheets - 1
                    SheetCopier.CopySheet(Book.GetSheetAt(i), Target.CreateSheet(Book.GetSheetName(i)), Styles)
                Next
            End If
            Dim ActiveIndex As Integer = If(Active IsNot Nothing, Book.GetSheetIndex(Active), 0)
            If ActiveIndex < 0 Then ActiveIndex = 0
            For i As Integer = 0 To Target.NumberOfSheets - 1
                Target.GetSheetAt(i).IsSelected = (i = ActiveIndex)
                Target.GetSheetAt(i).ForceFormulaRecalculation = True
            Next
            If Target.NumberOfSheets > 0 Then
                Target.SetActiveSheet(ActiveIndex)
                Target.FirstVisibleTab = 0
            End If
            Using Output As New FileStream(Filename, FileMode.Create, FileAccess.Write)
                Target.Write(Output, False)
            End Using
            m_Saved = True
        End Sub
    End Class

    ''' <summary>The sheets of a workbook, by position (from 1) or by name.</summary>
    Public Class Sheets
        Private ReadOnly m_Book As Workbook

        Friend Sub New(ByVal Book As Workbook)
            m_Book = Book
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return m_Book.Book.NumberOfSheets
            End Get
        End Property

        ''' <summary>The sheet at a position (from 1) or of a name; a missing sheet is an error.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As Worksheet
            Get
                Dim i As Integer
                If TypeOf Index Is String Then
                    i = m_Book.Book.GetSheetIndex(CStr(Index))
                    If i < 0 Then Throw New ArgumentException("There is no sheet named " & CStr(Index) & ".")
                Else
                    i = CInt(Index) - 1
                    If i < 0 OrElse i >= m_Book.Book.NumberOfSheets Then Throw New ArgumentOutOfRangeException("Index", "There is no sheet " & CStr(Index) & ".")
                End If
                Return m_Book.GetWorksheet(m_Book.Book.GetSheetAt(i))
            End Get
        End Property

        ''' <summary>
        ''' Adds Count empty sheets, or, when Type names a workbook file, copies of that file's sheets;
        ''' they go before Before, after After, or else before the active sheet, and the (first) new
        ''' sheet becomes the active one and is returned.
        ''' </summary>
        Public Function Add(Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing,
                            Optional ByVal Count As Object = Nothing, Optional ByVal Type As Object = Nothing) As Object
            Dim Book As IWorkbook = m_Book.Book
            Dim Position As Integer
            If IsGiven(Before) Then
                Position = Book.GetSheetIndex(CType(Before, Worksheet).Sheet)
            ElseIf IsGiven(After) Then
                Position = Book.GetSheetIndex(CType(After, Worksheet).Sheet) + 1
            ElseIf m_Book.ActiveSheet IsNot Nothing Then
                Position = Book.GetSheetIndex(m_Book.ActiveSheet)
            Else
                Position = Book.NumberOfSheets
            End If
            Dim Added As New List(Of ISheet)
            If IsGiven(Type) AndAlso TypeOf Type Is String Then
                Dim Source As IWorkbook
                Using Data As New MemoryStream(File.ReadAllBytes(CStr(Type)))
                    Source = WorkbookFactory.Create(Data, False)
                End Using
                Dim Styles As New Dictionary(Of Short, ICellStyle)
                For i As Integer = 0 To Source.NumberOfSheets - 1
                    Dim NewSheet As ISheet = Book.CreateSheet(FreeName(Source.GetSheetName(i)))
                    SheetCopier.CopySheet(Source.GetSheetAt(i), NewSheet, Styles)
                    Added.Add(NewSheet)
                Next
            Else
                Dim n As Integer = If(IsGiven(Count), CInt(Count), 1)
                For i As Integer = 1 To n
                    Dim k As Integer = Book.NumberOfSheets + 1
                    While Book.GetSheetIndex("Sheet" & k) >= 0
                        k += 1
                    End While
                    Added.Add(Book.CreateSheet("Sheet" & k))
                Next
            End If
            For i As Integer = 0 To Added.Count - 1
                Book.SetSheetOrder(Added(i).SheetName, Position + i)
            Next
            If Added.Count = 0 Then Return Nothing
            m_Book.ActiveSheet = Added(0)
            Return m_Book.GetWorksheet(Added(0))
        End Function

        Private Function FreeName(ByVal Name As String) As String
            If m_Book.Book.GetSheetIndex(Name) < 0 Then Return Name
            Dim k As Integer = 2
            While m_Book.Book.GetSheetIndex(Name & " (" & k & ")") >= 0
                k += 1
            End While
            Return Name & " (" & k & ")"
        End Function

        Friend Shared Function IsGiven(ByVal Value As Object) As Boolean
            Return Value IsNot Nothing AndAlso Not TypeOf Value Is System.Reflection.Missing
        End Function
    End Class
#End Region

#Region "Worksheet"
    ''' <summary>A worksheet of a workbook.</summary>
    Public Class Worksheet
        Friend ReadOnly Parent As Workbook
        Friend ReadOnly Sheet As ISheet
        Private m_Shapes As Shapes

        Friend Sub New(ByVal Parent As Workbook, ByVal Sheet As ISheet)
            Me.Parent = Parent
            Me.Sheet = Sheet
        End Sub

        Public Property Name() As String
            Get
                Return Sheet.SheetName
            End Get
            Set(ByVal Value As String)
                Parent.Book.SetSheetName(Parent.Book.GetSheetIndex(Sheet), Value)
            End Set
        End Property

        Public ReadOnly Property Application() As Application
            Get
                Return Parent.App
            End Get
        End Property

        ''' <summary>All cells of the sheet; Cells(row, column) is one cell, the column also as letters ("B").</summary>
        Public ReadOnly Property Cells() As Range
            Get
                Return New Range(Me, 1, 1, Parent.MaxRow, Parent.MaxColumn, RangeKind.Cells)
            End Get
        End Property

        ''' <summary>All rows; Rows(n) is row n.</summary>
        Public ReadOnly Property Rows() As Range
            Get
                Return New Range(Me, 1, 1, Parent.MaxRow, Parent.MaxColumn, RangeKind.Rows)
            End Get
        End Property

        ''' <summary>All columns; Columns(n) is column n.</summary>
        Public ReadOnly Property Columns() As Range
            Get
                Return New Range(Me, 1, 1, Parent.MaxRow, Parent.MaxColumn, RangeKind.Columns)
            End Get
        End Property

        ''' <summary>A range by its address ("B3", "A1:D5") or the smallest range that holds both given cells or ranges.</summary>
        Public ReadOnly Property Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
            Get
                Dim a As Range = ToRange(Cell1)
                If Not Sheets.IsGiven(Cell2) Then Return a
                Dim b As Range = ToRange(Cell2)
                Return New Range(Me, Math.Min(a.R1, b.R1), Math.Min(a.C1, b.C1), Math.Max(a.R2, b.R2), Math.Max(a.C2, b.C2), RangeKind.Cells)
            End Get
        End Property

        Private Function ToRange(ByVal Cell As Object) As Range
            If TypeOf Cell Is Range Then Return CType(Cell, Range)
            Dim Address As String = CStr(Cell).Replace("$", "").Trim()
            Dim Parts() As String = Address.Split(":"c)
            Dim First As New CellReference(Parts(0))
            Dim Last As CellReference = If(Parts.Length > 1, New CellReference(Parts(1)), First)
            Return New Range(Me, Math.Min(First.Row, Last.Row) + 1, Math.Min(First.Col, Last.Col) + 1,
                             Math.Max(First.Row, Last.Row) + 1, Math.Max(First.Col, Last.Col) + 1, RangeKind.Cells)
        End Function

        ''' <summary>The range from the first to the last used row and column (A1 on an empty sheet).</summary>
        Public ReadOnly Property UsedRange() As Range
            Get
                Dim FirstRow As Integer = -1, LastRow As Integer = -1, FirstCol As Integer = Integer.MaxValue, LastCol As Integer = -1
                For r As Integer = Math.Max(Sheet.FirstRowNum, 0) To Sheet.LastRowNum
                    Dim Row As IRow = Sheet.GetRow(r)
                    If Row Is Nothing OrElse Row.LastCellNum <= 0 Then Continue For
                    If FirstRow < 0 Then FirstRow = r
                    LastRow = r
                    FirstCol = Math.Min(FirstCol, Math.Max(CInt(Row.FirstCellNum), 0))
                    LastCol = Math.Max(LastCol, Row.LastCellNum - 1)
                Next
                If FirstRow < 0 Then Return New Range(Me, 1, 1, 1, 1, RangeKind.Cells)
                Return New Range(Me, FirstRow + 1, FirstCol + 1, LastRow + 1, LastCol + 1, RangeKind.Cells)
            End Get
        End Property

        Public ReadOnly Property Shapes() As Shapes
            Get
                If m_Shapes Is Nothing Then m_Shapes = New Shapes(Me)
                Return m_Shapes
            End Get
        End Property

        ''' <summary>Pastes the range that Copy put on the clipboard, its top-left cell at Destination.</summary>
        Public Sub Paste(Optional ByVal Destination As Object = Nothing)
            Dim Source As Range = Parent.App.CutCopyRange
            If Source Is Nothing Then Throw New InvalidOperationException("Nothing was copied.")
            If Not Sheets.IsGiven(Destination) Then Throw New ArgumentException("Paste needs a destination here.")
            Dim Target As Range = CType(Destination, Range)
            SheetCopier.CopyRange(Source, Me, Target.R1, Target.C1)
        End Sub

        ''' <summary>Saves the whole workbook (see Workbook.SaveAs); this sheet is the active one in the file.</summary>
        Public Sub SaveAs(ByVal Filename As String, Optional ByVal FileFormat As Object = Nothing)
            Parent.SaveAs(Filename, FileFormat, Sheet)
        End Sub

        ''' <summary>The row, or Nothing when it does not exist; row from 1.</summary>
        Friend Function GetRow(ByVal Row As Integer) As IRow
            Return Sheet.GetRow(Row - 1)
        End Function

        Friend Function GetOrCreateRow(ByVal Row As Integer) As IRow
            Dim r As IRow = Sheet.GetRow(Row - 1)
            If r Is Nothing Then r = Sheet.CreateRow(Row - 1)
            Return r
        End Function

        ''' <summary>The cell, made when it does not exist yet (with the row's or else the column's style).</summary>
        Friend Function GetOrCreateCell(ByVal Row As Integer, ByVal Column As Integer) As ICell
            Dim r As IRow = GetOrCreateRow(Row)
            Dim c As ICell = r.GetCell(Column - 1)
            If c Is Nothing Then
                c = r.CreateCell(Column - 1)
                If r.IsFormatted AndAlso r.RowStyle IsNot Nothing Then
                    c.CellStyle = r.RowStyle
                Else
                    Dim ColumnStyle As ICellStyle = Sheet.GetColumnStyle(Column - 1)
                    If ColumnStyle IsNot Nothing Then c.CellStyle = ColumnStyle
                End If
            End If
            Return c
        End Function

        Friend Function GetCell(ByVal Row As Integer, ByVal Column As Integer) As ICell
            Dim r As IRow = Sheet.GetRow(Row - 1)
            If r Is Nothing Then Return Nothing
            Return r.GetCell(Column - 1)
        End Function

        ''' <summary>Column width in points (hidden columns have none); column from 1.</summary>
        Friend Function ColumnWidthPoints(ByVal Column As Integer) As Double
            Return SheetCopier.ColumnPoints(Sheet, Column - 1)
        End Function

        ''' <summary>Row height in points (hidden rows have none); row from 1.</summary>
        Friend Function RowHeightPoints(ByVal Row As Integer) As Double
            Return SheetCopier.RowPoints(Sheet, Row - 1)
        End Function
    End Class

    ''' <summary>The drawings of a sheet; only pictures are added.</summary>
    Public Class Shapes
        Private ReadOnly m_Sheet As Worksheet

        Friend Sub New(ByVal Sheet As Worksheet)
            m_Sheet = Sheet
        End Sub

        ''' <summary>
        ''' Embeds a picture file (JPEG, PNG, GIF, BMP) at Left, Top with Width, Height in points from the
        ''' sheet's top-left corner. The picture is stored in the workbook, so the file may go afterwards.
        ''' </summary>
        Public Function AddPicture(ByVal Filename As String, ByVal LinkToFile As Microsoft.Office.Core.MsoTriState, ByVal SaveWithDocument As Microsoft.Office.Core.MsoTriState,
                                   ByVal Left As Single, ByVal Top As Single, ByVal Width As Single, ByVal Height As Single) As Object
            Dim Data() As Byte = File.ReadAllBytes(Filename)
            Dim Kind As PictureType = PictureType.JPEG
            If Data.Length > 3 AndAlso Data(0) = &H89 AndAlso Data(1) = &H50 Then
                Kind = PictureType.PNG
            ElseIf Data.Length > 2 AndAlso Data(0) = &H47 AndAlso Data(1) = &H49 Then
                Kind = PictureType.GIF
            ElseIf Data.Length > 2 AndAlso Data(0) = &H42 AndAlso Data(1) = &H4D Then
                ' Bitmaps are stored as PNG, which both file formats take.
                Using Bmp As New System.Drawing.Bitmap(New MemoryStream(Data)), Png As New MemoryStream()
                    Bmp.Save(Png, System.Drawing.Imaging.ImageFormat.Png)
                    Data = Png.ToArray()
                End Using
                Kind = PictureType.PNG
            End If
            SheetCopier.PlacePicture(m_Sheet.Sheet, Data, Kind, Left, Top, Left + Math.Max(Width, 0), Top + Math.Max(Height, 0))
            m_Sheet.Parent.Saved = False
            Return Nothing
        End Function
    End Class
#End Region

#Region "Range"
    ''' <summary>How a range counts and indexes: by cells, by whole rows (Rows) or by whole columns (Columns).</summary>
    Friend Enum RangeKind
        Cells
        Rows
        Columns
    End Enum

    ''' <summary>
    ''' A rectangle of cells of a sheet (rows and columns from 1). A range got from Rows or Columns
    ''' counts and indexes by whole rows or columns.
    ''' </summary>
    Public Class Range
        Friend ReadOnly Owner As Worksheet
        Friend ReadOnly R1, C1, R2, C2 As Integer
        Friend ReadOnly Kind As RangeKind

        Friend Sub New(ByVal Owner As Worksheet, ByVal R1 As Integer, ByVal C1 As Integer, ByVal R2 As Integer, ByVal C2 As Integer, ByVal Kind As RangeKind)
            Me.Owner = Owner
            Me.R1 = R1 : Me.C1 = C1 : Me.R2 = R2 : Me.C2 = C2
            Me.Kind = Kind
        End Sub

        ''' <summary>
        ''' Item(row, column) is the cell at that place counted from this range's top-left cell (the
        ''' column also as letters); Item(n) is the n-th row of Rows, the n-th column of Columns, or
        ''' else the n-th cell, row by row.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal RowIndex As Object, Optional ByVal ColumnIndex As Object = Nothing) As Range
            Get
                Dim r As Integer = ToIndex(RowIndex, False)
                If Sheets.IsGiven(ColumnIndex) Then
                    Dim c As Integer = ToIndex(ColumnIndex, True)
                    Return New Range(Owner, R1 + r - 1, C1 + c - 1, R1 + r - 1, C1 + c - 1, RangeKind.Cells)
                End If
                Select Case Kind
                    Case RangeKind.Rows
                        Return New Range(Owner, R1 + r - 1, C1, R1 + r - 1, C2, RangeKind.Cells)
                    Case RangeKind.Columns
                        Return New Range(Owner, R1, C1 + r - 1, R2, C1 + r - 1, RangeKind.Cells)
                    Case Else
                        Dim Width As Integer = C2 - C1 + 1
                        Dim Row As Integer = R1 + (r - 1) \ Width
                        Dim Column As Integer = C1 + (r - 1) Mod Width
                        Return New Range(Owner, Row, Column, Row, Column, RangeKind.Cells)
                End Select
            End Get
        End Property

        Private Shared Function ToIndex(ByVal Value As Object, ByVal IsColumn As Boolean) As Integer
            If TypeOf Value Is String Then
                Dim Text As String = CStr(Value).Trim()
                If IsColumn AndAlso Text <> "" AndAlso Not IsNumeric(Text) Then Return CellReference.ConvertColStringToIndex(Text) + 1
                Return CInt(Val(Text))
            End If
            Return CInt(Value)
        End Function

        Public ReadOnly Property Rows() As Range
            Get
                Return New Range(Owner, R1, C1, R2, C2, RangeKind.Rows)
            End Get
        End Property

        Public ReadOnly Property Columns() As Range
            Get
                Return New Range(Owner, R1, C1, R2, C2, RangeKind.Columns)
            End Get
        End Property

        ''' <summary>The number of rows (of Rows), of columns (of Columns) or of cells.</summary>
        Public ReadOnly Property Count() As Integer
            Get
                Select Case Kind
                    Case RangeKind.Rows : Return R2 - R1 + 1
                    Case RangeKind.Columns : Return C2 - C1 + 1
                    Case Else : Return (R2 - R1 + 1) * (C2 - C1 + 1)
                End Select
            End Get
        End Property

        Public ReadOnly Property Row() As Integer
            Get
                Return R1
            End Get
        End Property

        Public ReadOnly Property Column() As Integer
            Get
                Return C1
            End Get
        End Property

        Private ReadOnly Property IsOneCell() As Boolean
            Get
                Return R1 = R2 AndAlso C1 = C2
            End Get
        End Property

        Friend ReadOnly Property IsWholeRows() As Boolean
            Get
                Return C1 = 1 AndAlso C2 >= Owner.Parent.MaxColumn
            End Get
        End Property

        Private ReadOnly Property IsWholeColumns() As Boolean
            Get
                Return R1 = 1 AndAlso R2 >= Owner.Parent.MaxRow
            End Get
        End Property

        ''' <summary>The merged area this range is exactly, if any.</summary>
        Private Function IsOneMergedArea() As Boolean
            For i As Integer = 0 To Owner.Sheet.NumMergedRegions - 1
                Dim m As CellRangeAddress = Owner.Sheet.GetMergedRegion(i)
                If m.FirstRow = R1 - 1 AndAlso m.LastRow = R2 - 1 AndAlso m.FirstColumn = C1 - 1 AndAlso m.LastColumn = C2 - 1 Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' The value: Nothing for an empty cell, else a Double, Date, String or Boolean (a formula
        ''' gives its result). Of a merged area it is the top-left cell's; of other ranges of several
        ''' cells a 2-D array (from 1). Setting it writes every cell; a string is read as if typed.
        ''' </summary>
        Public Property Value() As Object
            Get
                If IsOneCell OrElse IsOneMergedArea() Then Return CellValue(Owner.GetCell(R1, C1))
                Dim a As Array = Array.CreateInstance(GetType(Object), New Integer() {R2 - R1 + 1, C2 - C1 + 1}, New Integer() {1, 1})
                For r As Integer = R1 To R2
                    For c As Integer = C1 To C2
                        a.SetValue(CellValue(Owner.GetCell(r, c)), r - R1 + 1, c - C1 + 1)
                    Next
                Next
                Return a
            End Get
            Set(ByVal Value As Object)
                If IsOneMergedArea() Then
                    WriteCell(Owner.GetOrCreateCell(R1, C1), Value)
                    Return
                End If
                Dim a As Array = TryCast(Value, Array)
                For r As Integer = R1 To Math.Min(R2, Owner.Parent.MaxRow)
                    For c As Integer = C1 To Math.Min(C2, Owner.Parent.MaxColumn)
                        If a IsNot Nothing AndAlso a.Rank = 2 Then
                            Dim i As Integer = a.GetLowerBound(0) + r - R1, j As Integer = a.GetLowerBound(1) + c - C1
                            If i <= a.GetUpperBound(0) AndAlso j <= a.GetUpperBound(1) Then WriteCell(Owner.GetOrCreateCell(r, c), a.GetValue(i, j))
                        Else
                            WriteCell(Owner.GetOrCreateCell(r, c), Value)
                        End If
                    Next
                Next
                Owner.Parent.Saved = False
            End Set
        End Property

        ''' <summary>The top-left cell's text as shown (its value in its number format).</summary>
        Public ReadOnly Property Text() As Object
            Get
                Dim Cell As ICell = Owner.GetCell(R1, C1)
                If Cell Is Nothing Then Return ""
                Return New DataFormatter(Globalization.CultureInfo.CurrentCulture).FormatCellValue(Cell, Owner.Parent.Evaluator)
            End Get
        End Property

        ''' <summary>The top-left cell's formula ("=..."), or its constant as text, or "" when it is empty.</summary>
        Public ReadOnly Property Formula() As Object
            Get
                Dim Cell As ICell = Owner.GetCell(R1, C1)
                If Cell Is Nothing Then Return ""
                Select Case Cell.CellType
                    Case CellType.Formula : Return "=" & Cell.CellFormula
                    Case CellType.Blank : Return ""
                    Case CellType.Numeric
                        If DateUtil.IsCellDateFormatted(Cell) Then Return Cell.DateCellValue.ToString()
                        Return Cell.NumericCellValue.ToString(Globalization.CultureInfo.InvariantCulture)
                    Case CellType.Boolean : Return If(Cell.BooleanCellValue, "TRUE", "FALSE")
                    Case Else : Return Cell.ToString()
                End Select
            End Get
        End Property

        ''' <summary>Whether the (first) row is hidden.</summary>
        Public ReadOnly Property Hidden() As Object
            Get
                Dim r As IRow = Owner.GetRow(R1)
                Return r IsNot Nothing AndAlso r.ZeroHeight
            End Get
        End Property

        Public WriteOnly Property HorizontalAlignment() As Object
            Set(ByVal Value As Object)
                Dim Align As NPOI.SS.UserModel.HorizontalAlignment = If(CInt(Value) = XlHAlign.xlHAlignCenter, NPOI.SS.UserModel.HorizontalAlignment.Center, NPOI.SS.UserModel.HorizontalAlignment.General)
                ApplyStyle("h" & CInt(Align), Sub(s) s.Alignment = Align)
            End Set
        End Property

        Public WriteOnly Property VerticalAlignment() As Object
            Set(ByVal Value As Object)
                Dim Align As NPOI.SS.UserModel.VerticalAlignment = If(CInt(Value) = XlVAlign.xlVAlignCenter, NPOI.SS.UserModel.VerticalAlignment.Center, NPOI.SS.UserModel.VerticalAlignment.Bottom)
                ApplyStyle("v" & CInt(Align), Sub(s) s.VerticalAlignment = Align)
            End Set
        End Property

        Public WriteOnly Property WrapText() As Object
            Set(ByVal Value As Object)
                Dim Wrap As Boolean = CBool(Value)
                ApplyStyle("w" & Wrap, Sub(s) s.WrapText = Wrap)
            End Set
        End Property

        ''' <summary>The number format, e.g. "0.00", "#,##0", "yyyy-mm-dd"; "" or "General" for general.</summary>
        Public WriteOnly Property NumberFormat() As Object
            Set(ByVal Value As Object)
                Dim Format As String = If(Value Is Nothing, "", CStr(Value))
                If Format = "" Then Format = "General"
                Dim Index As Short = Owner.Parent.Book.CreateDataFormat().GetFormat(Format)
                ApplyStyle("f" & Index, Sub(s) s.DataFormat = Index)
            End Set
        End Property

        ''' <summary>The width of the columns in characters of the standard font.</summary>
        Public WriteOnly Property ColumnWidth() As Object
            Set(ByVal Value As Object)
                Dim Width As Integer = CInt(Math.Min(255, Math.Max(0, CDbl(Value) + 0.71)) * 256)
                For c As Integer = C1 To Math.Min(C2, Owner.Parent.MaxColumn)
                    Owner.Sheet.SetColumnWidth(c - 1, Width)
                Next
            End Set
        End Property

        ''' <summary>The height of the rows in points.</summary>
        Public WriteOnly Property RowHeight() As Object
            Set(ByVal Value As Object)
                For r As Integer = R1 To Math.Min(R2, Owner.Parent.MaxRow)
                    Owner.GetOrCreateRow(r).HeightInPoints = CSng(Value)
                Next
            End Set
        End Property

        ''' <summary>Distance of the left edge from column A's, in points.</summary>
        Public ReadOnly Property Left() As Double
            Get
                Dim Sum As Double
                For c As Integer = 1 To C1 - 1
                    Sum += Owner.ColumnWidthPoints(c)
                Next
                Return Sum
            End Get
        End Property

        ''' <summary>Distance of the top edge from row 1's, in points.</summary>
        Public ReadOnly Property Top() As Double
            Get
                Dim Sum As Double
                For r As Integer = 1 To R1 - 1
                    Sum += Owner.RowHeightPoints(r)
                Next
                Return Sum
            End Get
        End Property

        Public ReadOnly Property Width() As Double
            Get
                Dim Sum As Double
                For c As Integer = C1 To C2
                    Sum += Owner.ColumnWidthPoints(c)
                Next
                Return Sum
            End Get
        End Property

        Public ReadOnly Property Height() As Double
            Get
                Dim Sum As Double
                For r As Integer = R1 To R2
                    Sum += Owner.RowHeightPoints(r)
                Next
                Return Sum
            End Get
        End Property

        ''' <summary>The address in A1 style, e.g. "$B$3" or "$B$3:$D$5".</summary>
        Public ReadOnly Property Address(Optional ByVal RowAbsolute As Object = True, Optional ByVal ColumnAbsolute As Object = True,
                                         Optional ByVal ReferenceStyle As XlReferenceStyle = XlReferenceStyle.xlA1) As String
            Get
                Dim RowAbs As Boolean = Not Sheets.IsGiven(RowAbsolute) OrElse CBool(RowAbsolute)
                Dim ColAbs As Boolean = Not Sheets.IsGiven(ColumnAbsolute) OrElse CBool(ColumnAbsolute)
                Dim First As String = New CellReference(R1 - 1, C1 - 1, RowAbs, ColAbs).FormatAsString()
                If IsOneCell Then Return First
                Return First & ":" & New CellReference(R2 - 1, C2 - 1, RowAbs, ColAbs).FormatAsString()
            End Get
        End Property

        ''' <summary>The last cell: the bottom-right corner of the used range.</summary>
        Public Function SpecialCells(ByVal Type As XlCellType, Optional ByVal Value As Object = Nothing) As Range
            Dim Used As Range = Owner.UsedRange
            Return New Range(Owner, Used.R2, Used.C2, Used.R2, Used.C2, RangeKind.Cells)
        End Function

        ''' <summary>The first cell (row by row) whose text contains What, or Nothing.</summary>
        Public Function Find(ByVal What As Object) As Range
            Dim Wanted As String = CStr(What)
            Dim Formatter As New DataFormatter(Globalization.CultureInfo.CurrentCulture)
            For r As Integer = Math.Max(R1, Owner.Sheet.FirstRowNum + 1) To Math.Min(R2, Owner.Sheet.LastRowNum + 1)
                Dim Row As IRow = Owner.GetRow(r)
                If Row Is Nothing Then Continue For
                For Each Cell As ICell In Row.Cells
                    If Cell.ColumnIndex + 1 < C1 OrElse Cell.ColumnIndex + 1 > C2 Then Continue For
                    Dim CellText As String = If(Cell.CellType = CellType.Formula, Cell.CellFormula, Formatter.FormatCellValue(Cell))
                    If CellText.IndexOf(Wanted, StringComparison.OrdinalIgnoreCase) >= 0 Then
                        Return New Range(Owner, r, Cell.ColumnIndex + 1, r, Cell.ColumnIndex + 1, RangeKind.Cells)
                    End If
                Next
            Next
            Return Nothing
        End Function

        ''' <summary>Copies the range to Destination, or onto the clipboard for Insert and Paste.</summary>
        Public Function Copy(Optional ByVal Destination As Object = Nothing) As Object
            If Sheets.IsGiven(Destination) Then
                Dim Target As Range = CType(Destination, Range)
                SheetCopier.CopyRange(Me, Target.Owner, Target.R1, Target.C1)
            Else
                Owner.Parent.App.CutCopyRange = Me
            End If
            Return True
        End Function

        ''' <summary>
        ''' Inserts whole rows here and moves the rows below down. When whole rows were copied, as many
        ''' rows are inserted and filled with them (Excel's "insert copied cells"); otherwise as many
        ''' empty rows as this range has.
        ''' </summary>
        Public Function Insert(Optional ByVal Shift As Object = Nothing, Optional ByVal CopyOrigin As Object = Nothing) As Object
            Dim Source As Range = Owner.Parent.App.CutCopyRange
            If Source IsNot Nothing AndAlso Not Source.IsWholeRows Then Source = Nothing
            Dim Count As Integer = If(Source IsNot Nothing, Source.R2 - Source.R1 + 1, R2 - R1 + 1)
            Dim Sheet As ISheet = Owner.Sheet
            If R1 - 1 <= Sheet.LastRowNum Then Sheet.ShiftRows(R1 - 1, Sheet.LastRowNum, Count, True, False)
            If Source IsNot Nothing Then
                If Source.Owner Is Owner AndAlso Source.R1 >= R1 Then
                    ' The copied rows were below the insertion and moved down with the others.
                    Source = New Range(Owner, Source.R1 + Count, Source.C1, Source.R2 + Count, Source.C2, RangeKind.Cells)
                End If
                SheetCopier.CopyRange(Source, Owner, R1, 1)
            End If
            Owner.Parent.Saved = False
            Return True
        End Function

        ''' <summary>Merges the range into one cell (merged areas it overlaps are joined in).</summary>
        Public Sub Merge(Optional ByVal Across As Object = Nothing)
            If IsOneCell Then Return
            SheetCopier.AddMergedRegion(Owner.Sheet, R1 - 1, R2 - 1, C1 - 1, C2 - 1)
        End Sub

        ''' <summary>Applies one style change to the range: to the column or row style of whole columns or rows, and to every cell.</summary>
        Private Sub ApplyStyle(ByVal Key As String, ByVal Change As Action(Of ICellStyle))
            Dim Book As Workbook = Owner.Parent
            Dim Sheet As ISheet = Owner.Sheet
            If IsWholeColumns Then
                For c As Integer = C1 To Math.Min(C2, Book.MaxColumn)
                    Sheet.SetDefaultColumnStyle(c - 1, Book.DerivedStyle(Sheet.GetColumnStyle(c - 1), Key, Change))
                Next
                For r As Integer = Math.Max(Sheet.FirstRowNum, 0) To Sheet.LastRowNum
                    Dim Row As IRow = Sheet.GetRow(r)
                    If Row Is Nothing Then Continue For
                    For Each Cell As ICell In Row.Cells
                        If Cell.ColumnIndex + 1 >= C1 AndAlso Cell.ColumnIndex + 1 <= C2 Then Cell.CellStyle = Book.DerivedStyle(Cell.CellStyle, Key, Change)
                    Next
                Next
            ElseIf IsWholeRows Then
                For r As Integer = R1 To Math.Min(R2, Book.MaxRow)
                    Dim Row As IRow = Owner.GetOrCreateRow(r)
                    Row.RowStyle = Book.DerivedStyle(If(Row.IsFormatted, Row.RowStyle, Nothing), Key, Change)
                    For Each Cell As ICell In Row.Cells
                        Cell.CellStyle = Book.DerivedStyle(Cell.CellStyle, Key, Change)
                    Next
                Next
            Else
                For r As Integer = R1 To R2
                    For c As Integer = C1 To C2
                        Dim Cell As ICell = Owner.GetOrCreateCell(r, c)
                        Cell.CellStyle = Book.DerivedStyle(Cell.CellStyle, Key, Change)
                    Next
                Next
            End If
            Book.Saved = False
        End Sub

        ''' <summary>A cell's value as Excel gives it.</summary>
        Private Function CellValue(ByVal Cell As ICell) As Object
            If Cell Is Nothing Then Return Nothing
            Dim Type As CellType = Cell.CellType
            If Type = CellType.Formula Then
                Try
                    Dim v As CellValue = Owner.Parent.Evaluator.Evaluate(Cell)
                    Select Case v.CellType
                        Case CellType.Numeric
                            If DateUtil.IsCellDateFormatted(Cell) Then Return DateUtil.GetJavaDate(v.NumberValue)
                            Return v.NumberValue
                        Case CellType.String : Return v.StringValue
                        Case CellType.Boolean : Return v.BooleanValue
                        Case CellType.Error : Return CInt(v.ErrorValue)
                        Case Else : Return Nothing
                    End Select
                Catch ex As Exception
                    Type = Cell.CachedFormulaResultType
                End Try
            End If
            Select Case Type
                Case CellType.Numeric
                    If DateUtil.IsCellDateFormatted(Cell) Then Return Cell.DateCellValue
                    Return Cell.NumericCellValue
                Case CellType.String
                    Dim s As String = Cell.StringCellValue
                    If s = "" Then Return Nothing
                    Return s
                Case CellType.Boolean : Return Cell.BooleanCellValue
                Case CellType.Error : Return CInt(Cell.ErrorCellValue)
                Case Else : Return Nothing
            End Select
        End Function

        ''' <summary>Writes a value into a cell; a string is read as if typed.</summary>
        Private Sub WriteCell(ByVal Cell As ICell, ByVal Value As Object)
            If Value Is Nothing OrElse TypeOf Value Is DBNull OrElse TypeOf Value Is System.Reflection.Missing Then
                Cell.SetBlank()
                Return
            End If
            Select Case Type.GetTypeCode(Value.GetType())
                Case TypeCode.Boolean
                    Cell.SetCellValue(CBool(Value))
                Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32,
                     TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                    Cell.SetCellValue(CDbl(Value))
                Case TypeCode.DateTime
                    WriteDate(Cell, CDate(Value))
                Case Else
                    WriteTyped(Cell, CStr(Value))
            End Select
        End Sub

        ''' <summary>Writes a date (before 1900: a time of day only) with a date or time format unless the cell has one.</summary>
        Private Sub WriteDate(ByVal Cell As ICell, ByVal Value As Date)
            Dim Format As String
            If Value.Year < 1900 Then
                Cell.SetCellValue(Value.TimeOfDay.TotalDays)
                Format = "hh:mm:ss"
            Else
                Cell.SetCellValue(Value)
                Format = If(Value.TimeOfDay.Ticks = 0, "yyyy-mm-dd", "yyyy-mm-dd hh:mm:ss")
            End If
            If Not DateUtil.IsCellDateFormatted(Cell) Then
                Dim Index As Short = Owner.Parent.Book.CreateDataFormat().GetFormat(Format)
                Cell.CellStyle = Owner.Parent.DerivedStyle(Cell.CellStyle, "f" & Index, Sub(s) s.DataFormat = Index)
            End If
        End Sub

        ''' <summary>Text as if typed: =formula, 'text, a number, TRUE/FALSE, a date, or else text.</summary>
        Private Sub WriteTyped(ByVal Cell As ICell, ByVal Text As String)
            Dim Trimmed As String = Text.Trim()
            If Trimmed = "" Then
                If Text = "" Then Cell.SetBlank() Else Cell.SetCellValue(Text)
                Return
            End If
            If Text.StartsWith("=") AndAlso Text.Length > 1 Then
                Cell.SetCellFormula(Text.Substring(1))
                Return
            End If
            If Text.StartsWith("'") Then
                Cell.SetCellValue(Text.Substring(1))
                Return
            End If
            Dim Number As Double
            If (Char.IsDigit(Trimmed(0)) OrElse "+-.".IndexOf(Trimmed(0)) >= 0) AndAlso Not Trimmed.EndsWith(".") _
                AndAlso Double.TryParse(Trimmed, Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowThousands, Globalization.CultureInfo.CurrentCulture, Number) _
                AndAlso Not Double.IsNaN(Number) AndAlso Not Double.IsInfinity(Number) Then
                Cell.SetCellValue(Number)
                If Trimmed.Contains(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator) Then
                    Dim Point As Integer = Trimmed.IndexOf(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
                    Dim Format As String = "#,##0" & If(Point >= 0, "." & New String("0"c, Trimmed.Length - Point - 1), "")
                    Dim Index As Short = Owner.Parent.Book.CreateDataFormat().GetFormat(Format)
                    Cell.CellStyle = Owner.Parent.DerivedStyle(Cell.CellStyle, "f" & Index, Sub(s) s.DataFormat = Index)
                End If
                Return
            End If
            If String.Equals(Trimmed, "TRUE", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(Trimmed, "FALSE", StringComparison.OrdinalIgnoreCase) Then
                Cell.SetCellValue(String.Equals(Trimmed, "TRUE", StringComparison.OrdinalIgnoreCase))
                Return
            End If
            Dim Parsed As Date
            If Date.TryParseExact(Trimmed, New String() {"yyyy-M-d", "yyyy/M/d", "yyyy-M-d H:m", "yyyy/M/d H:m", "yyyy-M-d H:m:s", "yyyy/M/d H:m:s", "H:m:s"},
                                  Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, Parsed) Then
                If Trimmed.Contains("-") OrElse Trimmed.Contains("/") Then
                    WriteDate(Cell, Parsed)
                Else
                    WriteDate(Cell, Date.MinValue.Add(Parsed.TimeOfDay))
                End If
                Return
            End If
            Cell.SetCellValue(Text)
        End Sub
    End Class
#End Region

#Region "Copying"
    ''' <summary>Copies cells, rows and whole sheets, within a workbook and between workbooks.</summary>
    Friend NotInheritable Class SheetCopier
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Copies a range (values, formulas moved by the rows they travel, styles, row heights and
        ''' merged areas) so that its top-left cell lands on Row, Column of Target. Cells of the target
        ''' area that are empty in the source are emptied.
        ''' </summary>
        Friend Shared Sub CopyRange(ByVal Source As Range, ByVal Target As Worksheet, ByVal Row As Integer, ByVal Column As Integer)
            Dim SrcSheet As ISheet = Source.Owner.Sheet
            Dim DstSheet As ISheet = Target.Sheet
            Dim SameBook As Boolean = Source.Owner.Parent Is Target.Parent
            Dim Styles As New Dictionary(Of Short, ICellStyle)
            Dim LastSourceRow As Integer = Math.Min(Source.R2, SrcSheet.LastRowNum + 1)
            Dim RowShift As Integer = Row - Source.R1
            Dim ColShift As Integer = Column - Source.C1
            ' Read the whole source first, since source and target may overlap.
            Dim Rows As New List(Of KeyValuePair(Of Integer, IRow))
            For r As Integer = Source.R1 To LastSourceRow
                Rows.Add(New KeyValuePair(Of Integer, IRow)(r, SrcSheet.GetRow(r - 1)))
            Next
            Dim Snapshot As New List(Of Object())
            For Each Pair As KeyValuePair(Of Integer, IRow) In Rows
                Dim Cells As New List(Of ICell)
                If Pair.Value IsNot Nothing Then
                    For Each Cell As ICell In Pair.Value.Cells
                        If Cell.ColumnIndex + 1 >= Source.C1 AndAlso Cell.ColumnIndex + 1 <= Source.C2 Then Cells.Add(Cell)
                    Next
                End If
                Snapshot.Add(New Object() {Pair.Key, Pair.Value, Cells.Select(Function(c) New Object() {c.ColumnIndex, c.CellType, CellContent(c), c.CellStyle}).ToList()})
            Next
            For Each Item As Object() In Snapshot
                Dim r As Integer = CInt(Item(0))
                Dim SrcRow As IRow = CType(Item(1), IRow)
                Dim DstRow As IRow = Target.GetOrCreateRow(r + RowShift)
                If SrcRow IsNot Nothing Then
                    DstRow.Height = SrcRow.Height
                    DstRow.ZeroHeight = SrcRow.ZeroHeight
                    If SrcRow.IsFormatted AndAlso SrcRow.RowStyle IsNot Nothing AndAlso Source.IsWholeRows Then
                        DstRow.RowStyle = MapStyle(SrcRow.RowStyle, Target.Parent.Book, SameBook, Styles)
                    End If
                End If
                ' Empty the target cells first, then write the source cells.
                For Each Cell As ICell In DstRow.Cells.ToArray()
                    If Cell.ColumnIndex - ColShift + 1 >= Source.C1 AndAlso Cell.ColumnIndex - ColShift + 1 <= Source.C2 Then DstRow.RemoveCell(Cell)
                Next
                For Each CellData As Object() In CType(Item(2), List(Of Object()))
                    Dim Dst As ICell = DstRow.CreateCell(CInt(CellData(0)) + ColShift)
                    Dst.CellStyle = MapStyle(CType(CellData(3), ICellStyle), Target.Parent.Book, SameBook, Styles)
                    WriteContent(Dst, CType(CellData(1), CellType), CellData(2), If(SameBook, RowShift, 0), If(SameBook, ColShift, 0), Target.Parent.Book, DstSheet)
                Next
            Next
            For i As Integer = 0 To SrcSheet.NumMergedRegions - 1
                Dim m As CellRangeAddress = SrcSheet.GetMergedRegion(i)
                If m.FirstRow + 1 >= Source.R1 AndAlso m.LastRow + 1 <= Source.R2 AndAlso m.FirstColumn + 1 >= Source.C1 AndAlso m.LastColumn + 1 <= Source.C2 Then
                    AddMergedRegion(DstSheet, m.FirstRow + RowShift, m.LastRow + RowShift, m.FirstColumn + ColShift, m.LastColumn + ColShift)
                End If
            Next
            Target.Parent.Saved = False
        End Sub

        ''' <summary>Copies a whole sheet into an (empty) sheet of another workbook.</summary>
        Friend Shared Sub CopySheet(ByVal Source As ISheet, ByVal Target As ISheet, ByVal Styles As Dictionary(Of Short, ICellStyle))
            Dim TargetBook As IWorkbook = Target.Workbook
            Target.DefaultColumnWidth = Source.DefaultColumnWidth
            Target.DefaultRowHeight = Source.DefaultRowHeight
            Dim LastColumn As Integer = 0
            For r As Integer = Math.Max(Source.FirstRowNum, 0) To Source.LastRowNum
                Dim SrcRow As IRow = Source.GetRow(r)
                If SrcRow Is Nothing Then Continue For
                Dim DstRow As IRow = Target.CreateRow(r)
                DstRow.Height = SrcRow.Height
                DstRow.ZeroHeight = SrcRow.ZeroHeight
                If SrcRow.IsFormatted AndAlso SrcRow.RowStyle IsNot Nothing Then DstRow.RowStyle = MapStyle(SrcRow.RowStyle, TargetBook, False, Styles)
                For Each Cell As ICell In SrcRow.Cells
                    Dim Dst As ICell = DstRow.CreateCell(Cell.ColumnIndex)
                    Dst.CellStyle = MapStyle(Cell.CellStyle, TargetBook, False, Styles)
                    WriteContent(Dst, Cell.CellType, CellContent(Cell), 0, 0, TargetBook, Target)
                Next
                LastColumn = Math.Max(LastColumn, CInt(SrcRow.LastCellNum))
            Next
            Dim Columns As Integer = Math.Min(LastColumn + 1, If(TypeOf TargetBook Is XSSFWorkbook, 16384, 256))
            For c As Integer = 0 To Columns - 1
                Target.SetColumnWidth(c, Math.Min(Source.GetColumnWidth(c), 255 * 256))
                If Source.IsColumnHidden(c) Then Target.SetColumnHidden(c, True)
                Dim ColumnStyle As ICellStyle = Source.GetColumnStyle(c)
                If ColumnStyle IsNot Nothing Then Target.SetDefaultColumnStyle(c, MapStyle(ColumnStyle, TargetBook, False, Styles))
            Next
            For i As Integer = 0 To Source.NumMergedRegions - 1
                Dim m As CellRangeAddress = Source.GetMergedRegion(i)
                AddMergedRegion(Target, m.FirstRow, m.LastRow, m.FirstColumn, m.LastColumn)
            Next
            CopyPictures(Source, Target)
        End Sub

        ''' <summary>A cell's content: its formula, or its value.</summary>
        Private Shared Function CellContent(ByVal Cell As ICell) As Object
            Select Case Cell.CellType
                Case CellType.Formula : Return Cell.CellFormula
                Case CellType.Numeric : Return Cell.NumericCellValue
                Case CellType.String : Return Cell.RichStringCellValue.String
                Case CellType.Boolean : Return Cell.BooleanCellValue
                Case CellType.Error : Return Cell.ErrorCellValue
                Case Else : Return Nothing
            End Select
        End Function

        Private Shared Sub WriteContent(ByVal Cell As ICell, ByVal Type As CellType, ByVal Content As Object, ByVal RowShift As Integer, ByVal ColShift As Integer,
                                        ByVal Book As IWorkbook, ByVal Sheet As ISheet)
            Select Case Type
                Case CellType.Formula
                    Dim Formula As String = CStr(Content)
                    If RowShift <> 0 OrElse ColShift <> 0 Then Formula = ShiftFormula(Formula, RowShift, ColShift, Book, Sheet)
                    Try
                        Cell.SetCellFormula(Formula)
                    Catch ex As Exception
                        Cell.SetCellValue("=" & Formula)
                    End Try
                Case CellType.Numeric : Cell.SetCellValue(CDbl(Content))
                Case CellType.String : Cell.SetCellValue(CStr(Content))
                Case CellType.Boolean : Cell.SetCellValue(CBool(Content))
                Case CellType.Error : Cell.SetCellErrorValue(CByte(Content))
                Case Else : Cell.SetBlank()
            End Select
        End Sub

        ''' <summary>Moves a formula's relative references by the rows and columns it travels, as Excel does when copying.</summary>
        Private Shared Function ShiftFormula(ByVal Formula As String, ByVal RowShift As Integer, ByVal ColShift As Integer, ByVal Book As IWorkbook, ByVal Sheet As ISheet) As String
            Try
                Dim ParsingBook As NPOI.SS.Formula.IFormulaParsingWorkbook
                If TypeOf Book Is XSSFWorkbook Then
                    ParsingBook = XSSFEvaluationWorkbook.Create(CType(Book, XSSFWorkbook))
                Else
                    ParsingBook = HSSFEvaluationWorkbook.Create(CType(Book, HSSFWorkbook))
                End If
                Dim SheetIndex As Integer = Book.GetSheetIndex(Sheet)
                Dim Ptgs() As NPOI.SS.Formula.PTG.Ptg = NPOI.SS.Formula.FormulaParser.Parse(Formula, ParsingBook, NPOI.SS.Formula.FormulaType.Cell, SheetIndex, -1)
                For Each p As NPOI.SS.Formula.PTG.Ptg In Ptgs
                    If TypeOf p Is NPOI.SS.Formula.PTG.RefPtgBase Then
                        Dim Ref As NPOI.SS.Formula.PTG.RefPtgBase = CType(p, NPOI.SS.Formula.PTG.RefPtgBase)
                        If Ref.IsRowRelative Then Ref.Row += RowShift
                        If Ref.IsColRelative Then Ref.Column += ColShift
                    ElseIf TypeOf p Is NPOI.SS.Formula.PTG.AreaPtgBase Then
                        Dim Area As NPOI.SS.Formula.PTG.AreaPtgBase = CType(p, NPOI.SS.Formula.PTG.AreaPtgBase)
                        If Area.IsFirstRowRelative Then Area.FirstRow += RowShift
                        If Area.IsLastRowRelative Then Area.LastRow += RowShift
                        If Area.IsFirstColRelative Then Area.FirstColumn += ColShift
                        If Area.IsLastColRelative Then Area.LastColumn += ColShift
                    End If
                Next
                Return NPOI.SS.Formula.FormulaRenderer.ToFormulaString(CType(ParsingBook, NPOI.SS.Formula.IFormulaRenderingWorkbook), Ptgs)
            Catch ex As Exception
                Return Formula
            End Try
        End Function

        ''' <summary>The style to use in the target book: the same one within a book, otherwise a copy.</summary>
        Private Shared Function MapStyle(ByVal Style As ICellStyle, ByVal TargetBook As IWorkbook, ByVal SameBook As Boolean, ByVal Styles As Dictionary(Of Short, ICellStyle)) As ICellStyle
            If Style Is Nothing OrElse SameBook Then Return Style
            Dim Mapped As ICellStyle = Nothing
            If Styles.TryGetValue(Style.Index, Mapped) Then Return Mapped
            Mapped = TargetBook.CreateCellStyle()
            Dim Cloned As Boolean = False
            If (TypeOf TargetBook Is XSSFWorkbook) = (TypeOf Style Is XSSFCellStyle) Then
                Try
                    Mapped.CloneStyleFrom(Style)
                    Cloned = True
                Catch ex As Exception
                End Try
            End If
            If Not Cloned Then CopyStyle(Style, Mapped, TargetBook)
            Styles(Style.Index) = Mapped
            Return Mapped
        End Function

        ''' <summary>Copies what both file formats know of a style: alignment, wrapping, borders, fill, number format and font.</summary>
        Private Shared Sub CopyStyle(ByVal Source As ICellStyle, ByVal Target As ICellStyle, ByVal TargetBook As IWorkbook)
            Target.Alignment = Source.Alignment
            Target.VerticalAlignment = Source.VerticalAlignment
            Target.WrapText = Source.WrapText
            Target.Rotation = Source.Rotation
            Target.Indention = Source.Indention
            Target.ShrinkToFit = Source.ShrinkToFit
            Target.BorderLeft = Source.BorderLeft : Target.BorderRight = Source.BorderRight
            Target.BorderTop = Source.BorderTop : Target.BorderBottom = Source.BorderBottom
            Target.LeftBorderColor = Source.LeftBorderColor : Target.RightBorderColor = Source.RightBorderColor
            Target.TopBorderColor = Source.TopBorderColor : Target.BottomBorderColor = Source.BottomBorderColor
            Target.FillPattern = Source.FillPattern
            Target.FillForegroundColor = Source.FillForegroundColor
            Target.FillBackgroundColor = Source.FillBackgroundColor
            Target.DataFormat = TargetBook.CreateDataFormat().GetFormat(Source.GetDataFormatString())
        End Sub

        ''' <summary>Column width in points (hidden columns have none); column from 0.</summary>
        Friend Shared Function ColumnPoints(ByVal Sheet As ISheet, ByVal Column As Integer) As Double
            If Sheet.IsColumnHidden(Column) Then Return 0
            Return Sheet.GetColumnWidthInPixels(Column) * 0.75
        End Function

        ''' <summary>Row height in points (hidden rows have none); row from 0.</summary>
        Friend Shared Function RowPoints(ByVal Sheet As ISheet, ByVal Row As Integer) As Double
            Dim r As IRow = Sheet.GetRow(Row)
            If r Is Nothing Then Return Sheet.DefaultRowHeightInPoints
            If r.ZeroHeight Then Return 0
            Return r.HeightInPoints
        End Function

        ''' <summary>
        ''' Puts a picture on a sheet in the box Left, Top to Right, Bottom (points from the sheet's
        ''' top-left corner), anchored to the cells it covers so it moves and sizes with them.
        ''' </summary>
        Friend Shared Sub PlacePicture(ByVal Sheet As ISheet, ByVal Data() As Byte, ByVal Kind As PictureType, ByVal Left As Double, ByVal Top As Double, ByVal Right As Double, ByVal Bottom As Double)
            Dim Book As IWorkbook = Sheet.Workbook
            Dim Index As Integer = Book.AddPicture(Data, Kind)
            Dim Drawing As IDrawing = Sheet.DrawingPatriarch
            If Drawing Is Nothing Then Drawing = Sheet.CreateDrawingPatriarch()
            Dim IsXlsx As Boolean = TypeOf Book Is XSSFWorkbook
            Dim Anchor As IClientAnchor = Book.GetCreationHelper().CreateClientAnchor()
            Dim Col1, Row1, Col2, Row2 As Integer
            Dim Dx1, Dy1, Dx2, Dy2 As Double
            Locate(Sheet, Left, True, Col1, Dx1)
            Locate(Sheet, Top, False, Row1, Dy1)
            Locate(Sheet, Right, True, Col2, Dx2)
            Locate(Sheet, Bottom, False, Row2, Dy2)
            Anchor.Col1 = Col1 : Anchor.Row1 = Row1 : Anchor.Col2 = Col2 : Anchor.Row2 = Row2
            If IsXlsx Then
                ' Offsets in EMU (12700 to the point).
                Anchor.Dx1 = CInt(Dx1 * 12700) : Anchor.Dy1 = CInt(Dy1 * 12700) : Anchor.Dx2 = CInt(Dx2 * 12700) : Anchor.Dy2 = CInt(Dy2 * 12700)
            Else
                ' Offsets in 1/1024 of the column's width and 1/256 of the row's height.
                Anchor.Dx1 = Fraction(Dx1, ColumnPoints(Sheet, Col1), 1023) : Anchor.Dx2 = Fraction(Dx2, ColumnPoints(Sheet, Col2), 1023)
                Anchor.Dy1 = Fraction(Dy1, RowPoints(Sheet, Row1), 255) : Anchor.Dy2 = Fraction(Dy2, RowPoints(Sheet, Row2), 255)
            End If
            Anchor.AnchorType = AnchorType.MoveAndResize
            Drawing.CreatePicture(Anchor, Index)
        End Sub

        ''' <summary>Copies the pictures of a sheet to the same places on another sheet.</summary>
        Private Shared Sub CopyPictures(ByVal Source As ISheet, ByVal Target As ISheet)
            Dim Drawing As IDrawing = Source.DrawingPatriarch
            If Drawing Is Nothing Then Return
            Dim Shapes As IEnumerable
            If TypeOf Drawing Is XSSFDrawing Then
                Shapes = CType(Drawing, XSSFDrawing).GetShapes()
            Else
                Shapes = CType(Drawing, HSSFPatriarch).Children
            End If
            Dim IsXlsx As Boolean = TypeOf Source.Workbook Is XSSFWorkbook
            For Each Shape As Object In Shapes
                Dim Picture As IPicture = TryCast(Shape, IPicture)
                If Picture Is Nothing Then Continue For
                Try
                    Dim a As IClientAnchor = Picture.ClientAnchor
                    Dim Left As Double = Edge(Source, a.Col1, a.Dx1, True, IsXlsx), Top As Double = Edge(Source, a.Row1, a.Dy1, False, IsXlsx)
                    Dim Right As Double = Edge(Source, a.Col2, a.Dx2, True, IsXlsx), Bottom As Double = Edge(Source, a.Row2, a.Dy2, False, IsXlsx)
                    PlacePicture(Target, Picture.PictureData.Data, Picture.PictureData.PictureType, Left, Top, Right, Bottom)
                Catch ex As Exception
                    ' A picture that cannot be read is left out.
                End Try
            Next
        End Sub

        ''' <summary>The distance in points of an anchor edge (cell index from 0 and offset) from the sheet's edge.</summary>
        Private Shared Function Edge(ByVal Sheet As ISheet, ByVal Index As Integer, ByVal Offset As Integer, ByVal Horizontal As Boolean, ByVal IsXlsx As Boolean) As Double
            Dim Sum As Double
            For i As Integer = 0 To Index - 1
                Sum += If(Horizontal, ColumnPoints(Sheet, i), RowPoints(Sheet, i))
            Next
            Dim Size As Double = If(Horizontal, ColumnPoints(Sheet, Index), RowPoints(Sheet, Index))
            If IsXlsx Then Return Sum + Offset / 12700.0
            Return Sum + Offset / If(Horizontal, 1024.0, 256.0) * Size
        End Function

        Private Shared Function Fraction(ByVal Part As Double, ByVal Whole As Double, ByVal Max As Integer) As Integer
            If Whole <= 0 Then Return 0
            Return CInt(Math.Min(Max, Math.Max(0, Part / Whole * (Max + 1))))
        End Function

        ''' <summary>The column (or row, from 0) that a distance in points from the sheet's edge falls in, and the rest within it.</summary>
        Private Shared Sub Locate(ByVal Sheet As ISheet, ByVal Points As Double, ByVal Horizontal As Boolean, ByRef Index As Integer, ByRef Offset As Double)
            Index = 0
            Dim IsXlsx As Boolean = TypeOf Sheet.Workbook Is XSSFWorkbook
            Dim Limit As Integer = If(Horizontal, If(IsXlsx, 16383, 255), If(IsXlsx, 1048575, 65535))
            Do
                Dim Size As Double = If(Horizontal, ColumnPoints(Sheet, Index), RowPoints(Sheet, Index))
                If Points < Size OrElse Index >= Limit Then Exit Do
                Points -= Size
                Index += 1
            Loop
            Offset = Math.Max(0, Points)
        End Sub

        ''' <summary>Adds a merged area (0-based), joining in the merged areas it overlaps.</summary>
        Friend Shared Sub AddMergedRegion(ByVal Sheet As ISheet, ByVal FirstRow As Integer, ByVal LastRow As Integer, ByVal FirstColumn As Integer, ByVal LastColumn As Integer)
            If FirstRow = LastRow AndAlso FirstColumn = LastColumn Then Return
            Dim Changed As Boolean = True
            While Changed
                Changed = False
                For i As Integer = Sheet.NumMergedRegions - 1 To 0 Step -1
                    Dim m As CellRangeAddress = Sheet.GetMergedRegion(i)
                    If m.FirstRow <= LastRow AndAlso m.LastRow >= FirstRow AndAlso m.FirstColumn <= LastColumn AndAlso m.LastColumn >= FirstColumn Then
                        FirstRow = Math.Min(FirstRow, m.FirstRow) : LastRow = Math.Max(LastRow, m.LastRow)
                        FirstColumn = Math.Min(FirstColumn, m.FirstColumn) : LastColumn = Math.Max(LastColumn, m.LastColumn)
                        Sheet.RemoveMergedRegion(i)
                        Changed = True
                    End If
                Next
            End While
            Sheet.AddMergedRegion(New CellRangeAddress(FirstRow, LastRow, FirstColumn, LastColumn))
        End Sub
    End Class
#End Region

End Namespace
