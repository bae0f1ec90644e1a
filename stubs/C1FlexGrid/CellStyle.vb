' Stand-in for the grid library C1.Win.C1FlexGrid (not available here): cell styles and the grid's Styles collection.
' A style keeps only the elements set on it; the others come from its parent style (Normal or Fixed).
' BuildString/ParseString use the "Key:Value;" form that the project's ColumnInfo strings show (e.g. "TextAlign:LeftCenter;").

Imports System.ComponentModel

Namespace C1.Win.C1FlexGrid

    Public Class CellBorder
        Private m_Owner As CellStyle
        Friend m_Style As BorderStyleEnum = BorderStyleEnum.Flat
        Friend m_Color As Color = SystemColors.ControlDark
        Friend m_Width As Integer = 1
        Friend m_Direction As BorderDirEnum = BorderDirEnum.Both

        Friend Sub New(ByVal owner As CellStyle)
            m_Owner = owner
        End Sub

        Private Function Source() As CellBorder
            Return m_Owner.EffectiveOwner(StyleElementFlags.Border).m_Border
        End Function

        Public Property Style() As BorderStyleEnum
            Get
                Return Source().m_Style
            End Get
            Set(ByVal value As BorderStyleEnum)
                Touch()
                m_Style = value
            End Set
        End Property

        Public Property Color() As Color
            Get
                Return Source().m_Color
            End Get
            Set(ByVal value As Color)
                Touch()
                m_Color = value
            End Set
        End Property

        Public Property Width() As Integer
            Get
                Return Source().m_Width
            End Get
            Set(ByVal value As Integer)
                Touch()
                m_Width = value
            End Set
        End Property

        Public Property Direction() As BorderDirEnum
            Get
                Return Source().m_Direction
            End Get
            Set(ByVal value As BorderDirEnum)
                Touch()
                m_Direction = value
            End Set
        End Property

        ''' <summary>The first change copies the inherited border, then marks the element as set.</summary>
        Private Sub Touch()
            If Not m_Owner.IsSet(StyleElementFlags.Border) Then
                Dim src As CellBorder = Source()
                m_Style = src.m_Style
                m_Color = src.m_Color
                m_Width = src.m_Width
                m_Direction = src.m_Direction
                m_Owner.MarkSet(StyleElementFlags.Border)
            End If
            m_Owner.Changed()
        End Sub

        Public Overrides Function ToString() As String
            Return Style.ToString() & "," & Width & "," & ColorTranslator.ToHtml(Color) & "," & Direction.ToString()
        End Function

        Friend Sub Parse(ByVal s As String)
            Dim p() As String = s.Split(","c)
            Try
                If p.Length > 0 AndAlso p(0) <> "" Then m_Style = [Enum].Parse(GetType(BorderStyleEnum), p(0).Trim(), True)
                If p.Length > 1 AndAlso p(1) <> "" Then m_Width = CInt(p(1))
                If p.Length > 2 AndAlso p(2) <> "" Then m_Color = ColorTranslator.FromHtml(p(2).Trim())
                If p.Length > 3 AndAlso p(3) <> "" Then m_Direction = [Enum].Parse(GetType(BorderDirEnum), p(3).Trim(), True)
            Catch
            End Try
            m_Owner.MarkSet(StyleElementFlags.Border)
        End Sub
    End Class

    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Public Class CellStyle
        Private m_Name As String
        Friend m_Grid As C1FlexGrid
        Friend m_Parent As CellStyle
        Private m_Set As StyleElementFlags
        Private m_Font As Font
        Private m_BackColor As Color
        Private m_ForeColor As Color
        Private m_TextAlign As TextAlignEnum
        Friend m_Border As CellBorder
        ' Elements outside StyleElementFlags: Nothing means "inherit".
        Private m_ImageAlign As Nullable(Of ImageAlignEnum)
        Private m_WordWrap As Nullable(Of Boolean)
        Private m_Format As String
        Private m_ComboList As String
        Private m_EditMask As String
        Private m_DataType As Type
        Private m_DataMap As IDictionary

        Friend Sub New(ByVal name As String, ByVal grid As C1FlexGrid, ByVal parent As CellStyle)
            m_Name = name
            m_Grid = grid
            m_Parent = parent
            m_Border = New CellBorder(Me)
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return m_Name
            End Get
        End Property

        Friend Function IsSet(ByVal f As StyleElementFlags) As Boolean
            Return (m_Set And f) <> 0
        End Function

        Friend Sub MarkSet(ByVal f As StyleElementFlags)
            m_Set = m_Set Or f
        End Sub

        Friend Sub Changed()
            If m_Grid IsNot Nothing Then m_Grid.Invalidate()
        End Sub

        ''' <summary>This style when it sets the element, else the nearest parent that does (or the root).</summary>
        Friend Function EffectiveOwner(ByVal f As StyleElementFlags) As CellStyle
            Dim s As CellStyle = Me
            Do While s.m_Parent IsNot Nothing AndAlso Not s.IsSet(f)
                s = s.m_Parent
            Loop
            Return s
        End Function

        Public Property Font() As Font
            Get
                Dim s As CellStyle = EffectiveOwner(StyleElementFlags.Font)
                If s.m_Font Is Nothing Then
                    If m_Grid IsNot Nothing Then Return m_Grid.Font
                    Return Control.DefaultFont
                End If
                Return s.m_Font
            End Get
            Set(ByVal value As Font)
                m_Font = value
                MarkSet(StyleElementFlags.Font)
                Changed()
            End Set
        End Property

        Public Property BackColor() As Color
            Get
                Dim s As CellStyle = EffectiveOwner(StyleElementFlags.BackColor)
                If s.IsSet(StyleElementFlags.BackColor) Then Return s.m_BackColor
                Return SystemColors.Window
            End Get
            Set(ByVal value As Color)
                m_BackColor = value
                MarkSet(StyleElementFlags.BackColor)
                Changed()
            End Set
        End Property

        Public Property ForeColor() As Color
            Get
                Dim s As CellStyle = EffectiveOwner(StyleElementFlags.ForeColor)
                If s.IsSet(StyleElementFlags.ForeColor) Then Return s.m_ForeColor
                Return SystemColors.WindowText
            End Get
            Set(ByVal value As Color)
                m_ForeColor = value
                MarkSet(StyleElementFlags.ForeColor)
                Changed()
            End Set
        End Property

        Public Property TextAlign() As TextAlignEnum
            Get
                Dim s As CellStyle = EffectiveOwner(StyleElementFlags.TextAlign)
                If s.IsSet(StyleElementFlags.TextAlign) Then Return s.m_TextAlign
                Return TextAlignEnum.GeneralCenter
            End Get
            Set(ByVal value As TextAlignEnum)
                m_TextAlign = value
                MarkSet(StyleElementFlags.TextAlign)
                Changed()
            End Set
        End Property

        Public ReadOnly Property Border() As CellBorder
            Get
                Return m_Border
            End Get
        End Property

        Public Property ImageAlign() As ImageAlignEnum
            Get
                Dim s As CellStyle = Me
                Do While s IsNot Nothing
                    If s.m_ImageAlign.HasValue Then Return s.m_ImageAlign.Value
                    s = s.m_Parent
                Loop
                Return ImageAlignEnum.LeftCenter
            End Get
            Set(ByVal value As ImageAlignEnum)
                m_ImageAlign = value
                Changed()
            End Set
        End Property

        Public Property WordWrap() As Boolean
            Get
                Dim s As CellStyle = Me
                Do While s IsNot Nothing
                    If s.m_WordWrap.HasValue Then Return s.m_WordWrap.Value
                    s = s.m_Parent
                Loop
                Return False
            End Get
            Set(ByVal value As Boolean)
                m_WordWrap = value
                Changed()
            End Set
        End Property

        Public Property Format() As String
            Get
                Dim s As CellStyle = Me
                Do While s IsNot Nothing
                    If s.m_Format IsNot Nothing Then Return s.m_Format
                    s = s.m_Parent
                Loop
                Return ""
            End Get
            Set(ByVal value As String)
                m_Format = value
                Changed()
            End Set
        End Property

        ''' <summary>Items of the editor's drop-down list, separated by "|".</summary>
        Public Property ComboList() As String
            Get
                Dim s As CellStyle = Me
                Do While s IsNot Nothing
                    If s.m_ComboList IsNot Nothing Then Return s.m_ComboList
                    s = s.m_Parent
                Loop
                Return ""
            End Get
            Set(ByVal value As String)
                m_ComboList = value
            End Set
        End Property

        Public Property EditMask() As String
            Get
                Dim s As CellStyle = Me
                Do While s IsNot Nothing
                    If s.m_EditMask IsNot Nothing Then Return s.m_EditMask
                    s = s.m_Parent
                Loop
                Return ""
            End Get
            Set(ByVal value As String)
                m_EditMask = value
            End Set
        End Property

        Public Property DataType() As Type
            Get
                Dim s As CellStyle = Me
                Do While s IsNot Nothing
                    If s.m_DataType IsNot Nothing Then Return s.m_DataType
                    s = s.m_Parent
                Loop
                Return Nothing
            End Get
            Set(ByVal value As Type)
                m_DataType = value
            End Set
        End Property

        ''' <summary>Maps stored values (keys) to the text shown (values).</summary>
        Public Property DataMap() As IDictionary
            Get
                Dim s As CellStyle = Me
                Do While s IsNot Nothing
                    If s.m_DataMap IsNot Nothing Then Return s.m_DataMap
                    s = s.m_Parent
                Loop
                Return Nothing
            End Get
            Set(ByVal value As IDictionary)
                m_DataMap = value
                Changed()
            End Set
        End Property

        ''' <summary>Removes the given elements, so they are inherited again.</summary>
        Public Sub Clear(ByVal flags As StyleElementFlags)
            ' Only the five elements named in this stub's StyleElementFlags can be cleared here.
            ' ImageAlign, WordWrap, Format, ComboList, EditMask, DataType and DataMap go back to
            ' inheriting only through Clear(). The library's StyleElementFlags also has members
            ' for elements such as WordWrap and Format.
            m_Set = m_Set And Not flags
            If (flags And StyleElementFlags.Font) <> 0 Then m_Font = Nothing
            Changed()
        End Sub

        Public Sub Clear()
            Clear(StyleElementFlags.All)
            m_ImageAlign = Nothing
            m_WordWrap = Nothing
            m_Format = Nothing
            m_ComboList = Nothing
            m_EditMask = Nothing
            m_DataType = Nothing
            m_DataMap = Nothing
        End Sub

        ''' <summary>True when the style sets any element itself.</summary>
        Friend Function HasOwnElements() As Boolean
            Return m_Set <> StyleElementFlags.None OrElse m_ImageAlign.HasValue OrElse m_WordWrap.HasValue OrElse m_Format IsNot Nothing
        End Function

        ''' <summary>Takes every element's effective value from another style.</summary>
        Friend Sub CopyAllFrom(ByVal src As CellStyle)
            m_Font = src.Font
            m_BackColor = src.BackColor
            m_ForeColor = src.ForeColor
            m_TextAlign = src.TextAlign
            Dim sb As CellBorder = src.EffectiveOwner(StyleElementFlags.Border).m_Border
            m_Border.m_Style = sb.m_Style
            m_Border.m_Color = sb.m_Color
            m_Border.m_Width = sb.m_Width
            m_Border.m_Direction = sb.m_Direction
            m_Set = StyleElementFlags.All
            m_ImageAlign = src.ImageAlign
            m_WordWrap = src.WordWrap
            m_Format = src.Format
            m_DataMap = src.DataMap
        End Sub

        ''' <summary>Copies the elements set on another style (or, for the style merged for display, all of them).</summary>
        Friend Sub CopySetFrom(ByVal src As CellStyle)
            If src.IsSet(StyleElementFlags.Font) Then Font = src.m_Font
            If src.IsSet(StyleElementFlags.BackColor) Then BackColor = src.m_BackColor
            If src.IsSet(StyleElementFlags.ForeColor) Then ForeColor = src.m_ForeColor
            If src.IsSet(StyleElementFlags.TextAlign) Then TextAlign = src.m_TextAlign
            If src.IsSet(StyleElementFlags.Border) Then
                m_Border.m_Style = src.m_Border.m_Style
                m_Border.m_Color = src.m_Border.m_Color
                m_Border.m_Width = src.m_Border.m_Width
                m_Border.m_Direction = src.m_Border.m_Direction
                MarkSet(StyleElementFlags.Border)
            End If
            If src.m_ImageAlign.HasValue Then m_ImageAlign = src.m_ImageAlign
            If src.m_WordWrap.HasValue Then m_WordWrap = src.m_WordWrap
            If src.m_Format IsNot Nothing Then m_Format = src.m_Format
            If src.m_ComboList IsNot Nothing Then m_ComboList = src.m_ComboList
            If src.m_EditMask IsNot Nothing Then m_EditMask = src.m_EditMask
            If src.m_DataType IsNot Nothing Then m_DataType = src.m_DataType
            If src.m_DataMap IsNot Nothing Then m_DataMap = src.m_DataMap
        End Sub

        ''' <summary>The elements set on this style as "Key:Value;" pairs.</summary>
        Public Function BuildString() As String
            Dim sb As New System.Text.StringBuilder
            If IsSet(StyleElementFlags.Font) AndAlso m_Font IsNot Nothing Then sb.Append("Font:" & New FontConverter().ConvertToInvariantString(m_Font) & ";")
            If IsSet(StyleElementFlags.BackColor) Then sb.Append("BackColor:" & ColorToString(m_BackColor) & ";")
            If IsSet(StyleElementFlags.ForeColor) Then sb.Append("ForeColor:" & ColorToString(m_ForeColor) & ";")
            If IsSet(StyleElementFlags.TextAlign) Then sb.Append("TextAlign:" & m_TextAlign.ToString() & ";")
            If IsSet(StyleElementFlags.Border) Then sb.Append("Border:" & m_Border.ToString() & ";")
            If m_ImageAlign.HasValue Then sb.Append("ImageAlign:" & m_ImageAlign.Value.ToString() & ";")
            If m_WordWrap.HasValue Then sb.Append("WordWrap:" & m_WordWrap.Value.ToString() & ";")
            If m_Format IsNot Nothing AndAlso m_Format <> "" Then sb.Append("Format:""" & m_Format & """;")
            Return sb.ToString()
        End Function

        Public Function ParseString(ByVal s As String) As Boolean
            If s Is Nothing Then Return False
            For Each pair As KeyValuePair(Of String, String) In SplitPairs(s)
                Try
                    Select Case pair.Key.ToLowerInvariant()
                        Case "font" : Font = New FontConverter().ConvertFromInvariantString(pair.Value)
                        Case "backcolor" : BackColor = ColorFromString(pair.Value)
                        Case "forecolor" : ForeColor = ColorFromString(pair.Value)
                        Case "textalign" : TextAlign = [Enum].Parse(GetType(TextAlignEnum), pair.Value, True)
                        Case "imagealign" : ImageAlign = [Enum].Parse(GetType(ImageAlignEnum), pair.Value, True)
                        Case "wordwrap" : WordWrap = CBool(pair.Value)
                        Case "format" : Format = pair.Value
                        Case "border" : m_Border.Parse(pair.Value)
                    End Select
                Catch
                End Try
            Next
            Changed()
            Return True
        End Function

        Private Shared Function ColorToString(ByVal c As Color) As String
            If c.IsNamedColor Then Return c.Name
            Return c.R & "," & c.G & "," & c.B & If(c.A <> 255, "," & c.A, "")
        End Function

        Private Shared Function ColorFromString(ByVal s As String) As Color
            Dim p() As String = s.Split(","c)
            If p.Length >= 3 Then
                Dim c As Color = Color.FromArgb(CInt(p(0)), CInt(p(1)), CInt(p(2)))
                If p.Length >= 4 Then c = Color.FromArgb(CInt(p(3)), c)
                Return c
            End If
            Return Color.FromName(s.Trim())
        End Function

        ''' <summary>Splits "Key:Value;Key:""quoted;value"";" into pairs; quotes may hold ';' and doubled quotes.</summary>
        Friend Shared Function SplitPairs(ByVal s As String) As List(Of KeyValuePair(Of String, String))
            Dim result As New List(Of KeyValuePair(Of String, String))
            Dim i As Integer = 0
            Do While i < s.Length
                Dim colon As Integer = s.IndexOf(":"c, i)
                If colon < 0 Then Exit Do
                Dim key As String = s.Substring(i, colon - i).Trim()
                Dim j As Integer = colon + 1
                Dim value As New System.Text.StringBuilder
                If j < s.Length AndAlso s(j) = """"c Then
                    j += 1
                    Do While j < s.Length
                        If s(j) = """"c Then
                            If j + 1 < s.Length AndAlso s(j + 1) = """"c Then
                                value.Append(""""c)
                                j += 2
                                Continue Do
                            End If
                            j += 1
                            Exit Do
                        End If
                        value.Append(s(j))
                        j += 1
                    Loop
                    Dim semi As Integer = s.IndexOf(";"c, j)
                    j = If(semi < 0, s.Length, semi + 1)
                Else
                    Dim semi As Integer = s.IndexOf(";"c, j)
                    If semi < 0 Then semi = s.Length
                    value.Append(s.Substring(j, semi - j))
                    j = semi + 1
                End If
                result.Add(New KeyValuePair(Of String, String)(key, value.ToString()))
                i = j
            Loop
            Return result
        End Function
    End Class

    ''' <summary>The grid's named styles: the built-in ones at fixed indexes, then the ones callers add.</summary>
    Public Class CellStyleCollection
        Implements IEnumerable

        Private m_Grid As C1FlexGrid
        Private m_List As New List(Of CellStyle)

        ' Index of each built-in style. The callers address the subtotal styles by number
        ' (Subtotal0 .. Subtotal5 at 13 .. 18), the others by name.
        Private Shared ReadOnly BuiltIn() As String = {"Normal", "Alternate", "Fixed", "Highlight", "Focus", "Editor", _
            "Search", "Frozen", "EmptyArea", "NewRow", "FrozenAlternate", "FixedHighlight", "GrandTotal", _
            "Subtotal0", "Subtotal1", "Subtotal2", "Subtotal3", "Subtotal4", "Subtotal5"}

        Friend Sub New(ByVal grid As C1FlexGrid)
            m_Grid = grid
            Dim normal As New CellStyle("Normal", grid, Nothing)
            normal.BackColor = SystemColors.Window
            normal.ForeColor = SystemColors.WindowText
            normal.TextAlign = TextAlignEnum.GeneralCenter
            normal.Border.Style = BorderStyleEnum.Flat
            normal.Border.Color = SystemColors.ControlDark
            m_List.Add(normal)
            For i As Integer = 1 To BuiltIn.Length - 1
                m_List.Add(New CellStyle(BuiltIn(i), grid, normal))
            Next
            Fixed.BackColor = SystemColors.Control
            Fixed.ForeColor = SystemColors.ControlText
            Fixed.TextAlign = TextAlignEnum.LeftCenter
            Highlight.BackColor = SystemColors.Highlight
            Highlight.ForeColor = SystemColors.HighlightText
            Frozen.BackColor = Color.Beige
            EmptyArea.BackColor = SystemColors.AppWorkspace
            For i As Integer = 0 To 5
                Item(CellStyleEnum.Subtotal0 + i).BackColor = SystemColors.ControlDarkDark
                Item(CellStyleEnum.Subtotal0 + i).ForeColor = Color.White
            Next
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return m_List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As CellStyle
            Get
                Return m_List(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal name As String) As CellStyle
            Get
                For Each s As CellStyle In m_List
                    If String.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase) Then Return s
                Next
                Return Nothing
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal style As CellStyleEnum) As CellStyle
            Get
                Return m_List(CInt(style))
            End Get
        End Property

        ''' <summary>Adds a style (or returns the one of that name), based on Normal.</summary>
        Public Function Add(ByVal name As String) As CellStyle
            Dim s As CellStyle = Item(name)
            If s Is Nothing Then
                s = New CellStyle(name, m_Grid, Normal)
                m_List.Add(s)
            End If
            Return s
        End Function

        ''' <summary>Adds a style (or returns the one of that name) that starts as a copy of basedOn.</summary>
        Public Function Add(ByVal name As String, ByVal basedOn As CellStyle) As CellStyle
            Dim s As CellStyle = Add(name)
            If basedOn IsNot Nothing Then s.CopySetFrom(basedOn)
            Return s
        End Function

        Public Function Contains(ByVal name As String) As Boolean
            Return Item(name) IsNot Nothing
        End Function

        Public Sub Remove(ByVal name As String)
            m_List.Remove(Item(name))
        End Sub

        Friend Function CreateHidden(ByVal parent As CellStyle) As CellStyle
            Return New CellStyle("", m_Grid, parent)
        End Function

        Public ReadOnly Property Normal() As CellStyle
            Get
                Return m_List(CellStyleEnum.Normal)
            End Get
        End Property

        Public ReadOnly Property Alternate() As CellStyle
            Get
                Return m_List(CellStyleEnum.Alternate)
            End Get
        End Property

        Public ReadOnly Property Fixed() As CellStyle
            Get
                Return m_List(CellStyleEnum.Fixed)
            End Get
        End Property

        Public ReadOnly Property Highlight() As CellStyle
            Get
                Return m_List(CellStyleEnum.Highlight)
            End Get
        End Property

        Public ReadOnly Property Focus() As CellStyle
            Get
                Return m_List(CellStyleEnum.Focus)
            End Get
        End Property

        Public ReadOnly Property Frozen() As CellStyle
            Get
                Return m_List(CellStyleEnum.Frozen)
            End Get
        End Property

        Public ReadOnly Property EmptyArea() As CellStyle
            Get
                Return m_List(CellStyleEnum.EmptyArea)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_List.GetEnumerator()
        End Function
    End Class

End Namespace
