' A user control that builds a panel of quick-filter editors from the visible t_r_sql_para_field
' rows of one query, optionally merged with a second query, and moves values between those editors
' and a ParameterCollection. InitFastFilter runs once from Load and again on a language change. It
' lays out a caption, an operator and a value editor for each row and records them in FastFilters,
' whose Index points into m_Parameters. SetValues pushes parameter values into the editors;
' GetValues reads them back, checks required inputs, rebuilds the where, having and description
' strings and publishes the collection. While SysChanged is True, edits made by code do not raise
' the AR event and do not clear parameters when the operator changes.
Imports Easy.Win.EasyBase
Imports Easy.Win.MiriBex
Imports Easy.Win
Public Class ParasFilter
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' One visible filter row. Because this is a Structure, reading FastFilters(k) into a local
    ''' variable gives a copy, and any change to that copy must be stored back into the array to
    ''' last.
    ''' </summary>
    Public Structure FastFilter
        ''' <summary>
        ''' Zero-based position of this filter in m_Parameters, taken as FIndex2 - 1 from the query
        ''' in InitFastFilter.
        ''' </summary>
        Dim Index As Integer
        Dim ParaName As String
        Dim Caption As String
        Dim DataType As Short
        ''' <summary>
        ''' Either a Label, when the row's operator is fixed, or an Input.ComboBox whose
        ''' SelectedValue is the Chinese operator name that other methods compare against.
        ''' </summary>
        Dim OperatorEditor As Object
        ''' <summary>
        ''' Late-bound editor: EasyDatePicker, EasyCheckBox, EasyComboBox, Input.ComboBox,
        ''' EasyRadioButton, NumericUpDown, EasyTextBox or MultiSelector, depending on data type,
        ''' source string, Editor style and operator.
        ''' </summary>
        Dim ValueEditor As Object
        Dim MustInput As Boolean
        ''' <summary>
        ''' SourceString (the source SQL without its order clause), OrderBy and FixedFilter are
        ''' filled by BuildValueEditor. The two Dynamic filters are filled each time ComboBox_Enter
        ''' runs.
        ''' </summary>
        Dim SourceString As String
        Dim OrderBy As String
        Dim FilterField As String
        Dim SrcField As String
        Dim FixedFilter As String
        Dim DynamicFixedFilter As String
        Dim DynamicTempFilter As String
        ''' <summary>
        ''' Set in InitFastFilter when the row's style has a non-empty AR key. It lets
        ''' EditorValueChanged raise FilterValueChangedForActiveRetrieve and lets Enter commit the
        ''' editor.
        ''' </summary>
        Dim ActiveRetrieveForValueChanged As Boolean
    End Structure
    ''' <summary>
    ''' Assigned in Load and cleared on Disposed, so the language and skin handlers below only fire
    ''' while the control is loaded.
    ''' </summary>
    Private WithEvents UserEvent As Easy.Win.EasyUser.EventHandler
    '带 AR 样式的过滤值被用户改变时引发，宿主据此立即重新取数
    Public Event FilterValueChangedForActiveRetrieve(ByVal sender As Object, ByVal e As System.EventArgs)
    Private m_QueryID As String
    Private m_QueryType As QueryTypeEnum
    Private m_QueryID2 As String
    Private m_QueryType2 As QueryTypeEnum
    ' The first query's row count that InitFastFilter shifts the second query's filters by; 0 without a second query.
    Private m_SQLParaFieldCount As Integer
    Private m_Parameters As ParameterCollection
    Private m_FilterParaDescFormat As String
    ''' <summary>
    ''' The custom where, having and order strings. SetValues overwrites them from the like-named
    ''' values it reads, and GetValues publishes the two order-by values.
    ''' </summary>
    Private m_WhereStringCustom As String
    Private m_WhereDepictionCustom As String
    Private m_HavingStringCustom As String
    Private m_OrderByString As String
    Private m_OrderByDepiction As String
    ''' <summary>
    ''' One entry per visible filter row, in FIndex2 order. Each editor's Tag holds its position
    ''' here, which the event handlers use to find their entry.
    ''' </summary>
    Friend FastFilters() As FastFilter
    ''' <summary>
    ''' Set at the start of InitFastFilter so that Load does not build the controls a second time.
    ''' </summary>
    Private Inited As Boolean
    ''' <summary>
    ''' True while code, not the user, is setting editor values. EditorValueChanged checks it before
    ''' raising the AR event, and cmbOperator_SelectedIndexChanged checks it before clearing the
    ''' parameter.
    ''' </summary>
    Private SysChanged As Boolean
    Public Property QueryID() As String
        Get
            Return m_QueryID
        End Get
        Set(ByVal value As String)
            m_QueryID = value
        End Set
    End Property
    Public Property QueryType() As QueryTypeEnum
        Get
            Return m_QueryType
        End Get
        Set(ByVal value As QueryTypeEnum)
            m_QueryType = value
        End Set
    End Property
    Public Property QueryID2() As String
        Get
            Return m_QueryID2
        End Get
        Set(ByVal value As String)
            m_QueryID2 = value
        End Set
    End Property
    Public Property QueryType2() As QueryTypeEnum
        Get
            Return m_QueryType2
        End Get
        Set(ByVal value As QueryTypeEnum)
            m_QueryType2 = value
        End Set
    End Property
    Public Property Parameters() As ParameterCollection
        Get
            Return m_Parameters
        End Get
        Set(ByVal value As ParameterCollection)
            m_Parameters = value
        End Set
    End Property
    Public Property FilterParaDescFormat() As String
        Get
            Return m_FilterParaDescFormat
        End Get
        Set(ByVal value As String)
            m_FilterParaDescFormat = value
        End Set
    End Property
    ''' <summary>
    ''' These setters only store the string. The stored value lasts until SetValues copies the
    ''' like-named values over it.
    ''' </summary>
    Public Sub SetWhereStringCustom(ByVal Value As String)
        m_WhereStringCustom = Value
    End Sub
    Public Sub SetWhereDepictionCustom(ByVal Value As String)
        m_WhereDepictionCustom = Value
    End Sub
    Public Sub SetHavingStringCustom(ByVal Value As String)
        m_HavingStringCustom = Value
    End Sub
    Public Sub SetOrderByString(ByVal Value As String)
        m_OrderByString = Value
    End Sub
    Public Sub SetOrderByDepiction(ByVal Value As String)
        m_OrderByDepiction = Value
    End Sub
    ''' <summary>
    ''' Index is a position in FastFilters, not in m_Parameters; an index past the end is ignored.
    ''' Each editor type takes a different argument: a ComboBox gets Value as SelectedValue, an
    ''' EasyTextBox gets InputValue, a MultiSelector gets Value, Descript and InputValue as Text,
    ''' and any other editor gets Value.
    ''' </summary>
    Public Sub SetValue(ByVal Index As Integer, ByVal Operater As String, ByVal Value As Object, ByVal InputValue As Object, ByVal Descript As String)
        If Index > FastFilters.Length - 1 Then Exit Sub
        If TypeOf FastFilters(Index).OperatorEditor Is Easy.Win.Input.ComboBox Then
            FastFilters(Index).OperatorEditor.SelectedValue = Operater
        End If
        Select Case True
            Case TypeOf FastFilters(Index).ValueEditor Is Easy.Win.Input.ComboBox
                FastFilters(Index).ValueEditor.SelectedValue = Value
            Case TypeOf FastFilters(Index).ValueEditor Is Easy.Win.Input.EasyTextBox
                FastFilters(Index).ValueEditor.Value = InputValue
            ' A NumericUpDown throws when the value is outside Minimum to Maximum or cannot be
            ' converted. That error is swallowed, so the editor keeps its old value.
            Case TypeOf FastFilters(Index).ValueEditor Is NumericUpDown
                Try
                    FastFilters(Index).ValueEditor.Value = Value
                Catch ex As Exception
                End Try
            Case TypeOf FastFilters(Index).ValueEditor Is MultiSelector
                FastFilters(Index).ValueEditor.Value = Value
                FastFilters(Index).ValueEditor.Descript = Descript
                FastFilters(Index).ValueEditor.Text = InputValue
            Case Else
                FastFilters(Index).ValueEditor.Value = Value
        End Select
    End Sub
    ''' <summary>
    ''' Loads every editor from m_Parameters(Index). SysChanged stays True for the whole loop, so
    ''' these changes neither raise the AR event nor clear parameters.
    ''' </summary>
    Public Sub SetValues()
        Dim i As Integer
        m_WhereStringCustom = WhereStringCustom
        m_WhereDepictionCustom = WhereDepictionCustom
        m_HavingStringCustom = HavingStringCustom
        m_OrderByString = OrderByString
        m_OrderByDepiction = OrderByDepiction
        SysChanged = True
        For i = 0 To FastFilters.Length - 1
            ' The operator is set before the value. Changing a combo to or from the In/NotIn
            ' operators swaps the value editor through cmbOperator_SelectedIndexChanged, so the
            ' value step below writes into the new editor.
            If TypeOf FastFilters(i).OperatorEditor Is Easy.Win.Input.ComboBox Then
                FastFilters(i).OperatorEditor.SelectedValue = m_Parameters(FastFilters(i).Index).Operator
            End If
            Select Case True
                Case TypeOf FastFilters(i).ValueEditor Is Easy.Win.Input.ComboBox
                    FastFilters(i).ValueEditor.SelectedValue = m_Parameters(FastFilters(i).Index).Value
                Case TypeOf FastFilters(i).ValueEditor Is Easy.Win.Input.EasyTextBox
                    FastFilters(i).ValueEditor.Value = m_Parameters(FastFilters(i).Index).InputValue
                Case TypeOf FastFilters(i).ValueEditor Is NumericUpDown
                    Try
                        FastFilters(i).ValueEditor.Value = m_Parameters(FastFilters(i).Index).Value
                    Catch ex As Exception
                    End Try
                Case TypeOf FastFilters(i).ValueEditor Is MultiSelector
                    FastFilters(i).ValueEditor.Value = m_Parameters(FastFilters(i).Index).Value
                    FastFilters(i).ValueEditor.Descript = m_Parameters(FastFilters(i).Index).Descript
                    FastFilters(i).ValueEditor.Text = m_Parameters(FastFilters(i).Index).InputValue
                Case Else
                    FastFilters(i).ValueEditor.Value = m_Parameters(FastFilters(i).Index).Value
            End Select
        Next
        SysChanged = False
    End Sub
    ''' <summary>
    ''' For each filter this reads three values: SrcValue, stored as InputValue (the raw or
    ''' source-field form); v, stored as Value; and D, stored as Descript (the display text). It
    ''' returns False at the first empty required filter. Otherwise it rebuilds the SQL strings from
    ''' all parameters and returns True.
    ''' </summary>
    Public Function GetValues() As Boolean
        Dim i As Integer
        Dim SrcValue, v, D
        Dim SrcString As String
        For i = 0 To FastFilters.Length - 1
            Select Case True
                ' If the typed text differs from the committed value, FinishEditing commits it
                ' first. SysChanged is raised around the commit so that it does not trigger the AR
                ' event.
                Case TypeOf FastFilters(i).ValueEditor Is Easy.Win.Input.EasyTextBox
                    If FastFilters(i).ValueEditor.Value <> FastFilters(i).ValueEditor.Text Then
                        SysChanged = True
                        FastFilters(i).ValueEditor.FinishEditing()
                        SysChanged = False
                    End If
                    SrcValue = FastFilters(i).ValueEditor.Value
                    v = SrcValue
                    D = SrcValue
                ' For dates, InputValue and Descript take the editor text and Value takes the
                ' typed date value.
                Case TypeOf FastFilters(i).ValueEditor Is Easy.Win.Input.EasyDatePicker
                    If FastFilters(i).ValueEditor.Value <> FastFilters(i).ValueEditor.Text Then
                        SysChanged = True
                        FastFilters(i).ValueEditor.FinishEditing()
                        SysChanged = False
                    End If
                    SrcValue = FastFilters(i).ValueEditor.Text
                    v = FastFilters(i).ValueEditor.Value
                    D = SrcValue
                ' With validation on, the typed text is committed and SrcValue becomes the
                ' TextField column of the matched row. Without validation it is just Value.
                ' Refresh runs before Text is read so that the description matches the committed
                ' value.
                Case TypeOf FastFilters(i).ValueEditor Is Easy.Win.Input.EasyComboBox
                    If FastFilters(i).ValueEditor.Validation Then
                        FastFilters(i).ValueEditor.FinishEditing()
                        SrcValue = FastFilters(i).ValueEditor.Field(FastFilters(i).ValueEditor.TextField)
                    Else
                        SrcValue = FastFilters(i).ValueEditor.Value
                    End If
                    v = FastFilters(i).ValueEditor.Value
                    FastFilters(i).ValueEditor.Refresh()
                    D = FastFilters(i).ValueEditor.Text

                Case TypeOf FastFilters(i).ValueEditor Is Easy.Win.Input.EasyCheckBox
                    SrcValue = FastFilters(i).ValueEditor.Value
                    v = SrcValue
                    ' The description is the localized Yes only when the value is 1; any other
                    ' value, such as 0, gives the localized No.
                    If v = 1 Then
                        D = EasyUser.GetLanguageText("Report.CustomFilter.Yes", "是")
                    Else
                        D = EasyUser.GetLanguageText("Report.CustomFilter.No", "否")
                    End If
                Case TypeOf FastFilters(i).ValueEditor Is Input.ComboBox
                    ' For numeric and boolean types, Val turns the selected value into a number,
                    ' so "12" gives 12 and an empty selection gives 0. Other types keep the value
                    ' as it is.
                    Select Case FastFilters(i).DataType
                        Case EasyFC.FieldType.Numeric, EasyFC.FieldType.Boolean
                            v = Val(FastFilters(i).ValueEditor.SelectedValue)
                        Case EasyFC.FieldType.Date
                            v = FastFilters(i).ValueEditor.SelectedValue
                        Case Else
                            v = FastFilters(i).ValueEditor.SelectedValue
                    End Select
                    ' SrcValue is the selected value itself when FilterField and SrcField name the
                    ' same column (compared case-insensitively). It is the selected text when
                    ' there is no source SQL. Otherwise it is looked up: FilterField is selected
                    ' from the source where SrcField equals the value, encoded and wrapped in the
                    ' type's mark.
                    If LCase(FastFilters(i).FilterField) = LCase(FastFilters(i).SrcField) Then
                        SrcValue = FastFilters(i).ValueEditor.SelectedValue
                    ElseIf FastFilters(i).SourceString = "" Then
                        SrcValue = FastFilters(i).ValueEditor.SelectedText
                    Else
                        Dim Mark As String = EasyFC.GetMark(FastFilters(i).DataType)
                        SrcString = "Select " & FastFilters(i).FilterField & " from (" & FastFilters(i).SourceString & ") a Where " & FastFilters(i).SrcField & "=" & Mark & EasyFC.SQLEncode(CStr(v)) & Mark
                        SrcValue = CnnAccount.GetSingleValue(SrcString)
                    End If
                    D = FastFilters(i).ValueEditor.SelectedText

                Case TypeOf FastFilters(i).ValueEditor Is Input.EasyRadioButton
                    ' Radio groups follow the same three ways of getting SrcValue as the ComboBox
                    ' case, using the button group's Value and Text.
                    If LCase(FastFilters(i).FilterField) = LCase(FastFilters(i).SrcField) Then
                        SrcValue = FastFilters(i).ValueEditor.Value
                    ElseIf FastFilters(i).SourceString = "" Then
                        SrcValue = FastFilters(i).ValueEditor.Text
                    Else
                        Dim Mark As String = EasyFC.GetMark(FastFilters(i).DataType)
                        SrcString = "Select " & FastFilters(i).FilterField & " from (" & FastFilters(i).SourceString & ") a Where " & FastFilters(i).SrcField & "=" & Mark & EasyFC.SQLEncode(CStr(FastFilters(i).ValueEditor.Value)) & Mark
                        SrcValue = CnnAccount.GetSingleValue(SrcString)
                    End If
                    v = FastFilters(i).ValueEditor.Value
                    D = FastFilters(i).ValueEditor.Text
                Case TypeOf FastFilters(i).ValueEditor Is NumericUpDown
                    SrcValue = FastFilters(i).ValueEditor.Value
                    v = SrcValue
                    D = SrcValue
                ' For a MultiSelector, Text goes to InputValue, Value to Value and Descript to
                ' Descript.
                Case TypeOf FastFilters(i).ValueEditor Is MultiSelector
                    SrcValue = FastFilters(i).ValueEditor.Text
                    v = FastFilters(i).ValueEditor.Value
                    D = FastFilters(i).ValueEditor.Descript
            End Select
            ' Only string, numeric and date filters are checked, and a value that is only spaces
            ' counts as empty. Filters before the failing one have already been written to
            ' m_Parameters when False is returned.
            If FastFilters(i).MustInput Then
                Select Case FastFilters(i).DataType
                    Case EasyFC.FieldType.String, EasyFC.FieldType.String, EasyFC.FieldType.Numeric, EasyFC.FieldType.Date
                        If Trim(CStr(SrcValue)) = "" Then
                            MsgBox(FastFilters(i).Caption & EasyUser.GetLanguageText("Report.CustomFilter.StringFolder.Prompt13", "不可空！"), MsgBoxStyle.Information, EasyUser.GetLanguageText("MsgBoxTitle", "提示"))
                            FastFilters(i).ValueEditor.Focus()
                            Return False
                        End If
                End Select


            End If
            With m_Parameters(FastFilters(i).Index)
                ' A fixed operator shown as a Label is never written back, so the parameter keeps
                ' its stored operator.
                If TypeOf FastFilters(i).OperatorEditor Is Easy.Win.Input.ComboBox Then
                    .Operator = FastFilters(i).OperatorEditor.SelectedValue
                End If
                .InputValue = SrcValue
                .Value = v
                .Descript = D
            End With
        Next
        ' BuildParametersSQLWhere works over the whole collection. Its outputs are then read from
        ' WhereStringParameter, HavingStringParameter and WhereDepictionParameter.
        BuildParametersSQLWhere(m_QueryID, m_QueryType, m_Parameters, m_FilterParaDescFormat)
        WhereString = WhereStringParameter

        HavingString = HavingStringParameter

        WhereDepiction = WhereDepictionParameter
        ' When the collection holds a @CustomFilter parameter, it receives the combined where
        ' string as its Value and the description as its Descript.
        If m_Parameters.IndexOf("@CustomFilter") <> -1 Then
            m_Parameters("@CustomFilter").Descript = WhereDepiction
            m_Parameters("@CustomFilter").Value = WhereString
        End If
        ' The updated collection is published to ModMain.Parameters, along with the order-by
        ' strings held by this control.
        ModMain.Parameters = m_Parameters

        OrderByString = m_OrderByString

        OrderByDepiction = m_OrderByDepiction
        Return True
    End Function
    ''' <summary>
    ''' FStyle is a tab-separated list of "Key:Value" items. The key must match exactly, including
    ''' case, and the value is everything after the first colon. For example,
    ''' "Row:2&lt;tab&gt;IL:120" with key "IL" gives "120". A missing key returns Nothing, which
    ''' compares equal to "" and gives 0 under Val.
    ''' </summary>
    Private Function GetKeyValue(ByVal FastStyle As String, ByVal Key As String) As String
        Dim StyleItem() As String
        Dim StyleItemNo As Integer
        StyleItem = Split(FastStyle, vbTab)
        For i As Integer = 0 To StyleItem.Length - 1
            StyleItemNo = InStr(StyleItem(i), ":")
            If StyleItemNo > 0 Then
                If Strings.Left(StyleItem(i), StyleItemNo - 1) = Key Then Return Mid(StyleItem(i), StyleItemNo + 1)
            End If
        Next
    End Function
    ''' <summary>
    ''' Builds every filter row's controls. It must run after QueryID and QueryType (and optionally
    ''' the second query) are set, because everything here is read from the tables for those
    ''' queries.
    ''' </summary>
    Public Sub InitFastFilter()
        Inited = True

        Dim Top As Integer
        Dim ParaTopPos() As Integer

        Dim ParaLeftPos As Integer
        Dim i As Integer
        Dim j As Integer

        ' The description format is read from t_r_sql_para only when the caller has not supplied
        ' one.
        If m_FilterParaDescFormat = "" Then m_FilterParaDescFormat = CnnMain.GetSingleValue("Select FParaDescFormat from t_r_sql_para Where FQueryID='" & Replace(m_QueryID, "'", "''") & "' And FQueryType=" & CStr(m_QueryType))

        Dim dtFilters As DataTable, dr As DataRow
        Dim s As String
        Dim RowIndex As Integer
        Dim Fields As Integer
        Dim NewRowIndex As Integer
        Dim SQLParaFieldCount As Integer
        Dim Sql As String
        ' Rows of the second query get FIndex2 = FIndex plus the count of all first-query rows,
        ' hidden ones included. For example, with 6 first-query rows, second-query FIndex 1
        ' becomes FIndex2 7 and Index 6. Ordering by FIndex2 keeps the first query's rows first.
        Sql = "Select FIndex2=FIndex,* from t_r_sql_para_field Where FQueryID='" & Replace(m_QueryID, "'", "''") & "' And FQueryType=" & CStr(m_QueryType) & " And FVisible=1"
        If m_QueryID2 <> "" Then
            SQLParaFieldCount = CnnMain.GetSingleValue("Select count(*) from t_r_sql_para_field Where FQueryID='" & Replace(m_QueryID, "'", "''") & "' And FQueryType=" & CStr(m_QueryType))
            Sql = Sql & " Union All Select FIndex2=FIndex+" & CStr(SQLParaFieldCount) & ",* from t_r_sql_para_field Where FQueryID='" & Replace(m_QueryID2, "'", "''") & "' And FQueryType=" & CStr(m_QueryType2) & " And FVisible=1"
        End If
        m_SQLParaFieldCount = SQLParaFieldCount
        Sql = Sql & " Order By FIndex2"
        dtFilters = CnnMain.GetDataTable(Sql)

        Dim ColNO As Integer
        ' With no visible filter rows, the control hides itself and creates no editors.
        If dtFilters.Rows.Count > 0 Then
            Dim ValueEditor As Object
            SysChanged = True
            ' When no collection was assigned, a new one is created and filled by SetInitParameter
            ' for both queries.
            If m_Parameters Is Nothing Then
                m_Parameters = New ParameterCollection
                SetInitParameter(m_QueryID, m_QueryType, m_Parameters, Nothing, Nothing, Nothing, m_QueryID2, m_QueryType2)
            End If
            ReDim FastFilters(dtFilters.Rows.Count - 1)
            For Top = 0 To dtFilters.Rows.Count - 1
                dr = dtFilters.Rows(Top)
                ' A null FStyle becomes "". A style containing "Use:0" is dropped entirely, so the
                ' row is laid out with defaults.
                dr("FStyle") = EasyFC.IsNull(dr("FStyle"), "", "", False)
                If GetKeyValue(dr("FStyle"), "Use") = "0" Then
                    dr("FStyle") = ""
                End If
                ' Row is the 1-based line number (0 or missing means 1). The top is ((Row-1)*(21+5
                ' when Row>1)+4)*rt: row 1 gives 4*rt, row 2 gives 30*rt and row 3 gives 56*rt.
                Fields = Val(GetKeyValue(dr("FStyle"), "Row"))
                If Fields = 0 Then Fields = 1
                NewRowIndex = ((Fields - 1) * (21 + IIf(Fields > 1, 5, 0)) + 4) * rt
                If ColNO < NewRowIndex Then ColNO = NewRowIndex
                ' ParaTopPos keeps, for each line, the x where that line's last filter ended.
                ' Moving to a different line resumes at its saved x, or at 4*rt for a new line.
                ' Staying on the same line as the previous filter adds a 5*rt gap.
                If Fields <> RowIndex Then
                    RowIndex = Fields
                    ' The array only grows, up to the highest line seen so far. Lines not yet used
                    ' keep 0 and so start at 4*rt.
                    If ParaTopPos Is Nothing OrElse ParaTopPos.Length < Fields Then ReDim Preserve ParaTopPos(Fields - 1)
                    ParaLeftPos = ParaTopPos(Fields - 1)
                    If ParaLeftPos = 0 Then
                        ParaLeftPos = 4 * rt
                    End If
                Else
                    ParaLeftPos += 5 * rt
                End If
                ' IL, OL and VL can only push their part to the right, to at least (key+4)*rt. For
                ' example, IL=100 when the next x is 60*rt moves the caption to 104*rt, while
                ' IL=10 leaves it at 60*rt.
                s = GetKeyValue(dr("FStyle"), "IL")
                If (Val(s) + 4) * rt > ParaLeftPos Then
                    ParaLeftPos = (Val(s) + 4) * rt
                End If
                ' i is used below as the position in m_Parameters for this row's initial operator
                ' and value.
                i = dr("FIndex2") - 1
                FastFilters(Top).Index = i
                FastFilters(Top).Caption = dr("FCaption")
                FastFilters(Top).ParaName = dr("FParaName")
                FastFilters(Top).DataType = dr("FDataType")
                FastFilters(Top).MustInput = dr("FMustInput")
                FastFilters(Top).FilterField = dr("FFilterField")
                FastFilters(Top).SrcField = dr("FSrcField")
                s = GetKeyValue(dr("FStyle"), "AR")
                If s <> "" Then
                    FastFilters(Top).ActiveRetrieveForValueChanged = True
                End If
                ' Labels sit 5*rt below the editor top so their text lines up with the editors. IR
                ' replaces the caption text. IW is a width used unscaled; without it the label
                ' sizes itself.
                Dim IL As New Windows.Forms.Label
                IL.Top = NewRowIndex + 5 * rt
                IL.Left = ParaLeftPos
                s = GetKeyValue(dr("FStyle"), "IR")
                If s = "" Then
                    IL.Text = dr("FCaption")
                Else
                    IL.Text = s
                End If
                s = GetKeyValue(dr("FStyle"), "IW")
                If Val(s) > 0 Then
                    IL.Width = Val(s)
                Else
                    IL.AutoSize = True
                End If
                Me.Controls.Add(IL)
                ParaLeftPos += IL.Width

                s = GetKeyValue(dr("FStyle"), "OL")
                If (Val(s) + 4) * rt > ParaLeftPos Then
                    ParaLeftPos = (Val(s) + 4) * rt
                End If
                ' A fixed operator is shown as label text and cannot be changed, so GetValues
                ' leaves the parameter's operator alone.
                If dr("FOperatorFixed") Then
                    Dim OL As New Windows.Forms.Label
                    OL.Top = NewRowIndex + 5 * rt
                    OL.Left = ParaLeftPos
                    OL.Text = GetLanguageOperator(dr("FOperator"))
                    ' For a boolean with a fixed operator, both labels are hidden and x moves back
                    ' over the caption plus 2*rt, because the check box shows the caption itself.
                    If dr("FDataType") = EasyFC.FieldType.Boolean Then
                        ParaLeftPos = ParaLeftPos - IL.Width + 2 * rt
                        IL.Width = 0
                        IL.Visible = False
                        OL.Width = 0
                        OL.Visible = False
                    Else
                        ' With an OR key, the operator label is hidden but keeps 7*rt of space,
                        ' and everything after the first character of the OR value is appended to
                        ' the caption.
                        s = GetKeyValue(dr("FStyle"), "OR")
                        If s <> "" Then
                            OL.Visible = False
                            OL.Width = 7 * rt
                            IL.Text = IL.Text & Mid(s, 2)
                        Else
                            s = GetKeyValue(dr("FStyle"), "OW")
                            If Val(s) > 0 Then
                                OL.Width = Val(s) * rt
                            Else
                                OL.AutoSize = True
                            End If
                        End If
                    End If
                    FastFilters(Top).OperatorEditor = OL
                    Me.Controls.Add(OL)
                    ParaLeftPos += OL.Width
                Else
                    ' Operator combo: its width is OW*rt or 70*rt. The items depend on data type
                    ' and on whether FColumnInfo is empty: strings get the comparisons plus
                    ' Like/NotLike, or In/NotIn when column info exists; numbers get the
                    ' comparisons, plus In/NotIn with column info; dates get six comparisons;
                    ' booleans get equal and not equal.
                    Dim cmbOperater As New Input.ComboBox
                    cmbOperater.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
                    cmbOperater.Top = NewRowIndex
                    cmbOperater.Left = ParaLeftPos
                    s = GetKeyValue(dr("FStyle"), "OW")
                    If Val(s) > 0 Then
                        cmbOperater.Width = Val(s) * rt
                    Else
                        cmbOperater.Width = 70 * rt
                    End If
                    AddHandler cmbOperater.SelectedIndexChanged, AddressOf cmbOperator_SelectedIndexChanged
                    Select Case dr("FDataType")
                        Case EasyFC.FieldType.String
                            If dr("FColumnInfo") = "" Then
                                cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.=", "等于"), "等于")
                                cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.>", "大于"), "大于")
                                cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.>=", "大于等于"), "大于等于")
                                cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.<", "小于"), "小于")
                                cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.<=", "小于等于"), "小于等于")
                                cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.<>", "不等于"), "不等于")
                                cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.Like", "相似"), "相似")
                                cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.NotLike", "不相似"), "不相似")
                            Else
                                cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.=", "等于"), "等于")
                                cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.>", "大于"), "大于")
                                cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.>=", "大于等于"), "大于等于")
                                cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.<", "小于"), "小于")
                                cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.<=", "小于等于"), "小于等于")
                                cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.<>", "不等于"), "不等于")
                                cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.In", "包括"), "包括")
                                cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.NotIn", "不包括"), "不包括")
                            End If
                        Case EasyFC.FieldType.Numeric
                            If dr("FColumnInfo") = "" Then
                                cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.=", "等于"), "等于")
                                cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.>", "大于"), "大于")
                                cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.>=", "大于等于"), "大于等于")
                                cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.<", "小于"), "小于")
                                cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.<=", "小于等于"), "小于等于")
                                cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.<>", "不等于"), "不等于")
                            Else
                                cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.=", "等于"), "等于")
                                cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.>", "大于"), "大于")
                                cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.>=", "大于等于"), "大于等于")
                                cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.<", "小于"), "小于")
                                cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.<=", "小于等于"), "小于等于")
                                cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.<>", "不等于"), "不等于")
                                cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.In", "包括"), "包括")
                                cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.NotIn", "不包括"), "不包括")
                            End If
                        Case EasyFC.FieldType.Date
                            cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.=", "等于"), "等于")
                            cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.>", "大于"), "大于")
                            cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.>=", "大于等于"), "大于等于")
                            cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.<", "小于"), "小于")
                            cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.<=", "小于等于"), "小于等于")
                            cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.<>", "不等于"), "不等于")
                        Case EasyFC.FieldType.Boolean
                            cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.=", "等于"), "等于")
                            cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.<>", "不等于"), "不等于")
                        Case EasyFC.FieldType.String
                            cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.Like", "相似"), "相似")
                            cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.NotLike", "不相似"), "不相似")
                        Case Else
                            cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.=", "等于"), "等于")
                            cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.>", "大于"), "大于")
                            cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.>=", "大于等于"), "大于等于")
                            cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.<", "小于"), "小于")
                            cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.<=", "小于等于"), "小于等于")
                            cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.<>", "不等于"), "不等于")
                            cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.Like", "相似"), "相似")
                            cmbOperater.AddItem(EasyUser.GetLanguageText("Report.CustomFilter.Operator.NotLike", "不相似"), "不相似")
                    End Select
                    ' Tag is set before SelectedValue is assigned, so that the
                    ' SelectedIndexChanged handler can already find this entry.
                    cmbOperater.Tag = Top
                    FastFilters(Top).OperatorEditor = cmbOperater
                    ' The initial operator comes from the parameter at Index. Assigning it can
                    ' fire cmbOperator_SelectedIndexChanged while SysChanged is still True.
                    cmbOperater.SelectedValue = m_Parameters(i).Operator
                    Me.Controls.Add(cmbOperater)
                    cmbOperater.BringToFront()
                    ParaLeftPos += cmbOperater.Width
                End If
                s = GetKeyValue(dr("FStyle"), "VL")
                If (Val(s) + 4) * rt > ParaLeftPos Then
                    ParaLeftPos = (Val(s) + 4) * rt
                End If
                ' Dates get an EasyDatePicker formatted by FEditMask and booleans get an
                ' EasyCheckBox, both loaded from InputValue. Other types are decided by
                ' FSourceString and the Editor style key.
                Select Case dr("FDataType")
                    Case EasyFC.FieldType.Date
                        ValueEditor = New Easy.Win.Input.EasyDatePicker
                        ValueEditor.Format = dr("FEditMask")
                        ValueEditor.Value(False) = m_Parameters(i).InputValue
                        AddHandler CType(ValueEditor, Easy.Win.Input.EasyDatePicker).ValueChanged, AddressOf Editor_ValueChanged
                        ' Enter commits the date only for AR filters, which lets the resulting
                        ' value change raise the AR event at once.
                        AddHandler CType(ValueEditor, Easy.Win.Input.EasyDatePicker).KeyDown, AddressOf EasyDatePicker1_KeyDown
                    Case EasyFC.FieldType.Boolean
                        ValueEditor = New Easy.Win.Input.EasyCheckBox
                        ' With a fixed operator the check box shows the caption, because the
                        ' caption label is hidden above.
                        If dr("FOperatorFixed") Then
                            ValueEditor.Text = dr("FCaption")
                        Else
                            ValueEditor.Text = ""
                        End If
                        ValueEditor.Value(False) = m_Parameters(i).InputValue
                        AddHandler CType(ValueEditor, Easy.Win.Input.EasyCheckBox).ValueChanged, AddressOf Editor_ValueChanged
                    Case Else
                        Dim EditorStyle As Short
                        EditorStyle = Val(GetKeyValue(dr("FStyle"), "Editor"))
                        Dim SourceString As String = dr("FSourceString")
                        If SourceString <> "" Then
                            ' "list:" sources are inline lists. Editor style 0 gives an
                            ' EasyComboBox, 1 a ComboBox, 2 a radio group and 3 a NumericUpDown.
                            If LCase(Strings.Left(SourceString, 5)) = "list:" Then
                                Select Case EditorStyle
                                    Case 0 '下拉多级 EasyCombobox
                                        ValueEditor = New Input.EasyComboBox
                                        ValueEditor.Connection = CnnAccount
                                        With ValueEditor
                                            .SourceString = SourceString
                                            .ValidationString = ""
                                            ' The number of ";"-separated parts in the first "|"
                                            ' item decides the columns. "list:A|B" has one part,
                                            ' so FName serves as both text and value and
                                            ' validation is off. "list:1;A|2;B" has two, so a
                                            ' hidden FID is the value and FName is shown.
                                            If EasyFC.GetSubStringN(EasyFC.GetSubString(Mid(SourceString, 6), "|", 1), ";") = 1 Then
                                                .TextField = "FName"
                                                .ValueField = "FName"
                                                .ColumnInfo = "Name:FName"
                                                .Validation = False
                                            Else
                                                .TextField = "FName"
                                                .ValueField = "FID"
                                                .ColumnInfo = "Name:FID;Visible:False" & vbTab & "Name:FName"
                                            End If
                                            .Fill()
                                            .TextBox.ShowModalButton = True
                                        End With
                                        If dr("FDataType") = EasyFC.FieldType.Numeric OrElse dr("FDataType") = EasyFC.FieldType.Boolean Then
                                            ValueEditor.DataType = Easy.Win.Input.EasyComboBox.FieldTypeEnum.Numeric
                                        Else
                                            ValueEditor.DataType = Input.EasyComboBox.FieldTypeEnum.String
                                        End If
                                        ValueEditor.Value(False) = m_Parameters(i).Value
                                        AddHandler CType(ValueEditor, Input.EasyComboBox).ValueChanged, AddressOf Editor_ValueChanged
                                    Case 1 '下拉单级(List) ComboBox
                                        ValueEditor = New Input.ComboBox
                                        ValueEditor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
                                        ValueEditor.SourceString = SourceString
                                        ValueEditor.SelectedValue = m_Parameters(i).Value
                                        ' If the stored value matches no item, the first item is
                                        ' selected, so the combo is never left empty when it has
                                        ' items.
                                        If ValueEditor.SelectedIndex = -1 AndAlso ValueEditor.Items.Count > 0 Then ValueEditor.SelectedIndex = 0
                                        AddHandler CType(ValueEditor, Input.ComboBox).SelectedValueChanged, AddressOf Editor_SelectedValueChanged
                                    Case 2 '单选按钮组
                                        ' After "list:" is removed, each "|" item becomes one
                                        ' button. For example, "1;Yes|0;No" gives buttons Yes
                                        ' (value 1) and No (value 0). Whether items carry separate
                                        ' values is judged from the first item only.
                                        SourceString = Mid(SourceString, 6)
                                        ValueEditor = New Input.EasyRadioButton
                                        ValueEditor.RadioButtons.Clear()
                                        Dim Fields2() As String = Split(SourceString, "|")
                                        Dim FieldsCnt As Boolean = EasyFC.GetSubStringN(EasyFC.GetSubString(SourceString, "|", 1), ";") > 1
                                        For j = 0 To Fields2.Length - 1
                                            Dim radio3 As New Input.EasyRadioButton.EasyRadioButton
                                            If FieldsCnt Then
                                                radio3.Value = EasyFC.GetSubString(Fields2(j), ";", 1)
                                                radio3.Text = EasyFC.GetSubString(Fields2(j), ";", 2)
                                            Else
                                                radio3.Text = EasyFC.GetSubString(Fields2(j), ";", 1)
                                                radio3.Value = radio3.Text
                                            End If
                                            ValueEditor.RadioButtons.Add(radio3)
                                        Next
                                        If dr("FDataType") = EasyFC.FieldType.Numeric OrElse dr("FDataType") = EasyFC.FieldType.Boolean Then
                                            ValueEditor.DataType = Input.EasyComboBox.FieldTypeEnum.Numeric
                                        Else
                                            ValueEditor.DataType = Input.EasyComboBox.FieldTypeEnum.String
                                        End If
                                        ValueEditor.Value(False) = m_Parameters(i).Value
                                        AddHandler CType(ValueEditor, Input.EasyRadioButton).ValueChanged, AddressOf Editor_ValueChanged
                                    Case 3 'NumericUpDown
                                        ValueEditor = New System.Windows.Forms.NumericUpDown
                                        ' NumMaxV, NumMinV and NumDP come from the style, and a
                                        ' missing key gives 0. The stored value is ignored if it
                                        ' does not fit the range.
                                        ValueEditor.Maximum = Val(GetKeyValue(dr("FStyle"), "NumMaxV"))
                                        ValueEditor.Minimum = Val(GetKeyValue(dr("FStyle"), "NumMinV"))
                                        ValueEditor.DecimalPlaces = Val(GetKeyValue(dr("FStyle"), "NumDP"))
                                        Try
                                            ValueEditor.Value = m_Parameters(i).Value
                                        Catch ex As Exception
                                        End Try
                                        AddHandler CType(ValueEditor, System.Windows.Forms.NumericUpDown).ValueChanged, AddressOf NumericUpDown_ValueChanged
                                End Select
                            Else
                                ' Other non-empty sources (SQL, "query:", "bill:", "basic:") are
                                ' built by BuildValueEditor using the parameter's current
                                ' operator.
                                ValueEditor = BuildValueEditor(FastFilters(Top), dr, m_Parameters(i).Operator)
                            End If
                        Else
                            ' Without a source string, Editor style 0 gives a free-text box and
                            ' style 3 gives a NumericUpDown.
                            Select Case EditorStyle
                                Case 0
                                    ValueEditor = New Input.EasyTextBox
                                    ValueEditor.Value(False) = m_Parameters(i).Value
                                    AddHandler CType(ValueEditor, Input.EasyTextBox).ValueChanged, AddressOf Editor_ValueChanged
                                Case 3
                                    ValueEditor = New System.Windows.Forms.NumericUpDown
                                    ValueEditor.Maximum = Val(GetKeyValue(dr("FStyle"), "NumMaxV"))
                                    ValueEditor.Minimum = Val(GetKeyValue(dr("FStyle"), "NumMinV"))
                                    ValueEditor.DecimalPlaces = Val(GetKeyValue(dr("FStyle"), "NumDP"))
                                    Try
                                        ValueEditor.Value = m_Parameters(i).Value
                                    Catch ex As Exception
                                    End Try
                                    AddHandler CType(ValueEditor, System.Windows.Forms.NumericUpDown).ValueChanged, AddressOf NumericUpDown_ValueChanged
                            End Select
                        End If
                End Select
                ValueEditor.Top = NewRowIndex
                ValueEditor.Left = ParaLeftPos

                ' VW is scaled by rt. Without it, a check box takes its auto-sized width, a
                ' NumericUpDown 50*rt and anything else 100*rt.
                s = GetKeyValue(dr("FStyle"), "VW")
                If Val(s) > 0 Then
                    ValueEditor.Width = Val(s) * rt
                Else
                    Select Case True
                        Case TypeOf ValueEditor Is Input.EasyCheckBox
                            ValueEditor.CheckBox.AutoSize = True
                            ValueEditor.Width = ValueEditor.CheckBox.Width
                        Case TypeOf ValueEditor Is NumericUpDown
                            ValueEditor.Width = 50 * rt
                        Case Else
                            ValueEditor.Width = 100 * rt
                    End Select
                End If
                ' The editor is stored and tagged only after its initial value has been set, so
                ' change events raised during setup stop at the empty-Tag check in
                ' EditorValueChanged.
                FastFilters(Top).ValueEditor = ValueEditor
                ValueEditor.Tag = Top
                Me.Controls.Add(ValueEditor)
                ValueEditor.BringToFront()
                ParaLeftPos = ParaLeftPos + ValueEditor.Width

                ' VA adds an auto-sized text label just after the value editor and moves x past
                ' it.
                s = GetKeyValue(dr("FStyle"), "VA")
                If s <> "" Then
                    Dim ValueAppend As New Windows.Forms.Label
                    ValueAppend.Text = s
                    ValueAppend.AutoSize = True
                    ValueAppend.Top = NewRowIndex + 5 * rt
                    ValueAppend.Left = ParaLeftPos
                    Me.Controls.Add(ValueAppend)
                    ParaLeftPos = ParaLeftPos + ValueAppend.Width
                End If

                ' The Buttons key gives the count. Button j reads BNj (name), BTj (text), BIj
                ' (base64 image), BWj (width, scaled by rt) and BEj (script). For example,
                ' "Buttons:2" reads BN0 to BE0 and BN1 to BE1.
                For j = 0 To Val(GetKeyValue(dr("FStyle"), "Buttons")) - 1
                    Dim btn As New Input.Button
                    With btn
                        .Name = GetKeyValue(dr("FStyle"), "BN" & j)
                        .Text = GetKeyValue(dr("FStyle"), "BT" & j)
                        Dim aryImg As String = GetKeyValue(dr("FStyle"), "BI" & j)
                        If aryImg <> "" Then
                            Dim img As Object = Nothing
                            Dim inByts() As Byte = Convert.FromBase64String(aryImg)
                            Dim iMStream As New System.IO.MemoryStream(inByts)
                            ' The image bytes are tried as an icon first; anything else is loaded
                            ' as a general image from a fresh stream over the same bytes, which
                            ' stays open for the image (the icon attempt moved the first one).
                            Try
                                Dim ico As New System.Drawing.Icon(iMStream)
                                img = ico.ToBitmap()
                            Catch ex As Exception
                                img = System.Drawing.Image.FromStream(New System.IO.MemoryStream(inByts))
                            End Try

                            inByts = Nothing
                            iMStream.Close()
                            iMStream = Nothing
                            .Image = img
                            ' When a button has both an image and text, the image goes left and
                            ' the text right.
                            If .Text <> "" Then
                                .ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
                                .TextAlign = System.Drawing.ContentAlignment.MiddleRight
                            End If
                        End If
                        .Width = GetKeyValue(dr("FStyle"), "BW" & j) * rt
                        .Height = .Height * rt
                        .Script = GetKeyValue(dr("FStyle"), "BE" & j)
                        ' Tag holds this row's value editor, so a script item with no "=" in
                        ' btn_Click sets this filter.
                        .Tag = ValueEditor
                        .Top = NewRowIndex
                        .Left = ParaLeftPos + 5 * rt
                        AddHandler .Click, AddressOf btn_Click
                        Me.Controls.Add(btn)
                        ' Each button sits 5*rt after the previous x, and x then moves past it
                        ' plus 2*rt.
                        ParaLeftPos = ParaLeftPos + .Width + 2 * rt
                    End With
                Next

                ' The line's end x is saved so that a later filter on the same line continues from
                ' here.
                ParaTopPos(Fields - 1) = ParaLeftPos

            Next
            ' SysChanged is cleared only after every editor exists, so all setup changes count as
            ' changes made by code.
            Me.Visible = True

            SysChanged = False
            EasyUser.SetSkin(Me)
        Else
            Me.Visible = False
        End If
        dtFilters.Dispose()
        dtFilters = Nothing
    End Sub

    ''' <summary>
    ''' Dropping the WithEvents reference detaches the language and skin handlers.
    ''' </summary>
    Private Sub FastFilter_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        UserEvent = Nothing
    End Sub

    Private Sub FastFilter_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        UserEvent = EasyUser.EventHandler
        ' Nothing is built until both the main connection and QueryID are available.
        If CnnMain Is Nothing Or m_QueryID = "" Then Exit Sub
        If Not Inited Then InitFastFilter()
    End Sub

    ''' <summary>
    ''' Runs on double-click or F2 in an EasyComboBox. GetSrcDataStyle classifies the editor's
    ''' DB_SrcTable and returns -1 to abort. The first row of the user's selection sets the editor's
    ''' value from its ValueField column.
    ''' </summary>
    Private Sub EasyComboBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim SrcTable As String = sender.DB_SrcTable
        If SrcTable = "" Then Exit Sub
        Dim FastFilter As FastFilter = FastFilters(Val(sender.Tag))
        Dim s As String
        Dim NewSrcType As QueryTypeEnum = GetSrcDataStyle(SrcTable, FastFilter.FixedFilter, s)
        If NewSrcType = -1 Then Exit Sub
        Select Case NewSrcType
            Case QueryTypeEnum.Basic
                Dim Keys As String
                Dim dt As DataTable
                ' For basic data, the search key is the validated row's FCode when the editor has
                ' that column, and otherwise the typed text.
                If sender.DataValidated Then
                    If sender.Cols.IndexOf("FCode", False) >= 0 Then Keys = sender.Field("FCode")
                Else
                    Keys = sender.Text
                End If
                ' The fixed and dynamic fixed filters are joined with And only when both are
                ' non-empty. For example, "FDeleted=0" and "FDept=3" give "FDeleted=0 And
                ' FDept=3", while "FDeleted=0" and "" give just "FDeleted=0".
                dt = EasyBase.BaseSelect(SrcTable, FastFilter.FixedFilter & IIf(FastFilter.FixedFilter <> "" And FastFilter.DynamicFixedFilter <> "", " And ", "") & FastFilter.DynamicFixedFilter, FastFilter.DynamicTempFilter, False, Keys, True, RetrieveAtOpenEnum.NoRetrieve)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    sender.Value = dt.Rows(0).Item(sender.ValueField)
                    dt.Dispose()
                    dt = Nothing
                End If
            Case QueryTypeEnum.BillBase
                Dim dt As DataTable
                ' Bill base data is searched by the name that GetSrcDataStyle returned in s, with
                ' the same filter combination. BillDetail does nothing.
                dt = MiriBex.SelBill(s, FastFilter.FixedFilter & IIf(FastFilter.FixedFilter <> "" And FastFilter.DynamicFixedFilter <> "", " And ", "") & FastFilter.DynamicFixedFilter, FastFilter.DynamicTempFilter, False)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    sender.Value = dt.Rows(0).Item(sender.ValueField)
                    dt.Dispose()
                    dt = Nothing
                End If
            Case QueryTypeEnum.BillDetail
        End Select
    End Sub

    Private Sub EasyDatePicker1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Enter commits the date only for AR filters, so that the commit raises the AR event.
        If e.KeyCode = Windows.Forms.Keys.Enter AndAlso FastFilters(Val(sender.Tag)).ActiveRetrieveForValueChanged Then sender.FinishEditing()
    End Sub

    Private Sub EasyComboBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' F2 opens the same lookup as double-click; Enter commits only for AR filters.
        If e.KeyCode = Windows.Forms.Keys.F2 Then
            EasyComboBox1_DoubleClick(sender, Nothing)
        ElseIf e.KeyCode = Windows.Forms.Keys.Enter AndAlso FastFilters(Val(sender.Tag)).ActiveRetrieveForValueChanged Then
            sender.FinishEditing()
        End If
    End Sub

    ''' <summary>
    ''' Swaps the value editor only when the operator crosses between In/NotIn and the other
    ''' operators. In/NotIn need a MultiSelector and the rest need a normal editor; a change within
    ''' the same kind returns early and keeps the editor.
    ''' </summary>
    Private Sub cmbOperator_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If sender.SelectedIndex = -1 Then Exit Sub
        Dim FilterRow As DataRow
        Dim FastFilter As FastFilter = FastFilters(Val(sender.Tag))
        If sender.SelectedValue = "包括" Or sender.SelectedValue = "不包括" Then
            If TypeOf FastFilter.ValueEditor Is MultiSelector Then Exit Sub
            ' On a user change, the parameter's value, input and description are cleared because
            ' the old value does not suit the new editor kind, so the rebuilt editor starts empty.
            ' Changes made by code keep them.
            If Not SysChanged Then
                m_Parameters(FastFilter.Index).Value = Nothing
                m_Parameters(FastFilter.Index).InputValue = Nothing
                m_Parameters(FastFilter.Index).Descript = Nothing
            End If
        Else
            If Not TypeOf FastFilter.ValueEditor Is MultiSelector Then Exit Sub
            If Not SysChanged Then
                m_Parameters(FastFilter.Index).Value = Nothing
                m_Parameters(FastFilter.Index).InputValue = Nothing
                m_Parameters(FastFilter.Index).Descript = Nothing
            End If
        End If
        Dim Top, Left, Width As Integer
        Dim bySysChanged As Boolean
        ' The new editor takes the old one's position and width. At setup the editor may still be
        ' Nothing, in which case it gets zero geometry.
        If Not FastFilter.ValueEditor Is Nothing Then
            Top = FastFilter.ValueEditor.Top
            Left = FastFilter.ValueEditor.Left
            Width = FastFilter.ValueEditor.Width
            Me.Controls.Remove(FastFilter.ValueEditor)
        End If
        ' The row is looked up by FIndex = Index + 1 under the first query. A filter of the merged
        ' second query has its Index shifted by the first query's row count (see InitFastFilter),
        ' so it is looked up under the second query with that shift taken off.
        If m_QueryID2 <> "" AndAlso FastFilter.Index >= m_SQLParaFieldCount Then
            FilterRow = CnnMain.GetSingleRow("Select * from t_r_sql_para_field Where FQueryID='" & Replace(m_QueryID2, "'", "''") & "' And FQueryType=" & CStr(m_QueryType2) & " And FIndex=" & CStr(FastFilter.Index + 1 - m_SQLParaFieldCount))
        Else
            FilterRow = CnnMain.GetSingleRow("Select * from t_r_sql_para_field Where FQueryID='" & Replace(m_QueryID, "'", "''") & "' And FQueryType=" & CStr(m_QueryType) & " And FIndex=" & CStr(FastFilter.Index + 1))
        End If
        ' The previous SysChanged is saved and restored, so a rebuild during SetValues or
        ' InitFastFilter keeps it True, and one caused by the user leaves it False.
        bySysChanged = SysChanged
        SysChanged = True
        FastFilter.ValueEditor = BuildValueEditor(FastFilter, FilterRow, sender.SelectedValue)
        SysChanged = False
        SysChanged = bySysChanged
        FastFilter.ValueEditor.Top = Top
        FastFilter.ValueEditor.Left = Left
        FastFilter.ValueEditor.Width = Width
        ' The new editor keeps the operator's Tag. The local copy, now holding the new editor and
        ' the SourceString/FixedFilter set by BuildValueEditor, is stored back into the array.
        FastFilter.ValueEditor.Tag = sender.Tag
        Me.Controls.Add(FastFilter.ValueEditor)
        FastFilters(Val(sender.Tag)) = FastFilter
        EasyUser.SetSkin(Me)
    End Sub

    ''' <summary>
    ''' Runs when an EasyComboBox or ComboBox gets focus. It rebuilds that editor's source SQL with
    ''' dynamic filters that can depend on the current parameters. The row is looked up by ParaName
    ''' under the first query only, taking the lowest FIndex.
    ''' </summary>
    Private Sub ComboBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim FastFilter As FastFilter = FastFilters(Val(sender.Tag))
        Dim FilterRow As DataRow = CnnMain.GetSingleRow("Select * from t_r_sql_para_field Where FQueryID='" & Replace(m_QueryID, "'", "''") & "' And FQueryType=" & CStr(m_QueryType) & " And FParaName='" & Replace(FastFilter.ParaName, "'", "''") & "' Order By FIndex")
        If FilterRow Is Nothing Then Exit Sub
        Dim fldSourceString As String = FastFilter.SourceString, fldSourceString2 As String = fldSourceString
        ' WhereExisted decides whether added conditions start with " Where " or " And ". It starts
        ' from FastFilter.SourceString, which holds no order clause and no earlier dynamic
        ' filters, so conditions never pile up across visits.
        Dim WhereExisted As Boolean = FindSQLWhere(fldSourceString) <> 0
        Dim eventarg As New EventHandler.SetDynamicAttachFilterEventArgs
        eventarg._QueryID = QueryID
        eventarg._QueryType = QueryType
        eventarg._SrcTable = FilterRow("FSrcTable")
        eventarg._FieldName = FilterRow("FParaName")
        eventarg.m_Parameters = m_Parameters
        ' The host fills the event arguments first. Each attach filter stored on the row is
        ' expanded by SetDynFilter and put in front with And. For example, a row condition X and a
        ' host condition Y give "(X) And (Y)", and X alone gives "(X)".
        IEventHandler._SetDynamicAttachFilter(Me, eventarg)
        If FilterRow("FDynFixedAttachFilter") <> "" Then
            eventarg.DynamicFixedFilter = "(" & SetDynFilter(Me, FilterRow("FDynFixedAttachFilter")) & ")" & IIf(eventarg.DynamicFixedFilter <> "", " And (" & eventarg.DynamicFixedFilter & ")", "")
        End If
        If FilterRow("FDynTempAttachFilter") <> "" Then
            eventarg.DynamicTempFilter = "(" & SetDynFilter(Me, FilterRow("FDynTempAttachFilter")) & ")" & IIf(eventarg.DynamicTempFilter <> "", " And (" & eventarg.DynamicTempFilter & ")", "")
        End If
        FastFilter.DynamicFixedFilter = eventarg.DynamicFixedFilter
        FastFilter.DynamicTempFilter = eventarg.DynamicTempFilter
        ' FastFilter is a copy of the array's entry, so it is stored back for F2 and double-click.
        FastFilters(Val(sender.Tag)) = FastFilter
        ' fldSourceString gets both dynamic filters plus the order clause and feeds the list.
        ' fldSourceString2 gets only the fixed one and no order, and becomes the EasyComboBox
        ' validation query.
        If eventarg.DynamicFixedFilter <> "" Then
            fldSourceString = fldSourceString & IIf(WhereExisted, " And ", " Where ") & "(" & eventarg.DynamicFixedFilter & ")"
            fldSourceString2 = fldSourceString2 & IIf(WhereExisted, " And ", " Where ") & "(" & eventarg.DynamicFixedFilter & ")"
            WhereExisted = True
        End If
        If eventarg.DynamicTempFilter <> "" Then
            fldSourceString = fldSourceString & IIf(WhereExisted, " And ", " Where ") & "(" & eventarg.DynamicTempFilter & ")"
        End If
        eventarg = Nothing
        fldSourceString &= FastFilter.OrderBy

        Select Case True
            Case TypeOf sender Is Input.EasyComboBox
                ' The source is reassigned only when it changed, which avoids reloading the list
                ' on every focus. The validation query matches FFilterField against the '@'
                ' placeholder.
                If sender.SourceString <> fldSourceString Then
                    sender.SourceString = fldSourceString
                    sender.ValidationString = fldSourceString2 & IIf(WhereExisted, " And ", " Where ") & FilterRow("FFilterField") & "='@'"
                End If
            Case TypeOf sender Is Input.ComboBox
                If sender.SourceString <> fldSourceString Then
                    sender.SourceString = fldSourceString
                End If
            Case TypeOf sender Is MultiSelector
                sender.DynamicFixedFilter = eventarg.DynamicFixedFilter
                sender.DynamicTempFilter = eventarg.DynamicTempFilter
        End Select
    End Sub

    ''' <summary>
    ''' Turns the row's FSourceString into plain SELECT SQL, applies the row-level view filter, and
    ''' stores SourceString, OrderBy and FixedFilter into the caller's FastFilter through ByRef. It
    ''' then returns a MultiSelector for In/NotIn, or else an editor chosen by the Editor style key.
    ''' </summary>
    Private Function BuildValueEditor(ByRef FastFilter As FastFilter, ByVal dr As DataRow, ByVal strOperator As String)
        Dim EditorStyle As Short = Val(GetKeyValue(dr("FStyle"), "Editor"))
        Dim SourceString As String = dr("FSourceString")

        Dim strWhere As String
        Dim srcSqlOrderBy As String
        Dim ViewFilter As String
        Dim blnWhere As Boolean

        Dim i As Integer
        ' "query:", "bill:" and "basic:" are followed by a name and an optional trailing text
        ' after the first space, of which only its order clause is kept. For example, "basic:Dept
        ' order by FName" gives type "Dept" and appends the default FCode order, which is then
        ' replaced by " order by FName".
        If LCase(Strings.Left(SourceString, 7)) <> "select " Then
            Dim strBillDataOrder As String = ""
            Select Case True
                Case LCase(Strings.Left(SourceString, 6)) = "query:"
                    i = InStr(SourceString, " ")
                    Dim QueryName As String
                    If i = 0 Then
                        QueryName = Mid(SourceString, 7)
                    Else
                        QueryName = Mid(SourceString, 7, i - 7)
                    End If
                    If i > 0 Then strBillDataOrder = Trim(Mid(SourceString, i + 1))
                    SourceString = MiriBex.GetQuerySQL(QueryName, 1)
                Case LCase(Strings.Left(SourceString, 5)) = "bill:"
                    i = InStr(SourceString, " ")
                    Dim BillType As String
                    If i = 0 Then
                        BillType = Mid(SourceString, 6)
                    Else
                        BillType = Mid(SourceString, 6, i - 6)
                    End If
                    If i > 0 Then strBillDataOrder = Trim(Mid(SourceString, i + 1))
                    SourceString = MiriBex.GetBillBaseSQL(BillType, True)
                    ' The default FBillNo or FCode order is added only when the trailing text
                    ' holds no " order " with a leading space, so a trailing text that starts with
                    ' "order" still gets the default first.
                    If InStrRev(LCase(strBillDataOrder), " order ") = 0 Then
                        SourceString = SourceString & " Order By " & dr("FSrcTable") & ".FBillNo"
                    End If
                Case LCase(Strings.Left(SourceString, 6)) = "basic:"
                    i = InStr(SourceString, " ")
                    Dim BasicType As String
                    If i = 0 Then
                        BasicType = Mid(SourceString, 7)
                    Else
                        BasicType = Mid(SourceString, 7, i - 7)
                    End If
                    If i > 0 Then strBillDataOrder = Trim(Mid(SourceString, i + 1))
                    SourceString = EasyBase.GetBasicSQL(BasicType, True)
                    If InStrRev(LCase(strBillDataOrder), " order ") = 0 Then
                        SourceString = SourceString & " Order By " & dr("FSrcTable") & ".FCode"
                    End If
            End Select
            If strBillDataOrder <> "" Then
                Dim strOrder As String = ""
                Select Case True
                    Case Strings.Left(LCase(strBillDataOrder), 6) = "where "
                        i = InStrRev(LCase(strBillDataOrder), " order ")
                        If i > 0 Then
                            strOrder = Mid(strBillDataOrder, i)
                        End If
                    Case Strings.Left(LCase(strBillDataOrder), 6) = "order "
                        strOrder = " " & strBillDataOrder
                    Case Else
                        i = InStrRev(LCase(strBillDataOrder), " order ")
                        If i > 0 Then
                            strOrder = Mid(strBillDataOrder, i)
                        End If
                End Select
                ' A trailing order replaces the last " order " clause of the built SQL, or is
                ' appended when there is none.
                If strOrder <> "" Then
                    i = InStrRev(LCase(SourceString), " order ")
                    If i > 0 Then
                        SourceString = Strings.Left(SourceString, i - 1) & strOrder
                    Else
                        SourceString = SourceString & strOrder
                    End If
                End If
            End If
        End If

        ' The last " order " clause is split off, so that conditions can be appended to the SELECT
        ' and the order added back afterwards.
        i = InStrRev(LCase(SourceString), " order ")
        If i > 0 Then
            srcSqlOrderBy = Mid(SourceString, i)
            SourceString = Strings.Left(SourceString, i - 1)
        End If
        strWhere = SourceString
        ' When the SQL already has a where clause, the text after it becomes FixedFilter, which
        ' the lookups in EasyComboBox1_DoubleClick reuse.
        i = FindSQLWhere(SourceString)
        If i > 0 Then
            FastFilter.FixedFilter = Mid(SourceString, i + 7)
            blnWhere = True
        End If
        ' FRecordViewProtect on the source table's item class adds a per-user condition. With 1,
        ' rows are kept whose parent is 0 or a group the user may view (restricted to the item
        ' class for t_itemgroup). With 2, the row's own FViewableUsers is checked through
        ' dbo.OperateAllow.
        Select Case CnnMain.GetSingleValue("Select FRecordViewProtect from t_ItemClass Where FSQLTableName='" & Replace(dr("FSrcTable") & "", "'", "''") & "'")
            Case 1
                Dim ItemClassID As String = CnnMain.GetSingleValue("Select FItemClassID from t_ItemClass Where FSQLTableName='" & Replace(dr("FSrcTable") & "", "'", "''") & "'")
                Dim GroupTableName As String = CnnMain.GetSingleValue("Select FGroupTableName from t_ItemClass Where FItemClassID='" & Replace(ItemClassID, "'", "''") & "'")
                ViewFilter = "(" & dr("FSrcTable") & ".FParentID=0 Or " & dr("FSrcTable") & ".FParentID In " & "(Select FID from " & GroupTableName & " Where " & IIf(LCase(GroupTableName) = "t_itemgroup", "FItemClassID='" & ItemClassID & "'", "") & IIf(LCase(GroupTableName) = "t_itemgroup", " And ", "") & "dbo.OperateAllow(FViewableUsers," & UserID & ")=1))"
            Case 2
                ViewFilter = "dbo.OperateAllow(" & dr("FSrcTable") & ".FViewableUsers," & UserID & ")=1"
        End Select
        If ViewFilter <> "" Then
            ' An existing where clause is first passed through BracketSQLWhere, and the view
            ' condition is then added with And to both the list SQL and the validation base
            ' strWhere.
            If blnWhere Then
                SourceString = BracketSQLWhere(SourceString, i)
                strWhere = SourceString
            End If
            SourceString = SourceString & IIf(blnWhere, " And ", " Where ") & ViewFilter
            strWhere = strWhere & IIf(blnWhere, " And ", " Where ") & ViewFilter
            blnWhere = True
        End If
        ' These are stored on the filter before the order clause is put back, because
        ' ComboBox_Enter appends dynamic conditions to SourceString and then adds OrderBy.
        FastFilter.SourceString = SourceString
        FastFilter.OrderBy = srcSqlOrderBy
        SourceString = SourceString & srcSqlOrderBy
        Select Case strOperator
            ' In/NotIn get a MultiSelector built from the field names and fixed filter. Its value
            ' changes go through Editor_SelectedValueChanged.
            Case "包括", "不包括"
                Dim EditorFinfo As New MultiSelector
                EditorFinfo.SrcField = dr("FSrcField")
                EditorFinfo.FilterField = dr("FFilterField")
                EditorFinfo.DisplayField = dr("FDisplayField")

                EditorFinfo.SrcTable = dr("FSrcTable")
                EditorFinfo.DataType = dr("FDataType")
                EditorFinfo.FixedFilter = FastFilter.FixedFilter
                AddHandler EditorFinfo.ValueChanged, AddressOf Editor_SelectedValueChanged
                Return EditorFinfo
            Case Else
                ' Style 0 and style 3 both give an EasyComboBox here, so a NumericUpDown is only
                ' built for "list:" sources or rows without a source.
                Select Case EditorStyle
                    Case 0, 3
case0:
                        Dim EditorFinfo As New Input.EasyComboBox
                        With EditorFinfo
                            .Connection = CnnAccount
                            .TextField = dr("FFilterField")
                            .ValueField = dr("FSrcField")
                            .SourceString = SourceString

                            ' Validation is turned off only when the filter, source and display
                            ' fields are all the same column.
                            If dr("FFilterField") = dr("FSrcField") AndAlso dr("FFilterField") = dr("FDisplayField") Then
                                .Validation = False
                            Else
                                .Validation = True
                            End If
                            ' The validation query wraps the source without its order clause and
                            ' finds the row whose FFilterField equals the '@' placeholder.
                            .ValidationString = "Select a.* from (" & strWhere & ") a Where " & dr("FFilterField") & "='@'"
                            .Format = dr("FDisplayField")
                            .ColumnInfo = dr("FColumnInfo")
                            If dr("FDataType") = EasyFC.FieldType.Numeric OrElse dr("FDataType") = EasyFC.FieldType.Boolean Then
                                .DataType = Easy.Win.Input.EasyComboBox.FieldTypeEnum.Numeric
                            Else
                                .DataType = Input.EasyComboBox.FieldTypeEnum.String
                            End If
                            AddHandler .DoubleClick, AddressOf EasyComboBox1_DoubleClick
                            AddHandler .KeyDown, AddressOf EasyComboBox1_KeyDown

                            AddHandler .ValueChanged, AddressOf Editor_ValueChanged
                            AddHandler .Enter, AddressOf ComboBox_Enter
                            .DB_SrcTable = dr("FSrcTable")
                            .TextBox.ShowModalButton = True
                            ' The initial value comes from the parameter at the filter's Index;
                            ' after a user operator change it is empty because it was cleared.
                            .Value(False) = m_Parameters(FastFilter.Index).Value
                        End With
                        Return EditorFinfo
                    Case 1
                        Dim EditorFinfo As New Input.ComboBox
                        With EditorFinfo
                            .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
                            .DisplayMember = dr("FDisplayField")
                            .ValueMember = dr("FSrcField")
                            .Connection = CnnAccount
                            .SourceString = SourceString
                            .SelectedValue = m_Parameters(FastFilter.Index).Value
                            ' If the stored value matches no row, the first row is selected.
                            If .SelectedIndex = -1 AndAlso .Items.Count > 0 Then .SelectedIndex = 0
                            AddHandler .SelectedValueChanged, AddressOf Editor_SelectedValueChanged
                            AddHandler .Enter, AddressOf ComboBox_Enter
                        End With
                        Return EditorFinfo
                    Case 2
                        Dim dt As DataTable = CnnAccount.GetDataTable(SourceString)
                        ' A radio group is only built for 1 to 10 rows. Otherwise a message is
                        ' shown and control jumps to case0, so the filter gets an EasyComboBox
                        ' instead.
                        If dt.Rows.Count = 0 Or dt.Rows.Count > 10 Then
                            dt.Dispose()
                            dt = Nothing
                            MsgBox(dr("FCaption") & " 的数据太多或太少，请设置使用默认编辑器！")
                            GoTo case0
                        Else
                            Dim EditorFinfo As New Input.EasyRadioButton
                            Dim radio As Input.EasyRadioButton.EasyRadioButton
                            EditorFinfo.RadioButtons.Clear()
                            For Each dr2 As DataRow In dt.Rows
                                radio = New Input.EasyRadioButton.EasyRadioButton
                                ' Each row becomes one button, with FDisplayField as its text and
                                ' FSrcField as its value.
                                radio.Text = dr2.Item(dr("FDisplayField"))
                                radio.Value = dr2.Item(dr("FSrcField"))
                                EditorFinfo.RadioButtons.Add(radio)
                            Next
                            dt.Dispose()
                            dt = Nothing
                            If dr("FDataType") = EasyFC.FieldType.Numeric OrElse dr("FDataType") = EasyFC.FieldType.Boolean Then
                                EditorFinfo.DataType = Input.EasyRadioButton.FieldTypeEnum.Numeric
                            Else
                                EditorFinfo.DataType = Input.EasyRadioButton.FieldTypeEnum.String
                            End If
                            EditorFinfo.Value(False) = m_Parameters(FastFilter.Index).Value
                            AddHandler EditorFinfo.ValueChanged, AddressOf Editor_ValueChanged
                            Return EditorFinfo
                        End If
                End Select
        End Select
    End Function

    ''' <summary>
    ''' These three handlers only differ in event signature and all go to EditorValueChanged.
    ''' </summary>
    Private Sub Editor_ValueChanged(ByVal sender As Object, ByVal e As Easy.Win.Input.ValueChangedEventArgs)
        EditorValueChanged(sender)
    End Sub

    Private Sub NumericUpDown_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        EditorValueChanged(sender)
    End Sub

    Private Sub Editor_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        EditorValueChanged(sender)
    End Sub

    ''' <summary>
    ''' Editors whose Tag is still empty are skipped; these are editors still being set up or
    ''' rebuilt, before their Tag is assigned. The parameter collection is not updated here; that
    ''' only happens in GetValues.
    ''' </summary>
    Private Sub EditorValueChanged(ByVal sender As Object)
        If CStr(sender.Tag) = "" Then Exit Sub
        Dim FastFilter As FastFilter = FastFilters(Val(sender.Tag))
        Dim e As New EventHandler.FilterValueChangedEventArgs
        e._QueryID = QueryID
        e._QueryType = QueryType
        Dim e2 As New EventHandler.ParameterValueChangedEventArgs
        e2._QueryID = m_QueryID
        e2._QueryType = m_QueryType
        e2._Parameters = Parameters
        e2._ParameterName = FastFilter.ParaName
        ' Combos report SelectedValue and all other editors report Value. The same value is passed
        ' to both the parameter-changed and the filter-changed notifications, in that order.
        Select Case True
            Case TypeOf FastFilter.ValueEditor Is Input.ComboBox
                e2._ParameterValue = FastFilter.ValueEditor.SelectedValue
            Case Else
                e2._ParameterValue = FastFilter.ValueEditor.Value
        End Select

        IEventHandler._ParameterValueChanged(Me, e2)
        e._FieldName = FastFilter.ParaName
        e._Value = e2._ParameterValue
        IEventHandler._FilterValueChanged(Me, e)
        ' The host is asked to re-query only for AR filters and only for changes made by the user.
        If FastFilter.ActiveRetrieveForValueChanged AndAlso Not SysChanged Then RaiseEvent FilterValueChangedForActiveRetrieve(Me, System.EventArgs.Empty)
        e = Nothing
        e2 = Nothing
    End Sub

    ''' <summary>
    ''' Every control is removed and rebuilt with the new language text. Editors are reloaded from
    ''' m_Parameters, so edits not yet read by GetValues are lost.
    ''' </summary>
    Private Sub UserEvent_LanguageChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.LanguageChangedEventArgs) Handles UserEvent.LanguageChanged
        Me.Controls.Clear()
        InitFastFilter()
    End Sub

    Private Sub UserEvent_SkinChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyUser.EventHandler.SkinChangedEventArgs) Handles UserEvent.SkinChanged
        EasyUser.SetSkin(Me)
    End Sub

    ''' <summary>
    ''' The script is a ";"-separated list of items, each either "target=expression" or just
    ''' "expression". A bare expression sets the button's own filter (its Tag). An item whose target
    ''' matches no filter is skipped.
    ''' </summary>
    Private Sub btn_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim BtnScript As String = sender.Script
        If BtnScript = "" Then Exit Sub
        Dim o As Object
        Dim Value As String
        Dim i As Integer
        Dim j As Integer
        Dim ScriptItem As String
        Dim AS_ParaName As String
        Dim j2 As Short
        Dim ExprValue As Object
        For i = 1 To EasyFC.GetSubStringN(BtnScript, ";")
            o = Nothing
            ScriptItem = EasyFC.GetSubString(BtnScript, ";", i)
            j = InStr(ScriptItem, "=")
            If j > 0 Then
                AS_ParaName = Strings.Left(ScriptItem, j - 1)
                Value = Mid(ScriptItem, j + 1)
                ' "[n]" means the filter whose Index is n-1, while "[name]" or a bare name matches
                ' ParaName case-insensitively. The numeric test round-trips through Str: "2"
                ' passes, but "02" becomes "2", fails the test and is treated as a name.
                If Strings.Left(AS_ParaName, 1) = "[" AndAlso Strings.Right(AS_ParaName, 1) = "]" Then
                    AS_ParaName = Mid(AS_ParaName, 2, Len(AS_ParaName) - 2)
                    If Trim(Str(Val(AS_ParaName))) = AS_ParaName Then
                        AS_ParaName = Val(AS_ParaName) - 1
                        For j2 = 0 To FastFilters.Length - 1
                            If FastFilters(j2).Index = AS_ParaName Then
                                o = FastFilters(j2).ValueEditor
                                Exit For
                            End If
                        Next
                    Else
                        For j2 = 0 To FastFilters.Length - 1
                            If LCase(FastFilters(j2).ParaName) = LCase(AS_ParaName) Then
                                o = FastFilters(j2).ValueEditor
                                Exit For
                            End If
                        Next
                    End If
                Else
                    For j2 = 0 To FastFilters.Length - 1
                        If LCase(FastFilters(j2).ParaName) = LCase(AS_ParaName) Then
                            o = FastFilters(j2).ValueEditor
                            Exit For
                        End If
                    Next
                End If
            Else
                o = sender.Tag
                Value = ScriptItem
            End If
            If Not o Is Nothing Then
                ' The expression is evaluated before the target is set, so it can read the
                ' target's own current value.
                ExprValue = GetExprValue(Value)
                SetValue(o, ExprValue)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Replaces filter references and variables in the expression with literals, then evaluates the
    ''' result with EasyFC.Evaluate. A first pass handles "@" tokens and a second pass handles "[n]"
    ''' or "[name]" references.
    ''' </summary>
    Private Function GetExprValue(ByVal Expr As String) As Object
        Dim ch As String
        Dim FilterField As EasyFC.FieldType
        Dim ParaValue As Object
        Dim j2 As Short
        Dim j As Short

        Dim i As Short = InStr(Expr, "@")
        Dim k As String
        Dim s As String
        Dim d, d2, d3, d4 As DateTime
        Do While i > 0
            ' An "@" token runs until a quote, space, ")" or comma. Afterwards j points at its
            ' last character, or at the end of the text when no stop character is found.
            For j = i To Len(Expr)
                ch = Mid(Expr, j, 1)
                If ch = """" Then
                    Exit For
                ElseIf ch = " " Then
                    Exit For
                ElseIf ch = ")" Then
                    Exit For
                ElseIf ch = "," Then
                    Exit For
                End If
            Next
            j = j - 1


            ' A lone "@" with nothing after it is left as it is.
            If j > i Then
                s = Mid(Expr, i, j - i + 1)
                Select Case True
                    ' The four month forms take an editor reference, given by name or "[n]", up to
                    ' the ")". The date comes from that editor's value, or from the server date
                    ' when the value is Nothing. The token and its ")" are replaced by
                    ' CDate("yyyy-MM-dd").
                    Case Strings.Left(s, 5) = "@上月初("
                        ParaValue = GetEditor(Mid(s, 6, Len(s) - 5))
                        If Not ParaValue Is Nothing Then
                            If IsNothing(ParaValue.Value) Then
                                d = EasyUser.GetServerDate
                            Else
                                d = ParaValue.Value
                            End If
                            ' Only the @上月初( and @下月初( forms shift the date by a month before
                            ' calling GetPeriodStartDate. The two month-end forms pass the date's
                            ' own year and month to GetPeriodEndDate.
                            d = DateAdd(DateInterval.Month, -1, d)
                            k = "CDate(""" & Format(GetPeriodStartDate(d.Year, d.Month, -1), "yyyy-MM-dd") & """)"
                            Expr = Strings.Left(Expr, i - 1) & k & Mid(Expr, j + 2)
                        End If
                    Case Strings.Left(s, 5) = "@上月末("
                        ParaValue = GetEditor(Mid(s, 6, Len(s) - 5))
                        If Not ParaValue Is Nothing Then
                            If IsNothing(ParaValue.Value) Then
                                d2 = EasyUser.GetServerDate
                            Else
                                d2 = ParaValue.Value
                            End If
                            k = "CDate(""" & Format(GetPeriodEndDate(d2.Year, d2.Month, -1), "yyyy-MM-dd") & """)"
                            Expr = Strings.Left(Expr, i - 1) & k & Mid(Expr, j + 2)
                        End If
                    Case Strings.Left(s, 5) = "@下月初("
                        ParaValue = GetEditor(Mid(s, 6, Len(s) - 5))
                        If Not ParaValue Is Nothing Then
                            If IsNothing(ParaValue.Value) Then
                                d3 = EasyUser.GetServerDate
                            Else
                                d3 = ParaValue.Value
                            End If
                            d3 = DateAdd(DateInterval.Month, 1, d3)
                            k = "CDate(""" & Format(GetPeriodStartDate(d3.Year, d3.Month, -1), "yyyy-MM-dd") & """)"
                            Expr = Strings.Left(Expr, i - 1) & k & Mid(Expr, j + 2)
                        End If
                    Case Strings.Left(s, 5) = "@下月末("
                        ParaValue = GetEditor(Mid(s, 6, Len(s) - 5))
                        If Not ParaValue Is Nothing Then
                            If IsNothing(ParaValue.Value) Then
                                d4 = EasyUser.GetServerDate
                            Else
                                d4 = ParaValue.Value
                            End If
                            k = "CDate(""" & Format(GetPeriodEndDate(d4.Year, d4.Month, -1), "yyyy-MM-dd") & """)"
                            Expr = Strings.Left(Expr, i - 1) & k & Mid(Expr, j + 2)
                        End If
                    ' These two tokens end the method at once and return the system variable,
                    ' skipping the rest of the expression and the evaluation.
                    Case Strings.Left(s, 4) = "@本月初"
                        Return GetSysVariableValue(CnnMain, "@periodstart", True, EasyFC.FieldType.String)
                    Case Strings.Left(s, 4) = "@本月末"
                        Return GetSysVariableValue(CnnMain, "@periodend", True, EasyFC.FieldType.String)
                    Case Else
                        For j2 = 0 To FastFilters.Length - 1
                            ' The token, including its "@", is compared with ParaName. Numeric and
                            ' boolean values are inserted as they are, dates as
                            ' CDate("yyyy-MM-dd") (server date when empty), and other values
                            ' quoted through ExprEncode. The stop character after the token is
                            ' kept.
                            If LCase(FastFilters(j2).ParaName) = LCase(s) Then
                                ParaValue = FastFilters(j2).ValueEditor
                                FilterField = FastFilters(j2).DataType
                                k = GetValue(ParaValue)
                                Select Case FilterField
                                    Case EasyFC.FieldType.Numeric, EasyFC.FieldType.Boolean
                                    Case EasyFC.FieldType.Date
                                        If k = "" Then k = EasyUser.GetServerDate
                                        k = "CDate(""" & Format(CDate(k), "yyyy-MM-dd") & """)"
                                    Case Else
                                        k = """" & EasyFC.ExprEncode(k) & """"
                                End Select
                                Expr = Strings.Left(Expr, i - 1) & k & Mid(Expr, i + Len(s))
                                Exit For
                            End If
                        Next
                        ' The loop variable only reaches Length when no filter matched. In that
                        ' case the token is taken as a system variable and replaced by its value.
                        If j2 = FastFilters.Length Then
                            k = GetSysVariableValue(CnnMain, s, True, EasyFC.FieldType.String)
                            Expr = Strings.Left(Expr, i - 1) & k & Mid(Expr, i + Len(s))
                        End If
                End Select
            End If
            ' The search resumes just after this "@". Inserted date literals contain no "@", so
            ' they are never scanned again.
            i = InStr(i + 1, Expr, "@")
        Loop
        i = InStr(Expr, "[")
        Do While i > 0
            j = InStr(i + 1, Expr, "]")
            ' References are read up to the next "]". For example, "[1]+1", where the filter with
            ' Index 0 is numeric with value 5, becomes "5+1".
            s = Mid(Expr, i + 1, j - i - 1)
            ParaValue = Nothing
            If Trim(Str(Val(s))) = s Then
                s = Val(s) - 1
                For j2 = 0 To FastFilters.Length - 1
                    If FastFilters(j2).Index = s Then
                        ParaValue = FastFilters(j2).ValueEditor
                        FilterField = FastFilters(j2).DataType
                        Exit For
                    End If
                Next
            Else
                For j2 = 0 To FastFilters.Length - 1
                    If LCase(FastFilters(j2).ParaName) = LCase(s) Then
                        ParaValue = FastFilters(j2).ValueEditor
                        FilterField = FastFilters(j2).DataType
                        Exit For
                    End If
                Next
            End If
            If Not ParaValue Is Nothing Then
                k = GetValue(ParaValue)
                Select Case FilterField
                    Case EasyFC.FieldType.Numeric, EasyFC.FieldType.Boolean
                    Case EasyFC.FieldType.Date
                        If k = "" Then k = EasyUser.GetServerDate
                        k = "CDate(""" & Format(CDate(k), "yyyy-MM-dd") & """)"
                    Case Else
                        k = """" & EasyFC.ExprEncode(k) & """"
                End Select
                Expr = Strings.Left(Expr, i - 1) & k & Mid(Expr, j + 1)
                ' After a replacement the search continues past the inserted text. An unmatched
                ' reference is left in place and skipped.
                i = InStr(i + Len(k) + 1, Expr, "[")
            Else
                i = InStr(i + 1, Expr, "[")
            End If
        Loop
        GetExprValue = EasyFC.Evaluate(Expr)
    End Function

    ''' <summary>
    ''' Sets an editor found by a button script: combos through SelectedValue, and every other
    ''' editor through Value. NumericUpDown range errors are ignored.
    ''' </summary>
    Private Sub SetValue(ByVal Editor As Object, ByVal Value As Object)
        Select Case True
            Case TypeOf Editor Is Input.ComboBox
                Editor.SelectedValue = Value
            Case TypeOf Editor Is Input.EasyTextBox
                Editor.Value = Value
            Case TypeOf Editor Is NumericUpDown
                Try
                    Editor.Value = Value
                Catch ex As Exception
                End Try
            Case Else
                Editor.Value = Value
        End Select
    End Sub

    ''' <summary>
    ''' Resolves an editor reference by the same rules btn_Click uses: "[n]" is Index n-1, while
    ''' "[name]" or a bare name matches ParaName case-insensitively. It returns Nothing when nothing
    ''' matches.
    ''' </summary>
    Private Function GetEditor(ByVal ParaName As String) As Object
        If Strings.Left(ParaName, 1) = "[" AndAlso Strings.Right(ParaName, 1) = "]" Then
            ParaName = Mid(ParaName, 2, Len(ParaName) - 2)
            If Trim(Str(Val(ParaName))) = ParaName Then
                ParaName = Val(ParaName) - 1
                For j2 As Short = 0 To FastFilters.Length - 1
                    If FastFilters(j2).Index = ParaName Then
                        Return FastFilters(j2).ValueEditor
                    End If
                Next
            Else
                For j2 As Short = 0 To FastFilters.Length - 1
                    If LCase(FastFilters(j2).ParaName) = LCase(ParaName) Then
                        Return FastFilters(j2).ValueEditor
                    End If
                Next
            End If
        Else
            For j2 As Short = 0 To FastFilters.Length - 1
                If LCase(FastFilters(j2).ParaName) = LCase(ParaName) Then
                    Return FastFilters(j2).ValueEditor
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Returns a combo's SelectedValue or any other editor's Value as a string, for insertion into
    ''' expressions.
    ''' </summary>
    Private Function GetValue(ByVal Editor As Object) As String
        Select Case True
            Case TypeOf Editor Is Input.ComboBox
                Return Editor.SelectedValue
            Case Else
                Return Editor.Value
        End Select
    End Function
End Class
