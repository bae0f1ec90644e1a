Imports System.ComponentModel

''' <summary>
''' What the input controls (EasyTextBox, EasyNumericBox, EasyDatePicker, EasyComboBox, EasyCheckBox,
''' EasyRadioButton, EasyColor, EasyDocument, EasyImage) share: a caption label beside or above one
''' editor control, the DB_* settings that DataWindow and the designer write and read, Value with
''' its BeforeValueChanged/ValueChanged events, and the key, mouse and text events of the editor,
''' which are raised again by the control itself so that handlers attached to it see them.
''' </summary>
<EditorBrowsable(EditorBrowsableState.Never)> _
Public MustInherit Class EasyInputBase
    Inherits System.Windows.Forms.UserControl

#Region "枚举"
    ''' <summary>
    ''' Numbered like EasyFC.FieldType and EasyGrid.Column.FieldTypeEnum, so the stored FDataType
    ''' and EasyFC.GetMark work with it.
    ''' </summary>
    Enum FieldTypeEnum
        ''' <summary>
        ''' The numbering starts at 1, so a FieldTypeEnum holding 0 matches no member; m_DataType
        ''' starts at String, so a new control never holds 0.
        ''' </summary>
        [String] = 1
        Numeric = 2
        [Date] = 3
        [Boolean] = 4
    End Enum

    ''' <summary>
    ''' Left puts the caption before the editor, taking the width that LabelExtent measures. Top
    ''' puts it above the editor, taking the measured height instead.
    ''' </summary>
    Enum LabelAlignEnum
        Left = 0
        Top = 1
    End Enum

    ''' <summary>
    ''' The first three are numbered like System.Windows.Forms.BorderStyle; FixedBottomLine draws only
    ''' a line under the editor.
    ''' </summary>
    Enum BorderStyleEnum
        ''' <summary>
        ''' ApplyBorderStyle gives the editor no border both for None and for FixedBottomLine. In
        ''' the FixedBottomLine case OnPaint draws the line itself, under the area that EditorArea
        ''' leaves.
        ''' </summary>
        None = 0
        FixedSingle = 1
        Fixed3D = 2
        FixedBottomLine = 3
    End Enum

    Enum DropDownArrowEnum
        [Default] = 0
        Show = 1
        None = 2
    End Enum

    ''' <summary>
    ''' Default opens the drop-down when the editor is clicked into; NeverAutoDropDown only by the
    ''' arrow button or F4.
    ''' </summary>
    Enum OpenDropDownStyleEnum
        NeverAutoDropDown = 0
        [Default] = 1
    End Enum
#End Region

#Region "事件"
    ''' <summary>
    ''' Raised only from OnValueChanged. That is reached from the Value setter, when
    ''' RaiseValueChanged is True and the value really changed, and from CommitUserValue once
    ''' BeforeValueChanged was not cancelled.
    ''' </summary>
    Public Event ValueChanged(ByVal sender As Object, ByVal e As ValueChangedEventArgs)
    ''' <summary>
    ''' Raised only by CommitUserValue, so only user edits can be cancelled. Setting Value in code
    ''' never raises it.
    ''' </summary>
    Public Event BeforeValueChanged(ByVal sender As Object, ByVal e As BeforeValueChangedEventArgs)
#End Region

    ''' <summary>
    ''' Created with the control but kept hidden until OnLayout finds a caption with a non-zero
    ''' extent.
    ''' </summary>
    Private WithEvents m_Label As New System.Windows.Forms.Label
    ''' <summary>
    ''' Nothing until a subclass calls SetEditor. The members that use it test for Nothing or for
    ''' its type first, because properties can be set and layout can run before that call.
    ''' </summary>
    Private m_Editor As System.Windows.Forms.Control
    ''' <summary>
    ''' Guards against re-entry: the SetBounds calls inside OnLayout can make this control lay out
    ''' again, and the nested call then exits at once.
    ''' </summary>
    Private m_Layouting As Boolean

    Public Sub New()
        MyBase.New()
        ' AutoSize is off because OnLayout sets the label's bounds itself from
        ' TextRenderer.MeasureText.
        m_Label.AutoSize = False
        m_Label.TextAlign = ContentAlignment.MiddleLeft
        m_Label.Visible = False
        Me.Controls.Add(m_Label)
        ' Setting the size can raise a layout here, but OnLayout exits while m_Editor is still
        ' Nothing.
        Me.Size = New Size(150, 21)
    End Sub

    ''' <summary>
    ''' Called once by each control from its constructor with the control that does the editing.
    ''' Its events are passed on as this control's own.
    ''' </summary>
    Protected Sub SetEditor(ByVal Editor As System.Windows.Forms.Control)
        ' Stored before Controls.Add, so that any layout caused by adding the child already finds
        ' the editor.
        m_Editor = Editor
        Me.Controls.Add(Editor)
        ' Each handler calls the matching On… method of this control with the editor's own event
        ' args. Handlers attached to this control therefore run with Me as sender and can change
        ' those args.
        AddHandler Editor.PreviewKeyDown, AddressOf Editor_PreviewKeyDown
        AddHandler Editor.KeyDown, AddressOf Editor_KeyDown
        AddHandler Editor.KeyPress, AddressOf Editor_KeyPress
        AddHandler Editor.KeyUp, AddressOf Editor_KeyUp
        AddHandler Editor.Click, AddressOf Editor_Click
        AddHandler Editor.DoubleClick, AddressOf Editor_DoubleClick
        AddHandler Editor.MouseDown, AddressOf Editor_MouseDown
        AddHandler Editor.MouseUp, AddressOf Editor_MouseUp
        AddHandler Editor.TextChanged, AddressOf Editor_TextChanged
        ' Layouts before this call exited early for lack of an editor, so the editor and caption
        ' are placed here for the first time.
        PerformLayout()
    End Sub

    ''' <summary>
    ''' For subclasses. It returns Nothing before SetEditor has run.
    ''' </summary>
    Protected ReadOnly Property Editor() As System.Windows.Forms.Control
        Get
            Return m_Editor
        End Get
    End Property

#Region "编辑控件事件转发"
    ' A handler that takes Tab or Enter as an input key (a grid cell editor) marks the editor's own event args.
    Private Sub Editor_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs)
        OnPreviewKeyDown(e)
    End Sub
    Private Sub Editor_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' The same KeyEventArgs object is passed on, so Handled or SuppressKeyPress set by a
        ' handler of this control acts on the editor's key.
        OnKeyDown(e)
    End Sub
    Private Sub Editor_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Setting Handled in a KeyPress handler on this control keeps the character out of the
        ' editor, because the editor's own args are passed on.
        OnKeyPress(e)
    End Sub
    Private Sub Editor_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        OnKeyUp(e)
    End Sub
    Private Sub Editor_Click(ByVal sender As Object, ByVal e As EventArgs)
        OnClick(e)
    End Sub
    Private Sub Editor_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        OnDoubleClick(e)
    End Sub
    Private Sub Editor_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The args are passed unchanged, so X and Y are in the editor's client coordinates, not
        ' this control's.
        OnMouseDown(e)
    End Sub
    Private Sub Editor_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        OnMouseUp(e)
    End Sub
    Private Sub Editor_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Text reads the editor's text, so forwarding this event keeps TextChanged in step with
        ' Text.
        OnTextChanged(e)
    End Sub
#End Region

#Region "值"
    ''' <summary>
    ''' The edited value. Setting it with RaiseValueChanged False (as DataWindow does when it loads a
    ''' record) changes it without raising ValueChanged.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Value(Optional ByVal RaiseValueChanged As Boolean = True) As Object
        Get
            ' Each subclass turns the state of its editor into the value.
            Return GetValue()
        End Get
        Set(ByVal NewValue As Object)
            ' Read before SetValue so that the comparison and the event args can show the value as
            ' it was.
            Dim OldValue As Object = GetValue()
            SetValue(NewValue)
            ' Compares against GetValue() after SetValue, not against NewValue, so the event
            ' reports the value the control really took. Example: the value is Nothing and "" is
            ' set; SameValue treats these as equal, so no event is raised. This path never sets
            ' DataModified.
            If RaiseValueChanged AndAlso Not SameValue(OldValue, GetValue()) Then
                OnValueChanged(New ValueChangedEventArgs(OldValue, GetValue()))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Called up to three times in one Value set: before SetValue, for the comparison, and for the
    ''' event args.
    ''' </summary>
    Protected MustOverride Function GetValue() As Object
    Protected MustOverride Sub SetValue(ByVal NewValue As Object)

    ''' <summary>
    ''' Treats Nothing, DBNull and "" as one empty value, then compares by Equals, then by CStr
    ''' text. Example: 5 and "5" fail Equals, but CStr gives "5" for both, so they count as equal.
    ''' Arrays are compared only through Equals, so two byte arrays with the same content count as
    ''' different. A value that CStr cannot convert makes the result False.
    ''' </summary>
    Protected Shared Function SameValue(ByVal a As Object, ByVal b As Object) As Boolean
        ' With a empty, b counts as the same only if it is Nothing, DBNull or a String equal to
        ' "". The TypeOf test keeps the late-bound = away from non-strings.
        If a Is Nothing OrElse IsDBNull(a) Then Return b Is Nothing OrElse IsDBNull(b) OrElse (TypeOf b Is String AndAlso b = "")
        ' Covers the reverse case: a is not empty but b is, so only a = "" counts as the same.
        If b Is Nothing OrElse IsDBNull(b) Then Return TypeOf a Is String AndAlso a = ""
        If a.Equals(b) Then Return True
        If TypeOf a Is Array OrElse TypeOf b Is Array Then Return False
        Try
            ' CStr follows the current culture for dates and numbers. Example: 1.5D gives "1.5",
            ' which does not equal "1.50".
            Return CStr(a) = CStr(b)
        Catch ex As InvalidCastException
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Called by a control when the user has changed the value: BeforeValueChanged may cancel the
    ''' change (the control then puts the old value back), otherwise ValueChanged follows.
    ''' Returns False when cancelled.
    ''' </summary>
    Protected Function CommitUserValue(ByVal OldValue As Object, ByVal NewValue As Object) As Boolean
        ' No change means no events and no change to DataModified, and the result is True, so the
        ' caller keeps the new value.
        If SameValue(OldValue, NewValue) Then Return True
        Dim be As New BeforeValueChangedEventArgs(NewValue)
        RaiseEvent BeforeValueChanged(Me, be)
        ' Returns before DataModified is set, so a cancelled edit leaves the flag as it was.
        If be.Cancel Then Return False
        ' Only user edits set this flag. A Value set, including a DataWindow load with
        ' RaiseValueChanged False, never touches it.
        m_DataModified = True
        ' Goes through OnValueChanged, so an override sees user edits as well as Value sets.
        OnValueChanged(New ValueChangedEventArgs(OldValue, NewValue))
        Return True
    End Function

    ''' <summary>
    ''' An override must call this base method, or ValueChanged is never raised.
    ''' </summary>
    Protected Overridable Sub OnValueChanged(ByVal e As ValueChangedEventArgs)
        RaiseEvent ValueChanged(Me, e)
    End Sub

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property OriginalValue() As Object
        Get
            ' Plain storage: this class never sets it and never compares it with Value.
            Return m_OriginalValue
        End Get
        Set(ByVal Value As Object)
            m_OriginalValue = Value
        End Set
    End Property
    Private m_OriginalValue As Object

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property DataModified() As Boolean
        Get
            ' Set True by CommitUserValue and cleared only when a caller writes False.
            Return m_DataModified
        End Get
        Set(ByVal Value As Boolean)
            m_DataModified = Value
        End Set
    End Property
    Private m_DataModified As Boolean

    ''' <summary>
    ''' The designer parses the default "String" by member name. Changing DataType neither converts
    ''' nor checks the current Value here.
    ''' </summary>
    <DefaultValue(GetType(FieldTypeEnum), "String")> Public Property DataType() As FieldTypeEnum
        Get
            Return m_DataType
        End Get
        Set(ByVal Value As FieldTypeEnum)
            m_DataType = Value
        End Set
    End Property
    Private m_DataType As FieldTypeEnum = FieldTypeEnum.String

    ''' <summary>
    ''' The base only stores the flag and leaves the editor alone. Controls that honour it override
    ''' the property.
    ''' </summary>
    <DefaultValue(False)> Public Overridable Property [ReadOnly]() As Boolean
        Get
            Return m_ReadOnly
        End Get
        Set(ByVal Value As Boolean)
            m_ReadOnly = Value
        End Set
    End Property
    Private m_ReadOnly As Boolean

    <DefaultValue(GetType([Object]), Nothing)> Public Property Format() As String
        Get
            Return m_Format
        End Get
        Set(ByVal Value As String)
            ' OnFormatChanged runs on every set, even when the same format is written again.
            m_Format = Value
            OnFormatChanged()
        End Set
    End Property
    Private m_Format As String

    ''' <summary>
    ''' Empty here. Subclasses override it to show the current value in the new format.
    ''' </summary>
    Protected Overridable Sub OnFormatChanged()
    End Sub

    ''' <summary>
    ''' Puts the focus into the editor and selects its text, as a grid does when a cell starts
    ''' editing.
    ''' </summary>
    Public Overridable Sub StartEditing()
        ' Before SetEditor there is nothing to focus, so the call does nothing.
        If m_Editor Is Nothing Then Exit Sub
        m_Editor.Focus()
        ' Only text editors get their text selected; other editors just receive the focus.
        If TypeOf m_Editor Is System.Windows.Forms.TextBoxBase Then CType(m_Editor, System.Windows.Forms.TextBoxBase).SelectAll()
    End Sub

    ''' <summary>
    ''' Does nothing here. Controls with a drop-down override it.
    ''' </summary>
    Public Overridable Sub OpenDropDown()
    End Sub

    ''' <summary>
    ''' Ends the typing in the editor: the text typed becomes the value, as leaving the editor does
    ''' (a data window calls it before it saves or cancels).
    ''' </summary>
    Public Overridable Sub FinishEditing()
    End Sub
#End Region

#Region "外观"
    ''' <summary>
    ''' The caption label, for example to attach a DoubleClick handler to it.
    ''' </summary>
    <Browsable(False)> Public ReadOnly Property Label() As System.Windows.Forms.Label
        Get
            ' The same label that OnLayout positions. Any Bounds or Visible change made through
            ' this property is overwritten by the next layout.
            Return m_Label
        End Get
    End Property

    ''' <summary>
    ''' Localizable, so the designer stores it per culture in the form's resources when the form is
    ''' localized.
    ''' </summary>
    <Localizable(True), DefaultValue(GetType([Object]), Nothing)> Public Property LabelText() As String
        Get
            Return m_LabelText
        End Get
        Set(ByVal Value As String)
            m_LabelText = Value
            m_Label.Text = Value
            ' LabelExtent measures this text, so the editor area changes with it.
            PerformLayout()
        End Set
    End Property
    Private m_LabelText As String

    ''' <summary>
    ''' False makes LabelExtent return 0. The label is then hidden and the editor takes the whole
    ''' client area, while LabelText is kept.
    ''' </summary>
    <DefaultValue(True)> Public Property ShowLabel() As Boolean
        Get
            Return m_ShowLabel
        End Get
        Set(ByVal Value As Boolean)
            m_ShowLabel = Value
            PerformLayout()
        End Set
    End Property
    Private m_ShowLabel As Boolean = True

    <DefaultValue(GetType(LabelAlignEnum), "Left")> Public Property LabelAlign() As LabelAlignEnum
        Get
            Return m_LabelAlign
        End Get
        Set(ByVal Value As LabelAlignEnum)
            m_LabelAlign = Value
            ' The caption switches between taking width and taking height, so the layout must be
            ' redone.
            PerformLayout()
        End Set
    End Property
    Private m_LabelAlign As LabelAlignEnum = LabelAlignEnum.Left

    ''' <summary>
    ''' Nothing means the label uses the control's font.
    ''' </summary>
    <DefaultValue(GetType(Font), Nothing)> Public Property LabelFont() As Font
        Get
            Return m_LabelFont
        End Get
        Set(ByVal Value As Font)
            m_LabelFont = Value
            ' ResetFont drops the label's own font, so the label inherits this control's font
            ' again.
            If Value Is Nothing Then m_Label.ResetFont() Else m_Label.Font = Value
            ' The caption is measured with the label's font, so a new font can change the editor
            ' area.
            PerformLayout()
        End Set
    End Property
    Private m_LabelFont As Font

    ''' <summary>
    ''' Color.Empty means the label uses the control's colour.
    ''' </summary>
    Public Property LabelForeColor() As Color
        Get
            Return m_LabelForeColor
        End Get
        Set(ByVal Value As Color)
            m_LabelForeColor = Value
            ' No layout is needed, since a colour does not change any size.
            If Value.IsEmpty Then m_Label.ResetForeColor() Else m_Label.ForeColor = Value
        End Set
    End Property
    Private m_LabelForeColor As Color = Color.Empty

    Public Property LabelBackColor() As Color
        Get
            Return m_LabelBackColor
        End Get
        Set(ByVal Value As Color)
            m_LabelBackColor = Value
            ' Color.Empty clears the label's own colour, so the label falls back to the one it
            ' inherits.
            If Value.IsEmpty Then m_Label.ResetBackColor() Else m_Label.BackColor = Value
        End Set
    End Property
    Private m_LabelBackColor As Color = Color.Empty

    ''' <summary>
    ''' Shadows UserControl.BorderStyle, so the outer control keeps its own border setting, and this
    ''' value goes to the editor or to the drawn bottom line.
    ''' </summary>
    <DefaultValue(GetType(BorderStyleEnum), "Fixed3D")> Public Shadows Property BorderStyle() As BorderStyleEnum
        Get
            Return m_BorderStyle
        End Get
        Set(ByVal Value As BorderStyleEnum)
            m_BorderStyle = Value
            ' The border is applied first, then the layout runs because FixedBottomLine takes one
            ' pixel row from EditorArea, then Invalidate draws or erases that line.
            ApplyBorderStyle()
            PerformLayout()
            Invalidate()
        End Set
    End Property
    Private m_BorderStyle As BorderStyleEnum = BorderStyleEnum.Fixed3D

    ''' <summary>
    ''' Gives the editor the border; controls whose editor has none of its own override it.
    ''' </summary>
    Protected Overridable Sub ApplyBorderStyle()
        ' Translates to the WinForms border; Case Else covers both None and FixedBottomLine.
        Dim b As System.Windows.Forms.BorderStyle
        Select Case m_BorderStyle
            Case BorderStyleEnum.FixedSingle : b = System.Windows.Forms.BorderStyle.FixedSingle
            Case BorderStyleEnum.Fixed3D : b = System.Windows.Forms.BorderStyle.Fixed3D
            Case Else : b = System.Windows.Forms.BorderStyle.None
        End Select
        ' Non-text editors get no border here, which is why the method is Overridable.
        If TypeOf m_Editor Is System.Windows.Forms.TextBoxBase Then
            CType(m_Editor, System.Windows.Forms.TextBoxBase).BorderStyle = b
        End If
    End Sub

    ''' <summary>
    ''' Passed to the editor only in this setter, and only when the editor is a TextBox. SetEditor
    ''' does not copy it.
    ''' </summary>
    <DefaultValue(GetType(HorizontalAlignment), "Left")> Public Property TextAlign() As HorizontalAlignment
        Get
            Return m_TextAlign
        End Get
        Set(ByVal Value As HorizontalAlignment)
            m_TextAlign = Value
            ' Other TextBoxBase editors do not derive from TextBox, so they are skipped.
            If TypeOf m_Editor Is System.Windows.Forms.TextBox Then CType(m_Editor, System.Windows.Forms.TextBox).TextAlign = Value
        End Set
    End Property
    Private m_TextAlign As HorizontalAlignment = HorizontalAlignment.Left

    ''' <summary>
    ''' With a text editor the background is the editor's, so that a focus colour set on the control
    ''' shows in the editor while the caption keeps the background of the form. Other editors (check
    ''' box, option buttons) take the control's own background.
    ''' </summary>
    Public Overrides Property BackColor() As Color
        Get
            ' Before SetEditor the TypeOf test fails, so the control's own colour is returned.
            If Not TypeOf m_Editor Is System.Windows.Forms.TextBoxBase Then Return MyBase.BackColor
            Return m_Editor.BackColor
        End Get
        Set(ByVal Value As Color)
            If TypeOf m_Editor Is System.Windows.Forms.TextBoxBase Then m_Editor.BackColor = Value Else MyBase.BackColor = Value
        End Set
    End Property

    <Browsable(True), EditorBrowsable(EditorBrowsableState.Always), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Overrides Property Text() As String
        Get
            ' Before SetEditor the text lives in the base control.
            If m_Editor Is Nothing Then Return MyBase.Text
            Return m_Editor.Text
        End Get
        Set(ByVal Value As String)
            If m_Editor Is Nothing Then MyBase.Text = Value Else m_Editor.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' Only the editor gets this menu. The caption and the rest of the control keep the control's
    ''' own ContextMenuStrip.
    ''' </summary>
    <DefaultValue(GetType([Object]), Nothing)> Public Property ContextMenuTextBox() As System.Windows.Forms.ContextMenuStrip
        Get
            Return m_ContextMenuTextBox
        End Get
        Set(ByVal Value As System.Windows.Forms.ContextMenuStrip)
            m_ContextMenuTextBox = Value
            If m_Editor IsNot Nothing Then m_Editor.ContextMenuStrip = Value
        End Set
    End Property
    Private m_ContextMenuTextBox As System.Windows.Forms.ContextMenuStrip

    ''' <summary>
    ''' Space the caption takes: its text width with a small gap, or its height when it sits on top.
    ''' </summary>
    Protected Function LabelExtent() As Integer
        ' VB's <> "" treats Nothing as empty, so a Nothing caption gives 0 like "". Example: if
        ' "Name" measures 35 × 13, a Left caption takes 37 pixels and a Top caption takes 15.
        If Not (m_ShowLabel AndAlso m_LabelText <> "") Then Return 0
        Dim sz As Size = System.Windows.Forms.TextRenderer.MeasureText(m_LabelText, m_Label.Font)
        If m_LabelAlign = LabelAlignEnum.Top Then Return sz.Height + 2
        Return sz.Width + 2
    End Function

    ''' <summary>
    ''' The rectangle left for the editor (and any buttons a control places beside it).
    ''' </summary>
    Protected Function EditorArea() As Rectangle
        ' Example: a 150 × 21 client with a Left caption 37 wide gives (37, 0, 113, 21), and
        ' FixedBottomLine makes the height 20. Math.Max keeps the width and height at 0 or more
        ' when the caption is larger than the control.
        Dim ext As Integer = LabelExtent()
        Dim r As Rectangle
        If m_LabelAlign = LabelAlignEnum.Top Then
            r = New Rectangle(0, ext, Me.ClientSize.Width, Math.Max(0, Me.ClientSize.Height - ext))
        Else
            r = New Rectangle(ext, 0, Math.Max(0, Me.ClientSize.Width - ext), Me.ClientSize.Height)
        End If
        If m_BorderStyle = BorderStyleEnum.FixedBottomLine Then r.Height = Math.Max(0, r.Height - 1)
        Return r
    End Function

    Protected Overrides Sub OnLayout(ByVal e As System.Windows.Forms.LayoutEventArgs)
        ' The base layout runs first, then this control places its own children.
        MyBase.OnLayout(e)
        ' Nothing is placed before the control has given its editor (SetEditor lays out again).
        If m_Layouting OrElse m_Editor Is Nothing Then Exit Sub
        m_Layouting = True
        Try
            ' The editor is placed before the label because a Left caption copies m_Editor.Top,
            ' which is known only after LayoutEditor.
            LayoutEditor(EditorArea())
            Dim ext As Integer = LabelExtent()
            ' The label is shown exactly when there is caption space, so hiding the caption needs
            ' no other step.
            m_Label.Visible = ext > 0
            If ext > 0 Then
                If m_LabelAlign = LabelAlignEnum.Top Then
                    ' A Top caption spans the full width and exactly the measured height plus the
                    ' gap.
                    m_Label.SetBounds(0, 0, Me.ClientSize.Width, ext)
                Else
                    ' One line high beside the editor's first line: a print sets the caption on the bottom of its box.
                    m_Label.SetBounds(0, m_Editor.Top, ext, System.Windows.Forms.TextRenderer.MeasureText(m_LabelText, m_Label.Font).Height)
                End If
            End If
        Finally
            ' Cleared in Finally, so an exception in LayoutEditor does not block every later
            ' layout.
            m_Layouting = False
        End Try
    End Sub

    ''' <summary>
    ''' Places the editor in the area left beside the caption; controls with buttons override it.
    ''' </summary>
    Protected Overridable Sub LayoutEditor(ByVal Area As Rectangle)
        ' Returns before SetEditor, so overrides may call the base early.
        If m_Editor Is Nothing Then Exit Sub
        If TypeOf m_Editor Is System.Windows.Forms.TextBox AndAlso Not CType(m_Editor, System.Windows.Forms.TextBox).Multiline Then
            ' A single-line text box keeps its own height; it is centred in the area.
            m_Editor.SetBounds(Area.Left, Area.Top + Math.Max(0, (Area.Height - m_Editor.Height) \ 2), Area.Width, m_Editor.Height)
        Else
            ' Multiline boxes and all other editors are stretched to fill the area.
            m_Editor.Bounds = Area
        End If
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        If m_BorderStyle = BorderStyleEnum.FixedBottomLine Then
            ' r.Bottom is the first row below the area, the row EditorArea kept free, so the line
            ' does not lie under the editor.
            Dim r As Rectangle = EditorArea()
            Using p As New Pen(Me.ForeColor)
                ' Right - 1 is the last pixel column inside the area; the line takes ForeColor.
                e.Graphics.DrawLine(p, r.Left, r.Bottom, r.Right - 1, r.Bottom)
            End Using
        End If
    End Sub

    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        MyBase.OnGotFocus(e)
        ' Passes the focus on so typing reaches the editor. A hidden or disabled editor leaves the
        ' focus on the control.
        If m_Editor IsNot Nothing AndAlso m_Editor.CanFocus Then m_Editor.Focus()
    End Sub
#End Region

#Region "DB_ 属性"
    ''' <summary>
    ''' This class reads none of the DB_ members. Each setter only stores its value, with no check,
    ''' conversion or side effect.
    ''' </summary>
    <DefaultValue(GetType([Object]), Nothing), EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> Public Property DB_FieldName() As String
        Get
            Return m_DB_FieldName
        End Get
        Set(ByVal Value As String)
            m_DB_FieldName = Value
        End Set
    End Property
    Private m_DB_FieldName As String

    <DefaultValue(GetType([Object]), Nothing), EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> Public Property DB_Expression() As String
        Get
            Return m_DB_Expression
        End Get
        Set(ByVal Value As String)
            m_DB_Expression = Value
        End Set
    End Property
    Private m_DB_Expression As String

    ''' <summary>
    ''' Independent of ReadOnly: setting it to False changes neither ReadOnly nor the editor here.
    ''' </summary>
    <DefaultValue(True), EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> Public Property DB_Editable() As Boolean
        Get
            Return m_DB_Editable
        End Get
        Set(ByVal Value As Boolean)
            m_DB_Editable = Value
        End Set
    End Property
    Private m_DB_Editable As Boolean = True

    ''' <summary>
    ''' The …Express strings are kept as plain text; nothing here parses or evaluates them.
    ''' </summary>
    <DefaultValue(GetType([Object]), Nothing), EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> Public Property DB_EditableExpress() As String
        Get
            Return m_DB_EditableExpress
        End Get
        Set(ByVal Value As String)
            m_DB_EditableExpress = Value
        End Set
    End Property
    Private m_DB_EditableExpress As String

    ''' <summary>
    ''' A Short with default 1. Unlike most DB_ members it is not hidden from IntelliSense.
    ''' </summary>
    <Browsable(False), DefaultValue(GetType(Short), "1")> Public Property DB_Visible() As Short
        Get
            Return m_DB_Visible
        End Get
        Set(ByVal Value As Short)
            m_DB_Visible = Value
        End Set
    End Property
    Private m_DB_Visible As Short = 1

    <DefaultValue(GetType([Object]), Nothing), EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> Public Property DB_VisibleExpress() As String
        Get
            Return m_DB_VisibleExpress
        End Get
        Set(ByVal Value As String)
            m_DB_VisibleExpress = Value
        End Set
    End Property
    Private m_DB_VisibleExpress As String

    <DefaultValue(GetType([Object]), Nothing), EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> Public Property DB_DefaultValue() As String
        Get
            Return m_DB_DefaultValue
        End Get
        Set(ByVal Value As String)
            m_DB_DefaultValue = Value
        End Set
    End Property
    Private m_DB_DefaultValue As String

    <DefaultValue(GetType([Object]), Nothing), EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> Public Property DB_Descript() As String
        Get
            Return m_DB_Descript
        End Get
        Set(ByVal Value As String)
            m_DB_Descript = Value
        End Set
    End Property
    Private m_DB_Descript As String

    ''' <summary>
    ''' A plain stored flag; nothing in this class reads it when values are set or copied.
    ''' </summary>
    <DefaultValue(False), EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> Public Property DB_IsCopy() As Boolean
        Get
            Return m_DB_IsCopy
        End Get
        Set(ByVal Value As Boolean)
            m_DB_IsCopy = Value
        End Set
    End Property
    Private m_DB_IsCopy As Boolean

    <DefaultValue(False), EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> Public Property DB_MustInput() As Boolean
        Get
            Return m_DB_MustInput
        End Get
        Set(ByVal Value As Boolean)
            m_DB_MustInput = Value
        End Set
    End Property
    Private m_DB_MustInput As Boolean

    <DefaultValue(GetType([Object]), Nothing), EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> Public Property DB_MustInputExpress() As String
        Get
            Return m_DB_MustInputExpress
        End Get
        Set(ByVal Value As String)
            m_DB_MustInputExpress = Value
        End Set
    End Property
    Private m_DB_MustInputExpress As String

    <DefaultValue(True), EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> Public Property DB_Print() As Boolean
        Get
            Return m_DB_Print
        End Get
        Set(ByVal Value As Boolean)
            m_DB_Print = Value
        End Set
    End Property
    Private m_DB_Print As Boolean = True

    <DefaultValue(GetType([Object]), Nothing), EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> Public Property DB_RelationField() As String
        Get
            Return m_DB_RelationField
        End Get
        Set(ByVal Value As String)
            m_DB_RelationField = Value
        End Set
    End Property
    Private m_DB_RelationField As String

    <DefaultValue(GetType([Object]), Nothing), EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> Public Property DB_SelActiveByField() As String
        Get
            Return m_DB_SelActiveByField
        End Get
        Set(ByVal Value As String)
            m_DB_SelActiveByField = Value
        End Set
    End Property
    Private m_DB_SelActiveByField As String

    <DefaultValue(GetType([Object]), Nothing), EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> Public Property DB_SrcField() As String
        Get
            Return m_DB_SrcField
        End Get
        Set(ByVal Value As String)
            m_DB_SrcField = Value
        End Set
    End Property
    Private m_DB_SrcField As String

    <DefaultValue(GetType([Object]), Nothing), EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> Public Property DB_SrcTable() As String
        Get
            Return m_DB_SrcTable
        End Get
        Set(ByVal Value As String)
            m_DB_SrcTable = Value
        End Set
    End Property
    Private m_DB_SrcTable As String

    <DefaultValue(True), EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> Public Property DB_Update() As Boolean
        Get
            Return m_DB_Update
        End Get
        Set(ByVal Value As Boolean)
            m_DB_Update = Value
        End Set
    End Property
    Private m_DB_Update As Boolean = True

    <DefaultValue(GetType([Object]), Nothing), EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> Public Property DB_ValidationMessage() As String
        Get
            Return m_DB_ValidationMessage
        End Get
        Set(ByVal Value As String)
            m_DB_ValidationMessage = Value
        End Set
    End Property
    Private m_DB_ValidationMessage As String

    <DefaultValue(GetType([Object]), Nothing), EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> Public Property DB_ValidationString() As String
        Get
            Return m_DB_ValidationString
        End Get
        Set(ByVal Value As String)
            m_DB_ValidationString = Value
        End Set
    End Property
    Private m_DB_ValidationString As String

    <DefaultValue(False), EditorBrowsable(EditorBrowsableState.Never), Browsable(False)> Public Property DB_DBKey() As Boolean
        Get
            Return m_DB_DBKey
        End Get
        Set(ByVal Value As Boolean)
            m_DB_DBKey = Value
        End Set
    End Property
    Private m_DB_DBKey As Boolean

    ''' <summary>
    ''' The default "5" is AnchorStyles.Top (1) Or Left (4), the same value the field below starts
    ''' with, so the designer does not serialize the untouched value.
    ''' </summary>
    <Browsable(False), DefaultValue(GetType(System.Windows.Forms.AnchorStyles), "5"), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Return m_DB_Anchor
        End Get
        Set(ByVal Value As System.Windows.Forms.AnchorStyles)
            m_DB_Anchor = Value
        End Set
    End Property
    ''' <summary>
    ''' Kept apart from the control's own Anchor; setting it does not move or anchor the control.
    ''' </summary>
    Private m_DB_Anchor As System.Windows.Forms.AnchorStyles = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)

    <DefaultValue(False), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_Protect() As Boolean
        Get
            Return m_DB_Protect
        End Get
        Set(ByVal Value As Boolean)
            m_DB_Protect = Value
        End Set
    End Property
    Private m_DB_Protect As Boolean

    <DefaultValue(GetType([Object]), Nothing), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_AbleUsers() As String
        Get
            Return m_DB_AbleUsers
        End Get
        Set(ByVal Value As String)
            m_DB_AbleUsers = Value
        End Set
    End Property
    Private m_DB_AbleUsers As String

    <DefaultValue(GetType([Object]), Nothing), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_Tag() As String
        Get
            Return m_DB_Tag
        End Get
        Set(ByVal Value As String)
            m_DB_Tag = Value
        End Set
    End Property
    Private m_DB_Tag As String

    <DefaultValue(False), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_AutoPostBack() As Boolean
        Get
            Return m_DB_AutoPostBack
        End Get
        Set(ByVal Value As Boolean)
            m_DB_AutoPostBack = Value
        End Set
    End Property
    Private m_DB_AutoPostBack As Boolean

    <DefaultValue(True), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_Filter() As Boolean
        Get
            Return m_DB_Filter
        End Get
        Set(ByVal Value As Boolean)
            m_DB_Filter = Value
        End Set
    End Property
    Private m_DB_Filter As Boolean = True

    ''' <summary>
    ''' Starts at 0 like the default attribute, so a control that never sets it is not serialized.
    ''' </summary>
    <DefaultValue(0), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_FilterIndex() As Integer
        Get
            Return m_DB_FilterIndex
        End Get
        Set(ByVal Value As Integer)
            m_DB_FilterIndex = Value
        End Set
    End Property
    Private m_DB_FilterIndex As Integer

    <DefaultValue(GetType([Object]), Nothing), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_FilterAttachFilter() As String
        Get
            Return m_DB_FilterAttachFilter
        End Get
        Set(ByVal Value As String)
            m_DB_FilterAttachFilter = Value
        End Set
    End Property
    Private m_DB_FilterAttachFilter As String

    <DefaultValue(GetType([Object]), Nothing), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_FilterTempAttachFilter() As String
        Get
            Return m_DB_FilterTempAttachFilter
        End Get
        Set(ByVal Value As String)
            m_DB_FilterTempAttachFilter = Value
        End Set
    End Property
    Private m_DB_FilterTempAttachFilter As String

    ''' <summary>
    ''' For the mandatory-input check of DataWindow: whether the control may be left empty.
    ''' </summary>
    <DefaultValue(True), Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> Public Property DB_AllowEmpty() As Boolean
        Get
            ' Default True; only a caller that sets False makes the control required. Nothing here
            ' checks it against Value.
            Return m_DB_AllowEmpty
        End Get
        Set(ByVal Value As Boolean)
            m_DB_AllowEmpty = Value
        End Set
    End Property
    ''' <summary>
    ''' Initialised to True to match DefaultValue(True), so the designer writes the property only
    ''' when it has been set to False.
    ''' </summary>
    Private m_DB_AllowEmpty As Boolean = True

    ''' <summary>
    ''' Public field hidden from IntelliSense, like Button.Script: the script object a designer or
    ''' DataWindow attaches.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> Public Script As Object
#End Region

End Class
