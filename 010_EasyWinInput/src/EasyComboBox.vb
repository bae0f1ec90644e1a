Imports System.ComponentModel

''' <summary>
''' Text box with a drop-down list of rows (EasyComboBoxDropDownForm). The rows come from
''' SourceString, either a SELECT run on Connection or "LIST:value;text|value;text...", or from a
''' DataTable given to Fill. Picking a row takes all its fields: Value is the ValueField of the row,
''' the text shown is its TextField, and Field gives any other column. Text typed by the user is
''' looked up in the rows (and with ValidationString in the database) when the editor is left or
''' Enter is pressed.
''' </summary>
Public Class EasyComboBox
    Inherits EasyInputBase

    ''' <summary>
    ''' List lets the user only pick from the list; Default also allows typing.
    ''' </summary>
    Enum ComboStyleEnum
        [Default] = 0
        List = 1
    End Enum

    ''' <summary>
    ''' The text box of the combo. ShowModalButton shows a "..." button beside it that opens the
    ''' list as well.
    ''' </summary>
    Public Class EditBox
        Inherits C1.Win.C1Input.C1TextBox

        <DefaultValue(False)> Public Property ShowModalButton() As Boolean
            Get
                Return m_ShowModalButton
            End Get
            Set(ByVal Value As Boolean)
                m_ShowModalButton = Value
                If Parent IsNot Nothing Then Parent.PerformLayout()
            End Set
        End Property
        Private m_ShowModalButton As Boolean
    End Class

    ''' <summary>
    ''' One column of the list, as written in ColumnInfo:
    ''' "Name:x;Alias:;Caption:;DataType:0;Alignment:1;Format:;Visible:True;Query:False;Filter:False;SpellSeek:False;Width:0".
    ''' </summary>
    Public Class EasyComboBoxColumn
        Public Name As String = ""
        Public [Alias] As String = ""
        Public Caption As String = ""
        Public DataType As Integer
        Public Alignment As Integer
        Public Format As String = ""
        Public Visible As Boolean = True
        Public Query As Boolean
        Public Filter As Boolean
        Public SpellSeek As Boolean
        Public Width As Integer
    End Class

    Public Class EasyComboBoxColumnCollection
        Inherits System.Collections.CollectionBase

        Public Function Add() As EasyComboBoxColumn
            Dim c As New EasyComboBoxColumn
            List.Add(c)
            Return c
        End Function

        Public Sub Remove(ByVal index As Integer)
            List.RemoveAt(index)
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As EasyComboBoxColumn
            Get
                Return DirectCast(List(index), EasyComboBoxColumn)
            End Get
        End Property

        ''' <summary>
        ''' Index of the column with this name (or alias), compared without case; -1 when there is
        ''' none, with a message unless Prompt is False.
        ''' </summary>
        Public Function IndexOf(ByVal Name As String, Optional ByVal Prompt As Boolean = True) As Integer
            For i As Integer = 0 To List.Count - 1
                If LCase(Item(i).Name) = LCase(Name) OrElse (Item(i).Alias <> "" AndAlso LCase(Item(i).Alias) = LCase(Name)) Then Return i
            Next
            If Prompt Then MsgBox("无效的列：" & Name, MsgBoxStyle.Exclamation)
            Return -1
        End Function

        ''' <summary>
        ''' Rebuilds the columns from a layout string: one tab-separated segment per column, each of
        ''' ";"-separated "Key:Value" pairs. Missing keys keep their defaults.
        ''' </summary>
        Public Sub FromString(ByVal ColumnInfo As String)
            List.Clear()
            If ColumnInfo = "" Then Exit Sub
            For Each seg As String In Split(ColumnInfo, vbTab)
                If Trim(seg) = "" Then Continue For
                Dim arrKey() As String = Split(seg, ";")
                Dim c As EasyComboBoxColumn = Add()
                c.Name = KeyValue(arrKey, "Name", "")
                c.Alias = KeyValue(arrKey, "Alias", "")
                c.Caption = KeyValue(arrKey, "Caption", "")
                c.DataType = Val(KeyValue(arrKey, "DataType", "0"))
                c.Alignment = Val(KeyValue(arrKey, "Alignment", "0"))
                c.Format = KeyValue(arrKey, "Format", "")
                c.Visible = KeyValue(arrKey, "Visible", "True") <> "False"
                c.Query = KeyValue(arrKey, "Query", "False") = "True"
                c.Filter = KeyValue(arrKey, "Filter", "False") = "True"
                c.SpellSeek = KeyValue(arrKey, "SpellSeek", "False") = "True"
                c.Width = Val(KeyValue(arrKey, "Width", "0"))
            Next
        End Sub

        Private Shared Function KeyValue(ByVal arrKey() As String, ByVal Key As String, ByVal DefaultValue As String) As String
            For Each s As String In arrKey
                If LCase(Strings.Left(s, Len(Key) + 1)) = LCase(Key) & ":" Then Return Mid(s, Len(Key) + 2)
            Next
            Return DefaultValue
        End Function

        Public Overrides Function ToString() As String
            Dim sb As New System.Text.StringBuilder
            For i As Integer = 0 To List.Count - 1
                With Item(i)
                    If i > 0 Then sb.Append(vbTab)
                    sb.Append("Name:" & .Name & ";Alias:" & .Alias & ";Caption:" & .Caption & ";DataType:" & .DataType & _
                              ";Alignment:" & .Alignment & ";Format:" & .Format & ";Visible:" & .Visible & ";Query:" & .Query & _
                              ";Filter:" & .Filter & ";SpellSeek:" & .SpellSeek & ";Width:" & .Width)
                End With
            Next
            Return sb.ToString
        End Function
    End Class

    Private WithEvents m_TextBox As New EditBox
    Private WithEvents m_Button As New System.Windows.Forms.Button
    Private WithEvents m_ModalButton As New System.Windows.Forms.Button
    Private WithEvents m_DropDown As EasyComboBoxDropDownForm
    Private m_Cols As New EasyComboBoxColumnCollection
    Private m_Data As DataTable
    Private m_Fields As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    Private m_DroppedDown As Boolean
    Private m_DropDownCancelled As Boolean
    Private m_SettingText As Boolean

    Public Sub New()
        MyBase.New()
        m_Button.Text = "▼"
        m_Button.TabStop = False
        m_Button.FlatStyle = FlatStyle.Flat
        m_Button.FlatAppearance.BorderSize = 0
        m_ModalButton.Text = "..."
        m_ModalButton.TabStop = False
        m_ModalButton.FlatStyle = FlatStyle.Flat
        m_ModalButton.FlatAppearance.BorderSize = 0
        m_ModalButton.Visible = False
        Me.Controls.Add(m_Button)
        Me.Controls.Add(m_ModalButton)
        SetEditor(m_TextBox)
        ' A new combo has three columns (value, filter and display field), which its callers name.
        For i As Integer = 1 To 3 : m_Cols.Add() : Next
    End Sub

#Region "属性"
    <Browsable(False)> Public ReadOnly Property TextBox() As EditBox
        Get
            Return m_TextBox
        End Get
    End Property

    <Browsable(False)> Public Property Connection() As EasyDBConnection
        Get
            Return m_Connection
        End Get
        Set(ByVal Value As EasyDBConnection)
            If Not (m_Connection Is Value) Then
                m_Connection = Value
                If LCase(Strings.Left(Trim(m_SourceString), 5)) <> "list:" Then m_DataLoaded = False
            End If
        End Set
    End Property
    Private m_Connection As EasyDBConnection

    ''' <summary>
    ''' A SELECT statement run on Connection, or LIST:value;text|value;text... The rows are read
    ''' when they are first needed or by Fill.
    ''' </summary>
    <Editor(GetType(StringEditor), GetType(System.Drawing.Design.UITypeEditor)), DefaultValue(GetType([Object]), Nothing)> Public Property SourceString() As String
        Get
            Return m_SourceString
        End Get
        Set(ByVal Value As String)
            If m_SourceString <> Value Then
                m_SourceString = Value
                m_DataLoaded = False
            End If
        End Set
    End Property
    Private m_SourceString As String

    <DefaultValue(GetType([Object]), Nothing)> Public Property TextField() As String
        Get
            Return m_TextField
        End Get
        Set(ByVal Value As String)
            m_TextField = Value
        End Set
    End Property
    Private m_TextField As String

    <DefaultValue(GetType([Object]), Nothing)> Public Property ValueField() As String
        Get
            Return m_ValueField
        End Get
        Set(ByVal Value As String)
            m_ValueField = Value
        End Set
    End Property
    Private m_ValueField As String

    ''' <summary>
    ''' The columns of the list as one string (see EasyComboBoxColumnCollection.FromString).
    ''' </summary>
    <DefaultValue("")> Public Property ColumnInfo() As String
        Get
            Return m_Cols.ToString
        End Get
        Set(ByVal Value As String)
            m_Cols.FromString(Value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public ReadOnly Property Cols() As EasyComboBoxColumnCollection
        Get
            Return m_Cols
        End Get
    End Property

    ''' <summary>
    ''' A field of the current row by column name (or ColumnInfo alias).
    ''' </summary>
    <Browsable(False)> Public Property Field(ByVal Name As String) As Object
        Get
            If m_Fields.ContainsKey(Name) Then Return m_Fields(Name)
            Dim i As Integer = m_Cols.IndexOf(Name, False)
            If i >= 0 AndAlso m_Fields.ContainsKey(m_Cols(i).Name) Then Return m_Fields(m_Cols(i).Name)
            Return Nothing
        End Get
        Set(ByVal Value As Object)
            m_Fields(Name) = Value
        End Set
    End Property

    ''' <summary>
    ''' A field of the current row by its index in Cols. Setting fields one by one and then calling
    ''' Refresh shows a row that is not in the list (as DataWindow does when it reads a record).
    ''' </summary>
    <Browsable(False)> Public Property Field(ByVal Index As Integer) As Object
        Get
            Return Field(m_Cols(Index).Name)
        End Get
        Set(ByVal Value As Object)
            m_Fields(m_Cols(Index).Name) = Value
        End Set
    End Property

    <DefaultValue(GetType(ComboStyleEnum), "Default")> Public Property ComboStyle() As ComboStyleEnum
        Get
            Return m_ComboStyle
        End Get
        Set(ByVal Value As ComboStyleEnum)
            m_ComboStyle = Value
        End Set
    End Property
    Private m_ComboStyle As ComboStyleEnum = ComboStyleEnum.Default

    <DefaultValue(GetType(DropDownArrowEnum), "Default")> Public Property DropDownArrow() As DropDownArrowEnum
        Get
            Return m_DropDownArrow
        End Get
        Set(ByVal Value As DropDownArrowEnum)
            m_DropDownArrow = Value
            PerformLayout()
        End Set
    End Property
    Private m_DropDownArrow As DropDownArrowEnum = DropDownArrowEnum.Default

    <DefaultValue(GetType(OpenDropDownStyleEnum), "Default")> Public Property OpenDropDownStyle() As OpenDropDownStyleEnum
        Get
            Return m_OpenDropDownStyle
        End Get
        Set(ByVal Value As OpenDropDownStyleEnum)
            m_OpenDropDownStyle = Value
        End Set
    End Property
    Private m_OpenDropDownStyle As OpenDropDownStyleEnum = OpenDropDownStyleEnum.Default

    ''' <summary>
    ''' With True the list is as wide as its columns need, not only as wide as the box.
    ''' </summary>
    <DefaultValue(False)> Public Property AutoDropListWidth() As Boolean
        Get
            Return m_AutoDropListWidth
        End Get
        Set(ByVal Value As Boolean)
            m_AutoDropListWidth = Value
        End Set
    End Property
    Private m_AutoDropListWidth As Boolean

    <DefaultValue(False)> Public Property AutoRowsHeight() As Boolean
        Get
            Return m_AutoRowsHeight
        End Get
        Set(ByVal Value As Boolean)
            m_AutoRowsHeight = Value
        End Set
    End Property
    Private m_AutoRowsHeight As Boolean

    <DefaultValue(False)> Public Property MultiLine() As Boolean
        Get
            Return m_TextBox.Multiline
        End Get
        Set(ByVal Value As Boolean)
            m_TextBox.Multiline = Value
            PerformLayout()
        End Set
    End Property

    ''' <summary>
    ''' With True, typed text that matches no row is an error (DataError); with False it is taken
    ''' as the value itself.
    ''' </summary>
    <DefaultValue(True)> Public Property Validation() As Boolean
        Get
            Return m_Validation
        End Get
        Set(ByVal Value As Boolean)
            m_Validation = Value
        End Set
    End Property
    Private m_Validation As Boolean = True

    ''' <summary>
    ''' A SELECT with '@' where the typed text goes, run when the text matches no row of the list;
    ''' a row it returns is taken as the picked row.
    ''' </summary>
    <DefaultValue(GetType([Object]), Nothing)> Public Property ValidationString() As String
        Get
            Return m_ValidationString
        End Get
        Set(ByVal Value As String)
            m_ValidationString = Value
        End Set
    End Property
    Private m_ValidationString As String

    ''' <summary>
    ''' Shown when typed text is rejected; with none the rejection is silent.
    ''' </summary>
    <DefaultValue(GetType([Object]), Nothing)> Public Property ValidationMessage() As String
        Get
            Return m_ValidationMessage
        End Get
        Set(ByVal Value As String)
            m_ValidationMessage = Value
        End Set
    End Property
    Private m_ValidationMessage As String

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public ReadOnly Property DataError() As Boolean
        Get
            Return m_DataError
        End Get
    End Property
    Private m_DataError As Boolean

    ''' <summary>
    ''' True while the text shown was typed by the user and not yet looked up.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public ReadOnly Property UserInputed() As Boolean
        Get
            Return m_UserInputed
        End Get
    End Property
    Private m_UserInputed As Boolean

    ''' <summary>
    ''' True while the value shown was taken from the data: not typed and left unlooked-up, and not
    ''' refused by the lookup.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public ReadOnly Property DataValidated() As Boolean
        Get
            Return Not m_UserInputed AndAlso Not m_DataError
        End Get
    End Property

    Public Sub ResetDataValidated()
        m_UserInputed = False
        m_DataError = False
    End Sub

    ''' <summary>
    ''' False makes the list be read again when it is next needed.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Property DataLoaded() As Boolean
        Get
            Return m_DataLoaded
        End Get
        Set(ByVal Value As Boolean)
            m_DataLoaded = Value
        End Set
    End Property
    Private m_DataLoaded As Boolean

    Public Overrides Property [ReadOnly]() As Boolean
        Get
            Return MyBase.ReadOnly
        End Get
        Set(ByVal Value As Boolean)
            MyBase.ReadOnly = Value
            m_TextBox.ReadOnly = Value
            m_Button.Enabled = Not Value
            m_ModalButton.Enabled = Not Value
        End Set
    End Property

    <DefaultValue(GetType([Object]), Nothing), EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> Public Property DB_DisplayField() As String
        Get
            Return m_DB_DisplayField
        End Get
        Set(ByVal Value As String)
            m_DB_DisplayField = Value
        End Set
    End Property
    Private m_DB_DisplayField As String

    <DefaultValue(GetType([Object]), Nothing), EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> Public Property DB_AttachFilter() As String
        Get
            Return m_DB_AttachFilter
        End Get
        Set(ByVal Value As String)
            m_DB_AttachFilter = Value
        End Set
    End Property
    Private m_DB_AttachFilter As String

    <DefaultValue(GetType([Object]), Nothing), EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> Public Property DB_TempAttachFilter() As String
        Get
            Return m_DB_TempAttachFilter
        End Get
        Set(ByVal Value As String)
            m_DB_TempAttachFilter = Value
        End Set
    End Property
    Private m_DB_TempAttachFilter As String

    <DefaultValue(GetType([Object]), Nothing), EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> Public Property DB_DynFixedAttachFilter() As String
        Get
            Return m_DB_DynFixedAttachFilter
        End Get
        Set(ByVal Value As String)
            m_DB_DynFixedAttachFilter = Value
        End Set
    End Property
    Private m_DB_DynFixedAttachFilter As String

    <DefaultValue(GetType([Object]), Nothing), EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> Public Property DB_DynTempAttachFilter() As String
        Get
            Return m_DB_DynTempAttachFilter
        End Get
        Set(ByVal Value As String)
            m_DB_DynTempAttachFilter = Value
        End Set
    End Property
    Private m_DB_DynTempAttachFilter As String

    <DefaultValue(GetType([Object]), Nothing), EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> Public Property DB_SourceString() As String
        Get
            Return m_DB_SourceString
        End Get
        Set(ByVal Value As String)
            m_DB_SourceString = Value
        End Set
    End Property
    Private m_DB_SourceString As String

    ''' <summary>
    ''' With True, DataWindow reads the list again (ReloadDropList) each time it changes the edit
    ''' mode.
    ''' </summary>
    <DefaultValue(False), EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> Public Property DB_AutoReloadData() As Boolean
        Get
            Return m_DB_AutoReloadData
        End Get
        Set(ByVal Value As Boolean)
            m_DB_AutoReloadData = Value
        End Set
    End Property
    Private m_DB_AutoReloadData As Boolean
#End Region

#Region "数据"
    ''' <summary>
    ''' Reads the rows from SourceString now.
    ''' </summary>
    Public Sub Fill()
        Dim s As String = Trim(m_SourceString)
        If LCase(Strings.Left(s, 5)) = "list:" Then
            Fill(ListTable(Mid(s, 6)))
        ElseIf s <> "" AndAlso m_Connection IsNot Nothing Then
            Fill(m_Connection.GetDataTable(s))
        Else
            m_Data = Nothing
            m_DataLoaded = True
        End If
    End Sub

    ''' <summary>
    ''' Takes these rows as the list.
    ''' </summary>
    Public Sub Fill(ByVal Table As DataTable)
        m_Data = Table
        m_DataLoaded = True
        ' The fields of the current row are refreshed from the new rows when the value is in them.
        Dim v As Object = GetValue()
        If Not SameValue(v, Nothing) Then
            Dim r As DataRow = FindRow(ValueColumn, v)
            If r IsNot Nothing Then TakeRow(r)
        End If
    End Sub

    Public Sub ReloadDropList()
        Fill()
    End Sub

    Private Sub EnsureLoaded()
        If Not m_DataLoaded Then
            Try
                Fill()
            Catch ex As Exception
                m_Data = Nothing
                m_DataLoaded = True
                MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The rows of a LIST: source. An entry without ";" is its own value and text.
    ''' </summary>
    Private Function ListTable(ByVal List As String) As DataTable
        Dim dt As New DataTable
        Dim vCol As String = IIf(m_ValueField <> "", m_ValueField, "Value")
        Dim tCol As String = IIf(m_TextField <> "", m_TextField, "Text")
        dt.Columns.Add(vCol, GetType(String))
        If LCase(tCol) <> LCase(vCol) Then dt.Columns.Add(tCol, GetType(String))
        For Each entry As String In Split(List, "|")
            Dim ary() As String = Split(entry, ";")
            Dim r As DataRow = dt.NewRow
            r(vCol) = ary(0)
            If LCase(tCol) <> LCase(vCol) Then r(tCol) = If(UBound(ary) = 0, ary(0), ary(1))
            dt.Rows.Add(r)
        Next
        Return dt
    End Function

    Private ReadOnly Property ValueColumn() As String
        Get
            If m_ValueField <> "" Then Return m_ValueField
            ' Without a value field the first column of ColumnInfo holds the value, as the combos' columns are named (value, text, display).
            If m_Data IsNot Nothing AndAlso m_Cols.Count > 0 AndAlso m_Data.Columns.Contains(m_Cols(0).Name) Then Return m_Cols(0).Name
            If m_Data IsNot Nothing AndAlso m_Data.Columns.Count > 0 Then Return m_Data.Columns(0).ColumnName
            Return ""
        End Get
    End Property

    Private ReadOnly Property TextColumn() As String
        Get
            If m_TextField <> "" Then Return m_TextField
            If m_Data IsNot Nothing AndAlso m_Cols.Count > 1 AndAlso m_Data.Columns.Contains(m_Cols(1).Name) Then Return m_Cols(1).Name
            If m_Data IsNot Nothing AndAlso m_Data.Columns.Count > 1 Then Return m_Data.Columns(1).ColumnName
            Return ValueColumn
        End Get
    End Property

    ''' <summary>
    ''' The first row whose column holds this value (compared as text, without case); Nothing when
    ''' there is none.
    ''' </summary>
    Private Function FindRow(ByVal ColumnName As String, ByVal Value As Object) As DataRow
        If m_Data Is Nothing OrElse ColumnName = "" OrElse Not m_Data.Columns.Contains(ColumnName) Then Return Nothing
        Dim s As String = CStr(EasyFC.IsNull(Value, ""))
        For Each r As DataRow In m_Data.Rows
            If r.RowState = DataRowState.Deleted Then Continue For
            If LCase(CStr(EasyFC.IsNull(r(ColumnName), ""))) = LCase(s) Then Return r
        Next
        Return Nothing
    End Function

    Private Sub TakeRow(ByVal Row As DataRow)
        m_Fields.Clear()
        For Each c As DataColumn In Row.Table.Columns
            m_Fields(c.ColumnName) = Row(c)
        Next
        ShowFieldText()
    End Sub

    Private Sub ShowFieldText()
        m_SettingText = True
        Try
            Dim t As Object = Nothing
            If m_Fields.ContainsKey(TextColumn) Then t = m_Fields(TextColumn) Else If m_Fields.ContainsKey(ValueColumn) Then t = m_Fields(ValueColumn)
            m_TextBox.Text = FormatText(t)
        Finally
            m_SettingText = False
        End Try
        m_UserInputed = False
        m_DataError = False
    End Sub

    Private Function FormatText(ByVal v As Object) As String
        If v Is Nothing OrElse IsDBNull(v) Then Return ""
        If Format <> "" AndAlso (TypeOf v Is Date OrElse IsNumeric(v)) Then Return Microsoft.VisualBasic.Format(v, Format)
        Return CStr(v)
    End Function

    Protected Overrides Function GetValue() As Object
        ' Without a list the text is the value; a list not read yet has no row picked.
        If ValueColumn = "" AndAlso Trim(m_SourceString) = "" Then Return m_TextBox.Text
        If m_Fields.ContainsKey(ValueColumn) Then Return m_Fields(ValueColumn)
        Return Nothing
    End Function

    Protected Overrides Sub SetValue(ByVal NewValue As Object)
        m_Fields.Clear()
        If Not SameValue(NewValue, Nothing) Then
            EnsureLoaded()
            Dim r As DataRow = FindRow(ValueColumn, NewValue)
            If r IsNot Nothing Then
                TakeRow(r)
                Exit Sub
            End If
            m_Fields(ValueColumn) = NewValue
        End If
        ShowFieldText()
    End Sub

    ''' <summary>
    ''' Text set by code (as a grid does when it opens the combo on a cell) is not user input: the
    ''' row with this text is taken without events, or the text alone when no row has it.
    ''' </summary>
    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            If m_TextBox Is Nothing Then
                MyBase.Text = Value
                Exit Property
            End If
            Dim r As DataRow = Nothing
            If Value <> "" Then
                EnsureLoaded()
                r = FindRow(TextColumn, Value)
            End If
            If r IsNot Nothing Then
                TakeRow(r)
            Else
                m_Fields.Clear()
                If Value <> "" Then
                    m_Fields(TextColumn) = Value
                    If Not m_Validation Then m_Fields(ValueColumn) = Value
                End If
                m_SettingText = True
                m_TextBox.Text = Value
                m_SettingText = False
                m_UserInputed = False
                m_DataError = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' Shows the text of the fields set through Field, then repaints.
    ''' </summary>
    Public Overrides Sub Refresh()
        ShowFieldText()
        MyBase.Refresh()
    End Sub

    ''' <summary>
    ''' A list that does not have the focus (a click opened it and the box kept the focus, as a data
    ''' window's StartEditing does) closes without a pick, so that the typed text is looked up.
    ''' </summary>
    Public Overrides Sub FinishEditing()
        If m_DroppedDown AndAlso Not m_DropDown.ContainsFocus Then
            m_DroppedDown = False
            m_DropDown.Hide()
        End If
        If Not m_DroppedDown Then ResolveTypedText()
    End Sub

    ''' <summary>
    ''' Looks up the typed text: a row whose text or value equals it, else a row returned by
    ''' ValidationString. Without a match the text becomes the value when Validation is off, and is
    ''' an error otherwise (the previous value is shown again).
    ''' </summary>
    Private Sub ResolveTypedText()
        If Not m_UserInputed Then Exit Sub
        Dim OldFields As New Dictionary(Of String, Object)(m_Fields, StringComparer.OrdinalIgnoreCase)
        Dim OldValue As Object = GetValue()
        Dim s As String = m_TextBox.Text
        If s = "" Then
            m_Fields.Clear()
            ShowFieldText()
        Else
            EnsureLoaded()
            Dim r As DataRow = FindRow(TextColumn, s)
            If r Is Nothing Then r = FindRow(ValueColumn, s)
            If r Is Nothing Then r = ValidationRow(s)
            If r IsNot Nothing Then
                TakeRow(r)
            ElseIf Not m_Validation Then
                m_Fields.Clear()
                m_Fields(ValueColumn) = s
                If TextColumn <> ValueColumn Then m_Fields(TextColumn) = s
                ShowFieldText()
            Else
                If m_ValidationMessage <> "" Then MsgBox(m_ValidationMessage, MsgBoxStyle.Exclamation)
                m_Fields = OldFields
                ShowFieldText()
                m_DataError = True
                Exit Sub
            End If
        End If
        If Not CommitUserValue(OldValue, GetValue()) Then
            m_Fields = OldFields
            ShowFieldText()
        End If
    End Sub

    Private Function ValidationRow(ByVal s As String) As DataRow
        If Trim(m_ValidationString) = "" OrElse m_Connection Is Nothing Then Return Nothing
        If InStr(m_ValidationString, "'@'") = 0 Then Return Nothing
        Dim dt As DataTable
        Dim par As Object = m_Connection.NewParameter("@EasyComboBoxText", s, SqlDbType.NVarChar)
        m_Connection.Command.Parameters.Add(par)
        Try
            dt = m_Connection.GetDataTable(Replace(m_ValidationString, "'@'", "@EasyComboBoxText"))
        Catch ex As Exception
            Return Nothing
        Finally
            m_Connection.Command.Parameters.Clear()
        End Try
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing
        Return dt.Rows(0)
    End Function
#End Region

#Region "下拉列表"
    Public Overrides Sub OpenDropDown()
        If m_DroppedDown OrElse Me.ReadOnly OrElse Not Me.Enabled Then Exit Sub
        EnsureLoaded()
        If m_DropDown Is Nothing OrElse m_DropDown.IsDisposed Then
            m_DropDown = New EasyComboBoxDropDownForm
            m_DropDown.FormBorderStyle = FormBorderStyle.None
            m_DropDown.ShowInTaskbar = False
            m_DropDown.StartPosition = FormStartPosition.Manual
            m_DropDown.KeyPreview = True
        End If
        FillDropDownGrid()
        With m_DropDown.FlexGrid1
            ' The row of the current value is selected, else none.
            .Row = -1
            If m_Data IsNot Nothing AndAlso Not SameValue(GetValue(), Nothing) Then
                Dim r As DataRow = FindRow(ValueColumn, GetValue())
                If r IsNot Nothing Then .Row = m_Data.Rows.IndexOf(r) + .Rows.Fixed
            End If
        End With
        Dim w As Integer = m_TextBox.Width + IIf(m_Button.Visible, m_Button.Width, 0)
        If m_AutoDropListWidth Then
            Dim cw As Integer = 4
            For i As Integer = 0 To m_DropDown.FlexGrid1.Cols.Count - 1
                If m_DropDown.FlexGrid1.Cols(i).Visible Then cw += m_DropDown.FlexGrid1.Cols(i).Width
            Next
            w = Math.Max(w, cw)
        End If
        Dim rowH As Integer = m_DropDown.FlexGrid1.Rows.DefaultSize
        If rowH <= 0 Then rowH = 18
        Dim n As Integer = Math.Min(Math.Max(m_DropDown.FlexGrid1.Rows.Count, 2), 11)
        m_DropDown.ClientSize = New Size(Math.Max(w, 60), n * rowH + 4)
        m_DropDown.Location = m_TextBox.PointToScreen(New Point(0, m_TextBox.Height))
        m_DropDownCancelled = False
        m_DroppedDown = True
        Dim owner As Form = Me.FindForm()
        If owner IsNot Nothing AndAlso m_DropDown.Owner Is Nothing Then m_DropDown.Owner = owner
        m_DropDown.Show()
        m_DropDown.FlexGrid1.Focus()
    End Sub

    Private Sub CloseDropDown()
        If Not m_DroppedDown Then Exit Sub
        m_DropDownCancelled = True
        m_DropDown.Hide()
    End Sub

    ''' <summary>
    ''' Puts the rows into the grid of the drop-down: a caption row, then one row per data row; the
    ''' columns are those of ColumnInfo, or all columns of the rows when it names none.
    ''' </summary>
    Private Function FillDropDownGrid() As String()
        Dim names As New List(Of String)
        Dim captions As New List(Of String)
        Dim widths As New List(Of Integer)
        Dim visible As New List(Of Boolean)
        If m_Data IsNot Nothing Then
            If m_Cols.Count > 0 Then
                For i As Integer = 0 To m_Cols.Count - 1
                    If m_Data.Columns.Contains(m_Cols(i).Name) Then
                        names.Add(m_Cols(i).Name)
                        captions.Add(IIf(m_Cols(i).Caption <> "", m_Cols(i).Caption, m_Cols(i).Name))
                        widths.Add(IIf(m_Cols(i).Width > 0, m_Cols(i).Width, 100))
                        visible.Add(m_Cols(i).Visible)
                    End If
                Next
            End If
            If names.Count = 0 Then
                For Each c As DataColumn In m_Data.Columns
                    names.Add(c.ColumnName)
                    captions.Add(c.ColumnName)
                    widths.Add(100)
                    visible.Add(m_Data.Columns.Count = 1 OrElse LCase(c.ColumnName) <> LCase(ValueColumn) OrElse LCase(ValueColumn) = LCase(TextColumn))
                Next
            End If
        End If
        With m_DropDown.FlexGrid1
            .Rows.Fixed = 1
            .Cols.Fixed = 0
            .Cols.Count = Math.Max(names.Count, 1)
            .Rows.Count = 1 + If(m_Data Is Nothing, 0, m_Data.Rows.Count)
            For c As Integer = 0 To names.Count - 1
                .Cols(c).Width = widths(c)
                .Cols(c).Visible = visible(c)
                .Item(0, c) = captions(c)
            Next
            If m_Data IsNot Nothing Then
                For r As Integer = 0 To m_Data.Rows.Count - 1
                    For c As Integer = 0 To names.Count - 1
                        .Item(r + 1, c) = FormatText(m_Data.Rows(r)(names(c)))
                    Next
                Next
            End If
        End With
        Return names.ToArray
    End Function

    ''' <summary>
    ''' The drop-down closes itself when a row is clicked (EasyComboBoxDropDownForm); the row then
    ''' current is taken unless the list was closed by Escape or by leaving it.
    ''' </summary>
    Private Sub m_DropDown_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles m_DropDown.VisibleChanged
        If m_DropDown.Visible OrElse Not m_DroppedDown Then Exit Sub
        m_DroppedDown = False
        Dim r As Integer = m_DropDown.FlexGrid1.Row - m_DropDown.FlexGrid1.Rows.Fixed
        If Not m_DropDownCancelled AndAlso m_Data IsNot Nothing AndAlso r >= 0 AndAlso r < m_Data.Rows.Count Then
            PickRow(m_Data.Rows(r))
        End If
        If m_TextBox.CanFocus Then m_TextBox.Focus()
    End Sub

    Private Sub m_DropDown_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles m_DropDown.FormClosed
        If m_DroppedDown Then m_DropDown_VisibleChanged(sender, e)
    End Sub

    Private Sub m_DropDown_Deactivate(ByVal sender As Object, ByVal e As EventArgs) Handles m_DropDown.Deactivate
        If m_DroppedDown Then CloseDropDown()
    End Sub

    ''' <summary>
    ''' The form sees the keys before its grid: Enter takes the current row, Escape closes without one.
    ''' </summary>
    Private Sub m_DropDown_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles m_DropDown.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                e.Handled = True
                m_DropDownCancelled = False
                m_DropDown.Hide()
            Case Keys.Escape
                e.Handled = True
                CloseDropDown()
        End Select
    End Sub

    Private Sub PickRow(ByVal Row As DataRow)
        Dim OldFields As New Dictionary(Of String, Object)(m_Fields, StringComparer.OrdinalIgnoreCase)
        Dim OldValue As Object = GetValue()
        TakeRow(Row)
        If Not CommitUserValue(OldValue, GetValue()) Then
            m_Fields = OldFields
            ShowFieldText()
        End If
    End Sub
#End Region

#Region "编辑"
    Protected Overrides Sub LayoutEditor(ByVal Area As Rectangle)
        Dim h As Integer = IIf(m_TextBox.Multiline, Area.Height, Math.Min(m_TextBox.Height, Area.Height))
        Dim top As Integer = Area.Top + Math.Max(0, (Area.Height - h) \ 2)
        Dim bw As Integer = Math.Min(h, 18)
        Dim right As Integer = Area.Right
        m_Button.Visible = m_DropDownArrow <> DropDownArrowEnum.None
        If m_Button.Visible Then
            right -= bw
            m_Button.SetBounds(right, top, bw, h)
        End If
        m_ModalButton.Visible = m_TextBox.ShowModalButton
        If m_ModalButton.Visible Then
            right -= bw
            m_ModalButton.SetBounds(right, top, bw, h)
        End If
        m_TextBox.SetBounds(Area.Left, top, Math.Max(0, right - Area.Left), h)
    End Sub

    Private Sub m_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles m_Button.Click, m_ModalButton.Click
        If m_DroppedDown Then CloseDropDown() Else OpenDropDown()
    End Sub

    ''' <summary>
    ''' The arrow is drawn as a combo's: Mono leaves the "▼" text out of a button this narrow.
    ''' </summary>
    Private Sub m_Button_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles m_Button.Paint
        ControlPaint.DrawComboButton(e.Graphics, m_Button.ClientRectangle, ButtonState.Flat)
    End Sub

    Private Sub m_TextBox_Click(ByVal sender As Object, ByVal e As EventArgs) Handles m_TextBox.Click
        If m_OpenDropDownStyle <> OpenDropDownStyleEnum.NeverAutoDropDown Then OpenDropDown()
    End Sub

    Private Sub m_TextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles m_TextBox.TextChanged
        If m_SettingText Then Exit Sub
        m_UserInputed = True
    End Sub

    Private Sub m_TextBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles m_TextBox.KeyDown
        If e.KeyCode = Keys.F4 OrElse (e.Alt AndAlso e.KeyCode = Keys.Down) Then
            OpenDropDown()
            e.Handled = True
        ElseIf m_DroppedDown AndAlso Not m_DropDown.ContainsFocus AndAlso (e.KeyCode = Keys.Down OrElse e.KeyCode = Keys.Up) Then
            ' Up and Down move on in a list that the box kept the focus from, and hand it the keys.
            With m_DropDown.FlexGrid1
                .Row = Math.Min(Math.Max(.Row + IIf(e.KeyCode = Keys.Down, 1, -1), .Rows.Fixed), .Rows.Count - 1)
                .Focus()
            End With
            e.Handled = True
        ElseIf e.KeyCode = Keys.Escape AndAlso m_DroppedDown Then
            CloseDropDown()
        ElseIf e.KeyCode = Keys.Enter Then
            FinishEditing()
        End If
    End Sub

    Private Sub m_TextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles m_TextBox.KeyPress
        ' A list-only combo takes no typing: a key opens the list instead.
        If m_ComboStyle = ComboStyleEnum.List AndAlso Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
            OpenDropDown()
        End If
    End Sub

    Private Sub m_TextBox_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles m_TextBox.Leave
        FinishEditing()
    End Sub
#End Region

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso m_DropDown IsNot Nothing Then
            m_DropDown.Dispose()
            m_DropDown = Nothing
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
