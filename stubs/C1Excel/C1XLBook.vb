' Stand-in for the ComponentOne Excel library C1.C1Excel (not available here): a small working replacement
' that hands its work on to NPOI, with only the members this project calls (a book's Load/Save/Dispose,
' Sheets(i) with Name, Rows/Columns counts, Rows(r).Visible and Item(row, col).Value).
' Rows, columns and sheets count from 0. A .xlsx name is written and read as Office Open XML, any other
' name as the binary .xls format.
Imports System.IO
Imports NPOI.SS.UserModel
Imports NPOI.HSSF.UserModel
Imports NPOI.XSSF.UserModel

Namespace C1.C1Excel

    ''' <summary>A workbook; a new one holds one empty sheet.</summary>
    Public Class C1XLBook
        Implements IDisposable

        Private m_Book As IWorkbook
        Private m_Sheets As XLSheetCollection
        Private m_DateStyle As ICellStyle

        Public Sub New()
            m_Book = New HSSFWorkbook()
            m_Book.CreateSheet("Sheet1")
            m_Sheets = New XLSheetCollection(Me)
        End Sub

        Friend ReadOnly Property Workbook As IWorkbook
            Get
                Return m_Book
            End Get
        End Property

        Public ReadOnly Property Sheets As XLSheetCollection
            Get
                Return m_Sheets
            End Get
        End Property

        ''' <summary>Reads the workbook from a .xls or .xlsx file, replacing what the book held.</summary>
        Public Sub Load(ByVal fileName As String)
            Using fs As New FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                m_Book = WorkbookFactory.Create(fs)
            End Using
            m_DateStyle = Nothing
            If m_Book.NumberOfSheets = 0 Then m_Book.CreateSheet("Sheet1")
        End Sub

        ''' <summary>Writes the workbook; the file name's extension picks .xlsx or .xls.</summary>
        Public Sub Save(ByVal fileName As String)
            Dim wantXlsx As Boolean = String.Equals(Path.GetExtension(fileName), ".xlsx", StringComparison.OrdinalIgnoreCase)
            If wantXlsx <> (TypeOf m_Book Is XSSFWorkbook) Then
                m_Book = CopyTo(If(wantXlsx, CType(New XSSFWorkbook(), IWorkbook), New HSSFWorkbook()))
                m_DateStyle = Nothing
            End If
            Using fs As New FileStream(fileName, FileMode.Create, FileAccess.Write)
                m_Book.Write(fs)
            End Using
        End Sub

        ''' <summary>Copies sheet names and cell values into another kind of workbook.</summary>
        Private Function CopyTo(ByVal target As IWorkbook) As IWorkbook
            Dim oldBook As IWorkbook = m_Book
            m_Book = target
            m_DateStyle = Nothing
            For s As Integer = 0 To oldBook.NumberOfSheets - 1
                Dim src As ISheet = oldBook.GetSheetAt(s)
                Dim dst As ISheet = target.CreateSheet(src.SheetName)
                For r As Integer = 0 To src.LastRowNum
                    Dim srcRow As IRow = src.GetRow(r)
                    If srcRow Is Nothing Then Continue For
                    Dim dstRow As IRow = dst.CreateRow(r)
                    dstRow.ZeroHeight = srcRow.ZeroHeight
                    For c As Integer = 0 To Math.Max(CInt(srcRow.LastCellNum) - 1, -1)
                        Dim v As Object = XLCell.ReadValue(srcRow.GetCell(c))
                        If v IsNot Nothing Then XLCell.WriteValue(Me, dstRow.CreateCell(c), v)
                    Next
                Next
            Next
            Return target
        End Function

        ''' <summary>One cell style with a date format, shared by every date written into the book.</summary>
        Friend Function DateStyle() As ICellStyle
            If m_DateStyle Is Nothing Then
                m_DateStyle = m_Book.CreateCellStyle()
                m_DateStyle.DataFormat = m_Book.CreateDataFormat().GetFormat("yyyy-mm-dd hh:mm:ss")
            End If
            Return m_DateStyle
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            If m_Book IsNot Nothing Then m_Book.Close()
        End Sub
    End Class

    ''' <summary>The sheets of a book, by index from 0.</summary>
    Public Class XLSheetCollection
        Private ReadOnly m_Owner As C1XLBook

        Friend Sub New(ByVal owner As C1XLBook)
            m_Owner = owner
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_Owner.Workbook.NumberOfSheets
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As XLSheet
            Get
                Return New XLSheet(m_Owner, m_Owner.Workbook.GetSheetAt(index))
            End Get
        End Property

    End Class

    ''' <summary>One sheet: its name, row and column counts and its cells.</summary>
    Public Class XLSheet
        Private ReadOnly m_Owner As C1XLBook
        Private ReadOnly m_Sheet As ISheet

        Friend Sub New(ByVal owner As C1XLBook, ByVal sheet As ISheet)
            m_Owner = owner
            m_Sheet = sheet
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return m_Sheet.SheetName
            End Get
        End Property

        ''' <summary>The cell at a row and column, both from 0; reading it does not create it.</summary>
        Default Public ReadOnly Property Item(ByVal row As Integer, ByVal col As Integer) As XLCell
            Get
                Return New XLCell(m_Owner, m_Sheet, row, col)
            End Get
        End Property

        Public ReadOnly Property Rows As XLRowCollection
            Get
                Return New XLRowCollection(m_Sheet)
            End Get
        End Property

        Public ReadOnly Property Columns As XLColumnCollection
            Get
                Return New XLColumnCollection(m_Sheet)
            End Get
        End Property
    End Class

    ''' <summary>The rows of a sheet: Count is the last used row + 1.</summary>
    Public Class XLRowCollection
        Private ReadOnly m_Sheet As ISheet

        Friend Sub New(ByVal sheet As ISheet)
            m_Sheet = sheet
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                If m_Sheet.PhysicalNumberOfRows = 0 Then Return 0
                Return m_Sheet.LastRowNum + 1
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As XLRow
            Get
                Return New XLRow(m_Sheet, index)
            End Get
        End Property
    End Class

    Public Class XLRow
        Private ReadOnly m_Sheet As ISheet
        Private ReadOnly m_Index As Integer

        Friend Sub New(ByVal sheet As ISheet, ByVal index As Integer)
            m_Sheet = sheet
            m_Index = index
        End Sub

        ''' <summary>False for a row hidden in the file.</summary>
        Public ReadOnly Property Visible As Boolean
            Get
                Dim r As IRow = m_Sheet.GetRow(m_Index)
                Return r Is Nothing OrElse Not r.ZeroHeight
            End Get
        End Property
    End Class

    ''' <summary>The columns of a sheet: Count is the widest used row's cell count.</summary>
    Public Class XLColumnCollection
        Private ReadOnly m_Sheet As ISheet

        Friend Sub New(ByVal sheet As ISheet)
            m_Sheet = sheet
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Dim n As Integer = 0
                If m_Sheet.PhysicalNumberOfRows = 0 Then Return 0
                For r As Integer = m_Sheet.FirstRowNum To m_Sheet.LastRowNum
                    Dim row As IRow = m_Sheet.GetRow(r)
                    If row IsNot Nothing AndAlso row.LastCellNum > n Then n = row.LastCellNum
                Next
                Return n
            End Get
        End Property
    End Class

    ''' <summary>One cell; Value reads Nothing, a String, a Double, a Boolean or a Date.</summary>
    Public Class XLCell
        Private ReadOnly m_Owner As C1XLBook
        Private ReadOnly m_Sheet As ISheet
        Private ReadOnly m_Row As Integer
        Private ReadOnly m_Col As Integer

        Friend Sub New(ByVal owner As C1XLBook, ByVal sheet As ISheet, ByVal row As Integer, ByVal col As Integer)
            m_Owner = owner
            m_Sheet = sheet
            m_Row = row
            m_Col = col
        End Sub

        Public Property Value As Object
            Get
                Dim r As IRow = m_Sheet.GetRow(m_Row)
                If r Is Nothing Then Return Nothing
                Return ReadValue(r.GetCell(m_Col))
            End Get
            Set(ByVal v As Object)
                Dim r As IRow = If(m_Sheet.GetRow(m_Row), m_Sheet.CreateRow(m_Row))
                Dim c As ICell = If(r.GetCell(m_Col), r.CreateCell(m_Col))
                WriteValue(m_Owner, c, v)
            End Set
        End Property

        Friend Shared Function ReadValue(ByVal c As ICell) As Object
            If c Is Nothing Then Return Nothing
            Dim t As CellType = c.CellType
            If t = CellType.Formula Then t = c.CachedFormulaResultType
            Select Case t
                Case CellType.String
                    Return c.StringCellValue
                Case CellType.Numeric
                    If DateUtil.IsCellDateFormatted(c) Then Return c.DateCellValue
                    Return c.NumericCellValue
                Case CellType.Boolean
                    Return c.BooleanCellValue
                Case Else
                    Return Nothing
            End Select
        End Function

        Friend Shared Sub WriteValue(ByVal owner As C1XLBook, ByVal c As ICell, ByVal v As Object)
            If v Is Nothing OrElse TypeOf v Is DBNull Then
                c.SetBlank()
            ElseIf TypeOf v Is Boolean Then
                c.SetCellValue(CBool(v))
            ElseIf TypeOf v Is Date Then
                c.SetCellValue(CDate(v))
                c.CellStyle = owner.DateStyle()
            ElseIf TypeOf v Is Byte OrElse TypeOf v Is Short OrElse TypeOf v Is Integer OrElse TypeOf v Is Long OrElse
                   TypeOf v Is Single OrElse TypeOf v Is Double OrElse TypeOf v Is Decimal Then
                c.SetCellValue(Convert.ToDouble(v))
            Else
                c.SetCellValue(v.ToString())
            End If
        End Sub
    End Class

End Namespace
