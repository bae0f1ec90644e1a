' Stand-in for the ComponentOne report engine C1.Win.C1Report (not available here): a plain replacement with
' only the members this project calls (Load, DataSource.Recordset/MoveFirst, Fields(i).Format/Value, Render,
' Document, Clear, and the StartSection/PrintSection events). It reads a report definition generically:
' in the named report's element, every element that has a Name and a Text (as attribute or child element)
' is a field, with Left/Top/Width/Height in twips and an optional Format; a field lies in the header,
' footer or detail band by the name of the nearest enclosing element that names a section. Render prints
' the header fields once, the detail fields once per record of the DataTable (a Text that names a column,
' with or without a leading "=", shows that column's value) and the footer fields at the end, into a
' C1PrintDocument that the preview shows and that prints.
Imports System.Data
Imports System.Drawing
Imports System.Xml
Imports C1.C1PrintDocument

Namespace C1.Win.C1Report

    Public Enum SectionTypeEnum
        Detail = 0
        Header = 1
        Footer = 2
        PageHeader = 3
        PageFooter = 4
    End Enum

    Public Class ReportEventArgs
        Inherits EventArgs
        Private ReadOnly m_Section As SectionTypeEnum

        Public Sub New(ByVal section As SectionTypeEnum)
            m_Section = section
        End Sub

        Public ReadOnly Property Section As SectionTypeEnum
            Get
                Return m_Section
            End Get
        End Property
    End Class

    Public Delegate Sub ReportEventHandler(ByVal sender As Object, ByVal e As ReportEventArgs)

    ''' <summary>The records a report prints, with a current position.</summary>
    Public Class ReportDataSource
        Private m_Table As DataTable
        Private m_Pos As Integer

        Public Property Recordset As Object
            Get
                Return m_Table
            End Get
            Set(ByVal v As Object)
                m_Table = TryCast(v, DataTable)
                If m_Table Is Nothing AndAlso TypeOf v Is DataView Then m_Table = CType(v, DataView).ToTable()
                m_Pos = 0
            End Set
        End Property

        Public Sub MoveFirst()
            m_Pos = 0
        End Sub

        Friend Property Position As Integer
            Get
                Return m_Pos
            End Get
            Set(ByVal v As Integer)
                m_Pos = v
            End Set
        End Property

        Friend ReadOnly Property Table As DataTable
            Get
                Return m_Table
            End Get
        End Property

        Friend Function CurrentRow() As DataRow
            If m_Table Is Nothing OrElse m_Pos < 0 OrElse m_Pos >= m_Table.Rows.Count Then Return Nothing
            Return m_Table.Rows(m_Pos)
        End Function
    End Class

    ''' <summary>One field of the report.</summary>
    Public Class Field
        Private ReadOnly m_Report As C1Report
        Private m_Value As Object
        Private m_HasValue As Boolean

        Friend Sub New(ByVal report As C1Report)
            m_Report = report
        End Sub

        Public Property Name As String = ""
        Public Property Text As String = ""
        Public Property Format As String = ""
        Public Property Left As Double
        Public Property Top As Double
        Public Property Width As Double
        Public Property Height As Double
        Public Property Font As Font
        Public Property Align As AlignHorzEnum = AlignHorzEnum.Left
        Friend Property Section As SectionTypeEnum = SectionTypeEnum.Detail

        ''' <summary>The value shown: one set by the caller, else the column the Text names in the current record, else the Text.</summary>
        Public Property Value As Object
            Get
                If m_HasValue Then Return m_Value
                Dim row As DataRow = m_Report.DataSource.CurrentRow()
                ' Unlike C1Report, which evaluates a calculated field's Text as a script
                ' expression, this stub only looks up a column named by the Text (with any leading
                ' "=" dropped). Any other Text is shown as written.
                Dim col As String = Text.TrimStart("="c).Trim()
                If row IsNot Nothing AndAlso row.Table.Columns.Contains(col) Then Return row(col)
                Return Text
            End Get
            Set(ByVal v As Object)
                m_Value = v
                m_HasValue = True
            End Set
        End Property

        Friend Function Display() As String
            Dim v As Object = Value
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return ""
            If Format <> "" AndAlso TypeOf v Is IFormattable Then
                Try
                    Return CType(v, IFormattable).ToString(Format, Nothing)
                Catch ex As Exception
                End Try
            End If
            Return v.ToString()
        End Function
    End Class

    Public Class FieldCollection
        Friend ReadOnly List As New List(Of Field)

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Field
            Get
                Return List(index)
            End Get
        End Property

    End Class

    Public Class C1Report
        Inherits System.ComponentModel.Component

        Private m_Document As Global.C1.C1PrintDocument.C1PrintDocument
        Private ReadOnly m_Data As New ReportDataSource()
        Private ReadOnly m_Fields As New FieldCollection()
        Private m_Rendering As Boolean

        Public Event StartSection As ReportEventHandler
        Public Event PrintSection As ReportEventHandler

        Public Sub New()
            m_Document = New Global.C1.C1PrintDocument.C1PrintDocument()
            AddHandler m_Document.GenerateDocument, AddressOf Document_Generate
        End Sub

        ''' <summary>The pages of the report, for preview and printing.</summary>
        Public ReadOnly Property Document As Global.C1.C1PrintDocument.C1PrintDocument
            Get
                Return m_Document
            End Get
        End Property

        Public ReadOnly Property DataSource As ReportDataSource
            Get
                Return m_Data
            End Get
        End Property

        Public ReadOnly Property Fields As FieldCollection
            Get
                Return m_Fields
            End Get
        End Property

        ''' <summary>Reads the report of the given name from a definition document.</summary>
        Public Sub Load(ByVal definition As XmlDocument, ByVal reportName As String)
            m_Fields.List.Clear()
            Dim report As XmlElement = Nothing
            For Each el As XmlElement In definition.GetElementsByTagName("*")
                If String.Equals(Prop(el, "Name"), reportName, StringComparison.OrdinalIgnoreCase) AndAlso el.ParentNode IsNot Nothing AndAlso Not HasText(el) Then
                    report = el
                    Exit For
                End If
            Next
            If report Is Nothing Then Throw New ArgumentException("Report '" & reportName & "' not found in the definition.")
            For Each el As XmlElement In report.GetElementsByTagName("*")
                If Prop(el, "Name") = "" OrElse Not HasText(el) Then Continue For
                Dim f As New Field(Me)
                f.Name = Prop(el, "Name")
                f.Text = Prop(el, "Text")
                f.Format = Prop(el, "Format")
                ' This stub keeps positions and sizes in hundredths of an inch (twips divided by
                ' 14.4, so 1440 twips becomes 100), whereas C1Report's Field Left, Top, Width and
                ' Height are read and set in twips.
                f.Left = Num(el, "Left") / 14.4
                f.Top = Num(el, "Top") / 14.4
                f.Width = Num(el, "Width") / 14.4
                f.Height = Num(el, "Height") / 14.4
                Dim size As Double = Num(el, "FontSize")
                If size > 0 Then f.Font = New Font(If(Prop(el, "FontName") <> "", Prop(el, "FontName"), "SimSun"), CSng(size))
                Select Case Prop(el, "Align").ToLowerInvariant()
                    Case "center", "2" : f.Align = AlignHorzEnum.Center
                    Case "right", "1" : f.Align = AlignHorzEnum.Right
                End Select
                f.Section = SectionOf(el, report)
                m_Fields.List.Add(f)
            Next
        End Sub

        Private Shared Function HasText(ByVal el As XmlElement) As Boolean
            Return el.HasAttribute("Text") OrElse el.Item("Text") IsNot Nothing
        End Function

        Private Shared Function Prop(ByVal el As XmlElement, ByVal name As String) As String
            If el.HasAttribute(name) Then Return el.GetAttribute(name)
            Dim c As XmlElement = el.Item(name)
            If c IsNot Nothing Then Return c.InnerText
            Return ""
        End Function

        Private Shared Function Num(ByVal el As XmlElement, ByVal name As String) As Double
            Dim v As Double
            Double.TryParse(Prop(el, name), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, v)
            Return v
        End Function

        Private Shared Function SectionOf(ByVal el As XmlElement, ByVal report As XmlElement) As SectionTypeEnum
            Dim p As XmlNode = el.ParentNode
            While p IsNot Nothing AndAlso p IsNot report
                Dim pe As XmlElement = TryCast(p, XmlElement)
                If pe IsNot Nothing Then
                    Dim n As String = (pe.LocalName & " " & Prop(pe, "Name")).ToLowerInvariant()
                    If n.Contains("pageheader") Then Return SectionTypeEnum.PageHeader
                    If n.Contains("pagefooter") Then Return SectionTypeEnum.PageFooter
                    If n.Contains("header") Then Return SectionTypeEnum.Header
                    If n.Contains("footer") Then Return SectionTypeEnum.Footer
                    If n.Contains("detail") Then Return SectionTypeEnum.Detail
                End If
                p = p.ParentNode
            End While
            Return SectionTypeEnum.Detail
        End Function

        ''' <summary>Lays the report out into Document.</summary>
        Public Sub Render()
            If m_Rendering Then Return
            m_Rendering = True
            Try
                m_Document.StartDoc()
                Band(SectionTypeEnum.Header)
                Dim n As Integer = If(m_Data.Table Is Nothing, 1, m_Data.Table.Rows.Count)
                For i As Integer = 0 To n - 1
                    m_Data.Position = i
                    Band(SectionTypeEnum.Detail)
                Next
                Band(SectionTypeEnum.Footer)
                m_Document.EndDoc()
            Finally
                m_Rendering = False
            End Try
        End Sub

        ''' <summary>Prints the fields of one band below what was printed before, on a new page when it does not fit.</summary>
        Private Sub Band(ByVal section As SectionTypeEnum)
            ' Page header fields are printed only once, together with the report header, and page
            ' footer fields once with the report footer; C1Report instead repeats the page header
            ' and page footer on every page.
            Dim fields As List(Of Field) = m_Fields.List.FindAll(Function(f) f.Section = section OrElse (section = SectionTypeEnum.Header AndAlso f.Section = SectionTypeEnum.PageHeader) OrElse (section = SectionTypeEnum.Footer AndAlso f.Section = SectionTypeEnum.PageFooter))
            RaiseEvent StartSection(Me, New ReportEventArgs(section))
            If fields.Count = 0 Then Return
            Dim top As Double = Double.MaxValue, bottom As Double = 0
            For Each f As Field In fields
                top = Math.Min(top, f.Top)
                bottom = Math.Max(bottom, f.Top + f.Height)
            Next
            Dim h As Double = Math.Max(1, bottom - top)
            If h > m_Document.AvailableBlockFlowHeight Then m_Document.NewPage()
            Dim y As Double = m_Document.BodyAreaSize.Height - m_Document.AvailableBlockFlowHeight + m_Document.PageHeader.Height
            For Each f As Field In fields
                Dim st As New C1DocStyle(m_Document)
                If f.Font IsNot Nothing Then st.Font = f.Font
                st.TextAlignHorz = f.Align
                st.TextAlignVert = AlignVertEnum.Center
                m_Document.RenderDirectText(f.Left, y + f.Top - top, f.Display(), f.Width, f.Height, st)
            Next
            m_Document.RenderBlockText("", m_Document.PrintableAreaSize.Width, h)
            RaiseEvent PrintSection(Me, New ReportEventArgs(section))
        End Sub

        Private Sub Document_Generate(ByVal sender As Global.C1.C1PrintDocument.C1PrintDocument, ByVal e As GenerateEventArgs)
            If m_Fields.Count > 0 Then Render()
        End Sub

        ''' <summary>Drops the fields, the records and the pages.</summary>
        Public Sub Clear()
            m_Fields.List.Clear()
            m_Data.Recordset = Nothing
            m_Document.StartDoc()
        End Sub
    End Class

End Namespace
