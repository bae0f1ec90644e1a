' Holds the settings objects for a print job and a small wrapper over an Excel workbook. InfoList
' stores InfoItem entries under lower-cased names, GridInfo and GridColInfo carry table layout
' settings, and PageItem and PrintInfo carry the text, font and alignment of titles, notes,
' headers and footers. Command and Commands find toolbar buttons of a preview form by name on
' every access, and Commands can also insert new buttons. EasyExcel opens a workbook hidden and
' reads cells by row and column, by address, or by a marker text it finds once and then caches; it
' must be released through Dispose.
#Region "引用命名空间"
Imports System
Imports System.Drawing
Imports Microsoft.VisualBasic
Imports C1.C1PrintDocument
Imports System.ComponentModel
#End Region
#Region "信息项"
''' <summary>
''' A named entry with a value, a description and an optional tag. Only the name is fixed after
''' construction, which lets InfoList update the other three in place under the same key.
''' </summary>
Public Class InfoItem
    Private m_Item As String
    Private m_Value As String
    Private m_Describe As String
    Private m_tag As Object

    ''' <summary>构造一个信息项</summary>
    Public Sub New(ByVal Item As String, Optional ByVal Value As String = "", Optional ByVal Describe As String = "", Optional ByVal tag As Object = Nothing)
        m_Item = Item
        m_Value = Value
        m_Describe = Describe
        m_tag = tag
    End Sub
    ''' <summary>信息项名称</summary>
    Public ReadOnly Property Item() As String
        Get
            Return m_Item
        End Get
    End Property
    ''' <summary>信息项的值</summary>
    Public Property Value() As String
        Get
            Return m_Value
        End Get
        Set(ByVal Value As String)
            m_Value = Value
        End Set
    End Property
    ''' <summary>信息项的标记</summary>
    Public Property tag() As Object
        Get
            Return m_tag
        End Get
        Set(ByVal Value As Object)
            m_tag = Value
        End Set
    End Property
    ''' <summary>信息项的说明</summary>
    Public Property Describe() As String
        Get
            Return m_Describe
        End Get
        Set(ByVal Value As String)
            m_Describe = Value
        End Set
    End Property
End Class
''' <summary>信息集</summary>
Public Class InfoList
    ''' <summary>
    ''' Keys are always the lower-cased item name, so every lookup and Add treats "Total" and
    ''' "TOTAL" as the same entry.
    ''' </summary>
    Private m_Items As Hashtable

    Public Sub New()
        MyBase.New()
        m_Items = New Hashtable
    End Sub
    Public ReadOnly Property Count() As Integer
        Get
            Return m_Items.Count
        End Get
    End Property
    Public ReadOnly Property Values() As Collections.ICollection
        Get
            Values = m_Items.Values
        End Get
    End Property
    Default Public ReadOnly Property DefaultItem(ByVal name As String) As InfoItem
        Get
            ' Hashtable returns Nothing for a missing key, so an unknown name yields Nothing
            ' rather than throwing.
            Return CType(m_Items(LCase(name)), InfoItem)
        End Get
    End Property
    Public ReadOnly Property Item(ByVal ItemName As String) As InfoItem
        Get
            Return CType(m_Items(LCase(ItemName)), InfoItem)
        End Get
    End Property
    ''' <summary>按顺序返回信息项(从0开始)</summary>
    Public ReadOnly Property Item(ByVal Index As Integer) As InfoItem
        Get
            ' Walks the Hashtable's enumeration order, which is not insertion order, so an index
            ' is only stable while the set of keys is unchanged.
            Dim info As InfoItem
            Dim i As Integer
            i = 0
            ' info is declared outside the loop, so after a full pass it still holds the last
            ' value enumerated. An Index past the end or below zero therefore returns the last
            ' entry, and an empty list returns Nothing.
            For Each info In m_Items.Values
                If i = Index Then
                    Exit For
                End If
                i += 1
            Next
            Return info
        End Get
    End Property
    ''' <summary>添加一个信息项</summary>
    Public Sub Add(ByVal value As InfoItem)
        ' Any exception here is caught and discarded, so the caller gets no signal that the item
        ' was not stored.
        Try
            ' A new name is stored as the given object. For a name already present, the stored
            ' object keeps its identity and only Value, Describe and tag are copied over, so
            ' references held by callers stay valid.
            If IsNothing(m_Items(LCase(value.Item))) Then
                m_Items.Add(LCase(value.Item), value)
            Else
                With CType(m_Items(LCase(value.Item)), InfoItem)
                    .Value = value.Value
                    .Describe = value.Describe
                    .tag = value.tag
                End With
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>清空信息项</summary>
    Public Sub Clear()
        m_Items.Clear()
    End Sub
End Class
#End Region
#Region "表格信息"
''' <summary>表格信息</summary>
Public Class GridInfo
    ''' <summary>是否指定标题字体</summary>
    Public SpecifyHeaderFont As Boolean
    ''' <summary>标题字体</summary>
    Public HeaderFont As Font
    ''' <summary>标题行高</summary>
    Public HeaderRowHeight As Integer
    ''' <summary>是否指定主体字体</summary>
    Public SpecifyBodyFont As Boolean
    ''' <summary>主体字体</summary>
    Public BodyFont As Font
    ''' <summary>主体行高</summary>
    Public BodyRowHeight As Integer
    ''' <summary>是否每页都重复表格的标题</summary>
    Public RepeatHeaderDoc As Boolean = True
    ''' <summary>是否每页都重复表格的底部</summary>
    Public RepeatFooterDoc As Boolean
    ''' <summary>是否指定主体的行数</summary>
    Public SpecifyBodyLines As Boolean
    ''' <summary>主体行数</summary>
    Public BodyLines As Integer
    ''' <summary>自动填充内容占满宽度时是否折行</summary>
    Public BodyWrap As Boolean
    ''' <summary>是否进行页小计，即每页少要打印一行小计</summary>
    Public PageSummary As Boolean
    ''' <summary>是否铺满页面</summary>
    Public FullWidth As Boolean
    ''' <summary>是否每次只打印一行数据(当FullWidth==false时有效)</summary>
    Public SingleRow As Boolean
    ''' <summary>分隔高度</summary>
    Public SeperateHeight As Integer
    ''' <summary>是否进行分隔</summary>
    Public SeperateLine As Boolean
    ''' <summary>表格线宽度</summary>
    Public GridLineWidth As Double = 0.5
    ''' <summary>表格数据源</summary>
    Public Grd As Object
    ''' <summary>表头合并信息</summary>
    Public HeaderBound() As HeaderBoundStru

    ''' <summary>
    ''' Together with the field initializers this sets the defaults: header repeated on each page,
    ''' six body lines, wrapping on, not full width, a separator of height 20 drawn, and a grid line
    ''' width of 0.5.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        SpecifyHeaderFont = False
        BodyLines = 6
        BodyWrap = True
        FullWidth = False
        SeperateHeight = 20
        SeperateLine = True
    End Sub
End Class
''' <summary>表格列信息</summary>
Public Class GridColInfo
    ''' <summary>
    ''' Per-column settings of a table, held as plain public fields with no defaults beyond the
    ''' language's own.
    ''' </summary>
    Public GridID As String
    Public Index As Integer
    Public ColName As String
    Public ColWidth As Integer
    Public ColActualContentWidth As Integer
    Public ColVisible As Boolean
    Public ColFormat As String
    Public ColFont As Font
    Public ColFixedAlign As Integer
    Public ColAlign As AlignHorzEnum
    Public ColBackColor As Color
    Public ColForeColor As Color
    Public ColTag As String
    Public ColCaption As String
    Public Vaild As Boolean
End Class
#End Region
#Region "打印项"
Public Class PageItem
    Public Text As String
    Public Font As Font
    Public Color As Color
    Public Align As AlignHorzEnum
    Public [Fixed] As Boolean
    Public Visible As Boolean

    ''' <summary>
    ''' Every item starts visible, black and left-aligned, with a 9-point font parsed from a font
    ''' description string by FontConverter.
    ''' </summary>
    Public Sub New()
        Dim FontC As New FontConverter
        Font = FontC.ConvertFromString("宋体, 9pt")
        Color = Color.Black
        Align = AlignHorzEnum.Left
        FontC = Nothing
        Visible = True
    End Sub
End Class
#End Region
#Region "打印信息"
Public Class PrintInfo
    ''' <summary>
    ''' Each PageItem gets its own instance, so changing the font or text of one never affects
    ''' another.
    ''' </summary>
    Public Title As New PageItem
    Public SubTitle1 As New PageItem
    Public SubTitle2 As New PageItem
    Public SubTitle3 As New PageItem
    Public AttachNote1 As New PageItem
    Public AttachNote2 As New PageItem
    Public AttachNote3 As New PageItem
    Public PageHeaderFixed As New PageItem
    Public PageFooterFixed As New PageItem
    Public PageHeader As New PageItem
    Public PageFooter As New PageItem
    Public Exporter As String
    Public ExporterShow As Boolean
    Public ExportDateFormat As String = "d"
    Public ExportDateShow As Boolean
    ''' <summary>
    ''' Bracketed placeholders inside this format text are presumably replaced with the current page
    ''' number and the page count when the page number is printed.
    ''' </summary>
    Public PageNumberFormat As String = "第[页号]页 共[页数]页"
    Public PageNumberShow As Boolean
    Public FixedPrint As Boolean
    Public CoverPrint As Boolean
    Public OrderColPrint As Boolean
    Public ColorPrint As Boolean
    Public isListPrint As Boolean
    Public Redirect As Boolean
    Public HeaderSpace As Integer = 5
    Public BodySpace As Integer = 3
    Public DocumentName As String

    ''' <summary>
    ''' Overrides the PageItem defaults: a bold 15-point centred title, a bold 12-point first
    ''' subtitle, and 8.5-point header and footer, both hidden, aligned left and right. The page
    ''' header text comes from the current user's client name.
    ''' </summary>
    Public Sub New(Optional ByVal NotSelectPrinter As Boolean = False)
        Dim FontC As New FontConverter
        PageHeader.Text = ModMain.EasyUser.ClientName
        Title.Font = FontC.ConvertFromString("宋体, 15pt, style=Bold")
        Title.Align = AlignHorzEnum.Center
        SubTitle1.Font = FontC.ConvertFromString("宋体, 12pt, style=Bold")
        PageHeader.Font = FontC.ConvertFromString("宋体, 8.5pt")
        PageHeader.Visible = False
        PageHeader.Align = AlignHorzEnum.Left
        PageFooter.Font = FontC.ConvertFromString("宋体, 8.5pt")
        PageFooter.Visible = False
        PageFooter.Align = AlignHorzEnum.Right
        ' Redirect is the inverse of the argument, so the default call sets Redirect to True and
        ' passing True sets it to False.
        Redirect = Not NotSelectPrinter
        FontC = Nothing
    End Sub
End Class
''' <summary>
''' A thin handle over one preview toolbar button. It stores only the form and the button name, and
''' each property reads or writes the live button, so changes show up on the toolbar at once.
''' </summary>
Public Class Command
    Friend Form As frmPreview
    Friend CommandName As String
    Public Property ToolTipText() As String
        Get
            ' The button is looked up by name on each access; its state is not cached here.
            Return Form.C1PrintPreview1.ToolBar.Buttons(CommandName).ToolTipText
        End Get
        Set(ByVal Value As String)
            Form.C1PrintPreview1.ToolBar.Buttons(CommandName).ToolTipText = Value
        End Set
    End Property
    Public Property Enabled() As Boolean
        Get
            Return Form.C1PrintPreview1.ToolBar.Buttons(CommandName).Enabled
        End Get
        Set(ByVal Value As Boolean)
            Form.C1PrintPreview1.ToolBar.Buttons(CommandName).Enabled = Value
        End Set
    End Property
    Public Property Visible() As Boolean
        Get
            Return Form.C1PrintPreview1.ToolBar.Buttons(CommandName).Visible
        End Get
        Set(ByVal Value As Boolean)
            Form.C1PrintPreview1.ToolBar.Buttons(CommandName).Visible = Value
        End Set
    End Property
End Class
Public Class Commands
    Friend Form As frmPreview
    ''' <summary>
    ''' Builds a fresh Command on every access rather than keeping a list, so two lookups of one
    ''' name give different objects that control the same button. The button's existence is not
    ''' checked at this point.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal CommandName As String) As Command
        Get
            Dim Command As New Command
            With Command
                .Form = Form
                .CommandName = CommandName
            End With
            Return Command
        End Get
    End Property
    ''' <summary>
    ''' Adds a toolbar button named CommandName, tagged "User", at position Index among the existing
    ''' buttons.
    ''' </summary>
    Public Sub AddCommand(ByVal CommandName As String, ByVal ToolTipText As String, ByVal Index As Integer, ByVal Image As System.Drawing.Image)
        Dim Button As New System.Windows.Forms.ToolBarButton
        With Button
            .Name = CommandName
            .Tag = "User"
            .ToolTipText = ToolTipText
            If Not Image Is Nothing Then
                ' The image is appended to the custom image list, and ImageIndex is set to its new
                ' last position. With three images already present, the new one gets index 3. With
                ' no image the button has no icon.
                Form.C1PrintPreview1.ToolBar.CustomImageList.Images.Add(Image)
                .ImageIndex = Form.C1PrintPreview1.ToolBar.CustomImageList.Images.Count - 1
            End If
        End With
        Form.C1PrintPreview1.ToolBar.Buttons.Insert(Index, Button)
    End Sub
End Class
#End Region
#Region "EasyExcel对象"
''' <summary>EasyExcel对象</summary>
''' <remarks>成员Friend,只能内部调用</remarks>
Public Class EasyExcel
    ''' <summary>
    ''' The Excel application, workbook and current sheet are COM objects that this class owns and
    ''' releases in Dispose.
    ''' </summary>
    Private m_App As Microsoft.Office.Interop.Excel.Application
    Private m_Book As Microsoft.Office.Interop.Excel.Workbook
    Private m_Sheet As Microsoft.Office.Interop.Excel.Worksheet
    Private m_SheetIndex As Integer
    ''' <summary>
    ''' Cache from marker text to the A1 address where it was found, so each marker is searched for
    ''' only once per instance.
    ''' </summary>
    Private mht As Hashtable
    Private IsWorkbookClosed As Boolean
    ''' <summary>
    ''' Prefix that marks a cell name as text to search for rather than an address; the default is
    ''' "**".
    ''' </summary>
    Private mstrKeyWord As String = "**"

    ''' <summary>根据Excel模板文件路径构造一个EasyExcel对象</summary>
    Friend Sub New(ByVal strFilePath As String, Optional ByVal strPasswd As String = Nothing)
        Try
            ' Starts a hidden Excel instance, opens the file with the optional password and
            ' selects the first sheet.
            m_App = New Microsoft.Office.Interop.Excel.ApplicationClass
            m_App.Visible = False
            m_Book = m_App.Workbooks.Open(strFilePath, , , , strPasswd)
            Dim intSheet As Integer = m_Book.Sheets.Count
            m_Sheet = CType(m_Book.Sheets.Item(1), Microsoft.Office.Interop.Excel.Worksheet)
            mht = New Hashtable
            IsWorkbookClosed = False
        Catch ex As Exception
            ' On any failure the objects created so far are released and the exception is not
            ' rethrown, so the caller gets an instance whose fields may be Nothing.
            Dispose()
        End Try
    End Sub
    ''' <summary>返回EasyExcel对象所对应的Excel应用程序</summary>
    Friend ReadOnly Property ExcelApplication() As Microsoft.Office.Interop.Excel.Application
        Get
            Return m_App
        End Get
    End Property
    ''' <summary>返回EasyExcel对象所对应的工作簿</summary>
    Friend ReadOnly Property ExcelBook() As Microsoft.Office.Interop.Excel.Workbook
        Get
            Return m_Book
        End Get
    End Property
    ''' <summary>返回EasyExcel对象所对应的工作表</summary>
    Friend ReadOnly Property ExcelSheet() As Microsoft.Office.Interop.Excel.Worksheet
        Get
            Return m_Sheet
        End Get
    End Property
    ''' <summary>返回或设置EasyExcel对象所对应的工作表的索引</summary>
    Friend Property SheetIndex() As Integer
        Get
            Return m_SheetIndex
        End Get
        Set(ByVal Value As Integer)
            ' Values outside the range 0 to the sheet count are rejected with a message box, and
            ' the current sheet and index stay as they were.
            If Value >= 0 And Value <= m_Book.Sheets.Count Then
                m_Sheet = CType(m_Book.Sheets.Item(Value), Microsoft.Office.Interop.Excel.Worksheet)
                m_SheetIndex = Value
            Else
                MsgBox("无效的页索引值!", MsgBoxStyle.Exclamation, "提示")
            End If
        End Set
    End Property
    ''' <summary>返回默认的行数</summary>
    Friend ReadOnly Property RowCount() As Integer
        Get
            ' Uses Excel's last-cell lookup, so the result is the row of the last used cell on the
            ' current sheet, not a count of filled rows.
            Return m_Sheet.Cells.SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeLastCell, System.Reflection.Missing.Value).Row
        End Get
    End Property
    ''' <summary>返回默认的列数</summary>
    Friend ReadOnly Property ColCount() As Integer
        Get
            Return m_Sheet.Cells.SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeLastCell, System.Reflection.Missing.Value).Column
        End Get
    End Property
    ''' <summary>返回由行列值所对应的Excel单元格</summary>
    Friend Function GetCell(ByVal intRow As Integer, ByVal intCol As Integer) As Microsoft.Office.Interop.Excel.Range
        Dim r As Microsoft.Office.Interop.Excel.Range = Nothing
        Try
            ' Any error from Excel is swallowed, and a missing cell is reported below with one
            ' message that names the row and column.
            r = CType(m_Sheet.Cells(intRow, intCol), Microsoft.Office.Interop.Excel.Range)
        Catch ex As Exception
        End Try
        If r Is Nothing Then
            Dim strDesc As String = String.Format("单元({0}, {1})无法找到。", intRow, intCol)
            Throw New Exception(strDesc)
        End If
        Return r
    End Function
    ''' <summary>返回由指定的名称所对应的Excel单元格</summary>
    Friend Function GetCell(ByVal strCell As String) As Microsoft.Office.Interop.Excel.Range
        Dim r As Microsoft.Office.Interop.Excel.Range = Nothing
        Try
            ' A name starting with the keyword is text to find. A name without it is passed
            ' straight to Range as an address such as "B3".
            If strCell.StartsWith(mstrKeyWord) Then
                If mht.Contains(strCell) Then
                    ' A cached marker is looked up again by its address, so it resolves to that
                    ' cell even if the cell's text has changed since.
                    r = m_Sheet.Range(mht(strCell))
                Else
                    ' The first time, the sheet is searched for the marker text and its A1 address
                    ' is cached. If Find returns Nothing, reading Address throws, the catch leaves
                    ' r as Nothing, and the lookup fails below with a not-found message.
                    r = m_Sheet.Cells.Find(strCell)
                    mht(strCell) = r.Address(, , Microsoft.Office.Interop.Excel.XlReferenceStyle.xlA1)
                End If
            Else : r = m_Sheet.Range(strCell)
            End If
        Catch ex As Exception
        End Try
        If r Is Nothing Then
            Dim strDesc As String = String.Format("数据({0})无法找到。", strCell)
            Throw New Exception(strDesc)
        End If
        Return r
    End Function
    ''' <summary>返回由行列值所对应的Excel单元格的数据</summary>
    Friend Function GetValue(ByVal intRow As Integer, ByVal intCol As Integer) As Object
        ' Throws the same exception as GetCell when the cell cannot be resolved; otherwise returns
        ' the raw cell value.
        Return GetCell(intRow, intCol).Value
    End Function
    ''' <summary>返回由指定的名称所对应的Excel单元格的数据</summary>
    Friend Function GetValue(ByVal strCell As String) As Object
        Return GetCell(strCell).Value
    End Function
    ''' <summary>释放EasyExcel对象</summary>
    Friend Sub Dispose()
        ' Objects are released in order from sheet to workbook to application, so no reference to
        ' a child object is left while Excel quits.
        If Not m_Sheet Is Nothing Then
            If System.Runtime.InteropServices.Marshal.IsComObject(m_Sheet) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(m_Sheet)
            m_Sheet = Nothing
        End If

        If Not m_App Is Nothing Then
            ' Alerts are turned off while the workbook closes so that Excel does not stop to ask
            ' about unsaved changes; they are turned back on before quitting.
            m_App.DisplayAlerts = False
            If Not IsWorkbookClosed Then m_Book.Close()
            If System.Runtime.InteropServices.Marshal.IsComObject(m_Book) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(m_Book)
            m_Book = Nothing
            m_App.DisplayAlerts = True
        End If

        If Not m_App Is Nothing Then
            m_App.Quit()
            If System.Runtime.InteropServices.Marshal.IsComObject(m_App) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(m_App)
            m_App = Nothing
            ' Forces a collection so that any remaining runtime wrappers of the COM objects are
            ' finalized and the Excel process can exit.
            GC.Collect()
        End If
    End Sub
    ''' <summary>设置关键字</summary>
    Friend WriteOnly Property KeyWord() As String
        Set(ByVal Value As String)
            ' Changing the prefix does not clear the cache of addresses found earlier, since those
            ' entries are keyed by their full marker text.
            mstrKeyWord = Value
        End Set
    End Property
End Class
#End Region
